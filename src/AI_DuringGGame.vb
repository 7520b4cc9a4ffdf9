''' <summary>
''' Runs the computer manager's substitutions for the active game (glGame and glGA indexed by
''' glData.RTSGame): PreABAI handles the fielding side (index 1 - Bat) before an at-bat, and
''' AIPrePitch handles the batting side (index Bat) and then the fielding side before a pitch. Each
''' runs at most once per cycle, guarded by the AIPitch and AIBat flags. Changes are detected by
''' comparing player UIDs with Subbing.OldPitcher and Subbing.OldBatter. NoGoP and NoGoB check
''' whether a required player is gone; if so, the user may override and substitute by hand.
''' </summary>
Module AI_DuringGGame
    Public Sub PreABAI(Optional ByVal bOver As Boolean = False)
        ' Set to True only when a pre-AI snapshot is saved, and CanAIUndo is only ever set to this
        ' value, so an undo is offered only when there is a saved state to return to.
        Dim bFirstABPerformed As Boolean = False
        glGame(glData.RTSGame).CanAIUndo = False
        glGame(glData.RTSGame).CanOverRide = False ' If we don't here, it stays true, even if AI does nothing
        ' In VB, Not binds tighter than Or, so the snapshot is taken in manual play or whenever
        ' bOver forces it.
        If Not glGame(glData.RTSGame).Auto Or bOver Then
            SavePreAI(glData.RTSGame)
            bFirstABPerformed = True
        End If
        ' AIPitch makes this block run once; nothing here resets it.
        If Not glGame(glData.RTSGame).AIPitch Then
            glGame(glData.RTSGame).AIPitch = True
            glGame(glData.RTSGame).Subbing.HaveAISubbed = False
            If glGame(glData.RTSGame).Needed = 10 Then
                ' Start of game, start of inn
                glGame(glData.RTSGame).Subbing.Start = True
            Else
                ' Needs at least three play-by-play entries (Count - 2 > 0). For example, with
                ' Count 3 it compares entries 1 and 2, and a change of batting team marks a new
                ' half-inning. Subbing.Start is only ever set to True here.
                If glGA(glData.RTSGame).PBP.Count - 2 > 0 Then
                    If Not glGA(glData.RTSGame).PBP(glGA(glData.RTSGame).PBP.Count - 2).BatTeam = glGA(glData.RTSGame).PBP(glGA(glData.RTSGame).PBP.Count - 1).BatTeam Then
                        glGame(glData.RTSGame).Subbing.Start = True
                    End If
                End If
            End If
            '*****************************Continue*********************************
            If glGame(glData.RTSGame).AutoOptions.AutoSub(1 - glGame(glData.RTSGame).Bat) And Not glGame(glData.RTSGame).Input And Not glGame(glData.RTSGame).BlockAI Then
                ' Reached only when the fielding side is on auto-sub, no input is pending and
                ' BlockAI is off.
                AISubPitcher()
                ' A pitcher change is detected by the UID no longer matching Subbing.OldPitcher;
                ' only then is it announced and an undo enabled.
                If Not Engine_Stuff.fGetPitcherUID() = glGame(glData.RTSGame).Subbing.OldPitcher Then
                    Sound_Radio.Radio_Sub(1)
                    Anim_Cards.AnimatePitcherSub()
                    glGame(glData.RTSGame).CanAIUndo = bFirstABPerformed
                End If
                ' Cleared so that any text the two defensive routines append signals that fielding
                ' changes need to be shown.
                glData.SubString = ""
                AutoSubDefV2()
                AutoDefensiveSub()
                If glData.SubString <> "" Then
                    ShowFieldingSubs((1 - glGame(glData.RTSGame).Bat))
                End If
                ' ReplaceDef(0) serves as the overall flag; slots 1 to 9 are only looked at when
                ' it is set and the sub animation option is on.
                If glGame(glData.RTSGame).Subbing.ReplaceDef(0) Then
                    glGame(glData.RTSGame).Subbing.HaveAISubbed = True
                    glGame(glData.RTSGame).CanAIUndo = bFirstABPerformed
                End If
                If glGame(glData.RTSGame).Subbing.ReplaceDef(0) And glUserOptions.AnimateSub Then
                    For z As Integer = 1 To 9
                        If glGame(glData.RTSGame).Subbing.ReplaceDef(z) Then
                            glGame(glData.RTSGame).Subbing.HaveAISubbed = True
                            glGame(glData.RTSGame).CanAIUndo = bFirstABPerformed
                        End If
                    Next
                End If
                glData.AICancel = False
                ' The at-bat is redrawn only when a substitution made undo possible.
                If glGame(glData.RTSGame).CanAIUndo Then
                    Game_Control.DisplayNewAB(False, False, False)
                End If
            End If
            '*****************************Finish Continue*********************************
            glData.AIOverRideP = NoGoP()
            ' The result is kept in glData for other code. A missing pitcher or fielder enables
            ' manual override and subbing.
            If glData.AIOverRideP Then
                glGame(glData.RTSGame).CanOverRide = True
                glData.CanSub = True
            End If
        Else
            ' When AIPitch was already set, CanSub is left unchanged.
            glData.CanSub = glData.CanSub
        End If
    End Sub

    ''' <summary>
    ''' Returns True if the fielding side's pitcher or any fielder is gone. Both checks always run.
    ''' </summary>
    Public Function NoGoP() As Boolean
        Dim TempBool As Boolean = False
        If Engine_Stuff.fPitcherGone((1 - glGame(glData.RTSGame).Bat)) Then
            TempBool = True
        End If
        If Library_Baseball.fFielderGone() Then
            TempBool = True
        End If
        NoGoP = TempBool
    End Function
    ''' <summary>
    ''' Returns True if the batter or a runner on any of bases 1 to 3 is gone.
    ''' </summary>
    Public Function NoGoB() As Boolean
        Dim TempBool As Boolean = False
        If Engine_Stuff.fBatterGone() Then
            TempBool = True
        End If
        If Engine_Stuff.fRunnerGone(1) Then
            TempBool = True
        End If
        If Engine_Stuff.fRunnerGone(2) Then
            TempBool = True
        End If
        If Engine_Stuff.fRunnerGone(3) Then
            TempBool = True
        End If
        NoGoB = TempBool
    End Function

    ''' <summary>
    ''' Subbing.Start selects the start-of-inning or mid-inning routine. AIReason is cleared first
    ''' so that only this decision's reason remains.
    ''' </summary>
    Public Sub AISubPitcher()
        glData.AIReason = ""
        If glGame(glData.RTSGame).Subbing.Start Then
            AutoSubPitcherStartV4()
            Dim t As Integer = 1 - glGame(glData.RTSGame).Bat
            ' Writes test output only when the pitcher left in to start the inning is tired; t is
            ' the fielding side.
            If glGA(glData.RTSGame).Team(t).PitchStats(glGame(glData.RTSGame).Team(t).PitcherUp).Tired Then TestOutputPitchingOnB("At Start of Inning")
        Else
            AutoSubPitcherDuringV4()
        End If
        If Not Engine_Stuff.fGetPitcherUID() = glGame(glData.RTSGame).Subbing.OldPitcher Then glGame(glData.RTSGame).Subbing.HaveAISubbed = True
    End Sub
    ''' <summary>
    ''' Reads PBP(Count - 1) before checking n, so PBP must hold at least one entry. n &gt; 1 means
    ''' at least three entries are needed; with two entries it returns False even if their batting
    ''' teams differ.
    ''' </summary>
    Public Function fStartOfInn() As Boolean
        Dim n As Integer
        Dim nTeam As Integer
        n = glGA(glData.RTSGame).PBP.Count - 1
        nTeam = glGA(glData.RTSGame).PBP(n).BatTeam
        If n > 1 Then
            Dim nTeam2 As Integer
            nTeam2 = glGA(glData.RTSGame).PBP(n - 1).BatTeam
            If Not nTeam2 = nTeam Then
                Return True
            End If
        End If
        Return False
    End Function

    Public Sub AIPrePitch()
        ' UIDs captured before any AI change and used at the end to decide which substitutions to
        ' announce.
        Dim OldPUID As Integer = Engine_Stuff.fGetPitcherUID
        Dim OldBUID As Integer = Engine_Stuff.fGetBatterUID
        ' AIBat limits this block to one run until it is reset elsewhere.
        If Not glGame(glData.RTSGame).AIBat Then
            glGame(glData.RTSGame).AIBat = True
            glGame(glData.RTSGame).Subbing.StopPitch = False

            If glGame(glData.RTSGame).AutoOptions.AutoSub(glGame(glData.RTSGame).Bat) Then
                AutoSubRunner()
                'v4 optimal pinchhitter sub out (Major change from previous)
                AIPinchHitV4()
                glGame(glData.RTSGame).Subbing.AutoSubbed = True
            End If
            ' Taken after the batting side's subs but before the fielding side's, so a later
            ' pitcher change can be recognised.
            Dim SaveCurrentPitcher As Integer = Engine_Stuff.fGetPitcherUID
            glData.SubString = ""
            If glGame(glData.RTSGame).AutoOptions.AutoSub(1 - glGame(glData.RTSGame).Bat) Then
                ' A gone pitcher is always replaced. Otherwise a change is only considered for a
                ' new batter (UID differs from OldBatter), and only if the pitcher is still
                ' OldPitcher.
                If Engine_Stuff.fPitcherGone(1 - glGame(glData.RTSGame).Bat) Then
                    AISubPitcher()
                Else
                    If Engine_Stuff.fGetBatterUID <> glGame(glData.RTSGame).Subbing.OldBatter Then
                        If Engine_Stuff.fGetPitcherUID = glGame(glData.RTSGame).Subbing.OldPitcher Then
                            AISubPitcher()
                        End If
                    End If
                End If

                AutoSubDefV2()
                AutoDefensiveSub()
            End If
            If glData.SubString <> "" Then
                ShowFieldingSubs(1 - glGame(glData.RTSGame).Bat)
            End If
            'AI logic. When pinch hitting and risking upcoming bullpen is tight.
            If glGame(glData.RTSGame).AutoOptions.AutoSub(glGame(glData.RTSGame).Bat) Then
                ' If the batter was not pinch-hit but the fielding AI changed pitchers, the
                ' batting AI gets a second pinch-hit look against the new arm.
                If Engine_Stuff.fGetBatterUID = glGame(glData.RTSGame).Subbing.OldBatter Then
                    If Not Engine_Stuff.fGetPitcherUID = SaveCurrentPitcher Then
                        AIPinchHitV4()
                    End If
                End If
            End If
            If Not Engine_Stuff.fGetBatterUID = OldBUID Then
                Sound_Radio.Radio_Sub(2)
                Anim_Cards.AnimateBatterSub()
            End If
            If Not Engine_Stuff.fGetPitcherUID = OldPUID Then
                If Engine_Stuff.fGetBatterUID = OldBUID Then
                    OldBUID = OldBUID
                End If

                Sound_Radio.Radio_Sub(1)
                Anim_Cards.AnimatePitcherSub()
            End If
            If glGame(glData.RTSGame).Subbing.ReplaceBR(1) Or glGame(glData.RTSGame).Subbing.ReplaceBR(2) Or glGame(glData.RTSGame).Subbing.ReplaceBR(3) Then
                Sound_Radio.Radio_Sub(3)
            End If
            ' Halt starts from StopPitch and accumulates every reason to stop before the pitch.
            Dim Halt As Boolean = glGame(glData.RTSGame).Subbing.StopPitch
            'Halt subbed batter
            If Not Engine_Stuff.fGetBatterUID = glGame(glData.RTSGame).Subbing.OldBatter And Not glUserOptions.AIConfirmPH Then
                ' A new batter halts play when AIConfirmPH is off.
                Halt = True
            End If
            If glGame(glData.RTSGame).Subbing.ReplaceBR(1) Or glGame(glData.RTSGame).Subbing.ReplaceBR(2) Or glGame(glData.RTSGame).Subbing.ReplaceBR(3) Then
                If Not glUserOptions.AIConfirmPR Then
                    Halt = True
                End If
            End If
            ' Any gone pitcher, fielder, batter or runner forces a halt and allows override.
            glData.AIOverRideP = NoGoP()
            If glData.AIOverRideP Then
                glGame(glData.RTSGame).CanOverRide = True
                Halt = True
            End If
            glData.AIOverRideB = NoGoB()
            If glData.AIOverRideB Then
                glGame(glData.RTSGame).CanOverRide = True
                Halt = True
            End If
            ' On a halt, the current batter becomes OldBatter so the same batter is not treated as
            ' new again, and the runner-replacement flags are cleared.
            If Halt Then
                Game_Control.DisplayNewAB(False, False, False)
                glData.CanSub = True
                glGame(glData.RTSGame).Subbing.StopPitch = True
                glGame(glData.RTSGame).Subbing.OldBatter = Engine_Stuff.fGetBatterUID
                glGame(glData.RTSGame).Subbing.ReplaceBR(1) = False
                glGame(glData.RTSGame).Subbing.ReplaceBR(2) = False
                glGame(glData.RTSGame).Subbing.ReplaceBR(3) = False
                ClearDice()
            End If
            If Not glGame(glData.RTSGame).Auto And Not glGame(glData.RTSGame).AutoContinue Then
                ' Only in manual play, without a halt, with pitcher confirmation on and the
                ' batting side auto-deciding.
                If Not Halt And glUserOptions.AIConfirmPitcher And glGame(glData.RTSGame).AutoOptions.AutoDecide(glGame(glData.RTSGame).Bat) Then
                    Dim nUpIndex As Integer
                    ' BatterUp picks a lineup slot, and the slot's value indexes BatStats. POS 1
                    ' identifies a pitcher coming up to bat.
                    nUpIndex = glGame(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).Lineup(glGame(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).BatterUp)
                    If glGA(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).BatStats(nUpIndex).Field.POS = 1 Then
                        AIConfirmPitcherBat()
                        ' Declining the confirmation cancels any forced bunt and searches for a
                        ' pinch hitter with arguments False, 3, 3; a resulting batter change is
                        ' announced.
                        If Not glData.AIConfirm Then
                            glGame(glData.RTSGame).ForceBunt = False
                            AI_Get_Pinch_Hitter_V4(False, 3, 3)
                            If Not Engine_Stuff.fGetBatterUID = OldBUID Then
                                Sound_Radio.Radio_Sub(2)
                                Anim_Cards.AnimateBatterSub()
                            End If
                        End If
                    End If
                End If
            End If
        End If
    End Sub

End Module
