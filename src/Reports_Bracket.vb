' Rebuilds a five-round, 31-game playoff bracket from the slot assignments stored in
' glPlayoff.POTeams. It either draws the bracket into the season window's standings grid or copies
' it into glData.PlayoffGames. Both entry points fill the module array mTeams by starting at the
' two final slots and tracing each team back, round by round, to the match it came from, so each
' later slot lines up with the pair that fed it. The FindBack routines must run from the final
' downward, because each one reads slots the previous one wrote. Series results come from FindWL,
' which counts wins between two teams across the schedule.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Media

Module Reports_Bracket

    ''' <summary>
    ''' Bracket slots: 1-32 are round one, 33-48 round two, 49-56 round three, 57-60 round four and
    ''' 61-62 the final. Index 0 is unused and 0 in a slot means empty. The match in slots 2p-65 and
    ''' 2p-64 feeds slot p, so for example slots 57 and 58 feed slot 61.
    ''' </summary>
    Private mTeams() As Integer
    ''' <summary>
    ''' Round whose team names get the editable style, or 0 when no round qualifies; set by
    ''' DisplayBracket.
    ''' </summary>
    Private iCanEditRound As Integer = 0

    ''' <summary>
    ''' Rebuilds mTeams from the stored bracket and redraws g_Standings with a name column and a
    ''' score column for each shown round, ending with the final.
    ''' </summary>
    Public Sub DisplayBracket()

        glSeasonW.lblstandingsName.FontSize = GetFontSize(20, False)
        glSeasonW.lblstandingsName.Content = glYear & " Postseason Bracket"
        ' Clearing this flag turns off the date cutoff in FindWL, so the win counts include every
        ' game in the schedule.
        glWeek.Dates(0, 0) = 0
        SetBlankBackground()

        SetHeader(glSeasonW.bdrstandings, glSeasonW.imgstandingsLogo)
        glSeasonW.stk_standings_menu.Children.Clear()

        ' Round of the last schedule entry; SetBlank refills the range for this round straight
        ' from POTeams instead of keeping traced values.
        Dim LastIndex As Integer = glScheduleDB(glScheduleDB.Count - 1).Round

        ReDim mTeams(62)

        ' The editable round is the round of the first entry, from index 1, that is not archived,
        ' cancelled or in progress. The second loop drops it to 0 if any game of that round is
        ' already archived or in progress. For example, if round 2's first game is unplayed but
        ' another round 2 game is in progress, no round is editable.
        iCanEditRound = 0
        For i = 1 To glScheduleDB.Count - 1
            With glScheduleDB(i)
                If .Archived = False And .Cancelled = False And .inProgress = False Then
                    iCanEditRound = .Round
                    Exit For
                End If
            End With
        Next
        For i = 1 To glScheduleDB.Count - 1
            With glScheduleDB(i)
                If iCanEditRound = .Round Then
                    If .Archived = True Then
                        iCanEditRound = 0
                        Exit For
                    ElseIf .inProgress = True Then
                        iCanEditRound = 0
                        Exit For
                    End If
                End If
            End With
        Next

        ' Start from the two finalists and place, in slots 57-60, each finalist and the opponent
        ' it met in round four.
        For t = 61 To 62
            If glPlayoff.POTeams(t) > 0 Then
                mTeams(t) = glPlayoff.POTeams(t)
                FindBack5760(t)
            End If
        Next

        ' When round four is the last scheduled round, its slots are taken as stored before
        ' tracing further back; the same pattern repeats for rounds three and two. After each
        ' level, SetBlank also fills the range from POTeams if tracing left it empty, for example
        ' when no finalist is set yet.
        If LastIndex = 4 Then SetBlank(57, 60, 4)
        For t = 57 To 60
            If mTeams(t) > 0 Then FindBack4956(t)
        Next
        SetBlank(57, 60, 4)
        If LastIndex = 3 Then SetBlank(49, 56, 3)
        For t = 49 To 56
            If mTeams(t) > 0 Then FindBack3348(t)
        Next
        SetBlank(49, 56, 3)
        If LastIndex = 2 Then SetBlank(33, 48, 2)
        For t = 33 To 48
            If mTeams(t) > 0 Then FindBack0132(t)
        Next
        SetBlank(33, 48, 2)

        ' Round one is taken as stored when tracing placed no team in it, or when round one is the
        ' last scheduled round.
        SetBlank(1, 32, 1)


        Dim Line1 As String
        Dim w1, w2 As Integer
        Dim bKey As String
        Dim x As Integer = 0

        With glSeasonW.g_Standings
            .Background = New SolidColorBrush(Colors.Black)
            .Background.Opacity = 0.05
            .RowDefinitions.Clear()
            .ColumnDefinitions.Clear()
            .Children.Clear()

            ' 33 rows: row 0 holds the round headings and rows 1-32 hold the round-one teams, one
            ' per row.
            For r = 1 To 33
                .RowDefinitions.Add(New RowDefinition)
                .RowDefinitions(.RowDefinitions.Count - 1).Height = New GridLength(glSeasonW.ActualHeight / 40)
            Next

            ' Ten columns form five name/score pairs. The name columns (0, 2, 4, 6, 8) get five
            ' times the width of the score columns, which keep the default one-star width.
            For c = 1 To 10
                .ColumnDefinitions.Add(New ColumnDefinition)
                If c Mod 2 = 1 Then
                    .ColumnDefinitions(.ColumnDefinitions.Count - 1).Width = New GridLength(5, GridUnitType.Star)
                End If
            Next

            w1 = 0
            w2 = 0
            bKey = ""

            ' Rounds before StartRound are not drawn, and x moves two columns right after each
            ' drawn round, so the first drawn round always starts in column 0.
            If glPlayoff.StartRound = 1 Then
                AddGridTB(glSeasonW.g_Standings, Trim(glPlayoff.Round(1)), Brushes.Black, 0, x, "LB", 12, 1, 1, "", "")
                For t = 1 To 32
                    If mTeams(t) > 0 Then
                        Line1 = "  " & fGetNameT(mTeams(t), False)
                        If glPlayoff.Seed(mTeams(t)) > 0 Then Line1 &= " [" & Format(glPlayoff.Seed(mTeams(t))) & "]"
                        bKey = ""
                        ' The ':' suffix on the style marks names in the editable round. The tag
                        ' passed after it pairs the round number with the team id.
                        If iCanEditRound = 1 Then bKey = ":"
                        AddGridTB(glSeasonW.g_Standings, Line1, Brushes.Black, t, x, "L" & bKey, 12, 1, 1, "1:" & mTeams(t), "")
                    End If
                    ' Odd slots start a match. Each gets a two-row connector border and, when both
                    ' teams are known and FindWL finds a decided game, each team's win count
                    ' beside its name.
                    If t Mod 2 = 1 Then
                        glSeasonW.g_Standings.Children.Add(GetPlayoffBorder(t, x, 2))
                        If mTeams(t) > 0 And mTeams(t + 1) > 0 Then
                            FindWL(mTeams(t), mTeams(t + 1), w1, w2)
                            ' Nothing is drawn when neither team has a win against the other.
                            If w1 = 0 And w2 = 0 Then
                            Else
                                AddGridTB(glSeasonW.g_Standings, Format(w1, ""), Brushes.Black, t, x + 1, "CB", 12, 1, 1, "", "")
                                AddGridTB(glSeasonW.g_Standings, Format(w2, ""), Brushes.Black, t + 1, x + 1, "CB", 12, 1, 1, "", "")
                            End If
                        End If
                    End If
                Next
                x += 2
            End If

            If glPlayoff.StartRound < 3 Then
                AddGridTB(glSeasonW.g_Standings, Trim(glPlayoff.Round(2)), Brushes.Black, 0, x, "LB", 12, 1, 1, "", "")
                For t = 33 To 48
                    If mTeams(t) > 0 Then
                        Line1 = "  " & fGetNameT(mTeams(t), False)
                        If glPlayoff.Seed(mTeams(t)) > 0 Then Line1 &= " [" & Format(glPlayoff.Seed(mTeams(t))) & "]"
                        bKey = ""
                        If iCanEditRound = 2 Then bKey = ":"
                        ' Each round-two pair sits between the round-one pairs that feed it. Slot
                        ' 33 goes to row 2 and slot 34 to row 3; slot 35 goes to row 6 and slot 36
                        ' to row 7. The even slot always lands one row below its odd partner.
                        If t Mod 2 = 1 Then
                            AddGridTB(glSeasonW.g_Standings, Line1, Brushes.Black, (t - 33) * 2 + 1 + 1, x, "L" & bKey, 12, 1, 1, "2:" & mTeams(t), "")
                        Else
                            AddGridTB(glSeasonW.g_Standings, Line1, Brushes.Black, (t - 33) * 2 + 1, x, "L" & bKey, 12, 1, 1, "2:" & mTeams(t), "")
                        End If
                    End If
                    If t Mod 2 = 1 Then
                        glSeasonW.g_Standings.Children.Add(GetPlayoffBorder((t - 33) * 2 + 1 + 1, x, 2))
                        If mTeams(t) > 0 And mTeams(t + 1) > 0 Then
                            FindWL(mTeams(t), mTeams(t + 1), w1, w2)
                            If w1 = 0 And w2 = 0 Then
                            Else
                                AddGridTB(glSeasonW.g_Standings, Format(w1, ""), Brushes.Black, (t - 33) * 2 + 1 + 1, x + 1, "CB", 12, 1, 1, "", "")
                                AddGridTB(glSeasonW.g_Standings, Format(w2, ""), Brushes.Black, (t + 1 - 33) * 2 + 1, x + 1, "CB", 12, 1, 1, "", "")
                            End If
                        End If
                    End If
                Next
                x += 2
            End If
            If glPlayoff.StartRound < 4 Then
                AddGridTB(glSeasonW.g_Standings, Trim(glPlayoff.Round(3)), Brushes.Black, 0, x, "LB", 12, 1, 1, "", "")
                For t = 49 To 56
                    If mTeams(t) > 0 Then
                        Line1 = "  " & fGetNameT(mTeams(t), False)
                        If glPlayoff.Seed(mTeams(t)) > 0 Then Line1 &= " [" & Format(glPlayoff.Seed(mTeams(t))) & "]"
                        bKey = ""
                        If iCanEditRound = 3 Then bKey = ":"
                        ' Round-three pairs are spread over four rows: slot 49 goes to row 3 and
                        ' slot 50 to row 6, slot 51 to row 11 and slot 52 to row 14. The four-row
                        ' border then joins rows 3-6.
                        If t Mod 2 = 1 Then
                            AddGridTB(glSeasonW.g_Standings, Line1, Brushes.Black, (t - 49) * 4 + 1 + 2, x, "L" & bKey, 12, 1, 1, "3:" & mTeams(t), "")
                        Else
                            AddGridTB(glSeasonW.g_Standings, Line1, Brushes.Black, (t - 49) * 4 + 1 + 1, x, "L" & bKey, 12, 1, 1, "3:" & mTeams(t), "")
                        End If
                    End If
                    If t Mod 2 = 1 Then
                        glSeasonW.g_Standings.Children.Add(GetPlayoffBorder((t - 49) * 4 + 1 + 2, x, 4))
                        If mTeams(t) > 0 And mTeams(t + 1) > 0 Then
                            FindWL(mTeams(t), mTeams(t + 1), w1, w2)
                            If w1 = 0 And w2 = 0 Then
                            Else
                                AddGridTB(glSeasonW.g_Standings, Format(w1, ""), Brushes.Black, (t - 49) * 4 + 1 + 2, x + 1, "CB", 12, 1, 1, "", "")
                                AddGridTB(glSeasonW.g_Standings, Format(w2, ""), Brushes.Black, (t + 1 - 49) * 4 + 1 + 1, x + 1, "CB", 12, 1, 1, "", "")
                            End If
                        End If
                    End If
                Next
                x += 2
            End If
            If glPlayoff.StartRound < 5 Then
                AddGridTB(glSeasonW.g_Standings, Trim(glPlayoff.Round(4)), Brushes.Black, 0, x, "LB", 12, 1, 1, "", "")
                For t = 57 To 60
                    If mTeams(t) > 0 Then
                        Line1 = "  " & fGetNameT(mTeams(t), False)
                        If glPlayoff.Seed(mTeams(t)) > 0 Then Line1 &= " [" & Format(glPlayoff.Seed(mTeams(t))) & "]"
                        bKey = ""
                        If iCanEditRound = 4 Then bKey = ":"
                        ' Round four uses eight-row spacing: slot 57 goes to row 5 and slot 58 to
                        ' row 12, slot 59 to row 21 and slot 60 to row 28.
                        If t Mod 2 = 1 Then
                            AddGridTB(glSeasonW.g_Standings, Line1, Brushes.Black, (t - 57) * 8 + 1 + 4, x, "L" & bKey, 12, 1, 1, "4:" & mTeams(t), "")
                        Else
                            AddGridTB(glSeasonW.g_Standings, Line1, Brushes.Black, (t - 57) * 8 + 1 + 3, x, "L" & bKey, 12, 1, 1, "4:" & mTeams(t), "")
                        End If
                    End If
                    If t Mod 2 = 1 Then
                        glSeasonW.g_Standings.Children.Add(GetPlayoffBorder((t - 57) * 8 + 1 + 4, x, 8))
                        ' Unlike the earlier rounds, FindWL runs here whether or not both slots
                        ' are filled. The win counts are still drawn only when it finds a decided
                        ' game.
                        FindWL(mTeams(t), mTeams(t + 1), w1, w2)
                        If w1 = 0 And w2 = 0 Then
                        Else
                            AddGridTB(glSeasonW.g_Standings, Format(w1, ""), Brushes.Black, (t - 57) * 8 + 1 + 4, x + 1, "CB", 12, 1, 1, "", "")
                            AddGridTB(glSeasonW.g_Standings, Format(w2, ""), Brushes.Black, (t + 1 - 57) * 8 + 1 + 3, x + 1, "CB", 12, 1, 1, "", "")
                        End If
                    End If
                Next
                x += 2
            End If

            For t = 61 To 62
                ' The final has no connector border, and its heading is added once per slot into
                ' the same header cell.
                AddGridTB(glSeasonW.g_Standings, Trim(glPlayoff.Round(5)), Brushes.Black, 0, x, "LB", 12, 1, 1, "", "")
                If mTeams(t) > 0 Then
                    Line1 = "  " & fGetNameT(mTeams(t), False)
                    If glPlayoff.Seed(mTeams(t)) > 0 Then Line1 &= " [" & Format(glPlayoff.Seed(mTeams(t))) & "]"
                    bKey = ""
                    If iCanEditRound = 5 Then bKey = ":"
                    ' Slot 61 goes to row 8 and slot 62 to row 24.
                    AddGridTB(glSeasonW.g_Standings, Line1, Brushes.Black, (t - 61) * 16 + 1 + 7, x, "L" & bKey, 12, 1, 1, "5:" & mTeams(t), "")
                End If
                ' Only slot 61 reads the final's result, writing slot 61's wins at row 8 and slot
                ' 62's at row 24.
                If t Mod 2 = 1 Then
                    FindWL(mTeams(t), mTeams(t + 1), w1, w2)
                    If w1 = 0 And w2 = 0 Then
                    Else
                        AddGridTB(glSeasonW.g_Standings, Format(w1, ""), Brushes.Black, (t - 61) * 16 + 1 + 7, x + 1, "CB", 12, 1, 1, "", "")
                        AddGridTB(glSeasonW.g_Standings, Format(w2, ""), Brushes.Black, (t + 1 - 61) * 16 + 1 + 7, x + 1, "CB", 12, 1, 1, "", "")
                    End If
                End If
            Next

        End With

    End Sub

    ''' <summary>
    ''' Builds a bracket connector with lines on the top, right and bottom only and rounded right
    ''' corners. It spans a name column and its score column, and iRowSpan rows from iRow, so a pair
    ''' of names appears joined on the right.
    ''' </summary>
    Public Function GetPlayoffBorder(ByVal iRow As Integer, ByVal iCol As Integer, ByVal iRowSpan As Integer) As Border
        Dim b As New Border
        b.BorderBrush = New SolidColorBrush(glColours.Background)
        b.BorderThickness = New Thickness(0, 2, 2, 2)
        b.CornerRadius = New CornerRadius(0, 5, 5, 0)
        b.Margin = New Thickness(1)

        Grid.SetRow(b, iRow)
        Grid.SetColumnSpan(b, 2)
        Grid.SetColumn(b, iCol)
        Grid.SetRowSpan(b, iRowSpan)

        Return b
    End Function

    ''' <summary>
    ''' Copies POTeams into mTeams for slots sStart to sStop when none of them holds a team yet, or
    ''' when sR is the round of the last schedule entry. In the second case any traced values in the
    ''' range are overwritten; otherwise traced values are kept.
    ''' </summary>
    Public Sub SetBlank(ByVal sStart As Integer, ByVal sStop As Integer, ByVal sR As Integer)

        Dim lastround As Integer = glScheduleDB(glScheduleDB.Count - 1).Round
        Dim bBlank As Boolean = True
        For t = sStart To sStop
            If mTeams(t) > 0 Then
                bBlank = False
                Exit For
            End If
        Next

        If bBlank = True Or sR = lastround Then
            For t = sStart To sStop
                mTeams(t) = glPlayoff.POTeams(t)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Fills glData.PlayoffGames with one row per game for games 1-31. Column 1 holds the round,
    ''' columns 2 and 3 the two teams, and columns 4 and 5 their win counts. It uses the same
    ''' back-tracing as DisplayBracket.
    ''' </summary>
    Public Sub GetPlayoffGames()
        ReDim glData.PlayoffGames(31, 5)
        ReDim mTeams(62)

        For t = 61 To 62
            If glPlayoff.POTeams(t) > 0 Then
                mTeams(t) = glPlayoff.POTeams(t)
                FindBack5760(t)
            End If
        Next
        For t = 57 To 60
            If mTeams(t) > 0 Then FindBack4956(t)
        Next
        For t = 49 To 56
            If mTeams(t) > 0 Then FindBack3348(t)
        Next
        For t = 33 To 48
            If mTeams(t) > 0 Then FindBack0132(t)
        Next

        ' Instead of SetBlank, this fills from POTeams only the slots that tracing left empty,
        ' from StartRound's first slot through the final; traced slots are kept. A StartRound
        ' outside 1-5 fills nothing.
        Select Case glPlayoff.StartRound
            Case 1
                'add missing R1
                For t = 1 To 62
                    If mTeams(t) = 0 And glPlayoff.POTeams(t) > 0 Then mTeams(t) = glPlayoff.POTeams(t)
                Next
            Case 2
                For t = 33 To 62
                    If mTeams(t) = 0 And glPlayoff.POTeams(t) > 0 Then mTeams(t) = glPlayoff.POTeams(t)
                Next
            Case 3
                For t = 49 To 62
                    If mTeams(t) = 0 And glPlayoff.POTeams(t) > 0 Then mTeams(t) = glPlayoff.POTeams(t)
                Next
            Case 4
                For t = 57 To 62
                    If mTeams(t) = 0 And glPlayoff.POTeams(t) > 0 Then mTeams(t) = glPlayoff.POTeams(t)
                Next
            Case 5
                For t = 61 To 62
                    If mTeams(t) = 0 And glPlayoff.POTeams(t) > 0 Then mTeams(t) = glPlayoff.POTeams(t)
                Next
        End Select

        Dim iT1, iT2 As Integer

        ' Game g takes slots 2g-1 and 2g. So games 1-16 are round one, games 17-24 (slots 33-48)
        ' round two, games 25-28 round three, games 29-30 round four and game 31 the final.
        For g = 1 To 31
            Select Case g
                Case 1 To 16
                    glData.PlayoffGames(g, 1) = 1
                Case 17 To 24
                    glData.PlayoffGames(g, 1) = 2
                Case 25 To 28
                    glData.PlayoffGames(g, 1) = 3
                Case 29 To 30
                    glData.PlayoffGames(g, 1) = 4
                Case 31
                    glData.PlayoffGames(g, 1) = 5
            End Select
            glData.PlayoffGames(g, 2) = mTeams(g * 2 - 1)
            glData.PlayoffGames(g, 3) = mTeams(g * 2)
        Next

        'Find scores - wins
        For g = 1 To 31
            ' Games with an empty slot keep 0 wins from the ReDim. FindWL here applies whatever
            ' date cutoff glWeek.Dates currently holds, since this routine does not clear it.
            If glData.PlayoffGames(g, 2) > 0 And glData.PlayoffGames(g, 3) > 0 Then
                FindWL(glData.PlayoffGames(g, 2), glData.PlayoffGames(g, 3), iT1, iT2)
                glData.PlayoffGames(g, 4) = iT1
                glData.PlayoffGames(g, 5) = iT2
            End If
        Next
    End Sub

    ''' <summary>
    ''' For final slot sT, finds the round-four slot in POTeams that holds the same team. It writes
    ''' that team and its round-four opponent into the pair that feeds sT (57-58 for 61, 59-60 for
    ''' 62). If the team is not found the pair is left unchanged; if it is found more than once, the
    ''' last match wins.
    ''' </summary>
    Public Sub FindBack5760(ByVal sT As Integer)
        Dim i As Integer
        Dim s(2) As Integer
        Select Case sT
            Case 61
                s(1) = 57
                s(2) = 58
            Case 62
                s(1) = 59
                s(2) = 60
        End Select

        ' For example, if mTeams(61) holds the team stored at POTeams(60), mTeams(58) gets that
        ' team and mTeams(57) gets POTeams(59).
        For i = 57 To 60
            If glPlayoff.POTeams(i) = mTeams(sT) Then
                Select Case i
                    Case 57, 59
                        mTeams(s(1)) = mTeams(sT)
                        mTeams(s(2)) = glPlayoff.POTeams(i + 1)
                    Case 58, 60
                        mTeams(s(2)) = mTeams(sT)
                        mTeams(s(1)) = glPlayoff.POTeams(i - 1)
                End Select
            End If
        Next
    End Sub

    ''' <summary>
    ''' Does the same tracing as FindBack5760, one level down. It locates mTeams(sT) among
    ''' round-three slots 49-56 of POTeams and copies it, with its stored opponent, into the pair
    ''' feeding sT.
    ''' </summary>
    Public Sub FindBack4956(ByVal sT As Integer)
        Dim i As Integer
        Dim s(2) As Integer
        ' The pair feeding slot sT is 2*sT-65 and 2*sT-64: for sT = 57 that is 49 and 50, and for
        ' sT = 60 it is 55 and 56.
        s(1) = sT - (65 - sT)
        s(2) = s(1) + 1
        Dim bFirst As Boolean

        For i = 49 To 56
            If glPlayoff.POTeams(i) = mTeams(sT) Then
                ' A team stored in an odd slot stays on the upper side of its match, with its even
                ' partner below; a team in an even slot mirrors this.
                If i Mod 2 = 1 Then
                    mTeams(s(1)) = mTeams(sT)
                    mTeams(s(2)) = glPlayoff.POTeams(i + 1)
                    bFirst = True
                Else
                    mTeams(s(2)) = mTeams(sT)
                    mTeams(s(1)) = glPlayoff.POTeams(i - 1)
                    bFirst = True
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Does the same tracing for round two: slots 49-56 feed the pairs 33-34 through 47-48,
    ''' searched in POTeams 33-48.
    ''' </summary>
    Public Sub FindBack3348(ByVal sT As Integer)
        Dim i As Integer
        Dim s(2) As Integer
        ' For sT = 56, 2*56-65 = 47, so the pair is slots 47 and 48.
        s(1) = sT - (65 - sT)
        s(2) = s(1) + 1

        For i = 33 To 48
            If glPlayoff.POTeams(i) = mTeams(sT) Then
                If i Mod 2 = 1 Then
                    mTeams(s(1)) = mTeams(sT)
                    mTeams(s(2)) = glPlayoff.POTeams(i + 1)
                Else
                    mTeams(s(2)) = mTeams(sT)
                    mTeams(s(1)) = glPlayoff.POTeams(i - 1)
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Does the same tracing for round one: slots 33-48 feed the pairs 1-2 through 31-32, searched
    ''' in POTeams 1-32.
    ''' </summary>
    Public Sub FindBack0132(ByVal sT As Integer)
        Dim i As Integer
        Dim s(2) As Integer
        ' For example, sT = 40 gives slots 15 and 16.
        s(1) = sT - (65 - sT)
        s(2) = s(1) + 1

        For i = 1 To 32
            If glPlayoff.POTeams(i) = mTeams(sT) Then
                If i Mod 2 = 1 Then
                    mTeams(s(1)) = mTeams(sT)
                    mTeams(s(2)) = glPlayoff.POTeams(i + 1)
                Else
                    mTeams(s(2)) = mTeams(sT)
                    mTeams(s(1)) = glPlayoff.POTeams(i - 1)
                End If
            End If
        Next
    End Sub


    ''' <summary>
    ''' Counts wins between two teams over all schedule entries from index 1. sW1 gets sT1's wins
    ''' and sW2 gets sT2's, whichever side each team played on; tied scores count for neither. Every
    ''' game between the pair counts, not only playoff games. For three games where sT1 scored more
    ''' twice and fewer once, sW1 = 2 and sW2 = 1.
    ''' </summary>
    Public Sub FindWL(ByVal sT1 As Integer, ByVal sT2 As Integer, ByRef sW1 As Integer, ByRef sW2 As Integer)
        sW1 = 0
        sW2 = 0
        Dim bOK As Boolean
        For g = 1 To glScheduleDB.Count - 1
            bOK = True
            ' When Dates(0,0) is positive, games after month Dates(0,1), day Dates(1,1) are
            ' skipped, and the day is compared only within that same month. For a cutoff of month
            ' 5, day 10, a game on 5/11 or any day of month 6 is skipped, while 4/30 is kept.
            If glWeek.Dates(0, 0) > 0 Then
                If glScheduleDB(g).Month > glWeek.Dates(0, 1) Then
                    bOK = False
                ElseIf glScheduleDB(g).Month = glWeek.Dates(0, 1) Then
                    If glScheduleDB(g).Day > glWeek.Dates(1, 1) Then
                        bOK = False
                    End If
                End If
            End If


            If bOK = True Then
                ' Team(0) is scored by Score(0,0) and Team(1) by Score(0,1), so the second check
                ' swaps the comparison when sT1 is listed second.
                If glScheduleDB(g).Team(0) = sT1 And glScheduleDB(g).Team(1) = sT2 Then
                    If glScheduleDB(g).Score(0, 0) > glScheduleDB(g).Score(0, 1) Then sW1 += 1
                    If glScheduleDB(g).Score(0, 0) < glScheduleDB(g).Score(0, 1) Then sW2 += 1
                End If
                If glScheduleDB(g).Team(1) = sT1 And glScheduleDB(g).Team(0) = sT2 Then
                    If glScheduleDB(g).Score(0, 1) > glScheduleDB(g).Score(0, 0) Then sW1 += 1
                    If glScheduleDB(g).Score(0, 1) < glScheduleDB(g).Score(0, 0) Then sW2 += 1
                End If
            End If
        Next
    End Sub

End Module
