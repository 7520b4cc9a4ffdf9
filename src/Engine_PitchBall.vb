' Runs one pitch of a dice-and-card baseball game, with all state held in glGame and glGA for the
' current game glData.RTSGame. Team index Bat is the batting side and 1 - Bat the fielding side.
' PitchBall calls PrePitch to reset per-pitch flags and roll the shared dice, then lets fIBB,
' fBunt and fHR end the pitch before HitAway reads the cards. HitAway uses dice 1 to 3 to look up
' batter and pitcher matrices and sets Result = batter value + pitch value. It then adjusts that
' result and passes control to ColumnResult or PitchControl, and PitchControl either shows a
' pending choice or reroll or finishes the pitch and updates the game.
Imports System.Windows

Module Engine_PitchBall

    ''' <summary>
    ''' Clears per-pitch flags, snapshots the bases and rolls the dice for the coming pitch. It must
    ''' run before any card lookup, because HitAway and the fielder routines read the rerolls and
    ''' flags it sets.
    ''' </summary>
    Public Sub PrePitch()


        SetAnimation()

        TestOutPutAIBunt()

        If glUserOptions.CommercialsStop = True Then CloseCommercial()

        ' Shows the chartbook panel and hides the matchup border on the season window for the
        ' pitch.
        glSeasonW.sv_Chartbook.Visibility = Windows.Visibility.Visible 'Unhide Chartbook
        glSeasonW.bdr_matchup.Visibility = Windows.Visibility.Collapsed
        ' Saves r(0) from the fielding team's current pitcher's stats before the pitch resolves,
        ' so the value can be compared after the play.
        glGame(glData.RTSGame).pitch.PrevER = glGA(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).PitchStats(glGame(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).PitcherUp).r(0)
        glGame(glData.RTSGame).AdvancedE = False
        glGame(glData.RTSGame).Advanced = False
        glGame(glData.RTSGame).GSet = False
        glGame(glData.RTSGame).DiceCount = 0

        ' The output call runs only when the current pitcher is marked Tired and TempB is still
        ' False.
        If glGA(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).PitchStats(glGame(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).PitcherUp).Tired = True Then
            If glGA(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).PitchStats(glGame(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).PitcherUp).TempB = False Then
                TestOutputPitchingOnB1()
            End If
        End If

        glGame(glData.RTSGame).AdvancedE = False
        ' ReDim without Preserve discards the previous OutAss contents and leaves a fresh array
        ' with indices 0 to 9.
        ReDim glData.OutAss(9)

        'If auto roll, or if I am the batting player, roll the dice
        If AmIBattingTeam() Or glInternet.Connected = False Then
            ' Builds FielderDieS from 16 calls to fRand(6), one Format result per roll; if each
            ' roll is a single digit, rolls of 3, 1 and 6 would start the string with "316". These
            ' rolls happen only in this branch, so when online and fielding they are left as they
            ' were.
            glGame(glData.RTSGame).FielderDieS = ""
            For r2 = 1 To 16
                Dim T4 As Integer = fRand(6)
                glGame(glData.RTSGame).FielderDieS &= Format(T4)
            Next r2

            ' The fielder reroll values are drawn here once per pitch and only read later, so
            ' GetCol4Fielder and GetBat25 see the same number for the whole pitch.
            glGame(glData.RTSGame).Dice.RerollFielder36 = fRand(36)
            glGame(glData.RTSGame).Dice.RerollFielder361 = fRand(36)
            glGame(glData.RTSGame).Dice.RerollFielder6 = fRand(6)

            glGame(glData.RTSGame).Dice.Col25155 = fRand(6)
        End If

        'IF Playing online AND I am batting, send results out
        If glInternet.Connected = True And AmIBattingTeam() = True Then
            SendStartOfPitch()
        End If

        'Get LeadRunner
        glGame(glData.RTSGame).pitch.LeadRunner = fGetLeadRunner()

        'No IBB
        glGame(glData.RTSGame).pitch.HoldBase = False

        ' Slot 0 holds the lineup entry of the batter now up and slots 1 to 3 hold the base
        ' occupants, giving a before-the-pitch picture of batter and runners.
        glGame(glData.RTSGame).OldBases(0) = glGame(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).Lineup(glGame(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).BatterUp)
        glGame(glData.RTSGame).OldBases(1) = glGame(glData.RTSGame).Bases(1)
        glGame(glData.RTSGame).OldBases(2) = glGame(glData.RTSGame).Bases(2)
        glGame(glData.RTSGame).OldBases(3) = glGame(glData.RTSGame).Bases(3)

        ' An intentional walk cancels any bunt or home-run declaration carried in the current play
        ' record.
        If glGame(glData.RTSGame).ThisPBP.IBB = True Then
            glGame(glData.RTSGame).ThisPBP.Bunt = False
            glGame(glData.RTSGame).ThisPBP.HR = False
        End If
        glGame(glData.RTSGame).AIPitch = False
        glGame(glData.RTSGame).AIBat = False
    End Sub

    ''' <summary>
    ''' The order of the steps matters: PrePitch comes first, auto pitching takes over entirely, and
    ''' each of fIBB, fBunt and fHR stops the pitch by returning True. HitAway runs only when none
    ''' of them did.
    ''' </summary>
    Public Sub PitchBall()

        PrePitch()

        ' Needed goes back to 0 here; NoActionPitch sets it to 9, and PitchControl treats 41 as a
        ' continuation.
        glGame(glData.RTSGame).Needed = 0
        glGame(glData.RTSGame).SillySecond = False

        'Auto Pitch
        If glGame(glData.RTSGame).AutoPitch > 0 Then
            Auto_Pitch()
            Exit Sub
        End If

        If fIBB() = True Then Exit Sub

        'Wild Pitch Front - added i.e wild pitch before bunt is declared
        If fBunt() = True Then Exit Sub

        'Wild Pitch Front - added i.e wild pitch before HR is declared
        If fHR() = True Then Exit Sub

        HitAway()

    End Sub
    ''' <summary>
    ''' Refreshes the scoreboard and last play. On game over it stops after the game-over calls, so
    ''' the end-of-inning branch is skipped for that pitch.
    ''' </summary>
    Public Sub DisplayAfterPitch()

        DisplayScoreboard()

        ShowLastPlay()

        If glGA(glData.RTSGame).Over = True Then
            SetGameOver()
            Radio_GameOver()

            Exit Sub
        End If


        If glGame(glData.RTSGame).InnOver = True Then
            Radio_EndOfInnings()

            ' Radio_Stats slots 1 to 3 restart at zero for the next inning, and clearing InnOver
            ' keeps this block from running again until another inning ends.
            glGame(glData.RTSGame).Radio_Stats(1) = 0
            glGame(glData.RTSGame).Radio_Stats(2) = 0
            glGame(glData.RTSGame).Radio_Stats(3) = 0

            glGame(glData.RTSGame).InnOver = False
        End If


    End Sub

    ''' <summary>
    ''' Row starts as die 3, or 4 when the season Pitcher option is 1. For a pitcher with RRLL &gt;
    ''' 0 and a column die other than 4, die 3 pairs map to rows 1 to 3 when the batter's hand
    ''' equals RRLL and to rows 4 to 6 otherwise. Example: die 3 = 5 gives row 3 if matched and row
    ''' 6 if not. Unlike GetPitchCode, this split can replace the option-1 row of 4.
    ''' </summary>
    Public Function GetPitcherRow() As Integer

        Dim Batter As c_BattersG = fGetBatter(glGame(glData.RTSGame).Bat)
        Dim Pitcher As c_PitchersG = fGetPitcher(1 - glGame(glData.RTSGame).Bat, -1)
        Const NotRaised As Integer = 0

        Dim PitcherRow = glGame(glData.RTSGame).Dice.Dice(3)
        If glSeasonOptions.Pitcher = 1 Then PitcherRow = 4
        If Pitcher.RRLL > 0 Then
            If glGame(glData.RTSGame).Dice.Dice(1) <> 4 Then
                If fGetBatterHand() = Pitcher.RRLL Then
                    Select Case glGame(glData.RTSGame).Dice.Dice(3)
                        Case 1, 2 : PitcherRow = 1
                        Case 3, 4 : PitcherRow = 2
                        Case 5, 6 : PitcherRow = 3
                    End Select
                Else
                    Select Case glGame(glData.RTSGame).Dice.Dice(3)
                        Case 1, 2 : PitcherRow = 4
                        Case 3, 4 : PitcherRow = 5
                        Case 5, 6 : PitcherRow = 6
                    End Select
                End If

            End If
        End If

        ' Debug.Assert only fires in debug builds; release builds return the row unchanged.
        Debug.Assert(PitcherRow <> 0)

        If PitcherRow = 0 Then PitcherRow = NotRaised

        Return PitcherRow

    End Function

    ''' <summary>
    ''' Applies only when the Pitcher option is not 1 and the pitcher is not tired. On column die 6,
    ''' a pitcher cell naming an infield position sets the fielder (1b=3, 2b=4, 3b=5, ss=6) and
    ''' rewrites the column die to 4. On column die 4, a "c6" cell rewrites it to 6. Later steps
    ''' such as GetPitchCode and the HitAway column-4 branch read the rewritten die.
    ''' </summary>
    Public Sub GetBatterCol(Row As Integer)

        Dim Pitcher As c_PitchersG = fGetPitcher(1 - glGame(glData.RTSGame).Bat, -1)

        'Check for GB or FB - One Die pitching
        If glSeasonOptions.Pitcher <> 1 And fGetTired() = False Then
            Select Case glGame(glData.RTSGame).Dice.Dice(1)
                Case 6
                    ' Trim and LCase make the match ignore case and surrounding spaces, so " 1B"
                    ' also selects fielder 3.
                    Select Case Trim(LCase(Pitcher.Matrix(Row, 6)))
                        Case "1b"
                            ShowChartBook("Column6", "GB", False, False)
                            glGame(glData.RTSGame).ThisPBP.Fielder(1) = 3
                            glGame(glData.RTSGame).Dice.Dice(1) = 4
                        Case "2b"
                            ShowChartBook("Column6", "GB", False, False)
                            glGame(glData.RTSGame).ThisPBP.Fielder(1) = 4
                            glGame(glData.RTSGame).Dice.Dice(1) = 4
                        Case "3b"
                            ShowChartBook("Column6", "GB", False, False)
                            glGame(glData.RTSGame).ThisPBP.Fielder(1) = 5
                            glGame(glData.RTSGame).Dice.Dice(1) = 4
                        Case "ss"
                            ShowChartBook("Column6", "GB", False, False)
                            glGame(glData.RTSGame).ThisPBP.Fielder(1) = 6
                            glGame(glData.RTSGame).Dice.Dice(1) = 4
                    End Select
                Case 4
                    Select Case Trim(LCase(Pitcher.Matrix(Row, 4)))
                        Case "c6"
                            ShowChartBook("Column4", "FB", False, False)
                            glGame(glData.RTSGame).Dice.Dice(1) = 6
                            ' ReliefPitcherOption 6 also forces die 3 to 1 for the redirected
                            ' column-6 result.
                            If glGame(glData.RTSGame).ReliefPitcherOption = 6 Then
                                glGame(glData.RTSGame).Dice.Dice(3) = 1
                            End If
                    End Select
            End Select
        End If

        ' ReliefPitcherOption is cleared on every call, whether or not a redirect happened, so it
        ' affects only one pitch.
        glGame(glData.RTSGame).ReliefPitcherOption = 0

    End Sub

    ''' <summary>
    ''' A fielder already chosen by GetBatterCol is kept; otherwise die 3 picks a digit from
    ''' "345664", so 1 gives 3, 2 gives 4, 3 gives 5, 4 and 5 give 6, and 6 gives 4. With the reroll
    ''' option on, the fielder is replaced using the per-pitch RerollFielder36 value and the
    ''' batter's hand.
    ''' </summary>
    Public Sub GetCol4Fielder()

        If glGame(glData.RTSGame).ThisPBP.Fielder(1) = 0 Then
            glGame(glData.RTSGame).ThisPBP.Fielder(1) = Val(Mid("345664", glGame(glData.RTSGame).Dice.Dice(3), 1))
        End If

        'Reroll Fielder
        If glSeasonOptions.RerollFielders = True Then
            glGame(glData.RTSGame).pitch.ReRollFielder = glGame(glData.RTSGame).Dice.RerollFielder36
            ' For hand 1, values 1-5 give 3, 6-15 give 4, 16-22 give 5 and the rest give 6. For
            ' hand 2 the bands are 1-8, 9-23, 24-27 and the rest. Any other hand value leaves the
            ' fielder unchanged.
            Select Case fGetBatterHand()
                Case 1
                    Select Case glGame(glData.RTSGame).pitch.ReRollFielder
                        Case 1 To 5
                            glGame(glData.RTSGame).ThisPBP.Fielder(1) = 3
                        Case 6 To 15
                            glGame(glData.RTSGame).ThisPBP.Fielder(1) = 4
                        Case 16 To 22
                            glGame(glData.RTSGame).ThisPBP.Fielder(1) = 5
                        Case Else
                            glGame(glData.RTSGame).ThisPBP.Fielder(1) = 6
                    End Select
                Case 2
                    Select Case glGame(glData.RTSGame).pitch.ReRollFielder
                        Case 1 To 8
                            glGame(glData.RTSGame).ThisPBP.Fielder(1) = 3
                        Case 9 To 23
                            glGame(glData.RTSGame).ThisPBP.Fielder(1) = 4
                        Case 24 To 27
                            glGame(glData.RTSGame).ThisPBP.Fielder(1) = 5
                        Case Else
                            glGame(glData.RTSGame).ThisPBP.Fielder(1) = 6
                    End Select
            End Select
        End If

    End Sub

    ''' <summary>
    ''' Does anything only when the batter value is 25. Die 2 = 1 picks fielder 3 and any other
    ''' value picks 5. HitAway calls this after GetCol4Fielder, so it overrides that choice.
    ''' </summary>
    Public Sub GetBat25()

        If glGame(glData.RTSGame).pitch.Bat = 25 Then
            If glGame(glData.RTSGame).Dice.Dice(2) = 1 Then
                glGame(glData.RTSGame).ThisPBP.Fielder(1) = 3
            Else
                glGame(glData.RTSGame).ThisPBP.Fielder(1) = 5
            End If

            'Reroll Fielder
            If glSeasonOptions.RerollFielders = True Then
                glGame(glData.RTSGame).pitch.ReRollFielder = glGame(glData.RTSGame).Dice.RerollFielder36

                ' Reroll bands: hand 1 gives fielder 3 for 1-12, hand 2 for 1-18, and fielder 5
                ' otherwise; e.g. a reroll of 15 gives 5 for hand 1 but 3 for hand 2.
                Select Case fGetBatterHand()
                    Case 1
                        Select Case glGame(glData.RTSGame).pitch.ReRollFielder
                            Case 1 To 12
                                glGame(glData.RTSGame).ThisPBP.Fielder(1) = 3
                            Case Else
                                glGame(glData.RTSGame).ThisPBP.Fielder(1) = 5
                        End Select
                    Case 2
                        Select Case glGame(glData.RTSGame).pitch.ReRollFielder
                            Case 1 To 18
                                glGame(glData.RTSGame).ThisPBP.Fielder(1) = 3
                            Case Else
                                glGame(glData.RTSGame).ThisPBP.Fielder(1) = 5
                        End Select
                End Select

            End If

            ' Die 3 is overwritten with die 2 so that later reads of die 3 follow the same value
            ' that picked the fielder.
            glGame(glData.RTSGame).Dice.Dice(3) = glGame(glData.RTSGame).Dice.Dice(2)
        End If

    End Sub

    ''' <summary>
    ''' Works out the pitcher row like GetPitcherRow, except that option 1 fixes it at 4 with no
    ''' split. A tired pitcher, or a column die whose digit appears in MoundTroubleString, drops to
    ''' row 0. The cell at (row, column die) gives the pitch value from its first character and code
    ''' flags from its last character, plus Matrix1 extras.
    ''' </summary>
    Public Sub GetPitchCode()

        Dim Pitchrow As Integer = glGame(glData.RTSGame).Dice.Dice(3)
        Dim Pitcher As c_PitchersG = fGetPitcher(1 - glGame(glData.RTSGame).Bat, -1)
        Dim Team As Integer = 1 - glGame(glData.RTSGame).Bat
        Dim Pteam As Integer = glGame(glData.RTSGame).Team(Team).PitcherUp
        Dim MoundTrouble$ = glGA(glData.RTSGame).Team(Team).PitchStats(Pteam).MoundTroubleString

        'If Pitch Power, then Dice = CC
        If glSeasonOptions.Pitcher = 1 Then
            Pitchrow = 4
        Else

            If Pitcher.RRLL > 0 Then
                If glGame(glData.RTSGame).Dice.Dice(1) <> 4 Then
                    If fGetBatterHand() = Pitcher.RRLL Then
                        Select Case glGame(glData.RTSGame).Dice.Dice(3)
                            Case 1, 2 : Pitchrow = 1
                            Case 3, 4 : Pitchrow = 2
                            Case 5, 6 : Pitchrow = 3
                        End Select
                    Else
                        Select Case glGame(glData.RTSGame).Dice.Dice(3)
                            Case 1, 2 : Pitchrow = 4
                            Case 3, 4 : Pitchrow = 5
                            Case 5, 6 : Pitchrow = 6
                        End Select
                    End If

                End If
            End If
        End If

        If fGetTired() = True Then Pitchrow = 0

        'If unknown reliever is used and not available then don't use
        Dim RR = glGame(glData.RTSGame).Dice.Dice(1)
        ' InStr searches for the column die's digit, so a trouble string containing "5" sends any
        ' column-5 pitch to row 0.
        If InStr(MoundTrouble$, CStr(RR)) > 0 Then
            Pitchrow = 0
        End If
        ' Under option 1, a pitcher with RRLL or GBFB flips the lookup: the column die becomes the
        ' row and column 0 is read.
        If glSeasonOptions.Pitcher = 1 And Pitchrow > 0 Then
            If Pitcher.RRLL > 0 Or Pitcher.GBFB > 0 Then
                Pitchrow = RR
                RR = 0
            End If
        End If

        glGame(glData.RTSGame).pitch.PitcherRow = Pitchrow
        ' Val of the first character gives the pitch value; a cell "3k" yields 3, and a non-digit
        ' first character yields 0.
        glGame(glData.RTSGame).pitch.pitch = Val(Left(Pitcher.Matrix(Pitchrow, RR), 1))

        ' Column 3, row 6 skips all flag parsing. Its value comes from the last character only
        ' when fGetTired is True and the option is not 1.
        If RR = 3 And Pitchrow = 6 Then
            If fGetTired() = True And glSeasonOptions.Pitcher <> 1 Then
                glGame(glData.RTSGame).pitch.pitch = Val(Right(Pitcher.Matrix(Pitchrow, RR), 1))
            End If
        Else
            ' These comparisons are case-sensitive, so a trailing "w" sets SmallW and "W" sets
            ' LargeW. HitAway clears all these flags before the call, so a flag set here never
            ' carries over to the next pitch.
            If Right(Pitcher.Matrix(Pitchrow, RR), 1) = "k" Then glGame(glData.RTSGame).pitch.PitchCode.SmallK = True
            If Left(Pitcher.Matrix1(Pitchrow, RR), 1) = "k" Then glGame(glData.RTSGame).pitch.PitchCode.SmallK = True 'from k/8 or k2/w
            If Right(Pitcher.Matrix(Pitchrow, RR), 1) = "w" Then glGame(glData.RTSGame).pitch.PitchCode.SmallW = True
            If Right(Pitcher.Matrix(Pitchrow, RR), 1) = "W" Then glGame(glData.RTSGame).pitch.PitchCode.LargeW = True
            If Right(Pitcher.Matrix(Pitchrow, RR), 1) = "*" Then glGame(glData.RTSGame).pitch.PitchCode.Star = True
            If Right(Pitcher.Matrix1(Pitchrow, RR), 1) = "*" Then glGame(glData.RTSGame).pitch.PitchCode.Star = True
            ' A numeric Matrix1 such as "2" sets Raised to 2, while a non-numeric one leaves
            ' Raised at whatever it was.
            If Val(Pitcher.Matrix1(Pitchrow, RR)) > 0 Then glGame(glData.RTSGame).pitch.PitchCode.Raised = Val(Pitcher.Matrix1(Pitchrow, RR))
        End If

        glGame(glData.RTSGame).pitch.Matrix = Pitcher.Matrix(Pitchrow, RR)
        glGame(glData.RTSGame).pitch.Matrix1 = Pitcher.Matrix1(Pitchrow, RR)

    End Sub

    ''' <summary>
    ''' Changes only column-6 results whose batter value is 7 to 11, and must run after Result is
    ''' computed because it moves pitch and Result together. Wind 1 raises a pitch below 5 by one
    ''' and clears Raised; e.g. batter 9 with pitch 3 goes from 12 to 13.
    ''' </summary>
    Public Sub AdjustForWind()

        If glGame(glData.RTSGame).Wind = 1 Then
            If glGame(glData.RTSGame).Dice.Dice(1) = 6 Then
                If glGame(glData.RTSGame).pitch.Bat > 6 And glGame(glData.RTSGame).pitch.Bat < 12 Then ' Batter must be between pitcher/SS
                    If glGame(glData.RTSGame).pitch.pitch < 5 Then
                        glGame(glData.RTSGame).pitch.WindEffect = 1
                        glGame(glData.RTSGame).pitch.PitchCode.Raised = 0

                        glGame(glData.RTSGame).pitch.pitch += 1
                        glGame(glData.RTSGame).pitch.Result += 1
                    End If
                End If
            End If
        End If

        If glGame(glData.RTSGame).Wind = -1 Then
            If glGame(glData.RTSGame).Dice.Dice(1) = 6 Then
                If glGame(glData.RTSGame).pitch.Bat > 6 And glGame(glData.RTSGame).pitch.Bat < 12 Then ' Batter must be between pitcher/SS
                    ' Against the wind, a pitch of 1 keeps its value; only a Raised code is forced
                    ' to 5. Any other pitch value drops by one along with Result.
                    If glGame(glData.RTSGame).pitch.pitch = 1 Then
                        If glGame(glData.RTSGame).pitch.PitchCode.Raised > 0 Then
                            glGame(glData.RTSGame).pitch.PitchCode.Raised = 5
                            glGame(glData.RTSGame).pitch.WindEffect = -1
                        End If
                    Else
                        glGame(glData.RTSGame).pitch.pitch -= 1
                        glGame(glData.RTSGame).pitch.Result -= 1
                        glGame(glData.RTSGame).pitch.WindEffect = -1
                    End If
                End If
            End If
        End If

    End Sub


    ''' <summary>
    ''' When a column reroll is pending, no cards are read; the call goes straight to the dispatch
    ''' below with ReliefPitcherOption cleared. Otherwise the order is fixed: row, possible column
    ''' rewrite, batter cell, flag reset, pitch code, column-4 fielder and then the sum.
    ''' </summary>
    Public Sub HitAway()

        Dim NoReRoll As Boolean = False
        If glGame(glData.RTSGame).ReRoll_Col3 = True Or glGame(glData.RTSGame).ReRoll_Col4 = True _
                                                     Or glGame(glData.RTSGame).ReRoll_Col5 = True Then
            NoReRoll = True
            TestFreeze("Col Reroll ColReRoll=true")
        End If

        ' ReplayDice runs on both paths, before any die is read.
        ReplayDice()

        If NoReRoll = False Then
            Dim Batter As c_BattersG = fGetBatter(glGame(glData.RTSGame).Bat)
            Dim Pitcher As c_PitchersG = fGetPitcher(1 - glGame(glData.RTSGame).Bat, -1)
            Dim Pitchrow As Integer = GetPitcherRow()

            GetBatterCol(Pitchrow)

            If glGame(glData.RTSGame).Auto = False Then
                If glSeasonOptions.Pitcher > 0 Then
                    ' The card is moved down 18.5/23 of its height; a height of 230 gives a top
                    ' margin of 185.
                    glSeasonW.bdr_PitchCard.Margin = New Thickness(0, glSeasonW.bdr_PitchCard.Height / 23 * 18.5, 0, 0)
                End If
            End If

            ' The batter matrix is indexed by (die 2, die 1), i.e. row by die 2 and column by the
            ' possibly rewritten column die.
            glGame(glData.RTSGame).pitch.Bat = Batter.Matrix(glGame(glData.RTSGame).Dice.Dice(2), glGame(glData.RTSGame).Dice.Dice(1))

            ' A "**" code is stored as "$"; other codes are trimmed and lowercased, and "0" is
            ' cleared to empty.
            If Batter.Matrix1(glGame(glData.RTSGame).Dice.Dice(2), glGame(glData.RTSGame).Dice.Dice(1)) = "**" Then
                glGame(glData.RTSGame).pitch.BatCode = "$"
            Else
                glGame(glData.RTSGame).pitch.BatCode = Trim(LCase(Batter.Matrix1(glGame(glData.RTSGame).Dice.Dice(2), glGame(glData.RTSGame).Dice.Dice(1))))
            End If

            ' A positive MatrixRL entry replaces the batter value only when fGetPitcherHand_New(0)
            ' returns 1.
            If Batter.MatrixRL(glGame(glData.RTSGame).Dice.Dice(2), glGame(glData.RTSGame).Dice.Dice(1)) > 0 Then
                If fGetPitcherHand_New(0) = 1 Then
                    glGame(glData.RTSGame).pitch.Bat = Batter.MatrixRL(glGame(glData.RTSGame).Dice.Dice(2), glGame(glData.RTSGame).Dice.Dice(1))
                End If
            End If

            If glGame(glData.RTSGame).pitch.BatCode = "0" Then glGame(glData.RTSGame).pitch.BatCode = ""

            glGame(glData.RTSGame).pitch.PitchCode.LargeW = False
            glGame(glData.RTSGame).pitch.PitchCode.SmallW = False
            glGame(glData.RTSGame).pitch.PitchCode.SmallK = False
            glGame(glData.RTSGame).pitch.PitchCode.Star = False
            glGame(glData.RTSGame).pitch.PitchCode.Raised = 0


            'Get Pitch Code
            GetPitchCode()

            ' On column 4 the pitch value from GetPitchCode is replaced by the chosen fielder's
            ' defense rating.
            If glGame(glData.RTSGame).Dice.Dice(1) = 4 Then
                GetCol4Fielder()
                GetBat25()
                glGame(glData.RTSGame).pitch.pitch = fGetFielderDef(glGame(glData.RTSGame).ThisPBP.Fielder(1))
            End If
            ' Result is the plain sum before wind; e.g. batter 9 plus pitch 4 gives 13, which is
            ' also stored in the play record.
            glGame(glData.RTSGame).pitch.Result = glGame(glData.RTSGame).pitch.Bat + glGame(glData.RTSGame).pitch.pitch
            glGame(glData.RTSGame).ThisPBP.PitchResult = glGame(glData.RTSGame).pitch.Result
            glGame(glData.RTSGame).ThisPBP.Column = glGame(glData.RTSGame).Dice.Dice(1)
            glGame(glData.RTSGame).NoCol2Display = False

            'Bunt - BPE - adjust for defense
            Dim BPEDone As Boolean = False
            ' Defensive bunt adjustment is checked only on columns 2, 3 and 6.
            Select Case glGame(glData.RTSGame).Dice.Dice(1)
                Case 2, 3, 6
                    If fGetBPE(glGame(glData.RTSGame).Dice.Dice(1)) = True Then
                        BPE()
                        BPEDone = True
                    End If
                Case Else
            End Select

            'For pitch Power, 1 die, show the pitcher that was just pitched - as the actual result if always column 4 for fielder
            If glGame(glData.RTSGame).Dice.Dice(1) = 4 Or glSeasonOptions.Pitcher = 2 Then
                Dim Message = 1

                Dim PitcherID = fGetPitcher(1 - glGame(glData.RTSGame).Bat, -1).id
                Dim PitcherF = fGetTiredNote() & "F"

                ShowPitchCard(Message, PitcherID, PitcherF, Nothing, Nothing, Nothing, glGame(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).PitcherUp)

                If glGame(glData.RTSGame).Dice.Dice(1) = 4 Then ShowCol4Fielder(False, False, False)
            End If

            If glGame(glData.RTSGame).Auto = False Then HighLightCards()

            ' Wind and rare-play checks are skipped while a reroll is pending. On column 3, a
            ' result from 58 to 62 after wind triggers RarePlay.
            If glGame(glData.RTSGame).pitch.NeedReRoll = 0 Then
                AdjustForWind()
                If glGame(glData.RTSGame).ThisPBP.Column = 3 And (glGame(glData.RTSGame).pitch.Result > 57 And glGame(glData.RTSGame).pitch.Result < 63) Then
                    RarePlay()
                End If
            End If
            ' DR holds the result as text after any wind change.
            glComm.DR = Format(glGame(glData.RTSGame).pitch.Result)

            If glGame(glData.RTSGame).NoCol2Display = True And glGame(glData.RTSGame).ThisPBP.Fielder(1) = 0 Then glGame(glData.RTSGame).NoCol2Display = False
        Else
            glGame(glData.RTSGame).ReliefPitcherOption = 0
        End If

        ' A pitch already flagged Over gets neither column processing nor PitchControl here.
        If glGame(glData.RTSGame).pitch.Over = False Then
            If glGame(glData.RTSGame).pitch.NeedReRoll = 0 Then
                ColumnResult()
            Else
                PitchControl(False)
            End If
        End If

        ' Online, a pending option request of 1 moves to 2, or straight to 0 if the option has
        ' already arrived.
        If glInternet.Connected = True And glGame(glData.RTSGame).Internet.OptionNeeded = 1 Then
            glGame(glData.RTSGame).Internet.OptionNeeded = 2
            If glGame(glData.RTSGame).Internet.OptionArrived > 0 Then glGame(glData.RTSGame).Internet.OptionNeeded = 0
        End If

    End Sub

    ''' <summary>
    ''' Pending rerolls take priority in the order column 5, 4 and then 3. Otherwise the play
    ''' record's column selects the handler, with -2 and -1 as the special cases. An unlisted column
    ''' runs no handler, but PitchControl still follows for every path except auto pitch.
    ''' </summary>
    Public Sub ColumnResult()

        'If Computer is doing the pitching and the batting - roll the dice and send to internet
        If glGame(glData.RTSGame).AutoPitch > 0 Then
            Auto_Pitch()
            Exit Sub
        End If

        If glGame(glData.RTSGame).ReRoll_Col5 = True Then
            If iSNotColReroll() = False Then TestNewFreeze(33, -99)
            ReRoll_Col5()
        ElseIf glGame(glData.RTSGame).ReRoll_Col4 = True Then
            ReRoll_Col4()
        ElseIf glGame(glData.RTSGame).ReRoll_Col3 = True Then
            ReRoll_Col3()
        Else
            Select Case glGame(glData.RTSGame).ThisPBP.Column
                Case -2 : HitandRun()
                Case -1 : BuntIt()
                Case 1 : Column1()
                Case 2 : Column2()
                Case 3 : Column3()
                Case 4 : Column4()
                Case 5 : Column5()
                Case 6 : Column6()
                Case 7
                    glData.RarePlay = True
                    Column7()
            End Select
        End If

        PitchControl(False)
    End Sub

    ''' <summary>
    ''' Marks the pitch as producing no play: Needed 9, NoAction set, HoldBase set and the home and
    ''' visitor flags cleared, so PitchControl takes its no-action branch.
    ''' </summary>
    Public Sub NoActionPitch()

        glGame(glData.RTSGame).Needed = 9
        glGame(glData.RTSGame).pitch.NoAction = True
        glGame(glData.RTSGame).pitch.HoldBase = True
        glGame(glData.RTSGame).pitch.Home = False
        glGame(glData.RTSGame).pitch.Visitor = False
        glGame(glData.RTSGame).pitch.HomePlus = False
        glGame(glData.RTSGame).pitch.VisitorPlus = False

    End Sub

    ''' <summary>
    ''' With NoAction set, it animates, checks stealing and clears the rerolls, fielder and Over,
    ''' finishing the game if it is over and its schedule entry is not archived. Otherwise Needed
    ''' 41, a chart option or a pending reroll sets RePitch, which keeps GameControl from running.
    ''' FinishPitch runs only when none of these is pending and the pitch is not Over.
    ''' </summary>
    Public Sub PitchControl(Optional Col5 As Boolean = False)

        Dim RePitch As Boolean = False

        If iSNotColReroll() = False Then TestNewFreeze(36, -99)

        If glGame(glData.RTSGame).pitch.NoAction = True Then
            If Col5 = True Then TestFreeze("Col5 No Action")

            FireAnimation()

            ISStealing()
            glGame(glData.RTSGame).ReRoll_Col3 = False
            glGame(glData.RTSGame).ReRoll_Col4 = False
            glGame(glData.RTSGame).ReRoll_Col5 = False
            glGame(glData.RTSGame).ThisPBP.Fielder(1) = 0
            glGame(glData.RTSGame).pitch.Over = False

            If glGA(glData.RTSGame).Over = True Then
                If glScheduleDB(glGA(glData.RTSGame).id).Archived = False Then FinishGame()
            End If

        Else

            'Fire Animation
            Dim HoldBase As Boolean = glGame(glData.RTSGame).pitch.HoldBase 'Used for Auto - this way there is no animation

            Dim DontDoTest As Boolean = False
            If glGame(glData.RTSGame).Needed = 41 Then
                If Col5 = True Then TestFreeze("Col5 DR_Continue")
                DontDoTest = True
                RePitch = True
            End If

            If glGame(glData.RTSGame).pitch.Over = False Then
                If Col5 = True Then TestFreeze("Col5 Pitch Not Over")

                ' The animation fires early only for a pending option, reroll or continuation; a
                ' normal pitch is animated elsewhere.
                If glGame(glData.RTSGame).pitch.CBOption > 0 Or glGame(glData.RTSGame).pitch.NeedReRoll > 0 Or DontDoTest = True Then FireAnimation()

                'TBC and ReRolls display pitchcontrol
                If glGame(glData.RTSGame).pitch.CBOption > 0 Then
                    ShowChart()
                    DisplayOption()
                    RePitch = True
                End If
                If glGame(glData.RTSGame).pitch.NeedReRoll > 0 Then
                    If Col5 = True Then TestFreeze("Col5 Displaying Reroll")

                    DisplayReRoll(Col5)
                    RePitch = True
                End If
            End If

            If iSNotColReroll() = False Then TestNewFreeze(37, -99)
            If glGame(glData.RTSGame).pitch.CBOption = 0 And glGame(glData.RTSGame).pitch.NeedReRoll = 0 And glGame(glData.RTSGame).pitch.Over = False And DontDoTest = False Then
                FinishPitch(False, False)
                RePitch = False
            End If

            ' GameControl also runs when the pitch was already Over, since RePitch then stays
            ' False even though FinishPitch was skipped.
            If RePitch = False Then
                GameControl(False, False, False, False, False)

                If glGame(glData.RTSGame).Auto = False And HoldBase = False Then DisplayAfterPitch()
            End If

            ' Action_Baseball runs for a continuation, or in auto mode while a reroll is pending,
            ' so the next step proceeds without user input.
            If DontDoTest = True Or (glGame(glData.RTSGame).Auto = True And glGame(glData.RTSGame).pitch.NeedReRoll > 0) Then
                Action_Baseball()
            End If

        End If

    End Sub

    ''' <summary>
    ''' Chart 1 shows the TBC chart with auto-decide from either the season AutoTBC option or the
    ''' batting team's setting, and chart 2 shows the bunt umpire. Resetting ChartToShow to 0 makes
    ''' each chart show once per request.
    ''' </summary>
    Public Sub ShowChart()

        Select Case glGame(glData.RTSGame).pitch.ChartToShow
            Case 1
                DisplayTBCNew(glSeasonOptions.AutoTBC Or glGame(glData.RTSGame).AutoOptions.AutoDecide(glGame(glData.RTSGame).Bat), 0)
            Case 2
                ShowBuntUmp(False)
        End Select
        glGame(glData.RTSGame).pitch.ChartToShow = 0

    End Sub

End Module
