''' <summary>
''' Records the outcome of one play or baserunning event for the game selected by glData.RTSGame.
''' Each routine writes result codes and per-base outcomes into glGame(...).ThisPBP and, where it
''' applies, adds to counters in glGA(...).Team(...).PitchStats or BatStats. Player slot 0 in those
''' arrays holds team totals, and each counter array is indexed by ThisPBP.BatH or PitchH with
''' element 0 as the overall total, so every event adds to four cells per side. The fielding team is
''' taken as 1 - Bat, so Bat must be 0 or 1 and current before any call. Hits go through
''' Engine_Hits.Hit and then refresh the base animation; StrikeOut fills the play record and then
''' calls AddStrikeOut, and PassedBall charges its fielder through PutPassedBall.
''' </summary>
Module Engine_Results

    ''' <summary>
    ''' Adds one strikeout to the pitcher, the fielding team, the batter (or an inherited batter)
    ''' and the batting team. It does not touch ThisPBP, so StrikeOut sets the play fields first.
    ''' </summary>
    Public Sub AddStrikeOut()
        Dim sT As Integer
        Dim sB As Integer
        Dim sP As Integer

        ' The fielding team is the one not at bat; with Bat = 1 this gives team 0, and its
        ' PitcherUp slot is the pitcher charged.
        sT = 1 - glGame(glData.RTSGame).Bat
        sP = glGame(glData.RTSGame).Team(sT).PitcherUp

        'Pitcher Splits
        glGA(glData.RTSGame).Team(sT).PitchStats(sP).k(glGame(glData.RTSGame).ThisPBP.BatH) += 1
        glGA(glData.RTSGame).Team(sT).PitchStats(sP).k(0) += 1

        'Team Splits
        glGA(glData.RTSGame).Team(sT).PitchStats(0).k(glGame(glData.RTSGame).ThisPBP.BatH) += 1
        glGA(glData.RTSGame).Team(sT).PitchStats(0).k(0) += 1

        ' sT is reused for the batting team, so everything below indexes the other team's arrays.
        sT = glGame(glData.RTSGame).Bat
        sB = glGame(glData.RTSGame).Team(sT).Lineup(glGame(glData.RTSGame).Team(sT).BatterUp)

        '///If an inherited batter gets a SO, change the Inherited Batter's stats (H or A)
        If glGame(glData.RTSGame).InheritedBatter > 0 And glGA(glData.RTSGame).PBP.Count > 1 Then
            ' PBP(Count - 1 - 1) reads the entry at index Count - 2, so with 5 entries it reads
            ' index 3. The Count > 1 guard keeps that index from going below 0. Only when that
            ' entry's Result is 24 is the strikeout moved to InheritedBatter instead of the
            ' lineup's current batter.
            If glGA(glData.RTSGame).PBP(glGA(glData.RTSGame).PBP.Count - 1 - 1).Result = 24 Then sB = glGame(glData.RTSGame).InheritedBatter
        End If

        'Batter Splits
        glGA(glData.RTSGame).Team(sT).BatStats(sB).k(glGame(glData.RTSGame).ThisPBP.PitchH) += 1
        glGA(glData.RTSGame).Team(sT).BatStats(sB).k(0) += 1

        'Team Splits
        glGA(glData.RTSGame).Team(sT).BatStats(0).k(glGame(glData.RTSGame).ThisPBP.PitchH) += 1
        glGA(glData.RTSGame).Team(sT).BatStats(0).k(0) += 1

    End Sub

    ''' <summary>
    ''' Credits a hit batsman to both sides, forces runners ahead of the batter, and may eject the
    ''' pitcher when HitWarning is set. Passing sNoEject = True keeps the stats and force logic but
    ''' skips the ejection.
    ''' </summary>
    Public Sub HitByPitch(Optional ByVal sNoEject As Boolean = False)
        Dim sT As Integer
        Dim sB As Integer
        Dim sP As Integer

        sT = 1 - glGame(glData.RTSGame).Bat
        sP = glGame(glData.RTSGame).Team(sT).PitcherUp

        ' Only a ForcedB of exactly -2 is changed to -99; any other value is left as it was.
        If glGA(glData.RTSGame).Team(sT).PitchStats(sP).ForcedB = -2 Then glGA(glData.RTSGame).Team(sT).PitchStats(sP).ForcedB = -99

        'Pitcher Splits
        glGA(glData.RTSGame).Team(sT).PitchStats(sP).HBP(glGame(glData.RTSGame).ThisPBP.BatH) += 1
        glGA(glData.RTSGame).Team(sT).PitchStats(sP).HBP(0) += 1

        'Team Splits
        glGA(glData.RTSGame).Team(sT).PitchStats(0).HBP(glGame(glData.RTSGame).ThisPBP.BatH) += 1
        glGA(glData.RTSGame).Team(sT).PitchStats(0).HBP(0) += 1

        sT = glGame(glData.RTSGame).Bat
        sB = glGame(glData.RTSGame).Team(sT).Lineup(glGame(glData.RTSGame).Team(sT).BatterUp)

        'Batter Splits
        glGA(glData.RTSGame).Team(sT).BatStats(sB).HBP(glGame(glData.RTSGame).ThisPBP.PitchH) += 1
        glGA(glData.RTSGame).Team(sT).BatStats(sB).HBP(0) += 1

        'Team Splits
        glGA(glData.RTSGame).Team(sT).BatStats(0).HBP(glGame(glData.RTSGame).ThisPBP.PitchH) += 1
        glGA(glData.RTSGame).Team(sT).BatStats(0).HBP(0) += 1

        '///Organize forced baserunners
        If glGame(glData.RTSGame).ThisPBP.Base(3) > 0 Then
            ' A runner is forced only when every base behind him is occupied. With runners on
            ' first and third, first gets 6 but third is left unchanged; with bases loaded, third
            ' gets 8 and a run is forced in.
            If glGame(glData.RTSGame).ThisPBP.Base(2) > 0 And glGame(glData.RTSGame).ThisPBP.Base(1) > 0 Then glGame(glData.RTSGame).ThisPBP.BaseResult(3) = 8
        End If

        If glGame(glData.RTSGame).ThisPBP.Base(2) > 0 Then
            If glGame(glData.RTSGame).ThisPBP.Base(1) > 0 Then glGame(glData.RTSGame).ThisPBP.BaseResult(2) = 7
        End If

        If glGame(glData.RTSGame).ThisPBP.Base(1) > 0 Then
            glGame(glData.RTSGame).ThisPBP.BaseResult(1) = 6
        End If

        ' The batter always gets 5, whether or not any runner was on.
        glGame(glData.RTSGame).ThisPBP.BaseResult(0) = 5

        glGame(glData.RTSGame).ThisPBP.BFPBatter = False
        ' The play is closed as a non-batted-ball event with Result 14 before any ejection, so the
        ' record is complete if EjectPitcher changes the pitcher.
        glGame(glData.RTSGame).ThisPBP.Result = 14

        '//MOD1101
        If glGame(glData.RTSGame).HitWarning = True Then
            ' Ejection needs HitWarning, at least one bullpen pitcher on the fielding team, and
            ' sNoEject left False. The stats above were already charged to sP, the pitcher who hit
            ' the batter.
            If glGame(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).BullPenPitchers > 0 Then
                If sNoEject = False Then
                    Anim_Comm.ShowChartBook("RarePlay000", "HitEjected", False, False)
                    Engine_Injury.EjectPitcher()
                End If
            End If
        End If

        ' The base animation is copied only after all BaseResult values are set.
        Anim_Display.CopyBaseAnim(True)

    End Sub

    ''' <summary>
    ''' Records a walk, or an intentional walk when sIBB is True, then forces runners the same way
    ''' HitByPitch does.
    ''' </summary>
    Public Sub BaseOnBalls(ByVal sIBB As Boolean)
        Dim sT As Integer
        Dim sB As Integer
        Dim sP As Integer

        sT = 1 - glGame(glData.RTSGame).Bat
        sP = glGame(glData.RTSGame).Team(sT).PitcherUp

        ' Marks the catcher (position 2) as the play's first fielder and clears Balls2 for the
        ' next batter.
        glGame(glData.RTSGame).ThisPBP.Fielder(1) = 2
        glGame(glData.RTSGame).Balls2 = False

        If glGA(glData.RTSGame).Team(sT).PitchStats(sP).ForcedB = -2 Then glGA(glData.RTSGame).Team(sT).PitchStats(sP).ForcedB = -99

        'Pitcher Splits
        If sIBB = False Then
            If glGA(glData.RTSGame).Team(sT).PitchStats(sP).Tired = True Then
                ' BFOnB_T is only counted for a tired pitcher, and only while it is not negative,
                ' so a negative value stays as it is.
                If glGA(glData.RTSGame).Team(sT).PitchStats(sP).BFOnB_T >= 0 Then glGA(glData.RTSGame).Team(sT).PitchStats(sP).BFOnB_T += 1
            End If
            ' This reads PitcherUp again, the same slot as sP, and like BFOnB_T it is skipped for
            ' intentional walks.
            glGA(glData.RTSGame).Team(sT).PitchStats(glGame(glData.RTSGame).Team(sT).PitcherUp).Track_18 += 1
        End If

        glGA(glData.RTSGame).Team(sT).PitchStats(sP).BB(glGame(glData.RTSGame).ThisPBP.BatH) += 1
        glGA(glData.RTSGame).Team(sT).PitchStats(sP).BB(0) += 1

        'Team Splits
        glGA(glData.RTSGame).Team(sT).PitchStats(0).BB(0) += 1
        glGA(glData.RTSGame).Team(sT).PitchStats(0).BB(glGame(glData.RTSGame).ThisPBP.BatH) += 1

        ' An intentional walk is also counted in BB above, so IBB is a subset of BB, never
        ' separate from it.
        If sIBB = True Then
            'Pitcher Splits
            glGA(glData.RTSGame).Team(sT).PitchStats(sP).IBB(glGame(glData.RTSGame).ThisPBP.BatH) += 1
            glGA(glData.RTSGame).Team(sT).PitchStats(sP).IBB(0) += 1

            'Team Splits
            glGA(glData.RTSGame).Team(sT).PitchStats(0).IBB(glGame(glData.RTSGame).ThisPBP.BatH) += 1
            glGA(glData.RTSGame).Team(sT).PitchStats(0).IBB(0) += 1
        End If

        sT = glGame(glData.RTSGame).Bat
        sB = glGame(glData.RTSGame).Team(sT).Lineup(glGame(glData.RTSGame).Team(sT).BatterUp)

        'Batter Splits
        glGA(glData.RTSGame).Team(sT).BatStats(sB).BB(glGame(glData.RTSGame).ThisPBP.PitchH) += 1
        glGA(glData.RTSGame).Team(sT).BatStats(sB).BB(0) += 1

        'Team Splits
        glGA(glData.RTSGame).Team(sT).BatStats(0).BB(glGame(glData.RTSGame).ThisPBP.PitchH) += 1
        glGA(glData.RTSGame).Team(sT).BatStats(0).BB(0) += 1

        If sIBB = True Then
            'Batter Splits
            glGA(glData.RTSGame).Team(sT).BatStats(sB).IBB(glGame(glData.RTSGame).ThisPBP.PitchH) += 1
            glGA(glData.RTSGame).Team(sT).BatStats(sB).IBB(0) += 1

            'Team Splits
            glGA(glData.RTSGame).Team(sT).BatStats(0).IBB(glGame(glData.RTSGame).ThisPBP.PitchH) += 1
            glGA(glData.RTSGame).Team(sT).BatStats(0).IBB(0) += 1
        End If

        '///Organize forced baserunners
        If glGame(glData.RTSGame).ThisPBP.Base(3) > 0 Then
            If glGame(glData.RTSGame).ThisPBP.Base(2) > 0 And glGame(glData.RTSGame).ThisPBP.Base(1) > 0 Then glGame(glData.RTSGame).ThisPBP.BaseResult(3) = 8
        End If

        If glGame(glData.RTSGame).ThisPBP.Base(2) > 0 Then
            If glGame(glData.RTSGame).ThisPBP.Base(1) > 0 Then glGame(glData.RTSGame).ThisPBP.BaseResult(2) = 7
        End If

        If glGame(glData.RTSGame).ThisPBP.Base(1) > 0 Then
            glGame(glData.RTSGame).ThisPBP.BaseResult(1) = 6
        End If
        glGame(glData.RTSGame).ThisPBP.BaseResult(0) = 5

        glGame(glData.RTSGame).ThisPBP.BFPBatter = False
        glGame(glData.RTSGame).ThisPBP.Result = 3

        ' Result 3 is written first and then overwritten with 13 for an intentional walk.
        If sIBB = True Then glGame(glData.RTSGame).ThisPBP.Result = 13

        Anim_Display.CopyBaseAnim(True)

    End Sub

    ''' <summary>
    ''' Shows one single commentary entry, checked in this order: Misc, then bLooping, then Ump,
    ''' then the plain single. Add is passed unchanged to Engine_Hits.Hit.
    ''' </summary>
    Public Sub StandardSingle(Optional ByVal Add As Integer = 0, Optional ByVal bLooping As Boolean = False, Optional ByVal Misc As Boolean = False, Optional ByVal Ump As Boolean = False)

        Anim_Comm.GetCommFielder(1)
        If Misc = True Then
            Anim_Comm.ShowChartBook("General", "singlemisc", False, False)
        Else
            If bLooping = True Then
                Anim_Comm.ShowChartBook("General", "loopingsingle", False, False)
            Else
                If Ump = True Then
                    Anim_Comm.ShowChartBook("General", "singleump", False, False)
                Else
                    Anim_Comm.ShowChartBook("General", "single", False, False)
                End If
            End If
        End If

        ' Base advancement and hit stats are left to Engine_Hits.Hit with 1 bases; the animation
        ' copy follows it so it shows the updated bases.
        Engine_Hits.Hit(1, Add)

        Anim_Display.CopyBaseAnim(True)

    End Sub

    ''' <summary>
    ''' Same flow as StandardSingle for a three-base hit, with no extra advance and no alternate
    ''' commentary.
    ''' </summary>
    Public Sub StandardTriple()

        Anim_Comm.GetCommFielder(1)
        Anim_Comm.ShowChartBook("General", "triple", False, False)
        Engine_Hits.Hit(3, 0)

        Anim_Display.CopyBaseAnim(True)

    End Sub

    ''' <summary>
    ''' Misc takes priority over bLooping in picking the commentary entry, then Hit runs with 2
    ''' bases and Add.
    ''' </summary>
    Public Sub StandardDouble(ByVal Add As Integer, Optional ByVal bLooping As Boolean = False, Optional ByVal Misc As Boolean = False)

        Anim_Comm.GetCommFielder(1)
        If Misc = True Then
            Anim_Comm.ShowChartBook("General", "doublemisc", False, False)
        Else
            If bLooping = True Then
                Anim_Comm.ShowChartBook("General", "loopingdouble", False, False)
            Else
                Anim_Comm.ShowChartBook("General", "double", False, False)
            End If
        End If

        Engine_Hits.Hit(2, Add)

        Anim_Display.CopyBaseAnim(True)


    End Sub

    ''' <summary>
    ''' Asks the fielding team for a re-roll by setting NeedReRoll to 43 and showing the 1620E chart
    ''' entry. SetERAErrorYES continues this when an error results.
    ''' </summary>
    Public Sub SetERAError()
        '1620E Dice Roll.
        glGame(glData.RTSGame).pitch.ReRollTeam = 1 - glGame(glData.RTSGame).Bat
        glGame(glData.RTSGame).pitch.NeedReRoll = 43
        Anim_Comm.ShowChartBook("Column1", "1620E", False, False)

    End Sub

    ''' <summary>
    ''' Shows the error entry, lets ErrorThrow record it, then asks the fielding team for a re-roll
    ''' with code 2.
    ''' </summary>
    Public Sub SetERAErrorYES()

        Anim_Comm.ShowChartBook("Column1", "1620Error", False, False)
        Engine_Chartbook_Results.ErrorThrow(False)
        glGame(glData.RTSGame).pitch.NeedReRoll = 2
        glGame(glData.RTSGame).pitch.ReRollTeam = 1 - glGame(glData.RTSGame).Bat
        ' The error is charged to the play's first fielder, and pitch.ErrorFielder must be set
        ' before it is copied into ThisPBP.
        glGame(glData.RTSGame).pitch.ErrorFielder = glGame(glData.RTSGame).ThisPBP.Fielder(1)
        glGame(glData.RTSGame).ThisPBP.ErrorFielder = glGame(glData.RTSGame).pitch.ErrorFielder

    End Sub

    ''' <summary>
    ''' Records a stolen base or caught stealing for the runner on sBase. It marks the base in
    ''' BaseSteal, adds to the runner and team counters, and writes the runner ID into a
    ''' four-character slot of the matching box string.
    ''' </summary>
    Public Sub AddSteal(ByVal sBase As Integer, ByVal sCaught As Boolean)
        Dim sB As Integer
        Dim sT As Integer
        Dim sR As Integer

        sT = glGame(glData.RTSGame).Bat
        ' Bases(sBase) holds the runner's BatStats slot, so the counters below index him directly,
        ' while the box string uses fGetRunner's ID.
        sR = glGame(glData.RTSGame).Bases(sBase)

        If sCaught = True Then
            ' BaseSteal uses -1 for caught and 1 for stolen.
            glGame(glData.RTSGame).ThisPBP.BaseSteal(sBase) = -1
        Else
            glGame(glData.RTSGame).ThisPBP.BaseSteal(sBase) = 1
        End If

        If sCaught = True Then
            'Runner Splits
            glGA(glData.RTSGame).Team(sT).BatStats(sR).CS(glGame(glData.RTSGame).ThisPBP.PitchH) += 1
            glGA(glData.RTSGame).Team(sT).BatStats(sR).CS(0) += 1

            'Team Splits
            glGA(glData.RTSGame).Team(sT).BatStats(0).CS(glGame(glData.RTSGame).ThisPBP.PitchH) += 1
            glGA(glData.RTSGame).Team(sT).BatStats(0).CS(0) += 1

            sB = Library_Baseball.fGetRunner(sBase).ID
            ' Each base owns four characters starting at 1 + (sBase - 1) * 4; for sBase = 2 and ID
            ' 37 the text "0037" goes into characters 5 to 8. The Mid statement does not lengthen
            ' a string, so the box must already reach that slot. Only the last four digits of a
            ' longer ID are kept.
            Mid(glGame(glData.RTSGame).ThisPBP.CaughtStealBox, 1 + ((sBase - 1) * 4), 4) = Right("0000" & Format$(sB), 4)
            Engine_GameStats.PutCatcherCS()
        Else
            'Runner Splits
            glGA(glData.RTSGame).Team(sT).BatStats(sR).sB(glGame(glData.RTSGame).ThisPBP.PitchH) += 1
            glGA(glData.RTSGame).Team(sT).BatStats(sR).sB(0) += 1

            'Team Splits
            glGA(glData.RTSGame).Team(sT).BatStats(0).sB(glGame(glData.RTSGame).ThisPBP.PitchH) += 1
            glGA(glData.RTSGame).Team(sT).BatStats(0).sB(0) += 1

            sB = Library_Baseball.fGetRunner(sBase).ID
            Mid(glGame(glData.RTSGame).ThisPBP.StealBox, 1 + ((sBase - 1) * 4), 4) = Right("0000" & Format$(sB), 4)
            Engine_GameStats.PutCatcherSB()
        End If


    End Sub

    ''' <summary>
    ''' Records a wild pitch against the pitcher and team, then moves every runner up one base; the
    ''' batter stays at the plate.
    ''' </summary>
    Public Sub WildPitch()

        glGame(glData.RTSGame).ThisPBP.Result = 16

        Dim sT As Integer
        Dim sP As Integer

        sT = 1 - glGame(glData.RTSGame).Bat
        sP = glGame(glData.RTSGame).Team(sT).PitcherUp

        'Pitcher Splits
        glGA(glData.RTSGame).Team(sT).PitchStats(sP).wp(glGame(glData.RTSGame).ThisPBP.BatH) += 1
        glGA(glData.RTSGame).Team(sT).PitchStats(sP).wp(0) += 1

        'Team Splits
        glGA(glData.RTSGame).Team(sT).PitchStats(0).wp(glGame(glData.RTSGame).ThisPBP.BatH) += 1
        glGA(glData.RTSGame).Team(sT).PitchStats(0).wp(0) += 1

        'Baserunners
        If glGame(glData.RTSGame).ThisPBP.Base(3) > 0 Then glGame(glData.RTSGame).ThisPBP.BaseResult(3) = 8
        ' Unlike a walk, each occupied base advances whether or not it is forced, so a lone runner
        ' on second still gets 7.
        If glGame(glData.RTSGame).ThisPBP.Base(2) > 0 Then glGame(glData.RTSGame).ThisPBP.BaseResult(2) = 7
        If glGame(glData.RTSGame).ThisPBP.Base(1) > 0 Then glGame(glData.RTSGame).ThisPBP.BaseResult(1) = 6
        ' BaseResult(0) = 0 and ForwardBatter = False keep the batter at the plate, so the plate
        ' appearance is not closed.
        glGame(glData.RTSGame).ThisPBP.BaseResult(0) = 0

        glGame(glData.RTSGame).ThisPBP.BFPBatter = False
        glGame(glData.RTSGame).ThisPBP.ForwardBatter = False

    End Sub

    ''' <summary>
    ''' Same flow as WildPitch, with Result 19 and the counters recorded under Balk.
    ''' </summary>
    Public Sub Balk()

        glGame(glData.RTSGame).ThisPBP.Result = 19

        Dim sT As Integer
        Dim sP As Integer

        sT = 1 - glGame(glData.RTSGame).Bat
        sP = glGame(glData.RTSGame).Team(sT).PitcherUp

        'Pitcher Splits
        glGA(glData.RTSGame).Team(sT).PitchStats(sP).Balk(glGame(glData.RTSGame).ThisPBP.BatH) += 1
        glGA(glData.RTSGame).Team(sT).PitchStats(sP).Balk(0) += 1

        'Team Splits
        glGA(glData.RTSGame).Team(sT).PitchStats(0).Balk(glGame(glData.RTSGame).ThisPBP.BatH) += 1
        glGA(glData.RTSGame).Team(sT).PitchStats(0).Balk(0) += 1

        'Baserunners
        If glGame(glData.RTSGame).ThisPBP.Base(3) > 0 Then glGame(glData.RTSGame).ThisPBP.BaseResult(3) = 8
        If glGame(glData.RTSGame).ThisPBP.Base(2) > 0 Then glGame(glData.RTSGame).ThisPBP.BaseResult(2) = 7
        If glGame(glData.RTSGame).ThisPBP.Base(1) > 0 Then glGame(glData.RTSGame).ThisPBP.BaseResult(1) = 6
        glGame(glData.RTSGame).ThisPBP.BaseResult(0) = 0

        glGame(glData.RTSGame).ThisPBP.BFPBatter = False
        glGame(glData.RTSGame).ThisPBP.ForwardBatter = False

    End Sub

    ''' <summary>
    ''' Records a passed ball on the catcher, then moves every runner up one base while the batter
    ''' stays at the plate, as WildPitch does.
    ''' </summary>
    Public Sub PassedBall()

        Dim sT As Integer

        sT = 1 - glGame(glData.RTSGame).Bat

        glGame(glData.RTSGame).ThisPBP.Result = 15
        glGame(glData.RTSGame).ThisPBP.Fielder(1) = 2
        ' Field(2) gives the catcher's BatStats slot on the fielding team, and that entry's id
        ' becomes the play's first fielder ID.
        glGame(glData.RTSGame).ThisPBP.FielderID(1) = glGA(glData.RTSGame).Team(sT).BatStats(glGame(glData.RTSGame).Team(sT).Field(2)).id
        PutPassedBall(2)

        If glGame(glData.RTSGame).ThisPBP.Base(3) > 0 Then glGame(glData.RTSGame).ThisPBP.BaseResult(3) = 8
        If glGame(glData.RTSGame).ThisPBP.Base(2) > 0 Then glGame(glData.RTSGame).ThisPBP.BaseResult(2) = 7
        If glGame(glData.RTSGame).ThisPBP.Base(1) > 0 Then glGame(glData.RTSGame).ThisPBP.BaseResult(1) = 6
        glGame(glData.RTSGame).ThisPBP.BaseResult(0) = 0
        glGame(glData.RTSGame).ThisPBP.BFPBatter = False
        glGame(glData.RTSGame).ThisPBP.ForwardBatter = False

    End Sub

    ''' <summary>
    ''' Adds a passed ball to the fielding player at position sF and to the team total in slot 0.
    ''' Fielding stats live under BatStats, so a player's batting slot is also his fielding slot.
    ''' </summary>
    Public Sub PutPassedBall(ByVal sF As Integer)

        Dim sB As Integer
        Dim sT As Integer

        sT = 1 - glGame(glData.RTSGame).Bat

        sB = glGame(glData.RTSGame).Team(sT).Field(sF)
        'Batter Splits
        glGA(glData.RTSGame).Team(sT).BatStats(sB).Field.PB += 1

        'Team Splits
        glGA(glData.RTSGame).Team(sT).BatStats(0).Field.PB += 1

    End Sub

    ''' <summary>
    ''' The batter is out (BaseResult(0) = 1, Out(1) = 1) with the catcher as fielder. AddStrikeOut
    ''' then adds the counters, reading BatH and PitchH from the same ThisPBP.
    ''' </summary>
    Public Sub StrikeOut()

        glGame(glData.RTSGame).ThisPBP.BaseResult(0) = 1
        glGame(glData.RTSGame).ThisPBP.Fielder(1) = 2
        glGame(glData.RTSGame).ThisPBP.Out(1) = 1
        glGame(glData.RTSGame).ThisPBP.Result = 2
        AddStrikeOut()

    End Sub

    ''' <summary>
    ''' FlyOut, PopOut, LineOut and FoulOut differ only in Result code (1, 12, 5, 4), and each marks
    ''' one out and the batter retired.
    ''' </summary>
    Public Sub FlyOut()

        glGame(glData.RTSGame).ThisPBP.Result = 1
        glGame(glData.RTSGame).ThisPBP.Out(1) = 1
        glGame(glData.RTSGame).ThisPBP.BaseResult(0) = 1

    End Sub

    Public Sub PopOut()

        glGame(glData.RTSGame).ThisPBP.Out(1) = 1
        glGame(glData.RTSGame).ThisPBP.Result = 12
        glGame(glData.RTSGame).ThisPBP.BaseResult(0) = 1

    End Sub

    Public Sub LineOut()

        glGame(glData.RTSGame).ThisPBP.Result = 5
        glGame(glData.RTSGame).ThisPBP.Out(1) = 1
        glGame(glData.RTSGame).ThisPBP.BaseResult(0) = 1

    End Sub

    Public Sub FoulOut()

        glGame(glData.RTSGame).ThisPBP.Result = 4
        glGame(glData.RTSGame).ThisPBP.Out(1) = 1
        glGame(glData.RTSGame).ThisPBP.BaseResult(0) = 1

    End Sub

    ''' <summary>
    ''' Only the result code and the batter's BaseResult are set here, and Out(1) is left as it was.
    ''' </summary>
    Public Sub GroundOut()

        glGame(glData.RTSGame).ThisPBP.Result = 6
        glGame(glData.RTSGame).ThisPBP.BaseResult(0) = 1

    End Sub

End Module
