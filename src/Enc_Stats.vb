''' <summary>
''' Builds filtered, ordered index lists over shared statistics collections. Every routine empties
''' glEncStats and re-seeds it with one blank c_EncStats, resets glEncStatsSort to a single 0
''' placeholder, appends indices of rows that pass checks against glEncFilter and glEncyclopedia,
''' then bubble-sorts those indices by a chosen value. glEncFilter.Sort is the main shared input: it
''' picks the ReplayStats or YearStat column and, for some column numbers, flips the order from
''' descending to ascending; in the highlight and award routines it matches a Type instead. The
''' result stays in glEncStatsSort, and most routines then call SetStartStop, SetStartStopM or
''' SetStartStopH once the order is final.
''' </summary>
Module Enc_Stats
    ''' <summary>
    ''' Lists career batting rows from glEncStatsP_B, dropping rows by Pitcher, franchise, playoff
    ''' flag, a zero in the sort column and two ReplayStats(1) floors, then orders the survivors
    ''' with the largest sort-column value first.
    ''' </summary>
    Public Sub GetBatterStats()

        ' glEncStats is emptied and given one fresh c_EncStats at index 0; nothing later in this
        ' method adds to it.
        glEncStats.Clear()

        Dim p As c_EncStats

        glEncStats.Add(New c_EncStats)
        ' Position 0 of glEncStatsSort is a placeholder, so real entries begin at 1, which matches
        ' the sort loop below that starts at 1.
        glEncStatsSort.Clear()
        glEncStatsSort.Add(0)

        ' Index 0 of the source collection is never examined; a collection holding only that
        ' element leaves glEncStatsSort with just its placeholder.
        For id = 1 To glEncStatsP_B.Count - 1
            p = glEncStatsP_B(id)

            Dim bDisplay As Boolean = True
            ' Each check can only switch bDisplay off, so the checks may run in any order, and a
            ' row is listed only when it passes all of them.
            If p.Pitcher <> 0 Then
                bDisplay = False
            End If
            ' A row whose Franchise is 0 always passes this check; a positive Franchise must equal
            ' the filter. Example: filter 5 keeps rows with 0 or 5 and drops 3; filter 0 drops 3
            ' as well, since 3 differs from 0 and is above 0.
            If p.Franchise <> glEncFilter.Franchise And p.Franchise > 0 Then
                bDisplay = False
            End If
            If p.bPlayoff <> glEncyclopedia.Playoff Then
                bDisplay = False
            End If
            ' A zero in the chosen column hides the row whatever the other checks say, so this
            ' list never shows rows with nothing in that column.
            If p.ReplayStats(glEncFilter.Sort) = 0 Then
                bDisplay = False
            End If
            If bDisplay = True Then
                bDisplay = True
            End If

            ' minPA takes the regular-season threshold PAQualR or the playoff threshold PAQualP,
            ' depending on the glEncyclopedia playoff setting; it is applied only to sort columns
            ' 13 to 16 below.
            Dim minPA As Integer = glEncyclopedia.PAQualR
            If glEncyclopedia.Playoff = True Then minPA = glEncyclopedia.PAQualP
            ' Regular-season view only: ReplayStats(1) must be strictly above MinPAQualR, so a row
            ' exactly at the minimum is dropped. Example: MinPAQualR 10 drops a row with 10 and
            ' keeps one with 11.
            If glEncyclopedia.Playoff = False Then
                If p.ReplayStats(1) <= glEncyclopedia.MinPAQualR Then
                    bDisplay = False
                End If
            End If
            Select glEncFilter.Sort
                ' Columns 13 to 16 add a second floor on ReplayStats(1); here reaching minPA is
                ' enough, since the test is less-than rather than less-or-equal.
                Case 13, 14, 15, 16
                    If p.ReplayStats(1) < minPA Then
                        bDisplay = False
                    End If
            End Select

            If bDisplay = True Then
                ' The stored value is the row's index in glEncStatsP_B, not the row itself, so the
                ' sort below and later readers reach the row through
                ' glEncStatsP_B(glEncStatsSort(i)).
                glEncStatsSort.Add(id)
            End If
            p = Nothing
        Next

        ' Bubble sort over positions 1 to Count-1: each pass swaps neighbours when the left value
        ' is smaller, so larger values move forward, and passes repeat until one makes no swap.
        ' Equal values never swap, so ties keep their collection order. Example: values 3, 7, 5
        ' become 7, 3, 5 then 7, 5, 3 in the first pass; the second pass swaps nothing and ends
        ' the loop.
        Dim done As Boolean = False
        Do
            done = True
            ' The bound is Count-2 because each step also reads id+1; with zero or one listed row
            ' the body never runs, done stays True and the Do ends after one pass.
            For id = 1 To glEncStatsSort.Count - 2
                If glEncStatsP_B(glEncStatsSort(id)).ReplayStats(glEncFilter.Sort) < glEncStatsP_B(glEncStatsSort(id + 1)).ReplayStats(glEncFilter.Sort) Then
                    Dim tempid As Integer = glEncStatsSort(id)
                    glEncStatsSort(id) = glEncStatsSort(id + 1)
                    glEncStatsSort(id + 1) = tempid
                    done = False
                End If
            Next id
        Loop Until done = True

        ' Called after sorting so it works from the final order and size of glEncStatsSort.
        SetStartStop()

    End Sub

    ''' <summary>
    ''' Lists franchise batting totals from glEncStatsT_B: rows with Year 0, a matching playoff flag
    ''' and a nonzero sort-column value, ordered largest first; no franchise filter or qualification
    ''' floor applies here.
    ''' </summary>
    Public Sub GetFranchiseBatterStats()

        glEncStats.Clear()

        Dim p As c_EncStats

        glEncStats.Add(New c_EncStats)
        glEncStatsSort.Clear()
        glEncStatsSort.Add(0)

        For id = 1 To glEncStatsT_B.Count - 1
            p = glEncStatsT_B(id)

            Dim bDisplay As Boolean = True
            ' Year 0 marks the rows this routine wants; GetFranchiseBatterSeasonStats takes
            ' exactly the opposite set from the same collection.
            If p.Year <> 0 Then
                bDisplay = False
            End If
            If p.bPlayoff <> glEncyclopedia.Playoff Then
                bDisplay = False
            End If
            If p.ReplayStats(glEncFilter.Sort) = 0 Then
                bDisplay = False
            End If
            If bDisplay = True Then
                glEncStatsSort.Add(id)
            End If
            p = Nothing
        Next

        ' Same descending bubble sort as GetBatterStats, reading values from glEncStatsT_B.
        Dim done As Boolean = False
        Do
            done = True
            For id = 1 To glEncStatsSort.Count - 2
                If glEncStatsT_B(glEncStatsSort(id)).ReplayStats(glEncFilter.Sort) < glEncStatsT_B(glEncStatsSort(id + 1)).ReplayStats(glEncFilter.Sort) Then
                    Dim tempid As Integer = glEncStatsSort(id)
                    glEncStatsSort(id) = glEncStatsSort(id + 1)
                    glEncStatsSort(id + 1) = tempid
                    done = False
                End If
            Next id
        Loop Until done = True

        SetStartStop()

    End Sub

    ''' <summary>
    ''' Takes the rows of glEncStatsT_B that GetFranchiseBatterStats leaves out, those with a
    ''' nonzero Year, so each listed entry is one franchise season; filtering and the descending
    ''' sort are otherwise the same.
    ''' </summary>
    Public Sub GetFranchiseBatterSeasonStats()

        glEncStats.Clear()

        Dim p As c_EncStats

        glEncStats.Add(New c_EncStats)
        glEncStatsSort.Clear()
        glEncStatsSort.Add(0)

        For id = 1 To glEncStatsT_B.Count - 1
            p = glEncStatsT_B(id)

            Dim bDisplay As Boolean = True
            ' Only Year 0 is excluded here, so negative Year values would pass this check.
            If p.Year = 0 Then
                bDisplay = False
            End If
            If p.bPlayoff <> glEncyclopedia.Playoff Then
                bDisplay = False
            End If
            If p.ReplayStats(glEncFilter.Sort) = 0 Then
                bDisplay = False
            End If
            If bDisplay = True Then
                glEncStatsSort.Add(id)
            End If
            p = Nothing
        Next

        Dim done As Boolean = False
        Do
            done = True
            For id = 1 To glEncStatsSort.Count - 2
                If glEncStatsT_B(glEncStatsSort(id)).ReplayStats(glEncFilter.Sort) < glEncStatsT_B(glEncStatsSort(id + 1)).ReplayStats(glEncFilter.Sort) Then
                    Dim tempid As Integer = glEncStatsSort(id)
                    glEncStatsSort(id) = glEncStatsSort(id + 1)
                    glEncStatsSort(id + 1) = tempid
                    done = False
                End If
            Next id
        Loop Until done = True

        SetStartStop()

    End Sub

    ''' <summary>
    ''' Lists franchise pitching totals from glEncStatsT_P with Year 0 and a matching playoff flag;
    ''' the sort direction depends on the chosen column.
    ''' </summary>
    Public Sub GetFranchisePitcherStats()

        glEncStats.Clear()

        Dim p As c_EncStats

        glEncStats.Add(New c_EncStats)
        glEncStatsSort.Clear()
        glEncStatsSort.Add(0)

        For id = 1 To glEncStatsT_P.Count - 1
            p = glEncStatsT_P(id)

            Dim bDisplay As Boolean = True
            If p.Year <> 0 Then
                bDisplay = False
            End If
            If p.bPlayoff <> glEncyclopedia.Playoff Then
                bDisplay = False
            End If
            Select glEncFilter.Sort
                ' Columns 3, 4, 16 and 18 skip the zero check, so rows holding 0 there stay
                ' listed; since these columns sort ascending, such rows land at the front.
                Case 3, 4, 16, 18
                Case Else
                    If p.ReplayStats(glEncFilter.Sort) = 0 Then
                        bDisplay = False
                    End If
            End Select
            If bDisplay = True Then
                glEncStatsSort.Add(id)
            End If
            p = Nothing
        Next

        Dim done As Boolean = False
        Do
            done = True
            For id = 1 To glEncStatsSort.Count - 2
                ' swap is reset for every neighbouring pair, so a decision on one pair never
                ' carries into the next.
                Dim swap As Boolean = False
                Select glEncFilter.Sort
                    ' For columns 3, 4, 16 and 18 the swap fires when the left value is greater,
                    ' giving smallest first; every other column gives largest first. Example for
                    ' column 4 with values 4 then 2: swap, giving 2 then 4.
                    Case 3, 4, 16, 18
                        If glEncStatsT_P(glEncStatsSort(id)).ReplayStats(glEncFilter.Sort) > glEncStatsT_P(glEncStatsSort(id + 1)).ReplayStats(glEncFilter.Sort) Then
                            swap = True
                        End If
                    Case Else
                        If glEncStatsT_P(glEncStatsSort(id)).ReplayStats(glEncFilter.Sort) < glEncStatsT_P(glEncStatsSort(id + 1)).ReplayStats(glEncFilter.Sort) Then
                            swap = True
                        End If
                End Select
                If swap = True Then
                    Dim tempid As Integer = glEncStatsSort(id)
                    glEncStatsSort(id) = glEncStatsSort(id + 1)
                    glEncStatsSort(id + 1) = tempid
                    done = False
                End If
            Next id
        Loop Until done = True

        SetStartStop()

    End Sub

    ''' <summary>
    ''' Season counterpart of GetFranchisePitcherStats: keeps the glEncStatsT_P rows with a nonzero
    ''' Year, with the same column rules for zero values and sort direction.
    ''' </summary>
    Public Sub GetFranchisePitcherSeasonStats()

        glEncStats.Clear()

        Dim p As c_EncStats

        glEncStats.Add(New c_EncStats)
        glEncStatsSort.Clear()
        glEncStatsSort.Add(0)

        For id = 1 To glEncStatsT_P.Count - 1
            p = glEncStatsT_P(id)

            Dim bDisplay As Boolean = True
            If p.Year = 0 Then
                bDisplay = False
            End If
            If p.bPlayoff <> glEncyclopedia.Playoff Then
                bDisplay = False
            End If
            Select glEncFilter.Sort
                ' This column list must match the one in the sort below; a column exempted here
                ' but sorted descending would push its zero rows to the end instead of the front.
                Case 3, 4, 16, 18
                Case Else
                    If p.ReplayStats(glEncFilter.Sort) = 0 Then
                        bDisplay = False
                    End If
            End Select
            If bDisplay = True Then
                glEncStatsSort.Add(id)
            End If
            p = Nothing
        Next

        Dim done As Boolean = False
        Do
            done = True
            For id = 1 To glEncStatsSort.Count - 2
                Dim swap As Boolean = False
                Select glEncFilter.Sort
                    ' Ascending for the same four columns as the filter above; every other column
                    ' sorts descending.
                    Case 3, 4, 16, 18
                        If glEncStatsT_P(glEncStatsSort(id)).ReplayStats(glEncFilter.Sort) > glEncStatsT_P(glEncStatsSort(id + 1)).ReplayStats(glEncFilter.Sort) Then
                            swap = True
                        End If
                    Case Else
                        If glEncStatsT_P(glEncStatsSort(id)).ReplayStats(glEncFilter.Sort) < glEncStatsT_P(glEncStatsSort(id + 1)).ReplayStats(glEncFilter.Sort) Then
                            swap = True
                        End If
                End Select
                If swap = True Then
                    Dim tempid As Integer = glEncStatsSort(id)
                    glEncStatsSort(id) = glEncStatsSort(id + 1)
                    glEncStatsSort(id + 1) = tempid
                    done = False
                End If
            Next id
        Loop Until done = True

        SetStartStop()

    End Sub

    ''' <summary>
    ''' Lists every franchise from index 1 up with no filtering and orders them by Record.YearStat
    ''' for the chosen column.
    ''' </summary>
    Public Sub GetFranchiseRecordStats()

        glEncStats.Clear()

        glEncStats.Add(New c_EncStats)
        glEncStatsSort.Clear()
        glEncStatsSort.Add(0)

        ' Every franchise goes in, including those with zero in the column, so the list length is
        ' always glEncFranchise.Count-1.
        For id = 1 To glEncFranchise.Count - 1
            glEncStatsSort.Add(id)
        Next

        Dim done As Boolean = False
        Do
            done = True
            For id = 1 To glEncStatsSort.Count - 2
                Dim swap As Boolean = False
                Select glEncFilter.Sort
                    ' Columns 5, 6 and 7 of Record.YearStat sort smallest first; all others sort
                    ' largest first.
                    Case 5, 6, 7
                        If glEncFranchise(glEncStatsSort(id)).Record.YearStat(glEncFilter.Sort) > glEncFranchise(glEncStatsSort(id + 1)).Record.YearStat(glEncFilter.Sort) Then
                            swap = True
                        End If
                    Case Else
                        If glEncFranchise(glEncStatsSort(id)).Record.YearStat(glEncFilter.Sort) < glEncFranchise(glEncStatsSort(id + 1)).Record.YearStat(glEncFilter.Sort) Then
                            swap = True
                        End If
                End Select
                If swap = True Then
                    Dim tempid As Integer = glEncStatsSort(id)
                    glEncStatsSort(id) = glEncStatsSort(id + 1)
                    glEncStatsSort(id + 1) = tempid
                    done = False
                End If
            Next id
        Loop Until done = True

        SetStartStop()

    End Sub

    ''' <summary>
    ''' Lists every year log entry of every franchise as one item and orders them by a
    ''' column-specific rule, with some columns using a tie-break or a text-derived rank.
    ''' </summary>
    Public Sub GetFranchiseYBYStats()

        glEncStats.Clear()

        Dim p As c_EncStats

        glEncStats.Add(New c_EncStats)
        glEncStatsSort.Clear()
        glEncStatsSort.Add(0)

        Dim idSort As Integer = 0

        For idFran As Integer = 1 To glEncFranchise.Count - 1
            For idYear As Integer = 1 To glEncFranchise(idFran).YearLog.Count - 1
                ' Franchise and year indices are packed into one integer as idFran*1000 + idYear.
                ' Example: franchise 3, year log entry 12 gives 3012. Unpacking below depends on
                ' idYear staying under 1000.
                glEncStatsSort.Add(idFran * 1000 + idYear)
            Next
        Next

        Dim done As Boolean = False
        Do
            done = True
            For id As Integer = 1 To glEncStatsSort.Count - 2
                Dim bSwap As Boolean = False
                ' Unpacking: Int(3012 / 1000) = Int(3.012) = 3 gives the franchise, and 3012 -
                ' 3*1000 = 12 gives the year entry; it is redone for both neighbours on every
                ' comparison.
                Dim idFran As Integer = Int(glEncStatsSort(id) / 1000)
                Dim idYear As Integer = glEncStatsSort(id) - idFran * 1000
                Dim idFran2 As Integer = Int(glEncStatsSort(id + 1) / 1000)
                Dim idYear2 As Integer = glEncStatsSort(id + 1) - idFran2 * 1000
                Select glEncFilter.Sort
                    ' These columns sort largest first by their own ReplayStats value.
                    Case 1, 2, 3, 4, 8, 10, 11, 12, 13
                        If glEncFranchise(idFran).YearLog(idYear).ReplayStats(glEncFilter.Sort) < glEncFranchise(idFran2).YearLog(idYear2).ReplayStats(glEncFilter.Sort) Then
                            bSwap = True
                        End If
                    ' Columns 5 and 9 sort smallest first. For column 5 only, a tie falls back to
                    ' column 6 with the larger value first. Example: both at 4 in column 5, with
                    ' 80 and 90 in column 6, swaps so the 90 row leads.
                    Case 5, 9
                        If glEncFranchise(idFran).YearLog(idYear).ReplayStats(glEncFilter.Sort) > glEncFranchise(idFran2).YearLog(idYear2).ReplayStats(glEncFilter.Sort) Then
                            bSwap = True
                        End If
                        If glEncFilter.Sort = 5 Then
                            If glEncFranchise(idFran).YearLog(idYear).ReplayStats(glEncFilter.Sort) = glEncFranchise(idFran2).YearLog(idYear2).ReplayStats(glEncFilter.Sort) Then
                                If glEncFranchise(idFran).YearLog(idYear).ReplayStats(6) < glEncFranchise(idFran2).YearLog(idYear2).ReplayStats(6) Then
                                    bSwap = True
                                End If
                            End If
                        End If
                    ' Column 6 is ordered by the value in column 7, smallest first, rather than by
                    ' its own value.
                    Case 6
                        If glEncFranchise(idFran).YearLog(idYear).ReplayStats(7) > glEncFranchise(idFran2).YearLog(idYear2).ReplayStats(7) Then
                            bSwap = True
                        End If
                    ' Column 7 ranks each season by the first seven characters of its Playoff
                    ' text, trimmed and upper-cased: WON WS is 6, LOST WS 5, LOST CS 4, LOST DS 3,
                    ' LOST WC 2, LOST R1 1, and empty or any other text 0. Trim lets the
                    ' six-letter WON WS match when a space follows it. Example: text Lost WS game
                    ' 7 becomes LOST WS, rank 5.
                    Case 7
                        Dim iStat1 As Integer = 0
                        If glEncFranchise(idFran).YearLog(idYear).Playoff <> "" Then
                            Select Case UCase(Trim(Left(glEncFranchise(idFran).YearLog(idYear).Playoff, 7)))
                                Case "WON WS" : iStat1 = 6
                                Case "LOST WS" : iStat1 = 5
                                Case "LOST CS" : iStat1 = 4
                                Case "LOST DS" : iStat1 = 3
                                Case "LOST WC" : iStat1 = 2
                                Case "LOST R1" : iStat1 = 1
                            End Select
                        End If
                        Dim iStat2 As Integer = 0
                        If glEncFranchise(idFran2).YearLog(idYear2).Playoff <> "" Then
                            Select Case UCase(Trim(Left(glEncFranchise(idFran2).YearLog(idYear2).Playoff, 7)))
                                Case "WON WS" : iStat2 = 6
                                Case "LOST WS" : iStat2 = 5
                                Case "LOST CS" : iStat2 = 4
                                Case "LOST DS" : iStat2 = 3
                                Case "LOST WC" : iStat2 = 2
                                Case "LOST R1" : iStat2 = 1
                            End Select
                        End If
                        ' Higher rank moves forward, so seasons with the higher rank come first;
                        ' equal ranks keep their original order.
                        If iStat1 < iStat2 Then
                            bSwap = True
                        End If
                End Select
                If bSwap = True Then
                    Dim tempid As Integer = glEncStatsSort(id)
                    glEncStatsSort(id) = glEncStatsSort(id + 1)
                    glEncStatsSort(id + 1) = tempid
                    done = False
                End If
            Next id
        Loop Until done = True

        SetStartStop()

    End Sub

    ''' <summary>
    ''' Lists career manager rows from glEncStatsM and ends with SetStartStopM; glEncFilter.Sort
    ''' only chooses the sort column and direction.
    ''' </summary>
    Public Sub GetManagerStats()

        glEncStats.Clear()

        Dim p As c_EncStats

        glEncStats.Add(New c_EncStats)
        glEncStatsSort.Clear()
        glEncStatsSort.Add(0)

        For id = 1 To glEncStatsM.Count - 1
            p = glEncStatsM(id)

            ' All three fields must be 0, so any row tied to a year, franchise or team is left
            ' out; there is no playoff, franchise-filter or zero-value check here.
            If p.Year = 0 And p.Franchise = 0 And p.Team = 0 Then
                glEncStatsSort.Add(id)
            End If
            p = Nothing
        Next

        Dim done As Boolean = False
        Do
            done = True
            For id = 1 To glEncStatsSort.Count - 2
                Dim swap As Boolean = False
                Select glEncFilter.Sort
                    ' Columns 5, 6 and 7 sort smallest first; all others largest first.
                    Case 5, 6, 7
                        If glEncStatsM(glEncStatsSort(id)).ReplayStats(glEncFilter.Sort) > glEncStatsM(glEncStatsSort(id + 1)).ReplayStats(glEncFilter.Sort) Then
                            swap = True
                        End If
                    Case Else
                        If glEncStatsM(glEncStatsSort(id)).ReplayStats(glEncFilter.Sort) < glEncStatsM(glEncStatsSort(id + 1)).ReplayStats(glEncFilter.Sort) Then
                            swap = True
                        End If
                End Select
                If swap = True Then
                    Dim tempid As Integer = glEncStatsSort(id)
                    glEncStatsSort(id) = glEncStatsSort(id + 1)
                    glEncStatsSort(id + 1) = tempid
                    done = False
                End If
            Next id
        Loop Until done = True

        SetStartStopM()

    End Sub

    ''' <summary>
    ''' Lists highlights of the selected type for the current playoff setting, ordered by the value
    ''' at each highlight's HighStat slot, largest first, with game date as the tie-break; ends with
    ''' SetStartStopH.
    ''' </summary>
    Public Sub GetEncHighlights1()

        glEncStats.Clear()

        Dim p As c_EncHighlights

        glEncStats.Add(New c_EncStats)
        glEncStatsSort.Clear()
        glEncStatsSort.Add(0)

        For id = 1 To glEncHighlights.Count - 1
            p = glEncHighlights(id)
            ' Here glEncFilter.Sort is compared with the highlight Type rather than used as a
            ' column number.
            If p.Type = glEncFilter.Sort And p.bPlayoff = glEncyclopedia.Playoff Then
                glEncStatsSort.Add(id)
            End If
            p = Nothing
        Next

        Dim done As Boolean = False
        Do
            done = True
            For id = 1 To glEncStatsSort.Count - 2
                Dim SwapID As Boolean = False
                Dim Comp1 As Integer = 0
                Dim Comp2 As Integer = 0
                ' Only the left entry's HighStat is tested; when it is below 1 both keys become 0,
                ' so that pair is ordered by game date alone. Otherwise each entry reads Data at
                ' its own HighStat index.
                If glEncHighlights(glEncStatsSort(id)).HighStat < 1 Then
                    Comp1 = 0
                    Comp2 = 0
                Else
                    Comp1 = glEncHighlights(glEncStatsSort(id)).StatsNew(0).Data(glEncHighlights(glEncStatsSort(id)).HighStat)
                    Comp2 = glEncHighlights(glEncStatsSort(id + 1)).StatsNew(0).Data(glEncHighlights(glEncStatsSort(id + 1)).HighStat)
                End If
                If Comp1 < Comp2 Then
                    SwapID = True
                End If
                ' Ties fall back to the game found through GID: Year, then Month, then Day,
                ' swapping when the left is later, so earlier games come first. Comp1 and Comp2
                ' are overwritten at each level, so each nested test compares the newly loaded
                ' values.
                If Comp1 = Comp2 Then
                    Comp1 = glEncGames(glEncHighlights(glEncStatsSort(id)).GID).Year
                    Comp2 = glEncGames(glEncHighlights(glEncStatsSort(id + 1)).GID).Year
                    If Comp1 > Comp2 Then
                        SwapID = True
                    End If
                    If Comp1 = Comp2 Then
                        Comp1 = glEncGames(glEncHighlights(glEncStatsSort(id)).GID).Month
                        Comp2 = glEncGames(glEncHighlights(glEncStatsSort(id + 1)).GID).Month
                        If Comp1 > Comp2 Then
                            SwapID = True
                        End If
                        If Comp1 = Comp2 Then
                            Comp1 = glEncGames(glEncHighlights(glEncStatsSort(id)).GID).Day
                            Comp2 = glEncGames(glEncHighlights(glEncStatsSort(id + 1)).GID).Day
                            If Comp1 > Comp2 Then
                                SwapID = True
                            End If
                        End If
                    End If
                End If
                If SwapID = True Then
                    Dim tempid As Integer = glEncStatsSort(id)
                    glEncStatsSort(id) = glEncStatsSort(id + 1)
                    glEncStatsSort(id + 1) = tempid
                    done = False
                End If
            Next id
        Loop Until done = True

        SetStartStopH()

    End Sub

    ''' <summary>
    ''' Same listing and date tie-break as GetEncHighlights1, but the main key is always
    ''' StatsNew(0).Data(0), whatever HighStat holds.
    ''' </summary>
    Public Sub GetEncHighlights2()

        glEncStats.Clear()

        Dim p As c_EncHighlights

        glEncStats.Add(New c_EncStats)
        glEncStatsSort.Clear()
        glEncStatsSort.Add(0)

        For id = 1 To glEncHighlights.Count - 1
            p = glEncHighlights(id)
            If p.Type = glEncFilter.Sort And p.bPlayoff = glEncyclopedia.Playoff Then
                glEncStatsSort.Add(id)
            End If
            p = Nothing
        Next

        Dim done As Boolean = False
        Do
            done = True
            For id = 1 To glEncStatsSort.Count - 2
                Dim SwapID As Boolean = False
                Dim Comp1 As Integer = 0
                Dim Comp2 As Integer = 0
                ' No HighStat guard is needed because slot 0 is read for both entries.
                Comp1 = glEncHighlights(glEncStatsSort(id)).StatsNew(0).Data(0)
                Comp2 = glEncHighlights(glEncStatsSort(id + 1)).StatsNew(0).Data(0)
                If Comp1 < Comp2 Then
                    SwapID = True
                End If
                If Comp1 = Comp2 Then
                    Comp1 = glEncGames(glEncHighlights(glEncStatsSort(id)).GID).Year
                    Comp2 = glEncGames(glEncHighlights(glEncStatsSort(id + 1)).GID).Year
                    If Comp1 > Comp2 Then
                        SwapID = True
                    End If
                    If Comp1 = Comp2 Then
                        Comp1 = glEncGames(glEncHighlights(glEncStatsSort(id)).GID).Month
                        Comp2 = glEncGames(glEncHighlights(glEncStatsSort(id + 1)).GID).Month
                        If Comp1 > Comp2 Then
                            SwapID = True
                        End If
                        If Comp1 = Comp2 Then
                            Comp1 = glEncGames(glEncHighlights(glEncStatsSort(id)).GID).Day
                            Comp2 = glEncGames(glEncHighlights(glEncStatsSort(id + 1)).GID).Day
                            If Comp1 > Comp2 Then
                                SwapID = True
                            End If
                        End If
                    End If
                End If
                If SwapID = True Then
                    Dim tempid As Integer = glEncStatsSort(id)
                    glEncStatsSort(id) = glEncStatsSort(id + 1)
                    glEncStatsSort(id + 1) = tempid
                    done = False
                End If
            Next id
        Loop Until done = True

        SetStartStopH()

    End Sub

    ''' <summary>
    ''' Lists hit streaks for the current playoff setting, ordered by HighStat largest first, with
    ''' ties broken by the start date held at index 1 of Year, Month and Day, earliest first.
    ''' </summary>
    Public Sub GetEncHitStreak()

        glEncStats.Clear()

        Dim p As c_EncHitStreak

        glEncStats.Add(New c_EncStats)
        glEncStatsSort.Clear()
        glEncStatsSort.Add(0)

        For id = 1 To glEncHitStreaks.Count - 1
            p = glEncHitStreaks(id)

            ' The playoff flag is the only filter here; glEncFilter plays no part in this routine.
            If p.bPlayoff = glEncyclopedia.Playoff Then
                glEncStatsSort.Add(id)
            End If
            p = Nothing
        Next

        Dim done As Boolean = False
        Do
            done = True
            For id = 1 To glEncStatsSort.Count - 2
                Dim swap As Boolean = False
                Dim stat1 As Integer = 0
                Dim stat2 As Integer = 0
                stat1 = glEncHitStreaks(glEncStatsSort(id)).HighStat
                stat2 = glEncHitStreaks(glEncStatsSort(id + 1)).HighStat
                If stat1 < stat2 Then
                    swap = True
                End If
                ' Same tie-break pattern as the highlight sorts: stat1 and stat2 are reloaded at
                ' each level, and the later Year, then Month, then Day moves back.
                If stat1 = stat2 Then
                    stat1 = glEncHitStreaks(glEncStatsSort(id)).Year(1)
                    stat2 = glEncHitStreaks(glEncStatsSort(id + 1)).Year(1)
                    If stat1 > stat2 Then
                        swap = True
                    End If
                    If stat1 = stat2 Then
                        stat1 = glEncHitStreaks(glEncStatsSort(id)).Month(1)
                        stat2 = glEncHitStreaks(glEncStatsSort(id + 1)).Month(1)
                        If stat1 > stat2 Then
                            swap = True
                        End If
                        If stat1 = stat2 Then
                            stat1 = glEncHitStreaks(glEncStatsSort(id)).Day(1)
                            stat2 = glEncHitStreaks(glEncStatsSort(id + 1)).Day(1)
                            If stat1 > stat2 Then
                                swap = True
                            End If
                        End If
                    End If
                End If
                If swap = True Then
                    Dim tempid As Integer = glEncStatsSort(id)
                    glEncStatsSort(id) = glEncStatsSort(id + 1)
                    glEncStatsSort(id + 1) = tempid
                    done = False
                End If
            Next id
        Loop Until done = True

    End Sub

    ''' <summary>
    ''' Lists batting rows from glEncStatsPT_B with the same PA floor as GetBatterStats but no
    ''' MinPAQualR floor; franchise matching goes through the row's team.
    ''' </summary>
    Public Sub GetBatterStatsTeam()

        glEncStats.Clear()

        Dim p As c_EncStats

        glEncStats.Add(New c_EncStats)
        glEncStatsSort.Clear()
        glEncStatsSort.Add(0)

        For id = 1 To glEncStatsPT_B.Count - 1
            p = glEncStatsPT_B(id)

            Dim bDisplay As Boolean = True
            If p.Pitcher <> 0 Then
                bDisplay = False
            End If
            ' When both Franchise and Team are positive, the franchise comes from
            ' glEncTeams(p.Team) and overrides the row's own value. Example: row Franchise 2, Team
            ' 14, and glEncTeams(14).Franchise 5 give franTest 5.
            Dim franTest As Integer = p.Franchise
            If p.Franchise > 0 And p.Team > 0 Then
                franTest = glEncTeams(p.Team).Franchise
            End If
            ' With a positive filter, rows whose franTest is 0 or differs are dropped; with filter
            ' 0 neither check fires, so every franchise passes.
            If franTest = 0 And glEncFilter.Franchise > 0 Then
                bDisplay = False
            End If
            If franTest <> glEncFilter.Franchise And glEncFilter.Franchise > 0 Then
                bDisplay = False
            End If
            If p.ReplayStats(glEncFilter.Sort) = 0 Then
                bDisplay = False
            End If
            If p.bPlayoff <> glEncyclopedia.Playoff Then
                bDisplay = False
            End If
            ' Threshold choice matches GetBatterStats and applies only to columns 13 to 16, where
            ' ReplayStats(1) equal to iPA still passes.
            Dim iPA As Integer = glEncyclopedia.PAQualR
            If glEncyclopedia.Playoff = True Then iPA = glEncyclopedia.PAQualP
            Select glEncFilter.Sort
                Case 13, 14, 15, 16
                    If p.ReplayStats(1) < iPA Then
                        bDisplay = False
                    End If
            End Select
            If bDisplay = True Then
                glEncStatsSort.Add(id)
            End If
            p = Nothing
        Next

        Dim done As Boolean = False
        Do
            done = True
            For id = 1 To glEncStatsSort.Count - 2
                Dim swap As Boolean = False
                If glEncStatsPT_B(glEncStatsSort(id)).ReplayStats(glEncFilter.Sort) < glEncStatsPT_B(glEncStatsSort(id + 1)).ReplayStats(glEncFilter.Sort) Then
                    swap = True
                End If
                If swap = True Then
                    Dim tempid As Integer = glEncStatsSort(id)
                    glEncStatsSort(id) = glEncStatsSort(id + 1)
                    glEncStatsSort(id + 1) = tempid
                    done = False
                End If
            Next id
        Loop Until done = True

        SetStartStop()

    End Sub

    ''' <summary>
    ''' Collects regular-season stat rows for winners of the award type equal to glEncFilter.Sort,
    ''' then orders them by Year, earliest first, using glEncStatsPY_P.
    ''' </summary>
    Public Sub GetEncAwardsP()

        glEncStats.Clear()

        glEncStats.Add(New c_EncStats)
        glEncStatsSort.Clear()
        glEncStatsSort.Add(0)

        ' glEncAwards is walked from index 0, unlike the sources in the other routines, and each
        ' matching award can add zero, one or several StatIDs.
        For I As Integer = 0 To glEncAwards.Count - 1
            If glEncAwards(I).Type = glEncFilter.Sort Then
                For A As Integer = 0 To glEncUID(glEncAwards(I).UID).YearStatPNew.Count - 1
                    Dim EI As c_EncIndex = glEncUID(glEncAwards(I).UID).YearStatPNew(A)
                    ' Keeps only the winner's YearStatPNew entries for the award year with TeamID
                    ' 0 and no playoff flag.
                    If EI.YearID = glEncAwards(I).Year And EI.TeamID = 0 And EI.bPlayoff = False Then
                        ' StatID is taken as an index into glEncStatsPY_P, which the sort reads.
                        ' The same StatID matched through two awards is added twice.
                        glEncStatsSort.Add(EI.StatID)
                    End If
                    EI = Nothing
                Next
            End If
        Next I

        Dim done As Boolean = False
        Do
            done = True
            For id = 1 To glEncStatsSort.Count - 2
                Dim SwapID As Boolean = False
                ' Later years swap backward, so the list runs earliest year first; same-year
                ' entries keep award order.
                If glEncStatsPY_P(glEncStatsSort(id)).Year > glEncStatsPY_P(glEncStatsSort(id + 1)).Year Then
                    SwapID = True
                End If
                If SwapID = True Then
                    Dim tempid As Integer = glEncStatsSort(id)
                    glEncStatsSort(id) = glEncStatsSort(id + 1)
                    glEncStatsSort(id + 1) = tempid
                    done = False
                End If
            Next id
        Loop Until done = True

        SetStartStop()

    End Sub

    ''' <summary>
    ''' Fielding version of GetEncAwardsP: reads YearStatFNew, sorts by Year through glEncStatsPY_F,
    ''' and also requires the entry's PosID to match the award type.
    ''' </summary>
    Public Sub GetEncAwardsF()

        glEncStats.Clear()

        glEncStats.Add(New c_EncStats)
        glEncStatsSort.Clear()
        glEncStatsSort.Add(0)

        For I As Integer = 0 To glEncAwards.Count - 1
            If glEncAwards(I).Type = glEncFilter.Sort Then
                For A As Integer = 0 To glEncUID(glEncAwards(I).UID).YearStatFNew.Count - 1
                    Dim EI As c_EncIndex = glEncUID(glEncAwards(I).UID).YearStatFNew(A)
                    ' PosID must equal glEncFilter.Sort minus 4, tying award type to position by a
                    ' fixed offset. Example: Sort 7 keeps only entries with PosID 3.
                    If EI.YearID = glEncAwards(I).Year And EI.TeamID = 0 And EI.bPlayoff = False And EI.PosID = glEncFilter.Sort - 4 Then
                        glEncStatsSort.Add(EI.StatID)
                    End If
                    EI = Nothing
                Next
            End If
        Next I

        Dim done As Boolean = False
        Do
            done = True
            For id = 1 To glEncStatsSort.Count - 2
                Dim SwapID As Boolean = False
                If glEncStatsPY_F(glEncStatsSort(id)).Year > glEncStatsPY_F(glEncStatsSort(id + 1)).Year Then
                    SwapID = True
                End If
                If SwapID = True Then
                    Dim tempid As Integer = glEncStatsSort(id)
                    glEncStatsSort(id) = glEncStatsSort(id + 1)
                    glEncStatsSort(id + 1) = tempid
                    done = False
                End If
            Next id
        Loop Until done = True

        SetStartStop()

    End Sub

    ''' <summary>
    ''' Batting version of GetEncAwardsP: reads YearStatBNew and sorts by Year through
    ''' glEncStatsPY_B, earliest first.
    ''' </summary>
    Public Sub GetEncAwardsB()

        glEncStats.Clear()

        glEncStats.Add(New c_EncStats)
        glEncStatsSort.Clear()
        glEncStatsSort.Add(0)

        For I As Integer = 0 To glEncAwards.Count - 1
            If glEncAwards(I).Type = glEncFilter.Sort Then
                For A As Integer = 0 To glEncUID(glEncAwards(I).UID).YearStatBNew.Count - 1
                    Dim EI As c_EncIndex = glEncUID(glEncAwards(I).UID).YearStatBNew(A)
                    If EI.YearID = glEncAwards(I).Year And EI.TeamID = 0 And EI.bPlayoff = False Then
                        glEncStatsSort.Add(EI.StatID)
                    End If
                    EI = Nothing
                Next
            End If
        Next I

        Dim done As Boolean = False
        Do
            done = True
            For id = 1 To glEncStatsSort.Count - 2
                Dim SwapID As Boolean = False
                If glEncStatsPY_B(glEncStatsSort(id)).Year > glEncStatsPY_B(glEncStatsSort(id + 1)).Year Then
                    SwapID = True
                End If
                If SwapID = True Then
                    Dim tempid As Integer = glEncStatsSort(id)
                    glEncStatsSort(id) = glEncStatsSort(id + 1)
                    glEncStatsSort(id + 1) = tempid
                    done = False
                End If
            Next id
        Loop Until done = True

        SetStartStop()

    End Sub

    ''' <summary>
    ''' Lists single-season batting rows from glEncStatsPY_B using the season thresholds
    ''' MinPAQualSR, PAQualSR and PAQualSP, ordered largest first.
    ''' </summary>
    Public Sub GetBatterStatsSeason()

        glEncStats.Clear()

        Dim p As c_EncStats

        glEncStats.Add(New c_EncStats)
        glEncStatsSort.Clear()
        glEncStatsSort.Add(0)

        For id = 1 To glEncStatsPY_B.Count - 1
            p = glEncStatsPY_B(id)

            Dim bDisplay As Boolean = True
            If p.Year <= 0 Then
                bDisplay = False
            End If
            If p.Pitcher <> 0 Then
                bDisplay = False
            End If
            ' Franchise is resolved through the team as in GetBatterStatsTeam when both Franchise
            ' and Team are positive.
            Dim franTest As Integer = p.Franchise
            If p.Franchise > 0 And p.Team > 0 Then
                franTest = glEncTeams(p.Team).Franchise
            End If
            ' Stricter than GetBatterStatsTeam: filter 0 keeps only rows whose franTest is 0, and
            ' a positive filter needs an exact match. Example: filter 0 with franTest 5 drops the
            ' row.
            If glEncFilter.Franchise > 0 Then
                If franTest <> glEncFilter.Franchise Then
                    bDisplay = False
                End If
            Else
                If franTest <> 0 Then
                    bDisplay = False
                End If
            End If
            If p.ReplayStats(glEncFilter.Sort) = 0 Then
                bDisplay = False
            End If
            If p.bPlayoff <> glEncyclopedia.Playoff Then
                bDisplay = False
            End If
            ' Regular season only: ReplayStats(1) must be strictly above MinPAQualSR.
            If glEncyclopedia.Playoff = False Then
                If p.ReplayStats(1) <= glEncyclopedia.MinPAQualSR Then
                    bDisplay = False
                End If
            End If
            If p.Year = 0 Then bDisplay = False
            ' Season thresholds PAQualSR or PAQualSP apply only to columns 13 to 16, where
            ' reaching the value is enough.
            Dim iPA As Integer = glEncyclopedia.PAQualSR
            If glEncyclopedia.Playoff = True Then iPA = glEncyclopedia.PAQualSP
            Select glEncFilter.Sort
                Case 13, 14, 15, 16
                    If p.ReplayStats(1) < iPA Then
                        bDisplay = False
                    End If
            End Select
            If bDisplay = True Then
                glEncStatsSort.Add(id)
            End If
            p = Nothing
        Next

        Dim done As Boolean = False
        Do
            done = True
            For id = 1 To glEncStatsSort.Count - 2
                Dim swap As Boolean = False
                If glEncStatsPY_B(glEncStatsSort(id)).ReplayStats(glEncFilter.Sort) < glEncStatsPY_B(glEncStatsSort(id + 1)).ReplayStats(glEncFilter.Sort) Then
                    swap = True
                End If
                If swap = True Then
                    Dim tempid As Integer = glEncStatsSort(id)
                    glEncStatsSort(id) = glEncStatsSort(id + 1)
                    glEncStatsSort(id + 1) = tempid
                    done = False
                End If
            Next id
        Loop Until done = True

        SetStartStop()

    End Sub

    ''' <summary>
    ''' Lists single-season fielding rows from glEncStatsPY_F for the chosen position, with floors
    ''' on ReplayStats(2) divided by 3, ordered largest first.
    ''' </summary>
    Public Sub GetFielderStatsSeason()

        glEncStats.Clear()

        Dim p As c_EncStats

        glEncStats.Add(New c_EncStats)
        glEncStatsSort.Clear()
        glEncStatsSort.Add(0)

        For id = 1 To glEncStatsPY_F.Count - 1
            p = glEncStatsPY_F(id)

            Dim bDisplay As Boolean = True
            ' Any nonzero Team or Franchise, or a Year of 0 or below, drops the row, so only rows
            ' with Team 0 and Franchise 0 can be listed.
            If p.Team <> 0 Or p.Franchise <> 0 Or p.Year <= 0 Then
                bDisplay = False
            End If
            If p.Franchise <> glEncFilter.Franchise And p.Franchise > 0 Then
                bDisplay = False
            End If
            ' The row's FPos must equal glEncFilter.Pos exactly.
            If glEncFilter.Pos <> p.FPos Then
                bDisplay = False
            End If
            If p.bPlayoff <> glEncyclopedia.Playoff Then
                bDisplay = False
            End If
            If p.ReplayStats(glEncFilter.Sort) = 0 Then
                bDisplay = False
            End If
            ' The season threshold is scaled by position: Pos 1 uses a fifth, Pos 2 half, others
            ' the full value. Dividing an Integer with /= rounds the result back to a whole
            ' number. Example: 162 / 5 = 32.4 is stored as 32.
            Dim iInnonly As Integer = glEncyclopedia.InnQualSR
            If glEncyclopedia.Playoff = True Then iInnonly = glEncyclopedia.InnQualSP
            Select Case glEncFilter.Pos
                Case 1
                    iInnonly /= 5
                Case 2
                    iInnonly /= 2
            End Select
            ' Regular season only: ReplayStats(2) / 3 must be strictly above MinInnQualSR.
            ' Example: ReplayStats(2) of 300 gives 100, dropped when MinInnQualSR is 100.
            If glEncyclopedia.Playoff = False Then
                If p.ReplayStats(2) / 3 <= glEncyclopedia.MinInnQualSR Then
                    bDisplay = False
                End If
            End If
            Select glEncFilter.Sort
                ' Columns 9 to 11 also need ReplayStats(2) / 3 to reach the scaled iInnonly; equal
                ' passes.
                Case 9, 10, 11
                    If p.ReplayStats(2) / 3 < iInnonly Then
                        bDisplay = False
                    End If
            End Select
            If bDisplay = True Then
                glEncStatsSort.Add(id)
            End If
            p = Nothing
        Next

        Dim done As Boolean = False
        Do
            done = True
            For id = 1 To glEncStatsSort.Count - 2
                Dim swap As Boolean = False
                If glEncStatsPY_F(glEncStatsSort(id)).ReplayStats(glEncFilter.Sort) < glEncStatsPY_F(glEncStatsSort(id + 1)).ReplayStats(glEncFilter.Sort) Then
                    swap = True
                End If
                If swap = True Then
                    Dim tempid As Integer = glEncStatsSort(id)
                    glEncStatsSort(id) = glEncStatsSort(id + 1)
                    glEncStatsSort(id + 1) = tempid
                    done = False
                End If
            Next id
        Loop Until done = True

        SetStartStop()

    End Sub

    ''' <summary>
    ''' Lists career pitching rows from glEncStatsP_P with floors on ReplayStats(10) divided by 3,
    ''' and sorts columns 3 and 22 smallest first, the rest largest first.
    ''' </summary>
    Public Sub GetPitcherStats()

        glEncStats.Clear()

        Dim p As c_EncStats

        glEncStats.Add(New c_EncStats)
        glEncStatsSort.Clear()
        glEncStatsSort.Add(0)

        For id = 1 To glEncStatsP_P.Count - 1
            p = glEncStatsP_P(id)

            Dim bDisplay As Boolean = True
            If p.Pitcher <> 0 Then
                bDisplay = False
            End If
            If p.Franchise <> glEncFilter.Franchise And p.Franchise > 0 Then
                bDisplay = False
            End If
            If p.bPlayoff <> glEncyclopedia.Playoff Then
                bDisplay = False
            End If

            ' IPQualR or IPQualP is applied only to columns 2, 3, 22, 23 and 24. Example:
            ' ReplayStats(10) of 150 gives 50, dropped if the threshold is 51 and kept at 50.
            Dim iInnonly As Integer = glEncyclopedia.IPQualR
            If glEncyclopedia.Playoff = True Then iInnonly = glEncyclopedia.IPQualP
            Select Case glEncFilter.Sort
                Case 2, 3, 22, 23, 24
                    If p.ReplayStats(10) / 3 < iInnonly Then
                        bDisplay = False
                    End If
            End Select
            ' In the regular season the strict floor MinIPQualR applies to every column, not just
            ' the qualified ones.
            If glEncyclopedia.Playoff = False Then
                If p.ReplayStats(10) / 3 <= glEncyclopedia.MinIPQualR Then
                    bDisplay = False
                End If
            End If
            ' Columns 3 and 22 are exempt from the zero check, so rows with 0 there stay listed
            ' and, sorting smallest first, appear at the front.
            Select Case glEncFilter.Sort
                Case 3, 22
                Case Else
                    If p.ReplayStats(glEncFilter.Sort) = 0 Then
                        bDisplay = False
                    End If
            End Select
            If bDisplay = True Then
                glEncStatsSort.Add(id)
            End If
            p = Nothing
        Next

        Dim done As Boolean = False
        Do
            done = True
            For id = 1 To glEncStatsSort.Count - 2
                Dim swap As Boolean = False
                ' Ascending for columns 3 and 22 only; columns 2, 23 and 24 share the innings
                ' floor but still sort largest first.
                Select Case glEncFilter.Sort
                    Case 3, 22
                        If glEncStatsP_P(glEncStatsSort(id)).ReplayStats(glEncFilter.Sort) > glEncStatsP_P(glEncStatsSort(id + 1)).ReplayStats(glEncFilter.Sort) Then
                            swap = True
                        End If
                    Case Else
                        If glEncStatsP_P(glEncStatsSort(id)).ReplayStats(glEncFilter.Sort) < glEncStatsP_P(glEncStatsSort(id + 1)).ReplayStats(glEncFilter.Sort) Then
                            swap = True
                        End If
                End Select
                If swap = True Then
                    Dim tempid As Integer = glEncStatsSort(id)
                    glEncStatsSort(id) = glEncStatsSort(id + 1)
                    glEncStatsSort(id + 1) = tempid
                    done = False
                End If
            Next id
        Loop Until done = True

        SetStartStop()

    End Sub

    ''' <summary>
    ''' Team version of GetPitcherStats over glEncStatsPT_P: same innings floor, zero rules and sort
    ''' directions, but no MinIPQualR floor, and franchise is matched on the row's own Franchise
    ''' rather than through its team.
    ''' </summary>
    Public Sub GetPitcherStatsTeam()

        glEncStats.Clear()

        Dim p As c_EncStats

        glEncStats.Add(New c_EncStats)
        glEncStatsSort.Clear()
        glEncStatsSort.Add(0)

        For id = 1 To glEncStatsPT_P.Count - 1
            p = glEncStatsPT_P(id)

            Dim bDisplay As Boolean = True
            If p.Pitcher <> 0 Then
                bDisplay = False
            End If
            If p.Franchise <> glEncFilter.Franchise And p.Franchise > 0 Then
                bDisplay = False
            End If
            If p.bPlayoff <> glEncyclopedia.Playoff Then
                bDisplay = False
            End If
            Dim iInnonly As Integer = glEncyclopedia.IPQualR
            If glEncyclopedia.Playoff = True Then iInnonly = glEncyclopedia.IPQualP
            Select Case glEncFilter.Sort
                Case 2, 3, 22, 23, 24
                    If p.ReplayStats(10) / 3 < iInnonly Then
                        bDisplay = False
                    End If
            End Select
            Select Case glEncFilter.Sort
                Case 3, 22
                Case Else
                    If p.ReplayStats(glEncFilter.Sort) = 0 Then
                        bDisplay = False
                    End If
            End Select
            If bDisplay = True Then
                glEncStatsSort.Add(id)
            End If
            p = Nothing
        Next

        Dim done As Boolean = False
        Do
            done = True
            For id = 1 To glEncStatsSort.Count - 2
                Dim swap As Boolean = False
                Select Case glEncFilter.Sort
                    Case 3, 22
                        If glEncStatsPT_P(glEncStatsSort(id)).ReplayStats(glEncFilter.Sort) > glEncStatsPT_P(glEncStatsSort(id + 1)).ReplayStats(glEncFilter.Sort) Then
                            swap = True
                        End If
                    Case Else
                        If glEncStatsPT_P(glEncStatsSort(id)).ReplayStats(glEncFilter.Sort) < glEncStatsPT_P(glEncStatsSort(id + 1)).ReplayStats(glEncFilter.Sort) Then
                            swap = True
                        End If
                End Select
                If swap = True Then
                    Dim tempid As Integer = glEncStatsSort(id)
                    glEncStatsSort(id) = glEncStatsSort(id + 1)
                    glEncStatsSort(id + 1) = tempid
                    done = False
                End If
            Next id
        Loop Until done = True

        SetStartStop()

    End Sub

    ''' <summary>
    ''' Lists single-season pitching rows from glEncStatsPY_P with the season thresholds IPQualSR,
    ''' IPQualSP and MinIPQualSR, franchise resolved through the team, and the same column
    ''' directions as GetPitcherStats.
    ''' </summary>
    Public Sub GetPitcherStatsSeason()

        glEncStats.Clear()

        Dim p As c_EncStats

        glEncStats.Add(New c_EncStats)
        glEncStatsSort.Clear()
        glEncStatsSort.Add(0)

        For id = 1 To glEncStatsPY_P.Count - 1
            p = glEncStatsPY_P(id)

            Dim bDisplay As Boolean = True
            If p.Year <= 0 Then
                bDisplay = False
            End If
            If p.Pitcher <> 0 Then
                bDisplay = False
            End If
            Dim franTest As Integer = p.Franchise
            If p.Franchise > 0 And p.Team > 0 Then
                franTest = glEncTeams(p.Team).Franchise
            End If
            ' Filter 0 keeps only rows whose resolved franchise is 0; a positive filter needs an
            ' exact match, as in GetBatterStatsSeason.
            If glEncFilter.Franchise > 0 Then
                If franTest <> glEncFilter.Franchise Then
                    bDisplay = False
                End If
            Else
                If franTest <> 0 Then
                    bDisplay = False
                End If
            End If
            If p.bPlayoff <> glEncyclopedia.Playoff Then
                bDisplay = False
            End If
            Dim iInnonly As Integer = glEncyclopedia.IPQualSR
            If glEncyclopedia.Playoff = True Then iInnonly = glEncyclopedia.IPQualSP
            ' Regular season only: ReplayStats(10) / 3 must be strictly above MinIPQualSR.
            If glEncyclopedia.Playoff = False Then
                If p.ReplayStats(10) / 3 <= glEncyclopedia.MinIPQualSR Then
                    bDisplay = False
                End If
            End If
            ' Columns 2, 3, 22, 23 and 24 need ReplayStats(10) / 3 to reach iInnonly; equal
            ' passes.
            Select Case glEncFilter.Sort
                Case 2, 3, 22, 23, 24
                    If p.ReplayStats(10) / 3 < iInnonly Then
                        bDisplay = False
                    End If
            End Select
            Select Case glEncFilter.Sort
                Case 3, 22
                Case Else
                    If p.ReplayStats(glEncFilter.Sort) = 0 Then
                        bDisplay = False
                    End If
            End Select
            If p.Year = 0 Then bDisplay = False
            If bDisplay = True Then
                glEncStatsSort.Add(id)
            End If
            p = Nothing
        Next

        Dim done As Boolean = False
        Do
            done = True
            For id = 1 To glEncStatsSort.Count - 2
                Dim swap As Boolean = False
                ' Columns 3 and 22 sort smallest first, matching their exemption from the zero
                ' check above.
                Select Case glEncFilter.Sort
                    Case 3, 22
                        If glEncStatsPY_P(glEncStatsSort(id)).ReplayStats(glEncFilter.Sort) > glEncStatsPY_P(glEncStatsSort(id + 1)).ReplayStats(glEncFilter.Sort) Then
                            swap = True
                        End If
                    Case Else
                        If glEncStatsPY_P(glEncStatsSort(id)).ReplayStats(glEncFilter.Sort) < glEncStatsPY_P(glEncStatsSort(id + 1)).ReplayStats(glEncFilter.Sort) Then
                            swap = True
                        End If
                End Select
                If swap = True Then
                    Dim tempid As Integer = glEncStatsSort(id)
                    glEncStatsSort(id) = glEncStatsSort(id + 1)
                    glEncStatsSort(id + 1) = tempid
                    done = False
                End If
            Next id
        Loop Until done = True

        SetStartStop()

    End Sub

    ''' <summary>
    ''' Lists career fielding rows from glEncStatsP_F for the chosen position, using the career
    ''' thresholds InnQualR, InnQualP and MinInnQualR, ordered largest first.
    ''' </summary>
    Public Sub GetFielderStats()

        glEncStats.Clear()

        Dim p As c_EncStats

        glEncStats.Add(New c_EncStats)
        glEncStatsSort.Clear()
        glEncStatsSort.Add(0)

        For id = 1 To glEncStatsP_F.Count - 1
            p = glEncStatsP_F(id)

            Dim bDisplay As Boolean = True
            ' A nonzero Pitcher or Team, or a playoff flag that differs from the glEncyclopedia
            ' setting, drops the row in one combined test.
            If p.Pitcher <> 0 Or p.Team <> 0 Or p.bPlayoff <> glEncyclopedia.Playoff Then
                bDisplay = False
            End If
            If p.Franchise <> glEncFilter.Franchise And p.Franchise > 0 Then
                bDisplay = False
            End If
            If glEncFilter.Pos <> p.FPos Then
                bDisplay = False
            End If
            ' Same position scaling as GetFielderStatsSeason, on the career thresholds: Pos 1 a
            ' fifth, Pos 2 half, with the result rounded back to an Integer.
            Dim iInnonly As Integer = glEncyclopedia.InnQualR
            If glEncyclopedia.Playoff = True Then iInnonly = glEncyclopedia.InnQualP
            Select Case glEncFilter.Pos
                Case 1
                    iInnonly /= 5
                Case 2
                    iInnonly /= 2
            End Select
            If p.ReplayStats(glEncFilter.Sort) = 0 Then
                bDisplay = False
            End If
            ' Regular season only: ReplayStats(2) / 3 must be strictly above MinInnQualR, whatever
            ' column is chosen.
            If glEncyclopedia.Playoff = False Then
                If p.ReplayStats(2) / 3 <= glEncyclopedia.MinInnQualR Then
                    bDisplay = False
                End If
            End If
            ' Columns 9 to 11 also need ReplayStats(2) / 3 to reach iInnonly.
            Select Case glEncFilter.Sort
                Case 9, 10, 11
                    If p.ReplayStats(2) / 3 < iInnonly Then
                        bDisplay = False
                    End If
            End Select
            If bDisplay = True Then
                glEncStatsSort.Add(id)
            End If
            p = Nothing
        Next

        Dim done As Boolean = False
        Do
            done = True
            For id = 1 To glEncStatsSort.Count - 2
                Dim swap As Boolean = False
                ' Largest first for every column; equal values keep their collection order.
                If glEncStatsP_F(glEncStatsSort(id)).ReplayStats(glEncFilter.Sort) < glEncStatsP_F(glEncStatsSort(id + 1)).ReplayStats(glEncFilter.Sort) Then
                    swap = True
                End If
                If swap = True Then
                    Dim tempid As Integer = glEncStatsSort(id)
                    glEncStatsSort(id) = glEncStatsSort(id + 1)
                    glEncStatsSort(id + 1) = tempid
                    done = False
                End If
            Next id
        Loop Until done = True

        SetStartStop()

    End Sub

End Module
