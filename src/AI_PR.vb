''' <summary>
''' Decides, for the batting team of the current game, whether to send pinch runners in for the men
''' on base and whether a new runner should then try a steal. AutoSubRunner is the entry point. It
''' first gives a forced sub to runners that fRunnerGone flags. It then weighs the team's pinch-run
''' profile, the inning, the score and the bench to choose, base by base, between AutoPinchRunner,
''' which ranks bench players by speed, and DedicatedPR, which draws a specialist by weighted
''' lottery. Both substitution routines append the same coded record to the team's Subs and to the
''' play-by-play Subs, call MakeActualSubs, and may set a steal code and call ISStealing. Everything
''' is read and written through the shared glGame, glGA and glBattersDB arrays indexed by
''' glData.RTSGame.
''' </summary>
Module AI_PR

    Public Sub AutoSubRunner()

        Dim iBase As Integer
        Dim bOK As Boolean
        Dim iSpeed As Integer
        Dim bPR As Boolean
        Dim bInningOK As Boolean

        ' Indexed 1 to 3 by base, so element 0 is unused. A base marked here is skipped by the bPR
        ' pass below, so the same runner is not replaced twice.
        Dim bDoneForced(3) As Boolean

        'Do the forced plays first!

        For iBase = 3 To 1 Step -1
            ' Goes from 3rd to 1st. A runner flagged by fRunnerGone gets a forced sub, which skips
            ' the bench-size, position and speed checks in AutoPinchRunner.
            If fRunnerGone(iBase) Then
                AutoPinchRunner(iBase, True)
                bDoneForced(iBase) = True
            End If
        Next iBase


        ' Defaults: no aggressive pinch running, and a runner can only be replaced when his speed
        ' is below iSpeed (3). The profile cases and the bench scan below can raise both.
        bPR = False
        iSpeed = 3
        iBase = 1
        Dim iGoodRunLead As Integer

        ' Batting score minus fielding score, so 0 means tied and -1 means trailing by one. For
        ' example, a batting team with 3 against an opponent's 5 gives -2.
        iGoodRunLead = glGA(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).Score - glGA(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).Score

        ' PRProfile sets how early and how far behind the team starts pinch running. With NoInns
        ' at 9, profile -1 needs inning 9 or later and a tie. Profile 0 needs inning 8 or later
        ' with the team tied or down one. Profile 1 needs inning 8 or later with the team tied or
        ' down up to two, and it lets runners below speed 4 be replaced.
        Select Case glTeamsDB(glGA(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).id).Profile.PRProfile

            Case -1

                If glGA(glData.RTSGame).inn_2020 > glGA(glData.RTSGame).NoInns - 1 Then
                    If iGoodRunLead = 0 Then bPR = True
                    iSpeed = 3
                End If

            Case 0


                If glGA(glData.RTSGame).inn_2020 > glGA(glData.RTSGame).NoInns - 2 Then
                    If iGoodRunLead = 0 Or iGoodRunLead = -1 Then bPR = True
                    iSpeed = 3
                End If

            Case 1

                If glGA(glData.RTSGame).inn_2020 > glGA(glData.RTSGame).NoInns - 2 Then
                    If iGoodRunLead = 0 Or iGoodRunLead = -1 Or iGoodRunLead = -2 Then bPR = True
                    iSpeed = 4
                    iBase = 2
                End If

        End Select

        Dim iPow As Integer
        Dim iAvg As Integer

        ' Looks for the first bench non-pitcher whose doubled Real_T(9)+Real_T(10) beats
        ' Real_T(18). Finding one stops the scan even before inning 6. Only from inning 6 on does
        ' it set bPR (when tied or trailing by up to two) and raise the speed threshold to 5.
        For i As Integer = 1 To glGame(glData.RTSGame).glTeam(glGame(glData.RTSGame).Bat).BatRoster.Count - 1

            Dim sGot As String

            sGot = glBattersDB(glGame(glData.RTSGame).glTeam(glGame(glData.RTSGame).Bat).BatRoster(i).id).sName

            If sGot = "Lintz" Then i = i

            If glGame(glData.RTSGame).glTeam(glGame(glData.RTSGame).Bat).BatRoster(i).InGame = False Then
                If glGame(glData.RTSGame).glTeam(glGame(glData.RTSGame).Bat).BatRoster(i).Pitcher = 0 Then


                    bOK = glBattersDB(glGame(glData.RTSGame).glTeam(glGame(glData.RTSGame).Bat).BatRoster(i).id).Profile.PR = 1


                    ' Example: values of 18 and 12 give iAvg 30; with Real_T(18) at 40, 60 > 40,
                    ' so this player qualifies.
                    iAvg = CInt(glBattersDB(glGame(glData.RTSGame).glTeam(glGame(glData.RTSGame).Bat).BatRoster(i).id).Stats.Real_T(9) + glBattersDB(glGame(glData.RTSGame).glTeam(glGame(glData.RTSGame).Bat).BatRoster(i).id).Stats.Real_T(10))
                    iPow = CInt(glBattersDB(glGame(glData.RTSGame).glTeam(glGame(glData.RTSGame).Bat).BatRoster(i).id).Stats.Real_T(18))

                    If iAvg * 2 > iPow Then
                        If glGA(glData.RTSGame).inn_2020 > 5 Then
                            If iGoodRunLead = 0 Or iGoodRunLead = -1 Or iGoodRunLead = -2 Then bPR = True
                            iSpeed = 5
                            iBase = 2
                        End If
                        Exit For
                    End If

                End If
            End If

        Next i

        ' When bPR is set, each base with a slow enough runner goes to AutoPinchRunner and every
        ' other base falls back to DedicatedPR. Otherwise only DedicatedPR is tried, from 1st to
        ' 3rd.
        If bPR Then

            bInningOK = True

            ' Runs from 3rd to 1st, so an Exit For below also abandons every base behind the one
            ' being checked.
            For iBase = 3 To 1 Step -1

                ' When team 1 bats in inning NoInns or later and the score is tied, a runner on
                ' 1st or 2nd is passed over whenever someone is ahead of him. When team 1 is down
                ' one, a runner on 1st is passed over only when both 2nd and 3rd are occupied.
                If glGame(glData.RTSGame).Bat = 1 And glGA(glData.RTSGame).inn_2020 > glGA(glData.RTSGame).NoInns - 1 Then
                    If glGA(glData.RTSGame).Team(0).Score = glGA(glData.RTSGame).Team(1).Score Then
                        Select Case iBase
                            Case 1
                                If glGame(glData.RTSGame).Bases(2) > 0 Or glGame(glData.RTSGame).Bases(3) > 0 Then Exit For
                            Case 2
                                If glGame(glData.RTSGame).Bases(3) > 0 Then Exit For
                        End Select
                    End If

                    If glGA(glData.RTSGame).Team(0).Score = glGA(glData.RTSGame).Team(1).Score - 1 Then

                        Select Case iBase
                            Case 1
                                If glGame(glData.RTSGame).Bases(2) > 0 And glGame(glData.RTSGame).Bases(3) > 0 Then
                                    Exit For
                                End If
                        End Select

                    End If


                End If

                ' Skips bases that already got a forced sub and bases whose runner already has a
                ' steal code.
                If Not bDoneForced(iBase) Then

                    If glGame(glData.RTSGame).Steal.StealCode(iBase) = vbNullString Then


                        bOK = False

                        ' An empty base leaves bOK False and goes to DedicatedPR, which returns at
                        ' once for an empty base. A runner qualifies if he is slower than iSpeed,
                        ' for example speed 2 against a threshold of 3, unless his profile's
                        ' NoSub(3) is 1.
                        If glGame(glData.RTSGame).Bases(iBase) > 0 Then

                            If fGetRunner(iBase).Speed < iSpeed Then bOK = True

                            If glBattersDB(fGetRunner(iBase).id).Profile.NoSub(3) = 1 Then bOK = False

                        End If


                        If bOK Then
                            bInningOK = False
                            ' If the runner is the current pitcher and fCannotPRPitcher says he
                            ' must stay in, this base gets no substitute at all in this pass.
                            If fCannotPRPitcher(iBase) = False Then
                                AutoPinchRunner(iBase, False)
                            End If
                        Else

                            DedicatedPR(iBase)
                        End If

                    End If

                End If

            Next iBase

        Else


            For iBase = 1 To 3

                DedicatedPR(iBase)

            Next iBase


        End If

    End Sub

    ''' <summary>
    ''' Returns True only when the runner on base sB is the batting team's current pitcher, compared
    ''' by trimmed UIDS, and he may not leave yet. That is the case when his BF(0) count is at or
    ''' below the threshold (0 normally, 2 when glSeasonOptions.BF3 is non-zero) or when
    ''' fPitcherAv(Bat, 5) returns 0. Example: with BF3 on, a pitcher at 2 blocks the sub and one at
    ''' 3 does not, provided fPitcherAv is non-zero.
    ''' </summary>
    Public Function fCannotPRPitcher(ByVal sB As Integer) As Boolean

        fCannotPRPitcher = False

        If Trim$(fGetRunner(sB).UIDS) = Trim$(fGetPitcherUIDS(glGame(glData.RTSGame).Bat)) Then

            Dim iTmp As Integer
            iTmp = 0

            If glSeasonOptions.BF3 <> 0 Then iTmp = 2

            If glGA(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).PitchStats(glGame(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).PitcherUp).BF(0) <= iTmp Then
                fCannotPRPitcher = True
            End If

            If fPitcherAv(glGame(glData.RTSGame).Bat, 5) = 0 Then
                fCannotPRPitcher = True
            End If


        End If

    End Function

    ''' <summary>
    ''' Draws a pinch runner by weighted lottery among bench hitters whose Real_T(9)+Real_T(10) is
    ''' above 20 and more than half of Real_T(18). If the pick is more than one speed point faster
    ''' than the runner, it substitutes him and starts a steal. It returns early for fewer than two
    ''' pinch hitters, innings before 6, a base where fCanSteal is False, a runner whose Real_T(19)
    ''' exceeds 0.25, or a position above 8 or one that fReplacementPos rejects.
    ''' </summary>
    Public Sub DedicatedPR(ByVal iBase As Integer)

        'Do we already have - incase of double entry

        If glGame(glData.RTSGame).Bases(iBase) = 0 Then Exit Sub


        Dim i As Integer
        Dim iPRs() As Integer
        Dim iSpds() As Integer
        Dim lItems() As Integer

        Dim iNumberPRs As Integer
        Dim iTotalSpeed As Integer

        Dim iTotalItems As Integer


        iTotalItems = glGame(glData.RTSGame).glTeam(glGame(glData.RTSGame).Bat).BatRoster.Count - 1


        If fGetNoPinchHitters(glGame(glData.RTSGame).Bat) < 2 Then Exit Sub


        If glGA(glData.RTSGame).inn_2020 < 6 Then Exit Sub

        If fCanSteal(iBase) = False Then Exit Sub

        ReDim iPRs(0)
        ReDim iSpds(0)
        ReDim lItems(0)

        Dim lRunnerInGameSpeed As Integer
        Dim iFieldPos As Integer

        Dim lPinchSpeed As Integer
        Dim iWeight As Integer

        Dim bDoSteal As Boolean
        Dim ilDid As Integer

        Dim lRunner As Integer
        Dim iAvg As Integer, iPow As Integer

        lRunner = glGame(glData.RTSGame).Bases(iBase)

        ' Bases holds a roster index; a value past the roster's last index ends the routine before
        ' it is used to index BatRoster.
        If lRunner > glGame(glData.RTSGame).glTeam(glGame(glData.RTSGame).Bat).BatRoster.Count - 1 Then Exit Sub

        If glBattersDB(glGame(glData.RTSGame).glTeam(glGame(glData.RTSGame).Bat).BatRoster(glGame(glData.RTSGame).Bases(iBase)).id).Stats.Real_T(19) > 0.25 Then Exit Sub

        iFieldPos = glGA(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).BatStats(glGame(glData.RTSGame).Bases(iBase)).Field.POS

        If iFieldPos > 8 Then Exit Sub
        If fReplacementPos(iFieldPos, glGame(glData.RTSGame).Bat, True) = False Then Exit Sub


        ' Index 0 of the three arrays is a dummy. Entries 1 to iNumberPRs line up, so the same
        ' index gives a candidate's roster index, his speed times 1000 and his weight.
        For i = 1 To iTotalItems
            If glGame(glData.RTSGame).glTeam(glGame(glData.RTSGame).Bat).BatRoster(i).InGame = False Then
                If glGame(glData.RTSGame).glTeam(glGame(glData.RTSGame).Bat).BatRoster(i).Pitcher = 0 Then

                    iAvg = CInt(glBattersDB(glGame(glData.RTSGame).glTeam(glGame(glData.RTSGame).Bat).BatRoster(i).id).Stats.Real_T(9) + glBattersDB(glGame(glData.RTSGame).glTeam(glGame(glData.RTSGame).Bat).BatRoster(i).id).Stats.Real_T(10))
                    iPow = CInt(glBattersDB(glGame(glData.RTSGame).glTeam(glGame(glData.RTSGame).Bat).BatRoster(i).id).Stats.Real_T(18))
                    If iAvg * 2 > iPow And iAvg > 20 Then

                        iNumberPRs = iNumberPRs + 1
                        ReDim Preserve iPRs(iNumberPRs)
                        ReDim Preserve iSpds(iNumberPRs)
                        ReDim Preserve lItems(iNumberPRs)

                        iPRs(iNumberPRs) = i
                        iSpds(iNumberPRs) = glGame(glData.RTSGame).glTeam(glGame(glData.RTSGame).Bat).BatRoster(i).Speed * 1000

                        ' The weight favours iAvg and penalises power, and is floored at 5. For
                        ' example, iAvg 30 with iPow 24 weighs 22, and iAvg 25 with iPow 45 weighs
                        ' 10. iTotalSpeed holds the sum of these weights, not of speeds.
                        iWeight = CInt(iAvg - (iPow) / 3)

                        If iWeight < 5 Then iWeight = 5

                        lItems(iNumberPRs) = iWeight

                        iTotalSpeed = iTotalSpeed + iWeight

                    End If

                End If


            End If


        Next i

        'Set random number..


        If iNumberPRs > 0 Then

            Dim lTmp As Integer
            ' Roulette pick: walking the running weight total, the first candidate whose
            ' cumulative weight reaches the draw wins. With weights 22 and 10 (total 32), a draw
            ' up to 22 picks the first and 23 to 32 picks the second. If no total reaches the
            ' draw, slot 1 keeps the first candidate.
            lTmp = CInt(fRand(iTotalSpeed))

            iTotalSpeed = 0

            For i = 1 To iNumberPRs

                iTotalSpeed = iTotalSpeed + lItems(i)
                If iTotalSpeed >= lTmp Then

                    ' The winner is copied into slot 1, which is the only slot the rest of the
                    ' routine reads.
                    iPRs(1) = iPRs(i)
                    iSpds(1) = iSpds(i)
                    Exit For
                End If
            Next i

            ' lPinchSpeed holds the chosen roster index here, not a speed; this index is what
            ' AIConfirmPR and the sub record receive.
            lPinchSpeed = iPRs(1)

            If lPinchSpeed = 0 Then lPinchSpeed = 0


            'Arhh...It's not in the order...

            For i = 1 To 9

                ' Finds the lineup slot, 1 to 9, of the runner being replaced; ilDid stays 0 if he
                ' is not in Lineup.
                If glGame(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).Lineup(i) = glGame(glData.RTSGame).Bases(iBase) Then
                    ilDid = i
                    Exit For
                End If
            Next i


            ' Speeds are stored times 1000, so dividing restores them. The candidate must beat the
            ' runner's speed plus one: against a runner at 2, a candidate at 4 passes and one at 3
            ' does not.
            If iSpds(1) / 1000 > fGetRunner(iBase).Speed + 1 Then

                bDoSteal = False

                If AIConfirmPR(lPinchSpeed, iBase) Then

                    ' Replacing whoever occupies the pitcher's lineup slot marks the current
                    ' pitcher's PitchStats as Left.
                    If ilDid = glGame(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).PitcherSlot Then
                        glGA(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).PitchStats(glGame(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).PitcherUp).Left = True
                    End If

                    'Does runner take steal sign...?

                    lRunnerInGameSpeed = fGetRunner(iBase).Speed


                    ' lItems(0) is reused to hold the BatStats id of the player leaving the lineup
                    ' slot.
                    lItems(0) = glGA(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).BatStats(glGame(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).Lineup(ilDid)).id

                    With glGame(glData.RTSGame).Team(glGame(glData.RTSGame).Bat)

                        ' Sub record: "2", the base digit, then the inning, incoming roster index,
                        ' lineup slot and outgoing id, each as the last two digits of a
                        ' zero-padded number. For example, base 1, inning 8, index 14, slot 3 and
                        ' id 5 append "2108140305". Values of 100 or more keep only their last two
                        ' digits.
                        .Subs = .Subs & "2" & Format$(iBase)
                        .Subs = .Subs & Right$("00" & Format$(glGA(glData.RTSGame).inn_2020), 2)
                        .Subs = .Subs & Right$("00" & Format$(lPinchSpeed), 2)
                        .Subs = .Subs & Right$("00" & Format$(ilDid), 2)
                        .Subs = .Subs & Right$("00" & Format$(lItems(0)), 2)

                    End With

                    With glGame(glData.RTSGame).ThisPBP

                        ' The identical record goes to the play-by-play Subs for the batting side,
                        ' so the two strings grow in step.
                        .Subs(glGame(glData.RTSGame).Bat) = .Subs(glGame(glData.RTSGame).Bat) & "2" & Format$(iBase)
                        .Subs(glGame(glData.RTSGame).Bat) = .Subs(glGame(glData.RTSGame).Bat) & Right$("00" & Format$(glGA(glData.RTSGame).inn_2020), 2)
                        .Subs(glGame(glData.RTSGame).Bat) = .Subs(glGame(glData.RTSGame).Bat) & Right$("00" & Format$(lPinchSpeed), 2)
                        .Subs(glGame(glData.RTSGame).Bat) = .Subs(glGame(glData.RTSGame).Bat) & Right$("00" & Format$(ilDid), 2)
                        .Subs(glGame(glData.RTSGame).Bat) = .Subs(glGame(glData.RTSGame).Bat) & Right$("00" & Format$(lItems(0)), 2)


                    End With

                    ' One "0" is appended to SubPosted for each record, before MakeActualSubs is
                    ' called for the batting side.
                    glGame(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).SubPosted = glGame(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).SubPosted & "0"


                    MakeActualSubs(glGame(glData.RTSGame).Bat)

                    ' The speed is read again after MakeActualSubs and compared with the value
                    ' saved before it; the steal is tried only when the later reading is higher.
                    lPinchSpeed = fGetRunner(iBase).Speed

                    If lPinchSpeed > lRunnerInGameSpeed Then

                        'Runner is faster!



                        lItems(0) = glGA(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).BatStats(glGame(glData.RTSGame).Bases(iBase)).id

                        ' fCanSteal was already checked on entry, so the base rules are not
                        ' rechecked before the steal code is set and ISStealing runs with Needed
                        ' at 31.
                        glGame(glData.RTSGame).Steal.StealCode(iBase) = glGame(glData.RTSGame).glTeam(glGame(glData.RTSGame).Bat).BatRoster(lItems(0)).Steal

                        glGame(glData.RTSGame).Needed = 31


                        ISStealing()

                    End If

                    ' ReplaceBR is set for every sub that AIConfirmPR accepts, whether or not a
                    ' steal was started.
                    glGame(glData.RTSGame).Subbing.ReplaceBR(iBase) = True


                End If
            End If

        End If

    End Sub

    ''' <summary>
    ''' A steal from 3rd is never allowed. From 2nd it is blocked by a steal code on 1st or 3rd or
    ''' by a runner on 3rd. From 1st it is blocked by a steal code on 1st or 2nd or by a runner on
    ''' 2nd. Any base is also blocked after the 7th inning when the margin exceeds three runs, for
    ''' example in the 8th at 6-2.
    ''' </summary>
    Public Function fCanSteal(ByVal iBase As Integer) As Boolean


        fCanSteal = True

        Select Case iBase

            Case 3
                fCanSteal = False
            Case 2
                If glGame(glData.RTSGame).Steal.StealCode(3) <> vbNullString Then fCanSteal = False
                If glGame(glData.RTSGame).Steal.StealCode(1) <> vbNullString Then fCanSteal = False
                If glGame(glData.RTSGame).Bases(3) <> 0 Then fCanSteal = False
            Case 1
                If glGame(glData.RTSGame).Steal.StealCode(2) <> vbNullString Then fCanSteal = False
                If glGame(glData.RTSGame).Steal.StealCode(1) <> vbNullString Then fCanSteal = False
                If glGame(glData.RTSGame).Bases(2) <> 0 Then fCanSteal = False
        End Select

        If glGA(glData.RTSGame).inn_2020 > 7 And Math.Abs(glGA(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).Score - glGA(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).Score) > 3 Then fCanSteal = False


    End Function


    ''' <summary>
    ''' Ranks bench players by speed, with a bonus for games at the runner's fielding position, and
    ''' subs in the top one. When sForce is False it needs at least two pinch hitters, a position of
    ''' 9 or below that fReplacementPos accepts, and a top score more than one speed point above the
    ''' runner. When sForce is True all three are skipped, but AIConfirmPR must still agree.
    ''' </summary>
    Public Sub AutoPinchRunner(ByVal sBase As Integer, ByVal sForce As Boolean)

        Dim i As Integer
        Dim iPRs() As Integer
        Dim iSpds() As Integer

        Dim iNumberPRs As Integer
        Dim iTotalItems As Integer


        iTotalItems = glGame(glData.RTSGame).glTeam(glGame(glData.RTSGame).Bat).BatRoster.Count - 1


        If fGetNoPinchHitters(glGame(glData.RTSGame).Bat) < 2 And sForce = False Then Exit Sub

        ReDim iPRs(0)
        ReDim iSpds(0)

        Dim lPinchSpeed As Integer
        Dim iFieldPos As Integer

        ' Field.POS of the replaced runner decides both eligibility and, for positions 2 to 9, the
        ' defensive bonus added to each candidate's score.
        iFieldPos = glGA(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).BatStats(glGame(glData.RTSGame).Bases(sBase)).Field.POS
        If iFieldPos > 9 And sForce = False Then Exit Sub
        If iFieldPos < 10 And sForce = False Then If fReplacementPos(iFieldPos, glGame(glData.RTSGame).Bat, False) = False Then Exit Sub

        Dim iPow As Integer
        Dim iAvg As Integer

        ' First pass: bench non-pitchers who carry the pinch-run profile flag, pass the same
        ' iAvg/iPow test as DedicatedPR, or are one of two database entries matched by surname,
        ' first name and year.
        For i = 1 To iTotalItems
            If glGame(glData.RTSGame).glTeam(glGame(glData.RTSGame).Bat).BatRoster(i).InGame = False Then
                If glGame(glData.RTSGame).glTeam(glGame(glData.RTSGame).Bat).BatRoster(i).Pitcher = 0 Then

                    Dim bOK As Boolean

                    bOK = glBattersDB(glGame(glData.RTSGame).glTeam(glGame(glData.RTSGame).Bat).BatRoster(i).id).Profile.PR = 1

                    iAvg = CInt(glBattersDB(glGame(glData.RTSGame).glTeam(glGame(glData.RTSGame).Bat).BatRoster(i).id).Stats.Real_T(9) + glBattersDB(glGame(glData.RTSGame).glTeam(glGame(glData.RTSGame).Bat).BatRoster(i).id).Stats.Real_T(10))
                    iPow = CInt(glBattersDB(glGame(glData.RTSGame).glTeam(glGame(glData.RTSGame).Bat).BatRoster(i).id).Stats.Real_T(18))
                    If iAvg * 2 > iPow And iAvg > 20 Then bOK = True


                    With glBattersDB(glGame(glData.RTSGame).glTeam(glGame(glData.RTSGame).Bat).BatRoster(i).id)

                        If .sName = "Lewis" And .cName = "Allan" And .Year = 1973 Then bOK = True
                        If .sName = "Washington" And .cName = "Herb" And .Year = 1974 Then bOK = True

                    End With

                    If bOK Then


                        iNumberPRs = iNumberPRs + 1
                        ReDim Preserve iPRs(iNumberPRs)
                        ReDim Preserve iSpds(iNumberPRs)

                        iPRs(iNumberPRs) = i
                        iSpds(iNumberPRs) = glGame(glData.RTSGame).glTeam(glGame(glData.RTSGame).Bat).BatRoster(i).Speed * 1000


                        ' Before inning NoInns-2, a candidate with games at the runner's position
                        ' (FieldG above 0) gets 1000 plus that game count added. Example, inning 5
                        ' of 9: speed 4 with 30 games there scores 5030 and outranks speed 5 with
                        ' none, at 5000.
                        If iFieldPos > 1 And iFieldPos < 10 Then
                            If glGA(glData.RTSGame).inn_2020 < glGA(glData.RTSGame).NoInns - 2 Then

                                Dim lTmp As Integer, lPos As Integer


                                'If this is 1 - 9 and we can sub in...

                                lTmp = glGame(glData.RTSGame).glTeam(glGame(glData.RTSGame).Bat).BatRoster(i).id

                                lPos = glBattersDB(lTmp).Stats.FieldG(iFieldPos)

                                If lPos > 0 Then
                                    If glGA(glData.RTSGame).inn_2020 < glGA(glData.RTSGame).NoInns - 1 Then
                                        iSpds(iNumberPRs) = iSpds(iNumberPRs) + 1000 + lPos

                                    Else
                                        iSpds(iNumberPRs) = iSpds(iNumberPRs) + lPos

                                    End If

                                End If

                            End If

                        End If

                    End If
                End If


            End If

        Next i

        ' Second pass, run only when no one qualified: every bench non-pitcher, scored the same
        ' way.
        If iNumberPRs = 0 Then

            'no Fly! Add ALL players!
            ReDim iPRs(0)
            ReDim iSpds(0)

            iNumberPRs = 0

            For i = 1 To iTotalItems
                If glGame(glData.RTSGame).glTeam(glGame(glData.RTSGame).Bat).BatRoster(i).InGame = False Then
                    If glGame(glData.RTSGame).glTeam(glGame(glData.RTSGame).Bat).BatRoster(i).Pitcher = 0 Then

                        iNumberPRs = iNumberPRs + 1
                        ReDim Preserve iPRs(iNumberPRs)
                        ReDim Preserve iSpds(iNumberPRs)

                        iPRs(iNumberPRs) = i
                        iSpds(iNumberPRs) = glGame(glData.RTSGame).glTeam(glGame(glData.RTSGame).Bat).BatRoster(i).Speed * 1000

                        If iFieldPos > 1 And iFieldPos < 10 Then
                            If glGA(glData.RTSGame).inn_2020 < glGA(glData.RTSGame).NoInns - 2 Then

                                Dim lTmp As Integer, lPos As Integer


                                'If this is 1 - 9 and we can sub in...

                                lTmp = glGame(glData.RTSGame).glTeam(glGame(glData.RTSGame).Bat).BatRoster(i).id

                                lPos = glBattersDB(lTmp).Stats.FieldG(iFieldPos)

                                If lPos > 0 Then
                                    If glGA(glData.RTSGame).inn_2020 < glGA(glData.RTSGame).NoInns - 1 Then
                                        iSpds(iNumberPRs) = iSpds(iNumberPRs) + 1000 + lPos

                                    Else
                                        iSpds(iNumberPRs) = iSpds(iNumberPRs) + lPos

                                    End If

                                End If
                            End If
                        End If
                    End If
                End If
            Next i
        End If

        ' Third pass, only for forced subs: every player not in the game, pitchers included, so a
        ' forced runner is replaced as long as anyone is left.
        If iNumberPRs = 0 And sForce Then

            'no Fly! Add ALL players who are not the pitcher even if can't play it!
            ReDim iPRs(0)
            ReDim iSpds(0)

            iNumberPRs = 0

            For i = 1 To iTotalItems
                If glGame(glData.RTSGame).glTeam(glGame(glData.RTSGame).Bat).BatRoster(i).InGame = False Then

                    iNumberPRs = iNumberPRs + 1
                    ReDim Preserve iPRs(iNumberPRs)
                    ReDim Preserve iSpds(iNumberPRs)

                    iPRs(iNumberPRs) = i
                    iSpds(iNumberPRs) = glGame(glData.RTSGame).glTeam(glGame(glData.RTSGame).Bat).BatRoster(i).Speed * 1000


                    If iFieldPos > 1 And iFieldPos < 10 Then
                        If glGA(glData.RTSGame).inn_2020 < glGA(glData.RTSGame).NoInns - 2 Then

                            Dim lTmp As Integer, lPos As Integer


                            'If this is 1 - 9 and we can sub in...

                            lTmp = glGame(glData.RTSGame).glTeam(glGame(glData.RTSGame).Bat).BatRoster(i).id

                            lPos = glBattersDB(lTmp).Stats.FieldG(iFieldPos)

                            If lPos > 0 Then
                                If glGA(glData.RTSGame).inn_2020 < glGA(glData.RTSGame).NoInns - 1 Then
                                    iSpds(iNumberPRs) = iSpds(iNumberPRs) + 1000 + lPos

                                Else
                                    iSpds(iNumberPRs) = iSpds(iNumberPRs) + lPos

                                End If

                            End If
                        End If
                    End If
                End If

            Next i
        End If
        ' With no candidate at all, the runner stays on base, forced or not.
        If iNumberPRs = 0 Then Exit Sub
        Dim bSort As Boolean
        Dim ilLoop As Integer

        ' Bubble sort, highest score first, swapping iPRs together with iSpds so each pair stays
        ' aligned; it repeats until a full pass makes no swap.
        Do

            bSort = True

            For i = 1 To iNumberPRs - 1
                If iSpds(i) < iSpds(i + 1) Then
                    ilLoop = iSpds(i)
                    iSpds(i) = iSpds(i + 1)
                    iSpds(i + 1) = ilLoop

                    ilLoop = iPRs(i)
                    iPRs(i) = iPRs(i + 1)
                    iPRs(i + 1) = ilLoop


                    bSort = False
                End If

            Next i
        Loop Until bSort

        lPinchSpeed = iPRs(1)

        If lPinchSpeed = 0 Then lPinchSpeed = 0

        Dim ilDid As Integer

        For i = 1 To 9

            If glGame(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).Lineup(i) = glGame(glData.RTSGame).Bases(sBase) Then
                ilDid = i
                Exit For
            End If
        Next i

        ' Only unforced subs need a clear gain, and the position bonus counts here. Against a
        ' runner of speed 4, a score of 5030 gives 5.03 > 5 and passes, while a plain 5000 gives 5
        ' and fails.
        If sForce = False Then
            If iSpds(1) / 1000 <= fGetRunner(sBase).Speed + 1 Then Exit Sub
        End If

        Dim bDoSteal As Boolean
        bDoSteal = False

        If AIConfirmPR(lPinchSpeed, sBase) Then

            If ilDid = glGame(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).PitcherSlot Then
                glGA(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).PitchStats(glGame(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).PitcherUp).Left = True
            End If

            'Does runner take steal sign...?

            Dim lRunnerInGameSpeed As Integer


            lRunnerInGameSpeed = fGetRunner(sBase).Speed

            Dim lItem As Integer
            lItem = glGA(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).BatStats(glGame(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).Lineup(ilDid)).id

            With glGame(glData.RTSGame).Team(glGame(glData.RTSGame).Bat)

                .Subs = .Subs & "2" & Format$(sBase)
                .Subs = .Subs & Right$("00" & Format$(glGA(glData.RTSGame).inn_2020), 2)
                .Subs = .Subs & Right$("00" & Format$(lPinchSpeed), 2)
                .Subs = .Subs & Right$("00" & Format$(ilDid), 2)
                .Subs = .Subs & Right$("00" & Format$(lItem), 2)

            End With

            With glGame(glData.RTSGame).ThisPBP

                .Subs(glGame(glData.RTSGame).Bat) = .Subs(glGame(glData.RTSGame).Bat) & "2" & Format$(sBase)
                .Subs(glGame(glData.RTSGame).Bat) = .Subs(glGame(glData.RTSGame).Bat) & Right$("00" & Format$(glGA(glData.RTSGame).inn_2020), 2)
                .Subs(glGame(glData.RTSGame).Bat) = .Subs(glGame(glData.RTSGame).Bat) & Right$("00" & Format$(lPinchSpeed), 2)
                .Subs(glGame(glData.RTSGame).Bat) = .Subs(glGame(glData.RTSGame).Bat) & Right$("00" & Format$(ilDid), 2)
                .Subs(glGame(glData.RTSGame).Bat) = .Subs(glGame(glData.RTSGame).Bat) & Right$("00" & Format$(lItem), 2)


            End With

            glGame(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).SubPosted = glGame(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).SubPosted & "0"


            MakeActualSubs(glGame(glData.RTSGame).Bat)

            lPinchSpeed = fGetRunner(sBase).Speed


            Dim iSpeed As Integer


            ' iSpeed and iPow2 recompute the chosen player's iAvg and Real_T(18) figures; iSpeed
            ' is not a running speed here.
            iSpeed = CInt(glBattersDB(glGame(glData.RTSGame).glTeam(glGame(glData.RTSGame).Bat).BatRoster(iPRs(1)).id).Stats.Real_T(9) + glBattersDB(glGame(glData.RTSGame).glTeam(glGame(glData.RTSGame).Bat).BatRoster(iPRs(1)).id).Stats.Real_T(10))
            Dim iPow2 As Integer


            iPow2 = CInt(glBattersDB(glGame(glData.RTSGame).glTeam(glGame(glData.RTSGame).Bat).BatRoster(iPRs(1)).id).Stats.Real_T(18))

            Dim lTmp As Integer
            ' Looked up after MakeActualSubs; the BatStats id found through Bases(sBase) indexes
            ' BatRoster to fetch the Steal code.
            lTmp = glGA(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).BatStats(glGame(glData.RTSGame).Bases(sBase)).id
            Dim sSteal As String
            sSteal = LCase$(glGame(glData.RTSGame).glTeam(glGame(glData.RTSGame).Bat).BatRoster(lTmp).Steal)

            Dim bDidSteal As Boolean
            bDidSteal = False

            With glBattersDB(glGame(glData.RTSGame).glTeam(glGame(glData.RTSGame).Bat).BatRoster(iPRs(1)).id)

                ' One named entry gets a 75 percent chance, fRand(100) <= 75, of counting as a
                ' steal threat even without passing the iAvg/iPow test.
                If .sName = "Lewis" And .cName = "Allan" And .Year = 1973 Then
                    If fRand(100) <= 75 Then
                        bDidSteal = True
                    End If
                End If

            End With

            ' A steal starts only if the chosen player counts as a steal threat and the speed read
            ' after the swap is higher than the one saved before it. The base rules below match
            ' fCanSteal's, but without its late-inning score check.
            If (iSpeed * 2 > iPow2 And iSpeed > 20) Or bDidSteal Then

                If lPinchSpeed > lRunnerInGameSpeed Then

                    'Runner is faster!

                    bDoSteal = True


                    Select Case sBase

                        Case 3
                            bDoSteal = False
                        Case 2
                            If glGame(glData.RTSGame).Steal.StealCode(3) <> vbNullString Then bDoSteal = False
                            If glGame(glData.RTSGame).Steal.StealCode(1) <> vbNullString Then bDoSteal = False
                            If glGame(glData.RTSGame).Bases(3) <> 0 Then bDoSteal = False
                        Case 1
                            If glGame(glData.RTSGame).Steal.StealCode(2) <> vbNullString Then bDoSteal = False
                            If glGame(glData.RTSGame).Steal.StealCode(1) <> vbNullString Then bDoSteal = False
                            If glGame(glData.RTSGame).Bases(2) <> 0 Then bDoSteal = False
                    End Select

                    If bDoSteal Then


                        glGame(glData.RTSGame).Steal.StealCode(sBase) = glGame(glData.RTSGame).glTeam(glGame(glData.RTSGame).Bat).BatRoster(lTmp).Steal

                        glGame(glData.RTSGame).Needed = 31


                        ISStealing()

                    End If

                End If

            End If


            ' ReplaceBR is set after every accepted sub, whether or not a steal was started.
            glGame(glData.RTSGame).Subbing.ReplaceBR(sBase) = True


        End If


    End Sub

End Module
