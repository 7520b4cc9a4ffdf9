' Applies one-off corrections to a loaded season, plus a text round trip of batter team
' assignments. Most routines read a comma-separated file from the program's data\fix folder, find
' matching records in the global pitcher, batter, team, park or schedule lists, and overwrite
' fields in place. Several record a flag in glSeasonOptions and write it to the season's
' SeasonOptions.xml with LSxml, and some also rewrite the changed list with LSBinary; Fix1957,
' Fix1969 and Fix1970DD change memory only. Most list loops start at index 1, so slot 0 is never
' touched.
Imports System.Collections.ObjectModel

Partial Module file_LoadSaveSeason
    ''' <summary>
    ''' Sets each matching 2024 pitcher's Start, StartBonus, Relief, ReliefBonus and BF from the
    ''' 2024 fix file, then saves the options so the work is skipped next time.
    ''' </summary>
    Public Sub Fix2024Pitchers()
        If glSeasonOptions.Fix2024 Then Exit Sub
        ' The flag is raised before the file check, so a missing file still makes later calls in
        ' this session exit at once. The flag reaches disk only through the save at the end, after
        ' the file has been read.
        glSeasonOptions.Fix2024 = True
        Dim sFile As String
        sFile = glPath & "data\fix\2024 PitcherFix.txt"
        If IO.File.Exists(sFile) = False Then Exit Sub
        Dim myStream As IO.StreamReader
        Dim fStream As New IO.FileStream(sFile, IO.FileMode.Open, IO.FileAccess.Read)
        myStream = New IO.StreamReader(fStream)
        Do Until myStream.EndOfStream
            Dim sLine() As String
            ' Each line needs at least eight fields: first name, last name, team short name, then
            ' five numbers. Val turns text such as "12x" into 12 and empty text into 0.
            sLine = Split(myStream.ReadLine, ",")
            Dim t As Boolean = False
            ' Linear scan per line. Exit For stops at the first pitcher that matches on year, both
            ' names and team short name, so at most one record changes per line.
            For s As Integer = 1 To glPitchersDB.Count - 1
                With glPitchersDB(s)
                    If .Year = 2024 Then
                        If .cName = sLine(0) Then
                            If .sName = sLine(1) Then
                                If glTeamsDB(.Team).sName = sLine(2) Then
                                    t = True : .Start = CInt(Val(sLine(3))) : .StartBonus = CInt(Val(sLine(4))) : .Relief = CInt(Val(sLine(5))) : .ReliefBonus = CInt(Val(sLine(6))) : .BF = CInt(Val(sLine(7)))
                                    Exit For
                                End If
                            End If
                        End If
                    End If
                End With
            Next
        Loop
        myStream.Close()
        fStream.Close()
        LSxml(glSeasonOptions, glUserPath & "seasons\" & Trim(glYear) & "\SeasonOptions.xml", False)
    End Sub
    ''' <summary>
    ''' Same procedure as Fix2024Pitchers, using the 2023 file, the 2023 flag and year 2023.
    ''' </summary>
    Public Sub Fix2023Pitchers()
        If glSeasonOptions.Fix2023 Then Exit Sub
        glSeasonOptions.Fix2023 = True
        Dim sFile As String
        sFile = glPath & "data\fix\2023 PitcherFix.txt"
        If IO.File.Exists(sFile) = False Then Exit Sub
        Dim myStream As IO.StreamReader
        Dim fStream As New IO.FileStream(sFile, IO.FileMode.Open, IO.FileAccess.Read)
        myStream = New IO.StreamReader(fStream)
        Do Until myStream.EndOfStream
            Dim sLine() As String
            sLine = Split(myStream.ReadLine, ",")
            Dim t As Boolean = False
            For s As Integer = 1 To glPitchersDB.Count - 1
                With glPitchersDB(s)
                    If .Year = 2023 Then
                        If .cName = sLine(0) Then
                            If .sName = sLine(1) Then
                                If glTeamsDB(.Team).sName = sLine(2) Then
                                    t = True : .Start = CInt(Val(sLine(3))) : .StartBonus = CInt(Val(sLine(4))) : .Relief = CInt(Val(sLine(5))) : .ReliefBonus = CInt(Val(sLine(6))) : .BF = CInt(Val(sLine(7)))
                                    Exit For
                                End If
                            End If
                        End If
                    End If
                End With
            Next
        Loop
        myStream.Close()
        fStream.Close()
        LSxml(glSeasonOptions, glUserPath & "seasons\" & Trim(glYear) & "\SeasonOptions.xml", False)
    End Sub
    ''' <summary>
    ''' Writes one "UIDS,Team" line for each batter whose Team is above zero, replacing any existing
    ''' Bra.txt in the user folder; ImportBRA reads the same format back.
    ''' </summary>
    Public Sub ExportBRA()
        Dim sFile As String
        sFile = glUserPath & "Bra.txt"
        Dim myStream As IO.StreamWriter
        Dim fStream As New IO.FileStream(sFile, IO.FileMode.Create, IO.FileAccess.Write)
        myStream = New IO.StreamWriter(fStream)
        For s As Integer = 1 To glBattersDB.Count - 1
            If glBattersDB(s).Team > 0 Then myStream.WriteLine(glBattersDB(s).UIDS & "," & glBattersDB(s).Team)
        Next
        myStream.Close()
        fStream.Close()
    End Sub
    ''' <summary>
    ''' Reads Bra.txt written by ExportBRA. The file must exist, because opening it with
    ''' FileMode.Open throws otherwise. Batters not listed keep their current team.
    ''' </summary>
    Public Sub ImportBRA()
        Dim sFile As String
        sFile = glUserPath & "Bra.txt"
        Dim myStream As IO.StreamReader
        Dim fStream As New IO.FileStream(sFile, IO.FileMode.Open, IO.FileAccess.Read)
        myStream = New IO.StreamReader(fStream)
        Do Until myStream.EndOfStream
            Dim sLine() As String
            sLine = Split(myStream.ReadLine, ",")
            ' There is no Exit For, so every batter with that UIDS gets the team. A batter with a
            ' CrossPitcher index above zero also moves that pitcher, which keeps the paired
            ' records on the same team.
            For s As Integer = 1 To glBattersDB.Count - 1
                If glBattersDB(s).UIDS = sLine(0) Then
                    glBattersDB(s).Team = CInt(Val(sLine(1)))
                    If glBattersDB(s).CrossPitcher > 0 Then
                        glPitchersDB(glBattersDB(s).CrossPitcher).Team = CInt(Val(sLine(1)))
                    End If
                End If
            Next
        Loop
        myStream.Close()
        fStream.Close()
    End Sub
    ''' <summary>
    ''' Runs once per season, guarded by the FixRF9 flag, over every record in both glPstatsF and
    ''' glPTstatsF and every conference column from 0 to glConfDB.Count - 1.
    ''' </summary>
    Sub FixRF9()
        If glSeasonoptions.FixRF9 = False Then
            glSeasonoptions.FixRF9 = True
            For X As Integer = 1 To glPstatsF.Count - 1
                For Z As Integer = 0 To glConfDB.Count - 1
                    ' The backfill runs before CalcRF9 is called on the same record and column.
                    ' For example, when column 25 is 0 and column 11 is 7, column 25 becomes 21.
                    If glPstatsF(X).Data(25, Z) = 0 Then glPstatsF(X).Data(25, Z) = glPstatsF(X).Data(11, Z) * 3
                    glPstatsF(X).Data(13, Z) = CalcRF9(glPstatsF(X), Z)
                Next
            Next
            For X As Integer = 1 To glPTstatsF.Count - 1
                For Z As Integer = 0 To glConfDB.Count - 1
                    If glPTstatsF(X).Data(25, Z) = 0 Then glPTstatsF(X).Data(25, Z) = glPTstatsF(X).Data(11, Z) * 3
                    glPTstatsF(X).Data(13, Z) = CalcRF9(glPTstatsF(X), Z)
                Next
            Next
            LSxml(glSeasonOptions, glUserPath & "seasons\" & Trim(glYear) & "\SeasonOptions.xml", False)
        End If
    End Sub
    ''' <summary>
    ''' Computes a league balk setting as a weighted average of per-year values in data\balks.txt.
    ''' Each pitcher's weight is Real_S(8). The flag is set unconditionally, and the file must
    ''' exist.
    ''' </summary>
    Sub FixBalks()
        glSeasonoptions.FixBalks = True
        Dim sFile As String
        sFile = glPath & "data\balks.txt"

        Dim SbDB(300) As Integer
        Dim myStream As IO.StreamReader
        Dim fStream As New IO.FileStream(sFile, IO.FileMode.Open, IO.FileAccess.Read)
        myStream = New IO.StreamReader(fStream)
        Dim tSB As Single, tAB As Single
        tSB = 0 : tAB = 0
        ' Reads exactly 126 lines, one for each year from 1890 to 2015. The second field goes into
        ' SbDB(1) through SbDB(126), so year 1890 maps to index 1 and year 2015 to index 126.
        For X As Integer = 1890 To 2015
            Dim sLine() As String = Split(myStream.ReadLine, ",")
            SbDB(X - 1889) = CInt(Val(sLine(1)))
        Next X
        myStream.Close()
        fStream.Close()
        For X As Integer = 1 To glPitchersDB.Count - 1
            tAB += glPitchersDB(X).Stats.Real_S(8) 'Bf
            Dim Y As Integer = glPitchersDB(X).Year
            ' Years before 1890 use the 1890 value, so a year such as 1885 still lands on index 1.
            If Y < 1890 Then Y = 1890
            tSB += glPitchersDB(X).Stats.Real_S(8) * SbDB(Y - 1889)
        Next X

        ' Two pitchers weighing 100 and 300, with year values 2 and 4, give (200 + 1200) / 400 =
        ' 3.5. CInt rounds half to even, so the result is 4.
        glSeasonoptions.Balk = CInt(tSB / tAB)
        LSxml(glSeasonoptions, glUserPath & "seasons\" & Trim(glYear) & "\SeasonOptions.xml", False)
    End Sub
    ''' <summary>
    ''' Same matching and field updates as Fix2024Pitchers, for 1941 pitchers. It has no early exit
    ''' on its flag, so every call re-applies the file.
    ''' </summary>
    Sub Fix1941P()
        Dim sFile As String
        sFile = glPath & "data\fix\1941 PitcherFix.txt"
        If IO.File.Exists(sFile) = False Then Exit Sub
        Dim myStream As IO.StreamReader
        Dim fStream As New IO.FileStream(sFile, IO.FileMode.Open, IO.FileAccess.Read)
        myStream = New IO.StreamReader(fStream)
        Do Until myStream.EndOfStream
            Dim sLine() As String
            sLine = Split(myStream.ReadLine, ",")
            Dim t As Boolean = False
            For s As Integer = 1 To glPitchersDB.Count - 1
                With glPitchersDB(s)
                    If .Year = 1941 Then
                        If .cName = sLine(0) Then
                            If .sName = sLine(1) Then
                                If glTeamsDB(.Team).sName = sLine(2) Then
                                    t = True : .Start = CInt(Val(sLine(3))) : .StartBonus = CInt(Val(sLine(4))) : .Relief = CInt(Val(sLine(5))) : .ReliefBonus = CInt(Val(sLine(6))) : .BF = CInt(Val(sLine(7)))
                                    Exit For
                                End If
                            End If
                        End If
                    End If
                End With
            Next
        Loop
        myStream.Close()
        fStream.Close()
        LSxml(glSeasonOptions, glUserPath & "seasons\" & Trim(glYear) & "\SeasonOptions.xml", False)
        ' This assignment comes after the LSxml call, so the saved options do not include it until
        ' a later save.
        glSeasonOptions.Fix1941P = True
    End Sub
    ''' <summary>
    ''' For each 2022 team, re-reads Fix2022Records.txt and copies the second field of any line
    ''' whose first field equals the team's Name into DivString. When several lines match, the last
    ''' one wins. The file must exist if any 2022 team is present.
    ''' </summary>
    Sub Fix2022()
        glSeasonOptions.Fix2022 = True

        Dim I As Boolean
        I = False

        For X As Integer = 1 To glTeamsDB.Count - 1
            With glTeamsDB(X)
                If .Year = 2022 Then
                    Dim Has As Boolean
                    Has = False
                    I = True
                    Dim sFile As String
                    sFile = glPath & "data\fix\Fix2022Records.txt"
                    Dim myStream As IO.StreamReader
                    Dim fStream As New IO.FileStream(sFile, IO.FileMode.Open, IO.FileAccess.Read)
                    myStream = New IO.StreamReader(fStream)
                    Do Until myStream.EndOfStream
                        Dim sLine() As String
                        sLine = Split(myStream.ReadLine, ",")
                        If .Name = sLine(0) Then
                            .DivString = sLine(1)
                            Has = True
                        End If
                    Loop
                    myStream.Close()
                    fStream.Close()
                End If
            End With
        Next
        LSxml(glSeasonOptions, glUserPath & "seasons\" & Trim(glYear) & "\SeasonOptions.xml", False)
        ' Teams.re4 is rewritten only when at least one 2022 team was found.
        If I Then
            LSBinary(glTeamsDB, glUserPath & "seasons\" & Trim(glYear) & "\Teams.re4", False)
        End If
    End Sub
    ''' <summary>
    ''' Sets Relief and ReliefBonus for pitchers who also appear as a batter with the same UIDS, the
    ''' same team and SeasonCode "DBDD". Each line holds the UIDS, the two values and the team short
    ''' name.
    ''' </summary>
    Sub FixDBDD()
        glSeasonOptions.DBDDFix = True

        Dim sFile As String
        sFile = glPath & "data\fix\FixDBDD.txt"
        Dim I As Boolean
        Dim myStream As IO.StreamReader
        Dim fStream As New IO.FileStream(sFile, IO.FileMode.Open, IO.FileAccess.Read)
        myStream = New IO.StreamReader(fStream)
        Do Until myStream.EndOfStream
            Dim sLine() As String
            sLine = Split(myStream.ReadLine, ",")
            I = False
            For X As Integer = 1 To glPitchersDB.Count - 1
                With glPitchersDB(X)
                    Dim B As Boolean
                    B = False
                    ' The batter scan runs for every pitcher on every line, so cost grows as lines
                    ' × pitchers × batters.
                    For Z As Integer = 1 To glBattersDB.Count - 1
                        With glBattersDB(Z)
                            If .UIDS = glPitchersDB(X).UIDS And .Team = glPitchersDB(X).Team And .SeasonCode = "DBDD" Then B = True : Exit For
                        End With
                    Next
                    ' Because And does not short-circuit, glTeamsDB(.Team) is evaluated for every
                    ' pitcher, even when the UIDS differs. Only the first qualifying pitcher per
                    ' line is changed.
                    If .UIDS = sLine(0) And glTeamsDB(.Team).sName = sLine(3) And B = True Then
                        I = True
                        .Relief = CInt(Val(sLine(1))) : .ReliefBonus = CInt(Val(sLine(2)))
                        Exit For
                    End If
                End With
            Next
        Loop
        myStream.Close()
        fStream.Close()
        LSxml(glSeasonoptions, glUserPath & "seasons\" & Trim(glYear) & "\SeasonOptions.xml", False)
        ' Both the options and the pitcher list are saved, so the updated relief values persist
        ' for the season.
        LSBinary(glPitchersDB, glUserPath & "seasons\" & Trim(glYear) & "\Pitchers.re4", False)
    End Sub
    Public Sub ExportKC()
    End Sub
    ''' <summary>
    ''' Acts only when glYear is exactly "1957". For each 1957 team with a matching trimmed name in
    ''' DPFix_1957.txt, sets Real_F(6, 0); if several lines match, the last one wins. Nothing is
    ''' saved here.
    ''' </summary>
    Sub Fix1957()
        If glYear <> "1957" Then Exit Sub

        For X As Integer = 1 To glTeamsDB.Count - 1
            With glTeamsDB(X)
                If .Year = 1957 Then
                    Dim sFile As String
                    sFile = glPath & "data\fix\DPFix_1957.txt"
                    If IO.File.Exists(sFile) Then
                        Dim myStream As IO.StreamReader
                        Dim fStream As New IO.FileStream(sFile, IO.FileMode.Open, IO.FileAccess.Read)
                        myStream = New IO.StreamReader(fStream)
                        Do Until myStream.EndOfStream
                            Dim sLine() As String
                            sLine = Split(myStream.ReadLine, ",")
                            If Trim(sLine(0)) = Trim(glTeamsDB(X).Name) Then
                                glTeamsDB(X).Real_F(6, 0) = CSng(Val(sLine(1)))
                            End If
                        Loop
                        myStream.Close()
                        fStream.Close()
                        myStream.Dispose()
                        fStream.Dispose()
                    End If
                End If
            End With
        Next
    End Sub
    ''' <summary>
    ''' Loads reference 1969 pitchers and batters, moves eleven listed games to one park, and copies
    ''' matrices and fielding from the reference records onto matching 1969 players.
    ''' </summary>
    Sub Fix1969()
        glSeasonoptions.Fix1969 = 1
        Dim P1969 As New Collection(Of c_PitchersDB), B1969 As New Collection(Of c_BattersDB)
        LSBinary(P1969, glPath & "data\fix\1969_Pitchers.rep", True)
        LSBinary(B1969, glPath & "data\fix\1969_Batters.rep", True)
        Dim PK As Integer
        ' PK stays 0 when no 1969 Chicago park named County Stadium is found.
        For X As Integer = 0 To glParkDB.Count - 1
            With glParkDB(X)
                If Trim(.City) = "Chicago" And Trim(.PName(0)) = "County Stadium" And .Year = 1969 Then PK = X : Exit For
            End With
        Next
        Dim myStream As IO.StreamReader
        Dim fStream As New IO.FileStream(glPath & "data\fix\ScheduleFix_1969.txt", IO.FileMode.Open, IO.FileAccess.Read)
        myStream = New IO.StreamReader(fStream)
        Dim V As Integer = 0
        Dim sLine() As String
        ' First pass: V counts how many of the 11 lines (day, month, team 0, team 1) match a
        ' scheduled game. Later code depends on there being 11 lines.
        For I As Integer = 1 To 11
            sLine = Split(myStream.ReadLine, ",")
            For X As Integer = 1 To glScheduleDB.Count - 1
                With glScheduleDB(X)
                    If .Day = Val(sLine(0)) Then
                        If .Month = Val(sLine(1)) Then
                            If .Team(0) = Val(sLine(2)) Then
                                If .Team(1) = Val(sLine(3)) Then
                                    V += 1
                                    Exit For
                                End If
                            End If
                        End If
                    End If
                End With
            Next
        Next
        myStream.Close() : fStream.Close()
        ' The schedule is changed only if all 11 games exist. Every game's GamePark is then reset
        ' to 0, and only the listed games receive PK.
        If V = 11 Then
            For X As Integer = 1 To glScheduleDB.Count - 1
                glScheduleDB(X).GamePark = 0
            Next
            fStream = New IO.FileStream(glPath & "data\fix\ScheduleFix_1969.txt", IO.FileMode.Open, IO.FileAccess.Read)
            myStream = New IO.StreamReader(fStream)
            For I As Integer = 1 To 11
                sLine = Split(myStream.ReadLine, ",")
                For X As Integer = 1 To glScheduleDB.Count - 1
                    With glScheduleDB(X)
                        If .Day = Val(sLine(0)) Then
                            If .Month = Val(sLine(1)) Then
                                If .Team(0) = Val(sLine(2)) Then
                                    If .Team(1) = Val(sLine(3)) Then
                                        glScheduleDB(X).GamePark = PK
                                        Exit For
                                    End If
                                End If
                            End If
                        End If
                    End With
                Next
            Next
            myStream.Close() : fStream.Close()
        End If
        For X As Integer = 1 To glPitchersDB.Count - 1
            With glPitchersDB(X)
                If .Year = 1969 Then
                    ' V is reused here as the loop variable. Every reference entry is checked, so
                    ' if several share a player's trimmed names, the last one's values stay.
                    For V = 0 To P1969.Count - 1
                        If Trim(.sName) = Trim(P1969(V).sName) And Trim(.cName) = Trim(P1969(V).cName) Then
                            For I As Integer = 0 To 6
                                For Z As Integer = 0 To 6
                                    .Matrix(I, Z) = P1969(V).Matrix(I, Z)
                                    .Matrix1(I, Z) = P1969(V).Matrix1(I, Z)
                                Next
                            Next
                            ' Pitchers copy the four fields of their single Fielding record.
                            ' Batters, below, copy the four fields for each of ten Fielding slots.
                            For I As Integer = 0 To 9
                                .Fielding.Arm = P1969(V).Fielding.Arm
                                .Fielding.Def = P1969(V).Fielding.Def
                                .Fielding.FError = P1969(V).Fielding.FError
                                .Fielding.Fav = P1969(V).Fielding.Fav
                            Next
                        End If
                    Next
                End If
            End With
        Next
        For X As Integer = 1 To glBattersDB.Count - 1
            With glBattersDB(X)
                If .Year = 1969 Then
                    For V = 0 To B1969.Count - 1
                        If Trim(.sName) = Trim(B1969(V).sName) And Trim(.cName) = Trim(B1969(V).cName) Then
                            For I As Integer = 0 To 6
                                For Z As Integer = 0 To 6
                                    .Matrix(I, Z) = B1969(V).Matrix(I, Z)
                                    .Matrix1(I, Z) = B1969(V).Matrix1(I, Z)
                                Next
                            Next
                            For I As Integer = 0 To 9
                                .Fielding(I).Arm = B1969(V).Fielding(I).Arm
                                .Fielding(I).Def = B1969(V).Fielding(I).Def
                                .Fielding(I).FError = B1969(V).Fielding(I).FError
                                .Fielding(I).Fav = B1969(V).Fielding(I).Fav
                            Next
                        End If
                    Next
                End If
            End With
        Next
    End Sub
    ''' <summary>
    ''' Overwrites Bats and the Matrix, Matrix1, MatrixRL and MatrixBP grids (7 × 7 each) of every
    ''' batter that matches a reference card on trimmed names and year. Any year qualifies. Nothing
    ''' is saved here.
    ''' </summary>
    Sub Fix1970DD()
        Dim E As New Collection(Of c_BattersDB)
        LSBinary(E, glPath & "data\fix\fix_cards_B_1970DD.re4", True)
        For X As Integer = 1 To glBattersDB.Count - 1
            With glBattersDB(X)
                For Z As Integer = 0 To E.Count - 1
                    ' The reference Year is trimmed and converted with CDbl, which throws when the
                    ' text is not numeric.
                    If Trim(.sName) = Trim(E(Z).sName) And Trim(.cName) = Trim(E(Z).cName) And .Year = CDbl(Trim(E(Z).Year)) Then
                        .Bats = E(Z).Bats
                        For V As Integer = 0 To 6
                            For J As Integer = 0 To 6
                                .Matrix(V, J) = E(Z).Matrix(V, J)
                                .Matrix1(V, J) = E(Z).Matrix1(V, J)
                            Next J
                        Next V
                        For V As Integer = 0 To 6
                            For J As Integer = 0 To 6
                                .MatrixRL(V, J) = E(Z).MatrixRL(V, J)
                            Next J
                        Next V
                        For V As Integer = 0 To 6
                            For J As Integer = 0 To 6
                                .MatrixBP(V, J) = E(Z).MatrixBP(V, J)
                            Next J
                        Next V
                    End If
                Next
            End With
        Next
    End Sub
End Module
