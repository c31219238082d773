' Shared helpers each read one piece of machine or session data (work area, DPI, user, volume
' serial, domain, memory, CPU, OS, maker and model), or else wait, write an event log entry, or
' cut a string at a null character. The methods share no state and can be called in any order. The
' WMI readers follow one pattern: they query a class, keep the value from the last instance
' returned, and on any exception return "" instead of throwing. Callers must therefore treat "" as
' unknown.
Imports Microsoft.VisualBasic
Imports System
Imports System.Windows.Forms
Imports System.Threading
Imports System.Drawing
Imports System.Diagnostics
Imports System.Management

''' <summary>
''' システム関係クラス
''' </summary>
''' <remarks></remarks>
Public Class NSys
    ''' <summary>
    ''' ウィンドウのサイズ可能サイズを取得
    ''' タスクバーが出ている領域を除く
    ''' </summary>
    ''' <returns>可能とする領域サイズ</returns>
    ''' <remarks></remarks>
    Public Shared Function GetScreenSize() As Rectangle

        Return Screen.PrimaryScreen.WorkingArea

    End Function

    ''' <summary>
    ''' 処理を待機させる
    ''' </summary>
    ''' <param name="mSec">待機時間（ミリ秒）</param>
    ''' <returns>常に1を返す</returns>
    ''' <remarks></remarks>
    Public Shared Function Sleep(ByVal mSec As Integer) As Long

        ' The return value is set before the wait and is 1 on every path; Thread.Sleep blocks the
        ' calling thread, so a call from the UI thread freezes the form for mSec milliseconds.
        Sleep = 1

        System.Threading.Thread.Sleep(mSec)

    End Function

    ''' <summary>
    ''' イベントログに書き込む
    ''' </summary>
    ''' <param name="Svce">サービス名</param>
    ''' <param name="Msg">内容</param>
    ''' <returns>成功:True 失敗:False</returns>
    ''' <remarks></remarks>
    Public Shared Function SetEventLog( _
                        ByVal Svce As String, _
                        ByVal Msg As String _
                      ) As Boolean

        ' Any exception from WriteEntry becomes False, so a failed write shows only in the result.
        Try
            EventLog.WriteEntry(Svce, Msg, EventLogEntryType.Information)
            Return True
        Catch ex As Exception
            Return False
        End Try

    End Function

    ''' <summary>
    ''' コンピュータ名取得
    ''' </summary>
    ''' <returns>コンピュータ名</returns>
    ''' <remarks></remarks>
    Public Shared Function GetPcName() As String

        Return Environment.MachineName

    End Function

    ''' <summary>
    ''' 画面上のフォントサイズを取得
    ''' </summary>
    ''' <returns>フォントサイズ</returns>
    ''' <remarks></remarks>
    Public Shared Function GetScreenFontSize() As Long

        ' A throwaway Form supplies a Graphics from which the horizontal DPI is read, e.g. 96 at
        ' 100% scaling; the Single is converted into a Long, and any failure returns 0.
        Try
            Dim f As New Form
            Dim g As Graphics = f.CreateGraphics
            Dim sz As Long = g.DpiX
            g.Dispose()
            g = Nothing
            f.Close()
            f = Nothing
            Return sz
        Catch ex As Exception
            Return 0
        End Try

    End Function

    ''' <summary>
    ''' ユーザー名取得
    ''' </summary>
    ''' <returns>ユーザー名</returns>
    ''' <remarks></remarks>
    Public Shared Function GetUserName() As String
        Try
            If TypeOf My.User.CurrentPrincipal Is System.Security.Principal.WindowsPrincipal Then
                Dim a As String() = Split(My.User.Name, "\")
                Return a(1)
            Else
                Return My.User.Name
            End If
        Catch ex As Exception
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' システムドライブのボリュームシリアル番号取得
    ''' </summary>
    ''' <returns>ボリュームシリアル番号</returns>
    ''' <remarks></remarks>
    Public Shared Function GetCDriveSerial() As String
        Try
            Dim searcher As New ManagementObjectSearcher()
            Dim spCDRomSerial As String = ""

            ' The drive letter is the first character of the system folder path, so
            ' "C:\Windows\system32" gives the filter DeviceID = "C:".
            searcher.Query.QueryString _
                    = "SELECT * FROM Win32_LogicalDisk WHERE DeviceID = """ & Mid(Environment.GetFolderPath(Environment.SpecialFolder.System), 1, 1) & ":"""
            Dim results As ManagementObjectCollection = searcher.Get()
            Dim result As ManagementObject
            ' Each matching disk overwrites the result, so the last one wins; no match leaves "",
            ' and a null serial also gives "".
            For Each result In results
                If IsNothing(result.Properties("VolumeSerialNumber").Value) Then
                    spCDRomSerial = ""
                Else
                    spCDRomSerial = result.Properties("VolumeSerialNumber").Value.ToString
                End If
            Next

            result = Nothing
            results = Nothing
            searcher = Nothing
            Return spCDRomSerial
        Catch ex As Exception
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' ワークグループ名（ドメイン名）取得
    ''' </summary>
    ''' <returns>ワークグループ名</returns>
    ''' <remarks></remarks>
    Public Shared Function GetWorkGroupName() As String

        Try
            Dim mc As New ManagementClass("Win32_ComputerSystem")
            Dim matchCol As ManagementObjectCollection = mc.GetInstances()
            Dim tgName As String = ""
            Dim mo As ManagementObject
            For Each mo In matchCol
                ' A null Domain throws on ToString, which the Catch turns into ""; with several
                ' instances the last value is kept.
                tgName = mo("Domain").ToString
            Next
            mo = Nothing
            matchCol = Nothing
            mc = Nothing
            Return tgName
        Catch ex As Exception
            Return ""
        End Try

    End Function

    ''' <summary>
    ''' 物理メモリーサイズの取得
    ''' </summary>
    ''' <returns>物理メモリーサイズ</returns>
    ''' <remarks></remarks>
    Public Shared Function GetMemoryStatus() As String

        Try
            Dim mc As New ManagementClass("Win32_OperatingSystem")

            Dim matchCol As ManagementObjectCollection = mc.GetInstances()
            Dim strRet As String = ""
            Dim liSize As Long
            Dim mo As ManagementObject
            For Each mo In matchCol
                ' TotalVisibleMemorySize is in kilobytes; only the last instance's value survives,
                ' and no instance leaves 0.
                liSize = mo("TotalVisibleMemorySize")
            Next
            ' Integer division by 1000 gives decimal megabytes, e.g. 8388608 \ 1000 = 8388, giving
            ' "8388MB"; values under 1000 give "0MB".
            liSize = liSize \ 1000
            strRet = CStr(liSize) & "MB"
            mo = Nothing
            matchCol = Nothing
            mc = Nothing

            Return strRet
        Catch ex As Exception
            Return ""
        End Try

    End Function

    ''' <summary>
    ''' CPU名の取得
    ''' </summary>
    ''' <returns>CPU名</returns>
    ''' <remarks></remarks>
    Public Shared Function GetCpuName() As String

        Try
            Dim mc As New ManagementClass("Win32_Processor")
            Dim matchCol As ManagementObjectCollection = mc.GetInstances()
            Dim tgName As String = ""
            Dim mo As ManagementObject
            For Each mo In matchCol
                tgName = mo("Name").ToString
            Next
            mo = Nothing
            matchCol = Nothing
            mc = Nothing
            Dim i As Integer
            ' Each pass turns every pair of spaces into one, so three spaces become two and then
            ' one; eleven passes collapse any run of up to 2048 spaces into a single space.
            For i = 0 To 10
                tgName = Replace(tgName, "  ", " ")
            Next
            Return tgName
        Catch ex As Exception
            Return ""
        End Try

    End Function

    ''' <summary>
    ''' オペレーティングシステムの取得
    ''' </summary>
    ''' <returns>オペレーティングシステム</returns>
    ''' <remarks></remarks>
    Public Shared Function GetOS() As String

        Try
            Dim mc As New ManagementClass("Win32_OperatingSystem")

            Dim matchCol As ManagementObjectCollection = mc.GetInstances()
            Dim tgName As String = ""
            Dim tgCsdVersion As String = ""
            Dim mo As ManagementObject
            For Each mo In matchCol
                If Not mo("caption") Is Nothing Then
                    tgName = mo("caption").ToString
                End If
                If Not mo("CSDVersion") Is Nothing Then
                    tgCsdVersion = mo("CSDVersion").ToString
                End If
            Next
            mo = Nothing
            matchCol = Nothing
            mc = Nothing

            ' When CSDVersion is null the result ends with a space, and when both values are
            ' missing it is a lone space.
            Return tgName & " " & tgCsdVersion
        Catch ex As Exception
            Return ""
        End Try

    End Function

    ''' <summary>
    ''' コンピュータシステムの取得
    ''' </summary>
    ''' <returns>コンピュータシステム</returns>
    ''' <remarks></remarks>
    Public Shared Function GetComputerInfo() As String

        Try
            Dim mc As New ManagementClass("Win32_ComputerSystem")

            Dim matchCol As ManagementObjectCollection = mc.GetInstances()
            Dim tgName As String = ""
            Dim tgMan As String = ""
            Dim tgMod As String = ""
            Dim mo As ManagementObject
            For Each mo In matchCol
                If Not mo("Manufacturer") Is Nothing Then
                    tgMan = mo("Manufacturer").ToString
                End If
                If Not mo("Model") Is Nothing Then
                    tgMod = mo("Model").ToString
                End If
            Next
            mo = Nothing
            matchCol = Nothing
            mc = Nothing

            ' Joining before the collapse loop leaves at most one space wherever the parts meet; a
            ' missing manufacturer gives a leading space, and both missing give " ".
            tgName = tgMan & " " & tgMod
            Dim i As Integer
            For i = 0 To 10
                tgName = Replace(tgName, "  ", " ")
            Next

            Return tgName
        Catch ex As Exception
            Return ""
        End Try

    End Function

    ''' <summary>
    ''' Null文字カット
    ''' </summary>
    ''' <param name="myString"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function fNullCut(ByVal myString As String) As String

        Dim lngNullPosition As Long
        ' InStr is 1-based and returns 0 when there is no null character, or for Nothing, which
        ' Trim turns into "". For "ABC" & vbNullChar & "xyz" the position is 4, so Left keeps
        ' "ABC".
        lngNullPosition = InStr(myString, vbNullChar)

        If lngNullPosition > 0 Then
            fNullCut = Trim(Left(myString, CInt(lngNullPosition - 1)))
        Else
            fNullCut = Trim(myString)
        End If

    End Function

End Class
