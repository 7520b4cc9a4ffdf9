''' <summary>
''' Turns a chosen play result into entries on the shared play-by-play record
''' `glGame(glData.RTSGame).ThisPBP`, and builds and checks two option grids held in `glData`.
''' `InputSO` holds base-runner movement, with the from-base as the row (0 is the batter) and the
''' to-base as the column (4 is home); `InputF` holds fielder picks. `InputResult` is the entry
''' point: it records the scoring type and the forced-out flag, then calls `ShowBaseResults(True)`
''' to clear the grids, then `SetInitialBaseOptions` to seed defaults, then `ShowBaseResults(False)`
''' and `ShowInput`. `ShowBaseResults` calls `SetDetailChecks`, which first calls `SetInputMovement`
''' to copy the grids into the record; each method then reads or writes the Throw fields instead of
''' the plain ones whenever `ThrowError` is set. The grids must be re-dimensioned before defaults
''' are written, because re-dimensioning wipes them.
''' </summary>
Module Display_Input_Detail
    ''' <summary>
    ''' ID is a 1-based position in the code list below, so it must be 1 to 14; for example ID 1
    ''' gives "S" and ID 14 gives "E".
    ''' </summary>
    Sub InputResult(ByVal ID As Integer)
        Dim YearOptions() As String
        'S = 1, D = 2, T = 3, FC = 4, F = 5, FO = 6, L = 7, P = 8, G = 9, K = 10, SB = 11, WP = 12, PB = 13, E = 14
        YearOptions = Split("S*D*T*FC*F*FO*L*P*G*K*SB*WP*PB*E", "*")
        ' For example, ID 4 gives index 3, which is "FC".
        Dim strSelect As String = YearOptions(ID - 1)
        Dim pbp As c_PBP = glGame(glData.RTSGame).ThisPBP
        ' Reset on every call so that only F, K, FO, L and P turn it on; it decides below whether
        ' the batter is forced out at first.
        glData.InputForceUNA = False
        Select Case strSelect
            Case "F"
                FlyOut()
                ' InputScoring is the value that SetInitialBaseOptions and ShowBaseResults branch
                ' on; F and K share type 1 and are treated alike after this point.
                glData.InputScoring = 1 'kinput
                glData.InputForceUNA = True
            Case "K"
                StrikeOut()
                glData.InputScoring = 1 'kinput
                glData.InputForceUNA = True
            Case "FO"
                FoulOut()
                glData.InputScoring = 2 'kinput
                glData.InputForceUNA = True
            Case "G"
                glData.InputScoring = 3
                GroundOut()
            Case "L"
                glData.InputScoring = 4
                glData.InputForceUNA = True
                LineOut()
            Case "P"
                glData.InputScoring = 5
                glData.InputForceUNA = True
                PopOut()
            Case "S"
                glData.InputScoring = 6
                Hit(1, 0)
            Case "WP"
                WildPitch()
                ' Each occupied base gets the code for the next base (to-base plus 4, as
                ' SetInputMovement encodes it): 6 means first to second, 7 means second to third,
                ' and 8 means third to home.
                pbp.Result = 16
                glData.InputScoring = 12
                If glGame(glData.RTSGame).Bases(1) > 0 Then pbp.BaseResult(1) = 6
                If glGame(glData.RTSGame).Bases(2) > 0 Then pbp.BaseResult(2) = 7
                If glGame(glData.RTSGame).Bases(3) > 0 Then pbp.BaseResult(3) = 8
            Case "PB"
                PassedBall()
                pbp.Result = 15
                glData.InputScoring = 15
                If glGame(glData.RTSGame).Bases(1) > 0 Then pbp.BaseResult(1) = 6
                If glGame(glData.RTSGame).Bases(2) > 0 Then pbp.BaseResult(2) = 7
                If glGame(glData.RTSGame).Bases(3) > 0 Then pbp.BaseResult(3) = 8
            Case "D"
                glData.InputScoring = 7
                Hit(2, 0)
            Case "T"
                glData.InputScoring = 8
                Hit(3, 0)
            Case "E"
                glData.InputScoring = 9
                ' The pitch is flagged as an error, and batter code 5 (base 1 plus 4) puts the
                ' batter on first.
                glGame(glData.RTSGame).pitch.err = True
                pbp.Result = 11
                pbp.BaseResult(0) = 5
            Case "SB"
                glData.InputScoring = 10
                pbp.Result = 17
                ' With Result 17 and scoring type 10, ShowBaseResults hides the batter row.
                pbp.Steal = True
            Case "FC"
                glData.InputScoring = 11
                pbp.Result = 18
                ' As with an error, the batter starts on first (code 5).
                pbp.BaseResult(0) = 5
        End Select

        ' Cleared whatever result was chosen.
        pbp.Bunt = False
        ' Only this local reference is dropped; the record itself stays on glGame.
        pbp = Nothing

        ' With True, the grids are re-dimensioned and so cleared, so this call must come before
        ' any grid write below or those writes would be lost.
        ShowBaseResults(True)

        'make sure UNA is forced if necessary (ffo with a runner on first)
        'this must be done before the initial options are set, so that they can match up with scoring type
        If glData.InputForceUNA Then
            ' In InputSO, value 2 means out at that column's base, so the batter is out at first;
            ' InputF row 10 lies outside the fielder rows 1 to 9 that SetInputMovement scans.
            glData.InputSO(0, 1) = 2
            glData.InputF(10, 1) = 1
            glData.InputUNA = True
        End If

        'set initial rockets so it isn't so tedious
        SetInitialBaseOptions()
        ' With False, the grids are not cleared, so the defaults just written survive while
        ' movement and checks are recomputed.
        ShowBaseResults(False)
        ShowInput()
    End Sub

    ''' <summary>
    ''' In InputSO, cell value 1 means the runner reaches that base and 2 means out there;
    ''' SetInputMovement has no case for value 4, so a cell set to 4 never writes a result.
    ''' </summary>
    Sub SetInitialBaseOptions()
        'F = frozen, 1 = one out, SO = standard options

        If glGame(glData.RTSGame).ThisPBP.Result = 2 Then 'sac bunt
            ' The record's first fielder is cleared here, but the mark at InputF(2, 1) means the
            ' next SetInputMovement pass sets Fielder(1) to 2.
            glGame(glData.RTSGame).ThisPBP.Fielder(1) = 0
            glData.InputF(2, 1) = 1
        End If

        ' Rows 0 and 10 of InputF are not scanned by SetInputMovement, which reads only rows 1 to
        ' 9.
        glData.InputF(0, 1) = 4
        glData.InputF(0, 3) = 4
        glData.InputF(10, 2) = 4
        glData.InputF(10, 3) = 4
        ' When the out is forced, every batter column except column 1 is set to 4, leaving only
        ' the out at first that InputResult set.
        If glData.InputForceUNA Then
            glData.InputSO(0, 0) = 4
            glData.InputSO(0, 2) = 4
            glData.InputSO(0, 3) = 4
            glData.InputSO(0, 4) = 4
        End If

        Select Case glData.InputScoring
            Case -1 'error

                glData.InputSO(1, 0) = 4
                glData.InputSO(2, 0) = 4
                glData.InputSO(3, 0) = 4
                glData.InputSO(0, 1) = 1
                If glGame(glData.RTSGame).ThisPBP.ThrowBase(3) > 0 Then glData.InputSO(3, 4) = 1
                If glGame(glData.RTSGame).ThisPBP.ThrowBase(2) > 0 Then glData.InputSO(2, 3) = 1
                If glGame(glData.RTSGame).ThisPBP.ThrowBase(1) > 0 Then glData.InputSO(1, 2) = 1
            ' These scoring types set only the batter's stay-at-home cell (0, 0) to 4.
            Case 3,
                6,
                9,
                11 'ground/line out/sto/fc
                glData.InputSO(0, 0) = 4
            ' A double also sets 4 on the first runner's column 0; a triple extends this to the
            ' second runner.
            Case 7 'double
                glData.InputSO(0, 0) = 4
                glData.InputSO(1, 0) = 4
            Case 8 'triple
                glData.InputSO(0, 0) = 4
                glData.InputSO(1, 0) = 4
                glData.InputSO(2, 0) = 4
        End Select

        'options like bad hop/k and sac fly out
        Select Case glData.InputScoring
            Case 3 'ground/line out/sto/fc
                glData.InputSO(0, 1) = 2
            Case 9 'error
                glData.InputSO(0, 1) = 1
                If glGame(glData.RTSGame).Bases(3) > 0 Then glData.InputSO(3, 4) = 1
                If glGame(glData.RTSGame).Bases(2) > 0 Then glData.InputSO(2, 3) = 1
                If glGame(glData.RTSGame).Bases(1) > 0 Then glData.InputSO(1, 2) = 1
            Case 12, 15 'wp/pb
                If glGame(glData.RTSGame).Bases(3) > 0 Then glData.InputSO(3, 4) = 1
                If glGame(glData.RTSGame).Bases(2) > 0 Then glData.InputSO(2, 3) = 1
                If glGame(glData.RTSGame).Bases(1) > 0 Then glData.InputSO(1, 2) = 1
            Case 6 'single
                glData.InputSO(1, 0) = 4
                glData.InputSO(2, 0) = 4
                glData.InputSO(3, 0) = 4
                glData.InputSO(0, 1) = 1
                If glGame(glData.RTSGame).Bases(3) > 0 Then glData.InputSO(3, 4) = 1
                If glGame(glData.RTSGame).Bases(2) > 0 Then glData.InputSO(2, 3) = 1
                If glGame(glData.RTSGame).Bases(1) > 0 Then glData.InputSO(1, 2) = 1
            ' On a double, runners from second and third go home and the runner from first goes to
            ' third.
            Case 7 'double
                glData.InputSO(1, 0) = 4
                glData.InputSO(2, 0) = 4
                glData.InputSO(3, 0) = 4
                glData.InputSO(0, 2) = 1
                If glGame(glData.RTSGame).Bases(3) > 0 Then glData.InputSO(3, 4) = 1
                If glGame(glData.RTSGame).Bases(2) > 0 Then glData.InputSO(2, 4) = 1
                If glGame(glData.RTSGame).Bases(1) > 0 Then glData.InputSO(1, 3) = 1
            ' Only forced runners advance: the chain stops at the first empty base, so with
            ' runners on first and third only (1, 2) is set and the runner on third holds.
            Case 11 'fc
                glData.InputSO(0, 1) = 1
                If glGame(glData.RTSGame).Bases(1) > 0 Then
                    glData.InputSO(1, 2) = 1
                    If glGame(glData.RTSGame).Bases(2) > 0 Then
                        glData.InputSO(2, 3) = 1
                        If glGame(glData.RTSGame).Bases(3) > 0 Then
                            glData.InputSO(3, 4) = 1
                        End If
                    End If
                End If
            ' On a triple, every runner on base is sent home.
            Case 8 'triple
                glData.InputSO(0, 3) = 1
                glData.InputSO(1, 0) = 4
                glData.InputSO(2, 0) = 4
                glData.InputSO(3, 0) = 4
                If glGame(glData.RTSGame).Bases(3) > 0 Then glData.InputSO(3, 4) = 1
                If glGame(glData.RTSGame).Bases(2) > 0 Then glData.InputSO(2, 4) = 1
                If glGame(glData.RTSGame).Bases(1) > 0 Then glData.InputSO(1, 4) = 1
        End Select

        ' The stay-on-own-base cell is set to 4 for runners 1 to 3 whatever the result.
        glData.InputSO(1, 1) = 4
        glData.InputSO(2, 2) = 4
        glData.InputSO(3, 3) = 4
    End Sub

    ''' <summary>
    ''' With bFirst set, it clears the grids and pre-sets some cells; on every call it then runs
    ''' SetDetailChecks and adds a check on runner order.
    ''' </summary>
    Sub ShowBaseResults(ByVal bFirst As Boolean)

        glData.InputShowBatter = True

        'set if there is a screw up, eg logic error
        Dim blnError As Boolean = False

        Dim pbp As c_PBP = glGame(glData.RTSGame).ThisPBP

        If bFirst Then
            ' ReDim without Preserve makes new zeroed arrays, InputSO 0–4 by 0–4 and InputF 0–10
            ' by 0–3, which wipes any earlier picks.
            ReDim glData.InputSO(4, 4)
            ReDim glData.InputF(10, 3)

            If pbp.Result = 17 Or
                glData.InputScoring = 10 Or
                glData.InputScoring = 12 Or
                glData.InputScoring = 15 Then

                ' On steals, wild pitches and passed balls only runners move, so the batter row is
                ' hidden.
                glData.InputShowBatter = False
            End If

            'only show runner if movement is showing
            If pbp.ThrowError Then glData.InputShowBatter = False

            ' For the runner on third, columns 1 and 2 are set to 4; for the runner on second,
            ' column 1 is set to 4.
            For intCount As Integer = 0 To 3
                Dim intRunner As Integer = glGame(glData.RTSGame).Bases(intCount)
                If pbp.ThrowError Then intRunner = pbp.ThrowBase(intCount)

                If intCount = 3 Then
                    glData.InputSO(3, 1) = 4
                    glData.InputSO(3, 2) = 4
                    'remove outs due to doubles at third
                ElseIf intCount = 2 Then
                    glData.InputSO(2, 1) = 4
                Else
                End If
            Next
        End If

        ' This refreshes the record and InputErrorS before the order checks below add to it.
        SetDetailChecks()

        ' Result codes: 0 means none, 1 to 4 means out at that base, and 5 to 8 means reaching
        ' base 1 to 4. A runner who has no result or holds his base blocks anyone behind him from
        ' reaching it; for example, if the runner on first holds (5), a batter code of 5 or more
        ' makes 5 > 4 and sets the error.
        If pbp.ThrowError = False Then
            'any overthrow/>3
            If glGame(glData.RTSGame).Bases(1) > 0 Then
                If pbp.BaseResult(1) = 0 Or pbp.BaseResult(1) = 5 Then
                    If pbp.BaseResult(0) > 4 Then blnError = True
                End If
            End If
            If glGame(glData.RTSGame).Bases(2) > 0 Then
                If pbp.BaseResult(2) = 0 Or pbp.BaseResult(2) = 6 Then
                    If pbp.BaseResult(0) > 5 Then blnError = True
                    If pbp.BaseResult(1) > 5 Then blnError = True
                End If
            End If
            If glGame(glData.RTSGame).Bases(3) > 0 Then
                If pbp.BaseResult(3) = 0 Or pbp.BaseResult(3) = 7 Then
                    If glGame(glData.RTSGame).ThisPBP.BaseResult(0) > 6 Then blnError = True
                    If pbp.BaseResult(1) > 6 Then blnError = True
                    If pbp.BaseResult(2) > 6 Then blnError = True
                End If
            End If
        Else
            If glGame(glData.RTSGame).Bases(1) > 0 Then
                If pbp.ThrowBaseResult(1) = 0 Or pbp.ThrowBaseResult(1) = 5 Then
                    If pbp.ThrowBaseResult(0) > 4 Then blnError = True
                End If
            End If
            If glGame(glData.RTSGame).Bases(2) > 0 Then
                If pbp.ThrowBaseResult(2) = 0 Or pbp.ThrowBaseResult(2) = 6 Then
                    If pbp.ThrowBaseResult(0) > 5 Then blnError = True
                    If pbp.ThrowBaseResult(1) > 5 Then blnError = True
                End If
            End If
            If glGame(glData.RTSGame).Bases(3) > 0 Then
                If pbp.ThrowBaseResult(3) = 0 Or pbp.ThrowBaseResult(3) = 7 Then
                    If pbp.ThrowBaseResult(0) > 6 Then blnError = True
                    If pbp.ThrowBaseResult(1) > 6 Then blnError = True
                    If pbp.ThrowBaseResult(2) > 6 Then blnError = True
                End If
            End If
        End If

        ' A trailing runner may not end on or past a base that a lead runner reaches short of
        ' home; for example, the runner from first at second (6) and the batter at second (6) give
        ' 6 >= 6 and an error. Out codes 1 to 4 are below 5 and so never trip this check, and code
        ' 8 is left out so that several runners can score.
        If pbp.ThrowError = False Then
            If glGame(glData.RTSGame).Bases(1) > 0 Then
                If pbp.BaseResult(1) > 4 And pbp.BaseResult(1) < 8 Then 'b,r but < r2
                    If pbp.BaseResult(0) >= pbp.BaseResult(1) Then blnError = True
                End If
            End If
            If glGame(glData.RTSGame).Bases(2) > 0 Then
                If pbp.BaseResult(2) > 4 And pbp.BaseResult(2) < 8 Then 'b,r2 >= b
                    If pbp.BaseResult(0) >= pbp.BaseResult(2) Then blnError = True
                    If pbp.BaseResult(1) >= pbp.BaseResult(2) Then blnError = True
                End If
            End If
            If glGame(glData.RTSGame).Bases(3) > 0 Then
                If pbp.BaseResult(3) > 4 And pbp.BaseResult(3) < 8 Then 'b,r3 > b,r,r2
                    If pbp.BaseResult(0) >= pbp.BaseResult(3) Then blnError = True
                    If pbp.BaseResult(1) >= pbp.BaseResult(3) Then blnError = True
                    If pbp.BaseResult(2) >= pbp.BaseResult(3) Then blnError = True
                End If
            End If
        Else
            If glGame(glData.RTSGame).Bases(1) > 0 Then
                If pbp.ThrowBaseResult(1) > 4 And pbp.ThrowBaseResult(1) < 8 Then 'b,r but < r2
                    If pbp.ThrowBaseResult(0) >= pbp.ThrowBaseResult(1) Then blnError = True
                End If
            End If
            If glGame(glData.RTSGame).Bases(2) > 0 Then
                If pbp.ThrowBaseResult(2) > 4 And pbp.ThrowBaseResult(2) < 8 Then 'b,r2 >= b
                    If pbp.ThrowBaseResult(0) >= pbp.ThrowBaseResult(2) Then blnError = True
                    If pbp.ThrowBaseResult(1) >= pbp.ThrowBaseResult(2) Then blnError = True
                End If
            End If
            If glGame(glData.RTSGame).Bases(3) > 0 Then
                If pbp.ThrowBaseResult(3) > 4 And pbp.ThrowBaseResult(3) < 8 Then 'b,r3 > b,r,r2
                    If pbp.ThrowBaseResult(0) >= pbp.ThrowBaseResult(3) Then blnError = True
                    If pbp.ThrowBaseResult(1) >= pbp.ThrowBaseResult(3) Then blnError = True
                    If pbp.ThrowBaseResult(2) >= pbp.ThrowBaseResult(3) Then blnError = True
                End If
            End If
        End If

        ' This appends to any message SetDetailChecks left, so both messages can show.
        If blnError Then
            If glData.InputErrorS = "" Then
                glData.InputErrorS = "BASE LOGIC ERROR"
            Else
                glData.InputErrorS &= " - BASE LOGIC ERROR"
            End If
        End If
        pbp = Nothing
    End Sub

    ''' <summary>
    ''' Writes into the record what the grids currently say, without saving it.
    ''' </summary>
    Sub SetInputMovement()
        Dim pbp As c_PBP = glGame(glData.RTSGame).ThisPBP

        'set the movement (doesn't save the movement)

        For intFromBase As Integer = 0 To 3
            For intToBase As Integer = 0 To 4
                ' Value 1 stores the to-base plus 4, value 2 stores the to-base as an out, and
                ' value 5 stores 0. Cells of 0 or 4 leave the existing code as it was, and because
                ' columns run upward, the highest marked column in a row wins.
                Select Case glData.InputSO(intFromBase, intToBase)
                    Case 1 'runner
                        If pbp.ThrowError Then
                            pbp.ThrowBaseResult(intFromBase) = intToBase + 4
                        Else
                            pbp.BaseResult(intFromBase) = intToBase + 4
                        End If
                    Case 2 'out
                        If pbp.ThrowError Then
                            pbp.ThrowBaseResult(intFromBase) = intToBase
                        Else
                            pbp.BaseResult(intFromBase) = intToBase
                        End If
                    Case 5 'no runner
                        If pbp.ThrowError Then
                            pbp.ThrowBaseResult(intFromBase) = 0
                        Else
                            pbp.BaseResult(intFromBase) = 0
                        End If
                End Select
            Next
        Next

        'set the fielders
        If pbp.ThrowError Then
            pbp.ThrowErrorFielder(1) = 0
            pbp.ThrowErrorFielder(2) = 0
            pbp.ThrowErrorFielder(3) = 0
        Else
            pbp.Fielder(1) = 0
            pbp.Fielder(2) = 0
            pbp.Fielder(3) = 0
        End If
        pbp.Out(1) = 0
        pbp.Out(2) = 0
        pbp.Out(3) = 0

        ' If several fielders are marked in one column, the highest-numbered one wins because the
        ' loop runs from 1 to 9; Out(1) is set only when UNA is on.
        For intFielder As Integer = 1 To 9
            If glData.InputF(intFielder, 1) = 1 Then
                If pbp.ThrowError Then
                    pbp.ThrowErrorFielder(1) = intFielder
                    If glData.InputUNA Then pbp.Out(1) = 1
                Else
                    pbp.Fielder(1) = intFielder
                    If glData.InputUNA Then pbp.Out(1) = 1
                End If
            End If
        Next

        For intFielder As Integer = 1 To 9
            If glData.InputF(intFielder, 2) = 1 Then
                If pbp.ThrowError Then
                    pbp.ThrowErrorFielder(2) = intFielder
                    ' The second fielder counts as a putout only when InputAssist is off.
                    If glData.InputAssist = False Then pbp.Out(2) = 1
                Else
                    pbp.Fielder(2) = intFielder
                    If glData.InputAssist = False Then pbp.Out(2) = 1
                End If
            End If
        Next

        For intFielder As Integer = 1 To 9
            If glData.InputF(intFielder, 3) = 1 Then
                If pbp.ThrowError Then
                    pbp.ThrowErrorFielder(3) = intFielder
                    ' A fielder picked in column 3 always records an out.
                    pbp.Out(3) = 1
                Else
                    pbp.Fielder(3) = intFielder
                    pbp.Out(3) = 1
                End If
            End If
        Next

        pbp = Nothing
    End Sub

    ''' <summary>
    ''' Always rebuilds the record through SetInputMovement first, so its checks see the current
    ''' grid. Each failing check overwrites InputErrorS, so only the last failure shows; later
    ''' checks, such as the 3-out limit, take priority.
    ''' </summary>
    Sub SetDetailChecks()
        'make sure the the play looks correct
        'eg: fielder has been selected for balls hit to specific distances etc

        SetInputMovement()

        Dim intToCount, intToCountOut, intOutCount As Integer

        Dim pbp As c_PBP = glGame(glData.RTSGame).ThisPBP

        glData.InputErrorS = ""

        If pbp.ThrowError Then
            'no fielder
            If pbp.ThrowErrorFielder(1) = 0 Then
                ' In the throw-error branch, a fielder for the error is required.
                glData.InputErrorS = "A fielder is needed for the error"
            End If
            For intCount As Integer = 0 To 3
                If pbp.ThrowBaseResult(intCount) >= 1 And pbp.ThrowBaseResult(intCount) <= 4 Then
                    intToCount += 1
                End If
            Next
            For intCount As Integer = 0 To 3
                If pbp.BaseResult(intCount) >= 1 And pbp.BaseResult(intCount) <= 4 Then
                    intToCountOut += 1
                End If
            Next
            ' Out must be indexable from 1 to 5.
            For intCount As Integer = 1 To 5
                If pbp.Out(intCount) = 1 Then intOutCount += 1
            Next
            ' For example, with 2 outs already, 2 new Out flags and 1 out code in BaseResult, 2 -
            ' 1 + 2 = 3, which is allowed.
            If intOutCount - intToCountOut + glGame(glData.RTSGame).Outs > 3 Then
                glData.InputErrorS = "Only 3 outs allowed in the inning"
            End If
        Else
            ' Counts runners whose code is 1 to 4, that is, out at some base.
            For intCount As Integer = 0 To 3
                With pbp
                    Select Case .BaseResult(intCount)
                        Case 1 To 4
                            intToCount += 1
                    End Select
                End With
            Next
            For intCount As Integer = 1 To 5
                If pbp.Out(intCount) = 1 Then intOutCount += 1
            Next
            Select Case pbp.Result
                ' Results 1, 4 to 6, 11 and 12 need a first fielder; 11 is the error result set by
                ' InputResult, which needs a fielder but not an out.
                Case 1, 4 To 6, 11 To 12
                    'a fielder is needed
                    If pbp.Fielder(1) = 0 Then
                        glData.InputErrorS = "This play requires a fielder to be selected"
                    End If
            End Select

            Select Case pbp.Result
                Case 1, 4 To 6, 12
                    'at least one out is required
                    If intOutCount = 0 Then
                        glData.InputErrorS = "This play requires an Out"
                    End If
            End Select

            ' For example, two putouts picked but only one runner coded out gives 2 <> 1, which is
            ' rejected.
            If intOutCount <> intToCount Then
                glData.InputErrorS = "The fielder putouts do not equal the base runner outs"
            End If
            ' For example, 2 outs already plus 2 new outs gives 4 > 3.
            If intOutCount + glGame(glData.RTSGame).Outs > 3 Then
                glData.InputErrorS = "Only 3 outs allowed in the inning"
            End If
        End If

        pbp = Nothing

    End Sub
End Module
