' Shows a dialog for exporting the current team (glData.Team) to HTML, then runs the export.
' Team_HTML builds the dialog in the module-level msg window, with two checkboxes whose handlers
' toggle mBoxScores and mPlayers, plus HTML and Close buttons from AddTeamButton. Clicking HTML
' runs PrintTeamHTML inside the same window. It writes the chosen box score and player pages,
' always writes the team page, then swaps the content for a saved message and a Close button.
' PrintTeamHTML and CloseTeamDialog both depend on msg having been set by Team_HTML.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Media

Module HTML_Team

    ''' <summary>
    ''' Shared by every method here and replaced each time the dialog opens.
    ''' </summary>
    Dim msg As w_message

    ''' <summary>
    ''' These flags follow the checkboxes by toggling: each box starts unchecked, and Checked and
    ''' Unchecked events alternate, so the flag matches the box.
    ''' </summary>
    Dim mBoxScores As Boolean = False
    Dim mPlayers As Boolean = False

    Public Sub Team_HTML(sender As Object, e As Windows.RoutedEventArgs)

        e.Handled = True

        msg = New w_message

        With msg

            ' Reset here so flags from an earlier dialog do not carry over to the fresh, unchecked
            ' boxes.
            mBoxScores = False
            mPlayers = False

            ' Sized as fractions of the season window: 6/30 of its height and 1/5 of its width, so
            ' a window 900 pixels tall gives a dialog 180 pixels tall.
            .Height = glSeasonW.ActualHeight / 30 * 6
            .Width = glSeasonW.ActualWidth / 5
            .Owner = glSeasonW
            .WindowStartupLocation = WindowStartupLocation.CenterOwner

            Dim grd As New Grid
            .bdr_message.Child = grd

            .bdr_message.BorderThickness = New Thickness(5.0#)
            .bdr_message.BorderBrush = New SolidColorBrush(glColours.Background)
            .bdr_message.CornerRadius = New CornerRadius(12.0#, 12.0#, 0.0#, 0.0#)
            .bdr_message.Background = Brushes.White

            .Background = Brushes.Transparent

            SetGrid(grd, 5, 2, glSeasonW.ActualHeight / 30, "11")

            grd.Margin = New Thickness(4)
            grd.Background = Brushes.Transparent

            AddGridTB(grd, "HTML Creation Options", Brushes.Black, 0, 0, "CB", 12, 1, 2, "", "")

            Dim chk As New CheckBox
            Grid.SetRow(chk, 2)
            Grid.SetColumnSpan(chk, 2)
            chk.Foreground = Brushes.Black
            chk.VerticalAlignment = VerticalAlignment.Bottom
            chk.Margin = New Thickness(6)

            Dim tb As New TextBlock
            tb.TextWrapping = TextWrapping.Wrap
            tb.FontSize = GetFontSize(12, False)
            tb.VerticalAlignment = VerticalAlignment.Center
            tb.TextAlignment = TextAlignment.Left
            tb.Text = "Include Boxscores"
            ' This later assignment overrides Left, so the label is centred.
            tb.TextAlignment = TextAlignment.Center
            chk.Content = tb
            AddHandler chk.Checked, AddressOf BoxTeam_Click
            AddHandler chk.Unchecked, AddressOf BoxTeam_Click
            grd.Children.Add(chk)

            chk = New CheckBox
            Grid.SetRow(chk, 3)
            Grid.SetColumnSpan(chk, 2)
            chk.Foreground = Brushes.Black
            chk.VerticalAlignment = VerticalAlignment.Bottom
            chk.Margin = New Thickness(6)

            tb = New TextBlock
            tb.TextWrapping = TextWrapping.Wrap
            tb.FontSize = GetFontSize(12, False)
            tb.VerticalAlignment = VerticalAlignment.Center
            tb.TextAlignment = TextAlignment.Left
            tb.Text = "Include Players"
            tb.TextAlignment = TextAlignment.Center
            chk.Content = tb
            AddHandler chk.Checked, AddressOf PlayersTeam_Click
            AddHandler chk.Unchecked, AddressOf PlayersTeam_Click
            grd.Children.Add(chk)

            ' Type 1 wires the HTML button to PrintTeamHTML, and type 2 wires Close to
            ' CloseTeamDialog.
            grd.Children.Add(AddTeamButton("HTML", 1, 5, 0, False, False))
            grd.Children.Add(AddTeamButton("Close", 2, 5, 1, False, True))

        End With

        ' Blocks until CloseTeamDialog closes the window; the export runs from the button handler
        ' while this call is still open.
        msg.ShowDialog()

    End Sub

    ''' <summary>
    ''' Builds a bordered text button. bRed wins over bBlack, and with neither, the theme background
    ''' colour is used for both border and text. The handler goes on the TextBlock, so only clicks
    ''' on the text start the action. A Type other than 1 or 2 gets no handler, and Tag keeps Type.
    ''' </summary>
    Public Function AddTeamButton(Text As String, Type As Integer, Optional iRow As Integer = 0, Optional iCol As Integer = 0, Optional bRed As Boolean = False, Optional bBlack As Boolean = False, Optional ColSpan As Integer = 1) As Border

        Dim B As New Border

        With B
            .Margin = New Thickness(3, 1, 3, 1)
            .Background = New SolidColorBrush(Colors.White)
            .Width = glSeasonW.ActualWidth / 20
            If bRed Then
                .BorderBrush = New SolidColorBrush(Colors.DarkRed)
            ElseIf bBlack Then
                .BorderBrush = New SolidColorBrush(Colors.Black)
            Else
                .BorderBrush = New SolidColorBrush(glColours.Background)
            End If
            .BorderThickness = New Thickness(1)
            .HorizontalAlignment = HorizontalAlignment.Center
            .VerticalAlignment = VerticalAlignment.Top
            .CornerRadius = New CornerRadius(4)
            .SnapsToDevicePixels = True
            Grid.SetRow(B, iRow)
            Grid.SetColumn(B, iCol)
            Grid.SetColumnSpan(B, ColSpan)
            Dim tb As New TextBlock
            tb.Background = Brushes.Transparent
            If bRed Then
                tb.Foreground = New SolidColorBrush(Colors.DarkRed)
            ElseIf bBlack Then
                tb.Foreground = New SolidColorBrush(Colors.Black)
            Else
                tb.Foreground = New SolidColorBrush(glColours.Background)
            End If
            tb.FontSize = GetFontSize(11, False)
            tb.FontWeight = FontWeights.Bold
            tb.VerticalAlignment = VerticalAlignment.Center
            tb.TextAlignment = TextAlignment.Center
            tb.Margin = New Thickness(2, 0, 2, 0)
            tb.Padding = New Thickness(2, 0, 2, 0)
            tb.Text = Text
            .Child = tb
            .Tag = Type
            Select Case Type
                Case 1
                    AddHandler tb.MouseDown, AddressOf PrintTeamHTML
                Case 2
                    AddHandler tb.MouseDown, AddressOf CloseTeamDialog
            End Select
        End With

        Return B

    End Function
    Public Sub PrintTeamHTML()

        ' Reuses the dialog grid to show progress, so this must run while msg is open.
        Dim grd As Grid = msg.bdr_message.Child
        grd.Children.Clear()

        Dim tb As New TextBlock
        tb.Background = Brushes.Transparent
        tb.Foreground = New SolidColorBrush(Colors.Black)
        tb.FontSize = GetFontSize(11, False)
        tb.FontWeight = FontWeights.Bold
        tb.HorizontalAlignment = HorizontalAlignment.Center
        tb.VerticalAlignment = VerticalAlignment.Center
        tb.TextAlignment = TextAlignment.Center
        tb.Margin = New Thickness(2, 0, 2, 0)
        tb.Padding = New Thickness(2, 0, 2, 0)
        Grid.SetRow(tb, 1)
        Grid.SetColumnSpan(tb, 2)
        grd.Children.Add(tb)

        Dim i As Integer
        Dim j As Integer

        If mBoxScores Then

            ' Only games with the team at either index of Team are considered, and games that
            ' already have a page are skipped. fLoad_GA must succeed before WebBoxscore writes the
            ' loaded game. With 163 schedule entries, the label reads "Boxscore 12 / 162".
            For i = 1 To glScheduleDB.Count - 1
                If glScheduleDB(i).Team(1) = glData.Team Or glScheduleDB(i).Team(0) = glData.Team Then


                    If fFoundHTMLBoxScore(i) = False Then
                        If fLoad_GA(i, 0, True) Then
                            tb.Text = "Boxscore " & Format(i) & " / " & glScheduleDB.Count - 1
                            ' Refreshing the label and the grid repaints the progress while the
                            ' work runs on the UI thread.
                            tb.Refresh()
                            grd.Refresh()
                            WebBoxscore("", "", "")

                        End If
                    End If

                    ' Lets pending UI messages run once per team game so the window stays
                    ' responsive.
                    System_Threading.DoEvents()
                End If
            Next
        End If

        If mPlayers Then

            ' The stats tables are scanned from index 1. Each matching player's ID is placed in
            ' glData.PID before the splits and page calls run, batters with WebPlayer(1) and
            ' pitchers with WebPlayer(2). No DoEvents call runs in these loops.
            For i = 1 To glPTStatsB.Count - 1
                If glPTStatsB(i).Data(PT.Team, 0, 0) = glData.Team Then
                    glData.PID = glPTStatsB(i).Data(PT.ID, 0, 0)
                    tb.Text = "Batter " & Format(i) & " / " & glPTStatsB.Count - 1
                    tb.Refresh()
                    grd.Refresh()
                    GetBatterSplits()
                    WebPlayer(1)
                End If
            Next

            For j = 1 To glPTStatsP.Count - 1
                If glPTStatsP(j).Data(PT.Team, 0, 0) = glData.Team Then
                    glData.PID = glPTStatsP(j).Data(PT.ID, 0, 0)
                    tb.Text = "Pitcher " & Format(j) & " / " & glPTStatsP.Count - 1
                    tb.Refresh()
                    grd.Refresh()
                    GetPitcherSplits()
                    WebPlayer(2)
                End If
            Next
        End If

        ' Written whatever the checkboxes say.
        WebTeamPage(glData.Team)

        grd.Children.Clear()
        grd.Children.Clear()

        tb = New TextBlock
        tb.Background = Brushes.Transparent
        tb.Foreground = New SolidColorBrush(Colors.Black)
        tb.FontSize = GetFontSize(11, False)
        tb.FontWeight = FontWeights.Bold
        tb.TextWrapping = TextWrapping.Wrap
        tb.HorizontalAlignment = HorizontalAlignment.Center
        tb.VerticalAlignment = VerticalAlignment.Center
        tb.TextAlignment = TextAlignment.Center
        tb.Margin = New Thickness(2, 0, 2, 0)
        tb.Padding = New Thickness(2, 0, 2, 0)
        tb.Text = "File saved to " & glUserPath & "\HTML\" & glYear & "\Teams"
        Grid.SetRow(tb, 1)
        Grid.SetRowSpan(tb, 2)
        Grid.SetColumnSpan(tb, 2)
        grd.Children.Add(tb)

        ' A single Close button spanning both columns replaces the earlier pair.
        grd.Children.Add(AddTeamButton("Close", 2, 5, 0, False, True, 2))

    End Sub
    Public Sub CloseTeamDialog()
        ' Ends the ShowDialog call in Team_HTML.
        msg.Close()
    End Sub
    Public Sub PlayersTeam_Click(sender As Object, e As Windows.RoutedEventArgs)
        ' Ignores sender and the event data; the flag stays correct only because it starts in step
        ' with the unchecked box.
        mPlayers = Not mPlayers
    End Sub
    Public Sub BoxTeam_Click(sender As Object, e As Windows.RoutedEventArgs)
        mBoxScores = Not mBoxScores
    End Sub

End Module
