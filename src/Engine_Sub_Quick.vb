''' <summary>
''' Runs the quick substitution clicks on the season game screen for the game at glData.RTSGame, in
''' two stages. A first click checks that a sub is allowed, stores the kind of sub as a code in
''' QuickSubType, picks a default batting slot in QuickSubBatPos and opens a selection panel. A
''' selection click then stores the chosen roster index in QuickSubID and shows that player's card.
''' Sub_Click commits by QuickSubType: the matching QuickSub_ routine edits the Team Lineup and
''' Field arrays and BatStats, writes a record through SetNewSub and applies it with MakeActualSubs.
''' ShowAfterSub zeroes the three QuickSub fields, so they only carry state between the first click
''' and the commit.
''' </summary>
Module Engine_Sub_Quick

#Region "Quick Subbing"

    ''' <summary>
    ''' Starts a PH sub for the batting side. It does nothing when the window has NoSub set or when
    ''' the batting side is on auto-sub. When connected online and this client fields, it is also
    ''' blocked, unless CanOverRide is set. On success it sets QuickSubType to 2 and opens the PH
    ''' panel with a fresh glSub.
    ''' </summary>
    Public Sub sub_PH(ByVal sender As Object, ByVal e As System.Windows.Input.MouseButtonEventArgs)
        e.Handled = True
        Dim sName As String

        If glSeasonW.NoSub Then Exit Sub

        ' AutoSub is indexed by side, so Bat picks the batting team's setting.
        Dim bAutoSub As Boolean = glGame(glData.RTSGame).AutoOptions.AutoSub(glGame(glData.RTSGame).Bat)

        'MAY NOT EVEN NEED THIS
        If glInternet.Connected Then
            If AmIFieldingTeam() = True Then bAutoSub = True
        End If

        ' This test comes after the online check, so an override also clears an auto-sub that the
        ' online check forced on.
        If glGame(glData.RTSGame).CanOverRide Then bAutoSub = False
        If bAutoSub = True Then Exit Sub

        sName = CType(e.Source, System.Windows.FrameworkElement).Name

        ' No player is chosen yet, and QuickSubID stays 0 until subPHSel stores one. Type 2 is the
        ' code that Sub_Click routes to QuickSub_PH.
        glGame(glData.RTSGame).QuickSubID = 0
        glGame(glData.RTSGame).QuickSubType = 2

        ' A new glSub discards any earlier panel state. Showing 3 is the value the DHCancel branch
        ' of Sub_Click uses to return to this panel.
        glSub = New c_Sub
        glSub.Showing = 3

        ShowSubPH()

    End Sub

    ''' <summary>
    ''' Starts a PR sub for a runner of the batting side. The last character of the clicked
    ''' element's name, or of its Tag when it has no name, gives the base number.
    ''' </summary>
    Public Sub sub_PR(ByVal sender As Object, ByVal e As System.Windows.Input.MouseButtonEventArgs)
        e.Handled = True
        Dim sName As String

        If glSeasonW.NoSub Then Exit Sub

        Dim bAutoSub As Boolean = glGame(glData.RTSGame).AutoOptions.AutoSub(glGame(glData.RTSGame).Bat)
        ' Here CanOverRide is tested before the online check, so an online client that fields
        ' stays blocked even when override is set.
        If glGame(glData.RTSGame).CanOverRide Then bAutoSub = False

        'MAY NOT EVEN NEED THIS
        If glInternet.Connected Then
            If AmIFieldingTeam() = True Then bAutoSub = True
        End If

        If bAutoSub = True Then Exit Sub

        glSub = New c_Sub

        sName = CType(e.Source, System.Windows.FrameworkElement).Name

        ' Worked example: an element whose name ends in 2 gives 2 + 2 = 4. Sub_Click sends 4 to
        ' QuickSub_PR, and QuickSub_PR and fFindBaseRunner turn it back into base 2 by subtracting
        ' 2. Only the final character is read.
        If sName = "" Then
            glGame(glData.RTSGame).QuickSubType = 2 + Val(Microsoft.VisualBasic.Right(CType(e.Source, System.Windows.FrameworkElement).Tag, 1))
        Else
            glGame(glData.RTSGame).QuickSubType = 2 + Val(Microsoft.VisualBasic.Right(sName, 1))
        End If

        ' Showing 5 marks the PR panel in glSub.
        glSub.Showing = 5

        ShowSubPR()

    End Sub

    ''' <summary>
    ''' Starts a fielder sub for the fielding side (index 1 - Bat), so AutoSub is read for that
    ''' side, and online play blocks it when this client bats. After encoding the clicked field
    ''' position, it picks a default batting slot for the incoming player in QuickSubBatPos, which
    ''' subPosChanged can later replace.
    ''' </summary>
    Public Sub sub_Fielder(ByVal sender As Object, ByVal e As System.Windows.Input.MouseButtonEventArgs)
        e.Handled = True
        Dim sName As String

        If glSeasonW.NoSub Then Exit Sub

        Dim bAutoSub As Boolean = glGame(glData.RTSGame).AutoOptions.AutoSub(1 - glGame(glData.RTSGame).Bat)
        If glGame(glData.RTSGame).CanOverRide Then bAutoSub = False

        'MAY NOT EVEN NEED THIS
        If glInternet.Connected Then
            If AmIBattingTeam() = True Then bAutoSub = True
        End If

        If bAutoSub = True Then Exit Sub

        glSub = New c_Sub
        glSub.Showing = 4

        Dim I As Integer
        Dim iBatter As Integer

        sName = CType(e.Source, System.Windows.FrameworkElement).Name

        ' QuickSubType is 6 plus the position digit, so a name ending in 6 gives 12. QuickSubType
        ' - 6 recovers position 6 throughout this module.
        If sName = "" Then
            glGame(glData.RTSGame).QuickSubType = 6 + Val(Microsoft.VisualBasic.Right(CType(e.Source, System.Windows.FrameworkElement).Tag, 1))
        Else
            glGame(glData.RTSGame).QuickSubType = 6 + Val(Microsoft.VisualBasic.Right(sName, 1))
        End If

        ' iBatter is the player index now at the clicked position in the Field array; 0 means the
        ' position is empty.
        iBatter = glGame(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).Field(glGame(glData.RTSGame).QuickSubType - 6)
        glGame(glData.RTSGame).QuickSubBatPos = 0

        ' First choice is the lineup slot of the player now at that position, so the newcomer
        ' takes his batting spot. GoTo Skip ends the search at the first hit.
        If iBatter <> 0 Then
            For I = 1 To 9
                If iBatter = glGame(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).Lineup(I) Then
                    glGame(glData.RTSGame).QuickSubBatPos = I
                    GoTo Skip
                End If
            Next I
        End If

        ' Second choice, used when the position is empty or its player is not in slots 1 to 9, is
        ' the first empty lineup slot.
        If glGame(glData.RTSGame).QuickSubBatPos = 0 Then
            For I = 1 To 9
                If glGame(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).Lineup(I) = 0 Then
                    glGame(glData.RTSGame).QuickSubBatPos = I
                    GoTo Skip
                End If
            Next I
        End If

        ' Last choice is the first lineup slot whose player has a current POS above 10, that is,
        ' neither a field position nor the code 10. If nothing matches, QuickSubBatPos stays 0.
        If glGame(glData.RTSGame).QuickSubBatPos = 0 Then
            For I = 1 To 9
                iBatter = glGame(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).Lineup(I)
                If glGA(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).BatStats(iBatter).Field.POS > 10 Then
                    glGame(glData.RTSGame).QuickSubBatPos = I
                    Exit For
                End If
            Next
        End If

Skip:

        ShowSubField()

    End Sub

    Public Sub sub_PitcherSel(ByVal sender As Object, ByVal e As System.Windows.Input.MouseButtonEventArgs)
        e.Handled = True
        Dim sName As String

        sName = CType(e.Source, System.Windows.FrameworkElement).Name

    End Sub

    ''' <summary>
    ''' Returns True when the fielding side's current pitcher may not yet be replaced, and returns
    ''' False at once when fPitcherGone reports that side's pitcher gone. Otherwise the pitcher is
    ''' held while his BF(0) is at most 0, or at most 2 when glSeasonOptions.BF3 is nonzero. With
    ''' BF3 set, a pitcher with BF(0) = 2 is held and one with 3 may leave.
    ''' </summary>
    Public Function fCannotSubPitcher() As Boolean
        fCannotSubPitcher = False

        Dim iPitcher As Integer = glGame(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).PitcherUp

        If fPitcherGone(1 - glGame(glData.RTSGame).Bat) Then Exit Function

        Dim iTemp As Integer = 0
        If glSeasonOptions.BF3 <> 0 Then iTemp = 2

        If glGA(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).PitchStats(iPitcher).BF(0) <= iTemp And glGame(glData.RTSGame).Subbing.Start = False Then
            fCannotSubPitcher = True
        End If
        ' When Subbing.Start is set, the hold is lifted if the PBP list has a play in inning
        ' inn_2020 - 1 with the current side batting and this pitcher pitching. The list is
        ' scanned from the newest entry down to index 1, and the first such entry ends the scan.
        If glGA(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).PitchStats(iPitcher).BF(0) <= iTemp And glGame(glData.RTSGame).Subbing.Start = True Then
            fCannotSubPitcher = True
            For I = glGA(glData.RTSGame).PBP.Count - 1 To 1 Step -1
                Dim PBP As c_PBP = glGA(glData.RTSGame).PBP(I)
                If PBP.BatTeam = glGame(glData.RTSGame).Bat And PBP.Inns = glGA(glData.RTSGame).inn_2020 - 1 Then
                    If PBP.Pitcher = iPitcher Then
                        fCannotSubPitcher = False
                        Exit For
                    End If
                End If
                PBP = Nothing
            Next
        End If

    End Function

    ''' <summary>
    ''' Starts a pitching change for the fielding side. fCannotSubPitcher is checked before any
    ''' auto-sub test, so a held pitcher blocks the panel outright. The default batting slot is the
    ''' current PitcherSlot, so by default the reliever bats where the old pitcher did.
    ''' QuickSub_Pitcher treats any other slot as replacing that slot's player as well.
    ''' </summary>
    Public Sub sub_Pitcher(ByVal sender As Object, ByVal e As System.Windows.Input.MouseButtonEventArgs)
        e.Handled = True
        If glSeasonW.NoSub Then Exit Sub
        If fCannotSubPitcher() Then Exit Sub

        Dim bAutoSub As Boolean = glGame(glData.RTSGame).AutoOptions.AutoSub(1 - glGame(glData.RTSGame).Bat)
        If glInternet.Connected Then
            If AmIBattingTeam() = True Then bAutoSub = True
        End If
        If glGame(glData.RTSGame).CanOverRide Then bAutoSub = False

        If bAutoSub = True Then Exit Sub

        glGame(glData.RTSGame).QuickSubID = 0
        glGame(glData.RTSGame).QuickSubType = 1

        glGame(glData.RTSGame).QuickSubBatPos = glGame(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).PitcherSlot
        ' Showing 1 lets DHCancel in Sub_Click return to the bullpen panel.
        glSub.Showing = 1

        ShowBullpen()

    End Sub

    ''' <summary>
    ''' Lets the user pick the batting slot for the pending sub from the element's Tag; Val turns a
    ''' non-numeric Tag into 0. The fielding lineup is then redrawn with its second argument True to
    ''' show the choice.
    ''' </summary>
    Public Sub subPosChanged(ByVal sender As Object, ByVal e As System.Windows.Input.MouseButtonEventArgs)
        e.Handled = True
        Dim xT As Object

        xT = CType(e.Source, System.Windows.FrameworkElement).Tag

        glGame(glData.RTSGame).QuickSubBatPos = Val(xT)

        DisplayLineup(1 - glGame(glData.RTSGame).Bat, True)

    End Sub

    ''' <summary>
    ''' Stores the chosen reliever's PitchRoster index in QuickSubID and shows his card. The card
    ''' comes from the batting side's roster when glSub.Bat is set and from the fielding side's
    ''' roster otherwise. The bullpen is then redrawn so the selection shows.
    ''' </summary>
    Public Sub subPitcherSel(ByVal sender As Object, ByVal e As System.Windows.Input.MouseButtonEventArgs)
        e.Handled = True
        Dim xT As Object

        xT = CType(e.Source, System.Windows.FrameworkElement).Tag

        glGame(glData.RTSGame).QuickSubID = Format(xT, "")
        If glSub.Bat = False Then
            ShowPitchCard(1, glGame(glData.RTSGame).glTeam(1 - glGame(glData.RTSGame).Bat).PitchRoster(glGame(glData.RTSGame).QuickSubID).ID, "", Nothing, Nothing, Nothing, 0)
        Else
            ShowPitchCard(1, glGame(glData.RTSGame).glTeam(glGame(glData.RTSGame).Bat).PitchRoster(glGame(glData.RTSGame).QuickSubID).ID, "", Nothing, Nothing, Nothing, 0)
        End If

        ShowBullpen()

    End Sub

    Public Sub subPHSel(ByVal sender As Object, ByVal e As System.Windows.Input.MouseButtonEventArgs)
        e.Handled = True
        Dim xT As Object

        xT = CType(e.Source, System.Windows.FrameworkElement).Tag

        glGame(glData.RTSGame).QuickSubID = Format(xT, "")
        ' The batting side's BatRoster is used when glSub.Full is False or glSub.Bat is True. Only
        ' a Full panel with Bat False shows the fielding side's roster.
        If glSub.Full = False Or glSub.Bat = True Then
            ShowBatCard(1, glGame(glData.RTSGame).glTeam(glGame(glData.RTSGame).Bat).BatRoster(glGame(glData.RTSGame).QuickSubID).ID, False, Nothing, Nothing, Nothing)
        Else
            ShowBatCard(1, glGame(glData.RTSGame).glTeam(1 - glGame(glData.RTSGame).Bat).BatRoster(glGame(glData.RTSGame).QuickSubID).ID, False, Nothing, Nothing, Nothing)
        End If

        ShowSubPH()

    End Sub

    ''' <summary>
    ''' Works like subPHSel, but the roster side depends only on glSub.Bat, and the field panel is
    ''' redrawn afterwards.
    ''' </summary>
    Public Sub subFieldSel(ByVal sender As Object, ByVal e As System.Windows.Input.MouseButtonEventArgs)
        e.Handled = True
        Dim xT As Object

        xT = CType(e.Source, System.Windows.FrameworkElement).Tag

        glGame(glData.RTSGame).QuickSubID = Format(xT, "")
        If glSub.Bat = True Then
            ShowBatCard(1, glGame(glData.RTSGame).glTeam(glGame(glData.RTSGame).Bat).BatRoster(glGame(glData.RTSGame).QuickSubID).ID, False, Nothing, Nothing, Nothing)
        Else
            ShowBatCard(1, glGame(glData.RTSGame).glTeam(1 - glGame(glData.RTSGame).Bat).BatRoster(glGame(glData.RTSGame).QuickSubID).ID, False, Nothing, Nothing, Nothing)
        End If

        ShowSubField()

    End Sub

    ''' <summary>
    ''' PR candidates always come from the batting side's BatRoster, since runners belong to the
    ''' side at bat.
    ''' </summary>
    Public Sub subPRSel(ByVal sender As Object, ByVal e As System.Windows.Input.MouseButtonEventArgs)
        e.Handled = True
        Dim xT As Object

        xT = CType(e.Source, System.Windows.FrameworkElement).Tag

        glGame(glData.RTSGame).QuickSubID = Format(xT, "")
        ShowBatCard(1, glGame(glData.RTSGame).glTeam(glGame(glData.RTSGame).Bat).BatRoster(glGame(glData.RTSGame).QuickSubID).ID, False, Nothing, Nothing, Nothing)

        ShowSubPR()

    End Sub

    ''' <summary>
    ''' Routes each button on the sub panels by the sender's Tag, not by e.Source. The commit and
    ''' close branches reset glSub and the QuickSub fields, then redraw both lineups and the current
    ''' cards. DHCancel and SubNewUndo return early, so they skip the closing update of
    ''' Subbing.OldPitcher and OldBatter and the park or lineup display.
    ''' </summary>
    Public Sub Sub_Click(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs)
        e.Handled = True
        Dim xT As Object

        xT = CType(sender, System.Windows.FrameworkElement).Tag

        Select Case xT
            Case "DHAccept"
                ' NeedDHSwitch is set before MakeNewSubs(False) runs, so the commit of the pending
                ' sub sees the DH change that ShowLoseDH asked about.
                glSub.NeedDHSwitch = True

                MakeNewSubs(False)
                glSub = New c_Sub
                glGame(glData.RTSGame).QuickSubID = 0
                glGame(glData.RTSGame).QuickSubType = 0
                DisplayLineup(0, False)
                DisplayLineup(1, False)

                ShowBatCard(1, fGetBatter(glGame(glData.RTSGame).Bat).ID, False, Nothing, Nothing, Nothing)
                ShowPitchCard(1, fGetPitcher(1 - glGame(glData.RTSGame).Bat, -1).ID, fGetTiredNote, Nothing, Nothing, Nothing, glGame(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).PitcherUp)
                UnLockSub()

            Case "DHCancel"
                ' Returns to the panel recorded in glSub.Showing: 1 or 2 for the bullpen, 3 for
                ' PH, 4 for the field. Any other value leaves the screen as it is.
                Select Case glSub.Showing
                    Case 1, 2
                        ShowBullpen()
                    Case 3
                        ShowSubPH()
                    Case 4
                        ShowSubField()
                End Select
                Exit Sub
            Case "SubNewOK"
                'NEW CODE, LOSE DH FIRST
                Dim FieldPos As Integer = 0
                For I = 1 To 9
                    If glSub.Field(I) = 10 Then FieldPos = I
                Next
                If FieldPos <> glGame(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).DHSlot Then
                    ShowLoseDH()
                Else
                    MakeNewSubs(False)
                    glSub = New c_Sub
                    glGame(glData.RTSGame).QuickSubID = 0
                    glGame(glData.RTSGame).QuickSubType = 0
                    DisplayLineup(0, False)
                    DisplayLineup(1, False)
                    ShowBatCard(1, fGetBatter(glGame(glData.RTSGame).Bat).ID, False, Nothing, Nothing, Nothing)
                    ShowPitchCard(1, fGetPitcher(1 - glGame(glData.RTSGame).Bat, -1).ID, fGetTiredNote, Nothing, Nothing, Nothing, glGame(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).PitcherUp)
                    ' UnLockSub is skipped while glData.RPO is set.
                    If glData.RPO = False Then
                        UnLockSub()
                    End If
                End If
            Case "SubNewUndo"
                ShowFullSubs()
                ShowBatCard(1, fGetBatter(glGame(glData.RTSGame).Bat).ID, False, Nothing, Nothing, Nothing)
                ShowPitchCard(1, fGetPitcher(1 - glGame(glData.RTSGame).Bat, -1).ID, fGetTiredNote, Nothing, Nothing, Nothing, glGame(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).PitcherUp)
                Exit Sub
            ' RPO is cleared a few lines below, before the test, so UnLockSub always runs in this
            ' branch.
            Case "SubClose", "SubNewCancel"
                ClearFieldSub()
                glData.NoRP = False
                glData.RPO = False
                glSub = New c_Sub
                glGame(glData.RTSGame).QuickSubID = 0
                glGame(glData.RTSGame).QuickSubType = 0
                DisplayLineup(0, False)
                DisplayLineup(1, False)
                ShowBatCard(1, fGetBatter(glGame(glData.RTSGame).Bat).ID, False, Nothing, Nothing, Nothing)
                ShowPitchCard(1, fGetPitcher(1 - glGame(glData.RTSGame).Bat, -1).ID, fGetTiredNote, Nothing, Nothing, Nothing, glGame(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).PitcherUp)
                If glData.RPO = False Then
                    UnLockSub()
                End If
            ' Closes the RPO view, then resets the state, redraws and unlocks. These are the steps
            ' QuickSub_Pitcher skips offline when ReliefPitcherOptionNew returns True.
            Case "RPOClose"
                CloseRPO()
                glData.NoRP = False
                glData.RPO = False
                glSub = New c_Sub
                glGame(glData.RTSGame).QuickSubID = 0
                glGame(glData.RTSGame).QuickSubType = 0
                DisplayLineup(0, False)
                DisplayLineup(1, False)
                ShowBatCard(1, fGetBatter(glGame(glData.RTSGame).Bat).ID, False, Nothing, Nothing, Nothing)
                ShowPitchCard(1, fGetPitcher(1 - glGame(glData.RTSGame).Bat, -1).ID, fGetTiredNote, Nothing, Nothing, Nothing, glGame(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).PitcherUp)
                UnLockSub()
            ' Any other Tag commits the quick sub by its QuickSubType code: 1 for a pitcher, 2 for
            ' PH, 3 to 5 for PR on bases 1 to 3, and anything else for a fielder at position
            ' QuickSubType - 6. The pitcher branch has no UnLockSub because QuickSub_Pitcher
            ' decides for itself whether to unlock.
            Case Else
                Select Case glGame(glData.RTSGame).QuickSubType
                    Case 1
                        QuickSub_Pitcher()
                    Case 2
                        QuickSub_PH()
                        UnLockSub()
                    Case 3 To 5
                        QuickSub_PR()
                        UnLockSub()
                    Case Else
                        QuickSub_Fielder()
                        UnLockSub()
                End Select
        End Select

        ' Stores in Subbing the UIDs of the pitcher and batter now up, after any sub made above.
        glGame(glData.RTSGame).Subbing.OldPitcher = fGetPitcherUID()
        glGame(glData.RTSGame).Subbing.OldBatter = fGetBatterUID()

        ' Either the ballpark card or the first lineup border is shown, never both.
        If glUserOptions.ShowPark = True Then
            glSeasonW.bdr_Lineup1.Visibility = Windows.Visibility.Collapsed
            ShowCorrectBallPark()
        Else
            glSeasonW.bdr_BallparkCard.Visibility = Windows.Visibility.Collapsed
            glSeasonW.bdr_BallparkCard2D6.Visibility = Windows.Visibility.Collapsed
            glSeasonW.bdr_Lineup1.Visibility = Windows.Visibility.Visible
        End If

        If glGame(glData.RTSGame).Input = True Then
            ShowInput()
        End If

    End Sub

    ''' <summary>
    ''' Shows exactly one of the two ballpark cards. The 2D6 card appears only when the park has D26
    ''' set, f2D6 accepts the park and the user option LandStadium is on; any failed test shows the
    ''' standard card.
    ''' </summary>
    Public Sub ShowCorrectBallPark()

        If glGame(glData.RTSGame).Park.D26 = True And f2D6(glGame(glData.RTSGame).Park) = True And glUserOptions.LandStadium = True Then
            glSeasonW.bdr_BallparkCard2D6.Visibility = Windows.Visibility.Visible
            glSeasonW.bdr_BallparkCard.Visibility = Windows.Visibility.Collapsed
        Else
            glSeasonW.bdr_BallparkCard.Visibility = Windows.Visibility.Visible
            glSeasonW.bdr_BallparkCard2D6.Visibility = Windows.Visibility.Collapsed
        End If

    End Sub

    ''' <summary>
    ''' Gives the current batter of the batting side the position code 10. His BatStats gets 10 in
    ''' the first empty PosString slot among 1 to 5 and POS 10, and his index is added to FieldSwap.
    ''' If all five slots are filled, only POS changes.
    ''' </summary>
    Public Sub QuickSub_DH()
        Dim iDHP As Integer

        glGame(glData.RTSGame).Subbing.HaveSubbed = True
        iDHP = glGame(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).BatterUp
        ' BatterUp is a lineup slot, and Lineup turns it into the player's BatStats index.
        iDHP = glGame(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).Lineup(iDHP)
        glGame(glData.RTSGame).FieldSwap.Add(New Def_Collections.c_Stats1_COL(1))
        glGame(glData.RTSGame).FieldSwap(glGame(glData.RTSGame).FieldSwap.Count - 1).Data(1) = iDHP
        Dim DHP As c_BatStats = glGA(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).BatStats(iDHP)
        For I = 1 To 5
            If DHP.Field.PosString(I) = 0 Then
                DHP.Field.PosString(I) = 10
                Exit For
            End If
        Next
        DHP.Field.POS = 10
        DHP = Nothing

    End Sub

    ''' <summary>
    ''' Commits a fielder sub for the fielding side in one of three ways, chosen by what fInLineup
    ''' returns for QuickSubID. A result of 10 moves the DH player into the field, 0 brings a new
    ''' player into the lineup, and other values move a player who already fields. Afterwards
    ''' CheckFPos runs for each occupied position 1 to 9, and ShowAfterSub resets and redraws.
    ''' </summary>
    Public Sub QuickSub_Fielder()
        'Standard fielder sub
        Dim iFPlayer As Integer
        Dim iTeam As Integer
        Dim batterID As Integer
        Dim oldpos As Integer
        Dim iTemp As Integer

        iFPlayer = fInLineup(glGame(glData.RTSGame).QuickSubID)     'Gets lineup position of new player
        iTeam = 1 - glGame(glData.RTSGame).Bat

        'DH shift goes here
        If iFPlayer = 10 Then
            ' The player in DHSlot becomes the fielder at the clicked position. The type 90 record
            ' carries the pitcher's BatStats index from fGetPitchBatUP and, as its last field, the
            ' BatRoster index from fGetPitchBatBRBP. Field is set only after MakeActualSubs has
            ' run.
            glGame(glData.RTSGame).Subbing.HaveSubbed = True
            iTemp = glGame(glData.RTSGame).Team(iTeam).Lineup(glGame(glData.RTSGame).Team(iTeam).DHSlot)
            SetNewSub(iTeam, "90", glGA(glData.RTSGame).inn_2020, fGetPitchBatUP(), glGame(glData.RTSGame).QuickSubBatPos, fGetPitchBatBRBP(), True)
            MakeActualSubs(iTeam)
            glGame(glData.RTSGame).Team(iTeam).Field(glGame(glData.RTSGame).QuickSubType - 6) = iTemp 'set fpos in lineup
            glGame(glData.RTSGame).FieldSwap.Add(New Def_Collections.c_Stats1_COL(1))
            glGame(glData.RTSGame).FieldSwap(glGame(glData.RTSGame).FieldSwap.Count - 1).Data(1) = iTemp
            Dim DHP As c_BatStats = glGA(glData.RTSGame).Team(iTeam).BatStats(iTemp)
            ' OrigPos is set only when he had no field position (POS above 9), so the first field
            ' position he takes is the one kept.
            If DHP.Field.POS > 9 Then DHP.Field.OrigPos = (glGame(glData.RTSGame).QuickSubType - 6)
            ' Updates the position history, and the same steps recur below for other players. It
            ' walks slots 0 to 5 and stops if a slot already holds this position. It overwrites a
            ' slot holding a position 1 to 9 he has not Played, and otherwise fills the first
            ' empty slot. For example, PosString 10,0 with target 4 keeps the 10 and writes 4 into
            ' slot 1.
            For I = 0 To 5                                    'Set him to play the position
                oldpos = DHP.Field.PosString(I)
                If oldpos = glGame(glData.RTSGame).QuickSubType - 6 Then Exit For
                If oldpos > 0 And oldpos < 10 Then
                    If DHP.Field.Played(oldpos) = 0 Then
                        DHP.Field.PosString(I) = glGame(glData.RTSGame).QuickSubType - 6
                        Exit For
                    End If
                Else
                    If DHP.Field.PosString(I) = 0 Then
                        DHP.Field.PosString(I) = glGame(glData.RTSGame).QuickSubType - 6
                        Exit For
                    End If
                End If
NextPos:
            Next
            DHP.Field.POS = glGame(glData.RTSGame).QuickSubType - 6
            DHP = Nothing
            'End of DH shift code
        ElseIf iFPlayer = 0 Then 'not in lineup, put in lineup
            ' A bench player enters here. newp is the player in the chosen batting slot and Fold
            ' is the player at the chosen position. Both are cleared from each Field and Lineup
            ' entry 1 to 9 before the type 40 record (new player, batting slot, position) is
            ' written and MakeActualSubs runs.
            Dim newp As Integer
            Dim Fold As Integer
            Dim x1 As Integer

            newp = glGame(glData.RTSGame).Team(iTeam).Lineup(glGame(glData.RTSGame).QuickSubBatPos)
            Fold = glGame(glData.RTSGame).Team(iTeam).Field(glGame(glData.RTSGame).QuickSubType - 6)
            For x1 = 1 To 9
                If glGame(glData.RTSGame).Team(iTeam).Field(x1) = newp Then glGame(glData.RTSGame).Team(iTeam).Field(x1) = 0
                If glGame(glData.RTSGame).Team(iTeam).Field(x1) = Fold Then glGame(glData.RTSGame).Team(iTeam).Field(x1) = 0
                If glGame(glData.RTSGame).Team(iTeam).Lineup(x1) = newp Then glGame(glData.RTSGame).Team(iTeam).Lineup(x1) = 0
                If glGame(glData.RTSGame).Team(iTeam).Lineup(x1) = Fold Then glGame(glData.RTSGame).Team(iTeam).Lineup(x1) = 0
            Next
            SetNewSub(iTeam, "40", glGA(glData.RTSGame).inn_2020, glGame(glData.RTSGame).QuickSubID, glGame(glData.RTSGame).QuickSubBatPos, glGame(glData.RTSGame).QuickSubType - 6, True)
            ' Replacing the player in PitcherSlot marks the current pitcher as Left.
            If glGame(glData.RTSGame).QuickSubBatPos = glGame(glData.RTSGame).Team(iTeam).PitcherSlot Then glGA(glData.RTSGame).Team(iTeam).PitchStats(glGame(glData.RTSGame).Team(iTeam).PitcherUp).Left = True
            MakeActualSubs(iTeam)
        Else
            'cur play fielder
            glGame(glData.RTSGame).Subbing.HaveSubbed = True
            Dim newp As Integer
            Dim Fold As Integer
            Dim spot As Integer

            ' The incoming player already fields at iFPlayer. The player at the clicked position
            ' Fold moves to iFPlayer, and the incoming player takes Fold. For example, with the
            ' incoming player at 6 and a click on 4 (QuickSubType 10), the player at 4 goes to 6
            ' and the incoming one to 4.
            Fold = glGame(glData.RTSGame).QuickSubType - 6
            newp = glGame(glData.RTSGame).Team(iTeam).Field(Fold)
            ' A value above 10 skips moving newp, so only the incoming player is placed.
            If iFPlayer < 10 Then
                glGame(glData.RTSGame).Team(iTeam).Field(iFPlayer) = newp
                glGame(glData.RTSGame).FieldSwap.Add(New Def_Collections.c_Stats1_COL(1))
                glGame(glData.RTSGame).FieldSwap(glGame(glData.RTSGame).FieldSwap.Count - 1).Data(1) = newp
                Dim FP As c_BatStats = glGA(glData.RTSGame).Team(iTeam).BatStats(newp)
                If FP.Field.POS > 9 Then FP.Field.OrigPos = iFPlayer
                For I = 0 To 5                                    'Set him to play the position
                    oldpos = FP.Field.PosString(I)
                    If oldpos = iFPlayer Then Exit For
                    If oldpos > 0 And oldpos < 10 Then
                        If FP.Field.Played(oldpos) = 0 Then
                            FP.Field.PosString(I) = iFPlayer
                            Exit For
                        End If
                    Else
                        If FP.Field.PosString(I) = 0 Then
                            FP.Field.PosString(I) = iFPlayer
                            Exit For
                        End If
                    End If
NextPos1:
                Next
                FP.Field.POS = iFPlayer
                FP = Nothing
            End If

            ' The incoming player is found by matching BatStats id against QuickSubID. This gives
            ' his BatStats index I, which is what Field stores, and the scan stops at the first
            ' match.
            For I = 1 To (glGA(glData.RTSGame).Team(iTeam).BatStats.Count - 1)
                Dim FP As c_BatStats = glGA(glData.RTSGame).Team(iTeam).BatStats(I)
                If FP.id = glGame(glData.RTSGame).QuickSubID Then
                    glGame(glData.RTSGame).FieldSwap.Add(New Def_Collections.c_Stats1_COL(1))
                    glGame(glData.RTSGame).FieldSwap(glGame(glData.RTSGame).FieldSwap.Count - 1).Data(1) = I
                    If FP.Field.POS > 9 Then FP.Field.OrigPos = Fold
                    glGame(glData.RTSGame).Team(iTeam).Field(Fold) = I  'Set up as lineup player
                    For spot = 0 To 5                                    'Set him to play the position
                        oldpos = FP.Field.PosString(spot)
                        If oldpos = Fold Then Exit For
                        If oldpos > 0 And oldpos < 10 Then
                            If FP.Field.Played(oldpos) = 0 Then
                                FP.Field.PosString(spot) = Fold
                                Exit For
                            End If
                        Else
                            If FP.Field.PosString(spot) = 0 Then
                                FP.Field.PosString(spot) = Fold
                                Exit For
                            End If
                        End If
NextPos2:
                    Next
                    glGA(glData.RTSGame).Team(iTeam).BatStats(I).Field.POS = Fold
                    Exit For
                End If
                FP = Nothing
            Next
        End If

        ' Field holds BatStats indexes, but CheckFPos is given the id stored in that BatStats
        ' entry.
        For I = 1 To 9
            batterID = glGame(glData.RTSGame).Team(iTeam).Field(I)
            If batterID > 0 Then
                batterID = glGA(glData.RTSGame).Team(iTeam).BatStats(batterID).id
                CheckFPos(batterID, I, iTeam)
            End If
        Next

        ShowAfterSub()

    End Sub

    ''' <summary>
    ''' Commits a PH sub with a type 10 record carrying QuickSubID, the BatterUp slot and the id of
    ''' the BatStats entry at the BatterUp index. If that slot is the PitcherSlot, the current
    ''' pitcher is marked Left. After MakeActualSubs, if the slot is the DHSlot, the player now in
    ''' it gets position code 10 in PosString and POS.
    ''' </summary>
    Public Sub QuickSub_PH()
        Dim newP As Integer
        Dim oldP As Integer

        newP = glGA(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).BatStats(glGame(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).BatterUp).id
        oldP = glGame(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).BatterUp
        SetNewSub(glGame(glData.RTSGame).Bat, "10", glGA(glData.RTSGame).inn_2020, glGame(glData.RTSGame).QuickSubID, oldP, newP, True)
        If glGame(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).BatterUp = glGame(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).PitcherSlot Then glGA(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).PitchStats(glGame(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).PitcherUp).Left = True
        MakeActualSubs(glGame(glData.RTSGame).Bat)

        If oldP = glGame(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).DHSlot Then
            'ok time to adjust the pos spots for hitter
            Dim [iS] As Integer = glGame(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).BatterUp
            ' The slot is read again after MakeActualSubs, so it picks up whoever that call left
            ' in it.
            [iS] = glGame(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).Lineup([iS])
            Dim dpop As c_BatStats = glGA(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).BatStats([iS])
            For I = 1 To 5
                If dpop.Field.PosString(I) = 0 Then
                    dpop.Field.PosString(I) = 10
                    Exit For
                End If
            Next
            dpop.Field.POS = 10
            dpop = Nothing

        End If

        ShowAfterSub()
    End Sub

    ''' <summary>
    ''' Returns the lineup slot, 1 to 9, of the runner on base QuickSubType - 2 in the batting
    ''' side's Lineup, or 0 if he is not in it.
    ''' </summary>
    Public Function fFindBaseRunner(ByVal sNew As Integer) As Integer
        Dim iLast As Integer

        iLast = glGame(glData.RTSGame).Bases(glGame(glData.RTSGame).QuickSubType - 2)

        fFindBaseRunner = 0
        For I = 1 To 9
            If iLast = glGame(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).Lineup(I) Then
                fFindBaseRunner = I
                Exit For
            End If
        Next

    End Function

    ''' <summary>
    ''' Commits a PR sub for base OldVal (1 to 3). The runner's Speed is saved first so it can be
    ''' compared with the new runner's after MakeActualSubs. The record type is 2 followed by the
    ''' base, so base 2 gives 22. NewID is the id of the BatStats entry at the runner's lineup slot.
    ''' </summary>
    Public Sub QuickSub_PR()
        Dim OldVal As Integer
        Dim OldSpeed As Integer
        Dim OldLU As Integer
        Dim NewID As Integer

        OldVal = glGame(glData.RTSGame).QuickSubType - 2

        OldSpeed = fGetRunner(OldVal).Speed
        OldLU = fFindBaseRunner(glGame(glData.RTSGame).QuickSubID)
        NewID = glGA(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).BatStats(OldLU).id

        SetNewSub(glGame(glData.RTSGame).Bat, "2" + Format(OldVal, ""), glGA(glData.RTSGame).inn_2020, glGame(glData.RTSGame).QuickSubID, OldLU, NewID, True)

        ' UIDs are trimmed before comparing. A runner who is the batting side's pitcher marks that
        ' pitcher Left.
        If Trim(fGetRunner(OldVal).UID) = Trim(fGetPitcherUIDS(glGame(glData.RTSGame).Bat)) Then glGA(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).PitchStats(glGame(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).PitcherUp).Left = True
        MakeActualSubs(glGame(glData.RTSGame).Bat)

        ' If the runner's lineup slot is the DHSlot, the player now on the base gets position code
        ' 10. Bases holds a BatStats index, read after MakeActualSubs.
        If OldLU = glGame(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).DHSlot Then
            Dim PHID As Integer = glGame(glData.RTSGame).Bases(OldVal)
            Dim PH As c_BatStats = glGA(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).BatStats(PHID)
            For I = 1 To 5
                If PH.Field.PosString(I) = 0 Then
                    PH.Field.PosString(I) = 10
                    Exit For
                End If
            Next
            PH.Field.POS = 10
            PH = Nothing
        End If

        ' Unless fManualSteal is True, a faster replacement runner sets Steal.PH for that base. An
        ' equal or slower runner leaves it unchanged.
        If fManualSteal() = False Then
            If fGetRunner(OldVal).Speed > OldSpeed Then glGame(glData.RTSGame).Steal.PH(OldVal) = True
        End If

        ShowAfterSub()

    End Sub

    ''' <summary>
    ''' Ends a quick sub. When ShowPark is on, it shows the park card in place of the lineup border,
    ''' then clears the field sub view and zeroes the QuickSub fields. It redraws the scoreboard,
    ''' both lineups, the batter and pitcher cards and the field icons, and refreshes the matchup
    ''' only when its border is visible. Last, it resets the pitch dice and runs CheckPitcherOption.
    ''' </summary>
    Sub ShowAfterSub()
        With glSeasonW

            If glUserOptions.ShowPark = True Then
                ShowCorrectBallPark()
                .bdr_Lineup1.Visibility = Windows.Visibility.Collapsed
            End If

        End With

        ClearFieldSub()

        ' Zeroing these ends the pending sub, so the next click handler starts from zero values.
        glGame(glData.RTSGame).QuickSubID = 0
        glGame(glData.RTSGame).QuickSubType = 0
        glGame(glData.RTSGame).QuickSubBatPos = 0

        DisplayScoreboard()
        DisplayLineup(0, False)
        DisplayLineup(1, False)
        ShowBatCard(1, fGetBatter(glGame(glData.RTSGame).Bat).ID, False, Nothing, Nothing, Nothing)
        ShowPitchCard(1, fGetPitcher(1 - glGame(glData.RTSGame).Bat, -1).ID, fGetTiredNote, Nothing, Nothing, Nothing, glGame(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).PitcherUp)
        UpdateFieldAB()

        If glSeasonW.bdr_matchup.Visibility = Windows.Visibility.Visible Then ShowBPMatchup()

        SetFieldIcons()

        SetStartOfPitchDice(False)
        CheckPitcherOption()
    End Sub

    ''' <summary>
    ''' Commits a pitching change on the fielding side; pOP is the outgoing pitcher's id and bPL the
    ''' batting slot chosen for the reliever. If the reliever's PitchRoster entry is InGame, he
    ''' moves to position 1 and his own slot becomes the PitcherSlot. Otherwise he enters into slot
    ''' bPL. Both paths write a type 30 record, and MakeActualSubs runs once at the end.
    ''' </summary>
    Public Sub QuickSub_Pitcher()
        'pitcher sub
        Dim pOP As Integer
        Dim bPL As Integer

        pOP = glGA(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).PitchStats(glGame(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).PitcherUp).id
        bPL = glGame(glData.RTSGame).QuickSubBatPos

        If glGame(glData.RTSGame).glTeam(1 - glGame(glData.RTSGame).Bat).PitchRoster(glGame(glData.RTSGame).QuickSubID).InGame = True Then
            'relief pitcher already in game
            glGame(glData.RTSGame).QuickSubBatPos = GetLUPos(glGame(glData.RTSGame).QuickSubID)

            ' GetLUPos sets QuickSubBatPos to the reliever's current lineup slot, replacing the
            ' default from sub_Pitcher. bPos1 is the outgoing pitcher's player index, read from
            ' the old PitcherSlot before that slot is cleared and PitcherSlot moves to the
            ' reliever's slot.
            Dim bPos1 As Integer = glGame(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).Lineup(glGame(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).PitcherSlot)
            'Remove Pitcher From Field
            For I = 1 To 9
                If glGame(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).Field(I) = bPos1 Then glGame(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).Field(I) = 0
            Next


            'Remove Pitcher From Lineup
            'ALERT
            glGame(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).Lineup(glGame(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).PitcherSlot) = 0

            'New Pitcher Steps in lineup
            glGame(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).PitcherSlot = glGame(glData.RTSGame).QuickSubBatPos
            Dim Pnew As Integer = glGame(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).Lineup(glGame(glData.RTSGame).QuickSubBatPos)
            glGame(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).Field(1) = Pnew

            'Put New Pitcher in field
            Dim newpitcher As c_BatStats = glGA(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).BatStats(Pnew)
            ' Appends position 1 to the first empty PosString slot among 1 to 5; if none is empty,
            ' only POS changes.
            For J = 1 To 5                                    'Set him to play the position
                Dim oldpos As Integer = newpitcher.Field.PosString(J)
                If oldpos = 0 Then
                    newpitcher.Field.PosString(J) = 1
                    Exit For
                End If
NextPos5:
            Next
            newpitcher.Field.POS = 1
            newpitcher = Nothing

            SetNewSub(1 - glGame(glData.RTSGame).Bat, "30", glGA(glData.RTSGame).inn_2020, pOP, glGame(glData.RTSGame).QuickSubID, glGame(glData.RTSGame).QuickSubBatPos, True)

        Else
            'relief pitcher is not in game
            Dim iE As Integer = 0
            ' When the chosen slot is not the pitcher's, its batter leaves: he is removed from
            ' Field, with his position kept in iE, and from Lineup. For example, with PitcherSlot
            ' 9, bPL 6 and the slot-6 player at position 4, Field(4) and Lineup(6) are cleared and
            ' iE = 4.
            If glGame(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).PitcherSlot <> bPL Then
                'NEED NEW PLAYER
                Dim BP As Integer = glGame(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).Lineup(bPL)
                For CL = 1 To 9
                    If glGame(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).Field(CL) = BP Then
                        glGame(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).Field(CL) = 0
                        iE = CL
                    End If
                Next
                glGame(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).Lineup(bPL) = 0
            End If
            ' The old pitcher's slot is emptied and bPL becomes the PitcherSlot, whether or not it
            ' changed.
            glGame(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).Lineup(glGame(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).PitcherSlot) = 0
            glGame(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).PitcherSlot = bPL

            ' Looked up while QuickSubID still names the reliever; iB is his BatRoster index for
            ' the type 40 record below.
            Dim iB As Integer = fGetPitchBatBP()
            SetNewSub(1 - glGame(glData.RTSGame).Bat, "30", glGA(glData.RTSGame).inn_2020, pOP, glGame(glData.RTSGame).QuickSubID, bPL, True)
            ' With DH equal to 1, the DH player takes the vacated position iE and the DH ends as
            ' DH and DHSlot drop to 0. Continuing the example, the DH player moves to position 4.
            If glGame(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).PitcherSlot > 0 And glGA(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).DH = 1 Then
                Dim bPU As Integer = glGame(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).Lineup(glGame(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).DHSlot)
                glGame(glData.RTSGame).FieldSwap.Add(New Def_Collections.c_Stats1_COL(1))
                glGame(glData.RTSGame).FieldSwap(glGame(glData.RTSGame).FieldSwap.Count - 1).Data(1) = bPU
                glGA(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).BatStats(bPU).Field.POS = iE
                glGame(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).Field(iE) = bPU
                glGA(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).DH = 0
                glGame(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).DHSlot = 0
            End If

            ' Without a DH the reliever also bats, so a type 40 record puts BatRoster index iB in
            ' slot bPL at position 1. Passing bPBP as False keeps that record out of ThisPBP.
            If glGA(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).DH = 0 Then
                SetNewSub(1 - glGame(glData.RTSGame).Bat, "40", glGA(glData.RTSGame).inn_2020, iB, bPL, 1, False)
            End If
        End If

        MakeActualSubs(1 - glGame(glData.RTSGame).Bat)

        ' Offline, when ReliefPitcherOptionNew returns True, neither UnLockSub nor ShowAfterSub
        ' runs here, so the QuickSub fields stay set. Online, both always run.
        If glInternet.Connected = False Then
            If ReliefPitcherOptionNew() = False Then
                UnLockSub()
                ShowAfterSub()
            End If
        Else
            UnLockSub()
            ShowAfterSub()
        End If


    End Sub

    ''' <summary>
    ''' Appends a record to the team's Subs string: Type as passed, then Inn, iNew, iOld and fPos,
    ''' each as its last two digits with zero padding. For example, Type 40, Inn 7, iNew 12, iOld 3
    ''' and fPos 6 give 4007120306, and a value of 123 would be stored as 23. SubPosted gains one 0
    ''' per record, so its length counts the records. With bPBP True, the same record also goes to
    ''' ThisPBP.Subs for that team.
    ''' </summary>
    Public Sub SetNewSub(ByVal Team As Integer, ByVal Type As String, ByVal Inn As Integer, ByVal iNew As Integer, ByVal iOld As Integer, ByVal fPos As Integer, ByVal bPBP As Boolean)
        With glGame(glData.RTSGame).Team(Team)
            .Subs = .Subs + Type
            .Subs = .Subs + Microsoft.VisualBasic.Right("00" + Format(Inn, ""), 2)
            .Subs = .Subs + Microsoft.VisualBasic.Right("00" + Format(iNew, ""), 2)
            .Subs = .Subs + Microsoft.VisualBasic.Right("00" + Format(iOld, ""), 2)
            .Subs = .Subs + Microsoft.VisualBasic.Right("00" + Format(fPos, ""), 2)
            .SubPosted = .SubPosted + "0"
        End With

        If bPBP = True Then
            With glGame(glData.RTSGame).ThisPBP
                .Subs(Team) = .Subs(Team) + Type
                .Subs(Team) = .Subs(Team) + Microsoft.VisualBasic.Right("00" + Format(Inn, ""), 2)
                .Subs(Team) = .Subs(Team) + Microsoft.VisualBasic.Right("00" + Format(iNew, ""), 2)
                .Subs(Team) = .Subs(Team) + Microsoft.VisualBasic.Right("00" + Format(iOld, ""), 2)
                .Subs(Team) = .Subs(Team) + Microsoft.VisualBasic.Right("00" + Format(fPos, ""), 2)
            End With
        End If

        If InStr(glGame(glData.RTSGame).ThisPBP.Subs(Team), ".") > 0 Then
            Team = Team
        End If

    End Sub

    ''' <summary>
    ''' Returns the index in the fielding side's BatRoster whose UIDS equals the UIDS of the
    ''' reliever at PitchRoster(QuickSubID), scanning from 1. It returns 0 when nothing matches, and
    ''' QuickSubID must already hold the reliever.
    ''' </summary>
    Public Function fGetPitchBatBP() As Integer
        Dim uIDs As String
        fGetPitchBatBP = 0
        uIDs = glGame(glData.RTSGame).glTeam(1 - glGame(glData.RTSGame).Bat).PitchRoster(glGame(glData.RTSGame).QuickSubID).UIDS
        For CIC = 1 To glGame(glData.RTSGame).glTeam((1 - glGame(glData.RTSGame).Bat)).BatRoster.Count - 1
            Dim T1 As String = glGame(glData.RTSGame).glTeam(1 - glGame(glData.RTSGame).Bat).BatRoster(CIC).UIDS
            If T1 = uIDs Then
                fGetPitchBatBP = CIC
                Exit For
            End If
        Next CIC
    End Function

    ''' <summary>
    ''' Runs the same UIDS search for the current pitcher, whose PitchRoster index comes from
    ''' PitchStats(PitcherUp).id. The result is a BatRoster index, or 0 if he is not found.
    ''' </summary>
    Public Function fGetPitchBatBRBP() As Integer
        Dim uIDs As String
        fGetPitchBatBRBP = 0
        uIDs = glGame(glData.RTSGame).glTeam(1 - glGame(glData.RTSGame).Bat).PitchRoster(glGA(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).PitchStats(glGame(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).PitcherUp).id).UIDs
        For CIC = 1 To glGame(glData.RTSGame).glTeam((1 - glGame(glData.RTSGame).Bat)).BatRoster.Count - 1
            Dim T1 As String = glGame(glData.RTSGame).glTeam(1 - glGame(glData.RTSGame).Bat).BatRoster(CIC).UIDS
            If T1 = uIDs Then
                fGetPitchBatBRBP = CIC
                Exit For
            End If
        Next CIC
    End Function

    ''' <summary>
    ''' Also finds the current pitcher, but walks the BatStats entries and maps each one through its
    ''' id to BatRoster. The result is therefore a BatStats index, or 0 if he is not found.
    ''' </summary>
    Public Function fGetPitchBatUP() As Integer
        Dim uIDs As String
        fGetPitchBatUP = 0
        uIDs = glGame(glData.RTSGame).glTeam(1 - glGame(glData.RTSGame).Bat).PitchRoster(glGA(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).PitchStats(glGame(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).PitcherUp).id).UIDS
        For CIC = 1 To glGA(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).BatStats.Count - 1
            Dim T1 As String = glGame(glData.RTSGame).glTeam(1 - glGame(glData.RTSGame).Bat).BatRoster(glGA(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).BatStats(CIC).id).UIDS
            If T1 = uIDs Then
                fGetPitchBatUP = CIC
                Exit For
            End If
        Next CIC
    End Function

#End Region

End Module
