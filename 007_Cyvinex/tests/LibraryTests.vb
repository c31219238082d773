' 007 のクラスのテスト。各テストは自分の一時フォルダを使う
Public Class LibraryTests
    Implements IDisposable

    ''' <summary>
    ''' xUnit creates a new class instance for each test, so each test gets its own GUID-named
    ''' folder.
    ''' </summary>
    Private ReadOnly _dir As String = Path.Combine(Path.GetTempPath(), "cyv007-" & Guid.NewGuid().ToString("N"))

    Public Sub New()
        Directory.CreateDirectory(_dir)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Deletes recursively, so whatever a test leaves in the folder is removed too.
        Directory.Delete(_dir, True)
    End Sub

    Private Function MakeFile(ByVal name As String) As String
        Dim f As String = Path.Combine(_dir, name)
        ' The array holds 5000 bytes (indices 0 to 4999).
        Dim data(4999) As Byte
        For i As Integer = 0 To data.Length - 1
            ' (i*7) Mod 251 stays within 0..250, so CByte never overflows; for example, i=36 gives
            ' 252 Mod 251 = 1. The pattern repeats every 251 bytes, which is why gzip can shrink
            ' it below 5000 bytes.
            data(i) = CByte((i * 7) Mod 251)
        Next
        File.WriteAllBytes(f, data)
        Return f
    End Function

    <Fact>
    Public Sub NComp_RoundTrip()
        Dim src As String = MakeFile("a.bin")
        Dim gz As String = Path.Combine(_dir, "a.gz")
        Dim back As String = Path.Combine(_dir, "a.out")
        ' With False the source is kept, as the next check shows; passing True to UnCompressFile
        ' below removes its input file.
        Assert.True(NComp.CompressFile(src, gz, False))
        Assert.True(File.Exists(src))
        Dim packed As Byte() = File.ReadAllBytes(gz)
        ' Every gzip stream starts with the bytes 1F 8B.
        Assert.Equal(New Byte() {&H1F, &H8B}, packed.Take(2).ToArray())
        Assert.True(packed.Length < 5000)
        Assert.True(NComp.UnCompressFile(gz, back, True))
        Assert.False(File.Exists(gz))
        Assert.Equal(File.ReadAllBytes(src), File.ReadAllBytes(back))
    End Sub

    <Fact>
    Public Sub NComp_MissingInput_GivesFalse()
        Dim missing As String = Path.Combine(_dir, "none")
        ' Both calls report a missing input as False instead of throwing.
        Assert.False(NComp.CompressFile(missing, Path.Combine(_dir, "x.gz"), False))
        Assert.False(NComp.UnCompressFile(missing, Path.Combine(_dir, "x"), False))
    End Sub

    <Theory>
    <InlineData("key")>
    <InlineData("a key much longer than eight bytes")>
    Public Sub Ncrypt_RoundTrip(ByVal key As String)
        Dim src As String = MakeFile("p.bin")
        Dim enc As String = Path.Combine(_dir, "p.des")
        Dim dec As String = Path.Combine(_dir, "p.out")
        Assert.True(Ncrypt.EncryptFile(src, enc, key, False))
        ' NotEqual on byte arrays compares contents, so the encrypted file must actually differ
        ' from the source.
        Assert.NotEqual(File.ReadAllBytes(src), File.ReadAllBytes(enc))
        Assert.True(Ncrypt.DecryptFile(enc, dec, key))
        Assert.Equal(File.ReadAllBytes(src), File.ReadAllBytes(dec))
    End Sub

    <Fact>
    Public Sub Ncrypt_WrongKey_DoesNotGivePlainText()
        Dim src As String = MakeFile("w.bin")
        Dim enc As String = Path.Combine(_dir, "w.des")
        Dim dec As String = Path.Combine(_dir, "w.out")
        Assert.True(Ncrypt.EncryptFile(src, enc, "right", False))
        Dim ok As Boolean = Ncrypt.DecryptFile(enc, dec, "wrong")
        ' A wrong key may fail outright or produce other bytes; the test fails only if it returns
        ' True and reproduces the plain text.
        Assert.False(ok AndAlso File.ReadAllBytes(dec).SequenceEqual(File.ReadAllBytes(src)))
    End Sub

    <Fact>
    Public Sub NDraw_RegionHoldsCentreNotCorner()
        Dim rect As New Rectangle(10, 20, 200, 100)
        ' All four ways of building the region cover the same rectangle, from (10,20) to
        ' (210,120), with 60x40 corners.
        Dim regions As Region() = {
            NDraw.CreateRoundRectRgn(10, 20, 210, 120, 60, 40),
            NDraw.CreateRoundRectRgn(rect, 60, 40),
            NDraw.CreateRoundRectRgn(rect, New Size(60, 40)),
            New Region(NDraw.CreateDrawRoundRectPath(10, 20, 210, 120, 60, 40))}
        For Each r As Region In regions
            Assert.True(r.IsVisible(110, 70))
            Assert.True(r.IsVisible(12, 70))
            ' The top-left corner ellipse is centred at (40,40) with radii 30 and 20. For (11,21),
            ' (29/30)^2 + (19/20)^2 ≈ 1.84 > 1, so the point lies outside the rounded corner even
            ' though it is inside the rectangle.
            Assert.False(r.IsVisible(11, 21))
            ' At the bottom-right corner the centre is (180,100): (28/30)^2 + (18/20)^2 ≈ 1.68 >
            ' 1, so the point is outside.
            Assert.False(r.IsVisible(208, 118))
        Next
    End Sub

    <Fact>
    Public Sub NFol_CopiesNestedTree()
        Dim src As String = Path.Combine(_dir, "src")
        Dim dst As String = Path.Combine(_dir, "dst")
        Directory.CreateDirectory(Path.Combine(src, "sub", "deeper"))
        Directory.CreateDirectory(dst)
        File.WriteAllText(Path.Combine(src, "a.txt"), "A")
        File.WriteAllText(Path.Combine(src, "sub", "b.txt"), "B")
        File.WriteAllText(Path.Combine(src, "sub", "deeper", "c.txt"), "C")
        ' A file already at the target holds other text, to check that FolderCopy overwrites it.
        File.WriteAllText(Path.Combine(dst, "a.txt"), "old")
        Assert.True(NFol.FolderCopy(src, dst))
        Assert.Equal("A", File.ReadAllText(Path.Combine(dst, "a.txt")))
        Assert.Equal("B", File.ReadAllText(Path.Combine(dst, "sub", "b.txt")))
        Assert.Equal("C", File.ReadAllText(Path.Combine(dst, "sub", "deeper", "c.txt")))
        ' A missing source folder gives False.
        Assert.False(NFol.FolderCopy(Path.Combine(_dir, "none"), dst))
    End Sub

    <Theory>
    <InlineData("", "")>
    <InlineData("C:\Data", "C:\Data\")>
    <InlineData("C:\Data\", "C:\Data\")>
    Public Sub NFol_CheckFolderPathString(ByVal s As String, ByVal expected As String)
        ' A trailing backslash is added only when missing, and an empty string stays empty.
        Assert.Equal(expected, NFol.CheckFolderPathString(s))
    End Sub

    <Fact>
    Public Sub NFol_CheckFolderWrite()
        Assert.True(NFol.CheckFolderWrite(_dir))
        ' The write check leaves no file behind in the folder.
        Assert.Empty(Directory.GetFiles(_dir))
        Assert.False(NFol.CheckFolderWrite(Path.Combine(_dir, "none")))
    End Sub

    <Fact>
    Public Sub NEvent_EntryIsInEventLog()
        ' Mono の EventLog は使うたびに MONO_EVENTLOG_TYPE を読む
        Environment.SetEnvironmentVariable("MONO_EVENTLOG_TYPE", "local:" & Path.Combine(_dir, "log"))
        Dim msg As String = "test " & Guid.NewGuid().ToString()
        Assert.True(NEvent.SetEventLog("Cyvinex007Test", msg))
        Using log As New EventLog("Application")
            ' The GUID in the message makes it unique; Single throws if no entry or more than one
            ' entry matches.
            Dim entry As EventLogEntry = log.Entries.Cast(Of EventLogEntry)().Single(Function(e) e.Message = msg)
            Assert.Equal("Cyvinex007Test", entry.Source)
            Assert.Equal(EventLogEntryType.Information, entry.EntryType)
        End Using
    End Sub

    <Fact>
    Public Sub NLstItem_ShowsNameInList()
        Using lb As New ListBox()
            ' The extra string arguments do not change the shown text, which is the first
            ' constructor argument.
            lb.Items.Add(New NLstItem("患者一覧", 3, "s1", "s2"))
            lb.Items.Add(New NLstItem("予約", 7))
            Assert.Equal({"患者一覧", "予約"}, lb.Items.Cast(Of Object)().Select(Function(o) lb.GetItemText(o)).ToArray())
        End Using
    End Sub

End Class
