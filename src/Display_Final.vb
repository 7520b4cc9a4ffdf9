' Builds the end-of-game summary inside the season window's final border: a title, each team's
' record, logo and name, then cards for the winning, losing and saving pitchers (when there is
' one) and the MVP, and last a two-column injury report. Every value is read for the current game
' through glGA(glData.RTSGame), and the standings, pitcher, UID and stats tables are indexed by
' ids taken from it. All sizes scale from one unit, fs. The finished grid replaces the border's
' child, and the field canvas is collapsed so the summary shows in its place.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Media

Module Display_Final
	''' <summary>
	''' With ReDo true, the border keeps its earlier size and styling, but all content is still
	''' rebuilt and replaces the old child.
	''' </summary>
	Public Sub DisplayFinal(Optional ReDo As Boolean = False)
		glSeasonW.grd_dice.Visibility = Visibility.Hidden

		' fs is the layout unit, one forty-fifth of the window height. For example, a window 900
		' high gives fs = 20, so the title row is 20, spacers are 10, the team row is 110, the
		' pitcher row is 170 and the injury row is 120.
		Dim fs As Integer = CInt(glSeasonW.ActualHeight / 45)
		Dim bdr As Border = glSeasonW.bdr_final

		' The border is sized to 90% of the field canvas. The injury grids below take their width
		' from this border, so a ReDo call reuses the old width.
		If Not ReDo Then
			bdr.Width = glSeasonW.cnvField.ActualWidth * 0.9
			bdr.Height = glSeasonW.cnvField.ActualHeight * 0.9
			bdr.VerticalAlignment = VerticalAlignment.Center
			bdr.HorizontalAlignment = HorizontalAlignment.Center
			bdr.BorderBrush = Brushes.White
			bdr.BorderThickness = New Thickness(3)
			bdr.CornerRadius = New CornerRadius(3)
			bdr.Background = New SolidColorBrush(Colors.Black)
			bdr.Background.Opacity = 0.6
		End If

		' Rows are appended in order: 0 title, 1 spacer, 2 teams, 3 spacer, 4 pitchers, 5 spacer,
		' 6 injuries. The SetRow indexes 2, 4 and 6 depend on this sequence, so adding or removing
		' an AddGridRow call shifts them.
		Dim MstrGrd As New Grid()
		AddGridRow(MstrGrd, fs)
		AddGridTB(MstrGrd, "FINAL", Brushes.White, 0, 0, "BC", 16, 1, 1, "", "")

		Dim stk As New StackPanel()
		AddGridRow(MstrGrd, CInt(fs / 2))
		' Each team grid is fs + 3fs + fs = 5fs tall, which fits in this 5.5fs row.
		AddGridRow(MstrGrd, CInt(fs * 5.5))
		stk.Orientation = Orientation.Horizontal
		stk.HorizontalAlignment = HorizontalAlignment.Center
		Grid.SetRow(stk, 2)
		MstrGrd.Children.Add(stk)

		Dim str As String
		For t As Integer = 0 To 1
			Dim tGrd As New Grid()
			For i As Integer = 1 To 3
				tGrd.RowDefinitions.Add(New RowDefinition())
			Next
			' The margins of 5% of the window width on each side keep the two team blocks apart in
			' the centered horizontal stack.
			tGrd.Margin = New Thickness(glSeasonW.ActualWidth * 0.05, 0, glSeasonW.ActualWidth * 0.05, 0)
			tGrd.RowDefinitions(0).Height = New GridLength(fs)
			tGrd.RowDefinitions(1).Height = New GridLength(fs * 3)
			tGrd.RowDefinitions(2).Height = New GridLength(fs)

			' Shows the record from standings as wins, a dash, then losses, for example "10 - 5".
			str = CStr(glStandingsDB(glGA(glData.RTSGame).Team(t).id).W)
			str = str & " - " & CStr(glStandingsDB(glGA(glData.RTSGame).Team(t).id).l)
			AddGridTB(tGrd, str, Brushes.White, 0, 0, "BC", 12, 1, 1, "", "")

			Dim PicFile As String = fGetTeamLogo(glGA(glData.RTSGame).Team(t).id, "")
			' An empty logo name skips the image, and the record and name rows still render. A
			' load failure only shows a message box and the summary carries on.
			If PicFile <> "" Then
				Try
					Dim PBM As New Imaging.BitmapImage(New Uri(glUserPath & "pictures\logos\" & PicFile))
					Dim img As New Image()
					With img
						.Source = PBM
						.Margin = New Thickness(1)
						.Height = fs * 3
					End With
					Grid.SetRow(img, 1)
					tGrd.Children.Add(img)
				Catch
					MsgBox("Picture file error: " & glUserPath & "pictures\logos\" & PicFile)
				End Try
			End If

			str = fGetNameT(glGA(glData.RTSGame).Team(t).id, False)
			AddGridTB(tGrd, str, Brushes.White, 2, 0, "C", 12, 1, 1, "", "")

			stk.Children.Add(tGrd)
		Next

		AddGridRow(MstrGrd, CInt(fs / 2))
		stk = New StackPanel()
		AddGridRow(MstrGrd, CInt(fs * 8.5))
		stk.Orientation = Orientation.Horizontal
		stk.HorizontalAlignment = HorizontalAlignment.Center
		Grid.SetRow(stk, 4)
		MstrGrd.Children.Add(stk)

		' Win stays -1 unless a team has a positive WP. Team 1 is checked second, so if both are
		' positive, team 1 and its WP are used.
		Dim Win As Integer = -1
		Dim WP As Integer = 0
		If glGA(glData.RTSGame).Team(0).WP > 0 Then
			WP = glGA(glData.RTSGame).Team(0).WP
			Win = 0
		End If
		If glGA(glData.RTSGame).Team(1).WP > 0 Then
			WP = glGA(glData.RTSGame).Team(1).WP
			Win = 1
		End If

		Dim str2 As String = ""
		Dim tGrd1 As New Grid()
		stk.Children.Add(tGrd1)
		' Pitcher cards are fs + 5fs + fs + fs = 8fs tall, inside the 8.5fs row: a heading, a
		' picture, a name and a stat line.
		For i As Integer = 1 To 4
			tGrd1.RowDefinitions.Add(New RowDefinition())
		Next
		tGrd1.Margin = New Thickness(glSeasonW.ActualWidth * 0.02, 0, glSeasonW.ActualWidth * 0.02, 0)
		tGrd1.RowDefinitions(0).Height = New GridLength(fs)
		tGrd1.RowDefinitions(1).Height = New GridLength(fs * 5)
		tGrd1.RowDefinitions(2).Height = New GridLength(fs)
		tGrd1.RowDefinitions(3).Height = New GridLength(fs)

		AddGridTB(tGrd1, "WIN", Brushes.White, 0, 0, "C", 12, 1, 1, "", "")

		' With no winner, the WIN card keeps only its heading, the LOSS card stays empty, and the
		' SAVE card is never built.
		If Win > -1 Then
			str2 = Trim(glPitchersDB(glGA(glData.RTSGame).Team(Win).PitchRosterID(WP)).cName) & " " & Trim(glPitchersDB(glGA(glData.RTSGame).Team(Win).PitchRosterID(WP)).sName)
			AddGridTB(tGrd1, str2, Brushes.White, 2, 0, "C", 12, 1, 1, "", "")

			' Maps the roster entry through its UID to a stats id. A PitchID of 0 or less leaves
			' the stat line blank instead of reading glPStatsP.
			Dim PitchID As Integer = glUIDDB(glPitchersDB(glGA(glData.RTSGame).Team(Win).PitchRosterID(WP)).UID).PitchID
			str = ""
			If PitchID > 0 Then
				str = Format(glPStatsP(PitchID).Data(3, 0, 0))
				str = str & " - " & Format(glPStatsP(PitchID).Data(4, 0, 0))
			End If
			AddGridTB(tGrd1, str, Brushes.White, 3, 0, "C", 12, 1, 1, "", "")

			Dim PicFile As String = fGetPPic(glPitchersDB(glGA(glData.RTSGame).Team(Win).PitchRosterID(WP)).UID, glGA(glData.RTSGame).Team(Win).id)
			If PicFile <> "" Then
				Try
					Dim img As New Image()
					With img
						Dim PBM As New Imaging.BitmapImage(New Uri(PicFile))
						.Source = PBM
						.Margin = New Thickness(2)
						.Height = fs * 5
					End With
					Grid.SetRow(img, 1)
					tGrd1.Children.Add(img)
				Catch
					MsgBox("Picture file error: " & PicFile)
				End Try
			End If
		End If

		' The second card is created and added even without a winner, so the pitcher stack always
		' has a WIN card, a LOSS card and an MVP card.
		tGrd1 = New Grid()
		stk.Children.Add(tGrd1)
		For i As Integer = 1 To 4
			tGrd1.RowDefinitions.Add(New RowDefinition())
		Next
		tGrd1.Margin = New Thickness(glSeasonW.ActualWidth * 0.02, 0, glSeasonW.ActualWidth * 0.02, 0)
		tGrd1.RowDefinitions(0).Height = New GridLength(fs)
		tGrd1.RowDefinitions(1).Height = New GridLength(fs * 5)
		tGrd1.RowDefinitions(2).Height = New GridLength(fs)
		tGrd1.RowDefinitions(3).Height = New GridLength(fs)

		If Win > -1 Then
			AddGridTB(tGrd1, "LOSS", Brushes.White, 0, 0, "C", 12, 1, 1, "", "")
			' The loser is the other side, 1 - Win (Win = 0 gives team 1), and the LP index
			' selects that team's pitcher from its roster.
			WP = glGA(glData.RTSGame).Team(1 - Win).LP
			str2 = Trim(glPitchersDB(glGA(glData.RTSGame).Team(1 - Win).PitchRosterID(WP)).cName) & " " & Trim(glPitchersDB(glGA(glData.RTSGame).Team(1 - Win).PitchRosterID(WP)).sName)
			AddGridTB(tGrd1, str2, Brushes.White, 2, 0, "C", 12, 1, 1, "", "")

			Dim PitchID As Integer = glUIDDB(glPitchersDB(glGA(glData.RTSGame).Team(1 - Win).PitchRosterID(WP)).UID).PitchID
			str = ""
			If PitchID > 0 Then
				str = Format(glPStatsP(PitchID).Data(3, 0, 0))
				str = str & " - " & Format(glPStatsP(PitchID).Data(4, 0, 0))
			End If
			AddGridTB(tGrd1, str, Brushes.White, 3, 0, "C", 12, 1, 1, "", "")

			Dim PicFile As String = fGetPPic(glPitchersDB(glGA(glData.RTSGame).Team(1 - Win).PitchRosterID(WP)).UID, glGA(glData.RTSGame).Team(1 - Win).id)
			If PicFile <> "" Then
				Try
					Dim img As New Image()
					With img
						Dim PBM As New Imaging.BitmapImage(New Uri(PicFile))
						.Source = PBM
						.Margin = New Thickness(2)
						.Height = fs * 5
					End With
					Grid.SetRow(img, 1)
					tGrd1.Children.Add(img)
				Catch
					MsgBox("Picture file error: " & PicFile)
				End Try
			End If

			' The save card appears only when the winning team's sP index is positive, and it is
			' inserted between the LOSS and MVP cards.
			WP = glGA(glData.RTSGame).Team(Win).sP
			If WP > 0 Then
				tGrd1 = New Grid()
				stk.Children.Add(tGrd1)
				For i As Integer = 1 To 4
					tGrd1.RowDefinitions.Add(New RowDefinition())
				Next
				tGrd1.Margin = New Thickness(glSeasonW.ActualWidth * 0.02, 0, glSeasonW.ActualWidth * 0.02, 0)
				tGrd1.RowDefinitions(0).Height = New GridLength(fs)
				tGrd1.RowDefinitions(1).Height = New GridLength(fs * 5)
				tGrd1.RowDefinitions(2).Height = New GridLength(fs)
				tGrd1.RowDefinitions(3).Height = New GridLength(fs)

				AddGridTB(tGrd1, "SAVE", Brushes.White, 0, 0, "C", 12, 1, 1, "", "")
				str2 = Trim(glPitchersDB(glGA(glData.RTSGame).Team(Win).PitchRosterID(WP)).cName) & " " & Trim(glPitchersDB(glGA(glData.RTSGame).Team(Win).PitchRosterID(WP)).sName)
				AddGridTB(tGrd1, str2, Brushes.White, 2, 0, "C", 12, 1, 1, "", "")

				PitchID = glUIDDB(glPitchersDB(glGA(glData.RTSGame).Team(Win).PitchRosterID(WP)).UID).PitchID
				str = ""
				If PitchID > 0 Then
					' The save count reads "Save" when it equals exactly 1 and "Saves" otherwise,
					' including 0.
					If glPStatsP(PitchID).Data(10, 0, 0) = 1 Then
						str = Format(glPStatsP(PitchID).Data(10, 0, 0)) & " Save"
					Else
						str = Format(glPStatsP(PitchID).Data(10, 0, 0)) & " Saves"
					End If
				End If
				AddGridTB(tGrd1, str, Brushes.White, 3, 0, "C", 12, 1, 1, "", "")

				PicFile = fGetPPic(glPitchersDB(glGA(glData.RTSGame).Team(Win).PitchRosterID(WP)).UID, glGA(glData.RTSGame).Team(Win).id)
				If PicFile <> "" Then
					Try
						Dim img As New Image()
						With img
							Dim PBM As New Imaging.BitmapImage(New Uri(PicFile))
							.Source = PBM
							.Margin = New Thickness(2)
							.Height = fs * 5
						End With
						Grid.SetRow(img, 1)
						tGrd1.Children.Add(img)
					Catch
						MsgBox("Picture file error: " & PicFile)
					End Try
				End If
			End If
		End If


		' The MVP and that player's team come from the schedule entry for this game's id, not from
		' the game record. This card is built whether or not a winner was found.
		Dim iPlayer As Integer = glScheduleDB(glGA(glData.RTSGame).id).MVPTeam
		Dim iPID As Integer = glScheduleDB(glGA(glData.RTSGame).id).MVP

		tGrd1 = New Grid()
		stk.Children.Add(tGrd1)
		For i As Integer = 1 To 4
			tGrd1.RowDefinitions.Add(New RowDefinition())
		Next
		tGrd1.Margin = New Thickness(glSeasonW.ActualWidth * 0.02, 0, glSeasonW.ActualWidth * 0.02, 0)
		tGrd1.RowDefinitions(0).Height = New GridLength(fs)
		tGrd1.RowDefinitions(1).Height = New GridLength(fs * 5)
		tGrd1.RowDefinitions(2).Height = New GridLength(fs)
		tGrd1.RowDefinitions(3).Height = New GridLength(fs)

		AddGridTB(tGrd1, "MVP", Brushes.White, 0, 0, "C", 12, 1, 1, "", "")

		str2 = fGetFullName(iPID)
		AddGridTB(tGrd1, str2, Brushes.White, 2, 0, "C", 12, 1, 1, "", "")
		AddGridTB(tGrd1, fGetNameT(iPlayer, False), Brushes.White, 3, 0, "C", 12, 1, 1, "", "")

		Dim PicFile2 As String = fGetPPic(iPID, iPlayer)
		If PicFile2 <> "" Then
			Try
				Dim img As New Image()
				With img
					Dim PBM As New Imaging.BitmapImage(New Uri(PicFile2))
					.Source = PBM
					.Margin = New Thickness(2)
					.Height = fs * 5
				End With
				Grid.SetRow(img, 1)
				tGrd1.Children.Add(img)
			Catch
				MsgBox("Picture file error: " & PicFile2)
			End Try
		End If

		AddGridRow(MstrGrd, CInt(fs / 2))
		AddGridRow(MstrGrd, fs * 6)
		stk = New StackPanel()
		stk.Orientation = Orientation.Horizontal
		stk.HorizontalAlignment = HorizontalAlignment.Center
		Grid.SetRow(stk, 6)
		MstrGrd.Children.Add(stk)
		For i As Integer = 0 To 1
			Dim InjuryHdg As Boolean = True
			Dim grd_Inj As New Grid()
			' Each team's injury grid is 48% of the border width, so the two sit side by side
			' within it.
			grd_Inj.Width = glSeasonW.bdr_final.Width * 0.48
			AddGridRow(grd_Inj, fs)
			AddGridTB(grd_Inj, "Injury Report", Brushes.White, grd_Inj.RowDefinitions.Count - 1, 0, "LB", 12, 1, 1, "", "")
			' Index 0 of BatStats is skipped. Only batters whose Missed count is positive are
			' listed.
			For b As Integer = 1 To glGA(glData.RTSGame).Team(i).BatStats.Count - 1
				If glGA(glData.RTSGame).Team(i).BatStats(b).Missed > 0 Then
					Dim UID As Integer = glGA(glData.RTSGame).Team(i).BatStats(b).id
					' BatStats(b).id is a batting-roster index, which is turned into a UID through
					' glGame so fGetFullName receives a UID.
					UID = glGame(glData.RTSGame).glTeam(i).BatRoster(UID).UID

					Dim InjStr As String = fGetFullName(UID) & " Injured for " & Format(glGA(glData.RTSGame).Team(i).BatStats(b).Missed) & " game"
					' Pluralizes by count: Missed = 1 gives "1 game.", and 3 gives "3 games.".
					If glGA(glData.RTSGame).Team(i).BatStats(b).Missed > 1 Then
						InjStr = InjStr & "s."
					Else
						InjStr = InjStr & "."
					End If
					' The InjuryHdg flag adds the team-name row once, just before that team's
					' first injury line.
					If InjuryHdg Then
						AddGridRow(grd_Inj, fs)
						AddGridTB(grd_Inj, fGetNameT(glGA(glData.RTSGame).Team(i).id, False), Brushes.White, grd_Inj.RowDefinitions.Count - 1, 0, "LU", 12, 1, 1, "", "")
						InjuryHdg = False
					End If
					AddGridRow(grd_Inj, fs)
					AddGridTB(grd_Inj, InjStr, Brushes.White, grd_Inj.RowDefinitions.Count - 1, 0, "L", 11, 1, 1, "", "")
				End If
			Next
			' If the flag was never cleared, the team had no injuries, and the heading is followed
			' by "None.".
			If InjuryHdg Then
				AddGridRow(grd_Inj, fs)
				AddGridTB(grd_Inj, fGetNameT(glGA(glData.RTSGame).Team(i).id, False), Brushes.White, grd_Inj.RowDefinitions.Count - 1, 0, "LU", 12, 1, 1, "", "")
				AddGridRow(grd_Inj, fs)
				AddGridTB(grd_Inj, "None.", Brushes.White, grd_Inj.RowDefinitions.Count - 1, 0, "L", 12, 1, 1, "", "")
			End If
			stk.Children.Add(grd_Inj)
		Next

		' Assigning Child discards whatever a previous call placed in the border.
		bdr.Child = MstrGrd

		' The field canvas is collapsed, not hidden, so it gives up its layout space while the
		' summary and the icon stack are shown.
		glSeasonW.cnvField.Visibility = Visibility.Collapsed
		glSeasonW.bdr_final.Visibility = Visibility.Visible
		glSeasonW.stk_Icon2.Visibility = Visibility.Visible
		glSeasonW.img_AC.Visibility = Visibility.Hidden
	End Sub

End Module
