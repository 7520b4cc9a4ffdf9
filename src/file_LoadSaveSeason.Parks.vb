Imports System.Collections.ObjectModel

Partial Module file_LoadSaveSeason
    ''' <summary>
    ''' When bLoad is True, reads the season's Parks.xml, links teams and games to the park database
    ''' (adding unmatched parks) and saves BallParks.XML. When False, writes the season's linked
    ''' parks to Parks.xml.
    ''' </summary>
    Sub LSParks(ByVal bLoad As Boolean)
        Dim sMainDir As String = glUserPath & "seasons\" & Trim(glYear) & "\"

        Dim NewParks As New ObservableCollection(Of c_BallParkDB)
        If bLoad = True Then
            'Load the parks for this historical season from the season's Parks.xml file.
            LSxml(NewParks, sMainDir & "Parks.xml", True)

            'Fix certain known bugs.
            For iPark = 0 To NewParks.Count - 1
                ' Periods are removed before any of the name comparisons below, so the names they
                ' test contain no periods.
                NewParks(iPark).PName(0) = Replace(NewParks(iPark).PName(0), ".", "")
                If NewParks(iPark).PName(0) = "Municipal Stadium" Then
                    If NewParks(iPark).City = "Kansas City" Then
                        ' MatchPark trims names before comparing them, so the leading space does
                        ' not affect matching.
                        NewParks(iPark).PName(0) = " KC Municipal Stadium"
                    End If
                End If
                'SCR 1985 season.
                If NewParks(iPark).Year = "1985" Then
                    ' MatchPark applies the same spelling fix to the park database, so both sides
                    ' compare equal.
                    If NewParks(iPark).PName(0) = "Exhibitiion Stadium" Then
                        NewParks(iPark).PName(0) = "Exhibition Stadium"
                    End If
                End If
                'SCR 1986 season.
                If NewParks(iPark).PName(0) = "Parc Jarry" Then NewParks(iPark).PName(0) = "Jarry Park"
                If NewParks(iPark).PName(0) = "Three Rivers Stadium" Then
                    Select Case NewParks(iPark).Year
                        ' Changing Year changes matching, because MatchPark only compares parks of
                        ' the same year. This 1966 park is matched against 1972 entries in the
                        ' park database.
                        Case 1966 : NewParks(iPark).Year = 1972
                    End Select
                End If
                If NewParks(iPark).PName(0) = "San Diego Stadium" Then
                    Select Case NewParks(iPark).Year
                        ' As above, this 1967 park is matched against 1972 entries.
                        Case 1967 : NewParks(iPark).Year = 1972
                    End Select
                End If

                If NewParks(iPark).PName(0) = "Atlanta Stadium" Then
                    Select Case NewParks(iPark).Year
                        Case 1984 : NewParks(iPark).PName(0) = "Fulton County Stadium"
                    End Select
                End If
                If NewParks(iPark).PName(0) = "Royals Stadium" Then
                    Select Case NewParks(iPark).Year
                        Case 1970 : NewParks(iPark).PName(0) = "KC Municipal Stadium"
                    End Select
                End If
                If NewParks(iPark).PName(0) = "Oakland County Coliseum" Then
                    Select Case NewParks(iPark).Year
                        Case 1970, 1974 : NewParks(iPark).PName(0) = "Oakland Coliseum"
                    End Select
                End If
                If NewParks(iPark).PName(0) = "Atlanta County Stadium" Then
                    Select Case NewParks(iPark).Year
                        Case 1975 : NewParks(iPark).PName(0) = "Atlanta Stadium"
                        Case 1985 : NewParks(iPark).PName(0) = "Fulton County Stadium"
                    End Select
                End If
                ' Runs after the "Atlanta County Stadium" block, so the 1985 and Atlanta-Fulton
                ' names both end up as Fulton County Stadium.
                If NewParks(iPark).PName(0) = "Atlanta-Fulton County Stadium" Then NewParks(iPark).PName(0) = "Fulton County Stadium"

                If NewParks(iPark).PName(0) = "Crosley Field" Then
                    Select Case NewParks(iPark).Year
                        Case 1956
                            ' These values are set before matching, so MatchPark compares
                            ' Col6L(1), Col6R(2) and Col6R(6) against the corrected numbers.
                            NewParks(iPark).Col6L(1) = 9 : NewParks(iPark).Col6L(2) = 10 : NewParks(iPark).Col6L(3) = 10 : NewParks(iPark).Col6L(4) = 10
                            NewParks(iPark).Col6L(5) = 11 : NewParks(iPark).Col6L(6) = 11
                            NewParks(iPark).Col6R(1) = 10 : NewParks(iPark).Col6R(2) = 10 : NewParks(iPark).Col6R(3) = 9 : NewParks(iPark).Col6R(4) = 8
                            NewParks(iPark).Col6R(5) = 8 : NewParks(iPark).Col6R(6) = 7
                    End Select
                End If
                If NewParks(iPark).PName(0) = "Connie Mack Stadium" Then
                    Select Case NewParks(iPark).Year
                        Case 1956
                            NewParks(iPark).Col6L(1) = 6 : NewParks(iPark).Col6L(2) = 6 : NewParks(iPark).Col6L(3) = 6 : NewParks(iPark).Col6L(4) = 7
                            NewParks(iPark).Col6L(5) = 7 : NewParks(iPark).Col6L(6) = 8
                            NewParks(iPark).Col6R(1) = 11 : NewParks(iPark).Col6R(2) = 11 : NewParks(iPark).Col6R(3) = 10 : NewParks(iPark).Col6R(4) = 8
                            NewParks(iPark).Col6R(5) = 8 : NewParks(iPark).Col6R(6) = 7
                    End Select
                End If
                If NewParks(iPark).PName(0) = "Globe Life Park in Arlington" Then
                    NewParks(iPark).PName(0) = "Globe Life Park"
                End If
                If NewParks(iPark).PName(0) = "West Side Park" Then NewParks(iPark).PName(0) = "West Side Grounds"
                ' This must stay after the "Parc Jarry" rename above, so a 1978 park saved under
                ' either name ends up as Olympic Stadium.
                If NewParks(iPark).PName(0) = "Jarry Park" And NewParks(iPark).Year = 1978 Then NewParks(iPark).PName(0) = "Olympic Stadium"
                ' This runs after the 1970/1974 "Oakland County Coliseum" check above, so a park
                ' renamed here keeps this name for every year.
                If NewParks(iPark).PName(0) = "Oakland-Alameda County Coliseum" Then NewParks(iPark).PName(0) = "Oakland County Coliseum"

                If NewParks(iPark).PName(0) = "Royals Stadium" Then
                    Select Case NewParks(iPark).Year
                        Case 1970 : NewParks(iPark).PName(0) = "KC Municipal Stadium"
                        Case 1990
                            NewParks(iPark).Col6RNew(1) = 33 : NewParks(iPark).Col6RNew(2) = 51 : NewParks(iPark).Col6RNew(3) = 61 : NewParks(iPark).Col6RNew(4) = 64
                            NewParks(iPark).Col6RNew(5) = 65 : NewParks(iPark).Col6RNew(6) = 66
                    End Select
                End If
                'Steinbrenner Field non-dome 2025
                If NewParks(iPark).PName(0) = "Steinbrenner Field" Then
                    Select Case NewParks(iPark).Year
                        Case 2025 'Temp version of Steinbrenner Field was not a dome.
                            NewParks(iPark).Dome = False
                    End Select
                End If

            Next

            'Merge the Parks.xml parks with the Schedule/Team Parks, adding new parks to the park database.

            'Add the season's parks.
            For iTeam As Integer = 1 To glTeamsDB.Count - 1
                If iTeam = glTeamsDB.Count - 1 Then iTeam = iTeam
                If glTeamsDB(iTeam).Name = "Kansas City" Then iTeam = iTeam
                ' MatchPark returns 0 when nothing matches. Its search starts at 1, so 0 is never
                ' a real match and is safe to use as the "add new park" signal.
                glTeamsDB(iTeam).Park = MatchPark(NewParks(iTeam))
                If glTeamsDB(iTeam).Park = 0 Then
                    glParkDB.Add(NewParks(iTeam))
                    glTeamsDB(iTeam).Park = glParkDB.Count - 1
                End If
                'Fix the teamparkfix field bug from the original code.
                If glParkDB(glTeamsDB(iTeam).Park).Col2New(1) <> 0 Then
                    ' Any park that has Col2New data is forced to D26 = True.
                    If Not glParkDB(glTeamsDB(iTeam).Park).D26 Then glParkDB(glTeamsDB(iTeam).Park).D26 = True
                End If
                'Replace the New fields with the old fields if they're not there.  Needed for new seasons which might not have the New fields present.
                If glParkDB(glTeamsDB(iTeam).Park).Col2New(1) = 0 Then
                    ' A Col2New(1) of zero means the New dice are missing. They are copied from
                    ' the season file only when the database lacks them and the file has them.
                    ' Existing New data is never overwritten.
                    If NewParks(iTeam).Col2New(1) <> 0 Then
                        For iDice As Integer = 1 To 6
                            glParkDB(glTeamsDB(iTeam).Park).Col2New(iDice) = NewParks(iTeam).Col2New(iDice)
                            glParkDB(glTeamsDB(iTeam).Park).Col3New(iDice) = NewParks(iTeam).Col3New(iDice)
                            glParkDB(glTeamsDB(iTeam).Park).Col6LNew(iDice) = NewParks(iTeam).Col6LNew(iDice)
                            glParkDB(glTeamsDB(iTeam).Park).Col6RNew(iDice) = NewParks(iTeam).Col6RNew(iDice)
                        Next
                    End If
                End If

            Next

            'Add parks for specific games in the season.
            Dim iParkID As Integer = glTeamsDB.Count - 1
            For iSched As Integer = 1 To glScheduleDB.Count - 1
                'Parks for individual games.
                If glScheduleDB(iSched).GamePark > 0 Then
                    ' iParkID starts at glTeamsDB.Count - 1 and is incremented before use, so the
                    ' first game park is read from the slot right after the last team park. With
                    ' 31 team entries (30 real teams), team parks are at 1..30 and the first game
                    ' park is at 31.
                    iParkID += 1
                    ' A GamePark above zero only marks that the game has its own park. Its value
                    ' is replaced here by an index into glParkDB.
                    glScheduleDB(iSched).GamePark = MatchPark(NewParks(iParkID))
                    If glScheduleDB(iSched).GamePark = 0 Then
                        glParkDB.Add(NewParks(iParkID))
                        glScheduleDB(iSched).GamePark = glParkDB.Count - 1
                    End If
                End If
            Next

            'Call XML function to save the park database.
            SetRAFTParks()
            LSxml(glParkDB, glUserPath & "Data\BallParks.XML", False)

        Else
            'Save the parks for this historical season to this season's Parks.xml file.
            'Add a dummy record because a listbox's first record is invisible when the index is 0.
            NewParks.Add(New c_BallParkDB)
            'Add the season's parks.
            For iTeam As Integer = 1 To glTeamsDB.Count - 1
                ' The dummy at index 0 puts team i's park at NewParks(i), which is the index the
                ' load branch reads with NewParks(iTeam).
                NewParks.Add(glParkDB(glTeamsDB(iTeam).Park))
            Next
            'Add parks for specific games in the season.
            For iSched As Integer = 1 To glScheduleDB.Count - 1
                'Parks for individual games.
                If glScheduleDB(iSched).GamePark > 0 Then
                    ' Game parks are appended in schedule order and loading reads them back in
                    ' that same order, so the teams and the schedule must be ordered the same
                    ' between a save and a load.
                    NewParks.Add(glParkDB(glScheduleDB(iSched).GamePark))
                End If
            Next

            SetRAFTParks()
            LSxml(NewParks, sMainDir & "Parks.xml", False)
        End If


    End Sub

    ''' <summary>
    ''' Runs two full passes (batters, then pitchers). Each pass scans every player record for every
    ''' UID, so the time grows with UIDs times records.
    ''' </summary>
    Sub ResetUIDs()
        'This Sub resets a team's reverseids to the current player UIDs.
        'If a PCR that is the PCRs for all previous seasons has been loaded
        'into the program, then the UIDs need to be modified to reflect the
        'correct UID for each player in each year, since most players will
        'have different UIDs in different years.  So UIDs that were assigned
        'to previous seasons have to be reset to reflect the current season's
        'UIDs.  This Sub does that.

        For iUID As Integer = 1 To glUIDDB.Count - 1
            'Reset the UID reverseids to zero.
            For iReverseID As Integer = 0 To 5
                ' Zero marks an empty slot. The filling loop below relies on this to find the next
                ' free slot.
                glUIDDB(iUID).ReverseID_BT(iReverseID) = 0
                glUIDDB(iUID).ReverseID_BID(iReverseID) = 0
            Next

            'Cycle through each batter in the BattersDB. The reverseID_BT is
            'the Batter's reverseID from TeamsDB (always a positive number).
            'The reverseID is NOT the same as the Team number, because the
            'order of the teams in the Database can change during the season.
            'The reverseID is tied to each team's records in TeamsDB.
            'The glUIDDB array is linked to the batting records in BattersDB
            'by having the UID number in each array match the UID stored in
            'BattersDB. For instance, glUIDDB(1) points to all records in
            'BattersDB with a UID of 1.
            'An UID is the number Retrosheet uses to identify each real MLB
            'player; however, each record in BattersDB is linked to a specific
            'team in a specific season, so there are multiple records in
            'BattersDB with the same UID number(one record for each
            'team+season the player has been on). When PlayRight imports a
            'retorsheet packet for new or existing player in a season, it
            'creates an UID number if it is a new player (the packet does not
            'contain an UID number) and assigns the UID number to that Player's
            'records in BattersDB.
            'glUIDDB() elements are linked to the Player records in BattersDB
            'and to glUIDDB() by using that Player's UID as the element # in
            'glUIDDB. For example, if a player's UID is 10, then the player's
            'record in glUIDDB(10). The records will also point to the Players
            'records in BattersDB, so the code can use the glUIDDB to get to
            'the player's BattersDB record very quickly. Each batter's
            'ReverseID_BT field is linked to his team's entry in TeamsDB.
            'The record linkage for the pitchers records is the same as for
            'the batters.

            'Reassign the reverseIDs based on the UID reverseIDs.
            'Note that this is a pain, because the UIDs are shared by both the batters and pitchers databases, and there's no
            'direct indication in the glUIDDB records if an UID is for a batter or pitcher.
            Dim bTeams As Boolean = False
            For iBatter As Integer = 1 To glBattersDB.Count - 1
                If glBattersDB(iBatter).cName = "Jim" And glBattersDB(iBatter).sName = "Brewer" Then iBatter = iBatter
                ' Records are matched on both UID and Year, so the same UID in another season is
                ' not linked.
                If glBattersDB(iBatter).UIDS = glUIDDB(iUID).UID And glBattersDB(iBatter).Year = glUIDDB(iUID).Year Then
                    ' There are only six slots per UID. Once all six are filled, further matching
                    ' records for that UID and year are not stored.
                    For iReverseID As Integer = 0 To 5
                        'Assign the UID record to this team.
                        If glUIDDB(iUID).ReverseID_BT(iReverseID) = 0 Then
                            ' Team can be negative, so the stored reverse ID is always
                            ' non-negative.
                            glUIDDB(iUID).ReverseID_BT(iReverseID) = Math.Abs(glBattersDB(iBatter).Team)
                            glUIDDB(iUID).ReverseID_BID(iReverseID) = iBatter
                            bTeams = True
                            Exit For
                        End If
                    Next
                End If
            Next

            If Not bTeams Then bTeams = bTeams

        Next

        For iUID As Integer = 1 To glUIDDB.Count - 1
            'Reset the UID reverseids to zero.
            For iReverseID As Integer = 0 To 5
                glUIDDB(iUID).ReverseID_PT(iReverseID) = 0
                glUIDDB(iUID).ReverseID_PID(iReverseID) = 0
            Next

            For iPitcher As Integer = 1 To glPitchersDB.Count - 1
                ' The pitchers use the same slot rules as the batters, kept in the separate PT/PID
                ' arrays.
                If glPitchersDB(iPitcher).UIDS = glUIDDB(iUID).UID And glPitchersDB(iPitcher).Year = glUIDDB(iUID).Year Then
                    For iReverseID As Integer = 0 To 5
                        'Assign the UID record to this team.
                        If glUIDDB(iUID).ReverseID_PT(iReverseID) = 0 Then
                            glUIDDB(iUID).ReverseID_PT(iReverseID) = Math.Abs(glPitchersDB(iPitcher).Team)
                            glUIDDB(iUID).ReverseID_PID(iReverseID) = iPitcher
                            Exit For
                        End If
                    Next
                End If
            Next
        Next

    End Sub

    ''' <summary>
    ''' Copies p1's dice columns and foul values into the first park in the park database with the
    ''' same year, name and city. This overwrites the database values, so the later matching in
    ''' MatchPark compares equal on these fields.
    ''' </summary>
    Sub Fix1941(p1 As c_BallParkDB)
        'Replaces the stupid knothole dimensions with more realistic dimensions
        For iNewPark As Integer = 1 To glParkDB.Count - 1
            If p1.Year = glParkDB(iNewPark).Year Then
                If Trim(p1.PName(0)) = Trim(glParkDB(iNewPark).PName(0)) Then
                    If Trim(p1.City) = Trim(glParkDB(iNewPark).City) Then
                        Dim bMatch As Boolean = True
                        ' For Sportsman's Park, Col3(5) must also match. If it differs, nothing is
                        ' copied.
                        If Trim(p1.PName(0)) = "Sportsman's Park" Then
                            If p1.Col3(5) <> glParkDB(iNewPark).Col3(5) Then
                                bMatch = False
                            End If
                        End If
                        If bMatch Then
                            For iDice As Integer = 1 To 6
                                glParkDB(iNewPark).Col2(iDice) = p1.Col2(iDice)
                                glParkDB(iNewPark).Col3(iDice) = p1.Col3(iDice)
                                glParkDB(iNewPark).Col6L(iDice) = p1.Col6L(iDice)
                                glParkDB(iNewPark).Col6R(iDice) = p1.Col6R(iDice)
                                glParkDB(iNewPark).Col2New(iDice) = p1.Col2New(iDice)
                                glParkDB(iNewPark).Col3New(iDice) = p1.Col3New(iDice)
                                glParkDB(iNewPark).Col6LNew(iDice) = p1.Col6LNew(iDice)
                                glParkDB(iNewPark).Col6RNew(iDice) = p1.Col6RNew(iDice)
                            Next
                            glParkDB(iNewPark).FoulNew = p1.FoulNew
                            glParkDB(iNewPark).Foul = p1.Foul
                        End If
                        ' The search stops at the first year/name/city match, even when the
                        ' Sportsman's Park check blocked the copy.
                        Exit For
                    End If
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Returns the index in the park database of the first park matching P1, or 0 if none matches.
    ''' A 1941 P1 first overwrites its matching database park through Fix1941.
    ''' </summary>
    Function MatchPark(P1 As c_BallParkDB) As Integer
        'Find the park in the park database (glParkDB) to match a park loaded
        'from a season's Parks.xml file.

        Dim iPark As Integer = 0 'iPark number to return

        '1941 Park fix
        If P1.Year = 1941 Then Fix1941(P1)


        '1985 season.
        For jPark As Integer = 1 To glParkDB.Count - 1
            ' The database is corrected on every call, so its 1985 name matches the corrected name
            ' from the season file.
            If glParkDB(jPark).Year = "1985" Then
                If glParkDB(jPark).PName(0) = "Exhibitiion Stadium" Then
                    glParkDB(jPark).PName(0) = "Exhibition Stadium"
                End If
            End If
        Next

        For iNewPark As Integer = 1 To glParkDB.Count - 1
            'Match the year, then the park to speed things up.
            If P1.Year = glParkDB(iNewPark).Year Then
                If Trim(P1.PName(0)) = Trim(glParkDB(iNewPark).PName(0)) Then
                    If Trim(P1.City) = Trim(glParkDB(iNewPark).City) Then
                        'Match to the park for a year in which there were two parks with the same name and city.
                        If glParkDB(iNewPark).PName(0) = "Candlestick Park" And glParkDB(iNewPark).Year = 1968 Then
                            ' For these two name/year pairs, the first year, name and city match
                            ' is taken without comparing dice or foul values.
                            iPark = iNewPark
                            Exit For
                        End If
                        If glParkDB(iNewPark).PName(0) = "Busch Stadium" And glParkDB(iNewPark).Year = 1969 Then
                            iPark = iNewPark
                            Exit For
                        End If

                        'For most parks, we need to match the foul line and at least the 1b and 3b lines, or
                        'the park will be considered a different park.
                        'We use the old, normal dice instead of the new hit & run dice because the versions of the
                        'Season .EXE in 1996 & earlier did not have the new H&R dice, and parks could change between
                        'various years when the new H&R dice came out.
                        'Until 1996, new, game-specific parks were not created for the Schedule. Instead, each year
                        'got only one new, generic park, and all the parks for a year linked to that park regardless
                        'of the city. So I need to match the foul line difference between a park saved in Schedule.xml
                        'and the same park saved in glParkDB.Xml in order to make sure that a park gets correctly
                        'matched and linked to the right teams.
                        If P1.Foul = glParkDB(iNewPark).Foul Then
                            ' Only Foul and a few dice entries are compared: Col2(1), Col2(6),
                            ' Col3(1), Col3(6), Col6L(1), Col6R(2) and Col6R(6). Parks that differ
                            ' only in other entries are treated as the same park.
                            If P1.Col2(1) = glParkDB(iNewPark).Col2(1) Then
                                If P1.Col2(6) = glParkDB(iNewPark).Col2(6) Then
                                    If P1.Col3(1) = glParkDB(iNewPark).Col3(1) Then
                                        If P1.Col3(6) = glParkDB(iNewPark).Col3(6) Then
                                            If P1.Col6L(1) = glParkDB(iNewPark).Col6L(1) Then
                                                If P1.Col6R(2) = glParkDB(iNewPark).Col6R(2) Then
                                                    If P1.Col6R(6) = glParkDB(iNewPark).Col6R(6) Then
                                                        If P1.D26 = P1.D26 Then
                                                            iPark = iNewPark
                                                            Exit For
                                                        End If
                                                    End If
                                                End If
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        Next
        ' Stays 0 when no park matched, because the loop never checks index 0.
        Return iPark
    End Function
End Module
