''' <summary>
''' Scans the current game's play-by-play for highlights. The first pass takes entries with Result
''' 10 while bases 1, 2 and 3 are all occupied, records HighlightGS and the batter's line, adds
''' HighlightGSWO if it is the last entry, and posts HighlightGame only when more than one was
''' found. The second pass adds a highlight for the fielding team wherever NOOuts is 3.
''' </summary>
Module Archive_GS
    Sub ArchiveGS()
        Dim glGSCnt As Integer = 0

        For o As Integer = 1 To glGA(glData.RTSGame).PBP.Count - 1
            With glGA(glData.RTSGame).PBP(o)

                If .Result = 10 Then
                    Dim BCnt As Integer = 0
                    If .Base(1) > 0 Then BCnt += 1
                    If .Base(2) > 0 Then BCnt += 1
                    If .Base(3) > 0 Then BCnt += 1
                    If BCnt = 3 Then


                        ' Batter is a BatStats row index; its id leads through BatRosterID and
                        ' glBattersDB to the UID.
                        Dim BID As Integer = glGA(glData.RTSGame).Team(.BatTeam).BatStats(.Batter).id
                        Dim BUID As Integer = glBattersDB(glGA(glData.RTSGame).Team(.BatTeam).BatRosterID(BID)).UID
                        HighlightGS(glGA(glData.RTSGame).Team(.BatTeam).id, 0, BUID)
                        HighlightBatStats(glGA(glData.RTSGame).Team(.BatTeam).BatStats(.Batter))
                        glGSCnt += 1
                        If o = glGA(glData.RTSGame).PBP.Count - 1 Then
                            HighlightGSWO(glGA(glData.RTSGame).Team(.BatTeam).id, 0, BUID)
                            HighlightBatStats(glGA(glData.RTSGame).Team(.BatTeam).BatStats(.Batter))
                        End If
                    End If
                End If
            End With
        Next
        If glGSCnt > 1 Then HighlightGame(65, glGSCnt, 0)

        For o As Integer = 1 To glGA(glData.RTSGame).PBP.Count - 1
            With glGA(glData.RTSGame).PBP(o)

                If .NOOuts = 3 Then
                    AddNewHighlight(glGA(glData.RTSGame).id, 0, glGA(glData.RTSGame).Team(1 - .BatTeam).id, 0, 31, 0)
                    For p As Integer = 1 To 5
                        ' Fills the last glHighlightsDB entry, the one AddNewHighlight just
                        ' appended, with FielderID_Box slots 1 to 5.
                        glHighlightsDB(glHighlightsDB.Count - 1).Pitchers(p) = .FielderID_Box(p)
                    Next
                End If
            End With
        Next

    End Sub
End Module
