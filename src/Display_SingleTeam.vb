' Builds and runs a modal setup dialog for a single-team draft, then hands the result to the draft
' screens. SingleTeamStart opens the dialog through DisplaySingleTeam. That method resets
' glTeamsDB to two new entries and fills a grid with controls that all edit glTeamsDB(1): name
' text boxes, a designated-hitter check box, park and colour-template lists, home and road colour
' previews, and colour buttons. The handlers below write each change straight into glTeamsDB(1)
' and repaint the previews held in mHome and mRoad. SingleTeamCancel and SingleTeamDraft close the
' dialog kept in msg; the first returns to the draft display and the second builds a new
' single-team glDraft and starts it.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Media

Module Display_SingleTeam
    ''' <summary>
    ''' While True, ST_TB_Changed ignores text edits; DisplaySingleTeam raises it before building
    ''' the text boxes and lowers it inside that loop.
    ''' </summary>
    Private mLock As Boolean
    ''' <summary>
    ''' The dialog currently shown; DisplaySingleTeam replaces it on every call, and the cancel and
    ''' draft handlers close whichever one is current.
    ''' </summary>
    Private msg As New w_message
    ''' <summary>
    ''' Home and road colour previews; every colour handler repaints them, so DisplaySingleTeam must
    ''' have created them before any of those handlers run.
    ''' </summary>
    Private mHome As Border
    Private mRoad As Border
    Public Sub SingleTeamStart(sender As Object, e As System.Windows.RoutedEventArgs)
        ' Marking the event handled stops it bubbling further; the call below then blocks until
        ' the dialog closes.
        e.Handled = True
        DisplaySingleTeam()
    End Sub
    Public Sub SingleTeamCancel(sender As Object, e As System.Windows.RoutedEventArgs)
        e.Handled = True
        ' Closing the dialog ends the ShowDialog call in DisplaySingleTeam before the draft
        ' display is shown.
        msg.Close()
        Display_Draft.ShowDraft()
    End Sub
    Public Sub SingleTeamDraft(sender As Object, e As System.Windows.RoutedEventArgs)
        e.Handled = True
        msg.Close()

        glYear = "Single Team Draft"
        DisplayDraftHeader()

        ' A new c_Draft replaces any earlier one; Teams is still cleared first, so it ends with
        ' exactly the two c_DraftAI entries added below.
        glDraft = New c_Draft
        glDraft.SingleTeam = True

        glDraft.Teams.Clear()
        glDraft.AI_Games = 162
        glDraft.Teams.Add(New c_DraftAI)
        glDraft.Teams.Add(New c_DraftAI)


        SetDraftStart()
        ShowDraftStart()
    End Sub
    Public Sub DisplaySingleTeam()
        ' A fresh window on each call, so no controls carry over from an earlier visit; its width
        ' is a sixth of the season window, e.g. 200 when that is 1200 wide.
        msg = New w_message
        msg.SizeToContent = System.Windows.SizeToContent.Height
        msg.Owner = glSeasonW
        msg.Width = glSeasonW.ActualWidth / 6
        msg.bdr_message.BorderThickness = New Thickness(5)
        msg.bdr_message.BorderBrush = New SolidColorBrush(glColours.Background)
        msg.bdr_message.CornerRadius = New CornerRadius(GetThickness(8))
        msg.bdr_message.Background = Brushes.White
        msg.Background = Brushes.Transparent

        Dim G As New Grid
        Dim stk As StackPanel

        ' The team list shrinks to two new entries; index 1 is the only one edited here, and
        ' glData.Team points at it.
        glTeamsDB.Clear()
        glTeamsDB.Add(New c_TeamsDB)
        glTeamsDB.Add(New c_TeamsDB)
        glData.Team = 1

        SortTeamNames()
        ' Colours are packed as R + G*256 + B*65536, the layout the colour pickers below write, so
        ' 16777215 is white and 0 is black. Index 0 (home) starts as white text on black, index 1
        ' (road) as black text on white.
        glTeamsDB(1).Profile = New c_ProfileT_DB
        glTeamsDB(1).ForeColour(0) = 16777215
        glTeamsDB(1).BackColour(0) = 0
        glTeamsDB(1).ForeColour(1) = 0
        glTeamsDB(1).BackColour(1) = 16777215
        glTeamsDB(1).HighColour(0) = 16777215
        glTeamsDB(1).HighColour(1) = 0
        AddGridTB(G, "Single Team Draft", Brushes.Black, 0, 0, "CB", 13, 1, 1, "", "")

        SortParkNames()
        ' The first sorted park is the default, matching the park list's initial selection of item
        ' 0.
        glTeamsDB(1).Park = glParkSortFull(1)

        ' The prompts are stored as real values, so a box the user never edits leaves its prompt
        ' in the team record.
        With glTeamsDB(1)
            .Name = "Enter Team Name"
            .sName = "Abbreviation (i.e. PIT)"
            .ManagerOverride = "Enter Manager Name"
        End With

        msg.bdr_message.Child = G

        SetGrid(G, 11, 1, glSeasonW.ActualHeight / 25, "1")

        With glTeamsDB(1)
            mLock = True
            For i = 1 To 3
                Dim txt As New TextBox

                txt.Background = New SolidColorBrush(Colors.White)
                txt.Foreground = Brushes.Black
                txt.BorderBrush = Brushes.Black
                txt.BorderThickness = New Thickness(1)
                txt.VerticalAlignment = VerticalAlignment.Center
                txt.HorizontalAlignment = HorizontalAlignment.Left
                txt.FontSize = GetFontSize(11, False)
                txt.HorizontalContentAlignment = Windows.HorizontalAlignment.Left
                txt.Margin = New Thickness(2)

                Grid.SetRow(txt, i)
                ' The tag picks the field in ST_TB_Changed: 1 Name, 2 sName, 3 ManagerOverride.
                txt.Tag = Format(i)

                Select Case i
                    Case 1
                        ' The text is assigned before the handler is attached, so these initial
                        ' values never reach ST_TB_Changed.
                        txt.Text = .Name
                        AddHandler txt.TextChanged, AddressOf ST_TB_Changed
                    Case 2
                        txt.Text = .sName
                        AddHandler txt.TextChanged, AddressOf ST_TB_Changed
                    Case 3
                        txt.Text = .ManagerOverride
                        AddHandler txt.TextChanged, AddressOf ST_TB_Changed
                End Select
                txt.HorizontalAlignment = Windows.HorizontalAlignment.Stretch
                G.Children.Add(txt)
                mLock = False
            Next

            Dim tgl As New CheckBox

            Grid.SetRow(tgl, 4)
            tgl.Foreground = Brushes.Black
            tgl.VerticalAlignment = VerticalAlignment.Bottom
            tgl.Margin = New Thickness(6)

            Dim tb As New TextBlock

            tb.TextWrapping = TextWrapping.Wrap
            tb.FontSize = GetFontSize(11, False)
            tb.TextWrapping = TextWrapping.Wrap
            tb.VerticalAlignment = Windows.VerticalAlignment.Center
            tb.TextAlignment = TextAlignment.Left
            tb.Text = "Draft Designated Hitter"
            tb.TextAlignment = TextAlignment.Center
            tgl.Content = tb

            ' Both Checked and Unchecked go to STDH_Click, which flips the flag rather than
            ' reading the box.
            AddHandler tgl.Checked, AddressOf STDH_Click
            AddHandler tgl.Unchecked, AddressOf STDH_Click

            G.Children.Add(tgl)

            Dim parks As New ComboBox

            Grid.SetRow(parks, 5)
            parks.Margin = New Thickness(GetThickness(2))
            parks.Background = New SolidColorBrush(Colors.White)
            parks.Background.Opacity = 0.6
            parks.FontSize = GetFontSize(10, False)
            parks.Foreground = Brushes.Black
            parks.Height = glSeasonW.ActualHeight / 30

            ' Combo item k shows glParkSortFull(k+1), the offset ST_Park_Changed undoes; e.g. the
            ' third item (index 2) stands for glParkSortFull(3).
            For i = 1 To glParkDB.Count - 1
                With glParkDB(glParkSortFull(i))
                    Display_Stats_Main.AddComboItem(parks, CStr(.Year) & " " & .PName(0) & ", " & .City, "", False)
                End With
            Next

            glTeamsDB(1).Park = glParkSortFull(1)

            ' The index is set before the handler is attached, so this initial selection does not
            ' call ST_Park_Changed.
            parks.SelectedIndex = 0
            AddHandler parks.SelectionChanged, AddressOf ST_Park_Changed

            G.Children.Add(parks)

            Dim template As New ComboBox

            Grid.SetRow(template, 6)
            template.Margin = New Thickness(GetThickness(2))
            template.Background = New SolidColorBrush(Colors.White)
            template.Background.Opacity = 0.6
            template.FontSize = GetFontSize(10, False)
            template.Foreground = Brushes.Black
            template.Height = glSeasonW.ActualHeight / 30

            ' Item 0 is a prompt, so combo index i lines up directly with glTemplate(i);
            ' ST_Template_Changed ignores index 0.
            Display_Stats_Main.AddComboItem(template, "Color Template", "", False)
            For i = 1 To glTemplate.Count - 1
                With glTemplate(i)
                    Display_Stats_Main.AddComboItem(template, CStr(.Year) & " " & .Team, "", False)
                End With
            Next

            template.SelectedIndex = 0
            AddHandler template.SelectionChanged, AddressOf ST_Template_Changed

            G.Children.Add(template)

            stk = New StackPanel

            Grid.SetRow(stk, 7)
            G.Children.Add(stk)

            stk.Orientation = Orientation.Horizontal

            mHome = New Border
            mRoad = New Border

            stk.Children.Add(mHome)
            stk.Children.Add(mRoad)

            ' GetTeamColor reads the home colours and GetTeamColorR the road ones. Slot 1 is the
            ' text, 2 the background and 3 the border, the same slot numbers the colour handlers
            ' use.
            mHome.Background = New SolidColorBrush(GetTeamColor(1, 2))
            mHome.BorderBrush = New SolidColorBrush(GetTeamColor(1, 3))
            mHome.BorderThickness = New Thickness(GetThickness(3))
            mHome.Margin = New Thickness(GetThickness(1))
            mHome.Height = glSeasonW.ActualHeight / 30
            mHome.HorizontalAlignment = HorizontalAlignment.Center

            Dim tb1 As New TextBlock
            tb1.FontSize = GetFontSize(11, False)
            tb1.Text = " HOME "
            tb1.HorizontalAlignment = HorizontalAlignment.Center
            tb1.TextAlignment = TextAlignment.Center
            tb1.VerticalAlignment = VerticalAlignment.Center
            tb1.Foreground = New SolidColorBrush(GetTeamColor(1, 1))
            mHome.Child = tb1

            mRoad.Background = New SolidColorBrush(GetTeamColorR(1, 2))
            mRoad.BorderBrush = New SolidColorBrush(GetTeamColorR(1, 3))
            mRoad.BorderThickness = New Thickness(GetThickness(3))
            mRoad.Margin = New Thickness(GetThickness(2))
            mRoad.Height = glSeasonW.ActualHeight / 30
            mRoad.HorizontalAlignment = HorizontalAlignment.Center
            tb1 = New TextBlock
            tb1.FontSize = GetFontSize(12, False)
            tb1.Text = " ROAD "
            tb1.HorizontalAlignment = HorizontalAlignment.Center
            tb1.TextAlignment = TextAlignment.Center
            tb1.VerticalAlignment = VerticalAlignment.Center
            tb1.Foreground = New SolidColorBrush(GetTeamColorR(1, 1))
            mRoad.Child = tb1

            stk.HorizontalAlignment = HorizontalAlignment.Center
            stk = New StackPanel
            Grid.SetRow(stk, 8)
            G.Children.Add(stk)
            stk.Orientation = Orientation.Horizontal
            stk.HorizontalAlignment = HorizontalAlignment.Center

            Dim stk_row As New StackPanel
            stk_row.Orientation = Orientation.Horizontal

            ' Tags "1:1" to "1:3" mean team 1 and colour slots 1 to 3, the form ST_HomeColor_Click
            ' and ST_RoadColor_Click split on ':'. The two rows differ only in the number passed
            ' after the tag.
            stk_row.Children.Add(AddButton("F", Format(1) & ":1", 93, 0, 0, True, False, False, False, 1, False, CInt(glSeasonW.ActualWidth / 90), 1, False, False, False))
            stk_row.Children.Add(AddButton("B", Format(1) & ":2", 93, 0, 0, True, False, False, False, 1, False, CInt(glSeasonW.ActualWidth / 90), 1, False, False, False))
            stk_row.Children.Add(AddButton("H", Format(1) & ":3", 93, 0, 0, True, False, False, False, 1, False, CInt(glSeasonW.ActualWidth / 90), 1, False, False, False))
            stk_row.HorizontalAlignment = HorizontalAlignment.Center
            stk_row.VerticalAlignment = VerticalAlignment.Center
            stk_row.Margin = New Thickness(GetThickness(2))
            stk.Children.Add(stk_row)

            stk_row = New StackPanel
            stk_row.Orientation = Orientation.Horizontal
            stk_row.Children.Add(AddButton("F", Format(1) & ":1", 94, 0, 0, True, False, False, False, 1, False, CInt(glSeasonW.ActualWidth / 90), 1, False, False, False))
            stk_row.Children.Add(AddButton("B", Format(1) & ":2", 94, 0, 0, True, False, False, False, 1, False, CInt(glSeasonW.ActualWidth / 90), 1, False, False, False))
            stk_row.Children.Add(AddButton("H", Format(1) & ":3", 94, 0, 0, True, False, False, False, 1, False, CInt(glSeasonW.ActualWidth / 90), 1, False, False, False))
            stk_row.Margin = New Thickness(GetThickness(2))
            stk_row.VerticalAlignment = VerticalAlignment.Center
            stk_row.HorizontalAlignment = HorizontalAlignment.Center
            stk.Children.Add(stk_row)

            G.Children.Add(AddButton("Start Draft", "", 81, 9, 0, True, False, False, False, 1, False, CInt(glSeasonW.ActualWidth / 20), 1, False, False, False))
            G.Children.Add(AddButton("Cancel", "", 82, 10, 0, True, False, False, False, 1, False, CInt(glSeasonW.ActualWidth / 20), 1, False, False, False))
        End With

        ' Blocks until the window is closed, for example by SingleTeamCancel or SingleTeamDraft.
        msg.ShowDialog()

    End Sub
    Public Sub STDH_Click()
        ' 1 - DH swaps 0 and 1. It stays in step with the check box, which starts unchecked, only
        ' if DH is 0 when the dialog opens.
        glTeamsDB(1).DH = 1 - glTeamsDB(1).DH
    End Sub
    Public Sub ST_HomeColor_Click(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs)
        Dim it As String
        Dim x() As String
        ' The tag is "team:slot", e.g. "1:2" means team 1, background.
        it = CType(sender, FrameworkElement).Tag
        x = Split(it, ":")
        Dim diag As New ColorPickerControls.Dialogs.ColorPickerStandardDialog

        diag.InitialColor = GetTeamColor(CInt(Val(x(0))), CInt(Val(x(1))))
        diag.WindowStartupLocation = WindowStartupLocation.CenterScreen

        ' A colour is stored only if the dialog is accepted. Packing is R + G*256 + B*65536, e.g.
        ' pure blue (R 0, G 0, B 255) gives 16711680, and white gives 16777215.
        If diag.ShowDialog Then
            Select Case Val(x(1))
                Case 1
                    glTeamsDB(Val(x(0))).ForeColour(0) = CType(diag.SelectedColor.B * 256 * 256 + CType(diag.SelectedColor.G * 256 + diag.SelectedColor.R, Integer), ULong)
                Case 2
                    glTeamsDB(Val(x(0))).BackColour(0) = CType(diag.SelectedColor.B * 256 * 256 + CType(diag.SelectedColor.G * 256 + diag.SelectedColor.R, Integer), ULong)
                Case 3
                    glTeamsDB(Val(x(0))).HighColour(0) = CType(diag.SelectedColor.B * 256 * 256 + CType(diag.SelectedColor.G * 256 + diag.SelectedColor.R, Integer), ULong)
            End Select
        End If
        ' The preview is repainted whether or not a colour was chosen.
        mHome.Background = New SolidColorBrush(GetTeamColor(CInt(Val(x(0))), 2))
        mHome.BorderBrush = New SolidColorBrush(GetTeamColor(CInt(Val(x(0))), 3))
        Dim t As TextBlock
        t = CType(mHome.Child, TextBlock)
        t.Foreground = New SolidColorBrush(GetTeamColor(CInt(Val(x(0))), 1))
    End Sub
    ''' <summary>
    ''' Mirrors ST_HomeColor_Click, but it writes index 1 of each colour array and reads through
    ''' GetTeamColorR, so only the road colours and the mRoad preview change.
    ''' </summary>
    Public Sub ST_RoadColor_Click(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs)
        Dim it As String
        Dim x() As String
        it = CType(sender, FrameworkElement).Tag
        x = Split(it, ":")
        Dim diag As New ColorPickerControls.Dialogs.ColorPickerStandardDialog

        diag.InitialColor = GetTeamColorR(CInt(Val(x(0))), CInt(Val(x(1))))
        diag.WindowStartupLocation = WindowStartupLocation.CenterScreen

        If diag.ShowDialog Then
            Select Case Val(x(1))
                Case 1
                    glTeamsDB(Val(x(0))).ForeColour(1) = CType(diag.SelectedColor.B * 256 * 256 + CType(diag.SelectedColor.G * 256 + diag.SelectedColor.R, Integer), ULong)
                Case 2
                    glTeamsDB(Val(x(0))).BackColour(1) = CType(diag.SelectedColor.B * 256 * 256 + CType(diag.SelectedColor.G * 256 + diag.SelectedColor.R, Integer), ULong)
                Case 3
                    glTeamsDB(Val(x(0))).HighColour(1) = CType(diag.SelectedColor.B * 256 * 256 + CType(diag.SelectedColor.G * 256 + diag.SelectedColor.R, Integer), ULong)
            End Select
        End If
        mRoad.Background = New SolidColorBrush(GetTeamColorR(CInt(Val(x(0))), 2))
        mRoad.BorderBrush = New SolidColorBrush(GetTeamColorR(CInt(Val(x(0))), 3))
        Dim t As TextBlock
        t = CType(mRoad.Child, TextBlock)
        t.Foreground = New SolidColorBrush(GetTeamColorR(CInt(Val(x(0))), 1))
    End Sub

    Public Sub ST_TB_Changed(ByVal sender As Object, ByVal e As System.Windows.Controls.TextChangedEventArgs)
        e.Handled = True
        ' Edits made while DisplaySingleTeam holds the lock are dropped.
        If mLock = True Then Exit Sub
        Dim itx As String = CType(sender, TextBox).Text
        ' Val of the tag picks the field. Tag 0 would set Year through Val, so non-numeric text
        ' gives 0, and tag 4 would set Profile.EMail; the boxes built here carry only 1 to 3.
        Dim i As Integer = Val(CType(sender, TextBox).Tag)
        With glTeamsDB(1)
            Select Case i
                Case 0
                    .Year = Val(itx)
                Case 1
                    .Name = itx
                Case 2
                    .sName = itx
                Case 3
                    .ManagerOverride = itx
                Case 4
                    .Profile.EMail = itx
            End Select
        End With
    End Sub
    Private Sub ST_Template_Changed(sender As Object, e As SelectionChangedEventArgs)
        ' selectedindex is read late-bound. Index 0 is the prompt and changes nothing; any other
        ' index copies all six home and road colours from that template and repaints both
        ' previews.
        If sender.selectedindex > 0 Then
            glTeamsDB(1).ForeColour(0) = glTemplate(sender.selectedindex).Fore(0)
            glTeamsDB(1).ForeColour(1) = glTemplate(sender.selectedindex).Fore(1)
            glTeamsDB(1).BackColour(0) = glTemplate(sender.selectedindex).Back(0)
            glTeamsDB(1).BackColour(1) = glTemplate(sender.selectedindex).Back(1)
            glTeamsDB(1).HighColour(0) = glTemplate(sender.selectedindex).High(0)
            glTeamsDB(1).HighColour(1) = glTemplate(sender.selectedindex).High(1)

            mHome.Background = New SolidColorBrush(GetTeamColor(1, 2))
            mHome.BorderBrush = New SolidColorBrush(GetTeamColor(1, 3))
            Dim t As TextBlock
            t = CType(mHome.Child, TextBlock)
            t.Foreground = New SolidColorBrush(GetTeamColor(1, 1))

            mRoad.Background = New SolidColorBrush(GetTeamColorR(1, 2))
            mRoad.BorderBrush = New SolidColorBrush(GetTeamColorR(1, 3))
            t = CType(mRoad.Child, TextBlock)
            t.Foreground = New SolidColorBrush(GetTeamColorR(1, 1))
        End If
    End Sub
    Private Sub ST_Park_Changed(sender As Object, e As SelectionChangedEventArgs)
        ' Adding 1 undoes the park list's offset, e.g. index 0 gives glParkSortFull(1), the
        ' default set when the dialog opened.
        glTeamsDB(1).Park = glParkSortFull(sender.selectedindex + 1)
    End Sub
End Module
