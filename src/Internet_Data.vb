''' <summary>
''' Handles one incoming network message, which may carry several commands. It drops the first
''' character, splits the rest into commands at '#' and each command into fields at ':'. It then
''' matches field 0 against keywords, updating the shared glInternet flags and calling screen and
''' game routines. STADIUM and EOP each act in two steps: a "Him" flag records that the other side
''' has arrived, and the action runs only once the matching "Me" flag is set too. ClearInternetPlay
''' resets the per-play flags between plays.
''' </summary>
Module Internet_Data
	Public Sub InternetData(ByVal Data As String)

		' Always discards the first character, so "#CHAT:hi" becomes "CHAT:hi"; Data must
		' therefore have at least one character.
		Dim value As String = Right(Data, Len(Data) - 1)
		' Several commands can arrive together and run in order, e.g. "CHAT:hi#EOP" gives
		' "CHAT:hi" then "EOP".
		Dim Coms() As String = Split(value, "#")

		For i As Integer = 0 To UBound(Coms)
			Dim Com() As String = Split(Coms(i), ":")
			' Expects "CLIENT:a%b:c": the two names are taken from either side of '%', and the
			' chat shows "CLIENT a%bc".
			If Com(0) = "CLIENT" Then
				Dim com2() As String = Split(Com(1), "%")
				glInternet.ClientcName = Trim(com2(0))
				glInternet.ClientsName = Trim(com2(1))
				AddToChat(Trim(Com(0)) & " " & Trim(Com(1)) & Com(2))
			End If

			If Com(0) = "FILE" Then
				' "FILE:SENTname" passes "name" to DownloadFile; a FILE command without the SENT
				' prefix is ignored.
				If Left(Com(1), 4) = "SENT" Then
					DownloadFile(Microsoft.VisualBasic.Right(Com(1), Len(Com(1)) - 4))
				End If
			End If

			If Com(0) = "STADIUM" Then
				glInternet.OnGameScreenHim = True
				' The display runs only when this side has already reached the game screen.
				If glInternet.OnGameScreenMe = True Then
					glInternet.OnGameScreenBoth = True
					DisplayNewAB(False, False, False)
				End If
			End If
			If Com(0) = "STADIUMSAVE" Then
				glInternet.OnGameScreenHim = True
				glInternet.OnGameScreenMe = True
				glInternet.OnGameScreenBoth = True
				' Loads the stadium before it is displayed, and forces all three flags on instead
				' of waiting.
				LoadStadium()
				DisplayNewAB(False, False, False)
			End If

			If Com(0) = "DISCONNECT" Then
				Dim msg As String = ""
				If glInternet.AmIClient = True Then
					msg = "Server has disconnected"
				Else
					msg = "Client has disconnected"
				End If
				RooMessage("DISCONNECTION", msg, False)
				Disconnect()
				glData.MainScreenMenu = 0
				ShowMainScreenMenu(1)
			End If
			If Com(0) = "SAVE" Then
				Dim msg As String = ""
				msg = "Game has been SAVED"
                ' Only the server writes the save; both sides show the message and return to the
                ' menu.
                If glInternet.AmIServer = True Then
                    ActuallySaveGame()
                End If
                RooMessage("GAME SAVED", msg, False)
				glData.MainScreenMenu = 0
				ShowMainScreenMenu(1)
			End If
			If Com(0) = "REGISTER" Then
				Dim msg As String = ""
				RooMessage("UNREGISTERED SEASON", "Season is not registered on Client Machine", False)
				glData.MainScreenMenu = 0
				ShowMainScreenMenu(1)
			End If

			If Com(0) = "CLOSE" Then
				Dim msg As String = ""
				' On the server side msg stays empty.
				If glInternet.AmIClient = True Then
					msg = "Game has been CLOSED"
				End If
				RooMessage("GAME CLOSED", msg, False)
				glData.MainScreenMenu = 0
				ShowMainScreenMenu(1)
			End If
			If Com(0) = "CHAT" Then
				' Only the text up to the next ':' or '#' arrives, so the sender replaces those
				' characters.
				AddToChat(Com(1))
			End If
			If Com(0) = "PITCHER" Then
				' Both fields go through Val, so non-numeric text gives 0.
				glInternet.Pitcher = Val(Com(1))
				glInternet.PitcherSlot = Val(Com(2))
				ReceiveInternetPitcher()
			End If
			If Com(0) = "LINEUP" Then
				glInternet.StartingLU = Com(1)
				ReceiveInternetLineup()
			End If

			If Com(0) = "WINDUP" Then
				' These three pass the whole command string, not the split fields, so each parser
				' splits it again.
				ParsePitchDecision(Coms(i))
			End If
			If Com(0) = "SUBS" Then
				ParseInternetSub(Coms(i))
			End If
			If Com(0) = "PITCH" Then
				ParseInternetPitch(Coms(i))
			End If
			If Com(0) = "OPTION" Then
				glInternet.OptionReceived = Val(Com(1))
				' If this side is not waiting, the option is only stored in OptionReceived.
				If glInternet.WaitOption = True Then
					glGame(glData.RTSGame).pitch.OptionSelected = glInternet.OptionReceived
					FinishOption()
				End If
			End If
			If Com(0) = "EOP" Then
				glInternet.EndPlayHim = True
				' The play ends only when both sides have sent EOP. ClearInternetPlay clears both
				' flags, so the next play needs a fresh pair, and the server saves afterwards.
				If glInternet.EndPlayMe = True Then
					ClearInternetPlay()
					glData.LockSub = False
					SetForNextAction(False, False)
					If glInternet.AmIServer = True Then
						SaveInternetGame()
					End If
				End If
			End If


		Next

	End Sub



	''' <summary>
	''' Puts every per-play handshake value back to its default, so flags from one play cannot
	''' complete the next.
	''' </summary>
	Public Sub ClearInternetPlay()
		glInternet.EndPlayHim = False
		glInternet.EndPlayMe = False
		glInternet.Windup = False
		glInternet.SubString = ""
		glInternet.OptionReceived = 0
		glInternet.WaitOption = False
		glInternet.StartPlay = False
	End Sub

End Module
