''' <summary>
''' Moves league data between the commissioner and team managers as zip files. ZipManagerProfile
''' builds the outgoing zip. For the commissioner (team 0) it first writes colon-separated team
''' assignments to _Batting.dat and _Pitching.dat. It then bundles .mgr files and the box scores
''' dated from the saved from-date onward, and afterwards moves that from-date forward to the next
''' unarchived game. UnZipImportFile extracts a received zip into a temporary folder and sends each
''' file to a folder chosen by its extension; the .dat files go to Admin_Import, where MakeTrades
''' reads them back to reassign teams and add new players with scaled playing time. Schedule,
''' player, team and option data all live in shared global collections.
''' </summary>
Module File_Zip

	Private mEntriesToZip As Long

#Region ":: Create Zipfile to send to commish"
	' ZipManagerProfile - Builds the zip file that is sent between the commissioner and the managers.
	'     1) For the commissioner (iT = 0), export the Batting & Pitching team data to the Admin_Export directory.
	'     2) Add the manager file(s) and the box score files since the last transfer to the zip.
	'     3) Delete the old Zip file and create a new version for the next transfer.
	Public Sub ZipManagerProfile(iT As Integer)
		Dim sFile As String
		Dim sTempPath As String
		Dim sTempDate As String
		Dim iCount As Integer

		Dim iNowFromDate As Integer

		Dim iCheckMonth As Integer
		Dim iCheckDay As Integer
		Dim iVerify As Boolean
		Dim bAddBox As Boolean

		Dim dDir As IO.DirectoryInfo
		Dim dFile As IO.FileInfo
		Dim iDCount As Integer
		Dim iSCount As Integer

		Dim sSplit() As String

		Dim fs As IO.FileStream
		Dim strm As IO.StreamWriter
		Dim iIndex As Integer
		Dim sString As String

		Dim mlngTimerStart As Long

		' Create the File Name of the ZIP
		'   All managers send the same zip file to the commish.  The manager may export, then import a later .BO4
		'   so the must generate multiple zip files to send back to the commish.

		If iT = 0 Then
			' Commissioner export: the zip name has no team part, and both .dat files are written
			' fresh before zipping.
			sFile = glUserOptions.Admin_Export & "\" & glYear & "_Commissioner"
			sTempPath = glUserOptions.Admin_Export & "\" & glYear & "_Batting.dat"
			KillFile(sTempPath)
			fs = New IO.FileStream(sTempPath, IO.FileMode.Create, IO.FileAccess.Write, IO.FileShare.None)
			strm = New IO.StreamWriter(fs)
			strm.WriteLine(glBattersDB.Count - 1)
			strm.WriteLine(glSeasonOptions.CommishEMail)
			For iIndex = 1 To glBattersDB.Count - 1
				' Each record is Team:OrigTeam:TeamGL:TeamTrade, and MakeTrades reads the four
				' fields back by position in this order.
				sString = glBattersDB(iIndex).Team & ":" & glBattersDB(iIndex).OrigTeam & ":" & glBattersDB(iIndex).TeamGL & ":" & glBattersDB(iIndex).TeamTrade
				strm.WriteLine(sString)
			Next
			strm.Close()
			fs.Close()

			sTempPath = glUserOptions.Admin_Export & "\" & glYear & "_Pitching.dat"
			KillFile(sTempPath)
			fs = New IO.FileStream(sTempPath, IO.FileMode.Create, IO.FileAccess.Write, IO.FileShare.None)
			strm = New IO.StreamWriter(fs)
			' The pitching file has no e-mail line, only the record count followed by one record
			' per pitcher.
			strm.WriteLine(glPitchersDB.Count - 1)
			For iIndex = 1 To glPitchersDB.Count - 1
				' The record is Team:OrigTeam:Real_S(0):Real_T(0), and MakeTrades treats the last
				' two fields as team numbers.
				sString = glPitchersDB(iIndex).Team & ":" & glPitchersDB(iIndex).OrigTeam & ":" & glPitchersDB(iIndex).Stats.Real_S(0) & ":" & glPitchersDB(iIndex).Stats.Real_T(0)
				strm.WriteLine(sString)
			Next
			strm.Close()
			fs.Close()
		Else
			sFile = glUserOptions.Admin_Export & "\" & glYear & "_Profile_" & Format(glTeamsDB(iT).Year) & "_" & Trim(glTeamsDB(iT).sName)
		End If

		' Determine the to date.
		sTempDate = "End"
		For iIndex = 1 To glScheduleDB.Count - 1
			If glScheduleDB(iIndex).Team(0) = iT Or glScheduleDB(iIndex).Team(1) = iT Or iT = 0 Then
				If Not glScheduleDB(iIndex).Archived Then
					sTempDate = Format(glScheduleDB(iIndex).Month) & "-" & Format(glScheduleDB(iIndex).Day)
					Exit For
				End If
			End If
		Next

		sFile = sFile & "_" & sTempDate & ".zip"
		' Any older zip with the same name is removed, and the path is stored in the season
		' options as the attachment for the outgoing mail.
		KillFile(sFile)
		If iT = 0 Then
			glSeasonOptions.EMailAttach_Admin = sFile
		Else
			glSeasonOptions.EMailAttach_Team = sFile
		End If

		iVerify = False
		iSCount = 0
		' Up to 50 attempts: any exception while building or saving marks the attempt failed, and
		' the whole zip is built again. After the 50th failure the loop ends with no zip saved,
		' and the from-date update below still runs.
		Do
			iVerify = True
			Try
				Using zip1 As Ionic.Zip.ZipFile = New Ionic.Zip.ZipFile
					If glSeasonOptions.AdminIncFile And iT = 0 Then                             ' Add Admin Options file to mail, if set.
						If IO.File.Exists(glUserPath & "seasons\" & Trim(glYear) & "\AdminOptions.ini") Then
							zip1.AddFile(glUserPath & "seasons\" & Trim(glYear) & "\AdminOptions.ini", "")
						End If
					End If
					If iT > 0 Then
						'* Added 4.6.3 - If the manager's file doesn't align the with DB, fix it.
						If Not IO.File.Exists(glUserPath & "Seasons\" & glYear & "\Managers\" & glYear & "_" & Format(glTeamsDB(iT).Year) & "_" & Trim(glTeamsDB(iT).Name) & ".mgr") Then
							Manager_Load_Save.SaveManager_V4(iT)
						End If

						zip1.AddFile(glUserPath & "Seasons\" & glYear & "\Managers\" & glYear & "_" & Format(glTeamsDB(iT).Year) & "_" & Trim(glTeamsDB(iT).Name) & ".mgr", "")  ' Add Manager's DB file.
					Else
						'*** Added 4.04.05 - Add region working files ***  (Converted To Loop 1.8.8.0)
						For iIndex = 1 To glTeamsDB.Count - 1
							If IO.File.Exists(glUserPath & "Seasons\" & glYear & "\Managers\" & glYear & "_" & Format(glTeamsDB(iIndex).Year) & "_" & Trim(glTeamsDB(iIndex).Name) & ".mgr") Then
								zip1.AddFile(glUserPath & "Seasons\" & glYear & "\Managers\" & glYear & "_" & Format(glTeamsDB(iIndex).Year) & "_" & Trim(glTeamsDB(iIndex).Name) & ".mgr", "")  ' Add ZIP for each Manager's DB file.
							End If
						Next
						zip1.AddFile(glUserOptions.Admin_Export & "\" & glYear & "_Batting.dat", "")
						zip1.AddFile(glUserOptions.Admin_Export & "\" & glYear & "_Pitching.dat", "")
					End If

					' Save all .BO4 Files
					If glSeasonOptions.AdminFrom <> "" Then
						sSplit = Split(glSeasonOptions.AdminFrom, "-")
						If UBound(sSplit) = 1 Then
							' The first field, held in iCheckDay, is compared against the game's
							' month, and the second, held in iCheckMonth, against its day. Both
							' must be positive.
							iCheckDay = Val(sSplit(0))
							iCheckMonth = Val(sSplit(1))
							If iCheckMonth > 0 And iCheckDay > 0 Then
								For iIndex = 1 To glScheduleDB.Count - 1
									bAddBox = False
									If glScheduleDB(iIndex).Team(0) = iT Or glScheduleDB(iIndex).Team(1) = iT Or iT = 0 Then
										' A game qualifies if its month is later than the
										' from-month, or the same with a day on or after the
										' from-day. Example: AdminFrom 5-12 includes 5-12 and 6-1
										' but not 5-11.
										If glScheduleDB(iIndex).Month > iCheckDay Then bAddBox = True
										If glScheduleDB(iIndex).Month = iCheckDay Then
											If glScheduleDB(iIndex).Day >= iCheckMonth Then bAddBox = True
										End If
										If bAddBox Then
											dDir = New IO.DirectoryInfo(glUserPath & "seasons\" & glYear & "\boxscores")
											If dDir.Exists Then
												' Box score files for schedule entry N start with
												' the year followed by N padded to four digits; for
												' entry 7 that is the year then 0007. Every file
												' with that prefix is added at the zip root.
												iDCount = dDir.GetFiles(glYear & Right("0000" & Format(iIndex), 4) & "*.*").Length
												If iDCount > 0 Then
													iCount = 0
													For Each dFile In dDir.GetFiles(glYear & Right("0000" & Format(iIndex), 4) & "*.*")
														zip1.AddFile(dFile.FullName, "")
													Next
												End If
											End If
										End If
									End If
								Next
							End If
						End If
					End If

					' An error while saving goes to the Catch, and the zip is built again.
					zip1.Save(sFile)
				End Using

				' 1) Delete files that were zipped from the Commish_Mail directory.
				KillFile(glUserOptions.Admin_Export & "\" & glYear & "_Batting.dat")
				KillFile(glUserOptions.Admin_Export & "\" & glYear & "_Pitching.dat")
			Catch ex As Exception
				iVerify = False
				iSCount = iSCount + 1
			End Try
		Loop Until iVerify Or iSCount = 50

		' Moves the from-date to the first unarchived game in scope, written as Month-Day, into
		' AdminFrom for the commissioner or AdminProfileFrom for a manager. With no unarchived
		' game the stored value is left as it was.
		For iIndex = 1 To glScheduleDB.Count - 1
			If glScheduleDB(iIndex).Team(0) = iT Or glScheduleDB(iIndex).Team(1) = iT Or iT = 0 Then
				If Not glScheduleDB(iIndex).Archived Then
					sTempDate = Format(glScheduleDB(iIndex).Month) & "-" & Format(glScheduleDB(iIndex).Day)
					If iT = 0 Then
						glSeasonOptions.AdminFrom = CStr(glScheduleDB(iIndex).Month) & "-" & CStr(glScheduleDB(iIndex).Day)
					Else
						glSeasonOptions.AdminProfileFrom = CStr(glScheduleDB(iIndex).Month) & "-" & CStr(glScheduleDB(iIndex).Day)
					End If
					Exit For
				End If
			End If
		Next

	End Sub
#End Region

#Region ":: Load Commisioner import file, modify the commish data with manager data"
	'******** MAKE TRADES *********
	'   Modulizded when the Commish send files to all the Managers.  When importing at the Manager's level, 
	'     all team that were not involed in the trade will continually update.  This Module loads from the 
	'     Comissioner file.
	Public Sub MakeTrades()
		Dim sFile As String
		Dim fs As IO.FileStream
		Dim strm As IO.StreamReader
		Dim iBT As Integer
		Dim iCount As Integer
		Dim iLastMonTeam As Integer
		Dim iTradeCount As Integer
		Dim sSplit() As String
		Dim iCP As Integer
		Dim iTeam As Integer
		Dim iOR As Integer
		Dim iTC As Integer
		Dim iPID As Integer
		Dim iNewT As Integer
		Dim iPos As Integer
		Dim iTeamPS As Integer

		Dim aBatters As c_BattersDB
		Dim iIndex As Integer
		Dim iTemp As Integer
		Dim sString As String
		Dim iUID As Integer
		Dim iTeamBS As Integer
		Dim iStart As Integer
		Dim iNewPct As Integer
		Dim iRecord As Integer
		Dim fNew As Single

		sFile = glUserOptions.Admin_Import & "\" & glYear & "_Batting.dat"
		fs = New IO.FileStream(sFile, IO.FileMode.Open, IO.FileAccess.Read, IO.FileShare.None)
		strm = New IO.StreamReader(fs)
		iBT = Val(strm.ReadLine)
		glSeasonOptions.CommishEMail = strm.ReadLine               ' Added 4.51.7.7
		For iIndex = 1 To iBT
			sString = strm.ReadLine()                       ' Read new player's and team info
			sSplit = Split(sString, ":")
			' Fields map back by position to Team, OrigTeam, TeamGL and TeamTrade.
			iCP = Val(sSplit(0))
			iTeam = Val(sSplit(1))
			iOR = Val(sSplit(2))
			iTC = Val(sSplit(3))

			iStart = 0
			'*** Test to see if we are adding to this Manager's DB has been done.
			If iIndex <= glBattersDB.Count - 1 Then
				glBattersDB(iIndex).Team = iCP
				iStart = iIndex
			Else
				'* A new player has been added.
				AddNewBatterToDB(0 - iTeam)
				aBatters = glBattersDB.Item(glBattersDB.Count - 1)
				aBatters.id = glBattersDB.Count - 1
				aBatters.Team = iTC
				aBatters.OrigTeam = iTeam
				aBatters.TeamTrade = iTC
				aBatters.TeamGL = iOR
				iStart = glBattersDB.Count - 1
				aBatters = Nothing
			End If

			iUID = glBattersDB(iStart).UID

			'*** Concate the team chart
			For iTemp = 1 To 5
				If glUIDDB(iUID).ReverseID_BT(iTemp) = glBattersDB(iStart).Team Then Exit For
				If glUIDDB(iUID).ReverseID_BT(iTemp) = 0 Then
					glUIDDB(iUID).ReverseID_BT(iTemp) = glBattersDB(iStart).Team
					glUIDDB(iUID).ReverseID_BID(iTemp) = iStart
					Exit For
				End If
			Next

			' Counts the TeamTrade team's scheduled games and how many of them are archived.
			' iLastMonTeam starts at -1, so it ends one below the archived count.
			iCount = 0
			iLastMonTeam = -1
			For iTemp = 1 To glScheduleDB.Count - 1
				If glScheduleDB(iTemp).Team(0) = iTC Or glScheduleDB(iTemp).Team(1) = iTC Then
					iCount = iCount + 1
					If glScheduleDB(iTemp).Archived Then iLastMonTeam = iLastMonTeam + 1
				End If
			Next
			glBattersDB(iStart).Profile.INJ(0, 0) = iCount
			' INJ(201,0) scales Real_T(18) per game to the team's schedule: for example, 600 over
			' 150 games with 162 scheduled gives 648.
			glBattersDB(iStart).Profile.INJ(201, 0) = glBattersDB(iStart).Stats.Real_T(18) / glBattersDB(iStart).Games * iCount

			If iTC > 0 Then

				' iCP and iBT are reused here; changing iBT does not affect the outer For, whose
				' limit was evaluated once at its start. The scan checks TeamBT slots 0 through 5
				' for the trade team and takes the matching TeamBS index.
				iCP = 0
				iBT = 0
				Do
					If glUIDDB(glBattersDB(iStart).UID).TeamBT(iBT) = iTC Then        ' Locate where to start to new team.
						iCP = glUIDDB(glBattersDB(iStart).UID).TeamBS(iBT)
						Exit Do
					End If
					iBT = iBT + 1
				Loop While iBT <= 5
				If glTeamGamesDB(iTC).Games(0) > 0 Then
					' TradePct is the percent of the trade team's games still to play. Example:
					' Games(0) of 162 with iLastMonTeam 80 gives round(82/162*100) = 51, and
					' ScalePA becomes round(600/100*51) = 306.
					glBattersDB(iStart).TradePct = System.Math.Round(((glTeamGamesDB(iTC).Games(0) - iLastMonTeam) / glTeamGamesDB(iTC).Games(0)) * 100, 0)
					glBattersDB(iStart).Profile.ScalePA = System.Math.Round(glBattersDB(iStart).Stats.Real_T(18) / 100 * glBattersDB(iStart).TradePct, 0)
					If iCP > 0 Then
						If iCount > 0 Then
							' Adds the stats row's Data(25) divided by games times scheduled
							' games. With no scheduled games the raw value is added instead.
							glBattersDB(iStart).Profile.ScalePA = glBattersDB(iStart).Profile.ScalePA + CSng(glPTStatsB(iCP).Data(25, 0, 0) / (glBattersDB(iStart).Games * iCount))
						Else
							glBattersDB(iStart).Profile.ScalePA = glBattersDB(iStart).Profile.ScalePA + glPTStatsB(iCP).Data(25, 0, 0)
						End If

						iNewPct = 0
						If glBattersDB(iStart).Stats.Real_T(18) = 0 Then
							iNewPct = 1
						Else
							' iNewPct is an Integer, so CInt rounds the ratio: 306/600 = 0.51
							' gives 1, making each ScaleFG equal to LineupG, while a ratio below
							' 0.5 gives 0. A zero Real_T(18) gives 1.
							iNewPct = CInt(glBattersDB(iStart).Profile.ScalePA / glBattersDB(iStart).Stats.Real_T(18))
						End If
						For iRecord = 0 To 9
							glBattersDB(iStart).Profile.ScaleFG(iRecord) = Math.Round(glBattersDB(iStart).Stats.LineupG(iRecord, 0) * iNewPct, 0)
						Next
					End If

					' Set all the trade data
					glBattersDB(iStart).TradePct = 0                  ' Set to zero
					' TradePct is used only in the calculation above and is cleared afterwards;
					' ScalePA is rounded to a whole value.
					glBattersDB(iStart).Profile.ScalePA = System.Math.Round(glBattersDB(iStart).Profile.ScalePA)
				End If
			End If
		Next
		strm.Close()
		fs.Close()

		sFile = glUserOptions.Admin_Import & "\" & glYear & "_Pitching.dat"
		fs = New IO.FileStream(sFile, IO.FileMode.Open, IO.FileAccess.Read, IO.FileShare.None)
		strm = New IO.StreamReader(fs)

		' Each pitching record is Team, OrigTeam, then the two team numbers written from Real_S(0)
		' and Real_T(0).
		iBT = Val(strm.ReadLine)
		For iIndex = 1 To iBT
			sString = strm.ReadLine()                       ' Read new player's and team info
			sSplit = Split(sString, ":")
			iTeam = Val(sSplit(0))
			iOR = Val(sSplit(1))
			iNewT = Val(sSplit(2))
			iTC = Val(sSplit(3))

			' iPID stays 0 for pitchers already in the collection, so everything guarded by iPID >
			' 0 below applies only to newly added pitchers. Existing ones get only their Team
			' updated.
			iPID = 0
			If iIndex <= glPitchersDB.Count - 1 Then
				glPitchersDB(iIndex).Team = iTeam
			Else
				AddNewPitcherToDB(0 - iOR)
				Dim aPitchers As c_PitchersDB
				aPitchers = glPitchersDB.Item(glPitchersDB.Count - 1)
				aPitchers.id = glPitchersDB.Count - 1
				aPitchers.Team = iTC
				aPitchers.OrigTeam = iOR
				aPitchers.Stats.Real_T(0) = iTC
				aPitchers.Stats.Real_S(0) = iNewT
				iPID = glPitchersDB.Count - 1
				aPitchers = Nothing

				iUID = glPitchersDB(iPID).UID
				' Uses the same first-free-slot rule as for batters, on the pitcher reverse map.
				For iTemp = 1 To 5
					If glUIDDB(iUID).ReverseID_PT(iTemp) = glPitchersDB(iPID).Team Then Exit For
					If glUIDDB(iUID).ReverseID_PT(iTemp) = 0 Then
						glUIDDB(iUID).ReverseID_PT(iTemp) = glPitchersDB(iPID).Team
						glUIDDB(iUID).ReverseID_PID(iTemp) = iPID
						Exit For
					End If
				Next

				'* CHECK RELIEF POSITION AND STARE POSITION; KEEP THIS PITCHER'S POSIOTIONS!!
				If iNewT > 0 And iTC > 0 Then
					' For each game slot the iTC team has, scans slots 1 to 200 of iNewT's game
					' list. When iNewT's game at a slot is unarchived and falls on or before the
					' date of iTC's game at the same slot, the FAT_Relief and FAT_Starter values
					' at iTemp are copied from the pitcher at iIndex to the last pitcher.
					For iTemp = 1 To 200
						If glTeamGamesDB(iTC).Games(iTemp) > 0 Then
							For iPos = 1 To 200
								Dim iFound As Boolean = False
								iFound = False
								If glTeamGamesDB(iNewT).Games(iPos) > 0 Then
									If (glScheduleDB(CInt(glTeamGamesDB(iNewT).Games(iPos))).Archived = False) Then
										If (glScheduleDB(CInt(glTeamGamesDB(iNewT).Games(iPos))).Month < glScheduleDB(CInt(glTeamGamesDB(iTC).Games(iPos))).Month) Then
											iFound = True
										End If
										If glScheduleDB(CInt(glTeamGamesDB(iNewT).Games(iPos))).Month = glScheduleDB(CInt(glTeamGamesDB(iTC).Games(iPos))).Month Then
											If Not glScheduleDB(CInt(glTeamGamesDB(iNewT).Games(iPos))).Day > glScheduleDB(CInt(glTeamGamesDB(iTC).Games(iPos))).Day Then
												iFound = True
											End If
										End If
									End If
								End If

								If iFound Then
									glPitchersDB(glPitchersDB.Count - 1).Profile.FAT_Relief(iTemp) = glPitchersDB(iIndex).Profile.FAT_Relief(iTemp)
									glPitchersDB(glPitchersDB.Count - 1).Profile.FAT_Starter(iTemp) = glPitchersDB(iIndex).Profile.FAT_Starter(iTemp)
								End If
							Next
						End If
					Next
				End If
			End If

			' This is the same game count as for batters, but iLastMonTeam starts at 0 here, so it
			' equals the archived count.
			iCount = 0
			iLastMonTeam = 0
			If iPID > 0 Then
				' Find the Last game for a trade list
				For iTemp = 1 To glScheduleDB.Count - 1
					If glScheduleDB(iTemp).Team(0) = iTC Or glScheduleDB(iTemp).Team(1) = iTC Then
						iCount = iCount + 1
						If glScheduleDB(iTemp).Archived Then iLastMonTeam = iLastMonTeam + 1
					End If
				Next
				glPitchersDB(iPID).Profile.INJ(0, 0) = iCount
				' INJ(201,0) and INJ(202,0) scale Real_T(4) and Real_T(8) per game to the trade
				' team's schedule, the same way INJ(201,0) is set for batters.
				glPitchersDB(iPID).Profile.INJ(201, 0) = glPitchersDB(iPID).Stats.Real_T(4) / glPitchersDB(iPID).Games * iCount
				glPitchersDB(iPID).Profile.INJ(202, 0) = glPitchersDB(iPID).Stats.Real_T(8) / glPitchersDB(iPID).Games * iCount

				' New Data Code Added True Apr 4.04.04
				If iTC > 0 Then
					iTeamPS = 0
					iTemp = 0
					Do
						' Searches TeamPT slots 0 through 5 for the trade team and takes the
						' matching TeamPS index.
						If glUIDDB(glPitchersDB(iPID).UID).TeamPT(iTemp) = iTC Then        ' Locate where to start to new team.
							iTeamPS = glUIDDB(glPitchersDB(iPID).UID).TeamPS(iTemp)
							Exit Do
						End If
						iTemp = iTemp + 1
					Loop While iTemp <= 5
					If glTeamGamesDB(iTC).Games(0) > 0 Then
						' Uses the same remaining-games percent as for batters, applied to
						' Real_T(4) for ScaleGS and Real_T(8) for ScaleIP. Example: 30 with
						' TradePct 51 gives round(15.3) = 15.
						glPitchersDB(iPID).TradePct = System.Math.Round(((glTeamGamesDB(iTC).Games(0) - iLastMonTeam) / glTeamGamesDB(iTC).Games(0)) * 100, 0)
						glPitchersDB(iPID).Profile.ScaleGS = System.Math.Round(glPitchersDB(iPID).Stats.Real_T(4) / 100 * glPitchersDB(iPID).TradePct, 0)
						glPitchersDB(iPID).Profile.ScaleIP = System.Math.Round(glPitchersDB(iPID).Stats.Real_T(8) / 100 * glPitchersDB(iPID).TradePct, 0)
						If iTeamPS > 0 Then
							If iCount > 0 Then
								' Unlike the batter case, Data(6) and Data(11) are multiplied by
								' games divided by scheduled games.
								glPitchersDB(iPID).Profile.ScaleGS = CSng(glPitchersDB(iPID).Profile.ScaleGS + (glPTStatsP(iTeamPS).Data(6, 0, 0) * (glPitchersDB(iPID).Games / iCount)))
								glPitchersDB(iPID).Profile.ScaleIP = CSng(glPitchersDB(iPID).Profile.ScaleIP + (glPTStatsP(iTeamPS).Data(11, 0, 0) * (glPitchersDB(iPID).Games / iCount)))
							Else
								glPitchersDB(iPID).Profile.ScaleGS = glPitchersDB(iPID).Profile.ScaleGS + glPTStatsP(iTeamPS).Data(6, 0, 0)
								glPitchersDB(iPID).Profile.ScaleIP = glPitchersDB(iPID).Profile.ScaleIP + glPTStatsP(iTeamPS).Data(11, 0, 0)
							End If
						End If

						glPitchersDB(iPID).TradePct = 0                  ' Set to zero
						' Both scaled values are rounded to whole numbers.
						glPitchersDB(iPID).Profile.ScaleGS = Math.Round(glPitchersDB(iPID).Profile.ScaleGS, 0)
						glPitchersDB(iPID).Profile.ScaleIP = Math.Round(glPitchersDB(iPID).Profile.ScaleIP, 0)
					End If
				End If
			End If
		Next
		strm.Close()
		fs.Close()
		strm = Nothing
		fs = Nothing

		' Both imported .dat files are deleted once applied, so a later run needs a new import.
		KillFile(glUserOptions.Admin_Import & "\" & glYear & "_Batting.dat")
		Kill(glUserOptions.Admin_Import & "\" & glYear & "_Pitching.dat")
	End Sub

#End Region

#Region "*** IMPORT FROM COMMISH ***"
	Public Sub UnZipImportFile(sFile As String)
		Dim sSplit() As String
		Dim iYear As Integer
		Dim sTeam As String
		Dim iIndex As Integer
		Dim bResetImport As Boolean
		Dim bGoodToMove As Boolean

		' Every entry is extracted into a TempUnzip folder under the user path and moved on from
		' there. The folder is deleted at the end.
		CreateDir(glUserPath & "TempUnzip")

		Using zip As Ionic.Zip.ZipFile = Ionic.Zip.ZipFile.Read(sFile)
			For Each zEntry As Ionic.Zip.ZipEntry In zip
				' Entries whose resolved path would land outside TempUnzip, such as a name with
				' ..\ segments, are not extracted. Existing files are overwritten.
				If IsInsideFolder(glUserPath & "TempUnzip", zEntry.FileName) Then
					zEntry.Extract(glUserPath & "TempUnzip", Ionic.Zip.ExtractExistingFileAction.OverwriteSilently)
				End If
			Next
		End Using

		Dim DirInf As New IO.DirectoryInfo(glUserPath & "TempUnzip")
		If DirInf.Exists Then
			Dim iCountFiles As Integer = DirInf.GetFiles("*.*").Length
			If iCountFiles > 0 Then
				For Each File As IO.FileInfo In DirInf.GetFiles("*.*")
					' Files are sorted by the last three characters of the name, ignoring case:
					' .dat goes to Admin_Import, where MakeTrades reads it; .ini goes to the
					' season folder; .mgr goes to Managers after a team check; .bo4 goes to the
					' import folder.
					If LCase(Right(File.Name, 3)) = "dat" Then
						If IO.File.Exists(glUserOptions.Admin_Import & "\" & File.Name) Then KillFile(glUserOptions.Admin_Import & "\" & File.Name)
						FileCopy(File.FullName, glUserOptions.Admin_Import & "\" & File.Name)
					ElseIf LCase(Right(File.Name, 3)) = "ini" Then
						If IO.File.Exists(glUserPath & "seasons\" & glYear & "\" & File.Name) Then Kill(glUserPath & "seasons\" & glYear & "\" & File.Name)
						FileCopy(File.FullName, glUserPath & "seasons\" & glYear & "\" & File.Name)
					ElseIf LCase(Right(File.Name, 3)) = "mgr" Then
						' Manager file names follow the glYear_Year_Name.mgr pattern built by
						' ZipManagerProfile. Field 1 is the team year, and field 2 minus its
						' four-character extension is the team name.
						sSplit = Split(File.Name, "_")
						iYear = Val(sSplit(1))
						sTeam = Left(sSplit(2), Len(sSplit(2)) - 4)
						bResetImport = True
						Dim iYearIn As Integer = 0
						' The last team matching both name and year is kept in iYearIn. If that
						' match is this user's own team (AdminMyTeam), the loop stops and the file
						' is skipped, leaving the local manager file in place.
						For iIndex = 1 To glTeamsDB.Count - 1
							If LCase(Trim(sTeam)) = LCase(Trim(glTeamsDB(iIndex).Name)) Then
								If iYear = glTeamsDB(iIndex).Year Then
									iYearIn = iIndex
									If glSeasonOptions.AdminMyTeam = iIndex Then
										bResetImport = False
										Exit For
									End If
								End If
							End If
						Next
						If iYearIn > 0 And bResetImport Then
							If IO.File.Exists(glUserPath & "seasons\" & glYear & "\Managers\" & File.Name) Then KillFile(glUserPath & "seasons\" & glYear & "\Managers\" & File.Name)
							FileCopy(File.FullName, glUserPath & "seasons\" & glYear & "\Managers\" & File.Name)
							' The copied file is then loaded into that team's slot.
							Manager_Load_Save.LoadManager_V4(iYearIn)
						End If
					End If

					' .bo4 files are only collected here; ImportIt runs once after the loop if at
					' least one was copied.
					If LCase(Right(File.Name, 3)) = "bo4" Then
						If IO.File.Exists(glUserPath & "seasons\" & glYear & "\import\" & File.Name) Then KillFile(glUserPath & "seasons\" & glYear & "\import\" & File.Name)
						FileCopy(File.FullName, glUserPath & "seasons\" & glYear & "\import\" & File.Name)
						bGoodToMove = True
					End If
				Next

				If bGoodToMove Then ImportIt(False)
			End If
		End If
		DeleteDirectory(glUserPath & "TempUnzip")
	End Sub

	Private Function IsInsideFolder(sBase As String, sEntryName As String) As Boolean
		Try
			' The base gets exactly one trailing separator, so a sibling such as TempUnzipX does
			' not pass the prefix test.
			Dim sRoot As String = IO.Path.GetFullPath(sBase).TrimEnd(IO.Path.DirectorySeparatorChar) & IO.Path.DirectorySeparatorChar
			' GetFullPath resolves .. segments, and a rooted entry name replaces the base in
			' Combine, so either case yields a target outside the root.
			Dim sTarget As String = IO.Path.GetFullPath(IO.Path.Combine(sRoot, sEntryName))
			Return sTarget.StartsWith(sRoot, StringComparison.OrdinalIgnoreCase)
		Catch ex As Exception
			' Any path error, such as invalid characters, counts as outside the folder.
			Return False
		End Try
	End Function
#End Region

End Module
