''' <summary>
''' Builds per-team stat files for batters and pitchers plus a list of batters who left their teams,
''' and supplies the roster and name helpers the lineup export also uses. ExportTeamCardStats first
''' reads a year list file that sets PrintFlag on matching batters, then for each team selects,
''' sorts and writes batters followed by pitchers. Team membership comes from fIsBatterOnTeam and
''' fIsPitcherOnTeam over glTradesDB, shared surnames are replaced with fGetInitials, and
''' fIsTeamCardBatter sets the last batter field. PrintFlag must be set by the list pass before the
''' team loop reads it.
''' </summary>
Module Team_Card_Stats
    Public Function fIsBatterOnTeam(ByVal iBat As Integer) As Boolean
        fIsBatterOnTeam = True
        'Need to see if the hitter has any other trades to other teams
        For z As Integer = 0 To glTradesDB.Count - 1
            If glTradesDB(z).Bat = iBat And glTradesDB(z).Team = glBattersDB(iBat).Team Then
                'if a trade was the most recent trade and a trade was just found
                If glTradesDB(z).Trans = 0 Then
                    fIsBatterOnTeam = False
                ElseIf glTradesDB(z).Trans = 1 Then
                    fIsBatterOnTeam = True
                End If
            End If
        Next
    End Function

    Public Function fIsPitcherOnTeam(ByVal iPitch As Integer) As Boolean
        fIsPitcherOnTeam = True
        'Need to see if the pitcher has any other trades to other teams
        For z As Integer = 0 To glTradesDB.Count - 1
            If glTradesDB(z).pitch = iPitch And glTradesDB(z).Team = glPitchersDB(iPitch).Team Then
                'if a trade was the most recent trade and a trade was just found
                If glTradesDB(z).Trans = 0 Then
                    fIsPitcherOnTeam = False
                ElseIf glTradesDB(z).Trans = 1 Then
                    fIsPitcherOnTeam = True
                End If
            End If
        Next
    End Function

    Public Sub ExportTeamCardStats()
        Dim s As String
        CreateDir(glUserPath & "Team_Card_Stats")
        Dim sFileStr As System.IO.FileStream
        Dim sTextStream As System.IO.StreamReader
        ' FileMode.Open needs the list file to exist already; it is read before any output file is
        ' created.
        sFileStr = New System.IO.FileStream(glUserPath & "Team_Card_Stats\" & glYear & "_List.txt", IO.FileMode.Open)
        sTextStream = New System.IO.StreamReader(sFileStr)
        Dim splits() As String
        Try
        Do Until sTextStream.EndOfStream
            s = sTextStream.ReadLine
            ' Fields 1 and 2 are matched against sName and cName and field 3 becomes PrintFlag
            ' through Val, so non-numeric text gives 0; every batter with that name pair is
            ' updated. A line with fewer than four fields raises an error, and Finally still
            ' closes the reader.
            splits = Split(s, ",")
            For x1 As Integer = 1 To glBattersDB.Count - 1
                If splits(1) = glBattersDB(x1).sName And splits(2) = glBattersDB(x1).cName Then
                    glBattersDB(x1).PrintFlag = CInt(Val(splits(3)))
                End If
            Next
        Loop
        Finally
            sTextStream.Close()
            sFileStr.Close()
        End Try

        Dim sFSTrades As System.IO.FileStream
        Dim sWTrades As System.IO.StreamWriter
        ' One trades file collects, across all teams, each batter whose team check says he has
        ' left.
        sFSTrades = New System.IO.FileStream(glUserPath & "Team_Card_Stats\" & glYear & "_Trades.txt", IO.FileMode.Create)
        sWTrades = New System.IO.StreamWriter(sFSTrades)
        For iT1 As Integer = 1 To glTeamsDB.Count - 1
            Dim sFS As System.IO.FileStream
            Dim sW As System.IO.StreamWriter
            sFS = New System.IO.FileStream(glUserPath & "Team_Card_Stats\" & CStr(glTeamsDB(iT1).Year) & "_" & glTeamsDB(iT1).Name & ".txt", IO.FileMode.Create)
            sW = New System.IO.StreamWriter(sFS)
            Dim iIndex As Integer = 0
            Dim iIn() As Integer
            ReDim iIn(0)
            With glBattersDB
                ' On-team batters with PrintFlag 2 go into iIn from index 1; batters off the team
                ' go to the trades file, and other on-team batters are left out.
                For i As Integer = 1 To .Count - 1
                    Dim c As c_BattersDB = glBattersDB(i)
                    If c.Team = iT1 Then
                        If fIsBatterOnTeam(i) Then
                            If c.PrintFlag = 2 Then
                                iIndex += 1
                                ReDim Preserve iIn(iIndex)
                                iIn(iIndex) = i
                            End If
                        Else
                            sWTrades.WriteLine(glTeamsDB(iT1).Name & "," & c.cName & "," & c.sName)
                        End If
                    End If
                    c = Nothing
                Next
            End With
            Dim bFound As Boolean = False
            ' Bubble sort repeating whole passes until one makes no swap, ordering by Real_S(19)
            ' highest first; equal values keep their order.
            Do Until bFound = True
                bFound = True
                For i As Integer = 1 To iIndex - 1
                    If glBattersDB(iIn(i)).Stats.Real_S(19) < glBattersDB(iIn(i + 1)).Stats.Real_S(19) Then
                        Dim x As Integer = iIn(i)
                        iIn(i) = iIn(i + 1)
                        iIn(i + 1) = x
                        bFound = False
                    End If
                Next
            Loop

            With glBattersDB

                For i As Integer = 1 To iIndex
                    Dim c = glBattersDB(iIn(i))
                    Dim sName = c.sName
                    ' A sName shared with another listed batter on this team is swapped for the
                    ' initials form, so both Smiths print as initial plus surname.
                    For x = 1 To iIndex
                        If x <> i Then
                            If sName = glBattersDB(iIn(x)).sName Then
                                sName = fGetInitials(c.UID)
                            End If
                        End If
                    Next
                    For x = 1 To 9
                        sName += "," & CStr(c.Stats.Real_S(x))
                    Next
                    ' Rounded to three places and printed with no leading zero, e.g. 0.2854
                    ' becomes .285.
                    sName += "," & Format(Math.Round(c.Stats.Real_S(19), 3), "#.##0")
                    ' The last field is 1 when fIsTeamCardBatter returns False, otherwise 0.
                    If Not fIsTeamCardBatter(iIn(i)) Then
                        sName += ",1"
                    Else
                        sName += ",0"
                    End If
                    sW.WriteLine(sName)
                    c = Nothing
                Next
            End With
            sW.WriteLine("<Pitchers>")
            iIndex = 0
            ReDim iIn(0)
            With glPitchersDB
                For i As Integer = 1 To .Count - 1
                    Dim c = glPitchersDB(i)
                    If .Item(i).Team = iT1 Then
                        ' Pitchers qualify when Real_S(8) divided by three and truncated is at
                        ' least 20: 60 qualifies, 59 gives 19 and does not. PrintFlag is not
                        ' checked and departed pitchers are not written to the trades file.
                        If Int(.Item(i).Stats.Real_S(8) / 3) > 19 Then
                            If fIsPitcherOnTeam(i) Then
                                iIndex += 1
                                ReDim Preserve iIn(iIndex)
                                iIn(iIndex) = i
                            End If
                        End If
                    End If
                    c = Nothing
                Next
            End With
            Do
                bFound = True
                For i As Integer = 1 To iIndex - 1
                    ' Same descending bubble sort, keyed on Real_S(8).
                    If glPitchersDB(iIn(i)).Stats.Real_S(8) < glPitchersDB(iIn(i + 1)).Stats.Real_S(8) Then
                        Dim x As Integer = iIn(i)
                        iIn(i) = iIn(i + 1)
                        iIn(i + 1) = x
                        bFound = False
                    End If
                Next
            Loop Until bFound

            With glPitchersDB
                For i As Integer = 1 To iIndex
                    Dim c = .Item(iIn(i))
                    Dim sName = c.sName
                    For x = 1 To iIndex
                        If x <> i Then
                            If sName = glPitchersDB(iIn(x)).sName Then
                                sName = fGetInitials(c.UID)
                            End If
                        End If
                    Next
                    sName += "," & CStr(c.Stats.Real_S(3))
                    sName += "," & CStr(c.Stats.Real_S(4))
                    sName += "," & CStr(c.Stats.Real_S(5))
                    ' Printed truncated after dividing by three, as in the filter above.
                    sName += "," & CStr(Int(c.Stats.Real_S(8) / 3))
                    sName += "," & CStr(c.Stats.Real_S(9))
                    sName += "," & CStr(c.Stats.Real_S(13))
                    sName += "," & CStr(c.Stats.Real_S(12))
                    sName += "," & CStr(c.Stats.Real_S(1))
                    sName += "," & CStr(c.Stats.Real_S(2))
                    ' e.g. 3.456 prints as 3.46 and 0.5 as .50.
                    sName += "," & Format(c.Stats.Real_S(24), "#.#0")
                    sW.WriteLine(sName)
                    c = Nothing
                Next
            End With
            sW.Close()
            sFS.Close()
            sFS.Dispose()
            sW.Dispose()
        Next iT1
        sWTrades.Close()
        sFSTrades.Close()
        sWTrades.Dispose()
        sFSTrades.Dispose()
        MsgBox("Done")
    End Sub

    Public Function fGetInitials(ByVal iUID As Integer) As String
        fGetInitials = ""
        With glUIDDB(iUID)
            ' A cName ending in a period is kept whole, e.g. J.R. and Smith give J.R.Smith;
            ' otherwise John and Smith give J.Smith.
            If Right(.cName, 1) = "." Then
                fGetInitials = Trim(.cName) & Trim(.sName)
            Else
                fGetInitials = Left(.cName, 1) & "." & Trim(.sName)
            End If
        End With
    End Function
    Public Function fIsTeamCardBatter(ByVal sB As Integer) As Boolean
        Dim iX As Integer
        Dim iIP As Integer = 0

        ' Any value above zero in RealF_S(1, 2 to 9) returns True at once.
        For iX = 2 To 9
            If glBattersDB(sB).Stats.RealF_S(1, iX) > 0 Then
                Return True
            End If
        Next

        Dim iP As Integer = 1
        ' Otherwise the first pitcher record with the same trimmed UIDS, year and team supplies
        ' Real_T(11) divided by three; CInt rounds it, so 1 gives 0 and 2 gives 1.
        For iP = 1 To glPitchersDB.Count - 1
            If Trim(glPitchersDB(iP).UIDS) = Trim(glBattersDB(sB).UIDS) Then
                If glPitchersDB(iP).Year = glBattersDB(sB).Year Then
                    If glPitchersDB(iP).Team = glBattersDB(sB).Team Then
                        iIP = CInt(glPitchersDB(iP).Stats.Real_T(11) / 3)
                        Exit For
                    End If
                End If
            End If
        Next
        ' No matching pitcher, or a rounded value of 0, also returns True; only a matching pitcher
        ' with a nonzero value returns False.
        If iIP = 0 Then
            Return True
        Else
            Return False
        End If
    End Function
End Module
