''' <summary>
''' Prints a game's box score and, on request, its play-by-play. Text is laid out on a grid of 70
''' rows per page, and row height and column positions are fractions of the printable area.
''' c_PrintBoxscore drives the job: BeginPrint resets the module-level counters, and PrintPage sizes
''' the page and then calls the box routines in a fixed order. Each routine draws from the shared
''' row counter mThisRow and leaves it below its own output; most of them print the two teams side
''' by side in half-width columns and finish at the deeper column. Once mThisRow passes 65 a page
''' ends, so PrintPBP resumes from mPBPCount and the state must last across PrintPage calls.
''' </summary>
Module Print_Boxscore
	''' <summary>
	''' Box-score page number: BeginPrint sets it to 1, and it becomes 2 when the pitcher tables are
	''' moved to a second page.
	''' </summary>
	Private mPage As Int32 = 0
	''' <summary>
	''' Usable width in the page-settings units, recomputed by PrintPage on each page; every x
	''' position and wrap limit is a fraction of it.
	''' </summary>
	Private mPrintWidth As Int32
	Private mLMargin As Int32
	Private mTMargin As Int32
	''' <summary>
	''' Height of one grid row, the printable height divided by 70.
	''' </summary>
	Private mRowH As Single
	''' <summary>
	''' Current grid row; each routine draws at mTMargin + mRowH * mThisRow and advances it.
	''' </summary>
	Private mThisRow As Int32

	''' <summary>
	''' When True, PrintPage prints play-by-play pages instead of the box score.
	''' </summary>
	Private mPBP As Boolean = False
	''' <summary>
	''' Index of the next play-by-play entry to print, kept so a later page can continue where the
	''' earlier one stopped.
	''' </summary>
	Private mPBPCount As Int32
	''' <summary>
	''' Running score per team index, built from the runs PrintPBP counts; the inning headers and
	''' half-inning summaries read it.
	''' </summary>
	Private mScore(1) As Int32
	''' <summary>
	''' Team index that was last seen batting. A change in this value marks a new half inning.
	''' </summary>
	Private mT As Int32 = 1
	Private mLOB As Int32
	''' <summary>
	''' Last pitcher entry seen for each fielding team, used to detect pitching changes; 0 means
	''' none has been seen yet.
	''' </summary>
	Private mPitcher(1) As Int32
	''' <summary>
	''' Per-half-inning tallies for the summary line. They are cleared at each new half inning.
	''' </summary>
	Private mHits As Int32
	Private mErrors As Int32
	Private mRuns As Int32
	Private mFont As Int32 = 9

	''' <summary>
	''' Play-by-play column offsets: outs/runs, runners, batter, play detail and the column/result
	''' code.
	''' </summary>
	Private mCols(4) As Single

	''' <summary>
	''' Prints play-by-play entries from mPBPCount onward until the page fills, and returns True
	''' once every entry and the closing summary have been printed.
	''' </summary>
	Public Function PrintPBP(ByRef e As System.Drawing.Printing.PrintPageEventArgs) As Boolean
		Dim sTemp As String = ""

		mCols(0) = 0
		mCols(1) = 0.05 * mPrintWidth
		mCols(2) = 0.1 * mPrintWidth
		mCols(3) = 0.3 * mPrintWidth
		mCols(4) = 0.95 * mPrintWidth

		Dim bMorePages As Boolean = False
		' The loop starts at mPBPCount rather than 0, so a continuation page resumes at the first
		' unprinted play and the running tallies carry over.
		For c = mPBPCount To glGA(glData.RTSGame).PBP.Count - 1
			With glGA(glData.RTSGame).PBP(c)
				sTemp = ""

				' When the batting team differs from the last entry, the previous half inning is
				' closed with a summary line and a new inning header is printed.
				If mT <> .BatTeam Then
					' Entry 1 is the first one printed in a job, so it has no earlier half inning
					' to summarise.
					If c <> 1 Then
						If mRuns = 1 Then
							sTemp = Format(mRuns, "") & " run, "
						Else
							sTemp = Format(mRuns, "") & " runs, "
						End If
						If mHits = 1 Then
							sTemp = sTemp & Format(mHits, "") & " hit, "
						Else
							sTemp = sTemp & Format(mHits, "") & " hits, "
						End If
						If mErrors = 1 Then
							sTemp = sTemp & Format(mErrors, "") & " error, "
						Else
							sTemp = sTemp & Format(mErrors, "") & " errors, "
						End If

						' LOB is read from the previous entry because the current entry already
						' belongs to the new half inning.
						sTemp = sTemp & Format(glGA(glData.RTSGame).PBP(c - 1).LOB, "") & " LOB. "

						sTemp = sTemp & fGetNameT(glGA(glData.RTSGame).Team(0).id, False) & " " & Format(mScore(0), "") & ", " & fGetNameT(glGA(glData.RTSGame).Team(1).id, False) & " " & Format(mScore(1), "")
						PrintText(e, sTemp, mLMargin + mCols(2), mTMargin + (mRowH * mThisRow), False, False, False, mFont, mRowH)
						' Two rows are used so that a blank row separates the summary from the
						' next header.
						mThisRow += 2
					End If
					mT = .BatTeam


					' The header is printed before this play's runs are counted, so it shows the
					' score entering the half inning.
					PrintInningsHeader(c, e)

					mRuns = 0
					mLOB = 0
					mHits = 0
					mErrors = 0
				End If

				' A pitcher entry that differs from the one remembered for the fielding team is
				' treated as a pitching change. The first pitcher seen for a team is only
				' recorded, without a line.
				If mPitcher(1 - .BatTeam) <> .Pitcher Then
					If mPitcher(1 - .BatTeam) > 0 Then
						Dim ip As Int32 = 0
						' ip first holds the roster index of the new pitcher and is then reused
						' for the pitcher being replaced.
						ip = glGA(glData.RTSGame).Team(1 - .BatTeam).PitchStats(.Pitcher).id
						Dim sPitcher As String = Trim(glPitchersDB(glGA(glData.RTSGame).Team(1 - .BatTeam).PitchRosterID(ip)).cName) & " " & Trim(glPitchersDB(glGA(glData.RTSGame).Team(1 - .BatTeam).PitchRosterID(ip)).sName)
						ip = glGA(glData.RTSGame).Team(1 - .BatTeam).PitchStats(mPitcher(1 - .BatTeam)).id
						sPitcher = sPitcher & " replaces " & Trim(glPitchersDB(glGA(glData.RTSGame).Team(1 - .BatTeam).PitchRosterID(ip)).cName) & " " & Trim(glPitchersDB(glGA(glData.RTSGame).Team(1 - .BatTeam).PitchRosterID(ip)).sName)
						sPitcher = sPitcher & " pitching"
						PrintText(e, sPitcher, mLMargin + mCols(2), mTMargin + (mRowH * mThisRow), False, True, False, mFont, mRowH)
						mThisRow += 1
					End If
					mPitcher(1 - .BatTeam) = .Pitcher
				End If

				PrintPBPSub(c, e)

				sTemp = ""
				' The outs/runs cell is built as one "O" per out on the play, followed by one "R"
				' for each run.
				If .NOOuts > 0 Then
					For i = 1 To .NOOuts
						sTemp = sTemp & "O"
					Next
				End If

				Dim sBases As String = ""

				' A run is counted for every base slot whose BaseResult or ThrowBaseResult equals
				' 8, so one play can add several "R"s and several points to mScore.
				For ipbp = 0 To 3
					If .BaseResult(ipbp) = 8 Then
						sTemp = sTemp & "R"
						mRuns += 1
						mScore(.BatTeam) += 1
						sBases = "B"
					End If
					If .ThrowBaseResult(ipbp) = 8 Then
						sTemp = sTemp & "R"
						mRuns += 1
						mScore(.BatTeam) += 1
						sBases = "B"
					End If
				Next


				PrintTextC(e, sTemp, mLMargin + mCols(0) + (mCols(1) / 2), mTMargin + (mRowH * mThisRow), False, False, False, mFont, mRowH)

				' The runner cell begins as "- - -", and characters 1, 3 and 5 are overwritten for
				' occupied bases. For example, runners on first and third print as "1 - 3".
				sTemp = "- - -"
				If .Base(1) > 0 Then
					Mid(sTemp, 1, 1) = "1"
				End If
				If .Base(2) > 0 Then
					Mid(sTemp, 3, 1) = "2"
				End If
				If .Base(3) > 0 Then
					Mid(sTemp, 5, 1) = "3"
				End If

				PrintTextC(e, sTemp, mLMargin + mCols(1) + (mCols(1) / 2), mTMargin + (mRowH * mThisRow), False, False, False, mFont, mRowH)

				' The batter slot maps to a roster index through BatStats(...).id; an index of 0
				' leaves the name blank.
				Dim nBat = glGA(glData.RTSGame).Team(.BatTeam).BatStats(.Batter).id

				sTemp = ""
				If nBat > 0 Then
					sTemp = Trim(glBattersDB(glGA(glData.RTSGame).Team(.BatTeam).BatRosterID(nBat)).cName) & " " & Trim(glBattersDB(glGA(glData.RTSGame).Team(.BatTeam).BatRosterID(nBat)).sName)
				End If
				PrintText(e, sTemp, mLMargin + mCols(2), mTMargin + (mRowH * mThisRow), False, False, False, mFont, mRowH)

				' Result codes 7–10 are added to the half inning's hits, and codes 11 and 99 to
				' its errors. A throwing error adds one more error on top of that.
				Select Case .Result
					Case 7, 8, 9, 10
						mHits += 1
					Case 11, 99
						mErrors += 1
				End Select
				If .ThrowError = True Then mErrors += 1

				sTemp = ""
				' Builds the column/result cell. Column -1 prints "B", -2 prints "HR", and 7
				' prints "RP" followed by RPR; any other column prints its number followed by
				' PitchResult. For example, column 3 with PitchResult 11 gives "3/11". A column of
				' 0 prints nothing.
				If .Column = -1 Then
					sTemp = "B"
				ElseIf .Column = -2 Then
					sTemp = "HR"
				ElseIf .Column = 7 Then
					sTemp = "RP"
				Else
					sTemp = Format(.Column, "")
				End If
				If .Column = 7 Then
					sTemp = sTemp & "/" & Format(.RPR, "")
				Else
					sTemp = sTemp & "/" & Format(.PitchResult, "")
				End If

				If .Column <> 0 Then PrintTextC(e, sTemp, mLMargin + mCols(4) + (mCols(1) / 2), mTMargin + (mRowH * mThisRow), False, False, False, mFont, mRowH)
				Dim ft As New Font("Arial", mFont)

				' When the play description is wider than 60% of the print width, it is wrapped
				' word by word over several rows. A single word is never split.
				Dim tSize = e.Graphics.MeasureString(fGetScoring_Long(c, False), ft)
				Dim lW As Int32 = tSize.Width

				Dim sRPL() As String = Split(fGetScoring_Long(c, False), " ")

				If (lW <= mPrintWidth * 0.6) Or UBound(sRPL) = 0 Then
					PrintText(e, fGetScoring_Long(c, False), mLMargin + mCols(3), mTMargin + (mRowH * mThisRow), False, False, False, mFont, mRowH)
				Else

					Dim sLine As String = ""
					For i = 0 To UBound(sRPL)
						' The trial string includes an extra ";" as slack, so a line is flushed a
						' little before it reaches the limit.
						tSize = e.Graphics.MeasureString(sLine & sRPL(i) & ";", ft)
						If tSize.Width <= mPrintWidth * 0.6 Then
							sLine = sLine & sRPL(i) & " "
						Else
							PrintText(e, sLine, mLMargin + mCols(3), mTMargin + (mRowH * mThisRow), False, False, False, mFont, mRowH)
							mThisRow += 1
							sLine = sRPL(i) & " "
						End If
					Next

					If sLine <> "" Then
						PrintText(e, sLine, mLMargin + mCols(3), mTMargin + (mRowH * mThisRow), False, False, False, mFont, mRowH)
						mThisRow += 1
					End If
				End If
				ft.Dispose()
				' Ejected is checked only at slot 1, then slots 1–8 are listed. A second index of
				' 0 looks the name up among batters and any other value among pitchers. The last
				' two characters are dropped to remove the trailing ", ".
				If .Ejected(1, 0) > 0 Then
					sTemp = "Ejected: "
					For i = 1 To 8

						If .Ejected(i, 0) > 0 Then
							If .Ejected(i, 1) = 0 Then
								sTemp = sTemp & Trim(glBattersDB(.Ejected(i, 0)).sName) & ", "
							Else
								sTemp = sTemp & Trim(glPitchersDB(.Ejected(i, 0)).sName) & ", "
							End If
						End If
					Next

					sTemp = Left(sTemp, Len(sTemp) - 2)
					PrintText(e, sTemp, mLMargin + mCols(2), mTMargin + (mRowH * mThisRow), False, True, False, mFont, mRowH)
				End If

				mThisRow += 1

				' Rows past 65 end the page. The next index is saved in mPBPCount, and the early
				' exit causes the function to return False.
				If mThisRow > 65 Then
					mPBPCount = c + 1
					bMorePages = True
					Exit For
				End If
			End With
		Next

		' Runs only after the last entry has been printed. It adds the rain note and the summary
		' of the final half inning, which never meets a team change to trigger it.
		If Not bMorePages Then
			If glGA(glData.RTSGame).Called > 0 Then
				sTemp = "Game called due to rain."
				PrintText(e, sTemp, mLMargin + mCols(2), mTMargin + (mRowH * mThisRow), False, True, False, mFont, mRowH)
			End If

			sTemp = ""
			If glGA(glData.RTSGame).PBP.Count > 1 Then
				If mRuns = 1 Then
					sTemp = Format(mRuns, "") & " run, "
				Else
					sTemp = Format(mRuns, "") & " runs, "
				End If
				If mHits = 1 Then
					sTemp = sTemp & Format(mHits, "") & " hit, "
				Else
					sTemp = sTemp & Format(mHits, "") & " hits, "
				End If
				If mErrors = 1 Then
					sTemp = sTemp & Format(mErrors, "") & " error, "
				Else
					sTemp = sTemp & Format(mErrors, "") & " errors, "
				End If

				sTemp = sTemp & Format(glGA(glData.RTSGame).PBP(glGA(glData.RTSGame).PBP.Count - 1).LOB, "") & " LOB. "

				sTemp = sTemp & fGetNameT(glGA(glData.RTSGame).Team(0).id, False) & " " & Format(mScore(0), "") & ", " & fGetNameT(glGA(glData.RTSGame).Team(1).id, False) & " " & Format(mScore(1), "")
				PrintText(e, sTemp, mLMargin + mCols(2), mTMargin + (mRowH * mThisRow), True, False, False, mFont, mRowH)
			End If
		End If

		' True means the play-by-play is finished; PrintPage negates this value to set
		' HasMorePages.
		Return Not bMorePages

	End Function
	''' <summary>
	''' Prints the header line for a half inning, for example "Top of the …, &lt;team&gt; Batting,
	''' Behind 2-3, &lt;pitcher&gt; facing 4-5-6", followed by the row of column headings. The score
	''' is shown from the batting team's side, using the running mScore.
	''' </summary>
	Public Sub PrintInningsHeader(ByVal sThisPBP As Int32, ByRef e As System.Drawing.Printing.PrintPageEventArgs)

		With glGA(glData.RTSGame).PBP(sThisPBP)
			Dim sTemp As String = ""

			If .BatTeam = 1 Then
				sTemp = "Bottom of the "
			Else
				sTemp = "Top of the "
			End If
			sTemp = sTemp & fGetTH(.Inns) & ", "

			sTemp = sTemp & fGetNameT(glGA(glData.RTSGame).Team(.BatTeam).id, False) & " Batting, "
			If mScore(.BatTeam) = mScore(1 - .BatTeam) Then
				sTemp = sTemp & "Tied "
			ElseIf mScore(.BatTeam) > mScore(1 - .BatTeam) Then
				sTemp = sTemp & "Ahead "
			Else
				sTemp = sTemp & "Behind "
			End If
			sTemp = sTemp & Format(mScore(.BatTeam), "") & "-" & Format(mScore(1 - .BatTeam), "") & ", "


			Dim nPitch = glGA(glData.RTSGame).Team(1 - .BatTeam).PitchStats(.Pitcher).id
			Dim sP As String = Trim(glPitchersDB(glGA(glData.RTSGame).Team(1 - .BatTeam).PitchRosterID(nPitch)).cName) & " " & Trim(glPitchersDB(glGA(glData.RTSGame).Team(1 - .BatTeam).PitchRosterID(nPitch)).sName)
			sTemp = sTemp & sP & " facing "
			' The three batters due up wrap around the nine-slot order. BatterUp 4 gives "4-5-6",
			' 8 gives "8-9-1" and 9 gives "9-1-2". Any value outside 1–9 leaves this part empty.
			Select Case .BatterUp
				Case 1 To 7
					sTemp = sTemp & Format(.BatterUp, "")
					sTemp = sTemp & "-" & Format(.BatterUp + 1, "")
					sTemp = sTemp & "-" & Format(.BatterUp + 2, "")
				Case 8
					sTemp = sTemp & "8-9-1"
				Case 9
					sTemp = sTemp & "9-1-2"
			End Select
			PrintText(e, sTemp, mLMargin + mCols(2), mTMargin + (mRowH * mThisRow), True, False, False, mFont, mRowH)

			mThisRow += 1

			PrintTextC(e, "O/R", mLMargin + (mCols(1) / 2), mTMargin + (mRowH * mThisRow), False, False, True, mFont, mRowH)
			PrintTextC(e, "RoB", mLMargin + mCols(1) + (mCols(1) / 2), mTMargin + (mRowH * mThisRow), False, False, True, mFont, mRowH)

			PrintText(e, "Batter", mLMargin + mCols(2), mTMargin + (mRowH * mThisRow), False, False, True, mFont, mRowH)

			PrintText(e, "Play Detail", mLMargin + mCols(3), mTMargin + (mRowH * mThisRow), False, False, True, mFont, mRowH)

			PrintTextC(e, "CB", mLMargin + mCols(4) + (mCols(1) / 2), mTMargin + (mRowH * mThisRow), False, False, True, mFont, mRowH)
			mThisRow += 1

		End With
	End Sub
	''' <summary>
	''' Prints substitution notes for a play entry, with one line per team whose Subs string holds
	''' at least one recognised record.
	''' </summary>
	Public Sub PrintPBPSub(ByVal ThisPBP As Int32, ByRef e As System.Drawing.Printing.PrintPageEventArgs)
		With glGA(glData.RTSGame).PBP(ThisPBP)
			For t = 0 To 1
				Dim sTemp As String = .Subs(t)
				Dim sThisSub As String
				' Subs is a run of fixed 10-character records. In each record, char 1 is the type,
				' char 2 is skipped, and chars 3-4, 5-6, 7-8 and 9-10 are read into bat, team, pos
				' and sub_bat. For example, "1 03050007" gives type 1, bat 3, team 5, pos 0 and
				' sub_bat 7.
				Dim NumSubs As Int32 = Len(sTemp) / 10
				Dim sOV As String = ""
				Dim [type] As Int32
				Dim bat As Int32
				Dim team As Int32
				Dim pos As Int32
				Dim sub_bat As Int32

				For i = 1 To NumSubs
					sThisSub = Mid(sTemp, 1 + ((i - 1) * 10), 10)

					[type] = Val(Mid(sThisSub, 1, 1))
					bat = Val(Mid(sThisSub, 3, 2))
					team = Val(Mid(sThisSub, 5, 2))
					pos = Val(Mid(sThisSub, 7, 2))
					sub_bat = Val(Mid(sThisSub, 9, 2))

					' For types 1, 2 and 4 the value read into team is the roster index of the
					' player coming in, and sub_bat is the player replaced (type 1) or the field
					' position (type 4). Types 5 and 9 name the player at sub_bat. Notes are
					' joined with ", ".
					Select Case [type]
						Case 1
							If sOV <> "" Then
								sOV = sOV & ", "
							End If
							sOV = sOV & glUIDDB(glBattersDB(glGA(glData.RTSGame).Team(t).BatRosterID(team)).UID).sNameF
							sOV = sOV & " batting for "
							sOV = sOV & glUIDDB(glBattersDB(glGA(glData.RTSGame).Team(t).BatRosterID(sub_bat)).UID).sNameF
						Case 2
							If sOV <> "" Then
								sOV = sOV & ", "
							End If
							sOV = sOV & glUIDDB(glBattersDB(glGA(glData.RTSGame).Team(t).BatRosterID(team)).UID).sNameF
							sOV = sOV & " pinch running for "

							sOV = sOV & fGetSubbed(team, t)
						Case 3
						Case 4
							If sOV <> "" Then
								sOV = sOV & ", "
							End If
							sOV = sOV & glUIDDB(glBattersDB(glGA(glData.RTSGame).Team(t).BatRosterID(team)).UID).sNameF
							sOV = sOV & " inserted at " & fGetFPosLong(sub_bat)
						Case 5
							If pos <> 1 Then
								If sOV <> "" Then
									sOV = sOV & ", "
								End If
								sOV = sOV & glUIDDB(glBattersDB(glGA(glData.RTSGame).Team(t).BatRosterID(sub_bat)).UID).sNameF
								sOV = sOV & " playing " & fGetFPosLong(pos)
							End If
						' Type 3 adds nothing, and type 5 with pos 1 is left out.
						Case 9
							If sOV <> "" Then
								sOV = sOV & ", "
							End If
							sOV = sOV & glUIDDB(glBattersDB(glGA(glData.RTSGame).Team(t).BatRosterID(sub_bat)).UID).sNameF
							sOV = sOV & " batting in DH spot"
					End Select
				Next

				If sOV <> "" Then
					PrintText(e, sOV, mLMargin + mCols(2), mTMargin + (mRowH * mThisRow), False, True, False, mFont, mRowH)
					mThisRow += 1
				End If
			Next
		End With
	End Sub
	''' <summary>
	''' Prints the BATTING notes for both teams side by side. Each team's column starts at the same
	''' row, and the section ends at the deeper of the two.
	''' </summary>
	Public Sub PrintBoxBatting(ByRef e As System.Drawing.Printing.PrintPageEventArgs)
		mThisRow += 2

		Dim startRow = mThisRow
		Dim maxrow As Int32 = 0
		For j = 0 To 1


			Dim bHead As Boolean = False
			mThisRow = startRow
			Dim nX As Double = (mPrintWidth / 2) * j
			' Each of the 13 categories is fetched from its helper, and only non-empty ones print.
			' Team LOB is a formatted number and is never empty, so the heading always appears.
			' The helper arguments are offset so that items 1–3 request 2–4 from fGetHits, and
			' items 9–10 request 8–9 from fGetHBP_Bat.
			For i = 1 To 13
				Dim sT As String = ""
				Select Case i
					Case 1 To 3
						sT = fGetHits(j, i + 1)

					Case 4 To 7
						sT = fGetHBP_Bat(j, i)
					Case 8
						sT = fGetTB(j)
					Case 9, 10
						sT = fGetHBP_Bat(j, i - 1)
					Case 11
						sT = fGet2OutRBI(j)
					Case 12
						sT = Format(glGA(glData.RTSGame).Team(j).LOB, "")
					Case 13
						sT = fGetWithRISP(j)
				End Select

				If sT <> "" Then
					If bHead = False Then
						PrintText(e, "BATTING", mLMargin + nX, mTMargin + (mRowH * mThisRow), True, False, False, mFont, mRowH)
						mThisRow += 1
						bHead = True
					End If

					' The label list is indexed by i - 1, so its order must match the Select Case
					' above.
					Dim s() As String = Split("2B*3B*HR*HBP*SH*SF*IBB*TB*GIDP*RBI*2-Out RBI*Team LOB*With RISP", "*")

					sT = s(i - 1) & " : " & sT

					Dim ft As New Font("Arial", mFont)

					Dim tSize = e.Graphics.MeasureString(sT, ft)

					Dim lW As Int32 = tSize.Width
					Dim sRPL() As String = Split(sT, " ")

					' Items wider than 95% of a half-page column are wrapped word by word, using
					' the same greedy method as the play-by-play detail.
					If (lW <= mPrintWidth / 2 * 0.95) Or UBound(sRPL) = 0 Then
						PrintText(e, sT, mLMargin + nX, mTMargin + (mRowH * mThisRow), False, False, False, mFont, mRowH)
						mThisRow += 1
					Else

						Dim sLine As String = ""
						For k = 0 To UBound(sRPL)
							tSize = e.Graphics.MeasureString(sLine & sRPL(k) & ";", ft)
							If tSize.Width <= mPrintWidth / 2 * 0.95 Then
								sLine = sLine & sRPL(k) & " "
							Else
								PrintText(e, sLine, mLMargin + nX, mTMargin + (mRowH * mThisRow), False, False, False, mFont, mRowH)
								mThisRow += 1
								sLine = sRPL(k) & " "
							End If
						Next

						If sLine <> "" Then
							PrintText(e, sLine, mLMargin + nX, mTMargin + (mRowH * mThisRow), False, False, False, mFont, mRowH)
							mThisRow += 1
						End If
					End If
					ft.Dispose()
				End If
			Next
			' Keeping the greater of the two final rows means the next section starts below the
			' longer team column.
			If mThisRow > maxrow Then maxrow = mThisRow
		Next
		mThisRow = maxrow


	End Sub
	''' <summary>
	''' Prints the FIELDING notes (DP, TP, E, PB) for both teams side by side, one row below the
	''' previous section. The header, wrapping and deeper-column rules work as in PrintBoxBatting.
	''' </summary>
	Public Sub PrintBoxFielding(ByRef e As System.Drawing.Printing.PrintPageEventArgs)
		Dim startRow = mThisRow + 1
		Dim maxrow As Int32 = 0
		For j = 0 To 1
			Dim nX As Double = (mPrintWidth / 2) * j
			Dim bHead As Boolean = False
			mThisRow = startRow
			For i = 1 To 4
				Dim sT As String = ""
				Select Case i

					Case 1
						' fGetDP is called with 2 for double plays and 3 for triple plays,
						' matching the DP and TP labels.
						sT = fGetDP(j, 2)
					Case 2
						sT = fGetDP(j, 3)
					Case 3
						sT = fGetErrors_Box(j)
					Case 4
						sT = fGetPB(j)
				End Select
				If sT <> "" Then
					If bHead = False Then
						PrintText(e, "FIELDING", mLMargin + nX, mTMargin + (mRowH * mThisRow), True, False, False, mFont, mRowH)
						mThisRow += 1
						bHead = True
					End If
					Dim s() As String = Split("DP*TP*E*PB", "*")

					sT = s(i - 1) & " : " & sT

					Dim ft As New Font("Arial", mFont)

					Dim tSize = e.Graphics.MeasureString(sT, ft)

					Dim lW As Int32 = tSize.Width
					Dim sRPL() As String = Split(sT, " ")

					If (lW <= mPrintWidth / 2 * 0.95) Or UBound(sRPL) = 0 Then
						PrintText(e, sT, mLMargin + nX, mTMargin + (mRowH * mThisRow), False, False, False, mFont, mRowH)
						mThisRow += 1
					Else

						Dim sLine As String = ""
						For k = 0 To UBound(sRPL)
							tSize = e.Graphics.MeasureString(sLine & sRPL(k) & ";", ft)
							If tSize.Width <= mPrintWidth / 2 * 0.95 Then
								sLine = sLine & sRPL(k) & " "
							Else
								PrintText(e, sLine, mLMargin + nX, mTMargin + (mRowH * mThisRow), False, False, False, mFont, mRowH)
								mThisRow += 1
								sLine = sRPL(k) & " "
							End If
						Next

						If sLine <> "" Then
							PrintText(e, sLine, mLMargin + nX, mTMargin + (mRowH * mThisRow), False, False, False, mFont, mRowH)
							mThisRow += 1
						End If
					End If
					ft.Dispose()
				End If
			Next
			If mThisRow > maxrow Then maxrow = mThisRow
		Next
		mThisRow = maxrow


	End Sub
	''' <summary>
	''' Prints the BASE RUNNING notes (SB, CS, PO) for both teams side by side. The fourth loop pass
	''' matches no case, so it prints nothing.
	''' </summary>
	Public Sub PrintBoxBaserunning(ByRef e As System.Drawing.Printing.PrintPageEventArgs)
		Dim startRow = mThisRow + 1
		Dim maxrow As Int32 = 0
		For j = 0 To 1
			Dim nX As Double = (mPrintWidth / 2) * j
			Dim bHead As Boolean = False
			mThisRow = startRow
			For i = 1 To 4
				Dim sT As String = ""
				Select Case i

					Case 1
						sT = fGetStealBox(j, 1)
					Case 2
						sT = fGetStealBox(j, 2)
					Case 3
						sT = fGetPO(j)
				End Select
				If sT <> "" Then
					If bHead = False Then
						PrintText(e, "BASE RUNNING", mLMargin + nX, mTMargin + (mRowH * mThisRow), True, False, False, mFont, mRowH)
						mThisRow += 1
						bHead = True
					End If
					Dim s() As String = Split("SB*CS*PO", "*")

					sT = s(i - 1) & " : " & sT

					Dim ft As New Font("Arial", mFont)

					Dim tSize = e.Graphics.MeasureString(sT, ft)

					Dim lW As Int32 = tSize.Width
					Dim sRPL() As String = Split(sT, " ")

					If (lW <= mPrintWidth / 2 * 0.95) Or UBound(sRPL) = 0 Then
						PrintText(e, sT, mLMargin + nX, mTMargin + (mRowH * mThisRow), False, False, False, mFont, mRowH)
						mThisRow += 1
					Else

						Dim sLine As String = ""
						For k = 0 To UBound(sRPL)
							tSize = e.Graphics.MeasureString(sLine & sRPL(k) & ";", ft)
							If tSize.Width <= mPrintWidth / 2 * 0.95 Then
								sLine = sLine & sRPL(k) & " "
							Else
								PrintText(e, sLine, mLMargin + nX, mTMargin + (mRowH * mThisRow), False, False, False, mFont, mRowH)
								mThisRow += 1
								sLine = sRPL(k) & " "
							End If
						Next

						If sLine <> "" Then
							PrintText(e, sLine, mLMargin + nX, mTMargin + (mRowH * mThisRow), False, False, False, mFont, mRowH)
							mThisRow += 1
						End If
					End If
					ft.Dispose()
				End If
			Next
			If mThisRow > maxrow Then maxrow = mThisRow
		Next
		mThisRow = maxrow

	End Sub
	''' <summary>
	''' Prints the title line with both scores, the park and date, and the line score with R, H, E,
	''' LOB and DP columns for both teams.
	''' </summary>
	Public Sub PrintBoxHeader(ByRef e As System.Drawing.Printing.PrintPageEventArgs)
		With glGA(glData.RTSGame)
			Dim sTemp As String = fGetNameT(.Team(0).id, False) & " " & Format(.Team(0).Score, "") & " , " & fGetNameT(.Team(1).id, False) & " " & Format(.Team(1).Score, "")
			' The title is drawn at mTMargin itself, which is grid row 0, and the counter is then
			' advanced past it.
			PrintTextC(e, sTemp, mLMargin + (mPrintWidth / 2), mTMargin, True, False, False, 10, mRowH)
			mThisRow += 1
			' The home team is Team(1), and its park is the default. A GamePark greater than 0 on
			' the schedule entry overrides it.
			sTemp = glParkDB(glTeamsDB(glGA(glData.RTSGame).Team(1).id).Park).PName(0) & " " & glParkDB(glTeamsDB(glGA(glData.RTSGame).Team(1).id).Park).PName(1)
			If glScheduleDB(glGA(glData.RTSGame).id).GamePark > 0 Then
				sTemp = glParkDB(glScheduleDB(glGA(glData.RTSGame).id).GamePark).PName(0) & " " & glParkDB(glScheduleDB(glGA(glData.RTSGame).id).GamePark).PName(1)
			End If
			sTemp = "At " & sTemp
			sTemp = sTemp & " on " & fGetDateG(glScheduleDB(.id).Day, glScheduleDB(.id).Month, glScheduleDB(.id).Year)
			PrintTextC(e, sTemp, mLMargin + (mPrintWidth / 2), mTMargin + (mRowH * mThisRow), True, False, False, 10, mRowH)
			mThisRow += 2
			' The grid always shows at least 9 inning headings and widens for extra innings.
			' Inning i sits at 20% + i × 2.5% of the width, and R is placed at slot x + 2, leaving
			' one slot blank. For example, at width 1000 with 9 innings, the innings fall at
			' 225–425, R at 475, H at 500, E at 525, LOB at 575 and DP at 600.
			Dim x As Int32 = 9
			If glGA(glData.RTSGame).inn_2020 > 9 Then x = glGA(glData.RTSGame).inn_2020
			Dim xPos As Int32
			For i = 1 To x
				PrintTextR(e, Format(i, ""), mLMargin + (mPrintWidth * 0.2) + ((i * mPrintWidth) * 0.025), mTMargin + (mRowH * mThisRow), True, False, False, mFont, mRowH)
			Next
			xPos = mLMargin + (mPrintWidth * 0.2) + ((x + 2) * mPrintWidth * 0.025)
			PrintTextR(e, "R", xPos, mTMargin + (mRowH * mThisRow), True, False, False, mFont, mRowH)

			xPos = xPos + (mPrintWidth * 0.025)
			PrintTextR(e, "H", xPos, mTMargin + (mRowH * mThisRow), True, False, False, mFont, mRowH)

			xPos = xPos + (mPrintWidth * 0.025)
			PrintTextR(e, "E", xPos, mTMargin + (mRowH * mThisRow), True, False, False, mFont, mRowH)

			xPos = xPos + (mPrintWidth * 0.025 * 2)
			PrintTextR(e, "LOB", xPos, mTMargin + (mRowH * mThisRow), True, False, False, mFont, mRowH)

			xPos = xPos + (mPrintWidth * 0.025)
			PrintTextR(e, "DP", xPos, mTMargin + (mRowH * mThisRow), True, False, False, mFont, mRowH)



			For q = 0 To 1
				mThisRow += 1
				sTemp = fGetNameT(.Team(q).id, False)
				PrintText(e, sTemp, mLMargin, mTMargin + (mRowH * mThisRow), True, False, False, mFont, mRowH)
				' Only innings up to inn_2020 are filled in, so a shorter game leaves the later
				' cells under the headings blank.
				For i = 1 To .inn_2020
					sTemp = Format(.Team(q).InnScore(i), "")
					If i = .inn_2020 Then
						' The home row's last inning prints "x" instead of a number when ScoreX is
						' set and that inning is NoInns or later.
						If i > .NoInns - 1 And .ScoreX = True And q = 1 Then
							sTemp = "x"
						End If


					End If
					PrintTextR(e, sTemp, mLMargin + (mPrintWidth * 0.2) + ((i * mPrintWidth) * 0.025), mTMargin + (mRowH * mThisRow), False, False, False, mFont, mRowH)
				Next
				xPos = mLMargin + (mPrintWidth * 0.2) + ((x + 2) * mPrintWidth * 0.025)
				PrintTextR(e, Format(.Team(q).Score, ""), xPos, mTMargin + (mRowH * mThisRow), False, False, False, mFont, mRowH)

				xPos = xPos + (mPrintWidth * 0.025)
				' BatStats(0) holds the team totals, so its hit count fills the H column.
				PrintTextR(e, Format(.Team(q).BatStats(0).Hits(0, 0), ""), xPos, mTMargin + (mRowH * mThisRow), False, False, False, mFont, mRowH)

				xPos = xPos + (mPrintWidth * 0.025)
				PrintTextR(e, Format(.Team(q).Errors, ""), xPos, mTMargin + (mRowH * mThisRow), False, False, False, mFont, mRowH)

				xPos = xPos + (mPrintWidth * 0.025 * 2)
				PrintTextR(e, Format(.Team(q).LOB, ""), xPos, mTMargin + (mRowH * mThisRow), False, False, False, mFont, mRowH)

				xPos = xPos + (mPrintWidth * 0.025)
				PrintTextR(e, Format(.Team(q).DP, ""), xPos, mTMargin + (mRowH * mThisRow), False, False, False, mFont, mRowH)


			Next

		End With

	End Sub
	''' <summary>
	''' Prints each team's batting table side by side: one row per BoxOrder slot, then a bold totals
	''' row. The section ends at the deeper table.
	''' </summary>
	Public Sub PrintBoxBatters(ByRef e As System.Drawing.Printing.PrintPageEventArgs)
		mThisRow += 2

		Dim startRow = mThisRow
		Dim maxrow As Int32 = 0
		For j = 0 To 1
			mThisRow = startRow
			With glGA(glData.RTSGame)
				Dim sTemp As String = fGetNameT(.Team(j).id, False)
				Dim offset As Int32 = (mPrintWidth / 2) * j

				PrintText(e, sTemp, mLMargin + offset, mTMargin + (mRowH * mThisRow), True, False, False, mFont, mRowH)

				Dim xPos = mLMargin + offset + (mPrintWidth * 0.2) + (mPrintWidth * 0.04)
				PrintTextR(e, "AB", xPos, mTMargin + (mRowH * mThisRow), True, False, False, mFont, mRowH)
				xPos = xPos + (mPrintWidth * 0.04)
				PrintTextR(e, "R", xPos, mTMargin + (mRowH * mThisRow), True, False, False, mFont, mRowH)
				xPos = xPos + (mPrintWidth * 0.04)
				PrintTextR(e, "H", xPos, mTMargin + (mRowH * mThisRow), True, False, False, mFont, mRowH)
				xPos = xPos + (mPrintWidth * 0.04)
				PrintTextR(e, "RBI", xPos, mTMargin + (mRowH * mThisRow), True, False, False, mFont, mRowH)
				xPos = xPos + (mPrintWidth * 0.04)
				PrintTextR(e, "BB", xPos, mTMargin + (mRowH * mThisRow), True, False, False, mFont, mRowH)
				xPos = xPos + (mPrintWidth * 0.04)
				PrintTextR(e, "SO", xPos, mTMargin + (mRowH * mThisRow), True, False, False, mFont, mRowH)
				xPos = xPos + (mPrintWidth * 0.04)
				PrintTextR(e, "Avg", xPos, mTMargin + (mRowH * mThisRow), True, False, False, mFont, mRowH)

				' BoxOrder is a string of 2-digit BatStats indexes, and the loop runs one extra
				' pass to print the totals row from BatStats(0).
				For i As Int32 = 1 To ((Len(.Team(j).BoxOrder) / 2) + 1)
					Dim num As Int32 = 0
					Dim total As Boolean = False
					If i = ((Len(.Team(j).BoxOrder) / 2) + 1) Then
						num = 0
						total = True
					Else
						num = Val(Mid(.Team(j).BoxOrder, 1 + ((i - 1) * 2), 2))
						If num > 9 Then  'Only Mark PH/PR when continued by pitcher
							' The leading space indents the entry under the player it follows.
							sTemp = " "
						Else
							sTemp = ""
						End If
					End If
					With .Team(j).BatStats(num)
						num = .id
						' When DH is 1, a player at position 1 with no at-bats and no walks is
						' skipped.
						If glGA(glData.RTSGame).Team(j).DH = 1 And .Field.POS = 1 And .AB(0) = 0 And .BB(0) = 0 Then
						Else


							mThisRow += 1

							If num = 0 Then
								sTemp = "Totals"
							Else
								sTemp = sTemp & fGetName(glBattersDB(glGA(glData.RTSGame).Team(j).BatRosterID(num)).UID)
								Dim sOV As String = ""
								' Every non-zero entry in PosString(0..5) becomes a short position
								' code, and the codes are listed after the name.
								For p = 0 To 5
									If Trim(.Field.PosString(p)) = 0 Then
									Else
										sOV = sOV & fGetFieldPosShort(.Field.PosString(p), True) & " "
									End If
								Next
								sTemp = sTemp & "," & sOV

							End If
							PrintText(e, sTemp, mLMargin + offset, mTMargin + (mRowH * mThisRow), total, False, False, mFont, mRowH)

							xPos = mLMargin + offset + (mPrintWidth * 0.2) + (mPrintWidth * 0.04)
							PrintTextR(e, Format(.AB(0), ""), xPos, mTMargin + (mRowH * mThisRow), total, False, False, mFont, mRowH)
							xPos = xPos + (mPrintWidth * 0.04)
							PrintTextR(e, Format(.Runs(0), ""), xPos, mTMargin + (mRowH * mThisRow), total, False, False, mFont, mRowH)
							xPos = xPos + (mPrintWidth * 0.04)
							PrintTextR(e, Format(.Hits(0, 0), ""), xPos, mTMargin + (mRowH * mThisRow), total, False, False, mFont, mRowH)
							xPos = xPos + (mPrintWidth * 0.04)
							PrintTextR(e, Format(.RBI(0), ""), xPos, mTMargin + (mRowH * mThisRow), total, False, False, mFont, mRowH)
							xPos = xPos + (mPrintWidth * 0.04)
							PrintTextR(e, Format(.BB(0), ""), xPos, mTMargin + (mRowH * mThisRow), total, False, False, mFont, mRowH)
							xPos = xPos + (mPrintWidth * 0.04)
							PrintTextR(e, Format(.k(0), ""), xPos, mTMargin + (mRowH * mThisRow), total, False, False, mFont, mRowH)
							xPos = xPos + (mPrintWidth * 0.04)

							Dim sAVG As Single = .AVG
							Dim ab As Int32 = 0
							Dim h As Int32 = 0
							' When no stored average exists and the game is not archived, the
							' average is computed as season plus this game. It uses team totals
							' from glTStatsB for the totals row, and the player's glPStatsB row,
							' found through UID and BatID, otherwise. For example, a season of 10
							' for 40 plus 2 for 4 today gives 12/44, printed as ".273". With no
							' at-bats the value stays 0, printed as ".000".
							If (.AVG = 0) And (glScheduleDB(glGA(glData.RTSGame).id).Archived = False) Then
								If num = 0 Then
									ab = glTStatsB(glGA(glData.RTSGame).Team(j).id).Data(4, 0, 0) + .AB(0)
									h = glTStatsB(glGA(glData.RTSGame).Team(j).id).Data(6, 0, 0) + .Hits(0, 0)

								Else
									ab = .AB(0)
									h = .Hits(0, 0)
									Dim uid As Int32 = glBattersDB(glGA(glData.RTSGame).Team(j).BatRosterID(num)).UID
									Dim nBatID As Int32 = glUIDDB(uid).BatID
									If nBatID > 0 Then
										ab += glPStatsB(nBatID).Data(4, 0, 0)
										h = h + glPStatsB(nBatID).Data(6, 0, 0)
									End If
								End If
								If ab > 0 Then
									sAVG = h / ab
								End If
							End If

							PrintTextR(e, Format(sAVG, "#.000"), xPos, mTMargin + (mRowH * mThisRow), total, False, False, mFont, mRowH)
						End If
					End With
				Next
			End With
			If mThisRow > maxrow Then maxrow = mThisRow
		Next

		mThisRow = maxrow

	End Sub
	''' <summary>
	''' Prints one full-width line of game notes (Balks, WP, IBB, HBP, PO, Called, Time of Game,
	''' MVP) joined with "; ". The line wraps across the whole print width.
	''' </summary>
	Public Sub PrintBoxPitching(ByRef e As System.Drawing.Printing.PrintPageEventArgs)
		Dim startRow = mThisRow + 2
		mThisRow = startRow
		Dim sOffset As Int32 = 0

		Dim sLine As String = ""
		For i = 1 To 8
			Dim sT As String = ""
			Select Case i
				Case 1
					sT = fGetBalk_Box(-1)
				Case 2
					sT = fGetWP_Box(-1)
				Case 3
					sT = fGetIBB_Box(-1)
				Case 4
					sT = fGetHBP_Box(-1)
				Case 5
					sT = fGetPO_P(-1)
				Case 6
					If glGA(glData.RTSGame).Called > 0 Then
						sT = "Game Called in " & fGetTH(glGA(glData.RTSGame).inn_2020) & "."
					End If
				Case 7
					' GameLength is in minutes and is shown as hours and two-digit minutes. For
					' example, 185 gives "3:05".
					sT = Format(Int(glScheduleDB(glGA(glData.RTSGame).id).GameLength / 60), "")
					sT = sT & ":" & Right("00" & Format(glScheduleDB(glGA(glData.RTSGame).id).GameLength - (Int(glScheduleDB(glGA(glData.RTSGame).id).GameLength / 60) * 60), ""), 2)
				Case 8
					If glScheduleDB(glGA(glData.RTSGame).id).MVPString = "" Then
						sT = ""
					Else
						' The first five characters of MVPString are dropped before it is printed.
						sT = Right(glScheduleDB(glGA(glData.RTSGame).id).MVPString, Len(glScheduleDB(glGA(glData.RTSGame).id).MVPString) - 5)
					End If
			End Select
			If sT <> "" Then
				Dim s() As String = Split("Balks*WP*IBB*HBP*PO*Called*Time of Game*MVP", "*")

				sT = s(i - 1) & " : " & sT
			End If

			If sT <> "" Then

				sLine = sLine & sT & "; "
			End If
		Next

		' Removes the final "; ". Time of Game always adds an item, so sLine is never empty at
		' this point.
		sLine = Left(sLine, Len(sLine) - 2)
		Dim ft As New Font("Arial", mFont)

		Dim tSize = e.Graphics.MeasureString(sLine, ft)

		Dim lW As Int32 = tSize.Width
		Dim sRPL() As String = Split(sLine, " ")

		If (lW <= mPrintWidth) Or UBound(sRPL) = 0 Then
			PrintText(e, sLine, mLMargin + sOffset, mTMargin + (mRowH * mThisRow), False, False, False, mFont, mRowH)
			mThisRow += 1
		Else

			Dim sL As String = ""
			For k = 0 To UBound(sRPL)
				tSize = e.Graphics.MeasureString(sL & sRPL(k) & ";", ft)
				If tSize.Width <= mPrintWidth Then
					sL = sL & sRPL(k) & " "
				Else
					PrintText(e, sL, mLMargin + sOffset, mTMargin + (mRowH * mThisRow), False, False, False, mFont, mRowH)
					mThisRow += 1
					sL = sRPL(k) & " "
				End If
			Next

			If sL <> "" Then
				PrintText(e, sL, mLMargin + sOffset, mTMargin + (mRowH * mThisRow), False, False, False, mFont, mRowH)
				mThisRow += 1
			End If


		End If
		ft.Dispose()


	End Sub
	''' <summary>
	''' Prints each team's pitching table side by side: one row per pitcher entry with a non-zero
	''' id, then a totals row from PitchStats(0). The section ends at the deeper table.
	''' </summary>
	Public Sub PrintBoxPitchers(ByRef e As System.Drawing.Printing.PrintPageEventArgs)
		mThisRow = mThisRow + 1
		Dim startRow = mThisRow
		Dim maxrow As Int32 = 0
		For j = 0 To 1

			mThisRow = startRow
			mThisRow += 1
			Dim sOffset As Int32 = (mPrintWidth / 2) * j

			Dim sTemp As String = ""
			With glGA(glData.RTSGame)

				sTemp = fGetNameT(.Team(j).id, False)

				PrintText(e, sTemp, mLMargin + sOffset, mTMargin + (mRowH * mThisRow), True, False, False, mFont, mRowH)

				' Stat columns are spaced 2.8% of the width apart, starting at 22.8%; ERA sits two
				' spacings after BF.
				Dim xPos = mLMargin + sOffset + (mPrintWidth * 0.2) + (mPrintWidth * 0.28 / 10)
				PrintTextR(e, "IP", xPos, mTMargin + (mRowH * mThisRow), True, False, False, mFont, mRowH)

				xPos += (mPrintWidth * 0.28 / 10)
				PrintTextR(e, "H", xPos, mTMargin + (mRowH * mThisRow), True, False, False, mFont, mRowH)

				xPos += (mPrintWidth * 0.28 / 10)
				PrintTextR(e, "R", xPos, mTMargin + (mRowH * mThisRow), True, False, False, mFont, mRowH)

				xPos += (mPrintWidth * 0.28 / 10)
				PrintTextR(e, "ER", xPos, mTMargin + (mRowH * mThisRow), True, False, False, mFont, mRowH)

				xPos += (mPrintWidth * 0.28 / 10)
				PrintTextR(e, "BB", xPos, mTMargin + (mRowH * mThisRow), True, False, False, mFont, mRowH)

				xPos += (mPrintWidth * 0.28 / 10)
				PrintTextR(e, "SO", xPos, mTMargin + (mRowH * mThisRow), True, False, False, mFont, mRowH)

				xPos += (mPrintWidth * 0.28 / 10)
				PrintTextR(e, "HR", xPos, mTMargin + (mRowH * mThisRow), True, False, False, mFont, mRowH)

				xPos += (mPrintWidth * 0.28 / 10)
				PrintTextR(e, "BF", xPos, mTMargin + (mRowH * mThisRow), True, False, False, mFont, mRowH)

				xPos += (mPrintWidth * 0.28 / 10 * 2)
				PrintTextR(e, "ERA", xPos, mTMargin + (mRowH * mThisRow), True, False, False, mFont, mRowH)


				' The pass where i equals Count goes past the last pitcher and prints the totals
				' from entry 0. Entries before that with an id of 0 are skipped.
				For i = 1 To .Team(j).PitchStats.Count
					Dim bOK As Boolean = True
					If i <> .Team(j).PitchStats.Count Then
						If .Team(j).PitchStats(i).id = 0 Then
							bOK = False
						End If
					End If

					If bOK Then

						mThisRow += 1
						Dim sBS As String = ""
						Dim bol As New c_PitchStats

						Dim ns As Int32 = 0
						Dim bTotals As Boolean = False
						If i = .Team(j).PitchStats.Count Then
							bol = .Team(j).PitchStats(0)
							ns = .Team(j).PitchStats(0).id
							sTemp = "Totals"
							bTotals = True
						Else
							bol = .Team(j).PitchStats(i)
							ns = .Team(j).PitchStats(i).id
							sTemp = " " & fGetName(glPitchersDB(.Team(j).PitchRosterID(ns)).UID)
							' Decision tags are added only after the game is over. W or L, or BW
							' and BL when a blown save was tracked, shows the record from the
							' schedule entry. A save replaces any earlier tag. BS is added for a
							' blown save by a pitcher who is neither W nor L, and H for a hold by
							' a pitcher with no decision or blown save. Each count shown is the
							' stored cumulative value plus 1.
							If .Over = True Then
								If ns = .Team(j).wp Then
									If bol.Track_BS = 1 Then
										sBS = " (BW, "
									Else
										sBS = " (W, "
									End If
									sBS = sBS & Format(glScheduleDB(.id).WPWin, "") & "-" & Format(glScheduleDB(.id).WPLoss, "") & ")"
								End If
								If ns = .Team(j).LP Then
									If bol.Track_BS = 1 Then
										sBS = " (BL, "
									Else
										sBS = " (L, "
									End If
									sBS = sBS & Format(glScheduleDB(.id).LPWin, "") & "-" & Format(glScheduleDB(.id).LPLoss, "") & ")"
								End If
								If ns = .Team(j).sP Then
									sBS = " (S, " & Format(glScheduleDB(.id).SPS, "") & ")"
								End If

								If bol.Track_BS = 1 And ns <> .Team(j).LP And ns <> .Team(j).wp Then
									sBS = sBS & " (BS, " & Format(bol.Track_BS_Cum + 1, "") & ")"
								End If
								If bol.Track_Hold = 1 And bol.Track_BS = 0 And ns <> .Team(j).LP And ns <> .Team(j).wp And ns <> .Team(j).sP Then
									sBS = sBS & " (H, " & Format(bol.Track_Hold_Cum + 1, "") & ")"
								End If
							End If
						End If
						sTemp = sTemp & sBS

						PrintText(e, sTemp, mLMargin + sOffset, mTMargin + (mRowH * mThisRow), bTotals, False, False, mFont, mRowH)

						xPos = mLMargin + sOffset + (mPrintWidth * 0.2) + (mPrintWidth * 0.28 / 10)
						' IP(0) counts outs, and the output shows whole innings with the remaining
						' outs as a tenth. For example, 20 outs prints as "6.2".
						Dim nIP As Single = Int(bol.IP(0) / 3) + ((bol.IP(0) Mod 3) / 10)
						PrintTextR(e, Format(nIP, "#0.0"), xPos, mTMargin + (mRowH * mThisRow), bTotals, False, False, mFont, mRowH)

						xPos += (mPrintWidth * 0.28 / 10)
						PrintTextR(e, Format(bol.Hits(0, 0), ""), xPos, mTMargin + (mRowH * mThisRow), bTotals, False, False, mFont, mRowH)

						xPos += (mPrintWidth * 0.28 / 10)
						PrintTextR(e, Format(bol.r(0), ""), xPos, mTMargin + (mRowH * mThisRow), bTotals, False, False, mFont, mRowH)

						xPos += (mPrintWidth * 0.28 / 10)
						PrintTextR(e, Format(bol.eR(0), ""), xPos, mTMargin + (mRowH * mThisRow), bTotals, False, False, mFont, mRowH)

						xPos += (mPrintWidth * 0.28 / 10)
						PrintTextR(e, Format(bol.BB(0), ""), xPos, mTMargin + (mRowH * mThisRow), bTotals, False, False, mFont, mRowH)

						xPos += (mPrintWidth * 0.28 / 10)
						PrintTextR(e, Format(bol.k(0), ""), xPos, mTMargin + (mRowH * mThisRow), bTotals, False, False, mFont, mRowH)

						xPos += (mPrintWidth * 0.28 / 10)
						PrintTextR(e, Format(bol.Hits(4, 0), ""), xPos, mTMargin + (mRowH * mThisRow), bTotals, False, False, mFont, mRowH)

						xPos += (mPrintWidth * 0.28 / 10)
						PrintTextR(e, Format(bol.BF(0), ""), xPos, mTMargin + (mRowH * mThisRow), bTotals, False, False, mFont, mRowH)

						xPos += (mPrintWidth * 0.28 / 10 * 2)
						If sTemp <> "Totals" Then
							Dim dERA As Single = 0
							If bol.IP(0) > 0 Then
								' ERA equals earned runs × 27 divided by outs, for example 3 ER in
								' 20 outs gives 4.05. A stored ERA greater than 0 replaces this
								' value, and the totals row shows no ERA at all.
								dERA = (bol.eR(0) * 27) / bol.IP(0)
							End If
							If bol.ERA > 0 Then dERA = bol.ERA
							PrintTextR(e, Format(dERA, "#0.00"), xPos, mTMargin + (mRowH * mThisRow), bTotals, False, False, mFont, mRowH)
						End If
					End If
				Next
			End With
			If mThisRow > maxrow Then maxrow = mThisRow
		Next

		mThisRow = maxrow
	End Sub
	''' <summary>
	''' Print job that produces the box score pages and then, if requested, the play-by-play pages,
	''' using the module's routines and shared state.
	''' </summary>
	Public Class c_PrintBoxscore
		Inherits System.Drawing.Printing.PrintDocument

		Private Sub PrintBoxscore_BeginPrint(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintEventArgs) Handles MyBase.BeginPrint
			'' This event is raised prior to any printing, as soon as you call the Print method. This event is commonly used to initialize values, such as the PrintPage event. 

			PrinterSettings.PrinterName = glUserOptions.DefaultPrinter

			' Resets all shared counters at the start of each job, because they persist in the
			' module between jobs. Play-by-play begins at entry 1, and mT = 1 means the first
			' entry with BatTeam 0 starts a new half inning.
			mPBPCount = 1
			mPBP = False
			mT = 1
			mScore(0) = 0
			mScore(1) = 0
			mPitcher(0) = 0
			mPitcher(1) = 0
			mHits = 0
			mErrors = 0
			mRuns = 0
			mPage = 1
		End Sub

		''' <summary>
		''' Sets up the margins and grid for every page. It then prints either the box score, with
		''' pitching moved to page 2 if it won't fit, or the next play-by-play page.
		''' </summary>
		Private Sub PrintBoxscore_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles MyBase.PrintPage
			'' The PrintPage event is raised for each page to be printed.

			Dim nPageH As Int32
			Dim nRMargin As Int32
			Dim nBMargin As Int32

			With DefaultPageSettings.PaperSize
				mPrintWidth = .Width
				nPageH = .Height
			End With

			Dim x As Single
			Dim y As Single

			x = DefaultPageSettings.HardMarginX
			y = DefaultPageSettings.HardMarginY

			With DefaultPageSettings.Margins
				' Each side margin is 40 minus the printer's hard margin, or the hard margin
				' itself when it exceeds 40. For example, a hard margin of 12 gives Left 28. With
				' paper 850 wide, the print width is then 850 − (28 + 28 + 24) = 770.
				.Left = If(40 - x < 0, x, 40 - x)                'CM Page
				If .Left < 0 Then .Left = x
				.Right = .Left
				.Top = If(40 - y < 0, y, 40 - y)                 'CM Page
				If .Top < 0 Then .Top = y
				.Bottom = .Top

				mLMargin = .Left
				nRMargin = .Right
				mTMargin = .Top
				nBMargin = .Bottom

				mPrintWidth = mPrintWidth - (.Left + .Right + (x * 2))

				nPageH = nPageH - (.Top + .Bottom + (y * 2))


			End With

			' The page is divided into 70 rows, and content breaks after row 65 to leave room for
			' lines that wrap.
			mRowH = nPageH / 70

			mThisRow = 0

			' This local holds whether printing is finished, so HasMorePages is set to its
			' negation at the end.
			Dim bMorePages As Boolean = False

			If mPBP Then

				mThisRow = 0
				bMorePages = PrintPBP(e)

			Else

				PrintBoxHeader(e)


				If mPage = 1 Then
					PrintBoxBatters(e)
					PrintBoxBatting(e)
					PrintBoxFielding(e)
					PrintBoxBaserunning(e)

					' The pitcher section needs the longer team's pitcher count plus 7 rows for
					' headings, totals and the notes line. If that doesn't fit below the rows
					' already used, the page ends and mPage = 2 prints the header and pitching on
					' the next page.
					Dim nPitchRows As Int32 = glGA(glData.RTSGame).Team(0).PitchStats.Count - 1
					If glGA(glData.RTSGame).Team(1).PitchStats.Count - 1 > nPitchRows Then nPitchRows = glGA(glData.RTSGame).Team(1).PitchStats.Count - 1
					nPitchRows += 7
					If nPitchRows + mThisRow > 65 Then
						mPage = 2
						bMorePages = False
					Else
						PrintBoxPitchers(e)
						PrintBoxPitching(e)
						' The play-by-play request is read and then cleared once the box score is
						' complete, so later pages go to PrintPBP.
						mPBP = glData.PrintPBP
						glData.PrintPBP = False
						bMorePages = Not mPBP
					End If
				Else
					PrintBoxPitchers(e)
					PrintBoxPitching(e)
					mPBP = glData.PrintPBP
					glData.PrintPBP = False
					bMorePages = Not mPBP
				End If
			End If

			e.HasMorePages = Not bMorePages

		End Sub
	End Class
End Module
