' Builds an editable team usage screen in the season window: one grid lists batters with planned
' games per fielding position and plate appearances, and another lists pitchers with planned
' starts and innings. Each planned value is set against actual stat totals. SetUsageB and
' SetUsageP copy the team's players from glBattersDB and glPitchersDB into the module lists,
' sorted by planned PA or IP. The Show routines then build header and body grids whose TextBoxes
' are bound two-way to those list items. Edits raise Bat_Changed or Pitch_Changed, which recompute
' the variances and refresh that row and the header totals. Nothing reaches the databases until
' UpdateTeamUsage copies the lists back, and cell tags rely on grid row a being list item a.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Media

Module Display_Team_Usage
    ''' <summary>
    ''' Working copies for the current team in display order; row a of the body grid is item a here,
    ''' and UpdateTeamUsage writes each item back through its ID.
    ''' </summary>
    Private m_Usage_Players As List(Of c_Usage)
    Private m_Usage_Pitchers As List(Of c_UsageP)
    ''' <summary>
    ''' Divisors of the window width: every column but the first is ActualWidth / mWidth, the first
    ''' is ActualWidth / mWidthL, so a 1290-pixel window gives 30 and about 99.
    ''' </summary>
    Private mWidth As Single = 43
    Private mWidthS As Integer = 125
    Private mWidthL As Integer = 13
    Private Font As Integer = 10

    Public Sub ShowTeamUsage()
        With glSeasonW
            .g_Team_UsageAll.Margin = New Thickness(10)
            .g_Team_UsageP.Margin = New Thickness(fGetMargin(20), 0, 0, 0)
            .g_Team_UsageB.Margin = New Thickness(5, 0, 0, 0)

            .g_Team_Usage_HeaderP.Margin = New Thickness(fGetMargin(20), 0, 18, 0)
            .g_Team_Usage_HeaderB.Margin = New Thickness(5, 0, 18, 0)

            ' Row 0 holds the two-line header, twice the ActualHeight / 35 used for each body row,
            ' so a 700-pixel window gives a 40-pixel header over 20-pixel rows.
            .g_Team_UsageAll.RowDefinitions(0).Height = New GridLength(glSeasonW.ActualHeight / 35 * 2)
            .g_Team_UsageAll.RowDefinitions(1).Height = New GridLength(1, GridUnitType.Star)
        End With

        ' Each list must be built before its header and body, because the body reads the list and
        ' its closing totals call writes into TextBlocks the header step creates.
        SetUsageB()
        ShowUsageHeaderB()
        ShowUsageBatters()

        SetUsageP()
        ShowUsageHeaderP()
        ShowUsagePitchers()
    End Sub

    Sub SetUsageB()

        m_Usage_Players = New List(Of c_Usage)

        ' Slot 0 is a placeholder so team members occupy 1 to UBound; the sort and copy loops
        ' start at 1 for that reason, and a team with no batters leaves UBound at 0 and the list
        ' empty.
        Dim mID(0) As Integer
        For a As Integer = 1 To glBattersDB.Count - 1
            If glBattersDB(a).Team = glData.Team Then
                ' A player is dropped only when fIsPitcher is true and fIsBoth is false, so
                ' players for which fIsBoth holds stay in the batter list.
                If Not (fIsPitcher(a, False, True) And Not fIsBoth(a)) Then
                    ReDim Preserve mID(UBound(mID) + 1)
                    mID.SetValue(a, UBound(mID))
                End If
            End If
        Next

        ' Bubble sort of the ID array, descending by ScalePA, repeated until a pass makes no swap;
        ' only a strictly smaller value swaps, so ties keep their order. PA values 300, 500, 400
        ' become 500, 400, 300 after one swapping pass and one clean pass.
        Dim mSorted As Boolean = False
        Do
            mSorted = True
            For a As Integer = 1 To UBound(mID) - 1
                If glBattersDB(mID(a)).Profile.ScalePA < glBattersDB(mID(a + 1)).Profile.ScalePA Then
                    Dim temp As Integer = mID(a)
                    mID.SetValue(mID(a + 1), a)
                    mID.SetValue(temp, a + 1)

                    mSorted = False
                End If
            Next
        Loop Until mSorted

        For a As Integer = 1 To UBound(mID)
            Dim mUsage As New c_Usage

            mUsage.ID = mID(a)

            ' Actual games are the sum of LineupG(b, 0) for b = 1 to 10.
            For b As Integer = 1 To 10
                mUsage.ActG += glBattersDB(mID(a)).Stats.LineupG(b, 0)
            Next

            If glBattersDB(mID(a)).sName = "De Jesus" Then
                mUsage.ID = mUsage.ID

            End If

            mUsage.ActPA = glBattersDB(mID(a)).Stats.Real_T(18)
            If mUsage.ActPA <> glBattersDB(mID(a)).Stats.Real_S(18) Then
                mUsage.ID = mUsage.ID
            End If

            ' TotG starts as the stored ScaleFG(0), not the sum of the position fields, and
            ' becomes that sum only once Bat_Changed runs for the row. VarG is actual minus
            ' planned, so ActG 130 and TotG 120 give 10.
            mUsage.TotG = glBattersDB(mID(a)).Profile.ScaleFG(0)
            mUsage.VarG = mUsage.ActG - mUsage.TotG

            ' ScaleFG indexes 2 to 10 map to C through DH; index 1 is neither read nor written in
            ' this module.
            mUsage.C = glBattersDB(mID(a)).Profile.ScaleFG(2)
            mUsage.B1 = glBattersDB(mID(a)).Profile.ScaleFG(3)
            mUsage.B2 = glBattersDB(mID(a)).Profile.ScaleFG(4)
            mUsage.B3 = glBattersDB(mID(a)).Profile.ScaleFG(5)
            mUsage.SS = glBattersDB(mID(a)).Profile.ScaleFG(6)
            mUsage.LF = glBattersDB(mID(a)).Profile.ScaleFG(7)
            mUsage.CF = glBattersDB(mID(a)).Profile.ScaleFG(8)
            mUsage.RF = glBattersDB(mID(a)).Profile.ScaleFG(9)
            mUsage.DH = glBattersDB(mID(a)).Profile.ScaleFG(10)

            mUsage.PA = glBattersDB(mID(a)).Profile.ScalePA
            ' VarPA runs the other way, planned minus actual: PA 600 and ActPA 580 give 20.
            mUsage.VarPA = mUsage.PA - mUsage.ActPA
            If mUsage.VarPA <> 0 Then
                mUsage.ID = mUsage.ID
            End If

            m_Usage_Players.Add(mUsage)
        Next
    End Sub

    Sub SetUsageP()

        m_Usage_Pitchers = New List(Of c_UsageP)

        ' Same placeholder slot and descending bubble sort as SetUsageB, keyed on ScaleIP, with
        ' every pitcher on the team included.
        Dim mID(0) As Integer
        For a As Integer = 1 To glPitchersDB.Count - 1
            If glPitchersDB(a).Team = glData.Team Then
                ReDim Preserve mID(UBound(mID) + 1)
                mID.SetValue(a, UBound(mID))
            End If
        Next

        Dim mSorted As Boolean = False
        Do
            mSorted = True
            For a As Integer = 1 To UBound(mID) - 1
                If glPitchersDB(mID(a)).Profile.ScaleIP < glPitchersDB(mID(a + 1)).Profile.ScaleIP Then
                    Dim temp As Integer = mID(a)
                    mID.SetValue(mID(a + 1), a)
                    mID.SetValue(temp, a + 1)

                    mSorted = False
                End If
            Next
        Loop Until mSorted

        For a As Integer = 1 To UBound(mID)

            Dim mUsage As New c_UsageP

            mUsage.ID = mID(a)

            mUsage.ActIP = glPitchersDB(mID(a)).Stats.Real_T(8)
            mUsage.ActGS = glPitchersDB(mID(a)).Stats.Real_T(4)

            mUsage.GS = glPitchersDB(mID(a)).Profile.ScaleGS
            ' ScaleIP is divided by 3 and truncated for editing, so 601 shows as 200;
            ' UpdateTeamUsage multiplies back by 3, and the remainder is lost unless its match
            ' rule restores the actual count.
            mUsage.IP = Int(glPitchersDB(mID(a)).Profile.ScaleIP / 3)

            mUsage.VarGS = mUsage.GS - mUsage.ActGS
            ' ActIP / 3 is not truncated, so with IP 200 and ActIP 598 this is 200 minus 199.33…,
            ' and the stored result depends on the type of VarIP.
            mUsage.VarIP = mUsage.IP - mUsage.ActIP / 3

            m_Usage_Pitchers.Add(mUsage)
        Next
    End Sub

    ''' <summary>
    ''' Copies the edited list values back into glBattersDB and glPitchersDB by each item's ID; both
    ''' lists must exist, so SetUsageB and SetUsageP have to have run first.
    ''' </summary>
    Sub UpdateTeamUsage()

        For a As Integer = 0 To m_Usage_Players.Count - 1
            Dim mUsage As c_Usage = m_Usage_Players(a)
            Dim ID As Integer = m_Usage_Players(a).ID

            ' After an edit, TotG is the sum of the nine positions computed in Bat_Changed, and
            ' that sum becomes ScaleFG(0).
            glBattersDB(ID).Profile.ScaleFG(0) = mUsage.TotG


            glBattersDB(ID).Profile.ScaleFG(2) = mUsage.C
            glBattersDB(ID).Profile.ScaleFG(3) = mUsage.B1
            glBattersDB(ID).Profile.ScaleFG(4) = mUsage.B2
            glBattersDB(ID).Profile.ScaleFG(5) = mUsage.B3
            glBattersDB(ID).Profile.ScaleFG(6) = mUsage.SS
            glBattersDB(ID).Profile.ScaleFG(7) = mUsage.LF
            glBattersDB(ID).Profile.ScaleFG(8) = mUsage.CF
            glBattersDB(ID).Profile.ScaleFG(9) = mUsage.RF
            glBattersDB(ID).Profile.ScaleFG(10) = mUsage.DH

            glBattersDB(ID).Profile.ScalePA = mUsage.PA

            mUsage = Nothing
        Next

        For a As Integer = 0 To m_Usage_Pitchers.Count - 1
            Dim mUsage As c_UsageP = m_Usage_Pitchers(a)
            Dim ID As Integer = m_Usage_Pitchers(a).ID

            glPitchersDB(ID).Profile.ScaleGS = mUsage.GS
            ' IP is in whole units of three stored points, so IP 200 is stored as 600.
            glPitchersDB(ID).Profile.ScaleIP = mUsage.IP * 3

            ' When the edited whole value equals the actual one in the same units, the exact
            ' actual count is stored to keep its remainder. With Real_T(8) = 598, setting IP to
            ' 199 gives 597, and Int(597/3) = Int(598/3) = 199, so 598 is kept.
            If Int(glPitchersDB(ID).Profile.ScaleIP / 3) = Int(glPitchersDB(ID).Stats.Real_T(8) / 3) Then
                glPitchersDB(ID).Profile.ScaleIP = glPitchersDB(ID).Stats.Real_T(8)
            End If

            mUsage = Nothing
        Next
    End Sub

    ''' <summary>
    ''' Refreshes the team lists and sorted names, then saves the current team only when its index
    ''' lies within glTeamsDB and its profile has AutoSave set.
    ''' </summary>
    Public Sub UpdateTeamData()
        ReDoTeamLists()
        SortTeamNames()

        ' AndAlso checks the index before glTeamsDB is indexed, so an out-of-range team never
        ' reaches the AutoSave lookup.
        If glData.Team <= glTeamsDB.Count - 1 AndAlso glTeamsDB(glData.Team).Profile.AutoSave Then
            SaveManager_V4(glData.Team)
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds the batter header and the column layout of the batter body grid; both get the same
    ''' 15 column widths so header cells line up with the body cells below.
    ''' </summary>
    Sub ShowUsageHeaderB()

        Dim mMarginL As Single = 0

        With glSeasonW.g_Team_Usage_HeaderB

            .ColumnDefinitions.Clear()
            .Children.Clear()

            .RowDefinitions.Clear()

            .RowDefinitions.Add(New RowDefinition)
            .RowDefinitions.Add(New RowDefinition)

            For a As Integer = 0 To 14
                .ColumnDefinitions.Add(New ColumnDefinition)
                .ColumnDefinitions(.ColumnDefinitions.Count - 1).Width = New GridLength(glSeasonW.ActualWidth / mWidth)
            Next
            .ColumnDefinitions(0).Width = New GridLength(glSeasonW.ActualWidth / mWidthL)

            ' Fourteen labels for columns 0 to 13: name, VarG, TotG, nine positions, PA and VarPA,
            ' matching the columns ShowUsageBatters uses; column 14 has no label.
            Dim mHead() As String = Split("Batters*Var*Tot*C*1B*2B*3B*SS*LF*CF*RF*DH*PA*Var", "*")

            For a As Integer = 0 To 13
                Dim mBC As String = "RB2"
                If a = 0 Then mBC = "LB2"
                AddGridTB(glSeasonW.g_Team_Usage_HeaderB, mHead(a), Brushes.Black, 1, a, mBC, Font, 1, 1, "", "")
            Next

            ' Columns 3 to 11 each get an empty total cell in row 0, tagged T_2 to T_10. The
            ' number is the column minus one, which equals the ScaleFG index and the mTotals slot
            ' UpdateBatterTotals fills, so column 3 (C) carries T_2.
            For a As Integer = 3 To 11
                Dim mTB As New TextBlock
                mTB.Margin = New Thickness(2)
                Grid.SetRow(mTB, 0)
                Grid.SetColumn(mTB, a)
                mTB.Tag = "T_" & Format(a - 1)
                mTB.FontSize = GetFontSize(Font, False)
                mTB.Foreground = Brushes.Black
                mTB.TextAlignment = TextAlignment.Right

                glSeasonW.g_Team_Usage_HeaderB.Children.Add(mTB)
            Next

        End With

        ' Only the columns are set here; ShowUsageBatters adds one row per batter.
        With glSeasonW.g_Team_UsageB
            .ColumnDefinitions.Clear()
            .Children.Clear()

            For a = 0 To 14
                .ColumnDefinitions.Add(New ColumnDefinition)
                .ColumnDefinitions(.ColumnDefinitions.Count - 1).Width = New GridLength(glSeasonW.ActualWidth / mWidth)
            Next
            .ColumnDefinitions(0).Width = New GridLength(glSeasonW.ActualWidth / mWidthL)

        End With
    End Sub

    ''' <summary>
    ''' Pitcher counterpart: five columns for name, VarGS, GS, IP and VarIP, using the same width
    ''' rule.
    ''' </summary>
    Sub ShowUsageHeaderP()

        Dim mMarginL As Single = 0

        With glSeasonW.g_Team_Usage_HeaderP

            .ColumnDefinitions.Clear()
            .Children.Clear()

            .RowDefinitions.Clear()

            .RowDefinitions.Add(New RowDefinition)
            .RowDefinitions.Add(New RowDefinition)

            For a As Integer = 0 To 4
                .ColumnDefinitions.Add(New ColumnDefinition)
                .ColumnDefinitions(.ColumnDefinitions.Count - 1).Width = New GridLength(glSeasonW.ActualWidth / mWidth)
            Next
            .ColumnDefinitions(0).Width = New GridLength(glSeasonW.ActualWidth / mWidthL)

            Dim mHead() As String = Split("Pitchers*Var*GS*IP*Var", "*")

            For a As Integer = 0 To 4
                Dim mBC As String = "RB2"
                If a = 0 Then mBC = "LB2"
                AddGridTB(glSeasonW.g_Team_Usage_HeaderP, mHead(a), Brushes.Black, 1, a, mBC, Font, 1, 1, "", "")
            Next

            ' The total cells over GS (column 2) and IP (column 3) are tagged TP_1 and TP_2, the
            ' slots UpdatePitcherTotals fills.
            For a As Integer = 0 To 1
                Dim mTB As New TextBlock
                mTB.Margin = New Thickness(2)
                Grid.SetRow(mTB, 0)
                Grid.SetColumn(mTB, a + 2)
                mTB.Tag = "TP_" & Format(a + 1)
                mTB.FontSize = GetFontSize(Font, False)
                mTB.Foreground = Brushes.Black
                mTB.TextAlignment = TextAlignment.Right

                glSeasonW.g_Team_Usage_HeaderP.Children.Add(mTB)
            Next

        End With

        With glSeasonW.g_Team_UsageP
            .ColumnDefinitions.Clear()
            .Children.Clear()

            For a = 0 To 4
                .ColumnDefinitions.Add(New ColumnDefinition)
                .ColumnDefinitions(.ColumnDefinitions.Count - 1).Width = New GridLength(glSeasonW.ActualWidth / mWidth)
            Next
            .ColumnDefinitions(0).Width = New GridLength(glSeasonW.ActualWidth / mWidthL)

        End With
    End Sub


    ''' <summary>
    ''' Adds one row per item of m_Usage_Players in list order, so row a and list index a are the
    ''' same batter; both the TextBox and TextBlock tags carry that index.
    ''' </summary>
    Sub ShowUsageBatters()

        With glSeasonW
            .g_Team_UsageB.RowDefinitions.Clear()

            For a As Integer = 0 To m_Usage_Players.Count - 1

                Dim mG As Grid = .g_Team_UsageB
                AddGridRow(mG, glSeasonW.ActualHeight / 35)
                .g_Team_UsageB = mG

                AddGridTB(.g_Team_UsageB, fGetBatName(m_Usage_Players(a).ID), Brushes.Black, a, 0, "L2", Font, 1, 1, "", "")

                For b As Integer = 1 To 3
                    ' Two-digit column numbers read from the string: b = 1 gives 1, b = 2 gives 2
                    ' and b = 3 gives 13, placing VarG, TotG and VarPA under their header labels.
                    Dim mColID As Integer = Val(Mid("010213", 1 + (b - 1) * 2, 2))

                    Dim mUsage() As String = Split("VarG*TotG*VarPA", "*")

                    Dim mTB As New TextBlock
                    mTB.Margin = New Thickness(2)
                    mTB.Padding = New Thickness(0)

                    Grid.SetRow(mTB, a)
                    Grid.SetColumn(mTB, mColID)

                    ' Tags such as 4_TotG hold the row index, an underscore and the field name,
                    ' which UpdateBatter parses back.
                    mTB.Tag = Format(a) & "_" & mUsage(b - 1)

                    mTB.FontSize = GetFontSize(Font, False)
                    mTB.Foreground = Brushes.Black
                    mTB.TextAlignment = TextAlignment.Right

                    .g_Team_UsageB.Children.Add(mTB)
                Next

                ' Editable cells go in columns 3 to 12, bound by property name to C, B1 … DH and
                ' PA of this row's c_Usage.
                For c As Integer = 1 To 10
                    Dim mColID As Integer = 2 + c

                    Dim mUsage() As String = Split("C*B1*B2*B3*SS*LF*CF*RF*DH*PA", "*")
                    Dim mUsageTB As New TextBox

                    ' Only c = 1 to 8 check fielding, reading Fielding(2) to Fielding(9) for C
                    ' through RF. A Def above zero gets a green border, while DH and PA never do.
                    If c < 9 Then
                        If glBattersDB(m_Usage_Players(a).ID).Fielding(c + 1).Def > 0 Then
                            mUsageTB.BorderBrush = Brushes.Green
                            mUsageTB.BorderThickness = New Thickness(GetThickness(2))
                        End If
                    End If

                    ' Two-way binding with the PropertyChanged trigger writes each keystroke into
                    ' the c_Usage item, so Bat_Changed recomputes from current values without
                    ' waiting for focus to leave.
                    Dim mBinding As New Data.Binding(mUsage(c - 1))
                    mBinding.Source = m_Usage_Players(a)
                    mBinding.Mode = Data.BindingMode.TwoWay
                    mBinding.UpdateSourceTrigger = Data.UpdateSourceTrigger.PropertyChanged

                    mUsageTB.SetBinding(TextBox.TextProperty, mBinding)
                    mUsageTB.Margin = New Thickness(2)
                    mUsageTB.Padding = New Thickness(0)

                    mUsageTB.FontSize = GetFontSize(Font, False)
                    Grid.SetRow(mUsageTB, a)
                    Grid.SetColumn(mUsageTB, mColID)
                    mUsageTB.Foreground = Brushes.Black
                    mUsageTB.TextAlignment = TextAlignment.Right

                    ' The bare row index in this tag is what Bat_Changed reads with CInt;
                    ' UpdateBatter passes over TextBoxes by type.
                    mUsageTB.Tag = Format(a)
                    AddHandler mUsageTB.TextChanged, AddressOf Bat_Changed

                    .g_Team_UsageB.Children.Add(mUsageTB)

                Next
                ' Fills this row's VarG, TotG and VarPA; the header totals are computed once after
                ' all rows exist.
                UpdateBatter(a)
            Next
        End With
        UpdateBatterTotals()
    End Sub

    ''' <summary>
    ''' Same pattern for pitchers: read-only VarGS and VarIP go in columns 1 and 4, taken from the
    ''' digits of "14", and the GS and IP TextBoxes go in columns 2 and 3, bound to the c_UsageP
    ''' item. Totals are refreshed once at the end.
    ''' </summary>
    Sub ShowUsagePitchers()

        With glSeasonW
            .g_Team_UsageP.RowDefinitions.Clear()

            For a As Integer = 0 To m_Usage_Pitchers.Count - 1

                Dim mG As Grid = .g_Team_UsageP
                AddGridRow(mG, glSeasonW.ActualHeight / 35)
                .g_Team_UsageP = mG

                AddGridTB(.g_Team_UsageP, fGetPitchName(m_Usage_Pitchers(a).ID), Brushes.Black, a, 0, "L2", Font, 1, 1, "", "")

                For b As Integer = 1 To 2
                    Dim mColID As Integer = Val(Mid("14", b, 1))

                    Dim mUsage() As String = Split("VarGS*VarIP", "*")

                    Dim mTB As New TextBlock
                    mTB.Margin = New Thickness(2)

                    Grid.SetRow(mTB, a)
                    Grid.SetColumn(mTB, mColID)

                    mTB.Tag = Format(a) & "_" & mUsage(b - 1)
                    mTB.Padding = New Thickness(0)

                    mTB.FontSize = GetFontSize(Font, False)
                    mTB.Foreground = Brushes.Black
                    mTB.TextAlignment = TextAlignment.Right

                    .g_Team_UsageP.Children.Add(mTB)
                Next

                For c As Integer = 1 To 2
                    Dim mColID As Integer = 1 + c

                    Dim mUsage() As String = Split("GS*IP", "*")
                    Dim mUsageTB As New TextBox

                    Dim mBinding As New Data.Binding(mUsage(c - 1))
                    mBinding.Source = m_Usage_Pitchers(a)
                    mBinding.Mode = Data.BindingMode.TwoWay
                    mBinding.UpdateSourceTrigger = Data.UpdateSourceTrigger.PropertyChanged

                    mUsageTB.SetBinding(TextBox.TextProperty, mBinding)
                    mUsageTB.Margin = New Thickness(2)
                    mUsageTB.Padding = New Thickness(0)

                    mUsageTB.FontSize = GetFontSize(Font, False)
                    Grid.SetRow(mUsageTB, a)
                    Grid.SetColumn(mUsageTB, mColID)
                    mUsageTB.Foreground = Brushes.Black
                    mUsageTB.TextAlignment = TextAlignment.Right

                    mUsageTB.Tag = Format(a)
                    AddHandler mUsageTB.TextChanged, AddressOf Pitch_Changed

                    .g_Team_UsageP.Children.Add(mUsageTB)

                Next
                UpdatePitcher(a)
            Next
        End With
        UpdatePitcherTotals()
    End Sub


    ''' <summary>
    ''' Handles an edit in GS or IP. The tag of the TextBox that raised the event is the list index,
    ''' the variances are recomputed with the same formulas as SetUsageP, and then that row and the
    ''' header totals are redrawn.
    ''' </summary>
    Sub Pitch_Changed(sender As Object, e As TextChangedEventArgs)

        Dim mArrIndex As Integer = CInt(CType(e.Source, FrameworkElement).Tag)
        Dim ID As Integer = m_Usage_Pitchers(mArrIndex).ID

        With m_Usage_Pitchers(mArrIndex)
            .VarIP = .IP - .ActIP / 3
            .VarGS = .GS - .ActGS
            UpdatePitcher(mArrIndex)

            UpdatePitcherTotals()
        End With
    End Sub

    ''' <summary>
    ''' Handles an edit in any batter TextBox. TotG is rebuilt from the nine position fields,
    ''' replacing the loaded ScaleFG(0): C 100 and DH 20 give TotG 120, and with ActG 130, VarG
    ''' becomes 10. VarPA is PA minus ActPA, as in SetUsageB.
    ''' </summary>
    Sub Bat_Changed(sender As Object, e As TextChangedEventArgs)

        Dim mArrIndex As Integer = CInt(CType(e.Source, FrameworkElement).Tag)
        Dim ID As Integer = m_Usage_Players(mArrIndex).ID

        With m_Usage_Players(mArrIndex)
            .TotG = 0
            .TotG += .C
            .TotG += .B1
            .TotG += .B2
            .TotG += .B3
            .TotG += .SS
            .TotG += .LF
            .TotG += .CF
            .TotG += .RF
            .TotG += .DH

            .VarG = .ActG - .TotG
            .VarPA = .PA - .ActPA

            UpdateBatter(mArrIndex)
            UpdateBatterTotals()
        End With
    End Sub

    ''' <summary>
    ''' Sums each position field over all batters into slots 2 to 10, the same numbers as the header
    ''' tags T_2 to T_10; slots 0 and 1 stay zero, and PA is not totalled.
    ''' </summary>
    Sub UpdateBatterTotals()

        Dim mTotals(10) As Integer

        For a As Integer = 0 To m_Usage_Players.Count - 1

            With m_Usage_Players(a)
                mTotals(2) += .C
                mTotals(3) += .B1
                mTotals(4) += .B2
                mTotals(5) += .B3
                mTotals(6) += .SS
                mTotals(7) += .LF
                mTotals(8) += .CF
                mTotals(9) += .RF
                mTotals(10) += .DH
            End With
        Next

        With glSeasonW.g_Team_Usage_HeaderB

            For a As Integer = 0 To .Children.Count - 1

                ' The type is matched by full name, so only plain TextBlocks are considered and
                ' TextBoxes are passed over.
                If .Children(a).GetType().FullName = GetType(TextBlock).FullName Then
                    Dim mTB As TextBlock = .Children(a)

                    ' Blocks with an empty tag are skipped; a T_ tag picks its slot by the number
                    ' after the underscore.
                    If mTB.Tag <> "" Then
                        Dim mTag() As String = Split(mTB.Tag, "_")
                        If mTag(0) = "T" Then
                            mTB.Text = mTotals(Val(mTag(1)))
                        End If
                    End If
                End If
            Next
        End With
    End Sub

    ''' <summary>
    ''' Sums GS into slot 1 and IP into slot 2 to match the TP_1 and TP_2 tags; slot 0 is unused.
    ''' </summary>
    Sub UpdatePitcherTotals()

        Dim mTotals(2) As Integer

        For a As Integer = 0 To m_Usage_Pitchers.Count - 1

            With m_Usage_Pitchers(a)
                mTotals(1) += .GS
                mTotals(2) += .IP
            End With
        Next

        With glSeasonW.g_Team_Usage_HeaderP

            For a As Integer = 0 To .Children.Count - 1

                If .Children(a).GetType().FullName = GetType(TextBlock).FullName Then
                    Dim mTB As TextBlock = .Children(a)

                    If mTB.Tag <> "" Then
                        Dim mTag() As String = Split(mTB.Tag, "_")
                        If mTag(0) = "TP" Then
                            mTB.Text = mTotals(Val(mTag(1)))
                        End If
                    End If
                End If
            Next
        End With
    End Sub


    ''' <summary>
    ''' The parameter is a row and list index, not a database ID. Every child of the body grid is
    ''' scanned and only TextBlocks whose tag starts with that index are rewritten, so one edit
    ''' costs a pass over the whole grid.
    ''' </summary>
    Sub UpdateBatter(ID As Integer)

        With glSeasonW.g_Team_UsageB

            For a As Integer = 0 To .Children.Count - 1

                If .Children(a).GetType().FullName = GetType(TextBlock).FullName Then
                    Dim mTB As TextBlock = .Children(a)

                    If mTB.Tag <> "" Then
                        Dim mTag() As String = Split(mTB.Tag, "_")
                        ' Val takes the numeric prefix of the tag, so 12_VarG yields 12.
                        If Val(mTag(0)) = ID Then
                            Select Case mTag(1)
                                Case "VarG"
                                    mTB.Text = m_Usage_Players(ID).VarG
                                Case "TotG"
                                    mTB.Text = m_Usage_Players(ID).TotG
                                Case "VarPA"
                                    mTB.Text = m_Usage_Players(ID).VarPA
                            End Select
                        End If
                    End If
                End If
            Next

        End With
    End Sub

    ''' <summary>
    ''' Same scan as UpdateBatter over the pitcher grid, rewriting the VarGS and VarIP cells of the
    ''' given list index.
    ''' </summary>
    Sub UpdatePitcher(ID As Integer)

        With glSeasonW.g_Team_UsageP

            For a As Integer = 0 To .Children.Count - 1

                If .Children(a).GetType().FullName = GetType(TextBlock).FullName Then
                    Dim mTB As TextBlock = .Children(a)

                    If mTB.Tag <> "" Then
                        Dim mTag() As String = Split(mTB.Tag, "_")
                        If Val(mTag(0)) = ID Then
                            Select Case mTag(1)
                                Case "VarGS"
                                    mTB.Text = m_Usage_Pitchers(ID).VarGS
                                Case "VarIP"
                                    mTB.Text = m_Usage_Pitchers(ID).VarIP
                            End Select
                        End If
                    End If
                End If
            Next

        End With
    End Sub

End Module
