Module RR_Awards

    ''' <summary>
    ''' Picks, per league, a GG entry for each category 1 to 9, then the MVP and the Cy Young.
    ''' glSeasonOptions decides whether MVP and Cy Young are per league or combined. Index 0 of
    ''' glAwards holds the combined result.
    ''' </summary>
    Sub SetAwards(Optional bEnc As Boolean = False)

        Dim lCount As Integer
        Dim lCount2 As Integer
        Dim lCount3 As Integer
        Dim lCount4 As Integer
        Dim lPlayer As Integer
        Dim lPlayerSt As Integer
        Dim lCheck As Integer
        Dim lTeamGame As Integer
        Dim lArr() As Integer
        Dim sTitle As String
        Dim lStat As Integer
        Dim lStatT As Integer
        Dim lLast As Integer
        Dim sTeam As String
        Dim sType As String
        Dim ubArr As Integer
        Dim lValue As Integer
        Dim lStart As Integer
        Dim lEnd As Integer
        Dim lMinAB As Integer
        Dim lMin As Integer
        Dim lSplitA As Integer
        Dim bOrder As Boolean

        ' Schedule entries per team times 0.67, rounded to Integer on assignment. For example,
        ' 810 entries over 30 teams gives 27 * 0.67 = 18.09, so 18. Used as the minimum for
        ' batting Data(3) and as the base of the pitching minimum.
        lMinAB = (glScheduleDB.Count - 1) / (glTeamsDB.Count - 1) * 0.67

        Dim lAwards(,,) As Integer

        ' Indexed by player UID, league (0 for all leagues) and slot. Slot 1 counts award
        ' points, slot 2 holds the tiebreak value and slot 0 is unused.
        ReDim lAwards(glUIDDB.Count - 1, glConfDB.Count - 1, 2)

        'Redeclaration of history
        ReDim glAwards(glConfDB.Count - 1)

        'Loop through Globs
        For lCount = 0 To glConfDB.Count - 1
            glAwards(lCount) = New c_Awards

        Next lCount

        'Award
        For lCount2 = 1 To glConfDB.Count - 1

            'Loop for each results section
            For lCount4 = 1 To 9

                ' ReDim resets every player's total for each category.
                ReDim lArr(glUIDDB.Count - 1)

                lLast = 0
                lPlayer = 0

                'Loop for everything
                For lCount = 1 To glPTStatsF.Count - 1

                    'Only those teams in correct conference and for the correct category
                    If glTeamsDB(glPTStatsF(lCount).Data(2, 0)).Conf = lCount2 Then
                        If glPTStatsF(lCount).Data(3, 0) = lCount4 Then
                            lArr(glPTStatsF(lCount).Data(1, 0)) += glPTStatsF(lCount).Data(19, 0)

                        End If

                    End If

                Next lCount

                'Which one has the highest total
                For lCount = 1 To glUIDDB.Count - 1
                    ' Strict > means a tie keeps the lower UID. A category with no positive
                    ' total stores 0.
                    If lArr(lCount) > lLast Then
                        lLast = lArr(lCount)    'Last position
                        lPlayer = lCount        'Player ID

                    End If
                Next lCount

                glAwards(lCount2).GG(lCount4) = lPlayer

            Next lCount4

            'Clear position
            lArr(lPlayer) = 0

            lLast = 0
            lPlayer = 0

        Next lCount2

        'Weekly MVP
        'Loop through the three categories
        'Type 0 - Div
        'Type 1 - Conf
        'Type 2 - MLB


        If glSeasonOptions.MVP_By_League Then
            lStart = 1
            lEnd = glConfDB.Count - 1

        Else
            lStart = 0
            lEnd = 0

        End If

        ' A lTeamGame of 0 covers every team, both through TeamF and through the Conf checks
        ' below.
        For lTeamGame = lStart To lEnd
            'Create replay
            glRep = New c_Rep
            glRep.TeamF = lTeamGame

            'Evaluate hitters
            GetBatStats()

            glRep.Sort = 15
            SortBatStats(0, False)

            ' The sorted list starts at index 1, so 0 means nobody matched the filter.
            If UBound(glSplitStatsSort) > 0 Then


                'Is this a real team
                lStatT = 0
                ' Gives one point to the first player in sort order whose Data(4) exceeds W +
                ' L of standings entry 1. Setting -1 ends the loop, and Exit Do covers the
                ' case where nobody qualifies.
                Do
                    lStatT = lStatT + 1
                    'If this has been evaluated then skip now
                    If lStatT > UBound(glSplitStatsSort) Then
                        Exit Do

                    ElseIf glSplitStats(glSplitStatsSort(lStatT)).Data(4) > glStandingsDB(1).W + glStandingsDB(1).L Then
                        lAwards(glSplitStats(glSplitStatsSort(lStatT)).Data(1), lTeamGame, 1) += 1

                        lStatT = -1

                    End If

                Loop Until lStatT = -1

                ' Only players with at least lMinAB in Data(3) count. A .300 or better average
                ' earns a point, and the average times 1000 goes to the tiebreak, so .315 adds
                ' 315.
                For lStat = 1 To UBound(glSplitStatsSort)
                    'Batting Average 0.300
                    If glSplitStats(glSplitStatsSort(lStat)).Data(3) >= lMinAB Then
                        If glSplitStats(glSplitStatsSort(lStat)).Data(15) >= 0.3 Then
                            'Flag with a 1  - Average
                            lAwards(glSplitStats(glSplitStatsSort(lStat)).Data(1), lTeamGame, 1) += 1

                        End If

                        'Flag with a low number - AB
                        lAwards(glSplitStats(glSplitStatsSort(lStat)).Data(1), lTeamGame, 2) += glSplitStats(glSplitStatsSort(lStat)).Data(15) * 1000

                    End If

                Next lStat

            End If

            'HR
            'Eval Hitters
            For lCount = 1 To glUIDDB.Count - 1
                'Is this player a batter or a pitcher
                For lPlayerSt = 0 To 5
                    If glUIDDB(lCount).ReverseID_BT(lPlayerSt) > 0 Then
                        'Check is player eligible on subset
                        If glTeamsDB(glUIDDB(lCount).ReverseID_BT(lPlayerSt)).Conf = lTeamGame Or lTeamGame = 0 Then
                            If glStandingsDB(glUIDDB(lCount).ReverseID_BT(lPlayerSt)).DivPos = 1 Then
                                lAwards(lCount, lTeamGame, 1) += 1

                            End If
                        End If

                        Exit For

                    End If

                Next lPlayerSt

            Next lCount

            glRep.Sort = 9
            SortBatStats(0, False)

            'Evaluate If here is something worth awarding
            If UBound(glSplitStatsSort) > 0 Then
                'Is this a real team
                lStatT = 0
                Do
                    lStatT = lStatT + 1
                    'If this has been evaluated then skip now
                    If lStatT > UBound(glSplitStatsSort) Then
                        Exit Do

                    ElseIf glSplitStats(glSplitStatsSort(lStatT)).Data(4) > glStandingsDB(1).W + glStandingsDB(1).L Then
                        lAwards(glSplitStats(glSplitStatsSort(lStatT)).Data(1), lTeamGame, 1) += 1
                        lStatT = -1

                    End If

                Loop Until lStatT = -1

                ' Column 9 is added to the tiebreak for every sorted player.
                For lStat = 1 To UBound(glSplitStatsSort)
                    lAwards(glSplitStats(glSplitStatsSort(lStat)).Data(1), lTeamGame, 2) += glSplitStats(glSplitStatsSort(lStat)).Data(9)

                Next lStat

            End If

            'RBI
            'Evaluate Hitters
            glRep.Sort = 10
            SortBatStats(0, False)

            'Evaluate If here is something worth awarding
            If UBound(glSplitStatsSort) > 0 Then
                'Is this a real team
                lStatT = 0
                Do
                    lStatT = lStatT + 1
                    'If this has been evaluated then skip now
                    If lStatT > UBound(glSplitStatsSort) Then
                        Exit Do

                    ElseIf glSplitStats(glSplitStatsSort(lStatT)).Data(4) > glStandingsDB(1).W + glStandingsDB(1).L Then

                        lAwards(glSplitStats(glSplitStatsSort(lStatT)).Data(1), lTeamGame, 1) += 1
                        lStatT = -1

                    End If

                Loop Until lStatT = -1

                ' 100 or more in column 10 earns another point, and the value itself goes into
                ' the tiebreak.
                For lStat = 1 To UBound(glSplitStatsSort)
                    If glSplitStats(glSplitStatsSort(lStat)).Data(10) >= 100 Then
                        lAwards(glSplitStats(glSplitStatsSort(lStat)).Data(1), lTeamGame, 1) += 1

                    End If

                    lAwards(glSplitStats(glSplitStatsSort(lStat)).Data(1), lTeamGame, 2) += glSplitStats(glSplitStatsSort(lStat)).Data(10)

                Next lStat

            End If

            'Clear values
            lLast = 0
            lValue = 0
            lPlayer = 0

            ' Most points wins. Equal points go to the larger tiebreak, and a full tie keeps
            ' the lower UID.
            For lCount = 1 To glUIDDB.Count - 1

                'Greatest number indicates highest for position
                If lAwards(lCount, lTeamGame, 1) > lLast Then
                    lLast = lAwards(lCount, lTeamGame, 1)
                    lValue = lAwards(lCount, lTeamGame, 2)
                    lPlayer = lCount

                    'Is the same high number and has a higher factor
                ElseIf lAwards(lCount, lTeamGame, 1) = lLast Then
                    If lAwards(lCount, lTeamGame, 2) > lValue Then
                        lLast = lAwards(lCount, lTeamGame, 1)
                        lValue = lAwards(lCount, lTeamGame, 2)
                        lPlayer = lCount

                    End If
                End If

            Next lCount

            'MVP
            glAwards(lTeamGame).MVP = lPlayer

        Next lTeamGame

        'Weekly C-Y
        'Loop through the three categories
        'Type 0 - Div
        'Type 1 - Conf
        'Type 2 - MLB

        If glSeasonOptions.CY_By_League Then
            lStart = 1
            lEnd = glConfDB.Count - 1

        Else
            lStart = 0
            lEnd = 0

        End If

        ' Reset so MVP points do not carry into the Cy Young count.
        ReDim lAwards(glUIDDB.Count - 1, glConfDB.Count - 1, 2)

        For lTeamGame = lStart To lEnd

            ' Same division-leader point as for the MVP.
            For lCount = 1 To glUIDDB.Count - 1
                'Is this player a batter or a pitcher
                For lPlayerSt = 0 To 5
                    If glUIDDB(lCount).ReverseID_BT(lPlayerSt) > 0 Then
                        'Check is player eligible on subset
                        If glTeamsDB(glUIDDB(lCount).ReverseID_BT(lPlayerSt)).Conf = lTeamGame Or lTeamGame = 0 Then
                            'Check if player is top of the current subset
                            If glStandingsDB(glUIDDB(lCount).ReverseID_BT(lPlayerSt)).DivPos = 1 Then
                                'Update array
                                lAwards(lCount, lTeamGame, 1) += 1

                            End If
                        End If

                        Exit For

                    End If


                Next lPlayerSt

            Next lCount

            glRep.TeamF = lTeamGame

            'Evaluate pitchers
            GetPitchStats()

            glRep.Sort = 3
            SortPitchStats(0, False)

            ' Unlike the batting categories, the first sorted pitcher gets the point with no
            ' Data(4) check.
            If UBound(glSplitStatsSort) > 0 Then
                'Automatically grant the top pitcher gain
                lAwards(glSplitStats(glSplitStatsSort(1)).Data(1), lTeamGame, 1) += 1

                For lStat = 1 To UBound(glSplitStatsSort)
                    ' 20 or more in column 3 earns a point. The tiebreak adds column 3 times
                    ' 10, so 18 adds 180.
                    If glSplitStats(glSplitStatsSort(lStat)).Data(3) >= 20 Then
                        lAwards(glSplitStats(glSplitStatsSort(lStat)).Data(1), lTeamGame, 1) += 1

                    End If

                    'Mulitply by 10 in order to create fraction < 1
                    lAwards(glSplitStats(glSplitStatsSort(lStat)).Data(1), lTeamGame, 2) += glSplitStats(glSplitStatsSort(lStat)).Data(3) * 10

                Next lStat

            End If

            glRep.Sort = 18
            SortPitchStats(0, False)

            If UBound(glSplitStatsSort) > 0 Then
                'Automatically grant the top pitchers gain
                lAwards(glSplitStats(glSplitStatsSort(1)).Data(1), lTeamGame, 1) += 1

                For lStat = 1 To UBound(glSplitStatsSort)
                    ' 200 or more in column 18 earns a point, and the value itself goes into
                    ' the tiebreak.
                    If glSplitStats(glSplitStatsSort(lStat)).Data(18) >= 200 Then
                        lAwards(glSplitStats(glSplitStatsSort(lStat)).Data(1), lTeamGame, 1) += 1

                    End If

                    lAwards(glSplitStats(glSplitStatsSort(lStat)).Data(1), lTeamGame, 2) += glSplitStats(glSplitStatsSort(lStat)).Data(18)

                Next lStat

            End If

            glRep.Sort = 22
            SortPitchStats(0, False)

            If UBound(glSplitStatsSort) > 0 Then
                'Automatically grant the top pitchers gain
                lAwards(glSplitStats(glSplitStatsSort(1)).Data(1), lTeamGame, 1) += 1

                ' Column 11 divided by 3 must reach lMinAB / 6 * 0.67. With lMinAB 18 that is
                ' 2.01, so column 11 needs 7 or more. Qualifiers add (4 - value) * 100, so
                ' 2.50 adds 150 and any value above 4 subtracts.
                For lStat = 1 To UBound(glSplitStatsSort)
                    'If player has pitcher the required number of innings
                    If glSplitStats(glSplitStatsSort(lStat)).Data(11) / 3 >= lMinAB / 6 * 0.67 Then

                        'Since this is the only one where less is better the figure is difference in value * 100
                        lAwards(glSplitStats(glSplitStatsSort(lStat)).Data(1), lTeamGame, 2) += (4 - glSplitStats(glSplitStatsSort(lStat)).Data(22)) * 100

                    End If

                Next lStat

            End If

            'Clear values
            lLast = 0
            lValue = 0
            lPlayer = 0

            'Now loop through all players to find the best record.
            For lCount = 1 To glUIDDB.Count - 1
                ' Same selection rules as for the MVP: most points, then larger tiebreak, then
                ' lower UID.
                If lAwards(lCount, lTeamGame, 1) > lLast Then
                    lLast = lAwards(lCount, lTeamGame, 1)
                    lValue = lAwards(lCount, lTeamGame, 2)
                    lPlayer = lCount

                    'Is the same high number and has a higher factor
                ElseIf lAwards(lCount, lTeamGame, 1) = lLast Then
                    If lAwards(lCount, lTeamGame, 2) > lValue Then
                        lLast = lAwards(lCount, lTeamGame, 1)
                        lValue = lAwards(lCount, lTeamGame, 2)
                        lPlayer = lCount

                    End If
                End If
            Next lCount

            'Cy Young
            glAwards(lTeamGame).CyYoung = lPlayer

        Next lTeamGame


    End Sub

End Module
