''' <summary>
''' Generates the web stats pages in a fixed order: the highlights report first, then seven reports
''' for each conference scope, then the standings. For each leader report, the gathered batting or
''' pitching stats are sorted by one column. Player pages are built for the top glData.TopP entries,
''' and then the split report file is written. glSplitStats and glSplitStatsSort are shared between
''' these steps. glData.BlockAll keeps a second call from starting while a run is active.
''' </summary>
Module RR_Stats

    Public Sub RRStats()
        ' The flag is set here and cleared only at the very end, so a call made while a run is in
        ' progress returns at once.
        If glData.BlockAll = True Then Exit Sub
        glData.BlockAll = True

        Dim iStart As Integer
        Dim iEnd As Integer
        Dim i As Integer
        Dim v As Integer
        Dim p As Integer
        Dim t As Integer
        Dim cT As String
        Dim b As Integer

        ' Separate conference scopes are built only when glConfDB.Count - 1 exceeds 1. For
        ' example, Count 3 gives scopes 0 to 2, while Count 2 builds scope 0 only.
        If glConfDB.Count - 1 > 1 Then
            iStart = 0
            iEnd = glConfDB.Count - 1
        Else
            iStart = 0
            iEnd = 0
        End If

        glRep = New c_Rep
        WebUpdate("Creating Highlights Report")
        WebHighlights()

        ' The progress total is seven reports per scope, six leader pages plus the leaderboard;
        ' with scopes 0 to 2 that is 21.
        t = (iEnd + 1 - iStart) * 7
        b = 0

        For i = iStart To iEnd
            ' Scope 0 writes plain file names. Other scopes append "_" and the lowercased, trimmed
            ' conference name to every file name.
            If i = 0 Then
                cT = ""
            Else
                cT = "_" & LCase(Trim(glConfDB(i).sName))
            End If

            p = 1
            ' A fresh glRep is created for each scope and carries the scope index in TeamF before
            ' the stats are gathered.
            glRep = New c_Rep
            glRep.TeamF = i

            GetBatStats()
            glRep.Sort = 15
            SortBatStats(0, False)
            p = 5

            ' Ranks start at 1, and the UBound check skips ranks past the sorted array, so fewer
            ' players than TopP yield fewer player pages. Each page first sets glData.PID, then
            ' loads that player's splits.
            For v = 1 To glData.TopP
                If v <= UBound(glSplitStatsSort) Then
                    glData.PID = glSplitStats(glSplitStatsSort(v)).Data(1)
                    GetBatterSplits()
                    WebPlayer(1)
                End If
            Next
            b = b + 1
            WebUpdate("Creating Report " & Format(b) & " of " & Format(t))
            ' The report is written after the player pages, using the sort order left by
            ' SortBatStats.
            WebSplitReport("", "", "tc_bat_avg" & cT & ".html", 1)

            glRep.Sort = 9
            SortBatStats(0, False)
            For v = 1 To glData.TopP
                If v <= UBound(glSplitStatsSort) Then
                    glData.PID = glSplitStats(glSplitStatsSort(v)).Data(1)
                    GetBatterSplits()
                    WebPlayer(1)
                End If
            Next
            b = b + 1
            WebUpdate("Creating Report " & Format(b) & " of " & Format(t))
            WebSplitReport("", "", "tc_bat_hr" & cT & ".html", 1)

            glRep.Sort = 10
            SortBatStats(0, False)
            For v = 1 To glData.TopP
                If v <= UBound(glSplitStatsSort) Then
                    glData.PID = glSplitStats(glSplitStatsSort(v)).Data(1)
                    GetBatterSplits()
                    WebPlayer(1)
                End If
            Next
            b = b + 1
            WebUpdate("Creating Report " & Format(b) & " of " & Format(t))
            WebSplitReport("", "", "tc_bat_rbi" & cT & ".html", 1)

            ' Pitching stats replace the batting stats before the three pitching sorts. Pitcher
            ' pages and reports pass 2 where the batting ones pass 1.
            GetPitchStats()
            glRep.Sort = 22
            SortPitchStats(0, False)
            For v = 1 To glData.TopP
                If v <= UBound(glSplitStatsSort) Then
                    glData.PID = glSplitStats(glSplitStatsSort(v)).Data(1)
                    GetPitcherSplits()
                    WebPlayer(2)
                End If
            Next
            b = b + 1
            WebUpdate("Creating Report " & Format(b) & " of " & Format(t))
            WebSplitReport("", "", "tc_pitch_era" & cT & ".html", 2)

            glRep.Sort = 18
            SortPitchStats(0, False)
            For v = 1 To glData.TopP
                If v <= UBound(glSplitStatsSort) Then
                    glData.PID = glSplitStats(glSplitStatsSort(v)).Data(1)
                    GetPitcherSplits()
                    WebPlayer(2)
                End If
            Next
            b = b + 1
            WebUpdate("Creating Report " & Format(b) & " of " & Format(t))
            WebSplitReport("", "", "tc_pitch_so" & cT & ".html", 2)

            glRep.Sort = 3
            SortPitchStats(0, False)
            For v = 1 To glData.TopP
                If v <= UBound(glSplitStatsSort) Then
                    glData.PID = glSplitStats(glSplitStatsSort(v)).Data(1)
                    GetPitcherSplits()
                    WebPlayer(2)
                End If
            Next
            b = b + 1
            WebUpdate("Creating Report " & Format(b) & " of " & Format(t))
            WebSplitReport("", "", "tc_pitch_win" & cT & ".html", 2)

            ' The leaderboard counts as the seventh report of the scope in the progress numbering.
            b = b + 1
            WebUpdate("Creating Report " & Format(b) & " of " & Format(t))
            WebLeaderBoard(i)
        Next

        ' Standings are written once, after every scope is done.
        WebStandings("", "", "")

        WebUpdate("Done !")

        ' Clearing the flag lets the next call run.
        glData.BlockAll = False
    End Sub

End Module
