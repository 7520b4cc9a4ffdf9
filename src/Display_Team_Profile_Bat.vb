' Builds the team batter-profile screen: a header grid of column labels and a body grid with one
' striped row for each batter on the current team. Each body cell is either plain text or a
' profile cell made by AddProfileBorder. ShowTeamBatProfile builds the header, then
' SetBatProfileSelection fills mBatters and calls SortTeamBatProfile and DisplayTeamBatProfile in
' that order. Three pieces of module state persist between calls: mBatters holds glBattersDB
' indices, mBatSort holds the display order over mBatters, and mSort holds the chosen column. A
' click on a header label goes through BatProfile_Sort, which re-sorts and redraws without
' rebuilding the roster.
Imports System.Windows.Controls
Imports System.Windows.Media
Imports System.Windows

Module Display_Team_Profile_Bat

    ''' <summary>
    ''' Slot 0 is never used; entries 1 to UBound hold glBattersDB indices in roster order, and
    ''' sorting never reorders them.
    ''' </summary>
    Dim mBatters() As Integer
    ''' <summary>
    ''' mBatSort(x) is the position in mBatters shown on row x; it is rebuilt on each sort, so its
    ''' length always matches mBatters.
    ''' </summary>
    Dim mBatSort() As Integer
    ''' <summary>
    ''' Column number from 0 to 16, shared by the header labels, the sort and the display; 0 means
    ''' name order.
    ''' </summary>
    Dim mSort As Integer = 0

    ''' <summary>
    ''' When bFirst is False the last chosen sort column is kept across redraws.
    ''' </summary>
    Public Sub ShowTeamBatProfile(ByVal bFirst As Boolean)
        If bFirst Then
            mSort = 0
        End If
        SetBatProfileSelectionHeader()
        SetBatProfileSelection()
    End Sub

    Public Sub SetBatProfileSelection()
        ' Resetting to a single unused slot means a team with no listed players leaves UBound at
        ' 0, so the display draws no rows.
        ReDim mBatters(0)
        Dim i As Integer

        For i = 1 To glBattersDB.Count - 1
            If glBattersDB(i).Team = glData.Team Then
                ' One record is never listed, even though its team matches; it is matched by
                ' index, surname and year together.
                If i = 102 And glBattersDB(i).sName = "Behrman" And glBattersDB(i).Year = 1947 Then
                Else
                    Dim bGo As Boolean = False
                    ' When ShowPitchers is set, players for whom fIsPitcher is true and fIsBoth is
                    ' false are left out; when it is off, every player on the team is kept.
                    If glSeasonOptions.ShowPitchers Then bGo = Library_Baseball.fIsPitcher(i, False, False) And Not Library_Baseball.fIsBoth(i)
                    If Not glSeasonOptions.ShowPitchers Or Not bGo Then
                        ReDim Preserve mBatters(UBound(mBatters) + 1)
                        mBatters(UBound(mBatters)) = i
                    End If
                End If
            End If
        Next

        ' Sorting must run before display, because DisplayTeamBatProfile reads mBatSort, and that
        ' array is sized from the new mBatters only here.
        SortTeamBatProfile()
        DisplayTeamBatProfile()

    End Sub

    Public Sub DisplayTeamBatProfile()
        Dim c As Integer
        Dim x As Integer
        Dim sTag As String = ""
        Dim ntag As String = ""
        With glSeasonW.g_Team_Lineup_Selection
            .Background = New SolidColorBrush(Colors.White)
            .Background.Opacity = 0.3
            .Children.Clear()
            .ColumnDefinitions.Clear()
            .RowDefinitions.Clear()

            ' There are 17 columns to match the header; for example, a window 1024 wide gives
            ' column 0 a width of 128 (ActualWidth/8) and each other column about 34
            ' (ActualWidth/30).
            For c = 0 To 16
                Dim z As ColumnDefinition = New ColumnDefinition
                If c = 0 Then
                    z.Width = New GridLength(glSeasonW.ActualWidth / (1024 / 128))
                Else
                    z.Width = New GridLength(glSeasonW.ActualWidth / 30)
                End If
                .ColumnDefinitions.Add(z)
            Next


            ' Row x shows the batter at mBatters(mBatSort(x)), so the sorted order appears without
            ' moving mBatters.
            For x = 1 To UBound(mBatters)
                Dim b As New Border
                Dim bclr As Brush = Brushes.Black
                ' Odd rows get a faint black stripe, which makes the rows alternate.
                If CBool(x Mod 2) Then
                    b.Background = New SolidColorBrush(Colors.Black)
                    b.Background.Opacity = 0.1
                End If
                Dim playr As Integer = mBatters(mBatSort(x))
                .RowDefinitions.Add(New RowDefinition)
                ' Row height is ActualHeight/40, so a window 640 high gives rows 16 high.
                .RowDefinitions(.RowDefinitions.Count - 1).Height = New GridLength(glSeasonW.ActualHeight / (640 / 16))
                Grid.SetColumnSpan(b, 24)
                Grid.SetRow(b, .RowDefinitions.Count - 1)
                .Children.Add(b)
                For c = 0 To 16
                    ' l is the style code passed to AddGridTB: "L" for the name column, "CI" for
                    ' column 2 and "C" for the others, with "B" added later for the sorted column.
                    Dim l As String = "C"
                    Dim szx As Integer = 11
                    Select Case c
                        Case 0
                            l = "L"
                        Case 2
                            l = l & "I"
                    End Select
                    Dim name As String = ""
                    Select Case c
                        Case 0
                            name = "  " & Trim(glBattersDB(playr).cName) & " " & Trim(glBattersDB(playr).sName)

                        Case 1
                            name = Format(glBattersDB(playr).Stats.Real_T(18), "")

                        Case 2
                            ' A stat ID of 0 or less leaves the cell blank, so no text block is
                            ' added.
                            Dim setid As Single = Library_Baseball.GetBatStatID(playr, glData.Team)
                            name = ""
                            If setid > 0 Then

                                ' Int drops the fraction, so 12.7 shows as 12.
                                name = Format(Int(glPTStatsB(setid).Data(25, 0, 0)), "")
                            End If

                        Case 3
                            name = Format(glBattersDB(playr).Bunt, "")

                        Case 4
                            ' Profile.Bunt values -2, -1, 0 and 1 map to "X", "L", a space and
                            ' "H". A value above 1 gives an empty string, and one below -2 puts
                            ' Mid's start below 1, which makes Mid fail.
                            name = Mid("XL H", glBattersDB(playr).Profile.Bunt + 3, 1)
                            ' The letter goes to AddProfileBorder, and name is then cleared so no
                            ' second text block is drawn. The tag is the player index, a dash and
                            ' a field number: 10 here, 11 for column 5, 12 and 13 for columns 7
                            ' and 8, 14 for Key, 15 for PR, and 16 to 20 for columns 12 to 16.
                            AddProfileBorder(glSeasonW.g_Team_Lineup_Selection, name, .RowDefinitions.Count - 1, c, Format(playr, "") & "-10") : name = ""

                        Case 5
                            name = Mid("XL H", glBattersDB(playr).Profile.HR + 3, 1)
                            AddProfileBorder(glSeasonW.g_Team_Lineup_Selection, name, .RowDefinitions.Count - 1, c, Format(playr, "") & "-11") : name = ""

                        Case 6
                            ' Any Bats value other than 1 or 2, including 0, shows as "B".
                            If glBattersDB(playr).Bats = 1 Then
                                name = "R"
                            ElseIf glBattersDB(playr).Bats = 2 Then
                                name = "L"
                            Else
                                name = "B"
                            End If

                        Case 7, 8
                            ' Column 7 reads PH(0) and column 8 reads PH(1). A value of 0 or less
                            ' leaves the text empty, but the profile cell is still created.
                            If glBattersDB(playr).Profile.PH(c - 7) > 0 Then
                                name = Format(glBattersDB(playr).Profile.PH(c - 7), "")
                            End If
                            AddProfileBorder(glSeasonW.g_Team_Lineup_Selection, name, .RowDefinitions.Count - 1, c, Format(playr, "") & "-" & Format(5 + c, "")) : name = ""

                        Case 9
                            If glBattersDB(playr).Profile.Key > 0 Then
                                name = "Y"
                            End If
                            AddProfileBorder(glSeasonW.g_Team_Lineup_Selection, name, .RowDefinitions.Count - 1, c, Format(playr, "") & "-14") : name = ""
                        Case 10
                            ' The three values are joined with no separator; for example, Speed 5,
                            ' Steal 3 and Jump 4 give "534".
                            name = Format(glBattersDB(playr).Speed, "")
                            name = name & Format(glBattersDB(playr).Steal, "")
                            name = name & Format(glBattersDB(playr).Jump, "")


                        Case 11
                            If glBattersDB(playr).Profile.PR > 0 Then
                                name = "Y"
                            End If
                            AddProfileBorder(glSeasonW.g_Team_Lineup_Selection, name, .RowDefinitions.Count - 1, c, Format(playr, "") & "-15") : name = ""
                        Case 12 To 16
                            ' Columns 12 to 16 read NoSub(1) to NoSub(5), and their tag fields are
                            ' c+4, which gives 16 to 20.
                            If glBattersDB(playr).Profile.NoSub(c - 11) > 0 Then
                                name = "Y"
                            End If
                            AddProfileBorder(glSeasonW.g_Team_Lineup_Selection, name, .RowDefinitions.Count - 1, c, Format(playr, "") & "-" & Format(c + 4, "")) : name = ""
                    End Select
                    If c = mSort Then l = l & "B"
                    ' An empty name means the cell is either blank or already drawn by
                    ' AddProfileBorder, so AddGridTB is called only for text cells.
                    If name <> "" Then
                        AddGridTB(glSeasonW.g_Team_Lineup_Selection, name, bclr, .RowDefinitions.Count - 1, c, l & ntag, 12, 1, 1, sTag, "")
                    End If
                Next
            Next
        End With
    End Sub

    ''' <summary>
    ''' Steps Stat by one, up when RB is True and down otherwise, then clamps it; the result goes
    ''' back to the caller's variable. With iMin -2 and iMax 1, a Stat of 1 stepped up becomes 2 and
    ''' is clamped to 1.
    ''' </summary>
    Public Sub UpdateProfile(ByRef Stat As Integer, ByVal RB As Boolean, ByVal iMin As Integer, ByVal iMax As Integer)

        If RB = True Then
            Stat += 1
        Else
            Stat -= 1
        End If
        If Stat > iMax Then Stat = iMax
        If Stat < iMin Then Stat = iMin

    End Sub

    Public Sub SortTeamBatProfile()
        ' Starts from the identity order 1, 2, 3 and so on; slot 0 stays unused, as in mBatters.
        ReDim mBatSort(UBound(mBatters))
        Dim i As Integer
        For i = 1 To UBound(mBatters)
            mBatSort(i) = i
        Next
        Dim bDone As Boolean
        bDone = False
        ' This is a bubble sort over mBatSort only. Passes repeat until one full pass makes no
        ' swap. Ties never swap, so players with equal keys keep their roster order.
        Do
            bDone = True
            For i = 1 To UBound(mBatters) - 1
                Dim bGo As Boolean = False
                Dim p1 As Integer = mBatters(mBatSort(i))
                Dim p2 As Integer = mBatters(mBatSort(i + 1))
                Select Case mSort
                    Case 0
                        ' Name order is ascending on surname and then first name, trimmed and
                        ' upper-cased so that case does not matter.
                        If UCase(Trim(glBattersDB(p1).sName) & Trim(glBattersDB(p1).cName)) > UCase(Trim(glBattersDB(p2).sName) & Trim(glBattersDB(p2).cName)) Then
                            bGo = True
                        End If
                    ' Sorts in descending order; a player with no stat set gets -1 and so falls
                    ' below everyone who has one.
                    Case 2
                        Dim id(1) As Single
                        id(0) = Library_Baseball.GetBatStatID(p1, glData.Team)
                        id(1) = Library_Baseball.GetBatStatID(p2, glData.Team)
                        For x As Integer = 0 To 1
                            If id(x) > 0 Then
                                id(x) = glPTStatsB(id(x)).Data(25, 0, 0)
                            Else
                                id(x) = -1
                            End If
                        Next
                        If id(0) < id(1) Then bGo = True
                    ' Sorts in descending order of the same Real_T(18) value that column 1
                    ' displays.
                    Case 1
                        Dim id(1) As Single
                        id(0) = p1 : id(1) = p2
                        For x As Integer = 0 To 1
                            id(x) = glBattersDB(id(x)).Stats.Real_T(18)
                        Next
                        If id(0) < id(1) Then bGo = True
                    Case 3
                        Dim i1 As Integer = glBattersDB(p1).Bunt
                        Dim i2 As Integer = glBattersDB(p2).Bunt
                        ' A zero becomes 99 before a descending comparison, so zeros come first;
                        ' for example, 2, 0 and 5 sort as 0, 5, 2.
                        If i1 = 0 Then i1 = 99
                        If i2 = 0 Then i2 = 99
                        If i1 < i2 Then
                            bGo = True
                        End If
                    Case 4
                        Dim i1 As Integer = glBattersDB(p1).Profile.Bunt
                        Dim i2 As Integer = glBattersDB(p2).Profile.Bunt
                        ' This case and cases 5, 7 to 9, 11 and 12 to 16 sort in ascending order
                        ' with 0 treated as 99, so zeros go last; for example, 1, 0 and -1 sort as
                        ' -1, 1, 0.
                        If i1 = 0 Then i1 = 99
                        If i2 = 0 Then i2 = 99
                        If i1 > i2 Then
                            bGo = True
                        End If
                    Case 5
                        Dim i1 As Integer = glBattersDB(p1).Profile.HR
                        Dim i2 As Integer = glBattersDB(p2).Profile.HR
                        If i1 = 0 Then i1 = 99
                        If i2 = 0 Then i2 = 99
                        If i1 > i2 Then
                            bGo = True
                        End If
                    Case 6
                        Dim i1 As Integer = glBattersDB(p1).Bats
                        Dim i2 As Integer = glBattersDB(p2).Bats
                        ' Bats sorts in descending order with 0 first, so the order is 0, then 2,
                        ' then 1.
                        If i1 = 0 Then i1 = 99
                        If i2 = 0 Then i2 = 99
                        If i1 < i2 Then
                            bGo = True
                        End If

                    Case 7, 8
                        Dim i1 As Integer = glBattersDB(p1).Profile.PH(mSort - 7)
                        Dim i2 As Integer = glBattersDB(p2).Profile.PH(mSort - 7)
                        If i1 = 0 Then i1 = 99
                        If i2 = 0 Then i2 = 99
                        If i1 > i2 Then
                            bGo = True
                        End If
                    Case 9
                        Dim i1 As Integer = glBattersDB(p1).Profile.Key
                        Dim i2 As Integer = glBattersDB(p2).Profile.Key
                        If i1 = 0 Then i1 = 99
                        If i2 = 0 Then i2 = 99
                        If i1 > i2 Then
                            bGo = True
                        End If
                    Case 10
                        ' Only Speed is compared, so Steal and Jump, which show in the same
                        ' column, do not affect the order.
                        Dim i1 As Integer = glBattersDB(p1).Speed
                        Dim i2 As Integer = glBattersDB(p2).Speed
                        If i1 = 0 Then i1 = 99
                        If i2 = 0 Then i2 = 99
                        If i1 < i2 Then
                            bGo = True
                        End If
                    Case 11
                        Dim i1 As Integer = glBattersDB(p1).Profile.PR
                        Dim i2 As Integer = glBattersDB(p2).Profile.PR
                        If i1 = 0 Then i1 = 99
                        If i2 = 0 Then i2 = 99
                        If i1 > i2 Then
                            bGo = True
                        End If
                    Case 12 To 16
                        Dim i1 As Integer = glBattersDB(p1).Profile.NoSub(mSort - 11)
                        Dim i2 As Integer = glBattersDB(p2).Profile.NoSub(mSort - 11)
                        If i1 = 0 Then i1 = 99
                        If i2 = 0 Then i2 = 99
                        If i1 > i2 Then
                            bGo = True
                        End If
                End Select
                ' Any swap marks the pass as unfinished, so another pass runs.
                If bGo = True Then
                    bDone = False
                    Dim ix As Integer = mBatSort(i)
                    mBatSort(i) = mBatSort(i + 1)
                    mBatSort(i + 1) = ix
                End If
            Next
        Loop Until bDone = True

    End Sub

    Public Sub SetBatProfileSelectionHeader()
        With glSeasonW.g_Team_Lineup_Selection_Header
            .Children.Clear()
            .ColumnDefinitions.Clear()
            .RowDefinitions.Clear()

            ' Row 0 holds the group labels and row 1 holds the column labels.
            .RowDefinitions.Add(New RowDefinition)
            .RowDefinitions.Add(New RowDefinition)
            .RowDefinitions(0).Height = New GridLength(glSeasonW.ActualHeight / (640 / 16))
            .RowDefinitions(1).Height = New GridLength(glSeasonW.ActualHeight / (640 / 16))



            For c As Integer = 0 To 16
                Dim z As ColumnDefinition = New ColumnDefinition
                If c = 0 Then
                    z.Width = New GridLength(glSeasonW.ActualWidth / (1024 / 128))
                Else
                    z.Width = New GridLength(glSeasonW.ActualWidth / 30)
                End If
                .ColumnDefinitions.Add(z)
            Next
            Dim b As New Border
            ' One background border covers both rows, with colour 1 as fill and colour 2 as edge.
            b.Background = New SolidColorBrush(GetTeamColor(glData.Team, 1))
            Grid.SetColumnSpan(b, 24)
            Grid.SetRowSpan(b, 2)
            b.VerticalAlignment = VerticalAlignment.Stretch
            b.HorizontalAlignment = HorizontalAlignment.Stretch
            b.BorderBrush = New SolidColorBrush(GetTeamColor(glData.Team, 2))
            b.BorderThickness = New Thickness(2)
            b.CornerRadius = New CornerRadius(3, 3, 0, 0)
            .Children.Add(b)

            ' For c=1, "PH" spans 3 columns starting at column 7 (pairs "03" and "07"). For c=2,
            ' "Do Not Sub" spans 5 columns starting at column 12. Each label sits in its own
            ' nested grid on a colour-2 border.
            For c As Integer = 1 To 2
                Dim g As New Grid

                b = New Border : b.Margin = New Thickness(3)
                b.Background = New SolidColorBrush(GetTeamColor(glData.Team, 2))
                Grid.SetColumnSpan(g, Val(Mid("030503", 1 + (c - 1) * 2, 2)))
                Grid.SetColumn(g, Val(Mid("071218", 1 + (c - 1) * 2, 2)))
                b.VerticalAlignment = VerticalAlignment.Stretch
                b.HorizontalAlignment = HorizontalAlignment.Stretch
                b.BorderBrush = Brushes.Transparent
                Dim n As String = "PH"
                If c = 2 Then n = "Do Not Sub"
                If c = 3 Then n = "TEAM"
                g.Children.Add(b)
                AddGridTB(g, n, New SolidColorBrush(GetTeamColor(glData.Team, 1)), 0, 0, "BC", 12, 1, 1, "", "")
                .Children.Add(g)
            Next
            ' There are 17 labels, indexes 0 to 16, matching body column c. arwT has more entries,
            ' but only indexes 0 to 16 are read, and only 7 and 8 are non-empty.
            Dim arwB() As String = Split("  Batter*PA*PA*Bnt*Bunt*H&R*Bats*vL*vR*Key*SPD*PR*PHL*PHR*PR*Def*All", "*")
            Dim arwT() As String = Split("*******profile-starter*profile-hookstarter***************", "*")
            For cx As Integer = 0 To UBound(arwB)
                Dim l As String = "C"
                Select Case cx
                    Case 0
                        l = "L"
                    Case 2
                        l = l & "I"
                End Select
                Dim bcolr As Brush
                bcolr = New SolidColorBrush(GetTeamColor(glData.Team, 2))

                If arwB(cx) <> "" Then
                    ' The column index goes in as the tag argument, which BatProfile_Sort turns
                    ' back into mSort with Val.
                    AddGridTB(glSeasonW.g_Team_Lineup_Selection_Header, arwB(cx), bcolr, 1, cx, l & "B$", 12, 1, 1, Format(cx, ""), arwT(cx))
                End If
            Next

        End With
        glSeasonW.g_lineupT.Visibility = Visibility.Collapsed

    End Sub

    ''' <summary>
    ''' Val turns a non-numeric tag into 0, which falls back to name order. The roster filter is not
    ''' rerun, so mBatters stays as it was.
    ''' </summary>
    Public Sub BatProfile_Sort(sender As Object, e As System.Windows.Input.MouseButtonEventArgs)
        Dim a As Object = CType(sender, FrameworkElement).Tag
        mSort = Val(a)
        SortTeamBatProfile()
        DisplayTeamBatProfile()
    End Sub

End Module
