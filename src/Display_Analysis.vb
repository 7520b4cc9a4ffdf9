' Builds the season analysis page inside glSeasonW.g_analysis as four side-by-side columns:
' counting stats, rate stats, a pitcher usage summary and two export buttons. ShowAnalysis clears
' the host grid and fills columns 0 and 1 itself. It then calls ShowPitcherAnalysis for column 2
' and adds the buttons in column 3, so the pitcher grid relies on that earlier clear. Each stat
' row pairs a value from the glTStats* tables, shown under Replay, with one from the fGetStat*
' functions, shown under Real. Both are picked by two-digit index codes read from parallel
' strings, and text cells are placed through AddGridTB, one grid row per stat.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Media

Module Display_Analysis

    Public Sub ShowAnalysis()

        ' Font size shared by every text cell in the left two grids; ShowPitcherAnalysis keeps its
        ' own FS of the same value.
        Dim TrgFS As Integer = 13

        ' A fresh c_Rep instance replaces glRep on every call, before any grid is built.
        glRep = New c_Rep

        Dim t As String
        With glSeasonW.g_analysis
            ' Clearing definitions and children first lets the page be rebuilt on each call
            ' without stacking grids from an earlier run.
            .ColumnDefinitions.Clear()
            .RowDefinitions.Clear()
            .Children.Clear()
            ' Four equal columns host the counting grid (0), rate grid (1), pitcher grid (2) and
            ' button grid (3).
            .ColumnDefinitions.Add(New ColumnDefinition)
            .ColumnDefinitions.Add(New ColumnDefinition)
            .ColumnDefinitions.Add(New ColumnDefinition)
            .ColumnDefinitions.Add(New ColumnDefinition)

            ' The first inner grid gets no Grid.SetColumn call, so it sits in the default column
            ' 0; its five columns are label, Replay, Real, Var and Var%.
            Dim ig As New Grid
            .Children.Add(ig)
            With ig
                .Margin = New Thickness(10)
                .ColumnDefinitions.Add(New ColumnDefinition)
                .ColumnDefinitions.Add(New ColumnDefinition)
                .ColumnDefinitions.Add(New ColumnDefinition)
                .ColumnDefinitions.Add(New ColumnDefinition)
                .ColumnDefinitions.Add(New ColumnDefinition)
                Dim tc() As String
                Dim tc1 As String : Dim tc2 As String
                ' tc, tc1 and tc2 are parallel: label i uses characters 2i+1 and 2i+2 of tc1 as
                ' its glTStatsB index and the same pair of tc2 as its fGetStatB index. For i = 0
                ' (PA) that gives 25 and 18; for i = 16 (SB%) it gives 29 and 24. Adding a stat
                ' means appending to all three in step, each code exactly two digits.
                tc = Split("PA*AB*Runs*Hits*2B*3B*HR*RBI*K*BB*IBB*HBP*SH*SF*SB*CS*SB%", "*")
                tc1 = "2504050607080910141321221920111229"
                tc2 = "1802030405060708121113141516091024"
                .RowDefinitions.Add(New RowDefinition)
                ' r points at the row just added, so every cell placed afterwards lands on the
                ' newest row; the same Count - 1 step repeats before each new row below.
                Dim r As Integer = .RowDefinitions.Count - 1
                AddGridTB(ig, "Batting", Brushes.Black, r, 0, "LB", TrgFS, 1, 1, "", "")
                AddGridTB(ig, "Replay", Brushes.Black, r, 1, "RB", TrgFS, 1, 1, "", "")
                AddGridTB(ig, "Real", Brushes.Black, r, 2, "RB", TrgFS, 1, 1, "", "")
                AddGridTB(ig, "Var", Brushes.Black, r, 3, "RB", TrgFS, 1, 1, "", "")
                AddGridTB(ig, "Var%", Brushes.Black, r, 4, "RB", TrgFS, 1, 1, "", "")
                Dim i As Integer
                Dim et As Single : Dim ets As Single : Dim ev As Single : Dim evr As Single
                ' One grid row per label; UBound is 16 for the 17 batting labels.
                For i = 0 To UBound(tc)
                    .RowDefinitions.Add(New RowDefinition)
                    r = .RowDefinitions.Count - 1
                    ' Odd-numbered stat rows (the 2nd, 4th and so on) get a translucent gray band
                    ' across five columns. The band is added before that row's text so it renders
                    ' beneath it, since later Grid children draw on top.
                    If i Mod 2 = 1 Then
                        Dim abd As New Border
                        With abd
                            .Padding = New Thickness(0)
                            .Margin = New Thickness(0)
                            .Background = New SolidColorBrush(Colors.DarkGray)
                            .BorderThickness = New Thickness(0)
                            .SnapsToDevicePixels = True
                            ' The brush is created just above, so its Opacity can still be set
                            ' here; 0.4 lightens the dark gray into a stripe.
                            .Background.Opacity = 0.4
                        End With
                        Grid.SetRow(abd, r)
                        Grid.SetColumn(abd, 0)
                        Grid.SetColumnSpan(abd, 5)
                        .Children.Add(abd)
                    End If
                    AddGridTB(ig, tc(i), Brushes.Black, r, 0, "L", TrgFS, 1, 1, "", "")

                    ' Val turns the two-digit code into a number, so "04" reads as 4. The value
                    ' comes from row 0 of glTStatsB with the other two indexes fixed at 0.
                    et = glTStatsB(0).Data(Val(Mid(tc1, 1 + (i * 2), 2)), 0, 0)
                    ets = fGetStatB(Val(Mid(tc2, 1 + (i * 2), 2)))
                    ev = (1 - (ets / et)) * 100
                    ' Replay and real values both below 1 are taken as a rate and shown times 100
                    ' with one decimal, so an SB% of 0.725 displays as 72.5. Zero totals on both
                    ' sides also land here and show 0.0.
                    If et < 1 And ets < 1 Then
                        AddGridTB(ig, Format(et * 100, "##0.0"), Brushes.Black, r, 1, "R", TrgFS, 1, 1, "", "")
                        AddGridTB(ig, Format(ets * 100, "##0.0"), Brushes.Black, r, 2, "R", TrgFS, 1, 1, "", "")
                    Else
                        ' Any other value is treated as a count and printed rounded, with
                        ' thousands separators and no decimals.
                        AddGridTB(ig, Format(et, "#,###,##0"), Brushes.Black, r, 1, "R", TrgFS, 1, 1, "", "")
                        AddGridTB(ig, Format(ets, "#,###,##0"), Brushes.Black, r, 2, "R", TrgFS, 1, 1, "", "")
                    End If
                    ' Var is Replay minus Real, so a positive figure means the Replay value is
                    ' higher; 712 against 690 shows 22.
                    AddGridTB(ig, Format(et - ets, "#,###,##0"), Brushes.Black, r, 3, "R", TrgFS, 1, 1, "", "")
                    ' evr is Replay as a whole-number percentage of Real: 690 against 600 gives
                    ' 115. It stays 0 when Real is not positive, which then prints as -100%.
                    evr = 0 : If ets > 0 Then evr = Math.Round((et * 100) / ets, 0)
                    t = ""
                    ' Var% shows the distance from 100: evr 115 prints +15%, evr 92 prints -8%,
                    ' and evr exactly 100 takes the else branch and prints -0%.
                    If evr > 100 Then
                        t = "+" + Format(evr - 100, "") + "%"
                    Else
                        t = "-" + Format(100 - evr, "") + "%"
                    End If
                    AddGridTB(ig, t, Brushes.Black, r, 4, "R", TrgFS, 1, 1, "", "")
                Next
                ' A blank row separates the batting block from the pitching header.
                .RowDefinitions.Add(New RowDefinition)
                r = .RowDefinitions.Count - 1
                AddGridTB(ig, "  ", Brushes.Black, r, 0, "LB", TrgFS, 1, 1, "", "")

                Dim tc3() As String
                Dim tc4 As String : Dim tc5 As String
                ' Pitching uses the same parallel-string scheme: tc4 holds glTStatsP indexes and
                ' tc5 fGetStatP indexes, so IP pairs 11 with 08 and Balk pairs 25 with 17.
                tc3 = Split("IP*ER*SHO*W*SV*CG*WP*Balk", "*")
                tc4 = "1114090310082025"
                tc5 = "0810060107051517"
                .RowDefinitions.Add(New RowDefinition)
                r = .RowDefinitions.Count - 1
                AddGridTB(ig, "Pitching", Brushes.Black, r, 0, "LB", TrgFS, 1, 1, "", "")
                AddGridTB(ig, "Replay", Brushes.Black, r, 1, "RB", TrgFS, 1, 1, "", "")
                AddGridTB(ig, "Real", Brushes.Black, r, 2, "RB", TrgFS, 1, 1, "", "")
                AddGridTB(ig, "Var", Brushes.Black, r, 3, "RB", TrgFS, 1, 1, "", "")
                AddGridTB(ig, "Var%", Brushes.Black, r, 4, "RB", TrgFS, 1, 1, "", "")
                For i = 0 To UBound(tc3)
                    .RowDefinitions.Add(New RowDefinition)
                    r = .RowDefinitions.Count - 1
                    If i Mod 2 = 1 Then
                        Dim abd As New Border
                        With abd
                            .Padding = New Thickness(0)
                            .Margin = New Thickness(0)
                            .Background = New SolidColorBrush(Colors.DarkGray)
                            .BorderThickness = New Thickness(0)
                            .SnapsToDevicePixels = True
                            .Background.Opacity = 0.4
                        End With
                        Grid.SetRow(abd, r)
                        Grid.SetColumn(abd, 0)
                        Grid.SetColumnSpan(abd, 5)
                        .Children.Add(abd)
                    End If
                    AddGridTB(ig, tc3(i), Brushes.Black, r, 0, "L", TrgFS, 1, 1, "", "")

                    ' Values come from glTStatsP and fGetStatP, but the rate test, formatting and
                    ' variance rules that follow are the same as in the batting loop.
                    et = glTStatsP(0).Data(Val(Mid(tc4, 1 + (i * 2), 2)), 0, 0)
                    ets = fGetStatP(Val(Mid(tc5, 1 + (i * 2), 2)))
                    ev = (1 - (ets / et)) * 100
                    If et < 1 And ets < 1 Then
                        AddGridTB(ig, Format(et * 100, "##0.0"), Brushes.Black, r, 1, "R", TrgFS, 1, 1, "", "")
                        AddGridTB(ig, Format(ets * 100, "##0.0"), Brushes.Black, r, 2, "R", TrgFS, 1, 1, "", "")
                    Else
                        AddGridTB(ig, Format(et, "#,###,##0"), Brushes.Black, r, 1, "R", TrgFS, 1, 1, "", "")
                        AddGridTB(ig, Format(ets, "#,###,##0"), Brushes.Black, r, 2, "R", TrgFS, 1, 1, "", "")
                    End If
                    AddGridTB(ig, Format(et - ets, "#,###,##0"), Brushes.Black, r, 3, "R", TrgFS, 1, 1, "", "")
                    evr = 0 : If ets > 0 Then evr = Math.Round((et * 100) / ets, 0)
                    t = ""
                    If evr > 100 Then
                        t = "+" + Format(evr - 100, "") + "%"
                    Else
                        t = "-" + Format(100 - evr, "") + "%"
                    End If
                    AddGridTB(ig, t, Brushes.Black, r, 4, "R", TrgFS, 1, 1, "", "")
                Next
                .RowDefinitions.Add(New RowDefinition)
                r = .RowDefinitions.Count - 1
                AddGridTB(ig, "  ", Brushes.Black, r, 0, "LB", TrgFS, 1, 1, "", "")

                'Fielding
                Dim tc8() As String
                Dim tc9 As String : Dim tc10 As String
                ' Fielding pairs PO, A, E and DP with glTStatsF indexes 5 to 8 and fGetStatF
                ' indexes 3 to 6.
                tc8 = Split("PO*A*E*DP", "*")
                tc9 = "05060708"
                tc10 = "03040506"
                .RowDefinitions.Add(New RowDefinition)
                r = .RowDefinitions.Count - 1
                AddGridTB(ig, "Fielding", Brushes.Black, r, 0, "LB", TrgFS, 1, 1, "", "")
                AddGridTB(ig, "Replay", Brushes.Black, r, 1, "RB", TrgFS, 1, 1, "", "")
                AddGridTB(ig, "Real", Brushes.Black, r, 2, "RB", TrgFS, 1, 1, "", "")
                AddGridTB(ig, "Var", Brushes.Black, r, 3, "RB", TrgFS, 1, 1, "", "")
                AddGridTB(ig, "Var%", Brushes.Black, r, 4, "RB", TrgFS, 1, 1, "", "")
                For i = 0 To UBound(tc8)
                    .RowDefinitions.Add(New RowDefinition)
                    r = .RowDefinitions.Count - 1
                    If i Mod 2 = 1 Then
                        Dim abd As New Border
                        With abd
                            .Padding = New Thickness(0)
                            .Margin = New Thickness(0)
                            .Background = New SolidColorBrush(Colors.DarkGray)
                            .BorderThickness = New Thickness(0)
                            .SnapsToDevicePixels = True
                            .Background.Opacity = 0.4
                        End With
                        Grid.SetRow(abd, r)
                        Grid.SetColumn(abd, 0)
                        Grid.SetColumnSpan(abd, 5)
                        .Children.Add(abd)
                    End If

                    AddGridTB(ig, tc8(i), Brushes.Black, r, 0, "L", TrgFS, 1, 1, "", "")
                    et = glTStatsF(0).Data(Val(Mid(tc9, 1 + (i * 2), 2)), 0, 0)
                    ' fGetStatF takes a second argument, passed as 0 here and in the rate grid.
                    ets = fGetStatF(Val(Mid(tc10, 1 + (i * 2), 2)), 0)
                    ev = (1 - (ets / et)) * 100
                    If et < 1 And ets < 1 Then
                        AddGridTB(ig, Format(et * 100, "##0.0"), Brushes.Black, r, 1, "R", TrgFS, 1, 1, "", "")
                        AddGridTB(ig, Format(ets * 100, "##0.0"), Brushes.Black, r, 2, "R", TrgFS, 1, 1, "", "")
                    Else
                        AddGridTB(ig, Format(et, "#,###,##0"), Brushes.Black, r, 1, "R", TrgFS, 1, 1, "", "")
                        AddGridTB(ig, Format(ets, "#,###,##0"), Brushes.Black, r, 2, "R", TrgFS, 1, 1, "", "")
                    End If
                    AddGridTB(ig, Format(et - ets, "#,###,##0"), Brushes.Black, r, 3, "R", TrgFS, 1, 1, "", "")
                    evr = 0 : If ets > 0 Then evr = Math.Round((et * 100) / ets, 0)
                    t = ""
                    If evr > 100 Then
                        t = "+" + Format(evr - 100, "") + "%"
                    Else
                        t = "-" + Format(100 - evr, "") + "%"
                    End If
                    AddGridTB(ig, t, Brushes.Black, r, 4, "R", TrgFS, 1, 1, "", "")
                Next
            End With

            ' ig is reused for the rate-stat grid, which goes in column 1 beside the counting
            ' grid.
            ig = New Grid
            Grid.SetColumn(ig, 1)
            .Children.Add(ig)
            With ig

                .Margin = New Thickness(10)
                ' Top alignment keeps the rows at content height at the top of the cell instead of
                ' spreading over the full height of the longer counting grid.
                .VerticalAlignment = Windows.VerticalAlignment.Top

                ' Only four columns here, because rate stats get no Var% column.
                .ColumnDefinitions.Add(New ColumnDefinition)
                .ColumnDefinitions.Add(New ColumnDefinition)
                .ColumnDefinitions.Add(New ColumnDefinition)
                .ColumnDefinitions.Add(New ColumnDefinition)

                Dim tc6() As String
                Dim tc7 As String : Dim tc11 As String
                ' BA, OBP, SLG and OPS read glTStatsB indexes 15, 16, 17, 24 and fGetStatB indexes
                ' 19, 20, 21, 25. All are shown to three decimals, the difference included, so
                ' .265 against .258 gives a Var of 0.007.
                tc6 = Split("BA*OBP*SLG*OPS", "*")
                tc7 = "15161724"
                tc11 = "19202125"
                .RowDefinitions.Add(New RowDefinition)
                ' r, i, et, ets and ev are declared again because the earlier ones were scoped to
                ' the first inner grid's With block.
                Dim r As Integer = .RowDefinitions.Count - 1
                AddGridTB(ig, "Batting", Brushes.Black, r, 0, "LB", TrgFS, 1, 1, "", "")
                AddGridTB(ig, "Replay", Brushes.Black, r, 1, "RB", TrgFS, 1, 1, "", "")
                AddGridTB(ig, "Real", Brushes.Black, r, 2, "RB", TrgFS, 1, 1, "", "")
                AddGridTB(ig, "Var", Brushes.Black, r, 3, "RB", TrgFS, 1, 1, "", "")
                Dim i As Integer
                Dim et As Single : Dim ets As Single : Dim ev As Single
                For i = 0 To UBound(tc6)
                    .RowDefinitions.Add(New RowDefinition)
                    r = .RowDefinitions.Count - 1
                    If i Mod 2 = 1 Then
                        Dim abd As New Border
                        With abd
                            .Padding = New Thickness(0)
                            .Margin = New Thickness(0)
                            .Background = New SolidColorBrush(Colors.DarkGray)
                            .BorderThickness = New Thickness(0)
                            .SnapsToDevicePixels = True
                            .Background.Opacity = 0.4
                        End With
                        Grid.SetRow(abd, r)
                        Grid.SetColumn(abd, 0)
                        Grid.SetColumnSpan(abd, 5)
                        .Children.Add(abd)
                    End If
                    AddGridTB(ig, tc6(i), Brushes.Black, r, 0, "L", TrgFS, 1, 1, "", "")

                    et = glTStatsB(0).Data(Val(Mid(tc7, 1 + (i * 2), 2)), 0, 0)
                    ets = fGetStatB(Val(Mid(tc11, 1 + (i * 2), 2)))
                    ev = (1 - (ets / et)) * 100
                    AddGridTB(ig, Format(et, "#,###,##0.000"), Brushes.Black, r, 1, "R", TrgFS, 1, 1, "", "")
                    AddGridTB(ig, Format(ets, "#,###,##0.000"), Brushes.Black, r, 2, "R", TrgFS, 1, 1, "", "")
                    AddGridTB(ig, Format(et - ets, "#,###,##0.000"), Brushes.Black, r, 3, "R", TrgFS, 1, 1, "", "")
                Next
                .RowDefinitions.Add(New RowDefinition)
                r = .RowDefinitions.Count - 1
                AddGridTB(ig, "  ", Brushes.Black, r, 0, "LB", TrgFS, 1, 1, "", "")

                Dim tc3() As String
                Dim tc4 As String : Dim tc5 As String
                ' ERA, WHIP and K/BB use glTStatsP 22, 23, 26 and fGetStatP 24, 25, 27. They are
                ' printed to two decimals with no rate scaling, so 3.87 against 4.02 shows a Var
                ' of -0.15.
                tc3 = Split("ERA*WHIP*K/BB", "*")
                tc4 = "222326"
                tc5 = "242527"
                .RowDefinitions.Add(New RowDefinition)
                r = .RowDefinitions.Count - 1
                AddGridTB(ig, "Pitching", Brushes.Black, r, 0, "LB", TrgFS, 1, 1, "", "")
                AddGridTB(ig, "Replay", Brushes.Black, r, 1, "RB", TrgFS, 1, 1, "", "")
                AddGridTB(ig, "Real", Brushes.Black, r, 2, "RB", TrgFS, 1, 1, "", "")
                AddGridTB(ig, "Var", Brushes.Black, r, 3, "RB", TrgFS, 1, 1, "", "")
                For i = 0 To UBound(tc3)
                    .RowDefinitions.Add(New RowDefinition)
                    r = .RowDefinitions.Count - 1
                    If i Mod 2 = 1 Then
                        Dim abd As New Border
                        With abd
                            .Padding = New Thickness(0)
                            .Margin = New Thickness(0)
                            .Background = New SolidColorBrush(Colors.DarkGray)
                            .BorderThickness = New Thickness(0)
                            .SnapsToDevicePixels = True
                            .Background.Opacity = 0.4
                        End With
                        Grid.SetRow(abd, r)
                        Grid.SetColumn(abd, 0)
                        Grid.SetColumnSpan(abd, 5)
                        .Children.Add(abd)
                    End If
                    AddGridTB(ig, tc3(i), Brushes.Black, r, 0, "L", TrgFS, 1, 1, "", "")

                    et = glTStatsP(0).Data(Val(Mid(tc4, 1 + (i * 2), 2)), 0, 0)
                    ets = fGetStatP(Val(Mid(tc5, 1 + (i * 2), 2)))
                    AddGridTB(ig, Format(et, "#,###,##0.00"), Brushes.Black, r, 1, "R", TrgFS, 1, 1, "", "")
                    AddGridTB(ig, Format(ets, "#,###,##0.00"), Brushes.Black, r, 2, "R", TrgFS, 1, 1, "", "")
                    AddGridTB(ig, Format(et - ets, "#,###,##0.00"), Brushes.Black, r, 3, "R", TrgFS, 1, 1, "", "")
                Next
                .RowDefinitions.Add(New RowDefinition)
                r = .RowDefinitions.Count - 1
                AddGridTB(ig, "  ", Brushes.Black, r, 0, "LB", TrgFS, 1, 1, "", "")
                'Fielding
                Dim tc8() As String
                Dim tc9 As String : Dim tc10 As String
                ' Split on a string with no separator yields a one-element array, so this loop
                ' runs once for FP, reading glTStatsF index 9 and fGetStatF index 8.
                tc8 = Split("FP", "*")
                tc9 = "09"
                tc10 = "08"
                .RowDefinitions.Add(New RowDefinition)
                r = .RowDefinitions.Count - 1
                AddGridTB(ig, "Fielding", Brushes.Black, r, 0, "LB", TrgFS, 1, 1, "", "")
                AddGridTB(ig, "Replay", Brushes.Black, r, 1, "RB", TrgFS, 1, 1, "", "")
                AddGridTB(ig, "Real", Brushes.Black, r, 2, "RB", TrgFS, 1, 1, "", "")
                AddGridTB(ig, "Var", Brushes.Black, r, 3, "RB", TrgFS, 1, 1, "", "")
                For i = 0 To UBound(tc8)
                    .RowDefinitions.Add(New RowDefinition)
                    r = .RowDefinitions.Count - 1
                    If i Mod 2 = 1 Then
                        Dim abd As New Border
                        With abd
                            .Padding = New Thickness(0)
                            .Margin = New Thickness(0)
                            .Background = New SolidColorBrush(Colors.DarkGray)
                            .BorderThickness = New Thickness(0)
                            .SnapsToDevicePixels = True
                            .Background.Opacity = 0.4
                        End With
                        Grid.SetRow(abd, r)
                        Grid.SetColumn(abd, 0)
                        Grid.SetColumnSpan(abd, 5)
                        .Children.Add(abd)
                    End If
                    AddGridTB(ig, tc8(i), Brushes.Black, r, 0, "L", TrgFS, 1, 1, "", "")
                    et = glTStatsF(0).Data(Val(Mid(tc9, 1 + (i * 2), 2)), 0, 0)
                    ets = fGetStatF(Val(Mid(tc10, 1 + (i * 2), 2)), 0)
                    ev = (1 - (ets / et)) * 100
                    AddGridTB(ig, Format(et, "#,###,##0.000"), Brushes.Black, r, 1, "R", TrgFS, 1, 1, "", "")
                    AddGridTB(ig, Format(ets, "#,###,##0.000"), Brushes.Black, r, 2, "R", TrgFS, 1, 1, "", "")
                    AddGridTB(ig, Format(et - ets, "#,###,##0.000"), Brushes.Black, r, 3, "R", TrgFS, 1, 1, "", "")
                Next
            End With
        End With

        ' This call must come after the clear at the top, because ShowPitcherAnalysis adds its
        ' grid to column 2 without clearing anything itself.
        ShowPitcherAnalysis()

        ' The button grid goes in column 3. Both buttons pass 777 or 778 as their third argument
        ' and take a width of one fifth of the window's ActualWidth, which is 0 until the window
        ' has been laid out.
        Dim sg As New Grid
        glSeasonW.g_analysis.Children.Add(sg)
        Grid.SetColumn(sg, 3)
        SetGrid(sg, 2, 1, 0, "1")
        sg.Children.Add(AddButton("Export Team Card Stats", "", 777, 0, 0, True, False, False, False, 1, False, CInt(glSeasonW.ActualWidth / 5), 1, False, False, False))
        sg.Children.Add(AddButton("Export Team Card Lineups", "", 778, 1, 0, True, False, False, False, 1, False, CInt(glSeasonW.ActualWidth / 5), 1, False, False, False))

    End Sub

    ''' <summary>
    ''' Summarises pitcher usage from the appearance log glLogP and the player table glPStatsB into
    ''' a six-column grid in column 2 of g_analysis. A first pass over glLogP splits entries into
    ''' starters and relievers and sums fields 1 to 60 per group. Later rows show derived counts
    ''' beside fixed figures chosen by glYear.
    ''' </summary>
    Sub ShowPitcherAnalysis()

        Dim gw As New Grid
        Dim FS As Integer = 13
        Dim t As String : Dim i As Integer

        ' tz gathers start tallies; ta(0) counts relief entries and ta(1) the subset reported
        ' later as Start Of Inning.
        Dim tz(10) As Integer : Dim ta(1) As Integer

        glSeasonW.g_analysis.Children.Add(gw)
        Grid.SetColumn(gw, 2)
        gw.VerticalAlignment = Windows.VerticalAlignment.Top

        ' bat(f, c) sums log field f for column c: 0 for every entry, 1 for starters, 2 for
        ' relievers, matching the Total, Starters and Relief rows drawn later. Index 0 of the
        ' first dimension is never filled.
        Dim bat(60, 2) As Single
        ' The loop starts at 1, so entry 0 of glLogP is never counted.
        For i = 1 To glLogP.Count - 1
            If glLogP(i).Data(6) = 1 Then 'starter
                If glLogP(i).Data(8) > 0 Then
                    tz(10) += 1
                Else
                    ' Data(55) values above 9 share bucket 9; starts whose Data(8) is positive
                    ' skip this and go to tz(10) instead.
                    Dim tst As Integer = glLogP(i).Data(55) : If tst > 9 Then tst = 9
                    tz(tst) += 1
                End If
                tz(0) += 1
            Else
                ta(0) += 1
                ' Relief entries whose Data(32) equals -1 are the ones later shown as Start Of
                ' Inning.
                If glLogP(i).Data(32) = -1 Then
                    ta(1) += 1
                End If
            End If
            ' Every entry adds its fields 1 to 60 to column 0 and to either the starter or the
            ' reliever column, so column 0 is the sum of columns 1 and 2.
            Dim f As Integer = 1
            Do Until f > 60
                If glLogP(i).Data(6) = 1 Then
                    bat(f, 1) += glLogP(i).Data(f) 'starter
                Else
                    bat(f, 2) += glLogP(i).Data(f) 'reliever
                End If
                bat(f, 0) += glLogP(i).Data(f)
                f += 1
            Loop
        Next

        gw.RowDefinitions.Add(New RowDefinition)
        gw.Margin = New Thickness(10)
        gw.ColumnDefinitions.Add(New ColumnDefinition)
        gw.ColumnDefinitions.Add(New ColumnDefinition)
        gw.ColumnDefinitions.Add(New ColumnDefinition)
        gw.ColumnDefinitions.Add(New ColumnDefinition)
        gw.ColumnDefinitions.Add(New ColumnDefinition)
        gw.ColumnDefinitions.Add(New ColumnDefinition)
        ' The label column gets 1.75 star width, making it 1.75 times as wide as each of the five
        ' equal number columns.
        gw.ColumnDefinitions(0).Width = New GridLength(1.75, GridUnitType.Star)
        Dim r As Integer = gw.RowDefinitions.Count - 1
        AddGridTB(gw, "Pitchers", Brushes.Black, r, 0, "LB", FS, 1, 1, "", "")
        AddGridTB(gw, "On A", Brushes.Black, r, 1, "RB", FS, 1, 1, "", "")
        AddGridTB(gw, "On B", Brushes.Black, r, 2, "RB", FS, 1, 1, "", "")
        AddGridTB(gw, "B %", Brushes.Black, r, 3, "RB", FS, 1, 1, "", "")
        AddGridTB(gw, "Act", Brushes.Black, r, 4, "RB", FS, 1, 1, "", "")
        AddGridTB(gw, "%", Brushes.Black, r, 5, "RB", FS, 1, 1, "", "")
        ' i picks both the row label and the bat column: 0 Total, 1 Starters, 2 Relief.
        For i = 0 To 2
            t = "Total"
            gw.RowDefinitions.Add(New RowDefinition)
            r = gw.RowDefinitions.Count - 1
            Select Case i
                Case 1
                    t = "Starters"
                Case 2
                    t = "Relief"
            End Select
            AddGridTB(gw, t, Brushes.Black, r, 0, "L", FS, 1, 1, "", "")
            ' Assigning the Single sums to Integer rounds them.
            Dim P As Integer = bat(21, i) 'PA
            Dim PL As Integer = bat(50, i) 'pitches
            ' On A is field 21 minus field 50. With P = 6,000 and PL = 1,500, On A shows 4,500, On
            ' B shows 1,500 and B % shows 25.00%, since the % format multiplies by 100.
            Dim F As Integer = P - PL
            AddGridTB(gw, Format(F, "#,###,##0"), Brushes.Black, r, 1, "R", FS, 1, 1, "", "")
            AddGridTB(gw, Format(PL, "#,###,##0"), Brushes.Black, r, 2, "R", FS, 1, 1, "", "")
            AddGridTB(gw, Format(PL / P, "#0.00%"), Brushes.Black, r, 3, "R", FS, 1, 1, "", "")

            ' year holds a fixed comparison figure for this row, keyed by the glYear text. Only
            ' four seasons have figures, and any other value leaves it 0.
            Dim year As Integer = 0
            Select Case glYear
                Case "1960"
                    Select Case i
                        Case 0 : year = 94784
                        Case 1 : year = 67209
                        Case 2 : year = 27575
                    End Select
                Case "2011" : Select Case i
                        Case 0 : year = 185245
                        Case 1 : year = 124544
                        Case 2 : year = 60701
                    End Select
                Case "2010" : Select Case i
                        Case 0 : year = 185553
                        Case 1 : year = 124154
                        Case 2 : year = 61399
                    End Select
                Case "1965" : Select Case i
                        Case 0 : year = 122765
                        Case 1 : year = 85568
                        Case 2 : year = 37197
                    End Select
            End Select
            AddGridTB(gw, Format(year, "#,###,##0"), Brushes.Black, r, 4, "R", FS, 1, 1, "", "")
            ' % is filled only when a figure exists, so unlisted seasons show 0 under Act and
            ' leave % empty; 92,000 against 94,784 prints 97%.
            If year > 0 Then AddGridTB(gw, Format(P / year, "#0%"), Brushes.Black, r, 5, "R", FS, 1, 1, "", "")
        Next

        gw.RowDefinitions.Add(New RowDefinition)
        r = gw.RowDefinitions.Count - 1
        ' A spacer row separates the usage table from the relief counts.
        AddGridTB(gw, "   ", Brushes.Black, r, 1, "R", FS, 1, 1, "", "")
        gw.RowDefinitions.Add(New RowDefinition)
        r = gw.RowDefinitions.Count - 1

        AddGridTB(gw, "Total Relief", Brushes.Black, r, 0, "L", FS, 1, 1, "", "")
        AddGridTB(gw, Format(ta(0), ""), Brushes.Black, r, 1, "R", FS, 1, 1, "", "")

        gw.RowDefinitions.Add(New RowDefinition)
        r = gw.RowDefinitions.Count - 1
        AddGridTB(gw, "Start Of Inning", Brushes.Black, r, 0, "L", FS, 1, 1, "", "")
        AddGridTB(gw, Format(ta(1), ""), Brushes.Black, r, 1, "R", FS, 1, 1, "", "")
        ' Share of relief entries that start an inning: 150 of 400 gives 37.5, with the "%"
        ' appended after formatting.
        AddGridTB(gw, Format(ta(1) / ta(0) * 100, "#,##.0") + "%", Brushes.Black, r, 2, "R", FS, 1, 1, "", "")
        gw.RowDefinitions.Add(New RowDefinition)
        r = gw.RowDefinitions.Count - 1
        AddGridTB(gw, "During Inning", Brushes.Black, r, 0, "L", FS, 1, 1, "", "")
        ' During Inning is the remainder, so it and Start Of Inning always add up to Total Relief.
        AddGridTB(gw, Format(ta(0) - ta(1), ""), Brushes.Black, r, 1, "R", FS, 1, 1, "", "")

        ' PA sums glPStatsB field 25 over players who map through glUIDDB and ReverseID_BID(0) to
        ' a positive id that fIsPitcher accepts. The loop starts at 1, and ids of 0 or below are
        ' skipped before fIsPitcher is called.
        Dim PA As Integer = 0
        For i = 1 To glPStatsB.Count - 1
            Dim pid As Integer = glUIDDB(glPStatsB(i).Data(1, 0, 0)).ReverseID_BID(0)
            If pid > 0 Then
                If fIsPitcher(pid, False, False) = True Then
                    PA += glPStatsB(i).Data(25, 0, 0)
                End If
            End If
        Next

        gw.RowDefinitions.Add(New RowDefinition)
        r = gw.RowDefinitions.Count - 1
        AddGridTB(gw, "", Brushes.Black, r, 0, "L", FS, 1, 1, "", "")

        gw.RowDefinitions.Add(New RowDefinition)
        r = gw.RowDefinitions.Count - 1
        ' Header row over the two Pitcher PA values below.
        AddGridTB(gw, "Replay", Brushes.Black, r, 1, "BR", FS, 1, 1, "", "")
        AddGridTB(gw, "Actual", Brushes.Black, r, 2, "BR", FS, 1, 1, "", "")

        gw.RowDefinitions.Add(New RowDefinition)
        r = gw.RowDefinitions.Count - 1

        AddGridTB(gw, "Pitcher PA", Brushes.Black, r, 0, "L", FS, 1, 1, "", "")
        AddGridTB(gw, Format(PA, ""), Brushes.Black, r, 1, "R", FS, 1, 1, "", "")
        ' pat is a fixed comparison for the same four glYear values. Unlike the Act column above,
        ' an unlisted season still prints 0 here.
        Dim pat As Integer = 0
        Select Case glYear
            Case "1960" : pat = 7155
            Case "2011" : pat = 5924
            Case "1965" : pat = 8869
            Case "2010" : pat = 6002
        End Select
        AddGridTB(gw, Format(pat, ""), Brushes.Black, r, 2, "R", FS, 1, 1, "", "")

    End Sub

End Module
