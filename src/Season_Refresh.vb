' Rebuilds a season's results by replaying saved game files in schedule order, or pulls in new
' game files from the season's import folder. Refresh_Season stores the season options, shows a
' progress box in the season window, resets the season, replays every box score through ImportIt,
' then sets fixtures and returns to the main menu. ImportIt loads each file matching an unarchived
' schedule entry, updates pitcher rest, archives the game and adjusts rotations, then recomputes
' team streaks through SetTeamStreaks. fCanImport reports whether any import file targets an
' unarchived game. All of these work on shared global season state rather than on parameters.
Option Strict Off
Option Explicit On

Imports System.IO
Imports System.Windows.Controls
Imports System.Windows.Media
Imports System.Windows
Module Season_Refresh

    Public Sub Refresh_Season()

        ' Schedule entries start at index 1, so this needs at least two real games; the first
        ' game's date becomes both admin start dates, e.g. Month 4 and Day 5 give "4-5".
        If glScheduleDB.Count - 1 > 1 Then
            glSeasonOptions.AdminFrom = glScheduleDB(1).Month & "-" & glScheduleDB(1).Day
            glSeasonOptions.AdminProfileFrom = glScheduleDB(1).Month & "-" & glScheduleDB(1).Day
        End If

        ' The options, including the dates just set, go to LSxml with the per-year
        ' SeasonOptions.xml path before the season is reset.
        LSxml(glSeasonOptions, glUserPath & "seasons\" & Trim(glYear) & "\SeasonOptions.xml", False)

        glSeasonW.stk_options1.Children.Clear()
        glSeasonW.stk_options2.Children.Clear()
        glSeasonW.stk_options3.Children.Clear()

        glSeasonOptions.Generate = False

        Dim sLabel As String = "Refreshing Season"
        Dim gBox As Grid = AddGridStructureOption(sLabel, glSeasonW.stk_options2, glSeasonW, 0, False, False)
        AddGridRow(gBox, glSeasonW.ActualWidth / 30)

        ' ImportIt writes its progress text into this block when refreshing, so it must exist
        ' before ImportIt(True) runs.
        glData.InputTB = New Controls.TextBlock
        With glData.InputTB
            .FontSize = GetFontSize(12, False)
            .Foreground = Brushes.Black
            .TextAlignment = TextAlignment.Center
            .VerticalAlignment = VerticalAlignment.Center
            .HorizontalAlignment = HorizontalAlignment.Center
            Grid.SetRow(glData.InputTB, 1)
        End With

        gBox.Children.Add(glData.InputTB)

        glData.OnReset = False

        If glYear = "1983" And Not glSeasonOptions.Fix1983 Then

        End If
        ResetSeason(True)

        glData.Fix1983 = False

        ' Refresh mode reads from the boxscores folder and does not re-save each game.
        ImportIt(True)
        SetFixtures()
        ShowMainMenu(1)

        ' Clearing the panels again removes the progress box once the replay is done.
        glSeasonW.stk_options1.Children.Clear()
        glSeasonW.stk_options2.Children.Clear()
        glSeasonW.stk_options3.Children.Clear()

    End Sub

    Public Sub ImportIt(Optional sRefresh As Boolean = False)

        Dim gT As Integer
        Dim b As Boolean = False

        glData.Import = True
        ' If a pass changes the number of schedule entries, the whole pass runs again so that new
        ' entries are also visited.
        Do
            gT = glScheduleDB.Count - 1
            For g = 1 To glScheduleDB.Count - 1

                If Not glScheduleDB(g).Archived Then
                    Dim dir As String = "boxscores"
                    If Not sRefresh Then dir = "import"
                    Dim dirstr As String = glUserPath & "Seasons\" & glYear & "\" & dir
                    Dim dirinfo As New System.IO.DirectoryInfo(dirstr)
                    Dim fileinfo As System.IO.FileInfo()
                    If dirinfo.Exists Then
                        ' Files are matched by year plus the game index padded to four digits,
                        ' e.g. year "1983" and game 7 give "19830007*.*"; every matching file is
                        ' processed.
                        Dim iicount As Integer = dirinfo.GetFiles(glYear & Right("0000" & Format(g), 4) & "*.*").Length
                        If iicount > 0 Then
                            fileinfo = dirinfo.GetFiles(glYear & Right("0000" & Format(g), 4) & "*.*")
                            For Each finfo As System.IO.FileInfo In fileinfo
                                ClearGameForStart(False, 0)
                                glData.RTSGame = 0
                                If sRefresh Then
                                    glData.InputTB.TextWrapping = TextWrapping.Wrap
                                    glData.InputTB.Text = "Importing " & finfo.FullName
                                    DoEvents()
                                End If
                                Load_GA_New(finfo.FullName, 0)
                                b = True
                                For t = 0 To 1
                                    For ig = 1 To glGA(0).Team(t).PitchStats.Count - 1
                                        ' The first pitcher in each team's list goes through
                                        ' SetRest, and every later one through SetRelRest, which
                                        ' also takes the team side.
                                        If ig = 1 Then SetRest(glPitchersDB(glGA(0).Team(t).PitchRosterID(glGA(0).Team(t).PitchStats(ig).ID)).ID, glGA(0).Team(t).PitchStats(ig).IP(0)) Else SetRelRest(glPitchersDB(glGA(0).Team(t).PitchRosterID(glGA(0).Team(t).PitchStats(ig).ID)).ID, glGA(0).Team(t).PitchStats(ig).IP(0), t)
                                    Next
                                Next t

                                ' The result of archiving decides whether rest is recalculated
                                ' after the day check.
                                Dim tt As Boolean = fArchiveGame(sRefresh)

                                ' Only games from the import folder are written back out.
                                If Not sRefresh Then Save_GA_New(False)
                                If Not glMiscDB.Playoff Then CheckDayOver()
                                If tt Then ReDoRest()

                                ' With RealLU at 0, both sides' rotations are reset after every
                                ' game.
                                If glSeasonOptions.RealLU = 0 Then
                                    SetRotations(0)
                                    SetRotations(1)
                                End If

                                ForFeitGame(g)

                            Next
                        End If
                    End If
                End If

            Next g

        Loop Until gT = glScheduleDB.Count - 1

        glData.Import = False

        ' Streaks are recomputed once, only if at least one file was loaded and only outside the
        ' playoffs.
        If b Then
            If Not glMiscDB.Playoff Then
                SetTeamStreaks()
            End If
        End If

    End Sub

    Public Function fCanImport() As Boolean

        Dim dirstr As String = glUserPath & "Seasons\" & glYear & "\import"
        Dim dirinfo As New System.IO.DirectoryInfo(dirstr)
        Dim fileinfo As System.IO.FileInfo()
        If dirinfo.Exists Then
            Dim iicount As Integer = dirinfo.GetFiles("*.*").Length
            If iicount > 0 Then
                fileinfo = dirinfo.GetFiles(glYear & "*.*")
                Dim i As Integer
                For Each finfo As System.IO.FileInfo In fileinfo
                    ' The four characters after the year give the game index, e.g. "19830042.xml"
                    ' with year "1983" gives 42.
                    i = Val(Mid(finfo.Name, 1 + Len(glYear), 4))
                    If Not glScheduleDB(i).Archived Then
                        Return True
                    End If
                Next
            End If
        End If

        Return False

    End Function

    Public Sub SetTeamStreaks()

        Dim t As Integer
        Dim tt As Integer
        Dim g As Integer

        Dim Winner(1) As Integer
        Dim Score(1) As Integer

        ' Streaks and last-ten strings are rebuilt from scratch: ten spaces and a streak of zero.
        For t = 1 To glTeamsDB.Count - 1
            glStandingsDB(t).L10 = "          "
            glStandingsDB(t).streak = 0
        Next

        For g = 1 To glScheduleDB.Count - 1
            If glScheduleDB(g).Archived Then
                Score(0) = glScheduleDB(g).Score(0, 0)
                Score(1) = glScheduleDB(g).Score(0, 1)
                Winner(0) = glScheduleDB(g).Team(0)
                Winner(1) = glScheduleDB(g).Team(1)
                tt = 0
                ' tt is 1 when side 0 scored more, 2 when side 1 scored more, and 0 on a tie.
                If Score(0) < Score(1) Then tt = 2 Else If Score(0) > Score(1) Then tt = 1
                For t = 0 To 1
                    ' Streaks are positive for wins and negative for losses, so a win after -3
                    ' restarts at 1.
                    If t + 1 = tt Then
                        If glStandingsDB(Winner(t)).streak > 0 Then
                            glStandingsDB(Winner(t)).streak = glStandingsDB(Winner(t)).streak + 1
                        Else
                            glStandingsDB(Winner(t)).streak = 1
                        End If
                        ' The string shifts right by one, dropping its oldest result, and the
                        ' newest goes in front, e.g. "01" plus a win gives "101".
                        glStandingsDB(Winner(t)).L10 = " " & Left(glStandingsDB(Winner(t)).L10, 9)
                        Mid(glStandingsDB(Winner(t)).L10, 1, 1) = "1"
                    ElseIf tt Then
                        If glStandingsDB(Winner(t)).streak < 0 Then
                            glStandingsDB(Winner(t)).streak = glStandingsDB(Winner(t)).streak - 1
                        Else
                            glStandingsDB(Winner(t)).streak = -1
                        End If
                        glStandingsDB(Winner(t)).L10 = " " & Left(glStandingsDB(Winner(t)).L10, 9)
                        Mid(glStandingsDB(Winner(t)).L10, 1, 1) = "0"
                    Else
                        ' A tie ends any streak and is stored as "2" in the last-ten string.
                        glStandingsDB(Winner(t)).streak = 0
                        glStandingsDB(Winner(t)).L10 = " " & Left(glStandingsDB(Winner(t)).L10, 9)
                        Mid(glStandingsDB(Winner(t)).L10, 1, 1) = "2"
                    End If
                Next
            End If
        Next
    End Sub

End Module
