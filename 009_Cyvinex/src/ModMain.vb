' Acts as the entry point that either hands its command line on to Kanjya2.exe or, when the first
' argument is "-I", imports one patient record from an INI file into the KANJYA table of
' Kanjya.mdb. Main copies the arguments into Ca so StartKanjya can forward them unchanged. In
' import mode the DATA section supplies the card number and optional fields, the patient row is
' found or created, and one UPDATE built field by field writes the values. RETURN/EXITCODE in the
' same INI records 1 for success and -1 for failure.
Imports System.IO
Imports Microsoft.VisualBasic.FileSystem

Module ModMain

    ''' <summary>
    ''' Copy of the command-line arguments, set at the start of Main and read by StartKanjya.
    ''' </summary>
    Private Ca() As String
    ''' <summary>
    ''' Opened in import mode and closed and cleared in Main's Finally block.
    ''' </summary>
    Private Dini As NIni                     '// INIファイルクラス

    ''' <summary>
    ''' Created inside the Try so a failed open is caught; the Finally block closes it only if it
    ''' was created.
    ''' </summary>
    Private Cn As NOleDb

    ''' <summary>
    ''' Launches Kanjya2.exe from the common folder with the same arguments this program received,
    ''' without waiting for it to exit.
    ''' </summary>
    Private Sub StartKanjya()
        Dim ArgStr As String
        Dim Str As String

        ArgStr = ""
        ' Each argument is quoted, so one holding a space stays one argument, and followed by one
        ' space, so the command line ends with a trailing space.
        For Each Str In Ca
            ArgStr = ArgStr & """" & Str & """ "
        Next

        ' Wait is False, so the timeout of -1 has no effect and Shell returns as soon as the
        ' process starts.
        Shell(Path.Combine(NTPath.GetCommonFolder, "Kanjya2.exe") & " " _
         & ArgStr, AppWinStyle.NormalFocus, False, -1)

    End Sub

    ''' <summary>
    ''' With no arguments or a first argument other than "-I", the run is handed to Kanjya2.exe;
    ''' otherwise the import runs only if the NDF folder exists and the INI names a card number, and
    ''' both checks end quietly with no exit code written.
    ''' </summary>
    Public Sub Main(ByVal CmdArgs() As String)

        ' Clone makes a separate array for StartKanjya to read.
        Ca = CmdArgs.Clone()

        '// コマンドライン無ければ次キャ待機開始
        If CmdArgs.Length = 0 Then
            Call StartKanjya()
            Exit Sub
        End If

        '// インポート
        If CmdArgs(0) <> "-I" Then
            Call StartKanjya()
            Exit Sub
        End If

        '// NDFのチェック
        If NTPath.CheckNDFolder = False Then Exit Sub

        '// INIファイルのオープン
        Dini = New NIni("C:\PTTemp.ini")

        '　カルテ番号ががなければ終了
        If Dini.GetIniString("DATA", "KARUTE", "") = "" Then
            ' Exiting here happens before the Try, so no EXITCODE is written and the Finally block
            ' does not run.
            Exit Sub
        End If

        Try

            '// 返り値の準備】
            Dini.SetIniString("RETURN", "EXITCODE", "1")
            '// 施術所データオープン
            Cn = New NOleDb("provider=microsoft.jet.oledb.4.0;data source=" & Path.Combine(NTPath.GetNDFolder, "Kanjya.mdb"))

            Dim KanjyaCode As Integer
            Dim Sql As String
            Dim WkStr As String
            ' The card number, trimmed as the UPDATE below stores it, is the lookup key. A result of 0
            ' is treated as no existing patient.
            KanjyaCode = Cn.GetDataInteger("SELECT KANJYA_CODE FROM KANJYA WHERE KARUTE_NO = '" & EscapeSql(Trim(Dini.GetIniString("DATA", "KARUTE", ""))) & "'")

            If KanjyaCode = 0 Then
                ' A new code is one past the current highest, so a highest code of 41 gives 42;
                ' the bare row is inserted so the UPDATE below has a row to fill.
                KanjyaCode = Cn.GetDataInteger("SELECT MAX(KANJYA_CODE) AS MAX_CODE FROM KANJYA") + 1
                ' Throwing a bare Exception routes a failed insert to the Catch, which records -1.
                If Cn.Query("INSERT INTO KANJYA(KANJYA_CODE) VALUES(" & KanjyaCode & ")") = False Then Throw New Exception
            End If

            '// 患者データの編集
            Sql = ""
            ' KARUTE_NO, KANJYA_MEI and FURIGANA are always set; each later column is added only
            ' when its INI value is non-empty, so empty keys leave the stored values in place.
            Sql = Sql & "UPDATE KANJYA "
            Sql = Sql & "SET KARUTE_NO = '" & EscapeSql(Trim(Dini.GetIniString("DATA", "KARUTE", ""))) & "'"

            ' With no name given, the reading is stored as the name as well.
            If Dini.GetIniString("DATA", "KANJYA_MEI", "") <> "" Then
                Sql = Sql & ", KANJYA_MEI = '" & EscapeSql(Trim(Dini.GetIniString("DATA", "KANJYA_MEI", ""))) & "'"
            Else
                Sql = Sql & ", KANJYA_MEI = '" & EscapeSql(Trim(Dini.GetIniString("DATA", "KANJYA_YOMIGANA", ""))) & "'"
            End If

            Sql = Sql & ", FURIGANA = '" & EscapeSql(Trim(Dini.GetIniString("DATA", "KANJYA_YOMIGANA", ""))) & "'"

            If Dini.GetIniString("DATA", "SEIBETSU", "") <> "" Then
                ' CLng throws on a non-numeric value, which skips the UPDATE and sets the exit
                ' code to -1; a value such as "2.6" rounds to 3.
                Sql = Sql & ", SEIBETU = " & CStr(CLng(Dini.GetIniString("DATA", "SEIBETSU", "")))
            End If

            If Dini.GetIniString("DATA", "TENKI", "") <> "" Then
                Sql = Sql & ", TENKI = " & CStr(CLng(Dini.GetIniString("DATA", "TENKI", "")))
            End If

            If Dini.GetIniString("DATA", "YUBIN_BANGO", "") <> "" Then

                WkStr = Dini.GetIniString("DATA", "YUBIN_BANGO", "")

                ' LenMbcs counts Shift-JIS bytes, so a value holding full-width characters matches
                ' the first case only. Such values, and anything over 7 bytes, pass unchanged to
                ' CheckYubin. For example, "1234567" becomes "123-4567", "12345" becomes "123-0000",
                ' and "12" becomes "", which CheckYubin returns as "".
                Select Case LenMbcs(WkStr)

                    Case Is <> Len(WkStr)

                    Case 7
                        WkStr = Mid(WkStr, 1, 3) & "-" & Mid(WkStr, 4, 4)

                    Case 6
                        WkStr = Mid(WkStr, 1, 3) & "-0000"

                    Case 5
                        WkStr = Mid(WkStr, 1, 3) & "-0000"

                    Case 4
                        WkStr = Mid(WkStr, 1, 3) & "-0000"

                    Case 3
                        WkStr = WkStr & "-0000"

                    Case 2
                        WkStr = ""

                    Case 1
                        WkStr = ""

                End Select

                WkStr = CheckYubin(WkStr)
                Sql = Sql & ", YUBIN_BANGO = '" & NGetSqlObject.SetStrData(WkStr) & "'"
            End If

            If Dini.GetIniString("DATA", "JYUSYO1", "") <> "" Then
                ' Address, phone and date fields are escaped but not trimmed, unlike the card
                ' number and name fields.
                Sql = Sql & ", JYUSYO1 = '" & EscapeSql(Dini.GetIniString("DATA", "JYUSYO1", "")) & "'"
            End If

            If Dini.GetIniString("DATA", "JYUSYO2", "") <> "" Then
                Sql = Sql & ", JYUSYO2 = '" & EscapeSql(Dini.GetIniString("DATA", "JYUSYO2", "")) & "'"
            End If

            If Dini.GetIniString("DATA", "TEL", "") <> "" Then
                Sql = Sql & ", TEL = '" & EscapeSql(Dini.GetIniString("DATA", "TEL", "")) & "'"
            End If

            If Dini.GetIniString("DATA", "SEINENGAPI", "") <> "" Then
                Sql = Sql & ", SEINENGAPI = '" & EscapeSql(Dini.GetIniString("DATA", "SEINENGAPI", "")) & "'"
            End If

            If Dini.GetIniString("DATA", "SYOSHINBI", "") <> "" Then
                Sql = Sql & ", SYOSHINBI = '" & EscapeSql(Dini.GetIniString("DATA", "SYOSHINBI", "")) & "'"
            End If

            If Dini.GetIniString("DATA", "SAISYU_CHIRYOBI", "") <> "" Then
                Sql = Sql & ", SAISYU_CHIRYOBI = '" & EscapeSql(Dini.GetIniString("DATA", "SAISYU_CHIRYOBI", "")) & "'"
            End If

            ' The WHERE clause targets only the code that was found or newly inserted.
            Sql = Sql & " WHERE KANJYA_CODE =  " & KanjyaCode

            If Cn.Query(Sql) = False Then Throw New Exception

        Catch ex As Exception
            Dini.SetIniString("RETURN", "EXITCODE", "-1")
        Finally

            ' Runs on success and failure alike, releasing the connection and the INI and clearing
            ' both fields.
            If Not Cn Is Nothing Then
                Cn.CloseConnection()
            End If
            Cn = Nothing

            If Not Dini Is Nothing Then
                Dini.Close()
            End If
            Dini = Nothing

        End Try

    End Sub

    '*************************************************************************************
    '	機能：SQL文字列リテラル用に引用符をエスケープする
    '	引数：Value		：エスケープしたい文字列
    '	返値：エスケープ後の文字列
    '*************************************************************************************
    Private Function EscapeSql(ByVal Value As String) As String

        ' Doubling each single quote keeps a value such as it's inside the quoted literal as
        ' it''s.
        Return Replace(Value, "'", "''")

    End Function

    '*************************************************************************************
    '	機能：文字列の長さを返す（半角１文字、全角２文字）
    '	引数：Str		：計算したい文字列
    '	返値：文字列の長さ
    '	備考：
    '*************************************************************************************
    Function LenMbcs(ByVal Str As String) As Long

        ' Counts bytes in code page 932, so half-width ASCII counts 1 and full-width characters
        ' count 2; "1２" gives 3. Callers compare this with Len to detect any full-width character.
        If Str = "" Then Return (0)
        LenMbcs = System.Text.Encoding.GetEncoding(932).GetByteCount(Str)

    End Function

    '*************************************************************************************
    '	機能：郵便番号のチェックを行い正しい郵便番号を返す
    '	引数：	StrData		：郵便番号
    '	返値：	正しい郵便番号　間違っているばあい ""
    '       XXXXXXX         -->  XXX-XXXX
    '       XXXXXX          -->  XXX-0000 ?
    '       XXXXX           -->  XXX-XX00 ?
    '       XXXX            -->  XXX-0000 ?
    '       XXX             -->  XXX-0000
    '       XX              -->
    '       X               -->
    '	備考：
    '*************************************************************************************
    Function CheckYubin(ByVal StrData As String) As String

        CheckYubin = ""

        ' Narrowing turns full-width digits into half-width ones, so a full-width "1234567", which
        ' Main passes on unchanged, becomes "1234567" and ends as "123-4567".
        StrData = StrConv(StrData, VbStrConv.Narrow)
        ' Removing hyphens undoes Main's formatting, so "123-0000" is rebuilt from "1230000" and
        ' comes out the same.
        StrData = Replace(StrData, "-", "")
        ' Anything still full-width after narrowing, or longer than seven characters, returns "".
        If StrData = "" Or LenMbcs(StrData) <> Len(StrData) Or LenMbcs(StrData) > 7 Then Exit Function
        ' One or two digits, or any non-digit, return "".
        If NumberCheck(StrData) = True And Len(StrData) > 2 Then
            Select Case Len(StrData)
                Case 3
                    StrData = StrData & "-" & "0000"
                Case 4
                    StrData = Mid(StrData, 1, 3) & "-" & "0000"
                Case 5
                    ' Five digits keep the last two, so "12345" gives "123-4500"; four and six
                    ' digits keep only the first three.
                    StrData = Mid(StrData, 1, 3) & "-" & Mid(StrData, 4, 2) & "00"
                Case 6
                    StrData = Mid(StrData, 1, 3) & "-" & "0000"
                Case 7
                    StrData = Mid(StrData, 1, 3) & "-" & Mid(StrData, 4, 4)
            End Select
            Return (StrData)
        Else
            Exit Function
        End If

    End Function

    '*************************************************************************************
    '	機能：文字列はの文字列が数値だけで構成されているか調べる
    '	引数：String    Data		：調べたい数値
    '	返値：True ：数字orFalse ：その他
    '	備考：
    '*************************************************************************************
    Function NumberCheck(ByVal Data As String) As Boolean

        Dim i As Integer
        Dim WkStr As String


        ' Starts False so every early exit returns False: on empty input, on any full-width
        ' character, or at the first character outside 0 to 9.
        NumberCheck = False
        If Data = "" Then Exit Function
        If Data.Length <> LenMbcs(Data) Then Exit Function

        For i = 1 To Data.Length

            WkStr = Mid(Data, i, 1)
            ' Each digit match jumps past Exit Function to the next character; "12a" fails on "a".
            If WkStr = "1" Then GoTo Jump
            If WkStr = "2" Then GoTo Jump
            If WkStr = "3" Then GoTo Jump
            If WkStr = "4" Then GoTo Jump
            If WkStr = "5" Then GoTo Jump
            If WkStr = "6" Then GoTo Jump
            If WkStr = "7" Then GoTo Jump
            If WkStr = "8" Then GoTo Jump
            If WkStr = "9" Then GoTo Jump
            If WkStr = "0" Then GoTo Jump
            Exit Function
Jump:
        Next i
        NumberCheck = True

    End Function

End Module
