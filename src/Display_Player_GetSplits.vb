' Builds split totals for the player chosen by glData.PID into the shared glSplits collection,
' using either the pitcher or the batter game logs. Each method clears glSplits and creates a
' fixed block of split rows plus rows for team-sort slots. It then walks the player's log index
' and adds each game's first 25 columns into one row per split category, appending a park row the
' first time a park appears. A final pass over every row turns summed columns into ratio columns.
' Both methods rebuild the same glSplits, so the last one called owns its contents.
Imports PC_Replay_Baseball.Def_Collections

Module Display_Player_GetSplits
#Region "Get"
    Public Sub GetPitcherSplits()

        glSplits.Clear()

        ' Rows 0 to 12 are fixed and team-sort rows start at 13; with 30 teams this creates rows 0
        ' to 41, and the first park row becomes 42.
        For i As Integer = 0 To 12 + glTeamsDB.Count - 1
            glSplits.Add(New c_Stats1_COL(40))
        Next

        Dim gpArray() As Integer = {0}
        Dim lNumParks As Integer
        ' Data(0) of the index row holds the entry count; entries of zero or less are skipped, the
        ' rest point into glLogP.
        For j As Integer = 1 To glLogP_Index(glData.PID).Data(0)
            If glLogP_Index(glData.PID).Data(j) > 0 Then
                Dim g As c_Stats1_COL = glLogP(glLogP_Index(glData.PID).Data(j))
                Dim iMonth As Integer = glScheduleDB(g.Data(1)).Month
                Dim iPark As Integer = CInt(glScheduleDB(g.Data(1)).GamePark)
                Dim index As Integer = 0
                ' A game with no GamePark falls back to the park of the schedule's Team(1).
                If iPark = 0 Then iPark = glTeamsDB(glScheduleDB(g.Data(1)).Team(1)).Park

                'Create New Gameparks Splits
                For c = 1 To lNumParks
                    If gpArray(c) = iPark Then
                        index = c + 12 + glTeamsDB.Count - 1
                        Exit For
                    End If
                Next
                ' index stays 0 only for a park not seen yet; rows are appended in the same order
                ' parks are numbered in gpArray (slot 0 unused), so the computed index always
                ' equals the new row's position, and Data(0) of that row stores the park id.
                If index = 0 Then
                    lNumParks = lNumParks + 1
                    ReDim Preserve gpArray(lNumParks)
                    index = lNumParks + 12 + glTeamsDB.Count - 1
                    gpArray(lNumParks) = iPark
                    glSplits.Add(New c_Stats1_COL(40))
                    glSplits(index).Data(0) = iPark
                End If

                '0=Home
                '1=Away

                Dim i1 = CInt(g.Data(53))  '0=HOME Team, 1=AWAY Team
                Dim iOppTeamIndex As Integer = 0
                'Get opponents index 'Team Sort
                For k As Integer = 1 To glTeamsDB.Count - 1
                    ' The opponent is the schedule team on the side opposite Data(53); its
                    ' position k in glTeamSort selects row k + 12.
                    If glScheduleDB(g.Data(1)).Team(1 - i1) = glTeamSort(k) Then
                        iOppTeamIndex = k + 12
                        Exit For
                    End If

                Next

                Dim i2 As Integer = 0
                ' Months 1 to 4 share row 2, months 5 to 8 map to rows 3 to 6 (June gives 4),
                ' later months go to row 7.
                Select Case iMonth
                    Case 1 To 4 : i2 = 2
                    Case 5 To 8 : i2 = iMonth - 2
                    Case Else : i2 = 7
                End Select
                Dim i4 As Integer = 9
                If g.Data(6) = 1 Then i4 = 8

                ' The side row is 1 - Data(53), so Data(53)=0 lands in row 1 and Data(53)=1 in row
                ' 0.
                Dim i5 As Integer = 1 - i1
                Dim i6 As Integer = 0
                ' Data(3) takes precedence over Data(4); a game with neither flag set goes to row
                ' 12.
                If g.Data(3) = 1 Then
                    i6 = 10
                ElseIf g.Data(4) = 1 Then
                    i6 = 11
                Else
                    i6 = 12
                End If

                ' Only columns 1 to 25 are summed, and each game feeds six rows.
                For x = 1 To 25
                    glSplits(i5).Data(x) += g.Data(x)
                    glSplits(i2).Data(x) += g.Data(x)
                    glSplits(i4).Data(x) += g.Data(x)
                    glSplits(i6).Data(x) += g.Data(x)
                    glSplits(iOppTeamIndex).Data(x) += g.Data(x)
                    glSplits(index).Data(x) += g.Data(x)
                Next
                g = Nothing
            End If
        Next
        '******************************************************************
        For k As Integer = 0 To glSplits.Count - 1
            ' Data(11) is used in thirds: Data(11)=27 and Data(14)=3 give 27/3=9 and
            ' Data(22)=27/9=3. Columns 22 and 23 lie inside the summed range, so a row with
            ' Data(11)=0 keeps its summed value instead of a ratio.
            Dim iTemp1 = 9 * glSplits(k).Data(14)
            Dim iTemp2 = glSplits(k).Data(11) / 3
            If iTemp2 > 0 Then glSplits(k).Data(22) = iTemp1 / iTemp2
            iTemp1 = glSplits(k).Data(12) + glSplits(k).Data(16)
            iTemp2 = glSplits(k).Data(11) / 3
            If iTemp2 > 0 Then glSplits(k).Data(23) = iTemp1 / iTemp2
            iTemp1 = glSplits(k).Data(18)
            iTemp2 = glSplits(k).Data(16)
            If iTemp2 > 0 Then glSplits(k).Data(26) = iTemp1 / iTemp2
            iTemp1 = glSplits(k).Data(18)
            ' The extra division by 9 scales Data(18) per nine: Data(11)=27 gives 1, so Data(18)=6
            ' yields 6.
            iTemp2 = glSplits(k).Data(11) / 3 / 9
            If iTemp2 > 0 Then glSplits(k).Data(27) = iTemp1 / iTemp2
        Next
    End Sub

    Public Sub GetBatterSplits()

        glSplits.Clear()

        ' Batter rows: 0 to 5 month groups, 6 and 7 by Data(54), 8 and 9 by score, 9 plus
        ' Data(29), team-sort rows from 19, then parks.
        For i As Integer = 0 To 18 + glTeamsDB.Count - 1
            glSplits.Add(New c_Stats1_COL(40))
        Next

        Dim gpArray() As Integer = {0}
        Dim lNumParks As Integer
        For j As Integer = 1 To glLogB_Index(glData.PID).Data(0)
            If glLogB_Index(glData.PID).Data(j) > 0 Then
                Dim g As c_Stats1_COL = glLogB(glLogB_Index(glData.PID).Data(j))
                Dim iMonth As Integer = glScheduleDB(g.Data(1)).Month
                Dim iPark As Integer = CInt(glScheduleDB(g.Data(1)).GamePark)
                Dim index As Integer = 0
                If iPark = 0 Then iPark = glTeamsDB(glScheduleDB(g.Data(1)).Team(1)).Park

                'Create New Gameparks Splits
                For c = 1 To lNumParks
                    If gpArray(c) = iPark Then
                        index = c + 18 + glTeamsDB.Count - 1
                        Exit For
                    End If
                Next
                If index = 0 Then
                    lNumParks = lNumParks + 1
                    ReDim Preserve gpArray(lNumParks)
                    index = lNumParks + 18 + glTeamsDB.Count - 1
                    gpArray(lNumParks) = iPark
                    glSplits.Add(New c_Stats1_COL(40))
                    glSplits(index).Data(0) = iPark
                End If

                '0=Home
                '1=Away

                Dim i1 = CInt(g.Data(53))  '0=HOME Team, 1=AWAY Team
                Dim iOppTeamIndex As Integer = 0
                'Get opponents index 'Team Sort
                For k As Integer = 1 To glTeamsDB.Count - 1
                    If glScheduleDB(g.Data(1)).Team(1 - i1) = glTeamSort(k) Then
                        iOppTeamIndex = k + 18
                        Exit For
                    End If
                Next

                Dim i2 As Integer = 0
                Select Case iMonth
                    Case 1 To 4 : i2 = 0
                    ' Months 5 to 8 map to rows 1 to 4; July gives 3.
                    Case 5 To 8 : i2 = iMonth - 4
                    Case Else : i2 = 5
                End Select
                Dim i4 As Integer = 7
                If g.Data(54) = 0 Then i4 = 6
                Dim x5 As Integer = 9 + g.Data(29)
                Dim x4 As Integer = 8
                ' If the player's side, taken from Data(53), has a lower Score(0, ...) than the
                ' opponent, the game goes to row 9; ties and wins stay in row 8.
                If glScheduleDB(g.Data(1)).Score(0, i1) < glScheduleDB(g.Data(1)).Score(0, 1 - i1) Then x4 = 9
                ' Column 3 counts logged games per row instead of summing the log's column 3,
                ' which the loop below skips.
                glSplits(x5).Data(3) += 1 ' G
                glSplits(i2).Data(3) += 1 ' G
                glSplits(i4).Data(3) += 1 ' G
                glSplits(x4).Data(3) += 1 ' G
                glSplits(iOppTeamIndex).Data(3) += 1 ' G
                glSplits(index).Data(3) += 1 ' G
                For x = 1 To 25
                    If x <> 3 Then
                        glSplits(x5).Data(x) += g.Data(x)
                        glSplits(i2).Data(x) += g.Data(x)
                        glSplits(i4).Data(x) += g.Data(x)
                        glSplits(x4).Data(x) += g.Data(x)
                        glSplits(iOppTeamIndex).Data(x) += g.Data(x)
                        glSplits(index).Data(x) += g.Data(x)
                    End If
                Next
                g = Nothing
            End If
        Next
        '******************************************************************
        For k As Integer = 0 To glSplits.Count - 1
            Dim iTemp1 = glSplits(k).Data(6)
            Dim iTemp2 = glSplits(k).Data(4)
            ' A ratio is written only when its divisor is positive; otherwise the column keeps
            ' whatever the summing left in it.
            If iTemp2 > 0 Then glSplits(k).Data(15) = iTemp1 / iTemp2
            iTemp1 = glSplits(k).Data(6) + glSplits(k).Data(13) + glSplits(k).Data(22)
            iTemp2 = glSplits(k).Data(4) + glSplits(k).Data(13) + glSplits(k).Data(20) + glSplits(k).Data(22)
            If iTemp2 > 0 Then glSplits(k).Data(16) = iTemp1 / iTemp2
            ' Data(18) is rebuilt unconditionally: Data(6)=10, Data(7)=2, Data(8)=1, Data(9)=1
            ' give 6+4+3+4=17, and Data(4)=40 then makes Data(17)=0.425.
            Dim iTemp3 As Integer = glSplits(k).Data(6) - glSplits(k).Data(7) - glSplits(k).Data(8) - glSplits(k).Data(9)
            glSplits(k).Data(18) = iTemp3 + (glSplits(k).Data(7) * 2) + (glSplits(k).Data(8) * 3) + (glSplits(k).Data(9) * 4)
            iTemp1 = glSplits(k).Data(18)
            iTemp2 = glSplits(k).Data(4)
            If iTemp2 > 0 Then glSplits(k).Data(17) = iTemp1 / iTemp2
            ' Data(24) is always overwritten, even when a zero divisor left Data(16) or Data(17)
            ' at its summed value.
            glSplits(k).Data(24) = glSplits(k).Data(16) + glSplits(k).Data(17)
        Next
    End Sub
#End Region

End Module
