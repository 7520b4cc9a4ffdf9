Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Controls.Primitives
Imports System.Windows.Input
Imports System.Windows.Media

''' <summary>
''' Scores a set-up game from its box score. Every figure of the score screen is a cell that the
''' left button raises by one and the right button lowers by one (never below 0). A player's name
''' brings a substitute in after him (pu_score), his position opens his fielding (pu_scorefielding).
''' Finishing checks the lines and archives the game as a played game is.
''' </summary>
Module Game_Score
    ''' <summary>Side whose batting and pitching lines are shown: 0 visitors, 1 home.</summary>
    Private mTeam As Integer
    ''' <summary>Side, BatStats line and chosen position of the substitute or fielding popup.</summary>
    Private mSubTeam As Integer
    Private mSubLine As Integer
    Private mSubPos As Integer
    ''' <summary>The fielding popup's table of positions, replaced for each player shown.</summary>
    Private mFieldGrid As Grid

    Private ReadOnly mBatCols() As String = Split("AB R H 2B 3B HR RBI BB IBB SO HBP SH SF GDP SB CS", " ")
    Private ReadOnly mPitchCols() As String = Split("IP H 2B 3B HR R ER BB IBB SO HBP WP BK BF W L S HLD BS", " ")
    Private ReadOnly mFieldCols() As String = Split("INN PO A E DP", " ")

    ''' <summary>
    ''' The pre-game screen's score entry: shows the score screen for glGA(glData.RTSGame), the game
    ''' just set up (or reloaded from its save), with the box score lines entered so far.
    ''' </summary>
    Public Sub ShowScoreGame()
        glData.ScoreSetUp = True
        mTeam = 0
        With glGA(glData.RTSGame)
            .Scored = 1
            For t As Integer = 0 To 1
                Do While .Team(t).InnScore.Count - 1 < .NoInns
                    .Team(t).InnScore.Add(0)
                Loop
            Next
            With glSeasonW
                .dp_menu7.Visibility = Visibility.Collapsed
                .dp_pregame.Visibility = Visibility.Collapsed
                .dp_stadium.Visibility = Visibility.Collapsed
                .dp_ScoreGame.Visibility = Visibility.Visible
                SetGrid(.g_ScoreGame_Header, 1, 1, .ActualHeight / 25, "1")
                .g_ScoreGame_Header.Children.Clear()
            End With
            Dim sHead As String = fGetNameT(.Team(0).id) & " @ " & fGetNameT(.Team(1).id)
            sHead &= ", " & fGetDateG(glScheduleDB(.id).Day, glScheduleDB(.id).Month, glScheduleDB(.id).Year)
            AddGridTB(glSeasonW.g_ScoreGame_Header, sHead, Brushes.Black, 0, 0, "CB", 14)
        End With
        glSeasonW.tb_Score_MVP.Text = "MVP: "
        ' Cleared so that the pick stored with this game, not the last game's, is selected.
        glSeasonW.cmbScoreMVP.Items.Clear()
        FillScoreMVP()
        ShowScoreLines()
    End Sub

    ''' <summary>
    ''' Redraws the buttons, the line score and the shown side's batting and pitching lines.
    ''' </summary>
    Private Sub ShowScoreLines()
        Dim h As Single = glSeasonW.ActualHeight / 40
        Dim sW As String
        Dim g As Grid
        With glGA(glData.RTSGame)
            With glSeasonW.stk_ScoreButtons.Children
                .Clear()
                .Add(AddButton(fGetNameT(glGA(glData.RTSGame).Team(0).id), "T0", 11, 0, 0, True, mTeam = 0))
                .Add(AddButton(fGetNameT(glGA(glData.RTSGame).Team(1).id), "T1", 11, 0, 0, True, mTeam = 1))
                .Add(AddButton("New Pitcher", "P", 11))
                .Add(AddButton("Undo Sub", "U", 11))
                .Add(AddButton("+ Inning", "I+", 11))
                .Add(AddButton("- Inning", "I-", 11))
                .Add(AddButton("Save/Exit", "S", 11))
                .Add(AddButton("Finish Game", "F", 11, 0, 0, True, False, False, True))
            End With

            'line score
            Dim nInn As Integer = .Team(0).InnScore.Count - 1
            g = glSeasonW.g_ScoreTeams
            g.Children.Clear()
            SetGrid(g, 3, nInn + 6, h, "4" & StrDup(nInn + 5, "1"))
            For i As Integer = 1 To nInn
                AddGridTB(g, Format(i), Brushes.Black, 0, i, "CB")
            Next
            Dim sHead() As String = Split("R H E LOB DP", " ")
            For i As Integer = 0 To 4
                AddGridTB(g, sHead(i), Brushes.Black, 0, nInn + 1 + i, "CB")
            Next
            For t As Integer = 0 To 1
                AddGridTB(g, fGetNameT(.Team(t).id), Brushes.Black, t + 1, 0, "LB")
                For i As Integer = 1 To nInn
                    AddGridTB(g, Format(.Team(t).InnScore(i)), Brushes.Black, t + 1, i, "C?", 12, 1, 1, "L:" & t & ":" & i)
                Next
                AddGridTB(g, Format(.Team(t).Score), Brushes.Black, t + 1, nInn + 1, "CB")
                AddGridTB(g, Format(.Team(t).BatStats(0).Hits(0, 0)), Brushes.Black, t + 1, nInn + 2, "CB")
                AddGridTB(g, Format(.Team(t).BatStats(0).Field.FError(0)), Brushes.Black, t + 1, nInn + 3, "CB")
                AddGridTB(g, Format(.Team(t).LOB), Brushes.Black, t + 1, nInn + 4, "C?", 12, 1, 1, "T:" & t & ":LOB")
                AddGridTB(g, Format(.Team(t).DP), Brushes.Black, t + 1, nInn + 5, "C?", 12, 1, 1, "T:" & t & ":DP")
            Next

            'batting, in box order, substitutes indented
            With .Team(mTeam)
                Dim nB As Integer = Len(.BoxOrder) \ 2
                sW = "52" & StrDup(mBatCols.Length, "1")
                g = glSeasonW.g_ScoreBatting
                g.Children.Clear()
                SetGrid(g, nB + 1, mBatCols.Length + 2, h, sW)
                AddGridTB(g, "Batting", Brushes.Black, 0, 0, "LB")
                AddGridTB(g, "Pos", Brushes.Black, 0, 1, "CB")
                For c As Integer = 0 To mBatCols.Length - 1
                    AddGridTB(g, mBatCols(c), Brushes.Black, 0, c + 2, "CB")
                Next
                For r As Integer = 1 To nB
                    Dim i As Integer = Val(Mid(.BoxOrder, 1 + (r - 1) * 2, 2))
                    Dim sName As String = fScoreName(mTeam, i)
                    If i > 10 Or (i = 10 And .DH = 0) Then sName = "   " & sName
                    AddGridTB(g, sName, Brushes.Black, r, 0, "L?", 12, 1, 1, "N:" & mTeam & ":" & i)
                    AddGridTB(g, fScorePos(.BatStats(i).Field), Brushes.Black, r, 1, "C?", 12, 1, 1, "F:" & mTeam & ":" & i)
                    For c As Integer = 0 To mBatCols.Length - 1
                        AddGridTB(g, Format(fBat(.BatStats(i), mBatCols(c))), Brushes.Black, r, c + 2, "C?", 12, 1, 1, "B:" & mTeam & ":" & i & ":" & mBatCols(c))
                    Next
                Next
                g = glSeasonW.g_ScoreBattingTotals
                g.Children.Clear()
                SetGrid(g, 1, mBatCols.Length + 2, h, sW)
                AddGridTB(g, "Totals", Brushes.Black, 0, 0, "LB")
                For c As Integer = 0 To mBatCols.Length - 1
                    AddGridTB(g, Format(fBat(.BatStats(0), mBatCols(c))), Brushes.Black, 0, c + 2, "CB")
                Next

                'pitching
                sW = "7" & StrDup(mPitchCols.Length, "1")
                g = glSeasonW.g_ScorePitching
                g.Children.Clear()
                SetGrid(g, .PitchStats.Count, mPitchCols.Length + 1, h, sW)
                AddGridTB(g, "Pitching", Brushes.Black, 0, 0, "LB")
                For c As Integer = 0 To mPitchCols.Length - 1
                    AddGridTB(g, mPitchCols(c), Brushes.Black, 0, c + 1, "CB")
                Next
                For i As Integer = 1 To .PitchStats.Count - 1
                    Dim pR As c_PitchersG = glGame(glData.RTSGame).glTeam(mTeam).PitchRoster(.PitchStats(i).id)
                    AddGridTB(g, Trim(Left(pR.cName, 1)) & "." & Trim(pR.sName), Brushes.Black, i, 0, "L")
                    For c As Integer = 0 To mPitchCols.Length - 1
                        AddGridTB(g, fScoreFigure(.PitchStats(i), mPitchCols(c)), Brushes.Black, i, c + 1, "C/", 12, 1, 1, mTeam & ":" & i & ":" & mPitchCols(c))
                    Next
                Next
                g = glSeasonW.g_ScorePitchingTotals
                g.Children.Clear()
                SetGrid(g, 1, mPitchCols.Length + 1, h, sW)
                AddGridTB(g, "Totals", Brushes.Black, 0, 0, "LB")
                ' The decisions (W to BS) have no total.
                For c As Integer = 0 To Array.IndexOf(mPitchCols, "BF")
                    AddGridTB(g, fScoreFigure(.PitchStats(0), mPitchCols(c)), Brushes.Black, 0, c + 1, "CB")
                Next
            End With
        End With
    End Sub

    ''' <summary>
    ''' The MVP list holds every batter of both sides. Its tag is side:roster slot, the form that
    ''' fArchiveGame reads from MVPTeam and MVP for a scored game.
    ''' </summary>
    Private Sub FillScoreMVP()
        With glSeasonW.cmbScoreMVP
            Dim sSel As String = ""
            If .SelectedItem IsNot Nothing Then
                sSel = CType(.SelectedItem, ComboBoxItem).Tag
            ElseIf glScheduleDB(glGA(glData.RTSGame).id).MVP > 0 Then
                sSel = glScheduleDB(glGA(glData.RTSGame).id).MVPTeam & ":" & glScheduleDB(glGA(glData.RTSGame).id).MVP
            End If
            .Items.Clear()
            For t As Integer = 0 To 1
                For i As Integer = 1 To glGA(glData.RTSGame).Team(t).BatStats.Count - 1
                    Dim cbItem As New ComboBoxItem
                    cbItem.Content = fScoreName(t, i) & " (" & fGetNameTShort(glGA(glData.RTSGame).Team(t).id) & ")"
                    cbItem.Tag = t & ":" & glGA(glData.RTSGame).Team(t).BatStats(i).id
                    .Items.Add(cbItem)
                    If cbItem.Tag = sSel Then .SelectedItem = cbItem
                Next
            Next
        End With
    End Sub

    Private Function fScoreName(t As Integer, i As Integer) As String
        Dim bR As c_BattersG = glGame(glData.RTSGame).glTeam(t).BatRoster(glGA(glData.RTSGame).Team(t).BatStats(i).id)
        Return Trim(Left(bR.cName, 1)) & "." & Trim(bR.sName)
    End Function

    ''' <summary>The positions a player took, e.g. "PH-1B".</summary>
    Private Function fScorePos(f As c_FieldStats) As String
        Dim s As String = ""
        For p As Integer = 0 To 5
            If f.PosString(p) > 0 Then
                If s <> "" Then s &= "-"
                s &= fGetFieldPosShort(f.PosString(p), True)
            End If
        Next
        Return s
    End Function

    ''' <summary>A pitching figure as shown, innings as in a box score.</summary>
    Private Function fScoreFigure(p As c_PitchStats, sCol As String) As String
        If sCol = "IP" Then Return fScoreInn(p.IP(0))
        Return Format(fPitch(p, sCol))
    End Function

    ''' <summary>Outs as innings: 20 outs give 6.2.</summary>
    Private Function fScoreInn(iOuts As Integer) As String
        Return Format(iOuts \ 3) & "." & Format(iOuts Mod 3)
    End Function

    ''' <summary>
    ''' One batting figure after n is added to it (n 0 only reads it); singles (Hits(1)) follow the
    ''' hits.
    ''' </summary>
    Private Function fBat(b As c_BatStats, sCol As String, Optional n As Integer = 0) As Integer
        Dim v As Integer
        Select Case sCol
            Case "AB" : v = Bump(b.AB(0), n)
            Case "R" : v = Bump(b.Runs(0), n)
            Case "H" : v = Bump(b.Hits(0, 0), n)
            Case "2B" : v = Bump(b.Hits(2, 0), n)
            Case "3B" : v = Bump(b.Hits(3, 0), n)
            Case "HR" : v = Bump(b.Hits(4, 0), n)
            Case "RBI" : v = Bump(b.RBI(0), n)
            Case "BB" : v = Bump(b.BB(0), n)
            Case "IBB" : v = Bump(b.IBB(0), n)
            Case "SO" : v = Bump(b.k(0), n)
            Case "HBP" : v = Bump(b.HBP(0), n)
            Case "SH" : v = Bump(b.sH(0), n)
            Case "SF" : v = Bump(b.sF(0), n)
            Case "GDP" : v = Bump(b.GDP(0), n)
            Case "SB" : v = Bump(b.sB(0), n)
            Case "CS" : v = Bump(b.CS(0), n)
        End Select
        If n <> 0 Then b.Hits(1, 0) = b.Hits(0, 0) - b.Hits(2, 0) - b.Hits(3, 0) - b.Hits(4, 0)
        Return v
    End Function

    ''' <summary>One pitching figure after n is added to it, as fBat.</summary>
    Private Function fPitch(p As c_PitchStats, sCol As String, Optional n As Integer = 0) As Integer
        Dim v As Integer
        Select Case sCol
            Case "IP" : v = Bump(p.IP(0), n)
            Case "H" : v = Bump(p.Hits(0, 0), n)
            Case "2B" : v = Bump(p.Hits(2, 0), n)
            Case "3B" : v = Bump(p.Hits(3, 0), n)
            Case "HR" : v = Bump(p.Hits(4, 0), n)
            Case "R" : v = Bump(p.r(0), n)
            Case "ER" : v = Bump(p.eR(0), n)
            Case "BB" : v = Bump(p.BB(0), n)
            Case "IBB" : v = Bump(p.IBB(0), n)
            Case "SO" : v = Bump(p.k(0), n)
            Case "HBP" : v = Bump(p.HBP(0), n)
            Case "WP" : v = Bump(p.wp(0), n)
            Case "BK" : v = Bump(p.Balk(0), n)
            Case "BF" : v = Bump(p.BF(0), n)
            Case "W" : v = Bump(p.win, n)
            Case "L" : v = Bump(p.Lose, n)
            Case "S" : v = Bump(p.Save, n)
            Case "HLD" : v = Bump(p.Track_Hold, n)
            Case "BS" : v = Bump(p.Track_BS, n)
        End Select
        If n <> 0 Then p.Hits(1, 0) = p.Hits(0, 0) - p.Hits(2, 0) - p.Hits(3, 0) - p.Hits(4, 0)
        Return v
    End Function

    ''' <summary>
    ''' One fielding figure at position iPos after n is added to it there only (PB, SB and CS
    ''' against have no position).
    ''' </summary>
    Private Function fField(f As c_FieldStats, iPos As Integer, sCol As String, Optional n As Integer = 0) As Integer
        Select Case sCol
            Case "INN" : Return Bump(f.Played(iPos), n)
            Case "PO" : Return Bump(f.PutOut(iPos), n)
            Case "A" : Return Bump(f.Assist(iPos), n)
            Case "E" : Return Bump(f.FError(iPos), n)
            Case "DP" : Return Bump(f.DP(iPos), n)
            Case "PB" : Return Bump(f.PB, n)
            Case "SB" : Return Bump(f.sB, n)
            Case "CS" : Return Bump(f.CS, n)
        End Select
        Return 0
    End Function

    Private Function Bump(ByRef x As Integer, n As Integer) As Integer
        x += n
        Return x
    End Function

    ''' <summary>
    ''' Cells marked "?": line score (L), team LOB and DP (T), batting figures (B), a name (N)
    ''' opens the substitute popup, a position (F) opens the fielding popup, fielding figures (D).
    ''' </summary>
    Public Sub Score_Batting_Click(sender As Object, e As MouseButtonEventArgs)
        e.Handled = True
        Dim n As Integer = 1
        If e.ChangedButton = MouseButton.Right Then n = -1
        Dim s() As String = Split(CType(sender, FrameworkElement).Tag, ":")
        Dim t As Integer = Val(s(1))
        With glGA(glData.RTSGame).Team(t)
            Select Case s(0)
                Case "L"
                    Dim i As Integer = Val(s(2))
                    If .InnScore(i) + n < 0 Then Exit Sub
                    .InnScore(i) += n
                    .Score += n
                Case "T"
                    If s(2) = "LOB" Then
                        If .LOB + n < 0 Then Exit Sub
                        .LOB += n
                    Else
                        If .DP + n < 0 Then Exit Sub
                        .DP += n
                        .BatStats(0).Field.DP(0) += n
                    End If
                Case "B"
                    Dim b As c_BatStats = .BatStats(Val(s(2)))
                    If fBat(b, s(3)) + n < 0 Then Exit Sub
                    fBat(b, s(3), n)
                    fBat(.BatStats(0), s(3), n)
                Case "N"
                    mSubTeam = t
                    mSubLine = Val(s(2))
                    mSubPos = 0
                    With glSeasonW
                        .tbscoresub.Text = "Substitute after " & fScoreName(t, mSubLine)
                        .cmbScoreSub.Items.Clear()
                        For iR As Integer = 1 To glGame(glData.RTSGame).glTeam(t).BatRoster.Count - 1
                            If glGame(glData.RTSGame).glTeam(t).BatRoster(iR).InGame = False Then
                                Dim cbItem As New ComboBoxItem
                                cbItem.Content = Trim(glGame(glData.RTSGame).glTeam(t).BatRoster(iR).cName) & " " & Trim(glGame(glData.RTSGame).glTeam(t).BatRoster(iR).sName)
                                cbItem.Tag = Format(iR)
                                .cmbScoreSub.Items.Add(cbItem)
                            End If
                        Next
                        ShowScoreSubPos()
                        .stk_puscore.Children.Clear()
                        .stk_puscore.Children.Add(AddButton("Confirm", "1", 13))
                        .stk_puscore.Children.Add(AddButton("Cancel", "0", 13))
                        .pu_score.PlacementTarget = .bdrScoreGame
                        .pu_score.Placement = PlacementMode.Center
                        .pu_score.IsOpen = True
                    End With
                    Exit Sub
                Case "F"
                    mSubTeam = t
                    mSubLine = Val(s(2))
                    ShowScoreFielding()
                    glSeasonW.pu_scorefielding.PlacementTarget = glSeasonW.bdrScoreGame
                    glSeasonW.pu_scorefielding.Placement = PlacementMode.Center
                    glSeasonW.pu_scorefielding.IsOpen = True
                    Exit Sub
                Case "D"
                    Dim f As c_FieldStats = .BatStats(Val(s(2))).Field
                    Dim iPos As Integer = Val(s(3))
                    If fField(f, iPos, s(4)) + n < 0 Then Exit Sub
                    fField(f, iPos, s(4), n)
                    fField(.BatStats(0).Field, iPos, s(4), n)
                    If iPos > 0 Then
                        fField(f, 0, s(4), n)
                        ' The team's DP(0) counts double plays, not fielders; the line score sets it.
                        If s(4) <> "DP" Then fField(.BatStats(0).Field, 0, s(4), n)
                        AddScorePos(f, iPos)
                    End If
                    ShowScoreFielding()
            End Select
        End With
        ShowScoreLines()
    End Sub

    ''' <summary>
    ''' Cells marked "/": a pitcher's figures. W, L, S, HLD and BS switch between 0 and 1.
    ''' </summary>
    Public Sub Score_Pitching_Click(sender As Object, e As MouseButtonEventArgs)
        e.Handled = True
        Dim n As Integer = 1
        If e.ChangedButton = MouseButton.Right Then n = -1
        Dim s() As String = Split(CType(sender, FrameworkElement).Tag, ":")
        With glGA(glData.RTSGame).Team(Val(s(0)))
            Dim p As c_PitchStats = .PitchStats(Val(s(1)))
            Select Case s(2)
                Case "W", "L", "S", "HLD", "BS"
                    n = 1 - 2 * fPitch(p, s(2))
                Case Else
                    If fPitch(p, s(2)) + n < 0 Then Exit Sub
            End Select
            fPitch(p, s(2), n)
            fPitch(.PitchStats(0), s(2), n)
        End With
        ShowScoreLines()
    End Sub

    ''' <summary>A position with fielding time or chances joins the player's position list.</summary>
    Private Sub AddScorePos(f As c_FieldStats, iPos As Integer)
        For p As Integer = 0 To 5
            If f.PosString(p) = iPos Then Exit Sub
            If f.PosString(p) = 0 Then
                f.PosString(p) = iPos
                Exit Sub
            End If
        Next
    End Sub

    ''' <summary>The position buttons of the substitute popup; the chosen one is highlighted.</summary>
    Private Sub ShowScoreSubPos()
        With glSeasonW.stkScoreSub.Children
            .Clear()
            For p As Integer = 1 To 12
                If p <> 10 Or glGA(glData.RTSGame).Team(mSubTeam).DH = 1 Then
                    .Add(AddButton(fGetFieldPosShort(p, True), Format(p), 12, 0, 0, True, p = mSubPos))
                End If
            Next
        End With
    End Sub

    ''' <summary>
    ''' The fielding popup for one player: innings (a click is one out), PO, A, E and DP at each
    ''' position, and his totals with passed balls and steals against.
    ''' </summary>
    Private Sub ShowScoreFielding()
        Dim h As Single = glSeasonW.ActualHeight / 40
        Dim sTag As String = "D:" & mSubTeam & ":" & mSubLine & ":"
        Dim f As c_FieldStats = glGA(glData.RTSGame).Team(mSubTeam).BatStats(mSubLine).Field
        ' The positions table takes row 0 of the popup's grid, above the totals and the button.
        Dim g As New Grid
        If mFieldGrid IsNot Nothing Then glSeasonW.g_puscorefielding.Children.Remove(mFieldGrid)
        mFieldGrid = g
        glSeasonW.g_puscorefielding.Children.Add(g)
        SetGrid(g, 10, 6, h, "311111")
        AddGridTB(g, fScoreName(mSubTeam, mSubLine), Brushes.Black, 0, 0, "LB")
        For c As Integer = 0 To 4
            AddGridTB(g, mFieldCols(c), Brushes.Black, 0, c + 1, "CB")
        Next
        For p As Integer = 1 To 9
            AddGridTB(g, fGetFieldPos(p), Brushes.Black, p, 0, "L")
            For c As Integer = 0 To 4
                Dim sFig As String = Format(fField(f, p, mFieldCols(c)))
                If c = 0 Then sFig = fScoreInn(f.Played(p))
                AddGridTB(g, sFig, Brushes.Black, p, c + 1, "C?", 12, 1, 1, sTag & p & ":" & mFieldCols(c))
            Next
        Next
        g = glSeasonW.g_puscorefieldingtot
        g.Children.Clear()
        SetGrid(g, 2, 9, h, "311111111")
        AddGridTB(g, "Total", Brushes.Black, 1, 0, "LB")
        Dim sCols() As String = Split("INN PO A E DP PB SB CS", " ")
        For c As Integer = 0 To 7
            AddGridTB(g, sCols(c), Brushes.Black, 0, c + 1, "CB")
            If c = 0 Then
                AddGridTB(g, fScoreInn(f.Played(0)), Brushes.Black, 1, c + 1, "CB")
            ElseIf c < 5 Then
                AddGridTB(g, Format(fField(f, 0, sCols(c))), Brushes.Black, 1, c + 1, "CB")
            Else
                AddGridTB(g, Format(fField(f, 0, sCols(c))), Brushes.Black, 1, c + 1, "C?", 12, 1, 1, sTag & "0:" & sCols(c))
            End If
        Next
        glSeasonW.stk_puscorefieldingbutton.Children.Clear()
        glSeasonW.stk_puscorefieldingbutton.Children.Add(AddButton("Close", "", 15))
    End Sub

    ''' <summary>
    ''' The score screen's buttons: show a side (T0, T1), bring in a new pitcher (P), undo the last
    ''' substitution (U), add or drop an extra inning (I+, I-), save to finish later (S), finish (F).
    ''' </summary>
    Public Sub ScoreButton_Click(sender As Object, e As RoutedEventArgs)
        Select Case CType(sender, FrameworkElement).Tag
            Case "T0"
                mTeam = 0
            Case "T1"
                mTeam = 1
            Case "P"
                mSubTeam = mTeam
                With glSeasonW
                    .tbscoresub.Text = "New pitcher for " & fGetNameT(glGA(glData.RTSGame).Team(mTeam).id)
                    .cmbScoreSub.Items.Clear()
                    For iP As Integer = 1 To glGame(glData.RTSGame).glTeam(mTeam).PitchRoster.Count - 1
                        If glGame(glData.RTSGame).glTeam(mTeam).PitchRoster(iP).InGame = False Then
                            Dim cbItem As New ComboBoxItem
                            cbItem.Content = Trim(glGame(glData.RTSGame).glTeam(mTeam).PitchRoster(iP).cName) & " " & Trim(glGame(glData.RTSGame).glTeam(mTeam).PitchRoster(iP).sName)
                            cbItem.Tag = Format(iP)
                            .cmbScoreSub.Items.Add(cbItem)
                        End If
                    Next
                    .stkScoreSub.Children.Clear()
                    .stk_puscore.Children.Clear()
                    .stk_puscore.Children.Add(AddButton("Confirm", "1", 14))
                    .stk_puscore.Children.Add(AddButton("Cancel", "0", 14))
                    .pu_score.PlacementTarget = .bdrScoreGame
                    .pu_score.Placement = PlacementMode.Center
                    .pu_score.IsOpen = True
                End With
                Exit Sub
            Case "U"
                LoadScoreUndo()
                FillScoreMVP()
            Case "I+"
                glGA(glData.RTSGame).Team(0).InnScore.Add(0)
                glGA(glData.RTSGame).Team(1).InnScore.Add(0)
            Case "I-"
                With glGA(glData.RTSGame)
                    Dim nInn As Integer = .Team(0).InnScore.Count - 1
                    If nInn > .NoInns And .Team(0).InnScore(nInn) = 0 And .Team(1).InnScore(nInn) = 0 Then
                        .Team(0).InnScore.RemoveAt(nInn)
                        .Team(1).InnScore.RemoveAt(nInn)
                    End If
                End With
            Case "S"
                StoreScoreMVP()
                CloseScoreGame()
                Save_Game()
                Exit Sub
            Case "F"
                ScoreFinish()
                Exit Sub
        End Select
        ShowScoreLines()
    End Sub

    ''' <summary>Chooses the substitute's position (the tag is the position number).</summary>
    Public Sub ScoreSubPos_Click(sender As Object, e As RoutedEventArgs)
        mSubPos = Val(CType(sender, FrameworkElement).Tag)
        ShowScoreSubPos()
    End Sub

    ''' <summary>
    ''' Confirm (tag 1) puts the chosen player in at the chosen position, after the player whose
    ''' name was clicked, as MakeActualSubs does in a played game; Cancel (tag 0) closes the popup.
    ''' </summary>
    Public Sub ScoreSubConfirm_Click(sender As Object, e As RoutedEventArgs)
        If CType(sender, FrameworkElement).Tag = "1" Then
            If glSeasonW.cmbScoreSub.SelectedItem Is Nothing OrElse mSubPos = 0 Then
                RooMessage("Substitute", "Choose the player and his position.")
                Exit Sub
            End If
            SaveScoreUndo()
            AddScoreBatter(mSubTeam, Val(CType(glSeasonW.cmbScoreSub.SelectedItem, ComboBoxItem).Tag), mSubPos, fScoreSlot(mSubTeam, mSubLine))
            FillScoreMVP()
        End If
        glSeasonW.pu_score.IsOpen = False
        ShowScoreLines()
    End Sub

    ''' <summary>
    ''' Confirm (tag 1) adds the chosen pitcher's line and his batting line at P, as a pitching
    ''' change in a played game does. Cancel (tag 0) closes the popup.
    ''' </summary>
    Public Sub ScoreSubConfirmP_Click(sender As Object, e As RoutedEventArgs)
        If CType(sender, FrameworkElement).Tag = "1" Then
            If glSeasonW.cmbScoreSub.SelectedItem Is Nothing Then
                RooMessage("New Pitcher", "Choose the pitcher.")
                Exit Sub
            End If
            SaveScoreUndo()
            Dim iP As Integer = Val(CType(glSeasonW.cmbScoreSub.SelectedItem, ComboBoxItem).Tag)
            AddNewPitchLine(mSubTeam)
            With glGA(glData.RTSGame).Team(mSubTeam)
                .PitchStats(.PitchStats.Count - 1).id = iP
                FindCumStatsP(mSubTeam, iP, .PitchStats.Count - 1)
                glGame(glData.RTSGame).glTeam(mSubTeam).PitchRoster(iP).InGame = True
                ' His batting line (fielding at P) goes at the end with the DH, otherwise in the
                ' slot of the pitcher he relieves.
                Dim iSlot As Integer = 99
                If .DH = 0 Then iSlot = fScoreSlot(mSubTeam, fScoreBatLine(mSubTeam, glGame(glData.RTSGame).glTeam(mSubTeam).PitchRoster(.PitchStats(.PitchStats.Count - 2).id).UIDS))
                For iR As Integer = 1 To glGame(glData.RTSGame).glTeam(mSubTeam).BatRoster.Count - 1
                    If glGame(glData.RTSGame).glTeam(mSubTeam).BatRoster(iR).UIDS = glGame(glData.RTSGame).glTeam(mSubTeam).PitchRoster(iP).UIDS Then
                        If glGame(glData.RTSGame).glTeam(mSubTeam).BatRoster(iR).InGame = False Then AddScoreBatter(mSubTeam, iR, 1, iSlot)
                        Exit For
                    End If
                Next
            End With
            FillScoreMVP()
        End If
        glSeasonW.pu_score.IsOpen = False
        ShowScoreLines()
    End Sub

    Public Sub ScoreSubCloseField_Click(sender As Object, e As RoutedEventArgs)
        glSeasonW.pu_scorefielding.IsOpen = False
        ShowScoreLines()
    End Sub

    ''' <summary>
    ''' Adds a batting line for roster slot iR at position iPos and puts it in the box order after
    ''' lineup slot iSlot (99: at the end, the pitcher's place with the DH).
    ''' </summary>
    Private Sub AddScoreBatter(t As Integer, iR As Integer, iPos As Integer, iSlot As Integer)
        AddNewBatLine(t)
        With glGA(glData.RTSGame).Team(t)
            Dim i As Integer = .BatStats.Count - 1
            .BatStats(i).id = iR
            FindCumStats(t, iR, i)
            .BatStats(i).Field.POS = iPos
            .BatStats(i).Field.OrigPos = iPos
            .BatStats(i).Field.PosString(0) = iPos
            glGame(glData.RTSGame).glTeam(t).BatRoster(iR).InGame = True
            SetBoxPos(iSlot, i, t)
        End With
    End Sub

    ''' <summary>
    ''' The lineup slot of BatStats line i: starters 1 to 9 hold their own slot, a substitute the
    ''' slot of the starter before him in the box order; the DH game's pitcher lines give 99.
    ''' </summary>
    Private Function fScoreSlot(t As Integer, i As Integer) As Integer
        Dim iSlot As Integer = 0
        With glGA(glData.RTSGame).Team(t)
            For r As Integer = 1 To Len(.BoxOrder) \ 2
                Dim b As Integer = Val(Mid(.BoxOrder, 1 + (r - 1) * 2, 2))
                If b <= 9 Then
                    iSlot = b
                ElseIf b = 10 And .DH = 1 Then
                    iSlot = 99
                End If
                If b = i Then Exit For
            Next
        End With
        Return iSlot
    End Function

    ''' <summary>The MVP pick goes to the schedule game as side (MVPTeam) and roster slot (MVP).</summary>
    Private Sub StoreScoreMVP()
        With glScheduleDB(glGA(glData.RTSGame).id)
            .MVPTeam = 0
            .MVP = 0
            If glSeasonW.cmbScoreMVP.SelectedItem IsNot Nothing Then
                Dim s() As String = Split(CType(glSeasonW.cmbScoreMVP.SelectedItem, ComboBoxItem).Tag, ":")
                .MVPTeam = Val(s(0))
                .MVP = Val(s(1))
            End If
        End With
    End Sub

    Private Sub CloseScoreGame()
        glData.ScoreSetUp = False
        glSeasonW.pu_score.IsOpen = False
        glSeasonW.pu_scorefielding.IsOpen = False
        glSeasonW.dp_ScoreGame.Visibility = Visibility.Collapsed
    End Sub

    ''' <summary>
    ''' Outs a side made in the field: the home side every half inning; the visitors one inning
    ''' fewer when the home side did not bat in the last (ScoreX), or -1 after a walk-off, where
    ''' only the pitchers' line tells.
    ''' </summary>
    Private Function fScoreOuts(t As Integer) As Integer
        With glGA(glData.RTSGame)
            Dim nInn As Integer = .Team(0).InnScore.Count - 1
            If t = 1 Or .Team(1).Score <= .Team(0).Score Then Return nInn * 3
            If .Team(1).InnScore(nInn) = 0 Then Return (nInn - 1) * 3
            Return -1
        End With
    End Function

    ''' <summary>
    ''' Checks the entered lines against each other as the archive needs them: hits against at
    ''' bats, runs and hits against the line score and the other side's pitchers, outs against
    ''' innings (pitchers and every fielding position), and one decision each. What a box score
    ''' leaves to the whole game is filled first: a lone pitcher's innings, each pitcher's innings
    ''' at P, the starter's innings at a position where none were entered. Returns the first fault,
    ''' or "" when the box score holds together.
    ''' </summary>
    Private Function fScoreCheck() As String
        With glGA(glData.RTSGame)
            Dim nInn As Integer = .Team(0).InnScore.Count - 1
            Dim tw As Integer = -1
            If .Team(1).Score > .Team(0).Score Then tw = 1
            If .Team(1).Score < .Team(0).Score Then tw = 0
            For t As Integer = 0 To 1
                Dim sTeam As String = fGetNameT(.Team(t).id) & ": "
                For i As Integer = 1 To .Team(t).BatStats.Count - 1
                    With .Team(t).BatStats(i)
                        If .Hits(0, 0) > .AB(0) Then Return sTeam & fScoreName(t, i) & " has more hits than at bats."
                        If .Hits(1, 0) < 0 Then Return sTeam & fScoreName(t, i) & " has more extra base hits than hits."
                    End With
                Next
                If .Team(t).BatStats(0).Runs(0) <> .Team(t).Score Then Return sTeam & "the batters' runs do not match the line score."
                Dim iR As Integer = 0, iH As Integer = 0, iW As Integer = 0, iL As Integer = 0, iSv As Integer = 0
                For i As Integer = 1 To .Team(1 - t).PitchStats.Count - 1
                    With .Team(1 - t).PitchStats(i)
                        If .eR(0) > .r(0) Then Return fGetNameT(glGA(glData.RTSGame).Team(1 - t).id) & ": a pitcher has more earned runs than runs."
                        If .Hits(1, 0) < 0 Then Return fGetNameT(glGA(glData.RTSGame).Team(1 - t).id) & ": a pitcher has more extra base hits than hits."
                        iR += .r(0)
                        iH += .Hits(0, 0)
                    End With
                Next
                If iR <> .Team(t).Score Then Return sTeam & "the runs do not match the runs the other side's pitchers allowed."
                If iH <> .Team(t).BatStats(0).Hits(0, 0) Then Return sTeam & "the hits do not match the hits the other side's pitchers allowed."

                With .Team(t)
                    Dim iNeed As Integer = fScoreOuts(t)
                    If .PitchStats(0).IP(0) = 0 And .PitchStats.Count = 2 And iNeed > 0 Then
                        .PitchStats(1).IP(0) = iNeed
                        .PitchStats(0).IP(0) = iNeed
                    End If
                    Dim iOuts As Integer = .PitchStats(0).IP(0)
                    If iNeed = -1 Then
                        If iOuts < (nInn - 1) * 3 Or iOuts >= nInn * 3 Then Return sTeam & "the innings pitched do not match the innings played."
                    ElseIf iOuts <> iNeed Then
                        Return sTeam & "the innings pitched do not match the innings played."
                    End If
                    For p As Integer = 1 To 9
                        If .BatStats(0).Field.Played(p) = 0 Then
                            For i As Integer = 1 To .PitchStats.Count - 1
                                If p = 1 Then
                                    AddScorePlayed(t, fScoreBatLine(t, glGame(glData.RTSGame).glTeam(t).PitchRoster(.PitchStats(i).id).UIDS), 1, .PitchStats(i).IP(0))
                                ElseIf i = 1 Then
                                    AddScorePlayed(t, glGame(glData.RTSGame).Team(t).Field(p), p, iOuts)
                                End If
                            Next
                        End If
                        If .BatStats(0).Field.Played(p) <> iOuts Then Return sTeam & "the innings fielded at " & fGetFieldPos(p) & " do not match the innings pitched."
                    Next

                    For i As Integer = 1 To .PitchStats.Count - 1
                        iW += .PitchStats(i).win
                        iL += .PitchStats(i).Lose
                        iSv += .PitchStats(i).Save
                        If .PitchStats(i).win = 1 And .PitchStats(i).Save = 1 Then Return sTeam & "the winning pitcher cannot also save the game."
                    Next
                End With
                If iW <> If(t = tw, 1, 0) Then Return sTeam & If(t = tw, "choose one winning pitcher.", "only the winning side has a winning pitcher.")
                If iL <> If(tw > -1 And t <> tw, 1, 0) Then Return sTeam & If(tw > -1 And t <> tw, "choose one losing pitcher.", "only the losing side has a losing pitcher.")
                If iSv > If(t = tw, 1, 0) Then Return sTeam & "only one pitcher of the winning side can save the game."
            Next
        End With
        Return ""
    End Function

    ''' <summary>Credits outs fielded at position iPos to BatStats line i (0: none) and the team.</summary>
    Private Sub AddScorePlayed(t As Integer, i As Integer, iPos As Integer, iOuts As Integer)
        If i = 0 Then Exit Sub
        With glGA(glData.RTSGame).Team(t)
            fField(.BatStats(i).Field, iPos, "INN", iOuts)
            fField(.BatStats(i).Field, 0, "INN", iOuts)
            fField(.BatStats(0).Field, iPos, "INN", iOuts)
            fField(.BatStats(0).Field, 0, "INN", iOuts)
        End With
    End Sub

    ''' <summary>The BatStats line of the player with this UIDS (a pitcher's batting line), or 0.</summary>
    Private Function fScoreBatLine(t As Integer, sUIDS As String) As Integer
        For i As Integer = 1 To glGA(glData.RTSGame).Team(t).BatStats.Count - 1
            If glGame(glData.RTSGame).glTeam(t).BatRoster(glGA(glData.RTSGame).Team(t).BatStats(i).id).UIDS = sUIDS Then Return i
        Next
        Return 0
    End Function

    ''' <summary>
    ''' Finishes the scored game: checks the lines, then hands the game on as FinishGame does:
    ''' quality start, decisions, rest, fArchiveGame (standings, statistics, highlights), the box
    ''' score to the Boxscores folder, the day's standings and the rotations.
    ''' </summary>
    Private Sub ScoreFinish()
        Dim b As Boolean = False
        With glGA(glData.RTSGame)
            Dim sFault As String = fScoreCheck()
            If sFault <> "" Then
                ShowScoreLines()
                RooMessage("Score Game", sFault)
                Exit Sub
            End If

            Dim nInn As Integer = .Team(0).InnScore.Count - 1
            .inn_2020 = nInn
            .ScoreX = (.Team(1).Score > .Team(0).Score And .Team(1).InnScore(nInn) = 0)
            .Over = True
            StoreScoreMVP()
            For t As Integer = 0 To 1
                With .Team(t)
                    .Hits = .BatStats(0).Hits(0, 0)
                    .Errors = .BatStats(0).Field.FError(0)
                    .wp = 0 : .LP = 0 : .sP = 0
                    If .PitchStats(1).IP(0) >= 18 And .PitchStats(1).eR(0) <= 3 Then
                        .PitchStats(1).Track_QS = 1
                        .PitchStats(0).Track_QS = 1
                    End If
                    For i As Integer = 1 To .PitchStats.Count - 1
                        If .PitchStats(i).win = 1 Then .wp = .PitchStats(i).id
                        If .PitchStats(i).Lose = 1 Then .LP = .PitchStats(i).id
                        If .PitchStats(i).Save = 1 Then .sP = .PitchStats(i).id
                        If i = 1 Then
                            SetRest(glPitchersDB(.PitchRosterID(.PitchStats(i).id)).id, .PitchStats(i).IP(0))
                        Else
                            SetRelRest(glPitchersDB(.PitchRosterID(.PitchStats(i).id)).id, .PitchStats(i).IP(0), t)
                        End If
                    Next
                End With
            Next

            If glScheduleDB(.id).Archived = False Then
                b = fArchiveGame(False)
                Save_GA_New(False)
            End If
            If glMiscDB.Playoff = False Then CheckDayOver()
            If glSeasonOptions.RealLU = False Then
                SetRotations(.Team(0).id)
                SetRotations(.Team(1).id)
            End If
        End With
        KillGame()
        If b = True Then glData.NeedRestRedo = True
        CloseScoreGame()
        ' Not Save_Game: in a simulcast its options would be drawn in the stadium, which this screen
        ' never shows. The other games are kept to resume from the schedule, as RTSReturn does.
        ActuallySaveGame()
    End Sub

End Module
