' Builds a scenario setter over the field for the current real-time game, so the user can pick top
' or bottom, inning, each team's score, runners, outs and the batting slot. Every control's
' handler writes straight into the glGame and glGA entries for glData.RTSGame as soon as it
' changes, so the game state is edited live. The chosen batting slot is the exception: it waits in
' mBatterUp until Set Scenario or Test AI PH applies it. Cancel relies on the SavePreSub snapshot
' taken when the setter opens, while Close keeps the edits.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Media

Module Display_Scenario
    ''' <summary>
    ''' Batting slot from 1 to 9 chosen in the slot combo; it is reset to 1 each time the setter
    ''' opens and is only copied into the batting team by the SetScenario and ScenarioPH buttons.
    ''' </summary>
    Private mBatterUp As Integer

    Public Sub Scenario_Click()
        Dim mFontSize As Integer
        Dim mInning As Integer
        Dim mGrid As Grid
        Dim z As Integer
        Dim mOutputBorder As Border
        Dim mTB As TextBox
        Dim mCB As CheckBox
        Dim mHeight As Integer
        Dim mStack As StackPanel
        Dim mCombo As ComboBox
        Dim i As Integer
        Dim y As Integer
        Dim mRB As RadioButton
        'in this one you choose the team and inning, and set the runners on the bases that are there
        'buttons are the scenario setter, cancel, reset and save
        glData.Scenario = True
        mBatterUp = 1
        'stores the original batter settings and batting order so we can go back to them when we cancel out
        SavePreSub(glData.RTSGame)
        SetSubBorder()
        ' Layout unit: one thirtieth of the window height, so a 900-pixel window gives 30, making
        ' the body rows 126 tall and the field border 210 (seven units).
        mHeight = glSeasonW.ActualHeight / 30
        With glSeasonW

            'first we set the header
            AddGridRow(.g_sub_header, mHeight)

            Display_Team.AddGridTB(glSeasonW.g_sub_header, "Scenario Setter", Brushes.Black, 0, 0, "CB", 12)
            'takes 1 for the header, 4.2 for the middle, 1 for the footer

            glSeasonW.g_fieldsub.RowDefinitions(1).Height = New GridLength(mHeight * 1)
            glSeasonW.g_fieldsub.RowDefinitions(2).Height = New GridLength(mHeight * 4.2)
            glSeasonW.g_fieldsub.RowDefinitions(3).Height = New GridLength(mHeight * 1)

            SetGrid(.g_sub_body, 4, 4, mHeight, "1122")
            mStack = New StackPanel With {
                .Orientation = Orientation.Horizontal
            }

            'sets the top or bottom 
            mCombo = New ComboBox
            With mCombo
                .FontSize = GetFontSize(10)
                .Margin = New Thickness(0)
                .Height = glSeasonW.ActualHeight / 35
            End With
            ' The handler is attached before SelectedIndex is set below, so that assignment
            ' already runs ScenarioTopBottom_Change and writes the current Bat value back.
            AddHandler mCombo.SelectionChanged, AddressOf ScenarioTopBottom_Change
            AddComboItem(mCombo, "Top")
            AddComboItem(mCombo, "Bottom")
            '0 = top, 1 = bottom
            mCombo.SelectedIndex = glGame(glData.RTSGame).Bat
            mStack.Children.Add(mCombo)

            AddStkTB(mStack, " Of the ", 0, "$--")

            mCombo = New ComboBox
            With mCombo
                .FontSize = GetFontSize(10)
                .Margin = New Thickness(0)
            End With
            AddHandler mCombo.SelectionChanged, AddressOf ScenarioInn_Change
            ' Only innings 1 to 10 are offered; fGetTH supplies the ordinal text for each entry.
            For y = 1 To 10
                AddComboItem(mCombo, fGetTH(y))
            Next y
            mInning = glGA(glData.RTSGame).inn_2020
            ' Extra innings are clamped so the index stays within the ten entries; in the 12th the
            ' combo shows the 10th, and because its handler is attached, ScenarioInn_Change then
            ' stores 10 in inn_2020.
            If mInning > 10 Then mInning = 10
            mCombo.SelectedIndex = mInning - 1
            mStack.Children.Add(mCombo)
            mStack.HorizontalAlignment = HorizontalAlignment.Center
            Grid.SetColumnSpan(mStack, 5)

            mCombo = New ComboBox
            With mCombo
                .FontSize = GetFontSize(10)
                .Margin = New Thickness(0)
                .Height = glSeasonW.ActualHeight / 35
                .Margin = New Thickness(0, 0, fGetMargin(15), 0)
            End With
            AddHandler mCombo.SelectionChanged, AddressOf ScenarioBatSlot_Change
            For y = 1 To 9
                AddComboItem(mCombo, fGetTH(y) & " Slot")
            Next y

            ' mBatterUp was just set to 1, so index 0 ("1st Slot") is selected and the handler
            ' sets mBatterUp to 1 again.
            mCombo.SelectedIndex = mBatterUp - 1
            Grid.SetColumn(mCombo, 0)
            Grid.SetColumnSpan(mCombo, 2)
            Grid.SetRow(mCombo, 3)

            .g_sub_body.Children.Add(mCombo)

            ' z is the team index: team 0 fills body row 1 and team 1 row 2, and the TextBox tag
            ' carries z so Scenario_Score knows whose score to change.
            For z = 0 To 1
                AddGridTB(glSeasonW.g_sub_body, fGetNameTShort(glGA(glData.RTSGame).Team(z).id), Brushes.Black, 1 + z, 0, "L", 12)
                mTB = New TextBox
                .g_sub_body.Children.Add(mTB)
                With mTB
                    .FontSize = GetFontSize(10)
                    .Height = glSeasonW.ActualHeight / 35
                    .Width = mHeight * 1.5
                    .Margin = New Thickness(0)
                    .FontWeight = FontWeights.Bold
                    .Foreground = New SolidColorBrush(Colors.Black)
                    .TextAlignment = TextAlignment.Center
                End With
                Grid.SetColumn(mTB, 1)
                Grid.SetRow(mTB, 1 + z)
                mTB.Tag = Format(z, "")
                AddHandler mTB.TextChanged, AddressOf Scenario_Score
                ' Set after the TextChanged handler is attached, so the current score is parsed
                ' back through Scenario_Score once.
                mTB.Text = Format(glGA(glData.RTSGame).Team(z).Score, "")
            Next z

            ' Bases are cleared to match the unchecked boxes; ScenarioBase_Click flips the value
            ' rather than reading the box, so box and base stay in step only because both start at
            ' 0.
            For z = 1 To 3
                glGame(glData.RTSGame).Bases(z) = 0
                mCB = New CheckBox
                Grid.SetRow(mCB, z)
                Grid.SetColumn(mCB, 2)
                .g_sub_body.Children.Add(mCB)
                With mCB
                    .FontSize = GetFontSize(10)
                    .Foreground = Brushes.Black
                    .Content = "Man on " & fGetTH(z) & " Base"
                    .Tag = Format(z, "")
                    .IsChecked = False
                    AddHandler .Checked, AddressOf ScenarioBase_Click
                    AddHandler .Unchecked, AddressOf ScenarioBase_Click
                End With
            Next z

            ' Outs start at 0 to match the radio button checked below; IsChecked is set before the
            ' Checked handler is attached, so that initial check does not run
            ' ScenarioOuts_Checked.
            glGame(glData.RTSGame).Outs = 0
            For z = 0 To 2
                mRB = GetOptionsRadioButton(Format(z, "") & " Out(s)")


                Grid.SetColumn(mRB, 3)
                Grid.SetRow(mRB, z + 1)

                mRB.FontSize = GetFontSize(10)
                mRB.Tag = Format(z, "")
                mRB.GroupName = "scenarioouts"
                mRB.IsChecked = (glGame(glData.RTSGame).Outs = z)
                AddHandler mRB.Checked, AddressOf ScenarioOuts_Checked
                .g_sub_body.Children.Add(mRB)
            Next z

            ' The stack gets no row, so it sits in row 0 of the body above the team and base rows.
            .g_sub_body.Children.Add(mStack)

            ' Each button's tag ("ScenarioPH", "SetScenario", "CloseScenario", "CancelScenario")
            ' is the case value ScenarioButton_Click matches on.
            .stk_sub_footer.Children.Add(AddButton("Test AI PH", "ScenarioPH", 18, 0, 3, True, False, False, False, 1, False, 0, 1, False, False, False))
            .stk_sub_footer.Children.Add(AddButton("Set Scenario", "SetScenario", 18, 0, 3, True, False, False, True, 1, False, 0, 1, False, False, False))
            .stk_sub_footer.Children.Add(AddButton("Close", "CloseScenario", 18, 0, 3, True, False, False, False, 1, False, 0, 1, False, False, False))
            .stk_sub_footer.Children.Add(AddButton("Cancel", "CancelScenario", 18, 0, 3, True, False, False, False, 1, False, 0, 1, False, False, False))

        End With
        With glSeasonW
            'a percent of the field width
            z = .cnvField.ActualWidth * 2 / 3
        End With
        'the background surrounds the field sub grid
        With glSeasonW.bdr_fieldborder
            .Height = mHeight * 7
            ' The border's top is placed 10% of the field canvas height down.
            .SetValue(Canvas.TopProperty, glSeasonW.cnvField.ActualHeight * 0.1)
            'I can use the zindex because it's just a colored box
            Panel.SetZIndex(glSeasonW.bdr_fieldborder, 999)
            .Visibility = Visibility.Visible
        End With
    End Sub
    Public Sub ScenarioOuts_Checked(ByVal sender As Object, e As RoutedEventArgs)
        Dim mTag As Object
        mTag = CType(e.Source, FrameworkElement).Tag
        ' The tag text "0", "1" or "2" becomes the out count through Val.
        glGame(glData.RTSGame).Outs = Val(mTag)
    End Sub

    Public Sub ScenarioBase_Click(sender As Object, e As RoutedEventArgs)
        Dim mCompare As String = CType(sender, CheckBox).Tag
        ' Checked and Unchecked both land here, and 1 minus the value flips the base between 0 and
        ' 1.
        glGame(glData.RTSGame).Bases(Val(mCompare)) = 1 - glGame(glData.RTSGame).Bases(Val(mCompare))
    End Sub
    Public Sub Scenario_Score(sender As Object, e As TextChangedEventArgs)
        Dim mCompare As Object = CType(sender, FrameworkElement).Tag
        ' Val reads only leading digits, so empty or non-numeric text gives a score of 0 and "3a"
        ' gives 3.
        glGA(glData.RTSGame).Team(Val(mCompare)).Score = Val(sender.text)
    End Sub
    ''' <summary>
    ''' Index 0 means top and 1 bottom; the same value later picks the batting team in Team(Bat).
    ''' </summary>
    Private Sub ScenarioTopBottom_Change(sender As Object, e As SelectionChangedEventArgs)
        '0 = top, 1=bottom
        glGame(glData.RTSGame).Bat = sender.selectedindex
    End Sub
    Private Sub ScenarioBatSlot_Change(sender As Object, e As SelectionChangedEventArgs)
        ' Combo index 0 to 8 becomes slot 1 to 9.
        mBatterUp = sender.selectedindex + 1
    End Sub
    Private Sub ScenarioInn_Change(sender As Object, e As SelectionChangedEventArgs)
        ' Combo index 0 to 9 becomes inning 1 to 10.
        glGA(glData.RTSGame).inn_2020 = sender.selectedindex + 1
    End Sub
    Public Sub ScenarioButton_Click(ByVal sender As Object, e As RoutedEventArgs)
        Dim mCommand As Object = CType(sender, FrameworkElement).Tag
        Dim mInning As Integer
        Select Case mCommand
                'cancel button takes you out to the original lineup 
            Case "CancelScenario"


                'puts the original batter settings and batting order back
                ClearFieldSub()
                ' Restores the state saved by SavePreSub when the setter opened, before the field
                ' and at-bat display are redrawn from it.
                LoadPreSub(glData.RTSGame)
                SetInField()
                DisplayNewAB(False, False, False)
                UnLockSub()

                glData.Scenario = False
            ' The live edits made by the handlers are left in place; only the panel closes and
            ' scenario mode ends.
            Case "CloseScenario"
                'keeps the scenario that was set and closes the setter
                ClearFieldSub()
                SetInField()
                DisplayNewAB(False, False, False)
                UnLockSub()
                glData.Scenario = False
            Case "SetScenario"
                ' Bat (0 or 1) picks the team now batting, which takes the chosen slot; the panel
                ' stays open and Scenario stays True, so the user can adjust and set again.
                glGame(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).BatterUp = mBatterUp
                SetNextPBP()
                ' Pads both teams' inning score lists so they reach the chosen inning: with a
                ' Count of 4 and inning 6 the loop runs from 3 to 6, adding four Nothing entries
                ' to each team (Count becomes 8); if the list is already longer, nothing is added.
                For mInning = glGA(glData.RTSGame).Team(0).InnScore.Count - 1 To glGA(glData.RTSGame).inn_2020
                    glGA(glData.RTSGame).Team(0).InnScore.Add(Nothing)
                    glGA(glData.RTSGame).Team(1).InnScore.Add(Nothing)
                Next
                SetInField()
                DisplayNewAB(False, False, False)
            Case "ScenarioPH"
                'sets the scenario and then calls the ai for a pinch hitter
                glGame(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).BatterUp = mBatterUp
                SetNextPBP()
                For mInning = glGA(glData.RTSGame).Team(0).InnScore.Count - 1 To glGA(glData.RTSGame).inn_2020
                    glGA(glData.RTSGame).Team(0).InnScore.Add(Nothing)
                    glGA(glData.RTSGame).Team(1).InnScore.Add(Nothing)
                Next
                SetInField()
                DisplayNewAB(False, False, False)
                ' After applying the scenario exactly as SetScenario does, this runs the AI
                ' pinch-hit routine against it.
                AI_V4_Pinch_Hit_Reg.AI_PinchHitV4_New()
        End Select
    End Sub


End Module
