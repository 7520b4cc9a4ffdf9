''' <summary>
''' Resolves rare play 11-1. RP111 stores the rare-play roll in the play-by-play record, then uses
''' that roll and the current out count to call one handler. The handler shows chart text and fills
''' ThisPBP with fielders, putouts and per-base results, and most handlers then call CopyBaseAnim.
''' Many handlers run in two or three passes keyed on pitch.HaveReRolled and HaveDoubleReRolled. The
''' first pass asks for another die through NeedReRoll, ReRollTeam and ReRollString_New, or through
''' CBOption, and a later pass clears NeedReRoll and settles the outcome from Dice.FielderDie.
''' Because RP111 dispatches again on each pass, the roll and Outs must be unchanged between passes
''' for the later pass to reach the same handler.
''' </summary>
Module Engine_RP_111

#Region "Rare Play 11-1, Skull Session Vol 2"
  Public Sub RP111()

    ' RPR is written on every entry, including the later passes that come back through here.
    glGame(glData.RTSGame).ThisPBP.RPR = glGame(glData.RTSGame).Dice.RarePlayRoll(0)

    ' Rolls 4, 9, 10 and 11 ignore the out count, and roll 2 has one handler per out count. The
    ' other rolls split 0–1 outs from 2 outs. A roll outside 2–12, or an out count outside 0–2,
    ' matches no case and leaves the play untouched.
    Select Case glGame(glData.RTSGame).Dice.RarePlayRoll(0)
      Case 2 : Select Case glGame(glData.RTSGame).Outs
          Case 0 : Rare_111_2_0()
          Case 1 : Rare_111_2_1()
          Case 2 : Rare_111_2_2()
        End Select
      Case 3 : Select Case glGame(glData.RTSGame).Outs
          Case 0, 1 : Rare_111_3_01()
          Case 2 : Rare_111_3_2()
        End Select
      Case 4 : Rare_111_4_02()
      Case 5 : Select Case glGame(glData.RTSGame).Outs
          Case 0, 1 : Rare_111_5_01()
          Case 2 : Rare_111_5_2()
        End Select
      Case 6 : Select Case glGame(glData.RTSGame).Outs
          Case 0, 1 : Rare_111_6_01()
          Case 2 : Rare_111_6_2()
        End Select
      Case 7 : Select Case glGame(glData.RTSGame).Outs
          Case 0, 1 : Rare_111_7_01()
          Case 2 : Rare_111_7_2()
        End Select
      Case 8 : Select Case glGame(glData.RTSGame).Outs
          Case 0, 1 : Rare_111_8_01()
          Case 2 : Rare_111_8_2()
        End Select
      Case 9 : Rare_111_9_02()
      Case 10 : Rare_111_10_02()
      Case 11 : Rare_111_11_02()
      Case 12 : Select Case glGame(glData.RTSGame).Outs
          Case 0, 1 : Rare_111_12_01()
          Case 2 : Rare_111_12_2()
        End Select
    End Select
  End Sub

  ''' <summary>
  ''' No outs: a line drive to position 4, who steps on second and throws to first for a triple
  ''' play. Out(k) pairs with Fielder(k), so Out(2) and Out(3) are the putouts by 4 and 3.
  ''' </summary>
  Public Sub Rare_111_2_0()
    ShowChartBook("RarePlay111", "020")

    glGame(glData.RTSGame).ThisPBP.Fielder(1) = 4

    LineOut()

    glGame(glData.RTSGame).ThisPBP.Fielder(2) = 4
    glGame(glData.RTSGame).ThisPBP.Fielder(3) = 3
    glGame(glData.RTSGame).ThisPBP.Out(2) = 1
    glGame(glData.RTSGame).ThisPBP.Out(3) = 1
    ' BaseResult is indexed by starting base, with 0 for the batter. Across this module 1–4 go
    ' with an out at that base and 5–8 with reaching first through home. Here the runner from
    ' first is out at first and the runner from second is out at second.
    glGame(glData.RTSGame).ThisPBP.BaseResult(1) = 1
    glGame(glData.RTSGame).ThisPBP.BaseResult(2) = 2
    CopyBaseAnim()
  End Sub

  ''' <summary>
  ''' One out: a line out to position 3, who doubles the runner off first unassisted, which makes
  ''' three outs.
  ''' </summary>
  Public Sub Rare_111_2_1()
    ShowChartBook("RarePlay111", "021")

    glGame(glData.RTSGame).ThisPBP.Fielder(1) = 3

    LineOut()

    glGame(glData.RTSGame).ThisPBP.Fielder(2) = 3
    glGame(glData.RTSGame).ThisPBP.Out(2) = 1
    glGame(glData.RTSGame).ThisPBP.BaseResult(1) = 1
    CopyBaseAnim()
  End Sub

  ''' <summary>
  ''' The first pass hands a type-7 re-roll to the fielding side (1 - Bat, the same index used for
  ''' Team fielding lookups) against the rating of position 2. The second pass compares FielderDie
  ''' with fGetFielderDef(2).
  ''' </summary>
  Public Sub Rare_111_2_2()
    If glGame(glData.RTSGame).pitch.HaveReRolled = False Then
      ShowChartBook("RarePlay111", "022")

      glGame(glData.RTSGame).ThisPBP.Fielder(1) = 2

      glGame(glData.RTSGame).pitch.NeedReRoll = 7
      glGame(glData.RTSGame).pitch.ReRollTeam = 1 - glGame(glData.RTSGame).Bat
      glGame(glData.RTSGame).ReRollString_New = "Def:---:K"
    End If

    If glGame(glData.RTSGame).pitch.HaveReRolled = True Then
      glGame(glData.RTSGame).pitch.NeedReRoll = 0

      SetFielderDie()

      ' A die above the rating, say 4 against 3, means no action and the batter keeps batting. A
      ' die equal to or below the rating is a strikeout.
      If glGame(glData.RTSGame).Dice.FielderDie > fGetFielderDef(2) Then
        ShowChartBook("RarePlay111", "022H")
        NoActionPitch()
        glGame(glData.RTSGame).ThisPBP.BFPBatter = False
        glGame(glData.RTSGame).ThisPBP.ForwardBatter = False
        Exit Sub
      Else
        StrikeOut()
        ShowChartBook("RarePlay111", "022NH")
      End If
    End If
  End Sub

  ''' <summary>
  ''' A fly out to position 8, after which every runner moves up one base through
  ''' AdvanceRunnersChartBook(1).
  ''' </summary>
  Public Sub Rare_111_3_01()
    ShowChartBook("RarePlay111", "030")

    glGame(glData.RTSGame).ThisPBP.Fielder(1) = 8

    FlyOut()

    AdvanceRunnersChartBook(1)

    CopyBaseAnim(False)
  End Sub

  ''' <summary>
  ''' Two outs: the first pass offers chart option 30 through CBOption rather than a NeedReRoll
  ''' code. The second pass sets FielderDie against the speed of the runner on third.
  ''' </summary>
  Public Sub Rare_111_3_2()
    If glGame(glData.RTSGame).pitch.HaveReRolled = False Then
      ShowChartBook("RarePlay111", "032")

      glGame(glData.RTSGame).pitch.CBOption = 30
    End If

    If glGame(glData.RTSGame).pitch.HaveReRolled = True Then
      glGame(glData.RTSGame).pitch.NeedReRoll = 0

      ' A die above the speed catches the runner stealing home. Otherwise he steals home while the
      ' runners from first and second move up one base (6 and 7).
      If glGame(glData.RTSGame).Dice.FielderDie > fGetRunner(3).Speed Then
        ShowChartBook("RarePlay111", "032H")

        CaughtStealing(3)
        glGame(glData.RTSGame).ThisPBP.BFPBatter = False
        glGame(glData.RTSGame).ThisPBP.ForwardBatter = False
      Else
        ShowChartBook("RarePlay111", "032NH")
        Steal(3)
        glGame(glData.RTSGame).ThisPBP.BFPBatter = False
        glGame(glData.RTSGame).ThisPBP.ForwardBatter = False
        glGame(glData.RTSGame).ThisPBP.BaseResult(1) = 6
        glGame(glData.RTSGame).ThisPBP.BaseResult(2) = 7
      End If

      CopyBaseAnim(False)
    End If
  End Sub

  ''' <summary>
  ''' Up to three passes. The first depends on where position 6 is playing. The second
  ''' (HaveReRolled) races the runner from first to third against FielderDie, and the third
  ''' (HaveDoubleReRolled) races the batter to second.
  ''' </summary>
  Public Sub Rare_111_4_02()
    If glGame(glData.RTSGame).pitch.HaveReRolled = False Then
      ShowChartBook("RarePlay111", "04")

      glGame(glData.RTSGame).ThisPBP.Fielder(1) = 6

      ' fAdjustInf turns the fielding team's infield setting for position 6 into 2, 1 or 0, which
      ' select the in, halfway and back chart keys. Any other value matches no case.
      Select Case fAdjustInf(glGame(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).Infield(glGame(glData.RTSGame).ThisPBP.Fielder(1)))
        ' Playing in: when fSingleWins(False) is True the batter gets a plain single. Otherwise
        ' the runner from first takes second (6) and a type-4 re-roll goes to the batting side for
        ' his try at third.
        Case 2 : If fSingleWins(False) = True Then
            ShowChartBook("RarePlay111", "04INGW")

            Hit(1, 0)
            CopyBaseAnim()
          Else
            ShowChartBook("RarePlay111", "04IN")

            Hit(1, 1)
            glGame(glData.RTSGame).ThisPBP.BaseResult(1) = 6

            CopyBaseAnim()

            glGame(glData.RTSGame).pitch.NeedReRoll = 4
            glGame(glData.RTSGame).pitch.ReRollTeam = glGame(glData.RTSGame).Bat
            glGame(glData.RTSGame).ReRollString_New = "Speed:OUT:Safe"
          End If
        Case 1
          ShowChartBook("RarePlay111", "04HW")

          glGame(glData.RTSGame).ThisPBP.Result = 6
          glGame(glData.RTSGame).ThisPBP.Fielder(2) = 4
          glGame(glData.RTSGame).ThisPBP.Out(2) = 1
          glGame(glData.RTSGame).ThisPBP.BaseResult(1) = 2
          ' With fewer than two outs the force at second is not the third out, so the runners
          ' advance and the batter reaches first. With two outs the inning ends on the force.
          If glGame(glData.RTSGame).Outs < 2 Then
            AdvanceRunnersChartBook(1)
            glGame(glData.RTSGame).ThisPBP.BaseResult(0) = 5
          End If
          CopyBaseAnim()
        Case 0
          ShowChartBook("RarePlay111", "04BACK")

          If glGame(glData.RTSGame).Auto = False Then ShowCol4Fielder(False, False, True)

          ' Playing back: if position 6 is faster than the runner from first, he gets the force at
          ' second. Otherwise everyone is safe on a single.
          If fGetFielderSpeed(6) > fGetRunner(1).Speed Then
            ShowChartBook("RarePlay111", "04BACKH")

            glGame(glData.RTSGame).ThisPBP.Result = 6
            glGame(glData.RTSGame).ThisPBP.Fielder(2) = 4
            glGame(glData.RTSGame).ThisPBP.Out(2) = 1
            glGame(glData.RTSGame).ThisPBP.BaseResult(1) = 2

            If glGame(glData.RTSGame).Outs < 2 Then AdvanceRunnersChartBook(1)

            glGame(glData.RTSGame).ThisPBP.BaseResult(0) = 5
          Else
            ShowChartBook("RarePlay111", "04BACKNH")

            Hit(1, 0)
          End If

          CopyBaseAnim()
      End Select
    End If

    ' The HaveDoubleReRolled test keeps this block from running again on the third pass.
    If glGame(glData.RTSGame).pitch.HaveReRolled = True And glGame(glData.RTSGame).pitch.HaveDoubleReRolled = False Then
      glGame(glData.RTSGame).pitch.NeedReRoll = 0

      ' A die above the runner's speed means he is thrown out at third on an 8-5 relay, and the
      ' batter takes second (6). Otherwise the runner is safe at third and a type-3 re-roll goes
      ' to the batting side for the batter.
      If glGame(glData.RTSGame).Dice.FielderDie > fGetRunner(1).Speed Then
        ShowChartBook("RarePlay111", "04INH")

        glGame(glData.RTSGame).ThisPBP.Fielder(1) = 8
        glGame(glData.RTSGame).ThisPBP.Fielder(2) = 5
        glGame(glData.RTSGame).ThisPBP.Out(2) = 1
        glGame(glData.RTSGame).ThisPBP.BaseResult(1) = 3
        glGame(glData.RTSGame).ThisPBP.BaseResult(0) = 6
      Else
        ShowChartBook("RarePlay111", "04INNH")

        glGame(glData.RTSGame).ThisPBP.BaseResult(1) = 7

        glGame(glData.RTSGame).pitch.NeedReRoll = 3
        glGame(glData.RTSGame).pitch.ReRollTeam = glGame(glData.RTSGame).Bat
        glGame(glData.RTSGame).ReRollString_New = "Speed:OUT:Safe"
      End If

      CopyBaseAnim()
    End If

    If glGame(glData.RTSGame).pitch.HaveDoubleReRolled = True Then
      glGame(glData.RTSGame).pitch.NeedReRoll = 0

      ' Third pass: a die above fGetBatterSpeed gets the batter out at second on an 8-5-4 relay.
      ' Otherwise he is safe at second.
      If glGame(glData.RTSGame).Dice.FielderDie > fGetBatterSpeed() Then
        ShowChartBook("RarePlay111", "04INH2")

        glGame(glData.RTSGame).ThisPBP.Fielder(1) = 8
        glGame(glData.RTSGame).ThisPBP.Fielder(2) = 5
        glGame(glData.RTSGame).ThisPBP.Fielder(3) = 4
        glGame(glData.RTSGame).ThisPBP.Out(3) = 1
        glGame(glData.RTSGame).ThisPBP.BaseResult(0) = 2
      Else
        ShowChartBook("RarePlay111", "04INNH2")

        glGame(glData.RTSGame).ThisPBP.BaseResult(0) = 6
      End If

      CopyBaseAnim()
    End If
  End Sub

  ''' <summary>
  ''' The first pass marks a possible error by an outfielder and asks the fielding side for a type-2
  ''' re-roll. The second pass branches on pitch.err.
  ''' </summary>
  Public Sub Rare_111_5_01()
    If glGame(glData.RTSGame).pitch.HaveReRolled = False Then
      ' 8 - Outs picks the outfielder: 0 outs gives 8 and 1 out gives 7. That number then forms
      ' the glComm keys, for example "FN8" and "FNS8".
      glGame(glData.RTSGame).ThisPBP.Fielder(1) = 8 - glGame(glData.RTSGame).Outs
      glComm.DirF = UCase$(fGetFieldPos(glGame(glData.RTSGame).ThisPBP.Fielder(1)))
      glComm.Misc = "FN" & Format$(glGame(glData.RTSGame).ThisPBP.Fielder(1), "")
      glComm.DR = "FNS" & Format$(glGame(glData.RTSGame).ThisPBP.Fielder(1), "")

      ShowChartBook("RarePlay111", "050")

      ' fHome and fVisitor choose the side-specific error text. If neither is True, no extra text
      ' is shown.
      If fHome() Then
        ShowChartBook("RarePlayHFA", "ErrorH")
      Else
        If fVisitor() Then
          ShowChartBook("RarePlayHFA", "ErrorV")
        End If
      End If

      ' The error fielder is stored on both pitch and ThisPBP so that both hold the same position.
      glGame(glData.RTSGame).pitch.ErrorFielder = glGame(glData.RTSGame).ThisPBP.Fielder(1)
      glGame(glData.RTSGame).ThisPBP.ErrorFielder = glGame(glData.RTSGame).pitch.ErrorFielder

      glGame(glData.RTSGame).pitch.NeedReRoll = 2
      glGame(glData.RTSGame).pitch.ReRollTeam = 1 - glGame(glData.RTSGame).Bat
    End If

    If glGame(glData.RTSGame).pitch.HaveReRolled = True Then
      glGame(glData.RTSGame).pitch.NeedReRoll = 0

      ' An error gives Result 11, and every runner and the batter move up exactly one base. No
      ' error is a plain fly out.
      If glGame(glData.RTSGame).pitch.err = True Then
        ShowChartBook("RarePlay111", "050H")

        glGame(glData.RTSGame).ThisPBP.Result = 11
        glGame(glData.RTSGame).ThisPBP.BaseResult(1) = 6
        glGame(glData.RTSGame).ThisPBP.BaseResult(2) = 7
        glGame(glData.RTSGame).ThisPBP.BaseResult(3) = 8
        glGame(glData.RTSGame).ThisPBP.BaseResult(0) = 5
      Else
        ShowChartBook("RarePlay111", "050NH")

        FlyOut()
      End If

      CopyBaseAnim()
    End If
  End Sub

  ''' <summary>
  ''' Two outs: always position 9, with the same error re-roll as the 0–1 out case. An error moves
  ''' every runner two bases (to third or home) and puts the batter on first. CopyBaseAnim runs only
  ''' in the error branch.
  ''' </summary>
  Public Sub Rare_111_5_2()
    If glGame(glData.RTSGame).pitch.HaveReRolled = False Then
      glGame(glData.RTSGame).ThisPBP.Fielder(1) = 9
      glComm.DirF = fGetFieldPos(glGame(glData.RTSGame).ThisPBP.Fielder(1))

      ShowChartBook("RarePlay111", "052")

      If fHome() Then
        ShowChartBook("RarePlayHFA", "ErrorH")
      Else
        If fVisitor() Then
          ShowChartBook("RarePlayHFA", "ErrorV")
        End If
      End If

      glGame(glData.RTSGame).pitch.ErrorFielder = glGame(glData.RTSGame).ThisPBP.Fielder(1)
      glGame(glData.RTSGame).ThisPBP.ErrorFielder = glGame(glData.RTSGame).pitch.ErrorFielder

      glGame(glData.RTSGame).pitch.NeedReRoll = 2
      glGame(glData.RTSGame).pitch.ReRollTeam = 1 - glGame(glData.RTSGame).Bat
    End If

    If glGame(glData.RTSGame).pitch.HaveReRolled = True Then
      glGame(glData.RTSGame).pitch.NeedReRoll = 0

      If glGame(glData.RTSGame).pitch.err = True Then
        ShowChartBook("RarePlay111", "052H")

        glGame(glData.RTSGame).ThisPBP.Result = 11
        glGame(glData.RTSGame).ThisPBP.BaseResult(1) = 7
        glGame(glData.RTSGame).ThisPBP.BaseResult(2) = 8
        glGame(glData.RTSGame).ThisPBP.BaseResult(3) = 8
        glGame(glData.RTSGame).ThisPBP.BaseResult(0) = 5

        CopyBaseAnim()
      Else
        ShowChartBook("RarePlay111", "052NH")
        FlyOut()
      End If
    End If
  End Sub

  ''' <summary>
  ''' 0–1 outs: shows the chart text and offers option 31 through CBOption. When HaveReRolled is
  ''' True the sub does nothing.
  ''' </summary>
  Public Sub Rare_111_6_01()
    If glGame(glData.RTSGame).pitch.HaveReRolled = False Then
      ShowChartBook("RarePlay111", "060")

      glGame(glData.RTSGame).pitch.CBOption = 31
    End If
  End Sub

  ''' <summary>
  ''' Two outs: the fielding side re-rolls (type 7) against the defense rating of position 7. A die
  ''' above the rating is a hit, a single if fSingleWins(False) is True and otherwise a double. A
  ''' die at or below the rating is a fly out.
  ''' </summary>
  Public Sub Rare_111_6_2()
    If glGame(glData.RTSGame).pitch.HaveReRolled = False Then
      ShowChartBook("RarePlay111", "062")

      If fHome() Then
        ShowChartBook("RarePlayHFA", "DefH")
      Else
        If fVisitor() Then
          ShowChartBook("RarePlayHFA", "DefV")
        End If
      End If

      glGame(glData.RTSGame).ThisPBP.Fielder(1) = 7

      glGame(glData.RTSGame).pitch.NeedReRoll = 7
      glGame(glData.RTSGame).pitch.ReRollTeam = 1 - glGame(glData.RTSGame).Bat
      glGame(glData.RTSGame).ReRollString_New = "Def:Hit:OUT"
    End If

    If glGame(glData.RTSGame).pitch.HaveReRolled = True Then
      glGame(glData.RTSGame).pitch.NeedReRoll = 0

      If glGame(glData.RTSGame).Dice.FielderDie > fGetFielderDef(7) Then
        If fSingleWins(False) = True Then
          ShowChartBook("RarePlay111", "062HGW")

          Hit(1, 0)
        Else
          ShowChartBook("RarePlay111", "062H")

          Hit(2, 0)
        End If
      Else
        ShowChartBook("RarePlay111", "062NH")

        FlyOut()
      End If

      CopyBaseAnim()
    End If
  End Sub

  ''' <summary>
  ''' The first pass records the batter out at first unassisted by position 3 and offers option 32.
  ''' The second pass takes the runner named by pitch.RunnerChoice and compares FielderDie with his
  ''' speed.
  ''' </summary>
  Public Sub Rare_111_7_01()
    If glGame(glData.RTSGame).pitch.HaveReRolled = False Then
      ShowChartBook("RarePlay111", "070")

      glGame(glData.RTSGame).ThisPBP.Fielder(1) = 3
      glGame(glData.RTSGame).ThisPBP.Result = 6
      glGame(glData.RTSGame).ThisPBP.BaseResult(0) = 1
      glGame(glData.RTSGame).ThisPBP.Out(1) = 1

      glGame(glData.RTSGame).pitch.CBOption = 32
    End If

    If glGame(glData.RTSGame).pitch.HaveReRolled = True Then
      glGame(glData.RTSGame).pitch.NeedReRoll = 0

      If glGame(glData.RTSGame).Dice.FielderDie > fGetRunner(glGame(glData.RTSGame).pitch.RunnerChoice).Speed Then
        ShowChartBook("RarePlay111", "070H")

        ' A die above the speed retires the chosen runner at the next base, with the putout by 4,
        ' 5 or 2 depending on his base. For example, the runner from second gets BaseResult(2) 3.
        ' A RunnerChoice outside 1–3 adds no second out.
        Select Case glGame(glData.RTSGame).pitch.RunnerChoice
          Case 1
            glGame(glData.RTSGame).ThisPBP.Fielder(2) = 4
            glGame(glData.RTSGame).ThisPBP.BaseResult(1) = 2
            glGame(glData.RTSGame).ThisPBP.Out(2) = 1
          Case 2
            glGame(glData.RTSGame).ThisPBP.Fielder(2) = 5
            glGame(glData.RTSGame).ThisPBP.BaseResult(2) = 3
            glGame(glData.RTSGame).ThisPBP.Out(2) = 1
          Case 3
            glGame(glData.RTSGame).ThisPBP.Fielder(2) = 2
            glGame(glData.RTSGame).ThisPBP.BaseResult(3) = 4
            glGame(glData.RTSGame).ThisPBP.Out(2) = 1
        End Select
      Else
        ShowChartBook("RarePlay111", "070NH")
      End If

      ' The sum counts the batter's out from Out(1). With 1 out and a runner retired it reaches 3
      ' and nobody advances. With 0 outs it is 2, so the remaining runners move up one base.
      If glGame(glData.RTSGame).Outs + glGame(glData.RTSGame).ThisPBP.Out(1) + glGame(glData.RTSGame).ThisPBP.Out(2) < 3 Then
        AdvanceRunnersChartBook(1)

        ShowChartBook("RarePlay111", "070Adv")
      End If

      CopyBaseAnim()
    End If
  End Sub

  ''' <summary>
  ''' Two outs: a single die from fGetInternetDie decides without a re-roll. An odd die is a
  ''' strikeout and an even die is a walk.
  ''' </summary>
  Public Sub Rare_111_7_2()
    ShowChartBook("RarePlay111", "072")

    Dim Die As Integer = fGetInternetDie()

    If Die Mod 2 = 1 Then
      StrikeOut()
      ShowChartBook("RarePlay111", "072O")
    Else
      ShowChartBook("RarePlay111", "072E")
      BaseOnBalls(False)
      CopyBaseAnim()
    End If
  End Sub

  Public Sub Rare_111_8_01()
    If glGame(glData.RTSGame).pitch.HaveReRolled = False Then
      If glGame(glData.RTSGame).Outs = 0 Then
        glComm.DirF = "RIGHT CENTER (RF)"
      Else
        glComm.DirF = "LEFT CENTER (LF)"
      End If

      ' 9 - Outs * 2 matches the field named in DirF: 0 outs gives 9 and 1 out gives 7.
      glGame(glData.RTSGame).ThisPBP.Fielder(1) = 9 - glGame(glData.RTSGame).Outs * 2

      glComm.Misc = "FN" & Format$(glGame(glData.RTSGame).ThisPBP.Fielder(1), "")
      glComm.DR = "FNS" & Format$(glGame(glData.RTSGame).ThisPBP.Fielder(1), "")

      ShowChartBook("RarePlay111", "080")

      If fHome() Then
        ShowChartBook("RarePlayHFA", "ErrorH")
      Else
        If fVisitor() Then
          ShowChartBook("RarePlayHFA", "ErrorV")
        End If
      End If

      glGame(glData.RTSGame).pitch.ErrorFielder = glGame(glData.RTSGame).ThisPBP.Fielder(1)
      glGame(glData.RTSGame).ThisPBP.ErrorFielder = glGame(glData.RTSGame).pitch.ErrorFielder

      glGame(glData.RTSGame).pitch.NeedReRoll = 2
      glGame(glData.RTSGame).pitch.ReRollTeam = 1 - glGame(glData.RTSGame).Bat
    End If

    If glGame(glData.RTSGame).pitch.HaveReRolled = True Then
      glGame(glData.RTSGame).pitch.NeedReRoll = 0

      ' An error scores every runner (8) while the batter is thrown out at third on an 8-5 relay.
      ' No error is a fly out, after which the runner from third scores and the runner from second
      ' takes third.
      If glGame(glData.RTSGame).pitch.err = True Then
        ShowChartBook("RarePlay111", "080H")

        glGame(glData.RTSGame).ThisPBP.Result = 11
        glGame(glData.RTSGame).ThisPBP.BaseResult(1) = 8
        glGame(glData.RTSGame).ThisPBP.BaseResult(2) = 8
        glGame(glData.RTSGame).ThisPBP.BaseResult(3) = 8
        glGame(glData.RTSGame).ThisPBP.Fielder(1) = 8
        glGame(glData.RTSGame).ThisPBP.Fielder(2) = 5
        glGame(glData.RTSGame).ThisPBP.BaseResult(0) = 3
        glGame(glData.RTSGame).ThisPBP.Out(2) = 1
      Else
        ShowChartBook("RarePlay111", "080NH")
        FlyOut()
        glGame(glData.RTSGame).ThisPBP.BaseResult(3) = 8
        glGame(glData.RTSGame).ThisPBP.BaseResult(2) = 7
      End If
      CopyBaseAnim()
    End If
  End Sub

  ''' <summary>
  ''' Two outs: a type-18 re-roll for the fielding side against fGetCatcherPB. A die above it is a
  ''' passed ball. Otherwise the pitch has no action.
  ''' </summary>
  Public Sub Rare_111_8_2()
    If glGame(glData.RTSGame).pitch.HaveReRolled = False Then
      ShowChartBook("RarePlay111", "082")

      glGame(glData.RTSGame).ThisPBP.Fielder(1) = 2

      glGame(glData.RTSGame).pitch.NeedReRoll = 18
      glGame(glData.RTSGame).pitch.ReRollTeam = 1 - glGame(glData.RTSGame).Bat
      glGame(glData.RTSGame).ReRollString_New = "PB:PB:---"
    End If

    If glGame(glData.RTSGame).pitch.HaveReRolled = True Then
      glGame(glData.RTSGame).pitch.NeedReRoll = 0

      If glGame(glData.RTSGame).Dice.FielderDie > fGetCatcherPB() Then
        ShowChartBook("RarePlay111", "082H")

        PassedBall()
      Else
        ShowChartBook("RarePlay111", "082NH")
        NoActionPitch()
        glGame(glData.RTSGame).ThisPBP.BFPBatter = False
        glGame(glData.RTSGame).ThisPBP.ForwardBatter = False
      End If

      CopyBaseAnim()
    End If
  End Sub

  ''' <summary>
  ''' A single pass: a grounder to position 4, where that position's fAdjustInf value selects in
  ''' (2), halfway (1) or back (0). CopyBaseAnim runs after whichever branch is taken.
  ''' </summary>
  Public Sub Rare_111_9_02()
    ShowChartBook("RarePlay111", "09")

    glGame(glData.RTSGame).ThisPBP.Fielder(1) = 4

    Select Case fAdjustInf(glGame(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).Infield(glGame(glData.RTSGame).ThisPBP.Fielder(1)))
      ' Playing in: an error by 4 sets pitch.err directly here and moves everyone up one base.
      Case 2
        ShowChartBook("RarePlay111", "09IN")
        glGame(glData.RTSGame).pitch.ErrorFielder = glGame(glData.RTSGame).ThisPBP.Fielder(1)
        glGame(glData.RTSGame).ThisPBP.ErrorFielder = glGame(glData.RTSGame).pitch.ErrorFielder
        glGame(glData.RTSGame).ThisPBP.Result = 11
        glGame(glData.RTSGame).pitch.err = True
        glGame(glData.RTSGame).ThisPBP.BaseResult(1) = 6
        glGame(glData.RTSGame).ThisPBP.BaseResult(2) = 7
        glGame(glData.RTSGame).ThisPBP.BaseResult(3) = 8
        glGame(glData.RTSGame).ThisPBP.BaseResult(0) = 5
      Case 1
        ' Halfway with two outs: the force at second by 6 ends the inning, and the batter is safe
        ' at first.
        If glGame(glData.RTSGame).Outs = 2 Then
          ShowChartBook("RarePlay111", "09HW2O")
          glGame(glData.RTSGame).ThisPBP.Result = 6
          glGame(glData.RTSGame).ThisPBP.Fielder(2) = 6
          glGame(glData.RTSGame).ThisPBP.Out(2) = 1
          glGame(glData.RTSGame).ThisPBP.BaseResult(1) = 2
          glGame(glData.RTSGame).ThisPBP.BaseResult(0) = 5
        Else
          ' An fGetFielderDef(3) of 1 makes it a double play, 4-6-3. With no outs only two outs
          ' are made, so the runner from third scores.
          If fGetFielderDef(3) = 1 Then
            ShowChartBook("RarePlay111", "09HWNE")
            glGame(glData.RTSGame).ThisPBP.Result = 6
            glGame(glData.RTSGame).ThisPBP.Fielder(2) = 6
            glGame(glData.RTSGame).ThisPBP.Out(2) = 1
            glGame(glData.RTSGame).ThisPBP.Fielder(3) = 3
            glGame(glData.RTSGame).ThisPBP.Out(3) = 1
            glGame(glData.RTSGame).ThisPBP.BaseResult(1) = 2
            glGame(glData.RTSGame).ThisPBP.BaseResult(0) = 1
            If glGame(glData.RTSGame).Outs = 0 Then
              glGame(glData.RTSGame).ThisPBP.BaseResult(3) = 8
              ShowChartBook("RarePlay111", "09Run")
            End If
          Else
            ' Any other first-base rating: force at second only, batter safe at first. With fewer
            ' than two outs this is followed by a throwing error by 6.
            glGame(glData.RTSGame).ThisPBP.Result = 6
            glGame(glData.RTSGame).ThisPBP.Fielder(2) = 6
            glGame(glData.RTSGame).ThisPBP.Out(2) = 1
            glGame(glData.RTSGame).ThisPBP.BaseResult(1) = 2
            glGame(glData.RTSGame).ThisPBP.BaseResult(0) = 5
            If glGame(glData.RTSGame).Outs < 2 Then
              ' err is False while FinishPitch(True) runs. It is then True, with
              ' ThrowErrorFielder(1) already set, for SetUpThrowError and ErrorFinish.
              glGame(glData.RTSGame).pitch.err = False
              glGame(glData.RTSGame).ThisPBP.ThrowError = True
              FinishPitch(True)

              glGame(glData.RTSGame).ThisPBP.ThrowErrorFielder(1) = 6
              glGame(glData.RTSGame).pitch.err = True
              SetUpThrowError()
              ' If fSingleWins(False) is True, each runner gains one base on the throw (8, 7, 6).
              ' Otherwise the runner from second also scores (8, 8, 6).
              If fSingleWins(False) = True Then
                ShowChartBook("RarePlay111", "09HWEGW")
                glGame(glData.RTSGame).ThisPBP.ThrowBaseResult(3) = 8
                glGame(glData.RTSGame).ThisPBP.ThrowBaseResult(2) = 7
                glGame(glData.RTSGame).ThisPBP.ThrowBaseResult(1) = 6
              Else
                ShowChartBook("RarePlay111", "09HWE")
                glGame(glData.RTSGame).ThisPBP.ThrowBaseResult(3) = 8
                glGame(glData.RTSGame).ThisPBP.ThrowBaseResult(2) = 8
                glGame(glData.RTSGame).ThisPBP.ThrowBaseResult(1) = 6
              End If
              ErrorFinish()
            End If
          End If
        End If
      ' Playing back: force at second by 6, with the batter safe at first.
      Case 0
        ShowChartBook("RarePlay111", "09BACK")
        glGame(glData.RTSGame).ThisPBP.Result = 6
        glGame(glData.RTSGame).ThisPBP.Fielder(2) = 6
        glGame(glData.RTSGame).ThisPBP.Out(2) = 1
        glGame(glData.RTSGame).ThisPBP.BaseResult(1) = 2
        glGame(glData.RTSGame).ThisPBP.BaseResult(0) = 5
    End Select
    CopyBaseAnim()
  End Sub

  ''' <summary>
  ''' A type-41 re-roll for the fielding side against fGetPitcher41. A die above it is a strikeout.
  ''' Otherwise Balls2 is set and the pitch has no action.
  ''' </summary>
  Public Sub Rare_111_10_02()
    If glGame(glData.RTSGame).pitch.HaveReRolled = False Then
      ShowChartBook("RarePlay111", "10")

      glGame(glData.RTSGame).pitch.NeedReRoll = 41
      glGame(glData.RTSGame).pitch.ReRollTeam = 1 - glGame(glData.RTSGame).Bat
      glGame(glData.RTSGame).ReRollString_New = "Row 4:K:---"
    End If

    If glGame(glData.RTSGame).pitch.HaveReRolled = True Then
      glGame(glData.RTSGame).pitch.NeedReRoll = 0

      If glGame(glData.RTSGame).Dice.FielderDie > fGetPitcher41() Then
        StrikeOut()

        ' The key uses Outs as read after StrikeOut returns, so a value of 1 gives "101H".
        ShowChartBook("RarePlay111", "10" & Format$(glGame(glData.RTSGame).Outs, "") & "H")

        ' AutoPitch is 2 - Outs: 0 gives 2, 1 gives 1 and 2 gives 0.
        glGame(glData.RTSGame).AutoPitch = 2 - glGame(glData.RTSGame).Outs
      Else
        ShowChartBook("RarePlay111", "10NH")

        glGame(glData.RTSGame).Balls2 = True
        NoActionPitch()
        glGame(glData.RTSGame).ThisPBP.BFPBatter = False
        glGame(glData.RTSGame).ThisPBP.ForwardBatter = False
      End If
    End If
  End Sub

  ''' <summary>
  ''' Any out count: a walk, followed by PutLossOfCommand, with no re-roll.
  ''' </summary>
  Public Sub Rare_111_11_02()
    ShowChartBook("RarePlay111", "11")

    BaseOnBalls(False)

    PutLossOfCommand()

    CopyBaseAnim()
  End Sub

  ''' <summary>
  ''' 0–1 outs: a drive that center field (position 8) plays, while DirF and the FN keys name the
  ''' corner, 9 with no outs and 7 otherwise.
  ''' </summary>
  Public Sub Rare_111_12_01()
    If glGame(glData.RTSGame).Outs = 0 Then
      ' Right Center Field
      glComm.DirF = "RIGHT CENTER FIELD (RF and CF)"
      glComm.Misc = "FN9"
      glComm.DR = "FNS9"
    Else
      ' Left Center Field
      glComm.DirF = "LEFT CENTER FIELD (LF and CF)"
      glComm.Misc = "FN7"
      glComm.DR = "FNS7"
    End If

    ShowChartBook("RarePlay111", "120")

    glGame(glData.RTSGame).ThisPBP.Fielder(1) = 8
    If glGame(glData.RTSGame).Auto = False Then ShowCol4Fielder(False, True)

    ' If the batter's speed is above the arm of position 8, it is a four-base hit. Otherwise
    ' Hit(2, 1) is followed by the batter being thrown out at third on an 8-4-5 relay.
    If fGetBatterSpeed() > fGetFielderArm(8) Then
      ShowChartBook("RarePlay111", "120H")
      Hit(4, 0)
    Else
      ShowChartBook("RarePlay111", "120NH")
      Hit(2, 1)

      glGame(glData.RTSGame).ThisPBP.Fielder(1) = 8
      glGame(glData.RTSGame).ThisPBP.Fielder(2) = 4
      glGame(glData.RTSGame).ThisPBP.Fielder(3) = 5
      glGame(glData.RTSGame).ThisPBP.Out(3) = 1
      glGame(glData.RTSGame).ThisPBP.BaseResult(0) = 3
    End If

    ' Pos repeats the corner position: 9 - 0 * 2 = 9 and 9 - 1 * 2 = 7.
    Dim Pos As Integer = 9 - glGame(glData.RTSGame).Outs * 2

    ' When fGetNoPinchHitters for the fielding side is 0, no injury is recorded and the corner
    ' player's defense at Pos is set to 1 instead.
    If fGetNoPinchHitters(1 - glGame(glData.RTSGame).Bat) = 0 Then
      ShowChartBook("RarePlay111", "120NI")

      Dim PlayerNum As Integer = glGame(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).Field(Pos)
      ' Field(Pos) gives a slot that is turned into the player's id through glGA BatStats. That id
      ' is then used to index BatRoster.
      PlayerNum = glGA(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).BatStats(PlayerNum).id
      glGame(glData.RTSGame).glTeam(1 - glGame(glData.RTSGame).Bat).BatRoster(PlayerNum).Fielding(Pos).Def = 1
    Else
      ShowChartBook("RarePlay111", "120I")
      ' Otherwise the corner player is marked injured in glGA and the fielding team is flagged
      ' NeedSub.
      glGA(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).BatStats(glGame(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).Field(Pos)).Injured = True
      glGame(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).NeedSub = True
    End If

    CopyBaseAnim()
  End Sub

  ''' <summary>
  ''' Two outs: a single die with no re-roll, where odd is no action and even is a four-base hit.
  ''' Everything here runs only while HaveReRolled is False.
  ''' </summary>
  Public Sub Rare_111_12_2()
    If glGame(glData.RTSGame).pitch.HaveReRolled = False Then
      ShowChartBook("RarePlay111", "122")

      Dim Die As Integer = fGetInternetDie()

      If Die Mod 2 = 1 Then
        ShowChartBook("RarePlay111", "122O")

        NoActionPitch()
        glGame(glData.RTSGame).ThisPBP.BFPBatter = False
        glGame(glData.RTSGame).ThisPBP.ForwardBatter = False
      Else
        ShowChartBook("RarePlay111", "122E")

        Hit(4, 0)

        CopyBaseAnim()
      End If
    End If
  End Sub


#End Region

End Module
