' Builds and plays the base-running animation for the play held in glGame(glData.RTSGame).ThisPBP.
' AnimateRunners turns each base index's result codes into a target base in glAnim.AdvanceTo.
' SetAnimRunners turns those targets into timed Roo_Animation entries (movement segments and
' opacity fades) in glAnim.Roo_Anim. SetAnimationTimer then plays the list through Animation_Tick
' while pumping DoEvents until glAnim.AllOver is set. Times are ticks of glAnim.TimeGone, and
' WhereBase and TimeatBase carry each runner's base and arrival tick between calls, so later
' segments chain onto earlier ones. The commentary routines reuse the same list and block on their
' own timer.
Imports System.Windows
Imports System.Windows.Controls

Module Anim_Display
    ''' <summary>
    ''' One flag per base index, set when that index's target is 4. Animation_Tick reads and clears
    ''' it so the crowd sound plays once, at the start of that runner's fade.
    ''' </summary>
    Dim mScoring(3) As Boolean
    Public Sub AnimateRunners()
        Dim i As Int32

        'Batter to 1st
        With glGame(glData.RTSGame)
            ' Index 0 is handled as the batter. A code above 4 means a target base of code minus 4
            ' (6 gives base 2), 1 to 4 keeps the batter in place, and 0 leaves AdvanceTo(0) as it
            ' was.
            i = .ThisPBP.BaseAnimResult(0)
            If i > 4 Then
                glAnim.AdvanceTo(0) = (.ThisPBP.BaseAnimResult(0) - 4)
            ElseIf i >= 1 And i <= 4 Then
                glAnim.AdvanceTo(0) = 0
            End If
            For i = 1 To 3
                If .ThisPBP.Base(i) > 0 Then
                    Select Case .ThisPBP.BaseAnimResult(i)
                        Case Is > 4 : glAnim.AdvanceTo(i) = (.ThisPBP.BaseAnimResult(i) - 4)
                        ' A code of 1 to 4 is stored negated (3 gives -3). SetAnimRunners runs the
                        ' runner to the absolute base and then fades it out.
                        Case 1 To 4 : glAnim.AdvanceTo(i) = -.ThisPBP.BaseAnimResult(i)
                        ' A runner with code 0 is pushed to the next base, stored as -(i+1), only
                        ' when the index before it is moving. The sign makes it fade after
                        ' arriving.
                        Case 0 : If glAnim.AdvanceTo(i - 1) <> 0 Then glAnim.AdvanceTo(i) = -(i + 1)
                    End Select
                End If
            Next
            ' Throw results override the targets set above. The matching index is the one whose
            ' Base equals ThrowBase(i); if none matches, j stays 0 and the batter's target is
            ' overwritten.
            For i = 1 To 3
                If .ThisPBP.ThrowBase(i) > 0 Then
                    Dim j As Int32, ii As Int32
                    j = 0
                    For ii = 0 To 3
                        If .ThisPBP.Base(ii) = .ThisPBP.ThrowBase(i) Then
                            j = ii
                            Exit For
                        End If
                    Next
                    Select Case .ThisPBP.ThrowBaseResult(i)
                        Case Is > 4 : glAnim.AdvanceTo(j) = (.ThisPBP.ThrowBaseResult(i) - 4)
                        ' A throw result of 1 to 4 cancels that runner's movement.
                        Case 1 To 4 : glAnim.AdvanceTo(j) = 0
                    End Select
                End If
            Next
            .RunScores = False
            For i = 0 To 3
                mScoring(i) = False
                If glAnim.AdvanceTo(i) = 4 Then mScoring(i) = True
            Next

        End With
        SetAnimRunners()
        ' With animation off, a fade is queued for each index whose BaseResult, or a throw result
        ' matched to it, is 1 to 4. The fade is queued only if the runner is still fully visible.
        If glUserOptions.animation = False Then
            For i = 0 To 3
                Dim iRunner As Boolean = False
                If glGame(glData.RTSGame).ThisPBP.BaseResult(i) > 0 And glGame(glData.RTSGame).ThisPBP.BaseResult(i) < 5 Then iRunner = True
                For k As Int32 = 1 To 3
                    If glGame(glData.RTSGame).ThisPBP.ThrowBase(k) > 0 And glGame(glData.RTSGame).ThisPBP.ThrowBaseResult(k) > 0 And glGame(glData.RTSGame).ThisPBP.ThrowBaseResult(k) < 5 Then
                        Dim jr As Int32 = 0
                        For ii As Int32 = 0 To 3
                            If glGame(glData.RTSGame).ThisPBP.Base(ii) = glGame(glData.RTSGame).ThisPBP.ThrowBase(k) Then jr = ii : Exit For
                        Next
                        If jr = i Then iRunner = True
                    End If
                Next
                If iRunner Then
                    If glSeasonW.FindName("BRS_" & Format(i, "")).opacity = 1 Then
                        Dim myYear As New Roo_Animation
                        With myYear
                            .Target = "BRS_" & Format(i, "")
                            .StartTime = 0
                            ' The fade starts at least one tick after the current clock and lasts
                            ' Int(BaseRunSpeed/4) ticks; a BaseRunSpeed of 80 gives 20.
                            If .StartTime <= glAnim.TimeGone Then .StartTime = glAnim.TimeGone + 1
                            .StopTime = .StartTime + Int(glAnim.BaseRunSpeed / 4)
                            .Opacity = True
                            If glUserOptions.AnimateRunners Then glAnim.Roo_Anim.Add(myYear)
                        End With
                    End If
                End If
            Next
        End If
    End Sub
    Public Sub CopyBaseAnim(Optional Batter As Boolean = True)
        Dim i As Int32
        ' With Batter False the copy starts at index 1, so the batter's animation result is left
        ' untouched.
        If Batter = False Then i = 1 Else i = 0
        For i = i To 3
            glGame(glData.RTSGame).ThisPBP.BaseAnimResult(i) = glGame(glData.RTSGame).ThisPBP.BaseResult(i)
        Next
    End Sub
    Public Sub MoveBaseAnim(iBases As Int32)
    End Sub
    Public Sub SetAnimRunners()
        If glUserOptions.animation = False Then
            ' Ticks per base fall as the option rises: 0.5 gives 40+40=80, and 1 gives 40.
            ' PitchTime 2 also puts MoveBatterToHomePlate into its instant mode.
            glAnim.BaseRunSpeed = 40 + (80 * (1 - glUserOptions.AnimateRunnersSpeed))
            glAnim.PitchTime = 2
        End If
        Dim iAnimate As Boolean = False, vibattoer As Int32 = 0
        For i As Int32 = 0 To 3
            Dim iMove As Boolean = glAnim.AdvanceTo(i) <> 0
            ' With animation off only positive targets move. Negative ones are left to the fade
            ' loop in AnimateRunners.
            If glUserOptions.animation = False Then iMove = glAnim.AdvanceTo(i) > 0
            If iMove Then
                ' Starting one past WhereBase means a repeat call adds only the bases not yet run.
                ' A target at or below WhereBase adds nothing.
                For j As Int32 = glAnim.WhereBase(i) + 1 To System.Math.Abs(glAnim.AdvanceTo(i))
                    iAnimate = True
                    Dim myYear As New Roo_Animation, iSpeed As Int32
                    iSpeed = fGetRunnerPBP(i).Speed

                    ' Before the batter's first segment, a walk to home plate is queued and
                    ' vibattoer is set, which forces that segment to start after the current
                    ' clock.
                    If i = 0 AndAlso j = 1 Then
                        If glUserOptions.AnimateRunners Then
                            MoveBatterToHomePlate(True)
                            vibattoer = 1
                        End If
                    End If

                    ' Faster runners get a smaller factor: speed 5 gives 0.9 and speed 1 gives
                    ' 1.1. With BaseRunSpeed 80 and speed 1 that is 88 ticks, rounded on
                    ' assignment to Int32.
                    Dim ixFor As Single = 0.9 + ((5 - iSpeed) * 0.05)
                    iSpeed = glAnim.BaseRunSpeed * ixFor

                    With myYear
                        .StartP = GetBasePoint(j - 1)
                        .StopP = GetBasePoint(j)
                        .Target = "BRS_" & Format(i, "")
                        ' A segment starts when this runner's previous segment ended. If that tick
                        ' is already past, or the batter walk was queued, it starts 2 ticks after
                        ' the clock instead.
                        Dim iStartTime As Int32 = glAnim.TimeatBase(i, j - 1)
                        If (iStartTime <= glAnim.TimeGone) And (iStartTime <> 0 Or vibattoer) Then iStartTime = glAnim.TimeGone + 2
                        ' A first segment with no prior time starts as follows. The batter waits
                        ' for RunnersStart when set. With two outs, runners leave at 0.75
                        ' PitchTime, otherwise at 1.3 PitchTime; with PitchTime 2 these round to 2
                        ' and 3.
                        If iStartTime = 0 Then
                            If i = 0 And glAnim.RunnersStart > 0 Then
                                iStartTime = glAnim.RunnersStart
                            ElseIf i > 0 And (glGame(glData.RTSGame).Outs = 2) Then
                                iStartTime = (glAnim.PitchTime * 0.75)
                            Else
                                iStartTime = (glAnim.PitchTime * 1.3)
                            End If
                        End If
                        .StartTime = iStartTime
                        .StopTime = .StartTime + iSpeed
                        ' The per-tick step is chosen so the runner covers the distance in exactly
                        ' iSpeed ticks.
                        .Add.x = (.StopP.X - .StartP.X) / iSpeed
                        .Add.y = (.StopP.Y - .StartP.Y) / iSpeed
                        ' This segment's arrival tick becomes the start time of the runner's next
                        ' segment.
                        glAnim.TimeatBase(i, j) = .StopTime
                        ' With StopAt1st, the batter's segment pauses at its arrival and ends the
                        ' whole playback there.
                        If glAnim.StopAt1st And i = 0 Then
                            .PauseTime = .StopTime
                            .StopEverything = True
                            glAnim.StopAt1st = True
                        End If
                    End With
                    If glUserOptions.AnimateRunners Then glAnim.Roo_Anim.Add(myYear)
                Next
                ' A runner that is out (negative target) or scores (4) fades after running. The
                ' fade starts at the stop time of the most recently queued entry.
                If (glAnim.AdvanceTo(i) < 0 Or glAnim.AdvanceTo(i) = 4) And glUserOptions.AnimateRunners Then
                    Dim myYear As New Roo_Animation
                    With myYear
                        .Target = "BRS_" & Format(i, "")
                        .StartTime = glAnim.Roo_Anim(glAnim.Roo_Anim.Count - 1).StopTime
                        .StopTime = .StartTime + glAnim.BaseRunSpeed / 4
                        .Opacity = True
                    End With
                    If glUserOptions.AnimateRunners Then glAnim.Roo_Anim.Add(myYear)
                End If
                ' The reached base is stored so the next call continues from it.
                glAnim.WhereBase(i) = System.Math.Abs(glAnim.AdvanceTo(i))
            End If
        Next

    End Sub
    Public Sub DisplayAnimation()
        ' The timer is only started when entries exist, because SetAnimationTimer waits for
        ' AllOver, which only Animation_Tick sets.
        If glAnim.Roo_Anim.Count > 0 Then SetAnimationTimer()
    End Sub
    Public Sub MoveBatterToHomePlate(Runner As Boolean)
        Dim myYear As New Roo_Animation
        With myYear
            ' The walk starts from BRS_0's current canvas position.
            .StartP.X = glSeasonW.FindName("BRS_0").GetValue(Canvas.LeftProperty)
            .StartP.Y = glSeasonW.FindName("BRS_0").GetValue(Canvas.TopProperty)
            .StopP = GetBasePoint(0)
            .Target = "BRS_0"
            Dim iSpeed As Single
            ' PitchTime 2 means a jump: start equals stop, iSpeed becomes 1, and the whole
            ' distance is covered in one tick. Otherwise PitchTime 50 gives ticks 60 to 65 with a
            ' step of distance/5.
            If glAnim.PitchTime = 2 Then
                .StartTime = glAnim.TimeGone + 1
                .StopTime = .StartTime
            Else
                .StartTime = Int(glAnim.PitchTime * 1.2)
                .StopTime = Int(glAnim.PitchTime * 1.3)
            End If
            iSpeed = .StopTime - .StartTime
            If .StopTime = .StartTime Then iSpeed = 1
            .Add.x = (.StopP.X - .StartP.X) / iSpeed
            .Add.y = (.StopP.Y - .StartP.Y) / iSpeed
        End With
        If Runner Or glUserOptions.animation Then glAnim.Roo_Anim.Add(myYear)
    End Sub
    Public Sub SetAnimationTimer()
        ' Uses Send priority with a 1 ms interval; the real tick rate is whatever the dispatcher
        ' delivers.
        glAnim.Timer = New System.Windows.Threading.DispatcherTimer(System.Windows.Threading.DispatcherPriority.Send)
        AddHandler glAnim.Timer.Tick, AddressOf Animation_Tick
        glAnim.Timer.Interval = TimeSpan.FromMilliseconds(1)
        glAnim.Timer.Start()
        ' Blocks the caller while pumping messages until Animation_Tick sets AllOver. The flag is
        ' then reset so the next call waits again.
        Do
            System_Threading.DoEvents()
        Loop Until glAnim.AllOver

        glAnim.AllOver = False
    End Sub
    Public Sub SetCommentaryTimer()
        ' A CommTgt of 0 means there is nothing to wait for.
        If glAnim.CommTgt = 0 Then Exit Sub
        Dim Time As Int32
        glAnim.CommTimer = New System.Windows.Threading.DispatcherTimer(System.Windows.Threading.DispatcherPriority.Send)
        AddHandler glAnim.CommTimer.Tick, AddressOf Commentary_Tick
        ' For example, ChartbookSpeed 0.5 gives 750 ms. Commentary_Tick stops the timer after
        ' 2*CommTgt ticks, which ends the wait loop below.
        Time = (1500 * (1 - glUserOptions.ChartbookSpeed))
        glAnim.CommTimer.Interval = TimeSpan.FromMilliseconds(Time)
        glAnim.CommTime = 0
        glAnim.CommTimer.Start()
        Do
            System_Threading.DoEvents()
        Loop Until glAnim.CommTimer.IsEnabled = False
    End Sub
    Public Sub Commentary_Tick(sender As Object, e As EventArgs)
        With glAnim
            .CommTime += 1
            If .CommTime >= .CommTgt * 2 Then
                .CommTimer.Stop()
            End If
        End With
    End Sub
    Public Sub ShowPostCommentary(Comm As String)
        With glAnim
            If .Roo_Anim.Count = 0 Then Exit Sub
            For i As Int32 = 0 To .Roo_Anim.Count - 1
                With .Roo_Anim(i)
                    ' StartTime 0 marks commentary not yet shown. Setting it to 1 ensures each
                    ' entry is shown only once.
                    If .Commentary And .StartTime = 0 And .CommHeader = Comm Then
                        ChartBookComm_New(.Target)
                        .StartTime = 1
                    End If
                End With
            Next
        End With
    End Sub
    Public Sub ShowPreCommentary()
        With glAnim
            If .Roo_Anim.Count = 0 Then Exit Sub
            For i As Int32 = 0 To .Roo_Anim.Count - 1
                With .Roo_Anim(i)
                    ' Shows every unshown commentary entry whose header does not start with "E".
                    If .Commentary And .StartTime = 0 And Left(.CommHeader, 1) <> "E" Then
                        ChartBookComm_New(.Target)
                        .StartTime = 1
                    End If
                End With
            Next
        End With
    End Sub
    Public Sub Animation_Tick(sender As Object, e As EventArgs)
        Dim i As Int32, ii As Int32, AnimOver As Boolean = False
        ' The shared clock advances once per tick before any entry's window is checked.
        glAnim.TimeGone += 1
        With glAnim
            For i = 0 To .Roo_Anim.Count - 1
                With .Roo_Anim(i)
                    Dim StopT As Int32 = .StopTime
                    ' A paused entry's active window ends at its PauseTime instead of its
                    ' StopTime.
                    If .PauseTime > 0 Then StopT = .PauseTime
                    If .StartTime <= glAnim.TimeGone And StopT >= glAnim.TimeGone Then
                        If .Commentary Then

                        Else
                            ' Ball and field targets draw nothing here but still count toward
                            ' completion.
                            If .Target = "ball" Then
                                GoTo skipdraw
                            ElseIf Left(.Target, 5) = "field" Then
                                GoTo skipdraw
                            End If
                            'set arrows not visible
                            For j As Int32 = 1 To 3
                                glSeasonW.cnvField.FindName("BRST_" & Format(j, "")).visibility = Visibility.Hidden
                            Next
                            With glSeasonW.cnvField.FindName(.Target)
                                If glAnim.Roo_Anim(i).Opacity Then
                                    ' The last character of the target name is the base index used
                                    ' for mScoring and the name label.
                                    If mScoring(Val(Right(glAnim.Roo_Anim(i).Target, 1))) Then

                                        If glGame(glData.RTSGame).Bat = 1 Then
                                            PlayMP3_Run("chartbook\crowd\Double")
                                        Else
                                            PlayMP3_Run("chartbook\crowd\error")
                                        End If
                                        mScoring(Val(Right(glAnim.Roo_Anim(i).Target, 1))) = False
                                    End If
                                    ' Opacity drops in equal steps over BaseRunSpeed/4 ticks (80
                                    ' gives 0.05 per tick for 20 ticks). It snaps to 0 at or below
                                    ' 0.15, and the name label copies it.
                                    .opacity -= (1 / (glAnim.BaseRunSpeed / 4))
                                    If .opacity <= 0.15 Then .opacity = 0
                                    glSeasonW.FindName("tNBRS_" & Right(glAnim.Roo_Anim(i).Target, 1)).opacity = .opacity
                                Else
                                    .SetValue(Canvas.LeftProperty, (.GetValue(Canvas.LeftProperty)) + glAnim.Roo_Anim(i).Add.x)
                                    .SetValue(Canvas.TopProperty, .GetValue(Canvas.TopProperty) + glAnim.Roo_Anim(i).Add.y)
                                    ' On the final tick the position snaps to StopP, removing
                                    ' drift accumulated from the fractional steps.
                                    If glAnim.Roo_Anim(i).StopTime = glAnim.TimeGone Then
                                        .SetValue(Canvas.LeftProperty, glAnim.Roo_Anim(i).StopP.X)
                                        .SetValue(Canvas.TopProperty, glAnim.Roo_Anim(i).StopP.Y)
                                    End If
                                    .visibility = Visibility.Visible
                                    Dim tNBRS As Object = glSeasonW.FindName("tNBRS_" & Right(glAnim.Roo_Anim(i).Target, 1))
                                    ' Keeps the name label centred horizontally just below the
                                    ' runner.
                                    tNBRS.SetValue(Canvas.LeftProperty, ((.GetValue(Canvas.LeftProperty) + .Width / 2) - tNBRS.width / 2))
                                    tNBRS.SetValue(Canvas.TopProperty, (.getvalue(Canvas.TopProperty) + .height))
                                    tNBRS.textalignment = Windows.TextAlignment.Center
                                    tNBRS.visibility = Visibility.Visible
                                End If
                            End With
skipdraw:

                        End If
                        ' ii counts entries that finished this tick or earlier. A StopEverything
                        ' entry reaching its stop or pause tick ends playback and skips the
                        ' remaining entries for this tick.
                        If .StopTime = glAnim.TimeGone Then
                            ii += 1
                            If .StopEverything Then
                                AnimOver = True
                                Exit For
                            End If
                        End If
                        If .PauseTime = glAnim.TimeGone Then
                            If .StopEverything Then
                                AnimOver = True
                                Exit For
                            End If
                        End If
                    ElseIf glAnim.Roo_Anim(i).StopTime < glAnim.TimeGone Then
                        ii += 1
                    End If
                End With
            Next
            ' When every entry is done, or playback is stopped early, this stops the timer and
            ' releases SetAnimationTimer's wait. It also clears pause flags so the next playback
            ' is not halted at the same point.
            If ii = .Roo_Anim.Count Or AnimOver Then
                .Timer.Stop()
                .Timer.IsEnabled = False
                .AllOver = True
                For i = 0 To .Roo_Anim.Count - 1
                    .Roo_Anim(i).PauseTime = 0
                    .Roo_Anim(i).StopEverything = False
                Next
            End If

        End With
    End Sub
    Public Sub HideGlove(f As Int32)
        With CType(glSeasonW.cnvField.FindName("glove_" & Format(f, "")), Image)
            .Visibility = Visibility.Hidden
            ' Glove 1 is also moved to grid column 1.
            If f = 1 Then Grid.SetColumn(CType(glSeasonW.cnvField.FindName("glove_" & Format(f, "")), Image), 1)
        End With
    End Sub
End Module
