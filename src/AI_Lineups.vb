' Chooses the batting order and fielding positions for one side (sT, 0 or 1) of the current game
' glGame(glData.RTSGame). It writes batting-roster indexes into Starters.Lineup(slot, sT) and
' position codes into Starters.Field(slot, sT): 2 to 9 are fielders, 10 is the designated hitter
' and 1 is the pitcher. A lineup is either copied from stored data (glRLUDB records, .rlu text
' files or saved XML lineups) or generated. For a generated lineup, SetAILineups resets the module
' array mField. FindFielders_V2 then fills it through PutOnly, PutAsNeeded, Put80Starts and
' weighted draws in FindPlayer, and AILineup or AILineupRAFT orders those fielders into slots.
' mField, mTot, mGAV and mRemovedPos are shared by the generating routines, and most scoring
' indexes stats by the opposing starter's Throws value, so Starters.Pitcher(1 - sT) must be set
' first.
Imports System.Collections.ObjectModel

Module AI_Lineups
#Region "Real/PHC Lineups"

    ''' <summary>
    ''' Fills one side's nine slots from the glRLUDB record for the current scheduled game. The
    ''' record index is 1 + (ID - 1) * 2 + sT, so each game owns two neighbouring records: game ID 5
    ''' gives record 9 for side 0 and record 10 for side 1. Slots whose record marks the pitcher
    ''' (Field = 1) are left at 0. A listed player who cannot be found on the batting roster is
    ''' written as -1, which keeps him apart from a truly empty slot.
    ''' </summary>
    Public Sub Load_RealLineUps(ByVal sT As Integer, ByVal SPS As Integer)
        Dim t1 As Integer

        ' Every slot is cleared first, so the early exit below leaves the side with an empty
        ' lineup rather than one from an earlier game.
        For t = 1 To 9
            glGame(glData.RTSGame).Starters.Lineup(t, sT) = 0
            glGame(glData.RTSGame).Starters.Field(t, sT) = 0
        Next

        ' A negative Game_No means the schedule entry has no real lineup to copy, and the cleared
        ' slots are the result.
        If glScheduleDB(glGA(glData.RTSGame).ID).Game_No < 0 Then Exit Sub

        Dim x As Integer
        Dim RLUX As Integer = (1 + (glGA(glData.RTSGame).ID - 1) * 2) + sT

        x = 0
        Dim f As Boolean
        ' A record with no Field code 10 has no designated hitter, so a game flagged DH = 1 is
        ' switched to no DH for this side. That changes the 9 + DH position ranges that the rest
        ' of the module loops over.
        For t = 1 To 9
            If glRLUDB(RLUX).Field(t) = 10 Then f = True : Exit For
        Next
        If f = False And glGA(glData.RTSGame).DH = 1 Then glGA(glData.RTSGame).Team(sT).DH = 0

        ' x advances in step with t, so it always equals the slot number and the x < 10 test
        ' always passes.
        For t = 1 To 9
            x = x + 1
            If x < 10 Then
                t1 = glGame(glData.RTSGame).glTeam(sT).BatRoster.Count - 1
                ' Roster entry 0 is skipped; batting-roster indexes start at 1 here, as everywhere
                ' in this module. The record's POS value is matched against BatRoster(q).ID, and
                ' the first match wins.
                For q = 1 To t1
                    If glRLUDB(RLUX).Field(t) = 1 Then
                        glGame(glData.RTSGame).Starters.Lineup(x, sT) = 0
                        glGame(glData.RTSGame).Starters.Field(x, sT) = 0
                    Else
                        If glRLUDB(RLUX).POS(t) = glGame(glData.RTSGame).glTeam(sT).BatRoster(q).ID And glRLUDB(RLUX).Field(t) <> 1 Then
                            glGame(glData.RTSGame).Starters.Lineup(x, sT) = q
                            glGame(glData.RTSGame).Starters.Field(x, sT) = glRLUDB(RLUX).Field(t)
                            Exit For
                        End If
                    End If
                Next
                ' This runs after the roster search, so -1 is written only when a non-pitcher slot
                ' names a player (POS > 0) and no roster entry matched him.
                If glRLUDB(RLUX).POS(t) > 0 And glRLUDB(RLUX).Field(t) <> 1 Then
                    If glGame(glData.RTSGame).Starters.Lineup(x, sT) = 0 Then
                        glGame(glData.RTSGame).Starters.Lineup(x, sT) = -1
                        glGame(glData.RTSGame).Starters.Field(x, sT) = 0
                    End If
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Reads the same glRLUDB record as Load_RealLineUps but also sets PitcherSlot and
    ''' Starters.Pitcher, and reports success. It returns False as soon as a listed batter has no
    ''' matching batting-roster ID, or when Starters.Pitcher is still 0 after the pitching-roster
    ''' search. Slots and field codes written before that point stay written, so a caller that falls
    ''' back to another method must overwrite them.
    ''' </summary>
    Public Function fRealLineUps(ByVal sT As Integer) As Boolean
        Dim t As Integer
        Dim t1 As Integer
        Dim f As Boolean

        Dim g As Boolean = False
        ' With no real lineup for this game, the function returns its default of False without
        ' touching Starters.
        If glScheduleDB(glGA(glData.RTSGame).ID).Game_No < 0 Then Exit Function

        Dim x As Integer
        Dim RLUX As Integer = (1 + (glGA(glData.RTSGame).ID - 1) * 2) + sT

        ' Unlike Load_RealLineUps, the pitcher's entry must also match a batting-roster ID here,
        ' because each of the nine slots is checked and any miss ends the function.
        For x = 1 To 9
            t1 = glGame(glData.RTSGame).glTeam(sT).BatRoster.Count - 1
            For t = 1 To t1
                If glRLUDB(RLUX).POS(x) = glGame(glData.RTSGame).glTeam(sT).BatRoster(t).ID Then
                    glGame(glData.RTSGame).Starters.Lineup(x, sT) = t
                    Exit For
                End If
            Next
            If glGame(glData.RTSGame).Starters.Lineup(x, sT) = 0 Then Exit Function
        Next
        ' The first slot coded 1 becomes PitcherSlot; if no slot is coded 1, PitcherSlot keeps its
        ' previous value.
        For t = 1 To 9
            If glRLUDB(RLUX).Field(t) = 1 Then
                glGame(glData.RTSGame).Starters.PitcherSlot(sT) = t
                Exit For
            End If
        Next
        For t = 1 To 9
            If glRLUDB(RLUX).Field(t) = 10 Then f = True : Exit For
        Next

        If f = False And glGA(glData.RTSGame).DH = 1 Then glGA(glData.RTSGame).Team(sT).DH = 0
        Dim t2 As Integer

        ' StartP is stored as text, so it is converted with Val before it is compared to the
        ' PitchRoster ids. Index 0 is skipped, as with the batting roster.
        t1 = glGame(glData.RTSGame).glTeam(sT).PitchRoster.Count - 1
        For t = 1 To t1
            If glGame(glData.RTSGame).glTeam(sT).PitchRoster(t).id = Val(glRLUDB(RLUX).StartP) Then
                glGame(glData.RTSGame).Starters.Pitcher(sT) = t
                Exit For
            End If
        Next
        ' Field codes are copied exactly as stored, including 1 for the pitcher's slot and 10 for
        ' the designated hitter.
        For t = 1 To 9
            glGame(glData.RTSGame).Starters.Field(t, sT) = glRLUDB(RLUX).Field(t)
        Next
        If glGame(glData.RTSGame).Starters.Pitcher(sT) = 0 Then Exit Function


        g = True

        fRealLineUps = g

    End Function
#End Region

#Region "Normal AI Lineups"
    ''' <summary>
    ''' mField(pos) holds the batting-roster index chosen for position pos (2 to 9, and 10 for the
    ''' designated hitter), with 0 meaning open; fNotSelected, fRemove and fDoubled all read it.
    ''' mTot(pos) is the team's total ScaleFG at each position, scaled to the season length.
    ''' mGAV(player) counts the player's remaining unarchived games without injury. mRemovedPos
    ''' records which position fRemove last emptied.
    ''' </summary>
    Dim mField() As Integer, mTot() As Integer, mGAV() As Integer, mRemovedPos As Integer

    ''' <summary>
    ''' Holds, per position, the roster index of the player with the most LineupG games there; it is
    ''' filled by PutTopPlayersRAFT.
    ''' </summary>
    Dim mTopRaft() As Integer
    ''' <summary>
    ''' Entry point for a generated lineup. When sReal is True, a matching lineup from the team's
    ''' .rlu file is tried first, and the generated order is used only when none matches.
    ''' </summary>
    Public Sub SetAILineups(sT As Integer, SPS As Integer, sReal As Boolean)
        ' ReDim zeroes every position. FindPlayer skips any position that is already filled, so
        ' without this reset the previous game's fielders would carry over.
        ReDim mField(10)
        ' Positions must be chosen before the batting order, because both fLoadLU and AILineup
        ' find their players through mField.
        FindFielders_V2(sT)
        Dim t As Integer
        Dim f As Boolean
        For t = 2 To 9 + glGA(glData.RTSGame).Team(sT).DH
            If mField(t) = 0 Then f = True
        Next
        If sReal = True Then
            If fLoadLU(sT, SPS) = False Then AILineup(sT, SPS)
        Else
            AILineup(sT, SPS)
        End If

        ' This runs after the lineup is written, so a duplicate cleared here changes mField but
        ' not the Starters slots already set.
        If fDoubled() = True Then f = True


    End Sub

    ''' <summary>
    ''' Orders the chosen fielders (mField) into batting slots 1 to 9, skipping slot SPS. First, a
    ''' regular who held a slot in more than half the team's games may claim it by chance. Then
    ''' slots 1-2, 3-5 and 6-9 each take the highest-scoring remaining fielder. Any slot still empty
    ''' is filled from the leftover fielders, sorted by their average batting slot. Every score
    ''' reads Stats.Lineup(slot, CL), the player's count for that slot in column CL.
    ''' </summary>
    Public Sub AILineup(sT As Integer, SPS As Integer)
        ' When the RAFT usage option is on, the randomised variant does the whole job and this
        ' routine stops.
        If glSeasonOptions.RAFTUsage = True Then
            AILineupRAFT(sT, SPS)
            Exit Sub
        End If

        Dim t As Integer
        Dim t1 As Integer
        Dim Field(10) As Integer
        Dim Used(9) As Integer, t2 As Integer, Tot As Integer, AVG As Integer, Part As Integer
        ' UsedPos(pos) marks a position whose fielder already has a slot, so each fielder is
        ' placed once. Used(slot) holds the roster index placed in that slot. Each UsedBatPerfDB
        ' row holds a leftover fielder's roster index in column 0 and his average slot in column
        ' 1.
        Dim UsedPos(10) As Integer
        Dim UsedBatPerfDB(9, 1) As Single

        ' CL is the opposing starter's Throws value and selects the Stats.Lineup column. It is
        ' read once and reused by every phase.
        Dim CL As Integer = 0L
        CL = glGame(glData.RTSGame).glTeam(1 - sT).PitchRoster(glGame(glData.RTSGame).Starters.Pitcher(1 - sT)).Throws

        For t = 1 To 9
            Used(t) = 0 : UsedPos(t) = 0
        Next

        ' Phase one. For each slot, any fielder whose season-scaled count for that slot exceeds
        ' half the team's games played gets a random chance to claim it. Example: with 100 games
        ' played the cut is 50, so a player scaled to 81 passes, and he keeps the slot when
        ' fRand(162) does not exceed 81.
        For t1 = 1 To 5
            If t1 <> SPS Then
                For q = 2 To 9 + glGA(glData.RTSGame).Team(sT).DH
                    If UsedPos(q) = 0 Then
                        t = mField(q)
                        ' Tot is the season length used both for scaling and for the random draw.
                        ' It is reset to 162 for every fielder and lowered to 60 only for a player
                        ' whose Year is 2020.
                        Tot = 162
                        With glBattersDB(glGame(glData.RTSGame).glTeam(sT).BatRoster(t).MainID)
                            AVG = .Stats.Lineup(t1, CL)
                            ' Row 0 serves as the total that scales the count to a full season.
                            ' Example: 40 in slot 1 with a row-0 value of 120 scales to 40 * 162 /
                            ' 120 = 54.
                            If .Stats.Lineup(0, CL) > 0 Then
                                If .Year = 2020 Then
                                    AVG = AVG * (60 / .Stats.Lineup(0, CL))
                                    Tot = 60
                                Else
                                    AVG = AVG * (162 / .Stats.Lineup(0, CL))
                                End If
                            End If
                            Dim GP As Integer = glTeamsDB(glGA(glData.RTSGame).Team(sT).ID).W + glTeamsDB(glGA(glData.RTSGame).Team(sT).ID).L
                            ' A W + L total above 170 is replaced by 162 before it is halved.
                            If GP > 170 Then GP = 162
                            ' Players with SeasonCode "RAFT" never claim a slot in this phase.
                            If AVG > GP / 2 And .SeasonCode <> "RAFT" Then
                                ' Visual Basic evaluates the comparisons left to right, so this
                                ' reads (fRand(Tot) > AVG) = False. The claim therefore succeeds
                                ' when the random value is at most AVG.
                                If fRand(Tot) > AVG = False Then
                                    ' Only the first fielder to win keeps the slot. Later winners
                                    ' for the same slot are ignored and stay free for other slots.
                                    If Used(t1) = 0 Then
                                        Used(t1) = t
                                        If UsedPos(q) = 1 Then UsedPos(q) = 1
                                        UsedPos(q) = 1
                                    End If
                                End If
                            End If
                        End With
                    End If
                Next
            End If
        Next
        ' Phase two, slots 1 and 2. Each fielder scores his count for that slot plus a third of
        ' his count for the other top slot (3 - t1), scaled to a season, and the highest score
        ' takes the slot. Example for slot 1: 60 in slot 1 and 30 in slot 2 give 60 + 10 = 70
        ' before scaling. The comparison is strict, so a tie keeps the fielder at the earlier
        ' position.
        For t1 = 1 To 2
            If Used(t1) = 0 And t1 <> SPS Then
                Part = 0 : t2 = 0 : Tot = 0
                For q = 2 To 9 + glGA(glData.RTSGame).Team(sT).DH
                    If UsedPos(q) = 0 Then
                        t = mField(q)
                        With glBattersDB(glGame(glData.RTSGame).glTeam(sT).BatRoster(t).MainID)
                            AVG = CInt(.Stats.Lineup(t1, CL) + (.Stats.Lineup(3 - t1, CL) / 3))
                            If .Stats.Lineup(0, CL) > 0 Then
                                If .Year = 2020 Then
                                    AVG = AVG * (60 / .Stats.Lineup(0, CL))
                                Else
                                    AVG = AVG * (162 / .Stats.Lineup(0, CL))
                                End If
                            End If
                            If AVG > Part And UsedPos(q) = 0 Then Part = AVG : t2 = t : Tot = q
                        End With
                    End If
                Next
                ' Tot carries the winning position here, not a total. A value of 0 means no
                ' fielder scored above zero, and the slot is left for the fallback.
                If Tot > 0 Then
                    Used(t1) = t2
                    UsedPos(Tot) = 1
                End If
            End If
        Next
        ' Phase three, slots 3 to 5. An ordinary player scores the target slot in full plus a
        ' third of each of the other two middle slots; for slot 4, counts of 30, 45 and 12 give 10
        ' + 45 + 4 = 59. A RAFT player instead scores the running sum from slot 3 up to the target
        ' slot.
        For t1 = 3 To 5
            If Used(t1) = 0 And t1 <> SPS Then
                Part = 0 : t2 = 0 : Tot = 0
                For q = 2 To 9 + glGA(glData.RTSGame).Team(sT).DH
                    If UsedPos(q) = 0 Then
                        t = mField(q)
                        With glBattersDB(glGame(glData.RTSGame).glTeam(sT).BatRoster(t).MainID)
                            If .SeasonCode = "RAFT" Then
                                Select Case t1
                                    Case 3 : AVG = .Stats.Lineup(3, CL)
                                    Case 4 : AVG = .Stats.Lineup(3, CL) : AVG = AVG + .Stats.Lineup(4, CL)
                                    Case 5 : AVG = .Stats.Lineup(3, CL) : AVG = AVG + .Stats.Lineup(4, CL) : AVG = AVG + .Stats.Lineup(5, CL)
                                End Select
                            Else
                                Select Case t1
                                    Case 3 : AVG = .Stats.Lineup(3, CL) : AVG = CInt(AVG + .Stats.Lineup(4, CL) / 3) : AVG = CInt(AVG + .Stats.Lineup(5, CL) / 3)
                                    Case 4 : AVG = CInt(.Stats.Lineup(3, CL) / 3) : AVG = AVG + .Stats.Lineup(4, CL) : AVG = CInt(AVG + .Stats.Lineup(5, CL) / 3)
                                    Case 5 : AVG = CInt(.Stats.Lineup(3, CL) / 3) : AVG = CInt(AVG + .Stats.Lineup(4, CL) / 3) : AVG = AVG + .Stats.Lineup(5, CL)
                                End Select
                            End If
                            If .Stats.Lineup(0, CL) > 0 Then
                                If .Year = 2020 Then
                                    AVG = AVG * (60 / .Stats.Lineup(0, CL))
                                Else
                                    AVG = AVG * (162 / .Stats.Lineup(0, CL))
                                End If
                            End If
                            If AVG > Part Then Part = AVG : t2 = t : Tot = q

                        End With
                    End If
                Next
                If Tot > 0 Then
                    Used(t1) = t2
                    UsedPos(Tot) = 1
                End If
            End If
        Next
        ' Phase four, slots 6 to 9. The score starts from the sum of slots 1 to 5, then adds the
        ' target slot in full and a third of each other bottom slot. A fielder with many
        ' top-of-order counts therefore still outranks one with few counts anywhere.
        For t1 = 6 To 9
            If Used(t1) = 0 And t1 <> SPS Then
                Part = 0 : t2 = 0 : Tot = 0
                For q = 2 To 9 + glGA(glData.RTSGame).Team(sT).DH
                    If UsedPos(q) = 0 Then
                        t = mField(q)
                        With glBattersDB(glGame(glData.RTSGame).glTeam(sT).BatRoster(t).MainID)
                            AVG = .Stats.Lineup(1, CL) : AVG = AVG + .Stats.Lineup(2, CL) : AVG = AVG + .Stats.Lineup(3, CL) : AVG = AVG + .Stats.Lineup(4, CL) : AVG = AVG + .Stats.Lineup(5, CL)
                            Select Case t1
                                Case 6 : AVG = AVG + .Stats.Lineup(6, CL) : AVG = CInt(AVG + .Stats.Lineup(7, CL) / 3) : AVG = CInt(AVG + .Stats.Lineup(8, CL) / 3) : AVG = CInt(AVG + .Stats.Lineup(9, CL) / 3)
                                Case 7 : AVG = CInt(AVG + .Stats.Lineup(6, CL) / 3) : AVG = AVG + .Stats.Lineup(7, CL) : AVG = CInt(AVG + .Stats.Lineup(8, CL) / 3) : AVG = CInt(AVG + .Stats.Lineup(9, CL) / 3)
                                Case 8 : AVG = CInt(AVG + .Stats.Lineup(6, CL) / 3) : AVG = CInt(AVG + .Stats.Lineup(7, CL) / 3) : AVG = AVG + .Stats.Lineup(8, CL) : AVG = CInt(AVG + .Stats.Lineup(9, CL) / 3)
                                Case 9 : AVG = CInt(AVG + .Stats.Lineup(6, CL) / 3) : AVG = CInt(AVG + .Stats.Lineup(7, CL) / 3) : AVG = CInt(AVG + .Stats.Lineup(8, CL) / 3) : AVG = AVG + .Stats.Lineup(9, CL)
                            End Select
                            If .Stats.Lineup(0, CL) > 0 Then
                                If .Year = 2020 Then
                                    AVG = AVG * (60 / .Stats.Lineup(0, CL))
                                Else
                                    AVG = AVG * (162 / .Stats.Lineup(0, CL))
                                End If
                            End If
                            If AVG > Part Then Part = AVG : t2 = t : Tot = q
                        End With
                    End If
                Next
                If Tot > 0 Then
                    Used(t1) = t2
                    UsedPos(Tot) = 1
                End If
            End If
        Next
        ' Any non-SPS slot still at 0 after the phases means some fielder had no positive score.
        ' Those leftover fielders are then placed by their typical slot.
        Dim NotEmpty As Boolean = True
        For t1 = 1 To 9
            If Used(t1) = 0 And t1 <> SPS Then NotEmpty = False
        Next
        Dim t4 As Integer
        If NotEmpty = False Then
            ' For each unplaced fielder, the weighted mean slot is sum(slot * count) / sum(count).
            ' For example, 10 counts in slot 7 and 30 in slot 8 give (70 + 240) / 40 = 7.75. A
            ' fielder with no counts keeps 0 and so sorts first.
            For q = 2 To 9 + glGA(glData.RTSGame).Team(sT).DH
                If UsedPos(q) = 0 Then
                    t4 = t4 + 1
                    t = mField(q)
                    With glBattersDB(glGame(glData.RTSGame).glTeam(sT).BatRoster(t).MainID)
                        Part = 0

                        UsedBatPerfDB(t4, 0) = t

                        For t1 = 1 To 9
                            AVG = .Stats.Lineup(t1, CL)
                            UsedBatPerfDB(t4, 1) = UsedBatPerfDB(t4, 1) + (AVG * t1)
                            Part = Part + AVG

                        Next
                        If Part > 0 Then UsedBatPerfDB(t4, 1) = UsedBatPerfDB(t4, 1) / Part

                    End With
                End If
            Next
        End If
        Dim NotDone As Boolean

        ' Bubble sort, ascending on the mean slot and carrying the roster index along, repeated
        ' until a pass makes no swap. With one leftover or none, the inner loop does nothing.
        Do
            NotDone = True
            For t1 = 1 To t4 - 1
                NotEmpty = False
                If UsedBatPerfDB(t1, 1) > UsedBatPerfDB(t1 + 1, 1) Then

                    AVG = UsedBatPerfDB(t1, 1) : UsedBatPerfDB(t1, 1) = UsedBatPerfDB(t1 + 1, 1) : UsedBatPerfDB(t1 + 1, 1) = AVG
                    AVG = UsedBatPerfDB(t1, 0) : UsedBatPerfDB(t1, 0) = UsedBatPerfDB(t1 + 1, 0) : UsedBatPerfDB(t1 + 1, 0) = AVG

                    NotDone = False
                End If
            Next
        Loop Until NotDone = True
        ' Empty slots are filled from top to bottom out of the sorted list, so the leftover with
        ' the lowest mean slot bats earliest.
        Dim t5 As Integer = 0
        For t1 = 1 To 9
            If Used(t1) = 0 And t1 <> SPS Then
                t5 = t5 + 1
                Used(t1) = UsedBatPerfDB(t5, 0)
            End If
        Next
        ' The SPS slot is not written here, which leaves whatever the caller placed there for the
        ' pitcher.
        For t1 = 1 To 9
            If t1 <> SPS Then glGame(glData.RTSGame).Starters.Lineup(t1, sT) = Used(t1)
            If glGame(glData.RTSGame).Starters.Lineup(t1, sT) = 0 Then glGame(glData.RTSGame).Starters.Lineup(t1, sT) = 0
        Next
        ' Each slot's field code is the position whose mField entry holds that slot's player. A
        ' slot whose player is not found in mField keeps its previous field code.
        For t1 = 1 To 9
            For q = 2 To 9 + glGA(glData.RTSGame).Team(sT).DH
                If Used(t1) = mField(q) Then glGame(glData.RTSGame).Starters.Field(t1, sT) = q : Exit For
            Next
        Next

    End Sub

    ''' <summary>
    ''' Variant of AILineup used when RAFT usage is on. It has no regulars phase. Slots 1 and 2 are
    ''' drawn at random, with chances proportional to each fielder's score. Slots 3 to 9 take the
    ''' best score after it is multiplied by Stats.Real_S(25). The fallback ordering and the final
    ''' writes to Starters match AILineup.
    ''' </summary>
    Public Sub AILineupRAFT(sT As Integer, SPS As Integer)
        Dim t As Integer
        Dim t1 As Integer
        Dim Field(10) As Integer
        Dim Used(9) As Integer, t2 As Integer, Tot As Integer, AVG As Integer, Part As Integer
        Dim UsedPos(10) As Integer
        Dim UsedBatPerfDB(9, 1) As Single

        Dim CL As Integer = 0L
        CL = glGame(glData.RTSGame).glTeam(1 - sT).PitchRoster(glGame(glData.RTSGame).Starters.Pitcher(1 - sT)).Throws

        Dim Perf() As Integer

        Dim TotPerf As Integer = 0


        For t1 = 1 To 9
            Used(t1) = 0 : UsedPos(t1) = 0
        Next


        ' Slots 1 and 2 use the same score as in AILineup, but here the scores form a roulette
        ' wheel. Example: remaining fielders scoring 30, 50 and 20 give running totals of 30, 80
        ' and 100, so a draw of 65 lands on the second.
        For t1 = 1 To 2
            If Used(t1) = 0 And t1 <> SPS Then
                Part = 0 : t2 = 0 : Tot = 0
                TotPerf = 0
                ' Perf is re-dimensioned for every slot, so scores from the previous slot do not
                ' leak into this draw. Positions already used keep 0 and are skipped by the
                ' Perf(q) > 0 test.
                ReDim Perf(9 + glGA(glData.RTSGame).Team(sT).DH)
                For q = 2 To 9 + glGA(glData.RTSGame).Team(sT).DH
                    If UsedPos(q) = 0 Then
                        t = mField(q)
                        With glBattersDB(glGame(glData.RTSGame).glTeam(sT).BatRoster(t).MainID)
                            AVG = CInt(.Stats.Lineup(t1, CL) + (.Stats.Lineup(3 - t1, CL) / 3))
                            If .Stats.Lineup(0, CL) > 0 Then
                                If .Year = 2020 Then
                                    AVG = AVG * (60 / .Stats.Lineup(0, CL))
                                Else
                                    AVG = AVG * (162 / .Stats.Lineup(0, CL))
                                End If
                            End If
                            Perf(q) = AVG : TotPerf = TotPerf + AVG
                        End With
                    End If
                Next
                ' When every score is 0 no draw is made, and the slot is left for the fallback.
                If TotPerf > 0 Then
                    Dim R As Integer = fRand(TotPerf)
                    TotPerf = 0
                    For q = 2 To 9 + glGA(glData.RTSGame).Team(sT).DH
                        If Perf(q) > 0 Then
                            TotPerf = TotPerf + Perf(q)
                            If R <= TotPerf Then
                                Used(t1) = mField(q)
                                UsedPos(q) = 1
                                Exit For
                            End If
                        End If
                    Next
                Else
                    TotPerf = TotPerf
                End If
            End If
        Next


        ' Slots 3 to 5 use the running sum from slot 3 up to the target slot for every player,
        ' multiplied by Real_S(25) before season scaling. The highest product wins, and ties keep
        ' the earlier position.
        For t1 = 3 To 5
            If Used(t1) = 0 And t1 <> SPS Then
                Part = 0 : t2 = 0 : Tot = 0
                TotPerf = 0
                ReDim Perf(9 + glGA(glData.RTSGame).Team(sT).DH)
                For q = 2 To 9 + glGA(glData.RTSGame).Team(sT).DH
                    If UsedPos(q) = 0 Then
                        t = mField(q)
                        With glBattersDB(glGame(glData.RTSGame).glTeam(sT).BatRoster(t).MainID)
                            Select Case t1
                                Case 3 : AVG = .Stats.Lineup(3, CL)
                                Case 4 : AVG = .Stats.Lineup(3, CL) : AVG = AVG + .Stats.Lineup(4, CL)
                                Case 5 : AVG = .Stats.Lineup(3, CL) : AVG = AVG + .Stats.Lineup(4, CL) : AVG = AVG + .Stats.Lineup(5, CL)
                            End Select

                            If AVG > 0 Then AVG = AVG * .Stats.Real_S(25)


                            If .Stats.Lineup(0, CL) > 0 Then
                                If .Year = 2020 Then
                                    AVG = AVG * (60 / .Stats.Lineup(0, CL))
                                Else
                                    AVG = AVG * (162 / .Stats.Lineup(0, CL))
                                End If
                            End If

                            If AVG > Part And UsedPos(q) = 0 Then Part = AVG : t2 = t : Tot = q


                        End With
                    End If
                Next
                If Tot > 0 Then
                    Used(t1) = t2
                    UsedPos(Tot) = 1
                End If
            End If
        Next
        ' Slots 6 to 9 score the sum of all nine slot counts, so the target slot carries no extra
        ' weight. The season-scaled total times Real_S(25) decides, and earlier positions win
        ' ties.
        For t1 = 6 To 9
            If Used(t1) = 0 And t1 <> SPS Then
                Part = 0 : t2 = 0 : Tot = 0
                TotPerf = 0
                ReDim Perf(9 + glGA(glData.RTSGame).Team(sT).DH)
                For q = 2 To 9 + glGA(glData.RTSGame).Team(sT).DH
                    If UsedPos(q) = 0 Then
                        t = mField(q)
                        With glBattersDB(glGame(glData.RTSGame).glTeam(sT).BatRoster(t).MainID)
                            AVG = .Stats.Lineup(1, CL) : AVG = AVG + .Stats.Lineup(2, CL) : AVG = AVG + .Stats.Lineup(3, CL) : AVG = AVG + .Stats.Lineup(4, CL) : AVG = AVG + .Stats.Lineup(5, CL)
                            AVG = AVG + .Stats.Lineup(6, CL) : AVG = AVG + .Stats.Lineup(7, CL) : AVG = AVG + .Stats.Lineup(8, CL) : AVG = AVG + .Stats.Lineup(9, CL)

                            If .Stats.Lineup(0, CL) > 0 Then
                                If .Year = 2020 Then
                                    AVG = AVG * (60 / .Stats.Lineup(0, CL))
                                Else
                                    AVG = AVG * (162 / .Stats.Lineup(0, CL))
                                End If
                            End If

                            If AVG > 0 Then AVG = AVG * .Stats.Real_S(25)
                            If AVG > Part And UsedPos(q) = 0 Then Part = AVG : t2 = t : Tot = q

                        End With
                    End If
                Next
                If Tot > 0 Then
                    Used(t1) = t2
                    UsedPos(Tot) = 1
                Else
                    Tot = Tot
                End If
            End If
        Next
        Dim NotEmpty As Boolean = True
        For t1 = 1 To 9
            ' Each slot left empty here is also written to the debug output together with the team
            ' name.
            If Used(t1) = 0 And t1 <> SPS Then NotEmpty = False : Debug.Print(glTeamsDB(glGA(glData.RTSGame).Team(sT).ID).Name & " No LU " & t1)
        Next
        Dim t4 As Integer
        If NotEmpty = False Then
            For q = 2 To 9 + glGA(glData.RTSGame).Team(sT).DH
                If UsedPos(q) = 0 Then
                    t4 = t4 + 1
                    t = mField(q)
                    With glBattersDB(glGame(glData.RTSGame).glTeam(sT).BatRoster(t).MainID)
                        Part = 0

                        UsedBatPerfDB(t4, 0) = t

                        For t1 = 1 To 9
                            AVG = .Stats.Lineup(t1, CL)
                            UsedBatPerfDB(t4, 1) = UsedBatPerfDB(t4, 1) + (AVG * t1)
                            Part = Part + AVG

                        Next
                        If Part > 0 Then UsedBatPerfDB(t4, 1) = UsedBatPerfDB(t4, 1) / Part

                    End With
                End If
            Next
        End If
        Dim NotDone As Boolean

        Do
            NotDone = True
            For t1 = 1 To t4 - 1
                NotEmpty = False
                If UsedBatPerfDB(t1, 1) > UsedBatPerfDB(t1 + 1, 1) Then

                    AVG = UsedBatPerfDB(t1, 1) : UsedBatPerfDB(t1, 1) = UsedBatPerfDB(t1 + 1, 1) : UsedBatPerfDB(t1 + 1, 1) = AVG
                    AVG = UsedBatPerfDB(t1, 0) : UsedBatPerfDB(t1, 0) = UsedBatPerfDB(t1 + 1, 0) : UsedBatPerfDB(t1 + 1, 0) = AVG

                    NotDone = False
                End If
            Next
        Loop Until NotDone = True
        Dim t5 As Integer = 0
        For t1 = 1 To 9
            If Used(t1) = 0 And t1 <> SPS Then
                t5 = t5 + 1
                Used(t1) = UsedBatPerfDB(t5, 0)
            End If
        Next
        For t1 = 1 To 9
            If t1 <> SPS Then glGame(glData.RTSGame).Starters.Lineup(t1, sT) = Used(t1)
            If glGame(glData.RTSGame).Starters.Lineup(t1, sT) = 0 Then glGame(glData.RTSGame).Starters.Lineup(t1, sT) = 0
        Next
        For t1 = 1 To 9
            For q = 2 To 9 + glGA(glData.RTSGame).Team(sT).DH
                If Used(t1) = mField(q) Then glGame(glData.RTSGame).Starters.Field(t1, sT) = q : Exit For
            Next
        Next

    End Sub

    ''' <summary>
    ''' Returns True when, among the first 8 + DH slots of side sT, any two hold the same roster
    ''' index or any slot is 0. Example: with DH = 0, only slots 1 to 8 are compared.
    ''' </summary>
    Public Function fDoubledLU(ByVal sT As Integer) As Boolean
        Dim f As Boolean = False
        Dim t1 As Integer
        For t1 = 1 To 8 + glGA(glData.RTSGame).Team(sT).DH
            For t2 = 1 To 8 + glGA(glData.RTSGame).Team(sT).DH
                If t1 <> t2 Then
                    If glGame(glData.RTSGame).Starters.Lineup(t1, sT) = glGame(glData.RTSGame).Starters.Lineup(t2, sT) Then fDoubledLU = True : Exit Function
                    If glGame(glData.RTSGame).Starters.Lineup(t1, sT) = 0 Then fDoubledLU = True : Exit Function
                End If
            Next
        Next
        fDoubledLU = f
    End Function

    ''' <summary>
    ''' Scans positions 2 to 9 + DH for a roster index placed at two positions. On the first one
    ''' found, it clears the lower-numbered of the two and returns True, so one call removes one
    ''' duplicate and callers loop until it returns False. The range uses side 1's DH flag,
    ''' whichever side is being built.
    ''' </summary>
    Public Function fDoubled() As Boolean
        Dim f As Boolean = False
        Dim t1 As Integer
        For t1 = 2 To 9 + glGA(glData.RTSGame).Team(1).DH
            For t2 = 2 To 9 + glGA(glData.RTSGame).Team(1).DH
                If t1 <> t2 Then
                    If mField(t1) = mField(t2) And mField(t1) > 0 Then mField(t1) = 0 : fDoubled = True : Exit Function
                End If
            Next
        Next
        fDoubled = f
    End Function


    ''' <summary>
    ''' Looks for the line in the team's .rlu file whose set of players equals the current fielders.
    ''' If one is found, that line's batting order is copied into Starters, skipping slot SPS. Lines
    ''' are matched by a key built from the fielders' UIDS strings, each padded or cut to 9
    ''' characters and listed in ascending string order, so a line matches only if it lists its
    ''' players the same way. Returns False when the file is missing or no line matches.
    ''' </summary>
    Public Function fLoadLU(ByVal sT As Integer, ByVal SPS As Integer) As Boolean
        Dim t4, t5, t6, t As Integer
        Dim File As String
        Dim s As String, Holder(10) As String
        Dim PItch As Boolean = False
        Dim tmp As String = ""

        fLoadLU = False
        File = glUserPath & "seasons\" & glYear & "\reallu\"
        File = File & Format(glGame(glData.RTSGame).glTeam(sT).Year, "") & "_" & Trim(glGame(glData.RTSGame).glTeam(sT).Name) & ".rlu"

        If System.IO.File.Exists(File) = False Then Exit Function

        ' Holder(1) to Holder(10) take the UIDS of whoever sits at mField(1) to mField(10); open
        ' positions stay as empty strings.
        For t = 1 To 10
            Holder(t) = ""
            If mField(t) > 0 Then Holder(t) = Trim(glGame(glData.RTSGame).glTeam(sT).BatRoster(mField(t)).UIDS)
        Next

        ' Bubble sort into ascending string order. Empty strings sort first and are dropped when
        ' the key is built, so the key does not depend on which position a player holds.
        Do
            t4 = True
            For t = 1 To 9
                If Holder(t) > Holder(t + 1) Then
                    tmp = Holder(t) : Holder(t) = Holder(t + 1) : Holder(t + 1) = tmp : t4 = False
                End If
            Next
        Loop Until t4 = True
        tmp = ""
        ' Example: the UIDS "abc" becomes "abc" followed by six spaces, so a nine-player key is 81
        ' characters long.
        For t = 1 To 10
            If Trim(Holder(t)) <> "" Then tmp = tmp & Left(Trim(Holder(t)) & "         ", 9)
        Next

        Dim FS As New IO.FileStream(File, IO.FileMode.OpenOrCreate, IO.FileAccess.Read)
        Dim SR As New IO.StreamReader(FS)
        Dim Data As String
        Dim Play As Boolean = False
        Dim x As Integer
        Dim Locate As Integer

        ' A 90-character line holds nine 9-character players and nine order digits. Any other line
        ' is read as the 80-character form, with eight players and eight digits. The loop stops at
        ' the first matching line.
        Do
            Data = SR.ReadLine
            If Len(Data) = 90 Then
                If Left(LTrim(Data), Len(Data) - 9) = tmp Then Play = True
            Else
                If Left(LTrim(Data), Len(Data) - 8) = tmp Then Play = True
            End If
        Loop Until SR.EndOfStream = True Or Play = True
        SR.Close()
        FS.Close()

        If Play = False Then Exit Function


        ' Len0 is the number of trailing order digits. A matched line of any other length leaves
        ' it at 0, and then no player is placed.
        Dim SF As Integer = 0
        Dim Len0 As Integer
        Select Case Len(Data)
            Case 90 : Len0 = 9
            Case 80 : Len0 = 8
        End Select
        Dim TestField As String = Right(Data, Len0)


        For t = 1 To 9
            Holder(t) = ""
        Next

        ' Digit t in the trailing field is the batting rank of the t-th player in the line.
        ' Example: if the third digit is 1, the third 9-character name becomes Holder(1), the
        ' leadoff hitter.
        For t = 1 To Len0
            If Val(Mid(TestField, t, 1)) > 0 Then
                Holder(Val(Mid(TestField, t, 1))) = Trim(Mid(Data, 1 + ((t - 1) * 9), 9))
            End If
        Next
        ' Without a designated hitter, the DH position is cleared so that its player cannot be
        ' matched into the order.
        If glGA(glData.RTSGame).Team(sT).DH = 0 Then mField(10) = 0

        ' Ranks are walked in order, and each player found takes the next free slot, stepping over
        ' SPS. Example: with SPS = 3, ranks 1 and 2 go to slots 1 and 2, and rank 3 goes to slot
        ' 4.
        For t = 1 To 9
            If Holder(t) <> "" Then
                For t1 = 1 To 10
                    If mField(t1) > 0 Then

                        If Trim(glGame(glData.RTSGame).glTeam(sT).BatRoster(mField(t1)).UIDS) = Holder(t) Then
                            SF = SF + 1
                            If SF = SPS Then SF = SF + 1
                            glGame(glData.RTSGame).Starters.Lineup(SF, sT) = mField(t1)
                            Exit For
                        End If
                    End If
                Next

            End If
        Next

        ' Field codes come from the position each placed player holds in mField. The function
        ' reports True even when some ranks found no fielder.
        For t = 1 To 9
            For t1 = 2 To 9 + glGA(glData.RTSGame).Team(sT).DH
                If glGame(glData.RTSGame).Starters.Lineup(t, sT) = mField(t1) Then
                    glGame(glData.RTSGame).Starters.Field(t, sT) = t1
                    Exit For
                End If
            Next
        Next
        fLoadLU = True
    End Function

    ''' <summary>
    ''' Fills mField for side sT. It first derives the per-position season totals (mTot) and each
    ''' roster player's remaining healthy games (mGAV). Unless forced usage is on, PutOnly,
    ''' PutAsNeeded and Put80Starts then lock in the clear choices. Next it calls FindPlayer for
    ''' each position in a fixed order. Finally it repeats a repair pass until every position holds
    ''' a player and no player is doubled, or until glData.Abort is set.
    ''' </summary>
    Public Sub FindFielders_V2(sT As Integer)
        Dim BR As Integer = glGame(glData.RTSGame).glTeam(sT).BatRoster.Count - 1
        If glTeamsDB(glGA(glData.RTSGame).Team(sT).ID).Name = "Atlanta" Then BR = BR
        ReDim mTot(10)
        Dim CL As Integer = glGame(glData.RTSGame).glTeam(1 - sT).PitchRoster(glGame(glData.RTSGame).Starters.Pitcher(1 - sT)).Throws
        Dim f As Boolean
        Dim t, t1, t4 As Integer
        Dim Tot As Single
        ' GamesUsed is the target season length. When the option is 0 outside playoffs and
        ' exhibitions, the team's Games(0) entry is used instead.
        Dim GamesUsed As Integer = glSeasonOptions.Usage_Games
        If GamesUsed = 0 And glMiscDB.Playoff = False And glSeasonOptions.Exhibition = False Then GamesUsed = glTeamGamesDB(glGA(glData.RTSGame).Team(sT).ID).Games(0)

        Dim t7 As Integer

        ' Every batter whose Team matches the side's team id contributes, not only those on the
        ' game roster. Tot becomes their average Games, and each mTot(pos) is rescaled from that
        ' average to GamesUsed. Example: an average of 100 games, a ScaleFG sum of 170 at a
        ' position and GamesUsed of 162 give 170 / 100 * 162, stored as 275.
        For t = 1 To glBattersDB.Count - 1
            If glBattersDB(t).Team = glGA(glData.RTSGame).Team(sT).ID Then
                Tot = Tot + glBattersDB(t).Games : t7 = t7 + 1
                For t1 = 2 To 10
                    mTot(t1) = mTot(t1) + glBattersDB(t).Profile.ScaleFG(t1)
                Next

            End If
        Next
        If t7 > 0 Then Tot = Tot / t7
        For t1 = 2 To 10
            If Tot <> GamesUsed Then Tot = Tot

            If Tot > 0 Then
                mTot(t1) = (mTot(t1) / Tot) * GamesUsed
            End If
        Next

        ReDim mGAV(BR)
        ' For each roster player, mGAV counts the team's listed games that are not yet archived
        ' and for which the player's INJ(game, 0) is below 1. The list runs from Games(1) onward,
        ' stops at the first 0 and covers at most 200 entries.
        For t = 1 To BR
            For t4 = 1 To 200
                If glTeamGamesDB(glGA(glData.RTSGame).Team(sT).ID).Games(t4) > 0 Then
                    If glScheduleDB(glTeamGamesDB(glGA(glData.RTSGame).Team(sT).ID).Games(t4)).Archived = False Then
                        If glBattersDB(glGame(glData.RTSGame).glTeam(sT).BatRoster(t).ID).Profile.INJ(t4, 0) < 1 Then
                            mGAV(t) = mGAV(t) + 1
                        End If
                    End If
                Else
                    Exit For
                End If
            Next
        Next

        ' The pre-placement passes run only when usage is not forced. Under forced usage,
        ' FindPlayer makes its own deterministic pick on each first call.
        If glSeasonOptions.Usage_Force = False Then

            PutOnly(sT)

            ' PutAsNeeded runs only when Usage_Games exceeds 100. Put80Starts runs after it and
            ' fills only positions that are still open.
            If glSeasonOptions.Usage_Games > 100 Then PutAsNeeded(sT)
            Put80Starts(sT)

        End If


        ' The order matters: each call takes a player out of the pool for later calls
        ' (fNotSelected), so earlier positions get first choice.
        FindPlayer(2, sT, False, True)
        If glGA(glData.RTSGame).Team(sT).DH = 1 Then FindPlayer(10, sT, False, True)
        FindPlayer(6, sT, False, True)
        FindPlayer(8, sT, False, True)
        FindPlayer(4, sT, False, True)
        FindPlayer(5, sT, False, True)
        FindPlayer(3, sT, False, True)
        FindPlayer(7, sT, False, True)
        FindPlayer(9, sT, False, True)

        ' If the DH is still open after the first pass, the alternate DH picker is tried once
        ' before the repair loop.
        If glGA(glData.RTSGame).Team(sT).DH = 1 Then If mField(10) = 0 Then FindAltDH(10, sT, False)

        ' Repair loop. An open position calls FindPlayer with sPicked True, which may take a
        ' player who is already placed; fRemove then empties that player's old position, which is
        ' refilled at once. The loop repeats until a full pass finds nothing open and fDoubled
        ' finds no duplicate, or until an abort is flagged.
        Do
            f = True
            For t = 2 To 9 + glGA(glData.RTSGame).Team(sT).DH
                If mField(t) = 0 Then
                    f = False : mRemovedPos = 0

                    FindPlayer(t, sT, True, False)

                    If mRemovedPos > 0 Then

                        If mRemovedPos = 10 Then FindAltDH(10, sT, False) Else FindPlayer(mRemovedPos, sT, False, False)


                    End If
                End If
            Next
            If fDoubled() = True Then f = False
        Loop Until f = True Or glData.Abort = True

    End Sub


    ''' <summary>
    ''' RAFT form of FindFielders_V2. It builds the same totals and availability counts but runs no
    ''' pre-placement passes, and it uses FindPlayerRAFT for each position. In the repair loop, an
    ''' open DH is refilled through FindAltDH rather than FindPlayerRAFT.
    ''' </summary>
    Public Sub FindFielders_V2RAFT(sT As Integer)

        If glTeamsDB(glGA(glData.RTSGame).Team(sT).ID).Name = "New York (A)" Then sT = sT

        Dim BR As Integer = glGame(glData.RTSGame).glTeam(sT).BatRoster.Count - 1

        If glTeamsDB(glGA(glData.RTSGame).Team(sT).ID).Name = "Atlanta" Then BR = BR

        ReDim mTot(10)
        Dim CL As Integer = glGame(glData.RTSGame).glTeam(1 - sT).PitchRoster(glGame(glData.RTSGame).Starters.Pitcher(1 - sT)).Throws
        Dim f As Boolean
        Dim t, t1, t4 As Integer
        Dim Tot As Single
        Dim GamesUsed As Integer = glSeasonOptions.Usage_Games
        If GamesUsed = 0 And glMiscDB.Playoff = False And glSeasonOptions.Exhibition = False Then GamesUsed = glTeamGamesDB(glGA(glData.RTSGame).Team(sT).ID).Games(0)

        Dim t7 As Integer

        For t = 1 To glBattersDB.Count - 1
            If glBattersDB(t).Team = glGA(glData.RTSGame).Team(sT).ID Then
                Tot = Tot + glBattersDB(t).Games : t7 = t7 + 1
                For t1 = 2 To 10
                    mTot(t1) = mTot(t1) + glBattersDB(t).Profile.ScaleFG(t1)
                Next

            End If
        Next
        If t7 > 0 Then Tot = Tot / t7
        For t1 = 2 To 10
            If Tot <> GamesUsed Then Tot = Tot

            If Tot > 0 Then
                mTot(t1) = (mTot(t1) / Tot) * GamesUsed
            End If
        Next

        ReDim mGAV(BR)
        For t = 1 To BR
            For t4 = 1 To 200
                If glTeamGamesDB(glGA(glData.RTSGame).Team(sT).ID).Games(t4) > 0 Then
                    If glScheduleDB(glTeamGamesDB(glGA(glData.RTSGame).Team(sT).ID).Games(t4)).Archived = False Then
                        If glBattersDB(glGame(glData.RTSGame).glTeam(sT).BatRoster(t).ID).Profile.INJ(t4, 0) < 1 Then
                            mGAV(t) = mGAV(t) + 1
                        End If
                    End If
                Else
                    Exit For
                End If
            Next
        Next

        ' Unlike FindFielders_V2, the DH comes after all fielders here, so it is chosen from the
        ' players left over.
        FindPlayerRAFT(2, sT, False, True)
        FindPlayerRAFT(6, sT, False, True)
        FindPlayerRAFT(8, sT, False, True)
        FindPlayerRAFT(4, sT, False, True)
        FindPlayerRAFT(5, sT, False, True)
        FindPlayerRAFT(3, sT, False, True)
        FindPlayerRAFT(7, sT, False, True)
        FindPlayerRAFT(9, sT, False, True)
        If glGA(glData.RTSGame).Team(sT).DH = 1 Then FindPlayerRAFT(10, sT, False, True)

        If glGA(glData.RTSGame).Team(sT).DH = 1 Then If mField(10) = 0 Then FindAltDH(10, sT, False)

        Do
            f = True
            For t = 2 To 9 + glGA(glData.RTSGame).Team(sT).DH
                If mField(t) = 0 Then


                    f = False : mRemovedPos = 0
                    If t = 10 Then FindAltDH(10, sT, False) Else FindPlayerRAFT(t, sT, True, False)

                    If mRemovedPos > 0 Then


                        If mRemovedPos = 10 Then FindAltDH(10, sT, False) Else FindPlayerRAFT(mRemovedPos, sT, False, False)


                    End If
                End If
            Next
            If fDoubled() = True Then f = False
        Loop Until f = True Or glData.Abort = True

    End Sub
    ''' <summary>
    ''' Chooses the player for sPos (the DH when called from this module) by a weighted random draw.
    ''' Candidates are roster players who are not yet placed, are not this side's starting pitcher
    ''' and pass fNotPitcher. With RAFT usage on, FindAltDHRAFT does the work instead.
    ''' </summary>
    Public Sub FindAltDH(sPos As Integer, sT As Integer, sPicked As Boolean)
        If glSeasonOptions.RAFTUsage = True Then FindAltDHRAFT(sPos, sT, sPicked) : Exit Sub
        Dim Used(0) As Integer, Perf(0) As Integer

        Dim Top As Integer = 0

        Dim t4 As Integer

        Dim Tot As Integer
        Dim t As Integer
        Dim t1 As Integer
        Dim t2 As Integer
        Dim TP As Integer
        Dim t3 As Integer
        Dim MP As Single
        Dim IN1 As Single

        ' Rank is the number of games played so far (W + L + T). It splits the injury scan below
        ' into games before and after that point.
        Dim Rank As Integer = glStandingsDB(glGA(glData.RTSGame).Team(sT).ID).L + glStandingsDB(glGA(glData.RTSGame).Team(sT).ID).W + glStandingsDB(glGA(glData.RTSGame).Team(sT).ID).T

        Dim BR As Integer = glGame(glData.RTSGame).glTeam(sT).BatRoster.Count - 1
        Dim UD As Single, AD2 As Single

        For t1 = 1 To BR

            With glBattersDB(glGame(glData.RTSGame).glTeam(sT).BatRoster(t1).MainID)
                If fNotSelected(t1) = True And fStartingPitcher(sT, t1) = False And fNotPitcher(sT, t1) = True Then

                    Top = Top + 1
                    ' Used and Perf grow together with ReDim Preserve, so Used(i) and Perf(i)
                    ' always describe the same candidate.
                    ReDim Preserve Used(Top) : ReDim Preserve Perf(Top)
                    Used(Top) = t1

                    t2 = 0 : t4 = 0
                    For t = 1 To glTeamGamesDB(glGA(glData.RTSGame).Team(sT).ID).Games(0)
                        If t <= Rank Then
                            If .Profile.INJ(t, 0) < 1 Then t2 = t2 + 1
                        Else
                            If .Profile.INJ(t, 0) < 1 Then t4 = t4 + 1
                        End If
                    Next
                    ' The base weight is ScaleFG at sPos. For a fielding position, the games
                    ' already played there for this team are subtracted; they are found through
                    ' TeamFT and TeamFS, which hold up to six entries.
                    Perf(Top) = CInt(.Profile.ScaleFG(sPos))
                    If sPos < 10 Then
                        Dim TN As Integer = 0, CT As Integer = 0
                        Do
                            If glUIDDB(.UID).TeamFT(CT, sPos) = glGA(glData.RTSGame).Team(sT).ID Then TN = glUIDDB(.UID).TeamFS(CT, sPos) : Exit Do
                            CT = CT + 1
                        Loop Until CT > 5
                        If TN > 0 Then
                            Perf(Top) = CInt(.Profile.ScaleFG(sPos) - glPTStatsF(TN).Data(10, 0))
                        Else
                            Perf(Top) = CInt(.Profile.ScaleFG(sPos))
                        End If
                    End If
                    ' AD2 is ScaleFG(10) minus ScaleFG(0). The multiplier UD is Games divided by
                    ' the injury count, and it is replaced by Games divided by AD2 when AD2 is
                    ' positive.
                    UD = 0
                    AD2 = .Profile.ScaleFG(10) - .Profile.ScaleFG(0)
                    If .Profile.INJ(0, 0) > 0 Then UD = .Games / .Profile.INJ(0, 0)
                    If AD2 > 0 Then UD = .Games / AD2

                    ' When AD2 is positive and below Games, a weight exactly equal to AD2 selects
                    ' the player outright and ends the scan. Otherwise the weight is multiplied by
                    ' UD.
                    If AD2 < .Games And AD2 > 0 Then
                        If Perf(Top) = AD2 Then
                            mField(sPos) = t1
                            Exit For
                        Else
                            Perf(Top) = CInt(Perf(Top) * UD)

                        End If
                    End If
                    ' Weights are floored at 1, so every eligible player keeps some chance, and
                    ' then multiplied by ten times Real_S(25). Example: a weight of 5 with
                    ' Real_S(25) = 0.3 becomes 15.
                    If Perf(Top) < 1 Then Perf(Top) = 1
                    MP = .Stats.Real_S(25) * 10
                    Perf(Top) = CInt(Perf(Top) * MP)
                    TP = TP + Perf(Top)
                End If
            End With
        Next

        ' If a player was selected outright, or the position was already filled, no draw is made.
        If mField(sPos) > 0 Then

            If fNotPitcher(sT, mField(sPos)) = False Then sPicked = sPicked

        Else
            If TP = 0 Then TP = TP
            ' Roulette draw: the first candidate whose running weight total reaches the random
            ' value is placed. With sPicked True, fRemove then clears that player from any other
            ' position.
            Tot = fRand(TP) : TP = 0
            For t1 = 1 To Top
                TP = TP + Perf(t1)
                If Tot <= TP Then mField(sPos) = Used(t1) : Exit For
            Next
            If sPicked = True Then mRemovedPos = fRemove(mField(sPos), sPos)
        End If
    End Sub
    ''' <summary>
    ''' RAFT designated-hitter pick. The weight is the player's slot 3-5 counts against the opposing
    ''' starter's hand, multiplied by his total games at positions 2 to 9. Example: 20 + 15 + 5 =
    ''' 40, times 120 games, gives 4800. The draw and the fRemove step match FindAltDH.
    ''' </summary>
    Public Sub FindAltDHRAFT(sPos As Integer, sT As Integer, sPicked As Boolean)
        Dim Used(0) As Integer, Perf(0) As Integer

        Dim Top As Integer = 0
        Dim BR As Integer = glGame(glData.RTSGame).glTeam(sT).BatRoster.Count - 1

        Dim Tot As Integer
        Dim t1 As Integer
        Dim t2 As Integer
        Dim TP As Long
        Dim t3 As Integer
        Dim MP As Single
        Dim IN1 As Single
        Dim CL As Integer = glGame(glData.RTSGame).glTeam(1 - sT).PitchRoster(glGame(glData.RTSGame).Starters.Pitcher(1 - sT)).Throws
        Dim z As Integer, t4 As Integer
        For t1 = 1 To BR
            With glBattersDB(glGame(glData.RTSGame).glTeam(sT).BatRoster(t1).MainID)
                If fNotSelected(t1) = True And fStartingPitcher(sT, t1) = False And fNotPitcher(sT, t1) = True Then

                    Top = Top + 1
                    ReDim Preserve Used(Top) : ReDim Preserve Perf(Top)
                    Used(Top) = t1

                    Perf(Top) = .Stats.Lineup(3, CL) + .Stats.Lineup(4, CL) + .Stats.Lineup(5, CL)
                    z = 0
                    For t4 = 2 To 9
                        z = z + .Stats.LineupG(t4, 0)
                    Next
                    Perf(Top) = Perf(Top) * z
                    TP = TP + Perf(Top)
                End If
            End With
        Next

        If mField(sPos) > 0 Then

            If fNotPitcher(sT, mField(sPos)) = False Then sPicked = sPicked

        Else
            If TP = 0 Then TP = TP
            Tot = fRand(TP) : TP = 0
            For t1 = 1 To Top
                TP = TP + Perf(t1)
                If Tot <= TP Then mField(sPos) = Used(t1) : Exit For
            Next
            If mField(sPos) = 0 Then mField(sPos) = 0
            If sPicked = True Then mRemovedPos = fRemove(mField(sPos), sPos)
        End If
    End Sub
    ''' <summary>
    ''' Fills position sPos unless it is already filled. With forced usage on a first call, it takes
    ''' the player with the best hand-adjusted ScaleFG outright. Otherwise it gathers candidates in
    ''' tiers and stops at the first tier that has any. It then either places a player whose
    ''' remaining target needs every remaining game, or draws one with chances proportional to his
    ''' unused target games. If no tier yields a candidate for a fielding position, FindAbort tries
    ''' to move a fielder over.
    ''' </summary>
    Public Sub FindPlayer(sPos As Integer, sT As Integer, sPicked As Boolean, sFirst As Boolean)
        Dim Used(0) As Integer, Perf(0) As Long
        Dim XV(0) As Single
        Dim XV1, XV2, XV3 As Integer
        Dim BR As Integer

        If glTeamsDB(glGA(glData.RTSGame).Team(sT).ID).Name = "Atlanta" And sPos = 7 Then BR = BR

        If mField(sPos) > 0 Then Exit Sub

        Dim Top As Integer = 0
        Dim Rank As Integer = glStandingsDB(glGA(glData.RTSGame).Team(sT).ID).L + glStandingsDB(glGA(glData.RTSGame).Team(sT).ID).W + glStandingsDB(glGA(glData.RTSGame).Team(sT).ID).T

        Dim PO As Integer = 3 - glGame(glData.RTSGame).glTeam(1 - sT).PitchRoster(glGame(glData.RTSGame).Starters.Pitcher(1 - sT)).Throws
        Dim CL As Integer = glGame(glData.RTSGame).glTeam(1 - sT).PitchRoster(glGame(glData.RTSGame).Starters.Pitcher(1 - sT)).Throws
        BR = glGame(glData.RTSGame).glTeam(sT).BatRoster.Count - 1
        Dim Tot As Integer
        Dim t1 As Integer
        Dim t2 As Integer
        Dim TP As Long
        Dim t3 As Integer
        Dim MP As Single
        Dim GamesUsed As Integer = glSeasonOptions.Usage_Games
        If GamesUsed = 0 And glMiscDB.Playoff = False And glSeasonOptions.Exhibition = False Then GamesUsed = glTeamGamesDB(glGA(glData.RTSGame).Team(sT).ID).Games(0)
        Dim TG As Integer
        Dim TP2, TP3 As Integer
        Dim IN1 As Integer
        Dim IN2 As Single
        Dim RS As Integer = 0

        '1=Group, All Players
        '2=Group, Real Fielding Adj
        '3=Group, Alt Fielding Adj
        '4=Group, Same Base
        '5=Individual Adj
        If GamesUsed = 0 Or glSeasonOptions.Usage_Games < 100 Then
            ' MP is 1 when GamesUsed is 0 or the Usage_Games option is below 100. Otherwise it is
            ' mTot(sPos) / GamesUsed, for example 275 / 162 ≈ 1.70, which stretches each player's
            ' ScaleFG so that the team total at this position fits the season.
            MP = 1
        Else
            MP = mTot(sPos) / GamesUsed
        End If

        RS = glTeamGamesDB(glGA(glData.RTSGame).Team(sT).ID).Games(0) - Rank

        ' Forced pick. XV1 is ScaleFG(sPos) times the share of the player's games at that position
        ' that came against the opposing starter's hand, raised by Real_S(1) / Real_T(1) when
        ' Real_S(1) is the larger. The best XV1 so far is kept in TP2, and TP3 holds that player.
        If glSeasonOptions.Usage_Force = True And sFirst = True Then
            For t1 = 1 To BR
                Dim FINDP As Boolean = False
                With glBattersDB(glGame(glData.RTSGame).glTeam(sT).BatRoster(t1).MainID)
                    If fStartingPitcher(sT, t1) = False Then
                        XV1 = .Stats.LineupG(sPos, CL)
                        XV1 = CInt(.Profile.ScaleFG(sPos))
                        If .Stats.LineupG(sPos, 0) > 0 Then XV1 = CInt(XV1 / .Stats.LineupG(sPos, 0) * .Stats.LineupG(sPos, CL))

                        If .Stats.Real_S(1) > .Stats.Real_T(1) And .Stats.Real_T(1) > 0 Then XV1 = CInt(XV1 * .Stats.Real_S(1) / .Stats.Real_T(1))
                        If XV1 > TP2 Then
                            ' A candidate already placed elsewhere moves only if his hand-adjusted
                            ' value is higher at sPos than at his current position. His old
                            ' position is cleared at once, even if a better candidate turns up
                            ' later, and it is left open for a later call to fill.
                            For t3 = 2 To 9 + glGA(glData.RTSGame).Team(sT).DH
                                If mField(t3) = t1 Then
                                    XV2 = .Stats.LineupG(t3, CL)
                                    If .Stats.LineupG(t3, 0) > 0 Then XV2 = CInt(XV2 / .Stats.LineupG(t3, 0) * .Profile.ScaleFG(t3))
                                    XV3 = .Stats.LineupG(sPos, CL)
                                    If .Stats.LineupG(sPos, 0) > 0 Then XV3 = CInt(XV3 / .Stats.LineupG(sPos, 0) * .Profile.ScaleFG(sPos))
                                    If XV2 < XV3 Then
                                        mField(t3) = 0
                                    Else
                                        FINDP = True
                                    End If
                                End If
                            Next
                            If FINDP = False Then
                                TP2 = XV1
                                TP3 = t1
                            End If
                        End If
                    End If
                End With
            Next

            ' A forced pick ends the routine without the tiered search and without calling
            ' fRemove.
            If TP3 > 0 Then mField(sPos) = TP3 : Exit Sub
        End If
        Dim t5 As Boolean = False
        Dim t4 As Integer = 1

        ' Tiers by t4. Tier 1 takes players with a positive ScaleFG at sPos who are not
        ' pitcher-only; pitchers are allowed at DH. Tier 2 takes players with real fielding games
        ' at sPos, tier 3 players with a positive Def rating there, and tier 4 players whom
        ' fSomeWhereClose accepts. Tiers 2 to 4 admit no one for the DH. With sPicked True,
        ' already-placed players are also admitted.
        Do

            ' Used, Perf and XV grow in step and are reset at the start of each tier, so only the
            ' current tier's candidates take part in the draw.
            ReDim Used(0) : ReDim Perf(0) : ReDim XV(0)
            Top = 0

            For t1 = 1 To BR
                If fStartingPitcher(sT, t1) = False Then
                    With glBattersDB(glGame(glData.RTSGame).glTeam(sT).BatRoster(t1).MainID)
                        Dim OK As Boolean = False
                        TG = CInt(.Profile.ScaleFG(sPos))
                        .sName = .sName
                        Select Case t4
                            Case 1
                                If TG > 0 Then
                                    If (fNotSelected(t1) = True Or sPicked = True) And (fNotPitcher(sT, t1) = True Or sPos = 10) Then OK = True
                                End If
                            Case 2
                                If sPos <> 10 Then
                                    If .Stats.RealF_T(1, sPos) > 0 Then
                                        If fNotSelected(t1) = True Or sPicked = True Then OK = True
                                    End If
                                End If
                            Case 3
                                If sPos <> 10 Then
                                    If .Fielding(sPos).Def > 0 Then
                                        If fNotSelected(t1) = True Or sPicked = True Then OK = True
                                    End If

                                End If
                            Case 4
                                If sPos <> 10 Then
                                    If fSomeWhereClose(sPos, t1, sT) = True Then
                                        If fNotSelected(t1) = True Or sPicked = True Then OK = True
                                    End If

                                End If


                        End Select
                        If t4 = 5 Then
                            If fNotSelected(t1) = True Or sPicked = True Then OK = True
                        End If


                        If fStartingPitcher(sT, t1) = True Then OK = False

                        If OK = True Then

                            Top = Top + 1 : ReDim Preserve Used(Top) : ReDim Preserve Perf(Top) : ReDim Preserve XV(Top)
                            Used(Top) = t1
                            IN1 = (mGAV(t1))

                            ' Tiers 3 and 4 get a flat weight. TP2 = 1, TP3 = 0 and IN1 = 10 make
                            ' XV 0.1, below the mark for an immediate pick, and the weight ends up
                            ' as 1.
                            If t4 > 2 Then
                                TP2 = 1 : TP3 = 0
                                IN1 = 10
                            Else
                                If t4 = 1 Or t4 = 2 Then
                                    ' Target games for tiers 1 and 2: ScaleFG times MP, cut to the
                                    ' share against this hand, then rescaled from a 162-game
                                    ' season (60 for Year 2020) to GamesUsed. Example: ScaleFG 120
                                    ' with MP 1 and 70 of 100 position games against this hand
                                    ' gives 84, and GamesUsed 81 turns that into 42.
                                    TP2 = CInt(.Profile.ScaleFG(sPos) * MP)
                                    If .Stats.LineupG(sPos, 0) > 0 And .Stats.LineupG(sPos, CL) > 0 Then TP2 = CInt((TP2 / .Stats.LineupG(sPos, 0)) * .Stats.LineupG(sPos, CL))
                                Else
                                    TP2 = 1
                                End If

                                If GamesUsed > 0 Then
                                    If .Year = 2020 Then
                                        TP2 = Math.Round(TP2 / 60 * GamesUsed, 0)
                                    Else
                                        TP2 = Math.Round(TP2 / 162 * GamesUsed, 0)
                                    End If
                                End If

                                ' TP3 is the number of games already played at sPos for this team,
                                ' found by matching TeamFT to the team id in up to six entries.
                                ' For the DH it is AsDH. It is hand-scaled in the same way as TP2.
                                IN2 = 1 : TP3 = 0

                                If sPos < 10 Then
                                    Dim TN As Integer = 0, CT As Integer = 0
                                    Do
                                        If glUIDDB(.UID).TeamFT(CT, sPos) = glGA(glData.RTSGame).Team(sT).ID Then TN = glUIDDB(.UID).TeamFS(CT, sPos) : Exit Do
                                        CT = CT + 1
                                    Loop Until CT > 5
                                    If TN > 0 Then
                                        TP3 = CInt(glPTStatsF(TN).Data(10, 0))
                                    End If
                                Else
                                    TP3 = .AsDH
                                End If
                                If .Stats.LineupG(sPos, 0) > 0 And .Stats.LineupG(sPos, CL) > 0 Then TP3 = CInt(TP3 / .Stats.LineupG(sPos, 0) * .Stats.LineupG(sPos, CL))

                            End If

                            XV(Top) = 0
                            ' XV = (target - played) / remaining healthy games. At 1 or more, the
                            ' player must start every remaining game to reach his target, so he is
                            ' placed at once and the scan stops. Example: a target of 42 with 30
                            ' played and 10 games left gives 1.2.
                            If IN1 > 0 Then XV(Top) = (TP2 - TP3) / IN1

                            If XV(Top) >= 1 Then
                                mField(sPos) = Used(Top)
                                Exit For
                            End If

                            ' Otherwise the weight starts as the unused target, TP2 - TP3.
                            TP = (TP2 - TP3)

                            XV(Top) = 1

                            If t4 <> 1 Then

                            Else
                                ' In tier 1, the weight is multiplied by (hand games / position
                                ' games) / position games * ScaleFG. Example: 70 of 100 games and
                                ' ScaleFG 120 give 0.7 / 100 * 120 = 0.84, so an unused target of
                                ' 12 weighs 10.
                                If .Profile.ScaleFG(sPos) > 0 Then
                                    If .Stats.LineupG(sPos, 0) > 0 Then
                                        XV(Top) = .Stats.LineupG(sPos, CL) / .Stats.LineupG(sPos, 0)
                                        XV(Top) = (XV(Top) / .Stats.LineupG(sPos, 0)) * .Profile.ScaleFG(sPos)
                                    Else
                                        XV(Top) = 1
                                    End If

                                End If

                            End If

                            ' A zero factor with a positive need becomes 0.1, so the player can
                            ' still be drawn. A player at or past his target weighs 0.
                            If XV(Top) = 0 And TP > 0 Then XV(Top) = 0.1
                            TP = CLng(TP * XV(Top))
                            If TP < 0 Then TP = 0
                            If TP3 >= TP2 Then TP = 0

                            Perf(Top) = TP
                        End If
                    End With
                End If


            Next
            ' The first tier with any candidate ends the search. Lower tiers are tried only after
            ' an empty tier, up to tier 4.
            If Top > 0 Then

                Exit Do

            Else
                If mField(sPos) > 0 Then Exit Do
            End If
            If t4 < 4 Then t4 = t4 + 1 Else Exit Do

        Loop

        ' No candidate for a fielding position: FindAbort may move someone in from another
        ' position, and if it cannot, glData.Abort stops the repair loop in FindFielders_V2. An
        ' empty search for the DH goes to the other branch and leaves the DH open.
        If Top = 0 And sPos < 10 Then
            FindAbort(sPos, sT)
            If mField(sPos) = 0 Then glData.Abort = True
        Else
            Dim t6, t7 As Integer
            If mField(sPos) = 0 Then
                Tot = 0
                If t5 = True Then Tot = 0
                For t1 = 1 To Top
                    Tot = Tot + Perf(t1)
                Next
                ' Roulette draw over the candidate weights, walked in the order the candidates
                ' were collected.
                TP = fRand(Tot)
                Tot = 0
                For t1 = 1 To Top
                    Tot = Tot + Perf(t1)
                    If TP <= Tot Then
                        mField(sPos) = Used(t1)
                        If glGame(glData.RTSGame).glTeam(sT).BatRoster(Used(t1)).ID = 20 Then
                            Tot = Tot
                        End If
                        Exit For
                    End If
                Next
            End If
            ' If the draw placed no one, the first candidate in roster order is used.
            If Top > 0 And mField(sPos) = 0 Then
                mField(sPos) = Used(1)
                If glGame(glData.RTSGame).glTeam(sT).BatRoster(Used(1)).ID = 20 Then
                    Tot = Tot
                End If
            End If
            ' With sPicked True, the chosen player is removed from any other position, and that
            ' position is stored in mRemovedPos for the caller to refill.
            If sPicked = True Then mRemovedPos = fRemove(mField(sPos), sPos)
        End If
    End Sub

    ''' <summary>
    ''' For each position 2 to 9 (and 10 with a DH), finds the roster player with the most LineupG
    ''' games there, ignoring this side's starting pitcher. He is placed with a chance that grows
    ''' with those games: the draw fRand(162) must not exceed his count. A position that already
    ''' holds that same player is left as it is; otherwise the pick overwrites whatever mField held.
    ''' </summary>
    Public Sub PutTopPlayersRAFT(sT As Integer)
        ReDim mTopRaft(10)

        Dim t1 As Integer
        Dim PO As Integer = 3 - glGame(glData.RTSGame).glTeam(1 - sT).PitchRoster(glGame(glData.RTSGame).Starters.Pitcher(1 - sT)).Throws
        Dim CL As Integer = glGame(glData.RTSGame).glTeam(1 - sT).PitchRoster(glGame(glData.RTSGame).Starters.Pitcher(1 - sT)).Throws
        Dim BR As Integer = glGame(glData.RTSGame).glTeam(sT).BatRoster.Count - 1

        Dim t As Integer
        Dim t9 As Integer = 9
        If glGA(glData.RTSGame).Team(sT).DH = 1 Then t9 = 10
        For t = 2 To t9
            Dim TopP As Integer = 0, t3 As Integer
            For t1 = 1 To BR
                With glBattersDB(glGame(glData.RTSGame).glTeam(sT).BatRoster(t1).MainID)
                    If fStartingPitcher(sT, t1) = False Then
                        ' The comparison is strict, so the earliest roster entry wins ties.
                        If .Stats.LineupG(t, 0) > TopP Then
                            TopP = .Stats.LineupG(t, 0) : mTopRaft(t) = t1
                        End If
                    End If
                End With
            Next
            If fRand(162) <= TopP Then
                Dim OK As Boolean = True
                For t3 = 1 To 10
                    If mField(t) = mTopRaft(t) Then OK = False : Exit For
                Next

                If OK = True Then mField(t) = mTopRaft(t)
            End If
        Next

    End Sub

    ''' <summary>
    ''' RAFT form of FindPlayer. The forced pick and the tiered candidate search are the same, but
    ''' no player is placed at once for being behind his target. Each candidate's draw weight is
    ''' CLng(ScaleFG(sPos)), so candidates in tiers 3 and 4 with no ScaleFG at the position get a
    ''' weight of 0.
    ''' </summary>
    Public Sub FindPlayerRAFT(sPos As Integer, sT As Integer, sPicked As Boolean, sFirst As Boolean)
        Dim Used(0) As Integer, Perf(0) As Long
        Dim XV(0) As Single

        If mField(sPos) > 0 Then Exit Sub

        Dim Top As Integer = 0
        Dim Rank As Integer = glStandingsDB(glGA(glData.RTSGame).Team(sT).ID).L + glStandingsDB(glGA(glData.RTSGame).Team(sT).ID).W + glStandingsDB(glGA(glData.RTSGame).Team(sT).ID).T

        Dim PO As Integer = 3 - glGame(glData.RTSGame).glTeam(1 - sT).PitchRoster(glGame(glData.RTSGame).Starters.Pitcher(1 - sT)).Throws
        Dim CL As Integer = glGame(glData.RTSGame).glTeam(1 - sT).PitchRoster(glGame(glData.RTSGame).Starters.Pitcher(1 - sT)).Throws
        Dim BR As Integer = glGame(glData.RTSGame).glTeam(sT).BatRoster.Count - 1
        Dim Tot As Integer
        Dim t1 As Integer
        Dim t2 As Integer
        Dim TP As Long
        Dim t3 As Integer
        Dim MP As Single
        Dim GamesUsed As Integer = glSeasonOptions.Usage_Games
        If GamesUsed = 0 And glMiscDB.Playoff = False And glSeasonOptions.Exhibition = False Then GamesUsed = glTeamGamesDB(glGA(glData.RTSGame).Team(sT).ID).Games(0)
        Dim TG As Integer
        Dim TP2, TP3, Part As Integer
        Dim IN1 As Single
        Dim RS As Integer = 0

        '1=Group, All Players
        '2=Group, Real Fielding Adj
        '3=Group, Alt Fielding Adj
        '4=Group, Same Base
        '5=Individual Adj
        If GamesUsed = 0 Or glSeasonOptions.Usage_Games < 100 Then
            MP = 1
        Else
            MP = mTot(sPos) / GamesUsed
        End If

        RS = glTeamGamesDB(glGA(glData.RTSGame).Team(sT).ID).Games(0) - Rank

        ' Same forced pick as in FindPlayer. Here TP2 is the candidate's value, TP3 the best so
        ' far and Part the chosen roster index.
        If glSeasonOptions.Usage_Force = True And sFirst = True Then
            For t1 = 1 To BR
                Dim FINDP As Boolean = False
                With glBattersDB(glGame(glData.RTSGame).glTeam(sT).BatRoster(t1).MainID)
                    If fStartingPitcher(sT, t1) = False Then
                        TP2 = .Stats.LineupG(sPos, CL)
                        TP2 = CInt(.Profile.ScaleFG(sPos))
                        If .Stats.LineupG(sPos, 0) > 0 Then TP2 = CInt(TP2 / .Stats.LineupG(sPos, 0) * .Stats.LineupG(sPos, CL))

                        If .Stats.Real_S(1) > .Stats.Real_T(1) And .Stats.Real_T(1) > 0 Then TP2 = CInt(TP2 * .Stats.Real_S(1) / .Stats.Real_T(1))
                        If TP2 > TP3 Then
                            For t3 = 2 To 9 + glGA(glData.RTSGame).Team(sT).DH
                                If mField(t3) = t1 Then
                                    TP = .Stats.LineupG(t3, CL)
                                    If .Stats.LineupG(t3, 0) > 0 Then TP = CInt(TP / .Stats.LineupG(t3, 0) * .Profile.ScaleFG(t3))
                                    Tot = .Stats.LineupG(sPos, CL)
                                    If .Stats.LineupG(sPos, 0) > 0 Then Tot = CInt(Tot / .Stats.LineupG(sPos, 0) * .Profile.ScaleFG(sPos))
                                    If TP < Tot Then

                                        mField(t3) = 0
                                    Else
                                        FINDP = True
                                    End If
                                End If
                            Next
                            If FINDP = False Then
                                TP3 = TP2
                                Part = t1
                            End If
                        End If
                    End If
                End With
            Next

            If Part > 0 Then mField(sPos) = Part : Exit Sub
        End If
        Dim t5 As Boolean = False
        Dim t4 As Integer = 1

        Do

            ReDim Used(0) : ReDim Perf(0) : ReDim XV(0)
            Top = 0

            For t1 = 1 To BR
                If fStartingPitcher(sT, t1) = False Then
                    With glBattersDB(glGame(glData.RTSGame).glTeam(sT).BatRoster(t1).MainID)
                        Dim OK As Boolean = False
                        TG = CInt(.Profile.ScaleFG(sPos))
                        .sName = .sName
                        Select Case t4
                            Case 1
                                If TG > 0 Then
                                    If (fNotSelected(t1) = True Or sPicked = True) And (fNotPitcher(sT, t1) = True Or sPos = 10) Then OK = True
                                End If
                            Case 2
                                If sPos <> 10 Then
                                    If .Stats.RealF_T(1, sPos) > 0 Then
                                        If fNotSelected(t1) = True Or sPicked = True Then OK = True
                                    End If
                                End If
                            Case 3
                                If sPos <> 10 Then
                                    If .Fielding(sPos).Def > 0 Then
                                        If fNotSelected(t1) = True Or sPicked = True Then OK = True
                                    End If

                                End If
                            Case 4
                                If sPos <> 10 Then
                                    If fSomeWhereClose(sPos, t1, sT) = True Then
                                        If fNotSelected(t1) = True Or sPicked = True Then OK = True
                                    End If

                                End If


                        End Select
                        If t4 = 5 Then
                            If fNotSelected(t1) = True Or sPicked = True Then OK = True
                        End If

                        If fStartingPitcher(sT, t1) = True Then OK = False

                        If OK = True Then

                            Top = Top + 1 : ReDim Preserve Used(Top) : ReDim Preserve Perf(Top) : ReDim Preserve XV(Top)
                            Used(Top) = t1
                            If glTeamsDB(glGA(glData.RTSGame).Team(sT).ID).Name = "New York (A)" And sPos = 8 Then BR = BR

                            If .Stats.LineupG(0, 0) > 0 Then Perf(Top) = CLng((.Stats.LineupG(sPos, CL) * .Profile.ScaleFG(sPos)) / .Stats.LineupG(0, 0))
                            Perf(Top) = CLng(.Profile.ScaleFG(sPos))

                        End If




                    End With
                End If


            Next
            If Top > 0 Then

                Exit Do

            Else
                If mField(sPos) > 0 Then Exit Do
            End If
            If t4 < 4 Then t4 = t4 + 1 Else Exit Do

        Loop

        ' The handling of an empty search, the roulette draw, the fallback to the first candidate
        ' and the fRemove step all match FindPlayer.
        If Top = 0 And sPos < 10 Then
            FindAbort(sPos, sT)
            If mField(sPos) = 0 Then glData.Abort = True
        Else
            Dim t6, t7 As Integer
            If mField(sPos) = 0 Then
                Tot = 0
                If t5 = True Then Tot = 0
                For t1 = 1 To Top
                    Tot = Tot + Perf(t1)
                Next
                TP = fRand(Tot)
                Tot = 0
                For t1 = 1 To Top
                    Tot = Tot + Perf(t1)
                    If TP <= Tot Then
                        mField(sPos) = Used(t1)
                        If glGame(glData.RTSGame).glTeam(sT).BatRoster(Used(t1)).ID = 20 Then
                            Tot = Tot
                        End If
                        Exit For
                    End If
                Next
            End If
            If Top > 0 And mField(sPos) = 0 Then
                mField(sPos) = Used(1)
                If glGame(glData.RTSGame).glTeam(sT).BatRoster(Used(1)).ID = 20 Then
                    Tot = Tot
                End If
            End If
            If sPicked = True Then mRemovedPos = fRemove(mField(sPos), sPos)
        End If
    End Sub
    ''' <summary>
    ''' Called when no player can be found for sPos. It visits positions 1 to 9 in a random order,
    ''' made by 90 random swaps of a 1-to-9 list, and moves the first placed player who has a
    ''' positive Def rating at sPos over to sPos. If nobody placed is rated there, mField(sPos)
    ''' stays 0.
    ''' </summary>
    Public Sub FindAbort(sPos As Integer, sT As Integer)
        Dim t As Integer, t1 As Integer
        Dim ZZ As Integer = 0, Q1 As Integer, Q2 As Integer
        Dim GR(9) As Integer

        For t = 1 To 9
            GR(t) = t
        Next

        For t = 1 To 90
            Q1 = fRand(9) : Q2 = fRand(9)
            t1 = GR(Q1) : GR(Q1) = GR(Q2) : GR(Q2) = t1

        Next
        For t = 1 To 9
            If mField(GR(t)) > 0 Then
                If glGame(glData.RTSGame).glTeam(sT).BatRoster(mField(GR(t))).Fielding(sPos).Def > 0 Then
                    mField(sPos) = mField(GR(t)) : ZZ = GR(t) : mField(GR(t)) = 0 : Exit For
                End If
            End If
        Next
        ' ZZ is the position the moved player left, and 0 means no one moved. It is refilled with
        ' the first unplaced roster player rated there. Failing that, it takes the first unplaced
        ' player whom fSomeWhereClose accepts, and failing that, any unplaced player.
        If ZZ > 0 Then
            For t = 1 To glGame(glData.RTSGame).glTeam(sT).BatRoster.Count - 1
                If glGame(glData.RTSGame).glTeam(sT).BatRoster(t).Fielding(ZZ).Def > 0 Then
                    If fNotSelected(t) = True Then mField(ZZ) = t : Exit For
                End If
            Next
            If mField(ZZ) = 0 Then
                For t = 1 To glGame(glData.RTSGame).glTeam(sT).BatRoster.Count - 1
                    If fSomeWhereClose(ZZ, t, sT) = True Then
                        If fNotSelected(t) = True Then mField(ZZ) = t : Exit For
                    End If
                Next
            End If
            If mField(ZZ) = 0 Then
                For t = 1 To glGame(glData.RTSGame).glTeam(sT).BatRoster.Count - 1
                    If fNotSelected(t) = True Then mField(ZZ) = t : Exit For
                Next
            End If
        End If
    End Sub


    ''' <summary>
    ''' Clears the first position other than sPos that holds roster index sP and returns that
    ''' position, or 0 when the player held no other position. Positions are scanned from 1 upward,
    ''' and at most one position is cleared per call.
    ''' </summary>
    Public Function fRemove(sP As Integer, sPos As Integer) As Integer
        fRemove = 0
        For t = 1 To 10
            If mField(t) = sP And t <> sPos Then
                mField(t) = 0 : fRemove = t
                Exit Function
            End If
        Next
    End Function
    ''' <summary>
    ''' True when the player has a positive Def rating at any position in the same group: 3 to 6 for
    ''' sPos 3 to 6, and 7 to 9 for sPos 7 to 9. Any other sPos, including 2 and 10, returns False,
    ''' so those positions never gain candidates this way.
    ''' </summary>
    Public Function fSomeWhereClose(ByVal sPos As Integer, ByVal sP As Integer, ByVal sT As Integer) As Boolean
        Dim t As Integer
        fSomeWhereClose = False
        Select Case sPos
            Case 3 To 6
                If glGame(glData.RTSGame).glTeam(sT).BatRoster(sP).Fielding(3).Def > 0 Then fSomeWhereClose = True
                If glGame(glData.RTSGame).glTeam(sT).BatRoster(sP).Fielding(4).Def > 0 Then fSomeWhereClose = True
                If glGame(glData.RTSGame).glTeam(sT).BatRoster(sP).Fielding(5).Def > 0 Then fSomeWhereClose = True
                If glGame(glData.RTSGame).glTeam(sT).BatRoster(sP).Fielding(6).Def > 0 Then fSomeWhereClose = True
            Case 7 To 9


                If glGame(glData.RTSGame).glTeam(sT).BatRoster(sP).Fielding(7).Def > 0 Then fSomeWhereClose = True
                If glGame(glData.RTSGame).glTeam(sT).BatRoster(sP).Fielding(8).Def > 0 Then fSomeWhereClose = True
                If glGame(glData.RTSGame).glTeam(sT).BatRoster(sP).Fielding(9).Def > 0 Then fSomeWhereClose = True
        End Select
    End Function
    ''' <summary>
    ''' Places regulars. Each player with RealF_T(11, 0) of at least 80 who is not this side's
    ''' starting pitcher and passes fNotPitcher is scored at each position 2 to 9 by the games he
    ''' still needs there against the opposing starter's hand. A position with exactly one player in
    ''' need goes to him. The remaining open positions, in shuffled order, are then drawn by those
    ''' needs among players not yet placed.
    ''' </summary>
    Public Sub Put80Starts(ByVal sT As Integer)
        Dim t As Integer
        Dim t1 As Integer
        Dim t2 As Integer
        Dim t3 As Integer
        Dim MP As Single
        Dim t4 As Integer
        Dim t5 As Integer
        Dim t6 As Integer
        Dim Chk(9) As Integer
        Dim t7 As Integer
        Dim t8 As Integer
        Dim t9 As Integer
        ' Tot(0, n) holds the roster index of the n-th qualifying player and Tot(pos, n) his need
        ' at pos. The array grows by ReDim Preserve on its last dimension, the only one that
        ' Preserve can resize.
        Dim Tot(9, 0) As Integer
        Dim PO As Integer = 3 - glGame(glData.RTSGame).glTeam(1 - sT).PitchRoster(glGame(glData.RTSGame).Starters.Pitcher(1 - sT)).Throws
        Dim CL As Integer = glGame(glData.RTSGame).glTeam(1 - sT).PitchRoster(glGame(glData.RTSGame).Starters.Pitcher(1 - sT)).Throws
        Dim GamesUsed = glSeasonOptions.Usage_Games
        If GamesUsed = 0 And glMiscDB.Playoff = False And glSeasonOptions.Exhibition = False Then GamesUsed = glTeamGamesDB(glGA(glData.RTSGame).Team(sT).ID).Games(0)
        For t = 1 To glGame(glData.RTSGame).glTeam(sT).BatRoster.Count - 1
            With glBattersDB(glGame(glData.RTSGame).glTeam(sT).BatRoster(t).MainID)
                If fStartingPitcher(sT, t) = False And fNotPitcher(sT, t) = True Then
                    Dim NO As Integer = 80
                    If .Stats.RealF_T(11, 0) >= NO Then
                        If glTeamsDB(glGA(glData.RTSGame).Team(sT).ID).Name = "Atlanta" Then NO = NO

                        t2 = t2 + 1 : ReDim Preserve Tot(9, t2)
                        Tot(0, t2) = t
                        For t1 = 2 To 9
                            If .Profile.ScaleFG(t1) > 0 And .Stats.LineupG(t1, CL) > 0 Then
                                If sT = 1 And t1 = 8 Then sT = sT
                                If glTeamsDB(glGA(glData.RTSGame).Team(sT).ID).Name = "Atlanta" And t1 = 7 Then NO = NO

                                MP = 1
                                ' Need = (target - played) / ScaleFG * hand share. Example:
                                ' ScaleFG 150 with all 150 position games, 100 of them against
                                ' this hand, gives t4 = 100. GamesUsed 162 keeps t5 at 100. With
                                ' 40 games already played, 60 remain, and 60 / 150 * 100 = 40.
                                t3 = CInt(.Profile.ScaleFG(t1))
                                If .Stats.LineupG(t1, 0) > 0 Then
                                    t4 = CInt((.Profile.ScaleFG(t1) / .Stats.LineupG(t1, 0)) * .Stats.LineupG(t1, CL))
                                Else
                                    t4 = .Stats.LineupG(t1, CL)
                                End If

                                t5 = t4

                                If GamesUsed > 0 Then
                                    If .Year = 2020 Then
                                        t5 = Math.Round(t5 / 60 * GamesUsed, 0)
                                    Else
                                        t5 = Math.Round(t5 / 162 * GamesUsed, 0)
                                    End If
                                End If

                                t9 = 0 : t8 = 0 : t6 = 0
                                Do
                                    If glUIDDB(.UID).TeamFT(t8, t1) = glGA(glData.RTSGame).Team(sT).ID Then t9 = glUIDDB(.UID).TeamFS(t8, t1) : Exit Do
                                    t8 = t8 + 1
                                Loop Until t8 > 5
                                If t9 > 0 Then
                                    t6 = CInt(glPTStatsF(t9).Data(10, 0))
                                End If
                                t6 = t5 - t6
                                t6 = CInt((t6 / t3) * t4)
                                If t6 < 0 Then t6 = 0
                                Tot(t1, t2) = t6
                                If t1 = 3 Then t1 = 3
                            End If

                        Next
                    End If
                End If
            End With
        Next
        ' First pass: a position is given out only when exactly one player has a positive need
        ' there; t4 becomes -1 as soon as a second player is seen.
        For t1 = 2 To 9
            t4 = 0
            If mField(t1) = 0 Then
                For t = 1 To t2
                    If Tot(t1, t) > 0 Then
                        If t4 = 0 Then t4 = t Else t4 = -1
                    End If
                Next
                If t4 > 0 Then mField(t1) = Tot(0, t4)
            End If

        Next
        For t1 = 2 To 9
            Chk(t1) = t1
        Next

        ' Twenty random swaps shuffle the order in which positions 2 to 9 are visited, so the
        ' order does not fix which position gets first pick of the shared players.
        For t = 1 To 20
            t6 = CInt(fRand(8) + 1) : t7 = CInt(fRand(8) + 1)
            t1 = Chk(t6) : Chk(t6) = Chk(t7) : Chk(t7) = t1
        Next
        ' Second pass: for each position still open, the needs of the unplaced players form a
        ' roulette wheel. A position where all those needs are 0 stays open for FindPlayer.
        For t8 = 2 To 9
            t1 = Chk(t8)
            t4 = 0
            If mField(t1) = 0 Then
                For t = 1 To t2
                    If fNotSelected(Tot(0, t)) = True Then t4 = t4 + Tot(t1, t)
                Next
                If t4 > 0 Then
                    t6 = CInt(fRand(t4))
                    t4 = 0
                    For t = 1 To t2
                        If fNotSelected(Tot(0, t)) = True Then
                            t4 = t4 + Tot(t1, t)
                            If t6 <= t4 Then mField(t1) = Tot(0, t) : Exit For
                        End If

                    Next
                End If


            End If

        Next

    End Sub
    ''' <summary>
    ''' True when roster index sP is at none of positions 1 to 10.
    ''' </summary>
    Public Function fNotSelected(ByVal sP As Integer) As Boolean
        Dim t As Integer
        fNotSelected = True
        For t = 1 To 10
            If mField(t) = sP Then fNotSelected = False : Exit Function
        Next
    End Function
    ''' <summary>
    ''' Places a player outright at the first open position 2 to 9 where his hand-adjusted target,
    ''' scaled to the season, minus the games he has already played there exceeds his remaining
    ''' healthy games (mGAV). Example: a target of 100 with 70 played leaves a need of 30, so with
    ''' 25 games left he is placed. Players are visited in roster order, so earlier entries take
    ''' positions first.
    ''' </summary>
    Public Sub PutAsNeeded(sT As Integer)
        Dim t As Integer
        Dim t1 As Integer
        Dim t2 As Integer
        Dim t3 As Integer
        Dim MP As Single
        Dim t4 As Integer
        Dim t5 As Integer
        Dim PO As Integer = 3 - glGame(glData.RTSGame).glTeam(1 - sT).PitchRoster(glGame(glData.RTSGame).Starters.Pitcher(1 - sT)).Throws
        Dim CL As Integer = glGame(glData.RTSGame).glTeam(1 - sT).PitchRoster(glGame(glData.RTSGame).Starters.Pitcher(1 - sT)).Throws
        For t = 1 To glGame(glData.RTSGame).glTeam(sT).BatRoster.Count - 1
            With glBattersDB(glGame(glData.RTSGame).glTeam(sT).BatRoster(t).MainID)
                If fStartingPitcher(sT, t) = False And fNotPitcher(sT, t) = True Then
                    For t1 = 2 To 9
                        ' t4 is reset for every position because the team lookup below reuses it.
                        t4 = glSeasonOptions.Usage_Games
                        If t4 = 0 And glMiscDB.Playoff = False And glSeasonOptions.Exhibition = False Then t4 = glTeamGamesDB(glGA(glData.RTSGame).Team(sT).ID).Games(0)
                        MP = 1
                        If mField(t1) = 0 Then
                            t2 = CInt(.Profile.ScaleFG(t1))
                            If .Stats.LineupG(t1, 0) > 0 Then
                                t2 = CInt(t2 / .Stats.LineupG(t1, 0) * .Stats.LineupG(t1, CL))
                            End If
                            If t4 > 0 Then
                                If .Year = 2020 Then
                                    t2 = Math.Round(t2 / 60 * t4, 0)
                                Else
                                    t2 = Math.Round(t2 / 162 * t4, 0)
                                End If
                            End If
                            If t2 > 0 Then
                                If sT = 1 And t1 = 8 Then sT = sT

                                t4 = 0 : t5 = 0
                                Do
                                    If glUIDDB(.UID).TeamFT(t5, t1) = glGA(glData.RTSGame).Team(sT).ID Then t4 = glUIDDB(.UID).TeamFS(t5, t1) : Exit Do
                                    t5 = t5 + 1
                                Loop Until t5 > 5
                                If t4 > 0 Then t3 = CInt(glPTStatsF(t4).Data(10, 0)) Else t3 = 0
                                If .Stats.LineupG(t1, 0) > 0 Then
                                    t3 = CInt(t3 / .Stats.LineupG(t1, 0) * .Stats.LineupG(t1, CL))
                                End If
                                If t2 - t3 > mGAV(t) Then
                                    mField(t1) = t
                                    Exit For
                                End If
                            End If
                        End If
                    Next
                End If
            End With
        Next
    End Sub
    ''' <summary>
    ''' Follows the same steps as PutAsNeeded, reading the same options and arrays.
    ''' </summary>
    Public Sub PutAsNeededRAFT(sT As Integer)
        Dim t As Integer
        Dim t1 As Integer
        Dim t2 As Integer
        Dim t3 As Integer
        Dim MP As Single
        Dim t4 As Integer
        Dim t5 As Integer
        Dim PO As Integer = 3 - glGame(glData.RTSGame).glTeam(1 - sT).PitchRoster(glGame(glData.RTSGame).Starters.Pitcher(1 - sT)).Throws
        Dim CL As Integer = glGame(glData.RTSGame).glTeam(1 - sT).PitchRoster(glGame(glData.RTSGame).Starters.Pitcher(1 - sT)).Throws
        For t = 1 To glGame(glData.RTSGame).glTeam(sT).BatRoster.Count - 1
            With glBattersDB(glGame(glData.RTSGame).glTeam(sT).BatRoster(t).MainID)
                If fStartingPitcher(sT, t) = False And fNotPitcher(sT, t) = True Then
                    For t1 = 2 To 9
                        t4 = glSeasonOptions.Usage_Games
                        If t4 = 0 And glMiscDB.Playoff = False And glSeasonOptions.Exhibition = False Then t4 = glTeamGamesDB(glGA(glData.RTSGame).Team(sT).ID).Games(0)
                        MP = 1
                        If mField(t1) = 0 Then
                            t2 = CInt(.Profile.ScaleFG(t1))
                            If .Stats.LineupG(t1, 0) > 0 Then
                                t2 = CInt(t2 / .Stats.LineupG(t1, 0) * .Stats.LineupG(t1, CL))
                            End If
                            If t4 > 0 Then
                                If .Year = 2020 Then
                                    t2 = Math.Round(t2 / 60 * t4, 0)
                                Else
                                    t2 = Math.Round(t2 / 162 * t4, 0)
                                End If
                            End If
                            If t2 > 0 Then
                                If sT = 1 And t1 = 8 Then sT = sT

                                t4 = 0 : t5 = 0
                                Do
                                    If glUIDDB(.UID).TeamFT(t5, t1) = glGA(glData.RTSGame).Team(sT).ID Then t4 = glUIDDB(.UID).TeamFS(t5, t1) : Exit Do
                                    t5 = t5 + 1
                                Loop Until t5 > 5
                                If t4 > 0 Then t3 = CInt(glPTStatsF(t4).Data(10, 0)) Else t3 = 0
                                If .Stats.LineupG(t1, 0) > 0 Then
                                    t3 = CInt(t3 / .Stats.LineupG(t1, 0) * .Stats.LineupG(t1, CL))
                                End If
                                If t2 - t3 > mGAV(t) Then
                                    mField(t1) = t
                                    Exit For
                                End If
                            End If
                        End If
                    Next
                End If
            End With
        Next
    End Sub

    ''' <summary>
    ''' True when roster entry sLoopIt has the same UIDS as side sT's chosen starting pitcher. It
    ''' stays False while no starter is chosen (Pitcher(sT) = 0).
    ''' </summary>
    Public Function fStartingPitcher(ByVal sT As Integer, ByVal sLoopIt As Integer) As Boolean
        fStartingPitcher = False
        If glGame(glData.RTSGame).Starters.Pitcher(sT) > 0 Then
            If glGame(glData.RTSGame).glTeam(sT).BatRoster(sLoopIt).UIDS = glGame(glData.RTSGame).glTeam(sT).PitchRoster(glGame(glData.RTSGame).Starters.Pitcher(sT)).UIDS Then fStartingPitcher = True
        End If
    End Function
    ''' <summary>
    ''' A player with games at any position 2 to 9 (RealF_T(1, pos)) counts as a non-pitcher. One
    ''' with none counts as a non-pitcher only if he also has no games at position 1. So a
    ''' pitcher-only player returns False, and a player with no fielding record returns True.
    ''' </summary>
    Public Function fNotPitcher(ByVal sT As Integer, ByVal sP As Integer) As Boolean
        Dim t As Integer, Cnt As Integer
        With glBattersDB(glGame(glData.RTSGame).glTeam(sT).BatRoster(sP).MainID)
            For t = 2 To 9
                Cnt = CInt(Cnt + .Stats.RealF_T(1, t))
            Next
            fNotPitcher = Cnt > 0
            If Cnt = 0 Then
                If .Stats.RealF_T(1, 1) = 0 Then fNotPitcher = True
            End If
        End With
    End Function

    ''' <summary>
    ''' Gives a position to the only eligible player with a positive Def rating there, provided he
    ''' is not already placed. Example: a roster with one rated catcher puts him at position 2
    ''' before any random pick. GR(pos, 0) counts the rated players, and GR(pos, 1) keeps the last
    ''' one seen.
    ''' </summary>
    Public Sub PutOnly(sT As Integer)
        Dim t As Integer, t1 As Integer
        Dim GC(9) As Integer, GR(9, 1) As Integer

        For t = 1 To glGame(glData.RTSGame).glTeam(sT).BatRoster.Count - 1
            If fStartingPitcher(sT, t) = False And fNotPitcher(sT, t) = True Then
                For t1 = 2 To 9
                    If glGame(glData.RTSGame).glTeam(sT).BatRoster(t).Fielding(t1).Def > 0 Then
                        GR(t1, 0) = GR(t1, 0) + 1
                        GR(t1, 1) = t
                    End If
                Next
            End If
        Next
        For t1 = 2 To 9
            If GR(t1, 0) = 1 And fNotSelected(GR(t1, 1)) = True Then
                mField(t1) = GR(t1, 1)
            End If
        Next
    End Sub

#End Region

    ''' <summary>
    ''' Looks up a saved lineup for side sT in the team's SavedLU XML file and loads it into
    ''' Starters through fLoadDefault. A lineup named for today's date is tried first. Failing that,
    ''' and unless sNoDef is True, the team's vsRHP and vsLHP lineups (with a DH prefix when a DH is
    ''' used) are taken in rotation. A returned record with Team = 0 means nothing was found.
    ''' </summary>
    Public Function fFindDefaultLU(ByVal sT As Integer, Optional ByVal sNoDef As Boolean = False, Optional sFromGA As Integer = 0) As c_LineupsDB
        Dim t As Integer, File As String, t1 As Integer
        Dim tX As String, tY As Integer
        Dim t5(0) As Integer
        fFindDefaultLU = New c_LineupsDB : fFindDefaultLU.Team = 0

        ' The date key is "month-day", with a "D" added for each earlier schedule entry on the
        ' same date between the same two teams. The backward scan stops at the first entry with a
        ' different date. Example: the second game of a doubleheader on 7/4 gives "7-4D".
        File = Format(glScheduleDB(glGA(glData.RTSGame).ID).Month, "") & "-" & Format(glScheduleDB(glGA(glData.RTSGame).ID).Day, "")
        For t = glGA(glData.RTSGame).ID - 1 To 1 Step -1
            If glScheduleDB(glGA(glData.RTSGame).ID).Month = glScheduleDB(t).Month And glScheduleDB(glGA(glData.RTSGame).ID).Day = glScheduleDB(t).Day Then
                If glScheduleDB(glGA(glData.RTSGame).ID).Team(0) = glScheduleDB(t).Team(0) Then
                    If glScheduleDB(glGA(glData.RTSGame).ID).Team(1) = glScheduleDB(t).Team(1) Then File = File & "D"

                End If
            Else
                Exit For
            End If
        Next

        Dim LineupsDB As ObservableCollection(Of c_LineupsDB)
        LineupsDB = New ObservableCollection(Of c_LineupsDB)
        CreateDir(glUserPath & "\Seasons\" & glYear & "\SavedLU")
        Dim Found As Boolean = False
        Dim SavedDB As String = glUserPath & "seasons\" & glYear & "\SavedLU\" & Format(glTeamsDB(glGA(glData.RTSGame).Team(sT).ID).Year, "") & "_" & Trim(glTeamsDB(glGA(glData.RTSGame).Team(sT).ID).Name) & "_LU.xml"
        ' If the file is missing, Found stays False and the empty record is returned.
        If System.IO.File.Exists(SavedDB) Then LSxml(LineupsDB, SavedDB, True) : Found = True
        If Found = True Then

            For t = 0 To LineupsDB.Count - 1
                ' With sNoDef True, a date-named lineup is accepted whatever its DH flag.
                If LineupsDB(t).DH = glGA(glData.RTSGame).Team(sT).DH Or sNoDef = True Then
                    If Trim(LineupsDB(t).Name) = File Then
                        fFindDefaultLU = LineupsDB(t)
                        ' A lineup naming a player who is not on the roster is rejected: Team is
                        ' zeroed, the side's slots are cleared and the search continues.
                        If fLoadDefault(sT, fFindDefaultLU) = False Then
                            'Some Data Loss
                            fFindDefaultLU.Team = 0
                            ClearLineup(sT)

                        Else

                            Exit For

                        End If

                    End If

                End If
            Next

            If fFindDefaultLU.Team = 0 And sNoDef = False Then
                '2. Search for vs LHP/vs RHP/DHvs LHP/DHvs RHP/
                File = "vs"
                ' Throws = 1 selects the vsRHP lineups and code 1, otherwise the vsLHP lineups and
                ' code 2. With a DH, the name gains a "DH" prefix and the code moves up by 2. t1
                ' indexes the team's Lineups memory of which lineup was used last.
                If glGame(glData.RTSGame).glTeam(1 - sT).PitchRoster(glGame(glData.RTSGame).Starters.Pitcher(1 - sT)).Throws = 1 Then
                    t1 = 1 : File = File & "RHP"
                Else
                    File = File & "LHP" : t1 = 2
                End If
                If glGA(glData.RTSGame).Team(sT).DH <> 0 Then
                    File = "DH" & File : t1 = t1 + 2
                End If

                ' Every candidate whose name starts with the prefix and loads fully is collected
                ' in t5. Each fLoadDefault call writes into Starters, so after this loop Starters
                ' holds the last candidate tried, which is not necessarily the one returned.
                For t = 0 To LineupsDB.Count - 1
                    If LineupsDB(t).DH = glGA(glData.RTSGame).Team(sT).DH Then
                        tX = Trim(LineupsDB(t).Name)
                        If Len(tX) >= Len(File) Then
                            If Left(tX, Len(File)) = File Then
                                If fLoadDefault(sT, LineupsDB(t)) = True Then
                                    tY = tY + 1 : ReDim Preserve t5(tY) : t5(tY) = t
                                End If
                            End If
                        End If
                    End If
                Next
                If tY > 0 Then
                    Dim tL As Integer

                    ' Rotation: the candidate after the one stored in Lineups(t1) is chosen,
                    ' wrapping round to the first. Example: with candidates at 2, 5 and 7, a
                    ' stored 5 gives 7 and a stored 7 gives 2. A stored value that is not in the
                    ' list also gives the first.
                    If glTeamsDB(glGA(glData.RTSGame).Team(sT).ID).Lineups(t1) = 0 Then
                        tL = t5(1)
                    Else

                        For t = 1 To tY
                            If t5(t) = glTeamsDB(glGA(glData.RTSGame).Team(sT).ID).Lineups(t1) Then
                                If t = tY Then
                                    tL = t5(1)
                                Else
                                    tL = t5(t + 1)
                                End If
                                Exit For

                            End If
                        Next
                    End If
                    If tL = 0 Then tL = t5(1)
                    glTeamsDB(glGA(glData.RTSGame).Team(sT).ID).Lineups(t1) = tL
                    fFindDefaultLU = LineupsDB(tL)
                End If

            End If
        End If

    End Function
    ''' <summary>
    ''' Assigning Nothing to an Integer stores 0, so this empties all nine slots and their field
    ''' codes.
    ''' </summary>
    Public Sub ClearLineup(ByVal sT As Integer)
        Dim t As Integer
        For t = 1 To 9
            glGame(glData.RTSGame).Starters.Lineup(t, sT) = Nothing
            glGame(glData.RTSGame).Starters.Field(t, sT) = Nothing
        Next
    End Sub
    ''' <summary>
    ''' Writes lineup LU into side sT's Starters. A POS below 1 marks the pitcher's slot: the
    ''' starting pitcher's batting-roster entry, matched by UIDS, goes there and PitcherSlot is set.
    ''' Other slots are matched by roster ID. Returns False if any slot stays 0, but all nine slots
    ''' and field codes are still written.
    ''' </summary>
    Public Function fLoadDefault(ByVal sT As Integer, ByVal LU As c_LineupsDB) As Boolean
        fLoadDefault = True 'return false if spot left blank
        Dim t1 As Integer, t As Integer
        For t = 1 To 9
            If LU.POS(t) < 1 Then
                For t1 = 1 To glGame(glData.RTSGame).glTeam(sT).BatRoster.Count - 1
                    Dim Str1 As String = glGame(glData.RTSGame).glTeam(sT).BatRoster(t1).UIDS
                    If glGame(glData.RTSGame).glTeam(sT).BatRoster(t1).UIDS = glGame(glData.RTSGame).glTeam(sT).PitchRoster(glGame(glData.RTSGame).Starters.Pitcher(sT)).UIDS Then glGame(glData.RTSGame).Starters.Lineup(t, sT) = t1 : Exit For
                Next
                glGame(glData.RTSGame).Starters.PitcherSlot(sT) = t
            Else
                glGame(glData.RTSGame).Starters.Lineup(t, sT) = 0
                For t1 = 1 To glGame(glData.RTSGame).glTeam(sT).BatRoster.Count - 1
                    If LU.POS(t) = glGame(glData.RTSGame).glTeam(sT).BatRoster(t1).ID Then glGame(glData.RTSGame).Starters.Lineup(t, sT) = t1 : Exit For
                Next
            End If
            If glGame(glData.RTSGame).Starters.Lineup(t, sT) = 0 Then fLoadDefault = False
        Next
        For t = 1 To 9
            glGame(glData.RTSGame).Starters.Field(t, sT) = LU.Field(t)
        Next
        ' The pitcher's slot is forced to field code 1. If LU has no POS below 1, PitcherSlot
        ' keeps its previous value, and that slot gets code 1.
        glGame(glData.RTSGame).Starters.Field(glGame(glData.RTSGame).Starters.PitcherSlot(sT), sT) = 1
    End Function
    ''' <summary>
    ''' Picks a random lineup for side sT from the team's _F.rlu file, among lines that match the DH
    ''' flag and the opposing pitcher code sOppPH. It then reads the same line number from the .rlu
    ''' file to get the players and their order. The two files are therefore read as line-aligned:
    ''' the .rlu line gives 9-character UIDS and order digits, and the _F line gives a two-digit
    ''' field code per player.
    ''' </summary>
    Public Sub LoadRandomLU(ByVal sT As Integer, ByVal sOppPH As Integer) 'Loads a random lineup from the file
        Dim FilePath As String, fs As System.IO.FileStream, sr As System.IO.StreamReader, t As Integer
        FilePath = glUserPath & "seasons\" & glYear & "\reallu\"
        FilePath = FilePath & Format(glGame(glData.RTSGame).glTeam(sT).Year, "") & "_" & Trim(glGame(glData.RTSGame).glTeam(sT).Name) & "_F.rlu"
        If System.IO.File.Exists(FilePath) = False Then Exit Sub
        fs = New System.IO.FileStream(FilePath, System.IO.FileMode.OpenOrCreate, System.IO.FileAccess.Read)
        sr = New System.IO.StreamReader(fs)
        Dim DataInCnt As Integer = 0
        Dim TopIn As Integer = 0
        Dim LU(200) As Integer
        Dim UL As String = ""
        Do
            DataInCnt = DataInCnt + 1
            UL = sr.ReadLine

            Dim tX As Boolean = True
            ' The last character of an _F line is the DH flag, and the one before it is the
            ' opposing pitcher code. Only line numbers that match both are kept, in LU(1) onward.
            If Val(Right(UL, 1)) <> glGA(glData.RTSGame).Team(sT).DH Then tX = False
            If Val(Mid(UL, Len(UL) - 1, 1)) <> sOppPH Then tX = False
            If tX = True Then TopIn = TopIn + 1 : LU(TopIn) = DataInCnt
        Loop Until sr.EndOfStream = True
        sr.Close()
        fs.Close()
        If TopIn = 0 Then Exit Sub

        ' LU holds line numbers. Both files are reopened and read from the top up to the chosen
        ' line, because the reader moves forward one line at a time.
        Dim xT As Integer = fRand(TopIn)
        DataInCnt = LU(xT)

        fs = New System.IO.FileStream(FilePath, System.IO.FileMode.OpenOrCreate, System.IO.FileAccess.Read)
        sr = New System.IO.StreamReader(fs)

        Dim UL2 As String = ""
        For t = 1 To DataInCnt
            UL2 = sr.ReadLine
        Next
        sr.Close()
        fs.Close()


        FilePath = glUserPath & "seasons\" & glYear & "\reallu\"
        FilePath = FilePath & Format(glGame(glData.RTSGame).glTeam(sT).Year, "") & "_" & Trim(glGame(glData.RTSGame).glTeam(sT).Name) & ".rlu"
        fs = New System.IO.FileStream(FilePath, System.IO.FileMode.OpenOrCreate, System.IO.FileAccess.Read)
        sr = New System.IO.StreamReader(fs)
        For t = 1 To DataInCnt
            UL = sr.ReadLine
        Next
        sr.Close()
        fs.Close()


        Dim UL3 As String = ""

        ' The trailing order digits number nine with a DH and eight without.
        If glGA(glData.RTSGame).Team(sT).DH <> 0 Then
            UL3 = Right(UL, 9)
        Else
            UL3 = Right(UL, 8)
        End If

        For t = 1 To 9
            glGame(glData.RTSGame).Starters.Lineup(t, sT) = 0
            glGame(glData.RTSGame).Starters.Field(t, sT) = 0
        Next

        ' Player t's batting slot is the t-th order digit, and his field code is the t-th
        ' two-digit group of the _F line. Example: the digit 2 and the group "06" put him in slot
        ' 2 at position 6.
        For t = 1 To 8 + glGA(glData.RTSGame).Team(sT).DH
            Dim tX As String = Trim(Mid(UL, 1 + ((t - 1) * 9), 9))
            Dim t9 As Integer
            Dim t10 As Integer
            For t1 = 1 To glGame(glData.RTSGame).glTeam(sT).BatRoster.Count - 1
                If Trim(glGame(glData.RTSGame).glTeam(sT).BatRoster(t1).UIDS) = tX Then
                    Dim t12 As Integer = Val(Mid(UL3, t, 1))
                    Dim t13 As Integer = Val(Mid(UL2, 1 + ((t - 1) * 2), 2))

                    glGame(glData.RTSGame).Starters.Lineup(t12, sT) = t1
                    glGame(glData.RTSGame).Starters.Field(t12, sT) = t13
                End If

            Next

            t9 = Val(Mid(UL3, t, 1))
            t10 = Val(Mid(UL2, 1 + ((t - 1) * 2), 2))
            ' A player missing from the game roster but listed with this team in glBattersDB is
            ' stored as minus his glBattersDB index, which keeps him apart from the positive
            ' roster indexes.
            If glGame(glData.RTSGame).Starters.Lineup(t9, sT) = 0 Then
                For t11 = 1 To glBattersDB.Count - 1
                    If Trim(glBattersDB(t11).UIDS) = tX Then
                        If glBattersDB(t11).Team = glGA(glData.RTSGame).Team(sT).ID Then
                            glGame(glData.RTSGame).Starters.Lineup(t9, sT) = -t11
                            glGame(glData.RTSGame).Starters.Field(t9, sT) = t10
                            Exit For
                        End If
                    End If

                Next

            End If

        Next
    End Sub

End Module
