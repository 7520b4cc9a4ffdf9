' Builds the team screens of the season window in WPF: the header strip, the row of page tabs, and
' the summary page with its panels. DisplayTeam is the entry point. It loads the team's lineup
' files into glTeamRLU, redraws the header, then calls ShowTeamMenu, which runs the builder for
' glData.TeamMenu and switches panel visibility. The summary page is made of functions that each
' return a Grid: last game, season stats, leaders, record and manager, division or series, next
' game and next opponent. Nearly every cell comes from AddGridTB, where a note string of
' one-character codes sets alignment, weight, margins, borders and click handlers. The module
' fields are shared across these calls: mNG is set by ShowTeamSummary_NextGame and read straight
' after it, and Str is the loop counter for several panels.
Imports System.IO
Imports System.Windows.Controls.Primitives
Imports Ionic.Zip
Imports ColorPickerControls.Dialogs

Module Display_Team

    ''' <summary>
    ''' Base font size for the summary panels. Headings use mFont + 2, and AddGridTB scales every
    ''' size through GetFontSize.
    ''' </summary>
    Private mFont As Int32 = 12
    ''' <summary>
    ''' Schedule index of the team's next game, written by ShowTeamSummary_NextGame and 0 when none
    ''' is found. ShowTeamSummary reads it right after that call to decide whether to add the
    ''' next-opponent panel, so that call must come first.
    ''' </summary>
    Private mNG As Int32 = 0
    ''' <summary>
    ''' Loop counter shared by the team screens' For loops.
    ''' </summary>
    Private Str As Integer

    ''' <summary>
    ''' UpdateTeamUsage runs while TeamMenu still holds the page being left, so it fires only when
    ''' the previous screen was page 7. It must come before TeamMenu is overwritten below.
    ''' </summary>
    Public Sub DisplayTeam(ByVal ID As Int32, Optional ByVal ReShow As Boolean = False)
        If glData.TeamMenu = 7 Then UpdateTeamUsage()
        If ID = 0 Then ID = 0
        ' The requested page is stored first, and a pending TeamLink may then replace it. For
        ' example, ID 1 with TeamLink 5 shows page 5. TeamLink is reset to 0 so the override
        ' applies to this one call only.
        glData.TeamMenu = ID
        If (glData.TeamLink) > 0 Then
            glData.TeamMenu = glData.TeamLink
            glData.TeamLink = 0
        End If

        ' The lineup files are reloaded before the header and page are drawn, so every page
        ' builder sees glTeamRLU for the current glData.Team.
        LoadRLU()

        DisplayTeamHeader()

        ' ReShow is only passed on; ShowTeamMenu hands it to the builders that take it (summary
        ' and main stats).
        ShowTeamMenu(ReShow)

    End Sub

    ''' <summary>
    ''' Reads two parallel text files from the season's RealLU folder,
    ''' "&lt;year&gt;_&lt;team&gt;.rlu" and "&lt;year&gt;_&lt;team&gt;_F.rlu". Each line of the
    ''' first becomes a new c_TeamRLU with the line in LU. Each line of the second goes into
    ''' Fielding of the entry at the same position.
    ''' </summary>
    Public Sub LoadRLU()
        Dim Line As String
        Dim Years As String
        Dim ThisPath As String
        Dim sFileName As String
        Dim sFileName1 As String
        Dim line1 As String
        Dim LS1 As FileStream
        Dim LSR1 As StreamReader
        Dim L1 As Int32

        ' The list is cleared and seeded with one blank entry at index 0. File line n then lands
        ' at index n, which is what the fielding loop relies on when it counts L1 from 1.
        glTeamRLU.Clear()
        glTeamRLU.Add(New c_TeamRLU)
        ' The path is built from glUserPath and glYear. glYear is text here and is joined straight
        ' into the folder name.
        ThisPath = glUserPath & "Seasons\" & glYear & "\RealLU\"
        ' Format with an empty pattern turns the numeric year into its plain digits for the file
        ' name.
        Years = Format(glTeamsDB(glData.Team).Year, "")
        ' The team name is trimmed so padding in the stored name does not reach the file name. For
        ' example, year 1927 and name "Yankees " give "1927_Yankees.rlu".
        sFileName = ThisPath & Years & "_" & Trim(glTeamsDB(glData.Team).Name) & ".rlu"
        ' When the main file is absent, glTeamRLU keeps only the blank entry at index 0, and the
        ' fielding file is not read at all.
        If File.Exists(sFileName) Then
            LS1 = New FileStream(sFileName, FileMode.Open)
            LSR1 = New StreamReader(LS1)
            ' One entry is appended per line, blank lines included, so the list holds file lines
            ' plus one.
            Do Until LSR1.EndOfStream()
                Dim ThisTE As New c_TeamRLU
                Line = LSR1.ReadLine()
                ThisTE.LU = Line
                glTeamRLU.Add(ThisTE)

            Loop
            'Close the file stream
            LSR1.Close()
            ' Closing the reader and the stream here frees the main file before the second file is
            ' opened with the same variables.
            LS1.Close()
            'Clean up
            LSR1.Dispose()
            LS1.Dispose()

            ' The fielding file is expected to sit beside the main file. FileMode.Open never
            ' creates a file, and this file is opened whenever the main one exists.
            sFileName1 = ThisPath & Years & "_" & Trim(glTeamsDB(glData.Team).Name) & "_F.rlu"
            LS1 = New FileStream(sFileName1, FileMode.Open)
            LSR1 = New StreamReader(LS1)
            ' L1 restarts at 0 and is incremented before use, so the first fielding line fills
            ' entry 1, the first lineup entry. The fielding file must not have more lines than the
            ' main file: an extra line indexes past the end of the list, and the List indexer
            ' throws ArgumentOutOfRangeException.
            L1 = 0
            Do Until LSR1.EndOfStream()
                L1 = L1 + 1
                Dim ThisTE As New c_TeamRLU
                line1 = LSR1.ReadLine()
                glTeamRLU(L1).Fielding = line1
            Loop
            'Close the file stream
            LSR1.Close()
            LS1.Close()
            'Clean up
            LSR1.Dispose()
            LS1.Dispose()

        End If

    End Sub

    ''' <summary>
    ''' Redraws the header strip for glData.Team: height, gradient background, logo, web and print
    ''' icons, the name label, and an optional Close button. It runs on every team screen through
    ''' DisplayTeam.
    ''' </summary>
    Public Sub DisplayTeamHeader()
        With glSeasonW
            ' The strip height follows the window height. A window 900 units high gives a strip 50
            ' high, and the icons below cap their MaxHeight at this value.
            .bdrteam.Height = glSeasonW.ActualHeight / 18
            Dim iUID As Int32 = glData.Team
            Dim T As c_TeamsDB = glTeamsDB(glData.Team)
            Dim sFileName As String = fGetTeamLogo(glData.Team)
            ' With the default relative mapping, end point (2,0) stretches the gradient over twice
            ' the border's width. Only its first half shows, so the right edge ends halfway
            ' between the team colour and transparent.
            Dim startPoint As New Point(0, 0)
            Dim endPoint As New Point(2, 0)
            .bdrTeam.Background = New LinearGradientBrush(GetTeamColor(glData.Team, 2), Colors.Transparent, startPoint, endPoint)
            ' An empty logo name hides the image. A load failure is caught and reported with the
            ' full path, and the rest of the header is still drawn.
            If sFileName <> "" Then
                Try
                    ' Logos come from the user folder under glUserPath, while the icons below come
                    ' from glPath.
                    Dim bi As New System.Windows.Media.Imaging.BitmapImage(New System.Uri(glUserPath & "pictures\logos\" & sFileName))
                    .imgTeamLogo.Source = bi
                    .imgTeamLogo.Margin = New Thickness(2, 2, 10, 2)
                    .imgTeamLogo.Opacity = 1
                    .imgTeamLogo.Visibility = Windows.Visibility.Visible
                Catch
                    MsgBox("Picture file error: " & glUserPath & "pictures\logos\" & sFileName)
                End Try
            Else
                .imgTeamLogo.Visibility = Windows.Visibility.Hidden
            End If

            ' The web icon is reloaded on every redraw; its size is capped at the strip height so
            ' it scales with the window.
            Dim bit As New System.Windows.Media.Imaging.BitmapImage(New System.Uri(glPath & "pictures\icons\web.png"))
            .imgTeamHTML.Source = bit
            .imgTeamHTML.Margin = New Thickness(2, 2, 10, 2)
            .imgTeamHTML.MaxHeight = .bdrTeam.Height
            .imgTeamHTML.Opacity = 1
            .imgTeamHTML.Visibility = Windows.Visibility.Visible
            ' The print icon is prepared the same way, and a click on it reaches Team_Print.
            bit = New System.Windows.Media.Imaging.BitmapImage(New System.Uri(glPath & "pictures\icons\print.png"))
            .imgTeamPrint.Source = bit
            .imgTeamPrint.Margin = New Thickness(2, 2, 10, 2)
            .imgTeamPrint.Opacity = 1
            .imgTeamPrint.Visibility = Windows.Visibility.Visible
            .imgTeamPrint.MaxHeight = .bdrTeam.Height
            ' The header is redrawn on every team screen, so the handlers are removed first and
            ' one click runs each once.
            RemoveHandler .imgTeamHTML.MouseDown, AddressOf HTML_Team.Team_HTML
            RemoveHandler .imgTeamPrint.MouseDown, AddressOf Team_Print
            AddHandler .imgTeamHTML.MouseDown, AddressOf HTML_Team.Team_HTML
            AddHandler .imgTeamPrint.MouseDown, AddressOf Team_Print

            ' Shows the team name followed by the full conference and division name. lblTeamDiv is
            ' blanked just after, so it holds nothing on these screens.
            .lblTeamName.Content = fGetNameT(glData.Team) & ", " & getFullConfName(T.Conf, T.Div)
            .lblTeamName.FontSize = GetFontSize(20)
            .lblTeamName.Foreground = New SolidColorBrush(GetTeamColor(glData.Team))
            .lblTeamDiv.Content = ""
            .lblTeamDiv.FontSize = GetFontSize(14)

            ' fGetMargin gives the top and bottom spacing of the tab row, so it scales the same
            ' way as the rest of the screen.
            .stk_teamMenu.Margin = New Thickness(0, fGetMargin(5), 0, fGetMargin(5))
            ' The exit panel is emptied first, so repeated header redraws never stack more than
            ' one Close button.
            .stk_TeamExit.Children.Clear()
            ' The Close button appears only when glData.TeamFrom is nonzero. That is the same
            ' value TeamClose_Click passes to ShowMainMenu to return to the screen the user came
            ' from.
            If glData.TeamFrom > 0 Then .stk_TeamExit.Children.Add(AddButton(" Close ", "", 51))

        End With


    End Sub

    ''' <summary>
    ''' Marks the click as handled so it does not bubble to parent elements. It sets NoClick, then
    ''' returns to the menu stored in TeamFrom.
    ''' </summary>
    Public Sub TeamClose_Click(sender As Object, e As RoutedEventArgs)
        e.Handled = True
        glData.NoClick = True
        ShowMainMenu(glData.TeamFrom)
    End Sub

    ''' <summary>
    ''' Handler for the print icon. It stops the mouse event from bubbling, then calls
    ''' QueryPrintScorecard with fixed arguments.
    ''' </summary>
    Public Sub Team_Print(sender As Object, e As MouseButtonEventArgs)
        e.Handled = True
        QueryPrintScorecard(False, True)
    End Sub

    ''' <summary>
    ''' Counterpart of TeamClose_Click for the player screens; it returns to the menu stored in
    ''' glData.PlayerFrom.
    ''' </summary>
    Public Sub PlayerClose_Click(sender As Object, e As RoutedEventArgs)
        e.Handled = True
        glData.NoClick = True
        ShowMainMenu(glData.PlayerFrom)
    End Sub

    ''' <summary>
    ''' Runs the page builder chosen by glData.TeamMenu and sets the help chapter. It then recolours
    ''' the nine tabs and switches the shared panels on or off. A TeamMenu value with no Case (6, 10
    ''' or above) builds nothing, but the tab colours and visibility rules below still apply.
    ''' </summary>
    Public Sub ShowTeamMenu(Optional ByVal ReShow As Boolean = False)
        Dim iCnt As Int32
        Dim iWidth As Int32
        Dim sHeadline As String
        Dim SelBC As SolidColorBrush
        Dim SelFC As SolidColorBrush
        Dim SelBB As SolidColorBrush
        Dim SelFB As SolidColorBrush

        ' The wait cursor stays over the whole window while the page is built. It is reset to
        ' Nothing at the end of this method.
        Mouse.OverrideCursor = Cursors.Wait

        Select Case glData.TeamMenu
            Case 1
                ShowTeamSummary(ReShow)
                glData.HelpChapter = 1
            Case 2
                ShowTeamSchedule()
                glData.HelpChapter = 2
            Case 3
                ShowMainStats(ReShow)
                glData.HelpChapter = 3
            Case 4
                ' AvShowing 0 means the availability page has not been set up yet. The first visit
                ' sets both view options to 1, and later visits keep whatever the user last chose.
                If glData.AvShowing = 0 Then
                    glData.AvShowing = 1
                    glData.AvPitching = 1
                End If
                ShowTeamAvailability()
                glData.HelpChapter = 4
            Case 5
                ShowTeamRoster(1)
                glData.HelpChapter = 5
            Case 7
                ' Page 7 pairs with help chapter 6, and pages 8 and 9 with chapters 7 and 8, so
                ' tab numbers and help chapters differ after page 5.
                ShowTeamUsage()
                glData.HelpChapter = 6
            Case 8
                ShowTeamLineup()
                glData.HelpChapter = 7
            Case 9
                ShowTeamProfile(1)
                glData.HelpChapter = 8


        End Select

        ' Two colours make up the tab scheme. Unselected tabs get a primary background with
        ' secondary text. The selected tab swaps them to a secondary background with primary text,
        ' and every border uses the secondary colour.
        SelBC = New SolidColorBrush(GetTeamColor(glData.Team))
        SelFC = New SolidColorBrush(GetTeamColor(glData.Team, 2))
        SelFB = New SolidColorBrush(GetTeamColor(glData.Team, 2))
        SelBB = New SolidColorBrush(GetTeamColor(glData.Team))
        With glSeasonW
            ' Tabs are found by name, "lblmenuteam1" to "lblmenuteam9" and "bdrmenuteam1" to
            ' "bdrmenuteam9". FindName returns Object, so the properties are set by late binding,
            ' which VB resolves case-insensitively; that is why the lower-case member names work.
            For iCnt = 1 To 9
                ' Format with an empty pattern turns the counter into the digit that ends each tab
                ' name.
                .FindName("lblmenuteam" & Format(iCnt, "")).fontsize = GetFontSize(10)
                .FindName("bdrmenuteam" & Format(iCnt, "")).borderbrush = SelFC
                If iCnt <> glData.TeamMenu Then
                    .FindName("bdrmenuteam" & Format(iCnt, "")).background = SelBB
                    .FindName("lblmenuteam" & Format(iCnt, "")).foreground = SelFB
                Else
                    .FindName("bdrmenuteam" & Format(iCnt, "")).background = SelFC
                    .FindName("lblmenuteam" & Format(iCnt, "")).foreground = SelBC
                End If
            Next
            ' Panels that belong to one page are collapsed when another page is shown: the usage
            ' panel unless on page 7, and the stats grid, footer and header unless on page 3.
            If glData.TeamMenu <> 7 Then .dp_Team_Usage.Visibility = Windows.Visibility.Collapsed
            If glData.TeamMenu <> 3 Then .dg_Stats_t.Visibility = Windows.Visibility.Collapsed
            If glData.TeamMenu <> 3 Then .dg_StatsFooter_t.Visibility = Windows.Visibility.Collapsed
            If glData.TeamMenu <> 3 Then .stk_stats_header_t.Visibility = Windows.Visibility.Collapsed

            ' Decides between the summary scroll area and the availability panel. Pages 7, 10 and
            ' 3 hide both, page 4 shows only availability, and every other page leaves the summary
            ' area visible.
            If glData.TeamMenu = 7 Then
                .sv_teamsummary.Visibility = Windows.Visibility.Collapsed
                .dp_teamavailability.Visibility = Windows.Visibility.Collapsed
                .dp_Team_Usage.Visibility = Windows.Visibility.Visible
            Else
                If glData.TeamMenu = 10 Then
                    .sv_teamsummary.Visibility = Windows.Visibility.Collapsed
                    .dp_teamavailability.Visibility = Windows.Visibility.Collapsed
                    .dp_Team_Usage.Visibility = Windows.Visibility.Collapsed
                Else
                    If glData.TeamMenu = 3 Then
                        .sv_teamsummary.Visibility = Windows.Visibility.Collapsed
                        .dp_teamavailability.Visibility = Windows.Visibility.Collapsed
                        .dp_Team_Usage.Visibility = Windows.Visibility.Collapsed
                    Else
                        If glData.TeamMenu = 4 Then
                            .sv_teamsummary.Visibility = Windows.Visibility.Collapsed
                            .dp_teamavailability.Visibility = Windows.Visibility.Visible
                        Else
                            .sv_teamsummary.Visibility = Windows.Visibility.Visible
                            .dp_teamavailability.Visibility = Windows.Visibility.Collapsed
                        End If
                    End If
                End If
            End If


            ' The lineup panel serves pages 5, 8 and 9. This test must follow the chain above
            ' because it collapses the summary area that the chain may have just shown. For
            ' example, page 5 first gets the summary area visible, then this hides it and shows
            ' the lineups.
            If glData.TeamMenu = 8 Or glData.TeamMenu = 9 Or glData.TeamMenu = 5 Then
                .dp_teamlineups.Visibility = Windows.Visibility.Visible
                .sv_teamsummary.Visibility = Windows.Visibility.Collapsed
            Else
                .dp_teamlineups.Visibility = Windows.Visibility.Collapsed

            End If
            ' The menu panel's background is dimmed to 10% opacity on every redraw.
            .dp_menu4.Background.Opacity = 0.1

        End With
        Mouse.OverrideCursor = Nothing
    End Sub

    ''' <summary>
    ''' Rebuilds the summary page inside dp_TeamStuff from scratch. It uses one centred grid with
    ''' three star-sized columns in the ratio 42:32:26. Column 0 holds the last game, season stats
    ''' and leaders. Column 1 holds record, manager and standings or series. Column 2 holds the next
    ''' game and the next opponent.
    ''' </summary>
    Public Sub ShowTeamSummary(Optional ByVal ReShow As Boolean = False)
        Dim g As Grid
        Dim R As RowDefinition
        Dim T As TextBlock
        Dim C As ColumnDefinition
        Dim bdr As Border
        Dim sFileName As String
        Dim bk As Canvas
        Dim iWidth As Int32
        Dim sp As StackPanel

        With glSeasonW.dp_TeamStuff
            ' Old content is removed first, so each call (including the rebuild from the show-edit
            ' checkbox) leaves one copy of the page.
            .Children.Clear()

            g = New Grid
            ' The page takes 3/3.2 of the window width. A window 1600 wide gives 1500, and the
            ' columns get 630, 480 and 390 through the factors used below.
            g.Width = glSeasonW.ActualWidth / 3.2 * 3
            iWidth = g.Width
            ' iWidth is the width used to size the three stacks. It drops to MaxWidth only when
            ' one is set, since the default MaxWidth is unbounded.
            If g.Width > g.MaxWidth Then iWidth = g.MaxWidth

            g.Margin = New Thickness(5)
            g.ColumnDefinitions.Add(New ColumnDefinition)
            g.ColumnDefinitions.Add(New ColumnDefinition)
            g.ColumnDefinitions.Add(New ColumnDefinition)
            g.ColumnDefinitions(0).Width = New GridLength(42, GridUnitType.Star)
            g.ColumnDefinitions(1).Width = New GridLength(32, GridUnitType.Star)
            g.ColumnDefinitions(2).Width = New GridLength(26, GridUnitType.Star)
            g.HorizontalAlignment = HorizontalAlignment.Center


            'New row for the last game box
            sp = New StackPanel
            ' The stack's width factor matches the 42-star column, so its content fills that
            ' column.
            sp.Width = iWidth * 0.42
            sp.Margin = New Thickness(5)
            DockPanel.SetDock(sp, Dock.Top)

            sp.HorizontalAlignment = HorizontalAlignment.Center
            ' This stack gets no Grid.SetColumn, so it stays in column 0. Its panels appear top to
            ' bottom in the order they are added.
            sp.Children.Add(ShowTeamSummary_LastGame)

            'New row for the team stats
            sp.Children.Add(ShowTeamSummary_TeamStats(glData.Team))
            sp.Children.Add(ShowTeamSummary_BatStats(glData.Team))
            sp.Children.Add(ShowTeamSummary_PitchStats(glData.Team))
            g.Children.Add(sp)

            sp = New StackPanel
            'New row for the next game box
            sp.Margin = New Thickness(5)
            DockPanel.SetDock(sp, Dock.Top)
            sp.HorizontalAlignment = HorizontalAlignment.Center
            sp.Width = iWidth * 0.26
            Grid.SetColumn(sp, 2)
            ' ShowTeamSummary_NextGame must run before mNG is tested below, because that call is
            ' what sets mNG for this redraw.
            sp.Children.Add(ShowTeamSummary_NextGame())
            ' The opponent is whichever side of the next game is not the current team. For
            ' example, with Team(0)=4 and Team(1)=12: if the current team is 12, ot stays 4; if it
            ' is 4, ot is replaced by 12.
            If mNG > 0 Then
                Dim ot As Int32
                ot = glScheduleDB(mNG).Team(0)
                If ot = glData.Team Then ot = glScheduleDB(mNG).Team(1)

                sp.Children.Add(ShowTeamSummary_NextOpponent(ot))
            End If

            g.Children.Add(sp)


            sp = New StackPanel
            sp.Margin = New Thickness(5)
            sp.HorizontalAlignment = HorizontalAlignment.Center
            DockPanel.SetDock(sp, Dock.Top)
            sp.Width = iWidth * 0.32
            Grid.SetColumn(sp, 1)
            sp.Children.Add(ShowTeamSummary_Summary)
            ' In an exhibition or during the playoffs the middle column shows the series panel;
            ' otherwise it shows the division standings.
            If glSeasonOptions.Exhibition = True Or glMiscDB.Playoff = True Then
                sp.Children.Add(ShowTeamSummary_Playoff)
            Else
                sp.Children.Add(ShowTeamSummary_Division)
            End If
            g.Children.Add(sp)

            .Children.Add(g)

        End With

    End Sub

    ''' <summary>
    ''' Builds the next-opponent card for iTeam in five rows. They are a heading band, an identity
    ''' block (name, conference, division, record, last ten, streak, logo), four team batting stats
    ''' with league rank, four team pitching stats with rank, and three batting leaders. The band
    ''' uses the opponent's secondary colour, while heading text stays in the current team's primary
    ''' colour.
    ''' </summary>
    Public Function ShowTeamSummary_NextOpponent(ByVal iTeam As Int32) As Grid
        Dim g As Grid
        Dim G1 As Grid
        Dim A As Decimal
        Dim R As RowDefinition
        Dim T As TextBlock
        Dim C As ColumnDefinition
        Dim bdr As Border
        Dim sFileName As String
        Dim Y As Int32
        Dim p As Int32
        Dim r1 As Int32
        Dim S As String
        Dim K As Int32
        Dim WL(,) As Int32
        Dim Y1 As Int32
        Dim WCW As Int32
        Dim WGB As Decimal
        Dim Cl As String
        Dim iG As Int32
        Dim sCnt As String
        Dim TB As TextBox
        Dim GC As ColumnDefinition

        'This line needed or the season won't display
        g = New Grid
        g.Background = New SolidColorBrush(Colors.White)
        g.Background.Opacity = 0.5
        g.Margin = New Thickness(0, 10, 0, 0)
        g.RowDefinitions.Add(New RowDefinition)
        g.RowDefinitions.Add(New RowDefinition)
        g.RowDefinitions.Add(New RowDefinition)
        g.RowDefinitions.Add(New RowDefinition)
        g.RowDefinitions.Add(New RowDefinition)
        g.HorizontalAlignment = HorizontalAlignment.Stretch

        bdr = New Border
        bdr.Background = New SolidColorBrush(GetTeamColor(iTeam, 2))

        Dim W As c_TeamsDB
        W = glTeamsDB(iTeam)

        Dim G2 As Grid
        G2 = New Grid

        G2.ColumnDefinitions.Add(New ColumnDefinition)
        sCnt = "Next Opponent"

        ' The heading text takes the current team's colour while its band behind takes the
        ' opponent's, so the card is set apart from the current team's own panels.
        AddGridTB(G2, sCnt, New SolidColorBrush(GetTeamColor(glData.Team)), 0, 0, "LBD", mFont + 2)
        bdr.Child = G2

        g.Children.Add(bdr)


        G1 = New Grid
        G1.HorizontalAlignment = HorizontalAlignment.Stretch
        G1.Margin = New Thickness(5)
        Grid.SetRow(G1, 1)
        G1.RowDefinitions.Add(New RowDefinition)
        G1.RowDefinitions.Add(New RowDefinition)
        G1.RowDefinitions.Add(New RowDefinition)
        G1.ColumnDefinitions.Add(New ColumnDefinition)
        G1.ColumnDefinitions.Add(New ColumnDefinition)
        G1.ColumnDefinitions.Add(New ColumnDefinition)

        sCnt = fGetNameT(iTeam)
        AddGridTB(G1, sCnt, Brushes.Black, 0, 0, "LBD", mFont + 2)

        sCnt = Trim(glConfDB(W.Conf).Name)
        AddGridTB(G1, sCnt, Brushes.Black, 1, 0, "LD", mFont)
        ' The division line appears only when the division's short name differs from the
        ' conference's. Identical short names leave row 2 of the block empty.
        If Trim(glConfDB(W.Conf).sName) <> Trim(glDivDB(W.Div).sName) Then
            sCnt = Trim(glDivDB(W.Div).Name)
            AddGridTB(G1, sCnt, Brushes.Black, 2, 0, "LD", mFont)
        End If

        ' The record reads as "wins - losses"; ties are not shown on this card.
        sCnt = Format(glStandingsDB(iTeam).W, "") & " - " & Format(glStandingsDB(iTeam).L, "")
        AddGridTB(G1, sCnt, Brushes.Black, 0, 1, "BC", mFont + 2)
        sCnt = Format(glStandingsDB(iTeam).W, "") & " - " & Format(glStandingsDB(iTeam).L, "")
        AddGridTB(G1, sCnt, Brushes.Black, 0, 1, "BC", mFont + 2)

        Dim Ww As Int32
        Dim Ll As Int32
        Dim St As String
        Ww = 0
        Ll = 0
        ' The last-ten string is read one character at a time: "1" counts a win, "0" a loss, and
        ' any other character is skipped. For example, "1101001110" gives 6-4. Mid returns an
        ' empty string past the end, so a shorter string counts only what it holds. This loop uses
        ' the module counter Str.
        For Str = 1 To 10
            If Mid(glStandingsDB(iTeam).L10, Str, 1) = "1" Then Ww = Ww + 1
            If Mid(glStandingsDB(iTeam).L10, Str, 1) = "0" Then Ll = Ll + 1
        Next
        sCnt = Format(Ww, "") & "-" & Format(Ll, "")
        AddGridTB(G1, "L10: " & sCnt, Brushes.Black, 1, 1, "IC", mFont)
        sCnt = ""
        ' A positive streak shows as "W n" and a negative one as "L n" with the sign removed, so
        ' -3 gives "L 3". Zero leaves the cell blank.
        If glStandingsDB(iTeam).Streak > 0 Then sCnt = "W " & Format(glStandingsDB(iTeam).Streak, "")
        If glStandingsDB(iTeam).Streak < 0 Then sCnt = "L " & Format((glStandingsDB(iTeam).Streak) * -1, "")
        AddGridTB(G1, sCnt, Brushes.Black, 2, 1, "IC", mFont)

        ' The logo appears only when fGetTeamLogo returns a file name. Its height is a fourteenth
        ' of the window height, so it scales with the window.
        sFileName = fGetTeamLogo(iTeam)
        If sFileName <> "" Then
            Dim Lo As String
            Lo = ""
            AddGridImage(glUserPath & "pictures\logos\" & sFileName, G1, 0, 2, 3, 1, False, glSeasonW.ActualHeight / 14, Lo)
        End If

        g.Children.Add(G1)

        G1 = New Grid
        Grid.SetRow(G1, 2)
        g.Children.Add(G1)
        ' Each of the four cells stacks a coloured label band, the value in row 1 and the rank in
        ' row 2. A column definition is added on each pass, so the outer grid ends with exactly
        ' four equal columns.
        For Str = 0 To 3
            Dim G4 As Grid

            G4 = New Grid
            G4.RowDefinitions.Add(New RowDefinition)
            G4.RowDefinitions.Add(New RowDefinition)
            G4.RowDefinitions.Add(New RowDefinition)

            Grid.SetColumn(G4, Str)
            G1.ColumnDefinitions.Add(New ColumnDefinition)
            G1.Children.Add(G4)
            bdr = New Border
            bdr.Margin = New Thickness(2)
            bdr.Background = New SolidColorBrush(GetTeamColor(iTeam, 2))

            G2 = New Grid
            Y = 0
            ' Each label is paired with a column index into the team batting stats, passed to
            ' FindTeamStatPos with iWhich 1: runs 5, average 15, OBP 16, slugging 17.
            Select Case Str
                Case 0
                    sCnt = "Runs"
                    Y = 5
                Case 1
                    sCnt = "Bat Avg"
                    Y = 15
                Case 2
                    sCnt = "OBP"
                    Y = 16
                Case 3
                    sCnt = "SLG"
                    Y = 17
            End Select
            AddGridTB(G2, sCnt, New SolidColorBrush(GetTeamColor(glData.Team)), 0, 0, "CB", mFont)
            bdr.Child = G2
            Grid.SetColumnSpan(bdr, 2)
            G4.Children.Add(bdr)


            S = ""
            Cl = 0
            ' FindTeamStatPos appends the rank text to S, so S must be emptied first. Cl comes
            ' back as the formatted value.
            FindTeamStatPos(iTeam, Y, 1, S, Cl)
            AddGridTB(G4, S, Brushes.Black, 2, 0, "C", mFont)
            AddGridTB(G4, Cl, Brushes.Black, 1, 0, "CB", mFont + 2)
        Next

        G1 = New Grid
        Grid.SetRow(G1, 3)
        g.Children.Add(G1)
        For Str = 0 To 3
            Dim G4 As Grid

            G4 = New Grid
            G4.RowDefinitions.Add(New RowDefinition)
            G4.RowDefinitions.Add(New RowDefinition)
            G4.RowDefinitions.Add(New RowDefinition)

            Grid.SetColumn(G4, Str)
            G1.ColumnDefinitions.Add(New ColumnDefinition)
            G1.Children.Add(G4)
            bdr = New Border
            bdr.Margin = New Thickness(2)
            bdr.Background = New SolidColorBrush(GetTeamColor(iTeam, 2))

            G2 = New Grid
            Y = 0
            ' The pitching row works the same way but passes iWhich 2. FindTeamStatPos ranks ERA
            ' 22, WHIP 23 and BAA 35 with lower as better, and quality starts 32 with higher as
            ' better.
            Select Case Str
                Case 0
                    sCnt = "ERA"
                    Y = 22
                Case 1
                    sCnt = "Qual Starts"
                    Y = 32
                Case 2
                    sCnt = "WHIP"
                    Y = 23
                Case 3
                    sCnt = "BAA"
                    Y = 35
            End Select
            AddGridTB(G2, sCnt, New SolidColorBrush(GetTeamColor(glData.Team)), 0, 0, "CB", mFont)
            bdr.Child = G2
            Grid.SetColumnSpan(bdr, 2)
            G4.Children.Add(bdr)


            S = ""
            Cl = 0
            FindTeamStatPos(iTeam, Y, 2, S, Cl)
            AddGridTB(G4, S, Brushes.Black, 2, 0, "C", mFont)
            AddGridTB(G4, Cl, Brushes.Black, 1, 0, "CB", mFont + 2)
        Next


        G1 = New Grid
        G1.HorizontalAlignment = HorizontalAlignment.Stretch
        G1.Margin = New Thickness(5)
        Grid.SetRow(G1, 4)
        ' Leader cells have five rows: label band, value, photo, first name and last name. When
        ' FindTeamStatLeader finds no qualifying player (iG stays 0), a dash and the shared
        ' placeholder picture are shown instead.
        For Str = 0 To 2
            Dim G4 As Grid
            G1.ColumnDefinitions.Add(New ColumnDefinition)
            G4 = New Grid
            G4.RowDefinitions.Add(New RowDefinition)
            G4.RowDefinitions.Add(New RowDefinition)
            G4.RowDefinitions.Add(New RowDefinition)
            G4.RowDefinitions.Add(New RowDefinition)
            G4.RowDefinitions.Add(New RowDefinition)
            Grid.SetColumn(G4, Str)
            G1.Children.Add(G4)
            bdr = New Border
            bdr.Margin = New Thickness(2)
            bdr.Background = New SolidColorBrush(GetTeamColor(iTeam, 2))
            G2 = New Grid
            Y = 0
            ' Leaders are found among the opponent's batters: average 15, home runs 9 and stolen
            ' bases 11, all with iWhich 1.
            Select Case Str
                Case 0
                    sCnt = "Batting Avg"
                    Y = 15
                Case 1
                    sCnt = "Home Runs"
                    Y = 9
                Case 2
                    sCnt = "SB"
                    Y = 11
            End Select

            AddGridTB(G2, sCnt, New SolidColorBrush(GetTeamColor(glData.Team)), 0, 0, "CB", mFont)
            bdr.Child = G2
            Grid.SetColumnSpan(bdr, 2)
            G4.Children.Add(bdr)

            iG = 0
            sCnt = ""
            ' iG is reset to 0 before the call because FindTeamStatLeader leaves ID untouched when
            ' nobody beats its starting value.
            FindTeamStatLeader(iTeam, Y, 1, iG, sCnt)
            If iG > 0 Then
                AddGridTB(G4, sCnt, Brushes.Black, 1, 0, "CB", mFont + 2)
                Dim Lo As String
                ' fGetPPic looks the photo up by player and team; an empty result leaves the photo
                ' row empty.
                Lo = fGetPPic(iG, iTeam)
                If Lo <> "" Then
                    AddGridImage(Lo, G4, 2, 0, 1, 1, False, glSeasonW.ActualHeight / 14)
                End If

                ' glUIDDB is indexed by the player id that the stats row reported.
                AddGridTB(G4, Trim(glUIDDB(iG).cName), Brushes.Black, 3, 1, "C", mFont)
                AddGridTB(G4, Trim(glUIDDB(iG).sName), Brushes.Black, 4, 1, "CB", mFont + 2)
            Else
                AddGridTB(G4, "-", Brushes.Black, 1, 0, "CB", mFont + 2)
                AddGridImage(glPath & "pictures\player_trans.png", G4, 2, 0, 1, 1, False, glSeasonW.ActualHeight / 14, "")
            End If

        Next
        g.Children.Add(G1)

        W = Nothing

        Return g
    End Function

    ''' <summary>
    ''' Builds the "Season" card for iTeam: a title row, then four batting team stats and four
    ''' pitching team stats, each with value and league rank. It follows the same steps as rows 2
    ''' and 3 of the next-opponent card.
    ''' </summary>
    Public Function ShowTeamSummary_TeamStats(ByVal iTeam As Int32) As Grid
        Dim g As Grid
        Dim G1 As Grid
        Dim A As Decimal
        Dim R As RowDefinition
        Dim T As TextBlock
        Dim C As ColumnDefinition
        Dim bdr As Border
        Dim sFileName As String
        Dim Y As Int32
        Dim p As Int32
        Dim r1 As Int32
        Dim S As String
        Dim K As Int32
        Dim WL(,) As Int32
        Dim Y1 As Int32
        Dim WCW As Int32
        Dim WGB As Decimal
        Dim Cl As String
        Dim iG As Int32
        Dim sCnt As String
        Dim TB As TextBox
        Dim GC As ColumnDefinition

        'This line needed or the season won't display
        g = New Grid
        g.Background = New SolidColorBrush(Colors.White)
        g.Background.Opacity = 0.5
        g.Margin = New Thickness(0, 10, 0, 0)
        g.RowDefinitions.Add(New RowDefinition)
        g.RowDefinitions.Add(New RowDefinition)
        g.RowDefinitions.Add(New RowDefinition)
        g.HorizontalAlignment = HorizontalAlignment.Stretch

        bdr = New Border
        bdr.Background = Brushes.Transparent


        Dim W As c_TeamsDB
        W = glTeamsDB(iTeam)
        Dim G2 As Grid
        G2 = New Grid

        G2.ColumnDefinitions.Add(New ColumnDefinition)
        ' glYear is text, so the title reads as the stored season label followed by "Season".
        sCnt = glYear & " Season"

        AddGridTB(G2, sCnt, Brushes.Black, 0, 0, "LBD", mFont + 2)
        bdr.Child = G2
        g.Children.Add(bdr)


        G1 = New Grid
        G1.HorizontalAlignment = HorizontalAlignment.Stretch
        G1.Margin = New Thickness(5)
        Grid.SetRow(G1, 1)
        G1.ColumnDefinitions.Add(New ColumnDefinition)
        G1.ColumnDefinitions.Add(New ColumnDefinition)
        G1.ColumnDefinitions.Add(New ColumnDefinition)
        G1.ColumnDefinitions.Add(New ColumnDefinition)
        ' One cell per pass. The four column definitions were added before the loop, so each
        ' cell's Grid.SetColumn has a column to land in.
        For Str = 0 To 3
            Dim G4 As Grid

            G4 = New Grid
            G4.RowDefinitions.Add(New RowDefinition)
            G4.RowDefinitions.Add(New RowDefinition)
            G4.RowDefinitions.Add(New RowDefinition)
            G4.ColumnDefinitions.Add(New ColumnDefinition)

            Grid.SetColumn(G4, Str)
            G1.Children.Add(G4)
            bdr = New Border
            bdr.Margin = New Thickness(2)
            bdr.Background = New SolidColorBrush(GetTeamColor(iTeam, 2))

            G2 = New Grid
            Y = 0
            Select Case Str
                Case 0
                    sCnt = "Runs"
                    Y = 5
                Case 1
                    sCnt = "Bat Avg"
                    Y = 15
                Case 2
                    sCnt = "OBP"
                    Y = 16
                Case 3
                    sCnt = "SLG"
                    Y = 17
            End Select
            AddGridTB(G2, sCnt, New SolidColorBrush(GetTeamColor(glData.Team)), 0, 0, "CB", mFont)
            bdr.Child = G2
            Grid.SetColumnSpan(bdr, 2)
            G4.Children.Add(bdr)


            S = ""
            Cl = 0
            ' iWhich 1 ranks against every team's batting totals with higher as better; S must
            ' start empty because the rank is appended.
            FindTeamStatPos(iTeam, Y, 1, S, Cl)
            AddGridTB(G4, S, Brushes.Black, 2, 0, "C", mFont)
            AddGridTB(G4, Cl, Brushes.Black, 1, 0, "CB", mFont + 2)
        Next
        g.Children.Add(G1)

        G1 = New Grid
        G1.HorizontalAlignment = HorizontalAlignment.Stretch
        G1.Margin = New Thickness(5)
        Grid.SetRow(G1, 2)
        G1.ColumnDefinitions.Add(New ColumnDefinition)
        G1.ColumnDefinitions.Add(New ColumnDefinition)
        G1.ColumnDefinitions.Add(New ColumnDefinition)
        G1.ColumnDefinitions.Add(New ColumnDefinition)
        ' Pitching row: same cell layout, iWhich 2, and the stat codes that FindTeamStatPos
        ' formats and ranks.
        For Str = 0 To 3
            Dim G4 As Grid

            G4 = New Grid
            G4.RowDefinitions.Add(New RowDefinition)
            G4.RowDefinitions.Add(New RowDefinition)
            G4.RowDefinitions.Add(New RowDefinition)
            G4.ColumnDefinitions.Add(New ColumnDefinition)
            Grid.SetColumn(G4, Str)
            G1.Children.Add(G4)
            bdr = New Border
            bdr.Margin = New Thickness(2)
            bdr.Background = New SolidColorBrush(GetTeamColor(iTeam, 2))
            G2 = New Grid
            Y = 0
            Select Case Str
                Case 0
                    sCnt = "ERA"
                    Y = 22
                Case 1
                    sCnt = "Qual Starts"
                    Y = 32
                Case 2
                    sCnt = "WHIP"
                    Y = 23
                Case 3
                    sCnt = "BAA"
                    Y = 35
            End Select
            AddGridTB(G2, sCnt, New SolidColorBrush(GetTeamColor(glData.Team)), 0, 0, "CB", mFont)
            bdr.Child = G2
            Grid.SetColumnSpan(bdr, 2)
            G4.Children.Add(bdr)


            S = ""
            Cl = 0
            ' For ERA, WHIP and BAA, a team with a lower value than this one pushes this team's
            ' rank down.
            FindTeamStatPos(iTeam, Y, 2, S, Cl)
            AddGridTB(G4, S, Brushes.Black, 2, 0, "C", mFont)
            AddGridTB(G4, Cl, Brushes.Black, 1, 0, "CB", mFont + 2)
        Next


        g.Children.Add(G1)
        W = Nothing
        Return g
    End Function


    ''' <summary>
    ''' Builds the team's "Batting Leaders" card with five columns: average, home runs, RBI, OBP and
    ''' stolen bases. Each column shows the best qualifying player's value, photo and name; the
    ''' names link to that player's screen.
    ''' </summary>
    Public Function ShowTeamSummary_BatStats(ByVal iTeam As Int32) As Grid
        Dim g As Grid
        Dim G1 As Grid
        Dim A As Decimal
        Dim R As RowDefinition
        Dim T As TextBlock
        Dim C As ColumnDefinition
        Dim bdr As Border
        Dim sFileName As String
        Dim Y As Int32
        Dim p As Int32
        Dim r1 As Int32
        Dim S As String
        Dim K As Int32
        Dim WL(,) As Int32
        Dim Y1 As Int32
        Dim WCW As Int32
        Dim WGB As Decimal
        Dim Cl As String
        Dim iG As Int32
        Dim sCnt As String
        Dim TB As TextBox
        Dim GC As ColumnDefinition

        g = New Grid
        g.Background = New SolidColorBrush(Colors.White)
        g.Background.Opacity = 0.5
        g.Margin = New Thickness(0, 10, 0, 0)
        g.RowDefinitions.Add(New RowDefinition)
        g.RowDefinitions.Add(New RowDefinition)
        g.RowDefinitions.Add(New RowDefinition)
        g.HorizontalAlignment = HorizontalAlignment.Stretch

        bdr = New Border
        bdr.Background = Brushes.Transparent


        Dim W As c_TeamsDB
        W = glTeamsDB(iTeam)
        Dim G2 As Grid
        G2 = New Grid

        G2.ColumnDefinitions.Add(New ColumnDefinition)
        sCnt = "Batting Leaders"

        AddGridTB(G2, sCnt, Brushes.Black, 0, 0, "LBD", mFont + 2)
        bdr.Child = G2
        g.Children.Add(bdr)

        G1 = New Grid
        G1.HorizontalAlignment = HorizontalAlignment.Stretch
        G1.Margin = New Thickness(5)
        Grid.SetRow(G1, 1)
        ' Column definitions are added inside the loop, so the card always has as many columns as
        ' stats shown.
        For Str = 0 To 4
            Dim G4 As Grid

            G1.ColumnDefinitions.Add(New ColumnDefinition)
            G4 = New Grid
            G4.RowDefinitions.Add(New RowDefinition)
            G4.RowDefinitions.Add(New RowDefinition)
            G4.RowDefinitions.Add(New RowDefinition)
            G4.RowDefinitions.Add(New RowDefinition)
            G4.RowDefinitions.Add(New RowDefinition)
            Grid.SetColumn(G4, Str)
            G1.Children.Add(G4)
            bdr = New Border
            bdr.Margin = New Thickness(2)
            bdr.Background = New SolidColorBrush(GetTeamColor(iTeam, 2))

            G2 = New Grid
            Y = 0
            ' Stat codes index the per-player batting table. Codes 15 and 16 are rate stats, which
            ' DoesHeQualify limits to players with enough volume.
            Select Case Str
                Case 0
                    sCnt = "Batting Avg"
                    Y = 15
                Case 1
                    sCnt = "Home Runs"
                    Y = 9
                Case 2
                    sCnt = "RBI"
                    Y = 10
                Case 3
                    sCnt = "OBP"
                    Y = 16
                Case 4
                    sCnt = "SB"
                    Y = 11
            End Select

            AddGridTB(G2, sCnt, New SolidColorBrush(GetTeamColor(glData.Team)), 0, 0, "CB", mFont)
            bdr.Child = G2
            Grid.SetColumnSpan(bdr, 2)
            G4.Children.Add(bdr)


            iG = 0
            sCnt = ""
            ' iWhich 1 scans the player batting table. ID and the formatted value come back by
            ' reference.
            FindTeamStatLeader(iTeam, Y, 1, iG, sCnt)
            If iG > 0 Then
                AddGridTB(G4, sCnt, Brushes.Black, 1, 0, "CB", mFont + 2)
                Dim Lo As String
                Lo = fGetPPic(iG, iTeam)
                If Lo <> "" Then
                    AddGridImage(Lo, G4, 2, 0, 1, 1, False, glSeasonW.ActualHeight / 14, "")
                End If

                ' "Z" makes the name open the player screen when glData.AP is False. The tag is
                ' "4:" plus the id padded to four digits, so player 57 gets "4:0057" and
                ' PlayerNewClick reads origin 4 and player 57. Right keeps only the last four
                ' digits, so ids must be below 10000 to survive this round trip.
                AddGridTB(G4, Trim(glUIDDB(iG).cName), Brushes.Black, 3, 1, "CZ", mFont, 1, 1, "4:" + Right("0000" + Format(iG, ""), 4))
                AddGridTB(G4, Trim(glUIDDB(iG).sName), Brushes.Black, 4, 1, "CBZ", mFont + 2, 1, 1, "4:" + Right("0000" + Format(iG, ""), 4))
            Else
                AddGridTB(G4, "-", Brushes.Black, 1, 0, "CB", mFont + 2)
                AddGridImage(glPath & "pictures\player_trans.png", G4, 2, 0, 1, 1, False, glSeasonW.ActualHeight / 14, "")
            End If

        Next
        g.Children.Add(G1)


        W = Nothing
        Return g
    End Function

    ''' <summary>
    ''' Builds the team's "Pitching Leaders" card: wins, ERA, WHIP, strikeouts and saves from the
    ''' player pitching table. It has the same cell layout and player links as the batting card.
    ''' </summary>
    Public Function ShowTeamSummary_PitchStats(ByVal iTeam As Int32) As Grid
        Dim g As Grid
        Dim G1 As Grid
        Dim A As Decimal
        Dim R As RowDefinition
        Dim T As TextBlock
        Dim C As ColumnDefinition
        Dim bdr As Border
        Dim sFileName As String
        Dim Y As Int32
        Dim p As Int32
        Dim r1 As Int32
        Dim S As String
        Dim K As Int32
        Dim WL(,) As Int32
        Dim Y1 As Int32
        Dim WCW As Int32
        Dim WGB As Decimal
        Dim Cl As String
        Dim iG As Int32
        Dim sCnt As String
        Dim TB As TextBox
        Dim GC As ColumnDefinition

        g = New Grid
        g.Background = New SolidColorBrush(Colors.White)
        g.Background.Opacity = 0.5
        g.Margin = New Thickness(0, 10, 0, 0)
        g.RowDefinitions.Add(New RowDefinition)
        g.RowDefinitions.Add(New RowDefinition)
        g.RowDefinitions.Add(New RowDefinition)
        g.HorizontalAlignment = HorizontalAlignment.Stretch

        bdr = New Border
        bdr.Background = Brushes.Transparent


        Dim W As c_TeamsDB
        W = glTeamsDB(iTeam)
        Dim G2 As Grid
        G2 = New Grid

        G2.ColumnDefinitions.Add(New ColumnDefinition)
        sCnt = "Pitching Leaders"

        AddGridTB(G2, sCnt, Brushes.Black, 0, 0, "LBD", mFont + 2)
        bdr.Child = G2
        g.Children.Add(bdr)

        G1 = New Grid
        G1.HorizontalAlignment = HorizontalAlignment.Stretch
        G1.Margin = New Thickness(5)
        Grid.SetRow(G1, 1)
        For Str = 0 To 4
            Dim G4 As Grid

            G1.ColumnDefinitions.Add(New ColumnDefinition)
            G4 = New Grid
            G4.RowDefinitions.Add(New RowDefinition)
            G4.RowDefinitions.Add(New RowDefinition)
            G4.RowDefinitions.Add(New RowDefinition)
            G4.RowDefinitions.Add(New RowDefinition)
            G4.RowDefinitions.Add(New RowDefinition)
            Grid.SetColumn(G4, Str)
            G1.Children.Add(G4)
            bdr = New Border
            bdr.Margin = New Thickness(2)
            bdr.Background = New SolidColorBrush(GetTeamColor(iTeam, 2))

            G2 = New Grid
            Y = 0
            ' These codes index the pitching table, not the batting one, so 10 here means saves
            ' even though 10 is RBI on the batting card.
            Select Case Str
                Case 0
                    sCnt = "Wins"
                    Y = 3
                Case 1
                    sCnt = "ERA"
                    Y = 22
                Case 2
                    sCnt = "WHIP"
                    Y = 23
                Case 3
                    sCnt = "Strikeouts"
                    Y = 18
                Case 4
                    sCnt = "Saves"
                    Y = 10
            End Select
            AddGridTB(G2, sCnt, New SolidColorBrush(GetTeamColor(glData.Team)), 0, 0, "CB", mFont)
            bdr.Child = G2
            Grid.SetColumnSpan(bdr, 2)
            G4.Children.Add(bdr)


            iG = 0
            sCnt = ""
            ' iWhich 2 makes ERA and WHIP (22 and 23) look for the lowest value and the other
            ' codes the highest.
            FindTeamStatLeader(iTeam, Y, 2, iG, sCnt)
            If iG > 0 Then
                AddGridTB(G4, sCnt, Brushes.Black, 1, 0, "CB", mFont + 2)
                Dim Lo As String
                Lo = fGetPPic(iG, iTeam)
                If Lo <> "" Then
                    AddGridImage(Lo, G4, 2, 0, 1, 1, False, glSeasonW.ActualHeight / 14, "")
                End If

                AddGridTB(G4, Trim(glUIDDB(iG).cName), Brushes.Black, 3, 1, "CZ", mFont, 1, 1, "4:" + Right("0000" + Format(iG, ""), 4))
                AddGridTB(G4, Trim(glUIDDB(iG).sName), Brushes.Black, 4, 1, "CBZ", mFont + 2, 1, 1, "4:" + Right("0000" + Format(iG, ""), 4))
            Else
                AddGridTB(G4, "-", Brushes.Black, 1, 0, "CB", mFont + 2)
                AddGridImage(glPath & "pictures\player_trans.png", G4, 2, 0, 1, 1, False, glSeasonW.ActualHeight / 14, "")
            End If

        Next
        g.Children.Add(G1)


        W = Nothing
        Return g
    End Function

    ''' <summary>
    ''' Finds the team's best qualifying player for one stat by a linear scan of the player rows.
    ''' Column 2 of each row holds the team, column 1 the player id, and column 25 (batting) or 11
    ''' (pitching) holds the count passed to DoesHeQualify. Comparisons are strict, so among tied
    ''' players the first in table order wins.
    ''' </summary>
    Public Sub FindTeamStatLeader(ByVal iTeam As Int32, ByVal ThisStat As Int32, ByVal iWhich As Int32, ByRef ID As Int32, ByRef Stat As String)
        Dim P As Int32
        Dim Best As Int32
        Dim bestS As Single
        Dim ts As Single

        ' Higher-is-better stats start the search at 0, so a player needs a value above 0 to be
        ' chosen.
        bestS = 0
        ts = 0
        Select Case ThisStat
            ' Lower-is-better pitching stats start at 100, so only a value under 100 can lead.
            ' This applies to the batting branch too, but none of its callers pass these codes.
            Case 22, 23, 26 To 32
                bestS = 100
        End Select
        Select Case iWhich
            Case 1
                ' Player rows start at index 1, so slot 0 of the table is never read.
                For P = 1 To glPTStatsB.Count - 1
                    If glPTStatsB(P).Data(2, 0, 0) = iTeam Then
                        ts = glPTStatsB(P).Data(ThisStat, 0, 0)
                        If DoesHeQualify(glPTStatsB(P).Data(25, 0, 0), ThisStat, iWhich, iTeam) = True Then
                            If ts > bestS Then
                                bestS = ts
                                ID = glPTStatsB(P).Data(1, 0, 0)
                            End If
                        End If
                    End If
                Next
                ' Count stats 9 to 11 are shown as plain numbers. Average and OBP use "#.000", so
                ' 0.3456 shows as ".346" with no leading zero. Any other code leaves Stat as the
                ' caller passed it.
                Select Case ThisStat
                    Case 9 To 11
                        Stat = Format(bestS, "")
                    Case 15, 16
                        Stat = Format(bestS, "#.000")
                End Select
            Case 2
                For P = 1 To glPTStatsP.Count - 1
                    If glPTStatsP(P).Data(2, 0, 0) = iTeam Then
                        ts = glPTStatsP(P).Data(ThisStat, 0, 0)
                        If DoesHeQualify(glPTStatsP(P).Data(11, 0, 0), ThisStat, iWhich, iTeam) = True Then
                            ' ERA, WHIP and codes 26 to 32 keep the lowest value; everything else
                            ' keeps the highest.
                            Select Case ThisStat
                                Case 22, 23, 26 To 32
                                    If ts < bestS Then
                                        bestS = ts
                                        ID = glPTStatsP(P).Data(1, 0, 0)
                                    End If
                                Case Else
                                    If ts > bestS Then
                                        bestS = ts
                                        ID = glPTStatsP(P).Data(1, 0, 0)
                                    End If
                            End Select
                        End If
                    End If
                Next
                ' ERA and WHIP get two decimals, so 2.5 shows as "2.50"; other pitching codes
                ' print as plain numbers, so 18 wins shows as "18". When no one qualifies, Stat
                ' still holds the formatted starting value, and callers show a dash because ID
                ' stays 0.
                Select Case ThisStat
                    Case 22, 23
                        Stat = Format(bestS, "0.00")
                    Case Else
                        Stat = Format(bestS, "")
                End Select
        End Select

    End Sub

    ''' <summary>
    ''' Applies a minimum-volume rule based on the games the team has played (wins + losses + ties).
    ''' Batting codes 15 to 17, 24 and 29 need at least 3.1 times that number, and pitching codes
    ''' 22, 23 and 26 to 32 need at least 3 times. For example, after 100 games a batter needs 310
    ''' and a pitcher 300. Other stats always qualify, and with no games played everyone does.
    ''' </summary>
    Public Function DoesHeQualify(ByVal CheckStat As Int32, ByVal Stat As Int32, ByVal iWhich As Int32, ByVal iTeam As Int32) As Boolean
        Dim qual As Boolean
        Dim tQual As Int32
        qual = True
        Select Case iWhich
            Case 1
                Select Case Stat
                    Case 15 To 17, 24, 29
                        tQual = glStandingsDB(iTeam).W + glStandingsDB(iTeam).L + glStandingsDB(iTeam).T
                        If CheckStat < (3.1 * tQual) Then qual = False
                End Select

            Case 2
                Select Case Stat
                    Case 22, 23, 26 To 32
                        tQual = glStandingsDB(iTeam).W + glStandingsDB(iTeam).L + glStandingsDB(iTeam).T
                        If CheckStat < (3 * tQual) Then qual = False
                End Select
        End Select
        Return qual
    End Function

    ''' <summary>
    ''' Ranks iTeam on one team stat and returns both the rank text and the formatted value. The
    ''' rank is 1 plus the number of other teams strictly better, so tied teams share a rank. With
    ''' iConf above 0, only teams in that conference are compared against iTeam.
    ''' </summary>
    Public Sub FindTeamStatPos(ByVal iTeam As Int32, ByVal iStat As Int32, ByVal iWhich As Int32, ByRef Pos As String, ByRef StatResult As String, Optional iConf As Int32 = 0)
        Dim S As Single
        Dim Ho As Int32
        Dim K As Boolean
        Dim ok As Boolean
        ' This local Str shadows the module counter, so callers that loop with Str can call here
        ' without their counter changing.
        Dim Str As Int32
        Select Case iWhich
            Case 1
                S = glTStatsB(iTeam).Data(iStat, 0, 0)
                Ho = 1
                K = False
                ' Team rows run from 1 to Count-1, and iTeam itself is skipped. For batting,
                ' higher is better: with this team at .270 and others at .280, .265 and .270, Ho
                ' ends at 2.
                For Str = 1 To glTeamsDB.Count - 1
                    ok = True
                    If glTeamsDB(Str).Conf <> iConf And iConf > 0 Then ok = False
                    If Str <> iTeam And ok = True Then
                        If glTStatsB(Str).Data(iStat, 0, 0) > S Then
                            Ho = Ho + 1
                        End If
                        If glTStatsB(Str).Data(iStat, 0, 0) = S Then K = True
                    End If
                Next
                ' The rank from fGetTH(Ho) is appended to whatever Pos held, which is why callers
                ' clear it first.
                Pos = Pos & fGetTH(Ho)
                Select Case iStat
                    ' Runs, home runs and steals print plainly, while 15 to 17 use "#.000". Other
                    ' codes leave StatResult as given, and code 0 shows "--".
                    Case 5, 9, 11
                        StatResult = Format(S, "")
                    Case 15 To 17
                        StatResult = Format(S, "#.000")
                End Select
                If iStat = 0 Then StatResult = "--"
            Case 2
                S = glTStatsP(iTeam).Data(iStat, 0, 0)
                Ho = 1
                K = False
                For Str = 1 To glTeamsDB.Count - 1
                    ok = True
                    If glTeamsDB(Str).Conf <> iConf And iConf > 0 Then ok = False
                    If Str <> iTeam And ok = True Then
                        Select Case iStat
                            ' For pitching codes 13, 22, 23 and 35, lower is better, so a team
                            ' with a lower value raises this team's rank number.
                            Case 13, 22, 23, 35
                                If glTStatsP(Str).Data(iStat, 0, 0) < S Then
                                    Ho = Ho + 1
                                End If
                            Case Else
                                If glTStatsP(Str).Data(iStat, 0, 0) > S Then
                                    Ho = Ho + 1
                                End If
                        End Select
                        If glTStatsP(Str).Data(iStat, 0, 0) = S Then
                            K = True
                        End If
                    End If
                Next
                Pos = Pos & fGetTH(Ho)
                ' Codes 13 and 32 print plainly and BAA uses "#.000". Every other pitching code
                ' gets "#.00", so an ERA of 3.456 shows as "3.46".
                Select Case iStat
                    Case 13, 32
                        StatResult = Format(S, "")
                    Case 35
                        StatResult = Format(S, "#.000")
                    Case Else
                        StatResult = Format(S, "#.00")
                End Select
        End Select

    End Sub

    Public Function ShowTeamSummary_Options(ByVal ReShow As Boolean) As Grid
        Dim g As Grid
        Dim A As Decimal
        Dim R As RowDefinition
        Dim T As TextBlock
        Dim C As ColumnDefinition
        Dim bdr As Border
        Dim sFileName As String
        Dim Y As Int32
        Dim p As Int32
        Dim r1 As Int32
        Dim S As String
        Dim K As Int32
        Dim WL(,) As Int32
        Dim Y1 As Int32
        Dim WCW As Int32
        Dim WGB As Decimal
        Dim Cl As String
        Dim iG As Int32
        Dim sCnt As String
        Dim TB As TextBox
        Dim GC As ColumnDefinition

        Return g
    End Function

    ''' <summary>
    ''' Pushes the TextBox text into its binding source on every keystroke, instead of waiting for
    ''' the binding's own update trigger.
    ''' </summary>
    Public Sub Options_Changed(sender As Object, e As TextChangedEventArgs)
        Dim TB As TextBox
        TB = sender
        Dim sln As String = TB.Text
        TB.GetBindingExpression(TextBox.TextProperty).UpdateSource
    End Sub

    ''' <summary>
    ''' Opens the colour picker on the current home colour chosen by the sender's Tag: 1 fore, 2
    ''' back, 3 highlight. The chosen colour is stored in slot 0 as B*65536 + G*256 + R, the reverse
    ''' of the usual RGB order. For example, R 255, G 128, B 0 gives 33023.
    ''' </summary>
    Public Sub HomeColor_Click(sender As Object, e As RoutedEventArgs)
        Dim iC As Int32

        iC = Val(CType(sender, FrameworkElement).Tag)
        Dim csd = New ColorPickerStandardDialog()
        csd.InitialColor = GetTeamColor(glData.Team, iC)
        csd.WindowStartupLocation = WindowStartupLocation.CenterScreen

        ' ShowDialog returns a nullable Boolean; only True (OK) stores the colour, and a cancel or
        ' close leaves the team unchanged.
        Dim response As Boolean?
        response = csd.ShowDialog()

        If response = True Then
            Select Case iC
                Case 1
                    glTeamsDB(glData.Team).ForeColour(0) = csd.SelectedColor.B * 256 * 256 + csd.SelectedColor.G * 256 + csd.SelectedColor.R
                Case 2
                    glTeamsDB(glData.Team).BackColour(0) = csd.SelectedColor.B * 256 * 256 + csd.SelectedColor.G * 256 + csd.SelectedColor.R
                Case 3
                    glTeamsDB(glData.Team).HighColour(0) = csd.SelectedColor.B * 256 * 256 + csd.SelectedColor.G * 256 + csd.SelectedColor.R
            End Select
        End If

        ' The team screen is redrawn on the summary page whether or not a colour was picked, so
        ' the header and panels show the current colours.
        DisplayTeam(1, True)
    End Sub

    ''' <summary>
    ''' Same as HomeColor_Click but writes slot 1 of each colour array, the road colours.
    ''' </summary>
    Public Sub RoadColor_Click(sender As Object, e As RoutedEventArgs)
        Dim iC As Int32

        iC = Val(CType(sender, FrameworkElement).Tag)
        Dim csd = New ColorPickerStandardDialog()
        csd.InitialColor = GetTeamColor(glData.Team, iC)
        csd.WindowStartupLocation = WindowStartupLocation.CenterScreen

        Dim response As Boolean?
        response = csd.ShowDialog()

        If response = True Then
            Select Case iC
                Case 1
                    glTeamsDB(glData.Team).ForeColour(1) = csd.SelectedColor.B * 256 * 256 + csd.SelectedColor.G * 256 + csd.SelectedColor.R
                Case 2
                    glTeamsDB(glData.Team).BackColour(1) = csd.SelectedColor.B * 256 * 256 + csd.SelectedColor.G * 256 + csd.SelectedColor.R
                Case 3
                    glTeamsDB(glData.Team).HighColour(1) = csd.SelectedColor.B * 256 * 256 + csd.SelectedColor.G * 256 + csd.SelectedColor.R
            End Select
        End If

        DisplayTeam(1, True)
    End Sub

    ''' <summary>
    ''' State of the tag 6 checkbox. It is flipped in TeamOpt_Click and read back when the checkbox
    ''' is rebuilt, so it survives redraws of the summary page.
    ''' </summary>
    Private mShowEdit As Boolean

    ''' <summary>
    ''' Builds a nine-row, two-column card with a "Team Options" heading band across the top. Under
    ''' it is an empty grid with a 10-unit margin in row 1.
    ''' </summary>
    Public Function ShowTeamSummary_OptionsH() As Grid
        Dim g As Grid
        Dim A As Decimal
        Dim R As RowDefinition
        Dim T As TextBlock
        Dim C As ColumnDefinition
        Dim bdr As Border
        Dim sFileName As String
        Dim Y As Int32
        Dim p As Int32
        Dim r1 As Int32
        Dim S As String
        Dim K As Int32
        Dim WL(,) As Int32
        Dim Y1 As Int32
        Dim WCW As Int32
        Dim WGB As Decimal
        Dim Cl As String
        Dim iG As Int32
        Dim sCnt As String
        Dim TB As TextBox
        Dim GC As ColumnDefinition

        g = New Grid
        g.Background = New SolidColorBrush(Colors.White)
        g.Margin = New Thickness(0, 10, 0, 0)
        g.Background.Opacity = 0.5
        For Y = 0 To 8
            g.RowDefinitions.Add(New RowDefinition)
        Next
        g.ColumnDefinitions.Add(New ColumnDefinition)
        g.ColumnDefinitions.Add(New ColumnDefinition)
        g.HorizontalAlignment = HorizontalAlignment.Stretch

        bdr = New Border
        bdr.Background = New SolidColorBrush(GetTeamColor(glData.Team, 2))
        Dim g2 As Grid
        g2 = New Grid
        g2 = New Grid
        g2.RowDefinitions.Add(New RowDefinition)
        Grid.SetColumnSpan(bdr, 3)
        Dim W As c_TeamsDB
        W = glTeamsDB(glData.Team)
        Dim ak As String = ""
        AddGridTB(g2, "Team Options", New SolidColorBrush(GetTeamColor(glData.Team)), 0, 0, "LBD", mFont + 2)
        bdr.Child = g2
        g.Children.Add(bdr)

        g2 = New Grid
        g2.Margin = New Thickness(10)
        Grid.SetRow(g2, 1)
        g.Children.Add(g2)

        W = Nothing

        Return g
    End Function


    ''' <summary>
    ''' Stores the combo's selected index unchanged as the team's park number, so the combo items
    ''' must be listed in park-number order starting at index 0.
    ''' </summary>
    Private Sub teamparkchanged(sender As Object, e As SelectionChangedEventArgs)
        glTeamsDB(glData.Team).Park = sender.selectedindex
    End Sub

    ''' <summary>
    ''' Creates one option checkbox for glData.Team and adds a row to g on every call. It places the
    ''' checkbox at iRow across iColSpan columns, with a wrapping text block as its content. Tag
    ''' selects the field: 1 ControlNew, 2 ManageRoster, 3 UseProfile, 4 ASProfile, 5 UseDefprofile,
    ''' 6 the show-edit flag.
    ''' </summary>
    Public Function GetTeamOptionsCheckbox(g As Grid, Title As String, Tag As String, iRow As Int32, Optional iColSpan As Int32 = 1, Optional Note As String = "") As CheckBox
        Dim TB As CheckBox
        Dim T1 As TextBlock

        TB = New CheckBox
        g.RowDefinitions.Add(New RowDefinition)
        Grid.SetRow(TB, iRow)
        Grid.SetColumnSpan(TB, iColSpan)
        TB.Foreground = Brushes.Black
        TB.VerticalAlignment = VerticalAlignment.Bottom
        TB.Margin = New Thickness(6)
        T1 = New TextBlock
        T1.TextWrapping = TextWrapping.Wrap
        T1.FontSize = GetFontSize(12)
        T1.TextWrapping = TextWrapping.Wrap
        T1.VerticalAlignment = VerticalAlignment.Center
        T1.TextAlignment = TextAlignment.Left
        T1.Text = Title
        ' Note "S" stretches and centres the caption instead of left-aligning it.
        If Note = "S" Then
            T1.HorizontalAlignment = HorizontalAlignment.Stretch
            T1.TextAlignment = TextAlignment.Center
        End If
        TB.Content = T1
        TB.Tag = Tag
        ' The initial check state is set before the handlers are attached below. Setting IsChecked
        ' therefore does not raise Checked into TeamOpt_Click, which would flip the field straight
        ' back.
        If Val(Tag) = 1 Then
            TB.IsChecked = glTeamsDB(glData.Team).ControlNew
        Else
            If Val(Tag) = 3 Then
                TB.IsChecked = glTeamsDB(glData.Team).Profile.UseProfile
            Else
                If Val(Tag) = 2 Then
                    TB.IsChecked = glTeamsDB(glData.Team).ManageRoster
                Else
                    If Val(Tag) = 4 Then
                        TB.IsChecked = glTeamsDB(glData.Team).ASProfile
                    Else
                        If Val(Tag) = 5 Then
                            TB.IsChecked = glTeamsDB(glData.Team).Profile.UseDefprofile
                        Else
                            If Val(Tag) = 6 Then
                                TB.IsChecked = mShowEdit
                            End If
                        End If
                    End If
                End If
            End If
        End If

        ' Both events go to one handler that flips the field rather than reading IsChecked. The
        ' field stays in step because each event marks a real change from a state that started
        ' equal to it.
        AddHandler TB.Checked, AddressOf TeamOpt_Click
        AddHandler TB.Unchecked, AddressOf TeamOpt_Click

        Return TB
    End Function

    ''' <summary>
    ''' Flips the team field that the sender's Tag selects, mirroring the mapping in
    ''' GetTeamOptionsCheckbox. Tag 6 flips mShowEdit and then rebuilds the summary page so the
    ''' change shows at once.
    ''' </summary>
    Public Sub TeamOpt_Click(sender As Object, e As RoutedEventArgs)
        Dim iW As Int32
        iW = CType(sender, CheckBox).Tag
        With glTeamsDB(glData.Team)
            If Val(CType(sender, CheckBox).Tag) = 1 Then
                .ControlNew = Not .ControlNew
            Else
                If Val(CType(sender, CheckBox).Tag) = 2 Then
                    .ManageRoster = Not .ManageRoster
                Else
                    If Val(CType(sender, CheckBox).Tag) = 3 Then
                        .Profile.UseProfile = Not .Profile.UseProfile
                    Else
                        If Val(CType(sender, CheckBox).Tag) = 4 Then
                            .ASProfile = Not .ASProfile
                        Else
                            If Val(CType(sender, CheckBox).Tag) = 5 Then
                                .Profile.UseDefprofile = Not .Profile.UseDefprofile
                            Else
                                If Val(CType(sender, CheckBox).Tag) = 6 Then
                                    mShowEdit = Not mShowEdit
                                    ShowTeamSummary()

                                End If
                            End If
                        End If
                    End If
                End If
            End If
        End With
    End Sub

    ''' <summary>
    ''' Builds the middle column's top card. It has a "Season" band, the logo in column 0, a record
    ''' block in column 1 (overall, home, road, last ten, streak) and a manager block in column 2
    ''' (name, photo and record under that manager).
    ''' </summary>
    Public Function ShowTeamSummary_Summary() As Grid
        Dim g As Grid
        Dim g2 As Grid
        Dim G1 As Grid
        Dim A As Decimal
        Dim R As RowDefinition
        Dim T As TextBlock
        Dim C As ColumnDefinition
        Dim bdr As Border
        Dim sFileName As String
        Dim Y As Int32
        Dim p As Int32
        Dim r1 As Int32
        Dim S As String
        Dim K As Int32
        Dim WL(,) As Int32
        Dim Y1 As Int32
        Dim WCW As Int32
        Dim WGB As Decimal
        Dim Cl As String
        Dim iG As Int32
        Dim sCnt As String
        Dim M As Int32
        Dim cW As Int32
        Dim lG As Int32

        'This line needed or the season won't display
        g = New Grid
        g.Background = New SolidColorBrush(Colors.White)
        g.Background.Opacity = 0.5
        g.RowDefinitions.Add(New RowDefinition)
        g.RowDefinitions.Add(New RowDefinition)
        g.ColumnDefinitions.Add(New ColumnDefinition)
        g.ColumnDefinitions.Add(New ColumnDefinition)
        g.ColumnDefinitions.Add(New ColumnDefinition)
        g.HorizontalAlignment = HorizontalAlignment.Stretch

        bdr = New Border
        bdr.Background = New SolidColorBrush(GetTeamColor(glData.Team, 2))
        g2 = New Grid
        sFileName = fGetTeamLogo(glData.Team)
        If sFileName <> "" Then
            ' The logo goes straight into row 1, column 0 of the outer grid, left of the record
            ' block, and is an eighth of the window height.
            AddGridImage(glUserPath & "pictures\logos\" & sFileName, g, 1, 0, 1, 1, False, glSeasonW.ActualHeight / 8)
        End If

        g2 = New Grid
        g2.RowDefinitions.Add(New RowDefinition)
        Grid.SetColumnSpan(bdr, 3)
        Dim W As c_TeamsDB
        W = glTeamsDB(glData.Team)
        Dim ak As String = ""
        AddGridTB(g2, glYear & " Season", New SolidColorBrush(GetTeamColor(glData.Team)), 0, 0, "LBD", mFont + 2)
        bdr.Child = g2
        g.Children.Add(bdr)

        G1 = New Grid
        G1.Margin = New Thickness(10)
        Grid.SetRow(G1, 1)
        Grid.SetColumn(G1, 1)
        ' Ten rows: labels on even rows and values on the odd row just below each.
        For Y = 0 To 9
            G1.RowDefinitions.Add(New RowDefinition)
        Next
        AddGridTB(G1, "Record", Brushes.Black, 0, 0, "C", mFont)
        AddGridTB(G1, "Home", Brushes.Black, 2, 0, "C", mFont)
        AddGridTB(G1, "Road", Brushes.Black, 4, 0, "C", mFont)
        AddGridTB(G1, "Last 10", Brushes.Black, 6, 0, "C", mFont)
        AddGridTB(G1, "Streak", Brushes.Black, 8, 0, "C", mFont)
        With glStandingsDB(glData.Team)
            S = Format(.W, "") & " - " & Format(.L, "")
            AddGridTB(G1, S, Brushes.Black, 1, 0, "CB", mFont + 2)
            S = Format(.HW, "") & " - " & Format(.HL, "")
            AddGridTB(G1, S, Brushes.Black, 3, 0, "CB", mFont + 2)
            S = Format(.RW, "") & " - " & Format(.RL, "")
            AddGridTB(G1, S, Brushes.Black, 5, 0, "CB", mFont + 2)
            Dim Ww As Int32
            Dim Ll As Int32
            Dim St As String
            Ww = 0
            Ll = 0
            ' Same last-ten count as the opponent card: "1" is a win and "0" a loss, so
            ' "1110000111" shows 6-4.
            For Str = 1 To 10
                If Mid(.L10, Str, 1) = "1" Then Ww = Ww + 1
                If Mid(.L10, Str, 1) = "0" Then Ll = Ll + 1
            Next
            S = Format(Ww, "") & "-" & Format(Ll, "")
            AddGridTB(G1, S, Brushes.Black, 7, 0, "CB", mFont + 2)
            ' A zero streak leaves the cell blank.
            S = ""
            If .Streak > 0 Then
                S = "W" & Format(.Streak, "")
            ElseIf .Streak < 0 Then
                S = "L" & Format(.Streak * -1, "")
            End If
            AddGridTB(G1, S, Brushes.Black, 9, 0, "CB", mFont + 2)
        End With
        g.Children.Add(G1)


        Y = 0
        p = 0
        r1 = 0
        ' Y, p and r1 are zeroed first because GetManager returns at once when a manager override
        ' is set. In that case the override name is shown below with a record of "0 - 0".
        GetManager(glData.Team, Y, p, r1)
        G1 = New Grid
        G1.Margin = New Thickness(10)
        Grid.SetRow(G1, 1)
        Grid.SetColumn(G1, 2)
        For z = 0 To 3
            G1.RowDefinitions.Add(New RowDefinition)
        Next
        AddGridTB(G1, "Manager", Brushes.Black, 0, 0, "C", mFont)
        Dim ma As String
        ' A non-empty ManagerOverride takes the place of the manager picked by GetManager.
        ma = W.ManagerOverride
        If ma = "" Then ma = Trim(W.Manager(Y))
        AddGridTB(G1, ma, Brushes.Black, 2, 0, "CB", mFont + 2)
        AddGridTB(G1, Format(p, "") & " - " & Format(r1, ""), Brushes.Black, 3, 0, "CB", mFont)

        ' The manager's photo is looked up by the displayed name and the team's short name; an
        ' empty result shows no photo.
        sFileName = fGetManagerPicture(ma, glTeamsDB(glData.Team).sName)
        If sFileName <> "" Then
            AddGridImage(glUserPath & "pictures\Managers\" & sFileName, G1, 1, 0, 1, 1, False, glSeasonW.ActualHeight / 10)
        End If
        g.Children.Add(G1)

        W = Nothing
        Return g
    End Function

    ''' <summary>
    ''' Works out which manager slot (1 to 3) is current and that manager's wins and losses from
    ''' archived, non-cancelled games. In the regular season, game number ki maps to a slot through
    ''' the stored ManagerW + ManagerL of each earlier stint. In the playoffs every game goes to the
    ''' highest slot with a name.
    ''' </summary>
    Public Sub GetManager(ByVal iT As Int32, ByRef ID As Int32, ByRef W As Int32, ByRef L As Int32)
        Dim p As Int32, ki As Int32
        ' Rows 1 to 3 are manager slots; column 1 counts wins and column 2 losses.
        Dim W1(3, 2) As Int32
        If glTeamsDB(iT).ManagerOverride <> "" Then Exit Sub

        p = 1
        If glMiscDB.Playoff = True Then
            ' In the playoffs p ends as the last of slots 1 to 3 holding a name. For example,
            ' names in slots 1 and 2 give 2.
            For z = 1 To 3
                If glTeamsDB(iT).Manager(z) <> "" Then p = z
            Next
        End If

        ' Games(0) holds the number of games in the team's list, and entries from 1 are schedule
        ' indexes; a 0 entry is skipped.
        For ki = 1 To glTeamGamesDB(iT).Games(0)
            If glTeamGamesDB(iT).Games(ki) > 0 Then
                Dim G As c_ScheduleDB
                G = glScheduleDB(glTeamGamesDB(iT).Games(ki))
                If G.Archived = True And G.Cancelled = False Then
                    If glMiscDB.Playoff = False Then
                        p = 1
                        ' With manager 1 at 30-20 and manager 2 at 40-30, games 1 to 50 go to slot
                        ' 1, 51 to 120 to slot 2, and later games to slot 3.
                        If ki > glTeamsDB(iT).ManagerW(1) + glTeamsDB(iT).ManagerL(1) Then p = 2
                        If ki > glTeamsDB(iT).ManagerW(2) + glTeamsDB(iT).ManagerL(2) + glTeamsDB(iT).ManagerW(1) + glTeamsDB(iT).ManagerL(1) Then p = 3
                    End If


                    ' Score(0, side) is the game total. A win is judged from the team's side.
                    ' Equal totals count as a loss when the team is Team(0) and as a win when it
                    ' is Team(1).
                    If G.Team(0) = iT Then
                        If G.Score(0, 0) > G.Score(0, 1) Then
                            W1(p, 1) = W1(p, 1) + 1
                        Else
                            W1(p, 2) = W1(p, 2) + 1
                        End If
                    Else
                        If G.Score(0, 0) > G.Score(0, 1) Then
                            W1(p, 2) = W1(p, 2) + 1
                        Else
                            W1(p, 1) = W1(p, 1) + 1
                        End If
                    End If
                End If
                G = Nothing
            End If
        Next

        ' ID becomes the slot of the last game counted, or the starting slot when none was. An
        ' empty name steps back to the nearest earlier slot that has one, and the record returned
        ' is that slot's.
        ID = p
        If glTeamsDB(iT).Manager(ID) = "" And ID > 1 Then
            Do
                ID = ID - 1
            Loop Until glTeamsDB(iT).Manager(ID) <> ""
        End If

        W = W1(ID, 1)
        L = W1(ID, 2)


    End Sub

    ''' <summary>
    ''' Builds the series panel for an exhibition or the playoffs. It groups the team's
    ''' non-cancelled games into one entry per opponent pair and counts wins in archived games.
    ''' Under each round heading it lists the team, its wins, the opponent, the opponent's wins and
    ''' the series length.
    ''' </summary>
    Public Function ShowTeamSummary_Playoff() As Grid
        Dim g As Grid
        Dim G1 As Grid
        Dim A As Decimal
        Dim R As RowDefinition
        Dim T As TextBlock
        Dim C As ColumnDefinition
        Dim bdr As Border
        Dim sFileName As String
        Dim Y As Int32
        Dim r1 As Int32
        Dim S As String
        Dim K As Int32
        Dim WL(,) As Int32
        Dim Y1 As Int32
        Dim WCW As Int32
        Dim WGB As Decimal
        Dim Cl As String
        Dim iG As Int32
        Dim sCnt As String
        Dim GC As ColumnDefinition

        g = New Grid
        g.Background = New SolidColorBrush(Colors.White)
        g.Background.Opacity = 0.5
        g.Margin = New Thickness(0, 10, 0, 0)
        g.RowDefinitions.Add(New RowDefinition)
        g.RowDefinitions.Add(New RowDefinition)
        g.HorizontalAlignment = HorizontalAlignment.Stretch

        bdr = New Border
        bdr.Background = New SolidColorBrush(GetTeamColor(glData.Team, 2))
        Dim g2 As Grid
        g2 = New Grid
        g2.ColumnDefinitions.Add(New ColumnDefinition)
        Dim W As c_TeamsDB
        W = glTeamsDB(glData.Team)
        S = "Post Season"
        If glSeasonOptions.Exhibition = True Then S = "Exhibition Series"
        AddGridTB(g2, S, New SolidColorBrush(GetTeamColor(glData.Team)), 0, 0, "LBD", mFont + 2)
        bdr.Child = g2
        g.Children.Add(bdr)

        g2 = New Grid
        g2.Margin = New Thickness(10)
        Grid.SetRow(g2, 1)
        ' Each pair row has five columns: 0 this team, 1 opponent, 2 this team's wins, 3
        ' opponent's wins, 4 round. Rows 1 to 32 hold pairs, so at most 32 distinct pairings fit.
        Dim P(,) As Int32
        ReDim P(32, 4)
        Dim lP As Int32
        Dim iR As Int32
        lP = 0
        ' Walks the whole schedule in order using the module counter Str; pairs are numbered in
        ' the order they first appear.
        For Str = 1 To glScheduleDB.Count - 1
            Dim S1 As c_ScheduleDB
            S1 = glScheduleDB(Str)
            If S1.Team(0) = glData.Team Or S1.Team(1) = glData.Team Then
                iR = 0
                If S1.Cancelled = False Then
                    ' A game matches an existing pair whichever side is home, so all games between
                    ' the same two teams add to one series.
                    For St = 1 To lP
                        If P(St, 0) = S1.Team(0) And P(St, 1) = S1.Team(1) Then
                            iR = St
                            Exit For
                        End If
                        If P(St, 0) = S1.Team(1) And P(St, 1) = S1.Team(0) Then
                            iR = St
                            Exit For
                        End If
                    Next
                    If iR = 0 Then
                        lP = lP + 1
                        ' A new pair is stored with the current team in column 0, so column 2
                        ' always holds its wins. The round is taken from the first game of the
                        ' pair.
                        If S1.Team(0) = glData.Team Then
                            P(lP, 0) = S1.Team(0)
                            P(lP, 1) = S1.Team(1)
                        Else
                            P(lP, 0) = S1.Team(1)
                            P(lP, 1) = S1.Team(0)
                        End If
                        P(lP, 4) = S1.Round
                        iR = lP
                    End If
                    If S1.Archived = True Then
                        Dim iW As Int32
                        iW = 0
                        ' The winner's side is 1 only when Team(1) scored more, so equal totals
                        ' credit Team(0).
                        If S1.Score(0, 1) > S1.Score(0, 0) Then iW = 1
                        If P(iR, 0) = S1.Team(iW) Then
                            P(iR, 2) = P(iR, 2) + 1
                        Else
                            P(iR, 3) = P(iR, 3) + 1
                        End If

                    End If
                End If
            End If
            S1 = Nothing
        Next
        Dim cR As Int32
        Dim iW1 As Int32
        cR = -1
        ' Five columns: 0 and 2 hold the team names at 5 stars, and 1, 3 and 4 take 1 star each
        ' for the counts.
        For iW1 = 0 To 4
            C = New ColumnDefinition
            Select Case iW1
                Case 0, 2
                    C.Width = New GridLength(5, GridUnitType.Star)
            End Select
            g2.ColumnDefinitions.Add(C)
        Next

        ' A new round heading is written whenever a pair's round differs from the previous pair's,
        ' with a spacer row before every heading but the first. The grouping therefore follows the
        ' order in which pairs were found.
        For TB = 1 To lP
            If P(TB, 4) <> cR Then
                If cR <> -1 Then
                    AddGridRow(g2, glSeasonW.ActualHeight / 60)
                End If
                g2.RowDefinitions.Add(New RowDefinition)
                If glSeasonOptions.Exhibition = True Then
                    ' In an exhibition every heading reads "Exhibition Series"; otherwise the
                    ' round name comes from glPlayoff.Round.
                    AddGridTB(g2, "Exhibition Series", Brushes.Black, g2.RowDefinitions.Count - 1, 0, "BC", 11, 1, 5)
                Else
                    AddGridTB(g2, glPlayoff.Round(P(TB, 4)), Brushes.Black, g2.RowDefinitions.Count - 1, 0, "BC", 11, 1, 5)
                End If
                cR = P(TB, 4)
            End If

            S = ""
            g2.RowDefinitions.Add(New RowDefinition)
            ' Every pair gets its own row laid out as our team, our wins, opponent, opponent wins.
            AddGridTB(g2, fGetNameT(P(TB, 1)), Brushes.Black, g2.RowDefinitions.Count - 1, 2, "L", 11, 1, 1)
            AddGridTB(g2, Format(P(TB, 3), ""), Brushes.Black, g2.RowDefinitions.Count - 1, 3, "CB", 11, 1, 1)
            AddGridTB(g2, fGetNameT(P(TB, 0)), Brushes.Black, g2.RowDefinitions.Count - 1, 0, "L", 11, 1, 1)
            AddGridTB(g2, Format(P(TB, 2), ""), Brushes.Black, g2.RowDefinitions.Count - 1, 1, "CB", 11, 1, 1)
            If glSeasonOptions.Exhibition = True Then
                ' In an exhibition the number in brackets is the count of games in the whole
                ' schedule; otherwise it is the series length of the current round.
                AddGridTB(g2, "(" & Trim(glScheduleDB.Count - 1) & ")", Brushes.Black, g2.RowDefinitions.Count - 1, 5, "RI", 11, 1, 1)
            Else
                AddGridTB(g2, "(" & (glPlayoff.SeriesLength(cR)) & ")", Brushes.Black, g2.RowDefinitions.Count - 1, 5, "RI", 11, 1, 1)
            End If
        Next

        g.Children.Add(g2)

        W = Nothing
        Return g
    End Function

    ''' <summary>
    ''' Builds the division standings card for glData.Team's division. The title is the conference
    ''' name plus the division name when the short names differ. One row per team is ordered by the
    ''' team's DivPos, showing W, L, Pct and Strk, with the current team in bold.
    ''' </summary>
    Public Function ShowTeamSummary_Division() As Grid
        Dim g As Grid
        Dim G1 As Grid
        Dim A As Decimal
        Dim R As RowDefinition
        Dim T As TextBlock
        Dim C As ColumnDefinition
        Dim bdr As Border
        Dim sFileName As String
        Dim Y As Int32
        Dim p As Int32
        Dim r1 As Int32
        Dim S As String
        Dim K As Int32
        Dim WL(,) As Int32
        Dim Y1 As Int32
        Dim WCW As Int32
        Dim WGB As Decimal
        Dim Cl As String
        Dim iG As Int32
        Dim sCnt As String
        Dim GC As ColumnDefinition
        Dim SO() As Int32

        g = New Grid
        g.Background = New SolidColorBrush(Colors.White)
        g.Background.Opacity = 0.5
        g.Margin = New Thickness(0, 10, 0, 0)
        g.RowDefinitions.Add(New RowDefinition)
        g.RowDefinitions.Add(New RowDefinition)
        g.HorizontalAlignment = HorizontalAlignment.Stretch

        bdr = New Border
        bdr.Background = New SolidColorBrush(GetTeamColor(glData.Team, 2))
        Dim g2 As Grid
        g2 = New Grid
        g2.ColumnDefinitions.Add(New ColumnDefinition)
        Dim W As c_TeamsDB
        W = glTeamsDB(glData.Team)
        S = Trim(glConfDB(W.Conf).Name)


        If Trim(glConfDB(W.Conf).sName) <> Trim(glDivDB(W.Div).sName) Then
            S = S & " " & Trim(glDivDB(W.Div).Name)

        End If
        AddGridTB(g2, S, New SolidColorBrush(GetTeamColor(glData.Team)), 0, 0, "LBD", mFont + 2)
        bdr.Child = g2
        g.Children.Add(bdr)

        'Create the new grid to display the records
        g2 = New Grid
        g2.Margin = New Thickness(10)
        Grid.SetRow(g2, 1)
        Dim ST() As String

        ' The column headings come from one "*"-separated string. The team column is 2 stars wide,
        ' left-aligned and indented; the rest are right-aligned and bold.
        ST = Split("Team*W*L*Pct*Strk", "*", -1)
        g2.RowDefinitions.Add(New RowDefinition)
        Dim Pl As Int32
        For Y = 0 To UBound(ST)
            g2.ColumnDefinitions.Add(New ColumnDefinition)
            If Y = 0 Then g2.ColumnDefinitions(g2.ColumnDefinitions.Count - 1).Width = New GridLength(2, GridUnitType.Star)
            Dim J As String
            J = "RB"
            If Y = 0 Then J = "LBD"
            AddGridTB(g2, ST(Y), Brushes.Black, g2.RowDefinitions.Count - 1, Y, J, mFont)
        Next

        Dim SW As Int32
        Dim S1 As Int32
        Dim LT As Int32
        Dim ET As Int32
        ' SO maps a division position to a team id. Each team's DivPos is expected to be a
        ' distinct value from 1 to the division size, since the rows below read slots 1 to Pl.
        ' Slots go up to 50.
        ReDim SO(50)
        Pl = 0
        For TB = 1 To glTeamsDB.Count - 1
            If glTeamsDB(TB).Div = W.Div Then
                Pl = Pl + 1
                Dim sO1 As Int32
                sO1 = glStandingsDB(TB).DivPos
                SO(sO1) = TB
            End If

        Next

        For SW = 1 To Pl
            g2.RowDefinitions.Add(New RowDefinition)

            'start with team
            For S1 = 0 To UBound(ST)
                S = ""
                Dim TT As c_StandingsDB
                Dim bb As String
                ' The standings row is looked up by the team in position SW, so rows appear in
                ' DivPos order, not table order.
                TT = glStandingsDB(SO(SW))
                With TT
                    Select Case S1
                        Case 0
                            S = Trim(fGetNameT(SO(SW)))
                        Case 1
                            S = Format(.W, "")
                        Case 2
                            S = Format(.L, "")
                        Case 3
                            ' "#.000" drops the leading zero, so 0.6 shows as ".600".
                            S = Format(.PCT, "#.000")
                        Case 4
                            If .Streak > 0 Then
                                S = "W" & Format(.Streak, "")
                            ElseIf .Streak < 0 Then
                                S = "L" & Format(.Streak * -1, "")
                            End If
                    End Select
                End With
                bb = "R"
                If S1 = 0 Then bb = "LD"
                ' "B" is appended to the note, so only the current team's row is bold.
                If SO(SW) = glData.Team Then bb = bb & "B"
                AddGridTB(g2, S, Brushes.Black, g2.RowDefinitions.Count - 1, S1, bb, mFont)
            Next
        Next

        g.Children.Add(g2)
        W = Nothing
        Return g
    End Function

    ''' <summary>
    ''' Builds the "LAST GAME" card: date, park, both teams with logos, the line score with R/H/E,
    ''' decisions, home runs and a clickable "Boxscore" link. It shows "No Games Played" when no
    ''' finished game is found.
    ''' </summary>
    Public Function ShowTeamSummary_LastGame() As Grid
        Dim g As Grid
        Dim G1 As Grid
        Dim G3 As Grid
        Dim A As Decimal
        Dim R As RowDefinition
        Dim T As TextBlock
        Dim C As ColumnDefinition
        Dim bdr As Border
        Dim sFileName As String
        Dim Y As Int32
        Dim p As Int32
        Dim r1 As Int32
        Dim S As String
        Dim K As Int32
        Dim WL(,) As Int32
        Dim Y1 As Int32
        Dim WCW As Int32
        Dim WGB As Decimal
        Dim Cl As String
        Dim iG As Int32
        Dim sCnt As String
        Dim TB As TextBox
        Dim GC As ColumnDefinition
        Dim GB As Int32
        Dim GB1 As Int32
        Dim BOX As Int32
        Dim iRow As Int32
        Dim iWc As Int32
        Dim sScr(,) As Int32
        Dim iCnt As Int32
        Dim iH As Int32
        iRow = glSeasonW.ActualHeight / 40

        'This line needed or the season won't display
        g = New Grid

        ' For the "1935 NNL" season, an empty grid is returned before the background or any rows
        ' are set.
        If glYear = "1935 NNL" Then Return g

        g.Background = New SolidColorBrush(Colors.White)
        g.Background.Opacity = 0.5
        Dim R3 As RowDefinition
        For Y = 1 To 5
            R3 = New RowDefinition
            g.RowDefinitions.Add(R3)
        Next
        g.ColumnDefinitions.Add(New ColumnDefinition)
        bdr = New Border
        bdr.Background = New SolidColorBrush(GetTeamColor(glData.Team, 2))
        G3 = New Grid
        G3.ColumnDefinitions.Add(New ColumnDefinition)
        G3.ColumnDefinitions.Add(New ColumnDefinition)
        AddGridTB(G3, "LAST GAME", New SolidColorBrush(GetTeamColor(glData.Team, 1)), 0, 0, "LBD", mFont + 2)
        bdr.Child = G3

        Dim W As c_TeamsDB
        W = glTeamsDB(glData.Team)

        ' In the regular season the last game is found by count. A 40-35-1 record points at game
        ' 76 in the team's list, or 75 when game 76 was a forfeit.
        BOX = glStandingsDB(glData.Team).W + glStandingsDB(glData.Team).L + glStandingsDB(glData.Team).T
        If glScheduleDB(glTeamGamesDB(glData.Team).Games(BOX)).ForFeitTeam > 0 Then BOX = BOX - 1

        ' Turns the position in the team's game list into a schedule index, which the rest of this
        ' method uses.
        If BOX > 0 Then BOX = glTeamGamesDB(glData.Team).Games(BOX)
        If glSeasonOptions.Exhibition = True Or glMiscDB.Playoff Then
            BOX = 0
            ' In an exhibition or the playoffs the whole schedule is scanned instead. The last
            ' archived, non-cancelled game involving the team in schedule order wins.
            For iSched = 1 To glScheduleDB.Count - 1
                With glScheduleDB(iSched)
                    If .Archived = True And .Cancelled = False Then
                        If .Team(0) = glData.Team Or .Team(1) = glData.Team Then
                            BOX = iSched
                        End If
                    End If
                End With
            Next
        End If

        If BOX = 0 Then
            AddGridTB(g, "No Games Played", Brushes.Black, 1, 0, "CB", 14, 1, 2)
        Else

            ' The date goes into column 1 of the heading band, right-aligned with a right indent.
            AddGridTB(G3, fGetScheduleDateText(BOX), New SolidColorBrush(GetTeamColor(glData.Team, 1)), 0, 1, "RBd", mFont)
            Dim iH1 As Int32
            ' The park is Team(1)'s home park unless the game names its own park. This matches the
            ' layout below, where Team(0) sits left of the "@" and Team(1) right.
            iH1 = glTeamsDB(glScheduleDB(BOX).Team(1)).Park
            If glScheduleDB(BOX).GamePark > 0 Then iH1 = glScheduleDB(BOX).GamePark

            AddGridTB(g, Trim(glParkDB(iH1).Pname(0)), New SolidColorBrush(GetTeamColor(glData.Team, 2)), 1, 0, "RBd", mFont)

            G1 = New Grid
            G1.Margin = New Thickness(10)
            G1.ColumnDefinitions.Add(New ColumnDefinition)
            G1.ColumnDefinitions.Add(New ColumnDefinition)
            G1.ColumnDefinitions.Add(New ColumnDefinition)

            G1.RowDefinitions.Add(New RowDefinition)
            G1.RowDefinitions.Add(New RowDefinition)
            Dim bK As Int32
            bK = iRow
            Grid.SetRow(G1, 2)
            ' Team 0 goes in column 0 and team 1 in column 2, leaving column 1 for the "@".
            For Str = 0 To 1
                Dim WM As String
                WM = fGetTeamLogo(glScheduleDB(BOX).Team(Str))
                If WM <> "" Then
                    AddGridImage(glUserPath & "pictures\logos\" & WM, G1, 0, 0 + (Str * 2), 1, 1, False, glSeasonW.ActualHeight / 14)
                End If

                AddGridTB(G1, Trim(fGetNameT(glScheduleDB(BOX).Team(Str))), Brushes.Black, 1, 0 + (Str * 2), "CB", mFont)

            Next


            AddGridTB(G1, "@", New SolidColorBrush(GetTeamColor(glData.Team, 2)), 0, 1, "CB_", 20)

            g.Children.Add(G1)
            G1 = New Grid
            Grid.SetRow(G1, 3)
            g.Children.Add(G1)
            Dim cH As Int32
            Dim cI As Int32
            For Str = 0 To 1
                G1.RowDefinitions.Add(New RowDefinition)
            Next
            G1.RowDefinitions.Add(New RowDefinition)
            G1.RowDefinitions.Add(New RowDefinition)
            G1.RowDefinitions.Add(New RowDefinition)
            G1.RowDefinitions.Add(New RowDefinition)

            Dim sP As String()
            ' Fourteen headings fill columns 0 to 13: a blank over the team names, innings 1 to 9,
            ' "x" for extra innings, then R, H and E.
            sP = Split("*1*2*3*4*5*6*7*8*9*x*R*H*E", "*", -1)
            For Str = 0 To UBound(sP)
                AddGridTB(G1, sP(Str), Brushes.Black, 0, Str, "RB", mFont)
            Next


            ' Sixteen columns in all, with the name column widened to 2.2 stars and column 14
            ' narrowed to 0.2.
            For Str = 0 To 14
                G1.ColumnDefinitions.Add(New ColumnDefinition)
            Next
            G1.ColumnDefinitions(0).Width = New GridLength(2.2, GridUnitType.Star)
            G1.ColumnDefinitions(14).Width = New GridLength(0.2, GridUnitType.Star)
            G1.ColumnDefinitions.Add(New ColumnDefinition)

            Dim g1T As c_ScheduleDB
            g1T = glScheduleDB(BOX)
            Dim I As Int32
            For Str = 0 To 1
                Dim cR As Int32

                cR = 0
                I = g1T.Team(Str)

                AddGridTB(G1, Trim(glTeamsDB(I).sName), Brushes.Black, Str + 1, 0, "LBD", mFont)
                ' Each of the first nine innings is printed and summed, so the extra-inning column
                ' can be derived from the total.
                For z = 1 To 9
                    AddGridTB(G1, Format(g1T.Score(z, Str), ""), Brushes.Black, Str + 1, z, "R", mFont)
                    cR = cR + g1T.Score(z, Str)
                Next
                ' Extra innings are folded into the "x" column as total runs minus the first nine.
                ' For example, a total of 5 with 4 in innings 1 to 9 shows 1.
                If g1T.inn > 9 Then
                    AddGridTB(G1, Format((g1T.Score(0, Str) - cR), ""), Brushes.Black, Str + 1, 10, "R", mFont)
                End If
                AddGridTB(G1, Format(g1T.Score(0, Str), ""), Brushes.Black, Str + 1, 11, "RB", mFont)
                AddGridTB(G1, Format(g1T.Hits(Str), ""), Brushes.Black, Str + 1, 12, "RB", mFont)
                AddGridTB(G1, Format(g1T.Errors(Str), ""), Brushes.Black, Str + 1, 13, "RB", mFont)
            Next

            Dim s1 As String

            s1 = ""
            ' Builds one decisions line. The winner's record shows only when WPWin is above 0, the
            ' loser's only when LPLoss is above 0, and the save count only when SPS is above 0.
            If g1T.WP > 0 Then
                s1 = "W: " & glUIDDB(g1T.WP).fName
                If g1T.WPWin > 0 Then
                    s1 = s1 + " (" & Format(g1T.WPWin, "") & "-" & Format(g1T.WPLoss, "") & ")    "
                End If
            End If

            If g1T.LP > 0 Then
                s1 = s1 + " L: " & glUIDDB(g1T.LP).fName
                If g1T.LPLoss > 0 Then
                    s1 = s1 + " (" & Format(g1T.LPWin, "") & "-" & Format(g1T.LPLoss, "") & ")    "
                End If
            End If

            If g1T.sP > 0 Then
                s1 = s1 + "SV: " & glUIDDB(g1T.sP).fName
                If g1T.SPS > 0 Then
                    s1 = s1 + " (" & Format(g1T.SPS, "") & ")"
                End If
            End If

            ' The decisions line spans all 17 columns, wraps, is italic, and is indented from the
            ' left and the top.
            AddGridTB(G1, s1, Brushes.Black, 3, 0, "LDIT.", mFont, 1, 17)
            If g1T.HRString <> "" Then
                AddGridTB(G1, g1T.HRString, Brushes.Black, 4, 0, "LDI.", mFont, 1, 17)
            End If
            ' "*" wires BoxClickT and "U" underlines the text. The tag is the schedule index as
            ' text, which BoxClickT turns back into a number.
            AddGridTB(G1, "Boxscore", Brushes.Black, 5, 0, "CI*U", mFont, 1, 17, Format(BOX))

            g1T = Nothing
        End If

        W = Nothing
        ' The heading band is added last with no row set, so it sits in row 0 above the rest.
        g.Children.Add(bdr)

        Return g

    End Function

    ''' <summary>
    ''' Builds the "Next Game" card: date, park, both teams with logos, and each side's scheduled
    ''' starter with photo, hand, the two figures from GetSchedulePitcher, and a two-decimal number.
    ''' It also records the chosen game in mNG for ShowTeamSummary.
    ''' </summary>
    Public Function ShowTeamSummary_NextGame() As Grid
        Dim g As Grid
        Dim G1 As Grid
        Dim G3 As Grid
        Dim A As Decimal
        Dim R As RowDefinition
        Dim T As TextBlock
        Dim C As ColumnDefinition
        Dim bdr As Border
        Dim sFileName As String
        Dim Y As Int32
        Dim p As Int32
        Dim r1 As Int32
        Dim S As String
        Dim K As Int32
        Dim WL(,) As Int32
        Dim Y1 As Int32
        Dim WCW As Int32
        Dim WGB As Decimal
        Dim Cl As String
        Dim iG As Int32
        Dim sCnt As String
        Dim TB As TextBox
        Dim GC As ColumnDefinition
        Dim GB As Int32
        Dim GB1 As Int32
        Dim BOX As Int32
        Dim iRow As Int32
        Dim iWc As Int32
        Dim sScr(,) As Int32
        Dim iCnt As Int32
        Dim iH As Int32
        iRow = glSeasonW.ActualHeight / 40
        g = New Grid
        g.Background = New SolidColorBrush(Colors.White)
        g.Background.Opacity = 0.5

        Dim R3 As RowDefinition
        For Y = 1 To 5
            R3 = New RowDefinition
            g.RowDefinitions.Add(R3)
        Next
        g.ColumnDefinitions.Add(New ColumnDefinition)
        bdr = New Border
        bdr.Background = New SolidColorBrush(GetTeamColor(glData.Team, 2))
        G3 = New Grid
        G3.ColumnDefinitions.Add(New ColumnDefinition)
        G3.ColumnDefinitions.Add(New ColumnDefinition)
        AddGridTB(G3, "Next Game", New SolidColorBrush(GetTeamColor(glData.Team, 1)), 0, 0, "LBD", mFont + 2)
        bdr.Child = G3

        Dim W As c_TeamsDB
        W = glTeamsDB(glData.Team)

        ' The next game is the one after the games already decided: a 40-35-1 record looks up
        ' entry 77 of the team's list. Any position above 199 is treated as no next game.
        BOX = glStandingsDB(glData.Team).W + glStandingsDB(glData.Team).L + glStandingsDB(glData.Team).T + 1
        If BOX > (199) Then
            BOX = 0
        Else
            ' A 0 entry in the team's list at that position also leaves BOX at 0, meaning no next
            ' game.
            BOX = (glTeamGamesDB(glData.Team).Games(BOX))
        End If

        ' In an exhibition or the playoffs the earliest unarchived, non-cancelled game involving
        ' the team in schedule order is used; Exit For stops at the first one.
        If glSeasonOptions.Exhibition = True Or glMiscDB.Playoff Then
            BOX = 0
            For S1 = 1 To glScheduleDB.Count - 1
                With glScheduleDB(S1)
                    If .Archived = False And .Cancelled = False Then
                        If .Team(0) = glData.Team Or .Team(1) = glData.Team Then
                            BOX = S1
                            Exit For
                        End If
                    End If
                End With
            Next
        End If

        ' mNG is written on every call, including 0, so the opponent panel never uses a game from
        ' an earlier redraw.
        mNG = BOX

        If BOX = 0 Then
            AddGridTB(g, "Schedule Completed", Brushes.Black, 1, 0, "CB", mFont + 2, 1, 2)
            ' With no game left, the card is collapsed, and ShowTeamSummary adds no opponent panel
            ' because mNG is 0.
            g.Visibility = Windows.Visibility.Collapsed
        Else

            AddGridTB(G3, fGetScheduleDateText(BOX), New SolidColorBrush(GetTeamColor(glData.Team, 1)), 0, 1, "RBd", mFont)
            Dim iH1 As Int32
            iH1 = glTeamsDB(glScheduleDB(BOX).Team(1)).Park
            ' As on the last-game card, the park defaults to Team(1)'s home park unless the game
            ' sets one.
            If glScheduleDB(BOX).GamePark > 0 Then iH1 = glScheduleDB(BOX).GamePark

            AddGridTB(g, Trim(glParkDB(iH1).Pname(0)), New SolidColorBrush(GetTeamColor(glData.Team, 2)), 1, 0, "RBd", mFont)


            G1 = New Grid
            G1.Margin = New Thickness(10)
            G1.ColumnDefinitions.Add(New ColumnDefinition)
            G1.ColumnDefinitions.Add(New ColumnDefinition)
            G1.ColumnDefinitions.Add(New ColumnDefinition)

            G1.RowDefinitions.Add(New RowDefinition)
            G1.RowDefinitions.Add(New RowDefinition)
            G1.RowDefinitions.Add(New RowDefinition)
            G1.RowDefinitions.Add(New RowDefinition)
            G1.RowDefinitions.Add(New RowDefinition)
            G1.RowDefinitions.Add(New RowDefinition)
            G1.RowDefinitions.Add(New RowDefinition)
            Dim bK As Int32
            bK = iRow
            Grid.SetRow(G1, 2)
            For Str = 0 To 1
                Dim WM As String
                WM = fGetTeamLogo(glScheduleDB(BOX).Team(Str))
                If WM <> "" Then
                    AddGridImage(glUserPath & "pictures\logos\" & WM, G1, 0, 0 + (Str * 2), 1, 1, False, glSeasonW.ActualHeight / 14)
                End If

                AddGridTB(G1, Trim(fGetNameT(glScheduleDB(BOX).Team(Str))), Brushes.Black, 1, 0 + (Str * 2), "CB", mFont)


                Dim SPitch(3) As Single
                ' GetSchedulePitcher fills SPitch for side Str of game BOX. Entry 0 indexes
                ' glPitchersDB, entries 1 and 2 are shown as "a-b", and entry 3 is shown with two
                ' decimals. A 0 in entry 0 leaves that side's starter rows empty.
                GetSchedulePitcher(Str, SPitch, BOX)
                If SPitch(0) > 0 Then
                    Dim sT As String
                    sT = fGetPPic(glPitchersDB(SPitch(0)).UID, glScheduleDB(BOX).Team(Str))
                    If sT <> "" Then
                        AddGridImage(sT, G1, 2, 0 + (Str * 2), 1, 1, False, glSeasonW.ActualHeight / 12)
                    End If
                    AddGridTB(G1, Trim(glPitchersDB(SPitch(0)).cName), Brushes.Black, 3, 0 + (Str * 2), "C", mFont)
                    AddGridTB(G1, Trim(glPitchersDB(SPitch(0)).sName), Brushes.Black, 4, 0 + (Str * 2), "CB", mFont)
                    Dim T1 As String
                    T1 = "LHP"
                    ' The hand label is "RHP" when Throws is 1 and "LHP" otherwise. Switch set to
                    ' True overrides both with "SWITCH".
                    If glPitchersDB(SPitch(0)).Throws = 1 Then T1 = "RHP"
                    If glPitchersDB(SPitch(0)).Switch = True Then T1 = "SWITCH"
                    AddGridTB(G1, T1 & " (" & Format(SPitch(1), "") & "-" & Format(SPitch(2), "") & ")", Brushes.Black, 5, 0 + (Str * 2), "CB", mFont)
                    AddGridTB(G1, Format(SPitch(3), "#0.00"), Brushes.Black, 6, 0 + (Str * 2), "C", mFont)
                End If

            Next

            ' The "@" is large and centred between the two teams, with "_" adding a bottom margin
            ' of 10.
            AddGridTB(G1, "@", Brushes.Black, 0, 1, "CB_", 20)

            g.Children.Add(G1)

        End If



        W = Nothing
        g.Children.Add(bdr)
        Return g
    End Function

    ''' <summary>
    ''' Opens a box score from a clicked cell whose Tag holds the schedule index. It empties glGA
    ''' and glGame and seeds each with one fresh entry at index 0 before loading. It sets RTSGame to
    ''' 0 and BoxScreen to 4, loads the game, then shows menu 99.
    ''' </summary>
    Sub BoxClickT(sender As Object, e As MouseButtonEventArgs)
        Dim iB As Int32
        Dim clr As Object
        clr = CType(sender, FrameworkElement).Tag
        glGA.Clear()
        glGame.Clear()
        glGA.Add(New c_GA)
        glGame.Add(New c_Game)
        glData.RTSGame = 0
        glData.BoxScreen = 4

        ' A game still in progress is loaded with LoadGame; a finished one goes through fLoad_GA.
        ' Val turns the tag "123" into 123.
        If glScheduleDB(Val(clr)).inProgress = True Then
            LoadGame(Val(clr))
        Else
            fLoad_GA(Val(clr))
        End If
        ShowMainMenu(99)
    End Sub

    ''' <summary>
    ''' Creates a TextBlock, places it with the Grid attached properties, then applies each
    ''' character of note in order. Later codes override earlier ones for the same property, so "LR"
    ''' ends right-aligned. Several codes wire MouseDown handlers, and the ones for Y, Z, X, Q and M
    ''' are wired only when glData.AP is False. A "," or "=" in note wraps the text in a border that
    ''' goes into the grid in its place.
    ''' </summary>
    Public Sub AddGridTB(ByVal g As Grid, ByVal Text As String, ByVal brush As Brush, ByVal row As Int32, ByVal col As Int32, ByVal note As String, Optional ByVal size As Int32 = 12, Optional ByVal RowSpan As Int32 = 1, Optional ByVal ColSpan As Int32 = 1, Optional ByVal Tag As String = "", Optional Tip As String = "")
        Dim T As New TextBlock
        Dim iMargin As Int32()
        Dim sNote As String

        T.Foreground = brush
        T.Background = Brushes.Transparent
        T.FontSize = GetFontSize(size)
        T.Text = Text
        T.TextWrapping = TextWrapping.NoWrap
        T.TextTrimming = TextTrimming.None
        T.VerticalAlignment = VerticalAlignment.Center
        T.Tag = Tag

        ' The text's own grid position is set here in case it is added directly; when it is
        ' wrapped, the border below gets the same values because the border is what sits in the
        ' grid.
        Grid.SetColumnSpan(T, ColSpan)
        Grid.SetColumn(T, col)
        Grid.SetRowSpan(T, RowSpan)
        Grid.SetRow(T, row)

        ' ReDim gives slots 0 to 4 all at zero. Slots 1 to 4 hold left, top, right and bottom, and
        ' slot 0 is not used.
        ReDim iMargin(4)
        For z = 1 To Len(note)
            sNote = Mid(note, z, 1)
            Select Case sNote
                Case "9" 'pad the right margin
                    ' "9" sets the margin at once. Any later margin code replaces it, because the
                    ' margin set after the loop is a new Thickness.
                    T.Margin = New Thickness(0, 0, GetThickness(20), 0)
                Case "^"
                    T.VerticalAlignment = VerticalAlignment.Top
                Case "v"
                    T.VerticalAlignment = VerticalAlignment.Bottom
                Case "L"
                    T.TextAlignment = TextAlignment.Left
                Case "R"
                    T.TextAlignment = TextAlignment.Right
                Case "C"
                    T.TextAlignment = TextAlignment.Center
                Case "B"
                    T.FontWeight = FontWeights.Bold
                Case "I"
                    T.FontStyle = FontStyles.Italic
                Case "P"
                    T.VerticalAlignment = VerticalAlignment.Top
                    ' "P" moves the text to the top and uses two points less than size before
                    ' scaling.
                    T.FontSize = GetFontSize(size - 2)
                Case "."
                    T.TextWrapping = TextWrapping.Wrap
                Case "2"
                    ' "2" and "6" set all four sides, while "5", "D", "_", "d" and "T" set one
                    ' side each. For example, "2D" gives left 15 and 2 elsewhere, but "D2" gives 2
                    ' on every side.
                    iMargin(1) = 2
                    iMargin(2) = 2
                    iMargin(3) = 2
                    iMargin(4) = 2
                Case "6"
                    iMargin(1) = 6
                    iMargin(2) = 6
                    iMargin(3) = 6
                    iMargin(4) = 6
                Case "5"
                    iMargin(1) = 5
                Case "D" 'indent from left
                    iMargin(1) = 15
                Case "_" 'indent from bottom
                    iMargin(4) = 10
                Case "d" 'indent from right
                    iMargin(3) = 15
                Case "T" 'indent from top
                    iMargin(2) = 10
                Case "U"
                    T.TextDecorations = TextDecorations.Underline
                    'add game clicks.
                Case "*"
                    ' Clicking opens the box score of the schedule index held in Tag.
                    AddHandler T.MouseDown, AddressOf BoxClickT
                Case "["
                    AddHandler T.MouseDown, AddressOf Lineup_Sort
                Case ":"
                    T.TextDecorations = TextDecorations.Underline
                    T.FontStyle = FontStyles.Italic
                    ' ":" both styles the text as a link (underlined, italic) and wires the
                    ' playoff edit handler.
                    AddHandler T.MouseDown, AddressOf Playoff_Edit
                Case "E" 'Enc individual player (team rosters)
                    AddHandler T.MouseDown, AddressOf OnEncSeason_Click
                Case "F" 'Enc individual player (team rosters)
                    AddHandler T.MouseDown, AddressOf OnEncUpdateSeason_Click
                Case "]" 'sort rotation
                    AddHandler T.MouseDown, AddressOf Rotation_Sort
                Case "$" 'sort bat profile
                    AddHandler T.MouseDown, AddressOf BatProfile_Sort
                Case "%" 'sort infield profile
                    AddHandler T.MouseDown, AddressOf InfieldProfile_Sort
                Case "#" 'Game lineups click
                    AddHandler T.MouseDown, AddressOf Lineup_Select
                Case "!" 'sort roster
                    AddHandler T.MouseDown, AddressOf Stats_Sort
                Case "£"  'select player for AI.
                    AddHandler T.MouseDown, AddressOf AP_Game
                Case "@"
                    AddHandler T.MouseDown, AddressOf OnSeason_Click
                Case ";"

                Case "Y"
                    ' These navigation links are left inert, with no handler and no hand cursor,
                    ' when glData.AP is True.
                    If glData.AP = False Then
                        AddHandler T.MouseDown, AddressOf TeamNewClick
                        T.Cursor = Cursors.Hand
                    End If
                Case "Z"
                    If glData.AP = False Then
                        AddHandler T.MouseDown, AddressOf PlayerNewClick
                        T.Cursor = Cursors.Hand
                    End If
                Case "X"
                    If glData.AP = False Then
                        AddHandler T.MouseDown, AddressOf BoxNewClick
                        T.Cursor = Cursors.Hand
                    End If
                Case "Q"
                    If glData.AP = False Then
                        AddHandler T.MouseDown, AddressOf TeamScheduleClick
                        T.Cursor = Cursors.Hand
                    End If
                Case "\" 'shaded text
                    T.Opacity = 0.6
                Case "," 'dark red text
                    ' "," also causes the dark red rounded border added after the loop.
                    T.Foreground = Brushes.DarkRed
                Case "?"
                    AddHandler T.MouseDown, AddressOf Score_Batting_Click
                Case "A"
                    AddHandler T.MouseDown, AddressOf EncBox_Click
                    T.Cursor = Cursors.Hand
                Case "/"
                    AddHandler T.MouseDown, AddressOf Score_Pitching_Click
                Case "<"
                    AddHandler T.MouseDown, AddressOf ImportDir
                Case ">"
                    AddHandler T.MouseDown, AddressOf ExportDir
                Case "M"
                    If glData.AP = False Then
                        AddHandler T.MouseDown, AddressOf TeamLink
                        T.Cursor = Cursors.Hand
                    End If
            End Select
        Next

        ' In the encyclopedia with the typewriter option on, the embedded typewriter font replaces
        ' the family. Size becomes size + 1 scaled, overriding any "P" reduction.
        If glData.Encyclopedia = True And glEncUserOptions.Typewriter = True Then
            T.FontFamily = New FontFamily(New Uri("pack://application:,,,/Fonts/"), "./#Veteran Typewriter")
            T.FontSize = GetFontSize(size + 1)
        End If

        ' The collected margins are applied only when at least one is nonzero, so an unmarked note
        ' keeps the margin set by "9" or the default.
        If iMargin(1) + iMargin(2) + iMargin(3) + iMargin(4) > 0 Then T.Margin = New Thickness(iMargin(1), iMargin(2), iMargin(3), iMargin(4))


        ' InStr is 1-based and returns 0 when the character is absent, so any position of "," in
        ' note triggers the border.
        Dim s As Int32
        s = InStr(note, ",")
        If s > 0 Then
            Dim bdr As Border
            bdr = New Border
            bdr.Background = Brushes.Transparent
            bdr.BorderBrush = Brushes.DarkRed
            bdr.BorderThickness = New Thickness(2)
            bdr.CornerRadius = New CornerRadius(10)
            bdr.VerticalAlignment = VerticalAlignment.Stretch
            bdr.HorizontalAlignment = HorizontalAlignment.Stretch
            Grid.SetColumnSpan(bdr, ColSpan)
            Grid.SetColumn(bdr, col)
            Grid.SetRowSpan(bdr, RowSpan)
            Grid.SetRow(bdr, row)
            bdr.Child = T

            bdr.Margin = New Thickness(2, 0, 2, 0)
            g.Children.Add(bdr)
        Else
            ' "=" gives a thin black, left-aligned box one eighth of the window width wide, offset
            ' by one unit from the top.
            s = InStr(note, "=")
            If s > 0 Then
                Dim bdr As Border
                bdr = New Border
                bdr.Background = Brushes.Transparent
                bdr.BorderBrush = Brushes.Black
                bdr.BorderThickness = New Thickness(1)
                bdr.CornerRadius = New CornerRadius(2)
                bdr.VerticalAlignment = VerticalAlignment.Stretch
                bdr.HorizontalAlignment = HorizontalAlignment.Left
                bdr.SnapsToDevicePixels = True
                bdr.Width = glSeasonW.ActualWidth / 8
                Grid.SetColumnSpan(bdr, ColSpan)
                Grid.SetColumn(bdr, col)
                Grid.SetRowSpan(bdr, RowSpan)
                Grid.SetRow(bdr, row)
                bdr.Child = T

                bdr.Margin = New Thickness(2, 1, 2, 0)
                g.Children.Add(bdr)
            Else
                g.Children.Add(T)
            End If
        End If

        ' Tooltips are added only when Tip is non-empty and the user option is on. Any exception
        ' from building the tooltip is swallowed so the cell is still shown.
        If Tip <> "" Then
            Try
                If glUserOptions.ToolTips = True Then T.ToolTip = GetToolTipNew(Tip)

            Catch
            End Try
        End If

    End Sub

    ''' <summary>
    ''' Reads a Tag of the form "from:id". The part before the colon becomes glData.TeamFrom and the
    ''' part after becomes ForceTID, then menu 4 is shown. A tag without a colon has no second part,
    ''' and reading it throws IndexOutOfRangeException.
    ''' </summary>
    Sub TeamNewClick(sender As Object, e As MouseButtonEventArgs)
        Dim iB As Int32
        Dim clr As Object
        clr = CType(sender, FrameworkElement).Tag
        Dim s1 as String()
        s1 = Split(clr, ":")

        glData.ForceTID = Val(s1(1))
        glData.TeamFrom = Val(s1(0))

        ShowMainMenu(4)
    End Sub

    ''' <summary>
    ''' Same "from:id" tag as TeamNewClick, setting PlayerFrom and ForcePID before showing menu 5.
    ''' The leader cards use tag "4:0057", giving PlayerFrom 4 and player 57.
    ''' </summary>
    Sub PlayerNewClick(sender As Object, e As MouseButtonEventArgs)
        Dim iB As Int32
        Dim clr As Object
        clr = CType(sender, FrameworkElement).Tag
        Dim s1 as String()

        s1 = Split(clr, ":")

        glData.ForcePID = Val(s1(1))
        glData.PlayerFrom = Val(s1(0))


        ' Origin 4 also records the current team as PlayerTeam, so the player screen opened from a
        ' team card knows which team it came from.
        If glData.PlayerFrom = 4 Then
            glData.PlayerTeam = glData.Team
        End If

        ShowMainMenu(5)
    End Sub

    ''' <summary>
    ''' Canvas version of AddGridTB. The text is placed at pixel position row (top) and col (left)
    ''' with a fixed width colW, and it supports a smaller set of note codes with no border
    ''' wrapping.
    ''' </summary>
    Public Sub AddCnvTB(ByVal g As Canvas, ByVal Text As String, ByVal brush As Brush, ByVal row As Single, ByVal col As Single, ByVal note As String, ByVal colW As Single, Optional ByVal size As Int32 = 12, Optional ByVal RowSpan As Int32 = 1, Optional ByVal ColSpan As Int32 = 1, Optional ByVal Tag As String = "", Optional Tip As String = "")
        Dim T As New TextBlock
        Dim iMargin As Int32()
        Dim sNote As String

        T.Foreground = brush
        T.Background = Brushes.Transparent
        T.FontSize = GetFontSize(size)
        T.Text = Text
        T.TextWrapping = TextWrapping.NoWrap
        T.TextTrimming = TextTrimming.None
        T.VerticalAlignment = VerticalAlignment.Center
        T.Tag = Tag
        T.Width = colW

        ReDim iMargin(4)
        For z = 1 To Len(note)
            sNote = Mid(note, z, 1)
            Select Case sNote
                Case "L"
                    T.TextAlignment = TextAlignment.Left
                Case "R"
                    T.TextAlignment = TextAlignment.Right
                Case "C"
                    T.TextAlignment = TextAlignment.Center
                Case "B"
                    T.FontWeight = FontWeights.Bold
                Case "I"
                    T.FontStyle = FontStyles.Italic
                Case "P"
                    T.VerticalAlignment = VerticalAlignment.Top
                    T.FontSize = GetFontSize(size - 2)
                Case "."
                    T.TextWrapping = TextWrapping.Wrap
                Case "2"
                    iMargin(1) = 2
                    iMargin(2) = 2
                    iMargin(3) = 2
                    iMargin(4) = 2
                Case "6"
                    iMargin(1) = 6
                    iMargin(2) = 6
                    iMargin(3) = 6
                    iMargin(4) = 6
                Case "D" 'indent from left
                    iMargin(1) = 15
                Case "_" 'indent from bottom
                    iMargin(4) = 10
                Case "d" 'indent from right
                    iMargin(3) = 15
                Case "T" 'indent from top
                    iMargin(2) = 10
                Case "["
                    AddHandler T.MouseDown, AddressOf Lineup_Sort
                Case "]" 'sort rotation
                    AddHandler T.MouseDown, AddressOf Rotation_Sort
                Case "#" 'Game lineups click
                    AddHandler T.MouseDown, AddressOf Lineup_Select
                Case "!" 'sort roster
                    AddHandler T.MouseDown, AddressOf Stats_Sort
                Case "£"  'select player for AI.
                    AddHandler T.MouseDown, AddressOf AP_Game
                Case "@"
                    AddHandler T.MouseDown, AddressOf OnSeason_Click
                Case "\" 'shaded text
                    T.Opacity = 0.6
                Case "," 'dark red text
                    T.Foreground = Brushes.DarkRed
                Case "?"
                    AddHandler T.MouseDown, AddressOf Score_Batting_Click
                Case "/"
                    AddHandler T.MouseDown, AddressOf Score_Pitching_Click
            End Select
        Next

        Canvas.SetTop(T, row)
        Canvas.SetLeft(T, col)
        ' The margin is always assigned here, even when every side is zero, unlike the grid
        ' version.
        T.Margin = New Thickness(iMargin(1), iMargin(2), iMargin(3), iMargin(4))
        g.Children.Add(T)

        If Tip <> "" Then
            Try
                If glUserOptions.ToolTips = True Then T.ToolTip = GetToolTipNew(Tip)
            Catch
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Adds a centred horizontal pair to one grid cell: Text, then text1 in bold at three points
    ''' smaller. With "#" in Note, the panel and both text blocks get Lineup_Select and the same
    ''' tag, so the handler can read the tag from whichever element raised the event.
    ''' </summary>
    Public Sub AddGridTBx(g As Grid, Text As String, text1 As String, ByVal brush As Brush, ByVal row As Int32, ByVal col As Int32, ByVal Font As Int32, Optional Note As String = "", Optional tag As String = "")
        Dim SP As New StackPanel
        SP.Tag = tag
        If InStr(Note, "#") <> 0 Then AddHandler SP.MouseDown, AddressOf Lineup_Select
        SP.Orientation = Orientation.Horizontal
        Grid.SetRow(SP, row)
        SP.HorizontalAlignment = HorizontalAlignment.Center
        Grid.SetColumn(SP, col)
        g.Children.Add(SP)
        Dim t1 As TextBlock
        t1 = New TextBlock
        t1.Foreground = brush
        t1.Background = Brushes.Transparent
        t1.FontSize = GetFontSize(Font)
        t1.Text = Text
        t1.Tag = tag
        If InStr(Note, "#") <> 0 Then AddHandler t1.MouseDown, AddressOf Lineup_Select
        t1.Margin = New Thickness(0, 0, 2, 0)
        t1.TextAlignment = TextAlignment.Right
        t1.TextWrapping = TextWrapping.Wrap
        t1.VerticalAlignment = VerticalAlignment.Center

        SP.Children.Add(t1)
        t1 = New TextBlock
        t1.Foreground = brush
        t1.Background = Brushes.Transparent
        t1.FontSize = GetFontSize(Font - 3)
        ' text1 must be numeric because CDbl converts it; text that is not a number throws
        ' InvalidCastException. A value of 0 becomes a space, so nothing shows next to the main
        ' text.
        If CDbl(text1) = 0 Then text1 = " "
        t1.Text = text1
        t1.FontWeight = FontWeights.Bold
        t1.VerticalAlignment = VerticalAlignment.Top
        t1.TextAlignment = TextAlignment.Left
        t1.TextWrapping = TextWrapping.Wrap
        t1.VerticalAlignment = VerticalAlignment.Center
        t1.Tag = tag
        If InStr(Note, "#") <> 0 Then AddHandler t1.MouseDown, AddressOf Lineup_Select
        SP.Children.Add(t1)
    End Sub

    ''' <summary>
    ''' Refills the team combo in the order of glTeamSort, with each item's Tag holding the team id
    ''' as text. It selects the item for glData.Team or glData.ForceTID; when both match different
    ''' items, the one later in the sort order is selected.
    ''' </summary>
    Public Sub AddTeamCombo()
        ' NoNo is True while the items are rebuilt and the selection set, and it is cleared at the
        ' end, so code that reads it can tell these changes come from here.
        glData.NoNo = True
        With glSeasonW
            Dim cbItem As ComboBoxItem
            Dim selT As Int32
            selT = 0
            .cmbTTeam.Items.Clear()
            .FontSize = GetFontSize(10)
            For z = 1 To glTeamsDB.Count - 1
                cbItem = New ComboBoxItem
                cbItem.Content = Trim(fGetNameT(glTeamSort(z)))
                ' Items are 0-based while glTeamSort is read from 1, hence z - 1.
                If glData.Team = glTeamSort(z) Then selT = z - 1
                If glData.ForceTID = glTeamSort(z) Then selT = z - 1
                cbItem.Tag = Format(glTeamSort(z))
                .FontSize = GetFontSize(10)
                .cmbTTeam.Items.Add(cbItem)
            Next
            .cmbTTeam.Margin = New Thickness(GetFontSize(5), 0, GetFontSize(5), 0)
            .cmbTTeam.IsEnabled = True
            .cmbTTeam.SelectedIndex = selT
        End With
        glData.NoNo = False
    End Sub

End Module
