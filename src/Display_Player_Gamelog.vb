' Builds the season window's game-by-game log for the player in glData.PID, with one routine for
' pitching lines and one for batting lines, into glSeasonW.stk_playerstats. Each routine walks
' that player's index list (glLogP_Index or glLogB_Index: entry 0 is the count, entries 1..count
' are positions in glLogP or glLogB). It finds each game in glScheduleDB through record field 1
' and writes one grid row per game with AddGridTB. Totals are summed as the loop runs, so rates
' such as ERA, BA and OPS in each row cover every earlier game in index order. A header is
' repeated every 20 games, and each row gets a clickable striped Border tagged with the schedule
' index.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports System.Windows.Media

Module Display_Player_Gamelog
    ''' <summary>
    ''' Rebuilds the pitching log from scratch: stk_playerstats is emptied first, so a repeat call,
    ''' or a call after ShowGameLogB, replaces the view instead of appending to it. All games and
    ''' repeated headers go into this one grid.
    ''' </summary>
    Public Sub ShowGameLogP()

        Dim ip As Integer
        Dim id1 As Integer
        Dim id2 As Integer
        Dim iRowH As Single
        Dim tER As Integer
        Dim tOuts As Integer

        glSeasonW.stk_playerstats.Children.Clear()

        'set up grid
        Dim gMain As New Grid
        glSeasonW.stk_playerstats.Children.Add(gMain)

        ' Rows get a fixed pixel height of one fortieth of the window's ActualHeight. WPF reports
        ' 0 before the window has been laid out, which would give zero-height rows.
        iRowH = glSeasonW.ActualHeight / 40

        'and clear it
        gMain.Children.Clear()
        gMain.RowDefinitions.Clear()
        gMain.ColumnDefinitions.Clear()

        Dim RowNew As New RowDefinition
        RowNew.Height = New GridLength(iRowH, GridUnitType.Pixel)
        gMain.RowDefinitions.Add(RowNew)

        'First create header
        Dim itemlist() As String = Split("Rk**Date*TM*Opp*RSLT*INN*DEC*DR*IP*H*R*ER*BB*SO*HR*HBP*ERA*BF*2B*3B*GDP*BF+*POnB*EH?*B*PH**Entered*Exited", "*")
        For ic = 0 To 29

            Dim myColumnDef = New ColumnDefinition()
            Select Case ic
                Case 1
                    myColumnDef.Width = New GridLength(0.5, GridUnitType.Star)
                Case 0
                    myColumnDef.Width = New GridLength(1, GridUnitType.Star)
                Case 2, 3, 4
                    myColumnDef.Width = New GridLength(1, GridUnitType.Star)
                Case 5, 6, 7
                    myColumnDef.Width = New GridLength(1.5, GridUnitType.Star)
                Case 28, 29
                    myColumnDef.Width = New GridLength(2, GridUnitType.Star)
                Case 27
                    myColumnDef.Width = New GridLength(0.5, GridUnitType.Star)
                Case Else
                    myColumnDef.Width = New GridLength(1, GridUnitType.Star)

            End Select

            ' Outside test mode, columns 22 to 26 (BF+, POnB, EH?, B, PH) get zero width. Their
            ' cells are still filled but take no space.
            If glData.Test = False Then
                Select Case ic
                    Case 22 To 26
                        myColumnDef.Width = New GridLength(0)
                End Select
            End If

            gMain.ColumnDefinitions.Add(myColumnDef)
            Dim sAlign As String = "RB"
            Select Case ic
                Case 2, 3, 4, 5, 6, 7, 28, 29
                    sAlign = "LB"
                Case Else
            End Select

            AddGridTB(gMain, itemlist(ic), Brushes.Black, 0, ic, sAlign, 11, 1, 1, "", "") 'number in order of column's display importance!
        Next

        Dim iL As Integer = 0
        Dim ip1 As Integer = glData.PID
        Dim wt As Integer = 0
        Dim lc As Integer = 0
        Dim tSV As Integer = 0
        Dim tHolds As Integer = 0
        Dim tBHolds As Integer = 0

        Dim iLast As Integer = 0

        ' Because entries start at 1, ip is also the game number shown in the Rk column. A count
        ' of 0 leaves only the header row.
        For ip = 1 To glLogP_Index(ip1).Data(0)

            Dim i = glLogP_Index(ip1).Data(ip)

            Dim RowLog As New RowDefinition
            RowLog.Height = New GridLength(iRowH, GridUnitType.Pixel)
            gMain.RowDefinitions.Add(RowLog)

            iL += 1

            Dim temp As Def_Collections.c_Stats1_COL = glLogP(i)
            ' Earned runs (field 14) and outs (field 11) are summed over all games so far, and
            ' field 22 is overwritten with the season-to-date ERA, not the single-game figure.
            ' Example: 4 earned runs over 30 outs gives 4*9/(30/3) = 3.6, shown as 3.60. While no
            ' outs have been recorded, field 22 keeps its stored value.
            tER += temp.Data(14)
            tOuts += temp.Data(11)

            If tOuts > 0 Then temp.Data(22) = (tER * 9) / (tOuts / 3)

            ' iLast counts the games since the last header. When it reaches 20, a header goes in
            ' the current row and the game moves down one row, so headers appear before games 21,
            ' 41, 61 and so on. The extra RowDefinition keeps the row count at iL + 1.
            If iLast = 20 Then

                Dim RowNEW1 As New RowDefinition
                RowNEW1.Height = New GridLength(iRowH, GridUnitType.Pixel)
                gMain.RowDefinitions.Add(RowNEW1)

                Dim itemlist1() As String = Split("Rk**Date*TM*Opp*RSLT*INN*DEC*DR*IP*H*R*ER*BB*SO*HR*HBP*ERA*BF*2B*3B*GDP*BF+*POnB*EH?*B*PH**Entered*Exited", "*")

                For ic = 0 To 29

                    Dim sAlign As String = "RB"
                    Select Case ic
                        Case 2, 3, 4, 5, 6, 7, 28, 29
                            sAlign = "LB"
                        Case Else
                    End Select

                    AddGridTB(gMain, itemlist1(ic), Brushes.Black, iL, ic, sAlign, 11, 1, 1, "", "")
                Next
                iL += 1
                iLast = 1
            Else
                iLast += 1

            End If

            Dim mBorder As New Border
            mBorder.Background = Brushes.DarkGray

            ' The border spans every column and gets ZIndex 2, so it sits above cells with a lower
            ' ZIndex and catches clicks anywhere on the row for BoxNewPlayerPClick. Even games get
            ' a faint gray band. Odd ones have opacity 0 but keep a background, so they still
            ' respond to the mouse. Tag holds the schedule index plus ":1".
            If ip Mod 2 = 0 Then
                mBorder.Opacity = 0.2
            Else
                mBorder.Opacity = 0
            End If
            Grid.SetRow(mBorder, iL)
            Grid.SetColumnSpan(mBorder, gMain.ColumnDefinitions.Count)
            mBorder.VerticalAlignment = VerticalAlignment.Stretch
            mBorder.HorizontalAlignment = HorizontalAlignment.Stretch
            mBorder.Tag = Format(temp.Data(1), "") & ":1"

            Panel.SetZIndex(mBorder, 2)
            mBorder.AddHandler(Border.MouseDownEvent, New MouseButtonEventHandler(AddressOf BoxNewPlayerPClick))
            gMain.Children.Add(mBorder)

            ' Wins, losses, saves and the two hold counts are running totals, so the DEC column
            ' shows the record as of that game. Example: a win that brings the pitcher to 5-2
            ' reads W(5-2).
            wt += temp.Data(3)
            lc += temp.Data(4)
            tSV += temp.Data(10)
            tBHolds += temp.Data(27)
            tHolds += temp.Data(28)

            ' Field 1 indexes glScheduleDB. Field 53 is the player's side (0 or 1) in that game's
            ' Team and Score arrays, and 1 - id2 is the opponent. Side 0 gets "@ " before the
            ' opponent, and the entered and exited columns use "b" for side 0 and "t" for side 1.
            id1 = temp.Data(1)
            id2 = temp.Data(53)

            AddGridTB(gMain, Format(ip, ""), Brushes.Black, iL, 0, "R", 11, 1, 1, "", "")

            ' Date text is the first three characters of fGetMonth's result, then the day number.
            Dim rowtext As String = Left(fGetMonth(glScheduleDB(id1).Month), 3) & " " & Format(glScheduleDB(id1).Day, "")
            AddGridTB(gMain, rowtext, Brushes.Black, iL, 2, "L", 11, 1, 1, "", "")

            rowtext = fGetNameTShort(glScheduleDB(id1).Team(id2), False)
            AddGridTB(gMain, rowtext, Brushes.Black, iL, 3, "L", 11, 1, 1, "", "")

            rowtext = fGetNameTShort(glScheduleDB(id1).Team(1 - id2), False)
            If id2 = 0 Then rowtext = "@ " & rowtext


            AddGridTB(gMain, rowtext, Brushes.Black, iL, 4, "L", 11, 1, 1, "", "")

            ' W, or L, is added only when the scores differ, so a tie shows just the score, such
            ' as 3-3. The player's side is always listed first.
            rowtext = ""
            If glScheduleDB(id1).Score(0, id2) > glScheduleDB(id1).Score(0, 1 - id2) Then rowtext = "W,"
            If glScheduleDB(id1).Score(0, id2) < glScheduleDB(id1).Score(0, 1 - id2) Then rowtext = "L,"
            rowtext = rowtext & Format(glScheduleDB(id1).Score(0, id2), "") & "-"
            rowtext = rowtext & Format(glScheduleDB(id1).Score(0, 1 - id2), "")

            AddGridTB(gMain, rowtext, Brushes.Black, iL, 5, "L", 11, 1, 1, "", "")

            rowtext = ""
            ' A start (field 32 = -1) that lasts to the end (field 36 = -2) with field 6 = 1 shows
            ' CG. Past nine innings the count is added, such as CG(11). Otherwise the entry inning
            ' (54) and exit inning (55) give 6-8, or 7 when both are equal, GS-8 for a starter,
            ' and a trailing GF when field 55 is 0.
            If temp.Data(32) = -1 And temp.Data(36) = -2 And temp.Data(6) = 1 Then
                'complete game, playing for whole game.
                rowtext = "CG"
                If glScheduleDB(id1).inn > 9 Then
                    rowtext = rowtext & "(" & Format(glScheduleDB(id1).inn, "") & ")"
                End If
            Else
                If temp.Data(54) = 1 And temp.Data(32) = -1 Then
                    'started game
                    rowtext = "GS-"
                Else
                    If temp.Data(54) = temp.Data(55) Then
                        rowtext = Format(temp.Data(54), "")
                    Else
                        rowtext = Format(temp.Data(54), "") & "-"
                    End If
                End If
                If temp.Data(55) = 0 Then
                    rowtext = rowtext & "GF"
                Else
                    If Not temp.Data(54) = temp.Data(55) Then
                        rowtext = rowtext & Format(temp.Data(55), "")
                    End If
                End If
            End If

            AddGridTB(gMain, rowtext, Brushes.Black, iL, 6, "L", 11, 1, 1, "", "")

            rowtext = ""

            ' Order of precedence: a save overwrites any W or L text, and holds are used only when
            ' nothing else is set. If fields 27 and 28 are both 1, H wins because it is assigned
            ' last. Field 27 also adds a B prefix to W or L.
            Dim sumrecord As String = Format(wt, "") & "-" & Format(lc, "")

            If temp.Data(3) = 1 Then
                If temp.Data(27) = 1 Then
                    rowtext = "BW(" & sumrecord & ")"
                Else
                    rowtext = "W(" & sumrecord & ")"
                End If
            End If
            If temp.Data(4) = 1 Then
                If temp.Data(27) = 1 Then
                    rowtext = "BL(" & sumrecord & ")"
                Else
                    rowtext = "L(" & sumrecord & ")"
                End If

            End If

            If temp.Data(10) = 1 Then rowtext = "S(" & Format(tSV, "") & ")"

            If rowtext = "" Then
                If temp.Data(27) = 1 Then rowtext = "BS(" & Format(tBHolds, "") & ")"
                If temp.Data(28) = 1 Then rowtext = "H(" & Format(tHolds, "") & ")"
            End If
            AddGridTB(gMain, rowtext, Brushes.Black, iL, 7, "L", 11, 1, 1, "", "")

            ' Read in pairs, these two-digit field numbers fill columns 8 to 26 in order: 46 goes
            ' to DR, 11 to IP, 14 to ER, 22 to ERA, and so on. There are 19 pairs, one for each of
            ' those columns.
            Dim pitchfields As String = "46111213141618151922214445244850495152"

            For ic = 1 To Len(pitchfields) / 2
                Dim index As Double = Val(Mid(pitchfields, 1 + (ic - 1) * 2, 2))
                rowtext = ""
                ' Field 46 below 1 shows a dash. Outs become innings with the remainder after a
                ' dot, so 7 outs shows 2.1. ERA gets two decimals. Fields 49, 51 and 52 show Y
                ' when equal to 1 and stay blank otherwise.
                Select Case index
                    Case 46
                        If temp.Data(index) < 1 Then
                            rowtext = "-"
                        Else
                            rowtext = Format(temp.Data(index), "")
                        End If
                    Case 11
                        rowtext = Format(Int(temp.Data(index) / 3), "")
                        If (temp.Data(index) Mod 3) > 0 Then
                            rowtext = rowtext & "." & Format(temp.Data(index) Mod 3, "")
                        End If
                    Case 22
                        rowtext = Format(temp.Data(index), "#0.00")
                    Case 49, 51, 52
                        If temp.Data(index) = 1 Then
                            rowtext = "Y"
                        End If
                    Case Else
                        rowtext = Format(temp.Data(index), "")
                End Select
                AddGridTB(gMain, rowtext, Brushes.Black, iL, 7 + ic, "R", 11, 1, 1, "", "")
            Next

            ' Entered column: the inning from field 54 and the half-inning letter, then Start for
            ' a starter, or else the bases (field 33) and outs (field 34). Last comes the margin
            ' from field 35: aN when positive, bN when negative with the sign dropped, or tie.
            ' Example: 6b -1- 1 out a2.
            rowtext = Format(temp.Data(54), "")
            If id2 = 0 Then
                rowtext = rowtext & "b"
            Else
                rowtext = rowtext & "t"
            End If
            If temp.Data(32) = -1 Then '.start on base is -1
                rowtext = rowtext & " Start"
            Else
                rowtext = rowtext & GetBaseLog(temp.Data(33))
                rowtext = rowtext & " " & Format(temp.Data(34), "") & " out"
            End If
            If temp.Data(35) > 0 Then
                rowtext = rowtext & " a" & Format(temp.Data(35), "")
            ElseIf temp.Data(35) < 0 Then
                rowtext = rowtext & " b" & Format(-temp.Data(35), "")
            Else
                rowtext = rowtext & " tie"
            End If

            AddGridTB(gMain, rowtext, Brushes.Black, iL, 28, "L", 11, 1, 1, "", "")

            ' Exited column follows the same pattern with fields 55 and 37 to 39. A field 36 of -2
            ' reads End and -1 reads 3 Out in place of the bases and outs.
            rowtext = Format(temp.Data(55), "")
            If id2 = 0 Then
                rowtext = rowtext & "b"
            Else
                rowtext = rowtext & "t"
            End If
            If temp.Data(36) = -2 Then
                rowtext = rowtext & " End"
            ElseIf temp.Data(36) = -1 Then
                rowtext = rowtext & " 3 Out"
            Else
                rowtext = rowtext & GetBaseLog(temp.Data(37))
                rowtext = rowtext & " " & Format(temp.Data(38), "") & " out"
            End If
            If temp.Data(39) > 0 Then
                rowtext = rowtext & " a" & Format(temp.Data(39), "")
            ElseIf temp.Data(39) < 0 Then
                rowtext = rowtext & " b" & Format(-temp.Data(39), "")
            Else
                rowtext = rowtext & " tie"
            End If

            AddGridTB(gMain, rowtext, Brushes.Black, iL, 29, "L", 11, 1, 1, "", "")

            temp = Nothing

        Next

    End Sub
    ''' <summary>
    ''' Bases are packed as decimal digits: 100 marks one base, 10 another, and any positive units
    ''' left over a third. Each one sets one position of the " ---" template to 1. Example: 110
    ''' gives " 11-", 1 gives " --1", and 0 leaves " ---". The leading space separates the marker
    ''' from the half-inning letter before it.
    ''' </summary>
    Public Function GetBaseLog(ByVal iBases As Integer) As String

        '0 if not on base
        '100 if right, 10 if middle, base if first. Return --- for empty, 3 digits for basemen
        Dim rReturn = " ---"
        If iBases >= 100 Then
            ' Mid used as a statement overwrites characters in place, so the result always stays
            ' four characters long.
            Mid(rReturn, 2, 1) = "1"
            iBases -= 100
        End If
        If iBases >= 10 Then
            Mid(rReturn, 3, 1) = "1"
            iBases -= 10
        End If

        If iBases > 0 Then Mid(rReturn, 4, 1) = "1"

        Return rReturn

    End Function
    ''' <summary>
    ''' Rebuilds the batting log much like the pitching log. The difference is that every 20 games
    ''' it starts a new grid stacked under the previous one, instead of adding a header row to the
    ''' same grid.
    ''' </summary>
    Public Sub ShowGameLogB()

        Dim id1 As Integer
        Dim id2 As Integer
        Dim ic As Integer
        Dim iRowH As Single

        glSeasonW.stk_playerstats.Children.Clear()

        'set up grid
        Dim gMain As New Grid
        glSeasonW.stk_playerstats.Children.Add(gMain)

        iRowH = glSeasonW.ActualHeight / 40

        'and clear it
        gMain.Children.Clear()
        gMain.RowDefinitions.Clear()
        gMain.ColumnDefinitions.Clear()

        Dim RowNew As New RowDefinition
        RowNew.Height = New GridLength(iRowH, GridUnitType.Pixel)
        gMain.RowDefinitions.Add(RowNew)

        'First create header
        Dim itemlist() As String = Split("Rk**Date*TM*Opp*RSLT*INN*PA*AB*R*H*2B*3B*HR*RBI*BB*SO*HBP*SH*SF*GDP*SB*CS*BA*OBP*OPS**POS", "*")
        For ic = 0 To 27

            Dim myColumnDef = New ColumnDefinition()
            Select Case ic
                Case 1, 26
                    myColumnDef.Width = New GridLength(0.5, GridUnitType.Star)
                Case 0
                    myColumnDef.Width = New GridLength(1, GridUnitType.Star)
                Case 2, 3, 4, 5, 6
                    myColumnDef.Width = New GridLength(1, GridUnitType.Star)
                Case 27
                    myColumnDef.Width = New GridLength(1.5, GridUnitType.Star)
                Case Else
                    myColumnDef.Width = New GridLength(1, GridUnitType.Star)
            End Select

            gMain.ColumnDefinitions.Add(myColumnDef)

            Dim sAlign As String = "RB"
            Select Case ic
                Case 2, 3, 4, 5, 6, 27
                    sAlign = "LB"
                Case Else
            End Select

            AddGridTB(gMain, itemlist(ic), Brushes.Black, 0, ic, sAlign, 11, 1, 1, "", "") 'number in order of column's display importance!
        Next

        Dim iL As Integer = 0
        Dim ip1 As Integer = glData.PID
        Dim iPa As Integer = 0
        Dim tOB As Integer = 0
        Dim tHR As Integer = 0
        Dim th As Integer = 0
        Dim tHBP As Integer = 0
        Dim tD As Integer = 0
        Dim t3 As Integer = 0
        Dim tBB As Integer = 0

        Dim ip As Integer
        Dim iLast As Integer = 0
        ' Entry 0 of the index is the game count and entries 1..count are positions in glLogB, so
        ' ip is also the Rk number. A count of 0 leaves only the header.
        For ip = 1 To glLogB_Index(ip1).Data(0)
            Dim i = glLogB_Index(ip1).Data(ip)


            Dim temp As Def_Collections.c_Stats1_COL = glLogB(i)


            ' Running totals come from fields 4 (AB column), 6 (H), 7 (2B), 8 (3B), 9 (HR), 13
            ' (BB), 20 (SF) and 22 (HBP). tHR sums field 13, shown under BB. tBB sums field 22,
            ' shown under HBP. tHBP sums field 20, shown under SF.
            iPa += temp.Data(4)
            tOB += temp.Data(6)
            tHR += temp.Data(13)
            tBB += temp.Data(22)
            tHBP += temp.Data(20)
            tD += temp.Data(7)
            t3 += temp.Data(8)
            th += temp.Data(9)

            ' Fields 15, 16, 17 and 24 are overwritten with season-to-date rates: 15 = H/AB, 16 =
            ' (H + BB + HBP)/(AB + BB + SF + HBP), 17 = total bases/AB, and 24 = 16 + 17. Example:
            ' 10 AB with 3 hits (1 double, 1 homer) gives 1 single and 1 + 2 + 4 = 7 total bases.
            ' So field 17 = .700 and field 15 = .300. Field 17 itself is not shown.
            If iPa > 0 Then temp.Data(15) = tOB / iPa
            If (iPa + tHR + tHBP + tBB) > 0 Then temp.Data(16) = (tOB + tHR + tBB) / (iPa + tHR + tHBP + tBB)
            Dim i1b As Integer = tOB - tD - t3 - th
            If iPa > 0 Then temp.Data(17) = (i1b + tD * 2 + t3 * 3 + th * 4) / iPa
            temp.Data(24) = temp.Data(17) + temp.Data(16)

            ' After 20 games, a new Grid with the same column widths is appended to the stack
            ' panel. iL restarts at 0 for its header, and the following rows go into the new grid.
            ' Earlier grids keep their rows, and the Rk numbers keep counting from ip.
            If iLast = 20 Then

                gMain = New Grid

                For ic = 0 To 27

                    Dim myColumnDef = New ColumnDefinition()
                    Select Case ic
                        Case 1, 26
                            myColumnDef.Width = New GridLength(0.5, GridUnitType.Star)
                        Case 0
                            myColumnDef.Width = New GridLength(1, GridUnitType.Star)
                        Case 2, 3, 4, 5, 6
                            myColumnDef.Width = New GridLength(1, GridUnitType.Star)
                        Case 27
                            myColumnDef.Width = New GridLength(1.5, GridUnitType.Star)
                        Case Else
                            myColumnDef.Width = New GridLength(1, GridUnitType.Star)
                    End Select

                    gMain.ColumnDefinitions.Add(myColumnDef)
                Next

                iL = 0

                glSeasonW.stk_playerstats.Children.Add(gMain)

                Dim RowNEW1 As New RowDefinition
                RowNEW1.Height = New GridLength(iRowH, GridUnitType.Pixel)
                gMain.RowDefinitions.Add(RowNEW1)

                Dim itemlist1() As String = Split("Rk**Date*TM*Opp*RSLT*INN*PA*AB*R*H*2B*3B*HR*RBI*BB*SO*HBP*SH*SF*GDP*SB*CS*BA*OBP*OPS**POS", "*")

                For ic1 = 0 To 27

                    Dim sAlign As String = "RB"
                    Select Case ic1
                        Case 2, 3, 4, 5, 6, 27
                            sAlign = "LB"
                        Case Else
                    End Select
                    AddGridTB(gMain, itemlist1(ic1), Brushes.Black, iL, ic1, sAlign, 11, 1, 1, "", "")
                Next
                iLast = 1
            Else
                iLast += 1
            End If

            ' The row is added only after any new grid has been created, so in a new block the
            ' game lands at row 1, under the header.
            Dim RowLog As New RowDefinition
            RowLog.Height = New GridLength(iRowH, GridUnitType.Pixel)
            gMain.RowDefinitions.Add(RowLog)

            iL += 1

            Dim mBorder As New Border
            mBorder.Background = Brushes.DarkGray

            If ip Mod 2 = 0 Then
                mBorder.Opacity = 0.2
            Else
                mBorder.Opacity = 0
            End If
            ' The border spans all columns with ZIndex 2, above cells with a lower ZIndex, so
            ' clicks on the row go to BoxNewPlayerClick. Odd rows are transparent but keep their
            ' background, so they stay clickable.
            Grid.SetRow(mBorder, iL)
            Grid.SetColumnSpan(mBorder, gMain.ColumnDefinitions.Count)
            mBorder.VerticalAlignment = VerticalAlignment.Stretch
            mBorder.HorizontalAlignment = HorizontalAlignment.Stretch
            mBorder.Tag = Format(temp.Data(1), "") & ":1"

            Panel.SetZIndex(mBorder, 2)
            mBorder.AddHandler(Border.MouseDownEvent, New MouseButtonEventHandler(AddressOf BoxNewPlayerClick))
            gMain.Children.Add(mBorder)

            id1 = temp.Data(1)
            id2 = temp.Data(53)

            AddGridTB(gMain, Format(ip, ""), Brushes.Black, iL, 0, "R", 11, 1, 1, "", "")

            Dim rowtext As String = Left(fGetMonth(glScheduleDB(id1).Month), 3) & " " & Format(glScheduleDB(id1).Day, "")
            AddGridTB(gMain, rowtext, Brushes.Black, iL, 2, "L", 11, 1, 1, "", "")

            rowtext = fGetNameTShort(glScheduleDB(id1).Team(id2), False)
            AddGridTB(gMain, rowtext, Brushes.Black, iL, 3, "L", 11, 1, 1, "", "")

            rowtext = fGetNameTShort(glScheduleDB(id1).Team(1 - id2), False)
            If id2 = 0 Then rowtext = "@ " & rowtext
            AddGridTB(gMain, rowtext, Brushes.Black, iL, 4, "L", 11, 1, 1, "", "")

            rowtext = ""
            If glScheduleDB(id1).Score(0, id2) > glScheduleDB(id1).Score(0, 1 - id2) Then rowtext = "W,"
            If glScheduleDB(id1).Score(0, id2) < glScheduleDB(id1).Score(0, 1 - id2) Then rowtext = "L,"
            rowtext = rowtext & Format(glScheduleDB(id1).Score(0, id2), "") & "-"
            rowtext = rowtext & Format(glScheduleDB(id1).Score(0, 1 - id2), "")

            AddGridTB(gMain, rowtext, Brushes.Black, iL, 5, "L", 11, 1, 1, "", "")

            rowtext = ""
            ' Fields 54 and 55 are the entry and exit innings: 0 means the player started, and an
            ' exit equal to the schedule's inn means the player finished. Both together give CG,
            ' or CG(12) past nine. Otherwise you get forms such as GS-6 for a starter removed in
            ' the sixth, or 7-GF for a substitute who finished.
            If temp.Data(54) = 0 And temp.Data(55) = glScheduleDB(id1).inn Then
                'complete game, playing for whole game.
                rowtext = "CG"
                If glScheduleDB(id1).inn > 9 Then rowtext = rowtext & "(" & Format(glScheduleDB(id1).inn, "") & ")"
            Else
                If temp.Data(54) = 0 Then
                    rowtext = "GS-"
                Else
                    rowtext = Format(temp.Data(54), "") & "-"
                End If
                If temp.Data(55) = glScheduleDB(id1).inn Then
                    rowtext = rowtext & "GF"
                Else
                    rowtext = rowtext & Format(temp.Data(55), "")
                End If
            End If

            AddGridTB(gMain, rowtext, Brushes.Black, iL, 6, "L", 11, 1, 1, "", "")

            rowtext = ""

            ' Pairs fill columns 7 to 25: 25 goes to PA, 04 to AB, 06 to H, 13 to BB, 22 to HBP,
            ' and 15, 16 and 24 to BA, OBP and OPS. The rates use #.000, so .300 has no leading
            ' zero.
            Dim sBatFields As String = "25040506070809101314221920231112151624"
            For ic = 1 To Len(sBatFields) / 2
                Dim index As Double = Val(Mid(sBatFields, 1 + (ic - 1) * 2, 2))
                rowtext = ""
                Select Case index
                    Case 15, 16, 24
                        rowtext = Format(temp.Data(index), "#.000")
                    Case Else
                        rowtext = Format(temp.Data(index), "")
                End Select
                AddGridTB(gMain, rowtext, Brushes.Black, iL, 6 + ic, "R", 11, 1, 1, "", "")
            Next

            rowtext = ""
            ' Fields 30 to 35 hold up to six positions played. Each positive one is added in short
            ' form, followed by a space, in field order.
            For fl = 0 To 5
                Dim i3 As Integer = temp.Data(30 + fl)
                If i3 > 0 Then rowtext = rowtext & fGetFieldPosShort(i3, True) & " "
            Next
            AddGridTB(gMain, rowtext, Brushes.Black, iL, 27, "L", 11, 1, 1, "", "")

            temp = Nothing

        Next

    End Sub
End Module
