' Converts a season's legacy exports from its Export_V4 folder into the current formats. The
' season options INI becomes SeasonOptions.xml, the flat lineup file becomes one XML file per team
' under SavedLU, and the batter injury rows are loaded into the in-memory batter profiles. Every
' path is built from glUserPath and glYear, so both must be set before any of these routines runs.
' The lineup conversion also depends on glTeamsDB being loaded, and the injury conversion on
' glBattersDB holding an entry for every batter the file counts. The options and lineup routines
' write through LSxml, while the injury routine writes nothing to disk itself.
Imports System.Collections.ObjectModel

Partial Module Legacy_ConvertV3
    ''' <summary>
    ''' Reads the INI one line at a time. A line starting with "[" becomes the current section, and
    ''' any other line containing "=" is split into key and value and matched only within that
    ''' section. Unknown sections or keys are ignored. Most flags become True only when Val of the
    ''' value is exactly 1, and Val gives 0 for non-numeric text, so "BF=yes" yields False.
    ''' </summary>
    Public Sub LegacyConvertSeasonoptions()
        Dim s1 As String
        Dim s2() As String
        Dim WkString As String = ""
        Dim WkDH As Boolean = False
        ' A fresh options object is created, so any key absent from the file keeps the class
        ' default until the forced settings after the loop.
        glSeasonOptions = New c_SeasonOptions
        Dim File As New IO.FileStream(glUserPath & "Seasons\" & glYear & "\Export_V4\SeasonOptions.ini", IO.FileMode.OpenOrCreate, IO.FileAccess.Read)
        Dim Reader As IO.StreamReader = New IO.StreamReader(File)
        Do While Reader.EndOfStream = False
            s1 = Reader.ReadLine
            If Left(s1, 1) = "[" Then
                WkString = s1
            Else
                If InStr(s1, "=") > 0 Then
                    s2 = Split(s1, "=")
                    Select Case WkString
                        Case "[Pitchers]"
                            Select Case s2(0)
                                Case "BF"
                                    glSeasonOptions.BF = CDbl(Val(s2(1))) = 1
                                Case "AlwaysA"
                                    glSeasonOptions.AlwaysA = CDbl(Val(s2(1))) = 1
                                Case "GenericPC"
                                    glSeasonOptions.GenericPC = CDbl(Val(s2(1))) = 1
                                Case "ReliefPitcherOption"
                                    glSeasonOptions.ReliefPitcherOption = CDbl(Val(s2(1))) = 1
                                Case "Pitchers"
                                    glSeasonOptions.Pitcher = Val(s2(1))
                                Case "ReduceHR"
                                    glSeasonOptions.ReduceHR = CDbl(Val(s2(1))) = 1
                            End Select
                        Case "[BaseRunning]"
                            Select Case s2(0)
                                Case "SB"
                                    ' This flag is inverted: SB=0 sets ManualSteal True, and any
                                    ' other value, including 1, sets it False.
                                    glSeasonOptions.ManualSteal = CDbl(Val(s2(1))) = 0
                                Case "AutoTBC"
                                    glSeasonOptions.AutoTBC = CDbl(Val(s2(1))) = 1
                                Case "TBCArm"
                                    glSeasonOptions.TBCArm = CDbl(Val(s2(1))) = 1
                            End Select
                        Case "[Fielders]"
                            Select Case s2(0)
                                Case "RerollFielders"
                                    glSeasonOptions.RerollFielders = CDbl(Val(s2(1))) = 1
                            End Select
                        Case "[Steal]"
                            Select Case s2(0)
                                Case "PHCD"
                                    glSeasonOptions.PHCD = CDbl(Val(s2(1))) = 1
                            End Select
                        Case "[Usage]"
                            Select Case s2(0)
                                Case "Usage_Force"
                                    glSeasonOptions.Usage_Force = CDbl(Val(s2(1))) = 1
                                Case "Usage_Games"
                                    glSeasonOptions.Usage_Games = Val(s2(1))
                                Case "StrictRotation"
                                    glSeasonOptions.StrictRotation = CDbl(Val(s2(1))) = 1
                            End Select
                        Case "[BPE]"
                            Select Case s2(0)
                                Case "BPE"
                                    glSeasonOptions.BPE = CDbl(Val(s2(1))) = 1
                            End Select
                        Case "[AI]"
                            Select Case s2(0)
                                Case "RealLU"
                                    glSeasonOptions.RealLU = CDbl(Val(s2(1))) = 1
                                Case "RealTrans"
                                    glSeasonOptions.RealTrans = CDbl(Val(s2(1))) = 1
                                Case "Setup"
                                    ' Official is stored as -1 for a value of 1 and 0 otherwise,
                                    ' rather than as a Boolean.
                                    glSeasonOptions.Official = IIf(CDbl(Val(s2(1))) = 1, -1, 0)
                            End Select
                        Case "[Display]"
                            Select Case s2(0)
                                Case "RealStandings"
                                    glSeasonOptions.RealStandings = CDbl(Val(s2(1))) = 1
                                Case "ScaleUsage"
                                    glSeasonOptions.ScaleUsage = CDbl(Val(s2(1))) = 1
                                Case "ShowPitchers"
                                    glSeasonOptions.ShowPitchers = CDbl(Val(s2(1))) = 1
                                Case "ShowPitchersBat"
                                    glSeasonOptions.ShowPitchersBat = CDbl(Val(s2(1))) = 1
                                Case "ShowWC"
                                    glSeasonOptions.ShowWC = CDbl(Val(s2(1))) = 1
                            End Select
                        Case "[Engine]"
                            Select Case s2(0)
                                Case "HRFreq"
                                    glSeasonOptions.HRFreq = Val(s2(1))
                                Case "MissedGames"
                                    glSeasonOptions.MissedGames = CDbl(Val(s2(1))) = 1
                                Case "DHByTeam"
                                    ' DH codes come from two keys: DHByTeam=1 gives 1 and latches
                                    ' WkDH, while DHON gives 2 when it is 1 and 3 otherwise.
                                    If CDbl(Val(s2(1))) = 1 Then
                                        glSeasonOptions.DH = 1
                                        WkDH = True
                                    End If
                                Case "DHON"
                                    If CDbl(Val(s2(1))) = 1 Then
                                        glSeasonOptions.DH = 2
                                    Else
                                        glSeasonOptions.DH = 3
                                    End If
                                Case "SaveRules"
                                    glSeasonOptions.SaveRules = Val(s2(1))
                                Case "Col4Pivot"
                                    glSeasonOptions.Col4Pivot = CDbl(Val(s2(1))) = 1
                                Case "Col4Umpire"
                                    glSeasonOptions.Col4Umpire = CDbl(Val(s2(1))) = 1
                                Case "Reliever2"
                                    glSeasonOptions.Reliever2 = CDbl(Val(s2(1))) = 1
                                Case "SplitCards"
                                    glSeasonOptions.SplitCards = CDbl(Val(s2(1))) = 1
                                Case "Trades"
                                    glSeasonOptions.Trades = Val(s2(1))
                                Case "StrictBF"
                                    glSeasonOptions.StrictBF = CDbl(Val(s2(1))) = 1
                                Case "StrictSchedule"
                                    glSeasonOptions.StrictSchedule = CDbl(Val(s2(1))) = 1
                                Case "Exhibition"
                                    glSeasonOptions.Exhibition = CDbl(Val(s2(1))) = 1
                                Case "SFRule"
                                    glSeasonOptions.SFRule = Val(s2(1))
                                Case "SFasSH"
                                    glSeasonOptions.SFasSH = CDbl(Val(s2(1))) = 1
                                Case "Chartbook"
                                    glSeasonOptions.Chartbook = CDbl(Val(s2(1))) = 1
                                Case "CrossEra"
                                    glSeasonOptions.CrossEra = CDbl(Val(s2(1))) = 1
                            End Select
                        Case "[Awards]"
                            Select Case s2(0)
                                Case "MVP_By_League"
                                    glSeasonOptions.MVP_By_League = CDbl(Val(s2(1))) = 1
                                Case "CY_By_League"
                                    glSeasonOptions.CY_By_League = CDbl(Val(s2(1))) = 1
                                Case "MVP_Name"
                                    ' Names are taken as raw text, but because the line was split
                                    ' on "=", anything after a second "=" in the name is lost.
                                    glSeasonOptions.MVP_Name = s2(1)
                                Case "CY_Name"
                                    glSeasonOptions.CY_Name = s2(1)
                                Case "EarlyRestChart"
                                    glSeasonOptions.EarlyRestChart = CDbl(Val(s2(1))) = 1
                            End Select
                        Case "[Admin]"
                            Select Case s2(0)
                                Case "CommishEMail"
                                    glSeasonOptions.CommishEMail = s2(1)
                            End Select
                        Case "[Schedule]"
                            Select Case s2(0)
                                Case "AsPlayed"
                                    glSeasonOptions.AsPlayed = CDbl(Val(s2(1))) = 1
                                Case "AsScheduled"
                                    glSeasonOptions.AsScheduled = CDbl(Val(s2(1))) = 1
                            End Select
                    End Select

                End If
            End If
            ' This check runs after every line, so once DHByTeam=1 is seen DH is forced back to 1.
            ' For example, the lines DHByTeam=1 then DHON=0 leave DH at 1, not 3.
            If WkDH Then
                glSeasonOptions.DH = 1
            End If
        Loop
        Reader.Close()
        File.Close()
        ' These assignments run after parsing and override the file, so for example BPE=0 or
        ' Col4Pivot=0 in the INI has no effect on the saved result.
        glSeasonOptions.AsPlayed = True
        With glSeasonOptions
            .HomeAdvantage = -1
            .BPE = True
            .CB2014 = True
            .Col4Pivot = True
            .Col4Umpire = True
            .Col5New = True
            .Col6HR = True
            .EH = True
            .Reset_Usage = True
        End With
        ' Season-specific overrides come after the common defaults, which is why Reset_Usage set
        ' True just above ends up False for this season.
        If glYear = "2030" Then
            glSeasonOptions.RAFTTop = True
            glSeasonOptions.Reset_Usage = False
        End If
        ' For this season DH is 1 regardless of any DHByTeam or DHON value read from the file.
        If glYear = "100 Wins" Then
            glSeasonOptions.DH = 1
        End If
        ' For the listed seasons the real-transaction, real-lineup and real-standings options are
        ' switched off even if the INI enabled them.
        If glYear = "1970DD" Or glYear = "2000" Or glYear = "1960DD" Or glYear = "100 Wins" Or glYear = "1990DD" Or glYear = "2030" Or glYear = "1935 NNL" Or glYear = "1938 NNL" Then
            glSeasonOptions.RealTrans = False
            glSeasonOptions.RealLU = False
            glSeasonOptions.RealStandings = False
        End If
        ' The result is saved in the season folder itself, one level above Export_V4.
        LSxml(glSeasonOptions, glUserPath & "Seasons\" & glYear & "\SeasonOptions.xml", False)
    End Sub

    ''' <summary>
    ''' Returns without writing anything if TeamLU.txt is absent. The file's first line is a count
    ''' N, followed by N comma-separated rows of team, DH, nine position/field pairs and a name,
    ''' which is 21 columns. Rows are grouped by team number and saved as one XML file per team.
    ''' </summary>
    Public Sub LegacyConvertTeamLU()
        Dim wkCol As Integer = 0
        Dim wkCount As Integer
        Dim wkArray() As String
        If System.IO.File.Exists(glUserPath & "Seasons\" & glYear & "\Export_V4\TeamLU.txt") = False Then
            Exit Sub
        End If
        Dim Temp_LU As New Collection(Of c_LineupsDB)

        Dim ReadFile As New System.IO.FileStream(glUserPath & "Seasons\" & glYear & "\Export_V4\TeamLU.txt", System.IO.FileMode.Open, System.IO.FileAccess.Read)
        Dim Reader As New System.IO.StreamReader(ReadFile)
        ' Finally closes the file even when a short row throws. The exception still propagates, so
        ' no lineup files are written in that case.
        Try
        Dim wkCountDB As Integer = Val(Reader.ReadLine)
        For I As Integer = 1 To wkCountDB
            Dim temp As New c_LineupsDB
            wkArray = Split(Reader.ReadLine(), ",")
            wkCol = 0
            With temp
                .Team = Val(wkArray(wkCol))
                wkCol += 1

                .DH = Val(wkArray(wkCol))
                wkCol += 1
                ' The pairs are interleaved: POS(J) is column 2J and Field(J) is column 2J+1. For
                ' example, J=1 reads columns 2 and 3 and J=9 reads columns 18 and 19, leaving the
                ' name in column 20.
                For J As Integer = 1 To 9
                    .POS(J) = Val(wkArray(wkCol))
                    wkCol += 1

                    .Field(J) = Val(wkArray(wkCol))
                    wkCol += 1
                Next J
                ' A comma inside a name splits it, so only the text up to that comma is kept.
                .Name = Trim(wkArray(wkCol))
                Temp_LU.Add(temp)
            End With
        Next I
        Finally
        Reader.Close()
        ReadFile.Close()
        Reader.Dispose()
        ReadFile.Dispose()
        End Try
        ' Team numbers in the file must match glTeamsDB indexes from 1 to Count-1. Rows whose team
        ' is 0 or outside that range are never written.
        For I As Integer = 1 To glTeamsDB.Count - 1
            Dim Team_LU As New Collection(Of c_LineupsDB)
            For J As Integer = 0 To Temp_LU.Count - 1
                If Temp_LU(J).Team = I Then
                    Team_LU.Add(Temp_LU(J))
                End If
            Next J
            ' Teams without any lineup rows get no file at all.
            If Team_LU.Count > 0 Then
                Dim FolderPath As String = glUserPath & "seasons\" & Trim(glYear) & "\SavedLU\"
                CreateDir(FolderPath)
                ' The file name is the team's year and trimmed name, e.g. "1927_Yankees_LU.xml".
                LSxml(Team_LU, FolderPath & Format(glTeamsDB(I).Year, "") & "_" & Trim(glTeamsDB(I).Name) & "_LU.xml", False)
            End If
        Next

    End Sub

    ''' <summary>
    ''' Fills glBattersDB from batinj.txt. The first line is the batter count, followed by two lines
    ''' per batter, each holding 202 values for indices 0 to 201. The first line of each pair goes
    ''' into INJ(J, 0) and the second into INJ(J, 1). Unlike the lineup routine, a missing file is
    ''' not checked first, so opening it with FileMode.Open throws.
    ''' </summary>
    Public Sub LegacyConvertInj_B()

        'batinj.txt
        Dim wkCol As Integer = 0
        Dim wkCount As Integer
        Dim wkArray() As String


        Dim ReadFile As New System.IO.FileStream(glUserPath & "Seasons\" & glYear & "\Export_V4\batinj.txt", System.IO.FileMode.Open, System.IO.FileAccess.Read)
        Dim Reader As New System.IO.StreamReader(ReadFile)
        Try
        Dim wkCountDB As Integer = Val(Reader.ReadLine)
        For I As Integer = 1 To wkCountDB
            wkArray = Split(Reader.ReadLine(), ",")
            wkCol = 0
            ' A line with fewer than 202 fields throws an index error partway through, leaving
            ' earlier batters already updated. Finally still closes the file.
            For J As Integer = 0 To 201
                glBattersDB(I).Profile.INJ(J, 0) = Val(wkArray(wkCol))
                wkCol += 1
            Next J

            wkArray = Split(Reader.ReadLine(), ",")
            wkCol = 0
            For J As Integer = 0 To 201
                glBattersDB(I).Profile.INJ(J, 1) = Val(wkArray(wkCol))
                wkCol += 1
            Next J
        Next I
        Finally
        Reader.Close()
        ReadFile.Close()
        Reader.Dispose()
        ReadFile.Dispose()
        End Try
    End Sub
End Module
