''' <summary>
''' Prints a multi-game series boxscore: a linescore with per-game results, then batting and
''' pitching tables for each team, drawn through the Print_General text helpers.
''' c_PrintBoxscore_Series is the PrintDocument, and its PrintPage handler sets the page geometry in
''' the module fields, resets mThisRow to 0, and calls the header, batter and pitcher routines in
''' that order. Every routine places text at mTMargin + mRowH * mThisRow and advances mThisRow, so
''' each one depends on the rows used before it. The data come from the global arrays glSeriesR,
''' glSeriesB and glSeriesP, and glSeriesB_S and glSeriesP_S give the order of the player rows.
''' </summary>
Module Print_Boxscore_Series
    ''' <summary>
    ''' Row height in page units, set per page to one seventieth of the printable height.
    ''' </summary>
    Private mRowH As Single
    ''' <summary>
    ''' Printable width after margins; every column's x position is a fraction of it added to
    ''' mLMargin.
    ''' </summary>
    Private mPrintWidth As Integer
    ''' <summary>
    ''' Current row counter shared by all print routines, reset to 0 at the start of each page.
    ''' </summary>
    Private mThisRow As Integer
    Private mLMargin As Integer
    Private mTMargin As Integer
    ''' <summary>
    ''' mPage selects what PrintPage prints (1 or 2) and persists between pages; mFont is the point
    ''' size for table cells, while names and headlines use 10.
    ''' </summary>
    Private mPage As Integer = 1, mFont As Integer = 9
    Public Sub PrintBoxSeriesHeader(ByRef e As System.Drawing.Printing.PrintPageEventArgs)

        ' Print a series boxscore header

        Dim g As c_GA
        Dim Score(1) As Integer
        Dim SeriesHist As String
        Dim HeadLine As String
        Dim i As Integer
        Dim i2 As Integer
        Dim i3 As Integer
        Dim BX As Integer

        g = glGA(glData.RTSGame)

        ' Tallies games won from the per-game scores in rows 21 to 30, with column 0 for team 0
        ' and column 1 for team 1. The loop stops at the first game where both scores are zero, so
        ' at most 10 games count, and a game with equal nonzero scores is credited to team 1.
        For i = 1 To 10
            i2 = 20 + i
            If glSeriesR(i2, 0) + glSeriesR(i2, 1) > 0 Then
                If glSeriesR(i2, 0) > glSeriesR(i2, 1) Then
                    Score(0) += 1
                Else
                    Score(1) += 1
                End If
            Else
                Exit For
            End If
        Next
        SeriesHist = ""
        If Score(0) > Score(1) Then
            SeriesHist = Trim(fGetNameT(glGA(glData.RTSGame).Team(0).id, False))
            ' When glSeriesR(39, 0) is 1 the wording is "lead series", and any other value gives
            ' "win series". For example, tallies of 3 and 1 print team 0's name followed by "lead
            ' series 3-1".
            If glSeriesR(39, 0) = 1 Then
                SeriesHist &= " lead series " & Format(Score(0), "") & "-" & Format(Score(1), "")
            Else
                SeriesHist &= " win series " & Format(Score(0), "") & "-" & Format(Score(1), "")
            End If
        ElseIf Score(0) < Score(1) Then
            SeriesHist = Trim(fGetNameT(glGA(glData.RTSGame).Team(1).id, False))
            If glSeriesR(39, 0) = 1 Then
                SeriesHist &= " lead series " & Format(Score(1), "") & "-" & Format(Score(0), "")
            Else
                SeriesHist &= " win series " & Format(Score(1), "") & "-" & Format(Score(0), "")
            End If
        Else
            ' Equal tallies, including when no games were found, print as tied.
            SeriesHist = "Series tied " & Format(Score(1), "") & "-" & Format(Score(0), "")
        End If

        HeadLine = Trim(fGetNameT(glGA(glData.RTSGame).Team(0).id, False)) & " v " & Trim(fGetNameT(glGA(glData.RTSGame).Team(1).id, False)) & ", " & SeriesHist
        Print_General.PrintTextC(e, HeadLine, mLMargin + mPrintWidth / 2, mTMargin + mRowH * mThisRow, True, False, False, 10, mRowH)
        mThisRow += 2

        ' Inning headers 1 to 9 sit at 0.2 of the width plus i * 0.025 of it. Slot 10 is left
        ' empty, and the X, R, H and E columns take slots 11 to 14.
        i2 = 9
        For i = 1 To i2
            Print_General.PrintTextR(e, Format(i, ""), mLMargin + mPrintWidth * 0.2 + i * mPrintWidth * 0.025, mTMargin + mRowH * mThisRow, True, False, False, mFont, mRowH)
        Next
        BX = mLMargin + mPrintWidth * 0.2 + (i2 + 2) * mPrintWidth * 0.025
        Print_General.PrintTextR(e, "X", BX, mTMargin + mRowH * mThisRow, True, False, False, mFont, mRowH)
        BX += mPrintWidth * 0.025
        Print_General.PrintTextR(e, "R", BX, mTMargin + mRowH * mThisRow, True, False, False, mFont, mRowH)
        BX += mPrintWidth * 0.025
        Print_General.PrintTextR(e, "H", BX, mTMargin + mRowH * mThisRow, True, False, False, mFont, mRowH)
        BX += mPrintWidth * 0.025
        Print_General.PrintTextR(e, "E", BX, mTMargin + mRowH * mThisRow, True, False, False, mFont, mRowH)

        Dim SubT(1) As Integer

        For i = 0 To 1
            mThisRow += 1
            ' SubT starts at the team's run total from row 10, and each of innings 1 to 9 is
            ' subtracted from it, leaving the runs scored after the ninth. For example, a total of
            ' 6 with innings summing to 5 prints 1 under X, and a remainder of zero or less prints
            ' nothing.
            SubT(i) = CInt(glSeriesR(10, i))
            HeadLine = Trim(fGetNameT(glGA(glData.RTSGame).Team(i).id, False))
            Print_General.PrintText(e, HeadLine, mLMargin, mTMargin + mRowH * mThisRow, True, False, False, 10, mRowH)
            For i3 = 1 To 9
                Print_General.PrintTextR(e, Format(glSeriesR(i3, i), ""), mLMargin + mPrintWidth * 0.2 + i3 * mPrintWidth * 0.025, mTMargin + mRowH * mThisRow, False, False, False, mFont, mRowH)
                SubT(i) -= glSeriesR(i3, i)
            Next
            BX = mLMargin + mPrintWidth * 0.2 + (i2 + 2) * mPrintWidth * 0.025
            If SubT(i) > 0 Then
                Print_General.PrintTextR(e, Format(SubT(i), ""), BX, mTMargin + mRowH * mThisRow, False, False, False, mFont, mRowH)
            End If
            BX += mPrintWidth * 0.025
            ' Rows 10, 11 and 12 of glSeriesR fill the R, H and E columns, with the run total in
            ' bold.
            Print_General.PrintTextR(e, Format(glSeriesR(10, i), ""), BX, mTMargin + mRowH * mThisRow, True, False, False, mFont, mRowH)
            BX += mPrintWidth * 0.025
            Print_General.PrintTextR(e, Format(glSeriesR(11, i), ""), BX, mTMargin + mRowH * mThisRow, False, False, False, mFont, mRowH)
            BX += mPrintWidth * 0.025
            Print_General.PrintTextR(e, Format(glSeriesR(12, i), ""), BX, mTMargin + mRowH * mThisRow, False, False, False, mFont, mRowH)
        Next

        ' Series details

        HeadLine = ""
        ' Builds one line listing each game as the winner's short name with the winner's score
        ' first. For example, games scored 3-2 and 1-4 give "A: 3-2, B: 4-1", where A and B are
        ' the two short names. The stopping and tie rules match the tally above.
        For i = 1 To 10
            i2 = 20 + i
            If glSeriesR(i2, 0) + glSeriesR(i2, 1) > 0 Then
                If HeadLine <> "" Then
                    HeadLine &= ", "
                End If
                If glSeriesR(i2, 0) > glSeriesR(i2, 1) Then
                    HeadLine &= fGetSNameT(glGA(glData.RTSGame).Team(0).id, False)
                    HeadLine &= ": " & Format(glSeriesR(20 + i, 0), "") & "-"
                    HeadLine &= Format(glSeriesR(20 + i, 1), "")
                Else
                    HeadLine &= fGetSNameT(glGA(glData.RTSGame).Team(1).id, False)
                    HeadLine &= ": " & Format(glSeriesR(20 + i, 1), "") & "-"
                    HeadLine &= Format(glSeriesR(20 + i, 0), "")
                End If
            Else
                Exit For
            End If
        Next
        mThisRow += 1
        Print_General.PrintTextC(e, HeadLine, mLMargin + mPrintWidth / 2, mTMargin + mRowH * mThisRow, True, False, False, 10, mRowH)

        g = Nothing

    End Sub
    Public Sub PrintBoxSeriesBatters(ByRef e As System.Drawing.Printing.PrintPageEventArgs, ByVal iTeam As Integer)
        Dim g As c_GA
        Dim XOffset As Integer
        Dim BX As Integer
        Dim HeadLine As String
        Dim Col As String
        Dim i As Integer
        Dim LX As Integer
        Dim invScale As Single
        Dim thisCol As Integer
        Dim ThisV As String
        Dim f As Integer
        Dim j As Integer
        Dim p As String
        Dim f2 As Double

        ' Two rows separate this table from whatever was printed before it.
        mThisRow += 2
        g = glGA(glData.RTSGame)

        HeadLine = fGetNameT(g.Team(iTeam).id, False)

        XOffset = 0
        ' Column spacing as a fraction of the print width: the 12 stat columns end at 0.2 + 12 *
        ' 0.055 = 0.86 of the width, leaving room for the positions text.
        invScale = 0.055
        Print_General.PrintText(e, HeadLine, mLMargin + XOffset, mTMargin + mRowH * mThisRow, True, False, False, mFont, mRowH)
        BX = mLMargin + XOffset + mPrintWidth * 0.2 + mPrintWidth * invScale
        Print_General.PrintTextR(e, "G", BX, mTMargin + mRowH * mThisRow, True, False, False, mFont, mRowH)
        BX += mPrintWidth * invScale
        Print_General.PrintTextR(e, "AB", BX, mTMargin + mRowH * mThisRow, True, False, False, mFont, mRowH)
        BX += mPrintWidth * invScale
        Print_General.PrintTextR(e, "R", BX, mTMargin + mRowH * mThisRow, True, False, False, mFont, mRowH)
        BX += mPrintWidth * invScale
        Print_General.PrintTextR(e, "H", BX, mTMargin + mRowH * mThisRow, True, False, False, mFont, mRowH)
        BX += mPrintWidth * invScale
        Print_General.PrintTextR(e, "2B", BX, mTMargin + mRowH * mThisRow, True, False, False, mFont, mRowH)
        BX += mPrintWidth * invScale
        Print_General.PrintTextR(e, "3B", BX, mTMargin + mRowH * mThisRow, True, False, False, mFont, mRowH)
        BX += mPrintWidth * invScale
        Print_General.PrintTextR(e, "HR", BX, mTMargin + mRowH * mThisRow, True, False, False, mFont, mRowH)
        BX += mPrintWidth * invScale
        Print_General.PrintTextR(e, "RBI", BX, mTMargin + mRowH * mThisRow, True, False, False, mFont, mRowH)
        BX += mPrintWidth * invScale
        Print_General.PrintTextR(e, "BB", BX, mTMargin + mRowH * mThisRow, True, False, False, mFont, mRowH)
        BX += mPrintWidth * invScale
        Print_General.PrintTextR(e, "SO", BX, mTMargin + mRowH * mThisRow, True, False, False, mFont, mRowH)
        BX += mPrintWidth * invScale
        Print_General.PrintTextR(e, "SB", BX, mTMargin + mRowH * mThisRow, True, False, False, mFont, mRowH)
        BX += mPrintWidth * invScale
        Print_General.PrintTextR(e, "Avg", BX, mTMargin + mRowH * mThisRow, True, False, False, mFont, mRowH)
        ' BX is now at the Avg column's right edge, the same x that each player's positions text
        ' uses.
        Print_General.PrintText(e, "    POS", BX, mTMargin + mRowH * mThisRow, True, False, False, mFont, mRowH)

        ' Pairs of digits naming glSeriesB columns in header order: 01, 07, 08, 09, 10, 11, 12,
        ' 13, 14, 16, 22, 24 for G through Avg. Output column f is drawn at slot f, so the headers
        ' above must stay in step with this string.
        Col = "010708091011121314162224"
        LX = UBound(glSeriesB_S)
        For i = 1 To LX
            ' A row prints only when its column 3 matches this team's id and its column 6 is above
            ' zero. Column 2 indexes glUIDDB for the player's two name parts.
            If glSeriesB(3, glSeriesB_S(i)) = g.Team(iTeam).id Then
                If glSeriesB(6, glSeriesB_S(i)) > 0 Then
                    mThisRow += 1
                    HeadLine = Trim(glUIDDB(glSeriesB(2, glSeriesB_S(i))).cName) & " " & Trim(glUIDDB(glSeriesB(2, glSeriesB_S(i))).sName)
                    Print_General.PrintText(e, HeadLine, mLMargin + XOffset, mTMargin + mRowH * mThisRow, False, False, False, mFont, mRowH)

                    thisCol = CInt(Len(Col) / 2)
                    For f = 1 To thisCol
                        j = Val(Mid(Col, 1 + (f - 1) * 2, 2))
                        ThisV = Format(glSeriesB(j, glSeriesB_S(i)), "")
                        ' Column 24 fills the Avg column and is shown with three decimals.
                        If j = 24 Then
                            ThisV = Format(glSeriesB(j, glSeriesB_S(i)), "#.000")
                        End If
                        Print_General.PrintTextR(e, ThisV, mLMargin + XOffset + mPrintWidth * 0.2 + mPrintWidth * invScale * f, mTMargin + mRowH * mThisRow, False, False, False, mFont, mRowH)
                    Next

                    p = ""
                    ' Each nonzero value in columns 28 to 34 becomes a short position label, and
                    ' the labels are joined with spaces.
                    For j = 28 To 34
                        thisCol = CInt(glSeriesB(j, glSeriesB_S(i)))
                        If thisCol > 0 Then p &= fGetFieldPosShort(thisCol, True) & " "
                    Next
                    Print_General.PrintText(e, "    " & p, mLMargin + XOffset + mPrintWidth * 0.2 + mPrintWidth * invScale * Len(Col) / 2, mTMargin + mRowH * mThisRow, False, False, False, mFont, mRowH)

                End If
            End If
        Next

        ' Do the team

        mThisRow += 1
        HeadLine = "Totals"
        Print_General.PrintText(e, HeadLine, mLMargin + XOffset, mTMargin + mRowH * mThisRow, True, False, False, mFont, mRowH)
        For f2 = 1 To Len(Col) / 2
            thisCol = CInt(Val(Mid(Col, CInt(1 + (f2 - 1) * 2), 2)))
            ' Team totals sit past the player rows, at UBound(glSeriesB_S) + 1 for team 0 and + 2
            ' for team 1.
            ThisV = Format(glSeriesB(thisCol, UBound(glSeriesB_S) + iTeam + 1), "")
            If thisCol = 24 Then
                ThisV = Format(glSeriesB(thisCol, UBound(glSeriesB_S) + iTeam + 1), "#.000")
            End If
            Print_General.PrintTextR(e, ThisV, mLMargin + XOffset + mPrintWidth * 0.2 + mPrintWidth * invScale * f2, mTMargin + mRowH * mThisRow, True, False, False, mFont, mRowH)
        Next

        g = Nothing

    End Sub
    Public Sub PrintBoxSeriesPitchers(ByRef e As System.Drawing.Printing.PrintPageEventArgs, ByVal iTeam As Integer)
        Dim g As c_GA
        Dim XOffset As Integer
        Dim BX As Integer
        Dim HeadLine As String
        Dim Col As String
        Dim i As Integer
        Dim LX As Integer
        Dim invScale As Single
        Dim thisCol As Integer
        Dim ThisV As String
        Dim f As Integer
        Dim j As Integer
        Dim f2 As Double

        mThisRow += 2
        g = glGA(glData.RTSGame)

        HeadLine = fGetNameT(g.Team(iTeam).id, False)

        XOffset = 0
        ' Narrower spacing than in the batting table so that 14 columns fit: the last one ends at
        ' 0.2 + 14 * 0.05 = 0.9 of the width.
        invScale = 0.05
        Print_General.PrintText(e, HeadLine, mLMargin + XOffset, mTMargin + mRowH * mThisRow, True, False, False, mFont, mRowH)
        BX = mLMargin + XOffset + mPrintWidth * 0.2 + mPrintWidth * invScale
        Print_General.PrintTextR(e, "W", BX, mTMargin + mRowH * mThisRow, True, False, False, mFont, mRowH)
        BX += mPrintWidth * invScale
        Print_General.PrintTextR(e, "L", BX, mTMargin + mRowH * mThisRow, True, False, False, mFont, mRowH)
        BX += mPrintWidth * invScale
        Print_General.PrintTextR(e, "ERA", BX, mTMargin + mRowH * mThisRow, True, False, False, mFont, mRowH)
        BX += mPrintWidth * invScale
        Print_General.PrintTextR(e, "G", BX, mTMargin + mRowH * mThisRow, True, False, False, mFont, mRowH)
        BX += mPrintWidth * invScale
        Print_General.PrintTextR(e, "GS", BX, mTMargin + mRowH * mThisRow, True, False, False, mFont, mRowH)
        BX += mPrintWidth * invScale
        Print_General.PrintTextR(e, "CG", BX, mTMargin + mRowH * mThisRow, True, False, False, mFont, mRowH)
        BX += mPrintWidth * invScale
        Print_General.PrintTextR(e, "SHO", BX, mTMargin + mRowH * mThisRow, True, False, False, mFont, mRowH)
        BX += mPrintWidth * invScale
        Print_General.PrintTextR(e, "SV", BX, mTMargin + mRowH * mThisRow, True, False, False, mFont, mRowH)
        BX += mPrintWidth * invScale
        Print_General.PrintTextR(e, "IP", BX, mTMargin + mRowH * mThisRow, True, False, False, mFont, mRowH)
        BX += mPrintWidth * invScale
        Print_General.PrintTextR(e, "H", BX, mTMargin + mRowH * mThisRow, True, False, False, mFont, mRowH)
        BX += mPrintWidth * invScale
        Print_General.PrintTextR(e, "R", BX, mTMargin + mRowH * mThisRow, True, False, False, mFont, mRowH)
        BX += mPrintWidth * invScale
        Print_General.PrintTextR(e, "ER", BX, mTMargin + mRowH * mThisRow, True, False, False, mFont, mRowH)
        BX += mPrintWidth * invScale
        Print_General.PrintTextR(e, "BB", BX, mTMargin + mRowH * mThisRow, True, False, False, mFont, mRowH)
        BX += mPrintWidth * invScale
        Print_General.PrintTextR(e, "SO", BX, mTMargin + mRowH * mThisRow, True, False, False, mFont, mRowH)

        ' Decodes to columns 07, 08, 19, 01, 21, 22, 23, 09, 11, 12, 13, 14, 15, 16, in the order
        ' of the W to SO headers above.
        Col = "0708190121222309111213141516"
        LX = UBound(glSeriesP_S)
        For i = 1 To LX
            ' Unlike the batting table, every pitcher row of this team prints with no further
            ' filter.
            If glSeriesP(3, glSeriesP_S(i)) = g.Team(iTeam).id Then
                mThisRow += 1
                HeadLine = Trim(glUIDDB(glSeriesP(2, glSeriesP_S(i))).cName) & " " & Trim(glUIDDB(glSeriesP(2, glSeriesP_S(i))).sName)
                Print_General.PrintText(e, HeadLine, mLMargin + XOffset, mTMargin + mRowH * mThisRow, False, False, False, mFont, mRowH)

                thisCol = CInt(Len(Col) / 2)
                For f = 1 To thisCol
                    j = Val(Mid(Col, 1 + (f - 1) * 2, 2))
                    ThisV = Format(glSeriesP(j, glSeriesP_S(i)), "")
                    ' Column 11 (IP) is counted in outs and shown as whole innings plus leftover
                    ' outs, so 20 becomes "6.2". Column 19 (ERA) is shown with two decimals.
                    If j = 11 Then
                        ThisV = Format(Int(glSeriesP(j, glSeriesP_S(i)) / 3), "")
                        ThisV &= "." & Format(glSeriesP(j, glSeriesP_S(i)) Mod 3, "")
                    ElseIf j = 19 Then
                        ThisV = Format(glSeriesP(j, glSeriesP_S(i)), "0.00")
                    End If
                    Print_General.PrintTextR(e, ThisV, mLMargin + XOffset + mPrintWidth * 0.2 + mPrintWidth * invScale * f, mTMargin + mRowH * mThisRow, False, False, False, mFont, mRowH)
                Next

            End If
        Next

        ' Do the team

        mThisRow += 1
        HeadLine = "Totals"
        Print_General.PrintText(e, HeadLine, mLMargin + XOffset, mTMargin + mRowH * mThisRow, True, False, False, mFont, mRowH)
        For f2 = 1 To Len(Col) / 2
            thisCol = CInt(Val(Mid(Col, CInt(1 + (f2 - 1) * 2), 2)))
            ' Totals rows use the same layout as the batting table, at UBound(glSeriesP_S) + iTeam
            ' + 1.
            ThisV = Format(glSeriesP(thisCol, UBound(glSeriesP_S) + iTeam + 1), "")
            If thisCol = 11 Then
                ThisV = Format(Int(glSeriesP(thisCol, UBound(glSeriesP_S) + iTeam + 1) / 3), "")
                ThisV &= "." & Format(glSeriesP(thisCol, UBound(glSeriesP_S) + iTeam + 1) Mod 3, "")
            ElseIf thisCol = 19 Then
                ThisV = Format(glSeriesP(thisCol, UBound(glSeriesP_S) + iTeam + 1), "0.00")
            End If
            Print_General.PrintTextR(e, ThisV, mLMargin + XOffset + mPrintWidth * 0.2 + mPrintWidth * invScale * f2, mTMargin + mRowH * mThisRow, True, False, False, mFont, mRowH)
        Next

        g = Nothing

    End Sub
    Public Class c_PrintBoxscore_Series
        Inherits System.Drawing.Printing.PrintDocument

        Public Sub New()
            MyBase.New()
        End Sub

        Private Sub PrintBoxscoreSeries_BeginPrint(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintEventArgs) Handles Me.BeginPrint
            ' Each print job goes to the default printer from the user's options and restarts at
            ' page 1, so a new job never resumes at page 2.
            Me.PrinterSettings.PrinterName = glUserOptions.DefaultPrinter
            mPage = 1
        End Sub
        Private Sub PrintBoxscoreSeries_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles Me.PrintPage

            ' Print a series boxscore

            Dim mPrintHeight As Integer
            Dim PaperSize As System.Drawing.Printing.PaperSize
            Dim LRX As Integer
            Dim TBX As Integer
            Dim HMX As Single
            Dim HMY As Single
            Dim PrinterMargin As System.Drawing.Printing.Margins

            ' PaperSize dimensions are in hundredths of an inch, which sets the units for every x
            ' and y the routines use.
            PaperSize = Me.DefaultPageSettings.PaperSize
            mPrintWidth = PaperSize.Width
            mPrintHeight = PaperSize.Height
            PaperSize = Nothing

            HMX = Me.DefaultPageSettings.HardMarginX
            HMY = Me.DefaultPageSettings.HardMarginY

            PrinterMargin = Me.DefaultPageSettings.Margins
            ' Aims for 40 units from the paper edge by subtracting the hard margin, and uses the
            ' hard margin itself when it exceeds 40. For example, HMX = 25 gives Left 15, while
            ' HMX = 50 gives Left 50. Right and bottom mirror left and top.
            PrinterMargin.Left = If(40 - HMX < 0, HMX, 40 - HMX)
            If PrinterMargin.Left < 0 Then
                PrinterMargin.Left = HMX
            End If
            PrinterMargin.Right = PrinterMargin.Left
            PrinterMargin.Top = If(40 - HMY < 0, HMY, 40 - HMY)
            If PrinterMargin.Top < 0 Then
                PrinterMargin.Top = HMY
            End If
            PrinterMargin.Bottom = PrinterMargin.Top

            mLMargin = PrinterMargin.Left
            LRX = PrinterMargin.Right
            mTMargin = PrinterMargin.Top
            TBX = PrinterMargin.Bottom

            ' Both margins and both hard margins come off the width. For example, paper 850 wide
            ' with HMX 25 leaves 850 - (15 + 15 + 50) = 770.
            mPrintWidth = mPrintWidth - (PrinterMargin.Left + PrinterMargin.Right + HMX * 2)
            mPrintHeight = mPrintHeight - (PrinterMargin.Top + PrinterMargin.Bottom + HMY * 2)

            PrinterMargin = Nothing

            ' Dividing by 70 gives every page 70 rows, whatever the paper size.
            mRowH = mPrintHeight / 70
            mThisRow = 0

            ' The header prints on every page, so page 2 repeats the linescore before team 1's
            ' tables.
            PrintBoxSeriesHeader(e)

            If mPage = 1 Then
                PrintBoxSeriesBatters(e, 0)
                PrintBoxSeriesPitchers(e, 0)
                ' After team 0's tables, more than 30 used rows pushes team 1 to a second page;
                ' otherwise both teams share page 1.
                If mThisRow > 30 Then
                    e.HasMorePages = True
                    mPage = 2
                Else
                    e.HasMorePages = False
                    PrintBoxSeriesBatters(e, 1)
                    PrintBoxSeriesPitchers(e, 1)
                End If
            ElseIf mPage = 2 Then
                e.HasMorePages = False
                PrintBoxSeriesBatters(e, 1)
                PrintBoxSeriesPitchers(e, 1)
            End If

        End Sub
    End Class
End Module
