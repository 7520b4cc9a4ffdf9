Imports System.Windows.Controls
Imports System.Windows

Module Engine_Subs_New

    Public Sub MakeNewSubs(Optional ByVal NoOpt As Boolean = False)

        Dim to_BatSlot As Integer
        Dim to_BatID As Integer
        Dim to_POS As Integer
        Dim to_NewID As Integer
        Dim from_POS As Integer
        Dim Would43 As Boolean
        Dim PitchChanged As Boolean
        Dim old_Pitcher As Integer
        Dim PitchUp As Integer

        ' Only the fielding team's substitutions are recorded and applied by this routine.
        Dim fT As Integer = 1 - glGame(glData.RTSGame).Bat
        PitchUp = glGame(glData.RTSGame).Team(fT).PitcherUp
        ' PitchUp is reused: first it holds a PitchStats slot, then the roster ID of the pitcher
        ' up on entry.
        PitchUp = glGA(glData.RTSGame).Team(fT).PitchStats(PitchUp).ID
        Dim Old_PitchUp As Integer = glGame(glData.RTSGame).glTeam(fT).PitchRoster(PitchUp).UID

        glGame(glData.RTSGame).Team(fT).NeedSub = False

        '' Pitcher
        If glSub.OldPitcher = 0 Then glSub.OldPitcher = 0

        ' glSub.OldPitcher of 0 means no pitcher was chosen. A record is written only when a
        ' different roster ID was picked.
        If glSub.OldPitcher <> PitchUp And glSub.OldPitcher > 0 Then
            ' Old_PitchUp now holds the UID of glSub.OldPitcher, and the DH loop below matches
            ' against it.
            Old_PitchUp = glGame(glData.RTSGame).glTeam(fT).PitchRoster(glSub.OldPitcher).UID
            With glGame(glData.RTSGame).Team(fT)
                ' Every field is padded to two digits with Right, so values must stay in 0-99 or
                ' they lose leading digits. For example, inning 7, IDs 12 and 3 and slot 9 give
                ' "3007120309".
                .Subs &= "30"
                .Subs &= Right("00" & Format(glGA(glData.RTSGame).inn_2020, ""), 2)
                .Subs &= Right("00" & Format(PitchUp, ""), 2)
                .Subs &= Right("00" & Format(glSub.OldPitcher, ""), 2)
                .Subs &= Right("00" & Format(glSub.PitcherSlot, ""), 2)
            End With
            With glGame(glData.RTSGame).ThisPBP
                .Subs(fT) &= "30"
                .Subs(fT) &= Right("00" & Format(glGA(glData.RTSGame).inn_2020, ""), 2)
                .Subs(fT) &= Right("00" & Format(PitchUp, ""), 2)
                .Subs(fT) &= Right("00" & Format(glSub.OldPitcher, ""), 2)
                .Subs(fT) &= Right("00" & Format(glSub.PitcherSlot, ""), 2)
                ' Each record written here appends one "0" to SubPosted, keeping its length equal
                ' to the number of records.
                glGame(glData.RTSGame).Team(fT).SubPosted &= "0"
                PitchChanged = True
            End With
        End If

        If glSub.NeedDHSwitch Then
            ' For each spot whose target field is 10, the BatStats entry whose roster UID matches
            ' Old_PitchUp is placed into glSub.Lineup.
            For iField = 1 To 9
                If glSub.Field(iField) = 10 Then
                    ' Match by UID...
                    For fB = 1 To glGA(glData.RTSGame).Team(fT).BatStats.Count - 1
                        If glGame(glData.RTSGame).glTeam(fT).BatRoster(glGA(glData.RTSGame).Team(fT).BatStats(fB).ID).UID = Old_PitchUp Then
                            glSub.Lineup(iField) = fB
                            Exit For
                        End If
                    Next
                End If
            Next
        End If

        '' IMPORTANT: Subs are made by looking at the target field/batting order position.
        ' For each fT_Field, verify the tfBatter is in the right position.
        ' 1. If the same position as target field, then continue.
        ' 2. If not the same as target, but this is an empty position, then there are a couple of options:
        '   a. The Lineup position might currently hold the correct fT_Batter, because sub messages are being
        '      generated as part of each loop where there is a different batter in the spot.
        '   b. The batter needs to be swapped with the current "sitter" in this position (shift).
        '          That means the below "Swap" sub messages must include the sitter.

        ' Loop through each field position, in batting order
        For iField = 1 To 9

            ' pTF = fT/fT_Field: This is the lineup slot that's being reviewed and subbed for on this loop.
            ' subSlot = this fT_field
            ' pTB = the current fT slot (batter).
            ' fTF = targetField:
            '    Note that pTF = fTF before the loop, but after specific messages are loaded for a fTF, then
            '    the player can move to another pTF on the same message, making fTF <> pTF.
            from_POS = glGA(glData.RTSGame).Team(fT).BatStats(glGame(glData.RTSGame).Team(fT).Lineup(iField)).Field.POS
            to_POS = glSub.Field(iField)

            to_BatSlot = glGame(glData.RTSGame).Team(fT).Lineup(iField)
            to_BatID = glGA(glData.RTSGame).Team(fT).BatStats(to_BatSlot).ID ' Current

            ' On fT with a position change...
            to_NewID = glSub.Lineup(iField)
            ' A different player in the spot gives a "90" record for the DH switch or a "40"
            ' record otherwise. The same player in a new field gives a "50" record.
            If to_NewID <> to_BatID Then
                ' Both Swaps and Shifts

                If to_POS = 10 And glSub.NeedDHSwitch = True Then
                    ' Switch DH with on Pitcher
                    With glGame(glData.RTSGame).Team(fT)
                        ' Fields are code, inning, new BatStats index, batting spot, and roster
                        ' ID.
                        .Subs &= "90" & Right("00" & Format(glGA(glData.RTSGame).inn_2020, ""), 2)
                        .Subs &= Right("00" & Format(to_NewID, ""), 2)
                        .Subs &= Right("00" & Format(iField, ""), 2)
                        .Subs &= Right("00" & Format(glGA(glData.RTSGame).Team(fT).BatStats(to_NewID).ID, ""), 2)
                    End With
                    glGame(glData.RTSGame).ThisPBP.Subs(fT) &= "90" & Right("00" & Format(glGA(glData.RTSGame).inn_2020, ""), 2) & Right("00" & Format(to_NewID, ""), 2) & Right("00" & Format(iField, ""), 2) & Right("00" & Format(glGA(glData.RTSGame).Team(fT).BatStats(to_NewID).ID, ""), 2)
                    glGame(glData.RTSGame).Team(fT).SubPosted &= "0"
                Else
                    With glGame(glData.RTSGame).Team(fT)
                        .Subs &= "40" & Right("00" & Format(glGA(glData.RTSGame).inn_2020, ""), 2)
                        .Subs &= Right("00" & Format(to_NewID, ""), 2)
                        .Subs &= Right("00" & Format(iField, ""), 2)
                        .Subs &= Right("00" & Format(glSub.Field(iField), ""), 2)
                    End With
                    ' In the pitcher's spot the "40" record goes only to the team's Subs. The
                    ' pitcher up on entry is marked Left, because PitcherUp has not been changed
                    ' yet at this point.
                    If iField <> glSub.PitcherSlot Then
                        glGame(glData.RTSGame).ThisPBP.Subs(fT) &= "40" & Right("00" & Format(glGA(glData.RTSGame).inn_2020, ""), 2) & Right("00" & Format(to_NewID, ""), 2) & Right("00" & Format(iField, ""), 2) & Right("00" & Format(glSub.Field(iField), ""), 2)
                    Else
                        glGA(glData.RTSGame).Team(fT).PitchStats(glGame(glData.RTSGame).Team(fT).PitcherUp).Left = True
                    End If
                    glGame(glData.RTSGame).Team(fT).SubPosted &= "0"
                End If

            Else ' Same Batter BatID

                If to_POS <> from_POS Then
                    ' Just a lineup position...
                    ' raw info doesn't require old or new positions, just batter and position
                    '   raw default assumes position, need to verify base on raw data
                    ' Even if the replay gen info again, the slot will be populated with the right value
                    'already., SO ALL YOU NEED TO WORRY ABOUT IS IF IT'S DIFF...
                    With glGame(glData.RTSGame).Team(fT)
                        .Subs &= "50"
                        .Subs &= Right("00" & Format(glGA(glData.RTSGame).inn_2020, ""), 2)
                        ' Fields are code, inning, BatStats index, target field, and roster ID.
                        .Subs &= Right("00" & Format(to_BatSlot, ""), 2)
                        .Subs &= Right("00" & Format(glSub.Field(iField), ""), 2)
                        .Subs &= Right("00" & Format(to_BatID, ""), 2)
                    End With
                    With glGame(glData.RTSGame).ThisPBP
                        .Subs(fT) &= "50"
                        .Subs(fT) &= Right("00" & Format(glGA(glData.RTSGame).inn_2020, ""), 2)
                        .Subs(fT) &= Right("00" & Format(to_BatSlot, ""), 2)
                        .Subs(fT) &= Right("00" & Format(glSub.Field(iField), ""), 2)
                        .Subs(fT) &= Right("00" & Format(to_BatID, ""), 2)
                    End With
                    glGame(glData.RTSGame).Team(fT).SubPosted &= "0"
                End If

            End If
        Next

        ' PitcherSlot must be set before MakeActualSubs applies the records for fT.
        glGame(glData.RTSGame).Team(fT).PitcherSlot = glSub.PitcherSlot
        If glSub.DHOff Then glGA(glData.RTSGame).Team(fT).DH = 0

        MakeActualSubs(fT)

        With glSeasonW

            'glUserOptions.ShowPark gets hidden in Display_Subs.LockSub(0)
            If glUserOptions.ShowPark = True Then
                ShowCorrectBallPark()
                .bdr_Lineup1.Visibility = Visibility.Collapsed
            End If


        End With

        ClearFieldSub()

        ' Quick-sub state is cleared so a later quick sub starts from zero.
        glGame(glData.RTSGame).QuickSubID = 0
        glGame(glData.RTSGame).QuickSubType = 0
        glGame(glData.RTSGame).QuickSubBatPos = 0

        DisplayScoreboard()
        DisplayLineup(0, False)
        DisplayLineup(1, False)

        Dim tV As Integer = 1
        Dim BatUID As Integer = fGetBatter(glGame(glData.RTSGame).Bat).ID
        Dim Tired As Boolean = False
        Dim bdr_Temp As Border = Nothing
        Dim BatDB As c_BattersDB = Nothing
        Dim TeamDB As c_TeamsDB = Nothing
        ' The cards are refreshed only after MakeActualSubs, so they show the new batter and
        ' pitcher.
        ShowBatCard(tV, BatUID, Tired, bdr_Temp, BatDB, TeamDB)

        tV = 1
        Dim PitchUID As Integer = fGetPitcher(1 - glGame(glData.RTSGame).Bat, -1).ID
        Dim TNote As String = fGetTiredNote()
        bdr_Temp = Nothing

        Dim PitchDB As c_PitchersDB = Nothing
        ShowPitchCard(tV, PitchUID, TNote, bdr_Temp, PitchDB, Nothing, glGame(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).PitcherUp)

        UpdateFieldAB()

        '' Update BPMatchup for new batter.
        If glSeasonW.bdr_matchup.Visibility = Visibility.Visible Then ShowBPMatchup()

        SetFieldIcons()

        SetStartOfPitchDice(False)
        UnLockSub()

        ' These snapshots are taken after the subs are applied, so they hold the players now up.
        glGame(glData.RTSGame).Subbing.OldPitcher = fGetPitcherUID()
        glGame(glData.RTSGame).Subbing.OldBatter = fGetBatterUID()

        '' glUserOptions.ShowPark gets hidden in Display_Subs.LockSub(0)
        If glUserOptions.ShowPark = True Then
            glSeasonW.bdr_Lineup1.Visibility = Visibility.Collapsed
            ShowCorrectBallPark()
        Else
            ' When the park is not shown, both ballpark cards are hidden and the lineup panel is
            ' shown instead.
            glSeasonW.bdr_BallparkCard.Visibility = Visibility.Collapsed
            glSeasonW.bdr_BallparkCard2D6.Visibility = Visibility.Collapsed
            glSeasonW.bdr_Lineup1.Visibility = Visibility.Visible
        End If

        SetInField()

        If Would43 = True And glInternet.Connected = False Then
            '' Check for Reliefpitcher Option
            CheckPitcherOption()
        End If

        If PitchChanged = True Then
        End If

        '' Messes up the option list, so just do it inside...and optional....
        If PitchChanged = True And glInternet.Connected = False Then
            ReliefPitcherOptionNew()
        End If


    End Sub

End Module
