' One run of a built program (005 or 006) with mono, as a user starts it, in folders of its own
' under Root and with its own Mono registry (Root/registry). Shared by the tests of 005 and 006.
Public Class Run
    Implements IDisposable

    Public Shared ReadOnly Bin As String = AppDomain.CurrentDomain.BaseDirectory
    Public ReadOnly Root As String = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())).FullName
    Public ReadOnly Output As New StringBuilder
    Public P As Process

    ' The folder Name under Root, made if missing.
    Public Function Dir(ByVal Name As String) As String
        Return Directory.CreateDirectory(Path.Combine(Root, Name)).FullName
    End Function

    ' Writes Text to the file Name under Root; ReadOnly marks it read-only.
    Public Function Put(ByVal Name As String, Optional ByVal Text As String = "old", Optional ByVal [ReadOnly] As Boolean = False) As String
        Dim f As String = Path.Combine(Root, Name)
        Directory.CreateDirectory(Path.GetDirectoryName(f))
        File.WriteAllText(f, Text)
        If [ReadOnly] Then File.SetAttributes(f, FileAttributes.ReadOnly)
        Return f
    End Function

    ' Copies From (a file of the test folder, the stand-in by default, or a full path) to Name under
    ' Root, executable.
    Public Function Copy(ByVal Name As String, Optional ByVal From As String = "Tool.exe") As String
        Dim f As String = Put(Name)
        File.Copy(Path.Combine(Bin, From), f, True)
        Process.Start("chmod", "+x """ & f & """").WaitForExit()
        Return f
    End Function

    ' A statement setting HKEY_LOCAL_MACHINE\Key Name=Value, for Reg.
    Public Shared Function SetValue(ByVal Key As String, ByVal Name As String, ByVal Value As String) As String
        Return String.Format("Microsoft.Win32.Registry.SetValue(@""HKEY_LOCAL_MACHINE\{0}"", ""{1}"", @""{2}"");", Key, Name, Value) & vbLf
    End Function

    ' Runs C# statements with csharp on this run's registry; returns what they print.
    Public Function Reg(ByVal Code As String) As String
        Dim f As String = Put("reg.cs", Code)
        Dim Info As New ProcessStartInfo("csharp", """" & f & """")
        Info.UseShellExecute = False
        Info.RedirectStandardOutput = True
        Info.EnvironmentVariables("MONO_REGISTRY_PATH") = Path.Combine(Root, "registry")
        Using c As Process = Process.Start(Info)
            Dim s As String = c.StandardOutput.ReadToEnd()
            c.WaitForExit()
            Return s.Trim()
        End Using
    End Function

    ' Starts the program Exe of the test folder with mono in the folder Cwd; windir is Windir.
    Public Sub Start(ByVal Exe As String, ByVal Cwd As String, ByVal Windir As String, Optional ByVal Args As String = "")
        Dim Info As New ProcessStartInfo("mono", """" & Path.Combine(Bin, Exe) & """ " & Args)
        Info.UseShellExecute = False
        Info.WorkingDirectory = Cwd
        Info.RedirectStandardInput = True
        Info.RedirectStandardOutput = True
        Info.RedirectStandardError = True
        Info.StandardOutputEncoding = Encoding.UTF8
        Info.EnvironmentVariables("MONO_IOMAP") = "all"
        Info.EnvironmentVariables("MONO_REGISTRY_PATH") = Path.Combine(Root, "registry")
        Info.EnvironmentVariables("LANG") = "C.UTF-8"
        Info.EnvironmentVariables("windir") = Windir
        P = New Process With {.StartInfo = Info}
        AddHandler P.OutputDataReceived, AddressOf Got
        AddHandler P.ErrorDataReceived, AddressOf Got
        P.Start()
        P.BeginOutputReadLine()
        P.BeginErrorReadLine()
    End Sub

    Private Sub Got(ByVal sender As Object, ByVal e As DataReceivedEventArgs)
        SyncLock Output
            Output.AppendLine(e.Data)
        End SyncLock
    End Sub

    ' What the program has printed so far.
    Public Function Printed() As String
        SyncLock Output
            Return Output.ToString()
        End SyncLock
    End Function

    ' Waits up to 30 s until the program has printed Text.
    Public Function Prints(ByVal Text As String) As Boolean
        Dim sw As Stopwatch = Stopwatch.StartNew()
        Do Until Printed().Contains(Text) OrElse sw.ElapsedMilliseconds > 30000
            Threading.Thread.Sleep(50)
        Loop
        Return Printed().Contains(Text)
    End Function

    ' Types Input (Enter by default) and waits for the program to end.
    Public Sub Finish(Optional ByVal Input As String = vbLf)
        P.StandardInput.Write(Input)
        P.StandardInput.Close()
        Assert.True(P.WaitForExit(60000), Printed())
        P.WaitForExit()
    End Sub

    ' The lines of tool.log, the stand-ins' record in Folder, once there are Count of them (30 s at
    ' most); then a second more, so that a line too many shows too.
    Public Shared Function Log(ByVal Folder As String, ByVal Count As Integer) As String()
        Dim f As String = Path.Combine(Folder, "tool.log")
        Dim sw As Stopwatch = Stopwatch.StartNew()
        Do Until (File.Exists(f) AndAlso File.ReadAllLines(f).Length >= Count) OrElse sw.ElapsedMilliseconds > 30000
            Threading.Thread.Sleep(100)
        Loop
        Threading.Thread.Sleep(1000)
        Return If(File.Exists(f), File.ReadAllLines(f), New String() {})
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        If P IsNot Nothing AndAlso Not P.HasExited Then P.Kill()
        Try
            Directory.Delete(Root, True)
        Catch ex As IOException
        End Try
    End Sub

End Class
