' Static path helpers for the updater: GetFullPath joins a folder and a file name with
' My.Computer.FileSystem.CombinePath, and FileExt tests whether a file exists.
Imports System.IO

Public Class NFil

    Public Shared Function GetFileName(ByVal FullPath As String) As String
        Return Path.GetFileName(FullPath)
    End Function
    Public Shared Function GetSpecialFolder(ByVal Key As System.Environment.SpecialFolder) As String
        Return System.Environment.GetFolderPath(Key)
    End Function

    Public Shared Function FileExt(ByVal Str As String) As Boolean
        ' An empty path returns False without touching the file system.
        If Str = "" Then Return False
        Return File.Exists(Str)
    End Function
    Public Shared Function GetFullPath(ByVal folder As String, ByVal file As String) As String
        Return My.Computer.FileSystem.CombinePath(folder, file)
    End Function

End Class
