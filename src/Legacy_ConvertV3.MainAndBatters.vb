' Converts a season's text export (UID, misc and batter files) and a few fixed data files into the
' program's global lists, line by line. Each reader opens its file, takes a record count from the
' first line where there is one, builds one object per record from the lines that follow, and
' appends it. glUIDDB, glBattersDB and glGenericPC keep an empty object at index 0, so real
' records start at index 1. For the "2030" folder, LegacyConvertUID looks up glBattersDB, so
' LegacyConvertBatters must run first. Every reader depends on exact line or field order: one
' missing or extra value shifts every field after it.
Option Strict Off
Option Explicit On

Partial Module Legacy_ConvertV3
    ''' <summary>
    ''' Fills glUIDDB with blank c_UIDDB objects, one per count in the file's first line, and reads
    ''' nothing else from the file. Unlike LegacyConvertUID, it adds no index-0 placeholder.
    ''' </summary>
    Public Sub LegacyConvert()

        Dim fs As New IO.FileStream(glUserPath & "Seasons\" & glYear & "\Export_V4\UID.txt", IO.FileMode.Open, IO.FileAccess.Read)
        Dim sr As IO.StreamReader
        Dim i As Integer
        Dim j As Integer
        Dim tempDB As c_UIDDB

        glUIDDB.Clear()

        sr = New IO.StreamReader(fs)

        ' Val returns 0 for a blank or non-numeric line, so the loop then adds nothing.
        i = CInt(Val(sr.ReadLine))
        For j = 1 To i
            tempDB = New c_UIDDB
            glUIDDB.Add(tempDB)
        Next j

        sr.Close()
        fs.Close()
        sr.Dispose()
        fs.Dispose()

    End Sub
    ''' <summary>
    ''' Rebuilds glUIDDB from UID.txt, with one comma-separated record per line, then hands the
    ''' finished list to ResetUIDs and SetRealUIDNames.
    ''' </summary>
    Public Sub LegacyConvertUID()

        Dim fs As New IO.FileStream(glUserPath & "Seasons\" & glYear & "\Export_V4\UID.txt", IO.FileMode.Open, IO.FileAccess.Read)
        Dim sr As IO.StreamReader
        Dim i As Integer
        Dim j As Integer
        Dim tempDB As c_UIDDB
        Dim l As Integer

        Dim s() As String
        Dim q As Integer

        glUIDDB.Clear()
        ' Placeholder at index 0 keeps real records 1-based, which matches the loops elsewhere
        ' that start at 1.
        glUIDDB.Add(New c_UIDDB)

        sr = New IO.StreamReader(fs)

        ' Each record line must hold at least 160 fields: 4 identity fields, 24 team values, 120
        ' fielding values, 2 IDs and 10 FieldIDs. A shorter line raises an index error partway
        ' through filling tempDB.
        i = CInt(Val(sr.ReadLine))
        For j = 1 To i
            tempDB = New c_UIDDB

            ' q is the running field cursor, and each assignment advances it by one, so field
            ' position comes only from the order of the statements below.
            s = Split(sr.ReadLine, ",")
            q = 0
            With tempDB
                .UID = Trim(s(q)) : q += 1
                .cName = Trim(s(q)) : q += 1
                ' A first name of "Temp" is stored as blank.
                If .cName = "Temp" Then .cName = ""
                .sName = Trim(s(q)) : q += 1
                .Year = CInt(Val(s(q))) : q += 1
                ' In the "2030" folder, the record is flagged and its UID is replaced by the UIDS
                ' of the first batter with the same first name, surname and year. With no match,
                ' the UID read from the file stays. This runs before the rename below, so matching
                ' uses the first name as read.
                If glYear = "2030" Then 'raft
                    .bRaft = True
                    ' Starts at 1 to skip the placeholder batter at index 0.
                    For l = 1 To glBattersDB.Count - 1
                        If .cName = glBattersDB(l).cName Then
                            If .sName = glBattersDB(l).sName Then
                                If .Year = glBattersDB(l).Year Then
                                    .UID = glBattersDB(l).UIDS
                                    Exit For
                                End If
                            End If
                        End If
                    Next
                End If

                ' This rename has no year condition, unlike the matching rename in the batter
                ' readers.
                If .cName = "Bobby" And .sName = "Smith" Then .cName = "Bobby Gene"

                ' Four values per team slot, in BT, PT, BS, PS order, for slots 0 to 5, which is
                ' 24 fields.
                For l = 0 To 5
                    .TeamBT(l) = CInt(Val(s(q))) : q += 1
                    .TeamPT(l) = CInt(Val(s(q))) : q += 1
                    .TeamBS(l) = CInt(Val(s(q))) : q += 1
                    .TeamPS(l) = CInt(Val(s(q))) : q += 1
                Next l

                ' The outer loop is the second index, so the file holds all six FT/FS pairs for
                ' FieldID slot 0 before slot 1. That is 10 × 6 × 2 = 120 fields.
                For l = 0 To 9
                    For z = 0 To 5
                        .TeamFT(z, l) = CInt(Val(s(q))) : q += 1
                        .TeamFS(z, l) = CInt(Val(s(q))) : q += 1
                    Next 'z
                Next l

                .BatID = CInt(Val(s(q))) : q += 1
                .PitchID = CInt(Val(s(q))) : q += 1
                For l = 0 To 9
                    .FieldID(l) = CInt(Val(s(q))) : q += 1
                Next l
            End With

            glUIDDB.Add(tempDB)
        Next j

        sr.Close()
        fs.Close()
        sr.Dispose()
        fs.Dispose()

        ' Both calls run only after every record is appended, so they see the complete list.
        Call ResetUIDs()
        Call SetRealUIDNames()

    End Sub
    ''' <summary>
    ''' Replaces glMiscDB with a fresh object and fills it from misc.txt, which has one value per
    ''' line in a fixed order of seven lines.
    ''' </summary>
    Public Sub LegacyConvert_Misc()

        Dim fs As New IO.FileStream(glUserPath & "Seasons\" & glYear & "\Export_V4\misc.txt", IO.FileMode.Open, IO.FileAccess.Read)
        Dim sr As IO.StreamReader
        Dim tempDB As c_MiscDB

        glMiscDB = New c_MiscDB

        sr = New IO.StreamReader(fs)

        tempDB = glMiscDB
        With tempDB
            .StartD = CInt(Val(sr.ReadLine))
            .StartM = CInt(Val(sr.ReadLine))
            .StartY = CInt(Val(sr.ReadLine))
            ' CBool on the raw line accepts "True"/"False" or a numeric string. Any other text
            ' throws.
            .Playoff = CBool(sr.ReadLine)
            .AITeam = CInt(Val(sr.ReadLine))
            ' The password line must still be read so that Draft comes from the seventh line, and
            ' the value is then cleared.
            .Password = sr.ReadLine
            .Password = ""
            .Draft = CBool(sr.ReadLine)
        End With
        tempDB = Nothing

        sr.Close()
        fs.Close()
        sr.Dispose()
        fs.Dispose()

    End Sub
    ''' <summary>
    ''' Optional correction file. Each line is "day,month,name", and every schedule entry on that
    ''' day and month whose Team(0) has that sName gets that team's Park as its GamePark.
    ''' </summary>
    Public Sub Fix2020Season()

        If Not IO.File.Exists(glPath & "Data\2020_fix.txt") Then Exit Sub

        Dim fs As New IO.FileStream(glPath & "Data\2020_fix.txt", IO.FileMode.Open, IO.FileAccess.Read)
        Dim sr As IO.StreamReader
        Dim lDB As c_ScheduleDB
        Dim s() As String

        sr = New IO.StreamReader(fs)

        Do While sr.EndOfStream = False
            s = Split(sr.ReadLine, ",")

            ' Scans from index 1 and does not stop at the first match, so several games on the
            ' same date for the same team are all updated. Cost is lines × schedule size.
            For i = 1 To glScheduleDB.Count - 1
                lDB = glScheduleDB(i)
                If lDB.Day = Val(s(0)) Then
                    If lDB.Month = Val(s(1)) Then
                        ' s(2) is compared as read, untrimmed, so surrounding spaces in the file
                        ' prevent a match.
                        If glTeamsDB(lDB.Team(0)).sName = s(2) Then
                            lDB.GamePark = glTeamsDB(lDB.Team(0)).Park
                        End If
                    End If
                End If
                lDB = Nothing
            Next
        Loop


        sr.Close()
        fs.Close()
        sr.Dispose()
        fs.Dispose()

    End Sub

    ''' <summary>
    ''' Overwrites the stats arrays of batter pID with values from a fixed fix file, then sets two
    ''' profile values. It does nothing if the file is absent, and pID must be a valid index into
    ''' glBattersDB.
    ''' </summary>
    Public Sub FixDeJesus(ByVal pID As Integer)

        If Not IO.File.Exists(glPath & "Data\fix\de jesus.txt") Then Exit Sub

        Dim fs As New IO.FileStream(glPath & "Data\fix\de jesus.txt", IO.FileMode.Open, IO.FileAccess.Read)
        Dim sr As IO.StreamReader
        Dim i = 0
        Dim s = ""

        sr = New IO.StreamReader(fs)
        ' Reads in the same order as the stats block of batters.txt: FieldG 11, Lineup 30, LineupG
        ' 33, Real pairs 82, RealF pairs 462, for 618 lines in all.
        With glBattersDB(pID)
            For z = 0 To 10
                .Stats.FieldG(z) = CInt(Val(sr.ReadLine))
            Next z
            For x = 0 To 9
                For z = 0 To 2
                    .Stats.Lineup(x, z) = CInt(Val(sr.ReadLine))
                Next z
            Next x
            For d = 0 To 10
                For z = 0 To 2
                    .Stats.LineupG(d, z) = CInt(Val(sr.ReadLine))

                    If z = 0 Then
                        z = z
                    End If

                Next z
            Next d
            For z = 0 To 40
                .Stats.Real_T(z) = Val(sr.ReadLine)
                .Stats.Real_S(z) = Val(sr.ReadLine)
            Next z
            For x = 0 To 20
                For z = 0 To 10
                    .Stats.RealF_T(x, z) = Val(sr.ReadLine)
                    .Stats.RealF_S(x, z) = Val(sr.ReadLine)
                Next z
            Next x
            ' Set after reading, so these two values replace whatever the batter had and do not
            ' come from the file.
            .Profile.ScalePA = 692
            .Profile.ScaleFG(6) = 153
        End With

        sr.Close()
        fs.Close()
        sr.Dispose()
        fs.Dispose()

    End Sub

    ''' <summary>
    ''' Rebuilds glBattersDB from batters.txt, where each record is a fixed run of single-value
    ''' lines. With bNew = False, a record is 930 lines. With bNew = True, the 30-line profile block
    ''' is not in the file, so each record is 900 lines.
    ''' </summary>
    Public Sub LegacyConvertBatters(Optional ByVal bNew As Boolean = False)

        Dim fs As New IO.FileStream(glUserPath & "Seasons\" & glYear & "\Export_V4\batters.txt", IO.FileMode.Open, IO.FileAccess.Read)
        Dim sr As IO.StreamReader
        Dim i As Integer
        Dim j As Integer
        Dim x As Integer
        Dim tempDB As c_BattersDB

        glBattersDB.Clear()
        ' Placeholder at index 0, so the first real batter lands at index 1.
        glBattersDB.Add(New c_BattersDB)

        sr = New IO.StreamReader(fs)

        ' The first line is the record count. A non-numeric line gives 0 records.
        i = Val(sr.ReadLine)
        For j = 1 To i
            tempDB = New c_BattersDB
            tempDB.Stats = New c_BatStatsPlayerDB
            ' The _S arrays are sized here, 11×3 and 10×3, because nothing in this reader fills
            ' them.
            ReDim tempDB.Stats.LineupG_S(10, 2)
            ReDim tempDB.Stats.Lineup_S(9, 2)
            ' Each of the 10 fielding slots needs an object before the Def/Arm/FError/Fav
            ' assignments below.
            For x = 0 To 9
                tempDB.Fielding(x) = New c_FieldPlayerDB
            Next x

            With tempDB
                .id = CInt(Val(sr.ReadLine))
                .UID = CInt(Val(sr.ReadLine))
                .UIDS = Trim(sr.ReadLine)
                .Year = CInt(Val(sr.ReadLine))
                .Team = CInt(Val(sr.ReadLine))
                .cName = Trim(sr.ReadLine)
                .sName = Trim(sr.ReadLine)
                ' The rename applies only to the 1962 record with this name pair.
                If .cName = "Bobby" And .sName = "Smith" And .Year = 1962 Then .cName = "Bobby Gene"
                .Steal = Trim(sr.ReadLine)
                .Jump = CInt(Val(sr.ReadLine))
                .Speed = CInt(Val(sr.ReadLine))
                .Bats = CInt(Val(sr.ReadLine))
                .Age = CInt(Val(sr.ReadLine))
                .Bunt = CInt(Val(sr.ReadLine))
                .Pitcher = CInt(Val(sr.ReadLine))
                .PH = CInt(Val(sr.ReadLine))
                .MissedGames = CInt(Val(sr.ReadLine))
                .AIBunt = CInt(Val(sr.ReadLine))
                .ActualG = CInt(Val(sr.ReadLine))
                .Active = CInt(Val(sr.ReadLine))
                .TeamGL = CInt(Val(sr.ReadLine))
                ' Two lines are consumed here, and Games keeps the second. Both reads are needed
                ' to keep later fields aligned.
                .Games = CInt(Val(sr.ReadLine))
                .Games = CInt(Val(sr.ReadLine))
                .AsDH = CInt(Val(sr.ReadLine))
                .TradePct = CInt(Val(sr.ReadLine))
                .OrigTeam = CInt(Val(sr.ReadLine))
                .TeamTrade = CInt(Val(sr.ReadLine))
                .SeasonCode = Trim(sr.ReadLine)

                For x = 0 To 10
                    .Stats.FieldG(x) = CInt(Val(sr.ReadLine))
                Next x
                For x = 0 To 9
                    For y = 0 To 2
                        .Stats.Lineup(x, y) = CInt(Val(sr.ReadLine))
                    Next y
                Next x
                For x = 0 To 10
                    For y = 0 To 2
                        .Stats.LineupG(x, y) = CInt(Val(sr.ReadLine))
                    Next y
                Next x
                For x = 0 To 40
                    .Stats.Real_T(x) = Val(sr.ReadLine)
                    .Stats.Real_S(x) = Val(sr.ReadLine)
                Next x
                For x = 0 To 20
                    For y = 0 To 10
                        .Stats.RealF_T(x, y) = Val(sr.ReadLine)
                        .Stats.RealF_S(x, y) = Val(sr.ReadLine)
                    Next y
                Next x

                ' A 7×7 grid with four lines per cell (value, text, RL, BP), which is 196 lines.
                For x = 0 To 6
                    For y = 0 To 6
                        .Matrix(x, y) = CInt(Val(sr.ReadLine))
                        .Matrix1(x, y) = Trim(sr.ReadLine)
                        .MatrixRL(x, y) = CInt(Val(sr.ReadLine))
                        .MatrixBP(x, y) = CInt(Val(sr.ReadLine))
                    Next y
                Next x

                For x = 0 To 6
                    .HR(x) = CInt(Val(sr.ReadLine))
                Next x
                For x = 0 To 9
                    .Fielding(x).Def = CInt(Val(sr.ReadLine))
                    .Fielding(x).Arm = CInt(Val(sr.ReadLine))
                    .Fielding(x).FError = CInt(Val(sr.ReadLine))
                    ' Val then CBool, so any non-zero number on the line gives True and blank or 0
                    ' gives False.
                    .Fielding(x).Fav = CBool(Val(sr.ReadLine))
                Next x

                ' Profile fields are read only for the older layout. With bNew, Profile keeps its
                ' defaults except for the scale values below.
                If bNew = False Then
                    .Profile.Bunt = CInt(Val(sr.ReadLine))
                    .Profile.HR = CInt(Val(sr.ReadLine))
                    .Profile.Key = CInt(Val(sr.ReadLine))
                    .Profile.NoSub(0) = CInt(Val(sr.ReadLine))
                    .Profile.NoSub(1) = CInt(Val(sr.ReadLine))
                    .Profile.NoSub(2) = CInt(Val(sr.ReadLine))
                    .Profile.NoSub(3) = CInt(Val(sr.ReadLine))
                    .Profile.NoSub(4) = CInt(Val(sr.ReadLine))
                    .Profile.NoSub(5) = CInt(Val(sr.ReadLine))
                    .Profile.PH(0) = CInt(Val(sr.ReadLine))
                    .Profile.PH(1) = CInt(Val(sr.ReadLine))
                    .Profile.PR = CInt(Val(sr.ReadLine))
                    For y = 1 To 9
                        .Profile.DefSub(y) = CInt(Val(sr.ReadLine))
                        .Profile.BlowOut(y) = CInt(Val(sr.ReadLine))
                    Next y
                End If
                ' The scale values are present in both layouts: ScalePA, then ScaleFG 0 to 10.
                .Profile.ScalePA = CSng(Val(sr.ReadLine))
                For y = 0 To 10
                    .Profile.ScaleFG(y) = CSng(Val(sr.ReadLine))
                Next y
                ' Count is taken before the Add below, so ID equals the index the batter will
                ' occupy. For example, the first record gets 1 because only the placeholder is
                ' present.
                .Profile.ID = glBattersDB.Count
                ' In these three folders, the SeasonCode read from the file is replaced by the
                ' folder name.
                If glYear = "1970DD" Then .SeasonCode = "1970DD"
                If glYear = "1960DD" Then .SeasonCode = "1960DD"
                If glYear = "1990DD" Then .SeasonCode = "1990DD"
            End With
            glBattersDB.Add(tempDB)
        Next j

        sr.Close()
        fs.Close()
        sr.Dispose()
        fs.Dispose()

    End Sub
    ''' <summary>
    ''' Loads the generic pitcher-batting list from pitcherbat.net when that file exists, then
    ''' always passes glGenericPC to LSBinary with GenericPC.re4 as the target path.
    ''' </summary>
    Public Sub LegacyConvertGenericPC()

        If IO.File.Exists(glUserPath & "data\pitcherbat.net") Then


            ' Opened with FileMode.Open and no access argument, so the stream requests read/write
            ' access.
            Dim fs As New IO.FileStream(glUserPath & "data\pitcherbat.net", IO.FileMode.Open)
            Dim sr As IO.StreamReader
            Dim i As Integer
            Dim j As Integer
            Dim x As Integer
            Dim tempDB As c_BattersDB

            glGenericPC.Clear()
            glGenericPC.Add(New c_BattersDB)
            sr = New IO.StreamReader(fs)

            ' A count of 0 or a non-numeric first line leaves only the placeholder.
            i = Val(sr.ReadLine)
            For j = 1 To i
                tempDB = New c_BattersDB
                tempDB.Stats = New c_BatStatsPlayerDB
                ReDim tempDB.Stats.LineupG_S(10, 2)
                ReDim tempDB.Stats.Lineup_S(9, 2)
                For x = 0 To 9
                    tempDB.Fielding(x) = New c_FieldPlayerDB
                Next x

                ' Same layout as batters.txt but without any profile or scale lines, so each
                ' record is exactly 888 lines.
                With tempDB
                    .id = CInt(Val(sr.ReadLine))
                    .UID = CInt(Val(sr.ReadLine))
                    .UIDS = Trim(sr.ReadLine)
                    .Year = CInt(Val(sr.ReadLine))
                    .Team = CInt(Val(sr.ReadLine))
                    .cName = Trim(sr.ReadLine)
                    .sName = Trim(sr.ReadLine)
                    If .cName = "Bobby" And .sName = "Smith" And .Year = 1962 Then .cName = "Bobby Gene"
                    .Steal = Trim(sr.ReadLine)
                    .Jump = CInt(Val(sr.ReadLine))
                    .Speed = CInt(Val(sr.ReadLine))
                    .Bats = CInt(Val(sr.ReadLine))
                    .Age = CInt(Val(sr.ReadLine))
                    .Bunt = CInt(Val(sr.ReadLine))
                    .Pitcher = CInt(Val(sr.ReadLine))
                    .PH = CInt(Val(sr.ReadLine))
                    .MissedGames = CInt(Val(sr.ReadLine))
                    .AIBunt = CInt(Val(sr.ReadLine))
                    .ActualG = CInt(Val(sr.ReadLine))
                    .Active = CInt(Val(sr.ReadLine))
                    .TeamGL = CInt(Val(sr.ReadLine))
                    .Games = CInt(Val(sr.ReadLine))
                    .Games = CInt(Val(sr.ReadLine))
                    .AsDH = CInt(Val(sr.ReadLine))
                    .TradePct = CInt(Val(sr.ReadLine))
                    .OrigTeam = CInt(Val(sr.ReadLine))
                    .TeamTrade = CInt(Val(sr.ReadLine))
                    .SeasonCode = Trim(sr.ReadLine)

                    For x = 0 To 10
                        .Stats.FieldG(x) = CInt(Val(sr.ReadLine))
                    Next x
                    For x = 0 To 9
                        For y = 0 To 2
                            .Stats.Lineup(x, y) = CInt(Val(sr.ReadLine))
                        Next y
                    Next x
                    For x = 0 To 10
                        For y = 0 To 2
                            .Stats.LineupG(x, y) = CInt(Val(sr.ReadLine))
                        Next y
                    Next x
                    For x = 0 To 40
                        .Stats.Real_T(x) = Val(sr.ReadLine)
                        .Stats.Real_S(x) = Val(sr.ReadLine)
                    Next x
                    For x = 0 To 20
                        For y = 0 To 10
                            .Stats.RealF_T(x, y) = Val(sr.ReadLine)
                            .Stats.RealF_S(x, y) = Val(sr.ReadLine)
                        Next y
                    Next x

                    For x = 0 To 6
                        For y = 0 To 6
                            .Matrix(x, y) = CInt(Val(sr.ReadLine))
                            .Matrix1(x, y) = Trim(sr.ReadLine)
                            .MatrixRL(x, y) = CInt(Val(sr.ReadLine))
                            .MatrixBP(x, y) = CInt(Val(sr.ReadLine))
                        Next y
                    Next x
                    For x = 0 To 6
                        .HR(x) = CInt(Val(sr.ReadLine))
                    Next x
                    For x = 0 To 9
                        .Fielding(x).Def = CInt(Val(sr.ReadLine))
                        .Fielding(x).Arm = CInt(Val(sr.ReadLine))
                        .Fielding(x).FError = CInt(Val(sr.ReadLine))
                        .Fielding(x).Fav = CBool(Val(sr.ReadLine))
                    Next x

                End With
                glGenericPC.Add(tempDB)
            Next j

            sr.Close()
            fs.Close()
            sr.Dispose()
            fs.Dispose()

        End If
        ' This call runs even when pitcherbat.net is missing, so it receives whatever glGenericPC
        ' already held.
        Call LSBinary(glGenericPC, glPath & "data\GenericPC.re4", False)

    End Sub
End Module
