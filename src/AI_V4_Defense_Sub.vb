''' <summary>
''' Chooses and records late-inning defensive replacements for the team currently in the field, the
''' side opposite glGame(...).Bat. AutoDefensiveSub is the entry point: a team whose profile enables
''' it is routed to the profile-driven ProfileDefensiveSub or, in a late lopsided game, to
''' ProfileBlowOutSub; otherwise it ranks one bench upgrade per position with
''' GetBestFielderByStatNew and applies the best ones in tiers. Every applied change appends the
''' same ten-character record to the team's Subs and to the play-by-play Subs, then calls
''' AddSubString, which parses that newest record into readable text, and then MakeActualSubs.
''' Subbing.ReplaceDef flags, set per position after each change, keep later calls from replacing
''' that position again, and BatRoster InGame flags keep a bench player from being picked twice.
''' </summary>
Module AI_V4_Defense_Sub


    ''' <summary>
    ''' Works only on shared game state and changes it in place. Positions 2 to 9 are considered;
    ''' position 1 is never touched. sUtility, sID and sPos are kept index-aligned per position so
    ''' they can be sorted together.
    ''' </summary>
    Public Sub AutoDefensiveSub()
        Dim L As Integer, lA As Integer
        Dim iSwapOuts As Boolean
        Dim iDefList(9) As Integer, g As Integer
        Dim FoundPlayer As Boolean, iOuts As Integer, LookingForDef As Boolean
        Dim CurPl As Integer, iTeam As Integer, CurPos As Integer, TeamD As Integer, TeamE As Integer
        Dim iBestID As Integer, iBestDef As Integer, iFind As Boolean, CurF As Integer, TeamF As Integer

        LookingForDef = False
        ' iTeam is the fielding side: Bat holds the batting team as 0 or 1, so 1 - Bat is the
        ' other.
        iTeam = 1 - glGame(glData.RTSGame).Bat


        ' Profile-driven teams never reach the stat-based logic below, because of the Exit Sub
        ' after this block. A blowout here means a run gap over 5 with the inning past NoInns - 3,
        ' e.g. from the seventh on when NoInns = 9. In that case nothing happens unless UseProfile
        ' is also set.
        If glTeamsDB(glGA(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).id).Profile.UseDefprofile = True Then
            If Math.Abs(glGA(glData.RTSGame).Team(0).Score - glGA(glData.RTSGame).Team(1).Score) > 5 And glGA(glData.RTSGame).inn_2020 > glGA(glData.RTSGame).NoInns - 3 Then
                If glTeamsDB(glGA(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).id).Profile.UseProfile = True Then
                    Call ProfileBlowOutSub()
                End If
            Else
                Call ProfileDefensiveSub()
            End If
            Exit Sub
        End If


        ' Stat-based changes start late: nothing happens before inning NoInns - 1.
        If glGA(glData.RTSGame).inn_2020 < glGA(glData.RTSGame).NoInns - 1 And Not iSwapOuts Then Exit Sub
        ' In inning NoInns - 1 only team 0 may act, while team 1 bats; team 1 must wait until
        ' inning NoInns. With NoInns = 9, team 0 can change in the eighth and team 1 from the
        ' ninth.
        If glGA(glData.RTSGame).inn_2020 = glGA(glData.RTSGame).NoInns - 1 And glGame(glData.RTSGame).Bat = 0 And Not iSwapOuts Then Exit Sub

        ' lA is the number of substitutions this call may still make, keeping two bench players in
        ' reserve. With 3 available pinch hitters lA = 1; with 2 or fewer the routine exits.
        lA = Library_Baseball.fGetNoPinchHitters(iTeam) - 2
        If lA <= 0 Then Exit Sub

        ' Changes are sought only while protecting a narrow lead: team 1 must lead by 1 to 3 runs,
        ' team 0 by 1 or 2. Ties, deficits and bigger leads leave LookingForDef False and skip
        ' everything below.
        If iTeam = 1 Then
            If glGA(glData.RTSGame).Team(1).Score = glGA(glData.RTSGame).Team(0).Score + 1 Or glGA(glData.RTSGame).Team(1).Score = glGA(glData.RTSGame).Team(0).Score + 2 Or glGA(glData.RTSGame).Team(1).Score = glGA(glData.RTSGame).Team(0).Score + 3 Then LookingForDef = True
        Else
            If glGA(glData.RTSGame).Team(0).Score = glGA(glData.RTSGame).Team(1).Score + 1 Or glGA(glData.RTSGame).Team(0).Score = glGA(glData.RTSGame).Team(1).Score + 2 Then LookingForDef = True
        End If
        If LookingForDef = True Or iSwapOuts Then

            Dim sUtility(9) As Single
            Dim sID(9) As Integer
            Dim sPos(9) As Integer
            Dim sCount As Integer = 0
            ' Indexed by bench roster index; -1 marks a bench player already proposed for an
            ' earlier position, so the duplicate check below runs only when needed.
            Dim sStats(60000) As Integer

            ' First pass: for each position not yet replaced, find the best bench upgrade and its
            ' margin over the current fielder.
            For CurF = 2 To 9
                sPos(CurF) = CurF
                If glGame(glData.RTSGame).Subbing.ReplaceDef(CurF) = False Then


                    ' Finds the lineup slot (1-9) now playing position CurF. The slot is checked
                    ' by fFindBatPos_B3 and later written into the substitution record.
                    For CurPl = 1 To 9
                        TeamE = glGame(glData.RTSGame).Team(iTeam).Lineup(CurPl)
                        TeamF = glGA(glData.RTSGame).Team(iTeam).BatStats(TeamE).Field.POS
                        If TeamF = CurF Then
                            CurPos = CurPl
                        End If
                    Next


                    ' Ratings are normalised so that higher is better at every position: for 3
                    ' through 6 the raw Def is inverted as 6 - Def, matching
                    ' GetBestFielderByStatNew. Wrapping CurF in parentheses passes a copy.
                    If CurF = 2 Or CurF > 6 Then
                        TeamD = Library_Baseball.fGetFielderDef((CurF))
                        TeamE = Library_Baseball.fGetFielderError((CurF))
                    Else
                        TeamD = 6 - Library_Baseball.fGetFielderDef((CurF))
                        TeamE = Library_Baseball.fGetFielderError((CurF))
                    End If

                    ' In inning NoInns - 1 a position is considered only when its lineup slot is
                    ' one of the three just before the fielding team's BatterUp. In later innings
                    ' every position qualifies.
                    If glGA(glData.RTSGame).inn_2020 = glGA(glData.RTSGame).NoInns - 1 Then
                        iFind = fFindBatPos_B3(CurPos)
                    Else
                        iFind = True
                    End If

                    If iFind Then
                        ' Fills sID(CurF) with the best bench roster index and sUtility(CurF) with
                        ' its margin, where one Def step counts 100 and each FError point counts
                        ' 1. Both stay 0 when nobody qualifies.
                        Call GetBestFielderByStatNew(CurF, iTeam, TeamD, TeamE, sID(CurF), sUtility(CurF))


                        If sID(CurF) > 0 Then
                            ' The same bench player can be best at several positions. Each earlier
                            ' position holding him is compared with this one on raw margins; the
                            ' earlier sUtility already carries its position bonus, so TeamF takes
                            ' that bonus off first. If the earlier margin is strictly larger, the
                            ' current pick is dropped; otherwise, ties included, the earlier pick
                            ' is cleared. Example: position 4 stored 5120 (margin 120) and this
                            ' margin is 150, so 5120 - 5000 = 120 is not larger and position 4
                            ' loses him.
                            If sStats(sID(CurF)) <> 0 Then
                                TeamF = 0
                                For CurPl = 2 To CurF - 1
                                    If sID(CurPl) = sID(CurF) Then
                                        Select Case sPos(CurPl)
                                            Case 2
                                                TeamF = TeamF - 3000
                                            Case 3, 5
                                                TeamF = TeamF - 2000
                                            Case 4
                                                TeamF = TeamF - 5000
                                            Case 6
                                                TeamF = TeamF - 6000
                                            Case 7, 9
                                                TeamF = TeamF - 1000
                                            Case 8
                                                TeamF = TeamF - 4000
                                        End Select
                                        If sUtility(CurPl) + TeamF > sUtility(CurF) Then
                                            sID(CurF) = 0
                                        Else
                                            sID(CurPl) = 0
                                            sUtility(CurPl) = 0
                                        End If
                                    End If
                                Next CurPl
                            End If
                            ' A surviving pick is flagged in sStats and given a bonus by position:
                            ' 6 gets 6000, 4 gets 5000, 8 gets 4000, 2 gets 3000, 3 and 5 get
                            ' 2000, and 7 and 9 get 1000. The bonus dominates the sort below, so
                            ' positions are ranked by this priority first and by margin second, as
                            ' long as margins stay under 1000.
                            If sID(CurF) > 0 Then
                                sStats(sID(CurF)) = -1
                                Select Case CurF
                                    Case 2
                                        sUtility(CurF) += 3000
                                    Case 3, 5
                                        sUtility(CurF) += 2000
                                    Case 4
                                        sUtility(CurF) += 5000
                                    Case 6
                                        sUtility(CurF) += 6000
                                    Case 7, 9
                                        sUtility(CurF) += 1000
                                    Case 8
                                        sUtility(CurF) += 4000
                                End Select
                            Else
                                L = 0

                            End If
                        End If
                    End If

                End If
            Next CurF


            Dim bSwapped As Boolean
            Dim bHeader As Boolean
            bSwapped = False
            ' Bubble sort of positions 2 to 9 by sUtility, largest first, swapping sID and sPos
            ' along with it so each triple stays together. bSwapped is True when a sweep made no
            ' swap, which ends the loop. Positions with utility 0 sink to the end.
            Do
                bSwapped = True
                For g = 2 To 8
                    If sUtility(g) < sUtility(g + 1) Then
                        bSwapped = False
                        iBestDef = sUtility(g)
                        sUtility(g) = sUtility(g + 1)
                        sUtility(g + 1) = iBestDef

                        iBestDef = sID(g)
                        sID(g) = sID(g + 1)
                        sID(g + 1) = iBestDef

                        iBestDef = sPos(g)
                        sPos(g) = sPos(g + 1)
                        sPos(g + 1) = iBestDef
                    End If
                Next g
            Loop Until bSwapped = True


            ' Strips the position bonus again, leaving the raw margin for the tier tests below.
            ' Example: 6150 drops to 150 at the first test and then passes the smaller thresholds
            ' unchanged.
            For g = 2 To 9
                If sUtility(g) > 6000 Then
                    sUtility(g) = sUtility(g) - 6000
                End If
                If sUtility(g) > 5000 Then
                    sUtility(g) = sUtility(g) - 5000
                End If
                If sUtility(g) > 4000 Then
                    sUtility(g) = sUtility(g) - 4000
                End If
                If sUtility(g) > 3000 Then
                    sUtility(g) = sUtility(g) - 3000
                End If
                If sUtility(g) > 2000 Then
                    sUtility(g) = sUtility(g) - 2000
                End If
                If sUtility(g) > 1000 Then
                    sUtility(g) = sUtility(g) - 1000
                End If
            Next g

            ' Writes a diagnostic listing through TestOutput45Defense: one header call with zeros,
            ' then one call per ranked candidate. Each call pairs the bench player with the id of
            ' the fielder he would replace; iOuts is reused to hold that id.
            sCount = 0
            LookingForDef = False
            bHeader = False
            For g = 2 To 9
                If sUtility(g) > 0 Then
                    iOuts = 0
                    For CurPl = 1 To 9

                        TeamE = glGame(glData.RTSGame).Team(iTeam).Lineup(CurPl)
                        TeamF = glGA(glData.RTSGame).Team(iTeam).BatStats(TeamE).Field.POS
                        If TeamF = sPos(g) Then
                            CurPos = CurPl
                            iOuts = glGA(glData.RTSGame).Team(iTeam).BatStats(TeamE).id
                        End If
                    Next CurPl

                    If bHeader = False Then
                        bHeader = True
                        Call TestOutput45Defense(0, 0, 0, False, 0)
                    End If
                    If sID(g) > 0 Then
                        Call TestOutput45Defense(sID(g), iOuts, sPos(g), False, 0)
                    End If

                End If
            Next g

            ' Applies the ranked picks in up to three passes of decreasing strictness. Pass 1
            ' takes margins of at least 200, since Int(margin / 100) > 1; pass 2 takes at least
            ' 100; pass 3 takes any remaining pick. Example: a margin of 250 goes in pass 1, 150
            ' in pass 2 and 60 in pass 3.
            For CurF = 1 To 3

                For g = 2 To 9
                    FoundPlayer = False

                    If CurF = 1 Then
                        If Int((sUtility(g) / 100)) > 1 Then
                            FoundPlayer = True
                        End If
                    End If

                    If CurF = 2 Then
                        If Int((sUtility(g) / 100)) > 0 Then FoundPlayer = True
                    End If
                    If CurF = 3 Then
                        FoundPlayer = True
                    End If

                    ' sID(g) is cleared after every attempt, so a position that is applied or
                    ' rejected in one pass is never retried in a later pass.
                    If FoundPlayer = True And sID(g) > 0 Then
                        iOuts = 0
                        For CurPl = 1 To 9

                            TeamE = glGame(glData.RTSGame).Team(iTeam).Lineup(CurPl)
                            TeamF = glGA(glData.RTSGame).Team(iTeam).BatStats(TeamE).Field.POS
                            If TeamF = sPos(g) Then
                                iOuts = glGA(glData.RTSGame).Team(iTeam).BatStats(TeamE).id
                                CurPos = CurPl
                            End If
                        Next CurPl
                        ' Position 2 can only be changed in pass 1, from inning NoInns onward, and
                        ' only when fGetLead() returns -1. Any other case rejects it, and because
                        ' sID(g) is then cleared it is not tried again.
                        If sPos(g) = 2 And (CurF > 1 Or glGA(glData.RTSGame).inn_2020 < glGA(glData.RTSGame).NoInns Or fGetLead() * -1 <> 1) Then
                            FoundPlayer = False
                        Else
                            FoundPlayer = True
                        End If
                        If FoundPlayer Then

                            ' Each applied change uses up one of the lA allowed substitutions, and
                            ' its margin is zeroed.
                            sCount = sCount + 1
                            lA = lA - 1
                            Call TestOutput45Defense(sID(g), iOuts, sPos(g), True, CurF)

                            sUtility(g) = 0
                            With glGame(glData.RTSGame).Team(iTeam)
                                ' Record layout, ten characters: "40", inning, new bench roster
                                ' index, lineup slot, position, each number zero-padded to two
                                ' digits. Example: inning 9, bench 12, slot 7, position 6 gives
                                ' 4009120706. Right("00" & x, 2) keeps only the last two digits.
                                .Subs = .Subs & "40"
                                .Subs = .Subs & Right("00" & Format(glGA(glData.RTSGame).inn_2020, ""), 2)
                                .Subs = .Subs & Right("00" & Format(sID(g), ""), 2)
                                .Subs = .Subs & Right("00" & Format(CurPos, ""), 2)
                                .Subs = .Subs & Right("00" & Format(sPos(g), ""), 2)
                            End With
                            ' InGame = True removes this bench player from every later roster
                            ' scan, including the next positions in this loop.
                            glGame(glData.RTSGame).glTeam(iTeam).BatRoster(sID(g)).InGame = True
                            glGame(glData.RTSGame).Team(iTeam).Field(sPos(g)) = iBestID

                            ' The identical record goes to the play-by-play Subs. This must happen
                            ' before AddSubString, which parses the last ten characters of that
                            ' string.
                            With glGame(glData.RTSGame).ThisPBP
                                .Subs(iTeam) = .Subs(iTeam) & "40"
                                .Subs(iTeam) = .Subs(iTeam) & Right("00" & Format(glGA(glData.RTSGame).inn_2020, ""), 2)
                                .Subs(iTeam) = .Subs(iTeam) & Right("00" & Format(sID(g), ""), 2)
                                .Subs(iTeam) = .Subs(iTeam) & Right("00" & Format(CurPos, ""), 2)
                                .Subs(iTeam) = .Subs(iTeam) & Right("00" & Format(sPos(g), ""), 2)
                            End With
                            ' AddSubString, the SubPosted marker and MakeActualSubs run in this
                            ' order once both records exist. ReplaceDef for the position then
                            ' blocks it in later calls, and ReplaceDef(0) is set on any change.
                            Call AddSubString(iTeam)
                            glGame(glData.RTSGame).Team(iTeam).SubPosted = glGame(glData.RTSGame).Team(iTeam).SubPosted & "0"
                            Call MakeActualSubs(iTeam)
                            glGame(glData.RTSGame).Subbing.ReplaceDef(sPos(g)) = True
                            glGame(glData.RTSGame).Subbing.ReplaceDef(0) = True
                        End If
                        sID(g) = 0

                    End If

                    ' Stopping rules: pass 1 ends after three changes, pass 2 ends once the
                    ' running total equals two, and any pass ends when lA reaches zero.
                    ' LookingForDef is reused as the stop flag and also ends the outer loop.
                    If sCount = 3 And CurF = 1 Then
                        LookingForDef = True
                    End If
                    If sCount = 2 And CurF = 2 Then
                        LookingForDef = True
                    End If
                    If lA = 0 Then LookingForDef = True

                    If LookingForDef = True Then Exit For
                Next g

                If LookingForDef = True Then Exit For


            Next CurF

        End If

    End Sub


    ''' <summary>
    ''' Turns the newest record in the team's play-by-play Subs into a readable line and appends it
    ''' to glData.SubString. Character 1 is the record type, and two-digit fields are read at
    ''' offsets 3, 5, 7 and 9. For type 4, the "40" records written in this module, characters 5-6
    ''' index the team's BatRosterID and 9-10 give the position; no text is built for position 1.
    ''' For type 5, the fields at 9 and 7 play those roles instead.
    ''' </summary>
    Public Sub AddSubString(iTeam As Integer)
        Dim daCT As String
        Dim d_iSub As Integer, d_OldID As Integer, d_NewID As Integer, d_OldPos As Integer, d_NewPos As Integer
        Dim tString As String
        daCT = Right(glGame(glData.RTSGame).ThisPBP.Subs(iTeam), 10)
        d_iSub = Val(Mid(daCT, 1, 1))
        d_OldID = Val(Mid(daCT, 3, 2))
        d_NewID = Val(Mid(daCT, 5, 2))
        d_OldPos = Val(Mid(daCT, 7, 2))
        d_NewPos = Val(Mid(daCT, 9, 2))
        tString = ""
        Select Case d_iSub
            Case 4
                If d_NewPos <> 1 Then
                    tString = glUIDDB(glBattersDB(glGA(glData.RTSGame).Team(iTeam).BatRosterID(d_NewID)).UID).sNameF & " inserted at " & Library_Baseball.fGetFPosLong(d_NewPos)
                End If
            Case 5
                If d_OldPos <> 1 Then
                    tString = glUIDDB(glBattersDB(glGA(glData.RTSGame).Team(iTeam).BatRosterID(d_NewPos)).UID).sNameF & " playing " & Library_Baseball.fGetFPosLong(d_OldPos)
                End If


        End Select
        ' An empty SubString takes the text without a separator; otherwise entries are joined with
        ' ":".
        If glData.SubString = "" Then
            glData.SubString = tString
        Else
            glData.SubString = glData.SubString & ":" & tString
        End If
    End Sub

    ''' <summary>
    ''' Picks one bench non-pitcher, not in the game, who rates better than sDef/sErr at sPos,
    ''' chosen at random with weights from RealF_T(1, sPos). Returns 0 when there is none. Here
    ''' catcher and outfield ratings are (Def + Arm) * 100 and positions 3-6 use (6 - Def) * 100, so
    ''' sDef must come on the same scale.
    ''' </summary>
    Public Function fGetBestFielderByStat(sPos As Integer, sT As Integer, sDef As Integer, sErr As Integer) As Integer
        Dim sBest As Integer
        Dim iE As Integer, iBat(0) As Integer, iPercent(0) As Integer, iCount As Integer, iRA As Integer
        Dim iX As Integer, iPick As Integer, iUse As Boolean
        Dim tD As Integer, tE As Integer
        sBest = 0
        For iE = 1 To glGame(glData.RTSGame).glTeam(sT).BatRoster.Count() - 1

            With glGame(glData.RTSGame).glTeam(sT).BatRoster(iE)
                If .InGame = False Then
                    If .Pitcher = 0 Then
                        If .Fielding(sPos).Def > 0 Then

                            If sPos = 2 Or sPos > 6 Then
                                tD = (.Fielding(sPos).Def + .Fielding(sPos).Arm) * 100
                            Else
                                tD = (6 - .Fielding(sPos).Def) * 100
                            End If

                            tE = .Fielding(sPos).FError
                            ' A candidate must rate strictly higher, or rate equal with FError
                            ' more than 30 above sErr.
                            If tD > sDef Or (tD = sDef And tE - sErr > 30) Then
                                If iUse Then
                                    iCount += 1
                                    ReDim Preserve iBat(iCount)
                                    ReDim Preserve iPercent(iCount)
                                    iBat(iCount) = iE
                                    iPercent(iCount) = glBattersDB(.MainID).Stats.RealF_T(1, sPos)
                                    iRA = iRA + iPercent(iCount)
                                End If
                            End If
                        End If
                    End If
                End If
            End With
        Next iE

        If iCount = 0 Then Exit Function
        ' Weighted draw: the pick is compared with running totals of the weights, and the first
        ' candidate whose total reaches it wins. Example: weights 3 and 5 give iRA = 8; a pick of
        ' 4 is past the first total of 3 and selects the second candidate.
        iPick = fRand(iRA)
        iRA = 0
        For iX = 1 To iCount
            iRA = iRA + iPercent(iX)
            If iPick <= iRA Then
                sBest = iBat(iX)
                Exit For
            End If
        Next iX

        fGetBestFielderByStat = sBest

    End Function
    ''' <summary>
    ''' Deterministic counterpart used by AutoDefensiveSub. It returns through pID the bench roster
    ''' index with the highest Def * 100 + FError among qualifying players, and through pDef that
    ''' score minus the current fielder's sDef * 100 + sErr. Ratings are plain Def, inverted for
    ''' 3-6, with no Arm term, so sDef must be passed on that scale. pDef is also the score a
    ''' candidate must beat, and ties keep the earlier roster entry. Example: current Def 3, FError
    ''' 50 gives 350; candidate Def 4, FError 40 gives 440; pDef returns 90.
    ''' </summary>
    Public Sub GetBestFielderByStatNew(sPos As Integer, sT As Integer, sDef As Integer, sErr As Integer, ByRef pID As Integer, ByRef pDef As Integer)
        Dim iE As Integer, iBat(0) As Integer, iPercent(0) As Integer
        Dim tD As Integer, tE As Integer

        For iE = 1 To glGame(glData.RTSGame).glTeam(sT).BatRoster.Count() - 1

            With glGame(glData.RTSGame).glTeam(sT).BatRoster(iE)
                If .InGame = False Then
                    If .Pitcher = 0 Then
                        If .Fielding(sPos).Def > 0 Then

                            If sPos = 2 Or sPos > 6 Then
                                tD = (.Fielding(sPos).Def)
                            Else
                                tD = (6 - .Fielding(sPos).Def)
                            End If

                            tE = .Fielding(sPos).FError
                            ' Same qualification rule as the weighted pickers: higher rating, or
                            ' an equal one with FError more than 30 above sErr.
                            If tD > sDef Or (tD = sDef And tE - sErr > 30) Then
                                Dim tVal As Integer
                                tVal = tD * 100 + tE
                                If tVal > pDef Then
                                    pDef = tVal
                                    pID = iE
                                End If
                            End If
                        End If
                    End If
                End If
            End With
        Next iE
        ' Converts the winning score into a margin over the current fielder; this is skipped while
        ' pDef is still 0.
        If pDef > 0 Then pDef = pDef - (sDef * 100 + sErr)
    End Sub
    ''' <summary>
    ''' Profile-driven defensive changes for the fielding team. They are made only from inning
    ''' NoInns on and only when that team is level or ahead by up to 4 runs. Positions are visited
    ''' in random order, and each is offered to fGetProfileFielder, which chooses among bench
    ''' players whose profile allows them there. Every change is recorded exactly as in
    ''' AutoDefensiveSub.
    ''' </summary>
    Public Sub ProfileDefensiveSub()
        Dim iBat As Integer, iE As Integer, iTeam As Integer, iField As Integer, iAdd As Integer, CurPos As Integer, TeamF As Integer
        Dim iBatOrder(9) As Integer
        Dim iOK As Boolean
        Dim iBlown As Integer
        Dim iTD As Integer
        Dim iFind As Boolean, sR1 As Integer
        Dim subScore As Integer, tD As Integer, tE As Integer
        Dim iSkip As Boolean, i As Integer


        iTeam = 1 - glGame(glData.RTSGame).Bat


        If glGA(glData.RTSGame).inn_2020 < glGA(glData.RTSGame).NoInns Then Exit Sub
        If glGA(glData.RTSGame).inn_2020 < glGA(glData.RTSGame).NoInns - 1 Then
            iFind = True
        End If

        ' subScore is the fielding team's lead; a lead of 3 or 4 sets iFind, which is passed on to
        ' fGetProfileFielder.
        subScore = glGA(glData.RTSGame).Team(iTeam).Score - glGA(glData.RTSGame).Team(1 - iTeam).Score


        If subScore > 2 Then
            iFind = True
        End If

        If subScore < 0 Or subScore > 4 Then Exit Sub
        For iField = 2 To 9
            iBatOrder(iField) = iField
        Next iField
        ' Randomises the visiting order with twenty swaps between random slots of iBatOrder, which
        ' starts as positions 2 to 9.
        For i = 1 To 20
            tD = fRand(8) + 1
            tE = fRand(8) + 1
            iField = iBatOrder(tD)
            iBatOrder(tD) = iBatOrder(tE)
            iBatOrder(tE) = iField
        Next i


        sR1 = 0

        For iBlown = 2 To 9
            iField = iBatOrder(iBlown)

            ' More than one pinch hitter must be available for each change; this is rechecked for
            ' every position, after any earlier change.
            If fGetNoPinchHitters(iTeam) > 1 Then


                If glGame(glData.RTSGame).Subbing.ReplaceDef(iField) = False Then
                    ' Finds the lineup slot at this position. iSkip is set when the current
                    ' fielder's profile has NoSub(4) = 1, which keeps him in the game.
                    For CurPos = 1 To 9
                        iE = glGame(glData.RTSGame).Team(iTeam).Lineup(CurPos)
                        TeamF = glGA(glData.RTSGame).Team(iTeam).BatStats(iE).Field.POS
                        If TeamF = iField Then
                            iBat = CurPos
                            iSkip = (glBattersDB(glGA(glData.RTSGame).Team(iTeam).BatStats(iE).id).Profile.NoSub(4) = 1)
                        End If
                    Next


                    ' Current fielder's rating, on the (Def + Arm) * 100 or (6 - Def) * 100 scale
                    ' that fGetProfileFielder compares against.
                    If iField = 2 Or iField > 6 Then
                        tD = (fGetFielderDef((iField)) + fGetFielderArm((iField))) * 100
                        tE = fGetFielderError(iField)
                    Else
                        tD = (6 - fGetFielderDef(iField)) * 100
                        tE = fGetFielderError(iField)
                    End If

                    If glGA(glData.RTSGame).inn_2020 = glGA(glData.RTSGame).NoInns - 1 Then
                        iOK = fFindBatPos_B3(iBat)
                    Else
                        iOK = True
                    End If

                    If iSkip Then iOK = False


                    If iOK Then
                        iTD = fGetProfileFielder(iField, iTeam, tD, tE, iFind)
                    Else
                        iTD = 0
                    End If

                    If iTD > 0 Then
                        sR1 = sR1 + 1

                        ' Same ten-character "40" record and follow-up calls as in
                        ' AutoDefensiveSub, using the lineup slot iBat and the position iField.
                        With glGame(glData.RTSGame).Team(iTeam)
                            .Subs = .Subs & "40"
                            .Subs = .Subs & Right("00" & Format(glGA(glData.RTSGame).inn_2020, ""), 2)
                            .Subs = .Subs & Right("00" & Format(iTD, ""), 2)
                            .Subs = .Subs & Right("00" & Format(iBat, ""), 2)
                            .Subs = .Subs & Right("00" & Format(iField, ""), 2)
                        End With
                        glGame(glData.RTSGame).glTeam(iTeam).BatRoster(iTD).InGame = True
                        glGame(glData.RTSGame).Team(iTeam).Field(iField) = iAdd

                        With glGame(glData.RTSGame).ThisPBP
                            .Subs(iTeam) = .Subs(iTeam) & "40"
                            .Subs(iTeam) = .Subs(iTeam) & Right("00" & Format(glGA(glData.RTSGame).inn_2020, ""), 2)
                            .Subs(iTeam) = .Subs(iTeam) & Right("00" & Format(iTD, ""), 2)
                            .Subs(iTeam) = .Subs(iTeam) & Right("00" & Format(iBat, ""), 2)
                            .Subs(iTeam) = .Subs(iTeam) & Right("00" & Format(iField, ""), 2)
                        End With
                        Call AddSubString(iTeam)
                        glGame(glData.RTSGame).Team(iTeam).SubPosted = glGame(glData.RTSGame).Team(iTeam).SubPosted & "0"
                        Call MakeActualSubs(iTeam)
                        glGame(glData.RTSGame).Subbing.ReplaceDef(iField) = True
                        glGame(glData.RTSGame).Subbing.ReplaceDef(0) = True

                    End If

                End If

            End If

        Next iBlown
    End Sub
    ''' <summary>
    ''' Blowout changes for the fielding team. It visits positions 2 to 9 in fixed order and, while
    ''' more than one pinch hitter remains, replaces each position not yet replaced with whoever
    ''' fGetBlowOutFielder draws. There is no lead, inning or rating test here; the caller checks
    ''' the score and inning, and the Blown flags limit each position.
    ''' </summary>
    Public Sub ProfileBlowOutSub()
        Dim iBat As Integer, iE As Integer, iTeam As Integer, iField As Integer, iAdd As Integer, CurPos As Integer, TeamF As Integer
        Dim iBatOrder(9) As Integer
        Dim iOK As Boolean
        Dim iBlown As Integer
        Dim iTD As Integer


        Dim sR1 As Integer

        iTeam = 1 - glGame(glData.RTSGame).Bat
        For iField = 2 To 9
            iBatOrder(iField) = iField
        Next iField
        sR1 = 0


        For iBlown = 2 To 9
            iField = iBatOrder(iBlown)
            If fGetNoPinchHitters(iTeam) > 1 Then

                If glGame(glData.RTSGame).Subbing.ReplaceDef(iField) = False Then
                    For CurPos = 1 To 9
                        iE = glGame(glData.RTSGame).Team(iTeam).Lineup(CurPos)
                        TeamF = glGA(glData.RTSGame).Team(iTeam).BatStats(iE).Field.POS
                        If TeamF = iField Then
                            iBat = CurPos
                        End If
                    Next
                    iOK = True
                    If iOK Then
                        ' Returns a bench roster index, or 0 when the position was already used
                        ' for a blowout change or no flagged player can play it.
                        iTD = fGetBlowOutFielder(iField, iTeam)
                    Else
                        iTD = 0
                    End If
                    If iTD > 0 Then
                        sR1 = sR1 + 1

                        ' Same record layout and follow-up calls as the other two routines.
                        With glGame(glData.RTSGame).Team(iTeam)
                            .Subs = .Subs & "40"
                            .Subs = .Subs & Right("00" & Format(glGA(glData.RTSGame).inn_2020, ""), 2)
                            .Subs = .Subs & Right("00" & Format(iTD, ""), 2)
                            .Subs = .Subs & Right("00" & Format(iBat, ""), 2)
                            .Subs = .Subs & Right("00" & Format(iField, ""), 2)
                        End With
                        glGame(glData.RTSGame).glTeam(iTeam).BatRoster(iTD).InGame = True
                        glGame(glData.RTSGame).Team(iTeam).Field(iField) = iAdd

                        With glGame(glData.RTSGame).ThisPBP
                            .Subs(iTeam) = .Subs(iTeam) & "40"
                            .Subs(iTeam) = .Subs(iTeam) & Right("00" & Format(glGA(glData.RTSGame).inn_2020, ""), 2)
                            .Subs(iTeam) = .Subs(iTeam) & Right("00" & Format(iTD, ""), 2)
                            .Subs(iTeam) = .Subs(iTeam) & Right("00" & Format(iBat, ""), 2)
                            .Subs(iTeam) = .Subs(iTeam) & Right("00" & Format(iField, ""), 2)
                        End With
                        Call AddSubString(iTeam)
                        glGame(glData.RTSGame).Team(iTeam).SubPosted = glGame(glData.RTSGame).Team(iTeam).SubPosted & "0"
                        Call MakeActualSubs(iTeam)
                        glGame(glData.RTSGame).Subbing.ReplaceDef(iField) = True
                        glGame(glData.RTSGame).Subbing.ReplaceDef(0) = True

                    End If

                End If

            End If

        Next iBlown
    End Sub
    ''' <summary>
    ''' Like fGetBestFielderByStat, but a bench player also needs Profile.DefSub(sPos) &gt; 0 in
    ''' glBattersDB, looked up by his .ID, while the draw weight is read by .MainID. Returns the
    ''' bench roster index, or 0.
    ''' </summary>
    Public Function fGetProfileFielder(sPos As Integer, sT As Integer, sDef As Integer, sErr As Integer, s2 As Boolean) As Integer
        Dim sBest As Integer
        Dim iE As Integer, iBat(0) As Integer, iPercent(0) As Integer, iCount As Integer, iRA As Integer
        Dim iX As Integer, iPick As Integer
        Dim tD As Integer, tE As Integer
        Dim pID As Integer
        sBest = 0
        For iE = 1 To glGame(glData.RTSGame).glTeam(sT).BatRoster.Count() - 1

            With glGame(glData.RTSGame).glTeam(sT).BatRoster(iE)
                If .InGame = False Then
                    If .Pitcher = 0 Then
                        pID = .ID
                        If glBattersDB(pID).Profile.DefSub(sPos) > 0 Then
                            If .Fielding(sPos).Def > 0 Then


                                If sPos = 2 Or sPos > 6 Then
                                    tD = (.Fielding(sPos).Def + .Fielding(sPos).Arm) * 100
                                Else
                                    tD = (6 - .Fielding(sPos).Def) * 100
                                End If

                                tE = .Fielding(sPos).FError
                                ' The same better-than-current rule applies: higher rating, or an
                                ' equal one with FError more than 30 above sErr.
                                If tD > sDef Or (tD = sDef And tE - sErr > 30) Then
                                    iCount += 1
                                    ReDim Preserve iBat(iCount)
                                    ReDim Preserve iPercent(iCount)
                                    iBat(iCount) = iE
                                    iPercent(iCount) = glBattersDB(.MainID).Stats.RealF_T(1, sPos)
                                    iRA = iRA + iPercent(iCount)
                                End If
                            End If
                        End If
                    End If
                End If
            End With
        Next iE
        If iCount = 0 Then Exit Function
        ' Same cumulative-weight draw as in fGetBestFielderByStat.
        iPick = fRand(iRA)
        iRA = 0
        For iX = 1 To iCount
            iRA = iRA + iPercent(iX)
            If iPick <= iRA Then
                sBest = iBat(iX)
                Exit For
            End If
        Next iX
        fGetProfileFielder = sBest

    End Function
    ''' <summary>
    ''' Draws a bench player flagged BlowOut(sPos) = 1 who can play sPos (Def &gt; 0), weighted by
    ''' RealF_T(1, sPos), with no comparison to the current fielder. Team.Blown is a ten-character
    ''' string of "0"/"1" flags indexed by position. Once a draw succeeds, the flag for sPos is set
    ''' and later calls return 0 for that position.
    ''' </summary>
    Public Function fGetBlowOutFielder(sPos As Integer, sT As Integer) As Integer
        Dim sBest As Integer
        Dim iE As Integer, iBat(0) As Integer, iPercent(0) As Integer, iCount As Integer, iRA As Integer
        Dim iX As Integer, iPick As Integer
        Dim pID As Integer
        sBest = 0
        ' Blown is created on first use with every position unflagged.
        If glGame(glData.RTSGame).Team(sT).Blown = "" Then
            glGame(glData.RTSGame).Team(sT).Blown = "0000000000"
        End If

        If Mid(glGame(glData.RTSGame).Team(sT).Blown, sPos, 1) = "1" Then Exit Function
        For iE = 1 To glGame(glData.RTSGame).glTeam(sT).BatRoster.Count() - 1

            With glGame(glData.RTSGame).glTeam(sT).BatRoster(iE)
                If .InGame = False Then
                    If .Pitcher = 0 Then
                        pID = .ID
                        If glBattersDB(pID).Profile.BlowOut(sPos) = 1 Then
                            If .Fielding(sPos).Def > 0 Then


                                iCount += 1
                                ReDim Preserve iBat(iCount)
                                ReDim Preserve iPercent(iCount)
                                iBat(iCount) = iE
                                iPercent(iCount) = glBattersDB(.MainID).Stats.RealF_T(1, sPos)
                                iRA = iRA + iPercent(iCount)

                            End If
                        End If
                    End If
                End If
            End With
        Next iE

        If iCount = 0 Then Exit Function
        iPick = fRand(iRA)
        iRA = 0
        For iX = 1 To iCount
            iRA = iRA + iPercent(iX)
            If iPick <= iRA Then
                sBest = iBat(iX)
                ' The Mid statement overwrites one character in place, and only when a player is
                ' actually returned.
                Mid(glGame(glData.RTSGame).Team(sT).Blown, sPos, 1) = "1"
                Exit For
            End If
        Next iX
        fGetBlowOutFielder = sBest
    End Function
    ''' <summary>
    ''' True when lineup slot sP is one of the three slots just before the fielding team's BatterUp,
    ''' wrapping from 1 back to 9. Examples: BatterUp 5 accepts slots 2-4, and BatterUp 2 accepts 1,
    ''' 8 and 9. A BatterUp matching no case, such as 0, returns False.
    ''' </summary>
    Public Function fFindBatPos_B3(sP As Integer) As Boolean
        Dim iUpArm As Integer

        iUpArm = glGame(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).BatterUp
        Select Case iUpArm
            Case Is > 3
                If sP < iUpArm And sP >= iUpArm - 3 Then
                    fFindBatPos_B3 = True
                End If
            Case 1
                If sP = 7 Or sP = 8 Or sP = 9 Then
                    fFindBatPos_B3 = True
                End If
            Case 2
                If sP = 1 Or sP = 8 Or sP = 9 Then
                    fFindBatPos_B3 = True
                End If
            Case 3
                If sP = 1 Or sP = 2 Or sP = 9 Then
                    fFindBatPos_B3 = True
                End If
        End Select

    End Function
End Module
