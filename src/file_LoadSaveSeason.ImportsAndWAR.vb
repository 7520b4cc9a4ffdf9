' Fills the global pitcher and batter lists from text files kept under glPath and derives rating
' values from their stat arrays. ImportEH and ImportEHRaft match comma-separated lines to pitchers
' by year and names and set EH and BFBoost. SetPV writes computed figures into the Real_T and
' Real_S arrays and stores pitcher and batter PV values. Export_1970 writes lineup tables to a CSV
' whose column order Fix1970 reads back. GetWAR loads WAR and lineup splits per season year, and
' SetSingleTeamPark links glST to a park entry. Every list loop starts at index 1, so entry 0 of
' each list is never read or changed.
Imports System.Data.SqlClient
Imports System.IO
Imports Ionic.Zip

Partial Module file_LoadSaveSeason
    ''' <summary>
    ''' Reads EH_Full.dat lines of Year,Name,Team and compares them, trimmed and case-insensitive,
    ''' to each pitcher's Year, sName and cName. If the file is missing, nothing changes. Fields 3
    ''' and 4 are read only after the first three match. Val turns text that is not a number into 0.
    ''' Every matching pitcher is updated, and a later line overwrites an earlier one.
    ''' </summary>
    Public Sub ImportEH()
        Dim i As Integer
        Dim j As Integer
        Dim Found() As Boolean
        ' Sized to the pitcher list so that Found(j) lines up with glPitchersDB(j).
        ReDim Found(0 To glPitchersDB.Count - 1)
        Dim Path As String
        Path = glPath & "data\fix\" & "EH_Full.dat"
        If IO.File.Exists(Path) Then
            Dim File As FileStream
            ' Opened read-only. The reader is closed before the stream at the end of the loop.
            File = New FileStream(Path, FileMode.Open, FileAccess.Read)
            Dim Reader As StreamReader
            Reader = New StreamReader(File)
            Dim Items() As String
            While Not Reader.EndOfStream
                'Year,Name,Team,Extra Hits,boost
                Items = Split(Reader.ReadLine, ",")
                For j = 1 To glPitchersDB.Count - 1
                    If Trim(Items(0)) = glPitchersDB(j).Year Then
                        If LCase(Trim(Items(1))) = LCase(Trim(glPitchersDB(j).sName)) Then
                            If LCase(Trim(Items(2))) = LCase(Trim(glPitchersDB(j).cName)) Then
                                glPitchersDB(j).EH = CInt(Val(Items(3)))
                                glPitchersDB(j).BFBoost = CInt(Val(Items(4)))
                                Found(j) = True
                                If LCase(Trim(glPitchersDB(j).sName)) = "schilling" Then
                                    j = j
                                End If
                            End If
                        End If
                    End If
                Next
            End While
            Reader.Close()
            File.Close()
        End If
        For i = 1 To glPitchersDB.Count - 1
            If Found(i) = False Then
            End If
        Next
    End Sub
    ''' <summary>
    ''' Same scheme as ImportEH, but with six fields per line and one more match. Field 1 is
    ''' compared with the name of the team that the pitcher's Team index selects in glTeamsDB. Field
    ''' 2 is compared with sName and field 3 with cName, and EH and BFBoost come from fields 4 and
    ''' 5.
    ''' </summary>
    Public Sub ImportEHRaft()
        Dim i As Integer
        Dim j As Integer
        Dim Found() As Boolean
        ReDim Found(0 To glPitchersDB.Count - 1)
        Dim Path As String
        Path = glPath & "data\fix\" & "EH_Raft.dat"
        If IO.File.Exists(Path) Then
            Dim File As FileStream
            File = New FileStream(Path, FileMode.Open, FileAccess.Read)
            Dim Reader As StreamReader
            Reader = New StreamReader(File)
            Dim Items() As String
            While Not Reader.EndOfStream
                'Year,TeamName,PlayerLastName,TeamCity,ExtraHits,boost
                Items = Split(Reader.ReadLine, ",")
                For j = 1 To glPitchersDB.Count - 1
                    If Trim(Items(0)) = glPitchersDB(j).Year Then
                        ' Only the file field is trimmed here. The team name is lower-cased but
                        ' not trimmed.
                        If LCase(Trim(Items(1))) = LCase(glTeamsDB(glPitchersDB(j).Team).Name) Then
                            If LCase(Trim(Items(2))) = LCase(Trim(glPitchersDB(j).sName)) Then
                                If LCase(Trim(Items(3))) = LCase(Trim(glPitchersDB(j).cName)) Then
                                    glPitchersDB(j).EH = CInt(Val(Items(4)))
                                    glPitchersDB(j).BFBoost = CInt(Val(Items(5)))
                                    Found(j) = True
                                    If LCase(Trim(glPitchersDB(j).sName)) = "schilling" Then
                                        j = j
                                    End If
                                End If
                            End If
                        End If
                    End If
                Next
            End While
            Reader.Close()
            File.Close()
        End If
        For i = 1 To glPitchersDB.Count - 1
            If Found(i) = False Then
            End If
        Next
    End Sub
    ''' <summary>
    ''' Runs once over all pitchers and then over all batters. For each pitcher it computes slot 36,
    ''' slots 30 and 33 to 35, and slots 31 and 32 in both Real_T and Real_S, then sets PV from
    ''' Real_S(32). For each batter it rebuilds PV(0 To 10) from Real_S(26) and fielding ratings.
    ''' </summary>
    Public Sub SetPV()
        Dim i As Integer
        For i = 1 To glPitchersDB.Count - 1
            Dim StatsP As c_PitchStatsPlayerDB
            Dim ERA As Integer
            Dim IP As Single
            Dim PVal As Single
            StatsP = glPitchersDB(i).Stats
            ' ERA is an Integer, so this difference is rounded to a whole number before it joins
            ' the sum.
            ERA = (StatsP.Real_T(9) - StatsP.Real_T(11))
            ' Example: with Real_T(9)=200, (11)=20, (12)=60, (14)=5, (16)=150 and (18)=700, the
            ' sum is 39.6+112.5+180+39 = 371.1, and slot 36 becomes 371.1/700 ≈ 0.530.
            IP = 0.72 * (StatsP.Real_T(12) - StatsP.Real_T(14))
            IP = IP + 0.75 * StatsP.Real_T(16)
            IP = IP + ERA
            IP = IP + 1.95 * StatsP.Real_T(11)
            PVal = StatsP.Real_T(18)
            ' A zero divisor falls back to the base value 0.34 instead of dividing.
            If PVal = 0 Then
                StatsP.Real_T(36) = 0.34
            Else
                StatsP.Real_T(36) = IP / PVal
            End If
            ' Below 150 in slot 8, the value is blended toward 0.34 by weight slot8/150. For
            ' example, 90 and 0.53 give (0.34*60+0.53*90)/150 ≈ 0.454.
            If StatsP.Real_T(8) < 150 Then
                StatsP.Real_T(36) = (0.34 * (150 - StatsP.Real_T(8)) + StatsP.Real_T(36) * StatsP.Real_T(8)) / 150
            End If
            ' Clears only the local variable. The Real_S block below reloads it from the same
            ' pitcher.
            StatsP = Nothing

            StatsP = glPitchersDB(i).Stats
            ERA = (StatsP.Real_S(9) - StatsP.Real_S(11))
            IP = 0.72 * (StatsP.Real_S(12) - StatsP.Real_S(14))
            IP = IP + 0.75 * StatsP.Real_S(16)
            IP = IP + ERA
            IP = IP + 1.95 * StatsP.Real_S(11)
            PVal = StatsP.Real_S(18)
            If PVal = 0 Then
                StatsP.Real_S(36) = 0.34
            Else
                StatsP.Real_S(36) = IP / PVal
            End If
            If StatsP.Real_S(8) < 150 Then
                StatsP.Real_S(36) = (0.34 * (150 - StatsP.Real_S(8)) + StatsP.Real_S(36) * StatsP.Real_S(8)) / 150
            End If
            StatsP = Nothing
            Dim BFCalc As c_PitchStatsPlayerDB

            'BACK FIP CALCS
            BFCalc = glPitchersDB(i).Stats
            Dim HR As Integer
            Dim BB As Integer
            Dim K As Integer
            Dim HBP As Integer
            Dim IBB As Integer
            Dim IF2 As Single
            Dim lgFIP As Single
            HR = CInt(BFCalc.Real_S(11))
            BB = CInt(BFCalc.Real_S(12))
            K = CInt(BFCalc.Real_S(16))
            HBP = CInt(BFCalc.Real_S(14))
            IBB = CInt(BFCalc.Real_S(13))
            ' IF2 is a third of slot 8 and serves as the divisor for all four rates below.
            IF2 = BFCalc.Real_S(8) / 3
            ' The league constant table is indexed from 1871 as entry 0. The same value is reused
            ' for the Real_T pass.
            lgFIP = glcFIP(glPitchersDB(i).Year - 1871)
            If IF2 > 0 Then
                ' Example: HR=20, BB=60, K=150, HBP=5, IBB=4 and slot 8 = 600 give IF2=200 and
                ' (260+615-8)/200 = 4.335 plus lgFIP. Slot 33 becomes 2.7 and slot 35 becomes 0.9.
                ' When IF2 is 0 or less, slots 30 and 33 to 35 keep their old values.
                BFCalc.Real_S(30) = ((HR * 13) + ((BB + K - HBP) * 3) - (IBB * 2)) / IF2 + lgFIP
                BFCalc.Real_S(33) = BB / IF2 * 9
                BFCalc.Real_S(34) = BFCalc.Real_S(9) / IF2 * 9
                BFCalc.Real_S(35) = HR / IF2 * 9
            End If
            HR = CInt(BFCalc.Real_T(11))
            BB = CInt(BFCalc.Real_T(12))
            K = CInt(BFCalc.Real_T(16))
            HBP = CInt(BFCalc.Real_T(14))
            IBB = CInt(BFCalc.Real_T(13))
            IF2 = BFCalc.Real_T(8) / 3
            If IF2 > 0 Then
                BFCalc.Real_T(30) = ((HR * 13) + ((BB + K - HBP) * 3) - (IBB * 2)) / IF2 + lgFIP
                BFCalc.Real_T(33) = BB / IF2 * 9
                BFCalc.Real_T(34) = BFCalc.Real_T(9) / IF2 * 9
                BFCalc.Real_T(35) = HR / IF2 * 9
            End If
            BFCalc = Nothing
            Dim lpPitcher As c_PitchersDB
            lpPitcher = glPitchersDB(i)
            'Calc Pitcher BF
            Dim MOB As Single
            MOB = 0
            ' Only entries 3, 5 and 6 are used. Each holds a column sum in MOBOuts and the count
            ' of rows summed in MOBABs.
            Dim MOBOuts(0 To 6) As Integer
            Dim MOBABs(0 To 6) As Integer
            Dim Flag As Boolean
            ' Scans rows 1 to 6 of the pitcher's Matrix. Rows 4 to 6 are left out whenever RRLL is
            ' above 0.
            For i3 = 1 To 6
                Flag = True
                Select Case i3
                    Case 4 To 6
                        If lpPitcher.RRLL > 0 Then
                            Flag = False
                        End If
                End Select
                If Flag Then
                    MOBOuts(3) += Val(lpPitcher.Matrix(i3, 3))
                    MOBOuts(5) += Val(lpPitcher.Matrix(i3, 5))
                    MOBABs(3) += 1
                    MOBABs(5) += 1
                    Dim S As String
                    S = Trim(LCase(lpPitcher.Matrix(i3, 6)))
                    ' Column 6 counts only when its text is not one of the infield codes 1b, 2b,
                    ' 3b or ss. Its divisor can therefore be smaller than those of columns 3 and
                    ' 5.
                    If S <> "1b" AndAlso S <> "2b" AndAlso S <> "3b" AndAlso S <> "ss" Then
                        MOBOuts(6) += Val(lpPitcher.Matrix(i3, 6))
                        MOBABs(6) += 1
                    End If
                End If
            Next i3
            ' Weighted mean of the three column averages. Example: rows 1 to 3 only, column 3 =
            ' 10, 20, 30, column 5 = 3, 6, 9, and one usable column 6 value of 12 give 16+2.4+3.6
            ' = 22.
            MOB = (MOBOuts(3) / MOBABs(3)) * 0.8 + (MOBOuts(5) / MOBABs(5)) * 0.4 + (MOBOuts(6) / MOBABs(6)) * 0.3
            lpPitcher.Stats.Real_T(31) = MOB
            lpPitcher.Stats.Real_S(31) = MOB
            ' Averages slot 30, the MOB value and slot 24, which this method reads but does not
            ' set.
            lpPitcher.Stats.Real_S(32) = (lpPitcher.Stats.Real_S(30) + lpPitcher.Stats.Real_S(31) + lpPitcher.Stats.Real_S(24)) / 3
            lpPitcher.Stats.Real_T(32) = (lpPitcher.Stats.Real_T(30) + lpPitcher.Stats.Real_T(31) + lpPitcher.Stats.Real_T(24)) / 3

            ' PV takes the Real_S figure, not the Real_T one.
            lpPitcher.PV = lpPitcher.Stats.Real_S(32)

            lpPitcher = Nothing
        Next

        For i = 1 To glBattersDB.Count - 1
            ' ReDim clears PV on every run. Entries 0 and 1 are never assigned below, so they stay
            ' 0.
            ReDim glBattersDB(i).PV(0 To 10)
            Dim StatsB As c_BatStatsPlayerDB
            Dim r1B, r2B, r3B, HR, bb_IBB As Integer
            Dim wOBA As Single
            Dim outs As Single
            Dim H, BB As Integer
            Dim CST As Integer
            'DO NEW OBA FORMULA
            StatsB = glBattersDB(i).Stats
            ' Singles are slot 4 minus slots 5, 6 and 7. For example, 150−30−5−20 gives 95.
            r1B = CInt(StatsB.Real_T(4) - StatsB.Real_T(5) - StatsB.Real_T(6) - StatsB.Real_T(7))
            r2B = CInt(StatsB.Real_T(5))
            r3B = CInt(StatsB.Real_T(6))
            HR = CInt(StatsB.Real_T(7))
            bb_IBB = CInt(StatsB.Real_T(11) - StatsB.Real_T(13))
            CST = CInt(StatsB.Real_T(14))
            wOBA = 0.71 * bb_IBB
            H = CInt(StatsB.Real_T(9))
            BB = CInt(StatsB.Real_T(10))
            wOBA = wOBA + 0.74 * CST
            wOBA = wOBA + 0.89 * r1B
            wOBA = wOBA + 1.26 * r2B
            wOBA = wOBA + 1.58 * r3B
            wOBA = wOBA + 2.02 * HR
            wOBA = wOBA + 0.24 * H
            wOBA = wOBA - 0.51 * BB
            ' The divisor is slot 18 less slot 13. When it is 0 or negative, slot 26 is set to 0
            ' instead of dividing.
            outs = StatsB.Real_T(18) - StatsB.Real_T(13)
            If outs > 0 Then
                StatsB.Real_T(26) = wOBA / outs
            Else
                StatsB.Real_T(26) = 0
            End If
            ' Repeats the Real_T calculation on Real_S with the same weights.
            r1B = CInt(StatsB.Real_S(4) - StatsB.Real_S(5) - StatsB.Real_S(6) - StatsB.Real_S(7))
            r2B = CInt(StatsB.Real_S(5))
            r3B = CInt(StatsB.Real_S(6))
            HR = CInt(StatsB.Real_S(7))
            bb_IBB = CInt(StatsB.Real_S(11) - StatsB.Real_S(13))
            CST = CInt(StatsB.Real_S(14))
            wOBA = 0.71 * bb_IBB
            H = CInt(StatsB.Real_S(9))
            BB = CInt(StatsB.Real_S(10))
            wOBA = wOBA + 0.74 * CST
            wOBA = wOBA + 0.89 * r1B
            wOBA = wOBA + 1.26 * r2B
            wOBA = wOBA + 1.58 * r3B
            wOBA = wOBA + 2.02 * HR
            wOBA = wOBA + 0.24 * H
            wOBA = wOBA - 0.51 * BB
            outs = StatsB.Real_S(18) - StatsB.Real_S(13)
            If outs > 0 Then
                StatsB.Real_S(26) = wOBA / outs
            Else
                StatsB.Real_S(26) = 0
            End If
            StatsB = Nothing
            With glBattersDB(i)
                ' PV(10) holds the plain season value. PV(2) to PV(9) mix that value with
                ' fielding.
                .PV(10) = .Stats.Real_S(26)
                For j = 2 To 9
                    ' A position gets a value only when its Def rating is above 0. Otherwise PV(j)
                    ' stays 0 from the ReDim.
                    If .Fielding(j).Def > 0 Then
                        Dim Arm As Integer
                        Dim Def As Integer
                        Dim ERR As Integer
                        Dim VP As Integer
                        Arm = .Fielding(j).Arm
                        If Arm < 0 Then Arm = 0
                        Def = .Fielding(j).Def
                        ' Int truncates, so FError 45 gives 4.
                        ERR = Int(.Fielding(j).FError / 10)
                        VP = 0
                        Select Case j
                            Case 3, 4, 5, 6
                                ' Infield scale, divided by 34. Example: Def 2 and ERR 4 give VP =
                                ' 21+4 = 25, so PV = 25/34*0.2+0.25 ≈ 0.397.
                                VP = (5 - Def) * 7 + ERR
                                .PV(j) = (VP / 34) * 0.2 + 0.25
                            Case 2, 7, 8, 9 'C, OF
                                ' Catcher and outfield scale, divided by 210. Each Def step weighs
                                ' 42, each Arm point weighs 7, and a negative Arm was clamped to 0
                                ' above.
                                VP = (Def - 1) * 42 + Arm * 7 + ERR
                                .PV(j) = (VP / 210) * 0.2 + 0.25
                        End Select
                        Dim PC As Single
                        PC = 0.6
                        ' PC is the weight given to the batting value: 0.7 at positions 3 and 5,
                        ' 0.8 at 7 and 9, and 0.6 elsewhere. For example, at position 3 a batting
                        ' value of 0.35 and the 0.397 above give 0.245+0.119 ≈ 0.364.
                        Select Case j
                            Case 3, 5 : PC = 0.7
                            Case 7, 9 : PC = 0.8
                        End Select
                        .PV(j) = .Stats.Real_S(26) * PC + .PV(j) * (1 - PC)
                    End If
                Next
            End With
        Next
    End Sub
    Public Sub Fix1956()
    End Sub

    Public Sub Fix1970()
        ' The season option flag makes every later call return at once. It is set before the file
        ' is read.
        If glSeasonOptions.Fix1970 Then Exit Sub
        glSeasonOptions.Fix1970 = True
        Dim Path As String
        Path = glPath & "data\fix\1970LU.csv"
        Dim File As IO.FileStream
        Dim Reader As StreamReader
        File = New FileStream(Path, FileMode.Open, FileAccess.Read)
        Reader = New StreamReader(File)
        While Not Reader.EndOfStream
            Dim Items() As String
            Items = Split(Reader.ReadLine, ",")
            For i = 1 To glBattersDB.Count - 1

                ' A row applies only to 1970 batters whose "cName sName" equals field 0 and whose
                ' Real_S(1) and Real_T(1) equal fields 1 and 2. These are the first three fields
                ' Export_1970 writes.
                If glBattersDB(i).Year = 1970 AndAlso glBattersDB(i).cName & " " & glBattersDB(i).sName = Items(0) AndAlso glBattersDB(i).Stats.Real_S(1) = Val(Items(1)) AndAlso
            glBattersDB(i).Stats.Real_T(1) = Val(Items(2)) Then
                    ' From field 3 on, 126 values are read in order: 33 into LineupG, 30 into
                    ' Lineup, 30 into Lineup_S and 33 into LineupG_S. This is the order
                    ' Export_1970 writes, and any change must be made in both methods.
                    Dim Start As Integer
                    Start = 3
                    For j = 0 To 10
                        For j2 = 0 To 2
                            glBattersDB(i).Stats.LineupG(j, j2) = CInt(Val(Items(Start)))
                            Start += 1
                        Next
                    Next
                    For j = 0 To 9
                        For j2 = 0 To 2
                            glBattersDB(i).Stats.Lineup(j, j2) = CInt(Val(Items(Start)))
                            Start += 1
                        Next
                    Next
                    For j = 0 To 9
                        For j2 = 0 To 2
                            glBattersDB(i).Stats.Lineup_S(j, j2) = CInt(Val(Items(Start)))
                            Start += 1
                        Next
                    Next
                    For j = 0 To 10
                        For j2 = 0 To 2
                            glBattersDB(i).Stats.LineupG_S(j, j2) = CInt(Val(Items(Start)))
                            Start += 1
                        Next
                    Next
                End If
            Next
        End While
        Reader.Close()
        File.Close()
    End Sub
    ''' <summary>
    ''' Writes one line for every batter, not only for 1970. FileMode.Create replaces any existing
    ''' file.
    ''' </summary>
    Public Sub Export_1970()
        Dim Path As String
        Path = glPath & "data\fix\1970LU.csv"
        Dim File As IO.FileStream
        Dim Writer As StreamWriter
        File = New FileStream(Path, FileMode.Create,
            FileAccess.Write)
        Writer = New StreamWriter(File)

        For i = 1 To glBattersDB.Count - 1
            Dim S As String
            S = glBattersDB(i).cName & " " & glBattersDB(i).sName & "," & glBattersDB(i).Stats.Real_S(1) & "," & glBattersDB(i).Stats.Real_T(1)
            For j = 0 To 10
                For j2 = 0 To 2
                    S = S & "," & glBattersDB(i).Stats.LineupG(j, j2)
                Next
            Next
            For j = 0 To 9
                For j2 = 0 To 2
                    S = S & "," & glBattersDB(i).Stats.Lineup(j, j2)
                Next
            Next
            For j = 0 To 9
                For j2 = 0 To 2
                    S = S & "," & glBattersDB(i).Stats.Lineup_S(j, j2)
                Next
            Next
            For j = 0 To 10
                For j2 = 0 To 2
                    S = S & "," & glBattersDB(i).Stats.LineupG_S(j, j2)
                Next
            Next
            Writer.WriteLine(S)
        Next
        Writer.Close()
        File.Close()
    End Sub
    Public Sub GetWAR()
        Dim Years() As Integer
        Dim WARCount As Integer

        ' Collects each distinct Year in Years(1 To WARCount) by linear search. Years(0) is never
        ' filled.
        ReDim Years(0 To 0)
        WARCount = 0
        For i = 1 To glBattersDB.Count - 1
            Dim Year As Integer
            Year = glBattersDB(i).Year
            Dim Flag As Boolean
            Flag = False
            For i2 = 1 To WARCount
                If Year = Years(i2) Then
                    Flag = True
                    Exit For
                End If
            Next
            If Flag = False Then
                WARCount += 1
                ReDim Preserve Years(0 To WARCount)
                Years(WARCount) = Year
            End If
        Next
        Dim Path As String
        Dim File As IO.FileStream
        Dim Reader As StreamReader
        For i = 1 To WARCount
            ' Each line holds year, UIDS, WAR, oWAR and dWAR, then the pitching WAR for the
            ' batter's CrossPitcher entry. A batter must match on both UIDS and year.
            Path = glPath & "data\war\" & Years(i) & ".txt"
            If System.IO.File.Exists(Path) Then
                File = New FileStream(Path, FileMode.Open, FileAccess.Read) : Reader = New StreamReader(File)
                While Not Reader.EndOfStream
                    Dim Items() As String
                    Items = Split(Reader.ReadLine, ",")
                    For j = 1 To glBattersDB.Count - 1
                        If glBattersDB(j).UIDS = Items(1) Then
                            If glBattersDB(j).Year = Val(Items(0)) Then
                                glBattersDB(j).WAR = Val(Items(2))
                                glBattersDB(j).oWAR = Val(Items(3))
                                glBattersDB(j).dWAR = Val(Items(4))
                                ' CrossPitcher is used as an index into glPitchersDB. A value of 0
                                ' or less means there is no linked pitcher.
                                If glBattersDB(j).CrossPitcher > 0 Then
                                    glPitchersDB(glBattersDB(j).CrossPitcher).WAR = Val(Items(5))
                                End If
                            End If
                        End If
                    Next
                End While
                Reader.Close() : File.Close()
            End If
            ' Continue For ends only this pass. The 1970 lineup file is never read, but later
            ' years in Years still are.
            If Years(i) = 1970 Then Continue For
            ' Lineup lines begin with UIDS, Year and total games. A batter is updated only when
            ' all three match, with total games compared to Real_T(1).
            Path = glPath & "data\lineup\" & Years(i) & ".txt"
            If System.IO.File.Exists(Path) Then
                File = New FileStream(Path, FileMode.Open, FileAccess.Read) : Reader = New StreamReader(File)
                While Not Reader.EndOfStream
                    Dim Items() As String
                    Items = Split(Reader.ReadLine, ",")
                    'UIDS,Year,TotalG,Y(0,0),N(0,0),Y(2,2),N(2,2),Y(10,2),N(10,2),L(0,0),L(2,2),L(10,2),Y(0,0)
                    For j = 1 To glBattersDB.Count - 1
                        If glBattersDB(j).UIDS = Items(0) Then
                            '0,1,2,3,4,5
                            '0,0,1,1,2,2
                            If glBattersDB(j).Year = Val(Items(1)) Then
                                If glBattersDB(j).Stats.Real_T(1) = Val(Items(2)) Then
                                    ' Only the _S arrays are resized here. Lineup is written
                                    ' without a ReDim, so it must already span at least (0 To 9, 0
                                    ' To 2).
                                    ReDim glBattersDB(j).Stats.LineupG_S(0 To 10, 0 To 2)
                                    ReDim glBattersDB(j).Stats.Lineup_S(0 To 9, 0 To 2)
                                    Dim Count As Integer
                                    Count = 2
                                    For j2 = 0 To 10
                                        For j3 = 0 To 2
                                            glBattersDB(j).Stats.LineupG_S(j2, j3) = Val(Items(Count))
                                            Count += 1
                                        Next
                                    Next
                                    ' Each of these 30 values goes into both Lineup_S and Lineup,
                                    ' so the two arrays match after a load.
                                    For j2 = 0 To 9
                                        For j3 = 0 To 2
                                            glBattersDB(j).Stats.Lineup_S(j2, j3) = Val(Items(Count))
                                            glBattersDB(j).Stats.Lineup(j2, j3) = Val(Items(Count))
                                            Count += 1
                                        Next
                                    Next
                                End If
                            End If
                        End If
                    Next
                End While
                Reader.Close() : File.Close()
            End If
        Next
    End Sub
    Public Sub SetClosers()
    End Sub
    Public Sub SetSingleTeamPark()
        ' MatchPark returning 0 counts as no match. In that case glST.Park is appended and the new
        ' last index is used.
        glST.Team.Park = MatchPark(glST.Park)
        If glST.Team.Park = 0 Then
            glParkDB.Add(glST.Park)
            glST.Team.Park = glParkDB.Count - 1
        End If
    End Sub

End Module
