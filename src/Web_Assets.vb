' Builds the week-by-week date ranges of a season from the schedule, and supplies small helpers
' for writing HTML pages: date stepping, a week-range test for games, attribute strings,
' picture-file and team-page lookups, and loading a text file into glWebSR. GetDatesNew fills
' glWeek.DatesAll from glScheduleDB by walking one day at a time with DatePlusWeb. It only resizes
' glWeek.Dates, which clears it, while fWeekGameOK reads a single week's bounds from that table.
' Dates are compared as month and day only, and month lengths are fixed, with February always 28
' days. All state is shared through module-level globals such as glScheduleDB, glWeek,
' glSplitStats, glUIDDB, glTeamsDB and glWebSR.
Option Strict Off
Option Explicit On
Imports System.IO

Module Web_Assets
    Public Sub GetDatesNew()
        '-----------------------------------------------------------
        'This routine calculates the current first and last day of
        'the week based on a data of a given games
        '-----------------------------------------------------------

        Dim cWeek As Integer, cWeek2 As Integer 'Counters/flags
        Dim I As Integer, WDay As Integer, WeekDayNum As Integer 'Counters/flags/temps
        Dim FirstDay As Integer, FirstMonth As Integer, FirstYear As Integer
        Dim LastDay As Integer, LastMonth As Integer, LastYear As Integer
        Dim NumDaysFirst As Integer, NumDaysLast As Integer, lBool As Boolean
        Dim SchedID As Integer

        ' Rows 1 to 50 hold weeks. In DatesAll, columns 1 and 2 are the start month and day,
        ' columns 3 and 4 the end month and day, and column 0 is the flag set at the end. ReDim
        ' resets every entry to zero, and the check after the loop relies on that.
        ReDim glWeek.Dates(50, 4)
        ReDim glWeek.DatesAll(50, 4)

        '------------------------------------------------------
        'Get first and last days of season
        '------------------------------------------------------

        FirstDay = glScheduleDB(1).Day
        FirstMonth = glScheduleDB(1).Month
        FirstYear = glScheduleDB(1).Year

        ' Scans backward for the last game that is not cancelled. If every game from Count-1 down
        ' to 1 is cancelled, the loop ends with SchedID at 0, and entry 0 supplies the last date.
        For SchedID = glScheduleDB.Count - 1 To 1 Step -1
            If glScheduleDB(SchedID).Cancelled = False Then Exit For
        Next
        LastDay = glScheduleDB(SchedID).Day
        LastMonth = glScheduleDB(SchedID).Month
        LastYear = glScheduleDB(SchedID).Year

        ' Week 1 always starts on the first scheduled game's day, even if that game was cancelled.
        cWeek = 1
        glWeek.DatesAll(cWeek, 2) = FirstDay
        glWeek.DatesAll(cWeek, 1) = FirstMonth

        NumDaysFirst = Library_Baseball.fGetDayNumber(FirstDay, FirstMonth)
        NumDaysLast = Library_Baseball.fGetDayNumber(LastDay, LastMonth)
        lBool = True

        Do
            WDay = FirstDay
            I = FirstMonth
            cWeek2 = FirstYear

            DatePlusWeb(FirstDay, FirstMonth, FirstYear)
            WeekDayNum = Library_Baseball.fGetDay(FirstDay, FirstMonth, FirstYear)

            If FirstDay = LastDay Then
                If FirstMonth = LastMonth Then
                    lBool = False
                End If
            End If

            ' A week closes on WDay when the next day has weekday number 2, with two exceptions
            ' based on day numbers: week 1 never closes fewer than 4 days after the first game,
            ' and no week closes fewer than 4 days before the last game. For example, with the
            ' first game at day 100, a boundary at 102 is skipped (2 < 4) and week 1 runs on to
            ' the boundary at 109. With the last game at 200, a boundary at 197 is skipped (3 <
            ' 4).
            If WeekDayNum = 2 Then
                If Not (cWeek = 1 And (Library_Baseball.fGetDayNumber(WDay, I) - NumDaysFirst) < 4) Then
                    If (NumDaysLast - Library_Baseball.fGetDayNumber(WDay, I)) >= 4 Then
                        glWeek.DatesAll(cWeek, 4) = WDay
                        glWeek.DatesAll(cWeek, 3) = I
                        ' The next week is opened on the moved date only while the walk continues.
                        If lBool = True Then
                            cWeek = cWeek + 1
                            glWeek.DatesAll(cWeek, 2) = FirstDay
                            glWeek.DatesAll(cWeek, 1) = FirstMonth
                        End If
                    End If
                End If
            End If
        Loop While lBool = True

        ' The last week's end month is still 0 from the ReDim, so it is closed on the final date
        ' reached, which is the last game's day and month.
        If glWeek.DatesAll(cWeek, 3) = 0 Then
            glWeek.DatesAll(cWeek, 4) = FirstDay
            glWeek.DatesAll(cWeek, 3) = FirstMonth

        End If

        glWeek.No = cWeek

        'Set archived and playall flags for each week

        For cWeek = 1 To glWeek.No
            For SchedID = 1 To glScheduleDB.Count - 1
                With glScheduleDB(SchedID)
                    lBool = True
                    If .Month < glWeek.DatesAll(cWeek, 1) Then lBool = False
                    If .Month = glWeek.DatesAll(cWeek, 1) Then
                        If .Day < glWeek.DatesAll(cWeek, 2) Then lBool = False
                    End If

                    If .Month > glWeek.DatesAll(cWeek, 3) Then lBool = False
                    If .Month = glWeek.DatesAll(cWeek, 3) Then
                        If .Day > glWeek.DatesAll(cWeek, 4) Then lBool = False
                    End If

                    If lBool = True Then
                        glWeek.DatesAll(cWeek, 0) = 1
                        If .Archived = False And .Cancelled = False Then
                            glWeek.DatesAll(cWeek, 0) = 0
                            Exit For
                        End If
                    End If
                End With
            Next

        Next
    End Sub
    ''' <summary>
    ''' Moves the date one day forward in place. February 28 always goes to March 1, in every year,
    ''' and December 31 rolls to January 1 of the next year.
    ''' </summary>
    Public Sub DatePlusWeb(ByRef sDay As Integer, ByRef sMonth As Integer, ByRef sYear As Integer)

        sDay = sDay + 1

        Select Case sMonth
            Case 4, 6, 9, 11
                If sDay > 30 Then
                    sDay = 1
                    sMonth = sMonth + 1
                End If
            Case 2
                If sDay > 28 Then
                    sDay = 1
                    sMonth = sMonth + 1
                End If
            Case Else
                If sDay > 31 Then
                    sDay = 1
                    sMonth = sMonth + 1
                End If
        End Select

        If sMonth > 12 Then
            sYear = sYear + 1
            sMonth = 1
        End If
    End Sub
    ''' <summary>
    ''' Returns True when the game's month and day fall within an inclusive range. The start is
    ''' month Dates(0,0) and day Dates(1,0); the end is month Dates(0,1) and day Dates(1,1). Years
    ''' are ignored, so a range crossing New Year accepts no game.
    ''' </summary>
    Public Function fWeekGameOK(ByVal sSched As Integer) As Boolean

        fWeekGameOK = True
        If glScheduleDB(sSched).Month < glWeek.Dates(0, 0) Then fWeekGameOK = False
        If glScheduleDB(sSched).Month = glWeek.Dates(0, 0) Then
            If glScheduleDB(sSched).Day < glWeek.Dates(1, 0) Then fWeekGameOK = False
        End If

        If glScheduleDB(sSched).Month > glWeek.Dates(0, 1) Then fWeekGameOK = False
        If glScheduleDB(sSched).Month = glWeek.Dates(0, 1) Then
            If glScheduleDB(sSched).Day > glWeek.Dates(1, 1) Then fWeekGameOK = False
        End If
    End Function

    ''' <summary>
    ''' The returned text has no leading space, unlike fColSpan.
    ''' </summary>
    Public Function fClassName(ByVal sClass As String) As String
        fClassName = "class=" & Chr(34) & sClass & Chr(34)
    End Function
    ''' <summary>
    ''' A stat line of 0 or less carries a negated team number, so -5 means team 5. A positive line
    ''' gives the team from glSplitStats only when its PlrStatsPlayed entry is 0; otherwise team 0
    ''' is used. The result is cut to a bare file name. sAdd gets the parent folder plus a backslash
    ''' when that folder equals the player's year as a number, or is RAFT; otherwise it keeps the
    ''' caller's value.
    ''' </summary>
    Public Function fFindWebPPic(ByVal sID As Integer, sStatLine As Integer, ByRef sAdd As String) As String
        Dim sTeamFind As Integer

        If sStatLine <= 0 Then
            sTeamFind = -sStatLine
        Else
            If glSplitStats(sStatLine).Data(iData.PlrStatsPlayed) = 0 Then
                sTeamFind = glSplitStats(sStatLine).Data(iData.PlrStatsTeam)
            End If
        End If
        fFindWebPPic = Library_Graphics.fGetPPic(sID, sTeamFind)
        If fFindWebPPic <> "" Then
            Dim sFile() As String
            sFile = Split(fFindWebPPic, "\")
            If Val(sFile(UBound(sFile) - 1)) = glUIDDB(sID).Year Then
                sAdd = sFile(UBound(sFile) - 1) & "\"
            End If
            If sFile(UBound(sFile) - 1) = "RAFT" Then
                sAdd = sFile(UBound(sFile) - 1) & "\"
            End If
            fFindWebPPic = sFile(UBound(sFile))
        End If
    End Function
    ''' <summary>
    ''' Steps one day back in place with the same fixed month lengths as DatePlusWeb. March 1
    ''' becomes February 28, and January 1 becomes December 31 of the previous year.
    ''' </summary>
    Public Sub DateMinusWeb(ByRef sDay As Integer, ByRef sMonth As Integer, ByRef sYear As Integer)
        sDay = sDay - 1
        If sDay < 1 Then
            sMonth = sMonth - 1
            If sMonth < 1 Then
                sYear = sYear - 1
                sMonth = 12
            End If
            Select Case sMonth
                Case 2
                    sDay = 28
                Case 4, 6, 9, 11
                    sDay = 30
                Case Else
                    sDay = 31
            End Select
        End If
    End Sub
    ''' <summary>
    ''' Gives the same file-name and sAdd result as fFindWebPPic, but takes the team number
    ''' directly.
    ''' </summary>
    Public Function fFindWebPPic_NOTeam(ByVal sID As Integer, ByVal sTeam As Integer, ByRef sAdd As String) As String
        fFindWebPPic_NOTeam = Library_Graphics.fGetPPic(sID, sTeam)
        If fFindWebPPic_NOTeam <> "" Then
            Dim sFile() As String
            sFile = Split(fFindWebPPic_NOTeam, "\")
            If Val(sFile(UBound(sFile) - 1)) = glUIDDB(sID).Year Then
                sAdd = sFile(UBound(sFile) - 1) & "\"
            End If
            If Val(sFile(UBound(sFile) - 1)) = glUIDDB(sID).Year Then
                sAdd = sFile(UBound(sFile) - 1) & "\"
            End If
            If sFile(UBound(sFile) - 1) = "RAFT" Then
                sAdd = sFile(UBound(sFile) - 1) & "\"
            End If
            fFindWebPPic_NOTeam = sFile(UBound(sFile))
        End If
    End Function
    ''' <summary>
    ''' Builds the page name from the year, an underscore, the trimmed team name and .html, then
    ''' lowercases it and turns spaces into underscores; a year of 3000 uses AF_ instead. For
    ''' example, 1927 and "New York" give 1927_new_york.html.
    ''' </summary>
    Public Function fGetTeamFile(ByVal sT As Integer, Optional sNoDot As Boolean = False) As String

        Dim sTeamNo As String
        If glTeamsDB(sT).Year = 3000 Then
            sTeamNo = "AF_"
        Else
            sTeamNo = Format(glTeamsDB(sT).Year, "") & "_"
        End If
        sTeamNo = sTeamNo & Trim(glTeamsDB(sT).Name)
        sTeamNo = sTeamNo & ".html"
        sTeamNo = LCase(sTeamNo)
        sTeamNo = Replace(sTeamNo, " ", "_")

        ' A link is returned only when the page exists in glYear's teams folder; otherwise the
        ' result is never assigned and stays Nothing. sNoDot chooses a link relative to the year
        ' folder rather than one folder below it.
        If File.Exists(glUserPath & "HTML\" & Trim(glYear) & "\teams\" & sTeamNo) Then
            If sNoDot = True Then
                fGetTeamFile = "teams/" & sTeamNo
            Else
                fGetTeamFile = "../teams/" & sTeamNo
            End If
        End If
    End Function
    ''' <summary>
    ''' The leading space lets the result be appended straight after a tag name or an earlier
    ''' attribute.
    ''' </summary>
    Public Function fColSpan(ByVal sCS As Integer) As String
        fColSpan = " colspan=" & Chr(34) & Format(sCS) & Chr(34)
    End Function
    Public Sub LoadSplitTxt()
        Dim fStreamF As FileStream
        Dim fStreamR As StreamReader

        Dim sString As String

        ' ReadLine strips each line ending before the text is passed to glWebSR.Write.
        fStreamF = New FileStream(glPath & "data\web\web-split.txt", FileMode.OpenOrCreate, FileAccess.Read)
        fStreamR = New StreamReader(fStreamF)
        Do While fStreamR.EndOfStream = False
            sString = fStreamR.ReadLine
            glWebSR.Write(sString)
        Loop
        fStreamR.Close()
        fStreamF.Close()
        fStreamR = Nothing
        fStreamF = Nothing
    End Sub

End Module
