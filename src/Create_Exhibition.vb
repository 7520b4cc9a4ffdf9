Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Media

''' <summary>
''' The exhibition screen and the save/create buttons of the season creation screens. An exhibition
''' is a season of its own: two teams taken from existing seasons, one conference, one division and
''' a schedule of one game or a short series between them (glSeasonOptions.Exhibition).
''' </summary>
Module Create_Exhibition
    ''' <summary>
    ''' Side 0 is the visiting team and side 1 the home team. mSeason is the index into glSeasons and
    ''' mTeam the team's index in that season's Teams.re4 (0 = none chosen).
    ''' </summary>
    Private mSeason(1) As Integer
    Private mTeam(1) As Integer
    Private mTeamCMB(1) As ComboBox

    ''' <summary>
    ''' Every AddExButton clicks through to here; the button's Tag names the job.
    ''' </summary>
    Public Sub EX_Click(sender As Object, e As RoutedEventArgs)
        Dim sTag As String = CStr(CType(sender, FrameworkElement).Tag)

        Select Case sTag
            Case "SeasonSave"
                CreateSeason()
            Case "PO"
                CreatePlayoff()
            Case "ExSave"
                CreateExhibition()
            Case "SeasonScheduleGenerate"
                ' The button stays dimmed until RecalculateGames finds valid totals.
                If glSeasonW.FindName("SeasonScheduleGenerate").Opacity < 1 Then Exit Sub
                GenerateSchedule()
                ShowSeasonReset(False)
            Case "SeasonScheduleImport"
                ImportSchedule("")
                ShowSeasonReset(False)
        End Select
    End Sub

    Public Sub ShowExhibition()
        mSeason(0) = 0 : mSeason(1) = 0
        mTeam(0) = 0 : mTeam(1) = 0

        HideMainScreen()
        With glSeasonW
            SetHeader(.bdrExhibition, .imgExhibitionLogo)
            .lblExhibitionName.FontSize = GetFontSize(20)
            .lblExhibitionName.Content = "Exhibition Creation Screen"
        End With

        With glSeasonW.g_Exhibition
            .VerticalAlignment = VerticalAlignment.Stretch
            .HorizontalAlignment = HorizontalAlignment.Stretch
            .Margin = New Thickness(3)
            .Children.Clear()
            .RowDefinitions.Clear()
            .ColumnDefinitions.Clear()
        End With
        SetGrid(glSeasonW.g_Exhibition, 2, 1, 0, "1")

        ' Row 0: name, start date, number of games and the create button.
        Dim SP As New StackPanel
        SP.Orientation = Orientation.Horizontal
        SP.HorizontalAlignment = HorizontalAlignment.Center
        SP.Background = New SolidColorBrush(Colors.Black)
        SP.Background.Opacity = 0.2

        AddStkTB(SP, "Exhibition Name: ", 0, "F$--")
        AddExTextBox(SP, "tb_exname", "Exhibition Name", glSeasonW.ActualWidth / 5)
        AddStkTB(SP, "Start Date: ", 0, "F$--")
        AddStkTB(SP, "M: ", 0, "F$--")
        AddExTextBox(SP, "tb_exmonth", Format(Now.Month, ""), glSeasonW.ActualWidth / 30)
        AddStkTB(SP, "D: ", 0, "F$--")
        AddExTextBox(SP, "tb_exday", Format(Now.Day, ""), glSeasonW.ActualWidth / 30)
        AddStkTB(SP, "Y: ", 0, "F$--")
        AddExTextBox(SP, "tb_exyear", Format(Now.Year, ""), glSeasonW.ActualWidth / 30)
        AddStkTB(SP, "Games: ", 0, "F$--")
        AddExTextBox(SP, "tb_exgames", "1", glSeasonW.ActualWidth / 30)
        ' Shown by CheckExhibitionSave once two different teams are chosen.
        SP.Children.Add(AddExButton("Create", "ExSave", 4, 0, 0, False, 0))
        glSeasonW.g_Exhibition.Children.Add(SP)

        ' Row 1: a season and a team for each side.
        Dim SPT As New StackPanel
        SPT.Orientation = Orientation.Horizontal
        SPT.HorizontalAlignment = HorizontalAlignment.Center
        SPT.VerticalAlignment = VerticalAlignment.Top
        SPT.Margin = New Thickness(0, 10, 0, 0)
        Grid.SetRow(SPT, 1)
        glSeasonW.g_Exhibition.Children.Add(SPT)

        For iSide As Integer = 0 To 1
            Dim SPS As New StackPanel
            SPS.Margin = New Thickness(10)
            SPS.Background = New SolidColorBrush(Colors.Black)
            SPS.Background.Opacity = 0.2
            If iSide = 0 Then
                AddStkTB(SPS, "Visiting Team", 0, "CB$--")
            Else
                AddStkTB(SPS, "Home Team", 0, "CB$--")
            End If

            mTeamCMB(iSide) = GetNewComboBox()
            mTeamCMB(iSide).Width = glSeasonW.ActualWidth / 6
            mTeamCMB(iSide).Margin = New Thickness(5)
            mTeamCMB(iSide).Tag = Format(iSide, "")
            AddHandler mTeamCMB(iSide).SelectionChanged, AddressOf ExTeam_Changed

            Dim CMB As ComboBox = GetNewComboBox()
            CMB.Width = glSeasonW.ActualWidth / 6
            CMB.Margin = New Thickness(5)
            CMB.Tag = Format(iSide, "")
            For i As Integer = 0 To glSeasons.Count - 1
                Dim CB As New ComboBoxItem
                CB.Foreground = Brushes.Black
                CB.Content = Trim(glSeasons(i))
                ' Draft seasons are hidden, not left out, so combo index i stays glSeasons(i).
                If IO.File.Exists(glUserPath & "seasons\" & glSeasons(i) & "\draft.re4") Then CB.Visibility = Visibility.Collapsed
                CMB.Items.Add(CB)
            Next
            AddHandler CMB.SelectionChanged, AddressOf ExSeason_Changed

            SPS.Children.Add(CMB)
            SPS.Children.Add(mTeamCMB(iSide))
            SPT.Children.Add(SPS)
        Next
    End Sub

    Private Sub AddExTextBox(SP As StackPanel, sName As String, sText As String, iWidth As Integer)
        Dim TB As TextBox = GetTextBox(iWidth, False)
        TB.FontWeight = FontWeights.Normal
        TB.VerticalAlignment = VerticalAlignment.Center
        TB.HorizontalContentAlignment = HorizontalAlignment.Center
        TB.Name = sName
        TB.Text = sText
        RegisterName(TB.Name, TB)
        SP.Children.Add(TB)
    End Sub

    ''' <summary>
    ''' Loads the chosen season's teams and offers them in the side's team combo.
    ''' </summary>
    Private Sub ExSeason_Changed(sender As Object, e As SelectionChangedEventArgs)
        If sender.SelectedIndex < 0 Then Exit Sub
        Dim iSide As Integer = Val(sender.Tag)
        mSeason(iSide) = sender.SelectedIndex
        mTeam(iSide) = 0

        LoadSeasonTeams(glSeasons(mSeason(iSide)))
        With mTeamCMB(iSide)
            .Items.Clear()
            ' Item 0 is a hidden placeholder with tag 0, so a refill selects no team.
            Dim CB As New ComboBoxItem
            CB.Foreground = Brushes.Black
            CB.Content = "Select Team"
            CB.Tag = "0"
            CB.Visibility = Visibility.Collapsed
            .Items.Add(CB)
            For i As Integer = 1 To glTeamsDB.Count - 1
                CB = New ComboBoxItem
                CB.Foreground = Brushes.Black
                If glTeamsDB(i).Year = 3000 Then
                    CB.Content = "AF " & Trim(glTeamsDB(i).Name)
                Else
                    CB.Content = Format(glTeamsDB(i).Year, "") & " " & Trim(glTeamsDB(i).Name)
                End If
                CB.Tag = Format(i, "")
                .Items.Add(CB)
            Next
            .SelectedIndex = 0
        End With
        CheckExhibitionSave()
    End Sub

    Private Sub ExTeam_Changed(sender As Object, e As SelectionChangedEventArgs)
        If sender.Items.Count = 0 Or sender.SelectedIndex < 0 Then Exit Sub
        mTeam(Val(sender.Tag)) = Val(sender.SelectedItem.Tag)
        CheckExhibitionSave()
    End Sub

    ''' <summary>
    ''' Create is shown only when both sides hold a team and the two are not the same team.
    ''' </summary>
    Private Sub CheckExhibitionSave()
        Dim bOK As Boolean = mTeam(0) > 0 And mTeam(1) > 0
        If mSeason(0) = mSeason(1) And mTeam(0) = mTeam(1) Then bOK = False
        If bOK Then
            glSeasonW.FindName("ExSave").Visibility = Visibility.Visible
        Else
            glSeasonW.FindName("ExSave").Visibility = Visibility.Collapsed
        End If
    End Sub

    ''' <summary>
    ''' Builds the exhibition as a new season folder in the way FinalisePlayoff builds a post
    ''' season: both teams in one division, the games between them, new UIDs, then ResetSeason
    ''' saves it. The main screen then shows it with the other seasons, to be opened and played.
    ''' </summary>
    Public Sub CreateExhibition()
        Dim sName As String = glSeasonW.FindName("tb_exname").Text
        Dim iDay As Integer = Val(glSeasonW.FindName("tb_exday").Text)
        Dim iMonth As Integer = Val(glSeasonW.FindName("tb_exmonth").Text)
        Dim iYear As Integer = Val(glSeasonW.FindName("tb_exyear").Text)
        Dim iGames As Integer = Val(glSeasonW.FindName("tb_exgames").Text)
        If iGames < 1 Then iGames = 1

        If fNameOK(sName) = False Then
            With glSeasonW.FindName("tb_exname")
                .Background = Brushes.Red
                .Foreground = Brushes.White
            End With
            RooMessage("Cannot Create Exhibition", "Duplicate/Invalid Name")
            Exit Sub
        End If
        If fDateOK(iDay, iMonth, iYear) = False Then
            For Each s As String In {"tb_exday", "tb_exmonth", "tb_exyear"}
                With glSeasonW.FindName(s)
                    .Background = Brushes.Red
                    .Foreground = Brushes.White
                End With
            Next
            RooMessage("Cannot Create Exhibition", "Invalid Date")
            Exit Sub
        End If

        glSeasonW.g_Exhibition.Children.Clear()
        glData.InputTB = New TextBlock
        With glData.InputTB
            .FontSize = GetFontSize(14, False)
            .Foreground = Brushes.White
            .HorizontalAlignment = HorizontalAlignment.Center
            .VerticalAlignment = VerticalAlignment.Center
        End With
        glSeasonW.g_Exhibition.Children.Add(glData.InputTB)

        glYear = Trim(sName)
        ClearSeason()
        glSeasonOptions = fLoadDefaultOptions()
        glSeasonOptions.Exhibition = True
        glSeasonOptions.Trades = 2
        glSeasonOptions.SaveRules = 1
        With glMiscDB
            .StartD = iDay
            .StartM = iMonth
            .StartY = iYear
            .Playoff = False
        End With

        glData.InputTB.Text = "Creating Directories"
        DoEvents()
        SetSeasonDirs(glYear)

        glConfDB.Clear()
        glConfDB.Add(New c_ConfDB)
        glConfDB.Add(New c_ConfDB)
        glConfDB(1).Name = "Exhibition"
        glConfDB(1).sName = "Ex"
        glDivDB.Clear()
        glDivDB.Add(New c_DivDB)
        glDivDB.Add(New c_DivDB)
        glDivDB(1).Name = "Exhibition"
        glDivDB(1).sName = "Ex"
        glDivDB(1).Conf = 1

        glTeamsDB.Clear()
        glTeamsDB.Add(New c_TeamsDB)
        glBattersDB.Clear()
        glBattersDB.Add(New c_BattersDB)
        glPitchersDB.Clear()
        glPitchersDB.Add(New c_PitchersDB)
        glODRDB.Clear()
        glRLUDB.Clear()
        glTradesDB.Clear()
        glTransactionsDB.Clear()
        glBatCardsDB.Clear()
        glPitchCardsDB.Clear()

        glData.InputTB.Text = "Adding Teams"
        DoEvents()
        ' The visitors become team 1 and the home side team 2.
        AddTeamtoSeason(glSeasons(mSeason(0)), mTeam(0))
        AddTeamtoSeason(glSeasons(mSeason(1)), mTeam(1))

        glData.InputTB.Text = "Creating Schedule"
        DoEvents()
        glData.Day = iDay
        glData.Month = iMonth
        glData.Year = iYear
        For g As Integer = 1 To iGames
            glScheduleDB.Add(New c_ScheduleDB)
            With glScheduleDB(g)
                .Team(0) = 1
                .Team(1) = 2
                .Day = glData.Day
                .Month = glData.Month
                .Year = glData.Year
                .Game_No = g
            End With
            DatePlus()
        Next

        glUserOptions.LastSeason = glYear
        SaveUserOptions()
        glData.InputTB.Text = "Creating Unique IDs"
        DoEvents()
        SetUID()
        CrossEra()
        SetNewSeasonStuff()
        ResetSeason(False)

        glSeasonW.g_Exhibition.Children.Clear()
        ShowMainScreen_Ex()
    End Sub

    ''' <summary>
    ''' Loads the teams of season sYear into glTeamsDB. A season without Teams.re4 leaves it as it is.
    ''' </summary>
    Public Sub LoadSeasonTeams(ByVal sYear As String)
        LSBinary(glTeamsDB, glUserPath & "seasons\" & Trim(sYear) & "\Teams.re4", True)
    End Sub

    ''' <summary>
    ''' Rebuilds glUIDDB from the player lists: one entry per player and year (UIDS and Year), index
    ''' 0 unused, with each batter's and pitcher's UID pointing at it. ClearUID empties the stat
    ''' pointers and ResetUIDs fills the team lists (ReverseID_*). The short names are set later by
    ''' SetNewSeasonStuff (SetRealUIDNames).
    ''' </summary>
    Public Sub SetUID()
        Dim dUID As New Dictionary(Of String, Integer)

        glUIDDB.Clear()
        glUIDDB.Add(New c_UIDDB)
        For i As Integer = 1 To glBattersDB.Count - 1
            With glBattersDB(i)
                .UID = fGetNewUID(dUID, .UIDS, .Year, .cName, .sName)
                If Trim(.SeasonCode) = "RAFT" Then glUIDDB(.UID).bRaft = True
            End With
        Next
        For i As Integer = 1 To glPitchersDB.Count - 1
            With glPitchersDB(i)
                .UID = fGetNewUID(dUID, .UIDS, .Year, .cName, .sName)
                If .bRaft Then glUIDDB(.UID).bRaft = True
            End With
        Next

        ClearUID()
        ResetUIDs()
    End Sub

    Private Function fGetNewUID(dUID As Dictionary(Of String, Integer), sUIDS As String, iYear As Integer, sCName As String, sSName As String) As Integer
        Dim sKey As String = sUIDS & "|" & Format(iYear, "")
        If dUID.ContainsKey(sKey) Then Return dUID(sKey)

        glUIDDB.Add(New c_UIDDB)
        With glUIDDB(glUIDDB.Count - 1)
            .UID = sUIDS
            .Year = iYear
            .cName = sCName
            .sName = sSName
        End With
        dUID.Add(sKey, glUIDDB.Count - 1)
        Return glUIDDB.Count - 1
    End Function

    ''' <summary>
    ''' A new season's name becomes its folder name: it must not be empty, may hold only letters,
    ''' digits, spaces and '-', and no season folder of that name may exist.
    ''' </summary>
    Public Function fNameOK(ByVal sName As String) As Boolean
        sName = Trim(sName)
        If sName = "" Then Return False
        For i As Integer = 1 To Len(sName)
            If InStr("0123456789 ABCDEFGHIJKLMNOPQRSTUVWXYZ-", UCase(Mid(sName, i, 1))) = 0 Then Return False
        Next
        Return Not IO.Directory.Exists(glUserPath & "seasons\" & sName)
    End Function

    ''' <summary>
    ''' A start date on the program's calendar (DatePlus): months of 30, 31 or 28 days.
    ''' </summary>
    Public Function fDateOK(ByVal iDay As Integer, ByVal iMonth As Integer, ByVal iYear As Integer) As Boolean
        If iYear < 1 Or iYear > 9999 Then Return False
        Select Case iMonth
            Case 4, 6, 9, 11
                Return iDay >= 1 And iDay <= 30
            Case 2
                Return iDay >= 1 And iDay <= 28
            Case 1 To 12
                Return iDay >= 1 And iDay <= 31
        End Select
        Return False
    End Function

End Module
