' Builds and runs the team profile pages of the season window. ShowTeamProfile sizes the lineup
' area, stores the chosen page in glData.TeamProfile, draws that page and then rebuilds the
' header. ShowTeamProfileHeader draws the five page tabs and the profile buttons. Team_Admin
' handles those buttons by flipping flags on the current team's Profile or by loading or saving
' the manager file, then redraws. Grid cells made by AddProfileBorder carry an "ID-selector" Tag;
' Profile_Click reads it, changes the matching pitcher, batter or team value through
' UpdateProfile, and rewrites the cell's text.
Imports System.IO
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Media

Module Display_Team_Profile

    'This module for the Team Profile screens that will be display from the Season Team Button.
    Public Sub ShowTeamProfile(ID As Integer)


        ' The scroll area may grow to the full window height, but it starts at 70% of it.
        glSeasonW.sv_teamlineup.MaxHeight = glSeasonW.ActualHeight
        glSeasonW.sv_teamlineup.Height = glSeasonW.ActualHeight * 0.7

        glSeasonW.sv_teamlineup.Margin = New Thickness(fGetMargin(10), 0, 0, fGetMargin(10))
        glSeasonW.g_Team_Lineup_Selection_Header.Margin = New Thickness(fGetMargin(10), 0, 0, 0)

        ' This is stored before the header is drawn, so the header can highlight this page and
        ' Team_Admin can redraw the same page later.
        glData.TeamProfile = ID

        ' IDs 3 and 4 share one display routine. An ID outside 1 to 5 draws no page but still
        ' rebuilds the header.
        Select Case ID
            Case 1
                Display_Team_Profile_Bat.ShowTeamBatProfile(True)

            Case 2
                ShowTeamRotation()

            Case 3, 4
                ShowTeamInfieldProfile()

            Case 5
                ShowTeamOptionProfile()

        End Select

        ShowTeamProfileHeader()

        ' The lineup footer and header belong to the lineup view, so they are hidden while a
        ' profile page is shown.
        glSeasonW.g_Team_Lineup_Footer.Visibility = Visibility.Collapsed
        glSeasonW.g_lineup_HeaderT.Visibility = Visibility.Collapsed
    End Sub


    Public Sub ShowTeamProfileHeader()

        With glSeasonW.stk_Team_Lineup_Header
            ' The header is cleared first so repeated calls replace its children instead of
            ' stacking them.
            .Children.Clear()
            .Height = glSeasonW.ActualHeight / 40
            .Margin = New Thickness(fGetMargin(10), fGetMargin(5), 0, 0)

            ' Tab i matches the page ID used by ShowTeamProfile, and Format(i) becomes the tab's
            ' tag.
            For i = 1 To 5
                Dim lines As String() = Split("Batting:Pitching:Infield:Outfield+Catcher:Team", ":")
                Dim BorderBackground As Brush = New SolidColorBrush(GetTeamColor(glData.Team))
                Dim TextColor As Brush = New SolidColorBrush(GetTeamColor(glData.Team, 2))
                Dim BorderBackground2 As Brush = New SolidColorBrush(GetTeamColor(glData.Team, 2))

                ' The selected tab swaps the team colours. It gets the secondary colour as
                ' background and the primary colour as text, while the other tabs keep the primary
                ' background. For example, with TeamProfile = 2, only "Pitching" is inverted.
                If i = glData.TeamProfile Then
                    BorderBackground = BorderBackground2
                    TextColor = New SolidColorBrush(GetTeamColor(glData.Team))
                End If

                'LABEL
                .Children.Add(MenuBorder(Format(i), lines(i - 1), BorderBackground2, TextColor, BorderBackground, ""))
            Next
        End With

        With glTeamsDB(glData.Team)
            ' The manager file path is built from the season year plus the team's own Year and
            ' trimmed Name, under seasons\<year>\Managers, with the extension .mgr.
            Dim FullName As String = glUserPath & "seasons\" & glYear & "\Managers\" & glYear & "_" & Format(.Year) & "_" & Trim(.Name) & ".mgr"

            ' Tags "1" to "5" are read back by Team_Admin through Val. Load Profile receives
            ' File.Exists(FullName) where the other buttons receive True.
            glSeasonW.stk_Team_Lineup_Header.Children.Add(AddButton("Use Profile", "1", 46, 0, 0, True, .Profile.UseProfile))
            glSeasonW.stk_Team_Lineup_Header.Children.Add(AddButton("Use Def Profile", "2", 46, 0, 0, True, .Profile.UseDefprofile))
            glSeasonW.stk_Team_Lineup_Header.Children.Add(AddButton("Load Profile", "3", 46, 0, 0, File.Exists(FullName)))
            glSeasonW.stk_Team_Lineup_Header.Children.Add(AddButton("Save Profile", "4", 46, 0, 0, True))
            glSeasonW.stk_Team_Lineup_Header.Children.Add(AddButton("AutoSave Profile", "5", 46, 0, 0, True, .Profile.AutoSave))
        End With
    End Sub

    ''' <summary>
    ''' Tag is read as Object, and Val turns the button's string tag into the case number.
    ''' </summary>
    Public Sub Team_Admin(sender As Object, e As RoutedEventArgs)
        Dim ival As Object = DirectCast(sender, FrameworkElement).Tag

        Select Case Val(ival)
            Case 1
                ' UseProfile changes how page content is drawn (Profile_Click selector 6 checks
                ' it), so the current page is redrawn as well as the header.
                glTeamsDB(glData.Team).Profile.UseProfile = Not (glTeamsDB(glData.Team).Profile.UseProfile)
                ShowTeamProfile(glData.TeamProfile)
                ShowTeamProfileHeader()

            Case 2
                ' Only the header is rebuilt here, because no page content is redrawn for this
                ' flag.
                glTeamsDB(glData.Team).Profile.UseDefprofile = Not (glTeamsDB(glData.Team).Profile.UseDefprofile)
                ShowTeamProfileHeader()

            Case 3
                ' The page is redrawn after loading so the loaded values show in the cells.
                LoadManager_V4(glData.Team)
                ShowTeamProfile(glData.TeamProfile)

                RooMessage("Manager Profile", "Profile Loaded.")

            Case 4
                SaveManager_V4(glData.Team)
                ShowTeamProfile(glData.TeamProfile)

                RooMessage("Manager Profile", "Profile Saved.")

            Case 5
                glTeamsDB(glData.Team).Profile.AutoSave = Not (glTeamsDB(glData.Team).Profile.AutoSave)
                ShowTeamProfile(glData.TeamProfile)

        End Select
        ' This runs after every case, including tags that match no case.
        ShowAVButtons()
    End Sub

    ''' <summary>
    ''' Makes one square clickable cell, one fiftieth of the window height on each side. Tag must
    ''' have the form "ID-selector" for Profile_Click to parse it.
    ''' </summary>
    Public Sub AddProfileBorder(g As Grid, Text As String, Row As Integer, Col As Integer, Tag As String)
        Dim b As Border = New Border()

        Grid.SetColumn(b, Col)
        Grid.SetRow(b, Row)

        b.Height = glSeasonW.ActualHeight / 50
        b.Width = b.Height
        b.Margin = New Thickness(2)

        b.BorderBrush = New SolidColorBrush(GetTeamColor(glData.Team, 2))
        b.BorderThickness = New Thickness(1)
        b.Tag = Tag

        g.Children.Add(b)

        ' MouseDown is attached to the Border, so the handler's sender is the Border even when the
        ' inner TextBlock is clicked.
        AddHandler b.MouseDown, AddressOf Profile_Click

        Dim tb As TextBlock = New TextBlock()
        tb.Foreground = Brushes.Black
        tb.Background = Brushes.Transparent
        tb.FontSize = GetFontSize(11)

        ' A stored value of "0" is shown as an empty cell.
        If Text = "0" Then Text = ""

        tb.Text = Text

        tb.TextAlignment = TextAlignment.Center
        tb.TextWrapping = TextWrapping.Wrap
        tb.FontWeight = FontWeights.Bold
        tb.VerticalAlignment = VerticalAlignment.Center
        tb.Tag = Tag
        tb.FontSize = GetFontSize(11)

        b.Child = tb
    End Sub

    Public Sub Profile_Click(sender As Object, e As Input.MouseEventArgs)
        ' A right click raises a value and any other button lowers it (see UpdateProfile).
        Dim RB As Boolean = e.RightButton = Input.MouseButtonState.Pressed
        Dim myData As String() = Split(DirectCast(sender, FrameworkElement).Tag, "-")
        Dim b As Border = sender

        Dim ID As Integer = Val(myData(0))
        Dim SelValue As Integer = Val(myData(1))

        Dim AddValue As String = ""
        Dim SubSelect As Integer = 0


        ' Selectors above 220 pick a BlowOut slot and those from 211 to 220 pick a DefSub slot.
        ' For example, a Tag of "12-213" gives ID 12, SelValue 21 and SubSelect 3, which toggles
        ' DefSub(3).
        If SelValue > 220 Then
            SubSelect = SelValue - 220
            SelValue = 22
        ElseIf SelValue > 210 Then
            SubSelect = SelValue - 210
            SelValue = 21

        End If

        Select Case SelValue
            Case 1
                ' While StarterP is 0 and fRotationFull(1) is True, the click changes nothing.
                ' Otherwise the value moves within 0 to 5, and the cell shows it only when it is
                ' above 0. Selectors 3 to 8 and 31 to 33 follow the same pattern with their own
                ' slot numbers and a range of 0 to 6.
                If Not (glPitchersDB(ID).Profile.StarterP = 0 And fRotationFull(1) = True) Then UpdateProfile(glPitchersDB(ID).Profile.StarterP, RB, 0, 5)
                If glPitchersDB(ID).Profile.StarterP > 0 Then AddValue = glPitchersDB(ID).Profile.StarterP

            Case 2
                UpdateProfile(glPitchersDB(ID).Profile.HookS, RB, -1, 1)
                ' HookS runs from -1 to 1, and the +2 offset into "E L" shows it as "E", a blank
                ' or "L".
                AddValue = Mid("E L", glPitchersDB(ID).Profile.HookS + 2, 1)

            Case 3
                If Not (glPitchersDB(ID).Profile.LongRelief = 0 And fRotationFull(2) = True) Then UpdateProfile(glPitchersDB(ID).Profile.LongRelief, RB, 0, 6)
                If glPitchersDB(ID).Profile.LongRelief > 0 Then AddValue = glPitchersDB(ID).Profile.LongRelief

            Case 4
                If Not (glPitchersDB(ID).Profile.MiddleRelief = 0 And fRotationFull(3) = True) Then UpdateProfile(glPitchersDB(ID).Profile.MiddleRelief, RB, 0, 6)
                If glPitchersDB(ID).Profile.MiddleRelief > 0 Then AddValue = glPitchersDB(ID).Profile.MiddleRelief

            Case 5
                If Not (glPitchersDB(ID).Profile.Setup = 0 And fRotationFull(4) = True) Then UpdateProfile(glPitchersDB(ID).Profile.Setup, RB, 0, 6)
                If glPitchersDB(ID).Profile.Setup > 0 Then AddValue = glPitchersDB(ID).Profile.Setup

            Case 6
                ' With UseProfile off, the click just toggles the Closer flag and shows "Y". With
                ' it on, Closer works as a numbered slot like the other relief roles.
                If glTeamsDB(glData.Team).Profile.UseProfile = False Then
                    'Standard Closer Option
                    glPitchersDB(ID).Closer = Not (glPitchersDB(ID).Closer)
                    AddValue = ""
                    If glPitchersDB(ID).Closer = True Then AddValue = "Y"

                Else
                    If Not (glPitchersDB(ID).Profile.Closer = 0 And fRotationFull(5) = True) Then UpdateProfile(glPitchersDB(ID).Profile.Closer, RB, 0, 6)
                    If glPitchersDB(ID).Profile.Closer > 0 Then AddValue = glPitchersDB(ID).Profile.Closer

                End If

            Case 7
                If Not (glPitchersDB(ID).Profile.Loogy = 0 And fRotationFull(6) = True) Then UpdateProfile(glPitchersDB(ID).Profile.Loogy, RB, 0, 6)
                If glPitchersDB(ID).Profile.Loogy > 0 Then AddValue = glPitchersDB(ID).Profile.Loogy

            Case 8
                If Not (glPitchersDB(ID).Profile.MopUp = 0 And fRotationFull(7) = True) Then UpdateProfile(glPitchersDB(ID).Profile.MopUp, RB, 0, 6)
                If glPitchersDB(ID).Profile.MopUp > 0 Then AddValue = glPitchersDB(ID).Profile.MopUp

            Case 9
                UpdateProfile(glPitchersDB(ID).Profile.HookR, RB, -1, 1)
                AddValue = Mid("E L", glPitchersDB(ID).Profile.HookR + 2, 1)

            Case 10
                UpdateProfile(glBattersDB(ID).Profile.Bunt, RB, -2, 1)
                ' Bunt runs from -2 to 1, and the +3 offset into "XL H" gives "X", "L", a blank or
                ' "H".
                AddValue = Mid("XL H", glBattersDB(ID).Profile.Bunt + 3, 1)

            Case 11
                UpdateProfile(glBattersDB(ID).Profile.HR, RB, -2, 1)
                AddValue = Mid("XL H", glBattersDB(ID).Profile.HR + 3, 1)

            Case 12, 13
                ' Selectors 12 and 13 map to PH(0) and PH(1).
                UpdateProfile(glBattersDB(ID).Profile.PH(SelValue - 12), RB, 0, 5)
                If glBattersDB(ID).Profile.PH(SelValue - 12) > 0 Then AddValue = glBattersDB(ID).Profile.PH(SelValue - 12)

            Case 14
                ' 1 - x flips a 0/1 flag, and Mid(" Y", x + 1) shows a blank for 0 and "Y" for 1.
                glBattersDB(ID).Profile.Key = 1 - glBattersDB(ID).Profile.Key
                AddValue = Mid(" Y", glBattersDB(ID).Profile.Key + 1, 1)

            Case 15
                glBattersDB(ID).Profile.PR = 1 - glBattersDB(ID).Profile.PR
                AddValue = Mid(" Y", glBattersDB(ID).Profile.PR + 1, 1)

            Case 16 To 20
                ' Selectors 16 to 19 toggle NoSub(1) to NoSub(4), and selector 20 toggles
                ' NoSub(5).
                glBattersDB(ID).Profile.NoSub(SelValue - 15) = 1 - glBattersDB(ID).Profile.NoSub(SelValue - 15)
                ' Toggling NoSub(5) copies its value to slots 1 to 4 and redraws the whole batting
                ' page. "NEVER" then stops this cell from being overwritten afterwards.
                If SelValue = 20 Then
                    For i = 1 To 4
                        glBattersDB(ID).Profile.NoSub(i) = glBattersDB(ID).Profile.NoSub(5)
                    Next

                    DisplayTeamBatProfile()
                    AddValue = "NEVER"
                Else
                    AddValue = Mid(" Y", glBattersDB(ID).Profile.NoSub(SelValue - 15) + 1, 1)
                End If

            Case 21
                glBattersDB(ID).Profile.DefSub(SubSelect) = 1 - glBattersDB(ID).Profile.DefSub(SubSelect)
                AddValue = Mid(" Y", glBattersDB(ID).Profile.DefSub(SubSelect) + 1, 1)

            Case 22
                glBattersDB(ID).Profile.BlowOut(SubSelect) = 1 - glBattersDB(ID).Profile.BlowOut(SubSelect)
                AddValue = Mid(" Y", glBattersDB(ID).Profile.BlowOut(SubSelect) + 1, 1)
            Case 31
                If Not (glPitchersDB(ID).Profile.Setup8 = 0 And fRotationFull(8) = True) Then UpdateProfile(glPitchersDB(ID).Profile.Setup8, RB, 0, 6)
                If glPitchersDB(ID).Profile.Setup8 > 0 Then AddValue = glPitchersDB(ID).Profile.Setup8
            Case 32
                If Not (glPitchersDB(ID).Profile.Setup9 = 0 And fRotationFull(9) = True) Then UpdateProfile(glPitchersDB(ID).Profile.Setup9, RB, 0, 6)
                If glPitchersDB(ID).Profile.Setup9 > 0 Then AddValue = glPitchersDB(ID).Profile.Setup9
            Case 33
                If Not (glPitchersDB(ID).Profile.Setup10 = 0 And fRotationFull(10) = True) Then UpdateProfile(glPitchersDB(ID).Profile.Setup10, RB, 0, 6)
                If glPitchersDB(ID).Profile.Setup10 > 0 Then AddValue = glPitchersDB(ID).Profile.Setup10

            Case 34
                glPitchersDB(ID).Profile.Platoon = 1 - glPitchersDB(ID).Profile.Platoon
                AddValue = Mid(" Y", glPitchersDB(ID).Profile.Platoon + 1, 1)

            Case 51
                ' This is a team-wide setting, so ID is not used. The value runs from -1 to 1 and
                ' shows as "L", a blank or "H".
                UpdateProfile(glTeamsDB(glData.Team).Profile.PHProfile, RB, -1, 1)
                AddValue = Mid("L H", glTeamsDB(glData.Team).Profile.PHProfile + 2, 1)

            Case 52
                UpdateProfile(glTeamsDB(glData.Team).Profile.PRProfile, RB, -1, 1)
                AddValue = Mid("L H", glTeamsDB(glData.Team).Profile.PRProfile + 2, 1)

            Case 53
                UpdateProfile(glTeamsDB(glData.Team).Profile.IBBProfile, RB, -1, 1)
                AddValue = Mid("L H", glTeamsDB(glData.Team).Profile.IBBProfile + 2, 1)

            Case 99
                glPitchersDB(ID).Profile.NoReliefNew = 1 - glPitchersDB(ID).Profile.NoReliefNew
                AddValue = Mid(" Y", glPitchersDB(ID).Profile.NoReliefNew + 1, 1)

        End Select

        ' A selector with no case leaves AddValue empty, which blanks the cell. The new TextBlock
        ' gets no Tag, but clicks still reach the Border's handler.
        If AddValue <> "NEVER" Then

            Dim textId As New TextBlock()
            textId.Foreground = Brushes.Black
            textId.Background = Brushes.Transparent
            textId.FontSize = GetFontSize(11)
            textId.Text = AddValue
            textId.TextAlignment = TextAlignment.Center
            textId.TextWrapping = TextWrapping.Wrap
            textId.VerticalAlignment = VerticalAlignment.Center
            textId.FontSize = GetFontSize(11)
            textId.FontWeight = FontWeights.Bold

            b.Child = textId
        End If

    End Sub


    ''' <summary>
    ''' Changes the caller's field in place through ByRef, moving it one step and clamping it to
    ''' iMin..iMax. For example, a right click at 6 with a max of 6 gives 7, clamped back to 6, and
    ''' a left click at 0 with a min of 0 stays at 0.
    ''' </summary>
    Public Sub UpdateProfile(ByRef Stat As Integer, RB As Boolean, iMin As Integer, iMax As Integer)
        If RB = True Then
            Stat = Stat + 1
        Else

            Stat = Stat - 1
        End If
        If Stat > iMax Then Stat = iMax
        If Stat < iMin Then Stat = iMin
    End Sub

End Module
