''' <summary>
''' Stand-in for the Windows programs that the parts start (Regsvr32.exe, ngen.exe, Tatsujin.exe,
''' Kanjya2.exe). It is copied under each of those names; when started, it appends one line to
''' tool.log in its own folder: its file name, then each argument, separated by tabs.
''' </summary>
Module Tool

    Sub Main(ByVal CmdArgs() As String)
        Dim Self As String = System.Reflection.Assembly.GetEntryAssembly().Location
        Dim Line As String = IO.Path.GetFileName(Self)
        For Each Arg As String In CmdArgs
            Line = Line & vbTab & Arg
        Next
        ' Copies started at once (005 starts Regsvr32.exe without waiting) take turns: each appends
        ' while it holds a lock on tool.log, so no line is lost or overwritten.
        Dim Bytes() As Byte = New Text.UTF8Encoding(False).GetBytes(Line & vbLf)
        Using Log As New IO.FileStream(IO.Path.Combine(IO.Path.GetDirectoryName(Self), "tool.log"), IO.FileMode.OpenOrCreate, IO.FileAccess.Write, IO.FileShare.ReadWrite)
            Do
                Try
                    Log.Lock(0, Long.MaxValue)
                    Exit Do
                Catch ex As IO.IOException
                    Threading.Thread.Sleep(10)
                End Try
            Loop
            Log.Seek(0, IO.SeekOrigin.End)
            Log.Write(Bytes, 0, Bytes.Length)
            Log.Flush()
        End Using
    End Sub

End Module
