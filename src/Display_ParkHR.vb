' Lets the user edit the twenty home-run description strings held in glData.HRResult, either as
' the defaults or for one park with an optional year range, and save them to binary files under
' glUserPath. ShowParkHR builds the dialog and fills its boxes from glData.HRResult. Picking a
' park in the combo box runs ParkHR_Change, which reloads glData.HRResult and refreshes the boxes.
' Park_Store copies the boxes back into glData.HRResult, writes a file, then calls
' ShowParkHR(True) to rebuild the same window from the defaults. All of these share the
' module-level boxes, the window and mSelPark.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Media
Imports System.IO

Module Display_ParkHR

#Region " Declarations "
    ''' <summary>
    ''' Holds the park chosen in the combo box. 0 means the defaults and saves to HRDefault.dat; any
    ''' other value indexes glParkDB; -1 makes Park_Store skip saving.
    ''' </summary>
    Private mSelPark As Integer
    ''' <summary>
    ''' Element 0 is never used. Elements 1-10 are the left column and 11-20 the home-team column,
    ''' matching glData.HRResult(1..20).
    ''' </summary>
    Private TB(20) As TextBox
    ''' <summary>
    ''' Start and end year boxes. Park_Store reads them only when a park is selected.
    ''' </summary>
    Private Y(1) As TextBox

#End Region

#Region " Globals "
    Dim msg As New w_message
    ''' <summary>
    ''' While True, ParkHR_Change returns at once, so building the combo box cannot reload the data
    ''' and reset the boxes.
    ''' </summary>
    Dim mFirst As Boolean = False
#End Region

    ''' <summary>
    ''' When bReShow is True the existing window keeps its owner and stays open. Only its border
    ''' content is rebuilt, and ShowDialog is not called again.
    ''' </summary>
    Sub ShowParkHR(Optional ByVal bReShow As Boolean = False)

        ' Called on every show, including after a store, so the dialog always reopens showing the
        ' defaults.
        GetDefaultHRNew()
        If bReShow = False Then
            msg = New w_message
            SortFullParkNames()
        End If

        mSelPark = 0

        With msg
            If bReShow = False Then
                .Owner = glSeasonW
                .SizeToContent = SizeToContent.WidthAndHeight
                .WindowStartupLocation = WindowStartupLocation.CenterOwner
            End If

            Dim g As New Grid
            g.Margin = New Thickness(GetThickness(4))
            .bdr_message.Child = g
            .bdr_message.BorderThickness = New Thickness(5)
            .bdr_message.BorderBrush = New SolidColorBrush(glColours.Background)
            .bdr_message.CornerRadius = New CornerRadius(GetThickness(6))
            .bdr_message.Background = Brushes.White
            .Background = Brushes.Transparent
            SetGrid(g, 17, 4, , "1919")

            AddGridTB(g, "Select Park", Brushes.Black, 0, 0, "CB", 12, 1, 4)

            ' Each label/text column pair splits a third of the owner's width 1:9. For example, at
            ' 1200 px each label column is 40 and each text column is 360.
            g.ColumnDefinitions(0).Width = New GridLength(glSeasonW.ActualWidth / 3 / 10)
            g.ColumnDefinitions(1).Width = New GridLength(glSeasonW.ActualWidth / 3 / 10 * 9)
            g.ColumnDefinitions(2).Width = New GridLength(glSeasonW.ActualWidth / 3 / 10)
            g.ColumnDefinitions(3).Width = New GridLength(glSeasonW.ActualWidth / 3 / 10 * 9)


            Dim CB As New ComboBox
            mFirst = True
            CB.SelectedIndex = 0
            CB.FontSize = GetFontSize(11)
            CB.Margin = New Thickness(fGetMargin(6))
            CB.HorizontalAlignment = HorizontalAlignment.Center
            AddHandler CB.SelectionChanged, AddressOf ParkHR_Change
            AddComboItem(CB, "Default Park Descriptions")

            ' Combo item i shows the park at glParkSortFull(i). That keeps the list position in
            ' step with the lookup in ParkHR_Change, while item 0 stays the defaults entry.
            For i As Integer = 1 To glParkDB.Count() - 1
                With glParkDB(glParkSortFull(i))
                    AddComboItem(CB, .Year & " " & .PName(0) & ", " & .City)
                End With
            Next
            Grid.SetRow(CB, 1)
            Grid.SetColumnSpan(CB, 4)
            g.Children.Add(CB)

            AddGridTB(g, "If you set a year range (e.g. 2000-2013) these descriptions will apply to each park in that year range." & vbCr &
                                "If you leave the year range blank, the descriptions will apply to all instances of the park.", Brushes.Black, 3, 0, "CI.", 11, 1, 4)


            Dim sp As StackPanel = New StackPanel
            Grid.SetRow(sp, 2)
            Grid.SetColumnSpan(sp, 99)
            g.Children.Add(sp)

            sp.HorizontalAlignment = HorizontalAlignment.Center
            sp.Orientation = Orientation.Horizontal

            AddStkTB(sp, "Year Range:  ", 0, "L$")

            For i = 0 To 1
                Y(i) = New TextBox

                With Y(i)
                    .Height = glSeasonW.ActualHeight / 35
                    .Width = glSeasonW.ActualWidth / 40
                    .Margin = New Thickness(GetThickness(4))
                    .FontWeight = FontWeights.Bold
                    .TextAlignment = TextAlignment.Right
                    .Text = ""
                    .FontSize = GetFontSize(11)
                    .Foreground = Brushes.Black

                    sp.Children.Add(Y(i))

                End With
            Next


            AddGridTB(g, "All descriptions will have ""HOME RUN "" added to the beginning.", Brushes.Black, 4, 1, "LI.", 11, 1)
            AddGridTB(g, "Enter home team specific description in this column.  If no description is entered then left column will be used for both teams.", Brushes.Black, 4, 3, "LI.", 11, 1)

            ' Row c+4 puts boxes 1-10 in rows 5-14. The label number is c+11 for c 1-5 and c+6 for
            ' c 6-10, so c=1 gives "LHB: 12" and c=6 gives "RHB: 12".
            For c = 1 To 10
                Dim s As String = "LHB: " & Format(c + 11, "")

                If c > 5 Then s = "RHB: " & Format(c + 6, "")

                AddGridTB(g, s, Brushes.Black, c + 4, 0, "L", 12, 1, 1)

                TB(c) = New TextBox

                With TB(c)

                    .Width = glSeasonW.ActualWidth / 3
                    .FontWeight = FontWeights.Bold
                    .TextAlignment = TextAlignment.Left
                    .Text = glData.HRResult(c)
                    .FontSize = GetFontSize(11)
                    .Foreground = Brushes.Black
                    .Margin = New Thickness(GetThickness(4))

                    g.Children.Add(TB(c))
                    Grid.SetRow(TB(c), c + 4)
                    Grid.SetColumn(TB(c), 1)

                End With
            Next

            ' Mirrors the left column in grid columns 2-3. Box c shares a row with box c-10.
            For c = 11 To 20
                Dim s As String = "LHB: " & Format(c + 11 - 10, "")

                If c > 15 Then s = "RHB: " & Format(c + 6 - 10, "")

                AddGridTB(g, s, Brushes.Black, c + 4 - 10, 2, "L", 12, 1, 1)

                TB(c) = New TextBox

                With TB(c)

                    .Width = glSeasonW.ActualWidth / 3
                    .FontWeight = FontWeights.Bold
                    .TextAlignment = TextAlignment.Left
                    .Text = glData.HRResult(c)
                    ' A home entry equal to its left-column partner is shown blank, which means
                    ' "use the left column for both teams".
                    If glData.HRResult(c) = glData.HRResult(c - 10) Then .Text = ""
                    .FontSize = GetFontSize(11)
                    .Foreground = Brushes.Black
                    .Margin = New Thickness(GetThickness(4))

                    g.Children.Add(TB(c))
                    Grid.SetRow(TB(c), c + 4 - 10)
                    Grid.SetColumn(TB(c), 3)
                End With
            Next

            'holds buttons
            sp = New StackPanel
            sp.Orientation = Orientation.Horizontal
            Grid.SetRow(sp, 16)
            Grid.SetColumnSpan(sp, 99)
            sp.HorizontalAlignment = HorizontalAlignment.Center
            sp.Children.Add(AddButton("Store", "1", 68, , , True, , , , , , CInt(glSeasonW.ActualWidth / 28)))
            sp.Children.Add(AddButton("Close", "2", 69, , , True, , , , , , CInt(glSeasonW.ActualWidth / 28)))

            g.Children.Add(sp)
        End With


        ' Cleared only after the layout is built, so later user selections reach ParkHR_Change.
        mFirst = False
        If bReShow = False Then msg.ShowDialog()

    End Sub

#Region " Subs "

    Sub Park_Store(ByVal sender As Object, ByVal e As RoutedEventArgs)
        e.Handled = True
        If mSelPark = -1 Then Exit Sub

        For c = 1 To 10
            glData.HRResult(c) = TB(c).Text
        Next

        For c = 11 To 20
            ' A blank home-team box falls back to the left-column text. Stored data is therefore
            ' never blank where a left value exists, and it displays blank again on reload.
            If TB(c).Text = "" Then
                glData.HRResult(c) = glData.HRResult(c - 10)
            Else
                glData.HRResult(c) = TB(c).Text
            End If
        Next


        If mSelPark = 0 Then
            SerializeBinary(glData.HRResult, glUserPath & "parkdescriptions\HRDefault.dat")


        Else
            ' The file name is the park name, a space, the city, then an optional year suffix.
            ' With no years entered, the file covers every instance of that park.
            Dim s As String = glParkDB(mSelPark).PName(0) & " " & glParkDB(mSelPark).City
            ' Val returns 0 for empty or non-numeric text, so such input counts as no year.
            Dim y1 As Integer = Val(Y(0).Text)
            Dim y2 As Integer = Val(Y(1).Text)
            Dim sYear As String = ""

            ' A single year is doubled into a one-year range. For example, start 1995 with end
            ' blank gives "1995_1995", and start 2000 with end 2013 gives "2000_2013".
            ' Right("0000" & …, 4) pads short numbers, so 95 becomes "0095".
            If y1 > 0 Or y2 > 0 Then
                If y1 > 0 And y2 = 0 Then
                    sYear = Right("0000" & Format(y1, ""), 4) & "_" & Right("0000" & Format(y1, ""), 4)
                End If
                If y1 = 0 And y2 > 0 Then
                    sYear = Right("0000" & Format(y2, ""), 4) & "_" & Right("0000" & Format(y2, ""), 4)
                End If
                If y1 > 0 And y2 > 0 Then
                    sYear = Right("0000" & Format(y1, ""), 4) & "_" & Right("0000" & Format(y2, ""), 4)
                End If
            End If

            s &= sYear & ".dat"
            SerializeBinary(glData.HRResult, glUserPath & "parkdescriptions\" & s)
        End If
        ' Rebuilds the layout in place. This resets mSelPark to 0 and clears the year boxes.
        ShowParkHR(True)
    End Sub

    Sub Park_Close()
        msg.Close()
    End Sub

    Sub GetDefaultHRNew()
        ' Later sources override earlier ones: the shipped XML first, then the user's XML, then
        ' the user's binary file. The last file that exists determines the values.
        LSxml(glData.HRResult, glPath & "data\HRDefault.xml", True)

        If File.Exists(glUserPath & "parkdescriptions\HRDefault.xml") Then LSxml(glData.HRResult, glUserPath & "parkdescriptions\HRDefault.xml", True)

        If File.Exists(glUserPath & "parkdescriptions\HRDefault.dat") Then DeSerializeBinary(glData.HRResult, glUserPath & "parkdescriptions\HRDefault.dat")
    End Sub

    Private Sub ParkHR_Change(ByVal sender As Object, ByVal e As SelectionChangedEventArgs)
        e.Handled = True
        If mFirst = True Then Exit Sub

        ' The combo index is mapped through glParkSortFull, the same table used to fill the list.
        ' Index 0 gives the defaults only when glParkSortFull(0) is 0.
        mSelPark = glParkSortFull(sender.selectedindex)

        ' Both years start at 0, so the year boxes show blank unless GetParkDescriptions sets
        ' them.
        Dim y1 As Integer = 0
        Dim y2 As Integer = 0
        If mSelPark = 0 Then
            GetDefaultHRNew()
        Else
            GetParkDescriptions(mSelPark, y1, y2)
        End If

        For c = 1 To 10
            TB(c).Text = glData.HRResult(c)
        Next

        For c = 11 To 20
            If glData.HRResult(c) = glData.HRResult(c - 10) Then
                TB(c).Text = ""
            Else
                TB(c).Text = glData.HRResult(c)
            End If
        Next

        ' A year of 0 is shown as a blank box rather than "0". Saving then treats that side of the
        ' range as absent.
        If y1 = 0 Then
            Y(0).Text = ""
        Else
            Y(0).Text = y1
        End If

        If y2 = 0 Then
            Y(1).Text = ""
        Else
            Y(1).Text = y2
        End If

    End Sub
#End Region

End Module
