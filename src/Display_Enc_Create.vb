' Builds the WPF screen for creating an encyclopedia from past seasons and runs the creation step.
' DisplayCreateEncyclopedia filters the global season list into two index-aligned module
' collections, one of season names and one of selection flags. It then lays out a header wrap
' panel, filled by ShowEncCreateOptions, and a seasons wrap panel of clickable title tiles, filled
' by ShowEncSeasonSelection. Clicks toggle flags and redraw the tiles, and typing updates the
' module-level name. Create_Enc_Clicked either redraws in error mode, keeping the list, flags and
' name, or hands the collections to CreateEncyclopedia, whose progress Create_Update writes into
' the header panel.
Imports System.Collections.ObjectModel
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports System.Windows.Media
Imports System.Windows.Media.Imaging

Module Display_Enc_Create
    ''' <summary>
    ''' mSeasonsEnc and mSeasonsEncSel are parallel: flag i is the selection state of season i. Both
    ''' are cleared and appended together only in DisplayCreateEncyclopedia, so their counts stay
    ''' equal.
    ''' </summary>
    Private mSeasonsEnc As New Collection(Of String)
    Private mSeasonsEncSel As New Collection(Of Boolean)
    Private mRow As Integer
    ''' <summary>
    ''' Both panels are recreated on every DisplayCreateEncyclopedia call, and the other methods
    ''' write into whichever panels the last call created.
    ''' </summary>
    Private wpSeasons As WrapPanel
    Private wpHeader As WrapPanel
    ''' <summary>
    ''' Holds the placeholder until the user edits the name box, and is kept across an error redraw.
    ''' </summary>
    Private mEncName As String

    ''' <summary>
    ''' With bError False the season list and flags are rebuilt from scratch and the name is reset.
    ''' With True the previous list, flags and name are reused, so the user can correct only the
    ''' name.
    ''' </summary>
    Sub DisplayCreateEncyclopedia(ByVal bError As Boolean)
        Dim i As Integer
        Dim bOfficial As Boolean
        Dim bPlayoff As Boolean
        Dim sSeasonDescr As String
        Dim nPath As String


        CreateDir(glUserPath & "Encyclopedia")
        If Not bError Then
            mSeasonsEnc.Clear()
            mSeasonsEncSel.Clear()
            For i = 0 To glSeasons.Count - 1
                ' Only the first four characters decide whether a season is official. "2019
                ' Season" gives "2019", which is all digits and length 4, so it is official.
                ' "Fantasy 1" gives "Fant", which fails the digit test.
                sSeasonDescr = Left(glSeasons(i), 4)
                ' delete any fantasy/Allstar/extra stuff
                bOfficial = False
                bPlayoff = False

                ' Spaces are removed before the digit test, but the length test below uses the
                ' unstripped text, so a name such as "99" passes the digit test and then fails on
                ' length.
                If sSeasonDescr.Replace(" ", "").All(AddressOf Char.IsDigit) Then bOfficial = True
                If Len(sSeasonDescr) <> 4 Then bOfficial = False

                nPath = glUserPath & "seasons\" & Trim(glSeasons(i)) & "\"

                ' The Playoff test below reads glMiscDB right after LSBinary is given this
                ' season's Misc.re4 path.
                LSBinary(glMiscDB, nPath & "Misc.re4", True)
                If glMiscDB.Playoff Then
                    If Right(glSeasons(i), 8) <> "Playoffs" Then
                        If bOfficial Then
                        End If
                    End If

                End If

                ' A season is offered only when it is official and either glSeasonStatus(i) or
                ' bPlayoff is true. Each added name gets an unselected flag at the same index.
                If (bPlayoff Or glSeasonStatus(i)) And bOfficial Then
                    mSeasonsEnc.Add(glSeasons(i))
                    mSeasonsEncSel.Add(False)
                End If
            Next
        End If

        If Not bError Then
            mEncName = ""
        End If

        ' Fresh panels replace any earlier content, with the header stacked above the season tiles
        ' in a stack panel sized to the window.
        wpHeader = New WrapPanel
        wpSeasons = New WrapPanel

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

        ShowEncCreateOptions(bError)
        ShowEncSeasonSelection()

        glSeasonW.dp_EncMenu.Visibility = Windows.Visibility.Hidden
        HideShowEnc(3)
    End Sub
    ''' <summary>
    ''' Adds two yellow cards to wpHeader: the name-entry card with numbered options and a to-do
    ''' card. Each card is a quarter of the window wide, with rows one thirty-fifth of the window
    ''' height.
    ''' </summary>
    Sub ShowEncCreateOptions(ByVal bError As Boolean)
        Dim grd As Grid
        Dim tb As TextBox
        Dim bd As Border
        grd = New Grid
        grd.Background = New SolidColorBrush(Color.FromRgb(250, 242, 131))
        SetGrid(grd, 4, 2, glSeasonW.ActualHeight / 35, "16")
        grd.Width = glSeasonW.ActualWidth / 4
        grd.Margin = New Thickness(GetThickness(8))
        AddGridTBNew(grd, UCase(" Name Encyclopedia"), Brushes.Black, 0, 1, "LB", 14)


        'Add textbox
        tb = New TextBox
        tb.Background = New SolidColorBrush(Color.FromRgb(250, 242, 131))
        tb.Foreground = Brushes.Black
        tb.VerticalAlignment = VerticalAlignment.Bottom
        tb.Margin = New Thickness(GetThickness(2))
        tb.MinWidth = glSeasonW.ActualWidth / 5
        tb.FontWeight = FontWeights.Normal
        tb.FontSize = GetFontSize(13)
        tb.SelectionBrush = New SolidColorBrush(glColours.Background)
        tb.SelectionOpacity = 0.1
        tb.SelectAll()
        tb.HorizontalContentAlignment = HorizontalAlignment.Left
        tb.HorizontalAlignment = HorizontalAlignment.Left

        ' In error mode the rejected name is shown again in bold dark red.
        If bError Then
            tb.Text = mEncName
            tb.FontWeight = FontWeights.Bold
            tb.Foreground = Brushes.DarkRed
        Else
            tb.Text = "Enter Encyclopedia Name"
            ' The placeholder is copied into mEncName so the name matches the box even if the user
            ' never types, and that text is what reaches fEncNameOK.
            mEncName = "Enter Encyclopedia Name"
        End If

        ' The handler is attached after Text is set, so the initial assignment does not fire
        ' EncName_Change. The red error styling therefore stays until the first edit.
        AddHandler tb.TextChanged, AddressOf EncName_Change

        Grid.SetRow(tb, 1)
        Grid.SetColumn(tb, 1)
        grd.Children.Add(tb)


        AddGridTBNew(grd, "1:   ", Brushes.Black, 1, 0, "R")
        AddGridTBNew(grd, " [Create Encyclopedia]", Brushes.Black, 2, 1, "L",, 1, 1, 3)
        AddGridTBNew(grd, " [Cancel Creation]", Brushes.Black, 3, 1, "L",, 1, 1, 4)
        AddGridTBNew(grd, "2:   ", Brushes.Black, 2, 0, "R")
        AddGridTBNew(grd, "3:   ", Brushes.Black, 3, 0, "R")
        bd = New Border
        ' Draws a LightBlue bottom rule under each of the four rows, across both columns.
        For i = 0 To 3
            bd = New Border
            bd.BorderBrush = Brushes.LightBlue
            bd.BorderThickness = New Thickness(0, 0, 0, GetThickness(1))
            Grid.SetRow(bd, i)
            Grid.SetColumnSpan(bd, 2)
            bd.HorizontalAlignment = HorizontalAlignment.Stretch
            grd.Children.Add(bd)
        Next

        ' Two PaleVioletRed right-edge rules sit in column 0, and a row span of 99 stretches them
        ' over all rows of the grid. The second rule's right margin shifts it left, forming a
        ' double line between the number column and the text column.
        bd = New Border
        bd.BorderBrush = Brushes.PaleVioletRed
        bd.BorderThickness = New Thickness(0, 0, GetThickness(1), 0)
        Grid.SetRow(bd, 0)
        Grid.SetRowSpan(bd, 99)
        bd.HorizontalAlignment = HorizontalAlignment.Stretch
        grd.Children.Add(bd)

        bd = New Border
        bd.BorderBrush = Brushes.PaleVioletRed
        bd.BorderThickness = New Thickness(0, 0, GetThickness(1), 0)
        Grid.SetRow(bd, 0)
        bd.Margin = New Thickness(0, 0, GetThickness(4), 0)
        Grid.SetRowSpan(bd, 99)
        bd.HorizontalAlignment = HorizontalAlignment.Stretch
        grd.Children.Add(bd)
        wpHeader.Children.Add(grd)


        ' The to-do card uses the same layout, with only the row 1 hint filled in.
        grd = New Grid
        grd.Background = New SolidColorBrush(Color.FromRgb(250, 242, 131))
        SetGrid(grd, 4, 2, glSeasonW.ActualHeight / 35, "16")
        grd.Width = glSeasonW.ActualWidth / 4
        grd.Margin = New Thickness(GetThickness(8))
        AddGridTBNew(grd, UCase(" To Do List"), Brushes.Black, 0, 1, "LB", 14)
        AddGridTBNew(grd, " Click Season to Select/Deselect", Brushes.Black, 1, 1, "L", 12)
        AddGridTBNew(grd, "1:   ", Brushes.Black, 1, 0, "R")

        bd = New Border
        For i = 0 To 3
            bd = New Border
            bd.BorderBrush = Brushes.LightBlue
            bd.BorderThickness = New Thickness(0, 0, 0, GetThickness(1))
            Grid.SetRow(bd, i)
            Grid.SetColumnSpan(bd, 2)
            bd.HorizontalAlignment = HorizontalAlignment.Stretch
            grd.Children.Add(bd)
        Next

        bd = New Border
        bd.BorderBrush = Brushes.PaleVioletRed
        bd.BorderThickness = New Thickness(0, 0, GetThickness(1), 0)
        Grid.SetRow(bd, 0)
        Grid.SetRowSpan(bd, 99)
        bd.HorizontalAlignment = HorizontalAlignment.Stretch
        grd.Children.Add(bd)

        bd = New Border
        bd.BorderBrush = Brushes.PaleVioletRed
        bd.BorderThickness = New Thickness(0, 0, GetThickness(1), 0)
        Grid.SetRow(bd, 0)
        bd.Margin = New Thickness(0, 0, GetThickness(4), 0)
        Grid.SetRowSpan(bd, 99)
        bd.HorizontalAlignment = HorizontalAlignment.Stretch
        grd.Children.Add(bd)

        wpHeader.Children.Add(grd)

    End Sub

    ''' <summary>
    ''' Rebuilds every tile from mSeasonsEnc and mSeasonsEncSel on each call; nothing is updated in
    ''' place.
    ''' </summary>
    Sub ShowEncSeasonSelection()
        Dim iWidth As Integer
        Dim iHeight As Integer
        Dim i As Integer
        Dim fspic As String
        Dim img As Image
        Dim bmi As BitmapImage
        Dim bd As Border
        Dim bd1 As Border
        Dim grd As Grid


        ' Tiles keep a 209:288 portrait ratio. At ActualWidth 1000, iWidth is 64, and 64 / 209 *
        ' 288 = 88.19, which becomes 88 when assigned to the Integer.
        iWidth = glSeasonW.ActualWidth * 0.064
        iHeight = iWidth / 209 * 288

        With wpSeasons
            .Children.Clear()
            .HorizontalAlignment = HorizontalAlignment.Center


            For i = 0 To mSeasonsEnc.Count - 1
                img = New Image
                fspic = glUserPath & "seasons\" & mSeasonsEnc(i) & "\" & mSeasonsEnc(i) & "_Title.jpg"
                ' Uses the season's own title picture when it exists. Otherwise it shows the blank
                ' title picture with the season name drawn over it.
                If IO.File.Exists(fspic) Then


                    bd = New Border
                    .Children.Add(bd)
                    bd.Width = iWidth
                    bd.Height = iHeight
                    bd.Margin = New Thickness(GetThickness(3))


                    bmi = New BitmapImage
                    bmi.BeginInit()
                    ' OnLoad reads the whole image at EndInit, so the file is not held open
                    ' afterwards.
                    bmi.CacheOption = BitmapCacheOption.OnLoad
                    bmi.UriSource = New Uri(glUserPath & "seasons\" & mSeasonsEnc(i) & "\" & mSeasonsEnc(i) & "_Title.jpg")
                    bmi.EndInit()
                    img.Source = bmi
                    img.Margin = New Thickness(GetThickness(3))
                    bd.Child = img
                    ' A selected tile shows a green border background through the image's margin
                    ' of 3, and an unselected image is dimmed to 0.75 opacity.
                    If mSeasonsEncSel(i) Then
                        bd.Background = Brushes.Green
                    Else
                        img.Opacity = 0.75
                    End If

                    ' The Tag is set on both the image and the border because OnEncSeason_Click
                    ' reads it from e.Source, which is the element actually clicked.
                    img.Tag = mSeasonsEnc(i)
                    img.Height = iHeight
                    img.Width = iWidth

                    bd.Tag = mSeasonsEnc(i)
                    AddHandler bd.MouseDown, AddressOf OnEncSeason_Click

                Else
                    bd1 = New Border
                    bd1.Width = iWidth
                    bd1.Height = iHeight
                    bd1.Margin = New Thickness(GetThickness(3))

                    .Children.Add(bd1)


                    grd = New Grid
                    bd1.Child = grd
                    grd.Width = iWidth
                    grd.Height = iHeight
                    grd.HorizontalAlignment = HorizontalAlignment.Stretch
                    grd.VerticalAlignment = VerticalAlignment.Stretch
                    grd.RowDefinitions.Add(New RowDefinition)
                    grd.ColumnDefinitions.Add(New ColumnDefinition)

                    bmi = New BitmapImage
                    bmi.BeginInit()
                    bmi.CacheOption = BitmapCacheOption.OnLoad
                    bmi.UriSource = New Uri(glPath & "pictures\Title_Blank.jpg")
                    bmi.EndInit()
                    img.Source = bmi
                    grd.Margin = New Thickness(GetThickness(3))

                    img.Height = iHeight
                    img.Width = iWidth
                    img.Tag = mSeasonsEnc(i)
                    bd1.Tag = mSeasonsEnc(i)

                    AddHandler bd1.MouseDown, AddressOf OnEncSeason_Click
                    grd.Children.Add(img)
                    If mSeasonsEncSel(i) Then
                        bd1.Background = Brushes.Green
                    Else
                        img.Opacity = 0.75
                    End If
                    ' The name is overlaid because the shared blank picture does not identify the
                    ' season.
                    Display_Team.AddGridTB(grd, mSeasonsEnc(i), Brushes.Black, 0, 0, "CBE.", 12, 1, 1, mSeasonsEnc(i))
                End If
            Next
        End With
    End Sub

    ''' <summary>
    ''' Clicks are ignored while glData.Lock is set. The lock is held while the flags are toggled
    ''' and the tiles are redrawn.
    ''' </summary>
    Sub OnEncSeason_Click(ByVal sender As Object, ByVal e As System.Windows.Input.MouseButtonEventArgs)
        Dim sSeason As String
        e.Handled = True
        If glData.Lock Then Exit Sub
        sSeason = CType(e.Source, FrameworkElement).Tag
        glData.Lock = True
        ' Without EncReg only one season can be selected. For example, with flags [True, False],
        ' clicking the second clears both and then toggles it, giving [False, True]. Clicking the
        ' already selected season keeps it selected.
        If Not glData.EncReg Then
            For i = 0 To mSeasonsEnc.Count - 1
                mSeasonsEncSel(i) = False
            Next
        End If

        ' Only the first season whose name matches is toggled.
        For z = 0 To mSeasonsEnc.Count - 1
            If sSeason = mSeasonsEnc(z) Then
                mSeasonsEncSel(z) = Not mSeasonsEncSel(z)
                Exit For
            End If
        Next
        ShowEncSeasonSelection()

        glData.Lock = False
    End Sub
    ''' <summary>
    ''' The name is checked before the selection. A failing name redraws the screen in error mode,
    ''' and if no season is selected nothing happens.
    ''' </summary>
    Sub Create_Enc_Clicked(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs)
        Dim bGreen As Boolean
        e.Handled = True
        bGreen = False
        For i = 0 To mSeasonsEnc.Count - 1
            If mSeasonsEncSel(i) Then
                bGreen = True
                Exit For
            End If
        Next
        If Not fEncNameOK(mEncName) Then
            DisplayCreateEncyclopedia(True)
            Exit Sub
        End If

        If bGreen Then
            wpSeasons.Children.Clear()
            wpHeader.Children.Clear()
            ' A wait cursor is shown while CreateEncyclopedia runs in this handler and is restored
            ' when it returns.
            Mouse.OverrideCursor = Cursors.Wait
            CreateEncyclopedia(mEncName, mSeasonsEnc, mSeasonsEncSel, False)
            mRow = 0
            Mouse.OverrideCursor = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Shows creation progress. With iRow 0 it starts a new 13-row card, using bMessage as the
    ''' heading and numbering rows 1 to 12. Later calls write bMessage into column 1 of row iRow on
    ''' that card, so a row-0 call must come first. With bUpdate True the call is passed to
    ''' Create_UpdateUpdate instead.
    ''' </summary>
    Sub Create_Update(ByVal bMessage As String, ByVal iRow As Integer, ByVal bUpdate As Boolean)
        Dim grd As Grid
        Dim bd As Border

        If bUpdate Then
            Create_UpdateUpdate(bMessage, iRow)
            Exit Sub
        End If

        grd = New Grid
        If iRow = 0 Then
            wpHeader.Children.Clear()
            grd.Background = New SolidColorBrush(Color.FromRgb(250, 242, 131))
            SetGrid(grd, 13, 2, glSeasonW.ActualHeight / 35, "16")
            grd.Width = glSeasonW.ActualWidth / 4
            grd.Margin = New Thickness(GetThickness(8))
            AddGridTBNew(grd, " " & bMessage, Brushes.Black, 0, 1, "LB", 14)
            wpHeader.Children.Add(grd)

            bd = New Border
            For i = 0 To 11
                AddGridTBNew(grd, Format(i + 1, "") & ":   ", Brushes.Black, i + 1, 0, "R")
                bd = New Border
                bd.BorderBrush = Brushes.LightBlue
                bd.BorderThickness = New Thickness(0, 0, 0, GetThickness(1))
                Grid.SetRow(bd, i)
                Grid.SetColumnSpan(bd, 2)
                bd.HorizontalAlignment = HorizontalAlignment.Stretch
                grd.Children.Add(bd)
            Next

            bd = New Border
            bd.BorderBrush = Brushes.PaleVioletRed
            bd.BorderThickness = New Thickness(0, 0, GetThickness(1), 0)
            Grid.SetRow(bd, 0)
            Grid.SetRowSpan(bd, 99)
            bd.HorizontalAlignment = HorizontalAlignment.Stretch
            grd.Children.Add(bd)

            bd = New Border
            bd.BorderBrush = Brushes.PaleVioletRed
            bd.BorderThickness = New Thickness(0, 0, GetThickness(1), 0)
            Grid.SetRow(bd, 0)
            bd.Margin = New Thickness(0, 0, GetThickness(4), 0)
            Grid.SetRowSpan(bd, 99)
            bd.HorizontalAlignment = HorizontalAlignment.Stretch
            grd.Children.Add(bd)
        Else
            ' Relies on the card from the row-0 call still being the first child of wpHeader.
            grd = wpHeader.Children(0)
            AddGridTBNew(grd, " " & bMessage, Brushes.Black, iRow, 1, "L", 14)
        End If
        grd.Refresh()
    End Sub
    ''' <summary>
    ''' sender is used late-bound as the name text box. Any edit clears the bold red error styling
    ''' that ShowEncCreateOptions applies.
    ''' </summary>
    Sub EncName_Change(sender As Object, e As System.Windows.Controls.TextChangedEventArgs)
        e.Handled = True
        mEncName = sender.text
        sender.FontWeight = FontWeights.Normal
        sender.Foreground = Brushes.Black
    End Sub

End Module
