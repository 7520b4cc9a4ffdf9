' Writes steal, caught-stealing and pickoff outcomes into the current play record ThisPBP and
' keeps per-base steal state in the game's Steal data. Manual_Steal_Click toggles a runner's
' StealCode and fCanISteal decides whether a base may go. Steal and CaughtStealing then write the
' result, carry along other runners flagged IsStealing when a manual steal is allowed, and run
' CopyBaseAnim. ClearSteals resets the per-base flags, and fGetPHCD reads a two-digit value from a
' 5 by 5 digit table.
Option Explicit On

Module Engine_Stealing

	Public Sub Steal(ByVal iBase As Integer)

        glGame(glData.RTSGame).ThisPBP.Steal = True
        glGame(glData.RTSGame).ThisPBP.Result = 17
        ' The code is the runner's base plus 5, so base 1 gives 6, base 2 gives 7 and base 3 gives
        ' 8; the same codes mark the other stealing runners below.
        glGame(glData.RTSGame).ThisPBP.BaseResult(iBase) = iBase + 5
        glGame(glData.RTSGame).Steal.StealCode(iBase) = ""
        If fManualSteal() Or glGame(glData.RTSGame).Steal.CanManualSteal(iBase) Then
            If iBase = 1 Then
                If glGame(glData.RTSGame).Steal.IsStealing(3) Then _
                  glGame(glData.RTSGame).ThisPBP.BaseResult(3) = 8
                If glGame(glData.RTSGame).Steal.IsStealing(2) Then _
                  glGame(glData.RTSGame).ThisPBP.BaseResult(2) = 7
            End If
            If iBase = 2 Then If glGame(glData.RTSGame).Steal.IsStealing(1) Then glGame(glData.RTSGame).ThisPBP.BaseResult(1) = 6
			If iBase = 3 Then If glGame(glData.RTSGame).Steal.IsStealing(1) Then glGame(glData.RTSGame).ThisPBP.BaseResult(1) = 6
		End If

        'SHOW BASE RUNNING
        CopyBaseAnim(False)

	End Sub
	Public Sub CaughtStealing(ByVal sBase As Integer)
		Dim xOut As Integer

        glGame(glData.RTSGame).ThisPBP.Steal = True
        glGame(glData.RTSGame).ThisPBP.Result = 17
        glGame(glData.RTSGame).ThisPBP.Fielder(1) = 2
        If sBase = 3 Then
            ' If the first out slot is already filled, the runner thrown out at third takes slot
            ' 2, and xOut adds that out to the two-out check further down.
            If glGame(glData.RTSGame).ThisPBP.Out(1) = 1 Then
                glGame(glData.RTSGame).ThisPBP.Fielder(2) = 2
                glGame(glData.RTSGame).ThisPBP.Out(2) = 1
                xOut = 1
            Else
                glGame(glData.RTSGame).ThisPBP.Out(1) = 1
            End If
        ElseIf sBase = 1 Then
            If fGetBatterHand() = 1 Then
                glGame(glData.RTSGame).ThisPBP.Fielder(2) = 4 '2B
            Else
                glGame(glData.RTSGame).ThisPBP.Fielder(2) = 6 'SS
            End If
            glGame(glData.RTSGame).ThisPBP.Out(2) = 1
        Else
            glGame(glData.RTSGame).ThisPBP.Fielder(2) = 3 + sBase
            glGame(glData.RTSGame).ThisPBP.Out(2) = 1
        End If
        glGame(glData.RTSGame).ThisPBP.BaseResult(sBase) = sBase + 1
        ' Other runners advance only while fewer than two outs would stand. When base 1 is caught
        ' and both 2 and 3 are stealing, NoSteal ends as 2 because base 2 is checked last.
        If (glGame(glData.RTSGame).Outs + xOut) < 2 Then
            If fManualSteal() Or glGame(glData.RTSGame).Steal.CanManualSteal(sBase) Then
                If sBase = 1 Then
                    If glGame(glData.RTSGame).Steal.IsStealing(3) Then
                        glGame(glData.RTSGame).ThisPBP.BaseResult(3) = 8
                        glGame(glData.RTSGame).ThisPBP.NoSteal = 3
                    End If
                    If glGame(glData.RTSGame).Steal.IsStealing(2) Then
                        glGame(glData.RTSGame).ThisPBP.BaseResult(2) = 7
                        glGame(glData.RTSGame).ThisPBP.NoSteal = 2
                    End If
                End If
				If sBase = 2 Then
					If glGame(glData.RTSGame).Steal.IsStealing(1) Then
						glGame(glData.RTSGame).ThisPBP.BaseResult(1) = 6
						glGame(glData.RTSGame).ThisPBP.NoSteal = 1
					End If
				End If
				If sBase = 3 Then
					If glGame(glData.RTSGame).Steal.IsStealing(1) Then
						glGame(glData.RTSGame).ThisPBP.BaseResult(1) = 6
						glGame(glData.RTSGame).ThisPBP.NoSteal = 1
					End If
				End If
			End If
		End If
        'SHOW BASE RUNNING
        CopyBaseAnim(False)

		glGame(glData.RTSGame).Steal.StealCode(sBase) = ""

	End Sub
	Public Sub ClearSteals()

		' A runner blocked by an occupied base ahead loses his steal code; only bases 1 and 2 can
		' be blocked.
		If glGame(glData.RTSGame).Bases(2) > 0 Then glGame(glData.RTSGame).Steal.StealCode(1) = ""
		If glGame(glData.RTSGame).Bases(3) > 0 Then glGame(glData.RTSGame).Steal.StealCode(2) = ""
		For t1 As Integer = 1 To 3
			glGame(glData.RTSGame).Steal.CanManualSteal(t1) = False
			glGame(glData.RTSGame).Steal.IsStealing(t1) = False
		Next
		glGame(glData.RTSGame).Steal.JumpBase = 0
	End Sub
	Function fGetPHCD() As Integer

		Dim xD As Integer = fGetPitcherHold() - 1
		Dim xF As Integer = fGetFielderDef(2) - 1

		' Each row of the table is 10 characters, five 2-digit entries, and the row is chosen by
		' defence and the column by hold. For example, hold 3 and defence 2 start at character 1 +
		' 10 + 4 = 15, and both inputs must be 1 to 5 to stay inside the string.
		fGetPHCD = Val(Mid("16232633362326333643263336434633364346533643465356", 1 + (xF * 10) + (xD * 2), 2))

	End Function
	Function fGetPHCD(ByVal iHold As Integer, ByVal iDef As Integer) As Integer

        fGetPHCD = Val(Mid("16232633362326333643263336434633364346533643465356", 1 + ((iDef - 1) * 10) + ((iHold - 1) * 2), 2))

    End Function
    Public Sub Pickoff(ByVal sBase As Integer)

        glGame(glData.RTSGame).ThisPBP.Result = 20
        glGame(glData.RTSGame).ThisPBP.BaseResult(sBase) = sBase
        ' The fielder is the base plus 2, so base 1 gives 3 and base 3 gives 5, except base 2,
        ' which uses 6.
        glGame(glData.RTSGame).ThisPBP.Fielder(2) = 2 + sBase
        If sBase = 2 Then glGame(glData.RTSGame).ThisPBP.Fielder(2) = 6
        glGame(glData.RTSGame).ThisPBP.Out(2) = 1
        glGame(glData.RTSGame).ThisPBP.BFPBatter = False
        glGame(glData.RTSGame).ThisPBP.ForwardBatter = False

    End Sub
	Public Sub PickoffOld(ByVal sBase As Integer)

		glGame(glData.RTSGame).ThisPBP.Steal = True
		' Same as Pickoff, except that the play is flagged as a steal and uses result 17 instead
		' of 20.
		glGame(glData.RTSGame).ThisPBP.Result = 17
		glGame(glData.RTSGame).ThisPBP.BaseResult(sBase) = sBase
		glGame(glData.RTSGame).ThisPBP.Fielder(2) = 2 + sBase
		If sBase = 2 Then glGame(glData.RTSGame).ThisPBP.Fielder(2) = 6
		glGame(glData.RTSGame).ThisPBP.Out(2) = 1
		glGame(glData.RTSGame).ThisPBP.BFPBatter = False
		glGame(glData.RTSGame).ThisPBP.ForwardBatter = False

	End Sub
	Function fCanISteal(ByVal iBase As Integer) As Boolean

		Dim xT As Boolean = False

		If glGame(glData.RTSGame).ReRoll_Col4 Or glGame(glData.RTSGame).ReRoll_Col3 Or glGame(glData.RTSGame).ReRoll_Col5 Then
		Else
			Select Case iBase
				Case 1
					' Base 1 may go if second is empty or if the runner on second already has a
					' steal code set.
					If glGame(glData.RTSGame).Bases(2) = 0 Or glGame(glData.RTSGame).Steal.StealCode(2) <> "" Then xT = True
				Case 2
					If glGame(glData.RTSGame).Bases(3) = 0 Then xT = True
				Case 3
					xT = True
			End Select
		End If
		Return xT

	End Function
	Public Sub Manual_Steal_Click(ByVal sender As Object, ByVal e As System.Windows.Input.MouseButtonEventArgs)

        e.Handled = True
        ' The base number is the last character of the clicked element's name, so a name ending in
        ' 2 gives base 2.
        Dim xBase As Integer = Val(Right(CType(e.Source, System.Windows.FrameworkElement).Name, 1))
        ' Outside manual-steal mode, and unless this is a cancel on first, the click acts only
        ' when PH is set for that base.
        If Not fManualSteal() And Not (glGame(glData.RTSGame).Steal.CanCancel1st And xBase = 1) Then
            If Not glGame(glData.RTSGame).Steal.PH(xBase) Then Exit Sub
        End If

        ' A click toggles the steal: an existing code is cleared, otherwise the runner's roster
        ' steal value is copied in. Bases holds a BatStats index, and that entry's id selects the
        ' roster row.
        If glGame(glData.RTSGame).Steal.StealCode(xBase) <> "" Then
			glGame(glData.RTSGame).Steal.StealCode(xBase) = ""
		Else
			Dim xPlayer As Integer = glGA(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).BatStats(glGame(glData.RTSGame).Bases(xBase)).id
			glGame(glData.RTSGame).Steal.StealCode(xBase) = glGame(glData.RTSGame).glTeam(glGame(glData.RTSGame).Bat).BatRoster(xPlayer).Steal
		End If

        ' Refresh the stealing flags, the field display and the dice after the change.
        ISStealing()
        UpdateFieldAB()
		SetStartOfPitchDice(False)

	End Sub
	Public Sub SetManualSteal(ByVal sHold As Boolean, Optional ByVal sPR As Integer = 0)

	End Sub

End Module
