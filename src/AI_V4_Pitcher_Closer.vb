''' <summary>
''' Decides whether the fielding team, the side opposite glGame.Bat, should bring in its designated
''' closer, and picks him. fCloserAvailable and fFindCloserV4 apply the same eligibility checks to
''' the closer slot. fBringInCloser first rules the move out before 1930, during a no-hitter, or
''' outside a save or late tie situation. It then delegates to the profile or non-profile finder
''' and, on success, sets Pitcher_Role to 99.
''' </summary>
Module AI_V4_Pitcher_Closer
    Public Function fFindCloserV4(sCanDS As Boolean) As Integer

        Dim PitcherNo As Integer = 0
        ' 1 - Bat flips the batting side to the fielding side, so Bat 0 gives 1.
        Dim Bat As Integer = 1 - glGame(glData.RTSGame).Bat
        Dim Closer As Integer = glGame(glData.RTSGame).TeamCloser(Bat)

        ClearFound()

        ' A closer slot of zero means none is set; otherwise he is rejected if he cannot relieve,
        ' is already in the game, or has negative StarterIPAllowed.
        If Closer > 0 Then
            If Not fCanRelieve(glGame(glData.RTSGame).glTeam(Bat).PitchRoster(Closer).id, Bat) Then
                Closer = 0
            ElseIf glGame(glData.RTSGame).glTeam(Bat).PitchRoster(Closer).InGame Then
                Closer = 0
            ElseIf glGame(glData.RTSGame).glTeam(Bat).PitchRoster(Closer).StarterIPAllowed < 0 Then
                Closer = 0
            End If
        End If

        If Closer > 0 Then
            ' The found list is reset so it holds only the closer before fFindPitcher chooses from
            ' it.
            ClearFound()
            AddFound(Closer, 1)
            PitcherNo = fFindPitcher(sCanDS)

            If PitcherNo = 0 Then PitcherNo = 0
        End If

        ' Zero means no eligible closer, or fFindPitcher returned none.
        Return PitcherNo

    End Function

    Public Function fCloserAvailable(bBat As Boolean) As Boolean

        Dim sFound As Boolean = False
        Dim Bat As Integer = 1 - glGame(glData.RTSGame).Bat

        ' bBat True checks the batting team's closer instead of the fielding team's.
        If bBat Then Bat = glGame(glData.RTSGame).Bat

        Dim Closer As Integer = glGame(glData.RTSGame).TeamCloser(Bat)

        If Closer > 0 Then
            sFound = True

            If Not fCanRelieve(glGame(glData.RTSGame).glTeam(Bat).PitchRoster(Closer).id, Bat) Then
                sFound = False
            ElseIf glGame(glData.RTSGame).glTeam(Bat).PitchRoster(Closer).InGame Then
                sFound = False
            ElseIf glGame(glData.RTSGame).glTeam(Bat).PitchRoster(Closer).StarterIPAllowed < 0 Then
                sFound = False
            End If
        End If

        Return sFound

    End Function

    Public Function fBringInCloser(sCanDS As Boolean) As Boolean

        Dim bBringInCloser As Boolean = False
        Dim Bat As Integer = 1 - glGame(glData.RTSGame).Bat
        Dim PitcherUp As Integer
        ' 01-12-09 no "cheese" for teams pre-1930
        Dim tYear As Integer

        tYear = fGetPitcher(Bat, -1).Year

        ' Closers are never used for teams before 1930.
        If tYear < 1930 Then Return False

        ' 09-22-17 Can't yank a pitcher mid no-hitter in case they throw one...
        If fNoHitter(Bat) Then Return False

        ' 20-03-03 no closer in late and close anymore; only if they can get a save
        If glTeamsDB(glGA(glData.RTSGame).Team(Bat).id).Profile.UseProfile Then
            If Not fGetSave() Then Return False
        Else
            Dim CG As Boolean = False

            ' This catches a tie in any inning past NoInns - 1, so with NoInns 9 it applies from
            ' inning 9 on.
            If glGA(glData.RTSGame).inn_2020 > glGA(glData.RTSGame).NoInns - 1 And glGA(glData.RTSGame).Team(Bat).Score = glGA(glData.RTSGame).Team(1 - Bat).Score Then
                CG = True

                ' 02-28-20 what if he's to bat this inning?  and he's been allowed as many BF as possible??
                With glGA(glData.RTSGame).Team(Bat).PitchStats(glGame(glData.RTSGame).Team(Bat).PitcherUp)
                    ' BFLeft is his roster BF allowance minus the batters he has faced so far.
                    Dim BFLeft As Integer = glGame(glData.RTSGame).glTeam(Bat).PitchRoster(.id).BF - .BF(0)

                    If glGame(glData.RTSGame).Team(Bat).PitcherUp = 1 Then
                        ' 02-28-20 boosted BF *could* be removed to go an inning longer
                        If BFLeft > 0 And glGame(glData.RTSGame).glTeam(Bat).PitchRoster(.id).BFBoost > 0 And glGame(glData.RTSGame).glTeam(Bat).PitchRoster(.id).BFBoost < 4 Then CG = False
                    Else
                        ' More than 3 batters left lets him start a new inning, so the tie no
                        ' longer forces the closer.
                        If BFLeft > 3 Then CG = False ' going into new inning
                    End If
                End With
            End If

            If Not fGetSave() And Not CG Then Return False
        End If

        If glTeamsDB(glGA(glData.RTSGame).Team(Bat).id).Profile.UseProfile Then
            PitcherUp = fFindProfileCloserV4(sCanDS)
        Else
            PitcherUp = fFindCloserV4(sCanDS)
        End If

        bBringInCloser = PitcherUp > 0

        ' Role 99 is set on the fielding team's roster to mark that the closer came in.
        If bBringInCloser Then glGame(glData.RTSGame).glTeam(1 - glGame(glData.RTSGame).Bat).Pitcher_Role = 99

        Return bBringInCloser

    End Function

End Module
