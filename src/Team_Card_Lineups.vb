''' <summary>
''' Writes one lineup text file per team, choosing a starter for each fielding position and then a
''' batting-order slot for each starter, from per-player game counts in glBattersDB. For each team,
''' three passes (iO 0 to 2) run the same selection and append to the same nine slot strings, so
''' every slot line carries three blocks side by side. Within a pass the data moves from tLU (by
''' UID) to sLU (by position) to sPLU (by batting slot), with fIsBatterOnTeam dropping players
''' judged gone from the team. A header line with the record, division and managers precedes the
''' slot lines.
''' </summary>
Module Team_Card_Lineups
    Public Sub TeamCardLineup()
        CreateDir(glUserPath & "Team_Card_LU")
        ' Teams, batters and UIDs are all walked from index 1, so entry 0 of each collection is
        ' never treated as a real record.
        For iT As Integer = 1 To glTeamsDB.Count - 1
            ' sL(p) holds the output line for batting slot p; it is reset per team and grows
            ' across all three passes.
            Dim sL(9) As String
            Dim sFS As System.IO.FileStream
            Dim sW As System.IO.StreamWriter
            Dim sOut As String
            Dim sMgr As String
            For iO As Integer = 0 To 2
                ' sLU rows are fielding positions 1 to 9: column 0 gets the preferred batting
                ' slot, 1 the chosen UID, 2 his games at the position, 3 the position code written
                ' out (1 to 9, or 10 once the DH replaces row 1).
                Dim sLU(9, 3) As Integer, s As Integer
                For s = 1 To 9
                    sLU(s, 3) = s
                Next

                Dim tLU(, ) As Integer
                ' tLU is indexed by UID, so several batter records of one player on this team add
                ' into one row; columns 1 to 9 are games per position, 10 the best count, 0 the
                ' position holding it, 11 marks a UID seen on this team.
                ReDim tLU(glUIDDB.Count - 1, 11)
                For b As Integer = 1 To glBattersDB.Count - 1
                    If fIsBatterOnTeam(b) Then
                        If glBattersDB(b).Team = iT Then
                            For ip As Integer = 1 To 9
                                tLU(glBattersDB(b).UID, 11) = 1
                                tLU(glBattersDB(b).UID, ip) += glBattersDB(b).Stats.LineupG(ip, iO)
                            Next
                        End If
                    End If
                Next

                For w As Integer = 1 To glUIDDB.Count - 1
                    If tLU(w, 11) = 1 Then
                        For n As Integer = 1 To 9
                            ' Strict comparison keeps the lowest position on a tie; a player with
                            ' no games anywhere keeps position 0 and count 0.
                            If tLU(w, n) > tLU(w, 10) Then
                                tLU(w, 10) = tLU(w, n)
                                tLU(w, 0) = n
                            End If
                        Next
                    End If
                Next

                For w As Integer = 1 To glUIDDB.Count - 1
                    If tLU(w, 11) = 1 Then
                        ' Each player competes only at his main position and the highest count
                        ' wins it; ties go to the lower UID, seen first. A position-0 player's
                        ' count of 0 never beats row 0's 0, so row 0 stays empty.
                        If tLU(w, 10) > sLU(tLU(w, 0), 2) Then
                            sLU(tLU(w, 0), 1) = w
                            sLU(tLU(w, 0), 2) = tLU(w, 10)
                        End If
                    End If
                Next

                Dim bP() As Boolean
                ' bP flags UIDs already starting so the DH search skips them; an empty position
                ' flags UID 0.
                ReDim bP(glUIDDB.Count - 1)
                For n As Integer = 1 To 9
                    bP(sLU(n, 1)) = True
                Next

                Dim bDH As Boolean = False
                ' With DH option 1 the team's own flag decides; any other value defers to the
                ' conference setting.
                Select Case glSeasonOptions.DH
                    Case 1
                        'All teams use DH
                        If glTeamsDB(iT).DH = 1 Then
                            bDH = True
                        End If
                    Case Else
                        'Alternate Leagues Use DH
                        If glConfDB(glTeamsDB(iT).Conf).DH > 0 Then
                            bDH = True
                        End If
                End Select
                If bDH = True Then
                    ' Relabeling row 1 as code 10 makes it print as DH; the loop then puts in the
                    ' unused batter with the most games at index 10, who must beat the count
                    ' already stored in row 1.
                    sLU(1, 3) = 10
                    For iT1 As Integer = 1 To glBattersDB.Count - 1
                        If glBattersDB(iT1).Team = iT And Not bP(glBattersDB(iT1).UID) Then
                            If fIsBatterOnTeam(iT1) Then
                                Dim iBatUID As Integer = glBattersDB(iT1).UID
                                Dim iBatG As Integer = glBattersDB(iT1).Stats.LineupG(10, iO)
                                If iBatG > sLU(1, 2) Then
                                    sLU(1, 2) = iBatG
                                    sLU(1, 1) = iBatUID
                                End If
                            End If
                        End If
                    Next
                End If
                Dim iB1 As Integer = 0
                For n1 As Integer = 1 To 9
                    If sLU(n1, 1) > 0 Then
                        Dim tLU1(9) As Integer
                        Dim iM As Integer
                        iB1 = 0
                        For p As Integer = 1 To glBattersDB.Count - 1
                            ' The first batter record for this UID on this team supplies the
                            ' batting-slot counts.
                            If glBattersDB(p).UID = sLU(n1, 1) And glBattersDB(p).Team = iT Then
                                iB1 = p
                                Exit For
                            End If
                        Next
                        For p As Integer = 1 To 9
                            tLU1(p) += glBattersDB(iB1).Stats.Lineup(p, iO)
                        Next
                        iM = 0
                        ' The preferred slot is the one with most games batted there, lowest slot
                        ' on a tie; a player with no slot games keeps 0.
                        For p As Integer = 1 To 9
                            If tLU1(p) > iM Then
                                iM = tLU1(p)
                                sLU(n1, 0) = p
                            End If
                        Next
                    End If
                Next

                ' sPLU rows are batting slots: column 0 UID, 1 position code, 2 marks a player
                ' placed in his own preferred slot, 3 that preferred slot, 5 his games in it.
                Dim sPLU(9, 5) As Integer
                For iP As Integer = 1 To 9
                    Dim iP1 As Integer = sLU(iP, 0)
                    iB1 = 0
                    For p As Integer = 1 To glBattersDB.Count - 1
                        If glBattersDB(p).UID = sLU(iP, 1) And glBattersDB(p).Team = iT Then
                            iB1 = p
                            Exit For
                        End If
                    Next
                    If iB1 > 0 Then
                        ' When two starters prefer the same slot, the one with more games there
                        ' takes it, equal counts keeping the earlier row; e.g. C with 40 games
                        ' batting 2nd and SS with 55 gives slot 2 to SS, and C waits for the
                        ' fill-in pass.
                        If glBattersDB(iB1).Stats.Lineup(iP1, iO) > (sPLU(iP1, 5)) Then
                            sPLU(iP1, 0) = sLU(iP, 1)
                            sPLU(iP1, 1) = sLU(iP, 3)
                            sPLU(iP1, 3) = sLU(iP, 0)
                            sPLU(iP1, 5) = glBattersDB(iB1).Stats.Lineup(iP1, iO)

                        End If
                    End If
                Next

                ' Players placed here are removed from sLU so the fill-in pass sees only unplaced
                ' starters.
                For p As Integer = 1 To 9
                    For e As Integer = 1 To 9
                        If sLU(p, 1) = sPLU(e, 0) Then
                            sLU(p, 1) = 0
                        End If
                    Next
                Next

                For p As Integer = 1 To 9
                    If sPLU(p, 0) > 0 Then sPLU(p, 2) = 1
                Next

                ' Each still-empty slot, in order 1 to 9, takes the unplaced starter with most
                ' games in that exact slot; >= starting from 0 means later rows win ties and even
                ' a player with no games there is taken, so slots fill while starters remain.
                For p As Integer = 1 To 9
                    If sPLU(p, 0) = 0 Then
                        Dim iLastGOF As Integer = 0
                        Dim iLastG As Integer = 0
                        For e As Integer = 1 To 9
                            If sLU(e, 1) > 0 Then
                                'bat was not used already
                                iB1 = 0
                                For p1 As Integer = 1 To glBattersDB.Count - 1
                                    If glBattersDB(p1).UID = sLU(e, 1) And glBattersDB(p1).Team = iT Then
                                        iB1 = p1
                                        Exit For
                                    End If
                                Next
                                If glBattersDB(iB1).Stats.Lineup(p, iO) >= iLastGOF Then
                                    iLastGOF = glBattersDB(iB1).Stats.Lineup(p, iO)
                                    iLastG = e
                                End If
                            End If
                        Next
                        If iLastG > 0 Then
                            sPLU(p, 0) = sLU(iLastG, 1)
                            sPLU(p, 1) = sLU(iLastG, 3)
                            sPLU(p, 3) = sLU(iLastG, 0)
                            ' Clearing the UID stops one player from filling two slots.
                            sLU(iLastG, 1) = 0
                        End If
                    End If
                Next

                For p As Integer = 1 To 9
                    If sPLU(p, 0) = 0 Then
                        ' Fourteen commas match the fourteen fields of a filled slot, keeping the
                        ' three pass blocks aligned.
                        sL(p) += ",,,,,,,,,,,,,,"
                    Else
                        ' The two-character code is picked by position code; e.g. code 10 reads
                        ' from character 19 and gives DH, code 1 gives P after trimming.
                        sL(p) += Trim(Mid("P C 1B2B3BSSLFCFRFDH", 1 + ((sPLU(p, 1) - 1) * 2), 2)) & ","
                        sL(p) += glUIDDB(sPLU(p, 0)).sName & ","
                        iB1 = 0
                        For x As Integer = 1 To glBattersDB.Count - 1
                            If glBattersDB(x).UID = sPLU(p, 0) And glBattersDB(x).Team = iT Then
                                iB1 = x
                                Exit For
                            End If
                        Next
                        ' Fields after the name: games at the position, games in this slot,
                        ' preferred slot (prefixed T when won in the first pass), then games in
                        ' each slot 1 to 9.
                        sL(p) += CStr(glBattersDB(iB1).Stats.LineupG(sPLU(p, 1), iO)) & ","
                        sL(p) += CStr(glBattersDB(iB1).Stats.Lineup(p, iO)) & ","
                        If sPLU(p, 2) = 1 Then
                            sL(p) += "T" & Format(sPLU(p, 3), "") & ","
                        Else
                            sL(p) += Format(sPLU(p, 3), "") & ","
                        End If
                        For n As Integer = 1 To 9
                            sL(p) += CStr(glBattersDB(iB1).Stats.Lineup(n, iO)) & ","
                        Next
                    End If
                Next
            Next
            ' FileMode.Create replaces any earlier file for the same year and team name.
            sFS = New System.IO.FileStream(glUserPath & "Team_Card_LU\" & CStr(glTeamsDB(iT).Year) & "_" & glTeamsDB(iT).Name & ".txt", System.IO.FileMode.Create)
            sW = New System.IO.StreamWriter(sFS)
            sOut = ""
            sOut += CStr(glTeamsDB(iT).W) & "," & CStr(glTeamsDB(iT).l) & "," & glTeamsDB(iT).DivString
            sMgr = glTeamsDB(iT).Manager(1)
            ' Records per manager appear only when a second manager exists: with two, the second
            ' follows a line feed inside the header; with three, all are joined by "# ". A third
            ' manager without a second is not shown.
            If glTeamsDB(iT).Manager(2) <> "" Then
                If glTeamsDB(iT).Manager(3) = "" Then
                    sMgr += " (" & CStr(glTeamsDB(iT).ManagerW(1)) & "-" & CStr(glTeamsDB(iT).ManagerL(1)) & ")"
                    sMgr += vbLf & glTeamsDB(iT).Manager(2) & " (" & CStr(glTeamsDB(iT).ManagerW(2)) & "-" & CStr(glTeamsDB(iT).ManagerL(2)) & ")"
                Else
                    sMgr += " (" & CStr(glTeamsDB(iT).ManagerW(1)) & "-" & CStr(glTeamsDB(iT).ManagerL(1)) & ")"
                    sMgr += "# " & glTeamsDB(iT).Manager(2) & " (" & CStr(glTeamsDB(iT).ManagerW(2)) & "-" & CStr(glTeamsDB(iT).ManagerL(2)) & ")"
                    sMgr += "# " & glTeamsDB(iT).Manager(3) & " (" & CStr(glTeamsDB(iT).ManagerW(3)) & "-" & CStr(glTeamsDB(iT).ManagerL(3)) & ")"
                End If
            End If
            sOut += "," & sMgr
            sW.WriteLine(sOut)
            For iP As Integer = 1 To 9
                sW.WriteLine(sL(iP))
            Next
            sW.Close()
            sFS.Close()
        Next
        ' Shown once, after every team's file is written.
        MsgBox("Done")
    End Sub
End Module
