' Drives the spoken radio broadcast by queuing three-digit clip codes into the shared
' glSound.RadioSequence string and playing them one at a time through BASS. Game events call the
' Radio_* and Play* routines, which append codes and then call StartRadio to start gltmr_Radio. On
' each tick, dispatcherRadio_Tick pops the next code once the current channel has stopped and
' passes it to PlayRadioSound, which maps it to a file path (GetFile adds a random numbered
' variant) and hands it to PlayMP3_Radio. The timer stops itself when the queue is empty and the
' last clip has finished, and StartRadio can block until then.
Imports Un4seen.Bass

Module Sound_Radio

    ''' <summary>
    ''' Builds the end-of-half-inning summary. Example: 2 runs, 3 hits, 0 errors and 1 left on base
    ''' in the last play queues "005" then "602629681".
    ''' </summary>
    Public Sub Radio_EndOfInnings()


        ' Nothing is spoken in auto-play or input mode, so the queue is left untouched.
        If glGame(glData.RTSGame).Auto Then Exit Sub
        If glGame(glData.RTSGame).Input Then Exit Sub
        ' With the inning-end summary turned off, a commercial may still play when fRand(4)
        ' returns 1, and the routine returns without calling StartRadio.
        If glUserOptions.Radio_InnEnd = 0 Then
            If fRand(4) = 1 Then
                If glUserOptions.Commercials = vbChecked Then
                    PlayCommercial()
                End If
            End If
            Exit Sub
        End If

        ' Chooses the opening pause: "015" (Pause15) when the last result was 2 and the fielding
        ' team's current pitcher has fewer than 5 in k(0); otherwise "005" (Pause05). Pauses are
        ' written as three-character literals because the tick routine always reads exactly three
        ' characters.
        If glGame(glData.RTSGame).ThisPBP.Result = 2 Then
            If glGA(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).PitchStats(glGame(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).PitcherUp).k(0) < 5 Then
                glSound.RadioSequence += "015"
            Else
                glSound.RadioSequence += "005"
            End If
        Else
            glSound.RadioSequence += "005"
        End If


        ' A three-up, three-down inning gets the single "nothing happened" clip in place of the
        ' stat lines.
        If Radio123() Then
            glSound.RadioSequence += Format(689)
        Else
            ' Runs, hits and errors each have a 26-code block starting at 600, 626 and 652, so
            ' each count maps directly to a file such as "EOI\2_Runs".
            glSound.RadioSequence += Format(600 + glGame(glData.RTSGame).Radio_Stats(1))
            glSound.RadioSequence += Format(626 + glGame(glData.RTSGame).Radio_Stats(2))
            ' Errors are spoken only when there was at least one.
            If glGame(glData.RTSGame).Radio_Stats(3) > 0 Then
                glSound.RadioSequence += Format(652 + glGame(glData.RTSGame).Radio_Stats(3))
            End If
            ' Left-on-base comes from the last play-by-play entry; codes 680 to 683 cover 0 to 3
            ' runners.
            glSound.RadioSequence += Format(680 + glGA(glData.RTSGame).PBP(glGA(glData.RTSGame).PBP.Count - 1).LOB)
        End If



        If glUserOptions.Commercials = vbChecked Then
            ' Code 950 is not a file; the tick routine turns it into a PlayCommercial call.
            If fRand(4) = 1 Then
                glSound.RadioSequence += "950"
            End If
        End If
        StartRadio()

    End Sub

    ''' <summary>
    ''' Walks the play-by-play list backwards from the newest entry, counting entries with the same
    ''' batting team as the newest, and stops at the first entry for the other team or at index 1.
    ''' Returns True only when exactly three entries were counted and none recorded more than one
    ''' out. A double play in the half-inning therefore gives False even with three entries.
    ''' </summary>
    Public Function Radio123() As Boolean
        Dim sCnt As Integer
        Dim bNotBatters As Boolean

        sCnt = 0
        bNotBatters = False
        For n = glGA(glData.RTSGame).PBP.Count - 1 To 1 Step -1
            If glGA(glData.RTSGame).PBP(n).BatTeam = glGA(glData.RTSGame).PBP(glGA(glData.RTSGame).PBP.Count - 1).BatTeam Then
                sCnt += 1
                If glGA(glData.RTSGame).PBP(n).NOOuts > 1 Then
                    bNotBatters = True
                End If
            Else
                Exit For
            End If

        Next
        Radio123 = ((sCnt = 3) And Not bNotBatters)
    End Function

    ''' <summary>
    ''' From the ninth inning on, queues at most one highlight, in priority order: perfect game,
    ''' no-hitter, shutout, then a code-409 clip. StartRadio is called even when nothing was queued.
    ''' </summary>
    Public Sub CheckRadioNoHitter()
        Dim shtr(1) As Boolean
        Dim PGame(1) As Boolean
        Dim bd As Boolean
        Dim bGF As Boolean
        Dim bChk As Boolean

        If glGame(glData.RTSGame).Auto Then Exit Sub
        If glUserOptions.Radio_Highlight = vbChecked Then
            If glGA(glData.RTSGame).inn_2020 > 8 Then
                For N = 0 To 1
                    ' A team with zero hits is being no-hit. bChk is set when the newest
                    ' play-by-play entry has batting team 1, which selects the dugout variants 418
                    ' and 419.
                    If glGA(glData.RTSGame).Team(N).BatStats(0).Hits(0, 0) = 0 Then
                        shtr(N) = True
                        If glGA(glData.RTSGame).PBP(glGA(glData.RTSGame).PBP.Count - 1).BatTeam = 1 Then
                            bChk = True
                        End If
                        ' A perfect game also needs no runners left on base, no runs and no walks,
                        ' hit batters or intentional walks for that team.
                        If glGA(glData.RTSGame).Team(N).LOB = 0 And glGA(glData.RTSGame).Team(N).Score = 0 And
                           glGA(glData.RTSGame).Team(N).BatStats(0).BB(0) = 0 And glGA(glData.RTSGame).Team(N).BatStats(0).HBP(0) = 0 And
                           glGA(glData.RTSGame).Team(N).BatStats(0).IBB(0) = 0 Then
                            PGame(N) = True
                        End If
                    End If
                Next
                ' bd is true when the fielding team's PitcherUp is 1; bGF is true when the batting
                ' team has not scored.
                If glGame(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).PitcherUp = 1 Then
                    bd = True
                End If
                If glGA(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).Score = 0 Then
                    bGF = True
                End If
                If PGame(0) Or PGame(1) Then
                    If bChk Then
                        glSound.RadioSequence += "005" + Format(419)
                    Else
                        glSound.RadioSequence += "005" + Format(405)
                    End If
                ElseIf shtr(0) Or shtr(1) Then
                    If bChk Then
                        glSound.RadioSequence += "005" + Format(418)
                    Else
                        glSound.RadioSequence += "005" + Format(406)
                    End If
                ElseIf bGF Then
                    glSound.RadioSequence += "005" + Format(407)
                ElseIf bd Then
                    glSound.RadioSequence += "005" + Format(409)
                End If
            End If
        End If
        StartRadio()
    End Sub

    ''' <summary>
    ''' Queues the game-over call: the winner, margin or extra-inning line, possible win and save
    ''' milestones for the winning team's pitchers, and always the sign-off (999) when Radio_Intro
    ''' is on. A tie leaves wWhich at -1, so only the sign-off is queued.
    ''' </summary>
    Public Sub Radio_GameOver()

        Dim sWinner As String
        Dim shtr(1) As Boolean
        Dim PGame(1) As Boolean
        Dim bd(1) As Boolean
        Dim bGF(1) As Boolean
        Dim wWhich As Integer

        If glGame(glData.RTSGame).Auto Then Exit Sub
        wWhich = -1
        If glUserOptions.Radio_Intro Then

            If glGA(glData.RTSGame).Team(0).Score > glGA(glData.RTSGame).Team(1).Score Then
                sWinner = "416"
                wWhich = 0
            End If

            If glGA(glData.RTSGame).Team(1).Score > glGA(glData.RTSGame).Team(0).Score Then
                sWinner = "417"
                wWhich = 1
            End If

            If wWhich > -1 Then



                ' Team names are cut before any parenthesised suffix to find the audio file.
                ' Example: "Hawks (A)" has "(" at position 7, and Left(…, 5) drops the space and
                ' suffix to give "Hawks".
                Dim sTN = Trim(glGame(glData.RTSGame).glTeam(wWhich).Name)
                Dim sP = InStr(glGame(glData.RTSGame).glTeam(wWhich).Name, "(")
                If sP > 0 Then sTN = Left(sTN, sP - 2)
                If System.IO.File.Exists(glUserPath + "sounds\Radio\Team_names\" + sTN + ".mp3") Then
                    ' Team 0 maps to 504 and team 1 to 503, the codes that play the named team's
                    ' Team_Names clip.
                    glSound.RadioSequence += "005" + Format(504 - wWhich)
                    ' Extra innings take precedence over the run margin: 1–2 runs gives 413, 3–4
                    ' gives 414, more gives 415.
                    If glGA(glData.RTSGame).inn_2020 > glGA(glData.RTSGame).NoInns Then
                        glSound.RadioSequence += "412"
                    Else
                        Dim df = Math.Abs(glGA(glData.RTSGame).Team(0).Score - glGA(glData.RTSGame).Team(1).Score)
                        Select Case df
                            Case 1, 2
                                glSound.RadioSequence += "413"
                            Case 3, 4
                                glSound.RadioSequence += "414"
                            Case Else
                                glSound.RadioSequence += "415"
                        End Select


                    End If
                Else
                    ' Without a named team clip, the generic visitor-win (416) or home-win (417)
                    ' clip is used.
                    glSound.RadioSequence += "005" + sWinner
                End If
                Dim pID As Integer
                ' wp holds a pitcher id; the loop turns it into the matching PitchStats index,
                ' starting at 1.
                pID = glGA(glData.RTSGame).Team(wWhich).wp


                For N = 1 To glGA(glData.RTSGame).Team(wWhich).PitchStats.Count - 1
                    If pID = glGA(glData.RTSGame).Team(wWhich).PitchStats(N).id Then
                        pID = N
                        Exit For
                    End If
                Next

                Dim Winstr As Integer

                ' Field 7 of the pitcher's stats plus one is checked against milestones. Example:
                ' 9 + 1 = 10 gives 870 + 10/5 = 872, which PlayRadioSound turns into
                ' "Season_Highlights\Wins\W10".
                Winstr = glGA(glData.RTSGame).Team(wWhich).PitchStats(pID)(7) + 1
                Select Case Winstr
                    Case 10, 15, 20
                        glSound.RadioSequence += "005" + Format(870 + Winstr / 5)
                End Select

                ' sP is only looked up when greater than zero, so a game without that pitcher
                ' skips the save check.
                pID = glGA(glData.RTSGame).Team(wWhich).sP
                If pID > 0 Then
                    For N = 1 To glGA(glData.RTSGame).Team(wWhich).PitchStats.Count - 1
                        If pID = glGA(glData.RTSGame).Team(wWhich).PitchStats(N).id Then
                            pID = N
                            Exit For
                        End If
                    Next
                    Dim SVstr As Integer
                    ' Field 6 plus one at 30, 40, 50 or 60 maps to 883–886, such as "S40" for 884.
                    SVstr = glGA(glData.RTSGame).Team(wWhich).PitchStats(pID)(6) + 1
                    Select Case SVstr
                        Case 30, 40, 50, 60
                            glSound.RadioSequence += "005" + Format(880 + SVstr / 10)
                    End Select
                End If

            End If

            glSound.RadioSequence += "005" + Format(999)
        End If

        StartRadio()


    End Sub

    ''' <summary>
    ''' Starts a half-inning: optionally plays the seventh-inning stretch, queues the inning intro
    ''' and refreshes the park display.
    ''' </summary>
    Public Sub PlayNewInning()
        If glGame(glData.RTSGame).Auto Then Exit Sub

        ' The stretch plays only when team 1 bats in the seventh, and it uses its own dice player
        ' rather than the radio queue.
        If glGame(glData.RTSGame).Bat = 1 And glGA(glData.RTSGame).inn_2020 = 7 And glUserOptions.Play7th And Not glGame(glData.RTSGame).Input Then PlayMP3_Dice("7InnStretch")


        ' From the seventh inning on, a batting team still without a hit gets the no-hitter inning
        ' intro (502) instead of the normal one (501).
        If glGA(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).BatStats(0).Hits(0, 0) = 0 Then
            If glGA(glData.RTSGame).inn_2020 > 6 Then
                glSound.RadioSequence += Format(502)
                GoTo Skip
            End If
        End If
        glSound.RadioSequence += Format(501)

Skip:
        If glUserOptions.StopCrowd Then StopCrowdNoise()
        StartRadio()
        ' For team 0 at bats, innings 1, 4, 7 and so on refresh the park display unless fStoredBP
        ' returns True.
        If glGame(glData.RTSGame).Bat = 0 And (glGA(glData.RTSGame).inn_2020 Mod 3) = 1 Then
            If Not fStoredBP() Then SetParkDisplay(True, 1, False)
        End If
    End Sub

    ''' <summary>
    ''' Starts the queue timer. With AutoContinue or Radio_Finish set, it pumps UI events until the
    ''' tick routine stops the timer, so the caller waits for the whole queue to play.
    ''' </summary>
    Public Sub StartRadio()
        gltmr_Radio.Start()
        If glGame(glData.RTSGame).AutoContinue Or glUserOptions.Radio_Finish = vbChecked Then
            Do
                System_Threading.DoEvents()
            Loop While gltmr_Radio.IsEnabled
        End If
    End Sub
    ''' <summary>
    ''' Queues the at-bat situation clip (500) after stopping crowd noise when that option is set.
    ''' </summary>
    Public Sub PlayTopBottom()
        If glGame(glData.RTSGame).Auto Then Exit Sub

        If glUserOptions.StopCrowd Then StopCrowdNoise()
        glSound.RadioSequence += Format(500)
        StartRadio()
    End Sub

    ''' <summary>
    ''' Stops the run and crowd channels if they are still active, and zeroes both handles so later
    ''' checks treat them as idle.
    ''' </summary>
    Public Sub StopCrowdNoise()
        If glSound.Chart_Run <> 0 Then
            If Bass.BASS_ChannelIsActive(glSound.Chart_Run) Then
                Bass.BASS_ChannelStop(glSound.Chart_Run)
            End If
            glSound.Chart_Run = 0
        End If
        If glSound.Chart_Crowd <> 0 Then
            If Bass.BASS_ChannelIsActive(glSound.Chart_Crowd) Then
                Bass.BASS_ChannelStop(glSound.Chart_Crowd)
            End If
            glSound.Chart_Crowd = 0
        End If
    End Sub
    ''' <summary>
    ''' Timer handler that plays the queue. It frees a finished channel, and only when nothing is
    ''' playing it removes the first three characters of RadioSequence as the next code. When the
    ''' queue is empty it waits for the last clip to stop before stopping the timer, so StartRadio's
    ''' wait loop covers the final clip.
    ''' </summary>
    Public Sub dispatcherRadio_Tick(sender As Object, e As EventArgs)

        If glGame(glData.RTSGame).Auto Then
            gltmr_Radio.Stop()
            Exit Sub
        End If
        ' With the queue empty, the timer keeps running while a clip is still playing; it stops
        ' only after that channel reports stopped and has been freed.
        If glSound.RadioSequence = "" Then
            If glSound.RadioChannel <> 0 Then
                If Bass.BASS_ChannelIsActive(glSound.RadioChannel) = BASSActive.BASS_ACTIVE_STOPPED Then
                    Bass.BASS_StreamFree(glSound.RadioChannel)
                    glSound.RadioChannel = 0
                    StopRadio()
                End If
            Else
                StopRadio()
            End If
            Exit Sub
        End If
        If glSound.RadioChannel <> 0 Then
            If Bass.BASS_ChannelIsActive(glSound.RadioChannel) = BASSActive.BASS_ACTIVE_STOPPED Then
                Bass.BASS_StreamFree(glSound.RadioChannel)
                glSound.RadioChannel = 0

            End If
        End If
        ' A channel still playing makes this tick do nothing; the next code is taken on a later
        ' tick.
        If glSound.RadioChannel = 0 Or Bass.BASS_ChannelIsActive(glSound.RadioChannel) = BASSActive.BASS_ACTIVE_STOPPED Then
            ' Val of the first three characters gives the code. Every entry must be exactly three
            ' digits, or the remaining codes shift out of alignment.
            Dim df As Integer = Val(Left(glSound.RadioSequence, 3))
            glSound.RadioSequence = Right(glSound.RadioSequence, Len(glSound.RadioSequence) - 3)
            ' Code 950 plays a commercial; every other code goes through the file mapping.
            If df = "950" Then
                PlayCommercial()
            Else
                PlayRadioSound(df)
            End If

        End If
    End Sub
    Public Sub StopRadio()

        gltmr_Radio.Stop()

    End Sub

    ''' <summary>
    ''' Resets the queue and, when Radio_Intro is on, queues the opening (100) and the inning intro
    ''' (501). When more than two play-by-play entries already exist, it also queues the current
    ''' base/out situation (500).
    ''' </summary>
    Public Sub Radio_Start()
        glSound.RadioSequence = ""
        If glUserOptions.Radio_Intro Then
            glSound.RadioSequence += "100"


            glSound.RadioSequence += "501"
            If glGA(glData.RTSGame).PBP.Count > 2 Then

                If glUserOptions.Radio_Intro Then
                    glSound.RadioSequence += "500"
                End If

            End If

            StartRadio()
        End If
    End Sub

    ''' <summary>
    ''' Maps a code to a clip path below "sounds\radio\". Codes with no case, and 992, leave sFile
    ''' empty, so nothing plays and the tick moves on to the next code.
    ''' </summary>
    Public Sub PlayRadioSound(sSound As Integer)
        Dim sFile As String = ""
        Dim sf As String
        Dim wW As Integer
        If glGame(glData.RTSGame).Auto Then Exit Sub
        If glGame(glData.RTSGame).Input Then Exit Sub

        Select Case sSound
            Case 1 To 9
                sFile = "Pause0" + Format(sSound)
            Case 10 To 40

                sFile = "Pause" + Format(sSound)
            ' With more than two play-by-play entries the game is being resumed, so "Welcome_Back"
            ' is used. Otherwise it uses the home team's "Live From" clip if that file exists,
            ' else "On_Air".
            Case 100

                If glGA(glData.RTSGame).PBP.Count > 2 Then
                    sFile = "Welcome_Back"
                Else
                    sf = Trim(glGame(glData.RTSGame).glTeam(1).Name)
                    wW = InStr(glGame(glData.RTSGame).glTeam(1).Name, "(")
                    If wW > 0 Then sf = Left(sf, wW - 2)
                    If System.IO.File.Exists(glUserPath + "sounds\Radio\Live\Live From " + sf + ".mp3") Then
                        sFile = "Live\Live From " + sf
                    Else
                        sFile = "On_Air"
                    End If
                End If

            Case 401
                sFile = "Bullpen\Bullpen" + Format(fRand(2))
            Case 402
                sFile = "Pinch_Hitter\PH" + Format(fRand(2))
            Case 403
                sFile = "Pinch_Runner\PR" + Format(fRand(2))
            Case 404
                sFile = "Game_Highlights\Cycle\Cycle" + Format(fRand(5))
            Case 405
                sFile = "Game_Highlights\Perfect_Game\Perfect" + Format(fRand(2))
            Case 406
                sFile = "Game_Highlights\No_Hitter\NoHitter"
                ' GetFile adds a random numbered suffix when matching files exist, for example
                ' "NoHitter2".
                GetFile(sFile)
            Case 407 To 408
                sFile = "Shutout"
                ' Code 407 picks "Shutout" or, when the fielding team's PitcherUp is above 1,
                ' "ShutoutC". It adds "1H", "2H" or "3H" when the batting team has one to three
                ' hits.
                wW = 1 - glGame(glData.RTSGame).Bat
                If glGame(glData.RTSGame).Team(wW).PitcherUp > 1 Then sFile = "ShutoutC"
                If glGA(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).BatStats(0).Hits(0, 0) = 1 Then
                    sFile += "1H"
                ElseIf glGA(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).BatStats(0).Hits(0, 0) = 2 Then
                    sFile += "2H"
                ElseIf glGA(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).BatStats(0).Hits(0, 0) = 3 Then
                    sFile += "3H"
                End If

                sFile = "Game_Highlights\Shutout\" + sFile

            Case 409
                sFile = "Game_Highlights\Complete_Game\Complete_Game1"

            Case 410
                sFile = "EOG\End"

            Case 411
                ' Code 411 is reserved and plays nothing.
                Exit Sub
            Case 412
                sFile = "EOG\Win_EI"
            Case 413
                sFile = "EOG\Win_Close"
                GetFile(sFile)
            Case 414
                sFile = "EOG\Win"
            Case 415
                sFile = "EOG\Win_Easy"
            Case 416
                sFile = "EOG\VisWin"
            Case 417
                sFile = "EOG\HomeWin"

            Case 418
                sFile = "Game_Highlights\No_Hitter\NoHitterDugout"

            Case 419
                sFile = "Game_Highlights\Perfect_Game\PerfectGameDugout"
            Case 500
                If glUserOptions.Radio_AtBat Then
                    ' Builds the situation file from the out count and a three-character flag
                    ' string for first, second and third base. Example: 1 out with runners on
                    ' first and third gives "AB\Bases_1101".
                    sFile = "AB\Bases_" + Format(glGame(glData.RTSGame).Outs)
                    Dim bF As String = "000"
                    If glGame(glData.RTSGame).Bases(1) > 0 Then Mid(bF, 1, 1) = "1"
                    If glGame(glData.RTSGame).Bases(2) > 0 Then Mid(bF, 2, 1) = "1"
                    If glGame(glData.RTSGame).Bases(3) > 0 Then Mid(bF, 3, 1) = "1"
                    sFile = sFile + bF
                End If

            Case 501
                If glUserOptions.Radio_InnStart Then
                    If glGame(glData.RTSGame).Bat = 0 Then
                        sFile = "BOI\Top_" + Format(glGA(glData.RTSGame).inn_2020)
                    Else
                        sFile = "BOI\Bottom_" + Format(glGA(glData.RTSGame).inn_2020)
                    End If
                End If

            Case 502
                If glGame(glData.RTSGame).Bat = 0 Then
                    ' No-hitter inning intros are split by half: "NHT" plus the inning for the top
                    ' and "NHB" for the bottom.
                    sFile = "NHT" + Format(glGA(glData.RTSGame).inn_2020)
                Else
                    sFile = "NHB" + Format(glGA(glData.RTSGame).inn_2020)
                End If
                sFile = "Game_Highlights\No_Hitter\" + sFile

            Case 503

                ' Codes 503 and 504 read the team 1 and team 0 names, trimmed the same way as in
                ' Radio_GameOver.
                sf = Trim(glGame(glData.RTSGame).glTeam(1).Name)
                wW = InStr(glGame(glData.RTSGame).glTeam(1).Name, "(")
                If wW > 0 Then sf = Left(sf, wW - 2)
                sFile = "Team_Names\" + sf

            Case 504

                sf = Trim(glGame(glData.RTSGame).glTeam(0).Name)
                wW = InStr(glGame(glData.RTSGame).glTeam(0).Name, "(")
                If wW > 0 Then sf = Left(sf, wW - 2)
                sFile = "Team_Names\" + sf
            ' These 26-code blocks encode a count as the offset from the block start. Example: 628
            ' gives "EOI\2_Hits".
            Case 600 To 625
                sFile = "EOI\" + Format(sSound - 600) + "_Runs"
            Case 626 To 651
                sFile = "EOI\" + Format(sSound - 626) + "_Hits"
            Case 652 To 677
                sFile = "EOI\" + Format(sSound - 652) + "_Errors"
            Case 680 To 683
                sFile = "EOI\" + Format(sSound - 680) + "_Left On"
            Case 684
                sFile = "and"
            Case 685 To 688
                sFile = "EOI\" + Format(sSound - 685) + "_Left On_NA"
            Case 689
                sFile = "EOI\Nothing"
                GetFile(sFile)
            Case 700
                sFile = "Season_Highlights\HitStreak"
                GetFile(sFile)
            Case 701 To 720
                sFile = "Game_Highlights\Strikeouts\K" + Format(sSound - 700)
            Case 721 To 730
                sFile = "Game_Highlights\Hits\Hits" + Format(sSound - 720)

            Case 731 To 740
                sFile = "Game_Highlights\Errors\Error" + Format(sSound - 730)
                GetFile(sFile)

            Case 741 To 750
                sFile = "Game_Highlights\Homeruns\HR" + Format(sSound - 740)

            Case 761 To 770

                sFile = "Game_Highlights\Walks\" + Format(sSound - 760) + "_Walk"
                GetFile(sFile)


            Case 771
                sFile = "Game_Highlights\TP\TP"

            Case 772 To 780
                sFile = "Game_Highlights\DP\DP" + Format(sSound - 770)
                GetFile(sFile)

            Case 800
                sFile = "Infield\1BIN"
            Case 801
                sFile = "Infield\3BIN"
            Case 802
                sFile = "Infield\ALLIN"
            Case 803
                sFile = "Infield\CornersIN"
            Case 804
                sFile = "Infield\Halfway"
            Case 805
                sFile = "Game_Highlights\TBC\3BH"
            Case 806
                sFile = "Game_Highlights\TBC\3B3"
            Case 807
                sFile = "Game_Highlights\DP\DPUNA"

            Case 811 To 830
                sFile = "Game_Highlights\Generic\Generic" + Format(sSound - 810)

            Case 831 To 840
                ' Season milestone codes scale the offset: strikeouts ×100, hits ×50, RBIs ×25,
                ' home runs ×10, wins ×5, saves ×10. Example: 832 gives "KS200".
                sFile = "Season_Highlights\Strikeouts\KS" + Format((sSound - 830) * 100)
            Case 841 To 850
                sFile = "Season_Highlights\Hits\HS" + Format((sSound - 840) * 50)

            Case 851 To 860
                sFile = "Season_Highlights\RBIs\RBI" + Format((sSound - 850) * 25)
            Case 861 To 870
                sFile = "Season_Highlights\Homeruns\HR" + Format((sSound - 860) * 10)
            Case 871 To 880
                sFile = "Season_Highlights\Wins\W" + Format((sSound - 870) * 5)
            Case 881 To 890
                sFile = "Season_Highlights\Saves\S" + Format((sSound - 880) * 10)

            Case 901 To 920
                sFile = "Game_Highlights\RBIs\RBI" + Format(sSound - 900)

            Case 992

            Case 993
                sFile = "RTS\Back"
                GetFile(sFile)
            Case 994
                sFile = "RTS\Start"
                GetFile(sFile)

            Case 995
                sFile = "RTS\End"
                GetFile(sFile)

            Case 996
                sFile = "RTS\Full"
                GetFile(sFile)

            Case 997
                sFile = "misc\bunt"

            Case 998
                sFile = "misc\HR"

            Case 999
                sFile = "Signoff\Bye"
                GetFile(sFile)

        End Select
        If sFile <> "" Then PlayMP3_Radio(glUserPath + "sounds\radio\" + sFile)

    End Sub

    ''' <summary>
    ''' Plays one clip on the single radio channel, freeing any previous stream first. The stream is
    ''' created with auto-free, so BASS releases it when playback ends. A failed load (handle 0)
    ''' prints the BASS error code and plays nothing.
    ''' </summary>
    Public Sub PlayMP3_Radio(ByVal sFile As String)
        Dim stream As Integer
        If glGame(glData.RTSGame).Auto Then Exit Sub

        If glSound.RadioChannel <> 0 Then
            Bass.BASS_StreamFree(glSound.RadioChannel)
        End If
        stream = Bass.BASS_StreamCreateFile(sFile + ".mp3", 0, 0, BASSFlag.BASS_STREAM_AUTOFREE)
        glSound.RadioChannel = stream
        ' The user volume is applied to each new channel.
        Bass.BASS_ChannelSetAttribute(glSound.RadioChannel, BASSAttribute.BASS_ATTRIB_VOL, glUserOptions.Volume)
        If stream <> 0 Then
            Bass.BASS_ChannelPlay(stream, False)
        Else
            Debug.Print("Error = {0}", Bass.BASS_ErrorGetCode())
            Bass.BASS_StreamFree(stream)
        End If
    End Sub


    ''' <summary>
    ''' Counts the files matching sFile + "*.mp3" with Dir, then appends 1 or a random index from
    ''' fRand(cnt) to sFile in place (ByRef). Example: Win_Close1 to Win_Close3 give cnt = 3 and an
    ''' index from fRand(3). With no match, sFile is left unchanged.
    ''' </summary>
    Public Sub GetFile(ByRef sFile As String)
        Dim cnt As Integer
        Dim sp As String
        Dim ecnt As Integer

        cnt = 0
        sp = Dir(glUserPath + "sounds\radio\" + sFile + "*.mp3")
        If sp <> "" Then
            Do Until sp = ""
                cnt += 1
                sp = Dir()
            Loop

            ecnt = 1
            If cnt > 1 Then ecnt = fRand(cnt)
            sFile += Format(ecnt)
        End If

    End Sub

    ''' <summary>
    ''' Queues a code 805 or 806 clip for the play result and leaves StartRadio to a later call. It
    ''' does nothing when AutoTBC is set.
    ''' </summary>
    Public Sub TBCRadio()

        If glGame(glData.RTSGame).Auto Then Exit Sub

        If glUserOptions.Radio_Highlight = False Then Exit Sub
        If glGame(glData.RTSGame).Input Then Exit Sub
        If glSeasonOptions.AutoTBC Then Exit Sub

        Select Case glGame(glData.RTSGame).ThisPBP.Result
            Case 1, 5, 8
                ' Results 1, 5 and 8 give 805, except result 1 with Column 7, which gives 806.
                ' Result 7 gives 805 only with a runner on second. All other results give 806.
                If glGame(glData.RTSGame).ThisPBP.Column = 7 And glGame(glData.RTSGame).ThisPBP.Result = 1 Then
                    glSound.RadioSequence += "806"
                Else
                    glSound.RadioSequence += "805"
                End If

            Case 7
                If glGame(glData.RTSGame).Bases(2) > 0 Then
                    glSound.RadioSequence += "805"
                Else
                    glSound.RadioSequence += "806"
                End If
            Case Else
                glSound.RadioSequence += "806"
        End Select
    End Sub

    Public Sub Radio_Bunt()

        If glGame(glData.RTSGame).Auto Then Exit Sub

        If glUserOptions.Radio_Highlight = vbChecked Then
            glSound.RadioSequence += Format(997)
            StartRadio()
        End If
    End Sub

    ''' <summary>
    ''' A triple play is queued straight into RadioSequence and started at once, so
    ''' StoreRadio_Highlight's call here plays ahead of the stored highlights.
    ''' </summary>
    Public Sub TPRadio()
        glSound.RadioSequence += "015771"
        StartRadio()
    End Sub
    ''' <summary>
    ''' Reads the fielding team's Infield settings 3 to 6 into a four-character string. All 1s
    ''' queues nothing. All 2s queues all-in (802). Otherwise Infield(3) and Infield(5) at 2 pick
    ''' the corners (803), 1BIN (800) or 3BIN (801) clip. StartRadio runs in every case.
    ''' </summary>
    Public Sub RadioField()

        Dim st As String
        If glGame(glData.RTSGame).Auto Then Exit Sub
        If glUserOptions.Radio_Infield = vbUnchecked Then Exit Sub
        For N = 3 To 6
            st = st + Format(glGame(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).Infield(N))
        Next

        Select Case st
            Case "1111"
            Case "2222"
                glSound.RadioSequence += Format(802)
            Case Else
                If glGame(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).Infield(3) = 2 And glGame(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).Infield(5) = 2 Then
                    glSound.RadioSequence += Format(803)
                ElseIf glGame(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).Infield(3) = 2 Then
                    glSound.RadioSequence += Format(800)
                ElseIf glGame(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).Infield(5) = 2 Then
                    glSound.RadioSequence += Format(801)
                End If
        End Select

        StartRadio()

    End Sub

    ''' <summary>
    ''' Moves the stored highlight codes into the play queue and starts it; an empty store queues
    ''' nothing.
    ''' </summary>
    Public Sub PlayRadio_Highlight()


        If glGame(glData.RTSGame).Auto Then Exit Sub
        If Not glUserOptions.Radio_Highlight Then Exit Sub
        If glGame(glData.RTSGame).Input Then Exit Sub
        If glSound.RadioHighlight <> "" Then
            glSound.RadioSequence += glSound.RadioHighlight
            StartRadio()
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds RadioHighlight from the latest play, checking strikeout, walk, double play, home
    ''' run, hit, streak, RBI, cycle and error milestones in that order, then plays the result. Game
    ''' counts combine with Stat_Tracking or PitchStats fields to detect season milestones.
    ''' </summary>
    Public Sub StoreRadio_Highlight()
        If glGame(glData.RTSGame).Auto Then Exit Sub
        If glUserOptions.Radio_Highlight = vbUnchecked Then Exit Sub
        If glGame(glData.RTSGame).Input Then Exit Sub
        Dim cnt As Integer
        Dim wt As Integer
        Dim kk As Integer
        Dim n As Integer
        glSound.RadioHighlight = ""


        If glGame(glData.RTSGame).ThisPBP.Result = 2 Then
            wt = 1 - glGame(glData.RTSGame).Bat
            kk = glGame(glData.RTSGame).Team(wt).PitcherUp
            cnt = glGA(glData.RTSGame).Team(wt).PitchStats(kk).k(0)
            ' Field 5 plus the game strikeouts is checked for a round hundred. Example: 197 + 3 =
            ' 200 gives 830 + 2 = 832 ("KS200"). More than 9 game strikeouts also adds 810 + cnt,
            ' such as 822. Without a milestone, more than 9 gives 700 + cnt, such as 711 ("K11").
            Select Case glGA(glData.RTSGame).Team(wt).PitchStats(kk)(5) + cnt
                Case 100, 200, 300, 400, 500

                    glSound.RadioHighlight += "010" + Format(830 + Int(glGA(glData.RTSGame).Team(wt).PitchStats(kk)(5) + cnt) / 100)
                    If cnt > 9 Then
                        glSound.RadioHighlight += Format(810 + cnt)
                    End If
                Case Else
                    If cnt > 9 Then
                        glSound.RadioHighlight += "010" + Format(700 + cnt)
                    End If
            End Select

        End If


        ' Results 3 and 13 check the pitcher's walks; 5 to 9 walks map to 765–769, such as
        ' "5_Walk".
        If glGame(glData.RTSGame).ThisPBP.Result = 3 Or glGame(glData.RTSGame).ThisPBP.Result = 13 Then
            wt = 1 - glGame(glData.RTSGame).Bat
            kk = glGame(glData.RTSGame).Team(wt).PitcherUp
            cnt = glGA(glData.RTSGame).Team(wt).PitchStats(kk).BB(0)
            If cnt > 4 And cnt < 10 Then
                glSound.RadioHighlight += Format(760 + cnt)
            End If
        End If

        ' kk starts at 1 for this play and adds each earlier entry by the same batting team with
        ' more than one out. The scan skips the newest entry. Example: one earlier double play
        ' gives kk = 2, which queues 772 (DP2).
        If glGame(glData.RTSGame).ThisPBP.NOOuts = 2 Then
            wt = 1 - glGame(glData.RTSGame).Bat
            kk = 1
            For n = glGA(glData.RTSGame).PBP.Count - 2 To 1 Step -1
                If glGA(glData.RTSGame).PBP(n).BatTeam = glGame(glData.RTSGame).Bat Then
                    If glGA(glData.RTSGame).PBP(n).NOOuts > 1 Then kk += 1
                End If
            Next
            ' When Fielder(2) equals Fielder(1) or is 0, the DPUNA clip (807) is queued for the
            ' first double play too.
            If glGame(glData.RTSGame).ThisPBP.Fielder(2) = glGame(glData.RTSGame).ThisPBP.Fielder(1) Or glGame(glData.RTSGame).ThisPBP.Fielder(2) = 0 Then
                glSound.RadioHighlight += "807"
            Else
                If kk > 1 Then
                    glSound.RadioHighlight += "015" + Format(770 + kk)
                End If
            End If

        End If
        If glGame(glData.RTSGame).ThisPBP.NOOuts = 3 Then
            TPRadio()
        End If

        ' Result 10 checks the batter's home runs. A season total of 20 to 80 in steps of ten
        ' gives 862–868. Without a milestone, two or more in the game gives 740 + cnt, such as 742
        ' ("HR2").
        If glGame(glData.RTSGame).ThisPBP.Result = 10 Then
            cnt = glGA(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).BatStats(fGetBatterPOS()).Hits(4, 0)
            Select Case glGA(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).BatStats(fGetBatterPOS()).Stat_Tracking(3) + cnt
                Case 20, 30, 40, 50, 60, 70, 80

                    glSound.RadioHighlight += "010" + Format(860 + Int(glGA(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).BatStats(fGetBatterPOS()).Stat_Tracking(3) + cnt) / 10)
                    If cnt > 1 Then
                        glSound.RadioHighlight += Format(810 + cnt)
                    End If
                Case Else
                    If cnt > 1 Then
                        glSound.RadioHighlight += "015" + Format(740 + cnt)
                    End If
            End Select
        End If


        ' Results 7 to 9 check hits. A season total of 100, 150, 200 or 250 gives 842–845. Without
        ' a milestone, more than 3 in the game gives 720 + cnt, such as 724.
        If glGame(glData.RTSGame).ThisPBP.Result > 6 And glGame(glData.RTSGame).ThisPBP.Result < 10 Then
            cnt = glGA(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).BatStats(fGetBatterPOS()).Hits(0, 0)
            Select Case glGA(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).BatStats(fGetBatterPOS()).Stat_Tracking(15) + cnt
                Case 100, 150, 200, 250

                    glSound.RadioHighlight += "010" + Format(840 + Int(glGA(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).BatStats(fGetBatterPOS()).Stat_Tracking(15) + cnt) / 50)
                    If cnt > 3 Then
                        glSound.RadioHighlight += Format(810 + cnt)
                    End If
                Case Else
                    If cnt > 3 Then
                        glSound.RadioHighlight += "010" + Format(720 + cnt)
                    End If
            End Select
        End If

        ' On the batter's first hit of the game (results 7 to 10), a streak value above 14 in
        ' glBatStreaksDB queues the hit-streak clip (700).
        If glGame(glData.RTSGame).ThisPBP.Result > 6 And glGame(glData.RTSGame).ThisPBP.Result < 11 Then
            cnt = glGA(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).BatStats(fGetBatterPOS()).Hits(0, 0)
            If cnt = 1 Then
                If glBatStreaksDB(fGetBatterUID()).Data(2) > 14 Then
                    glSound.RadioHighlight += "015" + Format(700)
                End If
            End If
        End If

        If glGame(glData.RTSGame).ThisPBP.RBI > 0 Then
            cnt = glGA(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).BatStats(fGetBatterPOS()).RBI(0)
            ' A season total of 50, 75 or 100 RBIs gives 852–854. Without a milestone, more than 2
            ' in the game gives 900 + cnt.
            Select Case glGA(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).BatStats(fGetBatterPOS()).Stat_Tracking(9) + cnt
                Case 50, 75, 100
                    glSound.RadioHighlight += "010" + Format(850 + Int(glGA(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).BatStats(fGetBatterPOS()).Stat_Tracking(9) + cnt) / 25)
                    If cnt > 2 Then
                        glSound.RadioHighlight += Format(810 + cnt)
                    End If
                Case Else
                    If cnt > 2 Then
                        glSound.RadioHighlight += "010" + Format(900 + cnt)
                    End If
            End Select
        End If

        If glGame(glData.RTSGame).ThisPBP.Cycle Then
            glSound.RadioHighlight += "015" + Format(404)
        End If
        ' An error count above 1 maps to 730 + n, played with a random file variant.
        If glGame(glData.RTSGame).pitch.Radio_Error > 1 Then
            glSound.RadioHighlight += "015" + Format(730 + glGame(glData.RTSGame).pitch.Radio_Error)
        End If


        PlayRadio_Highlight()
    End Sub

    Public Sub Radio_HR()
        If glGame(glData.RTSGame).Auto Then Exit Sub
        If glUserOptions.Radio_Highlight = vbChecked Then
            glSound.RadioSequence += Format(998)
            StartRadio()
        End If
    End Sub
    ''' <summary>
    ''' sWhich 1, 2 or 3 queues the bullpen (401), pinch-hitter (402) or pinch-runner (403) clip.
    ''' </summary>
    Public Sub Radio_Sub(ByVal sWhich As Integer)

        If glGame(glData.RTSGame).Auto Then Exit Sub
        If glUserOptions.Radio_Sub = vbChecked Then
            glSound.RadioSequence += Format(400 + sWhich)
            StartRadio()
        End If
    End Sub

    ''' <summary>
    ''' Clears the queue and announces the return with the home team's name clip (503).
    ''' </summary>
    Public Sub Radio_RTSBack()
        glSound.RadioSequence = ""
        glSound.RadioSequence += Format(993)
        glSound.RadioSequence += Format(503)
        StartRadio()

    End Sub

    Public Sub Radio_RTSTo()

        glSound.RadioSequence = ""
        ' Chooses one of two openings: "Full" then the team name, or "Start", the team name, then
        ' "End".
        If fRand(2) > 1 Then
            glSound.RadioSequence += Format(996)
            glSound.RadioSequence += Format(503)
        Else
            glSound.RadioSequence += Format(994)
            glSound.RadioSequence += Format(503)
            glSound.RadioSequence += Format(995)
        End If
        StartRadio()

    End Sub
End Module
