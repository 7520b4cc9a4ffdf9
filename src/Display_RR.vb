' Builds and drives the season window's reporting screen, which has two tabs: one holds the
' report-creation, printing and CSV-export panels, and the other is an embedded browser showing
' the generated summary HTML. ShowRR seeds shared state (the top-N count and the custom roundup
' date) and opens tab 1. ShowRRScreen restyles the tabs and then either builds the three option
' panels or loads the browser. Checkboxes flip entries in the module flag arrays mPrint and mCSV,
' keyed by their numeric Tag, and Main_Print and Main_CSV later read those flags, so a panel must
' be built (which resets its array) before its action runs. Text boxes write straight into glData,
' and long jobs report progress through two status text blocks captured when the creation panel is
' built.
Option Strict Off
Option Explicit On

Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports System.Windows.Media

Module Display_RR
    ''' <summary>
    ''' Status line for the creation panel, written by WebUpdate. Until DisplayRRCreation replaces
    ''' it with a text block on the screen, updates land in this detached instance and are not seen.
    ''' </summary>
    Dim mTB As New TextBlock
    Dim mTB1 As New TextBlock
    ''' <summary>
    ''' Path of the generated summary page, set by DisplayRR and reused by web_home.
    ''' </summary>
    Dim mHome As String
    ''' <summary>
    ''' Remembers which browser control already has the Navigated handler, so repeated visits to the
    ''' web tab do not attach it twice.
    ''' </summary>
    Dim mNavHooked As Object
    Dim mConf(2) As Boolean
    ''' <summary>
    ''' Entry point for the reporting screen. It resets the top-player count to 10 and prefills the
    ''' custom roundup date with the most recent archived game before showing the creation tab.
    ''' </summary>
    Public Sub ShowRR()

        Call SetBlankBackground()
        glData.TopP = 10
        glSeasonW.lblwebName.FontSize = GetFontSize(20, False)
        glSeasonW.lblwebName.Content = glYear & " Reporting"
        Call GetDatesNew()
        ' Walks the schedule backwards and stops at index 1, so slot 0 is never read. If no game
        ' is archived, CustomM and CustomD keep whatever values they held before.
        For i As Integer = glScheduleDB.Count - 1 To 1 Step -1
            If glScheduleDB(i).Archived Then
                glData.CustomM = Format(glScheduleDB(i).Month)
                glData.CustomD = Format(glScheduleDB(i).Day)
                Exit For
            End If
        Next
        Call SetHeader(glSeasonW.bdroptions, glSeasonW.imgOptionsLogo)
        ShowRRScreen(1)
    End Sub

    ''' <summary>
    ''' Loads the generated summary page into the browser and swaps the creation panel out for the
    ''' browser panel.
    ''' </summary>
    Public Sub DisplayRR()
        Call BindWeekly()

        mHome = glUserPath & "HTML\" & glYear & "\summary.html"
        With glSeasonW.webControl
            ' The handler is attached only when the control differs from the one last hooked. A
            ' new window instance therefore gets its own hook, and re-entering the tab adds
            ' nothing.
            If mNavHooked IsNot glSeasonW.webControl Then
                AddHandler .Navigated, AddressOf ShowWebNav
                mNavHooked = glSeasonW.webControl
            End If
            .Navigate(mHome)
            .Margin = New Thickness(0)
            ' Leaves room for the two nav rows and a header. For example, with a window height of
            ' 900 and a screen height of 1080, the result is 1080 - 60 - 40.9, about 979.
            .Height = glScreenHeight - glSeasonW.ActualHeight / 30 * 2 - glSeasonW.ActualHeight / 22
        End With
        ' Builds the bar straight away. The Navigated handler rebuilds it again once the page has
        ' loaded and the back/forward state is known.
        Call ShowWebNav()
        glSeasonW.stk_webcontrol.Visibility = Visibility.Visible
        glSeasonW.g_webcreate.Visibility = Visibility.Collapsed
    End Sub
    ''' <summary>
    ''' Rebuilds the browser nav bar from scratch each time: home (action 21), back (22) and forward
    ''' (23). Back and forward each get a disabled icon, with the enable flag false, when there is
    ''' no history in that direction.
    ''' </summary>
    Public Sub ShowWebNav()
        glSeasonW.stk_webnav.Children.Clear()
        glSeasonW.stk_webnav.Orientation = Orientation.Horizontal
        Call AddIcon("web_home", glSeasonW.stk_webnav, glSeasonW.ActualHeight / 30, True, 21)

        If glSeasonW.webControl.CanGoBack Then
            Call AddIcon("web_left", glSeasonW.stk_webnav, glSeasonW.ActualHeight / 30, True, 22)
        Else
            ' The CanGoBack here is always False, so the disabled icon is not clickable.
            Call AddIcon("web_left_disabled", glSeasonW.stk_webnav, glSeasonW.ActualHeight / 30, glSeasonW.webControl.CanGoBack, 22)
        End If
        If glSeasonW.webControl.CanGoForward Then
            Call AddIcon("web_right", glSeasonW.stk_webnav, glSeasonW.ActualHeight / 30, True, 23)
        Else
            Call AddIcon("web_right_disabled", glSeasonW.stk_webnav, glSeasonW.ActualHeight / 30, glSeasonW.webControl.CanGoForward, 23)
        End If
    End Sub
    Public Sub web_back()
        With glSeasonW.webControl
            If .CanGoBack = True Then
                .GoBack()
            Else
            End If
        End With
        ' Refreshes the bar now. The Navigated handler refreshes it again after the step
        ' completes, when CanGoBack and CanGoForward reflect the new position.
        Call ShowWebNav()
    End Sub
    Public Sub web_forward()
        With glSeasonW.webControl
            If .CanGoForward = True Then
                .GoForward()
            Else
            End If
        End With
        Call ShowWebNav()
    End Sub
    Public Sub web_home()
        With glSeasonW.webControl
            .Navigate(mHome)
        End With
        Call ShowWebNav()
    End Sub
    ''' <summary>
    ''' iWhich 1 selects the creation/print/CSV tab and 2 selects the browser tab. The selected tab
    ''' is filled with the theme background colour and white text, and the other tab is inverted;
    ''' both get the theme colour as border.
    ''' </summary>
    Public Sub ShowRRScreen(ByVal iWhich As Integer)
        Dim SelectedFColor As SolidColorBrush = Brushes.White
        Dim SelectedColor As New SolidColorBrush(glColours.Background)
        Dim NotFColor As New SolidColorBrush(glColours.Background)
        Dim NotSelectedColor As SolidColorBrush = Brushes.White
        Dim LightGray As New SolidColorBrush(Colors.LightGray)
        Dim Gray As New SolidColorBrush(Colors.Gray)
        For i As Integer = 1 To 2
            glSeasonW.FindName("bdrmenuweb" & Format(i)).borderbrush = SelectedColor
            If i <> iWhich Then
                glSeasonW.FindName("bdrmenuweb" & Format(i)).background = NotSelectedColor
                glSeasonW.FindName("lblmenuweb" & Format(i)).foreground = NotFColor
            Else
                glSeasonW.FindName("bdrmenuweb" & Format(i)).background = SelectedColor
                glSeasonW.FindName("lblmenuweb" & Format(i)).foreground = SelectedFColor
            End If
        Next

        ' Any value other than 2 rebuilds all three option panels, which also clears every print
        ' and CSV selection.
        If iWhich = 2 Then
            Call DisplayRR()
        Else
            Call DisplayRRCreation()
            Call DisplayPrinting()
            Call DisplayCSV()
        End If
    End Sub
    ''' <summary>
    ''' Print selections indexed by checkbox Tag. 1-14 are reports, 100-102 pick ALL or conference 1
    ''' or 2 for the stat reports, 103 is the Qual filter and 104 is Top 50.
    ''' </summary>
    Dim mPrint() As Boolean
    Dim mQual As Boolean
    Dim mTop50 As Boolean
    ''' <summary>
    ''' Builds the printing panel, with a default-printer picker, report checkboxes and
    ''' statistical-report checkboxes, and a Print button (action 4) that leads to Main_Print.
    ''' </summary>
    Public Sub DisplayPrinting()
        glSeasonW.stk_reports1.Children.Clear()
        ' Recreates the array with all 105 flags False. This matches the unchecked state of the
        ' new checkboxes, which the toggle handlers depend on.
        ReDim mPrint(104)

        Dim g As Grid = AddGridStructureOption("Select Default Printer", glSeasonW.stk_reports1, glSeasonW, 0)
        Dim c_p As New c_PrintScorecard
        Call c_p.GetPrintList
        Dim cbo As New ComboBox
        Dim iSel As Integer = 0
        With cbo
            .Width = glSeasonW.ActualWidth / 3 * 0.8
            .FontSize = GetFontSize(10)
            .HorizontalAlignment = HorizontalAlignment.Left
            ' Entry 0 of glPrintList becomes a hidden "Select Printer" placeholder tagged "0".
            ' Real printers start at index 1 and are tagged with their own name.
            For i As Integer = 0 To UBound(glPrintList)
                Dim c As New ComboBoxItem
                If i = 0 Then
                    c.Content = "Select Printer" : c.Tag = "0" : c.Visibility = Visibility.Collapsed
                Else
                    c.Content = glPrintList(i) : c.Tag = glPrintList(i)
                End If
                .FontSize = GetFontSize(10)
                .Items.Add(c)
                ' If several entries match the saved default, the last one wins. With no match,
                ' iSel stays 0 and the hidden placeholder is selected.
                If glPrintList(i) = glUserOptions.DefaultPrinter Then iSel = i
            Next
            .Margin = New Thickness(2)
            .IsEnabled = True
            ' The handler is attached before SelectedIndex is set, so setting the initial
            ' selection at the end of this block already fires DefaultPrinter_Changed once.
            AddHandler .SelectionChanged, AddressOf DefaultPrinter_Changed
            AddGridRow(g, glSeasonW.ActualHeight / 30)
            Grid.SetRow(cbo, 1)
            g.Children.Add(cbo)
            .SelectedIndex = iSel
        End With
        g = AddGridStructureOption("Select Reports to Print", glSeasonW.stk_reports1, glSeasonW, 0)
        Call GetPrintCheckbox(g, "Standings", 1)

        ' The Championship Standings option (tag 2) appears only when the season uses a
        ' championship.
        If glSeasonOptions.Champ Then
            Call GetPrintCheckbox(g, "Championship Standings", 2)
        End If

        Call GetPrintCheckbox(g, "Wild Card Standings", 3)
        ' With exactly one conference, a single Statistical Leaders report (tag 10) is offered.
        ' Otherwise tag 10 is the ALL version and tags 11 and 12 are the per-conference versions.
        If glConfDB.Count - 1 = 1 Then
            Call GetPrintCheckbox(g, "Statistical Leaders", 10)
        Else
            Call GetPrintCheckbox(g, "ALL Statistical Leaders", 10)
            Call GetPrintCheckbox(g, glConfDB(1).sName & " Statistical Leaders", 11)
            Call GetPrintCheckbox(g, glConfDB(2).sName & " Statistical Leaders", 12)
        End If
        Call GetPrintCheckbox(g, "Key Highlights", 14)

        g = AddGridStructureOption("Statistical Reports", glSeasonW.stk_reports1, glSeasonW, 0)
        Dim stk As New StackPanel
        With stk
            .Orientation = Orientation.Horizontal
            ' The per-conference choices exist only when there is more than one conference.
            ' Main_Print prints the stat reports once for each conference flag that is set.
            If glConfDB.Count - 1 > 1 Then
                Call GetPrintCheckboxstk(stk, "ALL", 100)
                Call GetPrintCheckboxstk(stk, glConfDB(1).sName, 101)
                Call GetPrintCheckboxstk(stk, glConfDB(2).sName, 102)
            Else
                ' One league: its reports print as the ALL reports.
                mPrint(100) = True
            End If
            Call GetPrintCheckboxstk(stk, "Qual", 103)
            Call GetPrintCheckboxstk(stk, "Top 50", 104)
            AddGridRow(g, glSeasonW.ActualHeight / 30)
            Grid.SetRow(stk, g.RowDefinitions.Count - 1)
            g.Children.Add(stk)
        End With

        ' Tags 4-9 are the six leaderboards. Main_Print maps 4-6 to batting and 7-9 to pitching,
        ' and each uses its own sort key.
        Call GetPrintCheckbox(g, "Batting Average", 4)
        Call GetPrintCheckbox(g, "Home Runs", 5)
        Call GetPrintCheckbox(g, "Runs Batter In", 6)
        Call GetPrintCheckbox(g, "Earned Run Average", 7)
        Call GetPrintCheckbox(g, "Strikeouts", 8)
        Call GetPrintCheckbox(g, "Pitcher Wins", 9)
        AddGridRow(g, glSeasonW.ActualHeight / 30)
        AddGridRow(g, glSeasonW.ActualHeight / 30)
        ' The button goes in the last of the two rows just added, so one blank row sits above it.
        g.Children.Add(AddPrintButton("Print", 4, g.RowDefinitions.Count - 1))


    End Sub
    ''' <summary>
    ''' CSV selections by Tag: 1 is statistics and 2 is rosters. Index 0 is unused.
    ''' </summary>
    Dim mCSV() As Boolean
    Public Sub DisplayCSV()
        ' Clears both flags so they match the freshly created, unchecked checkboxes.
        ReDim mCSV(2)
        glSeasonW.stk_reports3.Children.Clear()
        Dim g As Grid = AddGridStructureOption("Select Reports to Output to CSV Files", glSeasonW.stk_reports3, glSeasonW, 0)

        Call GetCSVCheckbox(g, "Statistics", 1)
        Call GetCSVCheckbox(g, "Rosters", 2)
        AddGridRow(g, glSeasonW.ActualHeight / 30)
        AddGridRow(g, glSeasonW.ActualHeight / 30)
        g.Children.Add(AddPrintButton("Export", 6, g.RowDefinitions.Count - 1))
    End Sub
    ''' <summary>
    ''' Runs the chosen CSV exports while glData.Lock and the wait cursor are set.
    ''' </summary>
    Public Sub Main_CSV()
        glData.Lock = True
        Mouse.OverrideCursor = Cursors.Wait
        If mCSV(1) = True Then
            Call OutPutCSV_Stats()
        End If
        If mCSV(2) = True Then
            Call OutPutCSV_Roster()
        End If
        Mouse.OverrideCursor = Nothing
        glData.Lock = False
        ' The confirmation appears even when neither box was ticked.
        RooMessage("CSV Output", "Output saved to:" & vbCr & glUserPath & "CSV\" & glYear, False)
    End Sub
    ''' <summary>
    ''' Prints every ticked report in ascending tag order, not in the order shown on screen. For
    ''' example, leaders (10-12) print after all six stat lists (4-9).
    ''' </summary>
    Public Sub Main_Print()
        glData.Lock = True
        Mouse.OverrideCursor = Cursors.Wait

        ' The loop stops at 100, so the option flags 101-104 are never treated as reports. Tag 100
        ' falls through the Select without a match.
        For i As Integer = 1 To 100
            If mPrint(i) = True Then
                Select Case i
                    Case 1, 2
                        ' Tags 1 and 2 share the standings printer. glData.Champ is set to True
                        ' only for tag 2 and is left at its last value afterwards.
                        glData.Champ = If(i = 2, True, False)
                        With New c_PrintStandings
                            Call .Print()
                        End With
                    Case 3
                        With New c_PrintWildCard
                            Call .Print()
                        End With
                    Case 4 To 6
                        ' Conf 0 is ALL and 1 and 2 are the conferences, gated by flags 100-102.
                        ' For a single conference, DisplayPrinting sets flag 100, so ALL is
                        ' printed once.
                        For Conf As Integer = 0 To 2
                            If mPrint(100 + Conf) = True Then
                                glRep = New c_Rep With {
                                    .TeamF = Conf
                                }
                                Call GetBatStats()
                                ' Takes two characters per report as the sort key: i=4 gives "15"
                                ' (15), i=5 gives "09" (9) and i=6 gives "10" (10).
                                glRep.Sort = Val(Mid("150910", 1 + (i - 4) * 2, 2))
                                ' The Qual checkbox (103) is passed as the second argument to the
                                ' sort.
                                Call SortBatStats(0, mPrint(103))
                                glRep.Real = True
                                If mPrint(104) Then glRep.FPos = 1
                                With New c_PrintStats
                                    Call .Print()
                                End With
                            End If
                        Next
                    Case 7 To 9
                        For Conf As Integer = 0 To 2
                            If mPrint(100 + Conf) = True Then
                                glRep = New c_Rep With {
                                    .TeamF = Conf
                                }
                                Call GetPitchStats()
                                ' Same scheme for pitching: i=7 gives 22, i=8 gives 18 and i=9
                                ' gives "03" (3).
                                glRep.Sort = Val(Mid("221803", 1 + (i - 7) * 2, 2))
                                Call SortPitchStats(0, mPrint(103))
                                glRep.Real = False
                                If mPrint(104) Then glRep.FPos = 1
                                With New c_PrintStats
                                    Call .Print()
                                End With
                            End If
                        Next
                    Case 10 To 12
                        ' TeamF is tag minus 10: 0 for the ALL or single-conference report, and 1
                        ' or 2 for a single conference.
                        glRep = New c_Rep With {
                            .TeamF = i - 10
                    }
                        With New c_PrintLeaders
                            Call .Print()
                        End With
                    Case 14
                        With New c_PrintHighlights
                            Call .Print()
                        End With
                End Select
            End If
        Next
        Mouse.OverrideCursor = Nothing
        glData.Lock = False

    End Sub
    ''' <summary>
    ''' Adds a labelled checkbox in a new row at the bottom of the grid. Its integer Tag is the
    ''' index into mPrint that Print_Click toggles.
    ''' </summary>
    Public Sub GetPrintCheckbox(ByVal g As Grid, ByVal Title As String, ByVal Tag As Integer)
        Dim chk As New CheckBox
        With chk
            g.RowDefinitions.Add(New RowDefinition)
            Grid.SetRow(chk, g.RowDefinitions.Count - 1)
            .Foreground = Brushes.Black
            .VerticalAlignment = VerticalAlignment.Bottom
            .Margin = New Thickness(6)
            Dim tb As New TextBlock
            With tb
                .TextWrapping = TextWrapping.Wrap
                .FontSize = GetFontSize(12)
                .TextWrapping = TextWrapping.Wrap
                .VerticalAlignment = VerticalAlignment.Center
                .TextAlignment = TextAlignment.Left
                .Text = Title
                chk.Content = tb
                chk.Tag = Tag
                ' Both events toggle the same flag, so each check or uncheck flips it. This stays
                ' correct only while the flag and the box start out equal, which is False on a
                ' fresh build.
                AddHandler chk.Checked, AddressOf Print_Click
                AddHandler chk.Unchecked, AddressOf Print_Click
            End With
            g.Children.Add(chk)
        End With
    End Sub
    ''' <summary>
    ''' Same as GetPrintCheckbox, but the Tag indexes mCSV through CSV_Click.
    ''' </summary>
    Public Sub GetCSVCheckbox(ByVal g As Grid, ByVal Title As String, ByVal Tag As Integer)
        Dim chk As New CheckBox
        With chk
            g.RowDefinitions.Add(New RowDefinition)
            Grid.SetRow(chk, g.RowDefinitions.Count - 1)
            .Foreground = Brushes.Black
            .VerticalAlignment = VerticalAlignment.Bottom
            .Margin = New Thickness(6)
            Dim tb As New TextBlock
            With tb
                .TextWrapping = TextWrapping.Wrap
                .FontSize = GetFontSize(12)
                .TextWrapping = TextWrapping.Wrap
                .VerticalAlignment = VerticalAlignment.Center
                .TextAlignment = TextAlignment.Left
                .Text = Title
                chk.Content = tb
                chk.Tag = Tag
                AddHandler chk.Checked, AddressOf CSV_Click
                AddHandler chk.Unchecked, AddressOf CSV_Click
            End With
            g.Children.Add(chk)
        End With
    End Sub
    ''' <summary>
    ''' Variant that places the checkbox beside others in a horizontal stack instead of in a new
    ''' grid row. It is used for the conference and filter options at tags 100-104.
    ''' </summary>
    Public Sub GetPrintCheckboxstk(ByVal stk As StackPanel, ByVal Title As String, ByVal Tag As Integer)
        Dim chk As New CheckBox
        With chk
            .Foreground = Brushes.Black
            .VerticalAlignment = VerticalAlignment.Bottom
            .Margin = New Thickness(2)
            Dim tb As New TextBlock
            With tb
                .TextWrapping = TextWrapping.Wrap
                .FontSize = GetFontSize(12)
                .TextWrapping = TextWrapping.Wrap
                .VerticalAlignment = VerticalAlignment.Center
                .TextAlignment = TextAlignment.Left
                .Text = Title
                chk.Content = tb
                chk.Tag = Tag
                AddHandler chk.Checked, AddressOf Print_Click
                AddHandler chk.Unchecked, AddressOf Print_Click
            End With
            stk.Children.Add(chk)
        End With
    End Sub
    ''' <summary>
    ''' The integer Tag converts to a string under Option Strict Off, and Val turns it back into the
    ''' array index.
    ''' </summary>
    Public Sub Print_Click(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs)
        Dim t As String = CType(sender, CheckBox).Tag
        mPrint(Val(t)) = Not mPrint(Val(t))
    End Sub
    Public Sub CSV_Click(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs)
        Dim t As String = CType(sender, CheckBox).Tag
        mCSV(Val(t)) = Not mCSV(Val(t))
    End Sub
    ''' <summary>
    ''' Builds the creation tab. It has a top-N entry, buttons for the standard report sets and for
    ''' deleting files, and a custom roundup section with month and day boxes. It then shows this
    ''' panel in place of the browser.
    ''' </summary>
    Public Sub DisplayRRCreation()
        glSeasonW.stk_reports2.Children.Clear()
        Dim g As Grid = AddGridStructureOption("Replay Roundup Reports", glSeasonW.stk_reports2, glSeasonW, 0)
        AddGridRow(g, glSeasonW.ActualHeight / 25)
        Dim stk As New StackPanel
        With stk
            .HorizontalAlignment = HorizontalAlignment.Center
            Grid.SetRow(stk, 1)
            .Orientation = Orientation.Horizontal
            AddStkTB(stk, "Top ", 0, "$--")
            Dim txtTop As New TextBox
            With txtTop
                .Width = GetFontWidth(GetFontSize(11), "MMM")
                .Margin = New Thickness(2)
                .FontSize = GetFontSize(11)
                .Height = glSeasonW.ActualHeight / 40
                .VerticalAlignment = VerticalAlignment.Center
                .Foreground = Brushes.Black
                ' Starts from the value ShowRR set, 10. Edits go straight to glData.TopP through
                ' RR_Changed.
                .Text = glData.TopP
                .HorizontalAlignment = HorizontalAlignment.Center
                .TextAlignment = TextAlignment.Right
                AddHandler .TextChanged, AddressOf RR_Changed
                stk.Children.Add(txtTop)
            End With
            AddStkTB(stk, " Player Reports", 0, "$--")
            g.Children.Add(stk)
        End With
        AddGridRow(g, glSeasonW.ActualHeight / 25)
        g.Children.Add(AddButton("Create FULL Team Reports", "", 100, 2, 0, True, , , , , , glSeasonW.ActualWidth / 6))
        AddGridRow(g, glSeasonW.ActualHeight / 25)
        g.Children.Add(AddButton("Create Statistical Reports", "", 35, 3, 0, True, , True, , , , glSeasonW.ActualWidth / 6))
        AddGridRow(g, glSeasonW.ActualHeight / 25)
        g.Children.Add(AddButton("Create Team Reports", "", 36, 4, 0, True, , , , , , glSeasonW.ActualWidth / 6))
        AddGridRow(g, glSeasonW.ActualHeight / 25)
        g.Children.Add(AddButton("Create Weekly Roundups", "", 34, 5, 0, True, , , , , , glSeasonW.ActualWidth / 6))
        AddGridRow(g, glSeasonW.ActualHeight / 25)
        g.Children.Add(AddButton("DELETE All Files", "", 40, 6, 0, True, , , True, , , , 3))
        AddGridRow(g, glSeasonW.ActualHeight / 25)
        AddGridTB(g, "", Brushes.Black, 7, 0, "CBI", 11, 1, 1, "", "")
        ' Takes the last child because AddGridTB has just appended the status text block. That
        ' block becomes the target for WebUpdate.
        mTB = g.Children(g.Children.Count - 1)
        g = AddGridStructureOption("Custom Replay Roundup", glSeasonW.stk_reports2, glSeasonW, 0)
        g.RowDefinitions.Add(New RowDefinition)
        g.RowDefinitions.Add(New RowDefinition)
        Dim gCustom As New Grid
        With gCustom
            .Width = glSeasonW.ActualWidth / 8
            ' A 5-row by 3-column grid: row 0 holds the M and D headings, row 1 holds the w/e
            ' label with the month and day boxes, and the button sits in row 3.
            SetGrid(gCustom, 5, 3, glSeasonW.ActualHeight / 25, "111")
            Grid.SetRow(gCustom, 1)
            g.Children.Add(gCustom)
            AddGridTB(gCustom, "M", Brushes.Black, 0, 1, "C", 11, 1, 1, "", "")
            AddGridTB(gCustom, "D", Brushes.Black, 0, 2, "C", 11, 1, 1, "", "")
            AddGridTB(gCustom, "w/e", Brushes.Black, 1, 0, "C", 11, 1, 1, "", "")
            Dim txtM As New TextBox
            With txtM
                .Height = glSeasonW.ActualHeight / 40
                .VerticalAlignment = VerticalAlignment.Center
                .Width = GetFontWidth(GetFontSize(11), "MMM")
                .Margin = New Thickness(2)
                .FontSize = GetFontSize(11)
                .Foreground = Brushes.Black
                ' Prefilled with the latest archived game's month and day, found by ShowRR.
                .Text = glData.CustomM
                Grid.SetRow(txtM, 1)
                Grid.SetColumn(txtM, 1)
                .HorizontalAlignment = HorizontalAlignment.Center
                .TextAlignment = TextAlignment.Right
                AddHandler .TextChanged, AddressOf CustomM_Changed
                gCustom.Children.Add(txtM)
            End With
            Dim txtD As New TextBox
            With txtD
                .Height = glSeasonW.ActualHeight / 40
                .VerticalAlignment = VerticalAlignment.Center
                .Width = GetFontWidth(GetFontSize(11), "MMM")
                .Margin = New Thickness(2)
                .FontSize = GetFontSize(11)
                .Foreground = Brushes.Black
                .Text = glData.CustomD
                Grid.SetRow(txtD, 1)
                Grid.SetColumn(txtD, 2)
                .HorizontalAlignment = HorizontalAlignment.Center
                .TextAlignment = TextAlignment.Right
                AddHandler .TextChanged, AddressOf Customd_Changed
                gCustom.Children.Add(txtD)
            End With
            .Children.Add(AddButton("Create Custom Roundup", "", 37, 3, 0, True, , , , , , , 3))
        End With
        AddGridTB(g, "", Brushes.Black, 2, 0, "CBI.", 11, 1, 1, "", "")
        ' Captures the custom section's status text block for WebUpdate1, in the same way as mTB.
        mTB1 = g.Children(g.Children.Count - 1)

        glSeasonW.stk_webcontrol.Visibility = Visibility.Collapsed
        glSeasonW.g_webcreate.Visibility = Visibility.Visible
    End Sub
    ''' <summary>
    ''' Deletes the season's generated HTML. The BlockAll flag makes a second request made while
    ''' this one runs return at once.
    ''' </summary>
    Public Sub HTMLKIll()
        If glData.BlockAll Then Exit Sub
        WebUpdate("Deleting Files")
        glData.BlockAll = True
        Call KillHTML(glYear, True)
        WebUpdate("Done !")
        glData.BlockAll = False
    End Sub
    ''' <summary>
    ''' Sets the status text and then pumps pending UI messages, so the text appears while a long
    ''' job still holds the UI thread.
    ''' </summary>
    Public Sub WebUpdate(ByVal Text As String)
        mTB.Text = Text
        DoEvents()
    End Sub
    Public Sub WebUpdate1(ByVal Text As String)
        mTB1.Text = Text
        DoEvents()
    End Sub
    ''' <summary>
    ''' Val reads leading digits and gives 0 for text that does not start with a number. For
    ''' example, "12x" stores 12 and "" stores 0.
    ''' </summary>
    Public Sub RR_Changed(ByVal sender As Object, ByVal e As TextChangedEventArgs)
        glData.TopP = Val(CType(sender, TextBox).Text)
    End Sub
    Public Sub Customd_Changed(ByVal sender As Object, ByVal e As TextChangedEventArgs)
        glData.CustomD = Val(CType(sender, TextBox).Text)
    End Sub
    Public Sub CustomM_Changed(ByVal sender As Object, ByVal e As TextChangedEventArgs)
        glData.CustomM = Val(CType(sender, TextBox).Text)
    End Sub
    ''' <summary>
    ''' Builds a roundup for the week ending on the entered month and day. It checks first that an
    ''' archived game falls in that range and reports either the saved file path or a no-games
    ''' message.
    ''' </summary>
    Public Sub CustomRR()
        glData.BlockAll = True
        Dim mC As String = ""
        glWeek.Dates(0, 0) = glData.CustomM
        glWeek.Dates(1, 0) = glData.CustomD
        glWeek.Dates(2, 0) = glScheduleDB(1).Year
        glWeek.Dates(0, 1) = glData.CustomM
        glWeek.Dates(1, 1) = glData.CustomD
        ' Passes the start month and day to DateMinusWeb seven times. The end date keeps the
        ' entered values, so the range ends on the entered day.
        For i As Integer = 1 To 7
            Call DateMinusWeb(glWeek.Dates(1, 0), glWeek.Dates(0, 0), glScheduleDB(1).Year)
        Next i
        glWeek.Dates(2, 1) = glScheduleDB(1).Year

        Dim Z As Integer
        Dim Show As Boolean
        ' Relies on the schedule being in date order, because the first archived game after the
        ' end date ends the scan. Only month and day are compared, not year.
        For i As Integer = 1 To glScheduleDB.Count - 1
            If glScheduleDB(i).Archived Then
                With glScheduleDB(i)
                    Z = 2
                    ' Z drops to 0 for games before the start date. For example, with a range of
                    ' 6/3-6/10, a game on 6/2 is skipped, 6/5 sets Show and 6/11 ends the loop.
                    If .Month < glWeek.Dates(0, 0) Then Z = 0
                    If .Month = glWeek.Dates(0, 0) Then If .Day < glWeek.Dates(1, 0) Then Z = 0
                    If .Month > glWeek.Dates(0, 1) Then Exit For
                    If .Month = glWeek.Dates(0, 1) Then If .Day > glWeek.Dates(1, 1) Then Exit For
                    If Z = 2 Then Show = True
                End With
            End If
        Next i

        ' CreateWeekly runs only when at least one archived game lies inside the range.
        If Show Then
            Call CreateWeekly(0, True)

            ' The file is named after the end date, for example rr-6-10.html for a week ending on
            ' June 10.
            mC = "File Saved as " & glUserPath & "HTML\" & Trim(glYear) & "\reports\rr-" & Format(glWeek.Dates(0, 1)) & "-" & Format(glWeek.Dates(1, 1)) & ".html"
        Else
            mC = "No games in date range."
        End If
        WebUpdate1(mC)
        glData.BlockAll = False
    End Sub

End Module
