' Turns the season's highlight records into encyclopedia entries. AddGameHighlights walks
' glHighlightsDB. For single-game types it appends a c_EncGame summary and a c_EncHighlights entry
' that points back to it. Hit streaks instead become c_EncHitStreak entries whose totals come from
' the batting log. Each game is reloaded into slot 0 of glGA and boxed before its per-type stats
' are filled, and AddPitcherP01 reads pitcher lines from that loaded game, so it must run after
' the load. GetHighlightText builds the descriptive sentence for a few types, and fIsPitcherEnc
' separately compares a batter's RealF_T totals with his linked pitcher record.
Partial Module Enc_Create

    ''' <summary>
    ''' Returns the linked pitcher's Age when that pitcher's innings exceed the batter's summed
    ''' RealF_T(1, 2..9). It returns 0 otherwise, including when no pitcher record matches the
    ''' batter's team.
    ''' </summary>
    Function fIsPitcherEnc(ByVal sB As Integer) As Integer
        Dim IPT As Integer = 0
        Dim IP As Integer = 0
        Dim PID As Integer = 0

        Dim iPID As Integer

        'Calculate IP
        For j = 2 To 9
            ' Only columns 2 through 9 of row 1 are added; columns 0 and 1 are left out of the
            ' total.
            IPT = IPT + glBattersDB(sB).Stats.RealF_T(1, j)
        Next


        'Get PID
        iPID = 0
        ' Scans the six reverse-link slots of the player's UID entry and takes the first whose
        ' team equals the batter's current team. With no match iPID stays 0, and the function
        ' returns 0 just below.
        For j = 0 To 5
            If glUIDDB(glBattersDB(sB).UID).ReverseID_PT(j) = glBattersDB(sB).Team Then
                iPID = glUIDDB(glBattersDB(sB).UID).ReverseID_PID(j)
                Exit For
            End If
        Next

        'Calculate Pitcher IP
        If iPID = 0 Then Return 0
        ' The quotient of Real_T IP and 3 is stored in an Integer, so it is rounded: 301 gives
        ' 100.33, stored as 100. With IPT 40 the next test passes and the age is returned.
        IP = glPitchersDB(iPID).Stats.Real_T(SR.Real_T.IP) / 3
        ' Strict less-than, so equal totals also return 0.
        If IPT < IP Then

            Return glPitchersDB(iPID).Age
        End If
        Return 0

    End Function

    ''' <summary>
    ''' Processes every highlight in order. Types not named in either Case are skipped, and iYear is
    ''' stamped on each game summary instead of a schedule year.
    ''' </summary>
    Sub AddGameHighlights(ByVal iYear As Integer)

        For i = 0 To glHighlightsDB.Count - 1
            Dim iGame As Integer
            Dim iType As Integer
            iGame = glHighlightsDB(i).Game
            iType = glHighlightsDB(i).type

            'Game Highlights
            Select Case iType
                ' Column 2 of glEncyclopedia.Highlights flags the type as seen in the playoffs and
                ' column 1 in the regular season.
                Case 1, 2, 3, 4, 5, 6, 10, 21, 22, 23, 25, 31, 32, 33, 34, 35, 36, 51 To 65
                    'No Hitter, Perfect Game, Historic Strikeout
                    If glEncyclopedia.Playoff Then
                        glEncyclopedia.Highlights(glHighlightsDB(i).type, 2) = True
                    Else
                        glEncyclopedia.Highlights(glHighlightsDB(i).type, 1) = True
                    End If
                    ' The new game is the last element, and its index (Count - 1) becomes the
                    ' highlight's GID below, so no other game may be added between the two
                    ' appends.
                    glEncGames.Add(New c_EncGame)

                    With glEncGames(glEncGames.Count - 1)
                        .Day = glScheduleDB(iGame).Day
                        .Month = glScheduleDB(iGame).Month
                        .Year = iYear

                        .Teams(0) = mTeamID(glScheduleDB(iGame).Team(0))
                        .Teams(1) = mTeamID(glScheduleDB(iGame).Team(1))

                        ' Runs come from row 0 of Score for both sides.
                        .Runs(0) = glScheduleDB(iGame).Score(0, 0)
                        .Runs(1) = glScheduleDB(iGame).Score(0, 1)

                        .Hits(0) = glScheduleDB(iGame).Hits(0)
                        .Errors(0) = glScheduleDB(iGame).Errors(0)

                        .Hits(1) = glScheduleDB(iGame).Hits(1)
                        .Errors(1) = glScheduleDB(iGame).Errors(1)

                        ' Winner is set only when side 1 outscored side 0; ties and side-0 wins
                        ' keep the value a new c_EncGame starts with.
                        If .Runs(1) > .Runs(0) Then .Winner = 1

                        .Inns = glScheduleDB(iGame).inn

                        ' A positive GamePark wins; otherwise the park of the team in slot 1 is
                        ' used.
                        If glScheduleDB(iGame).GamePark > 0 Then
                            .Park = mParks(glScheduleDB(iGame).GamePark)
                        Else
                            .Park = mParks(glTeamsDB(glScheduleDB(iGame).Team(1)).Park)
                        End If
                    End With

                    glEncHighlights.Add(New c_EncHighlights)

                    With glEncHighlights(glEncHighlights.Count - 1)
                        .Type = glHighlightsDB(i).type
                        .UID = mUIDID(glHighlightsDB(i).UID)
                        .GID = glEncGames.Count - 1
                        .bPlayoff = glEncyclopedia.Playoff

                        ' Resets glGA to one entry and points RTSGame at it, so fLoad_GA fills
                        ' slot 0. AddEncBoxScore and AddPitcherP01 both read that loaded game, so
                        ' this order must be kept.
                        glGA.Clear()
                        glGA.Add(New c_GA)
                        glData.RTSGame = 0
                        fLoad_GA(glHighlightsDB(i).Game, 0, True)
                        AddEncBoxScore(glEncGames.Count - 1, iYear)

                        .HighStat = glHighlightsDB(i).Bold

                        .GameTeam = mTeamID(glHighlightsDB(i).Team)

                        ' Types 21, 22, 23 and 25 get one stats row per qualifying pitcher. Type
                        ' 31 stores only a text of three mapped player IDs. Every other listed
                        ' type gets one row copied from GameStats, plus its text.
                        Select Case glHighlightsDB(i).type
                            Case 21, 22, 23, 25
                                AddPitcherP01(i, glEncHighlights.Count - 1)
                            Case 31             '31-35 are multiplayer events
                                ' Each ID is prefixed with a colon, so the text has the form
                                ' ":a:b:c" with a leading colon.
                                .Text = ":" & mUIDID(glBattersDB(glHighlightsDB(i).Pitchers(1)).UID)
                                .Text = .Text & ":" & mUIDID(glBattersDB(glHighlightsDB(i).Pitchers(2)).UID)
                                .Text = .Text & ":" & mUIDID(glBattersDB(glHighlightsDB(i).Pitchers(3)).UID)
                            Case Else
                                .StatsNew.Add(New c_Stats1_COL_Enc)

                                For k = 0 To 7
                                    .StatsNew(0).Data(k) = glHighlightsDB(i).GameStats(k)
                                Next
                                ' For types 51 through 65, column 0 holds the highlight's Stat
                                ' instead of GameStats(0).
                                If glHighlightsDB(i).type > 50 Then
                                    .StatsNew(0).Data(0) = glHighlightsDB(i).Stat
                                End If

                                .Text = GetHighlightText(i)
                        End Select
                    End With
                    'New Highlight
                Case 8              'Hit Streaks
                    ' Same playoff/regular-season flagging as for game highlights.
                    If glEncyclopedia.Playoff Then
                        glEncyclopedia.Highlights(glHighlightsDB(i).type, 2) = True
                    Else
                        glEncyclopedia.Highlights(glHighlightsDB(i).type, 1) = True
                    End If
                    glEncHitStreaks.Add(New c_EncHitStreak)

                    With glEncHitStreaks(glEncHitStreaks.Count - 1)
                        .StatsNew.Add(New c_Stats1_COL_Enc)

                        .UID = mUIDID(glHighlightsDB(i).UID)
                        .HighStat = glHighlightsDB(i).Stat
                        .bPlayoff = glEncyclopedia.Playoff

                        ' Score(0) and Score(1) hold schedule indices of the streak's first and
                        ' last games. They give the start and end dates here and the game range
                        ' for the totals below.
                        With glScheduleDB(glHighlightsDB(i).Score(0))
                            glEncHitStreaks(glEncHitStreaks.Count - 1).Day(1) = .Day
                            glEncHitStreaks(glEncHitStreaks.Count - 1).Month(1) = .Month
                            glEncHitStreaks(glEncHitStreaks.Count - 1).Year(1) = .Year
                        End With
                        With glScheduleDB(glHighlightsDB(i).Score(1))
                            glEncHitStreaks(glEncHitStreaks.Count - 1).Day(2) = .Day
                            glEncHitStreaks(glEncHitStreaks.Count - 1).Month(2) = .Month
                            glEncHitStreaks(glEncHitStreaks.Count - 1).Year(2) = .Year
                        End With
                    End With

                    'Get Stats
                    For k As Integer = 1 To glLogB_Index(glHighlightsDB(i).UID).Data(0)
                        ' glLogB_Index(UID).Data(0) is the player's log-entry count, and
                        ' Data(1..n) point into glLogB; each entry's Data(1) is its schedule
                        ' index.
                        With glLogB(glLogB_Index(glHighlightsDB(i).UID).Data(k))
                            If .Data(2) <> glHighlightsDB(i).UID Then k = k
                            ' Entries inside the inclusive game range add their Data(4..10) into
                            ' stats columns 1..7.
                            If (.Data(1) >= glHighlightsDB(i).Score(0)) And (.Data(1) <= glHighlightsDB(i).Score(1)) Then
                                Dim Team As Integer
                                For j = 1 To 7
                                    glEncHitStreaks(glEncHitStreaks.Count - 1).StatsNew(0).Data(j) += .Data(j + 3)
                                Next


                                ' Data(53) selects which side of the scheduled game the player's
                                ' team was on.
                                Team = mTeamID(glScheduleDB(.Data(1)).Team(.Data(53)))
                                ' Team keeps up to four distinct teams in order of first
                                ' appearance. The loop stops at an existing match or the first
                                ' empty (0) slot, so a fifth team is not recorded.
                                For j = 0 To 3
                                    If Team = glEncHitStreaks(glEncHitStreaks.Count - 1).Team(j) Then
                                        Exit For
                                    ElseIf glEncHitStreaks(glEncHitStreaks.Count - 1).Team(j) = 0 Then
                                        glEncHitStreaks(glEncHitStreaks.Count - 1).Team(j) = Team
                                        Exit For
                                    End If
                                Next

                            End If
                            ' Leaves the loop once past the last streak game, which relies on the
                            ' player's log entries being in ascending schedule order.
                            If .Data(1) > glHighlightsDB(i).Score(1) Then Exit For
                        End With
                    Next
            End Select
        Next
    End Sub

    ''' <summary>
    ''' Adds one stats row per pitcher of the highlight's team in the game loaded into
    ''' glGA(glData.RTSGame). iEnc is the index of the c_EncHighlights entry being filled.
    ''' </summary>
    Sub AddPitcherP01(ByVal iHigh As Integer, ByVal iEnc As Integer)
        Dim iTeam As Integer = 0
        ' Picks side 1 only when its id matches the highlight team; any other case falls back to
        ' side 0.
        If glGA(glData.RTSGame).Team(1).id = glHighlightsDB(iHigh).Team Then iTeam = 1

        ' Starts at index 1, so PitchStats entry 0 is never copied, and a Count of 1 or less adds
        ' no row.
        For i = 1 To glGA(glData.RTSGame).Team(iTeam).PitchStats.Count - 1
            Dim bContinue As Boolean = True


            With glGA(glData.RTSGame).Team(iTeam).PitchStats(i)
                ' For type 25, only pitchers with at least 12 strikeouts (k(0) of 12 or more) get
                ' a row.
                If glHighlightsDB(iHigh).type = 25 Then
                    If .k(0) < 12 Then bContinue = False
                End If

                If bContinue Then
                    glEncHighlights(iEnc).StatsNew.Add(New c_Stats1_COL_Enc)

                    Dim PID As Integer
                    Dim UID As Integer
                    Dim iUID As Integer

                    PID = glGA(glData.RTSGame).Team(iTeam).PitchStats(i).id
                    ' The PitchStats id indexes PitchRosterID, which gives the glPitchersDB entry
                    ' whose UID is mapped into encyclopedia numbering.
                    UID = glPitchersDB(glGA(glData.RTSGame).Team(iTeam).PitchRosterID(PID)).UID
                    iUID = mUIDID(UID)

                    glEncHighlights(iEnc).StatsNew(glEncHighlights(iEnc).StatsNew.Count - 1).Data(0) = iUID

                    ' Rewritten with the same result for each kept pitcher; if no pitcher
                    ' qualifies, Text is not set here.
                    glEncHighlights(iEnc).Text = GetHighlightText(iHigh)

                    ' Fills columns 1 to 7 in order from IP, Hits(0,0), r, eR, BB, k and
                    ' Hits(4,0); column 0 already holds the mapped UID.
                    For j = 1 To 7
                        Select Case j
                            Case 1
                                glEncHighlights(iEnc).StatsNew(glEncHighlights(iEnc).StatsNew.Count - 1).Data(1) = .IP(0)
                            Case 2
                                glEncHighlights(iEnc).StatsNew(glEncHighlights(iEnc).StatsNew.Count - 1).Data(2) = .Hits(0, 0)
                            Case 3
                                glEncHighlights(iEnc).StatsNew(glEncHighlights(iEnc).StatsNew.Count - 1).Data(3) = .r(0)
                            Case 4
                                glEncHighlights(iEnc).StatsNew(glEncHighlights(iEnc).StatsNew.Count - 1).Data(4) = .eR(0)
                            Case 5
                                glEncHighlights(iEnc).StatsNew(glEncHighlights(iEnc).StatsNew.Count - 1).Data(5) = .BB(0)
                            Case 6
                                glEncHighlights(iEnc).StatsNew(glEncHighlights(iEnc).StatsNew.Count - 1).Data(6) = .k(0)
                            Case 7
                                glEncHighlights(iEnc).StatsNew(glEncHighlights(iEnc).StatsNew.Count - 1).Data(7) = .Hits(4, 0)
                        End Select
                    Next
                End If

            End With


        Next

    End Sub


    ''' <summary>
    ''' Builds text only for types 6, 9, 10 and 23; any other type returns an empty string. fGetTH
    ''' supplies the inning's ordinal text.
    ''' </summary>
    Function GetHighlightText(ByVal iHigh As Integer) As String
        Dim Text As String

        Text = ""
        With glHighlightsDB(iHigh)
            Select Case .type
                Case 6
                    Text = "Completed with "
                    ' A hit type outside 1 to 4 adds no word, so the text runs straight from
                    ' "Completed with " into "in the".
                    Select Case .CycleHitType
                        Case 1
                            Text = Text & "single "
                        Case 2
                            Text = Text & "double "
                        Case 3
                            Text = Text & "triple "
                        Case 4
                            Text = Text & "home run "
                    End Select
                    Text = Text & "in the " & fGetTH(.CycleInn)
                Case 9, 10
                    ' For example, GSInn 9, GSOuts 2 and GSScore 3 and 4 give fGetTH(9), then "
                    ' inning, 2 outs, trailing 3-4, off ", then fGetFullName(GSPitcher).
                    Text = fGetTH(.GSInn) & " inning, " & Format(.GSOuts, "")
                    If .GSOuts = 1 Then Text = Text & " out, " Else Text = Text & " outs, "

                    ' The wording compares GSScore(0) with GSScore(1): higher reads leading, lower
                    ' trailing, equal tied.
                    If .GSScore(0) > .GSScore(1) Then
                        Text = Text & "leading "
                    ElseIf .GSScore(0) < .GSScore(1) Then
                        Text = Text & "trailing "
                    Else
                        Text = Text & "tied "
                    End If
                    Text = Text & Format(.GSScore(0), "") & "-" & Format(.GSScore(1), "")
                    Text = Text & ", off " & fGetFullName(.GSPitcher)
                Case 23         'No-hitter broken up
                    Text = "Broken up with " & Format(.NoHitterOuts, "")
                    ' The singular "out" is used only for exactly one; zero reads "0 outs".
                    If .NoHitterOuts = 1 Then Text = Text & " out " Else Text = Text & " outs "
                    Text = Text & "in the " & fGetTH(.NoHitterInn)
                    Text = Text & " by a "
                    ' Only this sentence ends with a period, and only when the hit type is 1 to 4.
                    Select Case .NoHitterHitType
                        Case 1
                            Text = Text & "single."
                        Case 2
                            Text = Text & "double."
                        Case 3
                            Text = Text & "triple."
                        Case 4
                            Text = Text & "home run."
                    End Select
            End Select
        End With

        Return Text
    End Function


End Module
