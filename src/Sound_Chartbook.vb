Module Sound_Chartbook
    Public Sub PlaySound_Col1()
        ' Select Case takes the first range that matches, so a later overlapping range only sees
        ' values the earlier ones missed. Result 1 matches no range here and plays nothing.
        Select Case glGame(glData.RTSGame).pitch.Result
            '1. Pitchout

            '2. Hit and Run. Single left side
            Case 2 To 6
                PlayChartBookSound(3) 'Catch

                '7. K. pitchout bunt? 
            Case 7 To 10
                If glGame(GLData.RTsgame).Pitch.PitchCode.SmallK Then
                    PlayChartBookSound(3) 'Catch
                Else
                    PlayChartBookSound(2) 'Strikeout
                End If

                '11. pitchout bunt 12-16. Hits 12-13 are 50% catcheable

            Case 7 To 30 'K-Hit up the middle
                PlayChartBookSound(2) 'Hit

            Case 31 To 35 'A: Long Flyout RF
                PlayChartBookSound(3) 'Catch

            Case 36 To 40 '36. K 'catcher
                If glGame(GLData.RTSGame).Pitch.PitchCode.SmallK Then
                    PlayChartBookSound(3) 'Catch
                Else
                    PlayChartBookSound(2) 'Strikeout
                End If

            ' When Bases(1) to Bases(3) sum to zero the bases are empty and the catch plays. Any
            ' runner on base plays the hit sound instead.
            Case 41 To 45 '41. Flyout to CF
                'Sac Fly
                If (glGame(GLData.RTSGame).Bases(1) + glGame(GLData.RTSGame).Bases(2) + glGame(GLData.RTSGame).Bases(3)) = 0 Then
                    PlayChartBookSound(3)
                Else
                    PlayChartBookSound(2)
                End If

            Case 46 To 50
                ' 1 - Bat picks the fielding side, which holds only while Bat is 0 or 1.
                ' Infield(4) and Infield(6) must both equal 1 to reach the SmallK check; otherwise
                ' the catch plays.
                If glGame(GLData.RTSGame).Team(1 - glGame(GLData.RTSGame).Bat).Infield(4) = 1 And glGame(GLData.RTSGame).Team(1 - glGame(GLData.RTSGame).Bat).Infield(6) = 1 Then 'SS Hit - A-HR. D-I-HR
                    If glGame(GLData.RTSGame).Pitch.PitchCode.SmallK Then
                        PlayChartBookSound(3) 'Catch
                    Else
                        PlayChartBookSound(2) 'Strikeout
                    End If
                Else
                    PlayChartBookSound(3) 'Error catchable
                End If

            ' This is the reverse of the 41 To 45 branch: empty bases play the hit sound and any
            ' runner plays the catch.
            Case 51 To 55 'DH Hit
                If (glGame(GLData.RTSGame).Bases(1) + glGame(GLData.RTSGame).Bases(2) + glGame(GLData.RTSGame).Bases(3)) = 0 Then
                    'Sacrifice fly result
                    PlayChartBookSound(2)
                Else
                    PlayChartBookSound(3) 'Error catchable
                End If

            ' 50 is taken by 46 To 50, and 51 To 55 comes first, so only results 56 to 60 land
            ' here.
            Case 50 To 60 '56. Bunt
                If glGame(GLData.RTSGame).Pitch.PitchCode.SmallK Then
                    PlayChartBookSound(3) 'Catch
                Else
                    PlayChartBookSound(2) 'Strikeout
                End If
        End Select
    End Sub

    Public Sub PlaySound_Col2()
        Select Case glGame(GLData.RTSGame).Pitch.Result
            Case 2 To 6 'bunt attempt 2-6
                PlayChartBookSound(3) 'Catch

            Case 7 To 11 '7-8 pop fly to first from left 9 bunt 10 dp
                PlayChartBookSound(2) 'Strikeout

            Case 12 To 16 'Line drive SS to RF/W/K cross
                ' Each base is checked for zero on its own, and SmallW or LargeW must be set. The
                ' Star branch and the final branch both play the hit sound.
                If (glGame(GLData.RTSGame).Pitch.PitchCode.SmallW Or glGame(GLData.RTSGame).Pitch.PitchCode.LargeW) And _
                    glGame(GLData.RTSGame).Bases(1) = 0 And glGame(GLData.RTSGame).Bases(2) = 0 And glGame(GLData.RTSGame).Bases(3) = 0 Then
                    PlayChartBookSound(3) 'Catch
                ElseIf glGame(GLData.RTSGame).Pitch.PitchCode.Star Then
                    PlayChartBookSound(2) 'Hit
                Else
                    PlayChartBookSound(2) 'Hit
                End If

            Case 18 To 21 'short left flyout
                PlayChartBookSound(12) '"Hit_Hard" in foul territory

            ' Only LargeW counts here, unlike 12 To 16, which also accepts SmallW.
            Case 22 To 55
                'Foul butter fingers resultant hit to CF
                If glGame(GLData.RTSGame).Pitch.PitchCode.LargeW And _
                    glGame(GLData.RTSGame).Bases(1) = 0 And glGame(GLData.RTSGame).Bases(2) = 0 And glGame(GLData.RTSGame).Bases(3) = 0 Then 'Foul butter fingers resultant hit to CF
                    PlayChartBookSound(3) 'Catch
                Else
                    PlayChartBookSound(2) 'Hit
                End If

            Case 56 To 60 'foul outfield
                PlayChartBookSound(12) 'foul outfield bunt fly to third does not excape third base
        End Select
    End Sub

    Public Sub PlaySound_Col4()
        ' The fielding team's Infield entry at ThisPBP.Fielder(1) is looked up before the Select,
        ' so it is read even for results that never use fld.
        Dim fld As Integer = fAdjustInf(glGame(GLData.RTSGame).Team(1 - glGame(GLData.RTSGame).Bat).Infield(glGame(GLData.RTSGame).ThisPBP.Fielder(1)))
        Select Case glGame(GLData.RTSGame).Pitch.Result
            Case 2 To 25
                PlayChartBookSound(2) 'Strikeout

            Case 26 To 30
                ' Only adjusted values 2 and 0 play a sound; any other value leaves results 26 to
                ' 30 silent.
                Select Case fld
                    Case 2
                        'Bunt, EPL, doesn't reach any base
                        PlayChartBookSound(12) ''Hit
                    Case 0 'Bunt Squeeze if 1 & Reached
                        PlayChartBookSound(2) 'Strikeout
                End Select

            Case 31 To 44
                PlayChartBookSound(2) 'Strikeout
        End Select
    End Sub

    Public Sub PlaySound_Col5()
        ' bLG starts False and becomes True only when SmallK is set and at least one base value is
        ' above zero. It is worked out before the Select so that 2 To 5 and 28 To 32 share it.
        Dim bLG As Boolean
        If glGame(GLData.RTSGame).Pitch.PitchCode.SmallK Then
            If (glGame(GLData.RTSGame).Bases(1) + glGame(GLData.RTSGame).Bases(2) + glGame(GLData.RTSGame).Bases(3)) > 0 Then
                bLG = True
            End If
        End If

        Select Case glGame(GLData.RTSGame).Pitch.Result
            Case 2 To 5 'Single
                If bLG Then
                    PlayChartBookSound(3) 'Catch
                Else
                    PlayChartBookSound(2) 'Hit
                End If

            Case 6 To 10 'Double both up
                PlayChartBookSound(3)

            Case 11 To 15 'Real deep part of the ballpark
                PlayChartBookSound(13) 'HBP

            Case 16 To 20 'Rt. center between 2nd and 3rd base. Foul in stands? Should be a backdrop
                PlayChartBookSound(2) 'Strikeout

            Case 21 To 27
                PlayChartBookSound(3) 'Catch

            Case 28 To 32 'Bloopers to center such as "Sac Hit", "Sac Fly", Sac Bunt" and like rollers up middle
                If bLG Then
                    PlayChartBookSound(3) 'Catch
                Else
                    PlayChartBookSound(12) 'Hit into Hard
                End If

            Case 33 To 37
                PlayChartBookSound(3) 'Catch

            Case 38 To 41 'Pitcher IFR
                PlayChartBookSound(13) 'HBP

            Case 42 To 45
                PlayChartBookSound(3) 'Error no Sound_Col2
        End Select
    End Sub

    Public Sub PlaySound_Col3()
        Select Case glGame(GLData.RTSGame).Pitch.Result
            Case 2 To 15 'pickoff
                PlayChartBookSound(2) 'Hit

            Case 16 To 24 'dribbler down Thrid Line
                PlayChartBookSound(12) 'Hit Hard

            Case 25 To 33 'pitcher to first or G
                PlayChartBookSound(2) 'Hit
            Case 34 To 37 'short SS grounder to SS
                PlayChartBookSound(12) '"Hit_Hard"

            Case 38 To 42 'pitchout Long Bunt, no doubles
                PlayChartBookSound(3) 'Catch

            Case 43 To 52
                PlayChartBookSound(2) 'Hit

            Case 53 To 62
                PlayChartBookSound(14) 'Bunt

            Case 63 To 71
                PlayChartBookSound(2) 'Hit

            Case 72 To 75
                PlayChartBookSound(12) 'Hit_Hard
        End Select
    End Sub

    Public Sub PlaySound_Col6()
        Select Case glGame(GLData.RTSGame).Pitch.Result
            Case 2 To 6 'A: long LF HR; D-I: long CF HR
                PlayChartBookSound(12) 'Hit_Hard

            Case 7 To 11
                PlayChartBookSound(2) 'Strikeout

            Case 12 To 16
                ' A Raised code above zero silences this range; zero or below plays Hit_Hard.
                If glGame(GLData.RTSGame).Pitch.PitchCode.Raised > 0 Then
                    'Nothing
                Else
                    PlayChartBookSound(12) 'Hit_Hard
                End If

            Case 17 To 21  ' 18. behind the back of left catch near LF warning track
                If glGame(GLData.RTSGame).Pitch.PitchCode.SmallK Then
                    PlayChartBookSound(3) 'Catch
                Else
                    PlayChartBookSound(12) 'Hit_Hard
                End If

            Case 22 To 26 'Deep CF liner to alley, A: strikeout 25,26 unusual hits
                PlayChartBookSound(2) 'Strikeout

            Case 27 To 31 'CF and CF alley hits
                PlayChartBookSound(2) 'Strikeout

            Case 32 To 36 'LF and RF hits
                If glGame(GLData.RTSGame).Pitch.PitchCode.SmallK Then
                    PlayChartBookSound(3) 'Catch
                Else
                    PlayChartBookSound(2) 'Strikeout
                End If

            Case 37 To 41 '37. Flyout to LF 39. Flyout RF 40. outfield between Catch
                PlayChartBookSound(3) 'Catch

            Case 42 To 56 'Center Field, Boo is a bad play
                PlayChartBookSound(12) 'Hit_Hard

            Case 57 To 60
                PlayChartBookSound(2) 'Strikeout

            Case 61 To 65
                PlayChartBookSound(12) 'Hard="Hit_Hard"
        End Select
    End Sub

    Public Sub PlaySound_Bunt()
        Select Case glGame(GLData.RTSGame).Pitch.Result
            ' Values not listed in either case, such as 8 and 13, play nothing.
            Case 1, 2, 3, 4, 5, 6, 7, 10, 16
                PlayChartBookSound(14) 'Bunt
            Case 9, 11, 12, 14, 15
                PlayChartBookSound(2) 'STRIKEOUT
        End Select
    End Sub

    Public Sub PlaySound_HR()
        ' Result 29 alone is its own case and plays the same sound as 2 To 10 and 15 To 23.
        Select Case glGame(GLData.RTSGame).Pitch.Result
            Case 2 To 10
                PlayChartBookSound(2) 'HOMERUN

            Case 11 To 14
                PlayChartBookSound(3) 'Catch

            Case 15 To 23
                PlayChartBookSound(2) 'HOMERUN

            Case 24 To 28 'Long fly to left for 3 or 4 or very deep homerun
                PlayChartBookSound(12) 'Hit_Hard

            Case 29 'Magic shot
                PlayChartBookSound(2) 'HOMERUN

            Case 30 To 32 'CF field between triple and home run
                PlayChartBookSound(12) 'Hit_Hard

            Case 33 To 36 'CF catch
                PlayChartBookSound(3) 'Catch

            Case 37 To 38
                PlayChartBookSound(15) 'Dirt
        End Select
    End Sub

    Public Sub PlayChartBookSound(iSound As Integer)
        Dim sSoundMP3 As String = ""
        Dim sCrowdMP3 As String = ""
        ' Both checks exit before any sound name or SoundSequence is set, so sound off, auto play
        ' or pending input leaves glSound.SoundSequence as it was.
        If glUserOptions.InGameSound = False Or glGame(GLData.RTSGame).Auto Then Exit Sub
        If glGame(GLData.RTSGame).Input Then Exit Sub

        ' bWalk and bSingle add the crowd "Single" clip on top of the main clip: for a strikeout
        ' when Bat is 0, and for a walk when Bat is 1.
        Dim bWalk As Boolean = False
        Dim bSingle As Boolean = False
        Select Case iSound
            Case 1 'Strikeout
                sSoundMP3 = "strike"
                If glGame(GLData.RTSGame).Bat = 0 Then bSingle = True
            Case 2 'Bat Hit
                sSoundMP3 = "hit"
            Case 3 'Catch Out
                sSoundMP3 = "catch"
            Case 4 'Ump Calls a Walk
                ' With RunScores True the walk sets no names and bWalk stays False, so code 4 then
                ' plays nothing.
                If (glGame(GLData.RTSGame).RunScores = False) Then
                    sSoundMP3 = "walk"
                    If glGame(GLData.RTSGame).Bat = 1 Then bWalk = True
                End If
            Case 5 'Single
                ' Codes 5, 8, 9, 10 and 21 only choose a crowd clip while RunScores is False, and
                ' Bat 1 gets the cheering clip.
                If (glGame(GLData.RTSGame).RunScores = False) Then
                    If glGame(GLData.RTSGame).Bat = 1 Then
                        sCrowdMP3 = "Single"
                    Else
                        sCrowdMP3 = "Hit_Vis"
                    End If
                End If
            Case 6 'Fielder make ground/pop out, runner advances
                sSoundMP3 = "groundout1"
            Case 7 'Fielder makes a sharp play to start a DP
                sSoundMP3 = "groundout2"
            Case 8 'Sac Fly Line Out, Runner Advances
                If (glGame(GLData.RTSGame).RunScores = False) Then
                    If glGame(GLData.RTSGame).Bat = 1 Then
                        sCrowdMP3 = "Single"
                    Else
                        sCrowdMP3 = "Hit_Vis"
                    End If
                End If
            Case 9 'Double and Triple Play
                If (glGame(GLData.RTSGame).RunScores = False) Then
                    If glGame(GLData.RTSGame).Bat = 1 Then
                        sCrowdMP3 = "Double"
                    Else
                        sCrowdMP3 = "Boo"
                    End If
                End If
            Case 10 'Triple Hit
                If (glGame(GLData.RTSGame).RunScores = False) Then
                    If glGame(GLData.RTSGame).Bat = 1 Then
                        sCrowdMP3 = "Triple"
                    Else
                        sCrowdMP3 = "Boo"
                    End If
                End If
            ' Unlike the codes above, the home run crowd clip does not depend on RunScores.
            Case 11
                If glGame(GLData.RTSGame).Bat = 1 Then
                    sCrowdMP3 = "HomeRun"
                Else
                    sCrowdMP3 = "Error"
                End If
            Case 12 'Hit hard to foul territory
                sSoundMP3 = "Hit_Hard"
            Case 13 'Ump calls a Hit by pitcher
                sSoundMP3 = "HBP"
            Case 14
                sSoundMP3 = "Bunt"
            Case 15 'Strikeout in the Dirt
                sSoundMP3 = "Dirt"
            Case 16 'Ump calls a runner Safe
                sSoundMP3 = "Ump_Safe"
            Case 17 'Ump calls a runner Out
                sSoundMP3 = "Ump_Out"
            Case 18 'Fielder throws/runner slides into a bad base
                sSoundMP3 = "Slide"
            Case 19
            Case 20 'Ump calls a Balk
                sSoundMP3 = "Balk"
            Case 21 'Ump not sure if it is a Double or single
                If (glGame(GLData.RTSGame).RunScores = False) Then
                    If glGame(GLData.RTSGame).Bat = 1 Then
                        sCrowdMP3 = "Double"
                    Else
                        sCrowdMP3 = "Boo"
                    End If
                End If
            Case 22  'Fielder throws to another base to allow the runner to slide easier
                sSoundMP3 = "Slide"
                If glGame(GLData.RTSGame).Bat = 1 Then
                    glSound.SoundSequence = "016021"
                Else
                    glSound.SoundSequence = "016021"
                End If
            Case 23
            Case 24 'Infielder catches with quick Stop and Throw
                sSoundMP3 = "Catch"
                glSound.SoundSequence = "018017"
            Case 25 'Dirt from runner stuck outside of the play
                sSoundMP3 = "dirt"
            Case 26
                sSoundMP3 = "Catch"
                If glGame(GLData.RTSGame).Bat = 1 Then
                    sCrowdMP3 = "Double"
                Else
                    sCrowdMP3 = "Boo"
                End If
            Case 29
                sCrowdMP3 = "TriplePlay"
            Case 30
                sCrowdMP3 = "Walk"

            Case 81 'Bunt Groundout
                sSoundMP3 = "groundout1"
                glSound.SoundSequence = "016"
            Case 82 'Bunt Roll
                sSoundMP3 = "Slide"
                glSound.SoundSequence = "016"
            Case 83 'Bunt Catch
                sSoundMP3 = "Slide"
                glSound.SoundSequence = "017"
            Case 84
                sSoundMP3 = "Ump_Safe"
                If glGame(GLData.RTSGame).Bat = 1 Then
                    glSound.SoundSequence = "005"
                Else
                    glSound.SoundSequence = "008"
                End If
            Case 85 'Dirt
                sSoundMP3 = "Dirt"
                glSound.SoundSequence = "017"
            Case 86
                sSoundMP3 = "Slide"
                If glGame(GLData.RTSGame).Bat = 1 Then
                    glSound.SoundSequence = "016005"
                Else
                    glSound.SoundSequence = "016008"
                End If
            Case 87
                sSoundMP3 = "Catch"
                glSound.SoundSequence = "016"
            Case 88
                sSoundMP3 = "Catch"
                glSound.SoundSequence = "017"
            Case 90
                sSoundMP3 = "Catch"
                ' This is the reverse of codes 5 and 8: Bat 0 gets "Single" and Bat 1 gets
                ' "Hit_Vis".
                If glGame(GLData.RTSGame).Bat = 0 Then
                    sCrowdMP3 = "Single"
                Else
                    sCrowdMP3 = "Hit_Vis"
                End If
            Case 99
                sSoundMP3 = "Playball"
            Case 100
            Case 27
            Case 28
            Case 89
            Case 91
            Case 92
            Case 93
            Case 94
            Case 95
            Case 96
            Case 97
            Case 98
    End Select

        ' Codes with empty branches, and codes not listed at all, leave both names empty. Then
        ' nothing plays and the timer is not started.
        If sSoundMP3 <> "" Then
            ' The name is joined under "chartbook\", while crowd clips go under
            ' "chartbook\crowd\".
            Sounds_General.PlayMP3_Chartbook("chartbook\" & sSoundMP3)
        End If

        If sCrowdMP3 <> "" Then
            Sounds_General.PlayMP3_Crowd("chartbook\crowd\" & sCrowdMP3)
        End If

        ' bSingle is only set together with "strike", and bWalk together with "walk". The extra
        ' crowd clip therefore always comes with a main clip.
        If bWalk Or bSingle Then
            Call Sounds_General.PlayMP3_Crowd("chartbook\crowd\Single")
        End If

        ' The timer starts only when a main or crowd clip was named. Because of this,
        ' SoundSequence values set for codes 22, 24 and 81 to 88 always come with a timer start.
        If sSoundMP3 <> "" Or sCrowdMP3 <> "" Then gltmr_Sound.Start()

    End Sub

End Module
