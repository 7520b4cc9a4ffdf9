' Makes the fielding team's pitching change at the start of an inning. AutoSubPitcherStartV4 first
' tries a closer, then reads the SitDownPitcher and SetupPitcher values left in the game state. It
' lets the loogy check override the choice code b and carries out at most one substitution: b = 1
' asks for a general replacement, a negative b names roster pitcher -b, and 0 goes to
' fGetLoogyIBB. The outgoing pitcher's UIDS is taken first so CheckPitcherBatted can tell
' afterwards whether the replaced pitcher batted in the half-inning just played.
Option Strict Off
Option Explicit On

Module AI_V4_Pitcher_StartInn
    Sub AutoSubPitcherStartV4()

        ' Captured before any substitution; CheckPitcherBatted compares it with whoever is
        ' pitching afterwards.
        Dim OldUID As String = Trim(fGetPitcherUIDS(1 - glGame(glData.RTSGame).Bat))
        Dim b As Integer = 0
        Dim Clo As Boolean
        Dim bHook As Boolean = False

        ' With the pitcher gone a closer is tried first; failing that, b = 1 with bHook set hands
        ' the choice to AISubPitcher_V2_TJ.
        If fPitcherGone(1 - glGame(glData.RTSGame).Bat) = True Then
            'Starting the Inning If you can't find an earlier pitcher then stick with this
            If fBringInCloser(True) = True Then Call CheckPitcherBatted(OldUID, True) : Exit Sub
            b = 1
            glData.AIReason = "No Pitcher In Game"
            bHook = True
        Else
            'TSB
            Dim LimitBFBackup As Integer = 0
            If glSeasonOptions.BF3 <> 0 Then LimitBFBackup = 2

            ' Same floor as SitDownPitcher_V4: with BF3 set, two or fewer batters faced ends the
            ' call with no change. Otherwise only a pitcher with no batters faced and no IP(0) is
            ' kept.
            If glGA(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).PitchStats(glGame(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).PitcherUp).BF(0) <= LimitBFBackup Then
                If glGA(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).PitchStats(glGame(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).PitcherUp).IP(0) = 0 Or LimitBFBackup = 2 Then
                    Exit Sub
                End If
            End If


            '--------------------------------------------------
            'CLOSER if just not listed as part of the process.
            '--------------------------------------------------


            '1. AUTO-CLOSER
            If fIsCloserInGame() = False Then
                If fBoostedPitcher() = False Then
                    'OK Good. We've lined up the closer.
                    If fBringInCloser(True) = True Then Call CheckPitcherBatted(OldUID, True) : Exit Sub
                End If
            End If

            If glGame(glData.RTSGame).SitDownPitcher(1 - glGame(glData.RTSGame).Bat) = True Then
                b = 1
                glData.AIReason = "Previous Pitcher Sat Down"
                ' Under Pitcher_Role 6, a pitcher set to sit who is not Tired is kept (b back to
                ' 0) while the current batter's Bats value equals the pitcher's hand.
                If glGame(glData.RTSGame).glTeam(1 - glGame(glData.RTSGame).Bat).Pitcher_Role = 6 Then

                    'Find Recent Hitter
                    If glGA(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).PitchStats(glGame(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).PitcherUp).Tired = False Then
                        Dim tDumbBat As Integer = glGame(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).Lineup(glGame(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).BatterUp)
                        tDumbBat = glGA(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).BatStats(tDumbBat).id
                        Dim tDumbBathand As Integer = glGame(glData.RTSGame).glTeam(glGame(glData.RTSGame).Bat).BatRoster(tDumbBat).Bats
                        Dim tDumbPithand As Integer = fGetPitcherHand_New(0)
                        If tDumbBathand = tDumbPithand Then
                            b = 0
                        End If
                    End If
                End If
            End If

        End If


        'LOOGY TIME - would result in the sub anyways - so we only use it as justification.
        If glGame(glData.RTSGame).glTeam(1 - glGame(glData.RTSGame).Bat).Pitcher_Role <> 6 Or b = 1 Then
            Dim iLoogy As Integer = AI_Loogy.fLoogyTimeV3(0, False)
            If iLoogy <> 0 Then
                b = iLoogy
                glData.AIReason = "Loogy / Roogy Situation"
            End If
        End If

        ' A lined-up setup man takes priority over b. SetupPitcher is cleared only when
        ' fMakeSub_JT succeeds; otherwise it stays set and no other change is made this call.
        If glGame(glData.RTSGame).SetupPitcher(1 - glGame(glData.RTSGame).Bat) > 0 Then
            'END OF 8TH INNING ONLY WHEN YOU GO TO A SECOND PITCHER.
            If AI_SubPitcher.fMakeSub_JT(glGame(glData.RTSGame).SetupPitcher(1 - glGame(glData.RTSGame).Bat), True) = True Then
                glGame(glData.RTSGame).SetupPitcher(1 - glGame(glData.RTSGame).Bat) = 0
                glData.AIReason = "Change Starter for Setup In 8th"
            End If
        Else
            If b = 0 Then fGetLoogyIBB()
            If b = 1 Then AISubPitcher_V2_TJ(bHook, True)
            If b < 0 Then
                ' A negative b holds the chosen roster index as -b. When the team is profiled, the
                ' log gets the inning, outs, score margin, the non-blank LoogyText entries 0 to
                ' 10, and the selected pitcher with AIReason.
                If fMakeSub_JT(-b, True) = True Then
                    'Are we profiling?
                    Dim pTeam As Integer = 1 - glGame(glData.RTSGame).Bat
                    If glTeamsDB(glGA(glData.RTSGame).Team(pTeam).id).Profile.UseProfile = True Then
                        'Output a bunch of Pitching Profile Data.
                        Dim cout As String
                        cout = glTeamsDB(glGA(glData.RTSGame).Team(pTeam).id).Name & " - " & fGetTH(glGA(glData.RTSGame).inn_2020) & " " & glGame(glData.RTSGame).Outs & " Outs"
                        Dim PDif As Integer = glGA(glData.RTSGame).Team(pTeam).Score - glGA(glData.RTSGame).Team(1 - pTeam).Score
                        Dim LT As Integer = glGA(glData.RTSGame).Team(pTeam).Score - glGA(glData.RTSGame).Team(1 - pTeam).Score
                        Select Case LT
                            Case Is > 0
                                cout = cout & " Leading by " & CStr(PDif)
                            Case 0
                                cout = cout & " Tied"
                            Case Else
                                cout = cout & " Trailing by " & CStr(-PDif)
                        End Select
                        OutputToProfileCheck("====================")
                        OutputToProfileCheck(cout)
                        OutputToProfileCheck("Loogy List")
                        For i As Integer = 0 To 10
                            If LoogyText(i) <> "" Then OutputToProfileCheck(LoogyText(i))
                        Next
                        With glGame(glData.RTSGame).glTeam(1 - glGame(glData.RTSGame).Bat).PitchRoster(0 - b)
                            OutputToProfileCheck("--------------------")
                            cout = "Selected " & Trim(.cName) & " " & Trim(.sName)
                            OutputToProfileCheck(cout)
                            OutputToProfileCheck("Reason=" & glData.AIReason)

                        End With
                    End If

                End If
            End If
        End If
        Call CheckPitcherBatted(OldUID, False)

    End Sub
    ''' <summary>
    ''' Returns the current pitcher's BFBoost only when he is pitcher 1 and not set to sit;
    ''' otherwise False.
    ''' </summary>
    Function fBoostedPitcher() As Boolean

        Dim X As Boolean = False
        Dim iPID As Integer = glGame(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).PitcherUp
        If glGame(glData.RTSGame).SitDownPitcher(1 - glGame(glData.RTSGame).Bat) = False Then
            If iPID = 1 Then
                X = glGA(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).PitchStats(iPID).BFBoost
            End If
        End If

        fBoostedPitcher = X

    End Function
    ''' <summary>
    ''' When the pitcher changed, this walks the play-by-play backwards from Count - 2 down to 1
    ''' over entries where the fielding team batted. It stops at the first entry from the other
    ''' side. If the old pitcher's UIDS shows up as batter, TestOutputPitcherBats logs it along with
    ''' whether that at-bat was a bunt.
    ''' </summary>
    Sub CheckPitcherBatted(ByVal OldUID As String, ByVal bCloser As Boolean)

        Dim NewUID As String = Trim(fGetPitcherUIDS(1 - glGame(glData.RTSGame).Bat))
        Dim PBatted As Boolean = False
        Dim BatBunt As Boolean = False
        'Check Bat for Pitcher
        If NewUID <> OldUID Then
            With glGA(glData.RTSGame)
                For i As Integer = .PBP.Count - 2 To 1 Step -1
                    If .PBP(i).BatTeam = 1 - glGame(glData.RTSGame).Bat Then
                        Dim BID As Integer = glGA(glData.RTSGame).Team(.PBP(i).BatTeam).BatStats(.PBP(i).Batter).id
                        Dim BUID As String = ""
                        ' A BID of 0 leaves BUID empty, so that entry can match only an empty
                        ' OldUID.
                        If BID > 0 Then BUID = Trim(glBattersDB(glGA(glData.RTSGame).Team(.PBP(i).BatTeam).BatRosterID(BID)).UIDS)
                        If BUID = OldUID Then
                            PBatted = True
                            If .PBP(i).Bunt = True Then
                                BatBunt = True
                            End If
                            Exit For
                        End If
                    Else
                        Exit For
                    End If
                Next i
            End With

        End If

        If PBatted = True Then
            Test_Output.TestOutputPitcherBats(bCloser, BatBunt)
        End If
    End Sub

End Module
