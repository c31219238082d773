' Updates an installed application from staged files: waits until its running process has closed,
' then copies every file from three subfolders of the staging folder over the matching install,
' shared and Windows system folders, runs a registration helper, and relaunches the application
' after a keypress. Every folder location comes from an NTPath registry lookup joined with
' NFil.GetFullPath. The whole sequence sits in one Try, so an exception in any copy stops the
' remaining steps, prints its message and waits for Enter without relaunching.
Imports System
Imports System.Security
Imports System.IO
Imports System.Diagnostics
Imports System.Environment

Module ModMain

    Private Bd As String


    Public Sub Main()
        Dim i As Integer
        Dim gwResult As Boolean
        Dim moPs As Process
        Dim colPs As Process()
        Dim FileName As System.IO.FileInfo

        Console.WriteLine("達人プラスのアップデートをはじめます")

        gwResult = True
        ' Polls with no delay until GetProcessesByName returns no process whose lowercased name
        ' matches, so the copies below never start while the application is running; gwResult is
        ' reset on each pass, so one match keeps the loop going.
        Do While 1
            colPs = Process.GetProcessesByName("tatsujin")
            gwResult = True
            For Each moPs In colPs
                If StrConv(moPs.ProcessName, vbLowerCase) = "tatsujin" Then
                    gwResult = False
                    Exit For
                End If
            Next
            If gwResult Then
                Exit Do
            End If

        Loop

        Try
            ' PLUS Programファイル群の実体ファイルの更新
            Console.WriteLine("*********************************************************")
            Console.WriteLine("達人プラス　PLUSフォルダプログラムファイルを更新中です")
            Console.WriteLine("*********************************************************")
            ' Files under SYS\T of the staging folder go to the GetT4Folder install folder; only
            ' top-level files are taken, because GetFiles without options does not recurse.
            Dim Temp As New DirectoryInfo(NFil.GetFullPath(NTPath.GetNDFolder, "SYS\" & "T"))

            For Each FileName In Temp.GetFiles()
                Console.WriteLine(FileName.Name)
                ' An existing target has its attributes reset to Normal so that a read-only file
                ' can be deleted; a failure here is swallowed and left to the overwriting Copy
                ' below.
                If NFil.FileExt(NFil.GetFullPath(NTPath.GetT4Folder, FileName.Name)) Then
                    Try
                        File.SetAttributes(NFil.GetFullPath(NTPath.GetT4Folder, FileName.Name), FileAttributes.Normal)
                        File.Delete(NFil.GetFullPath(NTPath.GetT4Folder, FileName.Name))
                    Catch ex As Exception
                    End Try
                End If
                ' Copies with overwrite set to True; if this throws, the outer Catch ends the
                ' whole update.
                File.Copy(FileName.FullName, NFil.GetFullPath(NTPath.GetT4Folder, FileName.Name), True)
            Next

            ' PLUS Commonフォルダの実体ファイルの更新
            Console.WriteLine("*********************************************************")
            Console.WriteLine("達人プラス　Commonフォルダシステム共有ファイルを更新中です")
            Console.WriteLine("*********************************************************")
            ' Same replace-then-copy sequence, from SYS\C into the shared folder given by
            ' GetCommonFolder.
            Dim Temp2 As New DirectoryInfo(NFil.GetFullPath(NTPath.GetNDFolder, "SYS\" & "C"))

            For Each FileName In Temp2.GetFiles()
                Console.WriteLine(FileName.Name)
                If NFil.FileExt(NFil.GetFullPath(NTPath.GetCommonFolder, FileName.Name)) Then
                    Try
                        File.SetAttributes(NFil.GetFullPath(NTPath.GetCommonFolder, FileName.Name), FileAttributes.Normal)
                        File.Delete(NFil.GetFullPath(NTPath.GetCommonFolder, FileName.Name))
                    Catch ex As Exception
                    End Try
                End If
                File.Copy(FileName.FullName, NFil.GetFullPath(NTPath.GetCommonFolder, FileName.Name), True)
            Next

            'Windowsシステム共有ファイルの更新
            Console.WriteLine("*********************************************************")
            Console.WriteLine("達人プラス　システム共有ファイルを更新中です")
            Console.WriteLine("*********************************************************")
            ' Same sequence again, from SYS\S into the Windows system folder returned by
            ' Environment.GetFolderPath(SpecialFolder.System).
            Dim Temp3 As New DirectoryInfo(NFil.GetFullPath(NTPath.GetNDFolder, "SYS\" & "S"))
            For Each FileName In Temp3.GetFiles()
                Console.WriteLine(FileName.Name)
                If NFil.FileExt(NFil.GetFullPath(System.Environment.GetFolderPath(System.Environment.SpecialFolder.System), FileName.Name)) Then
                    Try
                        File.SetAttributes(NFil.GetFullPath(System.Environment.GetFolderPath(System.Environment.SpecialFolder.System), FileName.Name), FileAttributes.Normal)
                        File.Delete(NFil.GetFullPath(System.Environment.GetFolderPath(System.Environment.SpecialFolder.System), FileName.Name))
                    Catch ex As Exception
                    End Try
                End If
                File.Copy(FileName.FullName, NFil.GetFullPath(System.Environment.GetFolderPath(System.Environment.SpecialFolder.System), FileName.Name), True)
            Next

            Console.WriteLine("*********************************************************")
            Console.WriteLine("システムファイルを再登録します")
            Console.WriteLine("*********************************************************")

            '再登録部分
            Dim User As String
            Dim Pasw As String
            Dim ForP As Process

            ' Failures here, such as a rejected logon, are swallowed, so the completion screen and
            ' relaunch still run.
            Try
                User = ""
                Pasw = ""
                ' GetCommandLineArgs puts the executable path at index 0, so a length of 1 means
                ' no arguments were given; the helper then runs under the current account, and
                ' Shell blocks until it exits.
                If System.Environment.GetCommandLineArgs.Length = 1 Then
                    Shell(NFil.GetFullPath(NTPath.GetCommonFolder, "Regedll.exe"), vbNormalFocus, True)
                    GoTo SkipPos2
                End If

                ' With exactly four arguments, the second and fourth are taken as user name and
                ' password, and the first and third are not read; any other count, or an empty
                ' password, skips registration.
                If System.Environment.GetCommandLineArgs.Length = 5 Then
                    User = System.Environment.GetCommandLineArgs(2)
                    Pasw = System.Environment.GetCommandLineArgs(4)
                    Dim s As SecureString = New SecureString
                    If Pasw.Length > 0 Then
                        ' Mid is 1-based, so i runs from 1 to Length to copy every character into
                        ' the SecureString.
                        For i = 1 To Pasw.Length
                            s.AppendChar(Mid(Pasw, i, 1))
                        Next
                        ' This overload takes its arguments as file name, user name, password and
                        ' domain; the machine name is the domain.
                        ForP = Process.Start(NFil.GetFullPath(NTPath.GetCommonFolder, "Regedll.exe"), User, s, My.Computer.Name)
                        ' Waits at most 60000 ms, one minute, then continues whether or not the
                        ' helper has finished.
                        ForP.WaitForExit(60000)
                        s = Nothing
                    End If
                End If
            Catch ex As Exception
            End Try
SkipPos2:

            Console.BackgroundColor = ConsoleColor.Blue
            Console.ForegroundColor = ConsoleColor.White
            Console.Clear()
            Console.WriteLine("＊＊＊＊＊＊＊＊＊＊＊＊＊＊＊＊＊＊＊＊＊＊＊＊＊＊＊＊＊＊＊")
            Console.WriteLine("＊")
            Console.WriteLine("＊")
            Console.WriteLine("＊")
            Console.WriteLine("＊　　　達人プラスのアップデートが、終了しました")
            Console.WriteLine("＊　　　何かキーを押してください")
            Console.WriteLine("＊")
            Console.WriteLine("＊")
            Console.WriteLine("＊")
            Console.WriteLine("＊")
            Console.WriteLine("＊＊＊＊＊＊＊＊＊＊＊＊＊＊＊＊＊＊＊＊＊＊＊＊＊＊＊＊＊＊＊")
            ' Blocks until Enter so the user sees the completion banner; the application is then
            ' started without waiting for it.
            Console.ReadLine()
            Shell(NFil.GetFullPath(NTPath.GetT4Folder, "Tatsujin.exe"), vbNormalFocus)
        Catch ex As Exception
            ' Shows the exception message and waits for Enter; on this path the application is not
            ' relaunched.
            Console.WriteLine(ex.Message.ToString)

            Console.ReadLine()
        End Try
    End Sub

End Module
