' Resolves base-stealing attempts in the dice game, using the shared game record
' glGame(glData.RTSGame) as the only state passed between routines. StealBase scans the per-base
' steal codes and either runs a steal or caught-stealing at once, or records which base is running
' and the pending NeedReRoll and Needed values before showing a chart. The Show routines draw WPF
' dice panels on glSeasonW.cnvField and set which team rerolls and the button labels. The Roll
' routines compare a die with a rating, then call Steal, CaughtStealing or mark the base blocked,
' and every path ends in PitchControl.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Media
Imports System.Windows.Media.Imaging

Module Display_Steal

    ''' <summary>
    ''' A manual path is tried first: fManualSteal, any base with CanManualSteal and a non-empty
    ''' code, or any base with PH set sends control to ManualJump and returns before the code scan
    ''' and PitchControl. Otherwise bases 1 to 3 are scanned in order.
    ''' </summary>
    Sub StealBase() 'this is when the runner got pooped and his decision to run is forced here (CB, Held base)
        Dim Steal As Boolean
        Steal = fManualSteal()
        Dim any As Boolean = False 'for debugging
        For i = 1 To 3
            ' Steal only ever turns true inside this loop, so one matching base is enough and
            ' later bases cannot clear it.
            If glGame(glData.RTSGame).Steal.CanManualSteal(i) And glGame(glData.RTSGame).Steal.StealCode(i) <> "" Then Steal = True 'debugging
            If glGame(glData.RTSGame).Steal.PH(i) = True Then Steal = True
        Next
        If Steal Then
            ManualJump()
            Exit Sub
        End If

        ' The loop variable shares the Sub's name. The lowest base with a matching code wins
        ' because most branches Exit For. For example, a runner on 1st with "*" is handled before
        ' a runner on 2nd with "+".
        For StealBase As Integer = 1 To 3
            Select Case LCase(glGame(glData.RTSGame).Steal.StealCode(StealBase))
                ' These letter codes are left in place rather than cleared. The reroll goes to the
                ' batting team, Needed becomes 17, and fielder 2 is stored as the play's first
                ' fielder.
                Case "a", "b", "c", "d", "e", "f", "g", "h", "j", "k", "l" 'usually has to throw and is CB
                    glGame(glData.RTSGame).Steal.StealBase = StealBase
                    glGame(glData.RTSGame).Needed = 17
                    glGame(glData.RTSGame).pitch.ReRollTeam = glGame(glData.RTSGame).Bat
                    glGame(glData.RTSGame).ThisPBP.Fielder(1) = 2
                    glGame(glData.RTSGame).pitch.NeedReRoll = 802
                    any = True
                    Exit For
                Case "*" 'chart 1 steal star, PHCD
                    ' The code is cleared before the chart is shown, so a later scan does not pick
                    ' this base again.
                    glGame(glData.RTSGame).Steal.StealCode(StealBase) = ""
                    glGame(glData.RTSGame).Steal.StealBase = StealBase
                    ' StealType keeps only the first kind of steal seen; a later code does not
                    ' overwrite it.
                    If glGame(glData.RTSGame).pitch.StealType = "" Then glGame(glData.RTSGame).pitch.StealType = "*"
                    ' The season option chooses the chart, and each branch stores its own
                    ' NeedReRoll and Needed pair: 810/33 or 800/13 here, and 811/34 or 801/14 for
                    ' "+".
                    If glSeasonOptions.PHCD Then 'show PHCD Chart - 33
                        ShowChartBook("Steal", "PHCD")
                        glGame(glData.RTSGame).pitch.NeedReRoll = 810
                        glGame(glData.RTSGame).Needed = 33
                    Else
                        ShowChartBook("Steal", "*")
                        glGame(glData.RTSGame).pitch.NeedReRoll = 800
                        glGame(glData.RTSGame).Needed = 13
                    End If
                    any = True
                    Exit For
                ' There is no Exit For, so "**" resolves immediately and the scan moves on to the
                ' next base. Several runners can advance in one call.
                Case "**" 'first one is automatic, rest prompts for need
                    If glGame(glData.RTSGame).pitch.StealType = "" Then glGame(glData.RTSGame).pitch.StealType = "**"
                    glGame(glData.RTSGame).Steal.StealCode(StealBase) = ""
                    glGame(glData.RTSGame).Steal.StealBase = StealBase
                    ShowSteal_Automatic()
                    ' When this is the last base, or third base is now empty, the just-cleared
                    ' code is set to "*". On this base's next scan it takes the "*" chart path
                    ' instead of the automatic one.
                    If StealBase = 3 Or glGame(glData.RTSGame).Bases(3) = 0 Then ShowChartBook("Steal", "**Next") : glGame(glData.RTSGame).Steal.StealCode(StealBase) = "*" 'repeating special, so fix
                    any = True
                Case "+" 'chart 2 steal star, PHCD
                    If glGame(glData.RTSGame).pitch.StealType = "" Then glGame(glData.RTSGame).pitch.StealType = "+"
                    glGame(glData.RTSGame).ThisPBP.Fielder(1) = 2
                    glGame(glData.RTSGame).Steal.StealCode(StealBase) = ""
                    glGame(glData.RTSGame).Steal.StealBase = StealBase
                    If glSeasonOptions.PHCD Then 'show PHCD Chart - 34
                        ShowChartBook("Steal", "PHCD")
                        glGame(glData.RTSGame).pitch.NeedReRoll = 811
                        glGame(glData.RTSGame).Needed = 34
                    Else
                        ShowChartBook("Steal", "+")
                        glGame(glData.RTSGame).pitch.NeedReRoll = 801
                        glGame(glData.RTSGame).Needed = 14
                    End If
                    any = True
                    Exit For
                ' "=" and "cs" need no roll. The code is cleared and the result is applied
                ' straight away.
                Case "="
                    glGame(glData.RTSGame).Steal.StealCode(StealBase) = ""
                    glGame(glData.RTSGame).Steal.StealBase = StealBase
                    ShowSteal_Automatic()
                    any = True
                    Exit For
                Case "cs"
                    glGame(glData.RTSGame).Steal.StealCode(StealBase) = ""
                    glGame(glData.RTSGame).Steal.StealBase = StealBase
                    ShowCS_Automatic()
                    any = True
                    Exit For
            End Select
        Next StealBase
        If any = False Then any = False
        ' Runs whether or not a code matched, including after a branch has left a reroll pending.
        PitchControl() 'if nothing else to do, go back to main menu
    End Sub
    ''' <summary>
    ''' Rebuilds Stealing from scratch each call: it starts false and becomes true at the first of
    ''' bases 1 to 3 with a non-empty code. It is only correct if it is called after the codes
    ''' change.
    ''' </summary>
    Sub ISStealing()
        glGame(glData.RTSGame).Stealing = False
        For StealBase As Integer = 1 To 3
            If glGame(glData.RTSGame).Steal.StealCode(StealBase) <> "" Then glGame(glData.RTSGame).Stealing = True : Exit For
        Next StealBase
    End Sub
    ''' <summary>
    ''' Draws a small 3-row by 2-column jump panel beside the runner's base marker. Nothing is drawn
    ''' in Auto games.
    ''' </summary>
    Sub ShowJump()
        If glGame(glData.RTSGame).Auto = True Then Exit Sub

        Dim BatTeam = glGame(glData.RTSGame).Bat
        ClearDiceDisplay()

        ' Cell sizes scale with the window: each row is 1/35 of its height and each column 1/40 of
        ' its width.
        Dim fh As Single = glSeasonW.ActualHeight / 35
        Dim fw As Single = glSeasonW.ActualWidth / 40

        Dim BasePos As Border = New Border
        ' Expects a border named BRS_ plus JumpBase on the season window. The panel is anchored at
        ' that border's right edge and top.
        BasePos = glSeasonW.FindName("BRS_" + Format(glGame(glData.RTSGame).Steal.JumpBase, ""))
        Dim l As Single = BasePos.GetValue(Canvas.LeftProperty) + BasePos.Width
        Dim t As Single = BasePos.GetValue(Canvas.TopProperty)


        Dim Buttons() As String = Split(glGame(glData.RTSGame).ReRollString_New, ":")

        Dim rrBorder As New Border
        glSeasonW.cnvField.Children.Add(rrBorder)
        rrBorder.BorderBrush = Brushes.White
        rrBorder.BorderThickness = New Thickness(2)
        rrBorder.Background = New SolidColorBrush(Colors.Black)
        rrBorder.Background.Opacity = 1

        Dim rrGrid As New Grid
        rrBorder.Child = rrGrid
        For I = 0 To 2
            Dim RD As New RowDefinition
            RD.Height = New GridLength(fh)
            rrGrid.RowDefinitions.Add(RD)
        Next I

        For I = 0 To 1
            Dim CD As New ColumnDefinition
            CD.Width = New GridLength(fw)
            rrGrid.ColumnDefinitions.Add(CD)
        Next I


        Dim sp As New StackPanel
        sp.Orientation = Orientation.Horizontal
        sp.Height = fh
        sp.HorizontalAlignment = HorizontalAlignment.Center
        Grid.SetRow(sp, 1)
        Grid.SetColumn(sp, 1)
        SetABDice(sp, fh)
        rrGrid.Children.Add(sp)

        Dim PitcherHBP As String = ""

        Dim tb2 As New TextBlock
        tb2.Foreground = Brushes.White 'Chart color
        tb2.TextAlignment = TextAlignment.Center
        tb2.VerticalAlignment = Windows.VerticalAlignment.Center
        tb2.FontSize = GetFontSize(14)
        tb2.FontWeight = FontWeights.Bold

        Dim PH As Integer = fGetPitcherHold()
        ' The runner is found in three steps: the Bases entry for JumpBase indexes BatStats, that
        ' entry's ID indexes BatRoster, and Jump is read from there.
        Dim BatID As Integer = glGA(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).BatStats(glGame(glData.RTSGame).Bases(glGame(glData.RTSGame).Steal.JumpBase)).ID
        Dim Jump As Integer = glGame(glData.RTSGame).glTeam(glGame(glData.RTSGame).Bat).BatRoster(BatID).Jump
        ' Longer steals are penalised: Jump drops by 2 from 2nd and by 4 from 3rd.
        If glGame(glData.RTSGame).Steal.JumpBase = 2 Then Jump = Jump - 2
        If glGame(glData.RTSGame).Steal.JumpBase = 3 Then Jump = Jump - 4

        ' Worked example: Jump 4 from 2nd becomes 2. With PH 1, R3 = 3 + (2 - 1) = 4.
        Dim R3 = 3 + (Jump - PH)
        ' These checks use the adjusted Jump and override the formula. Jump below 1 forces 0 and
        ' Jump above 5 forces 6, whatever PH is. The next two lines then clamp R3 to 0 through 6.
        If Jump < 1 Then R3 = 0
        If Jump > 5 Then R3 = 6
        If R3 < 0 Then R3 = 0
        If R3 > 6 Then R3 = 6
        tb2.Text = Format(R3, "")
        Grid.SetRow(tb2, 1)
        Grid.SetColumn(tb2, 0)
        rrGrid.Children.Add(tb2)

        ' "Hold" sits above and "GO" below the dice, in column 1.
        AddGridTB(rrGrid, "Hold", Brushes.White, 0, 1, "CB", 10, 1, 1)
        AddGridTB(rrGrid, "GO", Brushes.White, 2, 1, "CB", 10, 1, 1)

        ' The zero multipliers leave no offset, so the panel sits exactly at l and t.
        rrBorder.SetValue(Canvas.LeftProperty, l - (glSeasonW.ActualHeight * 0))
        rrBorder.SetValue(Canvas.TopProperty, t + (glSeasonW.ActualHeight * 0))
        ' ShowPHCD's panel uses the same "Fielder" tag and Z-index 4.
        rrBorder.Tag = "Fielder"
        Panel.SetZIndex(rrBorder, 4)

    End Sub
    ''' <summary>
    ''' 1 - Bat gives the fielding team, the same expression ShowPHCD uses for DefTeam. The dice are
    ''' shown with the fGetPitcherHold value.
    ''' </summary>
    Sub ShowSteal_Star()
        glGame(glData.RTSGame).pitch.ReRollTeam = 1 - glGame(glData.RTSGame).Bat
        glGame(glData.RTSGame).ReRollString_New = "Hold:SB:Hold"

        ShowDiceVeryNew(1, "AB", fGetPitcherHold, True)
    End Sub
    ''' <summary>
    ''' Needed is set to 33, matching StealBase's PHCD branch for "*".
    ''' </summary>
    Sub ShowSteal_StarPHCD()
        glGame(glData.RTSGame).pitch.ReRollTeam = 1 - glGame(glData.RTSGame).Bat
        glGame(glData.RTSGame).ReRollString_New = "Hold:SB:Hold"
        glGame(glData.RTSGame).Needed = 33

        ShowPHCD()
    End Sub
    ''' <summary>
    ''' Writes the commentary line before calling Steal. The target base is the next base, or "Home"
    ''' when StealBase is 3; for example, StealBase 1 passes 2 to fGetTH.
    ''' </summary>
    Sub ShowSteal_Automatic()

        ClearDiceDisplay()
        glData.Comm_Des.Clear()
        ' The bracketed tokens and trailing T0 are inline markup read by the commentary display
        ' and must be kept as they are.
        Dim tStr As String = "D=[XRunner [GSTEALS[X "
        If glGame(glData.RTSGame).Steal.StealBase = 3 Then tStr += "Home" Else tStr += fGetTH(glGame(glData.RTSGame).Steal.StealBase + 1)
        tStr += " without a throwT0"
        glData.Comm_Des.Add(tStr)
        ShowChartBook()
        Steal(glGame(glData.RTSGame).Steal.StealBase)
    End Sub
    ''' <summary>
    ''' StealBase is set to 1 and the text names 2nd, whichever base's "cs" code matched.
    ''' CaughtStealing is therefore always called with 1.
    ''' </summary>
    Sub ShowCS_Automatic()
        ClearDiceDisplay()
        glGame(glData.RTSGame).Steal.StealBase = 1
        AddDiceLabel(" Caught Stealing ", "Click")
        glData.Comm_Des.Clear()
        Dim tStr As String = "D=[XRunner [DCAUGHT STEALING[X 2nd"
        glData.Comm_Des.Add(tStr)
        ShowChartBook()
        CaughtStealing(glGame(glData.RTSGame).Steal.StealBase)
    End Sub
    ''' <summary>
    ''' Same as ShowSteal_Star, except the labels read Def:SB:CS and the dice use fGetFielderDef(2)
    ''' instead of the hold value.
    ''' </summary>
    Sub ShowSteal_Plus()
        glGame(glData.RTSGame).pitch.ReRollTeam = 1 - glGame(glData.RTSGame).Bat
        glGame(glData.RTSGame).ReRollString_New = "Def:SB:CS"

        ShowDiceVeryNew(2, "AB", fGetFielderDef(2), True)
    End Sub
    Sub ShowSteal_PlusPHCD()
        glGame(glData.RTSGame).pitch.ReRollTeam = 1 - glGame(glData.RTSGame).Bat
        glGame(glData.RTSGame).ReRollString_New = "P/C:SB:CS"

        ShowPHCD(True)
    End Sub
    ''' <summary>
    ''' Draws a 9-row by 3-column panel over the FS_1 marker, hiding that marker and its tNFS_1
    ''' label, and is skipped in Auto games. ClearDiceDisplay runs before the Auto check, so it runs
    ''' in both modes. Plus switches the second button from Hold to CS.
    ''' </summary>
    Sub ShowPHCD(Optional Plus As Boolean = False)
        ClearDiceDisplay()
        If glGame(glData.RTSGame).Auto = True Then Exit Sub

        Dim DefTeam = 1 - glGame(glData.RTSGame).Bat

        Dim fh As Single = glSeasonW.ActualHeight / 35
        Dim fw As Single = glSeasonW.ActualWidth / 30

        Dim BasePos As Border = New Border
        BasePos = glSeasonW.FindName("FS_" + Format(1, ""))
        glSeasonW.FindName("tNFS_" + Format(1, "")).visibility = Visibility.Hidden
        BasePos.Visibility = Visibility.Hidden
        Dim l As Single = BasePos.GetValue(Canvas.LeftProperty) + (BasePos.Width / 2)
        Dim t As Single = BasePos.GetValue(Canvas.TopProperty) + (BasePos.Height / 2)

        Dim Buttons() As String
        If Plus = True Then
            Buttons = Split("SB:CS", ":")
        Else
            Buttons = Split("SB:Hold", ":")
        End If

        Dim rrBorder As New Border
        glSeasonW.cnvField.Children.Add(rrBorder)
        rrBorder.BorderBrush = Brushes.White
        rrBorder.BorderThickness = New Thickness(2)  'Fielder Border (image and name)
        rrBorder.Background = New SolidColorBrush(Colors.Black)
        rrBorder.Background.Opacity = 1

        Dim rrGrid As New Grid
        rrBorder.Child = rrGrid
        ' The rows are laid out as: 0 and 8 for the names, 1–3 and 5–7 for the pictures, and 4 for
        ' the dice and the fGetPHCD value.
        For I = 0 To 8
            Dim RD As New RowDefinition
            RD.Height = New GridLength(fh)
            rrGrid.RowDefinitions.Add(RD)
        Next I

        For I = 0 To 2
            Dim CD As New ColumnDefinition
            CD.Width = New GridLength(fw)
            rrGrid.ColumnDefinitions.Add(CD)
        Next I
        ' Column 2 is widened to 1/22 of the window width to hold the dice and buttons.
        rrGrid.ColumnDefinitions(2).Width = New GridLength(glSeasonW.ActualWidth / 22)


        Dim Fielder As Integer = 0
        For I = 1 To 2
            Dim Picture As String = ""
            Fielder = fGetFielderID(DefTeam, I).UID
            Picture = fGetPPic(Fielder, glGA(glData.RTSGame).Team(DefTeam).ID)

            If Picture <> "" Then
                ' A picture that fails to load shows a message box, and the panel is still built
                ' without that image.
                Try
                    Dim img As New Image
                    img.Source = New BitmapImage(New Uri(Picture))
                    img.Margin = New Thickness(2)
                    img.MaxHeight = fh * 3
                    ' The picture rows are 1 for fielder 1 and 5 for fielder 2.
                    Grid.SetRow(img, 1 + ((I - 1) * 4))
                    Grid.SetRowSpan(img, 3)
                    rrGrid.Children.Add(img)
                Catch ex As Exception
                    MsgBox("Picture file error: " + Picture)
                End Try
            End If
        Next I



        Dim sp As New StackPanel
        sp.Orientation = Orientation.Horizontal
        sp.Height = fh
        sp.HorizontalAlignment = HorizontalAlignment.Center
        Grid.SetRow(sp, 4)
        Grid.SetColumn(sp, 2)
        SetARAWDice(sp, fh)
        rrGrid.Children.Add(sp)

        Dim PitcherHBP As String = ""

        PitcherHBP = fGetFieldPosShort(1, True)
        rrGrid.Children.Add(RatingBorder(PitcherHBP, DefTeam, 1, 1, fh))

        PitcherHBP = fGetFieldPosShort(2, True)
        rrGrid.Children.Add(RatingBorder(PitcherHBP, DefTeam, 7, 1, fh))

        Fielder = fGetFielderID(DefTeam, 1).UID
        AddGridTB(rrGrid, Trim(glUIDDB(Fielder).cName) + " " + Trim(glUIDDB(Fielder).sName), Brushes.White, 0, 0, "CB", 11, 1, 3)
        AddGridTB(rrGrid, "Hold", Brushes.White, 2, 1, "CB", 10, 1, 1)
        ' In column 1, the Hold value (row 3) and the Def value (row 5) sit on either side of the
        ' fGetPHCD value in row 4. The two buttons go in column 2 at rows 3 and 5.
        AddGridTB(rrGrid, Format(fGetPitcherHold(), ""), Brushes.White, 3, 1, "CB", 12, 1, 1)

        Fielder = fGetFielderID(DefTeam, 2).UID
        AddGridTB(rrGrid, Trim(glUIDDB(Fielder).cName) + " " + Trim(glUIDDB(Fielder).sName), Brushes.White, 8, 0, "CB", 11, 1, 3)
        AddGridTB(rrGrid, "Def", Brushes.White, 6, 1, "CB", 10, 1, 1)
        AddGridTB(rrGrid, Format(fGetFielderDef(2), ""), Brushes.White, 5, 1, "CB", 12, 1, 1)


        AddGridTB(rrGrid, Format(fGetPHCD(), ""), Brushes.White, 4, 1, "CB", 14, 1, 1)

        AddGridTB(rrGrid, Buttons(0), Brushes.White, 3, 2, "CB", 10, 1, 1)
        AddGridTB(rrGrid, Buttons(1), Brushes.White, 5, 2, "CB", 10, 1, 1)

        ' The panel is placed 1.5 columns left of and 2 rows above the centre of FS_1, so it
        ' roughly centres on the hidden marker.
        rrBorder.SetValue(Canvas.LeftProperty, l - (fw * 1.5) + (glSeasonW.ActualHeight * 0))
        rrBorder.SetValue(Canvas.TopProperty, t - (fh * 2) + (glSeasonW.ActualHeight * 0))
        rrBorder.Tag = "Fielder"
        Panel.SetZIndex(rrBorder, 4)

    End Sub


    ''' <summary>
    ''' Resets NeedReRoll and clears this base's code before rolling, so neither outcome is picked
    ''' up again. The comparison is strictly greater: with a hold of 4, a die of 5 or 6 steals and a
    ''' 4 blocks further steals from this base.
    ''' </summary>
    Sub Steal_StarRoll()
        Dim StealCode As String

        glGame(glData.RTSGame).pitch.NeedReRoll = 0
        StealCode = glGame(glData.RTSGame).Steal.StealCode(glGame(glData.RTSGame).Steal.StealBase)
        glGame(glData.RTSGame).Steal.StealCode(glGame(glData.RTSGame).Steal.StealBase) = ""
        SetFielderDie(False)
        If glGame(glData.RTSGame).Dice.FielderDie > fGetPitcherHold() Then
            Steal(glGame(glData.RTSGame).Steal.StealBase)
            ShowChartBook("Steal", "*H")
            CopyBaseAnim()
        Else
            ShowChartBook("Steal", "*NH")
            glGame(glData.RTSGame).Steal.BlockSteal(glGame(glData.RTSGame).Steal.StealBase) = True
            NoActionPitch()
        End If

        PitchControl()
    End Sub
    ''' <summary>
    ''' Same flow as Steal_StarRoll, but Dice_Other(0) is compared with fGetPHCD and the PHCD chart
    ''' entries are used.
    ''' </summary>
    Sub Steal_StarRollPHCD()
        Dim StealCode As String

        glGame(glData.RTSGame).pitch.NeedReRoll = 0
        StealCode = glGame(glData.RTSGame).Steal.StealCode(glGame(glData.RTSGame).Steal.StealBase)
        glGame(glData.RTSGame).Steal.StealCode(glGame(glData.RTSGame).Steal.StealBase) = ""
        SetOtherDice(True)
        If glGame(glData.RTSGame).Dice.Dice_Other(0) > fGetPHCD() Then
            Steal(glGame(glData.RTSGame).Steal.StealBase)
            ShowChartBook("Steal", "PHCDH")
            CopyBaseAnim()
        Else
            ShowChartBook("Steal", "PHCDNH*")
            glGame(glData.RTSGame).Steal.BlockSteal(glGame(glData.RTSGame).Steal.StealBase) = True
            NoActionPitch()
        End If

        PitchControl()
    End Sub

    ''' <summary>
    ''' Calls IncrementReRoll, then branches on HaveDoubleReRolled. On a first pass, Dice_Other(0)
    ''' must beat fGetPHCD for a steal; otherwise it is caught stealing. On a double reroll, the err
    ''' flag decides the result.
    ''' </summary>
    Sub Steal_PlusRollPHCD()
        glGame(glData.RTSGame).pitch.NeedReRoll = 0
        IncrementReRoll()
        glGame(glData.RTSGame).Steal.StealCode(glGame(glData.RTSGame).Steal.StealBase) = ""
        If glGame(glData.RTSGame).pitch.HaveDoubleReRolled = False Then
            SetOtherDice(True)
            If glGame(glData.RTSGame).Dice.Dice_Other(0) > fGetPHCD() Then
                Steal(glGame(glData.RTSGame).Steal.StealBase)
                ShowChartBook("Steal", "PHCDH")

                ' After a successful steal, a second die of 6 with ActionChartResult 0 opens a
                ' throw-error reroll for the fielding team, with fielder 2 as the error fielder.
                If glGame(glData.RTSGame).Dice.Dice_Other(1) = 6 And glGame(glData.RTSGame).pitch.ActionChartResult = 0 Then
                    glGame(glData.RTSGame).pitch.NeedReRoll = 299 'Throw Error Reroll
                    ShowChartBook("Steal", "+PossErr")
                    glGame(glData.RTSGame).ThisPBP.Fielder(1) = 2
                    glGame(glData.RTSGame).pitch.ReRollTeam = 1 - glGame(glData.RTSGame).Bat
                    glGame(glData.RTSGame).pitch.ErrorFielder = 2
                    glGame(glData.RTSGame).ThisPBP.ErrorFielder = glGame(glData.RTSGame).pitch.ErrorFielder
                End If
            Else
                ShowChartBook("Steal", "PHCDNH+")
                CaughtStealing(glGame(glData.RTSGame).Steal.StealBase)
            End If
        End If

        ' This is a separate test from the one above, evaluated after the first block has run.
        If glGame(glData.RTSGame).pitch.HaveDoubleReRolled = True Then
            glGame(glData.RTSGame).pitch.NeedReRoll = 0
            ' Both batter flags are cleared before and after SetThrowError, so they end false
            ' whatever SetThrowError sets.
            If glGame(glData.RTSGame).pitch.err = True Then
                ShowChartBook("Steal", "SBEH")
                glGame(glData.RTSGame).ThisPBP.Steal = True
                glGame(glData.RTSGame).ThisPBP.BFPBatter = False
                glGame(glData.RTSGame).ThisPBP.ForwardBatter = False

                SetThrowError()
                glGame(glData.RTSGame).ThisPBP.BFPBatter = False
                glGame(glData.RTSGame).ThisPBP.ForwardBatter = False
                CopyBaseAnim(True)
            Else
                ShowChartBook("Steal", "SBENH")
            End If
        End If

        PitchControl()
    End Sub
    ''' <summary>
    ''' Same flow as Steal_PlusRollPHCD, using FielderDie against fGetFielderDef(2). Example: with
    ''' Def 3, a 6 steals and also raises the possible throw error, while a 3 is caught stealing.
    ''' </summary>
    Sub Steal_PlusRoll()
        glGame(glData.RTSGame).pitch.NeedReRoll = 0
        IncrementReRoll()
        glGame(glData.RTSGame).Steal.StealCode(glGame(glData.RTSGame).Steal.StealBase) = ""
        If glGame(glData.RTSGame).pitch.HaveDoubleReRolled = False Then
            SetFielderDie(False)
            If glGame(glData.RTSGame).Dice.FielderDie > fGetFielderDef(2) Then
                Steal(glGame(glData.RTSGame).Steal.StealBase)
                ShowChartBook("Steal", "+H")

                ' Here the error check uses the same die as the steal test, so only a 6 that has
                ' already succeeded can open the error reroll.
                If glGame(glData.RTSGame).Dice.FielderDie = 6 And glGame(glData.RTSGame).pitch.ActionChartResult = 0 Then
                    glGame(glData.RTSGame).pitch.NeedReRoll = 299 'Throw Error Reroll
                    ShowChartBook("Steal", "+PossErr")
                    glGame(glData.RTSGame).ThisPBP.Fielder(1) = 2
                    glGame(glData.RTSGame).pitch.ReRollTeam = 1 - glGame(glData.RTSGame).Bat
                    glGame(glData.RTSGame).pitch.ErrorFielder = 2
                    glGame(glData.RTSGame).ThisPBP.ErrorFielder = glGame(glData.RTSGame).pitch.ErrorFielder
                End If

            Else
                ShowChartBook("Steal", "+NH")
                CaughtStealing(glGame(glData.RTSGame).Steal.StealBase)
            End If
        End If

        If glGame(glData.RTSGame).pitch.HaveDoubleReRolled = True Then
            glGame(glData.RTSGame).pitch.NeedReRoll = 0
            If glGame(glData.RTSGame).pitch.err = True Then
                ShowChartBook("Steal", "SBEH")
                glGame(glData.RTSGame).ThisPBP.Steal = True
                glGame(glData.RTSGame).ThisPBP.BFPBatter = False
                glGame(glData.RTSGame).ThisPBP.ForwardBatter = False

                SetThrowError()
                glGame(glData.RTSGame).ThisPBP.BFPBatter = False
                glGame(glData.RTSGame).ThisPBP.ForwardBatter = False
                CopyBaseAnim(True)
            Else
                ShowChartBook("Steal", "SBENH")
            End If
        End If

        PitchControl()
    End Sub

End Module
