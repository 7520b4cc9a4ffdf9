' Drives a substitution screen for the team in the field, which is always 1 - Bat, so Bat = 0
' edits team 1. ShowFullSubs copies the nine batting slots, their field positions and the current
' pitcher into the working copy glSub, and the click handlers change only that copy. Every handler
' that changes the copy then redraws the lineup with DisplayLineupSubs and the panel chosen by
' glSub.Showing. fSubNewOK checks the edited copy, requiring a full, healthy lineup and a real
' change.
Imports System.Windows
Imports System.Windows.Input

Module Display_SubsNew

#Region "New Code"
    Public Sub SubPitcher_ClickNew(sender As Object, e As MouseButtonEventArgs)
        Dim Slot As Integer = Val(CType(sender, FrameworkElement).Tag)
        Dim bat As Integer = 1 - glGame(glData.RTSGame).Bat
        ' The slot's value in glSub.Lineup is used as an index into BatRoster, and that player's
        ' UIDS is searched for in PitchRoster from index 1.
        Dim BatSlot As Integer = glSub.Lineup(Slot)
        Dim PitcherOK As Boolean = False
        With glGame(glData.RTSGame).glTeam(bat)
            For i = 1 To .PitchRoster.Count - 1
                If .PitchRoster(i).UIDS = .BatRoster(BatSlot).UIDS Then
                    glSub.OldPitcher = i
                    PitcherOK = True
                    Exit For
                End If
            Next i
        End With
        ' A player with no PitchRoster entry cannot become the pitcher, so the click does nothing
        ' and nothing is redrawn.
        If PitcherOK = False Then Exit Sub

        If Slot <> glSub.PitcherSlot Then
            ' With no DH, or once the DH is already dropped, position 1 simply moves: the old
            ' pitcher slot is cleared and the clicked slot gets it.
            If glGA(glData.RTSGame).Team(bat).DH = 0 Or glSub.DHOff Then
                glSub.Field(glSub.PitcherSlot) = 0
                glSub.PitcherSlot = Slot
                glSub.Field(Slot) = 1
            Else
                ' Moving the pitcher into the batting order ends the DH. The DH (position 10)
                ' takes over whatever position the new pitcher's slot held. Only the working copy
                ' drops the DH here; MakeNewSubs ends it in the game on Confirm.
                glSub.DHOff = True
                ' For example, if slot 4 plays position 7 and slot 6 holds the DH (10), clicking
                ' slot 4 gives slot 6 position 7 and slot 4 position 1.
                Dim HoldPos As Integer = glSub.Field(Slot)
                For i = 1 To 9
                    If glSub.Field(i) = 10 Then glSub.Field(i) = HoldPos
                Next i
                glSub.PitcherSlot = Slot
                glSub.Field(Slot) = 1
            End If
        Else
            ' Clicking the current pitcher slot only sets position 1 there again.
            glSub.Field(Slot) = 1
        End If

        DisplayLineupSubs()
        Select Case glSub.Showing
            Case enumSubs.Bullpen, enumSubs.SubBullpen
                ShowBullpen()
            Case enumSubs.PH
                ShowSubPH()
            Case enumSubs.FieldSub
                ShowSubField()
        End Select
    End Sub

    ''' <summary>
    ''' Gives the clicked slot the position picked by SubNewPosSel_Click. Nothing changes until a
    ''' position is picked, and the pitcher slot cannot be given another position here.
    ''' </summary>
    Public Sub SubPos_ClickNew(sender As Object, e As MouseButtonEventArgs)
        Dim Slot = CType(sender, FrameworkElement).Tag
        ' Marking the event handled keeps the click from also reaching the parent elements' mouse
        ' handlers.
        e.Handled = True
        If glSub.PosSel > 0 And Val(Slot) <> glSub.PitcherSlot Then
            ' Each position is held by at most one slot, so the picked position is first taken
            ' from whichever slot had it, leaving that slot at 0.
            For i = 1 To 9
                If glSub.Field(i) = glSub.PosSel Then glSub.Field(i) = 0
            Next i
            glSub.Field(Val(Slot)) = glSub.PosSel
            ' Clearing the pick means each pick applies to a single slot click.
            glSub.PosSel = 0
        End If
        DisplayLineupSubs()
        Select Case glSub.Showing
            Case enumSubs.Bullpen, enumSubs.SubBullpen
                ShowBullpen()
            Case enumSubs.PH
                ShowSubPH()
            Case enumSubs.FieldSub
                ShowSubField()
        End Select
    End Sub

    Public Sub SubNewPosSel_Click(sender As Object, e As RoutedEventArgs)
        ' Only records the pick; SubPos_ClickNew applies it on the next slot click.
        glSub.PosSel = Val(CType(sender, FrameworkElement).Tag)
        DisplayLineupSubs()
    End Sub

    Public Sub SubPitcherPlus_Click(sender As Object, e As RoutedEventArgs)
        Dim Secondary = CType(sender, FrameworkElement).Tag
        ' A Tag of "1" toggles the pitcher list and any other Tag toggles the lineup list. Unlike
        ' the other handlers, this one also redraws the PR panel.
        If Secondary = "1" Then
            glSub.ShowPitchers = Not (glSub.ShowPitchers)
        Else
            glSub.ShowLineup = Not (glSub.ShowLineup)
        End If
        Select Case glSub.Showing
            Case enumSubs.Bullpen, enumSubs.SubBullpen
                ShowBullpen()
            Case enumSubs.PH
                ShowSubPH()
            Case enumSubs.FieldSub
                ShowSubField()
            Case enumSubs.PR
                ShowSubPR()
        End Select
    End Sub

    ''' <summary>
    ''' Returns the BatRoster index whose UIDS matches PitchRoster(glSub.OldPitcher), so OldPitcher
    ''' must be set first. It returns 0 when no batting entry matches.
    ''' </summary>
    Public Function fGetPitchBatSub() As Integer
        Dim PitchUID As String = glGame(glData.RTSGame).glTeam(1 - glGame(glData.RTSGame).Bat).PitchRoster(glSub.OldPitcher).UIDS
        Dim j As Integer
        For i = 1 To glGame(glData.RTSGame).glTeam(1 - glGame(glData.RTSGame).Bat).BatRoster.Count - 1
            Dim BatUID As String = glGame(glData.RTSGame).glTeam(1 - glGame(glData.RTSGame).Bat).BatRoster(i).UIDS
            If BatUID = PitchUID Then
                j = i
                Exit For
            End If
        Next i
        Return j
    End Function

    ''' <summary>
    ''' Puts the player held in QuickSubID into the clicked slot; while QuickSubID is 0 nothing
    ''' happens.
    ''' </summary>
    Public Sub SubPosChanged_New(sender As Object, e As MouseButtonEventArgs)
        Dim Slot = CType(sender, FrameworkElement).Tag
        e.Handled = True
        'Make sure we have a player listed
        With glGame(glData.RTSGame)
            If .QuickSubID > 0 Then
                ' Relies on enum order: any Showing value above SubBullpen is treated as the
                ' lineup area.
                If glSub.Showing > enumSubs.SubBullpen Then 'Was being done from the Lineup area

                    ' Replacing whoever holds the pitcher slot leaves the copy with no pitcher
                    ' slot and no old pitcher until one is chosen again.
                    If Val(Slot) = glSub.PitcherSlot Then
                        glSub.PitcherSlot = 0
                        glSub.OldPitcher = 0
                        glSub.Field(Val(Slot)) = 0
                    End If
                    glSub.Lineup(Val(Slot)) = .QuickSubID
                    .QuickSubID = 0
                Else 'Was being done from the Bullpen
                    ' From the bullpen, QuickSubID is a PitchRoster index. It is stored as
                    ' OldPitcher and turned into the matching BatRoster index through
                    ' fGetPitchBatSub.
                    glSub.OldPitcher = .QuickSubID
                    glSub.Lineup(Val(Slot)) = fGetPitchBatSub()
                    ' Position 1 moves from the previous pitcher slot to the clicked one.
                    glSub.Field(glSub.PitcherSlot) = 0
                    glSub.Field(Val(Slot)) = enumPositions.Pitcher
                    glSub.PitcherSlot = Val(Slot)
                End If
                DisplayLineupSubs()
                Select Case glSub.Showing
                    Case enumSubs.Bullpen, enumSubs.SubBullpen
                        ShowBullpen()
                    Case enumSubs.PH
                        ShowSubPH()
                    Case enumSubs.FieldSub
                        ShowSubField()
                End Select
            End If
        End With

    End Sub

    ''' <summary>
    ''' Creating a new c_Sub throws away earlier unconfirmed edits before the copy is filled from
    ''' the game.
    ''' </summary>
    Public Sub ShowFullSubs()
        glSub = New c_Sub
        Dim bat As Integer = 1 - glGame(glData.RTSGame).Bat
        glGame(glData.RTSGame).QuickSubID = 0
        For i = 1 To 9
            With glGA(glData.RTSGame).Team(bat)
                ' Each slot stores the BatStats id and current field position of the player
                ' batting there. The pitcher slot and the current pitcher's PitchStats id are
                ' copied along with them.
                Dim BatStat As c_BatStats = .BatStats(glGame(glData.RTSGame).Team(bat).Lineup(i))
                glSub.Lineup(i) = BatStat.id
                glSub.Field(i) = BatStat.Field.POS
                glSub.OldPitcher = glGA(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).PitchStats(glGame(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).PitcherUp).id
                glSub.PitcherSlot = glGame(glData.RTSGame).Team(bat).PitcherSlot
            End With
        Next i
        glSub.Full = True
        ' Switches the visible panels to the lineup editor and clears any re-roll controls left
        ' from play.
        glSeasonW.g_ReplayNetwork.Visibility = Visibility.Collapsed
        glSeasonW.bdr_Lineup1.Visibility = Visibility.Visible
        glSeasonW.bdr_BallparkCard.Visibility = Visibility.Hidden
        glSeasonW.bdr_BallparkCard2D6.Visibility = Visibility.Hidden
        glSeasonW.stk_ReRolls.Children.Clear()
        glSeasonW.g_Lineups.Visibility = Visibility.Visible
        DisplayLineupSubs()
        ' DisplayLineupSubs runs before Showing is set, and the field panel is shown first.
        glSub.Showing = 4
        ShowSubField()
    End Sub

    ''' <summary>
    ''' Switches to the mode in the sender's Tag, then redraws the current batter's and pitcher's
    ''' cards before the chosen panel.
    ''' </summary>
    Public Sub FullSub_Click(sender As Object, e As MouseButtonEventArgs)
        e.Handled = True
        glSub.Showing = Val(CType(sender, FrameworkElement).Tag)
        Dim j As Integer = 1
        ShowBatCard(j, fGetBatter(glGame(glData.RTSGame).Bat).ID, False, Nothing, Nothing, Nothing)
        ' j is set back to 1 so the pitcher card gets the same first argument as the batter card.
        j = 1
        ShowPitchCard(j, fGetPitcher(1 - glGame(glData.RTSGame).Bat, -1).id, fGetTiredNote(), Nothing, Nothing, Nothing, glGame(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).PitcherUp)
        Select Case glSub.Showing
            Case enumSubs.Bullpen, enumSubs.SubBullpen
                ShowBullpen()
            Case enumSubs.PH
                ShowSubPH()
            Case enumSubs.FieldSub
                ShowSubField()
        End Select
    End Sub

    ''' <summary>
    ''' Returns False unless all nine slots have a player and a position from 1 to 10, and none of
    ''' those players is injured or ejected.
    ''' </summary>
    Public Function fSubNewOK() As Boolean
        'Make sure everyone is there
        Dim OK As Boolean = True
        Dim bat As Integer = 1 - glGame(glData.RTSGame).Bat
        For i = 1 To 9
            If glSub.Field(i) > 10 Or glSub.Field(i) = enumPositions.None Then OK = False
            If glSub.Lineup(i) = 0 Then OK = False
        Next i
        For i = 1 To 9
            For j = 1 To glGA(glData.RTSGame).Team(bat).BatStats.Count - 1
                If glSub.Lineup(i) = glGA(glData.RTSGame).Team(bat).BatStats(j).id Then
                    If glGA(glData.RTSGame).Team(bat).BatStats(j).Injured Or glGA(glData.RTSGame).Team(bat).BatStats(j).Ejected Then
                        OK = False
                        ' Exit For only leaves the inner search. The outer loop still checks the
                        ' other slots, but OK is already False.
                        Exit For
                    End If
                End If
            Next j
        Next i
        Select Case glSub.Showing
            Case enumSubs.Bullpen, enumSubs.SubBullpen 'Bullpen
                Dim NewPID As Integer = glGA(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).PitchStats(glGame(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).PitcherUp).id
                Dim ID As Integer = glGame(glData.RTSGame).glTeam(1 - glGame(glData.RTSGame).Bat).PitchRoster(NewPID).UID
                ' In the bullpen modes the change is valid only if the chosen pitcher differs from
                ' the one now pitching.
                If glSub.OldPitcher = NewPID Then OK = False
                ' NeedSub is cleared only when the result is True.
                If OK Then glGame(glData.RTSGame).Team(bat).NeedSub = False
            Case Else
                Dim SubHasChanged As Boolean = False
                ' In every other mode a new player or position in any one slot counts as a change.
                ' For example, two fielders swapping positions with the same nine players still
                ' counts.
                For i = 1 To 9
                    Dim OldPos As Integer = glGA(glData.RTSGame).Team(bat).BatStats(glGame(glData.RTSGame).Team(bat).Lineup(i)).Field.POS
                    Dim NewPos As Integer = glSub.Field(i)
                    Dim OldLineupPos As Integer = glGame(glData.RTSGame).Team(bat).Lineup(i)
                    Dim OldBatsId As Integer = glGA(glData.RTSGame).Team(bat).BatStats(OldLineupPos).id
                    Dim NewBatsID As Integer = glSub.Lineup(i)
                    If NewBatsID <> OldBatsId Or NewPos <> OldPos Then
                        SubHasChanged = True
                        Exit For
                    End If
                Next i
                ' Confirming an unchanged lineup returns False.
                If SubHasChanged = False Then OK = False
        End Select
        Return OK
    End Function
#End Region


End Module
