' Builds one static HTML page for the player selected by glData.PID, as a batting page (sWhich =
' 1) or a pitching page (any other value), in the user's HTML\<year>\players folder. WebPlayer
' works out the file names, copies the picture and team logo into the assets folder, and opens the
' file. It then writes the page in nested boxes: masthead, bio, highlights, stat tables and
' splits. All helpers write through the module-level mWebSR, so they must only run while WebPlayer
' has it open. Once the page is closed, the game log page is generated.
Imports System.IO
Module Web_Player
	''' <summary>
	''' Opened by HTML_Defs.OpenWebFile inside WebPlayer, then closed and cleared in its Finally
	''' block.
	''' </summary>
	Dim mWebFS As FileStream
	''' <summary>
	''' Shared writer for every section helper in this module; it only exists between opening and
	''' closing inside WebPlayer.
	''' </summary>
	Dim mWebSR As StreamWriter
	''' <summary>
	''' Replaced at the start of each WebPlayer call; Web_Bio and the title line read it, so they
	''' reflect the player of the current call.
	''' </summary>
	Dim mBio As New c_Bio
	Public Sub WebPlayer(ByVal sWhich As Integer)

		Dim a As Integer
		Dim sLogoPath As String

		Dim sTemp As String
		Dim tPic As String
		Dim PWhich As Integer
		Dim tTLS As Integer
		Dim sFile As String
		Dim sFile1 As String
		Dim sWP As String
		Dim sWL As String

		HTML_Defs.CheckHTML()
		' Load the bio before any output, because both the title nickname and Web_Bio depend on
		' it.
		mBio = Display_Player_Screen.GetBio(glData.PID)

		sFile = glUserPath & "HTML" & "\" & Trim(glYear) & "\" & "players" & "\"
		sFile1 = glUserPath & "HTML" & "\" & Trim(glYear) & "\" & "players" & "\" & "assets" & "\"

		' Save the encoded assets into the assets folder before the page refers to any asset
		' there.
		Enc_HTML.SaveEncAssets(sFile1)

		' File base is year_sName_cName, lower-cased, spaces turned into underscores and dots
		' removed. For example, 1927, "Smith", "John A." becomes "1927_smith_john_a".
		sWP = Format(glUIDDB(glData.PID).Year, "") & "_"
		sWP = sWP & Trim(glUIDDB(glData.PID).sName) & "_" & Trim(glUIDDB(glData.PID).cName)
		sWP = LCase(sWP)
		sWP = Replace(sWP, " ", "_",,, CompareMethod.Binary)
		sWP = Replace(sWP, ".", "",,, CompareMethod.Binary)
		' The game log file shares the same base and differs only by suffix; this page links to
		' it.
		sWL = sWP

		If sWhich = 1 Then
			sWP = sWP & "_b.html"
			sWL = sWL & "_bl.html"
			' Scan the team slots from 5 down to 0 and stop at the first slot with a team above 0,
			' so the highest-numbered team wins. If no slot qualifies, tTLS and PWhich both stay
			' 0.
			For a = 5 To 0 Step -1
				If glUIDDB(glData.PID).TeamBT(a) > 0 Then
					tTLS = glUIDDB(glData.PID).TeamBT(a)
					PWhich = a
					Exit For
				End If
			Next a
		Else
			sWP = sWP & "_p.html"
			sWL = sWL & "_pl.html"
			For a = 5 To 0 Step -1
				If glUIDDB(glData.PID).TeamPT(a) > 0 Then
					tTLS = glUIDDB(glData.PID).TeamPT(a)
					PWhich = a
					Exit For
				End If
			Next a
		End If


		Dim sPID As String = ""
		' The team is passed negated. sPID starts empty and is later used as a filename prefix
		' when the picture comes from the user's players folder.
		tPic = Web_Assets.fFindWebPPic(glData.PID, -tTLS, sPID)
		' Asset names are normalised to lower case, with spaces and underscores turned into
		' hyphens. For example, "Player_Trans.png" becomes "player-trans.png".
		sTemp = LCase(tPic)
		sTemp = Replace(sTemp, " ", "-",,, CompareMethod.Binary)
		sTemp = Replace(sTemp, "_", "-",,, CompareMethod.Binary)

		If sTemp <> "" Then
			' The test uses the original name tPic. The two default pictures are copied from the
			' program's Pictures folder; any other picture comes from the user's Pictures\players
			' folder.
			If tPic = "player.png" Or tPic = "player_trans.png" Then
				' Copy only when the asset is missing, so an existing file in assets is never
				' overwritten.
				If Dir(sFile1 & sTemp) = "" Then
					FileCopy(glPath & "Pictures\" & tPic, sFile1 & sTemp)
				End If
			Else
				If Dir(sFile1 & sTemp) = "" Then
					FileCopy(glUserPath & "Pictures\players\" & sPID & tPic, sFile1 & sTemp)
				End If
			End If
		End If

		sFile = sFile & sWP
		HTML_Defs.OpenWebFile(mWebFS, sFile)
		mWebSR = New StreamWriter(mWebFS)
		' The Finally block closes the writer and stream even if a section throws. The exception
		' still propagates, and in that case the game log page is not generated.
		Try

		' Every Column_Header_Box below is matched by a Div_Footer_Box. The outer "wrapper" opened
		' next stays open until the second-to-last footer before the page is closed.
		Web_Boxscore.LoadBoxTxt(mWebSR)

		Web_Boxscore.Column_Header_Box("wrapper", "", mWebSR)

		Web_Boxscore.Column_Header_Box("masthead", "", mWebSR)

		Web_Boxscore.Column_Header_Box("leftlogo-box", "", mWebSR)
		' Refers to the normalised picture name copied above.
		mWebSR.WriteLine("<img src=""assets/" & sTemp & """" & "height= ""60"" width=""45"" />")
		Web_Boxscore.Div_Footer_Box(mWebSR)

		Web_Boxscore.Column_Header_Box("maintitle-box", "", mWebSR)
		' The title is first name, an optional quoted nickname, then last name. For example,
		' "John", "Ace", "Smith" gives John "Ace" Smith. The nickname is skipped when it is empty,
		' blank or "0".
		sWP = Trim(glUIDDB(glData.PID).cName)
		If mBio.p_Nickname <> "" And Trim(mBio.p_Nickname) <> "" And Trim(mBio.p_Nickname) <> "0" Then
			sWP = sWP & " " & ChrW(&H22) & Trim(mBio.p_Nickname) & ChrW(&H22)
		End If
		sWP = sWP & " " & Trim(glUIDDB(glData.PID).sName)
		mWebSR.WriteLine("<p " & Web_Assets.fClassName("header_stats") & ">" & sWP & "</p>")
		Web_Boxscore.Div_Footer_Box(mWebSR)

		Web_Boxscore.Column_Header_Box("rightlogo-box", "", mWebSR)
		' A logo is only shown when a team was found by the slot scan. sTemp is reused here
		' because the picture tag has already been written.
		If tTLS > 0 Then
			sLogoPath = Library_Graphics.fGetTeamLogo(tTLS, "")
			If sLogoPath <> "" Then
				sTemp = LCase(sLogoPath)
				sTemp = Replace(sTemp, " ", "-",,, CompareMethod.Binary)
				sTemp = Replace(sTemp, "_", "-",,, CompareMethod.Binary)
				If Dir(sFile1 & sTemp) = "" Then
					FileCopy(glUserPath & "Pictures\logos\" & sLogoPath, sFile1 & sTemp)
				End If
				mWebSR.WriteLine("<img  src=""assets/" & sTemp & """" & "style=""  height: 60px; width: 60px;""  />")
			End If
		End If
		Web_Boxscore.Div_Footer_Box(mWebSR)

		' Closes the masthead box.
		Web_Boxscore.Div_Footer_Box(mWebSR)

		Web_Boxscore.Column_Header_Box("masthead1", "", mWebSR)
		Web_Boxscore.Column_Header_Box("lefttitle_team", "", mWebSR)
		Web_Boxscore.Div_Footer_Box(mWebSR)

		Web_Boxscore.Column_Header_Box("middletitle_team", "", mWebSR)
		mWebSR.WriteLine("<p " & Web_Assets.fClassName("header_player") & ">" & Trim(glYear) & "</p>")
		Web_Boxscore.Div_Footer_Box(mWebSR)

		Web_Boxscore.Column_Header_Box("righttitle_team", "", mWebSR)
		' Points to the game log page that WebPlayerLog writes after this page is closed.
		mWebSR.WriteLine("<a href=""" & sWL & """>Game Log</a>")
		Web_Boxscore.Div_Footer_Box(mWebSR)
		Web_Boxscore.Div_Footer_Box(mWebSR)

		Web_Boxscore.Column_Header_Box("line", "", mWebSR)
		mWebSR.WriteLine("<img src=" & """" & " assets/weekly-line2.jpg" & """" & ">")
		Web_Boxscore.Div_Footer_Box(mWebSR)
		mWebSR.WriteLine("&nbsp;")

		mWebSR.WriteLine("&nbsp;")

		Web_Boxscore.Column_Header_Box("colwrapper", "", mWebSR)

		Web_Boxscore.Column_Header_Box("colwrapper35", "", mWebSR)
		' PWhich is the same team slot that chose the header logo, so the bio and the logo come
		' from the same team.
		Web_Bio(PWhich)
		Web_Boxscore.Div_Footer_Box(mWebSR)

		Web_Boxscore.Column_Header_Box("colwrapper65", "", mWebSR)
		' Highlights are listed for both page types.
		Web_Highlights_P()
		Web_Boxscore.Div_Footer_Box(mWebSR)
		Web_Boxscore.Div_Footer_Box(mWebSR)

		Web_Boxscore.Column_Header_Box("colwrapper", "", mWebSR)
		If sWhich = 1 Then
			Web_StatsB()
		Else
			Web_StatsP()
		End If
		Web_Boxscore.Div_Footer_Box(mWebSR)

		Web_Boxscore.Column_Header_Box("colwrapper", "", mWebSR)
		If sWhich = 1 Then
			Web_Player_Splits.Web_SplitsB(mWebSR)
		Else
			Web_Player_Splits.Web_SplitsP(mWebSR)
		End If
		Web_Boxscore.Div_Footer_Box(mWebSR)
		' This second footer closes the outer "wrapper" opened at the top of the page.
		Web_Boxscore.Div_Footer_Box(mWebSR)

		' Writes the page's closing markup before the stream is closed.
		Web_Boxscore_PBP.Web_Close_PBP(mWebSR)

		Finally
		' Close the writer first so its buffered text is flushed into the stream, then close the
		' stream itself.
		mWebSR.Close()
		mWebFS.Close()
		mWebSR = Nothing
		mWebFS = Nothing
		End Try

		' Runs only after this page has been closed successfully, with the same batting/pitching
		' choice.
		Web_PlayerLog.WebPlayerLog(sWhich)

	End Sub


	''' <summary>
	''' Scans every highlight record and writes one dated line for each record whose type matches
	''' the current player. Types 7 and 26 write no line of their own: the Stat of the last matching
	''' record is kept, then written as a summary after the loop. Types 8, 11 to 21 and any unlisted
	''' type write nothing.
	''' </summary>
	Public Sub Web_Highlights_P()
		Dim a As Integer
		Dim sDesc As String = ""
		Dim sDate As String
		Dim tInt4 As Integer
		Dim tInt As Integer
		Dim tInt2 As Integer
		Dim bDone As Boolean
		For a = 0 To glHighlightsDB.Count - 1
			' Reset for each record so that only a matching record prints. sDesc carries over
			' between records but is only used when bDone is set.
			bDone = False
			With glHighlightsDB(a)
				Select Case .type
					' For team-wide events the player is searched in Pitchers slots 1 to 5 instead
					' of UID.
					Case 31
						For tInt = 1 To 5
							If glData.PID = .Pitchers(tInt) Then
								bDone = True
								Exit For
							End If
						Next tInt
						If bDone = True Then
							sDesc = "Involved in a Triple Play"
						End If
					Case 1
						If glData.PID = .UID Then
							bDone = True
							sDesc = "Had " & Format(.Stat, "") & " Hits in the game"
						End If
					Case 2
						If glData.PID = .UID Then
							bDone = True
							sDesc = "Had " & Format(.Stat, "") & " Doubles in the game"
						End If
					Case 3
						If glData.PID = .UID Then
							bDone = True
							sDesc = "Had " & Format(.Stat, "") & " Triples in the game"
						End If
					Case 4
						If glData.PID = .UID Then
							bDone = True
							sDesc = "Had " & Format(.Stat, "") & " Home Runs in the game"
						End If
					Case 5
						If glData.PID = .UID Then
							bDone = True
							sDesc = "Had " & Format(.Stat, "") & " RBIs in the game"
						End If
					Case 6
						If glData.PID = .UID Then
							bDone = True
							sDesc = "Hit for the Cycle"
						End If
					Case 7
						If glData.PID = .UID Then
							tInt2 = .Stat
						End If
					Case 24
						If glData.PID = .UID Then
							bDone = True
							sDesc = "Had a Complete Game Shutout"
						End If
					Case 22
						' The loop does not exit early. Sole credit needs the player in slot 1
						' with slot 2 empty (0); any other match prints "Involved".
						For tInt = 1 To 5
							If glData.PID = .Pitchers(tInt) Then
								bDone = True
								If tInt = 1 And .Pitchers(2) = 0 Then
									sDesc = "Had a NO HITTER"
								Else
									sDesc = "Involved in a NO HITTER"
								End If
							End If
						Next tInt
					Case 23
						For tInt = 1 To 5
							If glData.PID = .Pitchers(tInt) Then
								bDone = True
								If tInt = 1 And .Pitchers(2) = 0 Then
									sDesc = "Had a One Hitter"
								Else
									sDesc = "Involved in a One Hitter"
								End If
							End If
						Next tInt
					Case 25
						If glData.PID = .UID Then
							bDone = True
							sDesc = "Had " & Format(.Stat, "") & " Strikeouts in the game"
						End If
					Case 26
						If glData.PID = .UID Then
							tInt4 = .Stat
						End If
					Case 9
						If glData.PID = .UID Then
							bDone = True
							sDesc = "Hit a Grand-Slam Home Run"
						End If
					Case 10
						If glData.PID = .UID Then
							bDone = True
							sDesc = "Hit a Walk-Off Grand-Slam Home Run"
						End If
					Case 8
					Case 11
					Case 12
					Case 13
					Case 14
					Case 15
					Case 16
					Case 17
					Case 18
					Case 19
					Case 20
					Case 21
				End Select
				If bDone = True Then
					tInt = 0
					' tInt is 1 when the record's team is Team(1) of the scheduled game, otherwise
					' 0. The player's team is always named first: with "@" when it is Team(0),
					' with "v" when it is Team(1). For example, .Team = A, Team(0) = A, Team(1) =
					' B gives "<month> 5, A @ B :- Had 3 Hits in the game."
					If glScheduleDB(.Game).Team(1) = .Team Then
						tInt = 1
					End If
					sDate = Library_Baseball.fGetMonth(glScheduleDB(.Game).Month) & " " & Format(glScheduleDB(.Game).Day, "")
					If tInt = 0 Then
						sDate = sDate & ", " & Library_Baseball.fGetNameT(glScheduleDB(.Game).Team(tInt), False)
						sDate = sDate & " @ " & Library_Baseball.fGetNameT(glScheduleDB(.Game).Team(1 - tInt), False)
					Else
						sDate = sDate & ", " & Library_Baseball.fGetNameT(glScheduleDB(.Game).Team(tInt), False)
						sDate = sDate & " v " & Library_Baseball.fGetNameT(glScheduleDB(.Game).Team(1 - tInt), False)
					End If
					sDate = sDate & " :- " & sDesc & "."
					mWebSR.WriteLine("<p " & Web_Assets.fClassName("jl") & ">" & sDate & "</p>")
				End If
			End With
		Next a
		' The singular form cuts the last two characters ("s."), then adds ".". For example, 1
		' gives "Has had 1 Multiple Home Run Game."
		If tInt2 > 0 Then
			sDesc = "Has had " & Format(tInt2, "") & " Multiple Home Run Games."
			If tInt2 = 1 Then
				sDesc = Left(sDesc, Len(sDesc) - 2) & "."
			End If
			mWebSR.WriteLine("<p " & Web_Assets.fClassName("jl") & ">" & sDesc & "</p>")
		End If
		If tInt4 > 0 Then
			' For a count of 1, "Games" becomes "Game".
			sDesc = "Has had " & Format(tInt4, "") & " Games with 10 or more Strikeouts."
			If tInt4 = 1 Then
				sDesc = Replace(sDesc, "Games", "Game",,, CompareMethod.Binary)
			End If
			mWebSR.WriteLine("<p " & Web_Assets.fClassName("jl") & ">" & sDesc & "</p>")
		End If

	End Sub

	''' <summary>
	''' sWT is a team slot index used to pick the batter record through ReverseID_BID. Positions
	''' come from that record; everything else comes from mBio.
	''' </summary>
	Public Sub Web_Bio(ByVal sWT As Integer)
		Dim tStr As String
		Dim a As Integer

		Dim wID As Integer
		wID = glUIDDB(glData.PID).ReverseID_BID(sWT)

		tStr = ""
		' Lists each of positions 1 to 9 with a Def value above 0, separated by commas. With none,
		' the line reads "Position(s): " with nothing after it.
		For a = 1 To 9
			If glBattersDB(wID).Fielding(a).Def > 0 Then
				If tStr = "" Then
					tStr = Library_Baseball.fGetFieldPos(a)
				Else
					tStr = tStr & ", " & Library_Baseball.fGetFieldPos(a)
				End If
			End If
		Next a
		tStr = "Position(s): " & tStr

		mWebSR.WriteLine("<p " & Web_Assets.fClassName("jl") & ">" & tStr & "</p>")

		tStr = "Bats: " & Trim(mBio.p_Bats)
		tStr = tStr & ", Throws: " & Trim(mBio.p_Throws)
		mWebSR.WriteLine("<p " & Web_Assets.fClassName("jl") & ">" & tStr & "</p>")

		If mBio.p_Height > 0 Then
			' Height is in inches and is split into feet and remaining inches. For example, 74
			' gives Int(74/12) = 6 and 74 - 72 = 2, so the line shows 6'2".
			tStr = "Height: " & Format(Int(mBio.p_Height / 12), "") & "'" & Format(mBio.p_Height - Int(mBio.p_Height / 12) * 12, "") & ChrW(&H22)
		Else
			tStr = "Height: "
		End If
		If mBio.p_Weight > 0 Then
			tStr = tStr & ", Weight: " & Format(mBio.p_Weight, "")
		Else
			tStr = tStr & ", Weight: "
		End If
		mWebSR.WriteLine("<p " & Web_Assets.fClassName("jl") & ">" & tStr & "</p>")

		tStr = ""
		' The date is shown as month-day-year only when the day is above 0; otherwise only the
		' label is written.
		If mBio.b_Day > 0 Then
			tStr = Format(mBio.b_Month, "") & "-" & Format(mBio.b_Day, "") & "-" & Format(mBio.b_Year, "")
		End If
		tStr = "Born: " & tStr
		' For "USA" the place is city and state; for any other country only the country name is
		' shown.
		If Trim(mBio.b_Country) = "USA" Then
			tStr = tStr & ", " & Trim(mBio.b_City) & ", " & Trim(mBio.b_State)
		Else
			tStr = tStr & ", " & Trim(mBio.b_Country)
		End If
		mWebSR.WriteLine("<p " & Web_Assets.fClassName("jl") & ">" & tStr & "</p>")

		tStr = ""
		' Debut follows the same rule as birth: the date appears only when the day is above 0.
		If mBio.d_Day > 0 Then
			tStr = Format(mBio.d_Month, "") & "-" & Format(mBio.d_Day, "") & "-" & Format(mBio.d_Year, "")
		End If
		tStr = "Debut: " & tStr
		mWebSR.WriteLine("<p " & Web_Assets.fClassName("jl") & ">" & tStr & "</p>")

	End Sub


	''' <summary>
	''' Writes the batting table and then one fielding table per position played. Each table has one
	''' row per team, a Total row when there is more than one team, and an italic "Real" row. Column
	''' values are chosen through fixed-width index strings read alongside the header list.
	''' </summary>
	Public Sub Web_StatsB()
		Dim a As Integer
		Dim tStr As String
		Dim tStr1 As String
		Dim tStr2 As String
		Dim tStr3 As String
		Dim tInt As Integer
		Dim tInt2 As Integer
		Dim tPos As Integer
		Dim tStrs() As String
		Dim VData As Single
		Dim b As Integer
		Dim bDo As Boolean
		Dim tWhich(6) As Integer
		mWebSR.WriteLine("&nbsp;")

		mWebSR.WriteLine("<p " & Web_Assets.fClassName("header_player") & ">BATTING</p>")
		mWebSR.WriteLine("<table " & Web_Assets.fClassName("hot_new") & " width=" & ChrW(&H22) & "98%" & ChrW(&H22) & " border=" & ChrW(&H22) & "0" & ChrW(&H22) & " cellspacing=" & ChrW(&H22) & "0" & ChrW(&H22) & ">")
		mWebSR.WriteLine("<thead>")
		mWebSR.WriteLine("</thead>")
		mWebSR.WriteLine("<tbody>")

		' Collects the season stat index for each team slot with a team, in slot order 0 to 5.
		' tWhich uses indices 1 to b, so at most 6 rows.
		For a = 0 To 5
			If glUIDDB(glData.PID).TeamBT(a) > 0 Then
				b = b + 1
				tWhich(b) = glUIDDB(glData.PID).TeamBS(a)
			End If
		Next a

		' 21 headers pair by position with 21 three-digit codes in tStr2 (team and total rows) and
		' 21 two-digit codes in tStr1 (Real row).
		tStrs = Split("G*PA*AB*R*H*2B*3B*HR*RBI*SB*CS*BB*IBB*SO*SH*SF*HBP*BA*OBP*SLG*OPS", "*")
		tStr2 = "003025004005006007008009010011012013021014019020022015016017024"
		tStr1 = "011802030405060708091011131215161419202125"
		mWebSR.WriteLine("<tr class=" & ChrW(&H22) & "boxhead" & ChrW(&H22) & ">")
		mWebSR.WriteLine("<td " & Web_Assets.fClassName("highl5") & "></td>")
		For tInt = 0 To UBound(tStrs)
			mWebSR.WriteLine("<td " & Web_Assets.fClassName("highr5") & "><strong>" & tStrs(tInt) & "</strong></td>")
		Next tInt
		mWebSR.WriteLine("</tr>")

		For a = 1 To b 'lines
			mWebSR.WriteLine("<tr>")
			' Data(2,0,0) is passed as the team argument that produces the row label.
			tStr = Library_AllProjects.fGetSNameT(glPTStatsB(tWhich(a)).Data(2, 0, 0), False)
			mWebSR.WriteLine("<td " & Web_Assets.fClassName("highl5") & ">" & tStr & "</td>")

			For tInt = 1 To UBound(tStrs) + 1
				' Column tInt reads the three characters starting at 1 + (tInt - 1) * 3. For
				' example, tInt = 2 reads "025", giving 25 for PA.
				tInt2 = Val(Mid(tStr2, 1 + (tInt - 1) * 3, 3))
				VData = glPTStatsB(tWhich(a)).Data(tInt2, 0, 0)
				Select Case tInt2
					' Codes 15, 16, 17 and 24 are BA, OBP, SLG and OPS, shown as rates; all other
					' columns are whole numbers.
					Case 15, 16, 17, 24
						tStr3 = ".000"
					Case 29
						tStr3 = "#0%"
					Case Else
						tStr3 = "##0"
				End Select
				mWebSR.WriteLine("<td " & Web_Assets.fClassName("highr5") & ">" & Format(VData, tStr3) & "</td>")
			Next tInt
			mWebSR.WriteLine("</tr>")
		Next a

		' The Total row appears only with more than one team and uses the player's overall record
		' through BatID, not a sum of the rows.
		If b > 1 Then
			mWebSR.WriteLine("<tr>")
			tStr = "Total"
			mWebSR.WriteLine("<td " & Web_Assets.fClassName("highl5") & "><strong>" & tStr & "</strong></td>")

			For tInt = 1 To UBound(tStrs) + 1
				tInt2 = Val(Mid(tStr2, 1 + (tInt - 1) * 3, 3))
				VData = glPStatsB(glUIDDB(glData.PID).BatID).Data(tInt2, 0, 0)
				Select Case tInt2
					Case 15, 16, 17, 24
						tStr3 = ".000"
					Case 29
						tStr3 = "#0%"
					Case Else
						tStr3 = "##0"
				End Select
				mWebSR.WriteLine("<td " & Web_Assets.fClassName("highr5") & "><strong>" & Format(VData, tStr3) & "</strong></td>")
			Next tInt
			mWebSR.WriteLine("</tr>")
		End If

		mWebSR.WriteLine("<tr>")
		tStr = "Real"
		mWebSR.WriteLine("<td " & Web_Assets.fClassName("highl5") & "><I>" & tStr & "</I></td>")
		For tInt = 1 To UBound(tStrs) + 1
			' The Real row uses two-digit codes. For example, tInt = 2 reads Mid(tStr1, 3, 2) =
			' "18".
			tInt2 = Val(Mid(tStr1, 1 + (tInt - 1) * 2, 2))
			' Real figures always come from the batter record at slot 0.
			VData = glBattersDB(glUIDDB(glData.PID).ReverseID_BID(0)).Stats.Real_S(tInt2)
			Select Case tInt2
				Case 19, 20, 21, 25
					tStr3 = ".000"
				Case 24
					tStr3 = "#0%"
				Case Else
					tStr3 = "##0"
			End Select
			mWebSR.WriteLine("<td " & Web_Assets.fClassName("highr5") & "><I>" & Format(VData, tStr3) & "</I></td>")
		Next tInt
		mWebSR.WriteLine("</tr>")
		mWebSR.WriteLine("</tbody>")
		mWebSR.WriteLine("</table>")

		mWebSR.WriteLine("&nbsp;")

		mWebSR.WriteLine("<p " & Web_Assets.fClassName("header_player") & ">FIELDING</p>")
		' b is reset for each position, and a table is only written when at least one team has
		' fielding data there.
		For tPos = 1 To 9
			b = 0
			For a = 0 To 5
				If glUIDDB(glData.PID).TeamFT(a, tPos) > 0 Then
					b = b + 1
					tWhich(b) = glUIDDB(glData.PID).TeamFS(a, tPos)
				End If
			Next a
			If b > 0 Then
				' Position 2 has 12 columns and the others 9. The code strings hold 13 entries
				' each, and the loops read only as many as there are headers.
				If tPos = 2 Then
					tStrs = Split("G*PO*A*E*DP*PCT*GS*INN*RF9*PB*SB*CS", "*")
				Else
					tStrs = Split("G*PO*A*E*DP*PCT*GS*INN*RF9", "*")
				End If
				tStr2 = "004005006007008009010011013014016017018"
				tStr1 = "01030405060811021007131415"
				mWebSR.WriteLine("<table " & Web_Assets.fClassName("hot_new") & " width=" & ChrW(&H22) & "68%" & ChrW(&H22) & " border=" & ChrW(&H22) & "0" & ChrW(&H22) & " cellspacing=" & ChrW(&H22) & "0" & ChrW(&H22) & ">")
				mWebSR.WriteLine("<thead>")
				mWebSR.WriteLine("</thead>")
				mWebSR.WriteLine("<tbody>")

				mWebSR.WriteLine("<tr class=" & ChrW(&H22) & "boxhead" & ChrW(&H22) & ">")
				mWebSR.WriteLine("<td " & Web_Assets.fClassName("highl5") & "></td>")
				mWebSR.WriteLine("<td " & Web_Assets.fClassName("highc5") & "></td>")
				For tInt = 0 To UBound(tStrs)
					mWebSR.WriteLine("<td " & Web_Assets.fClassName("highr5") & "><strong>" & tStrs(tInt) & "</strong></td>")
				Next tInt
				mWebSR.WriteLine("</tr>")
				bDo = True
				For a = 1 To b 'lines
					mWebSR.WriteLine("<tr>")
					tStr = Library_AllProjects.fGetSNameT(glPTStatsF(tWhich(a)).Data(2, 0), False)
					mWebSR.WriteLine("<td " & Web_Assets.fClassName("highl5") & ">" & tStr & "</td>")
					tStr = Library_Baseball.fGetFieldPosShort(tPos, True)
					mWebSR.WriteLine("<td " & Web_Assets.fClassName("highc5") & ">" & tStr & "</td>")

					For tInt = 1 To UBound(tStrs) + 1
						tInt2 = Val(Mid(tStr2, 1 + (tInt - 1) * 3, 3))
						VData = glPTStatsF(tWhich(a)).Data(tInt2, 0)
						' Code 13 (RF9) is divided by 3 and shown with two decimals. For example,
						' 5.4 becomes 1.80.
						If tInt2 = 13 Then
							VData = VData / 3
						End If
						Select Case tInt2
							Case 9
								tStr3 = ".000"
							Case 13
								tStr3 = "#0.00"
							Case Else
								tStr3 = "##0"
						End Select
						mWebSR.WriteLine("<td " & Web_Assets.fClassName("highr5") & ">" & Format(VData, tStr3) & "</td>")
					Next tInt
					mWebSR.WriteLine("</tr>")
				Next a

				If b > 1 Then
					mWebSR.WriteLine("<tr>")
					tStr = "Total"
					mWebSR.WriteLine("<td " & Web_Assets.fClassName("highl5") & "><strong>" & tStr & "</strong></td>")
					mWebSR.WriteLine("<td " & Web_Assets.fClassName("highc5") & "><strong>" & "</strong></td>")

					For tInt = 1 To UBound(tStrs) + 1
						tInt2 = Val(Mid(tStr2, 1 + (tInt - 1) * 3, 3))
						' The total for a position uses the player's overall fielding record
						' through FieldID(tPos).
						VData = glPStatsF(glUIDDB(glData.PID).FieldID(tPos)).Data(tInt2, 0)
						If tInt2 = 13 Then
							VData = VData / 3
						End If
						Select Case tInt2
							Case 9
								tStr3 = ".000"
							Case 13
								tStr3 = "#0.00"
							Case Else
								tStr3 = "##0"
						End Select
						mWebSR.WriteLine("<td " & Web_Assets.fClassName("highr5") & "><strong>" & Format(VData, tStr3) & "</strong></td>")
					Next tInt
					mWebSR.WriteLine("</tr>")
				End If

				mWebSR.WriteLine("<tr>")
				tStr = "Real"
				mWebSR.WriteLine("<td " & Web_Assets.fClassName("highl5") & "><I>" & tStr & "</I></td>")
				mWebSR.WriteLine("<td " & Web_Assets.fClassName("highc5") & "></td>")
				For tInt = 1 To UBound(tStrs) + 1
					tInt2 = Val(Mid(tStr1, 1 + (tInt - 1) * 2, 2))
					' Real fielding comes from the slot-0 batter record for this position.
					VData = glBattersDB(glUIDDB(glData.PID).ReverseID_BID(0)).Stats.RealF_S(tInt2, tPos)
					Select Case tInt2
						Case 8
							tStr3 = ".000"
						Case 10
							tStr3 = "#0.00"
						Case Else
							tStr3 = "##0"
					End Select
					mWebSR.WriteLine("<td " & Web_Assets.fClassName("highr5") & "><I>" & Format(VData, tStr3) & "</I></td>")
				Next tInt
				mWebSR.WriteLine("</tr>")
				mWebSR.WriteLine("</tbody>")
				mWebSR.WriteLine("</table>")

				mWebSR.WriteLine("&nbsp;")
			End If
		Next tPos

	End Sub

	''' <summary>
	''' Pitching version of Web_StatsB: one pitching table followed by per-position fielding tables,
	''' each with team rows, a Total row when there is more than one team, and a "Real" row.
	''' </summary>
	Public Sub Web_StatsP()
		Dim a As Integer
		Dim tStr As String
		Dim tStr1 As String
		Dim tStr2 As String
		Dim tStr3 As String
		Dim tInt As Integer
		Dim tInt2 As Integer
		Dim tPos As Integer
		Dim tStrs() As String
		Dim VData As Single
		Dim b As Integer
		Dim VPData As Single

		Dim tWhich(6) As Integer
		' Collects the season stat index of each team slot that has a pitching team, in slot
		' order.
		For a = 0 To 5
			If glUIDDB(glData.PID).TeamPT(a) > 0 Then
				b = b + 1
				tWhich(b) = glUIDDB(glData.PID).TeamPS(a)
			End If
		Next a

		' 18 headers pair by position with 18 three-digit codes in tStr2 and 18 two-digit codes in
		' tStr1. IP is code 11 in the first and code 8 in the second.
		tStrs = Split("W*L*S*ERA*G*GS*CG*IP*H*R*ER*HR*BB*IBB*SO*HBP*BF*WHIP", "*")
		tStr2 = "003004010022005006008011012013014015016017018019021023"
		tStr1 = "010207240304050809201011121413161825"
		mWebSR.WriteLine("&nbsp;")

		mWebSR.WriteLine("<p " & Web_Assets.fClassName("header_player") & ">PITCHING</p>")
		mWebSR.WriteLine("<table " & Web_Assets.fClassName("hot_new") & " width=" & ChrW(&H22) & "98%" & ChrW(&H22) & " border=" & ChrW(&H22) & "0" & ChrW(&H22) & " cellspacing=" & ChrW(&H22) & "0" & ChrW(&H22) & ">")
		mWebSR.WriteLine("<thead>")
		mWebSR.WriteLine("</thead>")
		mWebSR.WriteLine("<tbody>")

		mWebSR.WriteLine("<tr class=" & ChrW(&H22) & "boxhead" & ChrW(&H22) & ">")
		mWebSR.WriteLine("<td " & Web_Assets.fClassName("highl5") & "></td>")
		For tInt = 0 To UBound(tStrs)
			mWebSR.WriteLine("<td " & Web_Assets.fClassName("highr5") & "><strong>" & tStrs(tInt) & "</strong></td>")
		Next tInt
		mWebSR.WriteLine("</tr>")

		For a = 1 To b 'lines
			mWebSR.WriteLine("<tr>")
			tStr = Library_AllProjects.fGetSNameT(glPTStatsP(tWhich(a)).Data(2, 0, 0), False)
			mWebSR.WriteLine("<td " & Web_Assets.fClassName("highl5") & ">" & tStr & "</td>")

			For tInt = 1 To UBound(tStrs) + 1
				tInt2 = Val(Mid(tStr2, 1 + (tInt - 1) * 3, 3))
				VData = glPTStatsP(tWhich(a)).Data(tInt2, 0, 0)
				' The IP value is treated as thirds of an inning and shown as innings.thirds. For
				' example, 20 gives Int(20/3) = 6, remainder 2, so 6.2.
				If tInt2 = 11 Then
					VPData = Int(VData / 3)
					VData = (VPData) + (VData - (VPData * 3)) / 10
				End If

				Select Case tInt2
					Case 11
						tStr3 = "#0.0"
					' Codes 22 and 23 (ERA, WHIP) show two decimals.
					Case 22, 23, 26, 27, 28, 30
						tStr3 = "#0.00"
					Case Else
						tStr3 = "##0"
				End Select
				mWebSR.WriteLine("<td " & Web_Assets.fClassName("highr5") & ">" & Format(VData, tStr3) & "</td>")
			Next tInt
			mWebSR.WriteLine("</tr>")
		Next a

		If b > 1 Then
			mWebSR.WriteLine("<tr>")
			tStr = "Total"
			mWebSR.WriteLine("<td " & Web_Assets.fClassName("highl5") & "><strong>" & tStr & "</strong></td>")

			For tInt = 1 To UBound(tStrs) + 1
				tInt2 = Val(Mid(tStr2, 1 + (tInt - 1) * 3, 3))
				' The total row reads the player's overall pitching record through PitchID.
				VData = glPStatsP(glUIDDB(glData.PID).PitchID).Data(tInt2, 0, 0)
				If tInt2 = 11 Then
					VPData = Int(VData / 3)
					VData = (VPData) + (VData - (VPData * 3)) / 10
				End If

				Select Case tInt2
					Case 11
						tStr3 = "##0.0"
					Case 22, 23, 26, 27, 28, 30
						tStr3 = "#0.00"
					Case Else
						tStr3 = "##0"
				End Select
				mWebSR.WriteLine("<td " & Web_Assets.fClassName("highr5") & "><strong>" & Format(VData, tStr3) & "</strong></td>")
			Next tInt
			mWebSR.WriteLine("</tr>")
		End If

		mWebSR.WriteLine("<tr>")
		tStr = "Real"
		mWebSR.WriteLine("<td " & Web_Assets.fClassName("highl5") & "><I>" & tStr & "</I></td>")
		For tInt = 1 To UBound(tStrs) + 1
			tInt2 = Val(Mid(tStr1, 1 + (tInt - 1) * 2, 2))
			' Real pitching figures come from the slot-0 pitcher record, with the same IP
			' conversion applied to code 8.
			VData = glPitchersDB(glUIDDB(glData.PID).ReverseID_PID(0)).Stats.Real_S(tInt2)
			If tInt2 = 8 Then
				VPData = Int(VData / 3)
				VData = (VPData) + (VData - (VPData * 3)) / 10
			End If

			Select Case tInt2
				Case 8
					tStr3 = "#0.0"
				' Codes 24 and 25 are ERA and WHIP in the Real list.
				Case 24, 25, 27, 28, 29
					tStr3 = "#0.00"
				Case Else
					tStr3 = "##0"
			End Select
			mWebSR.WriteLine("<td " & Web_Assets.fClassName("highr5") & "><I>" & Format(VData, tStr3) & "</I></td>")
		Next tInt
		mWebSR.WriteLine("</tr>")
		mWebSR.WriteLine("</tbody>")
		mWebSR.WriteLine("</table>")

		mWebSR.WriteLine("&nbsp;")

		mWebSR.WriteLine("<p " & Web_Assets.fClassName("header_player") & ">FIELDING</p>")
		' Same per-position fielding layout as in Web_StatsB, with b reset for each position.
		For tPos = 1 To 9
			b = 0
			For a = 0 To 5
				If glUIDDB(glData.PID).TeamFT(a, tPos) > 0 Then
					b = b + 1
					tWhich(b) = glUIDDB(glData.PID).TeamFS(a, tPos)
				End If
			Next a
			If b > 0 Then
				If tPos = 2 Then
					tStrs = Split("G*PO*A*E*DP*PCT*GS*INN*RF9*PB*SB*CS", "*")
				Else
					tStrs = Split("G*PO*A*E*DP*PCT*GS*INN*RF9", "*")
				End If
				tStr2 = "004005006007008009010011013014016017018"
				tStr1 = "01030405060811021007131415"
				mWebSR.WriteLine("<table " & Web_Assets.fClassName("hot_new") & " width=" & ChrW(&H22) & "68%" & ChrW(&H22) & " border=" & ChrW(&H22) & "0" & ChrW(&H22) & " cellspacing=" & ChrW(&H22) & "0" & ChrW(&H22) & ">")
				mWebSR.WriteLine("<thead>")
				mWebSR.WriteLine("</thead>")
				mWebSR.WriteLine("<tbody>")

				mWebSR.WriteLine("<tr class=" & ChrW(&H22) & "boxhead" & ChrW(&H22) & ">")
				mWebSR.WriteLine("<td " & Web_Assets.fClassName("highl5") & "></td>")
				mWebSR.WriteLine("<td " & Web_Assets.fClassName("highc5") & "></td>")
				For tInt = 0 To UBound(tStrs)
					mWebSR.WriteLine("<td " & Web_Assets.fClassName("highr5") & "><strong>" & tStrs(tInt) & "</strong></td>")
				Next tInt
				mWebSR.WriteLine("</tr>")
				For a = 1 To b 'lines
					mWebSR.WriteLine("<tr>")
					tStr = Library_AllProjects.fGetSNameT(glPTStatsF(tWhich(a)).Data(2, 0), False)
					mWebSR.WriteLine("<td " & Web_Assets.fClassName("highl5") & ">" & tStr & "</td>")
					tStr = Library_Baseball.fGetFieldPosShort(tPos, True)
					mWebSR.WriteLine("<td " & Web_Assets.fClassName("highc5") & ">" & tStr & "</td>")

					For tInt = 1 To UBound(tStrs) + 1
						tInt2 = Val(Mid(tStr2, 1 + (tInt - 1) * 3, 3))
						VData = glPTStatsF(tWhich(a)).Data(tInt2, 0)
						Select Case tInt2
							Case 9
								tStr3 = ".000"
							Case 13
								tStr3 = "#0.00"
							Case Else
								tStr3 = "##0"
						End Select
						mWebSR.WriteLine("<td " & Web_Assets.fClassName("highr5") & ">" & Format(VData, tStr3) & "</td>")
					Next tInt
					mWebSR.WriteLine("</tr>")
				Next a

				If b > 1 Then
					mWebSR.WriteLine("<tr>")
					tStr = "Total"
					mWebSR.WriteLine("<td " & Web_Assets.fClassName("highl5") & "><strong>" & tStr & "</strong></td>")
					mWebSR.WriteLine("<td " & Web_Assets.fClassName("highc5") & "><strong>" & "</strong></td>")

					For tInt = 1 To UBound(tStrs) + 1
						tInt2 = Val(Mid(tStr2, 1 + (tInt - 1) * 3, 3))
						VData = glPStatsF(glUIDDB(glData.PID).FieldID(tPos)).Data(tInt2, 0)
						Select Case tInt2
							Case 9
								tStr3 = ".000"
							Case 13
								tStr3 = "#0.00"
							Case Else
								tStr3 = "##0"
						End Select
						mWebSR.WriteLine("<td " & Web_Assets.fClassName("highr5") & "><strong>" & Format(VData, tStr3) & "</strong></td>")
					Next tInt
					mWebSR.WriteLine("</tr>")
				End If

				mWebSR.WriteLine("<tr>")
				tStr = "Real"
				mWebSR.WriteLine("<td " & Web_Assets.fClassName("highl5") & "><I>" & tStr & "</I></td>")
				mWebSR.WriteLine("<td " & Web_Assets.fClassName("highc5") & "></td>")
				For tInt = 1 To UBound(tStrs) + 1
					tInt2 = Val(Mid(tStr1, 1 + (tInt - 1) * 2, 2))
					' Real fielding is read from the slot-0 batter record, on the pitching page as
					' well.
					VData = glBattersDB(glUIDDB(glData.PID).ReverseID_BID(0)).Stats.RealF_S(tInt2, tPos)
					Select Case tInt2
						Case 8
							tStr3 = ".000"
						Case 10
							tStr3 = "#0.00"
						Case Else
							tStr3 = "##0"
					End Select
					mWebSR.WriteLine("<td " & Web_Assets.fClassName("highr5") & "><I>" & Format(VData, tStr3) & "</I></td>")
				Next tInt
				mWebSR.WriteLine("</tr>")
				mWebSR.WriteLine("</tbody>")
				mWebSR.WriteLine("</table>")

				mWebSR.WriteLine("&nbsp;")
			End If
		Next tPos

	End Sub


End Module
