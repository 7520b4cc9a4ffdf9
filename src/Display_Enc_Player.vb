' Builds the encyclopedia's player detail page in the season window. The page has a header with
' the player's name, positions, bio, awards, photo, franchise logos and page tabs, and below it
' one of ten stat pages drawn into g_EncPlayerDetail. ShowPlayerDetailVeryNew is the entry point:
' on a first call it loads the player's split file into mUIDSplit, then calls AddPlayerHeader,
' which picks the main franchise and stores its colour in mFranchiseColor for the border rows
' every page draws. glEncData.PlayerDisplay selects the page, and a tab click sets it from the
' tab's Tag and redraws without reloading. Each page adds grid rows one at a time and fills the
' newest row through the line and header helpers, which place stat slot i in a fixed column.
Imports System.IO
Imports System.Collections.ObjectModel
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Media
Imports System.Windows.Media.Imaging
Imports Ionic.Zip
Imports PC_Replay_Baseball.Enumerations
Imports PC_Replay_Baseball.Records

Module Display_Enc_Player
    ''' <summary>
    ''' Colour of the current player's main franchise. AddPlayerHeader sets it and
    ''' AddEncPlayerBorder reads it, so a page drawn before the header would use the colour left by
    ''' the previous player.
    ''' </summary>
    Private mFranchiseColor As Long
    ''' <summary>
    ''' Split records for the current player. They are loaded only when ShowPlayerDetailVeryNew runs
    ''' with bFirst, and every split page reads this same instance, so tab clicks reuse the loaded
    ''' data.
    ''' </summary>
    Private mUIDSplit As c_EncUIDSplits

    'New Encyclopedia Player Detail
    Public Sub ShowPlayerDetailVeryNew(ByVal bFirst As Boolean)

        ' A stored page of 0 means none has been chosen yet, so the summary page 1 is used.
        ' Opening a player anew always starts on the summary as well.
        If glEncData.PlayerDisplay = 0 Then glEncData.PlayerDisplay = 1
        If bFirst = True Then glEncData.PlayerDisplay = 1

        If bFirst = True Then
            ' A new object replaces the previous player's split object before LSBinary fills it
            ' from disk.
            mUIDSplit = New c_EncUIDSplits

            Dim sPath As String = glUserPath & "Encyclopedia\" & Trim(glData.Encname) & "\players\"

            ' The split file is players\<UID>.dat under the encyclopedia folder, or <UID>_P.dat in
            ' playoff mode, so regular-season and playoff splits are read from separate files.
            If glEncyclopedia.Playoff = True Then
                LSBinary(mUIDSplit, sPath & glEncUID(glEncData.PlayerID).UID & "_P.dat", True)
            Else
                LSBinary(mUIDSplit, sPath & glEncUID(glEncData.PlayerID).UID & ".dat", True)
            End If

        End If

        ' The header must run before the page body because it sets mFranchiseColor, which every
        ' AddEncPlayerBorder call on the page uses.
        AddPlayerHeader()

        glSeasonW.g_EncPlayerDetailRound.VerticalAlignment = VerticalAlignment.Stretch
        ' The rounded panel's height is the window height less 2.55 menu-bar heights. For example,
        ' a 1000-pixel window with a 40-pixel menu gives 1000 - 102 = 898.
        glSeasonW.g_EncPlayerDetailRound.Height = glSeasonW.ActualHeight - (glSeasonW.dp_EncMenu.ActualHeight * 2.55)
        glSeasonW.dp_EncPlayersDetail.Margin = New Thickness(0, 0, 0, GetThickness(10))
        glSeasonW.dp_EncPlayersDetail.LastChildFill = True
        glSeasonW.dp_EncPlayersDetail.VerticalAlignment = VerticalAlignment.Stretch
        glSeasonW.g_EncPlayerDetail.VerticalAlignment = VerticalAlignment.Top
        glSeasonW.g_EncPlayerDetail.HorizontalAlignment = HorizontalAlignment.Stretch
        glSeasonW.sv_EncPlayersDetail.VerticalAlignment = VerticalAlignment.Top
        glSeasonW.sv_EncPlayersDetail.HorizontalAlignment = HorizontalAlignment.Stretch
        ' Each redraw scrolls back to the top, so switching tabs never opens the new page part-way
        ' down.
        glSeasonW.sv_EncPlayersDetail.ScrollToHome()
        With glSeasonW.g_EncPlayerDetail
            .Margin = New Thickness(GetThickness(4), GetThickness(0), GetThickness(4), GetThickness(0))
        End With


        ' Page numbers match the tab labels built in GetModeBorder: 1 summary, 2 batting, 3
        ' pitching, 4 fielding, 5 and 6 batting and pitching splits, 7 and 8 batting splits by
        ' team and park, 9 and 10 pitching splits by team and park. Any other value leaves the
        ' page body undrawn.
        Select Case glEncData.PlayerDisplay
            Case 1
                ShowEncPlayerSummary()
            Case 2
                ShowEncPlayerBatting()
            Case 3
                ShowEncPlayerPitching()
            Case 4
                ShowEncPlayerFielding()
            Case 5
                ShowEncPlayerBattingSplits()
            Case 6
                ShowEncPlayerPitchingSplits()
            Case 7
                ShowEncPlayerBattingSplitsTeam()
            Case 8
                ShowEncPlayerBattingSplitsPark()
            Case 9
                ShowEncPlayerPitchingSplitsTeam()
            Case 10
                ShowEncPlayerPitchingSplitsPark()
        End Select

        PageFlip()

        ' The menu trail is rebuilt only when a player is opened, not on tab clicks. It is a run
        ' of two-digit codes chosen by where the player was opened from: the stats view, franchise
        ' detail, awards, leaders, or a trail that already contains 04.
        If bFirst = True Then
            If glData.FromStats = True Then
                glEncData.MenuString = "010206"
                ' When opened from stats with a franchise selected, code 04 is appended after 06.
                If glData.FromStats = True And glEncData.FranchiseID > 0 Then glEncData.MenuString = "01020604"
            ElseIf glSeasonW.dp_EncFranchiseDetail.Visibility = Visibility.Visible Then
                glEncData.MenuString = "010204"
            ElseIf glSeasonW.dp_EncAwards.Visibility = Visibility.Visible Then
                glEncData.MenuString = "010213"
            ElseIf glSeasonW.dp_EncLeaders.Visibility = Visibility.Visible Then
                glEncData.MenuString = "010205"
            ElseIf InStr(glEncData.MenuString, "04") > 0 Then
                glEncData.MenuString = "01020406"
            Else
                glEncData.MenuString = "0102"
            End If

            ' The panel switch and menu refresh run after the page body is built, and only for a
            ' newly opened player.
            HideShowEnc(5)
            ShowEncMenu()
        End If
    End Sub
    ''' <summary>
    ''' Draws the batting year-by-year page: title, header, one row per team season in year order, a
    ''' TOTAL row after each year split between teams, then per-team totals and career lines. In
    ''' YearStatBNew, records with both TeamID and YearID set are single-team seasons, TeamID 0
    ''' marks a year total, and YearID 0 marks a team total. Every record read must match the
    ''' current regular or playoff mode.
    ''' </summary>
    Public Sub ShowEncPlayerBatting()
        Dim j As Integer

        ' Only Children is cleared here. SetGrid receives this page's layout pattern before any
        ' row is added.
        glSeasonW.g_EncPlayerDetail.Children.Clear()
        SetGrid(glSeasonW.g_EncPlayerDetail, 1, 28, 0, "13111111111111111111111111111111111111111111111111111111111111111111111111")

        'Add ip page border
        AddEncPlayerBorder("BATTING YEAR-BY-YEAR" & UCase(fGetRP), 0, 25)

        AddGridRow(glSeasonW.g_EncPlayerDetail, 0)
        ' Each helper writes into the row just added, found as RowDefinitions.Count - 1. Every
        ' AddGridRow must therefore come before the call that fills that row.
        AddEncPlayerBatHeaderDetail(glSeasonW.g_EncPlayerDetail.RowDefinitions.Count - 1)
        ' Slot 0 is a placeholder, so real entries start at index 1 and UBound gives their count.
        ' With no matching seasons UBound is 0, and no season, TOTAL or team rows are drawn.
        Dim iYearR() As Integer = {0}

        ' Only single-team seasons are collected here. Year totals and team totals are searched
        ' separately further down.
        For j = 0 To glEncUID(glEncData.PlayerID).YearStatBNew.Count - 1
            With glEncUID(glEncData.PlayerID).YearStatBNew(j)
                If .TeamID > 0 And .YearID > 0 And .bPlayoff = glEncyclopedia.Playoff Then
                    ReDim Preserve iYearR(UBound(iYearR) + 1)
                    iYearR(UBound(iYearR)) = j
                End If
            End With
        Next

        'Sort iyearr
        Dim bFound As Boolean
        Dim i, k, tmp As Integer
        ' Bubble sort on YearID starting at index 1. It swaps only when strictly greater, so two
        ' teams in the same year keep their stored order. Example: years 1992, 1990, 1991 become
        ' 1990, 1991, 1992 in one swapping pass, then a clean pass ends the loop.
        Do
            bFound = True
            For i = 1 To UBound(iYearR) - 1
                If glEncUID(glEncData.PlayerID).YearStatBNew(iYearR(i)).YearID > glEncUID(glEncData.PlayerID).YearStatBNew(iYearR(i + 1)).YearID Then
                    bFound = False
                    tmp = iYearR(i)
                    iYearR(i) = iYearR(i + 1)
                    iYearR(i + 1) = tmp
                End If
            Next i
        Loop Until bFound = True

        'Now show those
        Dim y As Integer = 0
        For k = 1 To UBound(iYearR)
            With glEncUID(glEncData.PlayerID).YearStatBNew(iYearR(k))
                AddGridRow(glSeasonW.g_EncPlayerDetail, 0)
                Dim iYearID As Integer = .YearID
                ' A year equal to the previous row's year is passed as -1, which makes
                ' AddEncPlayerStatLineDetail leave the year cell empty. A traded player's second
                ' team row therefore shows only the team name.
                If k > 1 Then
                    If glEncUID(glEncData.PlayerID).YearStatBNew(iYearR(k - 1)).YearID = iYearID Then iYearID = -1
                End If
                AddEncPlayerStatLineDetail(glEncTeams(.TeamID).Name, iYearID, glSeasonW.g_EncPlayerDetail.RowDefinitions.Count - 1, glEncStatsPY_B(.StatID).ReplayStats)
                'Add total
                AddEncPlayerBorder("", glSeasonW.g_EncPlayerDetail.RowDefinitions.Count - 1, 25)
                Dim bLine As Boolean = False
                Dim iY As Integer = .YearID

                ' bLine marks the last row of a run of same-year rows: the previous row has the
                ' same year, and either this is the final row or the next row's year differs.
                ' Example with 1990 A, 1991 A, 1991 B, 1992 B: at the third row the previous year
                ' is 1991 and the next is 1992, so a 1991 TOTAL row follows.
                If UBound(iYearR) > 1 And k <> 1 Then
                    If k = UBound(iYearR) Then
                        If glEncUID(glEncData.PlayerID).YearStatBNew(iYearR(k - 1)).YearID = iY Then bLine = True
                    Else
                        If glEncUID(glEncData.PlayerID).YearStatBNew(iYearR(k - 1)).YearID = iY _
                           And glEncUID(glEncData.PlayerID).YearStatBNew(iYearR(k + 1)).YearID <> iY Then bLine = True
                    End If
                End If
                If bLine = True Then
                    ' The year total is the record for that year with TeamID 0 in the same mode.
                    ' It is printed in italics and keeps the year in column 0.
                    For i = 0 To glEncUID(glEncData.PlayerID).YearStatBNew.Count - 1
                        With glEncUID(glEncData.PlayerID).YearStatBNew(i)
                            If .YearID = iY And .TeamID = 0 And .bPlayoff = glEncyclopedia.Playoff Then
                                AddGridRow(glSeasonW.g_EncPlayerDetail, 0)
                                AddEncPlayerStatLineDetail("TOTAL", CInt(.YearID), glSeasonW.g_EncPlayerDetail.RowDefinitions.Count - 1, glEncStatsPY_B(CInt(.StatID)).ReplayStats, False, True)
                                AddEncPlayerBorder("", glSeasonW.g_EncPlayerDetail.RowDefinitions.Count - 1, 25)
                            End If
                        End With
                    Next
                End If
            End With
        Next

        ' Team totals are drawn only when there are two or more season rows. iTeamN is indexed by
        ' TeamID and marks each team already handled, so a team with several seasons gets a single
        ' total row.
        If UBound(iYearR) > 1 Then
            'Add totals TEAM
            Dim iTeamN(glEncTeams.Count - 1) As Boolean
            For k = 0 To glEncUID(glEncData.PlayerID).YearStatBNew.Count - 1
                With glEncUID(glEncData.PlayerID).YearStatBNew(k)
                    If .TeamID > 0 And .YearID > 0 And iTeamN(.TeamID) = False And .bPlayoff = glEncyclopedia.Playoff Then
                        iTeamN(.TeamID) = True
                        For i = 0 To glEncUID(glEncData.PlayerID).YearStatBNew.Count - 1
                            With glEncUID(glEncData.PlayerID).YearStatBNew(i)
                                ' A team's total is its record with YearID 0. y counts how many
                                ' such totals were drawn, and the career section depends on that
                                ' count.
                                If .TeamID = glEncUID(glEncData.PlayerID).YearStatBNew(k).TeamID And .YearID = 0 And .bPlayoff = glEncyclopedia.Playoff Then
                                    AddGridRow(glSeasonW.g_EncPlayerDetail, 0)
                                    AddEncPlayerBorder("", glSeasonW.g_EncPlayerDetail.RowDefinitions.Count - 1, 25)
                                    AddEncPlayerStatLineDetail(glEncTeams(.TeamID).Name, CInt(.YearID), glSeasonW.g_EncPlayerDetail.RowDefinitions.Count - 1, glEncStatsPY_B(CInt(.StatID)).ReplayStats, True)
                                    ' A REAL row shows the RealStats of the same record. It
                                    ' appears only in regular-season mode and only when the
                                    ' encyclopedia has real stats.
                                    If glEncyclopedia.Playoff = False And glEncyclopedia.NoRealStats = False Then
                                        AddGridRow(glSeasonW.g_EncPlayerDetail, 0)
                                        AddEncPlayerStatLineDetail("REAL", -1, glSeasonW.g_EncPlayerDetail.RowDefinitions.Count - 1, glEncStatsPY_B(CInt(.StatID)).RealStats, False, True)
                                        AddEncPlayerBorder("", glSeasonW.g_EncPlayerDetail.RowDefinitions.Count - 1, 25)
                                    End If
                                    y = y + 1
                                End If
                            End With
                        Next
                    End If
                End With
            Next
        End If

        ' Career rows need at least two team totals. Playoff mode reads the career record through
        ' BatStatP(0) and regular mode through BatStatR(0). The REAL career row always uses
        ' BatStatR(0) and is limited to regular mode.
        If y > 1 Then
            'Add Career
            If glEncyclopedia.Playoff = True Then
                AddGridRow(glSeasonW.g_EncPlayerDetail, 0)
                AddEncPlayerBorder("", glSeasonW.g_EncPlayerDetail.RowDefinitions.Count - 1, 25)
                AddEncPlayerStatLineDetail("Career", 0, glSeasonW.g_EncPlayerDetail.RowDefinitions.Count - 1, glEncStatsP_B(glEncUID(glEncData.PlayerID).BatStatP(0)).ReplayStats, True)
            Else
                AddGridRow(glSeasonW.g_EncPlayerDetail, 0)
                AddEncPlayerBorder("", glSeasonW.g_EncPlayerDetail.RowDefinitions.Count - 1, 25)
                AddEncPlayerStatLineDetail("Career", 0, glSeasonW.g_EncPlayerDetail.RowDefinitions.Count - 1, glEncStatsP_B(glEncUID(glEncData.PlayerID).BatStatR(0)).ReplayStats, True)
            End If
            If glEncyclopedia.NoRealStats = False And glEncyclopedia.Playoff = False Then
                AddGridRow(glSeasonW.g_EncPlayerDetail, 0)
                AddEncPlayerStatLineDetail("REAL", -1, glSeasonW.g_EncPlayerDetail.RowDefinitions.Count - 1, glEncStatsP_B(glEncUID(glEncData.PlayerID).BatStatR(0)).RealStats, False, True)
                AddEncPlayerBorder("", glSeasonW.g_EncPlayerDetail.RowDefinitions.Count - 1, 25)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Draws fielding year-by-year as one block per position 1 to 9 where the player has a career
    ''' position record. Each block has a header naming the position, season rows in year order with
    ''' TOTAL rows for years split between teams, and a position total when there are two or more
    ''' season rows. It ends with an optional REAL row and a spacer.
    ''' </summary>
    Public Sub ShowEncPlayerFielding()
        glSeasonW.g_EncPlayerDetail.Children.Clear()
        SetGrid(glSeasonW.g_EncPlayerDetail, 1, 28, 0, "13111111111111111111111111111111111111111111111111111111111111111111111111")

        'Add player page border
        AddEncPlayerBorder("FIELDING YEAR-BY-YEAR" & UCase(fGetRP), 0, 17)

        Dim y As Integer = 0
        For iPos = 1 To 9

            ' An index of 0 means no record at that position in the current mode, and the whole
            ' block is skipped. y counts the positions drawn.
            Dim x As Integer = glEncUID(glEncData.PlayerID).FieldStatR(iPos)
            If glEncyclopedia.Playoff = True Then x = glEncUID(glEncData.PlayerID).FieldStatP(iPos)

            If x > 0 Then
                y = y + 1
                AddGridRow(glSeasonW.g_EncPlayerDetail, 0)
                AddEncPlayerFieldHeaderDetail(glSeasonW.g_EncPlayerDetail.RowDefinitions.Count - 1, iPos)

                Dim fk As Integer
                ' Rebuilt for each position, with the same placeholder slot 0 as on the batting
                ' page.
                Dim iYearR() As Integer = {0}

                'Now show those
                Dim k As Integer = 0
                For fk = 0 To glEncUID(glEncData.PlayerID).YearStatFNew.Count - 1
                    With glEncUID(glEncData.PlayerID).YearStatFNew(fk)
                        ' Season rows must also match this position, so a season played at two
                        ' positions appears in both blocks.
                        If .TeamID > 0 And .YearID > 0 And .PosID = iPos And .bPlayoff = glEncyclopedia.Playoff Then
                            ReDim Preserve iYearR(UBound(iYearR) + 1)
                            iYearR(UBound(iYearR)) = fk
                        End If
                    End With
                Next

                'Sort iyearr
                Dim bFound As Boolean
                Dim i, tmp As Integer
                Do
                    bFound = True
                    For i = 1 To UBound(iYearR) - 1
                        If glEncUID(glEncData.PlayerID).YearStatFNew(iYearR(i)).YearID > glEncUID(glEncData.PlayerID).YearStatFNew(iYearR(i + 1)).YearID Then
                            bFound = False
                            tmp = iYearR(i)
                            iYearR(i) = iYearR(i + 1)
                            iYearR(i + 1) = tmp
                        End If
                    Next i
                Loop Until bFound = True

                ' The order is sorted by year as on the batting page. k counts the rows drawn, and
                ' the position total below needs two or more.
                For fk = 1 To UBound(iYearR)
                    With glEncUID(glEncData.PlayerID).YearStatFNew(iYearR(fk))
                        k = k + 1
                        AddGridRow(glSeasonW.g_EncPlayerDetail, 0)
                        Dim iYearID As Integer = .YearID
                        ' A year repeated from the previous row is passed as -1 so its cell stays
                        ' empty.
                        If fk > 1 Then
                            If glEncUID(glEncData.PlayerID).YearStatFNew(iYearR(fk - 1)).YearID = iYearID Then iYearID = -1
                        End If
                        AddEncPlayerStatLineDetailF(glEncTeams(.TeamID).Name, iYearID, glSeasonW.g_EncPlayerDetail.RowDefinitions.Count - 1, glEncStatsPY_F(CInt(.StatID)).ReplayStats)
                        'Add total
                        AddEncPlayerBorder("", glSeasonW.g_EncPlayerDetail.RowDefinitions.Count - 1, 17)
                        Dim bLine As Boolean = False
                        Dim iY As Integer = .YearID
                        ' The same run-end test as on the batting page, restricted to this
                        ' position. The TOTAL row comes from the year-total record with TeamID 0
                        ' for the same position.
                        If UBound(iYearR) > 1 And fk <> 1 Then
                            If fk = UBound(iYearR) Then
                                If glEncUID(glEncData.PlayerID).YearStatFNew(iYearR(fk - 1)).YearID = iY Then bLine = True
                            Else
                                If glEncUID(glEncData.PlayerID).YearStatFNew(iYearR(fk - 1)).YearID = iY _
                                    And glEncUID(glEncData.PlayerID).YearStatFNew(iYearR(fk + 1)).YearID <> iY Then bLine = True
                            End If
                        End If

                        If bLine = True Then
                            For i = 0 To glEncUID(glEncData.PlayerID).YearStatFNew.Count - 1
                                With glEncUID(glEncData.PlayerID).YearStatFNew(i)
                                    If .YearID = iY And .TeamID = 0 And .PosID = iPos And .bPlayoff = glEncyclopedia.Playoff Then
                                        AddGridRow(glSeasonW.g_EncPlayerDetail, 0)
                                        AddEncPlayerStatLineDetailF("TOTAL", CInt(.YearID), glSeasonW.g_EncPlayerDetail.RowDefinitions.Count - 1, glEncStatsPY_F(CInt(.StatID)).ReplayStats, False, True)
                                        AddEncPlayerBorder("", glSeasonW.g_EncPlayerDetail.RowDefinitions.Count - 1, 17)
                                    End If
                                End With
                            Next

                        End If
                    End With
                Next

                ' The position total uses the career position record and the uppercased name from
                ' sPos, indexed iPos - 1 because positions start at 1. The year argument 0 makes
                ' the year cell read "  Total".
                If k > 1 Then
                    'Add totals Franchise
                    Dim sPos As String() = Split("Pitcher*Catcher*1st Base*2nd Base*3rd Base*Shortstop*Left Field*Center Field*Right Field", "*")
                    AddGridRow(glSeasonW.g_EncPlayerDetail, 0)
                    AddEncPlayerBorder("", glSeasonW.g_EncPlayerDetail.RowDefinitions.Count - 1, 17)
                    If glEncyclopedia.Playoff = True Then
                        AddEncPlayerStatLineDetailF(UCase(sPos(iPos - 1)), 0, glSeasonW.g_EncPlayerDetail.RowDefinitions.Count - 1, glEncStatsP_F(glEncUID(glEncData.PlayerID).FieldStatP(iPos)).ReplayStats, True)
                    Else
                        AddEncPlayerStatLineDetailF(UCase(sPos(iPos - 1)), 0, glSeasonW.g_EncPlayerDetail.RowDefinitions.Count - 1, glEncStatsP_F(glEncUID(glEncData.PlayerID).FieldStatR(iPos)).ReplayStats, True)
                    End If
                End If

                ' The REAL row is added for every position drawn in regular mode, even when no
                ' position total was shown. It passes bReal so slot 2 prints as its raw value.
                If glEncyclopedia.Playoff = False And glEncyclopedia.NoRealStats = False Then
                    AddGridRow(glSeasonW.g_EncPlayerDetail, 0)
                    AddEncPlayerStatLineDetailF("REAL", -1, glSeasonW.g_EncPlayerDetail.RowDefinitions.Count - 1, glEncStatsP_F(glEncUID(glEncData.PlayerID).FieldStatR(iPos)).RealStats, False, True, True)
                    AddEncPlayerBorder("", glSeasonW.g_EncPlayerDetail.RowDefinitions.Count - 1, 17)
                End If
                ' A spacer row one hundredth of the window height separates position blocks. For
                ' example, a 900-pixel window gives a 9-pixel gap.
                AddGridRow(glSeasonW.g_EncPlayerDetail, CInt(glSeasonW.ActualHeight / 100))
            End If
        Next

        ' The career fielding row needs at least two positions. Its year argument is -1, so column
        ' 0 stays empty and only the "CAREER" label marks it.
        If y > 1 Then
            'Add Career total
            AddGridRow(glSeasonW.g_EncPlayerDetail, 0)
            AddEncPlayerBorder("", glSeasonW.g_EncPlayerDetail.RowDefinitions.Count - 1, 17)
            If glEncyclopedia.Playoff = True Then
                AddEncPlayerStatLineDetailF("CAREER", -1, glSeasonW.g_EncPlayerDetail.RowDefinitions.Count - 1, glEncStatsP_F(glEncUID(glEncData.PlayerID).FieldStatP(0)).ReplayStats, True, False)
            Else
                AddEncPlayerStatLineDetailF("CAREER", -1, glSeasonW.g_EncPlayerDetail.RowDefinitions.Count - 1, glEncStatsP_F(glEncUID(glEncData.PlayerID).FieldStatR(0)).ReplayStats, True, False)
            End If

            If glEncyclopedia.Playoff = False And glEncyclopedia.NoRealStats = False Then
                AddGridRow(glSeasonW.g_EncPlayerDetail, 0)
                AddEncPlayerStatLineDetailF("REAL", -1, glSeasonW.g_EncPlayerDetail.RowDefinitions.Count - 1, glEncStatsP_F(glEncUID(glEncData.PlayerID).FieldStatR(0)).RealStats, False, True, True)
                AddEncPlayerBorder("", glSeasonW.g_EncPlayerDetail.RowDefinitions.Count - 1, 17)
            End If
        End If
        AddGridRow(glSeasonW.g_EncPlayerDetail, CInt(glSeasonW.ActualHeight / 100))
    End Sub

    ''' <summary>
    ''' Draws pitching year-by-year with the same structure as the batting page, but from
    ''' YearStatPNew. Season rows must have FranchiseID 0. Year TOTAL rows pass -1, so they show
    ''' "Total" in the team column with no year. The career lines sit inside the multi-season branch
    ''' and need at least two team totals.
    ''' </summary>
    Public Sub ShowEncPlayerPitching()
        Dim j As Integer

        glSeasonW.g_EncPlayerDetail.Children.Clear()
        SetGrid(glSeasonW.g_EncPlayerDetail, 1, 28, 0, "13111111111111111111111111111111111111111111111111111111111111111111111111")

        'Add ip page border
        AddEncPlayerBorder("PITCHING YEAR-BY-YEAR" & UCase(fGetRP), 0, 27)
        AddGridRow(glSeasonW.g_EncPlayerDetail, 0)
        AddEncPlayerPitchHeaderDetail(glSeasonW.g_EncPlayerDetail.RowDefinitions.Count - 1)

        Dim iYearR() As Integer = {0}

        'First get all the relevant years
        For j = 0 To glEncUID(glEncData.PlayerID).YearStatPNew.Count - 1
            With glEncUID(glEncData.PlayerID).YearStatPNew(j)
                ' Records carrying a FranchiseID are left out, so only per-team season records
                ' enter the list.
                If .TeamID > 0 And .YearID > 0 And .FranchiseID = 0 And .bPlayoff = glEncyclopedia.Playoff Then
                    ReDim Preserve iYearR(UBound(iYearR) + 1)
                    iYearR(UBound(iYearR)) = j
                End If
            End With
        Next

        'Sort iyearr
        Dim bFound As Boolean
        Dim i, k, tmp As Integer
        Do
            bFound = True
            For i = 1 To UBound(iYearR) - 1
                If glEncUID(glEncData.PlayerID).YearStatPNew(iYearR(i)).YearID > glEncUID(glEncData.PlayerID).YearStatPNew(iYearR(i + 1)).YearID Then
                    bFound = False
                    tmp = iYearR(i)
                    iYearR(i) = iYearR(i + 1)
                    iYearR(i + 1) = tmp
                End If
            Next i
        Loop Until bFound = True

        'Now show those
        Dim y As Integer = 0

        For k = 1 To UBound(iYearR)
            With glEncUID(glEncData.PlayerID).YearStatPNew(iYearR(k))
                AddGridRow(glSeasonW.g_EncPlayerDetail, 0)
                Dim iYearID As Integer = .YearID
                If k > 1 Then
                    ' As on the batting page, a repeated year is blanked by passing -1.
                    If glEncUID(glEncData.PlayerID).YearStatPNew(iYearR(k - 1)).YearID = iYearID Then iYearID = -1
                End If
                AddEncPlayerStatLineDetailP(glEncTeams(.TeamID).Name, iYearID, glSeasonW.g_EncPlayerDetail.RowDefinitions.Count - 1, glEncStatsPY_P(CInt(.StatID)).ReplayStats)
                'Add total
                AddEncPlayerBorder("", glSeasonW.g_EncPlayerDetail.RowDefinitions.Count - 1, 27)
                Dim bLine As Boolean = False
                Dim iY As Integer = .YearID

                ' A Total row follows the last of several same-year rows, using the TeamID 0
                ' record for that year.
                If UBound(iYearR) > 1 And k <> 1 Then
                    If k = UBound(iYearR) Then
                        If glEncUID(glEncData.PlayerID).YearStatPNew(iYearR(k - 1)).YearID = iY Then bLine = True
                    Else
                        If glEncUID(glEncData.PlayerID).YearStatPNew(iYearR(k - 1)).YearID = iY _
                           And glEncUID(glEncData.PlayerID).YearStatPNew(iYearR(k + 1)).YearID <> iY Then bLine = True
                    End If
                End If
                If bLine = True Then
                    For i = 0 To glEncUID(glEncData.PlayerID).YearStatPNew.Count - 1
                        With glEncUID(glEncData.PlayerID).YearStatPNew(i)
                            If .YearID = iY And .TeamID = 0 And .bPlayoff = glEncyclopedia.Playoff Then
                                AddGridRow(glSeasonW.g_EncPlayerDetail, 0)
                                AddEncPlayerStatLineDetailP("Total", -1, glSeasonW.g_EncPlayerDetail.RowDefinitions.Count - 1, glEncStatsPY_P(CInt(.StatID)).ReplayStats, False, True)
                                AddEncPlayerBorder("", glSeasonW.g_EncPlayerDetail.RowDefinitions.Count - 1, 27)
                            End If
                        End With
                    Next
                End If
            End With
        Next

        ' Team totals come from each team's YearID 0 record. iTeamN stops a team from being listed
        ' twice when it has several seasons.
        If UBound(iYearR) > 1 Then
            'Add totals TEAM
            Dim iTeamN(glEncTeams.Count - 1) As Boolean
            For k = 0 To glEncUID(glEncData.PlayerID).YearStatPNew.Count - 1
                With glEncUID(glEncData.PlayerID).YearStatPNew(k)
                    If .TeamID > 0 And .YearID > 0 And iTeamN(.TeamID) = False And .bPlayoff = glEncyclopedia.Playoff Then
                        iTeamN(.TeamID) = True
                        For i = 0 To glEncUID(glEncData.PlayerID).YearStatPNew.Count - 1
                            With glEncUID(glEncData.PlayerID).YearStatPNew(i)
                                If .TeamID = glEncUID(glEncData.PlayerID).YearStatPNew(k).TeamID And .YearID = 0 And .bPlayoff = glEncyclopedia.Playoff Then
                                    AddGridRow(glSeasonW.g_EncPlayerDetail, 0)
                                    AddEncPlayerBorder("", glSeasonW.g_EncPlayerDetail.RowDefinitions.Count - 1, 27)
                                    AddEncPlayerStatLineDetailP(glEncTeams(.TeamID).Name, CInt(.YearID), glSeasonW.g_EncPlayerDetail.RowDefinitions.Count - 1, glEncStatsPY_P(CInt(.StatID)).ReplayStats, True)
                                    If glEncyclopedia.Playoff = False And glEncyclopedia.NoRealStats = False Then
                                        AddGridRow(glSeasonW.g_EncPlayerDetail, 0)
                                        AddEncPlayerStatLineDetailP("REAL", -1, glSeasonW.g_EncPlayerDetail.RowDefinitions.Count - 1, glEncStatsPY_P(CInt(.StatID)).RealStats, False, True)
                                        AddEncPlayerBorder("", glSeasonW.g_EncPlayerDetail.RowDefinitions.Count - 1, 27)
                                    End If
                                    y = y + 1
                                End If
                            End With
                        Next
                    End If
                End With
            Next

            ' A career line needs two or more team totals. A player with a single season never
            ' reaches this branch, because it is nested inside the multi-season test.
            If y > 1 Then
                'Add Career
                AddGridRow(glSeasonW.g_EncPlayerDetail, 0)
                AddEncPlayerBorder("", glSeasonW.g_EncPlayerDetail.RowDefinitions.Count - 1, 27)
                If glEncyclopedia.Playoff = True Then
                    AddEncPlayerStatLineDetailP("CAREER", 0, glSeasonW.g_EncPlayerDetail.RowDefinitions.Count - 1, glEncStatsP_P(glEncUID(glEncData.PlayerID).PitchStatP(0)).ReplayStats, True)
                Else
                    AddEncPlayerStatLineDetailP("CAREER", 0, glSeasonW.g_EncPlayerDetail.RowDefinitions.Count - 1, glEncStatsP_P(glEncUID(glEncData.PlayerID).PitchStatR(0)).ReplayStats, True)
                    ' In regular mode a REAL career row follows only when real stats exist.
                    ' Playoff mode never shows REAL rows.
                    If glEncyclopedia.NoRealStats = False Then
                        AddGridRow(glSeasonW.g_EncPlayerDetail, 0)
                        AddEncPlayerBorder("", glSeasonW.g_EncPlayerDetail.RowDefinitions.Count - 1, 27)
                        AddEncPlayerStatLineDetailP("REAL", -1, glSeasonW.g_EncPlayerDetail.RowDefinitions.Count - 1, glEncStatsP_P(glEncUID(glEncData.PlayerID).PitchStatR(0)).RealStats, False, True)
                    End If
                End If
            End If

        End If

    End Sub

    ''' <summary>
    ''' Draws batting splits from the career record and from mUIDSplit: a career line, lines against
    ''' right- and left-handed pitchers, then fifteen situational lines. Each block has its own
    ''' header row, and blocks are separated by spacer rows a fortieth of the window high.
    ''' </summary>
    Public Sub ShowEncPlayerBattingSplits()

        glSeasonW.g_EncPlayerDetail.Children.Clear()
        SetGrid(glSeasonW.g_EncPlayerDetail, 1, 28, 0, "3111111111111111111111111111111111111111111111111111111111111111111111111")

        'Add player page border
        AddEncPlayerBorder("BATTING SPLITS" & UCase(fGetRP), 0, 24)

        'Add BR
        AddGridRow(glSeasonW.g_EncPlayerDetail, 0)
        AddEncPlayerBatHeaderSplit(glSeasonW.g_EncPlayerDetail.RowDefinitions.Count - 1)

        'Add Career
        AddGridRow(glSeasonW.g_EncPlayerDetail, 0)
        If glEncyclopedia.Playoff = True Then
            ' Playoff mode reads the career record through BatStatP and regular mode through
            ' BatStatR. Handedness splits sit in slots 1 and 2 of the same arrays.
            AddEncPlayerStatLineSplit("Career", glSeasonW.g_EncPlayerDetail.RowDefinitions.Count - 1, glEncStatsP_B(glEncUID(glEncData.PlayerID).BatStatP(0)).ReplayStats, False, False)
        Else
            AddEncPlayerStatLineSplit("Career", glSeasonW.g_EncPlayerDetail.RowDefinitions.Count - 1, glEncStatsP_B(glEncUID(glEncData.PlayerID).BatStatR(0)).ReplayStats, False, False)
        End If

        'Blank row
        AddGridRow(glSeasonW.g_EncPlayerDetail, CInt(glSeasonW.ActualHeight / 40))

        'Add BR
        AddGridRow(glSeasonW.g_EncPlayerDetail, 0)
        AddEncPlayerBatHeaderSplit(glSeasonW.g_EncPlayerDetail.RowDefinitions.Count - 1)

        'Add VS hand
        AddGridRow(glSeasonW.g_EncPlayerDetail, 0)
        If glEncyclopedia.Playoff = True Then
            ' iStart 1 skips stat slot 0, so the G column, which is header column 1, stays blank
            ' on the handedness rows.
            AddEncPlayerStatLineSplit("vs RHP", glSeasonW.g_EncPlayerDetail.RowDefinitions.Count - 1, glEncStatsP_B(glEncUID(glEncData.PlayerID).BatStatP(1)).ReplayStats, False, False, 1)

            AddGridRow(glSeasonW.g_EncPlayerDetail, 0)
            AddEncPlayerStatLineSplit("vs LHP", glSeasonW.g_EncPlayerDetail.RowDefinitions.Count - 1, glEncStatsP_B(glEncUID(glEncData.PlayerID).BatStatP(2)).ReplayStats, False, False, 1)
        Else
            AddEncPlayerStatLineSplit("vs RHP", glSeasonW.g_EncPlayerDetail.RowDefinitions.Count - 1, glEncStatsP_B(glEncUID(glEncData.PlayerID).BatStatR(1)).ReplayStats, False, False, 1)

            AddGridRow(glSeasonW.g_EncPlayerDetail, 0)
            AddEncPlayerStatLineSplit("vs LHP", glSeasonW.g_EncPlayerDetail.RowDefinitions.Count - 1, glEncStatsP_B(glEncUID(glEncData.PlayerID).BatStatR(2)).ReplayStats, False, False, 1)
        End If

        'Blank row
        AddGridRow(glSeasonW.g_EncPlayerDetail, CInt(glSeasonW.ActualHeight / 40))

        'Add BR
        AddGridRow(glSeasonW.g_EncPlayerDetail, 0)
        AddEncPlayerBatHeaderSplit(glSeasonW.g_EncPlayerDetail.RowDefinitions.Count - 1)

        ' Indexes 0 to 14 map to the labels in sS. Before indexes 2, 4 and 6 a spacer and a fresh
        ' header split the list into home/road, starter/sub, wins/losses and batting order 1st to
        ' 9th.
        For i As Integer = 0 To 14
            Select Case i
                Case 2, 4, 6
                    AddGridRow(glSeasonW.g_EncPlayerDetail, CInt(glSeasonW.ActualHeight / 40))

                    AddGridRow(glSeasonW.g_EncPlayerDetail, 0)
                    AddEncPlayerBatHeaderSplit(glSeasonW.g_EncPlayerDetail.RowDefinitions.Count - 1)
            End Select

            ' The row is added before the test, so a split without data leaves an empty row. A
            ' line is written only when stat slots 1 and 3 sum above zero.
            AddGridRow(glSeasonW.g_EncPlayerDetail, 0)
            With mUIDSplit.BatSplits(i)
                If .ReplayStats(1) + .ReplayStats(3) > 0 Then
                    Dim sS As String() = Split("Home*Road*As Starter*As Sub*In Wins*In Losses*Batting 1st*Batting 2nd*Batting 3rd*" _
                                               & "Batting 4th*Batting 5th*Batting 6th*Batting 7th*Batting 8th*Batting 9th", "*")
                    AddEncPlayerStatLineSplit(sS(i), glSeasonW.g_EncPlayerDetail.RowDefinitions.Count - 1, .ReplayStats)
                End If
            End With
        Next

    End Sub
    ''' <summary>
    ''' Draws pitching splits: a career line, lines against right- and left-handed batters, then six
    ''' situational lines in pairs: home/road, starter/reliever and wins/losses. Both mode branches
    ''' build the same rows and differ only in reading PitchStatP or PitchStatR.
    ''' </summary>
    Public Sub ShowEncPlayerPitchingSplits()

        glSeasonW.g_EncPlayerDetail.Children.Clear()
        SetGrid(glSeasonW.g_EncPlayerDetail, 1, 28, 0, "3111111111111111111111111111111111111111111111111111111111111111111111111")

        'Add player page border
        AddEncPlayerBorder("PITCHING SPLITS" & UCase(fGetRP), 0, 26)

        'Add BR
        AddGridRow(glSeasonW.g_EncPlayerDetail, 0)
        AddEncPlayerPitchHeaderSplit(glSeasonW.g_EncPlayerDetail.RowDefinitions.Count - 1)

        'Add Career
        AddGridRow(glSeasonW.g_EncPlayerDetail, 0)
        If glEncyclopedia.Playoff = True Then
            AddEncPlayerStatLineSplitP("Career", glSeasonW.g_EncPlayerDetail.RowDefinitions.Count - 1, glEncStatsP_P(glEncUID(glEncData.PlayerID).PitchStatP(0)).ReplayStats, False, False, 0, False)

            'Blank row
            AddGridRow(glSeasonW.g_EncPlayerDetail, CInt(glSeasonW.ActualHeight / 40))

            'Add BR
            AddGridRow(glSeasonW.g_EncPlayerDetail, 0)
            AddEncPlayerPitchHeaderSplit(glSeasonW.g_EncPlayerDetail.RowDefinitions.Count - 1)

            'Add VS hand
            AddGridRow(glSeasonW.g_EncPlayerDetail, 0)
            ' bTrueSplit hides W, L, W-L% and G through SV on the handedness rows, leaving ERA and
            ' IP onward.
            AddEncPlayerStatLineSplitP("vs RHB", glSeasonW.g_EncPlayerDetail.RowDefinitions.Count - 1, glEncStatsP_P(glEncUID(glEncData.PlayerID).PitchStatP(1)).ReplayStats, False, False, 1, True)

            AddGridRow(glSeasonW.g_EncPlayerDetail, 0)
            AddEncPlayerStatLineSplitP("vs LHB", glSeasonW.g_EncPlayerDetail.RowDefinitions.Count - 1, glEncStatsP_P(glEncUID(glEncData.PlayerID).PitchStatP(2)).ReplayStats, False, False, 1, True)
        Else
            AddEncPlayerStatLineSplitP("Career", glSeasonW.g_EncPlayerDetail.RowDefinitions.Count - 1, glEncStatsP_P(glEncUID(glEncData.PlayerID).PitchStatR(0)).ReplayStats, False, False, 0, False)

            'Blank row
            AddGridRow(glSeasonW.g_EncPlayerDetail, CInt(glSeasonW.ActualHeight / 40))

            'Add BR
            AddGridRow(glSeasonW.g_EncPlayerDetail, 0)
            AddEncPlayerPitchHeaderSplit(glSeasonW.g_EncPlayerDetail.RowDefinitions.Count - 1)

            'Add VS hand
            AddGridRow(glSeasonW.g_EncPlayerDetail, 0)
            AddEncPlayerStatLineSplitP("vs RHB", glSeasonW.g_EncPlayerDetail.RowDefinitions.Count - 1, glEncStatsP_P(glEncUID(glEncData.PlayerID).PitchStatR(1)).ReplayStats, False, False, 1, True)

            AddGridRow(glSeasonW.g_EncPlayerDetail, 0)
            AddEncPlayerStatLineSplitP("vs LHB", glSeasonW.g_EncPlayerDetail.RowDefinitions.Count - 1, glEncStatsP_P(glEncUID(glEncData.PlayerID).PitchStatR(2)).ReplayStats, False, False, 1, True)
        End If

        'Blank row
        AddGridRow(glSeasonW.g_EncPlayerDetail, CInt(glSeasonW.ActualHeight / 40))

        'Add BR
        AddGridRow(glSeasonW.g_EncPlayerDetail, 0)
        AddEncPlayerPitchHeaderSplit(glSeasonW.g_EncPlayerDetail.RowDefinitions.Count - 1)

        ' Spacers and new headers go before indexes 2 and 4, giving three pairs of lines.
        For i As Integer = 0 To 5
            Select Case i
                Case 2, 4
                    AddGridRow(glSeasonW.g_EncPlayerDetail, CInt(glSeasonW.ActualHeight / 40))

                    AddGridRow(glSeasonW.g_EncPlayerDetail, 0)
                    AddEncPlayerPitchHeaderSplit(glSeasonW.g_EncPlayerDetail.RowDefinitions.Count - 1)
            End Select

            AddGridRow(glSeasonW.g_EncPlayerDetail, 0)
            With mUIDSplit.PitchSplits(i)
                ' A situational line is written only when stat slot 10, shown under IP, is above
                ' zero. The row itself is added either way.
                If .ReplayStats(10) > 0 Then
                    Dim sS As String() = Split("Home*Road*As Starter*As Reliever*In Wins*In Losses", "*")
                    AddEncPlayerStatLineSplitP(sS(i), glSeasonW.g_EncPlayerDetail.RowDefinitions.Count - 1, .ReplayStats, False, False, 0, False)
                End If
            End With
        Next

    End Sub

    ''' <summary>
    ''' Draws batting splits by opponent: one row per entry in mUIDSplit.BatSplitTeam, ordered by
    ''' stat slot 1 (the PA column) from highest to lowest, then a bold career line under a
    ''' separator.
    ''' </summary>
    Public Sub ShowEncPlayerBattingSplitsTeam()

        glSeasonW.g_EncPlayerDetail.Children.Clear()
        SetGrid(glSeasonW.g_EncPlayerDetail, 1, 28, 0, "3111111111111111111111111111111111111111111111111111111111111111111111111")


        'Add player page border
        AddEncPlayerBorder("BATTING SPLITS BY OPPONENT" & UCase(fGetRP), 0, 24)

        'Add BR
        AddGridRow(glSeasonW.g_EncPlayerDetail, 0)
        With mUIDSplit

            AddEncPlayerBatHeaderSplit(glSeasonW.g_EncPlayerDetail.RowDefinitions.Count - 1)

            'Sort
            Dim iSort(.BatSplitTeam.Count - 1) As Object
            For i As Integer = 0 To UBound(iSort)
                iSort(i) = i
            Next

            Dim bFound As Boolean
            ' Bubble sort, descending, swapping only on strictly less, so ties keep their stored
            ' order. Example: slot-1 values 50, 200, 120 at indexes 0, 1, 2 end as the order 1, 2,
            ' 0.
            Do
                bFound = True
                For i As Integer = 0 To .BatSplitTeam.Count - 2
                    If .BatSplitTeam(CInt(iSort(i))).ReplayStats(1) < .BatSplitTeam(CInt(iSort(i + 1))).ReplayStats(1) Then
                        bFound = False
                        Dim x As Integer = CInt(iSort(i))
                        iSort(i) = iSort(i + 1)
                        iSort(i + 1) = x
                    End If
                Next
            Loop Until bFound = True

            'Now get batting team splits
            For i As Integer = 0 To UBound(iSort)
                AddGridRow(glSeasonW.g_EncPlayerDetail, 0)
                With .BatSplitTeam(CInt(iSort(i)))
                    ' The label is the opponent's name, looked up in glEncTeams by the split's
                    ' Team index.
                    AddEncPlayerStatLineSplit(glEncTeams(.Team).Name, glSeasonW.g_EncPlayerDetail.RowDefinitions.Count - 1, .ReplayStats, False, False, 0)

                End With
            Next


            'Add Career
            AddGridRow(glSeasonW.g_EncPlayerDetail, 0)
            AddEncPlayerBorder("", glSeasonW.g_EncPlayerDetail.RowDefinitions.Count - 1, 24)

            If glEncyclopedia.Playoff = True Then
                AddEncPlayerStatLineSplit("Career", glSeasonW.g_EncPlayerDetail.RowDefinitions.Count - 1, glEncStatsP_B(glEncUID(glEncData.PlayerID).BatStatP(0)).ReplayStats, True, False, 0)
            Else
                AddEncPlayerStatLineSplit("Career", glSeasonW.g_EncPlayerDetail.RowDefinitions.Count - 1, glEncStatsP_B(glEncUID(glEncData.PlayerID).BatStatR(0)).ReplayStats, True, False, 0)
            End If
        End With
    End Sub

    ''' <summary>
    ''' Draws pitching splits by opponent, ordered by stat slot 10 (the IP column) from highest to
    ''' lowest. The layout matches the batting opponent page.
    ''' </summary>
    Public Sub ShowEncPlayerPitchingSplitsTeam()

        glSeasonW.g_EncPlayerDetail.Children.Clear()
        SetGrid(glSeasonW.g_EncPlayerDetail, 1, 28, 0, "3111111111111111111111111111111111111111111111111111111111111111111111111")

        'Add player page border
        AddEncPlayerBorder("PITCHING SPLITS BY OPPONENT" & UCase(fGetRP), 0, 26)

        'Add BR
        AddGridRow(glSeasonW.g_EncPlayerDetail, 0)

        With mUIDSplit
            AddEncPlayerPitchHeaderSplit(glSeasonW.g_EncPlayerDetail.RowDefinitions.Count - 1)

            'Sort
            Dim iSort(.PitchSplitTeam.Count - 1) As Object
            For i As Integer = 0 To UBound(iSort)
                iSort(i) = i
            Next

            Dim bFound As Boolean

            Do
                bFound = True
                For i As Integer = 0 To .PitchSplitTeam.Count - 2
                    ' Same index sort as the batting opponent page, keyed on slot 10 instead of
                    ' slot 1.
                    If .PitchSplitTeam(CInt(iSort(i))).ReplayStats(10) < .PitchSplitTeam(CInt(iSort(i + 1))).ReplayStats(10) Then
                        bFound = False
                        Dim x As Integer = CInt(iSort(i))
                        iSort(i) = iSort(i + 1)
                        iSort(i + 1) = x
                    End If
                Next
            Loop Until bFound = True

            'Now get pitching split by team
            For i As Integer = 0 To UBound(iSort)
                AddGridRow(glSeasonW.g_EncPlayerDetail, 0)
                With .PitchSplitTeam(CInt(iSort(i)))
                    AddEncPlayerStatLineSplitP(glEncTeams(.Team).Name, glSeasonW.g_EncPlayerDetail.RowDefinitions.Count - 1, .ReplayStats, False, False, 0, False)
                End With
            Next

            'Add Career
            AddGridRow(glSeasonW.g_EncPlayerDetail, 0)
            AddEncPlayerBorder("", glSeasonW.g_EncPlayerDetail.RowDefinitions.Count - 1, 26)
            If glEncyclopedia.Playoff = True Then
                AddEncPlayerStatLineSplitP("Career", glSeasonW.g_EncPlayerDetail.RowDefinitions.Count - 1, glEncStatsP_P(glEncUID(glEncData.PlayerID).PitchStatP(0)).ReplayStats, True, False, 0, False)
            Else
                AddEncPlayerStatLineSplitP("Career", glSeasonW.g_EncPlayerDetail.RowDefinitions.Count - 1, glEncStatsP_P(glEncUID(glEncData.PlayerID).PitchStatR(0)).ReplayStats, True, False, 0, False)
            End If

        End With
    End Sub

    Public Sub ShowEncPlayerBattingSplitsParkOLD()

    End Sub
    ''' <summary>
    ''' Draws batting splits by park, ordered by stat slot 1 from highest to lowest, with each
    ''' park's first name from glEncParks as the label.
    ''' </summary>
    Public Sub ShowEncPlayerBattingSplitsPark()
        glSeasonW.g_EncPlayerDetail.Children.Clear()
        SetGrid(glSeasonW.g_EncPlayerDetail, 1, 28, 0, "3111111111111111111111111111111111111111111111111111111111111111111111111")


        'Add player page border
        AddEncPlayerBorder("BATTING SPLITS BY PARK" & UCase(fGetRP), 0, 24)


        AddGridRow(glSeasonW.g_EncPlayerDetail, 0)
        ' Column 0 is switched to automatic width, so the label column grows to fit the longest
        ' park name.
        glSeasonW.g_EncPlayerDetail.ColumnDefinitions(0).Width = New GridLength(1, GridUnitType.Auto)
        AddEncPlayerBatHeaderSplit(glSeasonW.g_EncPlayerDetail.RowDefinitions.Count - 1)

        'Sort
        Dim iSort(mUIDSplit.BatSplitPark.Count - 1) As Object
        For i As Integer = 0 To UBound(iSort)
            iSort(i) = i
        Next

        Dim bFound As Boolean
        Do
            bFound = True
            For i As Integer = 0 To mUIDSplit.BatSplitPark.Count - 2
                ' Descending index sort on slot 1. The records in BatSplitPark stay in stored
                ' order.
                If mUIDSplit.BatSplitPark(CInt(iSort(i))).ReplayStats(1) < mUIDSplit.BatSplitPark(CInt(iSort(i + 1))).ReplayStats(1) Then
                    bFound = False
                    Dim x As Integer = CInt(iSort(i))
                    iSort(i) = iSort(i + 1)
                    iSort(i + 1) = x
                End If
            Next
        Loop Until bFound = True

        'Now get batting park splits
        For i As Integer = 0 To UBound(iSort)
            AddGridRow(glSeasonW.g_EncPlayerDetail, 0)
            With mUIDSplit.BatSplitPark(CInt(iSort(i)))
                AddEncPlayerStatLineSplit(glEncParks(.Park).PName(0), glSeasonW.g_EncPlayerDetail.RowDefinitions.Count - 1, .ReplayStats, False, False, 0)
            End With
        Next

        'Add Career
        AddGridRow(glSeasonW.g_EncPlayerDetail, 0)
        AddEncPlayerBorder("", glSeasonW.g_EncPlayerDetail.RowDefinitions.Count - 1, 24)

        If glEncyclopedia.Playoff = True Then
            AddEncPlayerStatLineSplit("Career", glSeasonW.g_EncPlayerDetail.RowDefinitions.Count - 1, glEncStatsP_B(glEncUID(glEncData.PlayerID).BatStatP(0)).ReplayStats, True, False, 0)
        Else
            AddEncPlayerStatLineSplit("Career", glSeasonW.g_EncPlayerDetail.RowDefinitions.Count - 1, glEncStatsP_B(glEncUID(glEncData.PlayerID).BatStatR(0)).ReplayStats, True, False, 0)
        End If

    End Sub
    ''' <summary>
    ''' Draws pitching splits by park, ordered by stat slot 10 from highest to lowest, with the same
    ''' label column sizing as the batting park page.
    ''' </summary>
    Public Sub ShowEncPlayerPitchingSplitsPark()
        glSeasonW.g_EncPlayerDetail.Children.Clear()
        SetGrid(glSeasonW.g_EncPlayerDetail, 1, 28, 0, "3111111111111111111111111111111111111111111111111111111111111111111111111")

        'Add player page border
        AddEncPlayerBorder("PITCHING SPLITS BY PARK" & UCase(fGetRP), 0, 26)

        AddGridRow(glSeasonW.g_EncPlayerDetail, 0)
        glSeasonW.g_EncPlayerDetail.ColumnDefinitions(0).Width = New GridLength(1, GridUnitType.Auto)

        With mUIDSplit
            AddEncPlayerPitchHeaderSplit(glSeasonW.g_EncPlayerDetail.RowDefinitions.Count - 1)

            'Sort
            Dim iSort(.PitchSplitPark.Count - 1) As Object
            For i As Integer = 0 To UBound(iSort)
                iSort(i) = i
            Next

            Dim bFound As Boolean
            Do
                bFound = True
                For i As Integer = 0 To .PitchSplitPark.Count - 2
                    If .PitchSplitPark(CInt(iSort(i))).ReplayStats(10) < .PitchSplitPark(CInt(iSort(i + 1))).ReplayStats(10) Then
                        bFound = False
                        Dim x As Integer = CInt(iSort(i))
                        iSort(i) = iSort(i + 1)
                        iSort(i + 1) = x
                    End If
                Next
            Loop Until bFound = True

            'Now get pitching split by park
            For i As Integer = 0 To UBound(iSort)
                AddGridRow(glSeasonW.g_EncPlayerDetail, 0)
                With .PitchSplitPark(CInt(iSort(i)))
                    AddEncPlayerStatLineSplitP(glEncParks(.Park).PName(0), glSeasonW.g_EncPlayerDetail.RowDefinitions.Count - 1, .ReplayStats, False, False, 0, False)
                End With
            Next

            'Add Career
            AddGridRow(glSeasonW.g_EncPlayerDetail, 0)
            AddEncPlayerBorder("", glSeasonW.g_EncPlayerDetail.RowDefinitions.Count - 1, 26)
            If glEncyclopedia.Playoff = True Then
                AddEncPlayerStatLineSplitP("Career", glSeasonW.g_EncPlayerDetail.RowDefinitions.Count - 1, glEncStatsP_P(glEncUID(glEncData.PlayerID).PitchStatP(0)).ReplayStats, True, False, 0, False)
            Else
                AddEncPlayerStatLineSplitP("Career", glSeasonW.g_EncPlayerDetail.RowDefinitions.Count - 1, glEncStatsP_P(glEncUID(glEncData.PlayerID).PitchStatR(0)).ReplayStats, True, False, 0, False)
            End If
        End With
    End Sub

    ''' <summary>
    ''' Draws the summary page: career batting by franchise, then career pitching and career
    ''' fielding by position when the player has those career records. Franchise rows come from
    ''' TeamStatBNew and TeamStatPNew in the current mode. Each franchise's year count is the number
    ''' of its season rows, while iTotals collects distinct years, so the career line shows years
    ''' played rather than the sum of franchise counts.
    ''' </summary>
    Public Sub ShowEncPlayerSummary()
        Dim iYears As Integer
        Dim i As Integer

        glSeasonW.g_EncPlayerDetail.Children.Clear()
        SetGrid(glSeasonW.g_EncPlayerDetail, 1, 28, 0, "3111111111111111111111111111111111111111111111111111111111111111111111111")

        'Add player page border
        AddEncPlayerBorder("CAREER BATTING" & UCase(fGetRP), 0, 25)

        'Add BR
        AddGridRow(glSeasonW.g_EncPlayerDetail, 0)
        AddEncPlayerBatHeader(glSeasonW.g_EncPlayerDetail.RowDefinitions.Count - 1)

        Dim iTotals As New Collection(Of Integer)
        Dim k As Integer = 0
        With glEncUID(glEncData.PlayerID)
            'batting first
            For j = 0 To .TeamStatBNew.Count - 1
                With .TeamStatBNew(j)
                    If .bPlayoff = glEncyclopedia.Playoff Then
                        Dim [iF] As Integer = CInt(.FranchiseID)
                        'Get years for TOTAL
                        Dim iTotYears As Integer = 0
                        ' Counts season rows (YearID above 0) whose team belongs to this
                        ' franchise, adding each year to iTotals only once. Example: 1990 and 1991
                        ' with franchise A plus 1991 with B gives A 2 years, B 1 year and a career
                        ' count of 2.
                        For m = 0 To glEncUID(glEncData.PlayerID).YearStatBNew.Count - 1
                            With glEncUID(glEncData.PlayerID).YearStatBNew(m)
                                If glEncTeams(.TeamID).Franchise = [iF] And .YearID > 0 And .bPlayoff = glEncyclopedia.Playoff Then
                                    iTotYears = iTotYears + 1
                                    'Get unique list of YearIDs
                                    Dim bFound As Boolean = False
                                    For i = 0 To iTotals.Count - 1
                                        If .YearID = iTotals(i) Then bFound = True
                                    Next
                                    If bFound = False Then
                                        iTotals.Add(CInt(.YearID))
                                    End If
                                End If
                            End With
                        Next
                        ' k counts franchise rows, and the career line below appears only when k
                        ' is 2 or more.
                        k = k + 1
                        AddGridRow(glSeasonW.g_EncPlayerDetail, 0)
                        AddEncPlayerStatLine(glEncFranchise([iF]).Name, iTotYears, glSeasonW.g_EncPlayerDetail.RowDefinitions.Count - 1, glEncStatsPT_B(CInt(.StatID)).ReplayStats)
                        AddEncPlayerBorder("", glSeasonW.g_EncPlayerDetail.RowDefinitions.Count - 1, 25)

                    End If
                End With
            Next
            'Now add the total
            If k > 1 Then
                AddGridRow(glSeasonW.g_EncPlayerDetail, 0)
                AddEncPlayerBorder("", glSeasonW.g_EncPlayerDetail.RowDefinitions.Count - 1, 25)
                If glEncyclopedia.Playoff = True Then
                    AddEncPlayerStatLine("Career", iTotals.Count, glSeasonW.g_EncPlayerDetail.RowDefinitions.Count - 1, glEncStatsP_B(.BatStatP(0)).ReplayStats, True)
                Else
                    AddEncPlayerStatLine("Career", iTotals.Count, glSeasonW.g_EncPlayerDetail.RowDefinitions.Count - 1, glEncStatsP_B(.BatStatR(0)).ReplayStats, True)
                End If
            End If

            ' The REAL line is shown even for a single franchise, with the distinct-year count as
            ' its years.
            If glEncyclopedia.Playoff = False And glEncyclopedia.NoRealStats = False Then
                AddGridRow(glSeasonW.g_EncPlayerDetail, 0)
                AddEncPlayerBorder("", glSeasonW.g_EncPlayerDetail.RowDefinitions.Count - 1, 25)
                AddEncPlayerStatLine("REAL", iTotals.Count, glSeasonW.g_EncPlayerDetail.RowDefinitions.Count - 1, glEncStatsP_B(.BatStatR(0)).RealStats, False, True)
            End If

            'If player pitched
            Dim iME As Integer = .PitchStatR(0)
            If glEncyclopedia.Playoff = True Then iME = .PitchStatP(0)

            If iME > 0 Then
                'blank row
                AddGridRow(glSeasonW.g_EncPlayerDetail, CInt(glSeasonW.ActualHeight / 35))
                iTotals.Clear()
                k = 0

                AddGridRow(glSeasonW.g_EncPlayerDetail, 0)
                AddEncPlayerBorder("CAREER PITCHING" & UCase(fGetRP), glSeasonW.g_EncPlayerDetail.RowDefinitions.Count - 1, 27)

                'now got to get total summary for every team he played for
                AddGridRow(glSeasonW.g_EncPlayerDetail, 0)
                AddEncPlayerPitchHeader(glSeasonW.g_EncPlayerDetail.RowDefinitions.Count - 1)

                For j = 0 To .TeamStatPNew.Count - 1
                    With .TeamStatPNew(j)
                        If .bPlayoff = glEncyclopedia.Playoff Then
                            Dim [iF] As Integer = CInt(.FranchiseID)
                            'Get years for TOTAL
                            Dim iTotYears As Integer = 0
                            For m = 0 To glEncUID(glEncData.PlayerID).YearStatPNew.Count - 1
                                With glEncUID(glEncData.PlayerID).YearStatPNew(m)
                                    If glEncTeams(.TeamID).Franchise = [iF] And .YearID > 0 And .bPlayoff = glEncyclopedia.Playoff Then
                                        'Get unique list of YearIDs
                                        iTotYears = iTotYears + 1
                                        Dim bFound As Boolean = False
                                        For i = 0 To iTotals.Count - 1
                                            If .YearID = iTotals(i) Then bFound = True
                                        Next
                                        If bFound = False Then
                                            iTotals.Add(CInt(.YearID))
                                        End If

                                    End If
                                End With
                            Next
                            k = k + 1
                            AddGridRow(glSeasonW.g_EncPlayerDetail, 0)
                            AddEncPlayerStatLineP(glEncFranchise([iF]).Name, iTotYears, glSeasonW.g_EncPlayerDetail.RowDefinitions.Count - 1, glEncStatsPT_P(CInt(.StatID)).ReplayStats)
                            AddEncPlayerBorder("", glSeasonW.g_EncPlayerDetail.RowDefinitions.Count - 1, 27)
                        End If
                    End With
                Next

                If k > 1 Then
                    'Now add the total
                    AddGridRow(glSeasonW.g_EncPlayerDetail, 0)
                    AddEncPlayerBorder("", glSeasonW.g_EncPlayerDetail.RowDefinitions.Count - 1, 27)
                    If glEncyclopedia.Playoff = True Then
                        AddEncPlayerStatLineP("Career", iTotals.Count, glSeasonW.g_EncPlayerDetail.RowDefinitions.Count - 1, glEncStatsP_P(.PitchStatP(0)).ReplayStats, True, False)
                    Else
                        AddEncPlayerStatLineP("Career", iTotals.Count, glSeasonW.g_EncPlayerDetail.RowDefinitions.Count - 1, glEncStatsP_P(.PitchStatR(0)).ReplayStats, True, False)
                    End If
                End If

                If glEncyclopedia.Playoff = False And glEncyclopedia.NoRealStats = False Then
                    AddGridRow(glSeasonW.g_EncPlayerDetail, 0)
                    AddEncPlayerBorder("", glSeasonW.g_EncPlayerDetail.RowDefinitions.Count - 1, 27)
                    AddEncPlayerStatLineP("REAL", iTotals.Count, glSeasonW.g_EncPlayerDetail.RowDefinitions.Count - 1, glEncStatsP_P(.PitchStatR(0)).RealStats, False, True)
                End If
            End If

            ' iYears keeps the distinct-year count built last: pitching years if the pitching
            ' section ran, otherwise batting years. The fielding TOTAL and REAL rows both show it.
            iYears = iTotals.Count

            iME = .FieldStatR(0)
            If glEncyclopedia.Playoff = True Then iME = .FieldStatP(0)

            ' The fielding section needs a career fielding record at index 0 for the current mode.
            If iME > 0 Then
                'blank row
                AddGridRow(glSeasonW.g_EncPlayerDetail, CInt(glSeasonW.ActualHeight / 35))
                iTotals.Clear()
                k = 0

                AddGridRow(glSeasonW.g_EncPlayerDetail, 0)
                AddEncPlayerBorder("CAREER FIELDING" & UCase(fGetRP), glSeasonW.g_EncPlayerDetail.RowDefinitions.Count - 1, 17)

                AddGridRow(glSeasonW.g_EncPlayerDetail, 0)
                AddEncPlayerFieldHeader(glSeasonW.g_EncPlayerDetail.RowDefinitions.Count - 1)

                For iPos = 1 To 9
                    Dim sPos As String() = Split("Pitcher*Catcher*1st Base*2nd Base*3rd Base*Shortstop*Left Field*Center Field*Right Field", "*")
                    iME = .FieldStatR(iPos)
                    If glEncyclopedia.Playoff = True Then iME = .FieldStatP(iPos)

                    If iME > 0 Then
                        iTotals.Clear()
                        Dim iYears2 As Integer = 0
                        For j = 0 To .YearStatFNew.Count - 1
                            With .YearStatFNew(j)
                                ' Per-position years count the year-total records (TeamID 0) for
                                ' that position, so a year split between teams counts once.
                                If .PosID = iPos And .YearID > 0 And .TeamID = 0 And .bPlayoff = glEncyclopedia.Playoff Then
                                    iYears2 = iYears2 + 1
                                    'Get unique list of YearIDs
                                    Dim bFound As Boolean = False
                                    For m = 0 To iTotals.Count - 1
                                        If .YearID = iTotals(m) Then bFound = True
                                    Next
                                    If bFound = False Then
                                        iTotals.Add(CInt(.YearID))
                                    End If
                                End If
                            End With
                        Next
                        k = k + 1
                        AddGridRow(glSeasonW.g_EncPlayerDetail, 0)
                        If glEncyclopedia.Playoff = True Then
                            AddEncPlayerStatLineF(sPos(iPos - 1), iYears2, glSeasonW.g_EncPlayerDetail.RowDefinitions.Count - 1, glEncStatsP_F(.FieldStatP(iPos)).ReplayStats)
                        Else
                            AddEncPlayerStatLineF(sPos(iPos - 1), iYears2, glSeasonW.g_EncPlayerDetail.RowDefinitions.Count - 1, glEncStatsP_F(.FieldStatR(iPos)).ReplayStats)
                        End If
                        AddEncPlayerBorder("", glSeasonW.g_EncPlayerDetail.RowDefinitions.Count - 1, 17)
                    End If
                Next

                ' The TOTAL row needs two or more positions drawn. It uses the career fielding
                ' record at index 0 of FieldStatP or FieldStatR.
                If k > 1 Then
                    'Add totals Franchise
                    Dim ipostotal As Integer = 0
                    For j = 0 To .YearStatFNew.Count - 1
                        With .YearStatFNew(j)
                            If .PosID = 0 And .YearID > 0 And .TeamID = 0 And .bPlayoff <> glEncyclopedia.Playoff Then ipostotal = ipostotal + 1
                        End With
                    Next
                    AddGridRow(glSeasonW.g_EncPlayerDetail, 0)
                    AddEncPlayerBorder("", glSeasonW.g_EncPlayerDetail.RowDefinitions.Count - 1, 17)
                    If glEncyclopedia.Playoff = True Then
                        AddEncPlayerStatLineF("TOTAL", iYears, glSeasonW.g_EncPlayerDetail.RowDefinitions.Count - 1, glEncStatsP_F(.FieldStatP(0)).ReplayStats, True)
                    Else
                        AddEncPlayerStatLineF("TOTAL", iYears, glSeasonW.g_EncPlayerDetail.RowDefinitions.Count - 1, glEncStatsP_F(.FieldStatR(0)).ReplayStats, True)
                    End If
                End If

                If glEncyclopedia.Playoff = False And glEncyclopedia.NoRealStats = False Then
                    AddGridRow(glSeasonW.g_EncPlayerDetail, 0)
                    AddEncPlayerBorder("", glSeasonW.g_EncPlayerDetail.RowDefinitions.Count - 1, 17)
                    AddEncPlayerStatLineF("REAL", iYears, glSeasonW.g_EncPlayerDetail.RowDefinitions.Count - 1, glEncStatsP_F(.FieldStatR(0)).RealStats, False, True, True)
                End If
            End If

        End With
    End Sub

    Public Sub AddEncPlayerStatLine(ByVal Name As String, ByVal iYears As Integer, ByVal iRow As Integer, ByVal Stats() As Single, Optional ByVal bBold As Boolean = False, Optional ByVal bItalic As Boolean = False)
        Dim s As String = ""
        If bBold = True Then s = "B"
        If bItalic = True Then s = s & "I"
        AddGridTB(glSeasonW.g_EncPlayerDetail, Name, Brushes.Black, iRow, 0, "L" & s, 12)
        AddGridTB(glSeasonW.g_EncPlayerDetail, iYears, Brushes.Black, iRow, 1, "R" & s, 12)
        For i As Integer = 0 To 22
            ' An empty format pattern prints the number in general form. Slots without a case
            ' below keep that form.
            Dim sStat As String = Format(Stats(i), "")
            Select Case i
                ' Slots 13 to 16, under BA, OBP, SLG and OPS, get three decimals and no forced
                ' leading zero. For example, 0.3 prints as .300 and 1.05 as 1.050.
                Case 13 To 16
                    sStat = Format(Stats(i), "##.000")
            End Select

            AddGridTB(glSeasonW.g_EncPlayerDetail, sStat, Brushes.Black, iRow, 2 + i, "R" & s, 12)
        Next

    End Sub
    ''' <summary>
    ''' Writes one summary pitching row: stat slots 0 to 24 in columns 2 to 26. Slot 2 gets three
    ''' decimals and slots 3 and 22 to 24 get two.
    ''' </summary>
    Public Sub AddEncPlayerStatLineP(ByVal Name As String, ByVal iYears As Integer, ByVal iRow As Integer, ByVal Stats() As Single, Optional ByVal bBold As Boolean = False, Optional ByVal bItalic As Boolean = False)
        Dim s As String = ""
        If bBold = True Then s = "B"
        If bItalic = True Then s = s & "I"

        AddGridTB(glSeasonW.g_EncPlayerDetail, Name, Brushes.Black, iRow, 0, "L" & s, 12)
        AddGridTB(glSeasonW.g_EncPlayerDetail, iYears, Brushes.Black, iRow, 1, "R" & s, 12)
        For i As Integer = 0 To 24
            Dim sStat As String = Format(Stats(i), "")
            Select Case i
                Case 2
                    sStat = Format(Stats(i), "###.000")
                Case 10
                    ' Slot 10 is split into groups of three with the remainder after the point,
                    ' giving innings and outs. Example: 100 gives Int(100 / 3) = 33 and 100 - 99 =
                    ' 1, shown as 33.1.
                    Dim iSv As Integer = Int(Stats(i) / 3)
                    Dim iOuts As Integer = CInt(Stats(i) - iSv * 3)
                    sStat = Format(iSv + iOuts / 10, "###0.0")

                Case 3, 22, 23, 24
                    sStat = Format(Stats(i), "#0.00")
            End Select

            AddGridTB(glSeasonW.g_EncPlayerDetail, sStat, Brushes.Black, iRow, 2 + i, "R" & s, 12)
        Next

    End Sub
    ''' <summary>
    ''' Writes one summary fielding row: stat slots 0 to 14 in columns 2 to 16, below the Position
    ''' and Yrs columns.
    ''' </summary>
    Public Sub AddEncPlayerStatLineF(ByVal Name As String, ByVal iYears As Integer, ByVal iRow As Integer, ByVal Stats() As Single, Optional ByVal bBold As Boolean = False, Optional ByVal bItalic As Boolean = False, Optional ByVal bReal As Boolean = False)
        Dim s As String = ""
        If bBold = True Then s = "B"
        If bItalic = True Then s = s & "I"

        AddGridTB(glSeasonW.g_EncPlayerDetail, Name, Brushes.Black, iRow, 0, "L" & s, 12)
        AddGridTB(glSeasonW.g_EncPlayerDetail, iYears, Brushes.Black, iRow, 1, "R" & s, 12)
        For i As Integer = 0 To 14
            Dim sStat As String = Format(Stats(i), "")
            Select Case i
                Case 2
                    ' Slot 2 is converted like pitching innings, but the "###0" pattern drops the
                    ' fraction: 100 becomes 33.1 and prints as 33. With bReal the raw slot value
                    ' is printed unconverted.
                    Dim iSv As Integer = Int(Stats(i) / 3)
                    Dim iOuts As Integer = CInt(Stats(i) - iSv * 3)
                    sStat = Format(iSv + iOuts / 10, "###0")
                    If bReal = True Then sStat = Format(Stats(i), "####0")

                Case 9
                    ' Slot 9 gets three decimals, as for FP. Slots 10 and 11 get two, as for RF9
                    ' and RFg.
                    sStat = Format(Stats(i), "#.000")

                Case 10, 11
                    sStat = Format(Stats(i), "#0.00")
            End Select

            AddGridTB(glSeasonW.g_EncPlayerDetail, sStat, Brushes.Black, iRow, 2 + i, "R" & s, 12)
        Next

    End Sub

    ''' <summary>
    ''' Writes a year-by-year fielding row with the label indented in column 1 and the year in
    ''' column 0. iYears 0 writes "  Total", a positive value writes the year, and a negative value
    ''' leaves the year cell empty. Stats are formatted as in AddEncPlayerStatLineF.
    ''' </summary>
    Public Sub AddEncPlayerStatLineDetailF(ByVal Name As String, ByVal iYears As Integer, ByVal iRow As Integer, ByVal Stats() As Single, Optional ByVal bBold As Boolean = False, Optional ByVal bItalic As Boolean = False, Optional ByVal bReal As Boolean = False)
        Dim s As String = ""
        If bBold = True Then s = "B"
        If bItalic = True Then s = s & "I"

        AddGridTB(glSeasonW.g_EncPlayerDetail, "  " & Name, Brushes.Black, iRow, 1, "L" & s, 12)
        If iYears = 0 Then
            AddGridTB(glSeasonW.g_EncPlayerDetail, "  Total", Brushes.Black, iRow, 0, "R" & s, 12)
        ElseIf iYears > 0 Then
            AddGridTB(glSeasonW.g_EncPlayerDetail, iYears, Brushes.Black, iRow, 0, "R" & s, 12)
        End If
        For i As Integer = 0 To 14
            Dim sStat As String = Format(Stats(i), "")
            Select Case i
                Case 2
                    Dim iSv As Integer = Int(Stats(i) / 3)
                    Dim iOuts As Integer = CInt(Stats(i) - iSv * 3)
                    sStat = Format(iSv + iOuts / 10, "###0")
                    If bReal = True Then sStat = Format(Stats(i), "####0")

                Case 9
                    sStat = Format(Stats(i), "#.000")

                Case 10, 11
                    sStat = Format(Stats(i), "#0.00")
            End Select

            AddGridTB(glSeasonW.g_EncPlayerDetail, sStat, Brushes.Black, iRow, 2 + i, "R" & s, 12)
        Next

    End Sub
    ''' <summary>
    ''' Writes a year-by-year batting row with the same column 0 rule as the fielding detail row,
    ''' except that iYears 0 writes "Total" with no indent. Stat slots 0 to 22 go to columns 2 to
    ''' 24.
    ''' </summary>
    Public Sub AddEncPlayerStatLineDetail(ByVal Name As String, ByVal iYears As Integer, ByVal iRow As Integer, ByVal Stats() As Single, Optional ByVal bBold As Boolean = False, Optional ByVal bItalic As Boolean = False)
        Dim s As String = ""
        If bBold = True Then s = "B"
        If bItalic = True Then s = s & "I"

        AddGridTB(glSeasonW.g_EncPlayerDetail, "  " & Name, Brushes.Black, iRow, 1, "L" & s, 12)
        If iYears = 0 Then
            AddGridTB(glSeasonW.g_EncPlayerDetail, "Total", Brushes.Black, iRow, 0, "R" & s, 12)
        ElseIf iYears > 0 Then
            AddGridTB(glSeasonW.g_EncPlayerDetail, iYears, Brushes.Black, iRow, 0, "R" & s, 12)
        End If
        For i As Integer = 0 To 22
            Dim sStat As String = Format(Stats(i), "")
            Select Case i
                Case 13 To 16
                    sStat = Format(Stats(i), "##.000")
            End Select

            AddGridTB(glSeasonW.g_EncPlayerDetail, sStat, Brushes.Black, iRow, 2 + i, "R" & s, 12)
        Next

    End Sub
    ''' <summary>
    ''' Writes a year-by-year pitching row using the same year-cell rule and the same per-slot
    ''' formats as the summary pitching row.
    ''' </summary>
    Public Sub AddEncPlayerStatLineDetailP(ByVal Name As String, ByVal iYears As Integer, ByVal iRow As Integer, ByVal Stats() As Single, Optional ByVal bBold As Boolean = False, Optional ByVal bItalic As Boolean = False)
        Dim s As String = ""
        If bBold = True Then s = "B"
        If bItalic = True Then s = s & "I"

        AddGridTB(glSeasonW.g_EncPlayerDetail, "  " & Name, Brushes.Black, iRow, 1, "L" & s, 12)
        If iYears = 0 Then
            AddGridTB(glSeasonW.g_EncPlayerDetail, "Total", Brushes.Black, iRow, 0, "R" & s, 12)
        ElseIf iYears > 0 Then
            AddGridTB(glSeasonW.g_EncPlayerDetail, iYears, Brushes.Black, iRow, 0, "R" & s, 12)
        End If
        For i As Integer = 0 To 24
            Dim sStat As String = Format(Stats(i), "")
            Select Case i
                Case 2
                    sStat = Format(Stats(i), "###.000")
                Case 10
                    Dim iSv As Integer = Int(Stats(i) / 3)
                    Dim iOuts As Integer = CInt(Stats(i) - iSv * 3)
                    sStat = Format(iSv + iOuts / 10, "###0.0")

                Case 3, 22, 23, 24
                    sStat = Format(Stats(i), "#0.00")
            End Select

            AddGridTB(glSeasonW.g_EncPlayerDetail, sStat, Brushes.Black, iRow, 2 + i, "R" & s, 12)
        Next

    End Sub

    Public Sub AddEncPlayerStatLineSplit(ByVal Name As String, ByVal iRow As Integer, ByVal Stats() As Single, Optional ByVal bBold As Boolean = False, Optional ByVal bItalic As Boolean = False, Optional ByVal iStart As Integer = 0)
        'Used for the splits

        Dim s As String = ""
        If bBold = True Then s = "B"
        If bItalic = True Then s = s & "I"

        ' Split rows put the label in column 0 and shift each stat one column left of the detail
        ' layout, so stat slot i lands in column 1 + i.
        AddGridTB(glSeasonW.g_EncPlayerDetail, "  " & Name, Brushes.Black, iRow, 0, "L" & s, 12, 1, 1)
        ' Slots below iStart are never written, so their cells stay empty.
        For i As Integer = iStart To 22
            Dim sStat As String = Format(Stats(i), "")
            Select Case i
                Case 13 To 16
                    sStat = Format(Stats(i), "##.000")
            End Select

            AddGridTB(glSeasonW.g_EncPlayerDetail, sStat, Brushes.Black, iRow, 1 + i, "R" & s, 12, 1, 1)
        Next
        ' Each split row adds its own separator border over 24 columns, so callers do not add one.
        AddEncPlayerBorder("", iRow, 24)

    End Sub
    ''' <summary>
    ''' Writes a pitching split row with stat slots 0 to 24 in columns 1 to 25, formatted as in the
    ''' other pitching rows.
    ''' </summary>
    Public Sub AddEncPlayerStatLineSplitP(ByVal Name As String, ByVal iRow As Integer, ByVal Stats() As Single, Optional ByVal bBold As Boolean = False, Optional ByVal bItalic As Boolean = False, Optional ByVal iStart As Integer = 0, Optional ByVal bTrueSplit As Boolean = False)
        'Used for the splits
        'Always Pitch

        Dim s As String = ""
        If bBold = True Then s = "B"
        If bItalic = True Then s = s & "I"

        AddGridTB(glSeasonW.g_EncPlayerDetail, "  " & Name, Brushes.Black, iRow, 0, "L" & s, 12, 1, 1)
        For i As Integer = 0 To 24
            Dim bOK As Boolean = True
            ' With bTrueSplit, slots 0 to 2 and 4 to 9 are not written, leaving ERA and slot 10
            ' onward.
            If bTrueSplit = True Then
                Select Case i
                    Case 0 To 2, 4 To 9
                        bOK = False
                End Select
            End If
            If bOK = True Then
                Dim sStat As String = Format(Stats(i), "")
                Select Case i
                    Case 2
                        sStat = Format(Stats(i), "###.000")
                    Case 10
                        Dim iSv As Integer = Int(Stats(i) / 3)
                        Dim iOuts As Integer = CInt(Stats(i) - iSv * 3)
                        sStat = Format(iSv + iOuts / 10, "###0.0")

                    Case 3, 22, 23, 24
                        sStat = Format(Stats(i), "#0.00")
                End Select

                AddGridTB(glSeasonW.g_EncPlayerDetail, sStat, Brushes.Black, iRow, 1 + i, "R" & s, 12, 1, 1)
            End If

            AddEncPlayerBorder("", iRow, 26)
        Next

    End Sub
    Public Sub AddEncPlayerBatHeaderDetail(ByVal iRow As Integer)
        ' Header cell i goes to column i: Year in column 0, an empty name in column 1 that shares
        ' its cell with "  Team", and 23 stat names in columns 2 to 24. These match the slot
        ' positions written by AddEncPlayerStatLineDetail.
        Dim sBat() As String = Split("Year**G*PA*AB*R*H*2B*3B*HR*RBI*SB*CS*BB*SO*BA*OBP*SLG*OPS*TB*GDP*HBP*SH*SF*IBB", "*", -1)

        AddGridTB(glSeasonW.g_EncPlayerDetail, "  Team", Brushes.Black, iRow, 1, "LB", 12, 1, 1)
        For i As Integer = 0 To UBound(sBat)
            AddGridTB(glSeasonW.g_EncPlayerDetail, sBat(i), Brushes.Black, iRow, i, "RB", 12, 1, 1)
        Next
    End Sub
    Public Sub AddEncPlayerPitchHeaderDetail(ByVal iRow As Integer)

        ' Year, a blank column and 25 pitching names, for 27 columns. This matches the border span
        ' of 27 on the pitching page.
        Dim sPit() As String = Split("Year**W*L*W-L%*ERA*G*GS*GF*CG*SHO*SV*IP*H*R*ER*HR*BB*IBB*SO*HBP*BK*WP*BF*WHIP*K/BB*K/9", "*", -1)

        AddGridTB(glSeasonW.g_EncPlayerDetail, "  Team", Brushes.Black, iRow, 1, "LB", 12, 1, 1)
        For i As Integer = 0 To UBound(sPit)
            AddGridTB(glSeasonW.g_EncPlayerDetail, sPit(i), Brushes.Black, iRow, i, "RB", 12, 1, 1)
        Next
    End Sub
    Public Sub AddEncPlayerPitchHeaderSplit(ByVal iRow As Integer)

        ' SPLIT in column 0 and 25 names in columns 1 to 25, matching column 1 + i in
        ' AddEncPlayerStatLineSplitP.
        Dim sPit() As String = Split("W*L*W-L%*ERA*G*GS*GF*CG*SHO*SV*IP*H*R*ER*HR*BB*IBB*SO*HBP*BK*WP*BF*WHIP*K/BB*K/9", "*", -1)

        AddGridTB(glSeasonW.g_EncPlayerDetail, "  SPLIT", Brushes.Black, iRow, 0, "LB", 12, 1, 1)

        For i As Integer = 0 To UBound(sPit)
            AddGridTB(glSeasonW.g_EncPlayerDetail, sPit(i), Brushes.Black, iRow, i + 1, "RB", 12, 1, 1)
        Next
    End Sub
    Public Sub AddEncPlayerBatHeaderSplit(ByVal iRow As Integer)

        ' SPLIT in column 0 and 23 names in columns 1 to 23, matching column 1 + i in
        ' AddEncPlayerStatLineSplit.
        Dim sBat() As String = Split("G*PA*AB*R*H*2B*3B*HR*RBI*SB*CS*BB*SO*BA*OBP*SLG*OPS*TB*GDP*HBP*SH*SF*IBB", "*", -1)

        AddGridTB(glSeasonW.g_EncPlayerDetail, "  SPLIT", Brushes.Black, iRow, 0, "LB", 12, 1, 1)
        For i As Integer = 0 To UBound(sBat)
            AddGridTB(glSeasonW.g_EncPlayerDetail, sBat(i), Brushes.Black, iRow, i + 1, "RB", 12, 1, 1)
        Next
    End Sub
    Public Sub AddEncPlayerBatHeader(ByVal iRow As Integer)
        ' Franchise in column 0, then Yrs and 23 stat names in columns 1 to 24. Yrs sits over the
        ' year count that AddEncPlayerStatLine writes in column 1.
        Dim sBat() As String = Split("Yrs*G*PA*AB*R*H*2B*3B*HR*RBI*SB*CS*BB*SO*BA*OBP*SLG*OPS*TB*GDP*HBP*SH*SF*IBB", "*", -1)

        AddGridTB(glSeasonW.g_EncPlayerDetail, "Franchise", Brushes.Black, iRow, 0, "LB", 12, 1, 1)
        For i As Integer = 0 To UBound(sBat)
            AddGridTB(glSeasonW.g_EncPlayerDetail, sBat(i), Brushes.Black, iRow, i + 1, "RB", 12, 1, 1)
        Next
    End Sub

    Public Sub AddEncPlayerFieldHeaderDetail(ByVal iRow As Integer, ByVal iPos As Integer)
        ' Position names are indexed iPos - 1, so iPos must be between 1 and 9.
        Dim sPos As String() = Split("Pitcher*Catcher*1st Base*2nd Base*3rd Base*Shortstop*Left Field*Center Field*Right Field", "*")
        Dim sFa() As String = Split("Year**G*GS*INN*PO*A*E*TC*DP*PB*FP*RF9*RFg*SB*CS*PKO", "*", -1)
        AddGridTB(glSeasonW.g_EncPlayerDetail, "  " & sPos(iPos - 1), Brushes.Black, iRow, 1, "LB", 12, 1, 2)
        For i As Integer = 0 To UBound(sFa)
            AddGridTB(glSeasonW.g_EncPlayerDetail, sFa(i), Brushes.Black, iRow, i, "RB", 12, 1, 1)
        Next
    End Sub
    Public Sub AddEncPlayerFieldHeader(ByVal iRow As Integer)
        ' Position in column 0, then Yrs and 15 fielding names, for 17 columns, matching the
        ' fielding border span.
        Dim sFa() As String = Split("Yrs*G*GS*INN*PO*A*E*TC*DP*PB*FP*RF9*RFg*SB*CS*PKO", "*", -1)

        AddGridTB(glSeasonW.g_EncPlayerDetail, "Position", Brushes.Black, iRow, 0, "LB", 12, 1, 1)
        For i As Integer = 0 To UBound(sFa)
            AddGridTB(glSeasonW.g_EncPlayerDetail, sFa(i), Brushes.Black, iRow, i + 1, "RB", 12, 1, 1)
        Next
    End Sub
    Public Sub AddEncPlayerPitchHeader(ByVal iRow As Integer)

        ' Franchise, Yrs and 25 pitching names, for 27 columns.
        Dim sPit() As String = Split("Yrs*W*L*W-L%*ERA*G*GS*GF*CG*SHO*SV*IP*H*R*ER*HR*BB*IBB*SO*HBP*BK*WP*BF*WHIP*K/BB*K/9", "*", -1)

        AddGridTB(glSeasonW.g_EncPlayerDetail, "Franchise", Brushes.Black, iRow, 0, "LB", 12, 1, 1)
        For i As Integer = 0 To UBound(sPit)
            AddGridTB(glSeasonW.g_EncPlayerDetail, sPit(i), Brushes.Black, iRow, i + 1, "RB", 12, 1, 1)
        Next
    End Sub

    ''' <summary>
    ''' Adds a band over the first iColSpan columns of a row, plus a centred bold text block. The
    ''' spans are 25 for batting, 27 for pitching, 17 for fielding, and 24 and 26 for the split
    ''' pages, which equals each page's header cell count. A title gives a band filled with the
    ''' franchise colour at 10% opacity. An empty title gives a transparent band with a 0.5 bottom
    ''' line in that colour, used as a row separator.
    ''' </summary>
    Public Sub AddEncPlayerBorder(ByVal sTitle As String, ByVal iRow As Integer, ByVal iColSpan As Integer)
        Dim aBorder As New Border
        Grid.SetRow(aBorder, iRow)
        Grid.SetColumnSpan(aBorder, iColSpan)
        glSeasonW.g_EncPlayerDetail.Children.Add(aBorder)
        If sTitle <> "" Then
            ' fRGBBrush creates a new brush on every call, so setting Opacity here affects only
            ' this band.
            aBorder.Background = fRGBBrush(mFranchiseColor)
            aBorder.Background.Opacity = 0.1
        Else
            aBorder.Background = New SolidColorBrush(Colors.Transparent)
            aBorder.Background.Opacity = 0.1
            aBorder.BorderThickness = New Thickness(0, 0, 0, 0.5)
            aBorder.BorderBrush = fRGBBrush(mFranchiseColor)
        End If

        Dim myTextBlock As New TextBlock
        myTextBlock.Foreground = Brushes.Black
        myTextBlock.Background = Brushes.Transparent
        myTextBlock.FontSize = GetFontSize(12)
        myTextBlock.Text = sTitle
        myTextBlock.TextWrapping = TextWrapping.NoWrap
        myTextBlock.TextTrimming = TextTrimming.None
        myTextBlock.VerticalAlignment = VerticalAlignment.Center
        myTextBlock.FontFamily = New FontFamily(New Uri("pack://application:,,,/Fonts/"), "./#Swis721 Cn BT")
        SetFF(myTextBlock, 12)
        myTextBlock.TextAlignment = TextAlignment.Center
        myTextBlock.FontWeight = FontWeights.Bold
        myTextBlock.Margin = New Thickness(GetThickness(2))
        Grid.SetRow(myTextBlock, iRow)
        ' The text spans 99 columns, so the title centres across however many columns the page
        ' uses.
        Grid.SetColumnSpan(myTextBlock, 99)
        glSeasonW.g_EncPlayerDetail.Children.Add(myTextBlock)
    End Sub
    ''' <summary>
    ''' Returns the franchises the player played for as a colon-separated list of franchise indexes,
    ''' heaviest first, for example "12:5". Each franchise's weight is batting stat slot 1 plus
    ''' pitching stat slot 11, summed over the player's career team records (YearID 0) in the
    ''' current mode. If no franchise gets a positive weight, the franchise of the last matching
    ''' batting record is used, then the pitching one. If neither exists the result is an empty
    ''' string.
    ''' </summary>
    Public Function fGetBestFranchise(ByVal UID As Integer) As String
        'If data from Stats Data - get from there
        'Else - just get the first franchise

        Dim sRet As String = ""
        ' iFR is indexed by FranchiseID, so every franchise ID in these records must be below
        ' glEncFranchise.Count.
        Dim iFR(glEncFranchise.Count - 1) As Integer

        With glEncUID(UID)
            For i As Integer = 0 To .TeamStatBNew.Count - 1
                With .TeamStatBNew(i)
                    If .YearID = 0 And .bPlayoff = glEncyclopedia.Playoff Then
                        iFR(glEncUID(UID).TeamStatBNew(i).FranchiseID) = iFR(glEncUID(UID).TeamStatBNew(i).FranchiseID) + glEncStatsPT_B(.StatID).ReplayStats(1)
                    End If
                End With
            Next
            For i As Integer = 0 To .TeamStatPNew.Count - 1
                With .TeamStatPNew(i)
                    If .YearID = 0 And .bPlayoff = glEncyclopedia.Playoff Then
                        iFR(glEncUID(UID).TeamStatPNew(i).FranchiseID) = iFR(glEncUID(UID).TeamStatPNew(i).FranchiseID) + glEncStatsPT_P(.StatID).ReplayStats(11)
                    End If
                End With
            Next
        End With

        'Now sort
        Dim iSort(glEncFranchise.Count - 1) As Object
        ' Only indexes from 1 up take part in the order. The sort and the output loop both start
        ' at 1, so franchise 0 is never listed from the weights.
        For i As Integer = 1 To glEncFranchise.Count - 1
            iSort(i) = i
        Next

        Dim bFound As Boolean
        Do
            bFound = True
            ' Bubble sort, descending by weight, swapping only on strictly less, so equal weights
            ' keep ascending index order.
            For i As Integer = 1 To glEncFranchise.Count - 2
                If iFR(iSort(i)) < iFR(CInt(iSort(i + 1))) Then
                    bFound = False
                    Dim x As Integer = CInt(iSort(i))
                    iSort(i) = iSort(i + 1)
                    iSort(i + 1) = x
                End If
            Next
        Loop Until bFound = True

        ' Franchises with zero weight are dropped, and each kept index is followed by a colon.
        For i As Integer = 1 To glEncFranchise.Count - 1
            If iFR(CInt(iSort(i))) > 0 Then
                sRet = sRet & iSort(i) & ":"
            End If
        Next

        'Now was nothing from the stats data then get the first we can find
        If sRet = "" Then
            With glEncUID(UID)
                ' There is no Exit For, so the last matching batting record decides the fallback
                ' franchise.
                For i As Integer = 0 To .TeamStatBNew.Count - 1
                    With .TeamStatBNew(i)
                        If .YearID = 0 And .bPlayoff = glEncyclopedia.Playoff Then
                            sRet = Format(glEncUID(UID).TeamStatBNew(i).FranchiseID, "") & ":"
                        End If
                    End With
                Next
            End With
        End If
        If sRet = "" Then
            With glEncUID(UID)
                For i As Integer = 0 To .TeamStatPNew.Count - 1
                    With .TeamStatPNew(i)
                        If .YearID = 0 And .bPlayoff = glEncyclopedia.Playoff Then
                            sRet = Format(glEncUID(UID).TeamStatPNew(i).FranchiseID, "") & ":"
                        End If
                    End With
                Next
            End With
        End If

        ' Removes the trailing colon, so "12:5:" becomes "12:5".
        If sRet <> "" Then sRet = Left(sRet, Len(sRet) - 1)

        Return sRet
    End Function
    ''' <summary>
    ''' Builds a solid brush from a packed colour value, taking its red, green and blue parts
    ''' through fRGB_R, fRGB_G and fRGB_B.
    ''' </summary>
    Public Function fRGBBrush(ByVal iLong As Long) As Brush
        Return New SolidColorBrush(Color.FromRgb(fRGB_R(iLong), fRGB_G(iLong), fRGB_B(iLong)))

    End Function
    ''' <summary>
    ''' Rebuilds the header inside bdr_EncPlayersDetail. Row 0 holds the name and career span, row 1
    ''' the positions, rows 2 to 4 bats/throws, size and birth, and row 5 the awards. Column 0 holds
    ''' the photo, column 2 the page tabs and column 3 the franchise logos.
    ''' </summary>
    Public Sub AddPlayerHeader()
        Dim i As Integer
        With glEncUID(glEncData.PlayerID)
            glSeasonW.bdr_EncPlayersDetail.BorderThickness = New Thickness(GetThickness(3))
            ' sFR(0) is the main franchise. If fGetBestFranchise returns an empty string, Split
            ' gives one empty entry and Val turns it into 0, so franchise 0 supplies the colour.
            Dim sFR() As String = Split(fGetBestFranchise(glEncData.PlayerID), ":")
            glSeasonW.bdr_EncPlayersDetail.BorderBrush = fRGBBrush(glEncFranchise(Val(sFR(0))).BColour)
            ' Stored for AddEncPlayerBorder, which every stat page calls after this header is
            ' built.
            mFranchiseColor = glEncFranchise(Val(sFR(0))).BColour
            glSeasonW.bdr_EncPlayersDetail.Background = Brushes.White
            glSeasonW.bdr_EncPlayersDetail.Margin = New Thickness(GetThickness(8))
            ' A new grid replaces the border's previous child on every call, so no element from
            ' the previous player or page remains.
            Dim aGrid As New Grid
            glSeasonW.bdr_EncPlayersDetail.Child = aGrid
            glSeasonW.bdr_EncPlayersDetail.HorizontalAlignment = HorizontalAlignment.Stretch
            glSeasonW.bdr_EncPlayersDetail.VerticalAlignment = VerticalAlignment.Top
            SetGridE(aGrid, 6, 5, 0, "1243", False)
            aGrid.VerticalAlignment = VerticalAlignment.Top

            Dim sText As String = " " & Trim(glEncUID(glEncData.PlayerID).cName)
            sText = sText & " " & glEncUID(glEncData.PlayerID).sName
            ' The career span shows the start year and, when different, the last two digits of the
            ' end year. For example, 1985 and 1992 give "(1985-92)".
            sText = sText & " (" & glEncUID(glEncData.PlayerID).StartY
            If glEncUID(glEncData.PlayerID).StartY <> glEncUID(glEncData.PlayerID).EndYear Then
                sText = sText & "-" & Right(CStr(glEncUID(glEncData.PlayerID).EndYear), 2)
            End If

            'Get Position(s)
            Dim iSort(9) As Integer
            ' Positions 1 to 9 are bubble sorted, largest first, by fielding slot 2 of each career
            ' position record. That is the slot the fielding rows format as innings.
            For i = 1 To 9
                iSort(i) = i
            Next

            Dim bFound As Boolean = False
            Do
                bFound = True
                For i = 1 To 8
                    ' Both values are first read from playoff records and then replaced by regular
                    ' ones outside playoff mode, so the comparison always follows the current
                    ' mode.
                    Dim iF1 As Integer = CInt(glEncStatsP_F(glEncUID(glEncData.PlayerID).FieldStatP(iSort(i))).ReplayStats(2))
                    Dim iF2 As Integer = CInt(glEncStatsP_F(glEncUID(glEncData.PlayerID).FieldStatP(iSort(i + 1))).ReplayStats(2))
                    If glEncyclopedia.Playoff = False Then
                        iF1 = CInt(glEncStatsP_F(glEncUID(glEncData.PlayerID).FieldStatR(iSort(i))).ReplayStats(2))
                        iF2 = CInt(glEncStatsP_F(glEncUID(glEncData.PlayerID).FieldStatR(iSort(i + 1))).ReplayStats(2))
                    End If
                    If iF1 < iF2 Then
                        Dim iT As Integer = iSort(i)
                        iSort(i) = iSort(i + 1)
                        iSort(i + 1) = iT
                        bFound = False
                    End If
                Next i
            Loop Until bFound = True

            Dim sPo As String = ""

            For i = 1 To 9
                Dim iP As Integer = CInt(glEncStatsP_F(glEncUID(glEncData.PlayerID).FieldStatP(iSort(i))).ReplayStats(2))
                If glEncyclopedia.Playoff = False Then
                    iP = CInt(glEncStatsP_F(glEncUID(glEncData.PlayerID).FieldStatR(iSort(i))).ReplayStats(2))
                End If
                ' Positions with a zero value are skipped. The first listed position is spelled
                ' out, and later ones use two-letter codes cut from the packed string. For
                ' example, position 3 starts at character 1 + 2 * 2 = 5 and gives "1B", and
                ' position 1 gives "P" after trimming.
                If iP > 0 Then
                    If sPo <> "" Then sPo = sPo & ", "
                    Dim sPN As String() = Split("*PITCHER*CATCHER*1ST BASE*2ND BASE*3RD BASE*SHORTSTOP*LEFT FIELD*CENTER FIELD*RIGHT FIELD", "*")
                    If i = 1 Then
                        sPo = sPo & sPN(iSort(i))
                    Else
                        sPo = sPo & Trim(Mid("P C 1B2B3BSSLFCFRF", 1 + ((iSort(i) - 1) * 2), 2))
                    End If
                End If
            Next

            AddGridTBNew(aGrid, " " & sPo, Brushes.Black, 1, 1, "LB", 16, 1, 1)

            aGrid.Margin = New Thickness(GetThickness(2))
            ' In test mode the player's UID is appended inside the parentheses.
            If glData.Test = True Then sText = sText & " " & glEncUID(glEncData.PlayerID).UID & " "
            AddGridTBNew(aGrid, sText & ")", Brushes.Black, 0, 1, "LBF", 16, 1, 99)

            'Get Bio info
            Dim cBio As New c_Bio
            ' A UID longer than nine characters loses its last three characters before the bio
            ' lookup and uses the RAFT bio file. Other UIDs look up the bio file for BioYear.
            If Len(glEncUID(glEncData.PlayerID).UID) > 9 Then
                cBio = GetEncBio(Left(glEncUID(glEncData.PlayerID).UID, Len(glEncUID(glEncData.PlayerID).UID) - 3), .BioYear, True)
            Else
                cBio = GetEncBio(glEncUID(glEncData.PlayerID).UID, .BioYear, False)
            End If

            'Get Bats/Throws and more
            sText = "  Bats: " & cBio.p_Bats & "    Throws: " & cBio.p_Throws
            AddGridTBNew(aGrid, sText, Brushes.Black, 2, 1, "L", 14, 1, 99)

            sText = ""
            ' Height is split into feet and inches. For example, 74 gives Int(74 / 12) = 6 and 74
            ' - 72 = 2, shown as 6'2.
            If cBio.p_Height > 0 Then sText = "  " & Format(Int(cBio.p_Height / 12), "") & "'" & Format(cBio.p_Height - (Int(cBio.p_Height / 12) * 12), "") & "    "
            If cBio.p_Weight > 0 Then sText = sText & Format(cBio.p_Weight, "") & "lb"
            AddGridTBNew(aGrid, sText, Brushes.Black, 3, 1, "L", 14, 1, 99)

            sText = ""
            ' The birth date appears only when b_Day is positive. City and state (for USA) or city
            ' and country are appended in every case.
            If cBio.b_Day > 0 Then sText = "  Born: " & Format(cBio.b_Month, "") & "-" & Format(cBio.b_Day, "") & "-" & Format(cBio.b_Year, "")
            If Trim(cBio.b_Country) = "USA" Then
                sText = sText & ",  " & Trim(cBio.b_City) & ", " & Trim(cBio.b_State)
            Else
                sText = sText & ",  " & Trim(cBio.b_City) & ", " & Trim(cBio.b_Country)
            End If
            AddGridTBNew(aGrid, sText, Brushes.Black, 4, 1, "L", 14, 1, 99)

            sText = ""
            ' sAwards holds one comma-separated year list per award type 0 to 19. Awards are
            ' sorted by year first, so each list ascends: type 1 won in 1994 and 1990 gives "1990,
            ' 1994".
            Dim sAwards(19) As String
            Dim iSort2(.Awards.Count - 1) As Integer
            For i = 0 To .Awards.Count - 1
                iSort2(i) = i
            Next

            Do
                bFound = True
                For i = 0 To .Awards.Count - 2
                    If .Awards(iSort2(i)).Year > .Awards(iSort2(i + 1)).Year Then
                        Dim iTmp As Integer = iSort2(i)
                        iSort2(i) = iSort2(i + 1)
                        iSort2(i + 1) = iTmp
                        bFound = False
                    End If
                Next
            Loop Until bFound = True

            'get all the years he won the award
            For i = 0 To .Awards.Count - 1
                If sAwards(.Awards(iSort2(i)).Type) <> "" Then sAwards(.Awards(iSort2(i)).Type) = sAwards(.Awards(iSort2(i)).Type) & ", "
                sAwards(.Awards(iSort2(i)).Type) = sAwards(.Awards(iSort2(i)).Type) & CStr(.Awards(iSort2(i)).Year)

            Next
            sText = ""
            ' Types 1 to 19 are printed with the label sA(i - 1), in type order, each followed by
            ' its year list.
            For i = 1 To 19
                If sAwards(i) <> "" Then
                    If sText <> "" Then sText = sText & ", "
                    Dim sA As String() = Split("MVP-Batting*MVP-Pitching*Triple Crown-Batting*Triple Crown-Pitching*" _
                                             & "Golden Glove-P*Golden Glove-C*Golden Glove-1B*Golden Glove-2B*Golden Glove-3B*Golden Glove-SS*Golden Glove-LF*Golden Glove-CF*Golden Glove-RF*" _
                                             & "Leader-BA*Leader-HR*Leader-RBI*Leader-Wins*Leader-Strikeouts*Leader-ERA", "*")
                    sText = sText & sA(i - 1) & " " & sAwards(i)
                End If
            Next
            'Final
            AddGridTBNew(aGrid, "  " & sText, Brushes.Black, 5, 1, "L", 14, 1, 99)

            Dim sPic As String = ""
            Dim [iF] As Integer = 0

            Dim sBEnc As String = ""
            ' The photo comes from the first season row, in stored order, whose team belongs to
            ' the main franchise in the current mode. That row supplies PicTeam and the year, and
            ' a UID longer than nine characters is passed as the RAFT case.
            For i = 0 To .YearStatBNew.Count - 1
                With .YearStatBNew(i)
                    If .YearID > 0 And .bPlayoff = glEncyclopedia.Playoff Then
                        If glEncTeams(.TeamID).Franchise = Val(sFR(0)) Then
                            sPic = glEncStatsPY_B(CInt(.StatID)).PicTeam
                            [iF] = CInt(.YearID)
                            Dim bRaft As Boolean = Len(glEncUID(glEncData.PlayerID).UID) > 9
                            sBEnc = fGetEncPPic(glEncUID(glEncData.PlayerID).cName & "_" & glEncUID(glEncData.PlayerID).sName, sPic, [iF], bRaft)
                            Exit For
                        End If
                    End If
                End With
            Next
            If sBEnc <> "" Then
                Try

                    Dim wd As Object
                    Dim ht As Object
                    ' The file is opened once with DelayCreation just to read its pixel size. The
                    ' displayed image is loaded separately from the path.
                    Using theApp As New FileStream(sBEnc, FileMode.Open, FileAccess.Read, FileShare.Read)
                        Dim img As BitmapFrame = BitmapFrame.Create(theApp, BitmapCreateOptions.DelayCreation, BitmapCacheOption.None)
                        wd = img.PixelWidth
                        ht = img.PixelHeight
                    End Using

                    Dim myImage As New Controls.Image
                    With myImage
                        Dim aImage As BitmapImage
                        aImage = New BitmapImage(New Uri(sBEnc))
                        .Source = aImage
                        .Height = glSeasonW.ActualHeight / 10

                        ' Height is a tenth of the window and width keeps the picture's aspect
                        ' ratio. For example, a 1000-pixel window and a 300 by 400 picture give
                        ' 100 high by 75 wide.
                        .Width = (.Height / ht) * wd
                    End With
                    Grid.SetRowSpan(myImage, 99)
                    myImage.Margin = New Thickness(GetThickness(2))

                    ' Column 0 fits the photo plus three margins. Column 1 takes the rest of a
                    ' third of the window width, less the header border and the photo.
                    aGrid.ColumnDefinitions(0).Width = New GridLength((myImage.Width) + (GetThickness(2) * 3))
                    aGrid.ColumnDefinitions(1).Width = New GridLength((glSeasonW.ActualWidth / 3) - (GetThickness(3) * 2) - (myImage.Width) - (GetThickness(2) * 3))
                    myImage.HorizontalAlignment = HorizontalAlignment.Center
                    myImage.VerticalAlignment = VerticalAlignment.Center
                    aGrid.Children.Add(myImage)

                Catch ex As Exception
                    ' A picture that fails to load shows a message, and the header is completed
                    ' without the photo.
                    MsgBox("Picture file error: " & sBEnc)
                End Try

            End If

            'Franchise logos
            Dim aLogos As New StackPanel
            Grid.SetRowSpan(aLogos, 5)
            Grid.SetColumn(aLogos, 3)
            aLogos.Orientation = Orientation.Horizontal
            aLogos.HorizontalAlignment = HorizontalAlignment.Right
            aLogos.VerticalAlignment = VerticalAlignment.Top
            aGrid.Children.Add(aLogos)
            ' One logo per franchise in sFR order. The main franchise's logo is a tenth of the
            ' window high and the others a twentieth.
            For i = 0 To UBound(sFR)
                Dim sLogo As String = fGetFranchiseLogo(glEncFranchise(Val(sFR(i))).LogoTeam, 0)
                If sLogo <> "" Then
                    Try
                        sBEnc = glUserPath & "pictures\logos\" & sLogo
                        Dim wd As Object
                        Dim ht As Object
                        Using theApp As New FileStream(sBEnc, FileMode.Open, FileAccess.Read, FileShare.Read)
                            Dim img As BitmapFrame = BitmapFrame.Create(theApp, BitmapCreateOptions.DelayCreation, BitmapCacheOption.None)
                            wd = img.PixelWidth
                            ht = img.PixelHeight
                        End Using

                        Dim myLogo As New Controls.Image
                        With myLogo
                            Dim aImage As BitmapImage
                            aImage = New BitmapImage(New Uri(sBEnc))
                            .Source = aImage
                            .Height = glSeasonW.ActualHeight / 10
                            If i > 0 Then .Height = glSeasonW.ActualHeight / 20
                            .Width = (.Height / ht) * wd
                            .Margin = New Thickness(GetThickness(2))
                            .HorizontalAlignment = HorizontalAlignment.Center
                            .VerticalAlignment = VerticalAlignment.Center
                            aLogos.Children.Add(myLogo)
                        End With

                    Catch ex As Exception
                        MsgBox("Picture file error: " & glUserPath & "pictures\logos\" & sLogo)
                    End Try
                End If
            Next

            ' The tab grid sits in column 2. Row 0 holds SUMMARY, and the rows below hold tabs
            ' chosen by whether the player batted, pitched or both in the current mode.
            Dim myGrid As New Grid
            aGrid.Children.Add(myGrid)
            SetGrid(myGrid, 4, 1, 0, "1")
            myGrid.HorizontalAlignment = HorizontalAlignment.Stretch
            myGrid.VerticalAlignment = VerticalAlignment.Center
            Grid.SetRowSpan(myGrid, 5)
            Grid.SetColumn(myGrid, 2)
            Dim aSP As New StackPanel
            Grid.SetRow(aSP, 0)
            aSP.Orientation = Orientation.Horizontal
            aSP.HorizontalAlignment = HorizontalAlignment.Center
            aSP.VerticalAlignment = VerticalAlignment.Bottom
            Dim mySub As New Border
            myGrid.Children.Add(aSP)
            mySub = GetModeBorder(1, Val(sFR(0)))
            aSP.Children.Add(mySub)
            aSP = New StackPanel
            Grid.SetRow(aSP, 1)
            aSP.Orientation = Orientation.Horizontal
            aSP.HorizontalAlignment = HorizontalAlignment.Center
            aSP.VerticalAlignment = VerticalAlignment.Bottom
            myGrid.Children.Add(aSP)
            Dim iBR As Integer = .BatStatR(0)
            If glEncyclopedia.Playoff = True Then iBR = .BatStatP(0)
            Dim iPR As Integer = .PitchStatR(0)
            If glEncyclopedia.Playoff = True Then iPR = .PitchStatP(0)
            ' Pitcher only, with no batting career record: PITCHING and FIELDING, then the three
            ' pitching split tabs. Batter only: BATTING and FIELDING, then the three batting split
            ' tabs. Any other case, including both indexes 0, shows all ten tabs over three rows.
            If iBR = 0 And iPR > 0 Then
                'Pitcher only
                For i = 3 To 4
                    mySub = GetModeBorder(i, Val(sFR(0)))
                    aSP.Children.Add(mySub)
                Next
                aSP = New StackPanel
                Grid.SetRow(aSP, 2)
                aSP.Orientation = Orientation.Horizontal
                aSP.HorizontalAlignment = HorizontalAlignment.Center
                aSP.VerticalAlignment = VerticalAlignment.Bottom
                myGrid.Children.Add(aSP)
                mySub = GetModeBorder(6, Val(sFR(0)))
                aSP.Children.Add(mySub)
                mySub = GetModeBorder(9, Val(sFR(0)))
                aSP.Children.Add(mySub)
                mySub = GetModeBorder(10, Val(sFR(0)))
                aSP.Children.Add(mySub)

            ElseIf iBR > 0 And iPR = 0 Then
                'Batter only (2 menus on top row)
                mySub = GetModeBorder(2, Val(sFR(0)))
                aSP.Children.Add(mySub)
                mySub = GetModeBorder(4, Val(sFR(0)))
                aSP.Children.Add(mySub)
                aSP = New StackPanel
                Grid.SetRow(aSP, 2)
                aSP.Orientation = Orientation.Horizontal
                aSP.HorizontalAlignment = HorizontalAlignment.Center
                aSP.VerticalAlignment = VerticalAlignment.Bottom
                myGrid.Children.Add(aSP)
                mySub = GetModeBorder(5, Val(sFR(0)))
                aSP.Children.Add(mySub)
                mySub = GetModeBorder(7, Val(sFR(0)))
                aSP.Children.Add(mySub)
                mySub = GetModeBorder(8, Val(sFR(0)))
                aSP.Children.Add(mySub)
            Else
                For i = 2 To 4
                    mySub = GetModeBorder(i, Val(sFR(0)))
                    aSP.Children.Add(mySub)
                Next
                aSP = New StackPanel
                Grid.SetRow(aSP, 2)
                aSP.Orientation = Orientation.Horizontal
                aSP.HorizontalAlignment = HorizontalAlignment.Center
                aSP.VerticalAlignment = VerticalAlignment.Bottom
                myGrid.Children.Add(aSP)
                For i = 5 To 6
                    mySub = GetModeBorder(i, Val(sFR(0)))
                    aSP.Children.Add(mySub)
                Next
                aSP = New StackPanel
                Grid.SetRow(aSP, 3)
                aSP.Orientation = Orientation.Horizontal
                aSP.HorizontalAlignment = HorizontalAlignment.Center
                aSP.VerticalAlignment = VerticalAlignment.Bottom
                myGrid.Children.Add(aSP)
                For i = 7 To 10
                    mySub = GetModeBorder(i, Val(sFR(0)))
                    aSP.Children.Add(mySub)
                Next

            End If
        End With
    End Sub
    ''' <summary>
    ''' Builds one page tab for page number iLoop, framed in the franchise colour. The tab for the
    ''' page now shown gets a franchise-coloured background at 10% opacity. The text block stores
    ''' iLoop in its Tag and handles MouseDown, which is how PlayerDisplay_Click learns which page
    ''' to show.
    ''' </summary>
    Public Function GetModeBorder(ByVal iLoop As Integer, ByVal iFR As Integer) As Border
        'Add Filler
        Dim myBorder As New Border
        myBorder.BorderThickness = New Thickness(GetThickness(1), GetThickness(1), GetThickness(1), GetThickness(1))
        myBorder.BorderBrush = fRGBBrush(glEncFranchise(iFR).BColour)
        myBorder.Background = New SolidColorBrush(Colors.White)
        If glEncData.PlayerDisplay = iLoop Then myBorder.Background = fRGBBrush(glEncFranchise(iFR).BColour)
        myBorder.Margin = New Thickness(GetThickness(2), GetThickness(2), GetThickness(2), GetThickness(2))
        myBorder.Background.Opacity = 0.1
        myBorder.HorizontalAlignment = HorizontalAlignment.Center
        myBorder.VerticalAlignment = VerticalAlignment.Bottom
        myBorder.Width = (glSeasonW.ActualWidth * 0.24) / 4
        ' The tab width is 24% of the window width divided by 2.75. For example, a 1000-pixel
        ' window gives about 87 pixels.
        myBorder.Width = (glSeasonW.ActualWidth * 0.24) / 2.75

        Dim myTextBlock As New TextBlock
        myBorder.Child = myTextBlock
        myTextBlock.Foreground = Brushes.Black
        myTextBlock.Background = Brushes.Transparent
        myTextBlock.FontSize = GetFontSize(12)
        Select Case iLoop
            Case 1
                myTextBlock.Text = "SUMMARY"
            Case 2
                myTextBlock.Text = "BATTING"
            Case 3
                myTextBlock.Text = "PITCHING"
            Case 4
                myTextBlock.Text = "FIELDING"
            Case 5
                myTextBlock.Text = "BAT SPLITS"
            Case 6
                myTextBlock.Text = "PITCH SPLITS"
            Case 7
                myTextBlock.Text = "BAT TEAM SPLITS"
            Case 8
                myTextBlock.Text = "BAT PARK SPLITS"
            Case 9
                myTextBlock.Text = "PITCH TEAM SPLITS"
            Case 10
                myTextBlock.Text = "PITCH PARK SPLITS"
        End Select

        myTextBlock.TextWrapping = TextWrapping.NoWrap
        myTextBlock.TextTrimming = TextTrimming.None
        myTextBlock.VerticalAlignment = VerticalAlignment.Center
        myTextBlock.Tag = iLoop
        myTextBlock.FontFamily = New FontFamily(New Uri("pack://application:,,,/Fonts/"), "./#Swis721 Cn BT")
        SetFF(myTextBlock, 12)
        myTextBlock.TextAlignment = TextAlignment.Center
        myTextBlock.FontWeight = FontWeights.Bold
        myTextBlock.Margin = New Thickness(GetThickness(2))
        AddHandler myTextBlock.MouseDown, AddressOf PlayerDisplay_Click
        myTextBlock.Cursor = System.Windows.Input.Cursors.Hand
        Return myBorder

    End Function

    ''' <summary>
    ''' Marks the click handled, reads the page number from the clicked element's Tag and redraws
    ''' with bFirst False. The split data and menu trail are left as they were, and only the header
    ''' and page body are rebuilt.
    ''' </summary>
    Public Sub PlayerDisplay_Click(sender As Object, e As System.Windows.Input.MouseButtonEventArgs)
        e.Handled = True
        glEncData.PlayerDisplay = CInt(Val(CType(sender, FrameworkElement).Tag))
        ShowPlayerDetailVeryNew(False)
    End Sub

    ''' <summary>
    ''' Loads the bio list for a year, or the RAFT list, from the program's data\bio folder and
    ''' returns the first entry whose trimmed UID equals pID. A missing file or no match returns a
    ''' new empty c_Bio, and the header then skips the parts that test for positive height, weight
    ''' or birth day.
    ''' </summary>
    Public Function GetEncBio(pID As String, Year As Integer, bRaft As Boolean) As c_Bio
        Dim cBio As New c_Bio
        Dim sPath As String = glPath & "data\bio\bio_" & Format(Year, "") & ".xml"
        If bRaft = True Then sPath = glPath & "data\bio\bio_RAFT.xml"
        If System.IO.File.Exists(sPath) = True Then
            Dim ocBio As New ObservableCollection(Of c_Bio)
            DeSerializeXml(ocBio, sPath)
            For i As Integer = 0 To ocBio.Count - 1
                If Trim(ocBio(i).UID) = pID Then
                    cBio = ocBio(i)
                    Exit For
                End If
            Next
        End If
        Return cBio
    End Function

    ''' <summary>
    ''' Looks for "&lt;FR&gt;.png" in the user's logos folder, then for the first file Dir reports
    ''' that starts with FR and ends in .png. It returns only the file name, which the caller joins
    ''' to the folder path, or an empty string when nothing matches.
    ''' </summary>
    Public Function fGetFranchiseLogo(ByVal FR As String, ByVal FRID As Integer) As String
        Dim sLongFile As String = ""
        Dim sShortFile As String = ""

        sLongFile = Dir(glUserPath & "pictures\logos\" & Trim(FR) & ".png")
        If sLongFile = "" Then
            Dim sTestfile As String = Dir(glUserPath & "pictures\logos\" & Trim(FR) & "*.png")
            If sTestfile <> "" Then
                sShortFile = sTestfile
            End If
        End If

        Dim sFile As String = ""
        If sShortFile <> "" Then
            sFile = sShortFile
        ElseIf sLongFile <> "" Then
            sFile = sLongFile
        End If

        Return sFile
    End Function

End Module
