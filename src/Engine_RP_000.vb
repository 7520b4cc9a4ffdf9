''' <summary>
''' Resolves the rare-play outcome of a pitch. RP000 rolls a rare-play number, stores it in
''' ThisPBP.RPR and, using that number and the current out count, passes control to one Rare_000_*
''' handler. Most handlers work in two or three passes over the same game state. A first call shows
''' a chart, picks fielders and asks the fielding team (1 - Bat) for a re-roll through
''' pitch.NeedReRoll and ReRollString_New. A later call, once pitch.HaveReRolled (and for some plays
''' pitch.HaveDoubleReRolled) is true, clears NeedReRoll, reads Dice.FielderDie and compares it with
''' a fielder, catcher, pitcher or batter rating to write the result into ThisPBP. The
''' home-advantage functions choose an extra chart and in some plays change the outcome, while the
''' brawl, field-reduction and left-on-base helpers finish plays that eject players, lower a
''' player's ratings or end the game early; all state lives in the glGame and glGA entries indexed
''' by glData.RTSGame.
''' </summary>
Module Engine_RP_000

    Public Sub RP000()

        ' RarePlayRoll(0) gives the number that picks the play, and it is kept in ThisPBP.RPR for
        ' the rest of the play's processing. A value outside 2 to 12 matches no Case, so nothing
        ' happens for it.
        glGame(glData.RTSGame).ThisPBP.RPR = glGame(glData.RTSGame).Dice.RarePlayRoll(0)

        Select Case glGame(glData.RTSGame).ThisPBP.RPR
            Case 2'First Base Home Run
                ' Roll 2 with no outs takes the plain path. With one or two outs, Rare_000_2_12
                ' may end the game first.
                Select Case glGame(glData.RTSGame).Outs
                    Case 0 : Rare_000_2_0()
                    Case Else : Rare_000_2_12()
                End Select

            Case 3'Higher on Foul Fly
                ' For rolls 3 and 4, each out count has its own handler. An out count outside 0 to
                ' 2 matches none of them, and the roll then has no effect.
                Select Case glGame(glData.RTSGame).Outs
                    Case 0 : Rare_000_3_0()
                    Case 1 : Rare_000_3_1()
                    Case 2 : Rare_000_3_2()
                End Select

            Case 4'Lower on Foul Fly
                Select Case glGame(glData.RTSGame).Outs
                    Case 0 : Rare_000_4_0()
                    Case 1 : Rare_000_4_1()
                    Case 2 : Rare_000_4_2()
                End Select

            ' Rolls 5, 6, 7 and 9 use one handler for every out count. That handler reads Outs
            ' itself to pick the fielder or the chart.
            Case 5 : Rare_000_5_02() 'Catcher Error
            Case 6 : Rare_000_6_02() '1B and 2B Error
            Case 7 : Rare_000_7_02() 'LCF Bober
            Case 8
                ' Two outs go to the version where a beaten catcher is charged an error instead of
                ' giving up a single.
                Select Case glGame(glData.RTSGame).Outs
                    Case 2 : Rare_000_8_2() 'Sacrifice bunt hit
                    Case 0, 1 : Rare_000_8_01()
                End Select

            Case 9 : Rare_000_9_02() 'Fly Ball fielder injury
            Case 10
                Select Case glGame(glData.RTSGame).Outs
                    Case 0 : Rare_000_10_0()
                    Case 1 : Rare_000_10_1()
                    Case 2 : Rare_000_10_02_New()
                End Select

            Case 11
                Select Case glGame(glData.RTSGame).Outs
                    Case 0 : Rare_000_11_0() 'Error Only at 2B
                    Case 1 : Rare_000_11_1() '1B, 2B and SS, Error returns Walk
                    Case 2 : Rare_000_11_2() '1B, 2B and SS, Error ends Inning
                End Select

            Case 12
                ' With two outs, roll 12 goes to rare_000_12_2_New, the passed-ball-and-walk play,
                ' not to Rare_000_12_2.
                Select Case glGame(glData.RTSGame).Outs
                    Case 0 : Rare_000_12_0()
                    Case 1 : Rare_000_12_1()
                    Case 2 : rare_000_12_2_New() 'Passed Ball / WP / Pitch
                End Select
        End Select
    End Sub

    ''' <summary>
    ''' Handles roll 2 without ending the game. In a dome only the dome chart shows. Otherwise each
    ''' team's current pitcher aged 30 or more is marked Tired with TempB cleared, and a pitcher
    ''' whose team is batting is also flagged in SitDownPitcher. Both pitchers can be affected in
    ''' one call, and every path ends as a no-action pitch.
    ''' </summary>
    Sub Rare_000_2_0()

        If glGame(glData.RTSGame).Park.Dome = True Then
            ShowChartBook("RarePlay000", "020DOME", False, False)
            ' The GoTo skips the age checks, so no pitcher is tired in a dome.
            GoTo NoHomerShow
        End If

        ShowChartBook("RarePlay000", "020", False, False)

        'Pitchers Visiting Team
        If fGetPitcherAge(0) >= 30 Then
            ShowChartBook("RarePlay000", "020VisP", False, False)

            glGA(glData.RTSGame).Team(0).PitchStats(glGame(glData.RTSGame).Team(0).PitcherUp).Tired = True
            glGA(glData.RTSGame).Team(0).PitchStats(glGame(glData.RTSGame).Team(0).PitcherUp).TempB = False

            ' SitDownPitcher is set only when team 0 is the batting team. Its Tired flag is set
            ' either way.
            If glGame(glData.RTSGame).Bat = 0 Then
                glGame(glData.RTSGame).SitDownPitcher(glGame(glData.RTSGame).Bat) = True
            End If
        End If

        'Pitchers Home Team
        If fGetPitcherAge(1) >= 30 Then
            ShowChartBook("RarePlay000", "020HomP", False, False)

            If glGame(glData.RTSGame).Bat = 1 Then
                glGame(glData.RTSGame).SitDownPitcher(glGame(glData.RTSGame).Bat) = True
            End If

            glGA(glData.RTSGame).Team(1).PitchStats(glGame(glData.RTSGame).Team(1).PitcherUp).Tired = True
            glGA(glData.RTSGame).Team(1).PitchStats(glGame(glData.RTSGame).Team(1).PitcherUp).TempB = False
        End If

        ' The None chart needs both ages under 30. fGetPitcherAge is called again here rather than
        ' reusing the earlier results.
        If fGetPitcherAge(0) < 30 And fGetPitcherAge(1) < 30 Then
            ShowChartBook("RarePlay000", "020None", False, False)
        End If

NoHomerShow:
        ' Shared exit. The pitch counts as no action, and BFPBatter and ForwardBatter are both
        ' cleared, the same as the no-homer path of Rare_000_12_0.
        NoActionPitch()
        glGame(glData.RTSGame).ThisPBP.BFPBatter = False
        glGame(glData.RTSGame).ThisPBP.ForwardBatter = False

    End Sub

    ''' <summary>
    ''' With outs already recorded, roll 2 can end the game. When fOfficialEnd is False, the no-out
    ''' handler runs instead. Otherwise, outside a dome, Called records the inning and batting side
    ''' and Over is set.
    ''' </summary>
    Sub Rare_000_2_12()
        If fOfficialEnd() = False Then
            Rare_000_2_0()
            Exit Sub
        End If

        If glGame(glData.RTSGame).Park.Dome = True Then
            ' In a dome the game is not ended, and Called and Over stay untouched.
            ShowChartBook("RarePlay000", "020DOME", False, False)
            GoTo NoHomerShow
        Else
            ShowChartBook("RarePlay000", "021", False, False)
        End If

        ' Called puts the batting side in the hundreds and the inning below it. Inning 7 with Bat
        ' = 1 gives 107; with Bat = 0 it gives 7.
        glGA(glData.RTSGame).Called = glGA(glData.RTSGame).inn_2020 + glGame(glData.RTSGame).Bat * 100

        ' Runners left on base are counted only when the inning is not already complete.
        If glGame(glData.RTSGame).Outs < 3 Then AddCalledLOB()
        glGA(glData.RTSGame).Over = True

NoHomerShow:
        NoActionPitch()
        glGame(glData.RTSGame).ThisPBP.BFPBatter = False
        glGame(glData.RTSGame).ThisPBP.ForwardBatter = False

    End Sub

    'User is Visiting
    Sub Rare_000_3_0()

        ' First pass: picks the pitcher as fielder 1 and asks the fielding team, 1 - Bat, for
        ' re-roll type 7. Nothing in this module sets HaveReRolled, so the resolution block below
        ' runs on a later call.
        If glGame(glData.RTSGame).pitch.HaveReRolled = False Then
            ShowChartBook("RarePlay000", "030", False, False)

            glGame(glData.RTSGame).ThisPBP.Fielder(1) = 1
            glGame(glData.RTSGame).pitch.NeedReRoll = 7
            glGame(glData.RTSGame).pitch.ReRollTeam = 1 - glGame(glData.RTSGame).Bat
            glGame(glData.RTSGame).ReRollString_New = "Def:OUT:Single"
        End If

        If glGame(glData.RTSGame).pitch.HaveReRolled Then
            glGame(glData.RTSGame).pitch.NeedReRoll = 0
            SetFielderDie(False)

            ' A die above the pitcher's defense records the out, with first base (3) as second
            ' fielder. A die at or below it gives a single. Example: with rating 3, a die of 4 is
            ' an out and a die of 3 is a single.
            If glGame(glData.RTSGame).Dice.FielderDie > fGetFielderDef(glGame(glData.RTSGame).ThisPBP.Fielder(1)) Then
                ShowChartBook("RarePlay000", "030H", False, False)

                glGame(glData.RTSGame).ThisPBP.Result = 6
                glGame(glData.RTSGame).ThisPBP.Fielder(2) = 3
                glGame(glData.RTSGame).ThisPBP.Out(2) = 1

            Else
                ShowChartBook("RarePlay000", "030NH", False, False)

                ' On the single, the fielding team's current pitcher also gets ForcedB = -1.
                Hit(1, 0)
                CopyBaseAnim(True)

                'All other situations is in fielderHit

                glGA(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).PitchStats(glGame(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).PitcherUp).ForcedB = -1 '1 Error Fielder One

            End If

        End If

    End Sub

    'User is Home
    Sub Rare_000_3_1()

        ' Same two-pass shape as Rare_000_3_0, with first base as fielder 1, the pitcher as
        ' fielder 2 and re-roll type 8.
        If glGame(glData.RTSGame).pitch.HaveReRolled = False Then
            ShowChartBook("RarePlay000", "031", False, False)

            glGame(glData.RTSGame).ThisPBP.Fielder(1) = 3
            glGame(glData.RTSGame).ThisPBP.Fielder(2) = 1
            glGame(glData.RTSGame).pitch.NeedReRoll = 8
            glGame(glData.RTSGame).pitch.ReRollTeam = 1 - glGame(glData.RTSGame).Bat
            glGame(glData.RTSGame).ReRollString_New = "Def:OUT:Single"
        End If

        If glGame(glData.RTSGame).pitch.HaveReRolled Then
            glGame(glData.RTSGame).pitch.NeedReRoll = 0
            SetFielderDie(False)

            ' The die is compared with the defense of position 1, the pitcher. Above it records
            ' the out with Fielder(2) = 1; otherwise the batter singles.
            If glGame(glData.RTSGame).Dice.FielderDie > fGetFielderDef(1) Then
                ShowChartBook("RarePlay000", "031H", False, False)

                glGame(glData.RTSGame).ThisPBP.Result = 6
                glGame(glData.RTSGame).ThisPBP.Fielder(2) = 1
                glGame(glData.RTSGame).ThisPBP.Out(2) = 1

            Else
                ShowChartBook("RarePlay000", "031NH", False, False)

                Hit(1, 0)
                CopyBaseAnim(True)

                'All other situations is in fielderHit
            End If

        End If

    End Sub

    Sub Rare_000_3_2()

        ' No re-roll here. The play is an error charged to the catcher (2) in both pitch and
        ' ThisPBP, with Result 99, a batter result of 5 and BFPBatter cleared.
        ShowChartBook("RarePlay000", "032", False, False)
        glGame(glData.RTSGame).pitch.ErrorFielder = 2
        glGame(glData.RTSGame).ThisPBP.ErrorFielder = 2

        glGame(glData.RTSGame).pitch.err = True
        glGame(glData.RTSGame).ThisPBP.Result = 99
        glGame(glData.RTSGame).ThisPBP.BaseResult(0) = 5
        glGame(glData.RTSGame).ThisPBP.BFPBatter = False

        CopyBaseAnim(True)

    End Sub

    Sub Rare_000_4_0()

        ' First pass sets the catcher as fielder and asks for re-roll type 18 on the PB:PB:Out
        ' table.
        If glGame(glData.RTSGame).pitch.HaveReRolled = False Then
            ShowChartBook("RarePlay000", "040", False, False)
            glGame(glData.RTSGame).ThisPBP.Fielder(1) = 2
            glGame(glData.RTSGame).pitch.NeedReRoll = 18
            glGame(glData.RTSGame).pitch.ReRollTeam = 1 - glGame(glData.RTSGame).Bat
            glGame(glData.RTSGame).ReRollString_New = "PB:PB:Out"
        End If

        If glGame(glData.RTSGame).pitch.HaveReRolled Then
            glGame(glData.RTSGame).pitch.NeedReRoll = 0
            SetFielderDie(False)

            ' A die above the catcher's passed-ball rating adds the strikeout but also scores a
            ' passed ball. MissedOut and MissedOutTot grow, BaseResult(0) = 5, and both batter
            ' flags are set. A die at or below the rating is an ordinary strikeout.
            If glGame(glData.RTSGame).Dice.FielderDie > fGetCatcherPB() Then
                ShowChartBook("RarePlay000", "040H", False, False)
                PassedBall()
                AddStrikeOut()

                glGame(glData.RTSGame).ThisPBP.Result = 34
                glGame(glData.RTSGame).MissedOut += 1
                glGame(glData.RTSGame).MissedOutTot += 1
                glGame(glData.RTSGame).ThisPBP.BaseResult(0) = 5
                glGame(glData.RTSGame).ThisPBP.BFPBatter = True
                glGame(glData.RTSGame).ThisPBP.ForwardBatter = True
                CopyBaseAnim(True)

            Else
                StrikeOut()
                ShowChartBook("RarePlay000", "040NH", False, False)
            End If

        End If

    End Sub

    'Batter got Injured, Not an Ejection
    Sub Rare_000_4_1()

        ' The batter is found through Lineup(BatterUp), which indexes BatStats. Injured plus
        ' NeedSub flag the batting team for a substitution, and the pitch itself is scored as a
        ' hit-by-pitch.
        glGA(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).BatStats(glGame(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).Lineup(glGame(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).BatterUp)).Injured = True
        glGame(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).NeedSub = True

        HitByPitch(False)

        ShowChartBook("RarePlay000", "041", False, False)
        ' AutoPitch is set to 100 here. Rare_000_8_2 uses 101 and Rare_000_10_1 uses 102.
        glGame(glData.RTSGame).AutoPitch = 100

    End Sub

    ' NEW RULES
    Sub Rare_000_4_2()

        ' First pass records the single before any roll. It names fielders 6, 3 and 4, charges any
        ' error to the second baseman (4) and asks for re-roll type 2. The second pass reads only
        ' pitch.err, not a die.
        If glGame(glData.RTSGame).pitch.HaveReRolled = False Then
            ShowChartBook("RarePlay000", "042", False, False)

            Hit(1, 0)
            CopyBaseAnim(True)

            glGame(glData.RTSGame).ThisPBP.Fielder(1) = 6
            glGame(glData.RTSGame).ThisPBP.Fielder(2) = 3
            glGame(glData.RTSGame).ThisPBP.Fielder(3) = 4
            glGame(glData.RTSGame).pitch.ErrorFielder = 4
            glGame(glData.RTSGame).ThisPBP.ErrorFielder = glGame(glData.RTSGame).pitch.ErrorFielder

            glGame(glData.RTSGame).pitch.NeedReRoll = 2
            glGame(glData.RTSGame).pitch.ReRollTeam = 1 - glGame(glData.RTSGame).Bat

        End If

        If glGame(glData.RTSGame).pitch.HaveReRolled Then
            glGame(glData.RTSGame).pitch.NeedReRoll = 0
            If glGame(glData.RTSGame).pitch.err = True Then
                ShowChartBook("RarePlay000", "042E", False, False)
                glGame(glData.RTSGame).ThisPBP.ThrowError = True
                ' err is cleared only for the FinishPitch call and set back straight after.
                ' FinishPitch therefore sees no error, while SetUpThrowError and ErrorFinish see
                ' err = True.
                glGame(glData.RTSGame).pitch.err = False
                'Add 1 to Error Fielder
                FinishPitch(True, False)
                glGame(glData.RTSGame).pitch.err = True
                glGame(glData.RTSGame).ThisPBP.ThrowErrorFielder(1) = 4

                'New Add Error
                SetUpThrowError()

                ' ThrowBaseResult(1) = 6 is the runner result on the throw-error path.
                ' AddCalledLOB also reads the Throw arrays when ThrowError is set.
                glGame(glData.RTSGame).ThisPBP.ThrowBaseResult(1) = 6
                CopyBaseAnim(True)
                ErrorFinish(False)
            Else
                ShowChartBook("RarePlay000", "042NE", False, False)
                ' Without an error, the play is an out by the third listed fielder, with
                ' BaseResult(0) = 2.
                glGame(glData.RTSGame).ThisPBP.Out(3) = 1
                glGame(glData.RTSGame).ThisPBP.BaseResult(0) = 2
            End If
        End If

    End Sub

#Region "Home Field Advantage"

    ''' <summary>
    ''' Returns True when team 0 is batting, but only with the HomeAdvantage option on. The result
    ''' is also stored in pitch.Home, so a False call overwrites an earlier True; with the option
    ''' off, pitch.Home is left as it was.
    ''' </summary>
    Function fHome() As Boolean

        If glSeasonOptions.HomeAdvantage = 0 Then
            Return False
        End If

        glGame(glData.RTSGame).pitch.Home = (glGame(glData.RTSGame).Bat = 0)

        Return (glGame(glData.RTSGame).Bat = 0)
    End Function

    Function fVisitor() As Boolean

        ' Exit Function returns the Boolean default, False. pitch.Visitor is only ever set to True
        ' here and is never reset.
        If glSeasonOptions.HomeAdvantage = 0 Then Exit Function

        If glGame(glData.RTSGame).Bat = 1 Then
            glGame(glData.RTSGame).pitch.Visitor = True
            Return (glGame(glData.RTSGame).Bat = 1)
        End If

        Return False
    End Function

    ''' <summary>
    ''' Same test as fHome, with the result stored in pitch.HomePlus instead.
    ''' </summary>
    Function fHomePlus() As Boolean

        If glSeasonOptions.HomeAdvantage = 0 Then
            Return False
        End If

        glGame(glData.RTSGame).pitch.HomePlus = (glGame(glData.RTSGame).Bat = 0)

        Return (glGame(glData.RTSGame).Bat = 0)
    End Function

    Function fVisitorPlus() As Boolean

        ' Same as fVisitor, but it sets pitch.VisitorPlus.
        If glSeasonOptions.HomeAdvantage = 0 Then Exit Function

        If glGame(glData.RTSGame).Bat = 1 Then
            glGame(glData.RTSGame).pitch.VisitorPlus = True
            Return (glGame(glData.RTSGame).Bat = 1)
        End If

        Return False
    End Function

#End Region

    Sub Rare_000_5_02()

        If glGame(glData.RTSGame).pitch.HaveReRolled = False Then
            ' The fielder comes from the out count: Mid("789", 1 + Outs, 1) gives 7, 8 or 9 for 0,
            ' 1 or 2 outs. glComm gets that position's upper-case name and FN/FNS codes, e.g. FN8
            ' and FNS8 with one out.
            glGame(glData.RTSGame).ThisPBP.Fielder(1) = Val(Mid("789", 1 + glGame(glData.RTSGame).Outs, 1))
            glComm.DirF = UCase(fGetFieldPos(glGame(glData.RTSGame).ThisPBP.Fielder(1)))
            glComm.Misc = "FN" & Format(glGame(glData.RTSGame).ThisPBP.Fielder(1))
            glComm.DR = "FNS" & Format(glGame(glData.RTSGame).ThisPBP.Fielder(1))

            ShowChartBook("RarePlay000", "05", False, False)

            'Home Field Advantage
            If fHome() Then
                ' fHome is tried first and also sets pitch.Home. fVisitor runs only when fHome is
                ' False, so at most one HFA chart shows.
                ShowChartBook("RarePlayHFA", "ErrorH", False, False)
            ElseIf fVisitor() Then
                ShowChartBook("RarePlayHFA", "ErrorV", False, False)
            End If

            ' The chosen fielder becomes the error fielder, and re-roll type 2 decides whether an
            ' error happened.
            glGame(glData.RTSGame).pitch.NeedReRoll = 2
            glGame(glData.RTSGame).pitch.ErrorFielder = glGame(glData.RTSGame).ThisPBP.Fielder(1)
            glGame(glData.RTSGame).ThisPBP.ErrorFielder = glGame(glData.RTSGame).pitch.ErrorFielder
            glGame(glData.RTSGame).pitch.ReRollTeam = 1 - glGame(glData.RTSGame).Bat
        End If

        ' Second pass, skipped once the double re-roll is done. An error gives Result 11, a batter
        ' result of 6 and a further Arm:Safe:Hold re-roll of type 21. No error is a fly out.
        If glGame(glData.RTSGame).pitch.HaveReRolled And glGame(glData.RTSGame).pitch.HaveDoubleReRolled = False Then
            glGame(glData.RTSGame).pitch.NeedReRoll = 0

            If glGame(glData.RTSGame).pitch.err = True Then
                ShowChartBook("RarePlay000", "05E", False, False)
                glGame(glData.RTSGame).ThisPBP.Result = 11
                glGame(glData.RTSGame).ThisPBP.BaseResult(0) = 6
                CopyBaseAnim(True)
                glGame(glData.RTSGame).pitch.NeedReRoll = 21
                glGame(glData.RTSGame).pitch.ReRollTeam = 1 - glGame(glData.RTSGame).Bat
                glGame(glData.RTSGame).ReRollString_New = "Arm:Safe:Hold"
            Else
                ShowChartBook("RarePlay000", "05NE", False, False)
                FlyOut()

            End If
        End If

        If glGame(glData.RTSGame).pitch.HaveDoubleReRolled = True Then
            glGame(glData.RTSGame).pitch.NeedReRoll = 0
            SetFielderDie(False)

            ' Third pass compares the die with the fielder's arm. Above it changes the batter's
            ' result from 6 to 7; otherwise 6 stays. Either way the base animation is refreshed.
            If glGame(glData.RTSGame).Dice.FielderDie > fGetFielderArm(glGame(glData.RTSGame).ThisPBP.Fielder(1)) Then
                ShowChartBook("RarePlay000", "05H", False, False)
                glGame(glData.RTSGame).ThisPBP.BaseResult(0) = 7
            Else
                ShowChartBook("RarePlay000", "05NH", False, False)
            End If

            CopyBaseAnim(True)
        End If

    End Sub

    Sub Rare_000_6_02()

        If glGame(glData.RTSGame).pitch.HaveReRolled = False Then
            ' The chart key is 06 plus the out count, e.g. 061 with one out, and the H and NH keys
            ' below follow the same pattern.
            ShowChartBook("RarePlay000", "06" & Format(glGame(glData.RTSGame).Outs), False, False)
            'First or Second
            glGame(glData.RTSGame).ThisPBP.Fielder(1) = Val(Mid("516", 1 + glGame(glData.RTSGame).Outs, 1))
            ' Fielder(1) came from Mid("516", 1 + Outs, 1): 5 with no outs, 1 with one out, 6 with
            ' two. First base (3) is always the receiving fielder.
            glGame(glData.RTSGame).ThisPBP.Fielder(2) = 3
            glGame(glData.RTSGame).pitch.NeedReRoll = 8
            glGame(glData.RTSGame).pitch.ReRollTeam = 1 - glGame(glData.RTSGame).Bat
            glGame(glData.RTSGame).ReRollString_New = "Def:OUT:Error"
        End If

        If glGame(glData.RTSGame).pitch.HaveReRolled Then
            glGame(glData.RTSGame).pitch.NeedReRoll = 0
            SetFielderDie(False)

            ' The die is tested against the receiver at first. Above its defense records the out
            ' with Result 6 and batter result 1. Otherwise the fielder picked from the string is
            ' charged an error, with Result 11 and batter result 5.
            If glGame(glData.RTSGame).Dice.FielderDie > fGetFielderDef(glGame(glData.RTSGame).ThisPBP.Fielder(2)) Then
                ShowChartBook("RarePlay000", "06" & Format(glGame(glData.RTSGame).Outs) & "H", False, False)
                glGame(glData.RTSGame).ThisPBP.Result = 6
                glGame(glData.RTSGame).ThisPBP.Fielder(2) = 3
                glGame(glData.RTSGame).ThisPBP.Out(2) = 1
                glGame(glData.RTSGame).ThisPBP.BaseResult(0) = 1
            Else
                ShowChartBook("RarePlay000", "06" & Format(glGame(glData.RTSGame).Outs) & "NH", False, False)
                glGame(glData.RTSGame).ThisPBP.Result = 11
                glGame(glData.RTSGame).pitch.err = True
                glGame(glData.RTSGame).pitch.ErrorFielder = glGame(glData.RTSGame).ThisPBP.Fielder(1)
                glGame(glData.RTSGame).ThisPBP.ErrorFielder = glGame(glData.RTSGame).pitch.ErrorFielder
                glGame(glData.RTSGame).ThisPBP.BaseResult(0) = 5
            End If

            CopyBaseAnim(True)
        End If
    End Sub

    Sub Rare_000_7_02()

        ' The fielder is 9 - Outs: 9 with no outs, 8 with one, 7 with two. It and the glComm
        ' strings are set on every pass, before the re-roll check.
        glGame(glData.RTSGame).ThisPBP.Fielder(1) = 9 - glGame(glData.RTSGame).Outs
        glComm.DirF = UCase(fGetFieldPos(glGame(glData.RTSGame).ThisPBP.Fielder(1)))
        glComm.Misc = "FN" & Format(glGame(glData.RTSGame).ThisPBP.Fielder(1))
        glComm.DR = "FNS" & Format(glGame(glData.RTSGame).ThisPBP.Fielder(1))

        If glGame(glData.RTSGame).pitch.HaveReRolled = False Then
            ' Re-roll type 7 on the Def:Hit:OUT table. The HFA chart follows the same
            ' fHome-then-fVisitor order as Rare_000_5_02.
            glGame(glData.RTSGame).pitch.NeedReRoll = 7

            ShowChartBook("RarePlay000", "07", False, False)

            'Home Field Advantage
            If fHome() Then
                ShowChartBook("RarePlayHFA", "DefH", False, False)
            ElseIf fVisitor() Then
                ShowChartBook("RarePlayHFA", "DefV", False, False)
            End If

            glGame(glData.RTSGame).pitch.ReRollTeam = 1 - glGame(glData.RTSGame).Bat
            glGame(glData.RTSGame).ReRollString_New = "Def:Hit:OUT"
        End If

        If glGame(glData.RTSGame).pitch.HaveReRolled Then
            glGame(glData.RTSGame).pitch.NeedReRoll = 0
            SetFielderDie(False)

            ' At or below the fielder's defense the ball is caught. Above it, the margin sets the
            ' length of the hit.
            If glGame(glData.RTSGame).Dice.FielderDie <= fGetFielderDef(glGame(glData.RTSGame).ThisPBP.Fielder(1)) Then
                ShowChartBook("RarePlay000", "07NH", False, False)
                FlyOut()
            Else
                ShowChartBook("RarePlay000", "07H", False, False)

                ' The margin is at least 1 here. Example: a die of 6 against defense 3 gives 3, a
                ' triple; any margin of 4 or more is a home run.
                Select Case glGame(glData.RTSGame).Dice.FielderDie - fGetFielderDef(glGame(glData.RTSGame).ThisPBP.Fielder(1))
                    Case 1 : ShowChartBook("RarePlay000", "07S", False, False) : Hit(1, 0)
                    Case 2 : ShowChartBook("RarePlay000", "07D", False, False) : Hit(2, 0)
                    Case 3 : ShowChartBook("RarePlay000", "07T", False, False) : Hit(3, 0)
                    Case Else : ShowChartBook("RarePlay000", "07HR", False, False) : Hit(4, 0)
                End Select

                CopyBaseAnim(True)
            End If
        End If

    End Sub

    Sub Rare_000_8_01()

        'Sac Bunt
        If glGame(glData.RTSGame).pitch.HaveReRolled = False Then
            ' First pass: the catcher (2) fields the bunt, with re-roll type 7 on the
            ' Def:Single:OUT table.
            ShowChartBook("RarePlay000", "080", False, False)
            'Home Field Advantage
            If fHome() Then
                ShowChartBook("RarePlayHFA", "DefH", False, False)
            ElseIf fVisitor() Then
                ShowChartBook("RarePlayHFA", "DefV", False, False)
            End If

            glGame(glData.RTSGame).ReRollString_New = "Def:Single:OUT"

            glGame(glData.RTSGame).ThisPBP.Fielder(1) = 2
            glGame(glData.RTSGame).pitch.NeedReRoll = 7
            glGame(glData.RTSGame).pitch.ReRollTeam = 1 - glGame(glData.RTSGame).Bat
        End If

        If glGame(glData.RTSGame).pitch.HaveReRolled Then
            glGame(glData.RTSGame).pitch.NeedReRoll = 0
            SetFielderDie(False)

            'Call Def:Single OUT Table
            If glGame(glData.RTSGame).Dice.FielderDie > fGetFielderDef(glGame(glData.RTSGame).ThisPBP.Fielder(1)) Then
                ' Above the catcher's defense gives a single when Outs is below 2, which always
                ' holds when RP000 sends the play here. With two outs, nothing is recorded.
                If glGame(glData.RTSGame).Outs < 2 Then
                    Hit(1, 0)
                    ShowChartBook("RarePlay000", "080H", False, False)
                    CopyBaseAnim(True)
                    'Last Play of Inning by Default do Nothing
                End If
            Else
                ' At or below the defense, the batter is out with first base as second fielder and
                ' a batter result of 1.
                glGame(glData.RTSGame).ThisPBP.Result = 6
                glGame(glData.RTSGame).ThisPBP.Fielder(2) = 3
                glGame(glData.RTSGame).ThisPBP.Out(2) = 1
                glGame(glData.RTSGame).ThisPBP.BaseResult(0) = 1
                ShowChartBook("RarePlay000", "080NH", False, False)
            End If
        End If

    End Sub

    Sub Rare_000_8_2()

        'Sac Bunt
        If glGame(glData.RTSGame).pitch.HaveReRolled = False Then
            ' Two-out version: the same catcher re-roll, but on the Def:Error:OUT table.
            ShowChartBook("RarePlay000", "082", False, False)

            If fHome() Then
                ShowChartBook("RarePlayHFA", "DefH", False, False)
            ElseIf fVisitor() Then
                ShowChartBook("RarePlayHFA", "DefV", False, False)
            End If

            glGame(glData.RTSGame).ThisPBP.Fielder(1) = 2
            glGame(glData.RTSGame).pitch.NeedReRoll = 7
            glGame(glData.RTSGame).pitch.ReRollTeam = 1 - glGame(glData.RTSGame).Bat
            glGame(glData.RTSGame).ReRollString_New = "Def:Error:OUT"
        End If

        If glGame(glData.RTSGame).pitch.HaveReRolled Then
            glGame(glData.RTSGame).pitch.NeedReRoll = 0
            SetFielderDie(False)

            'Call Def:Error OUT Table
            If glGame(glData.RTSGame).Dice.FielderDie > fGetFielderDef(glGame(glData.RTSGame).ThisPBP.Fielder(1)) Then
                ' When reached from RP000, Outs is 2, so the Else branch runs. It charges the
                ' catcher an error with Result 11, clears both batter flags and sets AutoPitch
                ' 101.
                If glGame(glData.RTSGame).Outs < 2 Then
                    Hit(1, 0)
                    ShowChartBook("RarePlay000", "080H", False, False)
                    CopyBaseAnim(True)
                Else
                    glGame(glData.RTSGame).ThisPBP.Result = 11
                    glGame(glData.RTSGame).pitch.err = True
                    glGame(glData.RTSGame).ThisPBP.ErrorFielder = 2
                    glGame(glData.RTSGame).pitch.ErrorFielder = 2
                    glGame(glData.RTSGame).ThisPBP.BFPBatter = False
                    glGame(glData.RTSGame).ThisPBP.ForwardBatter = False
                    ShowChartBook("RarePlay000", "082H", False, False)
                    glGame(glData.RTSGame).AutoPitch = 101
                End If
            Else
                ' At or below the catcher's defense, the play is a foul out.
                ShowChartBook("RarePlay000", "082NH", False, False)
                FoulOut()
            End If
        End If

    End Sub

    Sub Rare_000_9_02()

        'Secondary Side of Home Field Advantage
        'Fielder Going to injure is a Teammate

        If glGame(glData.RTSGame).pitch.HaveReRolled = False Then
            ' Misc carries the center fielder's defense between markers, whatever the out count.
            glComm.Misc = "[D" & Format(fGetFielderDef(8)) & "[X"

            ' With two outs, a center fielder rated 4 or more catches the ball at once with no
            ' re-roll. Otherwise the ball goes to whichever of 6 or 4 has the lower defense, with
            ' 6 kept on a tie.
            If glGame(glData.RTSGame).Outs = 2 Then
                If fGetFielderDef(8) >= 4 Then
                    'Go to CF
                    ShowChartBook("RarePlay000", "09" & Format(glGame(glData.RTSGame).Outs) & "CF", False, False)
                    glGame(glData.RTSGame).ThisPBP.Fielder(1) = 8
                    FlyOut()
                Else
                    ' GoTo 3B
                    ShowChartBook("RarePlay000", "09" & Format(glGame(glData.RTSGame).Outs), False, False)
                    glGame(glData.RTSGame).ThisPBP.Fielder(1) = 6

                    If fGetFielderDef(4) < fGetFielderDef(6) Then
                        glGame(glData.RTSGame).ThisPBP.Fielder(1) = 4
                    End If

                    glComm.DR = "FNS" & Format(glGame(glData.RTSGame).ThisPBP.Fielder(1))
                    glGame(glData.RTSGame).pitch.ReRollTeam = 1 - glGame(glData.RTSGame).Bat
                    glGame(glData.RTSGame).ReRollString_New = "Def:OUT:Single"
                    glGame(glData.RTSGame).pitch.NeedReRoll = 7
                End If
            Else
                ShowChartBook("RarePlay000", "09" & Format(glGame(glData.RTSGame).Outs), False, False)
                ' With 0 or 1 outs the fielder is 6 - 2 * Outs: 6 with none, 4 with one.
                glGame(glData.RTSGame).ThisPBP.Fielder(1) = 6 - 2 * glGame(glData.RTSGame).Outs
                glGame(glData.RTSGame).pitch.NeedReRoll = 7
                glGame(glData.RTSGame).pitch.ReRollTeam = 1 - glGame(glData.RTSGame).Bat
                glGame(glData.RTSGame).ReRollString_New = "Def:OUT:Single"
            End If

        End If

        ' Resolution has three cases against the chosen fielder's defense. Above it is a fly out,
        ' equal is a collision that still ends in a fly out, and below it is a single.
        If glGame(glData.RTSGame).pitch.HaveReRolled Then
            glGame(glData.RTSGame).pitch.NeedReRoll = 0
            SetFielderDie(False)

            'FlyOut
            If glGame(glData.RTSGame).Dice.FielderDie > fGetFielderDef(glGame(glData.RTSGame).ThisPBP.Fielder(1)) Then
                ShowChartBook("RarePlay000", "09" & Format(glGame(glData.RTSGame).Outs) & "H", False, False)
                FlyOut()
            Else
                If glGame(glData.RTSGame).Dice.FielderDie = fGetFielderDef(glGame(glData.RTSGame).ThisPBP.Fielder(1)) Then
                    'Other Team Number = 1 Injure
                    'Same Team Number > 1 Last Hope at 2B

                    Dim Auto As Boolean
                    ' Auto starts True and becomes False when fHome is True, so home advantage
                    ' alone prevents the injury.
                    Auto = True

                    If fHome() Then Auto = False

                    ' An injury needs a pinch hitter available on the fielding team and no home
                    ' advantage. Otherwise the collision only shows the HFA chart or lowers a
                    ' rating.
                    If fGetNoPinchHitters(1 - glGame(glData.RTSGame).Bat) = 0 Or Auto = False Then
                        If Auto = False Then
                            ShowChartBook("RarePlay000", "09" & Format(glGame(glData.RTSGame).Outs) & "SNIHFA", False, False)
                        Else
                            ShowChartBook("RarePlay000", "09" & Format(glGame(glData.RTSGame).Outs) & "SNI", False, False)
                            Dim bid As Integer
                            ' The struck fielder plays position Mid("648", 1 + Outs, 1): 6, 4 or 8
                            ' for 0, 1 or 2 outs. Field holds a BatStats index, and BatStats.id
                            ' gives the BatRoster index whose rating is changed.
                            bid = glGame(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).Field(Val(Mid("648", 1 + glGame(glData.RTSGame).Outs, 1)))
                            bid = glGA(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).BatStats(bid).id

                            ' Two outs set that position's defense to 1; fewer outs set it to 5.
                            If glGame(glData.RTSGame).Outs = 2 Then
                                'Batter Auto Defense 1
                                glGame(glData.RTSGame).glTeam(1 - glGame(glData.RTSGame).Bat).BatRoster(bid).Fielding(Val(Mid("648", 1 + glGame(glData.RTSGame).Outs, 1))).Def = 1
                            Else
                                'Set Makeshift Defense
                                glGame(glData.RTSGame).glTeam(1 - glGame(glData.RTSGame).Bat).BatRoster(bid).Fielding(Val(Mid("648", 1 + glGame(glData.RTSGame).Outs, 1))).Def = 5
                            End If

                        End If

                    Else

                        If fVisitor() Then
                            ShowChartBook("RarePlayHFA", "Collision", False, False)
                        End If

                        ShowChartBook("RarePlay000", "09" & Format(glGame(glData.RTSGame).Outs) & "S", False, False)
                        ' With a replacement available, the fielder at that position is marked
                        ' Injured and the fielding team is flagged to substitute.
                        glGA(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).BatStats(glGame(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).Field(Val(Mid("648", 1 + glGame(glData.RTSGame).Outs, 1)))).Injured = True
                        glGame(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).NeedSub = True
                    End If

                    ' Every equal-die case, with or without an injury, is recorded as a fly out.
                    FlyOut()
                Else
                    ShowChartBook("RarePlay000", "09" & Format(glGame(glData.RTSGame).Outs) & "NH", False, False)
                    Hit(1, 0)
                    CopyBaseAnim(True)
                End If
            End If

        End If

    End Sub

    Sub Rare_000_10_0()
        'Warning Passed Ball 100/*104
        If glGame(glData.RTSGame).pitch.HaveReRolled = False Then
            ' First pass already scores a walk and refreshes the bases. It then asks the fielding
            ' team for re-roll type 19 on the WP:WP:BB table.
            ShowChartBook("RarePlay000", "100", False, False)
            glGame(glData.RTSGame).ThisPBP.Fielder(1) = 2
            glGame(glData.RTSGame).pitch.NeedReRoll = 19
            glGame(glData.RTSGame).pitch.ReRollTeam = 1 - glGame(glData.RTSGame).Bat
            glGame(glData.RTSGame).ReRollString_New = "WP:WP:BB"
            BaseOnBalls(False)
            CopyBaseAnim(True)
        End If

        If glGame(glData.RTSGame).pitch.HaveReRolled And glGame(glData.RTSGame).pitch.HaveDoubleReRolled = False Then
            glGame(glData.RTSGame).pitch.NeedReRoll = 0
            SetFielderDie(False)

            ' A die above the pitcher's wild-pitch rating turns the walk into a wild pitch, with
            ' Result 23, batter result 6 and CBOption 19. Otherwise the walk stands.
            If glGame(glData.RTSGame).Dice.FielderDie > fGetPitcherWP() Then
                ShowChartBook("RarePlay000", "100H", False, False)
                WildPitch()
                glGame(glData.RTSGame).ThisPBP.Result = 23
                glGame(glData.RTSGame).ThisPBP.BaseResult(0) = 6
                glGame(glData.RTSGame).ThisPBP.ForwardBatter = True
                glGame(glData.RTSGame).pitch.CBOption = 19
                CopyBaseAnim(True)
            Else
                ShowChartBook("RarePlay000", "100NH", False, False)
            End If
        End If

        If glGame(glData.RTSGame).pitch.HaveDoubleReRolled = True Then
            glGame(glData.RTSGame).pitch.NeedReRoll = 0
            SetFielderDie(False)

            ' Third pass tests the catcher's defense. Above it, the batter's result becomes 7. At
            ' or below it, the batter is out with the third baseman (5) as second fielder and
            ' result 3.
            If glGame(glData.RTSGame).Dice.FielderDie > fGetFielderDef(2) Then
                ShowChartBook("RarePlay000", "100H2", False, False)
                glGame(glData.RTSGame).ThisPBP.BaseResult(0) = 7
                CopyBaseAnim(True)
            Else
                ShowChartBook("RarePlay000", "100NH2", False, False)
                glGame(glData.RTSGame).ThisPBP.BaseResult(0) = 3
                glGame(glData.RTSGame).ThisPBP.Fielder(2) = 5
                glGame(glData.RTSGame).ThisPBP.Out(2) = 1
            End If
        End If

    End Sub

    Sub Rare_000_10_1() '"Warning WP/BB"

        ' No roll: a walk is scored and AutoPitch 102 is set.
        ShowChartBook("RarePlay000", "101", False, False)
        BaseOnBalls(False)

        CopyBaseAnim(True)
        glGame(glData.RTSGame).AutoPitch = 102 ' WP

    End Sub

    Sub Rare_000_10_02_New()
        'Warning "Pitch Speed, Plus Catcher Arm Check"

        If glGame(glData.RTSGame).pitch.HaveReRolled = False Then
            'Call for Def Table, Throwing Error after roll
            ShowChartBook("RarePlay000", "102New", False, False)

            ' The second baseman throws to first. The results match Rare_000_6_02, with the error
            ' charged to 4 when the die does not beat first base's defense.
            glGame(glData.RTSGame).ThisPBP.Fielder(1) = 4
            glGame(glData.RTSGame).ThisPBP.Fielder(2) = 3
            glGame(glData.RTSGame).pitch.NeedReRoll = 8
            glGame(glData.RTSGame).pitch.ReRollTeam = 1 - glGame(glData.RTSGame).Bat
            glGame(glData.RTSGame).ReRollString_New = "Def:OUT:Error"
        End If

        If glGame(glData.RTSGame).pitch.HaveReRolled Then
            glGame(glData.RTSGame).pitch.NeedReRoll = 0
            SetFielderDie(False)

            If glGame(glData.RTSGame).Dice.FielderDie > fGetFielderDef(glGame(glData.RTSGame).ThisPBP.Fielder(2)) Then
                ShowChartBook("RarePlay000", "102NewH", False, False)
                glGame(glData.RTSGame).ThisPBP.Result = 6
                glGame(glData.RTSGame).ThisPBP.Fielder(2) = 3
                glGame(glData.RTSGame).ThisPBP.Out(2) = 1
                glGame(glData.RTSGame).ThisPBP.BaseResult(0) = 1
            Else
                ShowChartBook("RarePlay000", "102NewNH", False, False)
                glGame(glData.RTSGame).ThisPBP.Result = 11
                glGame(glData.RTSGame).pitch.err = True
                glGame(glData.RTSGame).pitch.ErrorFielder = glGame(glData.RTSGame).ThisPBP.Fielder(1)
                glGame(glData.RTSGame).ThisPBP.ErrorFielder = glGame(glData.RTSGame).pitch.ErrorFielder
                glGame(glData.RTSGame).ThisPBP.BaseResult(0) = 5
            End If

            CopyBaseAnim(True)
        End If

    End Sub


    Sub rare_000_12_2_New()

        ' First pass scores both a passed ball and a walk and charges the catcher with the error.
        ' It then asks for re-roll type 2 to learn whether the error stands.
        If glGame(glData.RTSGame).pitch.HaveReRolled = False Then
            ShowChartBook("RarePlay000", "102", False, False)

            PassedBall()
            BaseOnBalls(False)

            glGame(glData.RTSGame).ThisPBP.BaseResult(0) = 6
            glGame(glData.RTSGame).ThisPBP.Result = 33
            glGame(glData.RTSGame).ThisPBP.Fielder(1) = 2
            glGame(glData.RTSGame).ThisPBP.ForwardBatter = True
            glGame(glData.RTSGame).pitch.ErrorFielder = 2
            glGame(glData.RTSGame).ThisPBP.ErrorFielder = glGame(glData.RTSGame).pitch.ErrorFielder
            glGame(glData.RTSGame).pitch.NeedReRoll = 2 'Single, Error, Pickoff
            glGame(glData.RTSGame).pitch.ReRollTeam = 1 - glGame(glData.RTSGame).Bat
        End If

        ' Second pass: with an error, Fielder(1) becomes 8, the batter's result becomes 7, and a
        ' Speed:OUT:Safe re-roll of type 3 is requested. That re-roll goes to the batting team
        ' (ReRollTeam = Bat), unlike every other re-roll in this module.
        If glGame(glData.RTSGame).pitch.HaveReRolled And glGame(glData.RTSGame).pitch.HaveDoubleReRolled = False Then
            glGame(glData.RTSGame).pitch.NeedReRoll = 0
            'Add a Error to 2 Fielder
            If glGame(glData.RTSGame).pitch.err = True Then
                ShowChartBook("RarePlay000", "102E", False, False)
                glGame(glData.RTSGame).ThisPBP.Result = 36
                glGame(glData.RTSGame).ThisPBP.Fielder(1) = 8
                glGame(glData.RTSGame).pitch.NeedReRoll = 3 'Speed vs
                glGame(glData.RTSGame).ThisPBP.BaseResult(0) = 7
                glGame(glData.RTSGame).ReRollString_New = "Speed:OUT:Safe"
                glGame(glData.RTSGame).pitch.ReRollTeam = glGame(glData.RTSGame).Bat
            Else
                ShowChartBook("RarePlay000", "102NE", False, False)
            End If
        End If

        If glGame(glData.RTSGame).pitch.HaveDoubleReRolled = True Then
            glGame(glData.RTSGame).pitch.NeedReRoll = 0
            SetFielderDie(False)

            ' Third pass: a die above the batter's speed puts him out, with the catcher as second
            ' fielder and result 4. Otherwise his result becomes 8.
            If glGame(glData.RTSGame).Dice.FielderDie > fGetBatterSpeed() Then
                ShowChartBook("RarePlay000", "102H", False, False)
                glGame(glData.RTSGame).ThisPBP.Fielder(2) = 2
                glGame(glData.RTSGame).ThisPBP.Out(2) = 1
                glGame(glData.RTSGame).ThisPBP.BaseResult(0) = 4

            Else
                ShowChartBook("RarePlay000", "102NH", False, False)
                glGame(glData.RTSGame).ThisPBP.BaseResult(0) = 8
            End If

        End If

        ' Runs on every pass, including the no-error second pass where no base result changed.
        CopyBaseAnim(True)
    End Sub

    ' Double Play at 2B
    Sub Rare_000_11_0()
        ' Fixed double play with no roll: Result 6, fielders 3 and 1, batter result 1, and the
        ' fielding team's pitcher gets ForcedB = -2.
        ShowChartBook("RarePlay000", "110", False, False)
        glGame(glData.RTSGame).ThisPBP.Result = 6
        glGame(glData.RTSGame).ThisPBP.Fielder(1) = 3
        glGame(glData.RTSGame).ThisPBP.Fielder(2) = 1
        glGame(glData.RTSGame).ThisPBP.BaseResult(0) = 1
        glGame(glData.RTSGame).ThisPBP.Out(2) = 1
        glGA(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).PitchStats(glGame(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).PitcherUp).ForcedB = -2
    End Sub

    'Age 1 at 1B one Roll Double Play
    'Age 3 MF SP

    Sub Rare_000_11_1()

        ' Out recorded by first base alone. ReduceField then lowers the ratings of the fielding
        ' team's player at position 3, found through Field(3) and BatStats.id.
        ShowChartBook("RarePlay000", "111", False, False)
        glGame(glData.RTSGame).ThisPBP.Result = 6
        glGame(glData.RTSGame).ThisPBP.Fielder(1) = 3
        glGame(glData.RTSGame).ThisPBP.BaseResult(0) = 1
        glGame(glData.RTSGame).ThisPBP.Out(1) = 1

        ReduceField(1 - glGame(glData.RTSGame).Bat, glGA(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).BatStats(glGame(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).Field(3)).id)

    End Sub

    Sub Rare_000_11_2() '1B, 2B, or SS One Roll Double Play
        ' Same 3-1 out as Rare_000_11_0, but ReduceField lowers the ratings of the batting team's
        ' current batter instead.
        ShowChartBook("RarePlay000", "112", False, False)
        glGame(glData.RTSGame).ThisPBP.Result = 6
        glGame(glData.RTSGame).ThisPBP.Fielder(1) = 3
        glGame(glData.RTSGame).ThisPBP.Fielder(2) = 1
        glGame(glData.RTSGame).ThisPBP.BaseResult(0) = 1
        glGame(glData.RTSGame).ThisPBP.Out(2) = 1

        ReduceField(glGame(glData.RTSGame).Bat, glGA(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).BatStats(glGame(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).Lineup(glGame(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).BatterUp)).id)

    End Sub

    Sub Rare_000_12_0()

        ' First pass only asks for re-roll type 15; no fielder is set.
        If glGame(glData.RTSGame).pitch.HaveReRolled = False Then
            ShowChartBook("RarePlay000", "120", False, False)

            glGame(glData.RTSGame).pitch.NeedReRoll = 15
            glGame(glData.RTSGame).pitch.ReRollTeam = 1 - glGame(glData.RTSGame).Bat
        End If

        If glGame(glData.RTSGame).pitch.HaveReRolled Then
            ' SetFielderDie(True) is used here and in the brawl, while the other plays pass False.
            ' ShowHRTableNew then shows the table.
            SetFielderDie(True)
            ShowHRTableNew()
            glGame(glData.RTSGame).pitch.NeedReRoll = 0
            Dim homerun As Boolean

            homerun = False

            ' A home run needs a die above 5 when fHome holds, above 1 when fVisitor holds, and an
            ' even die otherwise. Example: a die of 4 is a home run without advantage or with
            ' fVisitor, but not when fHome is True.
            If fHome() Then
                homerun = (glGame(glData.RTSGame).Dice.FielderDie > 5)
            ElseIf fVisitor() Then
                homerun = (glGame(glData.RTSGame).Dice.FielderDie > 1)
            Else
                homerun = (glGame(glData.RTSGame).Dice.FielderDie Mod 2 = 0)
            End If

            If homerun Then
                ShowChartBook("RarePlay000", "120E", False, False)
                Hit(4, 0)
                CopyBaseAnim(True)
            Else
                ShowChartBook("RarePlay000", "120O", False, False)
                NoActionPitch()
                glGame(glData.RTSGame).ThisPBP.BFPBatter = False
                glGame(glData.RTSGame).ThisPBP.ForwardBatter = False
            End If
        End If
    End Sub

    'Hit Season Ball
    Sub Rare_000_12_1()

        ' The warning chart and HitWarning are used only if two conditions hold. The pitchers at
        ' PitchStats index 0 of the two teams must have at least one HBP(0) between them, and no
        ' warning must have been given yet. After that, every call takes the plain branch. Both
        ' branches score a hit-by-pitch.
        If glGA(glData.RTSGame).Team(0).PitchStats(0).HBP(0) + glGA(glData.RTSGame).Team(1).PitchStats(0).HBP(0) > 0 And glGame(glData.RTSGame).HitWarning = False Then
            ShowChartBook("RarePlay000", "121H", False, False)
            HitByPitch(False)
            glGame(glData.RTSGame).HitWarning = True
        Else
            ShowChartBook("RarePlay000", "121NH", False, False)
            HitByPitch(False)
        End If

        CopyBaseAnim(True)
    End Sub

    'Post Game Brawl
    Sub Rare_000_12_2()
        ' HitByPitch(True) scores the pitch. Then bid takes the current batter's BatStats index
        ' from the lineup.
        ShowChartBook("RarePlay000", "122", False, False)

        HitByPitch(True)
        CopyBaseAnim(True)

        Dim bid As Integer

        bid = glGame(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).Lineup(glGame(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).BatterUp)

        ' The fielding team's pitcher is ejected only if that team has a pitcher available.
        If fAnyPitcherAvB(1 - glGame(glData.RTSGame).Bat) > 0 Then
            EjectPitcher()
        End If

        Dim PH As Boolean

        PH = False

        ' The batter is ejected only if he can be replaced. In the pitcher's slot, both a pitcher
        ' and a pinch hitter must be available; in any other slot, a pinch hitter is enough.
        If glGame(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).BatterUp = glGame(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).PitcherSlot Then
            If fAnyPitcherAvB(glGame(glData.RTSGame).Bat) > 0 Then
                If fGetNoPinchHitters(glGame(glData.RTSGame).Bat) > 0 Then
                    PH = True
                End If
            End If
        Else
            If fGetNoPinchHitters(glGame(glData.RTSGame).Bat) > 0 Then
                PH = True
            End If
        End If

        If PH Then
            glGA(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).BatStats(bid).Ejected = True
            ' The ejection goes to the play-by-play through the roster ID reached by BatStats.id.
            ' In the pitcher's slot, the current pitcher's stats are marked ejected too.
            AddPBPEjection(glGame(glData.RTSGame).glTeam(glGame(glData.RTSGame).Bat).BatRoster(glGA(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).BatStats(bid).id).ID, 0, glGame(glData.RTSGame).Bat)
            If glGame(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).BatterUp = glGame(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).PitcherSlot Then
                glGA(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).PitchStats(glGame(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).PitcherUp).Ejected = True
            End If
            glGame(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).NeedSub = True
        End If

        SetFielderDie(True)

        ' Only a die of 6 escalates into a mass brawl; any other value shows the 122N6 chart.
        If glGame(glData.RTSGame).Dice.FielderDie = 6 Then
            MassBrawl()
        Else
            ShowChartBook("RarePlay000", "122N6", False, False)
        End If
    End Sub

    Sub MassBrawl()
        Dim p As Integer
        Dim Dr As String
        Dim BreakFlag As Boolean

        ' Ejected and PEjected count this brawl's ejections per team (index 0 and 1), so each new
        ' ejection makes the next one harder to qualify for.
        Dim Ejected(1) As Integer
        Dim PEjected(1) As Integer

        Dim NumOfPlayEjected As Integer

        Dim FI As Integer
        Dim N As Integer
        Dim V As Integer
        Dim VS As Integer

        'Two Ejected At One L, but not a Problem for Our Computers
        'Code Should Never Allow 5 or More Players to be Ejected, but it should Play On to not Exceed Dimensions

        NumOfPlayEjected = 1 + glGA(glData.RTSGame).inn_2020 Mod 3

        ' The number of ejection rounds is 1 + inn_2020 Mod 3, where Mod binds first: inning 1
        ' gives 2, inning 2 gives 3, inning 3 gives 1. The slot string depends on the inning band.
        Select Case glGA(glData.RTSGame).inn_2020
            Case 1 To 3 : Dr = "135246"
            Case 4 To 6 : Dr = "246178"
            Case Else : Dr = "178135"
        End Select

        ' Round p checks character p of the string for team 0 and character p + 3 for team 1.
        ' Example: inning 5 gives 3 rounds on 246178, so team 0 checks slots 2, 4 and 6 and team 1
        ' checks slots 1, 7 and 8.
        For p = 1 To NumOfPlayEjected
            'For Each Team Check
            For V = 0 To 1
                'Slot
                BreakFlag = False
                'Get Slot Number to Check
                FI = Val(Mid(Dr, p + V * 3, 1))
                'Batter ID
                VS = glGame(glData.RTSGame).Team(V).Lineup(FI)

                ' A pitcher slot needs more than 2 bullpen pitchers and more than 2 pinch hitters
                ' left after this brawl's ejections; any other slot only needs the pinch hitters.
                ' Example: 3 pinch hitters with one already ejected in this brawl leave 2, so that
                ' team loses nobody more.
                If FI = glGame(glData.RTSGame).Team(V).PitcherSlot Then
                    If glGame(glData.RTSGame).Team(V).BullPenPitchers - PEjected(V) > 2 Then
                        If fGetNoPinchHitters(V) - Ejected(V) > 2 Then
                            BreakFlag = True
                        End If
                    End If
                Else
                    If fGetNoPinchHitters(V) - Ejected(V) > 2 Then
                        BreakFlag = True
                    End If
                End If

                If BreakFlag Then
                    ' A player already ejected is skipped and not counted again, but NeedSub is
                    ' still set whenever the slot qualified.
                    If glGA(glData.RTSGame).Team(V).BatStats(VS).Ejected = False Then
                        glGA(glData.RTSGame).Team(V).BatStats(VS).Ejected = True
                        Ejected(V) += 1
                        If FI = glGame(glData.RTSGame).Team(V).PitcherSlot Then
                            glGA(glData.RTSGame).Team(V).PitchStats(glGame(glData.RTSGame).Team(V).PitcherUp).Ejected = True
                            PEjected(V) += 1
                        End If

                        AddPBPEjection(glGame(glData.RTSGame).glTeam(V).BatRoster(glGA(glData.RTSGame).Team(V).BatStats(VS).id).ID, 0, V)
                        'Set Fielder Out
                        N = glGA(glData.RTSGame).Team(V).BatStats(VS).Field.POS

                    End If
                    glGame(glData.RTSGame).Team(V).NeedSub = True
                End If

            Next

        Next

        'Show Brawl Takes Each Team From 0 to 1
        ShowBrawl()
        ' ShowBrawl has filled glComm with the names before the 1226 chart shows.
        ShowChartBook("RarePlay000", "1226", False, False)

    End Sub

    Sub ShowBrawl()
        Dim Count As Integer
        Dim T As Integer
        Dim I As Integer
        Dim Draw As String

        ' For each team, builds a name list from pitch.Ejected entries 1 to 4. An entry counts
        ' when (I, 0, T) is above 0, and that value is the database index. (I, 1, T) selects the
        ' batter table when it is 0 and the pitcher table otherwise.
        For T = 0 To 1

            Draw = ""
            Count = 0

            For I = 1 To 4

                If glGame(glData.RTSGame).pitch.Ejected(I, 0, T) > 0 Then
                    Count += 1
                    'if = 0 Batter else Pitcher
                    'Ejected(p, 1, 0) = 1 Or Slot Replaced Play By Play ID
                    'Ejected(p, 0, 0) = 1 Or Batter ID/Pitcher ID Set at Run Time
                    If glGame(glData.RTSGame).pitch.Ejected(I, 1, T) = 0 Then
                        Draw = Draw & Trim(glBattersDB(glGame(glData.RTSGame).pitch.Ejected(I, 0, T)).cName) & " "
                        Draw = Draw & Trim(glBattersDB(glGame(glData.RTSGame).pitch.Ejected(I, 0, T)).sName) + ", "
                    Else
                        Draw = Draw & Trim(glPitchersDB(glGame(glData.RTSGame).pitch.Ejected(I, 0, T)).cName) & " "
                        Draw = Draw & Trim(glPitchersDB(glGame(glData.RTSGame).pitch.Ejected(I, 0, T)).sName) + ", "
                    End If
                End If

            Next

            If Draw <> "" Then
                ' Drops the trailing comma and space, and Count picks "is" or "are". Example: two
                ' entries give "A B, C D are ejected for" followed by the team name.
                Draw = Left(Draw, Len(Draw) - 2)

                If Count = 1 Then
                    Draw = Draw & " is ejected for " & fGetNameT(glGA(glData.RTSGame).Team(T).id, False)
                Else
                    Draw = Draw & " are ejected for " & fGetNameT(glGA(glData.RTSGame).Team(T).id, False)
                End If

                ' Team 0's text goes to glComm.Misc and team 1's to glComm.DirF. A team with
                ' nobody listed leaves its field unchanged.
                If T = 0 Then
                    glComm.Misc = Draw
                Else
                    glComm.DirF = Draw
                End If

            End If

        Next

    End Sub

    ''' <summary>
    ''' Lowers one player's ratings on team sT, where sID is a BatRoster index. Each position he
    ''' already has a rating above 0 for is set to 5 for positions 1 and 3 to 6, and to 1 for
    ''' positions 2 and 7 to 9. Positions rated 0 stay 0, and his speed always becomes 1.
    ''' </summary>
    Sub ReduceField(ByVal sT As Integer, ByVal sID As Integer)
        Dim p As Integer

        'OF Auto Def = 5
        For p = 3 To 6
            If glGame(glData.RTSGame).glTeam(sT).BatRoster(sID).Fielding(p).Def > 0 Then glGame(glData.RTSGame).glTeam(sT).BatRoster(sID).Fielding(p).Def = 5
        Next

        'IF Auto Def = 1
        For p = 7 To 9
            If glGame(glData.RTSGame).glTeam(sT).BatRoster(sID).Fielding(p).Def > 0 Then glGame(glData.RTSGame).glTeam(sT).BatRoster(sID).Fielding(p).Def = 1
        Next

        'Catcher Auto Def = 1
        If glGame(glData.RTSGame).glTeam(sT).BatRoster(sID).Fielding(2).Def > 0 Then glGame(glData.RTSGame).glTeam(sT).BatRoster(sID).Fielding(2).Def = 1

        'Pitcher Auto Def = 5
        If glGame(glData.RTSGame).glTeam(sT).BatRoster(sID).Fielding(1).Def > 0 Then glGame(glData.RTSGame).glTeam(sT).BatRoster(sID).Fielding(1).Def = 5
        glGame(glData.RTSGame).glTeam(sT).BatRoster(sID).Speed = 1

    End Sub

    ''' <summary>
    ''' Counts runners left on base when the game is called. Each one adds one to the batting team's
    ''' LOB and to the latest play-by-play entry.
    ''' </summary>
    Sub AddCalledLOB()

        Dim iX As Integer

        Dim TLOB As Integer
        Dim CurPBP As c_PBP

        ' Uses the last PBP entry, so at least one entry must exist.
        CurPBP = glGA(glData.RTSGame).PBP(glGA(glData.RTSGame).PBP.Count - 1)

        'Bases
        If glGame(glData.RTSGame).ThisPBP.ThrowError = False Then

            ' Without a throw error, the Base and BaseResult arrays are read. An occupied base
            ' whose runner's result is 0, 5, 6 or 7 counts as left on base.
            For iX = 1 To 3

                If glGame(glData.RTSGame).ThisPBP.Base(iX) > 0 Then
                    Select Case glGame(glData.RTSGame).ThisPBP.BaseResult(iX)
                        Case 0, 5, 6, 7
                            TLOB = glGA(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).LOB
                            TLOB += 1
                            glGA(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).LOB = TLOB
                            TLOB = CurPBP.LOB
                            TLOB += 1
                            CurPBP.LOB = TLOB
                    End Select
                End If

            Next

            'BattersUp
            Select Case glGame(glData.RTSGame).ThisPBP.BaseResult(0)
                ' The batter counts for results 5, 6 and 7 but not 0. Example: runners on first
                ' and third with result 0 and a batter result of 5 add 3.
                Case 5, 6, 7
                    TLOB = glGA(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).LOB
                    TLOB += 1
                    glGA(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).LOB = TLOB

                    TLOB = CurPBP.LOB
                    TLOB += 1
                    CurPBP.LOB = TLOB
            End Select

        Else

            ' With a throw error, the Throw arrays are read the same way in place of the normal
            ' ones.
            For iX = 1 To 3

                If glGame(glData.RTSGame).ThisPBP.ThrowBase(iX) > 0 Then
                    Select Case glGame(glData.RTSGame).ThisPBP.ThrowBaseResult(iX)
                        Case 0, 5, 6, 7
                            TLOB = glGA(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).LOB
                            TLOB += 1
                            glGA(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).LOB = TLOB
                            TLOB = CurPBP.LOB
                            TLOB += 1
                            CurPBP.LOB = TLOB
                    End Select
                End If

            Next

            'BattersUp
            Select Case glGame(glData.RTSGame).ThisPBP.ThrowBaseResult(0)
                Case 5, 6, 7
                    TLOB = glGA(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).LOB
                    TLOB += 1
                    glGA(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).LOB = TLOB
                    TLOB = CurPBP.LOB
                    TLOB += 1
                    CurPBP.LOB = TLOB
            End Select

        End If

        ' Clears the local variable only.
        CurPBP = Nothing
    End Sub

End Module
