' Decides whether a game may be called early, and sets or reads the loss-of-command flag for the
' current pitcher. In chartbook mode, RollCalledDoubles calls the game outright when the home side
' bats. Otherwise it calls the game only when fOfficialEnd passes and two dice from
' fGetInternetDie match. A called game stores the inning, plus 100 if the home side is batting,
' and sets Over. The loss-of-command routines all address the pitcher of the fielding side, 1 -
' Bat, through PitcherUp.
Option Explicit On

Module Engine_RP

	Public Sub RollCalledDoubles()

		Dim xDie(1) As Integer

		If glSeasonOptions.Chartbook Then
			If glGame(glData.RTSGame).Bat = 1 Then
				' For example, inning 7 with the home side batting stores 107, and the same inning
				' with the guest batting would store 7.
				glGA(glData.RTSGame).Called = glGA(glData.RTSGame).inn_2020 + (glGame(glData.RTSGame).Bat * 100)
				glGA(glData.RTSGame).Over = True
			End If
		Else
			If fOfficialEnd() = True Then
				xDie(0) = fGetInternetDie()
				xDie(1) = fGetInternetDie()
				If xDie(0) = xDie(1) Then
                    Anim_Comm.ShowChartBook("RarePlay100", "02CalledLater", False, False)
                    glGA(glData.RTSGame).Called = glGA(glData.RTSGame).inn_2020 + (glGame(glData.RTSGame).Bat * 100)
					glGA(glData.RTSGame).Over = True
				End If
			End If

		End If

	End Sub
	Public Function fOfficialEnd() As Boolean

		Dim xT As Boolean

		xT = True
		'CAN ONLY CALL GAME IN INNING AFTER THE ISSUE
		If glGA(glData.RTSGame).inn_2020 < 6 Then xT = False
		'CAN ONLY CALL GAME IN TOP OF AN INNING
		Dim xDoCheck As Boolean = False
		If xT Then
			If glGame(glData.RTSGame).Bat = 0 Then
				' Index Count - 2 needs at least two PBP entries. A home-batting entry there while
				' the guest now bats means the half-inning has just turned over, so a non-tied
				' game skips the mid-inning checks below.
				If glGA(glData.RTSGame).PBP(glGA(glData.RTSGame).PBP.Count - 2).BatTeam = 1 Then
					If glGA(glData.RTSGame).Team(0).Score <> glGA(glData.RTSGame).Team(1).Score Then
						xDoCheck = True
					End If

				End If
			End If
		End If
		'IF GUEST IS LEADING DOES INNING HAVE TO COMPLETE
		If Not xDoCheck Then
			If glGame(glData.RTSGame).Bat = 0 And glGame(glData.RTSGame).Outs <> 3 Then xT = False
			If glGame(glData.RTSGame).Bat = 0 Then
				If glGA(glData.RTSGame).Team(0).Score > glGA(glData.RTSGame).Team(1).Score Then xT = False
			End If
		End If

		' A tied game can never be called, whatever the earlier checks decided.
		If glGA(glData.RTSGame).Team(1).Score = glGA(glData.RTSGame).Team(0).Score Then xT = False
		'NEXT GAME TODAY
		If glGame(glData.RTSGame).Team(0).NextGameToday Then xT = False
		'PLAYOFF
		If glMiscDB.Playoff Then xT = False

		Return xT
	End Function
	Public Function fLossOfCommand() As Boolean

		Dim xP As Integer = glGame(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).PitcherUp
		Return glGA(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).PitchStats(xP).LossOfCommand

	End Function
	Public Sub ClearLossOfCommand()
		Dim xP As Integer = glGame(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).PitcherUp
		glGA(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).PitchStats(xP).LossOfCommand = False
	End Sub
	Public Sub PutLossOfCommand()
		Dim xP As Integer = glGame(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).PitcherUp
		glGA(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).PitchStats(xP).LossOfCommand = True
	End Sub

End Module
