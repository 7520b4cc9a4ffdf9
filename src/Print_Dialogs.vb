' Builds the modal print dialogs for the season window and carries out the choice made in them.
' QueryTextBoxScore and QueryPrintScorecard each create a w_message window owned by glSeasonW,
' fill its border with a grid of a title, options and buttons made by AddPrintButton, and show it
' with ShowDialog. The query routines store their choices in module fields or glData flags. The
' checkbox handlers toggle those values, and the button handlers TextBoxScoreOK and
' PrintScorecardOK read them after closing the shared msg window. A query routine has to run
' before its buttons' handlers, since they all act on the msg window it created.
Option Strict Off
Option Explicit On

Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Controls.Primitives
Imports System.Windows.Media

Module Print_Dialogs

    ''' <summary>
    ''' Dialog currently shown. Each query routine replaces it, and each button handler closes
    ''' whichever instance it holds.
    ''' </summary>
    Private msg As w_message
    ''' <summary>
    ''' Report kind chosen by the last QueryPrintScorecard call. PrintScorecardOK checks these in
    ''' the order box, team, series, player, and falls back to the plain scorecard when all are
    ''' False.
    ''' </summary>
    Private mBox As Boolean
    Private mTeam As Boolean
    Private mPlayer As Boolean
    ''' <summary>
    ''' Play-by-play choice for the text boxscore. TextPBP_Click flips it and TextBoxScoreOK passes
    ''' it to TextBoxScore.
    ''' </summary>
    Private mPBP As Boolean
    Private mSeries As Boolean
    ''' <summary>
    ''' Entry 0 asks for the batting report and entry 1 for the pitching report. Both can be True,
    ''' and PrintScorecardOK then prints both.
    ''' </summary>
    Private mPPrint(1) As Boolean

#Region "Text-Based Boxscore"
    Public Sub QueryTextBoxScore()

        ' Reset because the checkbox below starts unticked and TextPBP_Click only flips the flag.
        ' A True left from an earlier dialog would otherwise invert the user's choice.
        mPBP = False

        msg = New w_message

        With msg
            ' This size is six row heights of one thirtieth of the window. For example, a 900 x
            ' 1500 window gives a 180 x 300 dialog centred at 600, 300 within the window.
            .Owner = glSeasonW
            .Height = glSeasonW.ActualHeight / 30 * 6
            .Width = glSeasonW.ActualWidth / 5
            .WindowStartupLocation = WindowStartupLocation.CenterOwner

            Dim grd As New Grid
            .bdr_message.Child = grd
            .bdr_message.BorderThickness = New Thickness(5)
            .bdr_message.BorderBrush = New SolidColorBrush(glColours.Background)
            ' Only the top corners are rounded here, unlike the scorecard dialog, which rounds all
            ' four.
            .bdr_message.CornerRadius = New CornerRadius(12, 12, 0, 0)
            .bdr_message.Background = Brushes.White
            .Background = Brushes.Transparent

            ' Four rows of one thirtieth of the window height each: the title is in row 0, the
            ' option in row 1, row 2 stays empty as spacing, and the buttons are in row 3.
            SetGrid(grd, 4, 2, glSeasonW.ActualHeight / 30, "11")
            grd.Margin = New Thickness(4)
            grd.Background = Brushes.Transparent

            Dim tbt As String
            tbt = "Text Output Boxscore"
            AddGridTB(grd, tbt, Brushes.Black, 0, 0, "CB", 12, 1, 2, "", "")

            Dim chk As New CheckBox
            chk.SetValue(Grid.RowProperty, 1)
            chk.SetValue(Grid.ColumnSpanProperty, 2)
            chk.Foreground = Brushes.Black
            chk.VerticalAlignment = VerticalAlignment.Bottom
            chk.Margin = New Thickness(6)
            Dim t As New TextBlock
            t.TextWrapping = TextWrapping.Wrap
            t.FontSize = GetFontSize(12, False)
            t.TextWrapping = TextWrapping.Wrap
            t.VerticalAlignment = VerticalAlignment.Center
            t.TextAlignment = TextAlignment.Left
            t.Text = "Include Play by Play"
            t.TextAlignment = TextAlignment.Center
            chk.Content = t
            ' Both events go to one toggling handler, so each tick or untick flips mPBP exactly
            ' once.
            AddHandler chk.Checked, AddressOf TextPBP_Click
            AddHandler chk.Unchecked, AddressOf TextPBP_Click
            grd.Children.Add(chk)
            ' Type 5 wires Output to TextBoxScoreOK. Type 2 with bBlack gives Close a black
            ' outline and CloseDialog as its action.
            grd.Children.Add(AddPrintButton("Output", 5, 3))
            grd.Children.Add(AddPrintButton("Close", 2, 3, 1, False, True))
        End With

        ' ShowDialog blocks until a button handler closes msg.
        msg.ShowDialog()

    End Sub

#End Region
#Region "Print Scorecard"

    Public Sub QueryPrintScorecard(ByVal Box As Boolean,
                                                   ByVal Team As Boolean,
                                                   Optional ByVal Player As Boolean = False,
                                                   Optional ByVal Series As Boolean = False)
        mBox = Box
        mTeam = Team
        mPlayer = Player
        mSeries = Series

        ' Cleared so it matches the Additional Info checkbox, which starts unticked and is only
        ' flipped by AddInfo_Click.
        glData.PrintAdd = False

        msg = New w_message

        With msg
            .Owner = glSeasonW
            .WindowStartupLocation = WindowStartupLocation.CenterOwner
            ' Height follows the content, so the extra row added for a player with both reports
            ' makes the window taller.
            .SizeToContent = SizeToContent.Height
            .Width = glSeasonW.ActualWidth / 6

            Dim grd As New Grid
            .bdr_message.Child = grd
            .bdr_message.BorderThickness = New Thickness(5)
            .bdr_message.BorderBrush = New SolidColorBrush(glColours.Background)
            .bdr_message.CornerRadius = New CornerRadius(GetThickness(8))
            .bdr_message.Background = Brushes.White
            .Background = Brushes.Transparent

            ' Five rows: title, printer list, report title, option checkbox and buttons. iBox
            ' below moves the buttons down when more rows are used.
            SetGrid(grd, 5, 2, glSeasonW.ActualHeight / 30, "11")
            grd.Margin = New Thickness(4)
            grd.Background = Brushes.Transparent

            Dim tbt As String = "Set Printer"
            AddGridTB(grd, tbt, Brushes.Black, 0, 0, "CB", 12, 1, 2, "", "")


            Dim ps As New c_PrintScorecard
            ' Called just before the loop below reads glPrintList.
            ps.GetPrintList()

            Dim cb As New ComboBox

            ' Stays 0, the hidden placeholder, when no listed printer matches the saved default.
            ' If several entries match, the last one wins.
            Dim lIndex As Integer = 0


            With cb
                .FontSize = GetFontSize(10, False)
                Dim i As Integer
                For i = 0 To UBound(glPrintList)
                    Dim c As New ComboBoxItem
                    ' Entry 0 is a collapsed placeholder, so it can be selected by code but not
                    ' picked from the drop-down.
                    If i = 0 Then
                        c.Content = "Select Printer"
                        c.Tag = "0"
                        c.Visibility = Visibility.Collapsed
                    Else
                        c.Content = glPrintList(i)
                        c.Tag = glPrintList(i)
                    End If

                    .FontSize = GetFontSize(10, False)
                    .Items.Add(c)
                    If glPrintList(i) = glUserOptions.DefaultPrinter Then lIndex = i
                Next i
                .Margin = New Thickness(2)
                .IsEnabled = True
                ' Attached before SelectedIndex is set, so the initial selection also raises
                ' DefaultPrinter_Changed. With no match, that call stores the placeholder tag "0"
                ' as the default printer.
                AddHandler cb.SelectionChanged, AddressOf DefaultPrinter_Changed
                cb.SetValue(Grid.RowProperty, 1)
                cb.SetValue(Grid.ColumnSpanProperty, 2)
                grd.Children.Add(cb)
                .HorizontalAlignment = HorizontalAlignment.Stretch
                .SelectedIndex = lIndex
            End With

            Dim tt As String

            tt = "Print Scorecard"

            ' Row offset for the buttons: 0 when there is no option row, 1 when row 3 holds a
            ' checkbox, and 2 when a player may need rows 3 and 4.
            Dim iBox As Integer = 0
            If mBox Then
                tt = "Print Boxscore"
                iBox = 1
            End If

            ' Each later flag overwrites the title, so with several flags set the title follows
            ' the last true one in the order box, team, series, player. For example, Box and Team
            ' both True gives "Print Team Summary" with iBox still 1.
            If mTeam Then
                tt = "Print Team Summary"
            End If

            If mSeries Then
                tt = "Print Series Stats"
            End If

            If mPlayer Then
                tt = "Print Player Report"
                iBox = 2
            End If

            AddGridTB(grd, tt, Brushes.Black, 2, 0, "CB", 12, 1, 2, "", "")

            ' Only the plain scorecard offers Additional Info. It goes in row 3, and setting iBox
            ' to 1 pushes the buttons to row 4.
            If Not mBox And Not mTeam And Not mSeries And Not mPlayer Then

                Dim chk As New CheckBox
                chk.SetValue(Grid.RowProperty, 3)
                chk.SetValue(Grid.ColumnSpanProperty, 2)
                chk.Foreground = Brushes.Black
                chk.VerticalAlignment = VerticalAlignment.Bottom
                chk.Margin = New Thickness(6)
                Dim t As New TextBlock
                t.TextWrapping = TextWrapping.Wrap
                t.FontSize = GetFontSize(12, False)
                t.TextWrapping = TextWrapping.Wrap
                t.VerticalAlignment = VerticalAlignment.Center
                t.TextAlignment = TextAlignment.Left
                t.Text = "Print Additional Info"
                t.TextAlignment = TextAlignment.Center
                chk.Content = t
                AddHandler chk.Checked, AddressOf AddInfo_Click
                AddHandler chk.Unchecked, AddressOf AddInfo_Click
                grd.Children.Add(chk)

                iBox = 1
            End If

            If mBox Then
                Dim chk As New CheckBox
                chk.SetValue(Grid.RowProperty, 3)
                chk.SetValue(Grid.ColumnSpanProperty, 2)
                chk.Foreground = Brushes.Black
                chk.VerticalAlignment = VerticalAlignment.Bottom
                chk.Margin = New Thickness(6)
                Dim t As New TextBlock
                t.TextWrapping = TextWrapping.Wrap
                t.FontSize = GetFontSize(12, False)
                t.TextWrapping = TextWrapping.Wrap
                t.VerticalAlignment = VerticalAlignment.Center
                t.TextAlignment = TextAlignment.Left
                t.Text = "Include Play by Play"
                t.TextAlignment = TextAlignment.Center
                chk.Content = t
                ' Cleared to match the unticked checkbox, since BoxPBP_Click only flips it.
                glData.PrintPBP = False
                AddHandler chk.Checked, AddressOf BoxPBP_Click
                AddHandler chk.Unchecked, AddressOf BoxPBP_Click
                grd.Children.Add(chk)
            End If

            If mPlayer Then
                Dim chk As New CheckBox
                Dim bOK(1) As Boolean
                Dim i As Integer
                ' Both scans start at index 1, so entry 0 of each list is never matched.
                ' Data(2,0,0) is compared with the player screen's glData.PlayerTeam and Data(1,0,0)
                ' with glData.PID.
                For i = 1 To glPTStatsB.Count - 1
                    If glPTStatsB(i).Data(2, 0, 0) = glData.PlayerTeam Then
                        If glData.PID = glPTStatsB(i).Data(1, 0, 0) Then
                            bOK(0) = True
                            Exit For
                        End If
                    End If
                Next i
                For i = 1 To glPTStatsP.Count - 1
                    If glPTStatsP(i).Data(2, 0, 0) = glData.PlayerTeam Then
                        If glData.PID = glPTStatsP(i).Data(1, 0, 0) Then
                            ' Pitching preparation runs here, while the dialog is built, and only
                            ' when a pitching entry matches. A batting match makes no such call.
                            GetPitcherSplits()
                            WebPlayer(2)
                            bOK(1) = True
                            Exit For
                        End If
                    End If
                Next i

                ' The report choices appear only when the player is in both lists, both unticked.
                ' Otherwise the dialog shows just the title and buttons and prints the one report
                ' he has.
                mPPrint(0) = bOK(0) And Not bOK(1)
                ' When the player is in neither list, both entries stay False, and Print then
                ' closes the dialog without printing a report.
                mPPrint(1) = bOK(1) And Not bOK(0)
                ' The added row gives the grid a sixth row, index 5, which the buttons use when
                ' iBox is 2.
                If bOK(0) And bOK(1) Then
                    AddGridRow(grd, CInt(glSeasonW.ActualHeight / 30))
                    chk.SetValue(Grid.RowProperty, 3)
                    chk.SetValue(Grid.ColumnSpanProperty, 2)
                    chk.Foreground = Brushes.Black
                    chk.VerticalAlignment = VerticalAlignment.Bottom
                    chk.Margin = New Thickness(6)
                    Dim t As New TextBlock
                    t.TextWrapping = TextWrapping.Wrap
                    t.FontSize = GetFontSize(12, False)
                    t.TextWrapping = TextWrapping.Wrap
                    t.VerticalAlignment = VerticalAlignment.Center
                    t.TextAlignment = TextAlignment.Left
                    t.Text = "Batting Report"
                    t.TextAlignment = TextAlignment.Center
                    chk.Content = t
                    AddHandler chk.Checked, AddressOf BPrint_Click
                    AddHandler chk.Unchecked, AddressOf BPrint_Click
                    grd.Children.Add(chk)
                    chk = New CheckBox
                    chk.SetValue(Grid.RowProperty, 4)
                    chk.SetValue(Grid.ColumnSpanProperty, 2)
                    chk.Foreground = Brushes.Black
                    chk.VerticalAlignment = VerticalAlignment.Bottom
                    chk.Margin = New Thickness(6)
                    t = New TextBlock
                    t.TextWrapping = TextWrapping.Wrap
                    t.FontSize = GetFontSize(12, False)
                    t.TextWrapping = TextWrapping.Wrap
                    t.VerticalAlignment = VerticalAlignment.Center
                    t.TextAlignment = TextAlignment.Left
                    t.Text = "Pitching Report"
                    t.TextAlignment = TextAlignment.Center
                    chk.Content = t
                    AddHandler chk.Checked, AddressOf PPrint_Click
                    AddHandler chk.Unchecked, AddressOf PPrint_Click
                    grd.Children.Add(chk)
                End If
            End If


            ' Print uses type 1 (PrintScorecardOK) and No Print uses type 2 (CloseDialog). For
            ' example, a boxscore gives iBox 1, so both buttons sit in row 4 below the
            ' play-by-play checkbox.
            grd.Children.Add(AddPrintButton("Print", 1, 3 + iBox))
            grd.Children.Add(AddPrintButton("No Print", 2, 3 + iBox, 1, False, True))

        End With

        msg.ShowDialog()

    End Sub

    ''' <summary>
    ''' These toggles flip stored values instead of reading IsChecked. They stay in step with their
    ''' checkboxes only while each value starts equal to the unticked state, which the query
    ''' routines set up.
    ''' </summary>
    Public Sub BPrint_Click()
        mPPrint(0) = Not mPPrint(0)
    End Sub

    Public Sub PPrint_Click()
        mPPrint(1) = Not mPPrint(1)
    End Sub

    Public Sub TextPBP_Click()
        mPBP = Not mPBP
    End Sub

    Public Sub BoxPBP_Click()
        glData.PrintPBP = Not glData.PrintPBP
    End Sub

    Public Sub AddInfo_Click()
        glData.PrintAdd = Not glData.PrintAdd
    End Sub

    ''' <summary>
    ''' Writes the picked item's Tag, either the printer name or "0" for the placeholder, to the
    ''' user options at once. The choice is therefore kept even if No Print is pressed.
    ''' </summary>
    Public Sub DefaultPrinter_Changed(sender As Object, e As SelectionChangedEventArgs)
        Dim cmbItem As ComboBoxItem
        cmbItem = CType(CType(sender, ComboBox).Items(CType(sender, ComboBox).SelectedIndex), ComboBoxItem)
        Dim sPrinter As String
        sPrinter = CType(cmbItem.Tag, String)
        glUserOptions.DefaultPrinter = sPrinter
    End Sub

    ''' <summary>
    ''' Builds a text button as a Border one twentieth of the season window wide. Type selects the
    ''' MouseDown handler and is also kept in Tag.
    ''' </summary>
    Public Function AddPrintButton(ByVal Text As String,
                                                   ByVal Type As Integer,
                                                   Optional ByVal iRow As Integer = 0,
                                                   Optional ByVal iCol As Integer = 0,
                                                   Optional ByVal bRed As Boolean = False,
                                                   Optional ByVal bBlack As Boolean = False) As Border
        Dim bdr As New Border
        With bdr
            .Margin = New Thickness(3, 1, 3, 1)
            .Background = New SolidColorBrush(Colors.White)
            .Width = glSeasonW.ActualWidth / 20
            ' bRed takes precedence over bBlack. With neither set, the border and text use the
            ' theme background colour.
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
            .SetValue(Grid.RowProperty, iRow)
            .SetValue(Grid.ColumnProperty, iCol)
            Dim t As New TextBlock
            t.Background = Brushes.Transparent
            If bRed Then
                t.Foreground = New SolidColorBrush(Colors.DarkRed)
            ElseIf bBlack Then
                t.Foreground = New SolidColorBrush(Colors.Black)
            Else
                t.Foreground = New SolidColorBrush(glColours.Background)
            End If
            t.FontSize = GetFontSize(11, False)
            t.FontWeight = FontWeights.Bold
            t.VerticalAlignment = VerticalAlignment.Center
            t.TextAlignment = TextAlignment.Center
            t.Margin = New Thickness(2, 0, 2, 0)
            t.Padding = New Thickness(2, 0, 2, 0)
            t.Text = Text
            .Child = t
            .Tag = Type
            ' The handler is attached to the TextBlock, not the Border. A Type outside 1 to 7
            ' yields a button with no action.
            Select Case Type
                Case 1
                    AddHandler t.MouseDown, AddressOf PrintScorecardOK
                Case 2
                    AddHandler t.MouseDown, AddressOf CloseDialog
                Case 3
                    AddHandler t.MouseDown, AddressOf CloseMessageDialog
                Case 7
                    AddHandler t.MouseDown, AddressOf ContinueUD
                Case 4
                    AddHandler t.MouseDown, AddressOf Main_Print
                Case 5
                    AddHandler t.MouseDown, AddressOf TextBoxScoreOK
                Case 6
                    AddHandler t.MouseDown, AddressOf Main_CSV
            End Select
        End With
        Return bdr
    End Function

    Public Sub TextBoxScoreOK()
        ' Closed first so the dialog is gone before the output runs and the follow-up message
        ' appears.
        msg.Close()
        TextBoxScore(mPBP)
        Dim sFileName As String = fGetHTMLBoxScoreName(0)
        ' The reported location is glUserPath, then Text, then the season year, followed by the
        ' name from fGetHTMLBoxScoreName(0) with .txt appended.
        RooMessage("Text Output", "File saved to:" & vbCr & glUserPath & "Text\" & glYear & "\" & vbCr & sFileName & ".txt", False)
    End Sub

    Public Sub PrintScorecardOK()
        ' The dialog closes before any printing starts.
        msg.Close()
        ' Flags are checked in the order box, team, series, player, so the first true one decides.
        ' Only the player branch can print two reports, batting then pitching.
        If mBox Then
            Dim b As New c_PrintBoxScore
            b.Print()
        ElseIf mTeam Then
            Dim t As New c_PrintTeam
            t.Print()
        ElseIf mSeries Then
            Dim s As New c_PrintBoxScore_Series
            s.Print()
        ElseIf mPlayer Then
            If mPPrint(0) Then
                Dim b As New c_PrintPlayerB
                b.Print()
            End If
            If mPPrint(1) Then
                Dim p As New c_PrintPlayerP
                p.Print()
            End If
        Else
            Dim s As New c_PrintScorecard
            s.Print()
            ' The additional page follows the scorecard only when Additional Info was ticked.
            If glData.PrintAdd Then
                Dim s2 As New c_PrintScorecard_Additional
                s2.Print()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Used by the Close and No Print buttons. Nothing is printed, although a printer picked in the
    ''' list has already been saved.
    ''' </summary>
    Public Sub CloseDialog()
        msg.Close()
    End Sub

#End Region

End Module
