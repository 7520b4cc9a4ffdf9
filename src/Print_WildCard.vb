Imports System.Drawing.Printing


Module Print_WildCard

    ''' <summary>
    ''' Prints the wild-card race for each conference on one page, from the glWC entries.
    ''' </summary>
    Public Class c_PrintWildCard
        Inherits PrintDocument

        Private Sub PrintWildCard_BeginPrint(sender As Object, e As Printing.PrintEventArgs) Handles MyBase.BeginPrint
            ' Before any page is printed, the output goes to the printer named in the user
            ' options.
            PrinterSettings.PrinterName = glUserOptions.DefaultPrinter
        End Sub

        ''' <summary>
        ''' Everything is drawn in one call and HasMorePages is never set, so the document is a
        ''' single page. Conferences are stacked down the page, each with a header line followed by
        ''' one line per team.
        ''' </summary>
        Private Sub PrintWildCard_PrintPage(ByVal sender As Object, ByVal e As PrintPageEventArgs) Handles MyBase.PrintPage
            Dim PrintAreaWidth As Integer
            Dim PrintAreaHeight As Integer
            Dim PrintAreaLeft As Integer
            Dim PrintAreaRight As Integer
            Dim PrintAreaTop As Integer
            Dim PrintAreaBottom As Integer

            Dim PaperWidth As Integer
            Dim PaperHeight As Integer
            Dim HMarginX As Single
            Dim HMarginY As Single

            ' Set Area of page that can be printed ********************************************************************
            With DefaultPageSettings.PaperSize
                PaperWidth = .Width
                PaperHeight = .Height
            End With
            ' The hard margins are the edges the printer cannot reach. They are kept as Single and
            ' used both in the margin rule and again when the usable width and height are derived.
            HMarginX = DefaultPageSettings.HardMarginX
            HMarginY = DefaultPageSettings.HardMarginY

            With DefaultPageSettings.Margins
                ' Same margin rule as the standings print: 40 hundredths of an inch less the hard
                ' margin.
                .Left = If(40 - HMarginX < 0, HMarginX, 40 - HMarginX)
                If .Left < 0 Then .Left = HMarginX
                ' Right and bottom mirror left and top, so the printed block sits centred between
                ' equal margins.
                .Right = .Left
                .Top = If(40 - HMarginY < 0, HMarginY, 40 - HMarginY)
                If .Top < 0 Then .Top = HMarginY
                .Bottom = .Top

                PrintAreaLeft = .Left
                PrintAreaRight = .Right
                PrintAreaTop = .Top
                PrintAreaBottom = .Bottom

                ' For example, an 850 by 1100 page with hard margins of 25 gives margins of 15.
                ' The width is then 850 - (15 + 15 + 50) = 770 and the height is 1100 - 80 = 1020.
                PrintAreaWidth = PaperWidth - (.Left + .Right + (HMarginX * 2))
                PrintAreaHeight = PaperHeight - (.Top + .Bottom + (HMarginY * 2))
            End With

            Dim lRowHeight As Integer
            Dim lLineCount As Integer
            Dim lRowCount As Integer
            Dim lRow As Integer
            Dim Length As Single

            Dim Data$
            Dim Col1Width%
            Dim Col2Width%
            Dim Cols%
            Dim DataArray$()
            Dim zName%

            ' 60 rows to the page, as in the standings print.
            lRowHeight = PrintAreaHeight / 60
            lLineCount = 1

            PrintText(e, glYear & " Wild Card Standings", PrintAreaLeft, (lRowHeight * lLineCount) + PrintAreaTop, True, False, False, 10, lRowHeight)

            lLineCount = lLineCount + 2
            Col1Width% = 8
            Cols% = 12
            ' Uses the same 12 headers as the standings, but GB here (Case 4) is the wild-card
            ' games back from glWC Data(1), not the division GB.
            Data$ = "W*L*Pct*GB*E#*L10*Strk*Home*Road*1-Run*X-Inn*X-WL"
            Col2Width% = 100
            ' Column spacing is the width left after the 100-unit name column, split 12 ways. With
            ' a width of 770 that is (770 - 100) / 12, about 55.8. Column n is then placed at
            ' PrintAreaLeft + 100 + 55.8 × n.
            Length! = (PrintAreaWidth - Col2Width) / Cols%
            DataArray$ = Split(Data$, "*")
            ' Indexing starts at 1, so entry 0 of glConfDB is never printed. The same holds for
            ' glWC in the inner loop.
            For lRow = 1 To glConfDB.Count - 1
                ' SortWildCard must run before glWC is read, so that the rows are this
                ' conference's in order.
                SortWildCard(lRow)

                ' The conference name and the 12 column headers share one line, so the first team
                ' appears on the line below.
                PrintText(e, Trim(glConfDB(lRow).Name), PrintAreaLeft, (lRowHeight * lLineCount) + PrintAreaTop, True, False, False, Col1Width, lRowHeight)
                For zName = 0 To UBound(DataArray$)
                    PrintTextR(e, DataArray$(zName), PrintAreaLeft + Col2Width + (Length * (zName + 1)), ((lRowHeight * lLineCount) + PrintAreaTop), True, False, False, Col1Width, lRowHeight)
                Next
                ' Each team entry advances lLineCount by one before it is drawn. Every line of a
                ' conference therefore follows the previous one with no gaps.
                For lRowCount = 1 To glWC.Count - 1
                    ' Data(0) holds the team number, and an entry of 0 is skipped.
                    If glWC(lRowCount).Data(0) > 0 Then
                        lLineCount = lLineCount + 1
                        ' These four counters start at 0 and are handed to GetExtra. Only columns
                        ' 10 and 11 print them.
                        Dim hWin = 0
                        Dim hLoss = 0
                        Dim rWin = 0
                        Dim rLoss = 0
                        GetExtra(hWin, hLoss, rWin, rLoss, glWC(lRowCount).Data(0))

                        PrintText(e, Trim(fGetNameT(glWC(lRowCount).Data(0), False)), PrintAreaLeft, ((lRowHeight * lLineCount) + PrintAreaTop), False, False, False, Col1Width, lRowHeight)

                        ' Always reads the season record; this print has no championship version.
                        Dim pStandingsDB As c_StandingsDB = glStandingsDB(glWC(lRowCount).Data(0))
                        ' The fixed bound 11 matches the 12 headers in Data$, so both must change
                        ' together.
                        For z = 0 To 11
                            ' tData is cleared for every column, so a case that assigns nothing
                            ' prints an empty cell. A streak of 0 is one such case.
                            Dim tData As String = ""
                            With pStandingsDB
                                ' Matching on z + 1 lines the case numbers up with 1-based header
                                ' positions. For example, z = 3 is Case 4, the GB column.
                                Select Case z + 1
                                    Case 1
                                        tData$ = Format$(.W, "")
                                    Case 2
                                        tData$ = Format$(.l, "")
                                    Case 3
                                        tData$ = Format$(.Pct, "#.000")
                                    Case 4
                                        ' Zero games back prints "-".
                                        If glWC(lRowCount).Data(1) = 0 Then
                                            tData$ = "-"
                                        Else
                                            tData$ = Format$(glWC(lRowCount).Data(1), "")
                                        End If
                                    Case 5
                                        ' The division leader shows "-". A remaining Elim value of
                                        ' 0 or less shows "E", and any other value prints as a
                                        ' number, for example 5.
                                        If .DivPos = 1 Then
                                            tData$ = "-"
                                        ElseIf .Elim < 1 Then
                                            tData$ = "E"
                                        Else
                                            tData$ = Format$(.Elim, "")
                                        End If
                                    Case 6
                                        Dim WinsL10% = 0
                                        Dim LossL10% = 0
                                        ' Each of the 10 characters of L10 is read: "1" counts as
                                        ' a win, "0" as a loss, and anything else counts as
                                        ' neither. Mid$ returns an empty string past the end of a
                                        ' shorter string. So "1101" yields 3-1, and the cell shows
                                        ' 3-1.
                                        For j = 1 To 10
                                            If Mid$(.L10, j, 1) = "1" Then
                                                WinsL10% = WinsL10 + 1
                                            End If
                                            If Mid$(.L10, j, 1) = "0" Then
                                                LossL10% = LossL10 + 1
                                            End If
                                        Next j
                                        tData$ = Format$(WinsL10%, "") & "-" & Format$(LossL10, "")
                                    Case 7
                                        ' A positive streak prints as wins and a negative one as
                                        ' losses with the sign dropped, so -3 becomes "L3".
                                        If .Streak > 0 Then
                                            tData$ = "W" & Format$(.Streak, "")
                                        ElseIf .Streak < 0 Then
                                            tData$ = "L" & Format$(-.Streak, "")
                                        End If
                                    Case 8
                                        ' The Home and Road columns come from the standings record
                                        ' itself, not from GetExtra.
                                        tData$ = Format$(.HW, "") & "-" & Format$(.HL, "")
                                    Case 9
                                        tData$ = Format$(.RW, "") & "-" & Format$(.RL, "")
                                    Case 10
                                        ' The 1-Run and X-Inn columns show the values GetExtra
                                        ' produced for this team, as wins-losses.
                                        tData$ = Format$(hWin, "") & "-" & Format$(hLoss, "")
                                    Case 11
                                        tData$ = Format$(rWin, "") & "-" & Format$(rLoss, "")
                                    Case 12
                                        Dim xWin% = 0
                                        Dim xLoss% = 0
                                        ' GetXWL receives both the team number and its standings
                                        ' record, and the X-WL cell prints the wins and losses it
                                        ' returns.
                                        GetXWL(xWin, xLoss, glWC(lRowCount).Data(0), pStandingsDB)
                                        tData$ = Format$(xWin, "") & "-" & Format$(xLoss, "")
                                End Select
                            End With
                            ' Each value uses the same x formula as its header, so column z + 1
                            ' aligns under its label.
                            PrintTextR(e, tData$, PrintAreaLeft + Col2Width + (Length * (z + 1)), ((lRowHeight * lLineCount) + PrintAreaTop), False, False, False, Col1Width, lRowHeight)
                        Next z
                    End If
                Next lRowCount
                ' Two blank lines between conferences.
                lLineCount = lLineCount + 2
            Next lRow
        End Sub

    End Class

End Module
