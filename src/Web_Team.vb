''' <summary>
''' Builds the per-team HTML pages of the season site: a team page, a schedule page and a roster
''' page for each team, written under glUserPath\HTML\&lt;year&gt;\teams. WebTeam and WebTeamFull
''' loop over teams 1 to Count-1 behind the glData.BlockAll flag; the full variant first writes
''' missing box scores and player pages. WebTeamPage writes the team page and then calls
''' WebTeamSchedule and WebTeamRoster. Each of those opens the shared writer glWebSR on glWebFS,
''' writes the masthead and a table body, and closes the file before the next page opens. The stat
''' tables go through the shared report object glRep, which each helper replaces, filters, fills and
''' sorts before Web_Split renders it.
''' </summary>
Module Web_Team
    ''' <summary>
    ''' Writes only the team, schedule and roster pages for every team, with progress text sent to
    ''' Display_RR.WebUpdate. No box score or player pages are written here.
    ''' </summary>
    Public Sub WebTeam      'create all team pages (Only the Team Info but no Team Boxscores) for all teams.
        ' BlockAll serves as a busy flag shared with WebTeamFull: a call made while either run is
        ' in progress returns at once, and the flag is cleared only after the last team is done.
        If glData.BlockAll = True Then Exit Sub
        glData.BlockAll = True
        ' Index 0 is skipped because the inline note reserves it for the AllStars entry. The
        ' progress text counts from 1 to Count-1, so with 31 entries it reads "Creating Team 1 of
        ' 30" through "30 of 30".
        For sT = 1 To glTeamsDB.Count - 1   '0 = AllStars
            Display_RR.WebUpdate("Creating Team " & Format(sT) & " of " & Format(glTeamsDB.Count - 1))
            WebTeamPage(sT)
        Next
        Display_RR.WebUpdate("Done !")
        glData.BlockAll = False

    End Sub
    ''' <summary>
    ''' Writes the complete set for every team: box scores for its scheduled games that have no HTML
    ''' yet, a page for each batter and pitcher in the team's stat tables, and then the three team
    ''' pages.
    ''' </summary>
    Public Sub WebTeamFull() 'create all team pages for all teams (including Team Boxscores and player Pages).
        If glData.BlockAll = True Then Exit Sub
        glData.BlockAll = True

        Dim sT As Integer, s As Integer, pt As Integer
        For sT = 1 To glTeamsDB.Count - 1   '0 = AllStars
            Display_RR.WebUpdate("Creating Team " & Format(sT) & " of " & Format(glTeamsDB.Count - 1) & " - Boxscores")
            ' Scans the whole schedule once per team, so a game between teams 3 and 7 is seen
            ' twice. The second time fFoundHTMLBoxScore already reports the file, so it is not
            ' rebuilt.
            For s = 1 To glScheduleDB.Count - 1
                If glScheduleDB(s).Team(1) = sT Or glScheduleDB(s).Team(0) = sT Then
                    If fFoundHTMLBoxScore(s) = False Then
                        ' fLoad_GA loads the game into the shared game state that WebBoxscore then
                        ' renders. When the load returns False, no box score is written for that
                        ' game.
                        If fLoad_GA(s, 0, True) = True Then Web_Boxscore.WebBoxscore("", "", "") 'load in the File
                    End If
                    ' DoEvents lets the window repaint and handle input between games, because
                    ' this loop can run for a long time.
                    DoEvents()
                End If
            Next
            Display_RR.WebUpdate("Creating Team " & Format(sT) & " of " & Format(glTeamsDB.Count - 1) & " - Batters")
            For pt = 1 To glPTStatsB.Count - 1
                ' Column (2,0,0) of a per-team stat row holds the team number and column (1,0,0)
                ' holds the player id, so only rows belonging to team sT produce pages.
                If glPTStatsB(pt).Data(2, 0, 0) = sT Then
                    ' glData.PID and glData.Team must be set before GetBatterSplits runs, and the
                    ' splits must exist before WebPlayer(1) writes the page. The argument 1
                    ' selects the batter page and 2 the pitcher page.
                    glData.PID = glPTStatsB(pt).Data(1, 0, 0)
                    glData.Team = sT
                    GetBatterSplits()
                    WebPlayer(1)
                End If
            Next
            Display_RR.WebUpdate("Creating Team " & Format(sT) & " of " & Format(glTeamsDB.Count - 1) & " - Pitchers")
            For pt = 1 To glPTStatsP.Count - 1
                ' The pitcher pass mirrors the batter pass, using glPTStatsP, GetPitcherSplits and
                ' WebPlayer(2).
                If glPTStatsP(pt).Data(2, 0, 0) = sT Then
                    glData.PID = glPTStatsP(pt).Data(1, 0, 0)
                    glData.Team = sT
                    GetPitcherSplits()
                    WebPlayer(2)
                End If
            Next
            ' The team pages come after the box scores, so the schedule page written inside
            ' WebTeamPage can link each score to a box score file that now exists.
            WebTeamPage(sT)
        Next
        Display_RR.WebUpdate("Done !")
        glData.BlockAll = False
    End Sub
    ''' <summary>
    ''' Writes &lt;year&gt;_&lt;name&gt;.html for team sT, then chains to the schedule (_s) and
    ''' roster (_r) pages, so one call produces all three files.
    ''' </summary>
    Public Sub WebTeamPage(ByVal sT As Integer)

        CheckHTML()         'Make sure we have the File folder for it

        ' HTMLPath and AssetPath end with a backslash, and the file name and logo name are
        ' appended to them directly.
        Dim HTMLPath As String = glUserPath & "HTML\" & Trim(glYear) & "\teams\"
        Dim AssetPath As String = glUserPath & "HTML\" & Trim(glYear) & "\teams\assets\"
        ' SaveAssets runs before any page is written, so images such as assets/weekly-line2.jpg
        ' are in place beside the pages.
        SaveAssets(AssetPath)
        Dim fPath As String
        'Open the HTML File
        Dim LogoName As String = "", sLogo As String = ""
        Dim FileName As String
        ' Year 3000 is given the "AF" prefix instead of a year. For example, Year 1927 with Name
        ' "New York Yankees" gives "1927_New York Yankees", then "1927_new york yankees", then
        ' "1927_new_york_yankees". The schedule and roster builders must build the same base name,
        ' or the Roster/Schedule/Team links between pages break.
        If glTeamsDB(sT).Year = 3000 Then
            FileName = "AF_"
        Else
            FileName = Format(glTeamsDB(sT).Year) & "_"
        End If
        FileName = FileName & Trim(glTeamsDB(sT).Name)
        FileName = LCase(FileName)
        FileName = Replace(FileName, " ", "_")
        fPath = HTMLPath & FileName & ".html"
        Dim sT2 As String = ""

        ' glWebFS and glWebSR are module-wide, so only one page can be open at a time. Every
        ' helper below writes through glWebSR and relies on this page being the open one.
        OpenWebFile(glWebFS, fPath)
        glWebSR = New System.IO.StreamWriter(glWebFS)
        LoadBoxTxt(glWebSR)

        Column_Header_Box("wrapper", "", glWebSR)
        Column_Header_Box("masthead", "", glWebSR)          'Logo box
        Column_Header_Box("leftlogo-box", "", glWebSR)
        ' An empty LogoName means no image is written in either logo box. The masthead divs are
        ' still opened and closed, so the layout stays the same.
        LogoName = fGetTeamLogo(sT, "")
        If LogoName <> "" Then
            ' The asset copy is renamed to lowercase with spaces and underscores turned into
            ' hyphens, for example "Red Sox_1912.png" becomes "red-sox-1912.png". The original
            ' name is still used to find the source in Pictures\logos.
            sLogo = LCase(LogoName)
            sLogo = Replace(sLogo, " ", "-")
            sLogo = Replace(sLogo, "_", "-")
            ' Dir returns an empty string when the file is missing, so the logo is copied only
            ' once and is reused by later pages and teams.
            If Dir(AssetPath & sLogo, vbNormal) = "" Then
                FileCopy(glUserPath & "Pictures\logos\" & LogoName, AssetPath & sLogo)
            End If
            glWebSR.Write("<img  src=""assets/" & sLogo & """style=""  height: 60px; width: 60px;""  />")
        End If
        Div_Footer_Box(glWebSR)
        Column_Header_Box("maintitle-box", "", glWebSR)
        ' The header text uses the same year rule as the file name, but keeps the name's case and
        ' spaces: "1927 New York Yankees" or "AF <name>".
        If glTeamsDB(sT).Year = 3000 Then
            sT2 = "AF " & Trim(glTeamsDB(sT).Name)
        Else
            sT2 = Format(glTeamsDB(sT).Year) & " " & Trim(glTeamsDB(sT).Name)
        End If
        glWebSR.Write("<p " & fClassName("header") & ">" & sT2 & "</p>")
        Div_Footer_Box(glWebSR)
        Column_Header_Box("rightlogo-box", "", glWebSR)
        If LogoName <> "" Then glWebSR.Write("<img  src=""assets/" & sLogo & """style=""  height: 60px; width: 60px;""  />")
        Div_Footer_Box(glWebSR)
        ' This second Div_Footer_Box closes "masthead"; the one before it closes "rightlogo-box".
        ' Each Column_Header_Box opens a div that a later Div_Footer_Box must close, in reverse
        ' order.
        Div_Footer_Box(glWebSR)     'End of column_header("masthead")

        'First Title Line
        Column_Header_Box("masthead1", "", glWebSR)
        Column_Header_Box("lefttitle_team", "", glWebSR)
        ' fGetManager can also write into glTeamsDB, because it fills manager 1's record when none
        ' is stored.
        sT2 = fGetManager(sT)
        glWebSR.Write("<p " & fClassName("title1") & ">" & sT2 & "</p>")
        Div_Footer_Box(glWebSR)
        Column_Header_Box("middletitle_team", "", glWebSR)
        ' In playoff mode the middle title shows the latest series line. Otherwise it shows the
        ' record and place, for example "90-72, " followed by fGetTH(DivPos) and " in American
        ' East".
        If glMiscDB.Playoff Then
            sT2 = fGetLastPoSeries(sT)
        Else
            sT2 = Format(glStandingsDB(sT).W) & "-" & Format(glStandingsDB(sT).l) & ", "
            ' When the conference and division names match, the name is printed once, so a
            ' single-division league does not read "in West West".
            If Trim(glConfDB(glTeamsDB(sT).Conf).sName) = Trim(glDivDB(glTeamsDB(sT).Div).Name) Then
                sT2 = sT2 & fGetTH(glStandingsDB(sT).DivPos) & " in " & Trim(glConfDB(glTeamsDB(sT).Conf).sName)
            Else
                sT2 = sT2 & fGetTH(glStandingsDB(sT).DivPos) & " in " & Trim(glConfDB(glTeamsDB(sT).Conf).sName) & " " & Trim(glDivDB(glTeamsDB(sT).Div).Name)
            End If
        End If
        glWebSR.Write("<p " & fClassName("title") & ">" & sT2 & "</p>")
        Div_Footer_Box(glWebSR)
        Column_Header_Box("righttitle_team", "", glWebSR)
        sT2 = "Ballpark: " & Trim(glParkDB(glTeamsDB(sT).Park).PName(0))
        glWebSR.Write("<p " & fClassName("title2") & ">" & sT2 & "</p>")
        Div_Footer_Box(glWebSR)
        Div_Footer_Box(glWebSR)
        Column_Header_Box("line", "", glWebSR)
        glWebSR.Write("<img src="" assets/weekly-line2.jpg"">")
        Div_Footer_Box(glWebSR)

        'Second Title Line
        Column_Header_Box("masthead1", "", glWebSR)
        Column_Header_Box("lefttitle_team", "", glWebSR)
        Div_Footer_Box(glWebSR)
        Column_Header_Box("middletitle_team", "", glWebSR)
        Div_Footer_Box(glWebSR)
        Column_Header_Box("righttitle_team", "", glWebSR)
        ' The second title line has empty left and middle boxes. The links on the right are
        ' relative, which works because all three pages for a team sit in the same teams folder.
        sT2 = FileName & "_r.html"
        glWebSR.Write("<a href=""" & sT2 & """>Roster</a>")
        sT2 = FileName & "_s.html"
        glWebSR.Write("<a href=""" & sT2 & """>Schedule</a>")
        Div_Footer_Box(glWebSR)
        Div_Footer_Box(glWebSR)

        'Team Batting - Team Batters - Team SP Rotation - Team Mound Closer
        glWebSR.Write("&nbsp;")
        glWebSR.Write("&nbsp;")
        ' The batting table, the pitching table and the nine fielding tables each sit in their own
        ' "colwrapper" div inside "wrapper".
        Column_Header_Box("colwrapper", "", glWebSR)
        Web_Team_Batting(sT) 'table 
        Div_Footer_Box(glWebSR)

        'SP Rotation
        Column_Header_Box("colwrapper", "", glWebSR)
        Web_Team_Pitching(sT) 'table 
        Div_Footer_Box(glWebSR)

        'Team Fielding Pos 1-9
        For j As Integer = 1 To 9
            Column_Header_Box("colwrapper", "", glWebSR)
            Select Case j
                Case 1 To 8         'POS 2 - 9
                    Web_Team_Fielding(sT, j + 1) 'table 
                Case 9              'Then POS 1
                    Web_Team_Fielding(sT, 1)
            End Select
            Div_Footer_Box(glWebSR)         'End Column_Header("colwrapper")
        Next
        ' This closes the outer "wrapper" div, after which WebClose ends and closes the team page
        ' file.
        Div_Footer_Box(glWebSR)             'End divclass wrapper
        WebClose()                        'End Page, Close the file.

        ' The schedule page is built only after the team page is closed, because both pages use
        ' the same global writer.
        WebTeamSchedule(sT)
        WebClose()                        'End Page, Close the file.

        ' WebTeamRoster opens and closes its own file, so nothing follows it here.
        WebTeamRoster(sT)

    End Sub
    ''' <summary>
    ''' Renders team sT's batting table. A fresh c_Rep clears any filter or sort left on glRep by an
    ''' earlier table, then the report is filtered, filled, sorted and handed to Web_Split.
    ''' </summary>
    Public Sub Web_Team_Batting(ByVal sT As Integer)

        'Get the Stats from the Database 
        'Fill Rep() with the Statistics
        glRep = New c_Rep

        'Set the Teams for the Report
        glRep.TeamF = sT + glConfDB.Count - 1
        'Call the get Stats Module)
        GetBatStats()
        ' Sort key 0 is set on glRep and also passed to SortBatStats, so the rows are ordered
        ' before Web_Split writes them.
        glRep.Sort = 0
        SortBatStats(0, False)

        ' The first argument of Web_Split picks the table kind: 1 here, 2 in Web_Team_Pitching and
        ' 3 in Web_Team_Fielding.
        Web_Split(1, sT)

    End Sub
    ''' <summary>
    ''' Same steps as Web_Team_Batting, using the pitching gatherer and sorter. TeamF is also sT
    ''' plus glConfDB.Count minus 1, so with 3 conference entries team 5 is filtered as 7.
    ''' </summary>
    Public Sub Web_Team_Pitching(ByVal sT As Integer)

        'Get the Stats from the Database 
        'Fill Rep() with the Statistics
        glRep = New c_Rep

        'Set the Teams for the Report
        glRep.TeamF = sT + glConfDB.Count - 1
        'Call the get Stats Module)
        GetPitchStats()
        ' SortPitchStats uses the same key-0, False call as the batting sort.
        glRep.Sort = 0
        SortPitchStats(0, False)

        ' Kind 2 tells Web_Split to lay out pitching columns from the glRep just filled.
        Web_Split(2, sT)

    End Sub
    ''' <summary>
    ''' Renders one fielding table for team sT at position sPos. WebTeamPage calls it nine times,
    ''' once per position.
    ''' </summary>
    Public Sub Web_Team_Fielding(ByVal sT As Integer, ByVal sPos As Integer)

        'Get the Stats from the Database 
        'Fill Rep() with the Statistics
        glRep = New c_Rep

        'Set the Teams for the Report
        glRep.TeamF = sT + glConfDB.Count - 1
        ' FPos must be set before GetFieldStats, so that only rows for this position are gathered
        ' into the report.
        glRep.FPos = sPos
        'Call the get Stats Module)
        GetFieldStats()
        ' SortFieldStats takes no key argument; it runs after Sort is reset to 0 on the new
        ' report.
        glRep.Sort = 0
        SortFieldStats()

        ' Kind 3 gives the fielding layout for the rows gathered for sPos.
        Web_Split(3, sT)

    End Sub
    ''' <summary>
    ''' Returns "Manager: " followed by either the override text or a manager name with a W-L record
    ''' counted from archived games. The manager shown is the one in charge at the last game found.
    ''' </summary>
    Public Function fGetManager(ByVal sT As Integer) As String
        Dim sName As String
        Dim m As Integer, MGD(3, 2) As Integer
        ' A non-empty ManagerOverride skips all game counting and is printed exactly as stored.
        If glTeamsDB(sT).ManagerOverride <> "" Then
            fGetManager = "Manager: " & glTeamsDB(sT).ManagerOverride
        Else
            ' When manager 1 has no stored wins, the team's whole W-L is copied into manager 1's
            ' slots. This change stays in glTeamsDB, so later calls see the copied values.
            If glTeamsDB(sT).ManagerW(1) = 0 Then           'NO W-L Records (None made from the game)
                glTeamsDB(sT).ManagerW(1) = glTeamsDB(sT).W     'Put W-L record into 1st Manager.
                glTeamsDB(sT).ManagerL(1) = glTeamsDB(sT).l
            End If
            'Get Manager Record
            For sG = 1 To 200
                ' Games(sG) is a schedule index, and a value of 0 means no game in that slot. Only
                ' the first 200 slots are examined.
                If glTeamGamesDB(sT).Games(sG) > 0 Then
                    m = 1
                    ' The manager is chosen by the game's slot number, using the stored records as
                    ' boundaries. For example, with W1-L1 = 10-5 and W2-L2 = 8-7, slots 1-15 go to
                    ' manager 1, 16-30 to manager 2 and 31 onward to manager 3. When manager 2's
                    ' record is 0-0, slots past 15 fall straight to manager 3.
                    If sG > (glTeamsDB(sT).ManagerW(1) + glTeamsDB(sT).ManagerL(1)) Then m = 2
                    If sG > (glTeamsDB(sT).ManagerW(2) + glTeamsDB(sT).ManagerL(2) + glTeamsDB(sT).ManagerW(1) + glTeamsDB(sT).ManagerL(1)) Then m = 3
                    ' Only archived, uncancelled games are counted in MGD. m still moves forward
                    ' for unplayed slots, which affects which name is printed.
                    If glScheduleDB(glTeamGamesDB(sT).Games(sG)).Archived = True And glScheduleDB(glTeamGamesDB(sT).Games(sG)).Cancelled = False Then
                        ' Score(0,0) and Score(0,1) are the two sides' run totals. A game sT
                        ' played as side 0 counts a win only when side 0 scored more, so a tie
                        ' counts as a loss here.
                        If glScheduleDB(glTeamGamesDB(sT).Games(sG)).Team(0) = sT Then
                            If glScheduleDB(glTeamGamesDB(sT).Games(sG)).Score(0, 0) > glScheduleDB(glTeamGamesDB(sT).Games(sG)).Score(0, 1) Then
                                MGD(m, 1) = MGD(m, 1) + 1
                            Else
                                MGD(m, 2) = MGD(m, 2) + 1
                            End If
                        Else
                            ' As side 1 the comparison is reversed, so a tied score falls into the
                            ' else branch and counts as a win for sT.
                            If glScheduleDB(glTeamGamesDB(sT).Games(sG)).Score(0, 0) > glScheduleDB(glTeamGamesDB(sT).Games(sG)).Score(0, 1) Then
                                MGD(m, 2) = MGD(m, 2) + 1
                            Else
                                MGD(m, 1) = MGD(m, 1) + 1
                            End If

                        End If

                    End If
                End If
            Next
            ' The name starts as manager 1's and is replaced by manager 2 or 3 when m ended there,
            ' so the record shown belongs to that manager alone. For example, m = 2 with MGD(2,*)
            ' = 12-9 gives "<manager 2> (12-9)".
            sName = Trim(glTeamsDB(sT).Manager(1))
            sName = sName & " (" & Format(MGD(1, 1)) & "-" & Format(MGD(1, 2)) & ")"
            If m = 2 Then
                sName = Trim(glTeamsDB(sT).Manager(2))
                sName = sName & " (" & Format(MGD(2, 1)) & "-" & Format(MGD(2, 2)) & ")"
            End If
            If m = 3 Then
                sName = Trim(glTeamsDB(sT).Manager(3))
                sName = sName & " (" & Format(MGD(3, 1)) & "-" & Format(MGD(3, 2)) & ")"
            End If
            fGetManager = "Manager: " & sName
        End If
    End Function
    ''' <summary>
    ''' Writes &lt;year&gt;_&lt;name&gt;_s.html, whose masthead matches the team page and whose body
    ''' is the game-by-game schedule table. Its links lead to the roster and team pages.
    ''' </summary>
    Public Sub WebTeamSchedule(ByVal sT As Integer)

        CheckHTML()         'Make sure we have the File folder for it

        Dim HTMLPath As String = glUserPath & "HTML\" & Trim(glYear) & "\teams\"
        Dim AssetPath As String = glUserPath & "HTML\" & Trim(glYear) & "\teams\assets\"
        SaveAssets(AssetPath)
        Dim fPath As String
        'Open the HTML File
        Dim LogoName As String = "", sLogo As String = ""
        Dim FileName As String
        If glTeamsDB(sT).Year = 3000 Then
            FileName = "AF_"
        Else
            FileName = Format(glTeamsDB(sT).Year) & "_"
        End If
        FileName = FileName & Trim(glTeamsDB(sT).Name)
        FileName = LCase(FileName)
        FileName = Replace(FileName, " ", "_")
        ' The base name comes from the same steps as in WebTeamPage, plus "_s". The team page's
        ' Schedule link depends on the two matching.
        fPath = HTMLPath & FileName & "_s.html"
        Dim sT2 As String = ""

        ' This page replaces glWebSR with a new writer, which is why WebTeamPage closes its own
        ' file before calling here.
        OpenWebFile(glWebFS, fPath)
        glWebSR = New System.IO.StreamWriter(glWebFS)
        LoadBoxTxt(glWebSR)

        Column_Header_Box("wrapper", "", glWebSR)
        Column_Header_Box("masthead", "", glWebSR)          'Logo box
        Column_Header_Box("leftlogo-box", "", glWebSR)
        LogoName = fGetTeamLogo(sT, "")
        If LogoName <> "" Then
            sLogo = LCase(LogoName)
            sLogo = Replace(sLogo, " ", "-")
            sLogo = Replace(sLogo, "_", "-")
            If Dir(AssetPath & sLogo, vbNormal) = "" Then
                FileCopy(glUserPath & "Pictures\logos\" & LogoName, AssetPath & sLogo)
            End If
            glWebSR.Write("<img  src=""assets/" & sLogo & """style=""  height: 60px; width: 60px;""  />")
        End If
        Div_Footer_Box(glWebSR)
        Column_Header_Box("maintitle-box", "", glWebSR)
        If glTeamsDB(sT).Year = 3000 Then
            sT2 = "AF " & Trim(glTeamsDB(sT).Name)
        Else
            sT2 = Format(glTeamsDB(sT).Year) & " " & Trim(glTeamsDB(sT).Name)
        End If
        glWebSR.Write("<p " & fClassName("header") & ">" & sT2 & "</p>")
        Div_Footer_Box(glWebSR)
        Column_Header_Box("rightlogo-box", "", glWebSR)
        If LogoName <> "" Then glWebSR.Write("<img  src=""assets/" & sLogo & """style=""  height: 60px; width: 60px;""  />")
        Div_Footer_Box(glWebSR)
        Div_Footer_Box(glWebSR)     'End of column_header("masthead")

        'First Title Line
        Column_Header_Box("masthead1", "", glWebSR)
        Column_Header_Box("lefttitle_team", "", glWebSR)
        sT2 = fGetManager(sT)
        glWebSR.Write("<p " & fClassName("title1") & ">" & sT2 & "</p>")
        Div_Footer_Box(glWebSR)
        Column_Header_Box("middletitle_team", "", glWebSR)
        If glMiscDB.Playoff Then
            sT2 = fGetLastPoSeries(sT)
        Else
            sT2 = Format(glStandingsDB(sT).W) & "-" & Format(glStandingsDB(sT).l) & ", "
            If Trim(glConfDB(glTeamsDB(sT).Conf).sName) = Trim(glDivDB(glTeamsDB(sT).Div).Name) Then
                sT2 = sT2 & fGetTH(glStandingsDB(sT).DivPos) & " in " & Trim(glConfDB(glTeamsDB(sT).Conf).sName)
            Else
                sT2 = sT2 & fGetTH(glStandingsDB(sT).DivPos) & " in " & Trim(glConfDB(glTeamsDB(sT).Conf).sName) & " " & Trim(glDivDB(glTeamsDB(sT).Div).Name)
            End If
        End If
        glWebSR.Write("<p " & fClassName("title") & ">" & sT2 & "</p>")
        Div_Footer_Box(glWebSR)
        Column_Header_Box("righttitle_team", "", glWebSR)
        sT2 = "Ballpark: " & Trim(glParkDB(glTeamsDB(sT).Park).PName(0))
        glWebSR.Write("<p " & fClassName("title2") & ">" & sT2 & "</p>")
        Div_Footer_Box(glWebSR)
        Div_Footer_Box(glWebSR)
        Column_Header_Box("line", "", glWebSR)
        glWebSR.Write("<img src="" assets/weekly-line2.jpg"">")
        Div_Footer_Box(glWebSR)

        'Second Title Line
        Column_Header_Box("masthead1", "", glWebSR)
        Column_Header_Box("lefttitle_team", "", glWebSR)
        Div_Footer_Box(glWebSR)
        Column_Header_Box("middletitle_team", "", glWebSR)
        Div_Footer_Box(glWebSR)
        Column_Header_Box("righttitle_team", "", glWebSR)
        sT2 = FileName & "_r.html"
        glWebSR.Write("<a href=""" & sT2 & """>Roster</a>")
        ' Here the right-hand links point to the roster and back to the team page, instead of to
        ' the schedule.
        sT2 = FileName & ".html"
        glWebSR.Write("<a href=""" & sT2 & """>Team</a>")
        Div_Footer_Box(glWebSR)
        Div_Footer_Box(glWebSR)
        glWebSR.Write("&nbsp;")
        glWebSR.Write("&nbsp;")
        Column_Header_Box("colwrapper", "", glWebSR)
        ' Writes the schedule table into the single column wrapper.
        Web_Team_Schedule(sT) 'table
        Div_Footer_Box(glWebSR)     'End Column_Header("colwrapper")
        Div_Footer_Box(glWebSR)             'End divclass wrapper
        ' This page is finished with Web_Close_PBP on the writer, while the team and roster pages
        ' use WebClose.
        Web_Close_PBP(glWebSR)                        'End Page, Close the file.

    End Sub
    ''' <summary>
    ''' Describes sT's most recent playoff series, for example "Lead 86 &lt;name&gt; 3-2" or "Beat
    ''' AF &lt;name&gt; 4-1". The result comes from glData.PlayoffGames, which GetPlayoffGames fills
    ''' first.
    ''' </summary>
    Public Function fGetLastPoSeries(ByVal sT As Integer) As String
        Dim t1 As Integer, t2 As Integer
        Dim Text As String
        ' PlayoffGames rows are read as: column 1 the series index into glPlayoff.SeriesLength,
        ' columns 2 and 3 the two teams, and columns 4 and 5 their win counts.
        GetPlayoffGames()
        ' Scanning from row 31 down to 1 and stopping at the first match picks the
        ' highest-numbered series involving sT, which is taken to be the latest.
        For pg = 31 To 1 Step -1
            ' Rows where either team is 0 are skipped as empty series slots.
            If glData.PlayoffGames(pg, 2) > 0 And glData.PlayoffGames(pg, 3) > 0 Then
                ' From the point of view of the team in column 2: its own wins are in column 4 and
                ' the opponent's in column 5.
                If glData.PlayoffGames(pg, 2) = sT Then
                    If glData.PlayoffGames(pg, 4) > glData.PlayoffGames(pg, 5) Then                     'Lead
                        ' A series counts as won once the wins pass half its length. For a 7-game
                        ' series 7/2 = 3.5, so 4 wins gives "Beat" and 3 gives "Lead". The same
                        ' test on the opponent's wins gives "Lost" or "Trail".
                        If glData.PlayoffGames(pg, 4) > (glPlayoff.SeriesLength(glData.PlayoffGames(pg, 1)) / 2) Then Text = "Beat " Else Text = "Lead "
                        t1 = glData.PlayoffGames(pg, 4)
                        t2 = glData.PlayoffGames(pg, 5)
                    Else
                        If glData.PlayoffGames(pg, 4) < glData.PlayoffGames(pg, 5) Then
                            If glData.PlayoffGames(pg, 5) > (glPlayoff.SeriesLength(glData.PlayoffGames(pg, 1)) / 2) Then Text = "Lost " Else Text = "Trail "
                            t1 = glData.PlayoffGames(pg, 5)
                            t2 = glData.PlayoffGames(pg, 4)
                        Else
                            ' In a tie, t1 and t2 are equal, so the order of the score in the text
                            ' does not matter.
                            Text = "Tied "
                            t1 = glData.PlayoffGames(pg, 5)
                            t2 = glData.PlayoffGames(pg, 4)
                        End If
                    End If
                    'add team 2
                    If glTeamsDB(glData.PlayoffGames(pg, 3)).Year = 3000 Then
                        ' The opponent is shown as "AF" plus its short name, or as the last two
                        ' digits of its year plus the short name, so 1986 becomes "86 <sName>".
                        Text = Text & "AF " & Trim(glTeamsDB(glData.PlayoffGames(pg, 3)).sName)
                    Else
                        ' Right(..., 2) keeps only the last two characters of the formatted year.
                        Text = Text & Trim(Right(Format(glTeamsDB(glData.PlayoffGames(pg, 3)).Year), 2)) & " " & Trim(glTeamsDB(glData.PlayoffGames(pg, 3)).sName)
                    End If
                End If
                ' The mirror case where sT is in column 3: its wins are in column 5, and the
                ' opponent in column 2 is named.
                If glData.PlayoffGames(pg, 3) = sT Then
                    If glData.PlayoffGames(pg, 5) > glData.PlayoffGames(pg, 4) Then                     'Lead
                        If glData.PlayoffGames(pg, 5) > (glPlayoff.SeriesLength(glData.PlayoffGames(pg, 1)) / 2) Then Text = "Beat " Else Text = "Lead "
                        t1 = glData.PlayoffGames(pg, 5)
                        t2 = glData.PlayoffGames(pg, 4)
                    Else
                        If glData.PlayoffGames(pg, 5) < glData.PlayoffGames(pg, 4) Then
                            If glData.PlayoffGames(pg, 4) > (glPlayoff.SeriesLength(glData.PlayoffGames(pg, 1)) / 2) Then Text = "Lost " Else Text = "Trail "
                            t1 = glData.PlayoffGames(pg, 4)
                            t2 = glData.PlayoffGames(pg, 5)
                        Else
                            Text = "Tied "
                            t1 = glData.PlayoffGames(pg, 4)
                            t2 = glData.PlayoffGames(pg, 5)
                        End If
                    End If
                    'add team 2
                    If glTeamsDB(glData.PlayoffGames(pg, 2)).Year = 3000 Then
                        Text = Text & "AF " & Trim(glTeamsDB(glData.PlayoffGames(pg, 2)).sName)
                    Else
                        Text = Text & Trim(Right(Format(glTeamsDB(glData.PlayoffGames(pg, 2)).Year), 2)) & " " & Trim(glTeamsDB(glData.PlayoffGames(pg, 2)).sName)
                    End If
                End If
                ' Text is still unset for rows that do not involve sT. An unset string compares
                ' equal to "", so the scan moves on to the next row.
                If Text <> "" Then
                    Text = Text & " " & Format(t1) & "-" & Format(t2)
                    fGetLastPoSeries = Text
                    Exit For
                End If
            End If
        Next
    End Function
    ''' <summary>
    ''' Writes the schedule table: a 16-column header and one row per uncancelled game of sT.
    ''' Even-numbered rows use the "rowhigh" class.
    ''' </summary>
    Public Sub Web_Team_Schedule(ByVal sT As Integer)
        Dim Sno As Integer
        ' The thead is left empty; the header row is written as the first tbody row with class
        ' "boxhead".
        glWebSR.Write("<table " & fClassName("hot_new") & " width=""98%"" border=""0"" cellspacing=""0"">")
        glWebSR.Write("<thead>")
        glWebSR.Write("</thead>")
        glWebSR.Write("<tbody>")
        glWebSR.Write("<tr class=""boxhead"">")
        glWebSR.Write("<td " & fClassName("highc4") & "><strong>Gm</strong></td>")
        glWebSR.Write("<td " & fClassName("highc4") & "><strong>Date</strong></td>")
        glWebSR.Write("<td " & fClassName("highl6") & "><strong>Opp</strong></td>")
        glWebSR.Write("<td " & fClassName("highc4") & "><strong>W-L</strong></td>")
        glWebSR.Write("<td " & fClassName("highc4") & "><strong>Score</strong></td>")
        glWebSR.Write("<td " & fClassName("highc4") & "><strong></strong></td>")
        glWebSR.Write("<td " & fClassName("highc4") & "><strong>H</strong></td>")
        glWebSR.Write("<td " & fClassName("highc4") & "><strong>HA</strong></td>")
        glWebSR.Write("<td " & fClassName("highc4") & "><strong>E</strong></td>")
        glWebSR.Write("<td " & fClassName("highc4") & "><strong>W-L</strong></td>")
        glWebSR.Write("<td " & fClassName("highc4") & "><strong>Pos</strong></td>")
        glWebSR.Write("<td " & fClassName("highc4") & "><strong>GB</strong></td>")
        glWebSR.Write("<td " & fClassName("highc4") & "><strong>Strk</strong></td>")
        glWebSR.Write("<td " & fClassName("highl14") & "><strong>Own</strong></td>")
        glWebSR.Write("<td " & fClassName("highl14") & "><strong>Opp</strong></td>")
        glWebSR.Write("<td " & fClassName("highl14") & "><strong>Save</strong></td>")
        glWebSR.Write("</tr>")

        ' Sno counts only the games listed here, and is used both as the Gm column and as the game
        ' column into glTGBDB(sT).Data inside WebScheduleT. Cancelled games therefore take no
        ' number.
        Sno = 0
        For sS = 1 To glScheduleDB.Count - 1
            ' Games sT took part in on either side qualify; cancelled ones are left out before Sno
            ' is increased.
            If glScheduleDB(sS).Team(0) = sT Or glScheduleDB(sS).Team(1) = sT Then
                If glScheduleDB(sS).Cancelled = False Then
                    Sno = Sno + 1
                    If (Sno Mod 2) = 0 Then
                        glWebSR.WriteLine("<tr " & fClassName("rowhigh") & ">")
                    Else
                        glWebSR.WriteLine("<tr>")
                    End If
                    ' WebScheduleT writes exactly 16 cells, so every row lines up with the header.
                    WebScheduleT(sS, Sno, sT)           'Game
                    glWebSR.WriteLine("</tr>")
                End If
            End If
        Next
        glWebSR.Write("</tbody>")
        glWebSR.Write("</table>")


    End Sub
    ''' <summary>
    ''' Writes one schedule row for game sThisS as sT's sThisG-th listed game. Three cells come
    ''' first, then either 13 result cells or 13 empty cells.
    ''' </summary>
    Public Sub WebScheduleT(ByVal sThisS As Integer, ByVal sThisG As Integer, ByVal sT As Integer)

        Dim TName As String, Exten As String
        Dim blnWin As Boolean
        Dim sGame As String, sT2 As Integer

        With glScheduleDB(sThisS)
            ' sT2 is the index of sT's own side in Score, Hits, Errors and TeamRecord, and 1 - sT2
            ' is the opponent. The opponent is prefixed with "@" when sT is side 0.
            If .Team(0) = sT Then
                TName = "@" & fGetSNameT(.Team(1), False)
                sT2 = 0
            Else
                TName = fGetSNameT(.Team(0), False)
                sT2 = 1
            End If
            'MM/DD
            sGame = Format(.Month) & "/" & Format(.Day)
            'Game #
            glWebSR.Write("<td " & fClassName("highc4") & ">" & Format(sThisG) & "</td>")
            'Date
            glWebSR.Write("<td " & fClassName("highc4") & ">" & sGame & "</td>")
            'Opp
            glWebSR.Write("<td " & fClassName("highl6") & ">" & TName & "</td>")
            ' Only archived games have results. Unplayed games get empty cells in place of every
            ' result column.
            If .Archived = True Then
                'W-L  board
                If .Score(0, sT2) > .Score(0, 1 - sT2) Then
                    ' blnWin is set only on a win, so a loss and a draw ("D") both leave it False.
                    ' The pitcher columns below rely on this.
                    TName = "  W"
                    glWebSR.Write("<td " & fClassName("highl4") & ">" & TName & "</td>")
                    blnWin = True
                ElseIf .Score(0, sT2) < .Score(0, 1 - sT2) Then
                    TName = "L  "
                    glWebSR.Write("<td " & fClassName("highr4") & ">" & TName & "</td>")
                Else
                    ' A draw has equal scores. It is centred, while "W" is left-aligned and "L"
                    ' right-aligned, so the letters fall into visual columns.
                    TName = "D"
                    glWebSR.Write("<td " & fClassName("highc4") & ">" & TName & "</td>")
                End If
                'SCP
                TName = Format(.Score(0, sT2)) & "-" & Format(.Score(0, 1 - sT2))
                ' The score links to ../boxscores/<name>.html only when that box score file
                ' exists. Otherwise it is plain text such as "5-3", always with sT's runs first.
                If fFoundHTMLBoxScore(sThisS) = True Then
                    glWebSR.Write("<td " & fClassName("highc4") & "><A href=" & vbCr & "../boxscores/" & fGetHTMLBoxScoreName(sThisS) & ".html" & vbCr & ">" & TName & "</td>")
                Else
                    glWebSR.Write("<td " & fClassName("highc4") & ">" & TName & "</td>")
                End If
                'Inn
                Exten = ""
                ' The inning cell is filled only for extra-inning games, so a 12-inning game shows
                ' "(12)" and a 9-inning game shows nothing.
                If .inn > 9 Then Exten = "(" & Format(.inn) & ")"
                glWebSR.Write("<td " & fClassName("highc4") & ">" & Exten & "</td>")
                'Hits For
                TName = Format(.Hits(sT2))
                glWebSR.Write("<td " & fClassName("highc4") & ">" & TName & "</td>")
                TName = Format(.Hits(1 - sT2))
                glWebSR.Write("<td " & fClassName("highc4") & ">" & TName & "</td>")
                'Errors
                TName = Format(.Errors(sT2))
                glWebSR.Write("<td " & fClassName("highc4") & ">" & TName & "</td>")
                'Standing
                TName = Format(.TeamRecord(0, sT2)) & "-" & Format(.TeamRecord(1, sT2))
                ' In playoff mode the record, position, games-back and streak cells show dashes
                ' instead of the regular-season values.
                If glMiscDB.Playoff Then TName = "   -"
                glWebSR.Write("<td " & fClassName("highc4") & ">" & TName & "</td>")
                'Position
                If glTGBDB(sT).Data(2, sThisG) = -1 Then
                    ' glTGBDB(sT).Data rows, as read here: 0 is the place, 1 is games back, 2 is a
                    ' tie value, 3 and 4 are the pitchers of sides 0 and 1, and 5 is the streak. A
                    ' tie value of -1 prints "t-" with the place, 0 prints the place alone, and
                    ' any other value prints "t-" with place minus that value; for example, place
                    ' 3 with tie value 1 gives "t-" and fGetTH(2).
                    TName = "t-" & fGetTH(Int(glTGBDB(sT).Data(0, sThisG)))  'First Place
                Else
                    If glTGBDB(sT).Data(2, sThisG) = 0 Then
                        TName = fGetTH(Int(glTGBDB(sT).Data(0, sThisG)))
                    Else
                        TName = "t-" & fGetTH(Int(glTGBDB(sT).Data(0, sThisG) - glTGBDB(sT).Data(2, sThisG)))
                    End If
                End If
                If glMiscDB.Playoff Then TName = "-"
                glWebSR.Write("<td " & fClassName("highc4") & ">" & TName & "</td>")
                'G.B
                If glTGBDB(sT).Data(1, sThisG) < 0 Then
                    ' Negative games back means ahead, so -2.5 prints "+2.5". A positive value
                    ' prints as is, with one decimal: 3 prints "3.0".
                    TName = "+" & Format(-glTGBDB(sT).Data(1, sThisG), "#0.0")      'First Place or Tied  put a + in front
                Else
                    TName = Format(glTGBDB(sT).Data(1, sThisG), "#0.0")
                End If
                If glMiscDB.Playoff Then TName = "-"
                glWebSR.Write("<td " & fClassName("highc4") & ">" & TName & "</td>")
                'Streak
                If glMiscDB.Playoff Then
                    TName = "-"
                    glWebSR.Write("<td " & fClassName("highc4") & ">" & TName & "</td>")
                ElseIf glTGBDB(sT).Data(5, sThisG) < 0 Then     'Negative is a Losing Streak, Positive is a Win Streak.
                    TName = "L" & Format(-glTGBDB(sT).Data(5, sThisG))
                    glWebSR.Write("<td " & fClassName("highc4") & ">" & TName & "</td>")
                Else
                    TName = "W" & Format(glTGBDB(sT).Data(5, sThisG))
                    glWebSR.Write("<td " & fClassName("highc4") & ">" & TName & "</td>")
                End If
                'Own Wp
                Exten = ""
                ' The own-pitcher column starts with the pitcher stored for sT's side. That name
                ' is uppercased when the same pitcher is the winning pitcher.
                If glTGBDB(sT).Data(3 + sT2, sThisG) > 0 Then
                    If glTGBDB(sT).Data(3 + sT2, sThisG) = .wp Then
                        Exten = UCase(Trim(glUIDDB(glTGBDB(sT).Data(3 + sT2, sThisG)).sName))
                    Else
                        Exten = Trim(glUIDDB(glTGBDB(sT).Data(3 + sT2, sThisG)).sName)
                    End If
                End If
                ' After a win, a winning pitcher other than the stored one is appended,
                ' uppercased, after a slash. For example, starter Smith and winner Jones give
                ' "Smith/JONES".
                If .wp > 0 And blnWin = True Then               'Does wp, then 2nd p
                    If glTGBDB(sT).Data(3 + sT2, sThisG) <> .wp Then
                        Exten = Exten & "/" & UCase(Trim(glUIDDB(.wp).sName))
                    End If
                End If
                ' After a loss or a draw, a different losing pitcher is appended in normal case,
                ' for example "Smith/Brown".
                If .LP > 0 And blnWin = False Then               'Does lp, then 2nd p
                    If glTGBDB(sT).Data(3 + sT2, sThisG) <> .LP Then
                        Exten = Exten & "/" & Trim(glUIDDB(.LP).sName)
                    End If
                End If
                ' When no pitcher was stored, the text begins with "/". Replace then removes every
                ' slash, leaving only the appended name.
                If Left(Exten, 1) = "/" Then Exten = Replace(Exten, "/", "")
                glWebSR.Write("<td " & fClassName("highl15") & ">" & Exten & "</td>")

                Exten = ""
                ' The opponent column uses the other side's stored pitcher with the roles
                ' reversed: after sT's loss the winner is appended, and after sT's win the loser
                ' is appended.
                If glTGBDB(sT).Data(3 + (1 - sT2), sThisG) > 0 Then
                    If glTGBDB(sT).Data(3 + (1 - sT2), sThisG) = .wp Then
                        Exten = UCase(Trim(glUIDDB(glTGBDB(sT).Data(3 + (1 - sT2), sThisG)).sName))
                    Else
                        Exten = Trim(glUIDDB(glTGBDB(sT).Data(3 + (1 - sT2), sThisG)).sName)
                    End If
                End If
                If .wp > 0 And blnWin = False Then               'Does wp, then 2nd p
                    If glTGBDB(sT).Data(3 + (1 - sT2), sThisG) <> .wp Then
                        Exten = Exten & "/" & UCase(Trim(glUIDDB(.wp).sName))
                    End If
                End If
                If .LP > 0 And blnWin = True Then               'Does lp, then 2nd p
                    If glTGBDB(sT).Data(3 + (1 - sT2), sThisG) <> .LP Then
                        Exten = Exten & "/" & Trim(glUIDDB(.LP).sName)
                    End If
                End If
                If Left(Exten, 1) = "/" Then Exten = Replace(Exten, "/", "")

                glWebSR.Write("<td " & fClassName("highl14") & ">" & Exten & "</td>")
                'Save
                If .sP > 0 Then
                    ' The save cell names the pitcher in .sP when it is greater than 0, and is
                    ' left blank otherwise.
                    Exten = Trim(glUIDDB(.sP).sName)
                    glWebSR.Write("<td " & fClassName("highl14") & ">" & Exten & "</td>")
                Else
                    glWebSR.Write("<td " & fClassName("highl14") & "></td>")
                End If

            Else        'No Scores!
                ' 13 empty cells stand in for W-L through Save, matching the archived branch cell
                ' for cell.
                For n = 1 To 13
                    glWebSR.Write("<td></td>")
                Next
            End If
        End With
    End Sub
    ''' <summary>
    ''' Writes &lt;year&gt;_&lt;name&gt;_r.html: the same masthead as the other team pages, then
    ''' batting, pitching and fielding roster tables in their own captioned column wrappers.
    ''' </summary>
    Public Sub WebTeamRoster(ByVal sT As Integer)

        CheckHTML()         'Make sure we have the File folder for it

        Dim HTMLPath As String = glUserPath & "HTML\" & Trim(glYear) & "\teams\"
        Dim AssetPath As String = glUserPath & "HTML\" & Trim(glYear) & "\teams\assets\"
        SaveAssets(AssetPath)
        Dim fPath As String
        'Open the HTML File
        Dim LogoName As String = "", sLogo As String = ""
        Dim FileName As String
        ' The year prefix is built first and then replaced by "AF_" for year 3000, which gives the
        ' same base name as the if/else in the other two builders.
        FileName = Format(glTeamsDB(sT).Year) & "_"
        If glTeamsDB(sT).Year = 3000 Then FileName = "AF_"
        FileName = FileName & Trim(glTeamsDB(sT).Name)
        FileName = LCase(FileName)
        FileName = Replace(FileName, " ", "_")
        fPath = HTMLPath & FileName & "_r.html"
        Dim sT2 As String = ""

        OpenWebFile(glWebFS, fPath)
        glWebSR = New System.IO.StreamWriter(glWebFS)
        LoadBoxTxt(glWebSR)

        Column_Header_Box("wrapper", "", glWebSR)
        Column_Header_Box("masthead", "", glWebSR)          'Logo box
        Column_Header_Box("leftlogo-box", "", glWebSR)
        LogoName = fGetTeamLogo(sT, "")
        If LogoName <> "" Then
            sLogo = LCase(LogoName)
            sLogo = Replace(sLogo, " ", "-")
            sLogo = Replace(sLogo, "_", "-")
            If Dir(AssetPath & sLogo, vbNormal) = "" Then
                FileCopy(glUserPath & "Pictures\logos\" & LogoName, AssetPath & sLogo)
            End If

            glWebSR.Write("<img  src=""assets/" & sLogo & """style=""  height: 60px; width: 60px;""  />")
        End If
        Div_Footer_Box(glWebSR)
        Column_Header_Box("maintitle-box", "", glWebSR)
        If glTeamsDB(sT).Year = 3000 Then
            sT2 = "AF " & Trim(glTeamsDB(sT).Name)
        Else
            sT2 = Format(glTeamsDB(sT).Year) & " " & Trim(glTeamsDB(sT).Name)
        End If
        glWebSR.Write("<p " & fClassName("header") & ">" & sT2 & "</p>")
        Div_Footer_Box(glWebSR)
        Column_Header_Box("rightlogo-box", "", glWebSR)
        If LogoName <> "" Then glWebSR.Write("<img  src=""assets/" & sLogo & """style=""  height: 60px; width: 60px;""  />")
        Div_Footer_Box(glWebSR)
        Div_Footer_Box(glWebSR)     'End of column_header("masthead")

        'First Title Line
        Column_Header_Box("masthead1", "", glWebSR)
        Column_Header_Box("lefttitle_team", "", glWebSR)
        sT2 = fGetManager(sT)
        glWebSR.Write("<p " & fClassName("title1") & ">" & sT2 & "</p>")
        Div_Footer_Box(glWebSR)
        Column_Header_Box("middletitle_team", "", glWebSR)
        If glMiscDB.Playoff Then
            sT2 = fGetLastPoSeries(sT)
        Else
            sT2 = Format(glStandingsDB(sT).W) & "-" & Format(glStandingsDB(sT).l) & ", "
            If Trim(glConfDB(glTeamsDB(sT).Conf).sName) = Trim(glDivDB(glTeamsDB(sT).Div).Name) Then
                sT2 = sT2 & fGetTH(glStandingsDB(sT).DivPos) & " in " & Trim(glConfDB(glTeamsDB(sT).Conf).sName)
            Else
                sT2 = sT2 & fGetTH(glStandingsDB(sT).DivPos) & " in " & Trim(glConfDB(glTeamsDB(sT).Conf).sName) & " " & Trim(glDivDB(glTeamsDB(sT).Div).Name)
            End If
        End If
        glWebSR.Write("<p " & fClassName("title") & ">" & sT2 & "</p>")
        Div_Footer_Box(glWebSR)
        Column_Header_Box("righttitle_team", "", glWebSR)
        sT2 = "Ballpark: " & Trim(glParkDB(glTeamsDB(sT).Park).PName(0))
        glWebSR.Write("<p " & fClassName("title2") & ">" & sT2 & "</p>")
        Div_Footer_Box(glWebSR)
        Div_Footer_Box(glWebSR)
        Column_Header_Box("line", "", glWebSR)
        glWebSR.Write("<img src="" assets/weekly-line2.jpg"">")
        Div_Footer_Box(glWebSR)

        'Second Title Line
        Column_Header_Box("masthead1", "", glWebSR)
        Column_Header_Box("lefttitle_team", "", glWebSR)
        Div_Footer_Box(glWebSR)
        Column_Header_Box("middletitle_team", "", glWebSR)
        Div_Footer_Box(glWebSR)
        Column_Header_Box("righttitle_team", "", glWebSR)

        sT2 = FileName & ".html"
        glWebSR.Write("<a href=""" & sT2 & """>Team</a>")
        sT2 = FileName & "_s.html"
        glWebSR.Write("<a href=""" & sT2 & """>Schedule</a>")
        Div_Footer_Box(glWebSR)
        Div_Footer_Box(glWebSR)
        glWebSR.Write("&nbsp;")
        glWebSR.Write("&nbsp;")

        '*******************************************************************************
        'BATTING ROSTER COLLUM
        Column_Header_Box("colwrapper", "Batting Roster", glWebSR)
        Web_Bat_Roster(sT)
        Div_Footer_Box(glWebSR)
        '*******************************************************************************
        'PITCHING ROSTER COLLUM
        Column_Header_Box("colwrapper", "Pitching Roster", glWebSR)
        Web_Pitch_Roster(sT)
        Div_Footer_Box(glWebSR)
        '*******************************************************************************
        'FIELD ROSTER COLLUM
        Column_Header_Box("colwrapper", "Fielding Roster", glWebSR)
        Web_Field_Roster(sT)
        Div_Footer_Box(glWebSR)
        Div_Footer_Box(glWebSR)             'End divclass wrapper
        ' The roster page is the last of the three per-team files; WebClose ends it.
        WebClose()                        'End Page, Close the file.

    End Sub
    ''' <summary>
    ''' Lists team sT's non-pitcher batters sorted by name. Each row shows ratings, real-life stats
    ''' in italics and this season's stats for this team.
    ''' </summary>
    Public Sub Web_Bat_Roster(ByVal sT As Integer)
        Dim t(0) As Integer, m As Integer, bt As Integer, bt2 As Integer, blnSwap As Boolean, sSW As Integer
        ' t collects indexes into glBattersDB from position 1 on; t(0) is not used. With no
        ' matching batters m stays 0, and the table has only its header row.
        For bt = 1 To glBattersDB.Count - 1
            If glBattersDB(bt).Team = sT And glBattersDB(bt).Pitcher = 0 Then
                m = m + 1
                ReDim Preserve t(m)
                t(m) = bt
            End If
        Next

        ' A bubble sort that repeats full passes until a pass makes no swap. It orders the
        ' indexes, not the batter records.
        Do
            blnSwap = True
            For bt = 1 To m - 1
                ' The sort key is surname followed by given name, with no separator, compared as
                ' strings. "Smith"+"Al" sorts before "Smith"+"Bob".
                If Trim(glBattersDB(t(bt)).sName) & Trim(glBattersDB(t(bt)).cName) > Trim(glBattersDB(t(bt + 1)).sName) & Trim(glBattersDB(t(bt + 1)).cName) Then
                    sSW = t(bt)
                    t(bt) = t(bt + 1)
                    t(bt + 1) = sSW
                    blnSwap = False
                End If
            Next
        Loop Until blnSwap = True

        Dim BS() As String

        glWebSR.Write("<table " & fClassName("hot_new") & " width=""98%"" border=""0"" cellspacing=""0"">")
        glWebSR.Write("<thead>")
        glWebSR.Write("</thead>")
        glWebSR.Write("<tbody>")

        ' Header: 18 labels plus Name. The first four (Age, Bats, SPD, Bunt) are centred and the
        ' rest right-aligned. The two runs of G through SLG match the seven real stats and the
        ' seven game stats below.
        BS = Split("Age*Bats*SPD*Bunt*G*AB*HR*SB*AVG*OBP*SLG*G*AB*HR*SB*AVG*OBP*SLG", "*")
        glWebSR.Write("<tr class=""boxhead"">")
        glWebSR.Write("<td " & fClassName("highl15") & " ><strong>Name</strong></td>")
        For bt = 0 To UBound(BS)
            If bt < 4 Then
                glWebSR.Write("<td " & fClassName("highc4") & "><strong>" & BS(bt) & "</strong></td>")
            Else
                glWebSR.Write("<td " & fClassName("highr4") & "><strong>" & BS(bt) & "</strong></td>")
            End If
        Next
        glWebSR.Write("</tr>")

        Dim tB As c_BattersDB, sPN As Integer, sName As String, sLink As String
        For bt = 1 To m
            tB = glBattersDB(t(bt))
            If (bt Mod 2) = 1 Then
                glWebSR.Write("<tr>")
            Else
                glWebSR.Write("<tr " & fClassName("rowhigh") & ">")
            End If
            ' Kind 1 requests the batter page link. When fGetPlayerLink returns an empty string,
            ' the name is printed without a link.
            sLink = fGetPlayerLink(tB.UID, 1, False)
            sName = Trim(tB.cName) & " " & Trim(tB.sName)
            If sLink = "" Then
                glWebSR.Write("<td " & fClassName("highl15") & " >" & sName & "</td>")
            Else
                glWebSR.Write("<td " & fClassName("highl15") & " ><A href=" & vbCr & sLink & vbCr & ">" & sName & "</td>")
            End If
            glWebSR.Write("<td " & fClassName("highc4") & ">" & Format(tB.Age) & "</td>")
            ' Any Bats value other than 1 is shown as "L".
            If tB.Bats = 1 Then sName = "R" Else sName = "L"
            glWebSR.Write("<td " & fClassName("highc4") & ">" & sName & "</td>")
            ' The SPD cell joins Speed and Steal with no space, then a space and Jump.
            sName = Format(tB.Speed) & tB.Steal & " " & Format(tB.Jump)
            glWebSR.Write("<td " & fClassName("highc4") & ">" & sName & "</td>")
            glWebSR.Write("<td " & fClassName("highc4") & ">" & Format(tB.Bunt) & "</td>")

            ' Real_T columns 1, 2, 7, 9, 19, 20 and 21 fill the real-life G, AB, HR, SB, AVG, OBP
            ' and SLG columns. The rate stats use "#.000", so .305 prints without a leading zero.
            glWebSR.Write("<td " & fClassName("highr4") & "><I>" & Format(tB.Stats.Real_T(1)) & "</I></td>")
            glWebSR.Write("<td " & fClassName("highr4") & "><I>" & Format(tB.Stats.Real_T(2)) & "</I></td>")
            glWebSR.Write("<td " & fClassName("highr4") & "><I>" & Format(tB.Stats.Real_T(7)) & "</I></td>")
            glWebSR.Write("<td " & fClassName("highr4") & "><I>" & Format(tB.Stats.Real_T(9)) & "</I></td>")
            glWebSR.Write("<td " & fClassName("highr4") & "><I>" & Format(tB.Stats.Real_T(19), "#.000") & "</I></td>")
            glWebSR.Write("<td " & fClassName("highr4") & "><I>" & Format(tB.Stats.Real_T(20), "#.000") & "</I></td>")
            glWebSR.Write("<td " & fClassName("highr4") & "><I>" & Format(tB.Stats.Real_T(21), "#.000") & "</I></td>")
            ' glUIDDB's TeamBT slots 0-5 list the teams this player has batted for, and TeamBS
            ' gives the matching row in glPTStatsB. The first slot matching sT is used.
            sPN = 0
            For bt2 = 0 To 5
                If glUIDDB(tB.UID).TeamBT(bt2) = sT Then
                    sPN = glUIDDB(tB.UID).TeamBS(bt2)               'This Player's Statistics
                    Exit For
                End If
            Next
            ' A row of 0 means the player has no stats for this team. Seven blank cells keep the
            ' row aligned with the seven game-stat headers.
            If sPN > 0 Then
                glWebSR.Write("<td " & fClassName("highr4") & ">" & Format(glPTStatsB(sPN).Data(3, 0, 0)) & "</td>")
                glWebSR.Write("<td " & fClassName("highr4") & ">" & Format(glPTStatsB(sPN).Data(4, 0, 0)) & "</td>")
                glWebSR.Write("<td " & fClassName("highr4") & ">" & Format(glPTStatsB(sPN).Data(9, 0, 0)) & "</td>")
                glWebSR.Write("<td " & fClassName("highr4") & ">" & Format(glPTStatsB(sPN).Data(11, 0, 0)) & "</td>")
                glWebSR.Write("<td " & fClassName("highr4") & ">" & Format(glPTStatsB(sPN).Data(15, 0, 0), "#.000") & "</td>")
                glWebSR.Write("<td " & fClassName("highr4") & ">" & Format(glPTStatsB(sPN).Data(16, 0, 0), "#.000") & "</td>")
                glWebSR.Write("<td " & fClassName("highr4") & ">" & Format(glPTStatsB(sPN).Data(17, 0, 0), "#.000") & "</td>")
            Else
                ' These blank cells carry no class, unlike the filled stat cells.
                glWebSR.Write("<TD>&nbsp;</TD><TD>&nbsp;</TD><TD>&nbsp;</TD><TD>&nbsp;</TD><TD>&nbsp;</TD><TD>&nbsp;</TD><TD>&nbsp;</TD>")
            End If
            glWebSR.Write("</tr>")

        Next
        glWebSR.Write("</tbody>")
        glWebSR.Write("</table>")

    End Sub
    ''' <summary>
    ''' Lists team sT's pitchers sorted by name, using the same gather and bubble-sort steps as the
    ''' batting roster. Each row shows ratings, real-life stats and this team's game stats.
    ''' </summary>
    Public Sub Web_Pitch_Roster(ByVal sT As Integer)
        Dim t(0) As Integer, m As Integer, bt As Integer, bt2 As Integer, blnSwap As Boolean, sSW As Integer
        For bt = 1 To glPitchersDB.Count - 1
            ' Every pitcher whose Team is sT is included, with no further filter.
            If glPitchersDB(bt).Team = sT Then
                m = m + 1
                ReDim Preserve t(m)
                t(m) = bt
            End If
        Next

        Do
            blnSwap = True
            For bt = 1 To m - 1
                If Trim(glPitchersDB(t(bt)).sName) & Trim(glPitchersDB(t(bt)).cName) > Trim(glPitchersDB(t(bt + 1)).sName) & Trim(glPitchersDB(t(bt + 1)).cName) Then
                    sSW = t(bt)
                    t(bt) = t(bt + 1)
                    t(bt + 1) = sSW
                    blnSwap = False
                End If
            Next
        Loop Until blnSwap = True

        Dim BS() As String

        glWebSR.Write("<table " & fClassName("hot_new") & " width=""98%"" border=""0"" cellspacing=""0"">")
        glWebSR.Write("<thead>")
        glWebSR.Write("</thead>")
        glWebSR.Write("<tbody>")

        ' Header: 21 labels plus Name. The first seven (Age through WP) are centred. GS through
        ' WHIP appear twice, for real-life and game stats.
        BS = Split("Age*Thr*ST*RL*BF*Hold*WP*GS*GR*IP*ERA*W-L*S*WHIP*GS*GR*IP*ERA*W-L*S*WHIP", "*")

        glWebSR.Write("<tr class=""boxhead"">")
        glWebSR.Write("<td " & fClassName("highl15") & " ><strong>Name</strong></td>")
        For bt = 0 To UBound(BS)
            If bt < 7 Then
                glWebSR.Write("<td " & fClassName("highc4") & "><strong>" & BS(bt) & "</strong></td>")
            Else
                glWebSR.Write("<td " & fClassName("highr4") & "><strong>" & BS(bt) & "</strong></td>")
            End If
        Next
        glWebSR.Write("</tr>")

        Dim tB As c_PitchersDB, sPN As Integer, sName As String, sLink As String
        For bt = 1 To m
            tB = glPitchersDB(t(bt))
            If (bt Mod 2) = 1 Then
                glWebSR.Write("<tr>")
            Else
                glWebSR.Write("<tr " & fClassName("rowhigh") & ">")
            End If
            sLink = fGetPlayerLink(tB.UID, 2, False)

            sName = Trim(tB.cName) & " " & Trim(tB.sName)
            If sLink = "" Then
                glWebSR.Write("<td " & fClassName("highl15") & " >" & sName & "</td>")
            Else
                glWebSR.Write("<td " & fClassName("highl15") & " ><A href=" & vbCr & sLink & vbCr & ">" & sName & "</td>")
            End If
            glWebSR.Write("<td " & fClassName("highc4") & ">" & Format(tB.Age) & "</TD>")
            ' A switch pitcher shows "B" whatever his Throws value; otherwise 1 shows "R" and
            ' anything else "L".
            If tB.Throws = 1 Then sName = "R" Else sName = "L"
            If tB.Switch = True Then sName = "B"
            glWebSR.Write("<td " & fClassName("highc4") & ">" & sName & "</TD>")
            sName = ""
            ' The starter cell stays blank when Start is 0. Otherwise it reads "S" and the rating,
            ' plus the bonus when there is one, for example "S7 2". The relief cell below follows
            ' the same rule with "R".
            If tB.Start > 0 Then
                sName = "S" & Format(tB.Start)
                If tB.StartBonus > 0 Then sName = sName & " " & Format(tB.StartBonus)
            End If
            glWebSR.Write("<td " & fClassName("highc4") & ">" & sName & "</TD>")
            sName = ""
            If tB.Relief > 0 Then
                sName = "R" & Format(tB.Relief)
                If tB.ReliefBonus > 0 Then sName = sName & " " & Format(tB.ReliefBonus)
            End If
            glWebSR.Write("<td " & fClassName("highc4") & ">" & sName & "</TD>")
            If tB.BF = 0 Then
                glWebSR.Write("<td " & fClassName("highc4") & "></TD>")
            Else
                glWebSR.Write("<td " & fClassName("highc4") & ">" & Format(tB.BF) & "</TD>")
            End If
            glWebSR.Write("<td " & fClassName("highc4") & ">" & Format(tB.Hold) & "</TD>")
            glWebSR.Write("<td " & fClassName("highc4") & ">" & Format(tB.wp) & "</TD>")

            glWebSR.Write("<td " & fClassName("highr4") & "><I>" & Format(tB.Stats.Real_T(4)) & "</I></TD>")
            ' GR is Real_T(3) minus Real_T(4), so 30 and 12 give 18.
            glWebSR.Write("<td " & fClassName("highr4") & "><I>" & Format(tB.Stats.Real_T(3) - tB.Stats.Real_T(4)) & "</I></TD>")
            ' IP divides Real_T(8) by 3 and truncates, so 200 prints 66. The game-stat IP cell
            ' applies the same rule to Data(11).
            glWebSR.Write("<td " & fClassName("highr4") & "><I>" & Format(Int(tB.Stats.Real_T(8) / 3)) & "</I></TD>")
            glWebSR.Write("<td " & fClassName("highr4") & "><I>" & Format(tB.Stats.Real_T(24), "0.00") & "</I></TD>")
            glWebSR.Write("<td " & fClassName("highr4") & "><I>" & Format(tB.Stats.Real_T(1)) & "-" & Format(tB.Stats.Real_T(2)) & "</I></TD>")
            glWebSR.Write("<td " & fClassName("highr4") & "><I>" & Format(tB.Stats.Real_T(7)) & "</I></TD>")
            glWebSR.Write("<td " & fClassName("highr4") & "><I>" & Format(tB.Stats.Real_T(25), "0.00") & "</I></TD>")

            sPN = 0
            ' TeamPT and TeamPS slots 0-5 do for pitching what TeamBT and TeamBS do for batting,
            ' giving the glPTStatsP row for this team.
            For bt2 = 0 To 5
                If glUIDDB(tB.UID).TeamPT(bt2) = sT Then
                    sPN = glUIDDB(tB.UID).TeamPS(bt2)               'This Player's Statistics
                    Exit For
                End If
            Next
            If sPN > 0 Then
                glWebSR.Write("<td " & fClassName("highr4") & ">" & Format(glPTStatsP(sPN).Data(6, 0, 0)) & "</I></TD>")     'GS
                ' Game-stat GR is Data(5) minus Data(6), matching the real-life GR column.
                glWebSR.Write("<td " & fClassName("highr4") & ">" & Format(glPTStatsP(sPN).Data(5, 0, 0) - glPTStatsP(sPN).Data(6, 0, 0)) & "</I></TD>")     'GR
                glWebSR.Write("<td " & fClassName("highr4") & ">" & Format(Int(glPTStatsP(sPN).Data(11, 0, 0) / 3)) & "</I></TD>")     'IP
                glWebSR.Write("<td " & fClassName("highr4") & ">" & Format(glPTStatsP(sPN).Data(22, 0, 0), "0.00") & "</I></TD>")     'ERA
                glWebSR.Write("<td " & fClassName("highr4") & ">" & Format(glPTStatsP(sPN).Data(3, 0, 0)) & "-" & Format(glPTStatsP(sPN).Data(4, 0, 0)) & "</I></TD>")     'W-L
                glWebSR.Write("<td " & fClassName("highr4") & ">" & Format(glPTStatsP(sPN).Data(10, 0, 0)) & "</I></TD>")     'Sv
                glWebSR.Write("<td " & fClassName("highr4") & ">" & Format(glPTStatsP(sPN).Data(23, 0, 0), "0.00") & "</I></TD>")     'Whip
            Else
                glWebSR.Write("<TD>&nbsp;</TD><TD>&nbsp;</TD><TD>&nbsp;</TD><TD>&nbsp;</TD><TD>&nbsp;</TD><TD>&nbsp;</TD><TD>&nbsp;</TD>")
            End If

            glWebSR.Write("</tr>")
        Next
        glWebSR.Write("</tbody>")
        glWebSR.Write("</table>")

    End Sub
    ''' <summary>
    ''' Lists fielding ratings for every batter on team sT, pitchers included, sorted by name. Each
    ''' row has one cell per position, from P to RF.
    ''' </summary>
    Public Sub Web_Field_Roster(ByVal sT As Integer)
        Dim t(0) As Integer, m As Integer, bt As Integer, blnSwap As Boolean, sSW As Integer
        For bt = 1 To glBattersDB.Count - 1
            ' Unlike Web_Bat_Roster, this filter does not exclude pitchers, so players whose
            ' batter record has Pitcher set also appear here.
            If glBattersDB(bt).Team = sT Then
                m = m + 1
                ReDim Preserve t(m)
                t(m) = bt
            End If
        Next

        Do
            blnSwap = True
            For bt = 1 To m - 1
                If Trim(glBattersDB(t(bt)).sName) & Trim(glBattersDB(t(bt)).cName) > Trim(glBattersDB(t(bt + 1)).sName) & Trim(glBattersDB(t(bt + 1)).cName) Then
                    sSW = t(bt)
                    t(bt) = t(bt + 1)
                    t(bt + 1) = sSW
                    blnSwap = False
                End If
            Next
        Loop Until blnSwap = True

        Dim BS() As String

        glWebSR.Write("<table " & fClassName("hot_new") & " width=""98%"" border=""0"" cellspacing=""0"">")
        glWebSR.Write("<thead>")
        glWebSR.Write("</thead>")
        glWebSR.Write("<tbody>")

        ' Nine labels in position order 1 to 9, matching the dt loop that fills the cells.
        BS = Split("P*C*1B*2B*3B*SS*LF*CF*RF", "*")

        glWebSR.Write("<tr class=""boxhead"">")
        glWebSR.Write("<td " & fClassName("highl15") & " ><strong>Name</strong></td>")
        For bt = 0 To UBound(BS)
            glWebSR.Write("<td " & fClassName("highc8") & "><strong>" & BS(bt) & "</strong></td>")
        Next
        glWebSR.Write("</tr>")

        Dim tB As c_BattersDB, sName As String, mD As String, sLink As String, dt As Integer
        For bt = 1 To m
            tB = glBattersDB(t(bt))
            If (bt Mod 2) = 1 Then
                glWebSR.Write("<tr>")
            Else
                glWebSR.Write("<tr " & fClassName("rowhigh") & ">")
            End If

            sLink = fGetPlayerLink(tB.UID, 1, False)
            sName = Trim(tB.cName) & " " & Trim(tB.sName)
            If sLink = "" Then
                glWebSR.Write("<td " & fClassName("highl15") & " >" & sName & "</td>")
            Else
                glWebSR.Write("<td " & fClassName("highl15") & " ><A href=" & vbCr & sLink & vbCr & ">" & sName & "</td>")
            End If
            ' A position cell stays empty when the Def rating is 0, which keeps every row at nine
            ' cells.
            For dt = 1 To 9
                mD = ""
                If tB.Fielding(dt).Def > 0 Then
                    Select Case dt
                        ' For P, 1B, 2B, 3B and SS the cell reads Def, a hyphen, then FError, for
                        ' example "4-12".
                        Case 1, 3 To 6
                            mD = Format(tB.Fielding(dt).Def, "") & "-" & Format(tB.Fielding(dt).FError, "")
                        ' For C, LF, CF and RF the cell adds an arm rating from fGetArmString in
                        ' parentheses, for example Def 3 gives "3(" plus the arm text and ")" plus
                        ' FError.
                        Case 2, 7, 8, 9
                            mD = Format(tB.Fielding(dt).Def) & "(" & Format(fGetArmString(tB.Fielding(dt).Arm), "") & ")" & Format(tB.Fielding(dt).FError, "")
                    End Select
                    ' The bracketed number is RealF_T(1, dt) for this position, added only when
                    ' the player is rated there.
                    mD = mD & "[" & Format(tB.Stats.RealF_T(1, dt)) & "]"
                End If
                glWebSR.Write("<td " & fClassName("highc8") & ">" & mD & "</TD>")
            Next
            glWebSR.Write("</tr>")
        Next
        glWebSR.Write("</tbody>")
        glWebSR.Write("</table>")

    End Sub
End Module
