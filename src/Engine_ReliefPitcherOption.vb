' Offers the relief-pitcher option. When the pitcher and batter use the same hand, and the
' fielding team's PitcherUp is not 1 and its BF(0) is still 0, the user may pick column 3, 5 or 6
' in a modal w_message dialog, with Yes/No pictures marking the choice. CheckPitcherOption is the
' entry point: it keeps or cancels an earlier choice, or calls ReliefPitcherOptionNew, which
' screens the situation and then lets the AI choose or opens ShowReliefPitcherOption. The
' module-level msg and Images are shared by the dialog builders, the RPO click handler and
' CloseRPO. glData.RPO is True from when a dialog is built until CloseRPO runs.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Media
Imports System.Windows.Media.Imaging

Module Engine_ReliefPitcherOption
    Private sLoopIt As Integer
    ''' <summary>
    ''' Each dialog builder replaces this window; CloseRPO closes it and sets it to Nothing.
    ''' </summary>
    Dim msg As New w_message

    ''' <summary>
    ''' Holds indexes 0 to 3, but only 1 to 3 are used, one picture per column choice, so RPO can
    ''' swap their sources later.
    ''' </summary>
    Private Images(3) As Image
    Public Sub ShowReliefPitcherOption()
        glData.RPO = True
        ClearFieldSub()
        LockSub()
        msg = New w_message : msg.Owner = glSeasonW
        glData.NoRP = True
        Dim sMessage As String = "As the relief pitcher pitches from the same side as the batter, for this pitch only, you have the option of using the top row of any one column for the relief pitcher's Column 3, 5 or 6 columns for that one batter."

        msg.bdr_message.Background = Brushes.AntiqueWhite
        msg.bdr_message.BorderBrush = Brushes.Black
        msg.bdr_message.Tag = "sub"
        msg.bdr_message.BorderThickness = New Thickness(2)
        Dim grdTitle As New Grid
        msg.bdr_message.Child = grdTitle
        grdTitle.Margin = New Thickness(6, 3, 6, 3)
        ' Sizes come from the season window: a twentieth of its width and a thirty-fifth of its
        ' height, e.g. 1000 by 700 gives 50 and 20.
        Dim RowHt As Integer = glSeasonW.ActualWidth / 20.0
        Dim RowHt2 As Integer = glSeasonW.ActualHeight / 35

        ' Column widths are 2, 0.5, 0.5, 0.5 and 2 units, e.g. 100, 25, 25, 25, 100 = 275 with a
        ' unit of 50, which matches msg.Width of 5.5 units. The middle three columns hold 3, 5 and
        ' 6.
        grdTitle.ColumnDefinitions.Add(New ColumnDefinition)
        grdTitle.ColumnDefinitions(0).Width = New GridLength(RowHt * 2)
        grdTitle.ColumnDefinitions.Add(New ColumnDefinition)
        grdTitle.ColumnDefinitions(1).Width = New GridLength(RowHt * 0.5)
        grdTitle.ColumnDefinitions.Add(New ColumnDefinition)
        grdTitle.ColumnDefinitions(2).Width = New GridLength(RowHt * 0.5)
        grdTitle.ColumnDefinitions.Add(New ColumnDefinition)
        grdTitle.ColumnDefinitions(3).Width = New GridLength(RowHt * 0.5)
        grdTitle.ColumnDefinitions.Add(New ColumnDefinition)
        grdTitle.ColumnDefinitions(4).Width = New GridLength(RowHt * 2)

        Dim iRow As Integer = 0
        AddGridRow(grdTitle, RowHt2)
        AddGridTB(grdTitle, "Relief Pitcher Option", Brushes.Black, iRow, 0, "CB", 12, 1, 5)
        AddGridRow(grdTitle, RowHt2 * 5)
        iRow += 1
        AddGridTB(grdTitle, sMessage, Brushes.Black, iRow, 0, "L.6", 12, 1, 5)
        AddGridRow(grdTitle, RowHt2)
        iRow += 1

        Dim m As Integer
        For m = 1 To 3
            ' Mid takes the m-th character of "356", so columns 1 to 3 are headed 3, 5 and 6.
            AddGridTB(grdTitle, Mid("356", m, 1), Brushes.Black, iRow, m, "CB", 12, 1, 1)

        Next

        ' If no choice is stored yet, the AI's choice is filled in, so one picture already shows
        ' Yes when the dialog opens.
        If glGame(glData.RTSGame).ReliefPitcherOption = 0 Then glGame(glData.RTSGame).ReliefPitcherOption = fGetAIReliefOption()
        AddGridRow(grdTitle, RowHt2)
        iRow += 1
        For m = 1 To 3
            Images(m) = New Image
            Dim sShowPic As String = "No"
            ' Val turns the character into a number to compare with the stored option; the match
            ' gets Yes.jpg and the others get No.jpg.
            If glGame(glData.RTSGame).ReliefPitcherOption = Val(Mid("356", m, 1)) Then sShowPic = "Yes"
            Dim BitmapImage As BitmapImage = New BitmapImage(New Uri(glPath & "pictures\" & sShowPic & ".jpg"))
            Images(m).Source = BitmapImage
            Images(m).Style = Images(m).FindResource("DisplayImage")
            Images(m).Margin = New Thickness(1)
            Images(m).Height = RowHt2 * 0.95
            ' The tag holds the column digit that RPO reads back on a click.
            Images(m).Tag = Mid("356", m, 1)
            ' Clicks are wired only when AutoDecide for the fielding team is False; otherwise the
            ' pictures only display the AI's choice.
            If glGame(glData.RTSGame).AutoOptions.AutoDecide(1 - glGame(glData.RTSGame).Bat) = False Then AddHandler Images(m).MouseDown, AddressOf RPO

            Grid.SetRow(Images(m), iRow)
            Grid.SetColumn(Images(m), m)
            grdTitle.Children.Add(Images(m))
        Next

        AddGridRow(grdTitle, RowHt2)
        iRow += 1
        AddGridRow(grdTitle, RowHt2)
        iRow += 1
        Dim grdClose As New Grid
        Dim n As Integer
        For n = 0 To 4
            grdClose.ColumnDefinitions.Add(New ColumnDefinition)
        Next
        grdClose.Children.Add(AddButton("Close", "RPOClose", 3))
        Grid.SetRow(grdClose, iRow) : Grid.SetColumnSpan(grdClose, 5)
        grdTitle.Children.Add(grdClose)
        msg.Width = RowHt * 5.5
        ' iRow ends at 5, so the height is 11 row units, e.g. 220 with a unit of 20.
        msg.Height = (6 + iRow) * RowHt2
        msg.WindowStartupLocation = WindowStartupLocation.CenterOwner
        ' ShowDialog blocks until the window closes, so ShowReliefPitcherOption returns only after
        ' that.
        msg.ShowDialog()

    End Sub
    ''' <summary>
    ''' Undoes the setup of both dialogs: it pairs UnLockSub with their LockSub and clears
    ''' glData.RPO. msg must still be set when this runs, since Close is called on it.
    ''' </summary>
    Public Sub CloseRPO()
        msg.Close()
        msg = Nothing
        glData.RPO = False
        UnLockSub()
        ShowAfterSub()
    End Sub
    Public Sub RPO(ByVal sender As Object, ByVal e As System.Windows.Input.MouseButtonEventArgs)
        ' The tag string is turned into a number, e.g. "5" gives 5. All three pictures are then
        ' reloaded so that only the clicked one shows Yes.
        glGame(glData.RTSGame).ReliefPitcherOption = Val(CType(sender, FrameworkElement).Tag)
        Dim i As Integer
        For i = 1 To 3
            Dim sShowPic As String = "No"
            If glGame(glData.RTSGame).ReliefPitcherOption = Val(Mid("356", i, 1)) Then sShowPic = "Yes"
            Dim BitmapImage As BitmapImage = New BitmapImage(New Uri(glPath & "pictures\" & sShowPic & ".jpg"))
            Images(i).Source = BitmapImage
        Next
    End Sub
    Public Function ReliefPitcherOptionNew() As Boolean
        ' Returns True only when the dialog is opened. The option is reset to 0 first, so every
        ' early exit leaves no option chosen.
        ReliefPitcherOptionNew = False
        glGame(glData.RTSGame).ReliefPitcherOption = 0
        If glGame(glData.RTSGame).Input Then Exit Function
        If glSeasonOptions.ReliefPitcherOption = False Then Exit Function
        ' With a single PBP entry there is no earlier entry at Count - 2 to read.
        If glGA(glData.RTSGame).PBP.Count - 1 = 0 Then Exit Function
        Dim iBatTeam As Integer = glGA(glData.RTSGame).PBP(glGA(glData.RTSGame).PBP.Count - 2).BatTeam
        ' The option is offered only while the team at bat in the previous PBP entry is still
        ' batting.
        If iBatTeam <> glGame(glData.RTSGame).Bat Then Exit Function
        If glInternet.Connected = True And AmIBattingTeam() Then Exit Function
        If fISPitcherRRLL() Then Exit Function

        Dim PitchHand As Integer = fGetPitcherHand_New()
        Dim BatterHand As Integer = fGetBatterHand()
        Dim PU As Integer
        glGame(glData.RTSGame).ReliefPitcherOption = 0
        PU = glGame(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).PitcherUp
        ' The dialog needs a PitcherUp other than 1, a BF(0) of zero and matching hands; failing
        ' any of these returns False with the option at 0.
        If PU = 1 Then Exit Function
        If glGA(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).PitchStats(PU).BF(0) <> 0 Then Exit Function
        If PitchHand <> BatterHand Then Exit Function
        ' In Auto or AutoContinue mode the AI's choice is stored but False is still returned,
        ' since no dialog opens.
        If glGame(glData.RTSGame).Auto = True Or glGame(glData.RTSGame).AutoContinue = True Then
            glGame(glData.RTSGame).ReliefPitcherOption = fGetAIReliefOption() : Exit Function
        End If

        ReliefPitcherOptionNew = True
        ShowReliefPitcherOption()
    End Function
    Public Sub CheckPitcherOption()
        Dim PitchHand As Integer
        Dim BatterHand As Integer
        ' A stored choice is kept while the hands match or fISPitcherRRLL is True. If the hands
        ' differ, the choice is cleared, and outside the auto modes the cancel dialog is shown.
        ' ReliefPitcherOptionNew runs only when no option is set.
        If glGame(glData.RTSGame).ReliefPitcherOption > 0 Then
            PitchHand = fGetPitcherHand_New()
            BatterHand = fGetBatterHand()
            If PitchHand <> BatterHand And fISPitcherRRLL() = False Then
                glGame(glData.RTSGame).ReliefPitcherOption = 0
                If glGame(glData.RTSGame).Auto = False And glGame(glData.RTSGame).AutoContinue = False Then CancelReliefPitcheroption()
                Exit Sub
            Else
                Exit Sub
            End If
        End If
        ReliefPitcherOptionNew()


    End Sub
    ''' <summary>
    ''' Uses the same msg window, flags and RPOClose button as the option dialog, so CloseRPO tears
    ''' it down the same way.
    ''' </summary>
    Public Sub CancelReliefPitcheroption()
        glData.RPO = True
        ClearFieldSub()
        LockSub()

        Dim sMessage As String = "As the pinch hitter bats from the opposite side to the pitcher, the relief pitcher option is cancelled."
        msg = New w_message : msg.Owner = glSeasonW
        glData.NoRP = True

        msg.bdr_message.Background = Brushes.AntiqueWhite
        msg.bdr_message.BorderBrush = Brushes.Black
        msg.bdr_message.Tag = "sub"
        msg.bdr_message.BorderThickness = New Thickness(2)
        Dim grdTitle As New Grid
        grdTitle.HorizontalAlignment = Windows.HorizontalAlignment.Center

        msg.bdr_message.Child = grdTitle
        grdTitle.Margin = New Thickness(6, 3, 6, 3)
        ' Uses a fortieth of the height here and five equal columns; the message spans columns 1
        ' to 3.
        Dim RowHt As Integer = glSeasonW.ActualWidth / 20
        Dim RowHt2 As Integer = glSeasonW.ActualHeight / 40
        grdTitle.ColumnDefinitions.Add(New ColumnDefinition)
        grdTitle.ColumnDefinitions(0).Width = New GridLength(RowHt * 1)
        grdTitle.ColumnDefinitions.Add(New ColumnDefinition)
        grdTitle.ColumnDefinitions(1).Width = New GridLength(RowHt * 1)
        grdTitle.ColumnDefinitions.Add(New ColumnDefinition)
        grdTitle.ColumnDefinitions(2).Width = New GridLength(RowHt * 1)
        grdTitle.ColumnDefinitions.Add(New ColumnDefinition)
        grdTitle.ColumnDefinitions(3).Width = New GridLength(RowHt * 1)
        grdTitle.ColumnDefinitions.Add(New ColumnDefinition)
        grdTitle.ColumnDefinitions(4).Width = New GridLength(RowHt * 1)

        Dim iRow As Integer = 0
        AddGridRow(grdTitle, RowHt2)
        AddGridTB(grdTitle, "Relief Pitcher Option", Brushes.Black, iRow, 0, "CB", 12, 1, 5)
        AddGridRow(grdTitle, RowHt2 * 4)
        iRow += 1
        AddGridTB(grdTitle, sMessage, Brushes.Black, iRow, 1, "C.", 12, 1, 3)
        AddGridRow(grdTitle, RowHt2)
        iRow += 1
        AddGridRow(grdTitle, RowHt2)
        iRow += 1
        Dim grdClose As New Grid
        Dim n As Integer
        For n = 0 To 4
            grdClose.ColumnDefinitions.Add(New ColumnDefinition)
        Next

        grdClose.Children.Add(AddButton("Close", "RPOClose", 3))
        Grid.SetRow(grdClose, iRow) : Grid.SetColumnSpan(grdClose, 5)
        grdTitle.Children.Add(grdClose)
        Dim SetWidth As Integer = RowHt * 5.5
        Dim SetHeight As Integer = (4 + iRow) * RowHt2
        msg.Width = RowHt * 5.5
        ' iRow ends at 3, so the height is 9 row units, e.g. 180 when the window is 800 high.
        msg.Height = (6 + iRow) * RowHt2

        msg.WindowStartupLocation = WindowStartupLocation.CenterOwner
        msg.ShowDialog()
        Exit Sub

    End Sub

End Module
