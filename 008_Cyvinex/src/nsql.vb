' Wraps one SQL Server connection, opened by the constructor, together with a current command and
' at most one current transaction, all held in fields that the methods share. Callers either pass
' SQL text straight to Query or a GetData method, or call PrePareQuery or PrePareStoredProcedure
' first, add parameters with AddParm, and then run the prepared command through a parameterless
' overload or ExecuteStoredProcedure. Every command created while a transaction is open is
' enlisted in it. Outside AddParm and CloseConnection, exceptions are caught: the message goes to
' ErrString, SqlStatus becomes False, and a zero, empty or Nothing result is returned.
Imports System.Data.SqlClient

Public Class NSql
    ''' <summary>
    ''' Connection settings read once by the constructor. When SSID is True, the connection string
    ''' uses integrated security and User and Password are ignored.
    ''' </summary>
    Public Structure ConString
        Public Server As String
        Public User As String
        Public Database As String
        Public Password As String
        Public SSID As Boolean
    End Structure


    ''' <summary>
    ''' Each member takes the numeric value of the matching SqlDbType, so AddParm can cast it
    ''' straight to SqlDbType. It also limits the numeric overloads to these types.
    ''' </summary>
    Public Enum NumSqlType
        SqlInt = SqlDbType.Int
        SqlTinyInt = SqlDbType.TinyInt
        SqlBit = SqlDbType.Bit
        SqlMoney = SqlDbType.Money
        SqlFloat = SqlDbType.Float
        SqlDecimal = SqlDbType.Decimal
    End Enum
    ''' <summary>
    ''' Same cast-through design as NumSqlType, limited to the character types accepted by the
    ''' string overload of AddParm.
    ''' </summary>
    Public Enum StrSqlType
        SqlVarChar = SqlDbType.VarChar
        SqlChar = SqlDbType.Char
        SqlText = SqlDbType.Text
        SqlNVarChar = SqlDbType.NVarChar
        SqlNText = SqlDbType.NText
    End Enum

    ''Publicプロパティ
    Public WriteOnly Property LogMode As Boolean
        Set(value As Boolean)
            _LogMode = value
        End Set
    End Property
    Public WriteOnly Property ReConnectMode As Boolean
        Set(value As Boolean)
            _ReConnectMode = value
        End Set
    End Property

#Region "プロパティ"
    ''' <summary>
    ''' Result of the most recent operation. Every execute, prepare and connect step overwrites it.
    ''' This is the way to tell a real zero, empty or Nothing result from a failure.
    ''' </summary>
    Public ReadOnly Property SqlStatus As Boolean
        Get
            Return _SqlStatus
        End Get
    End Property
    ''' <summary>
    ''' Message from the most recent failure. Successful calls do not clear it, so read it only when
    ''' SqlStatus is False.
    ''' </summary>
    Public ReadOnly Property ErrString As String
        Get
            Return _ErrString
        End Get
    End Property

    ''' <summary>
    ''' Exposes the open transaction, or Nothing, so callers can enlist commands of their own in it.
    ''' </summary>
    Public ReadOnly Property Trans As SqlTransaction
        Get
            Return _Trans
        End Get
    End Property

    ''' <summary>
    ''' Set only by Connect, so it reports whether the connection opened in the constructor, not the
    ''' outcome of later calls.
    ''' </summary>
    Public ReadOnly Property Status As Boolean
        Get
            Return _Status
        End Get


    End Property

    Public ReadOnly Property Connection As SqlConnection
        Get
            Connection = _Cn
        End Get
    End Property
#End Region

#Region "データ設定"
    Public Function AddParm(ByVal ParamString As String, ByVal Value As Date) As Boolean
        If Value = Nothing Then
            _Cmd.Parameters.Add("@" & ParamString, SqlDbType.DateTime).Value = DBNull.Value
        Else
            _Cmd.Parameters.Add("@" & ParamString, SqlDbType.DateTime).Value = Value
        End If
        Return True
    End Function
    Public Function AddParm(ByVal ParamString As String, ByVal Value As Integer, ByVal SqlType As NumSqlType) As Boolean
        _Cmd.Parameters.Add("@" & ParamString, CType(SqlType, SqlDbType)).Value = Value
        Return True
    End Function
    Public Function AddParm(ByVal ParamString As String, ByVal Value As Long, ByVal SqlType As NumSqlType) As Boolean
        _Cmd.Parameters.Add("@" & ParamString, CType(SqlType, SqlDbType)).Value = Value
        Return True
    End Function
    Public Function AddParm(ByVal ParamString As String, ByVal Value As Single, ByVal SqlType As NumSqlType) As Boolean
        _Cmd.Parameters.Add("@" & ParamString, CType(SqlType, SqlDbType)).Value = Value
        Return True
    End Function
    Public Function AddParm(ByVal ParamString As String, ByVal Value As Decimal, ByVal SqlType As NumSqlType) As Boolean
        _Cmd.Parameters.Add("@" & ParamString, CType(SqlType, SqlDbType)).Value = Value
        Return True
    End Function
    Public Function AddParm(ByVal ParamString As String, ByVal Value As Double, ByVal SqlType As NumSqlType) As Boolean
        _Cmd.Parameters.Add("@" & ParamString, CType(SqlType, SqlDbType)).Value = Value
        Return True
    End Function
    ''' <summary>
    ''' In VB, Value = "" is also true when Value is Nothing, so a Nothing string is sent as an
    ''' empty string, never as DBNull. A Size of 0 means no size is given, and the provider infers
    ''' it from the value.
    ''' </summary>
    Public Function AddParm(ByVal ParamString As String, ByVal Value As String, ByVal SqlType As StrSqlType,
                            Optional ByVal Size As Integer = 0) As Boolean
        If Size = 0 Then
            If Value = "" Then
                _Cmd.Parameters.Add("@" & ParamString, CType(SqlType, SqlDbType)).Value = ""
            Else
                _Cmd.Parameters.Add("@" & ParamString, CType(SqlType, SqlDbType)).Value = Value
            End If
        Else
            If Value = "" Then
                _Cmd.Parameters.Add("@" & ParamString, SqlType, Size).Value = ""
            Else
                _Cmd.Parameters.Add("@" & ParamString, SqlType, Size).Value = Value
            End If
        End If

        Return True
    End Function

#End Region

#Region "トランザクション"

    ''' <summary>
    ''' Only one transaction can be open at a time. A second call returns False without setting
    ''' ErrString. If the connection is not open, BeginTransaction throws, and the message goes to
    ''' ErrString.
    ''' </summary>
    Public Function BeginTrans() As Boolean
        Try
            If _Trans Is Nothing Then
                _Trans = _Cn.BeginTransaction
                Return True
            Else
                Return False
            End If
        Catch ex As Exception

            _ErrString = ex.Message.ToString
            Return False
        End Try
    End Function
    ''' <summary>
    ''' When no transaction is open, _Trans is Nothing and the call throws. The exception is caught
    ''' and False is returned. After a Query failure this is the normal outcome, because Query has
    ''' already discarded the transaction.
    ''' </summary>
    Public Function CommitTrans() As Boolean
        Try
            _Trans.Commit()
            _Trans.Dispose()
            _Trans = Nothing
            Return True
        Catch ex As Exception

            _ErrString = ex.Message.ToString
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Behaves like CommitTrans when no transaction is open: the exception is caught and False is
    ''' returned.
    ''' </summary>
    Public Function RollbackTrans() As Boolean
        Try
            _Trans.Rollback()
            _Trans.Dispose()
            _Trans = Nothing
            Return True
        Catch ex As Exception

            _ErrString = ex.Message.ToString
            Return False
        End Try
    End Function


#End Region

    Private _Cn As SqlConnection
    Private _Status As Boolean = False
    Private _ConString As String
    Private _Cmd As SqlCommand
    Private _Trans As SqlTransaction
    Private _SqlStatus As Boolean
    ''' <summary>
    ''' Shared state. _Cmd is the command that the parameterless overloads and AddParm work on, and
    ''' every Query or GetData call with SQL text replaces it. _Trans is the open transaction, or
    ''' Nothing.
    ''' </summary>
    Private _ErrString
    Private _LogMode As Boolean = False
    Private _ReConnectMode As Boolean = False

#Region "コンストラクタ"

    ''' <summary>
    ''' The constructor does not throw when the server cannot be reached. Connect records the
    ''' failure, so check Status or ErrString after construction.
    ''' </summary>
    Public Sub New(ByVal Cs As ConString)
        If Cs.SSID = False Then
            Me._ConString = "data source=" & Cs.Server & ";database=" & Cs.Database _
                           & ";uid=" & Cs.User _
                           & ";pwd=" & Cs.Password & ";"
        Else
            Me._ConString = "data source=" & Cs.Server & ";database=" & Cs.Database _
                            & ";Integrated Security = SSPI;"
        End If
        Connect()
    End Sub
    Private Sub Connect()
        ' The SqlConnection object is created before Open, so _Cn is never Nothing after
        ' construction, even when Open fails. Later State checks then see Closed instead of
        ' throwing.
        Me._Cn = New SqlConnection()
        Me._Cn.ConnectionString = _ConString
        Try
            Me._Cn.Open()
            Me._Status = True
            _SqlStatus = True
        Catch ex As Exception

            Me._Status = False
            _ErrString = ex.Message.ToString
            _SqlStatus = False
            Exit Sub
        End Try


    End Sub


#End Region

#Region "一件or集合Execute"

    ''' <summary>
    ''' Runs the SQL text as a non-query on a new command that replaces _Cmd, so parameters added
    ''' earlier are not carried over. Logging happens after success, so a failing statement is never
    ''' logged.
    ''' </summary>
    Public Function Query(ByVal sSql As String) As Boolean

        Try
            _Cmd = New SqlCommand(sSql, _Cn)
            If Not _Trans Is Nothing Then
                _Cmd.Transaction = _Trans
            End If
            _Cmd.ExecuteNonQuery()
            _SqlStatus = True
            If _LogMode = True Then
                SetLog(sSql)
            End If
            Return True
        Catch ex As Exception
            ' A failed statement rolls back and drops the whole open transaction. Later statements
            ' then run outside any transaction, and a following CommitTrans or RollbackTrans
            ' returns False. The GetData methods do not roll back. Where the server has already
            ' rolled it back (a deadlock victim, for example), Rollback throws and is ignored.
            If Not _Trans Is Nothing Then
                Try
                    _Trans.Rollback()
                Catch ex2 As Exception
                End Try
                _Trans.Dispose()
                _Trans = Nothing
            End If
            _ErrString = ex.Message.ToString
            _SqlStatus = False
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Runs the command prepared by PrePareQuery or PrePareStoredProcedure. Logging happens before
    ''' execution, so a failing statement is still logged, but inside a transaction the rollback
    ''' below also removes that log row. Returns False without setting ErrString when no command is
    ''' prepared.
    ''' </summary>
    Public Function Query() As Boolean
        Try
            If Not _Cmd Is Nothing Then
                If _LogMode = True Then
                    SetLog()
                End If
                _Cmd.ExecuteNonQuery()
                _SqlStatus = True
                Return True
            Else
                Return False
            End If

        Catch ex As Exception
            If Not _Trans Is Nothing Then
                Try
                    _Trans.Rollback()
                Catch ex2 As Exception
                End Try
                _Trans.Dispose()
                _Trans = Nothing
            End If
            _ErrString = ex.Message.ToString
            _SqlStatus = False
            Return False
        End Try
    End Function


    ''' <summary>
    ''' Reads the output parameter named ReturnValue, which only PrePareStoredProcedure adds. On any
    ''' other command the lookup throws, and the handler rolls back any open transaction and returns
    ''' 0. A real return of 0 and a failure are told apart only by SqlStatus.
    ''' </summary>
    Public Function QueryWithReturnValue() As Integer
        Try
            If Not _Cmd Is Nothing Then
                _Cmd.ExecuteNonQuery()
                _SqlStatus = True
                Return _Cmd.Parameters("ReturnValue").Value
            Else
                Return 0
            End If

        Catch ex As Exception
            If Not _Trans Is Nothing Then
                Try
                    _Trans.Rollback()
                Catch ex2 As Exception
                End Try
                _Trans.Dispose()
                _Trans = Nothing
            End If
            _ErrString = ex.Message.ToString
            _SqlStatus = False
            Return 0
        End Try
    End Function

#End Region

#Region "戻り値指定Execute"

    ''' <summary>
    ''' Fills a new DataTable and returns its first row. The row keeps a reference to its table, so
    ''' the other rows and the columns stay reachable through it. Zero rows and failure both return
    ''' Nothing. Unlike Query, no GetData method rolls back the open transaction on failure.
    ''' </summary>
    Public Function GetDataRow(ByVal sSql As String) As DataRow
        Try
            _Cmd = New SqlCommand(sSql, _Cn)
            If Not _Trans Is Nothing Then
                _Cmd.Transaction = _Trans
            End If
            Dim da As New SqlDataAdapter(_Cmd)
            Dim dt As New DataTable()
            da.Fill(dt)
            da.Dispose()
            ' _Cmd is disposed here but still referenced, so a later parameterless overload would
            ' reuse this disposed command and not a prepared one.
            _Cmd.Dispose()

            _SqlStatus = True
            If dt.Rows.Count = 0 Then
                Return Nothing
            Else
                Return dt.Rows(0)
            End If

        Catch ex As Exception
            _ErrString = ex.Message.ToString
            _SqlStatus = False
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' Returns Nothing when the result has no rows, not an empty table, so callers must test for
    ''' Nothing before reading Rows.
    ''' </summary>
    Public Function GetDataTable(ByVal sSql As String) As DataTable
        Try
            _Cmd = New SqlCommand(sSql, _Cn)
            If Not _Trans Is Nothing Then
                _Cmd.Transaction = _Trans
            End If
            Dim da As New SqlDataAdapter(_Cmd)
            Dim dt As New DataTable()
            da.Fill(dt)
            da.Dispose()
            _Cmd.Dispose()

            _SqlStatus = True
            If dt.Rows.Count = 0 Then
                Return Nothing
            Else
                Return dt
            End If

        Catch ex As Exception
            _ErrString = ex.Message.ToString
            _SqlStatus = False
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' ExecuteScalar reads the first column of the first row. DBNull maps to "". When there are no
    ''' rows, ExecuteScalar gives Nothing, and CType(Nothing, String) returns Nothing, not "". A
    ''' non-string value is converted by CType, so a numeric 12 becomes "12".
    ''' </summary>
    Public Function GetDataString(ByVal sSql As String) As String
        Try
            _Cmd = New SqlCommand(sSql, _Cn)
            If Not _Trans Is Nothing Then
                _Cmd.Transaction = _Trans
            End If
            Dim oData As Object = _Cmd.ExecuteScalar

            _SqlStatus = True
            If TypeOf (oData) Is DBNull Then
                Return ""
            Else
                Return CType(oData, String)
            End If

        Catch ex As Exception
            _ErrString = ex.Message.ToString
            _SqlStatus = False
            Return ""
        End Try
    End Function
    ''' <summary>
    ''' When there are no rows, CType(Nothing, Long) gives 0, the same as for DBNull. A value that
    ''' does not fit in Long throws, and the handler returns 0.
    ''' </summary>
    Public Function GetDataLong(ByVal sSql As String) As Long

        Try
            _Cmd = New SqlCommand(sSql, _Cn)
            If Not _Trans Is Nothing Then
                _Cmd.Transaction = _Trans
            End If
            Dim oData As Object = _Cmd.ExecuteScalar

            _SqlStatus = True
            If TypeOf (oData) Is DBNull Then
                Return 0
            Else
                Return CType(oData, Long)
            End If

        Catch ex As Exception
            _ErrString = ex.Message.ToString
            _SqlStatus = False
            Return 0
        End Try
    End Function
    ''' <summary>
    ''' CType on an Object rounds fractional values to the nearest even integer: 2.5 becomes 2 and
    ''' 3.5 becomes 4. A result outside the Integer range throws, and the handler returns 0.
    ''' </summary>
    Public Function GetDataInteger(ByVal sSql As String) As Integer
        Try
            _Cmd = New SqlCommand(sSql, _Cn)
            If Not _Trans Is Nothing Then
                _Cmd.Transaction = _Trans
            End If
            Dim oData As Object = _Cmd.ExecuteScalar

            _SqlStatus = True
            If TypeOf (oData) Is DBNull Then
                Return 0
            Else
                Return CType(oData, Integer)
            End If

        Catch ex As Exception
            _ErrString = ex.Message.ToString
            _SqlStatus = False
            Return 0
        End Try
    End Function
    Public Function GetDataSingle(ByVal sSql As String) As Single

        Try
            _Cmd = New SqlCommand(sSql, _Cn)
            If Not _Trans Is Nothing Then
                _Cmd.Transaction = _Trans
            End If
            Dim oData As Object = _Cmd.ExecuteScalar

            _SqlStatus = True
            If TypeOf (oData) Is DBNull Then
                Return 0
            Else
                Return CType(oData, Single)
            End If

        Catch ex As Exception
            _ErrString = ex.Message.ToString
            _SqlStatus = False
            Return 0
        End Try
    End Function
    Public Function GetDataDecimal(ByVal sSql As String) As Decimal

        Try
            _Cmd = New SqlCommand(sSql, _Cn)
            If Not _Trans Is Nothing Then
                _Cmd.Transaction = _Trans
            End If
            Dim oData As Object = _Cmd.ExecuteScalar

            _SqlStatus = True
            If TypeOf (oData) Is DBNull Then
                Return 0
            Else
                Return CType(oData, Decimal)
            End If

        Catch ex As Exception
            _ErrString = ex.Message.ToString
            _SqlStatus = False
            Return 0
        End Try
    End Function
    Public Function GetDataDouble(ByVal sSql As String) As Double

        Try
            _Cmd = New SqlCommand(sSql, _Cn)
            If Not _Trans Is Nothing Then
                _Cmd.Transaction = _Trans
            End If
            Dim oData As Object = _Cmd.ExecuteScalar

            _SqlStatus = True
            If TypeOf (oData) Is DBNull Then
                Return 0
            Else
                Return CType(oData, Double)
            End If

        Catch ex As Exception
            _ErrString = ex.Message.ToString
            _SqlStatus = False
            Return 0
        End Try
    End Function
    ''' <summary>
    ''' Both DBNull and no rows give Nothing, which for Date is 01/01/0001 00:00:00. Callers can
    ''' test for that with = Nothing.
    ''' </summary>
    Public Function GetDataDate(ByVal sSql As String) As Date

        Try
            _Cmd = New SqlCommand(sSql, _Cn)
            If Not _Trans Is Nothing Then
                _Cmd.Transaction = _Trans
            End If
            Dim oData As Object = _Cmd.ExecuteScalar

            _SqlStatus = True
            If TypeOf (oData) Is DBNull Then
                Return Nothing
            Else
                Return CType(oData, Date)
            End If

        Catch ex As Exception
            _ErrString = ex.Message.ToString
            _SqlStatus = False
            Return Nothing
        End Try
    End Function

#End Region

#Region "戻り値取り出しオーバーロード"

    ''' <summary>
    ''' From here on, the overloads run the command prepared by PrePareQuery with its AddParm
    ''' parameters. Each behaves like its SQL-text counterpart, except that a missing command sets
    ''' ErrString and SqlStatus and returns the empty result.
    ''' </summary>
    Public Function GetDataRow() As DataRow
        Try
            If Not _Cmd Is Nothing Then
                Dim da As New SqlDataAdapter(_Cmd)
                Dim dt As New DataTable()
                da.Fill(dt)
                da.Dispose()
                ' The prepared command is disposed after the fill, but _Cmd still references it.
                ' Prepare again before running another parameterless call.
                _Cmd.Dispose()

                _SqlStatus = True
                If dt.Rows.Count = 0 Then
                    Return Nothing
                Else
                    Return dt.Rows(0)
                End If
            Else
                _ErrString = "コマンドが設定されていません"
                _SqlStatus = False
                Return Nothing
            End If

        Catch ex As Exception
            _ErrString = ex.Message.ToString
            _SqlStatus = False
            Return Nothing
        End Try
    End Function
    Public Function GetDataTable() As DataTable
        Try
            If Not _Cmd Is Nothing Then
                Dim da As New SqlDataAdapter(_Cmd)
                Dim dt As New DataTable()
                da.Fill(dt)
                da.Dispose()
                _Cmd.Dispose()

                _SqlStatus = True
                If dt.Rows.Count = 0 Then
                    Return Nothing
                Else
                    Return dt
                End If
            Else
                _ErrString = "コマンドが設定されていません"
                _SqlStatus = False
                Return Nothing
            End If

        Catch ex As Exception
            _ErrString = ex.Message.ToString
            _SqlStatus = False
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' Unlike GetDataRow and GetDataTable, the scalar overloads do not dispose the command, so the
    ''' same prepared command and parameters can be run again.
    ''' </summary>
    Public Function GetDataString() As String
        Try
            If Not _Cmd Is Nothing Then
                Dim oData As Object = _Cmd.ExecuteScalar

                _SqlStatus = True
                If TypeOf (oData) Is DBNull Then
                    Return ""
                Else
                    Return CType(oData, String)
                End If
            Else
                _ErrString = "コマンドが設定されていません"
                _SqlStatus = False
                Return ""
            End If
        Catch ex As Exception
            _ErrString = ex.Message.ToString
            _SqlStatus = False
            Return ""
        End Try
    End Function
    Public Function GetDataLong() As Long
        Try
            If Not _Cmd Is Nothing Then
                Dim oData As Object = _Cmd.ExecuteScalar

                _SqlStatus = True
                If TypeOf (oData) Is DBNull Then
                    Return 0
                Else
                    Return CType(oData, Long)
                End If
            Else
                _ErrString = "コマンドが設定されていません"
                _SqlStatus = False
                Return 0
            End If
        Catch ex As Exception
            _ErrString = ex.Message.ToString
            _SqlStatus = False
            Return 0
        End Try
    End Function
    Public Function GetDataDate() As Date
        Try
            If Not _Cmd Is Nothing Then
                Dim oData As Object = _Cmd.ExecuteScalar

                _SqlStatus = True
                If TypeOf (oData) Is DBNull Then
                    Return Nothing
                Else
                    Return CType(oData, Date)
                End If
            Else
                _ErrString = "コマンドが設定されていません"
                _SqlStatus = False
                Return Nothing
            End If
        Catch ex As Exception
            _ErrString = ex.Message.ToString
            _SqlStatus = False
            Return Nothing
        End Try
    End Function
    Public Function GetDataInteger() As Integer
        Try
            If Not _Cmd Is Nothing Then
                Dim oData As Object = _Cmd.ExecuteScalar

                _SqlStatus = True
                If TypeOf (oData) Is DBNull Then
                    Return 0
                Else
                    Return CType(oData, Integer)
                End If
            Else
                _ErrString = "コマンドが設定されていません"
                _SqlStatus = False
                Return 0
            End If
        Catch ex As Exception
            _ErrString = ex.Message.ToString
            _SqlStatus = False
            Return 0
        End Try
    End Function
    Public Function GetDataSingle() As Single
        Try
            If Not _Cmd Is Nothing Then
                Dim oData As Object = _Cmd.ExecuteScalar
                _SqlStatus = True
                If TypeOf (oData) Is DBNull Then
                    Return 0
                Else
                    Return CType(oData, Single)
                End If
            Else
                _ErrString = "コマンドが設定されていません"
                _SqlStatus = False
                Return 0
            End If
        Catch ex As Exception
            _ErrString = ex.Message.ToString
            _SqlStatus = False
            Return 0
        End Try
    End Function
    Public Function GetDataDecimal() As Decimal
        Try
            If Not _Cmd Is Nothing Then
                Dim oData As Object = _Cmd.ExecuteScalar

                _SqlStatus = True
                If TypeOf (oData) Is DBNull Then
                    Return 0
                Else
                    Return CType(oData, Decimal)
                End If
            Else
                _ErrString = "コマンドが設定されていません"
                _SqlStatus = False
                Return 0
            End If
        Catch ex As Exception
            _ErrString = ex.Message.ToString
            _SqlStatus = False
            Return 0
        End Try
    End Function
    Public Function GetDataDouble() As Double
        Try
            If Not _Cmd Is Nothing Then
                Dim oData As Object = _Cmd.ExecuteScalar

                _SqlStatus = True
                If TypeOf (oData) Is DBNull Then
                    Return 0
                Else
                    Return CType(oData, Double)
                End If
            Else
                _ErrString = "コマンドが設定されていません"
                _SqlStatus = False
                Return 0
            End If
        Catch ex As Exception
            _ErrString = ex.Message.ToString
            _SqlStatus = False
            Return 0
        End Try
    End Function

#End Region

#Region "予備実行"

    ''' <summary>
    ''' Only builds the command for the SQL text and enlists it in any open transaction. Nothing
    ''' runs until a parameterless Query or GetData overload is called. Parameters added earlier are
    ''' dropped because _Cmd is replaced.
    ''' </summary>
    Public Function PrePareQuery(ByVal sSql As String) As Boolean
        ' Fails with ErrString set when the constructor could not open the connection or
        ' CloseConnection has already run.
        If _Cn.State = ConnectionState.Open Then


            Try
                _Cmd = New SqlCommand(sSql, _Cn)
                If Not _Trans Is Nothing Then
                    _Cmd.Transaction = _Trans
                End If

                _SqlStatus = True
                Return True
            Catch ex As Exception
                _ErrString = ex.Message.ToString
                _SqlStatus = False
                Return False
            End Try
        Else
            _ErrString = "セッションが開かれていません"
            _SqlStatus = False
            Return False
        End If
    End Function
    ''' <summary>
    ''' Adds an Int parameter named ReturnValue with direction ReturnValue, which receives the
    ''' procedure's RETURN value. Add the procedure's own parameters afterwards with AddParm.
    ''' ExecuteStoredProcedure and QueryWithReturnValue both read ReturnValue by name.
    ''' </summary>
    Public Function PrePareStoredProcedure(ByVal ProcedureName As String) As Boolean
        If _Cn.State = ConnectionState.Open Then
            Try


                _Cmd = New SqlCommand
                If Not _Trans Is Nothing Then
                    _Cmd.Transaction = _Trans
                End If
                _Cmd.Connection = _Cn
                _Cmd.CommandType = CommandType.StoredProcedure
                _Cmd.CommandText = ProcedureName

                Dim sp As New SqlParameter
                sp.Direction = ParameterDirection.ReturnValue
                sp.ParameterName = "ReturnValue"
                sp.SqlDbType = SqlDbType.Int

                _Cmd.Parameters.Add(sp)

                _SqlStatus = True
                Return True
            Catch ex As Exception
                _ErrString = ex.Message.ToString
                _SqlStatus = False
                Return False
            End Try
        Else
            _ErrString = "セッションが開かれていません"
            _SqlStatus = False
            Return False
        End If
    End Function
    ''' <summary>
    ''' Requires a command from PrePareStoredProcedure. On success it clears _Cmd, so the same
    ''' procedure cannot be run again without preparing it. Failures return -1 without rolling back
    ''' any open transaction. A procedure that itself returns -1 is told apart from a failure only
    ''' by SqlStatus.
    ''' </summary>
    Public Function ExecuteStoredProcedure() As Integer
        If Not _Cmd Is Nothing Then
            If _Cmd.CommandType = CommandType.StoredProcedure Then

                Try
                    _Cmd.ExecuteNonQuery()
                    Dim rc As Integer = _Cmd.Parameters("ReturnValue").Value
                    _Cmd = Nothing
                    _SqlStatus = True
                    Return rc    ''0で成功
                Catch ex As Exception

                    _ErrString = ex.Message.ToString
                    _SqlStatus = False
                    Return -1    ''0以外はstoredprocedure内部で設定する
                End Try
            Else
                _ErrString = "StoredProcedureではありません"
                _SqlStatus = False
                Return -1
            End If
        Else
            _ErrString = "コマンドが設定されていません"
            _SqlStatus = False
            Return -1
        End If
    End Function

#End Region

#Region "切断"

    ''' <summary>
    ''' Does nothing when the connection is not open. After closing, every prepare step fails with
    ''' an error, and the object is not reopened in the shown code.
    ''' </summary>
    Public Sub CloseConnection()
        If Me._Cn.State = ConnectionState.Open Then
            Me._Cn.Close()
        End If
    End Sub

#End Region

#Region "Log設定"

    Private Sub SetLog(Optional ByVal s As String = "")
        Try
            If s = "" Then
                s = _Cmd.CommandText
            End If
            If Not _Cmd.Parameters Is Nothing Then
                Dim p As SqlClient.SqlParameter
                ' For a stored procedure command this includes the ReturnValue parameter, whose
                ' value is still empty when Query() logs before execution.
                For Each p In _Cmd.Parameters
                    s = s & vbNewLine
                    s = s & p.ParameterName & "=" & Convert.ToString(p.Value)
                Next
            End If
            Dim _Cmd2 As New SqlClient.SqlCommand("INSERT INTO LOG (TOROKUBI , SQL) VALUES (@1,@2)", _Cn)
            _Cmd2.Parameters.Add("@1", SqlDbType.DateTime).Value = Now
            _Cmd2.Parameters.Add("@2", SqlDbType.Text).Value = s
            If Not _Trans Is Nothing Then
                _Cmd2.Transaction = _Trans
            End If
            _Cmd2.ExecuteNonQuery()
            _Cmd2 = Nothing
        Catch ex2 As Exception
        End Try
    End Sub

#End Region

End Class
