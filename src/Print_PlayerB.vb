' Prints one batter's sheet, spilling split rows onto as many further pages as needed. The first
' page shows season lines: per-team replay and real lines when the player has more than one team,
' totals, then vs RHP and vs LHP. Split rows grouped under headings follow. PrintPage computes the
' print area into module-level fields that the helper Subs read. ShowPlayerB fills mStatsP and
' advances mThisRow before each row helper call, so it must run after PrintPage sets the layout.
' mNextR carries the split index from one page to the next, and BeginPrint resets it.
Option Explicit On

Imports System.Drawing.Printing

Module Print_PlayerB

    ''' <summary>
    ''' Base font size; headings use mFont + 2.
    ''' </summary>
    Dim mFont As Integer = 8

    Dim mNameW As Integer = 0
    Dim mColW As Integer = 0

    ''' <summary>
    ''' Row height, print width, current row and margins are set by PrintPage and read by every
    ''' helper that places text.
    ''' </summary>
    Dim mRowH As Single
    Dim mPrintWidth As Integer
    Dim mThisRow As Integer
    Dim mLMargin, mTMargin As Integer
    ''' <summary>
    ''' mStatsP holds the stat line the next row prints, indexed from 1; it is refilled before each
    ''' row.
    ''' </summary>
    Dim mSort() As Integer, mStatsP() As Single

    ''' <summary>
    ''' The split row the next page starts at; 0 until the first page runs out of rows.
    ''' </summary>
    Dim mNextR As Integer


    Public Class c_PrintPlayerB
        Inherits PrintDocument

        ''' <summary>
        ''' Resets mNextR so each print job starts with the season lines.
        ''' </summary>
        Private Sub PrintPlayerB_BeginPrint(sender As Object, e As PrintEventArgs) Handles MyBase.BeginPrint
            Dim ps = Me.PrinterSettings
            ps.PrinterName = glUserOptions.DefaultPrinter 'primary printer
            mNextR = 0
        End Sub

        Private Sub PrintPlayerB_PrintPage(sender As Object, e As PrintPageEventArgs) Handles MyBase.PrintPage
            Dim mHeight, iRight, iBottom As Integer
            Dim mMarginX, mMarginY As Single
            'PrintArea - width, height & right & bottom margin
            Dim pth As Printing.PageSettings = DefaultPageSettings
            mPrintWidth = pth.PaperSize.Width
            mHeight = pth.PaperSize.Height
            mMarginX = pth.HardMarginX
            mMarginY = pth.HardMarginY
            With pth.Margins
                ' Same rule as the leaders report: 40 minus the hard margin, or the hard margin
                ' itself when that exceeds 40.
                .Left = If(40 - mMarginX < 0, mMarginX, 40 - mMarginX)
                If .Left < 0 Then .Left = mMarginX
                .Right = .Left
                .Top = If(40 - mMarginY < 0, mMarginY, 40 - mMarginY)
                If .Top < 0 Then .Top = mMarginY
                .Bottom = .Top
                mLMargin = .Left
                iRight = .Right
                mTMargin = .Top
                iBottom = .Bottom
            End With
            mPrintWidth = mPrintWidth - (mLMargin + iRight + (mMarginX * 2))
            mHeight = mHeight - (mTMargin + iBottom + (mMarginY * 2))

            ' Names get 15% of the usable width and the other 85% is split into 20 stat columns. A
            ' width of 770 gives a name column of 116 after rounding and stat columns of 33.
            mNameW = mPrintWidth * 0.15
            mColW = mPrintWidth * 0.85 / 20
            mRowH = mHeight / 60
            ' Reset on every page so row positions restart at the top margin.
            mThisRow = 0
            ' Split rows that do not fit on this page go on a further one (mNextR).
            ShowPlayerB(e)
        End Sub

        Sub ShowPlayerB(e As PrintPageEventArgs)
            Dim sHSheet, sStatGrid, sStatLine, sRealAtTop, sRSheet As String
            Dim mRows() As String, mRRows() As String
            sStatLine = "" : sStatGrid = "" : sHSheet = "" : sRSheet = "" : sRealAtTop = ""
            GetReport(sHSheet, sStatGrid, False, 1)
            GetReport(sRSheet, sRealAtTop, True, 1)
            GetStats(sStatLine, False, False, 1)
            mRows = Split(sHSheet, "*")
            mRRows = Split(sRSheet, "*")

            Dim i, x, Rows As Integer

            ' Season lines print on the first page only; further pages carry on with the splits.
            If mNextR > 0 Then GoTo Splits
            ' Counts the nonzero team entries among the first six TeamBT slots; more than one
            ' means a line per team is printed.
            For x = 0 To 5
                If glUIDDB(glData.PID).TeamBT(x) > 0 Then i = i + 1
            Next x

            mThisRow = 1
            PrintText(e, "Season Totals", mLMargin, mTMargin + (mRowH * mThisRow), True, False, False, mFont + 2, mRowH)
            PrintPlayerStatsHeader(e, 1)
            Dim bbtDB As c_BattersDB

            Rows = 0
            If i > 1 Then
                ' The bound i - 1 is evaluated once when the loop starts, so the i = i + 1 inside
                ' adds no iterations.
                For iRow = 0 To i - 1
                    ' TeamBS(iRow) indexes this team's replay line in glPTStatsB. TeamBT(iRow) is
                    ' the team matched against glBattersDB.
                    Rows = glUIDDB(glData.PID).TeamBS(iRow)
                    bbtDB = New c_BattersDB
                    For iPly = 1 To glBattersDB.Count - 1
                        ' The search starts at index 1; when no record matches, bbtDB stays the
                        ' newly created c_BattersDB.
                        If glBattersDB(iPly).UID = glData.PID And glBattersDB(iPly).Team = glUIDDB(glData.PID).TeamBT(iRow) Then bbtDB = glBattersDB(iPly) : Exit For
                    Next iPly
                    mThisRow = mThisRow + 1
                    PrintText(e, fGetNameT(glUIDDB(glData.PID).TeamBT(iRow), False), mLMargin, mTMargin + (mRowH * mThisRow), False, False, False, mFont, mRowH)
                    ' ReDim clears the array, so slots not copied stay zero.
                    ReDim mStatsP(45)
                    For a = 1 To 45
                        mStatsP(a) = glPTStatsB(Rows).Data(a, 0, 0)
                    Next a
                    PrintPlayerReplayStatsB(e)
                    i = i + 1
                    ' Only slots 1 to 30 are overwritten, so slots 31 to 45 of the real row still
                    ' hold the replay values just printed.
                    For a = 1 To 30
                        mStatsP(a) = bbtDB.Stats.Real_T(a)
                    Next a
                    mThisRow = mThisRow + 1
                    PrintPlayerRealStatsB(e)
                Next iRow
            End If
            ' BatID indexes the player's combined line in glPStatsB; 0 skips the totals rows.
            Rows = glUIDDB(glData.PID).BatID
            If Rows > 0 Then
                mThisRow = mThisRow + 1
                PrintText(e, "Totals", mLMargin, mTMargin + (mRowH * mThisRow), False, False, False, mFont, mRowH)
                ReDim mStatsP(45)
                For a = 1 To 45
                    mStatsP(a) = glPStatsB(Rows).Data(a, 0, 0)
                Next a
                PrintPlayerReplayStatsB(e)
                i = i + 1
                Dim iRow As Integer
                For iRow = 1 To glBattersDB.Count - 1
                    ' The real season line comes from the record for the player screen's team. If
                    ' none matches, mStatsP still holds the replay numbers.
                    If glBattersDB(iRow).UID = glData.PID And glBattersDB(iRow).Team = glData.PlayerTeam Then
                        bbtDB = glBattersDB(iRow)
                        For pl = 1 To 30
                            mStatsP(pl) = bbtDB.Stats.Real_S(pl)
                        Next pl
                        Exit For
                    End If
                Next iRow
                mThisRow = mThisRow + 1
                PrintPlayerRealStatsB(e)
            End If
            mThisRow = mThisRow + 2
            PrintText(e, "Season Totals", mLMargin, mTMargin + (mRowH * mThisRow), True, False, False, mFont + 2, mRowH)
            PrintPlayerStatsHeader(e, 1)
            ' The third Data index selects the line: 0 is the season total used above, and 1 and 2
            ' feed the vs RHP and vs LHP rows. Rows still holds BatID here.
            For g = 1 To 2
                mThisRow = mThisRow + 1
                i = i + 1
                If g = 1 Then
                    PrintText(e, "vs RHP", mLMargin, mTMargin + (mRowH * mThisRow), False, False, False, mFont, mRowH)
                Else
                    PrintText(e, "vs LHP", mLMargin, mTMargin + (mRowH * mThisRow), False, False, False, mFont, mRowH)
                End If
                ReDim mStatsP(45)
                For s = 1 To 45
                    mStatsP(s) = glPStatsB(Rows).Data(s, g, 0)
                Next s
                PrintPlayerReplayStatsB(e)
            Next g

Splits:
            ' Rebuilt on every page, so continuation pages read the same rows by index.
            GetBatterSplits()
            Dim iCol As Integer = 0, r As Integer
            Dim mSplit As String
            For r = mNextR To glSplits.Count - 1
                ' A heading and a row take at most three rows and row 59 is the last; a further page
                ' starts with a heading.
                If r > mNextR And mThisRow > 56 Then mNextR = r : e.HasMorePages = True : Exit Sub
                mSplit = ""
                ' Headings mark the first row of each group: months 0 to 5, starter or sub 6 to 7,
                ' outcome 8 to 9, batting order 10 to 18, and opponents from 19. With
                ' glTeamsDB.Count 31, opponents are rows 19 to 48 and the Ballpark heading falls
                ' on row 49.
                Select Case r
                    Case 0
                        mSplit = "Month"
                    Case 6
                        mSplit = "Starter or Substitute"
                    Case 8
                        mSplit = "Game Outcome for Team"
                    Case 10
                        mSplit = "Batting Order Position"
                    Case 19
                        mSplit = "Opponent"
                    Case 19 + glTeamsDB.Count - 1
                        mSplit = "Ballpark"
                End Select
                ' The first row on each page also gets a heading, so a continued group has column
                ' labels; inside a group the title is empty. PrintPlayerStatsHeader draws on the
                ' title's row, so its labels sit to the title's right.
                If mSplit <> "" Or r = mNextR Then
                    mThisRow = mThisRow + 2
                    PrintText(e, mSplit, mLMargin, mTMargin + (mRowH * mThisRow), True, False, False, mFont + 2, mRowH)
                    PrintPlayerStatsHeader(e, 1)
                End If

                ' Column 25 decides whether a split row prints: zero or less skips it, though its
                ' group heading still prints.
                If glSplits(r).Data(25) > 0 Then
                    mThisRow = mThisRow + 1

                    If r < 19 Then
                        Dim iSplits() As String
                        ' One name per row index from 0 to 18.
                        iSplits = Split("Mar/Apr*May*June*July*August*Sep/Oct*Starter*Sub*Win*Loss*" &
                                         "Batting 1st*" & "Batting 2nd*" & "Batting 3rd*" & "Batting 4th*" &
                                         "Batting 5th*" & "Batting 6th*" & "Batting 7th*" & "Batting 8th*" & "Batting 9th", "*")
                        mSplit = iSplits(r)
                    ElseIf r < 18 + glTeamsDB.Count Then
                        ' Opponent rows map to glTeamSort from index 1, since r = 19 gives 19 -
                        ' 18.
                        mSplit = fGetNameT(glTeamSort(r - 18), False)
                    Else
                        ' Column 0 of a ballpark row holds its glParkDB index.
                        mSplit = Trim(glParkDB(glSplits(r).Data(0)).PName(0))
                    End If

                    PrintText(e, mSplit, mLMargin, mTMargin + (mRowH * mThisRow), False, False, False, mFont, mRowH)
                    ReDim mStatsP(45)
                    ' Split rows supply 30 columns; 31 to 45 stay zero after the ReDim.
                    For s = 1 To 30
                        mStatsP(s) = glSplits(r).Data(s)
                    Next s

                    PrintPlayerReplayStatsB(e)

                End If

            Next r
        End Sub

        ''' <summary>
        ''' GetStats returns three-digit stat numbers, one per printed column. GetReport's second
        ''' output holds a one-digit format code at each stat number's position.
        ''' </summary>
        Sub PrintPlayerReplayStatsB(e As PrintPageEventArgs)
            Dim sHSheet, sStatGrid, sStatLine As String
            Dim mRows() As String
            sStatLine = "" : sStatGrid = "" : sHSheet = ""
            GetReport(sHSheet, sStatLine, False, 1)
            GetStats(sStatGrid, False, True, 1)
            mRows = Split(sHSheet, "*")
            Dim Stat As String
            Dim iStat, iDec As Double
            Dim i As Integer
            ' A grid of "003015" gives two columns: stat 3 in column 1 and stat 15 in column 2.
            ' Each is right-aligned at mLMargin + mNameW + mColW*i.
            For i = 1 To Len(sStatGrid) / 3
                iStat = Val(Mid(sStatGrid, 1 + ((i - 1) * 3), 3))
                Stat = ""
                iDec = Val(Mid(sStatLine, iStat, 1))
                ' Code 4 prints the value times 100 with one decimal, and 6 prints a third of the
                ' value as a whole number. Code 5 and any unlisted code leave the cell empty in
                ' this replay row.
                Select Case iDec
                    Case 0
                        Stat = Format(mStatsP(iStat))
                    Case 1
                        Stat = Format(mStatsP(iStat), "#,##0.0")
                    Case 2
                        Stat = Format(mStatsP(iStat), "#,##0.00")
                    Case 3
                        Stat = Format(mStatsP(iStat), "#,##.000")
                    Case 4
                        Stat = Format(mStatsP(iStat) * 100, "#,##0.0")
                    Case 6
                        Stat = Format(mStatsP(iStat) / 3, "#,##0")
                End Select

                PrintTextR(e, Stat, mLMargin + mNameW + (mColW * i), mTMargin + (mRowH * mThisRow), False, False, False, mFont, mRowH)
            Next i
        End Sub

        ''' <summary>
        ''' Lays out columns like the replay row, but takes its column list and format codes from
        ''' the variants of GetReport and GetStats whose first boolean is True.
        ''' </summary>
        Sub PrintPlayerRealStatsB(e As PrintPageEventArgs)
            Dim sHSheet, sStatGrid, sStatLine As String
            Dim mRows() As String
            sStatLine = "" : sStatGrid = "" : sHSheet = ""
            GetReport(sHSheet, sStatLine, True, 1)
            GetStats(sStatGrid, True, True, 1)
            mRows = Split(sHSheet, "*")
            Dim Stat As String
            Dim iStat, iDec As Double
            Dim i As Integer
            For i = 1 To Len(sStatGrid) / 3
                iStat = Val(Mid(sStatGrid, 1 + ((i - 1) * 3), 3))
                Stat = ""
                iDec = Val(Mid(sStatLine, iStat, 1))
                Select Case iDec
                    Case 0
                        Stat = Format(mStatsP(iStat))
                    Case 1
                        Stat = Format(mStatsP(iStat), "#,##0.0")
                    Case 2
                        Stat = Format(mStatsP(iStat), "#,##0.00")
                    Case 3
                        Stat = Format(mStatsP(iStat), "#,##.000")
                    Case 4
                        Stat = Format(mStatsP(iStat) * 100, "#,##0.0")
                    ' Whole thirds are followed by the remainder as the tenths digit: 20 gives
                    ' Int(20/3) = 6 with remainder 2, printed as 6.2.
                    Case 5
                        Dim iDimel As Single
                        iDimel = Int(mStatsP(iStat) / 3)
                        iDimel = iDimel + ((mStatsP(iStat) - (iDimel * 3)) / 10)
                        Stat = Format(iDimel, "#,##0.0")
                    Case 6
                        Stat = Format(mStatsP(iStat) / 3, "#,##0")
                End Select

                PrintTextR(e, Stat, mLMargin + mNameW + (mColW * i), mTMargin + (mRowH * mThisRow), False, True, False, mFont, mRowH)
            Next i
        End Sub

        ''' <summary>
        ''' Uses the same column list as the replay rows, so each label sits over its values. Stat
        ''' number n takes the nth "*"-separated label of sHSheet, hence iStat - 1.
        ''' </summary>
        Sub PrintPlayerStatsHeader(e As PrintPageEventArgs, iWhich As Integer)
            Dim sHSheet, sStatGrid, sStatLine As String
            Dim mRows() As String
            sStatLine = ""
            sStatGrid = ""
            sHSheet = ""
            GetReport(sHSheet, sStatGrid, False, iWhich)
            GetStats(sStatLine, False, True, iWhich)
            mRows = Split(sHSheet, "*")
            Dim i As Integer
            Dim iStat As Double
            For i = 1 To Len(sStatLine) / 3
                iStat = Val(Mid(sStatLine, 1 + ((i - 1) * 3), 3))
                PrintTextR(e, mRows(iStat - 1), mLMargin + mNameW + (mColW * i), mTMargin + (mRowH * mThisRow), False, False, False, mFont, mRowH)
            Next i
        End Sub

    End Class

End Module
