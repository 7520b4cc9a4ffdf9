' Runs a modal editor for the ballpark of the current game, where the user picks day, night and
' entrance pictures, sets how see-through the season window's panels are over the picture, and
' stores or clears these choices as the park's defaults. DisplayBallParkEdit hides the cards and
' opens the dialog. ShowBPEdit fills it using FillParkCombo, GetParkEditSlider and AddParkButton.
' Combo and slider handlers preview each change straight on glSeasonW, while mFile carries the
' chosen file names to ParkDefault. CloseParkDialog then reapplies the stored defaults for the
' game's day or night setting and passes the park table to LSxml.
Imports System.Collections.ObjectModel
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Media
Imports System.Windows.Media.Imaging

Module Display_ParkEdit
    ''' <summary>
    ''' The open editor dialog, kept at module level so ShowBPEdit can rebuild its content and
    ''' CloseParkDialog can close it.
    ''' </summary>
    Dim msg As w_message
    ''' <summary>
    ''' Currently chosen file names: slot 1 is day, 2 is night, 3 is entrance. FillParkCombo resets
    ''' them to the park's stored defaults, the combo handlers overwrite them, and ParkDefault
    ''' stores them.
    ''' </summary>
    Dim mFile(3) As String

    ''' <summary>
    ''' The cards are hidden while the dialog is open and made visible again by CloseParkDialog.
    ''' ShowDialog blocks until the dialog closes.
    ''' </summary>
    Public Sub DisplayBallParkEdit()
        msg = New w_message
        msg.Owner = glSeasonW
        glSeasonW.bdr_PitchCard.Visibility = Visibility.Hidden
        glSeasonW.bdr_BatCard.Visibility = Visibility.Hidden
        ShowBPEdit()
        msg.ShowDialog()
    End Sub

    ''' <summary>
    ''' Rebuilds the whole dialog content from scratch. It is called at open time and again after
    ''' every Store or Clear, so it refreshes the combos from the stored defaults.
    ''' </summary>
    Public Sub ShowBPEdit()
        With msg
            ' Size and position come only from the season window's size. For example, with
            ' ActualWidth 1600 and a dialog width of 300, Left = 200 - 150 = 50.
            .Height = glSeasonW.ActualHeight * 0.6
            .Width = glSeasonW.bdr_PitchCard.Width
            .Left = glSeasonW.ActualWidth / 8 - (.Width / 2)
            .Top = glSeasonW.ActualHeight * 1.3 / 18.5


            Dim gGrid As New Grid
            ' Assigning a new Grid as Child replaces any grid left from an earlier build, so
            ' repeated calls do not stack content.
            .bdr_message.Child = gGrid
            .bdr_message.BorderThickness = New Thickness(5)
            .bdr_message.BorderBrush = New SolidColorBrush(glColours.Background)
            .bdr_message.CornerRadius = New CornerRadius(12, 12, 0, 0)
            .bdr_message.Background = Brushes.White
            .Background = Brushes.Transparent


            SetGrid(gGrid, 6, 1, glSeasonW.ActualHeight / 30, "1")
            gGrid.VerticalAlignment = VerticalAlignment.Top
            gGrid.Margin = New Thickness(4)
            gGrid.Background = Brushes.Transparent

            AddGridTB(gGrid, "Day Games", Brushes.Black, 0, 0, "C", 11, 1, 2, "", "")
            ' Each combo is filled and given its selection before its handler is attached, so
            ' selecting the stored default does not fire the preview handler.
            Dim combo As New ComboBox
            FillParkCombo(combo, 1)
            Grid.SetRow(combo, 1)
            gGrid.Children.Add(combo)
            AddHandler combo.SelectionChanged, AddressOf Day_Changed

            AddGridTB(gGrid, "Night Games", Brushes.Black, 2, 0, "C", 11, 1, 2, "", "")
            combo = New ComboBox
            FillParkCombo(combo, 2)
            Grid.SetRow(combo, 3)
            gGrid.Children.Add(combo)
            AddHandler combo.SelectionChanged, AddressOf Night_Changed

            AddGridTB(gGrid, "Entrances", Brushes.Black, 4, 0, "C", 11, 1, 2, "", "")
            combo = New ComboBox
            FillParkCombo(combo, 3)
            Grid.SetRow(combo, 5)
            gGrid.Children.Add(combo)


            ' Spacer row; the sliders that follow each append their own row inside
            ' GetParkEditSlider.
            AddGridRow(gGrid, CInt(glSeasonW.ActualHeight / 40))
            gGrid.Children.Add(GetParkEditSlider(gGrid, "Chartbook:", "0% ", " 100%", 1))
            gGrid.Children.Add(GetParkEditSlider(gGrid, "Scoreboard:", "0% ", " 100%", 2))
            gGrid.Children.Add(GetParkEditSlider(gGrid, "Field:", "0% ", " 100%", 3))
            gGrid.Children.Add(GetParkEditSlider(gGrid, "Card:", " 0% ", " 100%", 4))

            AddGridRow(gGrid, CInt(glSeasonW.ActualHeight / 40))
            Dim nGrid As New Grid
            ' The row for the Store/Clear grid is added first, so the grid can take the last row
            ' index a few lines below.
            AddGridRow(gGrid, CInt(glSeasonW.ActualHeight / 30 * 3.3))
            SetGrid(nGrid, 3, 3, glSeasonW.ActualHeight / 30, "233")

            AddGridTB(nGrid, "Day:", Brushes.Black, 0, 0, "L", 11, 1, 1, "", "")
            AddGridTB(nGrid, "Night:", Brushes.Black, 1, 0, "L", 11, 1, 1, "", "")
            AddGridTB(nGrid, "Ent:", Brushes.Black, 2, 0, "L", 11, 1, 1, "", "")
            ' Button types 2–7 tell ParkDefault what to do: even types store, odd types clear; 2/3
            ' are day, 4/5 night, 6/7 entrance. Rows 0–2 match the Day/Night/Ent labels.
            nGrid.Children.Add(AddParkButton("Store", 2, 0, 1))
            nGrid.Children.Add(AddParkButton("Clear", 3, 0, 2, True))

            nGrid.Children.Add(AddParkButton("Store", 4, 1, 1))
            nGrid.Children.Add(AddParkButton("Clear", 5, 1, 2, True))

            nGrid.Children.Add(AddParkButton("Store", 6, 2, 1))
            nGrid.Children.Add(AddParkButton("Clear", 7, 2, 2, True))
            Grid.SetRow(nGrid, gGrid.RowDefinitions.Count - 1)
            gGrid.Children.Add(nGrid)
            ' Extra row that holds the Close button, placed at the new last index.
            gGrid.RowDefinitions.Add(New RowDefinition())


            gGrid.Children.Add(AddParkButton("Close", 1, gGrid.RowDefinitions.Count - 1, 0, False, True))

            ' At this point combo still refers to the entrance combo. Its handler is attached
            ' last, after its selection is set, so building the dialog does not show the entrance
            ' overlay.
            AddHandler combo.SelectionChanged, AddressOf Ent_Changed

        End With
    End Sub

    ''' <summary>
    ''' Returns a label stacked over a slider, with Text2 and Text3 on either side of the slider.
    ''' The row it appends to g is only recorded on the returned panel, so the caller must add that
    ''' panel to g. Tag picks which panel's opacity the slider shows and controls.
    ''' </summary>
    Public Function GetParkEditSlider(ByVal g As Grid, ByVal Text1 As String, ByVal Text2 As String, ByVal Text3 As String, ByVal Tag As Integer) As StackPanel
        Dim hStk As New StackPanel
        Dim vStk As New StackPanel
        vStk.Orientation = Orientation.Vertical
        hStk.Orientation = Orientation.Horizontal

        g.RowDefinitions.Add(New RowDefinition())
        Grid.SetRow(vStk, g.RowDefinitions.Count - 1)

        AddStkTB(vStk, Text1, 0, "--$", "")
        AddStkTB(hStk, Text2, 0, "--$", "")


        Dim sl As New Slider
        With sl
            ' The range 0–1 matches Opacity, and Maximum is set before Value so the starting
            ' opacity is not cut to a smaller range.
            .Maximum = 1.0
            .Minimum = 0.0
            .FontSize = GetFontSize(11, False)
            .Margin = New Thickness(2)
            .TickFrequency = 0.1
            ' Stored as text and read back with Val in Slider_Change.
            .Tag = Format(Tag, "")
            ' Starting value is read from one element per group; case 4 uses bdr_Lineup2, though
            ' Slider_Change sets both lineups.
            Select Case Tag
                Case 1
                    .Value = glSeasonW.stk_Chartbook.Background.Opacity
                Case 2
                    .Value = glSeasonW.bdrScoreboard.Background.Opacity
                Case 3
                    .Value = glSeasonW.cnvField.Background.Opacity
                Case 4
                    .Value = glSeasonW.bdr_Lineup2.Background.Opacity
            End Select
            hStk.Children.Add(sl)
            ' Attached after Value is set, so setting the starting value does not write it back.
            AddHandler sl.ValueChanged, AddressOf Slider_Change
        End With

        AddStkTB(hStk, Text3, 0, "--$", "")
        vStk.Children.Add(hStk)

        Return vStk

    End Function

    ''' <summary>
    ''' Applies the slider value live to the panels of its group. Groups 1 and 4 each set two
    ''' elements, so paired panels stay equal.
    ''' </summary>
    Public Sub Slider_Change(sender As Object, e As RoutedPropertyChangedEventArgs(Of Double))
        Select Case CInt(Val(CType(sender, Slider).Tag))
            Case 1
                glSeasonW.stk_Chartbook.Background.Opacity = sender.value
                glSeasonW.bdr_matchup.Background.Opacity = sender.value
            Case 2
                glSeasonW.bdrScoreboard.Background.Opacity = sender.value
            Case 3
                glSeasonW.cnvField.Background.Opacity = sender.value
            Case 4
                glSeasonW.bdr_Lineup1.Background.Opacity = sender.value
                glSeasonW.bdr_Lineup2.Background.Opacity = sender.value
        End Select
    End Sub

    ''' <summary>
    ''' Previews a day picture. If it is the park's stored day default and the file exists, the
    ''' stored day opacities are reapplied too.
    ''' </summary>
    Private Sub Day_Changed(sender As Object, e As SelectionChangedEventArgs)
        ' A negative index means nothing is selected, so the handler does nothing.
        If sender.SelectedIndex < 0 Then Exit Sub
        ' The item Tag holds the bare file name, which is later joined to the parks folder path.
        mFile(1) = CType(sender.SelectedItem, ComboBoxItem).Tag
        ' Hides any entrance overlay so the background shows through.
        glSeasonW.imgGS.Visibility = Visibility.Collapsed
        LoadBackground(glUserPath & "pictures\parks\" & mFile(1), glSeasonW.dp_main)                                      'Load BackGround Image
        ' Park id: the park of the team for Team(1), replaced by the scheduled GamePark when that
        ' is above zero. For example, team park 4 and GamePark 0 gives 4, but GamePark 9 gives 9.
        Dim bID As Integer = glTeamsDB(glGA(glData.RTSGame).Team(1).id).Park
        If glScheduleDB(glGA(glData.RTSGame).id).GamePark > 0 Then bID = glScheduleDB(glGA(glData.RTSGame).id).GamePark
        With glParkDB(bID)
            If mFile(1) = .DefaultD Then
                If IO.File.Exists(glUserPath & "pictures\parks\" & .DefaultD) Then
                    glSeasonW.stk_Chartbook.Background.Opacity = .Opacity_Chartbook
                    glSeasonW.bdr_matchup.Background.Opacity = .Opacity_Chartbook
                    glSeasonW.bdrScoreboard.Background.Opacity = .Opacity_Scoreboard
                    glSeasonW.cnvField.Background.Opacity = .Opacity_Field
                    glSeasonW.bdr_Lineup1.Background.Opacity = .Opacity_Cards
                    glSeasonW.bdr_Lineup2.Background.Opacity = .Opacity_Cards
                End If
            End If
        End With

    End Sub

    ''' <summary>
    ''' Night counterpart of Day_Changed, using mFile(2), DefaultN and the N opacity fields.
    ''' </summary>
    Private Sub Night_Changed(sender As Object, e As SelectionChangedEventArgs)
        If sender.SelectedIndex < 0 Then Exit Sub
        mFile(2) = CType(sender.SelectedItem, ComboBoxItem).Tag
        glSeasonW.imgGS.Visibility = Visibility.Collapsed
        LoadBackground(glUserPath & "pictures\parks\" & mFile(2), glSeasonW.dp_main)                                      'Load BackGround Image
        Dim bID As Integer = glTeamsDB(glGA(glData.RTSGame).Team(1).id).Park
        If glScheduleDB(glGA(glData.RTSGame).id).GamePark > 0 Then bID = glScheduleDB(glGA(glData.RTSGame).id).GamePark
        With glParkDB(bID)
            If mFile(2) = .DefaultN Then
                If IO.File.Exists(glUserPath & "pictures\parks\" & .DefaultN) Then
                    glSeasonW.stk_Chartbook.Background.Opacity = .Opacity_ChartbookN
                    glSeasonW.bdr_matchup.Background.Opacity = .Opacity_ChartbookN
                    glSeasonW.bdrScoreboard.Background.Opacity = .Opacity_ScoreboardN
                    glSeasonW.cnvField.Background.Opacity = .Opacity_FieldN
                    glSeasonW.bdr_Lineup1.Background.Opacity = .Opacity_CardsN
                    glSeasonW.bdr_Lineup2.Background.Opacity = .Opacity_CardsN
                End If
            End If
        End With

    End Sub

    ''' <summary>
    ''' Shows the chosen entrance picture as an overlay on the season window instead of changing the
    ''' background.
    ''' </summary>
    Private Sub Ent_Changed(sender As Object, e As SelectionChangedEventArgs)
        If sender.SelectedIndex < 0 Then Exit Sub
        mFile(3) = CType(sender.SelectedItem, ComboBoxItem).Tag
        Dim nImage As BitmapImage = New BitmapImage(New Uri(glUserPath & "pictures\parks\entrances\" & mFile(3)))
        glSeasonW.imgGS.Source = nImage
        ' A z-index of 999 puts the overlay above the other panels of its parent.
        Panel.SetZIndex(glSeasonW.imgGS, 999)
        glSeasonW.imgGS.Visibility = Visibility.Visible
        glSeasonW.imgGS.Opacity = 1
    End Sub

    ''' <summary>
    ''' Fills a combo with the park's pictures. iWhich 1 lists day files, 2 night files and 3
    ''' entrance files. The stored default is selected and shown in bold; if there is no default,
    ''' the hidden placeholder is selected.
    ''' </summary>
    Public Sub FillParkCombo(ByVal Combo As ComboBox, ByVal iWhich As Integer)
        Dim bID As Integer = glTeamsDB(glGA(glData.RTSGame).Team(1).id).Park
        If glScheduleDB(glGA(glData.RTSGame).id).GamePark > 0 Then bID = glScheduleDB(glGA(glData.RTSGame).id).GamePark
        ' Resets all three mFile slots on each call, whatever iWhich is.
        mFile(1) = glParkDB(bID).DefaultD
        mFile(2) = glParkDB(bID).DefaultN
        mFile(3) = glParkDB(bID).DefaultE
        ' File prefix from the park's two name parts, with periods removed. For example, "Elm St."
        ' and "Field" give "Elm St Field".
        Dim s As String = Trim(glParkDB(bID).PName(0) & " " & glParkDB(bID).PName(1))
        s = Replace(s, ".", "")
        Dim sPath As String = glUserPath & "pictures\Parks"
        Dim sFiles As String = s & "*.jpg"
        ' Entrance files are looked up in their own folder and must continue the prefix with "E",
        ' as in "Elm St FieldE1.jpg".
        If iWhich = 3 Then
            sPath = glUserPath & "pictures\parks\entrances"
            s = s & "E"
        End If
        Combo.FontSize = GetFontSize(11, False)

        ' Index 0 is a collapsed placeholder. It stays selected when no file matches the stored
        ' default, for example after Clear.
        Dim item As New ComboBoxItem()
        item.Content = "Select Park Image"
        item.Tag = "0"
        item.Visibility = Visibility.Collapsed
        item.FontSize = GetFontSize(11, False)
        Combo.Items.Add(item)
        Dim defIndex As Integer = 0
        Dim dirInfo As IO.DirectoryInfo = New IO.DirectoryInfo(sPath)
        Dim listOfParks As Collection(Of String) = New Collection(Of String)()
        If dirInfo.Exists Then
            Dim iCount As Integer = dirInfo.GetFiles(sFiles).Length
            If iCount > 0 Then
                ' The loop pattern uses s, which already has the "E" for entrances.
                For Each File In dirInfo.GetFiles(s & "*.jpg")
                    ' The character right after the prefix sorts day from night. For "Elm St
                    ' FieldN2.jpg" it is "N", so the file is night; for "Elm St Field.jpg" it is
                    ' ".", so the file is day.
                    Dim c As String = Mid(File.Name, Len(s) + 1, 1)
                    Dim bAdd As Boolean = False
                    Dim bDefault As Boolean = False
                    If iWhich = 2 Then
                        If c = "N" Then
                            bAdd = True
                            listOfParks.Add(File.Name)
                            If mFile(2) = File.Name Then bDefault = True
                        End If
                    ElseIf iWhich = 1 Then
                        If c <> "N" Then
                            bAdd = True
                            listOfParks.Add(File.Name)
                            If mFile(1) = File.Name Then bDefault = True
                        End If
                    Else
                        ' Entrances take every matching file without looking at that character.
                        bAdd = True
                        If mFile(3) = File.Name Then bDefault = True
                        listOfParks.Add(File.Name)
                    End If
                    If bAdd Then
                        Dim item1 As New ComboBoxItem()
                        item1.Content = File.Name
                        item1.Tag = File.Name
                        item1.FontSize = GetFontSize(11, False)
                        Combo.Items.Add(item1)
                        ' With several matches, the last one wins, though the stored default is a
                        ' single file name.
                        If bDefault Then
                            defIndex = Combo.Items.Count - 1
                            item1.FontWeight = FontWeights.Bold
                        End If
                    End If
                Next

            End If
        End If
        Combo.SelectedIndex = defIndex


    End Sub

    ''' <summary>
    ''' Builds a bordered glass button at a grid cell. bRed (Clear) gives a dark red border and
    ''' white text, bBlack (Close) gives black, and any other button uses the theme's background
    ''' colour. Type selects the click handler.
    ''' </summary>
    Public Function AddParkButton(ByVal Text As String, ByVal Type As Integer, Optional ByVal iRow As Integer = 0, Optional ByVal iCol As Integer = 0, Optional ByVal bRed As Boolean = False, Optional ByVal bBlack As Boolean = False) As Border
        Dim b As New Border
        With b
            .Margin = New Thickness(3, 1, 3, 1)
            .Background = Brushes.Transparent
            ' Width is a twentieth of the season window width, for example 80 for a width of 1600.
            .Width = glSeasonW.ActualWidth / 20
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
            Grid.SetRow(b, iRow)
            Grid.SetColumn(b, iCol)
            Dim BTN As New Button
            If bRed Then
                BTN.Template = BTN.FindResource("GlassButton_Red")
            Else
                BTN.Template = BTN.FindResource("GlassButton_Black")
            End If
            BTN.Background = Brushes.Transparent
            If bRed Then
                BTN.Foreground = New SolidColorBrush(Colors.White)
            ElseIf bBlack Then
                BTN.Foreground = New SolidColorBrush(Colors.Black)
            Else
                BTN.Foreground = New SolidColorBrush(glColours.Background)
            End If
            BTN.FontSize = GetFontSize(11, False)
            BTN.FontWeight = FontWeights.Bold
            BTN.VerticalAlignment = VerticalAlignment.Center
            BTN.Content = Text

            .Child = BTN
            ' Type is set on both the border and the button; ParkDefault reads it from the button,
            ' which is the click sender.
            .Tag = Type
            BTN.Tag = Type
            Select Case Type
                Case 1
                    ' Type 1 is Close. Visual Basic's relaxed delegate conversion lets the
                    ' parameterless CloseParkDialog handle Click.
                    AddHandler BTN.Click, AddressOf CloseParkDialog
                Case 2 To 7
                    AddHandler BTN.Click, AddressOf ParkDefault
            End Select
        End With
        Return b
    End Function

    ''' <summary>
    ''' Stores or clears a default for the current park, chosen by the button type, then rebuilds
    ''' the dialog so the combos show the new defaults.
    ''' </summary>
    Public Sub ParkDefault(ByVal sender As Object, ByVal e As RoutedEventArgs)
        Dim obType As Object = CType(sender, FrameworkElement).Tag
        Dim bID As Integer = glTeamsDB(glGA(glData.RTSGame).Team(1).id).Park
        If glScheduleDB(glGA(glData.RTSGame).id).GamePark > 0 Then bID = glScheduleDB(glGA(glData.RTSGame).id).GamePark
        Dim Park As c_BallParkDB = glParkDB(bID)

        ' Val turns the boxed integer Tag into a number for the cases below.
        Select Case Val(obType)
            Case 2
                Park.DefaultD = mFile(1)
                ' The card opacity is taken from bdr_Lineup2 only, matching what the Card slider
                ' starts from.
                Park.Opacity_Cards = glSeasonW.bdr_Lineup2.Background.Opacity
                Park.Opacity_Chartbook = glSeasonW.stk_Chartbook.Background.Opacity
                Park.Opacity_Field = glSeasonW.cnvField.Background.Opacity
                Park.Opacity_Scoreboard = glSeasonW.bdrScoreboard.Background.Opacity
                ' LastPark changes only when the stored time of day matches the game and a file
                ' was chosen. CloseParkDialog falls back to LastPark when no default applies.
                If Not glScheduleDB(glGA(glData.RTSGame).id).Night Then
                    If mFile(1) <> "" Then glData.LastPark = glUserPath & "pictures\parks\" & mFile(1)
                End If
            Case 4
                Park.DefaultN = mFile(2)
                Park.Opacity_CardsN = glSeasonW.bdr_Lineup2.Background.Opacity
                Park.Opacity_ChartbookN = glSeasonW.stk_Chartbook.Background.Opacity
                Park.Opacity_FieldN = glSeasonW.cnvField.Background.Opacity
                Park.Opacity_ScoreboardN = glSeasonW.bdrScoreboard.Background.Opacity
                If glScheduleDB(glGA(glData.RTSGame).id).Night Then
                    If mFile(2) <> "" Then glData.LastPark = glUserPath & "pictures\parks\" & mFile(2)
                End If
            Case 6
                Park.DefaultE = mFile(3)
            Case 3
                ' An empty default makes FillParkCombo select the placeholder and makes
                ' CloseParkDialog skip this default.
                Park.DefaultD = ""
            Case 5
                Park.DefaultN = ""
            Case 7
                Park.DefaultE = ""
        End Select
        ' The rebuild calls FillParkCombo, which reloads every mFile slot from the stored
        ' defaults.
        ShowBPEdit()
    End Sub

    ''' <summary>
    ''' Ends the edit session: chooses the background and opacities for the game's day or night
    ''' setting, brings the cards back, then passes the park table to LSxml.
    ''' </summary>
    Sub CloseParkDialog()
        msg.Close()

        Dim File As String = ""
        Dim bID As Integer = glTeamsDB(glGA(glData.RTSGame).Team(1).id).Park
        If glScheduleDB(glGA(glData.RTSGame).id).GamePark > 0 Then bID = glScheduleDB(glGA(glData.RTSGame).id).GamePark
        With glParkDB(bID)
            ' Only the default matching the game's Night flag is used; the other one is ignored
            ' here.
            If glScheduleDB(glGA(glData.RTSGame).id).Night Then
                ' Both checks must hold. VB's And evaluates both sides before combining them.
                If IO.File.Exists(glUserPath & "pictures\parks\" & .DefaultN) And .DefaultN <> "" Then
                    File = glUserPath & "pictures\parks\" & .DefaultN
                    glSeasonW.stk_Chartbook.Background.Opacity = .Opacity_ChartbookN
                    glSeasonW.bdr_matchup.Background.Opacity = .Opacity_ChartbookN
                    glSeasonW.bdrScoreboard.Background.Opacity = .Opacity_ScoreboardN
                    glSeasonW.cnvField.Background.Opacity = .Opacity_FieldN
                    glSeasonW.bdr_Lineup1.Background.Opacity = .Opacity_CardsN
                    glSeasonW.bdr_Lineup2.Background.Opacity = .Opacity_CardsN
                    ' Unlike the preview handlers, this also applies the card opacity to the pitch
                    ' and bat cards.
                    glSeasonW.bdr_PitchCard.Background.Opacity = .Opacity_CardsN
                    glSeasonW.bdr_BatCard.Background.Opacity = .Opacity_CardsN
                End If
            Else
                If IO.File.Exists(glUserPath & "pictures\parks\" & .DefaultD) And .DefaultD <> "" Then
                    File = glUserPath & "pictures\parks\" & .DefaultD
                    glSeasonW.stk_Chartbook.Background.Opacity = .Opacity_Chartbook
                    glSeasonW.bdr_matchup.Background.Opacity = .Opacity_Chartbook
                    glSeasonW.bdrScoreboard.Background.Opacity = .Opacity_Scoreboard
                    glSeasonW.cnvField.Background.Opacity = .Opacity_Field
                    glSeasonW.bdr_Lineup1.Background.Opacity = .Opacity_Cards
                    glSeasonW.bdr_Lineup2.Background.Opacity = .Opacity_Cards
                    glSeasonW.bdr_PitchCard.Background.Opacity = .Opacity_Cards
                    glSeasonW.bdr_BatCard.Background.Opacity = .Opacity_Cards
                End If
            End If

        End With
        ' File stays empty when the matching default is blank or missing on disk.
        If File <> "" Then
            LoadBackground(File, glSeasonW.dp_main)                                      'Load BackGround Image
        Else                                                                                'Not Parks/Night or No picture, so just use  
            ' Fallback: the user's global opacity options, plus the last stored background when
            ' that file exists.
            glSeasonW.stk_Chartbook.Background.Opacity = glUserOptions.CBOpacity
            glSeasonW.bdr_matchup.Background.Opacity = glUserOptions.CBOpacity
            glSeasonW.bdrScoreboard.Background.Opacity = glUserOptions.SBOpacity
            glSeasonW.cnvField.Background.Opacity = glUserOptions.FieldOpacity
            glSeasonW.bdr_Lineup1.Background.Opacity = glUserOptions.CardOpacity
            glSeasonW.bdr_Lineup2.Background.Opacity = glUserOptions.CardOpacity
            glSeasonW.bdr_PitchCard.Background.Opacity = glUserOptions.CardOpacity
            glSeasonW.bdr_BatCard.Background.Opacity = glUserOptions.CardOpacity
            If IO.File.Exists(glData.LastPark) Then LoadBackground(glData.LastPark, glSeasonW.dp_main)
        End If
        ' In a single-line If, both statements after Then belong to it, so both lineups become
        ' opaque unless TransparentLineups is on. The next line does the same for the cards with
        ' TransparentCards.
        If Not glUserOptions.TransparentLineups Then glSeasonW.bdr_Lineup1.Background.Opacity = 1 : glSeasonW.bdr_Lineup2.Background.Opacity = 1
        If Not glUserOptions.TransparentCards Then glSeasonW.bdr_BatCard.Background.Opacity = 1 : glSeasonW.bdr_PitchCard.Background.Opacity = 1
        ' Removes any entrance overlay left by Ent_Changed.
        glSeasonW.imgGS.Visibility = Visibility.Collapsed
        glSeasonW.bdr_PitchCard.Visibility = Visibility.Visible
        glSeasonW.bdr_BatCard.Visibility = Visibility.Visible
        ' Runs after any Store or Clear, so LSxml receives the park table with those changes.
        LSxml(glParkDB, glUserPath & "Data\BallParks.XML", False)
    End Sub
End Module
