' Draws an encyclopedia box score for one game into the season window. ShowEncBoxScore loads the
' game record into the module-level Game. AddBoxHeader then builds the logos, park, final score
' and line score, and ShowEncBox fills the batting and pitching tables. Every drawing method reads
' that shared Game, so the load must come first. A click routes through EncBox_Click, which either
' redraws the tables or replaces the same grid with one inning's play-by-play through ShowEncPBP.
Imports System.IO
Imports System.Windows.Controls
Imports System.Windows
Imports System.Windows.Media
Imports System.Windows.Media.Imaging


Module Display_Enc_BoxScore
    ''' <summary>
    ''' Shared game record filled by ShowEncBoxScore and read by every other method here; it carries
    ''' the two Teams (index 0 and 1), Park, Footer and the PBP list.
    ''' </summary>
    Dim Game As c_EncBox
    Public Sub ShowEncBoxScore(iGID As Integer)
        ' Folder of per-game files for the current encyclopedia, with its name trimmed; for game
        ' 57 the file read below is this folder plus "Box_57.re4".
        Dim sFile As String = glUserPath & "encyclopedia\" & Trim(glData.Encname) & "\Boxscores\"
        ' Game must be loaded from the file before AddBoxHeader and ShowEncBox run, since both
        ' read only Game.
        LSBinary(Game, sFile & "Box_" & iGID & ".re4", True)
        AddBoxHeader()
        ' The scroll area takes 78% of the window height, e.g. 702 units for a 900-unit window,
        ' leaving room for the header above it.
        glSeasonW.sv_EncBox.Height = glSeasonW.ActualHeight * 0.78
        glSeasonW.dp_EncBox.Margin = New Thickness(0, 0, 0, GetThickness(10))
        glSeasonW.dp_EncBox.LastChildFill = True
        glSeasonW.dp_EncBox.VerticalAlignment = System.Windows.VerticalAlignment.Stretch
        glSeasonW.g_EncManagerDetail.VerticalAlignment = System.Windows.VerticalAlignment.Top
        glSeasonW.g_EncBox.HorizontalAlignment = System.Windows.HorizontalAlignment.Stretch
        glSeasonW.sv_EncBox.VerticalAlignment = System.Windows.VerticalAlignment.Top
        glSeasonW.sv_EncBox.HorizontalAlignment = System.Windows.HorizontalAlignment.Stretch
        ' Resets the scroll position so a newly opened game starts at the top rather than where
        ' the previous one was left.
        glSeasonW.sv_EncBox.ScrollToHome()
        With glSeasonW.g_EncBox
            .Margin = New Thickness(GetThickness(4), GetThickness(0), GetThickness(4), GetThickness(0))
        End With
        ' Tables are drawn after the header and layout settings so they fill the already-sized
        ' scroll area; the menu and help calls follow once the page content exists.
        ShowEncBox()
        PageFlip()
        glEncData.MenuString = "010210"
        HideShowEnc(12)
        ShowEncMenu()
        ShowBoxHelp(False)
    End Sub

    ''' <summary>
    ''' Four-column variant of the box: each team's batting sits in column 0 or 2, its detail notes
    ''' beside it in column 1 or 3, and pitching goes in row 1, with the footer in row 2.
    ''' </summary>
    Public Sub ShowEncBoxOLD()

        glSeasonW.g_EncBox.Children.Clear()
        SetGrid(glSeasonW.g_EncBox, 3, 4, 0, "5454")

        With Game
            AddGridTB(glSeasonW.g_EncBox, .Footer, Brushes.Black, 2, 0, "L.", 12, 1, 99)

            For i As Integer = 0 To 1
                ' Heading row for the batting table: the team name followed by seven stat labels,
                ' split on "*" so index 0 is the name and indexes 1 to 7 line up with Stats(1) to
                ' Stats(7).
                Dim asTeamData() As String = Split(glEncTeams(.Teams(i).ID).Name & "*AB*R*H*RBI*BB*SO*AVG", "*")
                'BATTING
                Dim gTeam As New Grid
                ' One header row plus one row per batter; the grid is built before the border so
                ' the tinted band lands in row 0.
                SetGrid(gTeam, .Teams(i).Batting.Count + 1, 8, 0, "5111111111")
                gTeam.Margin = New Thickness(GetThickness(5))
                Grid.SetColumn(gTeam, i * 2)
                glSeasonW.g_EncBox.Children.Add(gTeam)
                AddEncBoxBorder(gTeam, "", 0, 99, glEncTeams(.Teams(i).ID).BColour, False)

                AddGridTBNew(gTeam, asTeamData(0), Brushes.Black, 0, 0, "LB", 12)
                For j As Integer = 1 To UBound(asTeamData)
                    AddGridTBNew(gTeam, asTeamData(j), Brushes.Black, 0, j, "RB", 12)
                Next


                For j As Integer = 0 To .Teams(i).Batting.Count - 1
                    With .Teams(i).Batting(j)
                        Dim sBorder As String = ""
                        ' The last batter's cells get the "B" style suffix so the table ends with
                        ' a distinct closing row.
                        If j = Game.Teams(i).Batting.Count - 1 Then
                            sBorder = "B"
                            AddEncBoxBorder(gTeam, "", 0, 99, glEncTeams(Game.Teams(i).ID).BColour, False)
                        End If

                        AddGridTBNew(gTeam, .Name, Brushes.Black, j + 1, 0, "L" & sBorder, 12)

                        For k As Integer = 1 To 7
                            Select Case k
                                Case 1 To 6
                                    ' Stats 1 to 6 are printed as stored; only column 7, the
                                    ' average, is formatted, so 0.25 prints as ".250".
                                    AddGridTBNew(gTeam, .Stats(k), Brushes.Black, j + 1, k, "R" & sBorder, 12)
                                Case 7
                                    AddGridTBNew(gTeam, Format(.Stats(k), "#.000"), Brushes.Black, j + 1, k, "R" & sBorder, 12)
                            End Select
                        Next
                    End With
                Next

                Dim gDetail As New Grid
                SetGrid(gDetail, 1, 2, 0, "19")
                gDetail.Margin = New Thickness(GetThickness(5))
                Grid.SetColumn(gDetail, (i) * 2 + 1)
                ' Spans both rows so the detail notes run down beside the batting table and the
                ' pitching table below it.
                Grid.SetRowSpan(gDetail, 2)
                gDetail.VerticalAlignment = VerticalAlignment.Top
                gDetail.ColumnDefinitions(0).Width = New GridLength(1, GridUnitType.Auto)
                glSeasonW.g_EncBox.Children.Add(gDetail)
                AddEncBoxBorder(gDetail, "", 0, 99, glEncTeams(.Teams(i).ID).BColour, False)
                gDetail.ColumnDefinitions(0).Width = New GridLength(1, GridUnitType.Auto)


                'BATTING
                Dim iRow As Integer = 1
                ' Scans the 13 batting notes for any non-empty entry; the BATTING title is drawn
                ' only when at least one note exists.
                Dim bRestults As Boolean = False
                For j As Integer = 1 To 13
                    If .Teams(i).BatDetail(j) <> "" Then bRestults = True : Exit For
                Next

                If bRestults Then
                    AddEncBoxBorder(gDetail, "", 0, 99, glEncTeams(.Teams(i).ID).BColour, False)
                    AddGridTBNew(gDetail, "BATTING", Brushes.Black, 0, 1, "LB")
                End If

                For j As Integer = 1 To 13
                    ' Labels are zero-based while BatDetail is indexed 1 to 13, hence
                    ' asBatDetail(j - 1).
                    Dim asBatDetail() As String = Split("2B*3B*HR*HBP*SH*SF*IBB*TB*GDP*RBI*2-Out RBI*Team LOB*With RISP", "*")
                    If .Teams(i).BatDetail(j) <> "" Then
                        AddGridRow(gDetail)
                        ' Each shown note takes two rows, the note itself and a thin spacer of
                        ' window height / 160, so iRow advances by 2 per note.
                        AddGridTBNew(gDetail, "   " & asBatDetail(j - 1) & ": ", Brushes.Black, iRow, 0, "LB^")
                        AddGridTBNew(gDetail, .Teams(i).BatDetail(j), Brushes.Black, iRow, 1, "LW^")
                        AddGridRow(gDetail, glSeasonW.ActualHeight / 160)
                        iRow += 2
                    End If
                Next

                'FIELDING
                bRestults = False
                ' Same pattern as the batting notes: the FIELDING block, with its title row and
                ' tinted band, appears only if one of the three fielding notes is non-empty.
                For j As Integer = 1 To 3
                    If .Teams(i).FieldDetail(j) <> "" Then bRestults = True : Exit For
                Next

                If bRestults Then
                    AddGridRow(gDetail)
                    AddEncBoxBorder(gDetail, "", iRow, 99, glEncTeams(.Teams(i).ID).BColour, False)
                    AddGridTBNew(gDetail, "FIELDING", Brushes.Black, iRow, 1, "LB")
                    ' The title occupies one row, so iRow moves by 1 before the notes start at the
                    ' next row.
                    iRow += 1

                    For j As Integer = 1 To 3
                        Dim asDetail() As String = Split("DP*E*PB", "*")
                        If .Teams(i).FieldDetail(j) <> "" Then
                            AddGridRow(gDetail)
                            AddGridTBNew(gDetail, "   " & asDetail(j - 1) & ": ", Brushes.Black, iRow, 0, "LB^")
                            AddGridTBNew(gDetail, .Teams(i).FieldDetail(j), Brushes.Black, iRow, 1, "LW^")
                            AddGridRow(gDetail, glSeasonW.ActualHeight / 160)
                            iRow += 2
                        End If
                    Next
                End If

                'BASERUNNING
                bRestults = False
                ' BASERUNNING repeats the fielding logic over the three base-running notes,
                ' continuing from the same iRow so the blocks stack without gaps.
                For j As Integer = 1 To 3
                    If .Teams(i).BRDetail(j) <> "" Then bRestults = True : Exit For
                Next

                If bRestults Then
                    AddGridRow(gDetail)
                    AddEncBoxBorder(gDetail, "", iRow, 99, glEncTeams(.Teams(i).ID).BColour, False)
                    AddGridTBNew(gDetail, "BASERUNNING", Brushes.Black, iRow, 1, "LB")

                    iRow += 1

                    For j As Integer = 1 To 3
                        Dim asBRDetail() As String = Split("SB*CS*PO", "*")
                        If .Teams(i).BRDetail(j) <> "" Then
                            AddGridRow(gDetail)
                            AddGridTBNew(gDetail, "   " & asBRDetail(j - 1) & ": ", Brushes.Black, iRow, 0, "LB^")
                            AddGridTBNew(gDetail, .Teams(i).BRDetail(j), Brushes.Black, iRow, 1, "LW^")
                            AddGridRow(gDetail, glSeasonW.ActualHeight / 160)
                            iRow += 2
                        End If
                    Next
                End If

                'PITCHING
                asTeamData = Split(glEncTeams(.Teams(i).ID).Name & "*IP*H*R*ER*BB*SO*HR*BF*ERA", "*")
                Dim gPitch As New Grid
                SetGrid(gPitch, .Teams(i).Pitching.Count + 1, 10, 0, "5111111111111")
                gPitch.Margin = New Thickness(GetThickness(5))
                gPitch.ColumnDefinitions(0).Width = New GridLength(1, GridUnitType.Auto)
                ' Column 2 - i * 2 is 2 for team 0 and 0 for team 1, so each team's pitchers
                ' appear under the other team's batting.
                Grid.SetColumn(gPitch, 2 - (i) * 2)
                Grid.SetRow(gPitch, 1)
                glSeasonW.g_EncBox.Children.Add(gPitch)
                AddEncBoxBorder(gPitch, "", 0, 99, glEncTeams(.Teams(i).ID).BColour, False)

                AddGridTBNew(gPitch, asTeamData(0), Brushes.Black, 0, 0, "LB")
                For j As Integer = 1 To UBound(asTeamData)
                    AddGridTBNew(gPitch, asTeamData(j), Brushes.Black, 0, j, "RB")
                Next

                For j As Integer = 0 To .Teams(i).Pitching.Count - 1
                    With .Teams(i).Pitching(j)
                        Dim sBorder As String = ""
                        If j = Game.Teams(i).Pitching.Count - 1 Then
                            sBorder = "B"
                            AddEncBoxBorder(gPitch, "", j + 1, 99, glEncTeams(Game.Teams(i).ID).BColour, False)
                        End If

                        AddGridTBNew(gPitch, .Name, Brushes.Black, j + 1, 0, "L" & sBorder)
                        For k As Integer = 1 To 9
                            Select Case k
                                Case 1
                                    ' Innings are rebuilt from an outs count as whole innings plus
                                    ' a tenths digit for leftover outs: 20 outs gives Int(6.67) =
                                    ' 6 plus (20 Mod 3) / 10 = 0.2, shown as "6.2".
                                    Dim fIP As Single = Int(.Stats(k) / 3) + ((.Stats(k) Mod 3) / 10)
                                    AddGridTBNew(gPitch, Format(fIP, "#0.0"), Brushes.Black, j + 1, k, "R" & sBorder)
                                Case 2 To 8
                                    AddGridTBNew(gPitch, .Stats(k), Brushes.Black, j + 1, k, "R" & sBorder)
                                Case 9
                                    ' Column 9 is formatted to two decimals, e.g. 3.5 prints as
                                    ' "3.50".
                                    AddGridTBNew(gPitch, Format(.Stats(k), "#0.00"), Brushes.Black, j + 1, k, "R" & sBorder)
                            End Select
                        Next
                    End With
                Next

            Next

        End With

    End Sub

    ''' <summary>
    ''' Current box layout: a two-column grid with each team's batting in row 0, pitching in row 1
    ''' and the footer in row 2.
    ''' </summary>
    Public Sub ShowEncBox()
        glSeasonW.g_EncBox.Children.Clear()
        ' The whole box area is cleared and rebuilt on each call, so it also serves to return from
        ' the play-by-play view.
        SetGrid(glSeasonW.g_EncBox, 3, 2, 0, "11")
        glSeasonW.g_EncBox.HorizontalAlignment = System.Windows.HorizontalAlignment.Stretch

        With Game
            AddGridTB(glSeasonW.g_EncBox, .Footer, Brushes.Black, 2, 0, "C.", 12, 1, 99)

            For i As Integer = 0 To 1
                'BATTING
                Dim asTeamData() As String = Split(glEncTeams(.Teams(i).ID).Name & "*AB*R*H*2B*3B*HR*RBI*BB*SO*SB*CS*AVG*PO*A*E*DP*SB*CS", "*")
                Dim gTeam As New Grid
                ' One row per batter plus the header row, and 19 columns: name plus the 18 stats.
                SetGrid(gTeam, .Teams(i).Batting.Count + 1, 19, 0, "411111111111111111111111111111111111111111111111111111111")
                gTeam.Margin = New Thickness(GetThickness(5))
                Grid.SetColumn(gTeam, i)
                glSeasonW.g_EncBox.Children.Add(gTeam)
                AddEncBoxBorder(gTeam, "", 0, 99, glEncTeams(.Teams(i).ID).BColour, False)

                AddGridTBNew(gTeam, asTeamData(0), Brushes.Black, 0, 0, "LB")
                For j As Integer = 1 To UBound(asTeamData)
                    AddGridTBNew(gTeam, asTeamData(j), Brushes.Black, 0, j, "RB")
                Next

                For j As Integer = 0 To .Teams(i).Batting.Count - 1
                    With .Teams(i).Batting(j)
                        Dim sBorder As String = ""
                        ' The last batter row gets the tinted band and the "B" style, marking the
                        ' end of the lineup.
                        If j = Game.Teams(i).Batting.Count - 1 Then
                            sBorder = "B"
                            AddEncBoxBorder(gTeam, "", j + 1, 99, glEncTeams(Game.Teams(i).ID).BColour, False)
                        End If

                        AddGridTBNew(gTeam, .Name, Brushes.Black, j + 1, 0, "L" & sBorder)

                        For k As Integer = 1 To 18
                            Select Case k
                                Case 1 To 11, 13 To 18
                                    ' Every stat except column 12 is printed as stored.
                                    AddGridTBNew(gTeam, .Stats(k), Brushes.Black, j + 1, k, "R" & sBorder)
                                Case 12
                                    ' Column 12 is the average, shown with three decimals and no
                                    ' leading zero, e.g. 0.312 as ".312".
                                    AddGridTBNew(gTeam, Format(.Stats(k), "#.000"), Brushes.Black, j + 1, k, "R" & sBorder)
                            End Select
                        Next
                    End With
                Next

                'PITCHING
                asTeamData = Split(glEncTeams(.Teams(i).ID).Name & "*IP*H*R*ER*BB*SO*HR*BF*ERA", "*")
                Dim gPitch As New Grid
                SetGrid(gPitch, .Teams(i).Pitching.Count + 1, 10, 0, "5111111111111")
                SetGrid(gPitch, .Teams(i).Pitching.Count + 1, 19, 0, "411111111111111111111111111111111111111111111111111111111")
                gPitch.Margin = New Thickness(GetThickness(5))
                ' With only two columns in the outer grid, the value 2 for team 0 is placed by WPF
                ' in the last column, so team 0's pitching sits in row 1 of column 1 under team
                ' 1's batting, and team 1's sits under team 0's.
                Grid.SetColumn(gPitch, 2 - (i) * 2)
                Grid.SetRow(gPitch, 1)
                glSeasonW.g_EncBox.Children.Add(gPitch)
                ' The pitching band spans 10 columns, the name plus nine stats, rather than the
                ' batting table's full width.
                AddEncBoxBorder(gPitch, "", 0, 10, glEncTeams(.Teams(i).ID).BColour, False)

                AddGridTBNew(gPitch, asTeamData(0), Brushes.Black, 0, 0, "LB")
                For j As Integer = 1 To UBound(asTeamData)
                    AddGridTBNew(gPitch, asTeamData(j), Brushes.Black, 0, j, "RB")
                Next

                For j As Integer = 0 To .Teams(i).Pitching.Count - 1
                    With .Teams(i).Pitching(j)
                        Dim sBorder As String = ""
                        If j = Game.Teams(i).Pitching.Count - 1 Then
                            sBorder = "B"
                            AddEncBoxBorder(gPitch, "", j + 1, 10, glEncTeams(Game.Teams(i).ID).BColour, False)
                        End If

                        AddGridTBNew(gPitch, .Name, Brushes.Black, j + 1, 0, "L" & sBorder)
                        For k As Integer = 1 To 9
                            ' On the last pitcher row column 9 is left blank; every other pitcher
                            ' row shows all nine stats.
                            If Not (j = Game.Teams(i).Pitching.Count - 1 And k = 9) Then
                                Select Case k
                                    Case 1
                                        ' Innings pitched from an outs count: 7 outs gives 2 +
                                        ' 0.1, shown as "2.1".
                                        Dim fIP As Single = Int(.Stats(k) / 3) + ((.Stats(k) Mod 3) / 10)
                                        AddGridTBNew(gPitch, Format(fIP, "#0.0"), Brushes.Black, j + 1, k, "R" & sBorder)
                                    Case 2 To 8
                                        AddGridTBNew(gPitch, .Stats(k), Brushes.Black, j + 1, k, "R" & sBorder)
                                    Case 9
                                        AddGridTBNew(gPitch, Format(.Stats(k), "#0.00"), Brushes.Black, j + 1, k, "R" & sBorder)
                                End Select
                            End If
                        Next
                    End With
                Next

            Next

        End With

    End Sub

    ''' <summary>
    ''' Adds a team-coloured band behind cells: the colour from fRGBBrush is applied at 10% opacity,
    ''' starting at column 0 and spanning iColSpan columns of row iRow, with an optional thin black
    ''' outline when bRect is set.
    ''' </summary>
    Public Sub AddEncBoxBorder(g As Grid, sTitle As String, iRow As Integer, iColSpan As Integer, iCol As Long, Optional bRect As Boolean = False)
        Dim border As New Border
        Grid.SetRow(border, iRow)
        Grid.SetColumn(border, 0)
        Grid.SetColumnSpan(border, iColSpan)
        border.Background = fRGBBrush(iCol)

        If bRect Then
            border.BorderBrush = Brushes.Black
            border.BorderThickness = New Thickness(0.5)
        End If
        ' Opacity is set on the brush itself after it is assigned, so the text drawn over the band
        ' stays readable.
        border.Background.Opacity = 0.1

        ' The band is added to the grid before the cells that follow, so later text sits on top of
        ' it.
        g.Children.Add(border)
    End Sub

    ''' <summary>
    ''' Builds the header above the tables: a 3-column grid with the two team logos in the outer
    ''' columns and, in the middle column, the park line, the final score and the inning-by-inning
    ''' line score.
    ''' </summary>
    Public Sub AddBoxHeader()
        With Game
            glSeasonW.bdr_EncBox.BorderThickness = New Thickness(GetThickness(3))
            glSeasonW.bdr_EncBox.BorderBrush = Brushes.Transparent
            glSeasonW.bdr_EncBox.Background = Brushes.Transparent
            glSeasonW.bdr_EncBox.Margin = New Thickness(GetThickness(8))
            Dim g As New Grid
            ' A fresh grid replaces whatever the border held, so repeated calls do not stack
            ' headers.
            glSeasonW.bdr_EncBox.Child = g
            glSeasonW.bdr_EncBox.HorizontalAlignment = HorizontalAlignment.Stretch
            glSeasonW.bdr_EncBox.VerticalAlignment = VerticalAlignment.Top
            SetGridE(g, 4, 3, 0, "191", True)
            For i As Integer = 0 To 1
                Dim sTeamLogo As String
                ' Team 0's logo goes in column 0 and team 1's in column 2; a team with no logo
                ' file name leaves its column empty.
                sTeamLogo = fGetFranchiseLogo(glEncFranchise(glEncTeams(.Teams(i).ID).Franchise).LogoTeam, 0)
                If sTeamLogo <> "" Then
                    Try
                        Dim sTeamPath As String = glUserPath & "pictures\logos\" & sTeamLogo
                        Dim decoder As BitmapFrame
                        Dim iWidth As Object
                        Dim iHeight As Object
                        ' The file is opened only to read the pixel size, using delayed creation
                        ' so the image is not fully decoded here; the stream is closed at the end
                        ' of the Using block.
                        Using imageStreamSource As New FileStream(sTeamPath, FileMode.Open, FileAccess.Read, FileShare.Read)
                            decoder = BitmapFrame.Create(imageStreamSource, BitmapCreateOptions.DelayCreation, BitmapCacheOption.None)
                            iWidth = decoder.PixelWidth
                            iHeight = decoder.PixelHeight
                        End Using


                        Dim wb As New System.Windows.Controls.Image
                        With wb
                            .Source = New BitmapImage(New Uri(sTeamPath))
                            .Height = glSeasonW.ActualHeight / 10
                            ' Width keeps the logo's aspect ratio against a height of a tenth of
                            ' the window: for an 800-unit window and a 200 x 100 pixel image,
                            ' height 80 gives width 80 / 100 * 200 = 160.
                            .Width = .Height / iHeight * iWidth
                            .Margin = New Thickness(GetThickness(2))
                            .HorizontalAlignment = System.Windows.HorizontalAlignment.Center
                            .VerticalAlignment = System.Windows.VerticalAlignment.Center
                            Grid.SetRow(wb, 0)
                            Grid.SetRowSpan(wb, 99)
                            Grid.SetColumn(wb, i * 2)
                            g.Children.Add(wb)

                        End With
                    Catch
                        ' Any failure while opening or decoding the logo shows the path and skips
                        ' that logo; the loop still continues with the other team.
                        MsgBox("Picture file error: " & glUserPath & "pictures\logos\" & sTeamLogo)
                    End Try
                End If
            Next

            AddGridTBNew(g, glEncParks(.Park).PName(0) & ", " & glEncParks(.Park).City, Brushes.Black, 0, 1, "C", 12)

            Dim sScore As String = ""
            Dim bKey As Integer = 0
            ' Stats(1) holds each team's runs; the higher total is named first, and a tie keeps
            ' team 0 first, e.g. runs of 3 and 5 give bKey 1 and the line "team 1 5, team 0 3".
            If .Teams(1).Stats(1) > .Teams(0).Stats(1) Then bKey = 1
            g.HorizontalAlignment = HorizontalAlignment.Stretch
            sScore = glEncTeams(.Teams(bKey).ID).Name & " " & .Teams(bKey).Stats(1) & ", " & glEncTeams(.Teams(1 - bKey).ID).Name & " " & .Teams(1 - bKey).Stats(1)
            g.Margin = New Thickness(GetThickness(2))
            AddGridTBNew(g, sScore, Brushes.Black, 1, 1, "CB", 14)

            'SCOREBOARD

            sScore = ""

            Dim GT As New Grid
            ' Inns(0) is never shown, so there are Inns.Count - 1 inning columns plus the name
            ' column and five totals; with Inns.Count of 10 that is 15 columns.
            SetGrid(GT, 3, 6 + .Teams(0).Inns.Count - 1, 0, "3111111111111111111111111111111111111111")
            For j As Integer = 1 To .Teams(0).Inns.Count - 1
                ' Each inning heading gets its inning number as a final argument; EncBox_Click
                ' reads the clicked element's Tag as an inning number and opens that inning's
                ' play-by-play.
                AddGridTB(GT, Format(j, ""), Brushes.Gray, 0, j, "CA", , , , j)
            Next
            For j As Integer = 0 To GT.ColumnDefinitions.Count - 1
                If j = 0 Then
                    GT.ColumnDefinitions(j).Width = New GridLength(1, GridUnitType.Auto)
                Else
                    ' Name column sizes to its content; every number column gets a fixed width of
                    ' a 1/44 of the window width so the line score stays aligned.
                    GT.ColumnDefinitions(j).Width = New GridLength(glSeasonW.ActualWidth / 44)
                End If
            Next

            Grid.SetRow(GT, 2)
            Grid.SetColumn(GT, 1)
            GT.HorizontalAlignment = HorizontalAlignment.Center

            g.Children.Add(GT)
            ' Totals are placed right after the last inning column, e.g. "R" at column 10 when
            ' Inns.Count is 10; every position is computed from team 0's inning count.
            AddGridTB(GT, "R", Brushes.Gray, 0, .Teams(0).Inns.Count - 1 + 1, "CA")
            AddGridTB(GT, "H", Brushes.Gray, 0, .Teams(0).Inns.Count - 1 + 2, "CA")
            AddGridTB(GT, "E", Brushes.Gray, 0, .Teams(0).Inns.Count - 1 + 3, "CA")
            AddGridTB(GT, "LOB", Brushes.Gray, 0, .Teams(0).Inns.Count - 1 + 4, "CA")
            AddGridTB(GT, "DP", Brushes.Gray, 0, .Teams(0).Inns.Count - 1 + 5, "CA")

            ' Grey cell outlines are drawn for both team rows across all inning and total columns.
            For j As Integer = 1 To 6 + .Teams(0).Inns.Count - 1
                AddBorder(GT, 1, j, Colors.Gray, Colors.Transparent, 1, 1, 0.5)
                AddBorder(GT, 2, j, Colors.Gray, Colors.Transparent, 1, 1, 0.5)
            Next

            For j As Integer = 0 To 1
                AddGridTB(GT, glEncTeams(.Teams(j).ID).Name, Brushes.Black, 1 + j, 0, "L9")
                For k As Integer = 1 To .Teams(j).Inns.Count - 1
                    AddGridTB(GT, .Teams(j).Inns(k), Brushes.Black, 1 + j, k, "C")
                Next
                For k As Integer = 1 To 5
                    If k = 1 Then
                        ' Stats(1) to Stats(5) fill the R, H, E, LOB and DP columns in order; only
                        ' runs (k = 1) are bold.
                        AddGridTB(GT, .Teams(j).Stats(k), Brushes.Black, 1 + j, .Teams(0).Inns.Count - 1 + k, "CB")
                    Else
                        AddGridTB(GT, .Teams(j).Stats(k), Brushes.Black, 1 + j, .Teams(0).Inns.Count - 1 + k, "C")
                    End If
                Next
            Next

        End With

    End Sub

    ''' <summary>
    ''' Click handler for box elements: a Tag whose Val is 0, including an empty or non-numeric Tag,
    ''' redraws the box tables; any other value opens that inning's play-by-play.
    ''' </summary>
    Public Sub EncBox_Click(sender As Object, e As System.Windows.Input.MouseEventArgs)

        ' Marked handled so the click does not also reach parent elements.
        e.Handled = True
        Dim iTag As String = CType(sender, FrameworkElement).Tag
        Dim x As Double = Val(iTag)
        If x = 0 Then
            ShowEncBox()
            Exit Sub
        End If

        ShowEncPBP(Val(iTag))

    End Sub
    ''' <summary>
    ''' Replaces the box tables with the plays of one inning, going through Game.PBP in order and
    ''' drawing only entries whose Inn matches.
    ''' </summary>
    Public Sub ShowEncPBP(iInn As Integer)
        Dim asSave() As String
        glSeasonW.g_EncBox.Children.Clear()
        SetGrid(glSeasonW.g_EncBox, 1, 6, 0, "111339")
        glSeasonW.g_EncBox.VerticalAlignment = VerticalAlignment.Top
        glSeasonW.g_EncBox.HorizontalAlignment = HorizontalAlignment.Center
        For i As Integer = 0 To 5
            Select Case i
                Case 0
                    ' Fixed column widths scale with the window: score 1/32, outs and runners 1/35
                    ' each, pitcher and batter 1/10 each, and play detail sized to its text.
                    glSeasonW.g_EncBox.ColumnDefinitions(i).Width = New GridLength(glSeasonW.ActualWidth / 32)
                Case 1 To 2
                    glSeasonW.g_EncBox.ColumnDefinitions(i).Width = New GridLength(glSeasonW.ActualWidth / 35)
                Case 3 To 4
                    glSeasonW.g_EncBox.ColumnDefinitions(i).Width = New GridLength(glSeasonW.ActualWidth / 10)
                Case 5
                    glSeasonW.g_EncBox.ColumnDefinitions(i).Width = New GridLength(1, GridUnitType.Auto)
            End Select
        Next

        ' Tracks the index of the last row added, so each row added with AddGridRow is followed by
        ' cells that target iPbPRow.
        Dim iPbPRow As Integer = 0

        With Game
            ' Counts the half-inning headers seen so far, so the first header in the inning is
            ' tinted with team 0's colour and the second with team 1's.
            Dim IPIndex As Integer = -1

            For i As Integer = 0 To Game.PBP.Count - 1
                With .PBP(i)
                    If .Inn = iInn Then

                        ' Each matching entry, including one flagged BoxSub that draws nothing,
                        ' first adds an empty row, which separates consecutive lines.
                        iPbPRow += 1
                        AddGridRow(glSeasonW.g_EncBox)

                        If .Header Then
                            ' A header adds a short spacer row of window height / 80, a tinted
                            ' title row and a column-heading row, so iPbPRow advances by 4 in
                            ' total for it.
                            IPIndex += 1
                            iPbPRow += 1
                            AddGridRow(glSeasonW.g_EncBox, glSeasonW.ActualHeight / 80)
                            iPbPRow += 1
                            AddGridRow(glSeasonW.g_EncBox)
                            AddEncBoxBorder(glSeasonW.g_EncBox, "", iPbPRow, 10, glEncTeams(Game.Teams(IPIndex).ID).BColour, True)
                            AddGridTB(glSeasonW.g_EncBox, " " & .Detail, Brushes.Black, iPbPRow, 0, "LB", , , 99)
                            iPbPRow += 1
                            AddGridRow(glSeasonW.g_EncBox)
                            AddGridTB(glSeasonW.g_EncBox, " SCORE", Brushes.Black, iPbPRow, 0, "CB")
                            AddGridTB(glSeasonW.g_EncBox, "O/R", Brushes.Black, iPbPRow, 1, "CB")
                            AddGridTB(glSeasonW.g_EncBox, "ROB", Brushes.Black, iPbPRow, 2, "CB")
                            AddGridTB(glSeasonW.g_EncBox, "PITCHER", Brushes.Black, iPbPRow, 3, "LB")
                            AddGridTB(glSeasonW.g_EncBox, "BATTER", Brushes.Black, iPbPRow, 4, "LB")
                            AddGridTB(glSeasonW.g_EncBox, "PLAY DETAIL", Brushes.Black, iPbPRow, 5, "LB")
                            ' asSave is created at each header, so the score and pitcher columns
                            ' start empty for each half-inning; plays rely on a header having come
                            ' before them in the inning.
                            ReDim asSave(4)
                        ElseIf .Footer Then
                            iPbPRow += 1
                            AddGridRow(glSeasonW.g_EncBox)
                            AddGridTB(glSeasonW.g_EncBox, .Detail, Brushes.Black, iPbPRow, 5, "LB")
                        ElseIf .Note Then
                            iPbPRow += 1

                            AddGridRow(glSeasonW.g_EncBox)
                            AddGridTB(glSeasonW.g_EncBox, .Detail, Brushes.Black, iPbPRow, 5, "L")

                            glSeasonW.g_EncBox.Children.Add(AddPBPBorder(iPbPRow))
                        ElseIf Not .BoxSub Then
                            iPbPRow += 1
                            AddGridRow(glSeasonW.g_EncBox)
                            ' The score is printed only when it differs from the last one shown in
                            ' this half-inning, so a run of plays at the same score shows it once.
                            If .Score <> asSave(1) And .Score <> "" Then
                                AddGridTB(glSeasonW.g_EncBox, " " & .Score, Brushes.Black, iPbPRow, 0, "C")
                                asSave(1) = .Score
                            End If
                            AddGridTB(glSeasonW.g_EncBox, .OutsRuns, Brushes.Black, iPbPRow, 1, "C")
                            AddGridTB(glSeasonW.g_EncBox, .ROB, Brushes.Black, iPbPRow, 2, "C")
                            ' The pitcher name appears only on the first play after a header or a
                            ' pitcher change, using the same remembered-value rule as the score.
                            If .Pitcher <> asSave(4) And .Pitcher <> "" Then
                                AddGridTB(glSeasonW.g_EncBox, .Pitcher, Brushes.Black, iPbPRow, 3, "L")
                                asSave(4) = .Pitcher
                            End If

                            AddGridTB(glSeasonW.g_EncBox, .Batter, Brushes.Black, iPbPRow, 4, "L")
                            AddGridTB(glSeasonW.g_EncBox, .Detail, Brushes.Black, iPbPRow, 5, "L")

                            ' Each play and note row gets a bottom rule from AddPBPBorder spanning
                            ' the full row.
                            glSeasonW.g_EncBox.Children.Add(AddPBPBorder(iPbPRow))
                        End If
                    End If
                End With
            Next

        End With

    End Sub

    ''' <summary>
    ''' Builds a thin dark-grey bottom line for one play-by-play row; the span of 99 exceeds the
    ''' column count, so WPF stretches it across every column.
    ''' </summary>
    Public Function AddPBPBorder(iRow As Integer) As Border
        Dim bdr As New Border
        bdr.BorderBrush = Brushes.DarkGray
        bdr.BorderThickness = New Thickness(0, 0, 0, GetThickness(1))
        bdr.Background = Brushes.Transparent
        bdr.VerticalAlignment = VerticalAlignment.Stretch
        bdr.HorizontalAlignment = HorizontalAlignment.Stretch
        Grid.SetRow(bdr, iRow)
        Grid.SetColumnSpan(bdr, 99)
        Return bdr
    End Function

End Module
