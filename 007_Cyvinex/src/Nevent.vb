Imports System.Diagnostics

Public Class NEvent

    ''' <summary>
    ''' Writes Msg as an Information entry under source name Svce; any exception is swallowed and
    ''' reported as False.
    ''' </summary>
    Public Shared Function SetEventLog(ByVal Svce As String, ByVal Msg As String) As Boolean

        Try

            System.Diagnostics.EventLog.WriteEntry(Svce, Msg, EventLogEntryType.Information)

            Return True

        Catch ex As Exception

            Return False

        End Try

    End Function

End Class
