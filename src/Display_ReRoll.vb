' Draws the re-roll prompts for the current game (glGame(glData.RTSGame)) on the season window.
' DisplayReRoll reads pitch.NeedReRoll and sends each code to a handler. A handler does one of
' three things: builds a small chart Grid pinned to the lower right of cnvField, adds a
' team-coloured panel to stk_ReRolls through SetNewReRollGrid, or hands a rating and a
' colon-separated ReRollString_New label to ShowDiceVeryNew. Handlers such as SetFielderCheck also
' write the shared Needed field, and several write it before their Auto check so automatic games
' still move it. Chart tables put an "=" style suffix on every row except the rolled die face.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Media

Module Display_ReRoll

#Region "Main Control"

    ''' <summary>
    ''' Sends the code in pitch.NeedReRoll to its handler; Col5 only adds trace output. A code with
    ''' no matching Case falls to Case Else, which draws nothing, but the lock release at the end
    ''' still runs for it.
    ''' </summary>
    Public Sub DisplayReRoll(Optional Col5 As Boolean = False)
        ' With Col5 set, Needed and NeedReRoll are passed to TestFreeze as formatted text before
        ' any branch runs.
        If Col5 Then
            TestFreeze("Col5 Displaying Reroll 2")
            TestFreeze("Col 5 Needed=" & Format(glGame(glData.RTSGame).Needed, ""))
            TestFreeze("Col 5 Reroll=" & Format(glGame(glData.RTSGame).pitch.NeedReRoll, ""))
        End If
        ' Local copy used only to pick the branch; branches that need the value again reread
        ' pitch.NeedReRoll, which nothing in the dispatch changes before they read it.
        Dim Needed As Integer = glGame(glData.RTSGame).pitch.NeedReRoll

        Select Case Needed
            Case 2 : SetError()
            ' Code 399 passes True as Minus, so SetBatterSpeed rolls against the batter's speed
            ' less one; a speed of 4 is rolled as 3, while code 3 uses the full rating.
            Case 3, 399 : SetBatterSpeed(glGame(glData.RTSGame).pitch.NeedReRoll = 399)
            ' Codes 4 to 6 become base numbers 1 to 3 by subtracting 3; for example code 5 passes
            ' base 2 to SetRunnerSpeed and so to fGetRunner.
            Case 4 To 6 : SetRunnerSpeed(glGame(glData.RTSGame).pitch.NeedReRoll - 3)
            ' Codes 7 and 8 check the defence of ThisPBP.Fielder(1) and ThisPBP.Fielder(2)
            ' respectively.
            Case 7 : SetFielderCheck(1)
            Case 8 : SetFielderCheck(2)
            ' Code 29 passes True as NoPO, which makes ShowPitcherHold set Needed to 37 instead of
            ' 19.
            Case 9, 29 : ShowPitcherHold(glGame(glData.RTSGame).pitch.NeedReRoll = 29)
            Case 99 : ShowPitcherHoldRare()
            Case 14 : ShowPivotTable()
            Case 144 : ShowC6HR()
            Case 15 : ShowHRTable()
            Case 16 : Show1BUmpire()
            Case 17 : ShowCol5Control()
            Case 18 : ShowCatcherPB()
            Case 19 : ShowPitcherWP()
            Case 20 : ShowPitcherRaised()
            Case 21 : ShowFielderArmCheck(1)
            ' Shows the bunt umpire chart, then sets Needed to 36, the same value SetBatterBunt
            ' leaves for code 24.
            Case 22
                Display_Bunt.ShowBuntUmp(True)
                glGame(glData.RTSGame).Needed = 36
            Case 23 : SetBatterDouble()
            Case 24 : SetBatterBunt()
            Case 25 : ShowFielderArmCheck(2)
            Case 42 : ShowCol5PassedBall()
            Case 43 : ShowCol5Pickoff()
            Case 44 : ShowCol5WildPitch()
            Case 46 : ShowCol5Balk()
            Case 47 : ShowStealBalk()
            Case 34 : ShowBatterBunt()
            ' Code 35 draws nothing and only resets Needed to 3.
            Case 35 : glGame(glData.RTSGame).Needed = 3
            ' Code 36 shows the TBC advance; SetTBCSpeedRoll moves Needed to 35 and marks the
            ' pitch as re-rolled.
            Case 36 : SetTBCSpeedRoll()

            Case 37
            Case 40 : ShowPitcherHoldRare()
            Case 41 : ShowPitcherAutoStrike()
            Case 43 : Show1923Error()
            Case 45 : DisplayActionChart(True, True)
            Case 50 : ShowDoubleHigher()
            ' Passes the die in Dice.Dice(1) to the ballpark display, then sets Needed to 6.
            Case 100
                DisplayBallparkV4_New(glGame(glData.RTSGame).Dice.Dice(1))
                glGame(glData.RTSGame).Needed = 6
            Case 101 : SetBatterDouble()
            ' Codes 299, 301, 48, 302 and 402 all go through SetError; the note chooses the dice
            ' spec and the Needed value there.
            Case 299 : SetError("SBE")
            Case 301 : SetError("PO")
            Case 48 : SetError("POE")
            ' SetError has already set Needed to 27 for the TBC note before IncrementReRoll runs.
            Case 302
                SetError("TBC")
                IncrementReRoll()
            Case 402 : SetError("small6")
            ' Codes 666 and 999 clear the dice area and show fixed dice labels with no rating;
            ' SetBPECheck is the routine here that puts 999 into NeedReRoll.
            Case 666 : ClearDiceDisplay() : ShowDice("Rare_P", "", "")
            Case 999 : ClearDiceDisplay() : ShowDice("Rare_R", "Rare_W", "")
            Case 700
                ShowJump()
            Case 800 : ShowSteal_Star()
            Case 801 : ShowSteal_Plus()
            Case 802 : ShowSteal_Action()
            Case 803 : ShowSteal_PO()
            Case 810 : ShowSteal_StarPHCD()
            Case 811 : ShowSteal_PlusPHCD()
            Case 2222 : ShowCol217()
            ' Shows the fielder column, then works out a roll number from the batter's bunt rating
            ' as 1 + (rating - 1) * 2, so a rating of 3 gives 5 and a rating of 1 gives 1.
            Case 899
                ShowCol4Fielder(True, False, False)
                ClearDiceDisplay()

                Dim RollNum As Integer = 1 + (fGetBatterBunt() - 1) * 2
                ' POS starts at 2. It is cleared to 0 only when Fielder(1) is 3 or more and that
                ' fielder's adjusted infield rating is under 2; in that case RollNum also goes up
                ' by one, so 5 becomes 6.
                glGame(glData.RTSGame).ThisPBP.POS = 2
                Dim bFound As Boolean = True
                ' A Fielder(1) below 3 keeps POS at 2 and skips the infield rating check entirely.
                If glGame(glData.RTSGame).ThisPBP.Fielder(1) < 3 Then
                ElseIf fAdjustInf(glGame(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).Infield(glGame(glData.RTSGame).ThisPBP.Fielder(1))) < 2 Then
                    glGame(glData.RTSGame).ThisPBP.POS = 0
                    bFound = False
                    RollNum += 1
                End If

                ' In a manual game RollNum is recomputed from the bunt rating alone, which drops
                ' the +1 above, and the bunt chart is drawn with ShowBunt(2).
                If glGame(glData.RTSGame).Auto = False Then
                    RollNum = 1 + (fGetBatterBunt() - 1) * 2
                    ShowBunt(2)
                End If

                ' Needed becomes 39 whether or not the game is automatic.
                glGame(glData.RTSGame).Needed = 39
            ' Codes 993 to 995 stand for columns 3 to 5; ShowColReroll subtracts 990 to recover
            ' the column, and the trace lines bracket that call.
            Case 993, 994, 995
                TestFreeze("Col5 Showing Col Reroll")
                ShowColReroll()
                TestFreeze("Reroll Showing Over")
            ' Sets Needed to 22, one of the two values that SetRunnerSpeed and SetBatterSpeed
            ' leave in place.
            Case 10000 : glGame(glData.RTSGame).Needed = 22
            Case 99998
                ' The re-roll passes to the fielding side (1 - Bat) before the dice labels are
                ' shown, so the AutoReRoll test after the Select uses that team's option.
                glGame(glData.RTSGame).pitch.ReRollTeam = 1 - glGame(glData.RTSGame).Bat
                ClearDiceDisplay()
                ShowDice("Fielder_B", "", "")
            Case 99999
                glGame(glData.RTSGame).pitch.ReRollTeam = 1 - glGame(glData.RTSGame).Bat
                ClearDiceDisplay()
                ShowDice("Fielder_B", "", "")
            Case Else
        End Select
        ' Runs after every branch. When the re-roll team has AutoReRoll off, glData.Lock is
        ' cleared and KeyCount reset to 0; when it is on, both keep their current values.
        If glGame(glData.RTSGame).AutoOptions.AutoReRoll(glGame(glData.RTSGame).pitch.ReRollTeam) = False Then
            glData.Lock = False
            glData.KeyCount = 0
        End If
    End Sub

    ''' <summary>
    ''' Draws a six-face chart headed Squeeze, or Manager's Option when Rare110 is set, at the lower
    ''' right of cnvField. When ShowDice is set it adds a dice strip and, once FielderDie is
    ''' positive, marks the other faces and shows the final die. Returns before drawing anything for
    ''' automatic games.
    ''' </summary>
    Public Sub ShowRP6Table(ShowDice As Boolean, Rare110 As Boolean)
        If glGame(glData.RTSGame).Auto Then Exit Sub

        Dim myGrid As New Grid
        myGrid.Background = New SolidColorBrush(Colors.White)
        Dim L1 As Single
        L1 = GetFontSize(10, False)
        ' Every row is one fiftieth of the window height. The nine rows are the title, six faces
        ' and two rows for dice, and myHeight below uses the same nine-row total for placement.
        Dim CellHeight As Single = glSeasonW.ActualHeight / 50

        For q = 0 To 8
            myGrid.RowDefinitions.Add(New RowDefinition())
            myGrid.RowDefinitions(q).Height = New GridLength(CellHeight)
        Next
        For q = 0 To 1
            myGrid.ColumnDefinitions.Add(New ColumnDefinition())
        Next
        myGrid.ColumnDefinitions(0).Width = New GridLength(glSeasonW.ActualWidth * 0.02)
        myGrid.ColumnDefinitions(1).Width = New GridLength(glSeasonW.ActualWidth * 0.06)

        Dim myWidth, myHeight As Single
        ' myWidth equals the two column widths added together (2% + 6% of the window), so the Left
        ' value below sets the grid's right edge just inside the canvas edge.
        myWidth = glSeasonW.ActualWidth * 0.08
        myHeight = (glSeasonW.ActualHeight / 50) * 9
        Dim fBack, fFore As Color
        fBack = Colors.Black
        fFore = Colors.White
        If Rare110 Then
            AddTB(myGrid, "Manager's Option", L1, 0, 0, Colors.Black, "CB", 1, 2, 0, 0, "", False)
        Else
            AddTB(myGrid, "Squeeze", L1, 0, 0, Colors.Black, "CB", 1, 2, 0, 0, "", False)
        End If

        Dim RollNum As Integer
        RollNum = glGame(glData.RTSGame).Dice.FielderDie

        ' Outcomes per face with Rare110 off: 1, 3 and 5 Good Squeeze, 2 FC, 4 DP, 6 Single. With
        ' Rare110 on: 1, 2, 3 and 5 Good Sacrifice, 4 FC, 6 Single. Green fills mark the good
        ' outcomes, and the rest keep the red fill set just above.
        For q = 1 To 6
            Dim BorderColour As Color
            Dim TextColour As Color = Colors.Black
            BorderColour = Colors.Transparent
            BorderColour = Color.FromRgb(241, 35, 39)
            Dim Text As String = ""

            Select Case q
                Case 1, 3, 5
                    Text = "Good Squeeze"
                    If Rare110 Then Text = "Good Sacrifice"
                    BorderColour = Color.FromRgb(26, 189, 25)
                Case 2
                    Text = "FC"
                    If Rare110 Then Text = "Good Sacrifice" : BorderColour = Color.FromRgb(26, 189, 25)
                Case 4
                    Text = "DP"
                    If Rare110 Then Text = "FC"
                Case 6
                    Text = "Single"
                    BorderColour = Color.FromRgb(26, 189, 25)
            End Select
            Dim ETC As String = ""
            ' The "=" suffix applies only when a roll exists (FielderDie > 0) and dice are shown,
            ' and then to every face but the rolled one; FielderDie 4 marks faces 1, 2, 3, 5 and
            ' 6.
            If RollNum > 0 And ShowDice = True Then If RollNum <> q Then ETC = "="
            AddBorder(myGrid, q, 0, Colors.Black, Colors.Transparent, 1, 1, 1, "ML")
            AddTB(myGrid, Format(q, ""), L1, q, 0, Colors.Black, "C", 1, 1, 0, 0, "", False)

            AddBorder(myGrid, q, 1, Colors.Black, BorderColour, 1, 1, 1, "MR" & ETC)
            AddTB(myGrid, " " & Text & " ", L1, q, 1, TextColour, "CB" & ETC, 1, 1, 0, 0, "", False)
        Next

        If ShowDice Then
            Dim DiceStk As New StackPanel
            DiceStk.Orientation = Orientation.Horizontal
            DiceStk.Height = CellHeight * 2
            DiceStk.HorizontalAlignment = HorizontalAlignment.Center
            Grid.SetRow(DiceStk, 7)
            Grid.SetColumn(DiceStk, 0)
            Grid.SetRowSpan(DiceStk, 2)
            Grid.SetColumnSpan(DiceStk, 3)
            SetABDice(DiceStk, CellHeight * 1.8, True, False)
            myGrid.Children.Add(DiceStk)
            ' The final die is set only once FielderDie is positive; before that the strip shows
            ' no result.
            If RollNum > 0 Then SetFinalDice(glGame(glData.RTSGame).Dice.FielderDie, 0, 0, 0, True)
        End If

        ' Anchors the grid to the canvas's lower-right corner; with a 1000-pixel-wide window,
        ' myWidth is 80, so Left is the canvas width minus 81.6.
        myGrid.SetValue(Canvas.LeftProperty, glSeasonW.cnvField.ActualWidth - (myWidth * 1.02) + (glSeasonW.ActualWidth * 0))
        myGrid.SetValue(Canvas.TopProperty, glSeasonW.cnvField.ActualHeight - (myHeight * 1.01) + (glSeasonW.ActualWidth * 0))
        glSeasonW.cnvField.Children.Add(myGrid)
        ' Tags this grid "Bunt" among cnvField's children, the same tag ShowColRerollTableNew
        ' gives its grid.
        myGrid.Tag = "Bunt"
        ' The icon strip is collapsed while this chart is on the canvas.
        glSeasonW.stk_iconsnew.Visibility = Visibility.Collapsed
    End Sub

    ''' <summary>
    ''' Clears the dice area even in automatic games, then maps NeedReRoll 993 to 995 to columns 3
    ''' to 5. For column 5 with the Col5New season option on, the action chart is drawn instead of
    ''' the table; 995 with Col5New gives DisplayActionChart(True, False).
    ''' </summary>
    Public Sub ShowColReroll()
        ClearDiceDisplay()
        If glGame(glData.RTSGame).Auto Then Exit Sub
        If glGame(glData.RTSGame).pitch.NeedReRoll - 990 = 5 And glSeasonOptions.Col5New Then
            DisplayActionChart(True, False)
        Else
            ShowColRerollTableNew(glGame(glData.RTSGame).pitch.NeedReRoll - 990)
        End If
    End Sub

    ''' <summary>
    ''' Row labels come from the current pitcher and catcher ratings, the outs count and the base
    ''' state at draw time. A column other than 3, 4 or 5 leaves every outcome cell blank. The
    ''' marked row follows Dice.Dice(3), not FielderDie.
    ''' </summary>
    Public Sub ShowColRerollTableNew(ByVal iWhichCol As Integer)
        'This displays the entire Column specified in iWhichCol (1-5), and highlights the correct PBP
        If glGame(glData.RTSGame).Auto Then Exit Sub

        Dim myGrid As New Grid
        myGrid.Background = New SolidColorBrush(Colors.White)
        Dim L1 As Single
        L1 = GetFontSize(10, False)
        Dim CellHeight As Single = glSeasonW.ActualHeight / 50
        For q = 0 To 8
            myGrid.RowDefinitions.Add(New RowDefinition())
            myGrid.RowDefinitions(q).Height = New GridLength(CellHeight)
        Next
        For q = 0 To 1
            myGrid.ColumnDefinitions.Add(New ColumnDefinition())
        Next
        myGrid.ColumnDefinitions(0).Width = New GridLength(glSeasonW.ActualWidth * 0.02)
        myGrid.ColumnDefinitions(1).Width = New GridLength(glSeasonW.ActualWidth * 0.07)

        Dim myWidth, myHeight As Single
        myWidth = glSeasonW.ActualWidth * 0.07
        myHeight = (glSeasonW.ActualHeight / 50) * 9
        Dim fBack, fFore As Color
        fBack = Colors.Black
        fFore = Colors.White

        AddTB(myGrid, "COL " & Format(iWhichCol, "") & " Re-Roll", L1, 0, 0, Colors.Black, "CB", 1, 2, 0, 0, "", False)
        myGrid.Tag = "Bunt"

        'Show each of the 6 possible PBPs
        For q = 1 To 6
            Dim Text As String = ""
            Dim ETC As String = ""
            Dim ETC2 As String = ""
            Dim BackColour As Color = Colors.Transparent
            Dim ShadeCol As Color = Colors.Black

            ' A Dice(3) of 0 marks no row; any positive value leaves that face without the "="
            ' suffix and gives it to the other five.
            If glGame(glData.RTSGame).Dice.Dice(3) > 0 Then
                'We've just come off a stray throw - double PBP
                If glGame(glData.RTSGame).Dice.Dice(3) <> q Then ETC = "="
            End If

            AddBorder(myGrid, q, 0, Colors.Black, BackColour, 1, 1, 1, ETC & "MLMR")
            AddTB(myGrid, Format(q, ""), L1, q, 0, ShadeCol, "C" & ETC, 1, 1, 0, 0, "", False)


            Select Case iWhichCol
                Case 3
                    'Col 3 is Wild Pitch/Runner
                    Select Case q
                        Case 1, 2 : Text = "Wild Pitch"
                        Case 3 To 6 : Text = "Runner on 1st CS"
                    End Select
                Case 4
                    'Col 4 is Balk/Passed Ball/Wild Pitch/Runner
                    Select Case q
                        Case 1 : Text = "Balk"
                        Case 2 : Text = "Passed Ball"
                        Case 3 : Text = "Wild Pitch"
                        Case 4 To 6 : Text = "RUNNER (1st) CS"
                    End Select
                Case 5
                    'Col 5 is Pickoff/PB/WP/Pitch in Dirt
                    Select Case q
                        Case 1
                            ' Row 1 offers a pickoff only with no outs and Bases(2) equal to 0;
                            ' otherwise it reads as a pitch in the dirt.
                            If glGame(glData.RTSGame).Outs = 0 And glGame(glData.RTSGame).Bases(2) = 0 Then
                                Text = "Pickoff?"
                            Else
                                Text = "Pitch in dirt"
                            End If
                        Case 2

                            ' The catcher's PB rating picks row 2's text: -1 or 0 gives a certain
                            ' passed ball, 6 a pitch in the dirt, and any other value an open
                            ' passed-ball check.
                            Select Case fGetCatcherPB()
                                Case -1, 0 : Text = "Passed Ball PB=0"
                                Case 6 : Text = "Pitch in dirt PB=6"
                                Case Else : Text = "Passed Ball?"
                            End Select
                        Case 3


                            ' Row 3 checks the pitcher first: a WP of 0 shows a wild pitch even
                            ' when PB is -1. Only otherwise does a PB of exactly -1 (not 0) give
                            ' the starred passed ball.
                            Dim iPB As Integer = fGetCatcherPB()
                            Dim bPBFound As Boolean = False
                            If iPB = -1 Then bPBFound = True

                            If fGetPitcherWP() = 0 Then
                                Text = "Wild Pitch WP=0"
                            ElseIf bPBFound = True Then
                                Text = "Passed Ball PB=0*"
                            Else
                                Text = "Pitch in dirt"
                            End If
                        Case Else

                            ' Rows 4 to 6 read the pitcher's WP rating in the same way row 2 reads
                            ' PB: 0 certain, 6 pitch in dirt, any other value an open check.
                            Select Case fGetPitcherWP()
                                Case 0 : Text = "Wild Pitch WP=0"
                                Case 6 : Text = "Pitch in dirt WP=6"
                                Case Else : Text = "Wild Pitch?"
                            End Select
                    End Select

            End Select

            AddBorder(myGrid, q, 1, Colors.Black, BackColour, 1, 1, 1, ETC & "MLMR")
            AddTB(myGrid, Text, L1, q, 1, ShadeCol, "C" & ETC, 1, 1, 0, 0, "", False)

        Next

        ' The left offset is 1.8 times myWidth (7% of the window), which puts this chart further
        ' left than the other tables.
        myGrid.SetValue(Canvas.LeftProperty, glSeasonW.cnvField.ActualWidth - (myWidth * 1.8) + (glSeasonW.ActualWidth * 0))
        myGrid.SetValue(Canvas.TopProperty, glSeasonW.cnvField.ActualHeight - (myHeight * 1.1) + (glSeasonW.ActualWidth * 0))
        myGrid.Refresh()
        glSeasonW.cnvField.Children.Add(myGrid)

    End Sub

    ''' <summary>
    ''' Clears the dice area and sets Needed to 3 before the Auto exit, so automatic games change
    ''' state without drawing the chart.
    ''' </summary>
    Public Sub Show1BUmpire()
        ClearDiceDisplay()
        glGame(glData.RTSGame).Needed = 3
        If glGame(glData.RTSGame).Auto Then Exit Sub
        Show1BUmpireTableNew()
    End Sub

    ''' <summary>
    ''' Same order as Show1BUmpire: clear the dice, set Needed to 3, then draw only in manual games.
    ''' </summary>
    Public Sub ShowHRTable()
        ClearDiceDisplay()
        glGame(glData.RTSGame).Needed = 3
        If glGame(glData.RTSGame).Auto Then Exit Sub
        ShowHRTableNew()
    End Sub

    ''' <summary>
    ''' Same order again for the column 6 home-run chart.
    ''' </summary>
    Public Sub ShowC6HR()
        ClearDiceDisplay()
        glGame(glData.RTSGame).Needed = 3
        If glGame(glData.RTSGame).Auto Then Exit Sub
        ShowC6HRTableNew()
    End Sub

    ''' <summary>
    ''' Needed becomes 26 before drawing; the table call itself returns early in automatic games.
    ''' </summary>
    Public Sub SetBatterDouble()
        ClearDiceDisplay()
        glGame(glData.RTSGame).Needed = 26
        ShowBatterDoubleTableNew(True)
    End Sub

    ''' <summary>
    ''' Two-column stretch-single chart. The left column lists die faces under a red header; the
    ''' right gives Safe for faces 1 to 4 and speed- and arm-based ranges for 5 and 6. Row marking
    ''' reads Dice_Other(1), and the final dice are gated on Dice_Other(0).
    ''' </summary>
    Public Sub ShowBatterDoubleTableNew(ByVal bShowDice As Boolean)
        If glGame(glData.RTSGame).Auto Then Exit Sub

        Dim myGrid As New Grid
        myGrid.Background = New SolidColorBrush(Colors.White)
        Dim L1 As Single
        L1 = GetFontSize(10, False)
        Dim CellHeight As Single = glSeasonW.ActualHeight / 50
        For q = 0 To 9
            myGrid.RowDefinitions.Add(New RowDefinition())
            myGrid.RowDefinitions(q).Height = New GridLength(CellHeight)
        Next
        For q = 0 To 1
            myGrid.ColumnDefinitions.Add(New ColumnDefinition())
        Next
        myGrid.ColumnDefinitions(0).Width = New GridLength(glSeasonW.ActualWidth * 0.02)
        myGrid.ColumnDefinitions(1).Width = New GridLength(glSeasonW.ActualWidth * 0.05)

        Dim myWidth, myHeight As Single
        myWidth = glSeasonW.ActualWidth * 0.07
        myHeight = (glSeasonW.ActualHeight / 50) * 10
        Dim fBack, fFore As Color
        fBack = Colors.Black
        fFore = Colors.White

        AddTB(myGrid, "STRETCH SINGLE", L1, 0, 0, Colors.Black, "CB", 1, 4, 0, 0, "", False)

        ' Base is the grid column plus one. q of 0 is the header row, so each value lands on grid
        ' row q + 1, and rows 8 and 9 stay free for the dice strip.
        For Base = 1 To 2

            For q = 0 To 6
                Dim Text As String = ""
                Dim ETC2 As String = ""
                Dim ETC As String = ""
                Dim BackColour As Color = Colors.Transparent
                Dim ShadeCol As Color = Colors.Black

                If glGame(glData.RTSGame).Dice.Dice_Other(1) > 0 Then
                    'We've just come off a stray throw - double PBP
                    If glGame(glData.RTSGame).Dice.Dice_Other(1) <> q Then ETC = "="
                End If

                ' Only the right-hand column adds the right-edge code to its border style.
                Dim Join As String = "ML"
                If Base = 2 Then Join = "MLMR"

                Select Case Base
                    Case 1
                        Select Case q
                            Case 0
                                Text = "RED"
                                BackColour = Color.FromRgb(241, 35, 39)
                                ShadeCol = Colors.White
                            Case Else
                                Text = Format(q, "")
                                BackColour = Colors.Transparent
                                ShadeCol = Colors.Black
                        End Select
                    Case 2
                        Select Case q
                            Case 0
                                ShadeCol = Colors.Black
                                Text = "WHITE"
                            Case 1 To 4
                                BackColour = Color.FromRgb(26, 189, 25)
                                Text = "Safe"
                            Case 5
                                Text = "SAFE 1"
                                ' For face 5, "SAFE 1" gains a range when batter speed is above 1,
                                ' so speed 3 gives "SAFE 1-3" and speed 1 stays "SAFE 1".
                                If fGetBatterSpeed() > 1 Then Text += "-" & fGetBatterSpeed()
                            Case 6
                                Text = "SAFE "
                                ' For face 6, an arm rating of 5 gives "SAFE 6"; otherwise the
                                ' range starts one above the arm rating, so arm 3 gives "SAFE
                                ' 4-6".
                                If fGetFielderArm(glGame(glData.RTSGame).ThisPBP.Fielder(1)) = 5 Then
                                    Text += "6"
                                Else
                                    Text += Format(fGetFielderArm(glGame(glData.RTSGame).ThisPBP.Fielder(1)) + 1, "") & "-6"
                                End If
                        End Select
                End Select

                AddBorder(myGrid, q + 1, Base - 1, Colors.Black, BackColour, 1, 1, 1, ETC & Join)
                ' ETC2 stays empty throughout this table, so the text style never takes the "="
                ' suffix; only the borders do.
                AddTB(myGrid, Text, L1, q + 1, Base - 1, ShadeCol, "C" & ETC2, 1, 1, 0, 0, "", False)

            Next
        Next

        If bShowDice Then
            Dim DiceStk As New StackPanel
            DiceStk.Orientation = Orientation.Horizontal
            DiceStk.Height = CellHeight * 2
            DiceStk.HorizontalAlignment = HorizontalAlignment.Center
            Grid.SetRow(DiceStk, 8)
            Grid.SetColumn(DiceStk, 0)
            Grid.SetRowSpan(DiceStk, 2)
            Grid.SetColumnSpan(DiceStk, 2)
            SetARAWDice(DiceStk, (CellHeight * 1.8), True)
            myGrid.Children.Add(DiceStk)
            ' Final dice appear only when Dice_Other(0) is positive, and the faces shown are
            ' Dice_Other(1) and Dice_Other(2).
            If glGame(glData.RTSGame).Dice.Dice_Other(0) > 0 Then
                SetFinalDice(glGame(glData.RTSGame).Dice.Dice_Other(1), glGame(glData.RTSGame).Dice.Dice_Other(2), 0, 0, True)
            End If
        End If

        myGrid.SetValue(Canvas.LeftProperty, glSeasonW.cnvField.ActualWidth - (myWidth * 1.3) + (glSeasonW.ActualWidth * 0))
        myGrid.SetValue(Canvas.TopProperty, glSeasonW.cnvField.ActualHeight - (myHeight * 1.1) + (glSeasonW.ActualWidth * 0))
        glSeasonW.cnvField.Children.Add(myGrid)
    End Sub

    ''' <summary>
    ''' Chart of HR or single for results 11 and 12. Each die face looks up a 0/1 entry in
    ''' glRaftTables, where 1 shows HR on a dark green fill. The dice strip is always added here; no
    ''' flag turns it off.
    ''' </summary>
    Public Sub ShowC6HRTableNew()
        If glGame(glData.RTSGame).Auto Then Exit Sub

        Dim myGrid As New Grid
        myGrid.Background = New SolidColorBrush(Colors.White)
        Dim L1 As Single
        L1 = GetFontSize(10, False)
        Dim CellHeight As Single = glSeasonW.ActualHeight / 50
        For q = 0 To 9
            myGrid.RowDefinitions.Add(New RowDefinition())
            myGrid.RowDefinitions(q).Height = New GridLength(CellHeight)
        Next
        For q = 0 To 1
            myGrid.ColumnDefinitions.Add(New ColumnDefinition())
        Next
        myGrid.ColumnDefinitions(0).Width = New GridLength(glSeasonW.ActualWidth * 0.02)
        myGrid.ColumnDefinitions(1).Width = New GridLength(glSeasonW.ActualWidth * 0.04)

        Dim myWidth, myHeight As Single
        myWidth = glSeasonW.ActualWidth * 0.06
        myHeight = (glSeasonW.ActualHeight / 50) * 10
        Dim fBack, fFore As Color
        fBack = Colors.Black
        fFore = Colors.White

        AddTB(myGrid, "HOME RUN?", L1, 0, 0, Colors.Black, "CB", 1, 4, 0, 0, "", False)

        ' Row 12 of glRaftTables is the default. A park row replaces it only when both the BPRAFT
        ' season option and the park's bRAFT flag are set, and fGetBatterHand = 1 switches from
        ' the left-handed row to RAFT_Col6_RHB.
        Dim bRaft As Integer = 12
        If glSeasonOptions.BPRAFT And glGame(glData.RTSGame).Park.bRAFT Then
            bRaft = glGame(glData.RTSGame).Park.RAFT_Col6_LHB
            If fGetBatterHand() = 1 Then bRaft = glGame(glData.RTSGame).Park.RAFT_Col6_RHB
        End If
        For Base = 1 To 2

            For q = 0 To 6
                Dim Text As String = ""
                Dim ETC2 As String = ""
                Dim ETC As String = ""
                Dim BackColour As Color = Colors.Transparent
                Dim ShadeCol As Color = Colors.Black

                If glGame(glData.RTSGame).Dice.FielderDie > 0 Then
                    'We've just come off a stray throw - double PBP
                    If glGame(glData.RTSGame).Dice.FielderDie <> q Then ETC = "="
                End If

                Dim Join As String = "ML"
                If Base = 2 Then Join = "MLMR"

                Select Case Base
                    Case 1
                        Select Case q
                            Case 0
                                Text = "Die#"
                            Case Else
                                Text = Format(q, "")
                                BackColour = Colors.Transparent
                                ShadeCol = Colors.Black
                        End Select
                    Case 2
                        ' Result 11 reads entries 13 to 18 (12 + face), and any other result reads
                        ' 19 to 24 (18 + face); result 12 with face 2 reads entry 20.
                        If glGame(glData.RTSGame).pitch.Result = 11 Then
                            Select Case q
                                Case 0
                                    ShadeCol = Color.FromRgb(241, 35, 39)
                                    Text = "11"
                                    ETC2 = "B"
                                Case 1 To 6
                                    If glRaftTables(bRaft, 12 + q) = 1 Then
                                        BackColour = Color.FromRgb(6, 76, 6)
                                        Text = "HR"
                                        ShadeCol = Colors.White
                                    Else
                                        BackColour = Color.FromRgb(26, 189, 25)
                                        Text = "1B"
                                    End If
                            End Select
                        Else
                            Select Case q
                                Case 0
                                    ShadeCol = Color.FromRgb(241, 35, 39)
                                    Text = "12"
                                Case 1 To 6
                                    If glRaftTables(bRaft, 18 + q) = 1 Then
                                        BackColour = Color.FromRgb(6, 76, 6)
                                        Text = "HR"
                                        ShadeCol = Colors.White
                                    Else
                                        BackColour = Color.FromRgb(26, 189, 25)
                                        Text = "1B"
                                    End If
                            End Select
                        End If
                End Select

                AddBorder(myGrid, q + 1, Base - 1, Colors.Black, BackColour, 1, 1, 1, ETC & Join)
                AddTB(myGrid, Text, L1, q + 1, Base - 1, ShadeCol, "C" & ETC2, 1, 1, 0, 0, "", False)

            Next
        Next

        Dim DiceStk As New StackPanel
        DiceStk.Orientation = Orientation.Horizontal
        DiceStk.Height = CellHeight * 2
        DiceStk.HorizontalAlignment = HorizontalAlignment.Center
        Grid.SetRow(DiceStk, 8)
        Grid.SetColumn(DiceStk, 0)
        Grid.SetRowSpan(DiceStk, 2)
        Grid.SetColumnSpan(DiceStk, 2)
        SetABDice(DiceStk, (CellHeight * 1.8), True, False)
        myGrid.Children.Add(DiceStk)
        If glGame(glData.RTSGame).Dice.FielderDie > 0 Then
            SetFinalDice(glGame(glData.RTSGame).Dice.FielderDie, 0, 0, 0, True)
        End If

        myGrid.SetValue(Canvas.LeftProperty, glSeasonW.cnvField.ActualWidth - (myWidth * 1.3) + (glSeasonW.ActualWidth * 0))
        myGrid.SetValue(Canvas.TopProperty, glSeasonW.cnvField.ActualHeight - (myHeight * 1.1) + (glSeasonW.ActualWidth * 0))
        glSeasonW.cnvField.Children.Add(myGrid)
    End Sub

    ''' <summary>
    ''' Foul-or-HR chart whose HR faces depend on fHome and fVisitor: home gives HR only on 6,
    ''' visitor on 2 to 6, and when neither is true the even faces 2, 4 and 6. fHome is tested
    ''' first, so it decides when both are true.
    ''' </summary>
    Public Sub ShowHRTableNew()
        If glGame(glData.RTSGame).Auto Then Exit Sub

        Dim myGrid As New Grid
        myGrid.Background = New SolidColorBrush(Colors.White)
        Dim L1 As Single
        L1 = GetFontSize(10, False)
        Dim CellHeight As Single = glSeasonW.ActualHeight / 50
        For q = 0 To 9
            myGrid.RowDefinitions.Add(New RowDefinition())
            myGrid.RowDefinitions(q).Height = New GridLength(CellHeight)
        Next
        For q = 0 To 1
            myGrid.ColumnDefinitions.Add(New ColumnDefinition())
        Next
        myGrid.ColumnDefinitions(0).Width = New GridLength(glSeasonW.ActualWidth * 0.02)
        myGrid.ColumnDefinitions(1).Width = New GridLength(glSeasonW.ActualWidth * 0.04)

        Dim myWidth, myHeight As Single
        myWidth = glSeasonW.ActualWidth * 0.06
        myHeight = (glSeasonW.ActualHeight / 50) * 10
        Dim fBack, fFore As Color
        fBack = Colors.Black
        fFore = Colors.White

        AddTB(myGrid, "FOUL/HR", L1, 0, 0, Colors.Black, "CB", 1, 4, 0, 0, "", False)

        For Base = 1 To 2

            For q = 0 To 6
                Dim Text As String = ""
                Dim ETC2 As String = ""
                Dim ETC As String = ""
                Dim BackColour As Color = Colors.Transparent
                Dim ShadeCol As Color = Colors.Black

                If glGame(glData.RTSGame).Dice.FielderDie > 0 Then
                    'We've just come off a stray throw - double PBP
                    If glGame(glData.RTSGame).Dice.FielderDie <> q Then ETC = "="
                End If

                Dim Join As String = "ML"
                If Base = 2 Then Join = "MLMR"

                Select Case Base
                    Case 1
                        Select Case q
                            Case 0
                                Text = "Die#"
                            Case Else
                                Text = Format(q, "")
                                BackColour = Colors.Transparent
                                ShadeCol = Colors.Black
                        End Select
                    Case 2
                        If fHome() Then
                            Select Case q
                                Case 6 : BackColour = Color.FromRgb(26, 189, 25) : Text = "HR"
                                Case Else : BackColour = Color.FromRgb(241, 35, 39) : Text = "Foul"
                            End Select
                        ElseIf fVisitor() Then
                            Select Case q
                                Case 2 To 6 : BackColour = Color.FromRgb(26, 189, 25) : Text = "HR"
                                Case Else : BackColour = Color.FromRgb(241, 35, 39) : Text = "Foul"
                            End Select
                        Else
                            Select Case q
                                Case 2, 4, 6 : BackColour = Color.FromRgb(26, 189, 25) : Text = "HR"
                                Case Else : BackColour = Color.FromRgb(241, 35, 39) : Text = "Foul"
                            End Select
                        End If
                End Select

                ' Only the right column's face rows get a filled border; the left column and both
                ' header cells show text without a bordered box.
                If q <> 0 And Base = 2 Then AddBorder(myGrid, q + 1, Base - 1, Colors.Black, BackColour, 1, 1, 1, ETC & Join)
                AddTB(myGrid, Text, L1, q + 1, Base - 1, ShadeCol, "C" & ETC2, 1, 1, 0, 0, "", False)

            Next
        Next

        Dim DiceStk As New StackPanel
        DiceStk.Orientation = Orientation.Horizontal
        DiceStk.Height = CellHeight * 2
        DiceStk.HorizontalAlignment = HorizontalAlignment.Center
        Grid.SetRow(DiceStk, 8)
        Grid.SetColumn(DiceStk, 0)
        Grid.SetRowSpan(DiceStk, 2)
        Grid.SetColumnSpan(DiceStk, 2)
        SetABDice(DiceStk, (CellHeight * 1.8), True, False)
        myGrid.Children.Add(DiceStk)
        If glGame(glData.RTSGame).Dice.FielderDie > 0 Then
            SetFinalDice(glGame(glData.RTSGame).Dice.FielderDie, 0, 0, 0, True)
        End If

        myGrid.SetValue(Canvas.LeftProperty, glSeasonW.cnvField.ActualWidth - (myWidth * 1.3) + (glSeasonW.ActualWidth * 0))
        myGrid.SetValue(Canvas.TopProperty, glSeasonW.cnvField.ActualHeight - (myHeight * 1.1) + (glSeasonW.ActualWidth * 0))
        glSeasonW.cnvField.Children.Add(myGrid)
    End Sub

    ''' <summary>
    ''' Safe-or-out chart for 1B umpire results 20 and 21, built from glRaftTables entries where 1
    ''' means Safe. The table row is 12 unless the BPRAFT option and the park's bRAFT flag select
    ''' RAFT_Col4.
    ''' </summary>
    Public Sub Show1BUmpireTableNew()
        If glGame(glData.RTSGame).Auto Then Exit Sub

        Dim myGrid As New Grid
        myGrid.Background = New SolidColorBrush(Colors.White)
        Dim L1 As Single
        L1 = GetFontSize(10, False)
        Dim CellHeight As Single = glSeasonW.ActualHeight / 50
        For q = 0 To 9
            myGrid.RowDefinitions.Add(New RowDefinition())
            myGrid.RowDefinitions(q).Height = New GridLength(CellHeight)
        Next
        For q = 0 To 1
            myGrid.ColumnDefinitions.Add(New ColumnDefinition())
        Next
        myGrid.ColumnDefinitions(0).Width = New GridLength(glSeasonW.ActualWidth * 0.02)
        myGrid.ColumnDefinitions(1).Width = New GridLength(glSeasonW.ActualWidth * 0.04)

        Dim myWidth, myHeight As Single
        myWidth = glSeasonW.ActualWidth * 0.06
        myHeight = (glSeasonW.ActualHeight / 50) * 10
        Dim fBack, fFore As Color
        fBack = Colors.Black
        fFore = Colors.White

        AddTB(myGrid, "1B UMPIRE", L1, 0, 0, Colors.Black, "CB", 1, 4, 0, 0, "", False)

        For Base = 1 To 2

            For q = 0 To 6
                Dim Text As String = ""
                Dim ETC2 As String = ""
                Dim ETC As String = ""
                Dim BackColour As Color = Colors.Transparent
                Dim ShadeCol As Color = Colors.Black

                If glGame(glData.RTSGame).Dice.FielderDie > 0 Then
                    'We've just come off a stray throw - double PBP
                    If glGame(glData.RTSGame).Dice.FielderDie <> q Then ETC = "="
                End If

                Dim Join As String = "ML"
                If Base = 2 Then Join = "MLMR"

                Select Case Base
                    Case 1
                        Select Case q
                            Case 0
                                Text = "Die#"
                            Case Else
                                Text = Format(q, "")
                                BackColour = Colors.Transparent
                                ShadeCol = Colors.Black
                        End Select
                    Case 2
                        ' Result 20 reads entries 1 to 6 (the face itself), and any other result
                        ' reads 7 to 12 (face + 6); face 4 on result 21 reads entry 10.
                        If glGame(glData.RTSGame).pitch.Result = 20 Then
                            Select Case q
                                Case 0
                                    ShadeCol = Color.FromRgb(241, 35, 39)
                                    Text = "20"
                                    ETC2 = "B"
                                Case 1 To 6
                                    Dim bRaft As Integer = 12
                                    If glSeasonOptions.BPRAFT And glGame(glData.RTSGame).Park.bRAFT Then bRaft = glGame(glData.RTSGame).Park.RAFT_Col4
                                    If glRaftTables(bRaft, q) = 1 Then
                                        BackColour = Color.FromRgb(26, 189, 25)
                                        Text = "Safe"
                                    Else
                                        BackColour = Color.FromRgb(241, 35, 39)
                                        Text = "Out"
                                    End If
                            End Select
                        Else
                            Select Case q
                                Case 0
                                    ShadeCol = Color.FromRgb(241, 35, 39)
                                    Text = "21"
                                Case 1 To 6
                                    Dim bRaft As Integer = 12
                                    If glSeasonOptions.BPRAFT And glGame(glData.RTSGame).Park.bRAFT Then bRaft = glGame(glData.RTSGame).Park.RAFT_Col4

                                    If glRaftTables(bRaft, q + 6) = 1 Then
                                        BackColour = Color.FromRgb(26, 189, 25)
                                        Text = "Safe"
                                    Else
                                        BackColour = Color.FromRgb(241, 35, 39)
                                        Text = "Out"
                                    End If
                            End Select
                        End If
                End Select

                AddBorder(myGrid, q + 1, Base - 1, Colors.Black, BackColour, 1, 1, 1, ETC & Join)
                AddTB(myGrid, Text, L1, q + 1, Base - 1, ShadeCol, "C" & ETC2, 1, 1, 0, 0, "", False)

            Next
        Next

        Dim DiceStk As New StackPanel
        DiceStk.Orientation = Orientation.Horizontal
        DiceStk.Height = CellHeight * 2
        DiceStk.HorizontalAlignment = HorizontalAlignment.Center
        Grid.SetRow(DiceStk, 8)
        Grid.SetColumn(DiceStk, 0)
        Grid.SetRowSpan(DiceStk, 2)
        Grid.SetColumnSpan(DiceStk, 2)
        SetABDice(DiceStk, (CellHeight * 1.8), True, False)
        myGrid.Children.Add(DiceStk)
        If glGame(glData.RTSGame).Dice.FielderDie > 0 Then
            SetFinalDice(glGame(glData.RTSGame).Dice.FielderDie, 0, 0, 0, True)
        End If

        myGrid.SetValue(Canvas.LeftProperty, glSeasonW.cnvField.ActualWidth - (myWidth * 1.3) + (glSeasonW.ActualWidth * 0))
        myGrid.SetValue(Canvas.TopProperty, glSeasonW.cnvField.ActualHeight - (myHeight * 1.1) + (glSeasonW.ActualWidth * 0))
        glSeasonW.cnvField.Children.Add(myGrid)
    End Sub

    ''' <summary>
    ''' Sets Needed to 3 before the Auto exit, then draws the pivot roll only in manual games.
    ''' </summary>
    Public Sub ShowPivotTable()
        glGame(glData.RTSGame).Needed = 3
        If glGame(glData.RTSGame).Auto Then Exit Sub

        DisplayPivotTableNew()

    End Sub

    ''' <summary>
    ''' Builds the pivot roll target from the defence of ThisPBP.Fielder(2): 5 minus the rating for
    ''' result 7, and 7 minus it for any other result, floored at 0. A rating of 3 gives 2 on result
    ''' 7 and 4 otherwise; a rating of 6 on result 7 gives -1, which is raised to 0. This routine
    ''' has no Auto check of its own.
    ''' </summary>
    Public Sub DisplayPivotTableNew(Optional Dice As Integer = 0)

        Dim Def As Integer = fGetFielderDef(glGame(glData.RTSGame).ThisPBP.Fielder(2))

        If glGame(glData.RTSGame).pitch.Result = 7 Then
            Def = 5 - Def
        Else
            Def = 7 - Def
        End If
        If Def < 0 Then Def = 0

        glGame(glData.RTSGame).ReRollString_New = "Pivot:FC:DP"
        ShowDiceVeryNew(glGame(glData.RTSGame).ThisPBP.Fielder(2), "AB", Def, True)

    End Sub

    ''' <summary>
    ''' Shows the dice labels and sets Needed to 3 before the Auto exit. The text colour comes from
    ''' the fielding team (1 - Bat), while SetNewReRollGrid colours its panel from pitch.ReRollTeam,
    ''' so the two can differ.
    ''' </summary>
    Public Sub Show1923Error()
        ClearDiceDisplay()
        ShowDice("1923_B", "", "")
        glGame(glData.RTSGame).Needed = 3

        If glGame(glData.RTSGame).Auto Then Exit Sub

        Dim bat As Integer = 1 - glGame(glData.RTSGame).Bat
        Dim L1 As Single

        L1 = GetFontSize(13, False)

        Dim myGrid As Grid = SetNewReRollGrid()

        ' Three equal star-sized rows share the panel's height; the two labels go in rows 0 and 1.
        For q = 0 To 2
            myGrid.RowDefinitions.Add(New RowDefinition())
            myGrid.RowDefinitions(q).Height = New GridLength(1, GridUnitType.Star)
        Next

        Dim ForeColour As Long
        ForeColour = glTeamsDB(glGA(glData.RTSGame).Team(bat).id).ForeColour(0)
        ' The stored Long colour is split into red, green and blue parts through fRGB_R, fRGB_G
        ' and fRGB_B to build the Color.
        Dim myFore As Color = Color.FromRgb(fRGB_R(ForeColour), fRGB_G(ForeColour), fRGB_B(ForeColour))

        AddTB(myGrid, "Error Check", L1, 0, 0, myFore, "C", 1, 1, 0, 0, "", False)
        AddTB(myGrid, "Roll One Die", L1, 1, 0, myFore, "C", 1, 1, 0, 0, "", False)

    End Sub

    ''' <summary>
    ''' Sets NeedReRoll to 999, which DisplayReRoll turns into the Rare_R and Rare_W dice, and sets
    ''' Needed to 6.
    ''' </summary>
    Public Sub SetBPECheck()
        glGame(glData.RTSGame).pitch.NeedReRoll = 999
        glGame(glData.RTSGame).Needed = 6
    End Sub

    ''' <summary>
    ''' Shows the TBC advance, sets Needed to 35 (a value the speed checks leave in place) and flags
    ''' the pitch as re-rolled.
    ''' </summary>
    Public Sub SetTBCSpeedRoll()
        ShowTBCAdvance()
        glGame(glData.RTSGame).Needed = 35
        glGame(glData.RTSGame).pitch.HaveReRolled = True

    End Sub


    ''' <summary>
    ''' Rolls against the pitch code's Raised text. Val turns a non-numeric string into 0 before
    ''' CInt, so such a code rolls against 0.
    ''' </summary>
    Public Sub ShowCol5Control()
        glGame(glData.RTSGame).Needed = 3
        glGame(glData.RTSGame).ReRollString_New = "Control:Walk:2 Balls"
        ShowDiceVeryNew(1, "AB", CInt(Val(glGame(glData.RTSGame).pitch.PitchCode.Raised)), True)
    End Sub

    ''' <summary>
    ''' Rolls the first fielder's defence with the "ABBB" dice spec, then sets Needed to 25.
    ''' </summary>
    Public Sub ShowDoubleHigher()
        ShowDiceVeryNew(glGame(glData.RTSGame).ThisPBP.Fielder(1), "ABBB", fGetFielderDef(glGame(glData.RTSGame).ThisPBP.Fielder(1)), True)
        glGame(glData.RTSGame).Needed = 25
    End Sub


    ''' <summary>
    ''' fielder indexes ThisPBP.Fielder (DisplayReRoll passes 1 or 2), and that entry supplies both
    ''' the first argument and the defence rating. The default label applies only when
    ''' ReRollString_New is still empty, so a label set earlier by a caller wins.
    ''' </summary>
    Public Sub SetFielderCheck(ByVal fielder As Integer)

        If glGame(glData.RTSGame).ReRollString_New = "" Then glGame(glData.RTSGame).ReRollString_New = "Def:OUT:Single"
        ShowDiceVeryNew(glGame(glData.RTSGame).ThisPBP.Fielder(fielder), "AB", fGetFielderDef(glGame(glData.RTSGame).ThisPBP.Fielder(fielder)), True)
        glGame(glData.RTSGame).Needed = 3

    End Sub

    ''' <summary>
    ''' Always overwrites the label, leaving its first field empty, and rolls with first argument 1
    ''' and a rating of 0.
    ''' </summary>
    Public Sub ShowCol217()
        glGame(glData.RTSGame).ReRollString_New = ":K:Sac F"
        ShowDiceVeryNew(1, "AB", 0, True)
        glGame(glData.RTSGame).Needed = 3
    End Sub

    ''' <summary>
    ''' Rolls the pitcher's WP rating with first argument 1; the label is filled only if still
    ''' empty.
    ''' </summary>
    Public Sub ShowPitcherWP()
        If glGame(glData.RTSGame).ReRollString_New = "" Then glGame(glData.RTSGame).ReRollString_New = "WP:WP:---"
        ShowDiceVeryNew(1, "AB", fGetPitcherWP(), True)
        glGame(glData.RTSGame).Needed = 3
    End Sub

    ''' <summary>
    ''' Rolls the catcher's PB rating with first argument 2; the label is filled only if still
    ''' empty.
    ''' </summary>
    Public Sub ShowCatcherPB()
        If glGame(glData.RTSGame).ReRollString_New = "" Then glGame(glData.RTSGame).ReRollString_New = "PB:PB:---"
        ShowDiceVeryNew(2, "AB", fGetCatcherPB(), True)
        glGame(glData.RTSGame).Needed = 3
    End Sub

    ''' <summary>
    ''' Same roll as ShowPitcherHold, but Needed is always set to 3.
    ''' </summary>
    Public Sub ShowPitcherHoldRare(Optional NoPO As Boolean = False)
        If glGame(glData.RTSGame).ReRollString_New = "" Then glGame(glData.RTSGame).ReRollString_New = "Hold:SB:Hold"
        ShowDiceVeryNew(1, "AB", fGetPitcherHold(), True)
        glGame(glData.RTSGame).Needed = 3
    End Sub

    ''' <summary>
    ''' Rolls against fGetPitcher41 and leaves ReRollString_New exactly as it is.
    ''' </summary>
    Public Sub ShowPitcherAutoStrike(Optional NoPO As Boolean = False)
        ShowDiceVeryNew(1, "AB", fGetPitcher41(), True)
        glGame(glData.RTSGame).Needed = 3
    End Sub

    ''' <summary>
    ''' Needed is 19 by default and 37 when NoPO is True; DisplayReRoll passes True for code 29.
    ''' </summary>
    Public Sub ShowPitcherHold(Optional NoPO As Boolean = False)
        If glGame(glData.RTSGame).ReRollString_New = "" Then glGame(glData.RTSGame).ReRollString_New = "Hold:SB:Hold"
        ShowDiceVeryNew(1, "AB", fGetPitcherHold(), True)
        If Not NoPO Then
            glGame(glData.RTSGame).Needed = 19
        Else
            glGame(glData.RTSGame).Needed = 37
        End If

    End Sub

    ''' <summary>
    ''' Always overwrites the label and rolls against the Raised pitch code, converted with Val as
    ''' in ShowCol5Control.
    ''' </summary>
    Public Sub ShowPitcherRaised()
        glGame(glData.RTSGame).ReRollString_New = "Control:HR:Single"
        ShowDiceVeryNew(1, "AB", CInt(Val(glGame(glData.RTSGame).pitch.PitchCode.Raised)), True)
        glGame(glData.RTSGame).Needed = 3
    End Sub

    ''' <summary>
    ''' Same pattern as SetFielderCheck but with the arm rating; DisplayReRoll passes fielder 1 for
    ''' code 21 and 2 for code 25.
    ''' </summary>
    Public Sub ShowFielderArmCheck(ByVal fielder As Integer)

        If glGame(glData.RTSGame).ReRollString_New = "" Then glGame(glData.RTSGame).ReRollString_New = "Arm:OUT:Single"
        ShowDiceVeryNew(glGame(glData.RTSGame).ThisPBP.Fielder(fielder), "AB", fGetFielderArm(glGame(glData.RTSGame).ThisPBP.Fielder(fielder)), True)
        glGame(glData.RTSGame).Needed = 3

    End Sub

    ''' <summary>
    ''' Base (1 to 3 from DisplayReRoll) selects the runner through fGetRunner and is also the first
    ''' argument to ShowDiceVeryNew. As in the other speed and bunt rolls, the last argument is
    ''' False.
    ''' </summary>
    Public Sub SetRunnerSpeed(ByVal Base As Integer)
        If glGame(glData.RTSGame).ReRollString_New = "" Then glGame(glData.RTSGame).ReRollString_New = "Speed:OUT:Safe"
        ShowDiceVeryNew(Base, "AB", fGetRunner(Base).Speed, False)
        ' Needed becomes 3 unless it already holds 22 or 35; after SetTBCSpeedRoll has set 35, for
        ' example, it stays 35.
        If glGame(glData.RTSGame).Needed <> 22 And glGame(glData.RTSGame).Needed <> 35 Then glGame(glData.RTSGame).Needed = 3
    End Sub

    ''' <summary>
    ''' Always overwrites the label and rolls the batter's bunt rating with first argument 0; Needed
    ''' 36 matches what DisplayReRoll sets for code 22.
    ''' </summary>
    Public Sub SetBatterBunt()

        glGame(glData.RTSGame).ReRollString_New = "Bunt:Foul:Steal?"
        ShowDiceVeryNew(0, "AB", fGetBatterBunt(), False)
        glGame(glData.RTSGame).Needed = 36

    End Sub

    ''' <summary>
    ''' Same bunt roll as SetBatterBunt, but with different outcome labels and Needed set to 3.
    ''' </summary>
    Public Sub ShowBatterBunt()
        glGame(glData.RTSGame).ReRollString_New = "Bunt:Safe:OUT"
        ShowDiceVeryNew(0, "AB", fGetBatterBunt(), False)
        glGame(glData.RTSGame).Needed = 3

    End Sub

    ''' <summary>
    ''' Minus lowers the speed rating by one before the roll, so 5 becomes 4; DisplayReRoll sets it
    ''' for code 399. Needed follows the same 22/35 rule as SetRunnerSpeed.
    ''' </summary>
    Public Sub SetBatterSpeed(Optional ByVal Minus As Boolean = False)
        If glGame(glData.RTSGame).ReRollString_New = "" Then glGame(glData.RTSGame).ReRollString_New = "Speed:OUT:Safe"
        If Minus Then
            ShowDiceVeryNew(0, "AB", fGetBatterSpeed() - 1, False)
        Else
            ShowDiceVeryNew(0, "AB", fGetBatterSpeed(), False)
        End If
        If glGame(glData.RTSGame).Needed <> 22 And glGame(glData.RTSGame).Needed <> 35 Then glGame(glData.RTSGame).Needed = 3
    End Sub



    ''' <summary>
    ''' Gives the re-roll to the fielding side (1 - Bat), clears field children, and rolls the first
    ''' fielder's defence with an empty dice spec. A pitch.Bat of 60 changes the label's first
    ''' outcome from Single to Double. Needed is not changed here.
    ''' </summary>
    Public Sub ShowCol25660(Optional ByVal bBPE As Boolean = False)
        glGame(glData.RTSGame).pitch.ReRollTeam = 1 - glGame(glData.RTSGame).Bat
        ClearFieldChildren(True, False)
        glGame(glData.RTSGame).ReRollString_New = "Def:Single:OUT"
        If glGame(glData.RTSGame).pitch.Bat = 60 Then glGame(glData.RTSGame).ReRollString_New = "Def:Double:OUT"
        ShowDiceVeryNew(glGame(glData.RTSGame).ThisPBP.Fielder(1), "", fGetFielderDef(glGame(glData.RTSGame).ThisPBP.Fielder(1)), True)

    End Sub

    ''' <summary>
    ''' Creates a bordered panel in stk_ReRolls and returns its inner Grid for the caller to fill;
    ''' the panel is already in the window when the function returns.
    ''' </summary>
    Public Function SetNewReRollGrid(Optional bBW As Boolean = False, Optional ByVal Insert As Integer = 0, Optional ByVal NoResize As Boolean = False, Optional ByVal iWidth As Integer = 0) As Grid

        Dim myBorder As New Border
        Dim myGrid As New Grid
        ' Colours come from the team in pitch.ReRollTeam, which DisplayReRoll codes 99998 and
        ' 99999 set to the fielding side.
        Dim bat As Integer = glGame(glData.RTSGame).pitch.ReRollTeam

        Dim ForeColour As Long
        ' When the highlight colour equals the background colour, the fore colour is used for the
        ' border instead, so the border is not drawn in the background colour from the highlight.
        If glTeamsDB(glGA(glData.RTSGame).Team(bat).id).HighColour(0) = glTeamsDB(glGA(glData.RTSGame).Team(bat).id).BackColour(0) Then
            ForeColour = glTeamsDB(glGA(glData.RTSGame).Team(bat).id).ForeColour(0)
        Else
            ForeColour = glTeamsDB(glGA(glData.RTSGame).Team(bat).id).HighColour(0)
        End If

        With myBorder
            .Margin = New Thickness(0)
            .BorderThickness = New Thickness(2)
            .CornerRadius = New CornerRadius(2)
            .Padding = New Thickness(fGetMargin(4))
            ' bBW gives a plain black border on white and ignores the team colours.
            If bBW Then
                .BorderBrush = Brushes.Black
                .Background = Brushes.White
            Else
                .BorderBrush = New SolidColorBrush(Color.FromRgb(fRGB_R(ForeColour), fRGB_G(ForeColour), fRGB_B(ForeColour)))
                Dim BackColour As Long
                BackColour = glTeamsDB(glGA(glData.RTSGame).Team(bat).id).BackColour(0)
                .Background = New SolidColorBrush(Color.FromRgb(fRGB_R(BackColour), fRGB_G(BackColour), fRGB_B(BackColour)))
            End If

            ' NoResize keeps the default vertical alignment instead of stretching; an iWidth of 0
            ' or less leaves the width unset.
            If NoResize = False Then .VerticalAlignment = VerticalAlignment.Stretch
            If iWidth > 0 Then .Width = iWidth
            .HorizontalAlignment = HorizontalAlignment.Stretch
        End With

        With myGrid
            .Margin = New Thickness(fGetMargin(5))
            If NoResize = False Then
            End If
            .HorizontalAlignment = HorizontalAlignment.Center
            .Background = Brushes.Transparent
        End With

        myBorder.Child = myGrid
        ' An Insert above 0 places the panel at that index, while 0 appends, so index 0 itself
        ' cannot be chosen. An index greater than the current child count raises an out-of-range
        ' exception.
        If Insert > 0 Then
            glSeasonW.stk_ReRolls.Children.Insert(Insert, myBorder)
        Else
            glSeasonW.stk_ReRolls.Children.Add(myBorder)
        End If

        Return myGrid

    End Function

    ''' <summary>
    ''' Rolls the error check for the fielder at pitch.ErrorFielder on the fielding side (1 - Bat)
    ''' against that fielder's error rating. Note chooses the dice spec and the Needed value that
    ''' follows.
    ''' </summary>
    Public Sub SetError(Optional Note As String = "")
        Dim c, p, Stat As Integer
        Dim L1 As Single
        L1 = GetFontSize(12, False)
        c = 1 - glGame(glData.RTSGame).Bat
        ' The position becomes a lineup index through Field, and that index then becomes the
        ' player's id through glGA's BatStats.
        p = glGame(glData.RTSGame).Team(c).Field(glGame(glData.RTSGame).pitch.ErrorFielder)
        p = glGA(glData.RTSGame).Team(c).BatStats(p).id
        Stat = fGetFielderError(glGame(glData.RTSGame).pitch.ErrorFielder)

        ' Always overwrites the label, unlike the checks that keep a label set earlier.
        glGame(glData.RTSGame).ReRollString_New = "Error:Error:--"
        ' The "small6" note adds AB dice to the usual ARAW spec.
        If Note = "small6" Then
            ShowDiceVeryNew(glGame(glData.RTSGame).pitch.ErrorFielder, "ARAWAB", Stat, True)
        Else
            ShowDiceVeryNew(glGame(glData.RTSGame).pitch.ErrorFielder, "ARAW", Stat, True)
        End If

        ' Needed by note: SBE 15, TBC 27, PO 18, POE 48, small6 28. An empty or unknown note gives
        ' 2, as for DisplayReRoll code 2.
        If Note = "SBE" Then
            glGame(glData.RTSGame).Needed = 15
        ElseIf Note = "TBC" Then
            glGame(glData.RTSGame).Needed = 27
        ElseIf Note = "PO" Then
            glGame(glData.RTSGame).Needed = 18
        ElseIf Note = "POE" Then
            glGame(glData.RTSGame).Needed = 48
        ElseIf Note = "small6" Then
            glGame(glData.RTSGame).Needed = 28
        Else
            glGame(glData.RTSGame).Needed = 2
        End If

    End Sub


#End Region

End Module
