''' <summary>
''' Decides whether the team at bat in the active game should pinch-hit for its pitcher, and calls
''' AI_Get_Pinch_Hitter when glAI.Use is False. fAI_PinchHit_Pitcher_V4 first builds a numeric
''' reason code from pitcher availability, no-hitter and BFBoost checks, where 0 lets pinch hitting
''' go ahead. It then runs ordered tests: sit-down and PH flags, a closer who can keep pitching, a
''' Loogy matchup, a save situation, a reliever's usage against a batter total, and finally score
''' margin by inning. fLimitPH, fCloserOK (through fIsCloserInGameB and fGetSaveBat) and
''' fAnyPitcherAvB supply those tests. Every function reads shared state in glGame and glGA indexed
''' by glData.RTSGame, with Bat as the batting side and 1 - Bat as its opponent.
''' </summary>
Module AI_V4_Pitcher_PH

    ''2.104.11 check limits BFBoost PHing/SD
    Public Function fLimitPH() As Boolean
        ' True suppresses the late-game score-margin pinch hits in fAI_PinchHit_Pitcher_V4. Only a
        ' pitcher at PitcherUp 1 can be limited; years from 1980 on always return False.
        Dim nReturn As Boolean = False
        If glGame(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).PitcherUp = 1 Then
            ''2.104.07 added check rel BF logic | ''2.104.08 changed to not check if PH for pitcher this inn so as not to remove PHing logic
            If glGA(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).PitchStats(glGame(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).PitcherUp).r(0) > 7 Then GoTo ExitPath
            Dim sT As Integer = fgetCGFactor(glGame(glData.RTSGame).Bat)
            Dim nYear As Integer = fGetPitcherYear(glGame(glData.RTSGame).Bat)
            ' Before 1930 a margin of two or more runs either way limits. Otherwise it limits only
            ' when fgetCGFactor is above 2 and inn_2020 is above NoInns - 2, which is innings 8
            ' and 9 when NoInns is 9.
            If nYear < 1930 Then
                If (glGA(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).Score - glGA(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).Score) > 1 Then
                    nReturn = True
                ElseIf (glGA(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).Score - glGA(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).Score) < -1 Then
                    nReturn = True
                ElseIf glGA(glData.RTSGame).inn_2020 > glGA(glData.RTSGame).NoInns - 2 Then
                    If sT > 2 Then
                        nReturn = True
                    End If
                End If
            ElseIf nYear < 1980 Then
                sT = fgetCGFactor(glGame(glData.RTSGame).Bat)
                If (glGA(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).Score - glGA(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).Score) > 2 Then
                    nReturn = True
                ElseIf (glGA(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).Score - glGA(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).Score) < -2 Then
                    nReturn = True
                ElseIf glGA(glData.RTSGame).inn_2020 > glGA(glData.RTSGame).NoInns - 4 Then
                    If sT > 3 Then
                        nReturn = True
                    End If
                End If
            End If
        End If
ExitPath:
        Return nReturn
    End Function

    ''' <summary>
    ''' Reports whether the batting team's current pitcher is a closer. When the team record has a
    ''' closer in slot 0, slots 0–5 are compared with the pitcher's roster ID. The loop has no Exit
    ''' For, so any match gives True.
    ''' </summary>
    Public Function fIsCloserInGameB() As Boolean
        Dim Closer As Boolean = False
        If glTeamsDB(glGA(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).ID).Closer(0) > 0 Then
            For i As Integer = 0 To 5
                If glTeamsDB(glGA(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).ID).Closer(i) = glGA(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).PitchRosterID(glGA(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).PitchStats(glGame(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).PitcherUp).ID) Then
                    Closer = True
                End If
            Next
        Else
            ' This branch is used only when closer slot 0 is 0 or less; it falls back to the
            ' pitcher record's own Closer flag, reached through MainID.
            If glPitchersDB(glGame(glData.RTSGame).glTeam(glGame(glData.RTSGame).Bat).PitchRoster(glGA(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).PitchStats(glGame(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).PitcherUp).ID).MainID).Closer = True Then
                Closer = True
            End If
        End If
        Return Closer
    End Function

    Public Function fCloserOK() As Boolean
        Dim Close As Boolean = False
        ' And binds tighter than Or, so the test is a save situation, or a late inning with a tied
        ' score. When NoInns is 9, a tie qualifies from inning 8. Or does not short-circuit, so
        ' fGetSaveBat always runs.
        If fGetSaveBat() Or glGA(glData.RTSGame).inn_2020 > glGA(glData.RTSGame).NoInns - 2 And glGA(glData.RTSGame).Team(0).Score = glGA(glData.RTSGame).Team(1).Score Then
            'closer candidate but pitcher available
            If fIsCloserInGameB() = True Then
                ' A tired closer is not kept in, so the caller goes on to its other pinch-hit
                ' tests.
                If glGA(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).PitchStats(glGame(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).PitcherUp).Tired = False Then
                    Close = True
                End If
            End If
        End If
        Return Close
    End Function

    ''' <summary>
    ''' Counts relievers who could come in for team sT. PitchRoster index 0 is skipped, and a
    ''' pitcher counts only when not InGame and fCanRelieve accepts him. A result of 0 means nobody
    ''' can relieve.
    ''' </summary>
    Public Function fAnyPitcherAvB(sT As Integer) As Integer
        Dim bFound As Integer = 0
        For i As Integer = 1 To glGame(glData.RTSGame).glTeam(sT).PitchRoster.Count - 1
            If glGame(glData.RTSGame).glTeam(sT).PitchRoster(i).InGame = False Then
                ''2.104.08 replaced fPitcherAvailable with fCanRelieve
                If fCanRelieve(glGame(glData.RTSGame).glTeam(sT).PitchRoster(i).ID, sT) = True Then bFound += 1
            End If
        Next
        Return bFound
    End Function

    ''' <summary>
    ''' Returns True when the batting team should pinch-hit for its pitcher. The result defaults to
    ''' False, so every jump to ExitPath without an assignment returns False.
    ''' </summary>
    Public Function fAI_PinchHit_Pitcher_V4() As Boolean
        ' Reason code; later checks overwrite earlier ones, so the last test that applies wins.
        ' For example, a no-hitter with no emergency pitcher ends as 9. Only a code of 0 reaches
        ' the pinch-hit logic after SkipSDB.
        Dim bPinchHit As Integer = 0

        '0 = Yes; 1 = No
        If fPitcherAv(glGame(glData.RTSGame).Bat, 2) = 0 Then bPinchHit = 2
        If fNoHitter(glGame(glData.RTSGame).Bat) = True Then bPinchHit = 4
        If fAnyPitcherAvB(glGame(glData.RTSGame).Bat) = 0 Then bPinchHit = 8  ' no pitchers
        If FindEmergencyPitcher() = False Then bPinchHit = 9     'no available pitcher with AvB True('2.104.13)

        ' Code 10 protects a starter with a BFBoost before the final scheduled inning.
        If glGame(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).PitcherUp = 1 Then
            ''2.104.01 if BF boost and inn < min inn or tied
            If glGA(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).PitchStats(glGame(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).PitcherUp).BFBoost Then
                If (glGA(glData.RTSGame).inn_2020 < glGA(glData.RTSGame).NoInns) Then bPinchHit = 10
            End If
            ''2.104.02 also check starter to end of game
            If glGame(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).PitcherUp = 1 Then
                ' The starter from fGetPitcher(Bat, -1) is also protected when his BFBoost is 1 or
                ' 2, his year is before 1990 and his team is leading.
                If fGetPitcher(glGame(glData.RTSGame).Bat, -1).BFBoost > 0 And fGetPitcher(glGame(glData.RTSGame).Bat, -1).BFBoost < 3 And fGetPitcher(glGame(glData.RTSGame).Bat, -1).Year < 1990 Then
                    If (glGA(glData.RTSGame).inn_2020 < glGA(glData.RTSGame).NoInns) Then
                        If glGA(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).Score > glGA(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).Score Then bPinchHit = 10
                    End If
                End If
            End If
        End If
        ''2.104.08 CG or Pitcher changing inn check 
        If bPinchHit = 2 Then
            ' Code 2 is the only one that can be cleared back to 0. Clearing happens here when the
            ' pitcher is tired, BFOnB_T is above 3 and the game is within three runs.
            If glGA(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).PitchStats(glGame(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).PitcherUp).Tired = True Then
                If glGA(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).PitchStats(glGame(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).PitcherUp).BFOnB_T > 3 Then
                    If Math.Abs(glGA(glData.RTSGame).Team(0).Score - glGA(glData.RTSGame).Team(1).Score) <= 3 Then
                        bPinchHit = 0
                    End If
                End If
            End If
            ' From the final scheduled inning on, a trailing team also clears code 2.
            If glGA(glData.RTSGame).inn_2020 > glGA(glData.RTSGame).NoInns - 1 And glGA(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).Score < glGA(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).Score Then
                bPinchHit = 0
            End If
            ' From the final scheduled inning on, the side with Bat = 1 clears code 2 as well.
            If glGA(glData.RTSGame).inn_2020 > glGA(glData.RTSGame).NoInns - 1 And glGame(glData.RTSGame).Bat = 1 Then
                bPinchHit = 0
            End If
        End If
        ''2.104.04 moved sd check here to not check for first hitter
        If glGame(glData.RTSGame).SitDownPitcher(glGame(glData.RTSGame).Bat) = False Then
            ''2.104.03 check for BFBoost
            If glGame(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).PitcherUp = 1 Then
                ' A starter with roster BFBoost 1–4 is kept in at his side's last scheduled turn
                ' at bat. That is inning NoInns for Bat 0, or NoInns - 1 for Bat 1, and needs a
                ' lead from fGetLead above 2.
                If glGame(glData.RTSGame).glTeam(glGame(glData.RTSGame).Bat).PitchRoster(glGA(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).PitchStats(glGame(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).PitcherUp).ID).BFBoost > 0 And glGame(glData.RTSGame).glTeam(glGame(glData.RTSGame).Bat).PitchRoster(glGA(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).PitchStats(glGame(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).PitcherUp).ID).BFBoost < 5 Then
                    If (glGA(glData.RTSGame).inn_2020 = glGA(glData.RTSGame).NoInns And glGame(glData.RTSGame).Bat = 0) Or (glGA(glData.RTSGame).inn_2020 = glGA(glData.RTSGame).NoInns - 1 And glGame(glData.RTSGame).Bat = 1) Then
                        If fGetLead() > 2 Then bPinchHit = 4     'BF Boost and PH for hittersavb
                    End If
                End If
            End If
        End If
        ''2.104.09 moved sd check to top here to allow for BF boost and PH (hitter sd logic had - Changed AI PH logic) - moved back and limited to not check for a BF BB (for one hit wonders with high BFBB)
        If bPinchHit <> 1 Then   '1 = false
            ' The danger check runs only once BFOnB reaches 10.
            If glGA(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).PitchStats(glGame(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).PitcherUp).BFOnB < 10 Then GoTo SkipSDB
            'in danger
            If fBPPitcherInn(glGame(glData.RTSGame).Bat, True) <> 0 Then
                ' False stored in an Integer becomes 0, so a pitcher in trouble overrides every
                ' earlier code. Setting SitDownPitcher then makes the flag test below pinch-hit.
                bPinchHit = False
                glGame(glData.RTSGame).SitDownPitcher(glGame(glData.RTSGame).Bat) = True
            End If
        End If
SkipSDB:
        If bPinchHit = 0 Then
            ' Either flag forces the pinch hit before any of the situational tests.
            If glGame(glData.RTSGame).SitDownPitcher(glGame(glData.RTSGame).Bat) = True Or glGame(glData.RTSGame).PHForPitcher(glGame(glData.RTSGame).Bat) = True Then
                fAI_PinchHit_Pitcher_V4 = True
                If glAI.Use = False Then AI_Get_Pinch_Hitter(True, True, 3)
            Else        ' look for another reason for pinch hitting here
                ' A closer who can keep pitching ends the search with False.
                If fCloserOK() = True Then GoTo ExitPath    ''2.104.09 added to end relief if closer able to come in
                ''2.104.21 changed to return bat bLoogy as a 
                Dim ms As Integer = 0
                ' ms mirrors Bat as 0 or 1 for the Loogy check.
                If glGame(glData.RTSGame).Bat = 1 Then ms = 1
                If AI_Loogy.fLoogyTimeV3(ms, True) <> 0 Then
                    fAI_PinchHit_Pitcher_V4 = True
                    If glAI.Use = False Then AI_Get_Pinch_Hitter(True, True, 3)
                    GoTo ExitPath
                End If
                ''''''2.104.01 added closer when tight
                If fGetSaveBat() = True Then
                    ' In a save situation, a closer who is available is a reason to pinch-hit.
                    If fCloserAvailable(True) = True Then
                        fAI_PinchHit_Pitcher_V4 = True
                        If glAI.Use = False Then AI_Get_Pinch_Hitter(True, True, 3)
                        GoTo ExitPath
                    End If
                End If
                'BFboost?
                Dim nPitcher As c_PitchersG = fGetPitcher(glGame(glData.RTSGame).Bat, -1)
                ''2.104.09
                'first get usage factor of pitcher
                Dim UFactor As Single = 1
                ' UFactor scales the batter total by season usage. For example, Usage_Games 162
                ' with a pitcher's Games 81 gives 2.0. It stays 1 when either value is 0.
                If glSeasonOptions.Usage_Games > 0 And nPitcher.Games > 0 Then UFactor = glSeasonOptions.Usage_Games / nPitcher.Games
                Dim nIP As Integer
                Dim BatterIndex As Integer
                Dim nABatter As Integer
                'get OB for pitcher
                For i = 0 To 5
                    ' The loop has no Exit For, so the last TeamBS slot whose TeamBT matches the
                    ' batting team's ID supplies nIP. nIP stays 0 when no slot matches.
                    If glUIDDB(nPitcher.UID).TeamBT(i) = glGA(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).ID Then nIP = glPTStatsB(glUIDDB(nPitcher.UID).TeamBS(i)).Data(25, 0, 0)
                Next
                'get AB for batter
                For i = 0 To 5
                    ' The first ReverseID_BT slot matching the team gives BatterIndex. When none
                    ' matches it stays 0, which skips the comparison.
                    If glUIDDB(nPitcher.UID).ReverseID_BT(i) = glGA(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).ID Then
                        BatterIndex = glUIDDB(nPitcher.UID).ReverseID_BID(i)
                        Exit For
                    End If
                Next
                If BatterIndex > 0 Then            'if null then pitcher
                    nABatter = glBattersDB(BatterIndex).Stats.Real_S(18)
                    'find batter same id as pitcher
                    If nIP >= nABatter * UFactor * 1.1 Then
                        ' Only a reliever (PitcherUp above 1) from inn_2020 above NoInns - 4
                        ' qualifies. He also needs nIP of at least nABatter × UFactor × 1.1, so
                        ' nABatter 20 with UFactor 2 needs 44.
                        If glGame(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).PitcherUp > 1 And glGA(glData.RTSGame).inn_2020 > glGA(glData.RTSGame).NoInns - 4 Then
                            fAI_PinchHit_Pitcher_V4 = True
                            If glAI.Use = False Then AI_Get_Pinch_Hitter(True, True, 3)
                            GoTo ExitPath
                        End If
                    End If
                End If
                ' Computed once, so the three score cases below share the same limit.
                Dim bLimitInnings As Boolean = fLimitPH()           '2.104.13 
                ' The value is the batting team's lead. Leads above 4 match the empty first case,
                ' and leads of 3 or 4 match no case; both return False.
                Select Case glGA(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).Score - glGA(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).Score
                    Case Is > 4
                    ''2.104.05 loosened requirements lead > 2
                    Case -3
                        ' Down three, the inning must be above NoInns - 3, which is inning 7 on
                        ' when NoInns is 9.
                        If glGA(glData.RTSGame).inn_2020 > glGA(glData.RTSGame).NoInns - 3 Then
                            ''''2.103.18 adjusted to limit innings               2.104.15 
                            If bLimitInnings = False Then
                                fAI_PinchHit_Pitcher_V4 = True
                                If glAI.Use = False Then AI_Get_Pinch_Hitter(True, True, 3)
                            End If
                        End If
                    ' Down four or more, the side with Bat = 1 may also pinch-hit in inning NoInns
                    ' - 3 itself.
                    Case Is < -3
                        'bottom of inn SD only
                        If glGA(glData.RTSGame).inn_2020 > glGA(glData.RTSGame).NoInns - 3 Or (glGA(glData.RTSGame).inn_2020 = glGA(glData.RTSGame).NoInns - 3 And glGame(glData.RTSGame).Bat = 1) Then
                            ''''2.103.18 adjusted to limit innings                   2.104.15 
                            If bLimitInnings = False Then
                                fAI_PinchHit_Pitcher_V4 = True
                                If glAI.Use = False Then AI_Get_Pinch_Hitter(True, True, 3)
                            End If
                        End If
                    ' Within two runs, pinch hitting waits until inn_2020 is above NoInns - 2.
                    Case -2, -1, 0, 1, 2
                        ''2.103.18 changed outer boundry for 2020 building
                        If glGA(glData.RTSGame).inn_2020 > glGA(glData.RTSGame).NoInns - 2 Then
                            ''''2.103.18 adjusted to limit innings                   2.104.15 
                            If bLimitInnings = False Then
                                fAI_PinchHit_Pitcher_V4 = True
                                If glAI.Use = False Then AI_Get_Pinch_Hitter(True, True, 3)
                            End If
                        End If
                End Select
                GoTo ExitPath
            End If
        End If
ExitPath:
    End Function

    ''' <summary>
    ''' Returns True for a save situation. That needs a pitcher year of 1980 or later and an inning
    ''' from NoInns - 1 on, with the batting team tied or up by one to three runs. With NoInns 9 in
    ''' inning 8, a lead of 3 gives True, while a lead of 4 or any deficit gives False.
    ''' </summary>
    Public Function fGetSaveBat() As Boolean
        Dim gSave As Boolean = False
        Dim TmTeam As Integer = glGame(glData.RTSGame).Bat
        Dim nYear As Integer = fGetPitcherYear(TmTeam)
        If nYear < 1980 Then GoTo ExitPath

        If glGA(glData.RTSGame).inn_2020 < glGA(glData.RTSGame).NoInns - 1 Then GoTo ExitPath

        ' Comparing with False means the team is not behind, so a tie counts.
        If (glGA(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).Score < glGA(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).Score) = False Then
            If (glGA(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).Score - glGA(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).Score) < 4 Then
                gSave = True
            End If
        End If

ExitPath:
        Return gSave
    End Function

End Module
