' Converts a season's legacy binary stats files into the in-memory stat collections, and
' overwrites batter usage from a comma-separated fix file. The player readers rebuild
' glPStatsB/P/F and glPTStatsB/P/F from the record counts in mStatsNO. They write each record's
' list index back into the glUIDDB entry named by the UID stored in that record, so glUIDDB must
' already have an entry for every UID the files hold. The team reader fills glTStatsB/P/F in
' place, and each legacy binary file is handed to KillFile after its section runs.
' SetNewSeasonStuff syncs profile UIDs and season options, then runs SetErrorBands, SetRealTotals
' and SetCrossPlayers in that order.
Partial Module Legacy_ConvertV3


    'Fix "New Usage" to 1938
    Public Sub LegacyUsage1938Old()
        Const maxField = 30
        Const maxGameSets = 9

        ' Nothing changes if the fix file is absent. Field 0 of each line is matched against
        ' batter UIDS, fields 1 to 9 feed Lineup, and fields 10 to 18 feed FieldG, LineupG and
        ' LineupG_S. A line therefore needs at least 19 comma-separated fields or the indexing
        ' throws.
        If IO.File.Exists(glPath & "Data\fix\1935NNLData.txt") = True Then
            Dim mReader As IO.StreamReader
            Dim BatID As Integer
            Dim strData() As String
            Dim mFile As System.IO.FileStream = New System.IO.FileStream(glPath & "Data\fix\1935NNLData.txt", System.IO.FileMode.Open, System.IO.FileAccess.Read)
            mReader = New System.IO.StreamReader(mFile)

            Do Until mReader.EndOfStream = True
                ' Val turns a blank or non-numeric field into 0, so such a field sets its slot to
                ' zero instead of failing.
                strData = Split(mReader.ReadLine(), ",")

                ' Batters are checked from index 1, so index 0 is never updated. Every batter
                ' sharing the UID gets the same values, and a UID with no match is skipped.
                For i As Integer = 1 To glBattersDB.Count - 1

                    With glBattersDB(i)
                        If .UIDS = strData(0) Then
                            ' Slots 1-9 are assigned but slot 0 is added to, so slot 0 is cleared
                            ' first to end up as the sum of slots 1 to 9.
                            .Stats.FieldG(0) = 0
                            For i2 As Integer = 0 To 2
                                .Stats.LineupG(0, i2) = 0 : .Stats.LineupG_S(0, i2) = 0 : .Stats.Lineup(0, i2) = 0
                            Next
                            ' Each slot takes one value. Column 1 gets the floor half and column 2
                            ' gets the rest, so the two halves always add back to column 0. For
                            ' example, 7 games give 7 in column 0, 3 in column 1 and 4 in column
                            ' 2, and each of those is also added to row 0.
                            For i2 As Integer = 1 To 9
                                .Stats.FieldG(i2) = CInt(Val(strData(9 + i2)))
                                .Stats.FieldG(0) += Val(strData(9 + i2))

                                .Stats.LineupG(i2, 0) = CInt(Val(strData(9 + i2)))
                                .Stats.LineupG(0, 0) += Val(strData(9 + i2))

                                .Stats.LineupG(i2, 1) = CInt(Val(strData(9 + i2))) \ 2
                                .Stats.LineupG(0, 1) += CInt(Val(strData(9 + i2))) \ 2

                                ' The second half is the value minus its floor half, not a second
                                ' integer division, so an odd count puts the extra game in column
                                ' 2 and nothing is lost.
                                .Stats.LineupG(i2, 2) = CInt(Val(strData(9 + i2))) - CInt(Val(strData(9 + i2))) \ 2
                                .Stats.LineupG(0, 2) += CInt(Val(strData(9 + i2))) - CInt(Val(strData(9 + i2))) \ 2

                                .Stats.LineupG_S(i2, 0) = CInt(Val(strData(9 + i2)))
                                .Stats.LineupG_S(0, 0) += Val(strData(9 + i2))

                                .Stats.LineupG_S(i2, 1) = CInt(Val(strData(9 + i2))) \ 2
                                .Stats.LineupG_S(0, 1) += CInt(Val(strData(9 + i2))) \ 2

                                .Stats.LineupG_S(i2, 2) = CInt(Val(strData(9 + i2))) - CInt(Val(strData(9 + i2))) \ 2
                                .Stats.LineupG_S(0, 2) += CInt(Val(strData(9 + i2))) - CInt(Val(strData(9 + i2))) \ 2

                                ' Lineup is filled the same way as the two game arrays but reads
                                ' fields 1 to 9 instead of 10 to 18, and it does not feed FieldG.
                                .Stats.Lineup(i2, 0) = CInt(Val(strData(0 + i2)))
                                .Stats.Lineup(0, 0) += Val(strData(0 + i2))

                                .Stats.Lineup(i2, 1) = CInt(Val(strData(0 + i2))) \ 2
                                .Stats.Lineup(0, 1) += CInt(Val(strData(0 + i2))) \ 2

                                .Stats.Lineup(i2, 2) = CInt(Val(strData(0 + i2))) - CInt(Val(strData(0 + i2))) \ 2
                                .Stats.Lineup(0, 2) += CInt(Val(strData(0 + i2))) - CInt(Val(strData(0 + i2))) \ 2
                            Next
                        End If
                    End With
                Next
            Loop
            mReader.Close()
            mFile.Close()
        End If
    End Sub

    'Fix "New Usage" to 1935
    Public Sub LegacyUsage1935()
        Const maxField = 30
        Const maxGameSets = 9

        ' This method reads the same fix file with the same field layout and the same halving as
        ' LegacyUsage1938Old, so the traced example there holds here too.
        If IO.File.Exists(glPath & "Data\fix\1935NNLData.txt") = True Then
            Dim mReader As IO.StreamReader
            Dim BatID As Integer
            Dim strData() As String
            Dim mFile As System.IO.FileStream = New System.IO.FileStream(glPath & "Data\fix\1935NNLData.txt", System.IO.FileMode.Open, System.IO.FileAccess.Read)
            mReader = New System.IO.StreamReader(mFile)

            Do Until mReader.EndOfStream = True
                strData = Split(mReader.ReadLine(), ",")

                ' Every line of the file rescans the whole batter list from index 1, so a UID
                ' repeated on several lines leaves the values from its last line.
                For i As Integer = 1 To glBattersDB.Count - 1

                    With glBattersDB(i)
                        If .UIDS = strData(0) Then
                            ' Row 0 is reset because the loop below only adds into it. Without
                            ' this reset, applying the fix twice would double every total in row 0
                            ' while slots 1 to 9 stayed correct.
                            .Stats.FieldG(0) = 0
                            For i2 As Integer = 0 To 2
                                .Stats.LineupG(0, i2) = 0 : .Stats.LineupG_S(0, i2) = 0 : .Stats.Lineup(0, i2) = 0
                            Next
                            For i2 As Integer = 1 To 9
                                .Stats.FieldG(i2) = CInt(Val(strData(9 + i2)))
                                .Stats.FieldG(0) += Val(strData(9 + i2))

                                .Stats.LineupG(i2, 0) = CInt(Val(strData(9 + i2)))
                                .Stats.LineupG(0, 0) += Val(strData(9 + i2))

                                .Stats.LineupG(i2, 1) = CInt(Val(strData(9 + i2))) \ 2
                                .Stats.LineupG(0, 1) += CInt(Val(strData(9 + i2))) \ 2

                                .Stats.LineupG(i2, 2) = CInt(Val(strData(9 + i2))) - CInt(Val(strData(9 + i2))) \ 2
                                .Stats.LineupG(0, 2) += CInt(Val(strData(9 + i2))) - CInt(Val(strData(9 + i2))) \ 2

                                .Stats.LineupG_S(i2, 0) = CInt(Val(strData(9 + i2)))
                                .Stats.LineupG_S(0, 0) += Val(strData(9 + i2))

                                .Stats.LineupG_S(i2, 1) = CInt(Val(strData(9 + i2))) \ 2
                                .Stats.LineupG_S(0, 1) += CInt(Val(strData(9 + i2))) \ 2

                                .Stats.LineupG_S(i2, 2) = CInt(Val(strData(9 + i2))) - CInt(Val(strData(9 + i2))) \ 2
                                .Stats.LineupG_S(0, 2) += CInt(Val(strData(9 + i2))) - CInt(Val(strData(9 + i2))) \ 2

                                .Stats.Lineup(i2, 0) = CInt(Val(strData(0 + i2)))
                                .Stats.Lineup(0, 0) += Val(strData(0 + i2))

                                .Stats.Lineup(i2, 1) = CInt(Val(strData(0 + i2))) \ 2
                                .Stats.Lineup(0, 1) += CInt(Val(strData(0 + i2))) \ 2

                                .Stats.Lineup(i2, 2) = CInt(Val(strData(0 + i2))) - CInt(Val(strData(0 + i2))) \ 2
                                .Stats.Lineup(0, 2) += CInt(Val(strData(0 + i2))) - CInt(Val(strData(0 + i2))) \ 2
                            Next
                        End If
                    End With
                Next
            Loop
            mReader.Close()
            mFile.Close()
        End If
    End Sub

    ''' <summary>
    ''' SetRealUIDNames is called only when glUIDDB has an entry 1 whose fName is still empty. A
    ''' table that already has names, or holds only entry 0, is left alone.
    ''' </summary>
    Public Sub SetNewSeasonStuff()
        If glUIDDB.Count > 1 Then
            If glUIDDB(1).fName = "" Then SetRealUIDNames()
        End If

        ' Profile.UIDS is copied from each player's own UIDS so the two match. Index 0 of both
        ' player lists is skipped.
        For i As Integer = 1 To glBattersDB.Count - 1
            glBattersDB(i).Profile.UIDS = glBattersDB(i).UIDS
        Next

        For i As Integer = 1 To glPitchersDB.Count - 1
            glPitchersDB(i).Profile.UIDS = glPitchersDB(i).UIDS
        Next

        ' The three counts are copied from glData into the season options, and EH is set to True
        ' whatever it held before.
        glSeasonOptions.WARCount = glData.WARCount
        glSeasonOptions.CloserCount = glData.CloserCount
        glSeasonOptions.PVCount = glData.PVCount
        glSeasonOptions.EH = True

        SetErrorBands()
        SetRealTotals()
        SetCrossPlayers()
    End Sub

    ''' <summary>
    ''' Only batters whose ErrorBand is still 0 are touched, so calling this again keeps earlier
    ''' bands and base errors. Years 1908 and 1923 get band 1, and every other year gets band 3.
    ''' </summary>
    Public Sub SetErrorBands()
        For i As Integer = 1 To glBattersDB.Count - 1
            If glBattersDB(i).ErrorBand = 0 Then
                Select Case glBattersDB(i).Year
                Case 1908, 1923
                    glBattersDB(i).ErrorBand = 1
                Case Else
                    glBattersDB(i).ErrorBand = 3
                End Select

                ' The current FError of fielding slots 0 to 9 becomes the base value, but only
                ' when the band is first assigned.
                For x As Integer = 0 To 9
                    glBattersDB(i).Fielding(x).FError_Base = glBattersDB(i).Fielding(x).FError
                Next
            End If
        Next

        ' Pitchers are handled after batters so the batter base values they copy are already set.
        ' A pitcher whose GetPitcherBatID result is 0 or less keeps its own FError_Base. Otherwise
        ' it takes the base of fielding slot 1 of the linked batter.
        For i As Integer = 1 To glPitchersDB.Count - 1
            Dim BatID As Integer = Roster25_Injury.GetPitcherBatID(i, glPitchersDB(i).Team)
            If BatID > 0 Then glPitchersDB(i).Fielding.FError_Base = glBattersDB(BatID).Fielding(1).FError_Base
        Next
    End Sub

    ''' <summary>
    ''' Each section reads mStatsNO(n)+1 records, because the loop runs from 0 to the count
    ''' inclusive. It clears its target list first, so a record's list index equals i. Each value is
    ''' read as a 4-byte single in loop order: conference outermost, then split, then stat.
    ''' </summary>
    Public Sub LegacyConvertPlayerStats()
        Dim reader As System.IO.BinaryReader
        Dim mFile As System.IO.FileStream

        '--------------------------------------------------------------------------
        'glPStatsB
        If mStatsNO(1) > 0 Then
            If System.IO.File.Exists(glUserPath & "Seasons\" & glYear & "\stats\PStatsB.dat") = True Then
                mFile = New System.IO.FileStream(glUserPath & "Seasons\" & glYear & "\stats\PStatsB.dat", System.IO.FileMode.OpenOrCreate, System.IO.FileAccess.Read)
                reader = New System.IO.BinaryReader(mFile)
                glPStatsB.Clear()

                ' With 2 conferences, a batting record is 41 x 3 x 2 = 246 singles, or 984 bytes,
                ' and any size mismatch shifts every later value. Slot 1 of each block holds a
                ' UID, and that UID's BatID is pointed at this record.
                For i As Integer = 0 To mStatsNO(1)
                    glPStatsB.Add(New Def_Collections.c_Stats3_COL(45, 2, glConfDB.Count - 1))
                    For c As Integer = 0 To glConfDB.Count - 1
                        For s As Integer = 0 To 2
                            For d As Integer = 0 To 40
                                glPStatsB(i).Data(d, s, c) = reader.ReadSingle
                                If d = 1 Then glUIDDB(CInt(glPStatsB(i).Data(d, s, c))).BatID = glPStatsB.Count - 1
                            Next
                        Next
                    Next
                Next
                reader.Close()
                mFile.Close()
            End If
            ' KillFile runs whenever the count is positive, even if the file did not exist.
            KillFile(glUserPath & "Seasons\" & glYear & "\stats\PStatsB.dat")
        End If

        '--------------------------------------------------------------------------
        'glPStatsP
        If mStatsNO(2) > 0 Then
            mFile = New System.IO.FileStream(glUserPath & "Seasons\" & glYear & "\stats\PStatsP.dat", System.IO.FileMode.OpenOrCreate, System.IO.FileAccess.Read)
            reader = New System.IO.BinaryReader(mFile)
            glPStatsP.Clear()

            For i As Integer = 0 To mStatsNO(2)
                glPStatsP.Add(New Def_Collections.c_Stats3_COL(45, 2, glConfDB.Count - 1))
                For c As Integer = 0 To glConfDB.Count - 1
                    For s As Integer = 0 To 2
                        For d As Integer = 0 To 40
                            Dim psVal As Single
                            Dim psTense As Integer
                            Dim cnt As Integer = 0

                            ' Legacy pitching slots are remapped. Slots 1 to 30 keep their index,
                            ' and 32, 35, 36, 37 and 34 move to 31, 32, 33, 34 and 38. Slots 0,
                            ' 31, 33 and 38 to 40 map to 0 and are read but never stored. Every
                            ' slot is still read, which keeps the stream aligned for the values
                            ' that follow.
                            Select Case d
                            Case 0 To 30 : psTense = d
                            Case 32 : psTense = 31
                            Case 34 : psTense = 38
                            Case 35 : psTense = 32
                            Case 36 : psTense = 33
                            Case 37 : psTense = 34
                            Case Else : psTense = 0
                            End Select

                            psVal = reader.ReadSingle
                            If psTense > 0 Then glPStatsP(i).Data(psTense, s, c) = psVal
                            ' PitchID uses the raw value of slot 1, not the remapped target, so
                            ' the link does not depend on the table above.
                            If d = 1 Then glUIDDB(CInt(psVal)).PitchID = glPStatsP.Count - 1
                        Next
                    Next
                Next
            Next
            reader.Close()
            mFile.Close()
        End If
        ' This KillFile sits outside the count check, so the pitching file is handed to it even
        ' when mStatsNO(2) is 0.
        KillFile(glUserPath & "Seasons\" & glYear & "\stats\pStatsP.dat")

        '--------------------------------------------------------------------------
        'glPStatsF
        If mStatsNO(3) > 0 Then
            mFile = New System.IO.FileStream(glUserPath & "Seasons\" & glYear & "\stats\pStatsF.dat", System.IO.FileMode.OpenOrCreate, System.IO.FileAccess.Read)
            reader = New System.IO.BinaryReader(mFile)
            glPStatsF.Clear()

            ' pID and pPos are overwritten in every conference block, so the link set after the
            ' loop uses the values from the last conference read.
            Dim pID As Integer
            Dim pPos As Integer

            For i As Integer = 0 To mStatsNO(3)
                glPStatsF.Add(New Def_Collections.c_Stats2_COL(25, glConfDB.Count - 1))
                For c As Integer = 0 To glConfDB.Count - 1
                    For d As Integer = 0 To 20
                        glPStatsF(i).Data(d, c) = reader.ReadSingle
                        If d = 1 Then pID = CInt(glPStatsF(i).Data(d, c))
                        If d = 3 Then pPos = CInt(glPStatsF(i).Data(d, c))
                    Next
                Next
                ' Fielding records are linked by UID and position. FieldID(pPos) of that UID gets
                ' this record's index, so one player can hold a separate record index for each
                ' position.
                glUIDDB(pID).FieldID(pPos) = glPStatsF.Count - 1
            Next
            reader.Close()
            mFile.Close()
        End If
        KillFile(glUserPath & "Seasons\" & glYear & "\stats\pStatsF.dat")
    End Sub

    ''' <summary>
    ''' All three sections sit inside the mStatsNO(4) check, so the team pitching and team fielding
    ''' files are converted only when the team batting count is positive. Each record is linked to
    ''' one of a UID's team slots, not to the UID directly.
    ''' </summary>
    Public Sub LegacyConvertPlayerTeamStats()
        If mStatsNO(4) > 0 Then
            If System.IO.File.Exists(glUserPath & "Seasons\" & glYear & "\stats\PTStatsB.dat") = True Then
                Dim reader As System.IO.BinaryReader
                Dim mFile As System.IO.FileStream = New System.IO.FileStream(glUserPath & "Seasons\" & glYear & "\stats\PTStatsB.dat", System.IO.FileMode.OpenOrCreate, System.IO.FileAccess.Read)
                reader = New System.IO.BinaryReader(mFile)
                glPTStatsB.Clear()

                For i As Integer = 0 To mStatsNO(4)
                    Dim ID As Integer = 0
                    Dim TeamID As Integer = 0

                    glPTStatsB.Add(New Def_Collections.c_Stats3_COL(45, 2, glConfDB.Count - 1))
                    For c As Integer = 0 To glConfDB.Count - 1
                        For s As Integer = 0 To 2
                            For d As Integer = 0 To 40
                                glPTStatsB(i).Data(d, s, c) = reader.ReadSingle
                                ' ID and TeamID are read from slots 1 and 2 of every block, so the
                                ' values from the last block read are the ones used.
                                If d = 1 Then ID = CInt(glPTStatsB(i).Data(d, s, c))
                                If d = 2 Then TeamID = CInt(glPTStatsB(i).Data(d, s, c))
                            Next
                        Next
                    Next

                    ' The first of the six team slots whose TeamBT equals TeamID gets this
                    ' record's index, and the GoTo skips the remaining slots. If no slot matches,
                    ' the record stays in glPTStatsB but no UID points to it.
                    For T As Integer = 0 To 5
                        If glUIDDB(ID).TeamBT(T) = TeamID Then
                            glUIDDB(ID).TeamBS(T) = glPTStatsB.Count - 1
                            GoTo NextB
                        End If
                    Next
NextB:
                Next
                reader.Close()
                mFile.Close()
            End If
            KillFile(glUserPath & "Seasons\" & glYear & "\stats\PTStatsB.dat")
            '----------------------------------------------------------------------------------
            If mStatsNO(5) > 0 Then
                Dim reader As System.IO.BinaryReader
                Dim mFile As System.IO.FileStream = New System.IO.FileStream(glUserPath & "Seasons\" & glYear & "\stats\PTStatsP.dat", System.IO.FileMode.OpenOrCreate, System.IO.FileAccess.Read)
                reader = New System.IO.BinaryReader(mFile)
                glPTStatsP.Clear()

                For i As Integer = 0 To mStatsNO(5)
                    Dim ID As Integer = 0
                    Dim TeamID As Integer = 0

                    glPTStatsP.Add(New Def_Collections.c_Stats3_COL(45, 2, glConfDB.Count - 1))
                    For c As Integer = 0 To glConfDB.Count - 1
                        For s As Integer = 0 To 2
                            For d As Integer = 0 To 40
                                Dim psVal As Single

                                Dim psTense As Integer = 0
                                Dim cnt As Integer = 0

                                ' The remap is the same as for season pitching stats. psTense is
                                ' reset to 0 on every pass, so unlisted slots are dropped even
                                ' without a Case Else.
                                Select Case d
                                Case 0 To 30 : psTense = d
                                Case 32 : psTense = 31
                                Case 34 : psTense = 38
                                Case 35 : psTense = 32
                                Case 36 : psTense = 33
                                Case 37 : psTense = 34
                                End Select

                                psVal = reader.ReadSingle
                                If d = 1 Then ID = CInt(psVal)
                                If d = 2 Then TeamID = CInt(psVal)
                                If psTense > 0 Then glPTStatsP(i).Data(psTense, s, c) = psVal
                            Next
                        Next
                    Next

                    For T As Integer = 0 To 5
                        If glUIDDB(ID).TeamPT(T) = TeamID Then
                            glUIDDB(ID).TeamPS(T) = glPTStatsP.Count - 1
                            GoTo NextP
                        End If
                    Next
NextP:
                Next
                reader.Close()
                mFile.Close()
            End If
            KillFile(glUserPath & "Seasons\" & glYear & "\stats\pTStatsP.dat")
            '----------------------------------------------------------------------------------
            If mStatsNO(6) > 0 Then
                Dim reader As System.IO.BinaryReader
                Dim mFile As IO.FileStream = New System.IO.FileStream(glUserPath & "Seasons\" & glYear & "\stats\pTStatsF.dat", IO.FileMode.OpenOrCreate, IO.FileAccess.Read)
                reader = New System.IO.BinaryReader(mFile)
                glPTStatsF.Clear()

                For i As Integer = 0 To mStatsNO(6)
                    Dim id As Integer = 0
                    Dim teamID As Integer = 0
                    Dim pos As Integer = 0

                    glPTStatsF.Add(New Def_Collections.c_Stats2_COL(25, glConfDB.Count - 1))
                    For c As Integer = 0 To glConfDB.Count - 1
                        For d As Integer = 0 To 20
                            glPTStatsF(i).Data(d, c) = reader.ReadSingle
                            If d = 1 Then id = CInt(glPTStatsF(i).Data(d, c))
                            If d = 2 Then teamID = CInt(glPTStatsF(i).Data(d, c))
                            If d = 3 Then pos = CInt(glPTStatsF(i).Data(d, c))
                        Next
                    Next

                    ' Fielding team slots are looked up per position in TeamFT(t, pos), and the
                    ' index is stored at the same (t, pos) in TeamFS.
                    For t As Integer = 0 To 5
                        If glUIDDB(id).TeamFT(t, pos) = teamID Then
                            glUIDDB(id).TeamFS(t, pos) = glPTStatsF.Count - 1
                            GoTo NextF
                        End If
                    Next
NextF:
                Next
                reader.Close()
                mFile.Close()
            End If
            KillFile(glUserPath & "Seasons\" & glYear & "\stats\pTStatsF.dat")

        End If
    End Sub

    ''' <summary>
    ''' The three team files are handled only when TStatsB.dat exists, and the pitching and fielding
    ''' files are then opened without their own check. Values are written into the existing
    ''' glTStatsB, glTStatsP and glTStatsF entries, which are not cleared first. Each collection
    ''' must therefore already hold an entry for every team index from 0.
    ''' </summary>
    Public Sub LegacyConvertTeamStats()
        If IO.File.Exists(glUserPath & "Seasons\" & glYear & "\stats\TStatsB.dat") = True Then

            Dim reader As System.IO.BinaryReader
            Dim mFile As System.IO.FileStream = New System.IO.FileStream(glUserPath & "Seasons\" & glYear & "\stats\TStatsB.dat", System.IO.FileMode.OpenOrCreate, System.IO.FileAccess.Read)
            reader = New System.IO.BinaryReader(mFile)

            ' Team index 0 is read as well, unlike the player loops in SetErrorBands, so the file
            ' holds one block per entry in glTeamsDB.
            For t As Integer = 0 To glTeamsDB.Count - 1
                For c As Integer = 0 To glConfDB.Count - 1
                    For s As Integer = 0 To 2
                        For d As Integer = 0 To 40
                            glTStatsB(t).Data(d, s, c) = reader.ReadSingle
                        Next
                    Next
                Next
            Next
            reader.Close()
            mFile.Close()
            KillFile(glUserPath & "Seasons\" & glYear & "\stats\TStatsB.dat")

            mFile = New System.IO.FileStream(glUserPath & "Seasons\" & glYear & "\stats\TStatsP.dat", System.IO.FileMode.OpenOrCreate, System.IO.FileAccess.Read)
            reader = New System.IO.BinaryReader(mFile)

            For t As Integer = 0 To glTeamsDB.Count - 1
                For c As Integer = 0 To glConfDB.Count - 1
                    For s As Integer = 0 To 2
                        For d As Integer = 0 To 40

                            Dim psVal As Single
                            Dim psTense As Integer
                            Dim cnt As Integer = 0

                            ' The remap matches player pitching: slots 0, 31, 33 and 38 to 40 are
                            ' read and discarded. Target slots that nothing maps to keep whatever
                            ' glTStatsP already held.
                            Select Case d
                            Case 0 To 30 : psTense = d
                            Case 32 : psTense = 31
                            Case 34 : psTense = 38
                            Case 35 : psTense = 32
                            Case 36 : psTense = 33
                            Case 37 : psTense = 34
                            Case Else : psTense = 0
                            End Select

                            psVal = reader.ReadSingle
                            If psTense > 0 Then glTStatsP(t).Data(psTense, s, c) = psVal
                        Next
                    Next
                Next
            Next

            reader.Close()
            mFile.Close()
            KillFile(glUserPath & "Seasons\" & glYear & "\stats\TStatsP.dat")

            mFile = New System.IO.FileStream(glUserPath & "Seasons\" & glYear & "\stats\TStatsF.dat", System.IO.FileMode.OpenOrCreate, System.IO.FileAccess.Read)
            reader = New System.IO.BinaryReader(mFile)
            ' The fielding file is grouped by o first, then by team, conference and stat, so o
            ' must stay the outer loop. For example, 10 groups, 30 teams and 2 conferences give 10
            ' x 30 x 2 x 21 = 12600 singles.
            For o As Integer = 0 To 9
                For t As Integer = 0 To glTeamsDB.Count - 1
                    For c As Integer = 0 To glConfDB.Count - 1
                        For d As Integer = 0 To 20
                            glTStatsF(t).Data(d, c, o) = reader.ReadSingle
                        Next
                    Next
                Next
            Next

            reader.Close()
            mFile.Close()
            KillFile(glUserPath & "Seasons\" & glYear & "\stats\TStatsF.dat")
        End If
    End Sub

End Module
