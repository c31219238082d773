''' <summary>
''' All paths come from values under HKEY_LOCAL_MACHINE\SOFTWARE\Cyvinex. Registry.GetValue returns
''' the "" default when the value is missing, and Nothing when the key itself is missing.
''' </summary>
Public Class NTPath

    ''' <summary>
    ''' Returns the NDF folder as stored, without checking that it exists; Main calls CheckNDFolder
    ''' before combining it with Kanjya.mdb.
    ''' </summary>
    Public Shared Function GetNDFolder() As String
        Return My.Computer.Registry.GetValue _
               ("HKEY_LOCAL_MACHINE\SOFTWARE\Cyvinex\NDF", "Folder", "")
    End Function

    ''' <summary>
    ''' The value is read afresh on each call; Directory.Exists returns False for "", for Nothing
    ''' and for a path that is not a folder, so a missing key or value counts as no folder.
    ''' </summary>
    Public Shared Function CheckNDFolder() As Boolean
        If IO.Directory.Exists(My.Computer.Registry.GetValue _
                         ("HKEY_LOCAL_MACHINE\SOFTWARE\Cyvinex\NDF", "Folder", "")) = True Then
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Returns the PLUS3 InstallDir value unchecked; CheckT3Folder tests it separately.
    ''' </summary>
    Public Shared Function GetT3Folder() As String
        Return My.Computer.Registry.GetValue _
               ("HKEY_LOCAL_MACHINE\SOFTWARE\Cyvinex\PLUS3", "InstallDir", "")
    End Function

    Public Shared Function CheckT3Folder() As Boolean
        If IO.Directory.Exists(My.Computer.Registry.GetValue _
                         ("HKEY_LOCAL_MACHINE\SOFTWARE\Cyvinex\PLUS3", "InstallDir", "")) = True Then
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Returns the PLUS4 InstallDir value unchecked; CheckT4Folder tests it separately.
    ''' </summary>
    Public Shared Function GetT4Folder() As String
        Return My.Computer.Registry.GetValue _
               ("HKEY_LOCAL_MACHINE\SOFTWARE\Cyvinex\PLUS4", "InstallDir", "")
    End Function

    Public Shared Function CheckT4Folder() As Boolean
        If IO.Directory.Exists(My.Computer.Registry.GetValue _
                         ("HKEY_LOCAL_MACHINE\SOFTWARE\Cyvinex\PLUS4", "InstallDir", "")) = True Then
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Returned unchecked; StartKanjya combines it with Kanjya2.exe without calling
    ''' CheckCommonFolder.
    ''' </summary>
    Public Shared Function GetCommonFolder() As String
        Return My.Computer.Registry.GetValue _
               ("HKEY_LOCAL_MACHINE\SOFTWARE\Cyvinex\Common", "CommonFolder", "")
    End Function

    Public Shared Function CheckCommonFolder() As Boolean
        If IO.Directory.Exists(My.Computer.Registry.GetValue _
                         ("HKEY_LOCAL_MACHINE\SOFTWARE\Cyvinex\Common", "CommonFolder", "")) = True Then
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Unlike the getters above, the backup and drive getters read the value twice, once to test
    ''' the folder and once to return it. They give "" when the folder does not exist, so callers
    ''' receive either a path that existed at the check or an empty string.
    ''' </summary>
    Public Shared Function GetDataBackFolder() As String
        If IO.Directory.Exists(My.Computer.Registry.GetValue _
                         ("HKEY_LOCAL_MACHINE\SOFTWARE\Cyvinex\PLUS4", "DataBackUp", "")) = True Then
            Return CStr(My.Computer.Registry.GetValue _
                         ("HKEY_LOCAL_MACHINE\SOFTWARE\Cyvinex\PLUS4", "DataBackUp", ""))
        Else
            Return ("")
        End If

    End Function

    ''' <summary>
    ''' Follows the same pattern for the PLUS4 MirrorBackUp value.
    ''' </summary>
    Public Shared Function GetMirrorBackFolder() As String
        If IO.Directory.Exists(My.Computer.Registry.GetValue _
                         ("HKEY_LOCAL_MACHINE\SOFTWARE\Cyvinex\PLUS4", "MirrorBackUp", "")) = True Then
            Return CStr(My.Computer.Registry.GetValue _
                         ("HKEY_LOCAL_MACHINE\SOFTWARE\Cyvinex\PLUS4", "MirrorBackUp", ""))
        Else
            Return ("")
        End If
    End Function

    ''' <summary>
    ''' Reads H_BackupDrive under Common; a drive root such as "D:\" passes the existence check like
    ''' any folder.
    ''' </summary>
    Public Shared Function GetHitachiBuckUpDrive() As String
        If IO.Directory.Exists(My.Computer.Registry.GetValue _
                         ("HKEY_LOCAL_MACHINE\SOFTWARE\Cyvinex\Common", "H_BackupDrive", "")) = True Then
            Return CStr(My.Computer.Registry.GetValue _
                         ("HKEY_LOCAL_MACHINE\SOFTWARE\Cyvinex\Common", "H_BackupDrive", ""))
        Else
            Return ("")
        End If

    End Function


    ''' <summary>
    ''' Follows the same pattern for the H_DataDrive value under Common.
    ''' </summary>
    Public Shared Function GetHitachiDataDrive() As String
        If IO.Directory.Exists(My.Computer.Registry.GetValue _
                         ("HKEY_LOCAL_MACHINE\SOFTWARE\Cyvinex\Common", "H_DataDrive", "")) = True Then
            Return CStr(My.Computer.Registry.GetValue _
                         ("HKEY_LOCAL_MACHINE\SOFTWARE\Cyvinex\Common", "H_DataDrive", ""))
        Else
            Return ("")
        End If

    End Function

End Class
