' 008 の NSql と SqlBuilder のテスト。各テストは自分のサーバーフォルダを使う
Public Class SqlTests
    Implements IDisposable

    ''' <summary>
    ''' The folder serves as the server, and the database "db" is created inside it, so each test
    ''' starts empty.
    ''' </summary>
    Private ReadOnly _dir As String = Path.Combine(Path.GetTempPath(), "cyv008-" & Guid.NewGuid().ToString("N"))

    Public Sub New()
        Directory.CreateDirectory(_dir)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Directory.Delete(_dir, True)
    End Sub

    ' 表 T を作ったデータベースにつなぐ
    Private Function Open() As NSql
        Dim sql As New NSql(New NSql.ConString With {.Server = _dir, .Database = "db", .User = "u", .Password = "p"})
        ' ErrString becomes the assertion message, so a failed connection shows its reason.
        Assert.True(sql.Status, sql.ErrString)
        Assert.True(sql.Query("CREATE TABLE T (ID INT, NAME NVARCHAR(20), N INT, D DATETIME)"))
        Return sql
    End Function

    Private Function Insert(ByVal sql As NSql, ByVal id As Integer, ByVal name As String, ByVal d As Date) As Boolean
        ' @ID is used twice, so column N always equals ID; inserting 7 and 9 makes SUM(N) = 16.
        sql.PrePareQuery("INSERT INTO T (ID, NAME, N, D) VALUES (@ID, @NAME, @ID, @D)")
        sql.AddParm("ID", id, NSql.NumSqlType.SqlInt)
        sql.AddParm("NAME", name, NSql.StrSqlType.SqlNVarChar, 20)
        ' The Date overload takes no type; Date.MinValue is stored as NULL, as a later test
        ' checks.
        sql.AddParm("D", d)
        ' Query() with no text runs the command prepared above.
        Return sql.Query()
    End Function

    Private Function Count(ByVal sql As NSql) As Integer
        Return sql.GetDataInteger("SELECT COUNT(*) FROM T")
    End Function

    <Fact>
    Public Sub NSql_WritesAndReadsBack()
        Dim sql = Open()
        Assert.True(Insert(sql, 7, "Sato", #12/1/2026 10:30:00 AM#))
        Assert.True(Insert(sql, 9, "Kato", #12/2/2026#))
        Dim dt As DataTable = sql.GetDataTable("SELECT ID, NAME FROM T ORDER BY ID")
        Assert.Equal({"Sato", "Kato"}, dt.Rows.Cast(Of DataRow).Select(Function(r) CStr(r("NAME"))))
        Assert.Equal(16, sql.GetDataInteger("SELECT SUM(N) FROM T"))
        ' Ordered by date descending, the later row comes first, and its first column is returned.
        Assert.Equal("Kato", sql.GetDataString("SELECT NAME FROM T ORDER BY D DESC"))
        ' The time part is kept, not only the date.
        Assert.Equal(#12/1/2026 10:30:00 AM#, sql.GetDataDate("SELECT MIN(D) FROM T"))
        sql.PrePareQuery("SELECT NAME FROM T WHERE ID = @ID")
        sql.AddParm("ID", 9, NSql.NumSqlType.SqlInt)
        ' GetDataRow() runs the prepared command and returns the first row.
        Assert.Equal("Kato", sql.GetDataRow()("NAME"))
        sql.CloseConnection()
        Assert.Equal(ConnectionState.Closed, sql.Connection.State)
    End Sub

    <Fact>
    Public Sub MissingServerFolder_FailsWithMessage()
        ' SSID is set without user or password. The missing server folder must make both flags
        ' False and leave a message.
        Dim sql As New NSql(New NSql.ConString With {.Server = Path.Combine(_dir, "none"), .Database = "db", .SSID = True})
        Assert.False(sql.Status)
        Assert.False(sql.SqlStatus)
        Assert.False(String.IsNullOrEmpty(sql.ErrString))
    End Sub

    <Fact>
    Public Sub TypedReads_NullAndNoRow()
        Dim sql = Open()
        ' Only ID is set, so NAME, N and D are NULL.
        sql.PrePareQuery("INSERT INTO T (ID) VALUES (@ID)")
        sql.AddParm("ID", 1, NSql.NumSqlType.SqlInt)
        Assert.True(sql.Query())
        ' NULL
        Assert.Equal(0, sql.GetDataInteger("SELECT N FROM T"))
        ' NULL reads become 0, "" and Date.MinValue, and SqlStatus stays True because NULL is not
        ' a failure.
        Assert.Equal("", sql.GetDataString("SELECT NAME FROM T"))
        Assert.Equal(Date.MinValue, sql.GetDataDate("SELECT D FROM T"))
        Assert.True(sql.SqlStatus)
        ' 行なし
        Assert.Equal(0, sql.GetDataInteger("SELECT N FROM T WHERE ID IS NULL"))
        ' With no row the string read returns Nothing instead of "", so only strings can tell "no
        ' row" from NULL.
        Assert.Null(sql.GetDataString("SELECT NAME FROM T WHERE ID IS NULL"))
        Assert.Equal(Date.MinValue, sql.GetDataDate("SELECT D FROM T WHERE ID IS NULL"))
        Assert.Null(sql.GetDataRow("SELECT * FROM T WHERE ID IS NULL"))
        ' A result with no rows is returned as Nothing, not as an empty table.
        Assert.Null(sql.GetDataTable("SELECT * FROM T WHERE ID IS NULL"))
        ' 誤った SQL
        Assert.Null(sql.GetDataTable("SELECT * FROM NOPE"))
        ' Invalid SQL also returns Nothing; only SqlStatus tells it apart from "no rows".
        Assert.False(sql.SqlStatus)
    End Sub

    <Fact>
    Public Sub PreparedParameters_MinDateAsNull_QuoteKept()
        Dim sql = Open()
        ' The apostrophe must survive parameter passing, and Date.MinValue must arrive as NULL.
        Assert.True(Insert(sql, 1, "O'Neil", Date.MinValue))
        sql.PrePareQuery("SELECT COUNT(*) FROM T WHERE NAME = @NAME AND D IS NULL")
        ' A VarChar parameter still matches the NVARCHAR column.
        sql.AddParm("NAME", "O'Neil", NSql.StrSqlType.SqlVarChar)
        Assert.Equal(1, sql.GetDataInteger())
    End Sub

    <Fact>
    Public Sub FailingQueryInTransaction_RollsBackAndDropsIt()
        Dim sql = Open()
        Assert.True(sql.BeginTrans())
        Assert.True(Insert(sql, 1, "A", Today))
        ' A failed command inside a transaction rolls back the whole transaction, including the
        ' earlier insert, and clears Trans.
        Assert.False(sql.Query("INSERT INTO NOPE (ID) VALUES (NULL)"))
        Assert.Null(sql.Trans)
        Assert.Equal(0, Count(sql))
        ' With no transaction open, CommitTrans gives False and sets a message.
        Assert.False(sql.CommitTrans())
        Assert.False(String.IsNullOrEmpty(sql.ErrString))
        ' サーバーが先にロールバックした失敗でも、トランザクションは外れて次を始められる
        Assert.True(sql.Query("CREATE UNIQUE INDEX U ON T (ID)"))
        Assert.True(sql.BeginTrans())
        Assert.True(Insert(sql, 1, "A", Today))
        ' With the unique index, this conflict clause makes the database itself roll back. NSql
        ' must still drop its transaction so BeginTrans works again.
        Assert.False(sql.Query("INSERT OR ROLLBACK INTO T (ID) VALUES (1)"))
        Assert.Null(sql.Trans)
        Assert.True(sql.BeginTrans())
    End Sub

    <Fact>
    Public Sub BeginTransTwice_SecondRefused_ThenRollbackAndCommit()
        Dim sql = Open()
        Assert.True(sql.BeginTrans())
        ' A second BeginTrans is refused while one is open, and the first stays usable for the
        ' rollback below.
        Assert.False(sql.BeginTrans())
        Assert.True(Insert(sql, 1, "A", Today))
        Assert.True(sql.RollbackTrans())
        Assert.Equal(0, Count(sql))
        Assert.True(sql.BeginTrans())
        Assert.True(Insert(sql, 2, "B", Today))
        Assert.True(sql.CommitTrans())
        Assert.Equal(1, Count(sql))
        ' Committing again after a commit gives False.
        Assert.False(sql.CommitTrans())
    End Sub

    <Fact>
    Public Sub StoredProcedure_ReturnsFirstColumn_OrMinusOne()
        Dim sql = Open()
        Assert.True(Insert(sql, 4, "A", Today))
        Assert.True(sql.Query("CREATE TABLE PROCEDURES (NAME NVARCHAR(50), BODY NVARCHAR(500))"))
        sql.PrePareQuery("INSERT INTO PROCEDURES (NAME, BODY) VALUES (@NAME, @BODY)")
        sql.AddParm("NAME", "TIMES", NSql.StrSqlType.SqlNVarChar)
        ' The body refers to @K and @NAME, which must be added before each execution.
        sql.AddParm("BODY", "SELECT N * @K FROM T WHERE NAME = @NAME", NSql.StrSqlType.SqlNVarChar)
        Assert.True(sql.Query())

        sql.PrePareStoredProcedure("TIMES")
        sql.AddParm("K", 3, NSql.NumSqlType.SqlInt)
        sql.AddParm("NAME", "A", NSql.StrSqlType.SqlNVarChar)
        ' Insert made N equal to ID 4, so 4 * 3 = 12.
        Assert.Equal(12, sql.ExecuteStoredProcedure())
        ' 成功の後はコマンドが消える
        Assert.Equal(-1, sql.ExecuteStoredProcedure())
        ' 行なしは 0
        sql.PrePareStoredProcedure("TIMES")
        sql.AddParm("K", 3, NSql.NumSqlType.SqlInt)
        sql.AddParm("NAME", "Z", NSql.StrSqlType.SqlNVarChar)
        ' No matching row gives 0, not -1.
        Assert.Equal(0, sql.ExecuteStoredProcedure())
        ' ストアドプロシージャでないコマンド、ないプロシージャ
        sql.PrePareQuery("SELECT 1")
        ' A prepared plain query is not treated as a procedure.
        Assert.Equal(-1, sql.ExecuteStoredProcedure())
        sql.PrePareStoredProcedure("NONE")
        ' An unknown procedure name gives -1 and clears SqlStatus.
        Assert.Equal(-1, sql.ExecuteStoredProcedure())
        Assert.False(sql.SqlStatus)
    End Sub

    <Fact>
    Public Sub LogMode_WritesLogRows()
        Dim sql = Open()
        Assert.True(sql.Query("CREATE TABLE LOG (TOROKUBI DATETIME, SQL TEXT)"))
        ' With LogMode on, each executed command is also written as a row in LOG.
        sql.LogMode = True
        Assert.True(Insert(sql, 5, "A", Date.MinValue))
        Assert.True(sql.Query("DELETE FROM T"))
        Dim rows = sql.GetDataTable("SELECT TOROKUBI, SQL FROM LOG").Rows.Cast(Of DataRow).ToList()
        Assert.Equal(2, rows.Count)
        ' A prepared command is logged as its text followed by one name=value line per parameter.
        ' Date.MinValue logs an empty value.
        Assert.Equal(String.Join(vbNewLine, "INSERT INTO T (ID, NAME, N, D) VALUES (@ID, @NAME, @ID, @D)", "@ID=5", "@NAME=A", "@D="), rows(0)("SQL"))
        Assert.Equal("DELETE FROM T", rows(1)("SQL"))
        ' TOROKUBI is stamped with the time of execution, so its date is today.
        Assert.Equal(Today, CDate(rows(1)("TOROKUBI")).Date)
    End Sub

    <Fact>
    Public Sub SqlBuilder_InsertsAndUpdatesWithWhereItems()
        Dim sql = Open()
        For Each name In {"A", "B"}
            Dim ins As New SqlBuilder(sql) With {.TableName = "T"}
            ins.AddItem("ID", 1, SqlDbType.Int)
            ins.AddItem("NAME", name, SqlDbType.NVarChar, 20)
            ' String values are converted to the item's type, and both rows get ID 1.
            ins.AddItem("N", "2", SqlDbType.Int)
            ins.AddItem("D", "2026/12/01", SqlDbType.DateTime)
            Assert.True(ins.RunInsert())
        Next
        Dim upd As New SqlBuilder(sql) With {.TableName = "T"}
        upd.AddItem("N", 8, SqlDbType.Int)
        upd.AddItem("D", #12/24/2026#, SqlDbType.DateTime)
        upd.AddItem("NAME", "C", SqlDbType.NVarChar, 20)
        ' The two where items combine, so only the row with ID 1 and NAME "B" changes, to C, 8 and
        ' the new date.
        upd.AddWhereItem("ID", 1, SqlDbType.Int)
        ' A VarChar where item still matches the NVARCHAR column.
        upd.AddWhereItem("NAME", "B", SqlDbType.VarChar)
        Assert.True(upd.RunUpdate())
        Dim dt = sql.GetDataTable("SELECT NAME, N, D FROM T ORDER BY NAME")
        Assert.Equal({"A 2 2026-12-01", "C 8 2026-12-24"},
                     dt.Rows.Cast(Of DataRow).Select(Function(r) String.Format("{0} {1} {2:yyyy-MM-dd}", r("NAME"), r("N"), CDate(r("D")))))
    End Sub

    <Theory>
    <InlineData(SqlDbType.Int, False)>
    <InlineData(SqlDbType.DateTime, False)>
    <InlineData(SqlDbType.Float, True)>
    Public Sub SqlBuilder_ValueThatCannotConvert_GivesFalse(ByVal type As SqlDbType, ByVal asWhere As Boolean)
        Dim sql = Open()
        Assert.True(Insert(sql, 1, "A", Today))
        Dim b As New SqlBuilder(sql) With {.TableName = "T"}
        b.AddItem("NAME", "B", SqlDbType.NVarChar)
        If asWhere Then
            b.AddWhereItem("N", "x", type)
            Assert.False(b.RunUpdate())
        Else
            b.AddItem("N", "x", type)
            Assert.False(b.RunInsert())
        End If
        Assert.Equal("A", sql.GetDataString("SELECT MAX(NAME) FROM T"))
        Assert.Equal(1, Count(sql))
    End Sub

End Class
