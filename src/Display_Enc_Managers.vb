''' <summary>
''' Draws a paged table of career manager records into the window's g_EncManager grid and handles
''' clicks on it. ShowCareerManager rebuilds the table for the rank range glEncData.StatStart to
''' StatStop. For each rank it goes through glEncStatsSort to an entry in glEncStatsM, then by that
''' entry's UID to the manager record in glEncManager. ManagerSort_Click takes a new sort key and
''' recomputes the stats before redrawing, and StatManager_Click opens one manager's detail view.
''' ManagerPlus and ManagerMinus shift the range by one page and redraw. When
''' glEncyclopedia.RealStats is set, each manager takes two grid rows and a page holds 20 ranks
''' instead of 40.
''' </summary>
Module Display_Enc_Managers
    Public Sub SetNewManager()

        SetGridE(m_Def_Globals.glSeasonW.g_EncManager, 2, 1, 0, "1", True)

        ' Row 0 holds the title and the PREV/NEXT page links, and its height is a thirtieth of the
        ' window height, so a 900-pixel window gives 30 pixels.
        m_Def_Globals.glSeasonW.g_EncManager.RowDefinitions(0).Height = New GridLength(m_Def_Globals.glSeasonW.ActualHeight / 30)
        With m_Def_Globals.glSeasonW.g_EncManager
            .Margin = New Thickness(GetThickness(3), GetThickness(0), GetThickness(3), GetThickness(10))
            .HorizontalAlignment = HorizontalAlignment.Stretch
            .VerticalAlignment = VerticalAlignment.Stretch
            .Width = m_Def_Globals.glSeasonW.ActualWidth * 0.99
            .Height = m_Def_Globals.glSeasonW.ActualHeight
        End With

    End Sub
    Public Sub ShowCareerManager()

        SetNewManager()

        Dim sTag As String = ""

        ' The title goes in row 0 of the outer grid, and the table itself is a child grid placed
        ' in row 1 below it.
        AddGridTBNew(m_Def_Globals.glSeasonW.g_EncManager, glData.Encname & " Career Manager Records", Brushes.Black, 0, 0, "CBF", 20, 1, 99)
        Dim grdManager As New Grid
        m_Def_Globals.glSeasonW.g_EncManager.Children.Add(grdManager)
        Grid.SetRow(grdManager, 1)

        SetGrid(grdManager, 42, 19, m_Def_Globals.glSeasonW.ActualHeight / 47, "1111111111111111111111111111111111111111111111111111111111111")
        grdManager.Width = m_Def_Globals.glSeasonW.ActualWidth * 0.9
        ' Column 1 holds the manager names, so it sizes to the longest name on the page rather
        ' than taking a fixed share.
        grdManager.ColumnDefinitions(1).Width = New GridLength(1, GridUnitType.Auto)
        grdManager.HorizontalAlignment = HorizontalAlignment.Center

        ' The leading '*' makes element 0 empty, so the rank column has no heading. The 19
        ' entries, indexes 0 to 18, line up with columns 0 to 18, and data cells use column 5 +
        ' iStat for iStat 0 to 13.
        Dim sHeader() As String = Split("*Manager*Years*From*To*G*W*L*W/L%*G>.500*BEST F*WST F*AV FIN*PSG*PSW*PSL*PSW-L%*CHMP*PENN", "*")

        For iLoop = 0 To UBound(sHeader)
            ' Select Case takes the first matching case, so column 1 (Manager) is left-aligned
            ' even though 1 also falls in 0 To 4. Columns 0 and 2 to 4 are right-aligned.
            Select Case iLoop
                Case 1
                    AddGridTBNew(grdManager, sHeader(iLoop), Brushes.Black, 0, iLoop, "LB", 12)
                Case 0 To 4
                    AddGridTBNew(grdManager, sHeader(iLoop), Brushes.Black, 0, iLoop, "RB", 12)
                Case Else
                    ' Stat headings also get iLoop - 5, the same 0-based stat index the data cells
                    ' use. For example, W/L% in column 8 gets 3, which is the value
                    ' glEncFilter.Sort is compared with when bolding.
                    AddGridTBNew(grdManager, sHeader(iLoop), Brushes.Black, 0, iLoop, "RB", 12, , , 24, iLoop - 5)
            End Select

        Next
        ' idx is an overall rank: glEncStatsSort maps it to the stats entry, and that entry's UID
        ' indexes glEncManager for the name and career span.
        For idx = glEncData.StatStart To glEncData.StatStop

            With glEncStatsM(glEncStatsSort(idx))
                ' The grid row is the rank's offset within the page plus 1 for the header, and
                ' with real stats the offset is doubled. For example, StatStart 41 and idx 43 give
                ' offset 2, doubled to 4, so the cells land in grid rows 5 and 6.
                Dim row As Integer = idx - glEncData.StatStart
                Dim padVert As Integer = 1
                If glEncyclopedia.RealStats = True Then
                    row *= 2
                    padVert = 2
                End If

                Dim sName As String = " " & Trim(glEncManager(.UID).sName)
                sName += ", " & glEncManager(.UID).cName

                ' The label shows the overall rank idx, not the position on the page.
                AddGridTB(grdManager, idx & ". ", Brushes.Black, 1 + row, 0, "R", 12, padVert)
                AddGridTB(grdManager, sName, Brushes.Black, 1 + row, 1, "L", 12, padVert)


                AddGridTB(grdManager, glEncManager(.UID).Years, Brushes.Black, 1 + row, 2, "R", 12, padVert)
                AddGridTB(grdManager, glEncManager(.UID).StartY, Brushes.Black, 1 + row, 3, "R", 12, padVert)
                AddGridTB(grdManager, glEncManager(.UID).EndYear, Brushes.Black, 1 + row, 4, "R", 12, padVert)


                For iStat = 0 To 13
                    Dim Bold As String = ""
                    ' The stat column matching the current sort key gets the bold style flag.
                    If iStat = glEncFilter.Sort Then
                        Bold = "B"
                    End If
                    Dim Stat As String = Format(.ReplayStats(iStat), "")
                    ' Stats 3 (W/L%) and 11 (PSW-L%) show three decimals and stat 7 (AV FIN) shows
                    ' one decimal. The rest use Format's general form.
                    Select Case iStat
                        Case 3, 11
                            Stat = Format(.ReplayStats(iStat), "##.000")
                        Case 7
                            Stat = Format(.ReplayStats(iStat), "##0.0")
                    End Select

                    ' Stats 8 to 13 have no real-stat cell in the row below, so they get padVert
                    ' like the rank, name and span cells. Stats 0 to 7 use the default so the real
                    ' value can sit beneath them.
                    If glEncyclopedia.RealStats = True And iStat > 7 Then
                        AddGridTB(grdManager, Stat, Brushes.Black, 1 + row, 5 + iStat, "R" & Bold, 12, padVert)
                    Else
                        AddGridTB(grdManager, Stat, Brushes.Black, 1 + row, 5 + iStat, "R" & Bold, 12)
                    End If
                Next

                ' Real values cover only stats 0 to 7 and go in the manager's second row in
                ' italic.
                If glEncyclopedia.RealStats = True Then
                    For iStat = 0 To 7
                        Dim Bold As String = "I"
                        Dim Stat As String = Format(.RealStats(iStat), "")
                        Select Case iStat
                            Case 3, 11
                                Stat = Format(.RealStats(iStat), "##.000")
                            Case 7
                                Stat = Format(.RealStats(iStat), "##0.0")
                        End Select
                        AddGridTB(grdManager, Stat, Brushes.Black, 2 + row, 5 + iStat, "R" & Bold, 12)
                    Next
                End If


                ' The border is added after the text cells, so it lies above them. Its transparent
                ' background still receives hits, which makes the whole row clickable.
                grdManager.Children.Add(AddmanagerBorder(1 + row, .UID))

            End With

        Next

        AddManagerFooter()


    End Sub

    Public Sub ManagerSort_Click(sender As Object, e As MouseButtonEventArgs)

        ' Marking the event handled stops it bubbling to enclosing elements.
        e.Handled = True
        If fBlock() = True Then
            Exit Sub
        End If
        ' The clicked element's Tag holds the stat index. Stats are recomputed with the new key
        ' before the table is redrawn, with the wait cursor shown meanwhile.
        glEncFilter.Sort = Val(CType(sender, FrameworkElement).Tag)
        Mouse.OverrideCursor = Cursors.Wait
        PageFlip()
        GetManagerStats()
        ShowCareerManager()
        Mouse.OverrideCursor = Nothing

    End Sub
    ''' <summary>
    ''' Builds the hit area for one table row: a bottom rule spanning all columns (span 99), two
    ''' rows tall with real stats, and tagged with the manager's UID for StatManager_Click.
    ''' </summary>
    Public Function AddmanagerBorder(iRow As Integer, UID As Integer) As Border
        Dim mgrdr As New Border
        With mgrdr
            .BorderBrush = Brushes.DarkGray
            .BorderThickness = New Thickness(0, 0, 0, GetThickness(1))
            .Background = Brushes.Transparent
            .VerticalAlignment = VerticalAlignment.Stretch
            .HorizontalAlignment = HorizontalAlignment.Stretch

            Grid.SetRow(mgrdr, iRow)
            Grid.SetColumnSpan(mgrdr, 99)
            If glEncyclopedia.RealStats = True Then
                Grid.SetRowSpan(mgrdr, 2)
            End If
            AddHandler mgrdr.MouseDown, AddressOf StatManager_Click
            .Tag = UID
            .Cursor = Cursors.Hand

        End With
        Return mgrdr
    End Function

    Public Sub StatManager_Click(sender As Object, e As MouseButtonEventArgs)

        e.Handled = True
        If fBlock() = True Then
            Exit Sub
        End If
        ' The UID stored by AddmanagerBorder is kept in glEncData.PlayerID before the detail view
        ' is opened.
        glEncData.PlayerID = Val(CType(sender, FrameworkElement).Tag)
        ShowManagerDetail()

    End Sub


    Public Sub FinaliseShowManager()

        ' Shows the managers panel and resets the tabs to Front Page and Record Book.
        ' NewMenu_Click code 9 uses the same panel number.
        HideShowEnc(9)

        glEncData.MenuString = "0102"
        ShowEncMenu()
    End Sub


    Public Sub AddManagerFooter()

        ' PREV appears on any page not starting at rank 1, and NEXT appears while the last rank
        ' drawn is below the last index of glEncStatsSort. For example, with Count 101 and ranks
        ' 41 to 80 shown, both links appear.
        If glEncData.StatStart <> 1 Then
            m_Def_Globals.glSeasonW.g_EncManager.Children.Add(AddManagerMenuLink(1, "<PREV PAGE", "", 0))
        End If
        If glEncData.StatStop < glEncStatsSort.Count - 1 Then

            m_Def_Globals.glSeasonW.g_EncManager.Children.Add(AddManagerMenuLink(2, "NEXT PAGE>", "", 1))
        End If
        FinaliseShowManager()
    End Sub

    ''' <summary>
    ''' Creates a text link in the outer grid, and only the TextBlock gets the MouseDown handler, so
    ''' clicks on the Border's margin do nothing. iLink 1 binds ManagerMinus, 2 binds ManagerPlus,
    ''' and any other value binds nothing. Column 0 aligns left and any other column aligns right.
    ''' </summary>
    Public Function AddManagerMenuLink(iLink As Integer, Text As String, sTag As String, iCol As Integer, Optional iRow As Integer = 0) As Border
        Dim mlink As New Border
        Dim mltxtblk As New TextBlock
        With mltxtblk
            .Foreground = Brushes.Black
            .Background = Brushes.Transparent
            .FontSize = GetFontSize(11)
            .Text = Text
            .TextWrapping = TextWrapping.NoWrap
            .TextTrimming = TextTrimming.None
            .VerticalAlignment = VerticalAlignment.Center
        End With
        mlink.Tag = sTag
        mltxtblk.Tag = sTag
        mlink.Child = mltxtblk
        Grid.SetColumn(mlink, iCol)
        Grid.SetRow(mlink, iRow)

        mlink.Margin = New Thickness(GetThickness(4))
        If iCol = 0 Then
            mltxtblk.TextAlignment = TextAlignment.Left
            mlink.HorizontalAlignment = HorizontalAlignment.Left
        Else
            mlink.HorizontalAlignment = HorizontalAlignment.Right
            mltxtblk.TextAlignment = TextAlignment.Right
        End If
        mlink.VerticalAlignment = VerticalAlignment.Center

        'Swis721 Cn BT
        mltxtblk.FontFamily = New FontFamily(New Uri("pack://application:,,,/Fonts/"), "./#Swis721 Cn BT")

        SetFF(mltxtblk, 11)
        Select Case iLink
            Case 1
                AddHandler mltxtblk.MouseDown, AddressOf ManagerMinus
            Case 2
                AddHandler mltxtblk.MouseDown, AddressOf ManagerPlus
        End Select
        mltxtblk.Cursor = Cursors.Hand
        Return mlink
    End Function



    Public Sub ManagerPlus()
        If fBlock() = True Then
            Exit Sub
        End If
        ' A page is 20 ranks with real stats, since each takes two rows, and 40 otherwise.
        ' StatStop is derived from the new start and clipped to the last index, so Count 95 and a
        ' start of 41 give ranks 81 to 94.
        If glEncyclopedia.RealStats = True Then
            glEncData.StatStart += 20
            glEncData.StatStop = glEncData.StatStart + 19
        Else
            glEncData.StatStart += 40
            glEncData.StatStop = glEncData.StatStart + 39
        End If

        If glEncData.StatStop > glEncStatsSort.Count - 1 Then
            glEncData.StatStop = glEncStatsSort.Count - 1
        End If
        ShowCareerManager()

    End Sub
    Public Sub ManagerMinus()
        If fBlock() = True Then
            Exit Sub
        End If
        ' Mirrors ManagerPlus. Recomputing StatStop from the start gives a full page again after
        ' stepping back from a clipped last page.
        If glEncyclopedia.RealStats = True Then
            glEncData.StatStart -= 20
            glEncData.StatStop = glEncData.StatStart + 19
        Else
            glEncData.StatStart -= 40
            glEncData.StatStop = glEncData.StatStart + 39
        End If
        If glEncData.StatStop > glEncStatsSort.Count - 1 Then
            glEncData.StatStop = glEncStatsSort.Count - 1
        End If
        ShowCareerManager()

    End Sub

    ''' <summary>
    ''' Always resets to rank 1 with a 40-rank page, or 20 with real stats, clipped to the last
    ''' rank. With an empty list StatStop becomes -1 and the table loop draws nothing.
    ''' </summary>
    Public Sub SetStartStopM()
        glEncData.StatStart = 1
        If glEncyclopedia.RealStats = True Then
            glEncData.StatStop = 20
        Else
            glEncData.StatStop = 40
        End If
        If glEncData.StatStop > glEncStatsSort.Count - 1 Then
            glEncData.StatStop = glEncStatsSort.Count - 1
        End If


    End Sub


End Module
