Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports System.Windows.Media

''' <summary>
''' The players screen (main menu 5) for player glData.PID (a glUIDDB index) on team
''' glData.PlayerTeam: the team and player combos, the header, and the summary, batting and
''' pitching pages that ShowPlayerScreenMenu 1 to 3 draws into stk_playerstats.
''' </summary>
Module Display_Player_Screen

    ''' <summary>
    ''' While True the combo handlers ignore the selection changes made when filling them.
    ''' </summary>
    Private mLock As Boolean
    ''' <summary>
    ''' The card on the summary page and whether it shows the pitching side; ChangeCard flips it.
    ''' </summary>
    Private mCard As Border
    Private mPitchCard As Boolean

    ''' <summary>
    ''' The two-digit Real_S indexes of the real-life lines, one per column of the web player page's
    ''' tables (Web_Player_Splits.BAT_HEAD and PITCH_HEAD).
    ''' </summary>
    Private Const BAT_REAL As String = "011802030405060708091011131215161419202125"
    Private Const PITCH_REAL As String = "010207240304050809201011121413161825"

    ''' <summary>
    ''' Main menu 5: picks the player (one forced by a link, the last one shown, or the first of
    ''' the tracked team), shows his summary and fills the team and player combos.
    ''' </summary>
    Public Sub AddCombos()
        If glData.ForcePID > 0 Then
            glData.PID = glData.ForcePID
            glData.ForcePID = 0
        End If
        If glData.PID = 0 Or glData.PID > glUIDDB.Count - 1 Then
            glData.PlayerTeam = 1
            If glSeasonOptions.TeamTrack > 0 Then glData.PlayerTeam = glSeasonOptions.TeamTrack
            glData.PID = fGetTeamPlayers(glData.PlayerTeam)(1)
        End If

        ShowPlayerScreenMenu(1)

        mLock = True
        With glSeasonW.cmbPTeam
            .Items.Clear()
            .FontSize = GetFontSize(10, False)
            .Width = glSeasonW.ActualWidth / 8
            For i As Integer = 1 To glTeamsDB.Count - 1
                Dim cbi As New ComboBoxItem
                cbi.Content = Trim(fGetNameT(glTeamSort(i), False))
                cbi.Tag = Format(glTeamSort(i), "")
                .Items.Add(cbi)
                If glTeamSort(i) = glData.PlayerTeam Then .SelectedIndex = i - 1
            Next
            RemoveHandler .SelectionChanged, AddressOf PTeam_Changed
            AddHandler .SelectionChanged, AddressOf PTeam_Changed
        End With
        FillPlayerCombo(glData.PlayerTeam)
        With glSeasonW.cmbPlayer
            RemoveHandler .SelectionChanged, AddressOf Player_Changed
            AddHandler .SelectionChanged, AddressOf Player_Changed
        End With
        mLock = False
    End Sub

    ''' <summary>
    ''' The players who are or were with team iT (team 0: the unattached ones), in surname order, from index 1.
    ''' </summary>
    Private Function fGetTeamPlayers(ByVal iT As Integer) As Integer()
        Dim bIn(glUIDDB.Count - 1) As Boolean
        For i As Integer = 1 To glBattersDB.Count - 1
            If glBattersDB(i).Team = iT Then bIn(glBattersDB(i).UID) = True
        Next
        For i As Integer = 1 To glPitchersDB.Count - 1
            If glPitchersDB(i).Team = iT Then bIn(glPitchersDB(i).UID) = True
        Next
        For u As Integer = 1 To glUIDDB.Count - 1
            For k As Integer = 0 To 5
                If iT > 0 And (glUIDDB(u).TeamBT(k) = iT Or glUIDDB(u).TeamPT(k) = iT) Then bIn(u) = True
            Next
        Next

        Dim iList(0) As Integer
        For u As Integer = 1 To glUIDDB.Count - 1
            If bIn(u) Then
                ReDim Preserve iList(UBound(iList) + 1)
                iList(UBound(iList)) = u
            End If
        Next

        Dim bDone As Boolean
        Do
            bDone = True
            For x As Integer = 1 To UBound(iList) - 1
                Dim s1 As String = Trim(glUIDDB(iList(x)).sName) & " " & Trim(glUIDDB(iList(x)).cName)
                Dim s2 As String = Trim(glUIDDB(iList(x + 1)).sName) & " " & Trim(glUIDDB(iList(x + 1)).cName)
                If s1 > s2 Then
                    Dim t As Integer = iList(x) : iList(x) = iList(x + 1) : iList(x + 1) = t
                    bDone = False
                End If
            Next
        Loop Until bDone
        Return iList
    End Function

    Private Sub FillPlayerCombo(ByVal iT As Integer)
        Dim iList() As Integer = fGetTeamPlayers(iT)
        With glSeasonW.cmbPlayer
            .Items.Clear()
            .FontSize = GetFontSize(10, False)
            .Width = glSeasonW.ActualWidth / 8
            For i As Integer = 1 To UBound(iList)
                Dim cbi As New ComboBoxItem
                cbi.Content = Trim(glUIDDB(iList(i)).sName) & ", " & Trim(glUIDDB(iList(i)).cName)
                cbi.Tag = Format(iList(i), "")
                .Items.Add(cbi)
                If iList(i) = glData.PID Then .SelectedIndex = i - 1
            Next
        End With
    End Sub

    ''' <summary>
    ''' A new team lists its players and shows the first of them.
    ''' </summary>
    Private Sub PTeam_Changed(sender As Object, e As SelectionChangedEventArgs)
        If mLock Or glSeasonW.cmbPTeam.SelectedIndex < 0 Then Exit Sub
        mLock = True
        FillPlayerCombo(glTeamSort(glSeasonW.cmbPTeam.SelectedIndex + 1))
        mLock = False
        glSeasonW.cmbPlayer.SelectedIndex = 0
    End Sub

    Private Sub Player_Changed(sender As Object, e As SelectionChangedEventArgs)
        If mLock Or glSeasonW.cmbPlayer.SelectedIndex < 0 Then Exit Sub
        glData.PID = Val(CType(glSeasonW.cmbPlayer.SelectedItem, ComboBoxItem).Tag)
        glData.PlayerTeam = glTeamSort(glSeasonW.cmbPTeam.SelectedIndex + 1)
        ShowPlayerScreenMenu(1)
    End Sub

    ''' <summary>
    ''' The header bar in the team's colours: photo, name (with the nickname of the bio), team and
    ''' positions, the team logo and the print icon.
    ''' </summary>
    Public Sub ShowPlayerHeader()
        Dim g As Grid = glSeasonW.g_Player_Header
        Dim iT As Integer = glData.PlayerTeam
        g.Children.Clear()
        SetGrid(g, 2, 3, glSeasonW.ActualHeight / 30, "181")
        g.Background = New LinearGradientBrush(GetTeamColor(iT, 2), Colors.Transparent, New Point(0, 0), New Point(2, 0))
        Dim ForeBrush As Brush = New SolidColorBrush(GetTeamColor(iT, 1))

        Dim sPic As String = fGetPPic(glData.PID, iT)
        If sPic <> "" Then AddGridImage(sPic, g, 0, 0, 2, 1, False, glSeasonW.ActualHeight / 15)

        Dim bio As c_Bio = GetBio(glData.PID)
        Dim sName As String = Trim(glUIDDB(glData.PID).cName)
        If Trim(bio.p_Nickname) <> "" And Trim(bio.p_Nickname) <> "0" Then sName = sName & " """ & Trim(bio.p_Nickname) & """"
        sName = sName & " " & Trim(glUIDDB(glData.PID).sName)
        AddGridTB(g, sName, ForeBrush, 0, 1, "LB", 20)

        Dim sTeam As String = "Unattached"
        If iT > 0 Then sTeam = fGetNameT(iT)
        Dim sPos As String = fGetPositions(fGetPlayerID(False))
        If sPos <> "" Then sTeam = sTeam & ", " & sPos
        AddGridTB(g, sTeam, ForeBrush, 1, 1, "LB", 12)

        If iT > 0 Then
            Dim sLogo As String = fGetTeamLogo(iT)
            If sLogo <> "" Then AddGridImage(glUserPath & "pictures\logos\" & sLogo, g, 0, 2, 2, 1, False, glSeasonW.ActualHeight / 15, "R")
        End If

        Dim imgPrint As New Image
        imgPrint.Source = New System.Windows.Media.Imaging.BitmapImage(New System.Uri(glPath & "pictures\icons\print.png"))
        imgPrint.Margin = New Thickness(2, 2, 10, 2)
        imgPrint.MaxHeight = glSeasonW.ActualHeight / 18
        imgPrint.HorizontalAlignment = HorizontalAlignment.Right
        Grid.SetColumn(imgPrint, 1) : Grid.SetRowSpan(imgPrint, 2)
        AddHandler imgPrint.MouseDown, AddressOf Player_Print
        g.Children.Add(imgPrint)
    End Sub

    ''' <summary>
    ''' The header's print icon: the print dialog's player branch (batting and pitching reports).
    ''' </summary>
    Public Sub Player_Print(sender As Object, e As MouseButtonEventArgs)
        e.Handled = True
        QueryPrintScorecard(False, False, True)
    End Sub

    ''' <summary>
    ''' Page 1: the player's card with his bio beside it, then his batting and pitching lines.
    ''' bPitch asks for the pitching card; a player with only one card gets that one.
    ''' </summary>
    Public Sub ShowPlayerSummary(ByVal bPitch As Boolean)
        Dim iB As Integer = fGetPlayerID(False)
        Dim iP As Integer = fGetPlayerID(True)
        mPitchCard = (bPitch And iP > 0) Or iB = 0

        Dim stk As StackPanel = glSeasonW.stk_playerstats
        stk.Children.Clear()
        Dim sp As New StackPanel
        sp.Orientation = Orientation.Horizontal
        stk.Children.Add(sp)

        mCard = GetNewBatterCard()
        mCard.Margin = New Thickness(10)
        mCard.Height = glSeasonW.ActualHeight / 2.6
        mCard.Width = mCard.Height * 0.72
        mCard.VerticalAlignment = VerticalAlignment.Top
        sp.Children.Add(mCard)
        If mPitchCard Then
            ShowPitchCard(2, iP, "N", mCard)
        Else
            ShowBatCard(2, iB, False, mCard)
        End If

        sp.Children.Add(GetBioGrid(iB))

        If glUIDDB(glData.PID).BatID > 0 Then stk.Children.Add(GetBattingLines())
        If glUIDDB(glData.PID).PitchID > 0 Then stk.Children.Add(GetPitchingLines())
    End Sub

    ''' <summary>
    ''' A click on a player card. The card of the summary page turns to the player's other card.
    ''' </summary>
    Public Sub ChangeCard(sender As Object, e As MouseButtonEventArgs)
        e.Handled = True
        If sender Is mCard Then ShowPlayerSummary(Not mPitchCard)
    End Sub

    ''' <summary>
    ''' Page 2: the batting lines, the lines against right- and left-handed pitchers, and the
    ''' splits of the game log.
    ''' </summary>
    Public Sub ShowPlayerB()
        Dim stk As StackPanel = glSeasonW.stk_playerstats
        stk.Children.Clear()
        stk.Children.Add(GetBattingLines())

        Dim g As Grid = GetStatsGrid("Platoon", Split(BAT_HEAD, "*"))
        For k As Integer = 1 To 2
            Dim v(45) As Single
            For x As Integer = 1 To 45
                v(x) = glPStatsB(glUIDDB(glData.PID).BatID).Data(x, k, 0)
            Next
            If k = 1 Then
                AddStatsLine(g, "vs RHP", v, BAT_DATA, 3, False, "")
            Else
                AddStatsLine(g, "vs LHP", v, BAT_DATA, 3, False, "")
            End If
        Next
        stk.Children.Add(g)

        GetBatterSplits()
        stk.Children.Add(GetSplitsGrid(False))
    End Sub

    ''' <summary>
    ''' Page 3: the pitching lines and the splits of the game log.
    ''' </summary>
    Public Sub ShowPlayerP()
        Dim stk As StackPanel = glSeasonW.stk_playerstats
        stk.Children.Clear()
        stk.Children.Add(GetPitchingLines())

        GetPitcherSplits()
        stk.Children.Add(GetSplitsGrid(True))
    End Sub

    ''' <summary>
    ''' The player's bio (data\bio\bio_year.xml, or the RAFT file for a RAFT player, whose UID
    ''' carries three more characters); an empty c_Bio when none is found.
    ''' </summary>
    Public Function GetBio(ByVal iUID As Integer) As c_Bio
        With glUIDDB(iUID)
            If Len(.UID) > 9 Then Return GetEncBio(Left(.UID, Len(.UID) - 3), .Year, True)
            Return GetEncBio(Trim(.UID), .Year, False)
        End With
    End Function

    ''' <summary>
    ''' The player's batting (bPitch False) or pitching record: the one on glData.PlayerTeam, else
    ''' his first one; 0 when he has none.
    ''' </summary>
    Private Function fGetPlayerID(ByVal bPitch As Boolean) As Integer
        If bPitch Then
            For i As Integer = 1 To glPitchersDB.Count - 1
                If glPitchersDB(i).UID = glData.PID And glPitchersDB(i).Team = glData.PlayerTeam Then Return i
            Next
            Return glUIDDB(glData.PID).ReverseID_PID(0)
        End If
        For i As Integer = 1 To glBattersDB.Count - 1
            If glBattersDB(i).UID = glData.PID And glBattersDB(i).Team = glData.PlayerTeam Then Return i
        Next
        Return glUIDDB(glData.PID).ReverseID_BID(0)
    End Function

    ''' <summary>
    ''' The positions batter record iB can field, for example "SS, 2B"; "" for none.
    ''' </summary>
    Private Function fGetPositions(ByVal iB As Integer) As String
        Dim sPos As String = ""
        If iB = 0 Then Return sPos
        For a As Integer = 1 To 9
            If glBattersDB(iB).Fielding(a).Def > 0 Then
                If sPos <> "" Then sPos = sPos & ", "
                sPos = sPos & fGetFieldPos(a)
            End If
        Next
        Return sPos
    End Function

    Private Function GetBioGrid(ByVal iB As Integer) As Grid
        Dim bio As c_Bio = GetBio(glData.PID)
        Dim g As New Grid
        g.Margin = New Thickness(10)
        g.VerticalAlignment = VerticalAlignment.Top
        Dim sLines(4) As String

        sLines(0) = "Position(s): " & fGetPositions(iB)
        sLines(1) = "Bats: " & Trim(bio.p_Bats) & ", Throws: " & Trim(bio.p_Throws)
        sLines(2) = "Height: "
        ' Height is stored in inches, so 74 shows as 6'2".
        If bio.p_Height > 0 Then sLines(2) = sLines(2) & Format(Int(bio.p_Height / 12), "") & "'" & Format(bio.p_Height - Int(bio.p_Height / 12) * 12, "") & """"
        sLines(2) = sLines(2) & ", Weight: "
        If bio.p_Weight > 0 Then sLines(2) = sLines(2) & Format(bio.p_Weight, "")
        sLines(3) = "Born: "
        If bio.b_Day > 0 Then sLines(3) = sLines(3) & Format(bio.b_Month, "") & "-" & Format(bio.b_Day, "") & "-" & Format(bio.b_Year, "")
        If Trim(bio.b_Country) = "USA" Then
            sLines(3) = sLines(3) & ", " & Trim(bio.b_City) & ", " & Trim(bio.b_State)
        ElseIf Trim(bio.b_Country) <> "" Then
            sLines(3) = sLines(3) & ", " & Trim(bio.b_Country)
        End If
        sLines(4) = "Debut: "
        If bio.d_Day > 0 Then sLines(4) = sLines(4) & Format(bio.d_Month, "") & "-" & Format(bio.d_Day, "") & "-" & Format(bio.d_Year, "")

        For i As Integer = 0 To 4
            AddGridRow(g, CInt(glSeasonW.ActualHeight / 35))
            AddGridTB(g, sLines(i), Brushes.Black, i, 0, "L", 12)
        Next
        Return g
    End Function

    ''' <summary>
    ''' A line for each team the player batted for, the season total when there is more than one
    ''' team, and his real-life line.
    ''' </summary>
    Private Function GetBattingLines() As Grid
        Dim g As Grid = GetStatsGrid("Batting", Split(BAT_HEAD, "*"))
        Dim iTeams As Integer = 0
        With glUIDDB(glData.PID)
            For a As Integer = 0 To 5
                If .TeamBT(a) > 0 Then
                    iTeams += 1
                    AddStatsLine(g, fGetNameT(.TeamBT(a), False), fGetLine(glPTStatsB(.TeamBS(a))), BAT_DATA, 3, False, "")
                End If
            Next
            If iTeams > 1 Then AddStatsLine(g, "Total", fGetLine(glPStatsB(.BatID)), BAT_DATA, 3, False, "B")
            If .ReverseID_BID(0) > 0 Then AddStatsLine(g, "Real", glBattersDB(.ReverseID_BID(0)).Stats.Real_S, BAT_REAL, 2, False, "I")
        End With
        Return g
    End Function

    Private Function GetPitchingLines() As Grid
        Dim g As Grid = GetStatsGrid("Pitching", Split(PITCH_HEAD, "*"))
        Dim iTeams As Integer = 0
        With glUIDDB(glData.PID)
            For a As Integer = 0 To 5
                If .TeamPT(a) > 0 Then
                    iTeams += 1
                    AddStatsLine(g, fGetNameT(.TeamPT(a), False), fGetLine(glPTStatsP(.TeamPS(a))), PITCH_DATA, 3, True, "")
                End If
            Next
            If iTeams > 1 Then AddStatsLine(g, "Total", fGetLine(glPStatsP(.PitchID)), PITCH_DATA, 3, True, "B")
            If .ReverseID_PID(0) > 0 Then AddStatsLine(g, "Real", glPitchersDB(.ReverseID_PID(0)).Stats.Real_S, PITCH_REAL, 2, True, "I")
        End With
        Return g
    End Function

    ''' <summary>
    ''' The overall line (second and third index 0) of a stats row.
    ''' </summary>
    Private Function fGetLine(ByVal c As Def_Collections.c_Stats3_COL) As Single()
        Dim v(UBound(c.Data, 1)) As Single
        For x As Integer = 0 To UBound(v)
            v(x) = c.Data(x, 0, 0)
        Next
        Return v
    End Function

    ''' <summary>
    ''' A table with its title and a heading row: a wide name column and one column a stat.
    ''' </summary>
    Private Function GetStatsGrid(ByVal sTitle As String, ByVal sHead() As String) As Grid
        Dim g As New Grid
        g.Margin = New Thickness(10, 5, 10, 5)
        g.Background = New SolidColorBrush(Colors.White)
        g.Background.Opacity = 0.8
        Dim cd As New ColumnDefinition
        cd.Width = New GridLength(4, GridUnitType.Star)
        g.ColumnDefinitions.Add(cd)
        For i As Integer = 0 To UBound(sHead)
            cd = New ColumnDefinition
            cd.Width = New GridLength(1, GridUnitType.Star)
            g.ColumnDefinitions.Add(cd)
        Next
        Dim iTeam As Integer = glData.PlayerTeam
        AddGridRow(g, CInt(glSeasonW.ActualHeight / 35))
        Dim bdr As New Border
        bdr.Background = New SolidColorBrush(GetTeamColor(iTeam, 2))
        Grid.SetColumnSpan(bdr, sHead.Length + 1)
        g.Children.Add(bdr)
        AddGridTB(g, " " & sTitle, New SolidColorBrush(GetTeamColor(iTeam, 1)), 0, 0, "LB", 12, , sHead.Length + 1)
        AddGridRow(g, CInt(glSeasonW.ActualHeight / 40))
        For i As Integer = 0 To UBound(sHead)
            AddGridTB(g, sHead(i), Brushes.Black, 1, i + 1, "RB", 10)
        Next
        Return g
    End Function

    ''' <summary>
    ''' The splits table of glSplits, its rows labelled and grouped as on the player's web page.
    ''' </summary>
    Private Function GetSplitsGrid(ByVal bPitch As Boolean) As Grid
        Dim sHead As String = BAT_HEAD, sData As String = BAT_DATA
        If bPitch Then sHead = PITCH_HEAD : sData = PITCH_DATA
        Dim g As Grid = GetStatsGrid("Splits", Split(sHead, "*"))
        For r As Integer = 0 To glSplits.Count - 1
            Dim sGroup As String = ""
            Dim sSplit As String = fSplitLabel(r, bPitch, sGroup)
            If sGroup <> "" Then AddGroupLine(g, sGroup)
            If sSplit <> "" Then AddStatsLine(g, sSplit, glSplits(r).Data, sData, 3, bPitch, "")
        Next
        Return g
    End Function

    Private Sub AddGroupLine(ByVal g As Grid, ByVal sText As String)
        AddGridRow(g, CInt(glSeasonW.ActualHeight / 40))
        AddGridTB(g, sText, Brushes.Black, g.RowDefinitions.Count - 1, 0, "LBU", 10, , g.ColumnDefinitions.Count)
    End Sub

    ''' <summary>
    ''' One line of values v: sIdx holds, for each column, the index into v in iLen digits. Batting
    ''' rates show three decimals; pitching innings are kept in outs and shown as whole.thirds, and
    ''' ERA and WHIP show two decimals. sNote adds "B" bold or "I" italic.
    ''' </summary>
    Private Sub AddStatsLine(ByVal g As Grid, ByVal sLabel As String, ByVal v() As Single, ByVal sIdx As String, ByVal iLen As Integer, ByVal bPitch As Boolean, ByVal sNote As String)
        AddGridRow(g, CInt(glSeasonW.ActualHeight / 40))
        Dim iRow As Integer = g.RowDefinitions.Count - 1
        AddGridTB(g, sLabel, Brushes.Black, iRow, 0, "L" & sNote, 10)
        Dim iCols As Integer = Len(sIdx) / iLen
        For iCol As Integer = 1 To iCols
            Dim vData As Single = v(Val(Mid(sIdx, 1 + (iCol - 1) * iLen, iLen)))
            Dim sText As String
            If bPitch Then
                Select Case iCol
                    Case 8
                        ' 20 outs shows as 6.2.
                        sText = Format(Int(vData / 3) + (vData - Int(vData / 3) * 3) / 10, "#0.0")
                    Case 4, 18
                        sText = Format(vData, "#0.00")
                    Case Else
                        sText = Format(vData, "##0")
                End Select
            Else
                If iCol > 17 Then
                    sText = Format(vData, ".000")
                Else
                    sText = Format(vData, "##0")
                End If
            End If
            AddGridTB(g, sText, Brushes.Black, iRow, iCol, "R" & sNote, 10)
        Next
    End Sub

End Module
