' Builds the two WPF grids for a finished or running series: a header with a title line, buttons,
' logos and a linescore, and a batting and pitching box score for both teams. Both functions read
' the global series arrays glSeriesR, glSeriesB and glSeriesP, plus glGA(glData.RTSGame) for the
' two team ids. Row heights and column widths scale with glSeasonW's current ActualHeight and
' ActualWidth. The window should therefore be laid out before either function is called, or the
' sizes come out as zero. GetFontSize, AddGridTB, AddTB and the other helpers only place cells;
' the layout choices are all made here.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Media
Imports System.Windows.Media.Imaging

Module Display_Boxscore_Series
    ''' <summary>
    ''' Evaluated once when the module is first used, so these sizes do not follow later changes to
    ''' the font setting.
    ''' </summary>
    Dim FVS As Integer = GetFontSize(10)
    Dim FS As Integer = GetFontSize(11)
    Dim FL As Integer = GetFontSize(14)

    ''' <summary>
    ''' Per team, emits a batting block, a totals row and a blank row, then a pitching block, a
    ''' totals row and a blank row. Rows are appended one at a time, and each cell targets
    ''' RowDefinitions.Count - 1, so cells always land on the row just added.
    ''' </summary>
    Public Function GetSeries() As Grid
        Dim ed As Integer
        Dim fv As Single
        Dim sv As String
        Dim sa() As String
        Dim sx As String
        Dim Chk As Integer
        Dim pid As Integer

        GetSeries = New Grid
        DockPanel.SetDock(GetSeries, Dock.Top)
        GetSeries.VerticalAlignment = VerticalAlignment.Top
        GetSeries.Background = New SolidColorBrush(Colors.White)
        GetSeries.MaxWidth = 1024

        ' Makes 15 columns: the name column is four times as wide as each stat column. That covers
        ' 12 batting stats plus a two-column position field, or 14 pitching stats.
        For L0 As Integer = 0 To 14
            Dim ColDef As New ColumnDefinition()
            If L0 = 0 Then
                ColDef.Width = New GridLength(4, GridUnitType.Star)
            Else
                ColDef.Width = New GridLength(1, GridUnitType.Star)
            End If
            GetSeries.ColumnDefinitions.Add(ColDef)
        Next

        ' L0 is the team slot in the game record: 0 and 1 are the two sides. The same value also
        ' selects that team's totals row further down.
        For L0 As Integer = 0 To 1
            Dim tmId As Integer = glGA(glData.RTSGame).Team(L0).id
            AddGridRow(GetSeries, CInt(glSeasonW.ActualHeight / 40))
            AddTeamBorder(GetSeries, GetSeries.RowDefinitions.Count - 1, 0, L0)
            ' The team name spans all 15 columns, and the stat labels written next in columns 1
            ' onward lie over it in the same row.
            AddGridTB(GetSeries, fGetNameT(tmId, False), New SolidColorBrush(GetTeamColor(tmId, 1)), GetSeries.RowDefinitions.Count - 1, 0, "BL", 11, 1, 15)

            sa = Split("G*AB*R*H*2B*3B*HR*RBI*BB*SO*SB*AVG", "*")
            For L1 As Integer = 0 To UBound(sa)
                AddGridTB(GetSeries, sa(L1), New SolidColorBrush(GetTeamColor(tmId, 1)), GetSeries.RowDefinitions.Count - 1, L1 + 1, "BR", 11)
            Next
            AddGridTB(GetSeries, "    POS", New SolidColorBrush(GetTeamColor(tmId, 1)), GetSeries.RowDefinitions.Count - 1, 13, "LB", 11, 1, 2)
            ' glSeriesB_S holds row indexes into glSeriesB, starting at 1, so players appear in
            ' that order. Column 3 of a row holds the team id and column 2 holds the player id.
            For L3 As Integer = 1 To UBound(glSeriesB_S)
                If glSeriesB(3, glSeriesB_S(L3)) = tmId Then
                    pid = glSeriesB(2, glSeriesB_S(L3))
                    ' Only players whose column-6 value is positive get a line; others are skipped
                    ' entirely.
                    If glSeriesB(6, glSeriesB_S(L3)) > 0 Then
                        AddGridRow(GetSeries, CInt(glSeasonW.ActualHeight / 40))
                        sv = Trim(glUIDDB(pid).cName) & " " & Trim(glUIDDB(pid).sName)
                        AddGridTB(GetSeries, sv, Brushes.Black, GetSeries.RowDefinitions.Count - 1, 0, "L", 11)
                        ' Lists the glSeriesB columns to show as two-digit pairs, one per header
                        ' above. There are 24 characters, so 12 pairs; "01" becomes column 1, and
                        ' so on up to "24". Changing a header means changing this list in step.
                        sx = "010708091011121314162224"
                        Chk = Len(sx) / 2
                        For L1 As Integer = 1 To Chk
                            fv = Val(Mid(sx, 1 + (L1 - 1) * 2, 2))
                            ' Column 24 is the twelfth pair, matching the AVG header, so it gets
                            ' three decimals with no leading zero (for example .333). Every other
                            ' column is printed as a plain number.
                            If fv = 24 Then
                                AddGridTB(GetSeries, Format(glSeriesB(fv, glSeriesB_S(L3)), "#.000"), Brushes.Black, GetSeries.RowDefinitions.Count - 1, L1, "R", 11)
                            Else
                                AddGridTB(GetSeries, Format(glSeriesB(fv, glSeriesB_S(L3)), ""), Brushes.Black, GetSeries.RowDefinitions.Count - 1, L1, "R", 11)
                            End If
                        Next

                        ' Columns 28 to 34 hold position codes. Each positive code is turned into
                        ' a short name and joined with spaces, and zero codes are left out.
                        sv = ""
                        For L2 As Integer = 28 To 34
                            ed = glSeriesB(L2, glSeriesB_S(L3))
                            If ed > 0 Then
                                sv = sv & fGetFieldPosShort(ed, True) & " "
                            End If
                        Next
                        AddGridTB(GetSeries, "    " & sv, Brushes.Black, GetSeries.RowDefinitions.Count - 1, 13, "L", 11, 1, 2)
                    End If
                End If
            Next

            sv = "Totals"
            AddGridRow(GetSeries, CInt(glSeasonW.ActualHeight / 40))
            AddTeamBorder(GetSeries, GetSeries.RowDefinitions.Count - 1, 0, -1)
            AddGridTB(GetSeries, sv, Brushes.Black, GetSeries.RowDefinitions.Count - 1, 0, "LB", 11)
            ' Totals reuse the same column list. A team's totals live in the glSeriesB row just
            ' past the last indexed player row: UBound(glSeriesB_S) + 1 for team 0 and + 2 for
            ' team 1.
            sx = "010708091011121314162224"
            Chk = Len(sx) / 2
            For L1 As Integer = 1 To Chk
                fv = Val(Mid(sx, 1 + (L1 - 1) * 2, 2))
                If fv = 24 Then
                    AddGridTB(GetSeries, Format(glSeriesB(fv, UBound(glSeriesB_S) + L0 + 1), "#.000"), Brushes.Black, GetSeries.RowDefinitions.Count - 1, L1, "R", 11)
                Else
                    AddGridTB(GetSeries, Format(glSeriesB(fv, UBound(glSeriesB_S) + L0 + 1), ""), Brushes.Black, GetSeries.RowDefinitions.Count - 1, L1, "R", 11)
                End If
            Next

            '-----------------------------------------------------------------------------------------------------------------

            AddGridRow(GetSeries, CInt(glSeasonW.ActualHeight / 40))
            ' The first added row stays empty as a spacer between the batting and pitching blocks.
            ' The second holds the pitching header.
            AddGridRow(GetSeries, CInt(glSeasonW.ActualHeight / 40))
            AddTeamBorder(GetSeries, GetSeries.RowDefinitions.Count - 1, 0, L0)
            AddGridTB(GetSeries, fGetNameT(tmId, False), New SolidColorBrush(GetTeamColor(tmId, 1)), GetSeries.RowDefinitions.Count - 1, 0, "BL", 11, 1, 15)

            sa = Split("W*L*ERA*G*GS*CG*SHO*SV*IP*H*R*ER*BB*SO", "*")
            For L1 As Integer = 0 To UBound(sa)
                AddGridTB(GetSeries, sa(L1), New SolidColorBrush(GetTeamColor(tmId, 1)), GetSeries.RowDefinitions.Count - 1, L1 + 1, "BR", 11)
            Next
            ' Unlike the batting loop, every pitcher of the team gets a line; there is no
            ' positive-value filter.
            For L3 As Integer = 1 To UBound(glSeriesP_S)
                If glSeriesP(3, glSeriesP_S(L3)) = tmId Then
                    pid = glSeriesP(2, glSeriesP_S(L3))
                    AddGridRow(GetSeries, CInt(glSeasonW.ActualHeight / 40))
                    sv = Trim(glUIDDB(pid).cName) & " " & Trim(glUIDDB(pid).sName)
                    AddGridTB(GetSeries, sv, Brushes.Black, GetSeries.RowDefinitions.Count - 1, 0, "L", 11)
                    ' 28 characters give 14 column indexes, one per pitching header. "11" is the
                    ' ninth pair (IP) and "19" is the third (ERA).
                    sx = "0708190121222309111213141516"
                    Chk = Len(sx) / 2
                    For L1 As Integer = 1 To Chk
                        fv = Val(Mid(sx, 1 + (L1 - 1) * 2, 2))
                        ' Innings are stored as outs and shown as whole innings plus leftover
                        ' outs. For example, 20 outs gives Int(20 / 3) = 6 and 20 Mod 3 = 2, so
                        ' the cell reads "6.2".
                        If fv = 11 Then
                            sv = Format(Int(glSeriesP(fv, glSeriesP_S(L3)) / 3), "")
                            sv = sv & "." & Format(glSeriesP(fv, glSeriesP_S(L3)) Mod 3, "")
                            AddGridTB(GetSeries, sv, Brushes.Black, GetSeries.RowDefinitions.Count - 1, L1, "R", 11)
                        ElseIf fv = 19 Then
                            AddGridTB(GetSeries, Format(glSeriesP(fv, glSeriesP_S(L3)), "0.00"), Brushes.Black, GetSeries.RowDefinitions.Count - 1, L1, "R", 11)
                        Else
                            AddGridTB(GetSeries, Format(glSeriesP(fv, glSeriesP_S(L3)), ""), Brushes.Black, GetSeries.RowDefinitions.Count - 1, L1, "R", 11)
                        End If
                    Next
                End If
            Next

            sv = "Totals"
            AddGridRow(GetSeries, CInt(glSeasonW.ActualHeight / 40))
            AddTeamBorder(GetSeries, GetSeries.RowDefinitions.Count - 1, 0, -1)
            AddGridTB(GetSeries, sv, Brushes.Black, GetSeries.RowDefinitions.Count - 1, 0, "LB", 11)
            ' Pitching totals follow the same rule as batting: the glSeriesP row at
            ' UBound(glSeriesP_S) + L0 + 1.
            sx = "0708190121222309111213141516"
            Chk = Len(sx) / 2
            For L1 As Integer = 1 To Chk
                fv = Val(Mid(sx, 1 + (L1 - 1) * 2, 2))
                If fv = 11 Then
                    sv = Format(Int(glSeriesP(fv, UBound(glSeriesP_S) + L0 + 1) / 3), "")
                    sv = sv & "." & Format(glSeriesP(fv, UBound(glSeriesP_S) + L0 + 1) Mod 3, "")
                    AddGridTB(GetSeries, sv, Brushes.Black, GetSeries.RowDefinitions.Count - 1, L1, "R", 11)
                ElseIf fv = 19 Then
                    AddGridTB(GetSeries, Format(glSeriesP(fv, UBound(glSeriesP_S) + L0 + 1), "0.00"), Brushes.Black, GetSeries.RowDefinitions.Count - 1, L1, "R", 11)
                Else
                    AddGridTB(GetSeries, Format(glSeriesP(fv, UBound(glSeriesP_S) + L0 + 1), ""), Brushes.Black, GetSeries.RowDefinitions.Count - 1, L1, "R", 11)
                End If
            Next

            ' A blank row separates the first team's blocks from the second team's.
            AddGridRow(GetSeries, CInt(glSeasonW.ActualHeight / 40))
        Next

        AddGridRow(GetSeries, CInt(glSeasonW.ActualHeight / 40))
    End Function

    ''' <summary>
    ''' The header has 8 rows in 3 columns: logos go in the outer columns and the button bar in the
    ''' wide middle one. The title sits in row 0, the linescore in rows 3 to 6, and the game-by-game
    ''' results in row 7.
    ''' </summary>
    Public Function GetBoxHeaderSeries() As Grid
        GetBoxHeaderSeries = New Grid

        DockPanel.SetDock(GetBoxHeaderSeries, Dock.Top)
        GetBoxHeaderSeries.VerticalAlignment = VerticalAlignment.Top
        GetBoxHeaderSeries.Background = New SolidColorBrush(Colors.White)
        GetBoxHeaderSeries.MaxWidth = 1024

        For L0 As Integer = 0 To 7
            GetBoxHeaderSeries.RowDefinitions.Add(New RowDefinition())
        Next

        For L0 As Integer = 0 To 2
            GetBoxHeaderSeries.ColumnDefinitions.Add(New ColumnDefinition())
        Next
        ' Only the middle column is widened, to five times each outer logo column.
        GetBoxHeaderSeries.ColumnDefinitions(1).Width = New GridLength(5, GridUnitType.Star)
        '----------------------------------------------------------------------
        Dim pgT As New Grid
        pgT.ColumnDefinitions.Add(New ColumnDefinition())
        Grid.SetColumnSpan(pgT, 3)
        GetBoxHeaderSeries.Children.Add(pgT)
        '----------------------------------------------------------------------
        Dim sv As String
        Dim gS(1) As Integer
        ' Rows 21 to 30 of glSeriesR hold the two teams' scores for games 1 to 10. Counting stops
        ' at the first game where both scores add up to zero, so games after a gap are not
        ' counted.
        For L0 As Integer = 1 To 10
            If (glSeriesR(20 + L0, 0) + glSeriesR(20 + L0, 1)) > 0 Then
                If glSeriesR(20 + L0, 0) > glSeriesR(20 + L0, 1) Then
                    gS(0) += 1
                Else
                    gS(1) += 1
                End If
            Else
                Exit For
            End If
        Next
        Dim sv2 As String = ""
        If gS(0) > gS(1) Then
            sv2 = Trim(fGetNameT(glGA(glData.RTSGame).Team(0).id, False))
            ' A flag of 1 in glSeriesR(39, 0) makes the wording "lead" instead of "win". The
            ' leader's count is always written first.
            If glSeriesR(39, 0) = 1 Then
                sv2 = sv2 & " lead series " & Format(gS(0), "") & "-" & Format(gS(1), "")
            Else
                sv2 = sv2 & " win series " & Format(gS(0), "") & "-" & Format(gS(1), "")
            End If
        ElseIf gS(0) < gS(1) Then
            sv2 = Trim(fGetNameT(glGA(glData.RTSGame).Team(1).id, False))
            If glSeriesR(39, 0) = 1 Then
                sv2 = sv2 & " lead series " & Format(gS(1), "") & "-" & Format(gS(0), "")
            Else
                sv2 = sv2 & " win series " & Format(gS(1), "") & "-" & Format(gS(0), "")
            End If
        Else
            sv2 = "Series tied " & Format(gS(1), "") & "-" & Format(gS(0), "")
        End If
        ' The title always names team 0 first, then team 1, whoever leads.
        sv = Trim(fGetNameT(glGA(glData.RTSGame).Team(0).id, False)) & " v " & Trim(fGetNameT(glGA(glData.RTSGame).Team(1).id, False)) & ", " & sv2
        AddTB(pgT, sv, GetFontSize(12), 0, 0, Colors.Black, "CB", 1, 1, 0, fGetMargin(5))
        '----------------------------------------------------------------------
        Dim sp As New StackPanel
        sp.Margin = New Thickness(0, 8, 0, 0)
        Grid.SetRow(sp, 1)
        Grid.SetColumn(sp, 1)
        sp.Orientation = Orientation.Horizontal
        sp.HorizontalAlignment = HorizontalAlignment.Center

        ' Five bordered labels are placed side by side; only the first and last get rounded outer
        ' corners, so the row reads as one segmented bar.
        For L0 As Integer = 1 To 5
            Dim pvT As New Border
            Select Case L0
                Case 1
                    pvT.CornerRadius = New CornerRadius(5, 0, 0, 5)
                Case 5
                    pvT.CornerRadius = New CornerRadius(0, 5, 5, 0)
                Case Else
                    pvT.CornerRadius = New CornerRadius(0)
            End Select
            pvT.BorderThickness = New Thickness(1)
            pvT.BorderBrush = Brushes.Black
            pvT.Margin = New Thickness(1)
            pvT.Height = glSeasonW.ActualHeight / 30
            pvT.Background = New SolidColorBrush(Colors.LightGray)
            pvT.Background.Opacity = 0.25
            ' Each button's Tag is one character of "12987" by position: Box gets "1",
            ' Play-by-play "2", CSV "9", Print "8" and Close "7". BoxClick receives the border, so
            ' reordering the buttons or this string changes what each one sends.
            pvT.Tag = Mid("12987", L0, 1)
            AddHandler pvT.MouseDown, AddressOf BoxClick
            Dim Obj As New TextBlock
            Obj.Foreground = Brushes.Black
            Obj.VerticalAlignment = VerticalAlignment.Center
            Obj.FontSize = FS
            Obj.Padding = New Thickness(8)
            Obj.TextAlignment = TextAlignment.Center
            Select Case L0
                Case 1 : Obj.Text = "Box"
                Case 2 : Obj.Text = "Play-by-play"
                Case 3 : Obj.Text = "CSV"
                Case 4 : Obj.Text = "Print"
                Case 5 : Obj.Text = "Close"
            End Select
            pvT.Child = Obj
            sp.Children.Add(pvT)
        Next
        GetBoxHeaderSeries.Children.Add(sp)
        '----------------------------------------------------------------------

        For L0 As Integer = 0 To 1
            ' A blank logo name skips the image. A file that cannot be loaded shows a message box
            ' with the full path and leaves that side empty.
            Dim tmLogo As String = fGetTeamLogo(glGA(glData.RTSGame).Team(L0).id, "")
            If tmLogo <> "" Then
                Try
                    Dim Img As New Image()
                    Dim bImg As New BitmapImage(New Uri(glUserPath & "pictures\logos\" & tmLogo))
                    Img.Source = bImg
                    Img.Margin = New Thickness(2)
                    Img.MaxHeight = 80
                    ' In VB True converts to -1. So team 1 gets column 0 - (-1) * 2 = 2 and team 0
                    ' gets column 0, putting the logos at the two outer columns.
                    Grid.SetColumn(Img, 0 - (L0 = 1) * 2)
                    Grid.SetRow(Img, 1)
                    Grid.SetRowSpan(Img, 1)
                    GetBoxHeaderSeries.Children.Add(Img)
                Catch
                    MsgBox("Picture file error: " & glUserPath & "pictures\logos\" & tmLogo)
                End Try
            End If
        Next
        '----------------------------------------------------------------------
        Dim pgIP As New Grid
        pgIP.Margin = New Thickness(0, 0, 0, 5)
        Grid.SetRow(pgIP, 3)
        Grid.SetColumn(pgIP, 0)
        Grid.SetColumnSpan(pgIP, 4)
        Grid.SetRowSpan(pgIP, 4)

        For L0 As Integer = 0 To 4
            pgIP.RowDefinitions.Add(New RowDefinition())
        Next
        ' The linescore grid has a wide name column 0, nine inning columns, an extra-innings
        ' column X, and R, H and E in columns 11 to 13. Each width is a fixed fraction of the
        ' window width.
        For L0 As Integer = 0 To 13
            pgIP.ColumnDefinitions.Add(New ColumnDefinition())
            If L0 = 0 Then
                pgIP.ColumnDefinitions(0).Width = New GridLength(glSeasonW.ActualWidth / 30)
            Else
                pgIP.ColumnDefinitions(L0).Width = New GridLength(glSeasonW.ActualWidth / 60)
            End If
        Next
        pgIP.HorizontalAlignment = HorizontalAlignment.Center

        For L0 As Integer = 1 To 9
            AddTB(pgIP, Format(L0, ""), FVS, 0, L0, Colors.Gray, "C")
        Next
        AddTB(pgIP, "X", FVS, 0, 10, Colors.Gray, "C")
        AddTB(pgIP, "R", FVS, 0, 11, Colors.Gray, "C")
        AddTB(pgIP, "H", FVS, 0, 12, Colors.Gray, "C")
        AddTB(pgIP, "E", FVS, 0, 13, Colors.Gray, "C")

        For L0 As Integer = 0 To 13
            AddBorder(pgIP, 1, L0, Colors.Gray, Colors.Transparent, 1, 1, 0.5, "")
            AddBorder(pgIP, 2, L0, Colors.Gray, Colors.Transparent, 1, 1, 0.5, "")
        Next
        ' Starts each team's extra-innings runs at its total runs (glSeriesR(10, team)) and
        ' subtracts innings 1 to 9. For example, 5 total runs with 4 scored in the nine innings
        ' leaves 1 for X.
        Dim iBRHE(1) As Integer
        For L0 As Integer = 0 To 1
            AddTB(pgIP, Trim(glTeamsDB(glGA(glData.RTSGame).Team(L0).id).sName), FS, 1 + L0, 0, Colors.Black, "CB")

            iBRHE(L0) = glSeriesR(10, L0)
            For L1 As Integer = 1 To 9
                AddTB(pgIP, Format(glSeriesR(L1, L0), ""), FS, 1 + L0, L1, Colors.Black, "C")
                iBRHE(L0) -= glSeriesR(L1, L0)
            Next
        Next
        For L0 As Integer = 0 To 1
            ' The X cell is filled for both teams only when either team scored after the ninth.
            ' Otherwise the column stays blank rather than showing zeros.
            If iBRHE(0) + iBRHE(1) > 0 Then
                AddTB(pgIP, Format(iBRHE(L0), ""), FS, 1 + L0, 10, Colors.Black, "C")
            End If
            ' Rows 10, 11 and 12 of glSeriesR are the R, H and E totals per team.
            AddTB(pgIP, Format(glSeriesR(10, L0), ""), FS, 1 + L0, 11, Colors.Black, "C")
            AddTB(pgIP, Format(glSeriesR(11, L0), ""), FS, 1 + L0, 12, Colors.Black, "C")
            AddTB(pgIP, Format(glSeriesR(12, L0), ""), FS, 1 + L0, 13, Colors.Black, "C")
        Next

        '----------------------------------------------------------------------
        Dim Chk As Integer = 1
        ' Builds a comma-separated list of game results such as "ABC: 5-3". Each entry gives the
        ' winner's short name and the winner's score first, reading the same game rows as the
        ' series count above.
        sv2 = ""
        Do While (glSeriesR(20 + Chk, 0) + glSeriesR(20 + Chk, 1)) > 0
            If sv2 <> "" Then
                sv2 += ", "
            End If
            If glSeriesR(20 + Chk, 0) > glSeriesR(20 + Chk, 1) Then
                sv2 += fGetSNameT(glGA(glData.RTSGame).Team(0).id, False)
                sv2 += ": " & Format(glSeriesR(20 + Chk, 0), "") & "-"
                sv2 += Format(glSeriesR(20 + Chk, 1), "")
            Else
                sv2 += fGetSNameT(glGA(glData.RTSGame).Team(1).id, False)
                sv2 += ": " & Format(glSeriesR(20 + Chk, 1), "") & "-"
                sv2 += Format(glSeriesR(20 + Chk, 0), "")
            End If
            Chk += 1
            ' Caps the list at 10 games, matching the rows the series count reads; without this
            ' the loop would run past row 30.
            If Chk = 11 Then Exit Do
        Loop
        Dim pgX As New Grid
        pgX.ColumnDefinitions.Add(New ColumnDefinition())
        Grid.SetRow(pgX, 7)
        Grid.SetColumnSpan(pgX, 3)
        GetBoxHeaderSeries.Children.Add(pgX)
        AddTB(pgX, sv2, FS, 0, 0, Colors.Black, "CB")

        ' The linescore grid is added last; it spans rows 3 to 6, so it does not overlap the
        ' results line in row 7.
        GetBoxHeaderSeries.Children.Add(pgIP)

        Return GetBoxHeaderSeries
    End Function
End Module
