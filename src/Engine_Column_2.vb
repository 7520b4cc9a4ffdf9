''' <summary>
''' Resolves a plate appearance whose dice landed on the second chart column. Column2 first adjusts
''' pitch.Result with several overrides, shows the opening chart once per pitch outside Auto mode,
''' then dispatches on the range Result falls in. Each handler reads and writes the shared game
''' state in glGame(glData.RTSGame), glGA and glComm, then hands off to shared play routines such as
''' StrikeOut, Hit, StandardSingle and NewFlyOut. Col2_17 and Col2_51_55ERA run in two passes: the
''' first sets NeedReRoll and ReRollTeam, and the second runs once pitch.HaveReRolled is True, so
''' each must be called again after the reroll. Col2_22_50 also applies the missed-games rules from
''' the Missed count it derives.
''' </summary>
Module Engine_Column_2

    Sub Column2()

        ' These two flags are set before any branch, so every Column 2 outcome records them,
        ' including strikeouts and walks.
        glGame(glData.RTSGame).ThisPBP.ForwardBatter = True : glGame(glData.RTSGame).ThisPBP.BFPBatter = True

        ' Each of the three overrides sets both pitch.Result and ThisPBP.PitchResult to 22. Result
        ' then falls in the 22-50 range of the Select below, whatever the original roll was.
        If glGame(glData.RTSGame).pitch.BatCode = "x" And glGA(glData.RTSGame).inn_2020 < 7 Then
            glGame(glData.RTSGame).pitch.Result = 22 : glGame(glData.RTSGame).ThisPBP.PitchResult = 22
        End If

        If glGame(glData.RTSGame).pitch.BatCode = "r" And glGame(glData.RTSGame).ThisPBP.PitchH = 2 Then
            glGame(glData.RTSGame).pitch.Result = 22 : glGame(glData.RTSGame).ThisPBP.PitchResult = 22
        End If

        If glGame(glData.RTSGame).pitch.BatCode = "l" And glGame(glData.RTSGame).ThisPBP.PitchH = 1 Then
            glGame(glData.RTSGame).pitch.Result = 22 : glGame(glData.RTSGame).ThisPBP.PitchResult = 22
        End If

        ' InitialChart makes the sound and opening chart appear only on the first entry for a
        ' pitch, not on the second pass after a reroll. In Auto mode they are skipped entirely.
        If glGame(glData.RTSGame).pitch.InitialChart = False And glGame(glData.RTSGame).Auto = False Then
            glGame(glData.RTSGame).pitch.InitialChart = True
            PlaySound_Col2()
            ShowInitialChart()
        End If

        Select Case glGame(glData.RTSGame).pitch.Result
            Case 2 To 6 : Col2_2_6()
            Case 7 To 11 : Col2_7_11()
            Case 12 To 16 : Col2_12_16()
            Case 17 : Col2_17()
            Case 18 To 21 : Col2_18_21()
            Case 22 To 50 : Col2_22_50()
            ' Results 51-55 get the error play only for BatCode "y" outside cross-era seasons.
            ' Otherwise they fall through to Col2_22_50, whose own Select has labels for 51-55.
            Case 51 To 55
                If glGame(glData.RTSGame).pitch.BatCode = "y" And Not glSeasonOptions.CrossEra Then
                    Col2_51_55ERA()
                Else
                    Col2_22_50()
                End If
            Case 56 To 60 : Col2_56_60()
            Case 61 To 65 : Col2_61_65()
            ' Any Result outside 2-65 only prints a debug message, so no play is recorded for that
            ' pitch.
            Case Else : Debug.Print("Col 2 Error")
        End Select
    End Sub

    Sub Col2_2_6()

        StrikeOut()
        ' ChartBookAfter names the next range so the chart book can show the neighbouring entry.
        ' DR is the commentary label for the roll band.
        glGame(glData.RTSGame).ChartBookAfter = "7-11- FOUL OUT" : glComm.DR = "2-6"
        ShowChartBook("General", "K", False, False)

    End Sub

    Sub Col2_7_11()

        ' The fielder is the digit of "45623" at position Result-6. For example, Result 7 reads
        ' position 1 ("4") and Result 11 reads position 5 ("3"). It is set before NewFoulOut runs.
        glGame(glData.RTSGame).ChartBookBefore = "2-6- STRIKEOUT" : glGame(glData.RTSGame).ThisPBP.Fielder(1) = Val(Mid("45623", glGame(glData.RTSGame).pitch.Result - 6, 1))
        NewFoulOut()

    End Sub

    Sub Col2_12_16()

        ' With a SmallW or LargeW pitch code and the bases empty, the batter walks instead of
        ' singling. The W type picks which chart entry is shown.
        If (glGame(glData.RTSGame).pitch.PitchCode.SmallW Or glGame(glData.RTSGame).pitch.PitchCode.LargeW) And glGame(glData.RTSGame).Bases(1) = 0 And glGame(glData.RTSGame).Bases(2) = 0 And glGame(glData.RTSGame).Bases(3) = 0 Then
            glGame(glData.RTSGame).ChartBookBefore = "12-16- SINGLE" : BaseOnBalls(False)
            If glGame(glData.RTSGame).pitch.PitchCode.SmallW Then ShowChartBook("General", "smallw", False, False) Else ShowChartBook("General", "largew", False, False)
        Else
            If glGame(glData.RTSGame).pitch.PitchCode.Star Then
                'In 2017, * on this section is a PO
                glGame(glData.RTSGame).ChartBookBefore = "12-16- SINGLE" : glGame(glData.RTSGame).ThisPBP.Fielder(1) = 3 : GetCommFielder(1) 'Need to get commentary fielder for popout
                ShowChartBook("General", "*", False, False) : PopOut()
            Else
                Select Case glGame(glData.RTSGame).pitch.Result
                    Case 12 To 13 : glComm.DR = "12-13"
                    Case 14 : glComm.DR = "14"
                    Case 15 To 16 : glComm.DR = "15-16"
                End Select
                ' Position Result-11 of "77899" picks the fielder: 12 gives "7", 14 gives "8", 16
                ' gives "9".
                glGame(glData.RTSGame).ThisPBP.Fielder(1) = Val(Mid("77899", glGame(glData.RTSGame).pitch.Result - 11, 1))
                If fSingleWins(False) Then
                    StandardSingle(0, False, False, False)
                Else
                    StandardSingle(0, False, False, False)
                    ' When fSingleWins fails with two outs and a runner on second, extra base
                    ' results are set. BaseResult(2)=8 goes to the runner from second, 7 to any
                    ' runner on first and 6 to the batter, each with its Out2 flag. The TH2 note
                    ' and CopyBaseAnim carry this into the animation.
                    If glGame(glData.RTSGame).Outs = 2 Then
                        If glGame(glData.RTSGame).Bases(2) > 0 Then
                            glGame(glData.RTSGame).ThisPBP.BaseResult(2) = 8 : glGame(glData.RTSGame).pitch.Out2(2) = True : glAnim.Notes &= "TH2"
                            If glGame(glData.RTSGame).Bases(1) > 0 Then glGame(glData.RTSGame).ThisPBP.BaseResult(1) = 7 : glGame(glData.RTSGame).pitch.Out2(1) = True
                            glGame(glData.RTSGame).ThisPBP.BaseResult(0) = 6 : glGame(glData.RTSGame).pitch.Out2(0) = True : CopyBaseAnim(True)
                        End If
                    End If
                End If
            End If
        End If

    End Sub

    Sub Col2_17()

        ' First pass. If the bases are empty, the play is a strikeout. If anyone is on but not the
        ' case of a runner on third with fewer than two outs, it is a fly out to fielder 8.
        ' Otherwise the defending team (1 - Bat) is asked to reroll.
        If glGame(glData.RTSGame).pitch.HaveReRolled = False Then
            glGame(glData.RTSGame).ChartBookAfter = "18-21 FLY OUT"
            If glGame(glData.RTSGame).Bases(1) + glGame(glData.RTSGame).Bases(2) + glGame(glData.RTSGame).Bases(3) = 0 Then
                StrikeOut() : ShowChartBook("General", "K", False, False)
            Else
                If (glGame(glData.RTSGame).Bases(3) > 0 And glGame(glData.RTSGame).Outs < 2) = False Then
                    glGame(glData.RTSGame).ThisPBP.Fielder(1) = 8 : NewFlyOut(False, False, False)
                Else
                    glGame(glData.RTSGame).pitch.ReRollTeam = 1 - glGame(glData.RTSGame).Bat : glGame(glData.RTSGame).pitch.NeedReRoll = 2222
                    ShowChartBook("Column2", "17", False, False)
                End If
            End If
        End If
        ' Second pass, after the reroll. NeedReRoll is cleared, then an odd FielderDie gives a
        ' strikeout and an even one gives a fly out to fielder 8.
        If glGame(glData.RTSGame).pitch.HaveReRolled Then
            glGame(glData.RTSGame).pitch.NeedReRoll = 0
            If glGame(glData.RTSGame).Dice.FielderDie Mod 2 = 1 Then
                StrikeOut() : ShowChartBook("General", "K", False, False)
            Else
                glGame(glData.RTSGame).ThisPBP.Fielder(1) = 8 : NewFlyOut(True, False, False)
            End If
        End If

    End Sub

    Sub Col2_18_21()

        ' Position Result-17 of "7898" picks the fielder: 18 gives "7", 20 gives "9", 21 gives
        ' "8".
        glGame(glData.RTSGame).ChartBookBefore = "17 STRIKE OUT or FLY OUT" : glGame(glData.RTSGame).ThisPBP.Fielder(1) = Val(Mid("7898", glGame(glData.RTSGame).pitch.Result - 17, 1))
        NewFlyOut(True, False, False)

    End Sub

    Sub Col2_22_50()

        ' All of this routine runs only when HaveReRolled is False. It has no second-pass branch.
        If glGame(glData.RTSGame).pitch.HaveReRolled = False Then

            ' Besides the commentary label, each band sets a Missed count for the missed-games
            ' check at the end of the routine. For example, Result 22-24 sets 5 and Result 40-44
            ' sets 1. Result 45, 46-48 and 51-55 leave ThisPBP.Missed unchanged.
            Select Case glGame(glData.RTSGame).pitch.Result
                Case 22 To 24 : glComm.DR = "22-24" : glGame(glData.RTSGame).ThisPBP.Missed = 5
                Case 25 To 29 : glComm.DR = "25-29" : glGame(glData.RTSGame).ThisPBP.Missed = 4
                Case 30 To 34 : glComm.DR = "30-34" : glGame(glData.RTSGame).ThisPBP.Missed = 3
                Case 35 To 39 : glComm.DR = "35-39" : glGame(glData.RTSGame).ThisPBP.Missed = 2
                Case 40 To 44 : glComm.DR = "40-44" : glGame(glData.RTSGame).ThisPBP.Missed = 1
                Case 45 : glComm.DR = "45"
                Case 46 To 47 : glComm.DR = "46-47"
                Case 48 : glComm.DR = "48"
                Case 49 To 50 : glComm.DR = "49-50" : glGame(glData.RTSGame).ThisPBP.Missed = 2
                Case 51 To 53 : glComm.DR = "51-53"
                Case 54 To 55 : glComm.DR = "54-55"
            End Select

            ' If Dice(2) is 1 on a LargeW pitch with the bases empty, the batter walks instead. A
            ' Result of 45 then also injures the batter when a pinch hitter is available and
            ' missed games are on. Otherwise Missed is set to 1.
            If glGame(glData.RTSGame).Dice.Dice(2) = 1 And (glGame(glData.RTSGame).pitch.PitchCode.LargeW And glGame(glData.RTSGame).Bases(1) = 0 And glGame(glData.RTSGame).Bases(2) = 0 And glGame(glData.RTSGame).Bases(3) = 0) Then
                glGame(glData.RTSGame).ChartBookBefore = "22-55- GROUND OUT" : ShowChartBook("General", "largew", False, False)
                If glGame(glData.RTSGame).pitch.Result = 45 Then
                    If fCanPHBatter() And glSeasonOptions.MissedGames Then ShowChartBook("General", "BatterInjured", False, False) : InjureBatter() Else glGame(glData.RTSGame).ThisPBP.Missed = 1
                End If
                BaseOnBalls(False)
            Else
                Dim ibi As Boolean = False
                ' Both statements after the inner Then belong to it, so ibi is True only when
                ' InjureBatter ran. It delays the injury message until after the ground-out text.
                If glGame(glData.RTSGame).pitch.Result = 45 Then If fCanPHBatter() And glSeasonOptions.MissedGames Then InjureBatter() : ibi = True
                ' Both strings are indexed at Result-21. For example, Result 30 reads "1" and "3",
                ' which commentary shows as "<fielder 1> to <fielder 3>". Result 48 reads "1" and
                ' "0", so it is unassisted.
                glGame(glData.RTSGame).ThisPBP.Fielder(1) = Val(Mid("22255555111111111166633566166111444", glGame(glData.RTSGame).pitch.Result - 21, 1))
                glGame(glData.RTSGame).ThisPBP.Fielder(2) = Val(Mid("33333333333333333333311333033333333", glGame(glData.RTSGame).pitch.Result - 21, 1))
                ' With CB2014 on, 43-44 become fielder 1 to fielder 3, and 48 becomes fielder 1
                ' unassisted, replacing the string lookup.
                If glSeasonOptions.CB2014 Then
                    If glGame(glData.RTSGame).pitch.Result = 43 Or glGame(glData.RTSGame).pitch.Result = 44 Then
                        glGame(glData.RTSGame).ThisPBP.Fielder(1) = 1 : glGame(glData.RTSGame).ThisPBP.Fielder(2) = 3
                    End If
                    If glGame(glData.RTSGame).pitch.Result = 48 Then glGame(glData.RTSGame).ThisPBP.Fielder(1) = 1 : glGame(glData.RTSGame).ThisPBP.Fielder(2) = 0
                End If
                If glGame(glData.RTSGame).ThisPBP.Fielder(2) = 0 Then
                    glComm.Misc = fGetFieldPosShort(glGame(glData.RTSGame).ThisPBP.Fielder(1), True) & " unassisted"
                Else
                    glComm.Misc = fGetFieldPosShort(glGame(glData.RTSGame).ThisPBP.Fielder(1), True) & " to " & fGetFieldPosShort(glGame(glData.RTSGame).ThisPBP.Fielder(2), True)
                End If
                ' Result is preset to 6 so the check below can tell whether the single path
                ' changed it. The ground-out handling runs only while Result is still 6.
                glGame(glData.RTSGame).ThisPBP.Result = 6
                'Call a single if reach base
                If (glGame(glData.RTSGame).ThisPBP.Fielder(1) > 2 And glGame(glData.RTSGame).ThisPBP.Fielder(1) < 7) Then
                    ' A ball to fielders 3-6 becomes a single when the defending team's Infield
                    ' setting for that fielder is 2. fSingleWins decides between Hit(1,0) and
                    ' Hit(1,1).
                    If glGame(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).Infield(glGame(glData.RTSGame).ThisPBP.Fielder(1)) = 2 Then
                        GetCommFielder(1) : ShowChartBook("General", "single", False, False)
                        If fSingleWins(False) Then Hit(1, 0) Else Hit(1, 1)
                        CopyBaseAnim(True)
                    End If
                End If
                If glGame(glData.RTSGame).ThisPBP.Result = 6 Then
                    ShowChartBook("General", "GOOut", False, False) : glAnim.Notes = "GB10"
                    If ibi Then ShowChartBook("General", "BatterInjured", False, False)
                    ' An unassisted play credits the out to Fielder(1). Otherwise it goes to
                    ' Fielder(2).
                    If (glGame(glData.RTSGame).ThisPBP.Fielder(2) = 0) Then glGame(glData.RTSGame).ThisPBP.Out(1) = 1 Else glGame(glData.RTSGame).ThisPBP.Out(2) = 1
                    glGame(glData.RTSGame).ThisPBP.BaseResult(0) = 1 : glGame(glData.RTSGame).ThisPBP.Result = 6
                    ' With fewer than two outs, runners advance by the chart rules. With two outs
                    ' only the base animation moves, since the out ends the inning.
                    If glGame(glData.RTSGame).Outs < 2 Then
                        AdvanceRunnersChartBook(1) : CopyBaseAnim(False)
                    Else : MoveBaseAnim(1)
                    End If
                End If
            End If
            ' Under Roster25 the batter's game stats get Missed=1 on every pass through this
            ' routine, unless he bats in the pitcher slot.
            If glSeasonOptions.Roster25 Then
                glGA(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).BatStats(glGame(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).Lineup(glGame(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).BatterUp)).Missed = 1
                If glGame(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).BatterUp = glGame(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).PitcherSlot Then glGA(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).BatStats(glGame(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).Lineup(glGame(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).BatterUp)).Missed = 0
            End If
            ' Missed games are charged only when a count exists, Roster25 is off, the option is on
            ' and the batter has no Missed value yet. A BlowOut(1) of 1 in his profile shows the
            ' USAGE entry instead.
            If glGame(glData.RTSGame).ThisPBP.Missed > 0 And Not glSeasonOptions.Roster25 And glSeasonOptions.MissedGames And glGA(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).BatStats(glGame(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).Lineup(glGame(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).BatterUp)).Missed = 0 Then
                If glBattersDB(glGame(glData.RTSGame).glTeam(glGame(glData.RTSGame).Bat).BatRoster(fGetBatterID()).ID).Profile.BlowOut(1) = 1 Then
                    ShowChartBook("Column2", "USAGE", False, False)
                Else
                    ' A numeric BatCode is a threshold for Dice(3). For example, with BatCode "4"
                    ' and Missed 3, a Dice(3) of 5 cancels the count and exits. A Dice(3) of 2
                    ' records "3 games".
                    If Val(glGame(glData.RTSGame).pitch.BatCode) > 0 Then
                        If glGame(glData.RTSGame).Dice.Dice(3) > Val(glGame(glData.RTSGame).pitch.BatCode) Then glGame(glData.RTSGame).ThisPBP.Missed = 0 : ShowChartBook("Column2", "NOMISSED", False, False) : Exit Sub
                        If glGame(glData.RTSGame).ThisPBP.Missed > 0 Then
                            If glGame(glData.RTSGame).ThisPBP.Missed = 1 Then glComm.MG = "game" Else glComm.MG = Format(glGame(glData.RTSGame).ThisPBP.Missed) & " games"
                            ShowChartBook("Column2", "MISSED", False, False)
                            With glGA(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).BatStats(glGame(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).Lineup(glGame(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).BatterUp))
                                ' Adding only while .Missed is 0 keeps one play from stacking on
                                ' an earlier count.
                                If .Missed = 0 Then .Missed += glGame(glData.RTSGame).ThisPBP.Missed
                            End With
                        End If
                    Else
                        If glGame(glData.RTSGame).ThisPBP.Missed = 1 Then glComm.MG = "game" Else glComm.MG = Format(glGame(glData.RTSGame).ThisPBP.Missed) & " games"
                        ShowChartBook("Column2", "AUTOMISSED", False, False)
                        With glGA(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).BatStats(glGame(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).Lineup(glGame(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).BatterUp))
                            If .Missed = 0 Then .Missed += glGame(glData.RTSGame).ThisPBP.Missed
                        End With
                    End If
                End If
            End If
        End If

    End Sub

    Sub Col2_51_55ERA() 'Reach on E4-6

        If glGame(glData.RTSGame).pitch.HaveReRolled = False Then
            glComm.DR = Format(glGame(glData.RTSGame).pitch.Result)
            ' The fielder comes from RerollFielder6 and is stored as Fielder(1) and as
            ' ErrorFielder on both pitch and ThisPBP. The defending team is then asked to reroll
            ' with NeedReRoll=2.
            glGame(glData.RTSGame).Dice.FielderDie = glGame(glData.RTSGame).Dice.RerollFielder6 : glComm.Misc = fGetFieldPosShort(glGame(glData.RTSGame).Dice.FielderDie, True)
            ShowChartBook("Column2", "5155Y", False, False) 'Reach on an Error
            ShowChartBook("Column2", "5155YE", False, False) 'Here is the play
            glGame(glData.RTSGame).ThisPBP.Fielder(1) = glGame(glData.RTSGame).Dice.FielderDie
            glGame(glData.RTSGame).pitch.ErrorFielder = glGame(glData.RTSGame).Dice.FielderDie
            glGame(glData.RTSGame).ThisPBP.ErrorFielder = glGame(glData.RTSGame).pitch.ErrorFielder
            glGame(glData.RTSGame).pitch.NeedReRoll = 2 : glGame(glData.RTSGame).pitch.ReRollTeam = 1 - glGame(glData.RTSGame).Bat
        End If
        If glGame(glData.RTSGame).pitch.HaveReRolled = True Then
            glGame(glData.RTSGame).pitch.NeedReRoll = 0
            ' Second pass. If pitch.err is set, the batter reaches with Result 11 and
            ' BaseResult(0)=5, and runners advance one base.
            If glGame(glData.RTSGame).pitch.err = True Then
                'Did the runner advance to 1st?
                ShowChartBook("Column2", "5155YE1", False, False) : glGame(glData.RTSGame).ThisPBP.Result = 11
                AdvanceRunnersChartBook(1) : glGame(glData.RTSGame).ThisPBP.BaseResult(0) = 5
            Else
                ShowChartBook("Column2", "5155YE2", False, False) : glGame(glData.RTSGame).ThisPBP.Result = 6
                ' Otherwise it is a ground out. Fielder 3 makes it unassisted, and any other
                ' fielder throws to fielder 3. Runners advance only with fewer than two outs.
                If glGame(glData.RTSGame).ThisPBP.Fielder(1) = 3 Then
                    glGame(glData.RTSGame).ThisPBP.Out(1) = 1
                Else
                    glGame(glData.RTSGame).ThisPBP.Fielder(2) = 3 : glGame(glData.RTSGame).ThisPBP.Out(2) = 1
                End If
                glGame(glData.RTSGame).ThisPBP.BaseResult(0) = 1
                'Did he advance to 1st?
                If glGame(glData.RTSGame).Outs < 2 Then AdvanceRunnersChartBook(1)
            End If
        End If

    End Sub

    Sub Col2_56_60()

        Dim arm As Integer = 0

        Dim NoDisplay As Boolean = glGame(glData.RTSGame).NoCol2Display
        If Not glGame(glData.RTSGame).NoCol2Display Then
            ' If no outfielder is set yet, one is chosen from Dice(3): 1-2 give 7, 3-4 give 8, 5-6
            ' give 9, through Int((d+1)/2).
            If glGame(glData.RTSGame).ThisPBP.Fielder(1) = 0 Or glGame(glData.RTSGame).ThisPBP.Fielder(1) < 7 Then
                glGame(glData.RTSGame).ThisPBP.Fielder(1) = 6 + Int((glGame(glData.RTSGame).Dice.Dice(3) + 1) / 2)
                ' With RerollFielders on, the 1-36 reroll replaces that choice using ranges that
                ' depend on batter hand. Hand 1 takes 1-9, 10-23 and the rest. Hand 2 takes 1-14,
                ' 15-28 and the rest.
                If glSeasonOptions.RerollFielders Then
                    glGame(glData.RTSGame).pitch.ReRollFielder = glGame(glData.RTSGame).Dice.RerollFielder36
                    Select Case fGetBatterHand()
                        Case 1 : Select Case glGame(glData.RTSGame).pitch.ReRollFielder
                                Case 1 To 9 : glGame(glData.RTSGame).ThisPBP.Fielder(1) = 7
                                Case 10 To 23 : glGame(glData.RTSGame).ThisPBP.Fielder(1) = 8
                                Case Else : glGame(glData.RTSGame).ThisPBP.Fielder(1) = 9
                            End Select
                        Case 2 : Select Case glGame(glData.RTSGame).pitch.ReRollFielder
                                Case 1 To 14 : glGame(glData.RTSGame).ThisPBP.Fielder(1) = 7
                                Case 15 To 28 : glGame(glData.RTSGame).ThisPBP.Fielder(1) = 8
                                Case Else : glGame(glData.RTSGame).ThisPBP.Fielder(1) = 9
                            End Select
                    End Select
                End If
                glComm.Misc = fGetFieldPosShort(glGame(glData.RTSGame).ThisPBP.Fielder(1), True)
                glGame(glData.RTSGame).pitch.Col255 = Val(glGame(glData.RTSGame).pitch.BatCode) : ShowCol25660(False)
                ShowChartBook("Column2", "5660", False, False)
            End If
        Else
            ' When the display is suppressed, only a missing fielder is picked. The flag is then
            ' cleared, so later Column 2 plays show again.
            If glGame(glData.RTSGame).ThisPBP.Fielder(1) = 0 Then glGame(glData.RTSGame).ThisPBP.Fielder(1) = 6 + Int((glGame(glData.RTSGame).Dice.Dice(3) + 1) / 2)
            glComm.Misc = fGetFieldPosShort(glGame(glData.RTSGame).ThisPBP.Fielder(1), True) : glGame(glData.RTSGame).NoCol2Display = False
        End If

        ' The play is caught when the fielder's defence rating is above Val(BatCode). For example,
        ' defence 4 against "3" is caught.
        arm = fGetFielderDef(glGame(glData.RTSGame).ThisPBP.Fielder(1))
        If arm > Val(glGame(glData.RTSGame).pitch.BatCode) Then
            ShowChartBook("Column2", "5660FO", False, False) 'The fielder makes a successful play
            Dim Runner3Out As Boolean = False : Dim Runner2Over As Boolean = False
            ' On a catch with fewer than two outs, a runner on third whose speed beats the
            ' fielder's arm tags up (8). A runner on second tags (7) only if third is empty or
            ' that runner is also going. pitch.Speed records the arm each one beat.
            If glGame(glData.RTSGame).Outs < 2 Then
                arm = fGetFielderArm(glGame(glData.RTSGame).ThisPBP.Fielder(1))
                If glGame(glData.RTSGame).Bases(3) > 0 Then
                    If fGetRunner(3).Speed > arm Then
                        If glGame(glData.RTSGame).Outs < 2 Then glGame(glData.RTSGame).pitch.Speed(3) = arm
                        glGame(glData.RTSGame).ThisPBP.BaseResult(3) = 8
                    End If
                End If
                If glGame(glData.RTSGame).Bases(2) > 0 Then
                    If glGame(glData.RTSGame).Bases(3) = 0 Or glGame(glData.RTSGame).ThisPBP.BaseResult(3) = 8 Then
                        If fGetRunner(2).Speed > arm Then
                            glGame(glData.RTSGame).ThisPBP.BaseResult(2) = 7
                            If glGame(glData.RTSGame).Outs < 2 Then glGame(glData.RTSGame).pitch.Speed(2) = arm
                        End If
                    End If
                End If
            End If
            FlyOut()
            CopyBaseAnim(False)
        Else
            ' On a hit, the batter singles. If fSingleWins fails, the runner from second scores
            ' when faster than the arm or with two outs.
            ShowChartBook("Column2", "5660S", False, False) 'Successful batter's hit
            Hit(1, 0)
            If Not fSingleWins(False) Then
                arm = fGetFielderArm(glGame(glData.RTSGame).ThisPBP.Fielder(1))
                If glGame(glData.RTSGame).Bases(2) > 0 Then
                    If fGetRunner(2).Speed > arm Or glGame(glData.RTSGame).Outs = 2 Then
                        glGame(glData.RTSGame).ThisPBP.BaseResult(2) = 8
                        If glGame(glData.RTSGame).Outs < 2 Then glGame(glData.RTSGame).pitch.Speed(2) = arm
                    End If
                End If
                ' A runner on first takes an extra base only when second is empty or its runner is
                ' going, so two runners never end on one base.
                If glGame(glData.RTSGame).Bases(1) > 0 Then
                    If glGame(glData.RTSGame).Bases(2) = 0 Or glGame(glData.RTSGame).ThisPBP.BaseResult(2) = 8 Then
                        If fGetRunner(1).Speed > arm Or glGame(glData.RTSGame).Outs = 2 Then
                            glGame(glData.RTSGame).ThisPBP.BaseResult(1) = 7
                            If glGame(glData.RTSGame).Outs < 2 Then glGame(glData.RTSGame).pitch.Speed(1) = arm
                        End If
                    End If
                End If
            End If
            CopyBaseAnim(True)
        End If

    End Sub

    Sub Col2_61_65()

        If glGame(glData.RTSGame).ThisPBP.Fielder(1) = 0 Or glGame(glData.RTSGame).ThisPBP.Fielder(1) < 7 Then
            ' The character of "778899" at position Dice(3) gives the same 1-2, 3-4, 5-6 split as
            ' the 56-60 routine. The same hand-based reroll can then override it.
            glGame(glData.RTSGame).ThisPBP.Fielder(1) = Val(Mid("778899", glGame(glData.RTSGame).Dice.Dice(3), 1))
            If glSeasonOptions.RerollFielders Then
                glGame(glData.RTSGame).pitch.ReRollFielder = glGame(glData.RTSGame).Dice.RerollFielder36
                Select Case fGetBatterHand()
                    Case 1 : Select Case glGame(glData.RTSGame).pitch.ReRollFielder
                            Case 1 To 9 : glGame(glData.RTSGame).ThisPBP.Fielder(1) = 7
                            Case 10 To 23 : glGame(glData.RTSGame).ThisPBP.Fielder(1) = 8
                            Case Else : glGame(glData.RTSGame).ThisPBP.Fielder(1) = 9
                        End Select
                    Case 2 : Select Case glGame(glData.RTSGame).pitch.ReRollFielder
                            Case 1 To 14 : glGame(glData.RTSGame).ThisPBP.Fielder(1) = 7
                            Case 15 To 28 : glGame(glData.RTSGame).ThisPBP.Fielder(1) = 8
                            Case Else : glGame(glData.RTSGame).ThisPBP.Fielder(1) = 9
                        End Select
                End Select
            End If
        End If

        ' The chart is shown only outside Auto mode and when not suppressed. Unlike the 56-60
        ' routine, the suppression flag is not cleared here.
        If Not glGame(glData.RTSGame).Auto Then
            If Not glGame(glData.RTSGame).NoCol2Display Then
                glGame(glData.RTSGame).pitch.Col255 = Val(glGame(glData.RTSGame).pitch.BatCode) : ShowCol25660(False)
                ShowChartBook("Column2", "6165", False, False)
            End If
        End If

        ' On a catch with fewer than two outs, any runner on third tags (8) and any runner on
        ' second advances (7) with no speed check. Runner3Out goes to NewFlyOut, and the runner on
        ' second only triggers CopyBaseAnim.
        If fGetFielderDef(glGame(glData.RTSGame).ThisPBP.Fielder(1)) > Val(glGame(glData.RTSGame).pitch.BatCode) Then
            Dim Runner3Out As Boolean = False : Dim Runner2Over As Boolean = False
            If glGame(glData.RTSGame).Outs < 2 Then
                If glGame(glData.RTSGame).Bases(3) > 0 Then glGame(glData.RTSGame).ThisPBP.BaseResult(3) = 8 : Runner3Out = True
                If glGame(glData.RTSGame).Bases(2) > 0 Then glGame(glData.RTSGame).ThisPBP.BaseResult(2) = 7 : Runner2Over = True
            End If
            NewFlyOut(Runner3Out, False, False)
            If Runner2Over Then CopyBaseAnim(False)
        Else
            ' Otherwise it is a single when fSingleWins succeeds and a double when it fails. When
            ' fDoubleWins also fails, the runner on first tries to score: forced with two outs, or
            ' if faster than the fielder's arm.
            If fSingleWins(False) Then
                StandardSingle(0, False, False, False) : CopyBaseAnim(True)
            Else
                StandardDouble(0, False, False)
                If Not fDoubleWins() Then
                    If glGame(glData.RTSGame).Bases(1) > 0 Then
                        If glGame(glData.RTSGame).Outs = 2 Then
                            glGame(glData.RTSGame).ThisPBP.BaseResult(1) = 8 : glGame(glData.RTSGame).pitch.Out2(1) = True
                        Else
                            If fGetRunner(1).Speed > fGetFielderArm(glGame(glData.RTSGame).ThisPBP.Fielder(1)) Then glGame(glData.RTSGame).ThisPBP.BaseResult(1) = 8 : glGame(glData.RTSGame).pitch.Speed(1) = fGetFielderArm(glGame(glData.RTSGame).ThisPBP.Fielder(1))
                        End If
                    End If
                    ' With the runner on first gone or absent, the batter stretches to a triple on
                    ' a speed-beats-arm check with one out, or with no outs under CB2014.
                    If glGame(glData.RTSGame).Bases(1) = 0 Or glGame(glData.RTSGame).ThisPBP.BaseResult(1) = 8 Then
                        If glGame(glData.RTSGame).Outs = 1 Or (glSeasonOptions.CB2014 And glGame(glData.RTSGame).Outs = 0) Then
                            'Batter advancement rule->4a
                            If fGetBatterSpeed() > fGetFielderArm(glGame(glData.RTSGame).ThisPBP.Fielder(1)) Then
                                glGame(glData.RTSGame).pitch.Speed(0) = fGetFielderArm(glGame(glData.RTSGame).ThisPBP.Fielder(1)) : Hit(3, 0) : ShowChartBook("Column2", "6165T", False, False)
                            End If
                        End If
                    End If
                End If
                CopyBaseAnim(True)
            End If
        End If

    End Sub

End Module
