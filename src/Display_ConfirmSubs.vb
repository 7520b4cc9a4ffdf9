' Builds and shows the modal confirmation dialogs for in-game moves: a bullpen change, a bunt, a
' hit and run, an intentional walk, a pitcher batting, a pinch runner and a pinch hitter. Each
' Show routine creates a new w_message owned by glSeasonW and sizes it from that window's actual
' size. It fills a grid inside bdr_message with a title, details and buttons, then blocks in
' ShowDialog. Buttons come from AddConfirmButton, whose Type picks a click handler. Each handler
' writes the choice into glData and the current game, then closes the dialog through the shared
' msg field.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Media

Module Display_ConfirmSubs
    ''' <summary>
    ''' Holds the dialog most recently created by a Show routine. The click handlers close whatever
    ''' this points to, so each Show routine assigns it before ShowDialog, and a newer dialog
    ''' replaces the older reference.
    ''' </summary>
    Private msg As w_message
    ''' <summary>
    ''' sP indexes the fielding team's PitchRoster. That pitcher's card fills the middle row, and
    ''' the Override button here maps to SubCancelStop.
    ''' </summary>
    Public Sub ShowConfirmBP(sP As Integer)
        msg = New w_message
        With msg
            .Owner = glSeasonW
            ' Height leaves room for the card plus four thirtieths of the season window's height
            ' for the title and buttons. With ActualHeight 900 that is 346.15 + 120 = 466.15.
            .Height = glSeasonW.ActualHeight / 2.6 + glSeasonW.ActualHeight / 30 * 4
            ' Width is the card width (card height times 0.72) plus a twentieth of the season
            ' window's width. At 900 by 1600 that gives 249.2 + 80 = 329.2.
            .Width = glSeasonW.ActualHeight / 2.6 * 0.72 + glSeasonW.ActualWidth / 20
            ' Centres the dialog against the season window's width. With the numbers above, 800 -
            ' 164.6 = 635.4.
            .Left = (glSeasonW.ActualWidth / 2) - (.Width / 2)
            ' Top halves the centred vertical offset, which puts the dialog in the upper part.
            ' With the numbers above, (450 - 233.08) / 2 = 108.46.
            .Top = ((glSeasonW.ActualHeight / 2) - (.Height / 2)) / 2

            Dim newGrid As New Grid
            .bdr_message.Child = newGrid
            .bdr_message.BorderThickness = New Thickness(5)
            .bdr_message.BorderBrush = New SolidColorBrush(glColours.Background)
            .bdr_message.CornerRadius = New CornerRadius(12, 12, 0, 0)
            .bdr_message.Background = Brushes.White
            .Background = Brushes.Transparent
            ' The next four lines index RowDefinitions 0 to 3, so SetGrid must leave at least four
            ' rows. Row 1 is made one thirtieth taller than the card that is placed in it.
            SetGrid(newGrid, 4, 1)
            newGrid.RowDefinitions(0).Height = New GridLength(glSeasonW.ActualHeight / 30)
            newGrid.RowDefinitions(1).Height = New GridLength(glSeasonW.ActualHeight / 30 + glSeasonW.ActualHeight / 2.6)
            newGrid.RowDefinitions(2).Height = New GridLength(glSeasonW.ActualHeight / 20)
            newGrid.RowDefinitions(3).Height = New GridLength(glSeasonW.ActualHeight / 30)
            newGrid.HorizontalAlignment = HorizontalAlignment.Center

            ' 1 - Bat selects the other team index, the side making the bullpen move. With Bat = 0
            ' this gives 1, and with Bat = 1 it gives 0.
            Dim tV = 1 - glGame(glData.RTSGame).Bat
            Dim sTT = ""
            sTT = fGetNameT(glGA(glData.RTSGame).Team(tV).id) & " Bullpen Move"
            AddGridTB(newGrid, sTT, Brushes.Black, 0, 0, "CB")
            Dim pv As Border
            Dim newPanel As StackPanel
            ' The card border built for batters is reused here and filled with a pitcher card by
            ' ShowPitchCard.
            pv = GetNewBatterCard()
            Grid.SetRow(pv, 1)
            newGrid.Children.Add(pv)
            pv.HorizontalAlignment = HorizontalAlignment.Center
            pv.Margin = New Thickness(10)
            pv.Height = glSeasonW.ActualHeight / 2.6
            pv.Width = pv.Height * 0.72
            ShowPitchCard(2, glGame(glData.RTSGame).glTeam(tV).PitchRoster(sP).id, "N", pv)
            newPanel = New StackPanel
            newPanel.Orientation = Orientation.Horizontal
            newPanel.HorizontalAlignment = HorizontalAlignment.Center
            Grid.SetRow(newPanel, 2)
            newGrid.Children.Add(newPanel)
            ' Confirm (type 1) sets AIConfirm, and Cancel (type 2) sets AICancel. Override (type
            ' 4) cancels and also sets the game's CanOverRide.
            newPanel.Children.Add(AddConfirmButton("Confirm", 1, 2))
            newPanel.Children.Add(AddConfirmButton("Cancel", 2, 2, 1, True))
            newPanel.Children.Add(AddConfirmButton("Override", 4, 2, 1, True))
        End With
        ' ShowDialog blocks until a handler calls msg.Close, so the glData flags are already set
        ' when this routine returns.
        msg.ShowDialog()
    End Sub
    ''' <summary>
    ''' iWhich 1 is a bunt, 2 a hit and run and 3 an intentional walk. Neither Select has a Case
    ''' Else, so any other value leaves the title as the bare team name, and the body line repeats
    ''' that name.
    ''' </summary>
    Public Sub ShowConfirmStrategy(iWhich As Integer)
        msg = New w_message
        With msg
            .Owner = glSeasonW
            ' Height is four and a half thirtieths of the season window's height, for example 135
            ' when ActualHeight is 900.
            .Height = glSeasonW.ActualHeight / 30 * 4.5
            .Width = glSeasonW.ActualHeight / 2.6 * 0.72 + glSeasonW.ActualWidth / 20
            .Left = (glSeasonW.ActualWidth / 2) - (.Width / 2)
            .Top = ((glSeasonW.ActualHeight / 2) - (.Height / 2)) / 2

            Dim newGrid As New Grid
            .bdr_message.Child = newGrid
            .bdr_message.BorderThickness = New Thickness(5)
            .bdr_message.BorderBrush = New SolidColorBrush(glColours.Background)
            .bdr_message.CornerRadius = New CornerRadius(12, 12, 0, 0)
            .bdr_message.Background = Brushes.White
            .Background = Brushes.Transparent
            ' SetGrid receives one thirtieth of the height, and row 1 is then set to two
            ' thirtieths to hold the message line.
            SetGrid(newGrid, 3, 1, glSeasonW.ActualHeight / 30)
            newGrid.RowDefinitions(1).Height = New GridLength(glSeasonW.ActualHeight / 30 * 2)
            newGrid.HorizontalAlignment = HorizontalAlignment.Center

            ' The batting team calls a bunt or a hit and run, but the fielding team orders a walk.
            ' Case 3 therefore flips tV, so the title names the fielding team.
            Dim tV = glGame(glData.RTSGame).Bat
            If iWhich = 3 Then tV = 1 - tV
            Dim sTT = fGetNameT(glGA(glData.RTSGame).Team(tV).id)
            Select Case iWhich
                Case 1
                    sTT = sTT & " - Bunt"
                Case 2
                    sTT = sTT & " - Hit and Run"
                Case 3
                    sTT = sTT & " - Intentional Walk"
            End Select

            AddGridTB(newGrid, sTT, Brushes.Black, 0, 0, "CB")

            Select Case iWhich
                Case 1
                    sTT = fGetFullName(fGetBatter(tV).UID) & " is going to bunt."
                Case 2
                    sTT = fGetFullName(fGetBatter(tV).UID) & " is going to hit and run."
                Case 3
                    ' tV was flipped for case 3, so 1 - tV goes back to the batting team to name
                    ' the hitter being walked. With Bat = 0, tV is 1 and fGetBatter(0) is used.
                    sTT = fGetFullName(fGetBatter(1 - tV).UID) & " - is going to be intentionally walked."
            End Select
            AddGridTB(newGrid, sTT, Brushes.Black, 1, 0, "C.")

            Dim newPanel As New StackPanel
            newPanel.Orientation = Orientation.Horizontal
            newPanel.HorizontalAlignment = HorizontalAlignment.Center
            Grid.SetRow(newPanel, 6)
            newGrid.Children.Add(newPanel)
            newPanel.Children.Add(AddConfirmButton("Confirm", 1, 2))
            newPanel.Children.Add(AddConfirmButton("Cancel", 2, 2, 1, True))
        End With
        msg.ShowDialog()
    End Sub
    ''' <summary>
    ''' Offers only Confirm and Force PH. Force PH uses type 2, so it has the same effect as Cancel:
    ''' it sets AICancel and clears AIConfirm.
    ''' </summary>
    Public Sub ShowConfirmPitcher()
        msg = New w_message
        With msg
            .Owner = glSeasonW
            .Height = glSeasonW.ActualHeight / 30 * 4.5
            .Width = glSeasonW.ActualHeight / 2.6 * 0.72 + glSeasonW.ActualWidth / 20
            .Left = (glSeasonW.ActualWidth / 2) - (.Width / 2)
            .Top = ((glSeasonW.ActualHeight / 2) - (.Height / 2)) / 2

            Dim newGrid As New Grid
            .bdr_message.Child = newGrid
            .bdr_message.BorderThickness = New Thickness(5)
            .bdr_message.BorderBrush = New SolidColorBrush(glColours.Background)
            .bdr_message.CornerRadius = New CornerRadius(12, 12, 0, 0)
            .bdr_message.Background = Brushes.White
            .Background = Brushes.Transparent
            SetGrid(newGrid, 3, 1, glSeasonW.ActualHeight / 30)
            newGrid.RowDefinitions(1).Height = New GridLength(glSeasonW.ActualHeight / 30 * 2)
            newGrid.HorizontalAlignment = HorizontalAlignment.Center

            ' There is no flip here, because the batting team's own pitcher is due up. The title
            ' and the name both use Bat directly.
            Dim tV = glGame(glData.RTSGame).Bat

            Dim sTT = fGetNameT(glGA(glData.RTSGame).Team(tV).id)

            sTT = sTT & " - Pitcher Batting"

            AddGridTB(newGrid, sTT, Brushes.Black, 0, 0, "CB")

            sTT = fGetFullName(fGetBatter(tV).UID) & " is going to bat."
            AddGridTB(newGrid, sTT, Brushes.Black, 1, 0, "C.")

            Dim newPanel As New StackPanel
            newPanel.Orientation = Orientation.Horizontal
            newPanel.HorizontalAlignment = HorizontalAlignment.Center
            Grid.SetRow(newPanel, 6)
            newGrid.Children.Add(newPanel)
            newPanel.Children.Add(AddConfirmButton("Confirm", 1, 2))
            newPanel.Children.Add(AddConfirmButton("Force PH", 2, 2, 1, True))
        End With
        msg.ShowDialog()
    End Sub
    ''' <summary>
    ''' sP indexes the batting team's BatRoster to find the incoming runner. iBase picks the base
    ''' wording in the title through fGetTH and the runner being replaced through fGetRunner.
    ''' </summary>
    Public Sub ShowConfirmPR(sP As Integer, iBase As Integer)
        msg = New w_message
        With msg
            .Owner = glSeasonW
            ' Eight thirtieths plus one hundredth matches the grid below: eight rows of one
            ' thirtieth, plus row 8 reset to one hundredth as a bottom spacer.
            .Height = glSeasonW.ActualHeight / 30 * 8 + glSeasonW.ActualHeight / 100
            .Width = glSeasonW.ActualHeight / 2.6 * 0.72 + glSeasonW.ActualWidth / 20
            .Left = (glSeasonW.ActualWidth / 2) - (.Width / 2)
            .Top = ((glSeasonW.ActualHeight / 2) - (.Height / 2)) / 2

            Dim newGrid As New Grid
            .bdr_message.Child = newGrid
            .bdr_message.BorderThickness = New Thickness(5)
            .bdr_message.BorderBrush = New SolidColorBrush(glColours.Background)
            .bdr_message.CornerRadius = New CornerRadius(12, 12, 0, 0)
            .bdr_message.Background = Brushes.White
            .Background = Brushes.Transparent
            SetGrid(newGrid, 9, 1, glSeasonW.ActualHeight / 30)
            newGrid.RowDefinitions(8).Height = New GridLength(glSeasonW.ActualHeight / 100)

            newGrid.HorizontalAlignment = HorizontalAlignment.Center

            Dim tV = glGame(glData.RTSGame).Bat
            Dim sTT = ""
            AddGridTB(newGrid, fGetNameT(glGA(glData.RTSGame).Team(tV).id) & " Pinch Runner - " & fGetTH(iBase) & " Base",
                      Brushes.Black, 0, 0, "CB")

            ' bDB is the record of the incoming runner, looked up by roster ID. bG below is the
            ' runner currently on the base.
            Dim bDB = glBattersDB(glGame(glData.RTSGame).glTeam(tV).BatRoster(sP).ID)

            sTT = fGetFullName(bDB.UID)
            AddGridTB(newGrid, sTT, Brushes.Black, 1, 0, "C")
            ' Speed and Steal are joined as strings and Jump is appended with no separators. For
            ' example, Speed 5, Steal 3 and Jump 2 read as 532.
            sTT = Format(bDB.Speed & bDB.Steal, "") & Format(bDB.Jump, "")
            AddGridTB(newGrid, sTT, Brushes.Black, 2, 0, "CB")
            AddGridTB(newGrid, "Replacing", Brushes.Black, 3, 0, "C")
            Dim bG = fGetRunner(iBase)
            sTT = fGetFullName(bG.UID)
            AddGridTB(newGrid, sTT, Brushes.Black, 4, 0, "C")
            sTT = Format(bG.Speed & bG.Steal, "") & Format(bG.Jump, "")
            AddGridTB(newGrid, sTT, Brushes.Black, 5, 0, "CB")

            Dim newPanel As New StackPanel
            newPanel.Orientation = Orientation.Horizontal
            newPanel.HorizontalAlignment = HorizontalAlignment.Center
            Grid.SetRow(newPanel, 6)
            newGrid.Children.Add(newPanel)
            newPanel.Children.Add(AddConfirmButton("Confirm", 1, 2))
            newPanel.Children.Add(AddConfirmButton("Cancel", 2, 2, 1, True))
            ' A second button row holds the stop variants. Confirm & Stop (type 5) confirms and
            ' sets Subbing.StopPitch. Override (type 3) cancels and sets StopPitch, CanOverRide
            ' and CanSub.
            newPanel = New StackPanel
            newPanel.Orientation = Orientation.Horizontal
            newPanel.HorizontalAlignment = HorizontalAlignment.Center
            Grid.SetRow(newPanel, 7)
            newGrid.Children.Add(newPanel)
            newPanel.Children.Add(AddConfirmButton("Confirm & Stop", 5, 2))
            newPanel.Children.Add(AddConfirmButton("Override", 3, 2, 1, True))
        End With
        msg.ShowDialog()
    End Sub
    ''' <summary>
    ''' Follows the bullpen dialog, but shows the pinch hitter at index sP of the batting team's
    ''' BatRoster and adds a second row of stop buttons.
    ''' </summary>
    Public Sub ShowConfirmPH(sP As Integer)
        msg = New w_message
        With msg
            .Owner = glSeasonW
            ' Height is the card height plus 2.3 thirtieths plus two twenty-fifths for the button
            ' rows. At ActualHeight 900 that is 346.15 + 69 + 72 = 487.15.
            .Height = glSeasonW.ActualHeight / 2.6 + glSeasonW.ActualHeight / 30 * 2.3 + glSeasonW.ActualHeight / 25 * 2
            .Width = glSeasonW.ActualHeight / 2.6 * 0.72 + glSeasonW.ActualWidth / 20
            .Left = (glSeasonW.ActualWidth / 2) - (.Width / 2)
            .Top = ((glSeasonW.ActualHeight / 2) - (.Height / 2)) / 2

            Dim newGrid As New Grid
            .bdr_message.Child = newGrid
            .bdr_message.BorderThickness = New Thickness(5)
            .bdr_message.BorderBrush = New SolidColorBrush(glColours.Background)
            .bdr_message.CornerRadius = New CornerRadius(12, 12, 0, 0)
            .bdr_message.Background = Brushes.White
            .Background = Brushes.Transparent
            ' Rows 2 and 3 are each one twenty-fifth tall and hold the two button rows. Row 4 is a
            ' one-hundredth spacer, and the window height above is sized from these rows.
            SetGrid(newGrid, 5, 1)
            newGrid.RowDefinitions(0).Height = New GridLength(glSeasonW.ActualHeight / 30)
            newGrid.RowDefinitions(1).Height = New GridLength(glSeasonW.ActualHeight / 30 + glSeasonW.ActualHeight / 2.6)
            newGrid.RowDefinitions(2).Height = New GridLength(glSeasonW.ActualHeight / 25)
            newGrid.RowDefinitions(3).Height = New GridLength(glSeasonW.ActualHeight / 25)
            newGrid.RowDefinitions(4).Height = New GridLength(glSeasonW.ActualHeight / 100)
            newGrid.HorizontalAlignment = HorizontalAlignment.Center

            Dim tV = glGame(glData.RTSGame).Bat
            Dim sTT = ""
            sTT = fGetNameT(glGA(glData.RTSGame).Team(tV).id) & " Pinch Hitting"

            AddGridTB(newGrid, sTT, Brushes.Black, 0, 0, "CB")
            Dim pv As Border
            Dim newPanel As StackPanel
            pv = GetNewBatterCard()
            Grid.SetRow(pv, 1)
            newGrid.Children.Add(pv)
            pv.HorizontalAlignment = HorizontalAlignment.Center
            pv.Margin = New Thickness(10)
            pv.Height = glSeasonW.ActualHeight / 2.6
            pv.Width = pv.Height * 0.72
            ShowBatCard(2, glGame(glData.RTSGame).glTeam(tV).BatRoster(sP).ID, False, pv)
            newPanel = New StackPanel
            newPanel.Orientation = Orientation.Horizontal
            newPanel.HorizontalAlignment = HorizontalAlignment.Center
            Grid.SetRow(newPanel, 2)
            newGrid.Children.Add(newPanel)
            newPanel.Children.Add(AddConfirmButton("Confirm", 1, 2))
            newPanel.Children.Add(AddConfirmButton("Cancel", 2, 2, 1, True))
            newPanel = New StackPanel
            newPanel.Orientation = Orientation.Horizontal
            newPanel.HorizontalAlignment = HorizontalAlignment.Center
            Grid.SetRow(newPanel, 3)
            newGrid.Children.Add(newPanel)
            newPanel.Children.Add(AddConfirmButton("Confirm & Stop", 5, 2))
            newPanel.Children.Add(AddConfirmButton("Override", 3, 2, 1, True))
        End With
        msg.ShowDialog()
    End Sub
    ''' <summary>
    ''' Returns a bordered text button. Its Type is stored in Tag and also chooses the MouseDown
    ''' handler. Types 6 and 9, and any value not listed, get no handler and do nothing when
    ''' clicked.
    ''' </summary>
    Public Function AddConfirmButton(Text As String, Type As Integer, Optional iRow As Integer = 0, Optional iCol As Integer = 0, Optional bRed As Boolean = False, Optional bBlack As Boolean = False) As Border
        Dim newBorder As New Border
        With newBorder
            .Margin = New Thickness(3, 1, 3, 1)
            .Background = New SolidColorBrush(Colors.White)
            ' Each button is a fourteenth of the season window's width, about 114 at width 1600.
            ' Two buttons with their 3-unit side margins take about 240, inside the 329 dialog
            ' width worked out above.
            .Width = glSeasonW.ActualWidth / 14
            ' bRed is checked first, so it wins when both bRed and bBlack are set. With neither
            ' set, the theme colour glColours.Background is used for both the border and the text.
            If bRed Then
                .BorderBrush = New SolidColorBrush(Colors.DarkRed)
            ElseIf bBlack = True Then
                .BorderBrush = New SolidColorBrush(Colors.Black)
            Else
                .BorderBrush = New SolidColorBrush(glColours.Background)
            End If
            .BorderThickness = New Thickness(1)
            .HorizontalAlignment = HorizontalAlignment.Center
            .VerticalAlignment = VerticalAlignment.Top
            .CornerRadius = New CornerRadius(4)
            .SnapsToDevicePixels = True
            ' These attached positions only take effect when the button sits directly in a Grid.
            ' Inside the StackPanels used by the Show routines they are ignored.
            Grid.SetRow(newBorder, iRow)
            Grid.SetColumn(newBorder, iCol)
            Dim newTB As New TextBlock
            newTB.Background = Brushes.Transparent
            If bRed Then
                newTB.Foreground = New SolidColorBrush(Colors.DarkRed)
            ElseIf bBlack = True Then
                newTB.Foreground = New SolidColorBrush(Colors.Black)
            Else
                newTB.Foreground = New SolidColorBrush(glColours.Background)
            End If
            newTB.FontSize = GetFontSize(11)
            newTB.FontWeight = FontWeights.Bold
            newTB.VerticalAlignment = VerticalAlignment.Center
            newTB.TextAlignment = TextAlignment.Center
            newTB.Margin = New Thickness(2, 0, 2, 0)
            newTB.Padding = New Thickness(2, 0, 2, 0)
            newTB.Text = Text
            .Child = newTB
            .Tag = Type
            Select Case Type
                Case 1
                    ' The handlers take no parameters, and VB's relaxed delegate conversion lets
                    ' them stand in for MouseDown's sender and event arguments. The handler is
                    ' attached to the TextBlock, so only clicks on the text area trigger it.
                    AddHandler newTB.MouseDown, AddressOf SubOK
                Case 2
                    AddHandler newTB.MouseDown, AddressOf SubCancelled
                Case 3
                    AddHandler newTB.MouseDown, AddressOf SubCancelStopAB
                Case 4
                    AddHandler newTB.MouseDown, AddressOf SubCancelStop
                Case 5
                    AddHandler newTB.MouseDown, AddressOf SubConfirmStop
                Case 7
                    ' Types 7, 8, 10 and 11 wire draft handlers instead of the in-game ones, so
                    ' this builder also serves buttons outside the confirmation dialogs.
                    AddHandler newTB.MouseDown, AddressOf StartDraft_Click
                Case 8
                    AddHandler newTB.MouseDown, AddressOf CancelDraft_Click
                Case 10
                    AddHandler newTB.MouseDown, AddressOf Draft_AutoRound
                Case 11
                    AddHandler newTB.MouseDown, AddressOf Draft_AutoFinish
            End Select
        End With
        Return newBorder
    End Function
    ''' <summary>
    ''' Confirm sets AIConfirm, leaves AICancel as it was, and then closes the open dialog.
    ''' </summary>
    Public Sub SubOK()
        glData.AIConfirm = True
        msg.Close()
    End Sub
    ''' <summary>
    ''' Works like SubOK but also sets Subbing.StopPitch on the current game.
    ''' </summary>
    Public Sub SubConfirmStop()
        glGame(glData.RTSGame).Subbing.StopPitch = True
        glData.AIConfirm = True
        msg.Close()
    End Sub
    ''' <summary>
    ''' Cancel sets AICancel and clears AIConfirm, so a caller checking either flag sees the
    ''' refusal.
    ''' </summary>
    Public Sub SubCancelled()
        glData.AICancel = True
        glData.AIConfirm = False
        msg.Close()
    End Sub
    ''' <summary>
    ''' The fullest override: besides cancelling, it sets StopPitch, CanOverRide and glData.CanSub.
    ''' The pinch runner and pinch hitter dialogs wire it to their Override buttons.
    ''' </summary>
    Public Sub SubCancelStopAB()
        glData.AICancel = True
        glData.AIConfirm = False
        glGame(glData.RTSGame).Subbing.StopPitch = True
        glGame(glData.RTSGame).CanOverRide = True
        glData.CanSub = True
        msg.Close()
    End Sub
    ''' <summary>
    ''' The override for the bullpen dialog. It cancels and sets CanOverRide but, unlike
    ''' SubCancelStopAB, leaves StopPitch and CanSub unchanged.
    ''' </summary>
    Public Sub SubCancelStop()
        glData.AICancel = True
        glData.AIConfirm = False
        glGame(glData.RTSGame).CanOverRide = True

        msg.Close()
    End Sub
End Module
