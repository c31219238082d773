''' <summary>
''' Validates a numeric product ID and derives short numeric codes from it with single-digit
''' arithmetic helpers. CheckPid applies length, prefix, range, divisibility and digit-repetition
''' tests. MakeTryCode sends each of the 12 PID digits through one of Math1 to Math4, using two keys
''' taken from the caller or from the first two characters of NSys.GetCDriveSerial. MakeUketsukeCode
''' then mixes digits of that trial code through Math4 into a six-character code.
''' </summary>
Public Class NProductLicense
	''' <summary>
	''' PID認証処理を行います。
	''' </summary>
	''' <param name="ProductNo">商品番号</param>
	''' <param name="sPid">PID</param>
	''' <returns>True=OK　False=NG</returns>
	''' <remarks></remarks>
	Public Shared Function CheckPid(ByVal ProductNo As String, ByVal sPid As String) As Boolean
		' Length is counted in Shift_JIS bytes, so together with NumberCheck this requires 12
		' half-width digits.
		If NStr.LenMbcs(sPid) <> 12 Then Return False
		If NStr.NumberCheck(sPid) = False Then Return False
		' The prefix is compared as a string, so a ProductNo given without its leading zero never
		' matches.
		If Mid(sPid, 1, 2) <> ProductNo Then Return False

		Dim lData As Long = CLng(Mid(sPid, 3, 10))
		'ゼロ処理
		If lData < 1357924680 Then Return False

		' Together the two tests require a multiple of 3217 × 17 = 54689.
		If (lData Mod 3217) <> 0 Then Return False
		If (lData Mod 17) <> 0 Then Return False

		' lData is at least 1357924680 and has at most ten digits, so sData always has exactly ten
		' characters for the loop below.
		Dim sData As String = lData
		If sData <> "" Then
			Dim ary(9) As Integer
			Dim i As Integer
			For i = 0 To 9
				' ary counts each digit 0–9, and the code is accepted only when no digit appears
				' three or more times.
				ary(CInt(Mid(sData, i + 1, 1))) += 1
			Next
			If ary(0) < 3 And ary(1) < 3 And ary(2) < 3 And ary(3) < 3 And ary(4) < 3 And ary(5) < 3 And ary(6) < 3 And ary(7) < 3 And ary(8) < 3 And ary(9) < 3 Then
				Return True
			End If
		End If

		Return False
	End Function

	''' <summary>
	''' （内部処理）下一ケタ取得
	''' </summary>
	''' <param name="key">キー</param>
	''' <param name="s">データ</param>
	''' <returns></returns>
	''' <remarks></remarks>
	Public Shared Function Math1(ByVal key As Integer, ByVal s As Integer) As String
		Dim tmpResult As String
		Dim ans As Integer = key * s
		If ans.ToString().Length() > 1 Then
			' A two-digit product has its leading digit doubled, and the last digit is kept. Key 4
			' and s 7 give 28, then 2 + 2 = 4, returning "4". Key 9 and s 9 give 81, then 16,
			' returning "6".
			tmpResult = CInt(Mid(ans, 1, 1)) + CInt(Mid(ans, 1, 1))
		Else
			tmpResult = ans.ToString()
		End If
		Return Right(tmpResult, 1)
	End Function

	''' <summary>
	''' （内部処理）下一ケタ取得（差の絶対値）
	''' </summary>
	''' <param name="key">キー１</param>
	''' <param name="key2">キー２</param>
	''' <param name="s">データ</param>
	''' <returns></returns>
	''' <remarks></remarks>
	Public Shared Function Math4(ByVal key As Integer, ByVal key2 As Integer, ByVal s As Integer) As String

		Dim tmpResult As String
		Dim ans As Integer = key * s
		If ans.ToString().Length() > 1 Then
			' The digit folding is the same as in Math1, and the absolute difference from key2 is
			' then returned. Key 3, key2 8 and s 5 give 15, then 2, then |2 − 8| = 6.
			tmpResult = CInt(Mid(ans, 1, 1)) + CInt(Mid(ans, 1, 1))
		Else
			tmpResult = ans.ToString()
		End If
		'絶対値
		Return Math.Abs(CInt(Right(tmpResult, 1)) - key2)

	End Function

	''' <summary>
	''' （内部処理）下一ケタ取得
	''' </summary>
	''' <param name="key">キー１</param>
	''' <param name="s">データ</param>
	''' <returns></returns>
	''' <remarks></remarks>
	Public Shared Function Math2(ByVal key As Integer, ByVal s As Integer) As String

		Dim tmpResult As String
		Dim ans As Integer = key + s
		If ans.ToString().Length() > 1 Then
			' Here the pair is added rather than multiplied: key2 6 and s 7 give 13, then 1 + 1 =
			' 2.
			tmpResult = CInt(Mid(ans, 1, 1)) + CInt(Mid(ans, 1, 1))
		Else
			tmpResult = ans.ToString()
		End If
		Return Right(tmpResult, 1)

	End Function

	''' <summary>
	''' （内部処理）公約数処理
	''' </summary>
	''' <param name="key">キー１</param>
	''' <param name="s">キー２</param>
	''' <returns></returns>
	''' <remarks></remarks>
	Public Shared Function Math3(ByVal key As Integer, ByVal s As Integer) As String
		' The result is a single digit only when both arguments are between 0 and 9.
		Return Math.Abs(s - key)
	End Function

	''' <summary>
	''' 試用版コード作成
	''' </summary>
	''' <param name="sPid">１２桁のＰＩＤ</param>
	''' <param name="UseKey">key引数指定の有無</param>
	''' <param name="K1">key1引数利用時指定</param>
	''' <param name="K2">key2引数利用時指定</param>
	''' <returns>作成された１２桁の試用版コード</returns>
	''' <remarks>key1,key2の指定がなかった場合はばらばらの数値を使う</remarks>
	Public Shared Function MakeTryCode(ByVal sPid As String, ByVal UseKey As Boolean, Optional K1 As Integer = 0, Optional K2 As Integer = 0) As String
		Dim Cn As String = NSys.GetCDriveSerial
		Dim key As Integer  '下一ケタ用データ
		Dim key2 As Integer '公約数用データ
		If UseKey = True Then	'key1・2指定時
			key = K1
			key2 = K2
		Else
			If CN.Length > 3 Then	'Cドライブシリアル番号利用
				' Asc gives the character code, and only its first decimal digit is kept; "A" is
				' 65, giving 6.
				key = CInt(Mid(Asc(Mid(CN, 1, 1)), 1, 1))
				key2 = CInt(Mid(Asc(Mid(CN, 2, 1)), 1, 1))
			Else	'Cドライブシリアル番号が取得できなかった場合
				Dim r As New System.Random
				' Without a usable serial, fixed keys are used, so the code then depends only on
				' sPid.
				key = 4
				key2 = 6
			End If
		End If

		Dim Buffer1(11) As String
		' Positions 1, 5 and 8 use Math1; 2, 10 and 12 use Math2; 3, 6 and 11 use Math3; 4, 7 and
		' 9 use Math4. Each result is stored at its own index, so the PID's digit order is kept.
		' sPid needs at least 12 digits for every CInt to succeed.
		Buffer1(0) = Math1(key, CInt(Mid(sPid, 1, 1)))
		Buffer1(4) = Math1(key, CInt(Mid(sPid, 5, 1)))
		Buffer1(7) = Math1(key, CInt(Mid(sPid, 8, 1)))

		Buffer1(1) = Math2(key2, CInt(Mid(sPid, 2, 1)))
		Buffer1(9) = Math2(key2, CInt(Mid(sPid, 10, 1)))
		Buffer1(11) = Math2(key2, CInt(Mid(sPid, 12, 1)))

		Buffer1(2) = Math3(key, CInt(Mid(sPid, 3, 1)))
		Buffer1(5) = Math3(key, CInt(Mid(sPid, 6, 1)))
		Buffer1(10) = Math3(key, CInt(Mid(sPid, 11, 1)))

		Buffer1(3) = Math4(key, key2, CInt(Mid(sPid, 4, 1)))
		Buffer1(6) = Math4(key, key2, CInt(Mid(sPid, 7, 1)))
		Buffer1(8) = Math4(key, key2, CInt(Mid(sPid, 9, 1)))

		Dim result As String = ""
		Dim i As Integer
		' With keys from 0 to 9, every piece is one digit and the code has 12 characters. Larger
		' K1 or K2 values can lengthen it.
		For i = 0 To 11
			result += Buffer1(i)
		Next

		Return result
	End Function


	''' <summary>
	''' 作成された試用版コードから、製品版用の認証コードを作成します。TXTファイル出力用
	''' </summary>
	''' <param name="TryCode">試用版コード</param>
	''' <returns>認証コード</returns>
	''' <remarks></remarks>
	Public Shared Function MakeUketsukeCode(ByVal TryCode As String) As String
		Dim Buffer(5) As String
		' Each one-character Mid result is converted to Integer: the first argument is the
		' multiplier, the second the digit subtracted and the third the digit multiplied. TryCode
		' must therefore hold at least 12 digits.
		Buffer(0) = Math4(Mid(TryCode, 1, 1), Mid(TryCode, 7, 1), Mid(TryCode, 11, 1))
		Buffer(1) = Math4(Mid(TryCode, 2, 1), Mid(TryCode, 8, 1), Mid(TryCode, 9, 1))
		Buffer(2) = Math4(Mid(TryCode, 3, 1), Mid(TryCode, 9, 1), Mid(TryCode, 7, 1))
		Buffer(3) = Math4(Mid(TryCode, 4, 1), Mid(TryCode, 10, 1), Mid(TryCode, 5, 1))
		Buffer(4) = Math4(Mid(TryCode, 5, 1), Mid(TryCode, 11, 1), Mid(TryCode, 3, 1))
		Buffer(5) = Math4(Mid(TryCode, 6, 1), Mid(TryCode, 12, 1), Mid(TryCode, 1, 1))

		Dim result As String = ""
		Dim i As Integer
		For i = 0 To 5
			result += Buffer(i)
		Next
		Return result
	End Function

End Class
