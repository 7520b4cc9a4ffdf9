' Builds and enforces each team's active roster, game by game, using a per-player, per-slot day
' code stored in Profile.INJ(slot, 0). SetODR chooses which of one team's available players are on
' the roster for a given slot. It marks ODR on the chosen batter records and on the pitcher
' records linked to them through glUIDDB, and logs each pick through ODRBatter. SetRoster25 then
' writes those flags into the day codes from a starting slot onward: code 0 becomes 2 for unchosen
' players, code 2 becomes 0 again for chosen ones, and code 1 is left alone. ClearRoster25 and
' Set25Inj rebuild InjAdj and TradeG from the same codes, and CheckRostersize sets glData.Abort
' when a slot has more batters coded below 1 than fGetRosterLimit allows.
Imports System.Math

Imports PC_Replay_Baseball.Roster25_Injury
Module Roster25_ODR
    ''' <summary>
    ''' Finds the slot whose schedule id equals ThisG, counts this team's batter records coded below
    ''' 1 in that slot, and aborts when the count exceeds that slot's limit. Only glBattersDB is
    ''' counted; SetODR reaches pitchers through their batter records, so pitchers that have a
    ''' batter record are included here.
    ''' </summary>
    Public Sub CheckRostersize(ByVal tID As Integer, ByVal ThisG As Integer)
        'stops game if more players are assigned to the team than the roster allows
        Dim [iS] As Integer
        Dim R25Before As Integer, R25After As Integer, J As Integer, y As Integer
        [iS] = 0
        ' Games(0) serves as the number of slots for the team; later elements hold schedule ids,
        ' and zero means no game in that slot.
        For J = 1 To glTeamGamesDB(tID).Games(0)
            If glTeamGamesDB(tID).Games(J) = ThisG Then
                ' If ThisG is not in the team's list, iS stays 0, so column 0 of INJ and Games(0)
                ' are used for both the count and the limit.
                [iS] = J    'Scheduled day
                Exit For
            End If
        Next
        R25Before = 0

        For J = 1 To glBattersDB.Count - 1
            If glBattersDB(J).Team = tID Then
                ' Codes 1 and 2 both keep a player out of this count. Example: 27 batters coded 0
                ' against a limit of 25 aborts the game, while exactly 25 does not.
                If glBattersDB(J).Profile.INJ([iS], 0) < 1 Then R25Before += 1
            End If
        Next
        ' fGetRosterLimit takes the slot index, not the schedule id, which is why iS is passed
        ' here.
        If fGetRosterLimit(tID, [iS]) < R25Before Then
            glData.Abort = True
        End If
    End Sub
    ''' <summary>
    ''' Resets the roster selection for every player and recomputes InjAdj and TradeG over all 200
    ''' slots of the player's team, counting only slots with a positive schedule id. TradeG ends as
    ''' the number of scheduled slots in which the player is not coded 1. getODRIP and SetODR divide
    ''' the team's game count by TradeG to scale ratings to a full-season rate.
    ''' </summary>
    Public Sub ClearRoster25()
        Dim Max As Integer, Jp As Integer, c As Integer, i As Integer, p As Integer
        Max = glBattersDB.Count - 1

        For Jp = 1 To Max
            'Zero all injured rating for schedule scrubbing
            If glBattersDB(Jp).Team > 0 Then
                ' InjAdj starts at Games minus Real_T(1) and loses one for each scheduled slot
                ' with any nonzero code, so both code 1 and code 2 days count here. Set25Inj
                ' counts only code 1. Example: Games 162, Real_T(1) 150 and 15 nonzero slots give
                ' 12 - 15 = -3.
                glBattersDB(Jp).InjAdj = (glBattersDB(Jp).Games - glBattersDB(Jp).Stats.Real_T(1))
                glBattersDB(Jp).ODR = False
                glBattersDB(Jp).ReplacedBy = 0
                glBattersDB(Jp).TradeG = 0
                For i = 1 To 200
                    If glTeamGamesDB(glBattersDB(Jp).Team).Games(i) > 0 Then

                        If glBattersDB(Jp).Profile.INJ(i, 0) Then
                            glBattersDB(Jp).InjAdj -= 1
                        End If
                        If glBattersDB(Jp).Profile.INJ(i, 0) <> 1 Then
                            ' Example: 162 scheduled slots with 5 at code 1 and 10 at code 2 give
                            ' TradeG 157, since code 2 days still count as days with the team.
                            glBattersDB(Jp).TradeG += 1
                        End If
                    End If
                Next
            End If
        Next

        Max = glPitchersDB.Count - 1

        For p = 1 To Max
            'Zero all injured rating for schedule scrubbing
            glPitchersDB(p).InjAdj = glPitchersDB(p).InjRating
            glPitchersDB(p).ODR = False
            glPitchersDB(p).ReplacedBy = 0
            glPitchersDB(p).TradeG = 0
            For i = 1 To 200
                If glPitchersDB(p).Team > 0 Then
                    If glTeamGamesDB(glPitchersDB(p).Team).Games(i) > 0 Then
                        If glPitchersDB(p).Profile.INJ(i, 0) Then
                            glPitchersDB(p).InjAdj -= 1
                        End If
                        If glPitchersDB(p).Profile.INJ(i, 0) <> 1 Then
                            glPitchersDB(p).TradeG += 1
                        End If
                    End If
                End If
            Next
        Next
    End Sub
    ''' <summary>
    ''' Applies the ODR flags chosen by SetODR to the day codes from slot iStartG through slot 200,
    ''' for team iT, or for every team when iT is 0. Non-ODR players have code 0 turned into 2, and
    ''' ODR players have code 2 turned back into 0. Re-running after a new selection therefore swaps
    ''' players in and out without touching code 1 or any other code. Slots before iStartG are left
    ''' as they are.
    ''' </summary>
    Public Sub SetRoster25(ByVal iT As Integer, ByVal iStartG As Integer)
        Dim i As Integer, J As Integer
        Dim Max As Integer
        Max = glBattersDB.Count - 1
        For i = 1 To Max
            ' Team 0 batters are skipped, because their slots are looked up in glTeamGamesDB by
            ' Team.
            If glBattersDB(i).Team > 0 Then
                If Not glBattersDB(i).ODR And ((glBattersDB(i).Team = iT) Or iT = 0) Then
                    For J = iStartG To 200
                        If glTeamGamesDB(glBattersDB(i).Team).Games(J) > 0 Then
                            If glBattersDB(i).Profile.INJ(J, 0) = 0 Then
                                glBattersDB(i).Profile.INJ(J, 0) = 2
                            End If
                        End If
                    Next
                End If
                If glBattersDB(i).ODR And ((glBattersDB(i).Team = iT) Or iT = 0) Then
                    For J = iStartG To 200
                        If glTeamGamesDB(glBattersDB(i).Team).Games(J) > 0 Then
                            ' Only code 2 is restored to 0, so a chosen player who is coded 1 in a
                            ' slot stays coded 1 there.
                            If glBattersDB(i).Profile.INJ(J, 0) = 2 Then
                                glBattersDB(i).Profile.INJ(J, 0) = 0
                            End If
                        End If
                    Next
                End If
            End If
        Next
        'do pitchers here
        Max = glPitchersDB.Count - 1
        For i = 1 To Max
            ' Team > 0 is tested in the same condition, so pitchers without a team are left out of
            ' the marking pass.
            If (Not glPitchersDB(i).ODR And ((glPitchersDB(i).Team = iT) Or iT = 0) And (glPitchersDB(i).Team > 0)) Then
                For J = iStartG To 200
                    If glTeamGamesDB(glPitchersDB(i).Team).Games(J) > 0 Then
                        If glPitchersDB(i).Profile.INJ(J, 0) = 0 Then
                            glPitchersDB(i).Profile.INJ(J, 0) = 2
                        End If
                    End If
                Next
            End If
        Next
        Max = glPitchersDB.Count - 1
        For i = 1 To Max
            If glPitchersDB(i).ODR And ((glPitchersDB(i).Team = iT) Or iT = 0) Then
                For J = iStartG To 200
                    If glTeamGamesDB(glPitchersDB(i).Team).Games(J) > 0 Then
                        If glPitchersDB(i).Profile.INJ(J, 0) = 2 Then
                            glPitchersDB(i).Profile.INJ(J, 0) = 0
                        End If
                    End If
                Next
            End If
        Next
    End Sub
    ''' <summary>
    ''' Sets InjRating and InjAdj for every player from season totals. It then subtracts one from
    ''' InjAdj for each of the team's first Games(0) slots that is scheduled and coded exactly 1;
    ''' code 2 days do not lower it here.
    ''' </summary>
    Public Sub Set25Inj(ByVal iT As Integer)
        Dim Max As Integer, i As Integer, iTG As c_TGames_COL, G1 As Integer, J As Integer, PA As Integer
        Dim Temp As Integer
        Max = glBattersDB.Count - 1
        For i = 1 To Max
            If glBattersDB(i).Team > 0 Then
                ' For batters, both values start at Games minus Real_T(1); for example, 162 and
                ' 150 give 12. InjRating stays there, while InjAdj drops once per code-1 slot.
                glBattersDB(i).InjAdj = (glBattersDB(i).Games - glBattersDB(i).Stats.Real_T(1))
                glBattersDB(i).InjRating = (glBattersDB(i).Games - glBattersDB(i).Stats.Real_T(1))
                iTG = glTeamGamesDB(glBattersDB(i).Team)
                '1/1/8,Changed Index to exclude DBs
                G1 = iTG.Games(0)
                ' This pass stops at Games(0) slots, while ClearRoster25 and SetRoster25 walk all
                ' 200.
                For J = 1 To G1
                    If (iTG.Games(J) > 0) Then
                        If glBattersDB(i).Profile.INJ(J, 0) = 1 Then
                            glBattersDB(i).InjAdj -= 1
                        End If
                    End If
                Next
                iTG = Nothing
            End If
        Next
        Max = glPitchersDB.Count - 1
        For i = 1 To Max
            ' Temp is five times Real_T(4), or four times when EarlyRestChart is set, plus 1.5
            ' times the gap Real_T(3) - Real_T(4). Storing into an Integer rounds, with halves
            ' going to the even integer. Example: Real_T(4) 30 and Real_T(3) 34 give 150 + 6 =
            ' 156, so Games 162 leaves 6; with EarlyRestChart, 120 + 6 = 126 leaves 36.
            Temp = 5 * glPitchersDB(i).Stats.Real_T(4)
            If glSeasonOptions.EarlyRestChart Then
                Temp = 4 * glPitchersDB(i).Stats.Real_T(4)
            End If
            Temp = Temp + (glPitchersDB(i).Stats.Real_T(3) - glPitchersDB(i).Stats.Real_T(4)) * 1.5

            ' Pitchers without a team also get InjAdj and InjRating; only the slot count below
            ' needs Team > 0.
            glPitchersDB(i).InjAdj = glPitchersDB(i).Games - Temp
            glPitchersDB(i).InjRating = glPitchersDB(i).Games - Temp
            If glPitchersDB(i).InjRating < 0 Then
                glPitchersDB(i).InjRating = glPitchersDB(i).InjRating
            End If
            If glPitchersDB(i).Team > 0 Then
                iTG = glTeamGamesDB(glPitchersDB(i).Team)
                '1/1/8,Changed Index to exclude DBs
                G1 = iTG.Games(0)
                For J = 1 To G1
                    If (iTG.Games(J) > 0) Then
                        If glPitchersDB(i).Profile.INJ(J, 0) = 1 Then
                            glPitchersDB(i).InjAdj -= 1
                        End If
                    End If
                Next
                iTG = Nothing
            End If
        Next
    End Sub
    ''' <summary>
    ''' Returns the roster limit for the game at slot iG of team iT by comparing that game's month
    ''' and day with two optional cut-over dates. RL0 is the base. Each later phase applies only
    ''' when its month, day and limit are all positive. Phase 2 is checked last, so it wins when
    ''' both dates have passed. Only month and day are compared, so the phases follow calendar order
    ''' within a year.
    ''' </summary>
    Public Function fGetRosterLimit(ByVal iT As Integer, ByVal iG As Integer)

        Dim R25 As Integer
        Dim D1 As c_ScheduleDB
        R25 = glSeasonOptions.RL0
        ' iG is a slot index; the slot's value is the schedule id whose date decides the phase.
        D1 = glScheduleDB(glTeamGamesDB(iT).Games(iG)) 'is the scheduled game

        'determine season phase
        If glSeasonOptions.RLM1 > 0 And glSeasonOptions.RLD1 > 0 And glSeasonOptions.RL1 > 0 Then
            ' And binds tighter than Or, so this reads as a month after RLM1, or the same month on
            ' or after day RLD1. Example: RLM1 9, RLD1 1 and RL1 40 give 40 for a September 1 game
            ' and RL0 for August 31.
            If D1.Month > glSeasonOptions.RLM1 Or D1.Month = glSeasonOptions.RLM1 And D1.Day >= glSeasonOptions.RLD1 Then
                R25 = glSeasonOptions.RL1
            End If
        End If
        If glSeasonOptions.RLM2 > 0 And glSeasonOptions.RLD2 > 0 And glSeasonOptions.RL2 > 0 Then
            If D1.Month > glSeasonOptions.RLM2 Or D1.Month = glSeasonOptions.RLM2 And D1.Day >= glSeasonOptions.RLD2 Then
                R25 = glSeasonOptions.RL2
            End If
        End If
        D1 = Nothing
        Return R25
    End Function
    ''' <summary>
    ''' Chooses team iT's active roster for slot iG. It marks ODR on the chosen batter records and
    ''' the paired pitcher records, and appends each pick to the team's log through ODRBatter.
    ''' Pitchers come first: one closer, up to five with starts, up to four without, then any others
    ''' until the pitcher target is met. Position players follow: first those covering empty
    ''' fielding positions 2 to 9, then the best at thinly covered positions, then leadoff-level
    ''' batters, then the best at the weakest position, and finally players in list order until the
    ''' limit. Only players not coded 1 in slot iG are candidates.
    ''' </summary>
    Public Sub SetODR(ByVal iT As Integer, ByVal iG As Integer)

        Dim RCount As Integer, PODrCount As Integer
        ' POsBest(pos, 0) counts the chosen players covering a position, and POsBest(pos, 1) sums
        ' their ratings there. TBest(1), TBest(2) and TBest(5) count the starters, relievers and
        ' closer picked. ODR lists chosen batter indices in pick order, with ODRChanges as its
        ' length.
        Dim POsBest(10, 2) As Integer, PCount As Integer(), TBest(6) As Integer, ODRCount As Integer
        Dim ODR(60) As Integer, ODRChanges As Integer
        ReDim PCount(0)
        Dim PodrP() As Integer, PodrB() As Integer
        ReDim PodrP(0)
        ReDim PodrB(0)
        Dim RosterLim As Integer, MinOdr As Integer, Rdiff As Integer, Pitchers As Integer
        Dim i As Integer, J As Integer, Jp As Integer, ii As Integer
        Dim PosCount As Integer
        RosterLim = fGetRosterLimit(iT, iG)
        'don't allow scheduled rest to occur when more than 4 pitchers on roster (25-5)
        'if pitchers = 5 and 81 games are played ... 1 player is taken from those that are not on the active roster
        'if pitchers are 5 and 83 games played ... 2 players are taken
        'if pitchers are 5 and 82 games played via a rainout ... 1 player is taken on that rainout day only
        'if pitchers = 4 and 81 games played ... 2 players are taken
        Rdiff = RosterLim - 25
        MinOdr = glSeasonOptions.Roster25P
        If MinOdr = 0 Then
            MinOdr = 10
        End If
        ' The pitcher target is Roster25P (10 when unset) plus one third of the limit beyond 25,
        ' rounded. Example: limit 25 gives 10, limit 40 gives 10 + 5 = 15, limit 28 gives 11, and
        ' limit 24 gives CInt(9.67) = 10.
        Pitchers = CInt(MinOdr + Rdiff / 3)

        'Set Designated Replacement as Non-Injured and JR
        For i = 1 To glBattersDB.Count - 1

            ' This team's flags are cleared first so the selection starts fresh; every later step
            ' only sets flags to True.
            With glBattersDB(i)
                If .Team = iT Then .ODR = False
            End With
        Next

        For i = 1 To glPitchersDB.Count - 1
            With glPitchersDB(i)
                If .Team = iT Then .ODR = False
            End With
        Next


        'exclude designated replacement 
        For i = 1 To glBattersDB.Count - 1
            With glBattersDB(i)
                If .Team = iT Then
                    ' Every batter record of the team not coded 1 in this slot becomes a candidate
                    ' in PCount. Those whose UID maps back to a pitcher of this team in one of six
                    ' slots also get a pair, with the pitcher index in PodrP and the batter index
                    ' in PodrB at the same position. This lets a pitcher's pick be mirrored on
                    ' both records; only the first matching slot is used.
                    If .Profile.INJ(iG, 0) <> 1 Then
                        RCount += 1
                        ReDim Preserve PCount(RCount)
                        PCount(RCount) = i
                        For Jp = 0 To 5
                            If glUIDDB(.UID).ReverseID_PT(Jp) = iT Then
                                PODrCount += 1
                                ReDim Preserve PodrP(PODrCount)
                                PodrP(PODrCount) = glUIDDB(.UID).ReverseID_PID(Jp)
                                ReDim Preserve PodrB(PODrCount)
                                PodrB(PODrCount) = i
                                Exit For
                            End If
                        Next
                    End If

                End If
            End With
        Next

        'calculate max odr
        Rdiff = RCount - PODrCount

        ' Rdiff now counts candidates without a pitcher link. The target is capped at the pitchers
        ' available, then raised when non-pitchers alone cannot fill the rest of the roster.
        ' Example: limit 25 and 26 candidates, 14 of them pitchers, leave Rdiff 12, which is below
        ' 25 - 10, so the target becomes 13.
        If PODrCount < Pitchers Then Pitchers = PODrCount

        If Rdiff < (RosterLim - Pitchers) Then Pitchers = RosterLim - Rdiff


        Dim ODRRCount As Integer, ODRPCount As Integer
        ODRRCount = 0
        ODRPCount = 0
        If glTeamsDB(iT).Name = "Kansas City" Then ODRPCount = 0
        ' Among unselected pitchers that fISCloser accepts, the one with the highest ScaleIP is
        ' taken. The bar starts at 0, so a pitcher with ScaleIP 0 is never chosen, and at most one
        ' closer is picked.
        For Jp = 1 To PODrCount
            With glPitchersDB(PodrP(Jp))
                If Not .ODR Then
                    If fISCloser(PodrP(Jp)) Then
                        If .Profile.ScaleIP > ODRRCount Then
                            ODRRCount = .Profile.ScaleIP
                            ODRPCount = Jp
                        End If
                    End If
                End If
            End With
        Next
        ' Every pick follows the same steps: record it in ODR, log it, flag the batter record,
        ' bump the tally, and flag the paired pitcher record.
        If ODRPCount > 0 Then
            ODRChanges += 1
            ODR(ODRChanges) = PodrB(ODRPCount)
            ODRBatter(iT, ODR(ODRChanges), ODRChanges)
            glBattersDB(ODR(ODRChanges)).ODR = True
            TBest(5) += 1
            ODRCount += 1
            glPitchersDB(PodrP(ODRPCount)).ODR = True
        End If

        Dim pip As Single, imp As Single, ipg As Single, i_p As Integer
        Dim BestIP As Integer, BestIPp As Integer

        BestIP = 0
        BestIPp = 0
        ' Repeatedly takes the unselected pitcher with ScaleGS above 0 and the highest getODRIP
        ' value. It stops at five such picks, when no pitchers remain, when the pitcher target is
        ' reached, or when no candidate has a positive value.
        If PODrCount - ODRCount > 0 Then
            Do
                BestIP = 0
                BestIPp = 0
                For i_p = 1 To PODrCount
                    With glPitchersDB(PodrP(i_p))
                        If Not .ODR Then
                            If .Profile.ScaleGS > 0 Then
                                pip = getODRIP(PodrP(i_p), iT)
                                ' pip is Single but BestIP is Integer, so the stored best is
                                ' rounded; ties keep the earlier pitcher in PodrP order.
                                If pip > BestIP Then
                                    BestIP = pip
                                    BestIPp = i_p
                                End If
                            End If
                        End If
                    End With

                Next

                If BestIPp > 0 Then
                    ODRChanges += 1
                    ODR(ODRChanges) = PodrB(BestIPp)
                    ODRBatter(iT, ODR(ODRChanges), ODRChanges)
                    glBattersDB(ODR(ODRChanges)).ODR = True
                    TBest(1) += 1
                    ODRCount += 1
                    glPitchersDB(PodrP(BestIPp)).ODR = True
                End If
            Loop Until TBest(1) = 5 Or PODrCount - ODRCount = 0 Or ODRCount = Pitchers Or BestIPp = 0
        End If

        ' Pitchers with ScaleGS of 0 are ranked the same way, at most four of them, and only while
        ' pitchers remain and the target is not yet met.
        If PODrCount - ODRCount > 0 And ODRCount < Pitchers Then
            BestIPp = 0
            Do
                BestIP = 0
                BestIPp = 0
                For i_p = 1 To PODrCount
                    With glPitchersDB(PodrP(i_p))
                        If Not .ODR Then
                            If .Profile.ScaleGS = 0 Then
                                imp = getODRIP(PodrP(i_p), iT)
                                If imp > BestIP Then
                                    BestIP = imp
                                    BestIPp = i_p
                                End If
                            End If
                        End If
                    End With
                Next

                If BestIPp > 0 Then
                    ODRChanges += 1
                    ODR(ODRChanges) = PodrB(BestIPp)
                    ODRBatter(iT, ODR(ODRChanges), ODRChanges)
                    glBattersDB(ODR(ODRChanges)).ODR = True
                    TBest(2) += 1
                    ODRCount += 1
                    glPitchersDB(PodrP(BestIPp)).ODR = True
                End If
            Loop Until TBest(2) = 4 Or PODrCount - ODRCount = 0 Or BestIPp = 0 Or ODRCount = Pitchers
        End If

        ' Any remaining pitcher is ranked by getODRIP regardless of starts, until the target is
        ' met or the supply runs out.
        If PODrCount - ODRCount > 0 And ODRCount < Pitchers Then
            Dim ODRStp As Boolean = False
            Do
                ODRStp = False
                BestIP = 0
                BestIPp = 0
                For i_p = 1 To PODrCount
                    With glPitchersDB(PodrP(i_p))
                        If Not .ODR Then
                            ipg = getODRIP(PodrP(i_p), iT)
                            If ipg > BestIP Then
                                BestIP = ipg
                                BestIPp = i_p
                            End If
                        End If
                    End With
                Next
                If BestIPp > 0 Then
                    ODRChanges += 1
                    ODRStp = True
                    ODR(ODRChanges) = PodrB(BestIPp)
                    ODRBatter(iT, ODR(ODRChanges), ODRChanges)
                    glBattersDB(ODR(ODRChanges)).ODR = True
                    ODRCount += 1
                    glPitchersDB(PodrP(BestIPp)).ODR = True
                End If
            Loop Until PODrCount - ODRCount = 0 Or ODRCount = Pitchers Or ODRStp = False Or BestIPp = 0
        End If

        ' Tallies positions 1 to 10 over every pick so far. Position 10 is counted for everyone;
        ' the others count only where Fielding(J).Def is positive, and ScaleFG(J) is added to that
        ' position's sum.
        For i = 1 To ODRChanges
            With glBattersDB(ODR(i))

                For J = 1 To 10  'determine is there are two 1B designated starters
                    If J = 10 Then
                        POsBest(J, 0) += 1
                        POsBest(J, 1) += .Profile.ScaleFG(J)  'should make adjustment for dh
                    ElseIf .Fielding(J).Def > 0 Then
                        POsBest(J, 0) += 1
                        POsBest(J, 1) += .Profile.ScaleFG(J)
                    End If
                Next
            End With
        Next

        Dim BestF As Integer, BestFp As Integer, sFbest As Integer, StatID As Integer
        ii = 9
        ' For each position 2 to 9 that no chosen player can play, the best unselected candidate
        ' with a positive Def there is added. The score is ScaleFG(J), less Data(10, 0) of the
        ' player's fielding stat record for this team and position when one exists, then scaled by
        ' games over TradeG. BestF starts at -999, so a negative score can still win. These picks
        ' are not added to POsBest.
        For J = 2 To 9
            If POsBest(J, 0) = 0 Then

                BestF = -999
                BestFp = 0
                For i = 1 To RCount
                    With glBattersDB(PCount(i))
                        If Trim(.sName) = "Crisp" And J = 8 Then J = J
                        If Not .ODR Then
                            If .Fielding(J).Def > 0 Then
                                sFbest = .Profile.ScaleFG(J)

                                StatID = GetStatIDFT(.UID, iT, J)
                                If StatID > 0 Then
                                    If J = 10 Then

                                    Else
                                        sFbest = sFbest - glPTStatsF(StatID).Data(10, 0)

                                    End If
                                End If
                                If .TradeG > 0 Then
                                    ' Example: a score of 60 for a player with TradeG 81 on a team
                                    ' with 162 games becomes 120, so partial-season players are
                                    ' compared at a full-season rate; TradeG 0 skips the scaling.
                                    sFbest = sFbest * (glTeamGamesDB(iT).Games(0) / .TradeG)
                                End If
                                If sFbest > BestF Then

                                    BestF = sFbest
                                    BestFp = PCount(i)
                                End If
                            End If
                        End If
                    End With
                Next
                If BestFp > 0 Then
                    ODRChanges += 1
                    ODR(ODRChanges) = BestFp
                    ODRBatter(iT, BestFp, ODRChanges)
                    glBattersDB(BestFp).ODR = True
                End If
            End If
        Next
        ' ii is the last position considered; position 10 is included only when the team's DH
        ' setting is 1.
        If glTeamsDB(iT).DH = 1 Then ii = 10
        Dim UGames As Integer
        UGames = glSeasonOptions.Usage_Games
        If UGames = 0 Then
            UGames = glTeamGamesDB(iT).Games(0)
        End If
        If UGames < 150 Then UGames = 150

        Dim TBestFp(10) As Integer, TBestF(10) As Integer
        For J = 2 To ii

            ' For positions covered by fewer than three chosen players, this finds the unselected
            ' candidate with the highest score, computed as above. TBestF starts at 0, so only
            ' positive scores are kept, and no Def check is made here. One player can be best at
            ' several positions.
            If POsBest(J, 0) < 3 Then
                For i = 1 To RCount
                    With glBattersDB(PCount(i))
                        If Trim(.sName) = "Crisp" And J = 8 Then J = J
                        If Not .ODR Then

                            sFbest = .Profile.ScaleFG(J)
                            StatID = GetStatIDFT(.UID, iT, J)
                            If StatID > 0 Then
                                If J = 10 Then

                                Else
                                    sFbest = sFbest - glPTStatsF(StatID).Data(10, 0)
                                End If

                            End If
                            If .TradeG > 0 Then
                                sFbest = sFbest * (glTeamGamesDB(iT).Games(0) / .TradeG)
                            End If
                            If sFbest > TBestF(J) Then
                                TBestF(J) = sFbest
                                TBestFp(J) = PCount(i)
                            End If
                        End If
                    End With

                Next
            End If
        Next


        ' When the picks already reach the limit, the only remaining step is copying batter flags
        ' to the paired pitcher records; the same step ends each later branch.
        If ODRChanges >= RosterLim Then
            For i = 1 To PODrCount
                If glBattersDB(PodrB(i)).ODR Then glPitchersDB(PodrP(i)).ODR = True
            Next
        Else
            For J = 2 To ii

                If TBestFp(J) > 0 Then
                    ' A player who is best at more than one position is added only once. After the
                    ' add, the player's adjusted score at each position 1 to 10 that is positive
                    ' goes into POsBest, and the loop stops as soon as the limit is met.
                    If Not glBattersDB(TBestFp(J)).ODR Then
                        ODRChanges += 1
                        ODR(ODRChanges) = TBestFp(J)
                        ODRBatter(iT, TBestFp(J), ODRChanges)
                        glBattersDB(TBestFp(J)).ODR = True
                        PosCount = 1
                        Do

                            sFbest = glBattersDB(TBestFp(J)).Profile.ScaleFG(PosCount)
                            StatID = GetStatIDFT(glBattersDB(TBestFp(J)).UID, iT, PosCount)
                            If StatID > 0 Then
                                If PosCount = 10 Then

                                Else
                                    sFbest = sFbest - glPTStatsF(StatID).Data(10, 0)
                                End If

                            End If
                            If glBattersDB(TBestFp(J)).TradeG <> 0 Then sFbest = sFbest * (glTeamGamesDB(iT).Games(0) / glBattersDB(TBestFp(J)).TradeG)
                            If sFbest > 0 Then
                                POsBest(PosCount, 0) += 1
                                POsBest(PosCount, 1) += sFbest

                            End If
                            PosCount += 1
                        Loop Until PosCount > 10
                        If ODRChanges = RosterLim Then Exit For
                    End If
                End If
            Next

            Dim PosP(10) As Boolean
            Dim Poslt2, Poslt1 As Integer
            Poslt2 = 0
            Poslt1 = 0

            If POsBest(2, 0) < 3 Then Poslt1 = Poslt1

            If ODRChanges >= RosterLim Then
                For i = 1 To PODrCount
                    If glBattersDB(PodrB(i)).ODR Then glPitchersDB(PodrP(i)).ODR = True
                Next
            Else
                Dim iLead, iGd, iWD As Integer
                iLead = 0
                iGd = 0
                ' iWD is the team's game count less the wins and losses in glStandingsDB. An
                ' unselected candidate is added when ScaleFG(0), less Data(3, 0, 0) of the batting
                ' stat record and scaled by games over TradeG, reaches 90 percent of iWD. Example:
                ' 162 games at 40-35 give iWD 87 and a bar of 78.3. These adds do not change
                ' POsBest.
                iWD = glTeamGamesDB(iT).Games(0) - glStandingsDB(iT).W - glStandingsDB(iT).L
                For i = 1 To RCount
                    With glBattersDB(PCount(i))
                        If Trim(.sName) = "Crisp" Then iLead = iLead
                        If Not .ODR Then
                            sFbest = .Profile.ScaleFG(0)
                            'determine if player can provide leadoff...... need to know roster games for team
                            StatID = GetStatIDBT(.UID, iT)
                            If StatID > 0 Then
                                sFbest = sFbest - glPTStatsB(StatID).Data(3, 0, 0)
                            End If

                            If .TradeG > 0 Then
                                sFbest = sFbest * ((glTeamGamesDB(iT).Games(0) / .TradeG))
                            End If
                            If sFbest >= (iWD * 0.9) Then
                                ODRChanges += 1
                                ODR(ODRChanges) = PCount(i)
                                ODRBatter(iT, PCount(i), ODRChanges)
                                glBattersDB(PCount(i)).ODR = True

                            End If

                        End If
                    End With
                    ' Checking after each candidate stops the adds exactly at the limit.
                    If ODRChanges = RosterLim Then Exit For

                Next

                If ODRChanges >= RosterLim Then
                    For i = 1 To PODrCount
                        If glBattersDB(PodrB(i)).ODR Then glPitchersDB(PodrP(i)).ODR = True
                    Next
                Else
                    Dim PosBestCount As Integer, PosBestP As Integer, BestRp As Integer, BestRv As Integer
                    Dim LeadOff As Boolean
                    ' Each round picks the weakest position among 2 to ii not yet marked
                    ' exhausted, meaning the one with the lowest summed rating. A position with
                    ' fewer than two chosen players is taken whenever the scan reaches it, though
                    ' a later position can still replace it. Starting the bar at 10000 lets the
                    ' first open position be chosen.
                    Do
                        PosBestCount = 10000
                        PosBestP = 0
                        For PosCount = 2 To ii
                            If Not PosP(PosCount) Then
                                If POsBest(PosCount, 1) < PosBestCount Or POsBest(PosCount, 0) < 2 Then
                                    PosBestCount = POsBest(PosCount, 1)
                                    PosBestP = PosCount
                                End If
                            End If
                        Next

                        ' When position 10 comes up a second time, ii drops to 9, so the DH is
                        ' left out of later scans.
                        If PosBestP = 10 Then
                            Poslt1 += 1
                            If Poslt1 = 2 Then
                                ii = 9
                            End If
                        End If

                        LeadOff = False
                        BestRp = 0
                        BestRv = 0
                        ' The candidate for that position is the one with the highest score above
                        ' 0, computed as in the earlier steps. The chosen player's raw ScaleFG at
                        ' every position 1 to 10 that is positive is added to POsBest, which
                        ' raises those sums for the next round.
                        For i = 1 To RCount
                            With glBattersDB(PCount(i))
                                If Trim(.sName) = "Crisp" And PosBestP = 8 Then BestRp = BestRp
                                If Not .ODR Then
                                    sFbest = .Profile.ScaleFG(PosBestP)
                                    If sFbest > 0 Then
                                        StatID = GetStatIDFT(.UID, iT, PosBestP)
                                        If StatID > 0 Then
                                            If PosBestP = 10 Then

                                            Else
                                                sFbest = sFbest - glPTStatsF(StatID).Data(10, 0)
                                            End If

                                        End If
                                        If .TradeG > 0 Then sFbest = sFbest * ((glTeamGamesDB(iT).Games(0) / .TradeG))
                                    End If
                                    If sFbest > BestRv Then
                                        BestRv = sFbest
                                        BestRp = PCount(i)
                                    End If
                                End If
                            End With
                        Next

                        If BestRp > 0 Then
                            ODRChanges += 1
                            ODR(ODRChanges) = BestRp
                            ODRBatter(iT, BestRp, ODRChanges)
                            glBattersDB(BestRp).ODR = True
                            For PosCount = 1 To 10
                                If glBattersDB(BestRp).Profile.ScaleFG(PosCount) > 0 Then
                                    POsBest(PosCount, 0) += 1
                                    POsBest(PosCount, 1) += glBattersDB(BestRp).Profile.ScaleFG(PosCount)
                                End If
                            Next
                        Else
                            ' When no candidate is found, the position is marked so the scan skips
                            ' it. The loop ends at the limit, when every candidate has been
                            ' chosen, or once eight positions are exhausted.
                            PosP(PosBestP) = True
                            Poslt2 += 1
                        End If
                    Loop Until ODRChanges = RosterLim Or RCount - ODRChanges = 0 Or Poslt2 = 8

                    ' Any remaining spots are filled with unselected candidates in list order,
                    ' skipping those whose Real_T(1) is negative, until the limit is reached.
                    If ODRChanges < RosterLim Then
                        Dim iPlayed As Integer
                        For i = 1 To RCount
                            With glBattersDB(PCount(i))
                                If Not .ODR Then
                                    iPlayed = .Stats.Real_T(1)
                                    If Not (iPlayed < 0) Then
                                        ODRChanges += 1
                                        ODR(ODRChanges) = PCount(i)
                                        ODRBatter(iT, PCount(i), ODRChanges)
                                        glBattersDB(PCount(i)).ODR = True
                                    End If
                                End If
                            End With
                            If ODRChanges = RosterLim Then Exit For
                        Next
                    End If

                    ' Pitcher records follow their paired batter records, so a pair whose batter
                    ' was chosen in a position step is flagged on the pitcher side too; flags are
                    ' only set here, never cleared.
                    For i = 1 To PODrCount
                        If glBattersDB(PodrB(i)).ODR Then glPitchersDB(PodrP(i)).ODR = True
                    Next
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Returns ScaleIP scaled by team games over TradeG when TradeG is positive, rounded to an
    ''' Integer. Example: ScaleIP 180 with 162 games and TradeG 81 gives 360.
    ''' </summary>
    Public Function getODRIP(ByVal pID As Integer, ByVal iT As Integer) As Integer
        With glPitchersDB(pID)
            getODRIP = .Profile.ScaleIP
            If .TradeG > 0 Then getODRIP = getODRIP * (glTeamGamesDB(iT).Games(0) / .TradeG)
        End With
    End Function
    ''' <summary>
    ''' Searches the six team slots of the UID record for team iT and returns the batting stat index
    ''' stored beside the match, or 0 when none matches. SetODR adjusts ratings only when the result
    ''' is positive.
    ''' </summary>
    Public Function GetStatIDBT(ByVal iUID As Integer, ByVal iT As Integer) As Integer
        Dim i As Integer, Index As Integer = 0
        GetStatIDBT = 0
        For i = 0 To 5
            With glUIDDB(iUID)
                If .TeamBT(i) = iT Then
                    Index = .TeamBS(i)
                    Exit For
                End If
            End With
        Next
        GetStatIDBT = Index
    End Function
    ''' <summary>
    ''' Does the same search per fielding position; position 10 always gives 0, so no fielding
    ''' adjustment is ever made for it.
    ''' </summary>
    Public Function GetStatIDFT(ByVal iUID As Integer, ByVal iT As Integer, ByVal iPos As Integer) As Integer
        Dim i As Integer, Index As Integer = 0
        GetStatIDFT = 0
        If iPos = 10 Then Exit Function
        For i = 0 To 5
            With glUIDDB(iUID)
                If .TeamFT(i, iPos) = iT Then
                    Index = .TeamFS(i, iPos)
                    Exit For
                End If
            End With
        Next
        GetStatIDFT = Index
    End Function
    ''' <summary>
    ''' Appends one line per pick to the team's ODR text file under the season's Test folder,
    ''' through WriteTest. The line holds the pick number, then cName and sName joined by a space,
    ''' then FieldG for positions 1 to 10, all comma separated.
    ''' </summary>
    Public Sub ODRBatter(ByVal iT As Integer, ByVal iBestF As Integer, ByVal No As Integer)
        Dim OutFile As String
        OutFile = (glUserPath & "Seasons\" & glYear & "\Test\" & Trim(glTeamsDB(iT).Name) & "_ODR.txt")
        Dim j As Integer, Str As String
        With glBattersDB(iBestF)
            Str = Format(No) & "," & Trim(.cName) & " " & Trim(.sName)
            For j = 1 To 10
                Str += "," & Format(.Stats.FieldG(j))
            Next
        End With
        WriteTest(OutFile, Str)
    End Sub
End Module
