''' <summary>
''' Provides shared date and string helpers: month end and age, Shift_JIS byte length, and padding,
''' truncating, wrapping or cutting text by byte count or line breaks. LenMbcs is the common
''' measure, so a full-width character counts as two and a half-width one as one in AddLeftSpace,
''' SizeChange, StrSetCrlf, NumberCheck and CheckYubin. CheckYubin relies on NumberCheck after
''' normalizing its input, and StrSetCrlf calls itself to keep splitting overflowing text.
''' </summary>
Public Class NStr
    ''' <summary>
    ''' 月の最終日を返します。
    ''' </summary>
    ''' <param name="Kijyunbi">引数（省略可）指定の場合は、その月の末日が返されます。</param>
    ''' <param name="Year">[Kijyunbiを指定した場合無視]年を指定</param>
    ''' <param name="Month">[Kijyunbiを指定した場合無視]月を指定</param>
    ''' <returns></returns>
    ''' <remarks>Kijyunbi, Year,Monthの指定がない場合は基準日は当日となります。</remarks>
    Public Shared Function GetLastDay(Optional ByVal Kijyunbi As Date = Nothing, Optional ByVal Year As Integer = Nothing, Optional ByVal Month As Integer = Nothing) As Date
        If Kijyunbi <> Nothing Then
            ' The code rebuilds the first of the month, adds one month and steps back one day, so
            ' any day in February of a leap year yields the 29th.
            Return DateAdd(DateInterval.Day, -1, DateAdd(DateInterval.Month, 1, CDate(Format(Kijyunbi, "yyyy") & "/" & Format(Kijyunbi, "MM") & "/01")))
        Else
            ' Today's month is used only when both are zero, so Year and Month should be given
            ' together.
            If Year = 0 AndAlso Month = 0 Then
                Year = Today.Year
                Month = Today.Month
            End If
            Return DateAdd(DateInterval.Day, -1, DateAdd(DateInterval.Month, 1, CDate(Year & "/" & Month & "/01")))
        End If
    End Function

    ''' <summary>
    ''' 現在の年齢を算出します。
    ''' </summary>
    ''' <param name="Birth">誕生日データを入力します。</param>
    ''' <returns>現在の年齢（整数）が返されます。</returns>
    ''' <remarks></remarks>
    Public Shared Function GetAge(ByVal Birth As DateTime) As Long
        ' A Birth of Nothing, which is DateTime.MinValue, returns 0.
        If Birth = Nothing Then Return Nothing
        ' DateDiff by year counts calendar-year boundaries, so one is subtracted while this year's
        ' birthday is still ahead. For someone born on day 20 of month 10, on day 5 of month 10
        ' the result is the year difference minus one.
        If Birth.Month = Today.Month Then
            If Today.Day >= Birth.Day Then
                Return DateDiff(DateInterval.Year, Birth, Today)
            Else
                Return DateDiff(DateInterval.Year, Birth, Today) - 1
            End If
        ElseIf Today.Month > Birth.Month Then
            Return DateDiff(DateInterval.Year, Birth, Today)
        Else
            Return DateDiff(DateInterval.Year, Birth, Today) - 1
        End If
    End Function

    ''' <summary>
    ''' 指定された文字数になるように、先頭にスペースを追加します。
    ''' </summary>
    ''' <param name="Str">元データ</param>
    ''' <param name="Size">指定文字数</param>
    ''' <returns>指定された文字数になるように、先頭にスペースを追加された文字列が返されます。</returns>
    ''' <remarks></remarks>
    Public Shared Function AddLeftSpace(ByVal Str As String, ByVal Size As Integer) As String
        If LenMbcs(Str) >= Size Then Return Str

        ' Each space adds one byte, so the loop reaches Size exactly; the early return keeps it
        ' from running when Str is already long enough.
        While LenMbcs(Str) <> Size
            Str = " " & Str
        End While

        Return Str
    End Function

    ''' <summary>
    ''' 文字のバイト数を返します。
    ''' </summary>
    ''' <param name="Str">対象文字列</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function LenMbcs(ByVal Str As String) As Long
        If Str = "" Then Return 0
        Return System.Text.Encoding.GetEncoding("Shift_JIS").GetByteCount(Str)
    End Function


    ''' <summary>
    ''' 郵便番号を整形し、Xxx-xxxxにして返する。
    ''' </summary>
    ''' <param name="StrData">郵便番号(7ケタでも3-4でも対応)</param>
    ''' <returns>Xxx-xxxx形式の郵便番号がかえされます。</returns>
    ''' <remarks></remarks>
    Public Shared Function CheckYubin(ByVal StrData As String) As String
        ' Full-width digits and hyphens are narrowed first. Anything still double-byte makes Len
        ' differ from the byte count, which returns "".
        StrData = StrConv(StrData, Microsoft.VisualBasic.VbStrConv.Narrow)
        StrData = Replace(StrData, "-", "")
        If StrData = "" Or Len(StrData) <> LenMbcs(StrData) Or LenMbcs(StrData) > 7 Then Return ""
        If NumberCheck(StrData) And Len(StrData) > 2 Then
            ' Missing digits are filled with zeros: "123" gives "123-0000", "12345" gives
            ' "123-4500" and "1234567" gives "123-4567". With four or six digits, only the first
            ' three are kept. One or two digits return "".
            Select Case Len(StrData)
                Case 3
                    StrData = StrData & "-0000"
                Case 4
                    StrData = Mid(StrData, 1, 3) & "-0000"
                Case 5
                    StrData = Mid(StrData, 1, 3) & "-" & Mid(StrData, 4, 2) & "00"
                Case 6
                    StrData = Mid(StrData, 1, 3) & "-0000"
                Case 7
                    StrData = Mid(StrData, 1, 3) & "-" & Mid(StrData, 4, 4)
            End Select
            Return StrData
        End If

        Return ""
    End Function

    ''' <summary>
    ''' 入力された文字列が数値データかどうかをチェックします。
    ''' </summary>
    ''' <param name="Data">チェック対象</param>
    ''' <returns>True,又はFalseを返します。</returns>
    ''' <remarks></remarks>
    Public Shared Function NumberCheck(ByVal Data As String) As Boolean
        If Data = "" Then Return False
        ' A double-byte character fails here; in the loop only ASCII 0–9 pass, so signs and
        ' decimal points are rejected.
        If Data.Length <> LenMbcs(Data) Then Return False
        Dim i As Integer
        Dim Str As String
        For i = 1 To Data.Length
            Str = Mid(Data, i, 1)
            If Str <> "1" AndAlso Str <> "2" AndAlso Str <> "3" AndAlso Str <> "4" AndAlso Str <> "5" AndAlso Str <> "6" AndAlso Str <> "7" AndAlso Str <> "8" AndAlso Str <> "9" AndAlso Str <> "0" Then
                Return False
            End If
        Next
        Return True
    End Function

    ''' <summary>
    ''' バイト数を指定して、余計な文字を削除します。
    ''' </summary>
    ''' <param name="StrData">対象データ</param>
    ''' <param name="cSize">指定バイト数</param>
    ''' <returns>指定バイト数に則った文字列がかえされます。</returns>
    ''' <remarks></remarks>
    Public Shared Function SizeChange(ByVal StrData As String, ByVal cSize As Integer) As String
        Dim cnt As Integer = 1
        If LenMbcs(StrData) > cSize Then
            ' The prefix grows until it exceeds cSize bytes, then backs off one character, so a
            ' double-byte character is never split. Three full-width characters (6 bytes) with
            ' cSize 3 return only the first one (2 bytes).
            Do While (LenMbcs(Mid(StrData, 1, cnt)) <= cSize)
                cnt = cnt + 1
            Loop
            cnt = cnt - 1 '指定バイト数を超えた1文字を除く
            Return Mid(StrData, 1, cnt)
        Else
            Return StrData
        End If
    End Function

    ''' <summary>
    ''' データからスペース（全角半角）を除去します。
    ''' </summary>
    ''' <param name="StrData">対象文字列</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function SpaceCut(ByVal StrData As String) As String
        StrData = Replace(StrData, " ", "")
        ' ChrW(&H3000) is the full-width ideographic space; tabs and other whitespace are kept.
        StrData = Replace(StrData, ChrW(&H3000), "")
        Return StrData
    End Function

    ''' <summary>
    ''' データをCRLF毎に区切り、バイト数を超える場合にはカットし、CRLFを追加していきます。
    ''' </summary>
    ''' <param name="Str">文字列</param>
    ''' <param name="ByteCount">指定範囲</param>
    ''' <returns>新しく改行された文字列</returns>
    ''' <remarks></remarks>
    Public Shared Function StrSetCrlf(ByVal Str As String, ByVal ByteCount As Integer) As String
        If Str = "" Then Return Str
        If LenMbcs(Str) <= ByteCount Then Return Str
        ' Text is split on CRLF, and stray CR or LF characters are removed. An over-long line is
        ' cut at its longest prefix within ByteCount, and the rest is wrapped again recursively.
        ' With ByteCount 4, "abcdefghij" becomes "abcd", "efgh" and "ij" joined by CRLF.
        Dim Ary() As String = Split(Str, vbCRLF)
        Dim buf As String = ""
        Dim bufalt As String = ""
        Dim StrBuf As String = ""
        Dim cnt As Integer = 0
        For Each LineStr As String In Ary
            LineStr = Replace(LineStr, vbCr, "")
            LineStr = Replace(LineStr, vbLf, "")
            buf = ""
            bufalt = ""
            If LenMbcs(LineStr) > ByteCount Then
                cnt = 1
                Do While 1
                    If LenMbcs(Mid(LineStr, 1, cnt)) > ByteCount Then
                        cnt = cnt - 1
                        Exit Do
                    End If
                    cnt = cnt + 1
                Loop

                buf = Mid(LineStr, 1, cnt)
                bufalt = Mid(LineStr, cnt + 1)

                bufalt = StrSetCrlf(bufalt, ByteCount)

            Else
                buf = LineStr
            End If

            If bufalt <> "" Then
                StrBuf = StrBuf & buf & vbCrLf & bufalt & vbCrLf
            Else
                StrBuf = StrBuf & buf & vbCrLf
            End If
        Next
        ' Every line was followed by CRLF, so the last two characters are dropped.
        Return Mid(StrBuf, 1, StrBuf.Length - 2)
    End Function


    ''' <summary>
    ''' 文字列を、指定された数のCRLFで区切られるところまでを返します。
    ''' </summary>
    ''' <param name="Str">文字列</param>
    ''' <param name="Count">指定数</param>
    ''' <returns>CRLF以降のデータがカットされた文字列が返されます。</returns>
    ''' <remarks></remarks>
    Public Shared Function StrCutByCrlf(ByVal Str As String, ByVal Count As Integer) As String
        Dim InstrCount As Integer = 0
        If Str = "" Then Return Str
        For i = 1 To Count
            ' Each search starts one past the previous match, so successive CRLFs are found; with
            ' fewer than Count of them, the whole string is returned.
            InstrCount = InStr(InstrCount + 1, Str, vbCrLf, CompareMethod.Text)
            If InstrCount <= 0 Then Return Str
        Next
        ' The text before the Count-th CRLF is kept. For "a", CRLF, "b", CRLF, "c" with Count 2,
        ' the CRLF at position 5 gives "a", CRLF, "b". A Count of 0 skips the loop and returns "".
        Return Mid(Str, 1, Math.Max(InstrCount - 1, 0))
    End Function
End Class
