' Draws the highlight tables on glSeasonW.g_EncHighlights, with one Show routine for each
' category. The category is chosen by glEncFilter.Pos from 1 to 7: batters, fielders, bases,
' two-team scores, pitchers, defense and hit streaks. Each Show routine resets the outer grid
' through SetNewHighlight and puts a title in row 0. It then fills an inner grid in row 1 with
' entries taken in glEncStatsSort order, one clickable row border per entry, and ends with
' AddHighlightFooter. The footer's PREV and NEXT links call HighlightMinus and HighlightPlus,
' which move glEncData.StatStart and StatStop and redraw through the same Pos dispatch. The
' pitcher view fits a variable number of entries per page, so it keeps its page starts in the
' module fields below.
Option Strict Off
Option Explicit On

Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Media
Imports System.Windows.Input

Module Display_Enc_Highlights
    ''' <summary>
    ''' Current page number of the pitcher view, counted from 1; it is set to 1 only when
    ''' ShowEncHighlights5 is called with bFirst True, and the paging links then add or subtract 1.
    ''' </summary>
    Private mThisPage As Integer
    ''' <summary>
    ''' Start index into glEncStatsSort for each pitcher page, indexed by page number, so element 0
    ''' is never read; ShowEncHighlights5 grows it with ReDim Preserve once a page number passes the
    ''' upper bound of 10.
    ''' </summary>
    Dim mStartPages(10) As Integer
    ''' <summary>
    ''' Set True by ShowEncHighlights5 only when the last sorted entry fits on the page just drawn;
    ''' while it is False, AddHighlightFooter offers a NEXT link in the pitcher view.
    ''' </summary>
    Dim mFinished As Boolean = False
    ''' <summary>
    ''' Prepares the outer highlight grid that every Show routine draws into, and sizes it from the
    ''' window's current ActualWidth and ActualHeight, so a resize is only picked up on the next
    ''' redraw.
    ''' </summary>
    Public Sub SetNewHighlight()
        SetGridE(glSeasonW.g_EncHighlights, 2, 1, 0, "1", True)
        ' Row 0 holds the title, and the footer links are also placed in row 0; its height is one
        ' thirtieth of the window height, e.g. 900 pixels gives a 30-pixel title row.
        glSeasonW.g_EncHighlights.RowDefinitions(0).Height = New GridLength(glSeasonW.ActualHeight / 30)
        With glSeasonW.g_EncHighlights
            .Margin = New Thickness(GetThickness(3), GetThickness(0), GetThickness(3), GetThickness(10))
            .HorizontalAlignment = HorizontalAlignment.Stretch
            .VerticalAlignment = VerticalAlignment.Stretch
            ' Slightly narrower than the window, at 0.99 of its width, so the margins set above do
            ' not push the grid past the window edge.
            .Width = glSeasonW.ActualWidth * 0.99
            .Height = glSeasonW.ActualHeight
        End With
    End Sub
    ''' <summary>
    ''' Hit streak table: each entry spans a range of dates rather than one game, so it has its own
    ''' team and date columns and no box score link.
    ''' </summary>
    Public Sub ShowEncHighlights7()
        'Hitstreaks
        SetNewHighlight()
        Dim sHeader As String = ""
        ' Title across the top of the outer grid, built from the name, two fGetRP() results and
        ' GetHighlightxml for the current sort.
        AddGridTBNew(glSeasonW.g_EncHighlights, glData.Encname & fGetRP() & fGetRP() & " " & GetHighlightxml(glEncFilter.Sort, False), Brushes.Black, 0, 0, "CBF", 20, 1, 99, "", "")
        Dim g As New Grid
        ' The inner table goes in row 1 of the outer grid, under the title row.
        glSeasonW.g_EncHighlights.Children.Add(g) : Grid.SetRow(g, 1)
        SetGrid(g, 42, 13, glSeasonW.ActualHeight / 47, "1111111111111111111111111111111111111111111111111111111111111")
        g.HorizontalAlignment = HorizontalAlignment.Center
        For i As Integer = 0 To g.ColumnDefinitions.Count - 1
            Select Case i
                ' Rank, player, team and the two date columns size to their text; every other
                ' column gets a fixed width of one thirtieth of the window.
                Case 0, 2, 3, 11, 12
                    g.ColumnDefinitions(i).Width = New GridLength(1, GridUnitType.Auto)
                Case Else
                    g.ColumnDefinitions(i).Width = New GridLength(glSeasonW.ActualWidth / 30)
            End Select
        Next i
        ' Overrides the fixed width the loop gave column 1, so the streak column also sizes to its
        ' contents.
        g.ColumnDefinitions(1).Width = New GridLength(1, GridUnitType.Auto)
        g.HorizontalAlignment = HorizontalAlignment.Center
        ' The leading "*" makes element 0 empty, which is the header of the rank column; the 13
        ' elements match the 13 grid columns one for one.
        Dim Head() As String = Split("*Streak*" & " " & " Player" & "*Team" & "*AB*R*H*2B*3B*HR*RBI*Start*End", "*")
        For i As Integer = 0 To UBound(Head)
            Select Case i
                Case 0, 2, 3, 11, 12
                    AddGridTBNew(g, Head(i), Brushes.Black, 0, i, "LB", 12, 1, 1, "", "")
                Case Else
                    AddGridTBNew(g, Head(i), Brushes.Black, 0, i, "CB", 12, 1, 1, "", "")
            End Select
        Next i
        ' Draws only the current page range; each entry's grid row is its offset from StatStart
        ' plus 1 for the header, so StatStart 41 lands in row 1.
        For i As Integer = glEncData.StatStart To glEncData.StatStop
            With glEncHitStreaks(glEncStatsSort(i))
                Dim r As Integer = i - glEncData.StatStart
                Dim s As String = "  " & Trim(glEncUID(.UID).sName)
                s &= ", " & glEncUID(.UID).cName
                ' The number shown is the absolute sort position i, not the row on the page, so
                ' numbering carries on across pages.
                AddGridTB(g, i & ". ", Brushes.Black, 1 + r, 0, "R", 12, 1, 1, "", "")
                AddGridTB(g, s, Brushes.Black, 1 + r, 2, "L9", 12, 1, 1, "", "")
                ' HighStat holds the streak value itself here and is shown in column 1, whereas
                ' the other views use HighStat to pick a stat column to bold.
                AddGridTB(g, .HighStat, Brushes.Black, 1 + r, 1, "CB", 12, 1, 1, "", "")
                Dim sT As String = ""
                ' A streak can cover up to four teams; each Team slot greater than 0 is added,
                ' joined by "/", e.g. slots 5, 0, 8, 0 give "Team5/Team8".
                For j As Integer = 0 To 3
                    If .Team(j) > 0 Then
                        If sT <> "" Then sT &= "/"
                        sT &= glEncTeams(.Team(j)).sName
                    End If
                Next
                AddGridTB(g, sT, Brushes.Black, 1 + r, 3, "L9", 12, 1, 1, "", "")
                ' Stat values Data(1) to Data(7) of the first StatsNew record fill columns 4 to
                ' 10, under AB through RBI.
                For j As Integer = 1 To 7
                    Dim t As String = Format(.StatsNew(0).Data(j), "")
                    AddGridTB(g, t, Brushes.Black, 1 + r, 3 + j, "C", 12, 1, 1, "", "")
                Next j
                ' Index 1 of Month, Day and Year is the streak start and index 2 is the end; both
                ' are shown as month/day/year.
                AddGridTB(g, .Month(1) & "/" & .Day(1) & "/" & .Year(1), Brushes.Black, 1 + r, 11, "L9", 12, 1, 1, "", "")
                AddGridTB(g, .Month(2) & "/" & .Day(2) & "/" & .Year(2), Brushes.Black, 1 + r, 12, "L9", 12, 1, 1, "", "")
                ' Passing 0 as the id makes AddHighlightBorder skip the click handler, so streak
                ' rows do not open a box score.
                g.Children.Add(AddHighlightBorder(1 + r, 0))
            End With
        Next i
        AddHighlightFooter()
    End Sub
    ''' <summary>
    ''' Batting highlights: one game per row, with the player's seven batting stats, the two teams,
    ''' the date and the result; the row opens that game's box score.
    ''' </summary>
    Public Sub ShowEncHighlights1()
        'Batters
        SetNewHighlight()
        Dim sHeader As String = ""
        AddGridTBNew(glSeasonW.g_EncHighlights, glData.Encname & fGetRP() & " " & GetHighlightxml(glEncFilter.Sort, False), Brushes.Black, 0, 0, "CBF", 20, 1, 99, "", "")
        Dim g As New Grid
        glSeasonW.g_EncHighlights.Children.Add(g) : Grid.SetRow(g, 1)
        SetGrid(g, 42, 15, glSeasonW.ActualHeight / 47, "1111111111111111111111111111111111111111111111111111111111111")
        g.HorizontalAlignment = HorizontalAlignment.Center
        For i As Integer = 0 To g.ColumnDefinitions.Count - 1
            Select Case i
                ' Rank, player and the columns from 9 on size to their text; columns 2 to 8 hold
                ' the seven numeric stats at one thirtieth of the window width each.
                Case 0, 1, 9 To 14
                    g.ColumnDefinitions(i).Width = New GridLength(1, GridUnitType.Auto)
                Case 2 To 8
                    g.ColumnDefinitions(i).Width = New GridLength(glSeasonW.ActualWidth / 30)
            End Select
        Next i
        g.ColumnDefinitions(1).Width = New GridLength(1, GridUnitType.Auto)
        g.HorizontalAlignment = HorizontalAlignment.Center
        ' The trailing "*" adds an empty 14th header; sorts 6 and 10 replace it with "Note"
        ' because those sorts also fill column 13 with the entry's text.
        Dim Head() As String = Split("*Player*AB*R*H*2B*3B*HR*RBI*For*Against*on*Result*", "*")
        Select Case glEncFilter.Sort
            Case 6, 10
                Head = Split("*Player*AB*R*H*2B*3B*HR*RBI*For*Against*on*Result*Note", "*")
        End Select

        For i As Integer = 0 To UBound(Head)
            Select Case i
                Case 0, 1, 9 To 13
                    AddGridTBNew(g, Head(i), Brushes.Black, 0, i, "LB", 12, 1, 1, "", "")
                Case Else
                    AddGridTBNew(g, Head(i), Brushes.Black, 0, i, "CB", 12, 1, 1, "", "")
            End Select
        Next i
        For i As Integer = glEncData.StatStart To glEncData.StatStop
            With glEncHighlights(glEncStatsSort(i))
                Dim r As Integer = i - glEncData.StatStart
                Dim s As String = " " & Trim(glEncUID(.UID).sName)
                s &= ", " & glEncUID(.UID).cName
                AddGridTB(g, i & ". ", Brushes.Black, 1 + r, 0, "R", 12, 1, 1, "", "")
                AddGridTB(g, s, Brushes.Black, 1 + r, 1, "L9", 12, 1, 1, "", "")
                ' The stat whose index equals HighStat gets "B" added to its format flags, the
                ' same flag the headers use for bold, so the stat that earned the entry stands
                ' out.
                For j As Integer = 1 To 7
                    Dim sB As String = ""
                    If j = .HighStat Then sB = "B"
                    Dim t As String = Format(.StatsNew(0).Data(j), "")
                    AddGridTB(g, t, Brushes.Black, 1 + r, 1 + j, "C" & sB, 12, 1, 1, "", "")
                Next j
                Debug.Print(glEncTeams(glEncGames(.GID).Teams(0)).Name & "," & glEncTeams(glEncGames(.GID).Teams(1)).Name & "," & glEncTeams(.GameTeam).Name)
                ' The entry's own team goes under "For" and the opponent under "Against"; if
                ' GameTeam matches neither side of the game, both cells are left empty.
                If .GameTeam = glEncGames(.GID).Teams(0) Then
                    AddGridTB(g, glEncTeams(glEncGames(.GID).Teams(0)).Name, Brushes.Black, 1 + r, 9, "L9", 12, 1, 1, "", "")
                    AddGridTB(g, glEncTeams(glEncGames(.GID).Teams(1)).Name, Brushes.Black, 1 + r, 10, "L9", 12, 1, 1, "", "")
                ElseIf .GameTeam = glEncGames(.GID).Teams(1) Then
                    AddGridTB(g, glEncTeams(glEncGames(.GID).Teams(1)).Name, Brushes.Black, 1 + r, 9, "L9", 12, 1, 1, "", "")
                    AddGridTB(g, glEncTeams(glEncGames(.GID).Teams(0)).Name, Brushes.Black, 1 + r, 10, "L9", 12, 1, 1, "", "")
                End If
                With glEncGames(.GID)
                    AddGridTB(g, .Month & "/" & .Day & "/" & .Year, Brushes.Black, 1 + r, 11, "L9", 12, 1, 1, "", "")
                    ' Winner is used as a 0 or 1 index into Teams and Runs, and the entry's team
                    ' score is always listed first. With Winner 0, Runs(0) 5 and Runs(1) 3, the
                    ' winning side reads "W 5-3" and the losing side "L 3-5".
                    If glEncHighlights(glEncStatsSort(i)).GameTeam = .Teams(.Winner) Then
                        AddGridTB(g, "W " & .Runs(.Winner) & "-" & .Runs(1 - .Winner), Brushes.Black, 1 + r, 12, "L9", 12, 1, 1, "", "")
                    Else
                        AddGridTB(g, "L " & .Runs(1 - .Winner) & "-" & .Runs(.Winner), Brushes.Black, 1 + r, 12, "L9", 12, 1, 1, "", "")
                    End If
                End With
                Select Case glEncFilter.Sort
                    Case 6, 10
                        AddGridTB(g, .Text, Brushes.Black, 1 + r, 13, "L9", 12, 1, 1, "", "")
                End Select
                ' The row border carries the game id, so clicking anywhere on the row opens that
                ' game's box score.
                g.Children.Add(AddHighlightBorder(1 + r, .GID))
            End With
        Next i
        AddHighlightFooter()
    End Sub
    ''' <summary>
    ''' Defensive play highlights: the Text field names up to three players, and each row shows them
    ''' with the teams, date and result of the game.
    ''' </summary>
    Public Sub ShowEncHighlights6()
        'Defense
        SetNewHighlight()
        Dim sHeader As String = ""
        AddGridTBNew(glSeasonW.g_EncHighlights, glData.Encname & fGetRP() & " " & GetHighlightxml(glEncFilter.Sort, False), Brushes.Black, 0, 0, "CBF", 20, 1, 99, "", "")
        Dim g As New Grid
        glSeasonW.g_EncHighlights.Children.Add(g) : Grid.SetRow(g, 1)
        SetGrid(g, 42, 6, glSeasonW.ActualHeight / 47, "1111111111111111111111111111111111111111111111111111111111111")
        g.HorizontalAlignment = HorizontalAlignment.Center
        For i As Integer = 0 To g.ColumnDefinitions.Count - 1
            ' Every column sizes to its contents here, because there are no numeric stat columns.
            g.ColumnDefinitions(i).Width = New GridLength(1, GridUnitType.Auto)
        Next i
        g.ColumnDefinitions(1).Width = New GridLength(1, GridUnitType.Auto)
        g.HorizontalAlignment = HorizontalAlignment.Center
        Dim Head() As String = Split("*Fielders*For*Against*on*Result", "*")
        For i As Integer = 0 To UBound(Head)
            AddGridTBNew(g, Head(i), Brushes.Black, 0, i, "LB", 12, 1, 1, "", "")
        Next
        For i As Integer = glEncData.StatStart To glEncData.StatStop
            With glEncHighlights(glEncStatsSort(i))
                Dim s As String = ""
                ' Text is split on ":"; fields 1 to 3 are read as player ids, so Text must have at
                ' least four fields and those three must be numeric, or the indexing or CDbl
                ' fails. Field 0 is not read.
                Dim Name() As String = Split(.Text, ":")
                Dim r As Integer = i - glEncData.StatStart
                For j As Integer = 1 To 3
                    Dim k As Boolean = True
                    ' Skips an id already seen in an earlier field, so "x:12:12:7" lists player 12
                    ' once and then player 7.
                    For m As Integer = 1 To j - 1
                        If Name(m) = Name(j) Then
                            k = False : Exit For
                        End If
                    Next m
                    ' An id of 0 leaves that slot empty; the names that remain are joined with " -
                    ' " in the order "cName sName".
                    If k And CDbl(Name(j)) > 0 Then
                        If s <> "" Then s &= " - "
                        s &= glEncUID(CInt(Name(j))).cName & " " & glEncUID(CInt(Name(j))).sName
                    End If
                Next j
                AddGridTB(g, i & ". ", Brushes.Black, 1 + r, 0, "R", 12, 1, 1, "", "")
                AddGridTB(g, s, Brushes.Black, 1 + r, 1, "L9", 12, 1, 1, "", "")
                ' Same For and Against rule as the other views, shifted to columns 2 and 3.
                If .GameTeam = glEncGames(.GID).Teams(0) Then
                    AddGridTB(g, glEncTeams(glEncGames(.GID).Teams(0)).Name, Brushes.Black, 1 + r, 2, "L9", 12, 1, 1, "", "")
                    AddGridTB(g, glEncTeams(glEncGames(.GID).Teams(1)).Name, Brushes.Black, 1 + r, 3, "L9", 12, 1, 1, "", "")
                ElseIf .GameTeam = glEncGames(.GID).Teams(1) Then
                    AddGridTB(g, glEncTeams(glEncGames(.GID).Teams(1)).Name, Brushes.Black, 1 + r, 2, "L9", 12, 1, 1, "", "")
                    AddGridTB(g, glEncTeams(glEncGames(.GID).Teams(0)).Name, Brushes.Black, 1 + r, 3, "L9", 12, 1, 1, "", "")
                End If
                With glEncGames(.GID)
                    AddGridTB(g, .Month & "/" & .Day & "/" & .Year, Brushes.Black, 1 + r, 4, "L9", 12, 1, 1, "", "")
                    If glEncHighlights(glEncStatsSort(i)).GameTeam = .Teams(.Winner) Then
                        AddGridTB(g, "W " & .Runs(.Winner) & "-" & .Runs(1 - .Winner), Brushes.Black, 1 + r, 5, "L9", 12, 1, 1, "", "")
                    Else
                        AddGridTB(g, "L " & .Runs(1 - .Winner) & "-" & .Runs(.Winner), Brushes.Black, 1 + r, 5, "L9", 12, 1, 1, "", "")
                    End If
                End With
                g.Children.Add(AddHighlightBorder(1 + r, .GID))
            End With
        Next i
        AddHighlightFooter()
    End Sub
    ''' <summary>
    ''' Pitching highlights: an entry can list several pitchers, one grid row each, so a page holds
    ''' a varying number of entries. Page starts are therefore recorded as pages are drawn rather
    ''' than computed from StatStart.
    ''' </summary>
    Public Sub ShowEncHighlights5(bFirst As Boolean)
        'Pitchers
        If bFirst Then
            mThisPage = 1 : mStartPages(1) = 1
            mFinished = False
        End If
        SetNewHighlight()
        Dim sHeader As String = ""
        AddGridTBNew(glSeasonW.g_EncHighlights, glData.Encname & fGetRP() & " " & GetHighlightxml(glEncFilter.Sort, False), Brushes.Black, 0, 0, "CBF", 20, 1, 99, "", "")
        Dim g As New Grid
        glSeasonW.g_EncHighlights.Children.Add(g) : Grid.SetRow(g, 1)
        SetGrid(g, 42, 16, glSeasonW.ActualHeight / 47, "1111111111111111111111111111111111111111111111111111111111111")
        g.HorizontalAlignment = HorizontalAlignment.Center
        For i As Integer = 0 To g.ColumnDefinitions.Count - 1
            Select Case i
                Case 0, 1, 9 To 14
                    g.ColumnDefinitions(i).Width = New GridLength(1, GridUnitType.Auto)
                Case 2 To 8
                    g.ColumnDefinitions(i).Width = New GridLength(glSeasonW.ActualWidth / 30)
            End Select
        Next i
        g.ColumnDefinitions(1).Width = New GridLength(1, GridUnitType.Auto)
        g.HorizontalAlignment = HorizontalAlignment.Center
        Dim Head() As String = Split("*Player*IP*H*R*ER*BB*SO*HR*For*Against*on*Result**", "*")
        If glEncFilter.Sort = 23 Then
            Head = Split("*Player*IP*H*R*ER*BB*SO*HR*For*Against*on*Result*Note", "*")
        End If
        For i As Integer = 0 To UBound(Head)
            Select Case i
                Case 0, 1, 9 To 14
                    AddGridTBNew(g, Head(i), Brushes.Black, 0, i, "LB", 12, 1, 1, "", "")
                Case Else
                    AddGridTBNew(g, Head(i), Brushes.Black, 0, i, "CB", 12, 1, 1, "", "")
            End Select
        Next
        Dim Row As Integer = 0
        mFinished = False
        ' Runs from the page's recorded start toward the end of the list and stops at the first
        ' entry that does not fit; StatStart and StatStop are not read here.
        For i As Integer = mStartPages(mThisPage) To glEncStatsSort.Count - 1
            With glEncHighlights(glEncStatsSort(i))
                ' Checks before drawing whether the whole entry fits in 40 data rows. With Row 38,
                ' a three-pitcher entry gives 41 and becomes the start of the next page, while a
                ' two-pitcher entry gives 40 and still fits in rows 39 and 40.
                If Row + .StatsNew.Count > 40 Then
                    ' Makes room when the next page number passes the array's upper bound;
                    ' Preserve keeps the starts already recorded for earlier pages.
                    If mThisPage + 1 > UBound(mStartPages) Then ReDim Preserve mStartPages(mThisPage + 1)
                    mStartPages(mThisPage + 1) = i : Exit For
                Else
                    ' Reached only when the last sorted entry fits, so the footer then drops the
                    ' NEXT link.
                    If i = glEncStatsSort.Count - 1 Then mFinished = True
                End If
                ' Row counts the grid rows used, so the first entry of a page goes in row 1, under
                ' the header.
                Row += 1
                AddGridTB(g, i & ". ", Brushes.Black, Row, 0, "R", 12, 1, 1, "", "")
                If .GameTeam = glEncGames(.GID).Teams(0) Then
                    AddGridTB(g, glEncTeams(glEncGames(.GID).Teams(0)).Name, Brushes.Black, Row, 9, "L9", 12, 1, 1, "", "")
                    AddGridTB(g, glEncTeams(glEncGames(.GID).Teams(1)).Name, Brushes.Black, Row, 10, "L9", 12, 1, 1, "", "")
                ElseIf .GameTeam = glEncGames(.GID).Teams(1) Then
                    AddGridTB(g, glEncTeams(glEncGames(.GID).Teams(1)).Name, Brushes.Black, Row, 9, "L9", 12, 1, 1, "", "")
                    AddGridTB(g, glEncTeams(glEncGames(.GID).Teams(0)).Name, Brushes.Black, Row, 10, "L9", 12, 1, 1, "", "")
                End If
                ' Column 13 carries the entry's text under "Note" for sort 23; for other sorts
                ' that header is empty, but the text is still written.
                AddGridTB(g, .Text, Brushes.Black, Row, 13, "L9", 12, 1, 1, "", "")
                With glEncGames(.GID)
                    AddGridTB(g, .Month & "/" & .Day & "/" & .Year, Brushes.Black, Row, 11, "L9", 12, 1, 1, "", "")
                    If glEncHighlights(glEncStatsSort(i)).GameTeam = .Teams(.Winner) Then
                        AddGridTB(g, "W " & .Runs(.Winner) & "-" & .Runs(1 - .Winner), Brushes.Black, Row, 12, "L9", 12, 1, 1, "", "")
                    Else
                        AddGridTB(g, "L " & .Runs(1 - .Winner) & "-" & .Runs(.Winner), Brushes.Black, Row, 12, "L9", 12, 1, 1, "", "")
                    End If
                End With
                ' Keeps the first row of this entry so the border can start there after Row has
                ' moved on for the later pitchers.
                Dim r As Integer = Row
                For j As Integer = 0 To .StatsNew.Count - 1
                    ' Data(0) of each StatsNew record is the pitcher's index into glEncUID, so
                    ' every pitcher in the entry gets a row labelled with their own name.
                    Dim sM As String = " " & Trim(glEncUID(CInt(.StatsNew(j).Data(0))).sName)
                    sM &= ", " & glEncUID(CInt(.StatsNew(j).Data(0))).cName
                    AddGridTB(g, sM, Brushes.Black, Row, 1, "L9", 12, 1, 1, "", "")
                    For k As Integer = 1 To 7
                        Dim sB As String = ""
                        If k = .HighStat Then sB = "B"
                        Dim t As String = Format(.StatsNew(j).Data(k), "")
                        ' The IP value is stored in outs: n is the whole innings and x the
                        ' leftover outs. For example, 20 outs gives n 6 and x 2, shown as "6.2",
                        ' and 18 outs shows as "6".
                        If k = 1 Then
                            Dim n As Integer = Math.Floor(.StatsNew(j).Data(k) / 3)
                            Dim x As Integer = (.StatsNew(j).Data(k) - n * 3)
                            t = Format(n, "")
                            If x > 0 Then t &= "." & Format(x, "")
                        End If
                        AddGridTB(g, t, Brushes.Black, Row, 1 + k, "C" & sB, 12, 1, 1, "", "")
                    Next k
                    ' Moves down for each pitcher except the last, because the outer loop adds 1
                    ' for the next entry; a one-pitcher entry never moves here.
                    If .StatsNew.Count - 1 > 0 And j <> .StatsNew.Count - 1 Then
                        Row += 1
                    End If
                Next j
                ' The border spans all the pitcher rows of the entry, so a click on any of them
                ' opens the same game.
                g.Children.Add(AddHighlightBorder(r, .GID, .StatsNew.Count))
            End With
        Next i
        AddHighlightFooter()
    End Sub
    ''' <summary>
    ''' Game score highlights: each entry takes two grid rows, one per team, showing runs, hits and
    ''' errors, with the entry's team in bold.
    ''' </summary>
    Public Sub ShowEncHighlights4()
        '2 game
        SetNewHighlight()
        Dim sHeader As String = ""
        AddGridTBNew(glSeasonW.g_EncHighlights, glData.Encname & fGetRP() & " " & GetHighlightxml(glEncFilter.Sort, False), Brushes.Black, 0, 0, "CBF", 20, 1, 99, "", "")
        Dim g As New Grid
        glSeasonW.g_EncHighlights.Children.Add(g) : Grid.SetRow(g, 1)
        SetGrid(g, 42, 8, glSeasonW.ActualHeight / 47, "1111111111111111111111111111111111111111111111111111111111111")
        g.HorizontalAlignment = HorizontalAlignment.Center
        For i As Integer = 0 To g.ColumnDefinitions.Count - 1
            Select Case i
                Case 0, 2, 3, 7
                    g.ColumnDefinitions(i).Width = New GridLength(1, GridUnitType.Auto)
                Case 1, 4 To 6
                    ' The rank column and the R, H and E columns get one twentieth of the window
                    ' width; the team, extra-innings and "On" columns size to their text.
                    g.ColumnDefinitions(i).Width = New GridLength(glSeasonW.ActualWidth / 20)
            End Select
        Next i
        g.HorizontalAlignment = HorizontalAlignment.Center
        ' Eight headers for eight columns: rank and the entry's value have none, and column 3,
        ' which holds the extra innings count, has none either.
        Dim Head() As String = Split("**Team**R*H*E*On", "*")
        For i As Integer = 0 To UBound(Head)
            Select Case i
                Case 0, 2, 7
                    AddGridTBNew(g, Head(i), Brushes.Black, 0, i, "LB", 12, 1, 1, "", "")
                Case Else
                    AddGridTBNew(g, Head(i), Brushes.Black, 0, i, "CB", 12, 1, 1, "", "")
            End Select
        Next
        For i As Integer = glEncData.StatStart To glEncData.StatStop
            With glEncHighlights(glEncStatsSort(i))
                ' Each entry uses two grid rows, so offsets step by 2; this is why HighlightPlus
                ' and HighlightMinus page by 20 entries in this view, filling the same 40 rows.
                Dim r As Integer = (i - glEncData.StatStart) * 2
                ' The rank and the value in Data(0) pass 2 where single-row cells pass 1, which
                ' places them across the entry's two-row block.
                AddGridTB(g, i & ". ", Brushes.Black, 1 + r, 0, "R", 12, 2, 1, "", "")
                AddGridTB(g, .StatsNew(0).Data(0), Brushes.Black, 1 + r, 1, "CB", 14, 2, 1, "", "")
                Dim s As String = ""
                ' Teams(0) always goes on the first row and Teams(1) on the second; only the flags
                ' differ, with "LB9" bolding whichever side is GameTeam.
                If .GameTeam = glEncGames(.GID).Teams(0) Then
                    AddGridTB(g, glEncTeams(glEncGames(.GID).Teams(0)).Name, Brushes.Black, 1 + r, 2, "LB9", 12, 1, 1, "", "")
                    AddGridTB(g, glEncTeams(glEncGames(.GID).Teams(1)).Name, Brushes.Black, 2 + r, 2, "L9", 12, 1, 1, "", "")
                ElseIf .GameTeam = glEncGames(.GID).Teams(1) Then
                    AddGridTB(g, glEncTeams(glEncGames(.GID).Teams(0)).Name, Brushes.Black, 1 + r, 2, "L9", 12, 1, 1, "", "")
                    AddGridTB(g, glEncTeams(glEncGames(.GID).Teams(1)).Name, Brushes.Black, 2 + r, 2, "LB9", 12, 1, 1, "", "")
                Else
                    AddGridTB(g, glEncTeams(glEncGames(.GID).Teams(0)).Name, Brushes.Black, 1 + r, 2, "L9", 12, 1, 1, "", "")
                    AddGridTB(g, glEncTeams(glEncGames(.GID).Teams(1)).Name, Brushes.Black, 2 + r, 2, "L9", 12, 1, 1, "", "")
                End If
                ' An innings count above 9 is shown beside the teams, e.g. "(11)" for an
                ' eleven-inning game.
                If glEncGames(.GID).Inns > 9 Then AddGridTB(g, "(" & glEncGames(.GID).Inns & ")", Brushes.Black, 1 + r, 3, "C", 12, 2, 1, "", "")
                ' Index j of Runs, Hits and Errors lines up with Teams(j), so each team's line
                ' sits on its own name row.
                For j As Integer = 0 To 1
                    AddGridTB(g, glEncGames(.GID).Runs(j), Brushes.Black, 1 + j + r, 4, "C", 12, 1, 1, "", "")
                    AddGridTB(g, glEncGames(.GID).Hits(j), Brushes.Black, 1 + j + r, 5, "C", 12, 1, 1, "", "")
                    AddGridTB(g, glEncGames(.GID).Errors(j), Brushes.Black, 1 + j + r, 6, "C", 12, 1, 1, "", "")
                Next j
                With glEncGames(.GID)
                    AddGridTB(g, .Month & "/" & .Day & "/" & .Year, Brushes.Black, 1 + r, 11, "L9", 12, 2, 1, "", "")
                End With
                ' AddHighlightBorder gives the border a two-row span itself when Pos is 4, so this
                ' call passes no span.
                g.Children.Add(AddHighlightBorder(1 + r, .GID))
            End With
        Next i
        AddHighlightFooter()
    End Sub
    ''' <summary>
    ''' Fielding highlights: one game per row, with PO, A, E and DP, the teams, the date and the
    ''' result.
    ''' </summary>
    Public Sub ShowEncHighlights2()
        'Fielders
        SetNewHighlight()
        Dim sHeader As String = ""
        AddGridTBNew(glSeasonW.g_EncHighlights, glData.Encname & fGetRP() & " " & GetHighlightxml(glEncFilter.Sort, False), Brushes.Black, 0, 0, "CBF", 20, 1, 99, "", "")
        Dim g As New Grid
        glSeasonW.g_EncHighlights.Children.Add(g) : Grid.SetRow(g, 1)
        SetGrid(g, 42, 10, glSeasonW.ActualHeight / 47, "1111111111111111111111111111111111111111111111111111111111111")
        g.HorizontalAlignment = HorizontalAlignment.Center
        For i As Integer = 0 To g.ColumnDefinitions.Count - 1
            Select Case i
                Case 0, 1, 6 To 9
                    g.ColumnDefinitions(i).Width = New GridLength(1, GridUnitType.Auto)
                Case 2 To 5
                    g.ColumnDefinitions(i).Width = New GridLength(glSeasonW.ActualWidth / 30)
            End Select
        Next i
        g.ColumnDefinitions(1).Width = New GridLength(1, GridUnitType.Auto)
        g.HorizontalAlignment = HorizontalAlignment.Center
        Dim Head() As String = Split("*Player*PO*A*E*DP*For*Against*on*Result", "*")
        For i As Integer = 0 To UBound(Head)
            Select Case i
                Case 0, 1, 6 To 9
                    AddGridTBNew(g, Head(i), Brushes.Black, 0, i, "LB", 12, 1, 1, "", "")
                Case Else
                    AddGridTBNew(g, Head(i), Brushes.Black, 0, i, "CB", 12, 1, 1, "", "")
            End Select
        Next
        For i As Integer = glEncData.StatStart To glEncData.StatStop
            With glEncHighlights(glEncStatsSort(i))
                Dim r As Integer = i - glEncData.StatStart
                Dim s As String = " " & Trim(glEncUID(.UID).sName)
                s &= ", " & glEncUID(.UID).cName
                AddGridTB(g, i & ". ", Brushes.Black, 1 + r, 0, "R", 12, 1, 1, "", "")
                AddGridTB(g, s, Brushes.Black, 1 + r, 1, "L9", 12, 1, 1, "", "")
                ' Only Data(1) to Data(4) are shown, in columns 2 to 5; HighStat bolds the stat
                ' the entry was chosen for.
                For j As Integer = 1 To 4
                    Dim sB As String = ""
                    If j = .HighStat Then sB = "B"
                    Dim t As String = Format(.StatsNew(0).Data(j), "")
                    AddGridTB(g, t, Brushes.Black, 1 + r, 1 + j, "C" & sB, 12, 1, 1, "", "")
                Next j
                Debug.Print(glEncTeams(glEncGames(.GID).Teams(0)).Name & "," & glEncTeams(glEncGames(.GID).Teams(1)).Name & "," & glEncTeams(.GameTeam).Name)
                If .GameTeam = glEncGames(.GID).Teams(0) Then
                    AddGridTB(g, glEncTeams(glEncGames(.GID).Teams(0)).Name, Brushes.Black, 1 + r, 6, "L9", 12, 1, 1, "", "")
                    AddGridTB(g, glEncTeams(glEncGames(.GID).Teams(1)).Name, Brushes.Black, 1 + r, 7, "L9", 12, 1, 1, "", "")
                ElseIf .GameTeam = glEncGames(.GID).Teams(1) Then
                    AddGridTB(g, glEncTeams(glEncGames(.GID).Teams(1)).Name, Brushes.Black, 1 + r, 6, "L9", 12, 1, 1, "", "")
                    AddGridTB(g, glEncTeams(glEncGames(.GID).Teams(0)).Name, Brushes.Black, 1 + r, 7, "L9", 12, 1, 1, "", "")
                End If
                With glEncGames(.GID)
                    AddGridTB(g, .Month & "/" & .Day & "/" & .Year, Brushes.Black, 1 + r, 8, "L9", 12, 1, 1, "", "")
                    If glEncHighlights(glEncStatsSort(i)).GameTeam = .Teams(.Winner) Then
                        AddGridTB(g, "W " & .Runs(.Winner) & "-" & .Runs(1 - .Winner), Brushes.Black, 1 + r, 9, "L9", 12, 1, 1, "", "")
                    Else
                        AddGridTB(g, "L " & .Runs(1 - .Winner) & "-" & .Runs(.Winner), Brushes.Black, 1 + r, 9, "L9", 12, 1, 1, "", "")
                    End If
                End With
                g.Children.Add(AddHighlightBorder(1 + r, .GID))
            End With
        Next i
        AddHighlightFooter()
    End Sub
    ''' <summary>
    ''' Base running highlights: one game per row, with SB, CS and PB, the teams, the date and the
    ''' result.
    ''' </summary>
    Public Sub ShowEncHighlights3()
        'Bases
        SetNewHighlight()
        Dim sHeader As String = ""
        AddGridTBNew(glSeasonW.g_EncHighlights, glData.Encname & fGetRP() & " " & GetHighlightxml(glEncFilter.Sort, False), Brushes.Black, 0, 0, "CBF", 20, 1, 99, "", "")
        Dim g As New Grid
        glSeasonW.g_EncHighlights.Children.Add(g) : Grid.SetRow(g, 1)
        SetGrid(g, 42, 9, glSeasonW.ActualHeight / 47, "1111111111111111111111111111111111111111111111111111111111111")
        g.HorizontalAlignment = HorizontalAlignment.Center
        For i As Integer = 0 To g.ColumnDefinitions.Count - 1
            Select Case i
                Case 0, 1, 5 To 8
                    g.ColumnDefinitions(i).Width = New GridLength(1, GridUnitType.Auto)
                Case 2 To 4
                    g.ColumnDefinitions(i).Width = New GridLength(glSeasonW.ActualWidth / 30)
            End Select
        Next i
        g.ColumnDefinitions(1).Width = New GridLength(1, GridUnitType.Auto)
        g.HorizontalAlignment = HorizontalAlignment.Center
        Dim Head() As String = Split("*Player*SB*CS*PB*For*Against*on*Result", "*")
        For i As Integer = 0 To UBound(Head)
            Select Case i
                Case 0, 1, 5 To 8
                    AddGridTBNew(g, Head(i), Brushes.Black, 0, i, "LB", 12, 1, 1, "", "")
                Case Else
                    AddGridTBNew(g, Head(i), Brushes.Black, 0, i, "CB", 12, 1, 1, "", "")
            End Select
        Next
        For i As Integer = glEncData.StatStart To glEncData.StatStop
            With glEncHighlights(glEncStatsSort(i))
                Dim r As Integer = i - glEncData.StatStart
                Dim s As String = " " & Trim(glEncUID(.UID).sName)
                s &= ", " & glEncUID(.UID).cName
                AddGridTB(g, i & ". ", Brushes.Black, 1 + r, 0, "R", 12, 1, 1, "", "")
                AddGridTB(g, s, Brushes.Black, 1 + r, 1, "L9", 12, 1, 1, "", "")
                ' Data(1) to Data(3) fill columns 2 to 4 under SB, CS and PB.
                For j As Integer = 1 To 3
                    Dim sB As String = ""
                    If j = .HighStat Then sB = "B"
                    Dim t As String = Format(.StatsNew(0).Data(j), "")
                    AddGridTB(g, t, Brushes.Black, 1 + r, 1 + j, "C" & sB, 12, 1, 1, "", "")
                Next j
                If .GameTeam = glEncGames(.GID).Teams(0) Then
                    AddGridTB(g, glEncTeams(glEncGames(.GID).Teams(0)).Name, Brushes.Black, 1 + r, 5, "L9", 12, 1, 1, "", "")
                    AddGridTB(g, glEncTeams(glEncGames(.GID).Teams(1)).Name, Brushes.Black, 1 + r, 6, "L9", 12, 1, 1, "", "")
                ElseIf .GameTeam = glEncGames(.GID).Teams(1) Then
                    AddGridTB(g, glEncTeams(glEncGames(.GID).Teams(1)).Name, Brushes.Black, 1 + r, 5, "L9", 12, 1, 1, "", "")
                    AddGridTB(g, glEncTeams(glEncGames(.GID).Teams(0)).Name, Brushes.Black, 1 + r, 6, "L9", 12, 1, 1, "", "")
                End If
                With glEncGames(.GID)
                    AddGridTB(g, .Month & "/" & .Day & "/" & .Year, Brushes.Black, 1 + r, 7, "L9", 12, 1, 1, "", "")
                    If glEncHighlights(glEncStatsSort(i)).GameTeam = .Teams(.Winner) Then
                        AddGridTB(g, "W " & .Runs(.Winner) & "-" & .Runs(1 - .Winner), Brushes.Black, 1 + r, 8, "L9", 12, 1, 1, "", "")
                    Else
                        AddGridTB(g, "L " & .Runs(1 - .Winner) & "-" & .Runs(.Winner), Brushes.Black, 1 + r, 8, "L9", 12, 1, 1, "", "")
                    End If

                End With
                g.Children.Add(AddHighlightBorder(1 + r, .GID))
            End With
        Next i
        AddHighlightFooter()
    End Sub
    ''' <summary>
    ''' Builds the row divider that also acts as the click target. Callers add it after the row's
    ''' cells, so in the grid it sits above them and catches clicks anywhere in the row.
    ''' </summary>
    Public Function AddHighlightBorder(iRow As Integer, UID As Integer, Optional iRowSpan As Integer = 0) As Border
        Dim b1 As New Border
        b1.BorderBrush = Brushes.DarkGray
        b1.BorderThickness = New Thickness(0, 0, 0, GetThickness(1))
        ' A Transparent background, unlike no background, makes the whole border area respond to
        ' the mouse rather than only its bottom line.
        b1.Background = Brushes.Transparent
        b1.VerticalAlignment = VerticalAlignment.Stretch
        b1.HorizontalAlignment = HorizontalAlignment.Stretch
        Grid.SetRow(b1, iRow)
        ' The two-game view spans two rows; an explicit iRowSpan, as used by the pitcher view,
        ' overrides this because it is set afterwards.
        If glEncFilter.Pos = 4 Then Grid.SetRowSpan(b1, 2)
        If iRowSpan > 0 Then Grid.SetRowSpan(b1, iRowSpan)
        ' A span of 99 exceeds every column count used here, at most 16, so the border covers the
        ' full width.
        Grid.SetColumnSpan(b1, 99)
        ' Callers pass a game index, and 0 means not clickable; only a positive value gets the
        ' handler, the Tag and the hand cursor.
        If UID > 0 Then
            AddHandler b1.MouseDown, AddressOf HighGame_Click
            b1.Tag = UID : b1.Cursor = Cursors.Hand
        End If
        Return b1
    End Function
    ''' <summary>
    ''' Opens the box score for the game stored in the clicked border's Tag.
    ''' </summary>
    Public Sub HighGame_Click(sender As Object, e As System.Windows.Input.MouseButtonEventArgs)
        ' Marking the event handled stops the click from also reaching the enclosing elements.
        e.Handled = True
        If fBlock() Then Exit Sub
        ' The Tag is turned into a number through Val and CInt before it is passed as the game
        ' index.
        ShowEncBoxScore(CInt(Val(CType(sender, FrameworkElement).Tag)))
    End Sub
    ''' <summary>
    ''' Runs after every table is drawn; it calls HideShowEnc(11), sets the menu string to "0102"
    ''' and redraws the menu.
    ''' </summary>
    Public Sub FinaliseShowHighlight()
        HideShowEnc(11)
        glEncData.MenuString = "0102"
        ShowEncMenu()
    End Sub
    ''' <summary>
    ''' Adds paging links to the outer grid: PREV on the left in column 0 and NEXT on the right in
    ''' column 1, both in row 0 beside the title.
    ''' </summary>
    Public Sub AddHighlightFooter()
        ' The pitcher view pages by page number, because its page sizes vary, so it uses the
        ' module state instead of the index range.
        If glEncFilter.Pos = 5 Then
            If mThisPage > 1 Then
                glSeasonW.g_EncHighlights.Children.Add(AddHighlightMenuLink(1, "<PREV PAGE", "", 0))
            End If
            If Not mFinished Then
                glSeasonW.g_EncHighlights.Children.Add(AddHighlightMenuLink(2, "NEXT PAGE>", "", 1))
            End If
        Else
            ' Sorted entries start at index 1, so a range starting elsewhere has an earlier page;
            ' NEXT appears while the range ends before the last index, Count - 1.
            If glEncData.StatStart <> 1 Then
                glSeasonW.g_EncHighlights.Children.Add(AddHighlightMenuLink(1, "<PREV PAGE", "", 0))
            End If
            If glEncData.StatStop < glEncStatsSort.Count - 1 Then
                glSeasonW.g_EncHighlights.Children.Add(AddHighlightMenuLink(2, "NEXT PAGE>", "", 1))
            End If
        End If
        ' Every Show routine ends here, so the menu step always follows the footer.
        FinaliseShowHighlight()
    End Sub
    ''' <summary>
    ''' Builds a text link in a border; iLink 1 wires it to HighlightMinus and 2 to HighlightPlus,
    ''' and any other value gives a link with no action.
    ''' </summary>
    Public Function AddHighlightMenuLink(iLink As Integer, Text As String, sTag As String, iCol As Integer, Optional iRow As Integer = 0) As Border
        Dim b1 As New Border
        Dim t As New TextBlock
        t.Foreground = Brushes.Black
        t.Background = Brushes.Transparent
        t.FontSize = GetFontSize(11, False)
        t.Text = Text
        t.TextWrapping = TextWrapping.NoWrap
        t.TextTrimming = TextTrimming.None
        t.VerticalAlignment = VerticalAlignment.Center
        b1.Tag = sTag
        t.Tag = sTag
        b1.Child = t
        ' The handler sits on the TextBlock, so only the text itself responds to clicks, not the
        ' border's margin.
        Grid.SetColumn(b1, iCol) : Grid.SetRow(b1, iRow)
        b1.Margin = New Thickness(GetThickness(4))
        ' Column 0 links align left and any other column aligns right, matching PREV on the left
        ' and NEXT on the right.
        If iCol = 0 Then
            t.TextAlignment = TextAlignment.Left
            b1.HorizontalAlignment = HorizontalAlignment.Left
        Else
            b1.HorizontalAlignment = HorizontalAlignment.Right
            t.TextAlignment = TextAlignment.Right
        End If
        b1.VerticalAlignment = VerticalAlignment.Center
        t.FontFamily = New FontFamily(New Uri("pack://application:,,,/Fonts/"), "./#Swis721 Cn BT")
        SetFF(t, 11)
        ' HighlightPlus and HighlightMinus take no parameters; Visual Basic's relaxed delegate
        ' conversion lets them handle MouseDown anyway.
        Select Case iLink
            Case 1 : AddHandler t.MouseDown, AddressOf HighlightMinus
            Case 2 : AddHandler t.MouseDown, AddressOf HighlightPlus
        End Select
        t.Cursor = Cursors.Hand
        Return b1
    End Function
    ''' <summary>
    ''' Moves to the next page for the current category and redraws it with the matching Show
    ''' routine.
    ''' </summary>
    Public Sub HighlightPlus()
        If fBlock() Then Exit Sub
        ' The pitcher view jumps to the start recorded for the next page when the current page was
        ' drawn; StatStart is set from it, but ShowEncHighlights5 itself reads mStartPages.
        If glEncFilter.Pos = 5 Then
            mThisPage += 1 : glEncData.StatStart = mStartPages(mThisPage)
        ElseIf glEncFilter.Pos = 4 Then
            ' The two-game view pages by 20 entries and the others by 40. For example, with 95
            ' sorted entries, Count 95 and last index 94, the pages run 1 to 40, 41 to 80 and 81
            ' to 94.
            glEncData.StatStart += 20
            glEncData.StatStop = glEncData.StatStart + 19
        Else
            glEncData.StatStart += 40
            glEncData.StatStop = glEncData.StatStart + 39
        End If
        ' Clamps the end to the last sorted index, so the final page can be shorter than a full
        ' page.
        If glEncData.StatStop > glEncStatsSort.Count - 1 Then
            glEncData.StatStop = glEncStatsSort.Count - 1
        End If
        ' Pos values outside 1 to 7 change the range but draw nothing.
        Select Case glEncFilter.Pos
            Case 1 : ShowEncHighlights1()
            Case 2 : ShowEncHighlights2()
            Case 3 : ShowEncHighlights3()
            Case 4 : ShowEncHighlights4()
            Case 5 : ShowEncHighlights5(False)
            Case 6 : ShowEncHighlights6()
            Case 7 : ShowEncHighlights7()
        End Select
    End Sub
    ''' <summary>
    ''' Moves back one page; StatStop is recomputed from the new start, so leaving a short last
    ''' page, e.g. 81 to 94, restores a full range of 41 to 80.
    ''' </summary>
    Public Sub HighlightMinus()
        If fBlock() Then Exit Sub
        If glEncFilter.Pos = 5 Then
            ' Pages are recorded before they are left, so the previous page's start is already in
            ' mStartPages.
            mThisPage -= 1 : glEncData.StatStart = mStartPages(mThisPage)
        ElseIf glEncFilter.Pos = 4 Then
            glEncData.StatStart -= 20
            glEncData.StatStop = glEncData.StatStart + 19
        Else
            glEncData.StatStart -= 40
            glEncData.StatStop = glEncData.StatStart + 39
        End If
        ' Keeps the end within the list after the move, as in HighlightPlus.
        If glEncData.StatStop > glEncStatsSort.Count - 1 Then glEncData.StatStop = glEncStatsSort.Count - 1
        Select Case glEncFilter.Pos
            Case 1 : ShowEncHighlights1()
            Case 2 : ShowEncHighlights2()
            Case 3 : ShowEncHighlights3()
            Case 4 : ShowEncHighlights4()
            Case 5 : ShowEncHighlights5(False)
            Case 6 : ShowEncHighlights6()
            Case 7 : ShowEncHighlights7()
        End Select
    End Sub
    ''' <summary>
    ''' Sets the first page range: entries 1 to 40, or 1 to 20 in the two-game view where each entry
    ''' takes two rows.
    ''' </summary>
    Public Sub SetStartStopH()
        glEncData.StatStart = 1
        glEncData.StatStop = 40
        If glEncFilter.Pos = 4 Then glEncData.StatStop = 20
        ' With fewer entries the end shrinks to the last index, e.g. Count 13 gives 1 to 12. With
        ' no entries past index 0, StatStop falls below StatStart, so the row loops draw nothing.
        If glEncData.StatStop > glEncStatsSort.Count - 1 Then glEncData.StatStop = glEncStatsSort.Count - 1
    End Sub
End Module
