' AddEncSeason folds one saved season into the encyclopedia. It loads the season folder's UID,
' park, team, schedule and stat files into shared globals, interleaving the loads with the summary
' routines it calls in a fixed order. Along the way it maps season parks, teams and players onto
' encyclopedia indexes (mParks, mTeamID, mUIDID). Per-player split records are gathered in
' mUIDSplits, filled by the split routines, and written back to the players folder. The Playoff
' flag picks the "_P.dat" split files and playoff stat slots, and it skips awards.
Option Strict Off
Option Explicit On

Imports System.Collections.ObjectModel

Partial Module Enc_Create

    '---------- Add Season

    Public Sub AddEncSeason(SeasonName As String, bUpdate As Boolean)
        Dim f As Integer
        Dim i As Integer
        Dim j As Integer
        Dim t As Integer
        Dim k As Integer
        Dim uSplit As c_EncUIDSplits
        Dim DBPath As String
        Dim Pd As String
        Dim Cd As String

        Dim u As Integer
        Dim seasonP As ObservableCollection(Of c_BallParkDB)


        ' Each stage adds one to mDisplayRow before it reports, so the first stage lands on row 1.
        mDisplayRow = 0
        '*************************** Load Files *****
        mDisplayRow += 1

        Display_Enc_Create.Create_Update("Updating Indexes", mDisplayRow, bUpdate)
        ' Slot 0 holds a blank placeholder so that mUIDSplits(f) lines up with glUIDDB(f); every
        ' loop over glUIDDB starts at 1.
        mUIDSplits = New Collection(Of c_EncUIDSplits)
        mUIDSplits.Clear()
        mUIDSplits.Add(New c_EncUIDSplits)

        DBPath = glUserPath & "seasons\" & SeasonName & "\"

        'load used files from season
        LSBinary(glUIDDB, DBPath & "UID.re4", True)
        FixEncUID()
        'create blank splits
        For f = 1 To glUIDDB.Count - 1
            uSplit = New c_EncUIDSplits
            ' Each player starts with 15 blank batting splits and 6 blank pitching splits. If the
            ' player has a saved split file, it is loaded into the record; otherwise the record
            ' stays blank.
            For t = 0 To 14
                uSplit.BatSplits.Add(New c_EncStatsSplit)
            Next
            For t = 0 To 5
                uSplit.PitchSplits.Add(New c_EncStatsSplit)
            Next
            ' The same Playoff choice of "_P.dat" or ".dat" is made in the save loop, so a
            ' player's splits are written back to the file they were read from.
            If glEncyclopedia.Playoff Then
                If System.IO.File.Exists(glUserPath & "Encyclopedia\" & glData.Encname & "\players\" & glUIDDB(f).UID & "_P.dat") Then
                    LSBinary(uSplit, glUserPath & "Encyclopedia\" & glData.Encname & "\players\" & glUIDDB(f).UID & "_P.dat", True)
                End If
            Else
                If System.IO.File.Exists(glUserPath & "Encyclopedia\" & glData.Encname & "\players\" & glUIDDB(f).UID & ".dat") Then
                    LSBinary(uSplit, glUserPath & "Encyclopedia\" & glData.Encname & "\players\" & glUIDDB(f).UID & ".dat", True)
                End If
            End If
            mUIDSplits.Add(uSplit)
        Next

        seasonP = New ObservableCollection(Of c_BallParkDB)
        LSxml(seasonP, DBPath & "Parks.xml", True)

        ' mParks is indexed by glParkDB index and holds an index into glEncParks. The value 0
        ' means no mapping yet, because ReDim zeroes the array on every call.
        ReDim mParks(glParkDB.Count - 1)
        For u = 1 To seasonP.Count - 1
            f = MatchPark(seasonP(u))
            Pd = glParkDB(f).PName(0)
            Cd = glParkDB(f).City
            ' These two park names always get the city "Los Angeles" before the rename lookup, so
            ' they match by that city.
            If Pd = "Anaheim Stadium" Then Cd = "Los Angeles"
            If Pd = "Chavez Ravine Stadium" Then Cd = "Los Angeles"

            ' A rename entry applies when its PName matches and its CName equals the city or is
            ' blank. The park's Year must also lie within StartY..EndY, where 0 means open. With
            ' StartY 1966 and EndY 0, Year 1970 matches; with EndY 1965 it does not. The first
            ' matching entry wins.
            For k = 0 To glEncParksList.Count - 1
                With glEncParksList(k)
                    If .PName = Pd Then
                        If Cd = .CName Or .CName = "" Then
                            Dim bMatched As Boolean = False
                            If .StartY = 0 Or .StartY <= glParkDB(f).Year Then bMatched = True
                            If bMatched = True Then
                                If .EndY > 0 And .EndY < glParkDB(f).Year Then bMatched = False
                            End If
                            If bMatched = True Then
                                Pd = .NewName
                                Exit For
                            End If
                        End If
                    End If
                End With
            Next k

            ' An existing encyclopedia park is reused only when the trimmed city, main name and
            ' second name all match.
            For i = 1 To glEncParks.Count - 1
                If glEncParks(i).City = Trim(Cd) Then
                    If glEncParks(i).PName(0) = Trim(Pd) Then
                        If glEncParks(i).PName(1) = Trim(glParkDB(f).PName(1)) Then
                            mParks(f) = i
                            Exit For
                        End If
                    End If
                End If
            Next
            ' If no park matched, a new c_EncPark is appended and its index is recorded. A later
            ' season park that maps to the same f will find this entry in the search above.
            If mParks(f) = 0 Then
                glEncParks.Add(New c_EncPark)
                mParks(f) = glEncParks.Count - 1
                glEncParks(glEncParks.Count - 1).PName(0) = Trim(Pd)
                glEncParks(glEncParks.Count - 1).PName(1) = Trim(glParkDB(f).PName(1))
                glEncParks(glEncParks.Count - 1).City = Trim(Cd)
            End If
        Next

        'Load teams
        LSBinary(glTeamsDB, DBPath & "Teams.re4", True)
        ' The year is Val of the first four characters of SeasonName, so "1977 AL" gives 1977. A
        ' name without a leading number gives 0.
        ReDim mTeamID(glTeamsDB.Count - 1)
        For t = 1 To glTeamsDB.Count - 1
            mTeamID(t) = GetTeamID(t, Val(Left(SeasonName, 4)))
        Next
        'get UID ID
        ReDim mUIDID(glUIDDB.Count - 1)
        For i = 1 To glUIDDB.Count - 1
            ' Only UIDs with ReverseID_BT(0) > 0 are mapped; the rest keep mUIDID 0. The first
            ' season seen sets both years; after that, the span only widens. A 1975–1980 span plus
            ' 1972 becomes 1972–1980.
            If glUIDDB(i).ReverseID_BT(0) > 0 Then
                mUIDID(i) = GetUIDID(i)
                With glEncUID(mUIDID(i))
                    Dim Y As Integer = Val(Left(SeasonName, 4))
                    If .StartY = 0 Or Y < .StartY Then .StartY = Y
                    If .EndYear = 0 Or Y > .EndYear Then .EndYear = Y
                End With
            End If
        Next
        'load data
        mDisplayRow += 1
        Display_Enc_Create.Create_Update("Loading Files", mDisplayRow, bUpdate)
        'load used files from season
        LSBinary(glScheduleDB, DBPath & "Schedule.re4", True)

        ' FixPitchUID runs right after Pitchers.re4 is loaded, and FixBatUID right after
        ' Batters.re4.
        LSBinary(glPitchersDB, DBPath & "Pitchers.re4", True)
        FixPitchUID()
        LSBinary(glTStatsB, DBPath & "\stats\TStatsB.re4", True)
        LSBinary(glTStatsP, DBPath & "\stats\TStatsP.re4", True)
        LSBinary(glTStatsF, DBPath & "\stats\TStatsF.re4", True)

        LSBinary(glBattersDB, DBPath & "Batters.re4", True)
        FixBatUID()
        LSBinary(glConfDB, DBPath & "Conf.re4", True)
        LSBinary(glDivDB, DBPath & "Div.re4", True)
        LSBinary(glStandingsDB, DBPath & "\stats\Standings.re4", True)

        'sum team stats
        mDisplayRow += 1
        Display_Enc_Create.Create_Update("Franchise Stats", mDisplayRow, bUpdate)
        ' Only the franchise summary depends on Playoff. Team batting and pitching are summed in
        ' both cases.
        If glEncyclopedia.Playoff = True Then
            PlayoffTeamSummary(Val(Left(SeasonName, 4)))
        Else
            AddTeamSummary(Val(Left(SeasonName, 4)))
        End If
        AddTeamBatting(Val(Left(SeasonName, 4)))
        AddTeamPitching(Val(Left(SeasonName, 4)))

        LSBinary(glPTStatsB, DBPath & "\stats\PTStatsB.re4", True)
        LSBinary(glPStatsB, DBPath & "\stats\PStatsB.re4", True)

        '*************************** Sum Player Batting *****
        mDisplayRow += 1
        Display_Enc_Create.Create_Update("Player Batting", mDisplayRow, bUpdate)
        AddPlayerBatting(Val(Left(SeasonName, 4)))
        LSBinary(glPStatsP, DBPath & "\stats\PStatsP.re4", True)
        LSBinary(glPTStatsP, DBPath & "\stats\PTStatsP.re4", True)

        '*************************** Sum Player Pitching *****
        mDisplayRow += 1
        Display_Enc_Create.Create_Update("Player Pitching", mDisplayRow, bUpdate)
        AddPlayerPitching(Val(Left(SeasonName, 4)))
        LSBinary(glPStatsF, DBPath & "\stats\PStatsF.re4", True)
        LSBinary(glPTStatsF, DBPath & "\stats\PTStatsF.re4", True)

        '*************************** Sum Player Fielding *****
        mDisplayRow += 1
        Display_Enc_Create.Create_Update("Player Fielding", mDisplayRow, bUpdate)
        AddPlayerFielding(Val(Left(SeasonName, 4)))

        '*************************** Sum Player Splits *****
        LSBinary(glLogB_Index, DBPath & "\stats\LogB_Index.re4", True)
        LSBinary(glLogB, DBPath & "\stats\LogB.re4", True)

        mDisplayRow += 1
        Display_Enc_Create.Create_Update("Player Batting Splits", mDisplayRow, bUpdate)
        ' The split routines run after the game log files are loaded and fill the mUIDSplits
        ' records built above.
        AddPlayerBattingSplits()

        LSBinary(glLogP, DBPath & "\stats\Logp.re4", True)

        mDisplayRow += 1
        Display_Enc_Create.Create_Update("Player Pitching Splits", mDisplayRow, bUpdate)
        AddPlayerPitchingSplits()

        mDisplayRow += 1
        Display_Enc_Create.Create_Update("Saving Player Splits", mDisplayRow, bUpdate)
        'save splits
        For j = 1 To glUIDDB.Count - 1
            If glEncyclopedia.Playoff Then
                LSBinary(mUIDSplits(j), glUserPath & "Encyclopedia\" & glData.Encname & "\players\" & glUIDDB(j).UID & "_P.dat", False)
            Else
                LSBinary(mUIDSplits(j), glUserPath & "Encyclopedia\" & glData.Encname & "\players\" & glUIDDB(j).UID & ".dat", False)
            End If
        Next

        '*************************** Game Highlights *****
        mDisplayRow += 1
        Display_Enc_Create.Create_Update("Game Highlights", mDisplayRow, bUpdate)
        LSBinary(glBatStreaksDB, DBPath & "\stats\BatStreaks.re4", True)
        LSBinary(glHighlightsDB, DBPath & "\stats\Highlights.re4", True)

        AddGameHighlights(Val(Left(SeasonName, 4)))
        ' Awards are added only for regular-season runs.
        If glEncyclopedia.Playoff = False Then
            '*************************** Awards *****
            mDisplayRow += 1
            Display_Enc_Create.Create_Update("Season Awards", mDisplayRow, bUpdate)
            AddAwards(Val(Left(SeasonName, 4)))
        End If

        ' Players are sorted before the pitcher check, which reads the stat slots referenced by
        ' glEncUID.
        SortEncPlayers()

        'check pitchers
        For i = 1 To glEncUID.Count - 1
            With glEncUID(i)
                ' The flag is cleared first, so a player who no longer qualifies loses it. Only
                ' players with a nonzero PitchStat slot 0 can be set.
                If glEncyclopedia.Playoff Then
                    .IsPitcherP = False
                    If .PitchStatP(0) > 0 Then
                        ' Both sides are divided by 3 as Single. With ReplayStats(10) = 300, pIP
                        ' is 100. With field values 450 and 150, pOuts is 150 − 50 = 100. Since
                        ' 100 is not greater than 100, the flag stays False.
                        Dim pIP As Single = glEncStatsP_P(.PitchStatP(0)).ReplayStats(10) / 3
                        Dim pOuts As Single = (glEncStatsP_F(.FieldStatP(0)).ReplayStats(2) / 3) - (glEncStatsP_F(.FieldStatP(1)).ReplayStats(2) / 3)
                        If pIP > pOuts Then .IsPitcherP = True
                    End If
                Else
                    ' The regular-season branch applies the same test to the R slots and sets
                    ' IsPitcherR.
                    .IsPitcherR = False
                    If .PitchStatR(0) > 0 Then
                        Dim pIP As Single = glEncStatsP_P(.PitchStatR(0)).ReplayStats(10) / 3
                        Dim pOuts As Single = (glEncStatsP_F(.FieldStatR(0)).ReplayStats(2) / 3) - (glEncStatsP_F(.FieldStatR(1)).ReplayStats(2) / 3)
                        If pIP > pOuts Then .IsPitcherR = True
                    End If
                End If
            End With
        Next

    End Sub

End Module
