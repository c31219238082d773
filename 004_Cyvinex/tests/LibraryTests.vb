' 004 のクラスのテスト。期待値はテスト側で求める (/proc、stat、手計算)
Public Class LibraryTests
    Implements IDisposable

    ''' <summary>
    ''' xUnit makes a new instance for each test, so every test gets its own folder, created in New
    ''' and deleted with its contents in Dispose.
    ''' </summary>
    Private ReadOnly _dir As String = Path.Combine(Path.GetTempPath(), "cyv004-" & Guid.NewGuid().ToString("N"))

    Public Sub New()
        Directory.CreateDirectory(_dir)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Directory.Delete(_dir, True)
    End Sub

    ' ダイアログ: チェックして OK なら FineBackUpReCheck が False、未チェックなら変わらない (Xvfb 上で)
    <Theory>
    <InlineData(True, False)>
    <InlineData(False, True)>
    Public Sub Dialog_OkClearsFlagOnlyWhenChecked(ByVal check As Boolean, ByVal expected As Boolean)
        ' ModAll.FineBackUpReCheck is shared module state, so it is reset first; otherwise the
        ' result would depend on test order.
        ModAll.FineBackUpReCheck = True
        Dim f As New FrmFineBackUpCheck
        ' Shown non-modally so the test can set controls and click. Find searches nested controls,
        ' and Single fails unless exactly one matches.
        f.Show()
        CType(f.Controls.Find("CheckBox1", True).Single(), CheckBox).Checked = check
        CType(f.Controls.Find("OK_Button", True).Single(), Button).PerformClick()
        ' Clicking OK must both set DialogResult and hide the form, whether or not the box is
        ' ticked.
        Assert.Equal(DialogResult.OK, f.DialogResult)
        Assert.False(f.Visible)
        Assert.Equal(expected, ModAll.FineBackUpReCheck)
        f.Dispose()
    End Sub

    ' PID の拒否: 長さ、数字以外、別の商品番号、最小値未満、倍数でない、同じ数字が3回
    <Theory>
    <InlineData("01", "01135792468")>
    <InlineData("01", "01135792468A")>
    <InlineData("01", "01１35792468")>
    <InlineData("02", "011367225000")>
    <InlineData("01", "011001464968")>
    <InlineData("01", "011357924681")>
    <InlineData("01", "011357931087")>
    <InlineData("01", "011367225000")>
    Public Sub CheckPid_Refuses(ByVal productNo As String, ByVal pid As String)
        ' The cases follow the order of the comment above. The fourth and last share one PID, so
        ' the fourth differs only by product number.
        Assert.False(NProductLicense.CheckPid(productNo, pid))
    End Sub

    ' 試用版コード (キー 3, 5 で手計算) と認証コード。キーなしはドライブのシリアル (stat -f の ID) から
    <Fact>
    Public Sub TryCode_AndUketsukeCode()
        Dim tryCode As String = NProductLicense.MakeTryCode("123456789012", True, 3, 5)
        ' These expected codes were worked out by hand for keys 3 and 5.
        Assert.Equal("370323141527", tryCode)
        Assert.Equal("531122", NProductLicense.MakeUketsukeCode(tryCode))

        ' stat -f -c %i prints the filesystem ID in hex, uppercased here.
        Dim serial As String = Run("stat", "-f -c %i /").Trim().ToUpperInvariant()
        ' The key is the first decimal digit of a character's code. For example, "A" is 65, giving
        ' 6, and "1" is 49, giving 4.
        Dim k1 As Integer = CInt(CStr(AscW(serial(0)))(0).ToString())
        Dim k2 As Integer = CInt(CStr(AscW(serial(1)))(0).ToString())
        Assert.Equal(NProductLicense.MakeTryCode("123456789012", True, k1, k2), NProductLicense.MakeTryCode("123456789012", False))
    End Sub

    <Theory>
    <InlineData("全角ａｂ1ｱ", 10)>
    <InlineData("", 0)>
    Public Sub LenMbcs_CountsShiftJisBytes(ByVal s As String, ByVal expected As Long)
        ' Full-width characters take two Shift JIS bytes and "1" and the half-width "ｱ" take one
        ' each: 4 × 2 + 1 + 1 = 10.
        Assert.Equal(expected, NStr.LenMbcs(s))
    End Sub

    <Theory>
    <InlineData("123", "123-0000")>
    <InlineData("12345", "123-4500")>
    <InlineData("1234567", "123-4567")>
    <InlineData("１２３-４５６７", "123-4567")>
    <InlineData("12a4567", "")>
    <InlineData("12", "")>
    <InlineData("12345678", "")>
    Public Sub CheckYubin_Formats(ByVal s As String, ByVal expected As String)
        ' From three to seven digits, padded with zeros to seven and split 3-4. Full-width digits
        ' and hyphen are accepted. Letters, two digits or eight digits give "".
        Assert.Equal(expected, NStr.CheckYubin(s))
    End Sub

    <Theory>
    <InlineData("2024/02/10", 0, 0, "2024/02/29")>
    <InlineData("2023/02/01", 0, 0, "2023/02/28")>
    <InlineData("", 2025, 4, "2025/04/30")>
    Public Sub GetLastDay_OfMonth(ByVal day As String, ByVal y As Integer, ByVal m As Integer, ByVal expected As String)
        ' With a Nothing date, the year and month arguments are used instead. The leap-year
        ' February ends on the 29th.
        Dim d As Date = If(day = "", NStr.GetLastDay(Nothing, y, m), NStr.GetLastDay(Date.ParseExact(day, "yyyy/MM/dd", Nothing)))
        Assert.Equal(expected, d.ToString("yyyy/MM/dd"))
    End Sub

    ' 誕生日の前後 (同じ月の前日・翌日、前月・翌月)
    <Theory>
    <InlineData(0, 0, 30)>
    <InlineData(0, -1, 30)>
    <InlineData(0, 1, 29)>
    <InlineData(-1, 0, 30)>
    <InlineData(1, 0, 29)>
    Public Sub GetAge_AroundBirthday(ByVal months As Integer, ByVal days As Integer, ByVal expected As Long)
        ' The birthday is today minus 30 years, moved by the offsets. Tomorrow's date (days +1)
        ' gives 29 because the birthday has not yet come; yesterday's gives 30.
        Assert.Equal(expected, NStr.GetAge(Today.AddYears(-30).AddMonths(months).AddDays(days)))
    End Sub

    <Theory>
    <InlineData("abcdef", 3, "abc")>
    <InlineData("あいう", 4, "あい")>
    <InlineData("あいう", 3, "あ")>
    <InlineData("あい", 1, "")>
    <InlineData("ab", 5, "ab")>
    Public Sub SizeChange_CutsToBytes(ByVal s As String, ByVal size As Integer, ByVal expected As String)
        ' Cuts at a byte limit without splitting a two-byte character. "あいう" with 3 bytes keeps
        ' only "あ" because "い" would need bytes 3 and 4.
        Assert.Equal(expected, NStr.SizeChange(s, size))
    End Sub

    ' "|" は CRLF
    <Theory>
    <InlineData("abcdefg", 3, "abc|def|g")>
    <InlineData("ab|cdefg", 3, "ab|cde|fg")>
    <InlineData("あいう", 4, "あい|う")>
    <InlineData("ab", 3, "ab")>
    Public Sub StrSetCrlf_WrapsLines(ByVal s As String, ByVal bytes As Integer, ByVal expected As String)
        ' An existing CRLF restarts the byte count. "ab|cdefg" with 3 bytes gives "ab", "cde",
        ' "fg".
        Assert.Equal(expected.Replace("|", vbCrLf), NStr.StrSetCrlf(s.Replace("|", vbCrLf), bytes))
    End Sub

    <Theory>
    <InlineData("a|b|c", 1, "a")>
    <InlineData("a|b|c", 2, "a|b")>
    <InlineData("a|b", 5, "a|b")>
    Public Sub StrCutByCrlf_KeepsLines(ByVal s As String, ByVal count As Integer, ByVal expected As String)
        ' Keeps the first count lines; a count above the number of lines returns the text
        ' unchanged.
        Assert.Equal(expected.Replace("|", vbCrLf), NStr.StrCutByCrlf(s.Replace("|", vbCrLf), count))
    End Sub

    ' システム情報がこのマシンと合う
    <Fact>
    Public Sub NSys_FactsOfThisMachine()
        Dim memKb As Long = CLng(Regex.Match(File.ReadAllText("/proc/meminfo"), "MemTotal:\s+(\d+) kB").Groups(1).Value)
        ' Integer division by 1000, not 1024. For example, 16384000 kB becomes "16384MB".
        Assert.Equal((memKb \ 1000).ToString() & "MB", NSys.GetMemoryStatus())

        Dim names As MatchCollection = Regex.Matches(File.ReadAllText("/proc/cpuinfo"), "^model name\s*:\s*(.*)$", RegexOptions.Multiline)
        ' The last "model name" line is used, trimmed, with runs of spaces collapsed to one.
        Assert.Equal(Regex.Replace(names(names.Count - 1).Groups(1).Value.Trim(), " {2,}", " "), NSys.GetCpuName())

        Dim host As String = File.ReadAllText("/proc/sys/kernel/hostname").Trim()
        ' Either the full host name or its first dot-separated label is accepted.
        Assert.Contains(NSys.GetPcName(), {host, host.Split("."c)(0)})
    End Sub

    ' イベントログ (Mono のローカル保存: MONO_EVENTLOG_TYPE は書き込みの度に読まれる)
    <Fact>
    Public Sub SetEventLog_WritesEntry()
        ' The variable is process-wide and points the local store into _dir, so Dispose deletes
        ' the entry too.
        Environment.SetEnvironmentVariable("MONO_EVENTLOG_TYPE", "local:" & _dir)
        Dim msg As String = "entry " & Guid.NewGuid().ToString("N")
        Assert.True(NSys.SetEventLog("Cyvinex004Tests", msg))
        ' The GUID makes the message unique, so finding it in any file under _dir proves this
        ' write.
        Assert.Contains(Directory.GetFiles(_dir, "*", SearchOption.AllDirectories), Function(f) File.ReadAllText(f).Contains(msg))
    End Sub

    ' XML: 設定、保存、読み込み、取得、無いパスはデフォルト値
    <Fact>
    Public Sub NXml_SetSaveLoadGet()
        Dim p As String = Path.Combine(_dir, "s.xml")
        Dim x As New NXml(p)
        Assert.True(x.SetXmlValue("/DATA/A/B", "old"))
        Assert.True(x.SetXmlValue("/DATA/A/B", "10"))
        Assert.True(x.SetXmlValue("/DATA/A/C", "x"))
        ' A path with a predicate cannot be created, so SetXmlValue returns False.
        Assert.False(x.SetXmlValue("/DATA/A/D[@n='1']", "y"))
        x.SaveXmlDocument()

        Dim doc As New XmlDocument
        doc.Load(p)
        Assert.Equal("10", doc.SelectSingleNode("/DATA/A/B").InnerText)
        ' Setting B twice and then C creates the parent A only once.
        Assert.Equal(1, doc.SelectNodes("/DATA/A").Count)

        Dim y As New NXml(p)
        Assert.Equal("x", y.GetXmlValue("/DATA/A/C", "def"))
        Assert.Equal("def", y.GetXmlValue("/DATA/A/Z", "def"))
        ' A malformed XPath returns the default instead of throwing.
        Assert.Equal("def", y.GetXmlValue("/DATA/[", "def"))
        File.WriteAllText(p, "<DATA>")
        ' The malformed file makes the reload fail, but y keeps its earlier document, so C still
        ' reads "x".
        Assert.False(y.LoadXmlDocument())
        Assert.Equal("x", y.GetXmlValue("/DATA/A/C", "def"))
        Assert.False(New NXml(p).SetXmlValue("/DATA/A/B", "1"))
        File.WriteAllText(p, "<DATA>" & vbLf & "  <A>" & vbLf & vbTab & "10" & vbLf & "  </A>" & vbLf & "</DATA>")
        ' Whitespace and line breaks around the text are trimmed, giving "10".
        Assert.Equal("10", New NXml(p).GetXmlValue("/DATA/A", "def"))
    End Sub

    ' フォルダ: 入れ子のコピーと書き込み確認
    <Fact>
    Public Sub NFol_CopyTreeAndCheckWrite()
        Dim src As String = Path.Combine(_dir, "src")
        Dim dst As String = Path.Combine(_dir, "dst")
        Directory.CreateDirectory(Path.Combine(src, "a", "b"))
        Directory.CreateDirectory(Path.Combine(src, "empty"))
        Directory.CreateDirectory(dst)
        File.WriteAllText(Path.Combine(src, "top.txt"), "top")
        File.WriteAllText(Path.Combine(src, "a", "b", "deep.txt"), "deep")
        ' The existing "old" file checks that FolderCopy overwrites.
        File.WriteAllText(Path.Combine(dst, "top.txt"), "old")

        Assert.True(NFol.FolderCopy(src, dst))
        Assert.Equal("top", File.ReadAllText(Path.Combine(dst, "top.txt")))
        Assert.Equal("deep", File.ReadAllText(Path.Combine(dst, "a", "b", "deep.txt")))
        ' Empty folders are copied too, not only folders that contain files.
        Assert.True(Directory.Exists(Path.Combine(dst, "empty")))
        Assert.False(NFol.FolderCopy(Path.Combine(_dir, "none"), dst))

        Assert.True(NFol.CheckFolderWrite(dst))
        ' CheckFolderWrite must leave no probe file behind.
        Assert.False(File.Exists(Path.Combine(dst, "TempCyvinex.txt")))
        Assert.False(NFol.CheckFolderWrite(Path.Combine(_dir, "missing")))
        ' A failed copy or write check must not leave files directly in _dir.
        Assert.Empty(Directory.GetFiles(_dir))
    End Sub

    Private Shared Function Run(ByVal exe As String, ByVal args As String) As String
        Dim psi As New ProcessStartInfo(exe, args) With {.UseShellExecute = False, .RedirectStandardOutput = True}
        Using p As Process = Process.Start(psi)
            ' Output is read to the end before WaitForExit, so a full pipe buffer cannot block the
            ' child while the test waits for it.
            Dim output As String = p.StandardOutput.ReadToEnd()
            p.WaitForExit()
            Return output
        End Using
    End Function

End Class
