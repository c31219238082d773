Imports System.IO

''' <summary>
''' Static folder helpers; CheckFolderPathString's trailing backslash is relied on by
''' CheckFolderWrite and GetFolderName, and FolderCopy recurses through FolderExt.
''' </summary>
Public Class NFol
    ''' <summary>
    ''' フォルダへの書き込み権限をチェックする
    ''' </summary>
    ''' <param name="CheckPath">チェックするフォルダ</param>
    Public Shared Function CheckFolderWrite(ByVal CheckPath As String) As Boolean

        ' Any failure below is skipped silently, so a failed open leaves no probe file and the
        ' function falls through to False.
        On Error Resume Next

        ' An empty path stays empty, so the probe then lands in the current directory.
        CheckPath = CheckFolderPathString(CheckPath)

        Dim fs As Integer

        fs = FreeFile()

        ' Creates the probe, or truncates an existing TempCyvinex.txt there, which is then
        ' deleted.
        FileOpen(fs, CheckPath & "TempCyvinex.txt", OpenMode.Output)

        FileClose(fs)

        If NFil.FileExt(CheckPath & "TempCyvinex.txt") Then

            File.Delete(CheckPath & "TempCyvinex.txt")

            CheckFolderWrite = True

            Exit Function
        End If

        CheckFolderWrite = False

    End Function


    ''' <summary>
    ''' 文字列を\で終わるフォルダパスに変換する
    ''' </summary>
    ''' <param name="Str">変換する文字列</param>
    Public Shared Function CheckFolderPathString(ByVal Str As String) As String

        If Str = "" Then

            Return ""

        End If

        ' C:\data becomes C:\data\; a path already ending in \ is returned unchanged.
        If Microsoft.VisualBasic.Strings.Right(Str, 1) = "\" Then

            Return Str

        Else

            Return Str & "\"

        End If

    End Function


    Public Shared Function GetFolderName(ByVal FullPath As String) As String

        ' Example: C:\a\b.txt gives C:\a\. For a root like C:\, GetDirectoryName yields Nothing,
        ' which VB's = treats as empty, so the result is an empty string.
        Return CheckFolderPathString(System.IO.Path.GetDirectoryName(FullPath))

    End Function

    Public Shared Function FolderExt(ByVal Str As String) As Boolean

        If Str = "" Then

            Return False

        End If

        Return Directory.Exists(Str)

    End Function


    ''' <summary>
    ''' Copies Source's contents into Target, overwriting files. Only subfolders are created, so
    ''' Target must already exist. Per-item errors set cancel and copying continues, so False means
    ''' something failed.
    ''' </summary>
    Public Shared Function FolderCopy(ByVal Source As String, ByVal Target As String) As Boolean

        Dim dirInfo As DirectoryInfo
        Dim fileInfo As FileInfo
        Dim subdirInfo As DirectoryInfo
        Dim cancel As Boolean

        Try

            '引数に指定されたフォルダの情報を取得
            dirInfo = New DirectoryInfo(Source)

            'フォルダ内の全サブフォルダ を取得し コピー
            For Each subdirInfo In dirInfo.GetDirectories
                Try

                    ' The third binary digit from the right is the System bit (4), and fewer than
                    ' three digits means it is clear. Example: Directory (16) is 10000 and is
                    ' copied; Directory plus System (20) is 10100 and is skipped.
                    If Convert.ToString(subdirInfo.Attributes, 2).Length > 2 Then

                        If Mid(Strings.Right(Convert.ToString(subdirInfo.Attributes, 2), 3), 1, 1) = "0" Then

                            If Not (FolderExt(Path.Combine(Target, subdirInfo.Name))) Then

                                Directory.CreateDirectory(Path.Combine(Target, subdirInfo.Name))

                            End If

                            ' A failure deeper down marks this level failed too, but later
                            ' siblings are still copied.
                            If Not (FolderCopy(subdirInfo.FullName, Path.Combine(Target, subdirInfo.Name))) Then

                                cancel = True

                            End If

                            Continue For
                        End If

                    Else

                        If Not (FolderExt(Path.Combine(Target, subdirInfo.Name))) Then

                            Directory.CreateDirectory(Path.Combine(Target, subdirInfo.Name))

                        End If
                        If Not (FolderCopy(subdirInfo.FullName, Path.Combine(Target, subdirInfo.Name))) Then

                            cancel = True

                        End If

                    End If

                Catch ex As Exception

                    cancel = True

                End Try

            Next

            ' Files get the same System-bit test and are copied after all subfolders.
            For Each fileInfo In dirInfo.GetFiles
                If Convert.ToString(fileInfo.Attributes, 2).Length > 2 Then

                    If Mid(Strings.Right(Convert.ToString(fileInfo.Attributes, 2), 3), 1, 1) = "0" Then

                        Try
                            File.Copy(fileInfo.FullName, Path.Combine(Target, fileInfo.Name), True)
                        Catch ex As Exception

                            cancel = True

                        End Try

                    End If

                Else
                    Try
                        File.Copy(fileInfo.FullName, Path.Combine(Target, fileInfo.Name), True)
                    Catch ex As Exception

                        cancel = True

                    End Try
                End If

            Next

        Catch ex As Exception

            cancel = True

            Return False


        End Try

        If cancel Then
            Return False
        Else
            Return True
        End If

    End Function

End Class
