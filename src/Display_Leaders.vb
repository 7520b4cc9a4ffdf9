' Builds the season window's statistical leaders page: a menu of batting and pitching views per
' conference with a Top 10 toggle, and a grid of small leader panels, one per statistic. The
' shared mShowWhat selects the view and mTop10 the panel length. Each entry point changes one of
' them, then calls SetLeadersHeader before ShowLeaders, so the menu highlight matches the panels.
' ShowLeaders fills the shared stats arrays through GetBatStats or GetPitchStats. It then re-sorts
' them once per statistic and reads the leaders from glSplitStatsSort.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports System.Windows.Media
Imports System.Windows.Media.Imaging

Module Display_Leaders
    ''' <summary>
    ''' Selected view: odd values are batting and even values pitching, with (mShowWhat - 1) / 2
    ''' rounded down giving the conference index, so 1 and 2 are the index-0 views and 3 and 4 are
    ''' index 1.
    ''' </summary>
    Public mShowWhat As Integer
    ''' <summary>
    ''' When True each panel lists ten leaders in a plain list; when False it shows five, with the
    ''' first featured alongside a picture.
    ''' </summary>
    Public mTop10 As Boolean
    ''' <summary>
    ''' Opens the page on the index-0 batting view with five leaders per panel.
    ''' </summary>
    Public Sub DisplayLeaders()

        mTop10 = False

        SetBlankBackground()

        'display blank screen

        mShowWhat = 1

        SetLeadersHeader()

        ShowLeaders()

	End Sub
    Public Sub SetLeadersHeader()

        With glSeasonW
            .lblLeadersName.FontSize = GetFontSize(20, False)
            .lblLeadersName.Content = glYear & " Statistical Leaders"

        End With

        SetBlankBackground()

		Dim NewPosition, newposition2, OldPosition As Point
		OldPosition = New Point
		OldPosition.X = 0
		OldPosition.Y = 0
		NewPosition = New Point
		NewPosition.X = 1
		NewPosition.Y = 0
		SetHeader(glSeasonW.bdrLeaders, glSeasonW.imgLeadersLogo)

        ' Menu tags are i * 2 + j, the same numbering as mShowWhat, so the entry whose tag equals
        ' the current view is drawn with inverted colours. Index 0 gets plain Batting/Pitching
        ' labels; other conferences get named entries only when glConfDB holds at least three
        ' records, so with two records only the index-0 pair appears.
        With glSeasonW
			.stk_Leaders_menu.Height = .ActualHeight / 40
			.stk_Leaders_menu.Children.Clear()
			For i As Integer = 0 To glConfDB.Count - 1
				For j As Integer = 1 To 2

					Dim nfor, nback As Brush
					nback = Brushes.White
					nfor = New SolidColorBrush(glColours.Background)

					Dim bfor As Brush
					bfor = New SolidColorBrush(glColours.Background)

					If mShowWhat = i * 2 + j Then nback = New SolidColorBrush(glColours.Background) : nfor = Brushes.White

					If i = 0 Then
						If j = 1 Then
							.stk_Leaders_menu.Children.Add(MenuBorder(Format(i) * 2 + 1, "Batting", bfor, nfor, nback, "LBM", 0))
						Else
							.stk_Leaders_menu.Children.Add(MenuBorder(Format(i) * 2 + 2, "Pitching", bfor, nfor, nback, "LBM", 0))
						End If
					Else
						If glConfDB.Count - 1 > 1 Then
							If j = 1 Then
								.stk_Leaders_menu.Children.Add(MenuBorder(Format(i) * 2 + 1, glConfDB(i).sName + " Batting", bfor, nfor, nback, "LBM", 0))
							Else
								.stk_Leaders_menu.Children.Add(MenuBorder(Format(i) * 2 + 2, glConfDB(i).sName + " Pitching", bfor, nfor, nback, "LBM", 0))
							End If
						End If
					End If
				Next
			Next
			' The Top 10 button is appended after all view entries and reflects the current mTop10
			' state.
			.stk_Leaders_menu.Children.Add(AddButton("Top 10", "Top10", 53, 0, 0, True, mTop10, False, False, 1, False, 0, 1, False, False, False))
		End With

    End Sub
    Public Sub LeaderTop10()

        ' Flips between ten-leader lists and five-leader panels, then redraws both the menu and
        ' the panels.
        mTop10 = Not mTop10
        SetLeadersHeader()
        ShowLeaders()

	End Sub
    Public Sub LeadersMenuMain_Click(sender As Object, e As System.Windows.Input.MouseButtonEventArgs)

		e.Handled = True
		' The clicked menu entry's Tag holds its view number; the wait cursor covers the whole
		' rebuild and is cleared after it.
		mShowWhat = Val(CType(sender, FrameworkElement).Tag)
        Mouse.OverrideCursor = Cursors.Wait

		SetLeadersHeader()

		ShowLeaders()

		Mouse.OverrideCursor = Nothing

	End Sub
    Public Sub ShowLeaders()

		Dim sHead(), sData(), sSort, sDecimal As String
		Dim lStart As Integer = 1
		Dim lEnd As Integer = 2
		Dim lRow As Integer = -1
		Dim lCol As Integer = 4
		Dim lOps As Integer = 1

		glSeasonW.sb_Leaders.ScrollToTop()

		With glSeasonW.g_Leaders
			.RowDefinitions.Clear()
			.ColumnDefinitions.Clear()
			.Children.Clear()
			.Background = Brushes.Transparent
			For col As Integer = 0 To 4
				.ColumnDefinitions.Add(New ColumnDefinition)
			Next
			.Margin = New Thickness(5)
		End With

		glRep = New c_Rep
		' Conference index for the report, e.g. view 4 gives Floor(3 / 2) = 1.
		glRep.TeamF = Math.Floor((mShowWhat - 1) / 2)

		' Even views are pitching views; any other value is treated as batting.
		Select Case mShowWhat Mod 2
			Case 0
				lOps = 2
				GetPitchStats()
				lStart = 3
				lEnd = 4
			Case Else
				GetBatStats()
		End Select

		' Batting views run passes 1 and 2, pitching views passes 3 and 4. lCol and lRow carry
		' across both passes, so panels keep filling five-wide rows.
		For pass As Integer = lStart To lEnd
			' Each pass sets parallel strings per heading: sSort holds two-digit Data column
			' numbers and sDecimal one format digit. For pass 1 heading 0, Mid gives "15", so the
			' panel sorts on Data(15), and digit 1 picks "#.000". Only as many pairs as headings
			' are read, so the trailing zeros in passes 2 and 4 go unused.
			Select Case pass
				Case 1
					sHead = Split("BATTING AVG*ON BASE %*SLUGGING %*ON BASE PLUS SLUGGING*GAMES*AT BATS*PLATE APPEARANCES*RUNS*TOTAL BASES*HITS*DOUBLES*TRIPLES*HOME RUNS*RUNS BATTED IN*RUNS CREATED", "*")
					sData = Split("AVG*OBP*SLG*OPS*G*AB*PA*RUNS*TB*HITS*2B*3B*HR*RBI*RC", "*")
					sSort = "151617240304250518060708091027"
					sDecimal = "111100000000000"
				Case 2
					sHead = Split("STRIKEOUTS*WALKS*STOLEN BASES*CAUGHT STEALING*HIT BY PITCH*SAC HITS*SAC FLIES*INTENTIONAL WALKS*GIDP*OUTS", "*")
					sData = Split("K*BB*SB*CS*HBP*SAC*SF*IBB*GDP*OUTS*****", "*")
					sSort = "141311122219202123260000000000"
					sDecimal = "000000000000000"
				Case 3
					sHead = Split("ERA*WINS*WON-LOSS%*WHIP*HITS/9 INN*WALKS/9 INN*K/9 INN*GAMES*SAVES*INNINGS PITCHED*STRIKEOUTS*GAMES STARTED*COMPLETE GAMES*SHUTOUTS*BATTERS FACED", "*")
					sData = Split("ERA*W*W-L%*WHIP*H/9*BB/9*K/9*G*SV*IP*K*GS*CG*SHO*BF", "*")
					sSort = "220331232930270510111806080921"
					sDecimal = "201222200300000"
				Case 4
					sHead = Split("HOME RUNS*WALKS*HITS*SO TO WALK*LOSSES*EARNED RUNS*WILD PITCHES*HIT BATSMEN*GAMES FINISHED*QUALITY STARTS*HOLDS*BLOWN SAVES", "*")
					sData = Split("HR*W*H*K/W*L*ER*WP*HBP*GF*QS*Hld*BS", "*")
					sSort = "151612260414201907323433000000"
					sDecimal = "000200000000000"
			End Select
			For i As Integer = 0 To UBound(sHead)
				' Every statistic re-sorts the whole stats set on its own column before its panel
				' is drawn.
				glRep.Sort = Val(Mid(sSort, 1 + i * 2, 2))
				If glRep.Sort = 32 Then glRep.Sort = 32

				Select Case mShowWhat Mod 2
					Case 0
						SortPitchStats(0, False)
					Case Else
						SortBatStats(0, False)
				End Select

				Dim mGrid As Grid
				Dim newBorder As Border
				Dim sForm As String = ""

				Select Case Val(Mid(sDecimal, i + 1, 1))
					Case 1
						sForm = "#.000"
					Case 2
						sForm = "0.00"
					Case 3
						sForm = "##0.0"
					Case Else
						sForm = "#,##0"
				End Select

				' lCol starts at 4, so the first panel wraps to column 0 of a new row 0; each
				' fifth panel after that adds another row.
				lCol += 1
				If lCol = 5 Then
					lCol = 0
					lRow += 1
					glSeasonW.g_Leaders.RowDefinitions.Add(New RowDefinition)
				End If

				' Row count matches the mode: a header plus ten list rows, or a header plus the
				' featured block (rows 1-4) and four list rows (5-8).
				mGrid = New Grid
				If mTop10 Then
					SetGrid(mGrid, 11, 5, glSeasonW.ActualHeight / 35, "22132")
				Else
					SetGrid(mGrid, 9, 5, glSeasonW.ActualHeight / 35, "22132")
				End If
				mGrid.Margin = New Thickness(5)

				newBorder = New Border
				newBorder.Margin = New Thickness(2)
				newBorder.BorderBrush = New SolidColorBrush(glColours.Background)
				newBorder.BorderThickness = New Thickness(1)
				newBorder.Background = New SolidColorBrush(Colors.Black)
				newBorder.Background.Opacity = 0.1
				newBorder.Child = mGrid
				Grid.SetRow(newBorder, lRow)
				Grid.SetColumn(newBorder, lCol)
				glSeasonW.g_Leaders.Children.Add(newBorder)

				AddGridTB(mGrid, sHead(i), Brushes.Black, 0, 0, "CB", 14, 1, 5, "", "")

				' Index 0 of the sort array is not read; leaders start at index 1, and Math.Min
				' caps the list when fewer players are present.
				If UBound(glSplitStatsSort) > 0 Then
					If mTop10 Then
						For j As Integer = 1 To Math.Min(10, UBound(glSplitStatsSort))
							Dim UID As Integer
							Dim ws As Single
							' Data(1) holds the player's UID.
							UID = glSplitStats(glSplitStatsSort(j)).Data(1)
							ws = glSplitStats(glSplitStatsSort(j)).Data(glRep.Sort)
							' Pitching column 11 feeds the INNINGS PITCHED panel of pass 3; its
							' stored value is divided by 3 before the "##0.0" format is applied.
							If (glRep.Sort = 11) And (lOps = 2) Then ws = ws / 3
							' The tag is "12:" plus the UID zero-padded to four digits, e.g. UID
							' 57 gives "12:0057".
							AddGridTB(mGrid, fGetName(UID), Brushes.Black, j, 0, "LZ", 11, 1, 3, "12:" + Right("0000" & Format(UID), 4), "")
							AddGridTB(mGrid, Format(ws, sForm), Brushes.Black, j, 4, "R", 11, 1, 1, "", "")
							AddGridTB(mGrid, fGetTeamString(UID, lOps), Brushes.Black, j, 3, "C", 11, 1, 1, "", "")
						Next
					Else
						For j As Integer = 1 To Math.Min(5, UBound(glSplitStatsSort))
							Dim UID As Integer
							Dim ws As Single
							UID = glSplitStats(glSplitStatsSort(j)).Data(1)
							ws = glSplitStats(glSplitStatsSort(j)).Data(glRep.Sort)
							If (glRep.Sort = 11) And (lOps = 2) Then ws = ws / 3
							If j = 1 Then
								AddGridTB(mGrid, fGetName(UID), Brushes.Black, 1, 2, "CBZ", 16, 1, 3, "12:" + Right("0000" & Format(UID), 4), "")
								AddGridTB(mGrid, fGetTeamString(UID, lOps), Brushes.Black, 2, 2, "CB", 11, 1, 3, "", "")
								AddGridTB(mGrid, Format(ws, sForm), Brushes.Black, 3, 2, "CB", 24, 2, 3, "", "")
								Dim thisT As Integer = 0
								' Takes the team from the highest slot, 5 down to 0, that holds a
								' positive team number, using batting or pitching slots per the
								' view; if none is positive, thisT stays 0.
								For k As Integer = 5 To 0 Step -1
									If lOps = 1 Then
										thisT = glUIDDB(UID).TeamBT(k)
									Else
										thisT = glUIDDB(UID).TeamPT(k)
									End If
									If thisT > 0 Then Exit For
								Next
								Dim fFile As String = fGetPPic(UID, thisT)

								' An empty path means no picture; a path that fails to load
								' reports the file and leaves the panel without an image.
								If Not fFile = "" Then
									Try
										Dim oPic As New Image
										With oPic
											.Source = New BitmapImage(New Uri(fFile))
											.Margin = New Thickness(2)
											.HorizontalAlignment = Windows.HorizontalAlignment.Left
										End With

										Grid.SetRow(oPic, 1)
										Grid.SetRowSpan(oPic, 4)
										Grid.SetColumnSpan(oPic, 2)
										mGrid.Children.Add(oPic)
									Catch
										MsgBox("Picture file error: " & fFile)
									End Try
								End If
							Else
								' Runners-up fill rows 5 to 8 (3 + j for j = 2 to 5), below the
								' featured block.
								AddGridTB(mGrid, fGetName(UID), Brushes.Black, 3 + j, 0, "LZ", 11, 1, 3, "12:" + Right("0000" & Format(UID), 4), "")
								AddGridTB(mGrid, Format(ws, sForm), Brushes.Black, 3 + j, 4, "R", 11, 1, 1, "", "")
								AddGridTB(mGrid, fGetTeamString(UID, lOps), Brushes.Black, 3 + j, 3, "C", 11, 1, 1, "", "")
							End If
						Next
					End If
				End If
			Next
		Next

	End Sub
End Module
