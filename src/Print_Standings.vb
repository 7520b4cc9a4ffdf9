' Prints one standings page by extending PrintDocument. The BeginPrint handler points the job at
' the user's default printer. The PrintPage handler lays out a title, then every conference, each
' of its divisions, and each division's teams in division order. All data comes from shared
' globals: glData.Champ picks championship records over regular-season ones, glSeasonOptions adds
' optional wild-card and real-standings columns, and glConfDB, glDivDB, glTeamsDB and glWC supply
' names and figures. Each row's height is one sixtieth of the printable height, and the figure
' columns are spread evenly across the width left after a 100-unit name area.
Imports System.Drawing.Printing


Module Print_Standings

    Public Class c_PrintStandings
        Inherits PrintDocument

        Private Sub PrintStandings_BeginPrint(sender As Object, e As Printing.PrintEventArgs) Handles MyBase.BeginPrint
            ' Runs once per job before the first page, so every page goes to the printer named in
            ' the user options.
            PrinterSettings.PrinterName = glUserOptions.DefaultPrinter
        End Sub

        Private Sub PrintStandings_PrintPage(ByVal sender As Object, ByVal e As PrintPageEventArgs) Handles MyBase.PrintPage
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
            HMarginX = DefaultPageSettings.HardMarginX
            HMarginY = DefaultPageSettings.HardMarginY

            With DefaultPageSettings.Margins
                ' Page units are hundredths of an inch, and the hard margin is taken off so the
                ' text sits about 0.4 inch from the paper edge. With HardMarginX 12, Left becomes
                ' 28; if the hard margin is over 40, say 50, Left falls back to 50.
                .Left = If(40 - HMarginX < 0, HMarginX, 40 - HMarginX)
                If .Left < 0 Then .Left = HMarginX
                .Right = .Left
                .Top = If(40 - HMarginY < 0, HMarginY, 40 - HMarginY)
                If .Top < 0 Then .Top = HMarginY
                .Bottom = .Top

                PrintAreaLeft = .Left
                PrintAreaRight = .Right
                PrintAreaTop = .Top
                PrintAreaBottom = .Bottom

                ' Both margins and both hard margins come off the paper size. For 850-wide Letter
                ' with hard margin 12 and Left 28, this gives 850 - (28 + 28 + 24) = 770.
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

            ' Treats the page as 60 rows, and the Double quotient is rounded into an Integer, so a
            ' printable height of 1020 gives rows of 17. Every line's y is Top plus this height
            ' times lLineCount.
            lRowHeight = PrintAreaHeight / 60
            lLineCount = 1

            If glData.Champ Then
                PrintText(e, glYear & " Championship Standings", PrintAreaLeft, (lRowHeight * lLineCount) + PrintAreaTop, True, False, False, 10, lRowHeight)
            Else
                PrintText(e, glYear & " Standings", PrintAreaLeft, (lRowHeight * lLineCount) + PrintAreaTop, True, False, False, 10, lRowHeight)
            End If

            lLineCount = lLineCount + 2
            Col1Width% = 8
            Cols% = 12
            ' The header labels are split on '*', and Cols must equal the number of labels,
            ' because it sets the column spacing and each label's index picks the Case below. The
            ' count starts at 12, adds 1 for WC and 3 for the real W-L-Pct trio, up to 16.
            Data$ = "W*L*Pct*GB*E#*L10*Strk*Home*Road*1-Run*X-Inn*X-WL"
            If glData.Champ = False Then
                If glSeasonOptions.ShowWC = True Then
                    Cols% = Cols% + 1
                    Data$ = Data$ & "*WC"
                End If
                If glSeasonOptions.RealStandings = True Then
                    Cols% = Cols% + 3
                    Data$ = Data$ & "*W*L*Pct"
                End If
            End If
            Col2Width% = 100
            ' Spacing for the figure columns after the 100-unit name area. With a 770 width and 12
            ' columns this is 670 / 12 ≈ 55.8, so column 12 lands at Left + 100 + 55.8 × 12 = Left
            ' + 770, the right edge of the print area.
            Length! = (PrintAreaWidth - Col2Width) / Cols%
            DataArray$ = Split(Data$, "*")
            ' Conferences and divisions are read from index 1, so entry 0 is left out.
            For lRow = 1 To glConfDB.Count - 1
                ' Runs for each conference before its rows print; column 13 then searches glWC for
                ' each team.
                If glData.Champ = False Then SortWildCard(lRow)

                ' The conference name sits alone on the current line, and the first division
                ' heading goes on the next.
                PrintText(e, Trim(glConfDB(lRow).Name), PrintAreaLeft, (lRowHeight * lLineCount) + PrintAreaTop, True, False, False, Col1Width, lRowHeight)
                For lRowCount = 1 To glDivDB.Count - 1
                    ' Divisions join their conference through Conf, so their order in glDivDB sets
                    ' the print order within a conference.
                    If (glDivDB(lRowCount).Conf = lRow) Then
                        lLineCount = lLineCount + 1

                        PrintText(e, Trim(glDivDB(lRowCount).Name), PrintAreaLeft, (lRowHeight * lLineCount) + PrintAreaTop, True, False, False, Col1Width, lRowHeight)
                        ' Column headings repeat on every division's heading line, each drawn at
                        ' the same x as the figures below it.
                        For zName = 0 To UBound(DataArray$)
                            PrintTextR(e, DataArray$(zName), PrintAreaLeft + Col2Width + (Length * (zName + 1)), ((lRowHeight * lLineCount) + PrintAreaTop), True, False, False, Col1Width, lRowHeight)
                        Next
                        Dim ValidTeam% = 0
                        ' Teams are slotted by DivPos so they print in standings order without
                        ' sorting. The read loop takes slots 1 to ValidTeam, so positions must run
                        ' 1 to n with no gaps or repeats, and 50 is the highest slot. Both
                        ' variables are created anew for each division.
                        Dim ValidList%(50)

                        For zName = 1 To glTeamsDB.Count - 1
                            With glTeamsDB(zName)
                                If (.Div = lRowCount) Then
                                    ValidTeam = ValidTeam + 1
                                    If glData.Champ = True Then
                                        ValidList%(glStandingsDB_C(zName).DivPos) = zName
                                    Else
                                        ValidList%(glStandingsDB(zName).DivPos) = zName
                                    End If
                                End If
                            End With
                        Next zName

                        Dim pStandingsDB As c_StandingsDB
                        For zName = 1 To ValidTeam
                            ' Uses the regular-season record by default and replaces it with the
                            ' championship record when glData.Champ is set.
                            pStandingsDB = glStandingsDB(ValidList%(zName))
                            If glData.Champ = True Then pStandingsDB = glStandingsDB_C(ValidList%(zName))

                            lLineCount = lLineCount + 1
                            Dim hWin = 0
                            Dim hLoss = 0
                            Dim rWin = 0
                            Dim rLoss = 0
                            ' hWin, hLoss, rWin and rLoss fill columns 10 and 11, under the 1-Run
                            ' and X-Inn headings.
                            GetExtra(hWin, hLoss, rWin, rLoss, ValidList%(zName))

                            PrintText(e, Trim(fGetNameT(ValidList%(zName), False)), PrintAreaLeft, ((lRowHeight * lLineCount) + PrintAreaTop), False, False, False, Col1Width, lRowHeight)

                            For z = 0 To UBound(DataArray$)
                                Dim tData As String = ""
                                With pStandingsDB
                                    ' Case numbers match header positions. Cases 1 to 12 are
                                    ' fixed, but 13 to 16 shift with the options: with ShowWC on,
                                    ' 13 is WC and 14 to 16 are real W, L and Pct; with only
                                    ' RealStandings, 13 to 15 are real W, L and Pct, and 16 never
                                    ' occurs.
                                    Select Case z + 1
                                        Case 1
                                            tData$ = Format$(.W, "")
                                        Case 2
                                            tData$ = Format$(.l, "")
                                        Case 3
                                            tData$ = Format$(.Pct, "#.000")
                                        Case 4
                                            If .GB = 0 Then
                                                tData$ = "-"
                                            Else
                                                tData$ = Format$(.GB, "")
                                            End If
                                        Case 5
                                            ' The division leader shows a dash; otherwise any Elim
                                            ' value below 1, including zero or a negative, prints
                                            ' E.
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
                                            ' Reads the first 10 characters of L10: '1' counts a
                                            ' win, '0' a loss, and any other character or a short
                                            ' string adds nothing. For example, "1101000111"
                                            ' prints 6-4.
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
                                            ' A positive streak prints as wins and a negative one
                                            ' as losses, so -3 gives L3; zero leaves the cell
                                            ' blank.
                                            If .Streak > 0 Then
                                                tData$ = "W" & Format$(.Streak, "")
                                            ElseIf .Streak < 0 Then
                                                tData$ = "L" & Format$(-.Streak, "")
                                            End If
                                        Case 8
                                            tData$ = Format$(.HW, "") & "-" & Format$(.HL, "")
                                        Case 9
                                            tData$ = Format$(.RW, "") & "-" & Format$(.RL, "")
                                        Case 10
                                            tData$ = Format$(hWin, "") & "-" & Format$(hLoss, "")
                                        Case 11
                                            tData$ = Format$(rWin, "") & "-" & Format$(rLoss, "")
                                        Case 12
                                            Dim xWin% = 0
                                            Dim xLoss% = 0
                                            GetXWL(xWin, xLoss, ValidList(zName), pStandingsDB)
                                            tData$ = Format$(xWin, "") & "-" & Format$(xLoss, "")
                                        Case 13
                                            If glSeasonOptions.ShowWC = True Then
                                                ' Finds the team's glWC entry by Data(0) and prints
                                                ' Data(1), or a dash when it is zero; no matching
                                                ' entry leaves the cell blank.
                                                For xPos = 1 To glWC.Count - 1
                                                    If glWC(xPos).Data(0) = ValidList%(zName) Then
                                                        If glWC(xPos).Data(1) = 0 Then
                                                            tData$ = "-"
                                                        Else
                                                            tData$ = Format$(glWC(xPos).Data(1), "")
                                                        End If
                                                        Exit For
                                                    End If
                                                Next xPos
                                            Else
                                                ' Without the WC column, position 13 is the first of
                                                ' the real-standings trio, taken from glTeamsDB
                                                ' rather than from the standings record.
                                                tData = Format$(glTeamsDB(ValidList(zName)).W, "")
                                            End If
                                        Case 14
                                            If glSeasonOptions.ShowWC = False Then
                                                tData$ = Format$(glTeamsDB(ValidList(zName)).l, "")
                                            Else
                                                tData$ = Format$(glTeamsDB(ValidList(zName)).W, "")
                                            End If
                                        Case 15
                                            If glSeasonOptions.ShowWC = False Then
                                                ' Math.Max keeps the divisor at least 1, so a 0-0
                                                ' team prints .000 instead of dividing by zero; a
                                                ' 30-20 team prints .600.
                                                tData$ = Format$(glTeamsDB(ValidList(zName)).W / Math.Max(1, glTeamsDB(ValidList(zName)).W + glTeamsDB(ValidList(zName)).l), ".000")
                                            Else
                                                tData$ = Format$(glTeamsDB(ValidList(zName)).l, "")
                                            End If
                                        Case 16
                                            tData$ = Format$(glTeamsDB(ValidList(zName)).W / Math.Max(1, glTeamsDB(ValidList(zName)).W + glTeamsDB(ValidList(zName)).l), ".000")
                                    End Select
                                End With
                                PrintTextR(e, tData$, PrintAreaLeft + Col2Width + (Length * (z + 1)), ((lRowHeight * lLineCount) + PrintAreaTop), False, False, False, Col1Width, lRowHeight)
                            Next z
                        Next zName
                        ' A blank line follows each division, and another follows each conference.
                        lLineCount = lLineCount + 1
                    End If
                Next lRowCount
                lLineCount = lLineCount + 1
            Next lRow
        End Sub

    End Class

End Module
