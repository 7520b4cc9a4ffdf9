' Builds and runs the season creation screen, from choosing the league and division layout through
' picking teams to building the season's global tables. ShowCreateSeason resets the module state
' and draws the screen. The structure grid collects team counts per division into mDiv, and
' SetLock dims its Continue control until the counts are valid. Season_Lock then counts leagues,
' divisions and teams and draws the team grid, where combo picks fill the mTeam and mYear slots in
' order. CreateSeason validates the name and date and builds the league and division tables, and
' FinaliseSeason loads the chosen teams and assigns each one its division and league.
Imports System.IO
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports System.Windows.Media

Module Create_Season
    ''' <summary>
    ''' Options edited on the options grid; ShowCreateSeason replaces it with a new instance and
    ''' seeds Trades and SFRule.
    ''' </summary>
    Private mSeasonoptions As c_SeasonOptions = New c_SeasonOptions
    Private mCapt() As Boolean
    ''' <summary>
    ''' Team chosen for each slot, 1 to mNOTeams, with 0 meaning an empty slot. For a season team
    ''' the value is its index in glTeamsDB, and for a single team it is its 1-based position in
    ''' mdiar1.
    ''' </summary>
    Private mTeam() As Integer
    ''' <summary>
    ''' Source of each slot's team: a season name from glSeasons, or "SINGLE" for a team file from
    ''' the user's Teams folder.
    ''' </summary>
    Private mYear() As String
    ''' <summary>
    ''' Options grid, placed in the right-hand column of the layout.
    ''' </summary>
    Private mG As New Grid
    ''' <summary>
    ''' Structure grid, where the division team counts are entered.
    ''' </summary>
    Private mStructG As New Grid
    ''' <summary>
    ''' Team picking grid, which shares a layout cell with mStructG and is filled once the structure
    ''' is locked.
    ''' </summary>
    Private mTeamG As New Grid
    ''' <summary>
    ''' Season currently chosen in the season combo, or "SINGLE"; it is stamped into mYear when a
    ''' team is picked.
    ''' </summary>
    Private mThisYear As String
    Private mScheduleSel As Integer
    Private mSchedGames(,) As Integer
    Private mConf() As Integer
    ''' <summary>
    ''' Team count per division box: 1 to 4 belong to League 1 and 5 to 8 to League 2. Index 0 is
    ''' unused.
    ''' </summary>
    Private mDiv() As Integer
    Private mSchedules() As String
    Private mSchedTeams(,) As Integer
    Private mGames() As Integer
    ''' <summary>
    ''' Number of leagues, divisions and teams with at least one team; Season_Lock computes them,
    ''' and the team loops read them.
    ''' </summary>
    Private mNoConf As Integer
    Private mNODiv As Integer
    Private mNOTeams As Integer
    ''' <summary>
    ''' Long and short league and division names, kept in step with their text boxes. Division names
    ''' are indexed by the compacted division number, not by the box number.
    ''' </summary>
    Private mConfNames() As String
    Private mDivNames() As String
    Private mConfNamesS() As String
    Private mDivNamesS() As String
    Private mSchedule(,) As Integer
    Private mScheduleNo As Integer
    Private mBaseSchedule(,,,) As Integer
    Private mMainSchedule(,) As Integer
    Private mSeries() As String
    Private mThisSeries As Integer
    Private mThisSchedule As Integer
    Private mFileN As String
    Private mSaveFN As String
    ''' <summary>
    ''' Team files (*.rst) found by fGetSingleTeamCount. The order of this array defines the
    ''' single-team numbers stored in mTeam.
    ''' </summary>
    Private mdiar1() As FileInfo

    ''' <summary>
    ''' Entry point. It resets the state, then draws the header, the layout grids and the editable
    ''' structure grid, in that order.
    ''' </summary>
    Public Sub ShowCreateSeason()

        mSeasonoptions = New c_SeasonOptions
        ' Arrays are sized so indexes start at 1: leagues 1 to 2, division boxes 1 to 8, and team
        ' slots 1 to 32, which is the 32-team maximum SetLock enforces.
        ReDim mConf(2), mDiv(8), mTeam(32), mYear(32)
        ReDim mConfNames(2), mDivNames(8)
        ReDim mConfNamesS(2), mDivNamesS(8)

        mTeamG.Children.Clear()
        mTeamG.RowDefinitions.Clear()
        mTeamG.ColumnDefinitions.Clear()
        mTeamG.Children.Clear()

        glData.SeasonCreation = 1

        ' Default options: trades rule 1 ("Bring Them All In" on the options grid) and SFRule 1
        ' ("SF on Runner Scoring").
        mSeasonoptions.Trades = 1
        mSeasonoptions.SFRule = 1

        HideMainScreen()
        DisplaySeasonHeader()
        SetSeasonGrids()
        ShowSeasonStructure()

    End Sub

    ''' <summary>
    ''' Draws the structure grid. With bLock False it shows eight editable count boxes and a
    ''' Continue control. With bLock True it shows the current mDiv values as plain text.
    ''' </summary>
    Public Sub ShowSeasonStructure(Optional bLock As Boolean = False)
        Dim G As Grid = mStructG


        G.Children.Clear()
        G.RowDefinitions.Clear()
        G.ColumnDefinitions.Clear()

        mStructG.Margin = New Thickness(2)

        ' The grid has 7 rows and 3 columns. Row 0 holds the league headings, rows 1 to 4 the
        ' divisions, row 5 the rules text and row 6 Continue.
        SetGrid(mStructG, 7, 3, 0, "111")

        AddGridTB(mStructG, "League 1", Brushes.Black, 0, 1, "C2")
        AddGridTB(mStructG, "League 2", Brushes.Black, 0, 2, "C2")
        AddGridTB(mStructG, "Division 1", Brushes.Black, 1, 0, "L2")
        AddGridTB(mStructG, "Division 2", Brushes.Black, 2, 0, "L2")
        AddGridTB(mStructG, "Division 3", Brushes.Black, 3, 0, "L2")
        AddGridTB(mStructG, "Division 4", Brushes.Black, 4, 0, "L2")

        AddGridTB(mStructG, "Your season can contain between 2 and 32 teams.  No league may contain more than 20 teams, and no division more than 10. League 1 must contain at least one team.", Brushes.Black, 5, 0, "LI.2", 10, 1, 3)

        If bLock = False Then
            For J As Integer = 1 To 8
                Dim TB As New TextBox
                TB.Width = glSeasonW.ActualWidth / 30
                TB.FontSize = GetFontSize(11)
                ' Text is set before TextChanged is wired, so creating the box does not call
                ' Div_Changed.
                TB.Text = "0"
                TB.FontWeight = FontWeights.Bold
                TB.TextAlignment = TextAlignment.Center
                TB.Margin = New Thickness(2)
                ' Boxes 1 to 4 go down column 1 (League 1) in rows 1 to 4, and boxes 5 to 8 go
                ' down column 2 (League 2). For example, box 6 lands in row 2, column 2.
                If J > 4 Then
                    Grid.SetRow(TB, J - 4)
                    Grid.SetColumn(TB, 2)
                Else
                    Grid.SetRow(TB, J)
                    Grid.SetColumn(TB, 1)
                End If
                ' The tag carries the box number, which Div_Changed uses as the mDiv index.
                TB.Tag = Format(J, "")
                AddHandler TB.TextChanged, AddressOf Div_Changed
                G.Children.Add(TB)
            Next
            G.Children.Add(AddButton(" Continue ", "", 43, 6, 1, True, False, False, False, 1, False, 0, 1))

            ' Called after Continue is added so the control starts dimmed. With all counts at zero
            ' the total is below 2 and the check fails.
            SetLock()
        Else
            For J As Integer = 1 To 8
                Dim TBl As New TextBlock
                TBl.Width = glSeasonW.ActualWidth / 30
                TBl.FontSize = GetFontSize(11)
                TBl.Foreground = Brushes.Black
                TBl.TextAlignment = TextAlignment.Center
                TBl.Text = Format(mDiv(J), "")
                TBl.Margin = New Thickness(2)
                If J > 4 Then
                    Grid.SetRow(TBl, J - 4)
                    Grid.SetColumn(TBl, 2)
                Else
                    Grid.SetRow(TBl, J)
                    Grid.SetColumn(TBl, 1)
                End If
                G.Children.Add(TBl)
            Next

        End If

        G = Nothing
    End Sub

    ''' <summary>
    ''' Continue handler. It ignores clicks while SetLock has the control dimmed, then clears the
    ''' structure grid and derives the counts that drive the team screen.
    ''' </summary>
    Public Sub Season_Lock(sender As Object, e As System.Windows.RoutedEventArgs)
        Dim TB As Button = sender

        If TB.Opacity < 1 Then Exit Sub


        mStructG.Children.Clear()
        mStructG.RowDefinitions.Clear()
        mStructG.ColumnDefinitions.Clear()

        mNODiv = 0
        mNoConf = 0
        mNOTeams = 0
        ' Dummy(1) and Dummy(2) ensure each league is counted once, however many of its divisions
        ' have teams.
        Dim Dummy(2) As Boolean
        ' For example, mDiv(1)=5, mDiv(2)=5 and mDiv(5)=4 give mNODiv=3, mNOTeams=14 and
        ' mNoConf=2.
        For J = 1 To 8
            If mDiv(J) > 0 Then
                mNODiv += 1
                mNOTeams += mDiv(J)
                If J < 5 Then
                    If Dummy(1) = False Then
                        mNoConf += 1
                        Dummy(1) = True
                    End If
                Else
                    If Dummy(2) = False Then
                        mNoConf += 1
                        Dummy(2) = True
                    End If
                End If
            End If
        Next

        ShowSeasonTeams()

    End Sub

    ''' <summary>
    ''' Stores a count box's value and rechecks validity. Val reads leading digits only, so "7x"
    ''' becomes 7, and text with no leading number becomes 0.
    ''' </summary>
    Private Sub Div_Changed(sender As Object, e As TextChangedEventArgs)
        Dim Tag As Object = sender.Tag

        mDiv(Val(Tag)) = Val(sender.text)
        SetLock()
    End Sub

    ''' <summary>
    ''' Builds the team picking grid. A top row holds the season and team combos. Below it there is
    ''' one column per league, with name boxes for the league and each non-empty division, followed
    ''' by one empty bordered slot per team.
    ''' </summary>
    Public Sub ShowSeasonTeams()
        Dim iRow As Integer
        Dim G As Grid = mTeamG

        G.Children.Clear()
        G.RowDefinitions.Clear()
        G.ColumnDefinitions.Clear()

        G.Margin = New Thickness(2)

        G.RowDefinitions.Add(New RowDefinition)
        G.RowDefinitions(0).Height = New GridLength(glSeasonW.ActualHeight / 25)
        G.RowDefinitions.Add(New RowDefinition)

        G.ColumnDefinitions.Add(New ColumnDefinition)
        ' A second column is added only when both leagues have teams. Otherwise the single league
        ' fills the width.
        If mDiv(5) + mDiv(6) + mDiv(7) + mDiv(8) > 0 Then
            If mDiv(1) + mDiv(2) + mDiv(3) + mDiv(4) > 0 Then G.ColumnDefinitions.Add(New ColumnDefinition)
        End If

        Dim SP As New StackPanel

        Grid.SetRow(SP, 0)
        Grid.SetColumn(SP, 0)
        Grid.SetColumnSpan(SP, 2)

        SP.Orientation = Orientation.Horizontal
        SP.HorizontalAlignment = HorizontalAlignment.Center

        SP.VerticalAlignment = VerticalAlignment.Top
        Dim CMB As ComboBox
        CMB = GetNewComboBox()
        CMB.Width = glSeasonW.ActualWidth / 8
        CMB.HorizontalAlignment = HorizontalAlignment.Center
        CMB.Name = "cmb_Season"
        RegisterName(CMB.Name, CMB)
        AddHandler CMB.SelectionChanged, AddressOf cmb_CSeason
        SP.Children.Add(CMB)

        CMB = GetNewComboBox()
        CMB.Width = glSeasonW.ActualWidth / 8
        CMB.HorizontalAlignment = HorizontalAlignment.Center
        AddHandler CMB.SelectionChanged, AddressOf cmb_CTeam

        CMB.Name = "cmb_Team"
        RegisterName(CMB.Name, CMB)
        SP.Children.Add(CMB)

        G.Children.Add(SP)

        G = Nothing
        ' Filling the season combo selects an item, which runs cmb_CSeason and fills the team
        ' combo.
        SetCSeasonCombos()

        iRow = 0
        Dim iTeam As Integer

        For I = 1 To mNoConf
            Dim SPG As New StackPanel
            Grid.SetColumn(SPG, I - 1)
            Grid.SetRow(SPG, 1)
            Dim SP2 As New StackPanel
            SP2.Orientation = Orientation.Horizontal
            SP2.HorizontalAlignment = HorizontalAlignment.Center
            mTeamG.Children.Add(SPG)
            Dim TB As New TextBox
            TB.Margin = New Thickness(3)
            TB.Width = glSeasonW.ActualWidth / 10
            TB.TextAlignment = TextAlignment.Center
            TB.FontSize = GetFontSize(11)
            TB.Tag = Format(I, "")
            TB.Text = "League " & Format(I, "")
            mConfNames(I) = TB.Text
            AddHandler TB.TextChanged, AddressOf ConfName

            SP2.Children.Add(TB)
            TB = New TextBox
            TB.Margin = New Thickness(3)
            TB.Width = glSeasonW.ActualWidth / 30
            TB.TextAlignment = TextAlignment.Center
            TB.FontSize = GetFontSize(11)
            TB.Tag = Format(I, "")
            TB.Text = "L " & Format(I, "")
            mConfNamesS(I) = TB.Text
            AddHandler TB.TextChanged, AddressOf ConfNameS

            SP2.Children.Add(TB)
            SPG.Children.Add(SP2)
            ' League 2 reads division boxes 5 to 8. When mNoConf is 1, SetLock's rules guarantee
            ' the populated league is League 1.
            Dim Y As Integer = 1
            If I = 2 Then Y = 5

            For J = Y To Y + 3
                If mDiv(J) > 0 Then
                    ' Divisions are numbered in sequence, skipping empty boxes, which matches the
                    ' numbering CreateSeason uses for glDivDB. For example, with teams only in
                    ' boxes 2 and 5, those become divisions 1 and 2.
                    iRow += 1

                    SP2 = New StackPanel
                    SP2.Orientation = Orientation.Horizontal

                    SP2.HorizontalAlignment = HorizontalAlignment.Center

                    TB = New TextBox
                    TB.Margin = New Thickness(3)
                    TB.Width = glSeasonW.ActualWidth / 10
                    TB.TextAlignment = TextAlignment.Center
                    TB.FontSize = GetFontSize(11)
                    TB.Tag = Format(iRow, "")
                    TB.Text = "Division " & Format(iRow, "")
                    mDivNames(iRow) = TB.Text

                    AddHandler TB.TextChanged, AddressOf DivName

                    SP2.Children.Add(TB)
                    TB = New TextBox
                    TB.Margin = New Thickness(3)
                    TB.Width = glSeasonW.ActualWidth / 30
                    TB.TextAlignment = TextAlignment.Center
                    TB.FontSize = GetFontSize(11)
                    TB.Tag = Format(iRow, "")
                    TB.Text = "Div " & Format(iRow, "")
                    mDivNamesS(iRow) = TB.Text

                    AddHandler TB.TextChanged, AddressOf DivNameS

                    SP2.Children.Add(TB)
                    SPG.Children.Add(SP2)

                    For K = 1 To mDiv(J)
                        ' Slots are numbered in the same order as the division walk in
                        ' CreateSeason and FinaliseSeason. This order is what links slot N in
                        ' mTeam to the division N falls in.
                        iTeam += 1
                        Dim BD As New Border
                        BD.Width = glSeasonW.ActualWidth / 8
                        BD.BorderBrush = New SolidColorBrush(Colors.Black)
                        BD.CornerRadius = New CornerRadius(2)
                        BD.BorderThickness = New Thickness(2)
                        BD.Margin = New Thickness(3)
                        ' The tag is the slot number, which Team_Clear and UpdateSeasonTeam match
                        ' against.
                        BD.Tag = Format(iTeam, "")
                        AddHandler BD.MouseDown, AddressOf Team_Clear
                        SPG.Children.Add(BD)

                        Dim TBl As New TextBlock

                        TBl.TextAlignment = TextAlignment.Center
                        TBl.FontSize = GetFontSize(11)
                        TBl.Foreground = Brushes.Black
                        TBl.FontWeight = FontWeights.Bold
                        TBl.Text = ""
                        BD.Child = TBl
                    Next
                End If
            Next
        Next



    End Sub

    ''' <summary>
    ''' Clicking a filled slot empties it, blanks its label and rebuilds the team combo so the team
    ''' can be picked again. The Save control is then rechecked.
    ''' </summary>
    Public Sub Team_Clear(sender As Object, e As MouseButtonEventArgs)
        Dim Tag As Object = sender.Tag

        mTeam(Val(Tag)) = 0
        UpdateSeasonTeam(Val(Tag), "")

        If mThisYear = "SINGLE" Then
            SetSingleTeamComboCS()
        Else SetTeamComboCS()
        End If
        CheckSeasonSave()
    End Sub
    Private Sub ConfName(sender As Object, e As TextChangedEventArgs)
        Dim Tag As Object = sender.Tag

        mConfNames(Val(Tag)) = sender.text
    End Sub
    Private Sub DivName(sender As Object, e As TextChangedEventArgs)
        Dim Tag As Object = sender.Tag

        mDivNames(Val(Tag)) = sender.text

    End Sub
    Private Sub ConfNameS(sender As Object, e As TextChangedEventArgs)
        Dim Tag As Object = sender.Tag

        mConfNamesS(Val(Tag)) = sender.text
    End Sub
    Private Sub DivNameS(sender As Object, e As TextChangedEventArgs)
        Dim Tag As Object = sender.Tag

        mDivNamesS(Val(Tag)) = sender.text

    End Sub
    ''' <summary>
    ''' Checks the division counts. Each division may hold at most 10 teams and each league at most
    ''' 20. The total must be 2 to 32, and League 1 needs at least one team. Bordered children of
    ''' the structure grid are shown fully on success and dimmed to 0.3 opacity on failure.
    ''' </summary>
    Public Sub SetLock()
        Dim bPass As Boolean = True
        Dim iLeague(1) As Integer

        ' For example, counts of 10, 10 and 1 in boxes 1 to 3 give League 1 a total of 21, which
        ' fails even though each division is within 10.
        For I As Integer = 1 To 8
            If I > 4 Then
                iLeague(1) += mDiv(I)
            Else
                iLeague(0) += mDiv(I)
            End If
            If mDiv(I) > 10 Then bPass = False
        Next

        If iLeague(1) > 20 Or iLeague(0) > 20 Then bPass = False
        If iLeague(1) + iLeague(0) > 32 Then bPass = False
        If iLeague(1) + iLeague(0) < 2 Then bPass = False
        If iLeague(0) = 0 Then bPass = False

        With mStructG
            For I As Integer = 0 To .Children.Count - 1
                ' Only Border children are changed, so the count boxes and labels keep full
                ' opacity.
                If .Children(I).GetType.FullName = GetType(Border).FullName Then
                    With CType(.Children(I), Border)
                        If bPass Then
                            .Opacity = 1
                        Else
                            .Opacity = 0.3
                        End If
                    End With

                End If
            Next
        End With
    End Sub
    Public Sub DisplaySeasonHeader()
        With glSeasonW
            SetHeader(.bdrExhibition, .imgExhibitionLogo)
            .lblExhibitionName.FontSize = GetFontSize(20)
            .lblExhibitionName.Content = "Season Creation Screen"
        End With
    End Sub
    ''' <summary>
    ''' Lays out the season window. There are three rows: a header 1.5 units high, a row 1 unit high
    ''' and a star row, where a unit is a thirtieth of the window height (900 pixels gives 45 and
    ''' 30). Three equal columns follow. A top strip holds the season name, a start date defaulting
    ''' to today, and the Save control.
    ''' </summary>
    Public Sub SetSeasonGrids()
        Dim I As Integer = glSeasonW.ActualHeight / 30

        mG.Background = New SolidColorBrush(Colors.Black)
        mG.Background.Opacity = 0.2
        ' Visibility value 1 is Hidden, so the options grid takes its space but stays invisible
        ' until ShowSeasonOptions shows it.
        mG.Visibility = 1
        mG.Width = glSeasonW.ActualWidth / 5
        mStructG.Background = New SolidColorBrush(Colors.Black)
        mStructG.Background.Opacity = 0.2
        mStructG.Width = glSeasonW.ActualWidth / 5
        mStructG.VerticalAlignment = VerticalAlignment.Top
        mTeamG.Background = New SolidColorBrush(Colors.Black)
        mTeamG.Background.Opacity = 0.2
        mTeamG.VerticalAlignment = VerticalAlignment.Top
        mTeamG.Margin = New Thickness(0, 10, 0, 0)
        mTeamG.HorizontalAlignment = HorizontalAlignment.Stretch

        glSeasonW.ResizeMode = ResizeMode.CanResize

        Grid.SetRow(mG, 1)
        Grid.SetRowSpan(mG, 2)
        Grid.SetColumn(mG, 2)
        Grid.SetRow(mStructG, 1)
        ' The structure grid and team grid share column 1, rows 1 to 2. Season_Lock empties the
        ' structure grid before the team grid is filled.
        Grid.SetColumn(mStructG, 1)
        Grid.SetRowSpan(mStructG, 2)
        Grid.SetRow(mTeamG, 1)
        Grid.SetRowSpan(mTeamG, 2)
        Grid.SetColumn(mTeamG, 1)

        With glSeasonW.g_Exhibition
            .VerticalAlignment = VerticalAlignment.Stretch
            .HorizontalAlignment = HorizontalAlignment.Stretch
            .Margin = New Thickness(3)
            .Children.Clear()
            .RowDefinitions.Clear()
            .ColumnDefinitions.Clear()

            Dim RD As RowDefinition = Nothing
            For J As Integer = 0 To 2
                RD = New RowDefinition
                Select Case J
                    Case 0 : RD.Height = New GridLength(I * 1.5)
                    Case 1 : RD.Height = New GridLength(I)
                    Case 2 : RD.Height = New GridLength(1, GridUnitType.Star)
                End Select
                .RowDefinitions.Add(RD)
            Next


            Dim CD As ColumnDefinition = Nothing

            For J As Integer = 0 To 2
                CD = New ColumnDefinition
                CD.Width = New GridLength(1, GridUnitType.Star)
                .ColumnDefinitions.Add(CD)
            Next


            .Children.Add(mG)
            .Children.Add(mStructG)

            .Children.Add(mTeamG)


            Dim SP As New StackPanel
            SP.Orientation = Orientation.Horizontal
            SP.Background = New SolidColorBrush(Colors.Black)
            SP.Background.Opacity = 0.2

            Grid.SetColumnSpan(SP, 5)
            SP.HorizontalAlignment = HorizontalAlignment.Center

            AddStkTB(SP, "Season Name: ", 0, "F$--")
            Dim TB As TextBox
            TB = GetTextBox(glSeasonW.ActualWidth / 5)
            TB.FontWeight = FontWeights.Normal
            TB.VerticalAlignment = VerticalAlignment.Center
            TB.Name = "tb_exname"
            TB.Text = "Season Name"
            TB.HorizontalContentAlignment = HorizontalAlignment.Left

            RegisterName(TB.Name, TB)
            SP.Children.Add(TB)
            AddStkTB(SP, "Start Date: ", 0, "F$--")
            AddStkTB(SP, "M: ", 0, "F$--")
            TB = GetTextBox(glSeasonW.ActualWidth / 30)
            TB.FontWeight = FontWeights.Normal
            TB.VerticalAlignment = VerticalAlignment.Center
            TB.Name = "tb_exmonth"
            TB.HorizontalContentAlignment = HorizontalAlignment.Center
            TB.Text = Now.Month
            TB.HorizontalContentAlignment = HorizontalAlignment.Center
            RegisterName(TB.Name, TB)
            SP.Children.Add(TB)
            AddStkTB(SP, "D: ", 0, "F$--")
            TB = GetTextBox(glSeasonW.ActualWidth / 30)
            TB.FontWeight = FontWeights.Normal
            TB.VerticalAlignment = VerticalAlignment.Center
            TB.Name = "tb_exday"
            TB.Text = Now.Day
            TB.HorizontalContentAlignment = HorizontalAlignment.Center
            TB.HorizontalContentAlignment = HorizontalAlignment.Center
            RegisterName(TB.Name, TB)
            SP.Children.Add(TB)
            AddStkTB(SP, "Y: ", 0, "F$--")
            TB = GetTextBox(glSeasonW.ActualWidth / 30)
            TB.FontWeight = FontWeights.Normal
            TB.VerticalAlignment = VerticalAlignment.Center
            TB.HorizontalContentAlignment = HorizontalAlignment.Center
            TB.Name = "tb_exyear"
            TB.Text = Now.Year
            TB.HorizontalContentAlignment = HorizontalAlignment.Center
            RegisterName(TB.Name, TB)
            SP.Children.Add(TB)

            ' CheckSeasonSave looks up the Save control by the name "SeasonSave" passed here.
            SP.Children.Add(AddExButton("Save", "SeasonSave", 4, 0, 0))
            glSeasonW.g_Exhibition.Children.Add(SP)

        End With
    End Sub
    ''' <summary>
    ''' Team combo handler. It puts the chosen team into the first empty slot, labels the slot and
    ''' rebuilds the combo without that team.
    ''' </summary>
    Private Sub cmb_CTeam(sender As Object, e As SelectionChangedEventArgs)

        If glSeasonW.FindName("cmb_Team").items.count = 0 Then Exit Sub
        Dim Tag As String
        Dim CB As ComboBoxItem = glSeasonW.FindName("cmb_Team").SelectedItem

        Tag = CB.Tag

        ' The hidden "Select Team" placeholder has tag 0. Rebuilding the combo reselects index 0
        ' and fires this handler again, so this exit stops that pass from filling a slot.
        If Val(Tag) < 1 Then Exit Sub

        LoadSeasonTeams(mThisYear)
        For I = 1 To mNOTeams
            If mTeam(I) = 0 Then
                mTeam(I) = Val(Tag)
                mYear(I) = mThisYear
                Dim Team As String = ""
                If mThisYear = "SINGLE" Then
                    Dim Dummy As Integer
                    ' The tag is the file's 1-based position in mdiar1. The shown name is the file
                    ' name minus its last four characters, which drops the ".rst" extension.
                    For Each mfilei2 As System.IO.FileInfo In mdiar1
                        Dummy += 1
                        Dim s As String
                        s = Left(mfilei2.Name, Len(mfilei2.Name) - 4)
                        If Dummy = Val(Tag) Then
                            Team = s
                            Exit For
                        End If
                    Next
                Else
                    Team = fGetNameT(mTeam(I))

                End If

                UpdateSeasonTeam(I, Team)

                If mThisYear = "SINGLE" Then
                    SetSingleTeamComboCS()
                Else SetTeamComboCS()
                End If
                ' Only one slot is filled per pick. When every slot is full the loop finds no
                ' empty slot and the pick has no effect.
                Exit For
            End If

        Next
        CheckSeasonSave()
    End Sub
    ''' <summary>
    ''' Finds the team slot whose Border tag equals ID inside the league stack panels and sets its
    ''' label. The tag string is converted for the comparison.
    ''' </summary>
    Public Sub UpdateSeasonTeam(ID As Integer, Name As String)
        With mTeamG
            For I As Integer = 0 To .Children.Count - 1
                If .Children(I).GetType.FullName = GetType(StackPanel).FullName Then
                    Dim SP As StackPanel = CType(.Children(I), StackPanel)
                    With SP
                        For K As Integer = 0 To .Children.Count - 1
                            If .Children(K).GetType.FullName = GetType(Border).FullName Then
                                Dim BD As Border = CType(.Children(K), Border)
                                Dim TB As TextBlock = CType(BD.Child, TextBlock)
                                If BD.Tag = ID Then
                                    TB.Text = Name
                                    Exit For
                                End If
                            End If
                        Next
                    End With
                End If
            Next
        End With

    End Sub
    ''' <summary>
    ''' The Save control is visible only when every slot from 1 to mNOTeams holds a team.
    ''' </summary>
    Public Sub CheckSeasonSave()
        Dim bCheck As Boolean = True

        For I = 1 To mNOTeams
            If mTeam(I) = 0 Then
                bCheck = False
                Exit For
            End If
        Next

        If bCheck = True Then
            glSeasonW.FindName("SeasonSave").visibility = Visibility.Visible
        Else
            glSeasonW.FindName("SeasonSave").visibility = Visibility.Hidden
        End If

    End Sub
    ''' <summary>
    ''' Index 0 of the season combo is "Single Team". Index N maps to glSeasons(N - 1), as set up by
    ''' SetCSeasonCombos.
    ''' </summary>
    Private Sub cmb_CSeason(sender As Object, e As SelectionChangedEventArgs)

        If sender.selectedindex > 0 Then

            mThisYear = glSeasons(sender.selectedindex - 1)
            SetTeamComboCS()
        Else
            mThisYear = "SINGLE"
            SetSingleTeamComboCS()
        End If

    End Sub
    ''' <summary>
    ''' Fills the team combo with team files from mdiar1. A hidden placeholder comes first, and
    ''' files already placed in a slot as "SINGLE" are left out. Item tags keep each file's
    ''' position, so the tags stay correct after gaps.
    ''' </summary>
    Public Sub SetSingleTeamComboCS()
        Dim CMB As ComboBox = glSeasonW.FindName("cmb_Team")
        CMB.items.clear()


        Dim mfilei2 As System.IO.FileInfo

        Dim I As Integer = 0

        Dim CB As New ComboBoxItem

        CB.Foreground = Brushes.Black
        Dim Tx As String = "Select Team"
        CB.Visibility = Visibility.Collapsed
        CB.Tag = Format(I, "")
        CB.Content = Tx
        CMB.items.add(CB)

        For Each mfilei2 In mdiar1
            I += 1
            Dim s As String
            s = Left(mfilei2.Name, Len(mfilei2.Name) - 4)

            Dim bAdd As Boolean = True
            For J = 1 To 32
                If mTeam(J) > 0 Then
                    If mTeam(J) = I Then
                        If mYear(J) = "SINGLE" Then
                            bAdd = False
                            Exit For
                        End If
                    End If
                End If
            Next
            If bAdd Then
                CB = New ComboBoxItem

                CB.Foreground = Brushes.Black
                CB.Tag = Format(I, "")
                CB.Content = s
                CMB.items.add(CB)
            End If
        Next
        CMB.SelectedIndex = 0
    End Sub
    ''' <summary>
    ''' Fills the team combo from glTeamsDB after loading the chosen season. Index 0 becomes the
    ''' hidden placeholder. A team is left out only if the same index from the same season is
    ''' already in a slot, so index 5 taken from one season still appears for another season.
    ''' </summary>
    Public Sub SetTeamComboCS()
        LoadSeasonTeams(mThisYear)
        Dim CMB As ComboBox = glSeasonW.FindName("cmb_Team")
        CMB.items.clear()
        For I As Integer = 0 To glTeamsDB.Count - 1
            Dim bAdd As Boolean = True

            For J = 1 To 32
                If mTeam(J) > 0 Then
                    If mTeam(J) = I Then
                        If mYear(J) = mThisYear Then
                            bAdd = False
                            Exit For
                        End If
                    End If
                End If
            Next
            If bAdd Then
                Dim CB As New ComboBoxItem

                CB.Foreground = Brushes.Black
                Dim Tx As String = "Select Team"

                If I > 0 Then
                    ' A year of 3000 is shown with the prefix "AF" instead of the year.
                    If glTeamsDB(I).Year = 3000 Then
                        Tx = "AF " & Trim(glTeamsDB(I).Name)
                    Else
                        Tx = Format(glTeamsDB(I).Year, "") & " " & Trim(glTeamsDB(I).Name)
                    End If
                Else
                    CB.Visibility = Visibility.Collapsed
                End If
                CB.Tag = Format(I, "")
                CB.Content = Tx
                CMB.items.add(CB)
            End If
        Next
        CMB.SelectedIndex = 0
    End Sub

    Private Sub cmb_CSchedule(sender As Object, e As SelectionChangedEventArgs)
        mScheduleSel = sender.selectedindex + 1
    End Sub
    ''' <summary>
    ''' Refreshes mdiar1 with the *.rst files in the user's Teams folder and returns how many there
    ''' are. Single-team numbering depends on this call happening before picks are made.
    ''' </summary>
    Function fGetSingleTeamCount() As Integer

        Dim dir As String = glUserPath & "Teams"
        Dim di As New IO.DirectoryInfo(dir)

        mdiar1 = di.GetFiles("*.rst")
        Return mdiar1.Count

    End Function

    ''' <summary>
    ''' Builds the season combo: "Single Team" first, then every entry in glSeasons. Seasons whose
    ''' folder holds draft.re4 are hidden, as is "Single Team" when there are no team files.
    ''' </summary>
    Public Sub SetCSeasonCombos()
        Dim CMB As ComboBox = glSeasonW.FindName("cmb_Season")
        CMB.items.clear()
        Dim CB As New ComboBoxItem
        Dim J As Integer
        CB.Foreground = Brushes.Black

        CB.Content = "Single Team"
        CMB.items.add(CB)
        J = 0
        If fGetSingleTeamCount() = 0 Then
            CB.Visibility = Visibility.Collapsed
            ' With no team files, J=1 preselects the first season instead of the hidden "Single
            ' Team" item.
            J = 1
        End If


        For I As Integer = 0 To glSeasons.Count - 1
            CB = New ComboBoxItem

            CB.Foreground = Brushes.Black
            CB.Content = Trim(glSeasons(I))
            CMB.items.add(CB)
            If IO.File.Exists(glUserPath & "seasons\" & glSeasons(I) & "\draft.re4") Then CB.Visibility = Visibility.Collapsed

        Next
        If J > CMB.Items.Count Then
            CMB.SelectedIndex = 0
        Else
            CMB.SelectedIndex = J
        End If

    End Sub
    ''' <summary>
    ''' Redraws the options grid from mSeasonoptions. Each choice carries an id from 1 to 16, the
    ''' same numbers Season_Opt_Click switches on.
    ''' </summary>
    Public Sub ShowSeasonOptions()
        Dim G As Grid = mG

        G.RowDefinitions.Clear()
        G.ColumnDefinitions.Clear()
        G.Children.Clear()

        G.Visibility = System.Windows.Visibility.Visible
        G.Margin = New Thickness(5)
        G.VerticalAlignment = VerticalAlignment.Top
        Dim I As Integer = 0
        Dim SG As Integer = glSeasonW.ActualHeight / 35

        G.ColumnDefinitions.Add(New ColumnDefinition)
        G.ColumnDefinitions(0).Width = New GridLength(0.2, GridUnitType.Star)

        ' Each section heading adds a row first, then places its text in the last row by reading
        ' RowDefinitions.Count - 1.
        AddGridRow(mG, SG)
        Display_Team.AddGridTB(mG, "  Official Season Rules", Brushes.White, 0, 0, "LB", 13)
        AddGridRow(mG, SG)
        AddGridTB(mG, "  Save Rules", Brushes.White, 1, 0, "LB", 12)
        AddNewCB(mG, "1975 to Date", 1, mSeasonoptions.SaveRules = 1, SG)
        AddNewCB(mG, "1973 to 1974", 2, mSeasonoptions.SaveRules = 2, SG)
        AddNewCB(mG, "1975 to Date", 3, mSeasonoptions.SaveRules = 3, SG)

        AddGridRow(mG, SG)

        Display_Team.AddGridTB(mG, "  Sacrifice Fly Rules", Brushes.White, G.RowDefinitions.Count - 1, 0, "LB", 12)
        AddNewCB(mG, "No SAC Fly Rule", 4, mSeasonoptions.SFRule = 0, SG)
        AddNewCB(mG, "SF on Runner Scoring", 5, mSeasonoptions.SFRule = 1, SG)
        AddNewCB(mG, "SF on Runner Advancing", 6, mSeasonoptions.SFRule = 2, SG)
        AddNewCB(mG, "Include in SH Stats", 7, mSeasonoptions.SFasSH, SG)

        AddGridRow(mG, SG)
        Display_Team.AddGridTB(mG, "  Other Rules", Brushes.White, G.RowDefinitions.Count - 1, 0, "LB", 12)
        AddNewCB(mG, "Game ending HR changed to base hit", 8, mSeasonoptions.ReduceHR, SG)

        AddGridRow(mG, SG)
        AddGridRow(mG, SG)
        Display_Team.AddGridTB(mG, "  Season Options", Brushes.White, G.RowDefinitions.Count - 1, 0, "LB", 13)
        AddGridRow(mG, SG)
        AddGridTB(mG, "  Usage", Brushes.White, G.RowDefinitions.Count - 1, 0, "LB", 12)
        AddNewCB(mG, "Use Missed Games Rule", 9, mSeasonoptions.MissedGames, SG)
        AddNewCB(mG, "Force Top Player Usage", 10, mSeasonoptions.Usage_Force, SG)
        AddNewCB(mG, "Strict Rotation", 11, mSeasonoptions.StrictRotation, SG)
        AddGridRow(mG, SG)
        AddGridTB(mG, "  Player Cards", Brushes.White, G.RowDefinitions.Count - 1, 0, "LB", 12)
        AddNewCB(mG, "Team Specific", 12, mSeasonoptions.SplitCards, SG)

        AddGridRow(mG, SG)
        AddGridTB(mG, "  Multi-Team Players", Brushes.White, G.RowDefinitions.Count - 1, 0, "LB", 12)
        AddNewCB(mG, "Bring Them All In", 13, mSeasonoptions.Trades = 1, SG)
        AddNewCB(mG, "Only if Started with Team", 14, mSeasonoptions.Trades = 2, SG)
        AddNewCB(mG, "Only if Finished with Team", 15, mSeasonoptions.Trades = 3, SG)
        AddNewCB(mG, "If Played Most for Team", 16, mSeasonoptions.Trades = 4, SG)

        G = Nothing

    End Sub

    ''' <summary>
    ''' Applies an option click, then redraws the grid. Ids 1 to 3 set SaveRules directly. Ids 4 to
    ''' 6 set SFRule to 0 to 2, so id 5 gives 1. Ids 13 to 16 set Trades to 1 to 4. Ids 7 to 12
    ''' toggle a flag.
    ''' </summary>
    Public Sub Season_Opt_Click(sender As Object, e As MouseButtonEventArgs)
        Dim Tag As Integer = Val(sender.Tag)
        Select Case Tag
            Case 1 To 3 : mSeasonoptions.SaveRules = Tag
            Case 4 To 6 : mSeasonoptions.SFRule = Tag - 4
            Case 7 : mSeasonoptions.SFasSH = Not mSeasonoptions.SFasSH
            Case 8 : mSeasonoptions.ReduceHR = Not mSeasonoptions.ReduceHR
            Case 9 : mSeasonoptions.MissedGames = Not mSeasonoptions.MissedGames
            Case 10 : mSeasonoptions.Usage_Force = Not mSeasonoptions.Usage_Force
            Case 11 : mSeasonoptions.StrictRotation = Not mSeasonoptions.StrictRotation
            Case 12 : mSeasonoptions.SplitCards = Not mSeasonoptions.SplitCards

            Case 13 To 16 : mSeasonoptions.Trades = Tag - 12

        End Select

        ShowSeasonOptions()
    End Sub

    ''' <summary>
    ''' Validates the name and date, marking the failing boxes red. It then rebuilds the global
    ''' league, division and team tables from the chosen structure and sets up the season folders
    ''' before moving to the main menu.
    ''' </summary>
    Public Sub CreateSeason()
        Dim CNt As Integer
        Dim Ct2 As Integer


        If fNameOK(glSeasonW.FindName("tb_exname").text) = False Then
            With glSeasonW.FindName("tb_exname")
                .background = Brushes.Red
                .foreground = Brushes.White
            End With
            RooMessage("Cannot Create Season", "Duplicate/Invalid Name")
            Exit Sub
        End If
        If fDateOK(Val(glSeasonW.FindName("tb_exday").text), Val(glSeasonW.FindName("tb_exmonth").text), Val(glSeasonW.FindName("tb_exyear").text)) = False Then
            With glSeasonW.FindName("tb_exday")
                .background = Brushes.Red
                .foreground = Brushes.White
            End With
            With glSeasonW.FindName("tb_exmonth")
                .background = Brushes.Red
                .foreground = Brushes.White
            End With
            With glSeasonW.FindName("tb_exyear")
                .background = Brushes.Red
                .foreground = Brushes.White
            End With
            RooMessage("Cannot Create Season", "Invalid Date")
            Exit Sub
        End If
        ' Resets the other global tables before the structure tables are rebuilt.
        ClearSeason()

        glConfDB.Clear()
        With glMiscDB
            .StartD = CInt(Val(glSeasonW.FindName("tb_exday").text))
            .StartM = CInt(Val(glSeasonW.FindName("tb_exmonth").text))
            .StartY = CInt(Val(glSeasonW.FindName("tb_exyear").text))

            .Playoff = False

        End With

        glScheduleDB.Clear()
        glScheduleDB.Add(New c_ScheduleDB)
        ' Index 0 of each table holds a blank entry, so leagues, divisions and teams are numbered
        ' from 1.
        glConfDB.Add(New c_ConfDB)


        For I As Integer = 1 To mNoConf
            glConfDB.Add(New c_ConfDB)
            glConfDB(I).Name = mConfNames(I)
            glConfDB(I).sName = mConfNamesS(I)
        Next
        glDivDB.Clear()
        glDivDB.Add(New c_DivDB)


        Ct2 = 0
        ' Division numbers skip empty boxes, matching ShowSeasonTeams, so mDivNames(Ct2) is the
        ' name typed for that division. Boxes 1 to 4 go to League 1 and 5 to 8 to League 2.
        For I = 1 To 8
            If mDiv(I) > 0 Then
                Ct2 += 1
                glDivDB.Add(New c_DivDB)
                glDivDB(Ct2).Name = mDivNames(Ct2)
                glDivDB(Ct2).sName = mDivNamesS(Ct2)
                If I > 4 Then
                    glDivDB(Ct2).Conf = 2
                Else
                    glDivDB(Ct2).Conf = 1
                End If
            End If

        Next
        glTeamsDB.Clear()
        glTeamsDB.Add(New c_TeamsDB)
        For I As Integer = 1 To mNOTeams

            glTeamsDB.Add(New c_TeamsDB)
        Next

        CNt = 0
        Ct2 = 0
        ' Teams are numbered in slot order within their division. For example, mDiv(1)=3 and
        ' mDiv(5)=2 put teams 1 to 3 in division 1 (League 1) and teams 4 to 5 in division 2
        ' (League 2).
        For I = 1 To 8


            If mDiv(I) > 0 Then
                Ct2 += 1
                For J = 1 To mDiv(I)

                    CNt += 1


                    glTeamsDB(CNt).Div = Ct2
                    glTeamsDB(CNt).Conf = glDivDB(Ct2).Conf

                Next
            End If
        Next

        ' Global options start from the defaults, with Trades, SaveRules and Generate then
        ' overridden.
        glSeasonOptions = fLoadDefaultOptions()
        glSeasonOptions.Trades = 2
        glSeasonOptions.SaveRules = 1
        glSeasonOptions.Generate = True
        glYear = glSeasonW.FindName("tb_exname").text
        glData.OptionNo = 1

        SetSeasonDirs(glYear)

        ' Removes any generated schedule file left in the folder of a season with this name.
        KillFile(glUserPath & "\Seasons\" & glYear & "\Schedule_Generated.txt")

        ShowMainScreenMenu(2)
    End Sub

    ''' <summary>
    ''' Resets the season's global tables. Each list is cleared and refilled with one blank entry at
    ''' index 0, so records added later are numbered from 1.
    ''' </summary>
    Public Sub ClearSeason()
        glMiscDB = New c_MiscDB
        glScheduleDB.Clear()
        glScheduleDB.Add(New c_ScheduleDB)
        glPlayoff = New c_PlayoffsDB
        glBatCardsDB.Clear()
        glBatCardsDB.Add(New c_BattersDB)

        glPitchCardsDB.Clear()
        glPitchCardsDB.Add(New c_PitchersDB)

        glODRDB.Clear()
        glODRDB.Add(New c_TransactionsDB)

        glRLUDB.Clear()
        glRLUDB.Add(New c_LineupsDB)

        glTradesDB.Clear()
        glTradesDB.Add(New c_TransactionsDB)

        glStandingsDB_C.Clear()
        glStandingsDB_C.Add(New c_StandingsDB)
    End Sub

    ''' <summary>
    ''' Loads the picked teams into the global tables and assigns divisions and leagues. It then
    ''' runs the ID, cross-era and new-season steps and returns to the main screen. It reads
    ''' glDivDB, so CreateSeason must have built the division table first.
    ''' </summary>
    Public Sub FinaliseSeason()
        Dim iTotTeamS As Integer
        Dim iTotDivS As Integer
        Dim i As Integer

        Dim T As Grid = mTeamG
        T.Children.Clear()
        T.RowDefinitions.Clear()
        T.ColumnDefinitions.Clear()
        T = Nothing

        glYear = Trim(glSeasonW.FindName("tb_exname").text)

        glMiscDB = New c_MiscDB
        With glMiscDB
            .StartD = CInt(Val(glSeasonW.FindName("tb_exday").text))
            .StartM = CInt(Val(glSeasonW.FindName("tb_exmonth").text))
            .StartY = CInt(Val(glSeasonW.FindName("tb_exyear").text))
            .AITeam = 0
            .Draft = False
            .NextGame = 0
            .Password = ""
            .Playoff = False
        End With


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
        ' The transaction, lineup and card lists are left empty here, unlike the team, batter and
        ' pitcher lists, which get an index 0 placeholder.
        glPitchCardsDB.Clear()

        glData.InputTB.Text = "Adding Teams"
        ' DoEvents lets the status text appear before the slow team loading starts.
        DoEvents()
        For i = 1 To mNOTeams
            ' Single-team slots pass the file position from mdiar1, and season slots pass the
            ' season name with the glTeamsDB index.
            If mYear(i) = "SINGLE" Then
                AddSingleTeamtoSeason(mTeam(i))
            Else
                AddTeamtoSeason(mYear(i), mTeam(i))
            End If
        Next
        iTotDivS = 0
        iTotTeamS = 0
        ' Uses the same division walk as CreateSeason, pairing slot N with glTeamsDB(N). This
        ' relies on teams having been added above in slot order.
        For i = 1 To 8
            If mDiv(i) > 0 Then

                iTotDivS += 1

                For z = 1 To mDiv(i)
                    iTotTeamS += 1
                    glTeamsDB(iTotTeamS).Div = iTotDivS
                    glTeamsDB(iTotTeamS).Conf = glDivDB(iTotDivS).Conf
                Next
            End If

        Next

        ' Value 1 is Hidden, so the options grid is hidden again once the season is built.
        mG.Visibility = 1

        glData.InputTB.Text = "Setting Player IDs"
        DoEvents()

        SetUID()

        CrossEra()

        Call SetNewSeasonStuff()

        ResetSeason()
        glSeasonW.g_Exhibition.Children.Clear()
        ShowMainScreen_Ex()
    End Sub

End Module
