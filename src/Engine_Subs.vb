' Adjusts the current game's team state, reached through glGame(glData.RTSGame) and its companion
' glGA entry, when players change roles or come off the bench. The routines do not call one
' another; each reads and writes the shared roster, lineup, score and play-by-play structures
' directly, so the game slot must be set before any of them runs. Together they keep a player's
' batting and pitching entries agreeing on whether he has been used, fill in a missing defensive
' rating from ratings he does have, pick a small code from score, inning and relief figures, and
' write fixed-width substitution records.
Option Strict Off
Option Explicit On

Module Engine_Subs

    ''' <summary>
    ''' Matches UIDS values, trimmed and compared case-insensitively, between the batting and
    ''' pitching rosters of team sT, scanning from index 1 so entry 0 is never touched. A batter
    ''' already in the game forces his pitching entry in and takes one off BullPenPitchers. A batter
    ''' not yet in the game is marked in if his pitching entry already is. The counter only drops
    ''' when a flag actually flips, so running this twice does not count the same pitcher again.
    ''' </summary>
    Public Sub BlockOffPitcherBat(ByVal sT As Integer)
        'this is for the two-just desperation pitchers
        '(only need to add to the batting side)
        Dim iBatter As Integer
        Dim iPitcher As Integer
        For iBatter = 1 To glGame(glData.RTSGame).glTeam(sT).BatRoster.Count - 1
            If glGame(glData.RTSGame).glTeam(sT).BatRoster(iBatter).InGame = True Then
                For iPitcher = 1 To glGame(glData.RTSGame).glTeam(sT).PitchRoster.Count - 1
                    If LCase(Trim(glGame(glData.RTSGame).glTeam(sT).PitchRoster(iPitcher).UIDS)) = LCase(Trim(glGame(glData.RTSGame).glTeam(sT).BatRoster(iBatter).UIDS)) Then
                        If glGame(glData.RTSGame).glTeam(sT).PitchRoster(iPitcher).InGame = False Then
                            glGame(glData.RTSGame).glTeam(sT).PitchRoster(iPitcher).InGame = True
                            glGame(glData.RTSGame).Team(sT).BullPenPitchers -= 1
                            ' Leaving after the first flip keeps a second unused pitching entry
                            ' with the same UIDS from costing the bullpen count another pitcher.
                            Exit For
                        End If
                    End If
                Next
            Else
                For iPitcher = 1 To glGame(glData.RTSGame).glTeam(sT).PitchRoster.Count - 1
                    If LCase(Trim(glGame(glData.RTSGame).glTeam(sT).PitchRoster(iPitcher).UIDS)) = LCase(Trim(glGame(glData.RTSGame).glTeam(sT).BatRoster(iBatter).UIDS)) Then
                        If glGame(glData.RTSGame).glTeam(sT).PitchRoster(iPitcher).InGame = True Then
                            ' Only the batter's flag changes on this path; BullPenPitchers is left
                            ' as it is.
                            glGame(glData.RTSGame).glTeam(sT).BatRoster(iBatter).InGame = True
                            Exit For
                        End If
                    End If
                Next
            End If
        Next

    End Sub

    ''' <summary>
    ''' Runs only when the player's Def at sFPos is 0, so an existing rating is never overwritten.
    ''' Each case for positions 2 to 9 writes Def and an FError of 11. Any other sFPos falls through
    ''' the Select with nothing set there.
    ''' </summary>
    Public Sub CheckFPos(ByVal sNew As Integer, ByVal sFPos As Integer, ByVal sT As Integer)
        'if the new player has no rating at this position, derive one from his other positions
        If glGame(glData.RTSGame).glTeam(sT).BatRoster(sNew).Fielding(sFPos).Def = 0 Then
            Dim d As Integer
            Dim e As Integer
            Select Case sFPos
                ' Position 2 is never derived from other ratings: it always gets Def 1 and Arm 0.
                Case 2
                    glGame(glData.RTSGame).glTeam(sT).BatRoster(sNew).Fielding(sFPos).Def = 1
                    glGame(glData.RTSGame).glTeam(sT).BatRoster(sNew).Fielding(sFPos).Arm = 0
                    glGame(glData.RTSGame).glTeam(sT).BatRoster(sNew).Fielding(sFPos).FError = 11
                Case 3
                    ' Positions 3 to 6 take the smallest of each other infield Def plus a
                    ' per-source offset, ignoring unrated (zero) sources, then cap at 5. With no
                    ' source rated, the starting 10 is capped to 5, so results lie between 2 and
                    ' 5. Example at position 3: Def 4 at 4 gives 5, Def 2 at 5 gives 4, Def 3 at 6
                    ' gives 4, so d is 4.
                    d = 10
                    e = glGame(glData.RTSGame).glTeam(sT).BatRoster(sNew).Fielding(4).Def
                    If e > 0 And e + 1 < d Then d = e + 1
                    e = glGame(glData.RTSGame).glTeam(sT).BatRoster(sNew).Fielding(5).Def
                    If e > 0 And e + 2 < d Then d = e + 2
                    e = glGame(glData.RTSGame).glTeam(sT).BatRoster(sNew).Fielding(6).Def
                    If e > 0 And e + 1 < d Then d = e + 1
                    If d > 5 Then d = 5
                    glGame(glData.RTSGame).glTeam(sT).BatRoster(sNew).Fielding(sFPos).Def = d
                    glGame(glData.RTSGame).glTeam(sT).BatRoster(sNew).Fielding(sFPos).FError = 11
                Case 4
                    d = 10
                    e = glGame(glData.RTSGame).glTeam(sT).BatRoster(sNew).Fielding(3).Def
                    ' For position 4 the offsets are +4 from 3, +3 from 5 and +2 from 6. A 1 at
                    ' position 6 yields 3, which beats a 2 at position 5 (yielding 5).
                    If e > 0 And e + 4 < d Then d = e + 4
                    e = glGame(glData.RTSGame).glTeam(sT).BatRoster(sNew).Fielding(5).Def
                    If e > 0 And e + 3 < d Then d = e + 3
                    e = glGame(glData.RTSGame).glTeam(sT).BatRoster(sNew).Fielding(6).Def
                    If e > 0 And e + 2 < d Then d = e + 2
                    If d > 5 Then d = 5
                    glGame(glData.RTSGame).glTeam(sT).BatRoster(sNew).Fielding(sFPos).Def = d
                    glGame(glData.RTSGame).glTeam(sT).BatRoster(sNew).Fielding(sFPos).FError = 11
                Case 5
                    d = 10
                    e = glGame(glData.RTSGame).glTeam(sT).BatRoster(sNew).Fielding(3).Def
                    If e > 0 And e + 3 < d Then d = e + 3
                    e = glGame(glData.RTSGame).glTeam(sT).BatRoster(sNew).Fielding(4).Def
                    If e > 0 And e + 2 < d Then d = e + 2
                    e = glGame(glData.RTSGame).glTeam(sT).BatRoster(sNew).Fielding(6).Def
                    If e > 0 And e + 2 < d Then d = e + 2
                    If d > 5 Then d = 5
                    glGame(glData.RTSGame).glTeam(sT).BatRoster(sNew).Fielding(sFPos).Def = d
                    glGame(glData.RTSGame).glTeam(sT).BatRoster(sNew).Fielding(sFPos).FError = 11
                Case 6
                    d = 10
                    e = glGame(glData.RTSGame).glTeam(sT).BatRoster(sNew).Fielding(3).Def
                    If e > 0 And e + 4 < d Then d = e + 4
                    e = glGame(glData.RTSGame).glTeam(sT).BatRoster(sNew).Fielding(4).Def
                    If e > 0 And e + 2 < d Then d = e + 2
                    e = glGame(glData.RTSGame).glTeam(sT).BatRoster(sNew).Fielding(5).Def
                    If e > 0 And e + 3 < d Then d = e + 3
                    If d > 5 Then d = 5
                    glGame(glData.RTSGame).glTeam(sT).BatRoster(sNew).Fielding(sFPos).Def = d
                    glGame(glData.RTSGame).glTeam(sT).BatRoster(sNew).Fielding(sFPos).FError = 11
                Case 7
                    ' Outfield positions work the other way: the largest of each other outfield
                    ' Def minus an offset, ignoring unrated sources, then a floor of 1. Example at
                    ' position 7: Def 4 at 8 and Def 2 at 9 give 3 and 1, so d is 3. With neither
                    ' rated, d becomes 1.
                    d = 0
                    e = glGame(glData.RTSGame).glTeam(sT).BatRoster(sNew).Fielding(8).Def
                    If e > 0 And e - 1 > d Then d = e - 1
                    e = glGame(glData.RTSGame).glTeam(sT).BatRoster(sNew).Fielding(9).Def
                    If e > 0 And e - 1 > d Then d = e - 1
                    If d < 1 Then d = 1
                    glGame(glData.RTSGame).glTeam(sT).BatRoster(sNew).Fielding(sFPos).Def = d
                    glGame(glData.RTSGame).glTeam(sT).BatRoster(sNew).Fielding(sFPos).FError = 11
                Case 8
                    d = 0
                    e = glGame(glData.RTSGame).glTeam(sT).BatRoster(sNew).Fielding(7).Def
                    ' Position 8 takes 2 off either corner's rating, so Def 3 at position 7 gives
                    ' 1.
                    If e > 0 And e - 2 > d Then d = e - 2
                    e = glGame(glData.RTSGame).glTeam(sT).BatRoster(sNew).Fielding(9).Def
                    If e > 0 And e - 2 > d Then d = e - 2
                    If d < 1 Then d = 1
                    glGame(glData.RTSGame).glTeam(sT).BatRoster(sNew).Fielding(sFPos).Def = d
                    glGame(glData.RTSGame).glTeam(sT).BatRoster(sNew).Fielding(sFPos).FError = 11
                Case 9
                    d = 0
                    e = glGame(glData.RTSGame).glTeam(sT).BatRoster(sNew).Fielding(7).Def
                    If e > 0 And e - 1 > d Then d = e - 1
                    e = glGame(glData.RTSGame).glTeam(sT).BatRoster(sNew).Fielding(8).Def
                    If e > 0 And e - 1 > d Then d = e - 1
                    If d < 1 Then d = 1
                    glGame(glData.RTSGame).glTeam(sT).BatRoster(sNew).Fielding(sFPos).Def = d
                    glGame(glData.RTSGame).glTeam(sT).BatRoster(sNew).Fielding(sFPos).FError = 11
            End Select
            'outfield arm strength
            If sFPos > 6 Then
                Dim f As Integer
                Dim g As Integer = 0
                f = glGame(glData.RTSGame).glTeam(sT).BatRoster(sNew).Fielding(7).Arm
                If f > 0 And f - 1 > g Then g = f - 1
                f = glGame(glData.RTSGame).glTeam(sT).BatRoster(sNew).Fielding(8).Arm
                If f > 0 And f - 1 > g Then g = f - 1
                f = glGame(glData.RTSGame).glTeam(sT).BatRoster(sNew).Fielding(9).Arm
                If f > 0 And f - 1 > g Then g = f - 1
                If g < 0 Then g = 0
                glGame(glData.RTSGame).glTeam(sT).BatRoster(sNew).Fielding(sFPos).Arm = g
            End If
        End If
    End Sub

    ''' <summary>
    ''' Returns 0, 2 or 3. e is team sT's score less the batting team's score in glGA, and f starts
    ''' as the pitcher's ReliefBonus and serves as an inning threshold.
    ''' </summary>
    Public Function fGetBFAdd(ByVal sPitcher As Integer, ByVal sT As Integer) As Integer
        Dim d As Integer = 0
        Dim e As Integer = glGA(glData.RTSGame).Team(sT).Score - glGA(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).Score
        Dim f As Integer = glGame(glData.RTSGame).glTeam(sT).PitchRoster(sPitcher).ReliefBonus
        ' Side effect: a Relief of 0 is replaced in the roster by Start, so every later read sees
        ' the copied value.
        If glGame(glData.RTSGame).glTeam(sT).PitchRoster(sPitcher).Relief = 0 Then glGame(glData.RTSGame).glTeam(sT).PitchRoster(sPitcher).Relief = glGame(glData.RTSGame).glTeam(sT).PitchRoster(sPitcher).Start
        ' When sT leads by 4 or more or trails, a pitcher with Relief above 2 and a positive bonus
        ' gets threshold 9 whatever his bonus. In a tie the same pitcher gets his bonus plus 1. A
        ' lead of 1 to 3 keeps the raw bonus.
        If e >= 4 Or e < 0 Then
            If glGame(glData.RTSGame).glTeam(sT).PitchRoster(sPitcher).Relief > 2 Then
                If glGame(glData.RTSGame).glTeam(sT).PitchRoster(sPitcher).ReliefBonus > 0 Then f = 9
            End If
        End If
        If e = 0 Then
            If glGame(glData.RTSGame).glTeam(sT).PitchRoster(sPitcher).Relief > 2 Then
                If glGame(glData.RTSGame).glTeam(sT).PitchRoster(sPitcher).ReliefBonus > 0 Then f = f + 1
            End If
        End If
        ' Example: bonus 7, Relief 3, tied, inn_2020 8 makes f 8, and 8 <= 8 gives 3. Any inning
        ' past NoInns also gives 3.
        If glGA(glData.RTSGame).inn_2020 <= f Or glGA(glData.RTSGame).inn_2020 > glGA(glData.RTSGame).NoInns Then d = 3
        ' With Reliever2 set the result is 2 whatever the score or inning, overriding both 0 and
        ' 3.
        If glSeasonOptions.Reliever2 Then d = 2
        Return d
    End Function

    ''' <summary>
    ''' Appends the same ten-character record to the batting team's Subs and to ThisPBP.Subs for
    ''' that team, plus one "0" to SubPosted, so the three strings grow together. The record holds
    ''' "10", the inning, sThisBatter, the current BatterUp slot, and the glGA BatStats id for that
    ''' slot, each as two digits.
    ''' </summary>
    Public Sub Sub10(ByVal sThisBatter As Integer)
        With glGame(glData.RTSGame)
            Dim RIX As Integer
            Dim UB As Integer
            ' RIX and UB are read before anything is written, so they describe the player now in
            ' the BatterUp lineup slot, not sThisBatter.
            RIX = .Team(.Bat).Lineup(.Team(.Bat).BatterUp)
            UB = glGA(glData.RTSGame).Team(.Bat).BatStats(RIX).id
            With .Team(.Bat)
                .Subs = .Subs & "10"
                ' Right("00" & ..., 2) left-pads to two digits and keeps only the last two, so 7
                ' becomes "07" and 112 becomes "12". Example: inning 3, batter 14, slot 5, id 22
                ' give "1003140522".
                .Subs = .Subs & Right("00" & Format(glGA(glData.RTSGame).inn_2020, ""), 2)
                .Subs = .Subs & Right("00" & Format(sThisBatter, ""), 2)
                .Subs = .Subs & Right("00" & Format(glGame(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).BatterUp, ""), 2)
                .Subs = .Subs & Right("00" & Format(UB, ""), 2)
            End With
            With .ThisPBP
                .Subs(glGame(glData.RTSGame).Bat) = .Subs(glGame(glData.RTSGame).Bat) & "10"
                .Subs(glGame(glData.RTSGame).Bat) = .Subs(glGame(glData.RTSGame).Bat) & Right("00" & Format(glGA(glData.RTSGame).inn_2020, ""), 2)
                .Subs(glGame(glData.RTSGame).Bat) = .Subs(glGame(glData.RTSGame).Bat) & Right("00" & Format(sThisBatter, ""), 2)
                .Subs(glGame(glData.RTSGame).Bat) = .Subs(glGame(glData.RTSGame).Bat) & Right("00" & Format(glGame(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).BatterUp, ""), 2)
                .Subs(glGame(glData.RTSGame).Bat) = .Subs(glGame(glData.RTSGame).Bat) & Right("00" & Format(UB, ""), 2)
            End With
            .Team(.Bat).SubPosted = .Team(.Bat).SubPosted & "0"
        End With
    End Sub

End Module
