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
        IO.File.AppendAllText(IO.Path.Combine(IO.Path.GetDirectoryName(Self), "tool.log"), Line & vbLf)
    End Sub

End Module
