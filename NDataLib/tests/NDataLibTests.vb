' NIni and NOleDb rules that the runs of 002 and 009 do not reach.
Public Class NDataLibTests

    ''' <summary>
    ''' "Karute = A-001" matches "data"/"karute" because FindKey ignores case and trims around "=".
    ''' Section Other gives "other" because the search stops at the next header.
    ''' </summary>
    <Theory>
    <InlineData("data", "karute", "A-001")>
    <InlineData("DATA", "NAME", "山田 太郎")>
    <InlineData("Other", "KARUTE", "other")>
    <InlineData("DATA", "NONE", "def")>
    <InlineData("NONE", "KARUTE", "def")>
    Public Sub GetIniStringFindsSectionAndKeyWhateverTheirCaseElseTheDefault(ByVal Section As String, ByVal Key As String, ByVal Expected As String)
        Dim f As String = Path.Combine(NewDir(), "t.ini")
        File.WriteAllText(f, "[DATA]" & vbCrLf & "Karute = A-001" & vbCrLf & "NAME=山田 太郎" & vbCrLf & "[OTHER]" & vbCrLf & "KARUTE=other" & vbCrLf, Sjis)
        Assert.Equal(Expected, New NIni(f).GetIniString(Section, Key, "def"))
    End Sub

    <Fact>
    Public Sub SetIniStringWritesThroughAtOnceOrReturnsFalse()
        Dim d As String = NewDir()
        Dim f As String = Path.Combine(d, "t.ini")
        ' The file does not exist yet, so the constructor starts with no lines and Get returns the
        ' default.
        Dim Ini As New NIni(f)
        Assert.Equal("def", Ini.GetIniString("A", "K", "def"))
        Assert.True(Ini.SetIniString("A", "K", "1"))
        Assert.True(Ini.SetIniString("B", "K", "名前"))
        ' Section "a" matches [A], so K2 is inserted after that section's last non-blank line,
        ' before [B].
        Assert.True(Ini.SetIniString("a", "K2", "2"))
        ' The existing K line is rewritten with the key as passed, hence "k=3".
        Assert.True(Ini.SetIniString("A", "k", "3"))
        Assert.Equal("[A]|k=3|K2=2|[B]|K=名前|", File.ReadAllText(f, Sjis).Replace(vbCrLf, "|"))
        ' The missing folder makes the FileStream throw, so SetIniString returns False.
        Assert.False(New NIni(Path.Combine(d, "none", "t.ini")).SetIniString("A", "K", "1"))
    End Sub

    <Fact>
    Public Sub NOleDbGivesEmptyForNullNothingForNoRowAndFalseOnFailure()
        Dim f As String = Path.Combine(NewDir(), "IIN.mdb")
        MakeDb(f, "IIN")
        Exec(f, "INSERT INTO PERSON(KANRI_ID, MEISYO) VALUES(@p0, @p1)", 1, DBNull.Value)
        Dim Cn As New NOleDb("provider=microsoft.jet.oledb.4.0;data source=" & f)
        Assert.True(Cn.Status)
        Assert.Equal("", Cn.GetDataString("SELECT MEISYO FROM PERSON WHERE KANRI_ID = 1"))
        ' No row makes ExecuteScalar return Nothing rather than DBNull, and CType keeps it
        ' Nothing.
        Assert.Null(Cn.GetDataString("SELECT MEISYO FROM PERSON WHERE KANRI_ID = 2"))
        Assert.False(Cn.Query("UPDATE NOTABLE SET A = 1"))
        Assert.Null(Cn.GetDataRow("SELECT * FROM NOTABLE"))
        Cn.CloseConnection()
    End Sub

End Class
