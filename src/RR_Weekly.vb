''' <summary>
''' Writes a weekly newspaper-style HTML report of a replay baseball season through the shared
''' writer glWebSR. CreateWeekly drives the run in a fixed order. SetWeeklyStandings splits results
''' into before-week, in-week and through-week standings. SaveAssets and LoadWeekly prepare the page
''' and its masthead, and SetHighlightsW ranks the week's highlights. The Show_ routines then fill a
''' stat sidebar, a main column and a standings column. Module fields such as mWeek, mGIW, mAssetD
''' and the ranked highlight list carry state between these steps. Each Box_Header or Column_Header
''' opens a div that a later Div_Footer closes, and stat routines that widen glWeek.Dates restore
''' them afterwards.
''' </summary>
Module RR_Weekly
    ''' <summary>
    ''' Full path of the HTML file being written. CreateWeekly builds it from mFileD and either the
    ''' week number or the week's end date.
    ''' </summary>
    Private mWebF As String
    ''' <summary>
    ''' Folder that receives copied pictures, logos and boxscore pages. The page refers to these
    ''' files as "assets/&lt;name&gt;", so each name copied here must match the src or href built
    ''' next to it.
    ''' </summary>
    Private mAssetD As String
    ''' <summary>
    ''' Reports folder for the current year under the user path; mAssetD is its assets subfolder.
    ''' </summary>
    Private mFileD As String

    ''' <summary>
    ''' Week number passed to CreateWeekly. It picks the Triple Crown categories through mWeek Mod 3
    ''' and is part of every boxscore file name. It also sets the issue label, where 0 gives
    ''' "Special Issue".
    ''' </summary>
    Private mWeek As Integer

    ''' <summary>
    ''' Longest streak found by SetStreaks. Slot 0 is the player's index into glUIDDB, 1 the
    ''' schedule index where the streak began, and 2 where it ended (set only for a streak that
    ''' ended). Slot 3 is its length in games and slots 4 to 7 hold up to four team ids.
    ''' </summary>
    Private mBestStreak(7) As Integer
    ''' <summary>
    ''' Per-player streak state for SetStreaks, one row per glUIDDB entry. Column 1 is the schedule
    ''' index of the streak's first game, 3 its current length, and 4 to 7 the distinct teams seen
    ''' during it. Column 2 is only ever cleared.
    ''' </summary>
    Private mStreaks(,) As Integer

    ''' <summary>
    ''' Highlights that qualify for this week, filled by SetHighlightsW. Slot 0 is an empty
    ''' placeholder, so real entries run from 1 to mNoHigh, in line with the 1-based mHighSort.
    ''' </summary>
    Private mHigh As New System.Collections.ObjectModel.Collection(Of c_HighlightsDB)
    ''' <summary>
    ''' Indexes into mHigh in ascending rank (DayNumber) order, so mHighSort(1) is the top highlight
    ''' used for the headline.
    ''' </summary>
    Private mHighSort() As Integer
    ''' <summary>
    ''' Count of qualifying highlights. When it is 0 there is no headline and no Individual
    ''' Highlights box.
    ''' </summary>
    Private mNoHigh As Integer

    ''' <summary>
    ''' In the regular season, games played this week divided by the number of teams; in the
    ''' playoffs, a fixed 3 or 4. Four times this value is the minimum Data(25) a hitter needs for
    ''' the weekly batting lists.
    ''' </summary>
    Private mGIW As Single

    ''' <summary>
    ''' Roster status changes found by SetTrans, one column per change. Row 1 is the team, 2 the
    ''' player UID, 3 the new INJ value, 4 the day and 5 the month. Row 6 is the batter's Real_S(2),
    ''' and rows 7 and 8 the matching pitcher record's Real_S(8) and Real_S(3) when there is one.
    ''' </summary>
    Private mTrans(,) As Integer
    ''' <summary>
    ''' Number of change columns in use in mTrans, counted from 1.
    ''' </summary>
    Private mNoTrans As Integer

    ''' <summary>
    ''' Trades paired from mTrans rows by SetTrans. Row 1 is the player UID, rows 2 and 3 the two
    ''' teams in display order, row 4 the day and row 5 the month.
    ''' </summary>
    Private mTrades(,) As Integer
    Private mNoTrades As Integer
    ''' <summary>
    ''' Builds the whole report for one week; bCustom names the file after the week's end date
    ''' instead of the week number. Standings and mGIW are computed first, then the output file and
    ''' masthead are written, then the highlights are ranked. The headline test and every section
    ''' below read what those steps leave behind.
    ''' </summary>
    Public Sub CreateWeekly(ByVal Week As Integer, Optional ByVal bCustom As Boolean = False)
        mWeek = Week
        ' Fills glTempStandings and mGIW. Show_TOW, ShowDiv_Web, Show_BatStat, Show_PitchStat and
        ' the hitter lists all read them.
        SetWeeklyStandings()

        ' Fresh report settings before any stats query. Later routines switch glRep.Weekly and
        ' glRep.Sort on this object, or replace it with a new one.
        glRep = New c_Rep
        CheckHTML()

        ' Output goes under HTML\<year>\reports in the user path; Trim strips any padding around
        ' glYear before it becomes a folder name.
        mFileD = glUserPath & "HTML\" & Trim(glYear) & "\reports\"
        mAssetD = glUserPath & "HTML\" & Trim(glYear) & "\reports\assets\"

        ' The static images and stylesheet are copied into the assets folder before any page that
        ' refers to them is written.
        SaveAssets(mAssetD)

        If bCustom = True Then
            ' A custom range is named from the end month and end day in glWeek.Dates; month 6, day
            ' 14 gives rr-6-14.html.
            mWebF = mFileD & "rr-" & Format(glWeek.Dates(0, 1), "") & "-" & Format(glWeek.Dates(1, 1), "") & ".html"
        Else
            ' A numbered week is named from the number alone; week 7 gives rr-7.html.
            mWebF = mFileD & "rr-" & Format(Week, "") & ".html"
        End If
        ' Opened before any write and paired with WebClose at the end. Every section below writes
        ' through glWebSR.
        WebOpen(mWebF)

        ' Writes the masthead template, with issue, date and cover price filled in by ParseWeekly.
        ' Both flags are False, so this is the weekly form.
        LoadWeekly(False, False)


        ' Must run before the headline test below, which reads mNoHigh and mHighSort.
        SetHighlightsW()

        Dim mDaily As Integer

        Dim bOverride As Boolean

        ' A top highlight with a rank below 5 (types 22, 31, 6 and 10 in SetHighlightsW) becomes
        ' the page headline. bOverride then replaces the main column title with Show_Headline and
        ' keeps that entry out of the Individual Highlights box.
        If mNoHigh > 0 Then
            If mHigh(mHighSort(1)).DayNumber < 5 Then
                Week_HeadLine()
                bOverride = True
            End If
        End If

        ' Wrapper div for the three columns, closed by the second of the two Div_Footer calls just
        ' before SetFooter.
        glWebSR.Write("<div id=" & Chr(34) & "colwrapper" & Chr(34) & ">")

        ' Left column; the Div_Footer written just before the main column starts closes it.
        Column_Header("sidebar", "The Stat Column")


        Box_Header("Who's Hot")
        ' Show_HotHitters closes this box itself and then opens an "and Who's Not" box, which the
        ' next Div_Footer closes.
        Show_HotHitters()
        Div_Footer()

        Box_Header("Current Hitting Streaks")
        ' SetStreaks writes its table and its season-best note into the box that is open.
        SetStreaks()
        Div_Footer()

        ' The box appears only when something remains after the headline: two or more entries, or
        ' one entry that did not become the headline.
        If mNoHigh > 1 Or (mNoHigh = 1 And bOverride = False) Then
            Box_Header("Individual Highlights")

            ' Walks the ranked order, so the box lists highlights from the best rank down.
            For mDaily = 1 To mNoHigh
                ' The top entry is left out when its rank is below 5, as it already appears as the
                ' headline.
                If mDaily = 1 And mHigh(mHighSort(1)).DayNumber < 5 Then

                Else
                    ' Show_Highlights opens an untitled box and closes only the boxscore div
                    ' inside it; the next Div_Footer closes that box.
                    Show_Highlights(mHighSort(mDaily))
                    Div_Footer()
                End If

            Next
            ' Closes the Individual Highlights box.
            Div_Footer()
        End If

        ' Triple Crown leaders appear only in the regular season, and the category rotates with
        ' mWeek Mod 3. Week 1 shows batting average and ERA, week 2 home runs and strikeouts, week
        ' 3 RBI and wins, and week 4 starts over. Show_BatStat and Show_PitchStat use the same
        ' rotation to pick their sort column.
        If glMiscDB.Playoff = False Then
            Select Case mWeek Mod 3
                Case 1
                    Box_Header("Triple Crown Watch - Batting Avg")
                Case 2
                    Box_Header("Triple Crown Watch - Home Runs")
                Case 0
                    Box_Header("Triple Crown Watch - Runs Batted In")
            End Select
            Show_BatStat()
            Div_Footer()

            Select Case mWeek Mod 3
                Case 1
                    Box_Header("Triple Crown Watch - Earned Run Average")
                Case 2
                    Box_Header("Triple Crown Watch - Strikeouts")
                Case 0
                    Box_Header("Triple Crown Watch - Wins")
            End Select
            Show_PitchStat()
            Div_Footer()
        End If
        ' Closes the left column.
        Div_Footer()

        ' Without a headline, the main column gets its standing title. With one, Column_Header
        ' opens only the column div because the title is empty, and Show_Headline fills an
        ' untitled box.
        If bOverride = False Then
            Column_Header("maincontent", "This Week in Replay Baseball")
        Else
            Column_Header("maincontent", "")
            Show_Headline()
            ' Closes the untitled box that Show_Headline opened.
            Div_Footer()
        End If


        Box_Header("Player of the Week")
        ' Show_POW returns before writing when no hitter qualifies, which leaves this box with
        ' only its title.
        Show_POW()
        Div_Footer()

        Box_Header("Game of the Week")
        ' Show_GOW writes nothing when no game this week has a fan rating above 0.
        Show_GOW()
        Div_Footer()

        If glMiscDB.Playoff = False Then
            ' Team of the Week is built from the in-week standings and is skipped in the playoffs.
            Box_Header("Team of the Week")
            Show_TOW()
            Div_Footer()
        End If

        Box_Header("Key Play of the Week")
        ' Show_PlayOW writes nothing when no game this week has a BestPlay score above 0.
        Show_PlayOW()
        Div_Footer()

        ' Show_Other_News opens and closes its own box, and only when the history file has lines
        ' for this week. The Div_Footer after it closes the main column.
        Show_Other_News()
        Div_Footer()

        ' Third column: series results from the playoff table in the postseason, division
        ' standings otherwise.
        If glMiscDB.Playoff = True Then
            Column_Header("sidebar", "Games")
            ShowPlayoffStandings()
        Else
            Column_Header("sidebar", "Standings")
            Show_Standings()
        End If

        If glMiscDB.Playoff = False Then
            ' Trades and key roster moves are appended to the standings column in the regular
            ' season only.
            SetTrans()
        End If

        ' Closes the right-hand column; the next Div_Footer closes the column wrapper.
        Div_Footer()

        Div_Footer()


        ' SetFooter closes one more div than this routine opened, then opens the footer div.
        SetFooter()

        WebClose()

    End Sub

    ''' <summary>
    ''' Writes one box for each playoff round that has a series under way. After GetPlayoffGames,
    ''' each of rows 1 to 31 of glData.PlayoffGames holds a round number (column 1), two team ids
    ''' (columns 2 and 3) and their win counts (columns 4 and 5), as ShowRound reads them. sLink
    ''' turns team names into links.
    ''' </summary>
    Public Sub ShowPlayoffStandings(Optional ByVal sLink As Boolean = False)
        Dim mClass As c_PlayoffD

        Dim i As Integer
        Dim mRnd As Integer

        GetPlayoffGames()

        ' A row counts only when both teams are set and at least one game has been played.
        ' ShowRound runs each time the round number differs from the last counted row, starting
        ' from 0, so the rounds must be grouped in the table: rounds 1, 1, 2, 2 give two boxes.
        For i = 1 To 31
            If glData.PlayoffGames(i, 2) > 0 And glData.PlayoffGames(i, 3) > 0 Then
                If (glData.PlayoffGames(i, 4) + glData.PlayoffGames(i, 5)) > 0 Then
                    If glData.PlayoffGames(i, 1) <> mRnd Then
                        mRnd = glData.PlayoffGames(i, 1)
                        ShowRound(mRnd, sLink)
                    End If
                End If
            End If
        Next

    End Sub
    ''' <summary>
    ''' Writes the box for round sR: each row of that round with both teams set, the leading team
    ''' first, then the series score. Unlike ShowPlayoffStandings it does not require a game to have
    ''' been played, so a 0-0 series in a round that has started is listed too.
    ''' </summary>
    Public Sub ShowRound(ByVal sR As Integer, ByVal sLink As Boolean)
        Dim mT As Integer
        Dim mTName As String

        Dim i As Integer

        Dim mS1 As Integer
        Dim mS2 As Integer
        Dim w1 As Integer
        Dim w2 As Integer
        Dim mFile As String

        ' glPlayoff.Round supplies the box title for the round.
        mTName = Trim(glPlayoff.Round(sR))
        Box_Header(mTName)

        ' The header row holds three empty cells that fix the column classes; the content is in
        ' the body rows.
        glWebSR.Write("<table " & fClassName("hot") & " width=" & Chr(34) & "100%" & Chr(34) & " border=" & Chr(34) & "0" & Chr(34) & " cellspacing=" & Chr(34) & "0" & Chr(34) & ">")
        glWebSR.Write("<thead>")

        glWebSR.Write("<tr>")
        glWebSR.Write("<th scope=" & Chr(34) & "col" & Chr(34) & fClassName("pol") & "></th>")
        glWebSR.Write("<th scope=" & Chr(34) & "col" & Chr(34) & fClassName("pol") & "></th>")

        glWebSR.Write("<th scope=" & Chr(34) & "col" & Chr(34) & fClassName("por") & "></th>")
        glWebSR.Write("</tr>")

        glWebSR.Write("</thead>")

        glWebSR.Write("<tbody>")
        For i = 1 To 31
            If glData.PlayoffGames(i, 1) = sR Then
                If glData.PlayoffGames(i, 2) > 0 And glData.PlayoffGames(i, 3) > 0 Then
                    w1 = glData.PlayoffGames(i, 2)
                    w2 = glData.PlayoffGames(i, 3)
                    mS1 = glData.PlayoffGames(i, 4)
                    mS2 = glData.PlayoffGames(i, 5)
                    ' Puts the team with more wins first. Row teams 5 and 9 with wins 2 and 3
                    ' print team 9, then team 5, then 3-2; on a tie the team in column 2 stays
                    ' first.
                    If glData.PlayoffGames(i, 5) > glData.PlayoffGames(i, 4) Then
                        w2 = glData.PlayoffGames(i, 2)
                        w1 = glData.PlayoffGames(i, 3)
                        mS2 = glData.PlayoffGames(i, 4)
                        mS1 = glData.PlayoffGames(i, 5)
                    End If

                    glWebSR.Write("<tr>")
                    mTName = fGetNameT(w1)
                    mFile = ""
                    ' fGetTeamFile can return an empty name, and the plain team name is written
                    ' instead of a link in that case.
                    If sLink = True Then mFile = fGetTeamFile(w1, True)
                    If mFile <> "" Then
                        glWebSR.Write("<td " & fClassName("pol") & "><a href=" & Chr(34) & mFile & Chr(34) & ">" & mTName & "</a></td>")
                    Else
                        glWebSR.Write("<td " & fClassName("pol") & ">" & mTName & "</td>")
                    End If

                    mTName = fGetNameT(w2)

                    mFile = ""
                    If sLink = True Then mFile = fGetTeamFile(w2, True)
                    If mFile <> "" Then
                        glWebSR.Write("<td " & fClassName("pol") & "><a href=" & Chr(34) & mFile & Chr(34) & ">" & mTName & "</a></td>")
                    Else
                        glWebSR.Write("<td " & fClassName("pol") & ">" & mTName & "</td>")
                    End If

                    ' Series score, leader first, e.g. 3-2.
                    glWebSR.Write("<td " & fClassName("polr") & ">" & Format(mS1, "") & "-" & Format(mS2, "") & "</td>")
                    glWebSR.Write("</tr>")
                End If
            End If
        Next

        glWebSR.Write("</tbody>")

        glWebSR.Write("</table>")
        Div_Footer()

    End Sub

    ''' <summary>
    ''' Writes every division, grouped by conference in index order; index 0 of glConfDB and glDivDB
    ''' is skipped. sLink selects the full standings with team links. The weekly report passes
    ''' nothing, so it reads glTempStandings.
    ''' </summary>
    Public Sub Show_Standings(Optional ByVal sLink As Boolean = False)
        Dim sConf As Integer
        Dim sDiv As Integer

        For sConf = 1 To glConfDB.Count - 1
            For sDiv = 1 To glDivDB.Count - 1
                If glDivDB(sDiv).Conf = sConf Then
                    ShowDiv_Web(sDiv, sLink)
                End If

            Next
        Next

    End Sub
    ''' <summary>
    ''' Writes one division table. With sLink it reads glStandingsDB and links each team. Without
    ''' it, it reads column 3 of glTempStandings (season through the week's end) and adds a Wk
    ''' column from column 2 (this week's record).
    ''' </summary>
    Public Sub ShowDiv_Web(ByVal sDiv As Integer, ByVal sLink As Boolean)
        Dim i As Integer
        Dim sPos As Integer
        Dim sWhich As Integer
        Dim sTemp As c_StandingsDB = New c_StandingsDB
        Dim w As Integer
        Dim l As Integer
        Dim gb As Single
        Dim gbAsString As String
        Dim mH As String

        ' When a conference and its division share a name, only the conference name is used as the
        ' title; otherwise the conference sName is followed by the division Name.
        If glConfDB(glDivDB(sDiv).Conf).sName = glDivDB(sDiv).sName Then
            mH = Trim(glConfDB(glDivDB(sDiv).Conf).sName)
        Else
            mH = Trim(glConfDB(glDivDB(sDiv).Conf).sName) & " " & Trim(glDivDB(sDiv).Name)
        End If
        Box_Header(mH)

        glWebSR.Write("<table " & fClassName("hot") & " width=" & Chr(34) & "100%" & Chr(34) & " border=" & Chr(34) & "0" & Chr(34) & " cellspacing=" & Chr(34) & "0" & Chr(34) & ">")
        glWebSR.Write("<thead>")
        glWebSR.Write("<tr>")
        glWebSR.Write("<th scope=" & Chr(34) & "col" & Chr(34) & fClassName("hotc1") & ">Team</th>")
        glWebSR.Write("<th scope=" & Chr(34) & "col" & Chr(34) & fClassName("hotr1") & ">W</th>")
        glWebSR.Write("<th scope=" & Chr(34) & "col" & Chr(34) & fClassName("hotr1") & ">L</th>")
        glWebSR.Write("<th scope=" & Chr(34) & "col" & Chr(34) & fClassName("hotr1") & ">GB</th>")

        ' The last header is blank for linked standings and "Wk" for the weekly record.
        If sLink = True Then
            glWebSR.Write("<th scope=" & Chr(34) & "col" & Chr(34) & fClassName("hotc2") & "></th>")
        Else
            glWebSR.Write("<th scope=" & Chr(34) & "col" & Chr(34) & fClassName("hotc2") & ">Wk</th>")
        End If

        glWebSR.Write("</tr>")

        glWebSR.Write("</thead>")

        glWebSR.Write("<tbody>")
        ' Rows come out in DivPos order by scanning every team once for each position from 1 to
        ' 20. A team whose DivPos is 0 or above 20 is never written.
        For sPos = 1 To 20
            For i = 1 To glTeamsDB.Count - 1
                If sLink = True Then
                    sTemp = glStandingsDB(i)
                Else
                    sTemp = glTempStandings(i, 3)
                End If
                If sTemp.DivPos = sPos And glTeamsDB(i).Div = sDiv Then

                    glWebSR.Write("<tr>")

                    Dim mFile As String

                    mFile = ""
                    If sLink = True Then mFile = fGetTeamFile(i, True)
                    If mFile <> "" Then
                        glWebSR.Write("<td " & fClassName("hotc1") & "><a href=" & Chr(34) & mFile & Chr(34) & ">" & Trim(fGetNameT(i)) & "</a></td>")
                    Else
                        glWebSR.Write("<td " & fClassName("hotc1") & ">" & Trim(fGetNameT(i)) & "</td>")

                    End If
                    glWebSR.Write("<td " & fClassName("hotr1") & ">" & Format(sTemp.W, "") & "</td>")
                    glWebSR.Write("<td " & fClassName("hotr1") & ">" & Format(sTemp.l, "") & "</td>")
                    gb = sTemp.GB
                    ' 0 prints "--", 0.5 prints "½", 3.5 prints "3½" and 4 prints "4". &#189; is
                    ' the HTML entity for ½.
                    If gb = 0 Then
                        gbAsString = "--"
                    ElseIf gb = 0.5 Then
                        gbAsString = "&#189;"
                    ElseIf Int(gb) <> gb Then
                        gbAsString = Format(Int(gb), "") & "&#189;"
                    Else
                        gbAsString = Format(gb, "")
                    End If

                    glWebSR.Write("<td " & fClassName("hotr1") & ">" & gbAsString & "</td>")
                    If sLink = True Then
                        glWebSR.Write("<td " & fClassName("hotc2") & "></td>")
                    Else
                        ' This week's won-lost record from column 2, e.g. 4-2.
                        glWebSR.Write("<td " & fClassName("hotc2") & ">" & Format(glTempStandings(i, 2).W, "") & "-" & Format(glTempStandings(i, 2).l, "") & "</td>")
                    End If


                    glWebSR.Write("</tr>")
                End If
            Next
        Next

        glWebSR.Write("</tbody>")

        glWebSR.Write("</table>")
        Div_Footer()

    End Sub
    ''' <summary>
    ''' Closes one open div and starts the footer div, which is not closed here.
    ''' </summary>
    Public Sub SetFooter()
        Div_Footer()
        glWebSR.Write("<div id= " & Chr(34) & "footer" & Chr(34) & ">")
        glWebSR.Write("<p>(c) Sample Press 2012</p>")
    End Sub
    ''' <summary>
    ''' Adds an "In Other News This Week..." box that lists lines from data\history\&lt;season
    ''' year&gt;.txt whose month and day fall within the week's start and end dates, both included.
    ''' Nothing is written when the file is missing or no line matches.
    ''' </summary>
    Public Sub Show_Other_News()
        Dim sF As String
        Dim mHistory(0) As String
        Dim mCount As Integer

        ' The year comes from the first schedule entry.
        sF = glPath & "data\history\" & Format(glScheduleDB(1).Year, "") & ".txt"
        If IO.File.Exists(sF) Then
            Dim fs As New IO.FileStream(sF, IO.FileMode.OpenOrCreate, IO.FileAccess.Read)
            Dim h As String
            Dim w As Boolean
            Dim sMonth As Integer
            Dim sDay As Integer
            Dim sEventDate As Integer
            Dim mS As IO.StreamReader
            Dim mStrArray() As String
            Dim i As Integer
            mS = New IO.StreamReader(fs)
            Do Until mS.EndOfStream
                h = mS.ReadLine
                ' Each line holds month, day, a third field, then the text. The text is field 3
                ' only, so a comma inside it cuts it there. A line with fewer than four fields is
                ' skipped.
                mStrArray = Split(h, ",")
                If UBound(mStrArray) < 3 Then Continue Do

                sMonth = Val(mStrArray(0))
                sDay = Val(mStrArray(1))
                sEventDate = Val(mStrArray(2))
                w = True
                ' Start check: for the week 6/8 to 6/14, a line dated 6/7 or 5/30 is dropped and
                ' 6/8 is kept. A month field that Val reads as 0 falls before any start month
                ' above 0.
                If sMonth < glWeek.Dates(0, 0) Then w = False
                If sMonth = glWeek.Dates(0, 0) Then
                    If sDay < glWeek.Dates(1, 0) Then w = False
                End If

                ' End check: 6/15 or 7/1 is dropped and 6/14 is kept.
                If sMonth > glWeek.Dates(0, 1) Then w = False
                If sMonth = glWeek.Dates(0, 1) Then
                    If sDay > glWeek.Dates(1, 1) Then w = False
                End If
                If w = True Then
                    mCount = mCount + 1
                    ' mHistory grows by one for each match and is read from index 1.
                    ReDim Preserve mHistory(mCount)
                    mHistory(mCount) = mStrArray(3)
                End If
            Loop
            If mCount > 0 Then
                Box_Header("In Other News This Week...")
                For i = 1 To mCount
                    ' Each kept line becomes its own paragraph, in file order.
                    glWebSR.Write("<p>" & mHistory(i) & "</p>")
                Next
                Div_Footer()
            End If
            mS.Close()
            fs.Close()
            mS = Nothing
            fs = Nothing
        End If


    End Sub
    ''' <summary>
    ''' Fills the Key Play of the Week box. It picks this week's game with the highest BestPlay
    ''' score, loads it and rebuilds the score before the key play. It then copies a picture of the
    ''' player tied to the play, writes the description from fGetPlayOWDescription and links a
    ''' boxscore page written by WebBoxscore.
    ''' </summary>
    Public Sub Show_PlayOW()
        Dim cGame As Integer

        Dim mRTS As Integer
        Dim mBestPlay As Integer
        Dim mBestPlayNo As Integer
        Dim bGameOK As Boolean

        Dim casString As String
        Dim mPlay As c_PBP

        Dim mHRC(1) As Integer
        Dim i As Integer

        Dim mFieldPos As String
        Dim mPos As Integer
        Dim mPUID As Integer

        Dim mTeam As Integer
        Dim mT2 As Integer

        Dim mPlayerP As String
        Dim mPictureIsARegularFile As String
        Dim mPictureIsARegularFileWeb As String

        Dim mKeyPlayF As c_PBP

        ' Strict comparison starting from 0: the first game to reach the top score wins ties, and
        ' a week where every score is 0 leaves mBestPlayNo at 0.
        For cGame = 1 To glScheduleDB.Count - 1
            If fWeekGameOK(cGame) = True Then
                If glScheduleDB(cGame).BestPlay > mBestPlay Then
                    mBestPlay = glScheduleDB(cGame).BestPlay
                    mBestPlayNo = cGame
                End If
            End If
        Next
        If mBestPlayNo = 0 Then
            Exit Sub
        End If

        ' fLoad_GA loads the game, so glGA(glData.RTSGame) holds its play-by-play and team lines
        ' for the rest of the routine.
        bGameOK = fLoad_GA(mBestPlayNo, , True)
        If bGameOK = True Then

            ' Replays every play before the key one. A value of 8 in BaseResult or ThrowBaseResult
            ' for bases 0 to 3 counts as a run for the batting side. mHRC(0) and mHRC(1) are then
            ' passed to fGetPlayOWDescription as the two teams' scores.
            For i = 1 To glScheduleDB(mBestPlayNo).BestPlayNo - 1
                mPlay = glGA(glData.RTSGame).PBP(i)

                mPos = 0
                Do
                    If mPlay.BaseResult(mPos) = 8 Then
                        mHRC(mPlay.BatTeam) = mHRC(mPlay.BatTeam) + 1
                    End If
                    If mPlay.ThrowBaseResult(mPos) = 8 Then
                        mHRC(mPlay.BatTeam) = mHRC(mPlay.BatTeam) + 1
                    End If
                    mPos = mPos + 1
                Loop Until mPos = 4
                mPlay = Nothing
            Next


            ' The key play itself, at index BestPlayNo in the play list.
            mKeyPlayF = glGA(glData.RTSGame).PBP(glScheduleDB(mBestPlayNo).BestPlayNo)

            ' Chooses whose picture to show by result code. Codes 1 to 6, 12, 13, 14, 16 and 19
            ' take the defending pitcher, 7 to 10 the batter, and 11, 15, 20 and 99 the first
            ' fielder on the play. Codes 17, 18 and any others leave mPUID and mT2 at 0.
            Select Case mKeyPlayF.Result
                Case 1, 2, 3, 4, 5, 6, 12, 13, 14, 16, 19
                    mPUID = glGA(glData.RTSGame).Team(1 - mKeyPlayF.BatTeam).PitchStats(mKeyPlayF.Pitcher).id
                    ' mT2 is read before mPUID is overwritten, because both lookups need the
                    ' roster id that mPUID holds at this point.
                    mT2 = glPitchersDB(glGA(glData.RTSGame).Team(1 - mKeyPlayF.BatTeam).PitchRosterID(mPUID)).Team
                    mPUID = glPitchersDB(glGA(glData.RTSGame).Team(1 - mKeyPlayF.BatTeam).PitchRosterID(mPUID)).UID


                Case 7, 8, 9, 10
                    mPUID = glGA(glData.RTSGame).Team(mKeyPlayF.BatTeam).BatStats(mKeyPlayF.Batter).id
                    mT2 = glBattersDB(glGA(glData.RTSGame).Team(mKeyPlayF.BatTeam).BatRosterID(mPUID)).Team
                    mPUID = glBattersDB(glGA(glData.RTSGame).Team(mKeyPlayF.BatTeam).BatRosterID(mPUID)).UID
                Case 11, 15, 20, 99
                    mPos = mKeyPlayF.FielderID(1)
                    mT2 = glBattersDB(glGA(glData.RTSGame).Team(1 - mKeyPlayF.BatTeam).BatRosterID(mPos)).Team
                    mPUID = glBattersDB(glGA(glData.RTSGame).Team(1 - mKeyPlayF.BatTeam).BatRosterID(mPos)).UID
                Case 17

                Case 18

            End Select

            ' The team is passed negated. fFindWebPPic returns a file name and fills
            ' mPictureIsARegularFile, which serves as a subfolder under the user's player
            ' pictures.
            mPlayerP = fFindWebPPic(mPUID, 0 - mT2, mPictureIsARegularFile)
            ' The web name is lowercased, with spaces and underscores turned into hyphens:
            ' "Joe_Smith 2.PNG" becomes "joe-smith-2.png". The img src below must use the same
            ' name.
            mPictureIsARegularFileWeb = LCase(mPlayerP)
            mPictureIsARegularFileWeb = Replace(mPictureIsARegularFileWeb, " ", "-")
            mPictureIsARegularFileWeb = Replace(mPictureIsARegularFileWeb, "_", "-")
            ' The two default pictures come from the program's Pictures folder, any other from the
            ' user's player pictures. A file already in the assets folder is not copied again.
            If mPlayerP = "player.png" Or mPlayerP = "player_trans.png" Then
                If Dir(mAssetD & mPictureIsARegularFileWeb) = "" Then
                    FileCopy(glPath & "Pictures\" & mPlayerP, mAssetD & mPictureIsARegularFileWeb)
                End If
            Else
                If Dir(mAssetD & mPictureIsARegularFileWeb) = "" Then
                    FileCopy(glUserPath & "Pictures\players\" & mPictureIsARegularFile & mPlayerP, mAssetD & mPictureIsARegularFileWeb)
                End If
            End If

            ' Player picture shown at 30 by 40 pixels beside the description.
            glWebSR.Write("<img class=" & Chr(34) & "picplayer" & Chr(34) & " src=" & Chr(34) & "assets/" & mPictureIsARegularFileWeb & Chr(34) & " height= " & Chr(34) & "40" & Chr(34) & "  width=" & Chr(34) & "30" & Chr(34) & "  />")

            glWebSR.Write("<p>" & fGetPlayOWDescription(glGA(glData.RTSGame).PBP(glScheduleDB(mBestPlayNo).BestPlayNo), mHRC(0), mHRC(1), glScheduleDB(mBestPlayNo).BestPlayNo) & "</p>")


            glWebSR.Write("<div class=" & Chr(34) & "pogphoto" & Chr(34) & ">")


            ' The boxscore file name includes the week number, so each issue keeps its own: week 7
            ' gives playowgame7. The link below must match it.
            WebBoxscore(mAssetD, mAssetD & "assets\", "playowgame" & Format(mWeek, ""))

            glWebSR.Write("<a href=" & Chr(34) & "assets/playowgame" & Format(mWeek, "") & ".html" & Chr(34) & ">View Boxscore</a>")
            Div_Footer()

            mKeyPlayF = Nothing
        End If
    End Sub
    ''' <summary>
    ''' Finds roster status changes made during the week and writes up to two boxes in the standings
    ''' column. Trades covers a player with two changes on the same day. Key Transactions covers the
    ''' remaining changes by players past a playing-time threshold. A change is a difference in
    ''' Profile.INJ(game, 0) between a team's game on that day and its previous team game.
    ''' </summary>
    Public Sub SetTrans()

        Dim i As Integer
        Dim mSched(,) As Integer
        Dim mTrans2(,) As Integer
        Dim cGame As Integer
        Dim mG As Integer
        Dim mDay As Integer
        Dim mMonth As Integer
        Dim mGame As Integer
        Dim mGame2 As Integer
        Dim mGame3 As Integer
        Dim b, b2 As Boolean
        Dim sFound As Boolean

        Dim mTName As String
        Dim mL As Boolean

        ' mTrans starts with only column 0, so changes are stored from column 1. Each change adds
        ' one column through ReDim Preserve, which can only resize the last dimension; that is why
        ' the fields are the first index.
        mTrans = New Integer(8, 0) {}
        mNoTrans = 0

        For cGame = 1 To glScheduleDB.Count - 1
            If fWeekGameOK(cGame) = True Then
                ' A new block starts when the day changes. The schedule is read in order, so each
                ' day's games are handled together.
                If glScheduleDB(cGame).Day <> mDay Then
                    ' Reset for each day. For each team, column 1 holds the team-game number of
                    ' its first game that day and column 2 that of a second game, with 0 meaning
                    ' none.
                    ReDim mSched(glTeamsDB.Count - 1, 2)
                    mDay = glScheduleDB(cGame).Day
                    mMonth = glScheduleDB(cGame).Month
                    ' Scans forward from the day's first game and marks every game with the same
                    ' day and month.
                    For mG = cGame To glScheduleDB.Count - 1
                        If glScheduleDB(mG).Day = mDay Then
                            If glScheduleDB(mG).Month = mMonth Then
                                ' The first game seen fills column 1 and a second fills column 2.
                                ' fFindTG turns the schedule index into the team's own game
                                ' number.
                                If mSched(glScheduleDB(mG).Team(0), 1) > 0 Then
                                    mSched(glScheduleDB(mG).Team(0), 2) = fFindTG(mG, glScheduleDB(mG).Team(0))
                                Else
                                    mSched(glScheduleDB(mG).Team(0), 1) = fFindTG(mG, glScheduleDB(mG).Team(0))
                                End If
                                If mSched(glScheduleDB(mG).Team(1), 1) > 0 Then
                                    mSched(glScheduleDB(mG).Team(1), 2) = fFindTG(mG, glScheduleDB(mG).Team(1))
                                Else
                                    mSched(glScheduleDB(mG).Team(1), 1) = fFindTG(mG, glScheduleDB(mG).Team(1))
                                End If
                            End If
                        End If
                        If glScheduleDB(cGame).Day > mDay Then Exit For
                    Next
                    ' For each batter on a team, the INJ value for each of his team's games that
                    ' day is compared with the value for the game before it.
                    For i = 1 To glBattersDB.Count - 1
                        If glBattersDB(i).Team > 0 Then
                            mGame = mSched(glBattersDB(i).Team, 1)

                            ' mGame must exceed 1 so that a previous game exists to compare with.
                            ' A value of 0, meaning no game or not found by fFindTG, is skipped as
                            ' well.
                            If mGame > 1 Then
                                If glBattersDB(i).Profile.INJ(mGame, 0) <> glBattersDB(i).Profile.INJ(mGame - 1, 0) Then
                                    mNoTrans = mNoTrans + 1
                                    ReDim Preserve mTrans(8, mNoTrans)
                                    mTrans(1, mNoTrans) = glBattersDB(i).Team
                                    mTrans(2, mNoTrans) = glBattersDB(i).UID
                                    mTrans(3, mNoTrans) = glBattersDB(i).Profile.INJ(mGame, 0)
                                    mTrans(4, mNoTrans) = mDay
                                    mTrans(5, mNoTrans) = mMonth
                                    mTrans(6, mNoTrans) = glBattersDB(i).Stats.Real_S(2)
                                    ' When the player also has a pitcher record, its two stats are
                                    ' stored too, so the threshold below can admit him on
                                    ' pitching.
                                    If glUIDDB(glBattersDB(i).UID).ReverseID_PID(0) > 0 Then
                                        mTrans(7, mNoTrans) = glPitchersDB(glUIDDB(glBattersDB(i).UID).ReverseID_PID(0)).Stats.Real_S(8)
                                        mTrans(8, mNoTrans) = glPitchersDB(glUIDDB(glBattersDB(i).UID).ReverseID_PID(0)).Stats.Real_S(3)


                                    End If
                                End If
                            End If
                            ' Same check for the second game of a doubleheader.
                            mGame = mSched(glBattersDB(i).Team, 2)
                            If mGame > 1 Then

                                If glBattersDB(i).Profile.INJ(mGame, 0) <> glBattersDB(i).Profile.INJ(mGame - 1, 0) Then
                                    mNoTrans = mNoTrans + 1
                                    ReDim Preserve mTrans(8, mNoTrans)
                                    mTrans(1, mNoTrans) = glBattersDB(i).Team
                                    mTrans(2, mNoTrans) = glBattersDB(i).UID
                                    mTrans(3, mNoTrans) = glBattersDB(i).Profile.INJ(mGame, 0)
                                    mTrans(4, mNoTrans) = mDay
                                    mTrans(5, mNoTrans) = mMonth
                                    mTrans(6, mNoTrans) = glBattersDB(i).Stats.Real_S(2)
                                    If glUIDDB(glBattersDB(i).UID).ReverseID_PID(0) > 0 Then
                                        mTrans(7, mNoTrans) = glPitchersDB(glUIDDB(glBattersDB(i).UID).ReverseID_PID(0)).Stats.Real_S(8)
                                        mTrans(8, mNoTrans) = glPitchersDB(glUIDDB(glBattersDB(i).UID).ReverseID_PID(0)).Stats.Real_S(3)


                                    End If
                                End If
                            End If


                        End If
                    Next
                End If
            End If
        Next

        ' Pairs changes into trades: two columns with the same UID on the same day form one trade.
        ' Both then get UID 0, so they pair with nothing else and are left out of Key
        ' Transactions.
        ReDim mTrades(7, 0) 'uid, pid, date
        mNoTrades = 0
        For i = 1 To mNoTrans - 1
            For mG = i + 1 To mNoTrans
                If mTrans(2, i) <> 0 Then
                    If mTrans(2, i) = mTrans(2, mG) Then
                        If mTrans(4, i) = mTrans(4, mG) Then
                            mNoTrades = mNoTrades + 1
                            ReDim Preserve mTrades(7, mNoTrades)
                            mTrades(1, mNoTrades) = mTrans(2, mG)
                            ' Team order in the trade row: when the first change's new INJ value
                            ' is 1, its team goes in row 2 and the other change's team in row 3;
                            ' otherwise the two are swapped.
                            If mTrans(3, i) = 1 Then
                                mTrades(3, mNoTrades) = mTrans(1, mG)
                                mTrades(2, mNoTrades) = mTrans(1, i)
                            Else
                                mTrades(3, mNoTrades) = mTrans(1, i)
                                mTrades(2, mNoTrades) = mTrans(1, mG)
                            End If
                            mTrades(4, mNoTrades) = mTrans(4, mG)
                            mTrades(5, mNoTrades) = mTrans(5, mG)
                            mTrans(2, i) = 0
                            mTrans(2, mG) = 0
                        End If
                    End If
                End If
            Next
        Next

        If mNoTrades > 0 Then
            Box_Header("Trades")
            glWebSR.Write("<table " & fClassName("hot") & " width=" & Chr(34) & "100%" & Chr(34) & " border=" & Chr(34) & "0" & Chr(34) & " cellspacing=" & Chr(34) & "0" & Chr(34) & ">")
            glWebSR.Write("<thead>")
            glWebSR.Write("</thead>")

            glWebSR.Write("<tbody>")
            mTName = ""
            For i = 1 To mNoTrades
                ' Every stored trade carries the UID of its paired change, so this test passes for
                ' each row that was filled.
                If mTrades(1, i) > 0 Then
                    glWebSR.Write("<tr>")

                    ' The date is printed month/day, e.g. 6/12.
                    glWebSR.Write("<td " & fClassName("transl") & ">" & Format(mTrades(5, i), "") & "/" & Format(mTrades(4, i), "") & "</td>")

                    ' Player name from the UID record: cName, a space, then sName.
                    mTName = Trim(glUIDDB(mTrades(1, i)).cName)
                    mTName = mTName & " " & Trim(glUIDDB(mTrades(1, i)).sName)
                    glWebSR.Write("<td " & fClassName("transc") & ">" & mTName & "</td>")

                    mTName = Trim(fGetNameTShort(mTrades(2, i)))
                    glWebSR.Write("<td " & fClassName("transr") & ">" & mTName & "</td>")
                    mTName = Trim(fGetNameTShort(mTrades(3, i)))
                    glWebSR.Write("<td " & fClassName("transr") & ">" & mTName & "</td>")


                    glWebSR.Write("</tr>")

                End If
            Next
            glWebSR.Write("</tbody>")

            glWebSR.Write("</table>")
            Div_Footer()
        End If

        ' A change is kept only when Real_S(2) is at least 200, the pitcher Real_S(8) divided by 3
        ' is at least 100 (330 gives 110), or the pitcher Real_S(3) is at least 50. Dropped
        ' changes get UID 0. b2 records that at least one change was kept.
        For i = 1 To mNoTrans
            mL = False
            'Was he good enough?
            If mTrans(6, i) >= 200 Then mL = True
            If mTrans(7, i) / 3 >= 100 Then mL = True
            If mTrans(8, i) >= 50 Then mL = True


            If mL = False Then mTrans(2, i) = 0
            If mTrans(2, i) > 0 Then b2 = True
        Next
        Dim ik As Boolean
        Dim iO As Integer
        Dim w As Boolean
        Dim mH As String
        ' Bubble sort repeated until a pass makes no swap. Order is by the team's position in
        ' glTeamSort, then month, day and new INJ value.
        Do
            ik = True
            For i = 1 To mNoTrans - 1
                w = False
                If glTeamSort(mTrans(1, i)) > glTeamSort(mTrans(1, i + 1)) Then w = True
                If glTeamSort(mTrans(1, i)) = glTeamSort(mTrans(1, i + 1)) Then
                    If mTrans(5, i) > mTrans(5, i + 1) Then w = True
                    If mTrans(5, i) = mTrans(5, i + 1) Then
                        If mTrans(4, i) > mTrans(4, i + 1) Then w = True
                        If mTrans(4, i) = mTrans(4, i + 1) Then
                            If mTrans(3, i) > mTrans(3, i + 1) Then w = True
                        End If
                    End If
                End If
                If w = True Then
                    iO = mTrans(1, i)
                    mTrans(1, i) = mTrans(1, i + 1)
                    mTrans(1, i + 1) = iO
                    iO = mTrans(2, i)
                    mTrans(2, i) = mTrans(2, i + 1)
                    mTrans(2, i + 1) = iO
                    iO = mTrans(3, i)
                    mTrans(3, i) = mTrans(3, i + 1)
                    mTrans(3, i + 1) = iO
                    iO = mTrans(4, i)
                    mTrans(4, i) = mTrans(4, i + 1)
                    mTrans(4, i + 1) = iO
                    iO = mTrans(5, i)
                    mTrans(5, i) = mTrans(5, i + 1)
                    mTrans(5, i + 1) = iO
                    iO = mTrans(6, i)
                    mTrans(6, i) = mTrans(6, i + 1)
                    mTrans(6, i + 1) = iO
                    iO = mTrans(7, i)
                    mTrans(7, i) = mTrans(7, i + 1)
                    mTrans(7, i + 1) = iO


                    ik = False
                End If
            Next

        Loop Until ik = True
        ' Key Transactions is written only when a change was kept and the season option
        ' MissedGames is off.
        If b2 = True And glSeasonOptions.MissedGames = False Then
            Box_Header("Key Transactions")

            glWebSR.Write("<table " & fClassName("hot") & " width=" & Chr(34) & "100%" & Chr(34) & " border=" & Chr(34) & "0" & Chr(34) & " cellspacing=" & Chr(34) & "0" & Chr(34) & ">")
            glWebSR.Write("<thead>")
            glWebSR.Write("</thead>")

            glWebSR.Write("<tbody>")
            mTName = ""
            For i = 1 To mNoTrans
                If mTrans(2, i) > 0 Then
                    glWebSR.Write("<tr>")

                    glWebSR.Write("<td " & fClassName("transl") & ">" & Format(mTrans(5, i), "") & "/" & Format(mTrans(4, i), "") & "</td>")

                    mH = Trim(glUIDDB(mTrans(2, i)).cName)
                    mH = mH & " " & Trim(glUIDDB(mTrans(2, i)).sName)
                    glWebSR.Write("<td " & fClassName("transc") & ">" & mH & "</td>")


                    ' The team name is written only on the first row of each team's run; this
                    ' relies on the sort grouping rows by team.
                    mH = Trim(fGetNameTShort(mTrans(1, i)))
                    If mH = mTName Then
                        mH = ""
                    Else
                        mTName = mH
                    End If
                    glWebSR.Write("<td " & fClassName("transr") & ">" & mH & "</td>")

                    ' A new INJ value of 0 prints UP; any other value prints DN.
                    If mTrans(3, i) = 0 Then
                        mH = "UP"
                    Else
                        mH = "DN"
                    End If
                    glWebSR.Write("<td " & fClassName("transr") & ">" & mH & "</td>")


                    glWebSR.Write("</tr>")
                End If
            Next
            glWebSR.Write("</tbody>")

            glWebSR.Write("</table>")
            Div_Footer()
        End If

    End Sub
    ''' <summary>
    ''' Returns the position, 1 to 200, of schedule index sSched in team sT's game list. Returns 0
    ''' when it is not among the first 200 entries.
    ''' </summary>
    Public Function fFindTG(ByVal sSched As Integer, ByVal sT As Integer) As Integer
        Dim i As Integer

        For i = 1 To 200
            If glTeamGamesDB(sT).Games(i) = sSched Then
                fFindTG = i
                Exit Function
            End If
        Next

    End Function
    ''' <summary>
    ''' Builds the narrative for one play of the game loaded in glGA(glData.RTSGame). It covers
    ''' where and when the game was played, the inning and half, the runners, outs and score, then
    ''' adds a sentence for the result code. sScore0 and sScore1 are the scores of teams 0 and 1
    ''' before the play. sNoPBP is the play's index and Daily changes only the opening words.
    ''' </summary>
    Public Function fGetPlayOWDescription(ByVal sPBP As c_PBP, ByVal sScore0 As Integer, ByVal sScore1 As Integer, ByVal sNoPBP As Integer, Optional ByVal Daily As Boolean = False) As String
        Dim mT As String

        Dim mLastPlay As Boolean
        Dim i As Integer

        Dim mPreBase As Integer

        Dim mPlayer As String
        Dim mPUID As Integer
        Dim mFielder1 As String
        Dim mFielder2 As String
        Dim mPos As Integer

        Dim j As Integer
        Dim mHR As Integer
        Dim mER As Integer

        ' The last play index is Count - 1, so a key play at that index gets the game-ending
        ' wording.
        If sNoPBP = glGA(glData.RTSGame).PBP.Count - 1 Then mLastPlay = True


        mT = "The key play of the week took place in the game between " & Trim(fGetNameT(glGA(glData.RTSGame).Team(0).id)) & " and " & Trim(fGetNameT(glGA(glData.RTSGame).Team(1).id))

        If Daily = True Then
            mT = "The play of the day took place in the game between " & Trim(fGetNameT(glGA(glData.RTSGame).Team(0).id)) & " and " & Trim(fGetNameT(glGA(glData.RTSGame).Team(1).id))
        End If
        ' Park name and day text come from the schedule entry whose index is the loaded game's id.
        mT = mT & " at " & fGetScheduleParkN(glGA(glData.RTSGame).id) & " on " & fGetDayString(glScheduleDB(glGA(glData.RTSGame).id)) & ".  "

        ' Batting side 0 hits in the top half and side 1 in the bottom.
        If sPBP.BatTeam = 0 Then
            mT = mT & "Top of the " & fGetTH(sPBP.Inns) & ", " & Trim(fGetNameT(glGA(glData.RTSGame).Team(0).id)) & " batting"
        Else
            mT = mT & "Bottom of the " & fGetTH(sPBP.Inns) & ", " & Trim(fGetNameT(glGA(glData.RTSGame).Team(1).id)) & " batting"
        End If

        ' fGetBaseSituation is given this play's index, so the runners described are those on this
        ' play.
        mT = mT & ", " & fGetBaseSituation(sNoPBP)

        ' Runners on base for the play, counted for the "stranding" phrase: runners on 1st and 3rd
        ' give 2.
        If sPBP.Base(1) > 0 Then mPreBase = 1
        If sPBP.Base(2) > 0 Then mPreBase = mPreBase + 1
        If sPBP.Base(3) > 0 Then mPreBase = mPreBase + 1
        Select Case sPBP.Outs
            Case 0 : mT = mT & ", nobody out"
            Case 1 : mT = mT & ", 1 out"
            Case 2 : mT = mT & ", 2 outs"
        End Select
        ' Score phrase from the batting side's point of view, higher score first. With team 0 at
        ' 3, team 1 at 5 and team 0 batting, it reads " trailing 5-3. ".
        If sScore0 = sScore1 Then
            mT = mT & ", game tied. "
        ElseIf sScore0 > sScore1 Then
            If sPBP.BatTeam = 0 Then

                mT = mT & " leading " & Format(sScore0, "") & "-" & Format(sScore1, "") & ". "
            Else
                mT = mT & " trailing " & Format(sScore0, "") & "-" & Format(sScore1, "") & ". "
            End If
        Else
            If sPBP.BatTeam = 1 Then
                mT = mT & " leading " & Format(sScore1, "") & "-" & Format(sScore0, "") & ". "
            Else
                mT = mT & " trailing " & Format(sScore1, "") & "-" & Format(sScore0, "") & ". "
            End If

        End If
        ' Batter and pitcher names come from the game line id, then the roster id, then the
        ' player's UID record. The pitcher belongs to side 1 - BatTeam.
        mPUID = glGA(glData.RTSGame).Team(sPBP.BatTeam).BatStats(sPBP.Batter).id
        mPUID = glBattersDB(glGA(glData.RTSGame).Team(sPBP.BatTeam).BatRosterID(mPUID)).UID
        mPlayer = Trim(glUIDDB(mPUID).cName) & " " & Trim(glUIDDB(mPUID).sName)


        mPUID = glGA(glData.RTSGame).Team(1 - sPBP.BatTeam).PitchStats(sPBP.Pitcher).id
        mPUID = glPitchersDB(glGA(glData.RTSGame).Team(1 - sPBP.BatTeam).PitchRosterID(mPUID)).UID
        Dim mPitcher As String
        mPitcher = Trim(glUIDDB(mPUID).cName) & " " & Trim(glUIDDB(mPUID).sName)

        ' Fielder names are built only when the play records a fielder id above 0, followed by
        ' fGetFieldPosShort's position text in brackets.
        mPUID = sPBP.FielderID(1)
        If mPUID > 0 Then
            mFielder1 = Trim(glBattersDB(glGA(glData.RTSGame).Team(1 - sPBP.BatTeam).BatRosterID(mPUID)).cName) & " " & Trim(glBattersDB(glGA(glData.RTSGame).Team(1 - sPBP.BatTeam).BatRosterID(mPUID)).sName)
            mFielder1 = mFielder1 & " (" & fGetFieldPosShort(sPBP.Fielder(1), True) & ")"
        End If
        mPUID = sPBP.ThrowErrorFielderID(1)
        If mPUID > 0 Then
            mFielder2 = Trim(glBattersDB(glGA(glData.RTSGame).Team(1 - sPBP.BatTeam).BatRosterID(mPUID)).cName) & " " & Trim(glBattersDB(glGA(glData.RTSGame).Team(1 - sPBP.BatTeam).BatRosterID(mPUID)).sName)
            mFielder2 = mFielder2 & " (" & fGetFieldPosShort(sPBP.ThrowErrorFielder(1), True) & ")"
        End If

        Select Case sPBP.Result
            ' Outs in play. A sacrifice fly comes first, then a play with two outs (NOOuts = 2,
            ' worded as a double play), then the plain wording.
            Case 1, 4, 5, 6, 12

                Dim mPlay As String
                Select Case sPBP.Result
                    Case Is = 1 : mPlay = "fly out"
                    Case Is = 4 : mPlay = "foul out"
                    Case Is = 5 : mPlay = "lineout"
                    Case Is = 6 : mPlay = "groundout"
                    Case Is = 12 : mPlay = "pop out"
                    Case Is = 2

                    Case Is = 3

                End Select

                If sPBP.sF = True Then
                    mT = mT & mPlayer & " hits a sacrifice fly off " & mPitcher
                ElseIf sPBP.NOOuts = 2 Then
                    mT = mT & mPlayer & " hits into a " & mPlay & " double play off " & mPitcher
                Else
                    mT = mT & mPlayer & " hits a " & mPlay & " off " & mPitcher

                End If

                ' The last play gets game-ending wording. Otherwise a play made with 2 outs
                ' already ends the inning and names the runners left on base, e.g. "stranding 2
                ' baserunner" followed by fGetS1's text.
                If mLastPlay = True Then
                    mT = mT & " to end the game"
                ElseIf sPBP.Outs = 2 Then

                    mT = mT & " to end the inning"
                    If mPreBase > 0 Then mT = mT & ", stranding " & Format(mPreBase, "") & " baserunner" & fGetS1(mPreBase)
                End If
                mT = mT & "."
            Case Is = 2

                mT = mT & mPitcher & " strikes " & mPlayer & " out"

                ' A strikeout with 2 outs ends the inning, or the game on the last play, and names
                ' the runners left on base either way.
                If sPBP.Outs = 2 Then
                    If mLastPlay = True Then
                        mT = mT & " to end the game"
                    Else
                        mT = mT & " to end the inning"
                    End If
                    If mPreBase > 0 Then mT = mT & ", stranding " & Format(mPreBase, "") & " baserunner" & fGetS1(mPreBase)
                End If
                mT = mT & "."

            Case Is = 3
                mT = mT & mPitcher & " walks " & mPlayer
                ' Walks, intentional walks, errors, passed balls and wild pitches mention runs
                ' only when the play has RBI. On the last play they add "to lose the game", while
                ' the hit batsman case adds "to win the game".
                If sPBP.RBI > 0 Then
                    mT = mT & " scoring " & Format(sPBP.RBI, "") & " run" & fGetS1(sPBP.RBI)
                    If mLastPlay = True Then mT = mT & " to lose the game"
                End If
                mT = mT & "."
            Case Is = 13
                mT = mT & mPitcher & " intentionally walks " & mPlayer
                If sPBP.RBI > 0 Then
                    mT = mT & " scoring " & Format(sPBP.RBI, "") & " run" & fGetS1(sPBP.RBI)
                    If mLastPlay = True Then mT = mT & " to lose the game"
                End If
                mT = mT & "."
            Case Is = 11
                mT = mT & mFielder1 & " commits an error"
                If sPBP.RBI > 0 Then
                    mT = mT & " scoring " & Format(sPBP.RBI, "") & " run" & fGetS1(sPBP.RBI)
                    If mLastPlay = True Then mT = mT & " to lose the game"
                End If
                mT = mT & "."
            Case Is = 15
                mT = mT & mFielder1 & " is charged with a passed ball"
                If sPBP.RBI > 0 Then
                    mT = mT & " scoring " & Format(sPBP.RBI, "") & " run" & fGetS1(sPBP.RBI)
                    If mLastPlay = True Then mT = mT & " to lose the game"
                End If
                mT = mT & "."

            Case Is = 16
                mT = mT & mPitcher & " throws a wild pitch"
                If sPBP.RBI > 0 Then
                    mT = mT & " scoring " & Format(sPBP.RBI, "") & " run" & fGetS1(sPBP.RBI)
                    If mLastPlay = True Then mT = mT & " to lose the game"
                End If
                mT = mT & "."
            Case Is = 14
                mT = mT & mPitcher & " hits " & mPlayer & " with the pitch"
                If sPBP.RBI > 0 Then
                    mT = mT & " scoring " & Format(sPBP.RBI, "") & " run" & fGetS1(sPBP.RBI)
                    If mLastPlay = True Then mT = mT & " to win the game"
                End If
                mT = mT & "."

            Case 7 To 10
                ' Clean hits: on the last play the hit is worded as game winning; otherwise the
                ' RBI count follows when it is above 0.
                If sPBP.ThrowError = False Then
                    mT = mT & mPlayer

                    Select Case sPBP.Result

                        Case Is = 7
                            If mLastPlay = True Then
                                mT = mT & " hits a game winning single."
                            Else
                                mT = mT & " singles."
                                If sPBP.RBI > 0 Then mT = mT & " driving in " & Format(sPBP.RBI, "") & " run" & fGetS1(sPBP.RBI) & "."
                            End If
                        Case Is = 8
                            If mLastPlay = True Then
                                mT = mT & " hits a game winning double."
                            Else
                                mT = mT & " doubles"
                                If sPBP.RBI > 0 Then mT = mT & " driving in " & Format(sPBP.RBI, "") & " run" & fGetS1(sPBP.RBI) & "."
                            End If
                        Case Is = 9
                            If mLastPlay = True Then
                                mT = mT & " hits a game winning triple."
                            Else
                                mT = mT & " triples"
                                If sPBP.RBI > 0 Then mT = mT & " driving in " & Format(sPBP.RBI, "") & " run" & fGetS1(sPBP.RBI) & "."
                            End If
                        Case Is = 10
                            If mLastPlay = True Then
                                ' Home run wording covers RBI 1 to 4 only; any other RBI value
                                ' adds nothing after the batter's name.
                                Select Case sPBP.RBI
                                    Case Is = 1
                                        mT = mT & " hits a game winning solo home run."
                                    Case Is = 2
                                        mT = mT & " hits a game winning two run home run."
                                    Case Is = 3
                                        mT = mT & " hits a game winning three run home run."
                                    Case Is = 4
                                        mT = mT & " hits a game winning GRAND SLAM home run."
                                End Select
                            Else
                                Select Case sPBP.RBI
                                    Case Is = 1
                                        mT = mT & " hits a solo home run."
                                    Case Is = 2
                                        mT = mT & " hits a two run home run."
                                    Case Is = 3
                                        mT = mT & " hits a three run home run."
                                    Case Is = 4
                                        mT = mT & " hits a GRAND SLAM home run."
                                End Select
                            End If

                    End Select

                Else
                    ' Hit with a throwing error. Runs from the hit are counted from BaseResult
                    ' values of 8 on bases 1 to 3, and runs from the error from ThrowBaseResult
                    ' values of 8 on bases 0 to 3. Home runs (code 10) get no wording in this
                    ' branch.
                    Select Case sPBP.Result

                        Case Is = 7
                            mT = mT & mPlayer & " singles"

                        Case Is = 8
                            mT = mT & mPlayer & " doubles"

                        Case Is = 9
                            mT = mT & mPlayer & " triples"

                    End Select
                    For i = 1 To 3

                        If sPBP.BaseResult(i) = 8 Then
                            mHR = mHR + 1
                        End If
                    Next
                    If mHR > 0 Then
                        mT = mT & " driving in " & Format(mHR, "") & " run" & fGetS1(mHR) & "."
                    Else
                        mT = mT & "."
                    End If
                    For i = 0 To 3
                        If sPBP.ThrowBaseResult(i) = 8 Then
                            mER = mER + 1
                        End If
                    Next
                    If mER > 0 Then
                        mT = mT & " There is then a throwing error by " & mFielder2

                        If mER > 0 Then
                            mT = mT & " allowing " & Format(mER, "") & " run" & fGetS1(mER)
                            If mLastPlay = True Then mT = mT & " and losing the game"
                        End If
                    End If


                    mT = mT & "."

                End If

        End Select


        fGetPlayOWDescription = mT
    End Function

    ''' <summary>
    ''' Describes the runners on one play of the loaded game; sNo picks the play and 0 means the
    ''' last one. Bases 1, 2 and 3 become a three-digit flag string: runners on 1st and 3rd give
    ''' "101" and "Men on 1st and 3rd". All eight combinations are covered.
    ''' </summary>
    Public Function fGetBaseSituation(Optional ByVal sNo As Integer = 0) As String
        Dim sB As String
        Dim mPlay As c_PBP

        mPlay = glGA(glData.RTSGame).PBP(glGA(glData.RTSGame).PBP.Count - 1)

        If sNo <> 0 Then mPlay = glGA(glData.RTSGame).PBP(sNo)

        If mPlay.Base(1) > 0 Then
            sB = "1"
        Else
            sB = "0"
        End If
        If mPlay.Base(2) > 0 Then
            sB = sB & "1"
        Else
            sB = sB & "0"
        End If
        If mPlay.Base(3) > 0 Then
            sB = sB & "1"
        Else
            sB = sB & "0"
        End If


        Select Case sB
            Case Is = "000"
                fGetBaseSituation = "Bases Empty"
            Case Is = "100"
                fGetBaseSituation = "Man on 1st"
            Case Is = "110"
                fGetBaseSituation = "Men on 1st and 2nd"
            Case Is = "101"
                fGetBaseSituation = "Men on 1st and 3rd"
            Case Is = "111"
                fGetBaseSituation = "Bases Loaded"
            Case Is = "010"
                fGetBaseSituation = "Man on 2nd"
            Case Is = "011"
                fGetBaseSituation = "Men on 2nd and 3rd"
            Case Is = "001"
                fGetBaseSituation = "Man on 3rd"
        End Select

    End Function
    ''' <summary>
    ''' Picks and writes the Team of the Week from glTempStandings, where column 2 is the week,
    ''' column 1 the standings before it and column 3 the standings through its end.
    ''' </summary>
    Public Sub Show_TOW()
        Dim mHTOW() As Integer
        Dim StandingsHot As Integer
        Dim HotL As String
        Dim i As Integer

        Dim mClass As c_TeamD

        Dim mF As String
        Dim mF2 As String
        Dim bn As Integer
        Dim mU As Integer
        Dim GB As Single

        Dim mHTMLD As String


        ReDim mHTOW(glTeamsDB.Count - 1)
        ' Score = 10 × (week wins − losses) + (runs scored − runs allowed), plus 10 × games behind
        ' before the week for a team that rose to first. A 5-1 week outscoring opponents 30-18
        ' gives 40 + 12 = 52; coming from 2 games back adds 20.
        For i = 1 To glTeamsDB.Count - 1
            mHTOW(i) = (glTempStandings(i, 2).W - glTempStandings(i, 2).l) * 10
            mHTOW(i) = mHTOW(i) + (glTempStandings(i, 2).RW - glTempStandings(i, 2).RL)

            If glTempStandings(i, 3).DivPos = 1 And glTempStandings(i, 1).DivPos > 1 Then
                mHTOW(i) = mHTOW(i) + (glTempStandings(i, 1).GB * 10)
            End If
        Next


        ' The highest score above 0 wins, and ties go to the lower team index. bn stays 0 when no
        ' score is positive.
        For i = 1 To glTeamsDB.Count - 1
            If mHTOW(i) > mU Then
                mU = mHTOW(i)
                bn = i

            End If
        Next

        ' The team logo is copied once under its web name (lowercase, hyphens) and shown from
        ' assets/.
        mF = fGetTeamLogo(bn)
        mF2 = LCase(mF)
        mF2 = Replace(mF2, " ", "-")
        mF2 = Replace(mF2, "_", "-")
        If Dir(mAssetD & mF2, vbNormal) = "" Then
            FileCopy(glUserPath & "Pictures\logos\" & mF, mAssetD & mF2)
        End If
        ' Team name heading, followed by the logo at 40 by 40 pixels.
        glWebSR.Write("<h3>" & Trim(fGetNameT(bn)) & "</h3>")
        glWebSR.Write("<img class=" & Chr(34) & "picleft" & Chr(34) & " src=" & Chr(34) & "assets/" & mF2 & Chr(34) & " height= " & Chr(34) & "40" & Chr(34) & "  width=" & Chr(34) & "40" & Chr(34) & "  />")

        Dim mH As String


        mH = Trim(fGetNameT(bn)) & " has been awarded the team of the week award. Their record this week was " & Format(glTempStandings(bn, 2).W, "") & "-" & Format(glTempStandings(bn, 2).l, "") & ", "

        ' The runs clause takes one of three forms: outscoring, outscored, or even.
        If glTempStandings(bn, 2).RW > glTempStandings(bn, 2).RL Then
            mH = mH & "outscoring their opponents " & Format(glTempStandings(bn, 2).RW, "") & "-" & Format(glTempStandings(bn, 2).RL, "") & "."
        ElseIf glTempStandings(bn, 2).RW < glTempStandings(bn, 2).RL Then
            mH = mH & "despite being outscored " & Format(glTempStandings(bn, 2).RL, "") & "-" & Format(glTempStandings(bn, 2).RW, "") & "."
        Else
            mH = mH & " with both them and their opponents scoring " & Format(glTempStandings(bn, 2).RL, "") & " runs."
        End If


        If glMiscDB.Playoff = False Then
            ' Applies only to a team that is now first but was not first before the week. The GB
            ' of the second-place team through the week's end gives the margin, and 0 means tied
            ' at the top.
            If glTempStandings(bn, 3).DivPos = 1 And glTempStandings(bn, 1).DivPos > 1 Then
                For i = 1 To glTeamsDB.Count - 1
                    If glTeamsDB(i).Div = glTeamsDB(bn).Div Then
                        If glTempStandings(i, 3).DivPos = 2 Then
                            GB = glTempStandings(i, 3).GB
                            Exit For
                        End If
                    End If
                Next
                If GB = 0 Then
                    mH = mH & " They also moved to the top of the "
                Else
                    mH = mH & " They now lead the "
                End If


                ' Division label as in ShowDiv_Web: the conference name alone when it equals the
                ' division sName, otherwise both.
                If glConfDB(glTeamsDB(bn).Conf).sName = glDivDB(glTeamsDB(bn).Div).sName Then
                    mH = mH & Trim(glConfDB(glTeamsDB(bn).Conf).sName)
                Else
                    mH = mH & Trim(glConfDB(glTeamsDB(bn).Conf).sName) & " " & Trim(glDivDB(glTeamsDB(bn).Div).Name)
                End If
                ' Margin wording: 0.5 gives "½ a game", 2.5 "2½ games", 1 "1 game" and 3 "3
                ' games".
                If GB > 0 Then
                    If GB = 0.5 Then
                        mF = "&#189; a game"
                    ElseIf Int(GB) <> GB Then
                        mF = Format(Int(GB), "") & "&#189; games"
                    ElseIf GB = 1 Then
                        mF = Format(GB, "") & " game"
                    Else
                        mF = Format(GB, "") & " games"
                    End If
                    mH = mH & " by " & mF & "."
                Else
                    mH = mH & "."
                End If
            End If
        End If
        glWebSR.Write("<p>" & mH & "</p>")


    End Sub
    ''' <summary>
    ''' Writes the Game of the Week: the week's highest fan rating from GetGow, both team logos, the
    ''' text from fGetGOWDescription and a boxscore link. Nothing is written when no game is rated
    ''' above 0.
    ''' </summary>
    Public Sub Show_GOW()
        Dim mG As Integer
        Dim mFR As Integer

        Dim mLocation As String
        Dim mJ1 As String
        Dim mJ2 As String
        Dim mAS As Integer
        Dim mBS As Integer
        Dim mA(1) As String
        Dim mF(1) As String
        Dim m As Integer
        Dim sF As Integer
        Dim sWP As Integer
        Dim sLP As Integer
        Dim mWF As String
        Dim iNN As Boolean
        Dim bGameOK As Boolean

        Dim mComment As String

        GetGow(mG, mFR)
        If mG = 0 Then
            Exit Sub
        End If
        ' Team 0's logo is shown on the left and team 1's on the right, each copied once under its
        ' web name.
        For m = 0 To 1
            mF(m) = fGetTeamLogo(glScheduleDB(mG).Team(m))
            mA(m) = LCase(mF(m))
            mA(m) = Replace(mA(m), " ", "-")
            mA(m) = Replace(mA(m), "_", "-")

            If Dir(mAssetD & mA(m), vbNormal) = "" Then
                FileCopy(glUserPath & "Pictures\logos\" & mF(m), mAssetD & mA(m))
            End If

        Next
        glWebSR.Write("<h3>Fan Rating " & Format(mFR, "") & "</h3>")
        glWebSR.Write("<img class=" & Chr(34) & "picleft" & Chr(34) & " src=" & Chr(34) & "assets/" & mA(0) & Chr(34) & " height= " & Chr(34) & "40" & Chr(34) & "  width=" & Chr(34) & "40" & Chr(34) & "  />")
        glWebSR.Write("<img class=" & Chr(34) & "picright" & Chr(34) & " src=" & Chr(34) & "assets/" & mA(1) & Chr(34) & " height= " & Chr(34) & "40" & Chr(34) & "  width=" & Chr(34) & "40" & Chr(34) & "  />")


        glWebSR.Write("<p>" & fGetGOWDescription(mG) & "</p>")
        glWebSR.Write("<div class=" & Chr(34) & "pogphoto" & Chr(34) & ">")

        ' The boxscore link is written only when the game loads.
        bGameOK = fLoad_GA(mG, , True)
        If bGameOK = True Then
            WebBoxscore(mAssetD, mAssetD & "assets\", "gameoftheweek-" & Format(mWeek, ""))
            glWebSR.Write("<a href=" & Chr(34) & "assets/gameoftheweek-" & Format(mWeek, "") & ".html" & Chr(34) & ">View Boxscore</a>")
        End If
        Div_Footer()
    End Sub
    ''' <summary>
    ''' Returns the week's game with the highest FanRating through sGOW and sFanRating. The
    ''' comparison starts from the value passed in, so callers pass 0 for both. The first game to
    ''' reach the top rating wins ties.
    ''' </summary>
    Public Sub GetGow(ByRef sGOW As Integer, ByRef sFanRating As Integer)
        Dim mG As Integer
        Dim w As Boolean

        For mG = 1 To glScheduleDB.Count - 1
            w = True
            With glScheduleDB(mG)
                ' Games before the week's start are passed over but do not stop the loop.
                If .Month < glWeek.Dates(0, 0) Then w = False
                If .Month = glWeek.Dates(0, 0) Then
                    If .Day < glWeek.Dates(1, 0) Then w = False
                End If

                ' The schedule is read in date order, so the loop ends at the first game after the
                ' week's end date.
                If .Month > glWeek.Dates(0, 1) Then Exit For
                If .Month = glWeek.Dates(0, 1) Then
                    If .Day > glWeek.Dates(1, 1) Then Exit For
                End If
                If w = True Then
                    If .FanRating > sFanRating Then
                        sFanRating = .FanRating
                        sGOW = mG
                    End If
                End If
            End With
        Next

    End Sub
    ''' <summary>
    ''' Writes the Player of the Week from this week's batting splits. It picks the qualified hitter
    ''' with the highest Data(31) and shows his picture and a one-row line under AB, R, H, RBI, HR
    ''' and AVG.
    ''' </summary>
    Public Sub Show_POW()
        Dim mHotL As String
        Dim HotL As String
        Dim m As Integer
        Dim b As Integer
        Dim mSort As Integer

        Dim mF(6) As Single
        Dim mF2 As String
        Dim PlayerArray() As String


        Dim mPlayerP As String

        Dim mPictureIsARegularFile As String
        Dim mPictureIsARegularFileWeb As String

        Dim mPUID As Integer

        Dim StartIndex As Integer
        Dim mT As String

        Dim mPArray() As String
        Dim mPLast As String
        Dim mPName As String
        Dim mT2 As Integer


        glRep = New c_Rep
        glRep.Weekly = True
        ' Weekly is on only for this query, so the splits cover just the week's dates.
        GetBatStats()
        glRep.Weekly = False


        ' The qualifying minimum for Data(25) is 4 × mGIW, rounded to an Integer: 3 games per team
        ' gives 12.
        StartIndex = 4 * mGIW
        For m = 1 To glSplitStats.Count - 1
            ' Strict comparison from 0, so ties go to the earlier split row, and a week without a
            ' positive Data(31) writes nothing.
            If glSplitStats(m).Data(25) >= StartIndex Then
                If glSplitStats(m).Data(31) > b Then
                    b = glSplitStats(m).Data(31)
                    mPUID = glSplitStats(m).Data(1)
                    mSort = m
                End If
            End If
        Next
        If mPUID = 0 Then
            Exit Sub
        End If

        ' Unlike the other picture calls, this one passes the split row index as the second
        ' argument rather than a negated team.
        mPlayerP = fFindWebPPic(mPUID, mSort, mPictureIsARegularFile)

        mPictureIsARegularFileWeb = LCase(mPlayerP)
        mPictureIsARegularFileWeb = Replace(mPictureIsARegularFileWeb, " ", "-")
        mPictureIsARegularFileWeb = Replace(mPictureIsARegularFileWeb, "_", "-")

        mPName = Trim(glUIDDB(mPUID).cName) & " " & Trim(glUIDDB(mPUID).sName)
        ' The order matches the headers below: Data(4), 5, 6, 10, 9 and 15.
        mF(1) = glSplitStats(mSort).Data(4)
        mF(2) = glSplitStats(mSort).Data(5)
        mF(3) = glSplitStats(mSort).Data(6)
        mF(4) = glSplitStats(mSort).Data(10)
        mF(5) = glSplitStats(mSort).Data(9)
        mF(6) = glSplitStats(mSort).Data(15)

        If mPlayerP = "player.png" Or mPlayerP = "player_trans.png" Then
            If Dir(mAssetD & mPictureIsARegularFileWeb) = "" Then
                FileCopy(glPath & "Pictures\" & mPlayerP, mAssetD & mPictureIsARegularFileWeb)
            End If
        Else
            If Dir(mAssetD & mPictureIsARegularFileWeb) = "" Then
                FileCopy(glUserPath & "Pictures\players\" & mPictureIsARegularFile & mPlayerP, mAssetD & mPictureIsARegularFileWeb)
            End If


        End If

        glWebSR.Write("<div class=" & Chr(34) & "pogphoto" & Chr(34) & ">")
        ' Larger 90 by 120 picture inside its own pogphoto div, which is closed right after.
        glWebSR.Write("<img src=" & Chr(34) & "assets/" & mPictureIsARegularFileWeb & Chr(34) & "height= " & Chr(34) & "120" & Chr(34) & " width=" & Chr(34) & "90" & Chr(34) & " />")

        Div_Footer()
        glWebSR.Write("<h3>" & mPName & "</h3>")

        glWebSR.Write("<table " & fClassName("pow") & " width=" & Chr(34) & "72%" & Chr(34) & " border=" & Chr(34) & "0" & Chr(34) & " cellspacing=" & Chr(34) & "0" & Chr(34) & ">")

        glWebSR.Write("<thead>")
        glWebSR.Write("<tr>")
        glWebSR.Write("<th scope=" & Chr(34) & "col" & Chr(34) & ">AB</th>")
        glWebSR.Write("<th scope=" & Chr(34) & "col" & Chr(34) & ">R</th>")
        glWebSR.Write("<th scope=" & Chr(34) & "col" & Chr(34) & ">H</th>")
        glWebSR.Write("<th scope=" & Chr(34) & "col" & Chr(34) & ">RBI</th>")
        glWebSR.Write("<th scope=" & Chr(34) & "col" & Chr(34) & ">HR</th>")
        glWebSR.Write("<th scope=" & Chr(34) & "col" & Chr(34) & ">AVG</th>")
        glWebSR.Write("</tr>")

        glWebSR.Write("</thead>")

        glWebSR.Write("<tbody>")

        glWebSR.Write("<tr>")
        glWebSR.Write("<td>" & Format(mF(1), "") & "</td>")
        glWebSR.Write("<td>" & Format(mF(2), "") & "</td>")
        glWebSR.Write("<td>" & Format(mF(3), "") & "</td>")
        glWebSR.Write("<td>" & Format(mF(4), "") & "</td>")
        glWebSR.Write("<td>" & Format(mF(5), "") & "</td>")
        ' The average is formatted without a leading zero: 0.3125 gives .313.
        glWebSR.Write("<td>" & Format(mF(6), "#.000") & "</td>")
        glWebSR.Write("</tr>")


        glWebSR.Write("</tbody>")

        glWebSR.Write("</table>")

    End Sub
    ''' <summary>
    ''' Fills the main column's headline box from the top-ranked highlight. It writes the player's
    ''' picture when one applies, the team logo, the text from fGetHeadlineDescription and a
    ''' boxscore link.
    ''' </summary>
    Public Sub Show_Headline()
        Dim mF2, mF As String
        Dim mB As Boolean
        Dim mT As Integer

        Dim mTName As String
        Dim mPArray() As String
        Dim mPLast As String
        Dim mPName As String
        Dim mT2 As Integer



        ' Untitled box; the caller closes it after this routine returns.
        Box_Header("")


        mT = mHigh(mHighSort(1)).Team

        mF = fGetTeamLogo(mT)
        mF2 = LCase(mF)
        mF2 = Replace(mF2, " ", "-")
        mF2 = Replace(mF2, "_", "-")
        If Dir(mAssetD & mF2, vbNormal) = "" Then
            FileCopy(glUserPath & "Pictures\logos\" & mF, mAssetD & mF2)
        End If

        Dim mPictureIsARegularFile As String
        Dim mPictureIsARegularFileWeb As String

        Dim mPlayerP As String

        Dim mPUID As Integer

        mB = True
        ' No player picture is shown for type 31, or for types 22 and 23 with a second pitcher
        ' listed. A single-pitcher 22 or 23 copies Pitchers(1) into UID, which changes the stored
        ' mHigh entry for every later reader.
        Select Case mHigh(mHighSort(1)).type
            Case 31
                mB = False
            Case 22, 23

                If mHigh(mHighSort(1)).Pitchers(2) > 0 Then
                    mB = False
                Else
                    mHigh(mHighSort(1)).UID = mHigh(mHighSort(1)).Pitchers(1)

                End If

        End Select
        If (mB = True) Then

            mPictureIsARegularFile = ""
            ' The team is passed negated, as in Show_PlayOW.
            mPlayerP = fFindWebPPic(mHigh(mHighSort(1)).UID, 0 - mT, mPictureIsARegularFile)
            mPictureIsARegularFileWeb = LCase(mPlayerP)
            mPictureIsARegularFileWeb = Replace(mPictureIsARegularFileWeb, " ", "-")
            mPictureIsARegularFileWeb = Replace(mPictureIsARegularFileWeb, "_", "-")
            If mPlayerP = "player.png" Or mPlayerP = "player_trans.png" Then
                If Dir(mAssetD & mPictureIsARegularFileWeb) = "" Then
                    FileCopy(glPath & "Pictures\" & mPlayerP, mAssetD & mPictureIsARegularFileWeb)
                End If
            Else
                If Dir(mAssetD & mPictureIsARegularFileWeb) = "" Then
                    FileCopy(glUserPath & "Pictures\players\" & mPictureIsARegularFile & mPlayerP, mAssetD & mPictureIsARegularFileWeb)
                End If


            End If
            glWebSR.Write("<img class=" & Chr(34) & "picplayer" & Chr(34) & " src=" & Chr(34) & "assets/" & mPictureIsARegularFileWeb & Chr(34) & " height= " & Chr(34) & "90" & Chr(34) & "  width=" & Chr(34) & "60" & Chr(34) & "  />")
        End If

        glWebSR.Write("<img class=" & Chr(34) & "picright" & Chr(34) & " src=" & Chr(34) & "assets/" & mF2 & Chr(34) & " height= " & Chr(34) & "40" & Chr(34) & "  width=" & Chr(34) & "40" & Chr(34) & "  />")


        ' The headline text goes in an h4; Show_Highlights uses a paragraph for the same text.
        glWebSR.Write("<h4>" & fGetHeadlineDescription(mHigh(mHighSort(1))) & "</h4>")

        glWebSR.Write("<div class=" & Chr(34) & "pogphoto" & Chr(34) & ">")

        ' The boxscore needs fLoad_GA to succeed, and its file name carries the week, e.g.
        ' headlinegame-7.
        If fLoad_GA(mHigh(mHighSort(1)).Game, , True) = True Then
            WebBoxscore(mAssetD, mAssetD & "assets\", "headlinegame-" & Format(mWeek, ""))
            glWebSR.Write("<a href=" & Chr(34) & "assets/headlinegame-" & Format(mWeek, "") & ".html" & Chr(34) & ">View Boxscore</a>")
        End If
        Div_Footer()
    End Sub

    ''' <summary>
    ''' Builds the Game of the Week sentence for schedule entry sGOW. sDaily and sTeam change the
    ''' opening, and sTeam wins when both are set. sDaily also drops the date.
    ''' </summary>
    Public Function fGetGOWDescription(ByVal sGOW As Integer, Optional ByVal sDaily As Boolean = False, Optional ByVal sTeam As Boolean = False) As String
        Dim mT As String
        Dim mJunk As String

        Dim sSched As c_ScheduleDB
        sSched = glScheduleDB(sGOW)

        mT = "The game of the week as voted by the fans was played at "
        If sDaily = True Then
            mT = "The game of the day as voted by the fans was played at "
        End If
        If sTeam = True Then
            mT = "The game of the season as voted by the fans was played at "
        End If

        Dim mPark As Integer

        ' A GamePark of 0 falls back to the park of team 1.
        mPark = sSched.GamePark
        If mPark = 0 Then
            mPark = glTeamsDB(sSched.Team(1)).Park

        End If
        mT = mT & Trim(glParkDB(mPark).PName(0))
        If sDaily = True Then
            mT = mT & "."
        Else
            ' The date is the first three letters of fGetMonth's month text followed by fGetTH of
            ' the day.
            mT = mT & " on " & Left(fGetMonth(sSched.Month), 3) & " " & fGetTH(sSched.Day) & "."
        End If
        mT = mT & " In an exciting "
        ' Game label: the playoff round name in the postseason. Within one division it is the
        ' division label, the conference name alone when that equals the division Name. Within one
        ' conference it is that conference's name, and otherwise "interleague".
        If glMiscDB.Playoff = True Then
            mJunk = Trim(glPlayoff.Round(sSched.Round))
        ElseIf glTeamsDB(sSched.Team(0)).Div = glTeamsDB(sSched.Team(1)).Div Then
            Dim mJ1, mJ2 As String

            mJ1 = Trim(glConfDB(glTeamsDB(sSched.Team(0)).Conf).sName)
            mJ2 = Trim(glDivDB(glTeamsDB(sSched.Team(0)).Div).Name)
            If mJ1 = mJ2 Then
                mJunk = mJ1
            Else

                mJunk = mJ1 & " " & mJ2
            End If
        Else
            If glTeamsDB(sSched.Team(0)).Conf = glTeamsDB(sSched.Team(1)).Conf Then
                mJunk = Trim(glConfDB(glTeamsDB(sSched.Team(0)).Conf).sName)
            Else
                mJunk = "interleague"
            End If

        End If

        mT = mT & mJunk & " game "

        Dim w As Integer

        w = 0
        ' Team 1 is the winner only with the higher score; a tie is written with team 0 first.
        If sSched.Score(0, 1) > sSched.Score(0, 0) Then w = 1
        ' Games longer than 10 innings use "outlasted", others "overcame", and the inning count is
        ' added after 9. An 11-inning 4-3 game reads "X outlasted Y 4-3 after 11 innings."; a
        ' 10-inning game uses "overcame" but still adds "after 10 innings".
        If sSched.inn > 10 Then
            mT = mT & Trim(fGetNameT(sSched.Team(w))) & " outlasted "
        Else

            mT = mT & Trim(fGetNameT(sSched.Team(w))) & " overcame "
        End If
        mT = mT & Trim(fGetNameT(sSched.Team(1 - w)))

        mT = mT & " "
        mT = mT & Format(sSched.Score(0, w), "") & "-"
        If sSched.inn > 9 Then
            mT = mT & Format(sSched.Score(0, 1 - w), "") & " after " & Format(sSched.inn, "") & " innings."
        Else
            mT = mT & Format(sSched.Score(0, 1 - w), "") & "."
        End If


        fGetGOWDescription = mT

        sSched = Nothing
    End Function
    ''' <summary>
    ''' Writes one highlight, where sHighNo is an index into mHigh. It opens an untitled box that
    ''' the caller closes and uses the same picture rules as Show_Headline. The boxscore is named by
    ''' both index and week, e.g. highlightgame-3-7, so several highlights in one issue get separate
    ''' files.
    ''' </summary>
    Public Sub Show_Highlights(ByVal sHighNo As Integer)


        Dim i As Integer

        Dim TeamLO As String

        Dim mPictureIsARegularFile As String
        Dim mPictureIsARegularFileWeb As String

        Dim mPlayerP As String
        Box_Header("")
        Dim mT As Integer
        mT = mHigh(sHighNo).Team


        Dim mF2 As String
        Dim mF As String
        Dim mB As Boolean
        mB = True
        Select Case mHigh(sHighNo).type
            Case 31
                mB = False
            Case 22, 23

                If mHigh(sHighNo).Pitchers(2) > 0 Then
                    mB = False
                Else
                    ' Single-pitcher entries point UID at the pitcher so the picture lookup finds
                    ' him; the change stays in mHigh.
                    mHigh(sHighNo).UID = mHigh(sHighNo).Pitchers(1)

                End If

        End Select
        If mB = True Then


            mPictureIsARegularFile = ""

            ' The team is passed negated, as in the other highlight pictures.
            mPlayerP = fFindWebPPic(mHigh(sHighNo).UID, 0 - mT, mPictureIsARegularFile)
            mF = LCase(mPlayerP)
            mF = Replace(mF, " ", "-")
            mF = Replace(mF, "_", "-")
            If mPlayerP = "player.png" Or mPlayerP = "player_trans.png" Then
                If Dir(mAssetD & mF) = "" Then
                    FileCopy(glPath & "Pictures\" & mPlayerP, mAssetD & mF)
                End If
            Else
                If Dir(mAssetD & mF) = "" Then
                    FileCopy(glUserPath & "Pictures\players\" & mPictureIsARegularFile & mPlayerP, mAssetD & mF)
                End If


            End If

            glWebSR.Write("<img class=" & Chr(34) & "picplayer" & Chr(34) & " src=" & Chr(34) & "assets/" & mF & Chr(34) & "/>")
        End If


        glWebSR.Write("<p>" & fGetHeadlineDescription(mHigh(sHighNo)) & "</p>")

        glWebSR.Write("<div class=" & Chr(34) & "pogphoto" & Chr(34) & ">")

        ' The boxscore link is written only when the game loads.
        If fLoad_GA(mHigh(sHighNo).Game, , True) = True Then
            WebBoxscore(mAssetD, mAssetD & "assets\", "highlightgame-" & Format(sHighNo, "") & "-" & Format(mWeek, ""))
            glWebSR.Write("<a href=" & Chr(34) & "assets/highlightgame-" & Format(sHighNo, "") & "-" & Format(mWeek, "") & ".html" & Chr(34) & ">View Boxscore</a>")
        End If
        Div_Footer()
    End Sub
    ''' <summary>
    ''' Writes the headline banner for the top highlight, taking its text from fGetWeekly_INI under
    ''' a key chosen by type. Types other than 22, 31, 6, 10 and 1 leave the text empty.
    ''' </summary>
    Public Sub Week_HeadLine()
        Dim mC As String
        Dim mH As c_HighlightsDB
        mH = mHigh(mHighSort(1))
        Dim bGameOK As Boolean
        Dim mPit As c_PitchStats
        Select Case mH.type

            Case 22

                ' Type 22 with one pitcher loads the game to check his line for the winning side.
                ' A BF(0) of 27 selects "Perfect_H"; any other value, a failed load or no pitcher
                ' id selects "Hit0_H". A second pitcher selects "Hit0C_H".
                If mH.Pitchers(2) = 0 Then


                    bGameOK = fLoad_GA(mH.Game, , True)
                    If bGameOK = True Then
                        If mH.Pitchers(1) > 0 Then
                            Dim sT As Integer
                            sT = 0
                            ' Side 1 only when its score is higher, otherwise side 0.
                            If glGA(glData.RTSGame).Team(1).Score > glGA(glData.RTSGame).Team(0).Score Then
                                sT = 1
                            End If
                            ' fFindStatsP returns an empty line when it finds no match, so BF(0)
                            ' can be read without a null check.
                            mPit = fFindStatsP(sT, mH.Pitchers(1))
                            If mPit.BF(0) = 27 Then
                                mC = fGetWeekly_INI("Perfect_H", mHigh(mHighSort(1)), False)
                            Else
                                mC = fGetWeekly_INI("Hit0_H", mHigh(mHighSort(1)), False)
                            End If
                        Else
                            mC = fGetWeekly_INI("Hit0_H", mHigh(mHighSort(1)), False)
                        End If

                    Else
                        mC = fGetWeekly_INI("Hit0_H", mHigh(mHighSort(1)), False)
                    End If
                Else
                    mC = fGetWeekly_INI("Hit0C_H", mHigh(mHighSort(1)), False)
                End If
            Case 31
                mC = fGetWeekly_INI("TP_H", mHigh(mHighSort(1)), False)
            Case 6

                mC = fGetWeekly_INI("Cycle_H", mHigh(mHighSort(1)), False)

            Case 10

                mC = fGetWeekly_INI("GSWO_H", mHigh(mHighSort(1)), False)
            Case 1
                mC = fGetWeekly_INI("Hit_H", mHigh(mHighSort(1)), False)

        End Select
        mH = Nothing
        ' The banner is its own div with a titleheadline paragraph, closed at once.
        glWebSR.Write("<div id=" & Chr(34) & "headline" & Chr(34) & ">")
        glWebSR.Write("<p class=" & Chr(34) & "titleheadline" & Chr(34) & ">" & mC & "</p>")
        Div_Footer()

    End Sub
    ''' <summary>
    ''' Closes the most recently opened div; every header routine in this module depends on a
    ''' matching call.
    ''' </summary>
    Public Sub Div_Footer()
        glWebSR.Write("</div>")
    End Sub
    ''' <summary>
    ''' Opens a boxout div, with an h3 title unless sHeader is empty. The caller closes it with
    ''' Div_Footer.
    ''' </summary>
    Public Sub Box_Header(ByVal sHeader As String)
        glWebSR.Write("<div class=" & Chr(34) & "boxout" & Chr(34) & ">")
        If sHeader <> "" Then glWebSR.Write("<h3>" & sHeader & "</h3>")
    End Sub
    ''' <summary>
    ''' Opens a column div with the given id. A non-empty title gets its own boxout div, which is
    ''' closed here, so only the column div stays open.
    ''' </summary>
    Public Sub Column_Header(ByVal sID As String, ByVal sHeader As String)
        glWebSR.Write("<div id=" & Chr(34) & sID & Chr(34) & ">")

        If sHeader <> "" Then
            glWebSR.Write("<div class=" & Chr(34) & "boxout" & Chr(34) & ">")
            glWebSR.Write("<h2>" & sHeader & "</h2>")
            Div_Footer()
        End If
    End Sub
    ''' <summary>
    ''' Copies data\web\web-weekly.txt into the report line by line. Each line first goes through
    ''' ParseWeekly, which replaces its placeholders in place through ByRef.
    ''' </summary>
    Public Sub LoadWeekly(Optional ByVal Summary As Boolean = False, Optional ByVal Annual As Boolean = False)
        Dim h As String
        Dim fs As New IO.FileStream(glPath & "data\web\web-weekly.txt", IO.FileMode.OpenOrCreate, IO.FileAccess.Read)
        Dim mS As IO.StreamReader
        mS = New IO.StreamReader(fs)
        Do Until mS.EndOfStream
            h = mS.ReadLine
            ParseWeekly(h, Summary, Annual)
            glWebSR.Write(h)
        Loop

        mS.Close()
        fs.Close()
        mS = Nothing
        fs = Nothing
    End Sub
    ''' <summary>
    ''' Replaces the masthead placeholders in sText. #DATE# becomes the week's end date (month text,
    ''' day, year), or for Summary the date of the last schedule entry. #COST# becomes the cover
    ''' price. #ISSUE# becomes Annual, Awards Issue, Special Issue for week 0, or "Issue #" with the
    ''' week, tested in that order.
    ''' </summary>
    Public Sub ParseWeekly(ByRef sText As String, ByVal Summary As Boolean, ByVal Annual As Boolean)
        Dim Week As String
        Dim yString As String
        Week = fGetMonth(glWeek.Dates(0, 1)) & " " & Format(glWeek.Dates(1, 1), "") & ", " & Format(glWeek.Dates(2, 1), "")

        If Summary = True Then
            Week = fGetMonth(glScheduleDB(glScheduleDB.Count - 1).Month) & " " & Format(glScheduleDB(glScheduleDB.Count - 1).Day, "") & ", " & Format(glScheduleDB(glScheduleDB.Count - 1).Year, "")
        End If

        ' Cover price depends on the year: a 1965 week is 10¢, while a summary issue uses the
        ' higher scale below (1965 gives $1). &#162; is the HTML entity for ¢.
        Select Case glWeek.Dates(2, 1)
            Case Is <= 1920
                yString = "1&#162;"
            Case 1921 To 1930
                yString = "2&#162;"
            Case 1931 To 1940
                yString = "3&#162;"
            Case 1941 To 1950
                yString = "4&#162;"
            Case 1951 To 1960
                yString = "5&#162;"
            Case 1961 To 1970
                yString = "10&#162;"
            Case 1971 To 1980
                yString = "20&#162;"
            Case 1981 To 1990
                yString = "25&#162;"
            Case 1991 To 2000
                yString = "50&#162;"
            Case Else : yString = "$1"
        End Select
        ' The Summary price is keyed on the year of the last schedule entry, not on glWeek.
        If Summary = True Then
            Select Case glScheduleDB(glScheduleDB.Count - 1).Year
                Case Is <= 1920
                    yString = "10&#162;"
                Case 1921 To 1930
                    yString = "20&#162;"
                Case 1931 To 1940
                    yString = "30&#162;"
                Case 1941 To 1950
                    yString = "40&#162;"
                Case 1951 To 1960
                    yString = "50&#162;"
                Case 1961 To 1970
                    yString = "$1"
                Case 1971 To 1980
                    yString = "$2"
                Case 1981 To 1990
                    yString = "$2.50"
                Case 1991 To 2000
                    yString = "$5"
                Case Else : yString = "$10"
            End Select

        End If

        ' Only lines that contain a placeholder are changed; all other template lines pass through
        ' unchanged.
        If InStr(sText, "#ISSUE#") > 0 Then
            If Annual = True Then
                sText = Replace(sText, "#ISSUE#", "Annual")
            ElseIf Summary = True Then
                sText = Replace(sText, "#ISSUE#", "Awards Issue")
            ElseIf mWeek = 0 Then
                sText = Replace(sText, "#ISSUE#", "Special Issue")
            Else
                sText = Replace(sText, "#ISSUE#", "Issue #" & Format(mWeek, ""))
            End If
        End If
        If InStr(sText, "#DATE#") > 0 Then sText = Replace(sText, "#DATE#", Week)
        If InStr(sText, "#COST#") > 0 Then sText = Replace(sText, "#COST#", yString)
        ' The slogan line changes only for Summary issues, and Annual gets the longer wording.
        If InStr(sText, "Covering this Week in Replay Baseball") > 0 And Summary = True Then
            If Annual = True Then
                sText = Replace(sText, "Covering this Week in Replay Baseball", "Reviewing the Year in Replay Baseball")
            Else
                sText = Replace(sText, "Covering this Week in Replay Baseball", "The Year in Review")
            End If
        End If

    End Sub
    ''' <summary>
    ''' Rebuilds glTempStandings(team, 1 to 3) from the schedule. Column 1 holds games before the
    ''' week's start date, column 2 games inside the week, and column 3 every game through the
    ''' week's end. Columns 1 and 3 are then ranked within each division, and mGIW is set from
    ''' column 2.
    ''' </summary>
    Public Sub SetWeeklyStandings()
        Dim sG As Integer
        Dim mG As Integer
        Dim hG As Integer
        Dim r As Integer

        ' ReDim clears all three columns; row 0 and column 0 are not filled.
        ReDim glTempStandings(glTeamsDB.Count - 1, 3)
        For r = 1 To glTeamsDB.Count - 1
            glTempStandings(r, 1) = New c_StandingsDB
            glTempStandings(r, 2) = New c_StandingsDB
            glTempStandings(r, 3) = New c_StandingsDB
        Next

        Dim mSched As c_ScheduleDB
        ' The schedule must be in date order, because the loop stops at the first game after the
        ' week's end.
        For sG = 1 To glScheduleDB.Count - 1
            mSched = glScheduleDB(sG)
            mG = 2
            If mSched.Month < glWeek.Dates(0, 0) Then mG = 1
            If mSched.Month = glWeek.Dates(0, 0) Then
                If mSched.Day < glWeek.Dates(1, 0) Then mG = 1
            End If

            If mSched.Month > glWeek.Dates(0, 1) Then Exit For
            If mSched.Month = glWeek.Dates(0, 1) Then
                If mSched.Day > glWeek.Dates(1, 1) Then Exit For
            End If
            hG = 0
            ' Team 1 wins only with the higher score; equal scores count as a win for team 0.
            If mSched.Score(0, 1) > mSched.Score(0, 0) Then hG = 1
            If mG = 1 Then
                glTempStandings(mSched.Team(hG), 1).W = glTempStandings(mSched.Team(hG), 1).W + 1
                glTempStandings(mSched.Team(1 - hG), 1).l = glTempStandings(mSched.Team(1 - hG), 1).l + 1
                ' Before the week only runs scored are added. Column 2 also gets runs allowed,
                ' which Show_TOW reads.
                glTempStandings(mSched.Team(0), 1).RW = glTempStandings(mSched.Team(0), 1).RW + mSched.Score(0, 0)
                glTempStandings(mSched.Team(1), 1).RW = glTempStandings(mSched.Team(1), 1).RW + mSched.Score(0, 1)

                glTempStandings(mSched.Team(hG), 3).W = glTempStandings(mSched.Team(hG), 3).W + 1
                glTempStandings(mSched.Team(1 - hG), 3).l = glTempStandings(mSched.Team(1 - hG), 3).l + 1
                glTempStandings(mSched.Team(0), 3).RW = glTempStandings(mSched.Team(0), 3).RW + mSched.Score(0, 0)
                glTempStandings(mSched.Team(1), 3).RW = glTempStandings(mSched.Team(1), 3).RW + mSched.Score(0, 1)

                ' PCT is recomputed after each game as W / (W + L): 7 wins and 3 losses give 0.7.
                glTempStandings(mSched.Team(0), 1).PCT = glTempStandings(mSched.Team(0), 1).W / (glTempStandings(mSched.Team(0), 1).W + glTempStandings(mSched.Team(0), 1).l)
                glTempStandings(mSched.Team(1), 1).PCT = glTempStandings(mSched.Team(1), 1).W / (glTempStandings(mSched.Team(1), 1).W + glTempStandings(mSched.Team(1), 1).l)


                glTempStandings(mSched.Team(0), 3).PCT = glTempStandings(mSched.Team(0), 3).W / (glTempStandings(mSched.Team(0), 3).W + glTempStandings(mSched.Team(0), 3).l)
                glTempStandings(mSched.Team(1), 3).PCT = glTempStandings(mSched.Team(1), 3).W / (glTempStandings(mSched.Team(1), 3).W + glTempStandings(mSched.Team(1), 3).l)


            End If
            If mG = 2 Then
                glTempStandings(mSched.Team(hG), 2).W = glTempStandings(mSched.Team(hG), 2).W + 1
                glTempStandings(mSched.Team(1 - hG), 2).l = glTempStandings(mSched.Team(1 - hG), 2).l + 1

                glTempStandings(mSched.Team(0), 2).RW = glTempStandings(mSched.Team(0), 2).RW + mSched.Score(0, 0)
                glTempStandings(mSched.Team(1), 2).RW = glTempStandings(mSched.Team(1), 2).RW + mSched.Score(0, 1)
                glTempStandings(mSched.Team(0), 2).RL = glTempStandings(mSched.Team(0), 2).RL + mSched.Score(0, 1)
                glTempStandings(mSched.Team(1), 2).RL = glTempStandings(mSched.Team(1), 2).RL + mSched.Score(0, 0)

                glTempStandings(mSched.Team(hG), 3).W = glTempStandings(mSched.Team(hG), 3).W + 1
                glTempStandings(mSched.Team(1 - hG), 3).l = glTempStandings(mSched.Team(1 - hG), 3).l + 1

                glTempStandings(mSched.Team(0), 3).RW = glTempStandings(mSched.Team(0), 3).RW + mSched.Score(0, 0)
                glTempStandings(mSched.Team(1), 3).RW = glTempStandings(mSched.Team(1), 3).RW + mSched.Score(0, 1)


                glTempStandings(mSched.Team(0), 2).PCT = glTempStandings(mSched.Team(0), 2).W / (glTempStandings(mSched.Team(0), 2).W + glTempStandings(mSched.Team(0), 2).l)
                glTempStandings(mSched.Team(1), 2).PCT = glTempStandings(mSched.Team(1), 2).W / (glTempStandings(mSched.Team(1), 2).W + glTempStandings(mSched.Team(1), 2).l)


                glTempStandings(mSched.Team(0), 3).PCT = glTempStandings(mSched.Team(0), 3).W / (glTempStandings(mSched.Team(0), 3).W + glTempStandings(mSched.Team(0), 3).l)
                glTempStandings(mSched.Team(1), 3).PCT = glTempStandings(mSched.Team(1), 3).W / (glTempStandings(mSched.Team(1), 3).W + glTempStandings(mSched.Team(1), 3).l)

            End If
            mSched = Nothing
        Next

        Dim i As Integer, iD As Integer
        ' Column 2 is not ranked; only columns 1 and 3 get DivPos and GB.
        For i = 1 To glDivDB.Count - 1
            SortDiv_Web(i, 1)
            SortDiv_Web(i, 3)
        Next
        Dim IT As Integer
        mGIW = 0
        For IT = 1 To glTeamsDB.Count - 1
            mGIW = mGIW + glTempStandings(IT, 2).W + glTempStandings(IT, 2).l
        Next
        ' Regular season: the sum of weekly W + L over all teams, divided by the number of teams
        ' and halved, which equals games played divided by teams. 30 games among 10 teams give 60
        ' / 10 / 2 = 3.
        If glMiscDB.Playoff = False Then
            mGIW = mGIW / (glTeamsDB.Count - 1) / 2
        Else
            ' The playoffs use a fixed value: a total of 60 to 80 weekly decisions gives 4,
            ' anything else 3. A total of exactly 60 falls into the first case.
            Select Case mGIW
                Case 60 To 80
                    mGIW = 4
                Case 40 To 60
                    mGIW = 3
                Case Else : mGIW = 3
            End Select
        End If


    End Sub
    ''' <summary>
    ''' Ranks the teams of division sDiv in column sWhich of glTempStandings and sets DivPos, GB,
    ''' GBAhead and Elim.
    ''' </summary>
    Public Sub SortDiv_Web(ByVal sDiv As Integer, ByVal sWhich As Integer)

        'Sort teams
        Dim mTeamSort(0) As Integer

        Dim sT As Integer
        Dim i As Integer
        Dim b As Boolean
        Dim h As Boolean
        Dim g As Integer
        Dim w As Integer
        Dim l As Integer

        Dim mW As Integer
        Dim ml As Integer

        Dim mS As Integer
        Dim mG As Integer

        mG = 0
        ' mG is the largest Games(0) over all teams and is the base for the Elim count.
        For sT = 1 To glTeamsDB.Count - 1
            If glTeamGamesDB(sT).Games(0) > mG Then mG = glTeamGamesDB(sT).Games(0)
        Next
        For sT = 1 To glTeamsDB.Count - 1
            If glTeamsDB(sT).Div = sDiv Then
                g = g + 1
                ReDim Preserve mTeamSort(g)
                mTeamSort(g) = sT
            End If
        Next

        ' Bubble sort until a pass makes no swap: higher PCT first, and fewer losses first when
        ' PCT is equal.
        Do Until b = True
            b = True
            For i = 1 To g - 1
                h = False
                If glTempStandings(mTeamSort(i), sWhich).PCT < glTempStandings(mTeamSort(i + 1), sWhich).PCT Then
                    h = True
                End If
                If glTempStandings(mTeamSort(i), sWhich).PCT = glTempStandings(mTeamSort(i + 1), sWhich).PCT Then
                    If glTempStandings(mTeamSort(i), sWhich).l > glTempStandings(mTeamSort(i + 1), sWhich).l Then
                        h = True
                    End If
                End If
                If h = True Then
                    b = False
                    l = mTeamSort(i)
                    mTeamSort(i) = mTeamSort(i + 1)
                    mTeamSort(i + 1) = l
                End If
            Next
        Loop

        ' mS ends as the best wins-minus-losses in the division; the search starts from a floor of
        ' -50.
        mS = -50


        For i = 1 To g
            If glTempStandings(mTeamSort(i), sWhich).W - glTempStandings(mTeamSort(i), sWhich).l > mS Then
                mS = glTempStandings(mTeamSort(i), sWhich).W - glTempStandings(mTeamSort(i), sWhich).l
            End If
        Next

        For i = 1 To g
            glTempStandings(mTeamSort(i), sWhich).DivPos = i
            If i = 1 Then
                mW = glTempStandings(mTeamSort(i), sWhich).W
                ml = glTempStandings(mTeamSort(i), sWhich).l
                ' GB = (best difference − own difference) / 2: with a best of 10-4 (6), a team at
                ' 8-5 (3) is 1.5 back. The PCT leader can show a GB above 0 when another team has
                ' a larger difference.
                glTempStandings(mTeamSort(i), sWhich).GB = (mS - (glTempStandings(mTeamSort(i), sWhich).W - glTempStandings(mTeamSort(i), sWhich).l)) / 2
                glTempStandings(mTeamSort(i), sWhich).GBAhead = 0
                glTempStandings(mTeamSort(i), sWhich).Elim = 0
            Else
                glTempStandings(mTeamSort(i), sWhich).GB = (mS - (glTempStandings(mTeamSort(i), sWhich).W - glTempStandings(mTeamSort(i), sWhich).l)) / 2
                glTempStandings(mTeamSort(i), sWhich).GBAhead = 0
                If i = 2 Then
                    ' The leader's GBAhead is the second team's GB negated.
                    glTempStandings(mTeamSort(1), sWhich).GBAhead = -glTempStandings(mTeamSort(i), sWhich).GB
                End If
                ' Elim = mG + 1 − (own losses + leader's wins): mG 162, a leader with 90 wins and
                ' a team with 70 losses give 3.
                glTempStandings(mTeamSort(i), sWhich).Elim = mG + 1 - (glTempStandings(mTeamSort(i), sWhich).l + mW)
            End If
        Next
        If g > 1 Then
            ' When the top two share a PCT, the leader takes the second team's Elim.
            If glTempStandings(mTeamSort(1), sWhich).PCT = glTempStandings(mTeamSort(2), sWhich).PCT Then
                glTempStandings(mTeamSort(1), sWhich).Elim = glTempStandings(mTeamSort(2), sWhich).Elim
            End If
        End If

    End Sub
    ''' <summary>
    ''' Copies the static page images into sD when they are missing and always replaces weekly.css
    ''' with the program's copy. Any exception restarts the sequence, up to 10 tries. Files copied
    ''' on an earlier try are skipped by the Dir checks, and an error on the tenth try ends the loop
    ''' without being reported.
    ''' </summary>
    Public Sub SaveAssets(ByVal sD As String)
        Dim mF As String
        Dim mF2 As String
        Dim mText As String
        Dim mC As Integer
        Dim bB As Boolean


        Do

            mC = mC + 1
            bB = True
            Try
                If Dir(sD & "background-newspaper.gif", vbNormal) = "" Then
                    FileCopy(glPath & "Pictures\web\background-newspaper.gif", sD & "background-newspaper.gif")
                End If
                If Dir(sD & "roundup-masthead.png", vbNormal) = "" Then
                    FileCopy(glPath & "Pictures\web\roundup-masthead.png", sD & "roundup-masthead.png")
                End If
                If Dir(sD & "ball-icon.png", vbNormal) = "" Then
                    FileCopy(glPath & "Pictures\web\ball-icon.png", sD & "ball-icon.png")
                End If
                If Dir(sD & "weekly-line.jpg", vbNormal) = "" Then
                    FileCopy(glPath & "Pictures\web\weekly-line.jpg", sD & "weekly-line.jpg")
                End If
                If Dir(sD & "weekly-line2.jpg", vbNormal) = "" Then
                    FileCopy(glPath & "Pictures\web\weekly-line2.jpg", sD & "weekly-line2.jpg")
                End If

                If Dir(sD & "bodyback.jpg", vbNormal) = "" Then
                    FileCopy(glPath & "Pictures\web\bodyback.jpg", sD & "bodyback.jpg")
                End If

                ' weekly.css is deleted first, so the copy below always replaces it.
                KillFile(sD & "weekly.css")

                If Dir(sD & "weekly.css", vbNormal) = "" Then
                    FileCopy(glPath & "data\web\weekly.css", sD & "weekly.css")
                End If
            Catch
                bB = False
            End Try
        Loop Until bB = True Or mC = 10
    End Sub

    ''' <summary>
    ''' Rebuilds the week's highlight list from glHighlightsDB. Each entry whose game is in this
    ''' week gets a rank stored in DayNumber, where 1 is the highest, and mHighSort is then ordered
    ''' by that rank.
    ''' </summary>
    Public Sub SetHighlightsW()
        Dim mG As Integer
        Dim mT As Integer
        Dim bC As Boolean
        Dim mH As Integer
        Dim sH As Integer


        ' Slot 0 is an empty placeholder so that entries are 1-based.
        mHigh.Clear()
        mHigh.Add(New c_HighlightsDB)
        ReDim mHighSort(0)
        mNoHigh = 0
        ' glHighlightsDB is read from index 0, and entries with Game 0 are skipped.
        For mG = 0 To glHighlightsDB.Count - 1

            With glHighlightsDB(mG)
                If .Game > 0 Then
                    If fWeekGameOK(.Game) = True Then

                        mT = 0

                        ' Rank table: type 22 = 1, 31 = 2, 6 = 3, 10 = 4, 1 with Stat over 5 = 5,
                        ' 5 with Stat over 7 = 6, 25 with Stat over 13 = 7, 2 with Stat over 2 =
                        ' 8, 3 with Stat over 2 = 9, 23 with a single pitcher = 9, and 4 = 10. Any
                        ' other type, or a Stat at or below its limit, leaves 0 and excludes the
                        ' entry.
                        Select Case .type
                            Case 22
                                mT = 1
                            Case 31
                                mT = 2
                            Case 6
                                mT = 3
                            Case 10
                                mT = 4
                            Case 1
                                If .Stat > 5 Then
                                    mT = 5
                                End If

                            Case 5
                                If .Stat > 7 Then
                                    mT = 6
                                End If
                            Case 4
                                mT = 10
                            Case 25
                                If .Stat > 13 Then
                                    mT = 7
                                End If

                            Case 2
                                If .Stat > 2 Then mT = 8
                            Case 3
                                If .Stat > 2 Then mT = 9
                            Case Is = 23
                                If .Pitchers(2) = 0 Then mT = 9

                            Case 7


                            Case 8


                            Case 9


                            Case 24


                        End Select
                        If mT > 0 Then
                            mNoHigh = mNoHigh + 1
                            ' The added placeholder is replaced at once by the glHighlightsDB
                            ' entry at the same index.
                            mHigh.Add(New c_HighlightsDB)
                            ReDim Preserve mHighSort(mNoHigh)
                            mHigh(mNoHigh) = glHighlightsDB(mG)

                            mHighSort(mNoHigh) = mNoHigh
                            mHigh(mNoHigh).DayNumber = mT


                        End If
                    End If
                End If
            End With
        Next

        ' Bubble sort on the index list only. Equal ranks are never swapped, so ties keep their
        ' glHighlightsDB order.
        Do
            bC = True
            For mH = 1 To mNoHigh - 1
                If mHigh(mHighSort(mH)).DayNumber > mHigh(mHighSort(mH + 1)).DayNumber Then
                    sH = mHighSort(mH)
                    mHighSort(mH) = mHighSort(mH + 1)
                    mHighSort(mH + 1) = sH
                    bC = False

                End If
            Next
        Loop Until bC = True
    End Sub

    ''' <summary>
    ''' Returns the batting line of the player with UID sUID on side sT of the loaded game, mapping
    ''' each line's id through BatRosterID to glBattersDB. When nothing matches, the function
    ''' returns its default, Nothing.
    ''' </summary>
    Public Function fFindStatsB(ByVal sT As Integer, ByVal sUID As Integer) As c_BatStats
        Dim i As Integer
        For i = 1 To glGA(glData.RTSGame).Team(sT).BatStats.Count - 1
            If glBattersDB(glGA(glData.RTSGame).Team(sT).BatRosterID(glGA(glData.RTSGame).Team(sT).BatStats(i).id)).UID = sUID Then
                fFindStatsB = glGA(glData.RTSGame).Team(sT).BatStats(i)
                Exit Function
            End If
        Next

    End Function

    ''' <summary>
    ''' Pitching version of fFindStatsB. It starts from a new, empty c_PitchStats, so a missing
    ''' pitcher yields an empty line rather than Nothing.
    ''' </summary>
    Public Function fFindStatsP(ByVal sT As Integer, ByVal sUID As Integer) As c_PitchStats
        Dim i As Integer
        fFindStatsP = New c_PitchStats
        For i = 1 To glGA(glData.RTSGame).Team(sT).PitchStats.Count - 1
            If glPitchersDB(glGA(glData.RTSGame).Team(sT).PitchRosterID(glGA(glData.RTSGame).Team(sT).PitchStats(i).id)).UID = sUID Then
                fFindStatsP = glGA(glData.RTSGame).Team(sT).PitchStats(i)
                Exit Function
            End If
        Next

    End Function

    ''' <summary>
    ''' Writes the week's five best and five worst qualified hitters by Data(15). The "Who's Hot"
    ''' box opened by the caller is closed here. The "and Who's Not" box opened later in the routine
    ''' is left for the caller to close.
    ''' </summary>
    Public Sub Show_HotHitters()
        Dim mHotL As String
        Dim HotL As String
        Dim OH As Integer
        Dim [OF] As String
        Dim i As Integer
        Dim mBB() As Single

        Dim bB As Boolean
        Dim m As Single
        Dim bB2 As Boolean
        Dim ts() As String

        Dim s As Integer
        Dim mSort As Integer

        ' Weekly is on only for this query, so the splits cover just the week.
        glRep.Weekly = True
        glRep.Report = 1
        GetBatStats()
        glRep.Weekly = False
        ' The minimum Data(25) is 4 × mGIW, rounded by Math.Round's default round-to-even rule but
        ' never below 4: mGIW 3 gives 12, and 0.75 gives 3, raised to 4.
        mSort = Math.Round(4 * mGIW)
        If mSort < 4 Then mSort = 4
        ReDim mBB(0)

        For i = 1 To glSplitStats.Count - 1
            If glSplitStats(i).Data(25) >= mSort Then
                OH = OH + 1
                ReDim Preserve mBB(OH)
                mBB(OH) = i
            End If
        Next

        ' Sorts descending on Data(15), with fewer Data(4) first on ties. mBB holds split row
        ' indexes.
        Do
            bB2 = True
            For i = 1 To OH - 1
                bB = False

                If glSplitStats(mBB(i)).Data(15) < glSplitStats(mBB(i + 1)).Data(15) Then bB = True
                If glSplitStats(mBB(i)).Data(15) = glSplitStats(mBB(i + 1)).Data(15) Then
                    If glSplitStats(mBB(i)).Data(4) > glSplitStats(mBB(i + 1)).Data(4) Then bB = True
                End If
                If bB = True Then
                    m = mBB(i)
                    mBB(i) = mBB(i + 1)
                    mBB(i + 1) = m
                    bB2 = False
                End If
            Next
        Loop Until bB2 = True


        glWebSR.Write("<table " & fClassName("hot") & " width=" & Chr(34) & "100%" & Chr(34) & " border=" & Chr(34) & "0" & Chr(34) & " cellspacing=" & Chr(34) & "0" & Chr(34) & ">")
        glWebSR.Write("<thead>")

        glWebSR.Write("</thead>")

        glWebSR.Write("<tbody>")
        Dim oy As Integer
        oy = 5
        ' At most five rows, and fewer when fewer hitters qualify.
        If OH < 5 Then oy = OH


        For i = 1 To oy
            glWebSR.Write("<tr>")


            glWebSR.Write("<td " & fClassName("hotl") & ">" & Format(i, "") & ".</td>")


            ' Name from the UID record held in Data(1).
            HotL = Trim(glUIDDB(glSplitStats(mBB(i)).Data(1)).cName) & " " & Trim(glUIDDB(glSplitStats(mBB(i)).Data(1)).sName)

            Dim mStreakStr As String


            mStreakStr = ""
            ' Each nonzero entry in Data(36) to Data(40) is passed through fGetSNameT, and the
            ' results are joined with "/".
            For s = 36 To 40
                If glSplitStats(mBB(i)).Data(s) > 0 Then
                    If mStreakStr = "" Then
                        mStreakStr = fGetSNameT(glSplitStats(mBB(i)).Data(s))
                    Else
                        mStreakStr = mStreakStr & "/" & fGetSNameT(glSplitStats(mBB(i)).Data(s))
                    End If
                End If


            Next
            HotL = HotL & " " & mStreakStr
            glWebSR.Write("<td " & fClassName("hotc_hot") & ">" & HotL & "</td>")
            glWebSR.Write("<td " & fClassName("hotr_hot") & ">" & Format(glSplitStats(mBB(i)).Data(15), "#.000") & "</td>")
            ' Shown as Data(6)-Data(4), e.g. 9-21.
            glWebSR.Write("<td " & fClassName("hotr_hot") & ">" & Format(glSplitStats(mBB(i)).Data(6), "") & "-" & Format(glSplitStats(mBB(i)).Data(4), "") & "</td>")

            glWebSR.Write("</tr>")

        Next



        glWebSR.Write("</tbody>")

        glWebSR.Write("</table>")
        Div_Footer()


        'Now the cold starters
        Box_Header("and Who's Not")
        glWebSR.Write("<table " & fClassName("hot") & " width=" & Chr(34) & "100%" & Chr(34) & " border=" & Chr(34) & "0" & Chr(34) & " cellspacing=" & Chr(34) & "0" & Chr(34) & ">")
        glWebSR.Write("<thead>")

        glWebSR.Write("</thead>")

        glWebSR.Write("<tbody>")
        ' The cold list reads the sorted list from the bottom, numbered from 1: with 12 qualifiers
        ' it shows rows 12 down to 8. With 5 or fewer it covers the same players as the hot list,
        ' and with none the loop does not run.
        oy = OH - 4
        If oy < 1 Then oy = 1

        For i = OH To oy Step -1
            glWebSR.Write("<tr>")
            glWebSR.Write("<td " & fClassName("hotl") & ">" & Format(OH + 1 - i, "") & ".</td>")

            HotL = Trim(glUIDDB(glSplitStats(mBB(i)).Data(1)).cName) & " " & Trim(glUIDDB(glSplitStats(mBB(i)).Data(1)).sName)

            Dim mStreakStr As String


            mStreakStr = ""

            For s = 36 To 40

                If glSplitStats(mBB(i)).Data(s) > 0 Then

                    If mStreakStr = "" Then
                        mStreakStr = fGetSNameT(glSplitStats(mBB(i)).Data(s))
                    Else
                        mStreakStr = mStreakStr & "/" & fGetSNameT(glSplitStats(mBB(i)).Data(s))
                    End If
                End If


            Next
            HotL = HotL & " " & mStreakStr
            glWebSR.Write("<td " & fClassName("hotc_hot") & ">" & HotL & "</td>")

            glWebSR.Write("<td " & fClassName("hotr_hot") & ">" & Format(glSplitStats(mBB(i)).Data(15), "#.000") & "</td>")


            glWebSR.Write("<td " & fClassName("hotr_hot") & ">" & Format(glSplitStats(mBB(i)).Data(6), "") & "-" & Format(glSplitStats(mBB(i)).Data(4), "") & "</td>")


            glWebSR.Write("</tr>")

        Next


        glWebSR.Write("</tbody>")

        glWebSR.Write("</table>")




    End Sub

    ''' <summary>
    ''' Finds current and season-best streaks in the game log glLogB and writes the five longest
    ''' current ones with a season-best note. Rows are read in log order, so the log must be
    ''' chronological for the streaks to count correctly.
    ''' </summary>
    Public Sub SetStreaks()

        Dim i, s As Integer
        Dim b As Boolean
        Dim mHP(0) As Integer
        Dim mP, mG As Integer
        Dim bG As Boolean
        Dim b2 As Boolean
        Dim mD As Integer, mD2 As Integer
        Dim OH As Integer
        Dim m As Integer
        Dim HotL As String
        Dim bn As Integer
        Dim mTeam As Integer
        Dim mTeamString As String
        Dim mTS2 As String


        ' One row per glUIDDB entry; the columns are described at mStreaks.
        ReDim mStreaks(glUIDDB.Count - 1, 7)  'Player start . end

        ' The season best is cleared on every call and rebuilt from the whole log.
        mBestStreak(0) = 0
        mBestStreak(1) = 0
        mBestStreak(2) = 0
        mBestStreak(3) = 0
        mBestStreak(4) = 0
        mBestStreak(5) = 0
        mBestStreak(6) = 0
        mBestStreak(7) = 0

        For i = 1 To glLogB.Count - 1
            mP = glLogB(i).Data(2)
            bG = True
            ' Rows with a Data(25) of 0, or whose game falls after the week's end, are ignored.
            If glLogB(i).Data(25) = 0 Then bG = False
            With glScheduleDB(glLogB(i).Data(1))
                ' Data(53) picks team 0 or team 1 of the scheduled game.
                mTeam = .Team(glLogB(i).Data(53))
                If .Month > glWeek.Dates(0, 1) Then bG = False
                If .Month = glWeek.Dates(0, 1) Then
                    If .Day > glWeek.Dates(1, 1) Then bG = False
                End If
            End With
            If bG = True Then
                ' A game with Data(4) + Data(20) above 0 and Data(6) of 0 ends the streak. The
                ' streak is compared with the best so far and then reset; the test is strict, so
                ' an earlier streak keeps the title on a tie. A row with Data(6) above 0 extends
                ' the streak, and a row with all three at 0 leaves it unchanged.
                If glLogB(i).Data(4) + glLogB(i).Data(20) > 0 And (glLogB(i).Data(6) = 0) Then
                    If mStreaks(mP, 3) > mBestStreak(3) Then
                        mBestStreak(0) = mP
                        mBestStreak(1) = mStreaks(mP, 1)
                        mBestStreak(2) = glLogB(i).Data(1)
                        mBestStreak(3) = mStreaks(mP, 3)
                        mBestStreak(4) = mStreaks(mP, 4)
                        mBestStreak(5) = mStreaks(mP, 5)
                        mBestStreak(6) = mStreaks(mP, 6)
                        mBestStreak(7) = mStreaks(mP, 7)

                    End If
                    mStreaks(mP, 1) = 0

                    mStreaks(mP, 2) = 0
                    mStreaks(mP, 3) = 0

                Else
                    If glLogB(i).Data(6) > 0 Then
                        ' The first game of a new streak is recorded once, while column 1 is still
                        ' 0.
                        If mStreaks(mP, 1) = 0 Then mStreaks(mP, 1) = glLogB(i).Data(1)
                        mStreaks(mP, 3) = mStreaks(mP, 3) + 1
                        ' The team goes into the first free slot from 4 to 7 unless it is already
                        ' there. A fifth team is not recorded.
                        For m = 4 To 7
                            If mStreaks(mP, m) = mTeam Then
                                Exit For
                            ElseIf mStreaks(mP, m) = 0 Then
                                mStreaks(mP, m) = mTeam
                                Exit For
                            End If
                        Next

                    End If
                End If
            End If
        Next



        ' Streaks still running are also compared with the season best, so the best can be a
        ' current one. They are then collected in mHP for ranking. The end game in mBestStreak(2)
        ' is not set by this pass.
        For i = 1 To glUIDDB.Count - 1
            If mStreaks(i, 3) > 0 Then
                If mStreaks(i, 3) > mBestStreak(3) Then
                    mBestStreak(0) = i
                    mBestStreak(1) = mStreaks(i, 1)
                    mBestStreak(3) = mStreaks(i, 3)
                    mBestStreak(4) = mStreaks(i, 4)
                    mBestStreak(5) = mStreaks(i, 5)
                    mBestStreak(6) = mStreaks(i, 6)
                    mBestStreak(7) = mStreaks(i, 7)

                End If
                OH = OH + 1
                ReDim Preserve mHP(OH)
                mHP(OH) = i
            End If
        Next



        ' Descending bubble sort by current length.
        Do
            b2 = True
            For i = 1 To OH - 1

                If mStreaks(mHP(i), 3) < mStreaks(mHP(i + 1), 3) Then
                    mG = mHP(i)
                    mHP(i) = mHP(i + 1)
                    mHP(i + 1) = mG
                    b2 = False
                End If
            Next

        Loop Until b2 = True


        ' With no current streak, nothing is written and the box keeps only its title.
        If OH > 0 Then
            glWebSR.Write("<table " & fClassName("hot") & " width=" & Chr(34) & "100%" & Chr(34) & " border=" & Chr(34) & "0" & Chr(34) & " cellspacing=" & Chr(34) & "0" & Chr(34) & ">")
            glWebSR.Write("<thead>")

            glWebSR.Write("</thead>")

            glWebSR.Write("<tbody>")
            s = 5
            If OH < 5 Then s = OH

            ' When the leading current streak is not the season best, the note names the best
            ' streak's player, teams and length.
            If mHP(1) <> mBestStreak(0) Or mBestStreak(3) <> mStreaks(mHP(1), 3) Then
                HotL = Trim(glUIDDB(mBestStreak(0)).cName) & " " & Trim(glUIDDB(mBestStreak(0)).sName)
                mTeamString = ""


                For m = 4 To 7
                    If mBestStreak(m) > 0 Then
                        If mTeamString = "" Then
                            mTeamString = fGetSNameT(mBestStreak(m))
                        Else
                            mTeamString = mTeamString & "/" & fGetSNameT(mBestStreak(m))
                        End If
                    End If

                Next
                HotL = HotL & " " & mTeamString
                mTS2 = "Season Best: " & HotL & " (" & Format(mBestStreak(3), "") & ")"

            End If


            For i = 1 To s

                glWebSR.Write("<tr>")
                glWebSR.Write("<td " & fClassName("hotl") & ">" & Format(i, "") & ".</td>")
                HotL = Trim(glUIDDB(mHP(i)).cName) & " " & Trim(glUIDDB(mHP(i)).sName)
                mTeamString = ""


                For m = 4 To 7
                    If mStreaks(mHP(i), m) > 0 Then

                        If mTeamString = "" Then
                            mTeamString = fGetSNameT(mStreaks(mHP(i), m))
                        Else
                            mTeamString = mTeamString & "/" & fGetSNameT(mStreaks(mHP(i), m))
                        End If
                    End If


                Next
                HotL = HotL & " " & mTeamString
                ' A current streak that is the season best is starred, and the note becomes the
                ' star legend.
                If mHP(i) = mBestStreak(0) And mBestStreak(3) = mStreaks(mHP(i), 3) Then
                    HotL = HotL & "*"

                    mTS2 = "* best of the season"
                End If
                glWebSR.Write("<td " & fClassName("hotc") & ">" & HotL & "</td>")
                glWebSR.Write("<td " & fClassName("hotr") & ">" & Format(mStreaks(mHP(i), 3), "") & "</td>")
                glWebSR.Write("</tr>")
            Next



            glWebSR.Write("</tbody>")

            glWebSR.Write("</table>")
            glWebSR.Write("<p>" & mTS2 & "</p>")

        End If

    End Sub

    ''' <summary>
    ''' Builds the text for a highlight from a template and loads its game into
    ''' glGA(glData.RTSGame). The template comes from fGetWeekly_INI, or from
    ''' Display_replay_teamSummary.fGetTeam_INI when bTeam is set, under a key made from the type
    ''' plus "-Win" or "-Lose". Placeholders are filled from the game, the player's lines and
    ''' season-to-date stats. A failed load returns Nothing, which writes as empty text when
    ''' concatenated.
    ''' </summary>
    Public Function fGetHeadlineDescription(ByVal sHigh As c_HighlightsDB, Optional ByVal bTeam As Boolean = False) As String
        Dim sPName, sPLast, sPFirst, sT1 As String
        Dim sPname2 As String
        Dim sMultPname As String
        Dim sPInn As String
        Dim sPInnTH_Into, sPInnTH, sPInn2 As String
        Dim sPEvent As String
        Dim sPEventInn As String
        Dim sT2 As Boolean


        Dim sTeam As String
        Dim sOpp As String
        Dim sScore As String

        Dim mPark, mDay As String

        Dim sPos, sT As Integer
        Dim i As Integer
        Dim mG As Integer

        Dim mDate As Integer
        Dim mDateP As Integer
        Dim mDate2(3, 3) As Integer

        Dim mBS As c_BatStats
        Dim mPS As c_PitchStats
        Dim mCasjString As String

        mBS = New c_BatStats
        mPS = New c_PitchStats

        sT2 = fLoad_GA(sHigh.Game, , True)
        If sT2 = False Then Exit Function


        ' sPos is the side of the highlight's team and sT the winning side, which is 1 only with
        ' the higher score. The score is written winner first, so 2-5 becomes 5-2.
        sPos = 1
        If glGA(glData.RTSGame).Team(0).id = sHigh.Team Then sPos = 0
        sTeam = fGetNameT(glGA(glData.RTSGame).Team(sPos).id)
        sOpp = fGetNameT(glGA(glData.RTSGame).Team(1 - sPos).id)
        sT = 0
        sScore = Format(glGA(glData.RTSGame).Team(0).Score, "") & "-" & Format(glGA(glData.RTSGame).Team(1).Score, "")
        If glGA(glData.RTSGame).Team(1).Score > glGA(glData.RTSGame).Team(0).Score Then
            sT = 1
            sScore = Format(glGA(glData.RTSGame).Team(1).Score, "") & "-" & Format(glGA(glData.RTSGame).Team(0).Score, "")
        End If


        ' The template suffix follows whether the highlight's team won.
        If sT = sPos Then
            mCasjString = "-Win"
        Else
            mCasjString = "-Lose"
        End If

        mPark = fGetScheduleParkN(sHigh.Game)
        mDay = fGetDayString(glScheduleDB(sHigh.Game))


        Dim mDayOnly As String
        ' Month name and fGetTH of the day, used for *DATE*.
        mDayOnly = fGetMonthName(glScheduleDB(sHigh.Game).Month) & " " & fGetTH(glScheduleDB(sHigh.Game).Day)

        Select Case sHigh.type
            Case 10
                sPLast = Trim(glUIDDB(sHigh.UID).sName)
                sPName = Trim(glUIDDB(sHigh.UID).cName)
                If bTeam = False Then
                    sPInn = fGetWeekly_INI("GSWO", sHigh, True)
                Else
                    sPInn = Display_replay_teamSummary.fGetTeam_INI("GSWO", sHigh, True)
                End If


                ' mDate (batters) or mDateP (pitchers) holds the player's stats id; a nonzero
                ' value triggers the season-stats lookup further down.
                mDate = glUIDDB(sHigh.UID).BatID
                mBS = fFindStatsB(sPos, sHigh.UID)

                ' Inning of the game's last play, used for *INNING*.
                sPInnTH = fGetTH(glGA(glData.RTSGame).PBP(glGA(glData.RTSGame).PBP.Count - 1).Inns)
            Case 22
                ' With one pitcher, the key is Perfect when he faced exactly 27 batters, otherwise
                ' Hit0 with win or lose. With more pitchers, the names are joined as "A and B" or
                ' "A, B and C" for *MULTIPLAYERS*, and the Hit0Comb key is used.
                If sHigh.Pitchers(2) = 0 Then


                    sPLast = Trim(glUIDDB(sHigh.Pitchers(1)).sName)
                    sPName = Trim(glUIDDB(sHigh.Pitchers(1)).cName)

                    mDateP = glUIDDB(sHigh.Pitchers(1)).PitchID
                    mPS = fFindStatsP(sPos, sHigh.Pitchers(1))
                    If bTeam = False Then
                        If mPS.BF(0) = 27 Then
                            sPInn = fGetWeekly_INI("Perfect", sHigh, True)
                        Else
                            sPInn = fGetWeekly_INI("Hit0" & mCasjString, sHigh, True)
                        End If

                    Else
                        If mPS.BF(0) = 27 Then
                            sPInn = Display_replay_teamSummary.fGetTeam_INI("Perfect", sHigh, True)
                        Else
                            sPInn = Display_replay_teamSummary.fGetTeam_INI("Hit0" & mCasjString, sHigh, True)
                        End If

                    End If
                Else
                    sMultPname = Trim(glUIDDB(sHigh.Pitchers(1)).cName) & " " & Trim(glUIDDB(sHigh.Pitchers(1)).sName)

                    If sHigh.Pitchers(3) = 0 Then
                        sMultPname = sMultPname & " and "
                    Else
                        sMultPname = sMultPname & ", "
                    End If

                    sMultPname = sMultPname & Trim(glUIDDB(sHigh.Pitchers(2)).cName) & " " & Trim(glUIDDB(sHigh.Pitchers(2)).sName)
                    If sHigh.Pitchers(3) > 0 Then sMultPname = sMultPname & " and " & Trim(glUIDDB(sHigh.Pitchers(3)).cName) & " " & Trim(glUIDDB(sHigh.Pitchers(3)).sName)
                    If bTeam = False Then
                        sPInn = fGetWeekly_INI("Hit0Comb" & mCasjString, sHigh, True)
                    Else
                        sPInn = Display_replay_teamSummary.fGetTeam_INI("Hit0Comb" & mCasjString, sHigh, True)
                    End If

                End If
                ' Finds the first play by the other side with BaseResult(0) above 1 and stops
                ' there either way. Only when that play came after the 6th inning are the event
                ' text and innings kept. A single in the 8th with 1 out gives "a single in the " &
                ' fGetTH(8) & " with 1 out", with *EVENTINN* set to 7.
                For i = 1 To glGA(glData.RTSGame).PBP.Count - 1
                    With glGA(glData.RTSGame).PBP(i)

                        If .BatTeam = 1 - sPos Then
                            If .BaseResult(0) > 1 Then
                                If .Inns > 6 Then
                                    sPInn2 = fGetTH(.Inns - 1)
                                    sPInnTH_Into = fGetTH(.Inns)

                                    sPEventInn = Format(.Inns - 1, "")
                                    Select Case .Result
                                        Case 3, 23, 33
                                            sPEvent = sPEvent & "a walk"
                                        Case 7
                                            sPEvent = sPEvent & "a single"
                                        Case 8
                                            sPEvent = sPEvent & "a double"
                                        Case 9
                                            sPEvent = sPEvent & "a triple"
                                        Case 10
                                            sPEvent = sPEvent & "a home run"
                                        Case 11
                                            sPEvent = sPEvent & "an error"
                                        Case 13
                                            sPEvent = sPEvent & "an intentional walk"
                                        Case 14
                                            sPEvent = sPEvent & "he hit the batter"
                                        Case 99
                                            sPEvent = sPEvent & "catcher's interference"
                                    End Select
                                    sPEvent = sPEvent & " in the " & fGetTH(.Inns)
                                    If .Outs = 1 Then
                                        sPEvent = sPEvent & " with 1 out"
                                    Else
                                        sPEvent = sPEvent & " with " & Format(.Outs, "") & " outs"
                                    End If
                                End If
                                Exit For
                            End If
                        End If
                    End With
                Next

            Case 23
                sPLast = Trim(glUIDDB(sHigh.Pitchers(1)).sName)
                sPName = Trim(glUIDDB(sHigh.Pitchers(1)).cName)
                If bTeam = False Then
                    sPInn = fGetWeekly_INI("Hit1" & mCasjString, sHigh, True)
                Else
                    sPInn = Display_replay_teamSummary.fGetTeam_INI("Hit1" & mCasjString, sHigh, True)
                End If


                mDateP = glUIDDB(sHigh.Pitchers(1)).PitchID
                mPS = fFindStatsP(sPos, sHigh.Pitchers(1))
                ' Type 23 looks for the first hit (result 7 to 10) by the other side, kept only
                ' after the 6th inning. Unlike type 22, the inning is not added to the event text.
                For i = 1 To glGA(glData.RTSGame).PBP.Count - 1
                    With glGA(glData.RTSGame).PBP(i)

                        If .BatTeam = 1 - sPos Then
                            If .Result > 6 And .Result < 11 Then
                                If .Inns > 6 Then
                                    sPInn2 = fGetTH(.Inns - 1)
                                    sPInnTH_Into = fGetTH(.Inns)
                                    sPEventInn = Format(.Inns - 1, "")
                                    Select Case .Result
                                        Case 3, 23, 33
                                            sPEvent = sPEvent & "a walk"
                                        Case 7
                                            sPEvent = sPEvent & "a single"
                                        Case 8
                                            sPEvent = sPEvent & "a double"
                                        Case 9
                                            sPEvent = sPEvent & "a triple"
                                        Case 10
                                            sPEvent = sPEvent & "a home run"
                                        Case 11
                                            sPEvent = sPEvent & "an error"
                                        Case 13
                                            sPEvent = sPEvent & "an intentional walk"
                                        Case 14
                                            sPEvent = sPEvent & "he hit the batter"
                                        Case 99
                                            sPEvent = sPEvent & "catcher's interference"
                                    End Select
                                    If .Outs = 1 Then
                                        sPEvent = sPEvent & " with 1 out"
                                    Else
                                        sPEvent = sPEvent & " with " & Format(.Outs, "") & " outs"
                                    End If
                                End If
                                Exit For
                            End If
                        End If
                    End With
                Next

            Case 31
                Dim mP2 As Integer
                mP2 = 0
                ' The triple play is taken to be the first play of the game with NOOuts equal to
                ' 3.
                For i = 1 To glGA(glData.RTSGame).PBP.Count - 1
                    If glGA(glData.RTSGame).PBP(i).NOOuts = 3 Then
                        mP2 = i
                        Exit For
                    End If

                Next
                With glGA(glData.RTSGame).PBP(mP2)
                    sPInn = "The fans witnessed a rare triple play at " & fGetScheduleParkN(sHigh.Game) & " on " & fGetDayString(glScheduleDB(sHigh.Game)) & ".  "
                    mG = glGA(glData.RTSGame).Team(.BatTeam).BatStats(.Batter).id
                    mG = glBattersDB(glGA(glData.RTSGame).Team(.BatTeam).BatRosterID(mG)).UID

                    sPInn = sPInn & "In the " & fGetTH(.Inns)

                    ' A play with no runner on 3rd is written as runners on 1st and 2nd; otherwise
                    ' it is written as bases loaded.
                    If .Base(3) = 0 Then
                        sPInn = sPInn & " with runners on 1st and 2nd, "
                    Else
                        sPInn = sPInn & " with the bases loaded, "
                    End If

                    sPInn = sPInn & Trim(glUIDDB(mG).cName) & " " & Trim(glUIDDB(mG).sName)

                    mG = .FielderID(1)


                    Dim sStart_First As String
                    sStart_First = Trim(glBattersDB(glGA(glData.RTSGame).Team(1 - .BatTeam).BatRosterID(mG)).cName) & " " & Trim(glBattersDB(glGA(glData.RTSGame).Team(1 - .BatTeam).BatRosterID(mG)).sName)

                    sStart_First = sStart_First & " (" & fGetFieldPosShort(.Fielder(1), True) & ")"

                    ' Fielder chain by result code: 1 (fly) names fielders 1, 2 and 3. Code 5
                    ' (line) names fielders 1 and 3 with a force at second, and 6 (ground)
                    ' fielders 1, 2 and 3 with a force at third.
                    Select Case .Result
                        Case 1
                            sPInn = sPInn & " flied out to " & sStart_First & "."

                            sPInn = sPInn & " He threw to "
                            mG = .FielderID(2)
                            sStart_First = Trim(glBattersDB(glGA(glData.RTSGame).Team(1 - .BatTeam).BatRosterID(mG)).cName) & " " & Trim(glBattersDB(glGA(glData.RTSGame).Team(1 - .BatTeam).BatRosterID(mG)).sName)
                            sStart_First = sStart_First & " (" & fGetFieldPosShort(.Fielder(2), True) & ")"

                            sPInn = sPInn & sStart_First & " for the second out. " & sStart_First & " was in time with his throw to "
                            mG = .FielderID(3)
                            sStart_First = Trim(glBattersDB(glGA(glData.RTSGame).Team(1 - .BatTeam).BatRosterID(mG)).cName) & " " & Trim(glBattersDB(glGA(glData.RTSGame).Team(1 - .BatTeam).BatRosterID(mG)).sName)
                            sStart_First = sStart_First & " (" & fGetFieldPosShort(.Fielder(3), True) & ")"

                            sPInn = sPInn & sStart_First & " to complete the triple play."


                        Case 5
                            sPInn = sPInn & " lined out to " & sStart_First & "."

                            sPInn = sPInn & " He stepped on second for the force, and fired to "
                            mG = .FielderID(3)
                            sStart_First = Trim(glBattersDB(glGA(glData.RTSGame).Team(1 - .BatTeam).BatRosterID(mG)).cName) & " " & Trim(glBattersDB(glGA(glData.RTSGame).Team(1 - .BatTeam).BatRosterID(mG)).sName)
                            sStart_First = sStart_First & " (" & fGetFieldPosShort(.Fielder(3), True) & ")"

                            sPInn = sPInn & sStart_First & " to complete the triple play."




                        Case 6
                            sPInn = sPInn & " ground out to " & sStart_First & "."

                            sPInn = sPInn & " He stepped on third for the force, and fired to "
                            mG = .FielderID(2)
                            sStart_First = Trim(glBattersDB(glGA(glData.RTSGame).Team(1 - .BatTeam).BatRosterID(mG)).cName) & " " & Trim(glBattersDB(glGA(glData.RTSGame).Team(1 - .BatTeam).BatRosterID(mG)).sName)
                            sStart_First = sStart_First & " (" & fGetFieldPosShort(.Fielder(2), True) & ")"

                            sPInn = sPInn & sStart_First & " for the second out. " & sStart_First & " was in time with his throw to "
                            mG = .FielderID(3)
                            sStart_First = Trim(glBattersDB(glGA(glData.RTSGame).Team(1 - .BatTeam).BatRosterID(mG)).cName) & " " & Trim(glBattersDB(glGA(glData.RTSGame).Team(1 - .BatTeam).BatRosterID(mG)).sName)
                            sStart_First = sStart_First & " (" & fGetFieldPosShort(.Fielder(3), True) & ")"

                            sPInn = sPInn & sStart_First & " to complete the triple play."

                    End Select
                End With
            Case 6 ' cycle
                sPLast = Trim(glUIDDB(sHigh.UID).sName)
                sPName = Trim(glUIDDB(sHigh.UID).cName)
                If bTeam = False Then
                    sPInn = fGetWeekly_INI("Cycle" & mCasjString, sHigh, True)
                Else
                    sPInn = Display_replay_teamSummary.fGetTeam_INI("Cycle" & mCasjString, sHigh, True)
                End If


                mDate = glUIDDB(sHigh.UID).BatID
                mBS = fFindStatsB(sPos, sHigh.UID)


            Case 1
                sPLast = Trim(glUIDDB(sHigh.UID).sName)
                sPName = Trim(glUIDDB(sHigh.UID).cName)
                If bTeam = False Then
                    sPInn = fGetWeekly_INI("Hit" & mCasjString, sHigh, True)
                Else
                    sPInn = Display_replay_teamSummary.fGetTeam_INI("Hit" & mCasjString, sHigh, True)
                End If


                mDate = glUIDDB(sHigh.UID).BatID
                mBS = fFindStatsB(sPos, sHigh.UID)

            Case 5

                sPLast = Trim(glUIDDB(sHigh.UID).sName)
                sPName = Trim(glUIDDB(sHigh.UID).cName)
                If bTeam = False Then
                    sPInn = fGetWeekly_INI("RBI" & mCasjString, sHigh, True)
                Else
                    sPInn = Display_replay_teamSummary.fGetTeam_INI("RBI" & mCasjString, sHigh, True)
                End If


                mDate = glUIDDB(sHigh.UID).BatID
                mBS = fFindStatsB(sPos, sHigh.UID)

            Case 4

                sPLast = Trim(glUIDDB(sHigh.UID).sName)
                sPName = Trim(glUIDDB(sHigh.UID).cName)
                If bTeam = False Then
                    sPInn = fGetWeekly_INI("HR" & mCasjString, sHigh, True)
                Else
                    sPInn = Display_replay_teamSummary.fGetTeam_INI("HR" & mCasjString, sHigh, True)
                End If


                mDate = glUIDDB(sHigh.UID).BatID
                mBS = fFindStatsB(sPos, sHigh.UID)


            Case 25
                sPLast = Trim(glUIDDB(sHigh.UID).sName)
                sPName = Trim(glUIDDB(sHigh.UID).cName)
                If bTeam = False Then
                    sPInn = fGetWeekly_INI("K" & mCasjString, sHigh, True)
                Else
                    sPInn = Display_replay_teamSummary.fGetTeam_INI("K" & mCasjString, sHigh, True)
                End If


                mDateP = glUIDDB(sHigh.UID).PitchID
                mPS = fFindStatsP(sPos, sHigh.UID)
            Case 2
                sPLast = Trim(glUIDDB(sHigh.UID).sName)
                sPName = Trim(glUIDDB(sHigh.UID).cName)
                If bTeam = False Then
                    sPInn = fGetWeekly_INI("Double" & mCasjString, sHigh, True)
                Else
                    sPInn = Display_replay_teamSummary.fGetTeam_INI("Double" & mCasjString, sHigh, True)
                End If


                mDate = glUIDDB(sHigh.UID).BatID
                mBS = fFindStatsB(sPos, sHigh.UID)
            Case 3
                sPLast = Trim(glUIDDB(sHigh.UID).sName)
                sPName = Trim(glUIDDB(sHigh.UID).cName)
                If bTeam = False Then
                    sPInn = fGetWeekly_INI("Triple" & mCasjString, sHigh, True)
                Else
                    sPInn = Display_replay_teamSummary.fGetTeam_INI("Triple" & mCasjString, sHigh, True)
                End If



                mDate = glUIDDB(sHigh.UID).BatID
                mBS = fFindStatsB(sPos, sHigh.UID)
            Case 7

            Case 8

            Case 9

            Case 24


        End Select

        ' A first name that contains a period is joined to the last name without a space.
        If InStr(sPName, ".") > 0 Then

            sPname2 = sPName & sPLast
        Else
            sPname2 = sPName & " " & sPLast
        End If
        sPInn = Replace(sPInn, "*DATE*", mDayOnly)
        sPInn = Replace(sPInn, "*PLAYER*", sPname2)
        sPInn = Replace(sPInn, "*PLAYER FULL NAME*", sPname2)
        sPInn = Replace(sPInn, "*PLAYER LAST NAME*", sPLast)
        sPInn = Replace(sPInn, "*PLAYER FIRST NAME*", sPName)
        sPInn = Replace(sPInn, "*PARK*", mPark)
        sPInn = Replace(sPInn, "*DAY*", mDay)

        sPInn = Replace(sPInn, "*MULTIPLAYERS*", sMultPname)
        sPInn = Replace(sPInn, "*SCORE*", sScore)
        sPInn = Replace(sPInn, "*PLAYER TEAM*", sTeam)
        sPInn = Replace(sPInn, "*OPPONENT*", sOpp)
        ' Batting placeholders come from mBS and pitching ones from mPS. Both start as empty
        ' objects, so types without a player line fill these placeholders from empty lines.
        sPInn = Replace(sPInn, "*DOUBLES*", Format(mBS.Hits(2, 0), ""))
        sPInn = Replace(sPInn, "*TRIPLES*", Format(mBS.Hits(3, 0), ""))
        sPInn = Replace(sPInn, "*INNING*", sPInnTH)
        sPInn = Replace(sPInn, "*HITS*", Format(mBS.Hits(0, 0), ""))
        sPInn = Replace(sPInn, "*HR*", Format(mBS.Hits(4, 0), ""))
        sPInn = Replace(sPInn, "*RBI*", Format(mBS.RBI(0), ""))
        sPInn = Replace(sPInn, "*RBIs*", Format(mBS.RBI(0), ""))
        sPInn = Replace(sPInn, "*AB*", Format(mBS.AB(0), ""))

        sPInn = Replace(sPInn, "*STRIKEOUTS*", Format(mPS.K(0), ""))
        sPInn = Replace(sPInn, "*WALKS*", Format(mPS.BB(0), ""))
        ' *APP* = AB + BB + HBP + SH + SF: 4 + 1 + 0 + 0 + 1 gives 6.
        sPInn = Replace(sPInn, "*APP*", Format(mBS.AB(0) + mBS.BB(0) + mBS.HBP(0) + mBS.sH(0) + mBS.sF(0), ""))

        ' Season-to-date pitching. The week range is set to run from 0/0 to the game's date, the
        ' pitching splits are rebuilt and the range is restored. The row whose Data(1) matches
        ' glPStatsP(mDateP) then supplies *SEASON WINS* from Data(3). glRep is left as a new
        ' object.
        If mDateP > 0 Then
            mDate2(0, 0) = glWeek.Dates(0, 0)
            mDate2(1, 0) = glWeek.Dates(1, 0)
            mDate2(0, 1) = glWeek.Dates(0, 1)
            mDate2(1, 1) = glWeek.Dates(1, 1)

            glWeek.Dates(0, 0) = 0
            glWeek.Dates(1, 0) = 0
            glWeek.Dates(0, 1) = glScheduleDB(glGA(glData.RTSGame).id).Month
            glWeek.Dates(1, 1) = glScheduleDB(glGA(glData.RTSGame).id).Day

            glRep = New c_Rep
            glRep.Weekly = True
            GetPitchStats()
            glRep.Weekly = False

            glWeek.Dates(0, 0) = mDate2(0, 0)
            glWeek.Dates(1, 0) = mDate2(1, 0)
            glWeek.Dates(0, 1) = mDate2(0, 1)
            glWeek.Dates(1, 1) = mDate2(1, 1)


            For i = 1 To glSplitStats.Count - 1
                If glSplitStats(i).Data(1) = glPStatsP(mDateP).Data(1, 0, 0) Then

                    If glSplitStats(i).Data(3) = 1 Then
                        sPInn = Replace(sPInn, "*SEASON WINS*", Format(glSplitStats(i).Data(3), ""))
                    Else
                        sPInn = Replace(sPInn, "*SEASON WINS*", Format(glSplitStats(i).Data(3), ""))
                    End If


                    Exit For
                End If
            Next

        End If
        ' The same for batting: Data(10) as RBI and Data(9) as home runs, singular or plural ("1
        ' RBI", "2 RBIs"), and Data(15) and Data(17) in .000 form.
        If mDate > 0 Then
            mDate2(0, 0) = glWeek.Dates(0, 0)
            mDate2(1, 0) = glWeek.Dates(1, 0)
            mDate2(0, 1) = glWeek.Dates(0, 1)
            mDate2(1, 1) = glWeek.Dates(1, 1)

            glWeek.Dates(0, 0) = 0
            glWeek.Dates(1, 0) = 0
            glWeek.Dates(0, 1) = glScheduleDB(glGA(glData.RTSGame).id).Month
            glWeek.Dates(1, 1) = glScheduleDB(glGA(glData.RTSGame).id).Day

            glRep = New c_Rep
            glRep.Weekly = True
            GetBatStats()
            glRep.Weekly = False

            glWeek.Dates(0, 0) = mDate2(0, 0)
            glWeek.Dates(1, 0) = mDate2(1, 0)
            glWeek.Dates(0, 1) = mDate2(0, 1)
            glWeek.Dates(1, 1) = mDate2(1, 1)

            Dim mRep2 As c_StatSplit

            For i = 1 To glSplitStats.Count - 1
                If glSplitStats(i).Data(1) = glPStatsB(mDate).Data(1, 0, 0) Then
                    If glSplitStats(i).Data(10) = 1 Then
                        sPInn = Replace(sPInn, "*SEASON RBI*", Format(glSplitStats(i).Data(10), "") & " RBI")
                    Else
                        sPInn = Replace(sPInn, "*SEASON RBI*", Format(glSplitStats(i).Data(10), "") & " RBIs")
                    End If
                    If glSplitStats(i).Data(9) = 1 Then
                        sPInn = Replace(sPInn, "*SEASON HR*", Format(glSplitStats(i).Data(9), "") & " home run")
                    Else
                        sPInn = Replace(sPInn, "*SEASON HR*", Format(glSplitStats(i).Data(9), "") & " home runs")
                    End If

                    sPInn = Replace(sPInn, "*SEASON AVG*", Format(glSplitStats(i).Data(15), "#.000"))
                    sPInn = Replace(sPInn, "*SEASON SLG*", Format(glSplitStats(i).Data(17), "#.000"))

                    Exit For
                End If
            Next

        End If

        ' The breakup sentence is added only when the scan above kept an event; its own
        ' placeholders are filled afterwards.
        If sPEvent <> "" Then

            If bTeam = True Then
                Select Case sHigh.type
                    Case 22
                        If sMultPname <> "" Then
                            sPInn = sPInn & "  " & Display_replay_teamSummary.fGetTeam_INI("Hit0Comb-Break", sHigh, True)
                        Else
                            sPInn = sPInn & "  " & Display_replay_teamSummary.fGetTeam_INI("Hit0-Break", sHigh, True)
                        End If
                    Case 23
                        sPInn = sPInn & "  " & Display_replay_teamSummary.fGetTeam_INI("Hit1-Break", sHigh, True)
                End Select
            Else

                Select Case sHigh.type
                    Case 22
                        If sMultPname <> "" Then
                            sPInn = sPInn & "  " & fGetWeekly_INI("Hit0Comb-Break", sHigh, True)
                        Else
                            sPInn = sPInn & "  " & fGetWeekly_INI("Hit0-Break", sHigh, True)
                        End If
                    Case 23
                        sPInn = sPInn & "  " & fGetWeekly_INI("Hit1-Break", sHigh, True)
                End Select
            End If

            sPInn = Replace(sPInn, "*EVENT*", sPEvent)
            sPInn = Replace(sPInn, "*EVENTINNTH_INTO*", sPInnTH_Into)
            sPInn = Replace(sPInn, "*EVENTINNTH*", sPInn2)
            sPInn = Replace(sPInn, "*EVENTINN*", sPEventInn)


        End If

        fGetHeadlineDescription = sPInn

    End Function

    ''' <summary>
    ''' Writes the five leading hitters for the season through the week's end in the rotated Triple
    ''' Crown category.
    ''' </summary>
    Public Sub Show_BatStat()
        Dim i As Integer
        Dim [OF] As String
        Dim HotL As String
        Dim OH As Integer
        Dim mDate(3) As Integer
        Dim mGP As Integer
        Dim m As Integer

        ' mGP is the average of W + L + T in column 3 over all teams, rounded to an Integer: 405
        ' over 10 teams is 40.5, which rounds to even, giving 40. It is passed to SortBatStats.
        For i = 1 To glTeamsDB.Count - 1
            mGP = mGP + glTempStandings(i, 3).W
            mGP = mGP + glTempStandings(i, 3).l
            mGP = mGP + glTempStandings(i, 3).t
        Next

        mGP = mGP / (glTeamsDB.Count - 1)

        ' Zeroing the start month, day and year widens the query to the whole season up to the
        ' week's end. The saved values are restored before sorting.
        mDate(0) = glWeek.Dates(0, 0)
        mDate(1) = glWeek.Dates(1, 0)
        mDate(2) = glWeek.Dates(2, 0)

        glWeek.Dates(0, 0) = 0
        glWeek.Dates(1, 0) = 0
        glWeek.Dates(2, 0) = 0

        glRep = New c_Rep
        glRep.Weekly = True
        GetBatStats()

        ' The sort column follows the box titles set in CreateWeekly: 15 for average, 9 for home
        ' runs, 10 for RBI.
        Select Case mWeek Mod 3
            Case 1
                glRep.Sort = 15
            Case 2
                glRep.Sort = 9
            Case 0
                glRep.Sort = 10
        End Select
        glRep.Weekly = False

        glWeek.Dates(0, 0) = mDate(0)
        glWeek.Dates(1, 0) = mDate(1)
        glWeek.Dates(2, 0) = mDate(2)
        SortBatStats(mGP, False)
        glWebSR.Write("<table " & fClassName("hot") & " width=" & Chr(34) & "100%" & Chr(34) & " border=" & Chr(34) & "0" & Chr(34) & " cellspacing=" & Chr(34) & "0" & Chr(34) & ">")
        glWebSR.Write("<thead>")

        glWebSR.Write("</thead>")

        glWebSR.Write("<tbody>")

        Dim s As Integer

        s = 5
        ' glSplitStatsSort is read from index 1; fewer than five entries shorten the list.
        If UBound(glSplitStatsSort) < 5 Then s = UBound(glSplitStatsSort)

        For i = 1 To s

            glWebSR.Write("<tr>")
            glWebSR.Write("<td " & fClassName("hotl") & ">" & Format(i, "") & ".</td>")


            HotL = Trim(glUIDDB(glSplitStats(glSplitStatsSort(i)).Data(1)).cName) & " " & Trim(glUIDDB(glSplitStats(glSplitStatsSort(i)).Data(1)).sName)

            Dim mStreakStr As String


            mStreakStr = ""
            For m = 36 To 40
                If glSplitStats(glSplitStatsSort(i)).Data(m) > 0 Then
                    If mStreakStr = "" Then
                        mStreakStr = fGetSNameT(glSplitStats(glSplitStatsSort(i)).Data(m))
                    Else
                        mStreakStr = mStreakStr & "/" & fGetSNameT(glSplitStats(glSplitStatsSort(i)).Data(m))
                    End If
                End If


            Next
            HotL = HotL & " " & mStreakStr
            glWebSR.Write("<td " & fClassName("hotc") & ">" & HotL & "</td>")
            ' The average uses .000 formatting; the counts are plain.
            If glRep.Sort = 15 Then
                glWebSR.Write("<td " & fClassName("hotr") & ">" & Format(glSplitStats(glSplitStatsSort(i)).Data(glRep.Sort), "#.000") & "</td>")
            Else
                glWebSR.Write("<td " & fClassName("hotr") & ">" & Format(glSplitStats(glSplitStatsSort(i)).Data(glRep.Sort), "") & "</td>")
            End If

            glWebSR.Write("</tr>")
        Next


        glWebSR.Write("</tbody>")

        glWebSR.Write("</table>")
    End Sub


    ''' <summary>
    ''' Pitching counterpart of Show_BatStat, with the same season-through-week query and the same
    ''' games average passed to SortPitchStats.
    ''' </summary>
    Public Sub Show_PitchStat()
        Dim mDate(3) As Integer
        Dim i As Integer
        Dim [OF] As String
        Dim HotL As String
        Dim OH As Integer
        Dim mGP As Integer
        Dim m As Integer

        For i = 1 To glTeamsDB.Count - 1
            mGP = mGP + glTempStandings(i, 3).W
            mGP = mGP + glTempStandings(i, 3).l
            mGP = mGP + glTempStandings(i, 3).t
        Next

        mGP = mGP / (glTeamsDB.Count - 1)

        mDate(0) = glWeek.Dates(0, 0)
        mDate(1) = glWeek.Dates(1, 0)
        mDate(2) = glWeek.Dates(2, 0)

        glWeek.Dates(0, 0) = 0
        glWeek.Dates(1, 0) = 0
        glWeek.Dates(2, 0) = 0

        glRep = New c_Rep
        glRep.Weekly = True
        GetPitchStats()
        ' Column 22 for ERA, 18 for strikeouts and 3 for wins, matching the box titles in
        ' CreateWeekly.
        Select Case mWeek Mod 3
            Case 1
                glRep.Sort = 22
            Case 2
                glRep.Sort = 18
            Case 0
                glRep.Sort = 3
        End Select
        glRep.Weekly = False

        glWeek.Dates(0, 0) = mDate(0)
        glWeek.Dates(1, 0) = mDate(1)
        glWeek.Dates(2, 0) = mDate(2)
        SortPitchStats(mGP, False)
        glWebSR.Write("<table " & fClassName("hot") & " width=" & Chr(34) & "100%" & Chr(34) & " border=" & Chr(34) & "0" & Chr(34) & " cellspacing=" & Chr(34) & "0" & Chr(34) & ">")
        glWebSR.Write("<thead>")

        glWebSR.Write("</thead>")

        glWebSR.Write("<tbody>")

        Dim s As Integer

        s = 5
        If UBound(glSplitStatsSort) < 5 Then s = UBound(glSplitStatsSort)

        For i = 1 To s

            glWebSR.Write("<tr>")
            glWebSR.Write("<td " & fClassName("hotl") & ">" & Format(i, "") & ".</td>")


            HotL = Trim(glUIDDB(glSplitStats(glSplitStatsSort(i)).Data(1)).cName) & " " & Trim(glUIDDB(glSplitStats(glSplitStatsSort(i)).Data(1)).sName)

            Dim mStreakStr As String


            mStreakStr = ""
            For m = 36 To 40
                If glSplitStats(glSplitStatsSort(i)).Data(m) > 0 Then
                    If mStreakStr = "" Then
                        mStreakStr = fGetSNameT(glSplitStats(glSplitStatsSort(i)).Data(m))
                    Else
                        mStreakStr = mStreakStr & "/" & fGetSNameT(glSplitStats(glSplitStatsSort(i)).Data(m))
                    End If
                End If


            Next
            HotL = HotL & " " & mStreakStr
            glWebSR.Write("<td " & fClassName("hotc") & ">" & HotL & "</td>")
            If glRep.Sort = 22 Then
                ' ERA is shown with two decimals and a leading digit: 2.5 gives 2.50.
                glWebSR.Write("<td " & fClassName("hotr") & ">" & Format(glSplitStats(glSplitStatsSort(i)).Data(glRep.Sort), "#0.00") & "</td>")

            Else
                glWebSR.Write("<td " & fClassName("hotr") & ">" & Format(glSplitStats(glSplitStatsSort(i)).Data(glRep.Sort), "") & "</td>")

            End If

            glWebSR.Write("</tr>")
        Next


        glWebSR.Write("</tbody>")

        glWebSR.Write("</table>")
    End Sub

End Module
