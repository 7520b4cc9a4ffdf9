Option Explicit On

''' <summary>
''' Builds per-game availability for every player before a replay. Slot INJ(n, 0) holds the state
''' for the player's team's nth game: 0 playing, 1 out, 2 written for Active 2. INJ(0, 0) counts
''' games marked available.
''' </summary>
Module Season_SetInj
    ''' <summary>
    ''' Holds "*" plus each team name of the current schedule row, e.g. "*East*West", so PopulateInj
    ''' can test a player's team with InStr.
    ''' </summary>
    Private mTeamString As String
    ''' <summary>
    ''' Games seen so far per team index. After a team's third schedule row it holds 3, and
    ''' PopulateInj writes slot 3.
    ''' </summary>
    Private mTeamG() As Integer
    ' Loop through schedule
    '   keep interating _G() for each team until hit GLI*day, look for battingorder or startingpitcher
    '   if not in there, move forward into season until finding matching gamenumber
    Private mNOT As Integer = 0 'Propensity to start at the beginning of the transactions db
    ''' <summary>
    ''' Same cursor for glTradesDB.
    ''' </summary>
    Private mNoTR As Integer = 0 'Propensity to start at the beginning of the trades db

    ''' <summary>
    ''' sKeepP True keeps the existing rotations when real lineups are off.
    ''' </summary>
    Public Sub SetInj(sKeepP As Boolean)

        Dim z As Integer
        Dim zMonth As Integer, zDay As Integer
        Dim mCount As Integer

        mCount = glTransactionsDB.Count - 1

        ' Indexed by team number directly, so slot 0 stays unused.
        ReDim mTeamG(glTeamsDB.Count - 1)

         ' These are the ones that are active in our db but not at the beginning of the season
        For z = 1 To glBattersDB.Count - 1
            ' Everyone starts inactive with no missed games; only the roster steps below switch
            ' players back on.
            glBattersDB(z).Active = 0
            glBattersDB(z).MissedGames = 0
        Next

        ' Same for pitchers
        For z = 1 To glPitchersDB.Count - 1
            glPitchersDB(z).Active = 0
        Next

        'Activate all players who are on the rosters
        If Not glSeasonOptions.RealTrans Or glODRDB.Count = 1 Then
            ' Without real transactions, or when glODRDB holds only its row 0, every player starts
            ' active and trades are applied once up front.
            For z = 1 To glBattersDB.Count - 1
                glBattersDB(z).Active = 1
            Next
            For z = 1 To glPitchersDB.Count - 1
                glPitchersDB(z).Active = 1
            Next
            Call DealWithTrades()
        Else
            ' An empty glODRDB also starts everyone active, but no trades are applied here.
            If glODRDB.Count = 0 Then
                For z = 1 To glBattersDB.Count - 1
                    glBattersDB(z).Active = 1
                Next
                For z = 1 To glPitchersDB.Count - 1
                    glPitchersDB(z).Active = 1
                Next
            Else
                ' Only players listed on an opening-day row are activated. A Bat or pitch of 0
                ' means no player of that kind.
                For z = 1 To glODRDB.Count - 1
                    If glODRDB(z).Bat > 0 Then
                        glBattersDB(glODRDB(z).Bat).Active = 1
                        If glBattersDB(glODRDB(z).Bat).UIDS = "alexado01" Then
                            z = z
                        End If
                    End If
                    If glODRDB(z).pitch > 0 Then
                        glPitchersDB(glODRDB(z).pitch).Active = 1
                    End If
                Next
            End If
        End If
        ' Cursors restart so a second run replays all transactions and trades from the first row.
        mNOT = 0
        mNoTR = 0
        'Cycle through schedule, making sure that we set
        'active values to players who are going to be playing that day.
        For z = 1 To glScheduleDB.Count - 1
            ' zDay and zMonth start at 0, so the first row always triggers. Transactions run once
            ' per calendar date, not once per game, and trades come before transactions of the
            ' same day.
            If glScheduleDB(z).Day <> zDay Or glScheduleDB(z).Month <> zMonth Then
                If glSeasonOptions.RealTrans Then
                    Call Transactions_New_Trades(z)
                    Call Transactions_New(z)
                Else
                    If glSeasonOptions.Trades = 1 Then
                        Call Transactions_New_Trades(z)
                    End If
                End If
                zDay = glScheduleDB(z).Day
                zMonth = glScheduleDB(z).Month
            End If

            '  This is where we put players back in that should be playing (if coming off IL or not started season on FAL)
            '   compare team name to the string
            mTeamG(glScheduleDB(z).Team(0)) = mTeamG(glScheduleDB(z).Team(0)) + 1
            mTeamG(glScheduleDB(z).Team(1)) = mTeamG(glScheduleDB(z).Team(1)) + 1

            mTeamString = "*" & Trim(glTeamsDB(glScheduleDB(z).Team(0)).Name)
            mTeamString = mTeamString & "*" & Trim(glTeamsDB(glScheduleDB(z).Team(1)).Name)

            ' Must follow the counters and team string above. It writes this game's state using
            ' Active as left by today's trades and transactions.
            Call PopulateInj(True)

        Next

        If glSeasonOptions.RealTrans Then
        End If
        '   This is where we fill in either the RLU sheet or AI_Rotations
        If glSeasonOptions.RealLU Then
            ' Real lineups take starters from glRLUDB; otherwise rotations are rebuilt per team
            ' unless sKeepP keeps them.
            Call PopulateSP()
        Else
            If Not sKeepP Then
                For z = 1 To glTeamsDB.Count - 1
                    Call SetRotations(z)
                Next
            End If
        End If
    End Sub
    Public Sub DealWithTrades()
        ' Trades 4 keeps each traded player only with the team where his stat was highest.
        If glSeasonOptions.Trades = 4 Then
            Call TradeHighestTeam()
        Else
            Dim z As Integer, zz As Integer
            Dim mBatterID As Integer, mPitcherID As Integer
            ' Unlike Transactions_New_Trades, this applies every trade row at once regardless of
            ' its date.
            For z = 1 To glTradesDB.Count - 1
                mBatterID = glTradesDB(z).Bat
                mPitcherID = glTradesDB(z).pitch
                Select Case glSeasonOptions.Trades
                    Case 1, 2
                        ' Trades 1 and 2 bench rows with Trans 1 for all 200 game slots; Trades 3
                        ' benches rows with Trans 0 instead.
                        If glTradesDB(z).Trans = 1 Then
                            For zz = 1 To 200
                                glBattersDB(mBatterID).Profile.INJ(zz, 0) = 1
                            Next
                            glBattersDB(mBatterID).Active = 0
                            If mPitcherID > 0 Then
                                For zz = 1 To 200
                                    glPitchersDB(mPitcherID).Profile.INJ(zz, 0) = 1
                                Next
                                glPitchersDB(mPitcherID).Active = 0
                            End If
                        End If
                    Case 3
                        'New Team does not start season with Players that have been traded
                        If glTradesDB(z).Trans = 0 Then
                            For zz = 1 To 200
                                glBattersDB(mBatterID).Profile.INJ(zz, 0) = 1
                            Next
                            glBattersDB(mBatterID).Active = 0
                            If mPitcherID > 0 Then
                                For zz = 1 To 200
                                    glPitchersDB(mPitcherID).Profile.INJ(zz, 0) = 1
                                Next
                                glPitchersDB(mPitcherID).Active = 0
                            End If
                        End If
                End Select
            Next
        End If
    End Sub
    ''' <summary>
    ''' Benches every player on every trade row, then restores one entry per UID on the team where
    ''' he had the highest stat. Pitcher rows rank by Real_T(8), batter-only rows by Real_T(18).
    ''' </summary>
    Public Sub TradeHighestTeam()
        'Need to make sure Bat and Pitch are the same team on 1st trade of the day
        If glTradesDB.Count = 0 Then Exit Sub

        Dim z As Integer, zz As Integer
        Dim mIDHighest(,) As Integer
        Dim zBatter As Integer, zPitcher As Integer
        Dim zt As Integer, zp As Integer
        Dim zUID As Integer

        'Deal with Pitchers
        ReDim mIDHighest(glUIDDB.Count - 1, 1)
        ' mIDHighest(uid, 0) is the best stat seen and (uid, 1) its team. Strict > keeps the first
        ' row on ties, and a stat of 0 is never recorded, so that player stays benched everywhere.
        For z = 1 To glTradesDB.Count - 1
            zBatter = glTradesDB(z).Bat
            zPitcher = glTradesDB(z).pitch
            For zz = 1 To 200
                glBattersDB(zBatter).Profile.INJ(zz, 0) = 1
            Next
            glBattersDB(zBatter).Active = 0
            If glBattersDB(zBatter).sName = "Seaver" Then
                zPitcher = zPitcher
            End If
            If zPitcher > 0 Then
                If glPitchersDB(zPitcher).sName = "Seaver" Then
                    Debug.Print(glTeamsDB(glPitchersDB(zPitcher).Team).Name)
                    zPitcher = zPitcher
                End If
                For zz = 1 To 200
                    glPitchersDB(zPitcher).Profile.INJ(zz, 0) = 1
                Next
                glPitchersDB(zPitcher).Active = 0
                If glPitchersDB(zPitcher).Stats.Real_T(8) > mIDHighest(glPitchersDB(zPitcher).UID, 0) Then
                    mIDHighest(glPitchersDB(zPitcher).UID, 0) = CInt(glPitchersDB(zPitcher).Stats.Real_T(8))
                    mIDHighest(glPitchersDB(zPitcher).UID, 1) = glPitchersDB(zPitcher).Team
                End If
            Else
                If glBattersDB(zBatter).Stats.Real_T(18) > mIDHighest(glBattersDB(zBatter).UID, 0) Then   'Use RBI's
                    mIDHighest(glBattersDB(zBatter).UID, 0) = CInt(glBattersDB(zBatter).Stats.Real_T(18))
                    mIDHighest(glBattersDB(zBatter).UID, 1) = glBattersDB(zBatter).Team
                End If
            End If
        Next

        ' UIDs with no positive stat are skipped.
        For zUID = 1 To glUIDDB.Count - 1
            If mIDHighest(zUID, 0) > 0 Then
                zt = 0
                zBatter = 0
                ' Searches the UID's first six team slots (0 to 5) for the chosen team; a player
                ' with no match stays benched.
                Do
                    If glUIDDB(zUID).ReverseID_BT(zt) = mIDHighest(zUID, 1) Then
                        zBatter = glUIDDB(zUID).ReverseID_BID(zt)
                        Exit Do
                    End If

                    zt = zt + 1
                Loop While zt <= 5

                If zBatter > 0 Then
                    If glBattersDB(zBatter).sName = "Seaver" Then
                        Debug.Print(glTeamsDB(glBattersDB(zBatter).Team).Name)
                        zBatter = zBatter
                    End If

                    ' Clears all 200 slots and reactivates the chosen entry.
                    For zp = 1 To 200
                        glBattersDB(zBatter).Profile.INJ(zp, 0) = 0
                    Next
                    glBattersDB(zBatter).Active = 1
                End If

                ' The pitcher entry is looked up with the same chosen team, so both a batter and a
                ' pitcher entry of one UID can be restored.
                zp = 0
                zPitcher = 0
                Do
                    If glUIDDB(zUID).ReverseID_PT(zp) = mIDHighest(zUID, 1) Then
                        zPitcher = glUIDDB(zUID).ReverseID_PID(zp)
                        Exit Do
                    End If

                    zp = zp + 1
                Loop While zp <= 5

                If zPitcher > 0 Then
                    If glPitchersDB(zPitcher).sName = "Seaver" Then
                        Debug.Print(glTeamsDB(glPitchersDB(zPitcher).Team).Name)
                        zPitcher = zPitcher
                    End If

                    For zp = 1 To 200
                        glPitchersDB(zPitcher).Profile.INJ(zp, 0) = 0
                    Next
                    glPitchersDB(zPitcher).Active = 1
                End If
            End If
        Next

    End Sub
    ''' <summary>
    ''' Applies every transaction dated on or before this schedule row, copying Trans into Active.
    ''' Rows must be sorted by date: the loop stops at the first later row and leaves mNOT on it for
    ''' the next call.
    ''' </summary>
    Public Sub Transactions_New(sSched As Integer)
        'This is where we handle transactions
        Dim z As Integer
        Dim zDay As Integer, zMonth As Integer
        Dim mDayS As Integer, mMonthS As Integer
        Dim mBatterID As Integer, mPitcherID As Integer

        Dim Go As Boolean

        If glTransactionsDB.Count = 0 Then Exit Sub

        mDayS = glScheduleDB(sSched).Day
        mMonthS = glScheduleDB(sSched).Month

        zDay = mDayS
        zMonth = mMonthS

        If mMonthS = 7 And zDay >= 7 Then
            zDay = zDay
        End If
        If mNOT = 0 Then
            mNOT = 1
        End If

        For z = mNOT To glTransactionsDB.Count - 1
            Go = False

            ' Dates compare by month, then day.
            If glTransactionsDB(z).Month < mMonthS Then
                Go = True
            End If

            If glTransactionsDB(z).Month = mMonthS Then
                If glTransactionsDB(z).Day <= mDayS Then
                    Go = True
                End If
            End If
            If glTransactionsDB(z).UID = "jacobsp01" Then
                mNOT = mNOT
            End If
            If Go Then
                ' mNOT counts applied rows. The For bounds were fixed on entry, so raising it here
                ' does not skip rows.
                mNOT = mNOT + 1

                mBatterID = glTransactionsDB(z).Bat
                mPitcherID = glTransactionsDB(z).pitch
                If mBatterID > 0 Then
                    glBattersDB(mBatterID).Active = glTransactionsDB(z).Trans
                End If

                If mPitcherID > 0 Then
                    glPitchersDB(mPitcherID).Active = glTransactionsDB(z).Trans
                End If
            Else
                Exit For
            End If
        Next
    End Sub
    ''' <summary>
    ''' Same as Transactions_New, for glTradesDB with cursor mNoTR.
    ''' </summary>
    Public Sub Transactions_New_Trades(sSched As Integer)
        'This is where we handle transactions
        Dim z As Integer
        Dim zDay As Integer, zMonth As Integer
        Dim mDayS As Integer, mMonthS As Integer
        Dim mBatterID As Integer, mPitcherID As Integer

        Dim Go As Boolean

        If glTradesDB.Count = 0 Then Exit Sub

        mDayS = glScheduleDB(sSched).Day
        mMonthS = glScheduleDB(sSched).Month

        zDay = mDayS
        zMonth = mMonthS

        If mMonthS = 7 And zDay >= 7 Then
            zDay = zDay
        End If
        If mNoTR = 0 Then
            mNoTR = 1
        End If

        For z = mNoTR To glTradesDB.Count - 1
            Go = False
            If z = 108 Then
                z = 108
            End If
            If glTradesDB(z).Month < mMonthS Then
                Go = True
            End If

            If glTradesDB(z).Month = mMonthS Then
                If glTradesDB(z).Day <= mDayS Then
                    Go = True
                End If
            End If
            If glTradesDB(z).UID = "alexado01" And Go = True Then
                mNoTR = mNoTR
            End If
            If Go Then
                mNoTR = mNoTR + 1

                mBatterID = glTradesDB(z).Bat
                mPitcherID = glTradesDB(z).pitch
                If mBatterID > 0 Then
                    glBattersDB(mBatterID).Active = glTradesDB(z).Trans
                End If

                If mPitcherID > 0 Then
                    glPitchersDB(mPitcherID).Active = glTradesDB(z).Trans
                End If
            Else
                Exit For
            End If
        Next
    End Sub
    ''' <summary>
    ''' Marks each listed starter in Profile.Starter at his team's game number.
    ''' </summary>
    Public Sub PopulateSP()
        Dim z As Integer
        Dim zLU As New c_LineupsDB
        '   This is where we fill in either the RLU sheet 
        If glSeasonOptions.RealLU Then
            'For now, we'll use the RLU Sheet.
            'Start with the Schedule and loop through looking for actual starters.
            Dim x As Integer
            ' Counts games per team only over rows with Game_No above -1.
            Dim mLast(glTeamsDB.Count - 1) As Integer
            For z = 1 To glScheduleDB.Count - 1
                If glScheduleDB(z).Game_No > -1 Then
                    x = 0
                    Do
                        mLast(glScheduleDB(z).Team(x)) = mLast(glScheduleDB(z).Team(x)) + 1
                        ' glRLUDB holds two rows per schedule row, team 0 then team 1: schedule
                        ' row 3 uses rows 5 and 6.
                        zLU = glRLUDB(1 + ((z - 1) * 2) + x)
                        glPitchersDB(glRLUDB(1 + ((z - 1) * 2) + x).StartP).Profile.Starter(mLast(glScheduleDB(z).Team(x))) = 1
                        x += 1
                    Loop While x <= 1
                End If
            Next
        End If
    End Sub
    ''' <summary>
    ''' Runs once per schedule row. Only players of the two teams in mTeamString are touched, at
    ''' slot mTeamG(team).
    ''' </summary>
    Public Sub PopulateInj(bTrade As Boolean)
        Dim z As Integer
        Dim zString As String
        'Cycle through and update players with starting injured values
        '   _I1 = 0 # games missed
        '   _I2 = 0  # days missed
        'Team Batters
        For z = 1 To glBattersDB.Count - 1
            If glBattersDB(z).Team > 0 Then
                zString = Trim(glTeamsDB(glBattersDB(z).Team).Name)

                If InStr(mTeamString & "*", "*" & zString & "*") Then
                    If glBattersDB(z).UIDS = "alexado01" Then
                        z = z
                    End If
                    'Make sure only active players get 1 added to the total number of players active.
                    '   make sure that injured players are coming off IL before putting in starters.
                    If glBattersDB(z).Active = 1 Then
                        ' Active 1 marks this game available, and INJ(0, 0) counts the games so
                        ' marked.
                        glBattersDB(z).Profile.INJ(mTeamG(glBattersDB(z).Team), 0) = 0
                        ' DH is not part of the bench. -1 keeps their backups numbers right
                        glBattersDB(z).Profile.INJ(0, 0) += 1
                    Else
                        'Only want to make these changes if the value is not already set
                        'Count set to 1 when we are dealing with injustices.
                        If glBattersDB(z).Active = 2 Then
                            ' Active 2 writes 2 only into a slot still 0, so a 1 set earlier
                            ' stays. Any other Active value marks the game missed.
                            If glBattersDB(z).Profile.INJ(mTeamG(glBattersDB(z).Team), 0) = 0 Then
                                glBattersDB(z).Profile.INJ(mTeamG(glBattersDB(z).Team), 0) = 2
                            End If
                        Else
                            glBattersDB(z).Profile.INJ(mTeamG(glBattersDB(z).Team), 0) = 1
                        End If
                    End If

                End If
            End If
        Next
        'Team Pitchers
        For z = 1 To glPitchersDB.Count - 1
            If glPitchersDB(z).Team > 0 Then
                zString = Trim(glTeamsDB(glPitchersDB(z).Team).Name)

                If InStr(mTeamString & "*", "*" & zString & "*") Then

                    If glPitchersDB(z).Active = 1 Then
                        glPitchersDB(z).Profile.INJ(mTeamG(glPitchersDB(z).Team), 0) = 0
                        glPitchersDB(z).Profile.INJ(0, 0) += 1
                    Else
                        If glPitchersDB(z).Active = 2 Then
                            If glPitchersDB(z).Profile.INJ(mTeamG(glPitchersDB(z).Team), 0) = 0 Then
                                glPitchersDB(z).Profile.INJ(mTeamG(glPitchersDB(z).Team), 0) = 2
                            End If
                        Else
                            glPitchersDB(z).Profile.INJ(mTeamG(glPitchersDB(z).Team), 0) = 1
                        End If
                    End If

                End If
            End If
        Next

    End Sub
    ''' <summary>
    ''' Pitchers get 1 - Active in the slot here, and INJ(0, 0) grows by Active rather than by 1.
    ''' </summary>
    Public Sub PopulateInjOld(bTrade As Boolean)
        Dim z As Integer
        Dim zString As String
        'Cycle through and update players with starting injured values
        '   _I1 = 0 # games missed
        '   _I2 = 0  # days missed
        'Team Batters
        For z = 1 To glBattersDB.Count - 1
            If glBattersDB(z).Team > 0 Then
                zString = Trim(glTeamsDB(glBattersDB(z).Team).Name)

                If InStr(mTeamString, "*" & zString) Then

                    'Make sure only active players get 1 added to the total number of players active.
                    '   make sure that injured players are coming off IL before putting in starters.
                    If glBattersDB(z).Active = 1 Then
                        glBattersDB(z).Profile.INJ(mTeamG(glBattersDB(z).Team), 0) = 0
                    Else
                        'Only want to make these changes if the value is not already set
                        'Count set to 1 when we are dealing with injustices.
                        If bTrade Then
                            glBattersDB(z).Profile.INJ(mTeamG(glBattersDB(z).Team), 0) = 1
                        Else
                            If glBattersDB(z).Profile.INJ(mTeamG(glBattersDB(z).Team), 0) = 0 Then
                                glBattersDB(z).Profile.INJ(mTeamG(glBattersDB(z).Team), 0) = 2
                            End If
                        End If
                    End If

                    ' DH is not part of the bench. -1 keeps their backups numbers right
                    glBattersDB(z).Profile.INJ(0, 0) += glBattersDB(z).Active

                End If
            End If
        Next
        'Team Pitchers
        For z = 1 To glPitchersDB.Count - 1
            If glPitchersDB(z).Team > 0 Then
                zString = Trim(glTeamsDB(glPitchersDB(z).Team).Name)

                If InStr(mTeamString, "*" & zString) Then

                    'Add to the backup of pitchers scheduled to play this day.
                    glPitchersDB(z).Profile.INJ(mTeamG(glPitchersDB(z).Team), 0) = 1 - glPitchersDB(z).Active
                    glPitchersDB(z).Profile.INJ(0, 0) += glPitchersDB(z).Active

                End If
            End If
        Next

    End Sub

End Module
