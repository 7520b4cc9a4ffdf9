Imports System.Data
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Data
Imports System.Windows.Input
Imports System.Windows.Media

''' <summary>
''' The transactions screen (main menu 11): trades between two teams and the import screen
''' (Display_Import). A trade works as the season's real trades do: the player keeps his record on
''' the old team, which leaves the roster from the team's next game (Trans 0 in glTradesDB), and
''' gets a record on the new team, which joins it from its next game (Trans 1).
''' </summary>
Module Display_Trading
    ''' <summary>
    ''' mMenu: 1 trades, 2 import. mShow: the grid lists 1 batters or 2 pitchers. mSort is the
    ''' column of the grid's table the list is sorted by.
    ''' </summary>
    Private mMenu As Integer = 1
    Private mShow As Integer = 1
    Private mSort As Integer = 3
    ''' <summary>
    ''' The two teams of the trade (side 0 shown in stk_tradeFrom, side 1 in stk_tradeTo) and the
    ''' players (UIDs) each side gives up.
    ''' </summary>
    Private mTeam(1) As Integer
    Private mPick() As List(Of Integer) = {New List(Of Integer), New List(Of Integer)}
    Private mQTTeam As ComboBox

    Public Sub ShowTrading()
        mMenu = 1
        mTeam(0) = 1
        mTeam(1) = 2
        If glTeamsDB.Count - 1 < 2 Then mTeam(1) = 1
        mPick(0).Clear()
        mPick(1).Clear()
        ShowTradeScreen()
    End Sub

    Public Sub SetTradingHeader()
        SetBlankBackground()
        SetHeader(glSeasonW.bdrTrading, glSeasonW.imgTradingLogo)
        With glSeasonW
            .lblTradingName.FontSize = GetFontSize(20, False)
            .lblTradingName.Content = glYear & " Transactions"
            .stk_Trading_menu.Height = .ActualHeight / 40
            .stk_Trading_menu.Children.Clear()
            Dim sMenu() As String = Split("Trades:Import", ":")
            For i As Integer = 1 To 2
                Dim nFor As Brush = New SolidColorBrush(glColours.Background)
                Dim nBack As Brush = Brushes.White
                If i = mMenu Then nBack = New SolidColorBrush(glColours.Background) : nFor = Brushes.White
                .stk_Trading_menu.Children.Add(MenuBorder(Format(i, ""), sMenu(i - 1), New SolidColorBrush(glColours.Background), nFor, nBack, "TRM", 0))
            Next
        End With
    End Sub

    ''' <summary>
    ''' The header tabs: 1 trades, 2 the import screen.
    ''' </summary>
    Public Sub TradeMenuMain_Click(sender As Object, e As MouseButtonEventArgs)
        e.Handled = True
        mMenu = Val(CType(sender, FrameworkElement).Tag)
        If mMenu = 2 Then
            ShowImport()
        Else
            ShowTradeScreen()
        End If
    End Sub

    ''' <summary>
    ''' The grid tabs: 1 batters, 2 pitchers.
    ''' </summary>
    Public Sub TradeMenu_Click(sender As Object, e As MouseButtonEventArgs)
        e.Handled = True
        mShow = Val(CType(sender, FrameworkElement).Tag)
        mSort = 3
        ShowTradeGrid()
    End Sub

    ''' <summary>
    ''' iCol is the grid column whose header was clicked (glData.ColSort maps it to the table column).
    ''' </summary>
    Public Sub TradeSort(iCol As Integer)
        mSort = iCol
        ShowTradeGrid()
    End Sub

    Private Sub ShowTradeScreen()
        SetTradingHeader()
        glSeasonW.g_TradeImport.Visibility = Visibility.Collapsed
        glSeasonW.g_Trading.Visibility = Visibility.Visible

        ShowTradeSide(0)
        ShowTradeSide(1)

        ' The action bar under the grid: the trade itself, and a quick trade that sends the
        ' selected player to the chosen team with nothing coming back.
        With glSeasonW.stk_QT
            .Children.Clear()
            .Orientation = Orientation.Horizontal
            .HorizontalAlignment = HorizontalAlignment.Center
            .Children.Add(AddButton("Trade", "", 997, 0, 0, True, False, False, False, 1, False, CInt(glSeasonW.ActualWidth / 12), 1, False, False, False))
            AddStkTB(glSeasonW.stk_QT, "Quick Trade To: ", 0, "F$--")
            mQTTeam = GetTeamCombo()
            .Children.Add(mQTTeam)
            .Children.Add(AddButton("Quick Trade", "", 998, 0, 0, True, False, False, False, 1, False, CInt(glSeasonW.ActualWidth / 12), 1, False, False, False))
        End With
        glSeasonW.stk_QT_ALL.Visibility = Visibility.Visible

        ' A double click on a row puts that player into his side's list.
        RemoveHandler glSeasonW.dg_Trade.MouseDoubleClick, AddressOf TradeGrid_DoubleClick
        AddHandler glSeasonW.dg_Trade.MouseDoubleClick, AddressOf TradeGrid_DoubleClick

        ShowTradeGrid()
    End Sub

    ''' <summary>
    ''' A side: the team combo, then the players it gives up; clicking a player takes him off.
    ''' </summary>
    Private Sub ShowTradeSide(iSide As Integer)
        Dim stk As StackPanel = glSeasonW.stk_tradeFrom
        If iSide = 1 Then stk = glSeasonW.stk_tradeTo
        stk.Children.Clear()

        Dim CMB As ComboBox = GetTeamCombo()
        CMB.Margin = New Thickness(fGetMargin(10))
        CMB.SelectedIndex = mTeam(iSide)
        CMB.Tag = Format(iSide, "")
        ' Attached after the selection is set, so building the panel does not raise it.
        AddHandler CMB.SelectionChanged, AddressOf TradeTeam_Changed
        stk.Children.Add(CMB)

        For Each iUID As Integer In mPick(iSide)
            Dim BD As New Border
            BD.Margin = New Thickness(fGetMargin(10), 2, fGetMargin(10), 2)
            BD.Padding = New Thickness(3)
            BD.CornerRadius = New CornerRadius(3)
            BD.Background = Brushes.White
            BD.BorderBrush = New SolidColorBrush(GetTeamColor(mTeam(iSide), 2))
            BD.BorderThickness = New Thickness(1)
            BD.Tag = Format(iSide, "") & ":" & Format(iUID, "")
            Dim TB As New TextBlock
            TB.FontSize = GetFontSize(11, False)
            TB.Foreground = Brushes.Black
            TB.Text = fGetFullName(iUID)
            BD.Child = TB
            AddHandler BD.MouseDown, AddressOf TradePick_Click
            stk.Children.Add(BD)
        Next
    End Sub

    ''' <summary>
    ''' A combo of the season's teams, team t at index t; index 0 is team 0, the unattached
    ''' players (as Display_Import adds them).
    ''' </summary>
    Private Function GetTeamCombo() As ComboBox
        Dim CMB As ComboBox = GetNewComboBox()
        CMB.Width = glSeasonW.ActualWidth / 8
        For t As Integer = 0 To glTeamsDB.Count - 1
            Dim CB As New ComboBoxItem
            CB.Foreground = Brushes.Black
            CB.Content = fGetNameT(t)
            If t = 0 Then CB.Content = "Unattached"
            CMB.Items.Add(CB)
        Next
        Return CMB
    End Function

    Private Sub TradeTeam_Changed(sender As Object, e As SelectionChangedEventArgs)
        If sender.SelectedIndex < 0 Then Exit Sub
        Dim iSide As Integer = Val(sender.Tag)
        mTeam(iSide) = sender.SelectedIndex
        mPick(iSide).Clear()
        ShowTradeSide(iSide)
        ShowTradeGrid()
    End Sub

    Private Sub TradePick_Click(sender As Object, e As MouseButtonEventArgs)
        e.Handled = True
        Dim s() As String = Split(CType(sender, FrameworkElement).Tag, ":")
        mPick(Val(s(0))).Remove(Val(s(1)))
        ShowTradeSide(Val(s(0)))
    End Sub

    Private Sub TradeGrid_DoubleClick(sender As Object, e As MouseButtonEventArgs)
        Dim R As DataRowView = TryCast(glSeasonW.dg_Trade.SelectedItem, DataRowView)
        If R Is Nothing Then Exit Sub
        Dim iSide As Integer = 0
        If R("TeamID") <> mTeam(0) Then iSide = 1
        If Not mPick(iSide).Contains(R("UID")) Then mPick(iSide).Add(R("UID"))
        ShowTradeSide(iSide)
    End Sub

    ''' <summary>
    ''' Lists the players now on the two teams' rosters. Batters whose team also has a pitcher
    ''' record for them are listed with the pitchers.
    ''' </summary>
    Private Sub ShowTradeGrid()
        With glSeasonW.stk_GridTitle
            .Children.Clear()
            .Orientation = Orientation.Horizontal
            Dim sTab() As String = Split("Batters:Pitchers", ":")
            For i As Integer = 1 To 2
                Dim nFor As Brush = New SolidColorBrush(glColours.Background)
                Dim nBack As Brush = Brushes.White
                If i = mShow Then nBack = New SolidColorBrush(glColours.Background) : nFor = Brushes.White
                .Children.Add(MenuBorder(Format(i, ""), sTab(i - 1), New SolidColorBrush(glColours.Background), nFor, nBack, "TR", 0))
            Next
        End With

        ' Columns 0 and 1 (team and UID) are hidden and tie a row to its player. The stat columns
        ' are Real_T values, as in the roster CSV export; IP is Real_T(8) / 3.
        Dim sHead() As String = Split("TeamID*UID*TEAM*PLAYER*BATS*G*AB*H*HR*BA*OBP*SLG", "*")
        Dim iStat() As Integer = {0, 0, 0, 0, 0, 1, 2, 4, 7, 19, 20, 21}
        Dim sForm() As String = Split("****##0*##0*##0*##0*##0*#.000*#.000*#.000", "*")
        If mShow = 2 Then
            sHead = Split("TeamID*UID*TEAM*PLAYER*THR*G*GS*IP*W*L*S*ERA*WHIP", "*")
            iStat = {0, 0, 0, 0, 0, 3, 4, 8, 1, 2, 7, 24, 25}
            sForm = Split("****##0*##0*##0*##0*##0*##0*##0*0.00*0.00", "*")
        End If
        If mSort > UBound(sHead) Then mSort = 3

        Dim DT As New DataTable("Trade")
        For k As Integer = 0 To UBound(sHead)
            Dim dc As New DataColumn(sHead(k))
            Select Case k
                Case 0, 1 : dc.DataType = GetType(Integer)
                Case 2 To 4 : dc.DataType = GetType(String)
                Case Else : dc.DataType = GetType(Single)
            End Select
            DT.Columns.Add(dc)
        Next

        For iSide As Integer = 0 To 1
            Dim t As Integer = mTeam(iSide)
            If iSide = 1 And t = mTeam(0) Then Exit For
            If mShow = 1 Then
                For b As Integer = 1 To glBattersDB.Count - 1
                    With glBattersDB(b)
                        If .Team = t Then
                            If fOnTeam(.Profile.INJ, t) And fRecord(.UID, t, True) = 0 Then
                                AddTradeRow(DT, t, .UID, Trim(.sName) & ", " & Trim(.cName), Mid("RLB", Math.Max(.Bats, 1), 1), .Stats.Real_T, iStat)
                            End If
                        End If
                    End With
                Next
            Else
                For p As Integer = 1 To glPitchersDB.Count - 1
                    With glPitchersDB(p)
                        If .Team = t Then
                            If fOnTeam(.Profile.INJ, t) Then
                                Dim sHand As String = "R"
                                If .Throws = 2 Then sHand = "L"
                                If .Switch Then sHand = "B"
                                AddTradeRow(DT, t, .UID, Trim(.sName) & ", " & Trim(.cName), sHand, .Stats.Real_T, iStat)
                            End If
                        End If
                    End With
                Next
            End If
        Next

        ' Text columns sort A to Z, figures highest first.
        If mSort < 5 Then
            DT.DefaultView.Sort = sHead(mSort) & " ASC"
        Else
            DT.DefaultView.Sort = sHead(mSort) & " DESC"
        End If

        With glSeasonW.dg_Trade
            .Columns.Clear()
            .AutoGenerateColumns = False
            .CanUserSortColumns = False
            .IsReadOnly = True
            .SelectionMode = DataGridSelectionMode.Single
            .SnapsToDevicePixels = True
            ReDim glData.ColSort(UBound(sHead))
            For k As Integer = 0 To UBound(sHead)
                glData.ColSort(k) = k
                Dim bdata As New DataGridTextColumn
                bdata.Header = sHead(k)
                bdata.Binding = New Binding(sHead(k))
                bdata.FontSize = GetFontSize(11, False)
                Select Case k
                    Case 0, 1
                        bdata.Visibility = Visibility.Collapsed
                    Case 2, 3
                        bdata.CellStyle = .FindResource("LeftCellStyle")
                        bdata.Width = glSeasonW.ActualWidth / 10
                    Case Else
                        bdata.CellStyle = .FindResource("RightCellStyle")
                        bdata.Width = glSeasonW.ActualWidth / 34
                        bdata.Binding.StringFormat = sForm(k)
                End Select
                If k = mSort Then bdata.FontWeight = FontWeights.Bold
                .Columns.Add(bdata)
            Next
            .CellStyle = .FindResource("CellStyle")
            .RowStyle = .FindResource("UnRealRow")
            .Style = .FindResource("DefaultDataGrid")
            .ItemsSource = DT.DefaultView
            .HorizontalScrollBarVisibility = ScrollBarVisibility.Hidden
            .FontSize = GetFontSize(11, False)
            .HeadersVisibility = DataGridHeadersVisibility.Column
            .RowHeight = glSeasonW.ActualHeight / 40
            .Visibility = Visibility.Visible
        End With
    End Sub

    ''' <summary>
    ''' A grid row for player iUID on team t: his name, hand and the Real_T values of the stat
    ''' columns (the pitchers' IP, Real_T(8), in whole innings).
    ''' </summary>
    Private Sub AddTradeRow(DT As DataTable, t As Integer, iUID As Integer, sName As String, sHand As String, Real_T() As Single, iStat() As Integer)
        Dim row As DataRow = DT.NewRow()
        row(0) = t : row(1) = iUID
        row(2) = fGetNameT(t)
        If t = 0 Then row(2) = "Unattached"
        row(3) = sName
        row(4) = sHand
        For k As Integer = 5 To UBound(iStat)
            row(k) = Real_T(iStat(k))
            If mShow = 2 And iStat(k) = 8 Then row(k) = Real_T(8) / 3
        Next
        DT.Rows.Add(row)
    End Sub

    ''' <summary>
    ''' Button 997: each side's players go to the other team. No player goes to team 0.
    ''' </summary>
    Public Sub TradeMe(sender As Object, e As RoutedEventArgs)
        If mPick(0).Count = 0 Or mPick(1).Count = 0 Or mTeam(0) = mTeam(1) Or mTeam(0) = 0 Or mTeam(1) = 0 Then Exit Sub
        Mouse.OverrideCursor = Cursors.Wait
        For Each iUID As Integer In mPick(0)
            MovePlayer(iUID, mTeam(0), mTeam(1))
        Next
        For Each iUID As Integer In mPick(1)
            MovePlayer(iUID, mTeam(1), mTeam(0))
        Next
        FinishTrade(mTeam(0), mTeam(1))
    End Sub

    ''' <summary>
    ''' Button 998: the player selected in the grid goes to the team in the quick trade combo
    ''' (an unattached player joins it this way; none goes to team 0).
    ''' </summary>
    Public Sub QuickTrade(sender As Object, e As RoutedEventArgs)
        Dim R As DataRowView = TryCast(glSeasonW.dg_Trade.SelectedItem, DataRowView)
        If R Is Nothing Or mQTTeam.SelectedIndex < 1 Then Exit Sub
        Dim iUID As Integer = R("UID")
        Dim iFrom As Integer = R("TeamID")
        Dim iTo As Integer = mQTTeam.SelectedIndex
        If iTo = iFrom Then Exit Sub
        Mouse.OverrideCursor = Cursors.Wait
        MovePlayer(iUID, iFrom, iTo)
        FinishTrade(iFrom, iTo)
    End Sub

    Private Sub FinishTrade(iTeam1 As Integer, iTeam2 As Integer)
        If iTeam1 > 0 Then SetRotations(iTeam1)
        SetRotations(iTeam2)
        LoadSaveSeason(False)
        mPick(0).Clear()
        mPick(1).Clear()
        ShowTradeScreen()
        Mouse.OverrideCursor = Nothing
    End Sub

    ''' <summary>
    ''' Moves player iUID from team iFrom to iTo from each team's next game on. His batter and pitcher
    ''' records on iFrom leave the roster; a copy of each joins iTo (or the record he already has
    ''' there, if he played for iTo before). Both moves go into glTradesDB in date order.
    ''' </summary>
    Private Sub MovePlayer(iUID As Integer, iFrom As Integer, iTo As Integer)
        Dim iOld(1), iNew(1) As Integer

        ' Trade rows need a batter record (SetInj reads glBattersDB(Bat)). A pitcher with no
        ' batting record on the team, and an unattached player (team 0), move their own records
        ' instead, as MakeTrades moves players, with no trade row.
        Dim bOwn As Boolean = fRecord(iUID, iFrom, False) = 0 Or iFrom = 0

        For k As Integer = 0 To 1
            ' k = 0 the batter record, k = 1 the pitcher record.
            Dim DB As Object = glBattersDB
            Dim RT() As Integer = glUIDDB(iUID).ReverseID_BT
            Dim RID() As Integer = glUIDDB(iUID).ReverseID_BID
            If k = 1 Then
                DB = glPitchersDB
                RT = glUIDDB(iUID).ReverseID_PT
                RID = glUIDDB(iUID).ReverseID_PID
            End If

            iOld(k) = fRecord(iUID, iFrom, k = 1)
            If iOld(k) = 0 Then Continue For
            If bOwn Then
                ' The record's team-list entry for iFrom (for team 0 it may be the first free
                ' entry, as Display_Import gives none) now names iTo and the record.
                DB(iOld(k)).Team = iTo
                For i As Integer = 0 To 5
                    If RT(i) = iFrom Then
                        RT(i) = iTo
                        RID(i) = iOld(k)
                        Exit For
                    End If
                Next
                SetTradeInj(DB(iOld(k)).Profile.INJ, iTo, 0, True)
                Continue For
            End If
            iNew(k) = fRecord(iUID, iTo, k = 1)
            Dim bNew As Boolean = (iNew(k) = 0)
            If bNew Then
                DB.Add(fCopy(DB(iOld(k))))
                iNew(k) = DB.Count - 1
                DB(iNew(k)).id = iNew(k)
                DB(iNew(k)).Team = iTo
                For i As Integer = 0 To 5
                    If RT(i) = 0 Then
                        RT(i) = iTo
                        RID(i) = iNew(k)
                        Exit For
                    End If
                Next
            End If

            DB(iOld(k)).Active = 0
            SetTradeInj(DB(iOld(k)).Profile.INJ, iFrom, 1, False)
            DB(iNew(k)).Active = 1
            SetTradeInj(DB(iNew(k)).Profile.INJ, iTo, 0, bNew)
        Next
        If bOwn Then Exit Sub

        AddTrade(iOld(0), iOld(1), iFrom, 0, iUID)
        AddTrade(iNew(0), iNew(1), iTo, 1, iUID)
    End Sub

    ''' <summary>
    ''' The record of player iUID on team iTeam, from the UID's team lists (0 = none). On team 0
    ''' (unattached) it is found by its Team field, as an imported player has no list entry.
    ''' </summary>
    Private Function fRecord(iUID As Integer, iTeam As Integer, bPitcher As Boolean) As Integer
        If iTeam = 0 Then
            For r As Integer = 1 To If(bPitcher, glPitchersDB.Count, glBattersDB.Count) - 1
                If bPitcher AndAlso glPitchersDB(r).UID = iUID AndAlso glPitchersDB(r).Team = 0 Then Return r
                If Not bPitcher AndAlso glBattersDB(r).UID = iUID AndAlso glBattersDB(r).Team = 0 Then Return r
            Next
            Return 0
        End If
        For i As Integer = 0 To 5
            If bPitcher Then
                If glUIDDB(iUID).ReverseID_PT(i) = iTeam Then Return glUIDDB(iUID).ReverseID_PID(i)
            Else
                If glUIDDB(iUID).ReverseID_BT(i) = iTeam Then Return glUIDDB(iUID).ReverseID_BID(i)
            End If
        Next
        Return 0
    End Function

    ''' <summary>
    ''' Team games already played: the archived games at the head of the team's list.
    ''' </summary>
    Private Function fGamesPlayed(iTeam As Integer) As Integer
        Dim k As Integer = 0
        Do While k < glTeamGamesDB(iTeam).Games(0)
            If Not glScheduleDB(CInt(glTeamGamesDB(iTeam).Games(k + 1))).Archived Then Exit Do
            k += 1
        Loop
        Return k
    End Function

    ''' <summary>
    ''' A record is on its team's roster unless its INJ entry for the team's next game is 1 (off the
    ''' roster or traded away). After the last game the last entry counts.
    ''' </summary>
    Private Function fOnTeam(INJ(,) As Integer, iTeam As Integer) As Boolean
        Dim g As Integer = fGamesPlayed(iTeam) + 1
        If g > glTeamGamesDB(iTeam).Games(0) Then g = glTeamGamesDB(iTeam).Games(0)
        If g < 1 Then Return True
        Return INJ(g, 0) <> 1
    End Function

    ''' <summary>
    ''' Sets the record's availability from the team's next game on to iNow (0 plays, 1 off the
    ''' roster). A new copy is also marked off the roster for the games the team has played, so the
    ''' transactions list shows when he arrived.
    ''' </summary>
    Private Sub SetTradeInj(INJ(,) As Integer, iTeam As Integer, iNow As Integer, bNew As Boolean)
        Dim k As Integer = fGamesPlayed(iTeam)
        For g As Integer = 1 To 200
            If g > k Then
                INJ(g, 0) = iNow
            ElseIf bNew Then
                INJ(g, 0) = 1
            End If
        Next
    End Sub

    ''' <summary>
    ''' Adds a trade row dated on the next game of the season. SetInj reads the rows in date order,
    ''' so it goes before the first later row; index 0 is the list's placeholder.
    ''' </summary>
    Private Sub AddTrade(iBat As Integer, iPitch As Integer, iTeam As Integer, iTrans As Integer, iUID As Integer)
        Dim g As Integer = glMiscDB.NextGame
        If g < 1 Or g > glScheduleDB.Count - 1 Then g = glScheduleDB.Count - 1

        Dim TR As New c_TransactionsDB
        With TR
            .Bat = iBat
            .pitch = iPitch
            .Team = iTeam
            .Trans = iTrans
            .Day = glScheduleDB(g).Day
            .Month = glScheduleDB(g).Month
            .UID = glUIDDB(iUID).UID
        End With

        If glTradesDB.Count = 0 Then glTradesDB.Add(New c_TransactionsDB)
        Dim z As Integer = glTradesDB.Count
        For i As Integer = 1 To glTradesDB.Count - 1
            If glTradesDB(i).Month > TR.Month Or (glTradesDB(i).Month = TR.Month And glTradesDB(i).Day > TR.Day) Then
                z = i
                Exit For
            End If
        Next
        glTradesDB.Insert(z, TR)
    End Sub

    Private Function fCopy(oObj As Object) As Object
        Using ms As New System.IO.MemoryStream
            Dim bf As New System.Runtime.Serialization.Formatters.Binary.BinaryFormatter
            bf.Serialize(ms, oObj)
            ms.Position = 0
            Return bf.Deserialize(ms)
        End Using
    End Function

End Module
