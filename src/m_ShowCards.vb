' Draws a batter's replay card into WPF grids and marks the current dice result on the batter and
' pitcher cards. It also holds small helpers that put text, borders and shapes into grids and
' canvases. ShowBatCard picks one set of four grids (header, fielding, chart, stats), sizes them
' with SetGrid, clears them and refills them cell by cell through AddTB and AddBorder, whose Note
' strings carry per-cell style flags. HighLightCards then lays one coloured Border over the chosen
' batter chart cell and one over the pitcher row, using the same column map as ShowBatCard. It
' then blocks in a DoEvents loop while the commentary timer runs, and most values come from shared
' global game, database and option state.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Media
Imports System.Windows.Shapes

Module m_ShowCards

    ''' <summary>
    ''' Adds two highlight borders, the first (i = 1) on the batter's chart and the second (i = 2)
    ''' on the pitcher card, then waits for the commentary timer. The borders are only ever added
    ''' here; the batter one disappears when ShowBatCard next clears g_BatMain.
    ''' </summary>
    Public Sub HighLightCards()
        ' Automatic games skip both the highlighting and the timer wait below.
        If glGame(glData.RTSGame).Auto Then Exit Sub

        Dim HL As Border
        For i = 1 To 2
            HL = New Border
            HL.BorderThickness = New Thickness(2)
            HL.Margin = New Thickness(0)
            Dim gHL As Grid = New Grid
            Select Case i
                Case 1
                    ' With the HighLightCard option the cell is filled in translucent yellow and
                    ' sent behind the text with a negative ZIndex. Otherwise only a 2-unit outline
                    ' is drawn: dark red on the batter chart, red on a pitcher home-run row and
                    ' blue on a normal pitcher row.
                    If glUserOptions.HighLightCard Then
                        HL.Background = New SolidColorBrush(Colors.Yellow)
                        HL.Background.Opacity = 0.9
                        Panel.SetZIndex(HL, -10)
                    Else
                        HL.BorderBrush = Brushes.DarkRed
                    End If
                    gHL = glSeasonW.g_BatMain
                    ' Dice(2) becomes the grid row below, so a zero would put the highlight on row
                    ' 0, where the column numbers are.
                    Debug.Assert(glGame(glData.RTSGame).Dice.Dice(2) <> 0)
                    ' On a normal result die 2 gives the row and die 1 gives the column through
                    ' the "124567" map as 1 + digit. For example, Dice(1) = 3 gives 1 + "4" = 5,
                    ' the same grid column ShowBatCard uses for chart column 3 (digit + RL). Chart
                    ' columns 2 and 6 are double width, so their highlight spans two grid columns.
                    If glGame(glData.RTSGame).ThisPBP.HR = False Then
                        Grid.SetRow(HL, glGame(glData.RTSGame).Dice.Dice(2))
                        Grid.SetColumn(HL, Val(1 + Mid("124567", glGame(glData.RTSGame).Dice.Dice(1), 1)))
                        Select Case glGame(glData.RTSGame).Dice.Dice(1)
                            Case 2
                                Grid.SetColumnSpan(HL, 2)
                            Case 6
                                Grid.SetColumnSpan(HL, 2)
                        End Select
                    Else
                        ' On a home run the highlight moves to row 9, the H/R row ShowBatCard
                        ' draws under the chart, and die 2 chooses the column through the same
                        ' map.
                        Grid.SetRow(HL, 9)
                        Grid.SetColumn(HL, Val(1 + Mid("124567", glGame(glData.RTSGame).Dice.Dice(2), 1)))
                        Select Case glGame(glData.RTSGame).Dice.Dice(2)
                            Case 2
                                Grid.SetColumnSpan(HL, 2)
                            Case 6
                                Grid.SetColumnSpan(HL, 2)
                        End Select
                    End If
                Case 2
                    ' PR starts at the pitcher's row taken from the game state. A positive
                    ' glSeasonOptions.Pitcher sends the highlight to g_PitchHeader instead of
                    ' g_PitchMain.
                    Dim PR As Integer = glGame(glData.RTSGame).pitch.PitcherRow
                    If glSeasonOptions.Pitcher > 0 Then
                        gHL = glSeasonW.g_PitchHeader
                    Else
                        gHL = glSeasonW.g_PitchMain
                    End If
                    ' A home run uses a fixed row: 5 on the header grid, otherwise 11, or 12 when
                    ' fGetTired returns True.
                    If glGame(glData.RTSGame).ThisPBP.HR Then
                        If glSeasonOptions.Pitcher > 0 Then
                            PR = 5
                        Else
                            PR = 11
                            If fGetTired() Then PR = 12
                        End If
                        If glUserOptions.HighLightCard Then
                            HL.Background = New SolidColorBrush(Colors.Yellow)
                            HL.Background.Opacity = 0.9
                            Panel.SetZIndex(HL, -10)
                        Else
                            HL.BorderBrush = Brushes.Red
                        End If
                        ' Pitcher columns are die 1 + 1, so dice 1 to 4 land in grid columns 2 to
                        ' 5. Die 5 spans columns 6 and 7, and die 6 moves one further to column 8
                        ' and spans 8 and 9, leaving room for the double-width fifth column.
                        Grid.SetColumn(HL, glGame(glData.RTSGame).Dice.Dice(1) + 1)
                        Grid.SetRow(HL, PR)
                        Select Case glGame(glData.RTSGame).Dice.Dice(1)
                            Case 5
                                Grid.SetColumnSpan(HL, 2)
                            Case 6
                                Grid.SetColumnSpan(HL, 2)
                                Grid.SetColumn(HL, glGame(glData.RTSGame).Dice.Dice(1) + 2)
                        End Select
                    Else
                        ' On the header grid the row is always 2, whatever PitcherRow held.
                        If glSeasonOptions.Pitcher > 0 Then PR = 2
                        If PR = 0 Then PR = 8     'no pitcher card specified
                        If glUserOptions.HighLightCard Then
                            HL.Background = New SolidColorBrush(Colors.Yellow)
                            HL.Background.Opacity = 0.9
                            Panel.SetZIndex(HL, -10)
                        Else
                            HL.BorderBrush = Brushes.Blue
                        End If
                        Grid.SetColumn(HL, glGame(glData.RTSGame).Dice.Dice(1) + 1)
                        Grid.SetRow(HL, PR)
                        Select Case glGame(glData.RTSGame).Dice.Dice(1)
                            Case 5
                                Grid.SetColumnSpan(HL, 2)
                            Case 6
                                Grid.SetColumnSpan(HL, 2)
                                Grid.SetColumn(HL, glGame(glData.RTSGame).Dice.Dice(1) + 2)
                        End Select
                    End If
            End Select

            ' The highlight is added next to the card's existing children, so it overlays the
            ' drawn cell rather than replacing anything.
            gHL.Children.Add(HL)

        Next i

        ' Send priority puts the ticks ahead of normal dispatcher work. The interval shrinks as
        ' PlayercardSpeed grows: 0.5 gives 1500 × 0.5 = 750 ms and 1 gives 0 ms, and storing the
        ' product in the Integer kPC rounds away any fraction.
        glAnim.CommTimer = New System.Windows.Threading.DispatcherTimer(System.Windows.Threading.DispatcherPriority.Send)
        AddHandler glAnim.CommTimer.Tick, AddressOf Anim_Display.Commentary_Tick
        Dim kPC As Integer = 1500 * (1 - glUserOptions.PlayercardSpeed)
        glAnim.CommTimer.Interval = TimeSpan.FromMilliseconds(kPC)
        ' Both counters are zeroed before Start, so they hold 0 when the timer first becomes able
        ' to tick.
        glAnim.CommTime = 0
        glAnim.CommTgt = 0
        glAnim.CommTimer.Start()
        ' The loop only tests IsEnabled and never stops the timer itself. The sub returns only
        ' after something reached while DoEvents runs disables it.
        Do
            DoEvents()
        Loop While glAnim.CommTimer.IsEnabled

    End Sub

    ''' <summary>
    ''' Renders a batter card into a grid set chosen by iWhich. 1 is the in-game card on glSeasonW
    ''' and is skipped for automatic games; 2, 5 and 99 use a caller-supplied Border; 3 and 4 use
    ''' the "S" and "T" grid sets on glSeasonW. iWhich 5 takes its data from mBatter and mTeam
    ''' instead of the global tables. Any other iWhich leaves the four grids as new, unattached
    ''' Grids, so the drawing never reaches the screen.
    ''' </summary>
    Public Sub ShowBatCard(ByRef iWhich As Integer, ByVal sPID As Integer, _
                           Optional ByVal bInGame As Boolean = False, _
                           Optional ByRef Border As Border = Nothing, _
                           Optional ByRef mBatter As c_BattersDB = Nothing, _
                           Optional ByRef mTeam As c_TeamsDB = Nothing)
        If iWhich = 1 Then
            If glGame(glData.RTSGame).Auto Then Exit Sub
        End If

        Dim kFS As Double
        Dim kT As String
        Dim kCol2 As String
        Dim kSize As Single
        Dim RL As Integer = 1
        Dim i As Integer
        Dim bHand As Boolean = False

        Dim gTB As Grid = New Grid
        Dim gPos As Grid = New Grid
        Dim gBB As Grid = New Grid
        Dim gStats As Grid = New Grid

        'If the batting hand is changed you also have to change:
        '                               - Display_GamePC.GamePlayerCard
        Dim LHand As Integer
        Dim clBlack As Color = Colors.Black
        Dim clRed As Color = Colors.Red
        Dim clBlue As Color = Colors.Blue
        Dim clPurple As Color = Colors.Purple

        ' RAFTColor marks RAFT-season batters with a gold background. It always reads
        ' glBattersDB(sPID), even for iWhich 5.
        If glUserOptions.RAFTColor Then
            bHand = glBattersDB(sPID).SeasonCode = "RAFT"
        End If
        If bInGame Then
            'Find the batting hand of the current pitcher
            LHand = fGetPitcherHand_New(0)
        End If

        ' bCheckCurrent is only tested when the card shows the batting team's current batter. It
        ' is True if the batter up is a pitcher or the batter's UID matches either team's pitcher,
        ' and it later decides whether pitcher stats fill the stats row.
        Dim bCheckCurrent As Boolean = False
        Select Case iWhich
            Case 1
                glData.ShowingCard = True

                ' iWhich 1 draws into the fixed in-game grids of glSeasonW and flags ShowingCard
                ' while drawing.
                gTB = glSeasonW.g_BatHeader
                gPos = glSeasonW.g_BatFielding
                gBB = glSeasonW.g_BatMain
                gStats = glSeasonW.g_BatStats

                ' Row height is one nineteenth of the card border's height. The in-game card reads
                ' ActualHeight, the rendered size, while cases 2 to 5 and 99 read Height, which is
                ' NaN in WPF unless set. Later Background assignments override earlier ones in
                ' order: white, gold for RAFT, pale gold for a pitcher card, then black for
                ' transparent cards.
                kSize = glSeasonW.bdr_BatCard.ActualHeight / 19
                glSeasonW.bdr_BatCard.Background = New SolidColorBrush(Colors.White)
                glSeasonW.bdr_BatCard.Background.Opacity = 1
                If bHand Then glSeasonW.bdr_BatCard.Background = New SolidColorBrush(Colors.Gold)

                'check if current or announced pitcher
                If fGetBatter(glGame(glData.RTSGame).Bat).UID = glBattersDB(sPID).UID Then
                    bCheckCurrent = fIsBatterPitcher(glGame(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).BatterUp) Or _
                                    glBattersDB(sPID).UID = fGetPitcher(glGame(glData.RTSGame).Bat).UID Or _
                                    glBattersDB(sPID).UID = fGetPitcher(1 - glGame(glData.RTSGame).Bat).UID
                End If
                If bCheckCurrent Then glSeasonW.bdr_BatCard.Background = New SolidColorBrush(Color.FromRgb(235, 218, 99))


                ' Transparent cards get a black background whose opacity comes from CardOpacity.
                ' When fStoredBP is True it comes instead from the park's night or day card
                ' opacity, but only if that park's default picture exists under pictures\parks;
                ' otherwise the new brush keeps opacity 1. All four text colours then become
                ' white.
                If glUserOptions.TransparentCards Then
                    glSeasonW.bdr_BatCard.Background = New SolidColorBrush(Colors.Black)
                    If fStoredBP() = False Then
                        glSeasonW.bdr_BatCard.Background.Opacity = glUserOptions.CardOpacity
                    Else
                        ' The park is team 1's home park unless the schedule entry names a
                        ' GamePark above zero.
                        Dim kPark As Integer = glTeamsDB(glGA(glData.RTSGame).Team(1).id).Park
                        If glScheduleDB(glGA(glData.RTSGame).id).GamePark > 0 Then kPark = glScheduleDB(glGA(glData.RTSGame).id).GamePark
                        If glScheduleDB(glGA(glData.RTSGame).id).Night Then
                            If glParkDB(kPark).DefaultN <> "" Then
                                If IO.File.Exists(glUserPath & "pictures\parks\" & glParkDB(kPark).DefaultN) Then glSeasonW.bdr_BatCard.Background.Opacity = glParkDB(kPark).Opacity_CardsN
                            End If
                        Else
                            If glParkDB(kPark).DefaultD <> "" Then
                                If IO.File.Exists(glUserPath & "pictures\parks\" & glParkDB(kPark).DefaultD) Then glSeasonW.bdr_BatCard.Background.Opacity = glParkDB(kPark).Opacity_Cards
                            End If
                        End If
                    End If
                    clBlack = Colors.White
                    clRed = Colors.White
                    clBlue = Colors.White
                    clPurple = Colors.White

                End If
            ' The supplied Border must hold a Grid whose first child is a StackPanel. That panel's
            ' first four children must be the header, fielding, chart and stats grids in that
            ' order, or the conversions fail. Border is optional, but these cases dereference it
            ' at once.
            Case 2, 5, 99
                Dim gC As Grid = Border.Child
                Dim gSP As StackPanel = gC.Children(0)
                gTB = gSP.Children(0)
                gPos = gSP.Children(1)
                gBB = gSP.Children(2)
                gStats = gSP.Children(3)

                kSize = Border.Height / 19
                Border.Background = New SolidColorBrush(Colors.White)
                Border.Opacity = 1
                If bHand Then Border.Background = New SolidColorBrush(Colors.Gold)
                ' A mouse-down on the border calls ChangeCard, except for iWhich 99.
                If iWhich <> 99 Then AddHandler Border.MouseDown, AddressOf ChangeCard
            Case 3
                gTB = glSeasonW.g_BatHeaderS
                gPos = glSeasonW.g_BatFieldingS
                gBB = glSeasonW.g_BatMainS
                gStats = glSeasonW.g_BatStatsS

                kSize = glSeasonW.bdr_BatCardS.Height / 19
                glSeasonW.bdr_BatCardS.Background = New SolidColorBrush(Colors.White)
                If bHand Then glSeasonW.bdr_BatCardS.Background = New SolidColorBrush(Colors.Gold)
                glSeasonW.bdr_BatCardS.Background.Opacity = 1
            Case 4
                gTB = glSeasonW.g_BatHeaderT
                gPos = glSeasonW.g_BatFieldingT
                gBB = glSeasonW.g_BatMainT
                gStats = glSeasonW.g_BatStatsT

                kSize = glSeasonW.bdr_BatCardT.Height / 19
                glSeasonW.bdr_BatCardT.Background = New SolidColorBrush(Colors.White)
                If bHand Then glSeasonW.bdr_BatCardT.Background = New SolidColorBrush(Colors.Gold)
                glSeasonW.bdr_BatCardT.Background.Opacity = 1
        End Select

        ' Other texts are drawn at offsets from kFS, such as +4 for the name and +8 for the hand
        ' letter. The SetGrid calls that follow give each grid rows, columns and row size kSize.
        ' Each pattern string has one digit per column (12, 5, 11 and 7), so changing a column
        ' count needs a matching pattern.
        kFS = GetFontSize(11)

        'Fielding Positions
        SetGrid(gPos, 4, 12, kSize, "322211222212")

        'Top Header - Make programmatically BETTER
        SetGrid(gTB, 2, 5, kSize, "18112")

        'Batting/Baserunning
        SetGrid(gBB, 10, 11, kSize, "23642666332")

        'Stats
        SetGrid(gStats, 2, 7, kSize, "1111111")

        '-----------------------------------------------------------------------------------------------------------------------

        gTB.Children.Clear()
        ' Clearing after SetGrid drops the previous card's text and borders, including any
        ' HighLightCards outline on g_BatMain; without it each redraw would stack on the last.
        gPos.Children.Clear()
        gBB.Children.Clear()
        gStats.Children.Clear()

        'Get batter's info from database
        Dim mBatt As New c_BattersDB
        mBatt = glBattersDB(sPID)
        ' For iWhich 5 the supplied mBatter replaces the table entry for all later reads of mBatt.
        If iWhich = 5 Then mBatt = mBatter

        'Name / Team
        kT = Trim(mBatt.cName) & " " & Trim(UCase(mBatt.sName))
        ' The last AddTB argument is Font, and only Font 1 changes the typeface (to the replay
        ' font when ReplayFonts is on); other values keep the default typeface.
        AddTB(gTB, kT, kFS + 4, 0, 0, clBlack, "LB", 1, 2, 1)

        ' Speed and Steal are joined with & into one string with no separator, right-aligned over
        ' two rows.
        kT = Format(mBatt.Speed & mBatt.Steal, "") 'may need to display value above/below default range
        AddTB(gTB, kT, kFS, 0, 2, clBlack, "R", 2, 1, 4)

        AddTB(gTB, Format(mBatt.Jump, ""), kFS - 2, 0, 3, clBlack, "L", 4, 1)

        'Batting Hand
        Select Case mBatt.Bats
            Case 1
                AddTB(gTB, "R", kFS + 8, 0, 4, clRed, "CB", 2, 1, 1)
            Case 2
                AddTB(gTB, "L", kFS + 8, 0, 4, clBlue, "CB", 2, 1, 1)
            Case 3
                AddTB(gTB, "B", kFS + 8, 0, 4, clPurple, "CB", 2, 1, 1)
        End Select

        ' In the team line, a Year of 0 shows the name alone. Otherwise a year comes first: the
        ' batter's own Year for RAFT batters and the team's Year for the rest. Outside iWhich 5, a
        ' Team of 0 shows UNATTACHED and a negative Team is looked up by its absolute value.
        If iWhich = 5 Then '-----------------------------
            If mTeam.Year = 0 Then
                kT = UCase(Trim(mTeam.Name))
            Else
                If mBatt.SeasonCode = "RAFT" Then
                    kT = Format(mBatt.Year, "") & " " & UCase(Trim(mTeam.Name))
                Else
                    kT = Format(mTeam.Year, "") & " " & UCase(Trim(mTeam.Name))
                End If
            End If
        Else
            If mBatt.Team = 0 Then
                kT = "UNATTACHED"
            Else
                If glTeamsDB(Math.Abs(mBatt.Team)).Year = 0 Then
                    kT = UCase(Trim(glTeamsDB(Math.Abs(mBatt.Team)).Name))
                Else
                    If mBatt.SeasonCode = "RAFT" Then
                        kT = Format(mBatt.Year, "") & " " & UCase(Trim(glTeamsDB(Math.Abs(mBatt.Team)).Name))
                    Else
                        kT = Format(glTeamsDB(Math.Abs(mBatt.Team)).Year, "") & " " & UCase(Trim(glTeamsDB(Math.Abs(mBatt.Team)).Name))
                    End If
                End If
            End If
        End If
        AddTB(gTB, kT, kFS, 1, 0, clBlack, "LB", 1, 2, 2)


        'Positions played - Redo
        Dim bHasP As Boolean = False
        ' A rating at any of positions 2 to 9 gives the full fielding block. A player rated only
        ' at position 1 shows *P, and a player rated nowhere gets an empty block.
        For i = 2 To 9
            If mBatt.Fielding(i).Def > 0 Then
                bHasP = True
                Exit For
            End If
        Next i
        If bHasP = False And mBatt.Fielding(1).Def > 0 Then
            'Pitcher - For now, it only shows *P for both Pitcher or Starter
            AddTB(gPos, "*P", kFS, 0, 0, clBlack, "C", 1, 1, 4)
        Else
            ' Infield positions 3 to 6 fill rows 0 to 3 of the left block: games in column 1,
            ' label in 2, rating in 3 and error in 4. The label is a two-character slice of the
            ' position string; i = 3 starts at 1 + 2 × 2 = 5 and reads "1B".
            For i = 3 To 6
                kT = Mid("P C 1B2B3BSSLFCFRF", 1 + (i - 1) * 2, 2)
                If mBatt.Fielding(i).Def > 0 Then
                    ' Real_T(38) = 1 switches every statistic on the card from season values
                    ' (RealF_S, Real_S) to totals (RealF_T, Real_T).
                    If mBatt.Stats.Real_T(38) = 1 Then
                        AddTB(gPos, Format(mBatt.Stats.RealF_T(1, i), ""), kFS - 1, i - 3, 1, clBlack, "CI", 1, 1, 4)
                    Else
                        AddTB(gPos, Format(mBatt.Stats.RealF_S(1, i), ""), kFS - 1, i - 3, 1, clBlack, "CI", 1, 1, 4)
                    End If
                    AddTB(gPos, kT, kFS, i - 3, 2, clBlack, "BC", 1, 1, 4)
                    AddTB(gPos, Format(mBatt.Fielding(i).Def, ""), kFS, i - 3, 3, clBlack, "C", 1, 1, 4)
                    AddTB(gPos, Format(mBatt.Fielding(i).FError, ""), kFS - 4, i - 3, 4, clBlack, "CT", 1, 1, 4)
                End If
            Next i
            ' Outfield positions 7 to 9 fill rows 0 to 2 of the right block and add the arm string
            ' in column 9; the catcher takes row 3 of the same block below.
            For i = 7 To 9
                kT = Mid("P C 1B2B3BSSLFCFRF", 1 + (i - 1) * 2, 2)
                If mBatt.Fielding(i).Def > 0 Then
                    If mBatt.Stats.Real_T(38) = 1 Then
                        AddTB(gPos, Format(mBatt.Stats.RealF_T(1, i), ""), kFS - 1, i - 7, 6, clBlack, "RI", 1, 1, 4)
                    Else
                        AddTB(gPos, Format(mBatt.Stats.RealF_S(1, i), ""), kFS - 1, i - 7, 6, clBlack, "RI", 1, 1, 4)
                    End If
                    AddTB(gPos, kT, kFS, i - 7, 7, clBlack, "CB", 1, 1, 4)
                    AddTB(gPos, Format(mBatt.Fielding(i).Def, ""), kFS, i - 7, 8, clBlack, "C", 1, 1, 4)
                    AddTB(gPos, "(" & Format(fGetArmString(mBatt.Fielding(i).Arm), "") & ")", kFS, i - 7, 9, clBlack, "C", 1, 1, 4)
                    AddTB(gPos, Format(mBatt.Fielding(i).FError, ""), kFS - 4, i - 7, 10, clBlack, "CT", 1, 1, 4)
                End If
            Next i

            '- Catcher
            If mBatt.Fielding(2).Def > 0 Then
                If mBatt.Stats.Real_T(38) = 1 Then
                    AddTB(gPos, Format(mBatt.Stats.RealF_T(1, 2), ""), kFS - 1, 3, 6, clBlack, "CI", 1, 1, 4)
                Else
                    AddTB(gPos, Format(mBatt.Stats.RealF_S(1, 2), ""), kFS - 1, 3, 6, clBlack, "CI", 1, 1, 4)
                End If
                AddTB(gPos, "C", kFS, 3, 7, clBlack, "CB", 1, 1, 4)
                AddTB(gPos, "(" & Format(fGetArmString(mBatt.Fielding(2).Arm), "") & ")", kFS, 3, 9, clBlack, "C", 1, 1, 4)
                AddTB(gPos, Format(mBatt.Fielding(2).Def, ""), kFS, 3, 8, clBlack, "C", 1, 1, 4)
                AddTB(gPos, Format(mBatt.Fielding(2).FError, ""), kFS - 4, 3, 10, clBlack, "CT", 1, 1, 4)
            End If
        End If

        'Replay Chart
        '- Column Numbers
        For i = 1 To 6
            ' Chart column i goes to grid column digit + RL through the "124567" map, so grid
            ' columns 4 and 9 are the second halves of double-width columns 2 and 6. The span 1 -
            ' (i = 2 Or i = 6) relies on True being -1, giving 1 - (-1) = 2 for those columns and
            ' 1 otherwise.
            AddTB(gBB, Format(i, ""), kFS, 0, Val(Mid("124567", i, 1)) + RL, clRed, "CB", 1, 1 - (i = 2 Or i = 6), 4)
        Next i

        '- Row numbers
        For i = 1 To 6
            ' Row numbers 1 to 6 sit in grid column RL, one left of chart column 1.
            AddTB(gBB, Format(i, ""), kFS, i, 0 + RL, clBlack, "CB", 1, 1, 4)
        Next i

        'Chart Item
        Dim bmtx(6, 6) As Integer '.Matrix
        Dim bmtxRL(6, 6) As Integer '.MatrixRL
        Dim bmtx1(6, 6) As String '.Matrix1
        ' Local copies let the generic chart replace cells without writing to the batter record;
        ' bmtxRL later decides whether a cell shows a split value.
        For x = 0 To 6
            For y = 0 To 6
                bmtx(x, y) = mBatt.Matrix(x, y)
                bmtxRL(x, y) = mBatt.MatrixRL(x, y)
                bmtx1(x, y) = mBatt.Matrix1(x, y)
            Next y
        Next x

        'Genetic Matrix
        If glSeasonOptions.GenericPC And mBatt.Stats.Real_S(2) < 30 Then
            ' With GenericPC on, a pitcher with under 30 season at-bats (Real_S(2), the AB shown
            ' in the stats row) takes cells 1 to 6 from glGenericPC(glData.BatCard) and loses all
            ' split values. Row and column 0 stay the batter's own.
            If fIsPitcher(sPID) Then
                For x = 1 To 6
                    For y = 1 To 6
                        bmtx(x, y) = glGenericPC(glData.BatCard).Matrix(x, y)
                        bmtx1(x, y) = glGenericPC(glData.BatCard).Matrix1(x, y)
                        bmtxRL(x, y) = 0
                    Next y
                Next x
            End If
        End If

        'Fill Matrix
        kCol2 = ""
        With mBatt
            For y = 1 To 6
                For x = 1 To 6
                    Dim cAdd As Color = Colors.Transparent
                    Dim cText As Color = clBlack
                    ' kCol2 is read from the batter's own Matrix and Matrix1, not the local
                    ' copies, and only when chart column 2 holds 55 or 60. It keeps its value for
                    ' later cells and rows.
                    If (.Matrix(y, x) = 55 Or .Matrix(y, x) = 60) And x = 2 Then
                        kCol2 = .Matrix1(y, x)
                        ' On the in-game card with the park's bRAFT and the BPRAFT option both
                        ' set, the suffix is shifted by RAFT_Col2 and the cell tinted green for a
                        ' positive shift or pink for a negative one. A result of -1 shows blank;
                        ' for example, suffix 3 with RAFT_Col2 = -1 gives 2 on pink. Exceptions
                        ' raised here are ignored.
                        If iWhich = 1 Then
                            Try
                                If glGame(glData.RTSGame).Park.bRAFT And glSeasonOptions.BPRAFT Then
                                    kCol2 = Format(Val(mBatt.Matrix1(y, x)) + glGame(glData.RTSGame).Park.RAFT_Col2, "")
                                    If kCol2 = "-1" Then kCol2 = ""
                                    If glGame(glData.RTSGame).Park.RAFT_Col2 > 0 Then cAdd = Colors.LightGreen
                                    If glGame(glData.RTSGame).Park.RAFT_Col2 < 0 Then cAdd = Colors.Pink
                                End If
                            Catch
                            End Try
                        End If
                    End If

                    ' With BPE on, a positive MatrixBP entry gives a pink fill (white smoke on
                    ' transparent cards) and black text, replacing any park tint.
                    If .MatrixBP(y, x) > 0 And glSeasonOptions.BPE Then
                        cAdd = Colors.Pink
                        If glUserOptions.TransparentCards Then cAdd = Colors.WhiteSmoke
                        cText = Colors.Black
                    End If

                    ' Each cell first gets a thin 0.2 border with the chosen fill; chart columns 2
                    ' and 6 span two grid columns.
                    Select Case x
                        Case 2, 6
                            AddBorder(gBB, y, Val(Mid("124567", x, 1)) + RL, cText, cAdd, 1, 2, 0.2, "")
                        Case Else
                            AddBorder(gBB, y, Val(Mid("124567", x, 1)) + RL, cText, cAdd, 1, 1, 0.2, "")
                    End Select
                    ' cPlay keeps the chart value as text, because kT is reused below for the
                    ' combined text.
                    kT = Format(bmtx(y, x), "")
                    Dim cPlay As String = kT

                    Dim UsePB As Boolean = False
                    Dim P2 As String = ""
                    Dim F1 As Single = 1
                    Dim F2 As Single = 1
                    ' A nonzero split value (an Integer used as Boolean) puts the chart value in
                    ' blue in grid column 8 and the split value in red in column 9. Those are the
                    ' two halves of the double-width sixth column, whatever x is.
                    If bmtxRL(y, x) Then
                        'Batter PC
                        If bInGame Then
                            If LHand = 1 Then F2 = 0.5
                            If LHand = 2 Then F1 = 1
                        End If

                        UsePB = False
                        If Not UsePB Then
                            AddTB(gBB, Format(bmtxRL(y, x), ""), kFS, y, 8 + RL, clRed, "C", 1, 1, 4)
                            AddTB(gBB, kT, kFS, y, 7 + RL, clBlue, "C", 1, 1, 4)
                        End If
                    Else
                        ' Otherwise a Matrix1 suffix other than "0" or blank is used, and for cell
                        ' values 55 or 60 that suffix is swapped for kCol2. Column 2 shows value
                        ' and suffix in separate halves, with the suffix smaller and top-left.
                        ' Other columns join them, so 34 and "7" give "347".
                        If Trim(bmtx1(y, x)) <> "0" And Trim(bmtx1(y, x)) <> "" Then
                            P2 = Trim(bmtx1(y, x))
                            If bmtx(y, x) = 55 Or bmtx(y, x) = 60 Then P2 = kCol2
                        End If
                        If x = 2 Then
                            AddTB(gBB, cPlay, kFS, y, 2 + RL, cText, "R", 1, 1, 4)
                            AddTB(gBB, P2, kFS - 2, y, 3 + RL, cText, "LT", 1, 1, 4)
                        Else
                            kT = Trim(cPlay) & Trim(P2)
                            If x = 6 Then      'Double column on the HR column (widen)
                                AddTB(gBB, kT, kFS, y, Val(Mid("124567", x, 1)) + RL, cText, "C", 1, 2, 4)
                            Else
                                AddTB(gBB, kT, kFS, y, Val(Mid("124567", x, 1)) + RL, cText, "C", 1, 1, 4)
                            End If
                        End If
                        '----------------
                    End If
                Next x
            Next y

            ' One black outline, 6 rows by 8 columns, frames chart rows 1 to 6 across grid columns
            ' 2 to 9.
            AddBorder(gBB, 1, 1 + RL, clBlack, Colors.Transparent, 6, 8, 1, )
            '----------------------------------------------
            'Bottom Rows
            '- AGE
            AddTB(gBB, "AGE", kFS, 7, 1 + RL, clBlack, "RB", 1, 1, 2)
            ' An Age of 0 shows as a dash.
            kT = Format(mBatt.Age, "")
            If mBatt.Age = 0 Then kT = "-"
            AddTB(gBB, kT, kFS, 7, 2 + RL, clBlack, "C", 1, 2, 4)

            '- BUNT RATING
            AddTB(gBB, "BUNT", kFS, 7, 5 + RL, clBlack, "RB", 1, 2, 2)
            AddTB(gBB, Format(mBatt.Bunt, ""), kFS, 7, 7 + RL, clBlack, "C", 1, 2, 4)

            '- HITS / HR
            AddTB(gBB, "H/R", kFS - 2, 9, 0, clBlack, "RB", 1, 2, 2)
            ' Row 8 repeats the column numbers and row 9 holds mBatt.HR(1 to 6), using the same
            ' map and double-width columns as the chart. HighLightCards targets row 9 on a home
            ' run.
            For i = 1 To 6
                Select Case i
                    Case 2, 6
                        AddTB(gBB, Format(i, ""), kFS, 8, Val(Mid("124567", i, 1)) + RL, clBlack, "CB", 1, 2, 4)
                    Case Else
                        AddTB(gBB, Format(i, ""), kFS, 8, Val(Mid("124567", i, 1)) + RL, clBlack, "CB", 1, 1, 4)
                End Select
            Next i
            For i = 1 To 6
                Select Case i
                    Case 2, 6
                        AddBorder(gBB, 9, Val(Mid("124567", i, 1)) + RL, Colors.LightGray, Colors.Transparent, 1, 2, 1, )
                        AddTB(gBB, Format(mBatt.HR(i), ""), kFS, 9, Val(Mid("124567", i, 1)) + RL, clBlack, "C", 1, 2, 4)

                    Case Else
                        AddBorder(gBB, 9, Val(Mid("124567", i, 1)) + RL, Colors.LightGray, Colors.Transparent, 1, 1, 1, )
                        AddTB(gBB, Format(mBatt.HR(i), ""), kFS, 9, Val(Mid("124567", i, 1)) + RL, clBlack, "C", 1, 1, 4)
                End Select

            Next i
            ' Outlines row 9 across grid columns 2 to 9.
            AddBorder(gBB, 9, 1 + RL, clBlack, Colors.Transparent, 1, 8, 1, )
        End With

        '-------------------------------------------------------------------------------------------------------------------------
        '-------------------------------------------------------------------------------------------------------------------------

        'Stats
        'Standard or replay stats
        Dim bUse As Boolean = iWhich = 1 And glUserOptions.ShowPitcherStats
        ' Pitcher stats fill the stats row only on the in-game card, with ShowPitcherStats on and
        ' bCheckCurrent set. Otherwise ReplayOnCards selects combined replay stats, and without it
        ' the batter's season or total stats are shown.
        If bUse Then bUse = bCheckCurrent
        If bUse Then
            'Pitcher's stats
            Dim kP As String
            For i = 1 To 7
                kT = ""
                Dim Header() As String = Split("BF*IP*H*R*BB*SO*HR", "*")
                AddTB(gStats, Header(i - 1), kFS, 0, i - 1, clRed, "C", 1, 1, 4)

                Dim clS As Color = clBlack

                'Assuming there's a current pitcher
                kP = glGame(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).PitcherUp
                ' Every column reads the PitchStats entry at index PitcherUp of team Bat in the
                ' game record.
                With glGA(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).PitchStats(kP)
                    Select Case i
                        Case 1
                            Dim ip As Integer
                            ' The BF column shows the limit minus fGetBF's count, so 25 - 18 shows
                            ' 7. The limit is the roster BF when PitcherUp is 1, and Relief plus
                            ' AddBF otherwise. A tired pitcher shows a dark red B instead.
                            If glGame(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).PitcherUp = 1 Then
                                ip = glGame(glData.RTSGame).glTeam(glGame(glData.RTSGame).Bat).PitchRoster(.id).BF
                            Else
                                ip = glGame(glData.RTSGame).glTeam(glGame(glData.RTSGame).Bat).PitchRoster(.id).Relief + .AddBF
                            End If
                            Dim bf As Integer = fGetBF(kP, glGame(glData.RTSGame).Bat)
                            'number of batters faced
                            If .Tired Then
                                clS = Colors.DarkRed
                                kT = "B"
                            Else
                                kT = Format(ip - bf, "")
                            End If
                        Case 2
                            'number of innings pitched
                            kT = Format(Int(.IP(0) / 3), "")
                            ' IP(0) counts outs: whole innings are outs / 3 and the remainder
                            ' becomes the decimal digit, so 20 outs show 6.2 and 18 show 6.
                            If .IP(0) Mod 3 > 0 Then kT = kT & "." & Format(.IP(0) Mod 3, "")
                        Case 3    'Number of Hits
                            kT = Format(.Hits(0, 0), "")
                        Case 4    'Number of Earned Runs
                            kT = Format(.r(0), "")
                        Case 5    'Number of Walks
                            kT = Format(.BB(0), "")
                        Case 6    'Number of Strikeouts
                            kT = Format(.k(0), "")
                        Case 7    'Number of Home Runs
                            kT = Format(.Hits(4, 0), "")
                    End Select
                End With

                AddTB(gStats, kT, kFS, 1, i - 1, clS, "C", 1, 1, 5)
            Next i
        ElseIf glUserOptions.ReplayOnCards Then
            ' Replay stats add this game's line, if found, to the stored totals in glPStatsB,
            ' reached through the batter's UID; a BatID of 0 counts only the game line. c stays an
            ' empty c_BatStats unless the in-game card finds the batter in either team's BatStats
            ' (entries 1 to Count - 1, matched by roster UID). A match on the second team
            ' overrides one on the first.
            Dim kUID As Integer = glBattersDB(mBatt.id).UID
            Dim kBatID As Integer = glUIDDB(kUID).BatID
            Dim c As New c_BatStats
            If iWhich = 1 Then
                For i = 1 To glGA(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).BatStats.Count - 1
                    Dim kBID As Integer = glGA(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).BatStats(i).id
                    If glGame(glData.RTSGame).glTeam(glGame(glData.RTSGame).Bat).BatRoster(kBID).UID = mBatt.UID Then
                        c = glGA(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).BatStats(i)
                        Exit For
                    End If
                Next i
                For i = 1 To glGA(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).BatStats.Count - 1
                    Dim kBID As Integer = glGA(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).BatStats(i).id
                    If glGame(glData.RTSGame).glTeam(1 - glGame(glData.RTSGame).Bat).BatRoster(kBID).UID = mBatt.UID Then
                        c = glGA(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).BatStats(i)
                        Exit For
                    End If
                Next i
            End If

            ' Headers G, AB, HR, SB, AVG, OBP and SLG fill columns 0 to 6 of row 0, with values in
            ' row 1.
            For i = 1 To 7
                Dim Header() As String = Split("G*AB*HR*SB*AVG*OBP*SLG", "*")
                AddTB(gStats, Header(i - 1), kFS, 0, i - 1, clRed, "C", 1, 1, 4)

                Dim kV As Single = 0
                kT = ""
                Select Case i
                    Case 1    'games
                        ' A positive id in c means the batter appears in this game, which adds one
                        ' game.
                        If c.id > 0 Then kV = 1
                        If kBatID > 0 Then kV += glPStatsB(kBatID).Data(StatB_G.Game, 0, 0)
                        kT = Format(kV, "")
                    Case 2    'AB
                        kV = c.AB(0)
                        If kBatID > 0 Then kV += glPStatsB(kBatID).Data(StatB_G.ab, 0, 0)
                        kT = Format(kV, "")
                    ' Ratios stay blank when the denominator is 0. Format "#.000" drops the
                    ' leading zero, so 30 hits in 100 at-bats shows .300.
                    Case 5    'AVG
                        kV = c.AB(0)
                        If kBatID > 0 Then kV += glPStatsB(kBatID).Data(StatB_G.ab, 0, 0)

                        Dim kH As Single = c.Hits(0, 0)
                        If kBatID > 0 Then kH += glPStatsB(kBatID).Data(StatB_G.H, 0, 0)
                        If kV > 0 Then
                            kT = Format(kH / kV, "#.000")
                        End If
                    Case 3    'HR
                        kV = c.Hits(4, 0)
                        If kBatID > 0 Then kV += glPStatsB(kBatID).Data(StatB_G.HR, 0, 0)
                        kT = Format(kV, "")
                    Case 4    'SB
                        kV = c.sB(0)
                        If kBatID > 0 Then kV += glPStatsB(kBatID).Data(StatB_G.sB, 0, 0)
                        kT = Format(kV, "")
                    Case 6    'OBP
                        ' OBP is (H + BB + HBP) / (AB + BB + HBP + SF), summed over the game line
                        ' and the stored totals.
                        kV = c.AB(0) + c.BB(0) + c.HBP(0) + c.sF(0)
                        If kBatID > 0 Then
                            kV += glPStatsB(kBatID).Data(StatB_G.ab, 0, 0)
                            kV += glPStatsB(kBatID).Data(StatB_G.bB, 0, 0)
                            kV += glPStatsB(kBatID).Data(StatB_G.HPB, 0, 0)
                            kV += glPStatsB(kBatID).Data(StatB_G.SF, 0, 0)
                        End If
                        Dim kO As Single = c.Hits(0, 0) + c.BB(0) + c.HBP(0)
                        If kBatID > 0 Then
                            kO += glPStatsB(kBatID).Data(StatB_G.H, 0, 0)
                            kO += glPStatsB(kBatID).Data(StatB_G.bB, 0, 0)
                            kO += glPStatsB(kBatID).Data(StatB_G.HPB, 0, 0)
                        End If
                        If kV > 0 Then kT = Format(kO / kV, "#.000")
                    Case 7    'SLG
                        kV = c.AB(0)
                        If kBatID > 0 Then kV += glPStatsB(kBatID).Data(StatB_G.ab, 0, 0)

                        ' Hits(0,0) counts every hit once, then index 2 adds 1, index 3 adds 2 and
                        ' index 4, the HR column, adds 3. For example, 10 hits with 2, 1 and 1 in
                        ' those indexes over 40 AB gives 17 / 40 = .425. Stored totals add their
                        ' TB directly.
                        Dim kS As Single = c.Hits(0, 0) + c.Hits(2, 0) + c.Hits(3, 0) * 2 + c.Hits(4, 0) * 3
                        If kBatID > 0 Then kS += glPStatsB(kBatID).Data(StatB_G.TB, 0, 0)
                        If kV > 0 Then kT = Format(kS / kV, "#.000")

                End Select

                AddTB(gStats, kT, kFS, 1, i - 1, clBlack, "C", 1, 1, 5)

            Next i
        Else
            'season stats
            For i = 1 To 7
                Dim Header() As String = Split("G*AB*HR*SB*AVG*OBP*SLG", "*")
                AddTB(gStats, Header(i - 1), kFS, 0, i - 1, clRed, "C", 1, 1, 4)

                ' In both Real_T and Real_S, index 1 is games, 2 AB, 7 HR and 9 SB.
                If mBatt.Stats.Real_T(38) = 1 Then
                    'show totals
                    Select Case i
                        Case 1    'games
                            kT = Format(mBatt.Stats.Real_T(1), "")
                        Case 2    'AB
                            kT = Format(mBatt.Stats.Real_T(2), "")
                        Case 5    'AVG
                            kT = Format(fGetBatAvgT(mBatt.Stats), "#.000")
                        Case 3    'HR
                            kT = Format(mBatt.Stats.Real_T(7), "")
                        Case 4    'SB
                            kT = Format(mBatt.Stats.Real_T(9), "")
                        Case 6    'OBP
                            kT = Format(fGetBatOBPT(mBatt.Stats), "#.000")
                        Case 7    'SLG
                            kT = Format(Format(fGetBatSlgT(mBatt.Stats), "#.000"), "")
                    End Select
                Else
                    'show stats
                    Select Case i
                        Case 1    'games
                            kT = Format(mBatt.Stats.Real_S(1), "")
                        Case 2    'AB
                            kT = Format(mBatt.Stats.Real_S(2), "")
                        Case 5    'AVG
                            kT = Format(fGetBatAvg(mBatt.Stats), "#.000")
                        Case 3    'HR
                            kT = Format(mBatt.Stats.Real_S(7), "")
                        Case 4    'SB
                            kT = Format(mBatt.Stats.Real_S(9), "")
                        Case 6    'OBP
                            kT = Format(fGetBatOBP(mBatt.Stats), "#.000")
                        Case 7    'SLG
                            kT = Format(Format(fGetBatSlg(mBatt.Stats), "#.000"), "")
                    End Select
                End If


                AddTB(gStats, kT, kFS, 1, i - 1, clBlack, "C", 1, 1, 5)
            Next i
        End If

        ' Cleared for every iWhich, though only iWhich 1 sets it.
        glData.ShowingCard = False

        If iWhich = 1 Then
            ' The border's Tag becomes "0:B:" followed by sPID, such as "0:B:42", and a mouse-down
            ' calls GamePlayerCard. Any exception while setting the tooltip is ignored.
            glSeasonW.bdr_BatCard.Tag = "0" & ":B:" & Format(sPID, "")
            AddHandler glSeasonW.bdr_BatCard.MouseDown, AddressOf GamePlayerCard
            Try
                If glUserOptions.ToolTips Then glSeasonW.bdr_BatCard.ToolTip = GetToolTip("Left-Click", "View player bio card")
            Catch
            End Try
        End If

    End Sub
    ''' <summary>
    ''' Places one Border behind the grid's text (ZIndex -100) at the given row, column and spans.
    ''' In Note, O fades only the fill to 0.2 and = fades the whole border to 0.2. ML and MR add a
    ''' 2-unit left or right margin; MR is tested last and wins if both appear.
    ''' </summary>
    Public Sub AddBorder(ByVal g As Grid, ByVal iRow As Integer, ByVal iCol As Integer, ByVal color As Color, ByVal BackColor As Color, _
                        Optional ByVal iRowSpan As Integer = 1, Optional ByVal iColSpan As Integer = 1, Optional ByVal Width As Single = 1, _
                        Optional ByVal Note As String = "")
        Dim B As Border = New Border
        With B
            .Padding = New Thickness(0)
            .Margin = New Thickness(0)
            .BorderBrush = New SolidColorBrush(color)
            .Background = New SolidColorBrush(BackColor)
            .BorderThickness = New Thickness(Width)
            Panel.SetZIndex(B, -100)
            .SnapsToDevicePixels = True
            If InStr(Note, "O") > 0 Then .Background.Opacity = 0.2
            If InStr(Note, "ML") > 0 Then .Margin = New Thickness(2, 1, 1, 1)
            If InStr(Note, "MR") > 0 Then .Margin = New Thickness(1, 1, 2, 1)
            If InStr(Note, "=") > 0 Then .Opacity = 0.2
        End With
        Grid.SetRow(B, iRow)
        Grid.SetColumn(B, iCol)
        Grid.SetRowSpan(B, iRowSpan)
        Grid.SetColumnSpan(B, iColSpan)
        g.Children.Add(B)
    End Sub

    ''' <summary>
    ''' Creates a TextBlock in a grid cell. Note is a set of single-character flags tested with
    ''' InStr, so their order inside Note is irrelevant but the order of the tests matters:
    ''' alignment is tested C, R, L, so L beats R and R beats C. "]", "G" and "_" attach click
    ''' handlers, and the digits 1, 2 and 3 set light, dark and inverted backgrounds. The digit
    ''' tests come after "]" and override its colours.
    ''' </summary>
    Public Sub AddTB(ByVal g As Grid, ByVal sText As String, ByVal dF As Double, _
                    ByVal iRow As Integer, ByVal iCol As Integer, ByVal Color As Color, _
                    ByVal Note As String, _
                    Optional ByVal iRowSpan As Integer = 1, _
                    Optional ByVal iColSpan As Integer = 1, _
                    Optional ByVal Font As Integer = 0, _
                    Optional ByVal Margin As Integer = 0, _
                    Optional ByVal Tag As String = "", _
                    Optional ByVal bRotate As Boolean = False)

        Dim t As TextBlock = New TextBlock
        With t
            If Font = 1 And glUserOptions.ReplayFonts Then
                ' The font is loaded from the /Fonts/ folder of the application package by the
                ' name fGetReplayFont returns.
                .FontFamily = New System.Windows.Media.FontFamily(New Uri("pack://application:,,,/Fonts/"), "./#" & fGetReplayFont(Font))
            End If

            If Margin > 0 Then
                .Margin = New Thickness(Margin)
            End If
            .Tag = Tag
            .Text = sText
            If bRotate Then
                Dim rt As New RotateTransform
                rt.Angle = -90
                .LayoutTransform = rt
            End If
            .TextWrapping = TextWrapping.NoWrap
            .VerticalAlignment = VerticalAlignment.Center
            .FontSize = dF
            .Foreground = New SolidColorBrush(Color)
        End With
        Grid.SetRow(t, iRow)
        Grid.SetColumn(t, iCol)
        Grid.SetRowSpan(t, iRowSpan)
        Grid.SetColumnSpan(t, iColSpan)
        If InStr(Note, ".") > 0 Then t.TextTrimming = TextTrimming.CharacterEllipsis
        If InStr(Note, "\") > 0 Then t.TextWrapping = TextWrapping.Wrap
        If InStr(Note, "B") > 0 Then t.FontWeight = FontWeights.SemiBold
        If InStr(Note, "I") > 0 Then t.FontStyle = FontStyles.Italic
        If InStr(Note, "C") > 0 Then t.TextAlignment = TextAlignment.Center
        If InStr(Note, "R") > 0 Then t.TextAlignment = TextAlignment.Right
        If InStr(Note, "L") > 0 Then t.TextAlignment = TextAlignment.Left
        If InStr(Note, "T") > 0 Then t.VerticalAlignment = VerticalAlignment.Top
        If InStr(Note, "U") > 0 Then t.TextDecorations = TextDecorations.Underline
        ' M replaces any Margin argument with 2 units above and below; "]" later sets it back to
        ' zero.
        If InStr(Note, "M") > 0 Then t.Margin = New Thickness(0, 2, 0, 2)

        If InStr(Note, "]") > 0 Then
            ' A "]" flag makes a fixed-width clickable tag, three B characters wide, in bold with
            ' glColours.Background on white. The tooltip appears only when glSub.PosSel is
            ' positive.
            t.Width = GetFontWidth(t.FontSize, "BBB")
            AddHandler t.MouseDown, AddressOf SubPos_ClickNew
            t.Background = Brushes.White
            t.Foreground = New SolidColorBrush(glColours.Background)
            t.FontWeight = FontWeights.Bold
            t.Margin = New Thickness(0, 0, 0, 0)
            Try
                If glUserOptions.ToolTips And glSub.PosSel > 0 Then t.ToolTip = GetToolTip("Left-Click", "Change Fielding Position.")
            Catch
            End Try
        End If
        If InStr(Note, "G") > 0 Then
            AddHandler t.MouseDown, AddressOf Lineup_ClickNew
            Try
                If glUserOptions.ToolTips Then t.ToolTip = GetToolTip("Left-Click", "Toggle Displayed Stats.")
            Catch
            End Try
        End If
        If InStr(Note, "=") > 0 Then
            t.Opacity = 0.1
        End If
        ' The numeric arguments are converted to the strings "1", "2" and "3" before the search,
        ' so these digits in Note act as flags like the letters.
        If InStr(Note, 1) > 0 Then
            t.Background = Brushes.LightGray
            t.Foreground = Brushes.Black
        End If
        If InStr(Note, 2) > 0 Then
            t.Background = Brushes.DarkGray
            t.Foreground = Brushes.Black
            t.FontWeight = FontWeights.Bold
        End If
        If InStr(Note, 3) > 0 Then
            t.Background = Brushes.Black
            t.Foreground = Brushes.White
            t.FontWeight = FontWeights.Bold
        End If

        If InStr(Note, "_") > 0 Then
            AddHandler t.MouseDown, AddressOf SubPitcher_ClickNew
            Try
                If glUserOptions.ToolTips Then t.ToolTip = GetToolTip("Left-Click", "Make player current pitcher.")
            Catch ex As Exception
            End Try
        End If
        '----------------
        t.SnapsToDevicePixels = True
        g.Children.Add(t)
    End Sub
    ''' <summary>
    ''' Cycles LineupStats through 0 to 5, wrapping 6 back to 0. It then redraws the batting side's
    ''' lineup, and the other side's too unless LockSub is set. AddTB attaches it for G-flagged
    ''' text.
    ''' </summary>
    Public Sub Lineup_ClickNew()
        glUserOptions.LineupStats += 1
        If glUserOptions.LineupStats = 6 Then glUserOptions.LineupStats = 0
        DisplayLineup(glGame(glData.RTSGame).Bat)
        If glData.LockSub = False Then DisplayLineup(1 - glGame(glData.RTSGame).Bat)
    End Sub
    ''' <summary>
    ''' Adds a TextBlock to a StackPanel, honouring only the B, I, C, R, L and T flags, with the
    ''' same precedence as the grid version.
    ''' </summary>
    Public Sub AddTB(ByVal stk As StackPanel, ByVal sText As String, ByVal dF As Double, ByVal Color As Color, ByVal Note As String)
        Dim t As TextBlock = New TextBlock
        With t
            .Text = sText
            .VerticalAlignment = VerticalAlignment.Center
            .FontSize = dF
            .Foreground = New SolidColorBrush(Color)
            If InStr(Note, "B") > 0 Then .FontWeight = FontWeights.SemiBold
            If InStr(Note, "I") > 0 Then .FontStyle = FontStyles.Italic
            If InStr(Note, "C") > 0 Then .TextAlignment = TextAlignment.Center
            If InStr(Note, "R") > 0 Then .TextAlignment = TextAlignment.Right
            If InStr(Note, "L") > 0 Then .TextAlignment = TextAlignment.Left
            If InStr(Note, "T") > 0 Then .VerticalAlignment = VerticalAlignment.Top
            .SnapsToDevicePixels = True
        End With
        stk.Children.Add(t)
    End Sub
    ''' <summary>
    ''' Places a fixed-width TextBlock on a Canvas at (sX, sY). Text is semi-bold unless sFormat
    ''' holds B for bold, and sJustify, exactly "L", "C" or "R", aligns it within width sW. Any
    ''' other sJustify keeps the default alignment.
    ''' </summary>
    Public Sub Text(ByVal sCanvas As Canvas, ByVal sX As Double, ByVal sY As Double, _
                        ByVal sF As Double, ByVal sText As String, ByVal sColor As Color, _
                        ByVal sW As Double, ByVal sJustify As String, Optional ByVal sFormat As String = "")

        Dim txt As System.Windows.Controls.TextBlock = New System.Windows.Controls.TextBlock()
        txt.Text = sText
        txt.FontSize = sF
        txt.FontWeight = FontWeights.SemiBold
        txt.SnapsToDevicePixels = True
        If InStr(sFormat, "B") > 0 Then txt.FontWeight = FontWeights.Bold
        If InStr(sFormat, "I") > 0 Then txt.FontStyle = FontStyles.Italic
        Select Case sJustify
            Case "L"
                txt.TextAlignment = TextAlignment.Left
            Case "C"
                txt.TextAlignment = TextAlignment.Center
            Case "R"
                txt.TextAlignment = TextAlignment.Right
        End Select

        txt.Width = sW
        txt.Foreground = New SolidColorBrush(sColor)
        txt.SetValue(Canvas.LeftProperty, sX)
        txt.SetValue(Canvas.TopProperty, sY)
        sCanvas.Children.Add(txt)
    End Sub

    ''' <summary>
    ''' Draws an unfilled rectangle outlined in black with thickness sStroke, its top-left corner at
    ''' (sL, sT).
    ''' </summary>
    Public Sub DrawRectangle(ByVal sCanvas As Canvas, ByVal sL As Double, ByVal sT As Double, ByVal sW As Double, ByVal sH As Double, ByVal Color As Color, ByVal sStroke As Double)
        Dim r As System.Windows.Shapes.Rectangle = New System.Windows.Shapes.Rectangle
        r.Width = sW
        r.Height = sH
        r.SnapsToDevicePixels = True
        r.Stroke = Brushes.Black
        r.StrokeThickness = sStroke
        r.SetValue(Canvas.LeftProperty, sL)
        r.SetValue(Canvas.TopProperty, sT)
        sCanvas.Children.Add(r)
    End Sub

    ''' <summary>
    ''' Adds an ellipse using the given fill and outline brushes as passed. sName becomes the
    ''' element's Name, which WPF only accepts as a valid identifier. The 2-unit margin shifts the
    ''' ellipse inward from (sL, sT).
    ''' </summary>
    Public Sub DrawCircle(ByVal sCanvas As Canvas, ByVal sName As String, ByVal sL As Double, ByVal sT As Double, _
                            ByVal sW As Double, ByVal sH As Double, ByVal Color As SolidColorBrush, ByVal OutColor As SolidColorBrush)
        Dim r As Ellipse = New Ellipse
        r.Width = sW
        r.Height = sH
        r.Name = sName
        r.SnapsToDevicePixels = True
        r.Margin = New Thickness(2)
        r.Fill = Color
        r.Stroke = OutColor
        r.SetValue(Canvas.LeftProperty, sL)
        r.SetValue(Canvas.TopProperty, sT)
        sCanvas.Children.Add(r)
    End Sub

    ''' <summary>
    ''' Fill and outline share one colour, so the rectangle shows as a single solid block; Opacity
    ''' defaults to 1 and fades the whole shape.
    ''' </summary>
    Public Sub FillRectangle(ByVal sCanvas As Canvas, ByVal sL As Double, ByVal sT As Double, ByVal sW As Double, ByVal sH As Double, ByVal Color As Color, ByVal sStroke As Double, Optional ByVal Opacity As Single = 1)
        Dim r As System.Windows.Shapes.Rectangle = New System.Windows.Shapes.Rectangle
        r.Width = sW
        r.Height = sH
        r.SnapsToDevicePixels = True
        r.Fill = New SolidColorBrush(Color)
        r.Stroke = New SolidColorBrush(Color)
        r.SetValue(Canvas.LeftProperty, sL)
        r.SetValue(Canvas.TopProperty, sT)
        r.Opacity = Opacity
        sCanvas.Children.Add(r)
    End Sub
    ''' <summary>
    ''' The argument order is x1, x2, y1, y2, not x1, y1, x2, y2. No Left or Top is set, so the
    ''' points are in the canvas's own coordinates.
    ''' </summary>
    Private Sub DrawLine(ByVal sCanvas As Canvas, ByVal x1 As Double, ByVal x2 As Double, ByVal y1 As Double, _
                            ByVal y2 As Double, ByVal Color As Color, ByVal sStroke As Double)
        Dim r As Line = New System.Windows.Shapes.Line
        r.Stroke = New SolidColorBrush(Color)
        r.SnapsToDevicePixels = True
        r.StrokeThickness = sStroke
        r.X1 = x1
        r.X2 = x2
        r.Y1 = y1
        r.Y2 = y2
        sCanvas.Children.Add(r)
    End Sub
End Module
