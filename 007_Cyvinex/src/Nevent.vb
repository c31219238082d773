Imports System.Diagnostics

Public Class NEvent

    Public Shared Function SetEventLog(ByVal Svce As String, ByVal Msg As String) As Boolean

        Dim e As System.Diagnostics.EventLogEntryType

        Try

            e = EventLogEntryType.Information

            System.Diagnostics.EventLog.WriteEntry(Svce, Msg, e)

            Return True

        Catch ex As Exception

            Return False

        End Try

    End Function

End Class
