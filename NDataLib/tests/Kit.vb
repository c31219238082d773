' Shared by the tests of NDataLib, 002 and 009: temp folders, databases made from db/*.sql,
' rows inserted with parameters, Mono registry values and programs started with mono.
Friend Module Kit

    Friend ReadOnly Here As String = AppDomain.CurrentDomain.BaseDirectory
    Friend ReadOnly Sjis As Text.Encoding = Text.Encoding.GetEncoding(932)

    Friend Function NewDir() As String
        Return Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())).FullName
    End Function

    ' Makes File from db/<Name>.sql, as `sqlite3 File < db/Name.sql` does.
    Friend Sub MakeDb(ByVal File As String, ByVal Name As String)
        Dim d As String = Here
        Do Until IO.File.Exists(Path.Combine(d, "db", Name & ".sql"))
            d = Path.GetDirectoryName(d.TrimEnd("/"c))
        Loop
        Exec(File, IO.File.ReadAllText(Path.Combine(d, "db", Name & ".sql")))
    End Sub

    ' Runs Sql on the SQLite file with Values bound to @p0, @p1, ...; returns the first column.
    Friend Function Exec(ByVal File As String, ByVal Sql As String, ByVal ParamArray Values() As Object) As Object
        Using Cn As New SqliteConnection("Data Source=" & File)
            Cn.Open()
            Using Cmd As New SqliteCommand(Sql, Cn)
                For i As Integer = 0 To Values.Length - 1
                    Cmd.Parameters.AddWithValue("@p" & i, Values(i))
                Next
                Return Cmd.ExecuteScalar()
            End Using
        End Using
    End Function

    ' HKEY_LOCAL_MACHINE\SOFTWARE\Cyvinex\<Key> Name=Value in Mono's file registry at Reg.
    Friend Sub SetReg(ByVal Reg As String, ByVal Key As String, ByVal Name As String, ByVal Value As String)
        Dim d As String = Directory.CreateDirectory(Path.Combine(Reg, "LocalMachine", "software", "cyvinex", Key.ToLower())).FullName
        Dim x As New Xml.Linq.XElement("values", New Xml.Linq.XElement("value", New Xml.Linq.XAttribute("name", Name), New Xml.Linq.XAttribute("type", "string"), Value))
        x.Save(Path.Combine(d, "values.xml"))
    End Sub

    ' Starts a program of the test folder with mono in Dir, as a user does; returns its exit code.
    Friend Function Run(ByVal Exe As String, ByVal Dir As String, ByVal Reg As String, ByVal ParamArray Args() As String) As Integer
        Dim Info As New ProcessStartInfo("mono", """" & Path.Combine(Here, Exe) & """ " & String.Join(" ", Args))
        Info.UseShellExecute = False
        Info.WorkingDirectory = Dir
        Info.EnvironmentVariables("MONO_IOMAP") = "all"
        Info.EnvironmentVariables("MONO_REGISTRY_PATH") = Reg
        Using p As Process = Process.Start(Info)
            Assert.True(p.WaitForExit(60000))
            Return p.ExitCode
        End Using
    End Function

    ' Reads an INI value with NIni, the reader the programs use.
    Friend Function Ini(ByVal File As String, ByVal Section As String, ByVal Key As String) As String
        Return New NDataLib.NIni(File).GetIniString(Section, Key, Nothing)
    End Function

End Module
