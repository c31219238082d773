' 002 started with mono as a user starts it (`Cyvinex.exe <chart> <date> <plaque> <pocket>`): it
' writes one patient's plaque and pocket results for one date to PTrans.ini in the PLUS3 folder.
Public Class PTransTests

    Private Shared ReadOnly Day As New Date(2026, 12, 1)

    ' A pocket depth column: n at the first point, then zeros (100 digits).
    Private Shared Function DepthColumn(ByVal n As Integer) As String
        ' Yields 100 characters: n in two digits, then 98 zeros. For example, n = 6 gives "06" and
        ' 98 zeros, so each POCKETn column can be told apart by its first two characters.
        Return n.ToString("00") & New String("0"c, 98)
    End Function

    ' A bleeding or pus column: 50 flags with 1 at each of Pos.
    Private Shared Function FlagColumn(ByVal ParamArray Pos() As Integer) As String
        ' Positions are 1-based. Position 0 or a position above 50 throws
        ' IndexOutOfRangeException. FlagColumn(1, 4) sets characters 0 and 3 to "1".
        Dim c() As Char = New String("0"c, 50).ToCharArray()
        For Each i As Integer In Pos
            c(i - 1) = "1"c
        Next
        Return New String(c)
    End Function

    ' Expected value: Pn is POCKETn, S1+4 is SYUKETSU1 OR SYUKETSU4, H3 is HAINO3, else as given.
    Private Shared Function ExpectedValue(ByVal Spec As String) As String
        ' Takes the digits after the leading letter, split on "+". For example, "S1+4" gives n =
        ' {1, 4}, and "P6" gives {6}.
        Dim n() As Integer = Array.ConvertAll(Spec.Substring(1).Split("+"c), Function(s) CInt(s))
        Select Case Spec(0)
            Case "P"c : Return DepthColumn(n(0))
            ' Setup writes SYUKETSUn as FlagColumn(n), so the union of several columns is one
            ' FlagColumn call with all their positions.
            Case "S"c : Return FlagColumn(n)
            ' HAINOn is written as FlagColumn(n + 10), so positions are shifted by 10. "H3+6"
            ' becomes FlagColumn(13, 16).
            Case Else : Return FlagColumn(Array.ConvertAll(n, Function(i) i + 10))
        End Select
    End Function

    ' Folders NDF (the three databases) and PLUS3 in the registry. A001 (code 7) has PLAQUE and
    ' POCKET rows on Day, B002 (8) has none, C003 (9) has a POCKET row with a short column.
    Private Shared Function Setup(ByVal PMode As Integer, ByVal BMode As Integer) As String
        ' Each call gets its own folder, registry and databases, so test cases share no state.
        Dim d As String = NewDir()
        Dim nd As String = Directory.CreateDirectory(Path.Combine(d, "nd")).FullName
        SetReg(Path.Combine(d, "reg"), "NDF", "Folder", nd)
        ' The program writes PTrans.ini into this InstallDir folder; the tests read it from d\p3.
        SetReg(Path.Combine(d, "reg"), "PLUS3", "InstallDir", Directory.CreateDirectory(Path.Combine(d, "p3")).FullName)
        Dim k As String = Path.Combine(nd, "Kanjya.mdb"), pp As String = Path.Combine(nd, "PP.mdb"), iin As String = Path.Combine(nd, "IIN.mdb")
        MakeDb(k, "Kanjya")
        MakeDb(pp, "PP")
        MakeDb(iin, "IIN")
        ' The program is given chart numbers (KARUTE_NO). The other tables key rows by KANJYA_CODE
        ' 7, 8 and 9.
        Exec(k, "INSERT INTO KANJYA(KANJYA_CODE, KARUTE_NO) VALUES(@p0, @p1), (@p2, @p3), (@p4, @p5)", 7, "A001", 8, "B002", 9, "C003")
        ' The PLAQUE row below points PERSON at 3 and TANTO_ISHI at 4. The test checks these two
        ' names as DH_NAME and DR_NAME.
        Exec(iin, "INSERT INTO PERSON(KANRI_ID, MEISYO) VALUES(@p0, @p1), (@p2, @p3)", 3, "佐藤", 4, "鈴木")
        ' This row has MUKO_FLG 1 and PLAQUE1 "void". The test expects P1 = "12", which comes from
        ' the MUKO_FLG 0 row, so this row must not be the one written.
        Exec(pp, "INSERT INTO PLAQUE(KANJYA_NO, SHINRYOBI, MUKO_FLG, PLAQUE1) VALUES(@p0, @p1, @p2, @p3)", 7, Day, 1, "void")
        Exec(pp, "INSERT INTO PLAQUE(KANJYA_NO, SHINRYOBI, MUKO_FLG, KENSASHI, SHISHIKI, PLAQUE1, STIME, ETIME, PERSON, TANTO_ISHI) " &
             "VALUES(@p0, @p1, @p2, @p3, @p4, @p5, @p6, @p7, @p8, @p9)", 7, Day, 0, "01", "11", "12", Day.AddHours(14.5), DBNull.Value, 3, 4)
        ' Cols and Vals stay in the same order so that @pi binds Vals(i). Index 3 is PMODE, 4 is
        ' BMODE, 5 is DOYO and 6 is PERSON.
        Dim Cols As New List(Of String) From {"KANJYA_NO", "SHINRYOBI", "MUKO_FLG", "PMODE", "BMODE", "DOYO", "PERSON"}
        Dim Vals As New List(Of Object) From {7, Day, 0, PMode, BMode, "2", 3}
        ' Each n adds POCKETn, SYUKETSUn and HAINOn at indices 7 + 3(n − 1) onward, 25 columns in
        ' all.
        For n As Integer = 1 To 6
            Cols.AddRange({"POCKET" & n, "SYUKETSU" & n, "HAINO" & n})
            Vals.AddRange({DepthColumn(n), FlagColumn(n), FlagColumn(n + 10)})
        Next
        ' Builds the placeholders @p0 to @p24 from the column positions, so the SQL always matches
        ' Vals.
        Dim Sql As String = "INSERT INTO POCKET(" & String.Join(", ", Cols) & ") VALUES(" & String.Join(", ", Cols.Select(Function(c, i) "@p" & i)) & ")"
        Exec(pp, Sql, Vals.ToArray())
        ' Reuses the same SQL for C003. Index 0 is KANJYA_NO 9 and index 3 sets PMODE to 6.
        Vals(0) = 9
        Vals(3) = 6
        ' Index 7 is POCKET1, now one character instead of 100. The failure test expects ERROR 104
        ' for C003.
        Vals(7) = "1"
        Exec(pp, Sql, Vals.ToArray())
        Return d
    End Function

    Private Shared Function Run002(ByVal d As String, ByVal Args As String) As Integer
        ' Args is split on single spaces, so no single argument may contain a space.
        Return Run("Cyvinex.exe", d, Path.Combine(d, "reg"), Args.Split(" "c))
    End Function

    ''' <summary>
    ''' Each case gives PMode, BMode, the date as typed, and key=spec pairs for [POCKET]. For
    ''' example, with PMode 6, "4P3=P6" expects key 4P3 to hold POCKET6's column.
    ''' </summary>
    <Theory>
    <InlineData(6, 1, "20261201", "1P=P6 1S=S1+2+3+4+5+6 4P1=P4 4P2=P2 4P3=P6 4P4=P5 4S1=S1+4 4H3=H3+6 4S4=S5 6P5=P5 6H3=H3")>
    <InlineData(4, 1, "20261201", "1P=P6 4P2=P2 4S2=S2 6P4=P1 6P5=P4 6P6=P3 6S5=S4 6H6=H3")>
    <InlineData(1, 0, "2026/12/01", "1P=P1 4P3=P1 6P6=P1 6S5=S1 6H2=H1")>
    Public Sub WritesPlaqueAndPocketResults(ByVal PMode As Integer, ByVal BMode As Integer, ByVal Dt As String, ByVal Pocket As String)
        Dim d As String = Setup(PMode, BMode)
        Dim Ini As String = Path.Combine(d, "p3", "PTrans.ini")
        Run002(d, "A001 " & Dt & " 1 1")
        ' A complete run is expected to leave ERROR at 999. The failure cases expect 101, 103, 104
        ' or 1000 instead.
        Assert.Equal("999", Kit.Ini(Ini, "GLOBAL", "ERROR"))
        Assert.Equal("A001", Kit.Ini(Ini, "GLOBAL", "KNO"))
        Assert.Equal("2026/12/01", Kit.Ini(Ini, "GLOBAL", "DATE"))
        Assert.Equal("12" & New String("0"c, 48), Kit.Ini(Ini, "PLAQUE", "SHISHIKI"))
        Assert.Equal("12", Kit.Ini(Ini, "PLAQUE", "P1"))
        Assert.Equal("14:30", Kit.Ini(Ini, "PLAQUE", "S_TIME"))
        Assert.Equal("00:00", Kit.Ini(Ini, "PLAQUE", "E_TIME"))
        ' The file is read whole with Sjis. Contains then checks both names and that DR_NAME is on
        ' the line right after DH_NAME.
        Dim Text As String = File.ReadAllText(Ini, Sjis)
        Assert.Contains("DH_NAME=佐藤" & vbCrLf & "DR_NAME=鈴木", Text)
        Assert.Equal(CStr(PMode), Kit.Ini(Ini, "POCKET", "SOKUTEIHO"))
        Assert.Equal("2", Kit.Ini(Ini, "POCKET", "4D"))
        Assert.Equal("2", Kit.Ini(Ini, "POCKET", "6D"))
        For Each Item As String In Pocket.Split(" "c)
            ' Item appears on both sides, so a failing comparison shows which key and spec
            ' differed.
            Assert.Equal(Item & " " & ExpectedValue(Item.Split("="c)(1)), Item & " " & Kit.Ini(Ini, "POCKET", Item.Split("="c)(0)))
        Next
    End Sub

    <Fact>
    Public Sub WithoutRowsThePlaqueAndPocketKeysAreBlanked()
        Dim d As String = Setup(6, 1)
        Dim Ini As String = Path.Combine(d, "p3", "PTrans.ini")
        ' Pre-fills keys with "old" so the run must overwrite them with empty values, not leave
        ' them as they were.
        File.WriteAllText(Ini, "[PLAQUE]" & vbCrLf & "P1=old" & vbCrLf & "DR_NAME=old" & vbCrLf & "[POCKET]" & vbCrLf & "1P=old" & vbCrLf)
        Run002(d, "B002 20261201 1 1")
        Assert.Equal("999", Kit.Ini(Ini, "GLOBAL", "ERROR"))
        ' With no rows, ERROR stays 999 while RETURN and SUCCESS report 0.
        Assert.Equal("0", Kit.Ini(Ini, "RETURN", "PLAQUE"))
        Assert.Equal("0", Kit.Ini(Ini, "PLAQUE", "SUCCESS"))
        Assert.Equal("", Kit.Ini(Ini, "PLAQUE", "P1"))
        Assert.Equal("", Kit.Ini(Ini, "PLAQUE", "DR_NAME"))
        Assert.Equal("0", Kit.Ini(Ini, "RETURN", "POCKET"))
        Assert.Equal("", Kit.Ini(Ini, "POCKET", "1P"))
    End Sub

    ''' <summary>
    ''' Cases: unknown chart, only three arguments, an invalid date, C003's short POCKET1 column,
    ''' and a deleted PP.mdb.
    ''' </summary>
    <Theory>
    <InlineData("Z999 20261201 1 1", "", "101")>
    <InlineData("A001 20261201 1", "", "101")>
    <InlineData("A001 2026-13-45 1 1", "", "1000")>
    <InlineData("C003 20261201 1 1", "", "104")>
    <InlineData("A001 20261201 1 1", "PP.mdb", "103")>
    Public Sub AFailedStepWritesItsErrorCode(ByVal Args As String, ByVal Missing As String, ByVal Expected As String)
        Dim d As String = Setup(6, 1)
        ' An empty Missing deletes nothing.
        If Missing <> "" Then File.Delete(Path.Combine(d, "nd", Missing))
        Run002(d, Args)
        Assert.Equal(Expected, Kit.Ini(Path.Combine(d, "p3", "PTrans.ini"), "GLOBAL", "ERROR"))
    End Sub

End Class
