' Lets the user adjust the current player's fielding stats for the player's team, one row per
' position, and posts the adjustments into three stat collections. EditFielding loads stored
' values into mTopLevel and then builds the grid. As the user types, each input TextBox updates
' mTopLevel and its matching New Totals cell. PostFieldStats sums the inputs of positions 1 to 9
' into position 0 and adds them to player-team, player and team records, recomputing derived
' ratios. It then reruns EditFielding, which reloads the values and clears the inputs.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Media

Module Edit_Fielding

    ''' <summary>
    ''' Indexed (column 1–11, layer, position 1–9): layer 0 holds the stored value, layer 1 the
    ''' user's input and layer 2 stored plus input. Position 0 is only filled by PostFieldStats,
    ''' with the sum of all inputs.
    ''' </summary>
    Dim mTopLevel(,,) As Single
    ''' <summary>
    ''' The grid built by ShowFieldEdit; TopLevelChangedF searches its children for the New Totals
    ''' cell to update.
    ''' </summary>
    Dim mG As Grid

    Public Sub EditFielding()
        ' Loading must come first because ShowFieldEdit reads all three layers of mTopLevel to
        ' fill the cells.
        SetInitialFieldStats()
        ShowFieldEdit()
    End Sub

    Public Sub SetInitialFieldStats()
        Dim D As Integer
        Dim C As Integer
        Dim T As Integer
        Dim S As String
        Dim lPID As Integer
        Dim iLevel As Integer

        ' ReDim discards previous contents, so every layer, including the inputs, starts at zero,
        ' and positions with no stored record keep zeros.
        ReDim mTopLevel(11, 2, 9)
        For C = 1 To 9
            lPID = 0
            ' Searches the player's six team slots for this position; lPID stays 0 when none
            ' belongs to the current team, and the position is left at zero.
            For T = 0 To 5
                If glUIDDB(glData.PID).TeamFT(T, C) = glData.PlayerTeam Then
                    lPID = glUIDDB(glData.PID).TeamFS(T, C)
                    Exit For
                End If
            Next
            If lPID > 0 Then
                ' Each two-digit pair is the Data slot for one displayed column: column D reads
                ' characters 2D-1 and 2D, so column 1 gives 4 and column 6 gives 10. The same
                ' string appears in each Post routine, so they must stay in step.
                S = "0405060708101114161718"
                For D = 1 To 11
                    iLevel = Val(Mid(S, 1 + (D - 1) * 2, 2))

                    ' Only conference column 0 is read; the new total starts equal to the stored
                    ' value because the input is still zero.
                    mTopLevel(D, 0, C) = glPTStatsF(lPID).Data(iLevel, 0)

                    mTopLevel(D, 2, C) = glPTStatsF(lPID).Data(iLevel, 0)
                Next
            End If
        Next
    End Sub

    Public Sub ShowFieldEdit()
        glSeasonW.stk_playerstats.Children.Clear()

        mG = New Grid
        glSeasonW.stk_playerstats.Children.Add(mG)
        mG.Background = New SolidColorBrush(Colors.Black)
        mG.Background.Opacity = 0.1

        ' Sizes scale with window height: a 900-pixel-high window gives normal rows of 20 and
        ' input rows of 30.
        Dim Fontsize As Single = glSeasonW.ActualHeight / 30
        Dim RowDefinitionH As Single = glSeasonW.ActualHeight / 45

        mG.Children.Clear()
        mG.Margin = New Thickness(2)
        mG.RowDefinitions.Clear()
        mG.ColumnDefinitions.Clear()
        Dim myRowDef As New RowDefinition
        myRowDef.Height = New GridLength(RowDefinitionH, GridUnitType.Pixel)

        AddGridRow(mG, RowDefinitionH)

        AddGridTB(mG, "Stats for " & fGetNameT(glData.PlayerTeam), Brushes.Black, mG.RowDefinitions.Count - 1, 0, "CB", 11, 1, 20)

        ' Header row for the column titles; AddGridTB places cells on RowDefinitions.Count - 1, so
        ' each row must be added before its cells.
        mG.RowDefinitions.Add(myRowDef)

        ' The leading * makes title 0 empty, so the position-name column has no header and titles
        ' 1–11 line up with mTopLevel's columns.
        Dim sTitles = Split("*G*PO*A*E*DP*GS*INN*PB*SB*CS*PKO", "*")
        For C = 0 To 11
            Dim myColDef As New ColumnDefinition
            If C = 0 Then
                ' The name column is three times as wide as each stat column, so the 12 columns
                ' take 14/25 of the window width.
                myColDef.Width = New GridLength((glSeasonW.ActualWidth / 25) * 3)
            Else
                myColDef.Width = New GridLength(glSeasonW.ActualWidth / 25)
            End If
            mG.ColumnDefinitions.Add(myColDef)
            Dim sJust = "LB"
            If C > 0 Then sJust = "CB"

            AddGridTB(mG, sTitles(C), Brushes.Black, mG.RowDefinitions.Count - 1, C, sJust, 11, 1)
        Next

        ' Each position gets three rows: stored values, editable inputs and new totals.
        For L = 1 To 9
            AddGridRow(mG, RowDefinitionH)
            AddGridTB(mG, "  " & fGetFieldPos(L), Brushes.Black, mG.RowDefinitions.Count - 1, 0, "LB", 11, 1)
            For C = 1 To 11
                AddGridTB(mG, Format(mTopLevel(C, 0, L), ""), Brushes.Black, mG.RowDefinitions.Count - 1, C, "C2", 11, 1)
            Next
            ' The input row uses the taller Fontsize height so the TextBoxes fit.
            AddGridRow(mG, Fontsize)
            AddGridTB(mG, "  Input Line", Brushes.Black, mG.RowDefinitions.Count - 1, 0, "L", 11, 1)

            For C = 1 To 11
                Dim myTB As New TextBox
                myTB.FontSize = GetFontSize(11)
                myTB.Foreground = Brushes.Black
                myTB.TextAlignment = TextAlignment.Center

                myTB.Text = Format(mTopLevel(C, 1, L), "")
                myTB.Margin = New Thickness(2)
                Grid.SetRow(myTB, mG.RowDefinitions.Count - 1)
                Grid.SetColumn(myTB, C)
                ' The handler is attached after Text is set, so filling in the initial value does
                ' not trigger it.
                AddHandler myTB.TextChanged, AddressOf TopLevelChangedF
                ' Tag is position then column, e.g. position 3 column 11 gives "311";
                ' TopLevelChangedF relies on the position being a single digit.
                myTB.Tag = Format(L, "") & Format(C, "")
                mG.Children.Add(myTB)
            Next

            AddGridRow(mG, RowDefinitionH)
            AddGridTB(mG, "  New Totals", Brushes.Black, mG.RowDefinitions.Count - 1, 0, "LB", 11, 1)
            For C = 1 To 11
                ' The last argument is the same tag string as the input box above, which is how
                ' TopLevelChangedF finds this cell.
                AddGridTB(mG, Format(mTopLevel(C, 2, L), ""), Brushes.Black, mG.RowDefinitions.Count - 1, C, "C2", 11, 1, 1, Format(L, "") & Format(C, ""))
            Next
        Next

        Dim stkH As New StackPanel
        stkH.Orientation = Orientation.Horizontal
        stkH.HorizontalAlignment = HorizontalAlignment.Center

        ' The post button sits outside the grid, in the stack panel below it.
        stkH.Children.Add(AddButton(" Post Stat Adjustments ", "", 994))
        glSeasonW.stk_playerstats.Children.Add(stkH)

    End Sub

    ''' <summary>
    ''' Converts a count of thirds into whole.remainder form: 10 gives 3 whole with 1 left, returned
    ''' as 3.1.
    ''' </summary>
    Function GetRem(iStat As Integer) As Single
        Dim iWhole As Integer
        Dim iRem As Integer

        iWhole = Int(iStat / 3)
        iRem = iStat - (iWhole * 3)
        GetRem = iWhole + iRem / 10
    End Function

    ''' <summary>
    ''' Inverse of GetRem: 3.1 gives 3*3 + 1 = 10; assigning the remainder to an Integer rounds away
    ''' the Single error in 0.1*10.
    ''' </summary>
    Function FindRem(iStat As Single) As Integer
        Dim iWhole As Integer
        Dim iRem As Integer

        iWhole = Int(iStat)
        iRem = (iStat - iWhole) * 10
        FindRem = (iWhole * 3) + iRem
    End Function
    Private Sub TopLevelChangedF(sender As Object, e As TextChangedEventArgs)
        Dim a As Object
        Dim C As Integer
        Dim D As Integer
        Dim L As Integer
        Dim S As Single

        a = CType(sender, FrameworkElement).Tag
        ' Despite the names, C is the position (first tag character) and D the column (the rest),
        ' the reverse of the loop variables in ShowFieldEdit.
        C = Val(Left(a, 1))
        D = Val(Right(a, Len(a) - 1))

        ' Val takes the leading numeric part, so an empty or non-numeric box counts as 0.
        S = Val(sender.text())

        mTopLevel(D, 1, C) = S
        mTopLevel(D, 2, C) = mTopLevel(D, 0, C) + mTopLevel(D, 1, C)

        With mG
            ' Linear search through every grid child, stopping at the first TextBlock whose Tag
            ' matches.
            For L = 0 To .Children.Count - 1
                If .Children(L).GetType().FullName = GetType(TextBlock).FullName Then
                    Dim ctlT As TextBlock
                    ctlT = CType(.Children(L), TextBlock)
                    If ctlT.Tag = a Then
                        ctlT.Text = Format(mTopLevel(D, 2, C), "")
                        Exit For
                    End If
                End If
            Next
        End With

    End Sub
    Public Sub PostFieldStats()
        Dim D As Integer
        Dim P As Integer
        Dim F As Integer
        Dim T As Integer
        Dim iPos As Integer
        Dim C As Integer
        Dim S As String
        'total up the inputs
        For C = 1 To 9
            For D = 1 To 11
                ' Position 0 collects the sum of every position's inputs, so the Post routines
                ' also post a combined record. This must run before them because each loops from
                ' position 0.
                mTopLevel(D, 1, 0) += mTopLevel(D, 1, C)
            Next
        Next

        PostPTStatsF()
        PostPStatsF()
        PostTStatsF()

        ' Reloading clears mTopLevel, so the inputs are posted once and the screen then shows the
        ' updated stored values.
        EditFielding()
    End Sub

    Public Sub PostPTStatsF()
        Dim C As Integer
        Dim L As Integer
        Dim P As Integer
        Dim F As Integer
        Dim f1 As Single
        Dim F2 As Single
        Dim ILoop As Integer
        Dim ILoop2 As Integer
        Dim iLevel As Integer
        Dim eVarL As Integer
        Dim pVarL As Integer
        Dim TVarL As Integer
        Dim pC As Integer
        Dim i2 As Integer

        For C = 0 To 9
            Dim iTotal As Integer = 0
            For L = 1 To 11
                ' Counts columns with a nonzero input for this position.
                If mTopLevel(L, 1, C) <> 0 Then iTotal += 1
            Next
            ' A position is skipped when every one of its inputs is zero.
            If iTotal = 0 Then Continue For

            pVarL = 0
            ' Finds this position's record for the current team among six slots; the first empty
            ' slot (team 0) gets a new record registered to it. If no slot matches or is empty,
            ' pVarL stays 0.
            For i2 = 0 To 5
                If glUIDDB(glData.PID).TeamFT(i2, C) = glData.PlayerTeam Then
                    pVarL = glUIDDB(glData.PID).TeamFS(i2, C)
                    Exit For
                ElseIf glUIDDB(glData.PID).TeamFT(i2, C) = 0 Then
                    glPTStatsF.Add(New Def_Collections.c_Stats2_COL(25, glConfDB.Count - 1))
                    pVarL = glPTStatsF.Count - 1
                    glUIDDB(glData.PID).TeamFT(i2, C) = glData.PlayerTeam
                    glUIDDB(glData.PID).TeamFS(i2, C) = pVarL
                    Exit For
                End If
            Next
            pC = pVarL
            TVarL = glTeamsDB(glData.PlayerTeam).Conf
            ' Four updates per position: the outer loop picks the team's conference column and
            ' then column 0, the inner loop the player record and then record 0, which receives
            ' the same additions.
            For ILoop2 = 0 To 1
                If ILoop2 = 1 Then TVarL = 0

                For ILoop = 0 To 1
                    If ILoop = 1 Then
                        pVarL = 0
                    Else
                        pVarL = pC
                    End If
                    glPTStatsF(pVarL).Data(1, TVarL) = glData.PID
                    glPTStatsF(pVarL).Data(2, TVarL) = glData.PlayerTeam
                    glPTStatsF(pVarL).Data(3, TVarL) = C

                    For L = 1 To 11
                        iLevel = Val(Mid("0405060708101114161718", 1 + (L - 1) * 2, 2))

                        glPTStatsF(pVarL).Data(iLevel, TVarL) += mTopLevel(L, 1, C)

                    Next
                    ' Ratio from slots 5, 6 and 7 (the PO, A and E columns): 8 PO, 2 A and 1 E
                    ' give 10/11 ≈ 0.909. Each ratio is recomputed only when its divisor is
                    ' positive; otherwise the old value stays.
                    f1 = glPTStatsF(pVarL).Data(5, TVarL) + glPTStatsF(pVarL).Data(6, TVarL)
                    F2 = glPTStatsF(pVarL).Data(5, TVarL) + glPTStatsF(pVarL).Data(6, TVarL) + glPTStatsF(pVarL).Data(7, TVarL)
                    If F2 > 0 Then glPTStatsF(pVarL).Data(9, TVarL) = f1 / F2

                    f1 = glPTStatsF(pVarL).Data(5, TVarL) + glPTStatsF(pVarL).Data(6, TVarL)
                    ' Divides by slot 4, the G column.
                    F2 = glPTStatsF(pVarL).Data(4, TVarL)
                    If F2 > 0 Then glPTStatsF(pVarL).Data(12, TVarL) = f1 / F2

                    f1 = glPTStatsF(pVarL).Data(5, TVarL) + glPTStatsF(pVarL).Data(6, TVarL)
                    F2 = glPTStatsF(pVarL).Data(11, TVarL) 'innings
                    ' Rate per nine innings: 10 plays over 18 innings gives 10/18*9 = 5.
                    If F2 > 0 Then glPTStatsF(pVarL).Data(13, TVarL) = (f1 / F2) * 9

                    ' Total chances are rebuilt from the accumulated slots each time, not added
                    ' to.
                    glPTStatsF(pVarL).Data(15, TVarL) = glPTStatsF(pVarL).Data(5, TVarL) + glPTStatsF(pVarL).Data(6, TVarL) + glPTStatsF(pVarL).Data(7, TVarL) 'total chances
                    f1 = glPTStatsF(pVarL).Data(15, TVarL) 'total chances
                    F2 = glPTStatsF(pVarL).Data(4, TVarL)
                    If F2 > 0 Then glPTStatsF(pVarL).Data(20, TVarL) = f1 / F2
                Next
            Next
        Next
    End Sub

    Public Sub PostPStatsF()
        Dim C As Integer
        Dim L As Integer
        Dim P As Integer
        Dim F As Integer
        Dim f1 As Single
        Dim F2 As Single
        Dim ILoop As Integer
        Dim ILoop2 As Integer
        Dim iLevel As Integer
        Dim eVarL As Integer
        Dim pVarL As Integer
        Dim TVarL As Integer
        Dim pC As Integer
        Dim i2 As Integer

        Dim iPos As Integer

        For C = 0 To 9
            Dim iTotal As Integer = 0
            For L = 1 To 11
                If mTopLevel(L, 1, C) <> 0 Then iTotal += 1
            Next
            If iTotal = 0 Then Continue For

            ' FieldID(C) of 0 means the player has no record for this position yet, so a new one
            ' is added and its index stored. Unlike PostPTStatsF, slot 2 (team) is not written.
            pVarL = glUIDDB(glData.PID).FieldID(C)
            If pVarL = 0 Then
                glPStatsF.Add(New Def_Collections.c_Stats2_COL(25, glConfDB.Count - 1))
                pVarL = glPStatsF.Count - 1
                glUIDDB(glData.PID).FieldID(C) = pVarL
            End If
            pC = pVarL
            TVarL = glTeamsDB(glData.PlayerTeam).Conf
            ' Same four-way update as PostPTStatsF: conference column then column 0, player record
            ' then record 0.
            For ILoop2 = 0 To 1
                If ILoop2 = 1 Then TVarL = 0

                For ILoop = 0 To 1
                    If ILoop = 1 Then
                        pVarL = 0
                    Else
                        pVarL = pC
                    End If
                    glPStatsF(pVarL).Data(1, TVarL) = glData.PID
                    glPStatsF(pVarL).Data(3, TVarL) = C

                    For L = 1 To 11
                        iLevel = Val(Mid("0405060708101114161718", 1 + (L - 1) * 2, 2))

                        glPStatsF(pVarL).Data(iLevel, TVarL) += mTopLevel(L, 1, C)

                    Next
                    f1 = glPStatsF(pVarL).Data(5, TVarL) + glPStatsF(pVarL).Data(6, TVarL)
                    F2 = glPStatsF(pVarL).Data(5, TVarL) + glPStatsF(pVarL).Data(6, TVarL) + glPStatsF(pVarL).Data(7, TVarL)
                    If F2 > 0 Then glPStatsF(pVarL).Data(9, TVarL) = f1 / F2

                    f1 = glPStatsF(pVarL).Data(5, TVarL) + glPStatsF(pVarL).Data(6, TVarL)
                    F2 = glPStatsF(pVarL).Data(4, TVarL)
                    If F2 > 0 Then glPStatsF(pVarL).Data(12, TVarL) = f1 / F2

                    f1 = glPStatsF(pVarL).Data(5, TVarL) + glPStatsF(pVarL).Data(6, TVarL)
                    F2 = glPStatsF(pVarL).Data(11, TVarL) 'innings
                    If F2 > 0 Then glPStatsF(pVarL).Data(13, TVarL) = (f1 / F2) * 9

                    glPStatsF(pVarL).Data(15, TVarL) = glPStatsF(pVarL).Data(5, TVarL) + glPStatsF(pVarL).Data(6, TVarL) + glPStatsF(pVarL).Data(7, TVarL) 'total chances
                    f1 = glPStatsF(pVarL).Data(15, TVarL) 'total chances
                    F2 = glPStatsF(pVarL).Data(4, TVarL)
                    If F2 > 0 Then glPStatsF(pVarL).Data(20, TVarL) = f1 / F2
                Next
            Next

        Next
    End Sub

    Public Sub PostTStatsF()
        Dim C As Integer 'sequential tally counter
        Dim L As Integer 'sequential tally counter
        Dim P As Integer 'counter
        Dim F As Integer 'counter
        Dim f1 As Single 'temporary variable for calculation
        Dim F2 As Single 'temporary variable for calculation
        Dim ILoop As Integer
        Dim ILoop2 As Integer
        Dim iLevel As Integer
        Dim TVarL As Integer
        Dim pC As Integer
        Dim PCT As Integer
        Dim i2 As Integer
        Dim iData As Single

        ' glTStatsF is indexed by team, conference and position L. No position is skipped here, so
        ' zero inputs add nothing but the ratios are still recomputed.
        For L = 0 To 9
            PCT = glTeamsDB(glData.PlayerTeam).Conf
            For ILoop2 = 0 To 1
                If ILoop2 = 1 Then PCT = 0
                ' pC is the player's team and then team 0; PCT is the team's conference and then
                ' 0, mirroring the player routines.
                pC = glData.PlayerTeam
                For ILoop = 0 To 1
                    If ILoop = 1 Then pC = 0
                    'add player stats into team stats
                    For C = 1 To 11
                        iLevel = Val(Mid("0405060708101114161718", 1 + (C - 1) * 2, 2))

                        glTStatsF(pC).Data(iLevel, PCT, L) += mTopLevel(C, 1, L)

                    Next

                    f1 = glTStatsF(pC).Data(5, PCT, L) + glTStatsF(pC).Data(6, PCT, L)
                    F2 = glTStatsF(pC).Data(5, PCT, L) + glTStatsF(pC).Data(6, PCT, L) + glTStatsF(pC).Data(7, PCT, L)
                    If F2 > 0 Then glTStatsF(pC).Data(9, PCT, L) = f1 / F2
                    f1 = glTStatsF(pC).Data(5, PCT, L) + glTStatsF(pC).Data(6, PCT, L)
                    F2 = glTStatsF(pC).Data(4, PCT, L)
                    If F2 > 0 Then glTStatsF(pC).Data(12, PCT, L) = f1 / F2

                    f1 = glTStatsF(pC).Data(5, PCT, L) + glTStatsF(pC).Data(6, PCT, L)
                    F2 = glTStatsF(pC).Data(11, PCT, L) 'innings
                    If F2 > 0 Then
                        ' For position 0 the rate stays as plays per inning, without the *9 used
                        ' for positions 1–9.
                        If L = 0 Then
                            glTStatsF(pC).Data(13, PCT, L) = f1 / F2
                        Else
                            glTStatsF(pC).Data(13, PCT, L) = (f1 / F2) * 9
                        End If
                    End If

                    glTStatsF(pC).Data(15, PCT, L) = glTStatsF(pC).Data(5, PCT, L) + glTStatsF(pC).Data(6, PCT, L) + glTStatsF(pC).Data(7, PCT, L) 'total chances
                    f1 = glTStatsF(pC).Data(15, PCT, L) 'total chances
                    F2 = glTStatsF(pC).Data(4, PCT, L)
                    ' Total chances per game, from slot 15 over the G column.
                    If F2 > 0 Then glTStatsF(pC).Data(20, PCT, L) = f1 / F2

                Next 'Next of ILoop
            Next
        Next
    End Sub

End Module
