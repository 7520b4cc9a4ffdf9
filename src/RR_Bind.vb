' Builds the HTML output for the Replay Roundup section of a season. BindRR creates each missing
' weekly report and, once the season is complete, the annual report, while BindWeekly writes the
' summary.html index page. BindWeekly sets mFileD and opens glWebSR before it calls
' ShowSeasonReports and ShowWeeklyReviews, and both of those rely on that path and writer. Every
' link is written only when its target file already exists; otherwise the entry is written as
' plain text.
Imports System.IO

Module RR_Bind
    ''' <summary>
    ''' Both paths are set at the start of BindWeekly; mFileD is read by ShowSeasonReports and
    ''' ShowWeeklyReviews to test which pages exist.
    ''' </summary>
    Private mAssetD As String
    Private mFileD As String

    Sub BindRR()

        ' BlockAll works as a reentrancy guard: it is set before any work starts and cleared only
        ' after the final status message.
        If glData.BlockAll Then
            Exit Sub
        End If

        glData.BlockAll = True

        Dim iWeek As Integer
        Dim lTotal As Integer
        Dim lCount As Integer
        Dim bAnnual As Boolean
        Dim lNew As Integer

        'Determine number of reports needing to be created
        For iWeek = 1 To glWeek.No
            If File.Exists(glUserPath & "HTML\" & Trim(glYear) & "\reports\rr-" & Format$(iWeek) & ".html") = False Then
                lTotal = lTotal + glWeek.DatesAll(iWeek, 0)
            End If
        Next iWeek

        lNew = 0

        'Determine number of reports needing to be created
        For iWeek = 1 To glWeek.No
            ' lNew counts the weeks flagged 1 in DatesAll(week, 0) that have no report file yet,
            ' which gives the total for the progress messages.
            If glWeek.DatesAll(iWeek, 0) = 1 Then
                If File.Exists(glUserPath & "HTML\" & Trim(glYear) & "\reports\rr-" & Format$(iWeek) & ".html") = False Then
                    lNew = lNew + 1
                End If
            End If
        Next iWeek

        'Loop through weeks
        For iWeek = 1 To glWeek.No
            ' Uses the same filter as the counting loop, so lCount runs from 1 to lNew; for
            ' example, with weeks 1 to 5 flagged and only week 3 already written, the messages run
            ' "1 of 4" through "4 of 4".
            If glWeek.DatesAll(iWeek, 0) = 1 Then
                If File.Exists(glUserPath & "HTML\" & Trim(glYear) & "\reports\rr-" & Format$(iWeek) & ".html") = False Then

                    'Set global dates
                    glWeek.Dates(0, 0) = glWeek.DatesAll(iWeek, 1)
                    glWeek.Dates(1, 0) = glWeek.DatesAll(iWeek, 2)
                    glWeek.Dates(2, 0) = glScheduleDB(1).Year

                    glWeek.Dates(0, 1) = glWeek.DatesAll(iWeek, 3)
                    glWeek.Dates(1, 1) = glWeek.DatesAll(iWeek, 4)
                    glWeek.Dates(2, 1) = glScheduleDB(1).Year

                    lCount = lCount + 1

                    WebUpdate("Creating Week " & Format$(lCount) & " of " & Format$(lNew))
                    CreateWeekly(iWeek, False)
                End If
            End If
        Next iWeek

        bAnnual = False

        ' In the regular season, the annual report is due once the last week's report exists. In
        ' the playoffs, the final schedule entry must be archived or cancelled, and POTeams slots
        ' 61 and 62 must both be filled.
        If glMiscDB.Playoff = False Then
            'Do we need an annual update?
            If File.Exists(glUserPath & "HTML\" & Trim(glYear) & "\reports\rr-" & Format$(glWeek.No) & ".html") Then
                bAnnual = True
            End If
        Else
            If glScheduleDB(glScheduleDB.Count - 1).Archived Or glScheduleDB(glScheduleDB.Count - 1).Cancelled Then
                If glPlayoff.POTeams(61) > 0 And glPlayoff.POTeams(62) > 0 Then
                    bAnnual = True
                End If
            End If
        End If

        'Need to create annual ?
        If bAnnual Then
            lCount = lCount + 1

            ' The annual report is skipped if rr-season.html already exists, so a repeat run does
            ' not rebuild it.
            If File.Exists(glUserPath & "HTML\" & Trim(glYear) & "\reports\rr-season.html") = False Then
                WebUpdate("Creating Annual Report")
                CreateAnnual()
            End If
        End If

        WebUpdate("Done !")
        glData.BlockAll = False

    End Sub

    Public Sub BindWeekly()

        Call CheckHTML()

        mFileD = glUserPath & "HTML\" & Trim(glYear) & "\"
        mAssetD = glUserPath & "HTML\" & Trim(glYear) & "\assets\"

        Call SaveAssets(mAssetD)

        'Specify file
        glWebFS = New FileStream(mFileD & "summary.html", FileMode.Create, FileAccess.Write)
        glWebSR = New StreamWriter(glWebFS)

        Call LoadWeekly(True, True)

        ' This outer wrapper stays open around all three columns and is closed by the Div_Footer
        ' that follows the standings column.
        glWebSR.WriteLine("<div id=""colwrapper"">")

        '[Season Reports]
        Column_Header("sidebar", "Season Reports")
        ShowSeasonReports()
        Div_Footer()

        '[Weekly Reviews]
        Column_Header("maincontent", "Weekly Reviews")
        ShowWeeklyReviews()
        Div_Footer()

        ' The third column shows playoff games while the playoffs are running and league standings
        ' otherwise.
        If glMiscDB.Playoff Then
            'Insert Playoff Standings Here
            Column_Header("sidebar", "Games")
            ShowPlayoffStandings(True)
            Div_Footer()
        Else
            'Show Standings
            Column_Header("sidebar", "Standings")
            Show_Standings(True)
            Div_Footer()
        End If

        Div_Footer()

        '[Flush and close]
        Call WebClose()

    End Sub

    Sub ShowSeasonReports()

        Dim sAction As String
        Dim sTitle As String
        Dim sName As String
        Dim lCount As Integer
        Dim lFirst As Integer
        Dim lLast As Integer

        'Season Highlights
        Box_Header("Season Highlights")
        Div_Footer()

        ' Dir returns an empty string when the file is missing, which decides between a link and
        ' plain text.
        If Microsoft.VisualBasic.Dir(mFileD & "highlights.html") <> "" Then
            glWebSR.WriteLine("<p " & fClassName("jc") & "><a href=""highlights.html"">Highlights</a></p>")

        Else
            glWebSR.WriteLine("<p " & fClassName("jc") & ">Highlights</p>")

        End If

        'Standings
        Box_Header("Season Standings")
        Div_Footer()

        If Microsoft.VisualBasic.Dir(mFileD & "standings.html") <> "" Then
            glWebSR.WriteLine("<p " & fClassName("jc") & "><a href=""standings.html"">Full Standings</a></p>")

        Else
            glWebSR.WriteLine("<p " & fClassName("jc") & ">Full Standings</p>")

        End If


        ' Conference entries begin at index 1, so with more than one conference the loop covers
        ' Overall plus each one; for example, Count 3 gives indexes 0 to 2. With a single
        ' conference, only Overall is listed.
        If glConfDB.Count - 1 > 1 Then
            lFirst = 0
            lLast = glConfDB.Count - 1

        Else
            lFirst = 0
            lLast = 0
        End If

        'Awards Issue (Replay Roundup)
        sAction = "rr-awards.html"

        If Microsoft.VisualBasic.Dir(mFileD & "reports\" & sAction) <> "" Then
            Box_Header("Replay Roundup")
            Div_Footer()

            glWebSR.WriteLine("<p " & fClassName("jc") & "><a href=""reports\" & sAction & """>Awards Issue</a></p>")

        End If

        '<!-- Overall -->
        For lCount = 1 To 7

            If lCount = 1 Then
                sAction = "leaders"
                sTitle = "Season Leaders"

            Else

                Select Case lCount
                    Case 2
                        sAction = "statistics/tc_bat_avg"
                        sTitle = "Batting Average"

                    Case 3
                        sAction = "statistics/tc_bat_hr"
                        sTitle = "Home Runs"

                    Case 4
                        sAction = "statistics/tc_bat_rbi"
                        sTitle = "Runs Batted In"

                    Case 5
                        sAction = "statistics/tc_pitch_era"
                        sTitle = "Earned Run Average"

                    Case 6
                        sAction = "statistics/tc_pitch_so"
                        sTitle = "Strikeouts"

                    Case 7
                        sAction = "statistics/tc_pitch_win"
                        sTitle = "Pitcher Wins"

                End Select

            End If

            Box_Header(sTitle)
            Div_Footer()

            Dim sLeague As String
            Dim lCount2 As Integer

            For lCount2 = lFirst To lLast

                If lCount2 = 0 Then
                    sLeague = ""
                    sName = "Overall"
                Else
                    ' The file suffix comes from the conference's lowercased sName, while the
                    ' visible label uses its Name, so Overall maps to, for example,
                    ' statistics/tc_bat_hr.html with no suffix.
                    sLeague = "_" & LCase(Trim(glConfDB(lCount2).sName))
                    sName = Trim(glConfDB(lCount2).Name)
                End If

                sTitle = sName
                sTitle = sAction & sLeague & ".html"

                If Microsoft.VisualBasic.Dir(mFileD & sTitle) <> "" Then
                    glWebSR.WriteLine("<p " & fClassName("jc") & "><a href=""" & sTitle & """>" & sName & "</a></p>")

                Else
                    glWebSR.WriteLine("<p " & fClassName("jc") & "> " & sName & "</p>")

                End If

            Next lCount2

        Next lCount


    End Sub

    Sub ShowWeeklyReviews()

        Dim lCount As Integer
        Dim sName As String
        Dim sTitle As String
        Dim lLast As Integer

        For lCount = 1 To glWeek.No
            ' Weeks whose DatesAll(week, 1) is zero get no entry at all.
            If glWeek.DatesAll(lCount, 1) > 0 Then
                sTitle = "rr-" & Format$(lCount) & ".html"

                ' A month header is written whenever the value in DatesAll column 3 changes
                ' between listed weeks; lLast starts at zero, so the first listed week always
                ' opens a header.
                If glWeek.DatesAll(lCount, 3) <> lLast Then
                    lLast = glWeek.DatesAll(lCount, 3)
                    Box_Header(fGetMonth(lLast))
                    Div_Footer()
                End If

                ' The label takes the form "Week n: a/b - c/d" from DatesAll columns 1 through 4.
                sName = "Week " & Format$(lCount) & ": "
                sName = sName & Format$(glWeek.DatesAll(lCount, 1)) & "/"
                sName = sName & Format$(glWeek.DatesAll(lCount, 2)) & " - "
                sName = sName & Format$(glWeek.DatesAll(lCount, 3)) & "/"
                sName = sName & Format$(glWeek.DatesAll(lCount, 4))

                If Microsoft.VisualBasic.Dir(mFileD & "reports\" & sTitle) <> "" Then

                    glWebSR.WriteLine("<p " & fClassName("jc") & "><a href=""reports/" & sTitle & """>" & sName & "</a></p>")

                Else
                    glWebSR.WriteLine("<p " & fClassName("jc") & "> " & sName & "</p>")

                End If
            End If
        Next lCount

    End Sub

End Module
