' Records per-play fielding and hitting statistics for the game selected by glData.RTSGame,
' reading play state from glGame and writing counts into the glGA stat tables. FielderStats and
' ErrorFielderStats walk the five fielder slots of ThisPBP, record fielder IDs, credit putouts and
' assists through PutOut and Assist, and then decide whether the inning's later runs become
' unearned. The counting helpers add to the player's own row and to row 0 of the same team, which
' holds team totals. Most of them also add to both a position or hand entry and its index-0 total.
' PutOut advances Outs and ThisPBP.NOOuts, and the assist test in each slot loop reads NOOuts, so
' a slot's putout is counted before its assist is judged.
Option Strict Off
Option Explicit On

Module Engine_GameStats
    'Error
    Public Sub ErrorFielderStats()
        Dim nF As Integer
        Dim iBase As Integer
        Dim iOuts As Integer
        'Error
        iOuts = 0
        For iBase = 0 To 3
            If glGame(glData.RTSGame).ThisPBP.BaseResult(iBase) > 0 And glGame(glData.RTSGame).ThisPBP.BaseResult(iBase) < 5 Then
                iOuts = iOuts + 1
            End If
        Next iBase
        ' Slot iBase holds the fielder who handled the ball at that step. The player at that
        ' position on the fielding side (index 1 - Bat) supplies the FielderID.
        For iBase = 1 To 5
            nF = glGame(glData.RTSGame).ThisPBP.Fielder(iBase)
            If nF > 0 Then
                glGame(glData.RTSGame).ThisPBP.FielderID(iBase) = glGA(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).BatStats(glGame(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).Field(nF)).Id
                ' iOuts turns negative only after the outs counted above are used up, so only the
                ' slots after those are credited.
                If glGame(glData.RTSGame).ThisPBP.Out(iBase) > 0 Then
                    iOuts = iOuts - 1
                    If iOuts < 0 Then
                        PutOut(nF)
                        glGame(glData.RTSGame).pitch.sOut = glGame(glData.RTSGame).pitch.sOut & Format(nF)
                    End If
                End If
                ' Slot 1 never earns an assist here. A later slot credits the previous slot's
                ' fielder if a putout has already been recorded on this play, or if slot 1 made no
                ' out but one of slots 2 to 4 did. The fielder is not credited when both slots
                ' name the same fielder.
                If (iBase > 1 And glGame(glData.RTSGame).ThisPBP.NOOuts > 0) Or (iBase > 1 And glGame(glData.RTSGame).ThisPBP.Out(1) = 0 And (glGame(glData.RTSGame).ThisPBP.Out(2) > 0 Or glGame(glData.RTSGame).ThisPBP.Out(3) > 0 Or glGame(glData.RTSGame).ThisPBP.Out(4) > 0)) Then
                    nF = glGame(glData.RTSGame).ThisPBP.Fielder(iBase - 1)
                    If nF <> glGame(glData.RTSGame).ThisPBP.Fielder(iBase) Then
                        Assist(nF)
                        glGame(glData.RTSGame).pitch.sAssist = glGame(glData.RTSGame).pitch.sAssist & Format(nF)
                    End If
                Else
                    nF = nF
                End If
            End If
        Next iBase
        ' MissedOutTot only marks the inning as unearned. MissedOut also sets UnEarned. Example:
        ' with Outs = 1 and MissedOut = 2, the sum 3 is over 2, so the remaining runs become
        ' unearned. UnEarned = False makes this happen once.
        If glGame(glData.RTSGame).Outs + glGame(glData.RTSGame).MissedOutTot > 2 And glGame(glData.RTSGame).Outs < 3 And glGame(glData.RTSGame).UnEarned = False Then
            glGame(glData.RTSGame).InnUnEarned = True
        End If
        If glGame(glData.RTSGame).Outs + glGame(glData.RTSGame).MissedOut > 2 And glGame(glData.RTSGame).Outs < 3 And glGame(glData.RTSGame).UnEarned = False Then
            glGame(glData.RTSGame).UnEarned = True
            glGame(glData.RTSGame).InnUnEarned = True
            For iBase = 1 To 3
                If glGame(glData.RTSGame).Bases(iBase) > 0 Then
                    ' Flips the sign of positive BasesEarned entries for each occupied base.
                    If glGame(glData.RTSGame).BasesEarned(iBase) > 0 Then glGame(glData.RTSGame).BasesEarned(iBase) = -glGame(glData.RTSGame).BasesEarned(iBase)
                End If
            Next iBase
        End If
    End Sub
    ''' <summary>
    ''' Credits one out to the fielder at position sF. Their putout total, the team's putout total
    ''' and the current pitcher's out count (IP, split by ThisPBP.BatH) each go up by one.
    ''' </summary>
    Public Sub PutOut(sF As Integer)
        Dim nT As Integer
        Dim nB As Integer
        Dim nP As Integer
        ' The fielding side is 1 - Bat. Field maps a position to that team's player row.
        nT = 1 - glGame(glData.RTSGame).Bat
        nB = glGame(glData.RTSGame).Team(nT).Field(sF)
        nP = glGame(glData.RTSGame).Team(nT).PitcherUp
        glGA(glData.RTSGame).Team(nT).BatStats(nB).Field.PutOut(sF) += 1
        glGA(glData.RTSGame).Team(nT).BatStats(nB).Field.PutOut(0) += 1
        glGA(glData.RTSGame).Team(nT).BatStats(0).Field.PutOut(sF) += 1
        glGA(glData.RTSGame).Team(nT).BatStats(0).Field.PutOut(0) += 1
        ' IP goes up by one for each out, so it counts outs rather than whole innings.
        glGA(glData.RTSGame).Team(nT).PitchStats(nP).IP(glGame(glData.RTSGame).ThisPBP.BatH) += 1
        glGA(glData.RTSGame).Team(nT).PitchStats(nP).IP(0) += 1
        glGA(glData.RTSGame).Team(nT).PitchStats(0).IP(glGame(glData.RTSGame).ThisPBP.BatH) += 1
        glGA(glData.RTSGame).Team(nT).PitchStats(0).IP(0) += 1
        glGame(glData.RTSGame).Outs += 1
        glGame(glData.RTSGame).ThisPBP.NOOuts += 1
        glData.OutAss(sF) += 1
    End Sub
    ''' <summary>
    ''' Adds to the separate PO counter for the slot-1 fielder and the team total. The PutOut
    ''' arrays, game outs and OutAss are left unchanged.
    ''' </summary>
    Public Sub PutPickOff()
        Dim nT As Integer
        Dim nB As Integer
        nT = 1 - glGame(glData.RTSGame).Bat
        nB = glGame(glData.RTSGame).Team(nT).Field(glGame(glData.RTSGame).ThisPBP.Fielder(1))
        glGA(glData.RTSGame).Team(nT).BatStats(nB).Field.PO += 1
        glGA(glData.RTSGame).Team(nT).BatStats(0).Field.PO += 1
    End Sub
    ''' <summary>
    ''' Charges an error to the fielder at position sF and adds it to the team's error total and
    ''' Errors. It also bumps OutAss and the radio error tally.
    ''' </summary>
    Public Sub PutError(sF As Integer)
        Dim nT As Integer
        Dim nB As Integer
        Dim nP As Integer
        nT = 1 - glGame(glData.RTSGame).Bat
        nB = glGame(glData.RTSGame).Team(nT).Field(sF)
        nP = glGame(glData.RTSGame).Team(nT).PitcherUp
        ' The ID goes to the first throw-error slot unless a second throwing fielder is set, in
        ' which case it fills slot 2.
        If (glGame(glData.RTSGame).ThisPBP.ThrowError And glGame(glData.RTSGame).ThisPBP.ThrowErrorFielder(2) = 0) Then
            glGame(glData.RTSGame).ThisPBP.ThrowErrorFielderID(1) = glGA(glData.RTSGame).Team(nT).BatStats(nB).Id
        End If
        If glGame(glData.RTSGame).ThisPBP.ThrowError And glGame(glData.RTSGame).ThisPBP.ThrowErrorFielder(2) > 0 Then
            glGame(glData.RTSGame).ThisPBP.ThrowErrorFielderID(2) = glGA(glData.RTSGame).Team(nT).BatStats(nB).Id
        End If
        glGA(glData.RTSGame).Team(nT).BatStats(nB).Field.FError(sF) += 1
        glGA(glData.RTSGame).Team(nT).BatStats(nB).Field.FError(0) += 1
        glGA(glData.RTSGame).Team(nT).BatStats(0).Field.FError(sF) += 1
        glGA(glData.RTSGame).Team(nT).BatStats(0).Field.FError(0) += 1
        glData.OutAss(sF) += 1
        glGA(glData.RTSGame).Team(nT).Errors += 1
        ' Radio_Error receives this player's game error total after the increment.
        glGame(glData.RTSGame).Radio_Stats(3) += 1
        glGame(glData.RTSGame).pitch.Radio_Error = glGA(glData.RTSGame).Team(nT).BatStats(nB).Field.FError(0)
    End Sub
    ''' <summary>
    ''' Adds a hit of type sHit to the current pitcher and the batter, plus their team totals.
    ''' Pitcher entries are split by ThisPBP.BatH and batter entries by ThisPBP.PitchH. Index 0
    ''' holds the all-hands column, and row 0 holds all hit types.
    ''' </summary>
    Public Sub HitStats(sHit As Integer)
        Dim nB As Integer
        Dim nP As Integer
        Dim nT As Integer
        nT = 1 - glGame(glData.RTSGame).Bat
        nP = glGame(glData.RTSGame).Team(nT).PitcherUp
        ' A negative BFOnB_T stops this tired-pitcher counter from growing.
        If glGA(glData.RTSGame).Team(nT).PitchStats(nP).Tired Then
            If glGA(glData.RTSGame).Team(nT).PitchStats(nP).BFOnB_T >= 0 Then glGA(glData.RTSGame).Team(nT).PitchStats(nP).BFOnB_T += 1
        End If
        glGA(glData.RTSGame).Team(nT).PitchStats(glGame(glData.RTSGame).Team(nT).PitcherUp).Track_18 += 1
        glGame(glData.RTSGame).Radio_Stats(2) += 1

        glGA(glData.RTSGame).Team(nT).PitchStats(nP).Hits(sHit, glGame(glData.RTSGame).ThisPBP.BatH) += 1
        glGA(glData.RTSGame).Team(nT).PitchStats(nP).Hits(sHit, 0) += 1

        glGA(glData.RTSGame).Team(nT).PitchStats(0).Hits(sHit, glGame(glData.RTSGame).ThisPBP.BatH) += 1
        glGA(glData.RTSGame).Team(nT).PitchStats(0).Hits(sHit, 0) += 1

        glGA(glData.RTSGame).Team(nT).PitchStats(nP).Hits(0, glGame(glData.RTSGame).ThisPBP.BatH) += 1
        glGA(glData.RTSGame).Team(nT).PitchStats(nP).Hits(0, 0) += 1

        glGA(glData.RTSGame).Team(nT).PitchStats(0).Hits(0, glGame(glData.RTSGame).ThisPBP.BatH) += 1
        glGA(glData.RTSGame).Team(nT).PitchStats(0).Hits(0, 0) += 1
        ' The batting side is Bat, and the batter is the lineup entry at BatterUp.
        nT = glGame(glData.RTSGame).Bat
        nB = glGame(glData.RTSGame).Team(nT).Lineup(glGame(glData.RTSGame).Team(nT).BatterUp)

        glGA(glData.RTSGame).Team(nT).BatStats(nB).Hits(sHit, glGame(glData.RTSGame).ThisPBP.PitchH) += 1
        glGA(glData.RTSGame).Team(nT).BatStats(nB).Hits(sHit, 0) += 1

        glGA(glData.RTSGame).Team(nT).BatStats(0).Hits(sHit, glGame(glData.RTSGame).ThisPBP.PitchH) += 1
        glGA(glData.RTSGame).Team(nT).BatStats(0).Hits(sHit, 0) += 1

        glGA(glData.RTSGame).Team(nT).BatStats(nB).Hits(0, glGame(glData.RTSGame).ThisPBP.PitchH) += 1
        glGA(glData.RTSGame).Team(nT).BatStats(nB).Hits(0, 0) += 1

        glGA(glData.RTSGame).Team(nT).BatStats(0).Hits(0, glGame(glData.RTSGame).ThisPBP.PitchH) += 1
        glGA(glData.RTSGame).Team(nT).BatStats(0).Hits(0, 0) += 1

        ' The cycle is flagged only on the hit that completes it. All four types must be present,
        ' and this type's count must now be exactly 1. Example: after 2 singles, a double and a
        ' triple, a first home run sets Cycle, but a later single (count 3) does not.
        If glGA(glData.RTSGame).Team(nT).BatStats(nB).Hits(1, 0) > 0 Then
            If glGA(glData.RTSGame).Team(nT).BatStats(nB).Hits(2, 0) > 0 Then
                If glGA(glData.RTSGame).Team(nT).BatStats(nB).Hits(3, 0) > 0 Then
                    If glGA(glData.RTSGame).Team(nT).BatStats(nB).Hits(4, 0) > 0 Then
                        If glGA(glData.RTSGame).Team(nT).BatStats(nB).Hits(sHit, 0) = 1 Then glGame(glData.RTSGame).ThisPBP.Cycle = True
                    End If
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Result codes 11, 99, 33, 35 and 36 are error plays. These charge an error, add a missed out
    ''' and skip the slot-1 fielder when that fielder is the one charged.
    ''' </summary>
    Public Sub FielderStats()
        Dim nF As Integer
        Dim iBase As Integer
        Dim sAss(9) As Integer
        Dim nErrorF As Integer = Nothing

        If glGame(glData.RTSGame).ThisPBP.Result = 11 Or glGame(glData.RTSGame).ThisPBP.Result = 99 Or glGame(glData.RTSGame).ThisPBP.Result = 33 Or glGame(glData.RTSGame).ThisPBP.Result = 35 Or glGame(glData.RTSGame).ThisPBP.Result = 36 Then
            If glGame(glData.RTSGame).ThisPBP.Result = 33 Or glGame(glData.RTSGame).ThisPBP.Result = 35 Or glGame(glData.RTSGame).ThisPBP.Result = 36 Then
                nF = 2
                ' A fielder already set in pitch.ErrorFielder takes precedence. Codes 33, 35 and
                ' 36 default to position 2, and the others default to the slot-1 fielder.
                ' FielderID(1) still comes from that default.
                If glGame(glData.RTSGame).pitch.ErrorFielder = 0 Then
                    glGame(glData.RTSGame).pitch.ErrorFielder = nF
                End If
                PutError(glGame(glData.RTSGame).pitch.ErrorFielder)
                glGame(glData.RTSGame).ThisPBP.FielderID(1) = glGA(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).BatStats(glGame(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).Field(nF)).Id
            Else
                nF = glGame(glData.RTSGame).ThisPBP.Fielder(1)
                If glGame(glData.RTSGame).pitch.ErrorFielder = 0 Then
                    glGame(glData.RTSGame).pitch.ErrorFielder = nF
                End If
                PutError(glGame(glData.RTSGame).pitch.ErrorFielder)
                glGame(glData.RTSGame).ThisPBP.FielderID(1) = glGA(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).BatStats(glGame(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).Field(nF)).Id
            End If
            nErrorF = glGame(glData.RTSGame).pitch.ErrorFielder
            ' Both missed-out counters feed the unearned checks below.
            glGame(glData.RTSGame).MissedOut += 1
            glGame(glData.RTSGame).MissedOutTot += 1
        End If

        For iBase = 1 To 5
            nF = glGame(glData.RTSGame).ThisPBP.Fielder(iBase)
            ' When there is no error, nErrorF stays 0, and because nF > 0 is required, no slot is
            ' skipped. Unlike ErrorFielderStats, every flagged Out slot earns a putout here.
            If nF > 0 And Not (nErrorF = nF And iBase = 1) Then
                glGame(glData.RTSGame).ThisPBP.FielderID(iBase) = glGA(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).BatStats(glGame(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).Field(nF)).Id
                If glGame(glData.RTSGame).ThisPBP.Out(iBase) > 0 Then
                    PutOut(nF)
                    glGame(glData.RTSGame).pitch.sOut = glGame(glData.RTSGame).pitch.sOut & Format(nF)
                End If
                If (iBase > 1 And glGame(glData.RTSGame).ThisPBP.NOOuts > 0) Or (iBase > 1 And glGame(glData.RTSGame).ThisPBP.Out(1) = 0 And (glGame(glData.RTSGame).ThisPBP.Out(2) > 0 Or glGame(glData.RTSGame).ThisPBP.Out(3) > 0 Or glGame(glData.RTSGame).ThisPBP.Out(4) > 0)) Then
                    nF = glGame(glData.RTSGame).ThisPBP.Fielder(iBase - 1)
                    ' sAss limits each fielder to one assist per play, and NoAssist suppresses all
                    ' assists for this call.
                    If nF <> glGame(glData.RTSGame).ThisPBP.Fielder(iBase) And sAss(nF) = 0 And glGame(glData.RTSGame).NoAssist = False Then
                        Assist(nF)
                        sAss(nF) = 1
                        glGame(glData.RTSGame).pitch.sAssist = glGame(glData.RTSGame).pitch.sAssist & Format(nF)
                    End If
                Else
                    nF = nF
                End If
            End If
        Next iBase

        ' NoAssist is cleared so it affects only the one play.
        glGame(glData.RTSGame).NoAssist = False

        Dim ma As Integer
        ' The adjustment from fGetMissedOutAdj is added to both thresholds below. Example: with
        ' Outs = 2, no missed outs and ma = 1, the sum 3 is over 2 and makes the remaining runs
        ' unearned.
        ma = Engine_Chartbook_Results.fGetMissedOutAdj()

        If glGame(glData.RTSGame).Outs + glGame(glData.RTSGame).MissedOutTot + ma > 2 And glGame(glData.RTSGame).Outs < 3 And glGame(glData.RTSGame).UnEarned = False Then
            glGame(glData.RTSGame).InnUnEarned = True
        End If

        If glGame(glData.RTSGame).Outs + glGame(glData.RTSGame).MissedOut + ma > 2 And glGame(glData.RTSGame).Outs < 3 And glGame(glData.RTSGame).UnEarned = False Then
            glGame(glData.RTSGame).UnEarned = True
            glGame(glData.RTSGame).InnUnEarned = True
            For iBase = 1 To 3
                If glGame(glData.RTSGame).Bases(iBase) > 0 Then
                    If glGame(glData.RTSGame).BasesEarned(iBase) > 0 Then glGame(glData.RTSGame).BasesEarned(iBase) = -glGame(glData.RTSGame).BasesEarned(iBase)
                End If
            Next iBase
        End If
    End Sub


    ''' <summary>
    ''' Credits one assist at position sF to the player and to the team total. It also bumps OutAss
    ''' for that position.
    ''' </summary>
    Public Sub Assist(sF As Integer)
        Dim nT As Integer
        Dim nB As Integer

        nT = 1 - glGame(glData.RTSGame).Bat
        nB = glGame(glData.RTSGame).Team(nT).Field(sF)

        glGA(glData.RTSGame).Team(nT).BatStats(nB).Field.Assist(sF) += 1
        glGA(glData.RTSGame).Team(nT).BatStats(nB).Field.Assist(0) += 1

        glGA(glData.RTSGame).Team(nT).BatStats(0).Field.Assist(sF) += 1
        glGA(glData.RTSGame).Team(nT).BatStats(0).Field.Assist(0) += 1

        glData.OutAss(sF) += 1
    End Sub
    ''' <summary>
    ''' A stolen base counts against the catcher (position 2) and the team total. It also counts
    ''' against the pitcher (position 1) individually, so the team total rises once per steal.
    ''' </summary>
    Public Sub PutCatcherSB()
        Dim nT As Integer
        Dim nB As Integer

        nT = 1 - glGame(glData.RTSGame).Bat


        nB = glGame(glData.RTSGame).Team(nT).Field(2)
        glGA(glData.RTSGame).Team(nT).BatStats(nB).Field.sB += 1
        glGA(glData.RTSGame).Team(nT).BatStats(0).Field.sB += 1

        nB = glGame(glData.RTSGame).Team(nT).Field(1)
        glGA(glData.RTSGame).Team(nT).BatStats(nB).Field.sB += 1
    End Sub
    ''' <summary>
    ''' Records a caught stealing in the same way as PutCatcherSB: for the catcher and team total,
    ''' then for the pitcher only.
    ''' </summary>
    Public Sub PutCatcherCS()
        Dim nT As Integer
        Dim nB As Integer


        nT = 1 - glGame(glData.RTSGame).Bat
        nB = glGame(glData.RTSGame).Team(nT).Field(2)
        glGA(glData.RTSGame).Team(nT).BatStats(nB).Field.CS += 1
        glGA(glData.RTSGame).Team(nT).BatStats(0).Field.CS += 1

        nB = glGame(glData.RTSGame).Team(nT).Field(1)
        glGA(glData.RTSGame).Team(nT).BatStats(nB).Field.CS += 1

    End Sub
End Module
