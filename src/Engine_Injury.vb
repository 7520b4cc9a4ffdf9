''' <summary>
''' Records injuries and ejections for the game selected by glData.RTSGame and reports whether a
''' substitute is available. Batter routines act on the batting team .Bat, while pitcher and fielder
''' routines act on the fielding team 1 - .Bat. Each injury or ejection sets a flag on the player's
''' stats in glGA and sets NeedSub on the team in glGame. Ejections are also logged through
''' AddPBPEjection, while HurtFielder rewrites the fielder's roster ratings instead.
''' </summary>
Module Engine_Injury
    Public Function fCanReplacePitcher() As Boolean
        fCanReplacePitcher = False
        With glGame(glData.RTSGame)
            ' Any count above zero on the fielding team allows a replacement; zero or a negative
            ' count returns False.
            If .Team(1 - .Bat).BullPenPitchers > 0 Then
                fCanReplacePitcher = True
            Else
                fCanReplacePitcher = False
            End If
        End With
    End Function
    Public Sub EjectBatter()
        Dim i As Integer
        With glGame(glData.RTSGame)
            ' BatterUp is a batting-order slot, and Lineup maps it to the BatStats index of the
            ' player now batting.
            i = .Team(.Bat).Lineup(.Team(.Bat).BatterUp)
            glGA(glData.RTSGame).Team(.Bat).BatStats(i).Ejected = True
            .Team(.Bat).NeedSub = True
            ' The stats entry's id indexes BatRoster, and that roster ID is logged with pitcher
            ' flag 0.
            AddPBPEjection(.glTeam(.Bat).BatRoster(glGA(glData.RTSGame).Team(.Bat).BatStats(i).id).ID, 0, .Bat)
        End With
    End Sub
    Public Sub InjureBatter()
        Dim i As Integer
        With glGame(glData.RTSGame)
            i = .Team(.Bat).Lineup(.Team(.Bat).BatterUp)
            glGA(glData.RTSGame).Team(.Bat).BatStats(i).Injured = True
            .Team(.Bat).NeedSub = True
        End With
    End Sub
    Public Function fCanPHBatter() As Boolean
        fCanPHBatter = False
        With glGame(glData.RTSGame)
            ' When the pitcher's slot is up, pinch hitting also needs a bullpen pitcher to take
            ' the mound; otherwise it depends on the batting team's pinch-hitter count.
            If .Team(.Bat).BatterUp = .Team(.Bat).PitcherSlot Then
                'we need a new pitcher
                If .Team(.Bat).BullPenPitchers > 0 Then
                    fCanPHBatter = True
                End If
            Else
                If fGetNoPinchHitters(.Bat) > 0 Then
                    fCanPHBatter = True
                End If
            End If
        End With
    End Function
    ''' <summary>
    ''' sForceT defaults to -1, which keeps the fielding team; a value of 0 or above picks that team
    ''' instead.
    ''' </summary>
    Public Sub InjurePitcher(Optional ByVal sForceT As Object = -1)
        Dim p As Integer
        Dim iBat As Integer
        Dim t As Integer
        t = 1 - glGame(glData.RTSGame).Bat
        If sForceT > -1 Then t = sForceT
        With glGame(glData.RTSGame)
            p = .Team(t).PitcherUp
            glGA(glData.RTSGame).Team(t).PitchStats(p).Injured = True
            .Team(t).NeedSub = True
            ' With DH = 0 the pitcher also bats, so his batting-order entry is flagged as well.
            If glGA(glData.RTSGame).Team(t).DH = 0 Then
                iBat = .Team(t).Lineup(.Team(t).PitcherSlot)
                glGA(glData.RTSGame).Team(t).BatStats(iBat).Injured = True
            End If
            ' Field(1) holds the BatStats index of the player at position 1, which is flagged
            ' whether or not a DH is used.
            glGA(glData.RTSGame).Team(t).BatStats(.Team(t).Field(1)).Injured = True
        End With
    End Sub
    Public Function fCanReplaceFielder() As Boolean
        fCanReplaceFielder = False
        With glGame(glData.RTSGame)
            ' Fielding replacements draw on the fielding team's pinch-hitter count.
            If fGetNoPinchHitters(1 - .Bat) > 0 Then fCanReplaceFielder = True
        End With
    End Function
    Public Sub AddPBPEjection(ByVal sID As Integer, ByVal sPitcher As Integer, ByVal sT As Integer)
        Dim t As Integer
        ' Each ejection takes the first of 8 play-by-play rows whose ID column is 0, storing the
        ' ID and pitcher flag; when all 8 rows are filled, nothing is stored.
        For t = 1 To 8
            If glGame(glData.RTSGame).ThisPBP.Ejected(t, 0) = 0 Then
                glGame(glData.RTSGame).ThisPBP.Ejected(t, 0) = sID
                glGame(glData.RTSGame).ThisPBP.Ejected(t, 1) = sPitcher
                Exit For
            End If
        Next t
        With glGame(glData.RTSGame).pitch
            ' The pitch record holds up to 4 ejections per team sT, filled the same way.
            For t = 1 To 4
                If .Ejected(t, 0, sT) = 0 Then
                    .Ejected(t, 0, sT) = sID
                    .Ejected(t, 1, sT) = sPitcher
                    Exit For
                End If
            Next t
        End With
    End Sub
    Public Sub EjectPitcher()
        Dim p As Integer
        With glGame(glData.RTSGame)
            p = .Team(1 - .Bat).PitcherUp
            glGA(glData.RTSGame).Team(1 - .Bat).PitchStats(p).Ejected = True
            .Team(1 - .Bat).NeedSub = True
            ' The pitcher's roster ID comes from PitchRoster and is logged with pitcher flag 1.
            AddPBPEjection(.glTeam(1 - .Bat).PitchRoster(glGA(glData.RTSGame).Team(1 - .Bat).PitchStats(p).id).id, 1, 1 - .Bat)
            If glGA(glData.RTSGame).Team(1 - .Bat).DH = 0 Then
                Dim iBat As Integer
                iBat = .Team(1 - .Bat).Lineup(.Team(1 - .Bat).PitcherSlot)
                glGA(glData.RTSGame).Team(1 - .Bat).BatStats(iBat).Ejected = True
            End If
            glGA(glData.RTSGame).Team(1 - .Bat).BatStats(.Team(1 - .Bat).Field(1)).Ejected = True
        End With
    End Sub
    Public Sub InjureFielder(ByVal sPos As Integer)
        With glGame(glData.RTSGame)
            glGA(glData.RTSGame).Team(1 - .Bat).BatStats(.Team(1 - .Bat).Field(sPos)).Injured = True
            .Team(1 - .Bat).NeedSub = True
        End With
    End Sub
    Public Sub EjectFielder(ByVal sPos As Integer)
        With glGame(glData.RTSGame)
            glGA(glData.RTSGame).Team(1 - .Bat).BatStats(.Team(1 - .Bat).Field(sPos)).Ejected = True
            ' Ejecting the player at position 1 also ejects him from the team's pitching stats.
            If sPos = 1 Then
                glGA(glData.RTSGame).Team(1 - .Bat).PitchStats(.Team(1 - .Bat).PitcherUp).Ejected = True
            End If
            .Team(1 - .Bat).NeedSub = True
            AddPBPEjection(.glTeam(1 - .Bat).BatRoster(glGA(glData.RTSGame).Team(1 - .Bat).BatStats(.Team(1 - .Bat).Field(sPos)).id).ID, 0, 1 - .Bat)
        End With
    End Sub
    Public Sub HurtFielder(ByVal sPos As Integer)
        Dim t As Integer
        t = glGame(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).Field(sPos)
        ' t is reused: first it holds the fielder's BatStats index, then his roster index.
        t = glGA(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).BatStats(t).id
        ' sPos is passed ByVal, so reusing it as the loop counter leaves the caller's value
        ' unchanged; every position 1 to 9 is rewritten.
        For sPos = 1 To 9
            Select Case sPos
                ' Positions 1 and 3 to 6 get Def 5 and FError 11; 2, 7, 8 and 9 get Def 1, Arm 1
                ' and FError 11, so position 8 ends with Def 1 and Arm 1.
                Case 1, 3 To 6
                    glGame(glData.RTSGame).glTeam(1 - glGame(glData.RTSGame).Bat).BatRoster(t).Fielding(sPos).Def = 5
                    glGame(glData.RTSGame).glTeam(1 - glGame(glData.RTSGame).Bat).BatRoster(t).Fielding(sPos).FError = 11
                Case Else
                    glGame(glData.RTSGame).glTeam(1 - glGame(glData.RTSGame).Bat).BatRoster(t).Fielding(sPos).Def = 1
                    glGame(glData.RTSGame).glTeam(1 - glGame(glData.RTSGame).Bat).BatRoster(t).Fielding(sPos).Arm = 1
                    glGame(glData.RTSGame).glTeam(1 - glGame(glData.RTSGame).Bat).BatRoster(t).Fielding(sPos).FError = 11
            End Select
        Next sPos
    End Sub
End Module
