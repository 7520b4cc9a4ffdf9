''' <summary>
''' Answers relief-pitching questions for the game at glData.RTSGame, where the fielding side is
''' always 1 - Bat and the batting side is Bat. The functions read shared state in glGame (lineups,
''' bases, rosters), glGA (per-game scores and pitching stats) and glPitchersDB. They return flags,
''' counts or ids that decide whether to pull, keep or choose a pitcher. fFindPitcher draws a
''' reliever and writes substitution records, which MakeActualSubs then applies. Several checks
''' compare the batter's hand with fGetPitcherHand_New(0) and treat a switch hitter (3) as batting
''' opposite the pitcher.
''' </summary>
Module AI_V4_Pitcher_Stuff
    ''' <summary>
    ''' Nothing happens unless the season EH option is on. A roll is made only when the pitcher's
    ''' TempB flag is set and the batting side has 5 runs or fewer. Every path past the option check
    ''' clears TempB, so each flag yields at most one roll.
    ''' </summary>
    Sub EHCheck()
        'OUTSIDE THE BOX
        If glSeasonOptions.EH = False Then Exit Sub
        Dim sT = (1 - glGame(glData.RTSGame).Bat)
        Dim p = glGame(glData.RTSGame).Team(sT).PitcherUp
        ' p is the pitcher's slot in the game pitching stats, and pid maps that slot to the
        ' PitchRoster index that holds the EH rating.
        Dim pid = glGA(glData.RTSGame).Team(sT).PitchStats(p).id
        If glGA(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).Score > 5 Then
            glGA(glData.RTSGame).Team(sT).PitchStats(p).TempB = False
        Else
            If glGA(glData.RTSGame).Team(sT).PitchStats(p).TempB = True Then
                glGA(glData.RTSGame).Team(sT).PitchStats(p).EHCheck = True
                glGame(glData.RTSGame).Dice.FielderDie = fGetInternetDie()
                ' The die and the rating are kept as strings in glComm before the chart is shown.
                glComm.Misc = Format(glGame(glData.RTSGame).Dice.FielderDie, "")
                glComm.DirF = Format(glGame(glData.RTSGame).glTeam(sT).PitchRoster(pid).EH, "")
                ' The die must be strictly greater than the rating to pass. With EH 12, a die of
                ' 12 fails and 13 passes. A pass clears Tired, and a fail sets both FailedEH and
                ' Tired.
                If glGame(glData.RTSGame).Dice.FielderDie > glGame(glData.RTSGame).glTeam(sT).PitchRoster(pid).EH Then
                    glGA(glData.RTSGame).Team(sT).PitchStats(p).Tired = False
                    glGA(glData.RTSGame).Team(sT).PitchStats(p).TempB = False
                    ShowChartBook("Pitcher", "EH_Pass", False, False)
                    TestOutputEHPass()
                Else
                    ShowChartBook("Pitcher", "EH_Fail", False, False)
                    glGA(glData.RTSGame).Team(sT).PitchStats(p).FailedEH = True
                    glGA(glData.RTSGame).Team(sT).PitchStats(p).Tired = True
                    TestOutputEHFail()
                End If
                FireAnimation()
            End If
            glGA(glData.RTSGame).Team(sT).PitchStats(p).TempB = False
        End If
    End Sub
    ''' <summary>
    ''' Returns True only for the game's first pitcher (slot 1) while Hits(0,0) is zero. A leading
    ''' team qualifies in the late innings. A tied team qualifies only in one specific inning and
    ''' only while the pitcher is not Tired.
    ''' </summary>
    Function fNoHitter(ByVal sT As Integer) As Boolean
        Dim ReturnVal As Boolean = False
        With glGame(glData.RTSGame)
            If .Team(sT).PitcherUp = 1 Then
                If glGA(glData.RTSGame).Team(sT).PitchStats(.Team(sT).PitcherUp).Hits(0, 0) = 0 Then
                    If glGA(glData.RTSGame).Team(sT).Score > glGA(glData.RTSGame).Team(1 - sT).Score Then
                        ' This uses a 9-inning game as the example: with NoInns 9, any inning from
                        ' 7 on qualifies while leading.
                        If glGA(glData.RTSGame).inn_2020 > glGA(glData.RTSGame).NoInns - 3 Then ReturnVal = True
                    End If
                    ' When tied, team 0 qualifies only in inning NoInns, and team 1 only in inning
                    ' NoInns - 1.
                    If glGA(glData.RTSGame).inn_2020 = glGA(glData.RTSGame).NoInns And sT = 0 Then
                        If glGA(glData.RTSGame).Team(sT).Score = glGA(glData.RTSGame).Team(1 - sT).Score Then
                            If glGA(glData.RTSGame).Team(sT).PitchStats(.Team(sT).PitcherUp).Tired = False Then
                                ReturnVal = True
                            End If
                        End If
                    End If
                    If glGA(glData.RTSGame).inn_2020 = glGA(glData.RTSGame).NoInns - 1 And sT = 1 Then
                        If glGA(glData.RTSGame).Team(sT).Score = glGA(glData.RTSGame).Team(1 - sT).Score Then
                            If glGA(glData.RTSGame).Team(sT).PitchStats(.Team(sT).PitcherUp).Tired = False Then
                                ReturnVal = True
                            End If
                        End If
                    End If
                End If
            End If
        End With
        Return ReturnVal
    End Function
    ''' <summary>
    ''' A pitcher with NoReliefNew = 1 can never relieve. Otherwise, his FAT_Relief entry for the
    ''' team's current game number must be zero.
    ''' </summary>
    Function fCanRelieve(ByVal sP As Integer, ByVal sT As Integer) As Boolean
        If glPitchersDB(sP).Profile.NoReliefNew = 1 Then Return False
        Return glPitchersDB(sP).Profile.FAT_Relief(glGame(glData.RTSGame).Team(sT).TeamGameNo) = 0
    End Function
    Function fNoRelief(ByVal sP As Integer, ByVal sT As Integer) As Boolean
        If glPitchersDB(sP).Profile.NoReliefNew = 1 Then Return False
    End Function
    ''' <summary>
    ''' Returns True when the upcoming batter's effective hand differs from the pitcher hand and the
    ''' current pitcher's RRLL roster value is positive.
    ''' </summary>
    Function fChangeLLRR() As Boolean
        'Called right before the new pitcher pitches.  The pitcher is not up yet, 
        'so the batter he is going to face is the up batter.
        Dim ReturnVal As Boolean = False
        ' The lineup entry is a BatStats index, and its id is the BatRoster index used to read the
        ' batting hand.
        Dim n As Integer = glGame(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).Lineup(glGame(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).BatterUp)
        n = glGA(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).BatStats(n).id  'New 7/30/2012
        Dim BatHand As Integer = glGame(glData.RTSGame).glTeam(glGame(glData.RTSGame).Bat).BatRoster(n).Bats
        Dim npp As Integer = fGetPitcherHand_New(0)
        ' A switch hitter becomes the opposite of npp: against 1 he counts as 2, and against 2 as
        ' 1. So he always counts as mismatched.
        If BatHand = 3 Then BatHand = 3 - npp
        If BatHand <> npp Then
            'The pitcher is now mismatched
            Dim pitcherId As Integer = glGA(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).PitchStats(glGame(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).PitcherUp).id
            With glGame(glData.RTSGame)
                If .glTeam(1 - .Bat).PitchRoster(pitcherId).RRLL > 0 Then ReturnVal = True
            End With
        End If
        Return ReturnVal
    End Function
    ''' <summary>
    ''' Adds up the usable innings of bench pitchers who are not in the game and pass fCanRelieve.
    ''' Roster index 0 is skipped.
    ''' </summary>
    Function fBPPitcherInn(ByVal sT As Integer, Optional ByVal BlockStarter As Boolean = False) As Integer
        'This function counts the number of startup Pitcher Innings in the Bullpen
        'It does this to know how many Bullpen Innings we really need.
        Dim ReturnVal As Integer = 0
        For i As Integer = 1 To glGame(glData.RTSGame).glTeam(sT).PitchRoster.Count - 1
            With glGame(glData.RTSGame).glTeam(sT).PitchRoster(i)
                If .InGame = False Then
                    If fCanRelieve(.id, sT) = True Then
                        ' Each pitcher offers Relief plus fGetBFAdd. StarterIPAllowed of -1
                        ' removes him, and a positive value caps his share. Example: Relief 3, add
                        ' 1 and allowance 2 contributes 2. With BlockStarter set, any allowance
                        ' from 1 to 8 contributes 0.
                        Dim BF As Integer = .Relief + fGetBFAdd(i, sT)
                        If .StarterIPAllowed = -1 Then BF = 0
                        If .StarterIPAllowed > 0 Then
                            If .StarterIPAllowed < BF Then BF = .StarterIPAllowed
                            If BlockStarter = True Then If .StarterIPAllowed < 9 Then BF = 0
                        End If
                        If BF > 0 Then ReturnVal = ReturnVal + BF
                    End If
                End If
            End With
        Next i
        Return ReturnVal
    End Function
    ''' <summary>
    ''' True when the current pitcher's id equals the closer stored for the fielding side.
    ''' </summary>
    Function fIsCloserInGame() As Boolean
        Return fGetPitcherID() = glGame(glData.RTSGame).TeamCloser(1 - glGame(glData.RTSGame).Bat)
    End Function
    ''' <summary>
    ''' Slot 1 is treated as the starter and gets HookS, and every later slot gets HookR. The id
    ''' goes from PitchStats to PitchRoster to glPitchersDB.
    ''' </summary>
    Function fGetPitcherHook(ByVal sTeam As Integer)
        Dim p As Integer = glGame(glData.RTSGame).Team(sTeam).PitcherUp
        Dim Starter As Boolean
        If p = 1 Then Starter = True 'We might need to expand this to include other pitchers in the rotation
        p = glGA(glData.RTSGame).Team(sTeam).PitchStats(p).id
        Dim pid As Integer = glGame(glData.RTSGame).glTeam(sTeam).PitchRoster(p).id
        If Starter = True Then
            Return glPitchersDB(pid).Profile.HookS
        Else
            Return glPitchersDB(pid).Profile.HookR
        End If
    End Function
    ''' <summary>
    ''' Counts bench pitchers not in the game who pass fCanRelieve and whose StarterIPAllowed is 0
    ''' or more, which excludes those at -1.
    ''' </summary>
    Function fPitcherAv(ByVal sT As Integer, ByVal sStarter As Integer) As Integer
        Dim ReturnVal As Integer = 0
        For i As Integer = 1 To glGame(glData.RTSGame).glTeam(sT).PitchRoster.Count - 1
            With glGame(glData.RTSGame).glTeam(sT).PitchRoster(i)
                If .InGame = False Then
                    If fCanRelieve(.id, sT) = True Then
                        If .StarterIPAllowed >= 0 Then ReturnVal = ReturnVal + 1
                    End If
                End If
            End With
        Next i
        Return ReturnVal
    End Function
    ''' <summary>
    ''' Scans NextStarters rows 1 to 10 for the pitcher's id. It returns column 1 of the last
    ''' matching row, or 0 if no row matches.
    ''' </summary>
    Function Starter_Days(ByVal sP As Integer, ByVal sT As Integer) As Integer
        Dim ReturnVal As Integer = 0
        Dim id As Integer = glGame(glData.RTSGame).glTeam(sT).PitchRoster(sP).id
        For x As Integer = 1 To 10
            If glGame(glData.RTSGame).Team(sT).NextStarters(x, 0) = id Then ReturnVal = glGame(glData.RTSGame).Team(sT).NextStarters(x, 1)
        Next x
        Return ReturnVal
    End Function
    ''' <summary>
    ''' Works from the batting side's view. runsNeeded is the deficit, which is 0 when tied; a lead
    ''' makes it negative and returns False. It then drops by one per occupied base and one for the
    ''' batter.
    ''' </summary>
    Function fWinningRunnerAtThePlate() As Boolean
        Dim ReturnVal As Boolean = False
        Dim runsNeeded As Integer = glGA(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).Score - glGA(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).Score
        If runsNeeded >= 0 Then
            If glGame(glData.RTSGame).Bases(1) > 0 Then runsNeeded = runsNeeded - 1
            If glGame(glData.RTSGame).Bases(2) > 0 Then runsNeeded = runsNeeded - 1
            If glGame(glData.RTSGame).Bases(3) > 0 Then runsNeeded = runsNeeded - 1
            runsNeeded = runsNeeded - 1
            ' Example: down 2 with a runner on first gives 2 - 1 - 1 = 0, which is False. With two
            ' runners it gives -1, which is True.
            If runsNeeded < 0 Then ReturnVal = True 'Yes!
        End If
        Return ReturnVal
    End Function
    ''' <summary>
    ''' Returns 1 or 0. The result is 1 when the upcoming batter mismatches the pitcher hand and has
    ''' a wOBA above 0.24. If his wOBA is lower, the result is 1 only when the next batter also
    ''' mismatches.
    ''' </summary>
    Function fChangeLoogy() As Integer
        'Called right before the new pitcher pitches.  The pitcher is not up yet, 
        'so the batter he is going to face is the up batter.
        Dim ReturnVal As Integer = 0
        Dim n As Integer = glGame(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).Lineup(glGame(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).BatterUp)
        n = glGA(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).BatStats(n).id  'New 7/30/2012
        Dim BatHand As Integer = glGame(glData.RTSGame).glTeam(glGame(glData.RTSGame).Bat).BatRoster(n).Bats
        Dim n1 As Integer = fGetPitcherHand_New(0)
        Dim wOBA As Single = 0.0
        If BatHand = 3 Then BatHand = 3 - n1
        ' Passing sHand 0 makes fGetwOBA_B look up the pitcher hand itself, and the result
        ' includes its hand adjustment of plus or minus 0.02.
        wOBA = fGetwOBA_B(glGame(glData.RTSGame).Bat, n, False, False, 0)
        If BatHand <> n1 Then
            'The pitcher is now mismatched
            If wOBA > 0.24 Then ReturnVal = 1
            If ReturnVal = 0 Then
                Dim np As Integer = glGame(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).BatterUp + 1
                ' The batting order wraps from the ninth spot back to the first.
                If np = 10 Then np = 1
                n = glGame(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).Lineup(np)
                n = glGA(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).BatStats(n).id  'New 7/30/2012
                BatHand = glGame(glData.RTSGame).glTeam(glGame(glData.RTSGame).Bat).BatRoster(n).Bats
                If BatHand = 3 Then BatHand = 3 - n1
                If BatHand <> n1 Then
                    ReturnVal = 1
                End If
            End If
        End If
        Return ReturnVal
    End Function
    ''' <summary>
    ''' A save spot requires inning NoInns or later and a fielding-side lead. Example: a lead of 3
    ''' with one runner on gives 3 - (2 + 1) = 0, so True.
    ''' </summary>
    Function fGetSave() As Boolean
        Dim ReturnVal As Boolean = False
        Dim o As Integer = 1 - glGame(glData.RTSGame).Bat
        If glGA(glData.RTSGame).inn_2020 >= glGA(glData.RTSGame).NoInns Then
        Else
            Exit Function
        End If
        Dim RunnersOnBase As Integer = 2
        If glGame(glData.RTSGame).Bases(1) > 0 Then RunnersOnBase = RunnersOnBase + 1
        If glGame(glData.RTSGame).Bases(2) > 0 Then RunnersOnBase = RunnersOnBase + 1
        If glGame(glData.RTSGame).Bases(3) > 0 Then RunnersOnBase = RunnersOnBase + 1
        If glGA(glData.RTSGame).Team(o).Score > glGA(glData.RTSGame).Team(1 - o).Score Then
            ' A lead of 1 to 3 with no outs qualifies even when the bases are empty.
            If glGA(glData.RTSGame).Team(o).Score - glGA(glData.RTSGame).Team(1 - o).Score < 4 And glGame(glData.RTSGame).Outs = 0 Then
                ReturnVal = True
            End If
            Dim n As Integer = glGA(glData.RTSGame).Team(o).Score - glGA(glData.RTSGame).Team(1 - o).Score - RunnersOnBase
            If n < 1 Then ReturnVal = True
        End If
        Return ReturnVal
    End Function
    ''' <summary>
    ''' Picks one candidate from glData.Found with a chance proportional to its FoundIP weight. The
    ''' weights are totalled, fRand(n) gives a pick, and the first running total at or above the
    ''' pick wins. Example: with weights 3 and 5, a pick up to 3 selects the first candidate.
    ''' </summary>
    Function fFindPitcher(ByVal sCanDS As Boolean) As Integer
        Dim ReturnVal = 0 'We will return the pitcher's id (not the main id)
        Dim t As Integer = (1 - glGame(glData.RTSGame).Bat)
        Dim n As Long = 0
        For i As Integer = 1 To glData.Found.NoFound
            n = n + glData.Found.FoundIP(i)
        Next i
        Dim pick As Long = fRand(n)
        n = 0
        For i As Integer = 1 To glData.Found.NoFound
            n = n + glData.Found.FoundIP(i)
            If pick <= n Then
                ReturnVal = glData.Found.FoundID(i)
                Exit For
            End If
        Next i
        ' When nothing is selected, no records are written and 0 is returned.
        If ReturnVal > 0 Then
            If sCanDS = True Then DoubleSwitch()
            Dim pid As Integer = (glGA(glData.RTSGame).Team(t).PitchStats(glGame(glData.RTSGame).Team(t).PitcherUp).id)
            With glGame(glData.RTSGame).Team(t)
                ' The record is code 30, then the inning, the outgoing pitcher, the incoming id
                ' and the pitcher slot, each as two characters. Right keeps only the last two
                ' digits, so values above 99 lose their leading digits.
                .Subs += "30" ' no. 2020/21 No_Subs Npm 14/4/8
                .Subs += Right("00" & Format(glGA(glData.RTSGame).inn_2020), 2)
                .Subs += Right("00" & Format(pid), 2)
                .Subs += Right("00" & Format(ReturnVal), 2)
                .Subs += Right("00" & Format(glGame(glData.RTSGame).Team(t).PitcherSlot), 2)
            End With
            With glGame(glData.RTSGame).ThisPBP
                ' The same record is appended to this play-by-play entry for the fielding team.
                .Subs(t) += "30"
                .Subs(t) += Right("00" & Format(glGA(glData.RTSGame).inn_2020), 2)
                .Subs(t) += Right("00" & Format(pid), 2)
                .Subs(t) += Right("00" & Format(ReturnVal), 2)
                .Subs(t) += Right("00" & Format(glGame(glData.RTSGame).Team(t).PitcherSlot), 2)
            End With
            ' SubPosted gains one character for each record appended to Subs.
            glGame(glData.RTSGame).Team(t).SubPosted += "0"
            ' Without a DH, a code 40 record also places fGetPitchBat's value for the new pitcher
            ' into the pitcher slot.
            If glGA(glData.RTSGame).Team(t).DH = 0 Then
                With glGame(glData.RTSGame).Team(t)
                    .Subs += "40" ' no. 2020/21 No_Subs Npm 14/4/8
                    .Subs += Right("00" & Format(glGA(glData.RTSGame).inn_2020), 2)
                    .Subs += Right("00" & Format(fGetPitchBat(ReturnVal)), 2)
                    .Subs += Right("00" & Format(glGame(glData.RTSGame).Team(t).PitcherSlot), 2)
                    .Subs += Right("00" & Format("1"), 2)
                End With
                glGame(glData.RTSGame).Team(t).SubPosted += "0"
            End If
            ' The posted records are applied here. ReliefPitcherOptionNew runs only when AutoSub
            ' is off for the fielding team.
            MakeActualSubs(t)
            If glGame(glData.RTSGame).AutoOptions.AutoSub(t) = False Then ReliefPitcherOptionNew()
        Else
            ReturnVal = 0
        End If
        Return ReturnVal
    End Function
    ''' <summary>
    ''' Returns True when the fielding side's pitcher slot comes up within the next three batters,
    ''' counting the batter already up. Slot 0 never counts.
    ''' </summary>
    Function fPitcherUpDS() As Boolean 'The pitcher is up right after 
        'the starter is pulled
        Dim fieldTeam As Integer = 1 - glGame(glData.RTSGame).Bat
        Dim ReturnVal As Boolean = False
        Dim bu As Integer = glGame(glData.RTSGame).Team(fieldTeam).BatterUp
        Dim pu As Integer = glGame(glData.RTSGame).Team(fieldTeam).PitcherSlot
        If pu = 0 Then
        ElseIf pu > 3 Then
            ' Example: slot 6 with batter 5 up gives (6 - 5 + 9) Mod 9 = 1, so True. Batter 3 up
            ' gives 12 Mod 9 = 3, so False.
            If (pu - bu + 9) Mod 9 < 3 Then ReturnVal = True
        Else
            ' For slots 1 to 3 the distance wraps around the order. Example: slot 2 with batter 8
            ' up gives 2+9-8 = 3, so not True.
            If bu <= pu Then
                ReturnVal = True
            Else
                If pu + 9 - bu < 3 Then ReturnVal = True
            End If
        End If
        Return ReturnVal
    End Function
    ''' <summary>
    ''' Reads a fielding-team lineup spot and returns Real_S(25) from that batter's database record.
    ''' An empty spot returns 0.
    ''' </summary>
    Function fGetPlayerOPS(ByVal sLu) As Single
        Dim OPS As Single = 0.0
        Dim n As Integer = glGame(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).Lineup(sLu)
        If n > 0 Then
            Dim id As Integer = glGA(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).BatStats(n).id
            OPS = glBattersDB(glGame(glData.RTSGame).glTeam(1 - glGame(glData.RTSGame).Bat).BatRoster(id).MainID).Stats.Real_S(25)
        End If
        Return OPS
    End Function
End Module
