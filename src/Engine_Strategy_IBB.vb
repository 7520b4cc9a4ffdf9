''' <summary>
''' Decides whether the fielding side's AI gives the batter up an intentional walk, and runs the
''' walk if it does. fIBB is the entry point: it honours a ForceIBB set for the current batter, or
''' else calls DoesAIIBB, which tries the Power, DP, Pitcher and Bottom9 checks in turn. Each check
''' rates the batter up against later lineup slots with fGetwOBA_B, wrapping slots past 9 back to 1.
''' The checks then test outs, bases, fGetLead and the inning, and Power and DP finish with an fRand
''' roll against a scaled value. All state is read from and written to glGame and glGA at index
''' glData.RTSGame.
''' </summary>
Module Engine_Strategy_IBB
    ''' <summary>
    ''' The first check to set ThisPBP.IBB wins, because each later check is skipped once the flag
    ''' is true. bLoogy reaches only Power and DP, where it forces the walk once their earlier exits
    ''' are passed. Pitcher and Bottom9 have no random roll.
    ''' </summary>
    Public Sub DoesAIIBB(Optional ByVal bLoogy As Boolean = False)
        'a.k.a. do AI pitchers think the best IBB is an IBB?

        DoesAIIBB_Power(bLoogy)

        'Step on the gas possibility:
        If glGame(glData.RTSGame).ThisPBP.IBB = False Then DoesAIIBB_DP(bLoogy)

        'Problem case 1
        If glGame(glData.RTSGame).ThisPBP.IBB = False Then DoesAIIBB_Pitcher()

        If glGame(glData.RTSGame).ThisPBP.IBB = False Then DoesAIIBB_Bottom9()

    End Sub

    Public Sub DoesAIIBB_Bottom9()

        'Do an IBB in the bottom of the 9th with runners + 2
        'to get a force at third with 0 out
        'or a force at third or 2nd BO with 1 out
        'or to convert AB equity into walk equity (batter's on 2nd or 2nd & 3rd)

        Dim fBatCS(2) As Single
        Dim lBat As Integer

        Dim glBS As Integer = glGame(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).BatterUp
        ' Fills fBatCS for the batter up and the next two slots, wrapping past slot 9, so batter
        ' up 8 gives slots 8, 9 and 1.
        For h = 0 To 2
            Dim lBS As Integer = glBS + h
            If lBS > 9 Then lBS = lBS - 9
            lBat = glGame(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).Lineup(lBS)
            lBat = glGA(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).BatStats(lBat).id
            'Note CS = GB in some respects
            fBatCS(h) = fGetwOBA_B(glGame(glData.RTSGame).Bat, lBat, False, True, 0)
        Next

        ' With 0 outs, the batter two slots ahead is compared with the batter up; with 1 out, the
        ' next batter is. A higher later score ends the check.
        If glGame(glData.RTSGame).Outs = 0 Then
            If fBatCS(2) > fBatCS(0) Then Return
        End If

        If glGame(glData.RTSGame).Outs = 1 Then
            If fBatCS(1) > fBatCS(0) Then Return
        End If

        ' The walk then needs all of these: the batter up is not the pitcher's slot, the batting
        ' side is index 1, inn_2020 has reached NoInns, fGetLead is 0, there are fewer than 2
        ' outs, a runner is on third, and first or second is empty.
        If glGame(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).BatterUp <> glGame(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).PitcherSlot Then
            If glGame(glData.RTSGame).Bat = 1 And glGA(glData.RTSGame).inn_2020 > (glGA(glData.RTSGame).NoInns - 1) Then
                If fGetLead() = 0 Then
                    If glGame(glData.RTSGame).Outs < 2 Then
                        If glGame(glData.RTSGame).Bases(3) > 0 Then
                            If glGame(glData.RTSGame).Bases(2) = 0 Or glGame(glData.RTSGame).Bases(1) = 0 Then
                                glGame(glData.RTSGame).ThisPBP.IBB = True
                                TestOutputIBB(1)
                            End If
                        End If
                    End If
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Walks the batter up only with 2 outs and only when the pitcher's slot bats next, so that the
    ''' weaker pitcher's slot comes up.
    ''' </summary>
    Public Sub DoesAIIBB_Pitcher()

        'Defines pitcher too scared to pitch to batter & thinks
        'next guy's better to face because on base guy often steals
        'Also hey maybe IBB 9 to set up force at 2nd with 2 outs

        Dim i As Integer
        Dim fBatCS(4) As Single
        Dim lBatSlot As Integer, lBatter As Integer

        ' Fielding teams with a Year from 1 to 1929 skip this check; a Year of 0 does not.
        If glTeamsDB(glGA(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).id).Year < 1930 And glTeamsDB(glGA(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).id).Year > 0 Then Exit Sub

        Dim bDo As Boolean
        Dim glPitS As Integer = glGame(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).PitcherSlot
        Dim glBS As Integer = glGame(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).BatterUp

        If glGame(glData.RTSGame).Outs < 2 Then Exit Sub

        ' The pitcher's slot must follow the batter up, e.g. batter 5 with pitcher 6, or batter 9
        ' with pitcher 1 at the wrap.
        If glPitS = glBS + 1 Then bDo = True
        If glBS = 9 And glPitS = 1 Then bDo = True
        If bDo = False Then Exit Sub

        For h = 0 To 1
            lBatSlot = glBS + h
            If lBatSlot > 9 Then lBatSlot = lBatSlot - 9
            lBatter = glGame(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).Lineup(lBatSlot)
            lBatter = glGA(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).BatStats(lBatter).id
            'Note CS = GB in some respects
            fBatCS(h) = fGetwOBA_B(glGame(glData.RTSGame).Bat, lBatter, False, True, 0)
        Next

        ' The batter up must score above 0.25 and strictly above the next slot.
        If fBatCS(0) <= 0.25 Then Exit Sub
        If fBatCS(0) <= fBatCS(1) Then Exit Sub

        ' An IBBProfile of -2 on the fielding team turns this check off; every other value goes
        ' on.
        Select Case glTeamsDB(glGA(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).id).Profile.IBBProfile
            Case -2
                Exit Sub
            Case Else

        End Select

        ' Three base states are tried, each with first base empty: second and third with a next
        ' score of at most 0.22, or third only or second only with at most 0.15. The IBB guard on
        ' the later two stops TestOutputIBB(2) from running twice.
        If fBatCS(1) <= 0.22 Then
            If glGame(glData.RTSGame).Bases(1) = 0 And glGame(glData.RTSGame).Bases(2) > 0 And glGame(glData.RTSGame).Bases(3) > 0 Then
                glGame(glData.RTSGame).ThisPBP.IBB = True
                TestOutputIBB(2)
            End If
        End If

        If fBatCS(1) <= 0.15 And glGame(glData.RTSGame).ThisPBP.IBB = False Then
            If glGame(glData.RTSGame).Bases(1) = 0 And glGame(glData.RTSGame).Bases(2) = 0 And glGame(glData.RTSGame).Bases(3) > 0 Then
                glGame(glData.RTSGame).ThisPBP.IBB = True
                TestOutputIBB(2)
            End If
        End If

        If fBatCS(1) <= 0.15 And glGame(glData.RTSGame).ThisPBP.IBB = False Then
            If glGame(glData.RTSGame).Bases(1) = 0 And glGame(glData.RTSGame).Bases(2) > 0 And glGame(glData.RTSGame).Bases(3) = 0 Then
                glGame(glData.RTSGame).ThisPBP.IBB = True
                TestOutputIBB(2)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Counts, over rows 1 to 6 of the Matrix of the batter in slot sB, the rows whose column 4
    ''' reads 1 and the rows whose column 1 reads 35, so the result runs from 0 to 12. DoesAIIBB_DP
    ''' passes BatterUp + 1, which can be 10, hence the wrap to slot 1.
    ''' </summary>
    Public Function fGetIBBDP(sB As Integer) As Integer

        'Give extra credit for situations where batter slot X
        'hits in front of dangerous batter slot sB

        Dim i As Integer = 0
        If sB = 10 Then sB = 1
        Dim lBat As Integer = glGame(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).Lineup(sB)
        lBat = glGA(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).BatStats(lBat).id

        Dim iR As Integer
        For h = 1 To 6
            ' Entries are read with Val, so text that does not start with a number counts as 0.
            iR = Val(glGame(glData.RTSGame).glTeam(glGame(glData.RTSGame).Bat).BatRoster(lBat).Matrix(h, 4))
            If iR = 1 Then i = i + 1
            iR = Val(glGame(glData.RTSGame).glTeam(glGame(glData.RTSGame).Bat).BatRoster(lBat).Matrix(h, 1))
            If iR = 35 Then i = i + 1
        Next

        fGetIBBDP = i

    End Function

    ''' <summary>
    ''' Walks the batter up to reach a weaker next batter with a nonzero fGetIBBDP count, with 1 out
    ''' and first base empty, and decides with a random roll.
    ''' </summary>
    Public Sub DoesAIIBB_DP(ByVal bLoogy As Boolean)
        Dim fBat(1) As Single

        Dim sGame As String
        Dim iThisB As Integer
        Dim sneg As Boolean

        Dim glPitS As Integer = glGame(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).PitcherSlot

        Dim glBS As Integer = glGame(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).BatterUp
        For h = 0 To 1
            Dim lbs As Integer = glGame(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).BatterUp + h
            If lbs > 9 Then lbs = lbs - 9
            Dim lbat As Integer = glGame(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).Lineup(lbs)
            lbat = glGA(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).BatStats(lbat).id
            'Note CS = GB in some respects
            fBat(h) = fGetwOBA_B(glGame(glData.RTSGame).Bat, lbat, False, True, 0)
        Next

        ' The batter up must outscore the next batter by at least 0.04: 0.360 against 0.330 exits,
        ' while 0.380 against 0.330 goes on.
        If fBat(1) + 0.04 > fBat(0) Then Exit Sub
        If fGetIBBDP(glBS + 1) = 0 Then Exit Sub
        If glPitS = glBS Then Exit Sub

        sGame = "000"
        iThisB = fGetLead()

        ' An fGetLead value outside -1 to 5 ends the check.
        If iThisB > 5 Or iThisB < -1 Then Exit Sub

        ' sGame marks occupied bases as three digits, first base to third, so runners on second
        ' and third give 011.
        sGame = "000"
        If glGame(glData.RTSGame).Bases(1) > 0 Then Mid(sGame, 1, 1) = "1"
        If glGame(glData.RTSGame).Bases(2) > 0 Then Mid(sGame, 2, 1) = "1"
        If glGame(glData.RTSGame).Bases(3) > 0 Then Mid(sGame, 3, 1) = "1"

        sneg = False

        ' Only 1 out with first base empty and a runner on second, third, or both sets sneg.
        Select Case sGame
            Case "010"
                If glGame(glData.RTSGame).Outs = 1 Then sneg = True
                Exit Select
            Case "011"
                If glGame(glData.RTSGame).Outs = 1 Then sneg = True
                Exit Select
            Case "001"
                If glGame(glData.RTSGame).Outs = 1 Then sneg = True
                Exit Select
        End Select

        If sneg = False Then Exit Sub

        ' The base value is 10, or 30 with second and third both taken. An fGetLead of 0 or -1
        ' doubles it, any other value halves it, and fielding teams with a Year of 1 to 1929
        ' divide it by 5; each result is stored back as an Integer.
        Dim iVal As Integer = 10
        If sGame = "011" Then iVal = 30

        'Adjust for lead
        Select Case iThisB
            Case 0
                iVal = iVal * 2
            Case -1
                iVal = iVal * 2
            Case Else
                iVal = iVal / 2
        End Select

        If glTeamsDB(glGA(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).id).Year < 1930 And glTeamsDB(glGA(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).id).Year > 0 Then iVal /= 5

        Dim sIBBAdj As Single
        Dim innT As Integer = glGA(glData.RTSGame).inn_2020
        ' Innings 1 to 3 scale the value by 0.3, innings 4 to 6 by 1.2, and later innings by 1.5.
        Select Case innT
            Case 1, 2, 3
                sIBBAdj = 0.3
            Case 4, 5, 6
                sIBBAdj = 1.2
            Case Else
                sIBBAdj = 1.5
        End Select

        iVal = iVal * sIBBAdj * fGetProfileFactor(6)

        ' Worked case with runners on second and third, fGetLead 0 and inning 8: 30 doubles to 60,
        ' times 1.5 gives 90, and with a profile factor of 1 the roll threshold is 135. bLoogy
        ' forces the walk without the roll.
        If fRand(100) <= (((iVal * 1.5))) Or bLoogy Then
            glGame(glData.RTSGame).ThisPBP.IBB = True
            TestOutputIBB(3)
        End If

    End Sub

    ''' <summary>
    ''' Walks a batter up whose P_HR is nonzero when the batters after him score lower, and sets the
    ''' roll threshold from P_HR and P_AB, which are Real_T(18) and Real_T(13) in glBattersDB.
    ''' </summary>
    Public Sub DoesAIIBB_Power(ByVal bLoogy As Boolean)
        Dim fBatavg(4) As Single

        Dim glBS As Integer = glGame(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).BatterUp
        Dim lbat As Integer = glGame(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).Lineup(glBS)
        lbat = glGA(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).BatStats(lbat).id

        Dim P_HR As Integer = glBattersDB(glGame(glData.RTSGame).glTeam(glGame(glData.RTSGame).Bat).BatRoster(lbat).MainID).Stats.Real_T(18)
        Dim P_AB As Integer = glBattersDB(glGame(glData.RTSGame).glTeam(glGame(glData.RTSGame).Bat).BatRoster(lbat).MainID).Stats.Real_T(13)

        ' A batter with a P_HR of 0 is never walked by this check.
        If P_HR = 0 Then Exit Sub

        For h = 0 To 4
            Dim lbs As Integer = glGame(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).BatterUp + h
            If lbs > 9 Then lbs = lbs - 9
            Dim lSlotBat As Integer = glGame(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).Lineup(lbs)
            lSlotBat = glGA(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).BatStats(lSlotBat).id
            ' Slots with an id of 0 leave fBatavg at 0 and add nothing to sNextHit.
            If lSlotBat > 0 Then fBatavg(h) = fGetwOBA_B(glGame(glData.RTSGame).Bat, lSlotBat, False, True, 0)
        Next

        Dim sNextHit As Single

        ' sNextHit weights the batters after this one by outs: with 0 outs, 0.42, 0.29 and 0.29
        ' over the next three; with 1 out, 0.56 and 0.44 over the next two; with 2 outs, the next
        ' batter alone.
        Select Case glGame(glData.RTSGame).Outs
            Case 0
                sNextHit = fBatavg(1) * 0.42
                sNextHit = sNextHit + fBatavg(2) * 0.29
                sNextHit = sNextHit + fBatavg(3) * 0.29
            Case 1
                sNextHit = fBatavg(1) * 0.56
                sNextHit = sNextHit + fBatavg(2) * 0.44
            Case 2
                sNextHit = fBatavg(1)
        End Select

        ' With bLoogy, the next batter may score up to 0.02 above the batter up. Otherwise
        ' sNextHit must be at least 0.02 below him.
        If bLoogy = True Then
            'Return if batting averages are higher than best possible IBB benefit
            If fBatavg(1) - 0.02 > fBatavg(0) Then Exit Sub
        Else
            If sNextHit + 0.02 > fBatavg(0) Then Exit Sub
        End If

        Dim sGame As String = "000"

        Dim iThisB As Integer = fGetLead()

        If iThisB > 5 Or iThisB < -1 Then Exit Sub

        sGame = "000"
        If glGame(glData.RTSGame).Bases(1) > 0 Then Mid(sGame, 1, 1) = "1"
        If glGame(glData.RTSGame).Bases(2) > 0 Then Mid(sGame, 2, 1) = "1"
        If glGame(glData.RTSGame).Bases(3) > 0 Then Mid(sGame, 3, 1) = "1"

        Dim sNeg As Boolean

        ' Only 2 outs with first base empty and a runner on second, third, or both qualifies, so
        ' only the 2-out weighting of sNextHit ever leads to the roll.
        Select Case sGame
            Case "010"
                If glGame(glData.RTSGame).Outs = 2 Then sNeg = True
                Exit Select
            Case "001"
                If glGame(glData.RTSGame).Outs = 2 Then sNeg = True
                Exit Select
            Case "011"
                If glGame(glData.RTSGame).Outs = 2 Then sNeg = True
                Exit Select
        End Select

        If sNeg = False Then Exit Sub

        ' bgpow is P_HR times 0.15 rounded to an Integer, so a P_HR of 3 (0.45 rounds to 0) ends
        ' the check, while 4 (0.6 rounds to 1) does not.
        Dim bgpow As Integer = P_HR * 0.15
        If bgpow = 0 Then Exit Sub
        ' A P_AB under 15 is scaled by 1.8, and one from 15 to 19 by 1.6.
        If P_AB < 15 Then
            P_AB = P_AB * 1.8
        ElseIf P_AB < 20 Then
            P_AB = P_AB * 1.6
        End If

        ' Example: a P_HR of 40 gives a bgpow of 6, a P_AB of 18 becomes 29 after the 1.6 scale,
        ' and 29 / 6 * 100 rounds to 483.
        Dim val As Integer = System.Math.Round(P_AB / bgpow * 100, 0)

        If glTeamsDB(glGA(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).id).Year < 1930 And glTeamsDB(glGA(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).id).Year > 0 Then val /= 5

        Dim sIBBAdj As Single
        Dim innT As Integer = glGA(glData.RTSGame).inn_2020
        ' The inning scale matches the DP check, except that later innings use 1.6.
        Select Case innT
            Case 1, 2, 3
                sIBBAdj = 0.3
            Case 4, 5, 6
                sIBBAdj = 1.2
            Case Else
                sIBBAdj = 1.6
        End Select

        val = val * sIBBAdj

        val = val * fGetProfileFactor(6)

        ' bLoogy forces the walk once every earlier exit has been passed.
        If fRand(100) <= val Or bLoogy Then
            glGame(glData.RTSGame).ThisPBP.IBB = True
            TestOutputIBB(4)
        End If

    End Sub

    ''' <summary>
    ''' Returns True after running a walk and False otherwise. When no auto mode applies,
    ''' ThisPBP.IBB is used as it already stands.
    ''' </summary>
    Public Function fIBB() As Boolean

        ' Any pending ReRoll column flag blocks the walk outright.
        If glGame(glData.RTSGame).ReRoll_Col3 = True Or glGame(glData.RTSGame).ReRoll_Col4 = True Or glGame(glData.RTSGame).ReRoll_Col5 = True Then
            Return False
        End If

        ' The AI decides in full auto, in auto-continue, or when the fielding side's AutoAtBat is
        ' set. A ForceIBB equal to the batter's UID skips the AI checks.
        If glGame(glData.RTSGame).Auto = True Or glGame(glData.RTSGame).AutoContinue = True Or glGame(glData.RTSGame).AutoOptions.AutoAtBat(1 - glGame(glData.RTSGame).Bat) = True Then
            If glGame(glData.RTSGame).ForceIBB = glUIDDB(fGetBatterUID()).UID Then
                glGame(glData.RTSGame).ThisPBP.IBB = True
                TestOutputIBB(5)
            Else
                DoesAIIBB()
            End If

            ' ForceIBB is cleared whether or not it matched, so it applies to one decision only.
            glGame(glData.RTSGame).ForceIBB = ""

            ' When only the fielding side is automated, an AI walk can be put to the user through
            ' ShowConfirmStrategy(3), whose answer in glData.AIConfirm replaces the flag. The dice
            ' panel stays hidden during the prompt.
            If glGame(glData.RTSGame).Auto = False And glGame(glData.RTSGame).AutoContinue = False Then
                If glGame(glData.RTSGame).ThisPBP.IBB = True And glUserOptions.AIConfirmIBB = True Then
                    glSeasonW.stk_dice.Visibility = System.Windows.Visibility.Hidden
                    ShowConfirmStrategy(3)
                    glGame(glData.RTSGame).ThisPBP.IBB = glData.AIConfirm
                End If
            End If
        End If

        ' In non-auto play, both branches show the dice panel again, and the walk branch also
        ' clears it.
        If glGame(glData.RTSGame).ThisPBP.IBB = True Then
            glGame(glData.RTSGame).ForceBunt = False
            If glGame(glData.RTSGame).Auto = False And glGame(glData.RTSGame).AutoContinue = False Then
                glSeasonW.stk_dice.Visibility = System.Windows.Visibility.Visible
                glSeasonW.stk_dice.Children.Clear()
            End If


            ' The pitch code flags and BatCode are reset before IBB() runs, so the walk starts
            ' from a blank pitch code.
            glGame(glData.RTSGame).pitch.PitchCode.LargeW = False
            glGame(glData.RTSGame).pitch.PitchCode.SmallW = False
            glGame(glData.RTSGame).pitch.PitchCode.SmallK = False
            glGame(glData.RTSGame).pitch.PitchCode.Star = False
            glGame(glData.RTSGame).pitch.BatCode = ""


            IBB()
            Return True
        Else
            If glGame(glData.RTSGame).Auto = False And glGame(glData.RTSGame).AutoContinue = False Then
                glSeasonW.stk_dice.Visibility = System.Windows.Visibility.Visible
            End If
            Return False
        End If

    End Function

    ''' <summary>
    ''' Sets ForwardBatter, BFPBatter and InitialChart first, so they are in place before
    ''' BaseOnBalls(True). It then shows the IBB chart with sound 4 and runs CopyBaseAnim(True) and
    ''' PitchControl(False) in that order.
    ''' </summary>
    Public Sub IBB()
        glGame(glData.RTSGame).ThisPBP.ForwardBatter = True
        glGame(glData.RTSGame).ThisPBP.BFPBatter = True
        glGame(glData.RTSGame).pitch.InitialChart = True

        PlayChartBookSound(4)
        ShowChartBook("General", "IBB", False, False)

        BaseOnBalls(True)

        CopyBaseAnim(True)

        PitchControl(False)

    End Sub

End Module
