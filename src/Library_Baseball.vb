' Shared helpers for a baseball simulation. They cover calendar and schedule arithmetic, name and
' position formatting, batting and pitching rate stats, and lookups into the game being played.
' Most in-game lookups follow one chain: glGame(glData.RTSGame) gives a lineup slot or the
' BatterUp/PitcherUp position, glGA(...).Team(...).BatStats or PitchStats maps it to an id, and
' glTeam(...).BatRoster or PitchRoster holds the player record. Helpers for the fielding side use
' 1 - Bat, so glData.RTSGame and Bat must describe the game in progress before they are called.
' Season helpers scan glScheduleDB, glTeamsDB, glUIDDB, glBattersDB and glPitchersDB from index 1
' and return 0 for "not found". DatePlus, ClearFound/AddFound, fIsPitcher (glData.BatCard) and
' fGetLeadRunner change global state as well as returning values.
Imports System.Data
Imports System.Windows.Controls
Imports System.Windows.Media
Imports System.Windows
Imports System.Globalization
Imports Ionic.Zip

Module Library_Baseball
    ''' <summary>
    ''' Turns an arm rating into display text; -1 is shown as "0*" and any other value as its plain
    ''' digits, so 3 gives "3". fGetNewFielderRating uses it for catchers and outfielders.
    ''' </summary>
    Public Function fGetArmString(ByVal Arm As Integer) As String
        If Arm = -1 Then
            fGetArmString = "0*"
        Else
            fGetArmString = Format(Arm, "")
        End If
        
    End Function
   
    Public Function fIsCloserForThisGame(ByVal sCL As String, ByVal iG As Integer) As Boolean
        ' sCL is a run of 6-character blocks, and each block holds a 3-digit first game and a
        ' 3-digit last game. For example "001050100162" gives the ranges 1-50 and 100-162, so iG =
        ' 120 returns True and iG = 75 returns False.
        Dim iL As Integer = CInt(Len(sCL) / 6)
        ' An empty string has no ranges, so the pitcher is never the closer.
        If iL = 0 Then
            fIsCloserForThisGame = False
            Exit Function
        End If
        For iP = 1 To iL
            Dim s As String = Mid(sCL, 1 + ((iP - 1) * 6), 6)
            Dim i1 As Integer = Val(Left(s, 3))
            Dim i2 As Integer = Val(Right(s, 3))
            ' The bounds are inclusive. If no block matches, the loop ends and the function keeps
            ' its default of False.
            If iG >= i1 And iG <= i2 Then
                fIsCloserForThisGame = True
                Exit Function
            End If
        Next iP
    End Function
    Public Function getFullConfName(ByVal iC As Integer, ByVal iD As Integer) As String
        ' Divisions are counted per conference. The division name is appended only when the
        ' conference has more than one division, so a conference with a single division shows its
        ' bare name.
        Dim sn As String = Trim$(glConfDB(iC).Name)
        Dim cc As Integer
        For i = 1 To glDivDB.Count - 1
            If glDivDB(i).Conf = iC Then
                cc = cc + 1
            End If
        Next i
        If cc > 1 Then
            sn = sn & " " & Trim(glDivDB(iD).Name)
        End If
        Return sn
    End Function
    ''' <summary>
    ''' Gives the date of the most recent archived schedule entry as "Month D, YYYY", or "" when no
    ''' entry is archived.
    ''' </summary>
    Public Function Today() As String
        Today = ""
        
        Dim iSc As Integer = 0
        ' Scans backward from the last entry. If the loop runs out, VB leaves the counter at 0,
        ' and the test below treats that as "nothing archived".
        For iSc = glScheduleDB.Count - 1 To 1 Step -1
            If glScheduleDB(iSc).Archived = True Then
                Exit For
            End If
        Next iSc
        If iSc > 0 Then
            Today = fGetMonth(glScheduleDB(iSc).Month) & " " & Format(glScheduleDB(iSc).Day, "") & ", " & Format(glScheduleDB(iSc).Year, "")
        End If
    End Function
    ''' <summary>
    ''' Advances glData's current date by one day, rolling over months and years. February always
    ''' ends at 28 here, so 28 February becomes 1 March in every year.
    ''' </summary>
    Public Sub DatePlus()
        glData.Day += 1
        Select Case glData.Month
            Case 4, 6, 9, 11
                If glData.Day > 30 Then
                    glData.Day = 1
                    glData.Month += 1
                End If
            Case 2
                If glData.Day > 28 Then
                    glData.Day = 1
                    glData.Month += 1
                End If
            Case Else
                If glData.Day > 31 Then
                    glData.Day = 1
                    glData.Month += 1
                End If
        End Select
        ' The month rollover above can push the month to 13 on 31 December. This step turns that
        ' into January of the next year.
        If glData.Month > 12 Then
            glData.Year += 1
            glData.Month = 1
        End If
    End Sub
    ''' <summary>
    ''' Returns the name of the park for a schedule entry. A GamePark of 0 means no park was set,
    ''' and the park of the team in slot 1 is used instead.
    ''' </summary>
    Public Function fGetScheduleParkN(ByVal sG As Integer) As String
        Dim iP As Integer = glScheduleDB(sG).GamePark
        If iP = 0 Then
            iP = glTeamsDB(glScheduleDB(sG).Team(1)).Park
        End If
        fGetScheduleParkN = Trim(glParkDB(iP).PName(0))
    End Function
    Public Function fRunnerIsPitcher(ByVal sBase As Integer) As Boolean
        fRunnerIsPitcher = False
        ' Both UIDs are trimmed before comparing, so padding on the fixed-width strings does not
        ' break the match. The pitcher looked up is the one for the Bat index of the current game.
        If Trim$(fGetRunnerUID(sBase)) = Trim$(fGetPitcherUID(glGame(glData.RTSGame).Bat)) Then
            fRunnerIsPitcher = True
        End If
    End Function
    ''' <summary>
    ''' Creates the season folder and then its subfolders under glUserPath\seasons\&lt;year&gt;. The
    ''' year folder comes first so that each subfolder has a parent.
    ''' </summary>
    Public Sub SetSeasonDirs(ByVal sYear As String)
        CreateDir(glUserPath & "seasons\" & Trim(sYear))
        CreateDir(glUserPath & "seasons\" & Trim(sYear) & "\Stats")
        CreateDir(glUserPath & "seasons\" & Trim(sYear) & "\SaveGame")
        CreateDir(glUserPath & "seasons\" & Trim(sYear) & "\Undo")
        CreateDir(glUserPath & "seasons\" & Trim(sYear) & "\Boxscores")
        CreateDir(glUserPath & "seasons\" & Trim(sYear) & "\Managers")
        CreateDir(glUserPath & "seasons\" & Trim(sYear) & "\Import")
        CreateDir(glUserPath & "seasons\" & Trim(sYear) & "\RealLU")
        CreateDir(glUserPath & "seasons\" & Trim(sYear) & "\SavedLU")
    End Sub
    ''' <summary>
    ''' Decides whether a batter card also counts as a full-time pitcher. It finds the pitcher card
    ''' with the same UIDS, year and team, and takes innings as Real_T(8)/3.
    ''' </summary>
    Public Function fIsBoth(ByVal sB As Integer) As Boolean
        If sB = 0 Then
            fIsBoth = False
            Exit Function
        End If
        fIsBoth = False
        Dim j As Integer
        Dim iPA As Integer = 0
        Dim iIP As Integer = 0
        ' The batter's Real_T(2) is compared against the thresholds below. Index 0 means no
        ' batter, and the function returns False at once.
        Dim iAB As Integer = CInt(glBattersDB(sB).Stats.Real_T(2))
        For j = 1 To glPitchersDB.Count - 1
            If Trim$(glPitchersDB(j).UIDS) = Trim(glBattersDB(sB).UIDS) Then
                If glPitchersDB(j).Year = glBattersDB(sB).Year Then
                    If glPitchersDB(j).Team = glBattersDB(sB).Team Then
                        ' The Real_T(8)/3 division matches the ERA and WHIP helpers, which treat
                        ' Real_T(8) as thirds of an inning. Example: 330 gives 110 innings.
                        iIP = CInt(glPitchersDB(j).Stats.Real_T(8) / 3)
                        Exit For
                    End If
                End If
            End If
        Next j
        ' The player needs more than 100 innings together with Real_T(2) above 400. One surname
        ' alone gets the lower limit of 100 for Real_T(2).
        If (iIP > 100 And iAB > 400) Or (iIP > 100 And iAB > 100 And glBattersDB(sB).sName = "Cooney") Then
            fIsBoth = True
        Else
            fIsBoth = False
        End If
    End Function
    ''' <summary>
    ''' Returns True when a matching pitcher card exists and the player's non-pitching count does
    ''' not exceed his innings. sNoPos skips the innings test. AnyOF returns False as soon as any
    ''' non-pitcher fielding is recorded.
    ''' </summary>
    Public Function fIsPitcher(ByVal sB As Integer, Optional ByVal sNoPos As Boolean = False, Optional ByVal AnyOF As Boolean = False) As Boolean
        If sB = 0 Then
            fIsPitcher = False
            Exit Function
        End If
        fIsPitcher = False
        Dim i, iTIP As Integer
        Dim iPA As Integer = 0
        Dim iIP As Integer = 0
        If glBattersDB(sB).sName = "Reyes" Then iIP = iIP
        Dim iAB As Integer = CInt(glBattersDB(sB).Stats.Real_T(18))
        If sNoPos = False Then
            ' Adds the first column of RealF_T for positions 2 through 10, meaning every slot
            ' except pitcher. The sum is left at 0 when sNoPos is set.
            For i = 2 To 10
                iPA += glBattersDB(sB).Stats.RealF_T(1, i)
            Next i
        End If
        If iPA > 0 And AnyOF Then Exit Function
        Dim iITP As Integer = CInt(glBattersDB(sB).Stats.Real_T(1))
        iTIP = 0
        ' Side effect: glData.BatCard is reset here and then set to the matching pitcher card's
        ' BCard. Callers may read it after this call.
        glData.BatCard = 0
        For i = 1 To glPitchersDB.Count - 1
            If Trim$(glPitchersDB(i).UIDS) = Trim(glBattersDB(sB).UIDS) Then
                If glPitchersDB(i).Year = glBattersDB(sB).Year Then
                    If glPitchersDB(i).Team = glBattersDB(sB).Team Then
                        iIP = CInt(glPitchersDB(i).Stats.Real_T(8) / 3)
                        iTIP = CInt(glPitchersDB(i).Stats.Real_T(3))
                        glData.BatCard = glPitchersDB(i).BCard
                        fIsPitcher = True
                        Exit For
                    End If
                End If
            End If
        Next i
        ' The batting total Real_T(1) minus the pitcher's Real_T(3) sets a lower bound on the
        ' count. Example: 150 - 30 = 120 replaces a fielding sum of 40.
        If iPA < (iITP - iTIP) Then iPA = iITP - iTIP
        If sNoPos = False Then
            ' With the numbers above, 120 exceeds 60 innings, so the player is treated as a
            ' position player even though a pitcher card was found.
            If iPA > iIP Then
                fIsPitcher = False
            End If
        End If
    End Function
    ''' <summary>
    ''' Games played is the sum of wins, losses and ties in the standings. fGetManager_G counts only
    ''' wins and losses.
    ''' </summary>
    Public Function GetTeamGP(ByVal iT As Integer) As Integer
        GetTeamGP = glStandingsDB(iT).W
        GetTeamGP += glStandingsDB(iT).l
        GetTeamGP += glStandingsDB(iT).t

    End Function
    ''' <summary>
    ''' Each UID entry has six team slots (0-5) that pair a team with a stat-record index. The first
    ''' slot whose team equals Tm gives the result, and 0 means no stats for that team.
    ''' </summary>
    Public Function GetBatStatID(ByVal ID As Integer, ByVal Tm As Integer) As Integer
        Dim i As Integer

        For i = 0 To 5
            If glUIDDB(glBattersDB(ID).UID).TeamBT(i) = Tm Then
                GetBatStatID = glUIDDB(glBattersDB(ID).UID).TeamBS(i)
                Exit Function
            End If
        Next i
        GetBatStatID = 0
    End Function
    Public Function GetPitchStatID(ByVal ID As Integer, ByVal Tm As Integer) As Integer
        Dim i As Integer

        For i = 0 To 5
            If glUIDDB(glPitchersDB(ID).UID).TeamPT(i) = Tm Then
                GetPitchStatID = glUIDDB(glPitchersDB(ID).UID).TeamPS(i)
                Exit Function
            End If
        Next i
        GetPitchStatID = 0
    End Function
    ''' <summary>
    ''' Works like GetBatStatID, but each team slot is kept per fielding position, so the same
    ''' player can have a different record index at each position.
    ''' </summary>
    Public Function GetFieldStatID(ByVal ID As Integer, ByVal Tm As Integer, ByVal Pos As Integer) As Integer
        Dim i As Integer

        '###Value 0 for Field Stats if Error
        For i = 0 To 5
            If glUIDDB(glBattersDB(ID).UID).TeamFT(i, Pos) = Tm Then
                GetFieldStatID = glUIDDB(glBattersDB(ID).UID).TeamFS(i, Pos)
                Exit Function
            End If
        Next i
        GetFieldStatID = 0
    End Function
    ''' <summary>
    ''' Builds the short name. A first name that does not end in "." is cut to its initial, so
    ''' "John" and "Smith" give "J.Smith". A first name that already ends in "." is used whole, so
    ''' "J.R." gives "J.R.Smith".
    ''' </summary>
    Public Function fGetBatName(ByVal sP As Integer) As String
        fGetBatName = ""
        If Right$(Trim(glBattersDB(sP).cName), 1) <> "." Then
            fGetBatName = Left$(glBattersDB(sP).cName, 1) & "." & Trim$(glBattersDB(sP).sName)
        Else
            fGetBatName = Trim(glBattersDB(sP).cName) & Trim(glBattersDB(sP).sName)
        End If
    End Function
    ''' <summary>
    ''' Uses the same initial-or-whole rule as fGetBatName, applied to the pitcher table.
    ''' </summary>
    Public Function fGetPitchName(ByVal sP As Integer) As String
        fGetPitchName = ""
        If Right$(Trim(glPitchersDB(sP).cName), 1) <> "." Then
            fGetPitchName = Left$(glPitchersDB(sP).cName, 1) & "." & Trim(glPitchersDB(sP).sName)
        Else
            fGetPitchName = Trim(glPitchersDB(sP).cName) & Trim(glPitchersDB(sP).sName)
        End If
    End Function
  
    Public Function fGetScheduleDayNumber(ByVal iSched As Integer) As Integer
        fGetScheduleDayNumber = fGetDayNumber(glScheduleDB(iSched).Day, glScheduleDB(iSched).Month)
    End Function
    ''' <summary>
    ''' Returns the day of the year from fixed month offsets built on a 28-day February. Example: 5
    ''' March gives 59 + 5 = 64. Any month outside 1-12 gives 0.
    ''' </summary>
    Public Function fGetDayNumber(ByVal sD As Integer, ByVal sM As Integer) As Integer
        'This function returns the position of a day in the year
        '1st january is 1
        '2nd january is 2, etc, the 31st of December is 365
        fGetDayNumber = 0
        Select Case sM
            Case 1
                fGetDayNumber = sD
            Case 2
                fGetDayNumber = 31 + sD
            Case 3
                fGetDayNumber = 59 + sD
            Case 4
                fGetDayNumber = 90 + sD
            Case 5
                fGetDayNumber = 120 + sD
            Case 6
                fGetDayNumber = 151 + sD
            Case 7
                fGetDayNumber = 181 + sD
            Case 8
                fGetDayNumber = 212 + sD
            Case 9
                fGetDayNumber = 243 + sD
            Case 10
                fGetDayNumber = 273 + sD
            Case 11
                fGetDayNumber = 304 + sD
            Case 12
                fGetDayNumber = 334 + sD
        End Select
    End Function
    ''' <summary>
    ''' Builds text such as "March 5,1990" and lets CDate parse it under the current culture.
    ''' Weekday then returns 1 for Sunday through 7 for Saturday, the scale fGetDayName expects.
    ''' </summary>
    Public Function fGetDay(ByVal sDay As Integer, ByVal sMonth As Integer, ByVal sYear As Integer) As Integer
        Dim sDate As String = ""
        Select Case sMonth
            Case 1
                sDate = "January "
            Case 2
                sDate = "February "
            Case 3
                sDate = "March "
            Case 4
                sDate = "April "
            Case 5
                sDate = "May "
            Case 6
                sDate = "June "
            Case 7
                sDate = "July "
            Case 8
                sDate = "August "
            Case 9
                sDate = "September "
            Case 10
                sDate = "October "
            Case 11
                sDate = "November "
            Case 12
                sDate = "December "
        End Select
        sDate = sDate & Format(sDay, "") & "," & Format(sYear, "")
        fGetDay = Weekday(CDate(sDate), FirstDayOfWeek.Sunday)

    End Function
    Public Function fRand(ByVal uiR As UInt32) As UInt32
        ' Passes the request to the shared generator glRG with a lower bound of 1, so every random
        ' draw in the game comes from one stream.
        Return glRG.genrand_intRange(1, uiR)
    End Function
    ''' <summary>
    ''' Position numbers 1-10, where 10 is designated hitter. Any other number gives "".
    ''' </summary>
    Public Function fGetFPosLong(ByVal sPos As Integer) As String
        'This function returns the name of the position 
        fGetFPosLong = ""
        Select Case sPos
            Case 1
                fGetFPosLong = "pitcher"
            Case 2
                fGetFPosLong = "catcher"
            Case 3
                fGetFPosLong = "1st base"
            Case 4
                fGetFPosLong = "2nd base"
            Case 5
                fGetFPosLong = "3rd base"
            Case 6
                fGetFPosLong = "shortstop"
            Case 7
                fGetFPosLong = "left field"
            Case 8
                fGetFPosLong = "center field"
            Case 9
                fGetFPosLong = "right field"
            Case 10
                fGetFPosLong = "designated hitter"
        End Select
    End Function
    Public Function fGetScheduleDateText(ByVal sS As Integer) As String
        ' Example: for day 5 the text is fGetTH(5), then the full month name and the year, joined
        ' by single spaces.
        fGetScheduleDateText = fGetTH(glScheduleDB(sS).Day)
        fGetScheduleDateText = fGetScheduleDateText & " " & fGetMonthName(glScheduleDB(sS).Month)
        fGetScheduleDateText = fGetScheduleDateText & " " & Format(glScheduleDB(sS).Year, "")
    End Function
    ''' <summary>
    ''' Finds where schedule entry iSched falls among the team's first 200 games. It then returns
    ''' the first pitcher on that team whose Profile.Starter flag for that game number is 1.
    ''' </summary>
    Public Function GetStartingPitcher(ByVal iT As Integer, ByVal iSched As Integer) As Integer
        Dim iGameNo As Integer = 0
        Dim i As Integer
        For i = 1 To 200
            ' If the entry is not in the team's game list, iGameNo stays 0 and Starter(0) is
            ' checked. If no pitcher matches, the result is the default 0.
            If glTeamGamesDB(iT).Games(i) = iSched Then
                iGameNo = i
                Exit For
            End If
        Next i

        For i = 1 To glPitchersDB.Count - 1
            If glPitchersDB(i).Team = iT Then
                If glPitchersDB(i).Profile.Starter(iGameNo) = 1 Then
                    GetStartingPitcher = i
                    Exit For
                End If
            End If
        Next i
    End Function
    ''' <summary>
    ''' Fills P with the scheduled starter for team slot iT. P(0) holds the pitcher index and P(1)
    ''' to P(3) hold three stat values. The caller must supply at least four elements. Nothing is
    ''' written when the game cannot be played yet or no starter is found.
    ''' </summary>
    Public Sub GetSchedulePitcher(ByVal iT As Integer, ByRef P() As Single, ByVal iSched As Integer)
        If fCanPlay_New(iSched) Then
            P(0) = GetStartingPitcher(glScheduleDB(iSched).Team(iT), iSched)
            If P(0) > 0.00 Then
                Dim iPS As Integer = 0

                ' The starter index is stored as Single and converted back to an integer index
                ' here. Team slots 0-5 are searched for the scheduled team's stat record, as in
                ' GetPitchStatID.
                With glUIDDB(glPitchersDB(P(0)).UID)
                    For i = 0 To 5
                        If .TeamPT(i) = glScheduleDB(iSched).Team(iT) Then
                            iPS = .TeamPS(i)
                            Exit For
                        End If
                    Next i
                End With
                ' A stat index of 0 means no stat record, and P(1) to P(3) keep whatever the
                ' caller put in them.
                If iPS > 0 Then
                    P(1) = glPTStatsP(iPS).Data(3, 0, 0)
                    P(2) = glPTStatsP(iPS).Data(4, 0, 0)
                    P(3) = glPTStatsP(iPS).Data(22, 0, 0)
                End If
                
            End If
        End If
    End Sub
    ''' <summary>
    ''' A schedule entry can be played only when every earlier entry that involves either of its
    ''' teams, in either slot, is archived. The first entry has nothing before it, so it can always
    ''' be played.
    ''' </summary>
    Public Function fCanPlay_New(ByVal sSched As Integer) As Boolean
        If sSched = 1 Then
            fCanPlay_New = True
            Exit Function
        End If
        fCanPlay_New = True
        Dim i As Integer
        ' Scans backward and stops at the first earlier unarchived game for either team. An
        ' archived match sets True, so the result ends False only if some earlier shared game is
        ' not yet archived.
        For i = sSched - 1 To 1 Step -1
            If glScheduleDB(i).Team(0) = glScheduleDB(sSched).Team(0) Then
                fCanPlay_New = glScheduleDB(i).Archived
                If fCanPlay_New = False Then Exit For
            End If

            If glScheduleDB(i).Team(0) = glScheduleDB(sSched).Team(1) Then
                fCanPlay_New = glScheduleDB(i).Archived
                If fCanPlay_New = False Then Exit For
            End If

            If glScheduleDB(i).Team(1) = glScheduleDB(sSched).Team(0) Then
                fCanPlay_New = glScheduleDB(i).Archived
                If fCanPlay_New = False Then Exit For
            End If

            If glScheduleDB(i).Team(1) = glScheduleDB(sSched).Team(1) Then
                fCanPlay_New = glScheduleDB(i).Archived
                If fCanPlay_New = False Then Exit For
            End If
        Next i

    End Function
    ''' <summary>
    ''' Returns the schedule entry's date; index 0 gives the season start from glMiscDB. An index
    ''' past the end of the schedule returns the default DateTime.
    ''' </summary>
    Public Function fGetScheduleDate(ByVal sS As Integer) As DateTime
        Dim sD As String
        Dim d As DateTime = Nothing
        If sS > glScheduleDB.Count - 1 Then
            sD = ""
        ElseIf sS = 0 Then
            sD = Format$(glMiscDB.StartD, "") & "/" & Format$(glMiscDB.StartM, "") & "/" & Format$(glMiscDB.StartY, "")
            Try
                ' The text is "day/month/year", and parsing it with the en-GB culture reads the
                ' day first whatever the machine's regional settings are. On a parse failure the
                ' user sees a message and the default DateTime is returned.
                Dim Culture = New CultureInfo("en-GB", True)
                d = DateTime.Parse(sD, Culture)
            Catch ex As Exception
                MsgBox("You've entered an invalid date")
            End Try

        Else
            sD = Format$(glScheduleDB(sS).Day, "") & "/" & Format$(glScheduleDB(sS).Month, "") & "/" & Format$(glScheduleDB(sS).Year, "")
            Try
                Dim Culture = New CultureInfo("en-GB", True)
                d = DateTime.Parse(sD, Culture)
            Catch ex As Exception
                MsgBox("You've entered an invalid date")
            End Try
        End If
        fGetScheduleDate = d
    End Function
    ''' <summary>
    ''' Uses the same day-first en-GB parse as fGetScheduleDate, with the same message and default
    ''' DateTime when the date is invalid.
    ''' </summary>
    Public Function ConvertDate(ByVal Day As Integer, ByVal Month As Integer, ByVal Year As Integer) As DateTime
        Dim sD As String
        Dim d As DateTime = Nothing

        sD = Format$(Day, "") & "/" & Format$(Month, "") & "/" & Format$(Year, "")
        Try
            Dim Culture = New CultureInfo("en-GB", True)
            d = DateTime.Parse(sD, Culture)
        Catch ex As Exception
            MsgBox("You've entered an invalid date")
        End Try

        ConvertDate = d
    End Function
    ''' <summary>
    ''' Builds a compact display name from the UID table. The branches below depend on where the
    ''' first "." sits in the first name.
    ''' </summary>
    Public Function fGetName1(ByVal sUID As Integer) As String
        Dim i As Integer

        fGetName1 = ""
        ' InStr returns 0 when there is no dot. An empty trimmed first name also has length 0, so
        ' it falls into the second Case and gives just the surname.
        i = InStr(glUIDDB(sUID).cName, ".")

        '###Val 3.04
        '###Val 4.05.002 - case for A.J Burnett having a full stop at the end of glUIDDB(sUID).cName
        Select Case i
            ' The dot is second, as in "A.J.". If the first name is longer than two characters and
            ' ends in ".", it becomes the initial, ".", its last two characters and the surname:
            ' "A.J." gives "A.J.Smith". Otherwise the first name and surname are joined as they
            ' are.
            Case 2
                If Right$(Trim(glUIDDB(sUID).cName), 1) = "." And Len(Trim$(glUIDDB(sUID).cName)) <> 2 Then
                    fGetName1 = Left$(Trim$(glUIDDB(sUID).cName), 1) & "." & Right$(Trim$(glUIDDB(sUID).cName), 2) & Trim(glUIDDB(sUID).sName)
                Else
                    fGetName1 = Trim$(glUIDDB(sUID).cName) & Trim$(glUIDDB(sUID).sName)
                End If
            ' The first dot is the last character, for example "Al." with length 3. The same
            ' rebuild applies. A two-character first name such as "J." is caught by Case 2 first.
            Case Len(Trim$(glUIDDB(sUID).cName))
                If Right$(Trim(glUIDDB(sUID).cName), 1) = "." And Len(Trim$(glUIDDB(sUID).cName)) <> 2 Then
                    fGetName1 = Left$(Trim$(glUIDDB(sUID).cName), 1) & "." & Right$(Trim$(glUIDDB(sUID).cName), 2) & Trim(glUIDDB(sUID).sName)
                Else
                    fGetName1 = Trim$(glUIDDB(sUID).cName) & Trim$(glUIDDB(sUID).sName)
                End If
            ' There is no dot, or the first dot is in the middle, so the name becomes the initial
            ' plus surname: "John" gives "J.Smith".
            Case Else
                fGetName1 = Left$(Trim$(glUIDDB(sUID).cName), 1) & "." & Trim(glUIDDB(sUID).sName)
        End Select

        ' Only when bRaft is set, two listed first-name/surname pairs that share a surname get
        ' fixed two-letter forms so that the two players stay distinct.
        If glUIDDB(sUID).bRaft Then
            If glUIDDB(sUID).cName = "Barry" And glUIDDB(sUID).sName = "Bonds" Then
                fGetName1 = "Ba Bonds"
            End If
        End If

        If glUIDDB(sUID).bRaft Then
            If glUIDDB(sUID).cName = "Bobby" And glUIDDB(sUID).sName = "Bonds" Then
                fGetName1 = "Bo Bonds"
            End If
        End If

    End Function
    Public Function fGetName(ByVal sUID As Integer) As String
        fGetName = glUIDDB(sUID).fName
        
    End Function
    ''' <summary>
    ''' No space is added when the first name ends in ".", so "J.R." gives "J.R.Smith" and "John"
    ''' gives "John Smith". The test looks at the untrimmed first name.
    ''' </summary>
    Public Function fGetFullName(ByVal iUID As Integer) As String
        fGetFullName = ""
        With glUIDDB(iUID)
            If Right$(.cName, 1) = "." Then
                fGetFullName = Trim$(.cName) & Trim(.sName)
            Else
                fGetFullName = Trim$(.cName) & " " & Trim(.sName)
            End If
        End With
    End Function
    ''' <summary>
    ''' Uses the Weekday scale with 1 for Sunday. Every value not covered, including 0 and 8, falls
    ''' through to Saturday.
    ''' </summary>
    Public Function fGetDayName(ByVal iD As Integer) As String
        Select Case iD
            Case 1
                fGetDayName = "Sunday"
            Case 2
                fGetDayName = "Monday"
            Case 3
                fGetDayName = "Tuesday"
            Case 4
                fGetDayName = "Wednesday"
            Case 5
                fGetDayName = "Thursday"
            Case 6
                fGetDayName = "Friday"
            Case Else
                fGetDayName = "Saturday"
        End Select
    End Function
    ''' <summary>
    ''' Months 1-11 are named, and every other value, including 0, gives December. fGetMonth gives
    ''' "" for those values instead.
    ''' </summary>
    Public Function fGetMonthName(ByVal iM As Integer) As String
        Select Case iM
            Case 1
                fGetMonthName = "January"
            Case 2
                fGetMonthName = "February"
            Case 3
                fGetMonthName = "March"
            Case 4
                fGetMonthName = "April"
            Case 5
                fGetMonthName = "May"
            Case 6
                fGetMonthName = "June"
            Case 7
                fGetMonthName = "July"
            Case 8
                fGetMonthName = "August"
            Case 9
                fGetMonthName = "September"
            Case 10
                fGetMonthName = "October"
            Case 11
                fGetMonthName = "November"
            Case Else
                fGetMonthName = "December"
        End Select
    End Function
    Public Function fGetDayNameShort(ByVal iD As Integer) As String
        ' Reads three letters at offset iD*3, so the index starts at 0: 0 gives "Sun" and 6 gives
        ' "Sat".
        fGetDayNameShort = Mid("SunMonTueWedThuFriSat", 1 + (iD * 3), 3)
    End Function
    Public Function fGetMonthNameShort(ByVal iM As Integer) As String
        ' The index starts at 1: 1 gives "Jan" and 12 gives "Dec".
        fGetMonthNameShort = Mid("JanFebMarAprMayJunJulAugSepOctNovDec", 1 + ((iM - 1) * 3), 3)
    End Function
    ''' <summary>
    ''' Returns the batting hand of the current batter, using the chain BatterUp slot, then Lineup,
    ''' then BatStats id, then BatRoster.
    ''' </summary>
    Public Function fGetBatterHand() As Integer
        Dim i As Integer = glGame(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).BatterUp
        i = glGame(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).Lineup(i)
        i = glGA(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).BatStats(i).id
        fGetBatterHand = glGame(glData.RTSGame).glTeam(glGame(glData.RTSGame).Bat).BatRoster(i).Bats
        ' Values above 3 are treated as 2.
        If fGetBatterHand > 3 Then
            fGetBatterHand = 2
        End If
        ' A value of 3 bats from the side opposite the pitcher. A pitcher hand of 1 gives 2, and 2
        ' gives 1. Passing 0 makes fGetPitcherHand_New read this batter's Bats, which is 3 here,
        ' so it keeps the pitcher's own Throws and the call does not loop back.
        If fGetBatterHand = 3 Then
            fGetBatterHand = 3 - fGetPitcherHand_New(0)
        End If
    End Function
    ''' <summary>
    ''' Returns the throwing hand of the fielding side's current pitcher, found through PitcherUp,
    ''' PitchStats id and PitchRoster.
    ''' </summary>
    Public Function fGetPitcherHand_New(Optional ByVal Bats As Integer = 0) As Integer
        Dim i As Integer = glGame(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).PitcherUp
        i = glGA(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).PitchStats(i).id
        fGetPitcherHand_New = glGame(glData.RTSGame).glTeam(1 - glGame(glData.RTSGame).Bat).PitchRoster(i).Throws
        ' A pitcher flagged Switch throws with the same hand as the batter's Bats value of 1 or 2.
        ' With Bats = 0 the current batter is looked up, and any other value leaves Throws in
        ' place.
        If glGame(glData.RTSGame).glTeam(1 - glGame(glData.RTSGame).Bat).PitchRoster(i).Switch = True Then
            If Bats = 0 Then
                Dim ii As Integer = glGame(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).BatterUp
                ii = glGame(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).Lineup(ii)
                ii = glGA(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).BatStats(ii).id
                Bats = glGame(glData.RTSGame).glTeam(glGame(glData.RTSGame).Bat).BatRoster(ii).Bats
            End If
            Select Case Bats
                Case 1
                    fGetPitcherHand_New = 1
                Case 2
                    fGetPitcherHand_New = 2
            End Select
        End If
        ' A hand of 0 defaults to 1, so callers always get a non-zero hand.
        If fGetPitcherHand_New = 0 Then
            fGetPitcherHand_New = 1
        End If

    End Function
    ''' <summary>
    ''' Real_S(4) over Real_S(2), or 0 when the divisor is zero. Example: 150 over 500 gives .300.
    ''' </summary>
    Public Function fGetBatAvg(ByVal sStats As c_BatStatsPlayerDB) As Single
        fGetBatAvg = 0
        If sStats.Real_S(2) > 0 Then
            fGetBatAvg = sStats.Real_S(4) / sStats.Real_S(2)
        End If

    End Function
    Public Function fGetBatAvgT(ByVal sStats As c_BatStatsPlayerDB) As Single
        fGetBatAvgT = 0
        If sStats.Real_T(2) > 0 Then
            fGetBatAvgT = sStats.Real_T(4) / sStats.Real_T(2)
        End If
    End Function
    ''' <summary>
    ''' (T4 + T11 + T14) / (T2 + T11 + T14 + T16). Example: (150 + 60 + 5) / (500 + 60 + 5 + 5) =
    ''' 215 / 570, about .377. A zero denominator gives 0.
    ''' </summary>
    Public Function fGetBatOBPT(ByVal sStats As c_BatStatsPlayerDB) As Single
        fGetBatOBPT = 0
        If sStats.Real_T(2) + sStats.Real_T(11) + sStats.Real_T(14) + sStats.Real_T(16) > 0 Then
            fGetBatOBPT = (sStats.Real_T(4) + sStats.Real_T(11) + sStats.Real_T(14)) / (sStats.Real_T(2) + sStats.Real_T(11) + sStats.Real_T(14) + sStats.Real_T(16))
        End If
    End Function
    Public Function fGetBatOBP(ByVal sStats As c_BatStatsPlayerDB) As Single
        fGetBatOBP = 0
        If sStats.Real_S(2) + sStats.Real_S(11) + sStats.Real_S(14) + sStats.Real_S(16) > 0 Then
            fGetBatOBP = (sStats.Real_S(4) + sStats.Real_S(11) + sStats.Real_S(14)) / (sStats.Real_S(2) + sStats.Real_S(11) + sStats.Real_S(14) + sStats.Real_S(16))
        End If
    End Function
    ''' <summary>
    ''' The value is stored already computed in column 25 and is not calculated here.
    ''' </summary>
    Public Function fGetBatOPST(ByVal sStats As c_BatStatsPlayerDB) As Single
        'M42-Total on NewStat so this is M37
        '###Val 4.5.2
        fGetBatOPST = sStats.Real_T(25)
    End Function
    ''' <summary>
    ''' The numerator adds T4 once and T5, T6 and T7 with weights 1, 2 and 3 over T2. Example: (150
    ''' + 30 + 10 + 60) / 500 = .500.
    ''' </summary>
    Public Function fGetBatSlgT(ByVal sstats As c_BatStatsPlayerDB) As Single
        'Excludes Sacs as they are treated as Walks
        fGetBatSlgT = 0
        If sstats.Real_T(2) > 0 Then
            fGetBatSlgT = (sstats.Real_T(4) + sstats.Real_T(5) + (sstats.Real_T(6) * 2) + (sstats.Real_T(7) * 3)) / sstats.Real_T(2)
        End If
    End Function
    ''' <summary>
    ''' Uses the same weighting as fGetBatSlgT, taken from the Real_S columns.
    ''' </summary>
    Public Function fGetBatSlg(ByVal sstats As c_BatStatsPlayerDB) As Single
        'Excludes Sacs as they are treated as Walks
        fGetBatSlg = 0
        If sstats.Real_S(2) > 0 Then
            fGetBatSlg = (sstats.Real_S(4) + sstats.Real_S(5) + (sstats.Real_S(6) * 2) + (sstats.Real_S(7) * 3)) / sstats.Real_S(2)
        End If
    End Function
    ''' <summary>
    ''' Uses the same formula as fGetBatOBP and gives identical results.
    ''' </summary>
    Public Function fGetOBP(ByVal sStats As c_BatStatsPlayerDB) As Single
        fGetOBP = 0
        If sStats.Real_S(2) + sStats.Real_S(11) + sStats.Real_S(14) + sStats.Real_S(16) > 0 Then
            fGetOBP = (sStats.Real_S(4) + sStats.Real_S(11) + sStats.Real_S(14)) / (sStats.Real_S(2) + sStats.Real_S(11) + sStats.Real_S(14) + sStats.Real_S(16))
        End If
    End Function
    ''' <summary>
    ''' Uses the same formula as fGetBatSlg and gives identical results.
    ''' </summary>
    Public Function fGetSlg(ByVal sStats As c_BatStatsPlayerDB) As Single
        fGetSlg = 0
        If sStats.Real_S(2) > 0 Then
            fGetSlg = (sStats.Real_S(4) + sStats.Real_S(5) + (sStats.Real_S(6) * 2) + (sStats.Real_S(7) * 3)) / sStats.Real_S(2)
        End If
    End Function
    ''' <summary>
    ''' Column 8 counts thirds of an inning, so dividing it by 3 gives innings. Example: 60 * 9 /
    ''' (540 / 3) = 540 / 180 = 3.00. Zero in column 8 gives 0.
    ''' </summary>
    Public Function fGetERAT(ByVal sStats As c_PitchStatsPlayerDB) As Single
        fGetERAT = 0
        If sStats.Real_T(8) > 0 Then
            fGetERAT = (sStats.Real_T(10) * 9) / (sStats.Real_T(8) / 3)
        End If
    End Function
    ''' <summary>
    ''' (T12 + T9) per inning. Example: (50 + 160) / 180 is about 1.167, with innings taken from
    ''' column 8 as in fGetERAT.
    ''' </summary>
    Public Function fGetWHIPT(ByVal sStats As c_PitchStatsPlayerDB) As Single
        fGetWHIPT = 0
        If sStats.Real_T(8) > 0 Then
            fGetWHIPT = (sStats.Real_T(12) + sStats.Real_T(9)) / (sStats.Real_T(8) / 3)
        End If
    End Function
    Public Function fGetERAS(ByVal sStats As c_PitchStatsPlayerDB) As Single
        fGetERAS = 0
        If sStats.Real_S(8) > 0 Then
            fGetERAS = (sStats.Real_S(10) * 9) / (sStats.Real_S(8) / 3)
        End If
    End Function
    Public Function fGetWHIPS(ByVal sStats As c_PitchStatsPlayerDB) As Single
        fGetWHIPS = 0
        If sStats.Real_S(8) > 0 Then
            fGetWHIPS = (sStats.Real_S(12) + sStats.Real_S(9)) / (sStats.Real_S(8) / 3)
        End If
    End Function
    ''' <summary>
    ''' Full position names for 1-9. The designated hitter (10) and any other number give "".
    ''' </summary>
    Public Function fGetFieldPos(ByVal sF As Integer) As String
        fGetFieldPos = ""
        Select Case sF
            Case 1
                fGetFieldPos = "Pitcher"
            Case 3
                fGetFieldPos = "1st Base"
            Case 4
                fGetFieldPos = "2nd Base"
            Case 5
                fGetFieldPos = "3rd Base"
            Case 6
                fGetFieldPos = "Shortstop"
            Case 7
                fGetFieldPos = "Left Field"
            Case 8
                fGetFieldPos = "Center Field"
            Case 9
                fGetFieldPos = "Right Field"
            Case 2
                fGetFieldPos = "Catcher"
        End Select
    End Function
    ''' <summary>
    ''' Short labels for 1-12, where 11 and 12 are the pinch-hitter and pinch-runner codes. With the
    ''' user's PosNumber option on, the number itself is returned instead, so 6 gives "6". sOverRide
    ''' = True keeps the letters.
    ''' </summary>
    Public Function fGetFieldPosShort(ByVal sF As Integer, Optional ByVal sOverRide As Boolean = False) As String
        fGetFieldPosShort = ""
        Select Case sF
            Case 1
                fGetFieldPosShort = "P"
            Case 3
                fGetFieldPosShort = "1B"
            Case 4
                fGetFieldPosShort = "2B"
            Case 5
                fGetFieldPosShort = "3B"
            Case 6
                fGetFieldPosShort = "SS"
            Case 7
                fGetFieldPosShort = "LF"
            Case 8
                fGetFieldPosShort = "CF"
            Case 9
                fGetFieldPosShort = "RF"
            Case 2
                fGetFieldPosShort = "C"
            Case 10
                fGetFieldPosShort = "DH"
            Case 11
                fGetFieldPosShort = "PH"
            Case 12
                fGetFieldPosShort = "PR"

        End Select
        If (glUserOptions.PosNumber And sOverRide = False) Then
            fGetFieldPosShort = Format(sF, "")
        End If
    End Function
    ''' <summary>
    ''' Builds scorebook-style fielding notation from the current play's first three fielders.
    ''' Example: 6, 4, 3 gives ". 643".
    ''' </summary>
    Public Function fGetFieldString() As String
        Dim s As c_PBP = New c_PBP
        s = glGame(glData.RTSGame).ThisPBP
        fGetFieldString = ". " & Format(s.Fielder(1), "")
        ' A missing second fielder, or one equal to the first, adds "u" for unassisted: fielder 3
        ' alone gives ". 3u".
        If s.Fielder(2) = 0 Or s.Fielder(2) = s.Fielder(1) Then
            fGetFieldString = fGetFieldString & "u"
        Else
            fGetFieldString = fGetFieldString & Format(s.Fielder(2), "")
        End If
        If s.Fielder(3) > 0 Then
            If s.Fielder(3) = s.Fielder(2) Then
                fGetFieldString = fGetFieldString & "u"
            Else
                fGetFieldString = fGetFieldString & Format(s.Fielder(3), "")
            End If
        End If
    End Function
    ''' <summary>
    ''' Longer form for a stored play entry, using short position names joined by "-". Example: ".
    ''' SS-2B-1B". When PosNumber is on the labels are digits, as in ". 6-4-3".
    ''' </summary>
    Public Function fGetFieldString_Long(ByVal sThisPBP As Integer) As String
        Dim s As c_PBP = New c_PBP
        s = glGA(glData.RTSGame).PBP(sThisPBP)
        fGetFieldString_Long = ". "
        fGetFieldString_Long = fGetFieldString_Long & fGetFieldPosShort(s.Fielder(1))
        If s.Fielder(2) = 0 Or s.Fielder(2) = s.Fielder(1) Then
            fGetFieldString_Long = fGetFieldString_Long & " unassisted"
        Else
            fGetFieldString_Long = fGetFieldString_Long & "-" & fGetFieldPosShort(s.Fielder(2))
        End If
        If s.Fielder(3) > 0 Then
            ' When all three fielders are the same, nothing more is added, since " unassisted" was
            ' already written for the second fielder.
            If (s.Fielder(3) = s.Fielder(2) And s.Fielder(3) = s.Fielder(1)) Then

            ElseIf s.Fielder(3) = s.Fielder(2) Then
                fGetFieldString_Long = fGetFieldString_Long & " unassisted"
            Else
                fGetFieldString_Long = fGetFieldString_Long & "-" & fGetFieldPosShort(s.Fielder(3))
            End If
        End If
        ' A fourth fielder is appended whenever it is non-zero. It is not checked for repeats.
        If s.Fielder(4) > 0 Then
            fGetFieldString_Long = fGetFieldString_Long & "-" & fGetFieldPosShort(s.Fielder(4))

        End If

    End Function
    ''' <summary>
    ''' Reads the current pitcher of team sT through the roster's MainID, and returns column 4 of
    ''' that player's season card totals.
    ''' </summary>
    Public Function fGetPitcherGS(ByVal sT As Integer) As Integer
        Dim sP As Integer
        sP = glGame(glData.RTSGame).Team(sT).PitcherUp
        sP = glGA(glData.RTSGame).Team(sT).PitchStats(sP).id
        fGetPitcherGS = CInt(glPitchersDB(glGame(glData.RTSGame).glTeam(sT).PitchRoster(sP).MainID).Stats.Real_T(4))
    End Function
    Public Function fGetPitcherCG(ByVal sT As Integer) As Integer
        Dim sP As Integer
        sP = glGame(glData.RTSGame).Team(sT).PitcherUp
        sP = glGA(glData.RTSGame).Team(sT).PitchStats(sP).id
        fGetPitcherCG = CInt(glPitchersDB(glGame(glData.RTSGame).glTeam(sT).PitchRoster(sP).MainID).Stats.Real_T(5))
    End Function
    Public Function fGetPitcherGW(ByVal sT As Integer) As Integer
        Dim sP As Integer
        sP = glGame(glData.RTSGame).Team(sT).PitcherUp
        sP = glGA(glData.RTSGame).Team(sT).PitchStats(sP).id
        fGetPitcherGW = CInt(glPitchersDB(glGame(glData.RTSGame).glTeam(sT).PitchRoster(sP).MainID).Stats.Real_T(1))
    End Function
    ''' <summary>
    ''' Example: 10 in column 5 and 35 in column 4 give Int(10 / 35 * 10) = Int(2.857) = 2. A zero
    ''' divisor returns 0 before the division runs.
    ''' </summary>
    Public Function fgetCGFactor(ByVal sT As Integer) As Integer
        'Integers between 0 and 10
        Dim sGS, sCG As Integer

        fgetCGFactor = 0

        sGS = fGetPitcherGS(sT)
        sCG = fGetPitcherCG(sT)
        If sGS = 0 Then Exit Function
        fgetCGFactor = Int((sCG / sGS) * 10)
        If fgetCGFactor < 0 Then fgetCGFactor = 0

    End Function
    ''' <summary>
    ''' Maps the recorded result for a base to the fielder who covers the target: 1 gives 3 (first
    ''' baseman), 2 gives 4, 3 gives 5, and 4 (home) gives 2 (catcher). Any other value gives 0.
    ''' </summary>
    Public Function fGetBaseFielder(ByVal sBase As Integer) As Integer
        fGetBaseFielder = 0
        Select Case glGame(glData.RTSGame).ThisPBP.BaseResult(sBase)
            Case 1
                fGetBaseFielder = 3
            Case 2
                fGetBaseFielder = 4
            Case 3
                fGetBaseFielder = 5
            Case 4
                fGetBaseFielder = 2
        End Select
    End Function
    'This could raises an object required exception
    'if the user tries to sim a match with an incomplete computer lineup

    Public Function fGetPitcherID() As Integer
        ' Returns the PitchRoster index of the fielding side's current pitcher, not a glPitchersDB
        ' index.
        Dim sP As Integer
        sP = glGame(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).PitcherUp
        sP = glGA(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).PitchStats(sP).id
        fGetPitcherID = sP


    End Function
    ''' <summary>
    ''' The first batter card (glBattersDB, from index 1) that has this UID, or 0 when none has it.
    ''' glUIDDB's BatID is not one: it indexes the season stats (glPStatsB).
    ''' </summary>
    Public Function fFindBatterByUID(ByVal iUID As Integer) As Integer
        For k As Integer = 1 To glBattersDB.Count - 1
            If glBattersDB(k).UID = iUID Then Return k
        Next
        Return 0
    End Function

    ''' <summary>
    ''' The first pitcher card (glPitchersDB, from index 1) that has this UID, or 0 when none has it.
    ''' </summary>
    Public Function fFindPitcherByUID(ByVal iUID As Integer) As Integer
        For k As Integer = 1 To glPitchersDB.Count - 1
            If glPitchersDB(k).UID = iUID Then Return k
        Next
        Return 0
    End Function

    ''' <summary>
    ''' Returns the BatStats id of the current batter, or 0 when the lineup slot is empty.
    ''' </summary>
    Public Function fGetBatterID() As Integer
        Dim sP As Integer
        fGetBatterID = 0
        sP = glGame(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).BatterUp
        sP = glGame(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).Lineup(sP)
        If sP > 0 Then
            sP = glGA(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).BatStats(sP).id
            fGetBatterID = sP
        End If
        

    End Function

    ''' <summary>
    ''' sBatter is a lineup slot. The result is True only when that slot is the team's PitcherSlot
    ''' and the player there is playing position 1.
    ''' </summary>
    Public Function fIsBatterPitcher(ByVal sBatter As Integer) As Boolean
        fIsBatterPitcher = False
        Dim pBat As c_BatStats
        Dim iPOS As Integer

        pBat = glGA(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).BatStats(glGame(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).Lineup(sBatter))

        iPOS = pBat.Field.POS
        If sBatter = glGame(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).PitcherSlot Then
            If iPOS = 1 Then
                fIsBatterPitcher = True
            End If
        End If
       
    End Function
    Public Function fGetPlayerID(ByVal sPlayer As Integer) As Integer
        'This gets the ID of the player in the specified position in the lineup
        Dim iLB As Integer
        iLB = glGame(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).Lineup(sPlayer)

        fGetPlayerID = glGA(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).BatStats(iLB).id

    End Function

    ''' <summary>
    ''' Returns True if any defensive position 1-9 is unfilled, or if the player in the matching
    ''' lineup slot is missing, injured or ejected. The DH slot skips the player checks, but its
    ''' Field entry is still tested.
    ''' </summary>
    Public Function fFielderGone() As Boolean
        Dim i As Integer

        fFielderGone = False
        For i = 1 To 9
            Dim iLB = glGame(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).Lineup(i)
            If i <> glGame(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).DHSlot Then
                If iLB = 0 Then
                    fFielderGone = True
                    Exit Function
                End If
                If glGA(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).BatStats(iLB).Injured Then
                    fFielderGone = True
                    Exit Function
                End If
                If glGA(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).BatStats(iLB).Ejected Then
                    fFielderGone = True
                    Exit Function
                End If
            End If

            ' Field is indexed by position while Lineup above is indexed by slot. Both use i, so
            ' slot i and position i are checked in the same pass.
            If glGame(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).Field(i) = 0 Then
                fFielderGone = True
                Exit Function
            End If
        Next
    End Function
    ''' <summary>
    ''' Checks one defensive position. The position is empty if its Field entry is 0 or the player
    ''' there is injured or ejected.
    ''' </summary>
    Public Function fFielderGoneByPos(ByVal sLoopIt As Integer) As Boolean
        Dim sP As Integer
        fFielderGoneByPos = False
        sP = glGame(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).Field(sLoopIt)

        If sP = 0 Then
            fFielderGoneByPos = True
            Exit Function
        End If
        If glGA(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).BatStats(sP).Injured Then
            fFielderGoneByPos = True
            Exit Function
        End If
        If glGA(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).BatStats(sP).Ejected Then
            fFielderGoneByPos = True
            Exit Function
        End If
        If glGame(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).Field(sLoopIt) = 0 Then
            fFielderGoneByPos = True
            Exit Function
        End If

    End Function
    ''' <summary>
    ''' Gives the UIDS of team sT's current pitcher, the key used to match pitcher and batter
    ''' records.
    ''' </summary>
    Public Function fGetPitcherUIDS(ByVal sTeam As Integer) As String
        Dim sP As Integer
        sP = glGame(glData.RTSGame).Team(sTeam).PitcherUp
        sP = glGA(glData.RTSGame).Team(sTeam).PitchStats(sP).id
        fGetPitcherUIDS = glGame(glData.RTSGame).glTeam(sTeam).PitchRoster(sP).UIDS

    End Function
    Public Function fISPitcherRRLL() As Boolean
        Dim P As Integer
        fISPitcherRRLL = False
        P = glGame(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).PitcherUp
        P = glGA(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).PitchStats(P).id
        ' Any RRLL value above 0 counts as set.
        If glGame(glData.RTSGame).glTeam(1 - glGame(glData.RTSGame).Bat).PitchRoster(P).RRLL > 0 Then
            fISPitcherRRLL = True
        End If

    End Function
    Public Function fISPitcherGBFB() As Boolean
        Dim P As Integer
        fISPitcherGBFB = False
        P = glGame(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).PitcherUp
        P = glGA(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).PitchStats(P).id
        ' Compares cell (1, 6) of the current pitcher's matrix with the literal "2b".
        If glGame(glData.RTSGame).glTeam(1 - glGame(glData.RTSGame).Bat).PitchRoster(P).Matrix(1, 6) = "2b" Then
            fISPitcherGBFB = True
        End If

    End Function
    ''' <summary>
    ''' iG = -1 means the current game (glData.RTSGame). Any other value reads that game's arrays
    ''' instead.
    ''' </summary>
    Public Function fGetPitcher(ByVal sTeam As Integer, Optional ByVal iG As Integer = -1) As c_PitchersG
        Dim sP, iGame As Integer

        iGame = glData.RTSGame
        If iG <> -1 Then iGame = iG
        
        sP = glGame(iGame).Team(sTeam).PitcherUp
        sP = glGA(iGame).Team(sTeam).PitchStats(sP).id
        fGetPitcher = glGame(iGame).glTeam(sTeam).PitchRoster(sP)


    End Function


    ''' <summary>
    ''' Returns BF(0) minus IBB(0) for pitcher stat slot sP of team sT in the current game. Example:
    ''' 28 - 2 = 26.
    ''' </summary>
    Public Function fGetBF(ByVal sP As Integer, ByVal sT As Integer) As Integer
        Dim BF As Integer

        BF = glGA(glData.RTSGame).Team(sT).PitchStats(sP).BF(0)
        BF = BF - glGA(glData.RTSGame).Team(sT).PitchStats(sP).IBB(0)

        '###Val 4.5.2.133 - BF calc was wrong

        fGetBF = BF

    End Function
    ''' <summary>
    ''' A positive value means the batting side leads. Example: batting 5 and fielding 3 gives 2,
    ''' while 3 against 5 gives -2.
    ''' </summary>
    Public Function fGetLead() As Integer
        fGetLead = glGA(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).Score - glGA(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).Score

    End Function
    ''' <summary>
    ''' Catchers and outfielders (2, 7, 8, 9) get "arm-error", for example arm 3 and error 12 give
    ''' "3-12", and an arm of -1 shows as "0*". Every other position shows only the error value.
    ''' </summary>
    Public Function fGetNewFielderRating(ByVal sPos As Integer, ByVal sT As Integer, ByVal sP As Integer) As String

        fGetNewFielderRating = ""
        Select Case sPos
            Case 2, 7, 8, 9
                fGetNewFielderRating = Format(fGetArmString(glGame(glData.RTSGame).glTeam(sT).BatRoster(sP).Fielding(sPos).Arm), "") & "-" & Format(glGame(glData.RTSGame).glTeam(sT).BatRoster(sP).Fielding(sPos).FError, "")
            Case 1
                fGetNewFielderRating = Format(glGame(glData.RTSGame).glTeam(sT).BatRoster(sP).Fielding(sPos).FError, "")
            Case Else
                fGetNewFielderRating = Format(glGame(glData.RTSGame).glTeam(sT).BatRoster(sP).Fielding(sPos).FError, "")

        End Select

    End Function
    Public Function fGetNewFielderRatingDef(ByVal sPos As Integer, ByVal sT As Integer, ByVal sP As Integer) As String

        ' The value is fGetFielderDef for sPos on the current game's fielding side.
        fGetNewFielderRatingDef = "" & fGetFielderDef(sPos)

    End Function
    Public Function fGetBatter(ByVal sTeam As Integer) As c_BattersG
        Dim sP As Integer
        sP = glGame(glData.RTSGame).Team(sTeam).BatterUp
        sP = glGame(glData.RTSGame).Team(sTeam).Lineup(sP)
        sP = glGA(glData.RTSGame).Team(sTeam).BatStats(sP).id
        fGetBatter = glGame(glData.RTSGame).glTeam(sTeam).BatRoster(sP)
    End Function
    ''' <summary>
    ''' Looks ahead iAdd places in the batting order, wrapping past slot 9 once. Example: BatterUp 8
    ''' plus 3 gives 11, which becomes slot 2. One wrap keeps BatterUp 1-9 plus iAdd up to 9 within
    ''' 1-9.
    ''' </summary>
    Public Function fGetLUBatter(ByVal sTeam As Integer, ByVal iAdd As Integer) As c_BattersG
        Dim sP As Integer
        sP = glGame(glData.RTSGame).Team(sTeam).BatterUp + iAdd
        If sP > 9 Then sP -= 9
        sP = glGame(glData.RTSGame).Team(sTeam).Lineup(sP)
        sP = glGA(glData.RTSGame).Team(sTeam).BatStats(sP).id
        fGetLUBatter = glGame(glData.RTSGame).glTeam(sTeam).BatRoster(sP)
    End Function
    Public Function fGetBatterName() As String
        Dim sP As Integer
        sP = glGame(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).BatterUp
        sP = glGame(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).Lineup(sP)
        sP = glGA(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).BatStats(sP).id
        fGetBatterName = glUIDDB(glGame(glData.RTSGame).glTeam(glGame(glData.RTSGame).Bat).BatRoster(sP).UID).sNameF
    End Function
    Public Function fGetBatterNameS() As String
        '##Val 3.01
        Dim sP As Integer
        sP = glGame(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).BatterUp
        sP = glGame(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).Lineup(sP)
        sP = glGA(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).BatStats(sP).id
        fGetBatterNameS = glUIDDB(glGame(glData.RTSGame).glTeam(glGame(glData.RTSGame).Bat).BatRoster(sP).UID).sNameF
        ' Makes the possessive form: a name ending in lower-case "s" gets only an apostrophe
        ' ("Jones'"), and every other name gets "'s".
        If Right$(fGetBatterNameS, 1) = "s" Then
            fGetBatterNameS &= "'"
        Else
            fGetBatterNameS &= "'s"
        End If

    End Function
    Public Function fGetPitcherNameS(ByVal sT As Integer) As String
        '##Val 3.01
        Dim sP As Integer
        sP = glGame(glData.RTSGame).Team(sT).PitcherUp
        sP = glGA(glData.RTSGame).Team(sT).PitchStats(sP).id
        fGetPitcherNameS = glUIDDB(glGame(glData.RTSGame).glTeam(sT).PitchRoster(sP).UID).sNameF
        If Right$(fGetPitcherNameS, 1) = "s" Then
            fGetPitcherNameS &= "'"
        Else
            fGetPitcherNameS &= "'s"
        End If

    End Function
    ''' <summary>
    ''' Bases(sBase) holds a BatStats index, so a runner is always looked up on the batting team.
    ''' </summary>
    Public Function fGetRunner(ByVal sBase As Integer) As c_BattersG

        Dim sP As Integer
        sP = glGame(glData.RTSGame).Bases(sBase)

        sP = glGA(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).BatStats(sP).id
        fGetRunner = glGame(glData.RTSGame).glTeam(glGame(glData.RTSGame).Bat).BatRoster(sP)

    End Function
    ''' <summary>
    ''' Uses OldBases, the base state kept separately from Bases, to find the runner.
    ''' </summary>
    Public Function fGetRunnerOld(ByVal sBase As Integer) As c_BattersG
        
        Dim sP As Integer
        sP = glGame(glData.RTSGame).OldBases(sBase)
        sP = glGA(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).BatStats(sP).id
        fGetRunnerOld = glGame(glData.RTSGame).glTeam(glGame(glData.RTSGame).Bat).BatRoster(sP)

    End Function
    Public Function fGetRunnerOldNameS(ByVal sBase As Integer) As String '##Val 4.5.2.116
        '##Val 3.01

        Dim sP As Integer
        sP = glGame(glData.RTSGame).OldBases(sBase)
        sP = glGA(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).BatStats(sP).id
        fGetRunnerOldNameS = glUIDDB(glGame(glData.RTSGame).glTeam(glGame(glData.RTSGame).Bat).BatRoster(sP).UID).sNameF
        '###Val 4.5.2
        If Right$(fGetRunnerOldNameS, 1) = "s" Then
            fGetRunnerOldNameS &= "'"
        Else
            fGetRunnerOldNameS &= "'s"
        End If
    End Function
    Public Function fGetRunnerNameS(ByVal sBase As Integer) As String '##Val 3.01
        '##Val 3.01

        Dim sP As Integer
        sP = glGame(glData.RTSGame).Bases(sBase)
        sP = glGA(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).BatStats(sP).id
        fGetRunnerNameS = glUIDDB(glGame(glData.RTSGame).glTeam(glGame(glData.RTSGame).Bat).BatRoster(sP).UID).sNameF
        '###Val 4.5.2
        If Right$(fGetRunnerNameS, 1) = "s" Then
            fGetRunnerNameS &= "'"
        Else
            fGetRunnerNameS &= "'s"
        End If

    End Function
    ''' <summary>
    ''' Reads the runner from the current play record's Base array rather than from the live Bases.
    ''' </summary>
    Public Function fGetRunnerPBP(ByVal sBase As Integer) As c_BattersG
        Dim sP As Integer
        sP = glGame(glData.RTSGame).ThisPBP.Base(sBase)
        sP = glGA(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).BatStats(sP).id
        fGetRunnerPBP = glGame(glData.RTSGame).glTeam(glGame(glData.RTSGame).Bat).BatRoster(sP)


    End Function
    ''' <summary>
    ''' Despite the name, it returns the whole roster record of the player at position sPos for team
    ''' sT.
    ''' </summary>
    Public Function fGetFielderID(ByVal sTeam As Integer, ByVal sPos As Integer) As c_BattersG
        Dim sP As Integer
        sP = glGame(glData.RTSGame).Team(sTeam).Field(sPos)
        sP = glGA(glData.RTSGame).Team(sTeam).BatStats(sP).id
        fGetFielderID = glGame(glData.RTSGame).glTeam(sTeam).BatRoster(sP)


    End Function
    ''' <summary>
    ''' Empties the found list: the count becomes 0 and each array is cut to the single element 0.
    ''' </summary>
    Public Sub ClearFound()
        glData.Found.NoFound = 0
        ReDim glData.Found.FoundID(0)
        ReDim glData.Found.FoundIP(0)
        ReDim glData.Found.FoundGA(0)
        ReDim glData.Found.FoundPct(0)
        ReDim glData.Found.FoundwOBA(0)

    End Sub
    ''' <summary>
    ''' Adds one entry to the found list. Entries fill indices 1 to NoFound and index 0 is left
    ''' unused. An sIP below 1 is stored as 0.
    ''' </summary>
    Public Sub AddFound(ByVal sP As Integer, ByVal sIP As Long)
        glData.Found.NoFound += 1
        If sIP < 1 Then sIP = 0
        ' ReDim Preserve grows FoundIP and FoundID by one each time while keeping the earlier
        ' entries.
        ReDim Preserve glData.Found.FoundIP(0 To glData.Found.NoFound)
        ReDim Preserve glData.Found.FoundID(0 To glData.Found.NoFound)
        glData.Found.FoundID(glData.Found.NoFound) = sP
        glData.Found.FoundIP(glData.Found.NoFound) = sIP

    End Sub
    Public Function fGetFielderName(ByVal sPos As Integer) As String
        Dim sP, sT As Integer

        sT = 1 - glGame(glData.RTSGame).Bat
        sP = glGame(glData.RTSGame).Team(sT).Field(sPos)
        sP = glGA(glData.RTSGame).Team(sT).BatStats(sP).id
        fGetFielderName = glUIDDB(glGame(glData.RTSGame).glTeam(sT).BatRoster(sP).UID).sNameF

    End Function
    Public Function fGetFielderNameS(ByVal sPos As Integer) As String
        '##Val 3.01
        Dim sP, sT As Integer

        sT = 1 - glGame(glData.RTSGame).Bat
        sP = glGame(glData.RTSGame).Team(sT).Field(sPos)
        sP = glGA(glData.RTSGame).Team(sT).BatStats(sP).id
        fGetFielderNameS = glUIDDB(glGame(glData.RTSGame).glTeam(sT).BatRoster(sP).UID).sNameF
        '###Val 4.5.2
        If Right$(fGetFielderNameS, 1) = "s" Then
            fGetFielderNameS &= "'"
        Else
            fGetFielderNameS &= "'s"
        End If

    End Function
    ''' <summary>
    ''' Defence rating 1-5 of the fielding side's player at sPos. When no player is found it prints
    ''' diagnostic text to the debug output and returns the middle value 3.
    ''' </summary>
    Public Function fGetFielderDef(ByVal sPos As Integer) As Integer
        Dim sP, sT As Integer

        sT = 1 - glGame(glData.RTSGame).Bat
        sP = glGame(glData.RTSGame).Team(sT).Field(sPos)
        sP = glGA(glData.RTSGame).Team(sT).BatStats(sP).id
        If sP = 0 Then
            Debug.Print(glTeamsDB(glScheduleDB(glGA(glData.RTSGame).id).Team(0)).Name & "-" & glScheduleDB(glGA(glData.RTSGame).id).Day & glScheduleDB(glGA(glData.RTSGame).id).Month)
            fGetFielderDef = 3
            Exit Function
        End If
        '###Val 4.5 - Removed '-1' from the end of the next command 
        fGetFielderDef = glGame(glData.RTSGame).glTeam(sT).BatRoster(sP).Fielding(sPos).Def
        ' When Wind is -2, outfielders (positions above 6) lose one point, but never below 1. The
        ' pitch flags then adjust the value: Visitor -1, Home +1, VisitorPlus +1, HomePlus -1.
        If glGame(glData.RTSGame).Wind = -2 And sPos > 6 And fGetFielderDef > 1 Then fGetFielderDef -= 1
        If glGame(glData.RTSGame).pitch.Visitor Then
            fGetFielderDef -= 1
        End If
        If glGame(glData.RTSGame).pitch.Home Then
            fGetFielderDef += 1
        End If
        If glGame(glData.RTSGame).pitch.VisitorPlus Then
            fGetFielderDef += 1
        End If
        If glGame(glData.RTSGame).pitch.HomePlus Then
            fGetFielderDef -= 1
        End If
        ' Clamping keeps the result in 1-5. Example: Def 4, Wind -2 at position 8 gives 3, and the
        ' Home flag brings it back to 4.
        If fGetFielderDef < 1 Then fGetFielderDef = 1
        If fGetFielderDef > 5 Then fGetFielderDef = 5

    End Function
    Public Function fGetFielderSpeed(ByVal sPos As Integer) As Integer
        Dim sP, sT As Integer

        sT = 1 - glGame(glData.RTSGame).Bat
        sP = glGame(glData.RTSGame).Team(sT).Field(sPos)
        sP = glGA(glData.RTSGame).Team(sT).BatStats(sP).id
        ' A missing player defaults to a speed of 3.
        If sP = 0 Then
            fGetFielderSpeed = 3
            Exit Function
        End If
        fGetFielderSpeed = glGame(glData.RTSGame).glTeam(sT).BatRoster(sP).Speed

    End Function
    Public Function fGetCatcherPB() As Integer
        Dim sP, sT As Integer
        sT = 1 - glGame(glData.RTSGame).Bat
        sP = glGame(glData.RTSGame).Team(sT).Field(2)
        sP = glGA(glData.RTSGame).Team(sT).BatStats(sP).id
        ' Returns the catcher's arm value as stored, with no clamping.
        fGetCatcherPB = glGame(glData.RTSGame).glTeam(sT).BatRoster(sP).Fielding(2).Arm

    End Function
    Public Function fGetFielderError(ByVal sPos As Integer) As Integer
        'Value 65
        'Change sames to Ok
        Dim sP, sT As Integer

        sT = 1 - glGame(glData.RTSGame).Bat
        sP = glGame(glData.RTSGame).Team(sT).Field(sPos)
        sP = glGA(glData.RTSGame).Team(sT).BatStats(sP).id
        ' A missing player returns 65.
        If sP = 0 Then
            fGetFielderError = 65
        Else
            fGetFielderError = glGame(glData.RTSGame).glTeam(sT).BatRoster(sP).Fielding(sPos).FError
            ' Visitor lowers the value by 10 with a floor of 11: 15 becomes 11. Home raises it by
            ' 10, and any result above 65 becomes 66: 60 becomes 66. Both adjustments apply when
            ' both flags are set.
            If glGame(glData.RTSGame).pitch.Visitor Then
                fGetFielderError -= 10
                If fGetFielderError < 11 Then
                    fGetFielderError = 11 'Val 64
                End If
            End If
            If glGame(glData.RTSGame).pitch.Home Then
                fGetFielderError += 10
                If fGetFielderError > 65 Then
                    fGetFielderError = 66
                End If
            End If
        End If

    End Function
    Public Function fGetFielderArm(ByVal sPos As Integer) As Integer
        '#########ARM
        Dim sP, sT As Integer

        sT = 1 - glGame(glData.RTSGame).Bat
        sP = glGame(glData.RTSGame).Team(sT).Field(sPos)
        sP = glGA(glData.RTSGame).Team(sT).BatStats(sP).id
        ' A missing player defaults to an arm of 3. Stored arms are clamped to 1-5, so an arm of
        ' -1 is read as 1 here.
        If sP = 0 Then
            fGetFielderArm = 3
        Else
            fGetFielderArm = glGame(glData.RTSGame).glTeam(sT).BatRoster(sP).Fielding(sPos).Arm
            If fGetFielderArm < 1 Then fGetFielderArm = 1
            If fGetFielderArm > 5 Then fGetFielderArm = 5
        End If

    End Function
    ''' <summary>
    ''' Counts bench players on team sT: roster entries that are not in the game and have Pitcher =
    ''' 0.
    ''' </summary>
    Public Function fGetNoPinchHitters(ByVal sT As Integer) As Integer
        fGetNoPinchHitters = 0
        Dim i As Integer
        For i = 1 To glGame(glData.RTSGame).glTeam(sT).BatRoster.Count - 1
            If glGame(glData.RTSGame).glTeam(sT).BatRoster(i).InGame = False Then
                If glGame(glData.RTSGame).glTeam(sT).BatRoster(i).Pitcher = 0 Then
                    fGetNoPinchHitters += 1
                End If
            End If
        Next
    End Function
    ''' <summary>
    ''' Returns the highest occupied base, 3 then 2 then 1, or 0 when the bases are empty.
    ''' </summary>
    Public Function fGetLeadRunner()
        fGetLeadRunner = 0
        If glGame(glData.RTSGame).Bases(3) > 0 Then
            fGetLeadRunner = 3
        ElseIf glGame(glData.RTSGame).Bases(2) > 0 Then
            fGetLeadRunner = 2
        ElseIf glGame(glData.RTSGame).Bases(1) > 0 Then
            fGetLeadRunner = 1

        End If
        ' When BuntHold3 is set, the lead runner is forced to first base and the play's result for
        ' third base is cleared. This call therefore changes ThisPBP.
        If glGame(glData.RTSGame).pitch.BuntHold3 Then
            fGetLeadRunner = 1
            glGame(glData.RTSGame).ThisPBP.BaseResult(3) = 0
        End If

    End Function
    ''' <summary>
    ''' Finds the batting-roster index of the fielding side's pitcher sBestP by matching UIDS. If
    ''' none matches, the result is the default 0.
    ''' </summary>
    Public Function fGetPitchBat(ByVal sBestP As Integer) As Integer
        Dim ips, ipb As String
        Dim ip As Integer

        ips = glGame(glData.RTSGame).glTeam(1 - glGame(glData.RTSGame).Bat).PitchRoster(sBestP).UIDS
        For ip = 1 To glGame(glData.RTSGame).glTeam(1 - glGame(glData.RTSGame).Bat).BatRoster.Count - 1
            ipb = glGame(glData.RTSGame).glTeam(1 - glGame(glData.RTSGame).Bat).BatRoster(ip).UIDS
            If ipb = ips Then
                fGetPitchBat = ip
                Exit Function
            End If
        Next

    End Function
    ''' <summary>
    ''' Creates a new centred button with the shared font size for size 12 and 3-unit side margins.
    ''' Each call returns a separate instance.
    ''' </summary>
    Public Function GetButton() As Button
        GetButton = New Button
        With GetButton
            '###3D
            '###Val 3.01

            .Foreground = Brushes.White
            '###Val 4.3.06
            '###GS 1.4 - Needed to make the text visible on Windows 98 style buttons (default style)
            .Foreground = Brushes.Black
            .VerticalContentAlignment = VerticalAlignment.Center
            .HorizontalAlignment = HorizontalAlignment.Center
            .HorizontalContentAlignment = HorizontalAlignment.Center
            .VerticalAlignment = VerticalAlignment.Center
            .FontSize = GetFontSize(12, False)
            .Margin = New Thickness(3, 0, 3, 0)
            .Padding = New Thickness(0, 0, 0, 0)
        End With
    End Function
    ''' <summary>
    ''' Returns the manager in charge at the team's current point in the season. A ManagerOverride
    ''' that is not empty is used first.
    ''' </summary>
    Public Function fGetManager_G(ByVal sT As Integer) As String
        '###Val 3.05 - New function

        Dim iG As Integer 'Games Played
        Dim iC As Integer
        Dim iPA As Integer
        Dim iCount As Integer


        If glTeamsDB(sT).ManagerOverride <> "" Then
            fGetManager_G = Trim(glTeamsDB(sT).ManagerOverride)
            Exit Function
        End If

        'Calculates Games Played for Team
        iG = glStandingsDB(sT).W + glStandingsDB(sT).l
        iC = 1
        ' Adds each manager's wins and losses in turn and picks the first span that covers the
        ' games played so far. Example: spans of 70 and 92 games with 100 played give manager 2.
        ' If no span covers them, manager 1 is used.
        For iPA = 1 To 3
            iCount = iCount + glTeamsDB(sT).ManagerW(iPA) + glTeamsDB(sT).ManagerL(iPA)
            If iG <= iCount Then
                iC = iPA
                Exit For
            End If

        Next
        fGetManager_G = Trim(glTeamsDB(sT).Manager(iC))

    End Function
    Public Function fGetNameT(ByVal sT As Integer, Optional ByVal bOverRide As Boolean = False) As String
        'This function returns a string with teams full name and year, e.g
        '1964 Yankees

        '###Val 3.04 
        If glData.OneYear = False Or bOverRide = True Then
            ' For multi-year play, or with bOverRide, the name gets a two-digit year: 1964 gives
            ' "'64 Yankees". Year 3000 gets the prefix "AF" instead.
            fGetNameT = "'" & Right(Format(glTeamsDB(sT).Year, ""), 2) & " " & Trim$(glTeamsDB(sT).Name)
            If glTeamsDB(sT).Year = 3000 Then
                fGetNameT = "AF " & Trim$(glTeamsDB(sT).Name)
            End If
        Else
            fGetNameT = Trim$(glTeamsDB(sT).Name)
        End If
        ' A year of 0 always gives the bare name, overriding both branches above.
        If glTeamsDB(sT).Year = 0 Then
            fGetNameT = Trim$(glTeamsDB(sT).Name)
        End If
    End Function
    ''' <summary>
    ''' Follows the same year rules as fGetNameT, using the team's short name.
    ''' </summary>
    Public Function fGetNameTShort(ByVal sT As Integer, Optional ByVal bOverRide As Boolean = False) As String
        'This function returns a string with teams full name and year, e.g
        '1964 Yankees

        If glData.OneYear = False Or bOverRide = True Then
            fGetNameTShort = "'" & Right(Format(glTeamsDB(sT).Year, ""), 2) & " " & Trim$(glTeamsDB(sT).sName)
            If glTeamsDB(sT).Year = 3000 Then
                fGetNameTShort = "AF " & Trim$(glTeamsDB(sT).sName)
            End If
        Else
            fGetNameTShort = Trim$(glTeamsDB(sT).sName)
        End If
        If glTeamsDB(sT).Year = 0 Then
            fGetNameTShort = Trim$(glTeamsDB(sT).sName)
        End If
    End Function
    ''' <summary>
    ''' Builds text such as "Monday 5th March 1990" style output. The weekday comes from CDate
    ''' parsing the month-name date under the current culture, and the day passes through fGetTH.
    ''' </summary>
    Public Function fGetDateG(ByVal sDay As Integer, ByVal sMonth As Integer, ByVal sYear As Integer) As String
        Dim sD As String
        sD = ""
        Select Case sMonth
            Case 1
                sD = "January "
            Case 2
                sD = "February "
            Case 3
                sD = "March "
            Case 4
                sD = "April "
            Case 5
                sD = "May "
            Case 6
                sD = "June "
            Case 7
                sD = "July "
            Case 8
                sD = "August "
            Case 9
                sD = "September "
            Case 10
                sD = "October "
            Case 11
                sD = "November "
            Case 12
                sD = "December "
        End Select
        sD = sD & Format(sDay, "") & "," & Format(sYear, "")

        fGetDateG = ""
        Select Case Weekday(CDate(sD), FirstDayOfWeek.Sunday)
            Case 1
                fGetDateG = "Sunday"
            Case 2
                fGetDateG = "Monday"
            Case 3
                fGetDateG = "Tuesday"
            Case 4
                fGetDateG = "Wednesday"
            Case 5
                fGetDateG = "Thursday"
            Case 6
                fGetDateG = "Friday"
            Case 7
                fGetDateG = "Saturday"
        End Select
        fGetDateG = fGetDateG & " " & fGetTH(sDay) & " " & fGetMonth(sMonth) & " " & Format(sYear, "")
    End Function
    ''' <summary>
    ''' sM has no declared type. Values outside 1-12 give "", unlike fGetMonthName.
    ''' </summary>
    Public Function fGetMonth(ByVal sM) As String
        fGetMonth = ""
        Select Case sM
            Case 1
                fGetMonth = "January"
            Case 2
                fGetMonth = "February"
            Case 3
                fGetMonth = "March"
            Case 4
                fGetMonth = "April"
            Case 5
                fGetMonth = "May"
            Case 6
                fGetMonth = "June"
            Case 7
                fGetMonth = "July"
            Case 8
                fGetMonth = "August"
            Case 9
                fGetMonth = "September"
            Case 10
                fGetMonth = "October"
            Case 11
                fGetMonth = "November"
            Case 12
                fGetMonth = "December"
        End Select
    End Function
    ''' <summary>
    ''' Builds a new brush from the team's foreground colour entry iH, split into red, green and
    ''' blue by the fRGB helpers.
    ''' </summary>
    Public Function fGetFColor(ByVal it As Integer, Optional ByVal iH As Integer = 0) As SolidColorBrush
        Dim lC As Long
        lC = glTeamsDB(it).ForeColour(iH)
        fGetFColor = New SolidColorBrush(Color.FromRgb(fRGB_R(lC), fRGB_G(lC), fRGB_B(lC)))
    End Function
    ''' <summary>
    ''' Same as fGetFColor, but for the background colour entry iH.
    ''' </summary>
    Public Function fGetBColor(ByVal it As Integer, Optional ByVal iH As Integer = 0) As SolidColorBrush
        Dim lC As Long
        lC = glTeamsDB(it).BackColour(iH)
        'Return SolidColorBrush created inline with the Color created inline
        fGetBColor = New SolidColorBrush(Color.FromRgb(fRGB_R(lC), fRGB_G(lC), fRGB_B(lC)))
    End Function
    ''' <summary>
    ''' Same as fGetFColor, but for the highlight colour entry iH.
    ''' </summary>
    Public Function fGetHColor(ByVal it As Integer, Optional ByVal iH As Integer = 0) As SolidColorBrush
        Dim lC As Long

        lC = glTeamsDB(it).HighColour(iH)
        'Return SolidColorBrush created inline with the Color created inline
        fGetHColor = New SolidColorBrush(Color.FromRgb(fRGB_R(lC), fRGB_G(lC), fRGB_B(lC)))
    End Function

End Module
