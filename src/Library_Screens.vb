Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports System.Windows.Media

''' <summary>
''' Small builders shared by the season screens: the header bar, a combo box, a check box row, an
''' empty player card, the folder picker of the admin options, and the blank player rows that a
''' league file import appends.
''' </summary>
Module Library_Screens

    ''' <summary>
    ''' Paints a screen's header bar in the theme colour, fading to white from left to right, and
    ''' puts the replay logo into its image. The logo height follows the window height.
    ''' </summary>
    Public Sub SetHeader(bdr As Border, img As Image)
        Dim st As New Point(0, 0)
        Dim fi As New Point(1, 0)
        bdr.Background = New LinearGradientBrush(glColours.Background, Colors.White, st, fi)

        Dim imgLogo As New Imaging.BitmapImage(New Uri(glPath & "pictures\replay.png"))
        img.MaxHeight = glSeasonW.ActualHeight / 25
        img.Source = imgLogo
    End Sub

    ''' <summary>
    ''' An empty combo box in the font and margin of the option screens. The caller sets its width,
    ''' items and handler.
    ''' </summary>
    Public Function GetNewComboBox() As ComboBox
        Dim cb As New ComboBox
        cb.FontSize = GetFontSize(11, False)
        cb.Foreground = Brushes.Black
        cb.Margin = New Thickness(GetFontSize(5, False), 0, GetFontSize(5, False), 0)
        cb.VerticalAlignment = VerticalAlignment.Center
        Return cb
    End Function

    ''' <summary>
    ''' Adds a row of iHeight to g holding one check box. The Tag is the option number that
    ''' Create_Season.Season_Opt_Click reads; that handler sets the option and redraws the panel, so
    ''' the marks always show the stored options.
    ''' </summary>
    Public Sub AddNewCB(g As Grid, sText As String, iTag As Integer, bChecked As Boolean, iHeight As Integer)
        AddGridRow(g, iHeight)
        Dim cb As New CheckBox
        Grid.SetRow(cb, g.RowDefinitions.Count - 1)
        cb.Foreground = Brushes.White
        cb.FontSize = GetFontSize(11, False)
        cb.VerticalAlignment = VerticalAlignment.Center
        cb.Margin = New Thickness(GetThickness(20), 0, 0, 0)
        cb.Content = sText
        cb.Tag = Format(iTag, "")
        cb.IsChecked = bChecked
        AddHandler cb.PreviewMouseDown, AddressOf Create_Season.Season_Opt_Click
        g.Children.Add(cb)
    End Sub

    ''' <summary>
    ''' An empty player card: a Border whose child Grid holds a StackPanel with the header,
    ''' fielding, main and stats grids, the layout that ShowBatCard and ShowPitchCard fill for
    ''' iWhich 2 and 5. The caller sets Height (the card's rows are a nineteenth of it) and Width.
    ''' </summary>
    Public Function GetNewBatterCard() As Border
        Dim bdr As New Border
        bdr.BorderBrush = Brushes.Black
        bdr.BorderThickness = New Thickness(1)
        bdr.CornerRadius = New CornerRadius(GetThickness(4))
        bdr.Background = Brushes.White

        Dim g As New Grid
        Dim stk As New StackPanel
        stk.Orientation = Orientation.Vertical
        For i As Integer = 1 To 4
            stk.Children.Add(New Grid)
        Next
        g.Children.Add(stk)
        bdr.Child = g
        Return bdr
    End Function

    ''' <summary>
    ''' Lets the user pick the admin folder: 1 is the import folder and 2 the export folder. A
    ''' cancelled dialog keeps the folder as it was.
    ''' </summary>
    Public Sub ShowFolderBrowserDialog(iWhich As Integer)
        Dim fb As New System.Windows.Forms.FolderBrowserDialog
        If iWhich = 1 Then
            fb.SelectedPath = glUserOptions.Admin_Import
        Else
            fb.SelectedPath = glUserOptions.Admin_Export
        End If
        If fb.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            If iWhich = 1 Then
                glUserOptions.Admin_Import = fb.SelectedPath
            Else
                glUserOptions.Admin_Export = fb.SelectedPath
            End If
        End If
    End Sub

    ''' <summary>
    ''' Appends a blank batter for a player that the commissioner's file has and this season does
    ''' not. The row gets its id, the team passed, sized profile arrays, a streak row and its own
    ''' UID entry (with the UID's log rows), as Display_Import.ImportBatter gives an imported
    ''' batter; MakeTrades then sets its teams. The file does not carry Games (the games of the
    ''' player's real team, which MakeTrades divides by), so the row takes the season's own, from
    ''' the season's first batter.
    ''' </summary>
    Public Sub AddNewBatterToDB(iTeam As Integer)
        glBattersDB.Add(New c_BattersDB)
        With glBattersDB(glBattersDB.Count - 1)
            .id = glBattersDB.Count - 1
            .Team = iTeam
            .Games = glBattersDB(1).Games
            .Stats = New c_BatStatsPlayerDB
            For i As Integer = 0 To 9
                .Fielding(i) = New c_FieldPlayerDB
            Next
            ReDim .Profile.INJ(202, 1)
        End With
        glBatStreaksDB.Add(New c_Stats1_COL(4))

        ' AddUID reads the last entry of glBattersDB, so it must follow the Add above. It also adds
        ' the UID's game log rows.
        AddUID()
    End Sub

    ''' <summary>
    ''' Appends a blank pitcher in the same way, with the profile arrays Display_Import.ImportPitcher
    ''' sizes. The pitcher takes the UID (and so the log rows) of the last batter appended, as an
    ''' imported pitcher does, and the Games of the season's first pitcher.
    ''' </summary>
    Public Sub AddNewPitcherToDB(iTeam As Integer)
        glPitchersDB.Add(New c_PitchersDB)
        With glPitchersDB(glPitchersDB.Count - 1)
            ReDim .Profile.Starter(0 To 200)
            ReDim .Profile.FAT_Relief(0 To 200)
            ReDim .Profile.FAT_Starter(0 To 200)
            ReDim .Profile.INJ(202, 1)
            .id = glPitchersDB.Count - 1
            .Team = iTeam
            .Games = glPitchersDB(1).Games
            .UID = glBattersDB(glBattersDB.Count - 1).UID
        End With
    End Sub

End Module
