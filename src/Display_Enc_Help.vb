' Builds and shows the encyclopedia's "REMINDERS" help panels and its main notes window. Each
' Show*Help routine is the same pipeline: a shown-once check against its own slot in
' glEncUserOptions.Help, then SetupHelp to make a fresh header grid, then alternating AddGridTBNew
' and AddHelpRow calls to stack the text lines, then attaching the grid to one page of glSeasonW.
' The one shared piece of state is glEncData.HelpGrid, which each Show call replaces, so fBlock
' and EncHelp_Click only affect whichever grid was built last. ReShowEncHelp rebuilds help for
' every visible page, and HickoryNotes shows formatted text from a file in a modal w_help window.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Media

Module Display_Enc_Help
    ''' <summary>
    ''' Unless bOverride is True, the reminder shows once: slot 0 is set and saved on first display,
    ''' and later calls exit early. Passing True skips both the check and the save.
    ''' </summary>
    Public Sub ShowStatsHelp(ByVal bOverride As Boolean)
        If Not bOverride Then
            If glEncUserOptions.Help(0) = True Then Exit Sub
            glEncUserOptions.Help(0) = True
            ' The flag is saved before the grid is built, so it stays marked as shown even if the
            ' build below fails.
            SaveEncUserOptions()
        End If
        ' SetupHelp must run first: it replaces glEncData.HelpGrid, which every following call
        ' writes into.
        SetupHelp()
        ' The first line is placed directly in row 1. Each later line uses RowDefinitions.Count -
        ' 1, the content row that the preceding AddHelpRow(True) has just appended.
        AddGridTBNew(glEncData.HelpGrid, "Click stat header to sort by that stat.", Brushes.Black, 1, 0, "LWM", 12, 1, 1, "", "")
        ' If the grid has N rows, this adds a spacer at N and a content row at N + 1, so Count - 1
        ' points at N + 1 for the next line.
        AddHelpRow(True)
        AddGridTBNew(glEncData.HelpGrid, "Click player line to view their individual franchise/player page.", Brushes.Black, glEncData.HelpGrid.RowDefinitions.Count - 1, 0, "LWM", 12, 1, 1, "", "")
        AddHelpRow(True)
        AddGridTBNew(glEncData.HelpGrid, "Use Next Page> and <Prev Page to turn pages.", Brushes.Black, glEncData.HelpGrid.RowDefinitions.Count - 1, 0, "LWM", 12, 1, 1, "", "")
        AddHelpRow(True)
        AddGridTBNew(glEncData.HelpGrid, "Press F1 to re-show/hide reminders.", Brushes.Black, glEncData.HelpGrid.RowDefinitions.Count - 1, 0, "LWMB", 12, 1, 1, "", "")
        ' This final AddHelpRow leaves an empty spacer and content row under the last line as
        ' bottom padding.
        AddHelpRow(True)
        ' The grid goes into row 1 of the stats page, spanning 99 columns as SetupHelp set,
        ' top-aligned rather than centred.
        glSeasonW.g_EncStats.Children.Add(glEncData.HelpGrid)
        Grid.SetRow(glEncData.HelpGrid, 1)
        glEncData.HelpGrid.VerticalAlignment = VerticalAlignment.Top
    End Sub
    ''' <summary>
    ''' Same pattern as ShowStatsHelp, using help slot 5 and the highlights page.
    ''' </summary>
    Public Sub ShowHighHelp(ByVal bOverride As Boolean)
        If Not bOverride Then
            If glEncUserOptions.Help(5) = True Then Exit Sub
            glEncUserOptions.Help(5) = True
            SaveEncUserOptions()
        End If
        SetupHelp()
        AddGridTBNew(glEncData.HelpGrid, "Click highlight line to view game boxscore.", Brushes.Black, 1, 0, "LWM", 12, 1, 1, "", "")
        AddHelpRow(True)
        AddGridTBNew(glEncData.HelpGrid, "Use Next Page> and <Prev Page to turn pages.", Brushes.Black, glEncData.HelpGrid.RowDefinitions.Count - 1, 0, "LWM", 12, 1, 1, "", "")
        AddHelpRow(True)
        AddGridTBNew(glEncData.HelpGrid, "Press F1 to re-show/hide reminders.", Brushes.Black, glEncData.HelpGrid.RowDefinitions.Count - 1, 0, "LWMB", 12, 1, 1, "", "")
        AddHelpRow(True)
        glSeasonW.g_EncHighlights.Children.Add(glEncData.HelpGrid)
        Grid.SetRow(glEncData.HelpGrid, 1)
        glEncData.HelpGrid.VerticalAlignment = VerticalAlignment.Top
    End Sub
    ''' <summary>
    ''' Same pattern, using help slot 4 and the manager page.
    ''' </summary>
    Public Sub ShowManagerHelp(ByVal bOverride As Boolean)
        If Not bOverride Then
            If glEncUserOptions.Help(4) = True Then Exit Sub
            glEncUserOptions.Help(4) = True
            SaveEncUserOptions()
        End If
        SetupHelp()
        AddGridTBNew(glEncData.HelpGrid, "Click stat header to sort by that stat.", Brushes.Black, 1, 0, "LWM", 12, 1, 1, "", "")
        AddHelpRow(True)
        AddGridTBNew(glEncData.HelpGrid, "Click manager line to view individual manager page.", Brushes.Black, glEncData.HelpGrid.RowDefinitions.Count - 1, 0, "LWM", 12, 1, 1, "", "")
        AddHelpRow(True)
        AddGridTBNew(glEncData.HelpGrid, "Use Next Page> and <Prev Page to turn pages.", Brushes.Black, glEncData.HelpGrid.RowDefinitions.Count - 1, 0, "LWM", 12, 1, 1, "", "")
        AddHelpRow(True)
        AddGridTBNew(glEncData.HelpGrid, "Press F1 to re-show/hide reminders.", Brushes.Black, glEncData.HelpGrid.RowDefinitions.Count - 1, 0, "LWMB", 12, 1, 1, "", "")
        AddHelpRow(True)
        glSeasonW.g_EncManager.Children.Add(glEncData.HelpGrid)
        Grid.SetRow(glEncData.HelpGrid, 1)
        glEncData.HelpGrid.VerticalAlignment = VerticalAlignment.Top
    End Sub
    ''' <summary>
    ''' Same pattern, using help slot 3 and the player selection page.
    ''' </summary>
    Public Sub ShowPlayerSelHelp(ByVal bOverride As Boolean)
        If Not bOverride Then
            If glEncUserOptions.Help(3) = True Then Exit Sub
            glEncUserOptions.Help(3) = True
            SaveEncUserOptions()
        End If
        SetupHelp()
        AddGridTBNew(glEncData.HelpGrid, "Click letter to get list of players.", Brushes.Black, 1, 0, "LWM", 12, 1, 1, "", "")
        AddHelpRow(True)
        AddGridTBNew(glEncData.HelpGrid, "Click player name to view their individual franchise/player page.", Brushes.Black, glEncData.HelpGrid.RowDefinitions.Count - 1, 0, "LWM", 12, 1, 1, "", "")
        AddHelpRow(True)
        AddGridTBNew(glEncData.HelpGrid, "Use Next Page> and <Prev Page to turn pages.", Brushes.Black, glEncData.HelpGrid.RowDefinitions.Count - 1, 0, "LWM", 12, 1, 1, "", "")
        AddHelpRow(True)
        AddGridTBNew(glEncData.HelpGrid, "Press F1 to re-show/hide reminders.", Brushes.Black, glEncData.HelpGrid.RowDefinitions.Count - 1, 0, "LWMB", 12, 1, 1, "", "")
        AddHelpRow(True)
        glSeasonW.g_EncPlayersNew.Children.Add(glEncData.HelpGrid)
        Grid.SetRow(glEncData.HelpGrid, 1)
        glEncData.HelpGrid.VerticalAlignment = VerticalAlignment.Top
    End Sub
    ''' <summary>
    ''' Uses help slot 1. It has the most lines, so SetupHelp(True) makes the panel a third of the
    ''' window width instead of a fifth.
    ''' </summary>
    Public Sub ShowContentsHelp(ByVal bOverride As Boolean)
        If Not bOverride Then
            If glEncUserOptions.Help(1) = True Then Exit Sub
            glEncUserOptions.Help(1) = True
            SaveEncUserOptions()
        End If
        SetupHelp(True)
        AddGridTBNew(glEncData.HelpGrid, "Click chapter sub-title to view page.", Brushes.Black, 1, 0, "LWM", 12, 1, 1, "", "")
        AddHelpRow(True)
        AddGridTBNew(glEncData.HelpGrid, "If a sub-title is greyed out there is no available stat in that category.", Brushes.Black, glEncData.HelpGrid.RowDefinitions.Count - 1, 0, "LWM", 12, 1, 1, "", "")
        AddHelpRow(True)
        AddGridTBNew(glEncData.HelpGrid, "Website will be created in the \ENCHTML sub-directory of the program's DATA directory.", Brushes.Black, glEncData.HelpGrid.RowDefinitions.Count - 1, 0, "LWM", 12, 1, 1, "", "")
        AddHelpRow(True)
        AddGridTBNew(glEncData.HelpGrid, "The summary.htm file will link through to all other pages.", Brushes.Black, glEncData.HelpGrid.RowDefinitions.Count - 1, 0, "LWM", 12, 1, 1, "", "")
        AddHelpRow(True)
        AddGridTBNew(glEncData.HelpGrid, "Adjust qualification/minimums to suit. Fielding qualifiers are divided by 5 for pitchers and by 2 for catchers.", Brushes.Black, glEncData.HelpGrid.RowDefinitions.Count - 1, 0, "LWM", 12, 1, 1, "", "")
        AddHelpRow(True)
        AddGridTBNew(glEncData.HelpGrid, "Real Stats option toggles real stats display (regular season only) on stat pages.", Brushes.Black, glEncData.HelpGrid.RowDefinitions.Count - 1, 0, "LWM", 12, 1, 1, "", "")
        AddHelpRow(True)
        AddGridTBNew(glEncData.HelpGrid, "X Real Stats option means no real stats will show on any report.", Brushes.Black, glEncData.HelpGrid.RowDefinitions.Count - 1, 0, "LWM", 12, 1, 1, "", "")
        AddHelpRow(True)
        AddGridTBNew(glEncData.HelpGrid, "If a playoff season has been loaded, the Playoffs option toggles all displays between regular and playoff seasons.", Brushes.Black, glEncData.HelpGrid.RowDefinitions.Count - 1, 0, "LWM", 12, 1, 1, "", "")
        AddHelpRow(True)
        AddGridTBNew(glEncData.HelpGrid, "This also controls which website is created.", Brushes.Black, glEncData.HelpGrid.RowDefinitions.Count - 1, 0, "LWM", 12, 1, 1, "", "")
        AddHelpRow(True)
        AddGridTBNew(glEncData.HelpGrid, "Toggle encyclopedia sounds on/off by clicking the Sounds option toggle.", Brushes.Black, glEncData.HelpGrid.RowDefinitions.Count - 1, 0, "LWM", 12, 1, 1, "", "")
        AddHelpRow(True)
        AddGridTBNew(glEncData.HelpGrid, "Toggle typewriter font on/off by clicking the Typewriter option toggle.", Brushes.Black, glEncData.HelpGrid.RowDefinitions.Count - 1, 0, "LWM", 12, 1, 1, "", "")
        AddHelpRow(True)
        AddGridTBNew(glEncData.HelpGrid, "Press F1 to re-show/hide reminders.", Brushes.Black, glEncData.HelpGrid.RowDefinitions.Count - 1, 0, "LWMB", 12, 1, 1, "", "")
        AddHelpRow(True)
        glSeasonW.g_Encyclopedia.Children.Add(glEncData.HelpGrid)
        ' Placed from row 6 of the contents page. RowSpan 99 overrides SetupHelp's span of 1 so
        ' the panel can run down through the rows below.
        Grid.SetRow(glEncData.HelpGrid, 6)
        Grid.SetRowSpan(glEncData.HelpGrid, 99)
        glEncData.HelpGrid.VerticalAlignment = VerticalAlignment.Top
    End Sub
    ''' <summary>
    ''' Uses help slot 8. On the box score page the panel sits in row 0 and spans 99 columns.
    ''' </summary>
    Public Sub ShowBoxHelp(ByVal bOverride As Boolean)
        If Not bOverride Then
            If glEncUserOptions.Help(8) = True Then Exit Sub
            glEncUserOptions.Help(8) = True
            SaveEncUserOptions()
        End If
        SetupHelp()
        AddGridTBNew(glEncData.HelpGrid, "Click grey inning number to view play-by-play.", Brushes.Black, 1, 0, "LWM", 12, 1, 1, "", "")
        AddHelpRow(True)
        AddGridTBNew(glEncData.HelpGrid, "Click grey R to re-show boxscore.", Brushes.Black, glEncData.HelpGrid.RowDefinitions.Count - 1, 0, "LWM", 12, 1, 1, "", "")
        AddHelpRow(True)
        AddGridTBNew(glEncData.HelpGrid, "Press F1 to re-show/hide reminders.", Brushes.Black, glEncData.HelpGrid.RowDefinitions.Count - 1, 0, "LWMB", 12, 1, 1, "", "")
        AddHelpRow(True)
        glSeasonW.g_EncBox.Children.Add(glEncData.HelpGrid)
        Grid.SetRow(glEncData.HelpGrid, 0)
        Grid.SetColumnSpan(glEncData.HelpGrid, 99)
        glEncData.HelpGrid.VerticalAlignment = VerticalAlignment.Top
    End Sub
    ''' <summary>
    ''' Same pattern, using help slot 2 and the franchise detail page.
    ''' </summary>
    Public Sub ShowFranchiseHelp(ByVal bOverride As Boolean)
        If Not bOverride Then
            If glEncUserOptions.Help(2) = True Then Exit Sub
            glEncUserOptions.Help(2) = True
            SaveEncUserOptions()
        End If
        SetupHelp()
        AddGridTBNew(glEncData.HelpGrid, "On summary page, click any player to view their individual player page.", Brushes.Black, 1, 0, "LWM", 12, 1, 1, "", "")
        AddHelpRow(True)
        AddGridTBNew(glEncData.HelpGrid, "Press F1 to re-show/hide reminders.", Brushes.Black, glEncData.HelpGrid.RowDefinitions.Count - 1, 0, "LWMB", 12, 1, 1, "", "")
        AddHelpRow(True)
        glSeasonW.g_EncFranchiseDetail.Children.Add(glEncData.HelpGrid)
        Grid.SetRow(glEncData.HelpGrid, 1)
        glEncData.HelpGrid.VerticalAlignment = VerticalAlignment.Top
    End Sub
    ''' <summary>
    ''' Same pattern, using help slot 6 and the leaders page.
    ''' </summary>
    Public Sub ShowLeadersHelp(ByVal bOverride As Boolean)
        If Not bOverride Then
            If glEncUserOptions.Help(6) = True Then Exit Sub
            glEncUserOptions.Help(6) = True
            SaveEncUserOptions()
        End If
        SetupHelp()
        AddGridTBNew(glEncData.HelpGrid, "Click any player to view their individual player page.", Brushes.Black, 1, 0, "LWM", 12, 1, 1, "", "")
        AddHelpRow(True)
        AddGridTBNew(glEncData.HelpGrid, "Press F1 to re-show/hide reminders.", Brushes.Black, glEncData.HelpGrid.RowDefinitions.Count - 1, 0, "LWMB", 12, 1, 1, "", "")
        AddHelpRow(True)
        glSeasonW.g_EncLeaders.Children.Add(glEncData.HelpGrid)
        Grid.SetRow(glEncData.HelpGrid, 1)
        glEncData.HelpGrid.VerticalAlignment = VerticalAlignment.Top
    End Sub
    ''' <summary>
    ''' Uses help slot 7. The main page gets the notes window from HickoryNotes instead of a
    ''' reminders grid.
    ''' </summary>
    Public Sub ShowMainEncHelp(ByVal bOverride As Boolean)
        If Not bOverride Then
            If glEncUserOptions.Help(7) = True Then Exit Sub
            glEncUserOptions.Help(7) = True
            SaveEncUserOptions()
        End If
        HickoryNotes()
    End Sub
    ''' <summary>
    ''' Hides the current help grid and always returns False. Any exception is swallowed, e.g. when
    ''' HelpGrid is still Nothing because no help has been built yet.
    ''' </summary>
    Public Function fBlock() As Boolean
        Try
            ' Hidden keeps the grid's layout space, unlike the Collapsed used by EncHelp_Click.
            glEncData.HelpGrid.Visibility = Windows.Visibility.Hidden
        Catch ex As Exception
        End Try
        Return False
    End Function
    ''' <summary>
    ''' When b2 is True, appends a fixed-height spacer row and then a default-height row for the
    ''' next text line. When False, only the text row is added.
    ''' </summary>
    Public Sub AddHelpRow(ByVal b2 As Boolean)
        Dim rd As New RowDefinition
        ' The spacer is 1/120 of the window's current height, e.g. 5 units for a 600-unit window,
        ' so spacing scales with the window.
        rd.Height = New GridLength(glSeasonW.ActualHeight / 120)
        If b2 Then glEncData.HelpGrid.RowDefinitions.Add(rd)
        rd = New RowDefinition
        glEncData.HelpGrid.RowDefinitions.Add(rd)
    End Sub
    ''' <summary>
    ''' Makes a new help grid with a tinted header row holding "REMINDERS". Its width is a fifth of
    ''' the window, or a third when bWide: a 900-wide window gives 180 or 300. The caller attaches
    ''' the grid to a page and sets its row.
    ''' </summary>
    Public Sub SetupHelp(Optional ByVal bWide As Boolean = False)
        ' A new Grid every call, so earlier panels are no longer reachable through
        ' glEncData.HelpGrid.
        glEncData.HelpGrid = New Grid
        With glEncData.HelpGrid
            .Background = New SolidColorBrush(Color.FromRgb(250, 242, 131))
            SetGrid(glEncData.HelpGrid, 2, 1, 0, "1")
            ' The header row is 1/35 of the window height, e.g. about 17 units at 600.
            .RowDefinitions(0).Height = New GridLength(glSeasonW.ActualHeight / 35)
            .Width = glSeasonW.ActualWidth / 5
            If bWide Then .Width = glSeasonW.ActualWidth / 3
            .HorizontalAlignment = HorizontalAlignment.Center
            .VerticalAlignment = VerticalAlignment.Center
            ' Spanning 99 columns and one row lets the panel cross all columns of its host page.
            ' Callers may override the row span afterwards.
            Grid.SetColumnSpan(glEncData.HelpGrid, 99)
            Grid.SetRowSpan(glEncData.HelpGrid, 1)
            .Margin = New Thickness(GetThickness(6), 0, GetThickness(6), 0)
            Dim bdner As New Border
            bdner.Background = New SolidColorBrush(Colors.Black)
            ' The black fill at 10% opacity over row 0 gives a darkened band behind the header
            ' text.
            bdner.Background.Opacity = 0.1
            bdner.BorderThickness = New Thickness(0, 0, 0, GetThickness(1))
            Grid.SetRow(bdner, 0)
            bdner.HorizontalAlignment = HorizontalAlignment.Stretch
            bdner.VerticalAlignment = VerticalAlignment.Stretch
            .Children.Add(bdner)
            AddGridTBNew(glEncData.HelpGrid, "REMINDERS", Brushes.Black, 0, 1, "CB", 14, 1, 1, "", "")
            ' This explicitly makes the grid visible, since fBlock and EncHelp_Click only hide the
            ' grid object they are given.
            .Visibility = Windows.Visibility.Visible
        End With
    End Sub
    ''' <summary>
    ''' Click handler that dismisses the current help panel.
    ''' </summary>
    Public Sub EncHelp_Click(ByVal sender As Object, ByVal e As System.Windows.Input.MouseButtonEventArgs)
        ' Marking the event handled stops the click from bubbling to the page elements under the
        ' panel.
        e.Handled = True
        ' Collapsed removes the panel from layout, so the page content it covered moves back into
        ' place.
        glEncData.HelpGrid.Visibility = Windows.Visibility.Collapsed
    End Sub
    ''' <summary>
    ''' Rebuilds help for each page panel that is currently visible, passing True so the shown-once
    ''' flags are neither checked nor saved. If several panels are visible, each call replaces
    ''' glEncData.HelpGrid, which ends on the last one built.
    ''' </summary>
    Public Sub ReShowEncHelp()
        With glSeasonW
            If .dp_EncStats.Visibility = Windows.Visibility.Visible Then ShowStatsHelp(True)
            If .dp_EncFranchiseDetail.Visibility = Windows.Visibility.Visible Then ShowFranchiseHelp(True)
            ' The main page calls HickoryNotes directly, bypassing ShowMainEncHelp and its slot 7
            ' flag.
            If .dp_Encyclopedia_Main.Visibility = Windows.Visibility.Visible Then HickoryNotes()
            If .dp_Encyclopedia.Visibility = Windows.Visibility.Visible Then ShowContentsHelp(True)
            If .dp_EncPlayersNew.Visibility = Windows.Visibility.Visible Then ShowPlayerSelHelp(True)
            If .dp_EncManager.Visibility = Windows.Visibility.Visible Then ShowManagerHelp(True)
            If .dp_EncHighlights.Visibility = Windows.Visibility.Visible Then ShowHighHelp(True)
            If .dp_EncLeaders.Visibility = Windows.Visibility.Visible Then ShowLeadersHelp(True)
            If .dp_EncBox.Visibility = Windows.Visibility.Visible Then ShowBoxHelp(True)
        End With
    End Sub
    ''' <summary>
    ''' Shows a help text file as formatted rows in a modal window owned by glSeasonW. If the file
    ''' is missing, it returns silently without showing anything.
    ''' </summary>
    Public Sub HickoryNotes()
        Dim sPath As String = glPath & "Data\EncHelpMain.txt"
        ' When glData.EncReg is False, the demo variant of the notes file is read instead.
        If glData.EncReg = False Then sPath = glPath & "Data\EncHelpMainDemo.txt"
        If System.IO.File.Exists(sPath) = False Then Exit Sub
        Dim w As New w_help
        With w
            .Title = "Replay Baseball Encyclopedia - Notes"
            Dim spn As New StackPanel
            Dim sv As New ScrollViewer
            .bdr_message.Child = sv
            sv.Margin = New Thickness(GetThickness(2))
            Dim g As New Grid
            .Background = New SolidColorBrush(Colors.White)
            .bdr_message.Background = New SolidColorBrush(Colors.White)
            .bdr_message.Background.Opacity = 0.7
            ' The window grows to fit its content height, up to the MaxHeight set after loading.
            ' Beyond that, the ScrollViewer scrolls the text.
            w.SizeToContent = SizeToContent.Height
            sv.Content = spn
            spn.Children.Add(g)
            Dim infile As System.IO.StreamReader
            Dim fs As System.IO.FileStream = New System.IO.FileStream(sPath, System.IO.FileMode.OpenOrCreate, System.IO.FileAccess.Read)
            infile = New System.IO.StreamReader(fs)
            Do While Not infile.EndOfStream
                Dim sLine As String = infile.ReadLine()
                ' Lines of two characters or fewer are skipped entirely, including blank lines.
                If Len(sLine) > 2 Then
                    Dim sFont As String = ""
                    ' A line of exactly "<P>" adds only a gap row of 1/60 of the window height,
                    ' with no text.
                    If sLine = "<P>" Then
                        AddGridRow(g, CInt(glSeasonW.ActualHeight / 60))
                    Else
                        ' A "<B>" prefix marks a bold heading and adds a gap row above it. For
                        ' example, "<B>Setup" gives a gap row, then a row showing "Setup" with
                        ' style "L.B".
                        If Left(sLine, 3) = "<B>" Then
                            sFont = "B"
                            AddGridRow(g, CInt(glSeasonW.ActualHeight / 60))
                        End If
                        AddGridRow(g, 0)
                        ' Every text line loses its first three characters, bold or not, so each
                        ' line in the file is expected to begin with a three-character tag.
                        AddGridTB(g, Right(sLine, Len(sLine) - 3), Brushes.Black, g.RowDefinitions.Count - 1, 0, "L." & sFont, 12, 1, 1, "", "")
                    End If
                End If
            Loop
            infile.Close()
            fs.Close()
            ' The height is capped at 80% of the main window, e.g. 480 for a 600-unit window, so
            ' long notes scroll rather than overflow.
            w.MaxHeight = glSeasonW.ActualHeight * 0.8
        End With
        w.Owner = glSeasonW
        ' ShowDialog blocks until the notes window is closed, so callers of HickoryNotes wait for
        ' it.
        w.ShowDialog()
    End Sub
End Module
