' Builds the paged statistics tables of the encyclopedia view: career, season and franchise tables
' for batting, pitching and fielding. A click handler sets glEncFilter, often the sort column, and
' calls the Get routine for the category before the matching Show routine, which reads rows
' glEncData.StatStart to StatStop of glEncStatsSort from the stat arrays. Every Show routine
' starts with SetNewStats and ends with AddStatFooter, which adds paging links and calls
' FinaliseShowStats. StatPlus and StatMinus move the page window, and ReShowStats redraws through
' the category code in glEncData.StatCat. All state is shared through globals, so a Show routine
' must run only after the arrays and sort order it reads have been built.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Media
Imports System.Windows.Shell
Imports System.Windows.Input
Module Display_Enc_Stats

    ''' <summary>
    ''' Prepares the outer g_EncStats grid and is called first by every Show routine, before
    ''' anything is added to it. Row 0 holds the title and the paging links and gets 1/30 of the
    ''' window height, so a 900-pixel-tall window gives a 30-pixel row. The grid takes 99% of the
    ''' window width and its full height.
    ''' </summary>
    Public Sub SetNewStats()
        SetGridE(glSeasonW.g_EncStats, 2, 1, 0, "1", True)
        glSeasonW.g_EncStats.RowDefinitions(0).Height = New GridLength(glSeasonW.ActualHeight / 30)
        With glSeasonW.g_EncStats
            .Margin = New Thickness(GetThickness(3), GetThickness(0), GetThickness(3), GetThickness(10))
            .HorizontalAlignment = HorizontalAlignment.Stretch
            .VerticalAlignment = VerticalAlignment.Stretch
            .Width = glSeasonW.ActualWidth * 0.99
            .Height = glSeasonW.ActualHeight
        End With
    End Sub
    ''' <summary>
    ''' Draws one row per player for the current page of career batting. The rank comes from the
    ''' loop position and the record comes from glEncStatsSort. Each header receives a stat number,
    ''' and the column that matches glEncFilter.Sort is drawn in bold.
    ''' </summary>
    Public Sub ShowCareerBatting()
        SetNewStats()
        ' df is added to the title only when a franchise is selected. When FranchiseID is 0 the
        ' title has no suffix.
        Dim df As String = ""
        If glEncData.FranchiseID > 0 Then
            df = " - " & glEncFranchise(glEncData.FranchiseID).Name
        End If
        ' The title goes into row 0 of the outer grid. The inner table g is placed in row 1 below
        ' it.
        AddGridTBNew(glSeasonW.g_EncStats, glData.Encname & " Career Batting" & fGetRP() & df, Brushes.Black, 0, 0, "CBF", 20, 1, 99)
        Dim g As New Grid
        glSeasonW.g_EncStats.Children.Add(g)
        Grid.SetRow(g, 1)
        SetGrid(g, 42, 26, glSeasonW.ActualHeight / 47, "13111111111111111111111111111111111111111111111111111111111111")
        g.Width = glSeasonW.ActualWidth * 0.9
        g.HorizontalAlignment = HorizontalAlignment.Center
        ' The leading "*" makes s(0) empty, so the rank column has no header and each header index
        ' equals its grid column. Stat j is drawn in column j + 2, so passing i - 2 gives each
        ' header the same j as the data beneath it. For example, "BA" is s(15) and gets 13.
        Dim s() As String = Split("*Batter*G*PA*AB*R*H*2B*3B*HR*RBI*SB*CS*BB*SO*BA*OBP*SLG*OPS*TB*GDP*HBP*SH*SF*IBB", "*")
        For i = 0 To UBound(s)
            ' Only the name column is left aligned. Stat headers are right aligned so they sit
            ' over the right-aligned numbers.
            If i = 1 Then
                AddGridTBNew(g, s(i), Brushes.Black, 0, i, "LB")
            Else
                AddGridTBNew(g, s(i), Brushes.Black, 0, i, "RB", , , , 15, i - 2)
            End If
        Next
        ' i is the 1-based position in the sorted order and is printed as the rank.
        ' glEncStatsSort(i) turns that position into an index in the stat array.
        For i = glEncData.StatStart To glEncData.StatStop
            Dim es As c_EncStats = glEncStatsP_B(glEncStatsSort(i))
            ' With a franchise filter the same sort index is read from glEncStatsPT_B instead of
            ' glEncStatsP_B. For that reason, glEncStatsSort must have been built for whichever
            ' array is active.
            If glEncFilter.Franchise > 0 Then
                es = glEncStatsPT_B(glEncStatsSort(i))
            End If
            With es
                ' With real stats shown outside playoff mode, each entry takes two rows, with
                ' replay above real, so the row offset doubles. For StatStart 21 and i = 23, index
                ' becomes 4, giving rows 5 and 6; otherwise it would be row 3. A full page of 20
                ' paired entries uses rows 1 to 40, the same as 40 single entries.
                Dim index As Integer = i - glEncData.StatStart
                If glEncyclopedia.RealStats And Not glEncyclopedia.Playoff Then
                    index *= 2
                End If
                ' The display name is a leading space, the trimmed sName, a comma and then cName.
                Dim c As String = " " & Trim(glEncUID(.UID).sName)
                c &= ", " & glEncUID(.UID).cName
                ' The extra trailing argument 2 is passed only in paired mode, which matches the
                ' two rows each entry occupies there.
                If glEncyclopedia.RealStats And Not glEncyclopedia.Playoff Then
                    AddGridTB(g, i & ". ", Brushes.Black, index + 1, 0, "R", 12, 2)
                    AddGridTB(g, c, Brushes.Black, index + 1, 1, "L", 12, 2)
                Else
                    AddGridTB(g, i & ". ", Brushes.Black, index + 1, 0, "R", 12)
                    AddGridTB(g, c, Brushes.Black, index + 1, 1, "L", 12)
                End If


                ' The 23 batting stats j = 0..22 fill columns 2..24, under headers G through IBB.
                ' Only the column whose j equals glEncFilter.Sort gets "B" added to its style.
                For j = 0 To 22
                    Dim cr As String = ""
                    If j = glEncFilter.Sort Then
                        cr = "B"
                    End If
                    ' The plain Format prints counts as whole numbers. Stats 13 to 16 (BA, OBP,
                    ' SLG, OPS) use "##.000", so 0.3125 shows as ".313" with no leading zero and
                    ' 1.05 shows as "1.050".
                    Dim f As String = Format(.ReplayStats(j))
                    Select Case j
                        Case 13 To 16
                            f = Format(.ReplayStats(j), "##.000")
                    End Select
                    AddGridTB(g, f, Brushes.Black, index + 1, j + 2, "R" & cr)
                Next
                ' The real-stat line goes in row index + 2 in the smaller "RI" style at size 11.
                ' It is never bolded for the sort column.
                If glEncyclopedia.RealStats And Not glEncyclopedia.Playoff Then
                    For j = 0 To 22

                        Dim f As String = Format(.RealStats(j))
                        Select Case j
                            Case 13 To 16
                                f = Format(.RealStats(j), "##.000")
                        End Select
                        AddGridTB(g, f, Brushes.Black, index + 2, j + 2, "R" & "I", 11)
                    Next
                End If
                ' The border is added after the row's text so it lies above it. Its transparent
                ' background still takes hits, so a click anywhere in the row reaches
                ' StatPlayer_Click with the player UID in its Tag.
                g.Children.Add(AddBatterBorder(index + 1, .UID))
            End With
        Next
        ' Every Show routine ends here to add the page links and finish the display.
        AddStatFooter()
    End Sub
    ''' <summary>
    ''' Draws one row per franchise from glEncStatsT_B for the current page. Franchise totals have
    ''' no filter variant, unlike the player tables.
    ''' </summary>
    Public Sub ShowFranchiseCareerBatting()
        SetNewStats()
        Dim df As String = ""
        AddGridTBNew(glSeasonW.g_EncStats, glData.Encname & " Franchise Batting" & fGetRP(), Brushes.Black, 0, 0, "CBF", 20, 1, 99)
        Dim g As New Grid
        glSeasonW.g_EncStats.Children.Add(g)
        Grid.SetRow(g, 1)
        ' The header has an empty entry at index 4, and column 4 is set to zero width below. As a
        ' result, stat j = 2, which lands in column 4, is hidden together with that empty header.
        Dim s() As String = Split("*Franchise*W*L**R/G*G*PA*AB*R*H*2B*3B*HR*RBI*SB*CS*BB*SO*BA*OBP*SLG*OPS*E*DP*Fld%", "*")
        SetGrid(g, 42, 26, glSeasonW.ActualHeight / 47, "13111111111111111111111111111111111111111111111111111111111111")
        g.Width = glSeasonW.ActualWidth * 0.9

        g.HorizontalAlignment = HorizontalAlignment.Center
        ' The rank and name columns size to their content, so long franchise names are not
        ' clipped.
        g.ColumnDefinitions(1).Width = New GridLength(1, GridUnitType.Auto)
        g.ColumnDefinitions(0).Width = New GridLength(1, GridUnitType.Auto)
        g.ColumnDefinitions(4).Width = New GridLength(0)
        For i = 0 To UBound(s)
            If i = 1 Then
                AddGridTBNew(g, s(i), Brushes.Black, 0, i, "LB")
            Else
                AddGridTBNew(g, s(i), Brushes.Black, 0, i, "RB", , , , 25, i - 2)
            End If
        Next
        For i = glEncData.StatStart To glEncData.StatStop
            Dim bFro As c_EncStats = glEncStatsT_B(glEncStatsSort(i))
            With bFro
                Dim index As Integer = i - glEncData.StatStart
                If glEncyclopedia.RealStats And Not glEncyclopedia.Playoff Then
                    index *= 2
                End If
                ' The name comes from glEncFranchise through the record's Franchise number instead
                ' of a player UID.
                Dim c As String = " " & Trim(glEncFranchise(.Franchise).Name)
                If glEncyclopedia.RealStats And Not glEncyclopedia.Playoff Then
                    AddGridTB(g, i & ". ", Brushes.Black, index + 1, 0, "R", 12, 2)
                    AddGridTB(g, c, Brushes.Black, index + 1, 1, "L", 12, 2)
                Else
                    AddGridTB(g, i & ". ", Brushes.Black, index + 1, 0, "R", 12)
                    AddGridTB(g, c, Brushes.Black, index + 1, 1, "L", 12)
                End If
                ' The 24 stats j = 0..23 fill columns 2..25. j = 3 (R/G) uses two decimals, so 4.5
                ' prints as "4.50". j = 17..20 (BA, OBP, SLG, OPS) and j = 23 (Fld%) use three
                ' decimals.
                For j = 0 To 23
                    Dim cr As String = ""
                    If j = glEncFilter.Sort Then
                        cr = "B"
                    End If
                    Dim f As String = Format(.ReplayStats(j))
                    Select Case j
                        Case 3
                            f = Format(.ReplayStats(j), "##0.00")
                        Case 17 To 20, 23
                            f = Format(.ReplayStats(j), "##.000")
                    End Select
                    AddGridTB(g, f, Brushes.Black, index + 1, j + 2, "R" & cr)
                Next
                If glEncyclopedia.RealStats And Not glEncyclopedia.Playoff Then
                    For j = 0 To 23

                        Dim f As String = Format(.RealStats(j))
                        Select Case j
                            Case 3
                                f = Format(.RealStats(j), "##0.00")
                            Case 17 To 20, 23
                                f = Format(.RealStats(j), "##.000")
                        End Select
                        AddGridTB(g, f, Brushes.Black, index + 2, j + 2, "R" & "I", 11)
                    Next
                End If
                ' The franchise number is passed so that a click opens that franchise's detail
                ' page rather than a player's.
                g.Children.Add(AddFranchiseBorder(index + 1, .Franchise))
            End With
        Next
        AddStatFooter()
    End Sub
    ''' <summary>
    ''' Draws career franchise pitching from glEncStatsT_P. Column 4, headed POS, is collapsed to
    ''' zero width, so stat j = 2 is not visible.
    ''' </summary>
    Public Sub ShowFranchiseCareerPitching()
        SetNewStats()
        Dim df As String = ""
        AddGridTBNew(glSeasonW.g_EncStats, glData.Encname & " Franchise Pitching" & fGetRP(), Brushes.Black, 0, 0, "CBF", 20, 1, 99)
        Dim g As New Grid
        glSeasonW.g_EncStats.Children.Add(g)
        Grid.SetRow(g, 1)
        Dim s() As String = Split("*Franchise*W*L*POS*RA/G*ERA*G*CG*SHO*SV*IP*H*R*ER*HR*BB*SO*WHIP*SO9*HR9*E*DP*Fld%", "*")
        SetGrid(g, 42, 24, glSeasonW.ActualHeight / 47, "13111111111111111111111111111111111111111111111111111111111111")
        g.Width = glSeasonW.ActualWidth * 0.9

        g.HorizontalAlignment = HorizontalAlignment.Center
        g.ColumnDefinitions(0).Width = New GridLength(1, GridUnitType.Auto)
        g.ColumnDefinitions(1).Width = New GridLength(1, GridUnitType.Auto)
        g.ColumnDefinitions(4).Width = New GridLength(0)
        For i = 0 To UBound(s)
            If i = 1 Then
                AddGridTBNew(g, s(i), Brushes.Black, 0, i, "LB")
            Else
                AddGridTBNew(g, s(i), Brushes.Black, 0, i, "RB", , , , 26, i - 2)
            End If
        Next
        For i = glEncData.StatStart To glEncData.StatStop
            Dim bFro As c_EncStats = glEncStatsT_P(glEncStatsSort(i))
            With bFro
                Dim index As Integer = i - glEncData.StatStart
                If glEncyclopedia.RealStats And Not glEncyclopedia.Playoff Then
                    index *= 2
                End If
                Dim c As String = " " & Trim(glEncFranchise(.Franchise).Name)
                If glEncyclopedia.RealStats And Not glEncyclopedia.Playoff Then
                    AddGridTB(g, i & ". ", Brushes.Black, index + 1, 0, "R", 12, 2)
                    AddGridTB(g, c, Brushes.Black, index + 1, 1, "L", 12, 2)
                Else
                    AddGridTB(g, i & ". ", Brushes.Black, index + 1, 0, "R", 12)
                    AddGridTB(g, c, Brushes.Black, index + 1, 1, "L", 12)
                End If
                ' There are 22 stats, j = 0..21. j = 3..4 (RA/G, ERA) and 16..18 (WHIP, SO9, HR9)
                ' get two decimals, and j = 21 (Fld%) gets three. Every other stat is forced to a
                ' whole number with "##0", so 12.6 prints "13" and 0 prints "0".
                For j = 0 To 21
                    Dim cr As String = ""
                    If j = glEncFilter.Sort Then
                        cr = "B"
                    End If
                    Dim f As String = Format(.ReplayStats(j))
                    Select Case j
                        Case 3 To 4, 16 To 18
                            f = Format(.ReplayStats(j), "##0.00")
                        Case 21
                            f = Format(.ReplayStats(j), "##.000")
                        Case Else
                            f = Format(.ReplayStats(j), "##0")
                    End Select
                    AddGridTB(g, f, Brushes.Black, index + 1, j + 2, "R" & cr)
                Next
                If glEncyclopedia.RealStats And Not glEncyclopedia.Playoff Then
                    For j = 0 To 21
                        Dim f As String = Format(.RealStats(j))
                        Select Case j
                            Case 3 To 4, 16 To 18
                                f = Format(.RealStats(j), "##0.00")
                            Case 21
                                f = Format(.RealStats(j), "##.000")
                            Case Else
                                f = Format(.RealStats(j), "##0")
                        End Select
                        AddGridTB(g, f, Brushes.Black, index + 2, j + 2, "R" & "I", 11)
                    Next
                End If
                g.Children.Add(AddFranchiseBorder(index + 1, .Franchise))
            End With
        Next
        AddStatFooter()
    End Sub
    ''' <summary>
    ''' Draws the same glEncStatsT_P records as career franchise pitching, with an extra Year column
    ''' taken from each record. Stats therefore shift one column right to j + 3. Column 4 is not
    ''' collapsed here, so POS stays visible.
    ''' </summary>
    Public Sub ShowFranchiseSeasonPitching()
        SetNewStats()
        Dim df As String = ""
        AddGridTBNew(glSeasonW.g_EncStats, glData.Encname & " Franchise Pitching - By Season" & fGetRP(), Brushes.Black, 0, 0, "CBF", 20, 1, 99)
        Dim g As New Grid
        glSeasonW.g_EncStats.Children.Add(g)
        Grid.SetRow(g, 1)
        Dim s() As String = Split("*Franchise*Year*W*L*POS*RA/G*ERA*G*CG*SHO*SV*IP*H*R*ER*HR*BB*SO*WHIP*SO9*HR9*E*DP*Fld%", "*")
        SetGrid(g, 42, 25, glSeasonW.ActualHeight / 47, "13111111111111111111111111111111111111111111111111111111111111")
        g.Width = glSeasonW.ActualWidth * 0.9

        g.HorizontalAlignment = HorizontalAlignment.Center
        g.ColumnDefinitions(0).Width = New GridLength(1, GridUnitType.Auto)
        g.ColumnDefinitions(1).Width = New GridLength(1, GridUnitType.Auto)
        ' Column 2 (Year) is centred. Header numbers use i - 3 because the stats start one column
        ' later than in the career tables.
        For i = 0 To UBound(s)
            Select Case i
                Case 1
                    AddGridTBNew(g, s(i), Brushes.Black, 0, i, "LB")
                Case 2
                    AddGridTBNew(g, s(i), Brushes.Black, 0, i, "CB")
                Case Else
                    AddGridTBNew(g, s(i), Brushes.Black, 0, i, "RB", , , , 28, i - 3)
            End Select
        Next
        For i = glEncData.StatStart To glEncData.StatStop
            Dim bFro As c_EncStats = glEncStatsT_P(glEncStatsSort(i))
            With bFro
                Dim index As Integer = i - glEncData.StatStart
                If glEncyclopedia.RealStats And Not glEncyclopedia.Playoff Then
                    index *= 2
                End If
                Dim c As String = " " & Trim(glEncFranchise(.Franchise).Name)
                If glEncyclopedia.RealStats And Not glEncyclopedia.Playoff Then
                    AddGridTB(g, i & ". ", Brushes.Black, index + 1, 0, "R", 12, 2)
                    AddGridTB(g, c, Brushes.Black, index + 1, 1, "L", 12, 2)
                    ' The year is centred in column 2, between the name and the first stat.
                    AddGridTB(g, .Year, Brushes.Black, index + 1, 2, "C", 12, 2)
                Else
                    AddGridTB(g, i & ". ", Brushes.Black, index + 1, 0, "R", 12)
                    AddGridTB(g, c, Brushes.Black, index + 1, 1, "L", 12)
                    AddGridTB(g, .Year, Brushes.Black, index + 1, 2, "C", 12)
                End If
                ' The formats match career franchise pitching. Only the target column changes, to
                ' j + 3.
                For j = 0 To 21
                    Dim cr As String = ""
                    If j = glEncFilter.Sort Then
                        cr = "B"
                    End If
                    Dim f As String = Format(.ReplayStats(j), "###0")
                    Select Case j
                        Case 3 To 4, 16 To 18
                            f = Format(.ReplayStats(j), "##0.00")
                        Case 21
                            f = Format(.ReplayStats(j), "##.000")
                        Case Else
                            f = Format(.ReplayStats(j), "##0")
                    End Select
                    AddGridTB(g, f, Brushes.Black, index + 1, j + 3, "R" & cr)
                Next
                If glEncyclopedia.RealStats And Not glEncyclopedia.Playoff Then
                    For j = 0 To 21
                        Dim f As String = Format(.RealStats(j), "###0")
                        Select Case j
                            Case 3 To 4, 16 To 18
                                f = Format(.RealStats(j), "##0.00")
                            Case 21
                                f = Format(.RealStats(j), "##.000")
                            Case Else
                                f = Format(.RealStats(j), "##0")
                        End Select
                        AddGridTB(g, f, Brushes.Black, index + 2, j + 3, "R" & "I", 11)
                    Next
                End If
                g.Children.Add(AddFranchiseBorder(index + 1, .Franchise))
            End With
        Next
        AddStatFooter()
    End Sub
    ''' <summary>
    ''' Draws franchise batting by season from glEncStatsT_B, using the career batting layout with a
    ''' Year column inserted at column 2.
    ''' </summary>
    Public Sub ShowFranchiseSeasonBatting()
        SetNewStats()
        Dim df As String = ""
        AddGridTBNew(glSeasonW.g_EncStats, glData.Encname & " Franchise Batting - By Season" & fGetRP(), Brushes.Black, 0, 0, "CBF", 20, 1, 99)
        Dim g As New Grid
        glSeasonW.g_EncStats.Children.Add(g)
        Grid.SetRow(g, 1)
        Dim s() As String = Split("*Franchise*Year*W*L*Pos*R/G*G*PA*AB*R*H*2B*3B*HR*RBI*SB*CS*BB*SO*BA*OBP*SLG*OPS*E*DP*Fld%", "*")
        SetGrid(g, 42, 27, glSeasonW.ActualHeight / 47, "13111111111111111111111111111111111111111111111111111111111111")
        g.Width = glSeasonW.ActualWidth * 0.9

        g.HorizontalAlignment = HorizontalAlignment.Center
        g.ColumnDefinitions(1).Width = New GridLength(1, GridUnitType.Auto)
        g.ColumnDefinitions(0).Width = New GridLength(1, GridUnitType.Auto)
        ' The header numbering uses i - 3 so that each number matches the stat j drawn in column j
        ' + 3.
        For i = 0 To UBound(s)
            Select Case i
                Case 1
                    AddGridTBNew(g, s(i), Brushes.Black, 0, i, "LB")
                Case 2
                    AddGridTBNew(g, s(i), Brushes.Black, 0, i, "CB")
                Case Else
                    AddGridTBNew(g, s(i), Brushes.Black, 0, i, "RB", , , , 27, i - 3)
            End Select
        Next
        For i = glEncData.StatStart To glEncData.StatStop
            Dim bFro As c_EncStats = glEncStatsT_B(glEncStatsSort(i))
            With bFro
                Dim index As Integer = i - glEncData.StatStart
                If glEncyclopedia.RealStats And Not glEncyclopedia.Playoff Then
                    index *= 2
                End If
                Dim c As String = " " & Trim(glEncFranchise(.Franchise).Name)
                If glEncyclopedia.RealStats And Not glEncyclopedia.Playoff Then
                    AddGridTB(g, i & ". ", Brushes.Black, index + 1, 0, "R", 12, 2)
                    AddGridTB(g, c, Brushes.Black, index + 1, 1, "L", 12, 2)
                    AddGridTB(g, .Year, Brushes.Black, index + 1, 2, "C", 12, 2)
                Else
                    AddGridTB(g, i & ". ", Brushes.Black, index + 1, 0, "R", 12)
                    AddGridTB(g, c, Brushes.Black, index + 1, 1, "L", 12)
                    AddGridTB(g, .Year, Brushes.Black, index + 1, 2, "C", 12)
                End If
                ' j = 3 is R/G with two decimals. j = 17..20 and 23 are BA, OBP, SLG, OPS and Fld%
                ' with three decimals.
                For j = 0 To 23
                    Dim cr As String = ""
                    If j = glEncFilter.Sort Then
                        cr = "B"
                    End If
                    Dim f As String = Format(.ReplayStats(j))
                    Select Case j
                        Case 3
                            f = Format(.ReplayStats(j), "##0.00")
                        Case 17 To 20, 23
                            f = Format(.ReplayStats(j), "##.000")
                    End Select
                    AddGridTB(g, f, Brushes.Black, index + 1, j + 3, "R" & cr)
                Next
                If glEncyclopedia.RealStats And Not glEncyclopedia.Playoff Then
                    For j = 0 To 23

                        Dim f As String = Format(.RealStats(j))
                        Select Case j
                            Case 3
                                f = Format(.RealStats(j), "##0.00")
                            Case 17 To 20, 23
                                f = Format(.RealStats(j), "##.000")
                        End Select
                        AddGridTB(g, f, Brushes.Black, index + 2, j + 3, "R" & "I", 11)
                    Next
                End If
                g.Children.Add(AddFranchiseBorder(index + 1, .Franchise))
            End With
        Next
        AddStatFooter()
    End Sub
    ''' <summary>
    ''' Draws one row per player season from glEncStatsPY_B. Year and Team columns come before the
    ''' stats, so stat j lands in column j + 4.
    ''' </summary>
    Public Sub ShowSeasonBatting()
        SetNewStats()
        Dim df As String = ""
        If glEncData.FranchiseID > 0 Then
            df = " - " & glEncFranchise(glEncData.FranchiseID).Name
        End If
        AddGridTBNew(glSeasonW.g_EncStats, glData.Encname & " Season Batting" & fGetRP() & df, Brushes.Black, 0, 0, "CBF", 20, 1, 99)
        Dim g As New Grid
        glSeasonW.g_EncStats.Children.Add(g)
        Grid.SetRow(g, 1)
        SetGrid(g, 42, 27, glSeasonW.ActualHeight / 47, "14121111111111111111111111111111111111111111111111111111111111")
        SetGrid(g, 42, 27, glSeasonW.ActualHeight / 47, "18222222222222222222222222222222222222222222222222222222222222")
        g.Width = glSeasonW.ActualWidth * 0.95
        g.ColumnDefinitions(0).Width = New GridLength(1, GridUnitType.Auto)
        g.ColumnDefinitions(1).Width = New GridLength(1, GridUnitType.Auto)
        ' The Team column sizes to its content. It is collapsed when a franchise is selected,
        ' because the title then names the franchise and GetYearTeams keeps only that franchise's
        ' teams.
        g.ColumnDefinitions(3).Width = New GridLength(1, GridUnitType.Auto)
        If glEncData.FranchiseID > 0 Then
            g.ColumnDefinitions(3).Width = New GridLength(0)
        End If
        g.HorizontalAlignment = HorizontalAlignment.Center
        Dim s() As String = Split("*Batter*Year*Team*G*PA*AB*R*H*2B*3B*HR*RBI*SB*CS*BB*SO*BA*OBP*SLG*OPS*TB*GDP*HBP*SH*SF*IBB", "*")
        For i = 0 To UBound(s)
            Select Case i
                Case 1
                    AddGridTBNew(g, s(i), Brushes.Black, 0, i, "LB")
                Case 2
                    AddGridTBNew(g, s(i), Brushes.Black, 0, i, "CB")
                Case 3
                    AddGridTBNew(g, s(i), Brushes.Black, 0, i, "LB")
                Case Else
                    ' Header numbers use i - 4 to match stat j in column j + 4. For example, "BA"
                    ' is s(17) and gets 13.
                    AddGridTBNew(g, s(i), Brushes.Black, 0, i, "RB", , , , 18, i - 4)
            End Select
        Next
        For i = glEncData.StatStart To glEncData.StatStop

            Dim es As c_EncStats = glEncStatsPY_B(glEncStatsSort(i))
            With es

                Dim index As Integer = i - glEncData.StatStart
                If glEncyclopedia.RealStats And Not glEncyclopedia.Playoff Then
                    index *= 2
                End If
                Dim c As String = " " & Trim(glEncUID(.UID).sName)
                c &= ", " & glEncUID(.UID).cName
                ' This is the hyphen-joined list of teams the player appeared for in that year, in
                ' the current playoff mode.
                Dim sTeamYearID As String = GetYearTeams(.Year, .UID)
                If glEncyclopedia.RealStats And Not glEncyclopedia.Playoff Then
                    AddGridTB(g, i & ". ", Brushes.Black, index + 1, 0, "R", 12, 2)
                    AddGridTB(g, c, Brushes.Black, index + 1, 1, "L", 12, 2)
                    AddGridTB(g, .Year, Brushes.Black, index + 1, 2, "C", 12, 2)
                    AddGridTB(g, sTeamYearID, Brushes.Black, index + 1, 3, "L", 10, 2)
                Else
                    AddGridTB(g, i & ". ", Brushes.Black, index + 1, 0, "R", 12)
                    AddGridTB(g, c, Brushes.Black, index + 1, 1, "L", 12)
                    AddGridTB(g, .Year, Brushes.Black, index + 1, 2, "C", 12)
                    AddGridTB(g, sTeamYearID, Brushes.Black, index + 1, 3, "L", 10)
                End If
                ' The batting stat count and formats match the career table; only the column
                ' offset differs.
                For j = 0 To 22
                    Dim cr As String = ""
                    If j = glEncFilter.Sort Then
                        cr = "B"
                    End If
                    Dim f As String = Format(.ReplayStats(j))
                    Select Case j
                        Case 13 To 16
                            f = Format(.ReplayStats(j), "##.000")
                    End Select
                    AddGridTB(g, f, Brushes.Black, index + 1, j + 4, "R" & cr)
                Next
                If glEncyclopedia.RealStats And Not glEncyclopedia.Playoff Then
                    For j = 0 To 22

                        Dim f As String = Format(.RealStats(j))
                        Select Case j
                            Case 13 To 16
                                f = Format(.RealStats(j), "##.000")
                        End Select
                        AddGridTB(g, f, Brushes.Black, index + 2, j + 4, "R" & "I", 11)
                    Next
                End If
                g.Children.Add(AddBatterBorder(index + 1, .UID))
            End With
        Next
        AddStatFooter()
    End Sub
    ''' <summary>
    ''' Draws one row per pitcher season from glEncStatsPY_P, with Year and Team columns before 25
    ''' pitching stats.
    ''' </summary>
    Public Sub ShowSeasonPitching()
        SetNewStats()
        Dim df As String = ""
        If glEncData.FranchiseID > 0 Then
            df = " - " & glEncFranchise(glEncData.FranchiseID).Name
        End If
        AddGridTBNew(glSeasonW.g_EncStats, glData.Encname & " Season Pitching" & fGetRP() & df, Brushes.Black, 0, 0, "CBF", 20, 1, 99)
        Dim g As New Grid
        glSeasonW.g_EncStats.Children.Add(g)
        Grid.SetRow(g, 1)
        SetGrid(g, 42, 27, glSeasonW.ActualHeight / 47, "14121111111111111111111111111111111111111111111111111111111111")
        SetGrid(g, 42, 29, glSeasonW.ActualHeight / 47, "18232222222222222222222222222222222222222222222222222222222222222222")
        g.Width = glSeasonW.ActualWidth * 0.98
        g.HorizontalAlignment = HorizontalAlignment.Center
        Dim s() As String = Split("*Pitcher*Year*Team*W*L*W-L%*ERA*G*GS*GF*CG*SHO*SV*IP*H*R*ER*HR*BB*IBB*SO*HBP*BK*WP*BF*WHIP*K/BB*K/9", "*")
        For i = 0 To UBound(s)
            Select Case i
                Case 1
                    AddGridTBNew(g, s(i), Brushes.Black, 0, i, "LB")
                Case 2
                    AddGridTBNew(g, s(i), Brushes.Black, 0, i, "CB")
                Case 3
                    AddGridTBNew(g, s(i), Brushes.Black, 0, i, "LB")
                Case Else
                    AddGridTBNew(g, s(i), Brushes.Black, 0, i, "RB", , , , 19, i - 4)
            End Select
        Next
        ' The column widths are set after the headers are added; the Team column is hidden for a
        ' single franchise as in season batting.
        g.ColumnDefinitions(0).Width = New GridLength(1, GridUnitType.Auto)
        g.ColumnDefinitions(1).Width = New GridLength(1, GridUnitType.Auto)
        g.ColumnDefinitions(3).Width = New GridLength(1, GridUnitType.Auto)
        If glEncData.FranchiseID > 0 Then
            g.ColumnDefinitions(3).Width = New GridLength(0)
        End If

        For i = glEncData.StatStart To glEncData.StatStop

            Dim es As c_EncStats = glEncStatsPY_P(glEncStatsSort(i))
            With es

                Dim index As Integer = i - glEncData.StatStart
                If glEncyclopedia.RealStats And Not glEncyclopedia.Playoff Then
                    index *= 2
                End If
                Dim c As String = " " & Trim(glEncUID(.UID).sName)
                c &= ", " & glEncUID(.UID).cName
                Dim sTeamYear As String = GetYearTeams(.Year, .UID)
                If glEncyclopedia.RealStats And Not glEncyclopedia.Playoff Then
                    AddGridTB(g, i & ". ", Brushes.Black, index + 1, 0, "R", 12, 2)
                    AddGridTB(g, c, Brushes.Black, index + 1, 1, "L", 12, 2)
                    AddGridTB(g, .Year, Brushes.Black, index + 1, 2, "C", 12, 2)
                    AddGridTB(g, sTeamYear, Brushes.Black, index + 1, 3, "L", 10, 2)
                Else
                    AddGridTB(g, i & ". ", Brushes.Black, index + 1, 0, "R", 12)
                    AddGridTB(g, c, Brushes.Black, index + 1, 1, "L", 12)
                    AddGridTB(g, .Year, Brushes.Black, index + 1, 2, "C", 12)
                    AddGridTB(g, sTeamYear, Brushes.Black, index + 1, 3, "L", 10)
                End If
                ' The 25 stats j = 0..24 fill columns 4..28, under headers W through K/9.
                For j = 0 To 24
                    Dim cr As String = ""
                    If j = glEncFilter.Sort Then
                        cr = "B"
                    End If
                    Dim f As String = Format(.ReplayStats(j))
                    Select Case j
                        Case 2
                            ' j = 2 is W-L%. With "##.000", 0.6 prints as ".600".
                            f = Format(.ReplayStats(j), "##.000")
                        Case 10
                            ' j = 10 (IP) is held as a count of thirds of an inning. l is the
                            ' whole innings and dif the leftover thirds (0 to 2), shown as the
                            ' tenths digit. So 100 gives l = 33, dif = 1 and "33.1", while 99
                            ' gives "33.0".
                            Dim l As Integer = Int((.ReplayStats(j)) / 3)
                            Dim dif As Integer = CInt(.ReplayStats(j) - l * 3)
                            f = Format(l + dif / 10, "###0.0")
                        ' j = 3 (ERA) and j = 22..24 (WHIP, K/BB, K/9) use "#0.00", so 3.456
                        ' prints "3.46" and 0.5 prints "0.50".
                        Case 3, 22 To 24
                            f = Format(.ReplayStats(j), "#0.00")
                    End Select
                    AddGridTB(g, f, Brushes.Black, index + 1, j + 4, "R" & cr)

                Next
                If glEncyclopedia.RealStats And Not glEncyclopedia.Playoff Then
                    For j = 0 To 24

                        Dim f As String = Format(.RealStats(j))
                        Select Case j
                            Case 2
                                f = Format(.RealStats(j), "###.000")
                            Case 10
                                Dim l As Integer = Int((.RealStats(j)) / 3)
                                Dim dif As Integer = CInt(.RealStats(j) - l * 3)
                                f = Format(l + dif / 10, "###0.0")
                            Case 3, 22 To 24
                                f = Format(.RealStats(j), "#0.00")
                        End Select
                        AddGridTB(g, f, Brushes.Black, index + 2, j + 4, "R" & "I", 11)
                    Next
                End If
                ' Pitcher rows reuse AddBatterBorder because it only needs the player UID to open
                ' the player detail.
                g.Children.Add(AddBatterBorder(index + 1, .UID))
            End With
        Next
        AddStatFooter()
    End Sub

    ''' <summary>
    ''' Draws one row per player season from glEncStatsPY_F. The title names the position when
    ''' glEncFilter.Pos is set.
    ''' </summary>
    Public Sub ShowSeasonFielding()
        SetNewStats()
        Dim s As String
        Dim stit As String = glData.Encname & " Season Fielding" & fGetRP()
        If glEncFilter.Pos > 0 Then
            ' Pos runs from 1 to 9 and picks spos(Pos - 1). For example, category 26 sets Pos 6,
            ' which gives "Shortstop". Trim removes the padding spaces. Any positive Pos must stay
            ' within 1 to 9 to index this array.
            Dim spos() As String = Split("  Pitcher*  Catcher*  1st Base*  2nd Base*  3rd Base*  Shortstop*  Left Field*  Center Field*  Right Field", "*")
            stit &= " (" & Trim(spos(glEncFilter.Pos - 1)) & ")"
        End If
        AddGridTBNew(glSeasonW.g_EncStats, stit, Brushes.Black, 0, 0, "CBF", 20, 1, 99)
        Dim g As New Grid
        glSeasonW.g_EncStats.Children.Add(g)
        Grid.SetRow(g, 1)

        SetGrid(g, 42, 27, glSeasonW.ActualHeight / 47, "14121111111111111111111111111111111111111111111111111111111111")
        SetGrid(g, 42, 19, glSeasonW.ActualHeight / 47, "18232222222222222222222222222222222222222222222222222222222222222222")
        g.Width = glSeasonW.ActualWidth * 0.75
        g.HorizontalAlignment = HorizontalAlignment.Center
        ' The header runs from Fielder to PKO. Stats occupy columns 4 and up, and the header
        ' numbers use i - 4.
        Dim s1() As String = Split("*Fielder*Year*Team*G*GS*INN*PO*A*E*TC*DP*PB*FP*RF9*RFg*SB*CS*PKO", "*")
        For i = 0 To UBound(s1)
            Select Case i
                Case 1
                    AddGridTBNew(g, s1(i), Brushes.Black, 0, i, "LB")
                Case 2
                    AddGridTBNew(g, s1(i), Brushes.Black, 0, i, "CB")
                Case 3
                    AddGridTBNew(g, s1(i), Brushes.Black, 0, i, "LB")
                Case Else
                    AddGridTBNew(g, s1(i), Brushes.Black, 0, i, "RB", , , , 20, i - 4)
            End Select
        Next
        g.ColumnDefinitions(0).Width = New GridLength(1, GridUnitType.Auto)
        g.ColumnDefinitions(1).Width = New GridLength(1, GridUnitType.Auto)
        g.ColumnDefinitions(3).Width = New GridLength(1, GridUnitType.Auto)
        For i = glEncData.StatStart To glEncData.StatStop

            Dim es As c_EncStats = glEncStatsPY_F(glEncStatsSort(i))
            With es

                Dim index As Integer = i - glEncData.StatStart
                If glEncyclopedia.RealStats And Not glEncyclopedia.Playoff Then
                    index *= 2
                End If
                s = " " & Trim(glEncUID(.UID).sName)
                s &= ", " & glEncUID(.UID).cName
                Dim sTeamYear As String = GetYearTeams(.Year, .UID)
                If glEncyclopedia.RealStats And Not glEncyclopedia.Playoff Then
                    AddGridTB(g, i & ". ", Brushes.Black, index + 1, 0, "R", 12, 2)
                    AddGridTB(g, s, Brushes.Black, index + 1, 1, "LM", 12, 2)
                    AddGridTB(g, .Year, Brushes.Black, index + 1, 2, "C", 12, 2)
                    AddGridTB(g, sTeamYear, Brushes.Black, index + 1, 3, "L", 10, 2)
                Else
                    AddGridTB(g, i & ". ", Brushes.Black, index + 1, 0, "R", 12)
                    AddGridTB(g, s, Brushes.Black, index + 1, 1, "LM", 12)
                    AddGridTB(g, .Year, Brushes.Black, index + 1, 2, "C", 12)
                    AddGridTB(g, sTeamYear, Brushes.Black, index + 1, 3, "L", 10)
                End If
                ' The 15 fielding stats j = 0..14 fill columns 4..18.
                For j = 0 To 14
                    Dim cr As String = ""
                    If j = glEncFilter.Sort Then
                        cr = "B"
                    End If
                    Dim f As String = Format(.ReplayStats(j))
                    Select Case j
                        Case 2
                            ' j = 2 (INN) is held in thirds like pitching IP, but "###0" rounds
                            ' off the tenths digit. For example, 100 thirds becomes 33.1 and
                            ' prints "33", and 29 thirds becomes 9.2 and prints "9".
                            Dim l As Integer = Int((.ReplayStats(j)) / 3)
                            Dim dif As Integer = CInt(.ReplayStats(j) - l * 3)
                            f = Format(l + dif / 10, "###0")
                        ' j = 9 (FP) uses three decimals, so 0.98 prints "0.980". j = 10..11 (RF9,
                        ' RFg) use two.
                        Case 9
                            f = Format(.ReplayStats(j), "#0.000")
                        Case 10 To 11
                            f = Format(.ReplayStats(j), "#0.00")
                    End Select
                    AddGridTB(g, f, Brushes.Black, index + 1, j + 4, "R" & cr)
                Next
                If glEncyclopedia.RealStats And Not glEncyclopedia.Playoff Then
                    For j = 0 To 14
                        Dim f As String = Format(.RealStats(j))
                        Select Case j
                            ' The real INN value is printed directly as a whole number, without
                            ' the thirds conversion used for the replay line.
                            Case 2
                                f = Format(.RealStats(j), "####0")
                            Case 9
                                f = Format(.RealStats(j), "#0.000")
                            Case 10 To 11
                                f = Format(.RealStats(j), "#0.00")
                        End Select
                        AddGridTB(g, f, Brushes.Black, index + 2, j + 4, "R" & "I", 11)
                    Next
                End If
                g.Children.Add(AddBatterBorder(index + 1, .UID))
            End With
        Next
        AddStatFooter()
    End Sub
    ''' <summary>
    ''' Scans the player's YearStatBNew entries in list order. An entry counts when it matches the
    ''' year, has a TeamID above 0, has a playoff flag equal to the current mode, and, if a
    ''' franchise is selected, belongs to that franchise. Team names are joined with "-", so two
    ''' clubs give "ABC-XYZ" and no match gives an empty string. A team listed twice appears twice.
    ''' </summary>
    Public Function GetYearTeams(Year As Integer, UID As Integer) As String
        GetYearTeams = ""
        For i = 0 To glEncUID(UID).YearStatBNew.Count - 1
            With glEncUID(UID).YearStatBNew(i)
                If .YearID = Year And .TeamID > 0 And .bPlayoff = glEncyclopedia.Playoff Then
                    If glEncData.FranchiseID = 0 Or glEncTeams(.TeamID).Franchise = glEncData.FranchiseID Then

                        ' The hyphen is added only between names, never before the first one.
                        If GetYearTeams <> "" Then

                            GetYearTeams &= "-"
                        End If
                        GetYearTeams &= glEncTeams(.TeamID).sName
                    End If
                End If
            End With
        Next
    End Function
    ''' <summary>
    ''' Draws career pitching for the current page. When glEncFilter.Franchise is set, the same sort
    ''' index reads glEncStatsPT_P instead of glEncStatsP_P.
    ''' </summary>
    Public Sub ShowCareerPitching()
        SetNewStats()
        Dim df As String = ""
        If glEncData.FranchiseID > 0 Then
            df = " - " & glEncFranchise(glEncData.FranchiseID).Name
        End If
        AddGridTBNew(glSeasonW.g_EncStats, glData.Encname & " Career Pitching" & fGetRP() & df, Brushes.Black, 0, 0, "CBF", 20, 1, 99)
        Dim g As New Grid
        glSeasonW.g_EncStats.Children.Add(g)
        Grid.SetRow(g, 1)
        SetGrid(g, 42, 27, glSeasonW.ActualHeight / 47, "13111111111111111111111111111111111111111111111111111111111111")
        g.Width = glSeasonW.ActualWidth * 0.98
        g.HorizontalAlignment = HorizontalAlignment.Center
        Dim s() As String = Split("*Pitcher*W*L*W-L%*ERA*G*GS*GF*CG*SHO*SV*IP*H*R*ER*HR*BB*IBB*SO*HBP*BK*WP*BF*WHIP*K/BB*K/9", "*")

        g.ColumnDefinitions(0).Width = New GridLength(1, GridUnitType.Auto)
        g.ColumnDefinitions(1).Width = New GridLength(1, GridUnitType.Auto)
        ' Header numbers use i - 2 to match stat j in column j + 2. ERA is s(5) and gets 3.
        For i = 0 To UBound(s)
            If i = 1 Then
                AddGridTBNew(g, s(i), Brushes.Black, 0, i, "LB")
            Else
                AddGridTBNew(g, s(i), Brushes.Black, 0, i, "RB", , , , 16, i - 2)
            End If
        Next
        For i = glEncData.StatStart To glEncData.StatStop
            Dim bd As c_EncStats = glEncStatsP_P(glEncStatsSort(i))
            If glEncFilter.Franchise > 0 Then
                bd = glEncStatsPT_P(glEncStatsSort(i))
            End If
            With bd
                Dim index As Integer = i - glEncData.StatStart
                If glEncyclopedia.RealStats And Not glEncyclopedia.Playoff Then
                    index *= 2
                End If
                Dim c As String = " " & Trim(glEncUID(.UID).sName)
                c &= ", " & glEncUID(.UID).cName
                If glEncyclopedia.RealStats And Not glEncyclopedia.Playoff Then
                    AddGridTB(g, i & ". ", Brushes.Black, index + 1, 0, "R", 12, 2)
                    AddGridTB(g, c, Brushes.Black, index + 1, 1, "L", 12, 2)
                Else
                    AddGridTB(g, i & ". ", Brushes.Black, index + 1, 0, "R", 12)
                    AddGridTB(g, c, Brushes.Black, index + 1, 1, "L", 12)
                End If
                ' The formats match season pitching: three decimals for W-L%, thirds-to-tenths
                ' innings for IP, and two decimals for ERA, WHIP, K/BB and K/9. Only the column
                ' offset differs.
                For j = 0 To 24
                    Dim cr As String = ""
                    If j = glEncFilter.Sort Then
                        cr = "B"
                    End If
                    Dim f As String = Format(.ReplayStats(j))
                    Select Case j
                        Case 2
                            f = Format(.ReplayStats(j), "###.000")
                        Case 10
                            Dim l As Integer = Int((.ReplayStats(j)) / 3)
                            Dim dif As Integer = CInt(.ReplayStats(j) - l * 3)
                            f = Format(l + dif / 10, "###0.0")
                        Case 3, 22 To 24
                            f = Format(.ReplayStats(j), "#0.00")
                    End Select
                    AddGridTB(g, f, Brushes.Black, index + 1, j + 2, "R" & cr)
                Next
                If glEncyclopedia.RealStats And Not glEncyclopedia.Playoff Then
                    For j = 0 To 24

                        Dim f As String = Format(.RealStats(j))
                        Select Case j
                            Case 2
                                f = Format(.RealStats(j), "###.000")
                            Case 10
                                Dim l As Integer = Int((.RealStats(j)) / 3)
                                Dim dif As Integer = CInt(.RealStats(j) - l * 3)
                                f = Format(l + dif / 10, "###0.0")
                            Case 3, 22 To 24
                                f = Format(.RealStats(j), "#0.00")
                        End Select
                        AddGridTB(g, f, Brushes.Black, index + 2, j + 2, "R" & "I", 11)
                    Next
                End If
                g.Children.Add(AddBatterBorder(index + 1, .UID))
            End With
        Next
        AddStatFooter()
    End Sub

    ''' <summary>
    ''' Draws career fielding from glEncStatsP_F. In this routine glEncFilter.Pos is used only to
    ''' label the title with the position.
    ''' </summary>
    Public Sub ShowCareerFielding()
        SetNewStats()
        Dim s As String
        Dim stit As String = glData.Encname & " Career Fielding" & fGetRP()
        If glEncFilter.Pos > 0 Then
            Dim spos() As String = Split("  Pitcher*  Catcher*  1st Base*  2nd Base*  3rd Base*  Shortstop*  Left Field*  Center Field*  Right Field", "*")
            stit &= " (" & Trim(spos(glEncFilter.Pos - 1)) & ")"
        End If
        AddGridTBNew(glSeasonW.g_EncStats, stit, Brushes.Black, 0, 0, "CBF", 20, 1, 99)
        Dim g As New Grid
        glSeasonW.g_EncStats.Children.Add(g)
        Grid.SetRow(g, 1)
        SetGrid(g, 42, 17, glSeasonW.ActualHeight / 47, "13111111111111111111111111111111111111111111111111111111111111")
        g.Width = glSeasonW.ActualWidth * 0.7

        g.ColumnDefinitions(0).Width = New GridLength(1, GridUnitType.Auto)
        g.ColumnDefinitions(1).Width = New GridLength(1, GridUnitType.Auto)
        g.HorizontalAlignment = HorizontalAlignment.Center
        ' Header numbers use i - 2, so FP is s(11) and gets 9, the default fielding sort.
        Dim s1() As String = Split("*Fielder*G*GS*INN*PO*A*E*TC*DP*PB*FP*RF9*RFg*SB*CS*PKO", "*")
        For i = 0 To UBound(s1)
            If i = 1 Then
                AddGridTBNew(g, s1(i), Brushes.Black, 0, i, "LB")
            Else
                AddGridTBNew(g, s1(i), Brushes.Black, 0, i, "RB", , , , 17, i - 2)
            End If
        Next
        For i = glEncData.StatStart To glEncData.StatStop
            Dim es As c_EncStats = glEncStatsP_F(glEncStatsSort(i))
            With es
                Dim index As Integer = i - glEncData.StatStart
                If glEncyclopedia.RealStats And Not glEncyclopedia.Playoff Then
                    index *= 2
                End If
                s = " " & Trim(glEncUID(.UID).sName)
                s &= ", " & glEncUID(.UID).cName
                If glEncyclopedia.RealStats And Not glEncyclopedia.Playoff Then
                    AddGridTB(g, i & ". ", Brushes.Black, index + 1, 0, "R", 12, 2)
                    AddGridTB(g, s, Brushes.Black, index + 1, 1, "L", 12, 2)
                Else
                    AddGridTB(g, i & ". ", Brushes.Black, index + 1, 0, "R", 12)
                    AddGridTB(g, s, Brushes.Black, index + 1, 1, "L", 12)
                End If
                ' The formats match season fielding, with stat j in column j + 2.
                For j = 0 To 14
                    Dim cr As String = ""
                    If j = glEncFilter.Sort Then
                        cr = "B"
                    End If
                    Dim f As String = Format(.ReplayStats(j))
                    Select Case j
                        Case 2
                            Dim l As Integer = Int((.ReplayStats(j)) / 3)
                            Dim dif As Integer = CInt(.ReplayStats(j) - l * 3)
                            f = Format(l + dif / 10, "###0")
                        Case 9
                            f = Format(.ReplayStats(j), "#0.000")
                        Case 10 To 11
                            f = Format(.ReplayStats(j), "#0.00")
                    End Select
                    AddGridTB(g, f, Brushes.Black, index + 1, j + 2, "R" & cr)
                Next
                If glEncyclopedia.RealStats And Not glEncyclopedia.Playoff Then
                    For j = 0 To 14
                        Dim f As String = Format(.RealStats(j))
                        Select Case j
                            Case 2
                                f = Format(.RealStats(j), "####0")
                            Case 9
                                f = Format(.RealStats(j), "#0.000")
                            Case 10 To 11
                                f = Format(.RealStats(j), "#0.00")
                        End Select
                        AddGridTB(g, f, Brushes.Black, index + 2, j + 2, "R" & "I", 11)
                    Next
                End If
                g.Children.Add(AddBatterBorder(index + 1, .UID))
            End With
        Next
        AddStatFooter()
    End Sub
    ''' <summary>
    ''' All sort handlers follow one order. They mark the event handled so enclosing elements do not
    ''' react, and leave at once when fBlock returns True. They then read the clicked header's Tag
    ''' through Val, so a non-numeric tag gives sort 0. Finally they show the wait cursor, call
    ''' PageFlip, rebuild the stats for the new sort, redraw, and clear the cursor after the Show
    ''' routine returns.
    ''' </summary>
    Public Sub FranchiseBatSort_Click(sender As Object, e As MouseButtonEventArgs)
        e.Handled = True
        If fBlock() Then
            Exit Sub
        End If
        glEncFilter.Sort = Val(CType(sender, FrameworkElement).Tag)
        Mouse.OverrideCursor = Cursors.Wait
        PageFlip()
        GetFranchiseBatterStats()
        ShowFranchiseCareerBatting()
        Mouse.OverrideCursor = Nothing
    End Sub
    ''' <summary>
    ''' Re-sorts and redraws franchise batting by season.
    ''' </summary>
    Public Sub FranchiseSeasonBatSort_Click(sender As Object, e As MouseButtonEventArgs)
        e.Handled = True
        If fBlock() Then
            Exit Sub
        End If
        glEncFilter.Sort = Val(CType(sender, FrameworkElement).Tag)
        Mouse.OverrideCursor = Cursors.Wait
        PageFlip()
        GetFranchiseBatterSeasonStats()
        ShowFranchiseSeasonBatting()
        Mouse.OverrideCursor = Nothing
    End Sub
    ''' <summary>
    ''' Re-sorts and redraws career franchise pitching.
    ''' </summary>
    Public Sub FranchisePitchSort_Click(sender As Object, e As MouseButtonEventArgs)
        e.Handled = True
        If fBlock() Then
            Exit Sub
        End If
        glEncFilter.Sort = Val(CType(sender, FrameworkElement).Tag)
        Mouse.OverrideCursor = Cursors.Wait
        PageFlip()
        GetFranchisePitcherStats()
        ShowFranchiseCareerPitching()
        Mouse.OverrideCursor = Nothing
    End Sub
    ''' <summary>
    ''' Re-sorts and redraws franchise pitching by season.
    ''' </summary>
    Public Sub FranchiseSeasonPitchSort_Click(sender As Object, e As MouseButtonEventArgs)
        e.Handled = True
        If fBlock() Then
            Exit Sub
        End If
        glEncFilter.Sort = Val(CType(sender, FrameworkElement).Tag)
        Mouse.OverrideCursor = Cursors.Wait
        PageFlip()
        GetFranchisePitcherSeasonStats()
        ShowFranchiseSeasonPitching()
        Mouse.OverrideCursor = Nothing
    End Sub
    ''' <summary>
    ''' Re-sorts career batting and redraws it through ShowCareerBatting.
    ''' </summary>
    Public Sub BatSort_Click(sender As Object, e As MouseButtonEventArgs)
        e.Handled = True
        If fBlock() Then
            Exit Sub
        End If
        glEncFilter.Sort = Val(CType(sender, FrameworkElement).Tag)
        Mouse.OverrideCursor = Cursors.Wait
        PageFlip()
        ' The team-scoped builder is chosen by the same glEncFilter.Franchise test that
        ' ShowCareerBatting uses to pick glEncStatsPT_B.
        If glEncFilter.Franchise > 0 Then
            GetBatterStatsTeam()
        Else
            GetBatterStats()

        End If
        ShowCareerBatting()
        Mouse.OverrideCursor = Nothing
    End Sub
    ''' <summary>
    ''' Re-sorts career pitching and redraws it through ShowCareerPitching.
    ''' </summary>
    Public Sub PitchSort_Click(sender As Object, e As MouseButtonEventArgs)
        e.Handled = True
        If fBlock() Then
            Exit Sub
        End If
        glEncFilter.Sort = Val(CType(sender, FrameworkElement).Tag)
        Mouse.OverrideCursor = Cursors.Wait
        PageFlip()
        ' The builder is chosen by glEncData.FranchiseID: 0 selects the all-players builder, and
        ' any other value selects the team builder.
        If glEncData.FranchiseID = 0 Then
            GetPitcherStats()
        Else
            GetPitcherStatsTeam()
        End If
        ShowCareerPitching()
        Mouse.OverrideCursor = Nothing
    End Sub
    ''' <summary>
    ''' Re-sorts and redraws career fielding, keeping the current position filter in glEncFilter.
    ''' </summary>
    Public Sub FieldSort_Click(sender As Object, e As MouseButtonEventArgs)
        e.Handled = True
        If fBlock() Then
            Exit Sub
        End If
        glEncFilter.Sort = Val(CType(sender, FrameworkElement).Tag)
        Mouse.OverrideCursor = Cursors.Wait
        PageFlip()
        GetFielderStats()
        ShowCareerFielding()
        Mouse.OverrideCursor = Nothing
    End Sub
    ''' <summary>
    ''' Re-sorts and redraws batting by season.
    ''' </summary>
    Public Sub BatSortS_Click(sender As Object, e As MouseButtonEventArgs)
        e.Handled = True
        If fBlock() Then
            Exit Sub
        End If
        glEncFilter.Sort = Val(CType(sender, FrameworkElement).Tag)
        Mouse.OverrideCursor = Cursors.Wait
        PageFlip()
        GetBatterStatsSeason()
        ShowSeasonBatting()
        Mouse.OverrideCursor = Nothing
    End Sub
    ''' <summary>
    ''' Re-sorts and redraws pitching by season.
    ''' </summary>
    Public Sub PitchSortS_Click(sender As Object, e As MouseButtonEventArgs)
        e.Handled = True
        If fBlock() Then
            Exit Sub
        End If
        glEncFilter.Sort = Val(CType(sender, FrameworkElement).Tag)
        Mouse.OverrideCursor = Cursors.Wait
        PageFlip()
        GetPitcherStatsSeason()
        ShowSeasonPitching()
        Mouse.OverrideCursor = Nothing
    End Sub
    ''' <summary>
    ''' Re-sorts and redraws fielding by season.
    ''' </summary>
    Public Sub FieldSortS_Click(sender As Object, e As MouseButtonEventArgs)
        e.Handled = True
        If fBlock() Then
            Exit Sub
        End If
        glEncFilter.Sort = Val(CType(sender, FrameworkElement).Tag)
        Mouse.OverrideCursor = Cursors.Wait
        PageFlip()
        GetFielderStatsSeason()
        ShowSeasonFielding()
        Mouse.OverrideCursor = Nothing
    End Sub
    ''' <summary>
    ''' Makes the clickable overlay for one entry. It spans 99 columns, which covers every table
    ''' here (the widest uses 29). Its bottom edge draws the row separator. In paired mode it also
    ''' spans two rows, so a click on either the replay line or the real line opens the player.
    ''' </summary>
    Public Function AddBatterBorder(iRow As Integer, UID As Integer) As Border

        Dim b As New Border
        b.BorderBrush = Brushes.DarkGray
        b.BorderThickness = New Thickness(0, 0, 0, GetThickness(1))
        b.Background = Brushes.Transparent
        b.VerticalAlignment = VerticalAlignment.Stretch
        b.HorizontalAlignment = HorizontalAlignment.Stretch
        Grid.SetRow(b, iRow)
        Grid.SetColumnSpan(b, 99)
        If glEncyclopedia.RealStats And Not glEncyclopedia.Playoff Then
            Grid.SetRowSpan(b, 2)
        End If
        AddHandler b.MouseDown, AddressOf StatPlayer_Click
        b.Tag = UID
        b.Cursor = Cursors.Hand
        Return b
    End Function
    ''' <summary>
    ''' Works like AddBatterBorder, but the click goes to StatFranchise_Click, and the Tag holds the
    ''' franchise number passed in as UID.
    ''' </summary>
    Public Function AddFranchiseBorder(iRow As Integer, UID As Integer) As Border
        Dim b As New Border
        b.BorderBrush = Brushes.DarkGray
        b.BorderThickness = New Thickness(0, 0, 0, GetThickness(1))
        b.Background = Brushes.Transparent
        b.VerticalAlignment = VerticalAlignment.Stretch
        b.HorizontalAlignment = HorizontalAlignment.Stretch
        Grid.SetRow(b, iRow)
        Grid.SetColumnSpan(b, 99)
        If glEncyclopedia.RealStats And Not glEncyclopedia.Playoff Then
            Grid.SetRowSpan(b, 2)
        End If
        AddHandler b.MouseDown, AddressOf StatFranchise_Click
        b.Tag = UID
        b.Cursor = Cursors.Hand
        Return b
    End Function
    ''' <summary>
    ''' Runs once per redraw, as the last step of AddStatFooter.
    ''' </summary>
    Public Sub FinaliseShowStats()
        Display_Enc_BookCover.HideShowEnc(6)
        ShowEncMenu()
    End Sub
    ''' <summary>
    ''' A previous-page link appears on every page except one that starts at 1. A next-page link
    ''' appears while StatStop is below the last index. For example, with Count 95 and 40 rows per
    ''' page, the pages are 1-40, 41-80 and 81-94; the last page ends at 94 = Count - 1, so it has
    ''' no next link.
    ''' </summary>
    Public Sub AddStatFooter()
        If glEncData.StatStart <> 1 Then
            glSeasonW.g_EncStats.Children.Add(AddMenuLink(1, "<PREV PAGE", "", 0))
        End If
        If glEncData.StatStop < glEncStatsSort.Count - 1 Then
            glSeasonW.g_EncStats.Children.Add(AddMenuLink(2, "NEXT PAGE>", "", 1))
        End If
        FinaliseShowStats()
    End Sub

    ''' <summary>
    ''' Builds a text link placed in row iRow (0 by default), next to the title. Column 0 aligns
    ''' left and any other column aligns right. iLink 1 to 4 chooses the handler, and any other
    ''' value gives text with no click action. The handler is attached to the TextBlock, so only the
    ''' text itself responds.
    ''' </summary>
    Public Function AddMenuLink(iLink As Integer, Text As String, sTag As String, iCol As Integer, Optional iRow As Integer = 0) As Border
        Dim b As New Border
        Dim t As New TextBlock
        t.Foreground = Brushes.Black
        t.Background = Brushes.Transparent
        t.FontSize = GetFontSize(11, False)
        t.Text = Text
        t.TextWrapping = TextWrapping.NoWrap
        t.TextTrimming = TextTrimming.None
        t.VerticalAlignment = VerticalAlignment.Center
        b.Tag = sTag
        t.Tag = sTag
        b.Child = t
        Grid.SetColumn(b, iCol)
        Grid.SetRow(b, iRow)
        b.Margin = New Thickness(GetThickness(4))
        If iCol = 0 Then
            t.TextAlignment = TextAlignment.Left
            b.HorizontalAlignment = HorizontalAlignment.Left
        Else
            b.HorizontalAlignment = HorizontalAlignment.Right
            t.TextAlignment = TextAlignment.Right
        End If
        b.VerticalAlignment = VerticalAlignment.Center
        ' The font is set here from the packaged font folder, and SetFF is then applied at size
        ' 12.
        t.FontFamily = New FontFamily(New Uri("pack://application:,,,/Fonts/"), "./#Swis721 Cn BT")
        SetFF(t, 12)
        Select Case iLink
            Case 1
                ' VB relaxed delegate conversion lets the parameterless StatMinus and StatPlus
                ' serve as MouseDown handlers.
                AddHandler t.MouseDown, AddressOf StatMinus
            Case 2
                AddHandler t.MouseDown, AddressOf StatPlus
            Case 3
                AddHandler t.MouseDown, AddressOf PlayerMinus
            Case 4
                AddHandler t.MouseDown, AddressOf PlayerPlus
        End Select

        t.Cursor = Cursors.Hand
        Return b
    End Function
    ''' <summary>
    ''' Moves the window one page forward: 20 entries in paired mode, otherwise 40. The stop is
    ''' clamped to the last index. For example, with Count 95 and start 41, the start becomes 81 and
    ''' the stop becomes 120, clamped to 94. The next link that calls this exists only while more
    ''' rows remain.
    ''' </summary>
    Public Sub StatPlus()
        If fBlock() Then
            Exit Sub
        End If

        If glEncyclopedia.RealStats And Not glEncyclopedia.Playoff Then
            glEncData.StatStart += 20
            glEncData.StatStop = glEncData.StatStart + 19
        Else
            glEncData.StatStart += 40
            glEncData.StatStop = glEncData.StatStart + 39
        End If
        If glEncData.StatStop > glEncStatsSort.Count - 1 Then
            glEncData.StatStop = glEncStatsSort.Count - 1
        End If
        ReShowStats()
    End Sub
    ''' <summary>
    ''' Redraws the current category from the existing arrays and sort order without rebuilding
    ''' them, then calls PageFlip. Codes 6 and 21 to 29 share season fielding, 3 and 11 to 19 share
    ''' career fielding, and 51 to 56 are the franchise views.
    ''' </summary>
    Public Sub ReShowStats()
        Select Case glEncData.StatCat
            Case 1
                ShowCareerBatting()
            Case 2
                ShowCareerPitching()
            Case 3
                ShowCareerFielding()
            Case 4
                ShowSeasonBatting()
            Case 5
                ShowSeasonPitching()
            Case 6, 21 To 29
                ShowSeasonFielding()
            Case 11 To 19
                ShowCareerFielding()
            Case 51
                ShowFranchiseCareerBatting()
            Case 52
                ShowFranchiseCareerPitching()
            Case 53
                ShowFranchiseSeasonBatting()
            Case 54
                ShowFranchiseSeasonPitching()
            Case 55
                ShowFranchiseRecord()
            Case 56
                ShowFranchiseYBY()
        End Select
        PageFlip()
    End Sub
    ''' <summary>
    ''' Moves the window one page back, using the same page sizes as StatPlus. The stop is clamped
    ''' only at the upper end; the link that calls this is shown only when the start is not 1.
    ''' </summary>
    Public Sub StatMinus()
        If fBlock() Then
            Exit Sub
        End If
        If glEncyclopedia.RealStats And Not glEncyclopedia.Playoff Then
            glEncData.StatStart -= 20
            glEncData.StatStop = glEncData.StatStart + 19
        Else
            glEncData.StatStart -= 40
            glEncData.StatStop = glEncData.StatStart + 39
        End If
        If glEncData.StatStop > glEncStatsSort.Count - 1 Then
            glEncData.StatStop = glEncStatsSort.Count - 1
        End If
        ReShowStats()
    End Sub
    ''' <summary>
    ''' Resets to the first page. Position 0 of glEncStatsSort is never shown because numbering
    ''' starts at 1. With Count 12 the stop becomes 11. With Count 1 the stop becomes 0, so the Show
    ''' loops draw no rows.
    ''' </summary>
    Public Sub SetStartStop()
        Dim st As Integer = 1
        Dim en As Integer = 40
        If glEncyclopedia.RealStats And Not glEncyclopedia.Playoff Then
            en = 20
        End If
        If en > glEncStatsSort.Count - 1 Then
            en = glEncStatsSort.Count - 1
        End If
        glEncData.StatStart = st
        glEncData.StatStop = en
    End Sub
    ''' <summary>
    ''' Opens a category chosen by the Tag code of the clicked menu item. It clears FranchiseID and
    ''' replaces glEncFilter with a new filter, so position, franchise and sort settings from
    ''' earlier views do not carry over. Each case then sets the default sort column, builds the
    ''' stats and draws them.
    ''' </summary>
    Public Sub StatCat_Click(sender As Object, e As MouseButtonEventArgs)
        e.Handled = True
        If fBlock() Then
            Exit Sub
        End If

        Dim i As Integer = Val(CType(sender, FrameworkElement).Tag)
        glEncData.StatCat = i
        glData.FromStats = True
        glEncData.FranchiseID = 0

        Mouse.OverrideCursor = Cursors.Wait

        glEncData.MenuString = "0102"
        PageFlip()
        glEncFilter = New c_EncFilter
        Select Case i
            Case 1
                ' Sort 13 bolds BA in both career and season batting, because their headers shift
                ' by the same offset as the data.
                glEncFilter.Sort = 13
                GetBatterStats()
                ShowCareerBatting()
            Case 2
                ' Sort 3 bolds ERA in both pitching tables.
                glEncFilter.Sort = 3
                GetPitcherStats()
                ShowCareerPitching()
            Case 3
                ' Sort 9 bolds FP in both fielding tables.
                glEncFilter.Sort = 9
                GetFielderStats()
                ShowCareerFielding()
            Case 4
                glEncFilter.Sort = 13
                GetBatterStatsSeason()
                ShowSeasonBatting()
            Case 5
                glEncFilter.Sort = 3
                GetPitcherStatsSeason()
                ShowSeasonPitching()
            Case 6
                glEncFilter.Sort = 9
                GetFielderStatsSeason()
                ShowSeasonFielding()

            Case 11 To 19
                ' Codes 11 to 19 set Pos 1 to 9. For example, 12 gives Pos 2, which the title
                ' shows as "Catcher".
                glEncFilter.Pos = i - 10
                glEncFilter.Sort = 9
                GetFielderStats()
                ShowCareerFielding()
            Case 21 To 29
                ' Codes 21 to 29 do the same for season fielding.
                glEncFilter.Pos = i - 20
                glEncFilter.Sort = 9
                GetFielderStatsSeason()
                ShowSeasonFielding()
            Case 51
                ' In franchise batting, stat 17 is BA. In franchise pitching (cases 52 and 54),
                ' stat 4 is ERA.
                glEncFilter.Sort = 17
                GetFranchiseBatterStats()
                ShowFranchiseCareerBatting()
            Case 52
                glEncFilter.Sort = 4
                GetFranchisePitcherStats()
                ShowFranchiseCareerPitching()
            Case 53
                glEncFilter.Sort = 17
                GetFranchiseBatterSeasonStats()
                ShowFranchiseSeasonBatting()
            Case 54
                glEncFilter.Sort = 4
                GetFranchisePitcherSeasonStats()
                ShowFranchiseSeasonPitching()
            Case 55
                glEncFilter.Sort = 3
                GetFranchiseRecordStats()
                ShowFranchiseRecord()
            Case 56
                glEncFilter.Sort = 2
                GetFranchiseYBYStats()
                ShowFranchiseYBY()

        End Select
        Mouse.OverrideCursor = Nothing
        ShowStatsHelp(False)
    End Sub
    ''' <summary>
    ''' Handles a click on a player row's border. The border Tag holds the UID, which becomes
    ''' glEncData.PlayerID before the player detail is shown.
    ''' </summary>
    Public Sub StatPlayer_Click(sender As Object, e As MouseButtonEventArgs)
        e.Handled = True
        If fBlock() Then
            Exit Sub
        End If
        glEncData.PlayerID = Val(CType(sender, FrameworkElement).Tag)
        ShowPlayerDetailVeryNew(True)
    End Sub
    ''' <summary>
    ''' Handles a click on a franchise row. The Tag becomes glEncData.FranchiseID, and FRR and FRY
    ''' are cleared before the franchise detail and help are shown.
    ''' </summary>
    Public Sub StatFranchise_Click(sender As Object, e As MouseButtonEventArgs)
        e.Handled = True
        If fBlock() Then
            Exit Sub
        End If
        glEncData.FranchiseID = Val(CType(sender, FrameworkElement).Tag)
        glEncData.FRR = False
        glEncData.FRY = False
        ShowFranchiseDetailVeryNew(True)
        ShowFranchiseHelp(False)
    End Sub
End Module
