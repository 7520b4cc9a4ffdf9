' Exports the league's rosters and statistics to comma-separated files under the user's CSV
' folder, with one subfolder per season year. OutPutCSV_Roster writes a batter roster file and a
' pitcher roster file. OutPutCSV_Stats writes individual, player-by-team and team tables for
' batting, pitching and fielding, one file per conference index and, for batting and pitching, one
' per handedness split. Both routines build each row by string concatenation from the global
' player, UID, team and stats collections. Every row goes through the shared glWebFS/glWebSR pair,
' which each block opens with FileMode.Create and closes before the next file is opened.
Imports System.IO

Module Print_CSV

#Region "Import Export"

    ''' <summary>
    ''' Writes the batter roster and then the pitcher roster, reusing the same global stream fields
    ''' for both. Players with a negative team are left out. Index 0 of each collection is never
    ''' read because both loops start at 1.
    ''' </summary>
    Public Sub OutPutCSV_Roster()

        Dim n As Integer

        ' The parent folder is created before the per-year subfolder that the files below are
        ' opened in.
        CreateDir(glUserPath & "CSV")
        CreateDir(glUserPath & "CSV\" & Trim(glYear))

        ' FileMode.Create replaces any earlier roster file of the same name, and FileShare.None
        ' keeps other processes from opening it while it is written. The name is the trimmed year
        ' followed by _Batter_Roster.csv.
        glWebFS = New FileStream(glUserPath & "csv\" & glYear & "\" & Trim(glYear) & "_Batter_Roster.csv", FileMode.Create, FileAccess.Write, FileShare.None)
        glWebSR = New System.IO.StreamWriter(glWebFS)

        ' The nine position names appear twice in this header: first for the per-position fielding
        ' cells, and again at the end for the per-position counts written last in each row.
        Dim txtLine As String = "UID,Team,SName,CName,Age,Bats,Speed,Steal,Jump,Bunt,P,C,1B,2B,3B,SS,LF,CF,RF,G,AB,R,H,2B,3B,HR,RBI,SB,CS,BB,SO,IBB,HBP,SH,SF,AVG,OBP,SLG,P,C,1B,2B,3B,SS,LF,CF,RF"
        glWebSR.WriteLine(txtLine)

        For n = 1 To glBattersDB.Count - 1

            With glBattersDB(n)

                ' A negative team keeps the batter out of the file. Team 0 is still written, with
                ' ' - ' in the Team column instead of a short name.
                If .Team >= 0 Then

                    If .Team = 0 Then
                        txtLine = " - ,"
                    Else
                        txtLine = fGetSNameT(.Team, False) & ","
                    End If

                    ' The team text was built first and is placed after the UID here, so the row
                    ' starts UID, Team, SName, CName.
                    txtLine = Trim(.UIDS) & "," & txtLine & Trim(.sName) & "," & Trim(.cName) & ","
                    txtLine = txtLine & Format(.Age, "") & ","

                    ' A Bats value outside 1 to 3 appends nothing and leaves the Bats cell empty.
                    ' The comma written next keeps the later columns aligned.
                    Select Case .Bats
                        Case 1
                            txtLine = txtLine & "R"
                        Case 2
                            txtLine = txtLine & "L"
                        Case 3
                            txtLine = txtLine & "B"
                    End Select

                    txtLine = txtLine & "," & Format(.Speed, "")
                    ' Steal goes through Trim rather than Format, so its stored text is written
                    ' without surrounding spaces.
                    txtLine = txtLine & "," & Trim(.Steal)
                    txtLine = txtLine & "," & Format(.Jump, "")
                    txtLine = txtLine & "," & Format(.Bunt, "") & ","

                    Dim j As Integer
                    ' One cell is written for each fielding position 1 to 9. A zero defensive
                    ' rating still produces a comma, with the cell left empty.
                    For j = 1 To 9
                        If .Fielding(j).Def = 0 Then
                            txtLine = txtLine & ","
                        Else
                            ' Positions 2, 7, 8 and 9 also carry an arm rating between the defence
                            ' and error numbers, giving Def-(arm)-Error. Other positions give Def
                            ' - Error; for example, Def 3 and FError 12 produce '3 - 12'.
                            Select Case j
                                Case 2, 7, 8, 9
                                    txtLine = txtLine & Format(.Fielding(j).Def, "") & "-(" & Format(fGetArmString(.Fielding(j).Arm), "") & ")-" & Format(.Fielding(j).FError, "") & ","
                                Case Else
                                    txtLine = txtLine & Format(.Fielding(j).Def, "") & " - " & Format(.Fielding(j).FError, "") & ","
                            End Select
                        End If
                    Next

                    ' Real_T entries 1 to 16 fill the sixteen counting columns G through SF in
                    ' header order. Entries 17 and 18 are not written.
                    txtLine = txtLine & Format(.Stats.Real_T(1), "") & ","
                    txtLine = txtLine & Format(.Stats.Real_T(2), "") & ","
                    txtLine = txtLine & Format(.Stats.Real_T(3), "") & ","
                    txtLine = txtLine & Format(.Stats.Real_T(4), "") & ","
                    txtLine = txtLine & Format(.Stats.Real_T(5), "") & ","
                    txtLine = txtLine & Format(.Stats.Real_T(6), "") & ","
                    txtLine = txtLine & Format(.Stats.Real_T(7), "") & ","
                    txtLine = txtLine & Format(.Stats.Real_T(8), "") & ","
                    txtLine = txtLine & Format(.Stats.Real_T(9), "") & ","
                    txtLine = txtLine & Format(.Stats.Real_T(10), "") & ","
                    txtLine = txtLine & Format(.Stats.Real_T(11), "") & ","
                    txtLine = txtLine & Format(.Stats.Real_T(12), "") & ","
                    txtLine = txtLine & Format(.Stats.Real_T(13), "") & ","
                    txtLine = txtLine & Format(.Stats.Real_T(14), "") & ","
                    txtLine = txtLine & Format(.Stats.Real_T(15), "") & ","
                    txtLine = txtLine & Format(.Stats.Real_T(16), "") & ","

                    ' Entries 19 to 21 land under AVG, OBP and SLG by header position. The '#.000'
                    ' format drops the leading zero, so 0.285 is written .285 and 1.05 is written
                    ' 1.050.
                    txtLine = txtLine & Format(.Stats.Real_T(19), "#.000") & ","
                    txtLine = txtLine & Format(.Stats.Real_T(20), "#.000") & ","
                    txtLine = txtLine & Format(.Stats.Real_T(21), "#.000")

                    ' RealF_T(1, j) fills the trailing P to RF columns. A zero count leaves the
                    ' cell empty rather than writing 0.
                    For j = 1 To 9
                        If .Stats.RealF_T(1, j) = 0 Then
                            txtLine = txtLine & ","
                        Else
                            txtLine = txtLine & "," & Format(.Stats.RealF_T(1, j), "")
                        End If
                    Next

                    'Write to csv
                    glWebSR.WriteLine(txtLine)
                End If
            End With
        Next

        ' Closing the writer flushes its buffered text into the file stream before the stream
        ' itself closes. This has to happen before the fields are reassigned for the pitcher file.
        glWebSR.Close()
        glWebFS.Close()
        glWebSR.Dispose()
        glWebFS.Dispose()

        'Pitchers
        '--------
        glWebFS = New FileStream(glUserPath & "csv\" & glYear & "\" & Trim(glYear) & "_Pitcher_Roster.csv", FileMode.Create, FileAccess.Write, FileShare.None)
        glWebSR = New System.IO.StreamWriter(glWebFS)

        ' The pitcher file is opened the same way as the batter file and replaces any earlier
        ' copy. Its header has no per-position fielding cells.
        txtLine = "UID,Team,SName,CName,Age,Thr,ST,STB,BF,RL,RLB,Hold,WP,Def,GS,GR,IP,W,L,S,H,R,ER,HR,BB,SO,HBP,ERA,WHIP"
        glWebSR.WriteLine(txtLine)

        ' This loop mirrors the batter loop: index 0 is skipped, negative teams are left out, and
        ' team 0 is written as ' - '.
        For n = 1 To glPitchersDB.Count - 1

            With glPitchersDB(n)
                If .Team >= 0 Then

                    If .Team = 0 Then
                        txtLine = " - ,"
                    Else
                        txtLine = fGetSNameT(.Team, False) & ","
                    End If
                    txtLine = Trim(.UIDS) & "," & txtLine & Trim(.sName) & "," & Trim(.cName) & ","
                    txtLine = txtLine & Format(.Age, "") & ","

                    ' A Switch pitcher is written as B whatever Throws holds. Otherwise Throws 1,
                    ' 2 and 3 map to R, L and B, and any other value leaves the cell empty.
                    If .Switch Then
                        txtLine = txtLine & "B"
                    Else
                        Select Case .Throws
                            Case 1
                                txtLine = txtLine & "R"
                            Case 2
                                txtLine = txtLine & "L"
                            Case 3
                                txtLine = txtLine & "B"
                        End Select
                    End If

                    ' The starter block always yields the three cells ST, STB and BF. When Start
                    ' is positive it writes an S-prefixed rating, with a zero bonus or zero BF
                    ' shown as an empty cell. Otherwise it writes three empty cells. For example,
                    ' Start 7, StartBonus 0 and BF 25 give ',S7,,25'.
                    If .Start > 0 Then
                        txtLine = txtLine & ",S" & Format(.Start, "")
                        If .StartBonus > 0 Then
                            txtLine = txtLine & "," & Format(.StartBonus, "")
                        Else
                            txtLine = txtLine & ","
                        End If
                        If .BF > 0 Then
                            txtLine = txtLine & "," & Format(.BF, "")
                        Else
                            txtLine = txtLine & ","
                        End If
                    Else
                        txtLine = txtLine & ",,,"
                    End If

                    ' The relief block works the same way over two cells, RL and RLB, with an R
                    ' prefix. Relief 5 with ReliefBonus 2 gives ',R5,2', and Relief 0 gives ',,'.
                    If .Relief > 0 Then
                        txtLine = txtLine & ",R" & Format(.Relief, "")
                        If .ReliefBonus > 0 Then
                            txtLine = txtLine & "," & Format(.ReliefBonus, "")
                        Else
                            txtLine = txtLine & ","
                        End If
                    Else
                        txtLine = txtLine & ",,"
                    End If

                    txtLine = txtLine & "," & Format(.Hold, "")
                    txtLine = txtLine & "," & Format(.wp, "") & ","
                    ' Pitchers have a single fielding record rather than one per position, written
                    ' as 'Def - Error' in the Def column.
                    txtLine = txtLine & Format(.Fielding.Def, "") & " - " & Format(.Fielding.FError, "") & ","

                    txtLine = txtLine & Format(.Stats.Real_T(4), "") & "," 'G
                    txtLine = txtLine & Format(.Stats.Real_T(26), "") & "," 'GS
                    ' The stored value is divided by three before formatting, so 20 becomes 6.666…
                    ' and is written as 6.7 under '#0.0'.
                    txtLine = txtLine & Format(.Stats.Real_T(8) / 3, "#0.0") & "," 'IP
                    txtLine = txtLine & Format(.Stats.Real_T(1), "") & "," 'W
                    txtLine = txtLine & Format(.Stats.Real_T(2), "") & "," 'L
                    txtLine = txtLine & Format(.Stats.Real_T(7), "") & "," 'SV
                    txtLine = txtLine & Format(.Stats.Real_T(9), "") & "," 'H
                    txtLine = txtLine & Format(.Stats.Real_T(20), "") & "," 'R
                    txtLine = txtLine & Format(.Stats.Real_T(10), "") & "," 'ER
                    txtLine = txtLine & Format(.Stats.Real_T(11), "") & "," 'HR
                    txtLine = txtLine & Format(.Stats.Real_T(12), "") & "," 'BB
                    txtLine = txtLine & Format(.Stats.Real_T(13), "") & "," 'SO
                    txtLine = txtLine & Format(.Stats.Real_T(16), "") & "," 'HBP
                    ' Entries 24 and 25 go under ERA and WHIP with two decimals and the leading
                    ' zero kept, so 0.5 is written 0.50.
                    txtLine = txtLine & Format(.Stats.Real_T(24), "#0.00") & ","
                    txtLine = txtLine & Format(.Stats.Real_T(25), "#0.00") & ","

                    'Write to csv
                    glWebSR.WriteLine(txtLine)
                End If

            End With
        Next

        glWebSR.Close()
        glWebFS.Close()
        glWebSR.Dispose()
        glWebFS.Dispose()

    End Sub

    ''' <summary>
    ''' Writes nine families of statistics files in a fixed order: individual, player-by-team and
    ''' team tables for batting, then for pitching, then for fielding. The batting and pitching
    ''' families loop over each conference index z and each split n from 0 to 2; the fielding
    ''' families loop over z only. In every row, the Rep columns come from a stats collection's Data
    ''' array and the Act columns come from the Real_ arrays of the matching batter, pitcher or team
    ''' record.
    ''' </summary>
    Public Sub OutPutCSV_Stats()

        Dim key As String
        Dim z As Integer, n As Integer

        CreateDir(glUserPath & "CSV")
        CreateDir(glUserPath & "CSV\" & Trim(glYear))

        'BAT INDIVIDUALS
        For z = 0 To glConfDB.Count - 1
            ' n selects the handedness split, the second index of Data: 0 adds no file suffix, 1
            ' adds _vRHP and 2 adds _vLHP. z is the conference index, used both in the file name
            ' and as Data's third index.
            For n = 0 To 2

                key = "_IND_Batting"

                ' Only conference indexes 1 and 2 add the trimmed conference short name; index 0
                ' and any other index use the bare key. For z = 1 and n = 2, the file name is the
                ' trimmed year, then _IND_Batting_, the conference short name and _vLHP.csv.
                Select Case z
                    Case 1, 2
                        key = key & "_" & Trim(glConfDB(z).sName)
                End Select
                Select Case n
                    Case 1
                        key = key & "_vRHP"
                    Case 2
                        key = key & "_vLHP"
                End Select

                ' The file is opened under the csv year folder and named from the trimmed year
                ' plus the key. FileMode.Create replaces an earlier copy from a previous export.
                glWebFS = New FileStream(glUserPath & "csv\" & glYear & "\" & Trim(glYear) & key & ".csv", FileMode.Create, FileAccess.Write, FileShare.None)
                glWebSR = New System.IO.StreamWriter(glWebFS)


                ' The header has 27 Rep columns matching Data entries 3 to 29, then 25 Act columns
                ' matching Real_S entries 1 to 25, in the order the loops below write them.
                glWebSR.WriteLine("ID,Name,Team,Rep-G,Rep-AB,Rep-R,Rep-H,Rep-2B,Rep-3B,Rep-HR,Rep-RBI,Rep-SB,Rep-CS,Rep-BB,Rep-SO,Rep-BA,Rep-OBP,Rep-SLG,Rep-TB,Rep-SH,Rep-SF,Rep-IBB,Rep-HBP,Rep-GDP,Rep-OPS,Rep-PA,Rep-Outs,Rep-RC,Rep-RC/G,Rep-SB%,Act-G,Act-AB,Act-R,Act-H,Act-2B,Act-3B,Act-HR,Act-RBI,Act-SB,Act-CS,Act-BB,Act-SO,Act-IBB,Act-HBP,Act-SH,Act-SF,Act-GIDP,Act-PA,Act-AVG,Act-OBP,Act-SLG,Act-TB,Act-RC,Act-SB%,Act-OPS")

                Dim idx As Integer
                For idx = 1 To glPStatsB.Count - 1
                    With glPStatsB(idx)
                        ' Data(1, 0, 0) holds the glUIDDB index of the player this entry belongs
                        ' to. It is read at split 0 and conference 0, whatever the current n and z
                        ' are.
                        Dim id As Integer = CInt(.Data(1, 0, 0))
                        ' The Name cell is the trimmed cName, a space, then the trimmed sName, and
                        ' it follows the trimmed UID.
                        Dim n1 As String = Trim(glUIDDB(id).UID) & "," & Trim(glUIDDB(id).cName) & " " & Trim(glUIDDB(id).sName) & ","

                        Dim tname As String = ""
                        Dim batid As Integer = 0
                        Dim teamid As Integer = 0

                        ' Every positive team id in the six TeamBT slots is joined with '-'. Teams
                        ' in slots 0 and 2 give two short names such as 'A-B'; with no teams, the
                        ' Team cell is empty.
                        For k = 0 To 5
                            teamid = glUIDDB(id).TeamBT(k)
                            If teamid > 0 Then
                                If tname = "" Then
                                    tname = fGetSNameT(teamid, False)
                                Else
                                    tname = tname & "-" & fGetSNameT(teamid, False)
                                End If
                            End If
                        Next

                        ' The loop keeps overwriting batid, so the last positive ReverseID_BID
                        ' among the six slots picks the batter record whose Act figures are
                        ' written.
                        For k = 0 To 5
                            If glUIDDB(id).ReverseID_BID(k) > 0 Then
                                batid = glUIDDB(id).ReverseID_BID(k)
                            End If
                        Next

                        ' When no slot holds a batter id, fFindBatterByUID looks one up from the
                        ' UID index.
                        If batid = 0 Then batid = fFindBatterByUID(id)

                        n1 = n1 & tname
                        For z1 = 3 To 29
                            n1 = n1 & ","

                            ' By header position, entries 15 to 17 and 24 (BA, OBP, SLG, OPS) use
                            ' '#.000', and 27 and 28 (RC, RC/G) use two decimals. Entry 29 (SB%)
                            ' uses '#00%', which multiplies by 100, so 0.75 becomes 75% and 0.05
                            ' becomes 05%.
                            Select Case z1
                                Case 15 To 17, 24
                                    n1 = n1 & Format(.Data(z1, n, z), "#.000")
                                Case 27 To 28
                                    n1 = n1 & Format(.Data(z1, n, z), "0.00")
                                Case 29
                                    n1 = n1 & Format(.Data(z1, n, z), "#00%")
                                Case Else
                                    n1 = n1 & Format(.Data(z1, n, z), "")
                            End Select

                        Next

                        For k = 1 To 25
                            n1 = n1 & ","

                            ' Act formats follow the header order: entries 19 to 21 and 25 (AVG,
                            ' OBP, SLG, OPS) get three decimals, 23 (RC) gets two, 24 (SB%) is a
                            ' percentage, and the rest are plain text.
                            Select Case k
                                Case 19 To 21, 25
                                    n1 = n1 & Format(glBattersDB(batid).Stats.Real_S(k), "#.000")
                                Case 23
                                    n1 = n1 & Format(glBattersDB(batid).Stats.Real_S(k), "0.00")
                                Case 24
                                    n1 = n1 & Format(glBattersDB(batid).Stats.Real_S(k), "#00%")
                                Case Else
                                    n1 = n1 & Format(glBattersDB(batid).Stats.Real_S(k), "")
                            End Select
                        Next

                        glWebSR.WriteLine(n1)

                    End With
                Next


                ' Each file is closed inside the split loop, before the next pass reassigns the
                ' shared stream fields.
                glWebSR.Close()
                glWebFS.Close()
                glWebSR.Dispose()
                glWebFS.Dispose()
            Next
        Next


        ' Player-by-team batting writes one row per glPTStatsB entry, so a player who played for
        ' several teams can have several rows, each naming a single team.
        For z = 0 To glConfDB.Count - 1
            For n = 0 To 2

                key = "_IND_Team_Batting"

                Select Case z
                    Case 1, 2
                        key = key & "_" & Trim(glConfDB(z).sName)
                End Select
                Select Case n
                    Case 1
                        key = key & "_vRHP"
                    Case 2
                        key = key & "_vLHP"
                End Select

                glWebFS = New FileStream(glUserPath & "csv\" & glYear & "\" & Trim(glYear) & key & ".csv", FileMode.Create, FileAccess.Write, FileShare.None)
                glWebSR = New System.IO.StreamWriter(glWebFS)


                glWebSR.WriteLine("ID,Name,Team,Rep-G,Rep-AB,Rep-R,Rep-H,Rep-2B,Rep-3B,Rep-HR,Rep-RBI,Rep-SB,Rep-CS,Rep-BB,Rep-SO,Rep-BA,Rep-OBP,Rep-SLG,Rep-TB,Rep-SH,Rep-SF,Rep-IBB,Rep-HBP,Rep-GDP,Rep-OPS,Rep-PA,Rep-Outs,Rep-RC,Rep-RC/G,Rep-SB%,Act-G,Act-AB,Act-R,Act-H,Act-2B,Act-3B,Act-HR,Act-RBI,Act-SB,Act-CS,Act-BB,Act-SO,Act-IBB,Act-HBP,Act-SH,Act-SF,Act-GIDP,Act-PA,Act-AVG,Act-OBP,Act-SLG,Act-TB,Act-RC,Act-SB%,Act-OPS")

                Dim idx As Integer
                For idx = 1 To glPTStatsB.Count - 1
                    With glPTStatsB(idx)
                        Dim id As Integer = CInt(.Data(1, 0, 0))
                        Dim n1 As String = Trim(glUIDDB(id).UID) & "," & Trim(glUIDDB(id).cName) & " " & Trim(glUIDDB(id).sName) & ","
                        ' Data(2, 0, 0) holds the team id of this row. It fills the Team cell and
                        ' is matched against ReverseID_BT below.
                        Dim tname As String = fGetSNameT(CInt(.Data(2, 0, 0)), False)
                        Dim batid As Integer = 0
                        n1 = n1 & tname

                        For z1 = 3 To 29
                            n1 = n1 & ","

                            Select Case z1
                                Case 15 To 17, 24
                                    n1 = n1 & Format(.Data(z1, n, z), "#.000")
                                Case 27 To 28
                                    n1 = n1 & Format(.Data(z1, n, z), "0.00")
                                Case 29
                                    n1 = n1 & Format(.Data(z1, n, z), "#00%")
                                Case Else
                                    n1 = n1 & Format(.Data(z1, n, z), "")
                            End Select

                        Next

                        ' The batter record is the ReverseID_BID in the slot whose ReverseID_BT
                        ' equals this row's team. If several slots match, the last one wins, and
                        ' if none match, the lookup below is used.
                        For k = 0 To 5
                            If glUIDDB(id).ReverseID_BT(k) = .Data(2, 0, 0) Then
                                batid = glUIDDB(id).ReverseID_BID(k)
                            End If
                        Next

                        If batid = 0 Then batid = fFindBatterByUID(id)


                        ' Act figures here come from Real_T rather than the Real_S used in the
                        ' individual file, with the same column formats.
                        For k = 1 To 25
                            n1 = n1 & ","
                            Select Case k
                                Case 19 To 21, 25
                                    n1 = n1 & Format(glBattersDB(batid).Stats.Real_T(k), "#.000")
                                Case 23
                                    n1 = n1 & Format(glBattersDB(batid).Stats.Real_T(k), "0.00")
                                Case 24
                                    n1 = n1 & Format(glBattersDB(batid).Stats.Real_T(k), "#00%")
                                Case Else
                                    n1 = n1 & Format(glBattersDB(batid).Stats.Real_T(k), "")
                            End Select
                        Next

                        glWebSR.WriteLine(n1)

                    End With
                Next


                glWebSR.Close()
                glWebFS.Close()
                glWebSR.Dispose()
                glWebFS.Dispose()
            Next
        Next

        ' Team batting writes one row per team, with the full team name under Name and the short
        ' name under Team. Rep figures come from glTStatsB and Act figures from the team's own
        ' Real_B array.
        For z = 0 To glConfDB.Count - 1
            For n = 0 To 2

                key = "_Team_Batting"

                Select Case z
                    Case 1, 2
                        key = key & "_" & Trim(glConfDB(z).sName)
                End Select

                Select Case n
                    Case 1
                        key = key & "_vRHP"
                    Case 2
                        key = key & "_vLHP"
                End Select

                glWebFS = New FileStream(glUserPath & "csv\" & glYear & "\" & Trim(glYear) & key & ".csv", FileMode.Create, FileAccess.Write, FileShare.None)
                glWebSR = New System.IO.StreamWriter(glWebFS)


                ' This header drops the ID column, so rows start with Name.
                glWebSR.WriteLine("Name,Team,Rep-G,Rep-AB,Rep-R,Rep-H,Rep-2B,Rep-3B,Rep-HR,Rep-RBI,Rep-SB,Rep-CS,Rep-BB,Rep-SO,Rep-BA,Rep-OBP,Rep-SLG,Rep-TB,Rep-SH,Rep-SF,Rep-IBB,Rep-HBP,Rep-GDP,Rep-OPS,Rep-PA,Rep-Outs,Rep-RC,Rep-RC/G,Rep-SB%,Act-G,Act-AB,Act-R,Act-H,Act-2B,Act-3B,Act-HR,Act-RBI,Act-SB,Act-CS,Act-BB,Act-SO,Act-IBB,Act-HBP,Act-SH,Act-SF,Act-GIDP,Act-PA,Act-AVG,Act-OBP,Act-SLG,Act-TB,Act-RC,Act-SB%,Act-OPS")

                ' Team index 0 is skipped. The same idx indexes glTeamsDB, glTStatsB and the name
                ' helpers, so these collections must line up by team.
                For idx = 1 To glTeamsDB.Count - 1
                    With glTeamsDB(idx)
                        Dim n1 As String = fGetNameT(idx, False) & ","
                        Dim tname As String = fGetSNameT(idx, False)
                        n1 = n1 & tname

                        For k = 3 To 29
                            n1 = n1 & ","
                            Select Case k
                                Case 15 To 17, 24
                                    n1 = n1 & Format(glTStatsB(idx).Data(k, n, z), "#.000")
                                Case 27 To 28
                                    n1 = n1 & Format(glTStatsB(idx).Data(k, n, z), "0.00")
                                Case 29
                                    n1 = n1 & Format(glTStatsB(idx).Data(k, n, z), "#00%")
                                Case Else
                                    n1 = n1 & Format(glTStatsB(idx).Data(k, n, z), "")
                            End Select
                        Next

                        For k = 1 To 25
                            n1 = n1 & ","

                            Select Case k
                                Case 19 To 21, 25
                                    n1 = n1 & Format(glTeamsDB(idx).Real_B(k), "#.000")
                                Case 23
                                    n1 = n1 & Format(glTeamsDB(idx).Real_B(k), "0.00")
                                Case 24
                                    n1 = n1 & Format(glTeamsDB(idx).Real_B(k), "#00%")
                                Case Else
                                    n1 = n1 & Format(glTeamsDB(idx).Real_B(k), "")
                            End Select
                        Next

                        glWebSR.WriteLine(n1)

                    End With
                Next


                glWebSR.Close()
                glWebFS.Close()
                glWebSR.Dispose()
                glWebFS.Dispose()
            Next
        Next
        '----------------------------

        '----------------------------
        For z = 0 To glConfDB.Count - 1
            ' Pitching splits use _vRHB and _vLHB for n = 1 and 2. Otherwise the file naming
            ' matches the batting families.
            For n = 0 To 2

                key = "_IND_Pitching"

                Select Case z
                    Case 1, 2
                        key = key & "_" & Trim(glConfDB(z).sName)
                End Select
                Select Case n
                    Case 1
                        key = key & "_vRHB"
                    Case 2
                        key = key & "_vLHB"
                End Select

                glWebFS = New FileStream(glUserPath & "csv\" & glYear & "\" & Trim(glYear) & key & ".csv", FileMode.Create, FileAccess.Write, FileShare.None)
                glWebSR = New System.IO.StreamWriter(glWebFS)

                Dim str As String = ","

                For k = 3 To 28
                    str = str & ",Rep"
                Next
                For k = 1 To 29
                    str = str & ",Act"
                Next

                ' The 26 Rep columns match Data entries 3 to 28, and the 29 Act columns match
                ' Real_S entries 1 to 29.
                glWebSR.WriteLine("ID,Name,Team,Rep-W,Rep-L,Rep-G,Rep-GS,Rep-GF,Rep-CG,Rep-SHO,Rep-SV,Rep-IP,Rep-H,Rep-R,Rep-ER,Rep-HR,Rep-BB,Rep-IBB,Rep-SO,Rep-HBP,Rep-WP,Rep-BFP,Rep-ERA,Rep-WHIP,Rep-GDP,Rep-BLK,Rep-K/BB,Rep-K/9,Rep-IP/G,Act-W,Act-L,Act-G,Act-GS,Act-CG,Act-SHO,Act-SV,Act-IP,Act-H,Act-ER,Act-HR,Act-BB,Act-SO,Act-IBB,Act-WP,Act-HBP,Act-BK,Act-BFP,Act-GF,Act-R,Act-SH,Act-SF,Act-GIDP,Act-ERA,Act-WHIP,Act-GR,Act-K/BB,Act-K/9,Act-IP/G")

                Dim idx As Integer
                For idx = 1 To glPStatsP.Count - 1
                    With glPStatsP(idx)
                        Dim id As Integer = CInt(.Data(1, 0, 0))
                        Dim n1 As String = Trim(glUIDDB(id).UID) & "," & Trim(glUIDDB(id).cName) & " " & Trim(glUIDDB(id).sName) & ","
                        Dim tname As String = ""
                        Dim batid As Integer = 0
                        Dim teamid As Integer = 0

                        ' Teams come from the pitcher slots in TeamPT and are joined with '-'
                        ' exactly as in the batting file.
                        For k = 0 To 5
                            teamid = glUIDDB(id).TeamPT(k)
                            If teamid > 0 Then
                                If tname = "" Then
                                    tname = fGetSNameT(teamid, False)
                                Else
                                    tname = tname & "-" & fGetSNameT(teamid, False)
                                End If
                            End If
                        Next

                        ' Here batid holds a pitcher record index into glPitchersDB. It is the
                        ' last positive ReverseID_PID, or the result of fFindPitcherByUID when no
                        ' slot is set.
                        For k = 0 To 5
                            If glUIDDB(id).ReverseID_PID(k) > 0 Then
                                batid = glUIDDB(id).ReverseID_PID(k)
                            End If
                        Next

                        If batid = 0 Then batid = fFindPitcherByUID(id)

                        n1 = n1 & tname

                        For z1 = 3 To 28
                            n1 = n1 & ","

                            ' Entry 11 (IP by header position) is divided by three for output, so
                            ' 31 becomes 10.333… and is written 10.3 under '#.0'. Entries 22, 23
                            ' and 26 to 28 (ERA, WHIP, K/BB, K/9, IP/G) get two decimals.
                            Select Case z1
                                Case 22, 23, 26 To 28, 30 '0.0000 or float
                                    n1 = n1 & Format(.Data(z1, n, z), "#0.00")
                                Case 11
                                    n1 = n1 & Format(.Data(z1, n, z) / 3, "#.0")
                                Case Else
                                    n1 = n1 & Format(.Data(z1, n, z), "")
                            End Select

                        Next

                        For k = 1 To 29
                            n1 = n1 & ","

                            ' Act entry 8 (IP) is divided by three like Rep entry 11. Because '#'
                            ' suppresses the leading zero, a value of 2 becomes .7. Entries 24, 25
                            ' and 27 to 29 get two decimals.
                            Select Case k
                                Case 24, 25, 27 To 29 '0.0000 or float
                                    n1 = n1 & Format(glPitchersDB(batid).Stats.Real_S(k), "#0.00")
                                Case 8
                                    n1 = n1 & Format(glPitchersDB(batid).Stats.Real_S(k) / 3, "#.0")
                                Case Else
                                    n1 = n1 & Format(glPitchersDB(batid).Stats.Real_S(k), "")
                            End Select
                        Next

                        glWebSR.WriteLine(n1)
                    End With
                Next

                glWebSR.Close()
                glWebFS.Close()
                glWebSR.Dispose()
                glWebFS.Dispose()
            Next
        Next

        '----------------------------

        For z = 0 To glConfDB.Count - 1
            ' Player-by-team pitching mirrors player-by-team batting: the team comes from Data(2,
            ' 0, 0), the pitcher record from the slot whose ReverseID_PT matches it, and the Act
            ' figures from Real_T.
            For n = 0 To 2

                key = "_IND_Team_Pitching"

                Select Case z
                    Case 1, 2
                        key = key & "_" & Trim(glConfDB(z).sName)
                End Select
                Select Case n
                    Case 1
                        key = key & "_vRHB"
                    Case 2
                        key = key & "_vLHB"
                End Select

                glWebFS = New FileStream(glUserPath & "csv\" & glYear & "\" & Trim(glYear) & key & ".csv", FileMode.Create, FileAccess.Write, FileShare.None)
                glWebSR = New System.IO.StreamWriter(glWebFS)

                Dim str As String = ","
                For k = 3 To 28
                    str = str & ",Rep"
                Next
                For k = 1 To 29
                    str = str & ",Act"
                Next

                glWebSR.WriteLine("ID,Name,Team,Rep-W,Rep-L,Rep-G,Rep-GS,Rep-GF,Rep-CG,Rep-SHO,Rep-SV,Rep-IP,Rep-H,Rep-R,Rep-ER,Rep-HR,Rep-BB,Rep-IBB,Rep-SO,Rep-HBP,Rep-WP,Rep-BFP,Rep-ERA,Rep-WHIP,Rep-GDP,Rep-BLK,Rep-K/BB,Rep-K/9,Rep-IP/G,Act-W,Act-L,Act-G,Act-GS,Act-CG,Act-SHO,Act-SV,Act-IP,Act-H,Act-ER,Act-HR,Act-BB,Act-SO,Act-IBB,Act-WP,Act-HBP,Act-BK,Act-BFP,Act-GF,Act-R,Act-SH,Act-SF,Act-GIDP,Act-ERA,Act-WHIP,Act-GR,Act-K/BB,Act-K/9,Act-IP/G")

                Dim idx As Integer
                For idx = 1 To glPTStatsP.Count - 1
                    With glPTStatsP(idx)
                        Dim id As Integer = CInt(.Data(1, 0, 0))
                        Dim n1 As String = Trim(glUIDDB(id).UID) & "," & Trim(glUIDDB(id).cName) & " " & Trim(glUIDDB(id).sName) & ","
                        Dim tname As String = fGetSNameT(CInt(.Data(2, 0, 0)), False)
                        Dim batid As Integer = 0
                        n1 = n1 & tname

                        For k = 0 To 5
                            If glUIDDB(id).ReverseID_PT(k) = .Data(2, 0, 0) Then
                                batid = glUIDDB(id).ReverseID_PID(k)
                            End If
                        Next

                        If batid = 0 Then batid = fFindPitcherByUID(id)


                        For k = 3 To 28
                            n1 = n1 & ","

                            Select Case k
                                Case 22, 23, 26 To 28, 30 '0.0000 or float
                                    ' '0.00' writes the same text as the '#0.00' used in the
                                    ' individual file; for example, 3.5 is written 3.50.
                                    n1 = n1 & Format(.Data(k, n, z), "0.00")
                                Case 11
                                    n1 = n1 & Format(.Data(k, n, z) / 3, "#.0")
                                Case Else
                                    n1 = n1 & Format(.Data(k, n, z), "")
                            End Select
                        Next k

                        For k = 1 To 29
                            n1 = n1 & ","

                            ' In this file the Act ratio columns use three decimals with no
                            ' leading zero, so 3.5 is written 3.500 and 0.95 is written .950.
                            Select Case k
                                Case 24, 25, 27 To 29
                                    n1 = n1 & Format(glPitchersDB(batid).Stats.Real_T(k), "#.000")
                                Case 8
                                    n1 = n1 & Format(glPitchersDB(batid).Stats.Real_T(k) / 3, "#.0")
                                Case Else
                                    n1 = n1 & Format(glPitchersDB(batid).Stats.Real_T(k), "")
                            End Select
                        Next k

                        glWebSR.WriteLine(n1)

                    End With
                Next idx


                glWebSR.Close()
                glWebFS.Close()
                glWebSR.Dispose()
                glWebFS.Dispose()
            Next
        Next

        ' Team pitching writes one row per team from index 1. Rep figures come from glTStatsP and
        ' Act figures from the team's Real_P array, with the column formats of the individual
        ' pitching file.
        For z = 0 To glConfDB.Count - 1
            For n = 0 To 2

                key = "_Team_Pitching"

                Select Case z
                    Case 1, 2
                        key = key & "_" & Trim(glConfDB(z).sName)
                End Select

                Select Case n
                    Case 1
                        key = key & "_vRHB"
                    Case 2
                        key = key & "_vLHB"
                End Select

                glWebFS = New FileStream(glUserPath & "csv\" & glYear & "\" & Trim(glYear) & key & ".csv", FileMode.Create, FileAccess.Write, FileShare.None)
                glWebSR = New System.IO.StreamWriter(glWebFS)

                Dim str As String = ","
                For k = 3 To 28
                    str = str & ",Rep"
                Next
                For k = 1 To 29
                    str = str & ",Act"
                Next

                glWebSR.WriteLine("Name,Team,Rep-W,Rep-L,Rep-G,Rep-GS,Rep-GF,Rep-CG,Rep-SHO,Rep-SV,Rep-IP,Rep-H,Rep-R,Rep-ER,Rep-HR,Rep-BB,Rep-IBB,Rep-SO,Rep-HBP,Rep-WP,Rep-BFP,Rep-ERA,Rep-WHIP,Rep-GDP,Rep-BLK,Rep-K/BB,Rep-K/9,Rep-IP/G,Act-W,Act-L,Act-G,Act-GS,Act-CG,Act-SHO,Act-SV,Act-IP,Act-H,Act-ER,Act-HR,Act-BB,Act-SO,Act-IBB,Act-WP,Act-HBP,Act-BK,Act-BFP,Act-GF,Act-R,Act-SH,Act-SF,Act-GIDP,Act-ERA,Act-WHIP,Act-GR,Act-K/BB,Act-K/9,Act-IP/G")

                For idx = 1 To glTeamsDB.Count - 1

                    Dim n1 As String = fGetNameT(idx, False) & ","
                    Dim tname As String = fGetSNameT(idx, False)
                    n1 = n1 & tname

                    For k = 3 To 28
                        n1 = n1 & ","

                        Select Case k
                            Case 22, 23, 26 To 28, 30 '0.0000 or float
                                n1 = n1 & Format(glTStatsP(idx).Data(k, n, z), "#0.00")
                            Case 11
                                n1 = n1 & Format(glTStatsP(idx).Data(k, n, z) / 3, "#.0")
                            Case Else
                                n1 = n1 & Format(glTStatsP(idx).Data(k, n, z), "")
                        End Select
                    Next

                    For k = 1 To 29
                        n1 = n1 & ","
                        Select Case k
                            Case 24, 25, 27 To 29 '0.0000 or float
                                n1 = n1 & Format(glTeamsDB(idx).Real_P(k), "#0.00")
                            Case 8
                                n1 = n1 & Format((glTeamsDB(idx).Real_P(k)) / 3, "#.0")
                            Case Else
                                n1 = n1 & Format(glTeamsDB(idx).Real_P(k), "")
                        End Select
                    Next
                    glWebSR.WriteLine(n1)

                Next

                glWebSR.Close()
                glWebFS.Close()
                glWebSR.Dispose()
                glWebFS.Dispose()
            Next
        Next

        '----------------------------

        For z = 0 To glConfDB.Count - 1

            ' Fielding data has no handedness split, so one file is written per conference index
            ' only, using the same conference suffix rule.
            key = "_IND_Fielding"

            Select Case z
                Case 1, 2
                    key = key & "_" & Trim(glConfDB(z).sName)
            End Select

            glWebFS = New FileStream(glUserPath & "csv\" & glYear & "\" & Trim(glYear) & key & ".csv", FileMode.Create, FileAccess.Write, FileShare.None)
            glWebSR = New System.IO.StreamWriter(glWebFS)



            Dim str As String = ",,"
            For k = 4 To 17
                str = str & ",Rep"
            Next
            For k = 1 To 14
                str = str & ",Act"
            Next

            ' The 15 Rep columns match Data entries 4 to 18, and the 14 Act columns match RealF_S
            ' entries 1 to 14 at the row's position.
            glWebSR.WriteLine("ID,Name,Team,POS,Rep-G,Rep-PO,Rep-A,Rep-E,Rep-DP,Rep-FP,Rep-GS,Rep-Inn,Rep-RFg,Rep-RF9,Rep-PB,Rep-TC,Rep-SB,Rep-CS,Rep-POF,Act-G,Act-INN,Act-PO,Act-A,Act-E,Act-DP,Act-PB,Act-FP,Act-RFg,Act-RF9,Act-GS,Act-WP,Act-SB,Act-CS")

            Dim idx As Integer
            For idx = 1 To glPStatsF.Count - 1
                With glPStatsF(idx)
                    ' Fielding Data is two-dimensional, indexed by entry and then conference. At
                    ' conference 0, entry 1 holds the glUIDDB index and entry 3 holds the position
                    ' number.
                    Dim id As Integer = CInt(.Data(1, 0))
                    Dim pos As Integer = CInt(.Data(3, 0))

                    Dim n1 As String = ""
                    Dim tname As String = ""
                    Dim batid As Integer = 0
                    Dim teamid As Integer = 0

                    ' Only positions 1 to 9 produce a row. An entry with any other position is
                    ' skipped and writes nothing.
                    If pos > 0 And pos < 10 Then

                        n1 = Trim(glUIDDB(id).UID) & "," & Trim(glUIDDB(id).cName) & " " & Trim(glUIDDB(id).sName) & ","
                        tname = ""

                        ' Teams come from TeamFT for this position only, so the Team cell lists
                        ' the teams for which the player has a positive team id at that position.
                        For k = 0 To 5
                            teamid = glUIDDB(id).TeamFT(k, pos)
                            If teamid > 0 Then
                                If tname = "" Then
                                    tname = fGetSNameT(teamid, False)
                                Else
                                    tname = tname & "-" & fGetSNameT(teamid, False)
                                End If
                            End If
                        Next

                        ' The batter record is chosen the same way as in the individual batting
                        ' file, from the last positive ReverseID_BID, and falls back to
                        ' fFindBatterByUID.
                        For k = 0 To 5
                            If glUIDDB(id).ReverseID_BID(k) > 0 Then
                                batid = glUIDDB(id).ReverseID_BID(k)
                            End If
                        Next
                        If batid = 0 Then batid = fFindBatterByUID(id)


                        n1 = n1 & tname & "," & fGetFieldPosShort(pos, False)

                        For z1 = 4 To 18
                            n1 = n1 & ","
                            ' Entry 9 (FP) gets three decimals with no leading zero, so 0.985 is
                            ' written .985.
                            Select Case z1
                                Case 9
                                    n1 = n1 & Format(.Data(z1, z), "#.000")
                                Case 11
                                    ' The Inn column is built from Data entry 25, not entry 11.
                                    ' That count is split into whole thirds and a remainder, so 20
                                    ' is written 6.2 and 27 is written 9.0.
                                    Dim pp As Integer = Int(.Data(25, z) / 3)
                                    Dim pb As Integer = .Data(25, z) Mod 3
                                    n1 = n1 & Format(pp, "") & "." & Format(pb, "")
                                Case 12, 13
                                    ' Both range factors are recomputed through CalcRFg and
                                    ' CalcRF9 and stored back into this glPStatsF entry,
                                    ' overwriting Data 12 and 13, so the stored values stay
                                    ' changed after the export. Because this runs at both z1 = 12
                                    ' and z1 = 13, each column is written from a value computed in
                                    ' the same pass.
                                    .Data(12, z) = CalcRFg(glPStatsF(idx), z)
                                    .Data(13, z) = CalcRF9(glPStatsF(idx), z)
                                    n1 = n1 & Format(.Data(z1, z), "#0.00")
                                Case Else
                                    n1 = n1 & Format(.Data(z1, z), "")
                            End Select
                        Next

                        For k = 1 To 14
                            n1 = n1 & ","

                            ' Act fielding columns come from RealF_S at the row's position. Entry
                            ' 8 (FP) gets three decimals, and 9 and 10 (RFg, RF9) get two.
                            Select Case k
                                Case 8
                                    n1 = n1 & Format(glBattersDB(batid).Stats.RealF_S(k, pos), "#.000")
                                Case 9, 10 '0.0000 or float
                                    n1 = n1 & Format(glBattersDB(batid).Stats.RealF_S(k, pos), "#0.00")
                                Case Else
                                    n1 = n1 & Format(glBattersDB(batid).Stats.RealF_S(k, pos), "")
                            End Select
                        Next

                        glWebSR.WriteLine(n1)

                    End If
                End With
            Next idx


            glWebSR.Close()
            glWebFS.Close()
            glWebSR.Dispose()
            glWebFS.Dispose()
        Next
        '------------------------

        For z = 0 To glConfDB.Count - 1

            ' Player-by-team fielding takes the team id from Data(2, 0) and the batter record from
            ' the slot whose ReverseID_BT matches it. Act figures come from RealF_T instead of
            ' RealF_S. Range factors are recomputed and stored into glPTStatsF the same way as in
            ' the individual file.
            key = "_IND_Team_Fielding"

            Select Case z
                Case 1, 2
                    key = key & "_" & Trim(glConfDB(z).sName)
            End Select

            glWebFS = New FileStream(glUserPath & "csv\" & glYear & "\" & Trim(glYear) & key & ".csv", FileMode.Create, FileAccess.Write, FileShare.None)
            glWebSR = New System.IO.StreamWriter(glWebFS)



            Dim str As String = ",,"
            For k = 4 To 17
                str = str & ",Rep"
            Next
            For k = 1 To 14
                str = str & ",Act"
            Next

            glWebSR.WriteLine("ID,Name,Team,POS,Rep-G,Rep-PO,Rep-A,Rep-E,Rep-DP,Rep-FP,Rep-GS,Rep-Inn,Rep-RFg,Rep-RF9,Rep-PB,Rep-TC,Rep-SB,Rep-CS,Rep-POF,Act-G,Act-INN,Act-PO,Act-A,Act-E,Act-DP,Act-PB,Act-FP,Act-RFg,Act-RF9,Act-GS,Act-WP,Act-SB,Act-CS")

            Dim idx As Integer
            For idx = 1 To glPTStatsF.Count - 1
                With glPTStatsF(idx)
                    Dim id As Integer = CInt(.Data(1, 0))
                    Dim pos As Integer = CInt(.Data(3, 0))

                    Dim n1 As String = ""
                    Dim tname As String = ""
                    Dim batid As Integer = 0

                    If pos > 0 And pos < 10 Then

                        n1 = Trim(glUIDDB(id).UID) & "," & Trim(glUIDDB(id).cName) & " " & Trim(glUIDDB(id).sName) & ","
                        tname = fGetSNameT(CInt(.Data(2, 0)), False)

                        For k = 0 To 5
                            If glUIDDB(id).ReverseID_BT(k) = .Data(2, 0) Then
                                batid = glUIDDB(id).ReverseID_BID(k)
                            End If
                        Next

                        If batid = 0 Then batid = fFindBatterByUID(id)



                        n1 = n1 & tname & "," & fGetFieldPosShort(pos, False)

                        For z1 = 4 To 18
                            n1 = n1 & ","

                            Select Case z1
                                Case 9
                                    n1 = n1 & Format(.Data(z1, z), "#.000")
                                Case 11
                                    Dim pp As Integer = Int(.Data(25, z) / 3)
                                    Dim pb As Integer = .Data(25, z) Mod 3
                                    n1 = n1 & Format(pp, "") & "." & Format(pb, "")
                                Case 12, 13
                                    .Data(12, z) = CalcRFg(glPTStatsF(idx), z)
                                    .Data(13, z) = CalcRF9(glPTStatsF(idx), z)
                                    n1 = n1 & Format(.Data(z1, z), "#0.00")
                                Case Else
                                    n1 = n1 & Format(.Data(z1, z), "")
                            End Select
                        Next

                        For k = 1 To 14
                            n1 = n1 & ","

                            Select Case k
                                Case 8
                                    n1 = n1 & Format(glBattersDB(batid).Stats.RealF_T(k, pos), "#.000")
                                Case 9, 10 '0.0000 or float
                                    n1 = n1 & Format(glBattersDB(batid).Stats.RealF_T(k, pos), "#0.00")
                                Case Else
                                    n1 = n1 & Format(glBattersDB(batid).Stats.RealF_T(k, pos), "")
                            End Select
                        Next

                        glWebSR.WriteLine(n1)

                    End If
                End With
            Next idx


            glWebSR.Close()
            glWebFS.Close()
            glWebSR.Dispose()
            glWebFS.Dispose()
        Next

        '------------------------


        For z = 0 To glConfDB.Count - 1


            ' Team fielding writes nine rows per team, one for each position 1 to 9, whether or
            ' not anything was recorded there.
            key = "_Team_Fielding"

            Select Case z
                Case 1, 2
                    key = key & "_" & Trim(glConfDB(z).sName)
            End Select

            glWebFS = New FileStream(glUserPath & "csv\" & glYear & "\" & Trim(glYear) & key & ".csv", FileMode.Create, FileAccess.Write, FileShare.None)
            glWebSR = New System.IO.StreamWriter(glWebFS)



            Dim str As String = ",,"
            For k = 4 To 17
                str = str & ",Rep"
            Next
            For k = 1 To 14
                str = str & ",Act"
            Next


            ' There is no ID column here; rows start with the full team name, then the short name
            ' and the position.
            glWebSR.WriteLine("Name,Team,POS,Rep-G,Rep-PO,Rep-A,Rep-E,Rep-DP,Rep-FP,Rep-GS,Rep-Inn,Rep-RFg,Rep-RF9,Rep-PB,Rep-TC,Rep-SB,Rep-CS,Rep-POF,Act-G,Act-INN,Act-PO,Act-A,Act-E,Act-DP,Act-PB,Act-FP,Act-RFg,Act-RF9,Act-GS,Act-WP,Act-SB,Act-CS")

            For idx = 1 To glTeamsDB.Count - 1
                For m = 1 To 9
                    Dim n1 As String = fGetNameT(idx, False) & ","
                    Dim tname As String = fGetSNameT(idx, False)
                    n1 = n1 & tname & "," & fGetFieldPosShort(m, False)

                    ' glTStatsF's Data is indexed by entry, conference and position. Unlike the
                    ' player files, the Inn column is Data entry 11 written as is, and the range
                    ' factors are written as stored rather than recomputed.
                    For k = 4 To 18
                        n1 = n1 & ","
                        Select Case k
                            Case 9
                                n1 = n1 & Format(glTStatsF(idx).Data(k, z, m), "#.000")
                            Case 12, 13
                                n1 = n1 & Format(glTStatsF(idx).Data(k, z, m), "#0.00")
                            Case Else
                                n1 = n1 & Format(glTStatsF(idx).Data(k, z, m), "")
                        End Select
                    Next

                    For k = 1 To 14
                        n1 = n1 & ","
                        Select Case k
                            Case 8
                                n1 = n1 & Format(glTeamsDB(idx).Real_F(k, m), "#.000")
                            Case 9, 10 '0.0000 or float
                                n1 = n1 & Format(glTeamsDB(idx).Real_F(k, m), "#0.00")
                            Case Else
                                n1 = n1 & Format(glTeamsDB(idx).Real_F(k, m), "")
                        End Select
                    Next

                    glWebSR.WriteLine(n1)
                Next

            Next

            ' Closed per conference before the loop reopens the shared fields for the next file.
            glWebSR.Close()
            glWebFS.Close()
            glWebSR.Dispose()
            glWebFS.Dispose()
        Next
        '-------------------

    End Sub

#End Region


End Module
