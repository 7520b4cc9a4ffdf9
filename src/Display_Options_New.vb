' Builds, switches and closes the options pages in glSeasonW, on the normal options panel or, when
' glData.ToOptions is 3, on the stadium panel. DisplayOptionsScreen hides the screen it came from
' and picks a first page. ShowOptionsScreen recolours the tabs, empties the three column panels
' from GetStacks and calls one page builder. CloseOptions restores the earlier screen. Page
' builders stack bordered groups from AddGridStructureOption and fill them with controls bound to
' glSeasonOptions, glUserOptions, glDraft or glPlayoff, so edits land in those objects at once.
' Module fields mTeams, mTB, mBorder and mName pass state from a builder to its event handlers.
Imports System.Collections.ObjectModel
Imports System.IO
Imports System.Windows.Controls.Primitives
Imports System.Windows.Controls
Imports System.Windows.Media.Animation
Imports System.Windows
Imports System.Windows.Data
Imports System.Windows.Media
Imports System.Windows.Media.Imaging
Imports System.Windows.Input

Module Display_Options_New

    ''' <summary>
    ''' Returns a fresh c_SeasonOptions. The replay-rule fields come from Data\DefaultOptions.xml
    ''' when that file exists, or from the literals below when it does not. After either path, the
    ''' second With block overwrites the season-level fields, so those never come from the file.
    ''' CloseOptions writes this same file when the DefaultSettings box is ticked.
    ''' </summary>
    Public Function fLoadDefaultOptions() As c_SeasonOptions
        Dim tOp = New c_SeasonOptions
        ' glUserPath is joined with no separator here, so it is expected to end with a path
        ' separator. Other paths in this module are built the same way.
        Dim f_Ser = glUserPath & "Data\DefaultOptions.xml"
        If IO.File.Exists(f_Ser) Then
            ' DeSerializeXml fills the existing tOp in place, and the function goes on to use that
            ' same object.
            DeSerializeXml(tOp, f_Ser)
        Else
            ' These hard-coded replay defaults are used only on a first run, before any
            ' DefaultOptions.xml has been saved.
            With tOp
                .BF = True
                .ManualSteal = False
                .AutoTBC = True
                .TBCArm = True
                .RerollFielders = True
                .PHCD = True
                .ReliefPitcherOption = True
                .Pitcher = 0
                .BPE = True
                .Col4Umpire = True
                .CB2014 = False
                .Col6HR = True
                .Col4Pivot = True
                .ShowPitchers = True
                .ShowPitchersBat = True
                .RealStandings = False
                .HRFreq = 30
                .ShowWC = False
                .MissedGames = False
                .BP2D6 = True
                .CB2014 = True
                .HomeAdvantage = -1
                .Undo = False
                .Col5New = True
                .Col6HR = True
                .DH = 1
            End With
        End If
        ' This block runs after both branches. Usage, award, import and schedule settings
        ' therefore always start from these values, whatever the XML file holds. HRFreq ends at 30
        ' on both paths.
        With tOp
            .Keep_Profiles = True
            .Reset_Usage = True
            .Keep_Starts = False
            .RL0 = 25
            .RL1 = 0
            .RL2 = 0
            .RLD1 = 0
            .RLD2 = 0
            .RLM1 = 0
            .RLM2 = 0
            .ScaleUsage = False
            .EarlyRestChart = False
            .MVP_By_League = True
            .CY_By_League = True
            .MVP_Name = "MVP"
            .CY_Name = "Cy Young Award"
            .RealLU = False
            .RealTrans = False
            .AsPlayed = True
            .AsScheduled = False
            .Delete_Import = True

            .Official = 0
            .StrictSchedule = False
            .StrictBF = False

            .CommishEMail = ""
            .HRFreq = 30
            .Exhibition = False
            .Chartbook = False
        End With

        ' The caller gets its own new object. glSeasonOptions is not touched here.
        Return tOp

    End Function

    '--------------------------------------------------------------------------------------------------------------------------------

    ' User Selected Options - Go to Options
    ' --------------------------------------
    Public Sub DisplayOptionsScreen()
        ' This flag stays set until CloseOptions clears it, so other code can tell that the
        ' options panel is on screen.
        glData.ShowingOptions = True

        ' ToOptions records where the screen was opened from: 1 from the menu, 2 from the main
        ' screen, 3 from the stadium. CloseOptions uses the same value to decide what to restore.
        Select Case glData.ToOptions
            Case 1  ' From Menu
                ' When a season is not being created, opening from the menu replaces
                ' glSeasonOptions with a blank object. Every binding made afterwards points at
                ' this new instance.
                If glData.OptionNo = 0 Then
                    glSeasonOptions = New c_SeasonOptions
                    glSeasonW.dp_menumain1.Visibility = Visibility.Collapsed
                End If
            Case 2  ' From Main
                ' The visible main menu panel is found by name, built from "dp_menu" plus the
                ' glData.MainMenu number. It is hidden through a late-bound property set.
                glSeasonW.FindName("dp_menu" & Format(glData.MainMenu)).visibility = Visibility.Collapsed
            Case 3  ' From Stadium
        End Select
        ' OptionNo 1 is the season-creation mode: ShowOptionsScreen labels tab 5 "Create Season"
        ' in that case, and here the main menu is hidden.
        If glData.OptionNo = 1 Then
            glSeasonW.dp_mnumain.Visibility = Visibility.Collapsed
        End If
        ' Cleared here and set again only by ShowSeasonOptions once it has built the award name
        ' boxes. RefreshSeasonOptions does nothing while it is False.
        glData.OptionNames = False

        ' These snapshots let CloseOptions and SetStadiumOptions compare old against new. They
        ' redo the backdrop, rare-play dice or crowd sound only when the user changed that
        ' setting.
        glData.OldCustom = glUserOptions.CustomBackdrop
        glData.OldTestRare = glUserOptions.TestRare
        glData.OldBackGroundSound = glUserOptions.BackGroundSound

        SetBlankBackground()

        ' Main area changes
        ' -----------------

        Dim start = New Point
        start.X = 0
        start.Y = 0
        Dim finish = New Point
        finish.X = 1
        finish.Y = 0


        ' The stadium and normal screens each have their own header label, logo border, close
        ' border and panel. Only the set matching ToOptions is shown.
        If glData.ToOptions = 3 Then
            glSeasonW.lblStadiumOptionsName.FontSize = GetFontSize(20, False)
            glSeasonW.lblStadiumOptionsName.Content = glYear & " Options Screen"
            SetHeader(glSeasonW.bdrStadiumoptions, glSeasonW.imgStadiumOptionsLogo)
            ' The close border is collapsed when the page opens. AddCloseButton is what styles it
            ' and attaches CloseOptions to it.
            glSeasonW.bdrstadiumoptionsexit.Visibility = Visibility.Collapsed
            glSeasonW.dp_StadiumOptions.Visibility = Visibility.Visible
        Else
            glSeasonW.lblOptionsName.FontSize = GetFontSize(20, False)
            glSeasonW.lblOptionsName.Content = glYear & " Options Screen"
            SetHeader(glSeasonW.bdroptions, glSeasonW.imgOptionsLogo)
            glSeasonW.bdroptionsexit.Visibility = Visibility.Collapsed
            glSeasonW.dp_Options.Visibility = Visibility.Visible
        End If

        ' Picks the first page to match the tabs ShowOptionsScreen leaves enabled. Creation opens
        ' page 5 (Create Season). With no season year loaded, or when opened from the stadium, it
        ' opens page 4 (display options). Otherwise it opens page 1 (official rules).
        If glData.OptionNo = 1 Then
            ShowOptionsScreen(5)
        ElseIf glYear = "" Then
            ShowOptionsScreen(4)
        ElseIf glData.ToOptions = 3 Then
            ShowOptionsScreen(4)
        Else
            ShowOptionsScreen(1)
        End If
    End Sub

    '--------------------------------------------------------------------------------------------------------------------------------
    Public Sub AddCloseButton()
        ' Turns the close border into a small white button with a rounded outline and a bold
        ' "Close" label in the theme colour. Pressing the mouse on it runs CloseOptions. The
        ' height is a fortieth of the window height, so an 800-pixel window gives a 20-pixel
        ' button.
        With glSeasonW.bdroptionsexit
            .Margin = New Thickness(3, 1, 3, 1)
            .Background = New SolidColorBrush(Colors.White)
            .BorderBrush = New SolidColorBrush(glColours.Background)
            .BorderThickness = New Thickness(1.5)
            .CornerRadius = New CornerRadius(4)
            .SnapsToDevicePixels = True

            Dim tb As New TextBlock
            tb.Background = Brushes.Transparent
            tb.Foreground = New SolidColorBrush(glColours.Background)
            tb.FontSize = GetFontSize(11, False)
            tb.FontWeight = FontWeights.Bold
            tb.VerticalAlignment = VerticalAlignment.Center
            tb.TextAlignment = TextAlignment.Center
            tb.Margin = New Thickness(2)
            tb.Padding = New Thickness(2, 0, 2, 0)
            tb.Text = "Close"
            .Child = tb

            AddHandler .MouseDown, AddressOf CloseOptions
            .Height = glSeasonW.ActualHeight / 40
        End With
    End Sub

    '--------------------------------------------------------------------------------------------------------------------------------

    Public Sub ShowOptionsScreen(ByVal iWhich As Integer)

        ' The page number doubles as the help chapter, so help opened from the options screen
        ' matches the page on show.
        glData.HelpChapter = iWhich

        If glData.OptionNo = 1 Then
            glSeasonW.FindName("lblmenuoptions5").content = "Create Season"
        Else
            glSeasonW.FindName("lblmenuoptions5").content = "Reset Season"
        End If

        ' Set Border Colours
        ' ------------------
        Dim ctr1 As SolidColorBrush = Brushes.White
        ' Three colour pairs are used for the tabs. The ctr pair (theme fill, white text) marks
        ' the selected tab, the ctl pair (white fill, theme text) an available tab, and the clr
        ' pair (light gray fill, gray text) a disabled tab.
        Dim ctr2 As SolidColorBrush = New SolidColorBrush(glColours.Background)
        Dim ctl1 As SolidColorBrush = New SolidColorBrush(glColours.Background)
        Dim ctl2 As SolidColorBrush = Brushes.White
        Dim clr1 As SolidColorBrush = New SolidColorBrush(Colors.LightGray)
        Dim clr2 As SolidColorBrush = New SolidColorBrush(Colors.Gray)

        ' The stadium panel has seven tabs and the normal panel eight. Tab 8 is the team editor,
        ' which is not offered from the stadium.
        Dim i As Integer = 8
        If glData.ToOptions = 3 Then i = 7
        For j As Integer = 1 To i
            If glData.ToOptions = 3 Then
                glSeasonW.FindName("bdrstadiummenuoptions" & Format(j)).borderbrush = ctr2
                ' Greying is tested before selection, so a disabled tab stays gray even when it is
                ' iWhich. Inside the stadium branch the last clause is true for tabs 1, 2, 3, 5
                ' and 7, which leaves only tabs 4 and 6 selectable. For iWhich 4, tab 4 gets the
                ' selected colours, tab 6 the available colours, and the rest are gray.
                If (glData.OptionNo = 1 And j = 7) Or
                   (glYear = "" And (j = 1 Or j = 2 Or j = 3 Or j = 5 Or j = 7)) Or
                   (glData.ToOptions = 3 And (j < 4 Or j = 5 Or j = 7)) Then
                    glSeasonW.FindName("bdrstadiummenuoptions" & Format(j)).background = clr1
                    glSeasonW.FindName("lblstadiummenuoptions" & Format(j)).foreground = clr2
                ElseIf Not j = iWhich Then
                    glSeasonW.FindName("bdrstadiummenuoptions" & Format(j)).background = ctl2
                    glSeasonW.FindName("lblstadiummenuoptions" & Format(j)).foreground = ctl1
                Else
                    glSeasonW.FindName("bdrstadiummenuoptions" & Format(j)).background = ctr2
                    glSeasonW.FindName("lblstadiummenuoptions" & Format(j)).foreground = ctr1
                End If
            Else

                glSeasonW.FindName("bdrmenuoptions" & Format(j)).borderbrush = ctr2
                ' On the normal panel, creation mode disables tabs 7 and 8. With no year loaded,
                ' tabs 1, 2, 3, 5, 7 and 8 are disabled, which leaves display options (4) and
                ' sound (6).
                If (glData.OptionNo = 1 And (j = 7 Or j = 8)) Or
                   (glYear = "" And (j = 1 Or j = 2 Or j = 3 Or j = 5 Or j = 7 Or j = 8)) Or
                   (glData.ToOptions = 3 And (j < 4 Or j = 5 Or j = 7)) Then
                    glSeasonW.FindName("bdrmenuoptions" & Format(j)).background = clr1
                    glSeasonW.FindName("lblmenuoptions" & Format(j)).foreground = clr2
                ElseIf Not j = iWhich Then
                    glSeasonW.FindName("bdrmenuoptions" & Format(j)).background = ctl2
                    glSeasonW.FindName("lblmenuoptions" & Format(j)).foreground = ctl1
                Else
                    glSeasonW.FindName("bdrmenuoptions" & Format(j)).background = ctr2
                    glSeasonW.FindName("lblmenuoptions" & Format(j)).foreground = ctr1
                End If
            End If
        Next

        ' Remove current Prompts
        ' ----------------------

        If glData.ToOptions = 3 Then
            ' The previous page's controls are removed before a builder adds its own groups to
            ' these three columns. Otherwise the pages would pile up.
            glSeasonW.stk_stadium_options1.Children.Clear()
            glSeasonW.stk_stadium_options2.Children.Clear()
            glSeasonW.stk_stadium_options3.Children.Clear()
        Else
            glSeasonW.stk_options1.Children.Clear()
            glSeasonW.stk_options2.Children.Clear()
            glSeasonW.stk_options3.Children.Clear()
        End If

        ' Set Current Options
        ' -------------------

        If glYear <> "" Then
        End If
        ' Each builder fills the three column panels that GetStacks returns for the current
        ' ToOptions value.
        Select Case iWhich
            Case 1
                ShowOfficialRules()
            Case 2
                ShowReplayOptions()
            Case 3
                ShowSeasonOptions()
            Case 4
                ShowDisplayOptions()
            Case 5
                ' Outside creation mode, the reset page first passes the season's
                ' SeasonOptions.xml path to LSxml for glSeasonOptions and raises OnReset. Only
                ' then is ShowSeasonReset called.
                If glData.OptionNo = 0 Then
                    LSxml(glSeasonOptions, glUserPath & "seasons\" & Trim(glYear) & "\SeasonOptions.xml", False)
                    glData.OnReset = True
                End If
                ShowSeasonReset(True)
            Case 6
                ShowSoundOptions()
            Case 7
                ShowAdminOptions()
            Case 8
                ShowTeamEdit()
        End Select

        ' The team editor has its own scroll viewer. Exactly one of the two viewers is visible
        ' after any page switch.
        If iWhich = 8 Then
            glSeasonW.sv_Team_Edit.Visibility = Visibility.Visible
            glSeasonW.sv_options.Visibility = Visibility.Collapsed
        Else
            glSeasonW.sv_Team_Edit.Visibility = Visibility.Collapsed
            glSeasonW.sv_options.Visibility = Visibility.Visible
        End If

    End Sub
    ''--------------------------------------------------------------------------------------------------------------------------------

    Public Sub SeasonToTeamStats()
        'if stats have gotten out of sequence due to editing
        For i = 1 To glPitchersDB.Count - 1
            ' Copies each pitcher's and batter's 36 season stat slots (Real_S) into Real_T. For
            ' batters it also copies the 20 by 9 fielding grid from RealF_S to RealF_T. Every loop
            ' starts at 1, so record 0 of each list and slot 0 of each array are left as they
            ' were.
            For j = 1 To 36
                glPitchersDB(i).Stats.Real_T(j) = glPitchersDB(i).Stats.Real_S(j)
            Next
        Next

        For i = 1 To glBattersDB.Count - 1
            For j = 1 To 36
                glBattersDB(i).Stats.Real_T(j) = glBattersDB(i).Stats.Real_S(j)
            Next
            For k = 1 To 9
                For j = 1 To 20
                    glBattersDB(i).Stats.RealF_T(j, k) = glBattersDB(i).Stats.RealF_S(j, k)
                Next
            Next
        Next

        ' The confirmation is shown once, after every player has been copied.
        RooMessage("Player Stats", "All Set to Season Stats.", False)

    End Sub
    ''' <summary>
    ''' Rebuilds the whole admin page from current state. It covers team control and profile counts
    ''' with bulk buttons, usage factors, commissioner and league file settings, profile
    ''' distribution, and a picker for zip files in the import folder. Handlers such as
    ''' Admin_Import, Controlteams_Click and the folder pickers call it again after acting, so the
    ''' counts, paths and file list refresh.
    ''' </summary>
    Public Sub ShowAdminOptions()
        Dim stk_admin1 = New StackPanel
        Dim stk_admin2 = New StackPanel
        Dim stk_admin3 = New StackPanel
        Dim g As Grid
        Dim cb As ComboBox
        Dim cbi As ComboBoxItem
        Dim sp As StackPanel
        Dim i As Integer
        Dim j As Integer

        ' GetStacks takes its arguments ByRef, so the three New StackPanel objects above are
        ' replaced by the window's column panels before anything is added.
        GetStacks(stk_admin1, stk_admin2, stk_admin3)
        ' The columns are cleared here as well because action handlers call this method directly,
        ' without going through ShowOptionsScreen.
        stk_admin1.Children.Clear()
        stk_admin2.Children.Clear()
        stk_admin3.Children.Clear()

        ' Admin 1
        ' ---------
        g = AddGridStructureOption("Team Management", stk_admin1, glSeasonW)
        ' The first group is created with only its title row, so the count text goes into row 1.
        g.RowDefinitions.Add(New RowDefinition)
        Dim ct = 0
        ' Only indexes 1 to Count - 1 are counted, so entry 0 of glTeamsDB is never a team. With
        ' 31 entries and 12 controlled teams, the label reads "12/30 Teams Controlled".
        For i = 1 To glTeamsDB.Count - 1
            If glTeamsDB(i).ControlNew Then ct += 1
        Next

        AddGridTB(g, Format(ct) & "/" & Format(glTeamsDB.Count - 1) & " Teams Controlled", Brushes.Black, 1, 0, "C", 12, 1, 1, "", "")
        g.RowDefinitions.Add(New RowDefinition)
        ' Each button row is the row just added. Controlteams_Click treats Tag "0" as all teams
        ' and any other tag as none, which matches the tags on this button and the next.
        g.Children.Add(AddButton("Control ALL Teams", "0", 33, g.RowDefinitions.Count - 1, 0, True, False, False, False, 1, False, glSeasonW.ActualWidth / 6, 1, False, False, False))
        g.RowDefinitions.Add(New RowDefinition)
        g.Children.Add(AddButton("Control NO Teams", "1", 33, g.RowDefinitions.Count - 1, 0, True, False, False, False, 1, False, glSeasonW.ActualWidth / 6, 1, False, False, False))
        g.RowDefinitions.Add(New RowDefinition)
        ' The counter is reused for the profile total, which is counted the same way and labelled
        ' in the next row.
        ct = 0
        For i = 1 To glTeamsDB.Count - 1
            If glTeamsDB(i).Profile.UseProfile Then ct += 1
        Next
        AddGridTB(g, Format(ct) & "/" & Format(glTeamsDB.Count - 1) & " Profiles Used", Brushes.Black, g.RowDefinitions.Count - 1, 0, "C", 12, 1, 1, "", "")
        g.RowDefinitions.Add(New RowDefinition)
        ' Profileteams_Click uses the same "0" means all rule, and sets both UseProfile and
        ' UseDefprofile.
        g.Children.Add(AddButton("Use ALL Profiles", "0", 44, g.RowDefinitions.Count - 1, 0, True, False, False, False, 1, False, glSeasonW.ActualWidth / 6, 1, False, False, False))
        g.RowDefinitions.Add(New RowDefinition)
        g.Children.Add(AddButton("Use NO Profiles", "1", 44, g.RowDefinitions.Count - 1, 0, True, False, False, False, 1, False, glSeasonW.ActualWidth / 6, 1, False, False, False))

        ' This row holds a blank text line that acts as a spacer before the Load All Profiles
        ' button.
        g.RowDefinitions.Add(New RowDefinition)
        AddGridTB(g, "  ", Brushes.Black, g.RowDefinitions.Count - 1, 0, "C", 12, 1, 1, "", "")
        g.RowDefinitions.Add(New RowDefinition)

        g.Children.Add(AddButton("Load All Profiles", "2", 49, g.RowDefinitions.Count - 1, 0, True, False, False, False, 1, False, glSeasonW.ActualWidth / 6, 1, False, False, False))

        g = AddGridStructureOption("Player Usage Options", stk_admin1, glSeasonW)


        ' BindTo 1 binds the checkbox two-way to glSeasonOptions.AdminUseLimits.
        g.Children.Add(GetOptionsCheckbox(g, "Use Usage Limits", "AdminUseLimits", 1))
        g.RowDefinitions.Add(New RowDefinition)

        sp = GetOptionsStackPanel(g)
        sp.Orientation = Orientation.Horizontal
        AddStkTB(sp, "Batting Usage Factor: ", 0, "$--", "")
        ' The three usage factor boxes are each a twentieth of the window width. Each box is
        ' registered under its binding name by GetOptionsTextBox.
        sp.Children.Add(GetOptionsTextBox(sp, "AdminBatUsage", 1, glSeasonW.ActualWidth / 20, True))

        sp = GetOptionsStackPanel(g)
        sp.Orientation = Orientation.Horizontal
        AddStkTB(sp, "Starter Usage Factor: ", 0, "$--", "")
        sp.Children.Add(GetOptionsTextBox(sp, "AdminStartUsage", 1, glSeasonW.ActualWidth / 20, True))

        sp = GetOptionsStackPanel(g)
        sp.Orientation = Orientation.Horizontal
        AddStkTB(sp, "Relief Usage Factor: ", 0, "$--", "")
        sp.Children.Add(GetOptionsTextBox(sp, "AdminReliefUsage", 1, glSeasonW.ActualWidth / 20, True))


        g.RowDefinitions.Add(New RowDefinition)
        g.Children.Add(AddButton("Set All Team Stats to Season Stats", "0", 99, g.RowDefinitions.Count - 1, 0, True, False, False, False, 1, False, glSeasonW.ActualWidth / 6, 1, False, False, False))

        ' Admin 2
        ' -------
        g = AddGridStructureOption("Commissioner File Distribution Settings", stk_admin3, glSeasonW)
        g.Children.Add(GetOptionsCheckbox(g, "Include Boxscores", "AdminIncBox", 1))
        g.Children.Add(GetOptionsCheckbox(g, "Include Admin File", "AdminIncFile", 1))
        g.Children.Add(GetOptionsCheckbox(g, "Delete After Import", "AdminDelete", 1))
        sp = GetOptionsStackPanel(g)
        sp.Orientation = Orientation.Horizontal
        AddStkTB(sp, "From: ", 0, "$--", "")
        sp.Children.Add(GetOptionsTextBox(sp, "AdminFrom", 1, glSeasonW.ActualWidth / 20, True))
        g.RowDefinitions.Add(New RowDefinition)
        g.Children.Add(AddButton("Export", "0", 45, g.RowDefinitions.Count - 1, 0, True, False, False, False, 1, False, glSeasonW.ActualWidth / 6, 1, False, False, False))
        g.RowDefinitions.Add(New RowDefinition)
        g.Children.Add(AddButton("Send E-Mail", "1", 45, g.RowDefinitions.Count - 1, 0, True, False, False, False, 1, False, glSeasonW.ActualWidth / 6, 1, False, False, False))
        g.RowDefinitions.Add(New RowDefinition)

        g.Children.Add(AddButton("Import All Profiles", "2", 45, g.RowDefinitions.Count - 1, 0, True, False, False, False, 1, False, glSeasonW.ActualWidth / 6, 1, False, False, False))

        ' Admin 3
        ' -------
        g = AddGridStructureOption("League File Distribution Settings", stk_admin2, glSeasonW)
        sp = GetOptionsStackPanel(g)
        sp.Orientation = Orientation.Vertical
        AddStkTB(sp, "Commissioner E-Mail: ", 0, "$--", "")
        sp.Children.Add(GetOptionsTextBox(sp, "CommishEMail", 1, glSeasonW.ActualWidth / 4.2, True))

        g.RowDefinitions.Add(New RowDefinition)

        ' Combo item 0 is a collapsed "Select Team" placeholder. Items 1 to Count - 1 follow
        ' glTeamSort, so combo index i stands for team glTeamSort(i), which AdminMyTeam_Changed
        ' relies on. If no team matches AdminMyTeam, myopt stays 0 and the hidden placeholder is
        ' selected.
        cb = New ComboBox
        Dim myopt = 0

        sp = GetOptionsStackPanel(g)
        sp.Orientation = Orientation.Horizontal
        AddStkTB(sp, "My Team: ", 0, "$--", "")
        With cb
            .FontSize = GetFontSize(10, False)
            .Width = glSeasonW.ActualWidth / 6.2
            For i = 0 To glTeamsDB.Count - 1
                cbi = New ComboBoxItem
                If i = 0 Then
                    cbi.Content = "Select Team"
                    cbi.Tag = "0"
                    cbi.Visibility = Visibility.Collapsed
                Else
                    cbi.Content = Trim(fGetNameT(glTeamSort(i), False))
                    cbi.Tag = Format(glTeamSort(i))
                End If
                If glSeasonOptions.AdminMyTeam = glTeamSort(i) Then myopt = i
                .FontSize = GetFontSize(10, False)
                .Items.Add(cbi)
            Next
            .Margin = New Thickness(GetFontSize(5, False))
            .Width = glSeasonW.ActualWidth / 6
            .IsEnabled = True
            ' The handler is attached before SelectedIndex is set. Setting it therefore raises
            ' AdminMyTeam_Changed once, which writes back the same team, or does nothing for index
            ' 0.
            AddHandler cb.SelectionChanged, AddressOf AdminMyTeam_Changed
            Grid.SetRow(cb, g.RowDefinitions.Count - 1)
            sp.Children.Add(cb)
            .SelectedIndex = myopt
        End With


        ' Blank import and export folders fall back to folders under the user path. The defaults
        ' are stored in glUserOptions, so later visits keep them.
        If glUserOptions.Admin_Export = "" Then glUserOptions.Admin_Export = glUserPath & "\Manager_Export"
        If glUserOptions.Admin_Import = "" Then glUserOptions.Admin_Import = glUserPath & "\Manager_Import"

        g.RowDefinitions.Add(New RowDefinition)
        AddGridTB(g, "Import Files from (Click to Change)", Brushes.Black, g.RowDefinitions.Count - 1, 0, "C<", 12, 1, 1, "", "")
        g.RowDefinitions.Add(New RowDefinition)
        AddGridTB(g, glUserOptions.Admin_Import & vbCr, Brushes.Black, g.RowDefinitions.Count - 1, 0, "CB<.", 12, 1, 1, "", "")
        g.RowDefinitions.Add(New RowDefinition)
        AddGridTB(g, "Export Files to (Click to Change)", Brushes.Black, g.RowDefinitions.Count - 1, 0, "C>", 12, 1, 1, "", "")
        g.RowDefinitions.Add(New RowDefinition)
        AddGridTB(g, glUserOptions.Admin_Export & vbCr, Brushes.Black, g.RowDefinitions.Count - 1, 0, "CB>.", 12, 1, 1, "", "")


        g = AddGridStructureOption("Team Manager Profile Distribution", stk_admin3, glSeasonW)

        ' A zero profile team defaults to the user's own team, before the combo below preselects
        ' it.
        If glSeasonOptions.AdminProfileTeam = 0 Then glSeasonOptions.AdminProfileTeam = glSeasonOptions.AdminMyTeam
        cb = New ComboBox
        myopt = 0

        sp = GetOptionsStackPanel(g)
        sp.Orientation = Orientation.Horizontal
        AddStkTB(sp, "Profile For: ", 0, "$--", "")
        With cb
            .FontSize = GetFontSize(10, False)
            .Width = glSeasonW.ActualWidth / 6.2
            For i = 0 To glTeamsDB.Count - 1
                cbi = New ComboBoxItem
                If i = 0 Then
                    cbi.Content = "Select Team"
                    cbi.Tag = "0"
                    cbi.Visibility = Visibility.Collapsed
                Else
                    cbi.Content = Trim(fGetNameT(glTeamSort(i), False))
                    cbi.Tag = Format(glTeamSort(i))
                End If
                ' Same index mapping as the My Team combo. Index i stands for glTeamSort(i), and
                ' AdminProfileTeam_Changed reverses it.
                If glSeasonOptions.AdminProfileTeam = glTeamSort(i) Then myopt = i
                .FontSize = GetFontSize(10, False)
                .Items.Add(cbi)
            Next
            .Margin = New Thickness(GetFontSize(5, False))
            .Width = glSeasonW.ActualWidth / 6
            .IsEnabled = True
            AddHandler cb.SelectionChanged, AddressOf AdminProfileTeam_Changed
            Grid.SetRow(cb, g.RowDefinitions.Count - 1)
            sp.Children.Add(cb)
            .SelectedIndex = myopt
        End With

        g.Children.Add(GetOptionsCheckbox(g, "Include Boxscores", "AdminProfileIncBox", 1))
        sp = GetOptionsStackPanel(g)
        sp.Orientation = Orientation.Horizontal
        AddStkTB(sp, "From: ", 0, "$--", "")
        sp.Children.Add(GetOptionsTextBox(sp, "AdminProfileFrom", 1, glSeasonW.ActualWidth / 20, True))

        ' This combo has one extra entry, so its loop runs to Count rather than Count - 1. Index 0
        ' is the hidden placeholder, index 1 is "Commissioner" (stored as 0), and index i from 2
        ' upward stands for glTeamSort(i - 1).
        cb = New ComboBox
        myopt = 0
        sp = GetOptionsStackPanel(g)
        sp.Orientation = Orientation.Horizontal
        AddStkTB(sp, "E-Mail To: ", 0, "$--", "")
        With cb
            .FontSize = GetFontSize(10, False)
            .Width = glSeasonW.ActualWidth / 6.2
            For i = 0 To glTeamsDB.Count
                cbi = New ComboBoxItem
                If i = 0 Then
                    cbi.Content = "Select Team"
                    cbi.Tag = "0"
                    cbi.Visibility = Visibility.Collapsed
                ElseIf i = 1 Then
                    cbi.Content = "Commissioner"
                    cbi.Tag = "1"
                Else
                    cbi.Content = Trim(fGetNameT(glTeamSort(i - 1), False))
                    cbi.Tag = Format(glTeamSort(i - 1))
                End If
                ' A stored value of 0 selects "Commissioner" (index 1). Otherwise the team is
                ' searched from index 2. For example, AdminProfileEMail equal to glTeamSort(3)
                ' selects index 4.
                If glSeasonOptions.AdminProfileEMail = 0 Then
                    myopt = 1
                ElseIf i > 1 Then
                    If glSeasonOptions.AdminProfileEMail = glTeamSort(i - 1) Then myopt = i
                End If
                .FontSize = GetFontSize(10, False)
                .Items.Add(cbi)
            Next
            .Margin = New Thickness(GetFontSize(5, False))
            .Width = glSeasonW.ActualWidth / 6
            .IsEnabled = True
            AddHandler cb.SelectionChanged, AddressOf AdminProfileEMail_Changed
            Grid.SetRow(cb, g.RowDefinitions.Count - 1)
            sp.Children.Add(cb)
            .SelectedIndex = myopt
        End With

        sp = GetOptionsStackPanel(g)
        sp.Orientation = Orientation.Horizontal
        ' Both buttons share one row panel. Admin_Profile reads Tag "0" as send e-mail and "1" as
        ' export.
        sp.Children.Add(AddButton("Send E-Mail", "0", 47, g.RowDefinitions.Count - 1, 0, True, False, False, False, 1, False, glSeasonW.ActualWidth / 9, 1, False, False, False))
        sp.Children.Add(AddButton("Export", "1", 47, g.RowDefinitions.Count - 1, 0, True, False, False, False, 1, False, glSeasonW.ActualWidth / 9, 1, False, False, False))
        sp.HorizontalAlignment = HorizontalAlignment.Center


        ' Admin 4
        ' -------

        g = AddGridStructureOption("Commissioner File/Team Manager Profile Import", stk_admin3, glSeasonW)

        g.Children.Add(GetOptionsCheckbox(g, "Delete After Import", "AdminProfileDelete", 1))

        sp = GetOptionsStackPanel(g)
        sp.Orientation = Orientation.Horizontal

        ' mName is rebuilt in step with the file combo. mName(k) holds the full path of combo item
        ' k + 1, because item 0 is the placeholder.
        mName.Clear()

        cb = New ComboBox
        myopt = 0
        g.RowDefinitions.Add(New RowDefinition)
        AddGridTB(g, " ", Brushes.Black, g.RowDefinitions.Count - 1, 0, "C", 12, 1, 1, "", "")

        AddStkTB(sp, "File to Import: ", 0, "$--", "")
        With cb
            .FontSize = GetFontSize(10, False)
            .Width = glSeasonW.ActualWidth / 6.2
            ' If the import folder does not exist, the combo holds only the hidden placeholder and
            ' nothing can be imported from it.
            Dim files As DirectoryInfo = New DirectoryInfo(glUserOptions.Admin_Import)

            cbi = New ComboBoxItem
            cbi.Content = "Select File"
            cbi.Tag = "0"
            cbi.FontSize = GetFontSize(10, False)
            cbi.Visibility = Visibility.Collapsed
            .Items.Add(cbi)
            If files.Exists Then
                i = files.GetFiles("*.zip").Length
                If i > 0 Then
                    j = 0
                    ' j numbers the files from 1 in the same order they are added, so j is their
                    ' combo index.
                    For Each file As FileInfo In files.GetFiles("*.zip")
                        j += 1
                        cbi = New ComboBoxItem
                        cbi.Content = file.Name
                        cbi.Tag = Format(file.Name)
                        mName.Add(file.FullName)
                        .Items.Add(cbi)
                        ' A file chosen on an earlier visit is reselected by full path. If it has
                        ' gone, the placeholder stays selected.
                        If file.FullName = glSeasonOptions.AdminImportFile Then myopt = j
                    Next
                End If
            End If
            AddHandler cb.SelectionChanged, AddressOf AdminImport_Changed
            Grid.SetRow(cb, g.RowDefinitions.Count - 1)
            sp.Children.Add(cb)
            ' Setting SelectedIndex after the handler is attached raises AdminImport_Changed,
            ' which stores the same path back.
            .SelectedIndex = myopt
        End With

        g.RowDefinitions.Add(New RowDefinition)
        AddGridTB(g, " ", Brushes.Black, g.RowDefinitions.Count - 1, 0, "C", 12, 1, 1, "", "")
        sp = GetOptionsStackPanel(g)
        sp.Orientation = Orientation.Horizontal
        sp.Children.Add(AddButton("Import", "0", 48, g.RowDefinitions.Count - 1, 0, True, False, False, False, 1, False, glSeasonW.ActualWidth / 9, 1, False, False, False))
        sp.HorizontalAlignment = HorizontalAlignment.Center

    End Sub

    Private Sub AdminImport_Changed(sender As Object, e As SelectionChangedEventArgs)
        ' Index 0 (placeholder) and -1 (nothing selected) are ignored, so a stale choice is never
        ' cleared from here.
        If sender.selectedindex <= 0 Then Exit Sub
        ' Converts the combo index back to mName's numbering. Choosing the third zip (index 3)
        ' stores mName(2).
        glSeasonOptions.AdminImportFile = mName(sender.SelectedIndex - 1)

    End Sub

    ''' <summary>
    ''' Imports the zip chosen in the file combo. Stale season .dat files in the import folder are
    ''' deleted first, so a _Batting.dat found after unzipping must have come from this archive, and
    ''' only then is MakeTrades run. The page is rebuilt at the end so the file list reflects any
    ''' deleted zip.
    ''' </summary>
    Public Sub Admin_Import(sender As Object, e As RoutedEventArgs)
        ' Import Custom Managed File
        ' --------------------------

        Mouse.OverrideCursor = Cursors.Wait
        ' The leftover check, the unzip and any trades all run only when the import folder exists.
        Dim Directory As DirectoryInfo = New DirectoryInfo(glUserOptions.Admin_Import)

        If Directory.Exists Then
            If IO.File.Exists(glUserOptions.Admin_Import & "\" & glYear & "_Pitching.dat") Then
                KillFile(glUserOptions.Admin_Import & "\" & glYear & "_Pitching.dat")
            End If
            If IO.File.Exists(glUserOptions.Admin_Import & "\" & glYear & "_Batting.dat") Then
                KillFile(glUserOptions.Admin_Import & "\" & glYear & "_Batting.dat")
            End If

            UnZipImportFile(glSeasonOptions.AdminImportFile)
            ' The zip itself is deleted only when "Delete After Import" is ticked in the import
            ' group.
            If glSeasonOptions.AdminProfileDelete Then
                KillFile(glSeasonOptions.AdminImportFile)
            End If
            If IO.File.Exists(glUserOptions.Admin_Import & "\" & glYear & "_Batting.dat") Then
                MakeTrades()
            End If
        End If
        ' The wait cursor is cleared before the message box so the user is not shown a busy cursor
        ' while reading it.
        Mouse.OverrideCursor = Nothing

        RooMessage("File Import", "File Imported", False)
        ShowAdminOptions()

    End Sub

    ''' <summary>
    ''' Tag "0" sends the chosen team's profile by e-mail and tag "1" exports it to a zip. The team
    ''' comes from AdminProfileTeam, and ZipManagerProfile is given that team number.
    ''' </summary>
    Public Sub Admin_Profile(sender As Object, e As RoutedEventArgs)
        ' Export Manager Profile
        ' ----------------------
        Dim Choice = Val(CType(sender, FrameworkElement).Tag)

        If Choice = 0 Then
            Mouse.OverrideCursor = Cursors.Wait
            ' A new zip is made before e-mailing only when no team attachment is recorded yet. An
            ' existing EMailAttach_Team is sent as it is.
            If glSeasonOptions.EMailAttach_Team = "" Then ZipManagerProfile(glSeasonOptions.AdminProfileTeam)
            SendEMail(True)
            ShowAdminOptions()

        ElseIf Choice = 1 Then
            Mouse.OverrideCursor = Cursors.Wait
            ZipManagerProfile(glSeasonOptions.AdminProfileTeam)
            Mouse.OverrideCursor = Nothing

            RooMessage(fGetNameT(glSeasonOptions.AdminProfileTeam, False), "File Exported", False)
            ShowAdminOptions()
        End If

    End Sub
    Public Sub ImportDir()
        ' Argument 1 is passed for the import folder and 2, in ExportDir, for the export folder.
        ' The page is rebuilt so the path rows and zip list show the new folder.
        ShowFolderBrowserDialog(1)
        ShowAdminOptions()
    End Sub

    Public Sub ExportDir()
        ShowFolderBrowserDialog(2)
        ShowAdminOptions()
    End Sub

    Private Sub AdminMyTeam_Changed(sender As Object, e As SelectionChangedEventArgs)
        If sender.selectedindex <= 0 Then Exit Sub
        ' Index i maps to glTeamSort(i), mirroring how the My Team combo was filled. Index 0 and
        ' -1 were rejected above.
        glSeasonOptions.AdminMyTeam = glTeamSort(sender.SelectedIndex)

    End Sub
    Private Sub AdminProfileEMail_Changed(sender As Object, e As SelectionChangedEventArgs)
        If sender.selectedindex <= 0 Then Exit Sub
        ' Index 1 is the Commissioner entry, stored as 0. Team entries are shifted by one because
        ' of it.
        If sender.selectedindex = 1 Then
            glSeasonOptions.AdminProfileEMail = 0
        Else
            glSeasonOptions.AdminProfileEMail = glTeamSort(sender.SelectedIndex - 1)
        End If

    End Sub

    Private Sub AdminProfileTeam_Changed(sender As Object, e As SelectionChangedEventArgs)
        If sender.selectedindex <= 0 Then Exit Sub
        ' Same mapping as AdminMyTeam_Changed, because the profile combo is filled the same way.
        glSeasonOptions.AdminProfileTeam = glTeamSort(sender.SelectedIndex)

    End Sub

    ''' <summary>
    ''' Loads every team's saved manager profile that exists, and reports how many were found.
    ''' </summary>
    Public Sub Profile_LoadALL(sender As Object, e As RoutedEventArgs)
        Mouse.OverrideCursor = Cursors.Wait
        Dim iTotal As Integer = 0
        Dim f As String
        For i = 1 To glTeamsDB.Count - 1
            With glTeamsDB(i)
                ' The file name combines the season year, the team's own Year and its trimmed
                ' Name. For glYear "1950", Year 1950 and Name "Aces", it gives
                ' seasons\1950\Managers\1950_1950_Aces.mgr.
                f = glUserPath & "seasons\" & glYear & "\Managers\" & glYear & "_" & Format(.Year) & "_" & Trim(.Name) & ".mgr"
                If IO.File.Exists(f) Then
                    ' LoadManager_V4 is given the team's index in glTeamsDB, not the file name.
                    ' The file test above only decides whether to call it.
                    Manager_Load_Save.LoadManager_V4(i)
                    iTotal += 1
                End If
            End With
        Next

        Mouse.OverrideCursor = Nothing
        RooMessage("Load Profiles", Format(iTotal) & " Profile(s) Loaded", False)

    End Sub
    ''' <summary>
    ''' Tag "0" exports the commissioner file, "1" e-mails it, and "2" unzips every zip in the
    ''' import folder. ZipManagerProfile(0) is the commissioner form, where Admin_Profile passes a
    ''' team number.
    ''' </summary>
    Public Sub Admin_Action(sender As Object, e As RoutedEventArgs)
        ' Export Commisioner Stuff
        ' ------------------------
        Dim Choice = Val(CType(sender, FrameworkElement).Tag)

        If Choice = 0 Then
            Mouse.OverrideCursor = Cursors.Wait
            ZipManagerProfile(0)
            Mouse.OverrideCursor = Nothing

            RooMessage("Commissioner File", "File Exported", False)
            ShowAdminOptions()
        ElseIf Choice = 1 Then
            Mouse.OverrideCursor = Cursors.Wait
            ' As with team profiles, a new zip is made only when no admin attachment is recorded
            ' yet.
            If glSeasonOptions.EMailAttach_Admin = "" Then ZipManagerProfile(0)
            SendEMail(False)
            ShowAdminOptions()
        ElseIf Choice = 2 Then
            ' Import Managed File
            ' -------------------
            Mouse.OverrideCursor = Cursors.Wait

            Dim Directory As DirectoryInfo = New DirectoryInfo(glUserOptions.Admin_Import)

            If Directory.Exists Then
                If Directory.GetFiles("*.zip").Length > 0 Then
                    ' Every zip in the folder is unzipped in turn. Each one is deleted afterwards
                    ' when AdminDelete is set.
                    For Each File As FileInfo In Directory.GetFiles("*.zip")
                        UnZipImportFile(File.FullName)
                        If glSeasonOptions.AdminDelete Then
                            KillFile(File.FullName)
                        End If
                    Next
                End If
            End If

            Mouse.OverrideCursor = Nothing
            RooMessage("All Files", "Files Imported", False)
            ShowAdminOptions()
        End If

    End Sub
    Public Sub Controlteams_Click(sender As Object, e As RoutedEventArgs)


        ' Tag is an Object and is compared to "0" through late binding. Any tag other than "0",
        ' including a missing one, turns control off for every team.
        Dim Choice = CType(sender, FrameworkElement).Tag
        Dim Bool As Boolean = Choice = "0"
        For i = 1 To glTeamsDB.Count - 1
            glTeamsDB(i).ControlNew = Bool
        Next

        ShowAdminOptions()
    End Sub
    Public Sub Profileteams_Click(sender As Object, e As RoutedEventArgs)

        Dim Choice = CType(sender, FrameworkElement).Tag
        Dim Bool As Boolean = Choice = "0"
        For i = 1 To glTeamsDB.Count - 1
            ' Both profile flags are set together, so "Use NO Profiles" also turns off the default
            ' profile.
            glTeamsDB(i).Profile.UseProfile = Bool
            glTeamsDB(i).Profile.UseDefprofile = Bool
        Next
        ShowAdminOptions()
    End Sub

    ''' <summary>
    ''' Builds the sound page: announcer checkboxes and general sound settings bound to
    ''' glUserOptions (BindTo 2), plus a three-way dice sound choice.
    ''' </summary>
    Public Sub ShowSoundOptions()
        Dim stk1 = New StackPanel
        Dim stk2 = New StackPanel
        Dim stk3 = New StackPanel

        ' Only the first two returned columns are filled on this page.
        GetStacks(stk1, stk2, stk3)

        ' SOUND OPTIONS
        ' -------------

        Dim g As Grid = AddGridStructureOption("Ed Marsh Announces", stk1, glSeasonW)

        g.Children.Add(GetOptionsCheckbox(g, "Game Introduction / Signoff", "Radio_Intro", 2))
        g.Children.Add(GetOptionsCheckbox(g, "Announce Start of Inning", "Radio_InnStart", 2))
        g.Children.Add(GetOptionsCheckbox(g, "Announce End of Inning", "Radio_InnEnd", 2))
        g.Children.Add(GetOptionsCheckbox(g, "Announce Each At Bat", "Radio_AtBat", 2))
        g.Children.Add(GetOptionsCheckbox(g, "Announce Highlights", "Radio_Highlight", 2))
        g.Children.Add(GetOptionsCheckbox(g, "Announce Substitutions", "Radio_Sub", 2))
        g.Children.Add(GetOptionsCheckbox(g, "Announce Infield Depth", "Radio_Infield", 2))
        g.Children.Add(GetOptionsCheckbox(g, "In Booth", "Radio_Booth", 2))
        g.Children.Add(GetOptionsCheckbox(g, "Allow Announcer to Finish", "Radio_Finish", 2))

        Dim stk As StackPanel

        g = AddGridStructureOption("Dice Rolling", stk1, glSeasonW)
        ' The dice radio tags are 1 to 3, while the loop runs 0 to 2. DiceSound is therefore
        ' stored 1-based, and a value of 2 checks "On Felt".
        For i = 0 To 2
            stk = GetOptionsStackPanel(g)

            Dim txt As String = ""
            Select Case i
                Case 0
                    txt = "On Wood"
                Case 1
                    txt = "On Felt"
                Case 2
                    txt = "In Cardboard Box"
            End Select
            Dim rbtn = GetOptionsRadioButton(txt)
            rbtn.Tag = Format(i + 1)
            rbtn.GroupName = "dice"
            rbtn.IsChecked = glUserOptions.DiceSound = i + 1
            ' The handler is attached after IsChecked is set. Building the page therefore does not
            ' write DiceSound back.
            AddHandler rbtn.Checked, AddressOf DiceSound_Checked

            stk.Children.Add(rbtn)
        Next

        ' OPTIONS COMMON
        ' --------------

        g = AddGridStructureOption("General Sound Settings", stk2, glSeasonW)
        ' The volume slider uses the default 0 to 1 range, shown to the user as 0% to 100%.
        g.Children.Add(GetOptionsSlider(g, "Volume", " 0% ", " 100%", "Volume", 2))
        g.Children.Add(GetOptionsCheckbox(g, "Play Game Intro", "GameIntroSound", 2))
        g.Children.Add(GetOptionsCheckbox(g, "Play 7th Inning Stretch", "Play7th", 2))
        g.Children.Add(GetOptionsCheckbox(g, "Play Tabletop Sounds", "TableTopSound", 2))
        g.Children.Add(GetOptionsCheckbox(g, "Play Crowd Background", "BackGroundSound", 2))
        g.Children.Add(GetOptionsCheckbox(g, "Play Game Stadium Sounds", "InGameSound", 2))
        g.Children.Add(GetOptionsCheckbox(g, "Stop Crowd on next At Bat", "StopCrowd", 2))

    End Sub

    Public Sub DiceSound_Checked(sender As Object, e As RoutedEventArgs)
        ' The tag is read from e.Source, the radio button that became checked, and Val turns "1"
        ' to "3" into the stored number.
        Dim Choice = CType(e.Source, FrameworkElement).Tag

        glUserOptions.DiceSound = Val(Choice)

    End Sub

    ''' <summary>
    ''' Builds the season options page: game play, display, usage, balk, awards, AI confirmation and
    ''' general rules in the first two columns. The third column holds the refresh, closer and
    ''' unscheduled-game tools. Several groups appear only outside playoffs or when real
    ''' transactions are off.
    ''' </summary>
    Public Sub ShowSeasonOptions()
        Dim stk1 = New StackPanel
        Dim stk2 = New StackPanel
        Dim stk3 = New StackPanel

        Dim g As Grid
        Dim sp As StackPanel

        GetStacks(stk1, stk2, stk3)

        ' Game Play
        ' ---------

        g = AddGridStructureOption("Game Play", stk1, glSeasonW)
        g.Children.Add(GetOptionsCheckbox(g, "Play in strict order", "StrictSchedule", 1))

        g = AddGridStructureOption("Display Options", stk1, glSeasonW)
        g.Children.Add(GetOptionsCheckbox(g, "Filter pitchers", "ShowPitchers", 1))

        ' Standings options are left off the page during playoffs.
        If Not glMiscDB.Playoff Then
            g.Children.Add(GetOptionsCheckbox(g, "Display actual standings", "RealStandings", 1))
            g.Children.Add(GetOptionsCheckbox(g, "Display wild card standings", "ShowWC", 1))
        End If

        g = AddGridStructureOption("Usage Options", stk1, glSeasonW)
        ' When real transactions are on, the four usage rules are not offered. Their stored values
        ' are left unchanged.
        If Not glSeasonOptions.RealTrans Then
            g.Children.Add(GetOptionsCheckbox(g, "Missed game rule", "MissedGames", 1))
            g.Children.Add(GetOptionsCheckbox(g, "Force top player usage", "Usage_Force", 1))
            g.Children.Add(GetOptionsCheckbox(g, "Strict rotation", "StrictRotation", 1))
            g.Children.Add(GetOptionsCheckbox(g, "All-Franchise usage", "RAFTUsage", 1))

        End If
        g.Children.Add(GetOptionsCheckbox(g, "Early Hook/CG Ratings", "EH", 1))
        g.Children.Add(GetOptionsCheckbox(g, "Early era CG Rating Rules", "EarlyEraBoost", 1))

        'SCALE USAGE
        ' -----------
        sp = GetOptionsStackPanel(g)
        sp = GetOptionsStackPanel(g)
        AddStkTB(sp, "Usage Games", 0, "$--", "")
        ' Usage_Games is registered by name here and is one of the names RefreshSeasonOptions
        ' releases on close.
        sp.Children.Add(GetOptionsTextBox(sp, "Usage_Games", 1, 50, False))
        g.Children.Add(GetOptionsCheckbox(g, "Scale to usage games", "ScaleUsage", 1))
        g.Children.Add(GetOptionsCheckbox(g, "Early era rest chart", "EarlyRestChart", 1))

        ' BALK RATING
        ' -----------

        g = AddGridStructureOption("Balk Rating", stk1, glSeasonW)
        ' Balk rating ranges 0 to 5, bound to glSeasonOptions.Balk.
        g.Children.Add(GetOptionsSlider(g, "Balk Rating:", "0 ", " 5", "Balk", 1, , 5))


        ' AWARDS
        ' ------


        If Not glMiscDB.Playoff Then

            ' Set once the named award text boxes exist, so RefreshSeasonOptions knows to commit
            ' and unregister them when the screen closes.
            glData.OptionNames = True

            ' The award group goes in the second column, below nothing, since this is the first
            ' group there.
            g = AddGridStructureOption("Season Awards", stk2, glSeasonW)

            g.Children.Add(GetOptionsCheckbox(g, "Batting award by league", "MVP_By_League", 1))
            g.Children.Add(GetOptionsCheckbox(g, "Pitching award by league", "CY_By_League", 1))
            sp = GetOptionsStackPanel(g)
            sp.Orientation = Orientation.Vertical
            AddStkTB(sp, "Batting Award Name", 0, "$--", "")
            sp.Children.Add(GetOptionsTextBox(sp, "MVP_Name", 1, glSeasonW.ActualWidth / 4.2, True))
            AddStkTB(sp, "Pitching Award Name", 0, "$--", "")
            sp.Children.Add(GetOptionsTextBox(sp, "CY_Name", 1, glSeasonW.ActualWidth / 4.2, True))
        End If

        ' AI OPTIONS
        ' -------

        g = AddGridStructureOption("AI Control Options", stk2, glSeasonW)

        ' These AI confirmation flags bind to glUserOptions (BindTo 2), not to the season.
        g.Children.Add(GetOptionsCheckbox(g, "Confirm AI Pinch Hitting", "AIConfirmPH", 2))
        g.Children.Add(GetOptionsCheckbox(g, "Confirm AI Pinch Running", "AIConfirmPR", 2))
        g.Children.Add(GetOptionsCheckbox(g, "Confirm AI Pitcher Batting", "AIConfirmPitcher", 2))

        g.Children.Add(GetOptionsCheckbox(g, "Confirm AI IBB Decision", "AIConfirmIBB", 2))
        g.Children.Add(GetOptionsCheckbox(g, "Confirm AI Bunt Decision", "AIConfirmBunt", 2))
        g.Children.Add(GetOptionsCheckbox(g, "Confirm AI H&R Decision", "AIConfirmHR", 2))

        ' GENRAL OPTIONS
        ' --------------

        g = AddGridStructureOption("General Options", stk2, glSeasonW)

        g.Children.Add(GetOptionsCheckbox(g, "Prevent AP of Controlled Team", "NOAPControl", 2))
        g.Children.Add(GetOptionsCheckbox(g, "Automatic AI vs Controlled Team", "AutoAI", 2))
        g.Children.Add(GetOptionsCheckbox(g, "Set Game Simulcast non-Controlled Teams to AI Control", "GSAI", 2))
        g.Children.Add(GetOptionsCheckbox(g, "Allow Game/Stats Input/Editing", "AllowEdits", 1))
        g.Children.Add(GetOptionsCheckbox(g, "Allow Player Rating Editing", "AllowPlayerEdits", 1))
        ' The result of iSSaveGame() is passed as Disabled, so the Undo box is greyed out whenever
        ' that call returns True. It is still bound either way.
        g.Children.Add(GetOptionsCheckbox(g, "Allow Last Play Undo/Disable Play Input", "Undo", 1, , (iSSaveGame())))
        g.Children.Add(GetOptionsCheckbox(g, "Flag Undo with *", "ShowUndo", 1))

        g = AddGridStructureOption("Season Refresh", stk3, glSeasonW)
        g.RowDefinitions.Add(New RowDefinition)
        AddGridTB(g, "This will RESET the season and then re-import the existing boxscores.", Brushes.Black, 1, 0, "L.", 10, 1, 1, "", "")
        g.RowDefinitions.Add(New RowDefinition)
        g.RowDefinitions.Add(New RowDefinition)
        ' The button rows are fixed at 2 and 3, so they sit beneath the explanatory text in row 1.
        g.Children.Add(AddButton("REFRESH Season", "", 19, 2, 0, True, False, False, True, 1, False, 0, 1, False, False, False))
        g.Children.Add(AddButton("Reset Start Date", "", 1999, 3, 0, True, False, False, False, 1, False, 0, 1, False, False, False))

        ' Add CLOSERS
        g = AddGridStructureOption("Global Closer Setting", stk3, glSeasonW)
        g.RowDefinitions.Add(New RowDefinition)
        AddGridTB(g, "These options will either clear all closer designations or add the default closer settings.", Brushes.Black, 1, 0, "L.", 10, 1, 1, "", "")
        g.RowDefinitions.Add(New RowDefinition)
        AddGridTB(g, "Clearing closer designations will increase the usage for late inning pitchers.", Brushes.Black, 2, 0, "L.", 10, 1, 1, "", "")
        g.RowDefinitions.Add(New RowDefinition)
        g.RowDefinitions.Add(New RowDefinition)
        ' The two closer buttons sit in rows 3 and 4, under the two lines of explanation in rows 1
        ' and 2.
        g.Children.Add(AddButton("CLEAR All Closers", "", 20000, 3, 0, True, False, False, False, 1, False, 0, 1, False, False, False))
        g.Children.Add(AddButton("LOAD Closer Settings", "", 20001, 4, 0, True, False, False, False, 1, False, 0, 1, False, False, False))


        ' The add-game tools appear only outside playoffs and when the schedule list has more than
        ' two entries. Entry 0 is excluded by Count - 1.
        If glScheduleDB.Count - 1 > 1 And Not glMiscDB.Playoff Then
            g = AddGridStructureOption("Add Un-scheduled Game", stk3, glSeasonW)
            g.RowDefinitions.Add(New RowDefinition)
            AddGridTB(g, "You can add an unscheduled game to the end of the schedule.  On a season reset, this game will be removed.", Brushes.Black, 1, 0, "L.", 10, 1, 1, "", "")

            sp = GetOptionsStackPanel(g)
            sp.Orientation = Orientation.Vertical
            ' Seeds glData with the last scheduled game's date before DatePlus adjusts it. The
            ' Day, Month and Year boxes are pre-filled from glData afterwards.
            glData.Day = glScheduleDB(glScheduleDB.Count - 1).Day
            glData.Month = glScheduleDB(glScheduleDB.Count - 1).Month
            glData.Year = glScheduleDB(glScheduleDB.Count - 1).Year
            DatePlus()

            sp.Orientation = Orientation.Horizontal
            AddStkTB(sp, "Day", 0, "$--", "")
            ' Note "AG" sends each edit to GameDate_Changed instead of Options_Changed, so every
            ' keystroke revalidates through CheckAddGame. mTB keeps the three boxes for
            ' CheckAddGame and AddGame to read.
            sp.Children.Add(GetOptionsTextBox(sp, "Add_Day", 1, glSeasonW.ActualWidth / 30, False, glSeasonW.ActualWidth / 30, "AG"))
            mTB(0) = sp.Children(sp.Children.Count - 1)
            AddStkTB(sp, "Month", 0, "$--", "")
            sp.Children.Add(GetOptionsTextBox(sp, "Add_Month", 1, glSeasonW.ActualWidth / 30, False, glSeasonW.ActualWidth / 30, "AG"))
            mTB(1) = sp.Children(sp.Children.Count - 1)
            AddStkTB(sp, "Year", 0, "$--", "")
            sp.Children.Add(GetOptionsTextBox(sp, "Add_Year", 1, glSeasonW.ActualWidth / 20, False, glSeasonW.ActualWidth / 30, "AG"))
            mTB(2) = sp.Children(sp.Children.Count - 1)

            ' Filling the boxes raises TextChanged. The ADD button is still hidden at the end of
            ' the build, because mBorder is hidden after it is created.
            mTB(0).Text = glData.Day
            mTB(1).Text = glData.Month
            mTB(2).Text = glData.Year

            ' Both team slots are cleared, so no game can be added until two teams are chosen
            ' again.
            mTeams(0) = 0
            mTeams(1) = 0
            g.RowDefinitions.Add(New RowDefinition)

            Dim cb = New ComboBox
            With cb
                .FontSize = GetFontSize(10, False)
                ' Combo index i stands for glTeamSort(i), and item 0 is a visible "Select Team"
                ' entry that the change handlers ignore.
                For i = 0 To glTeamsDB.Count - 1
                    Dim cbi As New ComboBoxItem
                    If i = 0 Then
                        cbi.Content = "Select Team"
                        cbi.Tag = "0"
                    Else
                        cbi.Content = Trim(fGetNameT(glTeamSort(i), False))
                        cbi.Tag = Format(glTeamSort(i))
                    End If
                    .FontSize = GetFontSize(10, False)
                    .Items.Add(cbi)
                Next

                .Margin = New Thickness(GetFontSize(5, False))
                .Width = glSeasonW.ActualWidth / 6
                .IsEnabled = True
                AddHandler cb.SelectionChanged, AddressOf AddGame0_Changed
                Grid.SetRow(cb, g.RowDefinitions.Count - 1)
                g.Children.Add(cb)
                ' Selecting index 0 with the handler attached runs AddGame0_Changed, which exits
                ' at once.
                .SelectedIndex = 0
            End With

            g.RowDefinitions.Add(New RowDefinition)
            cb = New ComboBox
            With cb
                .FontSize = GetFontSize(10, False)
                For i = 0 To glTeamsDB.Count - 1
                    Dim cbi As New ComboBoxItem
                    If i = 0 Then
                        cbi.Content = "Select Team"
                        cbi.Tag = "0"
                    Else
                        cbi.Content = Trim(fGetNameT(glTeamSort(i), False))
                        cbi.Tag = Format(glTeamSort(i))
                    End If
                    .FontSize = GetFontSize(10, False)
                    .Items.Add(cbi)
                Next
                .Margin = New Thickness(GetFontSize(5, False))
                .Width = glSeasonW.ActualWidth / 6
                .IsEnabled = True
                AddHandler cb.SelectionChanged, AddressOf AddGame1_Changed
                Grid.SetRow(cb, g.RowDefinitions.Count - 1)
                g.Children.Add(cb)
                .SelectedIndex = 0
            End With
            g.RowDefinitions.Add(New RowDefinition)
            g.Children.Add(AddButton("ADD Game", "", 20, g.RowDefinitions.Count - 1, 0, True, False, False, True, 1, False, 0, 1, False, False, False))
            ' The ADD button's border is kept in mBorder. CheckAddGame shows or hides it, and
            ' AddGame treats its visibility as the go-ahead.
            mBorder = g.Children(g.Children.Count - 1)
            mBorder.Visibility = Visibility.Hidden
        End If
    End Sub

    ''' <summary>
    ''' Starts as a detached Border, so CheckAddGame can set Visibility even before
    ''' ShowSeasonOptions has built the real button.
    ''' </summary>
    Private mBorder As Border = New Border


    Public Sub ClearClosersNew(sender As Object, e As RoutedEventArgs)
        ' Marking the event handled stops it from bubbling to other handlers on the page.
        e.Handled = True
        file_LoadSaveSeason.ClearClosers()

        RooMessage("CLOSERS CLEARED", "All closer designations have been removed", False)

    End Sub
    Public Sub SetCloserUsageNew(sender As Object, e As RoutedEventArgs)
        ' Handled for the same reason as ClearClosersNew before the default closers are loaded.
        e.Handled = True
        file_LoadSaveSeason.SetCloserUsage()
        RooMessage("CLOSERS ADDED", "Default closer designations have been ADDED", False)

    End Sub
    Public Sub GameDate_Changed(sender As Object, e As RoutedEventArgs)
        ' Any change to the Day, Month or Year box re-runs the date and team checks.
        CheckAddGame()
    End Sub

    ''' <summary>
    ''' Appends one unscheduled game using the two chosen teams and the typed date. It then updates
    ''' rotations and team game counts, saves the season and redraws the season options page.
    ''' </summary>
    Public Sub AddGame()
        ' Validation is repeated here so the decision uses the current text, not the state from
        ' the last keystroke.
        CheckAddGame() ' Check we are adding the game to the end not dates of games played.

        Call DoEvents()
        ' The ADD button's visibility is the only gate. It is Visible only after CheckAddGame
        ' accepted both teams and the date.
        If mBorder.Visibility = Visibility.Visible Then
            glScheduleDB.Add(New c_ScheduleDB)

            With glScheduleDB(glScheduleDB.Count - 1)
                .Day = Val(mTB(0).Text)
                .Month = CInt(Val(mTB(1).Text))
                .Year = CInt(Val(mTB(2).Text))
                ' The new entry gets Game_No -1 instead of a sequence number.
                .Game_No = -1
                .Team(0) = mTeams(0)
                .Team(1) = mTeams(1)
                ' Both rotations are updated before SetTeamGames, and that runs before the injury
                ' step below reads glTeamGamesDB.
                SetRotations(mTeams(0))
                SetRotations(mTeams(1))
                SetTeamGames()


                ' Only with Roster25 on, for each of the two teams, every player on that team
                ' copies injury entry INJ(n - 1, 0) into INJ(n, 0), where n is the team's
                ' Games(0). With Games(0) = 12, INJ(12, 0) takes the value of INJ(11, 0). A count
                ' of 0 is skipped, since there is no earlier entry.
                If glSeasonOptions.Roster25 = True Then
                    ' Unset injuries starting on game
                    For j = 0 To 1

                        ' Are we starting injury this game?
                        ' ---------------------------------

                        Dim iGame = CInt(glTeamGamesDB(mTeams(j)).Games(0))
                        If iGame > 0 Then
                            For k = 1 To glBattersDB.Count - 1
                                If glBattersDB(k).Team = mTeams(j) Then
                                    glBattersDB(k).Profile.INJ(CInt(glTeamGamesDB(mTeams(j)).Games(0)), 0) = glBattersDB(k).Profile.INJ(CInt(glTeamGamesDB(mTeams(j)).Games(0) - 1), 0)
                                End If
                            Next
                            For k = 1 To glPitchersDB.Count - 1
                                If glPitchersDB(k).Team = mTeams(j) Then
                                    glPitchersDB(k).Profile.INJ(CInt(glTeamGamesDB(mTeams(j)).Games(0)), 0) = glPitchersDB(k).Profile.INJ(CInt(glTeamGamesDB(mTeams(j)).Games(0) - 1), 0)
                                End If
                            Next
                        End If


                    Next

                End If


                ' The season is saved before the page is rebuilt. ShowOptionsScreen(3) then
                ' rebuilds the form, clears the team choices and hides the ADD button again.
                LoadSaveSeason(False, False)
                ShowOptionsScreen(3)
            End With
        End If
    End Sub
    ''' <summary>
    ''' Team numbers chosen in the two add-game combos, stored as Team(0) and Team(1) of the new
    ''' game. 0 means not chosen.
    ''' </summary>
    Private mTeams As Integer() = New Integer() {0, 0}
    ''' <summary>
    ''' The Day, Month and Year text boxes of the add-game form, in that order.
    ''' </summary>
    Private mTB As TextBox() = New TextBox(2) {}
    ''' <summary>
    ''' Full paths of the zip files listed in the import combo, offset by one from the combo index.
    ''' </summary>
    Private mName As Collection(Of String) = New Collection(Of String)
    Private Sub AddGame0_Changed(sender As Object, e As SelectionChangedEventArgs)
        If sender.selectedindex <= 0 Then Exit Sub
        ' The same team cannot be picked in both combos. Choosing it resets this combo to the
        ' placeholder, and that re-entry exits at the index check.
        If mTeams(1) = glTeamSort(sender.SelectedIndex) Then
            sender.selectedindex = 0
        Else
            ' Stores the team, then rechecks whether the ADD button may be shown.
            mTeams(0) = glTeamSort(sender.SelectedIndex)
            CheckAddGame()
        End If
    End Sub
    ''' <summary>
    ''' Mirror of AddGame0_Changed for the second team slot.
    ''' </summary>
    Private Sub AddGame1_Changed(sender As Object, e As SelectionChangedEventArgs)
        If sender.selectedindex <= 0 Then Exit Sub
        If mTeams(0) = glTeamSort(sender.SelectedIndex) Then
            sender.selectedindex = 0
        Else
            mTeams(1) = glTeamSort(sender.SelectedIndex)
            CheckAddGame()
        End If
    End Sub
    ''' <summary>
    ''' Shows the ADD button only when both teams are chosen and the typed date is not before the
    ''' last scheduled game. The date is compared by year, then month, then day. With the last game
    ''' on 30/9/1977, 1/10/1977 passes because the month is later, 29/9/1977 fails on the day, and
    ''' 30/9/1977 itself passes.
    ''' </summary>
    Public Sub CheckAddGame()
        Dim b As Boolean = True
        ' A zero in either slot means a team has not been picked yet.
        If mTeams(0) = 0 Or mTeams(1) = 0 Then b = False

        ' Check Game _Date Entries
        ' ------------------------
        If Val(mTB(2).Text) < glScheduleDB(glScheduleDB.Count - 1).Year Then b = False
        ' Non-numeric text reads as 0 through Val, so an empty or invalid year fails the first
        ' test.
        If Val(mTB(2).Text) = glScheduleDB(glScheduleDB.Count - 1).Year And Val(mTB(1).Text) < glScheduleDB(glScheduleDB.Count - 1).Month Then b = False
        If Val(mTB(2).Text) = glScheduleDB(glScheduleDB.Count - 1).Year And Val(mTB(1).Text) = glScheduleDB(glScheduleDB.Count - 1).Month Then
            If Val(mTB(0).Text) < glScheduleDB(glScheduleDB.Count - 1).Day Then b = False
        End If
        If b Then
            mBorder.Visibility = Visibility.Visible

        Else
            mBorder.Visibility = Visibility.Hidden

        End If

    End Sub

    ''' <summary>
    ''' Builds the display page: ballpark look and opacity, general display, default team,
    ''' animation, game flow and test options. All bind to glUserOptions except the two season-bound
    ''' items noted below.
    ''' </summary>
    Public Sub ShowDisplayOptions()
        Dim stk1 = New StackPanel
        Dim stk2 = New StackPanel
        Dim stk3 = New StackPanel
        Dim rb As RadioButton
        GetStacks(stk1, stk2, stk3)

        ' GAME DISPLAY SETTINGS
        ' ---------------------

        Dim g As Grid = AddGridStructureOption("Ballpark Display Settings", stk1, glSeasonW)

        g.Children.Add(GetOptionsCheckbox(g, "White Chartbook", "WhiteCB", 2))

        ' Field radio tags are 0 to 2 and are stored directly in glUserOptions.Field, which
        ' SetStadiumOptions reads as transparent, green or grass.
        For i = 0 To 2
            Dim sp = GetOptionsStackPanel(g)

            Dim txt As String = ""
            Select Case i
                Case 0
                    txt = "Transparent Field"
                Case 1
                    txt = "Green Background"
                Case 2
                    txt = "Grass Background"
            End Select
            rb = GetOptionsRadioButton(txt)
            rb.Tag = Format(i)
            rb.GroupName = "field"
            rb.Name = "field_" & Format(i)
            ' Each radio is registered by name in the window's name scope under field_0 to
            ' field_2.
            RegisterName(rb.Name, rb)
            rb.IsChecked = glUserOptions.Field = i
            ' Attached after IsChecked is set, so building the page does not call Field_Checked.
            AddHandler rb.Checked, AddressOf Field_Checked

            sp.Children.Add(rb)
        Next
        g.Children.Add(GetOptionsCheckbox(g, "Custom Backdrop", "CustomBackdrop", 2))
        g.Children.Add(GetOptionsCheckbox(g, "Display Fielder Photos", "ShowFielders", 2))
        g.Children.Add(GetOptionsCheckbox(g, "Display Fielder Photos After Play", "ShowFieldersInPlay", 2))
        g.Children.Add(GetOptionsCheckbox(g, "Display Ballpark Card", "ShowPark", 2))
        g.Children.Add(GetOptionsCheckbox(g, "Display Dice instead of Numbers", "Dice", 2))
        g.Children.Add(GetOptionsCheckbox(g, "Highlight Card Results in Yellow", "HighLightCard", 2))
        g.Children.Add(GetOptionsCheckbox(g, "Display Alternative Chartbook Results", "GrayChartbook", 2))
        g.Children.Add(GetOptionsCheckbox(g, "Show Batter/Pitcher Matchup", "ShowMatchup", 2))
        g.Children.Add(GetOptionsCheckbox(g, "Auto Hide Icons", "AutoHideIcons", 2))
        g.Children.Add(GetOptionsCheckbox(g, "Hide Batter/Pitcher Cards", "HideBP", 2))


        g = AddGridStructureOption("Ballpark Opacity Settings", stk1, glSeasonW)
        ' The opacity sliders use the default 0 to 1 range. SetStadiumOptions assigns the values
        ' straight to brush Opacity.
        g.Children.Add(GetOptionsSlider(g, "Chartbook:", "0% ", " 100%", "CBOpacity", 2))
        g.Children.Add(GetOptionsSlider(g, "Scoreboard:", "0% ", " 100%", "SBOpacity", 2))
        g.Children.Add(GetOptionsSlider(g, "Field:", "0% ", " 100%", "FieldOpacity", 2))
        g.Children.Add(GetOptionsSlider(g, "Card:", " 0% ", " 100%", "CardOpacity", 2))
        g.Children.Add(GetOptionsCheckbox(g, "Transparent Cards", "TransparentCards", 2))
        g.Children.Add(GetOptionsCheckbox(g, "Transparent Lineups", "TransparentLineups", 2))

        ' GENERAL DISPLAY OPTIONS
        ' -----------------------

        g = AddGridStructureOption("General Display Options", stk3, glSeasonW)
        ' Font size adjustment runs from -3 to 10, while card and ballpark font adjustments run
        ' from -3 to 3.
        g.Children.Add(GetOptionsSlider(g, "Font Size Adjustment", " Small ", " Large", "FontAdd", 2, -3, 10))
        g.Children.Add(GetOptionsSlider(g, "Player Card Font Size Adjustment", " -3 ", " +3", "CardFontAdd", 2, -3, 3))
        g.Children.Add(GetOptionsSlider(g, "Ballpark Font Size Adjustment", " -3 ", " +3", "ParkFontAdd", 2, -3, 3))


        'DEFAULT TEAM
        '-------------

        If glData.OptionNo <> 1 And glYear <> "" Then
            ' The default team combo appears only when not creating a season and a year is loaded,
            ' because it needs the team list.
            g.RowDefinitions.Add(New RowDefinition)
            Dim sp = New StackPanel
            sp.Orientation = Orientation.Horizontal
            Dim cb = New ComboBox
            Grid.SetRow(sp, g.RowDefinitions.Count - 1)

            AddStkTB(sp, "Open Season on Team Screen", 0, "--$", "")
            g.Children.Add(sp)
            sp.Children.Add(cb)
            With cb

                .Items.Clear()
                .HorizontalAlignment = HorizontalAlignment.Left
                .Width = glSeasonW.ActualWidth / 8
                .Margin = New Thickness(GetThickness(8))
                .FontSize = GetFontSize(10, False)
                .Height = glSeasonW.ActualHeight / 35
                ' Item 0 "NO Team" has no tag and maps to TeamTrack 0 in DisplayTeam_Changed.
                ' Items 1 onward stand for glTeamSort(i).
                Dim cbi = New ComboBoxItem
                cbi.Content = " -- NO Team -- "
                .Items.Add(cbi)
                Dim i_Team = 0
                For i = 1 To glTeamsDB.Count - 1
                    cbi = New ComboBoxItem
                    cbi.Content = Trim(fGetNameT(glTeamSort(i), False))
                    cbi.Tag = Format(glTeamSort(i))
                    If glSeasonOptions.TeamTrack = glTeamSort(i) Then i_Team = i
                    .Items.Add(cbi)
                Next
                AddHandler cb.SelectionChanged, AddressOf DisplayTeam_Changed
                .Margin = New Thickness(GetFontSize(5, False), 0, GetFontSize(5, False), 0)
                ' Setting the index after the handler is attached raises DisplayTeam_Changed,
                ' which writes the same TeamTrack back.
                .SelectedIndex = i_Team
            End With
        End If

        g.Children.Add(GetOptionsCheckbox(g, "Show Drop-Down Season Selection", "ShowSeasonDD", 2))
        g.Children.Add(GetOptionsCheckbox(g, "Show Default Player Photo", "DefaultPhoto", 2))
        g.Children.Add(GetOptionsCheckbox(g, "Display Landscape Ballpark", "LandStadium", 2))
        g.Children.Add(GetOptionsCheckbox(g, "Actual Replay Card Fonts", "ReplayFonts", 2))
        g.Children.Add(GetOptionsCheckbox(g, "Play Result - Use Fielding Position Numbers (e.g. 4-6-3)", "PosNumber", 2))
        g.Children.Add(GetOptionsCheckbox(g, "Display Replay W-L Records", "ReplayWL", 2))
        g.Children.Add(GetOptionsCheckbox(g, "Display Current Pitching Stats on Pitcher Batting Card", "ShowPitcherStats", 2))
        g.Children.Add(GetOptionsCheckbox(g, "Display Replay Stats on Cards", "ReplayOnCards", 2))
        g.Children.Add(GetOptionsCheckbox(g, "Graphical Schedule Screen", "GraphicalSchedule", 2))
        g.Children.Add(GetOptionsCheckbox(g, "White Background", "WhiteBackground", 2))
        g.Children.Add(GetOptionsCheckbox(g, "Tooltips", "ToolTips", 2))
        g.Children.Add(GetOptionsCheckbox(g, "Edit Park Graphics", "EditParks", 2))
        g.Children.Add(GetOptionsCheckbox(g, "Click/Keypress to Close Park Entrance", "ClickEntrance", 2))
        g.Children.Add(GetOptionsCheckbox(g, "Show PA in Games on Availabilty Screen", "UsePA", 2))
        ' Park picture delay ranges 0 to 5, labelled in seconds.
        g.Children.Add(GetOptionsSlider(g, "Park Picture Delay ", " 0 Sec ", " 5 Sec", "DelayPark", 2, , 5))
        ' Binds to glSeasonOptions.ShowPitchers, the same property as "Filter pitchers" on the
        ' season page, so the two boxes change one value.
        g.Children.Add(GetOptionsCheckbox(g, "Hide Pitchers in Batting Availability", "ShowPitchers", 1))

        g = AddGridStructureOption("Animation Options", stk2, glSeasonW)
        g.Children.Add(GetOptionsCheckbox(g, "Animate Dice Rolls", "AnimateDiceRolls", 2))
        g.Children.Add(GetOptionsSlider(g, "Dice Roll Speed", " Slow ", " Fast", "AnimateDiceRollsSpeed", 2))
        g.Children.Add(GetOptionsCheckbox(g, "Animate Base Runners", "AnimateRunners", 2))
        g.Children.Add(GetOptionsSlider(g, "Base Runner Speed", " Slow ", " Fast", "AnimateRunnersSpeed", 2))

        g = AddGridStructureOption("Game Flow Options", stk2, glSeasonW)
        g.Children.Add(GetOptionsSlider(g, "Player Card Result Delay", " Slow ", " Fast", "PlayercardSpeed", 2))
        g.Children.Add(GetOptionsCheckbox(g, "Confirm Manual Dice Entry", "ConfirmDice", 2))
        g.Children.Add(GetOptionsSlider(g, "Chartbook Speed", " Slow ", " Fast", "ChartbookSpeed", 2))
        g.Children.Add(GetOptionsCheckbox(g, "Click to End Play", "ClickEOP", 2))
        g.Children.Add(GetOptionsCheckbox(g, "Click to End RARE Play", "ClickEOPRare", 2))
        g.Children.Add(GetOptionsSlider(g, "End of Play Delay", " Slow ", " Fast", "EOPSpeed", 2))

        ' The test group is added only when glData.Test is set.
        If glData.Test Then
            g = AddGridStructureOption("Test Options", stk3, glSeasonW)
            g.Children.Add(GetOptionsCheckbox(g, "Test Rare Plays", "TestRare", 2))
        End If

    End Sub
    Private Sub DisplayTeam_Changed(sender As Object, e As SelectionChangedEventArgs)
        ' Index 0 (NO Team) or no selection clears TeamTrack. Other indexes map through
        ' glTeamSort.
        If sender.selectedindex < 1 Then
            glSeasonOptions.TeamTrack = 0
        Else
            glSeasonOptions.TeamTrack = glTeamSort(sender.SelectedIndex)
        End If
    End Sub

    ''' <summary>
    ''' Builds the replay rules page. Rule checkboxes and the pitcher card radios bind to
    ''' glSeasonOptions, while AutoInfield and DefaultSettings bind to glUserOptions. CloseOptions
    ''' copies many of these season fields into DefaultOptions.xml when DefaultSettings is ticked.
    ''' </summary>
    Public Sub ShowReplayOptions()

        Dim stk1 = New StackPanel
        Dim stk2 = New StackPanel
        Dim stk3 = New StackPanel
        Dim rb As RadioButton

        GetStacks(stk1, stk2, stk3)

        Dim stk = New StackPanel

        Dim g As Grid = AddGridStructureOption("Replay Game options", stk1, glSeasonW)

        g.Children.Add(GetOptionsCheckbox(g, "Ballpark effects", "BPE", 1))
        g.Children.Add(GetOptionsCheckbox(g, "2D6 Ballparks (if available)", "BP2D6", 1))
        g.Children.Add(GetOptionsCheckbox(g, "All-Franchise Ballparks (if available)", "BPRAFT", 1))

        ' AddGridRow inserts a spacer row an eightieth of the window height tall between rule
        ' groups.
        AddGridRow(g, glSeasonW.ActualHeight / 80)

        g.Children.Add(GetOptionsCheckbox(g, "Column 4 umpire", "Col4Umpire", 1))
        g.Children.Add(GetOptionsCheckbox(g, "Column 6 HR reroll", "Col6HR", 1))
        AddGridRow(g, glSeasonW.ActualHeight / 80)

        g.Children.Add(GetOptionsCheckbox(g, "Re-roll for fielding positions", "RerollFielders", 1))
        g.Children.Add(GetOptionsCheckbox(g, "2014 Chartbook Amendments", "CB2014", 1))
        g.Children.Add(GetOptionsCheckbox(g, "2014 Rare Play Home Advantage", "HomeAdvantage", 1))

        g.Children.Add(GetOptionsCheckbox(g, "Column 4 DP pivot", "Col4Pivot", 1))
        g.Children.Add(GetOptionsCheckbox(g, "Column 5 Base Action Reroll", "Col5New", 1))

        ' Use Chartbook Inflield positioning
        g.Children.Add(GetOptionsCheckbox(g, "Use Chartbook Infield Positioning", "AutoInfield", 2))


        g = AddGridStructureOption("Replay Pitcher options", stk1, glSeasonW)

        ' Pitcher card tags 0 to 2 are stored directly in glSeasonOptions.Pitcher, the same field
        ' fLoadDefaultOptions sets to 0.
        For i = 0 To 2
            stk = GetOptionsStackPanel(g)

            Dim txt As String = ""
            Select Case i
                Case 0
                    txt = "6 x 6 pitcher cards"
                Case 1
                    txt = "1 x 6 pitcher cards"
                Case 2
                    txt = "1 x 6 pitcher cards 6 x 6 grid"
            End Select
            rb = GetOptionsRadioButton(txt)
            rb.Tag = Format(i)
            rb.GroupName = "pitcher"
            rb.Name = "pitcher_" & Format(i)
            RegisterName(rb.Name, rb)

            rb.IsChecked = glSeasonOptions.Pitcher = i
            ' The handler is attached after IsChecked is set, so the initial selection is not
            ' written back through Pitcher_Checked.
            AddHandler rb.Checked, AddressOf Pitcher_Checked

            stk.Children.Add(rb)
        Next

        g.Children.Add(GetOptionsCheckbox(g, "Use BF for starter endurance", "BF", 1))
        g.Children.Add(GetOptionsCheckbox(g, "Strict starter's BF usage", "StrictBF", 1))

        g.Children.Add(GetOptionsCheckbox(g, "Relief pitcher's option", "ReliefPitcherOption", 1))
        g.Children.Add(GetOptionsCheckbox(g, "+2 to all relievers (ignore bonus inning)", "Reliever2", 1))

        g.Children.Add(GetOptionsCheckbox(g, "Pitchers always enter game on A grades", "AlwaysA", 1))
        g.Children.Add(GetOptionsCheckbox(g, "Generic pitcher batting cards (<30 AB)", "GenericPC", 1))

        g = AddGridStructureOption("Replay Steal options", stk2, glSeasonW)
        g.Children.Add(GetOptionsCheckbox(g, "Manually steal bases", "ManualSteal", 1))
        g.Children.Add(GetOptionsCheckbox(g, "Combine pitcher hold and catcher def", "PHCD", 1))
        g = AddGridStructureOption("Replay Third Base Coach options", stk2, glSeasonW)
        g.Children.Add(GetOptionsCheckbox(g, "Automated Charts", "AutoTBC", 1))
        g.Children.Add(GetOptionsCheckbox(g, "Outfielder arm adjustments", "TBCArm", 1))

        g = AddGridStructureOption("Default Settings", stk2, glSeasonW)
        ' This flag controls whether CloseOptions saves the current replay settings as defaults
        ' for new seasons.
        g.Children.Add(GetOptionsCheckbox(g, "Set as Default Settings", "DefaultSettings", 2))

    End Sub
    ''' <summary>
    ''' Points the three caller variables at the stadium or normal column panels, depending on
    ''' ToOptions. This works only because the parameters are ByRef.
    ''' </summary>
    Public Sub GetStacks(ByRef stk1 As StackPanel, ByRef stk2 As StackPanel, ByRef stk3 As StackPanel)
        If glData.ToOptions = 3 Then
            stk1 = glSeasonW.stk_stadium_options1
            stk2 = glSeasonW.stk_stadium_options2
            stk3 = glSeasonW.stk_stadium_options3
        Else
            stk1 = glSeasonW.stk_options1
            stk2 = glSeasonW.stk_options2
            stk3 = glSeasonW.stk_options3
        End If
    End Sub
    ''' <summary>
    ''' Builds the official scoring rules page: save era and sacrifice fly radio groups and other
    ''' rule checkboxes, all stored in glSeasonOptions.
    ''' </summary>
    Public Sub ShowOfficialRules()
        Dim stk1 = New StackPanel
        Dim stk2 = New StackPanel
        Dim stk3 = New StackPanel
        Dim rb As RadioButton
        Dim g As Grid
        Dim sp As StackPanel


        GetStacks(stk1, stk2, stk3)

        sp = New StackPanel

        ' COLUMN 1
        ' --------

        g = AddGridStructureOption("Save Era", stk1, glSeasonW)
        ' Save era tags are 1 to 3, so SaveRules is 1-based. Sacrifice fly tags below start at 0.
        For i = 1 To 3
            sp = GetOptionsStackPanel(g)

            Dim txt As String = ""
            Select Case i
                Case 1
                    txt = "1975 to date"
                Case 2
                    txt = "1974"
                Case 3
                    txt = "1969 to 1973"
            End Select
            rb = GetOptionsRadioButton(txt)
            rb.Tag = Format(i)
            rb.GroupName = "save"
            rb.Name = "save_" & Format(i)
            RegisterName(rb.Name, rb)
            rb.IsChecked = glSeasonOptions.SaveRules = i
            AddHandler rb.Checked, AddressOf Save_Checked

            sp.Children.Add(rb)
        Next

        g = AddGridStructureOption("Sacrifice Fly Rules", stk1, glSeasonW)
        For i = 0 To 2
            sp = GetOptionsStackPanel(g)

            Dim txt As String = ""
            Select Case i
                Case 0
                    txt = "No Sac Fly"
                Case 1
                    txt = "Sac Fly on runner scoring"
                Case 2
                    txt = "Sac Fly on runner advancing"
            End Select
            rb = GetOptionsRadioButton(txt)
            rb.Tag = Format(i)
            rb.GroupName = "sf"
            rb.Name = "sf_" & Format(i)
            RegisterName(rb.Name, rb)
            ' SFRule 0 means no sac fly, 1 a sac fly on a runner scoring, and 2 on a runner
            ' advancing, as the labels show.
            rb.IsChecked = glSeasonOptions.SFRule = i
            AddHandler rb.Checked, AddressOf SF_Checked

            sp.Children.Add(rb)
        Next
        g.Children.Add(GetOptionsCheckbox(g, "Include in SH stats", "SFasSH", 1))


        g = AddGridStructureOption("Other Rules", stk1, glSeasonW)
        g.Children.Add(GetOptionsCheckbox(g, "Game ending home run changed to base hit required to win", "ReduceHR", 1))
        g.Children.Add(GetOptionsCheckbox(g, "Pitcher must pitch to three batters", "BF3", 1))
        g.Children.Add(GetOptionsCheckbox(g, "Use 2020 Double Header/Extra Innings Rules", "Rules2020", 1))
        g.Children.Add(GetOptionsCheckbox(g, "Double Header Games 9+ Innings", "Rules2020DH9", 1))


    End Sub


    ''' <summary>
    ''' Adds a bordered group to the column stk and returns its inner grid. Later helpers append
    ''' rows and controls to that grid. Row 0 is always reserved at a fixed height for the title,
    ''' even when text is empty and no title is added. C adds that many columns with the title
    ''' spanning them, and High turns the title black.
    ''' </summary>
    Public Function AddGridStructureOption(ByVal text As String, stk As StackPanel, w As Object, Optional C As Integer = 0, Optional High As Boolean = False, Optional bEnc As Boolean = False)
        Dim b As New Border
        With b
            .BorderBrush = New SolidColorBrush(glColours.Background)
            .Background = New SolidColorBrush(Colors.Transparent)
            .BorderThickness = New Thickness(2)
            .CornerRadius = New CornerRadius(2)
            .Margin = New Thickness(10)
            .Padding = New Thickness(5)

        End With

        Dim g = New Grid
        With g
            .SnapsToDevicePixels = False
            .VerticalAlignment = VerticalAlignment.Top
            ' The grid is sized from the column's Width, so columns must have an explicit width
            ' for groups to fit.
            .Width = stk.Width - 8
            .Margin = New Thickness(0, 5, 0, 5)
            .Background = Brushes.Transparent


            ' Add First Row
            .RowDefinitions.Add(New RowDefinition)
            ' Row 0 is sized from a 25-point scaled font. Every row added later uses the default
            ' star sizing.
            .RowDefinitions(0).Height = New GridLength(GetFontSize(25, False))
            If C > 0 Then
                For i = 1 To C
                    .ColumnDefinitions.Add(New ColumnDefinition)
                Next
            End If
        End With

        Dim t = New TextBlock

        With t
            .FontSize = GetFontSize(14, False)
            .Margin = New Thickness(4, 0, 0, 0)
            .Padding = New Thickness(0)
            .TextAlignment = TextAlignment.Left
            .FontWeight = FontWeights.Bold
            .Foreground = New SolidColorBrush(glColours.Background)
            If High Then
                .Foreground = Brushes.Black
            End If

            .Background = New SolidColorBrush(Colors.Transparent)
            .HorizontalAlignment = HorizontalAlignment.Left
            If C > 0 Then Grid.SetColumnSpan(t, C)
            .Width = g.Width
            .Text = text
        End With

        ' An empty title leaves row 0 blank, which keeps row numbering the same for callers that
        ' place items from row 1.
        If text <> "" Then g.Children.Add(t)
        b.Child = g
        stk.Children.Add(b)

        Return g

    End Function
    ''' <summary>
    ''' Leaves the options screen. Named text boxes are committed and released first. Defaults are
    ''' saved if requested, the stadium view is refreshed when opened from there, and the panels and
    ''' ToOptions are reset so the next open starts clean.
    ''' </summary>
    Public Sub CloseOptions()
        glData.ShowingOptions = False

        ' Must run before the panels go away: it moves focus off the named text boxes so their
        ' pending text reaches the bound options.
        RefreshSeasonOptions()

        Select Case glData.ToOptions
            Case 1  ' From Menu
                LoadBackground(glPath & "pictures\background.png", glSeasonW.dp_main)
                glSeasonW.dp_menumain1.Visibility = Visibility.Visible
            Case 2, 3  ' From Main/Stadium
                ' When DefaultSettings is on, the current replay rules are copied into a blank
                ' c_SeasonOptions and written as DefaultOptions.xml. Fields not copied keep
                ' whatever a new c_SeasonOptions holds, and fLoadDefaultOptions overwrites the
                ' season-level ones anyway.
                If glUserOptions.DefaultSettings Then
                    Dim t As c_SeasonOptions = New c_SeasonOptions
                    t.BPE = glSeasonOptions.BPE
                    t.RerollFielders = glSeasonOptions.RerollFielders
                    t.Col4Umpire = glSeasonOptions.Col4Umpire
                    t.CB2014 = glSeasonOptions.CB2014
                    t.Col6HR = glSeasonOptions.Col6HR
                    t.Col4Pivot = glSeasonOptions.Col4Pivot
                    t.Pitcher = glSeasonOptions.Pitcher
                    t.BF = glSeasonOptions.BF
                    t.StrictBF = glSeasonOptions.StrictBF
                    t.ReliefPitcherOption = glSeasonOptions.ReliefPitcherOption
                    t.Reliever2 = glSeasonOptions.Reliever2
                    t.AlwaysA = glSeasonOptions.AlwaysA
                    t.GenericPC = glSeasonOptions.GenericPC
                    t.ManualSteal = glSeasonOptions.ManualSteal
                    t.PHCD = glSeasonOptions.PHCD
                    t.AutoTBC = glSeasonOptions.AutoTBC
                    t.TBCArm = glSeasonOptions.TBCArm
                    t.BP2D6 = glSeasonOptions.BP2D6
                    t.BPRAFT = glSeasonOptions.BPRAFT
                    t.CB2014 = glSeasonOptions.CB2014
                    t.HomeAdvantage = glSeasonOptions.HomeAdvantage
                    t.Undo = glSeasonOptions.Undo
                    t.Col5New = glSeasonOptions.Col5New
                    t.Col6HR = glSeasonOptions.Col6HR
                    Dim File_Ser As String = glUserPath & "Data\DefaultOptions.xml"
                    ' The old file is deleted before serialising, so the new XML fully replaces
                    ' it.
                    KillFile(File_Ser)
                    SerializeXml(t, File_Ser)
                End If

                If glData.ToOptions = 3 Then
                    SetStadiumOptions()
                    ' The park display is rebuilt only when Custom Backdrop was toggled during
                    ' this visit. Otherwise the last park picture is simply reloaded.
                    If Not (glUserOptions.CustomBackdrop = glData.OldCustom) Then
                        SetParkDisplay(True, 1, False)
                    Else
                        LoadBackground(glData.LastPark, glSeasonW.dp_main)
                    End If
                    If glUserOptions.HideBP Then
                        glSeasonW.g_Cards.Visibility = Visibility.Hidden
                    Else
                        glSeasonW.g_Cards.Visibility = Visibility.Visible
                    End If
                    glSeasonW.g_Stadium.Visibility = Visibility.Visible
                End If
        End Select
        glSeasonW.dp_Options.Visibility = Visibility.Collapsed
        If glData.ToOptions = 3 Then glSeasonW.dp_StadiumOptions.Visibility = Visibility.Collapsed
        ' Resetting ToOptions means GetStacks and ShowOptionsScreen pick the normal panels until
        ' the next DisplayOptionsScreen call sets it again.
        glData.ToOptions = 0
        glData.OptionNames = False

    End Sub

    ''' <summary>
    ''' Commits and releases the text boxes that ShowSeasonOptions registers under Usage_Games,
    ''' MVP_Name and CY_Name. It runs only when that page set OptionNames and a season is not being
    ''' created.
    ''' </summary>
    Public Sub RefreshSeasonOptions()
        If glData.OptionNames = False Or glData.OptionNo = 1 Then Exit Sub

        Dim request As TraversalRequest

        ' TextBox.Text bindings update their source when focus is lost by default, so moving focus
        ' to the next element pushes typed text into glSeasonOptions.
        request = New TraversalRequest(System.Windows.Input.FocusNavigationDirection.Next)
        With glSeasonW
            .FindName("Usage_Games").movefocus(request)
            ' Unregistering frees each name so the next build of the page can register a new box
            ' under the same name.
            .UnregisterName("Usage_Games")

            .FindName("MVP_Name").movefocus(request)
            .UnregisterName("MVP_Name")

            .FindName("CY_Name").movefocus(request)
            .UnregisterName("CY_Name")

        End With

    End Sub
    ''' <summary>
    ''' Returns a vertical panel holding the caption, then a row with the low label, the slider and
    ''' the high label. The caller adds it to g, and its row is already set to the new last row.
    ''' iStart and iFinish set the range, defaulting to 0 to 1.
    ''' </summary>
    Public Function GetOptionsSlider(g As Grid, Text1 As String, Text2 As String, Text3 As String, Bind As String, BindType As Integer, Optional iStart As Integer = 0, Optional iFinish As Integer = 1) As StackPanel
        Dim sp = New StackPanel
        Dim sp2 = New StackPanel
        sp2.Orientation = Orientation.Vertical
        sp.Orientation = Orientation.Horizontal
        g.RowDefinitions.Add(New RowDefinition)
        Grid.SetRow(sp2, g.RowDefinitions.Count - 1)
        AddStkTB(sp2, Text1, 0, "--$", "")
        AddStkTB(sp, Text2, 0, "--$", "")
        Dim s = New Slider
        With s
            .Maximum = iFinish
            .Minimum = iStart
            .FontSize = GetFontSize(12, False)
            .Margin = New Thickness(6)

            Dim b = New Binding(Bind)
            ' BindType 1 is the season, 2 the user options and 3 the draft. Any other value leaves
            ' the binding without a Source.
            Select Case BindType
                Case 1
                    b.Source = glSeasonOptions
                Case 2
                    b.Source = glUserOptions
                Case 3
                    b.Source = glDraft
            End Select

            ' No mode is set, and Slider.Value binds two-way by default, so moving the slider
            ' updates the bound property.
            .SetBinding(Slider.ValueProperty, b)
            .TickFrequency = 0.1
            sp.Children.Add(s)

        End With
        AddStkTB(sp, Text3, 0, "--$", "")
        sp2.Children.Add(sp)
        Return sp2

    End Function
    ''' <summary>
    ''' Applies display options to the stadium view: chartbook and field backgrounds and opacities,
    ''' a redraw of the game panels unless bFirst, ballpark card versus lineup, rare-play dice and
    ''' crowd sound changes. It ends by saving the user options.
    ''' </summary>
    Public Sub SetStadiumOptions(Optional bFirst As Boolean = False)

        If glUserOptions.WhiteCB Then
            glSeasonW.stk_Chartbook.Background = New SolidColorBrush(Colors.White)
        Else
            glSeasonW.stk_Chartbook.Background = New SolidColorBrush(Colors.Black)

        End If


        ' Field 2 loads the grass image, 1 uses dark green and any other value black, matching the
        ' radio tags on the display page.
        If glUserOptions.Field = 2 Then
            LoadBackground(glPath & "pictures\grass.png", glSeasonW.cnvField)

        ElseIf glUserOptions.Field = 1 Then
            glSeasonW.cnvField.Background = New SolidColorBrush(Colors.DarkGreen)
        Else
            glSeasonW.cnvField.Background = New SolidColorBrush(Colors.Black)
        End If

        ' Set transparency
        If Not fStoredBP() Then
            ' Without fStoredBP() the user's opacity sliders are used. Both lineup borders take
            ' the card opacity.
            glSeasonW.stk_Chartbook.Background.Opacity = glUserOptions.CBOpacity
            glSeasonW.cnvField.Background.Opacity = glUserOptions.FieldOpacity
            glSeasonW.bdr_Lineup1.Background.Opacity = glUserOptions.CardOpacity
            glSeasonW.bdr_Lineup2.Background.Opacity = glUserOptions.CardOpacity
        Else
            ' get current park.
            Dim i_Park = glTeamsDB(glGA(glData.RTSGame).Team(1).id).Park
            ' The home side's park (Team(1)) is used unless the scheduled game names a GamePark
            ' above 0.
            If glScheduleDB(glGA(glData.RTSGame).id).GamePark > 0 Then i_Park = CInt(glScheduleDB(glGA(glData.RTSGame).id).GamePark)
            ' Park-specific opacities apply only when that park's night or day picture name is set
            ' and the file exists under pictures\parks. Otherwise the opacities are left as they
            ' were.
            If glScheduleDB(glGA(glData.RTSGame).id).Night Then
                If Not glParkDB(i_Park).DefaultN = "" Then
                    If IO.File.Exists(glUserPath & "pictures\parks\" & glParkDB(i_Park).DefaultN) Then
                        glSeasonW.stk_Chartbook.Background.Opacity = glParkDB(i_Park).Opacity_ChartbookN
                        glSeasonW.cnvField.Background.Opacity = glParkDB(i_Park).Opacity_FieldN
                    End If
                End If
            Else
                If Not glParkDB(i_Park).DefaultD = "" Then
                    If IO.File.Exists(glUserPath & "pictures\parks\" & glParkDB(i_Park).DefaultD) Then
                        glSeasonW.stk_Chartbook.Background.Opacity = glParkDB(i_Park).Opacity_Chartbook
                        glSeasonW.cnvField.Background.Opacity = glParkDB(i_Park).Opacity_Field
                    End If
                End If
            End If
        End If
        ' The replay logo is hidden on every call.
        glSeasonW.FindName("img_replay_logo").Opacity = 0

        ' bFirst skips the redraw of the scoreboard, lineups and cards, for a call made before
        ' those panels have anything to show.
        If Not bFirst Then

            ' Field animation, infield options and icons are refreshed only while the current game
            ' is not over.
            If Not glGA(glData.RTSGame).Over Then

                ClearAnimation()
                UpdateFieldAB()
            End If

            DisplayScoreboard()
            DisplayLineup(0, False)
            DisplayLineup(1, False)
            ShowBatCard(1, fGetBatter(glGame(glData.RTSGame).Bat).ID, False, Nothing, Nothing, Nothing)
            ' The pitcher card is for the fielding side, 1 - Bat. When team 0 bats, team 1's
            ' pitcher is shown.
            ShowPitchCard(1, fGetPitcher(1 - glGame(glData.RTSGame).Bat, -1).id, fGetTiredNote(), Nothing, Nothing, Nothing, glGame(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).PitcherUp)

            If Not glGA(glData.RTSGame).Over Then
                ShowInfieldOptions(0)
                ShowOptionIcons(0)
                SetFieldIcons()
            End If
        End If
        ' The ballpark is redrawn only when glData.SeasonWH is above 0.
        If glData.SeasonWH > 0 Then DisplayBallpark(0, 0)


        If glUserOptions.ShowPark Then
            glSeasonW.bdr_Lineup1.Visibility = Visibility.Collapsed
            ShowCorrectBallPark()
        Else
            glSeasonW.bdr_BallparkCard.Visibility = Visibility.Collapsed
            glSeasonW.bdr_BallparkCard2D6.Visibility = Visibility.Collapsed
            glSeasonW.bdr_Lineup1.Visibility = Visibility.Visible

        End If

        ' These changes are compared against the snapshots taken in DisplayOptionsScreen, so the
        ' dice and background sound are reset only when the option actually changed.
        If Not glUserOptions.TestRare = glData.OldTestRare Then SetStartOfPitchDice(False)
        ' Turning crowd sound on stops any running background before starting stadium sounds, so
        ' two loops never run together.
        If Not glUserOptions.BackGroundSound = glData.OldBackGroundSound Then
            If glUserOptions.BackGroundSound Then
                StopBackground()
                SetStadiumSounds()
            Else
                StopBackground()
            End If
        End If

        ' User options are saved at the end of every call, including the first.
        SaveUserOptions()


    End Sub
    ''' <summary>
    ''' Adds a new last row to g and returns a horizontal panel already placed and added in that
    ''' row, ready for the caller's controls.
    ''' </summary>
    Public Function GetOptionsStackPanel(g As Grid) As StackPanel
        Dim sp = New StackPanel
        g.RowDefinitions.Add(New RowDefinition)
        sp.Orientation = Orientation.Horizontal
        Grid.SetRow(sp, g.RowDefinitions.Count - 1)
        g.Children.Add(sp)
        Return sp
    End Function
    ''' <summary>
    ''' Returns an unplaced radio button whose title wraps in a TextBlock. Callers set its tag,
    ''' group, name and handler, then add it to a panel.
    ''' </summary>
    Public Function GetOptionsRadioButton(Title As String) As RadioButton
        Dim rb = New RadioButton
        rb.Foreground = Brushes.Black
        rb.Margin = New Thickness(6)
        rb.FontSize = GetFontSize(13, False)
        rb.VerticalAlignment = VerticalAlignment.Center
        rb.VerticalContentAlignment = VerticalAlignment.Center
        Dim t = New TextBlock
        With t
            .TextWrapping = TextWrapping.Wrap
            .FontSize = GetFontSize(13, False)
            .TextWrapping = TextWrapping.Wrap
            .VerticalAlignment = VerticalAlignment.Center
            .TextAlignment = TextAlignment.Left
            .Text = Title
        End With
        rb.Content = t
        Return rb

    End Function
    Public Sub Field_Checked(sender As Object, e As RoutedEventArgs)
        Dim Choice = CType(e.Source, FrameworkElement).Tag
        ' Val turns the tag "0" to "2" into the stored field style.
        glUserOptions.Field = Val(Choice)
    End Sub

    ''' <summary>
    ''' Returns a checkbox placed in a new last row of g, which the caller then adds to g.Children.
    ''' With ResetClick it is not bound: its state is read from the glSeasonOptions property named
    ''' in Bind, the name goes in Tag, and every check or uncheck calls Reset_Click. Otherwise it
    ''' binds two-way to the source picked by BindTo.
    ''' </summary>
    Public Function GetOptionsCheckbox(g As Grid, Title As String, Bind As String, BindTo As Integer, Optional ResetClick As Boolean = False, Optional Disabled As Boolean = False) As CheckBox
        Dim c = New CheckBox
        g.RowDefinitions.Add(New RowDefinition)
        Grid.SetRow(c, g.RowDefinitions.Count - 1)
        c.Foreground = Brushes.Black

        c.VerticalAlignment = VerticalAlignment.Bottom
        c.Margin = New Thickness(6, 2, 0, 2)
        Dim t = New TextBlock
        t.TextWrapping = TextWrapping.Wrap
        ' The label wraps at a quarter of the window width. A 1200-pixel window gives 300 pixels.
        t.Width = glSeasonW.ActualWidth / 3 * 0.75
        t.FontSize = GetFontSize(12, False)
        t.TextWrapping = TextWrapping.Wrap
        t.VerticalAlignment = VerticalAlignment.Center
        t.TextAlignment = TextAlignment.Left
        t.Text = Title
        c.Content = t
        If Disabled Then c.IsEnabled = False
        ' A Bind name outside this list leaves the box unchecked. Handlers are attached after
        ' IsChecked is set, so construction raises no Reset_Click.
        If ResetClick Then
            c.Tag = Bind
            Select Case Bind
                Case "RAFTUsage"
                    c.IsChecked = glSeasonOptions.RAFTUsage
                Case "RAFTTop"
                    c.IsChecked = glSeasonOptions.RAFTTop
                Case "RealLU"
                    c.IsChecked = glSeasonOptions.RealLU
                Case "RealTrans"
                    c.IsChecked = glSeasonOptions.RealTrans
                Case "AsScheduled"
                    c.IsChecked = glSeasonOptions.AsScheduled
                Case "AsPlayed"
                    c.IsChecked = glSeasonOptions.AsPlayed
                Case "MissedGames"
                    c.IsChecked = glSeasonOptions.MissedGames
                Case "Roster25"
                    c.IsChecked = glSeasonOptions.Roster25
                Case "Generate"
                    c.IsChecked = glSeasonOptions.Generate
                Case "Keep_Profiles"
                    c.IsChecked = glSeasonOptions.Keep_Profiles
                Case "Keep_Starts"
                    c.IsChecked = glSeasonOptions.Keep_Starts
                Case "Reset_Usage"
                    c.IsChecked = glSeasonOptions.Reset_Usage
            End Select

            AddHandler c.Checked, AddressOf Reset_Click
            AddHandler c.Unchecked, AddressOf Reset_Click
        Else

            Dim b = New Binding(Bind)
            ' BindTo 1 is the season options, 2 the user options, 3 the draft with a tighter
            ' margin and smaller text, and 4 the playoff object.
            Select Case BindTo
                Case 1
                    b.Source = glSeasonOptions
                Case 2
                    b.Source = glUserOptions
                Case 3
                    b.Source = glDraft
                    c.Margin = New Thickness(2)
                    t.FontSize = GetFontSize(10, False)
                Case 4
                    b.Source = glPlayoff
            End Select
            b.Mode = BindingMode.TwoWay
            c.SetBinding(ToggleButton.IsCheckedProperty, b)
        End If

        Return c

    End Function
    ''' <summary>
    ''' Returns a bound text box for the caller to add to stk. Edits go to GameDate_Changed when
    ''' Note is "AG" and to Options_Changed otherwise. Note "A", "B" and "C" place it in column 1 at
    ''' rows 0, 1 and 3, while a numeric Note n places it in column n - 1 of row 1, so "3" gives
    ''' column 2.
    ''' </summary>
    Public Function GetOptionsTextBox(stk As StackPanel, Bind As String, BindTo As Integer, Width As Integer, bLeft As Boolean, Optional ActWidth As Integer = 0, Optional Note As String = "") As TextBox
        Dim tb = New TextBox
        tb.Background = Brushes.White
        tb.Foreground = Brushes.Black
        tb.VerticalAlignment = VerticalAlignment.Bottom
        tb.HorizontalAlignment = HorizontalAlignment.Left
        tb.FontSize = GetFontSize(13, False)
        If bLeft Then
            tb.HorizontalContentAlignment = HorizontalAlignment.Left
        Else
            tb.HorizontalContentAlignment = HorizontalAlignment.Right
        End If
        tb.Margin = New Thickness(2)
        If Note = "AG" Then
            AddHandler tb.TextChanged, AddressOf GameDate_Changed
        Else
            AddHandler tb.TextChanged, AddressOf Options_Changed
        End If

        If Note = "A" Then
            Grid.SetRow(tb, 0)
            Grid.SetColumn(tb, 1)
            tb.FontSize = GetFontSize(10, False)
            tb.HorizontalAlignment = HorizontalAlignment.Stretch
        End If
        If Note = "B" Then
            Grid.SetRow(tb, 1)
            Grid.SetColumn(tb, 1)
            tb.FontSize = GetFontSize(10, False)
            tb.HorizontalAlignment = HorizontalAlignment.Stretch
        End If
        If Note = "C" Then
            Grid.SetRow(tb, 3)
            Grid.SetColumn(tb, 1)
            tb.FontSize = GetFontSize(10, False)
            tb.HorizontalAlignment = HorizontalAlignment.Stretch
        End If
        ' Val("AG") and the letter notes read as 0, so only truly numeric notes reach this
        ' placement.
        If Val(Note) <> 0 Then
            Grid.SetColumn(tb, Val(Note) - 1)
            Grid.SetRow(tb, 1)
            tb.FontSize = GetFontSize(10, False)
            tb.HorizontalAlignment = HorizontalAlignment.Stretch
            tb.TextAlignment = TextAlignment.Center
        End If
        ' Width is only a minimum width, while ActWidth above 0 fixes the width exactly.
        If ActWidth > 0 Then
            tb.Width = ActWidth
        End If
        Dim b = New Binding(Bind)
        ' The numbering differs from GetOptionsCheckbox: 1 is the season, 3 the user options, 4
        ' the draft, and 2 sets no Source.
        Select Case BindTo
            Case 1
                b.Source = glSeasonOptions
            Case 3
                b.Source = glUserOptions
            Case 2
            Case 4
                b.Source = glDraft
        End Select
        b.Mode = BindingMode.TwoWay

        tb.SetBinding(TextBox.TextProperty, b)
        tb.MinWidth = Width
        ' The box is named after its bound property and registered, so it can later be found with
        ' FindName. Building a second box with the same Bind needs the earlier name released
        ' first, which RefreshSeasonOptions does for the season page boxes.
        tb.Name = Bind
        tb.FontWeight = FontWeights.Bold
        tb.SelectAll()
        RegisterName(tb.Name, tb)

        Return tb
    End Function
    ''' <summary>
    ''' Returns a plain, unbound text box styled like the options boxes with a faint theme-coloured
    ''' selection. Placement and handlers are left to the caller.
    ''' </summary>
    Public Function GetTextBox(Width As Integer, Optional bLeft As Boolean = False) As TextBox
        Dim tb = New TextBox
        tb.Background = Brushes.White
        tb.Foreground = Brushes.Black
        tb.VerticalAlignment = VerticalAlignment.Bottom
        tb.Margin = New Thickness(6, 2, 6, 2)
        tb.MinWidth = Width
        tb.FontWeight = FontWeights.Bold
        tb.FontSize = GetFontSize(13, False)
        tb.SelectionBrush = New SolidColorBrush(glColours.Background)
        tb.SelectionOpacity = 0.25
        tb.SelectAll()
        If bLeft Then
            tb.HorizontalContentAlignment = HorizontalAlignment.Left
        Else
            tb.HorizontalContentAlignment = HorizontalAlignment.Right
        End If

        Return tb

    End Function
    ''' <summary>
    ''' Unlike the one-argument overload, this adds a row and sets the panel's row but does not add
    ''' the panel to g or set its orientation. The caller must add it.
    ''' </summary>
    Public Function GetOptionsStackPanel(g As Grid, Title As String, Bind As String, BindTo As Integer) As StackPanel
        Dim sp = New StackPanel
        g.RowDefinitions.Add(New RowDefinition)
        Grid.SetRow(sp, g.RowDefinitions.Count - 1)
        Return sp
    End Function
    ''' <summary>
    ''' Appends a row to g holding a bold white left-aligned heading as wide as the grid.
    ''' </summary>
    Public Sub GetOptionsTB(g As Grid, Text As String)
        Dim t As New TextBlock

        g.RowDefinitions.Add(New RowDefinition)
        With t
            .FontSize = GetFontSize(14, False)
            .Margin = New Thickness(4)
            .Padding = New Thickness(0)
            .TextAlignment = TextAlignment.Left
            .FontWeight = FontWeights.Bold
            .Foreground = New SolidColorBrush(Colors.White)
            .Background = New SolidColorBrush(Colors.Transparent)
            .HorizontalAlignment = HorizontalAlignment.Left
            Grid.SetRow(t, g.RowDefinitions.Count - 1)
            .Width = g.Width
            .Text = Text
        End With
        g.Children.Add(t)


    End Sub
    Public Sub Save_Checked(sender As Object, e As RoutedEventArgs)
        Dim Choice = CType(e.Source, FrameworkElement).Tag
        ' SaveRules stores the 1-based era tag taken from the checked radio.
        glSeasonOptions.SaveRules = Val(Choice)
    End Sub

    Public Sub Pitcher_Checked(sender As Object, e As RoutedEventArgs)
        Dim Choice = CType(e.Source, FrameworkElement).Tag
        ' Stores tag 0 to 2, the pitcher card style chosen on the replay page.
        glSeasonOptions.Pitcher = Val(Choice)
    End Sub

    Public Sub SF_Checked(sender As Object, e As RoutedEventArgs)
        Dim Choice = CType(e.Source, FrameworkElement).Tag
        ' Stores tag 0 to 2, the sacrifice fly rule chosen on the official rules page.
        glSeasonOptions.SFRule = Val(Choice)
    End Sub


    ' For large buttons on options screens.
    ' -------------------------------------
    Public Function AddStkButton(stk As StackPanel, Text As String) As Border
        ' Builds a theme-coloured button with a white outline and bold white text, appends it to
        ' stk and returns it so the caller can attach a handler.
        Dim b = New Border
        With b
            .Margin = New Thickness(3, 0, 3, 0)
            .Background = New SolidColorBrush(glColours.Background)
            .BorderBrush = Brushes.White
            .BorderThickness = New Thickness(2)
            .CornerRadius = New CornerRadius(4)
            .SnapsToDevicePixels = True

            Dim t As New TextBlock
            t.Background = Brushes.Transparent
            t.Foreground = Brushes.White
            t.Margin = New Thickness(5)
            t.Padding = New Thickness(5, 0, 5, 0)
            t.FontSize = GetFontSize(12, False)
            t.VerticalAlignment = VerticalAlignment.Center
            t.TextAlignment = TextAlignment.Center
            t.FontWeight = FontWeights.Bold
            t.Text = Text
            .Child = t
        End With

        stk.Children.Add(b)
        Return b

    End Function
End Module
