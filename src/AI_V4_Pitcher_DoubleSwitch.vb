' This is in response to a suggestion to DS in the BP if there are two switches 
' that can be made between the pitcher and two pinch-hitters that will favor them.

Module AI_V4_Pitcher_DoubleSwitch
    Sub DoubleSwitch()

        ' 11-27-17 This will automatically insert pinch-hitters if applicable
        ' and so can be significantly more elegant now that I have a better
        ' routine to pick pinch-hitters

        If fGetNoPinchHitters(1 - glGame(glData.RTSGame).Bat) < 2 Then Return

        ' Year 0 passes this check, so only a known year before 1930 blocks the switch.
        If glTeamsDB(glGA(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).id).Year < 1930 And
        glTeamsDB(glGA(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).id).Year > 0 Then Return

        ' With NoInns 9, switches happen from the 7th inning on.
        If glGA(glData.RTSGame).inn_2020 < (glGA(glData.RTSGame).NoInns - 2) Then Return ' only in the late innings
        ' With a DH the pitcher never bats, so there is nothing to switch.
        If glGA(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).DH = 1 Then Return

        If Not fPitcherUpDS() Then Return

        Dim tBCur As Integer = glGame(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).BatterUp       ' what batter slot is about to bat?  (BP)
        Dim iBatter(2) As Integer
        Dim tBatSlot(2) As Integer
        Dim tDefSlot(2) As Integer
        Dim tNewDef(2) As Integer
        Dim tVsPitch(2) As Integer
        Dim PitcherSlot As Integer = glGame(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).PitcherSlot
        Dim tPid As Integer = glGame(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).PitcherUp                                ' what slot is currently pitching? (BP)
        Dim iPid As Integer = glGA(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).PitchStats(tPid).id                                 ' what ID# is that?
        Dim tBF As Integer = glGame(glData.RTSGame).glTeam(1 - glGame(glData.RTSGame).Bat).PitchRoster(iPid).ReliefBonus       ' has he already been boosted this inning (which he's going to get removed for?)  If so, decide to bat NP the inning (he's throwing only 3 outs)
        tBF += glGA(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).PitchStats(tPid).AddBF

        ' He must have at least a full inning beyond the outs still needed, e.g. 1 out needs 3 + 2
        ' = 5.
        If tBF < 3 + (3 - glGame(glData.RTSGame).Outs) Then Return ' not a "game" for this pitcher pending new inning/relief

        Dim iNewDef As Integer
        Dim iOldDef As Integer

        'find two pinchhitters to DS based on fielding
        tBatSlot(1) = tBCur - 1
        ' The two slots batting just before the upcoming hitter, wrapping past 1: tBCur 1 gives 9
        ' and 8, tBCur 2 gives 1 and 9.
        If tBatSlot(1) < 1 Then tBatSlot(1) = 9
        tBatSlot(2) = tBatSlot(1) - 1
        If tBatSlot(2) = 0 Then tBatSlot(2) = 9

        For t = 1 To 2
            iBatter(t) = glGame(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).Lineup(tBatSlot(t))
            tVsPitch(t) = glGA(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).BatStats(iBatter(t)).Field.POS  ' is he available to DS this inning?  or does he have subs available?

            ' Only positions 2 to 9 get a replacement fielder; the pitcher's spot and anything
            ' else keep tNewDef at 0.
            If tVsPitch(t) > 1 And tVsPitch(t) < 10 Then
                tNewDef(t) = fGetBestFielder(tVsPitch(t), 1 - glGame(glData.RTSGame).Bat, True)
            End If
        Next

        If tNewDef(1) = 0 And tNewDef(2) = 0 Then Return ' no subs available - unlikely

        Dim AggDef(2) As Integer
        Dim AggPinch(2) As Single
        Dim tAvg As Single
        Dim AvgPinch As Single

        For t = 1 To 2
            If tNewDef(t) > 0 Then
                ' fielding
                Select Case tVsPitch(t)
                    ' Catcher and outfielders are scored by the average of Def and Arm plus an
                    ' error term.
                    Case 2, 7 To 9
                        iNewDef = CInt((fGetFielderDef(tVsPitch(t)) + fGetFielderArm(tVsPitch(t))) / 2)
                        iNewDef += CInt(Int(fGetFielderError(tVsPitch(t)) / 20))
                        iOldDef = glGame(glData.RTSGame).glTeam(1 - glGame(glData.RTSGame).Bat).BatRoster(tNewDef(t)).Fielding(tVsPitch(t)).Def
                        iOldDef += glGame(glData.RTSGame).glTeam(1 - glGame(glData.RTSGame).Bat).BatRoster(tNewDef(t)).Fielding(tVsPitch(t)).Arm
                        iOldDef = CInt(iOldDef / 2)
                        iOldDef += CInt(Int(glGame(glData.RTSGame).glTeam(1 - glGame(glData.RTSGame).Bat).BatRoster(tNewDef(t)).Fielding(tVsPitch(t)).FError / 10))
                    Case Else
                        ' All other positions score Def as 6 minus the rating, plus an error term.
                        iNewDef = 6 - fGetFielderDef(tVsPitch(t))
                        iNewDef += CInt(Int(fGetFielderError(tVsPitch(t)) / 20))
                        iOldDef = 6 - glGame(glData.RTSGame).glTeam(1 - glGame(glData.RTSGame).Bat).BatRoster(tNewDef(t)).Fielding(tVsPitch(t)).Def
                        iOldDef += CInt(Int(glGame(glData.RTSGame).glTeam(1 - glGame(glData.RTSGame).Bat).BatRoster(tNewDef(t)).Fielding(tVsPitch(t)).FError / 10))
                End Select

                ' Positive means the bench fielder's score beats the one from fGetFielderDef for
                ' this position.
                AggDef(t) = iOldDef - iNewDef

                ' batting
                tAvg = glBattersDB(glGame(glData.RTSGame).glTeam(1 - glGame(glData.RTSGame).Bat).BatRoster(tNewDef(t)).MainID).Stats.Real_S(KeyStats.S_AVG)

                ' Both sides are scaled by 10 and truncated, e.g. a .285 average gives 2 and a
                ' .750 OPS gives 7, so AggPinch is -5.
                tAvg = Int(10 * tAvg)
                AvgPinch = Int(10 * fGetPlayerOPS(tBatSlot(t))) ' the batter who'd be a pinchhitter

                AggPinch(t) = tAvg - AvgPinch

                ' A candidate is dropped only when the combined gain is negative; zero is kept.
                If AggDef(t) + AggPinch(t) < 0 Then tNewDef(t) = 0
            End If
        Next

        If tNewDef(1) = 0 And tNewDef(2) = 0 Then Return ' no subs available - likely

        Dim tBetter As Integer

        If tNewDef(1) > 0 Then
            tBetter = 1
            ' On a tie the first slot wins.
            If AggDef(2) + AggPinch(2) > AggDef(1) + AggPinch(1) And tNewDef(2) > 0 Then tBetter = 2
        Else
            tBetter = 2
        End If

        ' The pitcher takes over the batting slot of the chosen batter.
        glGame(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).PitcherSlot = tBatSlot(tBetter)
        With glGame(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat)
            ' Record layout is "40" followed by two-digit fields for inning, new player, old
            ' pitcher slot and position; Right pads 7 to "07" and keeps only the last two digits
            ' of larger numbers.
            .Subs += "40"

            .Subs += Right("00" & Format(glGA(glData.RTSGame).inn_2020, ""), 2)
            .Subs += Right("00" & Format(tNewDef(tBetter), ""), 2)
            .Subs += Right("00" & Format(PitcherSlot, ""), 2)
            .Subs += Right("00" & Format(tVsPitch(tBetter), ""), 2)
        End With
        ' Marking him in the game keeps him from being picked again.
        glGame(glData.RTSGame).glTeam(1 - glGame(glData.RTSGame).Bat).BatRoster(tNewDef(tBetter)).InGame = True
        glGame(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).Field(tVsPitch(tBetter)) = iBatter(tBetter)
        If glGame(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).Field(tVsPitch(tBetter)) = 0 Then glGame(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).Field(tVsPitch(tBetter)) = glGame(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).Field(tVsPitch(tBetter))

        With glGame(glData.RTSGame).ThisPBP
            ' The same record is appended to the play-by-play for this side.
            .Subs(1 - glGame(glData.RTSGame).Bat) += "40"

            .Subs(1 - glGame(glData.RTSGame).Bat) += Right("00" & Format(glGA(glData.RTSGame).inn_2020, ""), 2)
            .Subs(1 - glGame(glData.RTSGame).Bat) += Right("00" & Format(tNewDef(tBetter), ""), 2)
            .Subs(1 - glGame(glData.RTSGame).Bat) += Right("00" & Format(PitcherSlot, ""), 2)
            .Subs(1 - glGame(glData.RTSGame).Bat) += Right("00" & Format(tVsPitch(tBetter), ""), 2)
        End With

        glGame(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).SubPosted += "0"

        ' The records must be written before this call, which applies them.
        Game_Subs.MakeActualSubs(1 - glGame(glData.RTSGame).Bat)

        ' 02-16-18 Show the sub on the BP screen if it's a DS highlight
        glGame(glData.RTSGame).Subbing.ReplaceDef(tVsPitch(tBetter)) = True
        ' Slot 0 flags a double switch so the BP screen shows it.
        glGame(glData.RTSGame).Subbing.ReplaceDef(0) = True ' deals with double switches

    End Sub

End Module
