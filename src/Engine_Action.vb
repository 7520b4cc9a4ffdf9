''' <summary>
''' Runs the next dice-driven step of a baseball game, chosen by the current game's Needed code.
''' Action_Baseball first resets per-pitch flags on glGame(glData.RTSGame) and applies any queued
''' field swap. For games that are not automatic, it also clears the season window's option panels.
''' It then hands control to the pitch, bunt, steal, rare-play, error or fielder routine that
''' matches the code.
''' </summary>
Module Engine_Action
    Sub Action_Baseball()
        ' Lock is raised before any game state changes, and nothing in this routine clears it.
        glData.Lock = True
        glGame(glData.RTSGame).EndOfPitch = False
        glGame(glData.RTSGame).BlockHR = False
        If glGame(glData.RTSGame).FieldSwap.Count > 0 Then SetFieldSwap()
        ' The icon, batting-option and pitching-option panels are cleared only when the game is
        ' not automatic.
        If glGame(glData.RTSGame).Auto = False Then
            With glSeasonW.stk_iconsnew
                .Children.Clear()
            End With
            glSeasonW.stk_batoptions.Children.Clear()
            glSeasonW.stk_pitchoptions.Children.Clear()
        End If
        ' A bunt clears any pending reroll flags for columns 3, 4 and 5.
        If glGame(glData.RTSGame).ThisPBP.Bunt = True Then
            glGame(glData.RTSGame).ReRoll_Col3 = False
            glGame(glData.RTSGame).ReRoll_Col4 = False
            glGame(glData.RTSGame).ReRoll_Col5 = False
        End If
        If iSNotColReroll() = False Then TestNewFreeze(32)
        ' Needed names the roll the game is waiting for, and several codes can share one handler;
        ' for example, 3, 36, 37 and 88888 all go to FielderRoll.
        Select Case glGame(glData.RTSGame).Needed
            Case 1 'Normal ActionPlay
                ClearPitchOptionHighlight()
                If glGame(glData.RTSGame).AutoContinue = False Then glSeasonW.img_AC.Visibility = Visibility.Hidden
                ' Undo is recorded only when the Undo option is on and the game is not automatic.
                ' Input and the animation-started flag are reset, and the animation is set, before
                ' SaveUndo takes its snapshot.
                If glSeasonOptions.Undo = True And glGame(glData.RTSGame).Auto = False Then
                    glGame(glData.RTSGame).Input = False
                    glGame(glData.RTSGame).pitch.AminStarted = False
                    SetAnimation()
                    glGame(glData.RTSGame).CanUndo = True
                    SaveUndo()
                End If
                ' Automatic games drop any saved undo state before the pitch is thrown.
                If glGame(glData.RTSGame).Auto = True Then ClearUndo()
                Engine_PitchBall.PitchBall()
            Case 39 'Bunt results otherwise use "Other Roll"
                Engine_Strategy_Bunt.ActualBunt()
            Case 2 'reroll chart options
                ErrorRoll()
            Case 28
                ErrorRoll("small6")
            Case 25 'reroll double chart higher
                DoubleHigherRoll()
            Case 3, 36, 37, 88888
                FielderRoll()
            Case 6 'Fielder error roll
                ' The 2D6 error roll is used only when the park has D26 set and f2D6 also returns
                ' True for that park; otherwise the standard roll runs.
                If glGame(glData.RTSGame).Park.D26 = True And f2D6(glGame(glData.RTSGame).Park) = True Then
                    BPERoll2D6()
                Else
                    BPERoll()
                End If
            Case 13 'Steal Chart
                Steal_StarRoll()
            Case 14 'Steal Chart
                Steal_PlusRoll()
            Case 15 'Steal Chart
                ErrorRoll("SB")
            Case 18 'Steal Chart
                ErrorRoll("PO")
            Case 48
                ErrorRoll("POE")
            Case 34
                Steal_PlusRollPHCD()
            Case 33
                Steal_StarRollPHCD()
            Case 17, 19, 47 'Steal Action
                Engine_Steal_ActionChart.Steal_ActionRoll()
            Case 26, 45 'Steal Chart
                OtherRoll()
            Case 7 'Rare Play
                Engine_RarePlay.RarePlayReroll()
            Case 40
                ' With the TestRare user option on, PrePitch runs before the second rare-play
                ' reroll.
                If glUserOptions.TestRare = True Then PrePitch()
                Engine_RarePlay.RarePlayReroll2()
            Case 21 'Rare BPE
                If glGame(glData.RTSGame).Park.D26 = True And f2D6(glGame(glData.RTSGame).Park) = True Then
                    Rare_BPE_Reroll2D6()
                Else
                    Rare_BPE_Reroll()
                End If
            Case 22, 27, 35
                TBC_Roll()
            Case 29
                PrePitch()
                StealBase()
            Case 30
                Jump()
            Case 31
                ManualJump()
            Case 32
                ManualPO()
            Case 41
                ' Needed is cleared before ColumnResult runs, so no roll is pending while the
                ' result is resolved.
                glGame(glData.RTSGame).Needed = 0
                Engine_PitchBall.ColumnResult()
            Case Else
                ' Any code not listed leaves Needed unchanged and calls no handler.
                glGame(glData.RTSGame).Needed = glGame(glData.RTSGame).Needed
        End Select

    End Sub
End Module
