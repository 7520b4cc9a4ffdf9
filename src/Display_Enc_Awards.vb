' Builds paged award tables in the encyclopedia awards grid, one routine each for batting,
' pitching and fielding awards. Each Show routine resets the outer grid with SetNewAwards, writes
' a title in row 0 and builds an inner grid in row 1 with a header row. It then walks
' glEncStatsSort from glEncData.StatStart to StatStop, writing one row per entry, or two when
' RealStats is on and Playoff is off. AddAwardFooter adds previous and next links whose handlers
' move that page window, and ReShowAwards uses glEncFilter.Sort to pick the routine that redraws
' it. StatStart, StatStop and glEncStatsSort must be set before any Show routine runs.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports System.Windows.Media

Module Display_Enc_Awards
    ''' <summary>
    ''' Resets the outer awards grid before each redraw, so all three Show routines call it first
    ''' and then add their title to its row 0 and their table to its row 1.
    ''' </summary>
    Sub SetNewAwards()
        Display_Enc_WPF.SetGridE(glSeasonW.g_EncAwards, 2, 1, 0, "1", True)
        ' The title row is one thirtieth of the window height; a window 900 high gives a 30 high
        ' title row.
        glSeasonW.g_EncAwards.RowDefinitions(0).Height = New GridLength(glSeasonW.ActualHeight / 30)
        With glSeasonW.g_EncAwards
            .Margin = New Thickness(GetThickness(3), GetThickness(0), GetThickness(3), GetThickness(10))
            .HorizontalAlignment = HorizontalAlignment.Stretch
            .VerticalAlignment = VerticalAlignment.Stretch
            .Width = glSeasonW.ActualWidth * 0.99
            .Height = glSeasonW.ActualHeight
        End With
    End Sub
    ''' <summary>
    ''' Draws one page of batting award winners, taking entries from glEncStatsPY_B in the order
    ''' held by glEncStatsSort.
    ''' </summary>
    Sub ShowAwardsBatting()
        SetNewAwards()
        Dim sText As String = ""
        ' Sort codes 1, 3 and 14 to 16 are the batting awards that ReShowAwards sends here; any
        ' other code leaves the suffix empty, so the title is just the encyclopedia name.
        Select Case glEncFilter.Sort
            Case 1
                sText = " - MVP Batting"
            Case 3
                sText = " - Triple Crown Batting"
            Case 14
                sText = " Leader - Batting Average"
            Case 15
                sText = " Leader - Home Runs"
            Case 16
                sText = " Leader - Runs Batted In"
        End Select
        AddGridTBNew(glSeasonW.g_EncAwards, glData.Encname & sText, Brushes.Black, 0, 0, "CBF", 20, 1, 99)
        Dim gGrid = New Grid
        glSeasonW.g_EncAwards.Children.Add(gGrid)
        Grid.SetRow(gGrid, 1)
        SetGrid(gGrid, 42, 27, glSeasonW.ActualHeight / 47,
                "14121111111111111111111111111111111111111111111111111111111111")
        SetGrid(gGrid, 42, 28, glSeasonW.ActualHeight / 47,
                "18222222222222222222222222222222222222222222222222222222222222")
        gGrid.Width = glSeasonW.ActualWidth * 0.95
        ' Columns 0, 1, 3 and 4 hold the rank, name, league and team text, so they size to their
        ' content; the stat columns keep the widths SetGrid gave them.
        gGrid.ColumnDefinitions(0).Width = New GridLength(1, GridUnitType.Auto)
        gGrid.ColumnDefinitions(1).Width = New GridLength(1, GridUnitType.Auto)
        gGrid.ColumnDefinitions(3).Width = New GridLength(1, GridUnitType.Auto)
        gGrid.ColumnDefinitions(4).Width = New GridLength(1, GridUnitType.Auto)
        gGrid.HorizontalAlignment = HorizontalAlignment.Center
        Dim iLoop As Integer
        ' The leading "*" makes element 0 empty, so each header's index equals its grid column:
        ' the rank column 0 has no header, "Batter" sits in column 1 and the 23 stat headers fill
        ' columns 5 to 27, matching the stat loop below that writes column 5 + J for J from 0 to
        ' 22.
        Dim sHeader As String() = Split("*Batter*Year*Lg*  Team*G*PA*AB*R*H*2B*3B*HR*RBI*SB*CS*BB*SO*BA*OBP*SLG*OPS*TB*GDP*HBP*SH*SF*IBB", "*")
        For iLoop = 0 To UBound(sHeader) Step 1
            Select Case iLoop
                Case 1, 3, 4
                    AddGridTBNew(gGrid, sHeader(iLoop), Brushes.Black, 0, iLoop, "LB", 12, 1, 1)
                Case 2
                    AddGridTBNew(gGrid, sHeader(iLoop), Brushes.Black, 0, iLoop, "CB", 12, 1, 1)
                Case Else
                    AddGridTBNew(gGrid, sHeader(iLoop), Brushes.Black, 0, iLoop, "RB", 12, 1, 1)
            End Select
        Next
        For I As Integer = glEncData.StatStart To glEncData.StatStop
            Dim gStats As c_EncStats = glEncStatsPY_B.Item(glEncStatsSort(I))
            ' Row offset of this entry within the page; with real stats each entry takes two grid
            ' rows, so the offset doubles, e.g. StatStart 21 and I = 23 gives 2, then 4, placing
            ' the entry in rows 5 and 6.
            Dim iCRw As Integer = I - glEncData.StatStart
            If glEncyclopedia.RealStats And Not glEncyclopedia.Playoff Then
                iCRw = iCRw * 2
            End If
            Dim sName As String = " " & Trim(glEncUID(gStats.UID).sName)
            sName = sName & ", " & glEncUID(gStats.UID).cName
            Dim sYears As String = "  " & GetYearTeams(gStats.Year, gStats.UID)
            Dim sConf As String = ""
            ' Scans the player's awards for one whose type equals the current sort code and whose
            ' year equals this stat line's year; the last match wins, and sConf stays empty when
            ' none matches.
            For j As Integer = 0 To glEncUID(gStats.UID).Awards.Count - 1
                If glEncFilter.Sort = glEncUID(gStats.UID).Awards.Item(j).Type Then
                    If gStats.Year = glEncUID(gStats.UID).Awards.Item(j).Year Then
                        sConf = glEncUID(gStats.UID).Awards.Item(j).Conf
                    End If
                End If
            Next
            ' When a real stats row follows, the identity cells span two rows so they sit beside
            ' both the replay and real lines.
            If glEncyclopedia.RealStats And Not glEncyclopedia.Playoff Then
                AddGridTB(gGrid, I & ". ", Brushes.Black, 1 + iCRw, 0, "R", 12, 2, 1)
                AddGridTB(gGrid, sName, Brushes.Black, 1 + iCRw, 1, "L", 12, 2, 1)
                AddGridTB(gGrid, gStats.Year, Brushes.Black, 1 + iCRw, 2, "C", 12, 2, 1)
                AddGridTB(gGrid, sConf, Brushes.Black, 1 + iCRw, 3, "L", 10, 2, 1)
                AddGridTB(gGrid, sYears, Brushes.Black, 1 + iCRw, 4, "L", 10, 2, 1)
            Else
                AddGridTB(gGrid, I & ". ", Brushes.Black, 1 + iCRw, 0, "R", 12, 1, 1)
                AddGridTB(gGrid, sName, Brushes.Black, 1 + iCRw, 1, "L", 12, 1, 1)
                AddGridTB(gGrid, gStats.Year, Brushes.Black, 1 + iCRw, 2, "C", 12, 1, 1)
                AddGridTB(gGrid, sConf, Brushes.Black, 1 + iCRw, 3, "L", 10, 1, 1)
                AddGridTB(gGrid, sYears, Brushes.Black, 1 + iCRw, 4, "L", 10, 1, 1)
            End If
            ' Index J maps to column 5 + J, so J = 7 is HR, J = 8 is RBI and J = 13 is BA; the
            ' cells for the stats behind the current award get the extra B style flag, all three
            ' for the MVP and Triple Crown codes.
            For J As Integer = 0 To 22
                Dim sUL As String = ""
                Select Case glEncFilter.Sort
                    Case 1, 3
                        If J = 13 Then sUL = "B"
                        If J = 7 Then sUL = "B"
                        If J = 8 Then sUL = "B"
                    Case 14
                        If J = 13 Then sUL = "B"
                    Case 15
                        If J = 7 Then sUL = "B"
                    Case 16
                        If J = 8 Then sUL = "B"
                End Select
                ' An empty format string gives default formatting; only indexes 13 to 16 (BA, OBP,
                ' SLG, OPS) are forced to three decimals.
                Dim sValue As String = Format(gStats.ReplayStats(J), "")
                Select Case J
                    Case 13 To 16
                        sValue = Format(gStats.ReplayStats(J), "##.000")
                End Select
                AddGridTB(gGrid, sValue, Brushes.Black, 1 + iCRw, 5 + J, "R" & sUL, 12, 1, 1)
            Next
            If glEncyclopedia.RealStats And Not glEncyclopedia.Playoff Then
                For J As Integer = 0 To 22
                    Dim sUL As String = "I"
                    Select Case glEncFilter.Sort
                        Case 1, 3
                            If J = 13 Then sUL = sUL & "B"
                            If J = 7 Then sUL = sUL & "B"
                            If J = 8 Then sUL = sUL & "B"
                        Case 14
                            If J = 13 Then sUL = sUL & "B"
                        Case 15
                            If J = 7 Then sUL = sUL & "B"
                        Case 16
                            If J = 8 Then sUL = sUL & "B"
                    End Select
                    Dim sValue As String = Format(gStats.RealStats(J), "")
                    Select Case J
                        Case 13 To 16
                            sValue = Format(gStats.RealStats(J), "##.000")
                    End Select
                    AddGridTB(gGrid, sValue, Brushes.Black, 2 + iCRw, 5 + J, "R" & sUL, 11, 1, 1)
                Next
            End If
            ' Adds the element AddBatterBorder builds for this entry's first row, keyed by the
            ' player's UID.
            gGrid.Children.Add(AddBatterBorder(1 + iCRw, gStats.UID))
            gStats = Nothing
        Next
        ' AddAwardFooter must run after the table so the page links and menu reflect the current
        ' StatStart and StatStop.
        AddAwardFooter()
    End Sub
    ''' <summary>
    ''' Draws one page of pitching award winners from glEncStatsPY_P; the row layout and paging
    ''' match the batting routine, but there are 25 stats and the formats differ.
    ''' </summary>
    Sub ShowAwardsPitching()
        SetNewAwards()
        Dim sText As String = ""
        ' Sort codes 2, 4 and 17 to 19 are the pitching awards that ReShowAwards sends here.
        Select Case glEncFilter.Sort
            Case 2
                sText = " - MVP Pitching"
            Case 4
                sText = " - Triple Crown Pitching"
            Case 17
                sText = " Leader - Wins"
            Case 18
                sText = " Leader - Strikeouts"
            Case 19
                sText = " Leader - ERA"
        End Select
        AddGridTBNew(glSeasonW.g_EncAwards, glData.Encname & sText, Brushes.Black, 0, 0, "CBF", 20, 1, 99)
        Dim gGrid = New Grid
        glSeasonW.g_EncAwards.Children.Add(gGrid)
        Grid.SetRow(gGrid, 1)
        SetGrid(gGrid, 42, 27, glSeasonW.ActualHeight / 47,
                "14121111111111111111111111111111111111111111111111111111111111")
        SetGrid(gGrid, 42, 30, glSeasonW.ActualHeight / 47,
                "18232222222222222222222222222222222222222222222222222222222222222222")

        gGrid.Width = glSeasonW.ActualWidth * 0.98
        gGrid.HorizontalAlignment = HorizontalAlignment.Center
        Dim iLoop As Integer
        ' After the empty element 0 and the four identity headers, the 25 stat headers fill
        ' columns 5 to 29, matching J from 0 to 24 in the stat loop.
        Dim sHeader As String() = Split("*Pitcher*Year*Lg*  Team*W*L*W-L%*ERA*G*GS*GF*CG*SHO*SV*IP*H*R*ER*HR*BB*IBB*SO*HBP*BK*WP*BF*WHIP*K/BB*K/9", "*")
        For iLoop = 0 To UBound(sHeader) Step 1
            Select Case iLoop
                Case 1, 3, 4
                    AddGridTBNew(gGrid, sHeader(iLoop), Brushes.Black, 0, iLoop, "LB", 12, 1, 1)
                Case 2
                    AddGridTBNew(gGrid, sHeader(iLoop), Brushes.Black, 0, iLoop, "CB", 12, 1, 1)
                Case Else
                    ' Stat headers also pass 19 and their 1-based stat position to AddGridTBNew,
                    ' e.g. W at iLoop 5 gives 1.
                    AddGridTBNew(gGrid, sHeader(iLoop), Brushes.Black, 0, iLoop, "RB", 12, 1, 1, 19, iLoop - 4)
            End Select
        Next
        gGrid.ColumnDefinitions(0).Width = New GridLength(1, GridUnitType.Auto)
        gGrid.ColumnDefinitions(1).Width = New GridLength(1, GridUnitType.Auto)
        gGrid.ColumnDefinitions(3).Width = New GridLength(1, GridUnitType.Auto)
        gGrid.ColumnDefinitions(4).Width = New GridLength(1, GridUnitType.Auto)
        For I As Integer = glEncData.StatStart To glEncData.StatStop
            Dim gStats As c_EncStats = glEncStatsPY_P.Item(glEncStatsSort(I))
            Dim iCRw As Integer = I - glEncData.StatStart
            If glEncyclopedia.RealStats And Not glEncyclopedia.Playoff Then
                iCRw = iCRw * 2
            End If
            Dim sName As String = " " & Trim(glEncUID(gStats.UID).sName)
            sName = sName & ", " & glEncUID(gStats.UID).cName
            Dim sYears As String = "  " & GetYearTeams(gStats.Year, gStats.UID)
            Dim sConf As String = ""
            For j As Integer = 0 To glEncUID(gStats.UID).Awards.Count - 1
                If glEncFilter.Sort = glEncUID(gStats.UID).Awards.Item(j).Type Then
                    If gStats.Year = glEncUID(gStats.UID).Awards.Item(j).Year Then
                        sConf = glEncUID(gStats.UID).Awards.Item(j).Conf
                    End If
                End If
            Next
            If glEncyclopedia.RealStats And Not glEncyclopedia.Playoff Then
                AddGridTB(gGrid, I & ". ", Brushes.Black, 1 + iCRw, 0, "R", 12, 2, 1)
                AddGridTB(gGrid, sName, Brushes.Black, 1 + iCRw, 1, "L", 12, 2, 1)
                AddGridTB(gGrid, gStats.Year, Brushes.Black, 1 + iCRw, 2, "C", 12, 2, 1)
                AddGridTB(gGrid, sConf, Brushes.Black, 1 + iCRw, 3, "L", 10, 2, 1)
                AddGridTB(gGrid, sYears, Brushes.Black, 1 + iCRw, 4, "L", 10, 2, 1)
            Else
                AddGridTB(gGrid, I & ". ", Brushes.Black, 1 + iCRw, 0, "R", 12, 1, 1)
                AddGridTB(gGrid, sName, Brushes.Black, 1 + iCRw, 1, "L", 12, 1, 1)
                AddGridTB(gGrid, gStats.Year, Brushes.Black, 1 + iCRw, 2, "C", 12, 1, 1)
                AddGridTB(gGrid, sConf, Brushes.Black, 1 + iCRw, 3, "L", 10, 1, 1)
                AddGridTB(gGrid, sYears, Brushes.Black, 1 + iCRw, 4, "L", 10, 1, 1)
            End If
            ' Bold cells follow the award: J = 0 is W, J = 3 is ERA and J = 17 is SO, and the MVP
            ' and Triple Crown codes mark all three.
            For J As Integer = 0 To 24
                Dim sUL As String = ""
                Select Case glEncFilter.Sort
                    Case 2, 4
                        If J = 0 Then sUL = "B"
                        If J = 17 Then sUL = "B"
                        If J = 3 Then sUL = "B"
                    Case 17
                        If J = 0 Then sUL = "B"
                    Case 18
                        If J = 17 Then sUL = "B"
                    Case 19
                        If J = 3 Then sUL = "B"
                End Select
                Dim sValue As String = Format(gStats.ReplayStats(J), "")
                Select Case J
                    ' Index 2 is W-L% and gets three decimals; index 3 (ERA) and 22 to 24 (WHIP,
                    ' K/BB, K/9) get two.
                    Case 2
                        sValue = Format(gStats.ReplayStats(J), "##.000")
                    ' Index 10 (IP) is held as outs and shown as whole innings plus leftover outs
                    ' after the point, e.g. 200 outs gives Int(66.67) = 66 and 200 - 198 = 2,
                    ' displayed as 66.2.
                    Case 10
                        Dim iWh As Integer = Int(gStats.ReplayStats(J) / 3)
                        Dim iLe As Integer = gStats.ReplayStats(J) - (iWh * 3)
                        sValue = Format(iWh + (iLe / 10), "###0.0")
                    Case 3, 22 To 24
                        sValue = Format(gStats.ReplayStats(J), "#0.00")
                End Select
                AddGridTB(gGrid, sValue, Brushes.Black, 1 + iCRw, 5 + J, "R" & sUL, 12, 1, 1)
            Next
            ' Real stats line for the same pitcher, one row lower, with the same column, bold and
            ' number formats as the replay line.
            If glEncyclopedia.RealStats And Not glEncyclopedia.Playoff Then
                For J As Integer = 0 To 24
                    Dim sUL As String = "I"
                    Select Case glEncFilter.Sort
                        Case 2, 4
                            If J = 0 Then sUL = sUL & "B"
                            If J = 17 Then sUL = sUL & "B"
                            If J = 3 Then sUL = sUL & "B"
                        Case 17
                            If J = 0 Then sUL = sUL & "B"
                        Case 18
                            If J = 17 Then sUL = sUL & "B"
                        Case 19
                            If J = 3 Then sUL = sUL & "B"
                    End Select
                    Dim sValue As String = Format(gStats.RealStats(J), "")
                    Select Case J
                        Case 2
                            sValue = Format(gStats.RealStats(J), "###.000")
                        Case 10
                            Dim iWh As Integer = Int(gStats.RealStats(J) / 3)
                            Dim iLe As Integer = gStats.RealStats(J) - (iWh * 3)
                            sValue = Format(iWh + (iLe / 10), "###0.0")
                        Case 3, 22 To 24
                            sValue = Format(gStats.RealStats(J), "#0.00")
                    End Select
                    AddGridTB(gGrid, sValue, Brushes.Black, 2 + iCRw, 5 + J, "R" & sUL, 11, 1, 1)
                Next
            End If
            gGrid.Children.Add(AddBatterBorder(1 + iCRw, gStats.UID))
            gStats = Nothing
        Next
        AddAwardFooter()
    End Sub
    ''' <summary>
    ''' Draws one page of positional MVP winners from glEncStatsPY_F; ReShowAwards sends every sort
    ''' code that is neither batting nor pitching here.
    ''' </summary>
    Sub ShowAwardsFielding()
        SetNewAwards()
        Dim sText As String = glData.Encname & " MVP - "
        Dim sPos As String() = Split("Pitcher*Catcher*1st Base*2nd Base*3rd Base*Shortstop*Left Field*Center Field*Right Field", "*")
        ' Sort codes 5 to 13 index the nine position names, e.g. Sort 7 gives sPos(2), "1st Base";
        ' a code outside that range makes this index fail.
        sText = sText & " (" & Trim(sPos(glEncFilter.Sort - 5)) & ")"
        AddGridTBNew(glSeasonW.g_EncAwards, sText, Brushes.Black, 0, 0, "CBF", 20, 1, 99)
        Dim gGrid = New Grid
        glSeasonW.g_EncAwards.Children.Add(gGrid)
        Grid.SetRow(gGrid, 1)
        SetGrid(gGrid, 42, 27, glSeasonW.ActualHeight / 47,
                "14121111111111111111111111111111111111111111111111111111111111")
        SetGrid(gGrid, 42, 20, glSeasonW.ActualHeight / 47,
                "18232222222222222222222222222222222222222222222222222222222222222222")
        ' The table is narrower than the batting and pitching ones because it has only 15 stat
        ' columns.
        gGrid.Width = glSeasonW.ActualWidth * 0.75
        gGrid.HorizontalAlignment = HorizontalAlignment.Center
        Dim iLoop As Integer
        ' The 15 stat headers fill columns 5 to 19, matching J from 0 to 14 in the stat loops.
        Dim sHeader As String() = Split("*Fielder*Year*Lg*  Team*G*GS*INN*PO*A*E*TC*DP*PB*FP*RF9*RFg*SB*CS*PKO", "*")
        For iLoop = 0 To UBound(sHeader) Step 1
            Select Case iLoop
                Case 1, 3, 4
                    AddGridTBNew(gGrid, sHeader(iLoop), Brushes.Black, 0, iLoop, "LB", 12, 1, 1)
                Case 2
                    AddGridTBNew(gGrid, sHeader(iLoop), Brushes.Black, 0, iLoop, "CB", 12, 1, 1)
                Case Else
                    ' Fielding stat headers pass 20 and their 1-based stat position to
                    ' AddGridTBNew in the same way the pitching headers pass 19.
                    AddGridTBNew(gGrid, sHeader(iLoop), Brushes.Black, 0, iLoop, "RB", 12, 1, 1, 20, iLoop - 4)
            End Select
        Next
        gGrid.ColumnDefinitions(0).Width = New GridLength(1, GridUnitType.Auto)
        gGrid.ColumnDefinitions(1).Width = New GridLength(1, GridUnitType.Auto)
        gGrid.ColumnDefinitions(3).Width = New GridLength(1, GridUnitType.Auto)
        gGrid.ColumnDefinitions(4).Width = New GridLength(1, GridUnitType.Auto)
        For I As Integer = glEncData.StatStart To glEncData.StatStop
            Dim gStats As c_EncStats = glEncStatsPY_F.Item(glEncStatsSort(I))
            Dim iCRw As Integer = I - glEncData.StatStart
            If glEncyclopedia.RealStats And Not glEncyclopedia.Playoff Then
                iCRw = iCRw * 2
            End If
            Dim sName As String = " " & Trim(glEncUID(gStats.UID).sName)
            sName = sName & ", " & glEncUID(gStats.UID).cName
            Dim sYears As String = "  " & GetYearTeams(gStats.Year, gStats.UID)
            Dim sConf As String = ""
            For j As Integer = 0 To glEncUID(gStats.UID).Awards.Count - 1
                If glEncFilter.Sort = glEncUID(gStats.UID).Awards.Item(j).Type Then
                    If gStats.Year = glEncUID(gStats.UID).Awards.Item(j).Year Then
                        sConf = glEncUID(gStats.UID).Awards.Item(j).Conf
                    End If
                End If
            Next
            If glEncyclopedia.RealStats And Not glEncyclopedia.Playoff Then
                AddGridTB(gGrid, I & ". ", Brushes.Black, 1 + iCRw, 0, "R", 12, 2, 1)
                ' The name cell uses the LM style here, while the batting and pitching tables use
                ' L.
                AddGridTB(gGrid, sName, Brushes.Black, 1 + iCRw, 1, "LM", 12, 2, 1)
                AddGridTB(gGrid, gStats.Year, Brushes.Black, 1 + iCRw, 2, "C", 12, 2, 1)
                AddGridTB(gGrid, sConf, Brushes.Black, 1 + iCRw, 3, "L", 10, 2, 1)
                AddGridTB(gGrid, sYears, Brushes.Black, 1 + iCRw, 4, "L", 10, 2, 1)
            Else
                AddGridTB(gGrid, I & ". ", Brushes.Black, 1 + iCRw, 0, "R", 12, 1, 1)
                AddGridTB(gGrid, sName, Brushes.Black, 1 + iCRw, 1, "LM", 12, 1, 1)
                AddGridTB(gGrid, gStats.Year, Brushes.Black, 1 + iCRw, 2, "C", 12, 1, 1)
                AddGridTB(gGrid, sConf, Brushes.Black, 1 + iCRw, 3, "L", 10, 1, 1)
                AddGridTB(gGrid, sYears, Brushes.Black, 1 + iCRw, 4, "L", 10, 1, 1)
            End If
            For J As Integer = 0 To 14
                Dim sUL As String = ""
                ' The bold flag goes on the stat whose index J equals the sort code itself, not on
                ' a fixed column per award as in the other tables.
                If J = glEncFilter.Sort Then sUL = "B"
                Dim sValue As String = Format(gStats.ReplayStats(J), "")
                Select Case J
                    ' Index 2 (INN) is held as outs and converted as for pitching IP, but the
                    ' "###0" format drops the fraction, so 200 outs shows as 66.
                    Case 2
                        Dim iWh As Integer = Int(gStats.ReplayStats(J) / 3)
                        Dim iLe As Integer = gStats.ReplayStats(J) - (iWh * 3)
                        sValue = Format(iWh + (iLe / 10), "###0")
                    ' Index 9 (FP) gets three decimals and indexes 10 and 11 (RF9, RFg) get two.
                    Case 9
                        sValue = Format(gStats.ReplayStats(J), "#0.000")
                    Case 10, 11
                        sValue = Format(gStats.ReplayStats(J), "#0.00")
                End Select
                AddGridTB(gGrid, sValue, Brushes.Black, 1 + iCRw, 5 + J, "R" & sUL, 12, 1, 1)
            Next
            ' The real fielding line has no bold handling and formats index 2 straight from
            ' RealStats(2) with "####0", with no outs conversion.
            If glEncyclopedia.RealStats And Not glEncyclopedia.Playoff Then
                For J As Integer = 0 To 14
                    Dim sUL As String = "I"
                    Dim sValue As String = Format(gStats.RealStats(J), "")
                    Select Case J
                        Case 2
                            sValue = Format(gStats.RealStats(J), "####0")
                        Case 9
                            sValue = Format(gStats.RealStats(J), "#0.000")
                        Case 10, 11
                            sValue = Format(gStats.RealStats(J), "#0.00")
                    End Select
                    AddGridTB(gGrid, sValue, Brushes.Black, 2 + iCRw, 5 + J, "R" & sUL, 11, 1, 1)
                Next
            End If
            gGrid.Children.Add(AddBatterBorder(1 + iCRw, gStats.UID))
            gStats = Nothing
        Next
        AddAwardFooter()
    End Sub
    ''' <summary>
    ''' Runs at the end of every Show routine through AddAwardFooter, calling HideShowEnc(15) and
    ''' setting the menu string before ShowEncMenu builds the menu.
    ''' </summary>
    Sub FinaliseShowAwards()
        HideShowEnc(15)
        glEncData.MenuString = "0102"
        ShowEncMenu()
    End Sub
    Sub AddAwardFooter()
        ' Page positions start at 1, so the previous link appears on every page except the one
        ' that starts there.
        If glEncData.StatStart <> 1 Then
            ' Both links go into row 0 of the outer grid, the title row, with previous in column 0
            ' and next in column 1.
            glSeasonW.g_EncAwards.Children.Add(AddAwardMenuLink(1, "<PREV PAGE", "", 0))
        End If
        ' The last valid position is Count - 1, so the next link appears only while entries remain
        ' past StatStop.
        If glEncData.StatStop < glEncStatsSort.Count - 1 Then
            glSeasonW.g_EncAwards.Children.Add(AddAwardMenuLink(2, "NEXT PAGE>", "", 1))
        End If
        FinaliseShowAwards()
    End Sub
    ''' <summary>
    ''' Builds a clickable text link inside a Border placed at iCol and iRow; column 0 aligns left
    ''' and any other column aligns right, so the two footer links sit at opposite edges.
    ''' </summary>
    Function AddAwardMenuLink(iLink As Integer, Text As String, sTag As String, iCol As Integer, Optional iRow As Integer = 0) As Border
        Dim aBorder As Border = New Border()
        Dim aText = New TextBlock
        aText.Foreground = Brushes.Black
        aText.Background = Brushes.Transparent
        aText.FontSize = GetFontSize(11)
        aText.Text = Text
        aText.TextWrapping = TextWrapping.NoWrap
        aText.TextTrimming = TextTrimming.None
        aText.VerticalAlignment = VerticalAlignment.Center
        aBorder.Tag = sTag
        aText.Tag = sTag
        aBorder.Child = aText
        Grid.SetColumn(aBorder, iCol)
        Grid.SetRow(aBorder, iRow)
        aBorder.Margin = New Thickness(GetThickness(4))
        If iCol = 0 Then
            aText.TextAlignment = TextAlignment.Left
            aBorder.HorizontalAlignment = HorizontalAlignment.Left
        Else
            aBorder.HorizontalAlignment = HorizontalAlignment.Right
            aText.TextAlignment = TextAlignment.Right
        End If
        aBorder.VerticalAlignment = VerticalAlignment.Center
        aText.FontFamily = New FontFamily(New Uri("pack://application:,,,/Fonts/"), "./#Swis721 Cn BT")
        SetFF(aText, 12)
        ' Link 1 pages back and link 2 pages forward; any other value gives a link with no
        ' handler.
        Select Case iLink
            Case 1
                AddHandler aText.MouseDown, AddressOf AwardMinus
            Case 2
                AddHandler aText.MouseDown, AddressOf AwardPlus
        End Select
        aText.Cursor = Cursors.Hand
        Return aBorder
    End Function
    ''' <summary>
    ''' Moves the window forward one page: 20 entries when each entry takes two rows, else 40, so
    ''' each page fills 40 grid rows either way; attached to MouseDown by relaxed delegate
    ''' conversion, so it takes no arguments.
    ''' </summary>
    Sub AwardPlus()
        ' Leaves without paging whenever fBlock returns True.
        If fBlock() = True Then Exit Sub
        If glEncyclopedia.RealStats And Not glEncyclopedia.Playoff Then
            glEncData.StatStart += 20
            glEncData.StatStop = glEncData.StatStart + 19
        Else
            glEncData.StatStart += 40
            glEncData.StatStop = glEncData.StatStart + 39
        End If
        ' Clamps the end of the last page, e.g. 55 sorted items with StatStart 41 gives 80, cut
        ' back to 54.
        If glEncData.StatStop > glEncStatsSort.Count - 1 Then glEncData.StatStop = glEncStatsSort.Count - 1
        ReShowAwards()
    End Sub

    ''' <summary>
    ''' Moves the window back one page by the same page size; the previous link only appears when
    ''' StatStart is not 1, so from 41 this returns to 1.
    ''' </summary>
    Sub AwardMinus()
        If fBlock() = True Then Exit Sub
        If glEncyclopedia.RealStats And Not glEncyclopedia.Playoff Then
            glEncData.StatStart -= 20
            glEncData.StatStop = glEncData.StatStart + 19
        Else
            glEncData.StatStart -= 40
            glEncData.StatStop = glEncData.StatStart + 39
        End If
        ' Clamps StatStop to the last valid position in the same way AwardPlus does.
        If glEncData.StatStop > glEncStatsSort.Count - 1 Then glEncData.StatStop = glEncStatsSort.Count - 1
        ReShowAwards()
    End Sub

    ''' <summary>
    ''' Redraws the current page with the routine matching the award sort code, using the same code
    ''' groups as the title selections, then calls PageFlip.
    ''' </summary>
    Sub ReShowAwards()
        Select Case glEncFilter.Sort
            Case 1, 3, 14 To 16
                ShowAwardsBatting()
            Case 2, 4, 17 To 19
                ShowAwardsPitching()
            Case Else
                ShowAwardsFielding()
        End Select
        PageFlip()
    End Sub

End Module
