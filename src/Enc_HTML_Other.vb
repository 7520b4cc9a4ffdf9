''' <summary>
''' Writes the encyclopedia's single-game highlight lists and hitting-streak list as HTML report
''' pages. Each driver (batting, pitching, team, fielding) walks a fixed range of sort codes and
''' checks glEncyclopedia.Highlights for that code, in column 1 for the regular season or column 2
''' for playoffs. For each enabled code it builds a fresh glEncFilter, fills the shared sort and
''' highlight collections with a Get routine, then calls the matching Show routine. Every Show
''' routine opens its page with OpenEncHTML, which sets the shared glWebFS and glWebSR, writes rows
''' with a heading row repeated every 40 entries, and ends with CloseEncHTML. Every write between
''' those two calls goes through glWebSR, so one page must be closed before the next is opened.
''' </summary>
Module Enc_HTML_Other

    ''' <summary>
    ''' Builds the target folder from the league name and writes the page header into a new file.
    ''' The league folder gets "_playoffs" appended in playoff mode. Example: Encname " My League ",
    ''' Playoff on, sFileD "Reports", sFile "streaks" gives glUserPath &amp; "ENCHTML\my
    ''' league_playoffs\reports\streaks.htm". Unless bYeBye is True, it also opens the stattable box
    ''' and a table up to &lt;tbody&gt;. CloseEncHTML later closes those in reverse order.
    ''' </summary>
    Public Sub OpenEncHTML(ByVal sFileD As String, ByVal sFile As String, ByVal sTitle As String, Optional ByVal bYeBye As Boolean = False)
        Dim sLeg As String
        Dim sPath As String

        ' Trimming and lowercasing makes the league folder name the same however Encname is spaced
        ' or cased, so all pages of one league land together.
        sLeg = LCase(Trim((m_Def_Globals.glData.Encname)))
        ' Playoff pages go to a separate folder, so they never overwrite the regular-season pages
        ' of the same name.
        If glEncyclopedia.Playoff Then
            sLeg &= "_playoffs"
        End If

        'check the sub folder first
        CheckENCHTML(sLeg)

        ' Only the subfolder name is lowercased; sFile keeps its case in the file name.
        sPath = glUserPath & "ENCHTML\" & sLeg & "\" & LCase(sFileD) & "\"
        ' An empty subfolder name puts the page directly in the league folder, replacing the path
        ' built just above.
        If sFileD = "" Then
            sPath = glUserPath & "ENCHTML\" & sLeg & "\"
        End If

        ' Runs on every page opened and is given the league folder, not the report subfolder.
        SaveEncAssets(glUserPath & "ENCHTML\" & sLeg)

        ' The writer created next wraps glWebFS, so this call has to leave glWebFS open on the
        ' target .htm file.
        OpenWebFile(glWebFS, sPath & sFile & ".htm")

        ' glWebSR is the one writer all heading and row routines in this module use. It stays open
        ' until CloseEncHTML releases it.
        glWebSR = New System.IO.StreamWriter(glWebFS)

        LoadEncHTMLHeader(False)

        ' Two boxes are opened here, wrapper and franchiseheaderrow, but only one Div_Footer_Box
        ' call follows in this routine. CloseEncHTML issues another one after the table.
        Column_Header_Box("wrapper", "", glWebSR)

        Column_Header_Box("franchiseheaderrow", "", glWebSR)

        AddEncHTMLHeader(sTitle)

        Div_Footer_Box(glWebSR)

        ' With bYeBye True the page gets only the header, and no table is opened.
        If bYeBye = False Then
            Column_Header_Box("stattable", "", glWebSR)

            glWebSR.Write("<table padding=5px " & fClassName("hot_new") & " width=""100%"" border=""0"" cellspacing=""2"">" & vbCr)

            ' The thead is left empty. Column headings are written instead as "boxhead" rows
            ' inside tbody, so they can repeat every 40 entries.
            glWebSR.Write("<thead>" & vbCr)

            glWebSR.Write("</thead>" & vbCr)

            glWebSR.Write("<tbody>" & vbCr)

        End If

    End Sub

    ''' <summary>
    ''' Ends a page opened by OpenEncHTML. It closes tbody and table, then the stattable box, then
    ''' lets Web_Close_PBP write the page ending. Finally it closes the writer and the file.
    ''' </summary>
    Public Sub CloseEncHTML()

        glWebSR.Write("</tbody>" & vbCr)
        glWebSR.Write("</table>" & vbCr)

        Div_Footer_Box(glWebSR)

        Web_Close_PBP(glWebSR)

        ' Closing the StreamWriter flushes its buffered text to the file, so the writer is closed
        ' before the underlying stream.
        glWebSR.Close()
        glWebFS.Close()

        ' Clearing both globals stops a later write from reaching a closed stream. The next
        ' OpenEncHTML call creates fresh ones.
        glWebSR = Nothing
        glWebFS = Nothing

    End Sub


    ''' <summary>
    ''' Writes the heading row for the streaks page. The split yields 14 entries: index 0 is blank
    ''' for the rank column and index 11 is blank for the empty cell between RBI and Start. Widths
    ''' are shares of 56 units formatted with one decimal. For example, Player is 7.5/56*100 =
    ''' 13.39, written as "13.4%". Team, Start and End are 5 units ("8.9%"), and the other columns
    ''' are 2.5 units ("4.5%").
    ''' </summary>
    Public Sub AddHTMLStreaksTitle()
        Dim sTitle() As String
        Dim x As Integer
        Dim y As Integer

        glWebSR.Write("<tr " & fClassName("boxhead") & ">")

        ' The number and order of these headings must match the 14 cells each row gets in
        ' ShowEncHTMLHighlightsStreaks.
        sTitle = Split("*Streak*  Player*Team*AB*R*H*2B*3B*HR*RBI**Start*End", "*")

        y = UBound(sTitle)
        For x = 0 To y
            Select Case x
                Case 2

                    glWebSR.Write( _
                                "<td align=left width=""" & Format(7.5 / 56 * 100, "###.0") & "%"">" &
                                "<strong>" & sTitle(x) & "</strong></td>" & vbCr)

                Case 3
                    glWebSR.Write(
                                "<td align=left width=""" & Format(5 / 56 * 100, "###.0") & "%"">" &
                                "<strong>" & sTitle(x) & "</strong></td>" & vbCr)
                Case 1
                    glWebSR.Write(
                                "<td align=center width=""" & Format(2.5 / 56 * 100, "###.0") & "%"">" &
                                "<strong>" & sTitle(x) & "</strong></td>" & vbCr)

                ' Start and End are left-aligned like Team, because they hold dates rather than
                ' counts.
                Case 12, 13
                    glWebSR.Write(
                                "<td align=left width=""" & Format(5 / 56 * 100, "###.0") & "%"">" &
                                "<strong>" & sTitle(x) & "</strong></td>" & vbCr)

                ' Counting columns and the blank rank and spacer columns are right-aligned to
                ' match the right-aligned cells of the data rows.
                Case Else
                    glWebSR.Write(
                                "<td align=right width=""" & Format(2.5 / 56 * 100, "###.0") & "%"">" &
                                "<strong>" & sTitle(x) & "</strong></td>" & vbCr)
            End Select

        Next

        glWebSR.Write("</tr>")

    End Sub

    ''' <summary>
    ''' Produces one batting highlight page per enabled code among 1 to 5 and code 10. Each page
    ''' uses filter position 1, GetEncHighlights1 and ShowEncHTMLHighlights1, which names the file
    ''' "highlights_bat_" plus the code.
    ''' </summary>
    Public Sub EncHTMLBatHighlights()
        Dim x As Integer
        Dim iP As Integer

        ' iP selects which column of Highlights to check: 1 for the regular season, 2 for
        ' playoffs.
        For x = 1 To 5
            iP = 1
            If glEncyclopedia.Playoff Then
                iP = 2
            End If

            If glEncyclopedia.Highlights(x, iP) Then

                ' A new filter object per report means nothing set for the previous code carries
                ' over.
                glEncFilter = New c_EncFilter

                glEncFilter.Sort = x

                glEncFilter.Pos = 1

                ' ShowEncHTMLHighlights1 reads glEncStatsSort and glEncHighlights. The Get call
                ' therefore has to run first, for the filter just set.
                GetEncHighlights1()

                ShowEncHTMLHighlights1()
            End If
        Next

        iP = 1
        If glEncyclopedia.Playoff Then
            iP = 2
        End If

        ' Code 10 sits outside the 1 to 5 range, so it gets its own check with the same steps as
        ' the loop.
        If glEncyclopedia.Highlights(10, iP) Then
            glEncFilter = New c_EncFilter

            glEncFilter.Sort = 10

            glEncFilter.Pos = 1

            GetEncHighlights1()

            ShowEncHTMLHighlights1()
        End If

    End Sub

    ''' <summary>
    ''' Produces pitching highlight pages for codes 21 to 23 and 25, all with filter position 5.
    ''' ShowEncHTMLHighlights5 can list several pitchers under one entry. Files are named
    ''' "highlights_pitch_" plus the code.
    ''' </summary>
    Public Sub EncHTMLPitchHighlights()
        Dim x As Integer
        Dim iP As Integer

        For x = 21 To 23
            iP = 1
            If glEncyclopedia.Playoff Then
                iP = 2
            End If

            If glEncyclopedia.Highlights(x, iP) Then

                glEncFilter = New c_EncFilter

                glEncFilter.Sort = x

                glEncFilter.Pos = 5

                GetEncHighlights1()

                ShowEncHTMLHighlights5()
            End If
        Next

        iP = 1
        If glEncyclopedia.Playoff Then
            iP = 2
        End If

        ' Code 25 is outside the loop's 21 to 23 range, so it is checked on its own, using the
        ' same playoff column choice.
        If glEncyclopedia.Highlights(25, iP) Then
            glEncFilter = New c_EncFilter

            glEncFilter = New c_EncFilter

            glEncFilter.Sort = 25

            glEncFilter.Pos = 5

            GetEncHighlights1()

            ShowEncHTMLHighlights5()
        End If

    End Sub


    ''' <summary>
    ''' Produces team highlight pages for codes 51 to 65 with filter position 4. Unlike the other
    ''' drivers, it fills the data with GetEncHighlights2. ShowEncHTMLHighlights4 then writes one
    ''' two-row box score per game.
    ''' </summary>
    Public Sub EncHTMLTeamHighlights()
        Dim x As Integer
        Dim iP As Integer

        For x = 51 To 65
            iP = 1
            If glEncyclopedia.Playoff Then
                iP = 2
            End If

            If glEncyclopedia.Highlights(x, iP) Then

                glEncFilter = New c_EncFilter

                glEncFilter.Sort = x

                glEncFilter.Pos = 4

                GetEncHighlights2()

                ShowEncHTMLHighlights4()
            End If
        Next
    End Sub

    ''' <summary>
    ''' Produces fielding highlight pages for codes 31 to 36. The code picks both the filter
    ''' position and the page layout. Code 31 lists several fielders per game (position 6), codes 32
    ''' to 34 show PO/A/E/DP (position 2), and codes 35 and 36 show SB/CS/PB (position 3). All three
    ''' layouts name their file "highlights_field_" plus the code, so each code gets its own file.
    ''' </summary>
    Public Sub EncHTMLFieldHighlights()
        Dim x As Integer
        Dim iP As Integer

        For x = 31 To 36
            iP = 1
            If glEncyclopedia.Playoff Then
                iP = 2
            End If

            If glEncyclopedia.Highlights(x, iP) Then

                glEncFilter = New c_EncFilter

                glEncFilter.Sort = x


                ' Pos is set before GetEncHighlights1 runs, so the data is gathered for the same
                ' layout the Show routine expects.
                Select Case x
                    Case 31
                        glEncFilter.Pos = 6
                        GetEncHighlights1()
                        ShowEncHTMLHighlights6()
                    Case 32 To 34
                        glEncFilter.Pos = 2
                        GetEncHighlights1()
                        ShowEncHTMLHighlights2()
                    Case 35 To 36
                        glEncFilter.Pos = 3
                        GetEncHighlights1()
                        ShowEncHTMLHighlights3()
                End Select


            End If
        Next

    End Sub


    ''' <summary>
    ''' Writes the heading row for the PO/A/E/DP fielding page. The split gives 10 entries, matching
    ''' the 10 cells per row in ShowEncHTMLHighlights2. Widths are shares of 44 units. Player, For
    ''' and Against get 5 units (5/44*100 = 11.36, "11.4%"). The date and result get 10/3 units
    ''' ("7.6%"). The rank and stat columns get 5/3 units ("3.8%").
    ''' </summary>
    Public Sub AddHTMLHighlightsTitle2()
        Dim sTitle() As String
        Dim x As Integer
        Dim y As Integer

        glWebSR.Write("<tr " & fClassName("boxhead") & ">")

        sTitle = Split("*Player*PO*A*E*DP*For*Against*on*Result", "*")

        y = UBound(sTitle)
        For x = 0 To y
            Select Case x
                Case 1, 6, 7
                    glWebSR.Write( _
                                "<td align=left width=""" & Format(5 / 44 * 100, "###.0") & "%"">" &
                                "<strong>" & sTitle(x) & "</strong></td>" & vbCr)
                Case 8, 9
                    glWebSR.Write(
                                "<td align=left width=""" & Format(10 / 3 / 44 * 100, "###.0") & "%"">" &
                                "<strong>" & sTitle(x) & "</strong></td>" & vbCr)
                Case Else
                    glWebSR.Write(
                                "<td align=center width=""" & Format(5 / 3 / 44 * 100, "###.0") & "%"">" &
                                "<strong>" & sTitle(x) & "</strong></td>" & vbCr)
            End Select
        Next

        glWebSR.Write("</tr>")

    End Sub

    ''' <summary>
    ''' Writes the heading row for the team page. The split of "**Team**R*H*E*On" gives 8 entries
    ''' with blanks at 0, 1 and 3. Those blanks sit over the rank, the StatsNew(0).Data(0) value and
    ''' the extra-innings count written by ShowEncHTMLHighlights4.
    ''' </summary>
    Public Sub AddHTMLHighlightsTitle4()
        Dim sTitle() As String
        Dim x As Integer
        Dim y As Integer

        glWebSR.Write("<tr " & fClassName("boxhead") & ">")

        sTitle = Split("**Team**R*H*E*On", "*")

        y = UBound(sTitle)
        For x = 0 To y
            Select Case x
                Case 2
                    glWebSR.Write( _
                                "<td align=left width=""" & Format(5 / 44 * 100, "###.0") & "%"">" &
                                "<strong>" & sTitle(x) & "</strong></td>" & vbCr)
                ' Index 7 is the "On" date column, the only other left-aligned column besides
                ' Team.
                Case 7
                    glWebSR.Write(
                                "<td align=left width=""" & Format(10 / 3 / 44 * 100, "###.0") & "%"">" &
                                "<strong>" & sTitle(x) & "</strong></td>" & vbCr)
                Case Else
                    glWebSR.Write(
                                "<td align=center width=""" & Format(5 / 3 / 44 * 100, "###.0") & "%"">" &
                                "<strong>" & sTitle(x) & "</strong></td>" & vbCr)

            End Select

        Next

        glWebSR.Write("</tr>")

    End Sub

    ''' <summary>
    ''' Writes the team highlight page. Each entry is a two-row line score of the game, one row per
    ''' team slot 0 and 1, giving runs, hits and errors from the game record. Only the first row
    ''' carries the rank, the highlight value, the extra-inning count and the date. The second row
    ''' carries the "borderbottom" class, which sets each pair apart from the next.
    ''' </summary>
    Public Sub ShowEncHTMLHighlights4()
        Dim x As Integer
        Dim y As Integer
        Dim z As c_EncHighlights
        Dim sLine As String
        Dim g As c_EncGame
        Dim pteam As Integer

        OpenEncHTML("Reports", "highlights_team_" & glEncFilter.Sort, m_Def_Globals.glData.Encname & fGetRP() & " " & GetHighlightxml(glEncFilter.Sort, False))

        ' x is both the index into glEncStatsSort and the printed rank, running from 1 to Count -
        ' 1.
        y = glEncStatsSort.Count - 1
        For x = 1 To y
            z = glEncHighlights(glEncStatsSort(x))

            ' A heading row is written before entries 1, 41, 81 and so on, since x Mod 40 = 1
            ' exactly at those values (for example 41 Mod 40 = 1).
            If x Mod 40 = 1 Then
                AddHTMLHighlightsTitle4()
            End If

            ' pteam indexes the game's two-element Teams, Runs, Hits and Errors arrays, so the
            ' rows follow the game's own team order, not the highlighted team's.
            For pteam = 0 To 1
                If pteam = 0 Then
                    glWebSR.Write("<tr>")
                Else
                    glWebSR.Write("<tr " & fClassName("borderbottom") & ">")
                End If

                If pteam = 0 Then
                    glWebSR.Write("<td align=right>" & x & ". </td>" & vbCr)
                    glWebSR.Write("<td align=center>" & " " & z.StatsNew(0).Data(0) & "</td>" & vbCr)
                Else
                    glWebSR.Write("<td align=right></td>" & vbCr)
                    glWebSR.Write("<td align=center></td>" & vbCr)
                End If

                sLine = ""


                ' The team matching z.GameTeam, the side the highlight belongs to, is shown in
                ' bold.
                If z.GameTeam = glEncGames(z.GID).Teams(pteam) Then
                    glWebSR.Write("<td align=left>" & "<strong> " & glEncTeams(glEncGames(z.GID).Teams(pteam)).Name & "</strong></td>" & vbCr)
                Else
                    glWebSR.Write("<td align=left>" & " " & glEncTeams(glEncGames(z.GID).Teams(pteam)).Name & "</td>" & vbCr)
                End If
                ' Extra innings are noted only on the first row. For example, Inns = 11 writes "
                ' (11)", while a 9-inning game leaves the cell empty.
                If glEncGames(z.GID).Inns > 9 And pteam = 0 Then
                    glWebSR.Write("<td align=center>" & " (" & glEncGames(z.GID).Inns & ")</td>" & vbCr)
                Else
                    glWebSR.Write("<td align=center></td>" & vbCr)
                End If

                glWebSR.Write("<td align=center>" & glEncGames(z.GID).Runs(pteam) & "</td>" & vbCr)
                glWebSR.Write("<td align=center>" & glEncGames(z.GID).Hits(pteam) & "</td>" & vbCr)
                glWebSR.Write("<td align=center>" & glEncGames(z.GID).Errors(pteam) & "</td>" & vbCr)
                g = glEncGames(z.GID)
                If pteam = 0 Then
                    ' The date is written as month/day/year from the game's separate fields,
                    ' without padding, for example "7/4/1976".
                    glWebSR.Write("<td align=left>" & " " & g.Month & "/" & g.Day & "/" & g.Year & "</td>" & vbCr)
                Else
                    glWebSR.Write("<td align=center></td>" & vbCr)
                End If

                g = Nothing

                glWebSR.Write("</tr>")
            Next

            z = Nothing
        Next

        CloseEncHTML()

    End Sub

    ''' <summary>
    ''' Writes the heading row for the multi-fielder page. The split gives 6 entries for rank,
    ''' fielders, For, Against, date and result. The Fielders column gets 25/3 of 44 units (18.94,
    ''' "18.9%") because it can hold up to three names.
    ''' </summary>
    Public Sub AddHTMLHighlightsTitle6()
        Dim sTitle() As String
        Dim x As Integer
        Dim y As Integer

        glWebSR.Write("<tr " & fClassName("boxhead") & ">")

        sTitle = Split("*Fielders*For*Against*on*Result", "*")

        y = UBound(sTitle)
        For x = 0 To y
            Select Case x
                Case 1
                    glWebSR.Write( _
                                "<td align=left width=""" & Format(25 / 3 / 44 * 100, "###.0") & "%"">" &
                                "<strong>" & sTitle(x) & "</strong></td>" & vbCr)

                Case 2, 3
                    glWebSR.Write(
                                "<td align=left width=""" & Format(5 / 44 * 100, "###.0") & "%"">" &
                                "<strong>" & sTitle(x) & "</strong></td>" & vbCr)
                Case 4, 5
                    glWebSR.Write(
                                "<td align=left width=""" & Format(10 / 3 / 44 * 100, "###.0") & "%"">" &
                                "<strong>" & sTitle(x) & "</strong></td>" & vbCr)
                Case Else
                    glWebSR.Write(
                                "<td align=center width=""" & Format(5 / 3 / 44 * 100, "###.0") & "%"">" &
                                "<strong>" & sTitle(x) & "</strong></td>" & vbCr)
            End Select

        Next

        glWebSR.Write("</tr>")

    End Sub

    ''' <summary>
    ''' Writes the fielding page for code 31, where one highlight can credit up to three fielders.
    ''' The fielders are read from z.Text instead of z.UID. The text must split on ":" into at least
    ''' four pieces, and pieces 1 to 3 must parse as numbers; piece 0 is ignored. Each row then
    ''' gives the names, the two teams, the date and the result.
    ''' </summary>
    Public Sub ShowEncHTMLHighlights6()
        Dim x As Integer
        Dim y As Integer
        Dim z As c_EncHighlights

        Dim sNames() As String
        Dim sPlayer As String
        Dim x2 As Integer
        Dim lFound As Boolean
        Dim x3 As Integer
        Dim g As c_EncGame

        OpenEncHTML("Reports", "highlights_field_" & glEncFilter.Sort, m_Def_Globals.glData.Encname & fGetRP() & " " & GetHighlightxml(glEncFilter.Sort, False))

        y = glEncStatsSort.Count - 1
        For x = 1 To y
            z = glEncHighlights(glEncStatsSort(x))

            If x Mod 40 = 1 Then
                AddHTMLHighlightsTitle6()
            End If

            sNames = Split(z.Text, ":")

            sPlayer = ""
            ' A piece is dropped if it repeats an earlier piece or is not positive. For example,
            ' ":12:12:40" gives two names: player 12, then " - ", then player 40. "0" pieces add
            ' nothing.
            For x2 = 1 To 3
                lFound = True
                For x3 = 1 To x2 - 1
                    If sNames(x3) = sNames(x2) Then
                        lFound = False
                        Exit For
                    End If
                Next
                If lFound And CDbl(sNames(x2)) > 0 Then
                    If sPlayer <> "" Then
                        sPlayer &= " - "
                    End If
                    ' Names here are cName followed by sName, unlike the single-player pages,
                    ' which write "sName, cName".
                    sPlayer &= glEncUID(CInt(sNames(x2))).cName & " " & glEncUID(CInt(sNames(x2))).sName
                End If
            Next

            glWebSR.Write("<tr " & fClassName("borderbottom") & ">")
            glWebSR.Write("<td align=right>" & x & ". </td>" & vbCr)
            glWebSR.Write("<td align=left>" & " " & sPlayer & "</td>" & vbCr)

            ' The team matching GameTeam goes in the For column and the other team in Against. If
            ' GameTeam matches neither team, neither cell is written.
            If z.GameTeam = glEncGames(z.GID).Teams(0) Then
                glWebSR.Write("<td align=left>" & " " & glEncTeams(glEncGames(z.GID).Teams(0)).Name & "</td>" & vbCr)
                glWebSR.Write("<td align=left>" & " " & glEncTeams(glEncGames(z.GID).Teams(1)).Name & "</td>" & vbCr)
            ElseIf z.GameTeam = glEncGames(z.GID).Teams(1) Then
                glWebSR.Write("<td align=left>" & " " & glEncTeams(glEncGames(z.GID).Teams(1)).Name & "</td>" & vbCr)
                glWebSR.Write("<td align=left>" & " " & glEncTeams(glEncGames(z.GID).Teams(0)).Name & "</td>" & vbCr)
            End If

            g = glEncGames(z.GID)

            glWebSR.Write("<td align=left>" & " " & g.Month & "/" & g.Day & "/" & g.Year & "</td>" & vbCr)

            ' g.Winner is 0 or 1, and 1 - g.Winner picks the other team, so the highlighted team's
            ' score is always written first. Example: Winner = 1, Runs(1) = 5, Runs(0) = 3,
            ' GameTeam = Teams(0) gives " L 3-5". If GameTeam were Teams(1), it would give "W
            ' 5-3".
            If glEncHighlights(glEncStatsSort(x)).GameTeam = g.Teams(g.Winner) Then
                glWebSR.Write("<td align=left>" & "W " & g.Runs(g.Winner) & "-" & g.Runs(1 - g.Winner) & "</td>" & vbCr)
            Else
                glWebSR.Write("<td align=left>" & " L " & g.Runs(1 - g.Winner) & "-" & g.Runs(g.Winner) & "</td>" & vbCr)
            End If
            g = Nothing

            glWebSR.Write("</tr>")

            z = Nothing
        Next

        CloseEncHTML()

    End Sub

    ''' <summary>
    ''' Writes the heading row for the SB/CS/PB fielding page. The split gives 9 entries, matching
    ''' the 9 cells per row in ShowEncHTMLHighlights3. The widths use the same 44-unit scale as the
    ''' other highlight headings.
    ''' </summary>
    Public Sub AddHTMLHighlightsTitle3()
        Dim sTitle() As String
        Dim x As Integer
        Dim y As Integer

        glWebSR.Write("<tr " & fClassName("boxhead") & ">")

        sTitle = Split("*Player*SB*CS*PB*For*Against*on*Result", "*")

        y = UBound(sTitle)
        For x = 0 To y
            Select Case x
                Case 1, 5, 6
                    glWebSR.Write( _
                                "<td align=left width=""" & Format(5 / 44 * 100, "###.0") & "%"">" &
                                "<strong>" & sTitle(x) & "</strong></td>" & vbCr)
                Case 7, 8
                    glWebSR.Write(
                                "<td align=left width=""" & Format(10 / 3 / 44 * 100, "###.0") & "%"">" &
                                "<strong>" & sTitle(x) & "</strong></td>" & vbCr)
                Case Else
                    glWebSR.Write(
                                "<td align=center width=""" & Format(5 / 3 / 44 * 100, "###.0") & "%"">" &
                                "<strong>" & sTitle(x) & "</strong></td>" & vbCr)

            End Select


        Next

        glWebSR.Write("</tr>")

    End Sub

    ''' <summary>
    ''' Writes the SB/CS/PB fielding page, one row per entry. Each row has the rank, the player as
    ''' "sName, cName", stats 1 to 3 from StatsNew(0), the two teams, the date and the result.
    ''' </summary>
    Public Sub ShowEncHTMLHighlights3()
        Dim x As Integer
        Dim y As Integer
        Dim z As c_EncHighlights
        Dim sPlayer As String
        Dim x2 As Integer
        Dim p As Integer
        Dim sT As String
        Dim g As c_EncGame


        OpenEncHTML("Reports", "highlights_field_" & glEncFilter.Sort, m_Def_Globals.glData.Encname & fGetRP() & " " & GetHighlightxml(glEncFilter.Sort, False))

        y = glEncStatsSort.Count - 1
        For x = 1 To y
            z = glEncHighlights(glEncStatsSort(x))

            If x Mod 40 = 1 Then
                AddHTMLHighlightsTitle3()
            End If

            p = x - glEncData.StatStart
            sPlayer = " " & Trim$(glEncUID(z.UID).sName)
            sPlayer = sPlayer & ", " & glEncUID(z.UID).cName

            glWebSR.Write("<tr " & fClassName("borderbottom") & ">")
            glWebSR.Write("<td align=right>" & x & ". </td>" & vbCr)
            glWebSR.Write("<td align=left>" & " " & sPlayer & "</td>" & vbCr)
            ' Data(0) is skipped; only entries 1 to 3 fill the SB, CS and PB columns.
            For x2 = 1 To 3
                sT = Format$(z.StatsNew(0).Data(x2), "")
                ' HighStat is the 1-based stat column the entry ranked on, and that cell is shown
                ' in bold.
                If x2 = z.HighStat Then
                    glWebSR.Write("<td align=center>" & "<strong>" & sT & "</strong></td>" & vbCr)
                Else
                    glWebSR.Write("<td align=center>" & sT & "</td>" & vbCr)
                End If
            Next

            If z.GameTeam = glEncGames(z.GID).Teams(0) Then
                glWebSR.Write("<td align=left>" & " " & glEncTeams(glEncGames(z.GID).Teams(0)).Name & "</td>" & vbCr)
                glWebSR.Write("<td align=left>" & " " & glEncTeams(glEncGames(z.GID).Teams(1)).Name & "</td>" & vbCr)
            ElseIf z.GameTeam = glEncGames(z.GID).Teams(1) Then
                glWebSR.Write("<td align=left>" & " " & glEncTeams(glEncGames(z.GID).Teams(1)).Name & "</td>" & vbCr)
                glWebSR.Write("<td align=left>" & " " & glEncTeams(glEncGames(z.GID).Teams(0)).Name & "</td>" & vbCr)
            End If

            g = glEncGames(z.GID)

            glWebSR.Write("<td align=left>" & " " & g.Month & "/" & g.Day & "/" & g.Year & "</td>" & vbCr)

            If glEncHighlights(glEncStatsSort(x)).GameTeam = g.Teams(g.Winner) Then
                glWebSR.Write("<td align=left>" & "W " & g.Runs(g.Winner) & "-" & g.Runs(1 - g.Winner) & "</td>" & vbCr)
            Else
                glWebSR.Write("<td align=left>" & " L " & g.Runs(1 - g.Winner) & "-" & g.Runs(g.Winner) & "</td>" & vbCr)
            End If
            g = Nothing

            glWebSR.Write("</tr>")

            z = Nothing
        Next

        CloseEncHTML()

    End Sub

    ''' <summary>
    ''' Writes the PO/A/E/DP fielding page. It follows the same layout as ShowEncHTMLHighlights3,
    ''' but with four stats taken from StatsNew(0).Data(1) to Data(4).
    ''' </summary>
    Public Sub ShowEncHTMLHighlights2()
        Dim x As Integer
        Dim y As Integer
        Dim z As c_EncHighlights
        Dim sPlayer As String
        Dim x2 As Integer
        Dim sT As String

        OpenEncHTML("Reports", "highlights_field_" & glEncFilter.Sort, m_Def_Globals.glData.Encname & fGetRP() & " " & GetHighlightxml(glEncFilter.Sort, False))

        y = glEncStatsSort.Count - 1
        For x = 1 To y
            z = glEncHighlights(glEncStatsSort(x))

            If x Mod 40 = 1 Then
                AddHTMLHighlightsTitle2()
            End If

            sPlayer = " " & Trim$(glEncUID(z.UID).sName)
            sPlayer = sPlayer & ", " & glEncUID(z.UID).cName

            glWebSR.Write("<tr " & fClassName("borderbottom") & ">")
            glWebSR.Write("<td align=right>" & x & ". </td>" & vbCr)
            glWebSR.Write("<td align=left>" & " " & sPlayer & "</td>" & vbCr)
            ' HighStat again picks which of the four stat cells is bold, so its value must be 1 to
            ' 4 for any cell to be highlighted.
            For x2 = 1 To 4
                sT = Format$(z.StatsNew(0).Data(x2), "")
                If x2 = z.HighStat Then
                    glWebSR.Write("<td align=center>" & "<strong>" & sT & "</strong></td>" & vbCr)
                Else
                    glWebSR.Write("<td align=center>" & sT & "</td>" & vbCr)
                End If
            Next

            If z.GameTeam = glEncGames(z.GID).Teams(0) Then
                glWebSR.Write("<td align=left>" & " " & glEncTeams(glEncGames(z.GID).Teams(0)).Name & "</td>" & vbCr)
                glWebSR.Write("<td align=left>" & " " & glEncTeams(glEncGames(z.GID).Teams(1)).Name & "</td>" & vbCr)
            ElseIf z.GameTeam = glEncGames(z.GID).Teams(1) Then
                glWebSR.Write("<td align=left>" & " " & glEncTeams(glEncGames(z.GID).Teams(1)).Name & "</td>" & vbCr)
                glWebSR.Write("<td align=left>" & " " & glEncTeams(glEncGames(z.GID).Teams(0)).Name & "</td>" & vbCr)
            End If

            Dim g As c_EncGame = glEncGames(z.GID)

            glWebSR.Write("<td align=left>" & " " & g.Month & "/" & g.Day & "/" & g.Year & "</td>" & vbCr)

            If glEncHighlights(glEncStatsSort(x)).GameTeam = g.Teams(g.Winner) Then
                glWebSR.Write("<td align=left>" & "W " & g.Runs(g.Winner) & "-" & g.Runs(1 - g.Winner) & "</td>" & vbCr)
            Else
                glWebSR.Write("<td align=left>" & " L " & g.Runs(1 - g.Winner) & "-" & g.Runs(g.Winner) & "</td>" & vbCr)
            End If
            g = Nothing

            glWebSR.Write("</tr>")

            z = Nothing
        Next

        CloseEncHTML()

    End Sub

    ''' <summary>
    ''' Writes the batting heading row. The trailing "*" gives a blank 14th heading, so the count
    ''' matches the 14 cells ShowEncHTMLHighlights1 always writes. For codes 6 and 10 the same
    ''' position is titled "Note", because only those codes fill that cell with z.Text. That column
    ''' is 25/3 of 44 units wide ("18.9%").
    ''' </summary>
    Public Sub AddHTMLHighlightsTitle1()
        Dim sTitle() As String
        Dim x As Integer
        Dim y As Integer

        glWebSR.Write("<tr " & fClassName("boxhead") & ">")

        sTitle = Split("*Player*AB*R*H*2B*3B*HR*RBI*For*Against*on*Result*", "*")
        Select Case glEncFilter.Sort
            Case 6, 10
                sTitle = Split("*Player*AB*R*H*2B*3B*HR*RBI*For*Against*on*Result*Note", "*")
        End Select

        y = UBound(sTitle)
        For x = 0 To y
            Select Case x
                Case 1, 9, 10
                    glWebSR.Write( _
                                "<td align=left width=""" & Format(5 / 44 * 100, "###.0") & "%"">" &
                                "<strong>" & sTitle(x) & "</strong></td>" & vbCr)
                Case 13
                    glWebSR.Write( _
                                "<td align=left width=""" & Format(25 / 3 / 44 * 100, "###.0") & "%"">" &
                                "<strong>" & sTitle(x) & "</strong></td>" & vbCr)
                Case 11, 12
                    glWebSR.Write(
                                "<td align=left width=""" & Format(10 / 3 / 44 * 100, "###.0") & "%"">" &
                                "<strong>" & sTitle(x) & "</strong></td>" & vbCr)
                Case Else
                    glWebSR.Write(
                                "<td align=center width=""" & Format(5 / 3 / 44 * 100, "###.0") & "%"">" &
                                "<strong>" & sTitle(x) & "</strong></td>" & vbCr)
            End Select
        Next

        glWebSR.Write("</tr>")

    End Sub

    ''' <summary>
    ''' Writes the pitching heading row. Its 14 entries match the 14 cells of a pitcher row in
    ''' ShowEncHTMLHighlights5. The last heading reads "Note" only for code 23 and is blank
    ''' otherwise. ShowEncHTMLHighlights5 writes that cell on every first row either way, so the
    ''' column count stays the same.
    ''' </summary>
    Public Sub AddHTMLHighlightsTitle5()
        Dim sTitle() As String
        Dim x As Integer
        Dim y As Integer

        glWebSR.Write("<tr " & fClassName("boxhead") & ">")

        sTitle = Split("*Player*IP*H*R*ER*BB*SO*HR*For*Against*on*Result*", "*")

        If glEncFilter.Sort = 23 Then
            sTitle = Split("*Player*IP*H*R*ER*BB*SO*HR*For*Against*on*Result*Note", "*")
        End If

        y = UBound(sTitle)
        For x = 0 To y
            Select Case x
                Case 1, 9, 10
                    glWebSR.Write( _
                                "<td align=left width=""" & Format(5 / 44 * 100, "###.0") & "%"">" &
                                "<strong>" & sTitle(x) & "</strong></td>" & vbCr)
                Case 13
                    glWebSR.Write( _
                                "<td align=left width=""" & Format(25 / 3 / 44 * 100, "###.0") & "%"">" &
                                "<strong>" & sTitle(x) & "</strong></td>" & vbCr)
                Case 11, 12
                    glWebSR.Write( _
                                "<td align=left width=""" & Format(10 / 3 / 44 * 100, "###.0") & "%"">" &
                                "<strong>" & sTitle(x) & "</strong></td>" & vbCr)
                Case Else
                    glWebSR.Write(
                                "<td align=center width=""" & Format(5 / 3 / 44 * 100, "###.0") & "%"">" &
                                "<strong>" & sTitle(x) & "</strong></td>" & vbCr)
            End Select
        Next

        glWebSR.Write("</tr>")

    End Sub


    ''' <summary>
    ''' Writes the batting highlight page, one row per entry. Each row has the rank, the player,
    ''' seven batting stats (StatsNew(0).Data(1) to Data(7), with the HighStat column bold), the two
    ''' teams, the date and the result. The last cell holds z.Text only for codes 6 and 10 and is
    ''' written blank for other codes, which keeps each row at 14 cells.
    ''' </summary>
    Public Sub ShowEncHTMLHighlights1()
        Dim x As Integer
        Dim y As Integer
        Dim z As c_EncHighlights
        Dim sPlayer As String
        Dim x2 As Integer
        Dim sT As String

        OpenEncHTML("Reports", "highlights_bat_" & glEncFilter.Sort, m_Def_Globals.glData.Encname & fGetRP() & " " & GetHighlightxml(glEncFilter.Sort, False))

        y = glEncStatsSort.Count - 1
        For x = 1 To y
            z = glEncHighlights(glEncStatsSort(x))

            If x Mod 40 = 1 Then
                AddHTMLHighlightsTitle1()
            End If

            sPlayer = " " & Trim$(glEncUID(z.UID).sName)
            sPlayer = sPlayer & ", " & glEncUID(z.UID).cName

            glWebSR.Write("<tr " & fClassName("borderbottom") & ">")
            glWebSR.Write("<td align=right>" & x & ". </td>" & vbCr)
            glWebSR.Write("<td align=left>" & " " & sPlayer & "</td>" & vbCr)
            For x2 = 1 To 7
                sT = Format$(z.StatsNew(0).Data(x2), "")
                If x2 = z.HighStat Then
                    glWebSR.Write("<td align=center>" & "<strong>" & sT & "</strong></td>" & vbCr)
                Else
                    glWebSR.Write("<td align=center>" & sT & "</td>" & vbCr)
                End If
            Next

            If z.GameTeam = glEncGames(z.GID).Teams(0) Then
                glWebSR.Write("<td align=left>" & " " & glEncTeams(glEncGames(z.GID).Teams(0)).Name & "</td>" & vbCr)
                glWebSR.Write("<td align=left>" & " " & glEncTeams(glEncGames(z.GID).Teams(1)).Name & "</td>" & vbCr)
            ElseIf z.GameTeam = glEncGames(z.GID).Teams(1) Then
                glWebSR.Write("<td align=left>" & " " & glEncTeams(glEncGames(z.GID).Teams(1)).Name & "</td>" & vbCr)
                glWebSR.Write("<td align=left>" & " " & glEncTeams(glEncGames(z.GID).Teams(0)).Name & "</td>" & vbCr)
            End If

            Dim g As c_EncGame = glEncGames(z.GID)

            glWebSR.Write("<td align=left>" & " " & g.Month & "/" & g.Day & "/" & g.Year & "</td>" & vbCr)

            If glEncHighlights(glEncStatsSort(x)).GameTeam = g.Teams(g.Winner) Then
                glWebSR.Write("<td align=left>" & "W " & g.Runs(g.Winner) & "-" & g.Runs(1 - g.Winner) & "</td>" & vbCr)
            Else
                glWebSR.Write("<td align=left>" & " L " & g.Runs(1 - g.Winner) & "-" & g.Runs(g.Winner) & "</td>" & vbCr)
            End If
            g = Nothing

            ' The codes here must stay in step with the ones in AddHTMLHighlightsTitle1, so that
            ' the Note heading appears only over filled cells.
            Select Case glEncFilter.Sort
                Case 6, 10
                    glWebSR.Write("<td align=left>" & " " & z.Text & "</td>" & vbCr)
                Case Else
                    glWebSR.Write("<td align=left></td>" & vbCr)
            End Select

            glWebSR.Write("</tr>")

            z = Nothing
        Next

        CloseEncHTML()

    End Sub

    ''' <summary>
    ''' Writes the pitching highlight page. One entry can cover several pitchers, one per StatsNew
    ''' element, and each element's Data(0) is that pitcher's UID. The first row of an entry carries
    ''' the rank, the teams, the date, the result and z.Text. Later rows leave those five cells
    ''' blank, so every row stays at 14 cells.
    ''' </summary>
    Public Sub ShowEncHTMLHighlights5()
        Dim x As Integer
        Dim y As Integer
        Dim z As c_EncHighlights
        Dim sPlayer As String
        Dim x2 As Integer
        Dim y2 As Integer
        Dim x3 As Integer
        Dim sT As String

        OpenEncHTML("Reports", "highlights_pitch_" & glEncFilter.Sort, m_Def_Globals.glData.Encname & fGetRP() & " " & GetHighlightxml(glEncFilter.Sort, False))

        y = glEncStatsSort.Count - 1
        For x = 1 To y
            z = glEncHighlights(glEncStatsSort(x))

            If x Mod 40 = 1 Then
                AddHTMLHighlightsTitle5()
            End If
            y2 = z.StatsNew.Count - 1
            For x2 = 0 To y2
                ' Only the entry's last row gets the "borderbottom" class, so the pitchers of one
                ' entry are drawn as one block.
                If x2 = z.StatsNew.Count - 1 Then
                    glWebSR.Write("<tr " & fClassName("borderbottom") & ">")
                Else
                    glWebSR.Write("<tr>")
                End If
                If x2 = 0 Then
                    glWebSR.Write("<td align=right>" & x & ". </td>" & vbCr)
                Else
                    glWebSR.Write("<td align=right></td>" & vbCr)
                End If

                sPlayer = " " & Trim$(glEncUID(CInt(z.StatsNew(x2).Data(0))).sName)
                sPlayer = sPlayer & ", " & glEncUID(CInt(z.StatsNew(x2).Data(0))).cName

                glWebSR.Write("<td align=left>" & " " & sPlayer & "</td>" & vbCr)

                For x3 = 1 To 7
                    sT = Format$(z.StatsNew(x2).Data(x3), "")
                    ' Innings pitched are stored as outs and shown as full innings plus thirds.
                    ' Int floors the division, so 20 outs gives 6 full innings and 2 thirds,
                    ' written "6.2". 18 outs gives "6" with no decimal part.
                    If x3 = 1 Then
                        Dim iFull As Integer
                        Dim iPart As Integer

                        iFull = Int(z.StatsNew(x2).Data(x3) / 3)
                        iPart = z.StatsNew(x2).Data(x3) - iFull * 3

                        sT = Format$(iFull, "")

                        If iPart > 0 Then
                            sT &= "." & Format$(iPart, "")
                        End If

                    End If

                    If x3 = z.HighStat Then
                        glWebSR.Write("<td align=center>" & "<strong>" & sT & "</strong></td>" & vbCr)
                    Else
                        glWebSR.Write("<td align=center>" & sT & "</td>" & vbCr)
                    End If
                Next


                ' Teams, date, result and note are written only on the first row, since they
                ' describe the game and not the individual pitcher.
                If x2 = 0 Then
                    If z.GameTeam = glEncGames(z.GID).Teams(0) Then
                        glWebSR.Write("<td align=left>" & " " & glEncTeams(glEncGames(z.GID).Teams(0)).Name & "</td>" & vbCr)
                        glWebSR.Write("<td align=left>" & " " & glEncTeams(glEncGames(z.GID).Teams(1)).Name & "</td>" & vbCr)
                    ElseIf z.GameTeam = glEncGames(z.GID).Teams(1) Then
                        glWebSR.Write("<td align=left>" & " " & glEncTeams(glEncGames(z.GID).Teams(1)).Name & "</td>" & vbCr)
                        glWebSR.Write("<td align=left>" & " " & glEncTeams(glEncGames(z.GID).Teams(0)).Name & "</td>" & vbCr)
                    End If

                    Dim g As c_EncGame = glEncGames(z.GID)

                    glWebSR.Write("<td align=left>" & " " & g.Month & "/" & g.Day & "/" & g.Year & "</td>" & vbCr)

                    If glEncHighlights(glEncStatsSort(x)).GameTeam = g.Teams(g.Winner) Then
                        glWebSR.Write("<td align=left>" & "W " & g.Runs(g.Winner) & "-" & g.Runs(1 - g.Winner) & "</td>" & vbCr)
                    Else
                        glWebSR.Write("<td align=left>" & " L " & g.Runs(1 - g.Winner) & "-" & g.Runs(g.Winner) & "</td>" & vbCr)
                    End If
                    g = Nothing


                    glWebSR.Write("<td align=left>" & " " & z.Text & "</td>" & vbCr)
                Else

                    ' These five empty cells take the place of the For, Against, on, Result and
                    ' Note cells written on the first row.
                    glWebSR.Write("<td align=left></td>" & vbCr)
                    glWebSR.Write("<td align=left></td>" & vbCr)
                    glWebSR.Write("<td align=left></td>" & vbCr)
                    glWebSR.Write("<td align=left></td>" & vbCr)
                    glWebSR.Write("<td align=left></td>" & vbCr)

                End If

                glWebSR.Write("</tr>")
            Next

            z = Nothing
        Next

        CloseEncHTML()

    End Sub

    ''' <summary>
    ''' Builds and writes the hitting-streak page. It sets its own filter (sort 8, position 7) and
    ''' fills glEncHitStreaks with GetEncHitStreak before opening streaks.htm. Rows are indexed
    ''' through glEncStatsSort, but the loop's upper bound comes from glEncHitStreaks.Count - 1, so
    ''' both collections must line up.
    ''' </summary>
    Public Sub ShowEncHTMLHighlightsStreaks()
        Dim x As Integer
        Dim y As Integer
        Dim z As c_EncHitStreak
        Dim sPlayer As String
        Dim sTeam As String
        Dim x2 As Integer

        glEncFilter = New c_EncFilter

        glEncFilter.Sort = 8

        glEncFilter.Pos = 7

        GetEncHitStreak()

        OpenEncHTML("Reports", "streaks", m_Def_Globals.glData.Encname & fGetRP() & " " & GetHighlightxml(glEncFilter.Sort, False))

        y = glEncHitStreaks.Count - 1
        For x = 1 To y
            z = glEncHitStreaks(glEncStatsSort(x))

            If x Mod 40 = 1 Then
                AddHTMLStreaksTitle()
            End If

            sPlayer = "  " & Trim$(glEncUID(z.UID).sName)
            sPlayer = sPlayer & ", " & glEncUID(z.UID).cName

            glWebSR.Write("<tr " & fClassName("borderbottom") & ">")
            glWebSR.Write("<td align=right>" & x & ". </td>" & vbCr)

            ' The streak length comes from z.HighStat and fills the "Streak" column.
            glWebSR.Write("<td align=center>" & " " & z.HighStat & "</td>" & vbCr)

            glWebSR.Write("<td align=left>" & " " & sPlayer & "</td>" & vbCr)
            sTeam = ""
            ' A streak can span up to four team slots. Slots with a positive team number are
            ' joined with "/" using each team's sName, for example "ABC/XYZ" for a streak split
            ' across two teams.
            For x2 = 0 To 3
                If z.Team(x2) > 0 Then
                    If sTeam <> "" Then
                        sTeam &= "/"
                    End If
                    sTeam &= glEncTeams(z.Team(x2)).sName
                End If
            Next x2

            glWebSR.Write("<td align=left>" & " " & sTeam & "</td>" & vbCr)

            ' Data(1) to Data(7) fill the AB through RBI columns and are right-aligned to match
            ' their headings.
            For x2 = 1 To 7
                Dim sT As String

                sT = Format$(z.StatsNew(0).Data(x2), "")

                glWebSR.Write("<td align=right>" & " " & sT & "</td>" & vbCr)

            Next

            ' This empty cell sits under the blank heading at index 11, between RBI and Start.
            glWebSR.Write("<td></td>" & vbCr)

            ' Index 1 of the Month, Day and Year arrays holds the streak's first date and index 2
            ' its last.
            glWebSR.Write("<td align=left>" & " " & z.Month(1) & "/" & z.Day(1) & "/" & z.Year(1) & "</td>" & vbCr)

            glWebSR.Write("<td align=left>" & " " & z.Month(2) & "/" & z.Day(2) & "/" & z.Year(2) & "</td>" & vbCr)

            glWebSR.Write("</tr>")

            z = Nothing
        Next

        CloseEncHTML()

    End Sub


End Module
