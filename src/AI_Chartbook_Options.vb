''' <summary>
''' Each public routine chooses a numbered option for the current game and writes it to
''' glGame(glData.RTSGame).pitch.AIOption. Most set a default first and then overwrite it as later
''' tests match, so the last matching test decides. The inputs are the inning compared with NoInns,
''' the outs, the score, runner speeds from fGetRunner, fielder ratings, and the base results of
''' fWhereTyingRun and fWhereWinningRun. fCriticalRun and f2ToWin are shared Boolean helpers. The
''' Auto routines do not call one another, and the only thing they write is that one AIOption field.
''' </summary>
Module AI_Chartbook_Options
    ''' <summary>
    ''' Returns True only when base sBase is occupied, the inning is later than NoInns minus 3, and
    ''' the batting team is tied or behind by exactly one. With NoInns = 9 that means the 7th inning
    ''' on. The batting side is Team(Bat) and the other side is Team(1 - Bat), so Bat must be 0 or
    ''' 1.
    ''' </summary>
    Public Function fCriticalRun(sBase As Integer) As Boolean
        fCriticalRun = False
        If glGame(glData.RTSGame).Bases(sBase) > 0 Then
            'game tied or down one
            'Base is set
            If glGA(glData.RTSGame).inn_2020 > glGA(glData.RTSGame).NoInns - 3 Then
                If glGA(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).Score = glGA(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).Score _
                    Or glGA(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).Score = glGA(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).Score - 1 Then fCriticalRun = True
            End If
        End If
    End Function
    ''' <summary>
    ''' True only with exactly one out, an inning later than NoInns - 1, Bat = 1, and Team(0) ahead
    ''' of Team(1) by any margin.
    ''' </summary>
    Public Function f2ToWin() As Boolean
        f2ToWin = False
        If glGame(glData.RTSGame).Outs = 1 Then
            'one out
            If glGA(glData.RTSGame).inn_2020 > glGA(glData.RTSGame).NoInns - 1 And glGame(glData.RTSGame).Bat = 1 Then
                'bottom of ninth
                If glGA(glData.RTSGame).Team(0).Score > glGA(glData.RTSGame).Team(1).Score Then f2ToWin = True
            End If
        End If
    End Function
    ''' <summary>
    ''' Defaults to 2. From inning NoInns on, it switches to 1 when either run helper returns base
    ''' 0.
    ''' </summary>
    Public Sub AutoTurnSingle()
        glGame(glData.RTSGame).pitch.AIOption = 2
        If glGA(glData.RTSGame).inn_2020 > glGA(glData.RTSGame).NoInns - 1 Then
            If fWhereTyingRun() = 0 Or fWhereWinningRun() = 0 Then glGame(glData.RTSGame).pitch.AIOption = 1
        End If
    End Sub
    ''' <summary>
    ''' Worked examples: a critical runner on first with speed 4 and no outs gives 2. The same
    ''' runner with speed 3 and one out misses the first test, skips the two-out block, and fails
    ''' the speed &gt; 3 test at the end, so it stays 1.
    ''' </summary>
    Public Sub AutoScoreFrom1st()
        Dim sSp As Integer
        Dim sCritical As Boolean
        glGame(glData.RTSGame).pitch.AIOption = 1
        sSp = fGetRunner(1).Speed
        sCritical = fCriticalRun(1)
        If sCritical And glGame(glData.RTSGame).Outs < 2 And sSp > 3 Then
            glGame(glData.RTSGame).pitch.AIOption = 2
            Exit Sub
        End If
        ' With two outs in a critical spot the speed bar drops from above 3 to above 2, and the
        ' routine exits either way.
        If sCritical And glGame(glData.RTSGame).Outs = 2 Then
            If sSp > 2 Then glGame(glData.RTSGame).pitch.AIOption = 2
            Exit Sub
        End If
        If glGame(glData.RTSGame).Outs < 2 Then
            If sSp > 3 Then glGame(glData.RTSGame).pitch.AIOption = 2
        End If
    End Sub
    ''' <summary>
    ''' This is the reverse of AutoTurnSingle. From inning NoInns on, it picks 1 when either run
    ''' helper returns a base above 0; otherwise it stays 2.
    ''' </summary>
    Public Sub AutoBatterDouble()
        glGame(glData.RTSGame).pitch.AIOption = 2
        If glGA(glData.RTSGame).inn_2020 > glGA(glData.RTSGame).NoInns - 1 And (fWhereTyingRun() > 0 Or fWhereWinningRun() > 0) Then _
                glGame(glData.RTSGame).pitch.AIOption = 1
    End Sub
    Public Sub AutoCol4DP()
        ' A runner on first alone, with second and third empty, always gives 2 before any inning
        ' check.
        If glGame(glData.RTSGame).Bases(1) > 0 And glGame(glData.RTSGame).Bases(2) = 0 And glGame(glData.RTSGame).Bases(3) = 0 Then
            glGame(glData.RTSGame).pitch.AIOption = 2
            Exit Sub
        End If
        ' A tying run at the lead runner's base picks 1 in any inning. A winning run there picks 1
        ' only after inning NoInns - 2, for example from the 8th when NoInns is 9.
        If fWhereTyingRun() = fGetLeadRunner() Or (fWhereWinningRun() = fGetLeadRunner() And glGA(glData.RTSGame).inn_2020 > glGA(glData.RTSGame).NoInns - 2) Then
            'Let's try to score the tying run - but don't hold up
            glGame(glData.RTSGame).pitch.AIOption = 1
        Else
            glGame(glData.RTSGame).pitch.AIOption = 2
        End If
    End Sub
    Public Sub AutoRunnerOrBatter()
        Dim sLead As Integer
        glGame(glData.RTSGame).pitch.AIOption = 1
        ' A helper result of 0 ends the routine with the default 1 already set.
        If fWhereTyingRun() = 0 Or fWhereWinningRun() = 0 Then Exit Sub ' need to score
        sLead = fGetLeadRunner()
        If glGA(glData.RTSGame).inn_2020 > glGA(glData.RTSGame).NoInns - 2 Then
            'Only set for lead runner if coming in
            If fWhereTyingRun() = sLead Or fWhereWinningRun() = sLead Then glGame(glData.RTSGame).pitch.AIOption = 2
        End If
        ' This is checked last and only ever sets 2. So a lead runner with speed 2 or less gives 2
        ' even when the late-inning test above did not match.
        If fGetRunner(sLead).Speed <= 2 Then glGame(glData.RTSGame).pitch.AIOption = 2 ' Don't try unless fast
    End Sub
    Public Sub AutoSetFieldersChoice()
        Dim sSp As Integer
        Dim sFast As Integer
        Dim test As Integer
        sFast = 0
        test = 7
        ' Keeps the lowest runner speed, up to the starting ceiling of 7. Because the test is <=,
        ' a tie goes to the higher base: runners on first and third with speed 3 each leave sFast
        ' = 3. If no occupied base has a speed of 7 or less, AIOption ends as 0.
        For x = 1 To 3
            If glGame(glData.RTSGame).ThisPBP.Base(x) > 0 Then
                sSp = fGetRunner(x).Speed
                If sSp <= test Then
                    test = sSp
                    sFast = x
                End If
            End If
        Next
        glGame(glData.RTSGame).pitch.AIOption = sFast
    End Sub
    ''' <summary>
    ''' The order of tests matters. A tying-run result of 0 wins first and gives 2. A winning-run
    ''' result of 1 comes next and gives 1. Only after those does the speed of the runner on first
    ''' decide: speed 1 or 2 gives 1, anything else gives 2.
    ''' </summary>
    Public Sub AutoRPCutOff()
        'Util 3 - Re-wrote but kept basic structure (what's the point of winning rules?)
        If fWhereTyingRun() = 0 Then
            glGame(glData.RTSGame).pitch.AIOption = 2
        ElseIf fWhereWinningRun() = 1 Then
            glGame(glData.RTSGame).pitch.AIOption = 1
        Else
            glGame(glData.RTSGame).pitch.AIOption = 1
            Select Case fGetRunner(1).Speed
                Case 1, 2
                    glGame(glData.RTSGame).pitch.AIOption = 1
                Case Else
                    glGame(glData.RTSGame).pitch.AIOption = 2
            End Select
        End If
    End Sub
    Public Sub AutoRunnerOrBatter78()
        Dim sBase As Integer
        Dim sCritical As Boolean
        sBase = fGetLeadRunner()
        'run to 3rd vs F7 or F8 in close or late
        sCritical = fCriticalRun(2)
        ' The tests run in order. A default of 1 becomes 2 if the run from second is critical, and
        ' also becomes 2 if fielder 6's rating is below 3 plus the outs. Finally, one out forces 1
        ' whatever came before. Example: two outs and a rating of 4 gives 4 < 5, so 2.
        glGame(glData.RTSGame).pitch.AIOption = 1
        If sCritical Then glGame(glData.RTSGame).pitch.AIOption = 2
        If fGetFielderDef(6) < 3 + glGame(glData.RTSGame).Outs Then glGame(glData.RTSGame).pitch.AIOption = 2
        If glGame(glData.RTSGame).Outs = 1 Then glGame(glData.RTSGame).pitch.AIOption = 1
    End Sub
    Public Sub AutoBatterOrHome()
        ' Picks 1 only when fGetLead is above 3 and there is either exactly one out or fielder 2's
        ' rating is below 3.
        If fGetLead() > 3 And (glGame(glData.RTSGame).Outs = 1 Or fGetFielderDef(2) < 3) Then
            glGame(glData.RTSGame).pitch.AIOption = 1
        Else
            glGame(glData.RTSGame).pitch.AIOption = 2
        End If
    End Sub
    ''' <summary>
    ''' Compares the error rating of ThisPBP.Fielder(1) with a threshold that depends on the
    ''' situation: 63 when the run from third is critical, 53 when it is not, and 36 when it is not
    ''' critical and f2ToWin holds. The checks only ever set 2, so going past any of them is enough.
    ''' Example: a rating of 40, not critical, with f2ToWin true gives 2.
    ''' </summary>
    Public Sub AutoLetBallDrop()
        Dim sErr As Integer
        Dim sCritical As Boolean
        Dim s2ToWin As Boolean
        sErr = fGetFielderError(glGame(glData.RTSGame).ThisPBP.Fielder(1))
        sCritical = fCriticalRun(3)
        s2ToWin = f2ToWin()
        glGame(glData.RTSGame).pitch.AIOption = 1
        If sCritical And sErr > 63 Then glGame(glData.RTSGame).pitch.AIOption = 2
        If Not sCritical And sErr > 53 Then glGame(glData.RTSGame).pitch.AIOption = 2
        If Not sCritical And s2ToWin And sErr > 36 Then glGame(glData.RTSGame).pitch.AIOption = 2
    End Sub
    Public Sub AutoSetPitchersChoice()
        'last day new method
        Dim sBatSpeed As Integer
        Dim sBestR As Integer
        Dim sSpeed As Integer
        Dim x As Integer
        Dim sBase As Integer
        sBase = 0
        ' Late in a game within one run, the option is the base of the tying run plus one, or else
        ' the base of the winning run plus one. A helper result of -1 skips that case, and a
        ' batter result of 0 maps to option 1.
        If glGA(glData.RTSGame).inn_2020 > glGA(glData.RTSGame).NoInns - 1 Then
            ' greater than 8 
            If Math.Abs(fGetLead) <= 1 Then
                'score tying run
                sBase = fWhereTyingRun()
                If sBase > -1 Then
                    'You have a tying run with less than 2 outs
                    glGame(glData.RTSGame).pitch.AIOption = sBase + 1
                    Exit Sub
                End If
                sBase = fWhereWinningRun()
                If sBase > -1 Then
                    'You have a potential winning run
                    glGame(glData.RTSGame).pitch.AIOption = sBase + 1
                    Exit Sub
                End If
            End If
        End If
        ' ok, we only have a normal situation
        sBatSpeed = fGetBatterSpeed()
        sBestR = -1
        ' First pass: goes from third base down to first and stops at the first runner with speed
        ' 2 or less. If there is none, a batter with speed below 3 is picked.
        For x = 3 To 1 Step -1
            If glGame(glData.RTSGame).ThisPBP.Base(x) > 0 Then
                sSpeed = fGetRunner(x).Speed
                If sSpeed <= 2 Then
                    sBatSpeed = sSpeed
                    sBestR = x
                    Exit For
                End If
            End If
        Next
        If sBestR = -1 Then
            ' no slow runners
            If fGetBatterSpeed() < 3 Then sBestR = 0
        End If
        If sBestR = -1 Then
            'Best speed
            sBatSpeed = fGetBatterSpeed()
            sBestR = 0 'bAT
            ' Last resort: the slowest of the batter and the runners, with ties going to the
            ' higher base. Example: batter speed 4, first speed 3, second speed 5 gives sBestR =
            ' 1, so AIOption = 2.
            For x = 1 To 3
                If glGame(glData.RTSGame).ThisPBP.Base(x) > 0 Then
                    sSpeed = fGetRunner(x).Speed
                    If sSpeed <= sBatSpeed Then
                        sBatSpeed = sSpeed
                        sBestR = x
                    End If
                End If
            Next
        End If
        glGame(glData.RTSGame).pitch.AIOption = sBestR + 1
    End Sub
    Public Sub AutoHRForce()
        glGame(glData.RTSGame).pitch.AIOption = 1
        ' Only with fewer than two outs can this change from 1 to 2. It does so when a tying or
        ' winning run is on first after inning NoInns - 2, or when the runner on first has speed
        ' below 3.
        If glGame(glData.RTSGame).Outs < 2 Then
            If glGA(glData.RTSGame).inn_2020 > glGA(glData.RTSGame).NoInns - 2 Then
                'seventh +
                If fWhereTyingRun() = 1 Or fWhereWinningRun() = 1 Then
                    glGame(glData.RTSGame).pitch.AIOption = 2
                End If
            End If
            If fGetRunner(1).Speed < 3 Then glGame(glData.RTSGame).pitch.AIOption = 2
        End If
    End Sub
    Public Sub AutoScoreFrom2nd()
        Dim sSp As Integer
        glGame(glData.RTSGame).pitch.AIOption = 1
        sSp = fGetRunner(2).Speed
        ' From inning NoInns on, when the tying or winning run is on second, the decision is made
        ' here and the routine exits. It gives 2 for speed above 2 or for two outs, and otherwise
        ' keeps 1 without reaching the general rule below.
        If glGA(glData.RTSGame).inn_2020 > glGA(glData.RTSGame).NoInns - 1 Then
            'eighth +
            If fWhereTyingRun() = 2 Or fWhereWinningRun() = 2 Then
                'critical situations
                If fGetRunner(2).Speed > 2 Or glGame(glData.RTSGame).Outs = 2 Then
                    glGame(glData.RTSGame).pitch.AIOption = 2
                    Exit Sub
                Else
                    Exit Sub
                End If
            End If
        End If
        ' General rule: speed above 3 gives 2, and so does speed above 2 with two outs.
        If sSp > 3 Or (sSp > 2 And glGame(glData.RTSGame).Outs = 2) Then glGame(glData.RTSGame).pitch.AIOption = 2
    End Sub
    Public Sub AutoThrowHome()
        ' Both branches default to 2. The result is 1 only when first is occupied, fGetLead is
        ' below -2, and the runner on second has speed above 3.
        If glGame(glData.RTSGame).Bases(1) = 0 Then
            glGame(glData.RTSGame).pitch.AIOption = 2
        Else
            glGame(glData.RTSGame).pitch.AIOption = 2
            If fGetLead() < -2 And fGetRunner(2).Speed > 3 Then glGame(glData.RTSGame).pitch.AIOption = 1
        End If
    End Sub
    Public Sub AutoWPtoThird()
        glGame(glData.RTSGame).pitch.AIOption = 1
        ' A rating below 3 for fielder 2 gives 2.
        If fGetFielderDef(2) < 3 Then glGame(glData.RTSGame).pitch.AIOption = 2
    End Sub
    Public Sub AutoBuntLead()
        Dim sLead As Integer
        Dim sChance As Integer
        sLead = fGetLeadRunner()
        ' When BuntHold3 is set, the runner on first is judged instead of the lead runner.
        If glGame(glData.RTSGame).pitch.BuntHold3 Then sLead = 1
        ' sChance is the runner's speed minus 3 plus a fielding term. When fielder 2 makes the
        ' play the term is 6 minus that fielder's rating; otherwise it is the fielding player's
        ' rating. Example: speed 4 with fielder 2 rated 4 gives 1 + 2 = 3, which is not below 3,
        ' so 1.
        sChance = fGetRunner(sLead).Speed - 3
        If glGame(glData.RTSGame).ThisPBP.Fielder(1) = 2 Then
            sChance = sChance + 6 - fGetFielderDef(2)
        Else
            sChance = sChance + fGetFielderDef(glGame(glData.RTSGame).ThisPBP.Fielder(1))
        End If
        glGame(glData.RTSGame).pitch.AIOption = 1
        ' A late-inning tying or winning run at the judged base, with fewer than two outs, gives 2
        ' and skips the sChance test.
        If glGame(glData.RTSGame).Outs < 2 Then
            If glGA(glData.RTSGame).inn_2020 > glGA(glData.RTSGame).NoInns - 2 Then
                'seventh +
                If fWhereTyingRun() = sLead Or fWhereWinningRun() = sLead Then
                    glGame(glData.RTSGame).pitch.AIOption = 2
                    Exit Sub
                End If
            End If
        End If
        glGame(glData.RTSGame).pitch.AIOption = 1
        If sChance < 3 Then glGame(glData.RTSGame).pitch.AIOption = 2
    End Sub
    Public Sub AutoHoldOrHome()
        glGame(glData.RTSGame).pitch.AIOption = 1
        ' A runner on second with speed above 3 gives 2.
        If fGetRunner(2).Speed > 3 Then glGame(glData.RTSGame).pitch.AIOption = 2
    End Sub
    Public Sub AutoFoulOrSF()
        glGame(glData.RTSGame).pitch.AIOption = 2
        ' Gives 1 when the run from third is critical or that runner's speed is above 2; otherwise
        ' 2.
        If fCriticalRun(3) Or fGetRunner(3).Speed > 2 Then glGame(glData.RTSGame).pitch.AIOption = 1
    End Sub
    Public Sub AutoTagUp()
        glGame(glData.RTSGame).pitch.AIOption = 2
        ' The same speed test as AutoTryOnWP with the options swapped: a runner on third with
        ' speed above 2 gives 1 here.
        If fGetRunner(3).Speed > 2 Then glGame(glData.RTSGame).pitch.AIOption = 1
    End Sub
    Public Sub AutoTryOnWP()
        glGame(glData.RTSGame).pitch.AIOption = 1
        If fGetRunner(3).Speed > 2 Then glGame(glData.RTSGame).pitch.AIOption = 2
    End Sub
    Public Sub AutoRPManagerSqueeze()
        ' Always gives 1, with no game state read.
        glGame(glData.RTSGame).pitch.AIOption = 1
    End Sub
    Public Sub AutoRPManagerSacrifice()
        glGame(glData.RTSGame).pitch.AIOption = 1
    End Sub
    Public Sub AutoRPSACOrFoul()
        Dim sLead As Integer
        sLead = fGetLead()
        glGame(glData.RTSGame).pitch.AIOption = 2
        ' Gives 1 only when fGetLead is above 2 with exactly one out.
        If sLead > 2 And glGame(glData.RTSGame).Outs = 1 Then glGame(glData.RTSGame).pitch.AIOption = 1
    End Sub
    Public Sub AutoRPManagerStealHome()
        glGame(glData.RTSGame).pitch.AIOption = 2
        ' A runner on third with speed above 3 gives 1.
        If fGetRunner(3).Speed > 3 Then glGame(glData.RTSGame).pitch.AIOption = 1
    End Sub
    Public Sub AutoRPManagerDoubleSteal()
        Dim sLead As Integer
        sLead = fGetLead()
        glGame(glData.RTSGame).pitch.AIOption = 2
        ' Speed 4 or 5 gives 1. Speed 3 gives 1 when not ahead after inning NoInns - 3, and speed
        ' 2 does the same after inning NoInns - 2. Example with NoInns = 9 and a tie in the 7th:
        ' speed 3 gives 1, but speed 2 gives 2 because 7 is not > 7. Any other speed stays 2.
        Select Case fGetRunner(2).Speed
            Case 4, 5
                glGame(glData.RTSGame).pitch.AIOption = 1
            Case 3
                If sLead <= 0 And glGA(glData.RTSGame).inn_2020 > glGA(glData.RTSGame).NoInns - 3 Then glGame(glData.RTSGame).pitch.AIOption = 1
            Case 2
                If sLead <= 0 And glGA(glData.RTSGame).inn_2020 > glGA(glData.RTSGame).NoInns - 2 Then glGame(glData.RTSGame).pitch.AIOption = 1
        End Select
    End Sub
    Public Sub AutoRPDoubleSteal()
        glGame(glData.RTSGame).pitch.AIOption = 1
        ' Gives 2 when the runner on first is faster than the runner on second.
        If fGetRunner(1).Speed > fGetRunner(2).Speed Then glGame(glData.RTSGame).pitch.AIOption = 2
    End Sub
    Public Sub AutoRareBouncer101()
        glGame(glData.RTSGame).pitch.AIOption = 2
        ' With no outs, a margin of less than 3 either way gives 1. With one out, an error rating
        ' below 53 for fielder 6 gives 1. Two outs always leave 2.
        If glGame(glData.RTSGame).Outs = 0 Then
            If Math.Abs(fGetLead()) < 3 Then glGame(glData.RTSGame).pitch.AIOption = 1
        End If
        If glGame(glData.RTSGame).Outs = 1 Then
            If fGetFielderError(6) < 53 Then glGame(glData.RTSGame).pitch.AIOption = 1
        End If
    End Sub
    Public Sub AutoBreakForSecond()
        Dim sCritical As Boolean
        sCritical = fCriticalRun(3)
        ' Three outcomes: 1 when the run from third is critical, 2 when the fielding team leads by
        ' more than 3, and 3 otherwise.
        If sCritical Then
            glGame(glData.RTSGame).pitch.AIOption = 1
        ElseIf glGA(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).Score - glGA(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).Score > 3 Then
            glGame(glData.RTSGame).pitch.AIOption = 2
        Else
            glGame(glData.RTSGame).pitch.AIOption = 3
        End If
    End Sub
    Public Sub AutoStealorHold111()
        glGame(glData.RTSGame).pitch.AIOption = 1
        If fGetRunner(3).Speed > 2 Then glGame(glData.RTSGame).pitch.AIOption = 2
    End Sub
    Public Sub AutoCol4Roll()
        Dim sCritical As Boolean
        glGame(glData.RTSGame).pitch.AIOption = 2
        sCritical = fCriticalRun(3)
        ' No outs, or one out with the run from third critical, gives 1. With one out that is not
        ' critical, the result is 1 when fRand(2) returns 1.
        If glGame(glData.RTSGame).Outs = 0 Or (glGame(glData.RTSGame).Outs = 1 And sCritical) Then glGame(glData.RTSGame).pitch.AIOption = 1
        If glGame(glData.RTSGame).Outs = 1 And fRand(2) = 1 Then glGame(glData.RTSGame).pitch.AIOption = 1
    End Sub
    Public Sub AutoRareTag111()
        'Updates AI to throw home on central situations when < 3 runs are needed
        'this should work for most scenarios - either the lead or the trailing runner
        Dim sCritical As Boolean
        Dim sSp As Integer
        Dim test As Integer
        Dim x As Integer
        Dim sFast As Integer
        sCritical = fCriticalRun(3) 'initial critical situation
        test = 10
        sFast = 0
        ' The same slowest-runner scan as AutoSetFieldersChoice but with a ceiling of 10. It
        ' yields 0 when no base is occupied, and a critical run from third then overrides the
        ' result with 3.
        For x = 1 To 3
            If glGame(glData.RTSGame).ThisPBP.Base(x) > 0 Then
                sSp = fGetRunner(x).Speed
                If sSp <= test Then
                    test = sSp
                    sFast = x
                End If
            End If
        Next
        glGame(glData.RTSGame).pitch.AIOption = sFast
        If sCritical Then glGame(glData.RTSGame).pitch.AIOption = 3
    End Sub
End Module
