''' <summary>
''' Resolves infield results from chart column 4 for the current game, glGame(glData.RTSGame), which
''' every routine here reads and writes. Column4IN builds a three-character base occupancy string,
''' finds the lead runner, and passes both to a handler chosen by the range that pitch.Result falls
''' in. The handlers run in passes keyed on pitch.HaveReRolled (and, for 12-16, the double and
''' triple reroll flags). A first pass shows chart text and may request another die through
''' NeedReRoll, ReRollTeam and ReRollString_New or set CBOption. A later pass compares
''' Dice.FielderDie with a speed or defense value and records outs and base results in ThisPBP
''' before calling CopyBaseAnim.
''' </summary>
Module Engine_Column_4_IN

	''' <summary>
	''' COLUMN 4 INFIELD
	''' </summary>
	<System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")> _
	Public Sub Column4IN()
		' Character n is "1" when base n is occupied, so runners on first and third give "101";
		' handlers compare the whole string or add single characters with Val.
		Dim strBaseString As String = "000"
		Dim lngLead As Integer = fGetLeadRunner()
		If glGame(glData.RTSGame).Bases(1) > 0 Then Mid(strBaseString, 1, 1) = "1"
		If glGame(glData.RTSGame).Bases(2) > 0 Then Mid(strBaseString, 2, 1) = "1"
		If glGame(glData.RTSGame).Bases(3) > 0 Then Mid(strBaseString, 3, 1) = "1"
		' Results 9-11 and 17-25 go straight to SingleOffGlove, each range with its own pair of
		' flags; a result outside 2-30 only prints a debug message and records nothing.
		Select Case glGame(glData.RTSGame).pitch.Result
			Case 2 To 6 : Col4IN_2_6(strBaseString, lngLead)
			Case 7 To 8 : Col4IN_7_8(strBaseString, lngLead)
			Case 9 To 11 : glGame(glData.RTSGame).ChartBookBefore = "2-6- GROUND OUT - POSSIBLE DOUBLE PLAY" : SingleOffGlove("9-11", False, False)
			Case 12 To 16 : Col4IN_12_16(strBaseString, lngLead)
			Case 17 To 19 : SingleOffGlove("17-19", False, False)
			Case 20 To 22 : SingleOffGlove("20-22", True, False)
			Case 23 To 25 : SingleOffGlove("23-25", False, True)
			Case 26 To 30 : Col4IN_26_30()
			Case Else : Debug.Print("Col 4 Error")
		End Select
	End Sub

	''' <summary>
	''' Ground out on 2-6: the first pass settles the play unless the bases are loaded with a slow
	''' runner on third, which needs a second pass.
	''' </summary>
	Public Sub Col4IN_2_6(BaseString As String, Lead As Integer)
		glGame(glData.RTSGame).ThisPBP.Result = 6
		If glGame(glData.RTSGame).pitch.HaveReRolled = False Then
			glGame(glData.RTSGame).ChartBookAfter = "7-11- GROUND OUT/SINGLE"
			' With first base empty there is no force, so the batter is out at first and runners
			' on second and third hold.
			If glGame(glData.RTSGame).Bases(1) = 0 Then
				ShowChartBook("General", "StandardGO", False, False)
				glGame(glData.RTSGame).ThisPBP.BaseResult(0) = 1
				glGame(glData.RTSGame).ThisPBP.Fielder(2) = 3
				glGame(glData.RTSGame).ThisPBP.Out(2) = 1
				' Counts runners on second and third, so "011" gives 2 and shows 262Hold; a count
				' of 0 adds no hold text.
				Dim GroundOutRun As Integer = Val(Mid(BaseString, 2, 1))
				GroundOutRun += Val(Mid(BaseString, 3, 1))
				If GroundOutRun = 1 Then
					ShowChartBook("Column4IN", "261Hold", False, False)
				ElseIf GroundOutRun = 2 Then
					ShowChartBook("Column4IN", "262Hold", False, False)
				End If
			ElseIf BaseString = "111" Then
				ShowChartBook("Column4IN", "26BL", False, False)
				glGame(glData.RTSGame).ThisPBP.Fielder(2) = 2
				glGame(glData.RTSGame).ThisPBP.Out(2) = 1
				glGame(glData.RTSGame).ThisPBP.BaseResult(3) = 4
				' With the bases loaded, a runner on third slower than 4 and fewer than two outs,
				' the batter is not recorded yet; the batting team gets a reroll (NeedReRoll 3)
				' and the second pass decides whether the batter is doubled up.
				If fGetRunner(3).Speed < 4 And glGame(glData.RTSGame).Outs < 2 Then
					ShowChartBook("Column4IN", "26BLS", False, False)
					glGame(glData.RTSGame).pitch.NeedReRoll = 3
					glGame(glData.RTSGame).pitch.ReRollTeam = glGame(glData.RTSGame).Bat
					glGame(glData.RTSGame).ReRollString_New = "Def:DP:Safe"
				Else
					glGame(glData.RTSGame).ThisPBP.BaseResult(0) = 5
					' After the force at home, the other runners move up one base only when there
					' are fewer than two outs.
					If glGame(glData.RTSGame).Outs < 2 Then
						AdvanceRunnersChartBook(1)
						CopyBaseAnim(True)
					End If
				End If
			Else
				If glGame(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).Infield(4) = 1 And glGame(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).Infield(6) = 1 And glGame(glData.RTSGame).Bases(1) > 0 And glGame(glData.RTSGame).Outs < 2 Then
					ShowChartBook("Column4IN", "26HW", False, False)
				Else
					ShowChartBook("Column4IN", "26", False, False)
				End If
				If glGame(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).Infield(4) = 1 And glGame(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).Infield(6) = 1 And glGame(glData.RTSGame).Bases(1) > 0 And glGame(glData.RTSGame).Outs < 2 Then
					glGame(glData.RTSGame).pitch.CBOption = 88
				ElseIf BaseString = "000" Then
					glGame(glData.RTSGame).ThisPBP.Fielder(2) = 3
					glGame(glData.RTSGame).ThisPBP.Out(2) = 1
					glGame(glData.RTSGame).ThisPBP.BaseResult(0) = 1
				Else
					' The lead runner is forced out; the recording fielder depends on the lead
					' base: 6 or 4 for first (6 when Fielder(1) is 3 or 4), 5 for second, 2 for
					' third.
					Select Case Lead
						Case 1 : If glGame(glData.RTSGame).ThisPBP.Fielder(1) = 4 Or glGame(glData.RTSGame).ThisPBP.Fielder(1) = 3 Then glGame(glData.RTSGame).ThisPBP.Fielder(2) = 6 Else glGame(glData.RTSGame).ThisPBP.Fielder(2) = 4
						Case 2 : glGame(glData.RTSGame).ThisPBP.Fielder(2) = 5
						Case 3 : glGame(glData.RTSGame).ThisPBP.Fielder(2) = 2
					End Select
					glGame(glData.RTSGame).ThisPBP.Out(2) = 1
					' BaseResult(Lead) gets Lead + 1, e.g. 3 for a lead runner on second, while
					' the batter reaches with 5.
					glGame(glData.RTSGame).ThisPBP.BaseResult(Lead) = Lead + 1
					glGame(glData.RTSGame).ThisPBP.BaseResult(0) = 5
					If glGame(glData.RTSGame).Outs < 2 Then AdvanceRunnersChartBook(1)
					CopyBaseAnim(True)
				End If
			End If
		End If
		' Second pass after the batting team's reroll: a die above the batter's speed puts the
		' batter out at first as the second recorded out, and the other runners advance only when
		' there were no outs.
		If glGame(glData.RTSGame).pitch.HaveReRolled = True Then
			glGame(glData.RTSGame).pitch.NeedReRoll = 0
			If glGame(glData.RTSGame).Dice.FielderDie > fGetBatterSpeed() Then
				ShowChartBook("Column4IN", "26BLSO", False, False)
				glGame(glData.RTSGame).ThisPBP.Fielder(3) = 3
				glGame(glData.RTSGame).ThisPBP.Out(3) = 1
				glGame(glData.RTSGame).ThisPBP.BaseResult(0) = 1
				If glGame(glData.RTSGame).Outs = 0 Then
					AdvanceRunnersChartBook(1)
					CopyBaseAnim(False)
				End If
			Else
				ShowChartBook("Column4IN", "26BLSS", False, False)
				glGame(glData.RTSGame).ThisPBP.BaseResult(0) = 5
				If glGame(glData.RTSGame).Outs < 2 Then AdvanceRunnersChartBook(1)
				CopyBaseAnim(True)
			End If
		End If
	End Sub

	''' <summary>
	''' Ground out on 7-8: with nobody on, the batter is simply out; with runners, CBOption 7 is set
	''' and a later pass settles the lead runner.
	''' </summary>
	Public Sub Col4IN_7_8(BaseString As String, Lead As Integer)
		glGame(glData.RTSGame).ThisPBP.Result = 6
		glGame(glData.RTSGame).ReRollString_New = ""
		If glGame(glData.RTSGame).pitch.HaveReRolled = False Then
			glGame(glData.RTSGame).ChartBookBefore = "2-6- GROUND OUT - POSSIBLE DOUBLE PLAY"
			ShowChartBook("Column4IN", "711", False, False)
			If BaseString <> "000" Then
				glGame(glData.RTSGame).pitch.CBOption = 7
			Else
				' Fielder(2) becomes 1 when Fielder(1) is 3, otherwise 3.
				If glGame(glData.RTSGame).ThisPBP.Fielder(1) = 3 Then glGame(glData.RTSGame).ThisPBP.Fielder(2) = 1 Else glGame(glData.RTSGame).ThisPBP.Fielder(2) = 3
				glGame(glData.RTSGame).ThisPBP.Out(2) = 1
				glGame(glData.RTSGame).ThisPBP.BaseResult(0) = 1
			End If
		End If
		If glGame(glData.RTSGame).pitch.HaveReRolled = True Then
			glGame(glData.RTSGame).pitch.NeedReRoll = 0
			' The die is compared with the lead runner's speed: a higher die retires the lead
			' runner; otherwise every runner and the batter advance one base and Result becomes
			' 18, with no check on outs.
			If glGame(glData.RTSGame).Dice.FielderDie > fGetRunner(Lead).Speed Then
				ShowChartBook("Column4IN", "711OPTO", False, False)
				Select Case Lead
					Case 1 : If glGame(glData.RTSGame).ThisPBP.Fielder(1) = 3 Or glGame(glData.RTSGame).ThisPBP.Fielder(1) = 4 Then glGame(glData.RTSGame).ThisPBP.Fielder(2) = 6 Else glGame(glData.RTSGame).ThisPBP.Fielder(2) = 4
					Case 2 : glGame(glData.RTSGame).ThisPBP.Fielder(2) = 5
					Case 3 : glGame(glData.RTSGame).ThisPBP.Fielder(2) = 2
				End Select
				glGame(glData.RTSGame).ThisPBP.Out(2) = 1
				glGame(glData.RTSGame).ThisPBP.BaseResult(Lead) = Lead + 1
				glGame(glData.RTSGame).ThisPBP.BaseResult(0) = 5
				If glGame(glData.RTSGame).Outs < 2 Then AdvanceRunnersChartBook(1)
				CopyBaseAnim(True)
			Else
				ShowChartBook("Column4IN", "711OPTS", False, False)
				AdvanceRunnersChartBook(1)
				glGame(glData.RTSGame).ThisPBP.BaseResult(0) = 5
				glGame(glData.RTSGame).ThisPBP.Result = 18
				CopyBaseAnim(True)
			End If
		End If
	End Sub

	''' <summary>
	''' Variant of Col4IN_12_16 that runs its error check through SetERAError and SetERAErrorYES and
	''' needs one more reroll before the lead-runner stage.
	''' </summary>
	Public Sub Col4IN_12_16ERA(BaseString As String, Lead As Integer)
		glGame(glData.RTSGame).ThisPBP.Result = 6
		If glGame(glData.RTSGame).pitch.HaveReRolled = False Then
			ShowChartBook("Column4IN", "1216", False, False)
			SetERAError()
		End If
		Dim bnoShow As Boolean = False
		If glGame(glData.RTSGame).pitch.HaveReRolled And glGame(glData.RTSGame).pitch.HaveDoubleReRolled = False Then
			glGame(glData.RTSGame).pitch.NeedReRoll = 0
			If glGame(glData.RTSGame).Dice.FielderDie > 4 Then
				ShowChartBook("Column4IN", "1216NE1923", False, False)
				glGame(glData.RTSGame).pitch.HaveDoubleReRolled = True
				bnoShow = True
			Else
				SetERAErrorYES()
			End If
		End If
		If glGame(glData.RTSGame).pitch.HaveReRolled And glGame(glData.RTSGame).pitch.HaveDoubleReRolled And glGame(glData.RTSGame).pitch.HaveTripleReRolled = False Then Col4IN_12_16_Sub1(BaseString, Lead, bnoShow)
		If glGame(glData.RTSGame).pitch.HaveTripleReRolled Then Col4in_12_16_Sub2(BaseString, Lead)
	End Sub

	''' <summary>
	''' Three passes: the first runs StandardError with glComm.DR set to "12-16", the second decides
	''' error or not in Col4IN_12_16_Sub1, the third settles the lead runner in Col4in_12_16_Sub2.
	''' </summary>
	Public Sub Col4IN_12_16(BaseString As String, Lead As Integer)
		glGame(glData.RTSGame).ThisPBP.Result = 6
		If glGame(glData.RTSGame).pitch.HaveReRolled = False Then
			glComm.DR = "12-16"
			StandardError(False)
		End If
		If glGame(glData.RTSGame).pitch.HaveReRolled And glGame(glData.RTSGame).pitch.HaveDoubleReRolled = False Then Col4IN_12_16_Sub1(BaseString, Lead, False)
		If glGame(glData.RTSGame).pitch.HaveDoubleReRolled Then Col4in_12_16_Sub2(BaseString, Lead)
	End Sub

	Public Sub Col4IN_12_16_Sub1(BaseString As String, Lead As Integer, bnoShow As Boolean)
		glGame(glData.RTSGame).pitch.NeedReRoll = 0
		If glGame(glData.RTSGame).pitch.err Then
			glGame(glData.RTSGame).ThisPBP.Result = 11
			' On an error with the bases empty and two outs, and fSingleWins(False) false, the
			' batter takes second (BaseResult(0) 6) and runners move two bases; otherwise everyone
			' moves one base.
			If BaseString = "000" And glGame(glData.RTSGame).Outs = 2 And fSingleWins(False) = False Then
				ShowChartBook("General", "ErrorYes2", False, False)
				AdvanceRunnersChartBook(2)
				glGame(glData.RTSGame).ThisPBP.BaseResult(0) = 6
			Else
				ShowChartBook("General", "ErrorYes", False, False)
				AdvanceRunnersChartBook(1)
				glGame(glData.RTSGame).ThisPBP.BaseResult(0) = 5
			End If
			CopyBaseAnim(True)
		Else
			If bnoShow = False Then ShowChartBook("General", "ErrorNo", False, False)
			glGame(glData.RTSGame).ReRollString_New = ""
			' Without an error, runners on base hand the choice to RunnerOrBatter; with none, the
			' batter is out at first, using the fielder rule from Col4IN_7_8.
			If BaseString <> "000" Then
				RunnerOrBatter()
			Else
				If glGame(glData.RTSGame).ThisPBP.Fielder(1) = 3 Then glGame(glData.RTSGame).ThisPBP.Fielder(2) = 1 Else glGame(glData.RTSGame).ThisPBP.Fielder(2) = 3
				glGame(glData.RTSGame).ThisPBP.Out(2) = 1
				glGame(glData.RTSGame).ThisPBP.BaseResult(0) = 1
			End If
		End If
	End Sub

	''' <summary>
	''' Same lead-runner test as the second pass of Col4IN_7_8, except CopyBaseAnim(True) is called
	''' once after either branch.
	''' </summary>
	Public Sub Col4in_12_16_Sub2(BaseString As String, Lead As Integer)
		glGame(glData.RTSGame).pitch.NeedReRoll = 0
		If glGame(glData.RTSGame).Dice.FielderDie > fGetRunner(Lead).Speed Then
			ShowChartBook("Column4IN", "711OPTO", False, False)
			Select Case Lead
				Case 1 : If glGame(glData.RTSGame).ThisPBP.Fielder(1) = 3 Or glGame(glData.RTSGame).ThisPBP.Fielder(1) = 4 Then glGame(glData.RTSGame).ThisPBP.Fielder(2) = 6 Else glGame(glData.RTSGame).ThisPBP.Fielder(2) = 4
				Case 2 : glGame(glData.RTSGame).ThisPBP.Fielder(2) = 5
				Case 3 : glGame(glData.RTSGame).ThisPBP.Fielder(2) = 2
			End Select
			glGame(glData.RTSGame).ThisPBP.Out(2) = 1
			glGame(glData.RTSGame).ThisPBP.BaseResult(Lead) = Lead + 1
			glGame(glData.RTSGame).ThisPBP.BaseResult(0) = 5
			If glGame(glData.RTSGame).Outs < 2 Then AdvanceRunnersChartBook(1)
		Else
			ShowChartBook("Column4IN", "711OPTS", False, False)
			AdvanceRunnersChartBook(1)
			glGame(glData.RTSGame).ThisPBP.BaseResult(0) = 5
			glGame(glData.RTSGame).ThisPBP.Result = 18
		End If
		CopyBaseAnim(True)
	End Sub

	''' <summary>
	''' 26-30: the first pass gives the fielding team a reroll (NeedReRoll 7); the second compares
	''' the die with the defense rating of Fielder(1).
	''' </summary>
	Public Sub Col4IN_26_30()
		If glGame(glData.RTSGame).pitch.HaveReRolled = False Then
			ShowChartBook("Column4IN", "2630", False, False)
			glGame(glData.RTSGame).pitch.NeedReRoll = 7
			glGame(glData.RTSGame).pitch.ReRollTeam = 1 - glGame(glData.RTSGame).Bat
			glGame(glData.RTSGame).ReRollString_New = "Def:OUT:Double"
		End If
		If glGame(glData.RTSGame).pitch.HaveReRolled = True Then
			glGame(glData.RTSGame).pitch.NeedReRoll = 0
			If glGame(glData.RTSGame).Dice.FielderDie > fGetFielderDef(glGame(glData.RTSGame).ThisPBP.Fielder(1)) Then
				glGame(glData.RTSGame).ThisPBP.Result = 6
				' Bases loaded: the out is a force at home; with fewer than two outs, runners from
				' second and first get 7 and 6 and the batter 5.
				If glGame(glData.RTSGame).Bases(1) > 0 And glGame(glData.RTSGame).Bases(2) > 0 And glGame(glData.RTSGame).Bases(3) > 0 Then
					ShowChartBook("Column4IN", "2630BLO", False, False)
					glGame(glData.RTSGame).ThisPBP.Fielder(2) = 2
					glGame(glData.RTSGame).ThisPBP.Out(2) = 1
					glGame(glData.RTSGame).ThisPBP.BaseResult(3) = 4
					If glGame(glData.RTSGame).Outs < 2 Then
						glGame(glData.RTSGame).ThisPBP.BaseResult(2) = 7
						glGame(glData.RTSGame).ThisPBP.BaseResult(1) = 6
						glGame(glData.RTSGame).ThisPBP.BaseResult(0) = 5
					End If
					CopyBaseAnim(True)
				Else
					ShowChartBook("Column4IN", "2630O", False, False)
					glGame(glData.RTSGame).ThisPBP.Fielder(2) = 3
					glGame(glData.RTSGame).ThisPBP.Out(2) = 1
					glGame(glData.RTSGame).ThisPBP.BaseResult(0) = 1
					If glGame(glData.RTSGame).Outs < 2 Then
						' Batter out at first; with fewer than two outs, a runner on second gets 7
						' only when third is empty, and a runner on first gets 6.
						If glGame(glData.RTSGame).Bases(3) = 0 And glGame(glData.RTSGame).Bases(2) > 0 Then glGame(glData.RTSGame).ThisPBP.BaseResult(2) = 7
						If glGame(glData.RTSGame).Bases(1) > 0 Then glGame(glData.RTSGame).ThisPBP.BaseResult(1) = 6
					End If
					CopyBaseAnim(False)
				End If
			Else
				' A die not above the defense rating is a hit: Hit(1, 0) when fSingleWins(False)
				' is true, else Hit(2, 1).
				If fSingleWins(False) Then
					ShowChartBook("Column4IN", "2630GWS", False, False)
					Hit(1, 0)
					CopyBaseAnim(True)
				Else
					ShowChartBook("Column4IN", "2630S", False, False)
					Hit(2, 1)
					CopyBaseAnim(True)
				End If
			End If
		End If
	End Sub

End Module
