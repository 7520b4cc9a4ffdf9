' Folds one year's batting lines into the encyclopedia's running batting records held in
' Enc_Globals. AddPlayerBatting makes three passes over m_Def_Globals data: per-player lines from
' glPStatsB go into glEncStatsP_B, per-player-team lines from glPTStatsB go into franchise records
' in glEncStatsPT_B, and the same team lines then go into year, team-career and year-team records
' in glEncStatsPY_B. Each record is found through an index kept on the player's glEncUID entry and
' is created on first use, so calls for later years add to the same records. The glEncyclopedia
' Playoff flag picks the index set and is stamped on every new record, which keeps regular-season
' and playoff totals apart.
Option Explicit On

Partial Module Enc_Create
    ''' <summary>
    ''' iYear keys the year records built in the last pass. Playoff must already be set on
    ''' glEncyclopedia for the season being added, because it is read throughout.
    ''' </summary>
    Public Sub AddPlayerBatting(ByVal iYear As Integer)
        Dim iLoop1 As Integer
        Dim iLoop2 As Integer
        Dim iUID As Integer
        Dim iStatCollect As Integer
        Dim iStatCollectT As Integer
        Dim iStatCollectPT As Integer 'Stat Collect Person Team
        Dim iStatCollectY As Integer
        Dim iStatCollectPY As Integer 'Stat Collect Person Year
        Dim iLoop3 As Integer
        Dim ePerson As c_EncStats
        Dim ePersonPT As c_EncStats 'Person Playoff or Regular
        Dim ePersonPY As c_EncStats 'Person Playoff or Regular
        Dim lPID As Integer
        Dim lLoop As Integer
        Dim lTID As Integer
        Dim iFranchID As Integer
        Dim iFind As Integer
        Dim iLine As Integer
        Dim iBID As Integer
        Dim iLoop4 As Integer

        ' Element 0 of glPStatsB is skipped. Data(1,0,0) holds a raw player ID that indexes
        ' glUIDDB directly, and mUIDID maps it to the player's position in glEncUID.
        For iLoop1 = 1 To m_Def_Globals.glPStatsB.Count - 1
            iUID = mUIDID(m_Def_Globals.glPStatsB(iLoop1).Data(1, 0, 0))
            ' Each player has three slots. The slot number becomes the new record's Pitcher value
            ' and is also the second index into Data.
            For iLoop2 = 0 To 2
                iStatCollect = Enc_Globals.glEncUID(iUID).BatStatR(iLoop2)
                If Enc_Globals.glEncyclopedia.Playoff = True Then
                    iStatCollect = Enc_Globals.glEncUID(iUID).BatStatP(iLoop2)
                End If
                ' A stored index of zero means no record exists yet. The new record's position is
                ' written back to BatStatP or BatStatR, matching the Playoff flag, so later years
                ' find it. Because zero is the marker, a record at position 0 would look absent.
                If iStatCollect = 0 Then
                    Enc_Globals.glEncStatsP_B.Add(New c_EncStats)
                    ePerson = Enc_Globals.glEncStatsP_B(Enc_Globals.glEncStatsP_B.Count - 1)
                    If Enc_Globals.glEncyclopedia.Playoff = True Then
                        Enc_Globals.glEncUID(iUID).BatStatP(iLoop2) = Enc_Globals.glEncStatsP_B.Count - 1
                    Else
                        Enc_Globals.glEncUID(iUID).BatStatR(iLoop2) = Enc_Globals.glEncStatsP_B.Count - 1
                    End If
                    iStatCollect = Enc_Globals.glEncStatsP_B.Count - 1
                    ePerson.Pitcher = iLoop2
                    ePerson.UID = iUID
                    ePerson.bPlayoff = Enc_Globals.glEncyclopedia.Playoff
                    ePerson = Nothing
                End If
                'Create The Replay Stats
                For iLoop3 = 0 To 27
                    ' Mid$ reads the two-character field at 1 + i*2: for i = 0 it reads characters
                    ' 1 and 2, and for i = 27 it reads characters 55 and 56. Val turns that field
                    ' into the first index into Data, which reorders the source columns into the
                    ' 28 ReplayStats slots. The values are added rather than assigned, so totals
                    ' build up across years.
                    Enc_Globals.glEncStatsP_B(iStatCollect).ReplayStats(iLoop3) += m_Def_Globals.glPStatsB(iLoop1).Data(Val(Mid$("03250405060708091011121314151617241823221920212729262800", 1 + (iLoop3 * 2), 2)), iLoop2, 0)
                Next iLoop3
                ' EncBatPTotals gets the array straight after each 28-slot accumulation, so
                ' anything it derives reflects the new running sums.
                EncBatPTotals(Enc_Globals.glEncStatsP_B(iStatCollect).ReplayStats)
                'Create Real Stats
                If iLoop2 = 0 And Enc_Globals.glEncyclopedia.Playoff = False Then
                    lPID = m_Def_Globals.glPStatsB(iLoop1).Data(1, 0, 0)
                    ' The first ReverseID_BID entry of the raw player gives the glBattersDB row.
                    ' Its Real_S array is read through a second two-digit map that works the same
                    ' way as the replay map.
                    lTID = m_Def_Globals.glUIDDB(lPID).ReverseID_BID(0)
                    For lLoop = 0 To 27
                        Enc_Globals.glEncStatsP_B(iStatCollect).RealStats(lLoop) += m_Def_Globals.glBattersDB(lTID).Stats.Real_S(Val(Mid$("01180203040506070809101112192021252217141516132324000026", 1 + (lLoop * 2), 2)))
                    Next lLoop
                    EncBatPTotals(Enc_Globals.glEncStatsP_B(iStatCollect).RealStats)
                End If
            Next iLoop2
        Next iLoop1
        'Team Totals 
        For iLoop1 = 1 To m_Def_Globals.glPTStatsB.Count - 1
            ' iLoop4 holds the linked batter row here, and 0 means none was found.
            iLoop4 = 0
            ' Six team slots are checked, and the first slot whose team equals the row's team,
            ' Data(2,0,0), supplies the batter row.
            For iLoop2 = 0 To 5
                If m_Def_Globals.glUIDDB(m_Def_Globals.glPTStatsB(iLoop1).Data(1, 0, 0)).ReverseID_BT(iLoop2) = m_Def_Globals.glPTStatsB(iLoop1).Data(2, 0, 0) Then
                    iLoop4 = m_Def_Globals.glUIDDB(m_Def_Globals.glPTStatsB(iLoop1).Data(1, 0, 0)).ReverseID_BID(iLoop2)
                    Exit For
                End If
            Next iLoop2
            ' Rows whose player has no linked batter for this team are skipped in this pass.
            If iLoop4 > 0 Then
                iUID = mUIDID(m_Def_Globals.glPTStatsB(iLoop1).Data(1, 0, 0))
                iStatCollectT = mTeamID(m_Def_Globals.glPTStatsB(iLoop1).Data(2, 0, 0))
                ' The team index is converted to its franchise, so stints with different teams of
                ' one franchise share a single record.
                iFranchID = Enc_Globals.glEncTeams(iStatCollectT).Franchise
                iStatCollectPT = 0
                'Find Out If Stats Already Exist
                For iLoop2 = 0 To Enc_Globals.glEncUID(iUID).TeamStatBNew.Count - 1
                    If Enc_Globals.glEncUID(iUID).TeamStatBNew(iLoop2).FranchiseID = iFranchID And Enc_Globals.glEncUID(iUID).TeamStatBNew(iLoop2).bPlayoff = Enc_Globals.glEncyclopedia.Playoff Then
                        iStatCollectPT = CInt(Enc_Globals.glEncUID(iUID).TeamStatBNew(iLoop2).StatID)
                    End If
                Next iLoop2
                ' A new record is registered with a c_EncIndex carrying StatID, FranchiseID and
                ' bPlayoff, which lets the lookup above find it on later calls.
                If iStatCollectPT = 0 Then
                    Enc_Globals.glEncStatsPT_B.Add(New c_EncStats)
                    ePersonPT = Enc_Globals.glEncStatsPT_B(Enc_Globals.glEncStatsPT_B.Count - 1)
                    ePersonPT.Franchise = iFranchID
                    Enc_Globals.glEncUID(iUID).TeamStatBNew.Add(New c_EncIndex)
                    Enc_Globals.glEncUID(iUID).TeamStatBNew(Enc_Globals.glEncUID(iUID).TeamStatBNew.Count - 1).StatID = (Enc_Globals.glEncStatsPT_B.Count - 1)
                    Enc_Globals.glEncUID(iUID).TeamStatBNew(Enc_Globals.glEncUID(iUID).TeamStatBNew.Count - 1).FranchiseID = iFranchID
                    Enc_Globals.glEncUID(iUID).TeamStatBNew(Enc_Globals.glEncUID(iUID).TeamStatBNew.Count - 1).bPlayoff = Enc_Globals.glEncyclopedia.Playoff
                    iStatCollectPT = Enc_Globals.glEncStatsPT_B.Count - 1
                    ePersonPT.UID = iUID
                    ePersonPT.bPlayoff = Enc_Globals.glEncyclopedia.Playoff
                    ePersonPT = Nothing
                End If
                'Build Replay Stats
                For iLoop2 = 0 To 27
                    ' This uses the same column map as the player pass, but the second Data index
                    ' is fixed at 0.
                    Enc_Globals.glEncStatsPT_B(iStatCollectPT).ReplayStats(iLoop2) += m_Def_Globals.glPTStatsB(iLoop1).Data(Val(Mid$("03250405060708091011121314151617241823221920212729262800", 1 + (iLoop2 * 2), 2)), 0, 0)
                Next iLoop2
                EncBatPTotals(Enc_Globals.glEncStatsPT_B(iStatCollectPT).ReplayStats)

                ' iLoop2 is reused to hold the raw player ID. The search repeats without Exit For,
                ' so the last matching slot supplies the batter row; if two slots match, this
                ' differs from the first match taken earlier.
                iLoop2 = m_Def_Globals.glPTStatsB(iLoop1).Data(1, 0, 0)
                For lLoop = 0 To 5
                    If m_Def_Globals.glUIDDB(iLoop2).ReverseID_BT(lLoop) = m_Def_Globals.glPTStatsB(iLoop1).Data(2, 0, 0) Then
                        iLoop4 = m_Def_Globals.glUIDDB(iLoop2).ReverseID_BID(lLoop)
                    End If
                Next lLoop

                For lLoop = 0 To 27
                    ' Team lines read Real_T, whereas the player pass reads Real_S.
                    Enc_Globals.glEncStatsPT_B(iStatCollectPT).RealStats(lLoop) += m_Def_Globals.glBattersDB(iLoop4).Stats.Real_T(Val(Mid$("01180203040506070809101112192021252217141516132324000026", 1 + (lLoop * 2), 2)))
                Next lLoop
                EncBatPTotals(Enc_Globals.glEncStatsPT_B(iStatCollectPT).RealStats)

            End If
        Next iLoop1
        'Year Totals 
        For iLoop1 = 1 To m_Def_Globals.glPTStatsB.Count - 1
            ' Unlike the team pass, this search keeps the last matching slot. iLine stays 0 when
            ' nothing matches.
            iLine = 0
            For iLoop2 = 0 To 5
                If m_Def_Globals.glUIDDB(m_Def_Globals.glPTStatsB(iLoop1).Data(1, 0, 0)).ReverseID_BT(iLoop2) = m_Def_Globals.glPTStatsB(iLoop1).Data(2, 0, 0) Then
                    iLine = m_Def_Globals.glUIDDB(m_Def_Globals.glPTStatsB(iLoop1).Data(1, 0, 0)).ReverseID_BID(iLoop2)
                End If
            Next iLoop2
            ' The same team row feeds three records in turn: the player's whole year, the player's
            ' career with that team, and that year with that team.
            If iLine > 0 Then
                iUID = mUIDID(m_Def_Globals.glPTStatsB(iLoop1).Data(1, 0, 0))
                iStatCollectT = mTeamID(m_Def_Globals.glPTStatsB(iLoop1).Data(2, 0, 0))
                iStatCollectPY = 0

                'Find Out If Stats Already Exist
                For iLoop2 = 0 To Enc_Globals.glEncUID(iUID).YearStatBNew.Count - 1
                    If Enc_Globals.glEncUID(iUID).YearStatBNew(iLoop2).YearID = iYear Then
                        If Enc_Globals.glEncUID(iUID).YearStatBNew(iLoop2).TeamID = 0 Then
                            If Enc_Globals.glEncUID(iUID).YearStatBNew(iLoop2).bPlayoff = Enc_Globals.glEncyclopedia.Playoff Then
                                iStatCollectPY = CInt(Enc_Globals.glEncUID(iUID).YearStatBNew(iLoop2).StatID)
                            End If
                        End If
                    End If
                Next iLoop2

                ' The new index entry sets StatID, YearID and bPlayoff. TeamID is not assigned
                ' here.
                If iStatCollectPY = 0 Then
                    Enc_Globals.glEncStatsPY_B.Add(New c_EncStats)
                    ePersonPY = Enc_Globals.glEncStatsPY_B(Enc_Globals.glEncStatsPY_B.Count - 1)

                    ePersonPY.Year = iYear
                    Enc_Globals.glEncUID(iUID).YearStatBNew.Add(New c_EncIndex)
                    Enc_Globals.glEncUID(iUID).YearStatBNew(Enc_Globals.glEncUID(iUID).YearStatBNew.Count - 1).StatID = (Enc_Globals.glEncStatsPY_B.Count - 1)
                    Enc_Globals.glEncUID(iUID).YearStatBNew(Enc_Globals.glEncUID(iUID).YearStatBNew.Count - 1).YearID = iYear
                    Enc_Globals.glEncUID(iUID).YearStatBNew(Enc_Globals.glEncUID(iUID).YearStatBNew.Count - 1).bPlayoff = Enc_Globals.glEncyclopedia.Playoff

                    iStatCollectPY = Enc_Globals.glEncStatsPY_B.Count - 1
                    ePersonPY.UID = iUID
                    ePersonPY.bPlayoff = Enc_Globals.glEncyclopedia.Playoff
                    ePersonPY = Nothing
                End If

                For iLoop4 = 0 To 27
                    Enc_Globals.glEncStatsPY_B(iStatCollectPY).ReplayStats(iLoop4) += m_Def_Globals.glPTStatsB(iLoop1).Data(Val(Mid$("03250405060708091011121314151617241823221920212729262800", 1 + (iLoop4 * 2), 2)), 0, 0)
                Next iLoop4
                EncBatPTotals(Enc_Globals.glEncStatsPY_B(iStatCollectPY).ReplayStats)

                'Calculate Real Totals ----------------
                lPID = m_Def_Globals.glPTStatsB(iLoop1).Data(1, 0, 0)
                For lLoop = 0 To 27
                    Enc_Globals.glEncStatsPY_B(iStatCollectPY).RealStats(lLoop) += m_Def_Globals.glBattersDB(iLine).Stats.Real_T(Val(Mid$("01180203040506070809101112192021252217141516132324000026", 1 + (lLoop * 2), 2)))
                Next lLoop
                EncBatPTotals(Enc_Globals.glEncStatsPY_B(iStatCollectPY).RealStats)

                'Player Totals

                'Find Out If Stats Already Exist
                iStatCollectPY = 0
                For iLoop2 = 0 To Enc_Globals.glEncUID(iUID).YearStatBNew.Count - 1
                    If Enc_Globals.glEncUID(iUID).YearStatBNew(iLoop2).YearID = 0 Then
                        If Enc_Globals.glEncUID(iUID).YearStatBNew(iLoop2).TeamID = iStatCollectT Then
                            If Enc_Globals.glEncUID(iUID).YearStatBNew(iLoop2).bPlayoff = Enc_Globals.glEncyclopedia.Playoff Then
                                iStatCollectPY = CInt(Enc_Globals.glEncUID(iUID).YearStatBNew(iLoop2).StatID)
                            End If
                        End If
                    End If
                Next iLoop2

                ' Year is set to 0 and Team to the team index, mirroring the match keys used
                ' above.
                If iStatCollectPY = 0 Then
                    Enc_Globals.glEncStatsPY_B.Add(New c_EncStats)
                    ePersonPY = Enc_Globals.glEncStatsPY_B(Enc_Globals.glEncStatsPY_B.Count - 1)
                    ePersonPY.Year = 0
                    ePersonPY.Team = iStatCollectT

                    Enc_Globals.glEncUID(iUID).YearStatBNew.Add(New c_EncIndex)
                    Enc_Globals.glEncUID(iUID).YearStatBNew(Enc_Globals.glEncUID(iUID).YearStatBNew.Count - 1).StatID = (Enc_Globals.glEncStatsPY_B.Count - 1)
                    Enc_Globals.glEncUID(iUID).YearStatBNew(Enc_Globals.glEncUID(iUID).YearStatBNew.Count - 1).TeamID = iStatCollectT
                    Enc_Globals.glEncUID(iUID).YearStatBNew(Enc_Globals.glEncUID(iUID).YearStatBNew.Count - 1).bPlayoff = Enc_Globals.glEncyclopedia.Playoff

                    iStatCollectPY = Enc_Globals.glEncStatsPY_B.Count - 1
                    ePersonPY.UID = iUID
                    ePersonPY.bPlayoff = Enc_Globals.glEncyclopedia.Playoff
                    ePersonPY = Nothing
                End If
                'Create The Replay Stats
                For iLoop4 = 0 To 27
                    Enc_Globals.glEncStatsPY_B(iStatCollectPY).ReplayStats(iLoop4) += m_Def_Globals.glPTStatsB(iLoop1).Data(Val(Mid$("03250405060708091011121314151617241823221920212729262800", 1 + (iLoop4 * 2), 2)), 0, 0)
                Next iLoop4
                EncBatPTotals(Enc_Globals.glEncStatsPY_B(iStatCollectPY).ReplayStats)

                'Calculate Real Totals ----------------
                iLine = 0
                lPID = m_Def_Globals.glPTStatsB(iLoop1).Data(1, 0, 0)
                For iLoop2 = 0 To 5
                    If m_Def_Globals.glUIDDB(lPID).ReverseID_BT(iLoop2) = m_Def_Globals.glPTStatsB(iLoop1).Data(2, 0, 0) Then
                        iLine = m_Def_Globals.glUIDDB(lPID).ReverseID_BID(iLoop2)
                    End If
                Next iLoop2
                For lLoop = 0 To 27
                    Enc_Globals.glEncStatsPY_B(iStatCollectPY).RealStats(lLoop) += m_Def_Globals.glBattersDB(iLine).Stats.Real_T(Val(Mid$("01180203040506070809101112192021252217141516132324000026", 1 + (lLoop * 2), 2)))
                Next lLoop
                EncBatPTotals(Enc_Globals.glEncStatsPY_B(iStatCollectPY).RealStats)

                'Find Out If Stats Already Exist
                iStatCollectPY = 0

                For iLoop2 = 0 To Enc_Globals.glEncUID(iUID).YearStatBNew.Count - 1
                    If Enc_Globals.glEncUID(iUID).YearStatBNew(iLoop2).YearID = iYear Then
                        If Enc_Globals.glEncUID(iUID).YearStatBNew(iLoop2).TeamID = iStatCollectT Then
                            If Enc_Globals.glEncUID(iUID).YearStatBNew(iLoop2).bPlayoff = Enc_Globals.glEncyclopedia.Playoff Then
                                iStatCollectPY = CInt(Enc_Globals.glEncUID(iUID).YearStatBNew(iLoop2).StatID)
                            End If
                        End If
                    End If
                Next iLoop2
                ' Only this record type carries display fields: PicTeam is the glTeamsDB name
                ' looked up by raw team ID, PicYear is the linked batter row's Year, and Franchise
                ' comes from glEncTeams.
                If iStatCollectPY = 0 Then
                    Enc_Globals.glEncStatsPY_B.Add(New c_EncStats)
                    ePersonPY = Enc_Globals.glEncStatsPY_B(Enc_Globals.glEncStatsPY_B.Count - 1)
                    ePersonPY.Team = iStatCollectT
                    ePersonPY.Year = iYear
                    ePersonPY.PicTeam = m_Def_Globals.glTeamsDB(m_Def_Globals.glPTStatsB(iLoop1).Data(2, 0, 0)).sName
                    ePersonPY.bPlayoff = Enc_Globals.glEncyclopedia.Playoff
                    ' Unlike the totals searches, this one exits on the first matching slot, so
                    ' PicYear comes from the first linked batter row.
                    For iLoop4 = 0 To 5
                        If m_Def_Globals.glUIDDB(m_Def_Globals.glPTStatsB(iLoop1).Data(1, 0, 0)).ReverseID_BT(iLoop4) = m_Def_Globals.glPTStatsB(iLoop1).Data(2, 0, 0) Then
                            ePersonPY.PicYear = m_Def_Globals.glBattersDB(m_Def_Globals.glUIDDB(m_Def_Globals.glPTStatsB(iLoop1).Data(1, 0, 0)).ReverseID_BID(iLoop4)).Year
                            Exit For
                        End If
                    Next iLoop4
                    ePersonPY.Franchise = Enc_Globals.glEncTeams(iStatCollectT).Franchise
                    Enc_Globals.glEncUID(iUID).YearStatBNew.Add(New c_EncIndex)
                    Enc_Globals.glEncUID(iUID).YearStatBNew(Enc_Globals.glEncUID(iUID).YearStatBNew.Count - 1).StatID = (Enc_Globals.glEncStatsPY_B.Count - 1)
                    Enc_Globals.glEncUID(iUID).YearStatBNew(Enc_Globals.glEncUID(iUID).YearStatBNew.Count - 1).TeamID = iStatCollectT
                    Enc_Globals.glEncUID(iUID).YearStatBNew(Enc_Globals.glEncUID(iUID).YearStatBNew.Count - 1).YearID = iYear
                    Enc_Globals.glEncUID(iUID).YearStatBNew(Enc_Globals.glEncUID(iUID).YearStatBNew.Count - 1).bPlayoff = Enc_Globals.glEncyclopedia.Playoff
                    iStatCollectPY = Enc_Globals.glEncStatsPY_B.Count - 1
                    ePersonPY.UID = iUID
                    ePersonPY = Nothing
                End If
                'Create The Replay Stats
                For iLoop4 = 0 To 27
                    Enc_Globals.glEncStatsPY_B(iStatCollectPY).ReplayStats(iLoop4) += m_Def_Globals.glPTStatsB(iLoop1).Data(Val(Mid$("03250405060708091011121314151617241823221920212729262800", 1 + (iLoop4 * 2), 2)), 0, 0)
                Next iLoop4
                ' This is the last accumulation for the row. Each team row therefore adds its
                ' replay line three times to glEncStatsPY_B, once per record kind.
                EncBatPTotals(Enc_Globals.glEncStatsPY_B(iStatCollectPY).ReplayStats)

                'Calculate Real Totals ----------------
                iLine = 0
                lPID = m_Def_Globals.glPTStatsB(iLoop1).Data(1, 0, 0)
                For iLoop2 = 0 To 5
                    If m_Def_Globals.glUIDDB(lPID).ReverseID_BT(iLoop2) = m_Def_Globals.glPTStatsB(iLoop1).Data(2, 0, 0) Then
                        iLine = m_Def_Globals.glUIDDB(lPID).ReverseID_BID(iLoop2)
                    End If
                Next iLoop2
                For lLoop = 0 To 27
                    ' The real totals use Real_T through the same map as the team pass.
                    Enc_Globals.glEncStatsPY_B(iStatCollectPY).RealStats(lLoop) += m_Def_Globals.glBattersDB(iLine).Stats.Real_T(Val(Mid$("01180203040506070809101112192021252217141516132324000026", 1 + (lLoop * 2), 2)))
                Next lLoop
                EncBatPTotals(Enc_Globals.glEncStatsPY_B(iStatCollectPY).RealStats)
            End If
        Next iLoop1
    End Sub

End Module
