''' <summary>
''' Turns clicks on the play-by-play input panel into entries on the current play record,
''' glGame(glData.RTSGame).ThisPBP, and toggles the defensive-assist and base-runner option grids
''' held in glData. A click handler reads the button's Tag and passes it to InputButton. InputButton
''' either sets fields directly or sends the numeric suffix to a mapper (GoNew, FONew, GDPNew and
''' others), which fills Fielder, Out, BaseResult and Result. Every path then runs the same closing
''' steps: FinishPitch, then PitchControl, SetForNextAction and ShowInput, and finally it releases
''' glData.Lock and sets CanSub. A "WF" tag stores a pending play type in glData.WaitForFielder and
''' leaves the pitch unfinished. The later fielder click, routed through InputFielder, completes it.
''' The input handlers switch off AIPitch and AIBat so the computer stops choosing for either side
''' once the user enters a play.
''' </summary>
Module Engine_Input
    ''' <summary>
    ''' Re-entry guard for InputButton_Click: True while a click is being processed, so a second
    ''' click or key arriving meanwhile is ignored. It must be cleared on every exit path, which the
    ''' early return for a finished game does.
    ''' </summary>
    Private bReady As Boolean = False
    ''' <summary>
    ''' Toggles one cell of the glData.InputF grid, indexed (assist, position), between 0 and 1. The
    ''' Tag carries the position as its first character and the assist as its last two. For example,
    ''' Tag "203" gives Pos 2 and Assist 3. A cell holding any value other than 0 or 1 is left
    ''' untouched.
    ''' </summary>
    Public Sub InputButtonDF_Click(ByVal sender As Object, ByVal e As System.Windows.Input.MouseButtonEventArgs)
        ' Defensive button
        Dim s As Object = CType(sender, System.Windows.FrameworkElement).Tag
        ' First digit is position
        Dim Pos As Integer = Val(Left(s, 1))
        ' Second digit is assist
        Dim Assist As Integer = Val(Right(s, 2))

        ' A manual choice on the panel takes both sides away from the computer.
        glGame(glData.RTSGame).AIPitch = False
        glGame(glData.RTSGame).AIBat = False

        ' Cell (10,1) cannot be toggled while InputForceUNA is set, in either direction, so the
        ' forced state survives clicks.
        Select Case glData.InputF(Assist, Pos)
            Case 0
                ' Turn on
                If Not (Assist = 10 And Pos = 1 And glData.InputForceUNA) Then
                    glData.InputF(Assist, Pos) = 1
                    ' Assists 1 to 9 are mutually exclusive within one position: turning one on
                    ' clears the others in that column. Assist 0 and assist 10 are independent
                    ' switches and clear nothing.
                    If Assist <> 0 And Assist <> 10 Then
                        For P As Integer = 1 To 9 ' Loop to turn off any other assists in that position
                            If P <> Assist Then glData.InputF(P, Pos) = 0
                        Next
                    End If
                End If

            Case 1
                ' Turn off
                If Not (Assist = 10 And Pos = 1 And glData.InputForceUNA) Then glData.InputF(Assist, Pos) = 0
        End Select
        ' Two summary flags are recomputed from fixed cells after every click, so they always
        ' mirror the grid. InputAssist reads (0,2) and InputUNA reads (10,1).
        glData.InputAssist = (glData.InputF(0, 2) = 1)
        glData.InputUNA = (glData.InputF(10, 1) = 1)

        ' Redraws the base results and the input panel so the new grid state is shown at once.
        ShowBaseResults(False)
        ShowInput()
    End Sub

    ''' <summary>
    ''' Edits the glData.InputSO grid, indexed (base, result column), for one runner. The first
    ''' character of the Tag is the base and the last is the result, so "23" means base 2, column 3.
    ''' Column 0 is a clear button. Columns 1 to 4 cycle each cell through states 0, 1 and 2. Cells
    ''' holding 4 are never changed by either branch.
    ''' </summary>
    Public Sub InputButtonBR_Click(ByVal sender As Object, ByVal e As System.Windows.Input.MouseButtonEventArgs)
        ' Base Runner button
        Dim s As Object = CType(sender, System.Windows.FrameworkElement).Tag
        ' First digit is base
        Dim Base As Integer = Val(Left(s, 1))
        ' Second digit is result
        Dim Result As Integer = Val(Right(s, 1))

        glGame(glData.RTSGame).AIPitch = False
        glGame(glData.RTSGame).AIBat = False

        Select Case Result
            Case 0 ' Clear Button
                ' Clearing writes 5 into column 0 and zeroes columns 1 to 4, except any cell that
                ' holds 4.
                glData.InputSO(Base, 0) = 5
                ' Turn off any other input for this runner
                For R As Integer = 1 To 4
                    If glData.InputSO(Base, R) <> 4 Then glData.InputSO(Base, R) = 0
                Next

            Case 1 To 4
                ' A cell that is 0 or 2 becomes 1. A cell that is 1 becomes 2, unless the play is
                ' marked ThrowError, in which case it stays 1 and a second click cannot switch it
                ' off. Any other stored value is left as is.
                Select Case glData.InputSO(Base, Result)
                    Case 0, 2
                        ' Turn on
                        glData.InputSO(Base, Result) = 1
                    Case 1
                        ' Turn off
                        If Not glGame(glData.RTSGame).ThisPBP.ThrowError Then glData.InputSO(Base, Result) = 2
                End Select
                ' Turn off any other input for this runner
                For R As Integer = 0 To 4
                    If glData.InputSO(Base, R) <> 4 Then
                        If R <> Result Then glData.InputSO(Base, R) = 0
                    End If
                Next
        End Select

        ShowBaseResults(False)
        ShowInput()
    End Sub

    ''' <summary>
    ''' Returns a display label for ThisPBP.Result. Codes not listed here, such as 20, 25 or 99,
    ''' which are set elsewhere in this module, leave the return value unassigned, so the function
    ''' returns Nothing.
    ''' </summary>
    Public Function fGetPlayType() As String
        Select Case glGame(glData.RTSGame).ThisPBP.Result
            Case 1
                fGetPlayType = "Fly Out"

            Case 2
                fGetPlayType = "Strikeout - Result of Steal/Pickoff Attempt"

            Case 4
                fGetPlayType = "Foul Out"

            Case 5
                fGetPlayType = "Line Out"

            Case 6
                fGetPlayType = "Ground Out"

            Case 7
                fGetPlayType = "Single"

            Case 8
                fGetPlayType = "Double"

            Case 9
                fGetPlayType = "Triple"

            Case 11
                fGetPlayType = "Error"

            Case 12
                fGetPlayType = "Pop Out"

            Case 17
                fGetPlayType = "Stolen Base Attempt"

            Case 18
                fGetPlayType = "Safe on Fielders Choice"

        End Select
    End Function
    ''' <summary>
    ''' Click entry point for the play-by-play buttons. Setting e.Handled stops the WPF routed mouse
    ''' event from bubbling to parent elements, which could otherwise react to the same click.
    ''' </summary>
    Public Sub InputButton_Click(ByVal sender As Object, ByVal e As System.Windows.Input.MouseButtonEventArgs)
        ' Play-by-Play button click
        e.Handled = True
        ' Play by play sub called by keyboard or button
        If bReady Then Exit Sub
        ' Raised before any work so that a nested or repeated call returns at the check above. It
        ' is lowered again after InputButton or on the game-over exit.
        bReady = True

        Dim s As Object = CType(sender, System.Windows.FrameworkElement).Tag
        ' Once the game is marked Over, further play buttons are ignored, and the guard is
        ' released so later clicks are not blocked forever.
        If glGA(glData.RTSGame).Over Then
            bReady = False
            Exit Sub
        End If

        glGame(glData.RTSGame).AIPitch = False
        glGame(glData.RTSGame).AIBat = False

        InputButton(s)
        bReady = False
    End Sub

    ''' <summary>
    ''' Central dispatcher for a play tag. It records pre-play state, then routes on either a
    ''' two-letter prefix with a two-digit suffix (for example "G105" calls GoNew(5)) or a
    ''' whole-word tag such as "K" or "S+". Finally it finishes the pitch unless a fielder is still
    ''' awaited.
    ''' </summary>
    Public Sub InputButton(ByVal Tag As String)
        Dim fpAlready As Boolean = False
        ' Resets OutAss to a fresh 10-element array, indexes 0 to 9, before the new play fills it.
        ReDim glData.OutAss(9)

        glGame(glData.RTSGame).AIPitch = False
        glGame(glData.RTSGame).AIBat = False
        ' New way to see if this is a new at bat, check output
        glGame(glData.RTSGame).pitch.Over = True
        glGame(glData.RTSGame).pitch.PrevER = glGA(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).PitchStats(glGame(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).PitcherUp).r(0)
        ' An undo point is saved only when the Input flag is set, before any play fields are
        ' altered.
        If glGame(glData.RTSGame).Input Then SaveUndo()
        ' Val(Right(Tag, 2)) turns the two-digit suffix into the mapper index, so "G112" passes
        ' 12. Each mapper branch clears WaitForFielder so the closing block below runs.
        If Left(Tag, 2) = "G1" Then
            GoNew(Val(Right(Tag, 2)), False)
            glData.WaitForFielder = 0
        ElseIf Left(Tag, 2) = "G2" Then
            FONew(Val(Right(Tag, 2)), False)
            glData.WaitForFielder = 0
        ElseIf Left(Tag, 2) = "G3" Then
            G3New(Val(Right(Tag, 2)), False)
            glData.WaitForFielder = 0
        ElseIf Left(Tag, 2) = "G4" Then
            G4New(Val(Right(Tag, 2)), False)
            glData.WaitForFielder = 0
        ElseIf Left(Tag, 2) = "DP" Then ' Ground Into DP
            GDPNew(Val(Right(Tag, 2)), False)
            glData.WaitForFielder = 0
        ElseIf Left(Tag, 2) = "SB" Then ' Stolen Base
            SBNew(Val(Right(Tag, 2)))
            glData.WaitForFielder = 0
        ElseIf Left(Tag, 2) = "CS" Then ' Caught Stealing
            CSNew(Val(Right(Tag, 2)))
            glData.WaitForFielder = 0
        ElseIf Left(Tag, 2) = "PO" Then ' Pop Out
            PONew(Val(Right(Tag, 2)))
            glData.WaitForFielder = 0
        ElseIf Left(Tag, 2) = "WF" Then ' Wait For Fielder
            ' Stores the pending play type, which is nonzero for a real request, and skips
            ' finishing. The next "FR" click reaches InputFielder, which uses this value to decide
            ' the out type.
            glData.WaitForFielder = Val(Right(Tag, 2))

        ElseIf Left(Tag, 2) = "FR" Then ' FielderButton
            ' InputFielder, InputResult and InputRP each run their own closing sequence, so these
            ' branches return at once to avoid finishing the pitch twice.
            InputFielder(Val(Right(Tag, 2)))
            Exit Sub
        ElseIf Left(Tag, 2) = "ID" Then  ' Input New Result Detail
            InputResult(Val(Right(Tag, 2)))
            glData.WaitForFielder = 0
            Exit Sub
        ElseIf Left(Tag, 2) = "RP" Then ' Redo Panel
            InputRP(Val(Right(Tag, 2)))
            glData.WaitForFielder = 0
            Exit Sub
        Else

            ' BK, PB, WP, HBP, FC and CI do not reset WaitForFielder. If a WF request is still
            ' pending, the closing block is skipped for them too.
            Select Case Tag
                Case "BK"
                    Balk()
                Case "PB"
                    PassedBall()
                Case "WP"
                    WildPitch()
                Case "HBP"
                    HitByPitch(False)
                Case "FC"
                    FieldersChoice()
                    ' Result is set after FieldersChoice, which fills only base results, so the
                    ' play is labelled "Safe on Fielders Choice" by fGetPlayType.
                    glGame(glData.RTSGame).ThisPBP.Result = 18
                Case "CI"
                    NewErrorInput(10)
                Case "K"
                    StrikeOut()
                    glData.WaitForFielder = 0
                Case "BB"
                    glData.WaitForFielder = 0
                    BaseOnBalls(False)
                Case "IBB"
                    glData.WaitForFielder = 0
                    BaseOnBalls(True)
                Case "S"
                    glData.WaitForFielder = 0
                    Hit(1, 0)
                Case "S-HOLD"
                    glData.WaitForFielder = 0
                    ' Same as a plain single, except the runners on second and third get a base
                    ' result of 0, overriding whatever Hit set for them.
                    Hit(1, 0)
                    glGame(glData.RTSGame).ThisPBP.BaseResult(2) = 0
                    glGame(glData.RTSGame).ThisPBP.BaseResult(3) = 0
                Case "D"
                    glData.WaitForFielder = 0
                    Hit(2, 0)
                Case "T"
                    glData.WaitForFielder = 0
                    Hit(3, 0)
                Case "HR"
                    glData.WaitForFielder = 0
                    Hit(4, 0)
                Case "S+"
                    glData.WaitForFielder = 0
                    Hit(1, 1)
                Case "D+"
                    glData.WaitForFielder = 0
                    Hit(2, 1)
                Case "SL+"
                    glData.WaitForFielder = 0
                    Hit(1, 0)
                    ' Only the lead runner is changed. A runner on third gets 8. If third is
                    ' empty, a runner on second gets 8. Failing both, a runner on first gets 7.
                    ' For example, with runners on first and second, only second is set to 8 and
                    ' first keeps Hit's value.
                    If glGame(glData.RTSGame).Bases(3) > 0 Then
                        glGame(glData.RTSGame).ThisPBP.BaseResult(3) = 8
                    ElseIf glGame(glData.RTSGame).Bases(2) > 0 Then
                        glGame(glData.RTSGame).ThisPBP.BaseResult(2) = 8
                    ElseIf glGame(glData.RTSGame).Bases(1) > 0 Then
                        glGame(glData.RTSGame).ThisPBP.BaseResult(1) = 7
                    End If
                Case "S+B+"
                    glData.WaitForFielder = 0
                    Hit(1, 1)
                    ' After Hit(1, 1) the batter's base result is overwritten with 6.
                    glGame(glData.RTSGame).ThisPBP.BaseResult(0) = 6
                Case "PE"
                    glData.WaitForFielder = 0
                    ' The pitch is finished here in two stages. FinishPitch runs with pitch.err
                    ' False while ThrowError is set, and only afterwards is err raised and the
                    ' throw error built with runner codes 8, 7 and 6 before ErrorFinish.
                    ' NewHitEInput and InputRP cases 12 and 13 follow the same order.
                    With glGame(glData.RTSGame).ThisPBP
                        .Fielder(1) = 1
                        .ThrowError = True
                        .Result = 20
                        .BFPBatter = False
                        .ForwardBatter = False
                        glGame(glData.RTSGame).pitch.err = False
                        FinishPitch(True, False)
                        glGame(glData.RTSGame).pitch.err = True
                        .ThrowErrorFielder(1) = .Fielder(1)
                        SetUpThrowError()
                        If .ThrowBase(3) > 0 Then .ThrowBaseResult(3) = 8
                        If .ThrowBase(2) > 0 Then .ThrowBaseResult(2) = 7
                        If .ThrowBase(1) > 0 Then .ThrowBaseResult(1) = 6
                        ErrorFinish(False)
                        ' Marks the pitch as already finished so the closing block does not call
                        ' FinishPitch a second time.
                        fpAlready = True
                    End With
                Case "PK1"
                    glData.WaitForFielder = 0
                    ' StrikeOut fills the record first, and the lines after it override Result to
                    ' 25 and add a second fielder and an out. Reversing the order would let
                    ' StrikeOut overwrite them.
                    StrikeOut()
                    With glGame(glData.RTSGame).ThisPBP
                        .Result = 25
                        .Fielder(1) = 2
                        .Fielder(2) = 3
                        .Out(2) = 1
                        .BaseResult(1) = 1
                    End With
                Case "PK3"
                    glData.WaitForFielder = 0
                    With glGame(glData.RTSGame).ThisPBP
                        StrikeOut()
                        .Result = 25
                        .Fielder(1) = 2
                        .Fielder(2) = 5
                        .Out(2) = 1
                        .BaseResult(3) = 3
                    End With
            End Select
        End If
        ' The last FielderButton might change WaitForFielder to 0
        glData.InputKey = ""
        ' Finishing happens only when no fielder is awaited. For example, after a "WF" tag this
        ' block is skipped, and the pitch stays open until InputFielder calls FinishInput.
        If glData.WaitForFielder = 0 Then
            If Not fpAlready Then FinishPitch(False, False)
            PitchControl(False)
            SetForNextAction(False, False)
        End If

        ShowInput()
        ' Releases the panel lock and allows substitutions again, even when the pitch is still
        ' waiting for a fielder.
        glData.Lock = False
        glData.CanSub = True
    End Sub
    ''' <summary>
    ''' Gives the batter 5 and each runner currently on base in the play record a code by base:
    ''' first 6, second 7, third 8. Empty bases keep their previous values.
    ''' </summary>
    Public Sub FieldersChoice()
        ' Fielders choice
        With glGame(glData.RTSGame).ThisPBP
            If .Base(3) > 0 Then .BaseResult(3) = 8
            If .Base(2) > 0 Then .BaseResult(2) = 7
            If .Base(1) > 0 Then .BaseResult(1) = 6
            .BaseResult(0) = 5
        End With
    End Sub
    ''' <summary>
    ''' Applies a correction chosen from a special panel by number. Each case fills the play record
    ''' directly or through the play helpers, then the shared closing steps run. Cases 12 and 13
    ''' finish the pitch themselves and set ResultBase so FinishPitch is not repeated.
    ''' </summary>
    Public Sub InputRP(ByVal Index As Integer)
        ' User clicked on a special panel button to correct a result
        Dim NAB As Boolean = False, ResultBase As Boolean = False

        glGame(glData.RTSGame).AIPitch = False
        glGame(glData.RTSGame).AIBat = False

        With glGame(glData.RTSGame).ThisPBP
            Select Case Index
                Case 1, 2, 3
                    ' Only cases 1 to 3 save an undo point here.
                    SaveUndo()
                    .Fielder(1) = 2
                    ' WildPitch and BaseOnBalls both run, and Result 23 is then forced. The inner
                    ' Select sets only the batter's code, with case 3 adding a second fielder and
                    ' an out.
                    WildPitch()
                    BaseOnBalls(False)
                    .Result = 23
                    Select Case Index
                        Case 1
                            .BaseResult(0) = 6
                            .ForwardBatter = True
                        Case 2
                            .BaseResult(0) = 7
                            .ForwardBatter = True
                        Case 3
                            .BaseResult(0) = 3
                            .Fielder(2) = 5
                            .Out(2) = 1
                            .ForwardBatter = True
                    End Select
                Case 4, 5, 6
                    ' Same pattern with PassedBall and Result 33. Cases 5 and 6 also charge an
                    ' error to fielder 2 on both the play record and the pitch, and case 5 makes
                    ' fielder 8 the first fielder.
                    PassedBall()
                    BaseOnBalls(False)
                    .Result = 33
                    .Fielder(1) = 2
                    .ForwardBatter = True
                    Select Case Index
                        Case 4
                            .BaseResult(0) = 6
                        Case 6
                            glGame(glData.RTSGame).pitch.ErrorFielder = 2
                            .ErrorFielder = glGame(glData.RTSGame).pitch.ErrorFielder
                            glGame(glData.RTSGame).pitch.err = True
                            .BaseResult(0) = 8
                        Case 5
                            glGame(glData.RTSGame).pitch.ErrorFielder = 2
                            .ErrorFielder = glGame(glData.RTSGame).pitch.ErrorFielder
                            glGame(glData.RTSGame).pitch.err = True
                            .Fielder(1) = 8
                            .Fielder(2) = 2
                            .Out(2) = 1
                            .BaseResult(0) = 4
                    End Select
                Case 7
                    ' Records an error by fielder 2 that does not count as a batter event: both
                    ' BFPBatter and ForwardBatter are False.
                    .Result = 11
                    glGame(glData.RTSGame).pitch.err = True
                    .ErrorFielder = 2
                    glGame(glData.RTSGame).pitch.ErrorFielder = 2
                    .BFPBatter = False
                    .ForwardBatter = False
                Case 8
                    .Fielder(1) = 2
                    PassedBall()
                    ' Combines a passed ball with a strikeout, then forces Result 34 and
                    ' increments both the per-game and the total MissedOut counters.
                    AddStrikeOut()
                    .Result = 34
                    glGame(glData.RTSGame).MissedOut += 1
                    glGame(glData.RTSGame).MissedOutTot += 1
                    .BaseResult(0) = 5
                    .BFPBatter = True
                    .ForwardBatter = True
                Case 9
                    ' Sets a steal with NoSteal 1, clears Out(1) and Out(2), and records a
                    ' four-fielder sequence with Out(4) and runner code 2 on first.
                    .Steal = True
                    .Result = 17
                    .NoSteal = 1
                    .Out(1) = 0
                    .Out(2) = 0
                    .Fielder(1) = 1
                    .Fielder(2) = 3
                    .Fielder(3) = 6
                    .Fielder(4) = 3
                    .Out(4) = 1
                    .BaseResult(1) = 2
                    .BFPBatter = False
                    .ForwardBatter = False
                Case 10
                    .Result = 21
                    .Fielder(1) = 2
                    .Out(1) = 1
                    .BaseResult(0) = 1
                Case 11
                    ' CaughtStealing(1) fills the base play first, and the fields after it replace
                    ' the fielder chain and outs and give the runner on third code 8.
                    CaughtStealing(1)
                    .Fielder(1) = 2
                    .Fielder(2) = 6
                    .Fielder(3) = 3
                    .Fielder(4) = 4
                    .Out(4) = 1
                    .Out(2) = 0
                    .BaseResult(3) = 8
                    .NoSteal = 3
                    .BFPBatter = False
                    .ForwardBatter = False
                Case 12
                    .Fielder(1) = 7
                    ' FlyOut runs first, then the pitch is finished with Result temporarily 11 and
                    ' err False. Result is restored to 1 and two throw errors are built: the
                    ' outfielder's throw to third, then fielder 1's to second. Finally base
                    ' results 2 and 3 are set to -1.
                    FlyOut()
                    glGame(glData.RTSGame).pitch.ErrorFielder = .Fielder(1)
                    .ErrorFielder = glGame(glData.RTSGame).pitch.ErrorFielder
                    .ThrowError = True
                    glGame(glData.RTSGame).pitch.err = False
                    .Result = 11
                    FinishPitch(True, False)
                    .Result = 1
                    .ThrowErrorFielder(1) = .Fielder(1)
                    SetUpThrowError()
                    .ThrowBaseResult(3) = 8
                    glGame(glData.RTSGame).pitch.ErrorFielder = 1
                    .ErrorFielder = glGame(glData.RTSGame).pitch.ErrorFielder
                    glGame(glData.RTSGame).pitch.err = True
                    .ThrowErrorFielder(2) = 1
                    .ThrowBaseResult(2) = 8
                    ErrorFinish(False)
                    .BaseResult(2) = -1
                    .BaseResult(3) = -1
                    ' FinishPitch has already run in this case, so the closing FinishPitch is
                    ' skipped.
                    ResultBase = True
                Case 13
                    .Fielder(1) = 9
                    FlyOut()
                    glGame(glData.RTSGame).pitch.ErrorFielder = .Fielder(1)
                    .ErrorFielder = glGame(glData.RTSGame).pitch.ErrorFielder
                    .ThrowError = True
                    glGame(glData.RTSGame).pitch.err = False
                    .Result = 11
                    FinishPitch(True, False)
                    .Result = 1
                    .ThrowErrorFielder(1) = .Fielder(1)
                    SetUpThrowError()
                    .ThrowBaseResult(3) = 8
                    glGame(glData.RTSGame).pitch.ErrorFielder = 1
                    .ErrorFielder = glGame(glData.RTSGame).pitch.ErrorFielder
                    glGame(glData.RTSGame).pitch.err = True
                    .ThrowErrorFielder(2) = 1
                    .ThrowBaseResult(2) = 8
                    ErrorFinish(False)
                    .BaseResult(2) = -1
                    .BaseResult(3) = -1
                    ResultBase = True
                Case 14
                    .Result = 26
                    .BaseResult(0) = 1
                    .Fielder(1) = 2
                    .Out(1) = 1
                Case 15
                    ' Encodes the inning and batting side into Called. For example, inn_2020 = 7
                    ' with Bat = 1 gives 107. Left-on-base is added only while fewer than three
                    ' outs are recorded, and the game is marked Over.
                    glGA(glData.RTSGame).Called = glGA(glData.RTSGame).inn_2020 + glGame(glData.RTSGame).Bat * 100
                    If glGame(glData.RTSGame).Outs < 3 Then AddCalledLOB()
                    glGA(glData.RTSGame).Over = True
                    glGame(glData.RTSGame).pitch.HoldBase = True
                    .BFPBatter = False
                    .ForwardBatter = False
                Case 16
                    ' A single with the runner from second given 6. NAB is passed to the closing
                    ' FinishPitch, and only this case sets it.
                    Hit(1, 0)
                    glGame(glData.RTSGame).ThisPBP.BaseResult(2) = 6
                    NAB = True
                Case 99
                    ' Same as the "S-HOLD" tag: a single with second and third reset to 0.
                    Hit(1, 0)
                    glGame(glData.RTSGame).ThisPBP.BaseResult(2) = 0
                    glGame(glData.RTSGame).ThisPBP.BaseResult(3) = 0
            End Select
        End With
        If Not ResultBase Then FinishPitch(False, NAB)
        ' HoldRunners is cleared for every correction before the next action is prepared.
        glGame(glData.RTSGame).HoldRunners = 0
        NAB = True
        PitchControl(False)
        SetForNextAction(False, False)
        ShowInput()
        glData.Lock = False
        glData.CanSub = True
    End Sub

    ''' <summary>
    ''' Completes a play after a fielder button. The fielder is stored as Fielder(1) first, so every
    ''' branch's helper can use it. The value of WaitForFielder chooses the out or error type.
    ''' Returns whether the pitch was already finished inside.
    ''' </summary>
    Public Function InputFielder(ByVal iPos As Integer) As Boolean
        Dim ResultBase As Boolean = False
        glGame(glData.RTSGame).ThisPBP.Fielder(1) = iPos
        glGame(glData.RTSGame).AIPitch = False
        glGame(glData.RTSGame).AIBat = False
        Select Case glData.WaitForFielder
            ' With no pending request, the position alone decides: 1 to 6 makes a pop out and
            ' anything else a fly out. For example, iPos 8 gives FlyOut.
            Case 0
                ' Inputing Pop Out
                Select Case iPos
                    Case 1 To 6 ' Pop Out
                        PopOut()
                    Case Else ' Fly Out
                        FlyOut()
                End Select
            Case 1
                ' Inputing FO
                FlyOut()
            Case 2
                FoulOut()
            Case 3
                LineOut()
            Case 4
                ' PO
                PopOut()
            Case 10
                ' For request 10, only an outfield position produces a fly out with the runner
                ' from third given code 8. Positions 1 to 6 record the fielder and nothing else.
                If iPos > 6 Then
                    FlyOut()
                    glGame(glData.RTSGame).ThisPBP.BaseResult(3) = 8
                End If
            Case 5
                ' Error on ground or 3rd
                NewErrorInput(iPos)
            Case 7
                ' Hit Error Position
                NewHitEInput()
                ResultBase = True
            Case 6
                ' DP Error
                With glGame(glData.RTSGame).ThisPBP
                    ' A double-play error: the batter gets 6, runners on third and second get 8,
                    ' the runner on first gets 7, and the error goes to the chosen fielder.
                    .BaseResult(0) = 6
                    If .Base(3) > 0 Then .BaseResult(3) = 8
                    If .Base(2) > 0 Then .BaseResult(2) = 8
                    If .Base(1) > 0 Then .BaseResult(1) = 7
                    .Result = 11
                    .ErrorFielder = .Fielder(1)
                    glGame(glData.RTSGame).pitch.ErrorFielder = .Fielder(1)
                    glGame(glData.RTSGame).pitch.err = True
                End With
            Case 8
                ' Bunt out
                With glGame(glData.RTSGame).ThisPBP
                    .Bunt = True
                    .Result = 6
                    .BaseResult(0) = 1
                    .Fielder(2) = 3
                    .Out(2) = 1
                    ' A bunt out with first base covered by fielder 3. Runners are advanced only
                    ' when the game has fewer than two outs.
                    If glGame(glData.RTSGame).Outs < 2 Then AdvanceRunnersChartBook(1)
                End With
            Case 9
                ' Bunt Error
                With glGame(glData.RTSGame).ThisPBP
                    .Bunt = True
                    .Result = 11
                    glGame(glData.RTSGame).pitch.err = True
                    .BaseResult(0) = 5
                    .ErrorFielder = .Fielder(1)
                    glGame(glData.RTSGame).pitch.ErrorFielder = .Fielder(1)
                    ' A bunt error advances runners regardless of the out count.
                    AdvanceRunnersChartBook(1)
                End With
        End Select
        ' FinishInput resets WaitForFielder to 0, so the request is consumed whatever the branch
        ' was.
        FinishInput(ResultBase)
        Return ResultBase
    End Function

    ''' <summary>
    ''' Index 10 is charged to fielder 2 with Result 99. Any other index becomes the erring fielder
    ''' with Result 11. In both cases the batter gets 5 and occupied bases get 8, 7 and 6.
    ''' </summary>
    Public Sub NewErrorInput(ByVal Index As Integer)
        ' Map error inputs to slots
        ' 1-9 => E1-9, 10 => CI
        glGame(glData.RTSGame).AIPitch = False
        glGame(glData.RTSGame).AIBat = False
        With glGame(glData.RTSGame).ThisPBP
            If Index = 10 Then
                .Fielder(1) = 2
            Else
                .Fielder(1) = Index
            End If
            .ErrorFielder = .Fielder(1)
            glGame(glData.RTSGame).pitch.ErrorFielder = .Fielder(1)
            glGame(glData.RTSGame).pitch.err = True
            .BaseResult(0) = 5
            If .Base(3) > 0 Then .BaseResult(3) = 8
            If .Base(2) > 0 Then .BaseResult(2) = 7
            If .Base(1) > 0 Then .BaseResult(1) = 6
            If Index = 10 Then .Result = 99 Else .Result = 11
        End With
    End Sub

    ''' <summary>
    ''' Records a single followed by a throwing error by the fielder already stored in Fielder(1).
    ''' FinishPitch runs here with err False before the throw error is set up, so callers must not
    ''' finish the pitch again.
    ''' </summary>
    Public Sub NewHitEInput()

        glGame(glData.RTSGame).AIPitch = False
        glGame(glData.RTSGame).AIBat = False

        With glGame(glData.RTSGame).ThisPBP
            Hit(1, 0)
            glGame(glData.RTSGame).pitch.ErrorFielder = .Fielder(1)
            .ErrorFielder = .Fielder(1)
            .ThrowError = True
            glGame(glData.RTSGame).pitch.err = False
            FinishPitch(True, False)
            glGame(glData.RTSGame).pitch.err = True
            SetUpThrowError()
            .ThrowErrorFielder(1) = .Fielder(1)
            If .ThrowBase(3) > 0 Then .ThrowBaseResult(3) = 8
            If .ThrowBase(2) > 0 Then .ThrowBaseResult(2) = 7
            If .ThrowBase(1) > 0 Then .ThrowBaseResult(1) = 6
            ErrorFinish(False)
        End With
    End Sub

    ''' <summary>
    ''' Index picks the steal. 1 to 3 move the runner from that base. 4 is a steal of third with a
    ''' trailing runner from first. 5 is a steal of home with the runners from second and first
    ''' following. Trailing runners are checked against glGame.Bases, the live bases, not the play
    ''' record. Other indexes set only Result and Steal.
    ''' </summary>
    Public Sub SBNew(ByVal Index As Integer)
        ' Stolen base. Set up string based on current situation.
        ' Map StealResult OK codes

        glGame(glData.RTSGame).AIPitch = False
        glGame(glData.RTSGame).AIBat = False
        With glGame(glData.RTSGame).ThisPBP
            .Result = 17
            .Steal = True
            ' Determine which base the runner is stealing
            Select Case Index
                Case 1
                    .BaseResult(1) = 6
                Case 2
                    .BaseResult(2) = 7
                Case 3
                    .BaseResult(3) = 8
                Case 4
                    .BaseResult(2) = 7
                    If glGame(glData.RTSGame).Bases(1) > 0 Then .BaseResult(1) = 6
                Case 5
                    .BaseResult(3) = 8
                    If glGame(glData.RTSGame).Bases(2) > 0 Then .BaseResult(2) = 7
                    If glGame(glData.RTSGame).Bases(1) > 0 Then .BaseResult(1) = 6
            End Select
        End With
    End Sub

    Public Sub CSNew(ByVal Index As Integer)
        ' Map CSResults fielder code (1-4)
        glGame(glData.RTSGame).AIPitch = False
        glGame(glData.RTSGame).AIBat = False
        With glGame(glData.RTSGame).ThisPBP
            .Result = 17
            .Steal = True
            Select Case Index
                Case 4
                    ' A runner caught at home with a single out credited to fielder 2. The other
                    ' cases record a throw by fielder 2 and put Out(2) at 2, while Out(1) is not
                    ' set here.
                    .BaseResult(3) = 4
                    .Fielder(1) = 2
                    .Out(1) = 1
                Case 1
                    .BaseResult(1) = 2
                    .Fielder(1) = 2
                    .Fielder(2) = 4
                    .Out(2) = 2
                Case 2
                    .BaseResult(1) = 2
                    .Fielder(1) = 2
                    .Fielder(2) = 6
                    .Out(2) = 2
                Case 3
                    .BaseResult(2) = 3
                    .Fielder(1) = 2
                    .Fielder(2) = 5
                    .Out(2) = 2
            End Select
        End With
    End Sub

    ''' <summary>
    ''' For indexes 1 to 9, 11 to 15 and 17 to 19, each of the three digit strings is read at
    ''' position Index to give up to three fielders. For example, Index 4 gives 3, 2 and 3.
    ''' Fielder(2) = 2 puts a runner out at home with code 4, and Out(2) and Out(3) are credited.
    ''' Index 8 gives 4, 3 and 0: the runner on first gets code 2, and Out(1) and Out(2) are
    ''' credited.
    ''' </summary>
    Public Sub GDPNew(ByVal Index As Integer, Optional ByVal Finish As Boolean = False)
        ' Map GDPResults codes
        glGame(glData.RTSGame).AIPitch = False
        glGame(glData.RTSGame).AIBat = False
        With glGame(glData.RTSGame).ThisPBP
            Select Case Index
                Case 1 To 9, 11 To 15, 17 To 19
                    .Fielder(1) = Val(Mid("1113334444556666789", Index, 1))
                    .Fielder(2) = Val(Mid("2462462366242436444", Index, 1))
                    .Fielder(3) = Val(Mid("3333333030333300333", Index, 1))
                    Select Case .Fielder(2)
                        Case 2
                            .BaseResult(3) = 4
                        Case 3, 4, 6
                            .BaseResult(1) = 2
                        Case Else
                            ' Fielder 5 or 7
                    End Select
                    .BaseResult(0) = 1
                    If .Fielder(2) = 3 Then
                        .Out(1) = 1
                        .Out(2) = 1
                    Else
                        .Out(2) = 1
                        .Out(3) = 1
                    End If
                    .Result = 6
                    ' Here .Outs is the play record's out count, so runners advance only when it
                    ' is 0.
                    If .Outs = 0 Then AdvanceRunnersChartBook(1)
                Case 16
                    ' Indexes 16 and 10 are line-out doubles: the line drive goes to 6 or 4, with
                    ' the runner on second put out by the other middle infielder.
                    .Fielder(1) = 6
                    LineOut()
                    .Fielder(2) = 4
                    .BaseResult(2) = 2
                    .Out(2) = 1
                Case 10
                    .Fielder(1) = 4
                    LineOut()
                    .Fielder(2) = 6
                    .BaseResult(2) = 2
                    .Out(2) = 1

            End Select
        End With
        ' The mappers finish only when asked to. InputButton passes False and finishes on its own.
        If Finish Then FinishInput(False)
    End Sub

    ''' <summary>
    ''' Select Case takes the first matching branch, so indexes 1 to 8 use the first pair of strings
    ''' and only 9 to 11 reach the second branch. For example, Index 2 gives fielders 3 and 1 with
    ''' Out(2). Index 10 gives 5 and 0 with Out(1). Index 13 gives 2 and 0 with Out(1).
    ''' </summary>
    Public Sub GoNew(ByVal Index As Integer, Optional ByVal Finish As Boolean = False)
        ' Map GOResults to codes using Ground Out codes
        glGame(glData.RTSGame).AIPitch = False
        glGame(glData.RTSGame).AIBat = False
        With glGame(glData.RTSGame).ThisPBP
            Select Case Index
                Case 1 To 8
                    .Fielder(1) = Val(Mid("13123456", Index, 1))
                    .Fielder(2) = Val(Mid("01330333", Index, 1))
                    .BaseResult(0) = 1
                    If .Fielder(2) = 0 Then
                        .Out(1) = 1
                    Else
                        .Out(2) = 1
                    End If

                Case 6 To 11
                    .Fielder(1) = Val(Mid("123456", Index - 5, 1))
                    .Fielder(2) = Val(Mid("555505", Index - 5, 1))
                    .BaseResult(2) = 3
                    .BaseResult(0) = 5
                    If Index = 10 Then
                        .Out(1) = 1
                    Else
                        .Out(2) = 1
                    End If

                Case 12 To 17
                    .Fielder(1) = Val(Mid("123456", Index - 11, 1))
                    .Fielder(2) = Val(Mid("202222", Index - 11, 1))
                    .BaseResult(3) = 4
                    .BaseResult(0) = 5
                    If Index = 13 Then
                        .Out(1) = 1
                    Else
                        .Out(2) = 1
                    End If

                Case 18
                    .Fielder(1) = 1
                    .BaseResult(0) = 1
                    .Out(1) = 1
                Case 19
                    .Fielder(1) = 1
                    .Fielder(2) = 3
                    .BaseResult(0) = 1
                    .Out(2) = 1
            End Select
            ' Result 6 is set even for an index outside every branch. Runners advance only while
            ' the play record shows fewer than two outs.
            .Result = 6
            If .Outs < 2 Then AdvanceRunnersChartBook(1)
        End With
        If Finish Then FinishInput(False)
    End Sub
    ''' <summary>
    ''' Index must be at least 1, because Mid raises an error for a start below 1. Above 12 it
    ''' yields an empty string, which Val turns into 0. Index 4 gives fielders 4 and 4, so the out
    ''' goes to the single fielder. Index 10 gives 4 and 6, so Out(2) is credited.
    ''' </summary>
    Public Sub FONew(ByVal Index As Integer, Optional ByVal Finish As Boolean = False)
        ' Map FO Codes to 1 to 12
        glGame(glData.RTSGame).AIPitch = False
        glGame(glData.RTSGame).AIBat = False
        With glGame(glData.RTSGame).ThisPBP
            .Fielder(1) = Val(Mid("123456123456", Index, 1))
            .Fielder(2) = Val(Mid("444444666666", Index, 1))
            .BaseResult(0) = 5
            .BaseResult(1) = 2
            If .Fielder(1) = .Fielder(2) Then
                .Out(1) = 1
            Else
                .Out(2) = 1
            End If
            .Result = 6
            If .Outs < 2 Then AdvanceRunnersChartBook(1)
        End With
        If Finish Then FinishInput(False)
    End Sub
    ''' <summary>
    ''' The second fielder is always 5, and the runner on second gets code 3. Index 5 makes both
    ''' fielders 5, so Out(1) is credited instead of Out(2).
    ''' </summary>
    Public Sub G3New(ByVal Index As Integer, Optional ByVal Finish As Boolean = False)
        ' Map G3 Codes to 1 to 6
        glGame(glData.RTSGame).AIPitch = False
        glGame(glData.RTSGame).AIBat = False
        With glGame(glData.RTSGame).ThisPBP
            .Fielder(1) = Val(Mid("123456", Index, 1))
            .Fielder(2) = Val(Mid("555555", Index, 1))
            .BaseResult(0) = 5
            .BaseResult(2) = 3
            If .Fielder(1) = .Fielder(2) Then
                .Out(1) = 1
            Else
                .Out(2) = 1
            End If
            .Result = 6
            If .Outs < 2 Then AdvanceRunnersChartBook(1)
        End With
        If Finish Then FinishInput(False)
    End Sub
    ''' <summary>
    ''' Shared closing sequence. Block skips FinishPitch when the caller has already finished the
    ''' pitch. WaitForFielder is cleared after SetForNextAction, and the panel is then redrawn and
    ''' unlocked.
    ''' </summary>
    Public Sub FinishInput(Optional ByVal Block As Boolean = False)
        glGame(glData.RTSGame).AIPitch = False
        glGame(glData.RTSGame).AIBat = False
        glData.InputKey = ""
        If Not Block Then FinishPitch(False, False)
        PitchControl(False)
        SetForNextAction(False, False)
        glData.WaitForFielder = 0
        ShowInput()
        glData.Lock = False
        glData.CanSub = True
    End Sub
    ''' <summary>
    ''' The second fielder is always 2, and the runner on third gets code 4. Index 2 makes both
    ''' fielders 2, so only Out(1) is credited.
    ''' </summary>
    Public Sub G4New(ByVal Index As Integer, Optional ByVal Finish As Boolean = False)
        ' Map G4 Codes to 1 to 6
        glGame(glData.RTSGame).AIPitch = False
        glGame(glData.RTSGame).AIBat = False
        With glGame(glData.RTSGame).ThisPBP
            .Fielder(1) = Val(Mid("123456", Index, 1))
            .Fielder(2) = Val(Mid("222222", Index, 1))
            .BaseResult(0) = 5
            .BaseResult(3) = 4
            If .Fielder(1) = .Fielder(2) Then
                .Out(1) = 1
            Else
                .Out(2) = 1
            End If
            .Result = 6
            If .Outs < 2 Then AdvanceRunnersChartBook(1)
        End With
        If Finish Then FinishInput(False)
    End Sub

    ''' <summary>
    ''' Reads two fielders from the four-entry strings: Index 1 gives 1 and 3, 2 gives 1 and 6, 3
    ''' gives 1 and 5, 4 gives 2 and 3. Result is set to 20 with Out(2), and the play is not counted
    ''' as a batter event. Indexes 1 and 4 both mark the runner on first.
    ''' </summary>
    Public Sub PONew(ByVal Index As Integer)
        ' Map POResults to POResults
        glGame(glData.RTSGame).AIPitch = False
        glGame(glData.RTSGame).AIBat = False
        With glGame(glData.RTSGame).ThisPBP
            .Fielder(1) = Val(Mid("1112", Index, 1))
            .Fielder(2) = Val(Mid("3653", Index, 1))
            .Result = 20
            .Out(2) = 1
            .BFPBatter = False
            .ForwardBatter = False

            Select Case Index
                Case 1
                    .BaseResult(1) = 1
                Case 2
                    .BaseResult(2) = 2
                Case 3
                    .BaseResult(3) = 3
                Case 4
                    .BaseResult(1) = 1
            End Select
        End With

    End Sub

End Module
