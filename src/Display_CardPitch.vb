' Draws a pitcher's card into WPF grids, in a wide layout (ShowPitchCard) or a tall layout
' (ShowTallPitchCard). The wide routine hands the focused in-game card to the tall one when
' glSeasonOptions.Pitcher is above zero. Each routine picks four target grids from iWhich, sizes
' their rows from a Shift taken from the card's height, and clears them. It then fills them
' through the shared SetGrid, AddTB and AddBorder helpers. Ratings come from glPitchersDB, while
' game state in glGame and glGA decides which cells are blanked, marked or replaced by the current
' play. The Note string carries letter flags, and glData.ShowingCard is lowered at the end of
' either routine.
Imports System.IO
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Media

Module Display_CardPitch

    ''' <summary>
    ''' Fills the wide card. iWhich 1 uses the season window's main pitcher card, and 3 uses the
    ''' secondary card. For 2, 5 and 99 the passed border's child Grid must hold a StackPanel whose
    ''' first four children are the header, fielding, main and stats grids. For 4 the grids stay as
    ''' the fresh unattached instances declared below, and Shift stays zero. The pitcher comes from
    ''' glPitchersDB(sPID) except for 5, which draws the passed pitcher and labels its team from
    ''' mTeam.
    ''' </summary>
    Public Sub ShowPitchCard(ByRef iWhich As Integer, ByVal sPID As Integer, Optional ByVal Note As String = "", Optional ByRef border As Border = Nothing, Optional ByRef pitcher As c_PitchersDB = Nothing, Optional ByVal mTeam As c_TeamsDB = Nothing, Optional ByVal pStatsID As Integer = 0)
        '2 - game text focused player
        '99 - batting order
        '1 - season game focus player
        '3 - season game secondary
        '5 - player cards screen
        If iWhich = 1 Then
            ' Auto games get no in-game card. With a Pitcher option set, the tall layout draws the
            ' card and this routine stops, since the tall routine does the rest.
            If glGame(glData.RTSGame).Auto Then Exit Sub
            If glSeasonOptions.Pitcher > 0 Then
                ShowTallPitchCard(iWhich, sPID, Note, border, pStatsID)
                Exit Sub
            End If
        End If

        Dim tmpY As String, fSize As Double, Shift As Single
        Dim TempC As String = "", TempCL As String
        ' Note is read as letter flags in any order: "T" sets fMar, "F" sets fErr and "B" sets
        ' fRan, so "TF" sets the first two.
        Dim fMar As Boolean = InStr(Note, "T") > 0, fErr As Boolean = InStr(Note, "F") > 0, fRan As Boolean = InStr(Note, "B") > 0
        Dim nc As Border
        Dim HeaderG As New Grid, FieldG As New Grid, MainG As New Grid, statsG As New Grid
        Dim fClr As Color = Colors.Black, RCClr As Color = Colors.Red, LHClr As Color = Colors.Blue, rClr As Color = Colors.Purple
        Dim S As String = "", Points As String = ""
        Dim sList As String = "", useS As String = ""
        Dim fRAFTS As Boolean = False
        ' fRAFTS first picks the gold background when the RAFTColor option is on. It is reused
        ' further down as the per-cell emphasis flag.
        If glUserOptions.RAFTColor Then fRAFTS = glPitchersDB(sPID).bRaft
        ' The main card is made visible on every call, whatever target iWhich picks.
        glSeasonW.bdr_PitchCard.Visibility = Visibility.Visible
        Select Case iWhich
            Case 1
                glData.ShowingCard = True
                HeaderG = glSeasonW.g_PitchHeader
                FieldG = glSeasonW.g_PitchFielding
                MainG = glSeasonW.g_PitchMain
                statsG = glSeasonW.g_PitchStats
                ' Rows are sized from one nineteenth of the rendered height, e.g. 380 units high
                ' gives a Shift of 20.
                Shift = glSeasonW.bdr_PitchCard.ActualHeight / 19

                glSeasonW.bdr_PitchCard.Background = New SolidColorBrush(Colors.White)
                If fRAFTS Then glSeasonW.bdr_PitchCard.Background = New SolidColorBrush(Colors.Gold)
                glSeasonW.bdr_PitchCard.Background.Opacity = 1

                ' 1 - Bat gives the team index opposite the batting side. Its PitchStats entry
                ' pStatsID supplies the MoundTroubleString used below.
                Dim PIndex As Integer = 1 - glGame(glData.RTSGame).Bat
                ' Each digit in sList later blanks the result column with that number, because
                ' InStr(sList, j) tests the column number as text.
                If pStatsID > 0 Then sList = glGA(glData.RTSGame).Team(PIndex).PitchStats(pStatsID).MoundTroubleString

                If glUserOptions.TransparentCards Then   'TRANSPARENT CARDS
                    glSeasonW.bdr_PitchCard.Background = New SolidColorBrush(Colors.Black)
                    ' With fStoredBP False, the user's CardOpacity applies. Otherwise the park's
                    ' day or night card opacity applies, but only if that park names a picture and
                    ' the file exists under the user's pictures\parks folder. If not, the new
                    ' black brush keeps full opacity.
                    If fStoredBP() = False Then
                        glSeasonW.bdr_PitchCard.Background.Opacity = glUserOptions.CardOpacity
                    Else
                        Dim fP As Integer
                        fP = glTeamsDB(glGA(glData.RTSGame).Team(1).id).Park
                        ' A schedule-level GamePark overrides the park of team index 1.
                        If glScheduleDB(glGA(glData.RTSGame).id).GamePark > 0 Then fP = glScheduleDB(glGA(glData.RTSGame).id).GamePark
                        If glScheduleDB(glGA(glData.RTSGame).id).Night Then
                            If glParkDB(fP).DefaultN <> "" Then
                                If File.Exists(glUserPath & "pictures\parks\" & glParkDB(fP).DefaultN) Then glSeasonW.bdr_PitchCard.Background.Opacity = glParkDB(fP).Opacity_CardsN
                            End If
                        Else
                            If glParkDB(fP).DefaultD <> "" Then
                                If File.Exists(glUserPath & "pictures\parks\" & glParkDB(fP).DefaultD) Then glSeasonW.bdr_PitchCard.Background.Opacity = glParkDB(fP).Opacity_Cards
                            End If
                        End If
                    End If
                    ' On the dark transparent card, every text color switches to white so the
                    ' later cells stay readable.
                    fClr = Colors.White : RCClr = Colors.White : LHClr = Colors.White : rClr = Colors.White
                End If
            Case 2, 5, 99
                ' The casts rely on this exact child structure. Any other layout fails at the
                ' casts before anything is drawn.
                Dim tBorderG As Grid = border.Child
                Dim tBorderS As StackPanel = tBorderG.Children(0)
                HeaderG = tBorderS.Children(0)
                FieldG = tBorderS.Children(1)
                MainG = tBorderS.Children(2)
                statsG = tBorderS.Children(3)
                ' Height rather than ActualHeight is read here, so these borders need an explicit
                ' Height for the rows to get a size.
                Shift = border.Height / 19
                'Populate border
                '=============================
                border.Background = New SolidColorBrush(Colors.White)
                If fRAFTS Then border.Background = New SolidColorBrush(Colors.Gold)
                ' Clicks on these cards go to Display_Player_Screen.ChangeCard. The batting-order
                ' view (99) gets no click handler.
                If iWhich <> 99 Then AddHandler border.MouseDown, AddressOf Display_Player_Screen.ChangeCard
            Case 3
                HeaderG = glSeasonW.g_PitchHeaderS
                FieldG = glSeasonW.g_PitchFieldingS
                MainG = glSeasonW.g_PitchMainS
                statsG = glSeasonW.g_PitchStatsS
                ' As in the bordered case, the secondary card's declared Height, not its rendered
                ' height, sets Shift.
                Shift = glSeasonW.bdr_PitchCardS.Height / 19
                glSeasonW.bdr_PitchCardS.Background = New SolidColorBrush(Colors.White)
                If fRAFTS Then glSeasonW.bdr_PitchCardS.Background = New SolidColorBrush(Colors.Gold)
                glSeasonW.bdr_PitchCardS.Background.Opacity = 1
            ' Case 4 assigns nothing, so drawing goes to the grids created in the declarations.
            Case 4
        End Select

        fSize = GetFontSize(11, False)
        ' Each digit string has one digit per column, matching the column counts 13, 2, 7 and 11
        ' passed with it. SetGrid receives the row count and Shift with it.
        SetGrid(FieldG, 2, 13, Shift, "3313162131413")
        SetGrid(HeaderG, 2, 2, Shift, "91")
        SetGrid(statsG, 2, 7, Shift, "2233323")
        SetGrid(MainG, 13, 11, Shift, "23666642422")
        ' Row 7 shrinks to two units. It is left empty and forms a thin gap between chart rows 1
        ' to 6 and the line drawn in row 8.
        MainG.RowDefinitions(7).Height = New GridLength(2)
        ' Clearing matters because the same grids are redrawn on every call; without it, old cells
        ' would stack under new ones.
        HeaderG.Children.Clear()
        FieldG.Children.Clear()
        MainG.Children.Clear()
        statsG.Children.Clear()

        Dim tPlayer As New c_PitchersDB
        tPlayer = glPitchersDB(sPID)
        ' For the player cards screen the passed pitcher replaces the database copy, so a caller
        ' using iWhich 5 must supply one.
        If iWhich = 5 Then tPlayer = pitcher

        ' A nonzero RRLL tints chart rows 1 to 3 across grid columns 2 to 9: pink when RRLL is 1,
        ' light blue otherwise, at 40 percent opacity. It is added first so the cells added later
        ' draw over it.
        If tPlayer.RRLL > 0 Then                                           'background
            nc = New Border
            If tPlayer.RRLL = 1 Then
                nc.Background = Brushes.LightPink
            Else
                nc.Background = Brushes.LightBlue
            End If
            nc.VerticalAlignment = VerticalAlignment.Stretch
            nc.HorizontalAlignment = HorizontalAlignment.Stretch
            MainG.Children.Add(nc)
            Grid.SetRow(nc, 1)
            Grid.SetColumn(nc, 2)
            Grid.SetColumnSpan(nc, 8)
            Grid.SetRowSpan(nc, 3)
            nc.Opacity = 0.4
        End If

        '--NAME
        '----------------------------------------------------------------------------
        tmpY = Trim(tPlayer.cName) & " " & Trim(UCase(tPlayer.sName))
        ' The name line is cName followed by sName in capitals, spanning the wide first header
        ' column.
        AddTB(HeaderG, tmpY, fSize + 4, 0, 0, fClr, "LB", 1, 1, 1, 0, "", False)

        '--TEAM
        '----------------------------------------------------------------------------
        If iWhich = 5 Then
            ' A Year of 0 shows the bare team name. Otherwise a year prefixes the name, taken from
            ' the pitcher when bRaft is set and from the team when it is not.
            If mTeam.Year = 0 Then
                tmpY = UCase(Trim(mTeam.Name))
            Else
                If tPlayer.bRaft = True Then
                    tmpY = Format(tPlayer.Year, "") & " " & UCase(Trim(mTeam.Name))
                Else
                    tmpY = Format(mTeam.Year, "") & " " & UCase(Trim(mTeam.Name))
                End If
            End If
        Else
            ' Team 0 prints UNATTACHED instead of indexing glTeamsDB.
            If tPlayer.Team = 0 Then
                tmpY = "UNATTACHED"
            Else
                If glTeamsDB(tPlayer.Team).Year = 0 Then
                    tmpY = UCase(Trim(glTeamsDB(tPlayer.Team).Name))
                Else
                    If tPlayer.bRaft = True Then
                        tmpY = Format(tPlayer.Year, "") & " " & UCase(Trim(glTeamsDB(tPlayer.Team).Name))
                    Else
                        tmpY = Format(glTeamsDB(tPlayer.Team).Year, "") & " " & UCase(Trim(glTeamsDB(tPlayer.Team).Name))
                    End If
                End If
            End If
        End If
        AddTB(HeaderG, tmpY, fSize, 1, 0, fClr, "LB", 1, 1, 2, 0, "", False)

        '--BATS THROWS
        '----------------------------------------------------------------------------
        If tPlayer.Switch Then
            AddTB(HeaderG, "B", fSize + 8, 0, 1, fClr, "CB", 2, 1, 1, 0, "", False)
        Else
            Select Case tPlayer.Throws
                Case 1
                    AddTB(HeaderG, "R", fSize + 8, 0, 1, RCClr, "CB", 2, 1, 1, 0, "", False)
                Case 2
                    AddTB(HeaderG, "L", fSize + 8, 0, 1, LHClr, "CB", 2, 1, 1, 0, "", False)
            End Select
        End If

        '--FIELDING HOLD WP
        '-----------------------------------------------------------------------------------------------------
        AddTB(FieldG, "DEFENSE", fSize, 0, 1, fClr, "CB", 1, 4, 2, 0, "", False)
        AddTB(FieldG, Format(tPlayer.Fielding.Def, ""), fSize, 1, 1, fClr, "R", 1, 1, 4, 0, "", False)
        ' The FError value sits beside the defense rating in type four sizes smaller.
        AddTB(FieldG, Format(tPlayer.Fielding.FError, ""), fSize - 4, 1, 3, fClr, "LT", 1, 1, 4, 0, "", False)

        AddTB(FieldG, "HOLD", fSize, 0, 5, fClr, "RB", 1, 1, 2, 0, "", False)
        AddTB(FieldG, "WP", fSize, 1, 5, fClr, "RB", 1, 1, 2, 0, "", False)
        AddTB(FieldG, Format(tPlayer.Hold, ""), fSize, 0, 6, fClr, "C", 1, 1, 4, 0, "", False)
        AddTB(FieldG, Format(tPlayer.wp, ""), fSize, 1, 6, fClr, "C", 1, 1, 4, 0, "", False)

        ' The start rating prints as S plus its number at column 8, and StartBonus is added at
        ' column 9 only when positive. Relief does the same at columns 10 and 11, and BF sits
        ' below at column 8.
        If tPlayer.Start > 0 Then
            S = "S"
            S = S & Format(tPlayer.Start, "")
            AddTB(FieldG, S, fSize, 0, 8, fClr, "C", 1, 1, 4, 0, "", False)
            If tPlayer.StartBonus > 0 Then
                S = Format(tPlayer.StartBonus, "")
                AddTB(FieldG, S, fSize - 2, 0, 9, fClr, "RT", 1, 1, 4, 0, "", False)
            End If
        End If

        If tPlayer.BF > 0 Then
            S = Format(tPlayer.BF, "")
            useS = "R"
            ' With the EH option on, an EH of 1 to 3 changes BF's alignment code from "R" to "C"
            ' plus that digit, e.g. EH 2 gives "C2". Other EH values keep "R".
            If glSeasonOptions.EH Then
                Select Case tPlayer.EH
                    Case 1, 2, 3 : useS = "C" & Format(tPlayer.EH, "")
                End Select
            End If
            AddTB(FieldG, S, fSize, 1, 8, fClr, useS, 1, 1, 4, 0, "", False)
        End If

        If tPlayer.Relief > 0 Then
            S = "R"
            S = S & Format(tPlayer.Relief, "")
            AddTB(FieldG, S, fSize, 0, 10, fClr, "C", 1, 1, 4, 0, "", False)
            If tPlayer.ReliefBonus > 0 Then
                S = Format(tPlayer.ReliefBonus, "")
                AddTB(FieldG, S, fSize - 2, 0, 11, fClr, "LT", 1, 1, 4, 0, "", False)
            End If
        End If

        ' BFBoost is shown beside BF only while the EH option is on and the boost is positive.
        If glSeasonOptions.EH = True Then
            If tPlayer.BFBoost > 0 Then
                S = Format(tPlayer.BFBoost, "")
                AddTB(FieldG, S, fSize - 2, 1, 9, fClr, "RT", 1, 1, 4, 0, "", False)
            End If
        End If

        '----CHART
        '----------------------------------------------------------------------------------------------------------
        For i As Integer = 1 To 6
            ' "234568" maps result column i to grid column 2, 3, 4, 5, 6 or 8. The span 1 - CInt(i
            ' > 4) is 2 for i of 5 and 6, because CInt(True) is -1. Those two columns each get a
            ' text cell and a points cell, so the chart fills grid columns 2 to 9.
            AddTB(MainG, Format(i), fSize, 0, Val(Mid("234568", i, 1)), RCClr, "CB", 1, 1 - CInt(i > 4), 4, 0, "", False)
        Next
        For i As Integer = 1 To 6
            Dim tLHCard As String = Format(i)
            Dim useR As Integer = 1
            Dim useC As Integer = 1
            ' With RRLL set, row labels move to column 0, span two columns, and read 1-2, 3-4 and
            ' 5-6 for rows 1 to 3 and again for rows 4 to 6. Otherwise each row shows its own
            ' number in column 1.
            If tPlayer.RRLL > 0 Then
                useR = 0 : useC = 2
                Select Case i
                    Case 1, 4 : tLHCard = "1-2"
                    Case 2, 5 : tLHCard = "3-4"
                    Case 3, 6 : tLHCard = "5-6"
                End Select
            End If
            AddTB(MainG, tLHCard, fSize, i, useR, LHClr, "CB", 1, useC, 4, 0, "", False)
        Next

        '----MAIN
        '----------------------------------------------------------------------------------------------------------
        For i2 As Integer = 1 To 6
            For j As Integer = 1 To 6
                Dim useBColor As Color = Colors.Transparent
                ' Each cell starts from Matrix(i2, j). TempC holds the text that will be drawn,
                ' and Points holds the optional value from Matrix1.
                S = Format(tPlayer.Matrix(i2, j), "")
                Dim useFColor As Color = fClr
                TempC = S : Points = ""
                If j = 4 Then
                    ' Column-4 entries other than c6 (compared trimmed and lower-cased) get the
                    ' highlight background with black text. The highlight is WhiteSmoke on
                    ' transparent cards.
                    If Trim(LCase(S)) <> "c6" Then
                        useBColor = Colors.LightBlue
                        If glUserOptions.TransparentCards Then useBColor = Colors.WhiteSmoke
                        useFColor = Colors.Black
                    End If
                End If

                If j = 6 Then
                    tmpY = Trim(LCase(S))
                    Select Case tmpY
                        ' In column 6 only the four infield codes get the highlight. Under
                        ' RerollFielders they print as f.
                        Case "1b", "2b", "3b", "ss"
                            useBColor = Colors.LightBlue
                            If glUserOptions.TransparentCards Then useBColor = Colors.WhiteSmoke
                            useFColor = Colors.Black
                            If glSeasonOptions.RerollFielders Then TempC = "f"
                        Case Else
                    End Select
                End If

                If j = 4 Then
                    If Trim(LCase(S)) <> "c6" Then
                        ' Non-c6 column-4 cells are replaced by a fielder code chosen by row. The
                        ' code is the two characters at 1 + (i2 - 1) * 2, giving 1b, 2b, 3b, ss,
                        ' ss, 2b for rows 1 to 6; row 5 reads characters 9 and 10.
                        S = Mid("1b2b3bssss2b", 1 + ((i2 - 1) * 2), 2)
                        TempC = S
                        If glSeasonOptions.RerollFielders Then TempC = "f"
                        ' Under the F flag only one row keeps text: the row equal to Dice(3), and
                        ' only when the current play is in column 4 and has a fielder. That row
                        ' shows the fielder's defense from fGetFielderDef, and the other rows go
                        ' blank.
                        If fErr = True Then
                            If i2 = glGame(glData.RTSGame).Dice.Dice(3) And glGame(glData.RTSGame).ThisPBP.Column = 4 And glGame(glData.RTSGame).ThisPBP.Fielder(1) > 0 Then
                                TempC = Format(fGetFielderDef(glGame(glData.RTSGame).ThisPBP.Fielder(1)), "")
                            Else
                                TempC = ""
                            End If
                        End If
                    End If
                Else
                    ' Outside column 4, a Matrix1 entry other than "0" becomes the cell's points.
                    ' Rows 1 to 5 skip this while the T flag is set.
                    If Not (fMar And i2 < 6) Then
                        If tPlayer.Matrix1(i2, j) <> "0" Then
                            S = tPlayer.Matrix1(i2, j)
                            Points = S
                        End If
                    End If
                End If

                If fMar And i2 <> 0 Then
                    TempC = "" : Points = ""
                End If

                ' Columns named in sList print nothing, though their borders are still drawn.
                If InStr(sList, j) > 0 Then
                    TempC = "" : Points = ""
                End If

                If iWhich = 1 Then
                    ' On the in-game card, when the game's ReliefPitcherOption names this column
                    ' and NoRP is off, only one row keeps its text. That row is 3 in column 6 when
                    ' fISPitcherGBFB is true, and 1 otherwise.
                    If glGame(glData.RTSGame).ReliefPitcherOption = j And glData.NoRP = False Then
                        If fISPitcherGBFB() = True And j = 6 Then
                            If i2 <> 3 Then TempC = "" : Points = "" 'clears the other pitcher
                        Else
                            If i2 > 1 Then TempC = "" : Points = "" 'clears the other pitcher
                        End If
                    End If
                End If

                ' The emphasis flag is reset for every cell and never set in column 4. RRLL cards
                ' mark rows 2 and 5, and GBFB 0 marks row 4. Otherwise the digit of TempS1 at
                ' position j names the row, and 0 or a non-digit falls back to row 4. Example:
                ' TempS1 "352" with j of 2 marks row 5.
                fRAFTS = False
                If j <> 4 Then
                    If tPlayer.RRLL > 0 Then
                        If i2 = 2 Or i2 = 5 Then fRAFTS = True
                    Else
                        If tPlayer.GBFB = 0 Then
                            If i2 = 4 Then fRAFTS = True
                        Else
                            tmpY = Mid(tPlayer.TempS1, j, 1)
                            Dim fColumn As Integer = Val(tmpY)
                            If i2 = fColumn Then
                                fRAFTS = True
                            Else
                                If fColumn = 0 Then If i2 = 4 Then fRAFTS = True
                            End If
                        End If
                    End If
                End If
                ' The flag travels as a trailing "B" on the alignment code given to AddTB.
                TempCL = "" : If fRAFTS Then TempCL = "B"
                ' The Note B flag greys the text of every chart cell.
                If fRan Then useFColor = Colors.LightGray
                ' Every chart cell gets a light grey 0.25 border that carries the chosen
                ' background color.
                AddBorder(MainG, i2, Val(Mid("234568", j, 1)), Colors.LightGray, useBColor, 1, 1 - CInt(j > 4), 0.25, "")
                If j = 5 Or j = 6 Then
                    AddTB(MainG, TempC, fSize, i2, Val(Mid("234568", j, 1)), useFColor, "R" & TempCL, 1, 1, 4, 0, "", False)
                    ' Numeric nonzero points are drawn two sizes smaller with code LT in the next
                    ' grid column. Empty or zero points keep full size with code L.
                    If Val(Points) <> 0 Then
                        AddTB(MainG, Points, fSize - 2, i2, Val(Mid("234568", j, 1)) + 1, useFColor, "LT" & TempCL, 1, 1, 4, 0, "", False)
                    Else
                        AddTB(MainG, Points, fSize, i2, Val(Mid("234568", j, 1)) + 1, useFColor, "L" & TempCL, 1, 1, 4, 0, "", False)
                    End If
                Else
                    ' Columns 1 to 4 join text and points in one centered cell at grid column j +
                    ' 1, the same place the "234568" mapping gives for those columns.
                    S = Trim(TempC) & Trim(Points)
                    AddTB(MainG, S, fSize, i2, j + 1, useFColor, "C" & TempCL, 1, 1, 4, 0, "", False)
                End If
            Next
        Next
        ' A full-weight outline goes around the six-row, eight-column chart block that starts at
        ' row 1, column 2.
        AddBorder(MainG, 1, 2, fClr, Colors.Transparent, 6, 8, 1, "")         'box draw
        AddTB(MainG, "B", fSize, 8, 1, LHClr, "CB", 1, 1, 2, 0, "", False)

        ' Row 8 is built from row 0 of Matrix and Matrix1 and labeled B in column 1. Its column 4
        ' shows f, or the current fielder's defense when the F and T flags are both set. Column 4
        ' never carries points here.
        For i As Integer = 1 To 6                                           'PBP
            If i = 4 Then
                TempCL = "f"
                If Note <> "N" Then
                    If fErr And fMar And glGame(glData.RTSGame).ThisPBP.Fielder(1) > 0 Then
                        TempCL = Format(fGetFielderDef(glGame(glData.RTSGame).ThisPBP.Fielder(1)), "")
                    End If
                End If
            Else
                S = Format(tPlayer.Matrix(0, i), "")
                TempCL = S
            End If
            Points = ""
            If tPlayer.Matrix1(0, i) <> "0" Then
                S = tPlayer.Matrix1(0, i)
                Points = S
            End If
            If i = 4 Then Points = ""

            ' Row-8 cells use the full text color for their borders, unlike the grey chart cells
            ' above.
            AddBorder(MainG, 8, Val(Mid("234568", i, 1)), fClr, Colors.Transparent, 1, 1 - CInt(i > 4), 0.25, "")
            If i = 5 Or i = 6 Then
                AddTB(MainG, TempCL, fSize, 8, Val(Mid("234568", i, 1)), fClr, "R", 1, 1, 4, 0, "", False)
                AddTB(MainG, Points, fSize, 8, Val(Mid("234568", i, 1)) + 1, fClr, "L", 1, 1, 4, 0, "", False)
            Else
                S = Trim(TempCL) & Trim(Points)
                AddTB(MainG, S, fSize, 8, i + 1, fClr, "C", 1, 1, 4, 0, "", False)
            End If
        Next
        ' The outline for row 8 spans the same eight grid columns as the chart outline.
        AddBorder(MainG, 8, 2, fClr, Colors.Transparent, 1, 8, 1, "")         'box draw

        ' Row 9 lists age (a dash for 0), the batting hand R, L or B followed by BCard, Bunt in
        ' smaller type, Speed and Steal joined, and Jump in smaller type.
        AddTB(MainG, "AGE", fSize - 1, 9, 2, fClr, "LB", 1, 1, 2, 0, "", False)
        If tPlayer.Age = 0 Then S = "-" Else S = Format(tPlayer.Age, "")
        AddTB(MainG, S, fSize - 1, 9, 3, fClr, "C", 1, 1, 4, 0, "", False)

        AddTB(MainG, "BATS ", fSize - 1, 9, 4, fClr, "RB", 1, 2, 2, 0, "", False)
        Select Case tPlayer.BatHand
            Case 1 : S = "R" & Format(tPlayer.BCard, "")
            Case 2 : S = "L" & Format(tPlayer.BCard, "")
            Case 3 : S = "B" & Format(tPlayer.BCard, "")
        End Select
        AddTB(MainG, S, fSize - 1, 9, 6, fClr, "C", 1, 1, 4, 0, "", False)

        AddTB(MainG, Format(tPlayer.Bunt, ""), fSize - 2, 9, 7, fClr, "LT", 1, 1, 4, 0, "", False)

        S = Format(tPlayer.Speed, "") & Format(tPlayer.Steal, "")
        AddTB(MainG, S, fSize - 1, 9, 8, fClr, "C", 1, 1, 4, 0, "", False)

        S = Format(tPlayer.Jump, "")
        AddTB(MainG, S, fSize - 2, 9, 9, fClr, "LT", 1, 1, 4, 0, "", False)

        ' Rows 11 and 12 show HR(i, 1) and HR(i, 2) below the digit row 10, labeled A and B, using
        ' the chart's column mapping. For example, HR(5, 2) lands in row 12 at grid column 6,
        ' spanning two columns.
        For i As Integer = 1 To 6
            AddTB(MainG, Format(i), fSize, 10, Val(Mid("234568", i, 1)), fClr, "CB", 1, 1 - CInt(i > 4), 4, 0, "", False)
        Next

        For j As Integer = 1 To 2
            For i As Integer = 1 To 6
                AddBorder(MainG, 10 + j, Val(Mid("234568", i, 1)), Colors.LightGray, Colors.Transparent, 1, 1 - CInt(i > 4), 0.25, "")
                S = Format(tPlayer.HR(i, j), "")
                AddTB(MainG, S, fSize, 10 + j, Val(Mid("234568", i, 1)), fClr, "C", 1, 1 - CInt(i > 4), 4, 0, "", False)
            Next
        Next
        ' The outline covers both H/R rows, 11 and 12, across columns 2 to 9.
        AddBorder(MainG, 11, 2, fClr, Colors.Transparent, 2, 8, 1, "")         'box draw

        AddTB(MainG, "H/R", fSize, 10, 0, fClr, "RB", 1, 2, 2, 0, "", False)
        AddTB(MainG, "A", fSize, 11, 1, fClr, "CB", 1, 1, 2, 0, "", False)
        AddTB(MainG, "B", fSize, 12, 1, fClr, "CB", 1, 1, 2, 0, "", False)

        '=========================================================================================================
        '--STATS
        '=========================================================================================================
        If glUserOptions.ReplayOnCards Then
            Dim pPsnID As Integer = glPitchersDB(tPlayer.id).UID
            Dim pID As Integer = glUIDDB(pPsnID).PitchID
            Dim GStats As New c_PitchStats, IsStarter As Boolean = False
            ' Only the in-game card looks for a game line. It scans entries 1 through Count - 1 of
            ' the opposing team's PitchStats and matches them by roster UID. A match at entry 1
            ' marks the starter.
            If iWhich = 1 Then 'determine if pitcher is starter for game
                For i As Integer = 1 To glGA(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).PitchStats.Count - 1
                    Dim pID2 As Integer = glGA(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).PitchStats(i).id
                    If glGame(glData.RTSGame).glTeam(1 - glGame(glData.RTSGame).Bat).PitchRoster(pID2).UID = tPlayer.UID Then
                        GStats = glGA(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).PitchStats(i)
                        If i = 1 Then IsStarter = True
                        Exit For
                    End If
                Next
            End If
            For i As Integer = 1 To 7
                Dim Temp2 As String = "GS*GR*IP*ERA*W-L*S*WHP"
                Dim tmpS() As String = Split(Temp2, "*")
                AddTB(statsG, tmpS(i - 1), fSize, 0, i - 1, RCClr, "C", 1, 1, 4, 0, "", False)
                Dim W1 As Single = 0, W2 As Single = 0
                Select Case i
                    ' The game adds one start or one relief outing depending on IsStarter. GR
                    ' subtracts Data(6), the same count GS uses, from Data(5).
                    Case 1 : If GStats.id > 0 Then If IsStarter Then W1 = 1
                        If pID > 0 Then W1 = W1 + glPStatsP(pID).Data(6, 0, 0)
                        tmpY = Format(W1, "")
                    Case 2 : If GStats.id > 0 Then If IsStarter = False Then W1 = 1
                        If pID > 0 Then W1 = W1 + glPStatsP(pID).Data(5, 0, 0) - glPStatsP(pID).Data(6, 0, 0)
                        tmpY = Format(W1, "")
                    ' Innings are held as outs. Whole innings are Int(outs / 3) and any remainder
                    ' follows a dot, so 20 outs shows 6.2.
                    Case 3 : W1 = GStats.IP(0)
                        If pID > 0 Then W1 = W1 + glPStatsP(pID).Data(11, 0, 0)
                        tmpY = Format(Int(W1 / 3), "")
                        If W1 Mod 3 > 0 Then tmpY = tmpY & "." & Format(W1 Mod 3, "")
                    Case 4 : W1 = GStats.IP(0) : If pID > 0 Then W1 = W1 + glPStatsP(pID).Data(11, 0, 0)
                        W2 = GStats.eR(0) : If pID > 0 Then W2 = W2 + glPStatsP(pID).Data(14, 0, 0)
                        ' ERA is earned runs times nine divided by outs / 3. For example, 7 earned
                        ' runs over 60 outs gives 63 / 20 = 3.15. The division is skipped when
                        ' there are no outs.
                        If W1 > 0 Then tmpY = Format(((W2 * 9) / (W1 / 3)), "#0.00")
                    Case 5 : W1 = glPStatsP(pID).Data(3, 0, 0) : W2 = glPStatsP(pID).Data(4, 0, 0)
                        tmpY = Format(W1, "") & "-" & Format(W2, "")
                    Case 6 : W1 = 0 : If pID > 0 Then W1 = W1 + glPStatsP(pID).Data(10, 0, 0)
                        tmpY = Format(W1, "")
                    Case 7 : W1 = GStats.IP(0) : If pID > 0 Then W1 = W1 + glPStatsP(pID).Data(11, 0, 0)
                        W2 = GStats.Hits(0, 0) + GStats.BB(0) : If pID > 0 Then W2 = W2 + glPStatsP(pID).Data(12, 0, 0) + glPStatsP(pID).Data(16, 0, 0)
                        ' WHP is hits plus BB divided by outs / 3. For example, 25 over 60 outs
                        ' gives 1.25.
                        If W1 > 0 Then tmpY = Format(((W2) / (W1 / 3)), "#0.00")
                End Select
                AddTB(statsG, tmpY, fSize, 1, i - 1, fClr, "C", 1, 1, 5, 0, "", False)
            Next
        Else
            For i As Integer = 1 To 7
                Dim Temp2 As String = "GS*GR*IP*ERA*W-L*S*WHP"
                Dim tmpS() As String = Split(Temp2, "*")
                AddTB(statsG, tmpS(i - 1), fSize, 0, i - 1, RCClr, "C", 1, 1, 4, 0, "", False)
                ' A Real_T(38) of 1 selects Real_T for all seven figures, and any other value uses
                ' Real_S. Both arrays use the same indexes: 4 for GS, 3 less 4 for GR, 8 for outs,
                ' 1 and 2 for W-L, and 7 for S.
                If tPlayer.Stats.Real_T(38) = 1 Then
                    Select Case i
                        Case 1 : tmpY = Format(tPlayer.Stats.Real_T(4), "")
                        Case 2 : tmpY = Format(tPlayer.Stats.Real_T(3) - tPlayer.Stats.Real_T(4), "")
                        Case 3 : tmpY = Format(Int(tPlayer.Stats.Real_T(8) / 3), "")
                            If tPlayer.Stats.Real_T(8) Mod 3 > 0 Then
                                tmpY = tmpY & "." & Format(tPlayer.Stats.Real_T(8) Mod 3, "0")
                            End If
                        Case 4 : tmpY = Format(fGetERAT(tPlayer.Stats), "#0.00")
                        Case 5 : tmpY = Format(Format(tPlayer.Stats.Real_T(1), "") & "-" & Format((tPlayer.Stats.Real_T(2)), ""), "")
                        Case 6 : tmpY = Format(tPlayer.Stats.Real_T(7), "")
                        Case 7 : tmpY = Format(fGetWHIPT(tPlayer.Stats), "#0.00")
                    End Select
                Else
                    Select Case i
                        Case 1 : tmpY = Format(tPlayer.Stats.Real_S(4), "")
                        Case 2 : tmpY = Format(tPlayer.Stats.Real_S(3) - tPlayer.Stats.Real_S(4), "")
                        Case 3 : tmpY = Format(Int(tPlayer.Stats.Real_S(8) / 3), "")
                            If tPlayer.Stats.Real_S(8) Mod 3 > 0 Then
                                tmpY = tmpY & "." & Format(tPlayer.Stats.Real_S(8) Mod 3, "0")
                            End If
                        Case 4 : tmpY = Format(fGetERAS(tPlayer.Stats), "#0.00")
                        Case 5 : tmpY = Format(Format(tPlayer.Stats.Real_S(1), "") & "-" & Format((tPlayer.Stats.Real_S(2)), ""), "")
                        Case 6 : tmpY = Format(tPlayer.Stats.Real_S(7), "")
                        Case 7 : tmpY = Format(fGetWHIPS(tPlayer.Stats), "#0.00")
                    End Select
                End If
                ' Labels go in stats row 0 and values in row 1, one column per figure in the order
                ' of the Temp2 list.
                AddTB(statsG, tmpY, fSize, 1, i - 1, fClr, "C", 1, 1, 5, 0, "", False)
            Next
        End If
        ' The flag is reset whatever iWhich was. The in-game card is then tagged "0:P:" plus sPID,
        ' e.g. "0:P:42" for sPID 42, and its clicks go to Display_GamePC.GamePlayerCard.
        glData.ShowingCard = False
        If iWhich = 1 Then
            glSeasonW.bdr_PitchCard.Tag = "0:" & "P:" & Format(sPID, "")
            AddHandler glSeasonW.bdr_PitchCard.MouseDown, AddressOf Display_GamePC.GamePlayerCard
            Try
                ' Any exception from the tooltip line is swallowed, so it cannot stop the card
                ' from finishing.
                If glUserOptions.ToolTips Then glSeasonW.bdr_PitchCard.ToolTip = GetToolTip("Left-Click", "View player bio card", "", "")
            Catch
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Draws the tall layout. iWhich 1 targets the main in-game card, 2 the passed border with the
    ''' same StackPanel layout as the wide card, and 3 the secondary card. Other values draw into
    ''' unattached grids with zero Shift. This routine always reads glPitchersDB(sPID) and adds no
    ''' click handler.
    ''' </summary>
    Public Sub ShowTallPitchCard(ByRef iWhich As Integer, ByVal sPID As Integer, Optional ByVal Note As String = "", Optional ByRef border As Border = Nothing, Optional ByVal pStatsID As Integer = 0)
        '2 - game text focused player
        '1 - season game focus player
        '3 - season game secondary
        If iWhich = 1 Then If glGame(glData.RTSGame).Auto Then Exit Sub

        Dim tmpY As String, fSize As Double, Shift As Single
        Dim i As Integer, ColIndex As Integer
        Dim TempC As String = "", TempCL As String = ""
        ' These are the same letter flags as the wide card, but here the B flag also forces fMar
        ' on.
        Dim fMar As Boolean = InStr(Note, "T") > 0, fErr As Boolean = InStr(Note, "F") > 0, fRan As Boolean = InStr(Note, "B") > 0
        If fRan Then fMar = True
        Dim HeaderG As New Grid, FieldG As New Grid, MainG As New Grid, statsG As New Grid
        Dim fClr As Color = Colors.Black, RCClr As Color = Colors.Red, LHClr As Color = Colors.Blue, rClr As Color = Colors.Purple
        Dim S As String = ""
        Dim sList As String = "", useS As String = ""

        glSeasonW.bdr_PitchCard.Visibility = Visibility.Visible
        Dim fRAFTS As Boolean = False
        If glUserOptions.RAFTColor Then fRAFTS = glPitchersDB(sPID).bRaft

        Select Case iWhich
            Case 1
                ' ColIndex becomes 1 when the opposing side's PitcherUp exceeds 1, which shows the
                ' relief rating instead of the start rating in the S-R cell. The variable is
                ' reused later for other selections.
                If glGame(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).PitcherUp > 1 Then ColIndex = 1

                Dim PIndex As Integer = 1 - glGame(glData.RTSGame).Bat
                If pStatsID > 0 Then sList = glGA(glData.RTSGame).Team(PIndex).PitchStats(pStatsID).MoundTroubleString

                glData.ShowingCard = True
                HeaderG = glSeasonW.g_PitchHeader
                FieldG = glSeasonW.g_PitchFielding
                MainG = glSeasonW.g_PitchMain
                statsG = glSeasonW.g_PitchStats
                ' The main card divides by 23 here, so 460 units high gives a Shift of 20. The
                ' other targets still divide their declared Height by 19.
                Shift = glSeasonW.bdr_PitchCard.ActualHeight / 23

                glSeasonW.bdr_PitchCard.Background = New SolidColorBrush(Colors.White)
                If fRAFTS Then glSeasonW.bdr_PitchCard.Background = New SolidColorBrush(Colors.Gold)
                glSeasonW.bdr_PitchCard.Background.Opacity = 1

                If glUserOptions.TransparentCards Then   'TRANSPARENT CARDS
                    glSeasonW.bdr_PitchCard.Background = New SolidColorBrush(Colors.Black)
                    ' Unlike the wide card, transparency here always uses CardOpacity and consults
                    ' no park picture.
                    glSeasonW.bdr_PitchCard.Background.Opacity = glUserOptions.CardOpacity
                    fClr = Colors.White : RCClr = Colors.White : LHClr = Colors.White : rClr = Colors.White
                End If
            Case 2
                Dim tBorderG As Grid = border.Child
                Dim tBorderS As StackPanel = tBorderG.Children(0)
                HeaderG = tBorderS.Children(0)
                FieldG = tBorderS.Children(1)
                MainG = tBorderS.Children(2)
                statsG = tBorderS.Children(3)
                Shift = border.Height / 19
                'Populate border
                '=============================
                border.Background = New SolidColorBrush(Colors.White)
                If fRAFTS Then border.Background = New SolidColorBrush(Colors.Gold)
            Case 3
                HeaderG = glSeasonW.g_PitchHeaderS
                FieldG = glSeasonW.g_PitchFieldingS
                MainG = glSeasonW.g_PitchMainS
                statsG = glSeasonW.g_PitchStatsS
                Shift = glSeasonW.bdr_PitchCardS.Height / 19
                glSeasonW.bdr_PitchCardS.Background = New SolidColorBrush(Colors.White)
                If fRAFTS Then glSeasonW.bdr_PitchCardS.Background = New SolidColorBrush(Colors.Gold)
                glSeasonW.bdr_PitchCardS.Background.Opacity = 1
        End Select

        fSize = GetFontSize(11, False)
        ' HeaderG holds the first pair of charts and statsG the second, both on the wide chart's
        ' 11-column string. MainG holds the team line and statistics, and FieldG the ratings.
        SetGrid(HeaderG, 7, 11, Shift, "23666642422")
        SetGrid(FieldG, 4, 9, Shift, "131123111")
        SetGrid(MainG, 6, 7, Shift, "1111111")
        SetGrid(statsG, 6, 11, Shift, "23666642422")
        ' Rows 3 and 6 of HeaderG, rows 0, 2 and 5 of MainG, and row 2 of statsG become
        ' half-height spacers.
        HeaderG.RowDefinitions(3).Height = New GridLength(Shift / 2)
        HeaderG.RowDefinitions(6).Height = New GridLength(Shift / 2)
        MainG.RowDefinitions(0).Height = New GridLength(Shift / 2)
        MainG.RowDefinitions(2).Height = New GridLength(Shift / 2)
        MainG.RowDefinitions(5).Height = New GridLength(Shift / 2)
        statsG.RowDefinitions(2).Height = New GridLength(Shift / 2)

        'make name and card header rows a little taller
        HeaderG.RowDefinitions(2).Height = New GridLength(Shift + (Shift / 8 * 3))
        ' The taller rows get Shift plus three eighths of it, e.g. 20 becomes 27.5. These are the
        ' chart value rows: 2 and 5 in HeaderG, 1 and 4 in statsG.
        HeaderG.RowDefinitions(5).Height = New GridLength(Shift + (Shift / 8 * 3))
        statsG.RowDefinitions(1).Height = New GridLength(Shift + (Shift / 8 * 3))
        statsG.RowDefinitions(4).Height = New GridLength(Shift + (Shift / 8 * 3))

        HeaderG.Children.Clear()
        FieldG.Children.Clear()
        MainG.Children.Clear()
        statsG.Children.Clear()

        Dim tPlayer As New c_PitchersDB
        tPlayer = glPitchersDB(sPID)

        Dim tCardM(6, 1), tCardMM(6, 1) As String
        For i = 1 To 6       'Area type cards
            tCardM(i, 0) = tPlayer.Matrix(4, i)
            tCardMM(i, 0) = tPlayer.Matrix1(4, i)
        Next

        If tPlayer.RRLL > 0 Or tPlayer.GBFB > 0 Then     'Regular cards
            For i = 1 To 6
                tCardM(i, 0) = tPlayer.Matrix(i, 0)
                tCardMM(i, 0) = tPlayer.Matrix1(i, 0)
            Next
        End If

        For i = 1 To 6       'Top row
            tCardM(i, 1) = tPlayer.Matrix(0, i)
            tCardMM(i, 1) = tPlayer.Matrix1(0, i)
        Next

        '---- Header
        '---------------------
        '----NAME
        '--------------------
        tmpY = Trim(tPlayer.cName) & " " & Trim(UCase(tPlayer.sName))
        ' The name spans six header columns. The hand letter goes in column 10 of the same row.
        AddTB(HeaderG, tmpY, fSize + 4, 0, 0, fClr, "LB", 1, 6, 1, 0, "", False)

        '--TEAM
        If glTeamsDB(tPlayer.Team).Year = 0 Then
            tmpY = UCase(Trim(glTeamsDB(tPlayer.Team).Name))
        Else
            If tPlayer.bRaft Then
                tmpY = Format(tPlayer.Year, "") & " " & UCase(Trim(glTeamsDB(tPlayer.Team).Name))
            Else
                tmpY = Format(glTeamsDB(tPlayer.Team).Year, "") & " " & UCase(Trim(glTeamsDB(tPlayer.Team).Name))
            End If
        End If
        ' The team line goes in MainG row 1 across all seven columns, between two half-height
        ' spacers.
        AddTB(MainG, tmpY, fSize, 1, 0, fClr, "CB", 1, 7, 2, 0, "", False)

        If tPlayer.Switch Then
            AddTB(HeaderG, "B", fSize + 5, 0, 10, fClr, "CB", 1, 1, 1, 0, "", False)
        Else
            Select Case tPlayer.Throws
                Case 1
                    AddTB(HeaderG, "R", fSize + 5, 0, 10, RCClr, "CB", 1, 1, 1, 0, "", False)
                Case 2
                    AddTB(HeaderG, "L", fSize + 5, 0, 10, LHClr, "CB", 1, 1, 1, 0, "", False)
            End Select
        End If

        '--FIELDING HOLD WP
        '-----------------------------------------------------------------------------------------------------
        AddTB(FieldG, "DEF  ", fSize, 0, 5, fClr, "RB", 1, 1, 2, 0, "", False)
        AddTB(FieldG, "HOLD  ", fSize, 1, 5, fClr, "RB", 1, 1, 2, 0, "", False)
        AddTB(FieldG, "BATS  ", fSize, 2, 5, fClr, "RB", 1, 1, 2, 0, "", False)
        AddTB(FieldG, "SPEED  ", fSize, 3, 5, fClr, "RB", 1, 1, 2, 0, "", False)

        AddTB(FieldG, Format(tPlayer.Fielding.Def, ""), fSize, 0, 6, fClr, "R", 1, 1, 4, 0, "", False)
        AddTB(FieldG, Format(tPlayer.Fielding.FError, ""), fSize - 4, 0, 7, fClr, "CT", 1, 1, 4, 0, "", False)
        AddTB(FieldG, Format(tPlayer.Hold, ""), fSize, 1, 6, fClr, "R", 1, 1, 4, 0, "", False)
        AddTB(FieldG, Format(tPlayer.wp, ""), fSize, 2, 2, fClr, "R", 1, 1, 4, 0, "", False)

        AddTB(FieldG, "S-R  ", fSize, 0, 1, fClr, "RB", 1, 1, 4, 0, "", False)
        AddTB(FieldG, "BF  ", fSize, 1, 1, fClr, "RB", 1, 1, 4, 0, "", False)
        AddTB(FieldG, "WP  ", fSize, 2, 1, fClr, "RB", 1, 1, 4, 0, "", False)
        AddTB(FieldG, "AGE  ", fSize, 3, 1, fClr, "RB", 1, 1, 4, 0, "", False)

        ' Start and relief share cell (0, 2). A ColIndex of 0 shows S plus Start and 1 shows R
        ' plus Relief, each with its positive bonus in column 3.
        If tPlayer.Start > 0 And ColIndex = 0 Then
            S = "S"
            S = S & Format(tPlayer.Start, "")
            AddTB(FieldG, S, fSize, 0, 2, fClr, "R", 1, 1, 4, 0, "", False)
            If tPlayer.StartBonus > 0 Then
                S = Format(tPlayer.StartBonus, "")
                AddTB(FieldG, S, fSize - 2, 0, 3, fClr, "CT", 1, 1, 4, 0, "", False)
            End If
        End If

        ' BF, its EH alignment rule and BFBoost match the wide card but sit in row 1, columns 2
        ' and 3.
        If tPlayer.BF > 0 Then
            S = Format(tPlayer.BF, "")
            useS = "R"
            If glSeasonOptions.EH Then
                Select Case tPlayer.EH
                    Case 1, 2, 3 : useS = "C" & Format(tPlayer.EH, "")
                End Select
            End If
            AddTB(FieldG, S, fSize, 1, 2, fClr, useS, 1, 1, 4, 0, "", False)
        End If

        If tPlayer.Relief > 0 And ColIndex = 1 Then
            S = "R"
            S = S & Format(tPlayer.Relief, "")
            AddTB(FieldG, S, fSize, 0, 2, fClr, "R", 1, 1, 4, 0, "", False)
            If tPlayer.ReliefBonus > 0 Then
                S = Format(tPlayer.ReliefBonus, "")
                AddTB(FieldG, S, fSize - 2, 0, 3, fClr, "CT", 1, 1, 4, 0, "", False)
            End If
        End If

        If glSeasonOptions.EH = True Then
            If tPlayer.BFBoost > 0 Then
                S = Format(tPlayer.BFBoost, "") : AddTB(FieldG, S, fSize - 2, 1, 3, fClr, "CT", 1, 1, 4, 0, "", False)
            End If
        End If

        If tPlayer.Age = 0 Then S = "-" Else S = Format(tPlayer.Age, "")
        AddTB(FieldG, S, fSize - 1, 3, 2, fClr, "C", 1, 1, 4, 0, "", False)
        Select Case tPlayer.BatHand
            Case 1 : S = "R" & Format(tPlayer.BCard, "")
            Case 2 : S = "L" & Format(tPlayer.BCard, "")
            Case 3 : S = "B" & Format(tPlayer.BCard, "")
        End Select
        AddTB(FieldG, S, fSize - 1, 2, 6, fClr, "R", 1, 1, 4, 0, "", False)
        AddTB(FieldG, Format(tPlayer.Bunt, ""), fSize - 2, 2, 7, fClr, "CT", 1, 1, 4, 0, "", False)
        S = Format(tPlayer.Speed, "") & Format(tPlayer.Steal, "")
        AddTB(FieldG, S, fSize - 1, 3, 6, fClr, "R", 1, 1, 4, 0, "", False)
        S = Format(tPlayer.Jump, "")
        AddTB(FieldG, S, fSize - 2, 3, 7, fClr, "CT", 1, 1, 4, 0, "", False)

        '----STATISTICS AREA
        '---------------------------------------------------------------------------------------------------------
        If glUserOptions.ReplayOnCards Then
            Dim pPsnID As Integer = glPitchersDB(tPlayer.id).UID
            Dim pID As Integer = glUIDDB(pPsnID).PitchID
            Dim GStats As New c_PitchStats, IsStarter As Boolean = False
            If iWhich = 1 Then 'determine if pitcher is starter for game
                For i = 1 To glGA(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).PitchStats.Count - 1
                    Dim pID2 As Integer = glGA(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).PitchStats(i).id
                    If glGame(glData.RTSGame).glTeam(1 - glGame(glData.RTSGame).Bat).PitchRoster(pID2).UID = tPlayer.UID Then
                        GStats = glGA(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).PitchStats(i)
                        If i = 1 Then IsStarter = True
                        Exit For
                    End If
                Next
            End If
            ' The same seven figures as the wide card are computed here, but placed in MainG rows
            ' 3 and 4.
            For i = 1 To 7
                Dim Temp2 As String = "GS*GR*IP*ERA*W-L*S*WHP"
                Dim tmpS() As String = Split(Temp2, "*")
                AddTB(MainG, tmpS(i - 1), fSize, 3, i - 1, RCClr, "C", 1, 1, 4, 0, "", False)
                Dim W1 As Single = 0, W2 As Single = 0
                Select Case i
                    Case 1 : If GStats.id > 0 Then If IsStarter Then W1 = 1
                        If pID > 0 Then W1 = W1 + glPStatsP(pID).Data(6, 0, 0)
                        tmpY = Format(W1, "")
                    Case 2 : If GStats.id > 0 Then If IsStarter = False Then W1 = 1
                        If pID > 0 Then W1 = W1 + glPStatsP(pID).Data(5, 0, 0) - glPStatsP(pID).Data(6, 0, 0)
                        tmpY = Format(W1, "")
                    Case 3 : W1 = GStats.IP(0)
                        If pID > 0 Then W1 = W1 + glPStatsP(pID).Data(11, 0, 0)
                        tmpY = Format(Int(W1 / 3), "")
                        If W1 Mod 3 > 0 Then tmpY = tmpY & "." & Format(W1 Mod 3, "")
                    Case 4 : W1 = GStats.IP(0) : If pID > 0 Then W1 = W1 + glPStatsP(pID).Data(11, 0, 0)
                        W2 = GStats.eR(0) : If pID > 0 Then W2 = W2 + glPStatsP(pID).Data(14, 0, 0)
                        If W1 > 0 Then tmpY = Format(((W2 * 9) / (W1 / 3)), "#0.00")
                    Case 5 : W1 = glPStatsP(pID).Data(3, 0, 0) : W2 = glPStatsP(pID).Data(4, 0, 0)
                        tmpY = Format(W1, "") & "-" & Format(W2, "")
                    Case 6 : W1 = 0 : If pID > 0 Then W1 = W1 + glPStatsP(pID).Data(10, 0, 0)
                        tmpY = Format(W1, "")
                    Case 7 : W1 = GStats.IP(0) : If pID > 0 Then W1 = W1 + glPStatsP(pID).Data(11, 0, 0)
                        W2 = GStats.Hits(0, 0) + GStats.BB(0) : If pID > 0 Then W2 = W2 + glPStatsP(pID).Data(12, 0, 0) + glPStatsP(pID).Data(16, 0, 0)
                        If W1 > 0 Then tmpY = Format(((W2) / (W1 / 3)), "#0.00")
                End Select
                AddTB(MainG, tmpY, fSize, 4, i - 1, fClr, "C", 1, 1, 5, 0, "", False)
            Next
        Else
            For i = 1 To 7
                Dim Temp2 As String = "GS*GR*IP*ERA*W-L*S*WHP"
                Dim tmpS() As String = Split(Temp2, "*")
                AddTB(MainG, tmpS(i - 1), fSize, 3, i - 1, RCClr, "C", 1, 1, 4, 0, "", False)
                If tPlayer.Stats.Real_T(38) = 1 Then
                    Select Case i
                        Case 1 : tmpY = Format(tPlayer.Stats.Real_T(4), "")
                        Case 2 : tmpY = Format(tPlayer.Stats.Real_T(3) - tPlayer.Stats.Real_T(4), "")
                        Case 3 : tmpY = Format(Int(tPlayer.Stats.Real_T(8) / 3), "")
                            If tPlayer.Stats.Real_T(8) Mod 3 > 0 Then
                                tmpY = tmpY & "." & Format(tPlayer.Stats.Real_T(8) Mod 3, "0")
                            End If
                        Case 4 : tmpY = Format(fGetERAT(tPlayer.Stats), "#0.00")
                        Case 5 : tmpY = Format(Format(tPlayer.Stats.Real_T(1), "") & "-" & Format((tPlayer.Stats.Real_T(2)), ""), "")
                        Case 6 : tmpY = Format(tPlayer.Stats.Real_T(7), "")
                        Case 7 : tmpY = Format(fGetWHIPT(tPlayer.Stats), "#0.00")
                    End Select
                Else
                    Select Case i
                        Case 1 : tmpY = Format(tPlayer.Stats.Real_S(4), "")
                        Case 2 : tmpY = Format(tPlayer.Stats.Real_S(3) - tPlayer.Stats.Real_S(4), "")
                        Case 3 : tmpY = Format(Int(tPlayer.Stats.Real_S(8) / 3), "")
                            If tPlayer.Stats.Real_S(8) Mod 3 > 0 Then
                                tmpY = tmpY & "." & Format(tPlayer.Stats.Real_S(8) Mod 3, "0")
                            End If
                        Case 4 : tmpY = Format(fGetERAS(tPlayer.Stats), "#0.00")
                        Case 5 : tmpY = Format(Format(tPlayer.Stats.Real_S(1), "") & "-" & Format((tPlayer.Stats.Real_S(2)), ""), "")
                        Case 6 : tmpY = Format(tPlayer.Stats.Real_S(7), "")
                        Case 7 : tmpY = Format(fGetWHIPS(tPlayer.Stats), "#0.00")
                    End Select
                End If
                AddTB(MainG, tmpY, fSize, 4, i - 1, fClr, "C", 1, 1, 5, 0, "", False)
            Next
        End If

        '-----Set Re-ups
        For iCol As Integer = 1 To 6
            ' Digits 1 to 6 in header row 1 use the "234568" column mapping, with columns 5 and 6
            ' spanning two.
            AddTB(HeaderG, Format(iCol), fSize, 1, Val(Mid("234568", iCol, 1)), RCClr, "CB", 1, 1 - CInt(iCol > 4), 4, 0, "", False)
        Next

        ColIndex = 0
        For j As Integer = 1 To 6
            ColIndex = 0
            If fMar Then ColIndex = 1
            If fRan Then ColIndex = 1
            If InStr(sList, j) > 0 Then ColIndex = 1
            S = Format(tCardM(j, ColIndex), "")
            TempC = S
            TempCL = ""
            ' Column 4 always prints f. Under the F flag it instead shows the current fielder's
            ' defense when the play is in column 4 and has a fielder.
            If j = 4 Then
                S = "f" : TempC = S
                If glSeasonOptions.RerollFielders Then TempC = "f"
                If fErr = True Then
                    If glGame(glData.RTSGame).ThisPBP.Column = 4 And glGame(glData.RTSGame).ThisPBP.Fielder(1) > 0 Then
                        TempC = Format(fGetFielderDef(glGame(glData.RTSGame).ThisPBP.Fielder(1)), "")
                    End If
                End If
            Else
                If Not (fMar And i < 6) Then
                    ' When ReliefPitcherOption equals this column, the points come from Matrix1(1,
                    ' j) rather than from the line's own points. A "0" entry adds none.
                    If glGame(glData.RTSGame).ReliefPitcherOption = j Then
                        If tPlayer.Matrix1(1, j) <> "0" Then
                            S = tPlayer.Matrix1(1, j)
                            TempCL = S
                        End If
                    Else
                        If tCardMM(j, ColIndex) <> "0" Then
                            S = tCardMM(j, ColIndex)
                            TempCL = S
                        End If
                    End If
                End If
                If fErr = True Then
                    ' With the F flag, Pitcher option 2 and no T flag, the column equal to Dice(1)
                    ' shows the current play's pitch Matrix and Matrix1 text, and Dice(3) is
                    ' written in blue on header row 2.
                    If j = glGame(glData.RTSGame).Dice.Dice(1) And glSeasonOptions.Pitcher = 2 And fMar = False Then
                        TempC = glGame(glData.RTSGame).pitch.Matrix
                        TempCL = glGame(glData.RTSGame).pitch.Matrix1
                        AddTB(HeaderG, Format(glGame(glData.RTSGame).Dice.Dice(3), ""), fSize, 2, 11, Colors.Blue, "C", 1, 1, 4, 0, "", False)
                    End If
                End If
            End If
            ' Tall-card cells use 0.5 grey borders. Columns 5 and 6 again split text and points
            ' across two grid columns.
            AddBorder(HeaderG, 2, Val(Mid("234568", j, 1)), Colors.LightGray, Colors.Transparent, 1, 1 - CInt(j > 4), 0.5, "")
            If j = 5 Or j = 6 Then
                AddTB(HeaderG, TempC, fSize, 2, Val(Mid("234568", j, 1)), Colors.Black, "R", 1, 1, 4, 0, "", False)
                If Val(TempCL) <> 0 Then
                    AddTB(HeaderG, TempCL, fSize - 2, 2, Val(Mid("234568", j, 1)) + 1, Colors.Black, "LT", 1, 1, 4, 0, "", False)
                Else
                    AddTB(HeaderG, TempCL, fSize, 2, Val(Mid("234568", j, 1)) + 1, Colors.Black, "L", 1, 1, 4, 0, "", False)
                End If
            Else
                S = Trim(TempC) & Trim(TempCL)
                AddTB(HeaderG, S, fSize, 2, j + 1, Colors.Black, "C", 1, 1, 4, 0, "", False)
            End If
        Next
        'next column over
        AddBorder(HeaderG, 2, 2, fClr, Colors.Transparent, 1, 8, 1, "")        'box draw
        ' The row label reads A normally and B under the T flag, matching the line chosen above
        ' for all columns.
        If fMar = False Then AddTB(HeaderG, "A", fSize, 2, 0, fClr, "RB", 1, 2, 2, 0, "", False) Else AddTB(HeaderG, "B", fSize, 2, 0, fClr, "RB", 1, 2, 2, 0, "", False)


        '----FIELDING POSITION
        '----------------------------------------------------------------------------------------------------------
        For iCol As Integer = 1 To 6
            AddTB(statsG, Format(iCol), fSize, 0, Val(Mid("234568", iCol, 1)), RCClr, "CB", 1, 1 - CInt(iCol > 4), 4, 0, "", False)
        Next
        For j As Integer = 1 To 6
            ' The lower chart in statsG takes the opposite line: 1 normally, or 0 under the T flag
            ' or for sList columns. Its label flips B and A the same way.
            ColIndex = 1
            If fMar = True Then ColIndex = 0
            If InStr(sList, j) > 0 Then ColIndex = 0
            S = Format(tCardM(j, ColIndex), "")
            TempC = S
            TempCL = ""
            If j = 4 Then
                S = "f" : TempC = S
                If glSeasonOptions.RerollFielders Then TempC = "f"
            Else
                If Not (fMar And i < 6) Then
                    If glGame(glData.RTSGame).ReliefPitcherOption = j Then
                        If tPlayer.Matrix1(1, j) <> "0" Then
                            S = tPlayer.Matrix1(1, j)
                            TempCL = S
                        End If
                    Else
                        If tCardMM(j, ColIndex) <> "0" Then
                            S = tCardMM(j, ColIndex)
                            TempCL = S
                        End If
                    End If
                End If
            End If
            AddBorder(statsG, 1, Val(Mid("234568", j, 1)), Colors.LightGray, Colors.Transparent, 1, 1 - CInt(j > 4), 0.5, "")
            If j = 5 Or j = 6 Then
                AddTB(statsG, TempC, fSize, 1, Val(Mid("234568", j, 1)), Colors.Black, "R", 1, 1, 4, 0, "", False)
                If Val(TempCL) <> 0 Then
                    AddTB(statsG, TempCL, fSize - 2, 1, Val(Mid("234568", j, 1)) + 1, Colors.Black, "LT", 1, 1, 4, 0, "", False)
                Else
                    AddTB(statsG, TempCL, fSize, 1, Val(Mid("234568", j, 1)) + 1, Colors.Black, "L", 1, 1, 4, 0, "", False)
                End If
            Else
                S = Trim(TempC) & Trim(TempCL)
                AddTB(statsG, S, fSize, 1, j + 1, Colors.Black, "C", 1, 1, 4, 0, "", False)
            End If
        Next
        'next column over
        AddBorder(statsG, 1, 2, fClr, Colors.Transparent, 1, 8, 1, "")        'box draw
        ' Together with the upper chart's label, this keeps the A and B labels on opposite charts.
        If fMar = False Then AddTB(statsG, "B", fSize, 1, 0, fClr, "RB", 1, 2, 2, 0, "", False) Else AddTB(statsG, "A", fSize, 1, 0, fClr, "RB", 1, 2, 2, 0, "", False)

        '----CHART
        '----------------------------------------------------------------------------------------------------------
        For i = 1 To 6
            AddTB(HeaderG, Format(i), fSize, 4, Val(Mid("234568", i, 1)), RCClr, "CB", 1, 1 - CInt(i > 4), 4, 0, "", False)
        Next

        ' The upper H/R line reads HR column 1, or column 2 under the T flag. The lower line at
        ' 926 reads the other column, so the two swap together with the charts.
        ColIndex = 1
        If fMar Then ColIndex = 2
        For i = 1 To 6
            AddBorder(HeaderG, 5, Val(Mid("234568", i, 1)), Colors.LightGray, Colors.Transparent, 1, 1 - CInt(i > 4), 0.5, "")
            AddTB(HeaderG, Format(tPlayer.HR(i, ColIndex), ""), fSize, 5, Val(Mid("234568", i, 1)), fClr, "C", 1, 1 - CInt(i > 4), 4, 0, "", False)
        Next


        AddBorder(HeaderG, 5, 2, fClr, Colors.Transparent, 1, 8, 1, "")        'box draw
        AddTB(HeaderG, "H/R", fSize, 5, 0, fClr, "RB", 1, 2, 2, 0, "", False)

        For i = 1 To 6
            AddTB(statsG, Format(i), fSize, 3, Val(Mid("234568", i, 1)), RCClr, "CB", 1, 1 - CInt(i > 4), 4, 0, "", False)
        Next

        ' Column 2 is the default here, the opposite of the upper H/R line.
        ColIndex = 2 : If fMar Then ColIndex = 1
        For i = 1 To 6
            AddBorder(statsG, 4, Val(Mid("234568", i, 1)), Colors.LightGray, Colors.Transparent, 1, 1 - CInt(i > 4), 0.5, "")
            AddTB(statsG, Format(tPlayer.HR(i, ColIndex), ""), fSize, 4, Val(Mid("234568", i, 1)), fClr, "C", 1, 1 - CInt(i > 4), 4, 0, "", False)
        Next

        'next column
        AddBorder(statsG, 4, 2, fClr, Colors.Transparent, 1, 8, 1, "")        'box draw
        AddTB(statsG, "H/R", fSize, 4, 0, fClr, "RB", 1, 2, 2, 0, "", False)

        ' The flag is cleared even for targets 2 and 3, which never set it.
        glData.ShowingCard = False
    End Sub
End Module
