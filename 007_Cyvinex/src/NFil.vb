Imports System.IO
Imports Microsoft.VisualBasic
Imports Microsoft.VisualBasic.FileIO

Public Class NFil

    ''' <summary>
    ''' アプリケーションのフルパスからファイル名を取得する
    ''' </summary>
    ''' <param name="FullPath">アプリケーションのフルパス</param>
    ''' <returns>ファイル名</returns>
    Public Shared Function GetFileName(ByVal FullPath As String) As String

        Return Path.GetFileName(FullPath)

    End Function


    ''' <summary>
    ''' システムのフォルダパスを返す
    ''' </summary>
    ''' <param name="Key">システムフォルダのkey</param>
    ''' <returns>フォルダパス</returns>
    Public Shared Function GetSpecialFolder(ByVal Key As Environment.SpecialFolder) As String

        Return Environment.GetFolderPath(Key)

    End Function

    ''' <summary>
    ''' 引数に指定されたファイルが存在すればTrueを返す
    ''' </summary>
    ''' <param name="Str">チェックするファイル</param>
    Public Shared Function FileExt(ByVal Str As String) As Boolean

        If Str = "" Then

            Return False

        End If

        Return System.IO.File.Exists(Str)
    End Function

    ''' <summary>
    ''' フォルダパスとファイル名からフルパスを返す
    ''' </summary>
    ''' <param name="folder">フォルダパス</param>
    ''' <param name="file">ファイル名</param>
    ''' <returns>フルパス</returns>
    Public Shared Function GetFullPath(ByVal folder As String, ByVal file As String) As String

        Return My.Computer.FileSystem.CombinePath(folder, file)

    End Function

End Class
