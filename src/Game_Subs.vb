''' <summary>
''' Applies queued lineup and pitching changes to the game at glData.RTSGame and keeps lineups,
''' field positions, stat lines and the box-score order in step with them. MakeActualSubs reads a
''' team's Subs string as 10-character records, applies each record due in the current inning once,
''' and branches on the action code to create stat lines (AddNewBatLine, AddNewPitchLine), find
''' existing ones (fGetPitcherBatLine, fAlreadyPitching) and place them in BoxOrder through
''' SetBoxPos. A pitching change also sets save-situation flags and, for a pitcher new to the game,
''' calls SetPitcherEndurance. SetFieldSwap writes records of the same width into the play-by-play
''' for queued fielding swaps. All of this works on shared state in glGame and glGA, and
''' SetFieldSwap and SetPitcherEndurance act on team 1 - Bat.
''' </summary>
Module Game_Subs

    Public Sub SetFieldSwap()
        ' Works on the team that is not batting. Each FieldSwap entry's Data(1) is compared with
        ' the lineup entries, so it holds a bat-line index rather than a roster id.
        Dim ThisTeam As Integer = 1 - glGame(glData.RTSGame).Bat
        For X As Integer = 0 To (glGame(glData.RTSGame).FieldSwap.Count - 1)
            Dim ThisPitcher As Integer = CInt(glGame(glData.RTSGame).FieldSwap(X).Data(1))
            ' Scans all nine lineup slots. A value found in more than one slot appends one record
            ' per match.
            For Y As Integer = 1 To 9
                If glGame(glData.RTSGame).Team(ThisTeam).Lineup(Y) = ThisPitcher Then
                    With glGame(glData.RTSGame).ThisPBP
                        ' Builds one 10-character record: the literal "50", the two-digit inning,
                        ' "00", then the player's current position and roster id, each left-padded
                        ' to two digits with Right$("00" & ...). Example: inning 7, position 6, id
                        ' 14 gives "5007000614".
                        .Subs(ThisTeam) += "50"
                        .Subs(ThisTeam) += Right$("00" & Format$(glGA(glData.RTSGame).inn_2020), 2)
                        .Subs(ThisTeam) += "00"
                        .Subs(ThisTeam) += Right$("00" & Format$(glGA(glData.RTSGame).Team(ThisTeam).BatStats(ThisPitcher).Field.POS), 2)
                        .Subs(ThisTeam) += Right$("00" & Format$(glGA(glData.RTSGame).Team(ThisTeam).BatStats(ThisPitcher).id), 2)
                    End With
                End If
            Next
        Next
        ' The queue is emptied after every entry is written, so the same swaps are not logged
        ' again on the next call.
        glGame(glData.RTSGame).FieldSwap.Clear()
    End Sub

    ''' <summary>
    ''' Records are 10 characters: action (1), base (1), inning (2), bat value (2), slot (2) and
    ''' position (2). What the bat and slot fields mean depends on the action: roster id for actions
    ''' 1, 2 and 4, pitch-roster index in the slot field for action 3, and bat-line index plus new
    ''' position for action 5.
    ''' </summary>
    Public Sub MakeActualSubs(ByVal sT As Integer)
        Dim T As Integer, sPitch As Integer, SBat As Integer
        Dim sPos As Integer, sSlot As Integer, sAction As Integer, sOldPos As Integer, sBase As Integer, sInn As Integer
        Dim TotalSubs As Integer, T2 As Integer, Y As Integer, Done As Boolean
        Dim Runs As Integer, Margin As Integer

        Dim InNing As Integer = glGA(glData.RTSGame).inn_2020
        ' CInt rounds the quotient, so Subs is expected to be a whole number of records. Example:
        ' 30 characters gives 3 records.
        TotalSubs = CInt(Len(glGame(glData.RTSGame).Team(sT).Subs) / 10)
        ' Cleared here and set again only by a batting or running change (actions 1 and 2), which
        ' empties a fielding spot.
        glGame(glData.RTSGame).Team(sT).NeedSub = False

        If glGame(glData.RTSGame).AutoOptions.AutoSub(sT) = False Then
            glGame(glData.RTSGame).Subbing.HaveSubbed = True
        End If

        For T = 1 To TotalSubs
            ' Mid$ with a start of 1 + (T - 1) * 10 takes record T. Record 2 starts at character
            ' 11.
            Dim ThisSub As String = Mid$(glGame(glData.RTSGame).Team(sT).Subs, 1 + ((T - 1) * 10), 10)
            sAction = CInt(Val(Mid$(ThisSub, 1, 1)))
            sBase = CInt(Val(Mid$(ThisSub, 2, 1)))
            sInn = CInt(Val(Mid$(ThisSub, 3, 2)))
            SBat = CInt(Val(Mid$(ThisSub, 5, 2)))
            sSlot = CInt(Val(Mid$(ThisSub, 7, 2)))
            sPos = CInt(Val(Mid$(ThisSub, 9, 2)))

            ' A record is applied only in its own inning and only while its flag in SubPosted is
            ' still "0". If SubPosted is shorter than T, Mid returns "" and the record is skipped.
            If sInn = InNing And Mid(glGame(glData.RTSGame).Team(sT).SubPosted, T, 1) = "0" Then
                If glInternet.Connected Then
                    ' When connected, the raw record is forwarded as is, before it is applied.
                    glInternet.SubString += ThisSub
                End If
                ' The Mid$ statement overwrites the flag in place, so a second call in the same
                ' inning will not apply this record again.
                Mid$(glGame(glData.RTSGame).Team(sT).SubPosted, T, 1) = "1"
                Select Case sAction
                    Case 9
                        ' The bat value is stored straight into the lineup with no new stat line.
                        ' The DH flags are cleared before SetBoxPos, so SetBoxPos then sees DH =
                        ' 0.
                        glGame(glData.RTSGame).Team(sT).Lineup(sSlot) = SBat
                        glGame(glData.RTSGame).Team(sT).DHSlot = 0
                        glGame(glData.RTSGame).Team(sT).PitcherSlot = sSlot
                        glGA(glData.RTSGame).Team(sT).DH = 0
                        ' Removes the last two-digit entry from BoxOrder. An empty BoxOrder would
                        ' make the Left$ length negative.
                        glGA(glData.RTSGame).Team(sT).BoxOrder = Left$(glGA(glData.RTSGame).Team(sT).BoxOrder, Len(glGA(glData.RTSGame).Team(sT).BoxOrder) - 2)
                        SetBoxPos(sSlot, SBat, sT)

                    Case 1, 2
                        ' The new bat line is appended, so its index is Count - 1. Its id must be
                        ' set before FindCumStats reads it.
                        AddNewBatLine(sT)
                        If SBat = 0 Then SBat = SBat
                        T2 = glGA(glData.RTSGame).Team(sT).BatStats.Count - 1
                        glGA(glData.RTSGame).Team(sT).BatStats(T2).id = SBat
                        If SBat = 0 Then SBat = SBat
                        FindCumStats(sT, glGA(glData.RTSGame).Team(sT).BatStats(T2).id, T2)
                        ' The outgoing player's position must be read before Lineup(sSlot) is
                        ' overwritten further down.
                        sOldPos = glGA(glData.RTSGame).Team(sT).BatStats(glGame(glData.RTSGame).Team(sT).Lineup(sSlot)).Field.POS

                        ' Action 1 replaces the batter at the plate, which is Base(0). Any other
                        ' action in this case replaces the runner on base sBase.
                        If sAction = 1 Then
                            If fIsBatterPitcher(glGame(glData.RTSGame).Team(sT).BatterUp) Then
                                ' RemovedPH and the OutputRPH call are applied only when PitcherUp
                                ' is above 1.
                                If glGame(glData.RTSGame).Team(sT).PitcherUp > 1 Then
                                    glGA(glData.RTSGame).Team(sT).PitchStats(glGame(glData.RTSGame).Team(sT).PitcherUp).RemovedPH = True
                                    OutputRPH()
                                End If
                            End If
                            glGame(glData.RTSGame).ThisPBP.Batter = T2
                            glGame(glData.RTSGame).ThisPBP.Base(0) = T2
                        Else
                            If fRunnerIsPitcher(sBase) Then
                                ' Here only the RemovedPH flag depends on PitcherUp > 1. OutputRPH
                                ' runs whenever the runner is the pitcher.
                                If glGame(glData.RTSGame).Team(sT).PitcherUp > 1 Then
                                    glGA(glData.RTSGame).Team(sT).PitchStats(glGame(glData.RTSGame).Team(sT).PitcherUp).RemovedPH = True
                                End If
                                OutputRPH()
                            End If
                            ' The runner is replaced both in the play-by-play and on the live
                            ' bases, and steals are allowed again from that base.
                            glGame(glData.RTSGame).ThisPBP.Base(sBase) = T2
                            glGame(glData.RTSGame).Bases(sBase) = T2
                            glGame(glData.RTSGame).Steal.BlockSteal(sBase) = False
                        End If
                        glGame(glData.RTSGame).Team(sT).Lineup(sSlot) = T2
                        glGame(glData.RTSGame).glTeam(sT).BatRoster(SBat).InGame = True
                        ' The position is set to 10 + action (11 or 12), which is outside 1-9. The
                        ' fielding-slot checks elsewhere in this module use that range to tell
                        ' these players apart.
                        glGA(glData.RTSGame).Team(sT).BatStats(T2).Field.POS = 10 + sAction
                        glGA(glData.RTSGame).Team(sT).BatStats(T2).Field.PosString(0) = (10 + sAction)
                        ' If the outgoing player held a fielding position, that position is left
                        ' empty. NeedSub then flags that a follow-up substitution is required.
                        If sOldPos < 10 Then glGame(glData.RTSGame).Team(sT).Field(sOldPos) = 0

                        glGame(glData.RTSGame).Team(sT).NeedSub = True
                        If sAction = 1 Then
                            ' Handedness is refreshed because the batter has changed.
                            glGame(glData.RTSGame).ThisPBP.PitchH = fGetPitcherHand_New(0)
                            glGame(glData.RTSGame).ThisPBP.BatH = fGetBatterHand()
                            ' Adds one to the same counter in two places: the team's entry and
                            ' entry 0.
                            glTStatsB(glGA(glData.RTSGame).Team(sT).id).Data(30, 0, 0) += 1
                            glTStatsB(0).Data(30, 0, 0) += 1
                        End If
                        SetBoxPos(sSlot, T2, sT)

                    Case 3
                        ' A pitch-roster index of 0 leaves the record with no effect.
                        If sSlot = 0 Then
                        Else
                            Done = False
                            Runs = 0
                            ' Runs counts occupied bases. It is used for inherited runners and,
                            ' further down, in the save-margin formulas. It stays 0 when
                            ' SillySecond is set.
                            If glGame(glData.RTSGame).SillySecond = False Then
                                If glGame(glData.RTSGame).Bases(1) > 0 Then Runs += 1
                                If glGame(glData.RTSGame).Bases(2) > 0 Then Runs += 1
                                If glGame(glData.RTSGame).Bases(3) > 0 Then Runs += 1

                                glGame(glData.RTSGame).UnEarned = False
                                glGame(glData.RTSGame).MissedOut = 0
                                ' InheritedRunners(0, 2) holds how many runners are already
                                ' charged. Only the excess goes to the first free row of rows 1-5,
                                ' under ThisPBP.Pitcher, which is still the outgoing pitcher at
                                ' this point. Example: runners on first and third (Runs 2) with 1
                                ' already charged stores 1 and raises the total to 2. If all five
                                ' rows are full, nothing is recorded.
                                If Runs - glGame(glData.RTSGame).Team(sT).InheritedRunners(0, 2) > 0 Then
                                    For Y = 1 To 5
                                        If glGame(glData.RTSGame).Team(sT).InheritedRunners(Y, 1) = 0 Then
                                            glGame(glData.RTSGame).Team(sT).InheritedRunners(Y, 1) = glGame(glData.RTSGame).ThisPBP.Pitcher
                                            glGame(glData.RTSGame).Team(sT).InheritedRunners(Y, 2) = Runs - glGame(glData.RTSGame).Team(sT).InheritedRunners(0, 2)
                                            glGame(glData.RTSGame).Team(sT).InheritedRunners(0, 2) = Runs
                                            Exit For
                                        End If
                                    Next
                                End If

                            End If

                            ' Looks for a pitch line that this roster pitcher already has. When
                            ' there is none, a new line is appended and the bullpen count drops by
                            ' one. When there is one, Done marks a returning pitcher, who gets
                            ' neither a new bat line nor new endurance later on.
                            SBat = fAlreadyPitching(sSlot, sT)
                            If SBat = 0 Then
                                AddNewPitchLine(sT)
                                SBat = glGA(glData.RTSGame).Team(sT).PitchStats.Count - 1
                                glGame(glData.RTSGame).Team(sT).BullPenPitchers -= 1
                                glGA(glData.RTSGame).Team(sT).PitchStats(SBat).id = sSlot
                                FindCumStatsP(sT, glGA(glData.RTSGame).Team(sT).PitchStats(SBat).id, SBat)
                                glGame(glData.RTSGame).glTeam(sT).PitchRoster(sSlot).InGame = True
                            Else
                                Done = True
                            End If
                            glGame(glData.RTSGame).ThisPBP.Pitcher = SBat

                            If glGA(glData.RTSGame).Team(sT).PitchStats(glGame(glData.RTSGame).Team(sT).PitcherUp).Track_SaveSit = -1 Then
                                If glGA(glData.RTSGame).Team(sT).PitchStats(glGame(glData.RTSGame).Team(sT).PitcherUp).Track_BS = 0 Then
                                    glGA(glData.RTSGame).Team(sT).PitchStats(0).Track_BS += 1
                                Else
                                    sT = sT
                                End If
                                glGA(glData.RTSGame).Team(sT).PitchStats(glGame(glData.RTSGame).Team(sT).PitcherUp).Track_BS = 1
                            End If
                            If glGA(glData.RTSGame).Team(sT).PitchStats(glGame(glData.RTSGame).Team(sT).PitcherUp).Track_SaveSit = 1 Then
                                If glGA(glData.RTSGame).Team(sT).PitchStats(glGame(glData.RTSGame).Team(sT).PitcherUp).IP(0) > 0 Then
                                    glGA(glData.RTSGame).Team(sT).PitchStats(glGame(glData.RTSGame).Team(sT).PitcherUp).Track_Hold = 1
                                    glGA(glData.RTSGame).Team(sT).PitchStats(0).Track_Hold += 1
                                End If
                            End If
                            ' The change becomes current only after the outgoing pitcher's flags
                            ' are settled. Handedness is refreshed after it.
                            glGame(glData.RTSGame).Team(sT).PitcherUp = SBat
                            glGame(glData.RTSGame).ThisPBP.PitchH = fGetPitcherHand_New(0)
                            glGame(glData.RTSGame).ThisPBP.BatH = fGetBatterHand()

                            ' Both save flags start false, and the chosen SaveRules may set them
                            ' again, but only when this team leads.
                            glGA(glData.RTSGame).Team(sT).PitchStats(SBat).Save3 = False
                            glGA(glData.RTSGame).Team(sT).PitchStats(SBat).SaveTR = False

                            If glGame(glData.RTSGame).glTeam(sT).PitchRoster(glGA(glData.RTSGame).Team(sT).PitchStats(SBat).id).StarterIPAllowed < 0 Then
                                SBat = SBat
                            End If

                            If glGA(glData.RTSGame).Team(sT).Score > glGA(glData.RTSGame).Team(1 - sT).Score Then
                                Select Case glSeasonOptions.SaveRules
                                    Case 1
                                        ' Rule 1: a lead under 4 sets Save3. SaveTR is set when
                                        ' the lead minus 2 minus the runners on base is below 1.
                                        ' Example: lead 4 with two on gives 4 - 2 - 2 = 0, so
                                        ' SaveTR is set. Lead 5 with two on gives 1, so it is not.
                                        If glGA(glData.RTSGame).Team(sT).Score - glGA(glData.RTSGame).Team(1 - sT).Score < 4 Then
                                            glGA(glData.RTSGame).Team(sT).PitchStats(SBat).Save3 = True
                                            glGA(glData.RTSGame).Team(sT).PitchStats(SBat).Track_SaveSit = 1
                                        End If
                                        Margin = glGA(glData.RTSGame).Team(sT).Score - glGA(glData.RTSGame).Team(1 - sT).Score - 2 - Runs
                                        If Margin < 1 Then
                                            glGA(glData.RTSGame).Team(sT).PitchStats(SBat).SaveTR = True
                                            glGA(glData.RTSGame).Team(sT).PitchStats(SBat).Track_SaveSit = 1
                                        End If
                                        If glGA(glData.RTSGame).Team(sT).PitchStats(SBat).Track_SaveSit = 0 Then
                                            ' And binds tighter than Or, so this reads as inning <
                                            ' 7, or inning 7 with no outs. Track_SaveSit becomes 2
                                            ' only if neither earlier test set it.
                                            If glGA(glData.RTSGame).inn_2020 < 7 Or glGA(glData.RTSGame).inn_2020 = 7 And glGame(glData.RTSGame).Outs = 0 Then
                                                glGA(glData.RTSGame).Team(sT).PitchStats(SBat).Track_SaveSit = 2
                                            End If
                                        End If

                                    Case 2
                                        ' Rule 2: SaveTR is set when the lead minus 1 minus the
                                        ' runners is below 1. Example: lead 2 with one on gives 0.
                                        ' Inside this branch the lead test below always passes, so
                                        ' Save3 is set for any lead.
                                        Margin = glGA(glData.RTSGame).Team(sT).Score - glGA(glData.RTSGame).Team(1 - sT).Score - 1 - Runs
                                        If Margin < 1 Then
                                            glGA(glData.RTSGame).Team(sT).PitchStats(SBat).SaveTR = True
                                            glGA(glData.RTSGame).Team(sT).PitchStats(SBat).Track_SaveSit = 1
                                        End If

                                        If glGA(glData.RTSGame).Team(sT).Score > glGA(glData.RTSGame).Team(1 - sT).Score Then
                                            glGA(glData.RTSGame).Team(sT).PitchStats(SBat).Save3 = True
                                            glGA(glData.RTSGame).Team(sT).PitchStats(SBat).Track_SaveSit = 1
                                        End If

                                    Case 3
                                        ' Rule 3: any lead sets SaveTR.
                                        If glGA(glData.RTSGame).Team(sT).Score > glGA(glData.RTSGame).Team(1 - sT).Score Then
                                            glGA(glData.RTSGame).Team(sT).PitchStats(SBat).SaveTR = True
                                            glGA(glData.RTSGame).Team(sT).PitchStats(SBat).Track_SaveSit = 1
                                        End If
                                End Select
                            End If

                            ' With DH set, the pitcher's batting line is found by matching the
                            ' pitch-roster UIDS against the bat roster. From here on, SBat holds a
                            ' bat-line index, not a pitch line.
                            If glGA(glData.RTSGame).Team(sT).DH = 1 Then
                                Dim ShoetUID As String = glGame(glData.RTSGame).glTeam(sT).PitchRoster(sSlot).UIDS
                                For tBat = 1 To glGame(glData.RTSGame).glTeam(sT).BatRoster.Count - 1
                                    Dim tUID As String = glGame(glData.RTSGame).glTeam(sT).BatRoster(tBat).UIDS
                                    If tUID = ShoetUID Then
                                        SBat = 0
                                        SBat = fGetPitcherBatLine(tBat, sT)
                                        Dim zz As Boolean
                                        ' zz records that a bat line already exists. Either zz or
                                        ' a returning pitcher (Done) reuses that line. Otherwise a
                                        ' new bat line is appended and marked as in the game.
                                        If SBat > 0 Then zz = True
                                        If Done Or zz = True Then
                                            SBat = fGetPitcherBatLine(tBat, sT)
                                        Else
                                            AddNewBatLine(sT)
                                            If tBat = 0 Then tBat = tBat
                                            SBat = glGA(glData.RTSGame).Team(sT).BatStats.Count - 1
                                            glGA(glData.RTSGame).Team(sT).BatStats(SBat).id = tBat
                                            FindCumStats(sT, glGA(glData.RTSGame).Team(sT).BatStats(SBat).id, SBat)
                                            glGame(glData.RTSGame).glTeam(sT).BatRoster(tBat).InGame = True
                                        End If
                                        glGA(glData.RTSGame).Team(sT).BatStats(SBat).Field.POS = 1
                                        ' A new line starts with original position 1 and is
                                        ' appended to the end of BoxOrder through slot 99. A
                                        ' reused line instead gets position 1 in its first empty
                                        ' history entry among 1-5.
                                        If Done = False And zz = False Then
                                            glGA(glData.RTSGame).Team(sT).BatStats(SBat).Field.OrigPos = 1
                                            glGA(glData.RTSGame).Team(sT).BatStats(SBat).Field.PosString(0) = 1
                                        Else
                                            For P = 1 To 5
                                                If Trim(glGA(glData.RTSGame).Team(sT).BatStats(SBat).Field.PosString(P)) = 0 Then
                                                    glGA(glData.RTSGame).Team(sT).BatStats(SBat).Field.PosString(P) = 1
                                                    Exit For
                                                End If
                                            Next
                                        End If

                                        ' Field(1) is pointed at the pitcher's bat line in every
                                        ' case where a UIDS match is found.
                                        glGame(glData.RTSGame).Team(sT).Field(1) = SBat
                                        If Done = False And zz = False Then SetBoxPos(99, SBat, sT)
                                        Exit For
                                    End If
                                Next
                            End If

                            ' Endurance is set only for a pitcher new to this game, and the relief
                            ' option is reset after every pitching change.
                            If Done = False Then SetPitcherEndurance()

                            glGame(glData.RTSGame).ReliefPitcherOption = 0
                        End If

                    Case 4
                        AddNewBatLine(sT)
                        If SBat = 0 Then SBat = SBat
                        T2 = glGA(glData.RTSGame).Team(sT).BatStats.Count - 1
                        glGA(glData.RTSGame).Team(sT).BatStats(T2).id = SBat
                        FindCumStats(sT, glGA(glData.RTSGame).Team(sT).BatStats(T2).id, T2)
                        ' Under save rules above 1, if the slot being filled is the pitcher's and
                        ' its current occupant is at position 1, SaveTR is cleared on the
                        ' second-last pitch line. This must run before Lineup(sSlot) is replaced.
                        If glSeasonOptions.SaveRules > 1 Then
                            If glGame(glData.RTSGame).Team(sT).PitcherSlot > 0 Then
                                If sSlot = glGame(glData.RTSGame).Team(sT).PitcherSlot Then
                                    If glGA(glData.RTSGame).Team(sT).BatStats(glGame(glData.RTSGame).Team(sT).Lineup(sSlot)).Field.POS = 1 Then
                                        glGA(glData.RTSGame).Team(sT).PitchStats(glGA(glData.RTSGame).Team(sT).PitchStats.Count - 1 - 1).SaveTR = False
                                    End If
                                End If
                            End If
                        End If

                        ' The lineup is written only for slots below 10, and the field position
                        ' only for positions 1-9. CheckFPos receives the roster id, while Field
                        ' stores the bat-line index.
                        If sSlot < 10 Then glGame(glData.RTSGame).Team(sT).Lineup(sSlot) = T2
                        glGame(glData.RTSGame).glTeam(sT).BatRoster(SBat).InGame = True
                        glGA(glData.RTSGame).Team(sT).BatStats(T2).Field.POS = sPos
                        glGA(glData.RTSGame).Team(sT).BatStats(T2).Field.OrigPos = sPos
                        glGA(glData.RTSGame).Team(sT).BatStats(T2).Field.PosString(0) = sPos
                        If sPos < 10 Then
                            CheckFPos(SBat, sPos, sT)
                            If T2 = 0 Then T2 = 0
                            glGame(glData.RTSGame).Team(sT).Field(sPos) = T2
                        End If
                        ' Places the new line in BoxOrder through SetBoxPos, keyed on the lineup
                        ' slot.
                        SetBoxPos(sSlot, T2, sT)

                    Case 5
                        ' In this action the slot field carries the new position and SBat is an
                        ' existing bat-line index. A player coming from position 11 or 12 gets the
                        ' new position as his original one.
                        If glGA(glData.RTSGame).Team(sT).BatStats(SBat).Field.POS > 9 Then glGA(glData.RTSGame).Team(sT).BatStats(SBat).Field.OrigPos = sSlot
                        glGA(glData.RTSGame).Team(sT).BatStats(SBat).Field.POS = sSlot

                        ' Walks the position history. It stops if the new position is already
                        ' listed, overwrites a listed fielding position the player never played
                        ' (Played = 0), or else fills the first empty entry.
                        For P = 0 To 5
                            Dim Found As Integer = glGA(glData.RTSGame).Team(sT).BatStats(SBat).Field.PosString(P)
                            If Found = sSlot Then Exit For
                            If Found > 0 And Found < 10 Then
                                If glGA(glData.RTSGame).Team(sT).BatStats(SBat).Field.Played(Found) = 0 Then
                                    glGA(glData.RTSGame).Team(sT).BatStats(SBat).Field.PosString(P) = sSlot
                                    Exit For
                                End If
                            Else
                                If glGA(glData.RTSGame).Team(sT).BatStats(SBat).Field.PosString(P) = 0 Then
                                    glGA(glData.RTSGame).Team(sT).BatStats(SBat).Field.PosString(P) = sSlot
                                    Exit For
                                End If
                            End If
                        Next
                        If sSlot < 10 Then
                            If SBat = 0 Then SBat = 0
                            ' The player is placed in the fielding grid only for positions 1-9.
                            glGame(glData.RTSGame).Team(sT).Field(sSlot) = SBat
                            If SBat = 0 Then SBat = 0
                            CheckFPos(glGA(glData.RTSGame).Team(sT).BatStats(SBat).id, sSlot, sT)
                        End If

                End Select
            End If
        Next

        ' After all records are applied, every occupied fielding spot is checked again through
        ' CheckFPos, using roster ids.
        For sSlot = 1 To 9
            sPitch = glGame(glData.RTSGame).Team(sT).Field(sSlot)
            If sPitch > 0 Then
                sPitch = glGA(glData.RTSGame).Team(sT).BatStats(sPitch).id
                CheckFPos(sPitch, sSlot, sT)
            End If
            If sPitch = 0 Then sPitch = 0
        Next
        BlockOffPitcherBat(sT)
    End Sub

    Public Function fGetPitcherBatLine(ByVal sPitch As Integer, ByVal sT As Integer) As Integer
        fGetPitcherBatLine = 0
        For A = 1 To glGA(glData.RTSGame).Team(sT).BatStats.Count - 1
            If sPitch = glGA(glData.RTSGame).Team(sT).BatStats(A).id Then
                fGetPitcherBatLine = A
                Exit For
            End If
        Next
    End Function

    ''' <summary>
    ''' Same search over pitch lines. A return of 0 means the pitcher has no line yet, and
    ''' MakeActualSubs then adds one.
    ''' </summary>
    Public Function fAlreadyPitching(ByVal sPitch As Integer, ByVal sT As Integer) As Integer
        fAlreadyPitching = 0
        For X = 1 To glGA(glData.RTSGame).Team(sT).PitchStats.Count - 1
            If glGA(glData.RTSGame).Team(sT).PitchStats(X).id = sPitch Then
                fAlreadyPitching = X
                Exit For
            End If
        Next
    End Function

    Public Sub SetBoxPos(ByVal sOld As Integer, ByVal sNew As Integer, ByVal sT As Integer)
        Dim T As Integer, sFind As String, sPos As Integer
        ' A slot of 99 with a DH, or 9 without one, appends at the end. Both tests read
        ' Team(sT).DH.
        If sOld = 99 And glGA(glData.RTSGame).Team(sT).DH = 1 Then
            ' Each BoxOrder entry is a two-digit bat-line index, left-padded with zeros.
            sPos = Right$("00" & Format$(sNew), 2)
            glGA(glData.RTSGame).Team(sT).BoxOrder += Right$("00" & Format$(sPos), 2)
        ElseIf sOld = 9 And glGA(glData.RTSGame).Team(sT).DH = 0 Then
            sPos = Right$("00" & Format$(sNew), 2)
            glGA(glData.RTSGame).Team(sT).BoxOrder += Right$("00" & Format$(sPos), 2)
        Else
            ' Otherwise the new entry goes directly before the first entry equal to sOld + 1, and
            ' everything else is kept. Example: BoxOrder "010203" with sOld 1 finds "02" and gives
            ' "01" & sNew & "0203". If no entry matches, BoxOrder is unchanged.
            For T = 1 To Len(glGA(glData.RTSGame).Team(sT).BoxOrder) / 2
                sFind = Right$("00" & Format$(sOld + 1), 2)
                sPos = Right$("00" & Format$(sNew), 2)
                If Mid$(glGA(glData.RTSGame).Team(sT).BoxOrder, 1 + ((T - 1) * 2), 2) = sFind Then
                    Dim sBefore As String = Left$(glGA(glData.RTSGame).Team(sT).BoxOrder, (T - 1) * 2)
                    Dim sAfter As String = Right$(glGA(glData.RTSGame).Team(sT).BoxOrder, Len(glGA(glData.RTSGame).Team(sT).BoxOrder) - Len(sBefore))
                    glGA(glData.RTSGame).Team(sT).BoxOrder = sBefore & sPos & sAfter
                    Exit For
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Callers read the new line at BatStats.Count - 1 right after this call. The new line gets its
    ''' own c_FieldStats object before it is appended.
    ''' </summary>
    Public Sub AddNewBatLine(ByVal sT As Integer)
        Dim Temp1 As New c_BatStats
        Temp1.Field = New c_FieldStats
        glGA(glData.RTSGame).Team(sT).BatStats.Add(Temp1)
    End Sub

    ''' <summary>
    ''' Callers read the new line at PitchStats.Count - 1 right after this call.
    ''' </summary>
    Public Sub AddNewPitchLine(ByVal sT As Integer)
        Dim Temp1 As New c_PitchStats
        glGA(glData.RTSGame).Team(sT).PitchStats.Add(Temp1)
    End Sub

    Public Sub SetPitcherEndurance()
        Dim sPitch As Integer
        ' Endurance applies to the team other than Bat, using its current pitch line (PitcherUp).
        Dim DayNo As Integer = fGetDayNumber(glScheduleDB(glGA(glData.RTSGame).id).Day, glScheduleDB(glGA(glData.RTSGame).id).Month)
        Dim TeamGameNo As Integer = fGetTeamGameNo(glGA(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).id, glGA(glData.RTSGame).id)
        Dim BoxPos As Integer = glGame(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).PitcherUp
        If BoxPos = 1 Then Exit Sub
        sPitch = glGA(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).PitchStats(BoxPos).id
        Dim ScoreDiff As Integer = glGA(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).Score - glGA(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).Score
        ' The inning limit starts at ReliefBonus. A Relief value of 0 is first replaced by the
        ' pitcher's Start value.
        Dim InningMax As Integer = glGame(glData.RTSGame).glTeam(1 - glGame(glData.RTSGame).Bat).PitchRoster(sPitch).ReliefBonus

        If glGame(glData.RTSGame).glTeam(1 - glGame(glData.RTSGame).Bat).PitchRoster(sPitch).Relief = 0 Then
            glGame(glData.RTSGame).glTeam(1 - glGame(glData.RTSGame).Bat).PitchRoster(sPitch).Relief = glGame(glData.RTSGame).glTeam(1 - glGame(glData.RTSGame).Bat).PitchRoster(sPitch).Start
        End If

        ' With a lead of 4 or more, or when trailing, a pitcher with Relief above 2 and any
        ' ReliefBonus gets a limit of 9. When tied, the same pitcher gets one extra inning.
        ' Example: ReliefBonus 2, Relief 3, tied, gives a limit of 3.
        If ScoreDiff >= 4 Or ScoreDiff < 0 Then
            If glGame(glData.RTSGame).glTeam(1 - glGame(glData.RTSGame).Bat).PitchRoster(sPitch).Relief > 2 Then
                If glGame(glData.RTSGame).glTeam(1 - glGame(glData.RTSGame).Bat).PitchRoster(sPitch).ReliefBonus > 0 Then
                    InningMax = 9
                End If
            End If
        End If

        If ScoreDiff = 0 Then
            If glGame(glData.RTSGame).glTeam(1 - glGame(glData.RTSGame).Bat).PitchRoster(sPitch).Relief > 2 Then
                If glGame(glData.RTSGame).glTeam(1 - glGame(glData.RTSGame).Bat).PitchRoster(sPitch).ReliefBonus > 0 Then
                    InningMax += 1
                End If
            End If
        End If

        ' AddBF 3 applies up to the limit or in any inning past NoInns. The Reliever2 option then
        ' overrides it with 2 in every case.
        If glGA(glData.RTSGame).inn_2020 <= InningMax Or glGA(glData.RTSGame).inn_2020 > glGA(glData.RTSGame).NoInns Then
            glGA(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).PitchStats(BoxPos).AddBF = 3
        End If

        If glSeasonOptions.Reliever2 Then
            glGA(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).PitchStats(BoxPos).AddBF = 2
        End If

        ' Fatigue is read from the pitcher's profile for this team game number. It does not apply
        ' when AlwaysA is set.
        If glPitchersDB(glGame(glData.RTSGame).glTeam(1 - glGame(glData.RTSGame).Bat).PitchRoster(sPitch).id).Profile.FAT_Relief(TeamGameNo) = 1 Then
            If glSeasonOptions.AlwaysA = False Then
                glGA(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).PitchStats(BoxPos).Tired = True
            End If
        End If

    End Sub

End Module
