' Resolves the application's folders from values under HKEY_LOCAL_MACHINE\SOFTWARE. Each Get
' function returns the stored path and falls back to an empty string when the value is absent.
' Each Check function reports whether that path exists as a directory. The backup and drive
' getters combine both steps, returning the stored path only when it names an existing directory
' and an empty string otherwise.
Imports Microsoft.Win32
Imports System.IO

Public Class NTPath

    Public Shared Function GetNDFolder() As String
        ' ModMain reads the staged update files from the SYS\T, SYS\C and SYS\S subfolders below
        ' this folder.
        Return My.Computer.Registry.GetValue("HKEY_LOCAL_MACHINE\SOFTWARE\Cyvinex\NDF", "Folder", "")
    End Function
    Public Shared Function CheckNDFolder() As Boolean
        With My.Computer
            ' Directory.Exists returns False for an empty or missing path, so an absent value
            ' reports False.
            If Directory.Exists(.Registry.GetValue("HKEY_LOCAL_MACHINE\SOFTWARE\Cyvinex\NDF", "Folder", "")) Then
                Return True
            End If
        End With
        Return False

    End Function

    Public Shared Function GetT3Folder() As String
        Return My.Computer.Registry.GetValue("HKEY_LOCAL_MACHINE\SOFTWARE\Cyvinex\PLUS3", "InstallDir", "")
    End Function

    Public Shared Function CheckT3Folder() As Boolean
        With My.Computer
            If Directory.Exists(.Registry.GetValue("HKEY_LOCAL_MACHINE\SOFTWARE\Cyvinex\PLUS3", "InstallDir", "")) Then
                Return True
            End If
        End With
        Return False
    End Function

    ''' <summary>
    ''' Target folder for the SYS\T files, and the location of the executable that is relaunched
    ''' after the update.
    ''' </summary>
    Public Shared Function GetT4Folder() As String
        Return My.Computer.Registry.GetValue("HKEY_LOCAL_MACHINE\SOFTWARE\Cyvinex\PLUS4", "InstallDir", "")
    End Function
    Public Shared Function CheckT4Folder() As Boolean
        With My.Computer
            If Directory.Exists(.Registry.GetValue("HKEY_LOCAL_MACHINE\SOFTWARE\Cyvinex\PLUS4", "InstallDir", "")) Then
                Return True
            End If
        End With
        Return False
    End Function

    ''' <summary>
    ''' Target folder for the SYS\C files, and the folder from which ModMain runs the registration
    ''' helper.
    ''' </summary>
    Public Shared Function GetCommonFolder() As String
        Return My.Computer.Registry.GetValue("HKEY_LOCAL_MACHINE\SOFTWARE\Cyvinex\Common", "CommonFolder", "")
    End Function
    Public Shared Function CheckCommonFolder() As Boolean
        With My.Computer
            If Directory.Exists(.Registry.GetValue("HKEY_LOCAL_MACHINE\SOFTWARE\Cyvinex\Common", "CommonFolder", "")) Then
                Return True
            End If
        End With
        Return False
    End Function

    Public Shared Function GetDataBackFolder() As String
        With My.Computer
            ' The registry is read twice, once for the test and once for the return; if the stored
            ' folder has been removed, for example a path on a drive that is gone, the result is
            ' an empty string rather than the stale path.
            If Directory.Exists(.Registry.GetValue("HKEY_LOCAL_MACHINE\SOFTWARE\Cyvinex\PLUS4", "DataBackUp", "")) Then
                Return .Registry.GetValue("HKEY_LOCAL_MACHINE\SOFTWARE\Cyvinex\PLUS4", "DataBackUp", "")
            End If
        End With
        Return ""
    End Function
    Public Shared Function GetMirrorBackFolder() As String
        With My.Computer
            If Directory.Exists(.Registry.GetValue("HKEY_LOCAL_MACHINE\SOFTWARE\Cyvinex\PLUS4", "MirrorBackUp", "")) Then
                Return .Registry.GetValue("HKEY_LOCAL_MACHINE\SOFTWARE\Cyvinex\PLUS4", "MirrorBackUp", "")
            End If
        End With
        Return ""
    End Function

    ''' <summary>
    ''' Same pattern on the Common key: the stored value is returned only when it names an existing
    ''' directory.
    ''' </summary>
    Public Shared Function GetHitachiBuckUpDrive() As String
        With My.Computer
            If Directory.Exists(.Registry.GetValue("HKEY_LOCAL_MACHINE\SOFTWARE\Cyvinex\Common", "H_BackupDrive", "")) Then
                Return .Registry.GetValue("HKEY_LOCAL_MACHINE\SOFTWARE\Cyvinex\Common", "H_BackupDrive", "")
            End If
        End With
        Return ""
    End Function
    Public Shared Function GetHitachiDataDrive() As String
        With My.Computer
            If Directory.Exists(.Registry.GetValue("HKEY_LOCAL_MACHINE\SOFTWARE\Cyvinex\Common", "H_DataDrive", "")) Then
                Return .Registry.GetValue("HKEY_LOCAL_MACHINE\SOFTWARE\Cyvinex\Common", "H_DataDrive", "")
            End If
        End With
        Return ""
    End Function

End Class
