' Builds the draft review screen in the season window: a scrolling view with a pick list of
' drafted batters beside a per-team summary table. Draft_Review is the routed-event handler that
' drives it. It resets the setup grid to one cell, sets the title, calls DisplayDraftReview to
' fill that grid, and then swaps which draft panels are visible. DisplayDraftReview only reads the
' shared global tables glBattersDB, glPitchersDB, glTeamsDB, glDraft and glData, and writes only
' UI elements. It appends to g_Draft_Setup without clearing it, so the caller must clear and set
' up that grid first.
Option Explicit On

Imports System.IO.Compression
Imports Ionic.Zip
Imports Ionic.Zlib
Imports System.Windows
Imports System.Windows.Media

Module Display_Draft_Review
    Public Sub Draft_Review(sender As Object, e As RoutedEventArgs)
        ' Marking the event handled stops the routed event from bubbling further up the element
        ' tree.
        e.Handled = True
        ' Clearing here lets DisplayDraftReview simply append its ScrollViewer; without it,
        ' repeated calls would stack one review view on top of another.
        glSeasonW.g_Draft_Setup.Children.Clear()
        SetGrid(glSeasonW.g_Draft_Setup, 1, 1, 0.0, "1")
        glSeasonW.g_Draft_Setup.VerticalAlignment = Windows.VerticalAlignment.Top
        glSeasonW.lblDraftName.Content = glYear & " Draft Review"
        DisplayDraftReview()
        ' The roster strip is reused as a toolbar that holds only the Close button, so its
        ' previous children are discarded.
        glSeasonW.stkDraftRoster.Children.Clear()
        glSeasonW.stkDraftRoster.Orientation = Controls.Orientation.Horizontal
        Dim rw As Integer = 0
        glSeasonW.stkDraftRoster.Children.Add(AddButton("Close", "", 65, 0, 0, True, False, False, False, 1, False, glSeasonW.ActualWidth / 20, 1, False, False, False))
        glSeasonW.cmbDraftYear.Visibility = Visibility.Collapsed

        ' Only the setup grid and the button strip stay visible; the other draft panels are
        ' collapsed so that the review fills the window.
        glSeasonW.g_Draft_Setup.Visibility = Visibility.Visible
        glSeasonW.g_Draft_Left.Visibility = Visibility.Collapsed
        glSeasonW.g_Draft_Top.Visibility = Visibility.Collapsed
        glSeasonW.dg_Draft.Visibility = Visibility.Collapsed
        glSeasonW.stkDraftRoster.Visibility = Visibility.Visible
    End Sub

    Public Sub DisplayDraftReview()
        Dim msg As String
        Dim sv As New Controls.ScrollViewer
        glSeasonW.g_Draft_Setup.Children.Add(sv)
        sv.VerticalScrollBarVisibility = Controls.ScrollBarVisibility.Auto
        ' The viewer is sized to 90% of the window height, so a long pick list scrolls inside it.
        sv.Height = glSeasonW.ActualHeight * 0.9
        sv.Margin = New Thickness(GetThickness(6))

        msg = ""
        Dim gMain As New Controls.Grid
        ' gMain holds two tables side by side: gMain2, the pick list, in its first column and
        ' gMain4, the team summary, in column 1.
        SetGrid(gMain, 1, 2, 0.0, "11")
        Dim gMain2 As New Controls.Grid
        SetGrid(gMain2, 1, 5, 0.0, "11111")
        ' Only four of gMain2's five columns get fixed widths scaled from the window width; column
        ' 4 holds the AI role text that appears in test mode.
        gMain2.ColumnDefinitions.Item(0).Width = New GridLength(glSeasonW.ActualWidth / 30)
        gMain2.ColumnDefinitions.Item(1).Width = New GridLength(glSeasonW.ActualWidth / 100)
        gMain2.ColumnDefinitions.Item(2).Width = New GridLength(glSeasonW.ActualWidth / 8)
        gMain2.ColumnDefinitions.Item(3).Width = New GridLength(glSeasonW.ActualWidth / 8)

        gMain.Children.Add(gMain2)
        sv.Content = gMain

        'Sets up the array to sort the drafted players
        Dim Players() As Integer
        Dim iCount As Integer
        ' Collects the indices of batters whose Team is above 0, starting at index 1. Players is
        ' filled from element 1, so element 0 is never read. With no such batters, iCount stays 0
        ' and none of the loops over Players run.
        For i = 1 To glBattersDB.Count - 1
            If glBattersDB(i).Team > 0 Then
                iCount += 1
                ReDim Preserve Players(iCount)
                Players(iCount) = i
            End If
        Next

        ' Bubble sort on DraftRound, then DraftPick, ascending; passes repeat until one finishes
        ' with no swap. For example, (2,1),(1,3),(1,1) ends as (1,1),(1,3),(2,1).
        Dim sorted As Boolean = False
        Do
            sorted = True
            For i = 1 To iCount - 1
                Dim mustSwap As Boolean = False

                If glBattersDB(Players(i)).DraftRound > glBattersDB(Players(i + 1)).DraftRound Then
                    mustSwap = True
                End If

                If glBattersDB(Players(i)).DraftRound = glBattersDB(Players(i + 1)).DraftRound Then
                    If glBattersDB(Players(i)).DraftPick > glBattersDB(Players(i + 1)).DraftPick Then
                        mustSwap = True
                    End If
                End If

                If mustSwap Then
                    mustSwap = False
                    Dim temp As Integer = Players(i)
                    Players(i) = Players(i + 1)
                    Players(i + 1) = temp
                    sorted = False
                End If
            Next
        Loop Until sorted

        ' round counts the headers written so far, and each header is labelled round+1. The first
        ' round-1 player meets round 0, so it writes "Rnd 1" and round becomes 1; the later
        ' round-1 players add no header.
        Dim round As Integer = 0
        For i = 1 To iCount
            With glBattersDB(Players(i))
                If Not .DraftRound = round Then
                    AddGridRow(gMain2, glSeasonW.ActualHeight / 40)
                    AddGridTB(gMain2, "Rnd " & Format(round + 1, ""), Brushes.Black, gMain2.RowDefinitions.Count - 1, 0, "LB", 13, 1, 99, "", "")
                    AddGridTB(gMain2, "Team", Brushes.Black, gMain2.RowDefinitions.Count - 1, 2, "LB", 13, 1, 99, "", "")
                    AddGridTB(gMain2, "Player", Brushes.Black, gMain2.RowDefinitions.Count - 1, 3, "LB", 13, 1, 99, "", "")
                    ' The AI Role column header and its values are shown only when glData.Test is
                    ' set.
                    If glData.Test Then
                        AddGridTB(gMain2, "AI Role", Brushes.Black, gMain2.RowDefinitions.Count - 1, 4, "LB", 13, 1, 99, "", "")
                    End If
                    round += 1
                End If
                AddGridRow(gMain2, glSeasonW.ActualHeight / 30)
                Dim rw As Integer = gMain2.RowDefinitions.Count - 1
                AddGridTB(gMain2, Format(.DraftPick, ""), Brushes.Black, rw, 0, "RI", 12, 1, 1, "", "")
                AddGridTB(gMain2, glTeamsDB(.Team).Name, Brushes.Black, rw, 2, "L", 12, 1, 1, "", "")
                AddGridTB(gMain2, Format(.Year, "") & " " & .cName & " " & .sName, Brushes.Black, rw, 3, "L", 12, 1, 1, "", "")
                If glData.Test Then
                    ' A DraftRole outside the listed cases writes nothing, which leaves the role
                    ' cell empty.
                    Select Case .DraftRole
                        Case 2 To 9
                            AddGridTB(gMain2, fGetFPosLong(.DraftRole), Brushes.Black, rw, 4, "L", 12, 1, 1, "", "")
                        Case 10
                            AddGridTB(gMain2, "Designated Hitter", Brushes.Black, rw, 4, "L", 12, 1, 1, "", "")
                        Case 11
                            AddGridTB(gMain2, "Starting Pitcher", Brushes.Black, rw, 4, "L", 12, 1, 1, "", "")
                        Case 12
                            AddGridTB(gMain2, "Long Reliever", Brushes.Black, rw, 4, "L", 12, 1, 1, "", "")
                        Case 13
                            AddGridTB(gMain2, "Middle Reliever", Brushes.Black, rw, 4, "L", 12, 1, 1, "", "")
                        Case 14
                            AddGridTB(gMain2, "Setup Man", Brushes.Black, rw, 4, "L", 12, 1, 1, "", "")
                        Case 15
                            AddGridTB(gMain2, "Closer", Brushes.Black, rw, 4, "L", 12, 1, 1, "", "")
                        Case 20
                            AddGridTB(gMain2, "Pinch Hitter", Brushes.Black, rw, 4, "L", 12, 1, 1, "", "")
                        Case 102 To 109
                            AddGridTB(gMain2, "Def Replacement", Brushes.Black, rw, 4, "L", 12, 1, 1, "", "")
                    End Select
                End If
            End With
        Next

        Dim gMain4 As New Controls.Grid
        SetGrid(gMain4, 1, 11, 0.0, "11111111111")
        gMain4.VerticalAlignment = Windows.VerticalAlignment.Top
        Controls.Grid.SetColumn(gMain4, 1)
        gMain.Children.Add(gMain4)


        AddGridRow(gMain4, 0)

        ' The header labels are sliced two characters at a time. For j=3, Mid takes characters
        ' 7–8, giving "PA"; the last slice, "T ", is trimmed to "T".
        For j = 0 To 10
            AddGridTB(gMain4, Trim(Mid("#PBPTMPAGSSTLRMRSUCLT ", 1 + j * 2, 2)), Brushes.Black, gMain4.RowDefinitions.Count - 1, j, "CB", 12, 1, 1, "", "")
        Next

        For i = 1 To glTeamsDB.Count - 1
            AddGridRow(gMain4, 0)
            ' Stats is declared inside the team loop, so it starts at zero for each team. Slot 0
            ' sums the batters' Real_S(18) and slot 1 the pitchers' Real_S(4). Slot 8 counts the
            ' team's batters, and slot 9 counts its pitchers whose Real_S(8)/3 exceeds 10.
            Dim Stats(9) As Single
            For j = 1 To glBattersDB.Count - 1
                With glBattersDB(j)
                    If .Team = i Then
                        Stats(8) += 1
                        Stats(0) += .Stats.Real_S(18)
                    End If
                End With
            Next
            Dim tIP As Single
            For j = 1 To glPitchersDB.Count - 1
                With glPitchersDB(j)
                    If .Team = i Then
                        If .Stats.Real_S(8) / 3 > 10 Then
                            Stats(9) += 1
                        End If
                        Stats(1) += .Stats.Real_S(4)
                        ' tIP is forced to 0 when Real_S(26) is 0. When it is positive, it is
                        ' credited to slot fGetPitcherRole(j)+1 and taken out of the Real_S(8)/3
                        ' amount that goes to slot 2.
                        tIP = GetRelIP(.Stats.Real_S(4), .Start, .Stats.Real_S(8))
                        If .Stats.Real_S(26) = 0 Then tIP = 0
                        If tIP > 0 And .Stats.Real_S(26) > 0 Then Stats(fGetPitcherRole(j) + 1) += tIP
                        Stats(2) += .Stats.Real_S(8) / 3 - tIP
                    End If
                End With
            Next


            ' Every slot from 0 to 6 except slot 1 is divided by glDraft.AI_Games. Because "/" is
            ' floating point, an AI_Games of zero gives infinity or NaN rather than an exception.
            ' Slot 7 totals slots 2–6 after they are divided, while slots 8 and 9 stay raw counts.
            For j = 0 To 6
                If j <> 1 Then Stats(j) /= glDraft.AI_Games
                If j > 1 Then Stats(7) += Stats(j)
            Next

            AddGridTB(gMain4, glTeamsDB(i).sName, Brushes.Black, gMain4.RowDefinitions.Count - 1, 2, "CB", 12, 1, 1, "", "")
            ' Slots 0–7 fill columns 3–10; slot 1 is shown as a whole number and the others with
            ' one decimal.
            For j = 0 To 7
                If j = 1 Then
                    AddGridTB(gMain4, Format(Stats(j), "###0"), Brushes.Black, gMain4.RowDefinitions.Count - 1, j + 3, "CI", 12, 1, 1, "", "")
                Else
                    AddGridTB(gMain4, Format(Stats(j), "###0.0"), Brushes.Black, gMain4.RowDefinitions.Count - 1, j + 3, "CI", 12, 1, 1, "", "")
                End If
            Next
            AddGridTB(gMain4, Format(Stats(8), ""), Brushes.Black, gMain4.RowDefinitions.Count - 1, 0, "CB", 12, 1, 1, "", "")
            ' Column 1 shows the batter count minus the qualifying-pitcher count, then the
            ' qualifying-pitcher count; for example, 14 and 5 give "9/5".
            AddGridTB(gMain4, Format(Stats(8) - Stats(9), "") & "/" & Format(Stats(9), ""), Brushes.Black, gMain4.RowDefinitions.Count - 1, 1, "CI", 12, 1, 1, "", "")
        Next
    End Sub
End Module
