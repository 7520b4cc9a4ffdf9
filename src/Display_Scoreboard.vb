' Builds a baseball-style line score in the season window's g_Scoreboard grid from the live game
' picked by glData.RTSGame, reading team and inning data from glGA and batting side and outs from
' glGame. DisplayScoreboard draws the full board: nine inning columns, R/H/E totals and three out
' lights. DisplayScoreboard_Small draws only the R/H/E totals. Each routine clears the grid and
' rebuilds every child, so it has to be called again after each change to the game state. Elements
' are placed purely by grid row and column index, so both routines expect the grid to provide
' those columns and the first three rows.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Media

Module Display_Scoreboard


    ''' <summary>
    ''' Row 0 holds the headers, rows 1 and 2 hold the two teams and the team name sits in column 0,
    ''' because no column is set for it. Column 12 is never used, and columns 16 to 18 hold the
    ''' outs.
    ''' </summary>
    Public Sub DisplayScoreboard()
        Dim ColWidth As Single = 0
        Dim r As Integer = 13
        With glSeasonW.bdrScoreboard
            .Width = glData.ScoreboardW
            ' A 640-wide board gives ColWidth 20, which later becomes the diameter of each out
            ' light.
            ColWidth = .Width / 32
        End With
        With glSeasonW.g_Scoreboard
            ' Without this clear, every refresh would stack a second set of elements on top of the
            ' old ones.
            .Children.Clear()

            Dim InnOffset As Integer = 1
            ' Shows a nine-inning window that slides in extra innings: if inn_2020 is 11,
            ' InnOffset is 3 and the headers read 3 to 11. At 9 or less the window stays on
            ' innings 1 to 9.
            If glGA(glData.RTSGame).inn_2020 > 9 Then InnOffset = glGA(glData.RTSGame).inn_2020 - 8


            For i As Integer = 1 To 12
                Dim TextB As New TextBlock
                With TextB
                    .Padding = New Thickness(0)
                    .Margin = New Thickness(0)
                    .VerticalAlignment = VerticalAlignment.Center
                    .HorizontalAlignment = HorizontalAlignment.Center
                    .TextAlignment = TextAlignment.Left
                    .Width = Double.NaN
                    .Background = Brushes.Transparent
                    .Foreground = Brushes.White
                    .FontSize = GetFontSize(r, False)

                    ' Indices 1 to 9 become inning numbers and 10 to 12 become the letters R, H
                    ' and E.
                    If (i < 10) Then
                        .Text = Format(i + InnOffset - 1, "")
                    Else
                        .Text = Mid("RHE", i - 9, 1)
                    End If

                End With
                ' Reads each two-digit pair as a grid column, so innings fall in columns 1, 2, 3,
                ' 5, 6, 7, 9, 10 and 11, which leaves columns 4 and 8 empty as gaps after each
                ' group of three. R, H and E fall in 13, 14 and 15.
                Dim c As Integer = Val(Mid("010203050607091011131415", (1 + ((i - 1) * 2)), 2))
                Grid.SetColumn(TextB, c)
                .Children.Add(TextB)
            Next

            Dim t5 As New TextBlock
            With t5
                .Padding = New Thickness(0)
                .Margin = New Thickness(0)
                .VerticalAlignment = VerticalAlignment.Center
                .HorizontalAlignment = HorizontalAlignment.Center
                .TextAlignment = TextAlignment.Left
                .Width = Double.NaN
                .Background = Brushes.Transparent
                .Foreground = Brushes.White
                .FontSize = GetFontSize(r, False)
                .Text = "OUTS"
            End With
            ' Spans columns 16 to 18 so the label sits above the three out lights placed later.
            Grid.SetColumn(t5, 16)
            Grid.SetColumnSpan(t5, 3)
            glSeasonW.g_Scoreboard.Children.Add(t5)


            For i = 0 To 1
                Dim TextB As New TextBlock
                With TextB
                    .Padding = New Thickness(0)
                    .Margin = New Thickness(4, 0, 0, 0)
                    .VerticalAlignment = VerticalAlignment.Center
                    .HorizontalAlignment = HorizontalAlignment.Left
                    .TextAlignment = TextAlignment.Left
                    .Width = Double.NaN
                    .Background = Brushes.Transparent
                    .Foreground = Brushes.White
                    .FontSize = GetFontSize(r, False)
                    .Text = Trim(fGetNameT(glGA(glData.RTSGame).Team(i).id, False))
                End With
                Grid.SetRow(TextB, i + 1)
                .Children.Add(TextB)

                For inn = 1 To 9
                    ' r2 is the real inning this cell shows, matching the header label from the
                    ' loop above.
                    Dim r2 As Integer = (inn - 1) + InnOffset
                    Dim bd As New Border
                    Dim sd As New SolidColorBrush
                    bd.Background = New SolidColorBrush(Colors.Black)
                    bd.Background.Opacity = 0.4
                    bd.Padding = New Thickness(0)
                    bd.Margin = New Thickness(1)
                    bd.SnapsToDevicePixels = False
                    sd = Brushes.White
                    Dim c As Integer = Val(Mid("010203050607091011", (1 + ((inn - 1) * 2)), 2))

                    Grid.SetColumn(bd, c)
                    Grid.SetRow(bd, 1 + i)

                    Dim t2 As New TextBlock
                    ' Fills a cell only for innings already reached. For the current inning, the
                    ' first team's cell fills when Bat is 0 or more and the second team's only
                    ' once Bat reaches 1. So with inn_2020 at 5 and Bat at 0, row 1 shows inning 5
                    ' and row 2 stops at 4.
                    If r2 < glGA(glData.RTSGame).inn_2020 Or (r2 = glGA(glData.RTSGame).inn_2020 And glGame(glData.RTSGame).Bat >= i) Then
                        ' Marks the cell for the side now batting in yellow bold, but only while
                        ' the game is not over, so a finished game shows no highlight.
                        If (Not glGA(glData.RTSGame).Over) Then
                            If glGame(glData.RTSGame).Bat = i And glGA(glData.RTSGame).inn_2020 = r2 Then
                                sd = Brushes.Yellow
                                t2.FontWeight = FontWeights.Bold
                            End If
                        End If

                        With t2
                            .Padding = New Thickness(0)
                            .Margin = New Thickness(0)
                            .VerticalAlignment = VerticalAlignment.Center
                            .HorizontalAlignment = HorizontalAlignment.Center
                            .TextAlignment = TextAlignment.Center
                            .Width = Double.NaN
                            .Background = Brushes.Transparent
                            .Foreground = sd
                            .FontSize = GetFontSize(r, False)
                            .Text = Format(glGA(glData.RTSGame).Team(i).InnScore(r2), "")
                        End With
                        bd.Child = t2
                    End If

                    ' Adds the dark border even when no score is shown, so unplayed innings still
                    ' appear as empty boxes.
                    .Children.Add(bd)
                Next

                ' Fills the totals columns 13 to 15 for this team: runs, hits and errors.
                For iii = 1 To 3
                    Dim bd As New Border
                    Dim sd As New SolidColorBrush
                    bd.Background = New SolidColorBrush(Colors.Black)
                    bd.Background.Opacity = 0.4
                    bd.Padding = New Thickness(0)
                    bd.Margin = New Thickness(1)
                    bd.SnapsToDevicePixels = False
                    Grid.SetColumn(bd, iii + 12)
                    Grid.SetRow(bd, 1 + i)
                    Dim t2 As New TextBlock
                    t2 = New TextBlock
                    With t2
                        .Padding = New Thickness(0)
                        .Margin = New Thickness(0)
                        .VerticalAlignment = VerticalAlignment.Center
                        .HorizontalAlignment = HorizontalAlignment.Center
                        .TextAlignment = TextAlignment.Center
                        .Width = Double.NaN
                        .Background = Brushes.Transparent
                        .Foreground = Brushes.White
                        .FontSize = GetFontSize(r, False)
                        Select Case iii
                            Case 1
                                .Text = Format(glGA(glData.RTSGame).Team(i).Score, "")
                            Case 2
                                .Text = Format(glGA(glData.RTSGame).Team(i).BatStats(0).Hits(0, 0), "")
                            Case 3
                                .Text = Format(glGA(glData.RTSGame).Team(i).Errors, "")
                        End Select
                    End With
                    bd.Child = t2
                    .Children.Add(bd)
                Next
            Next


            For i As Integer = 1 To 3
                Dim bd As New Border
                Dim sd As New SolidColorBrush
                ' Lights out i in red once Outs has reached it. With two outs, the first two
                ' lights are red and the third stays dark.
                If (glGame(glData.RTSGame).Outs < i) Then
                    bd.Background = New SolidColorBrush(Colors.Black)
                    bd.Background.Opacity = 0.4
                Else
                    bd.Background = New SolidColorBrush(Color.FromRgb(255, 51, 52))

                End If


                ' Copying the height into the width makes the light square, and the corner radius
                ' rounds it.
                bd.Height = ColWidth
                bd.CornerRadius = New CornerRadius(12)
                bd.BorderBrush = Brushes.White
                bd.BorderThickness = New Thickness(0)
                bd.Width = bd.Height
                bd.Padding = New Thickness(0)
                bd.Margin = New Thickness(2)
                bd.SnapsToDevicePixels = False
                Grid.SetColumn(bd, i + 15)
                Grid.SetRow(bd, 1)
                ' Spanning both team rows centres the lights vertically between them.
                Grid.SetRowSpan(bd, 2)
                bd.VerticalAlignment = VerticalAlignment.Center
                .Children.Add(bd)
            Next
        End With
        glSeasonW.bdrScoreboard.Background = New SolidColorBrush(Colors.Black)
        ' The opacity is set on the brush only, so the user option fades the backdrop while the
        ' white text stays fully opaque.
        glSeasonW.bdrScoreboard.Background.Opacity = glUserOptions.SBOpacity
        Panel.SetZIndex(glSeasonW.bdrScoreboard, 0)
        Panel.SetZIndex(glSeasonW.bdrScoreboard, 0)
    End Sub
    ''' <summary>
    ''' Compact board with no innings or outs: the R/H/E headers go in columns 1 to 3 of row 0 and
    ''' the team names in column 0 of rows 1 and 2.
    ''' </summary>
    Public Sub DisplayScoreboard_Small()
        Dim r As Integer = 14
        With glSeasonW.g_Scoreboard
            .Children.Clear()
            Dim co2 As Integer = 1
            For i = 1 To 3
                Dim TextB As New TextBlock
                With TextB
                    .Padding = New Thickness(0)
                    .Margin = New Thickness(0)
                    .VerticalAlignment = VerticalAlignment.Center
                    .HorizontalAlignment = HorizontalAlignment.Center
                    .TextAlignment = TextAlignment.Left
                    .Width = Double.NaN
                    .Background = Brushes.Transparent
                    .Foreground = Brushes.White
                    .FontSize = GetFontSize(r, False)
                    .Text = Mid("RHE", i, 1)
                End With
                Grid.SetColumn(TextB, i)
                .Children.Add(TextB)
            Next

            For i = 0 To 1

                Dim t1 As New TextBlock
                With t1
                    .Padding = New Thickness(0)
                    .Margin = New Thickness(4, 0, 0, 0)
                    .VerticalAlignment = VerticalAlignment.Center
                    .HorizontalAlignment = HorizontalAlignment.Left
                    .TextAlignment = TextAlignment.Left
                    .Width = Double.NaN
                    .Background = Brushes.Transparent
                    .Foreground = Brushes.White
                    .FontSize = GetFontSize(r, False)
                    .Text = Trim(fGetNameT(glGA(glData.RTSGame).Team(i).id, False))
                End With
                Grid.SetRow(t1, i + 1)
                .Children.Add(t1)


                ' Shows the same runs, hits and errors values as the full board, but on fainter
                ' cells with an opacity of 0.1.
                For iii = 1 To 3
                    Dim bd As New Border
                    Dim sd As New SolidColorBrush
                    bd.Background = New SolidColorBrush(Colors.Black)
                    bd.Background.Opacity = 0.1
                    bd.Padding = New Thickness(0)
                    bd.Margin = New Thickness(1)
                    bd.SnapsToDevicePixels = False
                    Grid.SetColumn(bd, iii)
                    Grid.SetRow(bd, 1 + i)

                    Dim t2 As New TextBlock
                    With t2
                        .Padding = New Thickness(0)
                        .Margin = New Thickness(0)
                        .VerticalAlignment = VerticalAlignment.Center
                        .HorizontalAlignment = HorizontalAlignment.Center
                        .TextAlignment = TextAlignment.Center
                        .Width = Double.NaN
                        .Background = Brushes.Transparent
                        .Foreground = Brushes.White
                        .FontSize = GetFontSize(r, False)
                        Select Case iii
                            Case 1
                                .Text = Format(glGA(glData.RTSGame).Team(i).Score, "")
                            Case 2
                                .Text = Format(glGA(glData.RTSGame).Team(i).BatStats(0).Hits(0, 0), "")
                            Case 3
                                .Text = Format(glGA(glData.RTSGame).Team(i).Errors, "")
                        End Select
                    End With
                    bd.Child = t2
                    .Children.Add(bd)
                Next
            Next
        End With

        ' Uses the theme background colour at full opacity here, instead of the black backdrop and
        ' user opacity used by the full board.
        glSeasonW.bdrScoreboard.Background = New SolidColorBrush(glColours.Background)
        glSeasonW.bdrScoreboard.Background.Opacity = 1

    End Sub

End Module
