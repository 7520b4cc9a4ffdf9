' Builds the encyclopedia's table-of-contents page and connects its controls to the shared
' encyclopedia state. ShowEncContents clears glSeasonW.g_Encyclopedia and lays it out as columns
' of chapters. Each chapter has a SetupChapter banner and numbered entries, and the trailing
' numbers on those entries match the codes EncIndex_Click and ShowFranchise_Click read from the
' clicked element's Tag. A right-hand appendix holds qualifier text boxes from AddQualNew, whose
' TextChanged handlers write Val of the text into glEncyclopedia. It also holds square toggles
' from AddOption, whose clicks flip a flag and call ShowEncContents again to redraw the whole
' page. Which entries appear, and whether they are black or gray, depends on
' glEncyclopedia.Playoff, its Highlights table and glEncAwards.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports System.Windows.Media
Module Display_Enc_Contents

    ''' <summary>
    ''' Rebuilds the whole contents page from current global state, and is called again after every
    ''' option toggle. Columns advance two at a time, with the number label in c and the title in c
    ''' + 1. Franchises use 1-2 and player statistics 3-4. Franchise statistics share 5-6 with
    ''' leaders, players and managers. Player highlights use 7-8, game highlights 9-10 and awards
    ''' 11-12. The options appendix is fixed at 13-14.
    ''' </summary>
    Public Sub ShowEncContents()
        ' Reset on every redraw. The click handlers further down reset a different flag,
        ' glData.FromStats.
        glEncData.FromStats = False

        ' The row height handed to SetGrid is one 43rd of the window height, so an 860-unit-high
        ' window gives rows of 20.
        Dim HeightNew1 As Single = glSeasonW.ActualHeight / 43

        ' Clearing first keeps each repeated call, such as the one after an option toggle, from
        ' stacking a second copy of every control on top of the first.
        glSeasonW.g_Encyclopedia.Children.Clear()
        'add 1 row for Menu # changes
        SetGrid(glSeasonW.g_Encyclopedia, 41, 16, HeightNew1, "1161616161616161")

        With glSeasonW.g_Encyclopedia
            .Margin = New Thickness(GetThickness(3), GetThickness(0), GetThickness(3), GetThickness(10))
            .HorizontalAlignment = Windows.HorizontalAlignment.Stretch
            .VerticalAlignment = Windows.VerticalAlignment.Stretch
            .Width = glSeasonW.ActualWidth
            .Height = glSeasonW.ActualHeight
            .ShowGridLines = False
            ' Row 0 holds the two page titles and is made taller than the rest: with an 860-unit
            ' window it becomes 34.4 instead of 20.
            .RowDefinitions(0).Height = New GridLength(glSeasonW.ActualHeight / 25)
            ' Column 0 is a narrow left gutter; all chapter content starts at column 1.
            .ColumnDefinitions(0).Width = New GridLength(glSeasonW.Width / 60)
        End With

        'HEADER
        Display_Enc_WPF.AddGridTBNew(glSeasonW.g_Encyclopedia, glData.Encname & " Encyclopedia", Brushes.Black, 0, 1, "LB", 16, 1, 99, "", "")

        ' Playoff mode changes more than this title. It also filters the franchise list, switches
        ' the Highlights column from 1 to 2 and drops the awards chapter.
        If glEncyclopedia.Playoff = True Then
            Display_Enc_WPF.AddGridTBNew(glSeasonW.g_Encyclopedia, "TABLE OF CONTENTS - PLAYOFFS", Brushes.Black, 0, 0, "CBU", 16, 1, 99, "", "")
        Else
            Display_Enc_WPF.AddGridTBNew(glSeasonW.g_Encyclopedia, "TABLE OF CONTENTS - REGULAR SEASON", Brushes.Black, 0, 0, "CBU", 16, 1, 99, "", "")
        End If

        'FRANCHISES
        glSeasonW.g_Encyclopedia.Children.Add(SetupChapter(1, "FRANCHISES", 1, 1))

        'add alphabetic titles
        Dim AllFran() As Object
        ' An index array is sorted instead of reordering glEncFranchise itself. Slot 0 is left
        ' unset and every loop starts at 1, so entry 0 of glEncFranchise is never listed.
        ReDim AllFran(glEncFranchise.Count - 1)
        For i As Integer = 1 To glEncFranchise.Count - 1
            AllFran(i) = i
        Next
        Dim Sorted As Boolean
        ' Bubble sort over slots 1 to Count - 1, repeated until a full pass makes no swap. Example
        ' with Reds, Angels, Mets in slots 1, 2, 3: the first pass swaps twice and gives 2, 3, 1
        ' (Angels, Mets, Reds), and the second pass swaps nothing and ends the loop. When Count is
        ' 2 or less the inner loop is empty and the first pass ends it.
        Do
            Sorted = True
            For j As Integer = 1 To glEncFranchise.Count - 2
                ' Uses the String > operator, so the order follows the project's Option Compare
                ' setting. Equal names are not swapped and keep their relative order.
                If glEncFranchise(AllFran(j)).Name > glEncFranchise(AllFran(j + 1)).Name Then
                    Sorted = False
                    Dim Swap As Integer = (AllFran(j))
                    AllFran(j) = AllFran(j + 1)
                    AllFran(j + 1) = Swap
                End If
            Next
        Loop Until Sorted = True

        ' r is the next free row, starting at 3 because the chapter banner covers rows 1 and 2. c
        ' is the current chapter's number column, and k is the running entry number.
        Dim r As Integer = 3
        Dim c As Integer = 1
        Dim k As Integer = 0
        For i As Integer = 1 To glEncFranchise.Count - 1
            ' In playoff mode, franchises with Playoffs = 0 are skipped. Because k only advances
            ' for listed rows, the numbering stays 1.1, 1.2, ... with no gaps.
            Dim OK As Boolean = True
            If glEncyclopedia.Playoff = True Then
                If glEncFranchise(AllFran(i)).Playoffs = 0 Then OK = False
            End If
            If OK = True Then
                k = k + 1
                Display_Enc_WPF.AddGridTBNew(glSeasonW.g_Encyclopedia, "1." & k, Brushes.Black, r, c, "LM", 12, 1, 1, "", "")
                ' The franchise's index in glEncFranchise is passed after the 23;
                ' ShowFranchise_Click parses the clicked element's Tag as a franchise index.
                Display_Enc_WPF.AddGridTBNew(glSeasonW.g_Encyclopedia, glEncFranchise(AllFran(i)).Name, Brushes.Black, r, c + 1, "LM", 12, 1, 1, 23, AllFran(i))
                r = r + 1
                If r > 37 Then 'must be last usable row
                End If
            End If
        Next

        'Player Statistics
        r = 3
        ' Each new chapter column starts again at row 3 and moves two columns to the right.
        c = c + 2
        glSeasonW.g_Encyclopedia.Children.Add(SetupChapter(2, "PLAYER STATISTICS", 1, c))
        ' The position names keep their two leading spaces after Split, which indents them in the
        ' list. The array has nine entries, read below as mygroup(i - 1) for i = 1 to 9.
        Dim mygroup() As String = Split("  Pitcher*  Catcher*  1st Base*  2nd Base*  3rd Base*  Shortstop*  Left Field*  Center Field*  Right Field", "*")
        Display_Enc_WPF.AddGridTBNew(glSeasonW.g_Encyclopedia, "2.1", Brushes.Black, r, c, "LM", 12, 1, 1, "", "")
        Display_Enc_WPF.AddGridTBNew(glSeasonW.g_Encyclopedia, "2.2", Brushes.Black, r + 1, c, "LM", 12, 1, 1, "", "")
        Display_Enc_WPF.AddGridTBNew(glSeasonW.g_Encyclopedia, "2.3", Brushes.Black, r + 2, c, "LM", 12, 1, 1, "", "")
        Display_Enc_WPF.AddGridTBNew(glSeasonW.g_Encyclopedia, "Career Batting", Brushes.Black, r, c + 1, "LM", 12, 1, 1, 14, 1)
        Display_Enc_WPF.AddGridTBNew(glSeasonW.g_Encyclopedia, "Career Pitching", Brushes.Black, r + 1, c + 1, "LM", 12, 1, 1, 14, 2)
        Display_Enc_WPF.AddGridTBNew(glSeasonW.g_Encyclopedia, "Career Fielding", Brushes.Black, r + 2, c + 1, "LM", 12, 1, 1, 14, 3)
        ' r is left on the last of the three rows so that the r = r + 1 at the top of the next
        ' loop lands on the first free row. The same pattern is used before every sub-list below.
        r = r + 2

        ' Nine position sub-entries on rows 6 to 14, each in its own two-column child grid so that
        ' the 2.3.n label and the position name sit side by side inside column c + 1. Their codes
        ' run from 11 to 19.
        For i As Integer = 1 To 9
            r = r + 1
            Dim g As New Grid
            SetGrid(g, 1, 2, 0, "14")
            Grid.SetRow(g, r)
            Grid.SetColumn(g, c + 1)
            g.HorizontalAlignment = Windows.HorizontalAlignment.Stretch
            g.VerticalAlignment = Windows.VerticalAlignment.Stretch
            glSeasonW.g_Encyclopedia.Children.Add(g)
            Display_Enc_WPF.AddGridTBNew(g, "2.3." & i, Brushes.Black, 0, 0, "LM", 12, 1, 1, "", "")
            Display_Enc_WPF.AddGridTBNew(g, mygroup(i - 1), Brushes.Black, 0, 1, "LM", 12, 1, 1, 14, 10 + i)
        Next
        r = r + 1
        Display_Enc_WPF.AddGridTBNew(glSeasonW.g_Encyclopedia, "2.4", Brushes.Black, r, c, "LM", 12, 1, 1, "", "")
        Display_Enc_WPF.AddGridTBNew(glSeasonW.g_Encyclopedia, "2.5", Brushes.Black, r + 1, c, "LM", 12, 1, 1, "", "")
        Display_Enc_WPF.AddGridTBNew(glSeasonW.g_Encyclopedia, "2.6", Brushes.Black, r + 2, c, "LM", 12, 1, 1, "", "")
        Display_Enc_WPF.AddGridTBNew(glSeasonW.g_Encyclopedia, "Season Batting", Brushes.Black, r, c + 1, "LM", 12, 1, 1, 14, 4)
        Display_Enc_WPF.AddGridTBNew(glSeasonW.g_Encyclopedia, "Season Pitching", Brushes.Black, r + 1, c + 1, "LM", 12, 1, 1, 14, 5)
        Display_Enc_WPF.AddGridTBNew(glSeasonW.g_Encyclopedia, "Season Fielding", Brushes.Black, r + 2, c + 1, "LM", 12, 1, 1, 14, 6)
        r = r + 2
        ' The same nine positions for season fielding, on rows 18 to 26, with codes 21 to 29.
        For i As Integer = 1 To 9
            r = r + 1
            Dim g As New Grid
            SetGrid(g, 1, 2, 0, "14")
            Grid.SetRow(g, r)
            Grid.SetColumn(g, c + 1)
            g.HorizontalAlignment = Windows.HorizontalAlignment.Stretch
            g.VerticalAlignment = Windows.VerticalAlignment.Stretch
            glSeasonW.g_Encyclopedia.Children.Add(g)
            Display_Enc_WPF.AddGridTBNew(g, "2.6." & i, Brushes.Black, 0, 0, "LM", 12, 1, 1, "", "")
            Display_Enc_WPF.AddGridTBNew(g, mygroup(i - 1), Brushes.Black, 0, 1, "LM", 12, 1, 1, 14, 20 + i)
        Next
        r = r + 1
        Display_Enc_WPF.AddGridTBNew(glSeasonW.g_Encyclopedia, "2.7", Brushes.Black, r, c, "LM", 12, 1, 1, "", "")

        ' Highlights is indexed by highlight number and by mode: column 1 for the regular season
        ' and column 2 for playoffs. Entry 8 governs the hitting-streak list.
        Dim iType As Integer = 1
        If glEncyclopedia.Playoff = True Then iType = 2
        ' When enabled, the entry carries code 999, which matches the hitting-streak case in
        ' EncIndex_Click. Otherwise the title is drawn DarkGray with empty trailing values.
        If glEncyclopedia.Highlights(8, iType) = True Then
            Display_Enc_WPF.AddGridTBNew(glSeasonW.g_Encyclopedia, "15 G+ Hitting Streaks", Brushes.Black, r, c + 1, "LM", 12, 1, 1, 5, 999)
        Else
            Display_Enc_WPF.AddGridTBNew(glSeasonW.g_Encyclopedia, "15 G+ Hitting Streaks", Brushes.DarkGray, r, c + 1, "LM", 12, 1, 1, "", "")
        End If

        'FRANCHISE STATISTICS
        r = 3
        c = c + 2
        ' Franchise statistics fill rows 3 to 8. Their codes 55, 56 and 51 to 54 are not in
        ' display order.
        glSeasonW.g_Encyclopedia.Children.Add(SetupChapter(3, "FRANCHISE STATISTICS", 1, c))
        Display_Enc_WPF.AddGridTBNew(glSeasonW.g_Encyclopedia, "3.1", Brushes.Black, r, c, "LM", 12, 1, 1, "", "")
        Display_Enc_WPF.AddGridTBNew(glSeasonW.g_Encyclopedia, "3.2", Brushes.Black, r + 1, c, "LM", 12, 1, 1, "", "")
        Display_Enc_WPF.AddGridTBNew(glSeasonW.g_Encyclopedia, "3.3", Brushes.Black, r + 2, c, "LM", 12, 1, 1, "", "")
        Display_Enc_WPF.AddGridTBNew(glSeasonW.g_Encyclopedia, "3.4", Brushes.Black, r + 3, c, "LM", 12, 1, 1, "", "")
        Display_Enc_WPF.AddGridTBNew(glSeasonW.g_Encyclopedia, "3.5", Brushes.Black, r + 4, c, "LM", 12, 1, 1, "", "")
        Display_Enc_WPF.AddGridTBNew(glSeasonW.g_Encyclopedia, "3.6", Brushes.Black, r + 5, c, "LM", 12, 1, 1, "", "")
        Display_Enc_WPF.AddGridTBNew(glSeasonW.g_Encyclopedia, "Franchise Record", Brushes.Black, r, c + 1, "LM", 12, 1, 1, 14, 55)
        Display_Enc_WPF.AddGridTBNew(glSeasonW.g_Encyclopedia, "Franchise Record By Year", Brushes.Black, r + 1, c + 1, "LM", 12, 1, 1, 14, 56)
        Display_Enc_WPF.AddGridTBNew(glSeasonW.g_Encyclopedia, "Franchise Batting", Brushes.Black, r + 2, c + 1, "LM", 12, 1, 1, 14, 51)
        Display_Enc_WPF.AddGridTBNew(glSeasonW.g_Encyclopedia, "Franchise Pitching", Brushes.Black, r + 3, c + 1, "LM", 12, 1, 1, 14, 52)
        Display_Enc_WPF.AddGridTBNew(glSeasonW.g_Encyclopedia, "Franchise Season Batting", Brushes.Black, r + 4, c + 1, "LM", 12, 1, 1, 14, 53)
        Display_Enc_WPF.AddGridTBNew(glSeasonW.g_Encyclopedia, "Franchise Season Pitching", Brushes.Black, r + 5, c + 1, "LM", 12, 1, 1, 14, 54)

        'INDIVIDUAL LEADERS
        r = r + 7
        ' The chapter 4 banner covers rows 10 and 11, with entries from row 12. Chapters 5 and 6
        ' follow in the same column at rows 17 and 22, which leaves rows 16 and 21 blank between
        ' chapters.
        glSeasonW.g_Encyclopedia.Children.Add(SetupChapter(4, "INDIVIDUAL LEADERS", r, c))
        r = r + 2
        Display_Enc_WPF.AddGridTBNew(glSeasonW.g_Encyclopedia, "4.1", Brushes.Black, r, c, "LM", 12, 1, 1, "", "")
        Display_Enc_WPF.AddGridTBNew(glSeasonW.g_Encyclopedia, "4.2", Brushes.Black, r + 1, c, "LM", 12, 1, 1, "", "")
        Display_Enc_WPF.AddGridTBNew(glSeasonW.g_Encyclopedia, "4.3", Brushes.Black, r + 2, c, "LM", 12, 1, 1, "", "")
        Display_Enc_WPF.AddGridTBNew(glSeasonW.g_Encyclopedia, "4.4", Brushes.Black, r + 3, c, "LM", 12, 1, 1, "", "")
        ' Codes 102 to 105 match the leader cases in EncIndex_Click, which call the career and
        ' season batting and pitching leader pages.
        Display_Enc_WPF.AddGridTBNew(glSeasonW.g_Encyclopedia, "Career Batting", Brushes.Black, r, c + 1, "LM", 12, 1, 1, 5, 102)
        Display_Enc_WPF.AddGridTBNew(glSeasonW.g_Encyclopedia, "Career Pitching", Brushes.Black, r + 1, c + 1, "LM", 12, 1, 1, 5, 103)
        Display_Enc_WPF.AddGridTBNew(glSeasonW.g_Encyclopedia, "Season Batting", Brushes.Black, r + 2, c + 1, "LM", 12, 1, 1, 5, 104)
        Display_Enc_WPF.AddGridTBNew(glSeasonW.g_Encyclopedia, "Season Pitching", Brushes.Black, r + 3, c + 1, "LM", 12, 1, 1, 5, 105)

        'INDIVIDUAL PLAYERS
        r = r + 5
        glSeasonW.g_Encyclopedia.Children.Add(SetupChapter(5, "INDIVIDUAL PLAYERS", r, c))
        r = r + 2
        Display_Enc_WPF.AddGridTBNew(glSeasonW.g_Encyclopedia, "5.1", Brushes.Black, r, c, "LM", 12, 1, 1, "", "")
        Display_Enc_WPF.AddGridTBNew(glSeasonW.g_Encyclopedia, "5.2", Brushes.Black, r + 1, c, "LM", 12, 1, 1, "", "")
        ' Codes 100 and 101 make EncIndex_Click set PlayerPitcher to False or True, reset
        ' PlayerLetter to 1 and show the player selection.
        Display_Enc_WPF.AddGridTBNew(glSeasonW.g_Encyclopedia, "Batters (A-Z)", Brushes.Black, r, c + 1, "LM", 12, 1, 1, 5, 100)
        Display_Enc_WPF.AddGridTBNew(glSeasonW.g_Encyclopedia, "Pitchers (A-Z)", Brushes.Black, r + 1, c + 1, "LM", 12, 1, 1, 5, 101)

        'MANAGERS
        r = r + 3
        glSeasonW.g_Encyclopedia.Children.Add(SetupChapter(6, "MANAGERS", r, c))
        r = r + 2
        Display_Enc_WPF.AddGridTBNew(glSeasonW.g_Encyclopedia, "6.1", Brushes.Black, r, c, "LM", 12, 1, 1, "", "")
        ' Code 106 makes EncIndex_Click set the filter's Sort to 1, gather manager stats and show
        ' the manager page.
        Display_Enc_WPF.AddGridTBNew(glSeasonW.g_Encyclopedia, "Manager Records", Brushes.Black, r, c + 1, "LM", 12, 1, 1, 5, 106)

        'PLAYER HIGHLIGHTS
        r = 3
        c = c + 2
        glSeasonW.g_Encyclopedia.Children.Add(SetupChapter(7, "PLAYER HIGHLIGHTS", 1, c))
        Display_Enc_WPF.AddGridTBNew(glSeasonW.g_Encyclopedia, "7.1.", Brushes.Black, r, c, "LM", 12, 1, 1, "", "")
        ' The 7.1 heading row has no code of its own; only the sub-entries beneath it are linked.
        Display_Enc_WPF.AddGridTBNew(glSeasonW.g_Encyclopedia, "Batting", Brushes.Black, r, c + 1, "LM", 12, 1, 1, "", "")

        'batting highlights
        Dim myArray() As String = Split("5+ Hits*3+ Doubles*2+ Triples*3+ Home Runs*6+ RBI*Cycle Hitters*Game Ending GS", "*")
        ' Seven batting highlights on rows 4 to 10, each in a two-column child grid like the
        ' position lists.
        For i As Integer = 0 To UBound(myArray)
            r = r + 1
            Dim g As New Grid
            SetGrid(g, 1, 2, 0, "38")
            Grid.SetRow(g, r)
            Grid.SetColumn(g, c + 1)
            g.HorizontalAlignment = Windows.HorizontalAlignment.Stretch
            g.VerticalAlignment = Windows.VerticalAlignment.Stretch
            glSeasonW.g_Encyclopedia.Children.Add(g)
            Display_Enc_WPF.AddGridTBNew(g, "7.1." & i + 1, Brushes.Black, 0, 0, "LM", 12, 1, 1, "", "")

            ' The codes skip 507 to 509: i = 0 to 5 maps to 501 to 506, and i = 6 maps to 510.
            ' Highlights is read at q - 500, so table rows 1 to 6 and 10 decide which entries are
            ' enabled.
            Dim q As Integer = 0
            Select Case i
                Case 0 To 5
                    q = 501 + i
                Case 6
                    q = 510
            End Select

            Dim bWhat As Boolean = False
            Dim t As Integer = 1
            ' t picks the Highlights column: 1 for the regular season, 2 for playoffs.
            If glEncyclopedia.Playoff = True Then t = 2

            ' Enabled entries carry q, which EncIndex_Click handles in its 501 To 510 case with
            ' Pos 1. Disabled entries are grayed and get empty trailing values.
            If glEncyclopedia.Highlights(q - 500, t) = True Then
                Display_Enc_WPF.AddGridTBNew(g, myArray(i), Brushes.Black, 0, 1, "LM", 12, 1, 1, 5, q)
            Else
                Display_Enc_WPF.AddGridTBNew(g, myArray(i), Brushes.DarkGray, 0, 1, "LM", 12, 1, 1, "", "")
            End If
        Next

        r = r + 1
        ' r now points at row 11, the row after the last batting highlight.
        Display_Enc_WPF.AddGridTBNew(glSeasonW.g_Encyclopedia, "7.2.", Brushes.Black, r, c, "LM", 12, 1, 1, "", "")
        Display_Enc_WPF.AddGridTBNew(glSeasonW.g_Encyclopedia, "Pitching", Brushes.Black, r, c + 1, "LM", 12, 1, 1, "", "")

        'pitching highlights
        myArray = Split("Perfect Games*No Hit Games*1 Hit Games*12 Strikeout Games", "*")
        ' Four pitching highlights on rows 12 to 15. i = 0 to 2 maps to 521 to 523 and i = 3 maps
        ' to 525, so Highlights rows 21, 22, 23 and 25 are checked. EncIndex_Click groups exactly
        ' these four codes.
        For i As Integer = 0 To UBound(myArray)
            r = r + 1
            Dim g As New Grid
            SetGrid(g, 1, 2, 0, "38")
            Grid.SetRow(g, r)
            Grid.SetColumn(g, c + 1)
            g.HorizontalAlignment = Windows.HorizontalAlignment.Stretch
            g.VerticalAlignment = Windows.VerticalAlignment.Stretch
            glSeasonW.g_Encyclopedia.Children.Add(g)
            Display_Enc_WPF.AddGridTBNew(g, "7.2." & i + 1, Brushes.Black, 0, 0, "LM", 12, 1, 1, "", "")

            Dim q As Integer = 0
            Select Case i
                Case 0 To 2
                    q = 521 + i
                Case 3
                    q = 525
            End Select
            Dim bWhat As Boolean = False
            Dim t As Integer = 1
            If glEncyclopedia.Playoff = True Then t = 2

            If glEncyclopedia.Highlights(q - 500, t) = True Then
                Display_Enc_WPF.AddGridTBNew(g, myArray(i), Brushes.Black, 0, 1, "LM", 12, 1, 1, 5, q)
            Else
                Display_Enc_WPF.AddGridTBNew(g, myArray(i), Brushes.DarkGray, 0, 1, "LM", 12, 1, 1, "", "")
            End If
        Next

        'fielding highlights
        r = r + 1
        Display_Enc_WPF.AddGridTBNew(glSeasonW.g_Encyclopedia, "7.3.", Brushes.Black, r, c, "LM", 12, 1, 1, "", "")
        Display_Enc_WPF.AddGridTBNew(glSeasonW.g_Encyclopedia, "Fielding", Brushes.Black, r, c + 1, "LM", 12, 1, 1, "", "")

        ' Six fielding highlights on rows 17 to 22.
        myArray = Split("Triple Plays*3+ Errors*3+ Outfield Assists*In 5+ Double Plays*3+ CS (Catcher)*5+ SB (Catcher)", "*")
        For i As Integer = 0 To UBound(myArray)
            r = r + 1
            Dim g As New Grid
            SetGrid(g, 1, 2, 0, "38")
            Grid.SetRow(g, r)
            Grid.SetColumn(g, c + 1)
            g.HorizontalAlignment = Windows.HorizontalAlignment.Stretch
            g.VerticalAlignment = Windows.VerticalAlignment.Stretch
            glSeasonW.g_Encyclopedia.Children.Add(g)
            Display_Enc_WPF.AddGridTBNew(g, "7.3." & i + 1, Brushes.Black, 0, 0, "LM", 12, 1, 1, "", "")

            Dim q As Integer = 0
            ' The fielding codes are consecutive, 531 to 536, for Highlights rows 31 to 36.
            ' EncIndex_Click splits them into 531, 532-534 and 535-536, each with its own Pos and
            ' page.
            q = 531 + i
            Dim bWhat As Boolean = False
            Dim t As Integer = 1
            If glEncyclopedia.Playoff = True Then t = 2

            If glEncyclopedia.Highlights(q - 500, t) = True Then
                Display_Enc_WPF.AddGridTBNew(g, myArray(i), Brushes.Black, 0, 1, "LM", 12, 1, 1, 5, q)
            Else
                Display_Enc_WPF.AddGridTBNew(g, myArray(i), Brushes.DarkGray, 0, 1, "LM", 12, 1, 1, "", "")
            End If
        Next

        'game highlights
        r = r + 1

        ' Game highlights start a fresh column at row 3.
        r = 3
        c = c + 2
        glSeasonW.g_Encyclopedia.Children.Add(SetupChapter(8, "GAME HIGHLIGHTS", 1, c))
        Display_Enc_WPF.AddGridTBNew(glSeasonW.g_Encyclopedia, "8.1.", Brushes.Black, r, c, "LM", 12, 1, 1, "", "")
        Display_Enc_WPF.AddGridTBNew(glSeasonW.g_Encyclopedia, "Games", Brushes.Black, r, c + 1, "LM", 12, 1, 1, "", "")

        ' Fifteen game highlights on rows 4 to 18. Entry i uses Highlights row i + 51 (51 to 65)
        ' and code i + 551 (551 to 565), so the code minus 500 equals the table row, as in the
        ' other highlight lists.
        myArray = Split("15+ Innings*15+ Runs (1Tm)*25+ Runs (2Tm)*20+ Hits (1Tm)*35+ Hits (2Tm)*5+ Errors (1Tm)*6+ Errors (2Tm)*5+ SB (1Tm)*6+ SB (2Tm)*3+ CS (1Tm)*4+ CS (2Tm)*4+ HR (1Tm)*6+ HR (2Tm)*45+ AB (9 Inn)*2+ Grand Slams", "*")
        For i As Integer = 0 To UBound(myArray)
            r = r + 1
            Dim g As New Grid
            SetGrid(g, 1, 2, 0, "38")
            Grid.SetRow(g, r)
            Grid.SetColumn(g, c + 1)
            g.HorizontalAlignment = Windows.HorizontalAlignment.Stretch
            g.VerticalAlignment = Windows.VerticalAlignment.Stretch
            glSeasonW.g_Encyclopedia.Children.Add(g)
            Display_Enc_WPF.AddGridTBNew(g, "8.1." & i + 1, Brushes.Black, 0, 0, "LM", 12, 1, 1, "", "")

            Dim bWhat As Boolean = False
            Dim t As Integer = 1
            If glEncyclopedia.Playoff = True Then t = 2

            If glEncyclopedia.Highlights(i + 51, t) = True Then
                Display_Enc_WPF.AddGridTBNew(g, myArray(i), Brushes.Black, 0, 1, "LM", 12, 1, 1, 5, i + 551)
            Else
                Display_Enc_WPF.AddGridTBNew(g, myArray(i), Brushes.DarkGray, 0, 1, "LM", 12, 1, 1, "", "")
            End If

        Next

        ' Awards appear only in regular-season mode. When they are skipped, c stays on the
        ' game-highlights column and r stays at 18, so the HTML chapter lands at row 22 of column
        ' 9 instead of row 25 of column 11.
        If glEncyclopedia.Playoff = False Then
            'PLAYER AWARDS
            r = 1
            c = c + 2
            glSeasonW.g_Encyclopedia.Children.Add(SetupChapter(9, "PLAYER AWARDS", r, c))
            r = r + 1

            myArray = Split("MVP Batting*MVP Pitching*Triple Crown Batting*Triple Crown Pitching*Fielding-Pitcher*Fielding-Catcher*Fielding-1st Base*Fielding-2nd Base*Fielding-3rd Base*Fielding-Shortstop*Fielding-Left Field*Fielding-Center Field*Fielding-Right Field*Leader - BA*Leader - HR*Leader - RBI*Leader - Wins*Leader - Strikeouts*Leader - ERA", "*")
            For i As Integer = 0 To UBound(myArray)
                r = r + 1
                Dim bWhat As Boolean = True
                ' Every award entry is enabled except the two Triple Crown entries. These are
                ' enabled only if glEncAwards holds an award whose Type equals i + 1, which is 3
                ' for batting and 4 for pitching.
                If i = 2 Or i = 3 Then 'triple crown
                    bWhat = False
                    For j As Integer = 0 To glEncAwards.Count - 1
                        If glEncAwards(j).Type = i + 1 Then
                            bWhat = True : Exit For
                        End If
                    Next
                End If

                ' Format with an empty format string gives the plain number, so the labels read
                ' 9.1 to 9.19.
                Display_Enc_WPF.AddGridTBNew(glSeasonW.g_Encyclopedia, "9." & Format(i + 1, ""), Brushes.Black, r, c, "LM", 12, 1, 1, "", "")
                If bWhat = True Then
                    ' Codes 601 to 619 follow list order. EncIndex_Click sends 601, 603 and
                    ' 614-616 to batting awards, 602, 604 and 617-619 to pitching awards, and
                    ' 605-613 to fielding awards.
                    Display_Enc_WPF.AddGridTBNew(glSeasonW.g_Encyclopedia, myArray(i), Brushes.Black, r, c + 1, "LM", 12, 1, 1, 5, 601 + i)
                Else
                    Display_Enc_WPF.AddGridTBNew(glSeasonW.g_Encyclopedia, myArray(i), Brushes.DarkGray, r, c + 1, "LM", 12, 1, 1, "", "")
                End If
            Next
        End If

        'HTML
        r = r + 4
        ' The HTML chapter sits four rows below the last row used above, with its single entry two
        ' rows further down. Code 888 makes EncIndex_Click call Create_HTML.
        glSeasonW.g_Encyclopedia.Children.Add(SetupChapter(10, "HTML OUTPUT", r, c))
        r = r + 2
        Display_Enc_WPF.AddGridTBNew(glSeasonW.g_Encyclopedia, "10.1", Brushes.Black, r, c, "LM", 12, 1, 1, "", "")
        Display_Enc_WPF.AddGridTBNew(glSeasonW.g_Encyclopedia, "Create Website", Brushes.Black, r, c + 1, "LM", 12, 1, 1, 5, 888)

        '''''''''''''''''''
        'OPTIONS
        '''''''''''''''''''
        c = 13 'top
        ' The appendix is placed at absolute column 13, whatever column the chapters ended on. Its
        ' banner is made with bApp True, so it reads APPENDIX 1 and can reuse the number 1.
        r = 3

        'top left
        glSeasonW.g_Encyclopedia.Children.Add(SetupChapter(1, "QUALIFIERS", 1, c, True))
        Display_Enc_WPF.AddGridTBNew(glSeasonW.g_Encyclopedia, "1.1", Brushes.Black, r, c, "LM", 12, 1, 1, "", "")
        Display_Enc_WPF.AddGridTBNew(glSeasonW.g_Encyclopedia, "Career", Brushes.Black, r, c + 1, "LM", 12, 1, 1, "", "")

        ' Each qualifier block is a 4 x 3 child grid spanning five rows. Row 0 holds the Qual and
        ' Min headings, rows 1 to 3 hold the PA, IP and Inn labels in column 0, and the text boxes
        ' go in column 1 (Qual) and column 2 (Min).
        Dim myGrid As New Grid
        glSeasonW.g_Encyclopedia.Children.Add(myGrid)
        SetGrid(myGrid, 4, 3, 0, "111")
        Grid.SetRow(myGrid, r) : Grid.SetColumn(myGrid, c + 1) : Grid.SetRowSpan(myGrid, 5)
        Display_Enc_WPF.AddGridTBNew(myGrid, "Qual", Brushes.Black, 0, 1, "CM", 12, 1, 1, "", "")
        Display_Enc_WPF.AddGridTBNew(myGrid, "Min", Brushes.Black, 0, 2, "CM", 12, 1, 1, "", "")
        Display_Enc_WPF.AddGridTBNew(myGrid, "PA", Brushes.Black, 1, 0, "LM", 12, 1, 1, "", "")
        Display_Enc_WPF.AddGridTBNew(myGrid, "IP", Brushes.Black, 2, 0, "LM", 12, 1, 1, "", "")
        Display_Enc_WPF.AddGridTBNew(myGrid, "Inn", Brushes.Black, 3, 0, "LM", 12, 1, 1, "", "")

        ' Codes 1-3 are the career qualifiers and 101-103 their minimums. The row argument 1-3
        ' pairs each box with the PA, IP and Inn labels.
        AddQualNew(myGrid, 1, 1, 1)
        AddQualNew(myGrid, 2, 2, 1)
        AddQualNew(myGrid, 3, 3, 1)
        AddQualNew(myGrid, 101, 1, 2)
        AddQualNew(myGrid, 102, 2, 2)
        AddQualNew(myGrid, 103, 3, 2)

        ' Each block takes five rows, so the section labels fall on rows 3, 8, 13 and 18, and the
        ' Options label on row 23.
        r = r + 5
        Display_Enc_WPF.AddGridTBNew(glSeasonW.g_Encyclopedia, "1.2", Brushes.Black, r, c, "LM", 12, 1, 1, "", "")
        Display_Enc_WPF.AddGridTBNew(glSeasonW.g_Encyclopedia, "Season", Brushes.Black, r, c + 1, "LM", 12, 1, 1, "", "")

        myGrid = New Grid
        glSeasonW.g_Encyclopedia.Children.Add(myGrid)
        SetGrid(myGrid, 4, 3, 0, "111")
        Grid.SetRow(myGrid, r) : Grid.SetColumn(myGrid, c + 1) : Grid.SetRowSpan(myGrid, 5)
        Display_Enc_WPF.AddGridTBNew(myGrid, "Qual", Brushes.Black, 0, 1, "CM", 12, 1, 1, "", "")
        Display_Enc_WPF.AddGridTBNew(myGrid, "Min", Brushes.Black, 0, 2, "CM", 12, 1, 1, "", "")
        Display_Enc_WPF.AddGridTBNew(myGrid, "PA", Brushes.Black, 1, 0, "LM", 12, 1, 1, "", "")
        Display_Enc_WPF.AddGridTBNew(myGrid, "IP", Brushes.Black, 2, 0, "LM", 12, 1, 1, "", "")
        Display_Enc_WPF.AddGridTBNew(myGrid, "Inn", Brushes.Black, 3, 0, "LM", 12, 1, 1, "", "")

        ' Codes 4-6 are the season qualifiers and 104-106 their minimums.
        AddQualNew(myGrid, 4, 1, 1)
        AddQualNew(myGrid, 5, 2, 1)
        AddQualNew(myGrid, 6, 3, 1)
        AddQualNew(myGrid, 104, 1, 2)
        AddQualNew(myGrid, 105, 2, 2)
        AddQualNew(myGrid, 106, 3, 2)


        r = r + 5
        Display_Enc_WPF.AddGridTBNew(glSeasonW.g_Encyclopedia, "1.3", Brushes.Black, r, c, "LM", 12, 1, 1, "", "")
        Display_Enc_WPF.AddGridTBNew(glSeasonW.g_Encyclopedia, "Playoff Career", Brushes.Black, r, c + 1, "LM", 12, 1, 1, "", "")

        myGrid = New Grid
        glSeasonW.g_Encyclopedia.Children.Add(myGrid)
        SetGrid(myGrid, 4, 3, 0, "111")
        Grid.SetRow(myGrid, r) : Grid.SetColumn(myGrid, c + 1) : Grid.SetRowSpan(myGrid, 5)
        ' The playoff blocks have only one value column. The Qual heading and boxes 7 to 9 sit in
        ' column 2, where the regular blocks put Min, and column 1 is left empty.
        Display_Enc_WPF.AddGridTBNew(myGrid, "Qual", Brushes.Black, 0, 2, "CM", 12, 1, 1, "", "")
        Display_Enc_WPF.AddGridTBNew(myGrid, "PA", Brushes.Black, 1, 0, "LM", 12, 1, 1, "", "")
        Display_Enc_WPF.AddGridTBNew(myGrid, "IP", Brushes.Black, 2, 0, "LM", 12, 1, 1, "", "")
        Display_Enc_WPF.AddGridTBNew(myGrid, "Inn", Brushes.Black, 3, 0, "LM", 12, 1, 1, "", "")

        AddQualNew(myGrid, 7, 1, 2)
        AddQualNew(myGrid, 8, 2, 2)
        AddQualNew(myGrid, 9, 3, 2)

        r = r + 5
        Display_Enc_WPF.AddGridTBNew(glSeasonW.g_Encyclopedia, "1.4", Brushes.Black, r, c, "LM", 12, 1, 1, "", "")
        Display_Enc_WPF.AddGridTBNew(glSeasonW.g_Encyclopedia, "Playoff Season", Brushes.Black, r, c + 1, "LM", 12, 1, 1, "", "")

        myGrid = New Grid
        glSeasonW.g_Encyclopedia.Children.Add(myGrid)
        SetGrid(myGrid, 4, 3, 0, "111")
        Grid.SetRow(myGrid, r) : Grid.SetColumn(myGrid, c + 1) : Grid.SetRowSpan(myGrid, 5)
        Display_Enc_WPF.AddGridTBNew(myGrid, "Qual", Brushes.Black, 0, 2, "CM", 12, 1, 1, "", "")
        Display_Enc_WPF.AddGridTBNew(myGrid, "PA", Brushes.Black, 1, 0, "LM", 12, 1, 1, "", "")
        Display_Enc_WPF.AddGridTBNew(myGrid, "IP", Brushes.Black, 2, 0, "LM", 12, 1, 1, "", "")
        Display_Enc_WPF.AddGridTBNew(myGrid, "Inn", Brushes.Black, 3, 0, "LM", 12, 1, 1, "", "")

        ' Codes 10 to 12 are the playoff season qualifiers, again without minimums.
        AddQualNew(myGrid, 10, 1, 2)
        AddQualNew(myGrid, 11, 2, 2)
        AddQualNew(myGrid, 12, 3, 2)


        r = r + 5
        Display_Enc_WPF.AddGridTBNew(glSeasonW.g_Encyclopedia, "1.5", Brushes.Black, r, c, "LM", 12, 1, 1, "", "")
        Display_Enc_WPF.AddGridTBNew(glSeasonW.g_Encyclopedia, "Options", Brushes.Black, r, c + 1, "LM", 12, 1, 1, "", "")

        ' Each option row is a two-column child grid, with a label in column 0 and the square from
        ' AddOption in column 1. Column 0 is fixed at one 15th of the window width so that all
        ' squares line up.
        Dim tGrid As New Grid
        Dim rdBorder As New Border
        r += 1
        SetGrid(tGrid, 1, 2, 0, "41")
        Grid.SetRowSpan(tGrid, 1)
        tGrid.ColumnDefinitions(0).Width = New GridLength(glSeasonW.ActualWidth / 15)

        tGrid.HorizontalAlignment = HorizontalAlignment.Left : tGrid.VerticalAlignment = VerticalAlignment.Center
        Display_Enc_WPF.AddGridTBNew(tGrid, " Real Stats:", Brushes.Black, 0, 0, "L", 12, 1, 1, "", "")
        ' The first argument becomes the square's Tag, which EncOption_Click reads to choose the
        ' flag to flip. The tags are 1 for Real Stats, 5 for X Real Stats, 2 for Playoffs, 3 for
        ' Sounds and 4 for Typewriter.
        rdBorder = AddOption(1, glEncyclopedia.RealStats)
        Grid.SetColumn(rdBorder, 1)
        Grid.SetRow(tGrid, r) : Grid.SetColumn(tGrid, c + 1) : tGrid.Children.Add(rdBorder)
        glSeasonW.g_Encyclopedia.Children.Add(tGrid)

        r += 1 : tGrid = New Grid
        SetGrid(tGrid, 1, 2, 0, "41")
        Grid.SetRowSpan(tGrid, 1)
        tGrid.ColumnDefinitions(0).Width = New GridLength(glSeasonW.ActualWidth / 15)
        tGrid.HorizontalAlignment = HorizontalAlignment.Left : tGrid.VerticalAlignment = VerticalAlignment.Center
        Display_Enc_WPF.AddGridTBNew(tGrid, " X Real Stats:", Brushes.Black, 0, 0, "L", 12, 1, 1, "", "")
        rdBorder = AddOption(5, glEncyclopedia.NoRealStats)
        Grid.SetColumn(rdBorder, 1)
        Grid.SetRow(tGrid, r) : Grid.SetColumn(tGrid, c + 1) : tGrid.Children.Add(rdBorder)
        glSeasonW.g_Encyclopedia.Children.Add(tGrid)


        ' The Playoffs toggle is drawn only when HasPlayoff is True. Without it, Sounds and
        ' Typewriter move up to rows 26 and 27 instead of 27 and 28.
        If glEncyclopedia.HasPlayoff = True Then
            r += 1 : tGrid = New Grid
            SetGrid(tGrid, 1, 2, 0, "41")
            Grid.SetRowSpan(tGrid, 1)
            tGrid.ColumnDefinitions(0).Width = New GridLength(glSeasonW.ActualWidth / 15)
            tGrid.HorizontalAlignment = HorizontalAlignment.Left : tGrid.VerticalAlignment = VerticalAlignment.Center
            Display_Enc_WPF.AddGridTBNew(tGrid, " Playoffs:", Brushes.Black, 0, 0, "L", 12, 1, 1, "", "")
            rdBorder = AddOption(2, glEncyclopedia.Playoff)
            Grid.SetColumn(rdBorder, 1)
            Grid.SetRow(tGrid, r) : Grid.SetColumn(tGrid, c + 1) : tGrid.Children.Add(rdBorder)
            glSeasonW.g_Encyclopedia.Children.Add(tGrid)
        End If

        r += 1 : tGrid = New Grid
        SetGrid(tGrid, 1, 2, 0, "41")
        Grid.SetRowSpan(tGrid, 1)
        tGrid.ColumnDefinitions(0).Width = New GridLength(glSeasonW.ActualWidth / 15)

        tGrid.HorizontalAlignment = HorizontalAlignment.Left : tGrid.VerticalAlignment = VerticalAlignment.Center
        Display_Enc_WPF.AddGridTBNew(tGrid, " Sounds:", Brushes.Black, 0, 0, "L", 12, 1, 1, "", "")
        rdBorder = AddOption(3, glEncUserOptions.Sounds)
        Grid.SetColumn(rdBorder, 1)
        Grid.SetRow(tGrid, r) : Grid.SetColumn(tGrid, c + 1) : tGrid.Children.Add(rdBorder)
        glSeasonW.g_Encyclopedia.Children.Add(tGrid)

        r += 1 : tGrid = New Grid
        SetGrid(tGrid, 1, 2, 0, "41")
        Grid.SetRowSpan(tGrid, 1)
        tGrid.ColumnDefinitions(0).Width = New GridLength(glSeasonW.ActualWidth / 15)

        tGrid.HorizontalAlignment = HorizontalAlignment.Left : tGrid.VerticalAlignment = VerticalAlignment.Center
        Display_Enc_WPF.AddGridTBNew(tGrid, " Typewriter:", Brushes.Black, 0, 0, "L", 12, 1, 1, "", "")
        rdBorder = AddOption(4, glEncUserOptions.Typewriter)
        Grid.SetColumn(rdBorder, 1)
        Grid.SetRow(tGrid, r) : Grid.SetColumn(tGrid, c + 1) : tGrid.Children.Add(rdBorder)
        glSeasonW.g_Encyclopedia.Children.Add(tGrid)

        glSeasonW.stk_EncMenu.Visibility = Visibility.Hidden
        HideShowEnc(1)

        ' MenuString is assigned before ShowEncMenu runs, so any read of it during that call sees
        ' "01" rather than the previous page's value.
        glEncData.MenuString = "01"
        ShowEncMenu()
        ShowContentsHelp(False)

    End Sub

    ''' <summary>
    ''' Creates one qualifier text box tied to a glEncyclopedia field chosen by iWhich. Codes 1-3
    ''' are career, 4-6 season, 7-9 playoff career and 10-12 playoff season (each PA, IP, Inn), and
    ''' 101-106 are the minimums for the first two groups. No binding is used; the TextChanged
    ''' handler pushes every edit into the field. Any other iWhich leaves the box empty with no
    ''' handler, but it is still added to gAdd.
    ''' </summary>
    Public Sub AddQualNew(ByVal gAdd As Grid, ByVal iWhich As Integer, ByVal iRow As Integer, ByVal iCol As Integer)
        Dim tb As TextBox = GetQualTBNew()
        Select Case iWhich
            Case 1
                ' The handler is attached before Text is set, so the assignment below already
                ' raises TextChanged and stores Val of the displayed text back into the same
                ' field.
                AddHandler tb.TextChanged, AddressOf PAQualR_Change
                tb.Text = glEncyclopedia.PAQualR
            Case 2
                AddHandler tb.TextChanged, AddressOf IPQualR_Change
                tb.Text = glEncyclopedia.IPQualR
            Case 3
                AddHandler tb.TextChanged, AddressOf InnQualR_Change
                tb.Text = glEncyclopedia.InnQualR
            Case 4
                AddHandler tb.TextChanged, AddressOf PAQualSR_Change
                tb.Text = glEncyclopedia.PAQualSR
            Case 5
                AddHandler tb.TextChanged, AddressOf IPQualSR_Change
                tb.Text = glEncyclopedia.IPQualSR
            Case 6
                AddHandler tb.TextChanged, AddressOf InnQualSR_Change
                tb.Text = glEncyclopedia.InnQualSR
            Case 7
                AddHandler tb.TextChanged, AddressOf PAQualP_Change
                tb.Text = glEncyclopedia.PAQualP
            Case 8
                AddHandler tb.TextChanged, AddressOf IPQualP_Change
                tb.Text = glEncyclopedia.IPQualP
            Case 9
                AddHandler tb.TextChanged, AddressOf InnQualP_Change
                tb.Text = glEncyclopedia.InnQualP
            Case 10
                AddHandler tb.TextChanged, AddressOf PAQualSP_Change
                tb.Text = glEncyclopedia.PAQualSP
            Case 11
                AddHandler tb.TextChanged, AddressOf IPQualSP_Change
                tb.Text = glEncyclopedia.IPQualSP
            Case 12
                AddHandler tb.TextChanged, AddressOf InnQualSP_Change
                tb.Text = glEncyclopedia.InnQualSP

            Case 101
                AddHandler tb.TextChanged, AddressOf MinPAQualR_Change
                tb.Text = glEncyclopedia.MinPAQualR
            Case 102
                AddHandler tb.TextChanged, AddressOf MinIPQualR_Change
                tb.Text = glEncyclopedia.MinIPQualR
            Case 103
                AddHandler tb.TextChanged, AddressOf MinInnQualR_Change
                tb.Text = glEncyclopedia.MinInnQualR
            Case 104
                AddHandler tb.TextChanged, AddressOf MinPAQualSR_Change
                tb.Text = glEncyclopedia.MinPAQualSR
            Case 105
                AddHandler tb.TextChanged, AddressOf MinIPQualSR_Change
                tb.Text = glEncyclopedia.MinIPQualSR
            Case 106
                AddHandler tb.TextChanged, AddressOf MinInnQualSR_Change
                tb.Text = glEncyclopedia.MinInnQualSR
        End Select

        ' iRow and iCol place the box inside gAdd, the child block grid built by ShowEncContents.
        Grid.SetRow(tb, iRow) : Grid.SetColumn(tb, iCol)
        gAdd.Children.Add(tb)
    End Sub

    ''' <summary>
    ''' A variant of AddQualNew that wraps the box in its own two-column grid with a "  iText:"
    ''' label in column 0. The box from GetQualTB already carries row 0, column 1, which puts it
    ''' beside the label. The field codes and handlers match AddQualNew, but here it is the wrapper,
    ''' not the box, that is placed at iRow, iCol in gAdd.
    ''' </summary>
    Public Sub AddQual(ByVal gAdd As Grid, ByVal iWhich As Integer, ByVal iRow As Integer, ByVal iCol As Integer, ByVal iText As String)
        Dim gr As New Grid
        SetGrid(gr, 1, 2, 0, "23")
        ' The label column is one 50th of the window width.
        gr.ColumnDefinitions(0).Width = New GridLength(glSeasonW.ActualWidth / 50)

        gr.HorizontalAlignment = HorizontalAlignment.Left : gr.VerticalAlignment = VerticalAlignment.Center
        Display_Enc_WPF.AddGridTBNew(gr, "  " & iText & ":", Brushes.Black, 0, 0, "L", 12, 1, 1, "", "")
        Dim tb As TextBox = GetQualTB()
        Select Case iWhich
            Case 1
                AddHandler tb.TextChanged, AddressOf PAQualR_Change
                tb.Text = glEncyclopedia.PAQualR
            Case 2
                AddHandler tb.TextChanged, AddressOf IPQualR_Change
                tb.Text = glEncyclopedia.IPQualR
            Case 3
                AddHandler tb.TextChanged, AddressOf InnQualR_Change
                tb.Text = glEncyclopedia.InnQualR
            Case 4
                AddHandler tb.TextChanged, AddressOf PAQualSR_Change
                tb.Text = glEncyclopedia.PAQualSR
            Case 5
                AddHandler tb.TextChanged, AddressOf IPQualSR_Change
                tb.Text = glEncyclopedia.IPQualSR
            Case 6
                AddHandler tb.TextChanged, AddressOf InnQualSR_Change
                tb.Text = glEncyclopedia.InnQualSR
            Case 7
                AddHandler tb.TextChanged, AddressOf PAQualP_Change
                tb.Text = glEncyclopedia.PAQualP
            Case 8
                AddHandler tb.TextChanged, AddressOf IPQualP_Change
                tb.Text = glEncyclopedia.IPQualP
            Case 9
                AddHandler tb.TextChanged, AddressOf InnQualP_Change
                tb.Text = glEncyclopedia.InnQualP
            Case 10
                AddHandler tb.TextChanged, AddressOf PAQualSP_Change
                tb.Text = glEncyclopedia.PAQualSP
            Case 11
                AddHandler tb.TextChanged, AddressOf IPQualSP_Change
                tb.Text = glEncyclopedia.IPQualSP
            Case 12
                AddHandler tb.TextChanged, AddressOf InnQualSP_Change
                tb.Text = glEncyclopedia.InnQualSP

            Case 101
                AddHandler tb.TextChanged, AddressOf MinPAQualR_Change
                tb.Text = glEncyclopedia.MinPAQualR
            Case 102
                AddHandler tb.TextChanged, AddressOf MinIPQualR_Change
                tb.Text = glEncyclopedia.MinIPQualR
            Case 103
                AddHandler tb.TextChanged, AddressOf MinInnQualR_Change
                tb.Text = glEncyclopedia.MinInnQualR
            Case 104
                AddHandler tb.TextChanged, AddressOf MinPAQualSR_Change
                tb.Text = glEncyclopedia.MinPAQualSR
            Case 105
                AddHandler tb.TextChanged, AddressOf MinIPQualSR_Change
                tb.Text = glEncyclopedia.MinIPQualSR
            Case 106
                AddHandler tb.TextChanged, AddressOf MinInnQualSR_Change
                tb.Text = glEncyclopedia.MinInnQualSR
        End Select

        Grid.SetRow(gr, iRow) : Grid.SetColumn(gr, iCol)
        gr.Children.Add(tb)
        gAdd.Children.Add(gr)
    End Sub

    ''' <summary>
    ''' Builds a square toggle from an outer bordered Border, one 50th of the window height on each
    ''' side, and an inner Border filled black when bON is True and transparent otherwise. The click
    ''' handler and the Tag sit on the outer Border. The Tag is stored as a String (an integer 5
    ''' becomes "5"), and EncOption_Click turns it back into a number with Val. The square never
    ''' changes its own fill; a new state shows only after ShowEncContents redraws.
    ''' </summary>
    Public Function AddOption(ByVal Tag As String, ByVal bON As Boolean) As Border
        Dim rdBorder As New Border
        With rdBorder
            .BorderBrush = Brushes.Black
            .Margin = New Thickness(GetThickness(2))
            .BorderThickness = New Thickness(GetThickness(1))
            .Height = glSeasonW.ActualHeight / 50 : .Width = .Height
            AddHandler .MouseDown, AddressOf EncOption_Click
            .Tag = Tag
        End With

        Dim rdBorder1 As New Border
        With rdBorder1
            If bON = True Then
                .Background = Brushes.Black
            Else
                .Background = Brushes.Transparent
            End If

            .Margin = New Thickness(GetThickness(3))
            .Height = glSeasonW.ActualHeight / 50 : .Width = .Height

        End With

        rdBorder.Child = rdBorder1

        Return rdBorder
    End Function

    ''' <summary>
    ''' Flips the setting chosen by the toggle's Tag, then redraws so the square shows the new
    ''' state. Nothing happens when fBlock() returns True. Tags 1 and 5 exclude each other:
    ''' switching either on clears the other, but switching one off leaves the other as it is, so
    ''' both can be off. Only Sounds and Typewriter call SaveEncUserOptions; the other toggles
    ''' change glEncyclopedia in memory only. A Tag outside 1 to 5 matches no case and changes
    ''' nothing.
    ''' </summary>
    Public Sub EncOption_Click(ByVal sender As Object, ByVal e As MouseButtonEventArgs)
        e.Handled = True
        If fBlock() = True Then Exit Sub

        ' Val reads the Tag text, so "3" gives 3, and a Tag without leading digits gives 0, which
        ' matches no case.
        Select Case CInt(Val(CType(sender, FrameworkElement).Tag))
            Case 1
                glEncyclopedia.RealStats = Not glEncyclopedia.RealStats
                If glEncyclopedia.RealStats = True Then glEncyclopedia.NoRealStats = False
                ShowEncContents()
            Case 2
                ' Toggling Playoff changes much of the redrawn page: the franchise list is
                ' filtered, Highlights column 2 is read, and the awards chapter is left out.
                glEncyclopedia.Playoff = Not glEncyclopedia.Playoff
                ShowEncContents()
            Case 3
                glEncUserOptions.Sounds = Not glEncUserOptions.Sounds
                SaveEncUserOptions()
                ShowEncContents()
            Case 4
                glEncUserOptions.Typewriter = Not glEncUserOptions.Typewriter
                SaveEncUserOptions()
                ShowEncContents()
            Case 5
                glEncyclopedia.NoRealStats = Not glEncyclopedia.NoRealStats
                If glEncyclopedia.NoRealStats = True Then glEncyclopedia.RealStats = False
                ShowEncContents()
        End Select
    End Sub

    ''' <summary>
    ''' Each *_Change handler writes Val of the box text into its field on every keystroke. Val
    ''' reads the leading number, so "150" gives 150, "15x" gives 15, and "" or "abc" gives 0;
    ''' clearing the box sets the field to 0 until a new value is typed. sender.text is late-bound,
    ''' so the sender must expose a Text member at run time. This handler and the next two serve the
    ''' playoff career codes 7 to 9.
    ''' </summary>
    Public Sub PAQualP_Change(ByVal sender As Object, ByVal e As System.Windows.Controls.TextChangedEventArgs)
        e.Handled = True
        glEncyclopedia.PAQualP = Val(sender.text)
    End Sub

    Public Sub IPQualP_Change(ByVal sender As Object, ByVal e As System.Windows.Controls.TextChangedEventArgs)
        e.Handled = True
        glEncyclopedia.IPQualP = Val(sender.text)
    End Sub

    Public Sub InnQualP_Change(ByVal sender As Object, ByVal e As System.Windows.Controls.TextChangedEventArgs)
        e.Handled = True
        glEncyclopedia.InnQualP = Val(sender.text)
    End Sub

    ''' <summary>
    ''' Playoff season group, AddQualNew codes 10 to 12.
    ''' </summary>
    Public Sub PAQualSP_Change(ByVal sender As Object, ByVal e As System.Windows.Controls.TextChangedEventArgs)
        e.Handled = True
        glEncyclopedia.PAQualSP = Val(sender.text)
    End Sub

    Public Sub IPQualSP_Change(ByVal sender As Object, ByVal e As System.Windows.Controls.TextChangedEventArgs)
        e.Handled = True
        glEncyclopedia.IPQualSP = Val(sender.text)
    End Sub

    Public Sub InnQualSP_Change(ByVal sender As Object, ByVal e As System.Windows.Controls.TextChangedEventArgs)
        e.Handled = True
        glEncyclopedia.InnQualSP = Val(sender.text)
    End Sub

    ''' <summary>
    ''' Minimum handlers exist only for the regular career and season groups, which matches the Min
    ''' column that ShowEncContents gives to those two blocks only. This one and the next two serve
    ''' codes 101 to 103.
    ''' </summary>
    Public Sub MinPAQualR_Change(ByVal sender As Object, ByVal e As System.Windows.Controls.TextChangedEventArgs)
        e.Handled = True
        glEncyclopedia.MinPAQualR = Val(sender.text)
    End Sub

    Public Sub MinIPQualR_Change(ByVal sender As Object, ByVal e As System.Windows.Controls.TextChangedEventArgs)
        e.Handled = True
        glEncyclopedia.MinIPQualR = Val(sender.text)
    End Sub

    Public Sub MinInnQualR_Change(ByVal sender As Object, ByVal e As System.Windows.Controls.TextChangedEventArgs)
        e.Handled = True
        glEncyclopedia.MinInnQualR = Val(sender.text)
    End Sub

    ''' <summary>
    ''' Career group, AddQualNew codes 1 to 3.
    ''' </summary>
    Public Sub PAQualR_Change(ByVal sender As Object, ByVal e As System.Windows.Controls.TextChangedEventArgs)
        e.Handled = True
        glEncyclopedia.PAQualR = Val(sender.text)
    End Sub

    Public Sub IPQualR_Change(ByVal sender As Object, ByVal e As System.Windows.Controls.TextChangedEventArgs)
        e.Handled = True
        glEncyclopedia.IPQualR = Val(sender.text)
    End Sub

    Public Sub InnQualR_Change(ByVal sender As Object, ByVal e As System.Windows.Controls.TextChangedEventArgs)
        e.Handled = True
        glEncyclopedia.InnQualR = Val(sender.text)
    End Sub

    ''' <summary>
    ''' Season group, AddQualNew codes 4 to 6.
    ''' </summary>
    Public Sub PAQualSR_Change(ByVal sender As Object, ByVal e As System.Windows.Controls.TextChangedEventArgs)
        e.Handled = True
        glEncyclopedia.PAQualSR = Val(sender.text)
    End Sub

    Public Sub IPQualSR_Change(ByVal sender As Object, ByVal e As System.Windows.Controls.TextChangedEventArgs)
        e.Handled = True
        glEncyclopedia.IPQualSR = Val(sender.text)
    End Sub

    Public Sub InnQualSR_Change(ByVal sender As Object, ByVal e As System.Windows.Controls.TextChangedEventArgs)
        e.Handled = True
        glEncyclopedia.InnQualSR = Val(sender.text)
    End Sub

    ''' <summary>
    ''' Season minimums, AddQualNew codes 104 to 106.
    ''' </summary>
    Public Sub MinPAQualSR_Change(ByVal sender As Object, ByVal e As System.Windows.Controls.TextChangedEventArgs)
        e.Handled = True
        glEncyclopedia.MinPAQualSR = Val(sender.text)
    End Sub

    Public Sub MinIPQualSR_Change(ByVal sender As Object, ByVal e As System.Windows.Controls.TextChangedEventArgs)
        e.Handled = True
        glEncyclopedia.MinIPQualSR = Val(sender.text)
    End Sub

    Public Sub MinInnQualSR_Change(ByVal sender As Object, ByVal e As System.Windows.Controls.TextChangedEventArgs)
        e.Handled = True
        glEncyclopedia.MinInnQualSR = Val(sender.text)
    End Sub

    ''' <summary>
    ''' Builds the styled qualifier box used by AddQual. It presets row 0, column 1 so the box drops
    ''' beside the label in AddQual's grid. The width is one 35th of the window width, and the text
    ''' is right-aligned so that numbers line up. The selection uses glColours.Background at 10%
    ''' opacity.
    ''' </summary>
    Public Function GetQualTB() As TextBox
        Dim tb As New TextBox
        With tb
            .Background = New SolidColorBrush(Colors.White)
            .Foreground = Brushes.Black
            .VerticalAlignment = VerticalAlignment.Bottom
            .Margin = New Thickness(GetThickness(10), GetThickness(2), 0, 0)
            .Width = glSeasonW.ActualWidth / 35
            .FontWeight = FontWeights.Normal
            .FontSize = GetFontSize(12, False)
            .SelectionBrush = New SolidColorBrush(glColours.Background)
            .SelectionOpacity = 0.1
            .SelectAll()
            .HorizontalContentAlignment = HorizontalAlignment.Right
            .HorizontalAlignment = HorizontalAlignment.Left
            Grid.SetRow(tb, 0)
            Grid.SetColumn(tb, 1)
        End With
        Return tb
    End Function

    ''' <summary>
    ''' The same box as GetQualTB without the row and column settings, because AddQualNew positions
    ''' the box itself with iRow and iCol.
    ''' </summary>
    Public Function GetQualTBNew() As TextBox
        Dim tb As New TextBox
        With tb
            .Background = New SolidColorBrush(Colors.White)
            .Foreground = Brushes.Black
            .VerticalAlignment = VerticalAlignment.Bottom
            .Margin = New Thickness(GetThickness(10), GetThickness(2), 0, 0)
            .Width = glSeasonW.ActualWidth / 35
            .FontWeight = FontWeights.Normal
            .FontSize = GetFontSize(12, False)
            .SelectionBrush = New SolidColorBrush(glColours.Background)
            .SelectionOpacity = 0.1
            .SelectAll()
            .HorizontalContentAlignment = HorizontalAlignment.Right
            .HorizontalAlignment = HorizontalAlignment.Left
        End With
        Return tb
    End Function

    ''' <summary>
    ''' Opens the page for a contents entry. The Tag is parsed into StatCat and kept in
    ''' glEncData.StatCat, and PageFlip runs before any page is built. For highlight codes, Sort
    ''' holds the Highlights row number (code - 500) and Pos picks the layout: 1 for the batting
    ''' list, 5 for pitching, 6 for triple plays, 2 and 3 for the other fielding lists, 4 for game
    ''' highlights and 7 for hitting streaks.
    ''' </summary>
    Public Sub EncIndex_Click(ByVal sender As Object, ByVal e As RoutedEventArgs)
        e.Handled = True
        If fBlock() = True Then Exit Sub

        ' Val of a Tag without leading digits gives 0. That matches no case, so the page still
        ' flips but no handler below runs.
        Dim StatCat As Integer = Val(CType(sender, FrameworkElement).Tag)
        glEncData.StatCat = StatCat

        glData.FromStats = False
        ' A new filter is made on every click, so Sort and Pos set by an earlier page never carry
        ' over into the cases below.
        glEncFilter = New c_EncFilter

        PageFlip()
        Select Case StatCat
            Case 100
                glEncData.PlayerPitcher = False : glEncData.PlayerLetter = 1
                ShowPlayerSelection(True)
            Case 101
                glEncData.PlayerPitcher = True : glEncData.PlayerLetter = 1
                ShowPlayerSelection(True)
            Case 102
                'leaders
                ShowLeadersCareerBatting()
                ShowLeadersHelp(False)
            Case 103
                'leaders
                ShowLeadersCareerPitching()
                ShowLeadersHelp(False)
            Case 104
                'leaders
                ShowLeadersSeasonBatting()
                ShowLeadersHelp(False)
            Case 105
                'leaders
                ShowLeadersSeasonPitching()
                ShowLeadersHelp(False)
            Case 106
                'manager
                glEncFilter.Sort = 1
                GetManagerStats()
                ShowCareerManager()
            Case 501 To 510
                ' Sort becomes the Highlights row number, so 503 gives 3.
                glEncFilter.Sort = StatCat - 500
                glEncFilter.Pos = 1
                GetEncHighlights1()
                ShowEncHighlights1()
                ShowHighHelp(False)
            Case 521 To 523, 525
                glEncFilter.Sort = StatCat - 500
                glEncFilter.Pos = 5
                GetEncHighlights1()
                ShowEncHighlights5(True)
                ShowHighHelp(False)
            Case 531
                glEncFilter.Sort = StatCat - 500
                glEncFilter.Pos = 6
                GetEncHighlights1()
                ShowEncHighlights6()
                ShowHighHelp(False)
            Case 532 To 534
                glEncFilter.Sort = StatCat - 500
                glEncFilter.Pos = 2
                GetEncHighlights1()
                ShowEncHighlights2()
                ShowHighHelp(False)
            Case 535 To 536
                glEncFilter.Sort = StatCat - 500
                glEncFilter.Pos = 3
                GetEncHighlights1()
                ShowEncHighlights3()
                ShowHighHelp(False)
            ' Game codes 551-565 load their data with GetEncHighlights2 instead of
            ' GetEncHighlights1.
            Case 551 To 565
                'highlights 51-65
                glEncFilter.Sort = StatCat - 500
                glEncFilter.Pos = 4
                GetEncHighlights2()
                ShowEncHighlights4()
                ShowHighHelp(False)
                'awards
            Case 601, 603, 614, 615, 616
                'batters
                glEncFilter.Pos = StatCat - 600 ' AwardID
                ' For awards, Pos and Sort both get the award number 1 to 19 (code - 600), which
                ' is the award's position in the ShowEncContents list; for example, 615 gives 15,
                ' the HR leader entry.
                glEncFilter.Sort = StatCat - 600 'Parent
                GetEncAwardsB()
                ShowAwardsBatting()
            Case 602, 604, 617, 618, 619
                'pitchers
                glEncFilter.Pos = StatCat - 600 'AwardID
                glEncFilter.Sort = StatCat - 600 'Parent
                GetEncAwardsP()
                ShowAwardsPitching()
            Case 605 To 613
                glEncFilter.Pos = StatCat - 600 'AwardID
                glEncFilter.Sort = StatCat - 600 'Parent
                GetEncAwardsF()
                ShowAwardsFielding()
            Case 888
                Create_HTML()
            Case 999
                ' Hitting streaks use the fixed Highlights row 8, the same entry ShowEncContents
                ' checks before it attaches code 999.
                glEncFilter.Sort = 8 : glEncFilter.Pos = 7
                GetEncHitStreak()
                SetStartStopH()
                ShowEncHighlights7()
                ShowHighHelp(False)
            Case Is > 1000
                'game lines
        End Select
    End Sub

    ''' <summary>
    ''' Opens one franchise's detail page. The Tag is parsed with Val into glEncData.FranchiseID;
    ''' for entries built by ShowEncContents it is the franchise's index in glEncFranchise. FRR and
    ''' FRY are cleared and a new filter is made before ShowFranchiseDetailVeryNew(True) builds the
    ''' page.
    ''' </summary>
    Public Sub ShowFranchise_Click(ByVal sender As Object, ByVal e As RoutedEventArgs)
        e.Handled = True
        If fBlock() = True Then Exit Sub

        glEncData.FranchiseID = Val(CType(sender, FrameworkElement).Tag)

        glData.FromStats = False
        glEncFilter = New c_EncFilter

        glEncData.FRR = False : glEncData.FRY = False
        ShowFranchiseDetailVeryNew(True)
        ShowFranchiseHelp(False)
    End Sub

    ''' <summary>
    ''' Builds a chapter banner but does not add it; the caller must add the returned grid to its
    ''' parent. The light-gray grid at iRow, iCol spans two rows and two columns, covering both the
    ''' number and the title column, so callers start their entries two rows lower. Row 0 reads
    ''' CHAPTER n, or APPENDIX n when bApp is True, and row 1 shows SubCat.
    ''' </summary>
    Public Function SetupChapter(ByVal Chapter As Integer, ByVal SubCat As String, ByVal iRow As Integer, ByVal iCol As Integer, Optional ByVal bApp As Boolean = False) As Grid
        Dim gMain As New Grid
        With gMain
            .Background = Brushes.LightGray
            Grid.SetRow(gMain, iRow) : Grid.SetColumn(gMain, iCol) : Grid.SetColumnSpan(gMain, 2) : Grid.SetRowSpan(gMain, 2)
            SetGrid(gMain, 2, 1, 0, "1")
            .Margin = New Thickness(0, 0, GetThickness(6), 0)
            .HorizontalAlignment = HorizontalAlignment.Stretch
            .VerticalAlignment = VerticalAlignment.Stretch
        End With

        Dim bdr1 As New Border
        With bdr1
            ' A new brush is created instead of using Brushes.Black because the shared Brushes
            ' instances are frozen and their Opacity cannot be changed. The result is a faint band
            ' with a white rule beneath it.
            .Background = New SolidColorBrush(Colors.Black) : .Background.Opacity = 0.1
            .BorderThickness = New Thickness(0, 0, 0, GetThickness(2))
            .BorderBrush = Brushes.White
            Grid.SetRow(bdr1, 0)
            .HorizontalAlignment = HorizontalAlignment.Stretch
            .VerticalAlignment = VerticalAlignment.Stretch
        End With
        gMain.Children.Add(bdr1)

        If bApp = True Then
            Display_Enc_WPF.AddGridTBNew(gMain, "  APPENDIX " & Chapter, Brushes.Black, 0, 0, "L", 12, 1, 1, "", "")
        Else
            Display_Enc_WPF.AddGridTBNew(gMain, "  CHAPTER " & Chapter, Brushes.Black, 0, 0, "L", 12, 1, 1, "", "")
        End If
        Display_Enc_WPF.AddGridTBNew(gMain, "  " & SubCat, Brushes.Black, 1, 0, "LB", 12, 1, 1, "", "")

        Return gMain

    End Function

End Module
