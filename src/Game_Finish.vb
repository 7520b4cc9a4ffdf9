''' <summary>
''' Closes out the game held at glData.RTSGame and then records pitcher fatigue on the schedule.
''' FinishGame finds the winning side (tw, which stays -1 on a tie) and finalizes the last
''' play-by-play entry. It walks both teams' pitching lines to set flags, the winning and losing
''' pitcher and rest, then picks a save pitcher under glSeasonOptions.SaveRules. Last, it archives
''' or saves and calls KillGame, so every read of glGA must happen before that call. SetRest and
''' SetRelRest turn a pitcher's IP(0) into a count of days and pass each day to BlockPitcher;
''' BlockPitcher and fCheckPitcherStart scan the team's game list for games after the current one.
''' The FindEffective routines score pitching lines when the plain rule does not settle on exactly
''' one pitcher.
''' </summary>
Module Game_Finish
    Public Sub FinishGame()
        Dim i As Integer, t As Integer
        ' Stays -1 when the scores are equal. The winner and loser tests below compare tw with t
        ' or 1 - t, and those are only ever 0 or 1, so a tie credits no win and no loss. It also
        ' skips the save block.
        Dim tw As Integer = -1
        If glGA(glData.RTSGame).Team(1).Score > glGA(glData.RTSGame).Team(0).Score Then tw = 1
        If glGA(glData.RTSGame).Team(1).Score < glGA(glData.RTSGame).Team(0).Score Then tw = 0
        ' Only a team 1 win plays the first clip; a team 0 win and a tie both play the second.
        If tw = 1 Then
            PlayMP3_Inn("chartbook\crowd\double")
        Else
            PlayMP3_Inn("chartbook\crowd\error")
        End If
        ' Both conditions are always evaluated because And does not short-circuit. In this branch
        ' a tie counts as "not team 0" and so sets 100. Out(0) gets the change from the previous
        ' entry: if that entry held 64 and team 1 won, the last entry becomes 100 and Out(0)
        ' becomes 36.
        If glGA(glData.RTSGame).PBP.Count - 1 > 0 And glGA(glData.RTSGame).Called = 0 Then
            If tw = 0 Then
                glGA(glData.RTSGame).PBP(glGA(glData.RTSGame).PBP.Count - 1).Fielder(0) = 0
            Else
                glGA(glData.RTSGame).PBP(glGA(glData.RTSGame).PBP.Count - 1).Fielder(0) = 100
            End If

            glGA(glData.RTSGame).PBP(glGA(glData.RTSGame).PBP.Count - 1).Out(0) = glGA(glData.RTSGame).PBP(glGA(glData.RTSGame).PBP.Count - 1).Fielder(0) - glGA(glData.RTSGame).PBP(glGA(glData.RTSGame).PBP.Count - 1 - 1).Fielder(0)
            AllocateWPA(True, 0)
        Else
            ' Without the final adjustment, the previous entry's Fielder(0) value is carried
            ' forward unchanged onto the last entry.
            glGA(glData.RTSGame).PBP(glGA(glData.RTSGame).PBP.Count - 1).Fielder(0) = glGA(glData.RTSGame).PBP(glGA(glData.RTSGame).PBP.Count - 1 - 1).Fielder(0)
        End If
        ' Entry 0 of PitchStats acts as the team-level line that receives the aggregate Track_QS,
        ' Track_BS and Track_Hold counts, so the per-pitcher loop starts at 1.
        For t = 0 To 1
            For i = 1 To glGA(glData.RTSGame).Team(t).PitchStats.Count - 1
                ' Only the first listed pitcher can earn Track_QS, and only with IP(0) of at least
                ' 18 and eR(0) of at most 3; the flag is set on both that line and entry 0.
                If i = 1 Then
                    If glGA(glData.RTSGame).Team(t).PitchStats(i).IP(0) >= 18 And glGA(glData.RTSGame).Team(t).PitchStats(i).eR(0) <= 3 Then
                        glGA(glData.RTSGame).Team(t).PitchStats(i).Track_QS = 1
                        glGA(glData.RTSGame).Team(t).PitchStats(0).Track_QS = 1
                    End If
                End If
                ' This test looks at the line indexed by the team's PitcherUp, not at i. The
                ' Track_BS = 0 guard makes it change state at most once per team even though it
                ' runs on every loop pass, so entry 0's Track_BS rises by at most 1.
                If glGA(glData.RTSGame).Team(t).PitchStats(glGame(glData.RTSGame).Team(t).PitcherUp).Track_SaveSit = -1 Then
                    If glGA(glData.RTSGame).Team(t).PitchStats(glGame(glData.RTSGame).Team(t).PitcherUp).Track_BS = 0 Then
                        glGA(glData.RTSGame).Team(t).PitchStats(glGame(glData.RTSGame).Team(t).PitcherUp).Track_BS = 1
                        glGA(glData.RTSGame).Team(t).PitchStats(glGame(glData.RTSGame).Team(t).PitcherUp).Track_Hold = 0
                        glGA(glData.RTSGame).Team(t).PitchStats(0).Track_BS += 1
                    End If
                End If
                ' A win flag counts only for the team that won. Entry 1 also needs IP(0) >= 15,
                ' while any later entry is accepted outright; otherwise FindEffectiveWP chooses. A
                ' loss flag counts only when the other team won.
                If glGA(glData.RTSGame).Team(t).PitchStats(i).win = 1 And tw = t Then
                    If glGA(glData.RTSGame).Team(t).PitchStats(i).IP(0) >= 15 Or i > 1 Then
                        glGA(glData.RTSGame).Team(t).wp = glGA(glData.RTSGame).Team(t).PitchStats(i).id
                    Else
                        FindEffectiveWP(t)
                    End If
                ElseIf glGA(glData.RTSGame).Team(t).PitchStats(i).Lose = 1 And tw = 1 - t Then
                    glGA(glData.RTSGame).Team(t).LP = glGA(glData.RTSGame).Team(t).PitchStats(i).id
                End If
                ' Entry 1 is rested on the starter chart and every other entry on the relief
                ' chart. Both map the line's id through PitchRosterID into glPitchersDB and pass
                ' that record's id.
                If i = 1 Then
                    SetRest(glPitchersDB(glGA(glData.RTSGame).Team(t).PitchRosterID(glGA(glData.RTSGame).Team(t).PitchStats(i).id)).id, glGA(glData.RTSGame).Team(t).PitchStats(i).IP(0))
                Else
                    SetRelRest(glPitchersDB(glGA(glData.RTSGame).Team(t).PitchRosterID(glGA(glData.RTSGame).Team(t).PitchStats(i).id)).id, glGA(glData.RTSGame).Team(t).PitchStats(i).IP(0), t)
                End If
            Next i
        Next t

        If tw > -1 Then
            Dim t1 As Integer, t2 As Integer, cnt As Integer, w As Integer

            ' t1 is the PitchStats index of the pitcher on the mound at the end, and t2 is that
            ' pitcher's id. If that pitcher is the winning pitcher, no save is given under any
            ' rule. Cases 2 and 3 reuse t1 as their loop variable.
            t1 = glGame(glData.RTSGame).Team(tw).PitcherUp
            t2 = glGA(glData.RTSGame).Team(tw).PitchStats(t1).id
            If t2 <> glGA(glData.RTSGame).Team(tw).wp Then
                ' Rule 1 runs three independent tests, and any of them hands sP to the finishing
                ' pitcher. Because the hold is cleared only when Track_Hold = 1, entry 0 is
                ' decremented at most once even when several tests pass. A SaveRules value other
                ' than 1 to 3 leaves sP unset.
                Select Case glSeasonOptions.SaveRules
                    Case 1
                        If glGA(glData.RTSGame).Team(tw).PitchStats(t1).IP(0) >= 3 Then
                            If glGA(glData.RTSGame).Team(tw).PitchStats(t1).Save3 = True Then
                                glGA(glData.RTSGame).Team(tw).sP = t2
                                If glGA(glData.RTSGame).Team(tw).PitchStats(t1).Track_Hold = 1 Then
                                    glGA(glData.RTSGame).Team(tw).PitchStats(t1).Track_Hold = 0
                                    glGA(glData.RTSGame).Team(tw).PitchStats(0).Track_Hold -= 1
                                End If
                            End If
                        End If
                        If glGA(glData.RTSGame).Team(tw).PitchStats(t1).SaveTR = True Then
                            glGA(glData.RTSGame).Team(tw).sP = t2
                            If glGA(glData.RTSGame).Team(tw).PitchStats(t1).Track_Hold = 1 Then
                                glGA(glData.RTSGame).Team(tw).PitchStats(t1).Track_Hold = 0
                                glGA(glData.RTSGame).Team(tw).PitchStats(0).Track_Hold -= 1
                            End If
                        End If
                        If glGA(glData.RTSGame).Team(tw).PitchStats(t1).IP(0) >= 9 Then
                            glGA(glData.RTSGame).Team(tw).sP = t2
                            If glGA(glData.RTSGame).Team(tw).PitchStats(t1).Track_Hold = 1 Then
                                glGA(glData.RTSGame).Team(tw).PitchStats(t1).Track_Hold = 0
                                glGA(glData.RTSGame).Team(tw).PitchStats(0).Track_Hold -= 1
                            End If
                        End If
                    Case 2
                        'best save rule rules
                        For t1 = 1 To glGA(glData.RTSGame).Team(tw).PitchStats.Count - 1
                            ' A line flagged Save3 but not SaveTR has SaveTR raised only when
                            ' IP(0) >= 9. The Else branch writes False, which it already holds.
                            If glGA(glData.RTSGame).Team(tw).PitchStats(t1).Save3 = True And glGA(glData.RTSGame).Team(tw).PitchStats(t1).SaveTR = False Then
                                If glGA(glData.RTSGame).Team(tw).PitchStats(t1).IP(0) >= 9 Then
                                    glGA(glData.RTSGame).Team(tw).PitchStats(t1).SaveTR = True
                                Else
                                    glGA(glData.RTSGame).Team(tw).PitchStats(t1).SaveTR = False
                                End If
                            End If
                            ' Counts lines that have SaveTR, IP(0) >= 9 and are not the winning
                            ' pitcher; cnt and w start at 0 for this game. For example, two such
                            ' relievers give cnt = 2, so FindEffectiveSave decides, and it applies
                            ' no IP filter.
                            If glGA(glData.RTSGame).Team(tw).PitchStats(t1).SaveTR = True Then
                                If glGA(glData.RTSGame).Team(tw).PitchStats(t1).IP(0) >= 9 Then
                                    If glGA(glData.RTSGame).Team(tw).PitchStats(t1).id <> glGA(glData.RTSGame).Team(tw).wp Then
                                        cnt = cnt + 1
                                        w = t1
                                    End If
                                End If
                            End If
                        Next t1
                        If cnt = 1 Then
                            glGA(glData.RTSGame).Team(tw).sP = glGA(glData.RTSGame).Team(tw).PitchStats(w).id
                            If glGA(glData.RTSGame).Team(tw).PitchStats(w).Track_Hold = 1 Then
                                glGA(glData.RTSGame).Team(tw).PitchStats(w).Track_Hold = 0
                                glGA(glData.RTSGame).Team(tw).PitchStats(0).Track_Hold -= 1
                            End If
                        Else
                            FindEffectiveSave(tw)
                        End If
                    Case 3
                        'best save rule rules
                        For t1 = 1 To glGA(glData.RTSGame).Team(tw).PitchStats.Count - 1
                            ' The initializer resets Add on every pass. A line is a candidate only
                            ' if it is the last line or was RemovedPH, and it must also have
                            ' SaveTR and not be the winning pitcher. Exactly one candidate takes
                            ' the save; zero or several go to FindEffectiveSave3.
                            Dim Add As Boolean = False
                            If t1 = glGA(glData.RTSGame).Team(tw).PitchStats.Count - 1 Then Add = True
                            If glGA(glData.RTSGame).Team(tw).PitchStats(t1).RemovedPH = True Then Add = True
                            If glGA(glData.RTSGame).Team(tw).PitchStats(t1).SaveTR = False Then Add = False
                            If glGA(glData.RTSGame).Team(tw).PitchStats(t1).id = glGA(glData.RTSGame).Team(tw).wp Then Add = False
                            If Add = True Then
                                cnt = cnt + 1
                                w = t1
                            End If
                        Next t1
                        If cnt = 1 Then
                            glGA(glData.RTSGame).Team(tw).sP = glGA(glData.RTSGame).Team(tw).PitchStats(w).id
                            If glGA(glData.RTSGame).Team(tw).PitchStats(w).Track_Hold = 1 Then
                                glGA(glData.RTSGame).Team(tw).PitchStats(w).Track_Hold = 0
                                glGA(glData.RTSGame).Team(tw).PitchStats(0).Track_Hold -= 1
                            End If
                        Else
                            FindEffectiveSave3(tw)
                        End If
                End Select
            End If
        End If

        ' b is True only if fArchiveGame ran and returned True. It is read after KillGame to set
        ' NeedRestRedo.
        Dim b As Boolean = False
        ' A standalone game or the non-client side archives, checks the day and resets rotations.
        ' A connected client only calls Save_GA_New(True).
        If glInternet.Connected = False Or glInternet.AmIClient = False Then
            If glScheduleDB(glGA(glData.RTSGame).id).Archived = False Then
                b = fArchiveGame(False)
                Save_GA_New(False)
            Else
                glGame(glData.RTSGame).Input = glGame(glData.RTSGame).Input
            End If
            ' CheckDayOver is skipped in the playoffs, and both teams' rotations are reset only
            ' when RealLU is off.
            If glMiscDB.Playoff = False Then
                CheckDayOver()
            End If
            If glSeasonOptions.RealLU = False Then
                SetRotations(glGA(glData.RTSGame).Team(0).id)
                SetRotations(glGA(glData.RTSGame).Team(1).id)
            End If
        Else
            Save_GA_New(True)
        End If

        KillGame()
        If b = True Then glData.NeedRestRedo = True
    End Sub

    ''' <summary>
    ''' sP is an index into glPitchersDB and sIP is the game's IP(0). day is the day number of the
    ''' current game's date, and pitchers with no team (Team &lt;= 0) are skipped.
    ''' </summary>
    Public Sub SetRest(sP As Integer, sIP As Integer)
        Dim rd As Integer, day As Integer = fGetDayNumber(glScheduleDB(glGA(glData.RTSGame).id).Day, glScheduleDB(glGA(glData.RTSGame).id).Month)
        If glPitchersDB(sP).Team <= 0 Then Exit Sub

        Dim d As Integer, d2 As Integer, i As Integer, c As Integer, p As Integer = fGetTeamGameNo(glPitchersDB(sP).Team, glGA(glData.RTSGame).id)

        ' rd is the pitcher's Start rating. c scales Real_S(4) by p over INJ(0,0): with Real_S(4)
        ' = 20, p = 162 and INJ(0,0) = 81, c = 40. c is 0 in the playoffs or when INJ(0,0) <= 1.
        ' It only matters on the standard chart's 12 to 27 band, where c > 34 caps d at 3.
        rd = glPitchersDB(sP).Start
        c = CInt(glPitchersDB(sP).Stats.Real_S(4))
        If glSeasonOptions.Usage_Games > 0 Then
            p = glSeasonOptions.Usage_Games
        Else
            p = glPitchersDB(sP).Games
        End If

        If glPitchersDB(sP).Profile.INJ(0, 0) > 1 And glMiscDB.Playoff = False Then
            c = CInt(glPitchersDB(sP).Stats.Real_S(4) * p / glPitchersDB(sP).Profile.INJ(0, 0))
            c = CInt(Math.Round(CDec(c), 0))
        Else
            c = 0
        End If

        ' d is the number of days after today to block, so days 0 through d are touched. l marks
        ' the last of those days with the asterisk value 2 instead of 1.
        Dim l As Boolean = False
        ' In the early chart, for example, sIP 14 with rd 8 gives d = 3 and l False, while rd 10
        ' gives d = 2 and l True.
        If glSeasonOptions.EarlyRestChart = True Then
            Select Case sIP
                Case 0 To 5
                    If rd < 8 Then
                        d = 1
                    Else
                        d = 0
                        l = True
                    End If
                Case 6 To 11
                    d = 2
                Case 12 To 27
                    If rd < 9 Then
                        d = 3
                    Else
                        d = 2
                    End If
                    If rd <> 8 Then l = True
                Case Else
                    If rd < 7 Then
                        d = 4
                    Else
                        d = 3
                    End If
                    If rd = 7 Then l = True
            End Select
        Else
            ' In the standard chart, for example, sIP 20 with rd 7 gives d = 4 and l True, unless
            ' c > 34, which gives d = 3 and no asterisk.
            Select Case sIP
                Case 0 To 5
                    d = 1
                Case 6 To 11
                    If rd < 9 Then
                        d = 3
                    Else
                        d = 2
                    End If
                    If rd = 8 Then l = True
                Case 12 To 27
                    If rd < 9 Then
                        d = 4
                    Else
                        d = 3
                    End If
                    If rd = 8 Or rd = 7 Then l = True
                    If c > 34 Then
                        d = 3
                        l = False
                    End If
                Case Else
                    If rd < 8 Then
                        d = 5
                    Else
                        d = 4
                    End If
                    If rd <> 8 And rd > 3 Then l = True
            End Select
        End If

        ' Every day from 0 to d blocks starting (sWhich 2), and every day but the last also blocks
        ' relief (sWhich 3), so the pitcher can relieve again on day + d. Under RealLU the loop
        ' stops at the first day the pitcher is already set to start, leaving that day and all
        ' later days untouched.
        For i = 0 To d
            If glSeasonOptions.RealLU = False Then
                If l = True And i = d Then
                    BlockPitcher(day + i, sP, 2, True)
                Else
                    BlockPitcher(day + i, sP, 2)
                End If
                If i <> d Then
                    BlockPitcher(day + i, sP, 3)
                End If
            Else
                If fCheckPitcherStart(day + i, sP) = False Then
                    If l = True And i = d Then
                        BlockPitcher(day + i, sP, 2, True)
                    Else
                        BlockPitcher(day + i, sP, 2)
                    End If
                    If i <> d Then
                        BlockPitcher(day + i, sP, 3)
                    End If
                Else
                    Exit For
                End If
            End If
        Next i
    End Sub

    ''' <summary>
    ''' Returns True if any of the pitcher's team games on sDay has Starter(i) &gt; 0. Starter is
    ''' indexed by the same slot i as the team's Games list.
    ''' </summary>
    Public Function fCheckPitcherStart(sDay As Integer, sP As Integer) As Boolean
        Dim i As Integer, day As Integer, tm As Integer = glPitchersDB(sP).Team
        fCheckPitcherStart = False
        ' Only game ids above the current game's id are checked, so played games and zero slots
        ' are passed over. The early exit once a day passes sDay relies on Games being in day
        ' order.
        For i = 1 To 200
            If glTeamGamesDB(tm).Games(i) > glGA(glData.RTSGame).id Then
                day = fGetScheduleDayNumber(CInt(glTeamGamesDB(tm).Games(i)))
                If day = sDay Then
                    If glPitchersDB(sP).Profile.Starter(i) > 0 Then
                        fCheckPitcherStart = True
                        Exit For
                    End If
                End If
                If day > sDay Then
                    Exit For
                End If
            End If
        Next i
    End Function


    ''' <summary>
    ''' Writes 1, or 2 with sAsterix, into Starter, FAT_Starter or FAT_Relief for sWhich 1, 2 or 3;
    ''' any other sWhich writes nothing. Every slot whose game falls on sDay is marked, so two games
    ''' on one day both get the mark.
    ''' </summary>
    Public Sub BlockPitcher(sDay As Integer, sP As Integer, sWhich As Integer, Optional sAsterix As Boolean = False)
        Dim i As Integer, day As Integer, tm As Integer = glPitchersDB(sP).Team
        For i = 1 To 200
            If glTeamGamesDB(tm).Games(i) > glGA(glData.RTSGame).id Then
                day = fGetScheduleDayNumber(CInt(glTeamGamesDB(tm).Games(i)))
                If day = sDay Then
                    If sAsterix = True Then
                        Select Case sWhich
                            Case 1
                                glPitchersDB(sP).Profile.Starter(i) = 2
                            Case 2
                                glPitchersDB(sP).Profile.FAT_Starter(i) = 2
                            Case 3
                                glPitchersDB(sP).Profile.FAT_Relief(i) = 2
                        End Select
                    Else
                        Select Case sWhich
                            Case 1
                                glPitchersDB(sP).Profile.Starter(i) = 1
                            Case 2
                                glPitchersDB(sP).Profile.FAT_Starter(i) = 1
                            Case 3
                                glPitchersDB(sP).Profile.FAT_Relief(i) = 1
                        End Select
                    End If
                End If
                If day > sDay Then
                    Exit For
                End If
            End If
        Next i
    End Sub

    ''' <summary>
    ''' sW is the team index. The first pass gives the win to the first later line with IP(0) &gt;=
    ''' 6 when the flagged first pitcher had IP(0) below 15. That is the same case FinishGame sends
    ''' here.
    ''' </summary>
    Public Sub FindEffectiveWP(sW As Integer)
        Dim i As Integer, t As Integer, w As Integer, b As Integer = -1000, b2 As Boolean
        If glGA(glData.RTSGame).Team(sW).PitchStats(1).win = 1 Then
            If glGA(glData.RTSGame).Team(sW).PitchStats(1).IP(0) < 15 Then
                For i = 2 To glGA(glData.RTSGame).Team(sW).PitchStats.Count - 1
                    If glGA(glData.RTSGame).Team(sW).PitchStats(i).IP(0) >= 6 Then
                        glGA(glData.RTSGame).Team(sW).wp = glGA(glData.RTSGame).Team(sW).PitchStats(i).id
                        b2 = True
                        Exit For
                    End If
                Next i
            End If
        End If

        If b2 = False Then
            ' The score is CInt(IP * 1.2) minus 5 per earned run and one per hit, HBP, walk, wild
            ' pitch and balk. For example, IP 7, ER 1, H 2 and BB 1 give 8 - 5 - 2 - 1 = 0. Using
            ' >= means a later line wins a tie, and entry 1 is never scored here.
            For i = 2 To glGA(glData.RTSGame).Team(sW).PitchStats.Count - 1
                t = CInt(glGA(glData.RTSGame).Team(sW).PitchStats(i).IP(0) * 1.2)
                t = t - (glGA(glData.RTSGame).Team(sW).PitchStats(i).eR(0) * 5)
                t = t - glGA(glData.RTSGame).Team(sW).PitchStats(i).Hits(0, 0)
                t = t - glGA(glData.RTSGame).Team(sW).PitchStats(i).HBP(0)
                t = t - glGA(glData.RTSGame).Team(sW).PitchStats(i).BB(0)
                t = t - glGA(glData.RTSGame).Team(sW).PitchStats(i).wp(0)
                t = t - glGA(glData.RTSGame).Team(sW).PitchStats(i).Balk(0)

                If t >= b Then
                    b = t
                    w = i
                End If
            Next i
            glGA(glData.RTSGame).Team(sW).wp = glGA(glData.RTSGame).Team(sW).PitchStats(w).id
        End If
    End Sub

    ''' <summary>
    ''' Scores every SaveTR line other than the winning pitcher with the same formula as
    ''' FindEffectiveWP, with no IP threshold. The top score (the later line on a tie) takes the
    ''' save and has its hold removed from both its own line and entry 0.
    ''' </summary>
    Public Sub FindEffectiveSave(sW As Integer)
        Dim i As Integer, t As Integer, b As Integer = -1000, w As Integer
        For i = 1 To glGA(glData.RTSGame).Team(sW).PitchStats.Count - 1
            If glGA(glData.RTSGame).Team(sW).PitchStats(i).SaveTR = True Then
                If glGA(glData.RTSGame).Team(sW).PitchStats(i).id <> glGA(glData.RTSGame).Team(sW).wp Then
                    t = CInt(glGA(glData.RTSGame).Team(sW).PitchStats(i).IP(0) * 1.2)
                    t = t - (glGA(glData.RTSGame).Team(sW).PitchStats(i).eR(0) * 5)
                    t = t - glGA(glData.RTSGame).Team(sW).PitchStats(i).Hits(0, 0)
                    t = t - glGA(glData.RTSGame).Team(sW).PitchStats(i).HBP(0)
                    t = t - glGA(glData.RTSGame).Team(sW).PitchStats(i).BB(0)
                    t = t - glGA(glData.RTSGame).Team(sW).PitchStats(i).wp(0)
                    t = t - glGA(glData.RTSGame).Team(sW).PitchStats(i).Balk(0)

                    If t >= b Then
                        b = t
                        w = i
                    End If
                End If
            End If
        Next i
        glGA(glData.RTSGame).Team(sW).sP = glGA(glData.RTSGame).Team(sW).PitchStats(w).id
        If glGA(glData.RTSGame).Team(sW).PitchStats(w).Track_Hold = 1 Then
            glGA(glData.RTSGame).Team(sW).PitchStats(w).Track_Hold = 0
            glGA(glData.RTSGame).Team(sW).PitchStats(0).Track_Hold -= 1
        End If
    End Sub

    ''' <summary>
    ''' Uses the same eligibility as save rule 3 but weighs IP(0) by 3 instead of 1.2. For example,
    ''' IP 3 and one hit give 9 - 1 = 8. OutputEffective3 runs before sP is assigned.
    ''' </summary>
    Public Sub FindEffectiveSave3(sW As Integer)
        Dim i As Integer, t As Integer, b As Integer = -1000, w As Integer
        For i = 1 To glGA(glData.RTSGame).Team(sW).PitchStats.Count - 1
            Dim Add As Boolean = False
            If i = glGA(glData.RTSGame).Team(sW).PitchStats.Count - 1 Then Add = True
            If glGA(glData.RTSGame).Team(sW).PitchStats(i).RemovedPH = True Then Add = True
            If glGA(glData.RTSGame).Team(sW).PitchStats(i).SaveTR = False Then Add = False
            If glGA(glData.RTSGame).Team(sW).PitchStats(i).id = glGA(glData.RTSGame).Team(sW).wp Then Add = False
            If Add = True Then
                t = glGA(glData.RTSGame).Team(sW).PitchStats(i).IP(0) * 3
                t = t - (glGA(glData.RTSGame).Team(sW).PitchStats(i).eR(0) * 5)
                t = t - glGA(glData.RTSGame).Team(sW).PitchStats(i).Hits(0, 0)
                t = t - glGA(glData.RTSGame).Team(sW).PitchStats(i).HBP(0)
                t = t - glGA(glData.RTSGame).Team(sW).PitchStats(i).BB(0)
                t = t - glGA(glData.RTSGame).Team(sW).PitchStats(i).wp(0)
                t = t - glGA(glData.RTSGame).Team(sW).PitchStats(i).Balk(0)
                If t >= b Then
                    b = t
                    w = i
                End If
            End If
        Next i
        OutputEffective3()
        glGA(glData.RTSGame).Team(sW).sP = glGA(glData.RTSGame).Team(sW).PitchStats(w).id
        If glGA(glData.RTSGame).Team(sW).PitchStats(w).Track_Hold = 1 Then
            glGA(glData.RTSGame).Team(sW).PitchStats(w).Track_Hold = 0
            glGA(glData.RTSGame).Team(sW).PitchStats(0).Track_Hold -= 1
        End If
    End Sub

    ''' <summary>
    ''' rd is the Relief rating. pd is the number of days after today to block for relief, and rpd
    ''' (2 or 3) sets how many earlier games are checked when pd comes out 0.
    ''' </summary>
    Public Sub SetRelRest(sP As Integer, sIP As Integer, sT As Integer)
        Dim rd As Integer, day As Integer = fGetDayNumber(glScheduleDB(glGA(glData.RTSGame).id).Day, glScheduleDB(glGA(glData.RTSGame).id).Month)
        If glPitchersDB(sP).Team <= 0 Then Exit Sub
        Dim pd As Integer, rpd As Integer, pga As Integer = fGetTeamGameNo(glPitchersDB(sP).Team, glGA(glData.RTSGame).id)
        rd = glPitchersDB(sP).Relief

        ' In the early chart, for example, sIP 8 with rd 8 gives pd 0 and rpd 2, so the lookback
        ' below decides whether any rest is given.
        If glSeasonOptions.EarlyRestChart = True Then
            Select Case sIP
                Case 0 To 3
                    pd = 0
                    rpd = 3
                Case 4 To 6
                    pd = 0
                    rpd = 3
                    If rd < 7 Then
                        rpd = 2
                    End If
                Case 7 To 9
                    If rd < 7 Then
                        pd = 1
                    Else
                        pd = 0
                    End If
                    If rd > 6 Then
                        rpd = 2
                    End If
                Case 10 To 12
                    If rd < 7 Then
                        pd = 2
                    ElseIf rd < 11 Then
                        pd = 1
                    Else
                        rd = 0
                    End If

                Case 13 To 15
                    If rd < 11 Then
                        pd = 2
                    Else
                        pd = 1
                    End If
                Case Else
                    pd = 2
            End Select
        Else
            ' In the standard chart, for example, sIP 14 with rd 9 gives pd 3, so no lookback is
            ' done.
            Select Case sIP
                Case 0 To 3
                    pd = 0
                    rpd = 3
                Case 4 To 6
                    If rd < 4 Then
                        pd = 1
                    Else
                        pd = 0
                        rpd = 2
                    End If
                Case 7 To 9
                    If rd < 7 Then
                        pd = 2
                    Else
                        pd = 1
                    End If
                Case 10 To 12
                    If rd < 4 Then
                        pd = 3
                    Else
                        pd = 2
                    End If
                Case 13 To 15
                    If rd < 7 Then
                        pd = 4
                    ElseIf rd < 11 Then
                        pd = 3
                    Else
                        pd = 2
                    End If
                Case Else
                    If rd < 11 Then
                        pd = 4
                    Else
                        pd = 3
                    End If
            End Select
        End If

        Dim d As Integer, i As Integer, c As Integer

        ' d is this game's number in the team's schedule. With rpd 2, a flagged appearance (INJ(d
        ' - 1, 1) > 0) in the previous game, played today or yesterday, gives one day of rest.
        If pd = 0 Then
            d = fGetTeamGameNo(glGA(glData.RTSGame).Team(sT).id, glGA(glData.RTSGame).id)
            If rpd = 2 And d > 1 Then
                If glTeamGamesDB(glGA(glData.RTSGame).Team(sT).id).Games(d - 1) > 0 Then
                    i = fGetScheduleDayNumber(CInt(glTeamGamesDB(glGA(glData.RTSGame).Team(sT).id).Games(d - 1)))
                    If glPitchersDB(sP).Profile.INJ(d - 1, 1) > 0 And (i = day Or i = day - 1) Then
                        pd = 1
                    End If
                End If
            End If
            ' With rpd 3, both of the two previous games must be flagged, the latest on today or
            ' yesterday and the one before it on the same day or the day before that. For example,
            ' today 100 with flagged games on days 99 and 98 sets pd = 1.
            If rpd = 3 And d > 2 Then
                If glTeamGamesDB(glGA(glData.RTSGame).Team(sT).id).Games(d - 1) > 0 And glTeamGamesDB(glGA(glData.RTSGame).Team(sT).id).Games(d - 2) > 0 Then
                    i = fGetScheduleDayNumber(CInt(glTeamGamesDB(glGA(glData.RTSGame).Team(sT).id).Games(d - 1)))
                    c = fGetScheduleDayNumber(CInt(glTeamGamesDB(glGA(glData.RTSGame).Team(sT).id).Games(d - 2)))
                    If glPitchersDB(sP).Profile.INJ(d - 1, 1) > 0 And glPitchersDB(sP).Profile.INJ(d - 2, 1) > 0 Then
                        If i = day Or i = day - 1 Then
                            If c = i Or c = i - 1 Then
                                pd = 1
                            End If
                        End If
                    End If
                End If
            End If
        End If

        ' Relief is blocked on days 0 through pd and starting on days 0 through pd + 2. For
        ' example, pd 2 blocks relief on day to day + 2 and starting on day to day + 4. Under
        ' RealLU the starter loop stops at an existing start.
        If pd > 0 Then
            For i = 0 To pd
                BlockPitcher(day + i, sP, 3)
            Next i

            For i = 0 To pd + 2
                If glSeasonOptions.RealLU = False Then
                    BlockPitcher(day + i, sP, 2)
                Else
                    If fCheckPitcherStart(day + i, sP) = False Then
                        BlockPitcher(day + i, sP, 2)
                    Else
                        Exit For
                    End If
                End If
            Next i
        End If
    End Sub

End Module
