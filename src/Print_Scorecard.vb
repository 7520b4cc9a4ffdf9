' Prints a one-page baseball scorecard for the game at glData.RTSGame and lists the installed
' printers. c_PrintScorecard is a PrintDocument. Its BeginPrint handler sets the printer from the
' user's options, then its PrintPage handler lays out the page on a grid of 72 rows and width
' percentages. Shapes are drawn through PrintRectangle, PPLine and PrintRectangleFill, and text
' through PrintText, PrintTextC and PrintTextR. Team names, lineups, positions, pitchers and
' fielding ratings come from glGame and glGA for that game, so both must be filled before printing
' starts. HasMorePages is never set, so a print job ends after one page.
Imports System.Drawing.Printing
Imports System.Drawing
Imports System.Drawing.Point
Imports System.Drawing.Drawing2D

Module Print_Scorecard
#Region "Classes"
#End Region

#Region "Variables and Constants"
	''' <summary>
	''' Printer names filled by GetPrintList; slot 0 holds no name, so the installed printers occupy
	''' indexes 1 to UBound.
	''' </summary>
	Public glPrintList() As String
#End Region

#Region "Object - Scorecard"
	''' <summary>
	''' Both handlers are wired with Handles MyBase, so calling Print on an instance runs BeginPrint
	''' and then PrintPage; GetPrintList uses no instance state.
	''' </summary>
	Public Class c_PrintScorecard : Inherits PrintDocument

		''' <summary>
		''' Handle the BeginPrint event
		''' </summary>
		''' <remarks></remarks>
		Private Sub PrintScorecard_BeginPrint(sender As Object, e As Printing.PrintEventArgs) Handles MyBase.BeginPrint
			'===============================================================================
			'Name:	PrintScorecard_BeginPrint
			'Abstract: 
			' Called when Print button clicked, but before printing
			' Put variables here that cause problems when left to change in the middle of a print loop
			' like pageLine % 57 > 0 where pageLine is variable used to track
			'================================================================================
			PrinterSettings.PrinterName = glUserOptions.DefaultPrinter
		End Sub

		''' <summary>
		''' Rebuilds glPrintList from scratch, growing it by one slot per installed printer with
		''' ReDim Preserve; with no printers installed, the array keeps only its empty slot 0.
		''' </summary>
		Public Sub GetPrintList()
			Dim sPrinterName As String

			ReDim glPrintList(0)
			For Each sPrinterName In Printing.PrinterSettings.InstalledPrinters
				ReDim Preserve glPrintList(UBound(glPrintList) + 1)
				glPrintList(UBound(glPrintList)) = sPrinterName
			Next
		End Sub

		''' <summary>
		''' Handles the PrintPage event of the document.
		''' </summary>
		''' <param name="sender">The <see cref="System.Object" /> instance containing the object raising the event.</param>
		''' <param name="e">The <see cref="System.Drawing.Printing.PrintPageEventArgs" /> instance containing the event data.</param>
		''' <remarks></remarks>
		Private Sub PrintScorecard_PrintPage(sender As Object, e As System.Drawing.Printing.PrintPageEventArgs) Handles MyBase.PrintPage

			'In this routine, Hardware Margin refers to the physical area
			'on the paper that is missing due to absense of a complete range of pixels
			'located at the intersection of the rows and columns on the printed page
			Dim Paper_Width, Paper_Height As Integer
			' PaperSize, HardMarginX/Y and Margins are all in hundredths of an inch, so every
			' coordinate below uses that unit.
			With DefaultPageSettings.PaperSize
				Paper_Width = .Width
				Paper_Height = .Height
			End With
			'Wpads & Hpads
			Dim hpad_margin, vpad_margin As Single
			hpad_margin = DefaultPageSettings.HardMarginX
			vpad_margin = DefaultPageSettings.HardMarginY
			Dim Margins As Printing.Margins
			Margins = DefaultPageSettings.Margins
			' Aims for a 40-unit (0.4 inch) edge by subtracting the unprintable hard margin, and
			' falls back to the hard margin itself when that exceeds 40. Example: HardMarginX 25
			' gives Left 15, and HardMarginX 50 gives Left 50. Right copies Left and Bottom copies
			' Top.
			Margins.Left = If(40 - hpad_margin < 0, hpad_margin, 40 - hpad_margin)
			If Margins.Left < 0 Then Margins.Left = hpad_margin
			Margins.Right = Margins.Left
			Margins.Top = If(40 - vpad_margin < 0, vpad_margin, 40 - vpad_margin)
			If Margins.Top < 0 Then Margins.Top = vpad_margin
			Margins.Bottom = Margins.Top

			'Margined Paer_Width
			Dim lMarginLeft As Integer = Margins.Left
			Dim lMarginRight As Integer = Margins.Right
			Dim lMarginTop As Integer = Margins.Top
			Dim lMarginBottom As Integer = Margins.Bottom

			' Width left for the layout. Example: letter paper 850 wide with hard margin 25 and
			' side margins 15 gives 850 - (15 + 15 + 50) = 770.
			Paper_Width = Paper_Width - (Margins.Left + Margins.Right + (hpad_margin * 2))
			Paper_Height = Paper_Height - (Margins.Top + Margins.Bottom + (vpad_margin * 2))
			Margins = Nothing

			' The usable height is split into 72 equal rows, and every vertical position below is
			' a multiple of this row height; a height of 1020 gives 1020 / 72 = 14.17, stored as
			' 14.
			Dim lLineHeight As Integer = Paper_Height / 72
			' Column table, with the first index the column and the second 1 = left x, 2 = width.
			' Column 1 is 21.12% wide (0.96 × 0.22). Column 2 starts 1% after it and is 44% wide.
			' Column 3 starts 2% past the two widths combined, a 1% gap, and is 12% wide. With
			' width 770 and left margin 15 this gives 15/162.6, 185.3/338.8 and 531.8/92.4.
			Dim lInches(3, 2) As Single
			lInches(1, 1) = lMarginLeft
			lInches(1, 2) = Paper_Width * 0.96 * 0.22
			lInches(2, 1) = lInches(1, 1) + lInches(1, 2) + Paper_Width / 100
			lInches(2, 2) = Paper_Width * 0.44
			lInches(3, 1) = lInches(1, 1) + lInches(1, 2) + lInches(2, 2) + Paper_Width / 50
			lInches(3, 2) = Paper_Width * 0.12

			' Rows are drawn at lLineHeight * n + lMarginTop with n starting at 1, so moving the
			' top up one row puts row 1 on the top margin.
			lMarginTop = lMarginTop - lLineHeight
			'=======================================================================================
			'Box at top
			Dim i As Int32
			Dim j As Int32
			Dim lString As String
			' Three-row header: team names in column 1, an innings grid in column 2 and
			' run/hit/error totals in column 3.
			For i = 1 To 3
				PrintRectangle(e, lInches(1, 1), lLineHeight * i + lMarginTop, lInches(1, 2), lLineHeight)
				PrintRectangle(e, lInches(2, 1), lLineHeight * i + lMarginTop, lInches(2, 2), lLineHeight)
				PrintRectangle(e, lInches(3, 1), lLineHeight * i + lMarginTop, lInches(3, 2), lLineHeight)
			Next
			'Team Year
			'========================================
			Dim oGame As c_Game = glGame(glData.RTSGame)
			'Team 1
			PrintText(e, "TEAMS", lInches(1, 1) + Paper_Width / 100, lLineHeight + lMarginTop, False, False, False, 8, lLineHeight)
			' Row 2 holds team 0 and row 3 holds team 1, the same order the lineup blocks and
			' pitching boxes use below.
			PrintText(e, Format$(oGame.glTeam(0).Year, "") & " " & Trim$(oGame.glTeam(0).Name), lInches(1, 1) + Paper_Width / 100, lLineHeight * 2 + lMarginTop, False, False, False, 8, lLineHeight)
			PrintText(e, Format$(oGame.glTeam(1).Year, "") & " " & Trim$(oGame.glTeam(1).Name), lInches(1, 1) + Paper_Width / 100, lLineHeight * 3 + lMarginTop, False, False, False, 8, lLineHeight)
			'Box in date and game #
			'========================================

			For i = 1 To 11
				' Eleven dividers split column 2 into 12 equal cells; each cell centre sits at (i
				' - 0.5) cell widths, and only cells 1 to 9 get a number.
				PPLine(e, lInches(2, 1) + Paper_Width * 0.44 / 12 * i, lLineHeight + lMarginTop, 0, lLineHeight * 3)
				If i < 10 Then
					'write number
					'=============================================================
					PrintTextC(e, Format$(i, ""), lInches(2, 1) + Paper_Width * 0.44 / 12 * (i - 0.5), lLineHeight + lMarginTop, False, False, False, 8, lLineHeight)
				End If
			Next
			For i = 1 To 2
				' Two dividers at 4% and 8% split the 12%-wide column into three 4% cells, whose
				' centres at 2%, 6% and 10% carry R, H and E.
				PPLine(e, lInches(3, 1) + (Paper_Width * 0.04) * i, lLineHeight + lMarginTop, 0, lLineHeight * 3)
			Next
			PrintTextC(e, "R", lInches(3, 1) + (Paper_Width * 0.02), lLineHeight + lMarginTop, False, False, False, 8, lLineHeight)
			PrintTextC(e, "H", lInches(3, 1) + (Paper_Width * 0.06), lLineHeight + lMarginTop, False, False, False, 8, lLineHeight)
			PrintTextC(e, "E", lInches(3, 1) + (Paper_Width * 0.1), lLineHeight + lMarginTop, False, False, False, 8, lLineHeight)
			' The date box runs from 1% past column 3 to the printable right edge, Paper_Width +
			' lMarginLeft, with a one-row title box over a two-row box.
			Dim lInches_temp1 As Integer = lInches(3, 1) + lInches(3, 2) + (Paper_Width / 100)
			Dim lInches_temp2 As Integer = (Paper_Width + lMarginLeft) - lInches_temp1
			PrintRectangle(e, lInches_temp1, lLineHeight + lMarginTop, lInches_temp2, lLineHeight)
			PrintRectangle(e, lInches_temp1, lLineHeight * 2 + lMarginTop, lInches_temp2, lLineHeight * 2)
			PrintTextC(e, "DATE/GAME #", lInches_temp1 + (lInches_temp2 / 2), lLineHeight + lMarginTop, False, False, False, 8, lLineHeight)

			'Box in lineups
			Dim lInches_inc As Integer = 0
			' Lineup sub-columns inside column 1: the order number fills the first 2%, the speed
			' code the next 4% from lIncs_temp1, and the name starts at lIncs_temp3. lIncs_temp4
			' is the width from column 3 to the printable right edge, used by the batting stats
			' grid.
			Dim lIncs_temp1 As Single = Paper_Width * 0.02 + lInches(1, 1)
			Dim lIncs_temp2 As Single = Paper_Width * 0.04
			Dim lIncs_temp3 As Single = Paper_Width * 0.02 + Paper_Width * 0.04 + lInches(1, 1)
			Dim lIncs_temp4 As Single = Paper_Width - lInches(3, 1) + lInches(1, 1)
			For i = 1 To 2
				' Team 0's block spans rows 5 to 26, and team 1's is pushed down 30 rows to rows
				' 35 to 56, leaving rows 27 to 34 for the pitching boxes.
				If i = 2 Then lInches_inc = 30
				'Team 1
				PrintRectangle(e, lInches(1, 1), lLineHeight * (5 + lInches_inc) + lMarginTop, lInches(1, 2), lLineHeight * 21)
				' Ten two-row batter slots sit under the one-row header, the first starting at row
				' 6.
				For j = 1 To 10
					PrintRectangle(e, lInches(1, 1), lLineHeight * (1 + (j - 1) * 2 + 5 + lInches_inc) + lMarginTop, lInches(1, 2), lLineHeight * 2)
				Next
				For j = 1 To 10
					' A line across the middle of each slot starts 2% in, so the order-number cell
					' stays whole.
					PPLine(e, Paper_Width * 0.02 + lInches(1, 1), lLineHeight * (1 + (j - 1) * 2 + 6 + lInches_inc) + lMarginTop, lInches(1, 2) - Paper_Width * 0.02, 0)
				Next

				' Column Headers - Team Lineup
				'========================================
				PPLine(e, lIncs_temp1, lLineHeight * (5 + lInches_inc) + lMarginTop, 0, (lLineHeight * 21))
				PPLine(e, lIncs_temp3, lLineHeight * (5 + lInches_inc) + lMarginTop, 0, lLineHeight * 21)

				For j = 1 To 9
					' Numbers 1 to 9 are placed half a row into their two-row slots, which centres
					' them; the tenth slot gets no number.
					PrintTextC(e, Format$(j, ""), lInches(1, 1) + Paper_Width * 0.01, lLineHeight * (1 + (j - 1) * 2 + 5 + 0.5 + lInches_inc) + lMarginTop, False, False, False, 8, lLineHeight)
				Next
				PrintTextC(e, "Spd", lIncs_temp1 + (lIncs_temp2 / 2), lLineHeight * (5 + lInches_inc) + lMarginTop, False, False, False, 8, lLineHeight)
				PrintText(e, Trim$(oGame.glTeam(i - 1).Name), lIncs_temp3, lLineHeight * (5 + lInches_inc) + lMarginTop, False, False, False, 8, lLineHeight)

				' Write in the team's lineup
				'===============================================================================
				Dim lID As Int32

				Dim lYLine As Single

				Dim t As Int32 = i - 1
				For j = 1 To 9
					' Lineup(j) indexes the game's BatStats for that team. That entry gives the
					' fielding position and, through id, the BatRoster entry whose UID fGetName
					' turns into the printed name.
					lID = oGame.Team(t).Lineup(j)
					Dim lFLD As Integer = glGA(glData.RTSGame).Team(t).BatStats(lID).Field.POS
					lID = glGA(glData.RTSGame).Team(t).BatStats(lID).id
					Dim lUID As Int32 = glGame(glData.RTSGame).glTeam(t).BatRoster(lID).UID
					lString = fGetName(lUID)
					' Name, speed code and position go on the upper row of slot j, at row 6 + 2(j
					' - 1).
					lYLine = lLineHeight * (6 + (j - 1) * 2 + lInches_inc) + lMarginTop
					PrintText(e, lString, lIncs_temp3, lYLine, False, False, False, 8, lLineHeight)
					' Speed, Steal and Jump are joined with no separator into one centred code.
					lString = Format$(oGame.glTeam(t).BatRoster(lID).Speed, "")
					lString = lString & oGame.glTeam(t).BatRoster(lID).Steal
					lString = lString & Format$(oGame.glTeam(t).BatRoster(lID).Jump, "")
					PrintTextC(e, lString, lIncs_temp1 + (lIncs_temp2 / 2), lYLine, False, False, False, 8, lLineHeight)
					' Positions are packed two characters each, so the slot starts at (POS - 1) *
					' 2 + 1. POS 3 reads "1B" from character 5, and POS 1 reads "P " trimmed to
					' "P". POS must be 1 or more, since a start below 1 makes Mid$ raise an error.
					' The added space pads the right-aligned text off column 1's edge.
					lString = Trim$(Mid$("P C 1B2B3BSSLFCFRFDH", (((lFLD - 1) * 2) + 1), 2)) & " "
					PrintTextR(e, lString, lInches(1, 1) + lInches(1, 2), lYLine, False, False, False, 8, lLineHeight)
				Next

				' Innings grid for the team: a header line at row 6, then a line every two rows
				' from row 8, so each batter slot lines up with one row of innings cells.
				PrintRectangle(e, lInches(2, 1), lLineHeight * (5 + lInches_inc) + lMarginTop, lInches(2, 2), lLineHeight * 21)
				PPLine(e, lInches(2, 1), lLineHeight * (6 + lInches_inc) + lMarginTop, lInches(2, 2), 0)

				For j = 1 To 10
					PPLine(e, lInches(2, 1), lLineHeight * (8 + (j - 1) * 2 + lInches_inc) + lMarginTop, lInches(2, 2), 0)
				Next
				' Same 12-cell division as the header innings grid, with the first 9 cells
				' numbered.
				For j = 1 To 11
					PPLine(e, lInches(2, 1) + Paper_Width * 0.44 / 12 * j, lLineHeight * (5 + lInches_inc) + lMarginTop, 0, lLineHeight * 21)
					If j < 10 Then
						'write number
						'=============================================================
						PrintTextC(e, Format$(j, ""), lInches(2, 1) + Paper_Width * 0.44 / 12 * (j - 0.5), lLineHeight * (5 + lInches_inc) + lMarginTop, False, False, False, 8, lLineHeight)
					End If
				Next
				' Batting stats grid, 21 single rows tall and 12 equal columns across lIncs_temp4;
				' the last row line, at row 26, falls on the box's bottom edge.
				PrintRectangle(e, lInches(3, 1), lLineHeight * (5 + lInches_inc) + lMarginTop, lIncs_temp4, lLineHeight * 21)
				For j = 1 To 21
					PPLine(e, lInches(3, 1), lLineHeight * (5 + lInches_inc + j) + lMarginTop, lIncs_temp4, 0)
				Next
				For j = 1 To 11
					PPLine(e, lInches(3, 1) + (lIncs_temp4 / 12) * j, lLineHeight * (5 + lInches_inc) + lMarginTop, 0, lLineHeight * 21)
				Next
				For j = 1 To 12
					' Labels are packed three characters each, so column j reads from (j - 1) * 3
					' + 1; j = 4 reads "BI " and Trim leaves "BI". Each label is centred
					' lIncs_temp4 / 24 into its column.
					lString = Trim$(Mid$("AB R  H  BI 2B 3B HR SO BB SB CS E ", (((j - 1) * 3) + 1), 3))
					PrintTextC(e, lString, lInches(3, 1) + (lIncs_temp4 / 12) * (j - 1) + (lIncs_temp4 / 24), lLineHeight * (5 + lInches_inc) + lMarginTop, False, False, False, 8, lLineHeight)
				Next
			Next

			' Pitching & DP, TP, PB, Wild pitch, WP
			'========================================================================================
			Dim m As Int32
			' Pass 1 shifts everything left by half the printable width for the visiting team, and
			' pass 2 draws the home team unshifted. Each pass draws, at rows 27 to 34, a 7-row
			' stats box with 10 columns at 98% of the stats width, plus a pitcher box 16% wide.
			For m = 1 To 2
				Dim lInches_shift As Single = 0
				If m = 1 Then lInches_shift = Paper_Width / 2
				Dim lInches_temp3 As Single = lIncs_temp4 * 0.98

				PrintRectangle(e, lInches(3, 1) - lInches_shift, lLineHeight * 27 + lMarginTop, lInches_temp3, lLineHeight * 7)
				PrintRectangle(e, lInches(1, 1) + (Paper_Width / 2) - lInches_shift, lLineHeight * 27 + lMarginTop, Paper_Width * 0.16, lLineHeight * 7)
				For j = 1 To 6
					PPLine(e, lInches(3, 1) - lInches_shift, lLineHeight * (27 + j) + lMarginTop, lInches_temp3, 0)
					PPLine(e, lInches(1, 1) + (Paper_Width / 2) - lInches_shift, lLineHeight * (27 + j) + lMarginTop, Paper_Width * 0.16, 0)
				Next

				For j = 1 To 9
					PPLine(e, lInches(3, 1) - lInches_shift + lInches_temp3 / 10 * j, lLineHeight * 27 + lMarginTop, 0, lLineHeight * 7)
				Next
				For j = 1 To 10
					' Same three-character packing as the batting labels; the tenth slot reads
					' "WLS".
					lString = Trim$(Mid$("IP H  R  ER BB SO HR HB WP WLS", (((j - 1) * 3) + 1), 3))
					PrintTextC(e, lString, lInches(3, 1) + lInches_temp3 / 10 * (j - 1) + lInches_temp3 / 20 - lInches_shift, lLineHeight * 27 + lMarginTop, False, False, False, 8, lLineHeight)
				Next

				Dim lpString As String
				If m = 2 Then
					PrintText(e, "HOME PITCHERS", lInches(1, 1) + (Paper_Width / 2) - lInches_shift, lLineHeight * 27 + lMarginTop, False, False, False, 8, lLineHeight)
					' Only the pitcher at PitchStats index 1 is written, on row 28 under the
					' title; this branch reads team 1 and the other branch reads team 0.
					lpString = Trim$(oGame.glTeam(1).PitchRoster(glGA(glData.RTSGame).Team(1).PitchStats(1).id).sName)
					PrintText(e, lpString, lInches(1, 1) + (Paper_Width / 2) - lInches_shift, lLineHeight * 28 + lMarginTop, False, False, False, 8, lLineHeight)
				Else
					PrintText(e, "VISITING PITCHERS", lInches(1, 1) + (Paper_Width / 2) - lInches_shift, lLineHeight * 27 + lMarginTop, False, False, False, 8, lLineHeight)
					lpString = Trim$(oGame.glTeam(0).PitchRoster(glGA(glData.RTSGame).Team(0).PitchStats(1).id).sName)
					PrintText(e, lpString, lInches(1, 1) + (Paper_Width / 2) - lInches_shift, lLineHeight * 28 + lMarginTop, False, False, False, 8, lLineHeight)
				End If
			Next
			'	Field Diagrams
			'========================================================================================
			For m = 1 To 2
				Dim lInches_uinc, lInches_uinc1, lInches_uincx, lInches_uincy As Single
				' Pass 1 puts the diagram centre 35% of the way from column 3 to the printable
				' width, offset by the left margin; pass 2 mirrors that point about the page's
				' middle.
				lInches_uinc = (Paper_Width - lInches(3, 1))
				lInches_uinc1 = lInches(3, 1) + (lInches_uinc * 3.5 / 10) + lInches(1, 1)
				If m = 2 Then lInches_uinc1 = (Paper_Width - (lInches(3, 1) + (lInches_uinc * 3.5 / 10))) + lInches(1, 1)
				' The centre sits at row 65 and the radius lInches_uincx is 6 row heights, so the
				' diagram fills rows 59 to 71.
				lInches_uincy = lLineHeight * 65 + lMarginTop
				lInches_uincx = lLineHeight * 6

				Dim rct As New Rectangle(lInches_uinc1 - lInches_uincx, lInches_uincy - lInches_uincx, lInches_uincx * 2, lInches_uincx * 2)
				' GDI+ measures angles clockwise from the x-axis with y pointing down, so starting
				' at 180 and sweeping 180 degrees draws the upper half circle.
				e.Graphics.DrawArc(Pens.Black, rct, 180, 180)

				' Two lines from the arc's ends meet one radius below the centre; the next four
				' form a diamond with half-diagonal 0.6 r around the centre.
				PPLine(e, lInches_uinc1 - lInches_uincx, lInches_uincy, lInches_uincx, lInches_uincx)
				PPLine(e, lInches_uinc1 + lInches_uincx, lInches_uincy, -lInches_uincx, lInches_uincx)
				PPLine(e, lInches_uinc1 - (lInches_uincx * 0.6), lInches_uincy, (lInches_uincx * 0.6), (lInches_uincx * 0.6))
				PPLine(e, lInches_uinc1 + (lInches_uincx * 0.6), lInches_uincy, -(lInches_uincx * 0.6), (lInches_uincx * 0.6))
				PPLine(e, lInches_uinc1 - (lInches_uincx * 0.6), lInches_uincy, (lInches_uincx * 0.6), -(lInches_uincx * 0.6))
				PPLine(e, lInches_uinc1 + (lInches_uincx * 0.6), lInches_uincy, (-lInches_uincx * 0.6), (-lInches_uincx * 0.6))

				' Nine boxes, each 0.6 r wide and two rows tall, centred on the points where the
				' fielding text for positions 1 to 9 is printed. For example, the box from 0.5 r
				' to 1.1 r right of centre, rows -1 to +1, surrounds the position 3 text at 0.8 r.
				PrintRectangleFill(e, lInches_uinc1 - (lInches_uincx * 1.1), lInches_uincy - lLineHeight, (lInches_uincx * 0.6), (lLineHeight * 2))
				PrintRectangleFill(e, lInches_uinc1 + (lInches_uincx * 0.5), lInches_uincy - lLineHeight, (lInches_uincx * 0.6), (lLineHeight * 2))
				PrintRectangleFill(e, lInches_uinc1 - (lInches_uincx * 0.8), lInches_uincy - (lLineHeight * 4), (lInches_uincx * 0.6), (lLineHeight * 2))
				PrintRectangleFill(e, lInches_uinc1 + (lInches_uincx * 0.2), lInches_uincy - (lLineHeight * 4), (lInches_uincx * 0.6), (lLineHeight * 2))
				PrintRectangleFill(e, lInches_uinc1 - (lInches_uincx * 0.3), lInches_uincy - lLineHeight, (lInches_uincx * 0.6), (lLineHeight * 2))
				PrintRectangleFill(e, lInches_uinc1 - (lInches_uincx * 0.3), lInches_uincy - (lLineHeight * 8), (lInches_uincx * 0.6), (lLineHeight * 2))
				PrintRectangleFill(e, lInches_uinc1 - (lInches_uincx * 0.3), lInches_uincy + (lLineHeight * 4), (lInches_uincx * 0.6), (lLineHeight * 2))

				PrintRectangleFill(e, lInches_uinc1 - (lInches_uincx * 1.2), lInches_uincy - (lLineHeight * 7), (lInches_uincx * 0.6), (lLineHeight * 2))
				PrintRectangleFill(e, lInches_uinc1 + (lInches_uincx * 0.6), lInches_uincy - (lLineHeight * 7), (lInches_uincx * 0.6), (lLineHeight * 2))
			Next
			' Notes box in the middle 20% of the width, rows 58 to 68.5, ruled every 1.5 rows,
			' lying between the two field diagrams.
			PrintTextC(e, "NOTES:", Paper_Width / 2 + lInches(1, 1), lLineHeight * 57 + lMarginTop, False, False, False, 8, lLineHeight)
			PrintRectangle(e, Paper_Width * 0.4 + lInches(1, 1), lLineHeight * 58 + lMarginTop, Paper_Width * 0.2, lLineHeight * 10.5)
			For j = 1 To 6
				PPLine(e, Paper_Width * 0.4 + lInches(1, 1), lLineHeight * (58 + (j * 1.5)) + lMarginTop, Paper_Width * 0.2, 0)
			Next
			PrintTextC(e, "(c) 2012 Sample Games Co.", (Paper_Width / 2) + lInches(1, 1), lLineHeight * 70 + lMarginTop, False, False, False, 8, lLineHeight)

			'Write in Pitcher Defense
			'========================================================================================
			For m = 0 To 1
				Dim lInches_uinc1 As Int32
				' Team 1 uses the pass-1 diagram centre. For m = 0 the extra lInches(1, 1) turns
				' the mirrored value into the pass-2 centre, so team 0's fielding lands on the
				' other diagram. The Int32 holding the value rounds it.
				lInches_uinc1 = lInches(3, 1) + ((Paper_Width - lInches(3, 1)) * 3.5 / 10) + lInches(1, 1)
				If m = 0 Then lInches_uinc1 = (Paper_Width - lInches_uinc1) + lInches(1, 1) + lInches(1, 1)
				Dim lInches_uincy As Single
				Dim lInches_uincx As Single
				lInches_uincy = lLineHeight * 65 + lMarginTop
				lInches_uincx = lLineHeight * 6

				Dim lDef As String
				For i = 1 To 9
					' Field(i) gives the BatStats index of the player at position i, and its id
					' selects the BatRoster entry. That entry's Fielding(i) builds "Def (arm)
					' error" for positions 2 and 7 to 9, and "Def - error" for the others.
					lDef = oGame.glTeam(m).BatRoster(glGA(glData.RTSGame).Team(m).BatStats(oGame.Team(m).Field(i)).id).Fielding(i).Def & " "
					If i = 2 Or i > 6 Then
						lDef = lDef & "(" & fGetArmString(oGame.glTeam(m).BatRoster(glGA(glData.RTSGame).Team(m).BatStats(oGame.Team(m).Field(i)).id).Fielding(i).Arm) & ") "
					Else
						lDef = lDef & "- "
					End If
					lDef = lDef & oGame.glTeam(m).BatRoster(glGA(glData.RTSGame).Team(m).BatStats(oGame.Team(m).Field(i)).id).Fielding(i).FError
					Select Case i
						Case 1
							' The pitcher's line sits just above the centre. A Hold value is
							' printed below it only when a PitchRoster entry from index 1 up has
							' the fielding pitcher's UID, and the search stops at the first match.
							PrintTextC(e, lDef, lInches_uinc1, lInches_uincy - (lLineHeight * 0.7), False, False, False, 8, lLineHeight)
							lDef = oGame.glTeam(m).BatRoster(glGA(glData.RTSGame).Team(m).BatStats(oGame.Team(m).Field(i)).id).Fielding(i).FError
							For t As Int32 = 1 To oGame.glTeam(m).PitchRoster.Count - 1
								If oGame.glTeam(m).BatRoster(glGA(glData.RTSGame).Team(m).BatStats(oGame.Team(m).Field(i)).id).UID = oGame.glTeam(m).PitchRoster(t).UID Then
									lDef = "Hold: " & Format$(oGame.glTeam(m).PitchRoster(t).Hold, "")
									PrintTextC(e, lDef, lInches_uinc1, lInches_uincy + (lLineHeight * 0.2), False, False, False, 8, lLineHeight)
									Exit For
								End If
							Next
						Case 2
							PrintTextC(e, lDef, lInches_uinc1, lInches_uincy + lLineHeight * 4.5, False, False, False, 8, lLineHeight)
						' Text offsets match the diagram boxes: 3 and 5 sit at ±0.8 r near the
						' centre row, 4 and 6 at ±0.5 r three and a half rows up, 7 to 9 six and a
						' half to seven and a half rows up, and 2 four and a half rows below.
						Case 3
							PrintTextC(e, lDef, lInches_uinc1 + (lInches_uincx * 0.8), lInches_uincy - lLineHeight * 0.5, False, False, False, 8, lLineHeight)
						Case 4
							PrintTextC(e, lDef, lInches_uinc1 + (lInches_uincx * 0.5), lInches_uincy - lLineHeight * 3.5, False, False, False, 8, lLineHeight)
						Case 5
							PrintTextC(e, lDef, lInches_uinc1 - (lInches_uincx * 0.8), lInches_uincy - lLineHeight * 0.5, False, False, False, 8, lLineHeight)
						Case 6
							PrintTextC(e, lDef, lInches_uinc1 - (lInches_uincx * 0.5), lInches_uincy - lLineHeight * 3.5, False, False, False, 8, lLineHeight)
						Case 7
							PrintTextC(e, lDef, lInches_uinc1 - (lInches_uincx * 0.9), lInches_uincy - lLineHeight * 6.5, False, False, False, 8, lLineHeight)
						Case 8
							PrintTextC(e, lDef, lInches_uinc1 + (lInches_uincx * 0.0), lInches_uincy - lLineHeight * 7.5, False, False, False, 8, lLineHeight)
						Case 9
							PrintTextC(e, lDef, lInches_uinc1 + (lInches_uincx * 0.9), lInches_uincy - lLineHeight * 6.5, False, False, False, 8, lLineHeight)
					End Select
				Next

			Next
			oGame = Nothing

		End Sub

	End Class


#End Region
End Module
