' Looks up one patient's PLAQUE and POCKET rows for a given date in Jet databases and writes them
' as key/value entries into PTrans.ini, which sits in the folder returned by NTPath.GetT3Folder.
' Main resolves the folders and opens the ini file and three connections. It then parses KaruteNo
' and the date from the arguments and maps KaruteNo to KanjyaNo. After that it fills the GLOBAL,
' RETURN, PLAQUE and POCKET sections, in that order. The Get* helpers combine measurement strings
' position by position, taking the larger two-digit value or OR-ing one-character flags, so a
' multi-point POCKET row can also be written in fewer-point layouts. A status code follows the run
' and is written to GLOBAL/ERROR: 999 on success, otherwise the code of the stage that failed.
Imports System.Data
Imports System.Data.OleDb
Imports NDataLib
Imports System

''' <summary>
''' Main keeps its working state in module fields, while the Get* helpers work only on their
''' parameters.
''' </summary>
Module ModMain

    ''' <summary>
    ''' Holds the values parsed from the command line plus the KanjyaNo looked up from KANJYA. The
    ''' single instance Dinfo serves the whole run.
    ''' </summary>
    Private Structure DI
        Public KanjyaNo As Integer
        Public KaruteNo As String
        ''' <summary>
        ''' Plaque and Pocket come from the third and fourth arguments, or are set to 1 when only
        ''' two arguments are given.
        ''' </summary>
        Public Plaque As Integer
        Public Pocket As Integer
        ''' <summary>
        ''' Used both as the SHINRYOBI filter in the PLAQUE and POCKET queries and as GLOBAL/DATE,
        ''' in both places formatted as yyyy/MM/dd.
        ''' </summary>
        Public Shinryobi As Date
    End Structure
    Dim Dinfo As DI

    ''' <summary>
    ''' Both folders are resolved by NTPath at start. NDFolder holds the three .mdb files and
    ''' Plus3Folder holds PTrans.ini.
    ''' </summary>
    Dim NDFolder As String
    Dim Plus3Folder As String
    ''' <summary>
    ''' kCn opens Kanjya.mdb for the patient lookup, iCn opens IIN.mdb for PERSON names, and pCn
    ''' opens PP.mdb for the PLAQUE and POCKET rows.
    ''' </summary>
    Dim kCn As NOleDb
    Dim iCn As NOleDb
    Dim pCn As NOleDb
    ''' <summary>
    ''' Every result of the run, including the final status, is written through this object.
    ''' </summary>
    Dim Ini As NIni
    ''' <summary>
    ''' These hold PMODE and BMODE of the POCKET row, and PMode selects which point layout is
    ''' expanded.
    ''' </summary>
    Dim PMode As Integer
    Dim BMode As Integer

    ''' <summary>
    ''' Expects either two arguments (KaruteNo, date) or four (KaruteNo, date, Plaque, Pocket). Any
    ''' other count leaves KaruteNo unset, which compares equal to an empty string, so the run stops
    ''' with status 101. The outcome is reported only through GLOBAL/ERROR.
    ''' </summary>
    Sub Main(ByVal CmdArgs() As String)
        ' Sk is set before each stage so that a bare Throw reports that stage. It is 103 for
        ' folder, connection or ini trouble, 101 for a missing or unknown patient, and 104 for the
        ' record sections.
        Dim Sk As Integer = 0
        Dim ii As Integer

        ' Every failure, whether thrown here or by a library call, lands in the single Catch,
        ' which records Sk and closes whatever was opened.
        Try

            ' A folder failure happens before Ini exists, so the Catch cannot write ERROR and the
            ' ini file is left untouched.
            If Not NTPath.CheckNDFolder Then
                Sk = 103
                Throw New Exception
            Else
                NDFolder = NTPath.GetNDFolder
            End If

            If Not NTPath.CheckT3Folder Then
                Sk = 103
                Throw New Exception
            Else
                Plus3Folder = NTPath.GetT3Folder
            End If

            ' The ini file is opened before the databases so that later failures, including failed
            ' connections, can still record their status.
            Ini = New NIni(NFil.GetFullPath(Plus3Folder, "PTrans.ini"))
            pCn = New NOleDb("provider=microsoft.jet.oledb.4.0;data source=" & NFil.GetFullPath(NDFolder, "PP.mdb"))
            iCn = New NOleDb("provider=microsoft.jet.oledb.4.0;data source=" & NFil.GetFullPath(NDFolder, "IIN.mdb") & ";Jet OLEDB:Database Password=YOUR_DB_PASSWORD;")
            kCn = New NOleDb("provider=microsoft.jet.oledb.4.0;data source=" & NFil.GetFullPath(NDFolder, "Kanjya.mdb"))

            ' Sk 1000 covers argument parsing: a CDate or CInt failure on a malformed argument
            ' throws while this value is still set.
            Sk = 1000
            ' Or (not OrElse) evaluates all three checks, and any connection that failed to open
            ' is reported as 103.
            If pCn.Status = False Or kCn.Status = False Or iCn.Status = False Then
                Sk = 103
                Throw New Exception
            End If

            ' An eight-character date is read as yyyyMMdd and rebuilt with slashes before CDate.
            ' Any other length goes to CDate as it is, so its parsing follows the current culture
            ' settings.
            If CmdArgs.Length = 4 Then
                Dinfo.KaruteNo = Trim(CmdArgs(0))
                If CmdArgs(1).Length = 8 Then
                    Dinfo.Shinryobi = CDate(Mid(CmdArgs(1), 1, 4) & "/" & Mid(CmdArgs(1), 5, 2) & "/" & Mid(CmdArgs(1), 7, 2))
                Else
                    Dinfo.Shinryobi = CDate(CmdArgs(1))
                End If
                Dinfo.Plaque = CInt(CmdArgs(2))
                Dinfo.Pocket = CInt(CmdArgs(3))
            ElseIf CmdArgs.Length = 2 Then
                Dinfo.KaruteNo = Trim(CmdArgs(0))
                If CmdArgs(1).Length = 8 Then
                    Dinfo.Shinryobi = CDate(Mid(CmdArgs(1), 1, 4) & "/" & Mid(CmdArgs(1), 5, 2) & "/" & Mid(CmdArgs(1), 7, 2))
                Else
                    Dinfo.Shinryobi = CDate(CmdArgs(1))
                End If
                ' With only two arguments, Plaque and Pocket default to 1.
                Dinfo.Plaque = 1
                Dinfo.Pocket = 1
            End If

            If Dinfo.KaruteNo = "" Then
                Sk = 101
                Throw New Exception
            End If

            ' Quotes in KaruteNo are doubled so the value stays a single SQL string literal. A
            ' result of 0 is then treated as no matching patient.
            Dinfo.KanjyaNo = kCn.GetDataInteger("SELECT KANJYA_CODE FROM KANJYA WHERE KARUTE_NO = '" & Replace(Dinfo.KaruteNo, "'", "''") & "'")
            If Dinfo.KanjyaNo = 0 Then
                Sk = 101
                Throw New Exception
            End If

            ' GLOBAL/KNO and GLOBAL/DATE echo the inputs, and the date is stored in yyyy/MM/dd
            ' form whichever form it was given in.
            If Not Ini.SetIniString("GLOBAL", "KNO", Dinfo.KaruteNo) Then
                Sk = 103
                Throw New Exception
            End If

            If Not Ini.SetIniString("GLOBAL", "DATE", Format(Dinfo.Shinryobi, "yyyy/MM/dd")) Then
                Sk = 103
                Throw New Exception
            End If

            ' This variable is reused, first for the PLAQUE row and then for the POCKET row.
            Dim iRow As DataRow

            '///////////
            'プラーク//
            '/////////

            Sk = 104
            ' Only rows with MUKO_FLG = 0 count. The date goes between # signs, the Jet
            ' date-literal form, and KanjyaNo is numeric, so it needs no quotes. No row yields
            ' Nothing and the empty branch below.
            iRow = pCn.GetDataRow("SELECT * FROM PLAQUE WHERE MUKO_FLG = 0 AND SHINRYOBI = #" & Format(Dinfo.Shinryobi, "yyyy/MM/dd") & "# AND KANJYA_NO = " & Dinfo.KanjyaNo)

            ' In this section the results of SetIniString are not checked, so a failed write does
            ' not change the outcome. The POCKET section below checks every write.
            If Not iRow Is Nothing Then

                Dim Shishiki As String '予後指数
                ' RETURN/PLAQUE and PLAQUE/SUCCESS carry the same flag, which is 1 when a row was
                ' found.
                Ini.SetIniString("RETURN", "PLAQUE", "1")
                Ini.SetIniString("PLAQUE", "SUCCESS", "1")
                Shishiki = ""
                ' Builds a 50-character code with one character per position. It is 2 where
                ' KENSASHI has 1, otherwise 1 where SHISHIKI has 1, otherwise 0, so KENSASHI wins
                ' when both are set. With KENSASHI 010 and SHISHIKI 110 the first three characters
                ' are 120. Positions past the end of a short string count as 0, because Mid
                ' returns an empty string there.
                For ii = 1 To 50
                    If Mid(NGetSqlObject.SetString(iRow("KENSASHI")), ii, 1) = "1" Then
                        Shishiki = Shishiki & "2"
                    ElseIf Mid(NGetSqlObject.SetString(iRow("SHISHIKI")), ii, 1) = "1" Then
                        Shishiki = Shishiki & "1"
                    Else
                        Shishiki = Shishiki & "0"
                    End If
                Next
                Ini.SetIniString("PLAQUE", "SHISHIKI", Shishiki)
                ' P1 to P5 are copied unchanged from PLAQUE1 to PLAQUE5, and SOKUTEIHO takes
                ' PMODE.
                Ini.SetIniString("PLAQUE", "P1", NGetSqlObject.SetString(iRow("PLAQUE1")))
                Ini.SetIniString("PLAQUE", "P2", NGetSqlObject.SetString(iRow("PLAQUE2")))
                Ini.SetIniString("PLAQUE", "P3", NGetSqlObject.SetString(iRow("PLAQUE3")))
                Ini.SetIniString("PLAQUE", "P4", NGetSqlObject.SetString(iRow("PLAQUE4")))
                Ini.SetIniString("PLAQUE", "P5", NGetSqlObject.SetString(iRow("PLAQUE5")))
                Ini.SetIniString("PLAQUE", "SOKUTEIHO", NGetSqlObject.SetString(iRow("PMODE")))
                ' When SetDate yields the default Date value, the time is written as 00:00.
                If NGetSqlObject.SetDate(iRow("STIME")) = Nothing Then
                    Ini.SetIniString("PLAQUE", "S_TIME", "00:00")
                Else
                    ' "HH" is the 24-hour clock, so 14:30 is written as "14:30".
                    Ini.SetIniString("PLAQUE", "S_TIME", Format(NGetSqlObject.SetDate(iRow("STIME")), "HH:mm"))
                End If
                If NGetSqlObject.SetDate(iRow("ETIME")) = Nothing Then
                    Ini.SetIniString("PLAQUE", "E_TIME", "00:00")
                Else
                    Ini.SetIniString("PLAQUE", "E_TIME", Format(NGetSqlObject.SetDate(iRow("ETIME")), "HH:mm"))
                End If
                ' Names are looked up in the PERSON table of IIN.mdb by KANRI_ID: DH_NAME from the
                ' row's PERSON column and DR_NAME from TANTO_ISHI.
                Ini.SetIniString("PLAQUE", "DH_NAME", iCn.GetDataString("SELECT MEISYO FROM PERSON WHERE KANRI_ID = " & NGetSqlObject.SetInteger(iRow("PERSON"))))
                Ini.SetIniString("PLAQUE", "DR_NAME", iCn.GetDataString("SELECT MEISYO FROM PERSON WHERE KANRI_ID = " & NGetSqlObject.SetInteger(iRow("TANTO_ISHI"))))
            Else
                ' With no row, RETURN/PLAQUE and SUCCESS are 0 and every PLAQUE key is overwritten
                ' with an empty value, so nothing from a previous run remains.
                Ini.SetIniString("RETURN", "PLAQUE", "0")
                Ini.SetIniString("PLAQUE", "SUCCESS", "0")
                Ini.SetIniString("PLAQUE", "SHISHIKI", "") '予後指数
                Ini.SetIniString("PLAQUE", "P1", "")
                Ini.SetIniString("PLAQUE", "P2", "")
                Ini.SetIniString("PLAQUE", "P3", "")
                Ini.SetIniString("PLAQUE", "P4", "")
                Ini.SetIniString("PLAQUE", "P5", "")
                Ini.SetIniString("PLAQUE", "SOKUTEIHO", "")
                Ini.SetIniString("PLAQUE", "E_TIME", "")
                Ini.SetIniString("PLAQUE", "S_TIME", "")
                Ini.SetIniString("PLAQUE", "DH_NAME", "")
                Ini.SetIniString("PLAQUE", "DR_NAME", "")
            End If

            '/////////////
            'ポケット//
            '///////////

            iRow = Nothing

            ' The Throws in the POCKET section set no code of their own, so any failed write there
            ' reports 104.
            Sk = 104

            ' Uses the same MUKO_FLG, date and KanjyaNo filters as the PLAQUE query.
            iRow = pCn.GetDataRow("SELECT * FROM POCKET WHERE MUKO_FLG = 0 AND SHINRYOBI = #" & Format(Dinfo.Shinryobi, "yyyy/MM/dd") & "# AND KANJYA_NO = " & Dinfo.KanjyaNo)

            If Not iRow Is Nothing Then
                Dim Shishiki As String '予後指数
                Ini.SetIniString("RETURN", "POCKET", "1")
                Ini.SetIniString("POCKET", "SUCCESS", "1")
                Shishiki = ""
                ' Applies the same 2/1/0 merge of KENSASHI over SHISHIKI as the PLAQUE section.
                For ii = 1 To 50
                    If Mid(NGetSqlObject.SetString(iRow("KENSASHI")), ii, 1) = "1" Then
                        Shishiki = Shishiki & "2"
                    ElseIf Mid(NGetSqlObject.SetString(iRow("SHISHIKI")), ii, 1) = "1" Then
                        Shishiki = Shishiki & "1"
                    Else
                        Shishiki = Shishiki & "0"
                    End If
                Next
                Ini.SetIniString("POCKET", "SHISHIKI", Shishiki)
                ' PMODE decides how the row's columns are spread over the 1-point keys (1P, 1S,
                ' 1H, 1D), the 4-point keys (4P1 to 4P4 and so on) and the 6-point keys. Only 1, 4
                ' and 6 are handled. Any other value writes none of these keys and leaves whatever
                ' the file already held.
                PMode = NGetSqlObject.SetInteger(iRow("PMODE"))
                Ini.SetIniString("POCKET", "SOKUTEIHO", CStr(PMode))
                ' In every case, a BMODE of 0 means only SYUKETSU1 and HAINO1 are used, copied
                ' into each S and H slot. Any other value takes the matching per-point columns.
                BMode = NGetSqlObject.SetInteger(iRow("BMODE"))
                Select Case PMode
                    ' In case 1 only the first columns are read, and the same POCKET1, SYUKETSU1
                    ' and HAINO1 values fill the 1-point keys and every 4- and 6-point slot.
                    Case 1
                        If Not Ini.SetIniString("POCKET", "1P", NGetSqlObject.SetString(iRow("POCKET1"))) Then
                            Throw New Exception
                        End If
                        If Not Ini.SetIniString("POCKET", "1S", NGetSqlObject.SetString(iRow("SYUKETSU1"))) Then
                            Throw New Exception
                        End If
                        If Not Ini.SetIniString("POCKET", "1H", NGetSqlObject.SetString(iRow("HAINO1"))) Then
                            Throw New Exception
                        End If
                        If Not Ini.SetIniString("POCKET", "1D", NGetSqlObject.SetString(iRow("DOYO"))) Then
                            Throw New Exception
                        End If

                        For ii = 1 To 4
                            If Not Ini.SetIniString("POCKET", "4P" & ii, NGetSqlObject.SetString(iRow("POCKET1"))) Then
                                Throw New Exception
                            End If
                            If Not Ini.SetIniString("POCKET", "4S" & ii, NGetSqlObject.SetString(iRow("SYUKETSU1"))) Then
                                Throw New Exception
                            End If
                            If Not Ini.SetIniString("POCKET", "4H" & ii, NGetSqlObject.SetString(iRow("HAINO1"))) Then
                                Throw New Exception
                            End If
                        Next

                        If Not Ini.SetIniString("POCKET", "4D", NGetSqlObject.SetString(iRow("DOYO"))) Then
                            Throw New Exception
                        End If

                        For ii = 1 To 6
                            If Not Ini.SetIniString("POCKET", "6P" & ii, NGetSqlObject.SetString(iRow("POCKET1"))) Then
                                Throw New Exception
                            End If
                            If Not Ini.SetIniString("POCKET", "6S" & ii, NGetSqlObject.SetString(iRow("SYUKETSU1"))) Then
                                Throw New Exception
                            End If
                            If Not Ini.SetIniString("POCKET", "6H" & ii, NGetSqlObject.SetString(iRow("HAINO1"))) Then
                                Throw New Exception
                            End If
                        Next

                        If Not Ini.SetIniString("POCKET", "6D", NGetSqlObject.SetString(iRow("DOYO"))) Then
                            Throw New Exception
                        End If

                    ' In case 4 the 1-point keys are the per-position maximum or OR over all six
                    ' column sets. POCKET5 and 6, SYUKETSU5 and 6 and HAINO5 and 6 are read too,
                    ' so they must hold full-length digit strings even in this mode.
                    Case 4
                        If Not Ini.SetIniString("POCKET", "1P", GetMaxP(NGetSqlObject.SetString(iRow("POCKET1")), NGetSqlObject.SetString(iRow("POCKET2")), NGetSqlObject.SetString(iRow("POCKET3")), NGetSqlObject.SetString(iRow("POCKET4")), NGetSqlObject.SetString(iRow("POCKET5")), NGetSqlObject.SetString(iRow("POCKET6")))) Then
                            Throw New Exception
                        End If
                        If Not Ini.SetIniString("POCKET", "1S", GetMaxS(NGetSqlObject.SetString(iRow("SYUKETSU1")), NGetSqlObject.SetString(iRow("SYUKETSU2")), NGetSqlObject.SetString(iRow("SYUKETSU3")), NGetSqlObject.SetString(iRow("SYUKETSU4")), NGetSqlObject.SetString(iRow("SYUKETSU5")), NGetSqlObject.SetString(iRow("SYUKETSU6")))) Then
                            Throw New Exception
                        End If
                        If Not Ini.SetIniString("POCKET", "1H", GetMaxH(NGetSqlObject.SetString(iRow("HAINO1")), NGetSqlObject.SetString(iRow("HAINO2")), NGetSqlObject.SetString(iRow("HAINO3")), NGetSqlObject.SetString(iRow("HAINO4")), NGetSqlObject.SetString(iRow("HAINO5")), NGetSqlObject.SetString(iRow("HAINO6")))) Then
                            Throw New Exception
                        End If
                        If Not Ini.SetIniString("POCKET", "1D", NGetSqlObject.SetString(iRow("DOYO"))) Then
                            Throw New Exception
                        End If

                        ' The 4-point keys copy columns 1 to 4 directly. The 6-point keys are
                        ' built inside the same loop.
                        For ii = 1 To 4
                            If Not Ini.SetIniString("POCKET", "4P" & ii, NGetSqlObject.SetString(iRow("POCKET" & ii))) Then
                                Throw New Exception
                            End If
                            If NGetSqlObject.SetInteger(iRow("BMODE")) = 0 Then
                                If Not Ini.SetIniString("POCKET", "4S" & ii, NGetSqlObject.SetString(iRow("SYUKETSU1"))) Then
                                    Throw New Exception
                                End If
                                If Not Ini.SetIniString("POCKET", "4H" & ii, NGetSqlObject.SetString(iRow("HAINO1"))) Then
                                    Throw New Exception
                                End If
                            Else
                                If Not Ini.SetIniString("POCKET", "4S" & ii, NGetSqlObject.SetString(iRow("SYUKETSU" & ii))) Then
                                    Throw New Exception
                                End If
                                If Not Ini.SetIniString("POCKET", "4H" & ii, NGetSqlObject.SetString(iRow("HAINO" & ii))) Then
                                    Throw New Exception
                                End If
                            End If

                            ' The 6-point layout is filled from four columns: 6P1 and 6P4 from
                            ' POCKET1, 6P2 from POCKET2, 6P3 and 6P6 from POCKET3, and 6P5 from
                            ' POCKET4.
                            Select Case ii
                                Case 1
                                    If Not Ini.SetIniString("POCKET", "6P1", NGetSqlObject.SetString(iRow("POCKET1"))) Then
                                        Throw New Exception
                                    End If
                                    If Not Ini.SetIniString("POCKET", "6P4", NGetSqlObject.SetString(iRow("POCKET1"))) Then
                                        Throw New Exception
                                    End If
                                    If NGetSqlObject.SetInteger(iRow("BMODE")) = 0 Then
                                        If Not Ini.SetIniString("POCKET", "6S1", NGetSqlObject.SetString(iRow("SYUKETSU1"))) Then
                                            Throw New Exception
                                        End If
                                        If Not Ini.SetIniString("POCKET", "6H1", NGetSqlObject.SetString(iRow("HAINO1"))) Then
                                            Throw New Exception
                                        End If
                                        If Not Ini.SetIniString("POCKET", "6S4", NGetSqlObject.SetString(iRow("SYUKETSU1"))) Then
                                            Throw New Exception
                                        End If
                                        If Not Ini.SetIniString("POCKET", "6H4", NGetSqlObject.SetString(iRow("HAINO1"))) Then
                                            Throw New Exception
                                        End If
                                    Else
                                        If Not Ini.SetIniString("POCKET", "6S1", NGetSqlObject.SetString(iRow("SYUKETSU1"))) Then
                                            Throw New Exception
                                        End If
                                        If Not Ini.SetIniString("POCKET", "6H1", NGetSqlObject.SetString(iRow("HAINO1"))) Then
                                            Throw New Exception
                                        End If
                                        If Not Ini.SetIniString("POCKET", "6S4", NGetSqlObject.SetString(iRow("SYUKETSU1"))) Then
                                            Throw New Exception
                                        End If
                                        If Not Ini.SetIniString("POCKET", "6H4", NGetSqlObject.SetString(iRow("HAINO1"))) Then
                                            Throw New Exception
                                        End If
                                    End If
                                Case 2
                                    If Not Ini.SetIniString("POCKET", "6P2", NGetSqlObject.SetString(iRow("POCKET2"))) Then
                                        Throw New Exception
                                    End If
                                    If NGetSqlObject.SetInteger(iRow("BMODE")) = 0 Then
                                        If Not Ini.SetIniString("POCKET", "6S2", NGetSqlObject.SetString(iRow("SYUKETSU1"))) Then
                                            Throw New Exception
                                        End If
                                        If Not Ini.SetIniString("POCKET", "6H2", NGetSqlObject.SetString(iRow("HAINO1"))) Then
                                            Throw New Exception
                                        End If
                                    Else
                                        If Not Ini.SetIniString("POCKET", "6S2", NGetSqlObject.SetString(iRow("SYUKETSU2"))) Then
                                            Throw New Exception
                                        End If
                                        If Not Ini.SetIniString("POCKET", "6H2", NGetSqlObject.SetString(iRow("HAINO2"))) Then
                                            Throw New Exception
                                        End If
                                    End If
                                Case 3
                                    If Not Ini.SetIniString("POCKET", "6P3", NGetSqlObject.SetString(iRow("POCKET3"))) Then
                                        Throw New Exception
                                    End If
                                    If Not Ini.SetIniString("POCKET", "6P6", NGetSqlObject.SetString(iRow("POCKET3"))) Then
                                        Throw New Exception
                                    End If
                                    ' Position 3 feeds both 6S3/6H3 and 6S6/6H6 from the same
                                    ' column, matching how 6P3 and 6P6 both take POCKET3.
                                    If NGetSqlObject.SetInteger(iRow("BMODE")) = 0 Then
                                        If Not Ini.SetIniString("POCKET", "6S3", NGetSqlObject.SetString(iRow("SYUKETSU1"))) Then
                                            Throw New Exception
                                        End If
                                        If Not Ini.SetIniString("POCKET", "6H3", NGetSqlObject.SetString(iRow("HAINO1"))) Then
                                            Throw New Exception
                                        End If
                                        If Not Ini.SetIniString("POCKET", "6S6", NGetSqlObject.SetString(iRow("SYUKETSU1"))) Then
                                            Throw New Exception
                                        End If
                                        If Not Ini.SetIniString("POCKET", "6H6", NGetSqlObject.SetString(iRow("HAINO1"))) Then
                                            Throw New Exception
                                        End If
                                    Else
                                        If Not Ini.SetIniString("POCKET", "6S3", NGetSqlObject.SetString(iRow("SYUKETSU3"))) Then
                                            Throw New Exception
                                        End If
                                        If Not Ini.SetIniString("POCKET", "6H3", NGetSqlObject.SetString(iRow("HAINO3"))) Then
                                            Throw New Exception
                                        End If
                                        If Not Ini.SetIniString("POCKET", "6S6", NGetSqlObject.SetString(iRow("SYUKETSU3"))) Then
                                            Throw New Exception
                                        End If
                                        If Not Ini.SetIniString("POCKET", "6H6", NGetSqlObject.SetString(iRow("HAINO3"))) Then
                                            Throw New Exception
                                        End If
                                    End If
                                Case 4
                                    ' POCKET4 fills only 6P5.
                                    If Not Ini.SetIniString("POCKET", "6P5", NGetSqlObject.SetString(iRow("POCKET4"))) Then
                                        Throw New Exception
                                    End If
                                    If NGetSqlObject.SetInteger(iRow("BMODE")) = 0 Then
                                        If Not Ini.SetIniString("POCKET", "6S5", NGetSqlObject.SetString(iRow("SYUKETSU1"))) Then
                                            Throw New Exception
                                        End If
                                        If Not Ini.SetIniString("POCKET", "6H5", NGetSqlObject.SetString(iRow("HAINO1"))) Then
                                            Throw New Exception
                                        End If
                                    Else
                                        If Not Ini.SetIniString("POCKET", "6S5", NGetSqlObject.SetString(iRow("SYUKETSU4"))) Then
                                            Throw New Exception
                                        End If
                                        If Not Ini.SetIniString("POCKET", "6H5", NGetSqlObject.SetString(iRow("HAINO4"))) Then
                                            Throw New Exception
                                        End If
                                    End If
                            End Select
                        Next

                        ' 4D and 6D both take DOYO, since there is a single DOYO column for every
                        ' layout.
                        If Not Ini.SetIniString("POCKET", "4D", NGetSqlObject.SetString(iRow("DOYO"))) Then
                            Throw New Exception
                        End If

                        If Not Ini.SetIniString("POCKET", "6D", NGetSqlObject.SetString(iRow("DOYO"))) Then
                            Throw New Exception
                        End If
                    ' In case 6 the 1-point keys merge all six sets as in case 4, and the 6-point
                    ' keys are direct copies of each column.
                    Case 6
                        If Not Ini.SetIniString("POCKET", "1P", GetMaxP(NGetSqlObject.SetString(iRow("POCKET1")), NGetSqlObject.SetString(iRow("POCKET2")), NGetSqlObject.SetString(iRow("POCKET3")), NGetSqlObject.SetString(iRow("POCKET4")), NGetSqlObject.SetString(iRow("POCKET5")), NGetSqlObject.SetString(iRow("POCKET6")))) Then
                            Throw New Exception
                        End If
                        If Not Ini.SetIniString("POCKET", "1S", GetMaxS(NGetSqlObject.SetString(iRow("SYUKETSU1")), NGetSqlObject.SetString(iRow("SYUKETSU2")), NGetSqlObject.SetString(iRow("SYUKETSU3")), NGetSqlObject.SetString(iRow("SYUKETSU4")), NGetSqlObject.SetString(iRow("SYUKETSU5")), NGetSqlObject.SetString(iRow("SYUKETSU6")))) Then
                            Throw New Exception
                        End If
                        If Not Ini.SetIniString("POCKET", "1H", GetMaxH(NGetSqlObject.SetString(iRow("HAINO1")), NGetSqlObject.SetString(iRow("HAINO2")), NGetSqlObject.SetString(iRow("HAINO3")), NGetSqlObject.SetString(iRow("HAINO4")), NGetSqlObject.SetString(iRow("HAINO5")), NGetSqlObject.SetString(iRow("HAINO6")))) Then
                            Throw New Exception
                        End If
                        If Not Ini.SetIniString("POCKET", "1D", NGetSqlObject.SetString(iRow("DOYO"))) Then
                            Throw New Exception
                        End If
                        ' 4P1 merges POCKET1 with POCKET4 and 4P3 merges POCKET3 with POCKET6,
                        ' keeping the larger value at each position. POCKET2 and POCKET5 go
                        ' straight to 4P2 and 4P4.
                        If Not Ini.SetIniString("POCKET", "4P1", GetDualP(NGetSqlObject.SetString(iRow("POCKET1")), NGetSqlObject.SetString(iRow("POCKET4")))) Then
                            Throw New Exception
                        End If
                        If Not Ini.SetIniString("POCKET", "4P2", NGetSqlObject.SetString(iRow("POCKET2"))) Then
                            Throw New Exception
                        End If
                        If Not Ini.SetIniString("POCKET", "4P3", GetDualP(NGetSqlObject.SetString(iRow("POCKET3")), NGetSqlObject.SetString(iRow("POCKET6")))) Then
                            Throw New Exception
                        End If
                        If Not Ini.SetIniString("POCKET", "4P4", NGetSqlObject.SetString(iRow("POCKET5"))) Then
                            Throw New Exception
                        End If
                        If NGetSqlObject.SetInteger(iRow("BMODE")) = 0 Then
                            For ii = 1 To 4
                                If Not Ini.SetIniString("POCKET", "4S" & ii, NGetSqlObject.SetString(iRow("SYUKETSU1"))) Then
                                    Throw New Exception
                                End If
                                If Not Ini.SetIniString("POCKET", "4H" & ii, NGetSqlObject.SetString(iRow("HAINO1"))) Then
                                    Throw New Exception
                                End If
                            Next
                        Else
                            ' S and H follow the same pairing: columns 2 and 5 are copied, while 1
                            ' with 4 and 3 with 6 are OR-ed through GetDualS and GetDualH.
                            If Not Ini.SetIniString("POCKET", "4S2", NGetSqlObject.SetString(iRow("SYUKETSU2"))) Then
                                Throw New Exception
                            End If
                            If Not Ini.SetIniString("POCKET", "4H2", NGetSqlObject.SetString(iRow("HAINO2"))) Then
                                Throw New Exception
                            End If
                            If Not Ini.SetIniString("POCKET", "4S4", NGetSqlObject.SetString(iRow("SYUKETSU5"))) Then
                                Throw New Exception
                            End If
                            If Not Ini.SetIniString("POCKET", "4H4", NGetSqlObject.SetString(iRow("HAINO5"))) Then
                                Throw New Exception
                            End If
                            If Not Ini.SetIniString("POCKET", "4S1", GetDualS(NGetSqlObject.SetString(iRow("SYUKETSU1")), NGetSqlObject.SetString(iRow("SYUKETSU4")))) Then
                                Throw New Exception
                            End If
                            If Not Ini.SetIniString("POCKET", "4H1", GetDualH(NGetSqlObject.SetString(iRow("HAINO1")), NGetSqlObject.SetString(iRow("HAINO4")))) Then
                                Throw New Exception
                            End If
                            If Not Ini.SetIniString("POCKET", "4S3", GetDualS(NGetSqlObject.SetString(iRow("SYUKETSU3")), NGetSqlObject.SetString(iRow("SYUKETSU6")))) Then
                                Throw New Exception
                            End If
                            If Not Ini.SetIniString("POCKET", "4H3", GetDualH(NGetSqlObject.SetString(iRow("HAINO3")), NGetSqlObject.SetString(iRow("HAINO6")))) Then
                                Throw New Exception
                            End If
                        End If
                        If Not Ini.SetIniString("POCKET", "4D", NGetSqlObject.SetString(iRow("DOYO"))) Then
                            Throw New Exception
                        End If
                        For ii = 1 To 6
                            If Not Ini.SetIniString("POCKET", "6P" & ii, NGetSqlObject.SetString(iRow("POCKET" & ii))) Then
                                Throw New Exception
                            End If
                            If NGetSqlObject.SetInteger(iRow("BMODE")) = 0 Then
                                If Not Ini.SetIniString("POCKET", "6S" & ii, NGetSqlObject.SetString(iRow("SYUKETSU1"))) Then
                                    Throw New Exception
                                End If
                                If Not Ini.SetIniString("POCKET", "6H" & ii, NGetSqlObject.SetString(iRow("HAINO1"))) Then
                                    Throw New Exception
                                End If
                            Else
                                If Not Ini.SetIniString("POCKET", "6S" & ii, NGetSqlObject.SetString(iRow("SYUKETSU" & ii))) Then
                                    Throw New Exception
                                End If
                                If Not Ini.SetIniString("POCKET", "6H" & ii, NGetSqlObject.SetString(iRow("HAINO" & ii))) Then
                                    Throw New Exception
                                End If
                            End If
                        Next
                        If Not Ini.SetIniString("POCKET", "6D", NGetSqlObject.SetString(iRow("DOYO"))) Then
                            Throw New Exception
                        End If
                End Select
                ' DH_NAME is looked up as in the PLAQUE section, and the POCKET section writes no
                ' DR_NAME key.
                If Not Ini.SetIniString("POCKET", "DH_NAME", iCn.GetDataString("SELECT MEISYO FROM PERSON WHERE KANRI_ID = " & NGetSqlObject.SetInteger(iRow("PERSON")))) Then
                    Throw New Exception
                End If
            Else
                ' As in the plaque section, every POCKET key is overwritten with an empty value, so
                ' values from an earlier run do not remain in the file.
                If Not Ini.SetIniString("RETURN", "POCKET", "0") Then
                    Throw New Exception
                End If
                If Not Ini.SetIniString("POCKET", "SUCCESS", "0") Then
                    Throw New Exception
                End If
                ' The list covers every key the three PMODE cases can write: 9 fixed keys, 12
                ' four-point keys for positions 1 to 4, and 18 six-point keys for positions 1 to
                ' 6, which is 39 in all.
                Dim Keys As New List(Of String) From {"SHISHIKI", "SOKUTEIHO", "1P", "1S", "1H", "1D", "4D", "6D", "DH_NAME"}
                For ii = 1 To 6
                    If ii <= 4 Then Keys.AddRange({"4P" & ii, "4S" & ii, "4H" & ii})
                    Keys.AddRange({"6P" & ii, "6S" & ii, "6H" & ii})
                Next
                For Each Key As String In Keys
                    If Not Ini.SetIniString("POCKET", Key, "") Then
                        Throw New Exception
                    End If
                Next
            End If

            iRow = Nothing

            ' ERROR 999 is written only after every earlier step has succeeded, so a reader that
            ' finds 999 knows both sections are complete.
            If Not Ini.SetIniString("GLOBAL", "ERROR", "999") Then
                Throw New Exception
            End If
            Ini.Close()
            kCn.CloseConnection()
            iCn.CloseConnection()
            pCn.CloseConnection()

        Catch ex As Exception
            ' Ini and the connections may not exist yet, depending on where the failure happened,
            ' so each is checked before use. The ERROR write ignores its own result, since there
            ' is nowhere further to report.
            If Not Ini Is Nothing Then
                Ini.SetIniString("GLOBAL", "ERROR", CStr(Sk))
            End If
            If Not kCn Is Nothing Then
                kCn.CloseConnection()
            End If
            If Not pCn Is Nothing Then
                pCn.CloseConnection()
            End If
            If Not iCn Is Nothing Then
                iCn.CloseConnection()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Treats each input as 50 two-digit numbers and returns, for each position, the largest of the
    ''' six as a zero-padded pair. For one position, the values 03, 05, 02, 00, 01 and 04 give 05.
    ''' Each input needs at least 100 digit characters; otherwise Mid returns an empty or
    ''' non-numeric piece, CInt throws, and Main reports status 104.
    ''' </summary>
    Private Function GetMaxP(ByVal D1 As String, ByVal D2 As String, ByVal D3 As String, ByVal D4 As String, ByVal D5 As String, ByVal D6 As String) As String
        Dim b As Integer

        GetMaxP = ""
        For ii As Integer = 1 To 99 Step 2
            b = CInt(Mid(D1, ii, 2))
            If b < CInt(Mid(D2, ii, 2)) Then
                b = CInt(Mid(D2, ii, 2))
            End If
            If b < CInt(Mid(D3, ii, 2)) Then
                b = CInt(Mid(D3, ii, 2))
            End If
            If b < CInt(Mid(D4, ii, 2)) Then
                b = CInt(Mid(D4, ii, 2))
            End If
            If b < CInt(Mid(D5, ii, 2)) Then
                b = CInt(Mid(D5, ii, 2))
            End If
            If b < CInt(Mid(D6, ii, 2)) Then
                b = CInt(Mid(D6, ii, 2))
            End If
            GetMaxP = GetMaxP & String.Format("{0:D2}", b)
        Next
    End Function
    ''' <summary>
    ''' This is the two-input form of GetMaxP, with the same 100-digit requirement. With D1 starting
    ''' 0305 and D2 starting 0402, the result starts 0405.
    ''' </summary>
    Private Function GetDualP(ByVal D1 As String, ByVal D2 As String) As String
        Dim b As Integer

        GetDualP = ""
        For ii As Integer = 1 To 99 Step 2
            b = CInt(Mid(D1, ii, 2))
            If b < CInt(Mid(D2, ii, 2)) Then
                b = CInt(Mid(D2, ii, 2))
            End If
            GetDualP = GetDualP & String.Format("{0:D2}", b)
        Next
    End Function
    ''' <summary>
    ''' Returns a 50-character flag string with 1 wherever any input has the digit 1 at that
    ''' position, and 0 elsewhere. CInt makes the comparison numeric, so only the digit 1 counts.
    ''' Every input must supply 50 digit characters, or CInt throws.
    ''' </summary>
    Private Function GetMaxS(ByVal D1 As String, ByVal D2 As String, ByVal D3 As String, ByVal D4 As String, ByVal D5 As String, ByVal D6 As String) As String
        GetMaxS = ""
        For ii As Integer = 1 To 50
            If CInt(Mid(D1, ii, 1)) = "1" Or CInt(Mid(D2, ii, 1)) = "1" Or CInt(Mid(D3, ii, 1)) = "1" Or CInt(Mid(D4, ii, 1)) = "1" Or CInt(Mid(D5, ii, 1)) = "1" Or CInt(Mid(D6, ii, 1)) = "1" Then
                GetMaxS = GetMaxS & "1"
            Else
                GetMaxS = GetMaxS & "0"
            End If
        Next
    End Function
    ''' <summary>
    ''' This is the two-input OR. With D1 starting 1000 and D2 starting 0010, the result starts
    ''' 1010. Both inputs need 50 digit characters.
    ''' </summary>
    Private Function GetDualS(ByVal D1 As String, ByVal D2 As String) As String
        GetDualS = ""
        For ii As Integer = 1 To 50
            If CInt(Mid(D1, ii, 1)) = "1" Or CInt(Mid(D2, ii, 1)) = "1" Then
                GetDualS = GetDualS & "1"
            Else
                GetDualS = GetDualS & "0"
            End If
        Next
    End Function
    ''' <summary>
    ''' Applies the same position-wise OR as GetMaxS, here to the six HAINO columns, with the same
    ''' 50-digit requirement on each input.
    ''' </summary>
    Private Function GetMaxH(ByVal D1 As String, ByVal D2 As String, ByVal D3 As String, ByVal D4 As String, ByVal D5 As String, ByVal D6 As String) As String
        GetMaxH = ""
        For ii As Integer = 1 To 50
            If CInt(Mid(D1, ii, 1)) = "1" Or CInt(Mid(D2, ii, 1)) = "1" Or CInt(Mid(D3, ii, 1)) = "1" Or CInt(Mid(D4, ii, 1)) = "1" Or CInt(Mid(D5, ii, 1)) = "1" Or CInt(Mid(D6, ii, 1)) = "1" Then
                GetMaxH = GetMaxH & "1"
            Else
                GetMaxH = GetMaxH & "0"
            End If
        Next
    End Function
    ''' <summary>
    ''' Works like GetDualS and is used for the HAINO pairs 1 with 4 and 3 with 6 when BMODE is not
    ''' 0.
    ''' </summary>
    Private Function GetDualH(ByVal D1 As String, ByVal D2 As String) As String
        GetDualH = ""
        For ii As Integer = 1 To 50
            If CInt(Mid(D1, ii, 1)) = "1" Or CInt(Mid(D2, ii, 1)) = "1" Then
                GetDualH = GetDualH & "1"
            Else
                GetDualH = GetDualH & "0"
            End If
        Next
    End Function

End Module
