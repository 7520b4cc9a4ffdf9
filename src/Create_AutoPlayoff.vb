''' <summary>
''' Builds a playoff-only season from a bracket of up to 62 slots held in mTeam and mSeed. The
''' playoffs start after the last date of the current schedule. The routine clears the global tables
''' down to index-0 placeholders and adds the bracket's teams as one conference and one division. It
''' copies round names, rest days and home/away patterns from the auto-playoff options, then
''' schedules the games of the opening round only. If the player pool mixes players from up to 1923
''' with later ones, the older players' error values are raised before the routines that set IDs and
''' start the season run.
''' </summary>
Module Create_AutoPlayoff
    ''' <summary>
    ''' Bracket slots run from 1 to 62 and index 0 is unused: slots 1-32 feed round 1, 33-48 round
    ''' 2, 49-56 round 3, 57-60 round 4 and 61-62 round 5. A team number above zero in mTeam marks
    ''' an occupied slot.
    ''' </summary>
    Dim mSeed(62) As Integer
    Dim mTeam(62) As Integer

    Sub FinaliseAutoplayoff()
        LoadSaveSeason(False, False)

        ' The date of the final schedule entry is taken as the end of the regular season.
        Dim mDay As Integer = glScheduleDB(glScheduleDB.Count - 1).Day
        Dim mMonth As Integer = glScheduleDB(glScheduleDB.Count - 1).Month
        Dim mYear As Integer = glScheduleDB(glScheduleDB.Count - 1).Year
        Dim mSSN As Integer = 0
        For x = 0 To glSeasons.Count - 1
            If glSeasons(x) = glYear Then
                mSSN = x
                Exit For
            End If
        Next

        Dim mStartDate, mFirstDate, mLastDaysPlayed As Date
        mStartDate = New Date()
        mFirstDate = New Date()
        mLastDaysPlayed = New Date()
        Dim regionalC As System.Globalization.CultureInfo = New System.Globalization.CultureInfo("en-GB", True)

        ' The date is built day first and parsed with the en-GB culture, so it reads as
        ' day/month/year whatever the machine's locale.
        mLastDaysPlayed = Date.Parse(Format(mDay, "") & "/" & Format(mMonth, "") & "/" & Format(mYear, ""), regionalC)
        Dim mText As String = Format(mDay, "") & "/" & Format(mMonth, "") & "/" & Format(mYear, "")
        mStartDate = Date.Parse(mText, regionalC)
        ' The first playoff day is the last date plus DayDelay(0); e.g. a last game on 28/9 with a
        ' delay of 2 starts the playoffs on 30/9.
        mFirstDate = mStartDate.AddDays(glSeasonOptions.AutoPlayoff.DayDelay(0))

        glData.InputTB.Text = "Creating Directories"
        DoEvents()

        SetSeasonDirs(glYear & "-Playoffs")
        glConfDB.Clear()
        ' Obviously no first To be done later, for the moment make a placeholder
        glConfDB.Add(New c_ConfDB)
        glConfDB.Add(New c_ConfDB)
        glConfDB(1).Name = "Playoff"
        glConfDB(1).sName = "Pl"

        glDivDB.Clear()
        glDivDB.Add(New c_DivDB)
        glDivDB.Add(New c_DivDB)
        glDivDB(1).Name = "Playoff"
        glDivDB(1).sName = "Pl"
        glDivDB(1).Conf = 1

        glTeamsDB.Clear()
        glTeamsDB.Add(New c_TeamsDB)

        glBattersDB.Clear()
        glBattersDB.Add(New c_BattersDB)

        glPitchersDB.Clear()
        glPitchersDB.Add(New c_PitchersDB)

        glScheduleDB.Clear()
        glScheduleDB.Add(New c_ScheduleDB)

        glODRDB.Clear()
        glRLUDB.Clear()

        glTradesDB.Clear()
        glTransactionsDB.Clear()

        glBatCardsDB.Clear()
        glPitchCardsDB.Clear()

        glPlayoff.Day = mFirstDate.Day
        glPlayoff.Month = mFirstDate.Month
        glPlayoff.Year = mFirstDate.Year

        Dim tTeamNo As Integer = 0
        glData.InputTB.Text = "Importing Teams"
        DoEvents()
        ' Slots are scanned upward, so the first occupied slot fixes StartRound (a first team in
        ' slot 40 gives round 2). Teams are numbered 1, 2, 3 and so on in slot order. POTeams maps
        ' a slot to that number, while Seed is indexed by the number itself.
        For x = 1 To 62
            If mTeam(x) > 0 Then
                If glPlayoff.StartRound = 0 Then
                    Select Case x
                        Case Is < 33
                            glPlayoff.StartRound = 1
                        Case Is < 49
                            glPlayoff.StartRound = 2
                        Case Is < 57
                            glPlayoff.StartRound = 3
                        Case Is < 61
                            glPlayoff.StartRound = 4
                        Case Is < 63
                            glPlayoff.StartRound = 5
                    End Select
                End If
                tTeamNo += 1
                glPlayoff.Seed(tTeamNo) = mSeed(x)
                glPlayoff.POTeams(x) = tTeamNo
                glPlayoff.POTeamsOriginal(x) = tTeamNo
                ' The next two lines expect the added team to sit at index tTeamNo.
                AddTeamtoSeason(glSeasons(mSSN), mTeam(x))
                glTeamsDB(tTeamNo).Conf = 1
                glTeamsDB(tTeamNo).Div = 1
            End If
        Next

        ' Two adjacent slots form matchup Int((x+1)/2), so matchups 17-24 are round 2, 25-28 round
        ' 3, 29-30 round 4 and 31 round 5. Round-1 matchups 1-16 get no pattern here. SeriesLength
        ' counts only h and a, so "hh-aa-h" gives 5 games.
        For x = 17 To 24
            glPlayoff.GameString(x) = glSeasonOptions.AutoPlayoff.GameFormat(0)
            Dim tCount As Integer = 0
            For y = 1 To Len(glPlayoff.GameString(x))
                If LCase(Mid$(glPlayoff.GameString(x), y, 1)) = "h" Then tCount += 1
                If LCase(Mid$(glPlayoff.GameString(x), y, 1)) = "a" Then tCount += 1
            Next
            glPlayoff.SeriesLength(2) = tCount
        Next

        For x = 25 To 28
            glPlayoff.GameString(x) = glSeasonOptions.AutoPlayoff.GameFormat(1)
            Dim tCount As Integer = 0
            For y = 1 To Len(glPlayoff.GameString(x))
                If LCase(Mid$(glPlayoff.GameString(x), y, 1)) = "h" Then tCount += 1
                If LCase(Mid$(glPlayoff.GameString(x), y, 1)) = "a" Then tCount += 1
            Next
            glPlayoff.SeriesLength(3) = tCount
        Next

        For x = 29 To 30
            glPlayoff.GameString(x) = glSeasonOptions.AutoPlayoff.GameFormat(2)
            Dim tCount As Integer = 0
            For y = 1 To Len(glPlayoff.GameString(x))
                If LCase(Mid$(glPlayoff.GameString(x), y, 1)) = "h" Then tCount += 1
                If LCase(Mid$(glPlayoff.GameString(x), y, 1)) = "a" Then tCount += 1
            Next
            glPlayoff.SeriesLength(4) = tCount
        Next

        For x = 31 To 31
            glPlayoff.GameString(x) = glSeasonOptions.AutoPlayoff.GameFormat(3)
            Dim tCount As Integer = 0
            For y = 1 To Len(glPlayoff.GameString(x))
                If LCase(Mid$(glPlayoff.GameString(x), y, 1)) = "h" Then tCount += 1
                If LCase(Mid$(glPlayoff.GameString(x), y, 1)) = "a" Then tCount += 1
            Next
            glPlayoff.SeriesLength(5) = tCount
        Next

        ' RoundName(0..3) and DayDelay(1..4) go to rounds 2 to 5, since DayDelay(0) already set
        ' the first playoff day.
        For x = 2 To 5
            glPlayoff.Round(x) = glSeasonOptions.AutoPlayoff.RoundName(x - 2)
            glPlayoff.RestDays(x) = glSeasonOptions.AutoPlayoff.DayDelay(x - 1)
        Next

        Dim mFrom As Integer = 0
        Dim mTo As Integer = 0

        glData.InputTB.Text = "Creating Schedule"
        DoEvents()

        Select Case glPlayoff.StartRound
            Case Is = 1
                mFrom = 1
                mTo = 32
            Case Is = 2
                mFrom = 33
                mTo = 48
            Case Is = 3
                mFrom = 49
                mTo = 56
            Case Is = 4
                mFrom = 57
                mTo = 60
            Case Is = 5
                mFrom = 61
                mTo = 62
        End Select

        Dim mCount As Integer = 0
        ' Step 2 pairs slot x with x+1; e.g. slots 33 and 34 form matchup 17. A matchup is skipped
        ' unless both slots hold a team.
        For x = mFrom To mTo Step 2
            Dim mTeam1, mTeam2 As Integer
            mTeam1 = glPlayoff.POTeams(x)
            mTeam2 = glPlayoff.POTeams(x + 1)

            If mTeam1 > 0 And mTeam2 > 0 Then

                ' Every matchup restarts at the playoff start date, so a round's series run side
                ' by side, with DatePlus called for each h, a or - character.
                glData.Day = glPlayoff.Day
                glData.Month = glPlayoff.Month
                glData.Year = glPlayoff.Year

                Dim mGames As Integer = Int((x + 1) / 2)
                For y = 1 To Len(Trim(glPlayoff.GameString(mGames)))
                    Select Case LCase(Mid$(glPlayoff.GameString(mGames), y, 1))
                        ' "h" puts the lower slot's team in Team(0) and "a" swaps the two teams.
                        ' Game_No keeps counting across all series.
                        Case Is = "h"

                            mCount += 1
                            glScheduleDB.Add(New c_ScheduleDB)
                            Dim mAdd As c_ScheduleDB = glScheduleDB(mCount)
                            mAdd.Team(0) = mTeam1
                            mAdd.Team(1) = mTeam2
                            mAdd.Day = glData.Day
                            mAdd.Month = glData.Month
                            mAdd.Year = glData.Year
                            mAdd.Game_No = mCount
                            mAdd.Round = glPlayoff.StartRound
                            mAdd = Nothing
                            DatePlus()
                        Case Is = "a"

                            mCount += 1
                            glScheduleDB.Add(New c_ScheduleDB)
                            Dim mAdd As c_ScheduleDB = glScheduleDB(mCount)
                            mAdd.Team(0) = mTeam2
                            mAdd.Team(1) = mTeam1
                            mAdd.Day = glData.Day
                            mAdd.Month = glData.Month
                            mAdd.Year = glData.Year
                            mAdd.Game_No = mCount
                            mAdd.Round = glPlayoff.StartRound
                            mAdd = Nothing
                            DatePlus()
                        Case Is = "-"
                            DatePlus()
                    End Select
                Next
            End If
        Next

        ' Batters are split at 1923: later years set mAfter, the rest set mBefore.
        Dim mBefore As Boolean = False
        Dim mAfter As Boolean = False

        For x = 1 To glBattersDB.Count - 1
            If glBattersDB(x).Year > 1923 Then
                mAfter = True
            Else
                mBefore = True
            End If
        Next

        ' Only a mixed-era pool is adjusted. The tens digit of each nonzero error value is raised
        ' by 2 and capped at 6, and the units digit is kept, so 23 becomes 43 and 57 becomes 63.
        ' Batters have positions 1 to 9, while pitchers have one Fielding entry.
        If mBefore And mAfter Then
            For x = 1 To glBattersDB.Count - 1
                If glBattersDB(x).Year <= 1923 Then
                    For y = 1 To 9
                        If glBattersDB(x).Fielding(y).FError > 0 Then
                            Dim mTens, mUnits As Integer
                            mTens = glBattersDB(x).Fielding(y).FError \ 10
                            mUnits = glBattersDB(x).Fielding(y).FError - mTens * 10
                            mTens += 2
                            If mTens > 6 Then mTens = 6
                            glBattersDB(x).Fielding(y).FError = mTens * 10 + mUnits
                        End If
                    Next
                End If
            Next

            For x = 1 To glPitchersDB.Count - 1
                If glPitchersDB(x).Year <= 1923 Then
                    If glPitchersDB(x).Fielding.FError > 0 Then
                        Dim mTens, mUnits As Integer
                        mTens = glPitchersDB(x).Fielding.FError \ 10
                        mUnits = glPitchersDB(x).Fielding.FError - mTens * 10
                        mTens += 2
                        If mTens > 6 Then mTens = 6
                        glPitchersDB(x).Fielding.FError = mTens * 10 + mUnits
                    End If
                End If
            Next
        End If

        glUserOptions.LastSeason = Trim(glYear)

        SaveUserOptions()
        ' The schedule is sorted before unique IDs are set and the season is reset.
        SortSchedule()
        glData.InputTB.Text = "Creating Unique IDs"
        DoEvents()
        SetUID()
        CrossEra()
        SetNewSeasonStuff()
        ResetSeason(False)
    End Sub

End Module
