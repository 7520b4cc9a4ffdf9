' Builds the season highlights page, highlights.html, in the year folder under the user's HTML
' path and writes all of it through the shared writer glWebSR. WebHighlights opens the file,
' writes the nested page boxes and a title carrying the date of the latest archived schedule
' entry, and hands the body to Web_Highlights. Web_Highlights flags each highlight type present,
' in ascending type order. For each flagged type, WebHighLightSortandShow sorts the entries,
' WebHighlightHeader opens a table with a title row, and ShowWebHighLights writes one row per
' entry. Each title sub's columns must line up with the cells ShowWebHighLights writes for that
' type.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Module RR_Highlights
    ''' <summary>
    ''' Entry point for the page. It finds the date to show, prepares the folders, opens glWebFS and
    ''' glWebSR, writes the header boxes, then the highlight tables, and closes the file. Every
    ''' Column_Header_Box call here is paired with a later Div_Footer_Box in nested order, so adding
    ''' a box means adding its footer at the matching depth.
    ''' </summary>
    Public Sub WebHighlights()

        ' ts is reused: first as the assets folder path, then as the text of each title paragraph.
        Dim ts, WebPath, Webfile As String
        Dim Counter As Integer
        ' Holds the glScheduleDB index whose date goes in the right-hand title. It stays 0 when
        ' the scan below finds no archived entry.
        Dim TempSaveHotStart As Integer

        ' Scans backwards from the last schedule entry and stops at the first archived one, so the
        ' result is the highest archived index. Index 0 is never tested. With no archived entries,
        ' the title date falls back to entry 0.
        For Counter = glScheduleDB.Count - 1 To 1 Step -1
            If glScheduleDB(Counter).Archived = True Then
                TempSaveHotStart = Counter
                Exit For
            End If
        Next

        ' SaveAssets is given the assets folder beside the page. The image path written later,
        ' assets/weekly-line2.jpg, is relative and resolves against that folder.
        CheckHTML()

        ' Trim$ removes padding from glYear so the folder name is just the year text, giving
        ' glUserPath & "HTML\" & year & "\".
        WebPath = glUserPath & "HTML\" & Trim$(glYear) & "\"
        ts = glUserPath & "HTML\" & Trim$(glYear) & "\assets\"
        SaveAssets(ts)

        Webfile = WebPath & "highlights.html"

        ' Add Header
        OpenWebFile(glWebFS, Webfile)
        ' glWebSR wraps the stream that OpenWebFile stored in glWebFS. Every sub below writes
        ' through this global, so none of them may run before this line or after WebClose.
        glWebSR = New System.IO.StreamWriter(glWebFS)
        Call LoadSplitTxt()
        ' Three boxes open here: wrapper, masthead1 and lefttitle_stats. The first Div_Footer_Box
        ' after the title paragraph closes only lefttitle_stats.
        Column_Header_Box("wrapper", "", glWebSR)
        Column_Header_Box("masthead1", "", glWebSR)
        Column_Header_Box("lefttitle_stats", "", glWebSR)

        ts = Trim$(glYear) & " - Season Highlights"
        glWebSR.Write("<p " & fClassName("title3") & ">" & ts & "</p>")

        Div_Footer_Box(glWebSR) ' end of title here and the beginning of recornds

        ' The right title box sits inside masthead1. The two footers that follow close
        ' righttitle_stats and then masthead1, leaving only wrapper open.
        Column_Header_Box("righttitle_stats", "", glWebSR)
        ' The date comes from the entry found by the backward scan. Format$ with an empty format
        ' string renders Day and Year as plain numbers.
        ts = fGetMonth((glScheduleDB(TempSaveHotStart).Month)) & " " & Format$((glScheduleDB(TempSaveHotStart).Day), "") & ", " & Format$((glScheduleDB(TempSaveHotStart).Year), "")
        glWebSR.Write("<p " & fClassName("title4") & ">" & ts & "</p>")

        Div_Footer_Box(glWebSR) ' end of side two of the title
        Div_Footer_Box(glWebSR) ' end of title here and the beginning of recornds

        Column_Header_Box("line", "", glWebSR)
        glWebSR.Write("<img src="" assets/weekly-line2.jpg"">")

        Div_Footer_Box(glWebSR) ' end of line divistion

        ' colwrapper encloses every highlight table. The two footers after Web_Highlights close
        ' colwrapper and then wrapper, and they must stay in that order.
        Column_Header_Box("colwrapper", "", glWebSR)

        Web_Highlights()

        Div_Footer_Box(glWebSR) ' colwrapper
        Div_Footer_Box(glWebSR) ' wrapper
        ' WebClose runs only after the last box footer, so all markup is written before the file
        ' is finished.
        WebClose()

    End Sub

    ''' <summary>
    ''' Writes the page body. It marks which highlight types exist, returns without output when none
    ''' do, and otherwise writes a spacer plus one table for each marked type from 1 to 80 in
    ''' ascending order.
    ''' </summary>
    Public Sub Web_Highlights()
        Dim i As Integer
        ' Indexes 0 to 99, one flag per type number. A stored type outside that range would raise
        ' an index error in the loop below.
        Dim YesHighlight(99) As Boolean
        Dim AtLeastOneFound As Boolean

        ' Each entry sets the flag for its type, so duplicate types leave a single flag and draw a
        ' single table.
        For i = 0 To glHighlightsDB.Count - 1
            YesHighlight(glHighlightsDB(i).type) = True
            AtLeastOneFound = True
        Next i

        ' When no stored entry has type 8, hitting streaks are checked directly. glBatStreaksDB is
        ' read at the same indexes as glUIDDB, from 1 to glUIDDB.Count - 1, so it needs at least
        ' that many entries. The test > 14 means 15 or more games.
        If YesHighlight(8) = False Then
            For i = 1 To glUIDDB.Count - 1
                If glBatStreaksDB(i).Data(2) > 14 Then
                    YesHighlight(8) = True
                    AtLeastOneFound = True
                    Exit For
                End If
            Next i
        End If

        ' With no flagged type, nothing is written. The caller still closes its boxes, so the page
        ' is valid but has an empty body.
        If AtLeastOneFound = False Then Exit Sub

        ' Only types 1 to 80 are drawn, so flags for 0 and for 81 to 99 are set but never shown.
        ' The ascending loop fixes the order of tables on the page.
        For i = 1 To 80

            If YesHighlight(i) = True Then
                ' A non-breaking space is written before every table as spacing.
                glWebSR.Write("&nbsp;")
                WebHighLightSortandShow(i)
            End If
        Next i
    End Sub

    ''' <summary>
    ''' Draws one full table for a single highlight type. For type 8 it first appends temporary
    ''' streak entries, then builds a 1-based list of matching indexes, sorts it and writes the
    ''' header, rows and closing tags. Any temporary entries are removed again at the end.
    ''' </summary>
    Public Sub WebHighLightSortandShow(ByVal Type As Integer)
        Dim TempAdded As Integer

        Dim Temphigh() As Integer
        Dim s As Integer
        Dim UD As Integer
        Dim NewType As Boolean
        Dim Flip As Boolean
        Dim sorted As Boolean
        Dim IntTemp As Integer
        Dim ThisHigh As c_HighlightsDB

        ' Counts the streak entries appended to glHighlightsDB below, so exactly that many can be
        ' removed afterwards.
        TempAdded = 0

        ' Streak rows are built from glBatStreaksDB on each call rather than stored. Data(0) goes
        ' to Score(0), Data(2) to Stat and Data(1) to Team. The threshold of more than 14 matches
        ' the one in Web_Highlights.
        If Type = 8 Then
            ' check if any players have had a 15 or longer game hitting streak.
            ' if they do then add it to the list of hightlights

            For UD = 1 To glUIDDB.Count - 1
                If glBatStreaksDB(UD).Data(2) > 14 Then
                    ThisHigh = New c_HighlightsDB
                    ' Score(0) is not a score here. ShowWebHighLights uses it as the glScheduleDB
                    ' index for the streak start date.
                    ThisHigh.Score(0) = glBatStreaksDB(UD).Data(0)
                    ThisHigh.Stat = glBatStreaksDB(UD).Data(2)
                    ThisHigh.Team = glBatStreaksDB(UD).Data(1)
                    ThisHigh.type = 8
                    ThisHigh.UID = UD
                    ' Setting inn equal to Team makes the streak row's team cell show one team,
                    ' because ShowWebHighLights adds a second team only when inn differs from
                    ' Team.
                    ThisHigh.inn = ThisHigh.Team
                    ' Entries are appended at the end of the list. The cleanup below removes from
                    ' the end, so this works only while nothing else is appended in between.
                    glHighlightsDB.Add(ThisHigh)
                    TempAdded = TempAdded + 1
                End If
            Next UD
        End If

        ' Temphigh is used from index 1. Slot 0 stays unused and s holds the count, so s = 0 means
        ' an empty table with only its title row.
        ReDim Temphigh(0)

        s = 0
        ' Collects the glHighlightsDB indexes for this type in list order. Only the index array is
        ' sorted, not the entries themselves.
        For UD = 0 To glHighlightsDB.Count - 1
            If glHighlightsDB(UD).type = Type Then
                s = s + 1
                ReDim Preserve Temphigh(s)
                Temphigh(s) = UD
            End If
        Next UD

        ' Bubble sort that repeats passes until one makes no swap. Example: Stat/Game pairs
        ' (3,10), (5,4), (5,2) become (5,2), (5,4), (3,10). With s of 0 or 1 the inner loop does
        ' not run and the first pass ends the sort.
        sorted = False
        Do
            sorted = True
            For UD = 1 To s - 1
                Flip = False
                ' Order rule: higher Stat first. On equal Stat, the lower Game number comes first.
                If glHighlightsDB(Temphigh(UD)).Stat < glHighlightsDB(Temphigh(UD + 1)).Stat Then Flip = True
                If glHighlightsDB(Temphigh(UD)).Stat = glHighlightsDB(Temphigh(UD + 1)).Stat Then
                    If glHighlightsDB(Temphigh(UD)).Game > glHighlightsDB(Temphigh(UD + 1)).Game Then Flip = True
                End If
                If Flip = True Then
                    sorted = False
                    IntTemp = Temphigh(UD)
                    Temphigh(UD) = Temphigh(UD + 1)
                    Temphigh(UD + 1) = IntTemp
                End If
            Next UD
        Loop Until sorted = True

        ' The header sub opens the table and tbody that the two writes after the row loop close.
        WebHighlightHeader(Type)

        ' Only one opening <tr> is written for the whole table. Each ShowWebHighLights call ends
        ' its row with </tr>.
        glWebSR.Write("<tr>")

        ' Rows are written in sorted order. Each call receives an index into glHighlightsDB, not a
        ' position in Temphigh.
        For UD = 1 To s
            ShowWebHighLights(Temphigh(UD))
        Next

        glWebSR.Write("</tbody>")
        glWebSR.Write("</table>")


        ' Removes the streak entries appended above by taking the last TempAdded items. This
        ' restores glHighlightsDB to its length before the call.
        If TempAdded > 0 Then
            For UD = 1 To TempAdded
                glHighlightsDB.RemoveAt(glHighlightsDB.Count - 1)
            Next UD
        End If
    End Sub

    ''' <summary>
    ''' Writes the cells of one row for the glHighlightsDB entry at index ThisHigh. The branch
    ''' depends on the entry's type and decides which fields are read. Game-based branches need
    ''' fLoad_GA to succeed and then read the loaded game from glGA(glData.RTSGame). Whatever branch
    ''' runs, even one that writes no cells, the row is closed with &lt;/tr&gt;.
    ''' </summary>
    Public Sub ShowWebHighLights(ByVal ThisHigh As Integer)
        Dim UD As Integer
        Dim UD2 As Integer
        Dim ts As String
        Dim tc As Integer
        Dim FoundOne As Boolean
        Dim link As String
        Dim TempStr As String

        link = ""
        With glHighlightsDB(ThisHigh)

            ' Type 31 lists a team's game with up to five distinct players and links the score to
            ' the box score when one exists.
            If .type = 31 Then
                ' If the game cannot be loaded, no cells are written for this entry.
                If fLoad_GA((.Game), 0, True) Then
                    If fFoundHTMLBoxScore(0) = False Then WebBoxscore("", "", "")
                    ' UD picks the side whose id equals .Team. If neither side matches, side 1 is
                    ' used.
                    If glGA(glData.RTSGame).Team(0).id = .Team Then
                        UD = 0
                    Else
                        UD = 1
                    End If

                    ts = fGetSNameT(glGA(glData.RTSGame).Team(UD).id, False)
                    glWebSR.Write("<td " & fClassName("highc5") & ">" & ts & "</td>")

                    ts = fGetSNameT(glGA(glData.RTSGame).Team(1 - UD).id, False)
                    glWebSR.Write("<td " & fClassName("highc5") & ">" & ts & "</td>")

                    ' The date comes from the schedule entry indexed by the loaded game's id, not
                    ' from .Game.
                    ts = fGetMonth((glScheduleDB(glGA(glData.RTSGame).id).Month)) & " " & Format$((glScheduleDB(glGA(glData.RTSGame).id).Day), "")
                    glWebSR.Write("<td " & fClassName("highl10") & ">" & ts & "</td>")

                    ts = ""
                    ' Joins up to five Pitchers slots with " - ", skipping values of 0 or less and
                    ' any value already seen in an earlier slot. Example: slots 12, 12, 7, 0, 7
                    ' give the names for 12 and 7 once each.
                    For UD2 = 1 To 5
                        FoundOne = True
                        For tc = 1 To UD2 - 1
                            If .Pitchers(tc) = .Pitchers(UD2) Then
                                FoundOne = False
                                Exit For
                            End If
                        Next tc

                        If FoundOne = True And .Pitchers(UD2) > 0 Then
                            If ts = "" Then
                                ' This branch looks names up in glBattersDB by the slot value,
                                ' while types 22 and 23 use glUIDDB for the same field.
                                ts = Trim$((glBattersDB(.Pitchers(UD2)).sName))
                            Else
                                ts = ts & " - " & Trim$((glBattersDB(.Pitchers(UD2)).sName))
                            End If
                        End If
                    Next UD2

                    glWebSR.Write("<td " & fClassName("highl30") & ">" & ts & "</td>")

                    ' The score puts the chosen side's runs first, so it reads from that team's
                    ' point of view.
                    ts = Format$((glGA(glData.RTSGame).Team(UD).Score), "") & "-" & Format$((glGA(glData.RTSGame).Team(1 - UD).Score), "")

                    ' The link target is boxscores/<name>.html, where the name comes from
                    ' fGetHTMLBoxScoreName. The href value is delimited with Chr(13) rather than
                    ' the Chr(34) quotes used in the header subs.
                    If fFoundHTMLBoxScore(.Game) = True Then
                        ts = "<A href=" & Chr(13) & "boxscores/" & fGetHTMLBoxScoreName(.Game) & ".html" & Chr(13) & ">" & ts & "</A>"
                    End If

                    glWebSR.Write("<td " & fClassName("highc5") & ">" & ts & "</td>")

                End If

            ' Type 8 rows come from the temporary streak entries. Name, team, start date, stop
            ' date and game count fill the five columns of WebHighStreakTitle.
            ElseIf .type = 8 Then

                'STREAKS

                ts = Trim(glUIDDB(.UID).cName) & " " & Trim$((glUIDDB(.UID).sName))
                ' Link kind 0 is requested for streaks. An empty result leaves the name as plain
                ' text.
                link = fGetPlayerLink(.UID, 0, True)
                If link <> "" Then
                    ts = "<A href=" & Chr(13) & link & Chr(13) & ">" & ts & "</A>"
                End If
                glWebSR.Write("<td " & fClassName("highl10") & ">" & ts & "</td>")

                ' TEAM SECTION
                ts = fGetSNameT(.Team, False)
                ' A second team is joined with "-" only when inn is positive and differs from
                ' Team. Rows built in WebHighLightSortandShow set inn equal to Team, so they show
                ' one team.
                If .inn > 0 And Not .inn = .Team Then
                    ts = ts & "-" & fGetSNameT(.inn, False)
                End If
                glWebSR.Write("<td " & fClassName("highc6") & ">" & ts & "</td>")

                ' FIRST SCORE SECTION
                ts = fGetMonth((glScheduleDB(.Score(0)).Month)) & " " & Format$((glScheduleDB(.Score(0)).Day), "")
                ' The start date is read from the schedule entry whose index is in Score(0).
                glWebSR.Write("<td " & fClassName("highl15") & ">" & ts & "</td>")

                ' LAST SCORE SECTION
                If .Score(1) > 0 Then
                    ts = fGetMonth((glScheduleDB(.Score(1)).Month)) & " " & Format$((glScheduleDB(.Score(1)).Day), "")
                    glWebSR.Write("<td " & fClassName("highl15") & ">" & ts & "</td>")
                Else
                    ' When Score(1) is 0 or less, an empty cell is still written so the row keeps
                    ' five columns.
                    glWebSR.Write("<td " & fClassName("highl15") & "></td>")
                End If

                glWebSR.Write("<td " & fClassName("highc5") & ">" & Format$((.Stat), "") & "</td>")

            ' Types 7 and 26 list a player with a count, shown only when Stat is at least 4.
            ' Otherwise the row gets no cells.
            ElseIf .type = 7 Or .type = 26 Then
                FoundOne = False
                If .type = 7 Then
                    ' Both types use the same threshold of 4.
                    If .Stat >= 4 Then FoundOne = True
                Else
                    If .Stat >= 4 Then FoundOne = True
                End If

                If FoundOne = True Then
                    ts = Trim(glUIDDB(.UID).cName) & " " & Trim$((glUIDDB(.UID).sName))
                    If .type = 7 Then
                        ' Type 7 requests link kind 1 and type 26 link kind 2.
                        link = fGetPlayerLink(.UID, 1, True)
                    Else
                        link = fGetPlayerLink(.UID, 2, True)
                    End If
                    If link <> "" Then
                        ts = "<A href=" & Chr(13) & link & Chr(13) & ">" & ts & "</A>"
                    End If
                    glWebSR.Write("<td " & fClassName("highl10") & ">" & ts & "</td>")

                    ts = fGetSNameT(.Team, False)
                    ' Score(0) and Score(1) hold extra team ids here. Example: Team 3 with
                    ' Score(0) 5 and Score(1) 0 shows the short names of teams 3 and 5 joined by
                    ' "-".
                    If .Score(0) > 0 Then ts = ts & "-" & fGetSNameT(.Score(0), False)
                    If .Score(1) > 0 Then ts = ts & "-" & fGetSNameT(.Score(1), False)
                    glWebSR.Write("<td " & fClassName("highc5") & ">" & ts & "</td>")

                    glWebSR.Write("<td " & fClassName("highc5") & ">" & Format$((.Stat), "") & "</td>")
                End If
            Else

                ' Every other type is tied to one game. Nothing is written for it unless that game
                ' loads.
                If fLoad_GA((.Game), 0, True) Then

                    Select Case (.type)
                        ' Only these types call WebBoxscore, and only when fFoundHTMLBoxScore(0)
                        ' is False.
                        Case 1 To 6, 10, 22, 23, 25
                            If fFoundHTMLBoxScore(0) = False Then WebBoxscore("", "", "")
                    End Select

                    ' Here side 0 is the default and side 1 is chosen only on an id match, the
                    ' reverse of the type 31 fallback.
                    UD = 0
                    If glGA(glData.RTSGame).Team(1).id = .Team Then UD = 1

                    Select Case (.type)

                        ' Batting highlights find the player's line in the loaded game's batting
                        ' stats and write the eleven columns of WebHighBatterTitle.
                        Case 1, 2, 3, 4, 5, 6, 9, 10
                            '   BATTING STATS - HITS DOUBLES TRIPLES HOME RUNS RBI
                            FoundOne = False
                            Dim BattingStat As New c_BatStats
                            ' The search starts at index 1, so BatStats(0) is never matched. Each
                            ' line is mapped to a UID through BatRosterID and glBattersDB and
                            ' compared with .UID.
                            For UD2 = 1 To glGA(glData.RTSGame).Team(UD).BatStats.Count - 1
                                If glBattersDB(glGA(glData.RTSGame).Team(UD).BatRosterID(glGA(glData.RTSGame).Team(UD).BatStats(UD2).id)).UID = .UID Then
                                    BattingStat = glGA(glData.RTSGame).Team(UD).BatStats(UD2)
                                    FoundOne = True
                                    Exit For
                                End If
                            Next UD2

                            ' If the player has no batting line on side UD, the row gets no cells.
                            If FoundOne = True Then
                                ' NAME 
                                ts = Trim(glUIDDB(.UID).cName) & " " & Trim$((glUIDDB(.UID).sName))
                                link = fGetPlayerLink(.UID, 1, True)
                                If link <> "" Then
                                    ts = "<A href=" & Chr(13) & link & Chr(13) & ">" & ts & "</A>"
                                End If
                                glWebSR.Write("<td " & fClassName("highl15") & ">" & ts & "</td>")

                                ' TEAM
                                ts = fGetSNameT(glGA(glData.RTSGame).Team(UD).id, False)
                                glWebSR.Write("<td " & fClassName("highc5") & ">" & ts & "</td>")

                                ' DATE             
                                ts = fGetMonth((glScheduleDB(glGA(glData.RTSGame).id).Month)) & " " & Format$((glScheduleDB(glGA(glData.RTSGame).id).Day), "")
                                glWebSR.Write("<td " & fClassName("highl10") & ">" & ts & "</td>")

                                ' AB 
                                glWebSR.Write("<td " & fClassName("highr5") & ">" & Format$((BattingStat.AB(0)), "") & "</td>")

                                ' R
                                glWebSR.Write("<td " & fClassName("highr5") & ">" & Format$((BattingStat.Runs(0)), "") & "</td>")

                                ' H
                                glWebSR.Write("<td " & fClassName("highr5") & ">" & Format$((BattingStat.Hits(Stats.BattingHits, 0)), "") & "</td>")

                                ' 2B
                                glWebSR.Write("<td " & fClassName("highr5") & ">" & Format$((BattingStat.Hits(Stats.BattingDoubles, 0)), "") & "</td>")

                                '3B
                                glWebSR.Write("<td " & fClassName("highr5") & ">" & Format$((BattingStat.Hits(Stats.BattingTriples, 0)), "") & "</td>")

                                '4B
                                glWebSR.Write("<td " & fClassName("highr5") & ">" & Format$((BattingStat.Hits(Stats.BattingHomerun, 0)), "") & "</td>")

                                'RBI
                                glWebSR.Write("<td " & fClassName("highr5") & ">" & Format$((BattingStat.RBI(0)), "") & "</td>")

                                'OPP
                                ts = fGetSNameT(glGA(glData.RTSGame).Team(1 - UD).id, False)
                                glWebSR.Write("<td " & fClassName("highc5") & ">" & ts & "</td>")

                                'Score
                                ts = Format$((glGA(glData.RTSGame).Team(UD).Score), "") & "-" & Format$((glGA(glData.RTSGame).Team(1 - UD).Score), "")
                                If fFoundHTMLBoxScore(.Game) = True Then
                                    ts = "<A href=" & Chr(13) & "boxscores/" & fGetHTMLBoxScoreName(.Game) & ".html" & Chr(13) & ">" & ts & "</A>"
                                End If
                                glWebSR.Write("<td " & fClassName("highc6") & ">" & ts & "</td>")

                            End If

                        ' Types 19 to 21 write no cells, and WebHighlightHeader has no title row
                        ' for them either.
                        Case 19 To 21

                            'PITCHING STATS - WIN LOSS SAVE GS

                        Case 24, 25
                            '   PITCHING STATS - WIN (Conly/Gonly) LOSS SAVE GS

                            FoundOne = False
                            ' Same lookup as the batting case, but through PitchStats,
                            ' PitchRosterID and glPitchersDB. Index 0 is skipped here too.
                            Dim PitchingStat As New c_PitchStats
                            For UD2 = 1 To glGA(glData.RTSGame).Team(UD).PitchStats.Count - 1
                                If glPitchersDB(glGA(glData.RTSGame).Team(UD).PitchRosterID(glGA(glData.RTSGame).Team(UD).PitchStats(UD2).id)).UID = .UID Then
                                    PitchingStat = glGA(glData.RTSGame).Team(UD).PitchStats(UD2)
                                    FoundOne = True
                                    Exit For
                                End If
                            Next UD2

                            If FoundOne = True Then

                                ' NAME 
                                ts = Trim(glUIDDB(.UID).cName) & " " & Trim$((glUIDDB(.UID).sName))
                                link = fGetPlayerLink(.UID, 2, True)
                                If link <> "" Then
                                    ts = "<A href=" & Chr(13) & link & Chr(13) & ">" & ts & "</A>"
                                End If
                                glWebSR.Write("<td " & fClassName("highl15") & ">" & ts & "</td>")

                                ' TEAM
                                ts = fGetSNameT(glGA(glData.RTSGame).Team(UD).id, False)
                                glWebSR.Write("<td " & fClassName("highc5") & ">" & ts & "</td>")

                                ' DATE             
                                ts = fGetMonth((glScheduleDB(glGA(glData.RTSGame).id).Month)) & " " & Format$((glScheduleDB(glGA(glData.RTSGame).id).Day), "")
                                glWebSR.Write("<td " & fClassName("highl10") & ">" & ts & "</td>")

                                ' IP 
                                ts = Format$(Int(PitchingStat.IP(0) / 3) + ((PitchingStat.IP(0) Mod 3) / 10), "#0.0")
                                ' IP(0) is read as thirds of an inning: whole innings, then the
                                ' leftover thirds after the point. Example: 20 gives Int(20/3) = 6
                                ' plus (20 Mod 3)/10 = 0.2, shown as 6.2.
                                glWebSR.Write("<td " & fClassName("highr5") & ">" & ts & "</td>")

                                ' H
                                glWebSR.Write("<td " & fClassName("highr5") & ">" & Format$((PitchingStat.Hits(Stats.PitchHit, 0)), "") & "</td>")

                                ' SO
                                glWebSR.Write("<td " & fClassName("highr5") & ">" & Format$((PitchingStat.k(0)), "") & "</td>")

                                'OPP
                                ts = fGetSNameT(glGA(glData.RTSGame).Team(1 - UD).id, False)
                                glWebSR.Write("<td " & fClassName("highc5") & ">" & ts & "</td>")

                                'Score
                                ts = Format$((glGA(glData.RTSGame).Team(UD).Score), "") & "-" & Format$((glGA(glData.RTSGame).Team(1 - UD).Score), "")
                                If fFoundHTMLBoxScore(.Game) = True Then
                                    ts = "<A href=" & Chr(13) & "boxscores/" & fGetHTMLBoxScoreName(.Game) & ".html" & Chr(13) & ">" & ts & "</A>"
                                End If
                                glWebSR.Write("<td " & fClassName("highc5") & ">" & ts & "</td>")

                            End If

                        ' Team-level rows for types 22 and 23 have no player lookup. Team,
                        ' opponent, date, score and the pitcher list match WebHighLowHitTitle.
                        Case 22, 23
                            ' ear/unear/hr 0-lost
                            'Team Highs
                            ' TEAM
                            ts = fGetSNameT(glGA(glData.RTSGame).Team(UD).id, False)
                            glWebSR.Write("<td " & fClassName("highc5") & ">" & ts & "</td>")

                            ' OPP
                            ts = fGetSNameT(glGA(glData.RTSGame).Team(1 - UD).id, False)
                            glWebSR.Write("<td " & fClassName("highc5") & ">" & ts & "</td>")

                            ' DATE             
                            ts = fGetMonth((glScheduleDB(glGA(glData.RTSGame).id).Month)) & " " & Format$((glScheduleDB(glGA(glData.RTSGame).id).Day), "")
                            glWebSR.Write("<td " & fClassName("highl10") & ">" & ts & "</td>")

                            'Score
                            ts = Format$((glGA(glData.RTSGame).Team(UD).Score), "") & "-" & Format$((glGA(glData.RTSGame).Team(1 - UD).Score), "")
                            If fFoundHTMLBoxScore(.Game) = True Then
                                ts = "<A href=" & Chr(13) & "boxscores/" & fGetHTMLBoxScoreName(.Game) & ".html" & Chr(13) & ">" & ts & "</A>"
                            End If
                            glWebSR.Write("<td " & fClassName("highc5") & ">" & ts & "</td>")

                            'loser(s)
                            ts = ""
                            ' Slots of 0 or less are skipped. The ", " separator depends on the
                            ' slot number, not on whether a name came before. Example: slot 1
                            ' empty and slot 2 filled gives a cell that starts with ", ".
                            For UD2 = 1 To 5
                                link = ""
                                If .Pitchers(UD2) > 0 Then
                                    If UD2 > 1 Then ts = ts & ", "
                                    ' These Pitchers values index glUIDDB and are also passed as
                                    ' the UID for link kind 2.
                                    TempStr = Trim(glUIDDB(.Pitchers(UD2)).cName) & " " & Trim$((glUIDDB(.Pitchers(UD2)).sName))
                                    link = fGetPlayerLink(.Pitchers(UD2), 2, True)
                                    If link <> "" Then
                                        TempStr = "<A href=" & Chr(13) & link & Chr(13) & ">" & TempStr & "</A>"
                                    End If
                                    ts = ts & TempStr
                                End If
                            Next UD2
                            glWebSR.Write("<td " & fClassName("highl30") & ">" & ts & "</td>")

                        ' Fielding rows take their numbers from the entry's own GameStats, not
                        ' from the loaded game's stat lines, so no player search is made.
                        Case 32 To 34

                            ' FIELDING PO ASSISTS ERRORS TC %

                            'Name
                            ts = Trim(glUIDDB(.UID).cName) & " " & Trim$((glUIDDB(.UID).sName))
                            link = fGetPlayerLink(.UID, 2, True)
                            If link <> "" Then
                                ts = "<A href=" & Chr(13) & link & Chr(13) & ">" & ts & "</A>"
                            End If
                            glWebSR.Write("<td " & fClassName("highl15") & ">" & ts & "</td>")

                            ' TEAM
                            ts = fGetSNameT(glGA(glData.RTSGame).Team(UD).id, False)
                            glWebSR.Write("<td " & fClassName("highc5") & ">" & ts & "</td>")

                            ' DATE             
                            ts = fGetMonth((glScheduleDB(glGA(glData.RTSGame).id).Month)) & " " & Format$((glScheduleDB(glGA(glData.RTSGame).id).Day), "")
                            ' GameStats(1) to GameStats(4) follow and fill the PO, A, E and DP
                            ' columns of WebHighFieldPOTitle in that order. Slot 0 is not shown.
                            glWebSR.Write("<td " & fClassName("highl10") & ">" & ts & "</td>")

                            'Stats
                            glWebSR.Write("<td " & fClassName("highr5") & ">" & Format$((.GameStats(1)), "") & "</td>")
                            glWebSR.Write("<td " & fClassName("highr5") & ">" & Format$((.GameStats(2)), "") & "</td>")
                            glWebSR.Write("<td " & fClassName("highr5") & ">" & Format$((.GameStats(3)), "") & "</td>")
                            glWebSR.Write("<td " & fClassName("highr5") & ">" & Format$((.GameStats(4)), "") & "</td>")

                            'OPP
                            ts = fGetSNameT(glGA(glData.RTSGame).Team(1 - UD).id, False)
                            glWebSR.Write("<td " & fClassName("highc5") & ">" & ts & "</td>")

                            'Score
                            ts = Format$((glGA(glData.RTSGame).Team(UD).Score), "") & "-" & Format$((glGA(glData.RTSGame).Team(1 - UD).Score), "")
                            If fFoundHTMLBoxScore(.Game) = True Then
                                ts = "<A href=" & Chr(13) & "boxscores/" & fGetHTMLBoxScoreName(.Game) & ".html" & Chr(13) & ">" & ts & "</A>"
                            End If
                            glWebSR.Write("<td " & fClassName("highc6") & ">" & ts & "</td>")

                            ts = ""

                        ' Same layout as the fielding case above, with three numbers instead of
                        ' four.
                        Case 35 To 36

                            ' FIELDING SB PB

                            'Name
                            ts = Trim(glUIDDB(.UID).cName) & " " & Trim$((glUIDDB(.UID).sName))
                            link = fGetPlayerLink(.UID, 2, True)
                            If link <> "" Then
                                ts = "<A href=" & Chr(13) & link & Chr(13) & ">" & ts & "</A>"
                            End If
                            glWebSR.Write("<td " & fClassName("highl15") & ">" & ts & "</td>")

                            ' TEAM
                            ts = fGetSNameT(glGA(glData.RTSGame).Team(UD).id, False)
                            glWebSR.Write("<td " & fClassName("highc5") & ">" & ts & "</td>")

                            ' DATE   
                            ts = fGetMonth((glScheduleDB(glGA(glData.RTSGame).id).Month)) & " " & Format$((glScheduleDB(glGA(glData.RTSGame).id).Day), "")
                            ' GameStats(1) to GameStats(3) fill the SB, CS and PB columns of
                            ' WebHighFieldSBTitle.
                            glWebSR.Write("<td " & fClassName("highl10") & ">" & ts & "</td>")

                            'Stats
                            glWebSR.Write("<td " & fClassName("highr5") & ">" & Format$((.GameStats(1)), "") & "</td>")
                            glWebSR.Write("<td " & fClassName("highr5") & ">" & Format$((.GameStats(2)), "") & "</td>")
                            glWebSR.Write("<td " & fClassName("highr5") & ">" & Format$((.GameStats(3)), "") & "</td>")

                            'OPP
                            ts = fGetSNameT(glGA(glData.RTSGame).Team(1 - UD).id, False)
                            glWebSR.Write("<td " & fClassName("highc5") & ">" & ts & "</td>")

                            'Score
                            ts = Format$((glGA(glData.RTSGame).Team(UD).Score), "") & "-" & Format$((glGA(glData.RTSGame).Team(1 - UD).Score), "")
                            If fFoundHTMLBoxScore(.Game) = True Then
                                ts = "<A href=" & Chr(13) & "boxscores/" & fGetHTMLBoxScoreName(.Game) & ".html" & Chr(13) & ">" & ts & "</A>"
                            End If
                            glWebSR.Write("<td " & fClassName("highc6") & ">" & ts & "</td>")

                            ts = ""
                        ' Team game highs split by parity. Type 66 falls in this range but matches
                        ' neither inner case, so it writes no cells.
                        Case 51 To 66

                            'TEAM GAME HIGHS

                            Select Case .type
                                ' Even types are told from side UD's view: stat, team, date,
                                ' opponent, then a score with UD's runs first. This matches
                                ' WebHighGameTitleTwo.
                                Case 52, 54, 56, 58, 60, 62, 64
                                    'Stat
                                    glWebSR.Write("<td " & fClassName("highc5") & ">" & Format$((.Stat), "") & "</td>")

                                    'Team
                                    ts = fGetSNameT(glGA(glData.RTSGame).Team(UD).id, False)
                                    glWebSR.Write("<td " & fClassName("highc5") & ">" & ts & "</td>")

                                    'Date             
                                    ts = fGetMonth((glScheduleDB(glGA(glData.RTSGame).id).Month)) & " " & Format$((glScheduleDB(glGA(glData.RTSGame).id).Day), "")
                                    glWebSR.Write("<td " & fClassName("highl10") & ">" & ts & "</td>")

                                    'Opponent
                                    ts = fGetSNameT(glGA(glData.RTSGame).Team(1 - UD).id, False)
                                    glWebSR.Write("<td " & fClassName("highc5") & ">" & ts & "</td>")

                                    'Score
                                    ts = Format$((glGA(glData.RTSGame).Team(UD).Score), "") & "-" & Format$((glGA(glData.RTSGame).Team(1 - UD).Score), "")
                                    If fFoundHTMLBoxScore(.Game) = True Then
                                        ts = "<A href=" & Chr(13) & "boxscores/" & fGetHTMLBoxScoreName(.Game) & ".html" & Chr(13) & ">" & ts & "</A>"
                                    End If
                                    glWebSR.Write("<td " & fClassName("highc6") & ">" & ts & "</td>")

                                    ts = ""

                                ' Odd types ignore UD. They show side 0 and side 1 in fixed order
                                ' with a score of side 0's runs, then side 1's, matching
                                ' WebHighGameTitleOne.
                                Case 51, 53, 55, 57, 59, 61, 63, 65
                                    'Stat
                                    glWebSR.Write("<td " & fClassName("highc5") & ">" & Format$((.Stat), "") & "</td>")

                                    'Date             
                                    ts = fGetMonth((glScheduleDB(glGA(glData.RTSGame).id).Month)) & " " & Format$((glScheduleDB(glGA(glData.RTSGame).id).Day), "")
                                    glWebSR.Write("<td " & fClassName("highl10") & ">" & ts & "</td>")

                                    'Team Full Name
                                    ts = fGetSNameT(glGA(glData.RTSGame).Team(0).id, False)
                                    glWebSR.Write("<td " & fClassName("highc5") & ">" & ts & "</td>")

                                    'Opponent Full Name
                                    ts = fGetSNameT(glGA(glData.RTSGame).Team(1).id, False)
                                    glWebSR.Write("<td " & fClassName("highc5") & ">" & ts & "</td>")

                                    'Score
                                    ts = Format$((glGA(glData.RTSGame).Team(0).Score), "") & "-" & Format$((glGA(glData.RTSGame).Team(1).Score), "")
                                    If fFoundHTMLBoxScore(.Game) = True Then
                                        ts = "<A href=" & Chr(13) & "boxscores/" & fGetHTMLBoxScoreName(.Game) & ".html" & Chr(13) & ">" & ts & "</A>"
                                    End If
                                    glWebSR.Write("<td " & fClassName("highc6") & ">" & ts & "</td>")

                                    ts = ""
                            End Select

                    End Select

                End If

            End If

        End With

        ' Written for every entry, including ones whose branch wrote no cells or whose game failed
        ' to load.
        glWebSR.Write("</tr>")

    End Sub

    ''' <summary>
    ''' Writes the section heading for one type and then opens that type's table with its title row.
    ''' WebHighLightSortandShow later closes the table with &lt;/tbody&gt; and &lt;/table&gt;.
    ''' </summary>
    Public Sub WebHighlightHeader(ByVal Type As Integer)
        Dim sTemp As String

        ' GetHighlightxml supplies the text for this type. It is passed to a colwrapper box that
        ' is closed right away, before the table starts.
        sTemp = GetHighlightxml(Type, False)
        Column_Header_Box("colwrapper", sTemp, glWebSR)
        Div_Footer_Box(glWebSR)

        ' Types with no case here, such as 19 to 21 or 66, get no table opening. The caller still
        ' writes its row markup and closing tags for them.
        Select Case Type
            Case 9, 10, 1, 2, 3, 4, 5, 6
                Call WebHighBatterTitle()
            Case 24, 25
                Call WebHighPitcherTitle()
            Case 8
                Call WebHighStreakTitle()
            Case 31
                Call WebHighTPTitle()
            Case 7, 26
                Call WebHighMultiTitle()
            Case 22, 23
                Call WebHighLowHitTitle()
            Case 32 To 34

                '1000         PUT OUT	Hancock, Samuel P	NY-C	1924 May 31
                '1005         ASSISTS	Robinson, Jackie	Bro-1b	1949 Sep 16
                '1007         ERRORS	Glasscock, John 	Den-SS	1896 May 30
                '1400         DOUBLE PLAY	Jurges, Billy	Chi-SS	1935 May 31

                'PUTOUTS ASSISTS ERRORS DOUBLEPLAYS
                Call WebHighFieldPOTitle()
            Case 35 To 36
                '1410         STOLEN BASE	Wilson, Willie	SL-OF	1979 Sep 14
                '1440         CS	DiMaggio, Joe	NY-OF	1937 May 04

                'STOLEN BASES CAUGHT STEALING
                Call WebHighFieldSBTitle()
            Case 52, 54, 56, 58, 60, 62, 64
                Call WebHighGameTitleTwo(Type)
            Case 51, 53, 55, 57, 59, 61, 63, 65
                Call WebHighGameTitleOne(Type)
        End Select

    End Sub

    ''' <summary>
    ''' Five-column title row for types 22 and 23, in the same order as the cells ShowWebHighLights
    ''' writes for them.
    ''' </summary>
    Public Sub WebHighLowHitTitle()
        ' All title subs build the opening table tag the same way, with Chr(34) quotes around the
        ' attribute values, then write an empty thead and open the tbody.
        glWebSR.Write("<table " & fClassName("hot_new") & " width=" & Chr(34) & "80%" & Chr(34) & " border=" & Chr(34) & "0" & Chr(34) & " cellspacing=" & Chr(34) & "0" & Chr(34) & ">")
        glWebSR.Write("<thead>")
        glWebSR.Write("</thead>")
        glWebSR.Write("<tbody>")
        glWebSR.Write("<tr class=" & Chr(34) & "boxhead" & Chr(34) & ">")
        glWebSR.Write("<td " & fClassName("highc5") & "><strong>TM</strong></td>")
        glWebSR.Write("<td " & fClassName("highc5") & "><strong>OPP</strong></td>")
        glWebSR.Write("<td " & fClassName("highl10") & "><strong>Date</strong></td>")
        glWebSR.Write("<td " & fClassName("highc5") & "><strong>Score</strong></td>")
        glWebSR.Write("<td " & fClassName("highl30") & "><strong>Pitchers</strong></td>")
        glWebSR.Write("</tr>")
    End Sub

    ''' <summary>
    ''' Title row for batting types 1 to 6, 9 and 10. Its eleven columns must stay in step with the
    ''' batting case of ShowWebHighLights.
    ''' </summary>
    Public Sub WebHighBatterTitle()
        glWebSR.Write("<table " & fClassName("hot_new") & " width=" & Chr(34) & "80%" & Chr(34) & " border=" & Chr(34) & "0" & Chr(34) & " cellspacing=" & Chr(34) & "0" & Chr(34) & ">")
        glWebSR.Write("<thead>")
        glWebSR.Write("</thead>")
        glWebSR.Write("<tbody>")
        glWebSR.Write("<tr class=" & Chr(34) & "boxhead" & Chr(34) & ">")
        glWebSR.Write("<td " & fClassName("highl15") & "><strong>Player</strong></td>")
        glWebSR.Write("<td " & fClassName("highc5") & "><strong>TM</strong></td>")
        glWebSR.Write("<td " & fClassName("highl10") & "><strong>Date</strong></td>")
        glWebSR.Write("<td " & fClassName("highr5") & "><strong>AB</strong></td>")
        glWebSR.Write("<td " & fClassName("highr5") & "><strong>R</strong></td>")
        glWebSR.Write("<td " & fClassName("highr5") & "><strong>H</strong></td>")
        glWebSR.Write("<td " & fClassName("highr5") & "><strong>2B</strong></td>")
        glWebSR.Write("<td " & fClassName("highr5") & "><strong>3B</strong></td>")
        glWebSR.Write("<td " & fClassName("highr5") & "><strong>HR</strong></td>")
        glWebSR.Write("<td " & fClassName("highr5") & "><strong>RBI</strong></td>")

        glWebSR.Write("<td " & fClassName("highc5") & "><strong>OPP</strong></td>")
        glWebSR.Write("<td " & fClassName("highc6") & "><strong>Score</strong></td>")
        glWebSR.Write("</tr>")
    End Sub

    ''' <summary>
    ''' Title row for odd team game types. The type picks the label of the first column, for example
    ''' 57 gives "E". A type with no case leaves the label empty.
    ''' </summary>
    Public Sub WebHighGameTitleOne(ByVal Type As Integer)
        Dim StatName As String
        StatName = ""

        Select Case Type
            Case 51
                '1) INN Single Gam – 19 Innings (G.#) – W. ‘02
                StatName = "INN"
            Case 52, 53
                '2) Runs Single Gam – 25 (G.#) – @At ‘06
                '3) Runs Single Game – 19 (G.#) – W. ‘02
                StatName = "RUNS"
            Case 54, 55
                '4) Hits – 6 Innings – @At ‘03
                '5) Hits – 22 Innings – W. ‘03
                StatName = "HITS"
            Case 56, 57
                '51         E	Error – 4 Innings (G.#)
                StatName = "E"
            Case 58, 59
                '60         SB	SB - 11 Innings (G.#)
                StatName = "SB"
            Case 60, 61
                '70	         CS	CS – 5 Innings (G.#)
                StatName = "CS"
            Case 62, 63
                '80         HR	Home Runs - 5 Innings (G.#)
                StatName = "HR"
            Case 64
                '85         ABs	ABs – 45 Innings - 2003 (G.#)
                StatName = "AB"
            Case 65
                '6) Games, Single Season – 90 – V ‘88
                StatName = "GS"
        End Select

        glWebSR.Write("<table " & fClassName("hot_new") & " width=" & Chr(34) & "80%" & Chr(34) & " border=" & Chr(34) & "0" & Chr(34) & " cellspacing=" & Chr(34) & "0" & Chr(34) & ">")
        glWebSR.Write("<thead>")
        glWebSR.Write("</thead>")
        glWebSR.Write("<tbody>")
        glWebSR.Write("<tr class=" & Chr(34) & "boxhead" & Chr(34) & ">")
        ' Column order is stat, date, then both teams and the score, matching the odd-type cells
        ' that list side 0 before side 1.
        glWebSR.Write("<td " & fClassName("highc5") & "><strong>" & StatName & "</strong></td>")
        glWebSR.Write("<td " & fClassName("highl10") & "><strong>Date</strong></td>")
        glWebSR.Write("<td " & fClassName("highc5") & "><strong>TM</strong></td>")
        glWebSR.Write("<td " & fClassName("highc5") & "><strong>TM</strong></td>")
        glWebSR.Write("<td " & fClassName("highc6") & "><strong>Score</strong></td>")

        glWebSR.Write("</tr>")

    End Sub

    ''' <summary>
    ''' Title row for even team game types, which carry a team and an opponent. The label mapping
    ''' matches WebHighGameTitleOne.
    ''' </summary>
    Public Sub WebHighGameTitleTwo(ByVal Type As Integer)
        Dim StatName As String
        StatName = ""
        Select Case Type
            Case 51
                '1) INN Single Gam – 19 Innings (G.#) – W. ‘02
                StatName = "INN"
            Case 52, 53
                '2) Runs Single Gam – 25 (G.#) – @At ‘06
                '3) Runs Single Game – 19 (G.#) – W. ‘02
                StatName = "RUNS"
            Case 54, 55
                '4) Hits – 6 Innings – @At ‘03
                '5) Hits – 22 Innings – W. ‘03
                StatName = "HITS"
            Case 56, 57
                '50         E	Error – 22 Innings (G.#)
                '51         E	Error – 4 Innings (G.#)
                StatName = "E"
            Case 58, 59
                '60         SB	SB - 11 Innings (G.#)
                StatName = "SB"
            Case 60, 61
                '70	         CS	CS – 5 Innings (G.#)
                StatName = "CS"
            Case 62, 63
                '80         HR	Home Runs - 5 Innings (G.#)
                StatName = "HR"
            Case 64
                '85         ABs	ABs – 45 Innings - 2003 (G.#)
                StatName = "AB"
            Case 65
                '6) Games, Single Season – 90 – V ‘88
                StatName = "GS"
        End Select

        glWebSR.Write("<table " & fClassName("hot_new") & " width=" & Chr(34) & "80%" & Chr(34) & " border=" & Chr(34) & "0" & Chr(34) & " cellspacing=" & Chr(34) & "0" & Chr(34) & ">")
        glWebSR.Write("<thead>")
        glWebSR.Write("</thead>")
        glWebSR.Write("<tbody>")
        glWebSR.Write("<tr class=" & Chr(34) & "boxhead" & Chr(34) & ">")
        ' Column order is stat, team, date, opponent, score, matching the even-type cells written
        ' from side UD's view.
        glWebSR.Write("<td " & fClassName("highc5") & "><strong>" & StatName & "</strong></td>")
        glWebSR.Write("<td " & fClassName("highc5") & "><strong>TM</strong></td>")
        glWebSR.Write("<td " & fClassName("highl10") & "><strong>Date</strong></td>")
        glWebSR.Write("<td " & fClassName("highc5") & "><strong>OPP</strong></td>")
        glWebSR.Write("<td " & fClassName("highc6") & "><strong>Score</strong></td>")
        glWebSR.Write("</tr>")

    End Sub

    ''' <summary>
    ''' Title row for fielding types 32 to 34. Its PO, A, E and DP columns match GameStats(1) to
    ''' GameStats(4).
    ''' </summary>
    Public Sub WebHighFieldPOTitle()
        glWebSR.Write("<table " & fClassName("hot_new") & " width=" & Chr(34) & "80%" & Chr(34) & " border=" & Chr(34) & "0" & Chr(34) & " cellspacing=" & Chr(34) & "0" & Chr(34) & ">")
        glWebSR.Write("<thead>")
        glWebSR.Write("</thead>")
        glWebSR.Write("<tbody>")
        glWebSR.Write("<tr class=" & Chr(34) & "boxhead" & Chr(34) & ">")
        glWebSR.Write("<td " & fClassName("highl15") & "><strong>Player</strong></td>")
        glWebSR.Write("<td " & fClassName("highc5") & "><strong>TM</strong></td>")
        glWebSR.Write("<td " & fClassName("highl10") & "><strong>Date</strong></td>")
        glWebSR.Write("<td " & fClassName("highr5") & "><strong>PO</strong></td>")
        glWebSR.Write("<td " & fClassName("highr5") & "><strong>A</strong></td>")
        glWebSR.Write("<td " & fClassName("highr5") & "><strong>E</strong></td>")
        glWebSR.Write("<td " & fClassName("highr5") & "><strong>DP</strong></td>")
        glWebSR.Write("<td " & fClassName("highc5") & "><strong>OPP</strong></td>")
        glWebSR.Write("<td " & fClassName("highc6") & "><strong>Score</strong></td>")
        glWebSR.Write("</tr>")

    End Sub

    ''' <summary>
    ''' Title row for types 35 and 36. Its SB, CS and PB columns match GameStats(1) to GameStats(3).
    ''' </summary>
    Public Sub WebHighFieldSBTitle()
        glWebSR.Write("<table " & fClassName("hot_new") & " width=" & Chr(34) & "80%" & Chr(34) & " border=" & Chr(34) & "0" & Chr(34) & " cellspacing=" & Chr(34) & "0" & Chr(34) & ">")
        glWebSR.Write("<thead>")
        glWebSR.Write("</thead>")
        glWebSR.Write("<tbody>")
        glWebSR.Write("<tr class=" & Chr(34) & "boxhead" & Chr(34) & ">")
        glWebSR.Write("<td " & fClassName("highl15") & "><strong>Player</strong></td>")
        glWebSR.Write("<td " & fClassName("highc5") & "><strong>TM</strong></td>")
        glWebSR.Write("<td " & fClassName("highl10") & "><strong>Date</strong></td>")
        glWebSR.Write("<td " & fClassName("highr5") & "><strong>SB</strong></td>")
        glWebSR.Write("<td " & fClassName("highr5") & "><strong>CS</strong></td>")
        glWebSR.Write("<td " & fClassName("highr5") & "><strong>PB</strong></td>")
        glWebSR.Write("<td " & fClassName("highc5") & "><strong>OPP</strong></td>")
        glWebSR.Write("<td " & fClassName("highc6") & "><strong>Score</strong></td>")
        glWebSR.Write("</tr>")

    End Sub

    ''' <summary>
    ''' Title row for streaks (type 8) at 70% width, with five columns matching the streak branch:
    ''' player, team, start, stop and games.
    ''' </summary>
    Public Sub WebHighStreakTitle()
        glWebSR.Write("<table " & fClassName("hot_new") & " width=" & Chr(34) & "70%" & Chr(34) & " border=" & Chr(34) & "0" & Chr(34) & " cellspacing=" & Chr(34) & "0" & Chr(34) & ">")
        glWebSR.Write("<thead>")
        glWebSR.Write("</thead>")
        glWebSR.Write("<tbody>")
        glWebSR.Write("<tr class=" & Chr(34) & "boxhead" & Chr(34) & ">")
        glWebSR.Write("<td " & fClassName("highl10") & "><strong>Player</strong></td>")
        glWebSR.Write("<td " & fClassName("highc6") & "><strong>TM</strong></td>")
        glWebSR.Write("<td " & fClassName("highl15") & "><strong>Streak Start</strong></td>")
        glWebSR.Write("<td " & fClassName("highl15") & "><strong>Streak Stop</strong></td>")
        glWebSR.Write("<td " & fClassName("highc5") & "><strong>Games</strong></td>")
        glWebSR.Write("</tr>")

    End Sub

    ''' <summary>
    ''' Title row for type 31, with columns for team, opponent, date, the joined player list and the
    ''' score.
    ''' </summary>
    Public Sub WebHighTPTitle()
        glWebSR.Write("<table " & fClassName("hot_new") & " width=" & Chr(34) & "80%" & Chr(34) & " border=" & Chr(34) & "0" & Chr(34) & " cellspacing=" & Chr(34) & "0" & Chr(34) & ">")
        glWebSR.Write("<thead>")
        glWebSR.Write("</thead>")
        glWebSR.Write("<tbody>")
        glWebSR.Write("<tr class=" & Chr(34) & "boxhead" & Chr(34) & ">")
        glWebSR.Write("<td " & fClassName("highc5") & "><strong>TM</strong></td>")
        glWebSR.Write("<td " & fClassName("highc5") & "><strong>OPP</strong></td>")
        glWebSR.Write("<td " & fClassName("highl10") & "><strong>Date</strong></td>")
        glWebSR.Write("<td " & fClassName("highl30") & "><strong>Player(s)</strong></td>")
        glWebSR.Write("<td " & fClassName("highr5") & "><strong>Score</strong></td>")
        glWebSR.Write("</tr>")

    End Sub

    ''' <summary>
    ''' Title row for types 7 and 26 at 40% width. Its three columns are player, team and the count
    ''' from Stat.
    ''' </summary>
    Public Sub WebHighMultiTitle()
        glWebSR.Write("<table " & fClassName("hot_new") & " width=" & Chr(34) & "40%" & Chr(34) & " border=" & Chr(34) & "0" & Chr(34) & " cellspacing=" & Chr(34) & "0" & Chr(34) & ">")
        glWebSR.Write("<thead>")
        glWebSR.Write("</thead>")
        glWebSR.Write("<tbody>")

        glWebSR.Write("<tr class=" & Chr(34) & "boxhead" & Chr(34) & ">")
        glWebSR.Write("<td " & fClassName("highl10") & "><strong>Player</strong></td>")
        glWebSR.Write("<td " & fClassName("highc5") & "><strong>TM</strong></td>")
        glWebSR.Write("<td " & fClassName("highc5") & "><strong>Games</strong></td>")
        glWebSR.Write("</tr>")

    End Sub

    ''' <summary>
    ''' Title row for pitching types 24 and 25. Its eight columns match the pitching case, with IP
    ''' shown in the innings.thirds form.
    ''' </summary>
    Public Sub WebHighPitcherTitle()

        'LIMITED TO 15 CHARACTERS
        glWebSR.Write("<table " & fClassName("hot_new") & " width=" & Chr(34) & "80%" & Chr(34) & " border=" & Chr(34) & "0" & Chr(34) & " cellspacing=" & Chr(34) & "0" & Chr(34) & ">")
        glWebSR.Write("<thead>")
        glWebSR.Write("</thead>")
        glWebSR.Write("<tbody>")
        glWebSR.Write("<tr class=" & Chr(34) & "boxhead" & Chr(34) & ">")
        glWebSR.Write("<td " & fClassName("highl15") & "><strong>Player</strong></td>")
        glWebSR.Write("<td " & fClassName("highc5") & "><strong>TM</strong></td>")
        glWebSR.Write("<td " & fClassName("highl10") & "><strong>Date</strong></td>")
        glWebSR.Write("<td " & fClassName("highr5") & "><strong>IP</strong></td>")
        glWebSR.Write("<td " & fClassName("highr5") & "><strong>H</strong></td>")
        glWebSR.Write("<td " & fClassName("highr5") & "><strong>SO</strong></td>")
        glWebSR.Write("<td " & fClassName("highc5") & "><strong>OPP</strong></td>")
        glWebSR.Write("<td " & fClassName("highc5") & "><strong>Score</strong></td>")
        glWebSR.Write("</tr>")
    End Sub

End Module
