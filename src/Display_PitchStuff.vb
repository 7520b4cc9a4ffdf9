''' <summary>
''' Writes the last play-by-play entry's scoring text to the chart book, adding a home-run count, a
''' runners-hold note, an end-of-inning note and, in input mode, a header for the next half inning.
''' fGetHRNO supplies that count for the batter of the same last entry.
''' </summary>
Module Display_PitchStuff
    Public Sub ShowLastPlay()

        Dim S$ = "[XScoring: [I" & fGetScoring_Long(glGA(glData.RTSGame).PBP.Count - 1, False)

        If glGame(glData.RTSGame).Input = True Then S = "[I" & Engine_GetScoring.fGetScoring_Long(glGA(glData.RTSGame).PBP.Count - 1, False)
        Dim i% = InStr(S, "Home Run")
        If i > 0 Then
            ' Inserts the count after the 8 characters of "Home Run": for "[IHome Run", i is 3,
            ' Left keeps 10 characters and Right keeps none.
            S = Left(S, (i - 1) + 8) & fGetHRNO() & Right(S, Len(S) - i + 1 - 8)
        End If
        ' A bare prefix means the scoring text was empty, so the hold message replaces it.
        If (S = "[XScoring: [I" Or S = "[I") And glGame(glData.RTSGame).pitch.Hold = True Then
            If glGame(glData.RTSGame).ThisPBP.Foul = 1 Then
                S = "Foul Ball - Runners Hold"
            Else
                S = "Runners Hold"
            End If
        End If
        If glGA(glData.RTSGame).PBP(glGA(glData.RTSGame).PBP.Count - 1).NewOut = 3 Then
            S = S & ". End of Inning"
        End If
        If Not glGame(glData.RTSGame).Input Then AddBlankLine()

        ChartBookComm_New(S & "T0")
        If glGame(glData.RTSGame).Input = True And glGame(glData.RTSGame).Needed = 10 Then
            If glGA(glData.RTSGame).Over = False Then
                Dim sTH$ = "Top of the " & fGetTH(glGA(glData.RTSGame).PBP(glGA(glData.RTSGame).PBP.Count - 1).Inns + 1)
                ' BatTeam 0 means the top half just ended, so the header names the bottom of the
                ' same inning.
                If glGA(glData.RTSGame).PBP(glGA(glData.RTSGame).PBP.Count - 1).BatTeam = 0 Then sTH = "Bottom of the " & fGetTH(glGA(glData.RTSGame).PBP(glGA(glData.RTSGame).PBP.Count - 1).Inns)
                ChartBookComm_New("[D" & sTH & "- - - - - - - - - - -T0")
            End If
        End If
    End Sub
    Public Function fGetHRNO() As String
        Dim NUM% = glGA(glData.RTSGame).PBP(glGA(glData.RTSGame).PBP.Count - 1).BatterUp
        NUM% = glGame(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).Lineup(NUM%)
        NUM% = glGA(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).BatStats(NUM%).id

        Dim NUM2% = glGame(glData.RTSGame).glTeam(glGame(glData.RTSGame).Bat).BatRoster(NUM%).UID
        ' NUM was overwritten with a stat id, so the lineup value is looked up again to index
        ' BatStats.
        NUM% = glGA(glData.RTSGame).PBP(glGA(glData.RTSGame).PBP.Count - 1).BatterUp
        NUM% = glGame(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).Lineup(NUM%)

        Dim HR%

        Dim UID$ = glUIDDB(NUM2).UID
        Dim dbB% = glUIDDB(NUM2).BatID

        ' A positive BatID adds the stored glPStatsB total to this game's count.
        If dbB > 0 Then
            HR = glPStatsB(dbB).Data(9, 0, 0) + glGA(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).BatStats(NUM%).Hits(4, 0)
        Else
            HR = glGA(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).BatStats(NUM%).Hits(4, 0)
        End If
        Return " (#" & Format(HR, "") & ")"
    End Function
End Module
