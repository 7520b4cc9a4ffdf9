' Turns one season's stored results into encyclopedia records held in shared global lists.
' AddAwards reads the chosen winners from glAwards and the season stat tables, and writes each
' award twice: once to Enc_Globals.glEncAwards with the player index in UID, and once to that
' player's own Awards list in glEncUID. The two split routines walk the batting and pitching game
' logs row by row. They add each row into per-player split accumulators in mUIDSplits, keyed by
' the raw player id from the log, partly through the AddEnc helpers. SortEncPlayers builds a
' name-ordered index over glEncUID, and GetUIDID and GetTeamID return an existing encyclopedia
' entry or append a new one.
Imports PC_Replay_Baseball.Def_Collections
Imports PC_Replay_Baseball.Enc_Collections

Partial Module Enc_Create

    ''' <summary>
    ''' Records every award for iYear under fixed type codes: 1 and 2 from the MVP and CyYoung
    ''' picks, 5 to 13 from the nine GG slots, 14 to 16 for the three batting leaders, 3 when one
    ''' batter leads all three, 17 to 19 for the three pitching leaders, and 4 when one pitcher
    ''' leads all three. Leaders are found in two passes per group: first the best value per
    ''' conference, then every player equal to it. Ties therefore give several winners.
    ''' </summary>
    Public Sub AddAwards(iYear As Integer)
        Dim iLp As Integer
        Dim X As Integer
        Dim lgA As Integer
        Dim xA As Integer
        Dim iConf As Integer
        Dim iCount As Integer
        Dim lBestV(,) As Single, lgi As Integer
        Dim e As c_encAwards, e2 As c_encAwards

        ' Called once, ahead of every read of glAwards in this method.
        Call RR_Awards.SetAwards(False)


        ' Index 0 is included here, unlike the later loops that start at 1. Entry 0 never has Conf
        ' set, so its MVP and CyYoung records carry no conference name.
        For iLp = 0 To glConfDB.Count - 1
            ' mUIDID maps the chosen player to a glEncUID index; a result of 0 or less means no
            ' entry, and that award is skipped.
            lgA = mUIDID(glAwards(iLp).MVP)
            If lgA > 0 Then
                Enc_Globals.glEncAwards.Add(New c_encAwards)
                glEncUID(lgA).Awards.Add(New c_encAwards)

                ' The new record is the last item of the list just added to. e and e2 are separate
                ' objects, so each field is set on both; only the global copy gets UID here.
                e = Enc_Globals.glEncAwards(Enc_Globals.glEncAwards.Count - 1)
                If iLp > 0 Then
                    e.Conf = glConfDB(iLp).sName
                End If
                e.UID = lgA
                e.Type = 1
                e.Year = iYear

                e2 = glEncUID(lgA).Awards(glEncUID(lgA).Awards.Count - 1)
                If iLp > 0 Then
                    e2.Conf = glConfDB(iLp).sName
                End If
                e2.Type = 1
                e2.Year = iYear
            End If
            lgA = mUIDID(glAwards(iLp).CyYoung)
            If lgA > 0 Then
                Enc_Globals.glEncAwards.Add(New c_encAwards)
                glEncUID(lgA).Awards.Add(New c_encAwards)

                e = Enc_Globals.glEncAwards(Enc_Globals.glEncAwards.Count - 1)
                If iLp > 0 Then
                    e.Conf = glConfDB(iLp).sName
                End If
                e.UID = lgA
                e.Type = 2
                e.Year = iYear

                e2 = glEncUID(lgA).Awards(glEncUID(lgA).Awards.Count - 1)
                If iLp > 0 Then
                    e2.Conf = glConfDB(iLp).sName
                End If
                e2.Type = 2
                e2.Year = iYear
            End If
        Next iLp
        ' Conference 0 is skipped, and each of the nine GG slots becomes type xA + 4, so slot 1 is
        ' type 5 and slot 9 is type 13.
        For iConf = 1 To glConfDB.Count - 1
            For xA = 1 To 9
                lgA = mUIDID(glAwards(iConf).GG(xA))
                If lgA > 0 Then
                    Enc_Globals.glEncAwards.Add(New c_encAwards)
                    glEncUID(lgA).Awards.Add(New c_encAwards)

                    e = Enc_Globals.glEncAwards(Enc_Globals.glEncAwards.Count - 1)
                    If iConf > 0 Then
                        e.Conf = glConfDB(iConf).sName
                    End If
                    e.UID = lgA
                    e.Type = xA + 4
                    e.Year = iYear

                    e2 = glEncUID(lgA).Awards(glEncUID(lgA).Awards.Count - 1)
                    If iConf > 0 Then
                        e2.Conf = glConfDB(iConf).sName
                    End If
                    e2.Type = xA + 4
                    e2.Year = iYear
                End If
            Next xA
        Next iConf

        ' lBestV(stat, conf) holds the best value seen for stats 1 to 3 in each conference. ReDim
        ' resets every cell to 0, so a value must be above 0 to replace it.
        ReDim lBestV(3, glConfDB.Count - 1)

        ' First batting pass only finds the best values; awards are made in the next pass. Row 0
        ' of glPStatsB is skipped.
        For iLp = 1 To glPStatsB.Count - 1
            With glPStatsB(iLp)
                For iConf = 1 To glConfDB.Count - 1
                    For lgi = 1 To 3
                        ' Data(1,0,0) is used directly as a glUIDDB index here, while the award
                        ' pass maps it through mUIDID to find the award owner.
                        lgA = .Data(1, 0, 0)
                        xA = 0
                        If lgi = 1 Then
                            ' Only stat 1 needs a team. The first of up to six team slots with a
                            ' positive TeamBS whose team sits in this conference gives the games
                            ' count W + l.
                            For X = 0 To 5
                                If glUIDDB(lgA).TeamBS(X) > 0 And _
                                 glTeamsDB(glUIDDB(lgA).TeamBT(X)).Conf = iConf Then
                                    xA = glStandingsDB(glUIDDB(lgA).TeamBT(X)).W + glStandingsDB(glUIDDB(lgA).TeamBT(X)).l
                                    Exit For
                                End If
                            Next X
                        End If
                        Select Case lgi
                            Case 1
                                ' Qualifying rule for stat 1: Data(25) must reach 3.1 per team
                                ' game. With 162 games that is 162 * 3.1 = 502.2, so 502 fails and
                                ' 503 passes. A player with no team in the conference has xA = 0
                                ' and never qualifies.
                                If .Data(25, 0, iConf) >= (xA * 3.1) And xA > 0 Then
                                    If .Data(15, 0, iConf) > lBestV(1, iConf) Then
                                        lBestV(1, iConf) = .Data(15, 0, iConf)
                                    End If
                                End If
                            Case 2
                                ' Stats 2 and 3 need no qualifying count; the largest value wins.
                                If .Data(9, 0, iConf) > lBestV(2, iConf) Then
                                    lBestV(2, iConf) = .Data(9, 0, iConf)
                                End If
                            Case 3
                                If .Data(10, 0, iConf) > lBestV(3, iConf) Then
                                    lBestV(3, iConf) = .Data(10, 0, iConf)
                                End If
                        End Select
                    Next lgi
                Next iConf
            End With
        Next iLp

        ' Second batting pass: every qualifying player whose value equals the conference best gets
        ' the award. iCount counts how many of the three stats the player leads in that
        ' conference.
        For iLp = 1 To glPStatsB.Count - 1
            With glPStatsB(iLp)
                lgA = .Data(1, 0, 0)
                xA = mUIDID(.Data(1, 0, 0))
                For iConf = 1 To glConfDB.Count - 1
                    iCount = 0
                    For lgi = 1 To 3
                        Dim lgi2 As Integer
                        lgi2 = 0
                        If lgi = 1 Then
                            For X = 0 To 5
                                If glUIDDB(lgA).TeamBS(X) > 0 And _
                                 glTeamsDB(glUIDDB(lgA).TeamBT(X)).Conf = iConf Then
                                    lgi2 = glStandingsDB(glUIDDB(lgA).TeamBT(X)).W + glStandingsDB(glUIDDB(lgA).TeamBT(X)).l
                                    Exit For
                                End If
                            Next X
                        End If
                        Dim bNext As Boolean
                        bNext = False
                        Select Case lgi
                            Case 1
                                ' Same qualifying test as the first pass, so a leader found there
                                ' still qualifies here.
                                If .Data(25, 0, iConf) >= (lgi2 * 3.1) And lgi2 > 0 Then
                                    If .Data(15, 0, iConf) = lBestV(1, iConf) Then
                                        bNext = True
                                    End If
                                End If
                            Case 2
                                If .Data(9, 0, iConf) = lBestV(2, iConf) Then
                                    bNext = True
                                End If
                            Case 3
                                If .Data(10, 0, iConf) = lBestV(3, iConf) Then
                                    bNext = True
                                End If
                        End Select
                        ' xA is the mUIDID result. A player with no encyclopedia entry can still
                        ' set the best value in the first pass but gets no record here.
                        If bNext = True AndAlso xA > 0 Then
                            iCount += 1
                            Enc_Globals.glEncAwards.Add(New c_encAwards)
                            glEncUID(xA).Awards.Add(New c_encAwards)

                            e = Enc_Globals.glEncAwards(Enc_Globals.glEncAwards.Count - 1)
                            e.Conf = glConfDB(iConf).sName
                            e.UID = xA
                            ' Type is 13 + stat, so stats 1, 2 and 3 become types 14, 15 and 16.
                            e.Type = lgi + 13
                            e.Year = iYear

                            e2 = glEncUID(xA).Awards(glEncUID(xA).Awards.Count - 1)
                            If iConf > 0 Then
                                e2.Conf = glConfDB(iConf).sName
                            End If
                            e2.Conf = glConfDB(iConf).sName
                            e2.UID = xA
                            e2.Type = lgi + 13
                            e2.Year = iYear
                        End If
                    Next lgi
                    ' Leading all three batting stats in one conference adds a type 3 record on
                    ' top of the three single awards.
                    If iCount = 3 Then
                        Enc_Globals.glEncAwards.Add(New c_encAwards)
                        glEncUID(xA).Awards.Add(New c_encAwards)

                        e = Enc_Globals.glEncAwards(Enc_Globals.glEncAwards.Count - 1)
                        e.Conf = glConfDB(iConf).sName
                        e.UID = xA
                        e.Type = 3
                        e.Year = iYear

                        e2 = glEncUID(xA).Awards(glEncUID(xA).Awards.Count - 1)
                        If iConf > 0 Then
                            e2.Conf = glConfDB(iConf).sName
                        End If
                        e2.Conf = glConfDB(iConf).sName
                        e2.UID = xA
                        e2.Type = 3
                        e2.Year = iYear
                    End If

                Next iConf
            End With
        Next iLp

        ' Reset for pitching. Stat 3 is lowest-wins, so its cells start at 999 and any qualifying
        ' value under 999 replaces it. Stats 1 and 2 start at 0 and are highest-wins.
        ReDim lBestV(3, glConfDB.Count - 1)
        For iLp = 1 To glConfDB.Count - 1
            lBestV(3, iLp) = 999
        Next iLp

        For iLp = 1 To glPStatsP.Count - 1
            With glPStatsP(iLp)
                lgA = .Data(1, 0, 0)
                For iConf = 1 To glConfDB.Count - 1
                    For lgi = 1 To 3
                        Dim lgi2 As Integer
                        lgi2 = 0
                        ' Here the team games count is needed only for stat 3. It is found through
                        ' TeamPS and TeamPT with the same first-match rule used for batters.
                        If lgi = 3 Then
                            For X = 0 To 5
                                If glUIDDB(lgA).TeamPS(X) > 0 Then
                                    If glTeamsDB(glUIDDB(lgA).TeamPT(X)).Conf = iConf Then
                                        lgi2 = glStandingsDB(glUIDDB(lgA).TeamPT(X)).W + glStandingsDB(glUIDDB(lgA).TeamPT(X)).l
                                        Exit For
                                    End If
                                End If
                            Next X
                        End If
                        Select Case lgi
                            Case 3
                                ' Stat 3 qualifies when Data(11) is at least 3 per team game; for
                                ' example, 162 games needs 486. The lowest Data(22) among
                                ' qualifiers is kept.
                                If .Data(11, 0, iConf) >= (lgi2 * 3) And lgi2 > 0 Then
                                    If .Data(22, 0, iConf) < lBestV(3, iConf) Then
                                        lBestV(3, iConf) = .Data(22, 0, iConf)
                                    End If
                                End If
                            Case 1
                                If .Data(3, 0, iConf) > lBestV(1, iConf) Then
                                    lBestV(1, iConf) = .Data(3, 0, iConf)
                                End If
                            Case 2
                                If .Data(18, 0, iConf) > lBestV(2, iConf) Then
                                    lBestV(2, iConf) = .Data(18, 0, iConf)
                                End If
                        End Select


                    Next lgi
                Next iConf
            End With
        Next iLp

        ' Second pitching pass mirrors the batting one: equality with the stored best marks a
        ' leader, and tied players all win.
        For iLp = 1 To glPStatsP.Count - 1
            With glPStatsP(iLp)
                lgA = .Data(1, 0, 0)
                xA = mUIDID(.Data(1, 0, 0))
                For iConf = 1 To glConfDB.Count - 1
                    iCount = 0
                    For lgi = 1 To 3
                        Dim lgi2 As Integer
                        lgi2 = 0
                        If lgi = 3 Then
                            For X = 0 To 5
                                If glUIDDB(lgA).TeamPS(X) > 0 And _
                                 glTeamsDB(glUIDDB(lgA).TeamPT(X)).Conf = iConf Then
                                    lgi2 = glStandingsDB(glUIDDB(lgA).TeamPT(X)).W + glStandingsDB(glUIDDB(lgA).TeamPT(X)).l
                                    Exit For
                                End If
                            Next X
                        End If
                        Dim bNext As Boolean
                        bNext = False
                        Select Case lgi
                            Case 3
                                If .Data(11, 0, iConf) >= (lgi2 * 3) And lgi2 > 0 Then
                                    If .Data(22, 0, iConf) = lBestV(3, iConf) Then
                                        bNext = True
                                    End If
                                End If
                            Case 1
                                If .Data(3, 0, iConf) = lBestV(1, iConf) Then
                                    bNext = True
                                End If
                            Case 2
                                If .Data(18, 0, iConf) = lBestV(2, iConf) Then
                                    bNext = True
                                End If
                        End Select
                        If bNext = True AndAlso xA > 0 Then
                            iCount += 1
                            Enc_Globals.glEncAwards.Add(New c_encAwards)
                            glEncUID(xA).Awards.Add(New c_encAwards)

                            e = Enc_Globals.glEncAwards(Enc_Globals.glEncAwards.Count - 1)
                            e.Conf = glConfDB(iConf).sName
                            e.UID = xA
                            ' Types 17, 18 and 19 for pitching stats 1, 2 and 3.
                            e.Type = lgi + 16
                            e.Year = iYear

                            e2 = glEncUID(xA).Awards(glEncUID(xA).Awards.Count - 1)
                            If iConf > 0 Then
                                e2.Conf = glConfDB(iConf).sName
                            End If
                            e2.Conf = glConfDB(iConf).sName
                            e2.UID = xA
                            e2.Type = lgi + 16
                            e2.Year = iYear
                        End If
                    Next lgi
                    ' Leading all three pitching stats in one conference adds a type 4 record.
                    If iCount = 3 Then
                        Enc_Globals.glEncAwards.Add(New c_encAwards)
                        glEncUID(xA).Awards.Add(New c_encAwards)

                        e = Enc_Globals.glEncAwards(Enc_Globals.glEncAwards.Count - 1)
                        e.Conf = glConfDB(iConf).sName
                        e.UID = xA
                        e.Type = 4
                        e.Year = iYear

                        e2 = glEncUID(xA).Awards(glEncUID(xA).Awards.Count - 1)
                        If iConf > 0 Then
                            e2.Conf = glConfDB(iConf).sName
                        End If
                        e2.Conf = glConfDB(iConf).sName
                        e2.UID = xA
                        e2.Type = 4
                        e2.Year = iYear
                    End If
                Next iConf
            End With
        Next iLp
    End Sub

    ''' <summary>
    ''' Fills glEncPlayerSort so that walking it from index 1 visits glEncUID in order of sName,
    ''' then cName for equal sName. It is a bubble sort on the index array only, and glEncUID itself
    ''' is never reordered. Passes repeat until one makes no swap, so n players can take up to n - 1
    ''' swapping passes. Slot 0 is not assigned and stays 0.
    ''' </summary>
    Public Sub SortEncPlayers()
        Dim bDone As Boolean, tempv As Integer
        Dim X As Integer

        ReDim Enc_Globals.glEncPlayerSort(glEncUID.Count - 1)
        For X = 1 To glEncUID.Count - 1
            glEncPlayerSort(X) = X
        Next X

        Do
            bDone = True
            ' With only one real player (Count 2) this range is empty, and the Do loop ends after
            ' a single pass.
            For X = 1 To glEncUID.Count - 2
                Dim bMove As Boolean
                bMove = False
                ' String > and = here follow the module's Option Compare setting.
                If glEncUID(glEncPlayerSort(X)).sName > glEncUID(glEncPlayerSort(X + 1)).sName Then
                    bMove = True
                End If
                If glEncUID(glEncPlayerSort(X)).sName = glEncUID(glEncPlayerSort(X + 1)).sName Then
                    If glEncUID(glEncPlayerSort(X)).cName > glEncUID(glEncPlayerSort(X + 1)).cName Then
                        bMove = True
                    End If
                End If

                ' Only a strict greater-than swaps, so players with identical sName and cName keep
                ' their relative order.
                If bMove = True Then
                    bDone = False
                    tempv = glEncPlayerSort(X)
                    glEncPlayerSort(X) = glEncPlayerSort(X + 1)
                    glEncPlayerSort(X + 1) = tempv
                    bMove = False
                End If
            Next X
        Loop Until bDone = True
    End Sub

    ''' <summary>
    ''' Adds one batting log row into the iSplit entry of the player's BatSplits. The index string
    ''' is read as 28 two-character pairs. Slot X takes the pair starting at character 1 + 2X, so
    ''' slot 0 uses characters 1-2 and slot 27 uses characters 55-56, and Val turns the pair into a
    ''' glLogB Data index.
    ''' </summary>
    Public Sub AddEncBatSplit(UID As Integer, iSplit As Integer, iLoop As Integer, iOldUID As Integer)
        Dim X As Integer

        With mUIDSplits.Item(iOldUID)
            For X = 0 To 27
                .BatSplits(iSplit).ReplayStats(X) += glLogB(iLoop).Data(Val(Mid("03250405060708091011121314151617241823221920212729262800", (1 + X * 2), 2)))
            Next X
            ' Slot 0 is raised by one for each row, on top of the value it received in the loop.
            .BatSplits(iSplit).ReplayStats(0) += 1
            ' Runs last, so EncBatPTotals receives the array with this row already added.
            EncBatPTotals(.BatSplits(iSplit).ReplayStats)
        End With


    End Sub

    ''' <summary>
    ''' Pitching counterpart of AddEncBatSplit. It uses glLogP and a 52-character map, so slots 0 to
    ''' 25 are filled, and no extra count is added to slot 0.
    ''' </summary>
    Public Sub AddEncPitchSplit(UID As Integer, iSplit As Integer, iLoop As Integer, iOldUID As Integer)
        Dim X As Integer

        With mUIDSplits.Item(iOldUID)
            ' Half the string length is the number of index pairs. This loop stops at that count
            ' minus 1.
            For X = 0 To (Len("0304312205060708091011121314151617181925202123262724") / 2) - 1
                .PitchSplits(iSplit).ReplayStats(X) += glLogP(iLoop).Data(Val(Mid("0304312205060708091011121314151617181925202123262724", (1 + X * 2), 2)))
            Next X
            ' Called after the row is folded in, on the same array.
            EncPitchPTotals(.PitchSplits(iSplit).ReplayStats)
        End With

    End Sub

    ''' <summary>
    ''' Walks every batting log row from index 1 and adds it to several splits for that row's
    ''' player: a side split of 0 or 1, split 2 or 3, split 4 or 5 from the game score, a
    ''' batting-order split, and one park and one opponent-team entry. Rows whose player has no
    ''' encyclopedia entry (UID of 0 or less) are skipped. Accumulators are read from mUIDSplits by
    ''' the raw id OldUID without checking that an item exists there.
    ''' </summary>
    Public Sub AddPlayerBattingSplits()
        Dim X As Integer
        Dim UID As Integer
        Dim OldUID As Integer
        Dim iLoop As Integer
        Dim iSplit As Integer

        For iLoop = 1 To glLogB.Count - 1
            UID = mUIDID(glLogB(iLoop).Data(2))
            OldUID = CInt(glLogB(iLoop).Data(2))
            With glLogB(iLoop)
                If UID > 0 Then
                    ' TS => TB^TBB^TIBB^THP^TH^TS
                    .Data(18) = (.Data(6) + .Data(7) + (.Data(8) * 2) + (.Data(9) * 3))


                    'Splits: This was adde AFTER all splits entered, The pgm uses the data set as is
                    ' Vs R/L/B/S ,H.,Defence,Variables,Month,Park & Team for each UID

                    'Standards
                    iSplit = 1 - .Data(53)
                    ' Data(53) serves as a side index of 0 or 1 throughout, so this gives split 1
                    ' for side 0 and split 0 for side 1.
                    AddEncBatSplit(UID, iSplit, iLoop, OldUID)

                    ' H./Vs Both
                    iSplit = 2
                    ' Split 3 when Data(54) is positive, otherwise 2.
                    If .Data(54) > 0 Then iSplit = 3
                    AddEncBatSplit(UID, iSplit, iLoop, OldUID)

                    ' Home / Away

                    iSplit = 4
                    ' Score(0, side) is compared with the other side's score. Split 5 applies when
                    ' this side's score is lower, and split 4 otherwise, ties included.
                    If glScheduleDB(.Data(1)).Score(0, .Data(53)) < glScheduleDB(.Data(1)).Score(0, 1 - .Data(53)) Then iSplit = 5
                    AddEncBatSplit(UID, iSplit, iLoop, OldUID)

                    'Batting Order
                    If .Data(29) > 0 Then
                        ' A Data(29) of 1 gives split 6, and 3 gives split 8; a zero value adds no
                        ' batting-order split.
                        iSplit = 5 + .Data(29)
                        AddEncBatSplit(UID, iSplit, iLoop, OldUID)
                    End If

                    ' Park

                    Dim gP As Integer
                    Dim lgp As Integer

                    ' A GamePark of 0 falls back to the park of the team at Team(1). The result is
                    ' mapped through mParks to the value stored in each park entry.
                    gP = glScheduleDB(.Data(1)).GamePark
                    lgp = 0
                    If gP = 0 Then gP = glTeamsDB(glScheduleDB(.Data(1)).Team(1)).Park
                    lgp = mParks(gP)
                    iSplit = -1

                    ' Linear search for an existing park entry. If none matches, a new
                    ' c_EncStatsSplit is appended and tagged with lgp, so each park appears at
                    ' most once per player.
                    For X = 0 To mUIDSplits.Item(OldUID).BatSplitPark.Count - 1
                        If mUIDSplits.Item(OldUID).BatSplitPark(X).Park = lgp Then
                            iSplit = X
                            Exit For
                        End If
                    Next X
                    If iSplit = -1 Then
                        mUIDSplits.Item(OldUID).BatSplitPark.Add(New c_EncStatsSplit)
                        iSplit = mUIDSplits.Item(OldUID).BatSplitPark.Count - 1
                        mUIDSplits.Item(OldUID).BatSplitPark(mUIDSplits.Item(OldUID).BatSplitPark.Count - 1).Park = lgp
                    End If

                    ' Unlike the BatSplits entries, the park entry's slot 0 is raised before the
                    ' loop. The same map string as AddEncBatSplit is used inline.
                    mUIDSplits.Item(OldUID).BatSplitPark(iSplit).ReplayStats(0) += 1

                    With mUIDSplits.Item(OldUID)
                        For X = 0 To 27
                            .BatSplitPark(iSplit).ReplayStats(X) += glLogB(iLoop).Data(Val(Mid("03250405060708091011121314151617241823221920212729262800", (1 + X * 2), 2)))
                        Next X

                        EncBatPTotals(.BatSplitPark(iSplit).ReplayStats)
                    End With

                    ' TEAM
                    Dim lgT As Integer

                    ' Team(1 - side) is the other side's team in the scheduled game, mapped
                    ' through mTeamID. Its entries are found or created the same way as parks.
                    lgT = mTeamID(glScheduleDB(.Data(1)).Team(1 - .Data(53)))
                    iSplit = -1

                    For X = 0 To mUIDSplits.Item(OldUID).BatSplitTeam.Count - 1
                        If mUIDSplits.Item(OldUID).BatSplitTeam(X).Team = lgT Then
                            iSplit = X
                            Exit For
                        End If
                    Next X
                    If iSplit = -1 Then
                        mUIDSplits.Item(OldUID).BatSplitTeam.Add(New c_EncStatsSplit)
                        iSplit = mUIDSplits.Item(OldUID).BatSplitTeam.Count - 1
                        mUIDSplits.Item(OldUID).BatSplitTeam(mUIDSplits.Item(OldUID).BatSplitTeam.Count - 1).Team = lgT
                    End If

                    mUIDSplits.Item(OldUID).BatSplitTeam(iSplit).ReplayStats(0) += 1

                    With mUIDSplits.Item(OldUID)
                        For X = 0 To 27
                            .BatSplitTeam(iSplit).ReplayStats(X) += glLogB(iLoop).Data(Val(Mid("03250405060708091011121314151617241823221920212729262800", (1 + X * 2), 2)))
                        Next X

                        EncBatPTotals(.BatSplitTeam(iSplit).ReplayStats)
                    End With

                End If
            End With
        Next iLoop


    End Sub

    ''' <summary>
    ''' Pitching counterpart of AddPlayerBattingSplits: a side split of 0 or 1, split 2 when Data(6)
    ''' is positive and 3 otherwise, split 4 or 5 from the score, then one park and one
    ''' opponent-team entry. There is no batting-order split, and the park and team entries get no
    ''' extra count in slot 0.
    ''' </summary>
    Public Sub AddPlayerPitchingSplits()
        Dim X As Integer
        Dim UID As Integer
        Dim OldUID As Integer
        Dim iLoop As Integer
        Dim iSplit As Integer

        For iLoop = 1 To glLogP.Count - 1
            UID = mUIDID(glLogP(iLoop).Data(2))
            OldUID = CInt(glLogP(iLoop).Data(2))
            If UID > 0 Then
                With glLogP(iLoop)
                    'Splits: This was adde AFTER all splits entered, The pgm uses the data set as is
                    ' Vs R/L/B/S 
                    iSplit = 1 - .Data(53)
                    AddEncPitchSplit(UID, iSplit, iLoop, OldUID)

                    ' H./S
                    iSplit = 3
                    If .Data(6) > 0 Then iSplit = 2
                    AddEncPitchSplit(UID, iSplit, iLoop, OldUID)

                    ' Home / Away

                    iSplit = 4
                    ' Same score test as for batters: split 5 only when this side scored less.
                    If glScheduleDB(.Data(1)).Score(0, .Data(53)) < glScheduleDB(.Data(1)).Score(0, 1 - .Data(53)) Then iSplit = 5
                    AddEncPitchSplit(UID, iSplit, iLoop, OldUID)
                End With
                ' Park

                Dim gP As Integer
                Dim lgp As Integer

                gP = glScheduleDB(glLogP(iLoop).Data(1)).GamePark
                lgp = 0
                If gP = 0 Then gP = glTeamsDB(glScheduleDB(glLogP(iLoop).Data(1)).Team(1)).Park
                lgp = mParks(gP)
                iSplit = -1

                ' Park and team entries below use the same map string and length arithmetic as
                ' AddEncPitchSplit, so their 26 slots line up with the PitchSplits entries.
                With mUIDSplits.Item(OldUID)
                    For X = 0 To .PitchSplitPark.Count - 1
                        If .PitchSplitPark(X).Park = lgp Then
                            iSplit = X
                            Exit For
                        End If
                    Next X
                    If iSplit = -1 Then
                        .PitchSplitPark.Add(New c_EncStatsSplit)
                        iSplit = .PitchSplitPark.Count - 1
                        .PitchSplitPark(iSplit).Park = lgp
                    End If

                    For X = 0 To (Len("0304312205060708091011121314151617181925202123262724") / 2) - 1
                        .PitchSplitPark(iSplit).ReplayStats(X) += glLogP(iLoop).Data(Val(Mid("0304312205060708091011121314151617181925202123262724", (1 + X * 2), 2)))
                    Next X

                    EncPitchPTotals(.PitchSplitPark(iSplit).ReplayStats)

                    ' TEAM
                    Dim lgT As Integer

                    ' The opponent is taken from Team(1 - Data(53)) of the scheduled game.
                    lgT = mTeamID(glScheduleDB(glLogP(iLoop).Data(1)).Team(1 - glLogP(iLoop).Data(53)))
                    iSplit = -1

                    For X = 0 To .PitchSplitTeam.Count - 1
                        If .PitchSplitTeam(X).Team = lgT Then
                            iSplit = X
                            Exit For
                        End If
                    Next X
                    If iSplit = -1 Then
                        .PitchSplitTeam.Add(New c_EncStatsSplit)
                        iSplit = .PitchSplitTeam.Count - 1
                        .PitchSplitTeam(iSplit).Team = lgT
                    End If

                    For X = 0 To (Len("0304312205060708091011121314151617181925202123262724") / 2) - 1
                        .PitchSplitTeam(iSplit).ReplayStats(X) += glLogP(iLoop).Data(Val(Mid("0304312205060708091011121314151617181925202123262724", (1 + X * 2), 2)))
                    Next X

                    EncPitchPTotals(.PitchSplitTeam(iSplit).ReplayStats)
                End With


            End If
        Next iLoop


    End Sub
    ''' <summary>
    ''' Returns the glEncUID index whose UID equals that of glUIDDB(iP), searching from index 1.
    ''' When none matches, a new entry is appended with UID, names and BioYear copied from
    ''' glUIDDB(iP), and its index is returned, so a later call for the same player finds it. Both
    ''' paths Return, so the -1 default is not what a caller gets.
    ''' </summary>
    Public Function GetUIDID(iP As Integer) As Integer
        Dim X As Integer

        GetUIDID = -1
        For X = 1 To Enc_Globals.glEncUID.Count - 1
            If glUIDDB(iP).UID = Enc_Globals.glEncUID(X).UID Then
                Return X
            End If
        Next X


        Enc_Globals.glEncUID.Add(New c_EncUID)

        With Enc_Globals.glEncUID(Enc_Globals.glEncUID.Count - 1)
            .UID = glUIDDB(iP).UID
            .cName = glUIDDB(iP).cName
            .sName = glUIDDB(iP).sName
            .BioYear = glUIDDB(iP).Year
        End With

        Return Enc_Globals.glEncUID.Count - 1


    End Function
    ''' <summary>
    ''' Finds or creates the glEncTeams entry for glTeamsDB(iT). The team's Name is first looked up
    ''' in glEncFranchiseList; the first entry whose RName matches and whose year window covers the
    ''' team's Year supplies MName as the name to use. A zero StartY or EndY leaves that end of the
    ''' window open. With StartY 10 and EndY 20, years 10 to 20 match and 21 does not.
    ''' </summary>
    Public Function GetTeamID(iT As Integer, iYear As Integer) As Integer
        Dim X As Integer

        GetTeamID = -1
        Dim RName As String, mName As String

        mName = glTeamsDB(iT).Name
        RName = glTeamsDB(iT).Name

        For X = 0 To Enc_Globals.glEncFranchiseList.Count - 1
            With Enc_Globals.glEncFranchiseList(X)
                If RName = .RName Then
                    Dim bOK As Boolean
                    bOK = False
                    If .StartY = 0 Or .StartY <= glTeamsDB(iT).Year Then bOK = True
                    If bOK Then
                        If .EndY > 0 And .EndY < glTeamsDB(iT).Year Then bOK = False
                    End If
                    If bOK Then
                        mName = .MName
                        Exit For
                    End If
                End If
            End With
        Next X

        ' A match needs both the resolved name and the franchise id from GetFranchiseID for the
        ' same iT, iYear and name. That id is recomputed for each name match, and index 0 is not
        ' searched.
        For X = 1 To Enc_Globals.glEncTeams.Count - 1
            If mName = Enc_Globals.glEncTeams(X).Name Then
                If Enc_Globals.glEncTeams(X).Franchise = GetFranchiseID(iT, iYear, mName) Then
                    Return X
                End If
            End If
        Next X

        ' A new team entry takes its colours from slot 0 of the source team's colour arrays and is
        ' stored under the resolved name, not the raw one.
        Enc_Globals.glEncTeams.Add(New c_EncTeams)
        With Enc_Globals.glEncTeams(Enc_Globals.glEncTeams.Count - 1)
            .BColour = glTeamsDB(iT).BackColour(0)
            .FColour = glTeamsDB(iT).ForeColour(0)
            .HColour = glTeamsDB(iT).HighColour(0)
            .sName = glTeamsDB(iT).sName
            .Franchise = GetFranchiseID(iT, iYear, mName)
            .Name = mName
        End With



        Return Enc_Globals.glEncTeams.Count - 1


    End Function

End Module
