' Stand-in for SQL Server and its client classes (System.Data.SqlClient), linked into
' 008_Cyvinex off Windows: only the members NSql and SqlBuilder call, doing the work in SQLite
' through Mono's Mono.Data.Sqlite.
' - "data source=" names a folder that stands for the server; a missing folder fails Open.
' - "database=" is the file <folder>/<database>.db, made on first connect. Logins are not checked.
' - Parameters bind by name (@name in the SQL text).
' - A stored procedure is the SQL text in the database's table PROCEDURES(NAME, BODY), run with the
'   command's parameters; its return value is the first column of its result (0 without a row).

Namespace Global.System.Data.SqlClient

    Public Class SqlConnection
        Private _Db As SqliteConnection

        Public Property ConnectionString As String

        Public ReadOnly Property State As ConnectionState
            Get
                If _Db Is Nothing Then Return ConnectionState.Closed
                Return _Db.State
            End Get
        End Property

        Friend ReadOnly Property Db As SqliteConnection
            Get
                Return _Db
            End Get
        End Property

        Public Sub Open()
            Dim server As String = ""
            Dim database As String = ""
            For Each part As String In ConnectionString.Split(";"c)
                Dim kv() As String = part.Split(New Char() {"="c}, 2)
                If kv.Length = 2 Then
                    Select Case kv(0).Trim().ToLowerInvariant()
                        Case "data source"
                            server = kv(1).Trim()
                        Case "database"
                            database = kv(1).Trim()
                    End Select
                End If
            Next
            If Not Directory.Exists(server) Then
                Throw New InvalidOperationException("The server was not found or was not accessible: '" & server & "'")
            End If
            Dim db As New SqliteConnection("Data Source=" & Path.Combine(server, database & ".db"))
            db.Open()
            _Db = db
        End Sub

        Public Sub Close()
            _Db.Close()
        End Sub

        Public Function BeginTransaction() As SqlTransaction
            Return New SqlTransaction(_Db)
        End Function
    End Class

    ' BEGIN, COMMIT and ROLLBACK run as plain statements on the connection, so a transaction that
    ' the database has rolled back itself (ON CONFLICT ROLLBACK, as SQL Server does for a deadlock
    ' victim) makes Commit and Rollback throw while the next transaction still works.
    Public Class SqlTransaction
        Private ReadOnly _Db As SqliteConnection

        Friend Sub New(ByVal db As SqliteConnection)
            _Db = db
            Run("BEGIN")
        End Sub

        Private Sub Run(ByVal sql As String)
            Using c As SqliteCommand = _Db.CreateCommand()
                c.CommandText = sql
                c.ExecuteNonQuery()
            End Using
        End Sub

        Public Sub Commit()
            Run("COMMIT")
        End Sub

        Public Sub Rollback()
            Run("ROLLBACK")
        End Sub

        Public Sub Dispose()
        End Sub
    End Class

    Public Class SqlParameter
        Public Property ParameterName As String
        Public Property SqlDbType As SqlDbType
        Public Property Direction As ParameterDirection = ParameterDirection.Input
        Public Property Value As Object

        ' The value as the server stores it: a bit is 1 for any non-zero value.
        Friend Function Bound() As Object
            If SqlDbType = SqlDbType.Bit AndAlso Value IsNot Nothing AndAlso Value IsNot DBNull.Value Then
                Return If(Convert.ToBoolean(Value), 1, 0)
            End If
            Return Value
        End Function
    End Class

    Public Class SqlParameterCollection
        Inherits Collections.ObjectModel.Collection(Of SqlParameter)

        Public Overloads Function Add(ByVal name As String, ByVal type As SqlDbType) As SqlParameter
            Dim p As New SqlParameter With {.ParameterName = name, .SqlDbType = type}
            Add(p)
            Return p
        End Function

        ' Size is not kept: SQLite columns take any length.
        Public Overloads Function Add(ByVal name As String, ByVal type As SqlDbType, ByVal size As Integer) As SqlParameter
            Return Add(name, type)
        End Function

        Default Public Overloads ReadOnly Property Item(ByVal name As String) As SqlParameter
            Get
                For Each p As SqlParameter In Me
                    If p.ParameterName = name Then Return p
                Next
                Throw New IndexOutOfRangeException("No parameter named '" & name & "'")
            End Get
        End Property
    End Class

    Public Class SqlCommand
        Public Property CommandText As String
        Public Property CommandType As CommandType = CommandType.Text
        Public Property Connection As SqlConnection
        Public Property Transaction As SqlTransaction
        Public ReadOnly Property Parameters As New SqlParameterCollection

        Public Sub New()
        End Sub

        Public Sub New(ByVal text As String, ByVal cn As SqlConnection)
            CommandText = text
            Connection = cn
        End Sub

        ' The SQLite command that does the work: the text itself or the procedure's BODY, with
        ' every parameter but the return value.
        Friend Function Make() As SqliteCommand
            Dim c As SqliteCommand = Connection.Db.CreateCommand()
            c.CommandText = CommandText
            If CommandType = CommandType.StoredProcedure Then
                c.CommandText = "SELECT BODY FROM PROCEDURES WHERE NAME = @name"
                c.Parameters.AddWithValue("@name", CommandText)
                Dim body As Object = c.ExecuteScalar()
                If body Is Nothing OrElse body Is DBNull.Value Then
                    Throw New InvalidOperationException("Could not find stored procedure '" & CommandText & "'.")
                End If
                c.Parameters.Clear()
                c.CommandText = CStr(body)
            End If
            For Each p As SqlParameter In Parameters
                If p.Direction <> ParameterDirection.ReturnValue Then c.Parameters.AddWithValue(p.ParameterName, p.Bound())
            Next
            Return c
        End Function

        Public Function ExecuteNonQuery() As Integer
            Using c As SqliteCommand = Make()
                If CommandType <> CommandType.StoredProcedure Then Return c.ExecuteNonQuery()
                Dim r As Object = c.ExecuteScalar()
                For Each p As SqlParameter In Parameters
                    If p.Direction = ParameterDirection.ReturnValue Then
                        p.Value = If(r Is Nothing OrElse r Is DBNull.Value, 0, Convert.ToInt32(r))
                    End If
                Next
                Return -1
            End Using
        End Function

        Public Function ExecuteScalar() As Object
            Using c As SqliteCommand = Make()
                Return c.ExecuteScalar()
            End Using
        End Function

        Public Sub Dispose()
        End Sub
    End Class

    Public Class SqlDataAdapter
        Private ReadOnly _Cmd As SqlCommand

        Public Sub New(ByVal cmd As SqlCommand)
            _Cmd = cmd
        End Sub

        Public Function Fill(ByVal dt As DataTable) As Integer
            Using c As SqliteCommand = _Cmd.Make(), da As New SqliteDataAdapter(c)
                Return da.Fill(dt)
            End Using
        End Function

        Public Sub Dispose()
        End Sub
    End Class

End Namespace
