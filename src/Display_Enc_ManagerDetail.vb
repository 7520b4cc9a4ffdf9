' Builds a manager's encyclopedia page in a WPF window: a header panel with name, season span,
' career record, picture and franchise logos, then a scrollable grid of year-by-year managing
' records. ShowManagerDetail is the entry point. It calls AddManagerHeader first because that sets
' mFranchiseColor, which AddEncManagerBorder later uses for every title band and row rule drawn by
' ShowEncManagerBatting. The selected manager is glEncData.PlayerID, and every stat row is a
' glEncStatsM entry reached through that manager's YearStat list. In those rows Team=0 marks a
' same-year total, Year=0 with a franchise marks a franchise summary, and all three zero marks the
' career line.
Imports System.IO
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Controls.Primitives
Imports System.Windows.Media
Imports System.Windows.Media.Imaging

Module Display_Enc_ManagerDetail
    ''' <summary>
    ''' Border and header color of the manager's top franchise; it is only assigned in
    ''' AddManagerHeader, so the header must be built before any grid borders.
    ''' </summary>
    Dim mFranchiseColor As Long
    Dim mUIDSplit As c_EncUIDSplits
    Public Sub ShowManagerDetail()

        'Main Title
        AddManagerHeader()

        glSeasonW.sv_EncManagerDetail.Height = glSeasonW.ActualHeight * 0.78
        glSeasonW.dp_EncManagerDetail.Margin = New Thickness(0, 0, 0, GetThickness(10))
        glSeasonW.dp_EncManagerDetail.LastChildFill = True
        glSeasonW.dp_EncManagerDetail.VerticalAlignment = VerticalAlignment.Stretch

        glSeasonW.g_EncManagerDetail.VerticalAlignment = VerticalAlignment.Top
        glSeasonW.g_EncManagerDetail.HorizontalAlignment = HorizontalAlignment.Stretch
        glSeasonW.sv_EncManagerDetail.VerticalAlignment = VerticalAlignment.Top
        glSeasonW.sv_EncManagerDetail.HorizontalAlignment = HorizontalAlignment.Stretch

        ' Resets the scroll position so a newly chosen manager always opens at the top of the
        ' record.
        glSeasonW.sv_EncManagerDetail.ScrollToHome()
        With glSeasonW.g_EncManagerDetail
            .Margin = New Thickness(GetThickness(4), GetThickness(0), GetThickness(4), GetThickness(0))
        End With

        ' The grid content is filled before PageFlip and the menu/visibility calls, so the page is
        ' complete when it is shown.
        ShowEncManagerBatting()
        PageFlip()

        glEncData.MenuString = "010209"
        HideShowEnc(10)
        ShowEncMenu()

    End Sub


    Public Sub ShowEncManagerBatting()

        'Main panel
        glSeasonW.g_EncManagerDetail.Children.Clear()
        SetGrid(glSeasonW.g_EncManagerDetail, 1, 16, 0, "11111111111111111111111111111111111111111111111111111111111111111111111111")

        ' Title band on row 0: AddEncManagerBorder starts at column 1 and spans 14-1=13 columns,
        ' covering columns 1 to 13.
        AddEncManagerBorder("RECORD YEAR-BY-YEAR", 0, 14)
        AddGridRow(glSeasonW.g_EncManagerDetail, 0)
        ' The team-name column is auto-sized so long names are not clipped, while the stat columns
        ' keep the widths set above.
        glSeasonW.g_EncManagerDetail.ColumnDefinitions(1).Width = New GridLength(1, GridUnitType.Auto)

        AddEncManagerHeaderDetail(glSeasonW.g_EncManagerDetail.RowDefinitions.Count - 1)

        ' Slot 0 is a dummy that is never read; real entries start at index 1, so UBound(iArray)
        ' equals the number of team-season rows found.
        Dim iArray(0) As Integer
        For tiy = 0 To glEncManager(glEncData.PlayerID).YearStat.Count - 1
            With glEncStatsM(CInt(glEncManager(glEncData.PlayerID).YearStat(tiy)))
                ' Only real team seasons are kept here; totals (Team=0) and franchise or career
                ' summaries (Year=0) are emitted separately below.
                If .Team > 0 And .Year > 0 Then
                    ReDim Preserve iArray(UBound(iArray) + 1)
                    iArray(UBound(iArray)) = tiy
                End If
            End With
        Next
        'bubblesort to get it in year order
        Dim bFinished As Boolean
        Dim iTemp As Integer
        ' Bubble sort of iArray(1..UBound) by ascending Year; it swaps only on a strictly greater
        ' year, so two stints in the same year keep their YearStat order. With fewer than two rows
        ' the inner loop does not run and one pass ends it.
        Do
            bFinished = True
            For tiy = 1 To UBound(iArray) - 1
                If glEncStatsM(CInt(glEncManager(glEncData.PlayerID).YearStat(iArray(tiy)))).Year > glEncStatsM(CInt(glEncManager(glEncData.PlayerID).YearStat(iArray(tiy + 1)))).Year Then
                    bFinished = False
                    iTemp = iArray(tiy)
                    iArray(tiy) = iArray(tiy + 1)
                    iArray(tiy + 1) = iTemp
                End If
            Next
        Loop Until bFinished
        Dim iFran As Integer = 0
        For tiy = 1 To UBound(iArray)

            With glEncStatsM(CInt(glEncManager(glEncData.PlayerID).YearStat(iArray(tiy))))

                AddGridRow(glSeasonW.g_EncManagerDetail, 0)
                Dim iYear As Integer = .Year
                ' A repeated year is passed as -1, which AddEncManagerStatLineDetail prints as a
                ' blank year cell. E.g. sorted years 1989, 1990, 1990 show the year on the second
                ' row only.
                If tiy > 1 Then
                    If glEncStatsM(CInt(glEncManager(glEncData.PlayerID).YearStat(iArray(tiy - 1)))).Year = iYear Then
                        iYear = -1
                    End If
                End If
                AddEncManagerStatLineDetail(glEncTeams(.Team).Name, iYear, glSeasonW.g_EncManagerDetail.RowDefinitions.Count - 1, .ReplayStats)
                AddEncManagerBorder("", glSeasonW.g_EncManagerDetail.RowDefinitions.Count - 1, 14)

                Dim bTotal As Boolean = False
                Dim tempY As Integer = .Year

                ' bTotal marks the last row of a run of equal years: the previous row shares the
                ' year and the next row differs or does not exist. For sorted years 1989, 1990,
                ' 1990, 1991 it is true only at tiy=3, so the 1990 total follows the second 1990
                ' row. The first row never qualifies.
                If UBound(iArray) > 1 And tiy <> 1 Then
                    If tiy = UBound(iArray) Then
                        If glEncStatsM(CInt(glEncManager(glEncData.PlayerID).YearStat(iArray(tiy - 1)))).Year = tempY Then bTotal = True
                    Else
                        If glEncStatsM(CInt(glEncManager(glEncData.PlayerID).YearStat(iArray(tiy - 1)))).Year = tempY And glEncStatsM(CInt(glEncManager(glEncData.PlayerID).YearStat(iArray(tiy + 1)))).Year <> tempY Then bTotal = True
                    End If
                End If

                If bTotal Then
                    For tii = 0 To glEncManager(glEncData.PlayerID).YearStat.Count - 1
                        With glEncStatsM(CInt(glEncManager(glEncData.PlayerID).YearStat(tii)))
                            ' The same-year total is the entry with that year and Team=0; it is
                            ' printed in italics with a blank year cell.
                            If .Year = tempY And .Team = 0 Then
                                AddGridRow(glSeasonW.g_EncManagerDetail, 0)
                                AddEncManagerStatLineDetail("Total", -1, glSeasonW.g_EncManagerDetail.RowDefinitions.Count - 1, .ReplayStats, False, True)
                                AddEncManagerBorder("", glSeasonW.g_EncManagerDetail.RowDefinitions.Count - 1, 14)
                            End If
                        End With
                    Next tii
                End If

            End With
        Next tiy

        ' Franchise and career summaries only appear when there are at least two team-season rows.
        If UBound(iArray) > 1 Then
            'all franchises
            iFran = 0
            ' Indexed by franchise number; each franchise's summary is emitted once, in the order
            ' its first season appears in the unsorted YearStat list.
            Dim bFran(glEncFranchise.Count - 1) As Boolean
            For tiy = 0 To glEncManager(glEncData.PlayerID).YearStat.Count - 1
                With glEncStatsM(CInt(glEncManager(glEncData.PlayerID).YearStat(tiy)))
                    If .Team > 0 And .Year > 0 And Not bFran(glEncTeams(.Team).Franchise) Then
                        bFran(glEncTeams(.Team).Franchise) = True
                        For tii = 0 To glEncManager(glEncData.PlayerID).YearStat.Count - 1
                            With glEncStatsM(CInt(glEncManager(glEncData.PlayerID).YearStat(tii)))
                                ' Looks for the franchise summary row (Year=0) whose franchise
                                ' matches the franchise of the team in the outer row tiy.
                                If .Franchise = glEncTeams(glEncStatsM(CInt(glEncManager(glEncData.PlayerID).YearStat(tiy))).Team).Franchise And .Year = 0 Then
                                    AddGridRow(glSeasonW.g_EncManagerDetail, 0)
                                    AddEncManagerBorder("", glSeasonW.g_EncManagerDetail.RowDefinitions.Count - 1, 14)
                                    AddEncManagerStatLineDetail(glEncFranchise(.Franchise).Name, .Year, glSeasonW.g_EncManagerDetail.RowDefinitions.Count - 1, .ReplayStats, True)
                                    ' The extra empty row after each franchise line adds spacing
                                    ' before the next franchise line.
                                    AddGridRow(glSeasonW.g_EncManagerDetail, 0)
                                    iFran = iFran + 1
                                End If
                            End With
                        Next tii
                    End If
                End With
            Next tiy
            ' The CAREER line is added only when more than one franchise line was printed.
            If iFran > 1 Then
                'total
                For tii = 0 To glEncManager(glEncData.PlayerID).YearStat.Count - 1
                    With glEncStatsM(CInt(glEncManager(glEncData.PlayerID).YearStat(tii)))
                        If .Year = 0 And .Franchise = 0 And .Team = 0 Then
                            AddGridRow(glSeasonW.g_EncManagerDetail, 0)
                            AddEncManagerBorder("", glSeasonW.g_EncManagerDetail.RowDefinitions.Count - 1, 14)
                            ' Passing 0 as the year makes AddEncManagerStatLineDetail write
                            ' "TOTAL" in column 0.
                            AddEncManagerStatLineDetail("CAREER", 0, glSeasonW.g_EncManagerDetail.RowDefinitions.Count - 1, .ReplayStats, True)
                            Exit For
                        End If
                    End With
                Next tii

            End If

        End If

        ' The REAL line comes from the career entry's RealStats and is skipped for playoff
        ' encyclopedias or when real stats are switched off.
        If Not glEncyclopedia.Playoff And Not glEncyclopedia.NoRealStats Then
            AddGridRow(glSeasonW.g_EncManagerDetail, 0)
            AddEncManagerBorder("", glSeasonW.g_EncManagerDetail.RowDefinitions.Count - 1, 14)

            Dim iRowR As Integer = glSeasonW.g_EncManagerDetail.RowDefinitions.Count - 1
            AddGridTB(glSeasonW.g_EncManagerDetail, "  REAL", Brushes.Black, iRowR, 1, "LI", 12, 1, 1, "", "")
            For tiy = 0 To glEncManager(glEncData.PlayerID).YearStat.Count - 1
                With glEncStatsM(CInt(glEncManager(glEncData.PlayerID).YearStat(tiy)))
                    If .Year = 0 And .Franchise = 0 And .Team = 0 Then
                        ' Only the first six entries of the index string are used: tii 0..5 read
                        ' indices 0, 1, 2, 3, 4, 7 into columns 2..7. Index 3 lands under "W/L%"
                        ' with three decimals. Case 9 cannot occur in this range.
                        For tii = 0 To 5
                            Dim lR As Integer = CInt(Val(Mid("000102030407080910111213", 1 + tii * 2, 2)))
                            Dim sStat As String = Format(.RealStats(lR), "")
                            Select Case tii
                                Case 3, 9 : sStat = Format(.RealStats(lR), "##.000")
                                Case 5 : sStat = Format(.RealStats(lR), "##.0")
                                Case Else : sStat = Format(.RealStats(lR), "###0")
                            End Select
                            AddGridTB(glSeasonW.g_EncManagerDetail, sStat, Brushes.Black, iRowR, 2 + tii, "RI", 12, 1, 1, "", "")
                        Next tii
                        ' Index 13 goes straight to column 13, under the "PENN" header, skipping
                        ' the columns in between.
                        AddGridTB(glSeasonW.g_EncManagerDetail, Format(.RealStats(13), ""), Brushes.Black, iRowR, 13, "RI", 12, 1, 1, "", "")
                        Exit For
                    End If
                End With
            Next tiy
        End If
    End Sub

    ''' <summary>
    ''' Writes one record row. Style letters combine to "", "B", "I" or "BI". iYears of 0 prints
    ''' "TOTAL", a positive value prints the year, and a negative value leaves column 0 empty. The
    ''' index string maps tii 0..11 to stat indices 0,1,2,3,4,7,8,9,10,11,12,13 in columns 2..13.
    ''' Stat 3 (W/L%) and stat 11 (POW-L%) get three decimals; stat 7 (FIN) is a whole number.
    ''' </summary>
    Public Sub AddEncManagerStatLineDetail(Name As String, iYears As Integer, iRow As Integer, Stats() As Single, Optional bBold As Boolean = False, Optional bItalic As Boolean = False)
        Dim Style As String = ""
        If bBold Then Style = "B"
        If bItalic Then Style &= "I"

        AddGridTB(glSeasonW.g_EncManagerDetail, "  " & Name, Brushes.Black, iRow, 1, "L" & Style, 12, 1, 1, "", "")

        If iYears = 0 Then AddGridTB(glSeasonW.g_EncManagerDetail, "TOTAL", Brushes.Black, iRow, 0, "R" & Style, 12, 1, 1, "", "")
        If iYears > 0 Then AddGridTB(glSeasonW.g_EncManagerDetail, iYears, Brushes.Black, iRow, 0, "R" & Style, 12, 1, 1, "", "")

        For tii = 0 To 11
            Dim lR As Integer = CInt(Val(Mid("000102030407080910111213", 1 + tii * 2, 2)))
            Dim sStat As String = Format(Stats(lR), "")
            Select Case tii
                Case 3, 9 : sStat = Format(Stats(lR), "##.000")
                Case 5 : sStat = Format(Stats(lR), "##0")
                Case Else : sStat = Format(Stats(lR), "###0")
            End Select
            AddGridTB(glSeasonW.g_EncManagerDetail, sStat, Brushes.Black, iRow, 2 + tii, "R" & Style, 12, 1, 1, "", "")
        Next tii
    End Sub

    Public Sub AddEncManagerHeaderDetail(iRow As Integer)
        ' The empty second entry from "**" keeps each label's array index equal to its grid
        ' column. So Year is in column 0, G in column 2, and PENN in column 13, matching the
        ' columns used by the stat lines.
        Dim sTemp As String() = Split("Year**G*W*L*W/L%*G>500*FIN*POG*POW*POL*POW-L%*CHAMP*PENN", "*")
        AddGridTB(glSeasonW.g_EncManagerDetail, "  Team", Brushes.Black, iRow, 1, "LB", 12, 1, 1, "", "")
        For tiy = 0 To UBound(sTemp)
            AddGridTB(glSeasonW.g_EncManagerDetail, sTemp(tiy), Brushes.Black, iRow, tiy, "RB", 12, 1, 1, "", "")
        Next tiy
    End Sub

    ''' <summary>
    ''' Draws either a titled band or an untitled separator under row iRow. The border covers
    ''' columns 1 to iColSpan-1, while the text block spans all columns (99) and is centered.
    ''' </summary>
    Public Sub AddEncManagerBorder(sTitle As String, iRow As Integer, iColSpan As Integer)
        Dim bdr As New Border
        Grid.SetRow(bdr, iRow)
        Grid.SetColumn(bdr, 1)
        Grid.SetColumnSpan(bdr, iColSpan - 1)
        ' A titled band gets a franchise-colored background at 10% opacity. An untitled one is
        ' transparent with only a one-unit bottom rule in the franchise color.
        If sTitle <> "" Then
            bdr.Background = fRGBBrush(mFranchiseColor)
            bdr.Background.Opacity = 0.1
        Else
            bdr.Background = New SolidColorBrush(Colors.Transparent)
            bdr.Background.Opacity = 0.1
            bdr.BorderThickness = New Thickness(0, 0, 0, 1)
            bdr.BorderBrush = fRGBBrush(mFranchiseColor)
        End If
        glSeasonW.g_EncManagerDetail.Children.Add(bdr)

        Dim tblk As New TextBlock
        tblk.Foreground = Brushes.Black
        tblk.Background = Brushes.Transparent
        tblk.FontSize = GetFontSize(12, False)
        tblk.Text = sTitle
        tblk.TextWrapping = TextWrapping.NoWrap
        tblk.TextTrimming = TextTrimming.None
        tblk.VerticalAlignment = VerticalAlignment.Center
        tblk.FontFamily = New FontFamily(New Uri("pack://application:,,,/Fonts/"), "./#Swis721 Cn BT")
        SetFF(tblk, 12)
        tblk.TextAlignment = TextAlignment.Center
        tblk.FontWeight = FontWeights.Bold
        tblk.Margin = New Thickness(GetThickness(2))
        Grid.SetRow(tblk, iRow)
        Grid.SetColumnSpan(tblk, 99)
        glSeasonW.g_EncManagerDetail.Children.Add(tblk)
    End Sub
    ''' <summary>
    ''' Returns the manager's franchises as colon-separated numbers, most games first. Games come
    ''' from ReplayStats(0) summed over Year=0 franchise rows. E.g. franchise 3 with 500 games and
    ''' franchise 7 with 120 gives "3:7". It returns "" when no franchise has a positive total.
    ''' </summary>
    Function fGetBestFranchiseM(UID As Integer) As String
        fGetBestFranchiseM = ""
        Dim iFranchises(glEncFranchise.Count - 1) As Integer
        With glEncManager(UID)
            For ty = 0 To .YearStat.Count - 1
                With glEncStatsM(.YearStat(ty))
                    If .Year = 0 And .Franchise > 0 Then iFranchises(.Franchise) += .ReplayStats(0)
                End With
            Next ty
        End With
        Dim bFinished As Boolean
        Dim iTemp As Integer
        Dim iSort(glEncFranchise.Count - 1)

        ' Franchise 0 is left out of the sort and the result; only indices 1..Count-1 are ranked.
        For ty = 1 To glEncFranchise.Count - 1 : iSort(ty) = ty : Next ty
        Do
            bFinished = True
            For ty = 1 To glEncFranchise.Count - 2
                ' Descending bubble sort on the summed games; ties keep the lower franchise number
                ' first because it swaps only on strictly less.
                If iFranchises(iSort(ty)) < iFranchises(iSort(ty + 1)) Then
                    bFinished = False
                    iTemp = iSort(ty)
                    iSort(ty) = iSort(ty + 1)
                    iSort(ty + 1) = iTemp
                End If
            Next
        Loop Until bFinished
        For ty = 1 To glEncFranchise.Count - 1
            If iFranchises(iSort(ty)) > 0 Then fGetBestFranchiseM &= iSort(ty) & ":"
        Next ty
        ' Drops the trailing colon left by the loop above.
        If Len(fGetBestFranchiseM) > 0 Then fGetBestFranchiseM = Left(fGetBestFranchiseM, Len(fGetBestFranchiseM) - 1)

    End Function


    Public Sub AddManagerHeader()
        With glEncManager(glEncData.PlayerID)
            glSeasonW.bdr_EncManagerDetail.BorderThickness = New Thickness(GetThickness(3))
            Dim sFranchise As String = fGetBestFranchiseM(glEncData.PlayerID)
            Dim sTemp As String() = Split(sFranchise, ":")

            ' sTemp(0) is the top franchise. When fGetBestFranchiseM returns "", Split yields one
            ' empty element and Val gives 0, so franchise 0's color is used.
            glSeasonW.bdr_EncManagerDetail.BorderBrush = fRGBBrush(glEncFranchise(Val(sTemp(0))).BColour)
            mFranchiseColor = glEncFranchise(Val(sTemp(0))).BColour
            glSeasonW.bdr_EncManagerDetail.Background = Brushes.White
            glSeasonW.bdr_EncManagerDetail.Margin = New Thickness(GetThickness(8))
            Dim pan As New Grid
            glSeasonW.bdr_EncManagerDetail.Child = pan
            glSeasonW.bdr_EncManagerDetail.HorizontalAlignment = HorizontalAlignment.Stretch
            glSeasonW.bdr_EncManagerDetail.VerticalAlignment = VerticalAlignment.Top

            ' Define columns: Image left, content center, logos right
            SetGridE(pan, 5, 5, 0, "1233", True)

            Dim sText As String = " " & Trim(.cName) : sText &= " " & .sName
            pan.Margin = New Thickness(GetThickness(2))
            AddGridTBNew(pan, sText, Brushes.Black, 0, 1, "LBF", 18, 1, 99, "", "")

            sText = ""
            ' UID ends up as the glEncStatsM index of the career row (Year, Team and Franchise all
            ' 0); it stays 0 if no such row exists.
            Dim UID As Integer = 0
            For tiy = 0 To glEncManager(glEncData.PlayerID).YearStat.Count - 1
                With glEncStatsM(CInt(glEncManager(glEncData.PlayerID).YearStat(tiy)))
                    If .Year = 0 And .Team = 0 And .Franchise = 0 Then
                        UID = glEncManager(glEncData.PlayerID).YearStat(tiy)
                        Exit For
                    End If
                End With
            Next tiy

            With glEncManager(glEncData.PlayerID)
                sText = " Seasons: " & .Years & " (" & .StartY
                If .StartY <> .EndYear Then sText &= " to " & .EndYear
                sText &= ")"
            End With
            AddGridTBNew(pan, sText, Brushes.Black, 1, 1, "L", 14, 1, 99, "", "")

            With glEncStatsM(UID)
                ' The header reads the same ReplayStats indices as the grid: 1 and 2 are wins and
                ' losses, 3 is the W-L percentage, and 12 and 13 are shown as championships and
                ' division wins.
                sText = " Record: " & .ReplayStats(1) & "-" & .ReplayStats(2) & ",  " & Format(.ReplayStats(3), "#.000") & " W-L%"
                AddGridTBNew(pan, sText, Brushes.Black, 2, 1, "L", 14, 1, 99, "", "")
                AddGridTBNew(pan, " Champs: " & .ReplayStats(12), Brushes.Black, 3, 1, "L", 14, 1, 99, "", "")
                AddGridTBNew(pan, " Div Wins: " & .ReplayStats(13), Brushes.Black, 4, 1, "L", 14, 1, 99, "", "")
            End With

            sText = "" : Dim iFranchise As Integer = 0 : Dim sImage As String = ""
            ' The first team season (in YearStat order) belonging to the top franchise supplies
            ' the team name used to look up the manager's picture.
            For ty = 0 To .YearStat.Count - 1
                With glEncStatsM(CInt(.YearStat(ty)))
                    If .Year > 0 Then
                        If glEncTeams(.Team).Franchise = Val(sTemp(0)) Then
                            sText = glEncTeams(.Team).sName
                            sImage = fGetManagerPicture(glEncManager(glEncData.PlayerID).UID, sText)
                            Exit For
                        End If
                    End If
                End With
            Next ty

            If sImage <> "" Then
                Dim imgW As Object
                Dim imgH As Object
                Try
                    ' The file is opened only to read its pixel size without decoding the image.
                    ' The Using block closes it before BitmapImage loads the picture by path.
                    Using fs As IO.FileStream = New IO.FileStream(glUserPath & "Pictures\managers\" & sImage, IO.FileMode.Open, IO.FileAccess.Read, IO.FileShare.Read)
                        Dim frame = BitmapFrame.Create(fs, BitmapCreateOptions.DelayCreation, BitmapCacheOption.None)
                        imgW = frame.PixelWidth  ' actual pixel width
                        imgH = frame.PixelHeight
                    End Using
                    Dim imgC As New Image

                    With imgC
                        .Source = New BitmapImage(New Uri(glUserPath & "Pictures\managers\" & sImage))
                        .Height = glSeasonW.ActualHeight / 10
                        ' Width keeps the aspect ratio: with a window 800 high the image is 80
                        ' high, and a 300x400 picture becomes 60 wide.
                        .Width = .Height / imgH * imgW

                        Grid.SetRowSpan(imgC, 99)
                        .Margin = New Thickness(GetThickness(2))
                        ' Column 0 fits the picture plus margin. Column 1 gets a third of the
                        ' window width, minus the border on both sides, the picture and its
                        ' padding. These widths change only when a picture loads.
                        pan.ColumnDefinitions(0).Width = New GridLength((.Width + GetThickness(2) * 3))
                        pan.ColumnDefinitions(1).Width = New GridLength(glSeasonW.ActualWidth / 3 - (GetThickness(3) * 2) - .Width - GetThickness(2) * 3)
                        .HorizontalAlignment = HorizontalAlignment.Center
                        .VerticalAlignment = VerticalAlignment.Center
                        pan.Children.Add(imgC)
                    End With
                Catch
                    MsgBox("Picture file error: " & glUserPath & "Pictures\managers\" & sImage)
                End Try
            End If

            ' Horizontal logo strip docked bottom-right in column 3, spanning all rows.
            Dim pan2 As New StackPanel
            Grid.SetRowSpan(pan2, 99)
            Grid.SetColumn(pan2, 3)

            pan2.Orientation = Orientation.Horizontal
            pan2.HorizontalAlignment = HorizontalAlignment.Right
            pan2.VerticalAlignment = VerticalAlignment.Bottom

            pan.Children.Add(pan2)
            Dim sFile As String
            ' One logo per franchise in fGetBestFranchiseM order. The top franchise's logo is a
            ' tenth of the window height and every later one is a twentieth.
            For ty = 0 To UBound(sTemp)
                Dim sLogo As String = fGetFranchiseLogo(glEncFranchise(Val(sTemp(ty))).LogoTeam, 0)
                If sLogo <> "" Then
                    Try
                        sFile = glUserPath & "pictures\logos\" & sLogo
                        Dim imgW As Object
                        Dim imgH As Object
                        Using fs As IO.FileStream = New IO.FileStream(sFile, IO.FileMode.Open, IO.FileAccess.Read, IO.FileShare.Read)
                            Dim frame = BitmapFrame.Create(fs, BitmapCreateOptions.DelayCreation, BitmapCacheOption.None)
                            imgW = frame.PixelWidth  ' actual pixel width
                            imgH = frame.PixelHeight
                        End Using
                        Dim img As New Image

                        With img
                            .Source = New BitmapImage(New Uri(sFile))
                            .Height = glSeasonW.ActualHeight / 10
                            If ty > 0 Then .Height = glSeasonW.ActualHeight / 20
                            .Width = .Height / imgH * imgW
                            .Margin = New Thickness(GetThickness(2))
                            .HorizontalAlignment = HorizontalAlignment.Center
                            .VerticalAlignment = VerticalAlignment.Center
                            pan2.Children.Add(img)
                        End With

                    Catch
                        ' A bad or missing logo file reports its path and the loop moves on to the
                        ' next franchise.
                        MsgBox("Picture file error: " & sFile)
                    End Try
                End If

            Next

        End With
    End Sub
End Module
