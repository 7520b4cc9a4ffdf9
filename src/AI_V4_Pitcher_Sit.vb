' Decides, for the team in the field, whether its current pitcher should be taken out at the next
' chance, whether he should be pinch-hit for, and whether a setup man should be lined up.
' SitDownPitcher_V4 clears both flags and runs a chain of early exits: emergency pitcher, too few
' batters faced, no-hitter, and no batters-faced budget left. It then sets SitDownPitcher and
' PHForPitcher from the budget in BF1 and BFDif, the hook from fGetPitcherHook, the inning and the
' score. The flags and SetupPitcher stay in the shared game state for AutoSubPitcherStartV4 to act
' on, and OutputProfileSetup8 logs a chosen setup man.
Option Strict Off
Option Explicit On

Module AI_V4_Pitcher_Sit
    Public Sub SitDownPitcher_V4()

        Dim PitchTeam As Integer
        Dim ThisPitcher As c_PitchStats
        Dim BF1 As Integer
        Dim CurPitcherDif As Integer
        Dim PitchWithRunner As Integer
        Dim Year As Integer
        Dim tPReplace As Integer
        Dim iHook As Integer
        Dim ExpectedPitches As Integer
        Dim ExpectedPitchesOnB As Integer
        Dim BF2 As Integer
        Dim BF3 As Integer
        Dim OnBDigit As Integer
        Dim LateInn As Boolean
        Dim ThisSP As c_PitchersG
        Dim BPSP As Integer
        Dim NextSp As c_PitchInn
        Dim StartBonusCheck As Boolean

        ' The pitching team is the side not at bat; Bat is 0 or 1 here, so 1 - Bat picks the other
        ' Team entry.
        PitchTeam = 1 - glGame(glData.RTSGame).Bat

        ' Both decisions start cleared on every call, so each early exit below leaves the pitcher
        ' in with no pinch hitter asked for, unless a flag was set before that exit.
        glGame(glData.RTSGame).SitDownPitcher(PitchTeam) = False

        glGame(glData.RTSGame).PHForPitcher(PitchTeam) = False

        Call EHCheck()

        With glGA(glData.RTSGame).Team(PitchTeam).PitchStats(glGame(glData.RTSGame).Team(PitchTeam).PitcherUp)
            ' A ForcedB of -99 or less marks the pitcher Tired before the reset; either way
            ' ForcedB goes back to 0.
            If .ForcedB > -99 Then
                .ForcedB = 0
            Else
                .ForcedB = 0
                .Tired = True

            End If

        End With

        ThisPitcher = glGA(glData.RTSGame).Team(PitchTeam).PitchStats(glGame(glData.RTSGame).Team(PitchTeam).PitcherUp)
        ' A pitcher after the first whose BFOnB is 10 or more is sat at once when
        ' FindLastResortPitcherB returns a positive value, skipping every later check.
        If ThisPitcher.BFOnB >= 10 Then
            Dim iPID As Integer = glGame(glData.RTSGame).Team(PitchTeam).PitcherUp
            Dim ThisCP As c_PitchStats = glGA(glData.RTSGame).Team(PitchTeam).PitchStats(iPID)
            If glGame(glData.RTSGame).Team(PitchTeam).PitcherUp > 1 Then
                Dim BZ2 As Integer = FindLastResortPitcherB()
                If BZ2 > 0 Then
                    glGame(glData.RTSGame).SitDownPitcher(PitchTeam) = True
                    Exit Sub
                End If
            End If
            ThisCP = Nothing
        End If

        ' With no emergency pitcher available nobody could come in, so the pitcher stays; the
        ' diagnostic line is written only when fBFDanger is on.
        If FindEmergencyPitcher() = False Then
            If fBFDanger() = True Then
                TestOutputBFDanger("No Available Pitcher (Emergency) - Sit")
            End If
            Exit Sub

        End If

        ' LeadM is the negated fGetLead result; the setup and later-inning rules below test it
        ' against small ranges.
        Dim LeadM As Integer = -fGetLead()

        Dim LimitBFBackup As Integer = 0
        If glSeasonOptions.BF3 <> 0 Then LimitBFBackup = 2

        ' With BF3 set, a pitcher who has faced two or fewer batters is never sat here; without
        ' it, only one with no batters faced and no IP(0) is kept. Example: BF3 set, BF(0)=2,
        ' IP(0)=1 exits; BF3 clear, the same pitcher goes on.
        If ThisPitcher.BF(0) <= LimitBFBackup And (ThisPitcher.IP(0) = 0 Or LimitBFBackup = 2) Then
            Exit Sub
        End If


        'No Hitter - don't change
        If fNoHitter(PitchTeam) = True Then Exit Sub

        ' The Integer assignment of BF1 / 2 rounds half to even, so 5 becomes 2 and 7 becomes 4.
        BF1 = fBPPitcherInn(PitchTeam, False)
        'Halve the BFs if the team plays again today
        If glGame(glData.RTSGame).Team(PitchTeam).NextGameToday Then
            BF1 = BF1 / 2
        End If

        'THIS IS THE KEY CLAUSE
        Dim BFDif As Integer = glGame(glData.RTSGame).glTeam(PitchTeam).PitchRoster(ThisPitcher.id).BF - ThisPitcher.BF(0)
        If BFDif < 0 Then BFDif = 0
        BF1 = BF1 + BFDif
        'no BF left
        If BF1 = 0 Then
            If fBFDanger() = True Then
                TestOutputBFDanger("No Available Pitcher (BF Available) - Sit")
            End If
            Exit Sub
        End If

        iHook = fGetPitcherHook(PitchTeam)

        ' BF2 estimates batters still to face at four per inning: inn_2020 6 with NoInns 9 gives
        ' 12. Once inn_2020 reaches NoInns it stays 4, or 8 if the score is tied. When BF2 exceeds
        ' BF1 the hook is forced to 2.
        BF2 = 4
        If glGA(glData.RTSGame).inn_2020 < glGA(glData.RTSGame).NoInns Then
            BF2 = (glGA(glData.RTSGame).NoInns - glGA(glData.RTSGame).inn_2020) * 4
        Else
            If glGA(glData.RTSGame).Team(0).Score = glGA(glData.RTSGame).Team(1).Score Then
                BF2 = 8
            End If
        End If
        'Modification - if you can't make it through BF1 innings choose A CLOSER
        If BF2 > BF1 Then iHook = 2

        ' For the first pitcher with the BF option off, LateInn is also raised by inn_2020 + 1
        ' exceeding his roster Start with an earned run allowed, by the opponent reaching 6 runs,
        ' or by 4 earned runs. For any other pitcher LateInn comes only from Tired.
        Select Case glGame(glData.RTSGame).Team(PitchTeam).PitcherUp
            Case 1
                LateInn = ThisPitcher.Tired

                If glSeasonOptions.BF = False Then

                    'LATE INNING - rule out starters
                    If glGA(glData.RTSGame).inn_2020 + 1 > glGame(glData.RTSGame).glTeam(PitchTeam).PitchRoster(ThisPitcher.id).Start Then
                        If ThisPitcher.eR(0) > 0 Then
                            LateInn = True
                        End If
                    End If

                    If glGA(glData.RTSGame).Team(1 - PitchTeam).Score >= 6 Then
                        LateInn = True
                    End If

                    If ThisPitcher.eR(0) >= 4 Then
                        LateInn = True
                    End If

                End If

            Case Else
                LateInn = ThisPitcher.Tired
        End Select

        ' Built only for hook 2 and used only in the diagnostic below. Example: first pitcher,
        ' opponent BatterUp 3, roster BFBoost 0 gives 8 - 3 - 3 = 2.
        Dim ExpectedPitchesHook As Integer = 0
        If iHook = 2 Then
            ExpectedPitchesHook = 4
            If glGame(glData.RTSGame).Team(PitchTeam).PitcherUp = 1 Then
                ExpectedPitchesHook = 4 * 2
            End If

            If glGame(glData.RTSGame).Team(1 - PitchTeam).BatterUp < 5 Then
                ExpectedPitchesHook = ExpectedPitchesHook - 3
            End If
            If glGame(glData.RTSGame).glTeam(PitchTeam).PitchRoster(ThisPitcher.id).BFBoost = 0 And glGame(glData.RTSGame).Team(PitchTeam).PitcherUp = 1 Then
                ExpectedPitchesHook = ExpectedPitchesHook - 3
            End If

        End If

        ' Recomputed without the floor, so BFDif can be negative here. The start bonuses below are
        ' added to it before the pinch-hit and setup tests.
        BFDif = glGame(glData.RTSGame).glTeam(PitchTeam).PitchRoster(ThisPitcher.id).BF - ThisPitcher.BF(0)


        'Starter - if they are 0-0 give extra allowance.
        StartBonusCheck = False
        ' A pitcher after the first with a StarterIPAllowed limit is sat within 2 of it. For
        ' example, a limit of 5 with IP(0) 3 qualifies. This flag is set whether or not the
        ' LateInn branch runs.
        If glGame(glData.RTSGame).Team(PitchTeam).PitcherUp > 1 Then
            'GA.Team(PitchTeam).PitchStats(1) - if EH this should also be checked here for double switches

            If glGame(glData.RTSGame).glTeam(PitchTeam).PitchRoster(ThisPitcher.id).StarterIPAllowed > 0 Then
                If ThisPitcher.IP(0) + 2 >= glGame(glData.RTSGame).glTeam(PitchTeam).PitchRoster(ThisPitcher.id).StarterIPAllowed Then
                    glGame(glData.RTSGame).SitDownPitcher(PitchTeam) = True
                End If
            End If

        End If

        If LateInn = True Then
            glGame(glData.RTSGame).SitDownPitcher(PitchTeam) = True
            ' Under hook 2 a LateInn pitcher is kept while the opponent's BatterUp is 6, 7 or 8.
            If iHook = 2 And glGame(glData.RTSGame).Team(1 - PitchTeam).BatterUp > 5 And glGame(glData.RTSGame).Team(1 - PitchTeam).BatterUp < 9 Then

                glGame(glData.RTSGame).SitDownPitcher(PitchTeam) = False

            End If

            If glGame(glData.RTSGame).SitDownPitcher(PitchTeam) = False Then
                If fBFDanger() = True Then
                    TestOutputBFDanger("Late Hook Rule EP=" & Format(ExpectedPitchesHook) & ", OnB=" & Format(ThisPitcher.BFOnB_T))
                End If
            End If
        Else
            With ThisPitcher
                'Does this pitcher want to stay in even though he just came in?
                If glGame(glData.RTSGame).Team(PitchTeam).PitcherUp = 1 Then
                    ' A first pitcher whose fGetPitcher(PitchTeam, -1) record has BFBoost 1 or 2
                    ' and Year before 1990 stays in while his team leads before inning NoInns.
                    ' This exit happens before any pinch-hit or setup check.
                    If (fGetPitcher(PitchTeam, -1).BFBoost > 0 And fGetPitcher(PitchTeam, -1).BFBoost < 3) And fGetPitcher(PitchTeam, -1).Year < 1990 Then
                        If glGA(glData.RTSGame).inn_2020 < glGA(glData.RTSGame).NoInns Then
                            If glGA(glData.RTSGame).Team(PitchTeam).Score > glGA(glData.RTSGame).Team(1 - PitchTeam).Score Then
                                Exit Sub
                            End If
                        End If
                    End If
                End If

                If glGame(glData.RTSGame).Team(PitchTeam).PitcherUp = 1 Then

                    ' Under EH, a boosted first pitcher not yet BFBoostCheck-ed whose earned runs
                    ' are at most Int(Real_S(24)), raised to at least 3, gets StartBonus scaled by
                    ' (6 - BFBoost)/6 added to BFDif. Example: StartBonus 6 with BFBoost 3 adds 3.
                    If ThisPitcher.BFBoostCheck = False And glSeasonOptions.EH Then
                        Dim R0 As Integer = ThisPitcher.eR(0)
                        Dim SR As Integer = Int(glPitchersDB(glGame(glData.RTSGame).glTeam(PitchTeam).PitchRoster(ThisPitcher.id).MainID).Stats.Real_S(24))
                        If SR < 3 Then SR = 3
                        If glGame(glData.RTSGame).glTeam(PitchTeam).PitchRoster(ThisPitcher.id).BFBoost > 0 Then
                            If R0 <= SR Then
                                Dim StartBonus As Integer = glPitchersDB(glGame(glData.RTSGame).glTeam(PitchTeam).PitchRoster(ThisPitcher.id).MainID).StartBonus
                                Dim bb As Single = (6 - glGame(glData.RTSGame).glTeam(PitchTeam).PitchRoster(ThisPitcher.id).BFBoost) / 6
                                BFDif = BFDif + StartBonus * bb
                                StartBonusCheck = True
                            End If
                        End If
                    End If

                    ' If no bonus was added and he has allowed no runs, half his roster Start is
                    ' added instead, or half his StartBonus under EH with BFBoost 0. This makes a
                    ' scoreless first pitcher less likely to be pinch-hit for.
                    If ThisPitcher.r(0) = 0 And StartBonusCheck = False Then
                        Dim SB As Integer = glGame(glData.RTSGame).glTeam(PitchTeam).PitchRoster(ThisPitcher.id).Start
                        If glSeasonOptions.EH Then
                            If glGame(glData.RTSGame).glTeam(PitchTeam).PitchRoster(ThisPitcher.id).BFBoost = 0 Then
                                SB = glGame(glData.RTSGame).glTeam(PitchTeam).PitchRoster(ThisPitcher.id).StartBonus
                            End If
                        End If
                        BFDif = BFDif + SB / 2
                    End If

                    ' A low allowance turns his batting slot into a pinch-hit spot: hook 0 at
                    ' BFDif 2 or less, hook -1 at 3 or less. Other hooks never pinch-hit here.
                    Select Case iHook
                        Case 0
                            If BFDif <= 2 Then glGame(glData.RTSGame).PHForPitcher(PitchTeam) = True
                        Case -1
                            If BFDif <= 3 Then glGame(glData.RTSGame).PHForPitcher(PitchTeam) = True
                    End Select
                Else
                    'TSB Pinch Hitting for Closer.

                    Dim tBF As Integer = glGame(glData.RTSGame).glTeam(PitchTeam).PitchRoster(ThisPitcher.id).Relief + ThisPitcher.AddBF
                    Select Case iHook
                        Case -1, 0
                            If tBF <= 2 Then glGame(glData.RTSGame).PHForPitcher(PitchTeam) = True
                    End Select

                End If
            End With
        End If

        'Just set up the forced hook if you are going to sit down for inning.
        LateInn = False
        ' SetupPitcher is cleared on every call that gets this far, so a setup man from an earlier
        ' call does not carry over unless chosen again.
        glGame(glData.RTSGame).SetupPitcher(PitchTeam) = 0
        If glGame(glData.RTSGame).Team(PitchTeam).PitcherUp = 1 Then
            If glTeamsDB(glGA(glData.RTSGame).Team(PitchTeam).id).Profile.UseProfile = False Then
                '========================================
                'Line Up the Sub in Case of Blown Save
                'v4.6.6.3
                'Added Close Situations Only
                '========================================
                If ThisPitcher.BFBoost = False Or glSeasonOptions.Usage_Force = True Then
                    ' Usage_Force, or a pitcher already set to sit, raises expectedP to 100 so any
                    ' BFDif passes. Otherwise BFDif must be under 4, or under 2 when EH is on and
                    ' roster BFBoost is nonzero. GetSetup8 is consulted only when inn_2020 equals
                    ' NoInns - 2 and LeadM is 0 to 3.
                    If iHook <> 2 Then
                        Dim expectedP As Integer = 2
                        If (glGame(glData.RTSGame).glTeam(PitchTeam).PitchRoster(ThisPitcher.id).BFBoost = 0 Or glSeasonOptions.EH = False) And glGame(glData.RTSGame).Team(PitchTeam).PitcherUp = 1 Then expectedP = 4
                        If glSeasonOptions.Usage_Force Or glGame(glData.RTSGame).SitDownPitcher(PitchTeam) = True Then
                            expectedP = 100
                        End If
                        If glGA(glData.RTSGame).inn_2020 = glGA(glData.RTSGame).NoInns - 2 And BFDif < expectedP And (LeadM > -1 And LeadM < 4) Then
                            glGame(glData.RTSGame).SetupPitcher(PitchTeam) = GetSetup8(glPitchersDB(glGame(glData.RTSGame).glTeam(PitchTeam).PitchRoster(ThisPitcher.id).MainID).Stats.Real_S(24))
                            If glTeamsDB(glGA(glData.RTSGame).Team(PitchTeam).id).Profile.UseProfile = True Then
                                OutputProfileSetup8()
                            End If
                        End If
                    End If

                End If


                ' Choosing a setup man also sits the current pitcher, so the start-of-inning code
                ' makes the change.
                If glGame(glData.RTSGame).SetupPitcher(PitchTeam) > 0 Then glGame(glData.RTSGame).SitDownPitcher(PitchTeam) = True
            End If
        End If

        ' For Pitcher_Role 6, the current batter's hand is compared with the pitcher's; a Bats
        ' value of 3 maps to 3 minus the pitcher's hand. Any mismatch sits the pitcher, e.g.
        ' pitcher hand 1 with Bats 3 becomes 2, so he sits.
        If glGame(glData.RTSGame).glTeam(PitchTeam).Pitcher_Role = 6 Then
            'Find Most Recent Batter
            Dim tDumbBat As Integer = glGame(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).Lineup(glGame(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).BatterUp)
            tDumbBat = glGA(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).BatStats(tDumbBat).id
            Dim tDumbBathand As Integer = glGame(glData.RTSGame).glTeam(glGame(glData.RTSGame).Bat).BatRoster(tDumbBat).Bats
            Dim tDumbPithand As Integer = fGetPitcherHand_New(0)
            If tDumbBathand = 3 Then
                tDumbBathand = 3 - tDumbPithand
            End If
            If tDumbBathand <> tDumbPithand Then
                glGame(glData.RTSGame).SitDownPitcher(PitchTeam) = True
            End If
        End If


        ' Final override: a first pitcher with roster BFBoost 1 to 4 is kept when inn_2020 equals
        ' NoInns - 1 and LeadM is above 2, undoing any sit decision made above.
        If glGame(glData.RTSGame).SitDownPitcher(PitchTeam) = True Then
            If glGame(glData.RTSGame).Team(PitchTeam).PitcherUp = 1 Then
                If glGame(glData.RTSGame).glTeam(PitchTeam).PitchRoster(ThisPitcher.id).BFBoost < 5 And glGame(glData.RTSGame).glTeam(PitchTeam).PitchRoster(ThisPitcher.id).BFBoost > 0 Then
                    If glGA(glData.RTSGame).inn_2020 = glGA(glData.RTSGame).NoInns - 1 Then
                        If LeadM > 2 Then
                            glGame(glData.RTSGame).SitDownPitcher(PitchTeam) = False

                        End If
                    End If
                End If
            End If
        End If

        ThisPitcher = Nothing

        If (glGame(glData.RTSGame).SitDownPitcher(PitchTeam) = True Or glGame(glData.RTSGame).PHForPitcher(PitchTeam) = True) And glGA(glData.RTSGame).inn_2020 < 4 Then
            If glGA(glData.RTSGame).Team(PitchTeam).PitchStats(glGame(glData.RTSGame).Team(PitchTeam).PitcherUp).Tired = False Then
                If glGame(glData.RTSGame).Team(PitchTeam).PitcherUp = 1 Then
                    PitchTeam = PitchTeam

                End If


            End If

        End If

    End Sub
    ''' <summary>
    ''' Writes one profile line for the pitching team. It gives the current pitcher's name, the team
    ''' name, the inning, batters faced and the Real_S(24) figure it labels ERA. It then adds the
    ''' SetupPitcher with its figure and ReliefBonus, or "no replacement" when SetupPitcher is 0.
    ''' </summary>
    Public Sub OutputProfileSetup8()
        Dim tTeam As Integer = 1 - glGame(glData.RTSGame).Bat

        Dim tID As Integer = glGame(glData.RTSGame).Team(tTeam).PitcherUp
        Dim tPID As Integer = glGA(glData.RTSGame).Team(tTeam).PitchStats(tID).id
        Dim cDisplay As String = Trim(glGame(glData.RTSGame).glTeam(tTeam).PitchRoster(tPID).sName) & "," & Trim(glTeamsDB(glGA(glData.RTSGame).Team(tTeam).id).Name)
        Dim X As Single = glPitchersDB(glGame(glData.RTSGame).glTeam(tTeam).PitchRoster(tPID).MainID).Stats.Real_S(24)
        cDisplay = cDisplay & "," & Format(glGA(glData.RTSGame).inn_2020) & ",BF=" & Format(glGA(glData.RTSGame).Team(tTeam).PitchStats(tID).BF(0)) & ", ERA=" & Format(X, "#0.00")
        If glGame(glData.RTSGame).SetupPitcher(tTeam) > 0 Then cDisplay = cDisplay & ", replaced by "
        If glGame(glData.RTSGame).SetupPitcher(tTeam) > 0 Then
            ' SetupPitcher indexes PitchRoster directly, while the current pitcher is reached
            ' through PitchStats(PitcherUp).id.
            cDisplay = cDisplay & Trim(glGame(glData.RTSGame).glTeam(tTeam).PitchRoster(glGame(glData.RTSGame).SetupPitcher(tTeam)).sName)
            X = glPitchersDB(glGame(glData.RTSGame).glTeam(tTeam).PitchRoster(glGame(glData.RTSGame).SetupPitcher(tTeam)).MainID).Stats.Real_S(24)
            cDisplay = cDisplay & ", ERA=" & Format(X, "#0.00") & ", Raised R=" & Format(glGame(glData.RTSGame).glTeam(tTeam).PitchRoster(glGame(glData.RTSGame).SetupPitcher(tTeam)).ReliefBonus)
        Else
            cDisplay = cDisplay & ", no replacement "

        End If

        OutputToProfileCheck(cDisplay)
    End Sub
End Module
