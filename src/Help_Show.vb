' Runs the in-app help screen. ShowHelp hides the screen the user came from (chosen by
' glData.HelpFrom through OpenCloseHelp), styles the help panel and points glData.rtbHelp at its
' rich text box. It then builds the title menu. Each rebuild of the title menu rebuilds the
' chapter menu, and each chapter rebuild calls Showhelpfile, so a title or chapter click always
' ends with the matching RTF file loaded. The shared state is glData.HelpMain (selected title),
' glData.HelpChapter (selected chapter, 1-based) and glData.rtbHelp. Help_Close undoes
' OpenCloseHelp and collapses the panel.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports System.Windows.Media

''' <summary>
''' Module-level routines share no fields of their own; all state they read or write lives in
''' glData, glUserOptions and the window glSeasonW.
''' </summary>
Module Help_Show


    '*********** Start of Help Section ***********************************

    '********************************************************************************************
    'This routine is called when help is selected on the screen
    '********************************************************************************************
    Public Sub ShowHelp()


        'see where we came from...
        OpenCloseHelp(True)

        ' OpenCloseHelp must run first so the origin screens and background are cleared before the
        ' help panel is dressed and shown.
        glSeasonW.lblhelpmainName.Content = "PC Replay Baseball Help Screen"

        ' Start point (0,0) and end point (1,0) give a horizontal gradient, DarkRed on the left
        ' fading to White on the right, in the brush's default relative coordinates.
        Dim br As New System.Windows.Point
        Dim st As New System.Windows.Point
        br.X = 0
        br.Y = 0
        st.X = 1
        st.Y = 0
        glSeasonW.bdrhelpmain.Background = New System.Windows.Media.LinearGradientBrush(Colors.DarkRed, Colors.White, br, st)

        'add the logo
        Dim imgLogo As New System.Windows.Media.Imaging.BitmapImage(New Uri(glPath & "pictures\replay.png"))
        ' The logo scales with the window: a 1000-pixel-high window caps it at 40 pixels.
        glSeasonW.imghelpmainLogo.MaxHeight = glSeasonW.ActualHeight / 25
        glSeasonW.imghelpmainLogo.Source = imgLogo

        'add the RTF (rich text) to the screen
        glData.rtbHelp = glSeasonW.rtbhelpmain

        'Add the stack panels for Title and Chapter
        'these stack panels add the appropriate borders to the systems based on selection
        ShowMainHelpMenu(glSeasonW.stk_help_main)

        'bring up the screen
        glSeasonW.dp_help_main.Visibility = Windows.Visibility.Visible

        ' Clearing the override returns the pointer to each element's own cursor, ending any wait
        ' cursor set before help was opened.
        Mouse.OverrideCursor = Nothing

    End Sub

    '********************************************************************************************
    'This routine hides the appropriate screens
    '********************************************************************************************
    Public Sub OpenCloseHelp(ByVal bOpen As Boolean)

        ' nTmp is assigned straight to Visibility, where 0 is Visible and 2 is Collapsed. Opening
        ' (bOpen True) therefore collapses the origin panels, and closing makes them visible again
        ' with the same code.
        Dim nTmp As Integer = 0
        ' The colon puts both statements under the If, so the blank background is set only when
        ' opening.
        If bOpen Then nTmp = 2 : Display_Menu.SetBlankBackground()

        'hide all other screens based on where we came from
        Select Case glData.HelpFrom
            ' Each case names the panels that make up one origin screen; the same list is used to
            ' hide and to restore them. A HelpFrom value with no case, such as 3, changes no
            ' panel.
            Case Is = 1
                glSeasonW.dp_mnumain.Visibility = nTmp
                ' This panel is reached by name at run time rather than through a direct field, so
                ' the assignment is late-bound.
                glSeasonW.FindName("dp_menumain1").visibility = nTmp
                ' The graphical background removed on open is put back only when returning to this
                ' screen.
                If bOpen = False Then Display_Menu.SetGraphicalBackground()
            Case Is = 2
                glSeasonW.dp_Create_Exhibition.Visibility = nTmp
                glSeasonW.dp_mnumain.Visibility = nTmp
            Case Is = 4
                glSeasonW.dp_Options.Visibility = nTmp
                glSeasonW.dp_mnusummary.Visibility = nTmp
            Case Is = 5
                glSeasonW.dp_menu1.Visibility = nTmp
                glSeasonW.dp_mnusummary.Visibility = nTmp
                ' The background is restored on the way back only when the user has the graphical
                ' schedule turned on.
                If bOpen = False Then 'going back
                    If glUserOptions.GraphicalSchedule = True Then
                        Display_Menu.SetGraphicalBackground()
                    End If
                End If
            Case Is = 6
                glSeasonW.dp_menu2.Visibility = nTmp
                glSeasonW.dp_mnusummary.Visibility = nTmp
            Case Is = 7
                glSeasonW.dp_menu3.Visibility = nTmp
                glSeasonW.dp_mnusummary.Visibility = nTmp
            Case Is = 8
                glSeasonW.dp_menu12.Visibility = nTmp
                glSeasonW.dp_mnusummary.Visibility = nTmp
            Case Is = 9
                glSeasonW.dp_menu8.Visibility = nTmp
                glSeasonW.dp_mnusummary.Visibility = nTmp
            Case Is = 10
                glSeasonW.dp_menu11.Visibility = nTmp
                glSeasonW.dp_mnusummary.Visibility = nTmp
            Case Is = 11
                glSeasonW.dp_menu5.Visibility = nTmp
                glSeasonW.dp_mnusummary.Visibility = nTmp
            Case Is = 12
                glSeasonW.dp_menu10.Visibility = nTmp
                glSeasonW.dp_mnusummary.Visibility = nTmp
            Case Is = 13
                glSeasonW.dp_menu4.Visibility = nTmp
                glSeasonW.dp_mnusummary.Visibility = nTmp
            Case Is = 14
                glSeasonW.dp_stadium.Visibility = nTmp
                glSeasonW.dp_mnustadium.Visibility = nTmp
                ' On return, the stadium background of glData.LastPark is reloaded into dp_main,
                ' but only when glData.ToOptions is 0.
                If bOpen = False Then
                    If glData.ToOptions = 0 Then
                        LoadBackground(glData.LastPark, glSeasonW.dp_main)
                    End If
                End If
            Case Is = 15
                glSeasonW.dp_Draft.Visibility = nTmp
                glSeasonW.dp_mnumain.Visibility = nTmp
        End Select

    End Sub
    '********************************************************************************************
    'This routine closes the help menu which effectively "going back"
    '********************************************************************************************
    Public Sub Help_Close()

        ' The origin screen is restored before the help panel is collapsed, so the window is never
        ' left with neither showing.
        OpenCloseHelp(False)

        'But if cancel, NOTHING changed so just close the dp
        glSeasonW.dp_help_main.Visibility = Windows.Visibility.Collapsed

    End Sub

    '********************************************************************************************
    'This routine sets the main stack panel
    '********************************************************************************************
    Public Sub ShowMainHelpMenu(ByVal stk As StackPanel)

        ' The panel is emptied and refilled on every call, so repeated title clicks do not stack
        ' duplicate entries.
        With stk
            .Children.Clear()
            .Margin = New Thickness(0, fGetMargin(10), 0, 0)
            ' Each menu row is sized at one fortieth of the window height.
            .Height = glSeasonW.ActualHeight / 40

            ' Thirteen titles are split on the colon, so no title text may contain one.
            Dim strArr1() As String = Split("Version 4:Main Screen:Season Screen:Options Screen:Team Screen:Player Screen:Game Screen:Game Setup:Game Input:Reports:Sound:Graphics:RAFT Season", ":")
            ' The loop runs i from 1 to the array length, so array index i - 1 is used for the
            ' text.
            For i As Integer = 1 To UBound(strArr1) + 1

                Dim brText As Brush = Brushes.White
                Dim brHighlight As Brush = Brushes.DarkRed
                Dim brTextClicked As Brush = Brushes.DarkRed
                ' A title's address is its zero-based position. The first entry is forced to 13,
                ' so "Version 4" maps to HelpMain 13, "Main Screen" (i = 2) to 1, and "RAFT
                ' Season" (i = 13) to 12. These addresses must match the cases in
                ' ShowChapterHelpMenu and Showhelpfile.
                Dim strAddr As String = Format(i - 1)
                If i = 1 Then strAddr = "13"

                ' The selected title is drawn with its colors inverted (DarkRed text on White) to
                ' mark it.
                If Val(strAddr) = glData.HelpMain Then brText = Brushes.DarkRed : brHighlight = Brushes.White

                ' The address goes in as the item's tag; HelpMain_Click reads it back with Val.
                ' "HM" marks the item as a title entry.
                .Children.Add(MenuBorder(strAddr, strArr1(i - 1), brTextClicked, brHighlight, brText, "HM", 0))

            Next

            'add the button
            SetHelpButton()

        End With

        'set up the help too
        ShowChapterHelpMenu(glSeasonW.stk_help_main1)

    End Sub

    '********************************************************************************************
    'This routine sets up the close button of the help screen
    '********************************************************************************************
    Public Sub SetHelpButton()

        ' Each call builds a new Close button and sets it as the border's only child, replacing
        ' any earlier one.
        With glSeasonW.bdrhelpButton
            .Margin = New Thickness(3, 1, 3, 1)
            .Background = New SolidColorBrush(Colors.White)
            .BorderBrush = New SolidColorBrush(Colors.DarkRed)
            ' This later assignment wins, so the border ends up transparent, not white.
            .Background = Brushes.Transparent
            .BorderThickness = New Thickness(1)
            .HorizontalAlignment = Windows.HorizontalAlignment.Center
            .VerticalAlignment = Windows.VerticalAlignment.Center
            .CornerRadius = New CornerRadius(4)
            .SnapsToDevicePixels = True

            Dim btnClose As New Button
            btnClose.IsCancel = False
            btnClose.IsDefault = False
            ' FindResource raises an exception if no resource named GlassButton_Red is reachable
            ' from the button.
            btnClose.Template = btnClose.FindResource("GlassButton_Red")
            btnClose.Background = Brushes.Transparent
            btnClose.Foreground = New SolidColorBrush(Colors.White)
            btnClose.FontSize = GetFontSize(11, False)
            btnClose.FontWeight = FontWeights.Bold
            btnClose.VerticalAlignment = Windows.VerticalAlignment.Center
            btnClose.Content = " Close "
            .Child = btnClose

            ' The handler is a lambda that ignores the event arguments and calls Help_Close.
            AddHandler btnClose.Click, Sub() Help_Close()
        End With

    End Sub

    '********************************************************************************************
    'This routine handles the HM selection from the menu
    '********************************************************************************************
    Public Sub HelpMain_Click(ByVal sender As Object, ByVal e As System.Windows.Input.MouseButtonEventArgs)

        ' Marking the event handled stops the mouse press from bubbling up to the containers
        ' around the menu item.
        e.Handled = True
        ' The tag is the address string set in ShowMainHelpMenu. Val turns it into a number,
        ' giving 0 if it does not start with digits.
        glData.HelpMain = Val(CType(sender, System.Windows.FrameworkElement).Tag)
        ' The chapter is reset to 1, so a new title always opens on its first chapter rather than
        ' a leftover index that may not exist.
        glData.HelpChapter = 1
        ShowMainHelpMenu(glSeasonW.stk_help_main)

    End Sub

    '********************************************************************************************
    'This routine sets the chapter stack panel
    '********************************************************************************************
    Public Sub ShowChapterHelpMenu(ByVal stk As StackPanel)

        ' The chapter panel follows the same clear-and-refill rule as the title panel.
        With stk
            .Children.Clear()
            .Margin = New Thickness(0, fGetMargin(10), 0, 0)
            .Height = glSeasonW.ActualHeight / 40

            ' With HelpMain 0, no chapter entries are built, but Showhelpfile still runs after the
            ' With block.
            If glData.HelpMain > 0 Then
                ' This starting list is kept only when HelpMain matches no case below.
                Dim strArr1() As String = Split("Main Screen:Season Options:Create Exhibition:Create Season:Create Post Season", ":")
                ' Each list's order must match the chapter numbers in Showhelpfile. For example,
                ' HelpMain 4 gives eight entries, and "Roster" at position 5 loads team_Roster.
                Select Case glData.HelpMain
                    Case Is = 1
                        strArr1 = Split("Main Screen:Season Options:Create Exhibition:Create Season:Create Post Season:Draft Overview:Draft:Pool", ":")
                    Case Is = 2
                        strArr1 = Split("Schedule:Standings:Statistics:Leaders:Highlights:Trading:Draft Style Seasons", ":")
                    Case Is = 3
                        strArr1 = Split("Official Rules:Replay Options:Season Options:Display Options:Reset Season:Sound Options:Admin Options:Edit Team", ":")
                    Case Is = 5
                        strArr1 = Split("Reports:Editing", ":")
                    Case Is = 6
                        strArr1 = Split("Overview:Substitutions:Manual Input:Replay Network", ":")
                    Case Is = 9
                        strArr1 = Split("Reporting", ":")
                    Case Is = 10
                        strArr1 = Split("Sound", ":")
                    Case Is = 11
                        strArr1 = Split("Graphics", ":")
                    Case Is = 8
                        strArr1 = Split("Game Input", ":")
                    Case Is = 13
                        strArr1 = Split("Welcome:FAQ:Help:V3 Conversion:New Features:Latest Update:Changing Data Directory", ":")
                    Case Is = 7
                        strArr1 = Split("Game Setup", ":")
                    Case Is = 4
                        strArr1 = Split("Summary:Schedule:Statistics:Availability:Roster:Usage:Lineups:Profile", ":")
                    Case Is = 12
                        strArr1 = Split("Usage Notes", ":")
                End Select

                For i As Integer = 1 To UBound(strArr1) + 1

                    Dim brText As Brush = Brushes.White
                    Dim brHighlight As Brush = Brushes.DarkRed
                    Dim brTextClicked As Brush = Brushes.DarkRed

                    ' HelpChapter is 1-based like i, so chapter 1 highlights the first entry.
                    If i = glData.HelpChapter Then
                        brText = Brushes.DarkRed
                        brHighlight = Brushes.White
                    End If

                    ' Chapter tags are 1-based positions ("1", "2", ...) under the "HC" marker,
                    ' read back by HelpChapter_Click.
                    .Children.Add(MenuBorder(Format(i), strArr1(i - 1), brTextClicked, brHighlight, brText, "HC", 0))
                Next
            End If

        End With

        'this sets which help file (doc / RTF)to show
        Showhelpfile()

    End Sub
    '********************************************************************************************
    'This routine handles the HC selection from the menu
    '********************************************************************************************
    Public Sub HelpChapter_Click(ByVal sender As Object, ByVal e As System.Windows.Input.MouseButtonEventArgs)

        ' Handling the event keeps the click from reaching parent elements.
        e.Handled = True
        ' Only the chapter changes, and only the chapter panel is rebuilt; the title panel and its
        ' highlight stay as they are.
        glData.HelpChapter = Val(CType(sender, System.Windows.FrameworkElement).Tag)
        ShowChapterHelpMenu(glSeasonW.stk_help_main1)

    End Sub

    '********************************************************************************************
    'This routine handles selecting and display of the help file based on title and chapter
    '********************************************************************************************
    Public Sub Showhelpfile()

        ' The name stays empty for any title and chapter pair with no case, which leads to the
        ' early exit below.
        Dim strFileName As String = ""

        ' The file base name comes from the title first, then the chapter. Titles 7, 8, 10, 11 and
        ' 12 ignore the chapter. For example, HelpMain 13 with chapter 2 gives "FAQ", loaded from
        ' Help\FAQ.rtf.
        Select Case glData.HelpMain
            Case 0
                Select Case glData.HelpChapter
                    Case Is = 0 : strFileName = "Demo"
                    Case Is = 1 : strFileName = "Demo"
                    Case Is = 2 : strFileName = "Update"
                End Select
            Case Is = 1
                Select Case glData.HelpChapter
                    Case Is = 1 : strFileName = "Main_Screen"
                    Case Is = 2 : strFileName = "Main_Season_Options"
                    Case Is = 3 : strFileName = "Create_Exhibition"
                    Case Is = 4 : strFileName = "Create_Season"
                    Case Is = 5 : strFileName = "Create_PostSeason"
                    Case Is = 6
                        strFileName = "draftoverview"
                        ' When glUserOptions.FirstDraft is False, the alternate overview file is
                        ' shown instead.
                        If glUserOptions.FirstDraft = False Then strFileName = "draftoverview1"
                    Case Is = 8 : strFileName = "Pool"
                    Case Is = 7 : strFileName = "Draft"
                End Select
            Case Is = 2
                Select Case glData.HelpChapter
                    Case Is = 1 : strFileName = "Screens_Schedule"
                    Case Is = 2 : strFileName = "Screens_Standings"
                    Case Is = 3 : strFileName = "Screens_Stats"
                    Case Is = 4 : strFileName = "Screens_Leaders"
                    Case Is = 5 : strFileName = "Screens_Highlights"
                    Case Is = 6 : strFileName = "Screens_Trades"
                    Case Is = 7 : strFileName = "Trade_Overview"
                End Select
            Case Is = 3
                Select Case glData.HelpChapter
                    Case Is = 1 : strFileName = "options_official"
                    Case Is = 2 : strFileName = "options_replay"
                    Case Is = 3 : strFileName = "options_season"
                    Case Is = 4 : strFileName = "options_display"
                    Case Is = 5 : strFileName = "options_reset"
                    Case Is = 6 : strFileName = "options_sounds"
                    Case Is = 7 : strFileName = "options_admin"
                    Case Is = 8 : strFileName = "options_team"
                End Select
            Case Is = 4
                Select Case glData.HelpChapter
                    Case Is = 1 : strFileName = "team_summary"
                    Case Is = 2 : strFileName = "team_Schedule"
                    Case Is = 3 : strFileName = "team_Statistics"
                    Case Is = 4 : strFileName = "team_Availability"
                    Case Is = 5 : strFileName = "team_Roster"
                    Case Is = 6 : strFileName = "team_Usage"
                    Case Is = 7 : strFileName = "team_Lineups"
                    Case Is = 8 : strFileName = "team_Profile"
                End Select
            Case Is = 5
                Select Case glData.HelpChapter
                    Case Is = 1 : strFileName = "player_reports"
                    Case Is = 2 : strFileName = "player_editing"
                End Select
            Case Is = 6
                Select Case glData.HelpChapter
                    Case Is = 1 : strFileName = "game_overview"
                    Case Is = 2 : strFileName = "game_sub"
                    Case Is = 3 : strFileName = "game_input"
                    Case Is = 4 : strFileName = "game_replay_network"
                End Select
            Case Is = 9
                Select Case glData.HelpChapter
                    Case Is = 1 : strFileName = "reporting"
                End Select
            Case Is = 7
                strFileName = "game_setup"
            Case Is = 8
                strFileName = "box_input"
            Case Is = 13
                Select Case glData.HelpChapter
                    Case Is = 1 : strFileName = "Welcome"
                    Case Is = 2 : strFileName = "FAQ"
                    Case Is = 3 : strFileName = "Help"
                    Case Is = 4 : strFileName = "V3"
                    Case Is = 5 : strFileName = "Features"
                    Case Is = 6 : strFileName = "Update"
                    Case Is = 7 : strFileName = "DataDirectory"
                End Select
            Case Is = 10
                strFileName = "sound"
            Case Is = 11
                strFileName = "graphics"
            Case Is = 12
                strFileName = "RAFT"
        End Select

        ' Leaving early keeps whatever document the rich text box already holds.
        If strFileName = "" Then Exit Sub

        ' The scroll bar appears only when the loaded text is taller than the box.
        glData.rtbHelp.VerticalScrollBarVisibility = System.Windows.Controls.ScrollBarVisibility.Auto
        ' A missing file is skipped silently, so the previous help text stays on screen.
        If System.IO.File.Exists(glPath & "Help\" & strFileName & ".rtf") Then
            ' The range covers the whole document, so Load replaces all existing content rather
            ' than appending to it.
            Dim textRange As Documents.TextRange = New Documents.TextRange(glData.rtbHelp.Document.ContentStart, glData.rtbHelp.Document.ContentEnd)
            Dim fileStream As System.IO.FileStream = New System.IO.FileStream(glPath & "Help\" & strFileName & ".rtf", System.IO.FileMode.Open, System.IO.FileAccess.Read)
            ' The stream is parsed as RTF; any other format in the file is not converted.
            textRange.Load(fileStream, System.Windows.DataFormats.Rtf)
            ' The stream is closed right after loading so the help file is not held open while the
            ' text is displayed.
            fileStream.Close()
        End If

    End Sub

    '*********** End of Help Section ***********************************


End Module
