' Resolves a stolen-base attempt with an action chart of eleven lettered lines, each holding one
' result digit per dice row from 2 to 12. ShowSteal_Action turns the runner's steal letter into
' glGame(glData.RTSGame).Action_Line and draws the chart. Steal_ActionRoll then reads the digit
' for the rolled row into pitch.ActionChartResult and acts on it. Some results set
' pitch.NeedReRoll, and a later call with HaveDoubleReRolled or HaveTripleReRolled set settles
' holds, errors and balks from the stored result. DisplayActionChart draws the same table as an
' overlay, and ShowSteal_PO sets up a pickoff hold roll for the fielding team.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Media
Imports PC_Replay_Baseball.Display_Dice
Imports PC_Replay_Baseball.Library_AllProjects
Imports PC_Replay_Baseball.Engine_Stuff
Imports PC_Replay_Baseball.Engine_PitchBall
Imports PC_Replay_Baseball.m_Def_Globals
Imports PC_Replay_Baseball.m_Dice
Imports PC_Replay_Baseball.m_ShowCards
Imports PC_Replay_Baseball.Engine_Stealing
Imports PC_Replay_Baseball.Anim_Display
Imports PC_Replay_Baseball.Anim_Comm
Imports PC_Replay_Baseball.LoadXML_Defensive

Module Engine_Steal_ActionChart
    ''' <summary>
    ''' Sets Action_Line from the steal letter of the runner on Steal.StealBase, then shows the
    ''' chart unless the game is in Auto mode. It must run before Steal_ActionRoll, which reads
    ''' Action_Line.
    ''' </summary>
    Public Sub ShowSteal_Action()
        Dim ibat As Integer
        ' A non-empty code is kept, so only a blank code triggers a lookup of the runner's Steal
        ' rating from the batting roster.
        If glGame(glData.RTSGame).Steal.StealCode(glGame(glData.RTSGame).Steal.StealBase) = "" Then
            ' Bases(StealBase) indexes BatStats, whose id in turn indexes BatRoster.
            ibat = glGA(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).BatStats(glGame(glData.RTSGame).Bases(glGame(glData.RTSGame).Steal.StealBase)).id
            glGame(glData.RTSGame).Steal.StealCode(glGame(glData.RTSGame).Steal.StealBase) = glGame(glData.RTSGame).glTeam(glGame(glData.RTSGame).Bat).BatRoster(ibat).Steal
        End If

        ' The letter's position in the string becomes the line, so "C" gives 3, "H" gives 8 and
        ' "J" gives 9; "I" is not in the string, and any letter not found gives 0.
        glGame(glData.RTSGame).Action_Line = InStr("ABCDEFGHJKL", UCase(glGame(glData.RTSGame).Steal.StealCode(glGame(glData.RTSGame).Steal.StealBase)))

        If glGame(glData.RTSGame).Steal.StealBase = 3 Then
            If glGame(glData.RTSGame).Action_Line < 9 Then
                glGame(glData.RTSGame).Action_Line = 9
                glGame(glData.RTSGame).Steal.StealCode(glGame(glData.RTSGame).Steal.StealBase) = "J"
            End If
        End If

        ClearDiceDisplay()
        If Not glGame(glData.RTSGame).Auto Then
            DisplayActionChart(False, True)
        End If
    End Sub
    ''' <summary>
    ''' Prepares a reroll for the fielding team; with Bat at 0 or 1, 1 - Bat is the other team.
    ''' </summary>
    Public Sub ShowSteal_PO()
        'Team to ReRoll
        glGame(glData.RTSGame).pitch.ReRollTeam = 1 - glGame(glData.RTSGame).Bat

        'Player to ReRoll
        glGame(glData.RTSGame).ReRollString_New = "Hold:Safe:PO"
        ' The pitcher's hold rating is passed along with the "Hold:Safe:PO" reroll string set
        ' above.
        ShowDiceVeryNew(1, "AB", fGetPitcherHold(), True)
    End Sub
    ''' <summary>
    ''' Resolves the action roll in three stages chosen by the reroll flags, and always ends in
    ''' PitchControl(False).
    ''' </summary>
    Public Sub Steal_ActionRoll()
        ' NeedReRoll is cleared first, so it is left non-zero only when a branch below asks for
        ' another roll.
        glGame(glData.RTSGame).pitch.NeedReRoll = 0
        IncrementReRoll()

        ' First stage: read a fresh chart result and act on it.
        If Not glGame(glData.RTSGame).pitch.HaveDoubleReRolled Then
            ' The chart is redrawn after SetOtherDice so it shows the same Dice_Other values used
            ' for the lookup below. The steal code is blanked only after the redraw, because the
            ' chart title uses its first letter; blanking it makes the next ShowSteal_Action look
            ' the rating up again.
            SetOtherDice(False)
            DisplayActionChart(False, True)
            glGame(glData.RTSGame).Steal.StealCode(glGame(glData.RTSGame).Steal.StealBase) = ""

            Dim Steal_AC As String = ""
            Select Case glGame(glData.RTSGame).Action_Line
                Case 1 : Steal_AC = "15211201159"
                Case 2 : Steal_AC = "40211261449"
                Case 3 : Steal_AC = "20414261429"
                Case 4 : Steal_AC = "30244264149"
                Case 5 : Steal_AC = "10244263449"
                Case 6 : Steal_AC = "30234263449"
                Case 7 : Steal_AC = "30343263429"
                Case 8 : Steal_AC = "40333264339"
                Case 9 : Steal_AC = "24433763439"
                Case 10 : Steal_AC = "36333733839"
                Case 11 : Steal_AC = "85658795659"
            End Select
            '***********************************************************************************
            glGame(glData.RTSGame).pitch.ActionChartResult = Val(Mid(Steal_AC, glGame(glData.RTSGame).Dice.Dice_Other(0) - 1, 1))
            '***********************************************************************************
            glGame(glData.RTSGame).pitch.StealType = "Action:" & Format(glGame(glData.RTSGame).pitch.ActionChartResult, "")

            ' Digits 0 to 9 map to the results DisplayActionChart labels: 0 POE*, 1 SB, 2 SBE, 3
            ' CS, 4 +, 5 PO, 6 POE, 7 BK, 8 WP6, 9 PB6.
            Select Case glGame(glData.RTSGame).pitch.ActionChartResult
                ' A pickoff error charged to fielder 1; the fielding team rerolls with code 301,
                ' and the second stage then decides the outcome.
                Case 0, 6
                    ShowChartBook("Steal", "POE", False, False)
                    glGame(glData.RTSGame).pitch.NeedReRoll = 301
                    glGame(glData.RTSGame).pitch.ReRollTeam = 1 - glGame(glData.RTSGame).Bat
                    glGame(glData.RTSGame).ThisPBP.Fielder(1) = 1
                    glGame(glData.RTSGame).pitch.ErrorFielder = 1
                    glGame(glData.RTSGame).ThisPBP.ErrorFielder = glGame(glData.RTSGame).pitch.ErrorFielder

                Case 1
                    ShowChartBook("Steal", "SB", False, False)
                    Steal(glGame(glData.RTSGame).Steal.StealBase)
                    CopyBaseAnim(False)

                ' The steal always succeeds; on bases other than 3 it also starts a throwing-error
                ' check on fielder 2 with reroll code 301.
                Case 2
                    Steal(glGame(glData.RTSGame).Steal.StealBase)
                    CopyBaseAnim(False)
                    If glGame(glData.RTSGame).Steal.StealBase <> 3 Then
                        ShowChartBook("Steal", "SBE", False, False)
                        glGame(glData.RTSGame).pitch.NeedReRoll = 301
                        glGame(glData.RTSGame).pitch.ReRollTeam = 1 - glGame(glData.RTSGame).Bat
                        glGame(glData.RTSGame).pitch.ErrorFielder = 2
                        glGame(glData.RTSGame).ThisPBP.ErrorFielder = glGame(glData.RTSGame).pitch.ErrorFielder
                        glGame(glData.RTSGame).ThisPBP.Fielder(1) = 2
                    Else
                        ShowChartBook("Steal", "SB", False, False)
                    End If

                Case 3
                    ShowChartBook("Steal", "CS", False, False)
                    CaughtStealing(glGame(glData.RTSGame).Steal.StealBase)

                ' Asks for reroll 801 with Needed 14 and clears HaveReRolled so that roll counts
                ' as fresh.
                Case 4
                    ShowChartBook("Steal", "+", False, False)
                    glGame(glData.RTSGame).pitch.HaveReRolled = False
                    glGame(glData.RTSGame).pitch.NeedReRoll = 801
                    glGame(glData.RTSGame).Needed = 14

                ' Pickoff attempt: reroll 803 with Needed 19; the second stage compares a fielder
                ' die with the pitcher's hold.
                Case 5
                    ShowChartBook("Steal", "PO", False, False)
                    glGame(glData.RTSGame).Needed = 19
                    glGame(glData.RTSGame).pitch.NeedReRoll = 803

                ' Possible balk: the fielding team rerolls with code 47, and the second stage
                ' tests it against the season balk setting.
                Case 7
                    ShowChartBook("Column5", "C5RerollBalk", False, False)
                    glGame(glData.RTSGame).pitch.ReRollTeam = 1 - glGame(glData.RTSGame).Bat
                    glGame(glData.RTSGame).pitch.NeedReRoll = 47
                    CopyBaseAnim(False)

                ' A pitcher WP rating below 6 gives a wild pitch; otherwise the pitch has no
                ' action and further steals of this base are blocked.
                Case 8
                    If fGetPitcherWP() < 6 Then
                        ShowChartBook("Steal", "WP6Y", False, False)
                        WildPitch()
                        CopyBaseAnim(False)
                    Else
                        ShowChartBook("Steal", "WP6N", False, False)
                        glGame(glData.RTSGame).Steal.BlockSteal(glGame(glData.RTSGame).Steal.StealBase) = True
                        NoActionPitch()
                    End If

                ' Same test as the wild pitch, but using fGetFielderArm(2) against 6 and giving a
                ' passed ball.
                Case 9
                    If fGetFielderArm(2) < 6 Then
                        ShowChartBook("Steal", "PB6Y", False, False)
                        PassedBall()
                        CopyBaseAnim(False)
                    Else
                        ShowChartBook("Steal", "PB6N", False, False)
                        glGame(glData.RTSGame).Steal.BlockSteal(glGame(glData.RTSGame).Steal.StealBase) = True
                        NoActionPitch()
                    End If

            End Select
        End If

        ' Second stage: the stored ActionChartResult from the first stage decides which check
        ' applies.
        If glGame(glData.RTSGame).pitch.HaveDoubleReRolled And Not glGame(glData.RTSGame).pitch.HaveTripleReRolled Then
            Select Case glGame(glData.RTSGame).pitch.ActionChartResult
                Case 0, 6
                    ' pitch.err picks the error branch. BFPBatter and ForwardBatter are set False
                    ' both before and after SetThrowError, so they are False on leaving whatever
                    ' that call sets.
                    If glGame(glData.RTSGame).pitch.err Then
                        ShowChartBook("Steal", "POEH", False, False)
                        glGame(glData.RTSGame).ThisPBP.Result = 20
                        glGame(glData.RTSGame).ThisPBP.BFPBatter = False
                        glGame(glData.RTSGame).ThisPBP.ForwardBatter = False

                        SetThrowError()

                        glGame(glData.RTSGame).ThisPBP.BFPBatter = False
                        glGame(glData.RTSGame).ThisPBP.ForwardBatter = False
                        CopyBaseAnim(False)
                    Else
                        ' A result of 0 with no error goes on to a third roll for the pickoff
                        ' itself (reroll 9, "Hold:Safe:PO"); a result of 6 ends with no action.
                        If glGame(glData.RTSGame).pitch.ActionChartResult = 0 Then
                            ShowChartBook("Steal", "POENH*", False, False)
                            ShowChartBook("Steal", "PO", False, False)
                            glGame(glData.RTSGame).ReRollString_New = "Hold:Safe:PO"
                            glGame(glData.RTSGame).pitch.ReRollTeam = 1 - glGame(glData.RTSGame).Bat
                            glGame(glData.RTSGame).pitch.NeedReRoll = 9
                            glGame(glData.RTSGame).ThisPBP.Fielder(1) = 2
                        Else
                            ShowChartBook("Steal", "POENH", False, False)
                            NoActionPitch()
                            glGame(glData.RTSGame).Steal.BlockSteal(glGame(glData.RTSGame).Steal.StealBase) = True
                        End If
                    End If

                Case 2
                    If glGame(glData.RTSGame).pitch.err Then
                        ShowChartBook("Steal", "SBEH", False, False)
                        SetThrowError()
                        CopyBaseAnim(False)
                    Else
                        ShowChartBook("Steal", "SBENH", False, False)
                    End If

                ' The runner is held when the fielder die is above the pitcher's hold. Example:
                ' with a hold of 3, a die of 4 gives POH and no action, while a die of 3 gives a
                ' pickoff.
                Case 5
                    SetFielderDie(False)
                    If glGame(glData.RTSGame).Dice.FielderDie > fGetPitcherHold() Then
                        ShowChartBook("Steal", "POH", False, False)
                        glGame(glData.RTSGame).Steal.BlockSteal(glGame(glData.RTSGame).Steal.StealBase) = True
                        NoActionPitch()
                    Else
                        ShowChartBook("Steal", "PONH", False, False)
                        glGame(glData.RTSGame).ThisPBP.Fielder(1) = 1
                        glGame(glData.RTSGame).Steal.BlockSteal(glGame(glData.RTSGame).Steal.StealBase) = True
                        Pickoff(glGame(glData.RTSGame).Steal.StealBase)
                    End If

                ' Further steals of this base are blocked whatever the roll. A fielder die above
                ' glSeasonOptions.Balk makes a balk.
                Case 7
                    glGame(glData.RTSGame).Steal.BlockSteal(glGame(glData.RTSGame).Steal.StealBase) = True
                    SetFielderDie(False)
                    If glGame(glData.RTSGame).Dice.FielderDie > glSeasonOptions.Balk Then
                        ShowChartBook("Column5", "C5RerollBKH", False, False)
                        Balk()
                        CopyBaseAnim(False)
                    Else
                        ShowChartBook("Column5", "C5RerollBKNH", False, False)
                        NoActionPitch()
                    End If
            End Select
        End If

        ' Third stage: only result 0 is handled, with the same hold test as result 5 above;
        ' NeedReRoll is cleared so no further roll is requested.
        If glGame(glData.RTSGame).pitch.HaveTripleReRolled Then
            glGame(glData.RTSGame).pitch.NeedReRoll = 0
            Select Case glGame(glData.RTSGame).pitch.ActionChartResult
                Case 0
                    SetFielderDie(False)
                    If glGame(glData.RTSGame).Dice.FielderDie > fGetPitcherHold() Then
                        ShowChartBook("Steal", "POH", False, False)
                        glGame(glData.RTSGame).Steal.BlockSteal(glGame(glData.RTSGame).Steal.StealBase) = True
                        NoActionPitch()
                    Else
                        ShowChartBook("Steal", "PONH", False, False)
                        glGame(glData.RTSGame).ThisPBP.Fielder(1) = 1
                        Pickoff(glGame(glData.RTSGame).Steal.StealBase)
                    End If
            End Select
        End If
        PitchControl(False)
    End Sub

    ''' <summary>
    ''' Draws the action chart as a grid anchored to the bottom-right corner of cnvField. C5
    ''' switches to the "BASE ACTION" layout, and bShowDice adds the dice below the table.
    ''' </summary>
    Public Sub DisplayActionChart(Optional C5 As Boolean = False, Optional bShowDice As Boolean = True)
        ' Nothing is drawn in Auto games, so auto play never builds this overlay.
        If glGame(glData.RTSGame).Auto Then Return

        Dim g1 As New Grid
        g1.Background = New SolidColorBrush(Colors.White)
        Dim fsize As Single = GetFontSize(10, False)
        ' The grid has 14 rows, each 1/50 of the window height: row 0 is the title, rows 1 to 11
        ' the chart and rows 12 to 13 the dice.
        Dim rowheight As Single = glSeasonW.ActualHeight / 50

        For i = 0 To 13
            g1.RowDefinitions.Add(New RowDefinition)
            g1.RowDefinitions(i).Height = New GridLength(rowheight)
        Next

        For i = 0 To 1
            g1.ColumnDefinitions.Add(New ColumnDefinition)
        Next

        ' The dice-value column is 2% of the window width and the result column 6%, or 4% in C5.
        ' ChartWidth is used only to place the grid.
        g1.ColumnDefinitions(0).Width = New GridLength(glSeasonW.ActualWidth * 0.02)
        g1.ColumnDefinitions(1).Width = New GridLength(glSeasonW.ActualWidth * 0.06)
        Dim ChartWidth As Single = glSeasonW.ActualWidth * 0.08
        If C5 Then
            g1.ColumnDefinitions(1).Width = New GridLength(glSeasonW.ActualWidth * 0.04)
            ChartWidth = glSeasonW.ActualWidth * 0.09
        End If


        Dim ChartHeight As Single = glSeasonW.ActualHeight / 50 * 14
        Dim C1, C2 As System.Windows.Media.Color
        C1 = Colors.Black
        C2 = Colors.White


        If C5 Then
            AddTB(g1, "BASE ACTION", fsize, 0, 0, Colors.Black, "CB", 1, 4, 0, 0, "", False)
        Else
            ' The title shows the first letter of the current steal code, so it must be drawn
            ' before Steal_ActionRoll blanks the code.
            AddTB(g1, "ACTION CHART - " & UCase(Left(glGame(glData.RTSGame).Steal.StealCode(glGame(glData.RTSGame).Steal.StealBase), 1)), fsize, 0, 0, Colors.Black, "CB", 1, 4, 0, 0, "", False)
        End If


        Dim Steal_AC As String = ""


        ' This table must stay identical to the one in Steal_ActionRoll.
        Select Case glGame(glData.RTSGame).Action_Line
            Case 1 : Steal_AC = "15211201159"
            Case 2 : Steal_AC = "40211261449"
            Case 3 : Steal_AC = "20414261429"
            Case 4 : Steal_AC = "30244264149"
            Case 5 : Steal_AC = "10244263449"
            Case 6 : Steal_AC = "30234263449"
            Case 7 : Steal_AC = "30343263429"
            Case 8 : Steal_AC = "40333264339"
            Case 9 : Steal_AC = "24433763439"
            Case 10 : Steal_AC = "36333733839"
            Case 11 : Steal_AC = "85658795659"
        End Select

        ' In C5 mode a fixed row string replaces the line's row.
        If C5 Then
            Steal_AC = "99950888875"
            Steal_AC = "56980888975"
        End If

        ' Row i is labelled i + 1, so rows 1 to 11 show dice values 2 to 12.
        For i = 1 To 11
            Dim ResultRange As Integer = Val(Mid(Steal_AC, i, 1))
            Dim Result As String = ""
            Dim bc As String = ""
            Dim bc2 As System.Windows.Media.Color = Colors.Transparent
            Dim fc As System.Windows.Media.Color = Colors.Black

            ' Once dice are rolled, every row except the rolled one gets "=" passed to AddBorder.
            ' With Dice_Other(0) = 7, only row 6, labelled 7, is drawn without it.
            If glGame(glData.RTSGame).Dice.Dice_Other(0) > 0 Then
                If glGame(glData.RTSGame).Dice.Dice_Other(0) - 1 <> i Then bc = "="
            End If

            Select Case ResultRange
                ' In C5, result 0 becomes WP when fGetPitcherWP() is 0, otherwise PB when
                ' fGetCatcherPB() returns -1, and otherwise "-".
                Case 0 : Result = "POE*" : If C5 Then
                        Dim catcherwp As Integer = fGetCatcherPB()
                        Dim bIsWP As Boolean = False
                        If catcherwp = -1 Then bIsWP = True
                        If fGetPitcherWP() = 0 Then
                            Result = "WP"
                            bc2 = Colors.Yellow
                        Else
                            If bIsWP Then
                                Result = "PB"
                                bc2 = Colors.Yellow
                            Else
                                Result = "-"
                            End If
                        End If
                    End If
                Case 1 : Result = "SB" : bc2 = Color.FromRgb(26, 189, 25)
                Case 2 : Result = "SBE" : bc2 = Color.FromRgb(26, 189, 25)
                Case 3 : Result = "CS" : bc2 = Color.FromRgb(241, 35, 39)
                Case 4 : Result = "+" : bc2 = Colors.Yellow
                ' The single-line If ends at the line break, so the red fill on the next line
                ' applies to PO in both modes; cases 8 and 9 work the same way.
                Case 5 : Result = "PO" : If C5 Then Result = "PO*"
                    bc2 = Color.FromRgb(241, 35, 39)
                Case 6 : Result = "POE"
                Case 7 : Result = "BK" : bc2 = Color.FromRgb(26, 189, 25)
                Case 8 : Result = "WP6" : If C5 Then Result = "WP"
                    bc2 = Colors.Yellow
                Case 9 : Result = "PB6"
                    bc2 = Colors.Yellow
                    If C5 Then Result = "PB"
            End Select

            ' Column 0 holds the dice value and column 1 the colored result. Green marks SB, SBE
            ' and BK, red marks CS and PO, yellow marks +, WP and PB, and POE has no fill.
            AddBorder(g1, i, 0, Colors.Black, Colors.Transparent, 1, 1, 1, bc)
            AddTB(g1, Format(i + 1, ""), fsize, i, 0, Colors.Black, "C", 1, 1, 0, 0, "", False)

            AddBorder(g1, i, 1, Colors.Black, bc2, 1, 1, 1, bc)
            AddTB(g1, " " & Result & " ", fsize, i, 1, fc, "CB", 1, 1, 0, 0, "", False)
        Next

        ' The dice sit in a panel that spans both columns of the last two rows.
        If bShowDice Then
            Dim sp As New StackPanel
            sp.Orientation = Orientation.Horizontal
            sp.Height = rowheight * 2
            sp.HorizontalAlignment = HorizontalAlignment.Center
            Grid.SetRow(sp, 12)
            Grid.SetColumn(sp, 0)
            Grid.SetRowSpan(sp, 2)
            Grid.SetColumnSpan(sp, 2)
            SetARAWDice(sp, rowheight * 1.8, True)
            g1.Children.Add(sp)

            ' Final dice are drawn only after a roll, using Dice_Other(1) and Dice_Other(2).
            If glGame(glData.RTSGame).Dice.Dice_Other(0) > 0 Then
                SetFinalDice(glGame(glData.RTSGame).Dice.Dice_Other(1), glGame(glData.RTSGame).Dice.Dice_Other(2), 0, 0, False)
            End If
        End If

        ' The grid sits 1.1 chart widths from the right edge and 1.01 chart heights from the
        ' bottom edge of cnvField.
        g1.SetValue(Canvas.LeftProperty, glSeasonW.cnvField.ActualWidth - ChartWidth * 1.1 + glSeasonW.ActualWidth * 0.0)
        g1.SetValue(Canvas.TopProperty, glSeasonW.cnvField.ActualHeight - ChartHeight * 1.01 + glSeasonW.ActualWidth * 0.0)
        glSeasonW.cnvField.Children.Add(g1)
    End Sub
End Module
