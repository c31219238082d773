' Small shared helpers that wrap System.IO and the My file-system calls for path building and file
' existence checks.
Option Strict On
Option Explicit On

Imports System.IO

Public Class NFil
    Public Shared Function GetFileName(FullPath As String) As String
        Return Path.GetFileName(FullPath)
    End Function

    Public Shared Function GetSpecialFolder(Key As Environment.SpecialFolder) As String
        Return Environment.GetFolderPath(Key)
    End Function

    Public Shared Function FileExt(ByVal Str As String) As Boolean
        ' In Visual Basic, Nothing also equals "", so a null path returns False here too.
        If Str = "" Then
            Return False
        Else
            Return File.Exists(Str)
        End If
    End Function

    Public Shared Function GetFullPath(folder As String, file As String) As String
        ' Joins the folder and the relative file name.
        Return My.Computer.FileSystem.CombinePath(folder, file)
    End Function

End Class
