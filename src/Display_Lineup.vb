Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports System.Windows.Media

''' <summary>
''' The two lineup cards of the game screen. The batting side's card is bdr_Lineup2 and the
''' fielding side's bdr_Lineup1, which shares its place with the ballpark card (ShowPark) and with
''' the substitution lineup (DisplayLineupSubs).
''' </summary>
Module Display_Lineup

    ''' <summary>Captions of the stat column, by glUserOptions.LineupStats (0 to 5).</summary>
    Private ReadOnly mStatName() As String = {"Today", "AVG", "HR", "SB", "OBP", "SLG"}

    ''' <summary>
    ''' Draws team iTeam's (0 visitors, 1 home) batting order with positions and the stat chosen by
    ''' LineupStats (a click on the header moves it on), and its pitcher. The batter up is shaded.
    ''' On the fielding side a click on a slot number picks the batting slot for a quick
    ''' substitution (Engine_Sub_Quick.subPosChanged), and bSubPos shades the slot picked so far.
    ''' </summary>
    Public Sub DisplayLineup(ByVal iTeam As Integer, Optional ByVal bSubPos As Boolean = False)
        If glGame(glData.RTSGame).Auto Then Exit Sub
        Dim bField As Boolean = (iTeam <> glGame(glData.RTSGame).Bat)
        Dim bdr As Border = glSeasonW.bdr_Lineup2
        If bField Then bdr = glSeasonW.bdr_Lineup1

        Dim fs As Double = GetFontSize(10, False)
        Dim g As Grid = NewLineupGrid()

        Dim iStat As Integer = glUserOptions.LineupStats
        If iStat < 0 Or iStat > 5 Then iStat = 0
        AddTB(g, fGetNameTShort(glGA(glData.RTSGame).Team(iTeam).id), fs, 0, 0, Colors.White, "LBG", 1, 3)
        AddTB(g, mStatName(iStat), fs, 0, 3, Colors.White, "RBG")

        For i As Integer = 1 To 9
            Dim iLine As Integer = glGame(glData.RTSGame).Team(iTeam).Lineup(i)
            Dim sNote As String = ""
            If Not bField And i = glGame(glData.RTSGame).Team(iTeam).BatterUp Then sNote = "1"
            If bField And bSubPos And i = glGame(glData.RTSGame).QuickSubBatPos Then sNote = "2"

            AddTB(g, Format(i, ""), fs, i, 0, Colors.White, "C" & sNote, 1, 1, 0, 0, Format(i, ""))
            If bField Then
                Dim tSlot As TextBlock = g.Children(g.Children.Count - 1)
                AddHandler tSlot.MouseDown, AddressOf subPosChanged
            End If
            If iLine > 0 Then
                Dim bs As c_BatStats = glGA(glData.RTSGame).Team(iTeam).BatStats(iLine)
                Dim r As c_BattersG = glGame(glData.RTSGame).glTeam(iTeam).BatRoster(bs.id)
                Dim sName As String = Trim(r.cName) & " " & Trim(r.sName)
                If bs.Injured Or bs.Ejected Then sName &= " *"
                AddTB(g, sName, fs, i, 1, Colors.White, "L." & sNote)
                AddTB(g, fGetFieldPosShort(bs.Field.POS, True), fs, i, 2, Colors.White, "C" & sNote)
                AddTB(g, fGetLineupStat(bs, r, iStat), fs, i, 3, Colors.White, "R" & sNote)
            End If
        Next

        'Pitcher on the mound (or, for the batting side, the one who will take it)
        Dim iUp As Integer = glGame(glData.RTSGame).Team(iTeam).PitcherUp
        If glGA(glData.RTSGame).Team(iTeam).PitchStats.Count > iUp Then
            Dim p As c_PitchersG = fGetPitcher(iTeam)
            AddTB(g, "P", fs, 10, 0, Colors.White, "CB")
            AddTB(g, Trim(p.cName) & " " & Trim(p.sName), fs, 10, 1, Colors.White, "LB.", 1, 2)
            AddTB(g, "BF " & Format(fGetBF(iUp, iTeam), ""), fs, 10, 3, Colors.White, "RB")
        End If

        ' The fielding card stands in for the ballpark card; a right click swaps them back.
        If bField And glUserOptions.ShowPark Then AddHandler g.MouseDown, AddressOf Display_GamePC.ToggleBP
        bdr.Child = g
    End Sub

    ''' <summary>A lineup card: slot, name, position and stat columns; a header row, nine slots and a last row.</summary>
    Private Function NewLineupGrid() As Grid
        Dim g As New Grid
        g.Background = Brushes.Transparent
        g.Margin = New Thickness(4)
        For Each w As Double In New Double() {1, 6, 1.2, 2}
            Dim cd As New ColumnDefinition
            cd.Width = New GridLength(w, GridUnitType.Star)
            g.ColumnDefinitions.Add(cd)
        Next
        For r As Integer = 0 To 10
            g.RowDefinitions.Add(New RowDefinition)
        Next
        Return g
    End Function

    ''' <summary>
    ''' The lineup's stat column: 0 today's hits-at bats, then the player's actual season AVG, HR,
    ''' SB, OBP and SLG.
    ''' </summary>
    Private Function fGetLineupStat(bs As c_BatStats, r As c_BattersG, iStat As Integer) As String
        With glBattersDB(r.ID).Stats
            Select Case iStat
                Case 1 : Return Format(fGetBatAvgT(glBattersDB(r.ID).Stats), "#.000")
                Case 2 : Return Format(.Real_T(7), "")
                Case 3 : Return Format(.Real_T(9), "")
                Case 4 : Return Format(fGetBatOBPT(glBattersDB(r.ID).Stats), "#.000")
                Case 5 : Return Format(fGetBatSlgT(glBattersDB(r.ID).Stats), "#.000")
                Case Else : Return Format(bs.Hits(0, 0), "") & "-" & Format(bs.AB(0), "")
            End Select
        End With
    End Function

    ''' <summary>
    ''' The lineup being built in a full substitution (glSub), drawn in bdr_Lineup1: a slot number
    ''' takes the player picked in the list (SubPosChanged_New), a name makes that player the
    ''' pitcher (SubPitcher_ClickNew), a position takes the position chosen with the buttons below
    ''' (SubPos_ClickNew, SubNewPosSel_Click). Looking at the batting side (glSub.Bat) is read-only.
    ''' </summary>
    Public Sub DisplayLineupSubs()
        If glGame(glData.RTSGame).Auto Then Exit Sub
        Dim iTeam As Integer = 1 - glGame(glData.RTSGame).Bat
        If glSub.Bat Then iTeam = glGame(glData.RTSGame).Bat
        Dim bEdit As Boolean = Not glSub.Bat

        Dim fs As Double = GetFontSize(10, False)
        Dim g As Grid = NewLineupGrid()

        AddTB(g, fGetNameTShort(glGA(glData.RTSGame).Team(iTeam).id) & " Substitution", fs, 0, 0, Colors.White, "LB", 1, 4)

        For i As Integer = 1 To 9
            Dim sNote As String = ""
            If i = glSub.PitcherSlot Then sNote = "1"
            AddTB(g, Format(i, ""), fs, i, 0, Colors.White, "C" & sNote, 1, 1, 0, 0, Format(i, ""))
            If bEdit Then
                Dim tSlot As TextBlock = g.Children(g.Children.Count - 1)
                AddHandler tSlot.MouseDown, AddressOf SubPosChanged_New
                Try
                    If glUserOptions.ToolTips Then tSlot.ToolTip = GetToolTip("Left-Click", "Put the selected player in this slot.")
                Catch
                End Try
            End If
            If glSub.Lineup(i) > 0 Then
                Dim r As c_BattersG = glGame(glData.RTSGame).glTeam(iTeam).BatRoster(glSub.Lineup(i))
                If bEdit Then
                    AddTB(g, Trim(r.cName) & " " & Trim(r.sName), fs, i, 1, Colors.White, "L._" & sNote, 1, 1, 0, 0, Format(i, ""))
                Else
                    AddTB(g, Trim(r.cName) & " " & Trim(r.sName), fs, i, 1, Colors.White, "L." & sNote)
                End If
            End If
            Dim sPos As String = "?"
            If glSub.Field(i) > 0 Then sPos = fGetFieldPosShort(glSub.Field(i), True)
            If bEdit Then
                AddTB(g, sPos, fs, i, 2, Colors.White, "C]", 1, 1, 0, 0, Format(i, ""))
            Else
                AddTB(g, sPos, fs, i, 2, Colors.White, "C" & sNote)
            End If
        Next

        If bEdit Then
            Dim wp As New WrapPanel
            wp.HorizontalAlignment = HorizontalAlignment.Center
            For p As Integer = 1 To 10
                wp.Children.Add(AddButton(fGetFieldPosShort(p, True), Format(p, ""), 88, 0, 0, True, glSub.PosSel = p))
            Next
            Grid.SetRow(wp, 10)
            Grid.SetColumnSpan(wp, 4)
            g.Children.Add(wp)
        End If

        glSeasonW.bdr_Lineup1.Child = g
    End Sub

End Module
