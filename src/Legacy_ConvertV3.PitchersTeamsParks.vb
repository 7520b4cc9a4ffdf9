' Rebuilds the in-memory pitcher and team lists, and a saved ballpark XML file, from plain-text
' exports in the season's Export_V4 folder. Each text file starts with a record count and then
' lists fields in a fixed order. The readers must take fields in exactly that order, or every
' later value shifts. Pitchers and teams go into the global lists with an empty placeholder at
' index 0, so real records start at index 1. Parks go into a local collection that is saved to
' XML. A separate pass fills RAFT values for parks with year 2030 from a shared data file.
Imports System.Collections.ObjectModel

Partial Module Legacy_ConvertV3
    ''' <summary>
    ''' Reads one line per field, so the bNew flag must match the file's layout: when bNew is True,
    ''' the file has no 13 profile lines and none are read.
    ''' </summary>
    Public Sub LegacyConvertPitchers(Optional bNew As Boolean = False)
        Dim oFS As New IO.FileStream(glUserPath & "Seasons\" & glYear & "\Export_V4\pitchers.txt", IO.FileMode.Open, IO.FileAccess.Read)
        Dim oSR As IO.StreamReader
        Dim iCount As Integer
        Dim iInner As Integer

        glPitchersDB.Clear()
        ' The placeholder at index 0 keeps the list 1-based, and the Profile.ID assignment below
        ' relies on it.
        glPitchersDB.Add(New c_PitchersDB)

        oSR = New IO.StreamReader(oFS)
        iCount = Val(oSR.ReadLine)

        For i = 1 To iCount
            Dim zP As New c_PitchersDB
            zP.Stats = New c_PitchStatsPlayerDB
            zP.Fielding = New c_FieldPlayerDB

            With zP
                .id = Val(oSR.ReadLine)
                .Year = Val(oSR.ReadLine)
                .Team = Val(oSR.ReadLine)
                .cName = Trim(oSR.ReadLine)
                .sName = Trim(oSR.ReadLine)
                ' Replaces the given name for one particular name-and-season match, so that record
                ' gets a longer given name.
                If .cName = "Bobby" And .sName = "Smith" And .Year = 1962 Then
                    .cName = "Bobby Gene"
                End If
                .Steal = Trim(oSR.ReadLine)
                .Jump = Val(oSR.ReadLine)
                .Speed = Val(oSR.ReadLine)
                .BCard = Val(oSR.ReadLine)
                .UID = Val(oSR.ReadLine)
                .UIDS = Trim(oSR.ReadLine)
                .Start = Val(oSR.ReadLine)
                .StartBonus = Val(oSR.ReadLine)
                .Relief = Val(oSR.ReadLine)
                .ReliefBonus = Val(oSR.ReadLine)
                .Throws = Val(oSR.ReadLine)
                .Hold = Val(oSR.ReadLine)
                .wp = Val(oSR.ReadLine)
                .Age = Val(oSR.ReadLine)
                .BatHand = Val(oSR.ReadLine)
                .Bunt = Val(oSR.ReadLine)

                ' This line is read and thrown away, which keeps the stream aligned with the
                ' fields that follow.
                Dim xb As String = oSR.ReadLine

                .BF = Val(oSR.ReadLine)
                .RRLL = Val(oSR.ReadLine)
                .GBFB = Val(oSR.ReadLine)
                .Active = Val(oSR.ReadLine)
                .Games = Val(oSR.ReadLine)
                .TradePct = Val(oSR.ReadLine)
                .OrigTeam = Val(oSR.ReadLine)

                ' The file interleaves the two stats arrays: 41 pairs, so 82 lines, with the T
                ' value before the S value for each index.
                For iInner = 0 To 40
                    .Stats.Real_T(iInner) = Val(oSR.ReadLine)
                    .Stats.Real_S(iInner) = Val(oSR.ReadLine)
                Next iInner

                ' Two 7x7 grids, also interleaved, row by row: 49 pairs, or 98 lines.
                For iInner = 0 To 6
                    For j = 0 To 6
                        .Matrix(iInner, j) = Trim(oSR.ReadLine)
                        .Matrix1(iInner, j) = Trim(oSR.ReadLine)
                    Next j
                Next iInner

                ' Only columns 1 and 2 of HR are filled, for rows 0 to 6, which is 14 lines.
                For iInner = 0 To 6
                    .HR(iInner, 1) = Val(oSR.ReadLine)
                    .HR(iInner, 2) = Val(oSR.ReadLine)
                Next iInner

                .Fielding.Def = Val(oSR.ReadLine)
                .Fielding.Arm = Val(oSR.ReadLine)
                .Fielding.FError = Val(oSR.ReadLine)
                ' Any nonzero value counts as True.
                .Fielding.Fav = Not (Val(oSR.ReadLine) = 0)

                If bNew = False Then
                    .Profile.Closer = Val(oSR.ReadLine)
                    .Profile.HookR = Val(oSR.ReadLine)
                    .Profile.HookS = Val(oSR.ReadLine)
                    .Profile.IBB = Val(oSR.ReadLine)
                    .Profile.LongRelief = Val(oSR.ReadLine)
                    .Profile.MiddleRelief = Val(oSR.ReadLine)
                    .Profile.MopUp = Val(oSR.ReadLine)
                    .Profile.Setup = Val(oSR.ReadLine)
                    .Profile.StarterP = Val(oSR.ReadLine)
                    .Profile.xFace(0) = Val(oSR.ReadLine)
                    .Profile.xFace(1) = Val(oSR.ReadLine)
                    .Profile.ScaleGS = Val(oSR.ReadLine)
                    .Profile.ScaleIP = Val(oSR.ReadLine)
                End If

                ' Runs before the Add, so Count already equals the index this record will take.
                ' With the placeholder, the first pitcher gets ID 1, the second ID 2, and so on.
                .Profile.ID = glPitchersDB.Count


            End With

            glPitchersDB.Add(zP)

        Next i

        oSR.Close()
        oFS.Close()
        oSR.Dispose()
        oFS.Dispose()
    End Sub

    ''' <summary>
    ''' Each team takes four comma-separated lines: batting stats, pitching stats, a fielding grid,
    ''' and then all scalar fields in a fixed column order.
    ''' </summary>
    Public Sub LegacyConvertTeams()
        Dim oFS As New IO.FileStream(glUserPath & "Seasons\" & glYear & "\Export_V4\Teams.txt", IO.FileMode.Open, IO.FileAccess.Read)
        Dim oSR As IO.StreamReader
        Dim iCount As Integer, iInner As Integer
        Dim zP As c_TeamsDB, zNew As c_TeamsDB
        Dim exoData() As String
        Dim iCol As Integer, x As Integer, y As Integer

        glTeamsDB.Clear()
        glTeamsDB.Add(New c_TeamsDB)

        oSR = New IO.StreamReader(oFS)
        iCount = Val(oSR.ReadLine)

        For i = 1 To iCount
            zP = New c_TeamsDB()

            With zP
                zNew = zP

                ' Needs at least 41 comma-separated values. A shorter line throws
                ' IndexOutOfRangeException.
                exoData = Split(oSR.ReadLine, ",")
                For iInner = 0 To 40
                    zNew.Real_B(iInner) = Val(exoData(iInner))
                Next iInner

                exoData = Split(oSR.ReadLine, ",")
                For iInner = 0 To 40
                    zNew.Real_P(iInner) = Val(exoData(iInner))
                Next iInner


                ' iCol starts at -1 and is incremented before use, so the grid is read row-major
                ' from column 0. Cell (x, y) comes from column x*11+y; for example, Real_F(2,3)
                ' reads column 25, and the line needs 231 values.
                exoData = Split(oSR.ReadLine, ",")
                iCol = -1
                For x = 0 To 20
                    For y = 0 To 10
                        iCol += 1
                        zNew.Real_F(x, y) = Val(exoData(iCol))
                    Next y
                Next x

                ' From here on, iCol is advanced after every field, so each assignment takes the
                ' next column in order.
                exoData = Split(oSR.ReadLine, ",")
                iCol = 0

                zNew.Name = exoData(iCol) : iCol += 1
                zNew.Nickname = exoData(iCol) : iCol += 1

                zNew.Year = Val(exoData(iCol)) : iCol += 1
                zNew.Park = Val(exoData(iCol)) : iCol += 1
                zNew.UID = exoData(iCol) : iCol += 1

                zNew.Manager(0) = exoData(iCol) : iCol += 1
                zNew.Manager(1) = exoData(iCol) : iCol += 1
                zNew.Manager(2) = exoData(iCol) : iCol += 1
                zNew.Manager(3) = exoData(iCol) : iCol += 1

                zNew.ManagerW(0) = Val(exoData(iCol)) : iCol += 1
                zNew.ManagerW(1) = Val(exoData(iCol)) : iCol += 1
                zNew.ManagerW(2) = Val(exoData(iCol)) : iCol += 1
                zNew.ManagerW(3) = Val(exoData(iCol)) : iCol += 1

                zNew.ManagerL(0) = Val(exoData(iCol)) : iCol += 1
                zNew.ManagerL(1) = Val(exoData(iCol)) : iCol += 1
                zNew.ManagerL(2) = Val(exoData(iCol)) : iCol += 1
                zNew.ManagerL(3) = Val(exoData(iCol)) : iCol += 1

                zNew.LineupNo = Val(exoData(iCol)) : iCol += 1
                zNew.Rotation(0) = Val(exoData(iCol)) : iCol += 1
                zNew.Rotation(1) = Val(exoData(iCol)) : iCol += 1
                zNew.Rotation(2) = Val(exoData(iCol)) : iCol += 1
                zNew.Rotation(3) = Val(exoData(iCol)) : iCol += 1
                zNew.Rotation(4) = Val(exoData(iCol)) : iCol += 1
                zNew.Rotation(5) = Val(exoData(iCol)) : iCol += 1

                zNew.Lineups(0) = Val(exoData(iCol)) : iCol += 1
                zNew.Lineups(1) = Val(exoData(iCol)) : iCol += 1
                zNew.Lineups(2) = Val(exoData(iCol)) : iCol += 1
                zNew.Lineups(3) = Val(exoData(iCol)) : iCol += 1
                zNew.Lineups(4) = Val(exoData(iCol)) : iCol += 1
                zNew.Lineups(5) = Val(exoData(iCol)) : iCol += 1

                zNew.Setup(0) = Val(exoData(iCol)) : iCol += 1
                zNew.Setup(1) = Val(exoData(iCol)) : iCol += 1
                zNew.Setup(2) = Val(exoData(iCol)) : iCol += 1
                zNew.Setup(3) = Val(exoData(iCol)) : iCol += 1
                zNew.Setup(4) = Val(exoData(iCol)) : iCol += 1
                zNew.Setup(5) = Val(exoData(iCol)) : iCol += 1

                zNew.Closer(0) = Val(exoData(iCol)) : iCol += 1
                zNew.Closer(1) = Val(exoData(iCol)) : iCol += 1
                zNew.Closer(2) = Val(exoData(iCol)) : iCol += 1
                zNew.Closer(3) = Val(exoData(iCol)) : iCol += 1
                zNew.Closer(4) = Val(exoData(iCol)) : iCol += 1
                zNew.Closer(5) = Val(exoData(iCol)) : iCol += 1

                zNew.Conf = Val(exoData(iCol)) : iCol += 1
                zNew.Div = Val(exoData(iCol)) : iCol += 1
                zNew.W = Val(exoData(iCol)) : iCol += 1
                zNew.l = Val(exoData(iCol)) : iCol += 1
                zNew.DivString = exoData(iCol) : iCol += 1
                zNew.Franchise = exoData(iCol) : iCol += 1
                zNew.sName = exoData(iCol) : iCol += 1

                zNew.Profile.EMail = exoData(iCol) : iCol += 1
                ' This still advances iCol, so the column stays consumed and later fields keep
                ' their positions.
                zNew.Profile.EMail = "" : iCol += 1
                zNew.DH = Val(exoData(iCol)) : iCol += 1
                zNew.Control = Val(exoData(iCol)) : iCol += 1
                ' ControlNew is worked out from the file value before Control is overwritten with
                ' 999 on the next line. Reversing the two lines would always give False.
                zNew.ControlNew = zNew.Control = 1

                zNew.Control = 999

                zNew.Games = Val(exoData(iCol)) : iCol += 1
                zNew.Profile.UseProfile = Val(exoData(iCol)) = 1 : iCol += 1
                zNew.Profile.PHProfile = Val(exoData(iCol)) : iCol += 1
                zNew.Profile.PRProfile = Val(exoData(iCol)) : iCol += 1
                zNew.Profile.UseDefprofile = Val(exoData(iCol)) = 1 : iCol += 1
                zNew.Profile.IBBProfile = Val(exoData(iCol)) : iCol += 1
                zNew.Profile.BFBoost = Not Val(exoData(iCol)) = 0 : iCol += 1

                zNew.ForeColour(0) = Val(exoData(iCol)) : iCol += 1
                zNew.ForeColour(1) = Val(exoData(iCol)) : iCol += 1
                zNew.BackColour(0) = Val(exoData(iCol)) : iCol += 1
                zNew.BackColour(1) = Val(exoData(iCol)) : iCol += 1
                zNew.HighColour(0) = Val(exoData(iCol)) : iCol += 1
                zNew.HighColour(1) = Val(exoData(iCol)) : iCol += 1

                ' Season-specific DH overrides run after the file values are read, so they take
                ' precedence over the DH column.
                If glYear = "1970DD" Then
                    If zNew.Conf = 1 And zNew.Year > 1972 Then
                        zNew.DH = 1
                    End If
                End If

                If glYear = "100 Wins" Then
                    If zNew.Year = 1980 Then
                        zNew.DH = 1
                    End If
                End If

            End With

            glTeamsDB.Add(zP)

        Next i

        ' Starts at 1 to skip the placeholder. Reading Setup8(1) throws if the array is missing or
        ' too short, and the handler then gives all three Setup arrays six elements (indices 0 to
        ' 5).
        For i = 1 To glTeamsDB.Count - 1
            Try
                Dim it As Integer = glTeamsDB(i).Setup8(1)
            Catch ex As Exception
                glTeamsDB(i).Setup8 = New Integer(5) {}
                glTeamsDB(i).Setup9 = New Integer(5) {}
                glTeamsDB(i).Setup10 = New Integer(5) {}
            End Try
        Next i

        oSR.Close()
        oFS.Close()
        oSR.Dispose()
        oFS.Dispose()
    End Sub

    ''' <summary>
    ''' Builds a local collection rather than a global one, writes it to Parks.xml in the season
    ''' folder, and only then calls LSParks(True).
    ''' </summary>
    Public Sub LegacyConvertBallparks(Optional bNew As Boolean = False)
        Dim oFS As New IO.FileStream(glUserPath & "Seasons\" & glYear & "\Export_V4\Parks.txt", IO.FileMode.Open, IO.FileAccess.Read)
        Dim oSR As IO.StreamReader
        Dim iCount As Integer, j As Integer
        Dim zP As c_BallParkDB
        Dim exoData() As String
        Dim iCol As Integer
        Dim szFile As String

        Dim BallParkDB As New ObservableCollection(Of c_BallParkDB)

        ' Index 0 is an empty placeholder, the same as in the pitcher and team lists.
        BallParkDB.Add(New c_BallParkDB)

        oSR = New IO.StreamReader(oFS)
        iCount = Val(oSR.ReadLine)


        For i = 1 To iCount
            zP = New c_BallParkDB()

            exoData = Split(oSR.ReadLine, ",")
            iCol = 0

            With zP

                .PName(0) = Trim(exoData(iCol)) : iCol += 1
                .PName(1) = Trim(exoData(iCol)) : iCol += 1
                .City = Trim(exoData(iCol)) : iCol += 1
                ' Drops a trailing "2" from the city, so "Denver2" becomes "Denver".
                If Right(.City, 1) = "2" Then .City = Left(.City, Len(.City) - 1)

                ' Indices 1 to 6 are filled and index 0 is left unset. Each pass reads four
                ' columns, interleaved, so the loop takes 24 columns.
                For j = 1 To 6
                    .Col6L(j) = Val(exoData(iCol)) : iCol += 1
                    .Col6R(j) = Val(exoData(iCol)) : iCol += 1
                    .Col2(j) = Val(exoData(iCol)) : iCol += 1
                    .Col3(j) = Val(exoData(iCol)) : iCol += 1
                Next j
                .Year = Val(exoData(iCol)) : iCol += 1
                .Foul = Val(exoData(iCol)) : iCol += 1
                ' iCol is not advanced here. The bNew branch steps past the Dome column first, and
                ' when bNew is False nothing after it is read.
                .Dome = Val(exoData(iCol)) = 1
                If bNew Then
                    iCol += 1

                    ' Same 24-column interleaved layout as the first block, then one FoulNew
                    ' column. D26 is set to True to mark parks that carry these second values.
                    For j = 1 To 6
                        .Col6LNew(j) = Val(exoData(iCol)) : iCol += 1
                        .Col6RNew(j) = Val(exoData(iCol)) : iCol += 1
                        .Col2New(j) = Val(exoData(iCol)) : iCol += 1
                        .Col3New(j) = Val(exoData(iCol)) : iCol += 1
                    Next j
                    .FoulNew = Val(exoData(iCol))
                    .D26 = True
                End If
            End With

            BallParkDB.Add(zP)

        Next i
        oSR.Close()
        oFS.Close()
        oSR.Dispose()
        oFS.Dispose()

        szFile = glUserPath & "seasons\" & Trim(glYear) & "\"
        LSxml(BallParkDB, szFile & "Parks.xml", False)
        LSParks(True)
    End Sub

    ''' <summary>
    ''' Works on glParkDB in place and reads data\RAFTParks.txt from glPath, not from the user path.
    ''' </summary>
    Public Sub SetRAFTParks()
        For i = 1 To glParkDB.Count - 1
            Dim zPark As c_BallParkDB = glParkDB(i)
            If zPark.Year = 2030 Then
                ' The lookup runs again unless both flags are already True. The file is reopened
                ' for each park that needs it.
                If zPark.bRAFT = False Or zPark.bRaftFixed = False Then
                    Dim xFS As IO.FileStream = Nothing
                    Dim xSR As IO.StreamReader = Nothing
                    Dim arData() As String

                    xFS = New IO.FileStream(glPath & "data\RAFTParks.txt", IO.FileMode.Open, IO.FileAccess.Read)
                    xSR = New IO.StreamReader(xFS)

                    ' Scans the whole file without stopping at a match, so if several lines match
                    ' the name, the last one's values stay. Column 6 holds the park name and
                    ' columns 1 to 4 hold the values.
                    While xSR.EndOfStream = False
                        arData = Split(xSR.ReadLine, ",")
                        If arData(6) = zPark.PName(0) Then
                            Debug.Print(zPark.PName(0))
                            zPark.bRAFT = True
                            zPark.bRaftFixed = True
                            zPark.RAFT_Col2 = Val(arData(1))
                            zPark.RAFT_Col4 = Val(arData(2))
                            zPark.RAFT_Col6_LHB = Val(arData(3))
                            zPark.RAFT_Col6_RHB = Val(arData(4))
                        End If
                    End While
                    xSR.Close()
                    xFS.Close()
                    xSR = Nothing
                    xFS = Nothing
                End If
                ' These three name checks run after the lookup, even when it was skipped, so their
                ' fixed Col6 values override anything read from the file.
                If zPark.PName(0) = "Yankee Stadium" Then
                    zPark.RAFT_Col6_LHB = 13
                End If
                If zPark.PName(0) = "Citizens Bank Park" Then
                    zPark.RAFT_Col6_RHB = 15
                End If
                If zPark.PName(0) = "Great American Ballpark" Then
                    zPark.RAFT_Col6_RHB = 14
                    zPark.RAFT_Col6_LHB = 14
                End If
            End If
            zPark = Nothing
        Next
    End Sub

End Module
