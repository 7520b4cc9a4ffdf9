''' <summary>
''' Fills defensive holes for the team in the field and chooses designated hitters. AutoSubDefV2
''' flags open positions and lineup slots held by players who are not fielding. It then fills them
''' in passes: non-fielding lineup players rated at the open spot, a shift of a current fielder
''' through fChangePos, unused roster players from fGetBestFielder, and finally any non-fielder
''' left. FindDH and fGetBestDH handle the DH slot, choosing a replacement by weighted random draw.
''' Every change is appended to both the team's Subs string and the current play-by-play's Subs for
''' that team before Game_Subs.MakeActualSubs is called.
''' </summary>
Module AI_DefSub
    ''' <summary>
    ''' Works on the side not at bat. A pass clears the flags it satisfies, and the method returns
    ''' as soon as both flag strings are back to all zeros, so later passes only see what earlier
    ''' ones could not fill.
    ''' </summary>
    Public Sub AutoSubDefV2()
        '91-1-4

        Dim sPosList As String = "0000000000"
        ' A "1" at index p of sPosList means position p needs a fielder; it has ten characters so
        ' that position 10 (the DH) can be flagged, although the filling passes walk positions
        ' only up to 9. A "1" at index s of sFieldSubList means lineup slot s holds someone who
        ' must be placed or replaced.
        Dim sFieldSubList As String = "000000000"

        ' 1 - Bat selects the team not at bat, whose defence is being set.
        Dim sTeam As Integer = 1 - glGame(glData.RTSGame).Bat

        Dim sID As Integer
        Dim sPos As Integer
        Dim sSub As Integer
        Dim sLowest As Integer
        Dim sSlot As Integer
        ' Paired candidate lists built below: sBench(k) is the BatStats index of a lineup player
        ' not fielding, and sSubSlot(k) is his lineup slot. Entries start at 1, index 0 of
        ' sSubSlot is reused later as scratch, and a used candidate is zeroed rather than removed.
        Dim sBench(0) As Integer
        Dim sSubSlot(0) As Integer
        ReDim sBench(0)
        ReDim sSubSlot(0)
        Dim sBestFielder As Integer
        Dim sIP As Integer
        Dim sPitcher As Integer

        Dim i As Integer
        Dim j As Integer
        Dim hc As Integer

        Dim StartPos As Integer


        ' With AICancel set, lineup slot 1 is skipped in the flagging pass and position 1 in the
        ' position passes.
        StartPos = 1
        If glData.AICancel = True Then
            StartPos = 2
        End If

        Dim ResetDH As Boolean
        ' FindDH(True) sets the DH-slot player's POS to 0 directly, so running this loop first
        ' keeps that slot from being flagged below as a non-fielder.
        For i = 1 To 9
            sID = glGame(glData.RTSGame).Team(sTeam).Lineup(i)
            sPos = glGA(glData.RTSGame).Team(sTeam).BatStats(sID).Field.POS
            ResetDH = False
            ' A POS above 10 marks a lineup player with no fielding role; when he is in the DH
            ' slot, FindDH(True) records him at position 10.
            If sPos > 10 Then
                If glGame(glData.RTSGame).Team(sTeam).DHSlot = i Then
                    'Pinch hit for the DH
                    FindDH(True, sTeam)
                End If
            End If
            ' Ejected and injured are tested separately, so a DH who is both triggers
            ' FindDH(False) twice.
            If glGA(glData.RTSGame).Team(sTeam).BatStats(sID).Ejected = True Then
                If glGame(glData.RTSGame).Team(sTeam).DHSlot = i Then
                    FindDH(False, sTeam)
                End If
            End If
            If glGA(glData.RTSGame).Team(sTeam).BatStats(sID).Injured = True Then
                If glGame(glData.RTSGame).Team(sTeam).DHSlot = i Then
                    FindDH(False, sTeam)
                End If
            End If
        Next i

        ' Flags slots whose occupant cannot stay as he is: a non-fielder (POS above 10), or an
        ' ejected or injured player, whose position 1 to 10 is also flagged open.
        For sSlot = StartPos To 9
            sID = glGame(glData.RTSGame).Team(sTeam).Lineup(sSlot)
            sPos = glGA(glData.RTSGame).Team(sTeam).BatStats(sID).Field.POS
            If sPos > 10 Then Mid$(sFieldSubList, sSlot, 1) = "1"
            If glGA(glData.RTSGame).Team(sTeam).BatStats(sID).Ejected = True Then
                Mid$(sFieldSubList, sSlot, 1) = "1"
                If sPos < 11 And sPos > 0 Then
                    Mid$(sPosList, sPos, 1) = "1"
                End If
            End If
            If glGA(glData.RTSGame).Team(sTeam).BatStats(sID).Injured = True Then
                Mid$(sFieldSubList, sSlot, 1) = "1"
                If sPos < 11 And sPos > 0 Then
                    Mid$(sPosList, sPos, 1) = "1"
                End If
            End If
            ' A fielder whose Team.Field entry is 0 opens his position; the test stops at 9, so a
            ' DH is not checked against Field.
            If sPos < 10 And sPos > 0 Then
                If glGame(glData.RTSGame).Team(sTeam).Field(sPos) = 0 Then
                    Mid$(sPosList, sPos, 1) = "1"
                End If
            End If
        Next sSlot

        ' Positions are also checked directly, which catches an empty Field entry even when no
        ' lineup player lists that position. Example: Field(4) = 0 turns sPosList into
        ' "0001000000".
        For sSlot = StartPos To 9
            If glGame(glData.RTSGame).Team(sTeam).Field(sSlot) = 0 Then
                Mid$(sPosList, sSlot, 1) = "1"
            End If
        Next sSlot

        If Mid$(sPosList, 1, 1) = "1" Then
            sPosList = sPosList
        End If

        'Find out if there are open positions
        If sPosList = "0000000000" And sFieldSubList = "000000000" Then
            Exit Sub
        End If

        ' Gathers the lineup's non-fielders, except the one in the pitcher's batting slot, as
        ' candidates; all nine slots are scanned whatever StartPos is. Example: non-fielders in
        ' slots 3 and 7 give sBench(1..2) = their BatStats indexes and sSubSlot(1..2) = 3 and 7.
        For j = 1 To 9
            sSlot = glGame(glData.RTSGame).Team(sTeam).Lineup(j)
            If glGA(glData.RTSGame).Team(sTeam).BatStats(sSlot).Field.POS > 10 Then
                If j <> glGame(glData.RTSGame).Team(sTeam).PitcherSlot Then
                    ReDim Preserve sBench(UBound(sBench) + 1)
                    sBench(UBound(sBench)) = sSlot
                    ReDim Preserve sSubSlot(UBound(sSubSlot) + 1)
                    sSubSlot(UBound(sSubSlot)) = j
                End If
            End If
        Next j

        'Check for shifts
        For sPos = StartPos To 9
            ' First pass: put a candidate who has a positive rating at the open position there,
            ' choosing the best-rated one.
            If Mid$(sPosList, sPos, 1) = "1" Then
                sIP = 0
                sLowest = 10
                ' The direction of the rating depends on the position: at 2 and 7 to 9 a higher
                ' Def wins (search starts at 0), elsewhere a lower Def wins (search starts at 10).
                ' The tests are strict, so ties keep the earlier candidate, and at a lower-wins
                ' position a Def of 10 or more never qualifies. Example with Def 3 and 5: at 6 the
                ' 3 is chosen, at 8 the 5.
                If sPos > 6 Or sPos = 2 Then
                    sLowest = 0
                End If
                For sSlot = 1 To UBound(sBench)
                    If sBench(sSlot) > 0 Then
                        sID = glGA(glData.RTSGame).Team(sTeam).BatStats(sBench(sSlot)).id
                        If glGame(glData.RTSGame).glTeam(sTeam).BatRoster(sID).Fielding(sPos).Def > 0 Then
                            If sPos > 6 Or sPos = 2 Then
                                If glGame(glData.RTSGame).glTeam(sTeam).BatRoster(sID).Fielding(sPos).Def > sLowest Then
                                    sLowest = glGame(glData.RTSGame).glTeam(sTeam).BatRoster(sID).Fielding(sPos).Def
                                    sIP = sSlot
                                    sSub = sID
                                End If
                            Else
                                If glGame(glData.RTSGame).glTeam(sTeam).BatRoster(sID).Fielding(sPos).Def < sLowest Then
                                    sLowest = glGame(glData.RTSGame).glTeam(sTeam).BatRoster(sID).Fielding(sPos).Def
                                    sIP = sSlot
                                    sSub = sID
                                End If
                            End If
                        End If
                    End If
                Next sSlot
                ' sIP is the index of the winning candidate, or 0 when nobody is rated at this
                ' position.
                If sIP > 0 Then
                    If sBench(sIP) > glGA(glData.RTSGame).Team(sTeam).BatStats.Count - 1 Then
                        sBench(sIP) = sBench(sIP)
                    End If
                    '10-7
                    glGA(glData.RTSGame).Team(sTeam).BatStats(sBench(sIP)).Field.POS = 0


                    ' Ten-character record: "50", inning, BatStats index, position, roster id.
                    ' Right("00" & ..., 2) left-pads each number with zeros and keeps two
                    ' characters, so a number above 99 keeps only its last two digits. The same
                    ' record is then appended to the play-by-play Subs.
                    With glGame(glData.RTSGame).Team(sTeam)
                        .Subs &= "50"
                        .Subs &= Right("00" & Format(glGA(glData.RTSGame).inn_2020, ""), 2)
                        .Subs &= Right("00" & Format(sBench(sIP), ""), 2)
                        .Subs &= Right("00" & Format(sPos, ""), 2)
                        .Subs &= Right("00" & Format(glGA(glData.RTSGame).Team(sTeam).BatStats(sBench(sIP)).id, ""), 2)
                    End With

                    With glGame(glData.RTSGame).ThisPBP
                        .Subs(sTeam) &= "50"
                        .Subs(sTeam) &= Right("00" & Format(glGA(glData.RTSGame).inn_2020, ""), 2)
                        .Subs(sTeam) &= Right("00" & Format(sBench(sIP), ""), 2)
                        .Subs(sTeam) &= Right("00" & Format(sPos, ""), 2)
                        .Subs(sTeam) &= Right("00" & Format(glGA(glData.RTSGame).Team(sTeam).BatStats(sBench(sIP)).id, ""), 2)
                    End With

                    ' SubPosted gains one "0" per posted change, and MakeActualSubs runs after
                    ' each change rather than once at the end.
                    AddSubString(sTeam)
                    glGame(glData.RTSGame).Team(sTeam).SubPosted &= "0"
                    '10-8-10
                    Game_Subs.MakeActualSubs(sTeam)
                    ' Consume the candidate and clear both his position flag and his lineup-slot
                    ' flag so that later passes skip them.
                    sBench(sIP) = 0
                    Mid$(sPosList, sPos, 1) = "0"
                    Mid$(sFieldSubList, sSubSlot(sIP), 1) = "0"
                End If
            End If
        Next sPos

        If sPosList = "0000000000" And sFieldSubList = "000000000" Then
            Exit Sub
        End If

        'Newly replace positions
        For sPos = StartPos To 9
            ' Second pass: when fGetNoPinchHitters(sTeam) is below 1, the first remaining
            ' candidate is placed even if he is unrated, moving another fielder first when that
            ' helps.
            If Mid$(sPosList, sPos, 1) = "1" Then
                'Find someone to play this position
                'Determine if anyone is willing to move to this position
                If fGetNoPinchHitters(sTeam) < 1 Then
                    For sIP = 1 To UBound(sBench)
                        If sBench(sIP) > 0 Then
                            sSlot = sPos
                            ' If the candidate has no rating at the open spot, fChangePos tries to
                            ' move a current fielder who is rated there, and the candidate takes
                            ' the vacated position instead. Example: 6 is open, the candidate is
                            ' rated at 4 but not at 6, and the second baseman is rated at 6; the
                            ' second baseman moves to 6, fChangePos returns 4, and the candidate
                            ' is posted at 4.
                            If fNoPos(glGA(glData.RTSGame).Team(sTeam).BatStats(sBench(sIP)).id, sSlot) = True Then
                                '10-6
                                sPitcher = fChangePos(glGA(glData.RTSGame).Team(sTeam).BatStats(sBench(sIP)).id, sSlot)
                                If sPitcher > 9 Then
                                    sPitcher = sPitcher
                                End If
                                If sPitcher > glGA(glData.RTSGame).Team(sTeam).BatStats.Count - 1 Then
                                    sPitcher = sPitcher
                                End If
                                ' The shifted fielder now covers the original spot, so its flag is
                                ' cleared and the vacated position is flagged, to be cleared once
                                ' the candidate is posted there.
                                If sPitcher > 0 Then
                                    'Found one
                                    Mid$(sPosList, sSlot, 1) = "0"
                                    sSlot = sPitcher
                                    Mid$(sPosList, sSlot, 1) = "1"
                                End If
                            End If
                            ' Posted whether or not a shift happened; an unrated candidate with no
                            ' shift still goes to the open position.
                            glGA(glData.RTSGame).Team(sTeam).BatStats(sBench(sIP)).Field.POS = 0
                            '3-10-20
                            With glGame(glData.RTSGame).Team(sTeam)
                                .Subs &= "50"
                                .Subs &= Right("00" & Format(glGA(glData.RTSGame).inn_2020, ""), 2)
                                .Subs &= Right("00" & Format(sBench(sIP), ""), 2)
                                .Subs &= Right("00" & Format(sSlot, ""), 2)
                                .Subs &= Right("00" & Format(glGA(glData.RTSGame).Team(sTeam).BatStats(sBench(sIP)).id, ""), 2)
                            End With
                            With glGame(glData.RTSGame).ThisPBP
                                .Subs(sTeam) &= "50"
                                .Subs(sTeam) &= Right("00" & Format(glGA(glData.RTSGame).inn_2020, ""), 2)
                                .Subs(sTeam) &= Right("00" & Format(sBench(sIP), ""), 2)
                                .Subs(sTeam) &= Right("00" & Format(sSlot, ""), 2)
                                .Subs(sTeam) &= Right("00" & Format(glGA(glData.RTSGame).Team(sTeam).BatStats(sBench(sIP)).id, ""), 2)
                            End With
                            AddSubString(sTeam)
                            glGame(glData.RTSGame).Team(sTeam).SubPosted &= "0"
                            '10-8-10
                            Game_Subs.MakeActualSubs(sTeam)
                            sBench(sIP) = 0
                            Mid$(sPosList, sSlot, 1) = "0"
                            Mid$(sFieldSubList, sSubSlot(sIP), 1) = "0"
                            ' Only one candidate is tried per open position in this pass.
                            Exit For
                        End If
                    Next sIP
                End If
            End If
        Next sPos

        If sPosList = "0000000000" And sFieldSubList = "000000000" Then
            Exit Sub
        End If


        '5-18-14
        For sPos = StartPos To 9
            ' Third pass: bring an unused roster player chosen by fGetBestFielder into the first
            ' lineup slot still flagged, at the open position.
            If Mid$(sPosList, sPos, 1) = "1" Then
                '12-21-10
                sSlot = fGetBestFielder(sPos, sTeam, False)
                ' Here sID is a lineup slot number rather than a roster id, and sSubSlot(0) holds
                ' the BatStats index in that slot.
                sID = 0
                sSubSlot(0) = 0
                For i = 1 To 9
                    If Mid$(sFieldSubList, i, 1) = "1" Then
                        sID = i
                        sSubSlot(0) = glGame(glData.RTSGame).Team(sTeam).Lineup(i)
                        Exit For
                    End If
                Next i
                ' Nothing is posted unless both a roster player and a flagged slot were found.
                If sID > 0 Then
                    If sSlot > 0 Then
                        ' The "40" record holds inning, the incoming roster index, lineup slot and
                        ' position, the same field order FindDH uses.
                        With glGame(glData.RTSGame).Team(sTeam)
                            .Subs &= "40"
                            .Subs &= Right("00" & Format(glGA(glData.RTSGame).inn_2020, ""), 2)
                            .Subs &= Right("00" & Format(sSlot, ""), 2)
                            .Subs &= Right("00" & Format(sID, ""), 2)
                            .Subs &= Right("00" & Format(sPos, ""), 2)
                        End With
                        '12-14-16
                        glGame(glData.RTSGame).glTeam(sTeam).BatRoster(sSlot).InGame = True
                        ' Field(sPos) is given the BatStats index that was in the replaced slot;
                        ' with InGame set just above, fGetBestFielder and fGetBestDH skip this
                        ' roster player from now on.
                        glGame(glData.RTSGame).Team(sTeam).Field(sPos) = sSubSlot(0)
                        With glGame(glData.RTSGame).ThisPBP
                            .Subs(sTeam) &= "40"
                            .Subs(sTeam) &= Right("00" & Format(glGA(glData.RTSGame).inn_2020, ""), 2)
                            .Subs(sTeam) &= Right("00" & Format(sSlot, ""), 2)
                            .Subs(sTeam) &= Right("00" & Format(sID, ""), 2)
                            .Subs(sTeam) &= Right("00" & Format(sPos, ""), 2)
                        End With
                        AddSubString(sTeam)
                        glGame(glData.RTSGame).Team(sTeam).SubPosted &= "0"
                        '10-8-10
                        Game_Subs.MakeActualSubs(sTeam)
                        ' ReplaceDef(sPos) marks the position as changed, and ReplaceDef(0) marks
                        ' that some defensive replacement happened.
                        glGame(glData.RTSGame).Subbing.ReplaceDef(sPos) = True
                        glGame(glData.RTSGame).Subbing.ReplaceDef(0) = True
                        Mid$(sPosList, sPos, 1) = "0"
                        Mid$(sFieldSubList, sID, 1) = "0"
                    End If
                End If
            End If
        Next sPos

        'Bring in defensive replacements
        For sPos = StartPos To 9
            ' Last pass: any position still flagged takes the first remaining candidate, with no
            ' rating check.
            If Mid$(sPosList, sPos, 1) = "1" Then
                For sSlot = 1 To UBound(sBench)
                    If sBench(sSlot) > 0 Then
                        hc = sPos
                        glGA(glData.RTSGame).Team(sTeam).BatStats(sBench(sSlot)).Field.POS = 0
                        With glGame(glData.RTSGame).Team(sTeam)
                            .Subs &= "50"
                            .Subs &= Right("00" & Format(glGA(glData.RTSGame).inn_2020, ""), 2)
                            .Subs &= Right("00" & Format(sBench(sSlot), ""), 2)
                            .Subs &= Right("00" & Format(hc, ""), 2)
                            .Subs &= Right("00" & Format(glGA(glData.RTSGame).Team(sTeam).BatStats(sBench(sSlot)).id, ""), 2)
                        End With
                        With glGame(glData.RTSGame).ThisPBP
                            .Subs(sTeam) &= "50"
                            .Subs(sTeam) &= Right("00" & Format(glGA(glData.RTSGame).inn_2020, ""), 2)
                            .Subs(sTeam) &= Right("00" & Format(sBench(sSlot), ""), 2)
                            .Subs(sTeam) &= Right("00" & Format(hc, ""), 2)
                            .Subs(sTeam) &= Right("00" & Format(glGA(glData.RTSGame).Team(sTeam).BatStats(sBench(sSlot)).id, ""), 2)
                        End With
                        AddSubString(sTeam)
                        glGame(glData.RTSGame).Team(sTeam).SubPosted &= "0"
                        '10-8-10
                        Game_Subs.MakeActualSubs(sTeam)
                        sBench(sSlot) = 0
                        Mid$(sPosList, hc, 1) = "0"
                        Mid$(sFieldSubList, sSubSlot(sSlot), 1) = "0"
                        Exit For
                    End If
                Next sSlot
            End If
        Next sPos

    End Sub
    ''' <summary>
    ''' Returns the roster index of the best available player for sPos (not InGame, and not a
    ''' pitcher unless sPos is 1), or 0. When a try finds nobody, the next try searches a fallback
    ''' position from a fixed order for the original position, and the player best there is returned
    ''' for the caller to use at sPos. With sForce a single try is made; otherwise up to 20.
    ''' </summary>
    Public Function fGetBestFielder(ByVal sPos As Integer, ByVal sT As Integer, Optional ByVal sForce As Boolean = False) As Integer
        fGetBestFielder = 0

        Dim sP As Integer
        Dim sL As Integer
        Dim sCount As Integer
        Dim sPos2 As Integer
        sPos2 = sPos
        Do
            '10-6-16
            sCount = sCount + 1
            ' sL starts just beyond the range of real ratings (11 when lower wins, -1 at 2, 7, 8
            ' and 9) so that the first qualifying player replaces it.
            sL = 11
            '11-13-16
            If sPos = 2 Or sPos > 6 Then
                sL = -1
            End If

            ' Roster index 0 is never considered.
            For sP = 1 To glGame(glData.RTSGame).glTeam(sT).BatRoster.Count - 1
                If glGame(glData.RTSGame).glTeam(sT).BatRoster(sP).InGame = False Then
                    If glGame(glData.RTSGame).glTeam(sT).BatRoster(sP).Pitcher = 0 Or sPos = 1 Then
                        ' Only players rated at the position count, except on the ninth try, when
                        ' any rating is accepted.
                        If glGame(glData.RTSGame).glTeam(sT).BatRoster(sP).Fielding(sPos).Def > 0 Or sCount = 9 Then
                            '10-7-16

                            If sPos = 2 Or sPos > 6 Then
                                If glGame(glData.RTSGame).glTeam(sT).BatRoster(sP).Fielding(sPos).Def > sL Then
                                    sL = glGame(glData.RTSGame).glTeam(sT).BatRoster(sP).Fielding(sPos).Def
                                    fGetBestFielder = sP
                                End If
                            Else
                                If glGame(glData.RTSGame).glTeam(sT).BatRoster(sP).Fielding(sPos).Def < sL Then
                                    sL = glGame(glData.RTSGame).glTeam(sT).BatRoster(sP).Fielding(sPos).Def
                                    fGetBestFielder = sP
                                End If
                            End If
                        End If
                    End If
                End If
            Next sP

            ' Fallback order by original position, one digit per try: a catcher search tries 2,
            ' then 3, 6, 4, 5, 7, 8 and 9. Position 1 has no case, so the same position is
            ' searched again until the ninth try drops the rating requirement.
            If fGetBestFielder = 0 Then
                Select Case sPos2
                    Case 2
                        sPos = Val(Mid$("3645789", sCount, 1))
                    Case 3
                        sPos = Val(Mid$("4562789", sCount, 1))
                    Case 4
                        sPos = Val(Mid$("6532789", sCount, 1))
                    Case 5
                        sPos = Val(Mid$("6432789", sCount, 1))
                    Case 6
                        sPos = Val(Mid$("5432789", sCount, 1))
                    Case 7
                        sPos = Val(Mid$("8965432", sCount, 1))
                    Case 9
                        sPos = Val(Mid$("8765432", sCount, 1))
                    Case 8
                        sPos = Val(Mid$("7965432", sCount, 1))

                End Select
            End If
        Loop Until fGetBestFielder > 0 Or sCount = 20 Or (sForce = True And sCount = 1)

    End Function
    ''' <summary>
    ''' True when roster player sID on the team in the field has a Def of exactly 0 at sPos;
    ''' AutoSubDefV2 uses it to decide whether a shift is needed.
    ''' </summary>
    Public Function fNoPos(ByVal sID As Integer, ByVal sPos As Integer) As Boolean
        fNoPos = False
        If glGame(glData.RTSGame).glTeam(1 - glGame(glData.RTSGame).Bat).BatRoster(sID).Fielding(sPos).Def = 0 Then
            fNoPos = True
        End If
    End Function
    ''' <summary>
    ''' Sets up the DH slot. With sPH the player already in the slot is recorded at position 10;
    ''' otherwise fGetBestDH draws a roster player and a "40" record brings him into the DH slot,
    ''' and nothing happens when the draw returns 0.
    ''' </summary>
    Public Sub FindDH(ByVal sPH As Boolean, ByVal sTeam As Integer)

        Dim sB As Integer
        Dim sID As Integer
        Dim sP As Integer

        sB = glGame(glData.RTSGame).Team(sTeam).DHSlot
        '5-25-15
        sID = glGame(glData.RTSGame).Team(sTeam).Lineup(sB)

        If sPH = True Then

            sP = glGame(glData.RTSGame).Team(sTeam).Lineup(glGame(glData.RTSGame).Team(sTeam).DHSlot)

            ' POS is cleared before the record is written, the same step that precedes every "50"
            ' record in this module.
            glGA(glData.RTSGame).Team(sTeam).BatStats(sP).Field.POS = 0

            With glGame(glData.RTSGame).Team(sTeam)
                .Subs &= "50"
                .Subs &= Right("00" & Format(glGA(glData.RTSGame).inn_2020, ""), 2)
                .Subs &= Right("00" & Format(sP, ""), 2)
                .Subs &= Right("00" & Format(10, ""), 2)
                .Subs &= Right("00" & Format(glGA(glData.RTSGame).Team(sTeam).BatStats(sP).id, ""), 2)
            End With
            With glGame(glData.RTSGame).ThisPBP
                .Subs(sTeam) &= "50"
                .Subs(sTeam) &= Right("00" & Format(glGA(glData.RTSGame).inn_2020, ""), 2)
                .Subs(sTeam) &= Right("00" & Format(sP, ""), 2)
                .Subs(sTeam) &= Right("00" & Format(10, ""), 2)
                .Subs(sTeam) &= Right("00" & Format(glGA(glData.RTSGame).Team(sTeam).BatStats(sP).id, ""), 2)
            End With

            glGame(glData.RTSGame).Team(sTeam).SubPosted &= "0"
            '10-8-10
            Game_Subs.MakeActualSubs(sTeam)
        Else
            sP = fGetBestDH(sTeam)
            If sP = 0 Then Exit Sub

            With glGame(glData.RTSGame).Team(sTeam)
                .Subs &= "40"
                .Subs &= Right("00" & Format(glGA(glData.RTSGame).inn_2020, ""), 2)
                .Subs &= Right("00" & Format(sP, ""), 2)
                .Subs &= Right("00" & Format(sB, ""), 2)
                .Subs &= Right("00" & Format(10, ""), 2)
            End With

            ' InGame keeps later DH and fielder searches from picking this player again.
            glGame(glData.RTSGame).glTeam(sTeam).BatRoster(sP).InGame = True

            With glGame(glData.RTSGame).ThisPBP
                .Subs(sTeam) &= "40"
                .Subs(sTeam) &= Right("00" & Format(glGA(glData.RTSGame).inn_2020, ""), 2)
                .Subs(sTeam) &= Right("00" & Format(sP, ""), 2)
                .Subs(sTeam) &= Right("00" & Format(sB, ""), 2)
                .Subs(sTeam) &= Right("00" & Format(10, ""), 2)
            End With

            glGame(glData.RTSGame).Team(sTeam).SubPosted &= "0"
            '10-8-10
            Game_Subs.MakeActualSubs(sTeam)
            glGame(glData.RTSGame).Subbing.ReplaceDef(0) = True
        End If

    End Sub
    ''' <summary>
    ''' Picks a DH at random among non-pitchers not in the game, each weighted by a score times
    ''' fGetUsageFactor, and returns the roster index or 0. Scores use PH values when any unused
    ''' player has one, otherwise real statistics; if the total is still 0, Lineup(3,0) +
    ''' Lineup(4,0) is tried, then Lineup(0,0).
    ''' </summary>
    Public Function fGetBestDH(ByVal sTeam As Integer) As Integer
        fGetBestDH = 0
        Dim i As Integer
        Dim q As Integer
        Dim ub As Integer
        Dim XDH(,) As Integer
        Dim TopDH As Integer
        ' XDH rows 1 to xA hold (roster index, weight); ub rows are enough because at most one row
        ' is added per roster index.
        ub = ((glGame(glData.RTSGame).glTeam(sTeam).BatRoster.Count - 1))
        ReDim XDH(ub, 2)
        TopDH = 0

        Dim xA As Integer
        Dim vID As Integer
        Dim vG As Integer
        Dim TotalG As Integer
        Dim q1 As Single
        Dim q2 As Single
        Dim ScaleG As Single

        ' This sum only decides which branch runs; unused pitchers count toward it even though
        ' they never become candidates.
        For i = 1 To ub
            If glGame(glData.RTSGame).glTeam(sTeam).BatRoster(i).InGame = False Then
                TopDH = TopDH + glGame(glData.RTSGame).glTeam(sTeam).BatRoster(i).PH
            End If
        Next i


        If TopDH > 0 Then
            For i = 1 To ub
                If glGame(glData.RTSGame).glTeam(sTeam).BatRoster(i).InGame = False Then
                    If glGame(glData.RTSGame).glTeam(sTeam).BatRoster(i).Pitcher = 0 Then
                        TopDH = glGame(glData.RTSGame).glTeam(sTeam).BatRoster(i).PH
                        vID = glGA(glData.RTSGame).Team(sTeam).BatRosterID(i)
                        q1 = 0
                        ScaleG = glBattersDB(vID).Profile.ScaleFG(0)
                        If glBattersDB(vID).Profile.INJ(0, 0) > 0 Then
                            q1 = glGame(glData.RTSGame).glTeam(sTeam).BatRoster(i).Games / glBattersDB(vID).Profile.INJ(0, 0)
                        End If
                        If ScaleG > 0 Then
                            q1 = glGame(glData.RTSGame).glTeam(sTeam).BatRoster(i).Games / ScaleG
                        End If
                        ' When ScaleFG(0) is positive and below Games, the PH weight is scaled by
                        ' Games / ScaleFG(0). TopDH is an Integer, so the result is rounded: PH 5,
                        ' Games 30 and scale 20 give q1 = 1.5 and 7.5, stored as 8.
                        If ScaleG < glGame(glData.RTSGame).glTeam(sTeam).BatRoster(i).Games And ScaleG > 0 Then
                            TopDH = TopDH * q1
                        End If
                        ' Only positive weights make a row, so a zero TotalG means no rows were
                        ' added and the fallbacks below start from an empty table.
                        If TopDH > 0 Then
                            TopDH = TopDH * AI_PH_Selection.fGetUsageFactor(vID, False)
                            xA = xA + 1
                            XDH(xA, 1) = i
                            XDH(xA, 2) = TopDH
                            TotalG = TotalG + TopDH
                        End If
                    End If
                End If
            Next i
        Else
            '4-29-12
            For i = 1 To ub
                ' With no PH values anywhere, the weight is built from Real_T fields scaled by q1
                ' = ScalePA / Real_T(18).
                If glGame(glData.RTSGame).glTeam(sTeam).BatRoster(i).InGame = False Then
                    If glGame(glData.RTSGame).glTeam(sTeam).BatRoster(i).Pitcher = 0 Then
                        TopDH = 0
                        q1 = 1
                        vID = glGA(glData.RTSGame).Team(sTeam).BatRosterID(i)
                        If glBattersDB(vID).Stats.Real_T(18) > 0 Then
                            q1 = glBattersDB(vID).Profile.ScalePA / glBattersDB(vID).Stats.Real_T(18)
                        End If
                        If (glBattersDB(vID).Stats.Real_T(1) * q1) > 0 Then
                            ' Evaluated as ((Real_T(18) * q1) / Real_T(1)) * q1. Example:
                            ' Real_T(18) 400 and ScalePA 200 give q1 0.5; with Real_T(1) 100 and
                            ' Real_T(2) 20 this is 4 - Int(1) = 3, then 3 * 20 * 0.5 = 30.
                            TopDH = 4 - Int((glBattersDB(vID).Stats.Real_T(18) * q1) / glBattersDB(vID).Stats.Real_T(1) * q1)
                            TopDH = TopDH * glBattersDB(vID).Stats.Real_T(2) * q1
                        End If
                        ' When INJ(0,0) is positive and below Games, the weight is scaled by Games
                        ' / INJ(0,0): 30 with INJ 20 and Games 40 becomes 60.
                        If glBattersDB(vID).Profile.INJ(0, 0) < glGame(glData.RTSGame).glTeam(sTeam).BatRoster(i).Games And glBattersDB(vID).Profile.INJ(0, 0) > 0 Then
                            TopDH = (TopDH / glBattersDB(vID).Profile.INJ(0, 0)) * glGame(glData.RTSGame).glTeam(sTeam).BatRoster(i).Games
                        End If
                        If TopDH > 0 Then
                            TopDH = TopDH * AI_PH_Selection.fGetUsageFactor(vID, False)
                            xA = xA + 1
                            XDH(xA, 1) = i
                            XDH(xA, 2) = TopDH
                            TotalG = TotalG + TopDH
                        End If
                    End If
                End If
            Next i
        End If
        ' Fallback weights, reached only when no earlier row was added.
        If TotalG = 0 Then
            For i = 1 To ub
                If glGame(glData.RTSGame).glTeam(sTeam).BatRoster(i).InGame = False Then
                    If glGame(glData.RTSGame).glTeam(sTeam).BatRoster(i).Pitcher = 0 Then
                        TopDH = 0
                        q1 = 1
                        vID = glGA(glData.RTSGame).Team(sTeam).BatRosterID(i)
                        TopDH = glBattersDB(vID).Stats.Lineup(3, 0) + glBattersDB(vID).Stats.Lineup(4, 0)
                        If TopDH > 0 Then
                            TopDH = TopDH * AI_PH_Selection.fGetUsageFactor(vID, False)
                            xA = xA + 1
                            XDH(xA, 1) = i
                            XDH(xA, 2) = TopDH
                            TotalG = TotalG + TopDH
                        End If
                    End If
                End If
            Next i
        End If
        If TotalG = 0 Then
            For i = 1 To ub
                If glGame(glData.RTSGame).glTeam(sTeam).BatRoster(i).InGame = False Then
                    If glGame(glData.RTSGame).glTeam(sTeam).BatRoster(i).Pitcher = 0 Then
                        TopDH = 0
                        q1 = 1
                        vID = glGA(glData.RTSGame).Team(sTeam).BatRosterID(i)
                        TopDH = glBattersDB(vID).Stats.Lineup(0, 0)
                        If TopDH > 0 Then
                            TopDH = TopDH * AI_PH_Selection.fGetUsageFactor(vID, False)
                            xA = xA + 1
                            XDH(xA, 1) = i
                            XDH(xA, 2) = TopDH
                            TotalG = TotalG + TopDH
                        End If
                    End If
                End If
            Next i
        End If
        If TotalG = 0 Then
            TotalG = 0
        End If

        Dim Gat As Integer
        ' The walk below returns the first row whose running total reaches the draw. Weights 8 and
        ' 30 give running totals 8 and 38, so a draw of 10 selects the second row; if no row is
        ' reached, or xA is 0, q stays 0 and 0 is returned.
        Gat = fRand(TotalG)

        TotalG = 0
        For i = 1 To xA
            TotalG = TotalG + XDH(i, 2)
            If Gat <= TotalG Then
                q = XDH(i, 1)
                Exit For
            End If
        Next i

        '3-14-11
        fGetBestDH = q

    End Function
    ''' <summary>
    ''' Finds a current fielder, at a position the incoming player sID is rated at, who can move to
    ''' the open position sPos. It posts that move as a "50" record and returns the vacated
    ''' position, or 0 when no such swap exists. Position 1 is never vacated because the scan starts
    ''' at 2.
    ''' </summary>
    Public Function fChangePos(ByVal sID As Integer, ByVal sPos As Integer) As Integer
        fChangePos = 0
        Dim sTeam As Integer
        Dim sP As Integer
        Dim sL As Integer
        Dim xID As Integer
        Dim OldPos As Integer
        Dim hc As Integer

        sTeam = 1 - glGame(glData.RTSGame).Bat

        ' Exit For below leaves the lineup scan, and the check after it ends this position loop,
        ' so the first position vacated is the one returned.
        For sP = 2 To 9
            ' Only positions the incoming player is rated at (Def above 0) are worth vacating.
            If glGame(glData.RTSGame).glTeam(sTeam).BatRoster(sID).Fielding(sP).Def > 0 Then
                For sL = 1 To 9
                    xID = glGame(glData.RTSGame).Team(sTeam).Lineup(sL)
                    OldPos = glGA(glData.RTSGame).Team(sTeam).BatStats(xID).Field.POS
                    If OldPos = sP Then
                        hc = glGA(glData.RTSGame).Team(sTeam).BatStats(xID).id
                        ' The current holder must himself be rated at sPos to move there.
                        If glGame(glData.RTSGame).glTeam(sTeam).BatRoster(hc).Fielding(sPos).Def > 0 Then
                            glGA(glData.RTSGame).Team(sTeam).BatStats(xID).Field.POS = 0

                            With glGame(glData.RTSGame).Team(sTeam)
                                .Subs &= "50"
                                .Subs &= Right("00" & Format(glGA(glData.RTSGame).inn_2020, ""), 2)
                                .Subs &= Right("00" & Format(xID, ""), 2)
                                .Subs &= Right("00" & Format(sPos, ""), 2)
                                .Subs &= Right("00" & Format(glGA(glData.RTSGame).Team(sTeam).BatStats(xID).id, ""), 2)
                            End With

                            With glGame(glData.RTSGame).ThisPBP
                                .Subs(sTeam) &= "50"
                                .Subs(sTeam) &= Right("00" & Format(glGA(glData.RTSGame).inn_2020, ""), 2)
                                .Subs(sTeam) &= Right("00" & Format(xID, ""), 2)
                                .Subs(sTeam) &= Right("00" & Format(sPos, ""), 2)
                                .Subs(sTeam) &= Right("00" & Format(glGA(glData.RTSGame).Team(sTeam).BatStats(xID).id, ""), 2)
                            End With

                            glGame(glData.RTSGame).Team(sTeam).SubPosted &= "0"
                            '10-8-10
                            Game_Subs.MakeActualSubs(sTeam)
                            ' The vacated position is returned so that AutoSubDefV2 can post the
                            ' incoming player there.
                            fChangePos = OldPos
                            glGame(glData.RTSGame).Subbing.ReplaceDef(sPos) = True
                            glGame(glData.RTSGame).Subbing.ReplaceDef(0) = True
                            Exit For
                        End If
                    End If
                Next sL
            End If
            If fChangePos > 0 Then Exit For
        Next sP

    End Function

End Module
