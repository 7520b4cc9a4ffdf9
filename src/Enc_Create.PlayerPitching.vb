' Folds one season's pitching into the encyclopedia's cumulative records. Replay figures read from
' glPStatsP or glPTStatsP are added to c_EncStats records, and the pitcher's real figures from
' glPitchersDB are added beside them. AddPlayerPitching makes three passes: per-player records in
' glEncStatsP_P (three splits each), per-franchise records in glEncStatsPT_P, and three records
' per player-team row in glEncStatsPY_P. Records are found through index lists on glEncUID, also
' keyed by glEncyclopedia.Playoff, and are created when no index exists. Each changed array goes
' to EncPitchPTotals right after its additions, and calling this twice for the same year and flag
' adds the season twice.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic

Partial Module Enc_Create

    ''' <summary>
    ''' The first two passes ignore iYear; only the last pass uses it as a key. Every record is
    ''' matched against glEncyclopedia.Playoff, so regular-season and playoff figures never mix.
    ''' </summary>
    Public Sub AddPlayerPitching(ByVal iYear As Integer)

        Dim tString As String
        Dim tReal As String
        Dim r As Integer
        Dim uid As Integer
        Dim jr As Integer

        ' tString maps ReplayStats slots to Data rows: slot z reads the two characters starting at
        ' position 1 + 2z. It holds 26 pairs, so slot 0 reads row 03 and slot 2 reads row 31.
        ' Reordering the pairs moves figures between ReplayStats slots.
        tString = "03" & "04" & "31" & "22" & "05" & "06" & "07" & "08" & "09" & "10" & "11" & "12" & "13" & "14" & "15" & "16" & "17" & "18" & "19" & "25" _
        & "20" & "21" & "23" & "26" & "27" & "24"
        ' tReal does the same for RealStats, giving indexes into Real_S or Real_T. It is split
        ' over two statements but also holds 26 pairs, so both maps fill the same number of slots.
        ' Slots 1 and 2 both read index 02.
        tReal = "01" & "02" & "02" & "24" & "03" & "04" & "19" & "05" & "06" & "07" & "08" & "09" & "20" & "10" & "11" & "12" & "14" & "13" & "16" & "17"
        tReal = tReal & "15" & "18" & "25" & "27" & "28" & "23"

        Dim tempE As c_EncStats
        Dim iFind As Integer
        Dim i As Integer
        Dim z As Integer
        Dim s As Integer
        Dim sn As Integer
        Dim pp As Integer
        Dim pMon As Integer
        Dim ss As String
        Dim si As Integer
        Dim d As Integer
        Dim dfr As Integer
        Dim ise As Integer

        Dim iIndex As Integer
        ' Item 0 is skipped here, as in the other passes. Data(1,0,0) holds the player's UID,
        ' which mUIDID turns into an index into glEncUID.
        For i = 1 To glPStatsP.Count - 1
            iIndex = mUIDID(CInt(glPStatsP.Item(i).Data(1, 0, 0)))
            ' Each player row carries three splits in the second Data dimension. Each split s has
            ' its own record, remembered in PitchStatR(s), or in PitchStatP(s) for playoffs.
            For s = 0 To 2
                iFind = glEncUID(iIndex).PitchStatR(s)

                If glEncyclopedia.Playoff = True Then
                    iFind = glEncUID(iIndex).PitchStatP(s)
                End If

                ' A stored index of 0 means no record yet. This relies on glEncStatsP_P already
                ' holding an item at index 0 before the first call. Otherwise the first new record
                ' would get index 0 and be created again on the next lookup.
                If iFind = 0 Then
                    'Not Found
                    glEncStatsP_P.Add(New c_EncStats) 'Add New Period
                    ' The new record is the last list item. Its index is saved on the player so
                    ' that later seasons add into it, and Pitcher, UID and bPlayoff identify it.
                    tempE = glEncStatsP_P.Item(glEncStatsP_P.Count - 1)
                    If glEncyclopedia.Playoff = True Then
                        glEncUID(iIndex).PitchStatP(s) = glEncStatsP_P.Count - 1
                    Else
                        glEncUID(iIndex).PitchStatR(s) = glEncStatsP_P.Count - 1
                    End If
                    iFind = glEncStatsP_P.Count - 1
                    tempE.Pitcher = s
                    tempE.UID = iIndex
                    tempE.bPlayoff = glEncyclopedia.Playoff

                    tempE = Nothing
                End If
                ' Len(tString) / 2 - 1 is 25, because the string holds 52 characters. For example,
                ' z = 3 takes characters 7-8, "22", so Data(22, s, 0) is added to ReplayStats(3).
                For z = 0 To CInt(Len(tString) / 2 - 1)
                    glEncStatsP_P.Item(iFind).ReplayStats(z) = glEncStatsP_P.Item(iFind).ReplayStats(z) + glPStatsP.Item(i).Data(CInt(Val(Mid$(tString, 1 + (z * 2), 2))), s, 0)
                Next z
                ' Totals are refreshed after the replay sums and again after the real sums, each
                ' on its own array.
                EncPitchPTotals(glEncStatsP_P.Item(iFind).ReplayStats)

                ' Real figures are added only with split 0, so the real line is counted once per
                ' player rather than three times. ReverseID_PID(0) picks the first pitcher entry
                ' linked to the UID, and its Real_S array is read.
                If s = 0 Then
                    sn = CInt(glPStatsP.Item(i).Data(1, 0, 0))
                    pp = glUIDDB(sn).ReverseID_PID(0)

                    'Assume PPos Is Not 11S for Now
                    For z = 0 To CInt(Len(tReal) / 2 - 1)
                        glEncStatsP_P.Item(iFind).RealStats(z) = glEncStatsP_P.Item(iFind).RealStats(z) + glPitchersDB.Item(pp).Stats.Real_S(CInt(Val(Mid$(tReal, 1 + (z * 2), 2))))
                    Next z
                    EncPitchPTotals(glEncStatsP_P.Item(iFind).RealStats)

                End If
            Next s
        Next i

        'PTStats
        For i = 1 To glPTStatsP.Count - 1
            ' pMon is reset so that a row whose team matches none of the six ReverseID_PT slots
            ' stays 0 and is skipped. If several slots match, the last one wins.
            pMon = 0
            For z = 0 To 5
                If glUIDDB.Item(glPTStatsP.Item(i).Data(1, 0, 0)).ReverseID_PT(z) = glPTStatsP.Item(i).Data(2, 0, 0) Then
                    pMon = glUIDDB.Item(glPTStatsP.Item(i).Data(1, 0, 0)).ReverseID_PID(z)
                End If
            Next z

            If pMon > 0 Then
                si = mUIDID(CInt(glPTStatsP.Item(i).Data(1, 0, 0)))
                ' Records in this pass are keyed by franchise, not team. Rows from different teams
                ' of one franchise therefore add into the same glEncStatsPT_P record.
                d = mTeamID(CInt(glPTStatsP.Item(i).Data(2, 0, 0)))
                dfr = glEncTeams(d).Franchise

                iIndex = 0
                ' The scan has no early exit, so when several index entries match both franchise
                ' and playoff flag, the last one is used.
                For ise = 0 To glEncUID(si).TeamStatPNew.Count - 1
                    If glEncUID(si).TeamStatPNew.Item(ise).FranchiseID = dfr Then
                        If glEncUID(si).TeamStatPNew.Item(ise).bPlayoff = glEncyclopedia.Playoff Then
                            iIndex = glEncUID(si).TeamStatPNew.Item(ise).StatID
                        End If
                    End If
                Next ise

                ' StatID 0 means not found, with the same index-0 precondition, here on
                ' glEncStatsPT_P. The new c_EncIndex entry stores StatID, franchise and playoff
                ' flag so that the scan above finds it next time.
                If iIndex = 0 Then
                    'Not Found
                    glEncStatsPT_P.Add(New c_EncStats) 'Add New Period
                    tempE = glEncStatsPT_P.Item(glEncStatsPT_P.Count - 1)
                    tempE.Franchise = dfr
                    tempE.bPlayoff = glEncyclopedia.Playoff

                    glEncUID(si).TeamStatPNew.Add(New c_EncIndex)

                    glEncUID(si).TeamStatPNew.Item(glEncUID(si).TeamStatPNew.Count - 1).StatID = glEncStatsPT_P.Count - 1

                    glEncUID(si).TeamStatPNew.Item(glEncUID(si).TeamStatPNew.Count - 1).FranchiseID = dfr
                    glEncUID(si).TeamStatPNew.Item(glEncUID(si).TeamStatPNew.Count - 1).bPlayoff = glEncyclopedia.Playoff

                    iIndex = glEncStatsPT_P.Count - 1
                    tempE.UID = si
                    tempE = Nothing
                End If

                For r = 0 To CInt(Len(tString) / 2 - 1)
                    ' Team rows have only one split, so Data is read at (code, 0, 0).
                    glEncStatsPT_P.Item(iIndex).ReplayStats(r) = glEncStatsPT_P.Item(iIndex).ReplayStats(r) + glPTStatsP.Item(i).Data(CInt(Val(Mid$(tString, 1 + (r * 2), 2))), 0, 0)

                Next r
                EncPitchPTotals(glEncStatsPT_P.Item(iIndex).ReplayStats)

                sn = glPTStatsP.Item(i).Data(1, 0, 0)
                ' This repeats the slot scan with unchanged inputs, so pMon ends with the same
                ' value that was tested above.
                For z = 0 To 5
                    If glUIDDB.Item(sn).ReverseID_PT(z) = glPTStatsP.Item(i).Data(2, 0, 0) Then
                        pMon = glUIDDB.Item(sn).ReverseID_PID(z)
                    End If
                Next z

                'Assume PPos Is Not 11S for Now
                For r = 0 To CInt(Len(tReal) / 2 - 1)
                    ' Per-team real figures come from Real_T rather than the Real_S array used in
                    ' the first pass.
                    glEncStatsPT_P.Item(iIndex).RealStats(r) = glEncStatsPT_P.Item(iIndex).RealStats(r) + glPitchersDB.Item(pMon).Stats.Real_T(CInt(Val(Mid$(tReal, 1 + (r * 2), 2))))
                Next r
                EncPitchPTotals(glEncStatsPT_P.Item(iIndex).RealStats)

            End If
        Next i

        'PYStats
        For i = 1 To glPTStatsP.Count - 1
            pMon = 0

            For z = 0 To 5
                If glUIDDB.Item(glPTStatsP.Item(i).Data(1, 0, 0)).ReverseID_PT(z) = glPTStatsP.Item(i).Data(2, 0, 0) Then
                    pMon = glUIDDB.Item(glPTStatsP.Item(i).Data(1, 0, 0)).ReverseID_PID(z)
                End If
            Next z

            If pMon > 0 Then
                si = mUIDID(CInt(glPTStatsP.Item(i).Data(1, 0, 0)))

                d = mTeamID(CInt(glPTStatsP.Item(i).Data(2, 0, 0)))

                ' This is the season lookup: YearID = iYear with TeamID 0. A pitcher with two
                ' teams in one season sends both rows into this single record.
                iIndex = 0
                For ise = 0 To glEncUID(si).YearStatPNew.Count - 1
                    If glEncUID(si).YearStatPNew.Item(ise).YearID = iYear Then
                        If glEncUID(si).YearStatPNew.Item(ise).TeamID = 0 Then
                            If glEncUID(si).YearStatPNew.Item(ise).bPlayoff = glEncyclopedia.Playoff Then
                                iIndex = glEncUID(si).YearStatPNew.Item(ise).StatID
                            End If
                        End If
                    End If
                Next ise

                ' Only YearID is set on the new index entry. Later matching therefore depends on
                ' c_EncIndex starting TeamID at 0.
                If iIndex = 0 Then
                    'Not Found
                    glEncStatsPY_P.Add(New c_EncStats) 'Add New Period
                    tempE = glEncStatsPY_P.Item(glEncStatsPY_P.Count - 1)
                    tempE.Year = iYear
                    tempE.bPlayoff = glEncyclopedia.Playoff

                    glEncUID(si).YearStatPNew.Add(New c_EncIndex)

                    glEncUID(si).YearStatPNew.Item(glEncUID(si).YearStatPNew.Count - 1).StatID = glEncStatsPY_P.Count - 1

                    glEncUID(si).YearStatPNew.Item(glEncUID(si).YearStatPNew.Count - 1).YearID = iYear
                    glEncUID(si).YearStatPNew.Item(glEncUID(si).YearStatPNew.Count - 1).bPlayoff = glEncyclopedia.Playoff

                    iIndex = glEncStatsPY_P.Count - 1
                    tempE.UID = si
                    tempE = Nothing
                End If

                For r = 0 To CInt(Len(tString) / 2 - 1)
                    glEncStatsPY_P.Item(iIndex).ReplayStats(r) = glEncStatsPY_P.Item(iIndex).ReplayStats(r) + glPTStatsP.Item(i).Data(CInt(Val(Mid$(tString, 1 + (r * 2), 2))), 0, 0)

                Next r
                EncPitchPTotals(glEncStatsPY_P.Item(iIndex).ReplayStats)

                sn = glPTStatsP.Item(i).Data(1, 0, 0)
                'Assume PPos Is Not 11S for Now
                For r = 0 To CInt(Len(tReal) / 2 - 1)
                    glEncStatsPY_P.Item(iIndex).RealStats(r) = glEncStatsPY_P.Item(iIndex).RealStats(r) + glPitchersDB.Item(pMon).Stats.Real_T(CInt(Val(Mid$(tReal, 1 + (r * 2), 2))))
                Next r
                EncPitchPTotals(glEncStatsPY_P.Item(iIndex).RealStats)

                ' This is the team-career lookup: YearID 0 and TeamID d. The record grows across
                ' every season the pitcher spends with team d.
                iIndex = 0
                For ise = 0 To glEncUID(si).YearStatPNew.Count - 1
                    If glEncUID(si).YearStatPNew.Item(ise).YearID = 0 Then
                        If glEncUID(si).YearStatPNew.Item(ise).TeamID = d Then
                            If glEncUID(si).YearStatPNew.Item(ise).bPlayoff = glEncyclopedia.Playoff Then
                                iIndex = glEncUID(si).YearStatPNew.Item(ise).StatID
                            End If
                        End If
                    End If
                Next ise


                ' Here YearID is left unset on the index entry, so the lookup relies on it
                ' starting at 0.
                If iIndex = 0 Then
                    'Not Found
                    glEncStatsPY_P.Add(New c_EncStats) 'Add New Period
                    tempE = glEncStatsPY_P.Item(glEncStatsPY_P.Count - 1)
                    tempE.Year = 0
                    tempE.Team = d

                    tempE.bPlayoff = glEncyclopedia.Playoff

                    glEncUID(si).YearStatPNew.Add(New c_EncIndex)

                    glEncUID(si).YearStatPNew.Item(glEncUID(si).YearStatPNew.Count - 1).StatID = glEncStatsPY_P.Count - 1

                    glEncUID(si).YearStatPNew.Item(glEncUID(si).YearStatPNew.Count - 1).TeamID = d
                    glEncUID(si).YearStatPNew.Item(glEncUID(si).YearStatPNew.Count - 1).bPlayoff = glEncyclopedia.Playoff


                    iIndex = glEncStatsPY_P.Count - 1
                    tempE.UID = si
                    tempE = Nothing

                End If

                For r = 0 To CInt(Len(tString) / 2 - 1)
                    glEncStatsPY_P.Item(iIndex).ReplayStats(r) = glEncStatsPY_P.Item(iIndex).ReplayStats(r) + glPTStatsP.Item(i).Data(CInt(Val(Mid$(tString, 1 + (r * 2), 2))), 0, 0)
                Next r
                EncPitchPTotals(glEncStatsPY_P.Item(iIndex).ReplayStats)

                ' pMon is recomputed from the same row and gives the same value as the check at
                ' the top of this iteration.
                pMon = 0
                sn = glPTStatsP.Item(i).Data(1, 0, 0)

                For z = 0 To 5
                    If glUIDDB.Item(sn).ReverseID_PT(z) = glPTStatsP.Item(i).Data(2, 0, 0) Then
                        pMon = glUIDDB.Item(sn).ReverseID_PID(z)
                    End If
                Next z

                'Assume PPos Is Not 11S for Now
                For r = 0 To CInt(Len(tReal) / 2 - 1)
                    glEncStatsPY_P.Item(iIndex).RealStats(r) = glEncStatsPY_P.Item(iIndex).RealStats(r) + glPitchersDB.Item(pMon).Stats.Real_T(CInt(Val(Mid$(tReal, 1 + (r * 2), 2))))
                Next r
                EncPitchPTotals(glEncStatsPY_P.Item(iIndex).RealStats)

                ' This is the season-with-team lookup. Both keys must match, so each season, team
                ' and playoff flag combination has one record.
                iIndex = 0
                For ise = 0 To glEncUID(si).YearStatPNew.Count - 1
                    If glEncUID(si).YearStatPNew.Item(ise).YearID = iYear Then
                        If glEncUID(si).YearStatPNew.Item(ise).TeamID = d Then
                            If glEncUID(si).YearStatPNew.Item(ise).bPlayoff = glEncyclopedia.Playoff Then
                                iIndex = glEncUID(si).YearStatPNew.Item(ise).StatID
                            End If
                        End If
                    End If
                Next ise


                ' Only this record gets display fields. PicTeam comes from glTeamsDB by the row's
                ' team key. PicYear comes from the first matching linked pitcher entry, because
                ' Exit For stops at the first match, unlike the pMon scans. Franchise comes from
                ' glEncTeams.
                If iIndex = 0 Then
                    'Not Found
                    glEncStatsPY_P.Add(New c_EncStats) 'Add New Period
                    tempE = glEncStatsPY_P.Item(glEncStatsPY_P.Count - 1)
                    tempE.Team = d
                    tempE.Year = iYear

                    tempE.PicTeam = glTeamsDB.Item(CInt(glPTStatsP.Item(i).Data(2, 0, 0))).sName

                    tempE.bPlayoff = glEncyclopedia.Playoff

                    For z = 0 To 5
                        If glUIDDB.Item(glPTStatsP.Item(i).Data(1, 0, 0)).ReverseID_PT(z) = glPTStatsP.Item(i).Data(2, 0, 0) Then
                            tempE.PicYear = glPitchersDB.Item(glUIDDB.Item(glPTStatsP.Item(i).Data(1, 0, 0)).ReverseID_PID(z)).Year
                            Exit For
                        End If
                    Next z

                    tempE.Franchise = glEncTeams(d).Franchise

                    glEncUID(si).YearStatPNew.Add(New c_EncIndex)


                    glEncUID(si).YearStatPNew.Item(glEncUID(si).YearStatPNew.Count - 1).StatID = glEncStatsPY_P.Count - 1

                    glEncUID(si).YearStatPNew.Item(glEncUID(si).YearStatPNew.Count - 1).TeamID = d

                    glEncUID(si).YearStatPNew.Item(glEncUID(si).YearStatPNew.Count - 1).YearID = iYear
                    glEncUID(si).YearStatPNew.Item(glEncUID(si).YearStatPNew.Count - 1).bPlayoff = glEncyclopedia.Playoff


                    iIndex = glEncStatsPY_P.Count - 1
                    tempE.UID = si
                    tempE = Nothing

                End If

                ' As with the other two records, the replay rows and then the Real_T figures are
                ' added, and each array's totals are refreshed.
                For r = 0 To CInt(Len(tString) / 2 - 1)
                    glEncStatsPY_P.Item(iIndex).ReplayStats(r) = glEncStatsPY_P.Item(iIndex).ReplayStats(r) + glPTStatsP.Item(i).Data(CInt(Val(Mid$(tString, 1 + (r * 2), 2))), 0, 0)
                Next r
                EncPitchPTotals(glEncStatsPY_P.Item(iIndex).ReplayStats)

                pMon = 0
                sn = glPTStatsP.Item(i).Data(1, 0, 0)

                For z = 0 To 5
                    If glUIDDB.Item(sn).ReverseID_PT(z) = glPTStatsP.Item(i).Data(2, 0, 0) Then
                        pMon = glUIDDB.Item(sn).ReverseID_PID(z)
                    End If
                Next z

                'Assume PPos Is Not 11S for Now
                For r = 0 To CInt(Len(tReal) / 2 - 1)
                    glEncStatsPY_P.Item(iIndex).RealStats(r) = glEncStatsPY_P.Item(iIndex).RealStats(r) + glPitchersDB.Item(pMon).Stats.Real_T(CInt(Val(Mid$(tReal, 1 + (r * 2), 2))))
                Next r
                EncPitchPTotals(glEncStatsPY_P.Item(iIndex).RealStats)


            End If
        Next i

    End Sub

End Module
