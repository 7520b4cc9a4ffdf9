''' <summary>
''' Runs manual base-stealing for the batting team in two stages: ManualJump goes from third base
''' down to first and stops at the first runner whose steal code is set, so Jump can roll against
''' the pitcher's hold. Jump then either marks that runner as stealing or blocks them, and calls
''' ManualJump again for the next runner. Once no jump is pending, ManualSteal starts the steal
''' rolls. A failed jump with a double six hands the fielding team a pickoff choice, which ManualPO
''' settles. All of them share state in glGame(glData.RTSGame).
''' </summary>
Module Engine_Stealing_Manual
    Public Sub ManualJump()
        glGame(glData.RTSGame).pitch.NeedReRoll = 0
        Dim x As Integer
        Dim NoStealer As Boolean

        For x = 3 To 1 Step -1
            NoStealer = False
            ' A runner cannot go while the runner on the base ahead is blocked. The block is
            ' passed down, so with runners on 2 and 3 and third blocked, second is blocked as
            ' well, and then first if it is occupied.
            If x < 3 Then
                If glGame(glData.RTSGame).Bases(x + 1) > 0 Then
                    If glGame(glData.RTSGame).Steal.BlockSteal(x + 1) = True Then
                        NoStealer = True
                        glGame(glData.RTSGame).Steal.StealCode(x) = ""
                        glGame(glData.RTSGame).Steal.BlockSteal(x) = True
                    End If
                End If
            End If
            If NoStealer = False Then
                ' The IsStealing check skips runners Jump has already cleared, and Exit For
                ' handles one runner per call. Each pass through Jump clears a steal code, so the
                ' back-and-forth between the two methods always ends.
                If glGame(glData.RTSGame).Steal.StealCode(x) <> "" And glGame(glData.RTSGame).Steal.IsStealing(x) = False Then
                    glGame(glData.RTSGame).Steal.JumpBase = x
                    glGame(glData.RTSGame).Needed = 30
                    glGame(glData.RTSGame).pitch.ReRollTeam = glGame(glData.RTSGame).Bat
                    glGame(glData.RTSGame).ThisPBP.Fielder(1) = 0
                    glGame(glData.RTSGame).pitch.NeedReRoll = 700

                    ShowChartBook("Steal", "Jump", False, False)
                    Exit For
                End If
            End If
        Next

        ' A NeedReRoll still at zero means no runner needs a jump roll, so the steals themselves
        ' go ahead.
        If glGame(glData.RTSGame).pitch.NeedReRoll = 0 Then
            ManualSteal()
        Else
            PitchControl(False)
        End If

    End Sub
    Public Sub ManualSteal()

        If glGame(glData.RTSGame).Steal.IsStealing(1) = True And glGame(glData.RTSGame).Steal.IsStealing(3) = True Then
            Steal13()
        ElseIf glGame(glData.RTSGame).Steal.IsStealing(1) = True And glGame(glData.RTSGame).Steal.IsStealing(2) = True Then
            Steal12()
        Else

            Dim StealS As Integer

            ' The loop does not exit early, so with several runners stealing, StealBase ends on
            ' the highest of them.
            For StealS = 1 To 3
                If glGame(glData.RTSGame).Steal.IsStealing(StealS) = True Then

                    glGame(glData.RTSGame).Steal.StealBase = StealS
                    glGame(glData.RTSGame).Needed = 17
                    glGame(glData.RTSGame).pitch.ReRollTeam = glGame(glData.RTSGame).Bat
                    glGame(glData.RTSGame).ThisPBP.Fielder(1) = 2
                    glGame(glData.RTSGame).pitch.NeedReRoll = 802
                    glGame(glData.RTSGame).pitch.HaveReRolled = False
                End If
            Next

            ' NoActionPitch runs only when no runner is stealing at all.
            If glGame(glData.RTSGame).pitch.NeedReRoll = 0 Then
                NoActionPitch()
            End If

            PitchControl(False)
        End If
    End Sub
    Public Sub Jump()
        glGame(glData.RTSGame).pitch.NeedReRoll = 0

        SetFielderDie(False)

        Dim Hold As Integer = fGetPitcherHold()
        Dim ThisID As Integer = glGA(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).BatStats(glGame(glData.RTSGame).Bases(glGame(glData.RTSGame).Steal.JumpBase)).id
        Dim JumpRating As Integer = glGame(glData.RTSGame).glTeam(glGame(glData.RTSGame).Bat).BatRoster(ThisID).Jump

        ' The jump rating drops by 2 at second base and by 4 at third. A rating of 4 becomes 2 at
        ' second and is floored to 0 at third.
        If glGame(glData.RTSGame).Steal.JumpBase = 2 Then JumpRating -= 2
        If glGame(glData.RTSGame).Steal.JumpBase = 3 Then JumpRating -= 4
        If JumpRating < 0 Then JumpRating = 0

        ' Worked example: jump 4 from first against hold 2 gives 3 + 4 − 2 = 5, so only a 6 holds
        ' the runner. A rating below 1 gives 0, so any die above 0 holds the runner. A rating
        ' above 5 gives 6, regardless of the hold.
        Dim SafeNumber As Integer = (3 + (JumpRating - Hold))
        If JumpRating < 1 Then SafeNumber = 0
        If JumpRating > 5 Then SafeNumber = 6


        If glGame(glData.RTSGame).Dice.FielderDie > SafeNumber Then
            ' A double six cancels every steal and passes the reroll to the fielding team (1 −
            ' Bat), who may pitch out.
            If fGetInternetDie() = 6 And glGame(glData.RTSGame).Dice.FielderDie = 6 Then

                Dim stealbase As Integer
                For stealbase = 1 To 3
                    glGame(glData.RTSGame).Steal.IsStealing(stealbase) = False
                    glGame(glData.RTSGame).Steal.BlockSteal(stealbase) = True
                    glGame(glData.RTSGame).Steal.StealCode(stealbase) = ""
                Next

                glGame(glData.RTSGame).Needed = 32 'Choose to pitch out
                glGame(glData.RTSGame).pitch.ReRollTeam = 1 - glGame(glData.RTSGame).Bat
                glGame(glData.RTSGame).pitch.NeedReRoll = 88888

                glGame(glData.RTSGame).ReRollString_New = "Hold:Safe:PO"
                ShowDiceVeryNew(1, "AB", fGetPitcherHold(), True)
                ShowChartBook("Steal", "PossPO", False, False)

                PitchControl(False)

            Else
                ShowChartBook("Steal", "Hold", False, False)

                glGame(glData.RTSGame).Steal.StealCode(glGame(glData.RTSGame).Steal.JumpBase) = ""
                glGame(glData.RTSGame).Steal.BlockSteal(glGame(glData.RTSGame).Steal.JumpBase) = True

                ' The held runner is blocked, so ManualJump moves on to the next runner down.
                ManualJump()
            End If
        Else
            ShowChartBook("Steal", "NoHold", False, False)

            glGame(glData.RTSGame).Steal.IsStealing(glGame(glData.RTSGame).Steal.JumpBase) = True
            glGame(glData.RTSGame).Steal.StealCode(glGame(glData.RTSGame).Steal.JumpBase) = ""

            ManualJump()
        End If

    End Sub

    Public Sub ManualPO()
        glGame(glData.RTSGame).pitch.NeedReRoll = 0

        SetFielderDie(False)
        ' A die above the pitcher's hold means no pickoff. For example, hold 3 with a die of 4
        ' leads to NoActionPitch.
        If glGame(glData.RTSGame).Dice.FielderDie > fGetPitcherHold() Then
            ShowChartBook("Steal", "PickoffN", False, False)

            NoActionPitch()
        Else
            ShowChartBook("Steal", "PickoffY", False, False)

            glGame(glData.RTSGame).ThisPBP.Fielder(1) = 1

            Pickoff(glGame(glData.RTSGame).Steal.JumpBase)
        End If

        ' Every steal is cancelled whatever the result. BlockSteal is left as it was.
        Dim x As Integer
        For x = 1 To 3
            glGame(glData.RTSGame).Steal.IsStealing(x) = False
            glGame(glData.RTSGame).Steal.StealCode(x) = ""
        Next

        PitchControl(False)

    End Sub

End Module
