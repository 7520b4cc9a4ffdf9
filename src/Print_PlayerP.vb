''' <summary>
''' Prints a one-page report for the team in glData.Team: a header with the title, record or playoff
''' status, managers with their records, and the park, followed by batting, pitching and fielding
''' tables. PrintPage sets the margins and a 70-row grid, then calls the header and each
''' sort-then-print pair in turn, moving the shared row counter mThisRow down between sections. Each
''' Sort routine rebuilds the module-level mSort array with name-ordered indexes into its own stats
''' collection, and the matching Print routine reads it, so a sort must run directly before its own
''' print. Table columns come from a heading string and a packed string of two-character stat codes.
''' </summary>
Module Print_PlayerP
    ''' <summary>
    ''' Layout state shared by every routine and recomputed on each page: mRowH is one seventieth of
    ''' the usable height, and each text line is drawn at mTMargin + mRowH * mThisRow.
    ''' </summary>
    Private mRowH As Single, mPrintWidth As Integer
    ''' <summary>
    ''' Base font size; headings use mFont plus 1 to 3.
    ''' </summary>
    Private mFont As Integer = 7
    Private mThisRow As Integer, mLMargin As Integer, mTMargin As Integer
    ''' <summary>
    ''' Holds indexes into glPTStatsB, glPTStatsP or glPTStatsF, depending on which sort ran last.
    ''' Slot 0 is never filled, so entries run from 1, and a UBound of 0 means the team has none.
    ''' </summary>
    Private mSort() As Integer
    ''' <summary>
    ''' Print document whose events draw the report; HasMorePages is never set, so output is one
    ''' page.
    ''' </summary>
    Public Class c_PrintPlayerP
        Inherits Printing.PrintDocument

        Private Sub PrintPlayerP_BeginPrint(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintEventArgs) Handles Me.BeginPrint
            ' Sends output to the printer chosen in the user options, replacing whatever printer
            ' the document held.
            PrinterSettings.PrinterName = glUserOptions.DefaultPrinter
        End Sub
        Private Sub PrintPlayerP_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles Me.PrintPage
            Dim pageHeight As Integer, margins As Integer, lMargin As Integer, rMargin As Integer, tMargin As Integer, bMargin As Integer
            Dim HardX As Single, HardY As Single
            With DefaultPageSettings.PaperSize
                mPrintWidth = .Width
                pageHeight = .Height
            End With
            HardX = DefaultPageSettings.HardMarginX
            HardY = DefaultPageSettings.HardMarginY
            With DefaultPageSettings.Margins
                ' The left margin aims for a total offset of 40 once the hard margin is counted;
                ' if the hard margin alone exceeds 40, the hard margin itself is used. For
                ' example, HardX 12 gives Left 28 and HardX 50 gives Left 50.
                .Left = If(40 - HardX < 0, HardX, 40 - HardX)
                If .Left < 0 Then .Left = HardX
                .Right = .Left
                .Top = If(40 - HardY < 0, HardY, 40 - HardY)
                If .Top < 0 Then .Top = HardY
                .Bottom = .Top
                mLMargin = .Left : rMargin = .Right : mTMargin = .Top : bMargin = .Bottom
                ' Removes both margins and both hard margins from the paper width; for example,
                ' width 850, HardX 12 and Left 28 leave 850 - (56 + 24) = 770.
                mPrintWidth = mPrintWidth - (.Left + .Right + (HardX * 2))
                pageHeight = pageHeight - (.Top + .Bottom + (HardY * 2))
            End With
            ' Splits the usable height into 70 equal rows, and every vertical position is a row
            ' number times this height.
            mRowH = (pageHeight / 70)

            ' Sections stack downward through mThisRow. Each sort replaces mSort for the print
            ' that follows it, so this order of calls must be kept.
            mThisRow = 0
            PrintTeamHeader(e)
            SortPlayers_Team_B()
            PrintPlayers_Team_B(e)
            ' Two blank rows separate the sections even when the previous table printed nothing.
            mThisRow = mThisRow + 2
            SortPlayers_Team_P()
            PrintPlayers_Team_P(e)
            mThisRow = mThisRow + 2
            SortPlayers_Team_F()
            PrintPlayers_Team_F(e)
        End Sub
        ''' <summary>
        ''' Draws the title on row 0, manager lines from row 1 down on the left, and season status
        ''' and park on the right half; it leaves mThisRow two rows below the last manager line.
        ''' </summary>
        Sub PrintTeamHeader(e As System.Drawing.Printing.PrintPageEventArgs)
            Dim tStr As String
            Dim nG(3, 2) As Integer
            Dim iRow As Integer, x As Integer
            Dim PageT(3) As String

            ' A team whose year is 3000 gets an AF prefix in place of the year.
            If glTeamsDB(glData.Team).Year = 3000 Then
                PrintText(e, "AF " & Trim(glTeamsDB(glData.Team).Name), mLMargin, mTMargin + mRowH * mThisRow, True, False, False, mFont + 3, mRowH)
            Else
                PrintText(e, Format(glTeamsDB(glData.Team).Year, "") & " " & Trim(glTeamsDB(glData.Team).Name), mLMargin, mTMargin + mRowH * mThisRow, True, False, False, mFont + 3, mRowH)
            End If
            ' During playoffs the right side shows the last playoff series text; otherwise it
            ' shows W-L, the ordinal place from fGetTH, and the conference and division names.
            If glMiscDB.Playoff = True Then
                tStr = fGetLastPoSeries(glData.Team)
                PrintText(e, tStr, mLMargin + (mPrintWidth / 2), mTMargin + mRowH * mThisRow, False, False, False, mFont + 3, mRowH)
            Else
                tStr = Format(glStandingsDB(glData.Team).W, "") & "-" & Format(glStandingsDB(glData.Team).l, "") & ", "
                tStr = tStr & fGetTH(glStandingsDB(glData.Team).DivPos) & " in " & Trim(glConfDB(glTeamsDB(glData.Team).Conf).Name) & " " & Trim(glDivDB(glTeamsDB(glData.Team).Div).Name)
                PrintText(e, tStr, mLMargin + (mPrintWidth / 2), mTMargin + mRowH * mThisRow, False, False, False, mFont + 3, mRowH)
            End If
            ' With no recorded split, the first manager is credited with the whole team record.
            ' This writes back into glTeamsDB, so later prints see the seeded values.
            If glTeamsDB(glData.Team).ManagerW(1) = 0 Then
                glTeamsDB(glData.Team).ManagerW(1) = glTeamsDB(glData.Team).W : glTeamsDB(glData.Team).ManagerL(1) = glTeamsDB(glData.Team).l
            End If
            ' Walks the team's first 200 schedule slots and gives each game to a manager by its
            ' position. Slots up to manager 1's W+L go to row 1, later ones to row 2, and those
            ' past managers 1 and 2 combined go to row 3. With 40-30 and 20-10, slot 71 is row 2
            ' and slot 101 is row 3; if manager 2 has no games, slot 71 goes straight to row 3.
            For x = 1 To 200
                If glTeamGamesDB(glData.Team).Games(x) > 0 Then
                    iRow = 1
                    If x > glTeamsDB(glData.Team).ManagerW(1) + glTeamsDB(glData.Team).ManagerL(1) Then iRow = 2
                    If x > glTeamsDB(glData.Team).ManagerW(2) + glTeamsDB(glData.Team).ManagerL(2) + glTeamsDB(glData.Team).ManagerW(1) + glTeamsDB(glData.Team).ManagerL(1) Then iRow = 3

                    ' Only archived, non-cancelled games count. Score(0,0) above Score(0,1) is a
                    ' win when this team is Team(0) and a loss otherwise, so an equal score counts
                    ' as a loss in the first case and a win in the second.
                    If glScheduleDB(glTeamGamesDB(glData.Team).Games(x)).Archived = True And glScheduleDB(glTeamGamesDB(glData.Team).Games(x)).Cancelled = False Then
                        If glScheduleDB(glTeamGamesDB(glData.Team).Games(x)).Team(0) = glData.Team Then
                            If glScheduleDB(glTeamGamesDB(glData.Team).Games(x)).Score(0, 0) > glScheduleDB(glTeamGamesDB(glData.Team).Games(x)).Score(0, 1) Then
                                nG(iRow, 1) = nG(iRow, 1) + 1
                            Else
                                nG(iRow, 2) = nG(iRow, 2) + 1
                            End If
                        Else
                            If glScheduleDB(glTeamGamesDB(glData.Team).Games(x)).Score(0, 0) > glScheduleDB(glTeamGamesDB(glData.Team).Games(x)).Score(0, 1) Then
                                nG(iRow, 2) = nG(iRow, 2) + 1
                            Else
                                nG(iRow, 1) = nG(iRow, 1) + 1
                            End If
                        End If
                    End If
                End If
            Next x
            ' A non-empty override replaces all manager lines with that single text and no record;
            ' otherwise manager 1 is always listed, and managers 2 and 3 only when named.
            If glTeamsDB(glData.Team).ManagerOverride <> "" Then
                PageT(1) = glTeamsDB(glData.Team).ManagerOverride
            Else
                PageT(1) = Trim(glTeamsDB(glData.Team).Manager(1))
                PageT(1) = PageT(1) & " (" & Format(nG(1, 1), "") & "-" & Format(nG(1, 2), "") & ")"
                If Trim(glTeamsDB(glData.Team).Manager(2)) <> "" Then
                    PageT(2) = Trim(glTeamsDB(glData.Team).Manager(2))
                    PageT(2) = PageT(2) & " (" & Format(nG(2, 1), "") & "-" & Format(nG(2, 2), "") & ")"
                End If
                If Trim(glTeamsDB(glData.Team).Manager(3)) <> "" Then
                    PageT(3) = Trim(glTeamsDB(glData.Team).Manager(3))
                    PageT(3) = PageT(3) & " (" & Format(nG(3, 1), "") & "-" & Format(nG(3, 2), "") & ")"
                End If
            End If
            ' Restarts at row 0 so the manager lines begin on row 1, under the title.
            mThisRow = 0
            For x = 1 To 3
                If Trim(PageT(x)) <> "" Then
                    mThisRow = mThisRow + 1
                    PrintText(e, PageT(x), mLMargin, mTMargin + mRowH * mThisRow, False, False, False, mFont + 1, mRowH)
                End If
            Next x

            ' The park name is fixed to row 1 on the right, beside the first manager line, however
            ' many managers print.
            PrintText(e, Trim(glParkDB(glTeamsDB(glData.Team).Park).PName(0)), mLMargin + (mPrintWidth / 2), mTMargin + mRowH * 1, False, False, False, mFont + 2, mRowH)

            mThisRow = mThisRow + 2
        End Sub
        ''' <summary>
        ''' Collects this team's batting rows that have a positive value in any of Data slots 4 to
        ''' 45 and whose batter card passes fNotPitcher_T, then orders them by surname followed by
        ''' first name.
        ''' </summary>
        Sub SortPlayers_Team_B()
            Dim x As Integer, i As Integer, s1 As String, s2 As String
            Dim t1 As Integer, t2 As Integer, uid1 As Integer, uid2 As Integer
            Dim ok As Boolean, swap As Boolean, hasSomeStats As Boolean
            Dim t As Single

            ' Resets mSort to the unused slot 0; rows are appended from index 1.
            ReDim mSort(0)
            For x = 1 To glPTStatsB.Count - 1
                hasSomeStats = False
                For t1 = 4 To 45
                    If glPTStatsB(x).Data(t1, 0, 0) > 0 Then
                        hasSomeStats = True : Exit For
                    End If
                Next t1
                t2 = 0
                ' Finds this team's batter card for the UID by scanning the six reverse slots. A
                ' later matching slot overwrites an earlier one, and with no match t2 stays 0, so
                ' card 0 is the one tested.
                uid2 = glPTStatsB(x).Data(1, 0, 0)
                For uid1 = 0 To 5
                    If glUIDDB(uid2).ReverseID_BT(uid1) > 0 Then
                        If glUIDDB(uid2).ReverseID_BT(uid1) = glData.Team Then t2 = glUIDDB(uid2).ReverseID_BID(uid1)
                    End If
                Next uid1
                If hasSomeStats = True Then
                    If glPTStatsB(x).Data(2, 0, 0) = glData.Team Then
                        If fNotPitcher_T(t2) = True Then
                            ReDim Preserve mSort(UBound(mSort) + 1) : mSort(UBound(mSort)) = x
                        End If
                    End If
                End If
            Next x

            ' Bubble sort on the trimmed surname joined to the first name, repeated until a full
            ' pass makes no swap. With one entry or none the pass is empty and the loop ends at
            ' once.
            Do
                ok = True
                For x = 1 To UBound(mSort) - 1
                    t1 = glPTStatsB(mSort(x)).Data(1, 0, 0)
                    t2 = glPTStatsB(mSort(x + 1)).Data(1, 0, 0)
                    s1 = Trim(glUIDDB(t1).sName) & Trim(glUIDDB(t1).cName) : s2 = Trim(glUIDDB(t2).sName) & Trim(glUIDDB(t2).cName)
                    If s1 > s2 Then
                        t = mSort(x) : mSort(x) = mSort(x + 1) : mSort(x + 1) = t
                        ok = False
                    End If
                Next x

            Loop Until ok = True
        End Sub
        ''' <summary>
        ''' Collects this team's fielding rows whose position code in Data(3,0) is above 1, which
        ''' leaves out position 1, and sorts them by name. No stats filter applies here.
        ''' </summary>
        Sub SortPlayers_Team_F()
            Dim x As Integer, i As Integer, s1 As String, s2 As String
            Dim t1 As Integer, t2 As Integer, uid1 As Integer, uid2 As Integer
            Dim ok As Boolean, swap As Boolean, hasSomeStats As Boolean
            Dim t As Single

            ReDim mSort(0)
            For x = 1 To glPTStatsF.Count - 1
                If glPTStatsF(x).Data(2, 0) = glData.Team Then
                    If glPTStatsF(x).Data(3, 0) > 1 Then
                        ReDim Preserve mSort(UBound(mSort) + 1) : mSort(UBound(mSort)) = x
                    End If
                End If
            Next x

            ' Same bubble sort as the batting list, keyed on the UID in Data(1,0).
            Do
                ok = True
                For x = 1 To UBound(mSort) - 1
                    t1 = glPTStatsF(mSort(x)).Data(1, 0)
                    t2 = glPTStatsF(mSort(x + 1)).Data(1, 0)
                    s1 = Trim(glUIDDB(t1).sName) & Trim(glUIDDB(t1).cName) : s2 = Trim(glUIDDB(t2).sName) & Trim(glUIDDB(t2).cName)
                    If s1 > s2 Then
                        t = mSort(x) : mSort(x) = mSort(x + 1) : mSort(x + 1) = t
                        ok = False
                    End If
                Next x

            Loop Until ok = True
        End Sub

        ''' <summary>
        ''' Collects this team's pitching rows with a positive value in any of Data slots 4 to 45
        ''' and sorts them by name; unlike batting, there is no card lookup or position test.
        ''' </summary>
        Sub SortPlayers_Team_P()
            Dim x As Integer, i As Integer, s1 As String, s2 As String
            Dim t1 As Integer, t2 As Integer
            Dim ok As Boolean, swap As Boolean, hasSomeStats As Boolean
            Dim t As Single

            ReDim mSort(0)
            For x = 1 To glPTStatsP.Count - 1
                hasSomeStats = False
                For t1 = 4 To 45
                    If glPTStatsP(x).Data(t1, 0, 0) > 0 Then
                        hasSomeStats = True : Exit For
                    End If
                Next t1
                If hasSomeStats = True Then
                    If glPTStatsP(x).Data(2, 0, 0) = glData.Team Then
                        ReDim Preserve mSort(UBound(mSort) + 1) : mSort(UBound(mSort)) = x
                    End If
                End If

            Next x

            Do
                ok = True
                For x = 1 To UBound(mSort) - 1
                    t1 = glPTStatsP(mSort(x)).Data(1, 0, 0)
                    t2 = glPTStatsP(mSort(x + 1)).Data(1, 0, 0)
                    s1 = Trim(glUIDDB(t1).sName) & Trim(glUIDDB(t1).cName) : s2 = Trim(glUIDDB(t2).sName) & Trim(glUIDDB(t2).cName)
                    If s1 > s2 Then
                        t = mSort(x) : mSort(x) = mSort(x + 1) : mSort(x + 1) = t
                        ok = False
                    End If
                Next x

            Loop Until ok = True
        End Sub

        ''' <summary>
        ''' Decides from the RealF_T(1, 1 to 9) counts whether a batter card belongs in the batting
        ''' table. It returns true when positions 2 to 9 sum above zero, or when every position
        ''' including 1 is zero. For example, 30 at position 1 with zeros elsewhere gives false, and
        ''' 5 at position 6 gives true.
        ''' </summary>
        Function fNotPitcher_T(sP As Integer) As Boolean
            Dim t1 As Integer = 0

            For y = 2 To 9
                t1 = t1 + glBattersDB(sP).Stats.RealF_T(1, y)
            Next y

            fNotPitcher_T = (t1 > 0)
            If t1 = 0 And glBattersDB(sP).Stats.RealF_T(1, 1) = 0 Then
                fNotPitcher_T = True
            End If
        End Function

        ''' <summary>
        ''' Prints the BATTING heading and one row per entry in mSort; with no entries nothing
        ''' prints, not even the heading.
        ''' </summary>
        Sub PrintPlayers_Team_B(e As System.Drawing.Printing.PrintPageEventArgs)
            Dim i As Integer, x As Integer, uid As Integer, t2 As Integer
            Dim s As String, colH(21) As String, st() As String, colOffset As Single, nW As Single, field As String

            If UBound(mSort) = 0 Then Exit Sub

            colH(0) = "B*Age*Avg*vLH*vRH*G*AB*R*H*2B*3B*HR*RBI*BB*HBP*SH*SF*SO*SB*CS*SLG*OBP"
            ' Two-character codes, one per heading in colH(0), read with Val. Negative codes pick
            ' card fields or split averages (-1 Bats, -2 Age, -3 Data(15,2,0), -4 Data(15,1,0)),
            ' and positive codes are Data slots, such as 15 for Avg and 22 for HBP. All 22 codes
            ' must stay aligned with the 22 headings.
            colH(1) = "-1-215-3-40304050607080910132219201411121716"
            st = Split(colH(0), "*")
            ' Names take the left 15% of the width, and the other 85% is split into 22
            ' right-aligned columns. At width 770, nW is 115.5 and colOffset is 29.75, so column 1
            ' ends 145.25 past the left margin.
            colOffset = (mPrintWidth * 0.85) / 22
            nW = mPrintWidth * 0.15

            PrintText(e, "BATTING", mLMargin, mTMargin + mRowH * mThisRow, True, False, False, mFont, mRowH)
            For i = 0 To UBound(st)
                PrintTextR(e, st(i), mLMargin + nW + (colOffset * (i + 1)), mTMargin + mRowH * mThisRow, True, False, False, mFont, mRowH)
            Next i
            For x = 1 To UBound(mSort)
                mThisRow = mThisRow + 1
                uid = glPTStatsB(mSort(x)).Data(1, 0, 0)
                ' If no slot matches this team, the first batter card with this UID supplies Bats
                ' and Age.
                t2 = 0
                For x2 = 0 To 5
                    If glUIDDB(uid).ReverseID_BT(x2) > 0 Then
                        If glUIDDB(uid).ReverseID_BT(x2) = glData.Team Then t2 = glUIDDB(uid).ReverseID_BID(x2)
                    End If
                Next x2
                If t2 = 0 Then t2 = fFindBatterByUID(uid)

                s = Trim(glUIDDB(glPTStatsB(mSort(x)).Data(1, 0, 0)).sName) & ", " & Trim(glUIDDB(glPTStatsB(mSort(x)).Data(1, 0, 0)).cName)
                PrintText(e, s, mLMargin, mTMargin + mRowH * mThisRow, False, False, False, mFont, mRowH)
                For i = 1 To UBound(st) + 1
                    ' Picks the i-th code; for i = 3 it reads characters 5 and 6, '15', the Avg
                    ' slot.
                    Select Case Val(Mid(colH(1), 1 + (i - 1) * 2, 2))
                        Case -1 ' Bats
                            Select Case glBattersDB(t2).Bats
                                Case 1
                                    s = "R"
                                Case 2
                                    s = "L"
                                Case 3
                                    s = "B"
                            End Select
                        Case -2 ' Age
                            s = Format(glBattersDB(t2).Age, "")
                            ' An age of zero prints as a dash.
                            If s = "0" Then s = "-"
                        Case -3
                            s = Format(glPTStatsB(mSort(x)).Data(15, 2, 0), "#.000")
                        Case -4
                            s = Format(glPTStatsB(mSort(x)).Data(15, 1, 0), "#.000")
                        ' Slots 15 to 17 are rates printed without a leading zero, so 0.3 prints
                        ' as .300.
                        Case 15, 16, 17
                            s = Format(glPTStatsB(mSort(x)).Data(Val(Mid(colH(1), 1 + (i - 1) * 2, 2)), 0, 0), "#.000")
                        Case Else
                            s = Format(glPTStatsB(mSort(x)).Data(Val(Mid(colH(1), 1 + (i - 1) * 2, 2)), 0, 0), "")
                    End Select

                    PrintTextR(e, s, mLMargin + nW + (colOffset * i), mTMargin + mRowH * mThisRow, False, False, False, mFont, mRowH)
                Next i
            Next x
        End Sub

        ''' <summary>
        ''' Prints blocks for positions 2 to 9 in three side-by-side columns: 2 and 3 in the first,
        ''' 4 to 6 in the second, 7 to 9 in the third. Each block has a bold row with the position
        ''' name and stat titles, then one row per fielder at that position.
        ''' </summary>
        Sub PrintPlayers_Team_F(e As System.Drawing.Printing.PrintPageEventArgs)
            Dim x As Integer, i As Integer, uid As Integer, yr As Integer, t2 As Integer
            Dim s As String, colH(12) As String, st() As String, colOffset As Integer, nW As Integer, field As String
            Dim pRow As Integer, columnGap As Integer
            If UBound(mSort) = 0 Then Exit Sub

            ' pRow keeps the starting row so each new column returns to the same top line.
            pRow = mThisRow
            columnGap = 0
            colH(0) = "PCT*G*PO*A*E*DP*PB"
            ' Codes for PCT, G, PO, A, E, DP and PB, read two characters at a time as in the other
            ' tables.
            colH(1) = "09040506070814"
            st = Split(colH(0), "*")
            ' Each block spans a third of the width: 10% for names and the other 20% over seven
            ' columns. Integer fields round these, so width 770 gives nW 77 and colOffset 22.
            nW = mPrintWidth * 0.1
            colOffset = ((mPrintWidth * 0.3) - nW) / 7

            For f = 2 To 9
                ' At positions 4 and 7 the row counter returns to pRow and the x offset moves one
                ' third of the page to the right.
                If f = 4 Or f = 7 Then
                    mThisRow = pRow : columnGap = columnGap + (mPrintWidth / 3)
                End If
                mThisRow = mThisRow + 1
                PrintText(e, fGetFieldPos(f), mLMargin + columnGap, mTMargin + mRowH * mThisRow, True, False, False, mFont, mRowH)
                ' CInt(True) is -1 in Visual Basic, so every position except 2 drops the last
                ' column, PB; position 2 prints all seven.
                For i = 0 To UBound(st) + CInt(f <> 2)
                    PrintTextR(e, st(i), mLMargin + nW + (colOffset * (i + 1)) + columnGap, mTMargin + mRowH * mThisRow, True, False, False, mFont, mRowH)
                Next i
                t2 = 0
                For x = 1 To UBound(mSort)
                    If glPTStatsF(mSort(x)).Data(3, 0) = f Then
                        mThisRow = mThisRow + 1 : t2 = t2 + 1
                        uid = glPTStatsF(mSort(x)).Data(1, 0)
                        ' Only the surname prints here, to fit the narrower block.
                        s = Trim(glUIDDB(glPTStatsF(mSort(x)).Data(1, 0)).sName)
                        PrintText(e, s, mLMargin + columnGap, mTMargin + mRowH * mThisRow, False, False, False, mFont, mRowH)
                        For i = 1 To UBound(st) + 1 + CInt(f <> 2)
                            Select Case Val(Mid(colH(1), 1 + (i - 1) * 2, 2))
                                Case 9
                                    ' Fielding percentage keeps its leading zero, for example
                                    ' 0.985.
                                    s = Format(glPTStatsF(mSort(x)).Data(9, 0), "#0.000")
                                Case Else
                                    s = Format(glPTStatsF(mSort(x)).Data(Val(Mid(colH(1), 1 + (i - 1) * 2, 2)), 0), "")
                            End Select
                            PrintTextR(e, s, mLMargin + nW + (colOffset * i) + columnGap, mTMargin + mRowH * mThisRow, False, False, False, mFont, mRowH)
                        Next i
                    End If
                Next x
            Next f


        End Sub
        ''' <summary>
        ''' Prints the PITCHING heading and one row per sorted pitcher, in the batting layout but
        ''' with 19 columns across 85% of the width.
        ''' </summary>
        Sub PrintPlayers_Team_P(e As System.Drawing.Printing.PrintPageEventArgs)
            Dim x As Integer, i As Integer, uid As Integer, t2 As Integer
            Dim s As String, colH(26) As String, st() As String, colOffset As Single, nW As Single
            If UBound(mSort) = 0 Then Exit Sub

            colH(0) = "T*Age*W*L*ERA*G*GS*CG*SV*IP*H*R*ER*HR*BB*SO*WHIP*K/BB*K/9"
            ' 19 codes matching the headings: -1 Throws, -2 Age, then Data slots such as 22 for
            ' ERA, 11 for IP, and 23, 26 and 27 for WHIP, K/BB and K/9.
            colH(1) = "-1-20304220506081011121314151618232627"
            st = Split(colH(0), "*")
            colOffset = (mPrintWidth * 0.85) / 19
            nW = mPrintWidth * 0.15

            PrintText(e, "PITCHING", mLMargin, mTMargin + mRowH * mThisRow, True, False, False, mFont, mRowH)
            For i = 0 To UBound(st)
                PrintTextR(e, st(i), mLMargin + nW + (colOffset * (i + 1)), mTMargin + mRowH * mThisRow, True, False, False, mFont, mRowH)
            Next i
            For x = 1 To UBound(mSort)
                mThisRow = mThisRow + 1
                uid = glPTStatsP(mSort(x)).Data(1, 0, 0)
                ' Finds the pitcher card through the six reverse slots for this team. There is no
                ' fallback search, so with no match card 0 supplies Throws and Age.
                t2 = 0
                For x2 = 0 To 5
                    If glUIDDB(uid).ReverseID_PT(x2) > 0 Then
                        If glUIDDB(uid).ReverseID_PT(x2) = glData.Team Then t2 = glUIDDB(uid).ReverseID_PID(x2)
                    End If
                Next x2
                s = Trim(glUIDDB(glPTStatsP(mSort(x)).Data(1, 0, 0)).sName) & ", " & Trim(glUIDDB(glPTStatsP(mSort(x)).Data(1, 0, 0)).cName)
                PrintText(e, s, mLMargin, mTMargin + mRowH * mThisRow, False, False, False, mFont, mRowH)
                For i = 1 To UBound(st) + 1
                    Select Case Val(Mid(colH(1), 1 + (i - 1) * 2, 2))
                        ' Slot 11 holds outs: whole innings are outs divided by 3, and the
                        ' remaining outs print after the point, so 100 outs prints 33.1.
                        Case 11 ' IP
                            s = Format(Int(glPTStatsP(mSort(x)).Data(Val(Mid(colH(1), 1 + (i - 1) * 2, 2)), 0, 0) / 3), "")
                            s = s & "." & Format(glPTStatsP(mSort(x)).Data(Val(Mid(colH(1), 1 + (i - 1) * 2, 2)), 0, 0) - (Int(glPTStatsP(mSort(x)).Data(Val(Mid(colH(1), 1 + (i - 1) * 2, 2)), 0, 0) / 3) * 3), "")
                        Case 22, 23, 26, 27, 30
                            ' Ratio stats print with two decimals, so 3.456 prints as 3.46.
                            s = Format(glPTStatsP(mSort(x)).Data(Val(Mid(colH(1), 1 + (i - 1) * 2, 2)), 0, 0), "#0.00")
                        Case 24, 25, 28, 29
                            s = Format(glPTStatsP(mSort(x)).Data(Val(Mid(colH(1), 1 + (i - 1) * 2, 2)), 0, 0), "")

                        Case -1 ' Throws
                            Select Case glPitchersDB(t2).Throws
                                Case 1
                                    s = "R"
                                Case 2
                                    s = "L"
                            End Select
                            ' The Switch flag overrides the Throws value and prints B.
                            If glPitchersDB(t2).Switch = True Then s = "B"
                        Case -2 ' Age
                            s = Format(glPitchersDB(t2).Age, "")
                            If s = "0" Then s = "-"
                        Case Else
                            s = Format(glPTStatsP(mSort(x)).Data(Val(Mid(colH(1), 1 + (i - 1) * 2, 2)), 0, 0), "")
                    End Select
                    PrintTextR(e, s, mLMargin + nW + (colOffset * i), mTMargin + mRowH * mThisRow, False, False, False, mFont, mRowH)
                Next i
            Next x
        End Sub

    End Class
End Module
