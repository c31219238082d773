' 006 (the updater) started with mono as a user starts it. The NDF folder holds SYS\T, SYS\C and
' SYS\S; their files go over read-only ones in the PLUS4 install folder, the common folder and the
' working folder (the System folder under Mono). SYS\S brings the Regsvr32.exe stand-in and one
' file that 005's Regedll.exe, run from the common folder, then registers. The tests stay in one
' class, run one at a time: one of them keeps a process named tatsujin, which 006 waits for.
Public Class UpdateTests

    Private Const Regedll As String = "達人プラス必要ファイルをコンピュータに登録します"
    Private Const Done As String = "何かキーを押してください"

    Private Shared Sub Setup(ByVal r As Run)
        r.Put("ndf/SYS/T/a.dat", "T")
        r.Put("ndf/SYS/C/c.dat", "C")
        r.Put("ndf/SYS/S/Sstabs2.ocx", "S")
        r.Copy("ndf/SYS/S/Regsvr32.exe")
        r.Put("t4/a.dat", ReadOnly:=True)
        r.Copy("t4/Tatsujin.exe")
        r.Put("com/c.dat", ReadOnly:=True)
        r.Copy("com/Regedll.exe", "Regedll.exe")
        r.Put("sys/Sstabs2.ocx", ReadOnly:=True)
        r.Reg(Run.SetValue("SOFTWARE\Cyvinex\NDF", "Folder", r.Dir("ndf")) &
              Run.SetValue("SOFTWARE\Cyvinex\PLUS4", "InstallDir", r.Dir("t4")) &
              Run.SetValue("SOFTWARE\Cyvinex\Common", "CommonFolder", r.Dir("com")))
    End Sub

    Private Shared Sub AssertCopied(ByVal r As Run)
        Assert.Equal("T", File.ReadAllText(Path.Combine(r.Root, "t4/a.dat")))
        Assert.Equal("C", File.ReadAllText(Path.Combine(r.Root, "com/c.dat")))
        Assert.Equal("S", File.ReadAllText(Path.Combine(r.Root, "sys/Sstabs2.ocx")))
    End Sub

    <Fact>
    Public Sub CopiesRegistersAndStartsTatsujinAfterEnter()
        Using r As New Run
            Setup(r)
            r.Start("Cyvinex.exe", r.Dir("sys"), r.Dir("win"))
            Assert.True(r.Prints(Done), r.Printed())
            ' The completion screen waits for Enter; only then is Tatsujin.exe started.
            Assert.False(r.P.WaitForExit(500))
            Assert.False(File.Exists(Path.Combine(r.Root, "t4/tool.log")))
            r.Finish()

            AssertCopied(r)
            Assert.Contains(Regedll, r.Printed())
            Assert.Equal({"Regsvr32.exe" & vbTab & "/s" & vbTab & "Sstabs2.ocx"}, Run.Log(r.Dir("sys"), 1))
            Assert.Equal({"Tatsujin.exe"}, Run.Log(r.Dir("t4"), 1))
        End Using
    End Sub

    ' With four arguments Regedll.exe is started as the user in the second with the password in
    ' the fourth (Mono ignores user, password and domain, and starts it as the current user); an
    ' empty password, or another count of arguments, runs no Regedll.exe.
    <Theory>
    <InlineData("/u someone /p secret", True)>
    <InlineData("/u someone /p """"", False)>
    <InlineData("/u someone /p", False)>
    Public Sub RunsRegedllAsUserWithFourArguments(ByVal Args As String, ByVal Runs As Boolean)
        Using r As New Run
            Setup(r)
            r.Start("Cyvinex.exe", r.Dir("sys"), r.Dir("win"), Args)
            r.Finish()

            AssertCopied(r)
            Assert.Equal(Runs, r.Printed().Contains(Regedll))
            Assert.Contains(Done, r.Printed())
        End Using
    End Sub

    <Fact>
    Public Sub WaitsWhileTatsujinRuns()
        Using r As New Run, Tatsujin As Process = Process.Start(r.Copy("tatsujin", "/bin/sleep"), "60")
            Try
                Setup(r)
                r.Start("Cyvinex.exe", r.Dir("sys"), r.Dir("win"))
                Threading.Thread.Sleep(2000)
                Assert.False(r.P.HasExited, r.Printed())
                Assert.DoesNotContain("****", r.Printed())
                Assert.Equal("old", File.ReadAllText(Path.Combine(r.Root, "t4/a.dat")))

                Tatsujin.Kill()
                Tatsujin.WaitForExit()
                r.Finish()
                AssertCopied(r)
            Finally
                If Not Tatsujin.HasExited Then Tatsujin.Kill()
            End Try
        End Using
    End Sub

End Class
