' Stand-in for Jet / OLE DB (System.Data.OleDb), which Mono lacks: only the members NDataLib's
' NOleDb calls, working over SQLite through Mono's Mono.Data.Sqlite. "data source=" in the
' connection string names the database file, which must exist; other keys are ignored. A Jet
' date literal #yyyy/MM/dd# becomes the text 'yyyy-MM-dd HH:mm:ss' that dates are stored as.

Namespace Global.System.Data.OleDb

    Friend Class OleDbConnection
        Friend Cn As SqliteConnection
        Public Property ConnectionString As String

        Public ReadOnly Property State As ConnectionState
            Get
                If Cn Is Nothing Then Return ConnectionState.Closed
                Return Cn.State
            End Get
        End Property

        Public Sub Open()
            Dim File As String = ""
            For Each Part As String In ConnectionString.Split(";"c)
                Dim p As Integer = Part.IndexOf("="c)
                If p > 0 AndAlso String.Equals(Part.Substring(0, p).Trim(), "data source", StringComparison.OrdinalIgnoreCase) Then
                    File = Part.Substring(p + 1).Trim()
                End If
            Next
            If Not Global.System.IO.File.Exists(File) Then
                Throw New InvalidOperationException("Database file not found: " & File)
            End If
            Cn = New SqliteConnection("Data Source=" & File)
            Cn.Open()
        End Sub

        Public Sub Close()
            Cn.Close()
        End Sub
    End Class

    Friend Class OleDbCommand
        Friend Cmd As SqliteCommand

        Public Sub New(ByVal CommandText As String, ByVal Connection As OleDbConnection)
            Cmd = New SqliteCommand(Regex.Replace(CommandText, "#(\d{4})/(\d{1,2})/(\d{1,2})#",
                Function(m) String.Format("'{0:D4}-{1:D2}-{2:D2} 00:00:00'", CInt(m.Groups(1).Value), CInt(m.Groups(2).Value), CInt(m.Groups(3).Value))),
                Connection.Cn)
        End Sub

        Public Function ExecuteNonQuery() As Integer
            Return Cmd.ExecuteNonQuery()
        End Function

        Public Function ExecuteScalar() As Object
            Return Cmd.ExecuteScalar()
        End Function

        Public Sub Dispose()
            Cmd.Dispose()
        End Sub
    End Class

    Friend Class OleDbDataAdapter
        Private Da As SqliteDataAdapter

        Public Sub New(ByVal SelectCommand As OleDbCommand)
            Da = New SqliteDataAdapter(SelectCommand.Cmd)
        End Sub

        Public Function Fill(ByVal Table As DataTable) As Integer
            Return Da.Fill(Table)
        End Function

        Public Sub Dispose()
            Da.Dispose()
        End Sub
    End Class

End Namespace
