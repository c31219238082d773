' Calls the registration service through Regist, first synchronously, then asynchronously.
' App.config points the setting PlusFS_T4R_Regist at the service (here: the stand-in stubs/T4R).
Module T4RExample

    ''' <summary>
    ''' Starts at 2, one Signal per Completed handler, so Wait returns only when both asynchronous
    ''' calls have reported, successfully or not.
    ''' </summary>
    Private Done As New Threading.CountdownEvent(2)

    Sub Main()
        Dim Client As New Cyvinex.T4R.Regist()
        Console.WriteLine("Url: " & Client.Url)
        Console.WriteLine("HellowWorld: " & Client.HellowWorld())
        Console.WriteLine("Tatsujin4Regist: """ & Client.Tatsujin4Regist("Example Clinic", "100-0001", "Tokyo", "Chiyoda", "1-1", "03-0000-0000", "03-0000-0001", "PID", "TID", Environment.MachineName, "8192", "CPU", "UPID") & """")

        AddHandler Client.HellowWorldCompleted, AddressOf HellowWorldCompleted
        AddHandler Client.Tatsujin4RegistCompleted, AddressOf Tatsujin4RegistCompleted
        ' The last argument is the user state. It returns as e.UserState and labels each printed
        ' line.
        Client.HellowWorldAsync("hello")
        Client.Tatsujin4RegistAsync("Example Clinic", "100-0001", "Tokyo", "Chiyoda", "1-1", "03-0000-0000", "03-0000-0001", "PID", "TID", Environment.MachineName, "8192", "CPU", "UPID", "regist")
        ' Without this wait, Main would return and the process could end before either Completed
        ' event runs.
        Done.Wait()
    End Sub

    Private Sub HellowWorldCompleted(ByVal sender As Object, ByVal e As Cyvinex.T4R.HellowWorldCompletedEventArgs)
        ' e.Result is read only when Error is Nothing; RegistTests shows that Result throws
        ' otherwise.
        If e.Error Is Nothing Then
            Console.WriteLine("HellowWorldCompleted (" & CStr(e.UserState) & "): " & e.Result)
        Else
            Console.WriteLine("HellowWorldCompleted (" & CStr(e.UserState) & ") failed: " & e.Error.Message)
        End If
        Done.Signal()
    End Sub

    Private Sub Tatsujin4RegistCompleted(ByVal sender As Object, ByVal e As Cyvinex.T4R.Tatsujin4RegistCompletedEventArgs)
        If e.Error Is Nothing Then
            Console.WriteLine("Tatsujin4RegistCompleted (" & CStr(e.UserState) & "): """ & e.Result & """")
        Else
            Console.WriteLine("Tatsujin4RegistCompleted (" & CStr(e.UserState) & ") failed: " & e.Error.Message)
        End If
        Done.Signal()
    End Sub

End Module
