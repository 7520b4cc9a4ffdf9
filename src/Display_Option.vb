' Repeatedly reads the pending option code from the pitch state of the game picked by
' glData.RTSGame and hands it to the matching Engine_Chartbook_Options routine. The loop repeats
' only while a code is still set and AutoDecide is on for the team in OptionTeam. So a handler
' that leaves a new code in place can chain into another handler within the same call.
Option Strict Off
Option Explicit On

Module Display_Option
    ''' <summary>
    ''' Each pass dispatches once. Codes with no Case, including 0, run nothing and go straight to
    ''' the exit test at the bottom.
    ''' </summary>
    Public Sub DisplayOption()


        Do
            ' The game is looked up again on every pass, so the next pass sees any change a
            ' handler makes to CBOption or RTSGame.
            Select Case m_Def_Globals.glGame(m_Def_Globals.glData.RTSGame).pitch.CBOption
            Case 2
                Engine_Chartbook_Options.TurnSingle()
            Case 1
                Engine_Chartbook_Options.SetTBCOption()
            Case 4
                Engine_Chartbook_Options.SetPitchersChoice()
            Case 1000
                Engine_Chartbook_Options.Col3WPCS() '1-3 WP, CS
            Case 88
                Engine_Chartbook_Options.Col4DP()
            Case 7
                Engine_Chartbook_Options.RunnerOrBatter()
            Case 10
                Engine_Chartbook_Options.ScoreFrom2nd()
            Case 18
                Engine_Chartbook_Options.ThrowHome()
            Case 11
                Engine_Chartbook_Options.BatterDouble()
            Case 19
                Engine_Chartbook_Options.WPtoThird()
            Case 16
                Engine_Chartbook_Options.BatterOrHome()
            Case 29
                Engine_Chartbook_Options.BreakForSecond()
            Case 14
                Engine_Chartbook_Options.BuntLead()
            Case 6
                ' Code 6 leaves at once and skips the exit test below, so AutoDecide is never read
                ' for it.
                Exit Do
            Case 20
                Engine_Chartbook_Options.FoulOrSF()
            Case 17
                Engine_Chartbook_Options.HoldOrHome()
            Case 3
                Engine_Chartbook_Options.LetBallDrop()
            Case 28
                Engine_Chartbook_Options.RareBouncer101()
            Case 15
                Engine_Chartbook_Options.RPCutOff()
            Case 26
                Engine_Chartbook_Options.RPDoubleSteal()
            Case 25
                Engine_Chartbook_Options.RPManagerDoubleSteal()
            Case 27
                Engine_Chartbook_Options.RPManagerSacrifice()
            Case 23
                Engine_Chartbook_Options.RPManagerSqueeze()
            Case 24
                Engine_Chartbook_Options.RPManagerStealHome()
            Case 8
                Engine_Chartbook_Options.ScoreFrom1st()
            Case 21
                Engine_Chartbook_Options.TagUp()
            Case 22
                Engine_Chartbook_Options.TryOnWP()
            Case 78 'Runner 1 take 2nd or Batter Double
                Engine_Chartbook_Options.RunnerOrBatter78()
            Case 77 ''Runner 1 take 2nd or Runner 1 score from 3rd on ILIR
                Engine_Chartbook_Options.RunnerOrBatter77()
            Case 12
                Engine_Chartbook_Options.HRForce15()
            Case 13
                Engine_Chartbook_Options.HRForce22()
            Case 701
                Engine_Chartbook_Options.Steal12()
            Case 700
                Engine_Chartbook_Options.Steal13()
            Case 30 ''R1 Steal or Hold
                Engine_Chartbook_Options.StealOrHold111()
            Case 31
                Engine_Chartbook_Options.RPSACOrFoul()
            Case 32
                Engine_Chartbook_Options.RareTag111()

            End Select
            ' Or does not short-circuit, so AutoDecide is indexed by OptionTeam even when CBOption
            ' is 0. Example: if a handler leaves CBOption at 2 and AutoDecide is True, TurnSingle
            ' runs again; if AutoDecide is False, one call runs one handler.
            If m_Def_Globals.glGame(m_Def_Globals.glData.RTSGame).pitch.CBOption = 0 Or m_Def_Globals.glGame(m_Def_Globals.glData.RTSGame).AutoOptions.AutoDecide(m_Def_Globals.glGame(m_Def_Globals.glData.RTSGame).pitch.OptionTeam) = False Then Exit Do

        Loop


    End Sub

End Module
