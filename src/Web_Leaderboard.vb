' Writes an HTML leaderboard page for the season, either league-wide or for one conference, into
' the year's HTML folder under glUserPath. WebLeaderBoard dates the page from the latest archived
' schedule entry, opens the shared stream glWebFS and writer glWebSR, writes the masthead and then
' calls Web_Leaders. Web_Leaders calls WebSSPlayer once per page of categories: two batting pages,
' then two pitching pages. For each category, WebSSPlayer loads and sorts the stats and writes a
' top-ten table into the same writer. All writing happens between OpenWebFile and WebClose, and
' every opened box must be closed in order.
Option Strict Off
Option Explicit On

Module Web_Leaderboard

    ''' <summary>
    ''' Running count of category tables written; WebSSPlayer increments it, and it is set back to 0
    ''' before the pitching pages.
    ''' </summary>
    Dim mRow As Integer = 0

    Public Sub WebLeaderBoard(ByVal sConf As Integer)
        Dim i As Integer
        Dim tFileName, tFilePath, tWeb, CurrMonth As String
        Dim CurrWeek, cSchedCount As Integer

        ' Scans backwards and stops at the highest index from 1 up whose entry is archived; if
        ' none is archived, CurrWeek stays 0 and entry 0 supplies the date.
        For i = glScheduleDB.Count - 1 To 1 Step -1
            If glScheduleDB(i).Archived = True Then
                CurrWeek = i
                Exit For
            End If
        Next i

        CheckHTML()

        '-- create file paths
        tFilePath = glUserPath & "HTML\" & Trim(glYear) & "\"
        tFileName = glUserPath & "HTML\" & Trim(glYear) & "\assets\"

        SaveAssets(tFileName)

        ' With a conference the file name uses its lowercased sName, e.g. leaders_east.html;
        ' otherwise the name is leaders.html.
        If sConf > 0 Then
            tWeb = tFilePath & "leaders_" & LCase(Trim(glConfDB(sConf).sName)) & ".html"
        Else
            tWeb = tFilePath & "leaders.html"
        End If

        OpenWebFile(glWebFS, tWeb)

        ' glWebSR wraps glWebFS and is the writer every later step writes to, including
        ' Web_Leaders, so it must exist before any box is opened.
        glWebSR = New IO.StreamWriter(glWebFS)
        LoadSplitTxt()

        ' Opens three nested boxes; the first Div_Footer_Box below closes lefttitle_stats, and the
        ' second one after righttitle_stats closes masthead1, leaving wrapper open.
        Column_Header_Box("wrapper", "", glWebSR)
        Column_Header_Box("masthead1", "", glWebSR)
        Column_Header_Box("lefttitle_stats", "", glWebSR)

        CurrMonth = Trim(glYear) & " - Leaders"
        If sConf > 0 Then
            CurrMonth = CurrMonth & ", " & Trim(glConfDB(sConf).Name)
        End If

        glWebSR.Write("<p " & fClassName("title3") & ">" & CurrMonth & "</p>")
        Div_Footer_Box(glWebSR)

        Column_Header_Box("righttitle_stats", "", glWebSR)
        ' The right-hand title is the month, day and year of the schedule entry found by the
        ' backward scan.
        CurrMonth = fGetMonth(glScheduleDB(CurrWeek).Month) & " " & Format(glScheduleDB(CurrWeek).Day, "") & ", " & Format(glScheduleDB(CurrWeek).Year, "")
        glWebSR.Write("<p " & fClassName("title4") & ">" & CurrMonth & "</p>")
        Div_Footer_Box(glWebSR)
        Div_Footer_Box(glWebSR)

        Column_Header_Box("line", "", glWebSR)
        glWebSR.Write("<img src="" assets/weekly-line2.jpg"">")
        Div_Footer_Box(glWebSR)

        ' colwrapper stays open around all the leader tables; the two closes after Web_Leaders end
        ' it and then wrapper.
        Column_Header_Box("colwrapper", "", glWebSR)

        Web_Leaders(sConf)


        Div_Footer_Box(glWebSR)
        Div_Footer_Box(glWebSR)

        WebClose()
    End Sub
    'Call to determine which page is being drawn
    Public Sub Web_Leaders(ByVal sConf As Integer)
        Dim i As Integer

        ' Pages 1 and 2 are batting and 3 and 4 pitching; mRow restarts at 0 before page 3 so
        ' pitching tables are counted on their own.
        For i = 1 To 4
            If i = 3 Then mRow = 0
            WebSSPlayer(sConf, i)
        Next i
    End Sub
    'Put together the data for the page
    Public Sub WebSSPlayer(ByVal sConf As Integer, ByVal sPage As Integer)
        Dim tStr, tStr1, tName As String
        Dim z, i As Integer
        Dim tFormat As String
        Dim tID, tRunning As Single
        Dim tNLStr, tNLStr1, tNLSort() As String
        Dim tSortStr(), tDataStr, tNLDataStr, Pos As String
        Dim cRep As Integer

        ' Each page sets up 15 category slots. A tNLDataStr digit above 0 shows the slot and is
        ' passed to fGetTeamString. tStr holds two digits per slot naming the stat column sorted
        ' and shown. tNLStr1 picks the number format, and tSortStr gives the column label. The
        ' empty trailing labels on pages 2 and 4 line up with 0 digits, so those slots are
        ' skipped.
        Select Case sPage
            Case 1 'Batting 1
                tNLSort = Split("BATTING AVG*OBP*SLG*OPS*GAMES*AB*PA*RUNS*TOTAL BASES*HITS*DOUBLES*TRIPLES*HOME RUNS*RBI*RUNS CREATED", "*")
                tSortStr = Split("AVG*OBP*SLG*OPS*G*AB*PA*RUNS*TB*HITS*2B*3B*HR*RBI*RC", "*")

                tNLDataStr = "111111111111111"
                tNLStr = "111100000000000"
                tDataStr = "252525252525252525252525252525"
                tStr = "151617240304250518060708091027"
                tStr1 = "111111111111111"
                tNLStr1 = "111100000000000"
                cRep = 0
            Case 2 'Batting 2
                tNLSort = Split("STRIKEOUTS*WALKS*STOLEN BASES*CAUGHT STEALING*HIT BY PITCH*SAC HITS*SAC FLIES*INTENTIONAL WALKS*GIDP*OUTS*****", "*")
                tSortStr = Split("K*BB*SB*CS*HBP*SAC*SF*IBB*GDP*OUTS*****", "*")

                tNLDataStr = "111111111100000"
                tNLStr = "000000000000000"
                tDataStr = "252525252525252525252525252525"
                tStr = "141311122219202123260000000000"
                tStr1 = "111111111111111"
                tNLStr1 = "000000000000000"
                cRep = 15
            Case 3
                tNLSort = Split("ERA*WINS*WON-LOSS%*WHIP*HITS/9 INN*WALKS/9 INN*K/9 INN*GAMES*SAVES*INNINGS PITCHED*STRIKEOUTS*GAMES STARTED*COMPLETE GAMES*SHUTOUTS*BATTERS FACED", "*")
                tSortStr = Split("ERA*W*W-L%*WHIP*H/9*BB/9*K/9*G*SV*IP*K*GS*CG*SHO*BF", "*")

                tNLDataStr = "222222222222222"
                tNLStr = "101111100000000"
                tDataStr = "111111111111111111111111111111"
                tStr = "220332232930310510111806080921"
                tStr = "220331232930270510111806080921"
                tStr1 = "211222111111111"
                tNLStr1 = "201222200300000"
                cRep = 25
            Case 4
                tNLSort = Split("HOME RUNS*WALKS*HITS*SO TO WALK*LOSSES*EARNED RUNS*WILD PITCHES*HIT BATSMEN*GAMES FINISHED*QUALITY STARTS*HOLDS*BLOWN SAVES***", "*")
                tSortStr = Split("HR*W*H*K/W*L*ER*WP*HBP*GF*QS*Hld*BS***", "*")

                tNLDataStr = "222222222222000"
                tNLStr = "000100000000000"
                tDataStr = "111111111111111111111111111111"
                tStr = "151612260414201907353736000000"
                tStr = "151612260414201907323433000000"
                tStr1 = "111111111111111"
                tNLStr1 = "000200000000000"
                cRep = 38

        End Select

        Select Case sPage
            Case 1, 2
                GetBatStats()
            Case 3, 4
                GetPitchStats()
        End Select

        For i = 1 To 15
            Dim tShow As Integer = Val(Mid(tNLDataStr, i, 1))
            If tShow > 0 Then
                mRow = mRow + 1
                If sPage = 1 And i = 1 Then
                    Column_Header_Box("colwrapper", "BATTING", glWebSR)
                    Div_Footer_Box(glWebSR)
                End If
                If sPage = 3 And i = 1 Then
                    Column_Header_Box("colwrapper", "PITCHING", glWebSR)
                    Div_Footer_Box(glWebSR)
                End If
                ' glRep carries the conference filter and sort column into the sort routine; the
                ' rows are then read from glSplitStatsSort.
                glRep.TeamF = sConf
                ' Slot i reads characters 2i-1 and 2i of tStr; on page 1, slot 1 reads 15 and slot
                ' 3 reads 17.
                glRep.Sort = Val(Mid(tStr, 1 + ((i - 1) * 2), 2))

                Select Case sPage
                    Case 1, 2
                        SortBatStats(0, False)
                    Case 3, 4
                        SortPitchStats(0, False)
                End Select

                ' For example, on page 3 the ERA slot's digit 2 gives 0.00 and won-loss percent's
                ' digit 1 gives #.000, while a 0 falls through to a whole-number format with
                ' thousands separators.
                Select Case Val(Mid(tNLStr1, i, 1))
                    Case 1
                        tFormat = "#.000"
                    Case 2
                        tFormat = "0.00"
                    Case 3
                        tFormat = "##0.0"
                    Case Else
                        tFormat = "#,##0"
                End Select

                glWebSR.Write("<table " & fClassName("hot_high") & " width=""20%"" border=""0"" cellspacing=""0"">")
                glWebSR.Write("<thead>")
                glWebSR.Write("</thead>")
                glWebSR.Write("<tbody>")
                glWebSR.Write("<tr class=""boxhead"">")
                glWebSR.Write("<td " & fClassName("highl10") & "><strong>Player</strong></td>")
                glWebSR.Write("<td " & fClassName("highr5") & "><strong>Team</strong></td>")
                glWebSR.Write("<td " & fClassName("highr5") & "><strong>" & tSortStr(i - 1) & "</strong></td>")
                glWebSR.Write("</tr>")

                ' Sorted entries are read from index 1, so with nothing past index 0 the table
                ' gets only its header row; at most the first ten entries are written.
                If UBound(glSplitStatsSort) > 0 Then
                    For z = 1 To 10
                        If z <= UBound(glSplitStatsSort) Then
                            glWebSR.Write("<tr>")
                            ' Data(1) of the stats row holds the id used to index glUIDDB and to
                            ' call the link and name helpers.
                            tID = glSplitStats(glSplitStatsSort(z)).Data(1)
                            'Place text link here
                            tName = Trim(glUIDDB(tID).sName) & ", " & Trim(glUIDDB(tID).cName)

                            ' Link type 2 is used on pitching pages and 1 on batting pages.
                            If sPage = 3 Or sPage = 4 Then
                                Pos = fGetPlayerLink(tID, 2, True)
                            Else
                                Pos = fGetPlayerLink(tID, 1, True)
                            End If


                            If Pos <> "" Then
                                glWebSR.Write("<td " & fClassName("highl10") & "><a href=" & vbCr & Pos & vbCr & ">" & fGetPN(tID) & "</a></td>")
                            Else
                                glWebSR.Write("<td " & fClassName("highl10") & ">" & fGetPN(tID) & "</td>")
                            End If

                            'Write team abbrev or team name here
                            glWebSR.Write("<td " & fClassName("highr5") & ">" & fGetTeamString(tID, tShow) & "</td>")

                            If sPage = 1 Or sPage = 2 Then
                                tRunning = glSplitStats(glSplitStatsSort(z)).Data(glRep.Sort)
                            Else
                                tRunning = glSplitStats(glSplitStatsSort(z)).Data(glRep.Sort)
                                ' On pitching pages column 11 (slot 10 of page 3, innings pitched)
                                ' is divided by 3 before display; a stored 200 prints as 66.7 with
                                ' the ##0.0 format that slot selects.
                                If glRep.Sort = 11 Then
                                    tRunning = tRunning / 3
                                End If
                            End If
                            glWebSR.Write("<td " & fClassName("highr5") & ">" & Format(tRunning, tFormat) & "</td>")
                            glWebSR.Write("</tr>")
                        End If
                    Next z
                End If
                glWebSR.Write("</tbody>")
                glWebSR.Write("</table>")
            End If
        Next i
    End Sub

End Module
