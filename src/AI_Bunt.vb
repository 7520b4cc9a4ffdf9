''' <summary>
''' Decides whether the computer-managed batting team bunts on the current pitch, and records the
''' decision in the shared glGame and glGA records for the game indexed by glData.RTSGame.
''' DoesAIBunt either honours a one-shot ForceBunt flag or builds a percentage chance from several
''' factors multiplied together: base state, outs, score margin, inning, the batter's AIBunt rating
''' and the current pitcher's ERA. fGetERA supplies the yearly ERA baseline, and fGetProfileFactor
''' scales the result by the batter's bunt profile. When Infield is True the chance is only stored
''' in pitch.BuntChance. When Predict is True a successful roll stores a sentinel value instead of
''' setting the bunt.
''' </summary>
Module AI_Bunt
    Public Sub DoesAIBunt(Optional Infield As Boolean = False, Optional Predict As Boolean = False)
        ' Builds a three-character base-state key, one character per base from first to third,
        ' with "1" where a runner is present; runners on first and third give "101".
        Dim sRunners As String = "000"
        If glGame(glData.RTSGame).Bases(1) > 0 Then Mid(sRunners, 1, 1) = "1"
        If glGame(glData.RTSGame).Bases(2) > 0 Then Mid(sRunners, 2, 1) = "1"
        If glGame(glData.RTSGame).Bases(3) > 0 Then Mid(sRunners, 3, 1) = "1"
        Dim iLead As Integer = fGetLead()

        ' Forced path: the flag is cleared at once so it applies to a single pitch, and it is
        ' ignored while the call is only asking for an infield chance or a prediction.
        If glGame(glData.RTSGame).ForceBunt And (Infield = False) And Predict = False Then
            glGame(glData.RTSGame).ForceBunt = False
            glGame(glData.RTSGame).ThisPBP.Bunt = True
            glGame(glData.RTSGame).pitch.BuntType = 2
            ' Order matters because the third-base check overrides the bases-empty default; "011"
            ' ends at type 3, and "101" reaches type 3 before the next line may move it back to 2
            ' with the runner held.
            If sRunners = "000" Then glGame(glData.RTSGame).pitch.BuntType = 1
            If Right(sRunners, 1) = "1" Then glGame(glData.RTSGame).pitch.BuntType = 3
            If sRunners = "101" Then If Not (fGetBatterBunt() = 1 And fGetRunner(3).Speed = 5) Then glGame(glData.RTSGame).pitch.BuntType = 2 : glGame(glData.RTSGame).pitch.BuntHold3 = True
        Else
            ' Cleared first so that any early exit below leaves the infield/predict caller reading
            ' a chance of zero.
            glGame(glData.RTSGame).pitch.BuntChance = 0
            If glGame(glData.RTSGame).Balls2 Then Exit Sub 'For now, if we're using the bot...
            ' A factor of zero comes from a batter profile Bunt value of -2, which rules the bunt
            ' out entirely.
            If fGetProfileFactor(4) = 0 Then Exit Sub
            ' Resolves the current batter in three steps, from lineup slot to BatStats entry to
            ' roster MainID; sngID keeps that batter's Real_S(19) value for the pitcher override
            ' further down.
            Dim iSlot As Integer = glGame(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).BatterUp
            Dim iPlayer As Integer = glGame(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).Lineup(iSlot)
            iPlayer = glGA(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).BatStats(iPlayer).ID
            Dim sngID As Single = glBattersDB(glGame(glData.RTSGame).glTeam(glGame(glData.RTSGame).Bat).BatRoster(iPlayer).MainID).Stats.Real_S(19)
            ' Moves to the next hitter, wrapping after the ninth slot, so BatterUp 9 becomes slot
            ' 1.
            iSlot = glGame(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).BatterUp + 1
            If iSlot > 9 Then iSlot -= 9
            iPlayer = glGame(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).Lineup(iSlot)
            iPlayer = glGA(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).BatStats(iPlayer).ID
            Dim sng As Single = glBattersDB(glGame(glData.RTSGame).glTeam(glGame(glData.RTSGame).Bat).BatRoster(iPlayer).MainID).Stats.Real_S(19)
            ' When the pitcher hits next, a Bunt rating above 3 on him cancels. Otherwise, before
            ' inning NoInns-1, a next hitter whose Real_S(19) is under 0.2 cancels.
            If glGame(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).PitcherSlot = iSlot Then
                If glGame(glData.RTSGame).glTeam(glGame(glData.RTSGame).Bat).BatRoster(iPlayer).Bunt > 3 Then Exit Sub
            Else
                If glGA(glData.RTSGame).inn_2020 < (glGA(glData.RTSGame).NoInns - 1) And sng < 0.2 Then Exit Sub
            End If

            If fGetBatterBunt() = 5 Then Exit Sub
            ' Each base state has its own window of allowed fGetLead values, and states not listed
            ' pass unchecked. For example, with only a runner on second, values from -2 to 3
            ' continue.
            Select Case sRunners
                Case "100"
                    If fGetLead() < -1 Or fGetLead() > 2 Then Exit Sub
                Case "010"
                    If fGetLead() < -2 Or fGetLead() > 3 Then Exit Sub
                Case "001"
                    If fGetLead() < 0 Or fGetLead() > 3 Then Exit Sub
                Case "110"
                    If fGetLead() < -2 Or fGetLead() > 2 Then Exit Sub
                Case "101"
                    If fGetLead() < 0 Or fGetLead() > 3 Then Exit Sub
            End Select
            ' sng2 is the pitcher adjustment and stays 1 unless it is early in the game and the
            ' opposing PitcherUp equals 1.
            Dim sng2 As Single = 1
            If glGA(glData.RTSGame).inn_2020 < (glGA(glData.RTSGame).NoInns - 3) And glGame(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).PitcherUp = 1 Then
                Dim sngERA As Single = fGetERA(fGetPitcherYear(1 - glGame(glData.RTSGame).Bat))
                Dim sngCurrentERA As Single = fGetPitcherERA()
                ' fGetERA returns 0 for a year missing from its file, so this guard avoids
                ' dividing by zero and leaves sng2 at 1.
                If sngERA > 0 Then
                    ' The current-to-season ERA ratio is clamped to 0.5..1.5, so sng2 = 2 - ratio
                    ' also lies in 0.5..1.5. A 6.0 current ERA against 4.0 gives a ratio of 1.5
                    ' and sng2 0.5, while 2.2 against 4.4 gives 1.5.
                    Dim sngDiff As Single = sngCurrentERA / sngERA
                    If sngDiff > 1.5 Then sngDiff = 1.5
                    If sngDiff < 0.5 Then sngDiff = 0.5
                    If sngDiff > 1 Then
                        sng2 = 2 - sngDiff
                        ' Here iSlot holds the Lineup entry at the batter's slot, not the slot
                        ' number. Values 3 to 7 combined with a batter year after 1929 cancel the
                        ' bunt when the pitcher is struggling.
                        iSlot = glGame(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).Lineup(glGame(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).BatterUp)
                        If iSlot > 2 And iSlot < 8 Then If fGetBatterYear() > 1929 Then Exit Sub
                    Else
                        sng2 = 2 - sngDiff
                    End If
                End If
            End If

            ' sngBunt adds weight only when the pitcher bats with an AIBunt rating above 50; a
            ' rating of 80 gives 0.8 * 0.75 = 0.6.
            Dim sngBunt As Single = 0
            Dim iBunt As Integer = fGetBatter(glGame(glData.RTSGame).Bat).AIBunt
            If iBunt > 50 Then
                If glGame(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).BatterUp = glGame(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).PitcherSlot Then
                    sngBunt = iBunt / 100 * 0.75
                    If sngBunt > 1 Then sngBunt = 1
                End If
            End If
            ' sngLast is the base weight for the runner/out situation, and it stays 0 for any
            ' combination not assigned below, such as two outs.
            Dim sngLast As Single
            Dim iChance As Integer
            Select Case sRunners
                Case "000"
                    If Math.Abs(fGetLead()) > 3 Then iChance = 0
                    Select Case glGame(glData.RTSGame).Outs
                        Case 0
                            If fGetBatterBunt() = 1 And fGetBatterSpeed() = 1 Then
                                sngLast = sngBunt / 3
                            End If
                        Case 1
                            If fGetBatterBunt() = 1 And fGetBatterSpeed() = 1 Then
                                sngLast = sngBunt / 3
                            End If
                        Case 2
                            sngLast = 0
                    End Select
                    If fGetBatterBunt() < 6 Then sngLast = 0

                Case "100"
                    If fGetLead() < -1 Or fGetLead() > 2 Then Exit Sub
                    Select Case glGame(glData.RTSGame).Outs
                        Case 0
                            sngLast = 1.5 + sngBunt
                        Case 1
                            sngLast = (0.5 + sngBunt) * 0.8
                        Case 2
                            sngLast = 0
                    End Select
                Case "010"
                    Select Case glGame(glData.RTSGame).Outs
                        Case 0
                            sngLast = 1.7
                        Case 1
                            sngLast = sngBunt * 0.3
                        Case 2
                            sngLast = 0
                    End Select
                Case "001"
                    Select Case glGame(glData.RTSGame).Outs
                        Case 0
                            sngLast = 0
                        Case 1
                            sngLast = 0.2 'interesting that they'd actually stop this man from stealing...
                            ' With one out and a runner only on third, the base is 0.2 plus half
                            ' of sngBunt for a runner speed above 3. It is then zeroed unless the
                            ' runner's speed is at least 5 and fGetBatterBunt is at most 1.
                            If sngBunt > 0 And fGetRunner(3).Speed > 3 Then sngLast = sngLast + sngBunt / 2
                            sngLast = sngLast
                            If fGetRunner(3).Speed < 5 Or fGetBatterBunt() > 1 Then sngLast = 0
                        Case 2
                            sngLast = 0
                    End Select
                Case "110"
                    Select Case glGame(glData.RTSGame).Outs
                        Case 0
                            sngLast = 3.9
                        Case 1
                            sngLast = (0.4 + sngBunt) * 0.7
                        Case 2
                            sngLast = 0
                    End Select
                Case "101"
                    Select Case glGame(glData.RTSGame).Outs
                        Case 0
                            sngLast = 0.4
                        Case 1
                            sngLast = 0.5
                        Case 2
                            sngLast = 0
                    End Select
                Case "011"
                    Select Case glGame(glData.RTSGame).Outs
                        Case 0
                            sngLast = 0
                        Case 1
                            sngLast = 0
                        Case 2
                            sngLast = 0
                    End Select
                Case "111"
                    Select Case glGame(glData.RTSGame).Outs
                        Case 0
                            sngLast = 0
                        Case 1
                            sngLast = 0
                        Case 2
                            sngLast = 0
                    End Select
            End Select

            ' sngScore depends on the batting team's margin. Trailing by 1 or tied late raises it,
            ' while a margin of 4 or more either way falls to Case Else and blocks the bunt.
            Dim sngScore As Single = 1
            Select Case glGA(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).Score - glGA(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).Score
                Case -1
                    If glGA(glData.RTSGame).inn_2020 > (glGA(glData.RTSGame).NoInns - 1) Then sngScore = 4
                Case 0
                    If glGA(glData.RTSGame).inn_2020 > (glGA(glData.RTSGame).NoInns - 2) Then sngScore = 3
                Case 1, 2, -2
                    If sRunners = "100" And glGame(glData.RTSGame).Outs = 0 Then
                        If glGA(glData.RTSGame).inn_2020 > (glGA(glData.RTSGame).NoInns - 5) Then sngScore = 2
                    End If
                    If sRunners = "110" And glGame(glData.RTSGame).Outs = 0 Then
                        If glGA(glData.RTSGame).inn_2020 > (glGA(glData.RTSGame).NoInns - 2) Then
                            If iBunt >= 25 Then sngScore = 2.5
                        ElseIf glGA(glData.RTSGame).inn_2020 > 4 Then
                            If iBunt >= 50 Then sngScore = 2
                        End If
                    End If
                Case 3, -3
                    If glGA(glData.RTSGame).inn_2020 > (glGA(glData.RTSGame).NoInns - 3) Then
                        If sngBunt = 0 Then sngScore = 0.2
                    End If
                Case Else
                    sngScore = 0
            End Select
            ' An AIBunt below 3 is shut out early, and late in the game the same low rating
            ' triples any raised score factor, so 2.5 becomes 7.5.
            If glGA(glData.RTSGame).inn_2020 < (glGA(glData.RTSGame).NoInns - 2) And iBunt < 3 Then sngScore = 0
            If glGA(glData.RTSGame).inn_2020 > (glGA(glData.RTSGame).NoInns - 3) And iBunt < 3 And sngScore > 1 Then sngScore = sngScore * 3
            ' Zero when inn_2020 exceeds NoInns-1, side 0 is batting and side 0 leads.
            If glGA(glData.RTSGame).inn_2020 > (glGA(glData.RTSGame).NoInns - 1) And glGame(glData.RTSGame).Bat = 0 And glGA(glData.RTSGame).Team(0).Score > glGA(glData.RTSGame).Team(1).Score Then sngScore = 0
            ' A runner on first in the first inning with BatterUp 2 fixes the factor at 0.5.
            ' Otherwise BatterUp 2 cuts the rating by a quarter, and the result rounds back to an
            ' Integer, so 10 becomes 8.
            If glGA(glData.RTSGame).inn_2020 = 1 And sRunners = "100" And glGame(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).BatterUp = 2 Then
                sngScore = 0.5
            Else
                If glGame(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).BatterUp = 2 Then
                    iBunt = iBunt * 3 / 4
                End If
            End If
            ' Worked case: AIBunt 60, pitcher batting, runner on first, no outs, neutral score.
            ' That gives sngBunt 0.45, sngLast 1.95 and 60 * 1.95 * 1 * 1.3 = 152.1, which rounds
            ' to 152.
            iChance = Math.Round(iBunt * sngLast * sngScore * 1.3, 0)


            ' Trailing by two late with a runner on first and no outs forbids the bunt, whatever
            ' the earlier factors gave.
            If glGA(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).Score - glGA(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).Score = -2 And glGA(glData.RTSGame).inn_2020 > (glGA(glData.RTSGame).NoInns - 1) Then
                If glGame(glData.RTSGame).Bases(1) > 0 And glGame(glData.RTSGame).Outs = 0 Then iChance = 0
            End If
            ' Cases are tested in order, so if NoInns-2 or NoInns-1 equals 2 or 4, the fixed
            ' early-inning factor wins. Each product is rounded back to an Integer; 152 * 0.73
            ' becomes 111.
            Select Case glGA(glData.RTSGame).inn_2020
                Case 2
                    iChance = iChance * 0.73
                Case 4
                    iChance = iChance * 0.87
                Case glGA(glData.RTSGame).NoInns - 2
                    iChance = iChance * 1.51
                Case glGA(glData.RTSGame).NoInns - 1
                    iChance = iChance * 1.59
            End Select

            ' Stacks with the inning factor above, so inning 2 ends up at 0.73 * 0.9 of the
            ' earlier chance.
            If glGA(glData.RTSGame).inn_2020 < 5 Then iChance = iChance * 0.9

            ' The profile factor here is 0.5, 1 or 1.5, because zero already exited. With the 1.15
            ' multiplier and sng2, a chance can rise or fall by well over half.
            iChance = iChance * fGetProfileFactor(4) * 1.15
            iChance = iChance * sng2
            ' A pitcher batting with a low Real_S(19) and a low bunt value gets 1000, far above
            ' the 100 passed to fRand. This override happens only on a real decision that already
            ' has a positive chance.
            If iChance > 0 And Predict = False Then
                'No idea what to do here, so this is my best stab at the matter
                If glGame(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).BatterUp = glGame(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).PitcherSlot Then
                    If sngID <= 0.2 And fGetBatterBunt() < 3 Then iChance = 1000
                    If sngID <= 0.1 And fGetBatterBunt() < 4 Then iChance = 1000
                End If
            End If


            ' No outs with a position player batting adds another 20%; the pitcher override is
            ' untouched because it requires the pitcher slot.
            If iChance > 0 And glGame(glData.RTSGame).Outs = 0 Then
                If glGame(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).BatterUp <> glGame(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).PitcherSlot Then
                    iChance = iChance * 1.2
                End If
            End If

            If iChance > 0 Then
                ' Infield callers receive only the chance, with no roll and no change to ThisPBP.
                If Infield = True Then
                    glGame(glData.RTSGame).pitch.BuntChance = iChance
                Else
                    If fRand(100) <= iChance Then
                        ' One-out bunts by non-pitchers are counted in glData.Bunt1O. Because of
                        ' the single-line If, both the Bunt1OHigh count and the cancel happen only
                        ' when the next hitter's Real_S(19) exceeds 0.2.
                        If glGame(glData.RTSGame).Outs = 1 Then
                            If glGame(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).BatterUp <> glGame(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).PitcherSlot Then
                                glData.Bunt1O += 1
                                If sng > 0.2 Then glData.Bunt1OHigh += 1 : iChance = 0
                            End If
                        End If
                        If iChance > 0 Then
                            ' Prediction stores 99999 as a sentinel for a successful roll, leaving
                            ' ThisPBP and BuntType unchanged.
                            If Predict Then
                                glGame(glData.RTSGame).pitch.BuntChance = 99999
                            Else
                                ' Uses the same bunt-type rules as the forced path: type 1 with
                                ' bases empty, type 3 with a runner on third, otherwise type 2.
                                ' For "101" the runner is held unless the bunt value is 1 and the
                                ' runner's speed is 5.
                                glGame(glData.RTSGame).ThisPBP.Bunt = True
                                glGame(glData.RTSGame).pitch.BuntType = 2
                                If sRunners = "000" Then glGame(glData.RTSGame).pitch.BuntType = 1
                                If Right(sRunners, 1) = "1" Then glGame(glData.RTSGame).pitch.BuntType = 3
                                If sRunners = "101" Then If Not (fGetBatterBunt() = 1 And fGetRunner(3).Speed = 5) Then glGame(glData.RTSGame).pitch.BuntType = 2 : glGame(glData.RTSGame).pitch.BuntHold3 = True
                            End If
                        End If
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Looks up a season ERA in data\era.txt, whose lines are year,era pairs. A missing file gives
    ''' 4.4, a year with no matching line gives 0, and the first matching line wins.
    ''' </summary>
    Function fGetERA(sYearCheck As Integer) As Single
        If IO.File.Exists(glPath & "data\era.txt") = False Then Return 4.4
        fGetERA = 0

        Dim objStream As IO.FileStream = New IO.FileStream(glPath & "data\era.txt", IO.FileMode.Open, IO.FileAccess.Read)
        Dim objReader As IO.StreamReader = New IO.StreamReader(objStream)
        Dim sBuffer As String
        Dim sAns() As String
        Dim ok As Boolean = True

        ' The ok flag ends the scan at the first match; Val treats a non-numeric field as 0.
        Do While Not objReader.EndOfStream And ok = True
            sBuffer = objReader.ReadLine
            sAns = Split(sBuffer, ",")
            If Val(sAns(0)) = sYearCheck Then fGetERA = Val(sAns(1)) : ok = False
        Loop
        objReader.Close()
        objStream.Close()
    End Function

    ''' <summary>
    ''' The parameter has no declared type, so it arrives as Object and is compared numerically. Any
    ''' profile other than 4 or 6, and any listed profile value not matched, returns the neutral 1.
    ''' </summary>
    Function fGetProfileFactor(ByVal sProfile) As Single
        fGetProfileFactor = 1

        Dim iSlot As Integer
        Dim iPlayer As Integer
        Dim iID As Integer
        Select Case sProfile
            Case 4
                ' Follows the same lineup-to-roster chain as DoesAIBunt but indexes glBattersDB
                ' with the roster ID rather than MainID.
                iSlot = glGame(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).BatterUp
                iPlayer = glGame(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).Lineup(iSlot)
                iPlayer = glGA(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).BatStats(iPlayer).ID
                iID = glGame(glData.RTSGame).glTeam(glGame(glData.RTSGame).Bat).BatRoster(iPlayer).ID
                Select Case glBattersDB(iID).Profile.Bunt
                    Case -2
                        fGetProfileFactor = 0
                    Case -1
                        fGetProfileFactor = 0.5
                    Case 1
                        fGetProfileFactor = 1.5
                End Select
            Case 6
                ' Profile 6 reads the fielding team's IBBProfile (side 1 - Bat) and maps -2..2
                ' onto 0.25..1.5.
                Select Case glTeamsDB(glGA(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).ID).Profile.IBBProfile
                    Case -2
                        fGetProfileFactor = 0.25
                    Case -1
                        fGetProfileFactor = 0.5
                    Case 1
                        fGetProfileFactor = 1.25
                    Case 2
                        fGetProfileFactor = 1.5
                End Select
        End Select
    End Function
End Module
