''' <summary>
''' Prints a one- or two-page team report. The header gives the season, the record or last playoff
''' series, the managers with their records, and the park, followed by batting and pitching tables
''' and then fielding tables grouped by position. c_PrintTeam is a PrintDocument: its BeginPrint
''' handler picks the printer and resets the page counter, and its PrintPage handler sets margins
''' and row height, then runs each sort routine followed by its matching print routine. Module-level
''' fields hold the layout and the cursor row that every routine shares. mSort is overwritten by
''' each sort, so a print routine must run right after its own sort.
''' </summary>
Module Print_Team
    ''' <summary>
    ''' mThisRow is the cursor row; every routine computes a line's Y as mTMargin + mRowH *
    ''' mThisRow, so a routine that advances or resets it moves whatever prints next.
    ''' </summary>
    Dim mRowH As Single, mPrintWidth As Integer, mThisRow As Integer
    ''' <summary>
    ''' mSort holds indexes into a stats collection, starting at slot 1; slot 0 stays unused, so
    ''' UBound(mSort) equals the number of selected entries and 0 means none.
    ''' </summary>
    Dim mLMargin As Integer, mTMargin As Integer, mSort() As Integer
    ''' <summary>
    ''' mFont is the base font size; headings add 1 to 3 to it. mPage tells PrintPage whether it is
    ''' drawing the first or the second sheet.
    ''' </summary>
    Dim mFont As Integer = 7, mPage As Integer = 1
    ''' <summary>
    ''' Printing is driven by the PrintDocument events handled below; the class holds no state of
    ''' its own beyond the module fields.
    ''' </summary>
    Public Class c_PrintTeam
        Inherits System.Drawing.Printing.PrintDocument
        Public Sub New()
            MyBase.new()
        End Sub

        ''' <summary>
        ''' Runs once per print job before any page, so resetting mPage here makes a reprint start
        ''' again at page 1.
        ''' </summary>
        Private Sub PrintTeam_BeginPrint(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintEventArgs) Handles Me.BeginPrint
            PrinterSettings.PrinterName = gluserOptions.DefaultPrinter
            mPage = 1
        End Sub

        ''' <summary>
        ''' Called once per page until HasMorePages is left False. Page 1 always gets batting and
        ''' pitching; fielding follows on page 1 if the estimated length fits, otherwise on page 2.
        ''' </summary>
        Private Sub PrintTeam_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles Me.PrintPage
            Dim PaperH As Integer, PaperW As Integer
            Dim MRight As Integer, MBot As Integer
            ' PaperSize values are in hundredths of an inch, so the rest of the layout uses that
            ' unit.
            With DefaultPageSettings.PaperSize
                mPrintWidth = .Width ' Width of Page 850
                PaperH = .Height '1100
            End With
            Dim HardMarginX As Single = DefaultPageSettings.HardMarginX
            Dim HardMarginY As Single = DefaultPageSettings.HardMarginY
            ' Aims for 40 units from the paper edge by subtracting the printer's hard margin. If
            ' the hard margin already exceeds 40, the hard margin itself is used. For example,
            ' HardMarginX 25 gives Left 15, while 50 gives Left 50.
            With DefaultPageSettings.Margins
                .Left = If(40 - HardMarginX < 0, HardMarginX, 40 - HardMarginX)
                If .Left < 0 Then .Left = HardMarginX
                .Right = .Left
                .Top = If(40 - HardMarginY < 0, HardMarginY, 40 - HardMarginY)
                If .Top < 0 Then .Top = HardMarginY
                .Bottom = .Top

                mLMargin = .Left
                MRight = .Right
                mTMargin = .Top
                MBot = .Bottom

                ' Usable width removes both margins and both hard margins: 850 - (15 + 15 + 25 *
                ' 2) = 770.
                mPrintWidth = mPrintWidth - (.Left + .Right + (HardMarginX * 2))
                PaperH = PaperH - (.Top + .Bottom + (HardMarginY * 2))
            End With
            ' The usable height is split into 70 rows; the 60-row limit below is checked against
            ' this grid.
            mRowH = PaperH / 70
            mThisRow = 0

            ' The header is drawn on every page and leaves mThisRow two rows below the last
            ' manager line.
            PrintTeamHeader(e)

            Dim TotalBatters As Integer = 10
            If mPage = 1 Then
                SortPlayers_Team_B()
                PrintPlayers_Team_B(e)
                ' Estimates the lines used: 10 fixed, 1.5 per batter and 1 per pitcher. For
                ' example, 20 batters and 15 pitchers give 10 + 30 + 15 = 55, so fielding still
                ' fits on page 1.
                TotalBatters = TotalBatters + (UBound(mSort) * 1.5)
                ' Two blank rows separate the tables; the print routines advance mThisRow only per
                ' player line.
                mThisRow = mThisRow + 2
                SortPlayers_Team_P()
                PrintPlayers_Team_P(e)
                TotalBatters = TotalBatters + UBound(mSort)
                mThisRow = mThisRow + 2
            End If
            If mPage = 1 Then
                ' Over 60 estimated rows, fielding moves to a second page; setting mPage to 2
                ' makes the next PrintPage call skip batting and pitching.
                If TotalBatters > 60 Then
                    e.HasMorePages = True
                    mThisRow = 0
                    mPage = 2
                Else
                    e.HasMorePages = False
                    SortPlayers_Team_F()
                    PrintPlayers_Team_F(e)
                End If
            Else
                e.HasMorePages = False
                SortPlayers_Team_F()
                PrintPlayers_Team_F(e)
            End If
        End Sub

        ''' <summary>
        ''' Builds the top block: title at the left margin, record or playoff line at half width on
        ''' the same row, managers on the rows below, and the park name at half width on row 1.
        ''' </summary>
        Sub PrintTeamHeader(ByVal e As System.Drawing.Printing.PrintPageEventArgs)
            Dim sLine As String, aTR(3, 2) As Integer
            Dim i As Integer, lY As Integer, sManager(3) As String

            ' A year of 3000 prints the fixed prefix "AF" instead of a year.
            If glTeamsDB(glData.Team).Year = 3000 Then
                PrintText(e, "AF " & Trim(glTeamsDB(glData.Team).Name), mLMargin, mTMargin + (mRowH * mThisRow), True, False, False, mFont + 3, mRowH)
            Else
                PrintText(e, Format(glTeamsDB(glData.Team).Year, "") & " " & Trim(glTeamsDB(glData.Team).Name), mLMargin, mTMargin + (mRowH * mThisRow), True, False, False, mFont + 3, mRowH)
            End If

            If glMiscDB.Playoff Then
                sLine = Web_Team.fGetLastPoSeries(glData.Team)
                PrintText(e, sLine, mLMargin + (mPrintWidth / 2), mTMargin + (mRowH * mThisRow), False, False, False, mFont + 3, mRowH)
            Else
                sLine = Format(glStandingsDB(glData.Team).W, "") & "-" & Format(glStandingsDB(glData.Team).l, "") & ", "
                sLine = sLine & Library_AllProjects.fGetTH(glStandingsDB(glData.Team).DivPos) & " in " & Trim(glConfDB(glTeamsDB(glData.Team).Conf).Name) & " " & Trim(glDivDB(glTeamsDB(glData.Team).Div).Name)
                PrintText(e, sLine, mLMargin + (mPrintWidth / 2), mTMargin + (mRowH * mThisRow), False, False, False, mFont + 3, mRowH)
            End If

            ' When the first manager has no recorded wins, the team's totals are written into that
            ' slot. This changes the global team record, not just the printed text, and it also
            ' widens the first manager's game range used below.
            If glTeamsDB(glData.Team).ManagerW(1) = 0 Then
                glTeamsDB(glData.Team).ManagerW(1) = glTeamsDB(glData.Team).W
                glTeamsDB(glData.Team).ManagerL(1) = glTeamsDB(glData.Team).l
            End If

            ' Tallies wins and losses per manager by walking up to 200 game slots in order. lY
            ' picks the manager from cumulative W+L: with manager 1 at 30-20, games 1-50 count for
            ' manager 1, and game 51 counts for manager 2 only if manager 2's W+L is above 0,
            ' otherwise for manager 3.
            For i = 1 To 200
                If glTeamGamesDB(glData.Team).Games(i) > 0 Then
                    lY = 1
                    If i > (glTeamsDB(glData.Team).ManagerW(1) + glTeamsDB(glData.Team).ManagerL(1)) Then lY = 2
                    If i > (glTeamsDB(glData.Team).ManagerW(2) + glTeamsDB(glData.Team).ManagerL(2) + glTeamsDB(glData.Team).ManagerW(1) + glTeamsDB(glData.Team).ManagerL(1)) Then lY = 3
                    ' Only archived, non-cancelled games count. A tie counts as a loss when this
                    ' team is Team(0) and as a win when it is Team(1), because only the strict
                    ' "greater than" is tested.
                    If glScheduleDB(glTeamGamesDB(glData.Team).Games(i)).Archived = True And glScheduleDB(glTeamGamesDB(glData.Team).Games(i)).Cancelled = False Then
                        If glScheduleDB(glTeamGamesDB(glData.Team).Games(i)).Team(0) = glData.Team Then
                            If glScheduleDB(glTeamGamesDB(glData.Team).Games(i)).Score(0, 0) > glScheduleDB(glTeamGamesDB(glData.Team).Games(i)).Score(0, 1) Then
                                aTR(lY, 1) = aTR(lY, 1) + 1
                            Else
                                aTR(lY, 2) = aTR(lY, 2) + 1
                            End If
                        ElseIf glScheduleDB(glTeamGamesDB(glData.Team).Games(i)).Team(1) = glData.Team Then
                            If glScheduleDB(glTeamGamesDB(glData.Team).Games(i)).Score(0, 0) > glScheduleDB(glTeamGamesDB(glData.Team).Games(i)).Score(0, 1) Then
                                aTR(lY, 2) = aTR(lY, 2) + 1
                            Else
                                aTR(lY, 1) = aTR(lY, 1) + 1
                            End If
                        End If
                    End If
                End If
            Next

            ' An override string replaces all manager lines and is printed as is, without a
            ' tallied record.
            If glTeamsDB(glData.Team).ManagerOverride <> "" Then
                sManager(1) = glTeamsDB(glData.Team).ManagerOverride
            Else
                sManager(1) = Trim(glTeamsDB(glData.Team).Manager(1))
                sManager(1) = sManager(1) & " (" & Format(aTR(1, 1), "") & "-" & Format(aTR(1, 2), "") & ")"
                If Trim(glTeamsDB(glData.Team).Manager(2)) <> "" Then
                    sManager(2) = Trim(glTeamsDB(glData.Team).Manager(2))
                    sManager(2) = sManager(2) & " (" & Format(aTR(2, 1), "") & "-" & Format(aTR(2, 2), "") & ")"
                End If
                If Trim(glTeamsDB(glData.Team).Manager(3)) <> "" Then
                    sManager(3) = Trim(glTeamsDB(glData.Team).Manager(3))
                    sManager(3) = sManager(3) & " (" & Format(aTR(3, 1), "") & "-" & Format(aTR(3, 2), "") & ")"
                End If
            End If

            ' Restarts at row 0 so the manager lines sit at rows 1 to 3 under the title, whatever
            ' row the caller had set.
            mThisRow = 0
            For i = 1 To 3
                If Trim(sManager(i)) <> "" Then
                    mThisRow = mThisRow + 1
                    PrintText(e, sManager(i), mLMargin, mTMargin + (mRowH * mThisRow), False, False, False, mFont + 1, mRowH)
                End If
            Next

            ' The park name is always placed on row 1, beside the first manager line.
            PrintText(e, Trim(glParkDB(glTeamsDB(glData.Team).Park).PName(0)), mLMargin + (mPrintWidth / 2), mTMargin + (mRowH * 1), False, False, False, mFont + 2, mRowH)
            mThisRow = mThisRow + 2
        End Sub

        ''' <summary>
        ''' Selects batting stat entries for the current team that have any nonzero value in
        ''' Data(4..45, 0, 0) and whose batter record passes fNotPitcher_T, then orders them by
        ''' name.
        ''' </summary>
        Sub SortPlayers_Team_B()
            Dim X As Integer, PName1 As String, PName2 As String, PID1 As Integer
            Dim PID2 As Integer, bOK As Boolean, i As Integer, GStats As Boolean
            Dim bP As Integer, Team As Integer, sT As Single

            ReDim mSort(0)

            For X = 1 To glPTStatsB.Count - 1
                GStats = False
                For i = 4 To 45
                    If glPTStatsB(X).Data(i, 0, 0) > 0 Then GStats = True : Exit For
                Next i
                bP = 0
                ' Data(1, 0, 0) is the index into glUIDDB; the variable named Team holds that
                ' index, not a team number.
                Team = glPTStatsB(X).Data(1, 0, 0)
                ' Finds the batter record this player has on this team through up to six reverse
                ' links. The last match wins. If none matches, the first batter card with this UID
                ' is used.
                For i = 0 To 5
                    If glUIDDB(Team).ReverseID_BT(i) > 0 Then
                        If glUIDDB(Team).ReverseID_BT(i) = glData.Team Then bP = glUIDDB(Team).ReverseID_BID(i)
                    End If
                Next i

                If GStats = True Then
                    If glPTStatsB(X).Data(2, 0, 0) = glData.Team Then
                        ' bP has to be set before fNotPitcher_T reads glBattersDB(bP), so the
                        ' lookup by UID fills it when no reverse link matched.
                        If bP = 0 Then bP = fFindBatterByUID(Team)
                        If fNotPitcher_T(bP) = True Then
                            ReDim Preserve mSort(UBound(mSort) + 1)
                            mSort(UBound(mSort)) = X
                        End If
                    End If
                End If
            Next X

            ' A bubble sort on surname followed by given name, joined without a separator and
            ' compared as strings. Passes repeat until one makes no swap; with 0 or 1 entries the
            ' inner loop does not run at all.
            Do
                bOK = True
                For X = 1 To UBound(mSort) - 1
                    PID1 = glPTStatsB(mSort(X)).Data(1, 0, 0)
                    PID2 = glPTStatsB(mSort(X + 1)).Data(1, 0, 0)
                    PName1 = Trim(glUIDDB(PID1).sName) & Trim(glUIDDB(PID1).cName)
                    PName2 = Trim(glUIDDB(PID2).sName) & Trim(glUIDDB(PID2).cName)
                    If PName1 > PName2 Then
                        sT = mSort(X)
                        mSort(X) = mSort(X + 1)
                        mSort(X + 1) = sT
                        bOK = False
                    End If
                Next X
            Loop Until bOK = True
        End Sub

        ''' <summary>
        ''' Selects fielding entries for the current team whose Data(3, 0) is above 1 and sorts them
        ''' by name. PrintPlayers_Team_F later prints only those whose Data(3, 0) is 2 through 9.
        ''' </summary>
        Sub SortPlayers_Team_F()
            Dim X As Integer, PName1 As String, PName2 As String, PID1 As Integer
            Dim PID2 As Integer, bOK As Boolean, sT As Single
            ReDim mSort(0)

            For X = 1 To glPTStatsF.Count - 1
                If glPTStatsF(X).Data(2, 0) = glData.Team Then
                    If glPTStatsF(X).Data(3, 0) > 1 Then
                        ReDim Preserve mSort(UBound(mSort) + 1)
                        mSort(UBound(mSort)) = X
                    End If
                End If
            Next X

            Do
                bOK = True
                For X = 1 To UBound(mSort) - 1
                    PID1 = glPTStatsF(mSort(X)).Data(1, 0)
                    PID2 = glPTStatsF(mSort(X + 1)).Data(1, 0)
                    PName1 = Trim(glUIDDB(PID1).sName) & Trim(glUIDDB(PID1).cName)
                    PName2 = Trim(glUIDDB(PID2).sName) & Trim(glUIDDB(PID2).cName)
                    If PName1 > PName2 Then
                        sT = mSort(X)
                        mSort(X) = mSort(X + 1)
                        mSort(X + 1) = sT
                        bOK = False
                    End If
                Next X
            Loop Until bOK = True

        End Sub

        ''' <summary>
        ''' Same filter and name sort as the batting list, minus the batter-record check: any
        ''' pitching entry for this team with a nonzero value in Data(4..45, 0, 0) is kept.
        ''' </summary>
        Sub SortPlayers_Team_P()
            Dim X As Integer, PName1 As String, PName2 As String, PID1 As Integer
            Dim PID2 As Integer, bOK As Boolean, i As Integer, GStats As Boolean
            Dim sT As Single

            ReDim mSort(0)

            For X = 1 To glPTStatsP.Count - 1
                GStats = False
                For i = 4 To 45
                    If glPTStatsP(X).Data(i, 0, 0) > 0 Then GStats = True : Exit For
                Next i

                If GStats = True Then
                    If glPTStatsP(X).Data(2, 0, 0) = glData.Team Then
                        ReDim Preserve mSort(UBound(mSort) + 1)
                        mSort(UBound(mSort)) = X
                    End If
                End If
            Next X

            Do
                bOK = True
                For X = 1 To UBound(mSort) - 1
                    PID1 = glPTStatsP(mSort(X)).Data(1, 0, 0)
                    PID2 = glPTStatsP(mSort(X + 1)).Data(1, 0, 0)
                    PName1 = Trim(glUIDDB(PID1).sName) & Trim(glUIDDB(PID1).cName)
                    PName2 = Trim(glUIDDB(PID2).sName) & Trim(glUIDDB(PID2).cName)
                    If PName1 > PName2 Then
                        sT = mSort(X)
                        mSort(X) = mSort(X + 1)
                        mSort(X + 1) = sT
                        bOK = False
                    End If
                Next X
            Loop Until bOK = True
        End Sub

        ''' <summary>
        ''' Adds RealF_T(1, 2..9). The result is True when that sum is positive or when RealF_T(1,
        ''' 1) is also zero, so it is False only when slot 1 alone is nonzero. For example, (5, 0,
        ''' ..., 0) gives False, while (5, 1, 0, ...) gives True.
        ''' </summary>
        Function fNotPitcher_T(ByVal sP As Integer) As Boolean
            Dim lG As Integer, i As Integer
            For i = 2 To 9
                lG = lG + glBattersDB(sP).Stats.RealF_T(1, i)
            Next i
            fNotPitcher_T = lG > 0
            If lG = 0 And glBattersDB(sP).Stats.RealF_T(1, 1) = 0 Then fNotPitcher_T = True
        End Function

        ''' <summary>
        ''' Prints one line per entry in mSort, which must be the sorted batting list, starting on
        ''' the current mThisRow. Each line has the name in a left box followed by 22 right-aligned
        ''' columns.
        ''' </summary>
        Sub PrintPlayers_Team_B(ByVal e As System.Drawing.Printing.PrintPageEventArgs)
            If UBound(mSort) = 0 Then Exit Sub

            Dim sHead As String, CT As String
            sHead = "B*Age*Avg*vLH*vRH*G*AB*R*H*2B*3B*HR*RBI*BB*HBP*SH*SF*SO*SB*CS*SLG*OBP"
            ' Each two-character group in CT picks the source for the column with the same
            ' position in sHead. Column B reads Mid(CT, 2B-1, 2): B=1 gives "-1", B=3 gives "15",
            ' and B=4 gives "-3".
            CT = "-1-215-3-40304050607080910132219201411121716"
            Dim aHead() As String, lRowW As Single, lBoxW As Single, i As Integer
            Dim PR As Integer, sD As String, B As Integer, DataL As Integer, X As Integer, Tm As Integer

            aHead = Split(sHead, "*")
            ' Names take 15% of the width, and the remaining 85% is split into 22 columns. At
            ' width 770 that is a 115.5 name box and 29.75 per column. Text is right-aligned at
            ' each column's right edge.
            lRowW = (mPrintWidth * 0.85) / 22
            lBoxW = (mPrintWidth * 0.15)
            PrintText(e, "BATTING", mLMargin, mTMargin + (mRowH * mThisRow), True, False, False, mFont, mRowH)
            For i = 0 To UBound(aHead)
                PrintTextR(e, aHead(i), mLMargin + lBoxW + (lRowW * (i + 1)), mTMargin + (mRowH * mThisRow), True, False, False, mFont, mRowH)
            Next i
            For X = 1 To UBound(mSort)
                mThisRow = mThisRow + 1
                ' Tm is the glUIDDB index; the same reverse-link search as in the sort resolves
                ' PR, the glBattersDB record used for the handedness and age columns.
                Tm = glPTStatsB(mSort(X)).Data(1, 0, 0)
                PR = 0
                For i = 0 To 5
                    If glUIDDB(Tm).ReverseID_BT(i) > 0 Then
                        If glUIDDB(Tm).ReverseID_BT(i) = glData.Team Then
                            PR = glUIDDB(Tm).ReverseID_BID(i)
                        End If
                    End If
                Next i
                If PR = 0 Then PR = fFindBatterByUID(Tm)
                sD = Trim(glUIDDB(glPTStatsB(mSort(X)).Data(1, 0, 0)).sName) & ", " & Trim(glUIDDB(glPTStatsB(mSort(X)).Data(1, 0, 0)).cName)
                PrintText(e, sD, mLMargin, mTMargin + (mRowH * mThisRow), False, False, False, mFont, mRowH)
                For B = 1 To UBound(aHead) + 1
                    DataL = Val(Mid(CT, 1 + ((B - 1) * 2), 2))
                    Select Case DataL
                        Case -1
                            ' Bats values outside 1 to 3 leave sD holding the previous text, which
                            ' here is the player's name.
                            Select Case glBattersDB(PR).Bats
                                Case 1 : sD = "R"
                                Case 2 : sD = "L"
                                Case 3 : sD = "B"
                            End Select
                        ' An age of 0 prints as "-".
                        Case -2 : sD = Format(glBattersDB(PR).Age, "") : If sD = "0" Then sD = "-"
                        Case -3 : sD = Format(glPTStatsB(mSort(X)).Data(15, 2, 0), "#.000")
                        Case -4 : sD = Format(glPTStatsB(mSort(X)).Data(15, 1, 0), "#.000")
                        ' Values 15 to 17 print with three decimals; every other code prints
                        ' unformatted.
                        Case 15, 16, 17 : sD = Format(glPTStatsB(mSort(X)).Data(DataL, 0, 0), "#.000")
                        Case Else : sD = Format(glPTStatsB(mSort(X)).Data(DataL, 0, 0), "")
                    End Select
                    PrintTextR(e, sD, mLMargin + lBoxW + (lRowW * B), mTMargin + (mRowH * mThisRow), False, False, False, mFont, mRowH)
                Next B
            Next X
        End Sub

        ''' <summary>
        ''' Draws fielding tables for positions 2 to 9 in three side-by-side groups: 2-3, 4-6 and
        ''' 7-9. Each group starts at the row where the routine was entered. Each position takes two
        ''' rows for its heading plus one row per matching player.
        ''' </summary>
        Sub PrintPlayers_Team_F(ByVal e As System.Drawing.Printing.PrintPageEventArgs)
            If UBound(mSort) = 0 Then Exit Sub

            Dim sHead As String, CT As String, dOff As Integer = mThisRow, lOff As Integer
            sHead = "PCT*G*PO*A*E*DP*PB"
            CT = "09040506070814"
            Dim aHead() As String, lBoxW As Integer, lRowW As Integer, i As Integer, j As Integer
            aHead = Split(sHead, "*")
            ' Both widths are whole numbers: a 10% name box, with the rest of a 30% group split
            ' into 7 columns. At width 770 that is 77 and (231 - 77) / 7 = 22.
            lBoxW = mPrintWidth * 0.1
            lRowW = ((mPrintWidth * 0.3) - lBoxW) / 7

            For i = 2 To 9
                ' At positions 4 and 7, the row goes back to the saved start and the group shifts
                ' right by a third of the width.
                If i = 4 Or i = 7 Then mThisRow = dOff : lOff = lOff + (mPrintWidth / 3)
                mThisRow = mThisRow + 2
                PrintText(e, Library_Baseball.fGetFieldPos(i), mLMargin + lOff, mTMargin + (mRowH * mThisRow), True, False, False, mFont, mRowH)
                ' CInt(True) is -1 in Visual Basic, so every position except 2 drops the last
                ' heading and the last CT code. Position 2 shows seven columns and the others show
                ' six.
                For j = 0 To UBound(aHead) + CInt(i <> 2)
                    PrintTextR(e, aHead(j), mLMargin + lBoxW + (lRowW * (j + 1)) + lOff, mTMargin + (mRowH * mThisRow), True, False, False, mFont, mRowH)
                Next j
                Dim lP As Integer = 0
                For X As Integer = 1 To UBound(mSort)
                    ' One pass over the whole sorted list per position, so players stay in name
                    ' order within each position.
                    If glPTStatsF(mSort(X)).Data(3, 0) = i Then
                        mThisRow = mThisRow + 1
                        lP = lP + 1
                        Dim lYear As Integer = glPTStatsF(mSort(X)).Data(1, 0)
                        Dim sD As String = Trim(glUIDDB(glPTStatsF(mSort(X)).Data(1, 0)).sName)
                        PrintText(e, sD, mLMargin + lOff, mTMargin + (mRowH * mThisRow), False, False, False, mFont, mRowH)
                        For j = 1 To UBound(aHead) + 1 + CInt(i <> 2)
                            Dim DataL As Integer = Val(Mid(CT, 1 + ((j - 1) * 2), 2))
                            Select Case DataL
                                ' Only code 09 is formatted with three decimals; only the surname
                                ' is printed for fielders.
                                Case 9 : sD = Format(glPTStatsF(mSort(X)).Data(9, 0), "#0.000")
                                Case Else : sD = Format(glPTStatsF(mSort(X)).Data(DataL, 0), "")
                            End Select
                            PrintTextR(e, sD, mLMargin + lBoxW + (lRowW * j) + lOff, mTMargin + (mRowH * mThisRow), False, False, False, mFont, mRowH)
                        Next j
                    End If
                Next X
            Next i
        End Sub

        ''' <summary>
        ''' Prints the sorted pitching list like the batting table, with 19 columns. The name box is
        ''' 15% of the width and each column is 85% / 19.
        ''' </summary>
        Sub PrintPlayers_Team_P(ByVal e As System.Drawing.Printing.PrintPageEventArgs)
            If UBound(mSort) = 0 Then Exit Sub

            Dim sHead As String, CT As String
            sHead = "T*Age*W*L*ERA*G*GS*CG*SV*IP*H*R*ER*HR*BB*SO*WHIP*K/BB*K/9"
            CT = "-1-20304220506081011121314151618232627"
            Dim aHead() As String, lRowW As Single, lBoxW As Single, i As Integer
            Dim PR As Integer, sD As String, B As Integer, DataL As Integer, X As Integer, Tm As Integer

            aHead = Split(sHead, "*")
            lRowW = (mPrintWidth * 0.85) / 19
            lBoxW = (mPrintWidth * 0.15)
            PrintText(e, "PITCHING", mLMargin, mTMargin + (mRowH * mThisRow), True, False, False, mFont, mRowH)
            For i = 0 To UBound(aHead)
                PrintTextR(e, aHead(i), mLMargin + lBoxW + (lRowW * (i + 1)), mTMargin + (mRowH * mThisRow), True, False, False, mFont, mRowH)
            Next i

            For X = 1 To UBound(mSort)
                mThisRow = mThisRow + 1
                Tm = glPTStatsP(mSort(X)).Data(1, 0, 0)
                PR = 0
                For i = 0 To 5
                    If glUIDDB(Tm).ReverseID_PT(i) > 0 Then
                        If glUIDDB(Tm).ReverseID_PT(i) = glData.Team Then
                            PR = glUIDDB(Tm).ReverseID_PID(i)
                        End If
                    End If
                Next i
                ' With no reverse link for this team, falls back to the first glPitchersDB record,
                ' from index 1, whose UIDS equals the player's UID.
                If PR = 0 Then
                    For sP As Integer = 1 To glPitchersDB.Count - 1
                        If glPitchersDB(sP).UIDS = glUIDDB(Tm).UID Then
                            PR = sP : Exit For
                        End If
                    Next sP
                End If
                sD = Trim(glUIDDB(glPTStatsP(mSort(X)).Data(1, 0, 0)).sName) & ", " & Trim(glUIDDB(glPTStatsP(mSort(X)).Data(1, 0, 0)).cName)
                PrintText(e, sD, mLMargin, mTMargin + (mRowH * mThisRow), False, False, False, mFont, mRowH)
                For B = 1 To UBound(aHead) + 1
                    DataL = Val(Mid(CT, 1 + ((B - 1) * 2), 2))
                    Select Case DataL
                        Case -1
                            ' Throws 1 or 2 sets R or L, and a True Switch flag overrides either
                            ' with "B".
                            Select Case glPitchersDB(PR).Throws
                                Case 1 : sD = "R"
                                Case 2 : sD = "L"
                            End Select
                            If glPitchersDB(PR).Switch = True Then sD = "B"
                        Case -2 : sD = Format(glPitchersDB(PR).Age, "") : If sD = "0" Then sD = "-"
                        ' Prints the stored value split by 3 into a whole part and a remainder
                        ' after a dot: 200 prints as "66.2" and 201 as "67.0".
                        Case 11 : sD = Format(Int(glPTStatsP(mSort(X)).Data(DataL, 0, 0) / 3), "")
                            sD = sD & "." & Format(glPTStatsP(mSort(X)).Data(DataL, 0, 0) - (Int(glPTStatsP(mSort(X)).Data(DataL, 0, 0) / 3) * 3), "")
                        ' These codes print with two decimals.
                        Case 22, 23, 26, 27, 30 : sD = Format(glPTStatsP(mSort(X)).Data(DataL, 0, 0), "#0.00")
                        Case Else : sD = Format(glPTStatsP(mSort(X)).Data(DataL, 0, 0), "")

                    End Select
                    PrintTextR(e, sD, mLMargin + lBoxW + (lRowW * B), mTMargin + (mRowH * mThisRow), False, False, False, mFont, mRowH)
                Next B
            Next X

        End Sub
    End Class
End Module
