''' <summary>
''' Turns a chart-book play result into changes to game state, stat lines and play-by-play text. The
''' NewXxxOut routines pick a fielder, apply the out and show a chart page. AdvanceRunners and
''' ErrorAdvanceRunners read per-base result codes and move, retire or score runners through
''' RunnerAdvance, ErrorRunnerAdvance, RunnerOut, BatterAdvance and ScoreRun. They walk from third
''' base down to the batter: codes 1 to 4 put a runner out, and codes 5 to 8 send the runner to base
''' code-minus-4, where 4 means the run scores. Everything shares glGame(glData.RTSGame) and
''' glGA(glData.RTSGame), chiefly Bases, BasesEarned, the parallel ERBase/ERPitcher strings and
''' ThisPBP. The Advance_* routines build a sentence from the same codes and post it with AddComm;
''' they test Bases for who was on, so they only describe the play correctly before the advancing
''' routines clear those bases.
''' </summary>
Module Engine_Chartbook_Results

    Sub Advance_New()
    End Sub

    ''' <summary>
    ''' Shows the fly-out page variant chosen by bShort, then bDeep (bShort wins if both are set),
    ''' after picking fielder 1 for commentary. When SF is set, a runner is on third and there are
    ''' fewer than two outs, the runner's result is forced to 8, which the advancing code treats as
    ''' scoring. The outs test runs after FlyOut, so it sees whatever count FlyOut leaves.
    ''' </summary>
    Sub NewFlyOut(Optional ByVal SF As Boolean = False, Optional ByVal bShort As Boolean = False, Optional ByVal bDeep As Boolean = False)

        GetCommFielder(1)
        If bShort = True Then
            ShowChartBook("General", "FOShort", False, False)
        ElseIf bDeep = True Then
            ShowChartBook("General", "FODeep", False, False)
        Else
            ShowChartBook("General", "FO", False, False)
        End If
        FlyOut()
        If glGame(glData.RTSGame).Bases(3) > 0 And glGame(glData.RTSGame).Outs < 2 And SF Then
            ' Code 8 means reaching base 4; CopyBaseAnim then refreshes the animation to match.
            glGame(glData.RTSGame).ThisPBP.BaseResult(3) = 8
            CopyBaseAnim(False)
        End If

    End Sub
    ''' <summary>
    ''' The same pattern as NewFlyOut, but the out is applied before the chart page is shown, not
    ''' after.
    ''' </summary>
    Sub NewPopOut()
        GetCommFielder(1)
        PopOut()
        ShowChartBook("General", "PO", False, False)
    End Sub
    Sub NewFoulOut()
        GetCommFielder(1)
        FoulOut()
        ShowChartBook("General", "FoulO", False, False)
    End Sub
    Sub NewLineOut()
        GetCommFielder(1)
        LineOut()
        ShowChartBook("General", "LO", False, False)
    End Sub
    ''' <summary>
    ''' Builds one sentence from BaseResult(0..3): a clause for the runners who score, joined
    ''' clauses for second and first, speed notes in place of the [n] markers, then a batter clause.
    ''' Example: runners on first and third, BaseResult(3)=8 and BaseResult(1)=6 give base "001" and
    ''' runnerscore 1, producing "Runner on third SCORES and runner on first moves to second". The
    ''' text is posted as "[X...T0" with tag "E" and is skipped when empty.
    ''' </summary>
    Sub Advance_VeryNew()

        Dim baseevent As String
        Dim runnerevent As String
        Dim runnerscore As Integer
        Dim Outbase As Integer
        Dim Runnerfrom As Integer
        Dim base As String
        Dim speedText As String
        Dim batterevent As String

        ' Marks on the shared game that this play's advance text has been produced.
        glGame(glData.RTSGame).Advanced = True

        baseevent = ""
        runnerevent = ""
        speedText = ""

        Runnerfrom = 0

        ' Runnerfrom counts occupied bases with no result (runners who stayed). Outbase counts
        ' occupied bases with a result above 4, which means any advance, scoring included.
        For ii = 1 To 3
            If glGame(glData.RTSGame).Bases(ii) > 0 And glGame(glData.RTSGame).ThisPBP.BaseResult(ii) = 0 Then Runnerfrom += 1
            If glGame(glData.RTSGame).Bases(ii) > 0 And glGame(glData.RTSGame).ThisPBP.BaseResult(ii) > 4 Then Outbase += 1
        Next
        base = "000"
        ' runnerscore counts the non-scoring clauses that follow the scoring clause: second moving
        ' to third, first moving to second or third, and either runner holding while someone else
        ' moved. It chooses the joiners below.
        If glGame(glData.RTSGame).ThisPBP.BaseResult(2) = 7 Then runnerscore += 1
        If glGame(glData.RTSGame).ThisPBP.BaseResult(2) = 0 And glGame(glData.RTSGame).Bases(2) > 0 And Outbase > 0 Then
            runnerscore += 1
        End If
        If glGame(glData.RTSGame).ThisPBP.BaseResult(1) > 5 And glGame(glData.RTSGame).ThisPBP.BaseResult(1) < 8 Then runnerscore += 1
        If glGame(glData.RTSGame).ThisPBP.BaseResult(1) = 0 And glGame(glData.RTSGame).Bases(1) > 0 And Outbase > 0 Then
            runnerscore += 1
        End If
        ' The three characters stand for first, second and third; a "1" marks a runner whose code
        ' is 8 (scores).
        If glGame(glData.RTSGame).ThisPBP.BaseResult(3) = 8 Then Mid(base, 3, 1) = "1"
        If glGame(glData.RTSGame).ThisPBP.BaseResult(2) = 8 Then Mid(base, 2, 1) = "1"
        If glGame(glData.RTSGame).ThisPBP.BaseResult(1) = 8 Then Mid(base, 1, 1) = "1"
        Select Case base
            Case "111"
                ' Only the all-three case looks at Result, naming four runs when Result is 10.
                If glGame(glData.RTSGame).ThisPBP.Result = 10 Then
                    runnerevent = "FOUR runs SCORE"
                Else
                    runnerevent = "THREE runs SCORE"
                End If
            Case "011"
                runnerevent = "Runners on second[2] and third[3] SCORE"
            Case "101"
                runnerevent = "Runners on first[1] and third[3] SCORE"
            Case "110"
                runnerevent = "Runners on first[1] and second[2] SCORE"
            Case "001"
                runnerevent = "Runner on third[3] SCORES"
            Case "010"
                runnerevent = "Runner on second[2] SCORES"
            Case "100"
                runnerevent = "Runner on first[1] SCORES"
        End Select

        ' With two trailing clauses, the scoring clause is followed by ", " and the pair is joined
        ' with " and "; with one, a single " and " is enough. Example: "Runner on second SCORES,
        ' runner on first moves to third".
        If runnerevent <> "" Then
            If runnerscore = 2 Then
                baseevent = ", "
            ElseIf runnerscore = 1 Then
                baseevent = " and "
            End If
        End If

        '2nd runner
        Select Case glGame(glData.RTSGame).ThisPBP.BaseResult(2)
            Case 7
                ' The clause starts with a capital only when nothing has been written before it.
                ' Scoring text is prefixed later, so a joiner already placed here always means a
                ' scoring clause will lead.
                If baseevent = "" Then
                    baseevent = "Runner on second moves to third[2]"
                Else
                    baseevent = baseevent + "runner on second moves to third[2]"
                End If
            Case 0
                ' A holding runner is mentioned only when some other runner moved; otherwise the
                ' hold summary below covers it.
                If Outbase > 0 And glGame(glData.RTSGame).Bases(2) > 0 Then
                    If baseevent = "" Then
                        baseevent = "Runner on second holds"
                    Else
                        baseevent = baseevent + "runner on second holds"
                    End If
                End If
        End Select

        ' Placed between the second-base clause and the first-base clause, so it is only right
        ' when both exist, which is what runnerscore = 2 means.
        If runnerscore = 2 Then baseevent = baseevent + " and "

        '1st runner
        Select Case glGame(glData.RTSGame).ThisPBP.BaseResult(1)
            Case 7
                If baseevent = "" Then
                    baseevent = "Runner on first moves to third[1]"
                Else
                    baseevent = baseevent + "runner on first moves to third[1]"
                End If
            Case 6
                If baseevent = "" Then
                    baseevent = "Runner on first moves to second[1]"
                Else
                    baseevent = baseevent + "runner on first moves to second[1]"
                End If
            Case 0
                If Outbase > 0 And glGame(glData.RTSGame).Bases(1) > 0 Then
                    If baseevent = "" Then
                        baseevent = "Runner on first holds"
                    Else
                        baseevent = baseevent + "runner on first holds"
                    End If
                End If
        End Select

        ' The scoring clause is attached last, so the joiners chosen above fall directly after it.
        baseevent = runnerevent + baseevent

        ' Each [n] marker is replaced by that runner's speed note or removed. Example: Speed(1)=14
        ' with Out2(1) set gives " (Speed > 14, 2 outs)"; Speed(1)=-12 alone gives " (Speed <
        ' 12)". A zero speed with no two-out flag leaves no note.
        For ii = 1 To 3

            speedText = ""

            If glGame(glData.RTSGame).pitch.Speed(ii) > 0 Then
                speedText = " (Speed > " & Format(glGame(glData.RTSGame).pitch.Speed(ii), "")
            End If

            If glGame(glData.RTSGame).pitch.Speed(ii) < 0 Then
                speedText = " (Speed < " & Format(-glGame(glData.RTSGame).pitch.Speed(ii), "")
            End If

            If glGame(glData.RTSGame).pitch.Out2(ii) Then
                If speedText = "" Then
                    speedText = " (2 Outs"
                Else
                    speedText = speedText + ", 2 outs"
                End If
            End If

            If speedText <> "" Then
                speedText = speedText & ")"
            End If

            If speedText <> "" Then
                baseevent = Replace(baseevent, "[" & Format(ii, "") & "]", speedText)
            Else
                baseevent = Replace(baseevent, "[" & Format(ii, "") & "]", "")
            End If

        Next

        ' When no occupied base advanced, the whole text is replaced by a hold summary; with no
        ' runners at all the text is left as built.
        If Outbase = 0 Then
            If Runnerfrom > 1 Then
                baseevent = "Runners Hold."
            ElseIf Runnerfrom = 1 Then
                baseevent = "Runner Holds."
            End If
        End If

        batterevent = ""
        ' The batter clause is dropped when Result is 10, 9 or 8 for the batter reaching base 4, 3
        ' or 2 respectively; those result values are paired with those batter outcomes here.
        If glGame(glData.RTSGame).ThisPBP.BaseResult(0) = 8 Then If glGame(glData.RTSGame).ThisPBP.Result <> 10 Then batterevent = "Batter scores."
        If glGame(glData.RTSGame).ThisPBP.BaseResult(0) = 7 Then If glGame(glData.RTSGame).ThisPBP.Result <> 9 Then batterevent = "Batter is safe at third."
        If glGame(glData.RTSGame).ThisPBP.BaseResult(0) = 6 Then If glGame(glData.RTSGame).ThisPBP.Result <> 8 Then batterevent = "Batter is safe at second."

        If batterevent <> "" Then
            If baseevent <> "" Then
                ' The hold summaries end in a period, so it is trimmed before ". " is added, which
                ' prevents a doubled period.
                baseevent = baseevent.TrimEnd("."c) & ". " & batterevent
            Else
                baseevent = batterevent
            End If
        End If

        If baseevent <> "" Then
            AddComm("[X" & baseevent & "T0", "E")
        End If

    End Sub
    ''' <summary>
    ''' Same sentence scheme as Advance_VeryNew, but read from ThrowBaseResult and prefixed "On the
    ''' error: ". The batter (index 0) also counts toward Outbase, and the batter's 6 or 7 counts
    ''' toward runnerscore. A batter who scores (bNet) is folded into the scoring clause as
    ''' "Batter[0] and ...". Sets AdvancedE rather than Advanced.
    ''' </summary>
    Sub Advance_New_Error()
        glGame(glData.RTSGame).AdvancedE = True
        Dim baseevent As String = ""
        Dim runnerevent As String = ""
        Dim runnerscore As Integer
        Dim Outbase As Integer
        Dim Runnerfrom As Integer
        Dim base As String
        Dim bNet As Boolean
        Dim t1 As String

        For ii = 1 To 3
            If glGame(glData.RTSGame).Bases(ii) > 0 And glGame(glData.RTSGame).ThisPBP.ThrowBaseResult(ii) = 0 Then Runnerfrom += 1
            If glGame(glData.RTSGame).Bases(ii) > 0 And glGame(glData.RTSGame).ThisPBP.ThrowBaseResult(ii) > 4 Then Outbase += 1
        Next
        ' The batter's own advance counts, so a play where only the batter moved still skips the
        ' hold summary.
        If glGame(glData.RTSGame).ThisPBP.ThrowBaseResult(0) > 4 Then Outbase += 1
        base = "000"
        If glGame(glData.RTSGame).ThisPBP.ThrowBaseResult(2) = 7 Then runnerscore += 1
        If glGame(glData.RTSGame).ThisPBP.ThrowBaseResult(2) = 0 And glGame(glData.RTSGame).Bases(2) > 0 And Outbase > 0 Then
            runnerscore += 1
        End If
        If glGame(glData.RTSGame).ThisPBP.ThrowBaseResult(1) > 5 And glGame(glData.RTSGame).ThisPBP.ThrowBaseResult(1) < 8 Then runnerscore += 1
        If glGame(glData.RTSGame).ThisPBP.ThrowBaseResult(1) = 0 And glGame(glData.RTSGame).Bases(1) > 0 And Outbase > 0 Then
            runnerscore += 1
        End If
        If glGame(glData.RTSGame).ThisPBP.ThrowBaseResult(0) > 5 And glGame(glData.RTSGame).ThisPBP.ThrowBaseResult(0) < 8 Then runnerscore += 1

        If glGame(glData.RTSGame).ThisPBP.ThrowBaseResult(3) = 8 Then Mid(base, 3, 1) = "1"
        If glGame(glData.RTSGame).ThisPBP.ThrowBaseResult(2) = 8 Then Mid(base, 2, 1) = "1"
        If glGame(glData.RTSGame).ThisPBP.ThrowBaseResult(1) = 8 Then Mid(base, 1, 1) = "1"
        ' bNet is True when the batter's throw result is 8; it switches each scoring phrase to
        ' include the batter.
        bNet = glGame(glData.RTSGame).ThisPBP.ThrowBaseResult(0) = 8
        Select Case base
            Case "111"
                If bNet Then
                    runnerevent = "FOUR runs SCORE"
                Else
                    runnerevent = "THREE runs SCORE"
                End If
            Case "011"
                If bNet Then
                    runnerevent = "Batter[0] and runners on second[2] and third[3] SCORE"
                Else
                    runnerevent = "Runners on second[2] and third[3] SCORE"
                End If
            Case "101"
                If bNet Then
                    runnerevent = "Batter[0] and runners on first[1] and third[3] SCORE"
                Else
                    runnerevent = "Runners on first[1] and third[3] SCORE"
                End If
            Case "110"
                If bNet Then
                    runnerevent = "Batter[0] and runners on first[1] and second[2] SCORE"
                Else
                    runnerevent = "Runners on first[1] and second[2] SCORE"
                End If
            Case "001"
                If bNet Then
                    runnerevent = "Batter[0] and runner on third[3] SCORE"
                Else
                    runnerevent = "Runner on third[3] SCORES"
                End If
            Case "010"
                If bNet Then
                    runnerevent = "Batter[0] and runner on second[2] SCORE"
                Else
                    runnerevent = "Runner on second[2] SCORES"
                End If
            Case "100"
                If bNet Then
                    runnerevent = "Batter[0] and runner on first[1] SCORE"
                Else
                    runnerevent = "Runner on first[1] SCORES"
                End If
        End Select

        If runnerevent <> "" Then
            ' runnerscore can reach 3 here because the batter is counted; any value above 1 opens
            ' with ", ".
            If runnerscore > 1 Then
                baseevent = ", "
            ElseIf runnerscore = 1 Then
                baseevent = " and "
            End If
        End If

        '2nd runner
        Select Case glGame(glData.RTSGame).ThisPBP.ThrowBaseResult(2)
            Case 7
                If baseevent = "" Then
                    baseevent = "Runner on second moves to third[2]"
                Else
                    baseevent = baseevent + "runner on second moves to third[2]"
                End If
            Case 0
                If Outbase > 0 And glGame(glData.RTSGame).Bases(2) > 0 Then
                    If baseevent = "" Then
                        baseevent = "Runner on second holds"
                    Else
                        baseevent = baseevent + "runner on second holds"
                    End If
                End If
        End Select

        ' With three following items, second's clause gets ", " and the first-base clause gets "
        ' and " only when exactly two follow. A count of 3 therefore adds ", " but not " and ".
        If runnerscore = 3 Then baseevent = baseevent + ", "
        If runnerscore = 2 Then baseevent = baseevent + " and "

        '1st runner
        Select Case glGame(glData.RTSGame).ThisPBP.ThrowBaseResult(1)
            Case 7
                If baseevent = "" Then
                    baseevent = "Batter moves to third[1]"
                Else
                    baseevent = baseevent + "batter moves to third[1]"
                End If
            Case 6
                If baseevent = "" Then
                    baseevent = "Batter moves to second[1]"
                Else
                    baseevent = baseevent + "batter moves to second[1]"
                End If
            Case 0
                If Outbase > 0 And glGame(glData.RTSGame).Bases(1) > 0 Then
                    If baseevent = "" Then
                        baseevent = "Batter holds at first"
                    Else
                        baseevent = baseevent + "batter holds at first"
                    End If
                End If
        End Select

        baseevent = "On the error: " & runnerevent + baseevent

        ' Unlike the other builders, slot 0 is included because the batter phrases carry a [0]
        ' marker.
        For ii = 0 To 3

            t1 = ""

            If glGame(glData.RTSGame).pitch.Speed(ii) > 0 Then
                t1 = " (Speed > " & Format(glGame(glData.RTSGame).pitch.Speed(ii), "")
            End If

            If glGame(glData.RTSGame).pitch.Speed(ii) < 0 Then
                t1 = " (Speed < " & Format(-glGame(glData.RTSGame).pitch.Speed(ii), "")
            End If

            If glGame(glData.RTSGame).pitch.Out2(ii) Then
                If t1 = "" Then
                    t1 = " (2 Outs"
                Else
                    t1 = t1 + ", 2 outs"
                End If
            End If

            If t1 <> "" Then
                t1 = t1 & ")"
            End If

            If t1 = "" Then
                baseevent = Replace(baseevent, "[" & Format(ii, "") & "]", "")
            Else
                baseevent = Replace(baseevent, "[" & Format(ii, "") & "]", t1)
            End If

        Next

        ' A period is always appended here. The hold summary below can still replace the whole
        ' text, prefix included.
        baseevent = baseevent + "."

        If Outbase = 0 Then
            If Runnerfrom > 1 Then
                baseevent = "Runners Hold."
            ElseIf Runnerfrom = 1 Then
                baseevent = "Runner Holds."
            End If
        End If

        If baseevent <> "" Then
            AddComm("[X" & baseevent & "T0", "E")
        End If

    End Sub
    ''' <summary>
    ''' Derives the moves from the animation rather than from result codes. Each slot whose
    ''' glAnim.AdvanceTo differs from the stored pitch.OldBaseDisplay is copied into the local
    ''' Bases. A value of 4 is taken as scoring, 2 or 3 as a base reached, and unchanged slots stay
    ''' 0. Text is posted only when ThisPBP.RPR is 0. The stored display is then refreshed, so the
    ''' next call reports only later changes. Example: AdvanceTo(1)=3 against stored 1 gives "Runner
    ''' on first moves to third".
    ''' </summary>
    Sub Advance_ReallyNew()

        Dim baseevent As String
        Dim runnerevent As String
        Dim runnerscore As Integer
        Dim Outbase As Integer
        Dim base As String
        Dim speedText As String
        Dim batterevent As String
        Dim Bases(3) As Integer

        glGame(glData.RTSGame).Advanced = True

        baseevent = ""
        runnerevent = ""
        speedText = ""

        ' Slots that match the stored display stay 0 in the local array, so runners already
        ' described by an earlier call are not repeated.
        For ii = 0 To 3
            If glAnim.AdvanceTo(ii) <> glGame(glData.RTSGame).pitch.OldBaseDisplay(ii) Then
                Bases(ii) = glAnim.AdvanceTo(ii)
            End If
        Next
        ' Any changed runner slot counts in Outbase. Only those that stayed below 4 also count in
        ' runnerscore, because they need their own clause after the scoring one.
        For ii = 1 To 3
            If Bases(ii) > 0 Then
                Outbase += 1
                If Bases(ii) < 4 Then runnerscore += 1
            End If
        Next
        ' The batter counts as moving only when the animation puts him past first.
        If Bases(0) > 1 Then Outbase += 1
        base = "000"
        If Bases(3) = 4 Then Mid(base, 3, 1) = "1"
        If Bases(2) = 4 Then Mid(base, 2, 1) = "1"
        If Bases(1) = 4 Then Mid(base, 1, 1) = "1"
        Select Case base
            Case "111"
                If glGame(glData.RTSGame).ThisPBP.Result = 10 Then
                    runnerevent = "FOUR runs SCORE"
                Else
                    runnerevent = "THREE runs SCORE"
                End If
            Case "011"
                runnerevent = "Runners on second[2] and third[3] SCORE"
            Case "101"
                runnerevent = "Runners on first[1] and third[3] SCORE"
            Case "110"
                runnerevent = "Runners on first[1] and second[2] SCORE"
            Case "001"
                runnerevent = "Runner on third[3] SCORES"
            Case "010"
                runnerevent = "Runner on second[2] SCORES"
            Case "100"
                runnerevent = "Runner on first[1] SCORES"
        End Select

        If runnerevent <> "" Then
            If runnerscore = 2 Then
                baseevent = ", "
            ElseIf runnerscore = 1 Then
                baseevent = " and "
            End If
        End If

        '2nd runner
        Select Case Bases(2)
            Case 3
                If baseevent = "" Then
                    baseevent = "Runner on second moves to third[2]"
                Else
                    baseevent = baseevent + "runner on second moves to third[2]"
                End If
        End Select

        If runnerscore = 2 Then baseevent = baseevent + " and "

        '1st runner
        Select Case Bases(1)
            Case 3
                If baseevent = "" Then
                    baseevent = "Runner on first moves to third[1]"
                Else
                    baseevent = baseevent + "runner on first moves to third[1]"
                End If
            Case 2
                If baseevent = "" Then
                    baseevent = "Runner on first moves to second[1]"
                Else
                    baseevent = baseevent + "runner on first moves to second[1]"
                End If
        End Select

        baseevent = runnerevent + baseevent

        For ii = 1 To 3

            speedText = ""

            If glGame(glData.RTSGame).pitch.Speed(ii) > 0 Then
                speedText = " (Speed > " & Format(glGame(glData.RTSGame).pitch.Speed(ii), "")
            End If

            If glGame(glData.RTSGame).pitch.Speed(ii) < 0 Then
                speedText = " (Speed < " & Format(-glGame(glData.RTSGame).pitch.Speed(ii), "")
            End If

            If glGame(glData.RTSGame).pitch.Out2(ii) Then
                If speedText = "" Then
                    speedText = " (2 Outs"
                Else
                    speedText = speedText + ", 2 outs"
                End If
            End If

            If speedText <> "" Then
                speedText = speedText & ")"
            End If

            If speedText <> "" Then
                baseevent = Replace(baseevent, "[" & Format(ii, "") & "]", speedText)
            Else
                baseevent = Replace(baseevent, "[" & Format(ii, "") & "]", "")
            End If

        Next

        batterevent = ""
        If Bases(0) = 4 Then If glGame(glData.RTSGame).ThisPBP.Result <> 10 Then batterevent = "Batter scores."
        If Bases(0) = 3 Then If glGame(glData.RTSGame).ThisPBP.Result <> 9 Then batterevent = "Batter is safe at third."
        If Bases(0) = 2 Then If glGame(glData.RTSGame).ThisPBP.Result <> 8 Then batterevent = "Batter is safe at second."

        If batterevent <> "" Then
            If baseevent <> "" Then
                ' No period is trimmed here because this builder never produces the hold
                ' summaries.
                baseevent = baseevent & ". " & batterevent
            Else
                baseevent = batterevent
            End If
        End If

        If baseevent <> "" Then
            If glGame(glData.RTSGame).ThisPBP.RPR = 0 Then AddComm("[X" & baseevent & "T0", "E")
        End If

        ' Saves the current animation targets as the baseline for the next comparison; this must
        ' run after the text is built or every change would look unchanged.
        For ii = 0 To 3
            glGame(glData.RTSGame).pitch.OldBaseDisplay(ii) = glAnim.AdvanceTo(ii)
        Next

    End Sub
    ''' <summary>
    ''' Applies ThrowBaseResult codes for the runners on third, second and first. Codes 1 to 4 just
    ''' empty the base, with none of RunnerOut's steal or missed-out bookkeeping, and 5 to 8 move
    ''' the runner to code minus 4. Walking from third down means a base is vacated before the
    ''' runner behind moves into it; going upward would overwrite the lead runner. The batter slot
    ''' is not handled here.
    ''' </summary>
    Sub ErrorAdvanceRunners()

        Dim sMove As Integer

        For ii = 3 To 1 Step -1

            sMove = glGame(glData.RTSGame).ThisPBP.ThrowBaseResult(ii)

            If sMove >= 1 And sMove <= 4 Then ClearBase(ii)
            If sMove >= 5 And sMove <= 8 Then ErrorRunnerAdvance(ii, (glGame(glData.RTSGame).ThisPBP.ThrowBaseResult(ii) - 4))

        Next

        ' Applied after all moves, since it inspects the final BasesEarned pattern.
        ForceErrorRunnerAdvance()

    End Sub
    ''' <summary>
    ''' Empties one base slot and every per-base field that travels with a runner. Movers copy what
    ''' they need to the new base before calling this, so calling it first would lose the runner's
    ''' data.
    ''' </summary>
    Sub ClearBase(ByVal sBase As Integer)
        glGame(glData.RTSGame).Bases(sBase) = 0
        glGame(glData.RTSGame).BasesPitcher(sBase) = 0
        glGame(glData.RTSGame).BasesEarned(sBase) = 0
        glGame(glData.RTSGame).Steal.StealCode(sBase) = ""
        glGame(glData.RTSGame).Steal.BlockSteal(sBase) = False
        glGame(glData.RTSGame).Steal.PH(sBase) = False
    End Sub
    ''' <summary>
    ''' Returns True only when inn_2020 is above NoInns-1 and Bat is 1. It counts the runner on
    ''' third, plus the runner on second when sAdvance2 is set, as scoring and asks whether the
    ''' batting side then leads. Example: down 3-4 with runners on second and third gives 5-4 (True)
    ''' with sAdvance2, but 4-4 (False) without, because a tie does not count.
    ''' </summary>
    Function fSingleWins(Optional ByVal sAdvance2 As Boolean = False) As Boolean

        fSingleWins = False
        If Not glGA(glData.RTSGame).inn_2020 > glGA(glData.RTSGame).NoInns - 1 Then Exit Function
        If Not glGame(glData.RTSGame).Bat = 1 Then Exit Function

        ' The opposing team is the other index of the two-team pair, hence 1 minus Bat.
        Dim sScoreOF = glGA(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).Score
        Dim sScore = glGA(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).Score

        If glGame(glData.RTSGame).Bases(3) > 0 Then sScore += 1
        If sAdvance2 And glGame(glData.RTSGame).Bases(2) > 0 Then sScore += 1

        If sScore > sScoreOF Then fSingleWins = True

    End Function
    ''' <summary>
    ''' Same test as fSingleWins, counting the runners on third and second as scoring.
    ''' </summary>
    Function fDoubleWins() As Boolean
        'Live in Inning, Home Bat, So far in lead
        'Runs in for Base Hit

        fDoubleWins = False
        If Not glGA(glData.RTSGame).inn_2020 > glGA(glData.RTSGame).NoInns - 1 Then Exit Function
        If Not glGame(glData.RTSGame).Bat = 1 Then Exit Function

        Dim sScoreOF = glGA(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).Score
        Dim sScore = glGA(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).Score

        If glGame(glData.RTSGame).Bases(3) > 0 Then sScore += 1
        If glGame(glData.RTSGame).Bases(2) > 0 Then sScore += 1

        If sScore > sScoreOF Then fDoubleWins = True

    End Function
    ''' <summary>
    ''' Same test, counting all three runners as scoring.
    ''' </summary>
    Function fTripleWins() As Boolean

        fTripleWins = False
        If Not glGA(glData.RTSGame).inn_2020 > glGA(glData.RTSGame).NoInns - 1 Then Exit Function
        If Not glGame(glData.RTSGame).Bat = 1 Then Exit Function

        Dim sScoreOF = glGA(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).Score
        Dim sScore = glGA(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).Score

        If glGame(glData.RTSGame).Bases(3) > 0 Then sScore += 1
        If glGame(glData.RTSGame).Bases(2) > 0 Then sScore += 1
        If glGame(glData.RTSGame).Bases(1) > 0 Then sScore += 1

        If sScore > sScoreOF Then fTripleWins = True

    End Function
    ''' <summary>
    ''' Shows the throw-error page; sPitcher selects the pitcher's variant.
    ''' </summary>
    Sub ErrorThrow(Optional ByVal sPitcher As Boolean = False)
        If sPitcher = True Then
            ShowChartBook("General", "ErrorThrowP", False, False)
        Else
            ShowChartBook("General", "ErrorThrow", False, False)
        End If
    End Sub
    ''' <summary>
    ''' Snapshots the current runners into ThrowBase and zeroes every ThrowBaseResult slot. This
    ''' stops a previous play's codes from reaching ErrorAdvanceRunners or Advance_New_Error, and
    ''' from switching off steal credit in RunnerAdvance, which treats any nonzero throw result as
    ''' cancelling a steal.
    ''' </summary>
    Sub SetUpThrowError()
        glGame(glData.RTSGame).ThisPBP.ThrowBase(1) = glGame(glData.RTSGame).Bases(1)
        glGame(glData.RTSGame).ThisPBP.ThrowBase(2) = glGame(glData.RTSGame).Bases(2)
        glGame(glData.RTSGame).ThisPBP.ThrowBase(3) = glGame(glData.RTSGame).Bases(3)
        glGame(glData.RTSGame).ThisPBP.ThrowBaseResult(0) = 0
        glGame(glData.RTSGame).ThisPBP.ThrowBaseResult(1) = 0
        glGame(glData.RTSGame).ThisPBP.ThrowBaseResult(2) = 0
        glGame(glData.RTSGame).ThisPBP.ThrowBaseResult(3) = 0
    End Sub
    ''' <summary>
    ''' A simpler RunnerAdvance for throw errors. It copies the runner and the earned value
    ''' unchanged, with no steal credit, sacrifice flag or earned-run increment. Reaching base 4
    ''' goes through ScoreRun. Moving out of slot 0 marks that a runner reached base this inning.
    ''' </summary>
    Sub ErrorRunnerAdvance(ByVal sFrom As Integer, ByVal sTo As Integer)
        If sFrom = 0 Then
            glGame(glData.RTSGame).BaseRunnerThisInnings = True
        End If
        Select Case sTo
            Case 4
                ScoreRun(sFrom)
            Case Else

                glGame(glData.RTSGame).Bases(sTo) = glGame(glData.RTSGame).Bases(sFrom)
                glGame(glData.RTSGame).BasesPitcher(sTo) = glGame(glData.RTSGame).BasesPitcher(sFrom)
                glGame(glData.RTSGame).Steal.StealCode(sTo) = glGame(glData.RTSGame).Steal.StealCode(sFrom)
                glGame(glData.RTSGame).Steal.BlockSteal(sTo) = False
                glGame(glData.RTSGame).Steal.PH(sTo) = False
                glGame(glData.RTSGame).BasesEarned(sTo) = glGame(glData.RTSGame).BasesEarned(sFrom)
                ' Cleared only after the copy, since ClearBase zeroes the fields being copied.
                ClearBase(sFrom)

        End Select

    End Sub
    ''' <summary>
    ''' Charges one run for the runner on sBase (0 is the batter). It first updates that runner's
    ''' BasesEarned by the earned-run rules and decides whether the run is earned and which pitcher
    ''' owns it. Then it records earned runs or queues the runner in the ERBase strings, credits
    ''' runs, RBI and the team score, and updates win, loss and save flags. The runner's identity is
    ''' read before ClearBase empties the base.
    ''' </summary>
    Sub ScoreRun(ByVal sBase As Integer)
        Dim ER As Integer
        Dim Def As Integer
        Dim PitcherUp As Integer
        Dim Runner As Integer
        Dim BatterUp As Integer
        Dim PitcherH As Integer
        Dim ERBase As Boolean
        Dim tERBase1 As Integer
        Dim thistempER As Integer
        Dim ERbump As Integer
        Dim RBI As Boolean

        Def = 1 - glGame(glData.RTSGame).Bat

        ' For Result 1, 4, 5 or 12 without an error, and SFRule 1 or 2, the sF flag is raised
        ' (unless NoSF) and BFPBatter cleared. RunnerAdvance does this only for SFRule 2, so under
        ' rule 1 it happens only when a run actually scores.
        If glGame(glData.RTSGame).ThisPBP.Result = 1 Or glGame(glData.RTSGame).ThisPBP.Result = 4 _
        Or glGame(glData.RTSGame).ThisPBP.Result = 5 Or glGame(glData.RTSGame).ThisPBP.Result = 12 Then
            If (Not glGame(glData.RTSGame).pitch.err) And (glSeasonOptions.SFRule = 1 Or glSeasonOptions.SFRule = 2) Then
                If Not glGame(glData.RTSGame).pitch.NoSF Then glGame(glData.RTSGame).ThisPBP.sF = True
                glGame(glData.RTSGame).ThisPBP.BFPBatter = False
            End If
        End If


        ' ER becomes the longest advance on the play, with each code minus (4 + start base) being
        ' the bases gained. Example: batter code 6 gives 2 and the runner on first with code 8
        ' gives 3, so ER is 3.
        ER = False
        For iii = 0 To 3
            If glGame(glData.RTSGame).ThisPBP.BaseResult(iii) > 4 Then
                ERbump = glGame(glData.RTSGame).ThisPBP.BaseResult(iii) - (4 + iii)
                If ERbump > 0 Then
                    If ERbump > ER Then ER = ERbump
                End If
            End If
        Next

        ' The earned-value update runs when NoCol4E is set for a runner from third, or when there
        ' is no error and Result is not 15, 33, 34 or 35.
        If (glGame(glData.RTSGame).pitch.NoCol4E And sBase = 3) Or (Not glGame(glData.RTSGame).pitch.err And glGame(glData.RTSGame).ThisPBP.Result <> 15 And glGame(glData.RTSGame).ThisPBP.Result <> 33 And glGame(glData.RTSGame).ThisPBP.Result <> 34 And glGame(glData.RTSGame).ThisPBP.Result <> 35) Then
            ' The increment starts at the bases this runner travels to score and is raised to the
            ' play's longest advance. Example: from second it starts at 2, and ER 3 lifts it to 3.
            Dim ERRun As Integer = 4 - sBase
            If ER > ERRun Then ERRun = ER

            Select Case glGame(glData.RTSGame).ThisPBP.Result
                Case 1
                    ' For Result 1, a runner whose earned value is below his base number,
                    ' negatives included, gains nothing.
                    If glGame(glData.RTSGame).BasesEarned(sBase) < sBase Then ERRun = 0
                Case 8, 9, 10
                    ' Results 8, 9 and 10 set a floor of 2, 3 and 4 on the increment.
                    If (glGame(glData.RTSGame).ThisPBP.Result - 6) > ERRun Then ERRun = glGame(glData.RTSGame).ThisPBP.Result - 6
            End Select

            ' The special case applies only to a runner from a real base whose non-negative earned
            ' value lags his base number, and only on Result 7 or 8.
            Dim ERRunCheck As Boolean = (glGame(glData.RTSGame).BasesEarned(sBase) <> sBase)
            If glGame(glData.RTSGame).BasesEarned(sBase) < 0 Then ERRunCheck = False
            If sBase = 0 Then ERRunCheck = False
            If ERRunCheck Then
                Select Case glGame(glData.RTSGame).ThisPBP.Result
                    Case 7, 8
                    Case Else
                        ERRunCheck = False
                End Select
            End If

            If ERRunCheck Then
                Select Case glGame(glData.RTSGame).ThisPBP.Result
                    Case 7
                        ' Result 7 fixes the increment at 1 and Result 8 at 2, whatever the play's
                        ' longest advance was.
                        If ERRun <> 1 Then ERRun = 1
                    Case 8
                        If ERRun <> 2 Then ERRun = 2
                End Select
                tERBase1 = Math.Abs(glGame(glData.RTSGame).BasesEarned(sBase))
                ' If another base already holds the earned value this runner would reach, the
                ' increment drops by one so two runners do not share a value. Example:
                ' BasesEarned(2)=1 with Result 7 targets 2; if BasesEarned(1) is 2, the increment
                ' becomes 0.
                thistempER = tERBase1 + ERRun
                For ii = 1 To 3
                    If ii <> sBase Then
                        If glGame(glData.RTSGame).BasesEarned(ii) = thistempER Then
                            ERRun -= 1
                            Exit For
                        End If
                    End If
                Next
                thistempER = tERBase1 + ERRun
                ' Each queued ERBase digit equal to the recomputed target takes off one more.
                For ii = 1 To Len(glGame(glData.RTSGame).ERBase)
                    If Val(Mid(glGame(glData.RTSGame).ERBase, ii, 1)) = thistempER Then
                        ERRun -= 1
                    End If
                Next
            End If

            Dim bUnEarned As Boolean = False
            ' For Results 3, 13, 14 and 15 the increment is kept only for the batter or the runner
            ' from first, a runner from second when first's value is positive, or a runner from
            ' third when both first's and second's are; otherwise it is zeroed.
            Select Case glGame(glData.RTSGame).ThisPBP.Result
                Case 3, 13, 14, 15
                    Select Case sBase
                        Case 0, 1
                            bUnEarned = True
                        Case 2
                            If glGame(glData.RTSGame).BasesEarned(1) > 0 Then bUnEarned = True
                        Case 3
                            If glGame(glData.RTSGame).BasesEarned(1) > 0 And glGame(glData.RTSGame).BasesEarned(2) > 0 Then bUnEarned = True
                    End Select
                    If Not bUnEarned Then ERRun = 0
            End Select
            If ERRun < 0 Then ERRun = 0
            ' The sign is kept and only the size grows. Example: -2 with an increment of 2 becomes
            ' -4, and a negative value never reaches the earned test below.
            If glGame(glData.RTSGame).BasesEarned(sBase) > 0 Then
                glGame(glData.RTSGame).BasesEarned(sBase) = glGame(glData.RTSGame).BasesEarned(sBase) + ERRun
            Else
                glGame(glData.RTSGame).BasesEarned(sBase) = glGame(glData.RTSGame).BasesEarned(sBase) - ERRun
            End If
        End If

        PitcherUp = glGame(glData.RTSGame).Team(Def).PitcherUp
        ' A ForcedB of -1 is changed to -99 once a run scores against this pitcher.
        If glGA(glData.RTSGame).Team(Def).PitchStats(PitcherUp).ForcedB = -1 Then
            glGA(glData.RTSGame).Team(Def).PitchStats(PitcherUp).ForcedB = -99
        End If

        If glGA(glData.RTSGame).Team(Def).PitchStats(PitcherUp).MoundTroubleString <> "" Then
            glGA(glData.RTSGame).Team(Def).PitchStats(PitcherUp).MoundTrouble = True
        End If

        ' Counts runs allowed while the pitcher is flagged Tired.
        If glGA(glData.RTSGame).Team(Def).PitchStats(PitcherUp).Tired Then glGA(glData.RTSGame).Team(Def).PitchStats(PitcherUp).RunOnB += 1

        ERBase = False

        ' The run is earned only when the runner's value has grown to 4 or more; negative values
        ' never qualify.
        If glGame(glData.RTSGame).BasesEarned(sBase) >= 4 Then ERBase = True

        If sBase > 0 Then
            ' InheritedRunners(0,2) holds the total still owed to earlier pitchers. The first of
            ' slots 1 to 5 with a count takes this run: its pitcher replaces PitcherUp and both
            ' counts drop by one.
            If glGame(glData.RTSGame).Team(Def).InheritedRunners(0, 2) > 0 Then
                For Runner = 1 To 5
                    If glGame(glData.RTSGame).Team(Def).InheritedRunners(Runner, 2) > 0 Then
                        PitcherUp = glGame(glData.RTSGame).Team(Def).InheritedRunners(Runner, 1)
                        glGame(glData.RTSGame).Team(Def).InheritedRunners(Runner, 2) -= 1
                        glGame(glData.RTSGame).Team(Def).InheritedRunners(0, 2) -= 1
                        ' When outs plus MissedOutTot already exceed 2 without OUT3, a nonzero
                        ' MissedOutTot makes the inherited run unearned.
                        If (glGame(glData.RTSGame).Outs + glGame(glData.RTSGame).MissedOutTot) > 2 And Not glGame(glData.RTSGame).pitch.OUT3 Then
                            If glGame(glData.RTSGame).MissedOutTot Then
                                ERBase = False
                            End If
                        End If
                        Exit For
                    End If
                Next

            End If

        End If

        If ERBase Then
            glGA(glData.RTSGame).Team(Def).PitchStats(PitcherUp).eR(glGame(glData.RTSGame).ThisPBP.BatH) += 1
            glGA(glData.RTSGame).Team(Def).PitchStats(PitcherUp).eR(0) += 1
            ' Team earned runs in PitchStats(0) skip innings flagged InnUnEarned, while the
            ' pitcher's own count does not.
            If Not glGame(glData.RTSGame).InnUnEarned Then
                glGA(glData.RTSGame).Team(Def).PitchStats(0).eR(glGame(glData.RTSGame).ThisPBP.BatH) += 1
                glGA(glData.RTSGame).Team(Def).PitchStats(0).eR(0) += 1
            End If
        Else
            ' A scored runner who has not yet earned 4 is queued in three parallel strings: a
            ' two-digit runner number, one digit of earned value, and a two-digit pitcher number.
            ' ERAdvance reads pitcher pair ii for ERBase digit ii. Example: runner 7, value 2,
            ' pitcher 3 append "07", "2" and "03".
            If glGame(glData.RTSGame).BasesEarned(sBase) > 0 Then
                glGame(glData.RTSGame).ERBaseRunner = glGame(glData.RTSGame).ERBaseRunner + Right("00" & Format(glGame(glData.RTSGame).Bases(sBase), ""), 2)
                glGame(glData.RTSGame).ERBase = glGame(glData.RTSGame).ERBase & Format(glGame(glData.RTSGame).BasesEarned(sBase), "")
                glGame(glData.RTSGame).ERPitcher = glGame(glData.RTSGame).ERPitcher + Right("00" & Format(PitcherUp, ""), 2)
            End If
        End If

        ' Runs always go to PitcherUp, which may be the inherited runner's pitcher chosen above,
        ' and to the team total slot 0.
        glGame(glData.RTSGame).Radio_Stats(1) += 1
        glGA(glData.RTSGame).Team(Def).PitchStats(PitcherUp).Track_18 += 1
        glGA(glData.RTSGame).Team(Def).PitchStats(PitcherUp).r(glGame(glData.RTSGame).ThisPBP.BatH) += 1
        glGA(glData.RTSGame).Team(Def).PitchStats(PitcherUp).r(0) += 1
        glGA(glData.RTSGame).Team(Def).PitchStats(0).r(glGame(glData.RTSGame).ThisPBP.BatH) += 1
        glGA(glData.RTSGame).Team(Def).PitchStats(0).r(0) += 1

        ' Def is reused from here to mean the batting team.
        Def = glGame(glData.RTSGame).Bat
        BatterUp = glGame(glData.RTSGame).Team(Def).Lineup(glGame(glData.RTSGame).Team(Def).BatterUp)

        RBI = True
        PitcherH = PitcherUp
        ' RBI is withheld for Results 11, 15, 16, 19, 34 and 35, and for 23 and 33 unless the
        ' runner came from third. NoCol4E restores it for the runner from third. Scoring by a
        ' throw-result code of 8, more than one out without sF, or a steal then withholds it
        ' again.
        Select Case glGame(glData.RTSGame).ThisPBP.Result
            Case 11, 15, 16, 19, 34, 35
                RBI = False
            Case 23, 33
                If sBase < 3 Then RBI = False
        End Select
        If sBase = 3 And glGame(glData.RTSGame).pitch.NoCol4E Then RBI = True
        If glGame(glData.RTSGame).ThisPBP.ThrowBaseResult(sBase) = 8 Then RBI = False
        If glGame(glData.RTSGame).ThisPBP.NOOuts > 1 And Not glGame(glData.RTSGame).ThisPBP.sF Then RBI = False
        If glGame(glData.RTSGame).ThisPBP.Steal Then RBI = False

        If RBI Then
            glGA(glData.RTSGame).Team(Def).BatStats(BatterUp).RBI(glGame(glData.RTSGame).ThisPBP.PitchH) += 1
            glGA(glData.RTSGame).Team(Def).BatStats(BatterUp).RBI(0) += 1
            glGA(glData.RTSGame).Team(Def).BatStats(0).RBI(glGame(glData.RTSGame).ThisPBP.PitchH) += 1
            glGA(glData.RTSGame).Team(Def).BatStats(0).RBI(0) += 1
            glGame(glData.RTSGame).ThisPBP.RBI += 1
        End If

        ' Read before ClearBase at the end; afterwards the base holds 0.
        If sBase = 0 Then
            Runner = BatterUp
        Else
            Runner = glGame(glData.RTSGame).Bases(sBase)
        End If
        glGA(glData.RTSGame).Team(Def).BatStats(Runner).Runs(glGame(glData.RTSGame).ThisPBP.PitchH) += 1
        glGA(glData.RTSGame).Team(Def).BatStats(Runner).Runs(0) += 1
        glGA(glData.RTSGame).Team(Def).BatStats(0).Runs(glGame(glData.RTSGame).ThisPBP.PitchH) += 1
        glGA(glData.RTSGame).Team(Def).BatStats(0).Runs(0) += 1
        ' Marks that the batting team has had a runner this inning when this is its first run.
        If glGA(glData.RTSGame).Team(Def).Score = 0 Then
            glGame(glData.RTSGame).BaseRunnerThisInnings = True
        End If
        glGA(glData.RTSGame).Team(Def).Score += 1
        glGA(glData.RTSGame).Team(Def).InnScore(glGA(glData.RTSGame).inn_2020) += 1

        ClearBase(sBase)

        ' A run that puts the batting side exactly one ahead marks the charged pitcher, possibly
        ' an inherited one, with the loss. PitcherUp is then switched to the batting team's
        ' current pitcher for the win. Example: 3-3 becoming 4-3.
        If glGA(glData.RTSGame).Team(Def).Score = glGA(glData.RTSGame).Team(1 - Def).Score + 1 Then
            glGA(glData.RTSGame).Team(1 - Def).PitchStats(PitcherUp).Lose = 1
            PitcherUp = glGame(glData.RTSGame).Team(Def).PitcherUp
            glGA(glData.RTSGame).Team(Def).PitchStats(PitcherUp).win = 1
        End If
        ' A tying run removes the fielding team's current pitcher's save flags when SaveRules is
        ' above 1, and sets a positive Track_SaveSit to -1.
        If glGA(glData.RTSGame).Team(Def).Score = glGA(glData.RTSGame).Team(1 - Def).Score Then
            If glSeasonOptions.SaveRules > 1 Then
                glGA(glData.RTSGame).Team(1 - Def).PitchStats(glGame(glData.RTSGame).Team(1 - Def).PitcherUp).Save3 = False
                glGA(glData.RTSGame).Team(1 - Def).PitchStats(glGame(glData.RTSGame).Team(1 - Def).PitcherUp).SaveTR = False
            End If
            If glGA(glData.RTSGame).Team(1 - Def).PitchStats(glGame(glData.RTSGame).Team(1 - Def).PitcherUp).Track_SaveSit > 0 Then glGA(glData.RTSGame).Team(1 - Def).PitchStats(glGame(glData.RTSGame).Team(1 - Def).PitcherUp).Track_SaveSit = -1
        End If

    End Sub
    ''' <summary>
    ''' Fills each occupied base whose result is still 0 so that runners gain sBases. Third is
    ''' always set to score, second to 6+sBases and first to 5+sBases, with both capped at 8.
    ''' Example: sBases 1 sends second to third (7) and first to second (6); sBases 2 scores second
    ''' and sends first to third. Results already set are left alone. Reads ThisPBP.Base, not the
    ''' live Bases.
    ''' </summary>
    Sub AdvanceRunnersChartBook(ByVal sBases As Integer)

        If glGame(glData.RTSGame).ThisPBP.Base(3) > 0 Then
            If glGame(glData.RTSGame).ThisPBP.BaseResult(3) = 0 Then glGame(glData.RTSGame).ThisPBP.BaseResult(3) = 8
        End If

        If glGame(glData.RTSGame).ThisPBP.Base(2) > 0 Then
            If glGame(glData.RTSGame).ThisPBP.BaseResult(2) = 0 Then glGame(glData.RTSGame).ThisPBP.BaseResult(2) = 6 + sBases
        End If

        If glGame(glData.RTSGame).ThisPBP.Base(1) > 0 Then
            If glGame(glData.RTSGame).ThisPBP.BaseResult(1) = 0 Then glGame(glData.RTSGame).ThisPBP.BaseResult(1) = 5 + sBases
        End If

        If glGame(glData.RTSGame).ThisPBP.BaseResult(2) > 8 Then glGame(glData.RTSGame).ThisPBP.BaseResult(2) = 8
        If glGame(glData.RTSGame).ThisPBP.BaseResult(1) > 8 Then glGame(glData.RTSGame).ThisPBP.BaseResult(1) = 8

    End Sub

    ''' <summary>
    ''' Marks bases from two sources: each ERBase digit below 4, and each of BasesEarned(1..3) whose
    ''' size is 1 to 3. It returns True when base 1 and base 2 are both marked. Example: ERBase "12"
    ''' with empty bases gives True.
    ''' </summary>
    Function fERBasesLoaded()

        Dim Bases(3) As Boolean
        Dim erBaseNo As Integer

        For ii = 1 To Len(glGame(glData.RTSGame).ERBase)
            erBaseNo = CInt(Math.Abs(Val(Mid(glGame(glData.RTSGame).ERBase, ii, 1))))
            If erBaseNo < 4 Then
                Bases(erBaseNo) = True
            End If
        Next ii

        For ii = 1 To 3
            If (Math.Abs(glGame(glData.RTSGame).BasesEarned(ii)) < 4 And Math.Abs(glGame(glData.RTSGame).BasesEarned(ii)) > 0) Then Bases(Math.Abs(glGame(glData.RTSGame).BasesEarned(ii))) = True
        Next
        Return Bases(1) And Bases(2)

    End Function
    ''' <summary>
    ''' Applies ThisPBP.BaseResult for the whole play. It first advances the queued ERBase runners
    ''' by the play's longest advance, then handles third, second, first and the batter in that
    ''' order, then adjusts forced earned values and the bunt-advance flag. bNoAdvance reaches
    ''' RunnerAdvance only for the runner from second, who is then copied rather than moved.
    ''' </summary>
    Sub AdvanceRunners(Optional bNoAdvance As Boolean = False)

        Dim ii As Integer
        Dim sMove As Integer
        Dim ER As Integer
        Dim thistempER As Integer

        'Find out if an earned or unearned runner
        If glGame(glData.RTSGame).ERBase <> "" Then
            ' ERS decides whether queued runners advance. Results 3, 13 to 16, 19 and 23 need
            ' first and second occupied or fERBasesLoaded, Result 17 never advances them, and
            ' every other result does.
            Dim ERS As Boolean = False
            Select Case glGame(glData.RTSGame).ThisPBP.Result
                Case 3, 13, 14, 15, 16, 19, 23
                    If glGame(glData.RTSGame).ThisPBP.Base(1) > 0 Then
                        If glGame(glData.RTSGame).ThisPBP.Base(2) > 0 Then
                            ERS = True
                            If glGame(glData.RTSGame).ThisPBP.Base(3) > 0 Then
                                ERS = True
                            End If
                        End If
                    End If
                    If fERBasesLoaded() Then ERS = True
                Case 17
                    ERS = False
                Case Else
                    ERS = True
            End Select

            ' ER is the longest advance on the play, measured as in ScoreRun; it stays 0 when ERS
            ' is False, so no queued runner moves.
            If ERS Then
                For ii = 0 To 3
                    If glGame(glData.RTSGame).ThisPBP.BaseResult(ii) > 4 Then
                        thistempER = glGame(glData.RTSGame).ThisPBP.BaseResult(ii) - (4 + ii)
                        If thistempER > 0 Then If thistempER > ER Then ER = thistempER
                    End If
                Next ii
            End If
            ' ERAdvance runs before any base is moved. ScoreRun, reached during the moves, appends
            ' new ERBase digits, and doing it first keeps those new digits from being advanced by
            ' the same play.
            If glGame(glData.RTSGame).pitch.NoCol4E And ER = 3 Then
                ERAdvance(ER)
            Else
                If Not glGame(glData.RTSGame).pitch.err And glGame(glData.RTSGame).ThisPBP.Result <> 15 And ER > 0 And glGame(glData.RTSGame).ThisPBP.Result <> 33 And glGame(glData.RTSGame).ThisPBP.Result <> 34 And glGame(glData.RTSGame).ThisPBP.Result <> 35 Then ERAdvance(ER)
            End If
        End If

        ' Now for each base move the results
        For ii = 3 To 0 Step -1

            sMove = glGame(glData.RTSGame).ThisPBP.BaseResult(ii)

            If sMove >= 1 And sMove <= 4 Then
                ' A batter out code needs nothing here.
                If ii = 0 Then
                Else
                    RunnerOut(ii)
                End If
            End If

            If sMove >= 5 And sMove <= 8 Then
                If ii = 0 Then
                    BatterAdvance(glGame(glData.RTSGame).ThisPBP.BaseResult(ii) - 4)
                Else
                    ' A nonzero HoldRunners leaves every runner in place; the batter still
                    ' advances.
                    If glGame(glData.RTSGame).HoldRunners = 0 Then
                        RunnerAdvance(ii, (glGame(glData.RTSGame).ThisPBP.BaseResult(ii) - 4), bNoAdvance And ii = 2)
                        glGame(glData.RTSGame).ThisPBP.BuntRunnerAdvance = True
                    End If
                End If
            End If

        Next

        ' Runs after all moves, since it reads the final earned values.
        ForceErrorRunnerAdvance()

        ' The bunt-advance flag survives only when Result is not 7, the batter had a result, and
        ' no runner was put out.
        If glGame(glData.RTSGame).ThisPBP.BuntRunnerAdvance Then
            If glGame(glData.RTSGame).ThisPBP.Result = 7 Then glGame(glData.RTSGame).ThisPBP.BuntRunnerAdvance = False
            If glGame(glData.RTSGame).ThisPBP.BaseResult(0) = 0 Then glGame(glData.RTSGame).ThisPBP.BuntRunnerAdvance = False
            For ii = 1 To 3
                If glGame(glData.RTSGame).ThisPBP.BaseResult(ii) > 0 And glGame(glData.RTSGame).ThisPBP.BaseResult(ii) < 5 Then glGame(glData.RTSGame).ThisPBP.BuntRunnerAdvance = False
            Next ii
        End If

    End Sub
    ''' <summary>
    ''' Adjusts earned values after a force, keeping the sign. If first and second both have size 1,
    ''' second's becomes size 2 (-1 to -2). Then, if third's size is 1 or 2 while second is exactly
    ''' 2 and first exactly 1, third becomes ±3. The first step can create the second step's
    ''' condition. Example: 1, 1, 1 on first to third becomes 1, 2, 3.
    ''' </summary>
    Sub ForceErrorRunnerAdvance()
        With glGame(glData.RTSGame)
            If Math.Abs(.BasesEarned(2)) = 1 And Math.Abs(.BasesEarned(1)) = 1 Then
                If .BasesEarned(2) < 0 Then
                    .BasesEarned(2) -= 1
                Else
                    .BasesEarned(2) += 1
                End If
            End If
            If (Math.Abs(.BasesEarned(3)) = 1 Or Math.Abs(.BasesEarned(3)) = 2) And .BasesEarned(2) = 2 And .BasesEarned(1) = 1 Then
                If .BasesEarned(3) < 0 Then
                    .BasesEarned(3) = -3
                Else
                    .BasesEarned(3) = 3
                End If
            End If
        End With
    End Sub
    ''' <summary>
    ''' Removes a put-out runner. On a steal, or on Result 2, it credits AddSteal, passing False as
    ''' the second argument only for the runner on first with code 3 during a steal. A negative
    ''' earned value gives back one MissedOut and one MissedOutTot, except on Result 18 or on Result
    ''' 6 with one out. fGetMissedOutAdj computes the same adjustment without side effects.
    ''' </summary>
    Sub RunnerOut(ByVal sBase As Integer)
        If glGame(glData.RTSGame).ThisPBP.Steal Then
            Dim secureBase = True
            If sBase = 1 And glGame(glData.RTSGame).ThisPBP.BaseResult(1) = 3 Then
                secureBase = False
            End If
            AddSteal(sBase, secureBase)
        Else
            If glGame(glData.RTSGame).ThisPBP.Result = 2 Then
                AddSteal(sBase, True)
            End If
        End If
        ' When the batter's code is 5 and this runner's value is negative, BatterER is set so
        ' BatterAdvance gives the batter a negative value too; the descending loop in
        ' AdvanceRunners makes this happen first.
        If sBase > 0 And glGame(glData.RTSGame).ThisPBP.BaseResult(0) = 5 Then
            If glGame(glData.RTSGame).BasesEarned(sBase) < 0 Then glGame(glData.RTSGame).BatterER = True
        End If

        If sBase > 0 Then
            If glGame(glData.RTSGame).BasesEarned(sBase) < 0 Then
                If (glGame(glData.RTSGame).ThisPBP.Result <> 18 And Not (glGame(glData.RTSGame).ThisPBP.Result = 6 And glGame(glData.RTSGame).ThisPBP.NOOuts = 1)) Then
                    glGame(glData.RTSGame).MissedOut -= 1
                    glGame(glData.RTSGame).MissedOutTot -= 1
                End If
            End If
        End If

        ClearBase(sBase)
    End Sub
    ''' <summary>
    ''' Returns the total MissedOut change RunnerOut would make for this play's put-out runners,
    ''' using the same rules. Example: two runners with negative values both out on Result 4 gives
    ''' -2.
    ''' </summary>
    Function fGetMissedOutAdj() As Integer

        fGetMissedOutAdj = 0
        For ii = 3 To 1 Step -1
            Select Case glGame(glData.RTSGame).ThisPBP.BaseResult(ii)
                Case 1 To 4
                    If glGame(glData.RTSGame).BasesEarned(ii) < 0 Then
                        If (glGame(glData.RTSGame).ThisPBP.Result <> 18 And Not (glGame(glData.RTSGame).ThisPBP.Result = 6 And glGame(glData.RTSGame).ThisPBP.NOOuts = 1)) Then fGetMissedOutAdj -= 1
                    End If
            End Select
        Next

    End Function
    ''' <summary>
    ''' Moves every queued ERBase digit up by sNo and charges an earned run to the fielding team
    ''' when a digit passes 3. The pitcher charged comes from the matching two-character ERPitcher
    ''' pair. Digits of 4 or more are skipped, so each queued runner is charged once. Example: "2"
    ''' with sNo 2 becomes "4" and charges one earned run. Nothing advances once Outs plus MissedOut
    ''' reach 3.
    ''' </summary>
    Sub ERAdvance(ByVal sNo As Integer)

        Dim bat As Integer
        Dim Base As Integer
        Dim PitchH As Integer

        bat = 1 - glGame(glData.RTSGame).Bat

        For ii = 1 To Len(glGame(glData.RTSGame).ERBase)
            Base = Val(Mid(glGame(glData.RTSGame).ERBase, ii, 1))
            ' With NoCol4E set, only the third queued digit is processed; the test is on its
            ' position in the string, not on a base number.
            If Not (glGame(glData.RTSGame).pitch.NoCol4E And Not ii = 3) Then
                If glGame(glData.RTSGame).Outs + glGame(glData.RTSGame).MissedOut < 3 Then
                    If Base < 4 Then
                        Select Case glGame(glData.RTSGame).ThisPBP.Result
                            Case 7
                                ' Results 7 and 8 override the advance to 1 and 2; sNo is a copy,
                                ' so the change only lasts for this call.
                                If sNo <> 1 Then sNo = 1
                            Case 8
                                If sNo <> 2 Then sNo = 2
                        End Select
                        Base = Base + sNo
                        If Base > 3 Then
                            PitchH = Val(Mid(glGame(glData.RTSGame).ERPitcher, 1 + (ii - 1) * 2, 2))
                            glGA(glData.RTSGame).Team(bat).PitchStats(PitchH).eR(glGame(glData.RTSGame).ThisPBP.BatH) += 1
                            glGA(glData.RTSGame).Team(bat).PitchStats(PitchH).eR(0) += 1
                            glGA(glData.RTSGame).Team(bat).PitchStats(0).eR(glGame(glData.RTSGame).ThisPBP.BatH) += 1
                            glGA(glData.RTSGame).Team(bat).PitchStats(0).eR(0) += 1
                        End If
                    End If
                End If
            End If
            ' Written back even when unchanged. A value above 3 stays stored, which keeps the
            ' digit out of later advances.
            Mid(glGame(glData.RTSGame).ERBase, ii, 1) = Format(Base, "")
        Next ii
    End Sub
    ''' <summary>
    ''' Moves one runner from sFrom to sTo. It credits a steal when the play qualifies, scores the
    ''' runner through ScoreRun at base 4, and otherwise copies the runner and sets the
    ''' destination's earned value by the same rules ScoreRun uses. bNoAdvance leaves the source
    ''' occupied.
    ''' </summary>
    Sub RunnerAdvance(ByVal sFrom As Integer, ByVal sTo As Integer, Optional bNoAdvance As Boolean = False)
        Dim Steal As Boolean
        Dim ERBase As Boolean

        ' Steal credit is off when any throw result is set, when NoSteal names this base, or when
        ' any runner was put out.
        If glGame(glData.RTSGame).ThisPBP.ThrowBaseResult(1) > 0 _
        Or glGame(glData.RTSGame).ThisPBP.ThrowBaseResult(2) > 0 _
        Or glGame(glData.RTSGame).ThisPBP.ThrowBaseResult(3) > 0 Then
            Steal = False
        Else
            Steal = glGame(glData.RTSGame).ThisPBP.Steal
        End If

        If glGame(glData.RTSGame).ThisPBP.NoSteal = sFrom Then Steal = False
        If Steal Then
            For ii = 3 To 1 Step -1
                If glGame(glData.RTSGame).ThisPBP.BaseResult(ii) > 0 _
                And glGame(glData.RTSGame).ThisPBP.BaseResult(ii) < 5 Then
                    Steal = False
                    Exit For
                End If
            Next
        End If
        If Steal Then
            AddSteal(sFrom, False)
        Else
            ' On Result 2 without steal credit, AddSteal is still called when no runner was put
            ' out.
            If glGame(glData.RTSGame).ThisPBP.Result = 2 And Not Steal Then
                If glGame(glData.RTSGame).ThisPBP.BaseResult(1) = 0 _
            Or glGame(glData.RTSGame).ThisPBP.BaseResult(1) > 4 Then
                    If glGame(glData.RTSGame).ThisPBP.BaseResult(2) = 0 _
                Or glGame(glData.RTSGame).ThisPBP.BaseResult(2) > 4 Then
                        If glGame(glData.RTSGame).ThisPBP.BaseResult(3) = 0 _
                    Or glGame(glData.RTSGame).ThisPBP.BaseResult(3) > 4 Then
                            AddSteal(sFrom, False)
                        End If
                    End If
                End If
            End If
        End If

        ' Flags a non-batter runner with a non-negative earned value that differs from his base,
        ' on Result 7 or 8 only, for the fixed increments below.
        ERBase = (glGame(glData.RTSGame).BasesEarned(sFrom) <> sFrom)
        If glGame(glData.RTSGame).BasesEarned(sFrom) < 0 Then ERBase = False
        If sFrom = 0 Then ERBase = False
        If ERBase Then
            Select Case glGame(glData.RTSGame).ThisPBP.Result
                Case 7, 8
                Case Else
                    ERBase = False
            End Select
        End If
        Select Case sTo
            Case 4
                ScoreRun(sFrom)
            Case Else

                ' The sF flag is raised here only under SFRule 2; under SFRule 1 only ScoreRun
                ' raises it.
                If glGame(glData.RTSGame).ThisPBP.Result = 1 Or glGame(glData.RTSGame).ThisPBP.Result = 4 _
                Or glGame(glData.RTSGame).ThisPBP.Result = 5 Or glGame(glData.RTSGame).ThisPBP.Result = 12 Then
                    If (Not glGame(glData.RTSGame).pitch.err) And glSeasonOptions.SFRule = 2 Then
                        If Not glGame(glData.RTSGame).pitch.NoSF Then glGame(glData.RTSGame).ThisPBP.sF = True
                        glGame(glData.RTSGame).ThisPBP.BFPBatter = False
                    End If
                End If
                glGame(glData.RTSGame).Bases(sTo) = glGame(glData.RTSGame).Bases(sFrom)
                glGame(glData.RTSGame).BasesPitcher(sTo) = glGame(glData.RTSGame).BasesPitcher(sFrom)
                glGame(glData.RTSGame).Steal.StealCode(sTo) = glGame(glData.RTSGame).Steal.StealCode(sFrom)
                glGame(glData.RTSGame).Steal.BlockSteal(sTo) = False
                glGame(glData.RTSGame).Steal.PH(sTo) = False

                ' lFanClub zeroes the earned increment. It is set on Result 1 when the runner's
                ' value differs from his base, and on Results 3, 13, 14, 15 and 23 unless the
                ' ScoreRun-style conditions on first's and second's values hold.
                Dim lFanClub = False
                If Not glGame(glData.RTSGame).BasesEarned(sFrom) = sFrom And glGame(glData.RTSGame).ThisPBP.Result = 1 Then
                    lFanClub = True
                End If

                Dim HR = False
                Select Case glGame(glData.RTSGame).ThisPBP.Result

                    Case 3, 13, 14, 15, 23
                        Select Case sFrom
                            Case 0, 1
                                HR = True
                            Case 2
                                If glGame(glData.RTSGame).BasesEarned(1) > 0 Then HR = True
                            Case 3
                                If glGame(glData.RTSGame).BasesEarned(1) > 0 And glGame(glData.RTSGame).BasesEarned(2) > 0 Then HR = True
                        End Select
                        If Not HR Then lFanClub = True
                End Select

                ' With no error and Result not 15, 33, 34 or 35, the increment is the bases
                ' travelled. Result 7 or 8 forces it to 1 or 2, and an increment of 2 drops by one
                ' if another base already holds the target value. Example: first to third with
                ' value 1 and no queue gives 3; a value of -1 gives -3.
                If Not glGame(glData.RTSGame).pitch.err And glGame(glData.RTSGame).ThisPBP.Result <> 15 And glGame(glData.RTSGame).ThisPBP.Result <> 33 And glGame(glData.RTSGame).ThisPBP.Result <> 34 And glGame(glData.RTSGame).ThisPBP.Result <> 35 Then
                    Dim ER As Integer = sTo - sFrom
                    If ERBase Then
                        Select Case glGame(glData.RTSGame).ThisPBP.Result
                            Case 7
                                If ER <> 1 Then ER = 1 : sTo = sFrom + 1
                            Case 8
                                If ER <> 2 Then ER = 2 : sTo = sFrom + 2
                        End Select
                        If ER = 2 Then
                            For ii = 1 To 3
                                If glGame(glData.RTSGame).BasesEarned(ii) = sTo Then
                                    ER -= 1
                                    Exit For
                                End If
                            Next
                        End If
                    End If
                    ' From here sTo is sFrom plus the final increment, and that is the slot the
                    ' earned value is written to below; Bases and the steal fields were already
                    ' copied using the sTo passed in.
                    sTo = sFrom + ER
                    ' Each queued ERBase digit equal to the target takes one off the increment.
                    For ii = 1 To Len(glGame(glData.RTSGame).ERBase)
                        If Val(Mid(glGame(glData.RTSGame).ERBase, ii, 1)) = sTo Then ER -= 1
                    Next
                    If lFanClub Then ER = 0
                    If glGame(glData.RTSGame).BasesEarned(sFrom) < 0 Then
                        glGame(glData.RTSGame).BasesEarned(sTo) = glGame(glData.RTSGame).BasesEarned(sFrom) - ER
                    Else
                        glGame(glData.RTSGame).BasesEarned(sTo) = glGame(glData.RTSGame).BasesEarned(sFrom) + ER
                    End If
                Else
                    ' On errors and the excluded results the earned value travels unchanged.
                    glGame(glData.RTSGame).BasesEarned(sTo) = glGame(glData.RTSGame).BasesEarned(sFrom)
                End If

                If Not bNoAdvance Then
                    ClearBase(sFrom)
                End If

        End Select

    End Sub
    ''' <summary>
    ''' Puts the current batter on base sBase, or scores him at 4 after setting BasesEarned(0) to 4
    ''' or -4. The earned value is +sBase on a clean play and -sBase on an error, on Results 33, 34,
    ''' 11 or 35, or when UnEarned or BatterER is set. It also seeds the runner's steal code from
    ''' the batting code unless stealing is manual, and clears BatterER afterwards.
    ''' </summary>
    Sub BatterAdvance(ByVal sBase As Integer)

        Dim Bat As Integer
        Dim Base As Integer

        Bat = glGame(glData.RTSGame).Bat

        Select Case glGame(glData.RTSGame).ThisPBP.Result
            Case 3, 7, 8, 9, 10, 11, 14, 23, 33, 99
                glGame(glData.RTSGame).BaseRunnerThisInnings = True
        End Select

        If sBase = 4 Then
            If Not glGame(glData.RTSGame).pitch.err _
            And glGame(glData.RTSGame).ThisPBP.Result <> 33 _
            And glGame(glData.RTSGame).ThisPBP.Result <> 34 _
            And glGame(glData.RTSGame).ThisPBP.Result <> 11 _
            And glGame(glData.RTSGame).ThisPBP.Result <> 35 Then
                ' Without an error or an excluded result, BasesEarned(0) is set to ±4 so
                ' ScoreRun's test of 4 or more reflects UnEarned; otherwise it keeps its prior
                ' value.
                If Not glGame(glData.RTSGame).UnEarned Then
                    glGame(glData.RTSGame).BasesEarned(0) = 4
                Else
                    glGame(glData.RTSGame).BasesEarned(0) = -4
                End If
            End If
            ScoreRun(0)
        Else

            Base = glGame(glData.RTSGame).Team(Bat).Lineup(glGame(glData.RTSGame).Team(Bat).BatterUp)
            glGame(glData.RTSGame).Bases(sBase) = Base
            glGame(glData.RTSGame).BasesPitcher(sBase) = glGame(glData.RTSGame).Team(1 - Bat).PitcherUp

            If Not glGame(glData.RTSGame).pitch.err _
            And glGame(glData.RTSGame).ThisPBP.Result <> 33 _
            And glGame(glData.RTSGame).ThisPBP.Result <> 34 _
            And glGame(glData.RTSGame).ThisPBP.Result <> 11 _
            And glGame(glData.RTSGame).ThisPBP.Result <> 35 Then
                glGame(glData.RTSGame).BasesEarned(sBase) = sBase
            Else
                glGame(glData.RTSGame).BasesEarned(sBase) = -sBase
            End If

            ' Either flag forces a negative value even on a clean hit. Example: a single with
            ' BatterER set gives -1 rather than 1.
            If glGame(glData.RTSGame).UnEarned Or glGame(glData.RTSGame).BatterER Then
                glGame(glData.RTSGame).BasesEarned(sBase) = -sBase
            End If

            glGame(glData.RTSGame).Steal.CanCancel1st = False
            If Not fManualSteal() Then
                Select Case glGame(glData.RTSGame).pitch.BatCode
                    Case "+" ' Base Hit
                        glGame(glData.RTSGame).Steal.StealCode(sBase) = glGame(glData.RTSGame).pitch.BatCode
                        ' Cancelling is allowed late in the game, with inn_2020 above NoInns-2
                        ' while the batting side trails.
                        If glGA(glData.RTSGame).inn_2020 > glGA(glData.RTSGame).NoInns - 2 And glGA(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).Score - glGA(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).Score > 0 Then
                            glGame(glData.RTSGame).Steal.CanCancel1st = True
                        End If
                        ' Bases(sBase) was just filled, so when the batter lands on first this
                        ' test only depends on third being occupied.
                        If glGame(glData.RTSGame).Bases(1) > 0 And glGame(glData.RTSGame).Bases(3) > 0 Then
                            glGame(glData.RTSGame).Steal.CanCancel1st = True
                        End If
                    Case "*" ' Double
                        glGame(glData.RTSGame).Steal.StealCode(sBase) = glGame(glData.RTSGame).pitch.BatCode
                    Case "$" 'Triple
                        glGame(glData.RTSGame).Steal.StealCode(sBase) = "**"
                End Select

                If glGame(glData.RTSGame).ThisPBP.Column = 5 And Not fManualSteal() Then
                    ' A single-character code from "a" to "l", compared as strings, becomes the
                    ' steal code when Column is 5.
                    If glGame(glData.RTSGame).pitch.BatCode >= "a" And glGame(glData.RTSGame).pitch.BatCode <= "l" Then
                        glGame(glData.RTSGame).Steal.StealCode(sBase) = glGame(glData.RTSGame).pitch.BatCode
                        If glGA(glData.RTSGame).inn_2020 > glGA(glData.RTSGame).NoInns - 2 And glGA(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).Score - glGA(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).Score > 0 Then
                            glGame(glData.RTSGame).Steal.CanCancel1st = True
                        End If
                    End If
                End If

                ' Under automatic decisions a cancellable steal code is dropped at once, instead
                ' of being offered.
                If glGame(glData.RTSGame).Steal.CanCancel1st And (glGame(glData.RTSGame).AutoOptions.AutoDecide(glGame(glData.RTSGame).Bat) Or glGame(glData.RTSGame).Auto) Then
                    glGame(glData.RTSGame).Steal.StealCode(sBase) = ""
                    glGame(glData.RTSGame).Steal.CanCancel1st = False
                End If

                If fBatterGone() Then
                    glGame(glData.RTSGame).Steal.StealCode(sBase) = ""
                    glGame(glData.RTSGame).Steal.CanCancel1st = False
                End If
            End If

        End If

        ' Reset so the flag set by RunnerOut applies to this batter only.
        glGame(glData.RTSGame).BatterER = False

    End Sub
    ''' <summary>
    ''' Records plate-appearance totals for the current matchup. Batters faced goes to the current
    ''' pitcher, slot 0 and the pitcher database's BatAvg. Sacrifice counts go to pitcher and
    ''' batter, booked as sH when SFasSH is set. Then come CIPA on Result 99, at-bats when sBatter
    ''' is set, and sH. Each counter is bumped at the hand index and at index 0, and also for team
    ''' slot 0, which collects the sum.
    ''' </summary>
    Sub AddBFP(ByVal sBatter As Boolean)

        Dim bat As Integer
        Dim Def As Integer
        Dim PitcherUp As Integer
        Dim batterup As Integer
        Dim batterP As c_BattersDB

        Def = 1 - glGame(glData.RTSGame).Bat
        PitcherUp = glGame(glData.RTSGame).Team(Def).PitcherUp
        ' VB's And binds tighter than Or, so this reads as (not a steal and ForwardBatter) or (HR
        ' and pitch.Result below 15).
        If glGame(glData.RTSGame).ThisPBP.Steal = False And glGame(glData.RTSGame).ThisPBP.ForwardBatter _
        Or (glGame(glData.RTSGame).ThisPBP.HR And glGame(glData.RTSGame).pitch.Result < 15) Then 'Actually Made Batter Face Pitcher
            If glGame(glData.RTSGame).ThisPBP.BatH = 0 Then glGame(glData.RTSGame).ThisPBP.BatH = glGame(glData.RTSGame).ThisPBP.BatH
            glGA(glData.RTSGame).Team(Def).PitchStats(PitcherUp).BF(glGame(glData.RTSGame).ThisPBP.BatH) += 1
            glGA(glData.RTSGame).Team(Def).PitchStats(PitcherUp).BF(0) += 1

            batterP = glBattersDB(fGetBatter(glGame(glData.RTSGame).Bat).ID)

            glPitchersDB(fGetPitcher(Def, -1).id).BatAvg += glBattersDB(fGetBatter(glGame(glData.RTSGame).Bat).ID).Stats.Real_S(19)

            glGA(glData.RTSGame).Team(Def).PitchStats(0).BF(glGame(glData.RTSGame).ThisPBP.BatH) += 1
            glGA(glData.RTSGame).Team(Def).PitchStats(0).BF(0) += 1
            ' The Tired counters are only bumped while non-negative, so a negative value stays as
            ' it is.
            If glGA(glData.RTSGame).Team(Def).PitchStats(PitcherUp).Tired Then
                If glGA(glData.RTSGame).Team(Def).PitchStats(PitcherUp).BFOnB >= 0 Then glGA(glData.RTSGame).Team(Def).PitchStats(PitcherUp).BFOnB += 1
                If glGA(glData.RTSGame).Team(Def).PitchStats(PitcherUp).BFOnB_T >= 0 Then glGA(glData.RTSGame).Team(Def).PitchStats(PitcherUp).BFOnB_T += 1
            End If
        End If

        If glGame(glData.RTSGame).ThisPBP.sF Then
            If glSeasonOptions.SFasSH Then
                glGA(glData.RTSGame).Team(Def).PitchStats(PitcherUp).sH(glGame(glData.RTSGame).ThisPBP.BatH) += 1
                glGA(glData.RTSGame).Team(Def).PitchStats(PitcherUp).sH(0) += 1
                glGA(glData.RTSGame).Team(Def).PitchStats(0).sH(glGame(glData.RTSGame).ThisPBP.BatH) += 1
                glGA(glData.RTSGame).Team(Def).PitchStats(0).sH(0) += 1
            Else
                glGA(glData.RTSGame).Team(Def).PitchStats(PitcherUp).sF(glGame(glData.RTSGame).ThisPBP.BatH) += 1
                glGA(glData.RTSGame).Team(Def).PitchStats(PitcherUp).sF(0) += 1
                glGA(glData.RTSGame).Team(Def).PitchStats(0).sF(glGame(glData.RTSGame).ThisPBP.BatH) += 1
                glGA(glData.RTSGame).Team(Def).PitchStats(0).sF(0) += 1
            End If
        End If

        bat = glGame(glData.RTSGame).Bat
        batterup = glGame(glData.RTSGame).Team(bat).Lineup(glGame(glData.RTSGame).Team(bat).BatterUp)
        ' When the previous play-by-play entry (index Count-2, guarded by Count being at least 2)
        ' has Result 24 and this play is Result 2, the stats go to InheritedBatter, which is then
        ' cleared so it is used once.
        If glGame(glData.RTSGame).InheritedBatter > 0 And glGA(glData.RTSGame).PBP.Count() - 1 > 0 Then
            If glGA(glData.RTSGame).PBP(glGA(glData.RTSGame).PBP.Count() - 1 - 1).Result = 24 And glGame(glData.RTSGame).ThisPBP.Result = 2 Then
                batterup = glGame(glData.RTSGame).InheritedBatter
                glGame(glData.RTSGame).InheritedBatter = 0
            End If
        End If
        If glGame(glData.RTSGame).ThisPBP.Result = 99 Then
            glGA(glData.RTSGame).Team(bat).BatStats(batterup).CIPA += 1
            glGA(glData.RTSGame).Team(bat).BatStats(0).CIPA += 1
        End If

        If sBatter Then
            glGA(glData.RTSGame).Team(bat).BatStats(batterup).AB(glGame(glData.RTSGame).ThisPBP.PitchH) += 1
            glGA(glData.RTSGame).Team(bat).BatStats(batterup).AB(0) += 1
            glGA(glData.RTSGame).Team(bat).BatStats(0).AB(glGame(glData.RTSGame).ThisPBP.PitchH) += 1
            glGA(glData.RTSGame).Team(bat).BatStats(0).AB(0) += 1
            ' Marks this play as an at-bat for later play-by-play handling.
            glGame(glData.RTSGame).ThisPBP.AB = 1
        End If
        If glGame(glData.RTSGame).ThisPBP.sF Then
            If glSeasonOptions.SFasSH Then
                glGA(glData.RTSGame).Team(bat).BatStats(batterup).sH(glGame(glData.RTSGame).ThisPBP.PitchH) += 1
                glGA(glData.RTSGame).Team(bat).BatStats(batterup).sH(0) += 1
                glGA(glData.RTSGame).Team(bat).BatStats(0).sH(glGame(glData.RTSGame).ThisPBP.PitchH) += 1
                glGA(glData.RTSGame).Team(bat).BatStats(0).sH(0) += 1
            Else
                glGA(glData.RTSGame).Team(bat).BatStats(batterup).sF(glGame(glData.RTSGame).ThisPBP.PitchH) += 1
                glGA(glData.RTSGame).Team(bat).BatStats(batterup).sF(0) += 1
                glGA(glData.RTSGame).Team(bat).BatStats(0).sF(glGame(glData.RTSGame).ThisPBP.PitchH) += 1
                glGA(glData.RTSGame).Team(bat).BatStats(0).sF(0) += 1
            End If
        End If
        If glGame(glData.RTSGame).ThisPBP.sH Then
            glGA(glData.RTSGame).Team(bat).BatStats(batterup).sH(glGame(glData.RTSGame).ThisPBP.PitchH) += 1
            glGA(glData.RTSGame).Team(bat).BatStats(batterup).sH(0) += 1
            glGA(glData.RTSGame).Team(bat).BatStats(0).sH(glGame(glData.RTSGame).ThisPBP.PitchH) += 1
            glGA(glData.RTSGame).Team(bat).BatStats(0).sH(0) += 1
        End If

    End Sub
End Module
