' 009 started with mono as a user starts it: `Cyvinex.exe -I` adds or updates the patient of
' C:\PTTemp.ini (./C:/PTTemp.ini under MONO_IOMAP=all) in Kanjya.mdb and reports RETURN/EXITCODE
' there; without -I it hands its arguments on to Kanjya2.exe in the Common folder.
Public Class ImportTests

    ' Kanjya.mdb in the NDF folder holds A001 (code 5); C:\PTTemp.ini holds [DATA] with Data's
    ' lines (separated by "|").
    Private Shared Function Setup(ByVal Data As String) As String
        ' Each call builds its own folder, with the NDF path stored in the reg folder that is
        ' handed to the run.
        Dim d As String = NewDir()
        Dim nd As String = Directory.CreateDirectory(Path.Combine(d, "nd")).FullName
        SetReg(Path.Combine(d, "reg"), "NDF", "Folder", nd)
        MakeDb(Path.Combine(nd, "Kanjya.mdb"), "Kanjya")
        Exec(Path.Combine(nd, "Kanjya.mdb"), "INSERT INTO KANJYA(KANJYA_CODE, KARUTE_NO, KANJYA_MEI, FURIGANA, TEL, JYUSYO1) VALUES(@p0, @p1, @p2, @p3, @p4, @p5)",
             5, "A001", "山田 太郎", "ヤマダ タロウ", "03-1111", "東京")
        ' The run's working folder is d, so its C:\PTTemp.ini maps to d/C:/PTTemp.ini.
        Directory.CreateDirectory(Path.Combine(d, "C:"))
        ' Each "|" becomes CRLF so every key sits on its own line, and the file is written in the
        ' Sjis encoding.
        File.WriteAllText(Path.Combine(d, "C:", "PTTemp.ini"), "[DATA]" & vbCrLf & Data.Replace("|", vbCrLf) & vbCrLf, Sjis)
        ' The import runs before Setup returns, so the tests only read its results.
        Run("Cyvinex.exe", d, Path.Combine(d, "reg"), "-I")
        Return d
    End Function

    Private Shared Function ExitCode(ByVal d As String) As String
        ' The result is read back from the RETURN section of the same ini file the program was
        ' given.
        Return Kit.Ini(Path.Combine(d, "C:", "PTTemp.ini"), "RETURN", "EXITCODE")
    End Function

    ' The patient's columns that 009 writes, joined with "|" (NULL as "").
    Private Shared Function Row(ByVal d As String, ByVal Code As Integer) As String
        ' Each column is read with its own SELECT; Convert.ToString turns DBNull into "".
        Return String.Join("|", {"KARUTE_NO", "KANJYA_MEI", "FURIGANA", "SEIBETU", "YUBIN_BANGO", "JYUSYO1", "TEL"}.Select(
            Function(c) Convert.ToString(Exec(Path.Combine(d, "nd", "Kanjya.mdb"), "SELECT " & c & " FROM KANJYA WHERE KANJYA_CODE = @p0", Code))))
    End Function

    <Theory>
    <InlineData("1234567", "123-4567")>
    <InlineData("12345", "123-0000")>
    <InlineData("１２３４５６７", "123-4567")>
    <InlineData("12", "")>
    Public Sub ANewPatientGetsTheNextCodeAndItsFields(ByVal Yubin As String, ByVal Expected As String)
        ' A lowercase "karute" key is still read. The new patient gets code 6, one past the
        ' existing 5, and the missing JYUSYO1 stays empty.
        Dim d As String = Setup("karute=N100|KANJYA_MEI=田中 花子|KANJYA_YOMIGANA=タナカ ハナコ|SEIBETSU=2|TEL=03-2222|YUBIN_BANGO=" & Yubin)
        Assert.Equal("1", ExitCode(d))
        ' Seven digits gain a hyphen after the third digit, five digits are padded with zeros,
        ' full-width digits count like ASCII digits, and two digits give an empty value.
        Assert.Equal("N100|田中 花子|タナカ ハナコ|2|" & Expected & "||03-2222", Row(d, 6))
    End Sub

    <Fact>
    Public Sub AnExistingPatientIsUpdatedAndAnEmptyKeyLeavesItsColumn()
        Dim d As String = Setup("KARUTE=A001|KANJYA_MEI=|KANJYA_YOMIGANA=ヤマダ ハナコ|JYUSYO1=大阪|TEL=")
        Assert.Equal("1", ExitCode(d))
        ' An empty TEL keeps the stored number, but with KANJYA_MEI empty the name column ends up
        ' holding the given reading.
        Assert.Equal("A001|ヤマダ ハナコ|ヤマダ ハナコ|||大阪|03-1111", Row(d, 5))
        ' The patient is updated in place, so the row count stays 1.
        Assert.Equal(1L, Exec(Path.Combine(d, "nd", "Kanjya.mdb"), "SELECT COUNT(*) FROM KANJYA"))
    End Sub

    <Fact>
    Public Sub ANonNumericSeibetsuGivesExitCodeMinusOneAndChangesNothing()
        Dim d As String = Setup("KARUTE=A001|KANJYA_MEI=田中|SEIBETSU=男")
        Assert.Equal("-1", ExitCode(d))
        ' The failure leaves every column unchanged, including the name given in the same file.
        Assert.Equal("A001|山田 太郎|ヤマダ タロウ|||東京|03-1111", Row(d, 5))
    End Sub

    <Theory>
    <InlineData("/K 123", "Kanjya2.exe" & vbTab & "/K" & vbTab & "123")>
    <InlineData("", "Kanjya2.exe")>
    Public Sub WithoutDashITheArgumentsReachKanjya2(ByVal Args As String, ByVal Expected As String)
        Dim d As String = NewDir()
        Dim Common As String = Directory.CreateDirectory(Path.Combine(d, "common")).FullName
        SetReg(Path.Combine(d, "reg"), "Common", "CommonFolder", Common)
        File.Copy(Path.Combine(Here, "Tool.exe"), Path.Combine(Common, "Kanjya2.exe"))
        Run("Cyvinex.exe", d, Path.Combine(d, "reg"), Args)
        Dim Log As String = Path.Combine(Common, "tool.log")
        ' Polls up to 300 times at 100 ms (30 s) until the log ends with a line feed, meaning the
        ' line is complete.
        For i As Integer = 1 To 300
            If File.Exists(Log) AndAlso File.ReadAllText(Log).EndsWith(vbLf) Then Exit For
            Threading.Thread.Sleep(100)
        Next
        ' With no arguments, only the program name is logged.
        Assert.Equal(Expected & vbLf, File.ReadAllText(Log))
    End Sub

End Class
