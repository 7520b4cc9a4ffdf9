' Builds the team-wide option profile on the same header and body grids the batter profile uses,
' replacing whatever they held. The header gets four narrow columns, a TEAM label over all four,
' and the labels PH, PR and IW in columns 1 to 3. The body gets one row of three profile cells
' read from glTeamsDB for glData.Team, then a taller second row holding a checkbox.
Imports System.Windows.Controls
Imports System.Windows.Media
Imports System.Windows

Module Display_Team_Profile_Team

    Public Sub ShowTeamOptionProfile()
        With glSeasonW.g_Team_Lineup_Selection_Header
            .Children.Clear()
            .ColumnDefinitions.Clear()
            .RowDefinitions.Clear()

            .RowDefinitions.Add(New RowDefinition)
            .RowDefinitions.Add(New RowDefinition)
            .RowDefinitions(0).Height = New GridLength(glSeasonW.ActualHeight / (640 / 16))
            .RowDefinitions(1).Height = New GridLength(glSeasonW.ActualHeight / (640 / 16))



            ' All four columns are ActualWidth/30; the body below uses the same widths so that
            ' cells line up under their labels.
            For c As Integer = 0 To 3
                Dim z As ColumnDefinition = New ColumnDefinition
                z.Width = New GridLength(glSeasonW.ActualWidth / 30)
                .ColumnDefinitions.Add(z)
            Next
            Dim b As New Border
            b.Background = New SolidColorBrush(GetTeamColor(glData.Team, 1))
            Grid.SetColumnSpan(b, 24)
            Grid.SetRowSpan(b, 2)
            b.VerticalAlignment = VerticalAlignment.Stretch
            b.HorizontalAlignment = HorizontalAlignment.Stretch
            b.BorderBrush = New SolidColorBrush(GetTeamColor(glData.Team, 2))
            b.BorderThickness = New Thickness(2)
            b.CornerRadius = New CornerRadius(3, 3, 0, 0)
            .Children.Add(b)

            For c As Integer = 1 To 1
                Dim g As New Grid

                b = New Border : b.Margin = New Thickness(3)
                b.Background = New SolidColorBrush(GetTeamColor(glData.Team, 2))
                ' With c fixed at 1, the pairs "04" and "00" give a span of 4 starting at column
                ' 0.
                Grid.SetColumnSpan(g, Val(Mid("04", 1 + (c - 1) * 2, 2)))
                Grid.SetColumn(g, Val(Mid("00", 1 + (c - 1) * 2, 2)))
                b.VerticalAlignment = VerticalAlignment.Stretch
                b.HorizontalAlignment = HorizontalAlignment.Stretch
                b.BorderBrush = Brushes.Transparent
                Dim n As String = "TEAM"
                g.Children.Add(b)
                AddGridTB(g, n, New SolidColorBrush(GetTeamColor(glData.Team, 1)), 0, 0, "BC", 12, 1, 1, "", "")
                .Children.Add(g)
            Next
            ' Entry 0 is empty, so column 0 gets no label and PH, PR and IW fall over body columns
            ' 1, 2 and 3.
            Dim arwB() As String = Split("*PH*PR*IW", "*")
            Dim arwT() As String = Split("*******profile-starter*profile-hookstarter***************", "*")
            For cx As Integer = 0 To UBound(arwB)
                Dim l As String = "C"
                Dim bcolr As Brush
                bcolr = New SolidColorBrush(GetTeamColor(glData.Team, 2))

                If arwB(cx) <> "" Then
                    AddGridTB(glSeasonW.g_Team_Lineup_Selection_Header, arwB(cx), bcolr, 1, cx, l & "B", 12, 1, 1, Format(cx, ""), arwT(cx))
                End If
            Next

        End With
        glSeasonW.g_lineupT.Visibility = Visibility.Collapsed

        With glSeasonW.g_Team_Lineup_Selection
            .ColumnDefinitions.Clear()
            Dim c As Integer
            For c = 0 To 3
                Dim z As ColumnDefinition = New ColumnDefinition
                z.Width = New GridLength(glSeasonW.ActualWidth / 30)
                .ColumnDefinitions.Add(z)
            Next

            .RowDefinitions.Clear()
            .Children.Clear()
            Dim name As String = ""

            .RowDefinitions.Add(New RowDefinition)
            .RowDefinitions(.RowDefinitions.Count - 1).Height = New GridLength(glSeasonW.ActualHeight / (640 / 16))
            ' Values -1, 0 and 1 map to "L", a space and "H". A value of 2 or more gives an empty
            ' string, and one below -1 makes Mid fail because its start falls under 1.
            name = Mid("L H", glTeamsDB(glData.Team).Profile.PHProfile + 2, 1)
            ' The tags use 0 in place of a player index, then fields 51, 52 and 53 for the PH, PR
            ' and IBB profiles.
            AddProfileBorder(glSeasonW.g_Team_Lineup_Selection, name, .RowDefinitions.Count - 1, 1, "0-51")
            name = Mid("L H", glTeamsDB(glData.Team).Profile.PRProfile + 2, 1)
            AddProfileBorder(glSeasonW.g_Team_Lineup_Selection, name, .RowDefinitions.Count - 1, 2, "0-52")
            name = Mid("L H", glTeamsDB(glData.Team).Profile.IBBProfile + 2, 1)
            AddProfileBorder(glSeasonW.g_Team_Lineup_Selection, name, .RowDefinitions.Count - 1, 3, "0-53")
            .RowDefinitions.Add(New RowDefinition)
            ' This row's height is ActualHeight/30, which is taller than the first row's
            ' ActualHeight/40.
            .RowDefinitions(.RowDefinitions.Count - 1).Height = New GridLength(glSeasonW.ActualHeight / 30)
            .Children.Add(GetTeamOptionsCheckbox(glSeasonW.g_Team_Lineup_Selection, "Use Defense Profile", "5", 1, 4, ""))
        End With

    End Sub


End Module
