Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Media

''' <summary>
''' The bunt chart and the bunt umpire chart, drawn on the field canvas (Tag "Bunt", so
''' ClearFieldTable removes them) in the style of the re-roll tables.
''' </summary>
Module Display_Bunt

    ''' <summary>The umpire chart on show, replaced by the next one.</summary>
    Private mUmp As Grid

    ''' <summary>
    ''' Chart text for the glBunt results that BuntIt resolves (1 to 16).
    ''' </summary>
    Private Function fBuntText(iResult As Integer) As String
        Select Case iResult
            Case 1 : Return "1B?"
            Case 2 : Return "SAC"
            Case 3 : Return "SAC+E?"
            Case 4 : Return "SAC+H?"
            Case 5 : Return "E?"
            Case 6 : Return "Lead?"
            Case 7 : Return "FC/E?"
            Case 8 : Return "Rundown"
            Case 9 : Return "PO-DP?"
            Case 10 : Return "FC"
            Case 11 : Return "Out at 1st"
            Case 12 : Return "Pop Out"
            Case 13 : Return "Miss"
            Case 14, 15 : Return "Foul"
            Case 16 : Return "Foul?"
            Case Else : Return ""
        End Select
    End Function

    ''' <summary>
    ''' The bunt chart for the bunt type chosen and the batter's bunt rating: one row for each two
    ''' dice total (2 to 12), read from glBunt the way ActualBunt reads it. Once the dice are rolled
    ''' the other rows are faded. iDice puts the dice of the step under the chart, as ShowBuntUmp
    ''' does: 1 the fielder die a bunt called at the start of a pitch rolls (Needed 1), 2 the two
    ''' dice ActualBunt reads (Needed 39), shown as rolled once both are set; 0 none.
    ''' </summary>
    Public Sub ShowBunt(Optional ByVal iDice As Integer = 0)
        If glGame(glData.RTSGame).Auto Then Exit Sub
        ClearFieldTable()

        Dim iType As Integer = glGame(glData.RTSGame).pitch.BuntType
        If iType < 1 Or iType > 3 Then iType = 1
        Dim iCol As Integer = 1 + (fGetBatterBunt() - 1) * 2
        ' A weak fielder moves the chart to the even column beside it, as in ActualBunt.
        If glGame(glData.RTSGame).ThisPBP.Fielder(1) >= 3 Then
            If fAdjustInf(glGame(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).Infield(glGame(glData.RTSGame).ThisPBP.Fielder(1))) < 2 Then iCol += 1
        End If
        Dim iRoll As Integer = 0
        If glGame(glData.RTSGame).Dice.Dice_Other(1) > 0 And glGame(glData.RTSGame).Dice.Dice_Other(2) > 0 Then
            iRoll = glGame(glData.RTSGame).Dice.Dice_Other(1) + glGame(glData.RTSGame).Dice.Dice_Other(2)
        End If

        Dim sTitle() As String = {"", "Bunt for Hit", "Sacrifice", "Squeeze"}
        Dim myGrid As Grid = NewChart(If(iDice > 0, 14, 12), sTitle(iType))

        For q As Integer = 1 To 11
            Dim iResult As Integer = glBunt(iType, q, iCol)
            Dim BackColour As Color = Color.FromRgb(241, 35, 39)
            Select Case iResult
                Case 1, 2, 3, 4, 5, 7
                    BackColour = Color.FromRgb(26, 189, 25)
                Case 6, 14, 15, 16
                    BackColour = Colors.LightGray
            End Select
            Dim ETC As String = ""
            If iRoll > 0 And iRoll <> q + 1 Then ETC = "="
            AddChartRow(myGrid, q, Format(q + 1, ""), BackColour, fBuntText(iResult), ETC)
        Next

        If iDice > 0 Then
            Dim CellHeight As Single = glSeasonW.ActualHeight / 50
            Dim DiceStk As StackPanel = NewDiceRow(myGrid, 12, CellHeight)
            If iDice = 1 Then
                SetABDice(DiceStk, CellHeight * 1.8, True, False)
                If glGame(glData.RTSGame).Dice.FielderDie > 0 Then SetFinalDice(glGame(glData.RTSGame).Dice.FielderDie, 0, 0, 0, True)
            Else
                SetARAWDice(DiceStk, CellHeight * 1.8, True)
                If iRoll > 0 Then SetFinalDice(glGame(glData.RTSGame).Dice.Dice_Other(1), glGame(glData.RTSGame).Dice.Dice_Other(2), 0, 0, True)
            End If
        End If

        PlaceChart(myGrid, 1.02)
    End Sub

    ''' <summary>
    ''' The umpire's call on a close bunt play: for each face of the fielder die, safe or out,
    ''' against the batter's chance (fUmpireBatterOutChance) or, on a play at the lead base, the
    ''' lead runner's (fUmpireLeadOutRating). bReRoll adds the die for the roll still to come.
    ''' </summary>
    Public Sub ShowBuntUmp(ByVal bReRoll As Boolean)
        If glGame(glData.RTSGame).Auto Then Exit Sub
        If mUmp IsNot Nothing Then glSeasonW.cnvField.Children.Remove(mUmp)

        Dim iChance As Integer
        Dim sTitle As String
        If glGame(glData.RTSGame).pitch.BuntLead Then
            iChance = fUmpireLeadOutRating()
            sTitle = "Ump: Lead Runner"
        Else
            iChance = fUmpireBatterOutChance()
            sTitle = "Ump: Batter"
        End If
        Dim RollNum As Integer = glGame(glData.RTSGame).Dice.FielderDie

        Dim CellHeight As Single = glSeasonW.ActualHeight / 50
        Dim myGrid As Grid = NewChart(9, sTitle)
        For q As Integer = 1 To 6
            Dim ETC As String = ""
            If RollNum > 0 And RollNum <> q Then ETC = "="
            If q > iChance Then
                AddChartRow(myGrid, q, Format(q, ""), Color.FromRgb(241, 35, 39), "OUT", ETC)
            Else
                AddChartRow(myGrid, q, Format(q, ""), Color.FromRgb(26, 189, 25), "SAFE", ETC)
            End If
        Next

        If bReRoll Then
            SetABDice(NewDiceRow(myGrid, 7, CellHeight), CellHeight * 1.8, True, False)
            If RollNum > 0 Then SetFinalDice(RollNum, 0, 0, 0, True)
        End If

        ' Beside the bunt chart, which takes the bottom right corner.
        PlaceChart(myGrid, 2.1)
        mUmp = myGrid
    End Sub

    ''' <summary>
    ''' The row of dice to roll under a chart: two rows high from iRow, across both columns.
    ''' </summary>
    Private Function NewDiceRow(myGrid As Grid, iRow As Integer, CellHeight As Single) As StackPanel
        Dim DiceStk As New StackPanel
        DiceStk.Orientation = Orientation.Horizontal
        DiceStk.Height = CellHeight * 2
        DiceStk.HorizontalAlignment = HorizontalAlignment.Center
        Grid.SetRow(DiceStk, iRow)
        Grid.SetRowSpan(DiceStk, 2)
        Grid.SetColumnSpan(DiceStk, 2)
        myGrid.Children.Add(DiceStk)
        Return DiceStk
    End Function

    ''' <summary>A white chart of nRows rows, its title over the roll and result columns.</summary>
    Private Function NewChart(nRows As Integer, sTitle As String) As Grid
        Dim myGrid As New Grid
        myGrid.Background = New SolidColorBrush(Colors.White)
        For q As Integer = 1 To nRows
            myGrid.RowDefinitions.Add(New RowDefinition With {.Height = New GridLength(glSeasonW.ActualHeight / 50)})
        Next
        myGrid.ColumnDefinitions.Add(New ColumnDefinition With {.Width = New GridLength(glSeasonW.ActualWidth * 0.02)})
        myGrid.ColumnDefinitions.Add(New ColumnDefinition With {.Width = New GridLength(glSeasonW.ActualWidth * 0.06)})
        AddTB(myGrid, sTitle, GetFontSize(10, False), 0, 0, Colors.Black, "CB", 1, 2, 0, 0, "", False)
        Return myGrid
    End Function

    ''' <summary>Row q of a chart: the roll, and its result on BackColour; ETC "=" fades a row not rolled.</summary>
    Private Sub AddChartRow(myGrid As Grid, q As Integer, sRoll As String, BackColour As Color, sResult As String, ETC As String)
        Dim L1 As Single = GetFontSize(10, False)
        AddBorder(myGrid, q, 0, Colors.Black, Colors.Transparent, 1, 1, 1, "ML" & ETC)
        AddTB(myGrid, sRoll, L1, q, 0, Colors.Black, "C" & ETC, 1, 1, 0, 0, "", False)
        AddBorder(myGrid, q, 1, Colors.Black, BackColour, 1, 1, 1, "MR" & ETC)
        AddTB(myGrid, " " & sResult & " ", L1, q, 1, Colors.Black, "CB" & ETC, 1, 1, 0, 0, "", False)
    End Sub

    ''' <summary>
    ''' Puts a chart (Tag "Bunt") at the bottom of the field, dWidths chart widths in from the right.
    ''' </summary>
    Private Sub PlaceChart(myGrid As Grid, dWidths As Double)
        myGrid.SetValue(Canvas.LeftProperty, glSeasonW.cnvField.ActualWidth - glSeasonW.ActualWidth * 0.08 * dWidths)
        myGrid.SetValue(Canvas.TopProperty, glSeasonW.cnvField.ActualHeight - glSeasonW.ActualHeight / 50 * myGrid.RowDefinitions.Count * 1.01)
        myGrid.Tag = "Bunt"
        glSeasonW.cnvField.Children.Add(myGrid)
    End Sub

End Module
