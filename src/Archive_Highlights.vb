' Records game highlights into the shared list glHighlightsDB, taking the game from
' glGA(glData.RTSGame). Each highlight is created by AddNewHighlight with a numeric type code and
' a bold level. The stats and detail routines then fill fields on the last entry in the list, so
' they must run straight after the matching add and before any other highlight is appended. The
' detail routines replay the current game's play-by-play list from index 1 to find the play where
' the feat happened. StopStreak reads and clears a batter's streak record, while HighlightMultiHR
' and Highlight10K fold repeat feats into an existing entry instead of adding a new one.
Option Explicit On

Module Archive_Highlights
    ''' <summary>
    ''' Appends a new entry, so it always lands at index Count - 1, the position every other routine
    ''' in this module writes to afterwards.
    ''' </summary>
    Sub AddNewHighlight(ByVal g As Integer, ByVal Stat As Integer, ByVal Team As Integer, ByVal UID As Integer, ByVal Type As Integer, ByVal Bold As Integer)
        Dim q As New c_HighlightsDB
        q.Game = g
        q.Stat = Stat
        q.Team = Team
        q.UID = UID
        q.type = Type
        q.Bold = Bold
        glHighlightsDB.Add(q)
    End Sub
    Public Sub StopStreak(ByVal UID As Integer, ByVal iT As Integer)
        ' Only a streak length in Data(2) of 15 or more is archived; 14 is skipped. Data(1)
        ' becomes the highlight's team and Data(0) goes into Score(0), with game 0 and type 8.
        If glBatStreaksDB(UID).Data(2) > 14 Then
            AddNewHighlight(0, CInt(glBatStreaksDB(UID).Data(2)), CInt(glBatStreaksDB(UID).Data(1)), UID, 8, 0)
            ' Score(1) takes the current game's id and inn takes iT, filled on the entry just
            ' appended.
            glHighlightsDB(glHighlightsDB.Count - 1).Score(1) = glGA(glData.RTSGame).id
            glHighlightsDB(glHighlightsDB.Count - 1).Score(0) = CInt(glBatStreaksDB(UID).Data(0))
            glHighlightsDB(glHighlightsDB.Count - 1).inn = iT
        End If

        ' The reset runs whether or not a highlight was made, so every stopped streak starts again
        ' from zero.
        glBatStreaksDB(UID).Data(0) = 0
        glBatStreaksDB(UID).Data(1) = 0
        glBatStreaksDB(UID).Data(2) = 0
    End Sub
    Public Sub Highlight5Hits(ByVal iT As Integer, ByVal Stat As Integer, ByVal UID As Integer)
        ' The single-call wrappers below differ only in the type code and bold level they pass,
        ' and all tag the entry with the current game's id.
        AddNewHighlight(glGA(glData.RTSGame).id, Stat, iT, UID, 1, 3)
    End Sub
    Public Sub HighlightBatStats(ByVal stats As c_BatStats)
        ' Fills GameStats slots 1 to 7 of the newest entry from column 0 of each stats array; slot
        ' 0 is left alone, and a call with no prior add overwrites whatever entry is last.
        With glHighlightsDB(glHighlightsDB.Count - 1)
            .GameStats(1) = stats.AB(0)
            .GameStats(2) = stats.Runs(0)
            .GameStats(3) = stats.Hits(0, 0)
            .GameStats(4) = stats.Hits(2, 0)
            .GameStats(5) = stats.Hits(3, 0)
            .GameStats(6) = stats.Hits(4, 0)
            .GameStats(7) = stats.RBI(0)
        End With
    End Sub
    Public Sub HighlightCatcherStats(ByVal stats As c_BatStats)
        With glHighlightsDB(glHighlightsDB.Count - 1)
            ' Catcher and fielding variants use only slots 1 to 3 and 1 to 4, so later slots keep
            ' their previous values.
            .GameStats(1) = stats.Field.sB
            .GameStats(2) = stats.Field.CS
            .GameStats(3) = stats.Field.PB
        End With
    End Sub
    Public Sub HighlightFieldStats(ByVal stats As c_BatStats)
        With glHighlightsDB(glHighlightsDB.Count - 1)
            .GameStats(1) = stats.Field.PutOut(0)
            .GameStats(2) = stats.Field.Assist(0)
            .GameStats(3) = stats.Field.FError(0)
            .GameStats(4) = stats.Field.DP(0)
        End With
    End Sub
    Public Sub HighlightPitchStats(ByVal stats As c_PitchStats)
        With glHighlightsDB(glHighlightsDB.Count - 1)
            ' Pitching lines fill slots 1 to 7 the same way, with Hits(0, 0) and Hits(4, 0) both
            ' taken from column 0.
            .GameStats(1) = stats.IP(0)
            .GameStats(2) = stats.Hits(0, 0)
            .GameStats(3) = stats.r(0)
            .GameStats(4) = stats.eR(0)
            .GameStats(5) = stats.BB(0)
            .GameStats(6) = stats.k(0)
            .GameStats(7) = stats.Hits(4, 0)
        End With
    End Sub
    Public Sub Highlight3Errors(ByVal iT As Integer, ByVal Stat As Integer, ByVal UID As Integer)
        AddNewHighlight(glGA(glData.RTSGame).id, Stat, iT, UID, 32, 3)
    End Sub
    Public Sub HighlightGame(ByVal Type As Integer, ByVal Stat As Integer, ByVal Team As Integer)
        ' Team-level highlight, so UID is 0 and Team carries the team id.
        AddNewHighlight(glGA(glData.RTSGame).id, Stat, Team, 0, Type, 3)
    End Sub
    Public Sub Highlight3Assists(ByVal iT As Integer, ByVal Stat As Integer, ByVal UID As Integer)
        AddNewHighlight(glGA(glData.RTSGame).id, Stat, iT, UID, 33, 2)
    End Sub
    Public Sub Highlight5DP(ByVal iT As Integer, ByVal Stat As Integer, ByVal UID As Integer)
        AddNewHighlight(glGA(glData.RTSGame).id, Stat, iT, UID, 34, 4)
    End Sub
    Public Sub Highlight3CS(ByVal iT As Integer, ByVal Stat As Integer, ByVal UID As Integer)
        AddNewHighlight(glGA(glData.RTSGame).id, Stat, iT, UID, 35, 2)
    End Sub
    Public Sub Highlight5SB(ByVal iT As Integer, ByVal Stat As Integer, ByVal UID As Integer)
        AddNewHighlight(glGA(glData.RTSGame).id, Stat, iT, UID, 36, 1)
    End Sub
    Public Sub HighlightGS(ByVal iT As Integer, ByVal Stat As Integer, ByVal UID As Integer)
        ' The details routine must follow the add because it writes GS fields into the entry just
        ' created.
        AddNewHighlight(glGA(glData.RTSGame).id, Stat, iT, UID, 9, 0)
        HighlightGSDetails(iT, UID)
    End Sub
    Public Sub HighlightGSDetails(ByVal iT As Integer, ByVal UID As Integer)
        ' Play index 0 is skipped. b counts slots equal to 8 across the four BaseResult and four
        ' ThrowBaseResult values of a play, so it ranges from 0 to 8.
        For i = 1 To glGA(glData.RTSGame).PBP.Count - 1
            With glGA(glData.RTSGame).PBP(i)
                Dim b As Integer = 0
                For j = 0 To 3
                    If .BaseResult(j) = 8 Then b += 1
                    If .ThrowBaseResult(j) = 8 Then b += 1
                Next
                ' Plays batted by team iT add to GSScore(0) and plays by the other side add to
                ' GSScore(1), building a running score from both teams' plays.
                If glGA(glData.RTSGame).Team(.BatTeam).id = iT Then
                    ' The batter's UID is resolved from BatStats(.Batter).id through BatRosterID
                    ' into glBattersDB.
                    If glBattersDB(glGA(glData.RTSGame).Team(.BatTeam).BatRosterID(glGA(glData.RTSGame).Team(.BatTeam).BatStats(.Batter).id)).UID = UID Then
                        ' The play with Result 10 and exactly four counted slots is the slam. It
                        ' records inning, outs and the UID of the pitcher on team 1 - .BatTeam,
                        ' then leaves before adding its own b. For example, if the team had 2 runs
                        ' from earlier plays, GSScore(0) stays 2.
                        If .Result = 10 And b = 4 Then
                            glHighlightsDB(glHighlightsDB.Count - 1).GSInn = .Inns
                            glHighlightsDB(glHighlightsDB.Count - 1).GSOuts = .Outs
                            glHighlightsDB(glHighlightsDB.Count - 1).GSPitcher = glPitchersDB(glGA(glData.RTSGame).Team(1 - .BatTeam).PitchRosterID(glGA(glData.RTSGame).Team(1 - .BatTeam).PitchStats(.Pitcher).id)).UID
                            Exit For
                        End If
                    End If
                    glHighlightsDB(glHighlightsDB.Count - 1).GSScore(0) += b
                Else
                    glHighlightsDB(glHighlightsDB.Count - 1).GSScore(1) += b
                End If
            End With
        Next i
    End Sub
    Public Sub HighlightGSWO(ByVal iT As Integer, ByVal Stat As Integer, ByVal UID As Integer)
        ' Same as HighlightGS but with type 10, sharing the same detail replay.
        AddNewHighlight(glGA(glData.RTSGame).id, Stat, iT, UID, 10, 0)
        HighlightGSDetails(iT, UID)
    End Sub
    Public Sub Highlight3Doubles(ByVal iT As Integer, ByVal Stat As Integer, ByVal UID As Integer)
        AddNewHighlight(glGA(glData.RTSGame).id, Stat, iT, UID, 2, 4)
    End Sub
    Public Sub Highlight2Triples(ByVal iT As Integer, ByVal Stat As Integer, ByVal UID As Integer)
        AddNewHighlight(glGA(glData.RTSGame).id, Stat, iT, UID, 3, 5)
    End Sub
    Public Sub HighlightCycle(ByVal iT As Integer, ByVal Stat As Integer, ByVal UID As Integer)
        'Adds the cycle highlight
        AddNewHighlight(glGA(glData.RTSGame).id, Stat, iT, UID, 6, -1)
        'Builds the type of hits needed to determine the style of cycle
        Dim Cycle(4) As Boolean
        ' t = Result - 6 maps Results 7 to 10 onto Cycle(1) to Cycle(4); Cycle(0) is never set.
        ' Repeated hit kinds are ignored, so CycleCnt only counts distinct kinds.
        Dim CycleCnt As Integer = 0
        For j = 1 To glGA(glData.RTSGame).PBP.Count - 1
            With glGA(glData.RTSGame).PBP(j)
                'Step 1 make sure the guy hitting is a guy on the team that requested the highlight
                If glGA(glData.RTSGame).Team(.BatTeam).id = iT Then
                    If glBattersDB(glGA(glData.RTSGame).Team(.BatTeam).BatRosterID(glGA(glData.RTSGame).Team(.BatTeam).BatStats(.Batter).id)).UID = UID Then
                        Dim t As Integer = .Result - 6
                        If t > 0 And t < 5 Then
                            If Cycle(t) = False Then
                                'If they have a hit like a single, double, triple, HR
                                'Then Enter it into the CycleArray if it isn't already logged in there
                                Cycle(t) = True
                                CycleCnt += 1
                                'Then test if the "Bool" array has atleast for different "fields" which would trigger the highlight
                                If CycleCnt = 4 Then
                                    ' The kind that completed the set is stored. For example, a
                                    ' single, a double and a home run followed by Result 9 gives t
                                    ' = 3, so CycleHitType is 3 and CycleInn is that play's
                                    ' inning.
                                    glHighlightsDB(glHighlightsDB.Count - 1).CycleHitType = t
                                    glHighlightsDB(glHighlightsDB.Count - 1).CycleInn = .Inns
                                    Exit For
                                End If
                            End If
                        End If
                    End If
                End If
            End With
        Next j
    End Sub
    Public Sub Highlight3HR(ByVal iT As Integer, ByVal Stat As Integer, ByVal UID As Integer)
        AddNewHighlight(glGA(glData.RTSGame).id, Stat, iT, UID, 4, 6)
    End Sub
    Public Sub HighlightMultiHR(ByVal iT As Integer, ByVal Stat As Integer, ByVal UID As Integer)
        ' Searches the whole list for a type 7 entry with this UID, from any game. A match gains
        ' one in Stat, and iT is noted in Score(0), then in Score(1), when it differs from the
        ' entry's Team and from Score(0); a third distinct team is not kept.
        For i = 0 To glHighlightsDB.Count - 1
            With glHighlightsDB(i)
                If .type = 7 Then
                    If .UID = UID Then
                        .Stat += 1
                        If iT <> .Team Then
                            If .Score(0) = 0 Then
                                .Score(0) = iT
                            ElseIf iT <> .Score(0) Then
                                If .Score(1) = 0 Then .Score(1) = iT
                            End If
                        End If
                        Exit Sub
                    End If
                End If
            End With
        Next i
        ' Reached only when no entry matched; the new entry starts with Stat 1 and the Stat
        ' argument is unused.
        AddNewHighlight(glGA(glData.RTSGame).id, 1, iT, UID, 7, 4)
    End Sub
    Public Sub Highlight10K(ByVal iT As Integer, ByVal Stat As Integer, ByVal UID As Integer)
        ' Same merge logic as HighlightMultiHR but for type 26 entries.
        For i = 0 To glHighlightsDB.Count - 1
            With glHighlightsDB(i)
                If .type = 26 Then
                    If .UID = UID Then
                        .Stat += 1
                        If iT <> .Team Then
                            If .Score(0) = 0 Then
                                .Score(0) = iT
                            ElseIf iT <> .Score(0) Then
                                If .Score(1) = 0 Then .Score(1) = iT
                            End If
                        End If
                        Exit Sub
                    End If
                End If
            End With
        Next i
        ' The first occurrence creates a type 26 entry with Stat 1.
        AddNewHighlight(glGA(glData.RTSGame).id, 1, iT, UID, 26, 4)
    End Sub
    Public Sub Highlight6RBI(ByVal iT As Integer, ByVal Stat As Integer, ByVal UID As Integer)
        AddNewHighlight(glGA(glData.RTSGame).id, Stat, iT, UID, 5, 7)
    End Sub
    Public Sub Highlight12K(ByVal iT As Integer, ByVal Stat As Integer, ByVal UID As Integer)
        AddNewHighlight(glGA(glData.RTSGame).id, Stat, iT, UID, 25, 6)
    End Sub
    Public Sub HighlightCGS(ByVal iT As Integer, ByVal Stat As Integer, ByVal UID As Integer)
        AddNewHighlight(glGA(glData.RTSGame).id, Stat, iT, UID, 24, 3)
    End Sub
    Public Sub HighLightHit0(ByVal sT As Integer)
        'Add new highlight
        AddNewHighlight(glGA(glData.RTSGame).id, 0, glGA(glData.RTSGame).Team(sT).id, 0, 22, 2)
        'Add Pitchers
        For j = 1 To glGA(glData.RTSGame).Team(sT).PitchStats.Count - 1
            Dim p As Integer = glGA(glData.RTSGame).Team(sT).PitchStats(j).id
            Dim Puid As Integer = glPitchersDB(glGA(glData.RTSGame).Team(sT).PitchRosterID(p)).UID
            ' PitchStats is read from index 1, and only j from 1 to 5 is stored in Pitchers(1) to
            ' Pitchers(5), so any pitchers past the fifth are dropped.
            If j < 6 Then glHighlightsDB(glHighlightsDB.Count - 1).Pitchers(j) = Puid
        Next j
    End Sub
    Public Sub HighLightPerfect(ByVal sT As Integer)
        'Add new highlight
        AddNewHighlight(glGA(glData.RTSGame).id, 0, glGA(glData.RTSGame).Team(sT).id, 0, 21, 2)
        'Add Pitchers
        For j = 1 To glGA(glData.RTSGame).Team(sT).PitchStats.Count - 1
            Dim p As Integer = glGA(glData.RTSGame).Team(sT).PitchStats(j).id
            Dim Puid As Integer = glPitchersDB(glGA(glData.RTSGame).Team(sT).PitchRosterID(p)).UID
            ' Perfect games use type 21 with the same pitcher list, capped at five.
            If j < 6 Then glHighlightsDB(glHighlightsDB.Count - 1).Pitchers(j) = Puid
        Next j
    End Sub
    Public Sub HighLightHit1(ByVal sT As Integer)
        'Add new highlight
        AddNewHighlight(glGA(glData.RTSGame).id, 0, glGA(glData.RTSGame).Team(sT).id, 0, 23, 2)
        'Add Pitchers
        For j = 1 To glGA(glData.RTSGame).Team(sT).PitchStats.Count - 1
            Dim p As Integer = glGA(glData.RTSGame).Team(sT).PitchStats(j).id
            Dim Puid As Integer = glPitchersDB(glGA(glData.RTSGame).Team(sT).PitchRosterID(p)).UID
            ' Same five-pitcher cap as the other no-hit entries, here with type 23.
            If j < 6 Then glHighlightsDB(glHighlightsDB.Count - 1).Pitchers(j) = Puid
        Next j

        'Add at bats
        For j = 1 To glGA(glData.RTSGame).PBP.Count - 1
            ' 1 - BatTeam is the fielding side, so matching sT selects plays where sT's pitchers
            ' were on the mound.
            Dim iT As Integer = 1 - glGA(glData.RTSGame).PBP(j).BatTeam
            If iT = sT Then
                Dim i As Integer = glGA(glData.RTSGame).PBP(j).Result - 6
                ' The first play with Result 7 to 10 is the hit allowed; its inning, outs and hit
                ' kind (1 to 4) are stored, and the loop stops. If no such play exists, these
                ' fields keep their defaults.
                If i > 0 And i < 5 Then
                    'They have a hit
                    glHighlightsDB(glHighlightsDB.Count - 1).NoHitterInn = glGA(glData.RTSGame).PBP(j).Inns
                    glHighlightsDB(glHighlightsDB.Count - 1).NoHitterOuts = glGA(glData.RTSGame).PBP(j).Outs
                    glHighlightsDB(glHighlightsDB.Count - 1).NoHitterHitType = i
                    Exit For
                End If
            End If
        Next j
    End Sub
End Module
