' Builds the screen for adding seasons to an existing encyclopedia: it gathers eligible seasons,
' draws two information panels and a grid of clickable season tiles, and passes the chosen seasons
' to CreateEncyclopedia. DisplayUpdateEncyclopedia must run first, because it creates wpHeader and
' wpSeasons and fills the parallel lists mSeasonsEnc and mSeasonsEncSel that the other methods
' read. Clicking a tile flips that season's flag in mSeasonsEncSel and redraws every tile.
' Update_Enc_Clicked clears both panels and hands both lists on. Create_UpdateUpdate reuses
' wpHeader as a numbered message list: a row 0 call builds a fresh grid, and later rows add text
' into that same grid.
Imports System.Collections.ObjectModel
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports System.Windows.Media
Imports System.Windows.Media.Imaging

Module Display_Enc_Update

#Region "Declaration"

    ''' <summary>
    ''' Reset to 0 when an update run finishes in Update_Enc_Clicked.
    ''' </summary>
    Private mRow As Integer
    ''' <summary>
    ''' Names of seasons offered for adding. Index z here pairs with index z in mSeasonsEncSel, so
    ''' the two lists must always be cleared and added to together.
    ''' </summary>
    Private mSeasonsEnc As Collection(Of String) = New Collection(Of String)
    ''' <summary>
    ''' Selection flag for each entry in mSeasonsEnc. Each flag starts False and is flipped by
    ''' OnEncUpdateSeason_Click.
    ''' </summary>
    Private mSeasonsEncSel As Collection(Of Boolean) = New Collection(Of Boolean)

    ''' <summary>
    ''' wpSeasons holds the season tiles. wpHeader holds the two information panels and later the
    ''' progress messages. Both are created only in DisplayUpdateEncyclopedia.
    ''' </summary>
    Private wpSeasons As WrapPanel
    Private wpHeader As WrapPanel

#End Region

    Public Sub DisplayUpdateEncyclopedia()

        ' Runs before the scan so that the duplicate check below compares against
        ' glEncyclopedia.Seasons as loaded here.
        LoadEncyclopedia()

        ' Both lists are cleared together so that their indexes stay aligned for the rebuild
        ' below.
        mSeasonsEnc.Clear()
        mSeasonsEncSel.Clear()

        'get the list of seasons for Encyclopedia
        For z = 0 To glSeasons.Count - 1
            ' Only seasons whose matching glSeasonStatus entry is True are considered.
            If glSeasonStatus(z) Then
                Dim iString As String = Left(glSeasons(z), 4)

                Dim fOK As Boolean = False
                ' Spaces are removed before the digit test, so a prefix such as "2019" passes,
                ' while "Old " fails.
                If iString.Replace(" ", "").All(AddressOf Char.IsDigit) Then
                    fOK = True
                End If

                ' Runs after the digit test and can override it. A name like "99" gives a
                ' two-character prefix and is rejected even though it is all digits.
                If Len(iString) <> 4 Then
                    fOK = False
                End If

                'Exclude if the same season is in the Encyclopedia already
                If fOK Then
                    Dim fExist As Boolean = False

                    ' Compares the full season name, not just the four-digit prefix, so only an
                    ' exact name match excludes a season.
                    For x = 0 To glEncyclopedia.Seasons.Count - 1
                        If glSeasons(z) = glEncyclopedia.Seasons(x).Name Then
                            fExist = True
                            Exit For
                        End If
                    Next
                    If fExist = False Then
                        ' Each new candidate starts unselected.
                        mSeasonsEnc.Add(glSeasons(z))
                        mSeasonsEncSel.Add(False)
                    End If
                End If
            End If
        Next

        wpHeader = New WrapPanel
        wpSeasons = New WrapPanel

        ' The panel is sized to the window's current rendered size, with the header row stacked
        ' above the tile area.
        With glSeasonW.stk_Encyclopedia_Create
            .HorizontalAlignment = HorizontalAlignment.Stretch
            .VerticalAlignment = VerticalAlignment.Stretch
            .Width = glSeasonW.ActualWidth
            .Height = glSeasonW.ActualHeight
            .Children.Clear()
            .Children.Add(wpHeader)
            .Children.Add(wpSeasons)
            wpHeader.HorizontalAlignment = HorizontalAlignment.Center
        End With

        ' This call must come after the two WrapPanels above are created and attached, because
        ' both methods add children to them.
        ShowEncUpdateOptions()
        ShowEncUpdateSeasonSelection()

        glSeasonW.dp_EncMenu.Visibility = Visibility.Collapsed

        HideShowEnc(3)

    End Sub

    Public Sub ShowEncUpdateOptions()

        ' Draws two yellow panels, each a quarter of the window wide, with four rows whose height
        ' is the window height divided by 35.
        Dim myGrid As New Grid
        myGrid.Background = New SolidColorBrush(Color.FromRgb(250, 242, 131))
        SetGrid(myGrid, 4, 2, glSeasonW.ActualHeight / 35, "16")
        myGrid.Width = glSeasonW.ActualWidth / 4
        myGrid.Margin = New Thickness(GetThickness(8))

        AddGridTBNew(myGrid, glData.Encname, Brushes.Black, 0, 1, "LB", 14, 1, 1, "", "")
        AddGridTBNew(myGrid, " [Update Encyclopedia]", Brushes.Black, 1, 1, "L", 12, 1, 1, 22, "")
        AddGridTBNew(myGrid, " [Cancel Update]", Brushes.Black, 2, 1, "L", 12, 1, 1, 4, "")

        AddGridTBNew(myGrid, "1:   ", Brushes.Black, 1, 0, "R", 12, 1, 1, "", "")
        AddGridTBNew(myGrid, "2:   ", Brushes.Black, 2, 0, "R", 12, 1, 1, "", "")

        Dim myBorder As Border = New Border
        ' Adds a light-blue bottom line across both columns of each of the four rows to act as a
        ' row separator.
        For z = 0 To 3
            myBorder = New Border
            myBorder.BorderBrush = Brushes.LightBlue
            myBorder.BorderThickness = New Thickness(0, 0, 0, GetThickness(1))
            Grid.SetRow(myBorder, z)
            Grid.SetColumnSpan(myBorder, 2)
            myBorder.HorizontalAlignment = HorizontalAlignment.Stretch
            myGrid.Children.Add(myBorder)
        Next

        ' Two pale violet-red lines mark the right edge of column 0. The second line is pulled
        ' left by its margin, so together they form a double rule. A row span of 99 is clamped by
        ' the Grid to its actual rows, so the line runs the full height.
        myBorder = New Border
        myBorder.BorderBrush = Brushes.PaleVioletRed
        myBorder.BorderThickness = New Thickness(0, 0, GetThickness(1), 0)
        Grid.SetRow(myBorder, 0)
        Grid.SetRowSpan(myBorder, 99)
        myBorder.HorizontalAlignment = HorizontalAlignment.Stretch
        myGrid.Children.Add(myBorder)

        myBorder = New Border
        myBorder.BorderBrush = Brushes.PaleVioletRed
        myBorder.BorderThickness = New Thickness(0, 0, GetThickness(1), 0)
        Grid.SetRow(myBorder, 0)
        myBorder.Margin = New Thickness(0, 0, GetThickness(4), 0)
        Grid.SetRowSpan(myBorder, 99)
        myBorder.HorizontalAlignment = HorizontalAlignment.Stretch
        myGrid.Children.Add(myBorder)

        wpHeader.Children.Add(myGrid)

        'To Do List on the right hand side
        myGrid = New Grid
        myGrid.Background = New SolidColorBrush(Color.FromRgb(250, 242, 131))

        SetGrid(myGrid, 4, 2, glSeasonW.ActualHeight / 35, "16")
        myGrid.Width = glSeasonW.ActualWidth / 4
        myGrid.Margin = New Thickness(GetThickness(8))

        AddGridTBNew(myGrid, UCase(" To Do List"), Brushes.Black, 0, 1, "LB", 14, 1, 1, "", "")
        AddGridTBNew(myGrid, " Click Season to Select/Deselect", Brushes.Black, 1, 1, "L", 12, 1, 1, "", "")
        AddGridTBNew(myGrid, "1:   ", Brushes.Black, 1, 0, "R", 12, 1, 1, "", "")
        AddGridTBNew(myGrid, " Playoff seasons will automatically update", Brushes.Black, 2, 1, "L", 12, 1, 1, "", "")
        AddGridTBNew(myGrid, "2:   ", Brushes.Black, 2, 0, "R", 12, 1, 1, "", "")

        myBorder = New Border
        For z = 0 To 3
            myBorder = New Border
            myBorder.BorderBrush = Brushes.LightBlue
            myBorder.BorderThickness = New Thickness(0, 0, 0, GetThickness(1))
            Grid.SetRow(myBorder, z)
            Grid.SetColumnSpan(myBorder, 2)
            myBorder.HorizontalAlignment = HorizontalAlignment.Stretch
            myGrid.Children.Add(myBorder)
        Next

        myBorder = New Border
        myBorder.BorderBrush = Brushes.PaleVioletRed
        myBorder.BorderThickness = New Thickness(0, 0, GetThickness(1), 0)
        Grid.SetRow(myBorder, 0)
        Grid.SetRowSpan(myBorder, 99)
        myBorder.HorizontalAlignment = HorizontalAlignment.Stretch
        myGrid.Children.Add(myBorder)

        myBorder = New Border
        myBorder.BorderBrush = Brushes.PaleVioletRed
        myBorder.BorderThickness = New Thickness(0, 0, GetThickness(1), 0)
        Grid.SetRow(myBorder, 0)
        myBorder.Margin = New Thickness(0, 0, GetThickness(4), 0)
        Grid.SetRowSpan(myBorder, 99)
        myBorder.HorizontalAlignment = HorizontalAlignment.Stretch
        myGrid.Children.Add(myBorder)

        wpHeader.Children.Add(myGrid)

    End Sub

    Public Sub ShowEncUpdateSeasonSelection()

        ' Tile width is 6.4% of the window width, and the height keeps a 209:288 shape. For
        ' example, a window width of 1500 gives W = 96 and H = CInt(96 / 209 * 288) = 132.
        Dim W As Integer = CInt(glSeasonW.ActualWidth * 0.064)
        Dim H As Integer = CInt((W / 209) * 288)

        With wpSeasons
            .Children.Clear()
            ' Tiles are drawn only when glData.EncReg is True; otherwise the panel is left empty
            ' after the clear.
            If glData.EncReg Then
                .HorizontalAlignment = HorizontalAlignment.Center
                'Add the rest of the seasons
                For z = 0 To mSeasonsEnc.Count - 1
                    Dim myImage As New Image
                    ' Uses the season's own title image when that file exists. Otherwise it shows
                    ' a blank title picture with the season name drawn on top.
                    If IO.File.Exists(glUserPath & "seasons\" & mSeasonsEnc(z) & "\" & mSeasonsEnc(z) & "_Title.jpg") Then

                        Dim myBorder As New Border
                        .Children.Add(myBorder)
                        myBorder.Width = W
                        myBorder.Height = H
                        myBorder.Margin = New Thickness(GetThickness(3))

                        Dim bi3 As New BitmapImage
                        bi3.BeginInit()
                        ' With OnLoad, the whole image is read into memory at EndInit, so the file
                        ' is not held open by the tile.
                        bi3.CacheOption = BitmapCacheOption.OnLoad
                        bi3.UriSource = New Uri(glUserPath & "seasons\" & mSeasonsEnc(z) & "\" & mSeasonsEnc(z) & "_Title.jpg")
                        bi3.EndInit()
                        myImage.Source = bi3

                        myImage.Margin = New Thickness(GetThickness(3))

                        myBorder.Child = myImage
                        ' A selected tile gets a green background, which shows as a frame around
                        ' the image's margin. An unselected tile's image is faded to 75% opacity.
                        If mSeasonsEncSel(z) Then
                            myBorder.Background = Brushes.Green
                        Else
                            myImage.Opacity = 0.75
                        End If

                        ' Both the image and the border carry the name because the click handler
                        ' reads Tag from e.Source, which can be either element depending on where
                        ' the click lands.
                        myImage.Tag = mSeasonsEnc(z)
                        myBorder.Tag = mSeasonsEnc(z)
                        myImage.Height = H
                        myImage.Width = W

                        ' The handler is attached to the border, and clicks on the child image
                        ' bubble up to it.
                        AddHandler myBorder.MouseDown, AddressOf OnEncUpdateSeason_Click
                    Else
                        Dim myBorder As New Border
                        myBorder.Width = W
                        myBorder.Height = H
                        myBorder.Margin = New Thickness(GetThickness(3))
                        .Children.Add(myBorder)

                        Dim G As New Grid
                        myBorder.Child = G
                        G.Width = W
                        G.Height = H
                        G.HorizontalAlignment = HorizontalAlignment.Stretch
                        G.VerticalAlignment = VerticalAlignment.Stretch
                        G.RowDefinitions.Add(New RowDefinition)
                        G.ColumnDefinitions.Add(New ColumnDefinition)

                        Dim bi3 As New BitmapImage
                        bi3.BeginInit()
                        bi3.CacheOption = BitmapCacheOption.OnLoad
                        bi3.UriSource = New Uri(glPath & "pictures\Title_Blank.jpg")
                        bi3.EndInit()
                        myImage.Source = bi3

                        G.Margin = New Thickness(GetThickness(3))
                        myImage.Height = H
                        myImage.Width = W

                        myImage.Tag = mSeasonsEnc(z)
                        myBorder.Tag = mSeasonsEnc(z)

                        AddHandler myBorder.MouseDown, AddressOf OnEncUpdateSeason_Click

                        G.Children.Add(myImage)
                        If mSeasonsEncSel(z) Then
                            myBorder.Background = Brushes.Green
                        Else
                            myImage.Opacity = 0.75
                        End If

                        ' Writes the season name over the blank picture so that tiles without a
                        ' title image can still be told apart.
                        AddGridTB(G, mSeasonsEnc(z), Brushes.Black, 0, 0, "CBF.", 12, 1, 1, mSeasonsEnc(z), "")
                    End If
                Next
            End If
        End With

    End Sub

    Public Sub OnEncUpdateSeason_Click(sender As Object, e As Input.MouseButtonEventArgs)
        ' The event is marked handled before the lock check, so even an ignored click does not
        ' reach parent elements.
        e.Handled = True

        ' glData.Lock blocks a second click while a toggle and redraw are in progress. The lock is
        ' released only after the tiles are rebuilt.
        If glData.Lock Then Exit Sub

        ' Depends on the clicked element holding the season name in Tag. Both the image and the
        ' border are tagged when the tiles are built.
        Dim Name As String = CStr(CType(e.Source, FrameworkElement).Tag)

        glData.Lock = True

        ' Only the first matching name is toggled, so if a name appeared twice, only the first
        ' entry's flag would change.
        For z = 0 To mSeasonsEnc.Count - 1
            If Name = mSeasonsEnc(z) Then
                mSeasonsEncSel(z) = Not mSeasonsEncSel(z)
                Exit For
            End If
        Next

        ' Rebuilds every tile from the lists so that the green or faded state matches the new
        ' flags.
        ShowEncUpdateSeasonSelection()

        glData.Lock = False

    End Sub

    Public Sub Update_Enc_Clicked(sender As Object, e As RoutedEventArgs)
        e.Handled = True

        Dim fOK As Boolean = True

        If fOK Then
            ' Both panels are emptied before the long-running call, so a row 0 message from
            ' Create_UpdateUpdate starts from an empty header. The wait cursor stays on for the
            ' whole run.
            wpSeasons.Children.Clear()
            wpHeader.Children.Clear()
            Mouse.OverrideCursor = Cursors.Wait

            ' Passes every candidate together with its flag, leaving CreateEncyclopedia to pick
            ' out the selected entries.
            CreateEncyclopedia(glData.Encname, mSeasonsEnc, mSeasonsEncSel, True)

            mRow = 0
            Mouse.OverrideCursor = Nothing
        End If

    End Sub

    Public Sub Create_UpdateUpdate(bMessage As String, iRow As Integer)

        'Display a message to the User

        Dim myGrid As New Grid

        ' A row 0 call starts a new message panel with 13 rows: the message in row 0 and number
        ' labels 1 to 12 in rows 1 to 12.
        If iRow = 0 Then
            wpHeader.Children.Clear()
            myGrid.Background = New SolidColorBrush(Color.FromRgb(250, 242, 131))
            SetGrid(myGrid, 13, 2, glSeasonW.ActualHeight / 35, "16")
            myGrid.Width = glSeasonW.ActualWidth / 4
            myGrid.Margin = New Thickness(GetThickness(8))
            AddGridTBNew(myGrid, " " & bMessage, Brushes.Black, 0, 1, "LB", 14, 1, 1, "", "")

            wpHeader.Children.Add(myGrid)
            'add borders etc
            Dim myBorder As Border = New Border
            ' Label z + 1 goes in row z + 1, while the separator lines cover rows 0 to 11.
            For z = 0 To 11
                AddGridTBNew(myGrid, Format(z + 1, "") & ":   ", Brushes.Black, z + 1, 0, "R", 12, 1, 1, "", "")
                myBorder = New Border
                myBorder.BorderBrush = Brushes.LightBlue
                myBorder.BorderThickness = New Thickness(0, 0, 0, GetThickness(1))
                Grid.SetRow(myBorder, z)
                Grid.SetColumnSpan(myBorder, 2)
                myBorder.HorizontalAlignment = HorizontalAlignment.Stretch
                myGrid.Children.Add(myBorder)
            Next

            myBorder = New Border
            myBorder.BorderBrush = Brushes.PaleVioletRed
            myBorder.BorderThickness = New Thickness(0, 0, GetThickness(1), 0)
            Grid.SetRow(myBorder, 0)
            Grid.SetRowSpan(myBorder, 99)
            myBorder.HorizontalAlignment = HorizontalAlignment.Stretch
            myGrid.Children.Add(myBorder)

            myBorder = New Border
            myBorder.BorderBrush = Brushes.PaleVioletRed
            myBorder.BorderThickness = New Thickness(0, 0, GetThickness(1), 0)
            Grid.SetRow(myBorder, 0)
            myBorder.Margin = New Thickness(0, 0, GetThickness(4), 0)
            Grid.SetRowSpan(myBorder, 99)
            myBorder.HorizontalAlignment = HorizontalAlignment.Stretch
            myGrid.Children.Add(myBorder)
        Else
            ' Any row other than 0 assumes the first child of wpHeader is the grid built by an
            ' earlier row 0 call, so a row 0 call must come first.
            myGrid = CType(wpHeader.Children(0), Grid)
            AddGridTBNew(myGrid, " " & bMessage, Brushes.Black, iRow, 1, "L", 14, 1, 1, "", "")
        End If
        Refresh(myGrid)

    End Sub

    Public Sub EncCreate(sender As Object, e As Input.MouseButtonEventArgs)
        ' Switches to the create screen, passing False.
        DisplayCreateEncyclopedia(False)
    End Sub

    Public Sub EncCreateCancel(sender As Object, e As Input.MouseButtonEventArgs)
        e.Handled = True
        HideShowEnc(0)

    End Sub

End Module
