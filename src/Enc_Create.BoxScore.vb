' Builds an encyclopedia box score for one game from the live game state and the schedule record,
' then saves it to disk. Each of the two teams gets its final line score, per-inning scores and
' batting and pitching rows, and the box gets one footer string of game notes. Batting rows follow
' the order in BoxOrder and end with a Totals row; pitching rows end with a Totals row taken from
' entry 0. The finished box is passed to AddEncPBP before it is written as Box_<game>.re4.
Partial Module Enc_Create

    Public Sub AddEncBoxScore(ByVal iGameNo As Integer, ByVal iYear As Integer)
        Dim lCount, i, j, k As Integer
        Dim dCount, dBat As Double
        Dim lSubCount As Integer
        Dim sFileName As String
        Dim Box As New c_EncBox
        Dim bStats As c_BatStats
        Dim g As Integer
        Dim sLastName As String
        With Box
            g = glGA(0).id

            .Teams.Add(New c_EncBoxTeam)
            .Teams.Add(New c_EncBoxTeam)

            For i = 0 To 1
                ' Both teams' IDs go through mTeamID, and Stats slots 1 to 5 hold runs, hits,
                ' errors, LOB and double plays in that order.
                .Teams(i).ID = mTeamID(glScheduleDB(g).Team(i))
                .Teams(i).Stats(1) = glScheduleDB(g).Score(0, i)  'To adapt to encyclopedia it assumes the final score
                .Teams(i).Stats(2) = glScheduleDB(g).Hits(i)
                .Teams(i).Stats(3) = glScheduleDB(g).Errors(i)
                .Teams(i).Stats(4) = glGA(0).Team(i).LOB
                .Teams(i).Stats(5) = glGA(0).Team(i).DP
            Next i

            'Park
            .Park = mParks(glTeamsDB(glGA(glData.RTSGame).Team(1).id).Park)
            If glScheduleDB(g).GamePark > 0 Then
                .Park = mParks(glScheduleDB(g).GamePark)
            End If

            .Day = glScheduleDB(g).Day
            .Month = glScheduleDB(g).Month
            .Year = iYear

            'Score by Inning
            For i = 0 To 1
                ' Inns is sized to inn_2020 and filled from index 1, so slot 0 stays empty.
                ReDim .Teams(i).Inns(glGA(0).inn_2020)
                lCount = glGA(glData.RTSGame).inn_2020
                For j = 1 To lCount
                    If j = glGA(glData.RTSGame).inn_2020 Then
                        ' Only team 1's last inning can show "x", and only when ScoreX is set and
                        ' the inning is past NoInns - 1; for example, NoInns 9 with inn_2020 9
                        ' gives j = 9 > 8.
                        If j > glGA(glData.RTSGame).NoInns - 1 And glGA(glData.RTSGame).ScoreX And i = 1 Then
                            .Teams(i).Inns(j) = "x"
                        Else
                            .Teams(i).Inns(j) = Format(glGA(0).Team(i).InnScore(j))
                        End If
                    Else
                        .Teams(i).Inns(j) = Format(glGA(0).Team(i).InnScore(j))
                    End If
                Next j
            Next i


            'Get Batting Information
            For k = 0 To 1
                ' BoxOrder holds two characters per batter, so "0102" (length 4) gives 3 passes:
                ' slots "01" and "02", then a last pass with Number 0 that becomes the Totals row.
                dCount = Len(glGA(0).Team(k).BoxOrder) / 2 + 1
                For dBat = 1 To dCount
                    bStats = New c_BatStats
                    Dim Number As Integer = 0
                    Dim Indent As String = ""
                    ' The last pass keeps Number at 0 and reads BatStats(0), which holds the team
                    ' totals.
                    If dBat = Len(glGA(0).Team(k).BoxOrder) / 2 + 1 Then Number = 0
                    If Not dBat = Len(glGA(0).Team(k).BoxOrder) / 2 + 1 Then
                        Number = Val(Mid(glGA(0).Team(k).BoxOrder, 1 + (dBat - 1) * 2, 2))
                        ' Slot numbers above 9 get a leading indent on the player's name.
                        If Number > 9 Then Indent = "   "
                    End If
                    bStats = glGA(glData.RTSGame).Team(k).BatStats(Number)
                    ' Number is replaced by the stats entry's id, which is then used as the roster
                    ' index for the name lookup.
                    Number = glGA(glData.RTSGame).Team(k).BatStats(Number).id

                    ' When the team has a DH, a player with position code 1, no at-bats and no
                    ' walks gets no row; GoTo skips the Add.
                    If glGA(glData.RTSGame).Team(k).DH = 1 And bStats.Field.POS = 1 And bStats.AB(0) = 0 And bStats.BB(0) = 0 Then GoTo nextbat

                    Box.Teams(k).Batting.Add(New c_EncBoxPlayer)
                    With .Teams(k).Batting(.Teams(k).Batting.Count - 1)
                        If Number = 0 Then
                            .Name = "Totals"
                        Else
                            .Name = Indent & Library_Baseball.fGetName(glBattersDB(glGA(glData.RTSGame).Team(k).BatRosterID(Number)).UID)
                            sLastName = ""
                            For lSubCount = 0 To 5
                                ' Position entries that compare equal to 0 are skipped; each other
                                ' entry adds its short position code and a trailing space.
                                If Not Trim(bStats.Field.PosString(lSubCount)) = 0 Then
                                    sLastName = sLastName & Library_Baseball.fGetFieldPosShort(bStats.Field.PosString(lSubCount), True) & " "
                                End If
                            Next lSubCount
                            .Name &= "," & sLastName
                        End If
                        ' Slots 1 to 11 are batting counts and 13 to 18 are fielding counts; slot
                        ' 12 is kept for the average set below.
                        .Stats(1) = bStats.AB(0)
                        .Stats(2) = bStats.Runs(0)
                        .Stats(3) = bStats.Hits(0, 0)
                        .Stats(4) = bStats.Hits(2, 0)
                        .Stats(5) = bStats.Hits(3, 0)
                        .Stats(6) = bStats.Hits(4, 0)
                        .Stats(7) = bStats.RBI(0)
                        .Stats(8) = bStats.BB(0)
                        .Stats(9) = bStats.k(0)
                        .Stats(10) = bStats.sB(0)
                        .Stats(11) = bStats.CS(0)

                        .Stats(13) = bStats.Field.PutOut(0)
                        .Stats(14) = bStats.Field.Assist(0)
                        .Stats(15) = bStats.Field.FError(0)
                        .Stats(16) = bStats.Field.DP(0)
                        .Stats(17) = bStats.Field.sB
                        .Stats(18) = bStats.Field.CS

                        Dim Average As Single = bStats.AVG
                        Dim totalab As Integer = 0
                        Dim totalhits As Integer = 0
                        ' If the stored average is zero and the game isn't archived, the average
                        ' is rebuilt from this game's at-bats and hits plus season totals (Data
                        ' index 4 and 6). The Totals row uses the team table and players use their
                        ' own table; for example, 100 at-bats and 25 hits give .250.
                        If bStats.AVG = 0 And Not glScheduleDB(glGA(glData.RTSGame).id).Archived Then
                            If Number = 0 Then
                                totalab = (glTStatsB(glGA(glData.RTSGame).Team(k).id).Data(4, 0, 0) + bStats.AB(0))
                                totalhits = (glTStatsB(glGA(glData.RTSGame).Team(k).id).Data(6, 0, 0) + bStats.Hits(0, 0))
                            Else
                                totalab = bStats.AB(0)
                                totalhits = bStats.Hits(0, 0)
                                Dim uid As Integer = glBattersDB(glGA(glData.RTSGame).Team(k).BatRosterID(Number)).UID
                                Dim batid As Integer = glUIDDB(uid).BatID
                                ' Players with no BatID use only this game's numbers.
                                If batid > 0 Then
                                    totalab += glPStatsB(batid).Data(4, 0, 0)
                                    totalhits += glPStatsB(batid).Data(6, 0, 0)
                                End If
                            End If
                            ' When there are no at-bats the stored average stays in place, which
                            ' avoids dividing by zero.
                            If totalab > 0 Then Average = totalhits / totalab
                        End If
                        .Stats(12) = Average
                    End With
nextbat:


                Next dBat

                'Get Pitching Information
                lCount = glGA(glData.RTSGame).Team(k).PitchStats.Count
                ' The last pass reads PitchStats(0) as the Totals row, so only entries 1 to Count
                ' - 1 are individual pitchers.
                For i = 1 To lCount
                    Dim Ending As String = ""
                    Dim pStats As New c_PitchStats
                    Dim PitcherID As Integer = 0

                    .Teams(k).Pitching.Add(New c_EncBoxPlayer)
                    With .Teams(k).Pitching(.Teams(k).Pitching.Count - 1)
                        If i = glGA(glData.RTSGame).Team(k).PitchStats.Count Then
                            pStats = glGA(glData.RTSGame).Team(k).PitchStats(0)
                            PitcherID = glGA(glData.RTSGame).Team(k).PitchStats(0).id
                            .Name = "Totals"
                        Else
                            pStats = glGA(glData.RTSGame).Team(k).PitchStats(i)
                            PitcherID = glGA(glData.RTSGame).Team(k).PitchStats(i).id

                            .Name = Library_Baseball.fGetName(glPitchersDB(glGA(glData.RTSGame).Team(k).PitchRosterID(PitcherID)).UID)

                            ' Decision tags are added only once the game is over; win and loss
                            ' tags also show the pitcher's record from the schedule entry.
                            If glGA(glData.RTSGame).Over Then
                                If PitcherID = glGA(glData.RTSGame).Team(k).wp Then
                                    If pStats.Track_BS = 1 Then
                                        Ending = " (BW, "
                                    Else
                                        Ending = " (W, "
                                    End If
                                    Ending = Ending & Format(glScheduleDB(glGA(glData.RTSGame).id).WPWin) & "-" & Format(glScheduleDB(glGA(glData.RTSGame).id).WPLoss) & ")"
                                End If
                                If PitcherID = glGA(glData.RTSGame).Team(k).LP Then
                                    If pStats.Track_BS = 1 Then
                                        Ending = " (BL, "
                                    Else
                                        Ending = " (L, "
                                    End If
                                    Ending = Ending & Format(glScheduleDB(glGA(glData.RTSGame).id).LPWin) & "-" & Format(glScheduleDB(glGA(glData.RTSGame).id).LPLoss) & ")"
                                End If
                                ' The save tag replaces any earlier Ending instead of adding to
                                ' it.
                                If PitcherID = glGA(glData.RTSGame).Team(k).sP Then
                                    Ending = " (S, " & Format(glScheduleDB(glGA(glData.RTSGame).id).SPS) & ")"
                                End If
                                ' Blown-save and hold numbers add 1 to the running totals, so this
                                ' game is counted in the shown number.
                                If pStats.Track_BS = 1 And Not PitcherID = glGA(glData.RTSGame).Team(k).LP And Not PitcherID = glGA(glData.RTSGame).Team(k).wp Then
                                    Ending = Ending & " (BS, " & Format(pStats.Track_BS_Cum + 1) & ")"
                                End If
                                ' A hold appears only with no blown save and for a pitcher who has
                                ' no win, loss or save here.
                                If pStats.Track_Hold = 1 And pStats.Track_BS = 0 And Not PitcherID = glGA(glData.RTSGame).Team(k).LP And Not PitcherID = glGA(glData.RTSGame).Team(k).wp And Not PitcherID = glGA(glData.RTSGame).Team(k).sP Then
                                    Ending = Ending & " (H, " & Format(pStats.Track_Hold_Cum + 1) & ")"
                                End If
                            End If
                            .Name &= Ending
                        End If

                        .Stats(1) = pStats.IP(0)
                        .Stats(2) = pStats.Hits(0, 0)
                        .Stats(3) = pStats.r(0)
                        .Stats(4) = pStats.eR(0)
                        .Stats(5) = pStats.BB(0)
                        .Stats(6) = pStats.k(0)
                        .Stats(7) = pStats.Hits(4, 0)
                        .Stats(8) = pStats.BF(0)

                        ' The Totals row gets no ERA in slot 9.
                        If Not .Name = "Totals" Then
                            Dim ERA As Single = 0
                            ' A fallback ERA is figured from this game's line as earned runs × 27
                            ' / IP; 2 earned runs with an IP value of 18 give 3.0. It is used only
                            ' when the stored ERA is not positive.
                            If pStats.IP(0) > 0 Then ERA = (pStats.eR(0) * 27) / pStats.IP(0)
                            If pStats.ERA > 0 Then
                                .Stats(9) = pStats.ERA
                            Else
                                .Stats(9) = ERA
                            End If
                        End If
                    End With
                Next i
            Next k

            'Get Footer Information
            For k = 1 To 8
                ' Notes are added in a fixed order; case 1 assigns the footer instead of adding to
                ' it, so any earlier text is cleared.
                Select Case k
                    Case 1
                        .Footer = "Balks: " & fGetBalk_Box(-1)
                    Case 2
                        .Footer &= " WP: " & fGetWP_Box(-1)
                    Case 3
                        .Footer &= " IBB: " & fGetIBB_Box(-1)
                    Case 4
                        .Footer &= " HBP: " & fGetHBP_Box(-1)
                    Case 5
                        .Footer &= " PO: " & fGetPO_P(-1)
                    Case 6
                        ' The called-game note is added only when Called is positive and names the
                        ' inning from inn_2020.
                        If glGA(glData.RTSGame).Called > 0 Then
                            .Footer &= " Game Called in " & fGetTH(glGA(glData.RTSGame).inn_2020) & "."
                        End If
                    Case 7
                        ' GameLength is split into hours and zero-padded minutes; 135 gives
                        ' "2:15".
                        .Footer &= " Time of Game: " & Format(Int(glScheduleDB(glGA(glData.RTSGame).id).GameLength / 60))
                        .Footer &= ":" & Right("00" & Format(glScheduleDB(glGA(glData.RTSGame).id).GameLength - (Int(glScheduleDB(glGA(glData.RTSGame).id).GameLength / 60) * 60)), 2)
                    Case 8
                        If Not glScheduleDB(glGA(glData.RTSGame).id).MVPString = "" Then
                            ' The first five characters of MVPString are dropped before it is
                            ' added.
                            .Footer &= " MVP: " & Right(glScheduleDB(glGA(glData.RTSGame).id).MVPString, Len(glScheduleDB(glGA(glData.RTSGame).id).MVPString) - 5)
                        End If
                End Select
            Next k

        End With

        ' The play-by-play is attached to the box before it is saved, so the saved file includes
        ' it.
        AddEncPBP(Box)

        ' The file goes under the user path in encyclopedia\<Encname>\Boxscores\, with surrounding
        ' spaces trimmed from the encyclopedia name.
        sFileName = glUserPath & "encyclopedia\" & Trim(glData.Encname) & "\Boxscores\"
        Call LSBinary(Box, sFileName & "Box_" & iGameNo & ".re4", False)
    End Sub
End Module
