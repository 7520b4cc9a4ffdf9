' Collects the current game's two teams' other meetings from the schedule and totals them into
' glSeriesR (line scores) and one column per player in glSeriesB and glSeriesP. The schedule is
' scanned backward and forward from the current game's index, and the found games are sorted into
' schedule order. Each game's batter and pitcher log rows are then added into per-player columns.
' Both player tables then get a derived ratio row, a display order in glSeriesB_S and glSeriesP_S
' grouped by team, and two appended team-total columns. The function returns False only when the
' current game is the sole match and has not been archived.
Option Strict On
Option Explicit On
Option Infer Off

Module Display_Stats_Series

    ''' <summary>
    ''' Row 0 and column 0 of the player tables stay unused, because columns are numbered from 1 and
    ''' a zero in BID or PID means the player has no column yet.
    ''' </summary>
    Public Function GetSeriesStats() As Boolean

        Dim Ng As Integer
        Dim P1 As Integer
        Dim GoodData As Boolean

        ' Default result; only the early exit below turns it False.
        GetSeriesStats = True

        'Create res for Batters
        ReDim glSeriesB(40, 0)
        ReDim glSeriesP(40, 0)
        ' glSeriesR has two team columns, 0 for the current game's Team(0) and 1 for its Team(1).
        ' They are matched by team id, so games with home and away swapped still add to the right
        ' column.
        ReDim glSeriesR(40, 2)

        ' Maps a player id to its column in glSeriesB or glSeriesP, so every player id in the logs
        ' must be below glUIDDB.Count.
        Dim BID(glUIDDB.Count - 1) As Integer
        Dim PID(glUIDDB.Count - 1) As Integer

        Dim iB(1) As Integer
        Dim iC As Integer
        Dim i As Integer
        Dim j As Integer

        ' iB is 1-based and always starts with the current game, archived or not; iC counts its
        ' used slots.
        iC = 1
        iB(1) = glGA(glData.RTSGame).id

        'find old games
        glSeriesR(0, 0) = glGA(glData.RTSGame).Team(0).id
        glSeriesR(0, 1) = glGA(glData.RTSGame).Team(1).id

        ' Walks back from the previous schedule entry. Entries with a different Team(0) are
        ' skipped, but the first one with the same Team(0) and a different Team(1) ends the scan.
        For i = glGA(glData.RTSGame).id - 1 To 1 Step -1
            If glScheduleDB(i).Team(0) = glGA(glData.RTSGame).Team(0).id Then
                If glScheduleDB(i).Team(1) = glGA(glData.RTSGame).Team(1).id Then

                    ' Only archived, non-cancelled games add stats; a matching game that is
                    ' neither archived nor cancelled sets glSeriesR(39, 0) to 1, marking the
                    ' series as unfinished.
                    If glScheduleDB(i).Archived = True And glScheduleDB(i).Cancelled = False Then
                        iC = iC + 1
                        ReDim Preserve iB(iC)
                        iB(iC) = i
                    End If
                    If glScheduleDB(i).Archived = False And glScheduleDB(i).Cancelled = False Then
                        glSeriesR(39, 0) = 1
                    End If

                Else
                    Exit For
                End If
            End If
        Next

        ' In the playoffs, games with home and away swapped also count, so the scan is repeated
        ' with the team slots reversed.
        If glMiscDB.Playoff = True Then
            For i = glGA(glData.RTSGame).id - 1 To 1 Step -1
                If glScheduleDB(i).Team(0) = glGA(glData.RTSGame).Team(1).id Then
                    If glScheduleDB(i).Team(1) = glGA(glData.RTSGame).Team(0).id Then

                        If glScheduleDB(i).Archived = True And glScheduleDB(i).Cancelled = False Then
                            iC = iC + 1
                            ReDim Preserve iB(iC)
                            iB(iC) = i
                        End If
                        If glScheduleDB(i).Archived = False And glScheduleDB(i).Cancelled = False Then
                            glSeriesR(39, 0) = 1
                        End If

                    Else
                        Exit For
                    End If
                End If
            Next
        End If


        ' Same rule going forward, from the next entry to the end of the schedule.
        For i = glGA(glData.RTSGame).id + 1 To glScheduleDB.Count - 1
            If glScheduleDB(i).Team(0) = glGA(glData.RTSGame).Team(0).id Then
                If glScheduleDB(i).Team(1) = glGA(glData.RTSGame).Team(1).id Then
                    If glScheduleDB(i).Archived = True And glScheduleDB(i).Cancelled = False Then
                        iC = iC + 1
                        ReDim Preserve iB(iC)
                        iB(iC) = i
                    End If
                    If glScheduleDB(i).Archived = False And glScheduleDB(i).Cancelled = False Then
                        glSeriesR(39, 0) = 1
                    End If

                Else
                    Exit For
                End If
            End If
        Next

        If glMiscDB.Playoff = True Then
            For i = glGA(glData.RTSGame).id + 1 To glScheduleDB.Count - 1
                If glScheduleDB(i).Team(0) = glGA(glData.RTSGame).Team(1).id Then
                    If glScheduleDB(i).Team(1) = glGA(glData.RTSGame).Team(0).id Then
                        If glScheduleDB(i).Archived = True And glScheduleDB(i).Cancelled = False Then
                            iC = iC + 1
                            ReDim Preserve iB(iC)
                            iB(iC) = i
                        End If
                        If glScheduleDB(i).Archived = False And glScheduleDB(i).Cancelled = False Then
                            glSeriesR(39, 0) = 1
                        End If

                    Else
                        Exit For
                    End If
                End If
            Next
        End If

        ' No other matching game was found and the current game is not archived, so there is
        ' nothing to total.
        If iC = 1 And glScheduleDB(glGA(glData.RTSGame).id).Archived = False Then
            GetSeriesStats = False
            Exit Function
        End If

        'sort in order
        Dim bSort As Boolean
        Dim tC As Integer

        ' Bubble sort of iB(1..iC) into ascending schedule index. Example: 10, 8, 12 becomes 8,
        ' 10, 12, so rows 21 onward of glSeriesR follow schedule order.
        Do

            bSort = True
            Ng = iC - 1
            For i = 1 To Ng
                If iB(i) > iB(i + 1) Then
                    tC = iB(i)
                    iB(i) = iB(i + 1)
                    iB(i + 1) = tC
                    bSort = False
                End If
            Next i

        Loop Until bSort = True

        'BATTERS
        'Iterate through game range
        Dim SI_Game As c_ScheduleDB
        Dim p As Integer
        Dim B As Integer
        Dim PL As Integer
        Dim HD As Integer
        Dim k As Integer
        Dim AValue As Integer
        Dim PValue As Integer
        Dim bN As Single

        ' Row 40, column 0 keeps the earliest game's schedule index.
        glSeriesR(40, 0) = iB(1)

        For i = 1 To iC
            SI_Game = glScheduleDB(iB(i))

            'Score
            For p = 0 To 1
                P1 = 0
                ' P1 chooses the glSeriesR column by team id, not by the slot p.
                If SI_Game.Team(p) = glSeriesR(0, 1) Then P1 = 1
                ' Rows 1-9 add up the inning runs. Score(0, p) is the game total and goes into row
                ' 10, with hits in row 11 and errors in row 12.
                For j = 1 To 9
                    glSeriesR(j, P1) = glSeriesR(j, P1) + SI_Game.Score(j, p)
                Next

                glSeriesR(10, P1) = glSeriesR(10, P1) + SI_Game.Score(0, p)
                glSeriesR(11, P1) = glSeriesR(11, P1) + SI_Game.Hits(p)
                glSeriesR(12, P1) = glSeriesR(12, P1) + SI_Game.Errors(p)

                ' Row 20+i holds the i-th game's final score in sorted order. An unarchived
                ' current game gets no entry here, but its innings and totals are still added
                ' above.
                If SI_Game.Archived = True Then
                    glSeriesR(20 + i, P1) = SI_Game.Score(0, p)
                End If
            Next

            Dim lM As Integer
            lM = SI_Game.Month
            Dim iA As Integer

            For B = 1 To glLogB.Count - 1

                ' In a log row, Data(1) is the schedule index, Data(2) the player id and Data(53)
                ' the team slot, 0 or 1.
                If glLogB(B).Data(1) = iB(i) Then

                    iA = BID(CInt(glLogB(B).Data(2)))
                    ' On first sighting, a new column is appended with the player id in row 2 and
                    ' team id in row 3. It is recorded in BID so that later games reuse the same
                    ' column.
                    If iA = 0 Then
                        AValue += 1
                        ReDim Preserve glSeriesB(40, AValue)
                        iA = AValue
                        glSeriesB(2, iA) = glLogB(B).Data(2)
                        glSeriesB(3, iA) = SI_Game.Team(CInt(glLogB(B).Data(53)))
                        BID(CInt(glLogB(B).Data(2))) = iA
                    End If


                    ' Row 1 counts the games this batter appears in.
                    glSeriesB(1, iA) = glSeriesB(1, iA) + 1
                    ' The digit string is read two characters at a time: pair number HD-6 names
                    ' the log field that is added into row HD.
                    For HD = 6 To 23
                        glSeriesB(HD, iA) += glLogB(B).Data(CInt(Val(Mid$("250405060708091013211422192028231112", 1 + (HD - 6) * 2, 2))))
                    Next

                    ' Rows 30-35 collect up to six distinct nonzero positions. Each value fills
                    ' the first empty slot unless it is already there, and values beyond six are
                    ' dropped.
                    For j = 30 To 35
                        'position
                        If glLogB(B).Data(j) > 0 Then
                            For k = 30 To 35
                                If glSeriesB(k, iA) = 0 Then
                                    glSeriesB(k, iA) = glLogB(B).Data(j)
                                    Exit For
                                ElseIf glSeriesB(k, iA) = glLogB(B).Data(j) Then
                                    Exit For
                                End If
                            Next k
                        End If
                    Next j
                End If
            Next B

            'PITCHERS
            For PL = 1 To glLogP.Count - 1

                ' Pitchers follow the same column scheme, using PID and PValue.
                If glLogP(PL).Data(1) = iB(i) Then

                    iA = PID(CInt(glLogP(PL).Data(2)))
                    If iA = 0 Then
                        PValue += 1
                        ReDim Preserve glSeriesP(40, PValue)
                        iA = PValue
                        glSeriesP(2, iA) = glLogP(PL).Data(2)
                        glSeriesP(3, iA) = SI_Game.Team(CInt(glLogP(PL).Data(53)))
                        PID(CInt(glLogP(PL).Data(2))) = iA
                    End If


                    glSeriesP(1, iA) = glSeriesP(1, iA) + 1
                    ' Six fields go to fixed rows; rows 11-20 come from the pair table below,
                    ' where pair number HD-11 gives the field for row HD.
                    glSeriesP(7, iA) = glSeriesP(7, iA) + glLogP(PL).Data(3)
                    glSeriesP(8, iA) = glSeriesP(8, iA) + glLogP(PL).Data(4)
                    glSeriesP(9, iA) = glSeriesP(9, iA) + glLogP(PL).Data(10)
                    glSeriesP(21, iA) = glSeriesP(21, iA) + glLogP(PL).Data(6)
                    glSeriesP(22, iA) = glSeriesP(22, iA) + glLogP(PL).Data(8)
                    glSeriesP(23, iA) = glSeriesP(23, iA) + glLogP(PL).Data(9)

                    For HD = 11 To 20
                        glSeriesP(HD, iA) = glSeriesP(HD, iA) + glLogP(PL).Data(CInt(Val(Mid$("11121314161815192221", 1 + (HD - 11) * 2, 2))))
                    Next
                End If
            Next PL

            SI_Game = Nothing
        Next i

        Dim dABP As Single
        Dim dOAB As Single
        Dim dIP As Single

        ' Row 24 = row 9 / row 7, left at zero when row 7 is zero; e.g. 3 and 10 give 0.3.
        For B = 1 To AValue
            dABP = glSeriesB(9, B)
            dOAB = glSeriesB(7, B)

            If dOAB > 0 Then glSeriesB(24, B) = dABP / dOAB
        Next

        ' Row 19 = row 14 * 9 / (row 11 / 3), left at zero when row 11 is zero; e.g. row 14 = 2
        ' and row 11 = 27 give 18 / 9 = 2.
        For B = 1 To PValue
            dIP = glSeriesP(14, B) * 9
            dOAB = glSeriesP(11, B) / 3

            If dOAB > 0 Then glSeriesP(19, B) = dIP / dOAB
        Next

        ' glSeriesB_S holds column numbers in display order, starting as 1..AValue.
        ReDim glSeriesB_S(AValue)

        For B = 1 To AValue
            glSeriesB_S(B) = B
        Next

        'get the players on winning team
        Do

            ' Bubble sort of the display order. A Team(1) player directly ahead of a Team(0)
            ' player is swapped, and within one team the lower row 7 moves down. The result lists
            ' Team(0) first, then Team(1), each by row 7 descending.
            bSort = True
            Ng = AValue - 1
            For B = 1 To Ng

                GoodData = False
                If glSeriesB(3, CInt(glSeriesB_S(B))) = glGA(glData.RTSGame).Team(1).id And glSeriesB(3, CInt(glSeriesB_S(B + 1))) = glGA(glData.RTSGame).Team(0).id Then
                    GoodData = True
                End If

                If glSeriesB(3, CInt(glSeriesB_S(B))) = glSeriesB(3, CInt(glSeriesB_S(B + 1))) Then
                    If glSeriesB(7, CInt(glSeriesB_S(B))) < glSeriesB(7, CInt(glSeriesB_S(B + 1))) Then
                        GoodData = True
                    End If
                End If


                If GoodData = True Then
                    bN = glSeriesB_S(B)
                    glSeriesB_S(B) = glSeriesB_S(B + 1)
                    glSeriesB_S(B + 1) = bN
                    bSort = False
                End If

            Next
        Loop Until bSort = True

        ' Pitchers are ordered the same way, using row 11 within a team.
        ReDim glSeriesP_S(PValue)

        For B = 1 To PValue
            glSeriesP_S(B) = B
        Next

        'get the players on winning team
        Do

            bSort = True
            Ng = PValue - 1
            For B = 1 To Ng

                GoodData = False
                If glSeriesP(3, CInt(glSeriesP_S(B))) = glGA(glData.RTSGame).Team(1).id And glSeriesP(3, CInt(glSeriesP_S(B + 1))) = glGA(glData.RTSGame).Team(0).id Then
                    GoodData = True
                End If

                If glSeriesP(3, CInt(glSeriesP_S(B))) = glSeriesP(3, CInt(glSeriesP_S(B + 1))) Then
                    If glSeriesP(11, CInt(glSeriesP_S(B))) < glSeriesP(11, CInt(glSeriesP_S(B + 1))) Then
                        GoodData = True
                    End If
                End If


                If GoodData = True Then
                    bN = glSeriesP_S(B)
                    glSeriesP_S(B) = glSeriesP_S(B + 1)
                    glSeriesP_S(B + 1) = bN
                    bSort = False
                End If

            Next
        Loop Until bSort = True

        'Totals
        ReDim Preserve glSeriesB(40, UBound(glSeriesB, 2) + 2)

        ' Two columns were appended: AValue+1 totals the team of the first player in display
        ' order, AValue+2 the team of the last. If only one team has players, both columns total
        ' that team. Rows 1-23 of that team's players are summed.
        For HD = 0 To 1
            If HD = 0 Then
                Ng = CInt(glSeriesB(3, CInt(glSeriesB_S(1))))
            End If
            If HD = 1 Then
                Ng = CInt(glSeriesB(3, CInt(glSeriesB_S(UBound(glSeriesB_S)))))
            End If

            For B = 1 To UBound(glSeriesB_S)
                If glSeriesB(3, CInt(glSeriesB_S(B))) = Ng Then
                    For j = 1 To 23
                        glSeriesB(j, UBound(glSeriesB, 2) - (1 - HD)) = glSeriesB(j, UBound(glSeriesB, 2) - (1 - HD)) + glSeriesB(j, CInt(glSeriesB_S(B)))
                    Next
                End If
            Next
            ' Row 1 of a batter total is the number of games in the series, not the sum of
            ' appearances.
            glSeriesB(1, UBound(glSeriesB, 2) - (1 - HD)) = iC
        Next

        ' Recomputes the row 24 ratio for both total columns from their summed rows.
        For j = AValue + 1 To AValue + 2
            dABP = glSeriesB(9, j)
            dOAB = glSeriesB(7, j)

            If dOAB > 0 Then glSeriesB(24, j) = dABP / dOAB
        Next

        'PITCHERS
        ReDim Preserve glSeriesP(40, UBound(glSeriesP, 2) + 2)

        ' Pitcher totals are built the same way, but row 1 keeps the summed appearance counts.
        For HD = 0 To 1
            If HD = 0 Then
                Ng = CInt(glSeriesP(3, CInt(glSeriesP_S(1))))
            End If
            If HD = 1 Then
                Ng = CInt(glSeriesP(3, CInt(glSeriesP_S(UBound(glSeriesP_S)))))
            End If

            For B = 1 To UBound(glSeriesP_S)
                If glSeriesP(3, CInt(glSeriesP_S(B))) = Ng Then
                    For j = 1 To 23
                        glSeriesP(j, UBound(glSeriesP, 2) - (1 - HD)) = glSeriesP(j, UBound(glSeriesP, 2) - (1 - HD)) + glSeriesP(j, CInt(glSeriesP_S(B)))
                    Next
                End If
            Next
        Next
        ' Row 19 ratio for the two pitcher total columns, using the same formula as per pitcher.
        For j = PValue + 1 To PValue + 2
            dIP = glSeriesP(14, j) * 9
            dOAB = glSeriesP(11, j) / 3

            If dOAB > 0 Then glSeriesP(19, j) = dIP / dOAB
        Next

    End Function
End Module
