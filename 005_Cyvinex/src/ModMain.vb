' Registers a fixed list of COM components from the Windows system folder with Regsvr32, then the
' OLE DB provider from the common program files folder, then precompiles the application's
' executables with ngen, and finally deletes three startup values from the machine Run key. Each
' step first checks that its file exists and skips it otherwise, so only the components present on
' the machine are handled. The ngen step builds its paths from two install folders read from
' HKEY_LOCAL_MACHINE. Errors inside the Try blocks are swallowed or only printed, so later steps
' still run.
Option Explicit On
Option Strict On

Imports System
Imports Microsoft.Win32

Module ModMain
    Sub Main()
        '達人CDから実行する時に必要なDll群を登録
        Console.WriteLine("達人プラス必要ファイルをコンピュータに登録します")

        ' Upper bound 82 gives 83 slots (0 to 82); the loop below walks RegList.Length, so adding
        ' an entry means raising this bound too.
        Dim RegList(82) As String
        RegList(0) = "Sstabs2.ocx"
        RegList(1) = "Sstbars2.ocx"
        RegList(2) = "ssa3d30.ocx"
        RegList(3) = "ssresz30.ocx"
        RegList(4) = "ssscrl30.ocx"
        RegList(5) = "ssspls30.ocx"
        RegList(6) = "sssplt30.ocx"
        RegList(7) = "sstran30.ocx"
        RegList(8) = "CapturePRO3.dll"
        RegList(9) = "DartFtp.dll"
        RegList(10) = "DartSock.dll"
        RegList(11) = "DartWeb.dll"
        RegList(12) = "JCode.dll"
        RegList(13) = "CalcX60.dll"
        RegList(14) = "Calndr60.ocx"
        RegList(15) = "Cont3D60.ocx"
        RegList(16) = "Date60.ocx"
        RegList(17) = "DateX60.dll"
        RegList(18) = "FinanX60.dll"
        RegList(19) = "Holyx60.dll"
        RegList(20) = "im6mw.dll"
        RegList(21) = "imshare6.dll"
        RegList(22) = "Mask60.ocx"
        RegList(23) = "NmLite60.ocx"
        RegList(24) = "Number60.ocx"
        RegList(25) = "Postal60.ocx"
        RegList(26) = "PsrchX60.dll"
        RegList(27) = "Text60.ocx"
        RegList(28) = "Time60.ocx"
        RegList(29) = "TZoneX60.dll"
        RegList(30) = "fpSpr60.ocx"
        RegList(31) = "SPR32X60.ocx"
        RegList(32) = "TABCTL32.OCX"
        RegList(33) = "viewrep7.dll"
        RegList(34) = "vsdraw7.ocx"
        RegList(35) = "Vsflex7.ocx"
        RegList(36) = "vspdf.ocx"
        RegList(37) = "vsprint7.ocx"
        RegList(38) = "vsstr7.ocx"
        RegList(39) = "vsvport7.ocx"
        RegList(40) = "Ltdlg12n.ocx"
        RegList(41) = "Ltlst12n.ocx"
        RegList(42) = "Ltocx12n.ocx"
        RegList(43) = "Ltodb12n.ocx"
        RegList(44) = "Ltscr12n.ocx"
        RegList(45) = "Lttmb12n.ocx"
        RegList(46) = "DllBiko.dll"
        RegList(47) = "DllCalendar.dll"
        RegList(48) = "DllDateSearch.dll"
        RegList(49) = "DllFont.dll"
        RegList(50) = "DllKanjyaKensaku.dll"
        RegList(51) = "DllLinkNhosa.dll"
        RegList(52) = "DllNRege.dll"
        RegList(53) = "DllPrintData.dll"
        RegList(54) = "DllSort.dll"
        RegList(55) = "DllSyorei.dll"
        RegList(56) = "DllVistaScan.dll"
        RegList(57) = "ezDICOMax.ocx"
        ' An empty slot is kept so the indexes stay in place; the check in the loop skips it.
        RegList(58) = ""
        RegList(59) = "DllLinkMic.dll"
        RegList(60) = "comcat.dll"
        RegList(61) = "COMDLG32.OCX"
        RegList(62) = "MSCOMCTL.OCX"
        RegList(63) = "oleaut32.dll"
        RegList(64) = "olepro32.dll"
        RegList(65) = "ltmm15.dll"
        RegList(66) = "LCodcCMP2.dll"
        RegList(67) = "DSKernel2.dll"
        RegList(68) = "LCODCJ2K2.dll"
        RegList(69) = "DllMonshin.dll"
        '下記を追加 2009.02.05
        RegList(70) = "Calndr70.ocx" 'リック
        RegList(71) = "Combo70.ocx"
        RegList(72) = "Cont3D70.ocx" 'リック
        RegList(73) = "Date70.ocx" 'リック
        RegList(74) = "FKey70.ocx"
        RegList(75) = "ImBase7.dll" 'imshare7.dll?
        RegList(76) = "ImShare7.dll" 'imbase7.dll?
        RegList(77) = "Mask70.ocx" 'リック
        RegList(78) = "NmLite70.ocx" 'リック
        RegList(79) = "Number70.ocx" 'リック
        RegList(80) = "Postal70.ocx" 'リック
        RegList(81) = "Text70.ocx"
        RegList(82) = "Time70.ocx" 'リック

        ' Each name is looked up only in the system folder; a component that is not there is
        ' silently skipped, with no message.
        For i As Integer = 0 To RegList.Length - 1
            If RegList(i) <> "" Then
                If NFil.FileExt(NFil.GetFullPath(Environment.GetFolderPath(Environment.SpecialFolder.System), RegList(i))) = True Then
                    Console.WriteLine(RegList(i) & "を登録します")
                    ' Process.Start returns without waiting, so the Regsvr32 runs overlap, and /s
                    ' suppresses its dialogs, so success or failure is never reported here.
                    Process.Start(NFil.GetFullPath(Environment.GetFolderPath(Environment.SpecialFolder.System), "Regsvr32.exe"), "/s """ & NFil.GetFullPath(Environment.GetFolderPath(Environment.SpecialFolder.System), RegList(i)) & """")
                End If
            End If
        Next i

        'ltmm15_n.dllは、Windows7で消した方がいいので次のjusotoyubinを入れる際に常に削除するコードを書く。2010.04.06
        If NFil.FileExt(NFil.GetFullPath(Environment.GetFolderPath(Environment.SpecialFolder.System), "ltmm15_n.dll")) = True Then Process.Start(NFil.GetFullPath(Environment.GetFolderPath(Environment.SpecialFolder.System), "Regsvr32.exe"), "/u /s """ & NFil.GetFullPath(Environment.GetFolderPath(Environment.SpecialFolder.System), "ltmm15_n.dll") & """")

        'vfpoledb.dllレジストリ登録する
        If NFil.FileExt(NFil.GetFullPath(Environment.GetFolderPath(Environment.SpecialFolder.CommonProgramFiles), "System\Ole DB\vfpoledb.dll")) = True Then
            Try
                Console.WriteLine("vfpoledb.dllを登録します")
                ' Unlike the loop above, Shell waits for Regsvr32 to finish, for at most 20000 ms,
                ' before moving on.
                Shell(NFil.GetFullPath(Environment.GetFolderPath(Environment.SpecialFolder.System), "Regsvr32.exe") & " /s """ & NFil.GetFullPath(Environment.GetFolderPath(Environment.SpecialFolder.CommonProgramFiles), "System\Ole DB\vfpoledb.dll") & """", AppWinStyle.Hide, True, 20000)
            Catch ex As Exception
            End Try
        End If

        ''ngen.exeのパス
        Dim ngenEXE As String = NFil.GetFullPath(Environment.GetEnvironmentVariable("windir"),
            "Microsoft.NET\Framework\v2.0.50727\ngen.exe")
        ''install先のフォルダ
        Dim strInstallFolder As String = CStr(My.Computer.Registry.GetValue(
            "HKEY_LOCAL_MACHINE\SOFTWARE\Cyvinex\PLUS3", "InstallDir", ""))
        ' If the value is missing, the "" default is returned; CombinePath rejects an empty base
        ' folder, so the install attempts below end in their Catch and print the failure message.
        Dim CommonFolder As String = CStr(My.Computer.Registry.GetValue("HKEY_LOCAL_MACHINE\SOFTWARE\Cyvinex\Common", "CommonFolder", ""))

        ' InsEXE is resolved against the install folder and ComIns against the common folder; the
        ' two arrays must stay paired with those folders.
        Dim InsEXE(2) As String
        Dim ComIns(7) As String
        InsEXE(0) = "Tatsujin.exe"
        InsEXE(1) = "PlusFS.exe"
        InsEXE(2) = "YoshidaHdd.exe"
        ComIns(0) = "DataUtirity.exe"
        ComIns(1) = "DataUtirityAuto.exe"
        ComIns(2) = "Reset.exe"
        ComIns(3) = "NDFChange.exe"
        ComIns(4) = "NDFMove.exe"
        ComIns(5) = "NDFChange.exe"
        ComIns(6) = "ScreenChange.exe"
        ComIns(7) = "Pis.exe"

        ''Ngenをサポートしている場合
        If NFil.FileExt(ngenEXE) = True Then
            '達人EXEを登録
            For i As Integer = 0 To InsEXE.Length - 1
                ' Each executable has its own Try, so one failure does not stop the rest of the
                ' list.
                Try
                    Console.WriteLine(InsEXE(i) & "を登録します")
                    ' Waits up to 60000 ms per ngen run, so a full pass can take several minutes.
                    Shell(ngenEXE & " install """ & NFil.GetFullPath(strInstallFolder, InsEXE(i)) & """",
                        AppWinStyle.Hide, True, 60000)
                Catch ex As Exception
                    Console.WriteLine("エラーが発生し" & InsEXE(i) & "を登録できませんでした")
                End Try
            Next i
            '共通EXEを登録
            For i As Integer = 0 To ComIns.Length - 1
                Try
                    Console.WriteLine(ComIns(i) & "を登録します")
                    Shell(ngenEXE & " install """ & NFil.GetFullPath(CommonFolder, ComIns(i)) & """",
                        AppWinStyle.Hide, True, 60000)
                Catch ex As Exception
                    Console.WriteLine("エラーが発生し" & ComIns(i) & "を登録できませんでした")
                End Try
            Next i
        End If

        ' CreateSubKey opens the key with write access, creating it if absent; without the rights
        ' for that it throws, and the empty Catch ends the program quietly.
        Try
            '下記関連レジストリを探して
            Dim key As RegistryKey = Registry.LocalMachine.CreateSubKey(
              "Software\Microsoft\Windows\CurrentVersion\Run")
            ' Passing False means a value that is not present is ignored instead of raising an
            ' exception.
            key.DeleteValue("CyvinexCommonSystem", False)
            key.DeleteValue("CyvinexCommonSystemAutoBackUp", False)
            key.DeleteValue("CyvinexCommonSystemMirrorBackUp", False)
        Catch ex As Exception
        End Try
    End Sub
End Module
