' 004 のクラスを順に呼び、結果を表示する例
' 引数: <商品番号> <PID> <文字列> <郵便番号> <誕生日> <コピー元フォルダ> <コピー先フォルダ>
Module Program

    <STAThread>
    Sub Main(ByVal CmdArgs() As String)
        ' Seven arguments are needed because CmdArgs(3) to CmdArgs(6) are read below. Fewer ends
        ' the program with exit code 2.
        If CmdArgs.Length < 7 Then
            Console.WriteLine("usage: Cyvinex004.Example.exe <product no> <PID> <text> <postal code> <birthday> <source folder> <target folder>")
            Environment.Exit(2)
        End If
        Dim ProductNo As String = CmdArgs(0), Pid As String = CmdArgs(1), Text As String = CmdArgs(2)

        ' ダイアログ: チェックを付けて OK で FineBackUpReCheck が False になる
        Console.WriteLine("FineBackUpReCheck before: " & ModAll.FineBackUpReCheck)
        ' ShowDialog is modal. Using disposes the form after it returns, before the flag is
        ' printed again.
        Using f As New FrmFineBackUpCheck
            Console.WriteLine("dialog: " & f.ShowDialog().ToString())
        End Using
        Console.WriteLine("FineBackUpReCheck after: " & ModAll.FineBackUpReCheck)

        ' ライセンス
        Console.WriteLine("CheckPid: " & NProductLicense.CheckPid(ProductNo, Pid))
        ' Without explicit keys, LibraryTests shows the keys coming from the drive serial. Any
        ' exception is printed and the example goes on.
        Try
            Dim TryCode As String = NProductLicense.MakeTryCode(Pid, False)
            Console.WriteLine("MakeTryCode: " & TryCode)
            Console.WriteLine("MakeUketsukeCode: " & NProductLicense.MakeUketsukeCode(TryCode))
        Catch ex As Exception
            Console.WriteLine("MakeTryCode: " & ex.Message)
        End Try

        ' 文字列
        Console.WriteLine("LenMbcs: " & NStr.LenMbcs(Text))
        Console.WriteLine("SizeChange(6): " & NStr.SizeChange(Text, 6))
        Console.WriteLine("StrSetCrlf(6): " & Replace(NStr.StrSetCrlf(Text, 6), vbCrLf, " | "))
        Console.WriteLine("CheckYubin: " & NStr.CheckYubin(CmdArgs(3)))
        ' CDate parses with the current culture; text it cannot read throws and ends the program.
        Console.WriteLine("GetAge: " & NStr.GetAge(CDate(CmdArgs(4))))
        Console.WriteLine("GetLastDay: " & NStr.GetLastDay(CDate(CmdArgs(4))).ToString("yyyy/MM/dd"))

        ' システム情報 (My.User はスレッドのプリンシパルを読む: ログインユーザーを設定する)
        Threading.Thread.CurrentPrincipal = New Security.Principal.GenericPrincipal(New Security.Principal.GenericIdentity(Environment.UserName), Nothing)
        Console.WriteLine("GetScreenSize: " & NSys.GetScreenSize().ToString())
        Console.WriteLine("GetScreenFontSize: " & NSys.GetScreenFontSize())
        Console.WriteLine("Sleep(100): " & NSys.Sleep(100))
        ' Under Mono, MONO_EVENTLOG_TYPE decides where the entry is stored, as LibraryTests shows.
        Console.WriteLine("SetEventLog: " & NSys.SetEventLog("Cyvinex004Example", "example: " & Text))
        Console.WriteLine("GetPcName: " & NSys.GetPcName())
        Console.WriteLine("GetUserName: " & NSys.GetUserName())
        Console.WriteLine("GetCDriveSerial: " & NSys.GetCDriveSerial())
        Console.WriteLine("GetWorkGroupName: " & NSys.GetWorkGroupName())
        Console.WriteLine("GetMemoryStatus: " & NSys.GetMemoryStatus())
        Console.WriteLine("GetCpuName: " & NSys.GetCpuName())
        Console.WriteLine("GetOS: " & NSys.GetOS())
        Console.WriteLine("GetComputerInfo: " & NSys.GetComputerInfo())
        ' The input has text after a NUL character, so the output shows what fNullCut keeps.
        Console.WriteLine("fNullCut: " & NSys.fNullCut(Text & vbNullChar & "rest"))

        ' フォルダのコピー (コピー先は作っておく)
        Dim Target As String = CmdArgs(6)
        Directory.CreateDirectory(Target)
        ' LibraryTests shows FolderCopy returning False when the source folder does not exist, and
        ' overwriting files already in the target.
        Console.WriteLine("FolderCopy: " & NFol.FolderCopy(CmdArgs(5), Target))
        Console.WriteLine("CheckFolderWrite: " & NFol.CheckFolderWrite(Target))

        ' XML: 設定して保存し、読み直す
        Dim XmlPath As String = Path.Combine(Target, "example.xml")
        ' The first instance sets and saves. A second instance reloads the file, so the value
        ' printed is what was written to disk.
        Dim x As New NXml(XmlPath)
        Console.WriteLine("SetXmlValue: " & x.SetXmlValue("/DATA/Example/Text", Text))
        x.SaveXmlDocument()
        ' "(none)" is printed if the node is not found.
        Console.WriteLine("GetXmlValue (" & XmlPath & "): " & New NXml(XmlPath).GetXmlValue("/DATA/Example/Text", "(none)"))
    End Sub

End Module
