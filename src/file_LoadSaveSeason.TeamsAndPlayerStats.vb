' These routines fix up, cross-link and save the global team, player, identity, schedule and log
' collections that the rest of the program works on. Every loop starts at index 1, so slot 0 of
' each collection is never read or written here. LSBinary is the save and load path: with False it
' writes the collection to the file, and with True it fills the collection from the file.
' SetCrossPlayers links each pitcher to a batter record and should run before anything reads
' CrossBatter or CrossPitcher. ExtendSchedule depends on SetRotations and SetTeamGames updating
' glTeamGamesDB before it reads each team's game counter.
Imports System.Collections.ObjectModel
Imports System.IO

Partial Module file_LoadSaveSeason

    Public Sub Store1969()
        ' Both collections hold the same pitcher and batter objects that sit in the global lists,
        ' filtered on team number 11, and are then saved to fixed files under data\fix.
        Dim colP As New Collection(Of c_PitchersDB)
        Dim colB As New Collection(Of c_BattersDB)

        For i = 1 To glPitchersDB.Count - 1
            With glPitchersDB(i)
                If .Team = 11 Then
                    colP.Add(glPitchersDB(i))
                End If
            End With
        Next

        LSBinary(colP, glPath & "data\fix\1969_Pitchers.rep", False)

        For i = 1 To glBattersDB.Count - 1
            With glBattersDB(i)
                If .Team = 11 Then
                    colB.Add(glBattersDB(i))
                End If
            End With
        Next

        LSBinary(colB, glPath & "data\fix\1969_Batters.rep", False)
    End Sub

    Public Sub SetTempTeamNames()
        ' The array is sized Count - 1, so indices 1 to Count - 1 match the team indices one for
        ' one, and slot 0 stays empty.
        ReDim glTempTeamName(glTeamsDB.Count - 1)
        For iLoop = 1 To glTeamsDB.Count - 1
            glTempTeamName(iLoop) = glTeamsDB(iLoop).Name
        Next
    End Sub

    Public Sub SetTeamSliders()
        For iLoop = 1 To glTeamsDB.Count - 1
            With glTeamsDB(iLoop)
                ' Drafted teams always get priority 3, whatever their year. Other teams get a
                ' priority from 0 to 5 by year band, and each upper bound is inclusive: 1960 gives
                ' 0, 1975 gives 1, 1986 gives 2, 1991 gives 3, 2000 gives 4 and 2001 gives 5. The
                ' last Case catches every year above 2000, so every team gets a value.
                If .Drafted = True Then
                    .LRPriority = 3
                Else
                    Select Case .Year
                        Case Is <= 1960
                            .LRPriority = 0
                        Case Is <= 1980
                            .LRPriority = 1
                        Case Is <= 1986
                            .LRPriority = 2
                        Case Is <= 1991
                            .LRPriority = 3
                        Case Is <= 2000
                            .LRPriority = 4
                        Case Is > 2000
                            .LRPriority = 5
                    End Select
                End If
            End With
        Next
    End Sub

    Public Sub ExtendSchedule()

        Dim colS As New Collection(Of c_ScheduleDB)

        ' Loads the full schedule file into a temporary collection. Only the entries past the
        ' current length of glScheduleDB get appended, so if 100 games are loaded and the file
        ' holds 120, indices 100 to 119 are added and the first 100 are kept as they are.
        LSBinary(colS, glUserPath & "seasons\" & Trim(glYear) & "\Schedule_AP.re4", True)

        For iL = glScheduleDB.Count To colS.Count - 1
            glScheduleDB.Add(colS(iL))

            ' Both teams of the new game have their rotations and game counts refreshed first,
            ' because the injury carry-forward below reads Games(0) from glTeamGamesDB as the
            ' current game slot.
            SetRotations(colS(iL).Team(0))
            SetRotations(colS(iL).Team(1))
            SetTeamGames()

            For i = 0 To 1
                Dim iGame = CInt(glTeamGamesDB(colS(iL).Team(i)).Games(0))
                ' The iGame > 0 guard keeps Games(0) - 1 from reaching index -1 in the injury
                ' table.
                If iGame > 0 Then
                    For iBatter = 1 To glBattersDB.Count - 1
                        With glBattersDB(iBatter)
                            If (.Team = colS(iL).Team(i)) Then
                                ' An injury code of 2 in the previous game slot is always copied
                                ' into the current slot, so that status carries over into the new
                                ' game.
                                If .Profile.INJ(CInt(glTeamGamesDB(colS(iL).Team(i)).Games(0) - 1), 0) = 2 Then
                                    .Profile.INJ(CInt(glTeamGamesDB(colS(iL).Team(i)).Games(0)), 0) = .Profile.INJ(CInt(glTeamGamesDB(colS(iL).Team(i)).Games(0) - 1), 0)
                                End If

                                ' A code of 3 is carried only when the game counter equals wins
                                ' plus losses plus one. For example, a team at 40 wins and 30
                                ' losses carries it only when Games(0) is 71.
                                If glTeamGamesDB(colS(iL).Team(i)).Games(0) = glStandingsDB(colS(iL).Team(i)).W + glStandingsDB(colS(iL).Team(i)).l + 1 Then
                                    If .Profile.INJ(CInt(glTeamGamesDB(colS(iL).Team(i)).Games(0) - 1), 0) = 3 Then
                                        .Profile.INJ(CInt(glTeamGamesDB(colS(iL).Team(i)).Games(0)), 0) = .Profile.INJ(CInt(glTeamGamesDB(colS(iL).Team(i)).Games(0) - 1), 0)
                                    End If
                                End If
                            End If
                        End With
                    Next


                    ' Pitchers get the same two carry-forward rules as batters, driven by the same
                    ' team game counter.
                    For iPitcher = 1 To glPitchersDB.Count - 1
                        With glPitchersDB(iPitcher)
                            If .Team = colS(iL).Team(i) Then
                                If .Profile.INJ(CInt(glTeamGamesDB(colS(iL).Team(i)).Games(0) - 1), 0) = 2 Then
                                    .Profile.INJ(CInt(glTeamGamesDB(colS(iL).Team(i)).Games(0)), 0) = .Profile.INJ(CInt(glTeamGamesDB(colS(iL).Team(i)).Games(0) - 1), 0)
                                End If

                                If glTeamGamesDB(colS(iL).Team(i)).Games(0) = glStandingsDB(colS(iL).Team(i)).W + glStandingsDB(colS(iL).Team(i)).l + 1 Then
                                    If .Profile.INJ(CInt(glTeamGamesDB(colS(iL).Team(i)).Games(0) - 1), 0) = 3 Then
                                        .Profile.INJ(CInt(glTeamGamesDB(colS(iL).Team(i)).Games(0)), 0) = .Profile.INJ(CInt(glTeamGamesDB(colS(iL).Team(i)).Games(0) - 1), 0)
                                    End If
                                End If
                            End If
                        End With
                    Next
                End If
            Next
        Next
        ' After all new games are appended and the injuries are carried, the whole schedule is
        ' written back to Schedule.re4, not to the _AP file it was read from.
        LSBinary(glScheduleDB, glUserPath & "seasons\" & Trim(glYear) & "\Schedule.re4", False)
    End Sub

    Public Sub OutputRaftPitchers1()
        ' FileMode.Create overwrites any earlier export, and the Finally block closes the writer
        ' and the stream even if a row throws.
        Dim file As FileStream = New FileStream(glUserPath & "Raft_Pitchers.txt", FileMode.Create)
        Dim objStreamWriter As StreamWriter
        objStreamWriter = New StreamWriter(file)
        Try
        objStreamWriter.WriteLine("cName,sName,RealHits,ReplayBF,AdjReplay,BatAvg")
        For i = 1 To glPitchersDB.Count - 1
            With glPitchersDB(i)
                Dim PitchID = glUIDDB(.UID).PitchID
                ' Only pitchers whose identity record has a PitchID are written, because PitchID
                ' indexes their replay stats in glPStatsP.
                If PitchID > 0 Then
                    Dim iRealHits = CInt(.Stats.Real_T(9))
                    Dim iRealBF = CInt(.Stats.Real_T(18))
                    Dim iReplayHits = CInt(glPStatsP(PitchID).Data(12, 0, 0))
                    Dim ibf = CInt(glPStatsP(PitchID).Data(21, 0, 0))
                    ' fLine is replay hits per replay batter faced, or 0 when there are no replay
                    ' batters faced. AdjReplay scales real batters faced by that rate: 50 hits in
                    ' 200 batters faced gives 0.25, and 800 real batters faced gives 200.
                    Dim fLine As Single = If(ibf > 0, CSng(iReplayHits / ibf), 0)
                    Dim iAdjRealBF = CInt(iRealBF * fLine)
                    Dim s = .cName & "," & .sName & "," & iRealHits & "," & ibf & "," & iAdjRealBF & "," & Format(.BatAvg / ibf, "#.000")
                    objStreamWriter.WriteLine(s)
                End If
            End With
        Next

        Finally
            objStreamWriter.Close()
            file.Close()
        End Try
    End Sub

    Public Sub SetCrossPlayers()
        ' The reset and clamp pass runs only when there is at least one pitcher. The linking pass
        ' below clears CrossBatter again on its own.
        If glPitchersDB.Count - 1 > 0 Then
            For i = 1 To glPitchersDB.Count - 1
                glPitchersDB(i).CrossBatter = 0
            Next
            For i = 1 To glBattersDB.Count - 1
                glBattersDB(i).CrossPitcher = 0
                For iStat = 2 To 9
                    ' For fielding columns 2 to 9, if row 11 is larger than row 1, it is replaced
                    ' by row 2 divided by 9 and capped at row 1. For example, with row 1 at 20 and
                    ' row 2 at 144, row 11 becomes 16; with row 2 at 270 it becomes 30 and is then
                    ' capped to 20. CInt rounds halves to the nearest even number.
                    If glBattersDB(i).Stats.RealF_S(11, iStat) > glBattersDB(i).Stats.RealF_S(1, iStat) Then
                        Dim iGames = CInt(glBattersDB(i).Stats.RealF_S(2, iStat) / 9)
                        If iGames > glBattersDB(i).Stats.RealF_S(1, iStat) Then
                            iGames = CInt(glBattersDB(i).Stats.RealF_S(1, iStat))
                        End If
                        glBattersDB(i).Stats.RealF_S(11, iStat) = iGames
                    End If

                    ' The same clamp is applied to the RealF_T table, independently of RealF_S.
                    If glBattersDB(i).Stats.RealF_T(11, iStat) > glBattersDB(i).Stats.RealF_T(1, iStat) Then
                        Dim iGames = CInt(glBattersDB(i).Stats.RealF_T(2, iStat) / 9)
                        If iGames > glBattersDB(i).Stats.RealF_T(1, iStat) Then
                            iGames = CInt(glBattersDB(i).Stats.RealF_T(1, iStat))
                        End If
                        glBattersDB(i).Stats.RealF_T(11, iStat) = iGames
                    End If

                Next
            Next
        End If

        For iLoop = 1 To glPitchersDB.Count - 1
            glPitchersDB(iLoop).CrossBatter = 0
            For iBatter = 1 To glBattersDB.Count - 1
                ' A pitcher is linked to the first batter with the same UIDS and Year. The pitcher
                ' takes that batter's Steal, Jump, Bunt and Speed, both sides store each other's
                ' index, and Exit For makes sure later matches are ignored. A pitcher with no
                ' match keeps CrossBatter at 0.
                If (glPitchersDB(iLoop).UIDS = glBattersDB(iBatter).UIDS) Then
                    If glPitchersDB(iLoop).Year = glBattersDB(iBatter).Year Then
                        Dim Found As Boolean = True
                        glPitchersDB(iLoop).Steal = glBattersDB(iBatter).Steal
                        glPitchersDB(iLoop).Jump = glBattersDB(iBatter).Jump
                        glPitchersDB(iLoop).Bunt = glBattersDB(iBatter).Bunt
                        glPitchersDB(iLoop).Speed = glBattersDB(iBatter).Speed
                        If Found = False Then
                            Found = Found
                        End If
                        glBattersDB(iBatter).CrossPitcher = iLoop
                        glPitchersDB(iLoop).CrossBatter = iBatter
                        Exit For
                    End If
                End If
            Next
            If glPitchersDB(iLoop).CrossBatter = 0 Then
                iLoop = iLoop
            End If
        Next
    End Sub

    Public Sub FixSinglePitcherStats(ByVal iLoop As Int32)
        ' The stored value's whole part is kept, and its tenths digit, after rounding, is scaled
        ' by 10/3. For example, 6.2 becomes 6 + 0.667, and CInt turns that into 7. The result
        ' overwrites index 8, so a second call on a whole number leaves it unchanged.
        Dim iOuts As Integer = CInt(Int(glPitchersDB(iLoop).Stats.Real_S(8)) + Math.Round(glPitchersDB(iLoop).Stats.Real_S(8) - Int(glPitchersDB(iLoop).Stats.Real_S(8)), 1) * 10 / 3)
        glPitchersDB(iLoop).Stats.Real_S(8) = iOuts
        ' Each rate below divides by iOuts / 3 and is skipped when that is zero, so the old value
        ' stays. Index 24 is 9 times index 10 per unit, index 25 is index 9 plus index 12 per
        ' unit, and indices 33 and 28 are 9 times indices 12 and 13 per unit.
        Dim iRun = 9 * glPitchersDB(iLoop).Stats.Real_S(10)
        Dim iIP As Single = CSng(iOuts / 3)
        If iIP > 0 Then
            glPitchersDB(iLoop).Stats.Real_S(24) = iRun / iIP
        End If
        iRun = glPitchersDB(iLoop).Stats.Real_S(9) + glPitchersDB(iLoop).Stats.Real_S(12)
        iIP = CSng(iOuts / 3)
        If iIP > 0 Then
            glPitchersDB(iLoop).Stats.Real_S(25) = iRun / iIP
        End If
        iRun = glPitchersDB(iLoop).Stats.Real_S(12) * 9
        iIP = CSng(iOuts / 3)
        If iIP > 0 Then
            glPitchersDB(iLoop).Stats.Real_S(33) = iRun / iIP
        End If

        iRun = glPitchersDB(iLoop).Stats.Real_S(13) * 9
        iIP = CSng(iOuts / 3)
        If iIP > 0 Then
            glPitchersDB(iLoop).Stats.Real_S(28) = iRun / iIP
        End If

        iIP = CSng(iOuts / 3)
        ' Index 29 is the reverse ratio: units per count at index 3. It is guarded on index 3
        ' being above zero instead.
        iRun = glPitchersDB(iLoop).Stats.Real_S(3)
        If iRun > 0 Then
            glPitchersDB(iLoop).Stats.Real_S(29) = iIP / iRun
        End If

        ' The same conversion and rates are repeated for the Real_T table, using the converted
        ' Real_T(8) value.
        iOuts = CInt(Int(glPitchersDB(iLoop).Stats.Real_T(8)) + Math.Round(glPitchersDB(iLoop).Stats.Real_T(8) - Int(glPitchersDB(iLoop).Stats.Real_T(8)), 1) * 10 / 3)
        glPitchersDB(iLoop).Stats.Real_T(8) = iOuts
        iRun = 9 * glPitchersDB(iLoop).Stats.Real_T(10)
        iIP = CSng(iOuts / 3)
        If iIP > 0 Then
            glPitchersDB(iLoop).Stats.Real_T(24) = iRun / iIP
        End If
        iRun = glPitchersDB(iLoop).Stats.Real_T(9) + glPitchersDB(iLoop).Stats.Real_T(12)
        iIP = CSng(iOuts / 3)
        If iIP > 0 Then
            glPitchersDB(iLoop).Stats.Real_T(25) = iRun / iIP
        End If
        iRun = glPitchersDB(iLoop).Stats.Real_T(12) * 9
        iIP = CSng(iOuts / 3)
        If iIP > 0 Then
            glPitchersDB(iLoop).Stats.Real_T(33) = iRun / iIP
        End If

        iRun = glPitchersDB(iLoop).Stats.Real_T(13) * 9
        iIP = CSng(iOuts / 3)
        If iIP > 0 Then
            glPitchersDB(iLoop).Stats.Real_T(28) = iRun / iIP
        End If

        iIP = CSng(iOuts / 3)
        iRun = glPitchersDB(iLoop).Stats.Real_T(3)
        If iRun > 0 Then
            glPitchersDB(iLoop).Stats.Real_T(29) = iIP / iRun
        End If
    End Sub

    Public Sub FixPitcherStats()
        ' For every pitcher, this applies only the index 8 conversion and the rates at 24 and 25,
        ' for both the Real_S and Real_T tables. FixSinglePitcherStats does the same for one
        ' pitcher and also fills 28, 29 and 33.
        For iLoop = 1 To glPitchersDB.Count - 1
            Dim iOuts As Integer = CInt(Int(glPitchersDB(iLoop).Stats.Real_S(8)) + Math.Round(glPitchersDB(iLoop).Stats.Real_S(8) - Int(glPitchersDB(iLoop).Stats.Real_S(8)), 1) * 10 / 3)
            glPitchersDB(iLoop).Stats.Real_S(8) = iOuts
            Dim iRun = 9 * glPitchersDB(iLoop).Stats.Real_S(10)
            Dim iIP As Single = CSng(iOuts / 3)
            If iIP > 0 Then
                glPitchersDB(iLoop).Stats.Real_S(24) = iRun / iIP
            End If
            iRun = glPitchersDB(iLoop).Stats.Real_S(9) + glPitchersDB(iLoop).Stats.Real_S(12)
            iIP = CSng(iOuts / 3)
            If iIP > 0 Then
                glPitchersDB(iLoop).Stats.Real_S(25) = iRun / iIP
            End If
            iOuts = CInt(Int(glPitchersDB(iLoop).Stats.Real_T(8)) + Math.Round(glPitchersDB(iLoop).Stats.Real_T(8) - Int(glPitchersDB(iLoop).Stats.Real_T(8)), 1) * 10 / 3)
            glPitchersDB(iLoop).Stats.Real_T(8) = iOuts
            iRun = 9 * glPitchersDB(iLoop).Stats.Real_T(10)
            iIP = CSng(iOuts / 3)
            If iIP > 0 Then
                glPitchersDB(iLoop).Stats.Real_T(24) = iRun / iIP
            End If
            iRun = glPitchersDB(iLoop).Stats.Real_T(9) + glPitchersDB(iLoop).Stats.Real_T(12)
            iIP = CSng(iOuts / 3)
            If iIP > 0 Then
                glPitchersDB(iLoop).Stats.Real_T(25) = iRun / iIP
            End If
        Next
    End Sub

    Public Sub FixZeroError()
        For iLoop = 1 To glBattersDB.Count - 1
            For iFieldID = 1 To 9
                With glBattersDB(iLoop)
                    ' Only positions the batter plays (Def above 0) that have a zero error value
                    ' are changed, so nonzero values are never overwritten and running this again
                    ' has no effect.
                    If .Fielding(iFieldID).Def > 0 Then
                        If .Fielding(iFieldID).FError = 0 Then
                            ' Overrides exist only for year 2011 and for specific UIDS and
                            ' position pairs. Each override sets FError and FError_Base to the
                            ' same fixed value, and all other players and positions are left at
                            ' zero.
                            Select Case .Year
                                Case 2011
                                    Dim uid = Trim(.UIDS)
                                    Select Case uid
                                        Case "avilemi01"
                                            Select Case iFieldID
                                                Case 4
                                                    .Fielding(iFieldID).FError = 45
                                                    .Fielding(iFieldID).FError_Base = 45
                                                Case 5
                                                    .Fielding(iFieldID).FError = 11
                                                    .Fielding(iFieldID).FError_Base = 11
                                                Case 6
                                                    .Fielding(iFieldID).FError = 53
                                                    .Fielding(iFieldID).FError_Base = 53
                                                Case 7
                                                    .Fielding(iFieldID).FError = 65
                                                    .Fielding(iFieldID).FError_Base = 65
                                            End Select
                                        Case "furcara01"
                                            Select Case iFieldID
                                                Case 6
                                                    .Fielding(iFieldID).FError = 42
                                                    .Fielding(iFieldID).FError_Base = 42
                                            End Select
                                        Case "hillaa01"
                                            Select Case iFieldID
                                                Case 4
                                                    .Fielding(iFieldID).FError = 61
                                                    .Fielding(iFieldID).FError_Base = 61
                                            End Select
                                        Case "johnske05"
                                            Select Case iFieldID
                                                Case 4
                                                    .Fielding(iFieldID).FError = 55
                                                    .Fielding(iFieldID).FError_Base = 55
                                            End Select
                                        Case "keppije01"
                                            Select Case iFieldID
                                                Case 4
                                                    .Fielding(iFieldID).FError = 61
                                                    .Fielding(iFieldID).FError_Base = 61
                                            End Select
                                        Case "leede02"
                                            Select Case iFieldID
                                                Case 3
                                                    .Fielding(iFieldID).FError = 45
                                                    .Fielding(iFieldID).FError_Base = 45
                                            End Select
                                        Case "pencehu01"
                                            Select Case iFieldID
                                                Case 9
                                                    .Fielding(iFieldID).FError = 42
                                                    .Fielding(iFieldID).FError_Base = 42
                                            End Select
                                    End Select
                            End Select
                        End If
                    End If
                End With
            Next
        Next
    End Sub

    Public Sub FixBGrades()

    End Sub

    Public Sub SetRealUIDNames()
        For i = 1 To glUIDDB.Count - 1
            ' sNameF defaults to sName and switches to the fName from fGetName1 when any other
            ' entry shares the same sName. So when two entries have the same sName, both end up
            ' showing fName. Every entry is compared with every other, so the cost grows with the
            ' square of the count.
            glUIDDB(i).fName = fGetName1(i)
            glUIDDB(i).sNameF = glUIDDB(i).sName
            For iLoop = 1 To glUIDDB.Count - 1
                If iLoop <> i Then
                    If glUIDDB(i).sName = glUIDDB(iLoop).sName Then
                        glUIDDB(i).sNameF = glUIDDB(i).fName
                    End If
                End If
            Next
        Next
    End Sub
    Public Sub LSLogBNew(ByVal File As String, ByVal bLoad As Boolean)
        If bLoad = True Then
            ' When loading from a missing file, the routine returns early and glLogB is left
            ' unchanged.
            If System.IO.File.Exists(File) = False Then
                Exit Sub
            End If
            Dim file1 As System.IO.FileStream = New System.IO.FileStream(File, System.IO.FileMode.OpenOrCreate, System.IO.FileAccess.Read, System.IO.FileShare.None)
            Dim objStreamReader As StreamReader = New StreamReader(file1)
            Dim S As String
            ' glLogB is cleared and gets a blank entry at index 0, so the data lines fill indices
            ' 1 onward, matching the save loop.
            glLogB.Clear()
            Dim pStat2 As Def_Collections.c_Stats1_COL = New Def_Collections.c_Stats1_COL(65)
            glLogB.Add(New Def_Collections.c_Stats1_COL(65))
            Do While objStreamReader.EndOfStream = False
                glLogB.Add(New Def_Collections.c_Stats1_COL(65))
                S = objStreamReader.ReadLine
                ' Each line must have at least 65 comma-separated fields. Field j - 1 goes into
                ' Data(j), and Val turns any text that is not a number into 0.
                Dim vS() As String = Split(S, ",")
                For j = 1 To 65
                    glLogB(glLogB.Count - 1).Data(j) = CSng(Val(vS(j - 1)))
                Next
            Loop
            objStreamReader.Close()
            file1.Close()
        Else
            ' FileMode.Create truncates any existing file, so the saved log holds only the entries
            ' from index 1 to Count - 1.
            Dim file1 As System.IO.FileStream = New System.IO.FileStream(File, System.IO.FileMode.Create, System.IO.FileAccess.Write, System.IO.FileShare.None)
            Dim objStreamWriter As StreamWriter = New StreamWriter(file1)
            Dim sLine As String
            For iLoop = 1 To glLogB.Count - 1
                sLine = ""
                For i = 1 To 65
                    ' Every value is followed by a comma, so each line ends with an empty 66th
                    ' field, which the loader never reads.
                    sLine = sLine & Format(glLogB(iLoop).Data(i), "") & ","
                Next
                objStreamWriter.WriteLine(sLine)
            Next
            objStreamWriter.Close()
            file1.Close()
        End If
    End Sub
End Module
