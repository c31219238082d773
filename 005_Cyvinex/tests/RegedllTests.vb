' 005 (Regedll.exe) started with mono as a user starts it. The working folder stands for the
' System folder (GetFolderPath(System) and (CommonProgramFiles) are "" under Mono), and holds the
' Regsvr32.exe stand-in; windir holds Microsoft.NET\Framework\v2.0.50727\ngen.exe.
Public Class RegedllTests

    Private Const RunKey As String = "Software\Microsoft\Windows\CurrentVersion\Run"

    <Fact>
    Public Sub RegistersFilesNgensProgramsAndRemovesRunValues()
        Using r As New Run
            Dim Sys As String = r.Dir("sys")
            r.Copy("sys/Regsvr32.exe")
            ' The first, a middle and the last file of the list, one file not on it, the file to
            ' unregister, and vfpoledb.dll: CommonProgramFiles is "", so the code asks for the
            ' relative name System\Ole DB\vfpoledb.dll, found under Mono only as a file of that name.
            For Each f As String In {"Sstabs2.ocx", "DllMonshin.dll", "Time70.ocx", "other.dll", "ltmm15_n.dll", "System\Ole DB\vfpoledb.dll"}
                r.Put(Path.Combine("sys", f))
            Next
            Dim Ngen As String = r.Dir("win/Microsoft.NET/Framework/v2.0.50727")
            r.Copy("win/Microsoft.NET/Framework/v2.0.50727/ngen.exe")
            Dim Ins As String = r.Dir("inst dir"), Com As String = r.Dir("com")
            r.Reg(Run.SetValue("SOFTWARE\Cyvinex\PLUS3", "InstallDir", Ins) &
                  Run.SetValue("SOFTWARE\Cyvinex\Common", "CommonFolder", Com) &
                  Run.SetValue(RunKey, "CyvinexCommonSystem", "a") &
                  Run.SetValue(RunKey, "CyvinexCommonSystemAutoBackUp", "b") &
                  Run.SetValue(RunKey, "CyvinexCommonSystemMirrorBackUp", "c") &
                  Run.SetValue(RunKey, "Other", "d"))

            r.Start("Regedll.exe", Sys, Path.Combine(r.Root, "win"))
            r.Finish()

            Dim Reg() As String = Run.Log(Sys, 5)
            Array.Sort(Reg, StringComparer.Ordinal)
            Assert.Equal({"Regsvr32.exe" & vbTab & "/s" & vbTab & "DllMonshin.dll",
                          "Regsvr32.exe" & vbTab & "/s" & vbTab & "Sstabs2.ocx",
                          "Regsvr32.exe" & vbTab & "/s" & vbTab & "System\Ole DB\vfpoledb.dll",
                          "Regsvr32.exe" & vbTab & "/s" & vbTab & "Time70.ocx",
                          "Regsvr32.exe" & vbTab & "/u" & vbTab & "/s" & vbTab & "ltmm15_n.dll"}, Reg)
            ' ngen install runs one after another, each waited for: the install folder's programs
            ' first, a path with a space as one argument.
            Dim Expected As New List(Of String)
            For Each e As String In {"Tatsujin.exe", "PlusFS.exe", "YoshidaHdd.exe"}
                Expected.Add("ngen.exe" & vbTab & "install" & vbTab & Path.Combine(Ins, e))
            Next
            For Each e As String In {"DataUtirity.exe", "DataUtirityAuto.exe", "Reset.exe", "NDFChange.exe", "NDFMove.exe", "NDFChange.exe", "ScreenChange.exe", "Pis.exe"}
                Expected.Add("ngen.exe" & vbTab & "install" & vbTab & Path.Combine(Com, e))
            Next
            Assert.Equal(Expected, File.ReadAllLines(Path.Combine(Ngen, "tool.log")))
            Assert.Equal("Other", r.Reg("Console.WriteLine(string.Join("","", Microsoft.Win32.Registry.LocalMachine.OpenSubKey(@""" & RunKey & """).GetValueNames()));"))
        End Using
    End Sub

    ' Without ltmm15_n.dll, vfpoledb.dll and ngen.exe those steps are skipped, and the run goes on.
    <Fact>
    Public Sub SkipsStepsWhoseFilesAreMissing()
        Using r As New Run
            Dim Sys As String = r.Dir("sys")
            r.Copy("sys/Regsvr32.exe")
            r.Put("sys/Sstabs2.ocx")
            r.Reg(Run.SetValue(RunKey, "CyvinexCommonSystem", "a"))

            r.Start("Regedll.exe", Sys, r.Dir("win"))
            r.Finish()

            Assert.Equal(0, r.P.ExitCode)
            Assert.Equal({"Regsvr32.exe" & vbTab & "/s" & vbTab & "Sstabs2.ocx"}, Run.Log(Sys, 1))
            Assert.DoesNotContain("vfpoledb", r.Printed())
            Assert.DoesNotContain("Tatsujin.exe", r.Printed())
            Assert.Equal("", r.Reg("Console.WriteLine(string.Join("","", Microsoft.Win32.Registry.LocalMachine.OpenSubKey(@""" & RunKey & """).GetValueNames()));"))
        End Using
    End Sub

End Class
