' Closes out one pitch for the game at glData.RTSGame, with all state held in shared globals such
' as glGame, glGA and glData. FinishPitch records fielding, pickoff and hit stats, advances
' runners, sets the reroll flags for the next pitch, calls AddBFP and moves the lineup on when the
' batter is done, then marks the pitch over. Outside Input mode, FireAnimation draws the play and
' calls Do_Advance_New, which advances runners only while fewer than three outs are counted. For a
' throwing error, SetThrowError runs FinishPitch with bError set so no animation fires there, then
' hands off to ErrorFinish, which animates, charges the error and advances runners.
' EndOfPitchStuff then either waits for a click or starts the auto-continue timer.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Media
Imports PC_Replay_Baseball.Engine_Chartbook_Results
Imports PC_Replay_Baseball.Library_AllProjects
Imports PC_Replay_Baseball.Anim_Display
Imports PC_Replay_Baseball.Sound_Radio

Module Engine_FinishPitch

    Public Sub Do_Advance_New(Optional bError As Boolean = False)

        ' Counts the outs already standing plus every out slot filled in by this play. For
        ' example, Outs = 2 with one Out slot set gives 3, so no runner advance is made.
        Dim iCount As Integer
        iCount = glGame(glData.RTSGame).Outs
        For i = 1 To 5
            If glGame(glData.RTSGame).ThisPBP.Out(i) > 0 Then
                iCount += 1
            End If
        Next
        If iCount < 3 Then
            If bError = True Then
                Advance_ReallyNew()
            Else
                Advance_ReallyNew()
            End If
        End If
    End Sub

    Public Sub FireAnimation()

        ' Auto games skip both the animation and the chart.
        If glGame(glData.RTSGame).Auto = True Then Exit Sub

        ' In Input mode the animation is skipped, but the chart is still shown at the end.
        If glGame(glData.RTSGame).Input = False Then

            glGame(glData.RTSGame).RunScores = False

            Anim_Display.AnimateRunners()

            ShowPreCommentary()

            SetFieldingHighlight()

            ' Lets the window render the pre-commentary and the highlight before the animation
            ' starts.
            System_Threading.DoEvents()

            Anim_Display.DisplayAnimation()

            ' Input is checked again after the animation, so runners are advanced only if it is
            ' still false at that point.
            If glGame(glData.RTSGame).Input = False Then Call Do_Advance_New(False)

            glGame(glData.RTSGame).RunScores = False
            Anim_Display.ShowPostCommentary("E")
            Anim_Display.ShowPostCommentary("E1")

        End If

        ShowChart()

    End Sub

    Public Sub SetFieldingHighlight()

        ' The first fielder slot is the one highlighted in yellow. Control names are built from
        ' the position number, such as "FS_6" and "tFS_6".
        If (glGame(glData.RTSGame).ThisPBP.Fielder(1) > 0) Then
            glSeasonW.FindName("FS_" & Format(glGame(glData.RTSGame).ThisPBP.Fielder(1), "")).background = Brushes.Yellow
            glSeasonW.FindName("FS_" & Format(glGame(glData.RTSGame).ThisPBP.Fielder(1), "")).borderbrush = Brushes.Black
            glSeasonW.FindName("tFS_" & Format(glGame(glData.RTSGame).ThisPBP.Fielder(1), "")).foreground = Brushes.Black
        End If

        ' Indexed 0 to 9. An empty fielder slot holds 0 and marks index 0, which the loop below
        ' never reads.
        Dim bInUse(9) As Boolean

        For i = 1 To 5
            ' The test does not depend on i. For results 3 and 13 no fielder is marked, so every
            ' visible position below is dimmed.
            Select Case glGame(glData.RTSGame).ThisPBP.Result
                Case 3, 13
                    'Do nothing
                Case Else
                    bInUse(glGame(glData.RTSGame).ThisPBP.Fielder(i)) = True
            End Select
        Next

        For i = 1 To 9

            ' FieldShow lists the position digits to hide. For example, "79" hides positions 7 and
            ' 9 together with their name labels.
            If InStr(glGame(glData.RTSGame).pitch.FieldShow, CStr(i)) > 0 Then
                glSeasonW.FindName("FS_" & Format(i, "")).visibility = Visibility.Hidden
                glSeasonW.FindName("tNFS_" & Format(i, "")).visibility = Visibility.Hidden
            ElseIf bInUse(i) = True Then
                glSeasonW.FindName("FS_" & Format(i, "")).opacity = 1
                With glSeasonW.FindName("tNFS_" & Format(i, ""))
                    .width = glSeasonW.FindName("F_1").width
                    ' Centres the name label on the fielder's X position, using the width of F_1,
                    ' and places it just below the FS marker.
                    .SetValue(Canvas.LeftProperty, glAnim.FieldPos(i).X - (.Width / 2))
                    .SetValue(Canvas.TopProperty, glSeasonW.FindName("FS_" & Format(i, "")).getvalue(Canvas.TopProperty) + glSeasonW.FindName("FS_" & Format(i, "")).height)
                    Dim iNum As Integer
                    ' The fielding team is 1 - Bat. The position's entry in Field indexes
                    ' BatStats, and that entry's id indexes BatRoster for the name.
                    iNum = glGame(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).Field(i)
                    iNum = glGA(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).BatStats(iNum).id
                    .Text = Trim(glGame(glData.RTSGame).glTeam(1 - glGame(glData.RTSGame).Bat).BatRoster(iNum).sName)
                    .foreground = Brushes.White
                    .fontweight = FontWeights.Bold
                    .fontsize = GetFontSize(10, False)
                    .visibility = Visibility.Visible
                    .textalignment = TextAlignment.Center
                End With
                If glUserOptions.ShowFieldersInPlay = True Then ShowFieldPic(i)
            Else
                ' Fielders not in the play are dimmed rather than hidden.
                glSeasonW.FindName("FS_" & Format(i, "")).opacity = 0.2
            End If
        Next
        System_Threading.DoEvents()

    End Sub

    Public Sub FinishPitch(Optional ByVal bError As Boolean = False, Optional ByVal bNoAdvance As Boolean = False)

        glGame(glData.RTSGame).ForceBunt = False

        ' Steal blocks on all three bases are cleared only in Input mode.
        If (glGame(glData.RTSGame).Input = True) Then
            glData.BlockSteal(1) = 0
            glData.BlockSteal(2) = 0
            glData.BlockSteal(3) = 0
        End If

        ' When bError is true the animation is left to ErrorFinish, which SetThrowError calls
        ' afterwards.
        If bError = False And glGame(glData.RTSGame).Input = False Then FireAnimation()

        ' InheritedBatter is cleared unless this play or the previous PBP entry has result 24. The
        ' check needs at least two entries; with Count = 5 it reads index 3.
        If glGame(glData.RTSGame).ThisPBP.Result <> 24 Then
            If glGA(glData.RTSGame).PBP.Count - 1 > 0 Then
                If glGA(glData.RTSGame).PBP(glGA(glData.RTSGame).PBP.Count - 1 - 1).Result <> 24 Then
                    glGame(glData.RTSGame).InheritedBatter = 0
                End If
            End If
        End If

        For y = 1 To 3
        Next y
        FielderStats()

        ' Results 20 and 25 are charged as a pickoff only when no throwing error was set.
        ' SetThrowError sets ThrowError before calling here, so no pickoff is recorded on that
        ' path.
        If (glGame(glData.RTSGame).ThisPBP.Result = 20 Or glGame(glData.RTSGame).ThisPBP.Result = 25) And glGame(glData.RTSGame).ThisPBP.ThrowError = False Then PutPickOff()
        Select Case glGame(glData.RTSGame).ThisPBP.Result

            Case 7 To 10
                ' Maps results 7 to 10 onto HitStats 1 to 4, so 7 passes 1 and 10 passes 4. A hit
                ' off a tired pitcher also adds to his HitONB.
                HitStats(glGame(glData.RTSGame).ThisPBP.Result - 6)
                If (glGA(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).PitchStats(glGame(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).PitcherUp).Tired = True) Then glGA(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).PitchStats(glGame(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).PitcherUp).HitONB += 1


        End Select
        AdvanceRunners(bNoAdvance)

        ' Debug builds only: a result of 0 is flagged unless one of the no-action flags or Input
        ' mode accounts for it.
        If glGame(glData.RTSGame).ThisPBP.Result = 0 And glGame(glData.RTSGame).Balls2 = False And glGame(glData.RTSGame).pitch.BPE3 = False And glGame(glData.RTSGame).pitch.HoldBase = False And glGame(glData.RTSGame).Input = False Then Debug.Assert(glGame(glData.RTSGame).ThisPBP.Result > 0, "PBP Result = 0, Col " & Format(glGame(glData.RTSGame).ThisPBP.Column, ""))

        With glGame(glData.RTSGame)
        End With
        ' The reroll flags are cleared on every pitch and then set again only by the tests below.
        glGame(glData.RTSGame).pitch.BPE3 = False
        glGame(glData.RTSGame).ReRoll_Col3 = False
        glGame(glData.RTSGame).ReRoll_Col4 = False
        glGame(glData.RTSGame).ReRoll_Col5 = False
        If glGame(glData.RTSGame).ThisPBP.Column = 3 And fManualSteal() = False Then
            If glGame(glData.RTSGame).pitch.Col3 = True Then
                glGame(glData.RTSGame).ReRoll_Col3 = True
            End If
        End If

        If glGame(glData.RTSGame).ThisPBP.Column = 5 And glGame(glData.RTSGame).ThisPBP.IBB = False Then
            ' Column 5 rerolls for pitch results 16 through 27, but not on an intentional walk.
            If glGame(glData.RTSGame).pitch.Result > 15 And glGame(glData.RTSGame).pitch.Result < 28 Then
                glGame(glData.RTSGame).ReRoll_Col5 = True
            End If
        End If

        If glGame(glData.RTSGame).pitch.Col4Roll = True And fManualSteal() = False Then glGame(glData.RTSGame).ReRoll_Col4 = True
        ' A steal with any result other than 2 keeps the batter at the plate and does not charge
        ' him a batter faced.
        If glGame(glData.RTSGame).ThisPBP.Steal = True And glGame(glData.RTSGame).ThisPBP.Result <> 2 Then


            glGame(glData.RTSGame).ThisPBP.BFPBatter = False
            glGame(glData.RTSGame).ThisPBP.ForwardBatter = False

        End If

        ' This runs after the steal test, so a home run on a steal with a pitch result below 15
        ' restores the batter-faced flag.
        If glGame(glData.RTSGame).ThisPBP.HR = True And glGame(glData.RTSGame).ThisPBP.Steal = True Then
            If glGame(glData.RTSGame).pitch.Result < 15 Then
                glGame(glData.RTSGame).ThisPBP.BFPBatter = True
            End If
        End If

        If glGame(glData.RTSGame).ThisPBP.Bunt = True Then

            Select Case glGame(glData.RTSGame).ThisPBP.Result

                Case 19

                Case Else
                    ' A bunt that advances runners, other than results 19 and 7, counts as a
                    ' sacrifice with fewer than two outs. NoCol4SH blocks it, and sH is set only
                    ' when there was no steal.
                    If glGame(glData.RTSGame).ThisPBP.BuntRunnerAdvance = True And glGame(glData.RTSGame).ThisPBP.Result <> 7 Then
                        If glGame(glData.RTSGame).ThisPBP.NOOuts < 2 Then

                            If glGame(glData.RTSGame).pitch.NoCol4SH = False Then glGame(glData.RTSGame).ThisPBP.BFPBatter = False

                            If glGame(glData.RTSGame).ThisPBP.Steal = False Then
                                If glGame(glData.RTSGame).pitch.NoCol4SH = False Then glGame(glData.RTSGame).ThisPBP.sH = True
                            End If
                        End If
                    End If
            End Select

        End If

        If glGame(glData.RTSGame).ThisPBP.Result = 99 Then

            glGame(glData.RTSGame).ThisPBP.BFPBatter = False

        End If


        ' AddBFP receives the final value of BFPBatter, so every override above must come before
        ' this call.
        AddBFP(glGame(glData.RTSGame).ThisPBP.BFPBatter)

        If glGame(glData.RTSGame).Outs = 3 And glGame(glData.RTSGame).ThisPBP.ForwardBatter = False Then glGame(glData.RTSGame).CountAB += 1


        ' When the plate appearance or the inning ends, the batter's stored CountAB keeps the
        ' larger of the old and current counts.
        If glGame(glData.RTSGame).ThisPBP.ForwardBatter = True Or glGame(glData.RTSGame).Outs = 3 Then
            If glGame(glData.RTSGame).CountAB > glGA(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).BatStats(fGetBatterPOS()).CountAB Then
                glGA(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).BatStats(fGetBatterPOS()).CountAB = glGame(glData.RTSGame).CountAB
            End If
        End If


        ' Runs while BatterUp still points at this play's batter.
        StoreRadio_Highlight()

        ' A new batter clears the count flags and restarts CountAB at 1. Otherwise CountAB rises
        ' by one, except on a HoldBase pitch.
        If glGame(glData.RTSGame).ThisPBP.ForwardBatter Then
            glGame(glData.RTSGame).Strike2 = False
            glGame(glData.RTSGame).BuntDown = False
            glGame(glData.RTSGame).Balls2 = False
            glGame(glData.RTSGame).SetBalls2 = False


            ForwardBatter()
            glGame(glData.RTSGame).CountAB = 1
        Else
            If glGame(glData.RTSGame).pitch.HoldBase = False Then
                glGame(glData.RTSGame).CountAB += 1
            End If
        End If

        ClearSteals()
        If fManualSteal() = True Then SetManualSteal(False, 0)

        glGA(glData.RTSGame).Scored = -1

        ' Marks the pitch over and clears CanScore on the game's schedule entry.
        glGame(glData.RTSGame).pitch.Over = True
        glScheduleDB(glGA(glData.RTSGame).id).CanScore = False

    End Sub


    Public Sub EndOfPitchStuff()
        ' Auto games skip all of this, but RarePlay is still cleared below.
        If glGame(glData.RTSGame).Auto = False Then
            If glInternet.Connected = True Then Call GreenLight()
            SetAutoContinue()


            ' Only the first call after EndOfPitch is reset chooses between the click button and
            ' the timer; later calls only keep the flag true.
            If glGame(glData.RTSGame).EndOfPitch = False Then
                glGame(glData.RTSGame).EndOfPitch = True

                If (glGame(glData.RTSGame).Input = True) Then

                ElseIf glGame(glData.RTSGame).AutoContinue = False Then
                    ' Waits for a click when ClickEOP is set, when ClickEOPRare is set and this
                    ' was a rare play, or when connected online. The button reads "End Game" once
                    ' the game is over.
                    If (glUserOptions.ClickEOP = True Or (glUserOptions.ClickEOPRare = True And glData.RarePlay = True) Or glInternet.Connected) Then
                        If (glGA(glData.RTSGame).Over) Then
                            glSeasonW.stk_dice.Children.Add(AddPitchOption("End Game", 10, False, 0, 0))
                        Else
                            glSeasonW.stk_dice.Children.Add(AddPitchOption("End Play", 10, False, 0, 0))
                        End If
                        glData.KeyCount = 0
                        glData.Lock = False
                    Else
                        Dim tInterval As Integer
                        ' Scales 1500 ms by 1 - EOPSpeed. For example, EOPSpeed 0.5 gives 750 ms
                        ' and EOPSpeed 1 gives 0.
                        tInterval = 1500 * (1 - glUserOptions.EOPSpeed)

                        glData.DoNothing = True
                        If gltmr_Dice.IsEnabled = False Then 'Avoid Hanging
                            gltmr_AC.Interval = TimeSpan.FromMilliseconds(tInterval)
                            gltmr_AC.Start()
                        End If
                    End If
                End If
            Else
                glGame(glData.RTSGame).EndOfPitch = True

            End If
        End If
        glData.RarePlay = False
    End Sub


    Public Sub SetThrowError()

        ' ThrowError is set first, so FinishPitch below skips the pickoff charge.
        glGame(glData.RTSGame).ThisPBP.ThrowError = True


        ' err stays false while FinishPitch runs and is set true before the throw error is set up.
        glGame(glData.RTSGame).pitch.err = False

        FinishPitch(True, False)
        glGame(glData.RTSGame).pitch.err = True

        SetUpThrowError()

        glGame(glData.RTSGame).ThisPBP.ThrowErrorFielder(1) = glGame(glData.RTSGame).ThisPBP.Fielder(1)
        ' Each base that had a throw gets result 8, 7 or 6 for bases 3, 2 and 1.
        If glGame(glData.RTSGame).ThisPBP.ThrowBase(3) > 0 Then glGame(glData.RTSGame).ThisPBP.ThrowBaseResult(3) = 8
        If glGame(glData.RTSGame).ThisPBP.ThrowBase(2) > 0 Then glGame(glData.RTSGame).ThisPBP.ThrowBaseResult(2) = 7
        If glGame(glData.RTSGame).ThisPBP.ThrowBase(1) > 0 Then glGame(glData.RTSGame).ThisPBP.ThrowBaseResult(1) = 6
        ' Passing False lets ErrorFinish fire the animation that FinishPitch skipped.
        ErrorFinish(False)

    End Sub

    Public Sub Balls2()

        glGame(glData.RTSGame).Balls2 = True
        glGame(glData.RTSGame).SetBalls2 = True

        glGame(glData.RTSGame).ThisPBP.BFPBatter = False 'Because they forced the batter, thus the BFP was not on his account.

        ' Keeps the same batter at the plate for the next pitch.
        glGame(glData.RTSGame).ThisPBP.ForwardBatter = False
        NoActionPitch()

    End Sub

    Public Sub ForwardBatter()
        ' After the ninth batter the order wraps from 10 back to 1 and sets NextColumn.
        glGame(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).BatterUp += 1

        For i = 1 To 3
        Next i

        If glGame(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).BatterUp = 10 Then
            glGame(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).BatterUp = 1
            glGame(glData.RTSGame).ThisPBP.NextColumn = True
        End If

    End Sub

    Public Sub ErrorFinish(Optional ByVal bNewError As Boolean = False)

        ' Runners are advanced here before the animation, and FireAnimation may advance them again
        ' through Do_Advance_New.
        If glGame(glData.RTSGame).Input = False Then Do_Advance_New(True)
        If bNewError = False And glGame(glData.RTSGame).Input = False Then FireAnimation()

        glGame(glData.RTSGame).pitch.err = True


        ' The error goes to the second throw-error fielder when one is set, otherwise to the
        ' first, if any.
        If glGame(glData.RTSGame).ThisPBP.ThrowErrorFielder(2) = 0 Then
            If glGame(glData.RTSGame).ThisPBP.ThrowErrorFielder(1) <> 0 Then PutError(glGame(glData.RTSGame).ThisPBP.ThrowErrorFielder(1))
        End If
        If glGame(glData.RTSGame).ThisPBP.ThrowErrorFielder(2) > 0 Then PutError(glGame(glData.RTSGame).ThisPBP.ThrowErrorFielder(2))


        ErrorAdvanceRunners()

        If fManualSteal() = True Then SetManualSteal(False, 0)

        ' Error fielder stats are recorded only for a new error. Input mode also calls
        ' GameControl.
        If glGame(glData.RTSGame).Input = True Then
            If bNewError = True Then ErrorFielderStats()
            GameControl(False, False, False, False, False)
        Else
            If bNewError = True Then ErrorFielderStats()
        End If

        glGame(glData.RTSGame).pitch.Over = True
    End Sub

End Module
