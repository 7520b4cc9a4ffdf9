Option Explicit On

Imports System.Drawing.Printing

Module Print_Stats

    ''' <summary>
    ''' Body text size in points; the title uses three points more.
    ''' </summary>
    Dim mFont As Integer = 7

    ''' <summary>
    ''' The next glSplitStatsSort entry to print. Each page carries on where the last one stopped.
    ''' </summary>
    Dim mNextRow As Integer

    ''' <summary>
    ''' Prints the statistics report that glRep has selected and sorted (GetBatStats or
    ''' GetPitchStats, then SortBatStats or SortPitchStats): one line per player in sort order, the
    ''' totals line at the end. glRep.Real marks a batting report (Display_RR sets it for batting
    ''' and clears it for pitching); glRep.FPos = 1 keeps the first 50 players.
    ''' </summary>
    Public Class c_PrintStats
        Inherits PrintDocument

        Private Sub PrintStats_BeginPrint(sender As Object, e As PrintEventArgs) Handles MyBase.BeginPrint
            mNextRow = 1
            Dim ps = Me.PrinterSettings
            ps.PrinterName = glUserOptions.DefaultPrinter 'primary printer
        End Sub

        Private Sub PrintStats_PrintPage(sender As Object, e As PrintPageEventArgs) Handles MyBase.PrintPage
            Dim mWidth, mHeight, mLeft, mRight, mTop, mBottom As Integer
            Dim mMarginX, mMarginY As Single
            Dim mRowH, mNameW, mColW As Single

            'PrintArea - width, height & right & bottom margin
            Dim pth As Printing.PageSettings = DefaultPageSettings
            mWidth = pth.PaperSize.Width
            mHeight = pth.PaperSize.Height
            mMarginX = pth.HardMarginX
            mMarginY = pth.HardMarginY
            ' Same rule as the leaders report: 40 hundredths from the paper edge, or the hard
            ' margin when that is larger.
            With pth.Margins
                .Left = If(40 - mMarginX < 0, mMarginX, 40 - mMarginX)
                If .Left < 0 Then .Left = mMarginX
                .Right = .Left
                .Top = If(40 - mMarginY < 0, mMarginY, 40 - mMarginY)
                If .Top < 0 Then .Top = mMarginY
                .Bottom = .Top
                mLeft = .Left
                mRight = .Right
                mTop = .Top
                mBottom = .Bottom
            End With
            mWidth = mWidth - (mLeft + mRight + (mMarginX * 2))
            mHeight = mHeight - (mTop + mBottom + (mMarginY * 2))

            ' The columns are the player-card columns of reports_split.xml, the same set the
            ' player report prints.
            Dim iRep As Integer = 2
            If glRep.Real Then iRep = 1
            Dim sHead As String = "", sFormat As String = "", sCols As String = ""
            GetReport(sHead, sFormat, False, iRep)
            GetStats(sCols, False, True, iRep)
            Dim mHead() As String = Split(sHead, "*")
            Dim nCols As Integer = Len(sCols) \ 3

            ' 25 percent of the width goes to the player and his team, the rest to the stat
            ' columns. The page is laid out as 66 rows.
            mNameW = mWidth * 0.25
            mColW = mWidth * 0.75 / nCols
            mRowH = mHeight / 66

            Dim sTitle As String = glYear
            If iRep = 1 Then sTitle &= " Batting" Else sTitle &= " Pitching"
            If glRep.TeamF > 0 Then sTitle &= " - " & Trim(glConfDB(glRep.TeamF).sName)
            If glRep.Sort > 0 Then sTitle &= " (" & mHead(glRep.Sort - 1) & ")"
            PrintText(e, sTitle, mLeft, mTop, True, False, False, mFont + 3, mRowH)
            PrintTextR(e, Today(), mLeft + mWidth, mTop, True, False, False, mFont, mRowH)

            PrintText(e, "Player", mLeft, mTop + (mRowH * 2), False, False, True, mFont, mRowH)
            PrintTextR(e, "Team", mLeft + mNameW, mTop + (mRowH * 2), False, False, True, mFont, mRowH)
            For i As Integer = 1 To nCols
                Dim iStat As Integer = Val(Mid(sCols, 1 + ((i - 1) * 3), 3))
                PrintTextR(e, mHead(iStat - 1), mLeft + mNameW + (mColW * i), mTop + (mRowH * 2), False, False, True, mFont, mRowH)
            Next i

            Dim iLast As Integer = UBound(glSplitStatsSort)
            If glRep.FPos = 1 And iLast > 50 Then iLast = 50
            Dim r As Integer = 3
            ' Rows 3 to 63 take players; two rows stay free for the totals line.
            Do While mNextRow <= iLast And r < 64
                Dim iPID As Integer = glSplitStats(glSplitStatsSort(mNextRow)).Data(1)
                PrintText(e, Format(mNextRow) & ". " & fGetName(iPID), mLeft, mTop + (mRowH * r), False, False, False, mFont, mRowH)
                PrintTextR(e, fGetTeamString(iPID, iRep), mLeft + mNameW, mTop + (mRowH * r), False, False, False, mFont, mRowH)
                PrintStatsLine(e, glSplitStats(glSplitStatsSort(mNextRow)).Data, sCols, sFormat, mLeft + mNameW, mColW, mTop + (mRowH * r), mRowH, False)
                mNextRow += 1
                r += 1
            Loop

            If mNextRow <= iLast Then
                e.HasMorePages = True
            Else
                r += 1
                PrintText(e, "Totals", mLeft, mTop + (mRowH * r), True, False, False, mFont, mRowH)
                PrintStatsLine(e, glSplitStats(0).Data, sCols, sFormat, mLeft + mNameW, mColW, mTop + (mRowH * r), mRowH, True)
                e.HasMorePages = False
            End If
        End Sub

        ''' <summary>
        ''' One line of figures: each column's stat number picks its value and its format digit
        ''' (0 plain, 1 to 3 decimals, 4 a percentage, 5 outs as innings.thirds, 6 outs as whole
        ''' innings), as the player report formats them.
        ''' </summary>
        Sub PrintStatsLine(e As PrintPageEventArgs, Data() As Single, sCols As String, sFormat As String, X As Single, ColW As Single, Y As Single, RowH As Single, bBold As Boolean)
            For i As Integer = 1 To Len(sCols) \ 3
                Dim iStat As Integer = Val(Mid(sCols, 1 + ((i - 1) * 3), 3))
                Dim Stat As String = ""
                Select Case Val(Mid(sFormat, iStat, 1))
                    Case 0
                        Stat = Format(Data(iStat))
                    Case 1
                        Stat = Format(Data(iStat), "#,##0.0")
                    Case 2
                        Stat = Format(Data(iStat), "#,##0.00")
                    Case 3
                        Stat = Format(Data(iStat), "#,##.000")
                    Case 4
                        Stat = Format(Data(iStat) * 100, "#,##0.0")
                    Case 5
                        Dim iDimel As Single = Int(Data(iStat) / 3)
                        iDimel = iDimel + ((Data(iStat) - (iDimel * 3)) / 10)
                        Stat = Format(iDimel, "#,##0.0")
                    Case 6
                        Stat = Format(Data(iStat) / 3, "#,##0")
                End Select
                PrintTextR(e, Stat, X + (ColW * i), Y, bBold, False, False, mFont, RowH)
            Next i
        End Sub

    End Class

End Module
