' 008 の NSql と SqlBuilder の使い方: 引数のサーバーとデータベースに表を作り、書いて読み戻す
Module Program

    ''' <summary>
    ''' Returns 1 if the arguments are missing or the connection fails, otherwise 0.
    ''' </summary>
    Function Main(ByVal args() As String) As Integer
        If args.Length < 2 Then
            Console.WriteLine("usage: mono Cyvinex008.Example.exe <server> <database>")
            Return 1
        End If
        Dim cs As New NSql.ConString With {.Server = args(0), .Database = args(1), .User = "sa", .Password = ""}
        Dim sql As New NSql(cs)
        ' The constructor already tries to connect; Status reports the outcome and ErrString holds
        ' the message.
        Console.WriteLine("connect: {0} {1}", sql.Status, sql.ErrString)
        If Not sql.Status Then Return 1

        ' There is no existence check, so on a second run the CREATE prints False and the inserts
        ' still go ahead.
        Console.WriteLine("create table: {0}", sql.Query("CREATE TABLE PATIENT (ID INT, NAME NVARCHAR(40), VISITS INT, VISITED DATETIME)"))

        ' SqlBuilder で 3 行を入れ、1 行を名前で選んで更新する
        Dim names() As String = {"Sato", "O'Neil", "Suzuki"}
        For i As Integer = 0 To names.Length - 1
            ' Each row gets a new builder, so one row's items do not carry over into the next.
            Dim ins As New SqlBuilder(sql) With {.TableName = "PATIENT"}
            ins.AddItem("ID", i + 1, SqlDbType.Int)
            ins.AddItem("NAME", names(i), SqlDbType.NVarChar, 40)
            ins.AddItem("VISITS", i * 2, SqlDbType.Int)
            ' Row i is dated i days before today and has VISITS i*2, that is 0, 2 and 4.
            ins.AddItem("VISITED", Today.AddDays(-i), SqlDbType.DateTime)
            Console.WriteLine("insert {0}: {1}", names(i), ins.RunInsert())
        Next
        Dim upd As New SqlBuilder(sql) With {.TableName = "PATIENT"}
        ' AddItem values are what the update sets, and AddWhereItem values select the rows.
        upd.AddItem("VISITS", 7, SqlDbType.Int)
        upd.AddWhereItem("NAME", "O'Neil", SqlDbType.NVarChar, 40)
        Console.WriteLine("update O'Neil: {0}", upd.RunUpdate())

        ' 読み戻し
        For Each row As DataRow In sql.GetDataTable("SELECT ID, NAME, VISITS, VISITED FROM PATIENT ORDER BY ID").Rows
            Console.WriteLine("row: {0} {1} {2} {3:yyyy-MM-dd}", row("ID"), row("NAME"), row("VISITS"), CDate(row("VISITED")))
        Next
        ' On a fresh table, after the update the sum is 0 + 7 + 4 = 11.
        Console.WriteLine("total visits: {0}", sql.GetDataInteger("SELECT SUM(VISITS) FROM PATIENT"))
        Console.WriteLine("last name: {0}", sql.GetDataString("SELECT MAX(NAME) FROM PATIENT"))
        Console.WriteLine("latest visit: {0:yyyy-MM-dd}", sql.GetDataDate("SELECT MAX(VISITED) FROM PATIENT"))

        ' パラメータ付きの準備済みクエリ
        sql.PrePareQuery("SELECT NAME FROM PATIENT WHERE VISITS > @VISITS AND VISITED <= @VISITED ORDER BY ID")
        ' GetDataTable() with no text runs the prepared command with these parameters. After the
        ' update, VISITS are 0, 7 and 4, so the second and third rows match.
        sql.AddParm("VISITS", 3, NSql.NumSqlType.SqlInt)
        sql.AddParm("VISITED", Today)
        For Each row As DataRow In sql.GetDataTable().Rows
            Console.WriteLine("visits > 3: {0}", row("NAME"))
        Next

        ' 取り消すトランザクションと確定するトランザクション
        sql.BeginTrans()
        Console.WriteLine("delete all in transaction: {0}", sql.Query("DELETE FROM PATIENT"))
        ' The rollback undoes the delete, so the count is 3 again.
        Console.WriteLine("rollback: {0}, rows: {1}", sql.RollbackTrans(), sql.GetDataInteger("SELECT COUNT(*) FROM PATIENT"))
        sql.BeginTrans()
        Dim add As New SqlBuilder(sql) With {.TableName = "PATIENT"}
        add.AddItem("ID", 4, SqlDbType.Int)
        add.AddItem("NAME", "Tanaka", SqlDbType.NVarChar, 40)
        add.AddItem("VISITS", 1, SqlDbType.Int)
        add.AddItem("VISITED", Today, SqlDbType.DateTime)
        Console.WriteLine("insert Tanaka in transaction: {0}", add.RunInsert())
        ' After the commit the inserted row stays, giving a count of 4 on a fresh table.
        Console.WriteLine("commit: {0}, rows: {1}", sql.CommitTrans(), sql.GetDataInteger("SELECT COUNT(*) FROM PATIENT"))

        ' ストアドプロシージャ: 本文を PROCEDURES に入れて呼ぶ
        sql.Query("CREATE TABLE PROCEDURES (NAME NVARCHAR(128), BODY NVARCHAR(4000))")
        sql.PrePareQuery("INSERT INTO PROCEDURES (NAME, BODY) VALUES (@NAME, @BODY)")
        sql.AddParm("NAME", "VISITS_OF", NSql.StrSqlType.SqlNVarChar)
        sql.AddParm("BODY", "SELECT VISITS FROM PATIENT WHERE NAME = @NAME", NSql.StrSqlType.SqlNVarChar)
        Console.WriteLine("store procedure VISITS_OF: {0}", sql.Query())
        sql.PrePareStoredProcedure("VISITS_OF")
        sql.AddParm("NAME", "O'Neil", NSql.StrSqlType.SqlNVarChar)
        ' The result is the first column of the first row: 7, the value the update set earlier.
        Console.WriteLine("VISITS_OF O'Neil returns: {0}", sql.ExecuteStoredProcedure())

        ' Closes the connection once every step has used it.
        sql.CloseConnection()
        Return 0
    End Function

End Module
