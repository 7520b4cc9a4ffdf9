' Builds the encyclopedia's HTML website by running a fixed sequence of page generators while
' showing a numbered progress list. Create_HTML prepares the display area, deletes the old output
' folder and empties the player-ID list, then calls each generator group in turn.
' Create_HTMLUpdate draws the progress grid on its row-0 call and writes one message into each
' later row. Both share wpHeader, so Create_HTML must create it and report row 0 before any other
' row. Playoff mode writes to its own folder, skips franchises without playoffs and the award
' pages, and uses one fewer progress row.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports System.Windows.Media

Module Enc_HTML_Create
    ''' <summary>
    ''' Holds the progress grid as its first child; Create_HTML creates it and Create_HTMLUpdate
    ''' reads it.
    ''' </summary>
    Dim wpHeader As WrapPanel

    Public Sub Create_HTML()
        wpHeader = New WrapPanel
        Mouse.OverrideCursor = Cursors.Wait
        wpHeader = New WrapPanel

        With glSeasonW.stk_Encyclopedia_Create

            .HorizontalAlignment = HorizontalAlignment.Stretch
            .VerticalAlignment = VerticalAlignment.Stretch
            .Width = glSeasonW.ActualWidth
            .Height = glSeasonW.ActualHeight

            .Children.Clear()
            .Children.Add(wpHeader)
            wpHeader.HorizontalAlignment = HorizontalAlignment.Center

        End With

        glSeasonW.dp_EncMenu.Visibility = Visibility.Collapsed
        Display_Enc_BookCover.HideShowEnc(3)

        DoEvents()
        ' The folder name is the trimmed encyclopedia name, and the _playoffs suffix keeps the
        ' playoff site apart from the regular-season one.
        Dim strPath As String = glUserPath + "\EncHTML\" & Trim(glData.Encname)
        If glEncyclopedia.Playoff Then
            strPath = glUserPath + "\EncHTML\" & Trim(glData.Encname) & "_playoffs"
        End If

        Create_HTMLUpdate("CREATING WEBSITE", 0)

        Create_HTMLUpdate("Deleting Existing Output", 1)
        ' The whole folder is removed recursively; a failed delete is swallowed and generation
        ' goes on.
        If IO.Directory.Exists(strPath) Then
            Try
                Dim objPath As New IO.DirectoryInfo(strPath)
                objPath.Delete(True)
            Catch
            End Try
        End If
        ' Emptied here and read again only at the player step, so the player pages come from IDs
        ' added by the generators called in between.
        glEncData.HTMLUID.Clear()

        ' Row 1 already shows the delete message, and each section below takes the next row. That
        ' gives rows 2 to 10 in the regular season and 2 to 9 in playoffs, matching the numbered
        ' rows drawn by Create_HTMLUpdate.
        Dim rowno As Integer = 1

        'FRANCHISE DISPLAY
        rowno += 1
        Create_HTMLUpdate("Creating Franchise Pages", rowno)
        ' Index 0 is never processed, and in playoff mode a franchise with zero playoffs gets no
        ' page.
        For f = 1 To glEncFranchise.Count - 1
            Dim bRet As Boolean = True
            If glEncyclopedia.Playoff Then
                If glEncFranchise(f).Playoffs = 0 Then bRet = False
            End If
            If bRet = True Then
                WebEncFranchise(f)
            End If
        Next

        'CAREER STATISTICS
        glEncData.HTMLColor = 0
        rowno += 1
        Create_HTMLUpdate("Creating Statistics Pages", rowno)
        WebEncCareerStats()

        Dim iPosition As Integer = 1
        ' Selects the second index of Highlights: 1 for the regular season, 2 for playoffs.
        If glEncyclopedia.Playoff Then iPosition = 2

        'HIGHLIGHTS
        rowno += 1
        Create_HTMLUpdate("Creating Highlight Pages", rowno)

        If glEncyclopedia.Highlights(8, iPosition) = True Then ShowEncHTMLHighlightsStreaks()
        EncHTMLBatHighlights()
        EncHTMLPitchHighlights()
        EncHTMLFieldHighlights()
        EncHTMLTeamHighlights()

        'LEADERS
        rowno += 1
        Create_HTMLUpdate("Creating Leader Pages", rowno)

        ShowEncHTMLLeadersBatting()
        ShowEncHTMLLeadersBattingSeason()
        ShowEncHTMLLeadersPitching()
        ShowEncHTMLLeadersPitchingSeason()

        'AWARDS
        If glEncyclopedia.Playoff = False Then
            ' Awards run only outside playoff mode, which is why the playoff list has one fewer
            ' row.
            rowno += 1
            Create_HTMLUpdate("Creating Award Pages", rowno)
            EncHTMLBattingAwards()
            EncHTMLPitchingAwards()
            EncHTMLFieldingAwards()
        End If

        'MANAGERS
        rowno += 1
        Create_HTMLUpdate("Creating Manager Pages", rowno)

        ShowEncHTMLCareerManager()

        'FRANCHISE STATS
        rowno += 1
        Create_HTMLUpdate("Creating Franchise Statistics Pages", rowno)

        ShowEncHTMLFranchiseCareerBatting()
        ShowEncHTMLFranchiseCareerPitching()
        ShowEncHTMLFranchiseSeasonPitching()
        ShowEncHTMLFranchiseSeasonBatting()
        ShowEncHTMLFranchiseRecords()
        ShowEncHTMLFranchiseRecordsSeason()

        'PLAYERS

        rowno += 1
        Create_HTMLUpdate("Creating " & CStr(glEncData.HTMLUID.Count) & " Player Pages", rowno)

        For i = 0 To glEncData.HTMLUID.Count - 1
            WebEncPlayer(CInt(glEncData.HTMLUID.Item(i)))
        Next i

        rowno += 1

        Create_HTMLUpdate("Creating Summary Page", rowno)
        ShowEncHTMLSummary()

        ShowEncContents()

        Mouse.OverrideCursor = Nothing

    End Sub

    ''' <summary>
    ''' With iRow 0 it builds a fresh grid: the header in row 0, column 1, numbered labels in column
    ''' 0, blue underlines and two red vertical rules. Any other iRow reuses that grid and writes
    ''' the message into column 1 of that row.
    ''' </summary>
    Public Sub Create_HTMLUpdate(ByVal bMessage As String, ByVal iRow As Integer)

        Dim gr As New Grid

        If iRow = 0 Then
            wpHeader.Children.Clear()

            gr.Background = New SolidColorBrush(Color.FromRgb(250, 242, 131))
            SetGrid(gr, 11, 2, CSng(glSeasonW.ActualHeight / 35), "16")
            ' Regular season uses 11 grid rows (header plus 10 numbers); playoffs re-set the grid
            ' to 10 rows and 9 numbers, matching the steps Create_HTML reports.
            Dim iRows As Integer = 10
            If glEncyclopedia.Playoff = True Then
                SetGrid(gr, 10, 2, CSng(glSeasonW.ActualHeight / 35), "16")
                iRows = 9
            End If

            gr.Width = glSeasonW.ActualWidth / 4
            gr.Margin = New Thickness(GetThickness(8))
            AddGridTBNew(gr, " " & bMessage, Brushes.Black, 0, 1, "LB", 14, 1, 1, "", "")

            wpHeader.Children.Add(gr)
            Dim bord As New Border

            For z = 0 To iRows - 1
                ' Label z+1 sits in row z+1, so message row r lines up with number r.
                AddGridTBNew(gr, Format(z + 1, "") & ":   ", Brushes.Black, z + 1, 0, "R", 12, 1, 1, "", "")
                bord = New Border
                bord.BorderBrush = Brushes.LightBlue
                bord.BorderThickness = New Thickness(0, 0, 0, GetThickness(1))
                ' Underlining row z puts a line below the header and below each numbered row up to
                ' iRows-1.
                Grid.SetRow(bord, z)
                Grid.SetColumnSpan(bord, 2)
                bord.HorizontalAlignment = HorizontalAlignment.Stretch
                gr.Children.Add(bord)
            Next

            bord = New Border
            bord.BorderBrush = Brushes.PaleVioletRed
            bord.BorderThickness = New Thickness(0, 0, GetThickness(1), 0)
            Grid.SetRow(bord, 0)
            ' A span of 99 exceeds the row count, so the rule covers every row.
            Grid.SetRowSpan(bord, 99)
            bord.HorizontalAlignment = HorizontalAlignment.Stretch
            gr.Children.Add(bord)

            bord = New Border
            bord.BorderBrush = Brushes.PaleVioletRed
            bord.BorderThickness = New Thickness(0, 0, GetThickness(1), 0)
            Grid.SetRow(bord, 0)
            ' The right margin pulls this second rule left of the first, giving a double line.
            bord.Margin = New Thickness(0, 0, GetThickness(4), 0)
            Grid.SetRowSpan(bord, 99)
            bord.HorizontalAlignment = HorizontalAlignment.Stretch
            gr.Children.Add(bord)


        Else
            ' Depends on an earlier row-0 call in this run, since that call is what adds the grid
            ' to the panel.
            gr = CType(wpHeader.Children(0), Grid)
            AddGridTBNew(gr, " " & bMessage, Brushes.Black, iRow, 1, "L", 14, 1, 1, "", "")

        End If

        ' Runs after each update so the new text can show between the long steps on this thread.
        gr.Refresh()

    End Sub

End Module
