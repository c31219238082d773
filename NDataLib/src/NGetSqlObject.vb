''' <summary>
''' Turns values read from a database into plain ones: a NULL (DBNull) gives "", 0 or Nothing.
''' </summary>
Public Class NGetSqlObject

    Public Shared Function SetString(ByVal Data As Object) As String
        If Data Is Nothing OrElse TypeOf Data Is DBNull Then
            Return ""
        End If
        Return CStr(Data)
    End Function

    Public Shared Function SetInteger(ByVal Data As Object) As Integer
        If Data Is Nothing OrElse TypeOf Data Is DBNull Then
            Return 0
        End If
        Return CInt(Data)
    End Function

    Public Shared Function SetDate(ByVal Data As Object) As Date
        If Data Is Nothing OrElse TypeOf Data Is DBNull Then
            Return Nothing
        End If
        Return CDate(Data)
    End Function

    ''' <summary>
    ''' Makes a string safe inside a '...' SQL literal by doubling each single quote.
    ''' </summary>
    Public Shared Function SetStrData(ByVal Data As String) As String
        Return Replace(Data, "'", "''")
    End Function

End Class
