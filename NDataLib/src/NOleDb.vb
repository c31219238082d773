''' <summary>
''' OLE DB (Jet .mdb) twin of NSql: connects in the constructor and never throws, so check Status
''' after construction. Each call runs one SQL text on the open connection.
''' </summary>
Public Class NOleDb

#Region "プロパティ"
    ''' <summary>
    ''' Set only by the constructor's connection attempt.
    ''' </summary>
    Public ReadOnly Property Status As Boolean
        Get
            Return _Status
        End Get
    End Property
#End Region

    Private _Cn As OleDbConnection
    Private _Status As Boolean = False
    Private _ConString As String
    Private _Cmd As OleDbCommand

#Region "コンストラクタ"

    Public Sub New(ByVal ConString As String)
        Me._ConString = ConString
        Connect()
    End Sub
    Private Sub Connect()
        Me._Cn = New OleDbConnection()
        Me._Cn.ConnectionString = _ConString
        Try
            Me._Cn.Open()
            Me._Status = True
        Catch ex As Exception

            Me._Status = False
            Exit Sub
        End Try

    End Sub

#End Region

#Region "一件or集合Execute"

    Public Function Query(ByVal sSql As String) As Boolean
        Try
            _Cmd = New OleDbCommand(sSql, _Cn)
            _Cmd.ExecuteNonQuery()
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

#End Region

#Region "戻り値指定Execute"

    ''' <summary>
    ''' Returns only the first row. An empty result and an error both return Nothing.
    ''' </summary>
    Public Function GetDataRow(ByVal sSql As String) As DataRow
        Try
            _Cmd = New OleDbCommand(sSql, _Cn)
            Dim da As New OleDbDataAdapter(_Cmd)
            Dim dt As New DataTable()
            da.Fill(dt)
            da.Dispose()
            _Cmd.Dispose()

            If dt.Rows.Count = 0 Then
                Return Nothing
            Else
                Return dt.Rows(0)
            End If

        Catch ex As Exception
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' A database NULL gives "". No rows at all gives Nothing, as in NSql.
    ''' </summary>
    Public Function GetDataString(ByVal sSql As String) As String
        Try
            _Cmd = New OleDbCommand(sSql, _Cn)
            Dim oData As Object = _Cmd.ExecuteScalar

            If TypeOf (oData) Is DBNull Then
                Return ""
            Else
                Return CType(oData, String)
            End If

        Catch ex As Exception
            Return ""
        End Try
    End Function
    ''' <summary>
    ''' NULL, no rows and errors all give 0.
    ''' </summary>
    Public Function GetDataInteger(ByVal sSql As String) As Integer
        Try
            _Cmd = New OleDbCommand(sSql, _Cn)
            Dim oData As Object = _Cmd.ExecuteScalar

            If TypeOf (oData) Is DBNull Then
                Return 0
            Else
                Return CType(oData, Integer)
            End If

        Catch ex As Exception
            Return 0
        End Try
    End Function

#End Region

#Region "接続"

    Public Sub CloseConnection()
        If Me._Cn.State = ConnectionState.Open Then
            Me._Cn.Close()
        End If
    End Sub

#End Region

End Class
