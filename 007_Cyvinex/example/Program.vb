' 007 のクラスの使い方: 引数のファイルとキーから、出力を <ファイル>_out と <ファイル>_copy に作る
Module Program

    ''' <summary>
    ''' Returns 1 when fewer than two arguments are given, otherwise 0 after every step has run. A
    ''' step that returns False is only printed, and the later steps still run.
    ''' </summary>
    Function Main(ByVal args() As String) As Integer
        If args.Length < 2 Then
            Console.WriteLine("usage: mono Cyvinex007.Example.exe <file> <key>")
            Return 1
        End If
        ' A full path puts the _out and _copy folders beside the input wherever the program is
        ' started. For example, data.bin given in the current folder yields <current
        ' folder>/data.bin_out.
        Dim src As String = Path.GetFullPath(args(0))
        Dim key As String = args(1)
        Dim name As String = Path.GetFileName(src)
        Dim outDir As String = src & "_out"
        ' CreateDirectory does nothing if the folder already exists, so a second run reuses it and
        ' overwrites its files.
        Directory.CreateDirectory(outDir)
        Console.WriteLine("input: {0} ({1} bytes), key: {2}", src, Size(src), key)

        ' NComp: gzip して戻す
        Dim gz As String = Path.Combine(outDir, name & ".gz")
        Dim gunzip As String = Path.Combine(outDir, name & ".gunzip")
        ' Arguments are evaluated left to right, so Size(gz) runs after CompressFile and sees the
        ' file it wrote, or -1 if none was written.
        Console.WriteLine("NComp.CompressFile -> {0}: {1}, {2} bytes", gz, NComp.CompressFile(src, gz, False), Size(gz))
        Console.WriteLine("NComp.UnCompressFile -> {0}: {1}, same as input: {2}", gunzip, NComp.UnCompressFile(gz, gunzip, False), Same(src, gunzip))

        ' Ncrypt: DES で暗号化して戻す
        Dim des As String = Path.Combine(outDir, name & ".des")
        Dim plain As String = Path.Combine(outDir, name & ".decrypted")
        ' The last value is expected to be False, since encrypted output should differ from the
        ' input.
        Console.WriteLine("Ncrypt.EncryptFile -> {0}: {1}, {2} bytes, same as input: {3}", des, Ncrypt.EncryptFile(src, des, key, False), Size(des), Same(src, des))
        Console.WriteLine("Ncrypt.DecryptFile -> {0}: {1}, same as input: {2}", plain, Ncrypt.DecryptFile(des, plain, key), Same(src, plain))

        ' NDraw: 角の丸い四角形を塗って PNG に保存
        Dim png As String = Path.Combine(outDir, name & ".png")
        ' Both shapes cover the same area, given in two ways: the Rectangle form takes a size of
        ' 200x120 from (20,20), and the path form takes the right and bottom edges, 220 and 140.
        Using bmp As New Bitmap(240, 160), g As Graphics = Graphics.FromImage(bmp)
            g.Clear(Color.White)
            g.FillRegion(Brushes.SteelBlue, NDraw.CreateRoundRectRgn(New Rectangle(20, 20, 200, 120), 40, 40))
            g.DrawPath(Pens.Black, NDraw.CreateDrawRoundRectPath(20, 20, 220, 140, 40, 40))
            bmp.Save(png, Imaging.ImageFormat.Png)
        End Using
        Console.WriteLine("NDraw.CreateRoundRectRgn -> {0}: 240x160, rectangle (20,20)-(220,140), corners 40x40", png)

        ' NLstItem: 出力ファイルを ListBox に入れ、表示される文字列を出す
        Using lb As New ListBox()
            For Each f As String In Directory.GetFiles(outDir)
                ' CInt narrows the Long size and throws OverflowException for files of 2 GiB or
                ' more.
                lb.Items.Add(New NLstItem(Path.GetFileName(f), CInt(Size(f))))
            Next
            For Each item As NLstItem In lb.Items
                ' GetItemText returns the text the ListBox would display for the object, which
                ' shows what NLstItem exposes for display.
                Console.WriteLine("NLstItem in ListBox shows: {0} (ItemData {1})", lb.GetItemText(item), item.ItemData)
            Next
        End Using

        ' NFol: 出力フォルダをコピー
        Dim copy As String = src & "_copy"
        ' The target must exist before CheckFolderWrite, which gives False for a missing folder.
        Directory.CreateDirectory(copy)
        Console.WriteLine("NFol.CheckFolderWrite({0}): {1}", copy, NFol.CheckFolderWrite(copy))
        ' GetFiles counts only the files at the top of the copy.
        Console.WriteLine("NFol.FolderCopy -> {0}: {1}, {2} files", copy, NFol.FolderCopy(outDir, copy), Directory.GetFiles(copy).Length)

        ' NEvent: イベントログに書く
        Console.WriteLine("NEvent.SetEventLog(Cyvinex007Example) -> {0}: {1}", Environment.GetEnvironmentVariable("MONO_EVENTLOG_TYPE"), NEvent.SetEventLog("Cyvinex007Example", "processed " & src))
        Return 0
    End Function

    Private Function Size(ByVal f As String) As Long
        ' -1 marks a missing file, so a step that wrote nothing prints -1 instead of throwing.
        If Not File.Exists(f) Then Return -1
        Return New FileInfo(f).Length
    End Function

    Private Function Same(ByVal a As String, ByVal b As String) As Boolean
        ' Both files are read whole into memory; SequenceEqual compares the lengths and then each
        ' byte.
        If Not File.Exists(a) OrElse Not File.Exists(b) Then Return False
        Return File.ReadAllBytes(a).SequenceEqual(File.ReadAllBytes(b))
    End Function

End Module
