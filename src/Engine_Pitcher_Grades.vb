''' <summary>
''' Decides when the fielding team's pitcher, the side at index 1 - Bat, becomes tired, and applies
''' two optional boosts to a starter. CheckPitcherFatigue chooses its rules from the season options.
''' For the starter in slot 1 it weighs earned runs, innings, batters faced and the batting side's
''' score; for a reliever it weighs batters faced against his Relief limit. In the non-strict
''' batters-faced rules it calls CheckEHRules when the starter reaches his limit; that call may roll
''' to raise the limit, and the caller rereads it. AddEHBaserunner lets a starter with a high PrevER
''' allow up to two extra runners before he tires. All of this state lives in the shared glGame,
''' glGA and roster records of the current game.
''' </summary>
Module Engine_Pitcher_Grades
    Public Sub CheckPitcherFatigue()

        'bb ... is the pitcher going to be tired?
        Dim pbb As Boolean
        Dim pw As Integer
        Dim w As Integer
        Dim pPnum As Integer
        Dim pGnum As Integer
        Dim pBnum As Integer
        ' pGnum indexes this game's pitching lines, and pPnum is the roster entry that line points
        ' to, both for the team not at bat.
        pGnum = glGame(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).PitcherUp
        pPnum = glGA(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).PitchStats(pGnum).id

        'Assume we are tired
        If glGame(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).PitcherUp = 1 Then
            pbb = True
        End If
        pBnum = fGetBF(pGnum, 1 - glGame(glData.RTSGame).Bat)
        If pbb Then
            'We are tired, unless something below changes that
            If Not glSeasonOptions.BF Then
                'On old standard.  Also, we must start past our starting point
                If glGA(glData.RTSGame).inn_2020 > glGame(glData.RTSGame).glTeam(1 - glGame(glData.RTSGame).Bat).PitchRoster(pPnum).Start Then
                    'Now we trigger off earned runs
                    If glGA(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).PitchStats(pGnum).eR(0) > 0 Then
                        'The tired can also be trigged off baserunners
                        If glGame(glData.RTSGame).BaseRunnerThisInnings Then
                            glGA(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).PitchStats(pGnum).Tired = True
                            glGA(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).PitchStats(pGnum).TempB = False
                            Exit Sub
                        End If
                    End If
                End If

                'What we are doing is look batting team has big lead
                If glGA(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).Score >= 6 Then

                    'They are up by 6+.
                    glGA(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).PitchStats(pGnum).Tired = True
                    glGA(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).PitchStats(pGnum).TempB = False
                Else
                    'They got beat up bad.  4+ runs and tired
                    If glGA(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).PitchStats(pGnum).eR(0) >= 4 Then
                        ' With four or more earned runs he must also be past his StartBonus inning
                        ' and have allowed a runner this inning.
                        If glGA(glData.RTSGame).inn_2020 > glGame(glData.RTSGame).glTeam(1 - glGame(glData.RTSGame).Bat).PitchRoster(pPnum).StartBonus Then
                            If glGame(glData.RTSGame).BaseRunnerThisInnings Then
                                glGA(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).PitchStats(pGnum).Tired = True
                                glGA(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).PitchStats(pGnum).TempB = False
                            Else

                            End If
                        End If

                    End If
                End If
            Else
                ' Reaching exactly the BF limit clears the runner flag, so in the rules below only
                ' a runner allowed from here on can tire him.
                If pBnum = glGame(glData.RTSGame).glTeam(1 - glGame(glData.RTSGame).Bat).PitchRoster(pPnum).BF Then
                    glGame(glData.RTSGame).BaseRunnerThisInnings = False
                End If

                If glSeasonOptions.StrictBF2023 Then
                    'New strict with BF per 2023 rules
                    'This does not include pitch count.  
                    If pBnum > glGame(glData.RTSGame).glTeam(1 - glGame(glData.RTSGame).Bat).PitchRoster(pPnum).BF - 1 Then

                        glGA(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).PitchStats(pGnum).Tired = True
                        glGA(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).PitchStats(pGnum).TempB = False
                    End If
                    If glGA(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).Score >= 6 Then

                        glGA(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).PitchStats(pGnum).Tired = True
                        glGA(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).PitchStats(pGnum).TempB = False
                    End If

                ElseIf glSeasonOptions.StrictBF Then
                    If pBnum > glGame(glData.RTSGame).glTeam(1 - glGame(glData.RTSGame).Bat).PitchRoster(pPnum).BF Then

                        glGA(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).PitchStats(pGnum).Tired = True
                        glGA(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).PitchStats(pGnum).TempB = False
                    End If
                    If glGA(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).Score >= 6 Then

                        glGA(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).PitchStats(pGnum).Tired = True
                        glGA(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).PitchStats(pGnum).TempB = False
                    End If
                Else


                    '------------------------------------------------------
                    'old code not using BF normal
                    Dim halfw As Integer
                    Dim runs As Integer
                    w = glGame(glData.RTSGame).glTeam(1 - glGame(glData.RTSGame).Bat).PitchRoster(pPnum).BF
                    ' Once he has faced exactly BF and is still fresh, and the inning is past 6
                    ' (past 5 with EarlyEraBoost), CheckEHRules may roll to add to his BF. Its own
                    ' flag lets it roll only once per pitching line.
                    If pBnum = w Then
                        If Not glGA(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).PitchStats(pGnum).Tired Then
                            Dim starto As Integer
                            starto = 6
                            If glSeasonOptions.EarlyEraBoost Then starto = 5
                            If glGA(glData.RTSGame).inn_2020 > starto Then
                                CheckEHRules()
                            End If
                        End If
                    End If

                    ' BF is read again because CheckEHRules may have just raised it. halfw, BF
                    ' plus Start, is the hard limit a starter must reach before tiring while his
                    ' side has no runs scored against it.
                    w = glGame(glData.RTSGame).glTeam(1 - glGame(glData.RTSGame).Bat).PitchRoster(pPnum).BF
                    halfw = w + glGame(glData.RTSGame).glTeam(1 - glGame(glData.RTSGame).Bat).PitchRoster(pPnum).Start
                    runs = glGA(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).Score
                    ' Under EH rules, take a starter with no boost in this game or in the DB while
                    ' the batting side has no runs. With no StartBonus he is handled as if one run
                    ' had scored; otherwise his hard limit uses StartBonus in place of Start.
                    If glSeasonOptions.EH Then
                        If Not glGA(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).PitchStats(pGnum).BFBoost Then
                            If glPitchersDB(glGame(glData.RTSGame).glTeam(1 - glGame(glData.RTSGame).Bat).PitchRoster(pPnum).id).BFBoost = 0 Then
                                If runs = 0 Then
                                    If glGame(glData.RTSGame).glTeam(1 - glGame(glData.RTSGame).Bat).PitchRoster(pPnum).StartBonus = 0 Then
                                        runs = 1
                                    Else
                                        halfw = w + glGame(glData.RTSGame).glTeam(1 - glGame(glData.RTSGame).Bat).PitchRoster(pPnum).StartBonus
                                    End If
                                End If
                            End If
                        End If
                    End If

                    ' runs is the batting side's score. Example with BF 20 and Start 3: at 0 runs
                    ' he tires at 23. At 1 to 5 runs he tires from 20 if a runner reached this
                    ' inning, and at 23 in any case. At six or more runs he tires at once.
                    Select Case runs
                        Case 0
                            If pBnum >= halfw Then

                                glGA(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).PitchStats(pGnum).Tired = True
                                glGA(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).PitchStats(pGnum).TempB = False
                            End If
                        Case 1 To 5
                            If pBnum >= glGame(glData.RTSGame).glTeam(1 - glGame(glData.RTSGame).Bat).PitchRoster(pPnum).BF Then
                                If pBnum >= halfw Then
                                    glGA(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).PitchStats(pGnum).Tired = True
                                    glGA(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).PitchStats(pGnum).TempB = False
                                End If
                                If glGame(glData.RTSGame).BaseRunnerThisInnings Then
                                    glGA(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).PitchStats(pGnum).Tired = True
                                    glGA(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).PitchStats(pGnum).TempB = False
                                End If
                            End If
                        Case Else
                            glGA(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).PitchStats(pGnum).Tired = True
                            glGA(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).PitchStats(pGnum).TempB = False
                    End Select

                End If
            End If
        Else
            '-----------------------------Split out for Relief vs. Start-----------------------
            'This is the old logic that follows.  This impacts relievers now.
            w = glGame(glData.RTSGame).glTeam(1 - glGame(glData.RTSGame).Bat).PitchRoster(pPnum).Relief + glGA(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).PitchStats(pGnum).AddBF
            If fGetBF(pGnum, 1 - glGame(glData.RTSGame).Bat) > w Then
                If glGame(glData.RTSGame).BaseRunnerThisInnings Then
                    glGA(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).PitchStats(pGnum).Tired = True
                End If

            End If
            If Not fGetBF(pGnum, 1 - glGame(glData.RTSGame).Bat) < w Then
                If glGame(glData.RTSGame).Outs = 3 Then
                    glGA(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).PitchStats(pGnum).Tired = True
                End If
            End If
            If fGetBF(pGnum, 1 - glGame(glData.RTSGame).Bat) = w Then
                glGame(glData.RTSGame).BaseRunnerThisInnings = False
            End If
        End If
    End Sub
    Public Sub CheckEHRules()
        'Are we even using EHRules
        If Not glSeasonOptions.EH Then
            Exit Sub
        End If
        Dim BoostTrig As Integer
        Dim pGnum As Integer
        Dim pPnum As Integer
        Dim fPnum As Integer
        Dim pBnum As Integer
        Dim starterBF As Integer
        Dim starto As Integer
        Dim minInn As Integer
        Dim bFBInc As Integer

        fPnum = 1 - glGame(glData.RTSGame).Bat
        pGnum = glGame(glData.RTSGame).Team(fPnum).PitcherUp
        pPnum = glGA(glData.RTSGame).Team(fPnum).PitchStats(pGnum).id

        ' BFBoostCheck is set before the later exits, so each pitching line gets at most one boost
        ' attempt even when it leaves early below.
        If glGA(glData.RTSGame).Team(fPnum).PitchStats(pGnum).BFBoostCheck Then
            Exit Sub
        End If

        glGA(glData.RTSGame).Team(fPnum).PitchStats(pGnum).BFBoostCheck = True

        'BFBoost - Only applies to starting pitchers
        If glGame(glData.RTSGame).Team(fPnum).PitcherUp = 1 Then

            'We are starting the pitcher.  Have to consider the max Innings
            pBnum = glGA(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).Score   'current score
            ' BoostTrig holds the runs charged to this pitcher in his own line.
            BoostTrig = glGA(glData.RTSGame).Team(fPnum).PitchStats(pGnum).r(0)   'current runs for this box pitcher

            ' Real_S(24) from the DB is cut to an integer and raised to at least 3, or 4 with
            ' EarlyEraBoost, so 2.6 becomes 2 and then 3. A pitcher charged with more runs than
            ' this gets no roll.
            starto = Int(glPitchersDB(glGame(glData.RTSGame).glTeam(fPnum).PitchRoster(pPnum).MainID).Stats.Real_S(24))  'Check Original Maxinn
            minInn = 3
            If glSeasonOptions.EarlyEraBoost Then minInn = 4
            If starto < minInn Then starto = minInn

            bFBInc = glGame(glData.RTSGame).glTeam(1 - glGame(glData.RTSGame).Bat).PitchRoster(pPnum).BFBoost
            ' A roster BFBoost of 0 gives no chance at a boost.
            If bFBInc = 0 Then Exit Sub
            If BoostTrig > starto Then Exit Sub  'Runs have to be less than/equal to MaxIn*

            'Now, so above, we will not allow anybody reaching the limit

            glGame(glData.RTSGame).Dice.FielderDie = fGetInternetDie()
            ' The die, the threshold and StartBonus are stored as text in glComm before any chart
            ' is shown.
            glComm.Misc = Format(glGame(glData.RTSGame).Dice.FielderDie, "")
            glComm.DirF = Format(bFBInc, "")
            glComm.DR = Format(glGame(glData.RTSGame).glTeam(fPnum).PitchRoster(pPnum).StartBonus, "")
            If glSeasonOptions.Boost_Factor = 0 Then glSeasonOptions.Boost_Factor = 1


            ' The die must be strictly above BFBoost: with BFBoost 4, a 5 boosts and a 4 does not.
            ' A boost adds StartBonus, or a flat 10 under EarlyEraBoost, to the roster BF and to
            ' this line's BFBoostNo. It also clears the runner flag, so only runners after the
            ' boost count toward the new limit.
            If glGame(glData.RTSGame).Dice.FielderDie > bFBInc Then
                glGA(glData.RTSGame).Team(fPnum).PitchStats(pGnum).BFBoost = True
                starterBF = glGame(glData.RTSGame).glTeam(fPnum).PitchRoster(pPnum).StartBonus
                If glSeasonOptions.EarlyEraBoost Then starterBF = 10

                glGame(glData.RTSGame).glTeam(fPnum).PitchRoster(pPnum).BF += starterBF
                glGA(glData.RTSGame).Team(fPnum).PitchStats(glGame(glData.RTSGame).Team(fPnum).PitcherUp).BFBoostNo += starterBF

                'Likely will catch pitches as well.
                glGame(glData.RTSGame).BaseRunnerThisInnings = False
                If glSeasonOptions.EarlyEraBoost Then
                    ShowChartBook("Pitcher", "BF_BoostEarly", False, False)
                Else
                    ShowChartBook("Pitcher", "BF_Boost", False, False)
                End If
                TestOutputBFBoost()
            Else
                'No TestOutput yet
                ShowChartBook("Pitcher", "BF_NoBoost", False, False)
            End If
            FireAnimation()
        End If

    End Sub
    Public Sub AddEHBaserunner()
        Dim pGnum As Integer
        Dim pPnum As Integer
        Dim fPnum As Integer
        Dim maxinn As Integer
        Dim EHMaxR As Integer


        If Not glSeasonOptions.EH Then
            Exit Sub
        End If

        fPnum = 1 - glGame(glData.RTSGame).Bat

        ' Extra runners apply only while the batting side has five or fewer runs. They are not
        ' given on a hit batter, to a pitcher already checked or tired, or from inning 6 on.
        If glGA(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).Score > 5 Then
            Exit Sub
        End If

        If glGame(glData.RTSGame).pitch.Result = Results_Constants.HBP Then  'Exempt Hit Batter
            Exit Sub
        End If

        If glGA(glData.RTSGame).Team(fPnum).PitchStats(glGame(glData.RTSGame).Team(fPnum).PitcherUp).EHCheck Then
            Exit Sub
        End If
        If glGA(glData.RTSGame).Team(fPnum).PitchStats(glGame(glData.RTSGame).Team(fPnum).PitcherUp).Tired Then
            Exit Sub
        End If

        If glGA(glData.RTSGame).inn_2020 >= 6 Then
            Exit Sub
        End If

        pGnum = glGame(glData.RTSGame).Team(fPnum).PitcherUp
        pPnum = glGA(glData.RTSGame).Team(fPnum).PitchStats(pGnum).id
        ' This is the same innings figure as in CheckEHRules, with a floor of 3 and no
        ' EarlyEraBoost change.
        maxinn = Int(glPitchersDB(glGame(glData.RTSGame).glTeam(fPnum).PitchRoster(pPnum).MainID).Stats.Real_S(24))  'Check Original Maxinn
        EHMaxR = glGame(glData.RTSGame).glTeam(1 - glGame(glData.RTSGame).Bat).PitchRoster(pPnum).EH


        If maxinn < 3 Then maxinn = 3

        'Looking for a close starter
        If glGame(glData.RTSGame).Team(fPnum).PitcherUp = 1 Then
            If Not glGA(glData.RTSGame).Team(fPnum).PitchStats(pGnum).Tired Then
                ' PrevER must reach that figure, and each line counts at most two runners. With
                ' maxinn 3 and PrevER 3, the first call counts one runner and shows EH_BR. The
                ' next qualifying call counts the second, sets him tired and EH_Stat, and shows
                ' EH_B.
                If glGame(glData.RTSGame).pitch.PrevER >= maxinn And glGA(glData.RTSGame).Team(fPnum).PitchStats(pGnum).EHBaserunners < 2 Then
                    glGA(glData.RTSGame).Team(fPnum).PitchStats(pGnum).EHBaserunners += 1  'Count the number added in EH Baserunners
                    'becuase we actually want to show that 2 EHBs is 3 runs (3rd gets added below with EH_BR
                    If glGA(glData.RTSGame).Team(fPnum).PitchStats(pGnum).EHBaserunners = 2 Then       'After a successful runner...you are tired.

                        'Possibly also consider whether we can show as a BF with  + 2/3
                        glGA(glData.RTSGame).Team(fPnum).PitchStats(pGnum).TempB = True  'Let them bat again
                        glGA(glData.RTSGame).Team(fPnum).PitchStats(pGnum).Tired = True  'Tired is  already true...but they are now tired
                        glGA(glData.RTSGame).Team(fPnum).PitchStats(pGnum).EH_Stat = True   '  is set true.  I think it is not...
                        TestOutputEHB()
                        ShowChartBook("Pitcher", "EH_B", False, False)
                    Else
                        ShowChartBook("Pitcher", "EH_BR", False, False)
                    End If
                    FireAnimation()
                End If
            End If
        End If


    End Sub
End Module
