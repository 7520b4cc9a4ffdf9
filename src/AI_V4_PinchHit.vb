''' <summary>
''' Decides whether the computer manager sends up a pinch hitter for the current batter in the
''' running game. When glAI.Use is set the whole decision goes to AI_PinchHitV4_New instead. A
''' batter reported gone by fBatterGone is always replaced, and a pitcher batting in the pitcher
''' slot is left to fAI_PinchHit_Pitcher_V4. For any other batter it drops out early on a thin bench
''' or a never-sub flag, then weighs score margin, occupied bases, inning against NoInns and the
''' team's PHProfile to set bdo. A yes goes ahead only when fReplacementPos finds a bench player for
''' the batter's field position, or the late-inning rule for side 1 applies.
''' </summary>
Module AI_V4_PinchHit

    Public Sub AIPinchHitV4()

        If glAI.Use Then
            AI_PinchHitV4_New()
            Exit Sub
        End If

        ' A departed batter is replaced whatever the game situation, with none of the checks below
        ' applied.
        If fBatterGone() Then
            AI_Get_Pinch_Hitter(True, False, 3)
        Else

            Dim iDiff As Integer
            Dim iRISP As Integer
            Dim bdo As Boolean

            ' When the pitcher slot is up and the player there has POS 1, the pitcher routine
            ' decides, so the pitcher slot never reaches the situational logic in the Else branch.
            If glGame(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).BatterUp = glGame(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).PitcherSlot Then
                Dim iL As Integer = glGame(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).Lineup(glGame(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).BatterUp)

                If glGA(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).BatStats(iL).Field.POS = 1 Then

                    Dim bPinch As Boolean = fAI_PinchHit_Pitcher_V4()

                End If

            Else

                ' With fewer than two pinch hitters left on the batting team's bench, no pinch
                ' hitter is used.
                If fGetNoPinchHitters(glGame(glData.RTSGame).Bat) < 2 Then
                    Exit Sub
                End If

                ' NoSub(2) is checked against a left-handed pitcher and NoSub(1) against a
                ' right-handed one; a value of 1 keeps the batter in.
                Select Case fGetPitcherHand_New(0)

                    Case eHand.Left
                        If glBattersDB(fGetBatter(glGame(glData.RTSGame).Bat).ID).Profile.NoSub(2) = 1 Then
                            Exit Sub
                        End If

                    Case eHand.Right
                        If glBattersDB(fGetBatter(glGame(glData.RTSGame).Bat).ID).Profile.NoSub(1) = 1 Then
                            Exit Sub
                        End If

                End Select

                ' Positive when the batting team leads; e.g. batting team 2 and fielding team 5
                ' gives -3.
                iDiff = glGA(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).Score - glGA(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).Score
                iRISP = 0

                ' Counts every occupied base from first to third, so first base is included;
                ' runners on first and third give 2.
                For i = 1 To 3
                    If glGame(glData.RTSGame).Bases(i) > 0 Then
                        iRISP = iRISP + 1
                    End If
                Next

                bdo = False

                If iDiff < 0 Then

                    ' Trailing. Two innings before NoInns, a team with PHProfile 2 pinches when
                    ' the runners plus one cover the deficit, e.g. down 2 with one runner gives 1
                    ' - 2 + 1 = 0.
                    Select Case glGA(glData.RTSGame).inn_2020
                        Case Is = glGA(glData.RTSGame).NoInns - 2 '7th (8th Inning)

                            If iRISP + iDiff + 1 >= 0 Then
                                If glTeamsDB(glGA(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).id).Profile.PHProfile = 2 Then
                                    bdo = True
                                End If
                            End If

                        ' One inning before NoInns, PHProfile 2 needs two or more runners, while
                        ' any team pinches once the runners alone cover the deficit, e.g. down 1
                        ' with one runner gives 0.
                        Case Is = glGA(glData.RTSGame).NoInns - 1 '8th Inning

                            If iRISP > 1 Then
                                If glTeamsDB(glGA(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).id).Profile.PHProfile = 2 Then
                                    bdo = True
                                End If
                            End If

                            If iRISP + iDiff >= 0 Then
                                bdo = True
                            End If

                        ' From inning NoInns on, a positive PHProfile always pinches, -1 does so
                        ' within four runs, -2 within two, and any other profile when runners plus
                        ' margin exceed -5.
                        Case Is > glGA(glData.RTSGame).NoInns - 1 '9th Inning on

                            If glTeamsDB(glGA(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).id).Profile.PHProfile > 0 Then
                                bdo = True
                            ElseIf glTeamsDB(glGA(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).id).Profile.PHProfile = -1 Then
                                If iDiff > -5 Then
                                    bdo = True
                                End If
                            ElseIf glTeamsDB(glGA(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).id).Profile.PHProfile = -2 Then
                                If iDiff > -3 Then
                                    bdo = True
                                End If
                            Else

                                If iRISP + iDiff > -5 Then
                                    bdo = True

                                End If
                            End If

                    End Select

                Else
                    ' Tied or leading; e.g. tied with a runner on first one inning before NoInns
                    ' and PHProfile 0 gives a pinch hitter.
                    Select Case glGA(glData.RTSGame).inn_2020
                        Case Is = glGA(glData.RTSGame).NoInns - 2 '7th (8th Inning)

                            If iRISP > 1 Then
                                If glTeamsDB(glGA(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).id).Profile.PHProfile > 0 Then
                                    bdo = True
                                End If
                            End If

                        Case Is = glGA(glData.RTSGame).NoInns - 1 '8th Inning

                            If iRISP > 0 Then
                                If iDiff < 3 Then
                                    If glTeamsDB(glGA(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).id).Profile.PHProfile > -1 Then
                                        bdo = True
                                    End If
                                End If
                            End If

                        Case Is > glGA(glData.RTSGame).NoInns - 1 '9th Inning on

                            ' A negative profile needs a lead under two and a runner; a positive
                            ' one only a lead under two.
                            If glTeamsDB(glGA(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).id).Profile.PHProfile < 0 Then
                                If iDiff < 2 Then
                                    If iRISP > 0 Then
                                        bdo = True
                                    End If
                                End If
                            Else
                                If glTeamsDB(glGA(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).id).Profile.PHProfile > 0 Then
                                    If iDiff < 2 Then
                                        bdo = True
                                    End If
                                Else
                                    If iDiff < 2 Then
                                        If iRISP > 0 Then
                                            bdo = True
                                        End If
                                    End If
                                    ' A tie alone is enough for PHProfile 0, even with the bases
                                    ' empty.
                                    If iDiff = 0 Then
                                        bdo = True
                                    End If
                                End If
                            End If

                    End Select

                End If

                If bdo Then

                    Dim il As Integer = glGame(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).Lineup(glGame(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).BatterUp)

                    ' Only field positions below 11 are considered; fReplacementPos must then find
                    ' a bench player for that position, unless side 1 is batting past inning
                    ' NoInns - 1.
                    If glGA(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).BatStats(il).Field.POS < 11 Then
                        If (fReplacementPos(glGA(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).BatStats(il).Field.POS, glGame(glData.RTSGame).Bat, False)) Or (glGA(glData.RTSGame).inn_2020 > glGA(glData.RTSGame).NoInns - 1 And glGame(glData.RTSGame).Bat = 1) Then
                            AI_Get_Pinch_Hitter(False, False, 1)
                        End If
                    End If

                End If
            End If

        End If

    End Sub

    ''' <summary>
    ''' True at once for position 10; otherwise it scans BatRoster from index 1 to Count - 1 over
    ''' players not in the game with Pitcher = 0 and stops at the first one that qualifies, so False
    ''' means nobody on the bench did.
    ''' </summary>
    Public Function fReplacementPos(Pos As Integer, iT As Integer, Optional bAny As Boolean = False) As Boolean

        fReplacementPos = False

        If Pos = 10 Then
            fReplacementPos = True
        Else

            For iBatter = 1 To glGame(glData.RTSGame).glTeam(iT).BatRoster.Count - 1
                With glGame(glData.RTSGame).glTeam(iT).BatRoster(iBatter)
                    If .InGame = False Then
                        If .Pitcher = 0 Then

                            ' Each candidate is judged afresh; because the loop exits on the first
                            ' True, the reset only ever replaces a False.
                            fReplacementPos = False

                            ' With bAny any positive Def at the position qualifies; the checks
                            ' that follow can only add to a True, never undo it.
                            If bAny Then
                                If .Fielding(Pos).Def > 0 Then
                                    fReplacementPos = True
                                End If
                            End If

                            ' Past inning NoInns - 1 with side 1 batting and fGetLead negative,
                            ' any bench non-pitcher qualifies whatever his Def.
                            If glGA(glData.RTSGame).inn_2020 > glGA(glData.RTSGame).NoInns - 1 And glGame(glData.RTSGame).Bat = 1 And fGetLead() < 0 Then
                                fReplacementPos = True
                            End If
                            ' With the lead within one run, positions 3 to 6 accept a Def of 1 to 4
                            ' and the others need a Def above 1. With a larger margin, any Def
                            ' above 0 is accepted.
                            If Math.Abs(fGetLead()) <= 1 Then
                                Select Case Pos
                                    Case Is = 3, 4, 5, 6
                                        If .Fielding(Pos).Def > 0 And .Fielding(Pos).Def < 5 Then
                                            fReplacementPos = True
                                        End If
                                    Case Else
                                        If .Fielding(Pos).Def > 1 Then
                                            fReplacementPos = True
                                        End If
                                End Select
                            Else
                                ' Away from a one-run game any positive Def passes, e.g. a lead of
                                ' 3 accepts Def 1 at position 7, which a lead of 1 would reject.
                                If .Fielding(Pos).Def > 0 Then
                                    fReplacementPos = True
                                End If
                            End If

                        End If
                    End If
                End With

                ' The first qualifying bench player ends the search.
                If fReplacementPos = True Then
                    Exit For
                End If

            Next

        End If

    End Function

End Module
