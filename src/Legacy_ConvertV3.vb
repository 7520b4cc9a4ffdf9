' Converts an exported older-format season into the current season files, then patches specific
' seasons and recalculates derived figures. ConvertNewSeason drives everything in a fixed order:
' it resets global ball-park data, reads six numbers from StatNos.txt into mStatsNO, runs the
' LegacyConvert routines that fill the shared glTeamsDB, glBattersDB and glPitchersDB collections,
' applies fixes for particular seasons, and saves the results. Every loop here starts at index 1,
' and element 0 of glTeamsDB holds league totals. PullTogether1960DD and Check1960DD compare the
' combined 1960DD season with each team's own season files, and PutColors and LoadColors write and
' read a per-team colour file.
Partial Module Legacy_ConvertV3
#Region "Convert V3 Periodicals"

    ''' <summary>
    ''' Filled by ConvertNewSeason at indexes 1 to 6, one value per line of StatNos.txt; element 0
    ''' is never set in this module.
    ''' </summary>
    Private mStatsNO(6) As Integer

    ''' <summary>
    ''' mYear becomes glYear first, so every helper called below builds its paths from it. The
    ''' year-specific If blocks are placed between particular conversion steps because each depends
    ''' on collections that earlier steps have filled.
    ''' </summary>
    Public Sub ConvertNewSeason(ByVal mYear As String)

        glYear = mYear

        ' The park list starts again from a single fresh entry at index 0, and the XML file is
        ' rewritten at the very end from whatever the conversion routines add.
        KillFile(glUserPath & "\data\ballparks.xml")
        glParkDB.Clear()
        glParkDB.Add(New c_BallParkDB)

        CreateDir(glUserPath & "\seasons\" & glYear & "\boxscores")
        CreateDir(glUserPath & "\seasons\" & glYear & "\Managers")
        CreateDir(glUserPath & "\seasons\" & glYear & "\Undo")
        glSeasonOptions = New c_SeasonOptions


        ' Open the file to read from.
        Dim fs As New System.IO.FileStream(glUserPath & "Seasons\" & glYear & "\Export_V4\StatNos.txt", IO.FileMode.Open, IO.FileAccess.Read)
        Dim sr As IO.StreamReader = New IO.StreamReader(fs)

        ' Val returns 0 for a blank or non-numeric line, so a short file leaves zeros rather than
        ' failing. A missing file makes the FileStream constructor throw before this point.
        For i = 1 To 6
            mStatsNO(i) = Val(sr.ReadLine)
        Next i

        sr.Close()
        fs.Close()
        sr = Nothing
        fs = Nothing

        ' Teams are converted after batters and pitchers, and the per-team batter and pitcher
        ' passes are run again after the ballparks are converted.
        LegacyConvert_Misc()
        LegacyConvertBatters(True)
        LegacyConvertPitchers(True)
        LegacyConvertBatters_Team()
        LegacyConvertPitchers_Team()
        LegacyConvertTeams()

        ' Runs after teams are loaded because it looks up each player's team short name. The same
        ' UIDS on two different teams therefore becomes two distinct values before
        ' LegacyConvertUID runs.
        If mYear = "2030" Then
            For i = 1 To glBattersDB.Count - 1
                glBattersDB.Item(i).UIDS += glTeamsDB.Item(glBattersDB.Item(i).Team).sName
            Next i

            For i = 1 To glPitchersDB.Count - 1
                glPitchersDB.Item(i).UIDS += glTeamsDB.Item(glPitchersDB.Item(i).Team).sName
            Next i

        End If

        If mYear = "1938 NNL" Then
            For i = 1 To glBattersDB.Count - 1
                ' First names stored as the literal "Temp" become empty strings for this season
                ' only.
                If glBattersDB(i).cName = "Temp" Then glBattersDB(i).cName = ""
            Next i

        End If

        If mYear = "1960DD" Then
            PullTogether1960DD()
        End If


        If glYear = "2030" Then
            LegacyUsageRAFT()
        End If

        LegacyConvertUID()
        LegacyConvertTrans()
        LegacyConvertTrades()
        LegacyConvertSchedule()
        ' These schedule parts are optional; each is converted only when its export file exists,
        ' so seasons without them still convert.
        If System.IO.File.Exists(glUserPath & "Seasons\" & glYear & "\Export_V4\ScheduleT.txt") = True Then
            LegacyConvertScheduleType()
        End If
        If System.IO.File.Exists(glUserPath & "Seasons\" & glYear & "\Export_V4\ScheduleR.txt") = True Then
            LegacyConvertScheduleRound()
        End If

        If System.IO.File.Exists(glUserPath & "Seasons\" & glYear & "\Export_V4\Schedule_AP.txt") = True Then
            LegacyConvertSchedule_AP()
        End If
        If System.IO.File.Exists(glUserPath & "Seasons\" & glYear & "\Export_V4\Schedule_AS.txt") = True Then
            LegacyConvertSchedule_AS()
        End If


        LegacyConvertBallparks(True)
        LegacyConvertBatters_Team()
        LegacyConvertPitchers_Team()
        LegacyConvertODR()
        LegacyConvertRLU()
        LegacyConvertConf()
        LegacyConvertDiv()
        LegacyConvertSeasonoptions()
        SaveInitialFiles()
        LegacyReset()
        SortTeamNames()
        SetNewSeasonStuff()
        LegacyConvertTeamLU()
        LegacyConvertTeamStats()
        LegacyConvertPlayerStats()
        LegacyConvertPlayerTeamStats()


        ' The 2030 season uses the RAFT versions of the EH import and of closer usage. Every other
        ' season uses ImportEH and SetCloserUsage.
        If mYear = "2030" Then
            ImportEHRaft()
        Else
            ImportEH()
        End If
        If mYear <> "2030" Then
            SetCloserUsage()
        End If

        SetRealTotals()
        ' Element 0 of glTeamsDB is treated as the league total. After SetRealTotals, this slot is
        ' rebuilt as the sum of the same slot over every real team. For example, values of 3, 5
        ' and 2 give 10.
        glTeamsDB(0).Real_F(6, 0) = 0
        For i = 1 To glTeamsDB.Count - 1
            glTeamsDB(0).Real_F(6, 0) += glTeamsDB.Item(i).Real_F(6, 0)
        Next i
        ' Must follow the import steps above, because it rewrites the innings slot and recomputes
        ' the ERA and WHIP slots from it.
        FixPitcherStats()

        glSeasonOptions.Keep_Profiles = True
        ' Tags every 2030 player with the RAFT season code or flag before UpdateV4Season saves the
        ' season.
        If mYear = "2030" Then
            For i = 1 To glBattersDB.Count - 1
                glBattersDB.Item(i).SeasonCode = "RAFT"
            Next i

            For i = 1 To glPitchersDB.Count - 1
                glPitchersDB.Item(i).bRaft = True
            Next i


            AddRaftUsageData()

        End If

        UpdateV4Season(glYear)

        If mYear = "2030" Then
            SetCloserUsageRAFT()
        End If

        ' Colours are loaded after the reset, so any colour-file values are the ones left on the
        ' teams when the season is saved below.
        Season_Reset.ResetSeason(False)
        LoadColors()
        FixFielding()
        FixSBCS()

        ' 2030 teams get the year 3000, and this is set after the reset and colour load.
        If mYear = "2030" Then
            For i = 1 To glTeamsDB.Count - 1
                glTeamsDB.Item(i).Year = 3000
            Next i
        End If
        If glYear = "1998" Then
            For i = 1 To glBattersDB.Count - 1
                glBattersDB.Item(i).SeasonCode = "1998F"
            Next
        End If

        If glYear = "1954" Then
            ' 1954 forfeits.
            glSeasonOptions.ForFeit = "696:13:15:13"
        End If


        'Called every time to make sure export and undo are created
        LoadSaveSeason(False, False)

        ' Writes the park list that was cleared at the start and refilled during conversion.
        LSxml(glParkDB, glUserPath & "Data\BallParks.XML", False)

    End Sub

    Public Sub AddRaftUsageData()
    End Sub

    ''' <summary>
    ''' For each team in the combined 1960DD season, opens that team's own season folder (its Year)
    ''' and copies team, batter and pitcher details from it into the current records. Nothing is
    ''' added or removed; records without a match are only reported through Debug.Print.
    ''' </summary>
    Public Sub PullTogether1960DD()
        Dim mPath As String

        'We already have our records with the correct data. Now we just have to
        'zap in any records we don't already have.
        For i = 1 To glTeamsDB.Count - 1
            With glTeamsDB(i)
                Dim temp_Batters As New System.Collections.ObjectModel.Collection(Of c_BattersDB)
                Dim temp_Pitchers As New System.Collections.ObjectModel.Collection(Of c_PitchersDB)
                Dim temp_Teams As New System.Collections.ObjectModel.Collection(Of c_TeamsDB)

                ' The folder comes from the team's own Year, so the three files are reloaded once
                ' for every team, including teams that share a year.
                mPath = glUserPath & "seasons\" & Trim$(.Year) & "\"

                LSBinary(temp_Batters, mPath & "Batters.re4", True)
                LSBinary(temp_Pitchers, mPath & "Pitchers.re4", True)
                LSBinary(temp_Teams, mPath & "Teams.re4", True)

                Dim mFound As Boolean = False
                For j = 1 To temp_Teams.Count - 1
                    'Temp change
                    If temp_Teams(j).Name = "Philadelphia" Then temp_Teams(j).Name = "Philadelphia (N)"

                    If .Year = temp_Teams(j).Year And .Name = temp_Teams(j).Name Then
                        'We found it, pull in the other data from the better copy.

                        'Stadium file
                        If temp_Teams(j).Name = "Philadelphia (N)" Then
                            ' The source line-up files still use the unrenamed "Philadelphia" file
                            ' name, but the copies are saved under the renamed team name in the
                            ' 1960DD RealLU folder.
                            FileCopy(glUserPath & "seasons\" & .Year & "\RealLU\" & .Year & "_Philadelphia.rlu", glUserPath & "seasons\1960DD\RealLU\" & .Year & "_" & temp_Teams(j).Name & ".rlu")
                            FileCopy(glUserPath & "seasons\" & .Year & "\RealLU\" & .Year & "_Philadelphia_F.rlu", glUserPath & "seasons\1960DD\RealLU\" & .Year & "_" & temp_Teams(j).Name & "_F.rlu")
                        Else
                            FileCopy(glUserPath & "seasons\" & .Year & "\RealLU\" & .Year & "_" & temp_Teams(j).Name & ".rlu", glUserPath & "seasons\1960DD\RealLU\" & .Year & "_" & temp_Teams(j).Name & ".rlu")
                            FileCopy(glUserPath & "seasons\" & .Year & "\RealLU\" & .Year & "_" & temp_Teams(j).Name & "_F.rlu", glUserPath & "seasons\1960DD\RealLU\" & .Year & "_" & temp_Teams(j).Name & "_F.rlu")
                        End If

                        ' mFound is reused below for the batter and pitcher searches. The player
                        ' searches still run when no team match is found.
                        mFound = True

                        ' The fixed bounds (0 to 40, 21 by 11, 0 to 3, 0 to 1) assume both team
                        ' records have arrays at least this large.
                        For x = 0 To 40
                            .Real_B(x) = temp_Teams(j).Real_B(x)
                            .Real_P(x) = temp_Teams(j).Real_P(x)
                        Next x

                        For x = 0 To 20
                            For y = 0 To 10
                                .Real_F(x, y) = temp_Teams(j).Real_F(x, y)
                            Next y
                        Next x
                        .Nickname = temp_Teams(j).Nickname
                        .UID = temp_Teams(j).UID
                        For x = 0 To 3
                            .Manager(x) = temp_Teams(j).Manager(x)
                            .ManagerW(x) = temp_Teams(j).ManagerW(x)
                            .ManagerL(x) = temp_Teams(j).ManagerL(x)

                        Next x
                        .W = temp_Teams(j).W
                        .l = temp_Teams(j).l
                        .DivString = temp_Teams(j).DivString
                        .Franchise = temp_Teams(j).Franchise
                        .Games = temp_Teams(j).Games
                        .sName = temp_Teams(j).sName
                        For x = 0 To 1
                            .ForeColour(x) = temp_Teams(j).ForeColour(x)
                            .BackColour(x) = temp_Teams(j).BackColour(x)
                            .HighColour(x) = temp_Teams(j).HighColour(x)
                        Next x

                        Exit For
                    End If
                Next j

                If mFound = False Then Debug.Print("Missing Team: " & .Year & " " & .Name)

                For j = 1 To glBattersDB.Count - 1
                    With glBattersDB(j)
                        If .Team = i Then
                            'We have a batter for that team. Now see if we have this hitter also.
                            mFound = False
                            For x = 1 To temp_Batters.Count - 1
                                ' A batter's Team is an index into temp_Teams, so a match needs
                                ' the same team name and the same UIDS. Names are compared after
                                ' the renaming above.
                                If temp_Teams(temp_Batters(x).Team).Name = glTeamsDB(i).Name And temp_Batters(x).UIDS = .UIDS Then
                                    'Found a match.
                                    mFound = True
                                    ' PV, Lineup_S and LineupG_S are resized before copying so the
                                    ' element-by-element copies below have room.
                                    ReDim .PV(10)
                                    For y = 0 To 10
                                        .PV(y) = temp_Batters(x).PV(y)
                                    Next y
                                    .id = temp_Batters(x).id
                                    .PrintFlag = temp_Batters(x).PrintFlag
                                    .DraftRole = temp_Batters(x).DraftRole
                                    .PoolRank = temp_Batters(x).PoolRank
                                    .PrintFlag = temp_Batters(x).PrintFlag
                                    .Pitcher = temp_Batters(x).Pitcher
                                    .PH = temp_Batters(x).PH
                                    .Pitcher = temp_Batters(x).Pitcher
                                    .AIBunt = temp_Batters(x).AIBunt
                                    .ActualG = temp_Batters(x).ActualG
                                    .TeamGL = temp_Batters(x).TeamGL
                                    .Games = temp_Batters(x).Games
                                    .AsDH = temp_Batters(x).AsDH
                                    .TradePct = temp_Batters(x).TradePct
                                    .OrigTeam = temp_Batters(x).OrigTeam
                                    .TeamTrade = temp_Batters(x).TeamTrade
                                    .ADJ_AB = temp_Batters(x).ADJ_AB
                                    .InjRating = temp_Batters(x).InjRating
                                    .InjAdj = temp_Batters(x).InjAdj
                                    .WAR = temp_Batters(x).WAR
                                    .oWAR = temp_Batters(x).oWAR
                                    .dWAR = temp_Batters(x).dWAR
                                    .ErrorBand = temp_Batters(x).ErrorBand
                                    .InjAdj = temp_Batters(x).InjAdj
                                    With .Stats
                                        ReDim .Lineup_S(9, 2)
                                        ReDim .LineupG_S(10, 2)
                                        For y = 0 To 10
                                            .FieldG(y) = temp_Batters(x).Stats.FieldG(y)
                                        Next y
                                        For y = 0 To 9
                                            For z = 0 To 2
                                                .Lineup(y, z) = temp_Batters(x).Stats.Lineup(y, z)
                                                .Lineup_S(y, z) = temp_Batters(x).Stats.Lineup_S(y, z)
                                            Next z
                                        Next y
                                        For y = 0 To 10
                                            For z = 0 To 2
                                                .LineupG(y, z) = temp_Batters(x).Stats.LineupG(y, z)
                                                .LineupG_S(y, z) = temp_Batters(x).Stats.LineupG_S(y, z)
                                            Next z
                                        Next y
                                        For y = 0 To 40
                                            .Real_T(y) = temp_Batters(x).Stats.Real_T(y)
                                            .Real_S(y) = temp_Batters(x).Stats.Real_S(y)
                                        Next y
                                        For y = 0 To 20
                                            For z = 0 To 10
                                                .RealF_T(y, z) = temp_Batters(x).Stats.RealF_T(y, z)
                                                .RealF_S(y, z) = temp_Batters(x).Stats.RealF_S(y, z)
                                            Next z
                                        Next y
                                    End With
                                    Exit For
                                End If
                            Next x
                            ' A batter with no counterpart keeps its converted values.
                            If mFound = False Then Debug.Print("Missing Player: " & .Year & " " & .cName & " " & .sName)

                        End If
                    End With

                Next j

                For j = 1 To glPitchersDB.Count - 1
                    With glPitchersDB(j)
                        If .Team = i Then

                            'We have a pitcher for that team. Now see if we have this pitcher also.
                            mFound = False
                            For x = 1 To temp_Pitchers.Count - 1
                                ' Pitchers are matched the same way as batters. PV is assigned
                                ' directly rather than copied element by element.
                                If temp_Teams(temp_Pitchers(x).Team).Name = glTeamsDB(i).Name And temp_Pitchers(x).UIDS = .UIDS Then
                                    'Found a match.
                                    mFound = True
                                    .Switch = temp_Pitchers(x).Switch
                                    .PV = temp_Pitchers(x).PV
                                    .Switch = temp_Pitchers(x).Switch
                                    .PoolRank = temp_Pitchers(x).PoolRank
                                    .DraftRole = temp_Pitchers(x).DraftRole
                                    .CloserUsage = temp_Pitchers(x).CloserUsage
                                    .id = temp_Pitchers(x).id
                                    .Switch = temp_Pitchers(x).Switch
                                    .EH = temp_Pitchers(x).EH
                                    .BFBoost = temp_Pitchers(x).BFBoost
                                    .Closer = temp_Pitchers(x).Closer
                                    .WAR = temp_Pitchers(x).WAR
                                    .Hitter = temp_Pitchers(x).Hitter
                                    With .Stats
                                        For y = 0 To 40
                                            .Real_T(y) = temp_Pitchers(x).Stats.Real_T(y)
                                            .Real_S(y) = temp_Pitchers(x).Stats.Real_S(y)
                                        Next y
                                    End With
                                    Exit For
                                End If
                            Next x
                            If mFound = False Then Debug.Print("Missing Pitcher: " & .Year & " " & .cName & " " & .sName)

                        End If
                    End With
                Next j

            End With

        Next i


    End Sub

    ''' <summary>
    ''' Does the reverse of PullTogether1960DD: for each team, lists the players in that team's own
    ''' season files who have no UIDS match on the same team in the combined season. It only writes
    ''' comma-separated lines through Debug.Print and changes nothing.
    ''' </summary>
    Public Sub Check1960DD()
        Dim mPath As String

        For i = 1 To glTeamsDB.Count - 1
            With glTeamsDB(i)
                Dim temp_Batters As New System.Collections.ObjectModel.Collection(Of c_BattersDB)
                Dim temp_Pitchers As New System.Collections.ObjectModel.Collection(Of c_PitchersDB)
                Dim temp_Teams As New System.Collections.ObjectModel.Collection(Of c_TeamsDB)

                mPath = glUserPath & "seasons\" & Trim$(.Year) & "\"

                LSBinary(temp_Batters, mPath & "Batters.re4", True)
                LSBinary(temp_Pitchers, mPath & "Pitchers.re4", True)
                LSBinary(temp_Teams, mPath & "Teams.re4", True)

                ' Here the Philadelphia rename applies only to the 1964 source season.
                If .Year = 1964 Then
                    For j = 1 To temp_Teams.Count - 1
                        If temp_Teams(j).Name = "Philadelphia" Then temp_Teams(j).Name = "Philadelphia (N)"
                    Next j
                End If
                For j = 1 To temp_Batters.Count - 1
                    ' Only source players whose team name equals this team's name are checked, and
                    ' each is compared against current players on team index i.
                    If temp_Teams(temp_Batters(j).Team).Name = .Name Then
                        Dim mFound As Boolean = False
                        For x = 1 To glBattersDB.Count - 1
                            With glBattersDB(x)
                                If .Team = i Then
                                    If temp_Batters(j).UIDS = .UIDS Then mFound = True : Exit For
                                End If
                            End With
                        Next x
                        If mFound = False Then
                            Debug.Print("Batter," & .Year & "," & .Name & "," & temp_Batters(j).cName & "," & temp_Batters(j).sName)
                        End If
                    End If
                Next j

                For j = 1 To temp_Pitchers.Count - 1
                    If temp_Teams(temp_Pitchers(j).Team).Name = .Name Then
                        Dim mFound As Boolean = False
                        For x = 1 To glPitchersDB.Count - 1
                            With glPitchersDB(x)
                                If .Team = i Then
                                    If temp_Pitchers(j).UIDS = .UIDS Then mFound = True : Exit For
                                End If
                            End With
                        Next x
                        If mFound = False Then
                            Debug.Print("Pitcher," & .Year & "," & .Name & "," & temp_Pitchers(j).cName & "," & temp_Pitchers(j).sName)
                        End If
                    End If
                Next j

            End With
        Next i

    End Sub

    ''' <summary>
    ''' Normalises the innings figure in slot 8 of both the Real_S and Real_T stat arrays for every
    ''' pitcher, then recomputes slot 24 (ERA) and slot 25 (WHIP) from it. Slot 10 feeds ERA, and
    ''' slots 9 and 12 feed WHIP.
    ''' </summary>
    Public Sub FixPitcherStats()


        Dim mNuIP As Integer
        Dim Total As Single
        Dim i As Integer
        Dim d As Single

        For i = 1 To glPitchersDB.Count - 1

            ' The fractional part is rounded to one place and scaled by 10/3, and the sum is
            ' stored in an Integer, so it is rounded. For example, 10.2 gives 10 + 0.2*10/3 =
            ' 10.667, stored as 11, while a whole value such as 32 stays 32.
            mNuIP = Int(glPitchersDB(i).Stats.Real_S(8)) + Math.Round(glPitchersDB(i).Stats.Real_S(8) - Int(glPitchersDB(i).Stats.Real_S(8)), 1) * 10 / 3
            glPitchersDB(i).Stats.Real_S(8) = mNuIP

            'ERA
            Total = 9 * glPitchersDB(i).Stats.Real_S(10)
            ' d is the stored figure divided by 3. With 32 it is 10.667, so 4 in slot 10 gives an
            ' ERA of 36/10.667 = 3.375.
            d = mNuIP / 3 'convert IP to full IP (change 10.6666 to 11)
            ' When d is zero, slots 24 and 25 keep their previous values rather than dividing by
            ' zero.
            If d > 0 Then glPitchersDB(i).Stats.Real_S(24) = Total / d

            'WHIP
            Total = (glPitchersDB(i).Stats.Real_S(9) + glPitchersDB(i).Stats.Real_S(12))
            d = mNuIP / 3 'convert IP to full IP (change 10.6666 to 11)
            If d > 0 Then glPitchersDB(i).Stats.Real_S(25) = Total / d

            ' The same conversion and recalculation is applied to the Real_T array.
            mNuIP = Int(glPitchersDB(i).Stats.Real_T(8)) + Math.Round(glPitchersDB(i).Stats.Real_T(8) - Int(glPitchersDB(i).Stats.Real_T(8)), 1) * 10 / 3
            glPitchersDB(i).Stats.Real_T(8) = mNuIP


            'ERA
            Total = 9 * glPitchersDB(i).Stats.Real_T(10)
            d = mNuIP / 3 'convert IP to full IP  (change 10.6666 to 11)
            If d > 0 Then glPitchersDB(i).Stats.Real_T(24) = Total / d

            'WHIP
            Total = (glPitchersDB(i).Stats.Real_T(9) + glPitchersDB(i).Stats.Real_T(12))
            d = mNuIP / 3 'convert IP to full IP  (change 10.6666 to 11)
            If d > 0 Then glPitchersDB(i).Stats.Real_T(25) = Total / d
        Next i


    End Sub


    ''' <summary>
    ''' Writes one line per team: the fixed year 1973, the team name, then fore, back and highlight
    ''' colours for index 0 and then index 1. Each line ends with a trailing comma, and the file
    ''' ends with a line containing only "&lt;END&gt;", which LoadColors needs.
    ''' </summary>
    Public Sub PutColors()
        ' Open the file to write to.
        Dim fs As New System.IO.FileStream(glUserPath & "1973_Colors.txt", IO.FileMode.OpenOrCreate, IO.FileAccess.Write)
        Dim sr As IO.StreamWriter = New IO.StreamWriter(fs)
        Dim mResults As String

        For i = 1 To glTeamsDB.Count - 1
            mResults = "1973" & ","
            mResults = mResults & glTeamsDB(i).Name & ","

            mResults = mResults & Format$(glTeamsDB(i).ForeColour(0), "") & ","
            mResults = mResults & Format$(glTeamsDB(i).BackColour(0), "") & ","
            mResults = mResults & Format$(glTeamsDB(i).HighColour(0), "") & ","

            mResults = mResults & Format$(glTeamsDB(i).ForeColour(1), "") & ","
            mResults = mResults & Format$(glTeamsDB(i).BackColour(1), "") & ","
            mResults = mResults & Format$(glTeamsDB(i).HighColour(1), "") & ","

            sr.WriteLine(mResults)
        Next i

        sr.WriteLine("<END>")
        sr.Close()
        fs.Close()

    End Sub

    ''' <summary>
    ''' Reads the colour file for glYear from the program data folder in the layout PutColors
    ''' writes. For every team whose Year and Name both match the first two fields, it applies
    ''' fields 2 to 7. A missing file leaves every colour unchanged.
    ''' </summary>
    Public Sub LoadColors()
        If System.IO.File.Exists(glPath & "data\" & glYear & "_Colors.txt") = False Then Exit Sub

        ' Open the file to read from.
        Dim fs As New System.IO.FileStream(glPath & "data\" & glYear & "_Colors.txt", IO.FileMode.OpenOrCreate, IO.FileAccess.Read)
        Dim sr As IO.StreamReader = New IO.StreamReader(fs)
        Dim VarSplit() As String

        Do
            ' Reading continues until a line whose first field is "<END>", so the file must end
            ' with that marker line.
            VarSplit = Split(sr.ReadLine, ",")


            If VarSplit(0) <> "<END>" Then


                For i = 1 To glTeamsDB.Count - 1
                    ' Year is compared as text against the first field, so the file's year must
                    ' match the team's Year exactly as written.
                    If VarSplit(0) = glTeamsDB(i).Year Then
                        If VarSplit(1) = glTeamsDB(i).Name Then
                            ' Field order matches PutColors: index 0 fore, back and highlight,
                            ' then index 1 fore, back and highlight. Val turns a blank field into
                            ' 0.
                            glTeamsDB(i).ForeColour(0) = Val(VarSplit(2))
                            glTeamsDB(i).BackColour(0) = Val(VarSplit(3))
                            glTeamsDB(i).HighColour(0) = Val(VarSplit(4))
                            glTeamsDB(i).ForeColour(1) = Val(VarSplit(5))
                            glTeamsDB(i).BackColour(1) = Val(VarSplit(6))
                            glTeamsDB(i).HighColour(1) = Val(VarSplit(7))
                        End If
                    End If
                Next i
            End If
        Loop Until VarSplit(0) = "<END>"
        sr.Close()
        fs.Close()

    End Sub


#End Region


End Module
