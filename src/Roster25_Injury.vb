''' <summary>
''' Rolls injuries for players of the current game's teams and rebuilds team rosters around them.
''' Each player's Profile.INJ(game, 0) column holds a per-game status: 3 is counted as injured,
''' values below 1 are treated as available, and ODR marks the active group. InjurePitcher25 and
''' Roster25Injure set injury lengths, scaled by season progress from fGetInjChance and limited by
''' the count from fInjured. CheckRoster25 and FindODRReplacementTrade then pick non-ODR players
''' with status 2, through the Find*25 helpers, FindRoster25Replacement and FindRoster25Pitcher, and
''' change that status to 0 for the injured span while recording ReplacedBy. A pitcher also has a
''' batter record, found with GetPitcherBatID, and every status change is written to both records.
''' </summary>
Module Roster25_Injury

    ''' <summary>
    ''' Rebuilds the ODR flags of one team from the game 1 statuses, but only before the team's
    ''' first scheduled game and only for teams with both ControlNew and ManageRoster set.
    ''' </summary>
    Public Sub SetManualODR(ByVal iT As Integer)
        Dim i As Integer = 0
        Dim tID As Integer = 0
        Dim id As Integer = 0
        Dim g As Integer = 0

        ' iT indexes the team inside the current game; tID is the league team id used by every
        ' other table.
        tID = glGA(glData.RTSGame).Team(iT).id

        ' Games(1) holds the id of the team's first scheduled game, so this runs only when the
        ' current game is that one.
        If glGA(glData.RTSGame).id <> glTeamGamesDB(tID).Games(1) Then
            Exit Sub
        End If

        With glTeamsDB(tID)
            If .ControlNew = False Then
                Exit Sub
            End If
            If .ManageRoster = False Then
                Exit Sub
            End If
        End With

        ' Index 0 of the player tables is skipped here and in every other scan in this module.
        For i = 1 To glBattersDB.Count - 1
            With glBattersDB(i)
                If .Team = tID Then
                    ' The status for game 1 is read whatever the current game is, which matches
                    ' the guard above.
                    If .Profile.INJ(1, 0) < 1 Then
                        ' Inside this test the assigned expression is always True. Players not
                        ' marked for game 1 are made active, and players marked for it are cleared.
                        glBattersDB(i).ODR = .Profile.INJ(1, 0) < 1
                    Else
                        ' A status of 1 or more for game 1 leaves the player out of the active
                        ' group.
                        glBattersDB(i).ODR = False
                    End If
                End If
            End With
        Next
        ' Pitchers follow the same rule as batters, with their own ODR flags.
        For i = 1 To glPitchersDB.Count - 1
            With glPitchersDB(i)
                If .Team = tID Then
                    If .Profile.INJ(1, 0) < 1 Then
                        glPitchersDB(i).ODR = .Profile.INJ(1, 0) < 1
                    Else
                        glPitchersDB(i).ODR = False
                    End If
                End If
            End With
        Next

    End Sub

    ''' <summary>
    ''' Counts how many of the team's batter records have status 3 for the given game. Pitcher
    ''' injuries are also written to the pitcher's batter record, so injured pitchers are counted
    ''' too. Callers stop new injuries once more than three are out.
    ''' </summary>
    Public Function fInjured(ByVal tID, ByVal Game) As Integer
        Dim i As Integer = 0
        fInjured = False

        Dim Num As Integer = 0
        For i = 1 To glBattersDB.Count - 1
            If glBattersDB(i).Team = tID Then
                If glBattersDB(i).Profile.INJ(Game, 0) = 3 Then
                    Num += 1
                End If
            End If
        Next
        ' The count is returned; the earlier False assignment only acts as a default of 0.
        Return Num
    End Function

    ''' <summary>
    ''' Returns a multiplier for the random range used by injury rolls, based on how much of the
    ''' season the team has played. A larger value widens the range, and an injury needs a draw of
    ''' exactly 1.
    ''' </summary>
    Public Function fGetInjChance(ByVal iT) As Single
        Dim Mod1 As Single = 0

        ' Games played is wins plus losses, divided below by the scheduled total in Games(0).
        Mod1 = glStandingsDB(iT).W + glStandingsDB(iT).l
        ' With no schedule length the fraction is forced to 1, which falls to the last case.
        If glTeamGamesDB(iT).Games(0) > 0 Then
            Mod1 /= glTeamGamesDB(iT).Games(0)
        Else
            Mod1 = 1
        End If

        ' Select Case takes the first matching range, so a fraction of exactly 0.25 returns 3 and
        ' exactly 0.5 returns 2. Example: 40 of 162 games played gives about 0.247, so 3; 100 of
        ' 162 gives about 0.617, so 1.
        Select Case Mod1
            Case 0 To 0.25
                Return 3
            Case 0.25 To 0.5
                Return 2
            Case 0.5 To 0.75
                Return 1
            Case Else
                Return 1
        End Select

    End Function

    ''' <summary>
    ''' Decides whether one pitcher of the current game is injured and for how long. It marks status
    ''' 3 on both of the pitcher's records for games Game+1 through Game+length and returns the
    ''' length, or 0 when no injury happens.
    ''' </summary>
    Function InjurePitcher25(ByVal ID As Integer, ByVal iT As Integer, ByVal Game As Integer) As Integer
        Dim p As Integer = 0
        Dim Val As Integer = 0
        Dim C1 As Integer = 0
        Dim t1 As Integer = 0
        Dim iGame As Integer = 0
        Dim iG As Integer = 0
        Dim count As Integer = 0
        Dim Ratio As Boolean
        Dim InjLimit As Integer = 0
        Dim Chance As Integer = 0
        Dim Inj As Integer = 0
        Dim m As Integer = 0
        Dim InjAdj As Integer = 0
        Dim Diff As Integer = 0
        Dim InjRating As Single = 0
        Dim IPReal As Integer = 0

        InjurePitcher25 = 0
        ' ID is the pitcher's position in the game roster; p is his row in glPitchersDB and t1 his
        ' team id.
        p = glGA(glData.RTSGame).Team(iT).PitchRosterID(ID)
        t1 = glGA(glData.RTSGame).Team(iT).id

        InjAdj = glPitchersDB(p).InjAdj
        ' Diff is the number of scheduled games left after the current one; with none left there
        ' is nothing to mark.
        iGame = Game_LoadUp.fGetTeamGameNo(glGA(glData.RTSGame).Team(iT).id, glGA(glData.RTSGame).id)
        Diff = glTeamGamesDB(t1).Games(0) - iGame
        If Diff = 0 Then
            Exit Function
        End If
        ' The injury base Val is the scaled games started plus the innings figure computed below.
        Val = glPitchersDB(p).Profile.ScaleGS

        ' IPReal is Real_T(3) minus Real_T(4), rescaled by ScaleIP over Real_T(8) when that
        ' divisor is positive. Example: 100 - 10 = 90, times 180/200 gives 81, stored as an
        ' Integer.
        IPReal = glPitchersDB(p).Stats.Real_T(3) - glPitchersDB(p).Stats.Real_T(4)
        If glPitchersDB(p).Stats.Real_T(8) > 0 Then
            IPReal *= (glPitchersDB(p).Profile.ScaleIP / glPitchersDB(p).Stats.Real_T(8))
        End If
        Val += IPReal

        ' If more than three team members are already injured for the next game, no new injury is
        ' rolled.
        If fInjured(t1, Game + 1) > 3 Then
            Exit Function
        End If

        ' Only pitchers in the active group (ODR) can be injured here, and only with an InjRating
        ' of at least 1.
        Ratio = glPitchersDB(p).ODR

        If Ratio = False Then
            Exit Function
        Else
            InjRating = glPitchersDB(p).InjRating
            If InjRating < 1 Then
                Exit Function
            End If
        End If

        Dim k As Single = 0
        Dim l As Integer = 15
        'What that rating means
        Dim RandVal As Integer = fRand(100)
        ' Break1 is a short length drawn from fRand(3). RandVal picks between the longer lengths
        ' in the higher rating bands.
        Dim Break1 As Integer = fRand(3)
        ' Rating bands set the divisor k and the candidate length l. Up to 6 uses the short
        ' length; 7 to 14 gives 7 for RandVal up to 90; higher ratings give 15 up to 60, 7 up to
        ' 95, and the short length otherwise.
        Select Case InjRating
            Case 0 To 6
                k = 2
                l = Break1
            Case 7 To 14
                k = 6.5
                If RandVal <= 90 Then
                    l = 7
                Else
                    l = Break1
                End If

            Case Else
                k = 11.55
                If RandVal <= 60 Then
                    l = 15
                ElseIf RandVal <= 95 Then
                    l = 7
                Else
                    l = Break1
                End If

        End Select
        ' The roll range grows with Val and shrinks as InjRating grows. Example: Val 81, rating
        ' 10, k 6.5 gives 81 / 1.538, about 52.7, stored as 53.
        Inj = Val / (InjRating / k)

        ' Scaled by the season multiplier, so 53 becomes 106 with a multiplier of 2, and only a
        ' draw of 1 continues.
        Inj *= fGetInjChance(t1)
        Chance = fRand(Inj)
        If Chance <> 1 Then
            Exit Function
        End If

        InjurePitcher25 = 0
        ' Length is capped by the remaining InjAdj allowance and then by the games left. Example:
        ' l 15, InjAdj 10, Diff 4 gives 4.
        If l > InjAdj Then
            l = InjAdj
        End If
        If l > Diff Then
            l = Diff
        End If

        Dim kd As Integer = 0
        Dim kt As Integer = 0
        Dim koe As Integer = 0
        Dim PosOK As Integer = 0
        ' For each injured day, and for each of positions 1 to 9 his batter record can field,
        ' fPitcher25OK must not return 0. A single 0 cancels the whole injury, because l is set to
        ' 0 before anything is written.
        For count = 1 To l
            'Check that this injury will not cause problems with the availability of any non emergencypitcher in the lineup
            Dim elig As Integer = -1
            For kt = 1 To 9
                ' The position flags are read from the pitcher's batter record, found through his
                ' UID for team t1.
                If glBattersDB(GetPitcherBatID(p, t1)).Fielding(kt).Def > 0 Then
                    elig = fPitcher25OK(Game + count, t1)
                    If elig = 0 Then
                        l = 0
                        Exit For
                    End If
                End If
            Next
        Next

        ' Each marked day costs one point of InjAdj on both records, so later injuries for this
        ' player are capped shorter.
        If l > 0 Then
            For count = 1 To l
                glPitchersDB(p).Profile.INJ(Game + count, 0) = 3
                glPitchersDB(p).InjAdj -= 1
                Dim b As Object
                ' The matching batter record gets the same status so batter-side checks such as
                ' fInjured see the injury.
                b = GetPitcherBatID(p, t1)
                glBattersDB(b).Profile.INJ(Game + count, 0) = 3
                glBattersDB(b).InjAdj -= 1
            Next
        End If

        ' The returned length is the number of days actually marked.
        InjurePitcher25 = l

    End Function

    ''' <summary>
    ''' Maps a pitcher row to his batter row for the given team by scanning the six slots of his UID
    ''' record. It returns the BID of the first slot whose team matches, or 0 when none does.
    ''' </summary>
    Public Function GetPitcherBatID(ByVal pID As Integer, ByVal tID As Integer) As Object
        Dim i As Integer = 0
        GetPitcherBatID = 0
        For i = 0 To 5
            If glUIDDB(glPitchersDB(pID).UID).ReverseID_BT(i) = tID Then
                GetPitcherBatID = glUIDDB(glPitchersDB(pID).UID).ReverseID_BID(i)
                Exit For
            End If
        Next
    End Function

    ''' <summary>
    ''' Works out an injury length for one batter of the current game and returns it, or 0. It
    ''' writes no status itself; the caller applies the length.
    ''' </summary>
    Function Roster25Injure(ByVal iP As Integer, ByVal iT As Integer, ByVal Missed As Integer) As Integer
        Dim p As Integer = 0
        Dim Val As Integer = 0
        Dim C1 As Integer = 0
        Dim t1 As Integer = 0
        Dim iGame As Integer = 0
        Dim iG As Integer = 0
        Dim count As Integer = 0
        Dim Ratio As Boolean
        Dim InjLimit As Integer = 0
        Dim Chance As Integer = 0
        Dim Inj As Integer = 0
        Dim m As Integer = 0
        Dim InjAdj As Integer = 0
        Dim Diff1 As Integer = 0

        Roster25Injure = False
        t1 = glGA(glData.RTSGame).Team(iT).id
        ' iP indexes the game's batting stats; its id is mapped through BatRosterID to the
        ' glBattersDB row.
        p = glGA(glData.RTSGame).Team(iT).BatRosterID(glGA(glData.RTSGame).Team(iT).BatStats(iP).id)

        InjAdj = glBattersDB(p).InjAdj

        ' Diff1 is the number of scheduled games after the current team game number; none left
        ' means no injury.
        iGame = Game_LoadUp.fGetTeamGameNo(glGA(glData.RTSGame).Team(iT).id, glGA(glData.RTSGame).id)
        Diff1 = glTeamGamesDB(t1).Games(0) - iGame
        If Diff1 = 0 Then
            Exit Function
        End If

        ' Same limit as for pitchers: more than three injured for the next game blocks a new
        ' injury.
        If fInjured(t1, iGame + 1) > 3 Then
            Exit Function
        End If

        'Should game be able to select Non emergency pitchers to be injured?
        If glBattersDB(p).ODR = False And Not (glTeamsDB(t1).ControlNew = True And glTeamsDB(t1).ManageRoster = True) Then
            ' Outside the active group, a batter can be injured only when his team has both
            ' ControlNew and ManageRoster set.
            Roster25Injure = 0
            Exit Function
        End If

        Roster25Injure = Missed
        Select Case Missed
            Case 5
                Roster25Injure = 15
            Case 4
                Roster25Injure = 15
            Case 3
                Roster25Injure = 15
        End Select
        ' The working length starts at 15 for every call, before the caps below.
        Roster25Injure = 15
        ' When 15 exceeds the InjAdj allowance, an allowance of 7 to 14 drops the length to 7 and
        ' anything below 7 drops it to 0. Example: InjAdj 10 gives 7; InjAdj 5 gives 0; InjAdj 20
        ' keeps 15.
        If Roster25Injure > InjAdj Then
            Dim Val2 As Integer = InjAdj
            Select Case Val2
                Case 7 To 15
                    Roster25Injure = 7
                Case Else
                    Roster25Injure = 0
            End Select
        End If
        ' Then capped by the allowance and by the games left, so 7 with only 3 games left becomes
        ' 3.
        If Roster25Injure > InjAdj Then
            Roster25Injure = InjAdj
        End If
        If Roster25Injure > Diff1 Then
            Roster25Injure = Diff1
        End If

        ' A fixed base range of 4 times the season multiplier, for example 12 early in the season;
        ' only a draw of 1 keeps the length.
        Inj = 4
        Inj *= fGetInjChance(t1)
        Chance = fRand(Inj)
        If Chance <> 1 Then
            Roster25Injure = 0
        End If

        Dim kd As Integer = 0
        Dim kt As Integer = 0
        Dim koe As Integer = 0
        Dim PosOK As Integer = 0
        ' For each injured day, and for each position 1 to 9 the batter can field, fPosMOK must
        ' confirm that position stays covered on that game. Any 0 result makes the function return
        ' 0.
        For count = 1 To Roster25Injure
            'Check that this injury will not cause problems with the availability of any non emergencypitcher in the lineup
            Dim elig As Integer = -1
            For kt = 1 To 9
                If glBattersDB(p).Fielding(kt).Def > 0 Then
                    elig = fPosMOK(iGame + count, glGA(glData.RTSGame).Team(iT).id, kt)
                    If elig = 0 Then
                        Roster25Injure = 0
                        Exit For
                    End If
                End If
            Next
        Next

    End Function

    ''' <summary>
    ''' Runs for one side of the current game. It finds replacements for pitchers, then batters,
    ''' whose Missed count is above 4. The pitcher pass must come first because it clears the
    ''' matching batter entries.
    ''' </summary>
    Public Sub CheckRoster25(ByVal iT As Integer)
        'Called at end of series
        Dim iGame As Integer = fGetTeamGameNo(glGA(glData.RTSGame).Team(iT).id, glGA(glData.RTSGame).id)
        Dim tID As Integer = glGA(glData.RTSGame).Team(iT).id
        'Pitchers
        Dim j As Integer = 0
        Dim ID As Integer = 0
        Dim m As Integer = 0
        ' Each qualifying pitcher is mapped to his glPitchersDB row and handed to
        ' FindRoster25Pitcher with his Missed count as the span.
        For j = 1 To glGA(glData.RTSGame).Team(iT).PitchStats.Count - 1
            If glGA(glData.RTSGame).Team(iT).PitchStats(j).Missed > 4 Then
                'Injured six games or longer probably DL or until July (Before All Star Game)
                ID = glGA(glData.RTSGame).Team(iT).PitchRosterID(glGA(glData.RTSGame).Team(iT).PitchStats(j).id)
                FindRoster25Pitcher(ID, tID, iGame, glGA(glData.RTSGame).Team(iT).PitchStats(j).Missed)
                'Now check that its not also the batter part
                For m = 1 To glGA(glData.RTSGame).Team(iT).BatStats.Count - 1
                    Dim PID As Integer = glGA(glData.RTSGame).Team(iT).BatRosterID(glGA(glData.RTSGame).Team(iT).BatStats(m).id)
                    If glBattersDB(PID).UID = glPitchersDB(ID).UID Then
                        'Set to 0 to prevent bat loop from injuring this guy again
                        glGA(glData.RTSGame).Team(iT).BatStats(m).Missed = 0
                        Exit For
                    End If
                Next
            End If
        Next

        'Batters
        For j = 1 To glGA(glData.RTSGame).Team(iT).BatStats.Count - 1
            ' Batters still above 4 after the pitcher pass get a position-aware replacement.
            If glGA(glData.RTSGame).Team(iT).BatStats(j).Missed > 4 Then
                'Injured six games or longer probably DL or until July (Before All Star Game)
                ID = glGA(glData.RTSGame).Team(iT).BatRosterID(glGA(glData.RTSGame).Team(iT).BatStats(j).id)
                FindRoster25Replacement(ID, tID, iGame, glGA(glData.RTSGame).Team(iT).BatStats(j).Missed)

            End If
        Next

    End Sub

    ''' <summary>
    ''' Refreshes the active group for the next game when a trade has changed the roster. It acts
    ''' only if a status 1 flag changes between this game and the next, or if the roster limit
    ''' changes.
    ''' </summary>
    Public Sub CheckRoster25Trade(ByVal iT As Integer)
        'Called after Trades in GameflowO
        Dim myChange As Boolean = False
        Dim iGame As Integer = fGetTeamGameNo(glGA(glData.RTSGame).Team(iT).id, glGA(glData.RTSGame).id)
        Dim tID As Integer = glGA(glData.RTSGame).Team(iT).id
        ' A zero or negative entry for the next game means nothing follows the current game, so
        ' there is nothing to refresh.
        Dim tg As Integer = glTeamGamesDB(tID).Games(iGame + 1)
        If tg <= 0 Then
            Exit Sub
        End If

        Dim j As Integer = 0

        ' Scanning stops at the first team batter whose status-1 flag differs between the two
        ' games; one difference is enough.
        For j = 1 To glBattersDB.Count - 1
            With glBattersDB(j)
                If .Team = tID Then
                    If .Profile.INJ(iGame, 0) <> 1 And .Profile.INJ(iGame + 1, 0) = 1 Then
                        'Newly injured
                        myChange = True
                        Exit For
                    ElseIf .Profile.INJ(iGame, 0) = 1 And .Profile.INJ(iGame + 1, 0) <> 1 Then
                        'Newly Well
                        myChange = True
                        Exit For
                    End If
                End If
            End With
        Next

        ' A different roster limit for the next game also forces a refresh.
        Dim Val1 As Integer = fGetRosterLimit(tID, iGame)
        Dim Val2 As Integer = fGetRosterLimit(tID, iGame + 1)
        If Val1 <> Val2 Then
            myChange = True
        End If

        ' The order matters: the active flags are rebuilt first, then the 25-man roster is set,
        ' and then replacements are found for active players injured on the new day.
        If myChange Then
            SetODR(glGA(glData.RTSGame).Team(iT).id, iGame + 1)
            SetRoster25(glGA(glData.RTSGame).Team(iT).id, iGame + 1)
            FindODRReplacementTrade(glGA(glData.RTSGame).Team(iT).id, iGame + 1)
        End If
    End Sub

    ''' <summary>
    ''' Takes a league team id directly, unlike the game-side index iT used above, and rebuilds ODR
    ''' for the game after those already played.
    ''' </summary>
    Public Sub ResetRoster25Trade(ByVal iT As Integer)
        Dim myChange As Boolean = False
        ' The game number is wins plus losses minus one. Example: 10-5 gives 14, so game 15 is
        ' checked and refreshed.
        Dim iGame As Integer = glStandingsDB(iT).W + glStandingsDB(iT).l - 1
        Dim tID As Integer = iT
        Dim tg As Integer = glTeamGamesDB(tID).Games(iGame + 1)
        If tg > 0 Then
            SetODR(tID, iGame + 1)
        Else
            Exit Sub
        End If


    End Sub

    ''' <summary>
    ''' Returns the row of the team's non-ODR pitcher with status 2 for game iG, ScaleGS above 0 and
    ''' the highest getODRIP value, or 0. Ties keep the earlier row, and the Single value is stored
    ''' as an Integer for later comparisons.
    ''' </summary>
    Function FindStarter25(ByVal iT As Integer, ByVal iG As Integer) As Integer
        'Find highest IP pitcher that is not ODR and is a starter
        Dim HIP As Integer = 0
        Dim HID As Integer = 0
        For j As Integer = 1 To glPitchersDB.Count - 1
            With glPitchersDB(j)
                If .Team = iT Then
                    If .ODR = False Then
                        If .Profile.INJ(iG, 0) = 2 Then
                            If .Profile.ScaleGS > 0 Then
                                Dim Val As Single = getODRIP(j, iT)
                                If Val > HIP Then
                                    HIP = Val
                                    HID = j
                                End If
                            End If
                        End If
                    End If
                End If
            End With
        Next
        Return HID

    End Function

    ''' <summary>
    ''' Same search as FindStarter25, but only pitchers with ScaleGS of 0 qualify.
    ''' </summary>
    Function FindReliever25(ByVal iT As Integer, ByVal iG As Integer) As Integer
        'Find highest IP pitcher that is not ODR and is a reliever
        Dim HIP As Integer = 0
        Dim HID As Integer = 0
        For j As Integer = 1 To glPitchersDB.Count - 1
            With glPitchersDB(j)
                If .Team = iT Then
                    If .ODR = False Then
                        If .Profile.INJ(iG, 0) = 2 Then
                            If .Profile.ScaleGS = 0 Then
                                Dim Val As Single = getODRIP(j, iT)
                                If Val > HIP Then
                                    HIP = Val
                                    HID = j
                                End If
                            End If
                        End If
                    End If
                End If
            End With
        Next
        Return HID

    End Function

    ''' <summary>
    ''' Same search with no starter or reliever filter; used as the last fallback by
    ''' FindRoster25Pitcher.
    ''' </summary>
    Function FindAnyPitcher25(ByVal iT As Integer, ByVal iG As Integer) As Integer
        'Find highest IP pitcher that is not ODR
        Dim HIP As Integer = 0
        Dim HID As Integer = 0
        For j As Integer = 1 To glPitchersDB.Count - 1
            With glPitchersDB(j)
                If .Team = iT Then
                    If .ODR = False Then
                        If .Profile.INJ(iG, 0) = 2 Then
                            Dim Val As Single = getODRIP(j, iT)
                            If Val > HIP Then
                                HIP = Val
                                HID = j
                            End If
                        End If
                    End If
                End If
            End With
        Next
        Return HID

    End Function

    ''' <summary>
    ''' A pitcher without a team is never a closer. Otherwise the team's UseProfile setting decides
    ''' whether the profile closer value or the pitcher's own Closer flag is used.
    ''' </summary>
    Function fISCloser(ByVal iP As Integer) As Boolean
        If glPitchersDB(iP).Team > 0 Then
            If glTeamsDB(glPitchersDB(iP).Team).Profile.UseProfile = True Then
                Return glPitchersDB(iP).Profile.Closer > 0
            Else
                Return glPitchersDB(iP).Closer
            End If
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Same search restricted to pitchers that fISCloser accepts.
    ''' </summary>
    Function FindCloser25(ByVal iT As Integer, ByVal iG As Integer) As Integer
        'Find highest IP pitcher that is not ODR and is a closer
        Dim HIP As Integer = 0
        Dim HID As Integer = 0
        For j As Integer = 1 To glPitchersDB.Count - 1
            With glPitchersDB(j)
                If .Team = iT Then
                    If .ODR = False Then
                        If .Profile.INJ(iG, 0) = 2 Then
                            If fISCloser(j) = True Then
                                Dim Val As Single = getODRIP(j, iT)
                                If Val > HIP Then
                                    HIP = Val
                                    HID = j
                                End If
                            End If
                        End If
                    End If
                End If
            End With
        Next
        Return HID
    End Function

    ''' <summary>
    ''' After a trade, gives each active player injured on game iG a replacement for the length of
    ''' the injury. Pitchers are handled first, then batters, with position coverage checked for
    ''' batters.
    ''' </summary>
    Sub FindODRReplacementTrade(ByVal iT As Integer, ByVal iG As Integer)

        ' myDone flags batter rows that belong to injured pitchers already handled, so the batter
        ' pass skips them.
        Dim myDone(glBattersDB.Count - 1) As Boolean
        Dim BatPos(9) As Integer

        For i As Integer = 1 To glPitchersDB.Count - 1
            With glPitchersDB(i)
                If .Team = iT Then
                    If .ODR = True Then
                        If .Profile.INJ(iG, 0) = 3 Then
                            'Calculate length of injury
                            Dim InjLen As Integer = 0
                            ' The injury length is the run of consecutive status 3 entries
                            ' starting at iG. Example: 3, 3, 3, 0 gives 3.
                            Dim mj As Integer = iG
                            Do While .Profile.INJ(mj, 0) = 3
                                InjLen += 1
                                mj += 1
                            Loop

                            Dim NeedNew As Boolean = False
                            ' An existing replacement is kept only if he has status 2 on every
                            ' injured day; those days are then switched to 0 on both of his
                            ' records. Otherwise a new pitcher is chosen.
                            If glPitchersDB(i).ReplacedBy > 0 Then
                                'Check if needs changing
                                NeedNew = True
                                Dim tID As Integer = glPitchersDB(i).ReplacedBy
                                'Check whether Needs Changing
                                For j As Integer = 1 To InjLen
                                    If glPitchersDB(tID).Profile.INJ(iG - 1 + j, 0) <> 2 Then
                                        NeedNew = False
                                        Exit For
                                    End If
                                Next
                                If NeedNew = True Then
                                    For j As Integer = 1 To InjLen
                                        If glPitchersDB(tID).Profile.INJ(iG - 1 + j, 0) = 2 Then
                                            glPitchersDB(tID).Profile.INJ(iG - 1 + j, 0) = 0
                                        End If
                                        Dim b As Object
                                        b = GetPitcherBatID(tID, glPitchersDB(i).Team)
                                        If glBattersDB(b).Profile.INJ(iG - 1 + j, 0) = 2 Then
                                            glBattersDB(b).Profile.INJ(iG - 1 + j, 0) = 0
                                        End If
                                    Next
                                Else
                                    ' The replacement search adds j to Game, so passing iG - 1
                                    ' makes the first covered day iG.
                                    FindRoster25Pitcher(i, iT, iG - 1, InjLen, True)
                                End If
                            Else
                                FindRoster25Pitcher(i, iT, iG - 1, InjLen, True)
                            End If

                            Dim b1 As Integer = 0
                            b1 = GetPitcherBatID(i, glPitchersDB(i).Team)
                            myDone(b1) = True

                        End If
                    End If
                End If
            End With
        Next

        ' BatPos counts, for positions 2 to 9, the active batters not injured on iG who can field
        ' there.
        ReDim BatPos(9)
        For i As Integer = 1 To glBattersDB.Count - 1
            With glBattersDB(i)
                If .Team = iT Then
                    If .ODR = True Then
                        If .Profile.INJ(iG, 0) < 1 Then
                            'Not Injured so count positions
                            For m As Integer = 2 To 9
                                If .Fielding(m).Def > 0 Then
                                    BatPos(m) += 1
                                End If
                            Next
                        End If
                    End If
                End If
            End With
        Next

        ' Injured active batters are processed in table order, and each one's ReplacedBy may be
        ' overwritten before the check below.
        For i As Integer = 1 To glBattersDB.Count - 1
            If Not myDone(i) Then
                With glBattersDB(i)
                    If .Team = iT Then
                        If .ODR = True Then
                            If .Profile.INJ(iG, 0) = 3 Then
                                'Calculate length of injury
                                Dim InjLen As Integer = 0
                                Dim mj As Integer = iG
                                Do While .Profile.INJ(mj, 0) = 3
                                    InjLen += 1
                                    mj += 1
                                Loop


                                'Check For Position Problem
                                Dim Position As Integer = 0
                                Dim Found As Boolean = False
                                ' When the first uncovered position this batter can play is found,
                                ' the first eligible bench player for it is taken.
                                For m As Integer = 2 To 9
                                    If BatPos(m) = 0 Then
                                        If .Fielding(m).Def > 0 Then
                                            ' Note the search day is iG - 1, while coverage was
                                            ' counted on iG.
                                            Position = fGetReplacement(iT, iG - 1, m)
                                            Exit For
                                        End If
                                    End If
                                Next
                                If Position > 0 Then
                                    glBattersDB(i).ReplacedBy = Position
                                Else
                                    ' If none of this batter's positions is uncovered,
                                    ' fCheckTradePos may still supply a player for some uncovered
                                    ' position.
                                    Position = fCheckTradePos(iT, iG - 1)
                                    If Position > 0 Then
                                        glBattersDB(i).ReplacedBy = Position
                                    End If
                                End If

                                Dim NeedNew As Boolean = False
                                ' The same keep-or-replace rule as for pitchers, but only the
                                ' batter record is changed.
                                If glBattersDB(i).ReplacedBy > 0 Then
                                    'Check if needs changing
                                    NeedNew = True
                                    Dim tID As Integer = glBattersDB(i).ReplacedBy
                                    'Check whether Needs Changing
                                    For j As Integer = 1 To InjLen
                                        If glBattersDB(tID).Profile.INJ(iG - 1 + j, 0) <> 2 Then
                                            NeedNew = False
                                            Exit For
                                        End If
                                    Next
                                    If NeedNew = True Then
                                        For j As Integer = 1 To InjLen
                                            If glBattersDB(tID).Profile.INJ(iG - 1 + j, 0) = 2 Then
                                                glBattersDB(tID).Profile.INJ(iG - 1 + j, 0) = 0
                                            End If
                                        Next
                                    Else
                                        FindRoster25Replacement(i, iT, iG - 1, InjLen, True)
                                    End If
                                Else
                                    FindRoster25Replacement(i, iT, iG - 1, InjLen, True)
                                End If

                            End If
                        End If
                    End If
                End With
            End If
        Next

    End Sub

    ''' <summary>
    ''' Returns the first team batter in table order who is not ODR, has status 2 on iG and can
    ''' field iPos, or 0. It picks the first match, not the best one.
    ''' </summary>
    Function fGetReplacement(ByVal iT As Integer, ByVal iG As Integer, ByVal iPos As Integer) As Integer
        fGetReplacement = 0
        For i As Integer = 1 To glBattersDB.Count - 1
            With glBattersDB(i)
                If .Team = iT Then
                    If .ODR = False Then
                        If .Profile.INJ(iG, 0) = 2 Then
                            If .Fielding(iPos).Def > 0 Then
                                fGetReplacement = i
                                Exit For
                            End If
                        End If
                    End If
                End If
            End With
        Next
    End Function

    ''' <summary>
    ''' Finds the first position from 2 to 9 with no uninjured active fielder on iG, and returns the
    ''' first bench batter with status 2 who can play it. If no such player exists for one position,
    ''' the next uncovered position is tried; 0 means none was found.
    ''' </summary>
    Function fCheckTradePos(ByVal iT As Integer, ByVal iG As Integer) As Integer
        fCheckTradePos = 0
        Dim BatPos(9) As Integer

        ReDim BatPos(9)
        For i As Integer = 1 To glBattersDB.Count - 1
            With glBattersDB(i)
                If .Team = iT Then
                    If .ODR = True Then
                        If .Profile.INJ(iG, 0) < 1 Then
                            'Not Injured so count positions
                            For m As Integer = 2 To 9
                                If .Fielding(m).Def > 0 Then
                                    BatPos(m) += 1
                                End If
                            Next
                        End If
                    End If
                End If
            End With
        Next

        'Check For Position Problem
        Dim Position As Integer = 0
        For m As Integer = 2 To 9
            If BatPos(m) = 0 Then
                For j As Integer = 1 To glBattersDB.Count - 1
                    With glBattersDB(j)
                        If .Team = iT Then
                            If .ODR = False Then
                                If .Profile.INJ(iG, 0) = 2 Then
                                    If .Fielding(m).Def > 0 Then
                                        Position = j
                                        Exit For
                                    End If
                                End If
                            End If
                        End If
                    End With
                Next
            End If
            ' Exiting here stops at the first position that produced a candidate.
            If Position > 0 Then
                Exit For
            End If
        Next
        Return Position
    End Function

    ''' <summary>
    ''' Chooses a bench batter to cover an injured batter for Missed games after Game. It prefers
    ''' his main position and scores candidates by playing time, then sets the winner's status 2
    ''' entries to 0 and records ReplacedBy.
    ''' </summary>
    Sub FindRoster25Replacement(ByVal pID As Integer, ByVal tID As Integer, ByVal Game As Integer, ByVal Missed As Integer, Optional ByVal Trade As Boolean = False)
        'Reset Injuryy Profiles
        'Games Played
        Dim GP() As Integer
        GP = New Integer(0) {}
        Dim GPCount As Integer = 0

        'Games Played in Position
        Dim GPP() As Integer
        GPP = New Integer(0) {}

        'Games Played Total
        Dim TGP As Integer = 0

        Dim hGPP As Integer = 10
        Dim TR As Integer = 0

        Dim tPos As Integer = 0
        Dim cGPP As Integer = 0

        Dim ZID As Integer = glPitchersDB.Count
        Dim b As Integer = -1
        Dim Best As Integer = 0
        Dim Val As Integer = 0
        Dim InPos As Boolean = False
        Dim rTeam As Integer = 0
        Dim rID As Integer = 0
        Dim Replacement As Integer = 0

        'Trade has replacement
        Dim BGP As Integer = 0
        Dim bpl As Boolean = False
        Dim bnl As Boolean = False
        Dim j As Integer = 0
        Dim d As Integer = 0
        ' On a trade refresh, the previous replacement is reused if he is still non-ODR with
        ' status 2 on Game.
        If Trade = True And glBattersDB(pID).ReplacedBy > 0 Then
            'Need to check if still injured
            With glBattersDB(glBattersDB(pID).ReplacedBy)
                If .ODR = False Then
                    If .Profile.INJ(Game, 0) = 2 Then
                        Replacement = glBattersDB(pID).ReplacedBy
                    End If
                End If
            End With
        End If

        If Replacement = 0 Then


            'Smallest Interest
            hGPP = 10
            ' tPos becomes a position whose ScaleFG value is more than double the current best,
            ' starting from a threshold of 20. Example: 50 at position 3 sets tPos 3; a later 90
            ' does not beat 100, so tPos stays 3. If nothing exceeds 20, every position is
            ' allowed.
            For k As Integer = 2 To 10
                If glBattersDB(pID).Profile.ScaleFG(k) > hGPP * 2 Then
                    hGPP = glBattersDB(pID).Profile.ScaleFG(k)
                    tPos = k
                End If
            Next
            ' Candidates are team batters who are not ODR and have status 2 on the first missed
            ' day.
            For ID As Integer = 1 To glBattersDB.Count - 1
                If glBattersDB(ID).Team = tID Then
                    If glBattersDB(ID).Profile.INJ(Game + 1, 0) = 2 Then
                        If glBattersDB(ID).ODR = False Then
                            Dim ok As Boolean = False
                            If tPos = 0 Then
                                ok = True
                            Else
                                If glBattersDB(ID).Profile.ScaleFG(tPos) > 0 Then
                                    ok = True
                                End If
                            End If
                            If ok = True Then
                                GPCount += 1
                                ReDim Preserve GP(GPCount)
                                ReDim Preserve GPP(GPCount)
                                GP(GPCount) = ID
                                'Get CGPP for this Guy
                                cGPP = glBattersDB(ID).Profile.ScalePA
                                If glBattersDB(ID).Games > 0 Then
                                    cGPP *= glTeamGamesDB(tID).Games(0) / glBattersDB(ID).Games
                                End If
                                'Deduct guys games in game
                                Dim rID1 As Integer = 0
                                Dim rTeam1 As Integer = 0
                                ' If several slots match the team, the last one wins. The games in
                                ' that slot's Data(25, 0, 0) are then subtracted from the score.
                                For i1 As Integer = 0 To 5
                                    If glUIDDB(glBattersDB(ID).UID).TeamBT(i1) = tID Then
                                        rTeam1 = glUIDDB(glBattersDB(ID).UID).TeamBS(i1)
                                    End If
                                Next
                                If rTeam1 > 0 Then
                                    cGPP -= glPTStatsB(rTeam1).Data(25, 0, 0)
                                End If
                                'Guys have not played mean guys played full season. So shorten this guy length by that amount added per position
                                If glBattersDB(ID).TradeG > 0 Then
                                    ' A positive TradeG scales the score by Games(0) / TradeG, and
                                    ' the score is then floored at 1.
                                    cGPP *= glTeamGamesDB(tID).Games(0) / glBattersDB(ID).TradeG
                                End If


                                If cGPP < 1 Then
                                    cGPP = 1
                                End If

                                ' The highest score wins, and ties keep the earlier row. GP, GPP
                                ' and TR collect the same figures for every candidate.
                                If cGPP > Best Then
                                    Best = cGPP
                                    Replacement = ID
                                End If

                                'Now lets get Total GPP
                                GPP(GPCount) += cGPP
                                TR += cGPP


                            End If
                        End If
                    End If
                End If
            Next

            ' When no one matched the position filter, the same scoring runs over every eligible
            ' bench batter.
            If GPCount = 0 Then
                'This occurs when original emergency guy from game in effect emergency pitchers are out
                'TradeRelease yet does not have a tradereplacement
                'so spin through everyone when GPCount = 0
                For ID As Integer = 1 To glBattersDB.Count - 1
                    If glBattersDB(ID).Team = tID Then
                        If glBattersDB(ID).Profile.INJ(Game + 1, 0) = 2 Then
                            If glBattersDB(ID).ODR = False Then
                                GPCount += 1
                                ReDim Preserve GP(GPCount)
                                ReDim Preserve GPP(GPCount)
                                GP(GPCount) = ID
                                'Get CGPP for this Guy
                                cGPP = glBattersDB(ID).Profile.ScalePA
                                If glBattersDB(ID).Games > 0 Then
                                    cGPP *= glTeamGamesDB(tID).Games(0) / glBattersDB(ID).Games
                                End If
                                'Deduct guys games in game
                                Dim rID1 As Integer = 0
                                Dim rTeam1 As Integer = 0
                                For i1 As Integer = 0 To 5
                                    If glUIDDB(glBattersDB(ID).UID).TeamBT(i1) = tID Then
                                        rTeam1 = glUIDDB(glBattersDB(ID).UID).TeamBS(i1)
                                    End If
                                Next
                                If rTeam1 > 0 Then
                                    cGPP -= glPTStatsB(rTeam1).Data(25, 0, 0)
                                End If
                                'Guys have not played mean guys played full season. So shorten this guy length by that amount added per position
                                If glBattersDB(ID).TradeG > 0 Then
                                    cGPP *= glTeamGamesDB(tID).Games(0) / glBattersDB(ID).TradeG
                                End If
                                If cGPP < 1 Then
                                    cGPP = 1
                                End If

                                'Now lets get Total GPP
                                GPP(GPCount) += cGPP
                                TR += cGPP

                                'Get best made certain that would give highest figure on average
                                If cGPP > Best Then
                                    Best = cGPP
                                    Replacement = ID
                                End If

                            End If
                        End If
                    End If
                Next

            End If

            If GPCount = 0 Then
                'Added for a team that had guys for positions but not needed so counter was >0 so no replacement had meant he remain permanently injured
                ' no replacements were chosen
                'Take Best of everything available added here Sat 10/23/2010 in case it breaks something
                For ID As Integer = 1 To glBattersDB.Count - 1
                    If glBattersDB(ID).Team = tID Then
                        If glBattersDB(ID).Profile.INJ(Game + 1, 0) = 2 Then
                            If glBattersDB(ID).ODR = False Then
                                GPCount += 1
                                ReDim Preserve GP(GPCount)
                                ReDim Preserve GPP(GPCount)
                                GP(GPCount) = ID
                                'Get CGPP for this Guy
                                cGPP = glBattersDB(ID).Profile.ScalePA
                                If glBattersDB(ID).Games > 0 Then
                                    cGPP *= glTeamGamesDB(tID).Games(0) / glBattersDB(ID).Games
                                End If
                                'Deduct guys games in game
                                Dim rID1 As Integer = 0
                                Dim rTeam1 As Integer = 0
                                For i1 As Integer = 0 To 5
                                    If glUIDDB(glBattersDB(ID).UID).TeamBT(i1) = tID Then
                                        rTeam1 = glUIDDB(glBattersDB(ID).UID).TeamBS(i1)
                                    End If
                                Next
                                If rTeam1 > 0 Then
                                    cGPP -= glPTStatsB(rTeam1).Data(25, 0, 0)
                                End If
                                'Guys have not played mean guys played full season. So shorten this guy length by that amount added per position
                                If glBattersDB(ID).TradeG > 0 Then
                                    cGPP *= glTeamGamesDB(tID).Games(0) / glBattersDB(ID).TradeG
                                End If
                                If cGPP < 1 Then
                                    cGPP = 1
                                End If

                                'Now lets get Total GPP
                                GPP(GPCount) += cGPP
                                TR += cGPP

                                'Get best made certain that would give highest figure on average
                                If cGPP > Best Then
                                    Best = cGPP
                                    Replacement = ID
                                End If

                            End If
                        End If
                    End If
                Next

            End If
        End If


        ' Without a candidate, nothing is changed, and the injured batter keeps his previous
        ' ReplacedBy.
        If Replacement = 0 Then
            Exit Sub
        End If
        glBattersDB(pID).ReplacedBy = Replacement
        ' Only the replacement's status 2 days inside the span are switched to 0; other statuses
        ' are left as they are.
        For j = 1 To Missed
            If glBattersDB(Replacement).Profile.INJ(Game + j, 0) = 2 Then
                glBattersDB(Replacement).Profile.INJ(Game + j, 0) = 0
            End If
        Next

    End Sub

    ''' <summary>
    ''' Picks a replacement pitcher by role: a closer for a closer, a starter when fewer than six
    ''' active starters are healthy, otherwise a reliever, with any pitcher as a final fallback. It
    ''' then switches his status 2 days to 0 for the span.
    ''' </summary>
    Sub FindRoster25Pitcher(ByVal pID As Integer, ByVal tID As Integer, ByVal Game As Integer, ByVal Missed As Integer, Optional ByVal Trade As Boolean = False)

        'Preferences for Starter, Relief, Closer
        Dim [Type] As Integer = glPitchersDB(pID).Profile.ScaleGS

        Dim Replacement As Integer = 0
        If Replacement = 0 Then
            Dim IDS As Integer = 0
            ' IDS counts active starters with a status below 1 on Game+1. It is counted only when
            ' the injured pitcher is a starter, so for anyone else it stays 0.
            If [Type] > 0 Then
                'Starter
                For mc As Integer = 1 To glPitchersDB.Count - 1
                    With glPitchersDB(mc)
                        If .Team = tID Then
                            If .ODR Then
                                If .Profile.ScaleGS > 0 Then
                                    If .Profile.INJ(Game + 1, 0) < 1 Then
                                        IDS += 1
                                    End If
                                End If
                            End If
                        End If
                    End With
                Next
            End If
            ' Closer check comes first, so a closer who also starts is replaced by a closer or
            ' reliever.
            If fISCloser(pID) Then
                Replacement = FindCloser25(tID, Game + 1)
                If Replacement = 0 Then
                    'if no closer look for reliever
                    Replacement = FindReliever25(tID, Game + 1)
                End If
            Else
                ' With fewer than six healthy active starters another starter is wanted; otherwise
                ' a reliever is enough.
                If IDS < 6 Then
                    'If only five starters get one
                    Replacement = FindStarter25(tID, Game + 1)
                Else
                    Replacement = FindReliever25(tID, Game + 1)
                End If
            End If
            If Replacement = 0 Then
                Replacement = FindAnyPitcher25(tID, Game + 1)
            End If
        End If

        If Replacement = 0 Then
            Exit Sub
        End If
        ' ReplacedBy is what FindODRReplacementTrade later checks before choosing again.
        glPitchersDB(pID).ReplacedBy = Replacement
        For j As Integer = 1 To Missed
            If glPitchersDB(Replacement).Profile.INJ(Game + j, 0) = 2 Then
                glPitchersDB(Replacement).Profile.INJ(Game + j, 0) = 0
            End If
            Dim b As Object
            ' Both of the replacement's records are updated day by day so they stay in step.
            b = GetPitcherBatID(Replacement, tID)
            If glBattersDB(b).Profile.INJ(Game + j, 0) = 2 Then
                glBattersDB(b).Profile.INJ(Game + j, 0) = 0
            End If
        Next

    End Sub

End Module
