Module AI_ControlRotation
    Private mStarts4 As Integer
    Private mStarts3 As Integer
    Public Sub GetStarts(sT As Integer, sStart As Integer)
        mStarts4 = 0
        mStarts3 = 0
        Dim d As Integer
        Dim last4 As Integer
        Dim last3 As Integer
        Dim x As Integer
        For x = sStart To CInt(glTeamGamesDB(sT).Games(0))
            If glTeamGamesDB(sT).Games(x) > 0 Then
                ' Zero marks that no start has been counted yet.
                If last4 = 0 Then
                    mStarts4 += 1
                    last4 = fGetScheduleDayNumber(CInt(glTeamGamesDB(sT).Games(x)))
                Else
                    d = fGetScheduleDayNumber(CInt(glTeamGamesDB(sT).Games(x)))
                    ' Counts a start every 5th schedule day or later: days 1, 5, 6 and 10 give two
                    ' starts here and three in the 4-day count below.
                    If d >= last4 + 5 Then
                        mStarts4 += 1
                        last4 = d
                    End If
                End If
                If last3 = 0 Then
                    mStarts3 += 1
                    last3 = fGetScheduleDayNumber(CInt(glTeamGamesDB(sT).Games(x)))
                Else   ' need to look to add a start
                    d = fGetScheduleDayNumber(CInt(glTeamGamesDB(sT).Games(x)))
                    If d >= last3 + 4 Then
                        mStarts3 += 1
                        last3 = d
                    End If
                End If
            End If
        Next x
    End Sub
    Public Sub SetRotations(iT As Integer)
        ' ControlRotation runs only when ControlNew is set and neither Usage_Force nor
        ' StrictRotation is on.
        If glTeamsDB(iT).ControlNew = False Or (glSeasonOptions.Usage_Force = True Or glSeasonOptions.StrictRotation) Then
            AIRotationNew_V2(iT, False, False, False)
        Else
            ControlRotation(iT)
        End If
    End Sub
    Public Sub ControlRotation(sT As Integer)
        Dim tc As Integer, stP As Integer
        ' Pitcher indices for team sT are stored from slot 1, so slot 0 stays unused.
        Dim sC() As Integer = New Integer(0) {}
        Dim x As Integer
        Dim w As Integer
        Dim z As Integer
        Dim recoveredFromF4 As Boolean
        Dim sFirst As Integer
        Dim sSt As Integer
        Dim y As Integer
        Dim x1 As Integer
        Const MAXPOTENTIALSTARTERS As Integer = 170
        sSt = glSeasonOptions.Usage_Games
        If sSt = 0 And Not (glMiscDB.Playoff Or glSeasonOptions.Exhibition) Then sSt = CInt(glTeamGamesDB(sT).Games(0))
        w = glTeamsDB(sT).W + glTeamsDB(sT).l
        If w > MAXPOTENTIALSTARTERS Then w = MAXPOTENTIALSTARTERS
        For y = 1 To glPitchersDB.Count - 1
            If glPitchersDB(y).Team = sT Then
                tc += 1
                ReDim Preserve sC(tc)
                sC(tc) = y
            End If
        Next y

        For z = 1 To CInt(glTeamGamesDB(sT).Games(0))
            If Not glScheduleDB(CInt(glTeamGamesDB(sT).Games(z))).Archived Then
                sFirst = z
                Exit For
            End If
        Next z
        ' Zero means every scheduled game is archived, so there is nothing to set.
        If sFirst = 0 Then Exit Sub
        ' Only the next five games from the first unarchived one are set. A zero game entry marks
        ' the end of the schedule.
        For x = sFirst To sFirst + 4
            If glTeamGamesDB(sT).Games(x) = 0 Then Exit Sub
            x1 = x - sFirst + 1
            recoveredFromF4 = False
            For y = 1 To tc
                ' Only the first pitcher flagged for this game is checked. If he cannot appear,
                ' his flag is cleared and the rotation is searched instead.
                If glPitchersDB(sC(y)).Profile.Starter(x) = 1 Then
                    If fCanAppear(sC(y), x, sT) Then
                        recoveredFromF4 = True
                    Else
                        glPitchersDB(sC(y)).Profile.Starter(x) = 0
                    End If
                    Exit For
                End If
            Next y
            If Not recoveredFromF4 Then
                'Need the next starter from the rotation
                'It's possible that a RH box was skipped, leaving a hole. Need
                'to go through the teamsdb ordering to find an available starter
                For y = 0 To 5
                    stP = glTeamsDB(sT).Rotation(y)
                    If stP > 0 Then
                        If fCanAppear(stP, x, sT) Then
                            glPitchersDB(stP).Profile.Starter(x) = 1
                            recoveredFromF4 = True
                            Exit For
                        End If
                    End If
                Next
            End If
        Next x
    End Sub
    Public Function fCanAppear(sP As Integer, sGame As Integer, sT As Integer) As Boolean
        fCanAppear = True
        Dim x As Integer
        If glPitchersDB(sP).Profile.INJ(sGame, 0) > 0 Then
            'Injured
            fCanAppear = False
        Else
            Dim d As Integer
            d = fGetScheduleDayNumber(CInt(glTeamGamesDB(sT).Games(sGame)))
            If glPitchersDB(sP).Profile.FAT_Starter(sGame) > 0 Then
                'Fatigued from a start
                fCanAppear = False
            Else
                Dim last As Integer
                Dim daysarest As Integer
                Dim methresholdK5start As Single
                Dim k5needsdaysarest As Integer

                ' Walks back over earlier games, skipping archived ones, and stops at the first
                ' start that breaks the rest rule. Starts in archived games never count against
                ' rest.
                For x = sGame - 1 To 1 Step -1
                    If Not glScheduleDB(CInt(glTeamGamesDB(sT).Games(x))).Archived Then
                        If glPitchersDB(sP).Profile.Starter(x) > 0 Then
                            'he previously started as of the current day
                            last = fGetScheduleDayNumber(CInt(glTeamGamesDB(sT).Games(x)))
                            ' Days of rest exclude both start days: a start on day 10 and a game
                            ' on day 14 give 14 - 10 - 1 = 3.
                            daysarest = d - last - 1
                            methresholdK5start = 0

                            'Since I'm manually using these in the back end for "Kruk and Kuhn starts per year", I'll define what it means for me here
                            'In nutshell KK starts are starts a pitcher makes if he were to start the rest of the season once the criteria is already met (the injury point)
                            'so a bad K5 PO, guy injured a week into the season, etc. don't mess with the stats, since it's not a "what if" we need to scale to
                            'So basically I want to chop a guy off at the knees if he's pitched as much as a man who earned 34 KK starts over a 162 game season
                            If glPitchersDB(sP).Profile.INJ(0, 0) > 0 Then ' 0 is VL, 0 is Real
                                ' The division runs only when INJ(0, 0) > 0, so it can never
                                ' divide by zero. Example: Real_S(4) = 30, Games = 162, INJ(0, 0)
                                ' = 120 gives 40.5, rounded to 40, which is above 34.
                                methresholdK5start = glPitchersDB(sP).Stats.Real_S(4) * glPitchersDB(sP).Games / glPitchersDB(sP).Profile.INJ(0, 0) 'So S is K5 starts that gad, s divided by games pitched, and then multiply this guy is projected to get for a season
                                methresholdK5start = Math.Round(methresholdK5start, 0)
                            End If

                            ' A pitcher over 34 needs only 3 days of rest, whatever his Start
                            ' value.
                            If methresholdK5start > 34 Then
                                k5needsdaysarest = daysarest
                                If k5needsdaysarest < 3 Then 'Daysarest
                                    fCanAppear = False
                                End If
                            Else
                                Select Case glPitchersDB(sP).Start
                                    Case 9 'is K5 starter, need at least 3
                                        If daysarest < 3 Then
                                            fCanAppear = False
                                        End If
                                    Case Else 'need at least 4
                                        If daysarest < 4 Then
                                            fCanAppear = False
                                        End If
                                End Select
                            End If
                        End If
                        If Not fCanAppear Then Exit For
                    End If
                Next x
            End If
        End If
    End Function
End Module
