' Regist (SOAP client) against the stand-in registration server stubs/T4R, started with mono.
Public Class RegistTests

    ''' <summary>
    ''' Appended to every URL the tests build, after host and port.
    ''' </summary>
    Private Const Path As String = "/T4R/Regist.asmx"

    ' A port nothing listens on at the moment.
    Private Shared Function FreePort() As Integer
        ' Port 0 lets the system pick a free ephemeral port. It is released at once, so another
        ' process could take it before use.
        Dim Probe As Net.Sockets.TcpListener = Net.Sockets.TcpListener.Create(0)
        Probe.Start()
        Dim Port As Integer = CType(Probe.LocalEndpoint, Net.IPEndPoint).Port
        Probe.Stop()
        Return Port
    End Function

    ' Starts the built stand-in as a user would and waits until it listens; returns its URL.
    Private Shared Function StartStandIn(ByRef Server As Process) As String
        Dim Port As Integer = FreePort()
        ' Runs T4R.exe from the test output folder, with the port as its only argument.
        Dim Info As New ProcessStartInfo("mono", """" & IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "T4R.exe") & """ " & Port)
        Info.UseShellExecute = False
        Info.RedirectStandardOutput = True
        ' A fresh, empty Mono registry folder for each start, so the server reads no registry
        ' state left by other runs.
        Info.EnvironmentVariables("MONO_REGISTRY_PATH") = IO.Directory.CreateDirectory(IO.Path.Combine(IO.Path.GetTempPath(), IO.Path.GetRandomFileName())).FullName
        Server = Process.Start(Info)
        ' ReadLine blocks until the server prints its first line, so no request is sent before it
        ' listens.
        Assert.StartsWith("T4R stand-in listening", Server.StandardOutput.ReadLine())
        Return "http://localhost:" & Port & Path
    End Function

    Private Shared Function Register(ByVal Client As Regist) As String
        Return Client.Tatsujin4Regist("Iin", "100-0001", "J1", "J2", "J3", "Tel", "Fax", "Pid", "Tid", "PC", "Mem", "CPU", "UPID")
    End Function

    <Fact>
    Public Sub SynchronousCallsReachTheServiceAndRegistrationIsRefused()
        Dim Server As Process = Nothing
        Dim Client As New Regist()
        Try
            Client.Url = StartStandIn(Server)
            Assert.Equal("Hello World", Client.HellowWorld())
            ' This server refuses registration by returning an empty string.
            Assert.Equal("", Register(Client))
        Finally
            ' Killed in Finally so the server process does not outlive a failing assertion.
            If Server IsNot Nothing Then Server.Kill()
        End Try
    End Sub

    ' Starts both asynchronous calls and waits for their Completed events.
    Private Shared Sub CallBothAsync(ByVal Client As Regist, ByRef Hello As HellowWorldCompletedEventArgs, ByRef Reg As Tatsujin4RegistCompletedEventArgs)
        ' Locals are used because a VB lambda cannot capture the ByRef parameters. They are copied
        ' out after the wait.
        Dim H As HellowWorldCompletedEventArgs = Nothing
        Dim R As Tatsujin4RegistCompletedEventArgs = Nothing
        Dim Done As New Threading.CountdownEvent(2)
        AddHandler Client.HellowWorldCompleted, Sub(s, e)
                                                     H = e
                                                     Done.Signal()
                                                 End Sub
        AddHandler Client.Tatsujin4RegistCompleted, Sub(s, e)
                                                        R = e
                                                        Done.Signal()
                                                    End Sub
        Client.HellowWorldAsync("h")
        Client.Tatsujin4RegistAsync("Iin", "100-0001", "J1", "J2", "J3", "Tel", "Fax", "Pid", "Tid", "PC", "Mem", "CPU", "UPID", "r")
        ' The 30-second limit turns a lost Completed event into a failed assertion instead of a
        ' hung test.
        Assert.True(Done.Wait(30000))
        Hello = H
        Reg = R
    End Sub

    <Fact>
    Public Sub AsynchronousCallsRaiseTheirCompletedEvents()
        Dim Server As Process = Nothing
        Dim Client As New Regist()
        Dim Hello As HellowWorldCompletedEventArgs = Nothing
        Dim Reg As Tatsujin4RegistCompletedEventArgs = Nothing
        Try
            Client.Url = StartStandIn(Server)
            CallBothAsync(Client, Hello, Reg)
        Finally
            If Server IsNot Nothing Then Server.Kill()
        End Try
        ' Assertions run after Finally; the event args were captured before the server was killed.
        Assert.Equal("h", Hello.UserState)
        Assert.Equal("Hello World", Hello.Result)
        Assert.Equal("r", Reg.UserState)
        Assert.Equal("", Reg.Result)
    End Sub

    <Fact>
    Public Sub WithoutServerTheCompletedEventCarriesTheErrorAndResultThrows()
        Dim Client As New Regist()
        Dim Hello As HellowWorldCompletedEventArgs = Nothing
        Dim Reg As Tatsujin4RegistCompletedEventArgs = Nothing
        ' FreePort released the port, so nothing listens there and both calls fail with a
        ' connection error.
        Client.Url = "http://localhost:" & FreePort() & Path
        CallBothAsync(Client, Hello, Reg)
        Assert.IsType(Of Net.WebException)(Hello.Error)
        Assert.IsType(Of Net.WebException)(Reg.Error)
        ' AsyncCompletedEventArgs rethrows Error, wrapped in TargetInvocationException, when
        ' Result is read.
        Assert.Throws(Of Reflection.TargetInvocationException)(Function() Hello.Result)
        Assert.Throws(Of Reflection.TargetInvocationException)(Function() Reg.Result)
    End Sub

    ' The setting's default URL is on localhost with a port of 1024 or more, so the constructor
    ' turns default credentials on; a later URL that is not local (other host, or a port below
    ' 1024) turns them off. No request is sent.
    <Theory>
    <InlineData("http://LOCALHOST:1024/T4R/Regist.asmx", True)>
    <InlineData("http://localhost:1023/T4R/Regist.asmx", False)>
    <InlineData("http://t4r.example/T4R/Regist.asmx", False)>
    Public Sub UrlChangeKeepsDefaultCredentialsOnlyOnLocalhost(ByVal Url As String, ByVal Expected As Boolean)
        ' The cases show the host compared case-insensitively and 1024 as the lowest port that
        ' still counts as local.
        Dim Client As New Regist()
        Assert.True(Client.UseDefaultCredentials)
        Client.Url = Url
        Assert.Equal(Expected, Client.UseDefaultCredentials)
    End Sub

    <Fact>
    Public Sub ExplicitCredentialsStayAsSetWhenUrlChanges()
        Dim Client As New Regist()
        ' Setting the property directly, even to the value the constructor chose, makes the later
        ' non-local URL leave it unchanged.
        Client.UseDefaultCredentials = True
        Client.Url = "http://t4r.example/T4R/Regist.asmx"
        Assert.True(Client.UseDefaultCredentials)
    End Sub

End Class
