' Builds an encyclopedia box score for one finished or in-progress game from the live game state
' in glGA and the schedule record in glScheduleDB, then saves it as Box_<game number>.re4 under
' the league's Boxscores folder. One c_EncBox is filled in a fixed order: line-score totals, park
' and date, inning runs, batting rows ending in a Totals row, batting, fielding and baserunning
' detail text, pitching rows with decision tags ending in a Totals row, and a footer. Counts come
' straight from each side's BatStats and PitchStats, while detail text comes from the f-prefixed
' helper functions. The schedule index, line score, inning runs and box order are read from
' glGA(0), and most other values from glGA(glData.RTSGame).
Partial Module Enc_Create

    ''' <summary>
    ''' iGameNo is used only to name the output file and iYear only to set the Year field; the game
    ''' itself is located through glGA(0).id.
    ''' </summary>
    Sub AddEncBoxScoreOLD(ByVal iGameNo As Integer, ByVal iYear As Integer)

        Dim oBS As New c_EncBox
        Dim iSchedGame As Integer = glGA(0).id
        Dim sPath As String

        With oBS
            .Teams.Add(New c_EncBoxTeam)
            .Teams.Add(New c_EncBoxTeam)
            For t As Integer = 0 To 1
                .Teams(t).ID = mTeamID(glScheduleDB(iSchedGame).Team(t))
                ' Team Stats slots 1 to 5 hold runs, hits, errors, left on base and double plays,
                ' taken from the schedule record and glGA(0).
                .Teams(t).Stats(1) = glScheduleDB(iSchedGame).Score(0, t)
                .Teams(t).Stats(2) = glScheduleDB(iSchedGame).Hits(t)
                .Teams(t).Stats(3) = glScheduleDB(iSchedGame).Errors(t)
                .Teams(t).Stats(4) = glGA(0).Team(t).LOB
                .Teams(t).Stats(5) = glGA(0).Team(t).DP
            Next

            ' Defaults to the park of team slot 1, and a positive GamePark on the schedule record
            ' replaces it.
            .Park = mParks(glTeamsDB(glGA(glData.RTSGame).Team(1).id).Park)
            If glScheduleDB(iSchedGame).GamePark > 0 Then .Park = mParks(CInt(glScheduleDB(iSchedGame).GamePark))

            .Day = glScheduleDB(iSchedGame).Day
            .Month = glScheduleDB(iSchedGame).Month
            .Year = iYear

            For t As Integer = 0 To 1
                ' Inns is sized to the inning count and filled from index 1, so index 0 stays
                ' empty.
                ReDim .Teams(t).Inns(glGA(0).inn_2020)
                For i As Integer = 1 To glGA(glData.RTSGame).inn_2020
                    If i <> glGA(glData.RTSGame).inn_2020 Then
                        .Teams(t).Inns(i) = Format(glGA(0).Team(t).InnScore(i), "")
                    Else
                        ' Only side 1's final inning can show "x": with NoInns 9 and inn_2020 9, 9
                        ' > 8 holds, so "x" is written when ScoreX is set instead of that inning's
                        ' runs.
                        If i > glGA(glData.RTSGame).NoInns - 1 And glGA(glData.RTSGame).ScoreX And t = 1 Then
                            .Teams(t).Inns(i) = "x"
                        Else
                            .Teams(t).Inns(i) = Format(glGA(0).Team(t).InnScore(i), "")
                        End If
                    End If

                Next
            Next

            For t As Integer = 0 To 1
                ' BoxOrder holds two-character batter numbers; a 20-character string gives ten
                ' entries, and the loop runs i = 1 to 11, where the extra eleventh pass selects
                ' entry 0 for the Totals row.
                For i As Double = 1 To Len(glGA(0).Team(t).BoxOrder) / 2 + 1
                    Dim oBat As New c_BatStats
                    Dim iBatNo As Integer = 0
                    Dim sStr As String = ""

                    If i = Len(glGA(0).Team(t).BoxOrder) / 2 + 1 Then
                        iBatNo = 0
                    Else
                        iBatNo = CInt(Val(Mid$(glGA(0).Team(t).BoxOrder, 1 + (i - 1) * 2, 2)))
                        ' Batter numbers above 9 get a three-space prefix on their name.
                        If iBatNo > 9 Then sStr = "   "
                    End If

                    oBat = glGA(glData.RTSGame).Team(t).BatStats(iBatNo)
                    ' iBatNo is overwritten with the entry's id, so from here on an id of 0 marks
                    ' the Totals row and any other value indexes BatRosterID.
                    iBatNo = glGA(glData.RTSGame).Team(t).BatStats(iBatNo).id

                    ' When DH is 1, a position-1 entry with no at-bats and no walks gets no
                    ' batting row.
                    If glGA(glData.RTSGame).Team(t).DH = 1 And oBat.Field.POS = 1 And oBat.AB(0) = 0 And oBat.BB(0) = 0 Then
                        Continue For
                    End If

                    With oBS
                        .Teams(t).Batting.Add(New c_EncBoxPlayer)
                        Dim oS As c_EncBoxPlayer = .Teams(t).Batting(.Teams(t).Batting.Count - 1)

                        If iBatNo = 0 Then
                            oS.Name = "Totals"
                        Else
                            oS.Name = sStr & fGetName(glBattersDB(glGA(glData.RTSGame).Team(t).BatRosterID(iBatNo)).UID)
                            sStr = ""
                            ' Each nonzero PosString entry adds its short position name plus a
                            ' space, giving a name of the form "Name,POS POS ".
                            For j As Integer = 0 To 5
                                If Trim(oBat.Field.PosString(j)) <> 0 Then sStr = sStr & fGetFieldPosShort(oBat.Field.PosString(j), True) & " "
                            Next
                            oS.Name &= "," & sStr
                        End If

                        oS.Stats(1) = oBat.AB(0)
                        oS.Stats(2) = oBat.Runs(0)
                        oS.Stats(3) = oBat.Hits(0, 0)
                        oS.Stats(4) = oBat.RBI(0)
                        oS.Stats(5) = oBat.BB(0)
                        oS.Stats(6) = oBat.k(0)
                        oS.Stats(8) = oBat.Field.PutOut(0)
                        oS.Stats(9) = oBat.Field.Assist(0)

                        ' The stored AVG is used unless it is 0 and the game is not archived; then
                        ' the average is recomputed as season plus this game's hits over at-bats,
                        ' for example 30 of 100 plus 2 of 4 gives 32/104, about .308.
                        Dim sSt As Single = oBat.AVG
                        Dim iAB As Integer = 0
                        Dim iH As Integer = 0

                        If oBat.AVG = 0 And Not glScheduleDB(glGA(glData.RTSGame).id).Archived Then
                            If iBatNo = 0 Then
                                ' The Totals row adds the team season figures in Data(4,0,0) and
                                ' Data(6,0,0) to this game's at-bats and hits.
                                iAB = glTStatsB(glGA(glData.RTSGame).Team(t).id).Data(4, 0, 0) + oBat.AB(0)
                                iH = glTStatsB(glGA(glData.RTSGame).Team(t).id).Data(6, 0, 0) + oBat.Hits(0, 0)
                            Else
                                iAB = oBat.AB(0)
                                iH = oBat.Hits(0, 0)
                                Dim iUID As Integer = glBattersDB(glGA(glData.RTSGame).Team(t).BatRosterID(iBatNo)).UID
                                Dim iBatID As Integer = glUIDDB(iUID).BatID
                                ' A player with no BatID keeps an average from this game alone; if
                                ' iAB stays 0 the value remains 0.
                                If iBatID > 0 Then
                                    iAB += glPStatsB(iBatID).Data(4, 0, 0)
                                    iH += glPStatsB(iBatID).Data(6, 0, 0)
                                End If
                            End If
                            If iAB > 0 Then sSt = CSng(iH / iAB)
                        End If

                        oS.Stats(7) = sSt
                    End With
                Next

                ' fGetHBP_Bat receives selectors 4 to 9 across slots 4 to 7 and 9 to 10, because
                ' slot 8 holds total bases; slots 1 to 3 pass 2 to 4 to fGetHits.
                For i As Integer = 1 To 13
                    Select Case i
                        Case 1 To 3
                            oBS.Teams(t).BatDetail(i) = fGetHits(t, i + 1)
                        Case 4 To 7
                            oBS.Teams(t).BatDetail(i) = fGetHBP_Bat(t, i)
                        Case 8
                            oBS.Teams(t).BatDetail(i) = fGetTB(t)
                        Case 9 To 10
                            oBS.Teams(t).BatDetail(i) = fGetHBP_Bat(t, i - 1)
                        Case 11
                            oBS.Teams(t).BatDetail(i) = fGet2OutRBI(t)
                        Case 12
                            oBS.Teams(t).BatDetail(i) = Format(glGA(glData.RTSGame).Team(t).LOB, "")
                        Case 13
                            oBS.Teams(t).BatDetail(i) = fGetWithRISP(t)
                    End Select
                Next

                For i As Integer = 1 To 4
                    Select Case i
                        Case 1
                            oBS.Teams(t).FieldDetail(i) = fGetDP(t, 2)
                        Case 2
                            oBS.Teams(t).FieldDetail(i) = fGetDP(t, 3)
                        Case 3
                            oBS.Teams(t).FieldDetail(i) = fGetErrors_Box(t)
                        Case 4
                            oBS.Teams(t).FieldDetail(i) = fGetPB(t)
                    End Select
                Next

                For i As Integer = 1 To 4
                    Dim st As String = ""
                    Select Case i
                        Case 1
                            oBS.Teams(t).BRDetail(i) = fGetStealBox(t, 1)
                        Case 2
                            oBS.Teams(t).BRDetail(i) = fGetStealBox(t, 2)
                        Case 3
                            oBS.Teams(t).BRDetail(i) = fGetPO(t)
                    End Select
                Next

                ' Rows 1 to Count-1 come from PitchStats(1) onward, and the last pass (i = Count)
                ' reads PitchStats(0) as the Totals row.
                For i As Integer = 1 To glGA(glData.RTSGame).Team(t).PitchStats.Count
                    Dim sStr As String = ""
                    Dim oStat As New c_PitchStats
                    Dim iPID As Integer = 0

                    With oBS
                        .Teams(t).Pitching.Add(New c_EncBoxPlayer)
                        Dim oS As c_EncBoxPlayer = .Teams(t).Pitching(.Teams(t).Pitching.Count - 1)

                        If i = glGA(glData.RTSGame).Team(t).PitchStats.Count Then
                            oStat = glGA(glData.RTSGame).Team(t).PitchStats(0)
                            iPID = glGA(glData.RTSGame).Team(t).PitchStats(0).id
                            oS.Name = "Totals"
                        Else
                            oStat = glGA(glData.RTSGame).Team(t).PitchStats(i)
                            iPID = glGA(glData.RTSGame).Team(t).PitchStats(i).id
                            oS.Name = fGetName(glPitchersDB(glGA(glData.RTSGame).Team(t).PitchRosterID(iPID)).UID)
                            ' Decision tags are added only once the game is Over; a blown-save
                            ' flag turns W into BW and L into BL, and the record shown is the
                            ' schedule's WPWin-WPLoss or LPWin-LPLoss.
                            If glGA(glData.RTSGame).Over Then
                                If iPID = glGA(glData.RTSGame).Team(t).wp Then
                                    If oStat.Track_BS = 1 Then
                                        sStr = " (BW, "
                                    Else
                                        sStr = " (W, "
                                    End If
                                    sStr &= Format(glScheduleDB(glGA(glData.RTSGame).id).WPWin, "") & "-" & Format(glScheduleDB(glGA(glData.RTSGame).id).WPLoss, "") & ")"
                                End If
                                If iPID = glGA(glData.RTSGame).Team(t).LP Then
                                    If oStat.Track_BS = 1 Then
                                        sStr = " (BL, "
                                    Else
                                        sStr = " (L, "
                                    End If
                                    sStr &= Format(glScheduleDB(glGA(glData.RTSGame).id).LPWin, "") & "-" & Format(glScheduleDB(glGA(glData.RTSGame).id).LPLoss, "") & ")"
                                End If
                                If iPID = glGA(glData.RTSGame).Team(t).sP Then
                                    sStr = " (S, " & Format(glScheduleDB(glGA(glData.RTSGame).id).SPS, "") & ")"
                                End If
                                ' A blown save is tagged only on a pitcher who is neither winner
                                ' nor loser, and the number shown is the stored cumulative plus
                                ' one, so Track_BS_Cum 2 shows "(BS, 3)".
                                If oStat.Track_BS = 1 And iPID <> glGA(glData.RTSGame).Team(t).LP And iPID <> glGA(glData.RTSGame).Team(t).wp Then
                                    sStr = sStr & " (BS, " & Format(oStat.Track_BS_Cum + 1, "") & ")"
                                End If

                                ' A hold is tagged only without a blown save and only for a
                                ' pitcher who is not winner, loser or saver, numbered as
                                ' Track_Hold_Cum plus one.
                                If oStat.Track_Hold = 1 And oStat.Track_BS = 0 And iPID <> glGA(glData.RTSGame).Team(t).LP And iPID <> glGA(glData.RTSGame).Team(t).wp And iPID <> glGA(glData.RTSGame).Team(t).sP Then
                                    sStr = sStr & " (H, " & Format(oStat.Track_Hold_Cum + 1, "") & ")"
                                End If

                            End If
                            oS.Name &= sStr
                        End If
                        oS.Stats(1) = oStat.IP(0)
                        oS.Stats(2) = oStat.Hits(0, 0)
                        oS.Stats(3) = oStat.r(0)
                        oS.Stats(4) = oStat.eR(0)
                        oS.Stats(5) = oStat.BB(0)
                        oS.Stats(6) = oStat.k(0)
                        oS.Stats(7) = oStat.Hits(4, 0)
                        oS.Stats(8) = oStat.BF(0)
                        ' Totals rows get no ERA; otherwise a positive stored ERA is used, else
                        ' earned runs times 27 over IP(0), so 2 earned runs with IP(0) of 18 gives
                        ' 3.0, and 0 when IP(0) is 0.
                        If oS.Name <> "Totals" Then
                            Dim sERA As Single = 0
                            If oStat.IP(0) > 0 Then sERA = CSng(oStat.eR(0) * 27 / oStat.IP(0))

                            If oStat.ERA > 0 Then
                                oS.Stats(9) = oStat.ERA
                            Else
                                oS.Stats(9) = sERA
                            End If
                        End If
                    End With
                Next
            Next

            ' The footer is built piece by piece, starting from "Balks:" with each later part
            ' appended; the called-game note and MVP are added only when they apply.
            For i As Integer = 1 To 8
                Select Case i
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
                        If glGA(glData.RTSGame).Called > 0 Then .Footer = .Footer & " Game Called in " & fGetTH(glGA(glData.RTSGame).inn_2020) & "."
                    Case 7
                        ' GameLength is split into whole sixties and a two-digit remainder, so 185
                        ' becomes "3" and Right$("005", 2) = "05", giving "3:05".
                        .Footer &= " Time of Game: " & Format(Int(glScheduleDB(glGA(glData.RTSGame).id).GameLength / 60), "")
                        .Footer &= ":" & Right$("00" & Format(glScheduleDB(glGA(glData.RTSGame).id).GameLength - Int(glScheduleDB(glGA(glData.RTSGame).id).GameLength / 60) * 60, ""), 2)
                    Case 8
                        ' The MVP text keeps all but the first five characters of MVPString.
                        If glScheduleDB(glGA(glData.RTSGame).id).MVPString <> "" Then .Footer = .Footer & " MVP: " & Right$(glScheduleDB(glGA(glData.RTSGame).id).MVPString, Len(glScheduleDB(glGA(glData.RTSGame).id).MVPString) - 5)
                End Select
            Next

        End With

        ' The file lands in glUserPath\encyclopedia\<trimmed Encname>\Boxscores\ and LSBinary is
        ' passed the filled box object and that full name.
        sPath = glUserPath & "encyclopedia\" & Trim(glData.Encname) & "\Boxscores\"
        LSBinary(oBS, sPath & "Box_" & iGameNo & ".re4", False)

    End Sub

End Module
