' Rebuilds the "real" stat totals kept on team records, with team 0 holding the sum over teams 1
' onward, and reads or writes closer flags and a few data files. SetRealTeamTotals rebuilds every
' team's pitching and X01 totals from its players. SetRealPitcherTeamTotals does the pitching part
' for 1946 teams only, then refreshes team 0 through SetRealTotals. SetRealTotals folds the teams
' into team 0, but RAFT seasons skip all three and build team 0 from scaled player lines in
' SetRealTotalsRAFT. Player, UID and team lists are walked from index 1. Closer loaders clear all
' flags, set them from a text list, then turn a CHANGE usage into a plain closer flag.
#Region "Imports"
Imports System.IO
Imports System.Collections.ObjectModel
Imports Ionic.Zip
#End Region

Partial Module file_LoadSaveSeason

    ''' <summary>
    ''' League values are sums over teams 1 to Count-1, not over players, so this must run after the
    ''' team records hold fresh totals. RAFT seasons exit here because SetRealTotalsRAFT builds
    ''' their team 0.
    ''' </summary>
    Sub SetRealTotals()
        If glBattersDB(1).SeasonCode = "RAFT" Then Exit Sub

        'Propagate new team entries
        If glYear = "1950" Then
            glTeamsDB(0).Real_F(6, 0) = 0
            glTeamsDB(0).Real_F(13, 0) = 0
            glTeamsDB(0).Real_F(14, 0) = 0

            For t = 1 To glTeamsDB.Count - 1
                glTeamsDB(0).Real_F(6, 0) += glTeamsDB(t).Real_F(6, 0)
                glTeamsDB(0).Real_F(13, 0) += glTeamsDB(t).Real_F(13, 1)
                glTeamsDB(0).Real_F(14, 0) += glTeamsDB(t).Real_F(14, 1)
            Next
        End If

        'Set Total Team batting stats
        For n = 1 To 25
            ' Entries 19 to 25 are summed along with the counts and are replaced below only when
            ' their denominators are positive. Otherwise team 0 keeps the sum of the teams'
            ' values.
            glTeamsDB(0).Real_B(n) = 0
        Next

        For t = 1 To glTeamsDB.Count - 1
            For n = 1 To 25
                glTeamsDB(0).Real_B(n) += glTeamsDB(t).Real_B(n)
            Next
        Next

        With glTeamsDB(0)
            ' Rates are rebuilt from the summed counts, not averaged over teams. For example,
            ' Real_B(4)=1400 over Real_B(2)=5600 gives Real_B(19)=0.25.
            If .Real_B(2) > 0 Then .Real_B(19) = .Real_B(4) / .Real_B(2)
            If .Real_B(2) + .Real_B(11) + .Real_B(16) + .Real_B(14) > 0 Then .Real_B(20) = (.Real_B(4) + .Real_B(11) + .Real_B(14)) / (.Real_B(2) + .Real_B(11) + .Real_B(16) + .Real_B(14))
            If .Real_B(2) > 0 Then .Real_B(21) = .Real_B(22) / .Real_B(2)
            ' Real_B(23) is (4+11) times entry 22, divided by (2+11).
            If .Real_B(2) + .Real_B(11) > 0 Then .Real_B(23) = (.Real_B(4) + .Real_B(11)) * .Real_B(22) / (.Real_B(2) + .Real_B(11))
            If .Real_B(9) + .Real_B(10) > 0 Then .Real_B(24) = .Real_B(9) / (.Real_B(9) + .Real_B(10))
            ' Real_B(25) adds the Real_B(20) formula and the Real_B(21) formula.
            If .Real_B(2) + .Real_B(11) + .Real_B(16) + .Real_B(14) > 0 Then .Real_B(25) = (.Real_B(4) + .Real_B(11) + .Real_B(14)) / (.Real_B(2) + .Real_B(11) + .Real_B(16) + .Real_B(14)) + .Real_B(22) / .Real_B(2)
        End With

        'Set Total Team pitching stats
        For n = 1 To 29
            glTeamsDB(0).Real_P(n) = 0
        Next
        For t = 1 To glTeamsDB.Count - 1
            For n = 1 To 29
                glTeamsDB(0).Real_P(n) += glTeamsDB(t).Real_P(n)
            Next
        Next
        With glTeamsDB(0)
            ' Real_P(8) is divided by 3 in each rate. With Real_P(8)=4374 and Real_P(13)=700,
            ' Real_P(28)=700/1458*9, about 4.32.
            If .Real_P(3) > 0 Then .Real_P(29) = .Real_P(8) / 3 / .Real_P(3)
            If .Real_P(8) > 0 Then .Real_P(28) = .Real_P(13) / (.Real_P(8) / 3) * 9
            If .Real_P(12) > 0 Then .Real_P(27) = .Real_P(13) / .Real_P(12)
            If .Real_P(8) > 0 Then .Real_P(25) = (.Real_P(12) + .Real_P(9)) / (.Real_P(8) / 3)
            If .Real_P(8) > 0 Then .Real_P(24) = 9 * .Real_P(10) / (.Real_P(8) / 3)
        End With

        'Set Total Team X01 batting stats
        For n = 0 To 9
            ' All ten columns r, entries 1 to 20, are cleared before summing, so earlier team 0
            ' values do not carry over.
            For t = 1 To 20
                glTeamsDB(0).Real_F(t, n) = 0
            Next
        Next

        For t = 1 To glTeamsDB.Count - 1
            For r = 0 To 9
                For pCode = 1 To 20
                    glTeamsDB(0).Real_F(pCode, r) += glTeamsDB(t).Real_F(pCode, r)
                Next
            Next
        Next

        With glTeamsDB(0)
            For r = 0 To 9
                ' Per column, entry 15 is the sum of 3, 4 and 5, and entry 8 is the share of 3
                ' plus 4 in it. For example, 90, 8 and 2 give 100 and 0.98.
                .Real_F(15, r) = .Real_F(3, r) + .Real_F(4, r) + .Real_F(5, r)
                If .Real_F(15, r) > 0 Then .Real_F(8, r) = (.Real_F(3, r) + .Real_F(4, r)) / .Real_F(15, r)
                If .Real_F(1, r) > 0 Then .Real_F(9, r) = (.Real_F(3, r) + .Real_F(4, r)) / .Real_F(1, r)
                ' Entry 10 is (3+4) per entry 2, scaled by 9.
                If .Real_F(2, r) > 0 Then .Real_F(10, r) = (.Real_F(3, r) + .Real_F(4, r)) / .Real_F(2, r) * 9
                If .Real_F(1, r) > 0 Then .Real_F(16, r) = .Real_F(15, r) / .Real_F(1, r)
            Next
        End With
    End Sub
    ''' <summary>
    ''' Rebuilds each team's pitching and X01 totals from the players whose Team index equals that
    ''' team; Real_B is left as it is. The pitcher list is rescanned once per team and the batter
    ''' list once per team and column, so cost grows with teams times players. Run this before
    ''' SetRealTotals so the league sums use fresh team values.
    ''' </summary>
    Sub SetRealTeamTotals()
        If glBattersDB(1).SeasonCode = "RAFT" Then Exit Sub

        For tl = 1 To glTeamsDB.Count - 1
            'Set Team pitching totals
            For n = 1 To 29
                glTeamsDB(tl).Real_P(n) = 0
            Next
            ' A pitcher whose Team is 0, or beyond the last team, adds to no team.
            For p = 1 To glPitchersDB.Count - 1
                If glPitchersDB(p).Team = tl Then
                    For n = 1 To 29
                        glTeamsDB(tl).Real_P(n) += glPitchersDB(p).Stats.Real_T(n)
                    Next
                End If
            Next

            With glTeamsDB(tl)
                ' These are the same rate formulas used for team 0, applied to one team.
                If .Real_P(3) > 0 Then .Real_P(29) = .Real_P(8) / 3 / .Real_P(3)
                If .Real_P(8) > 0 Then .Real_P(28) = .Real_P(13) / (.Real_P(8) / 3) * 9
                If .Real_P(12) > 0 Then .Real_P(27) = .Real_P(13) / .Real_P(12)
                If .Real_P(8) > 0 Then .Real_P(25) = (.Real_P(12) + .Real_P(9)) / (.Real_P(8) / 3)
                If .Real_P(8) > 0 Then .Real_P(24) = 9 * .Real_P(10) / (.Real_P(8) / 3)
            End With

            For r = 0 To 9
                'Set Team X01 totals
                For n = 1 To 20
                    glTeamsDB(tl).Real_F(n, r) = 0
                Next
                ' Batters feed X01 from Stats.RealF_T, one column r at a time.
                For b = 1 To glBattersDB.Count - 1
                    If glBattersDB(b).Team = tl Then
                        For n = 1 To 20
                            glTeamsDB(tl).Real_F(n, r) += glBattersDB(b).Stats.RealF_T(n, r)
                        Next
                    End If
                Next
            Next

            With glTeamsDB(tl)
                For r = 0 To 9
                    .Real_F(15, r) = .Real_F(3, r) + .Real_F(4, r) + .Real_F(5, r)
                    If .Real_F(15, r) > 0 Then .Real_F(8, r) = (.Real_F(3, r) + .Real_F(4, r)) / .Real_F(15, r)
                    If .Real_F(1, r) > 0 Then .Real_F(9, r) = (.Real_F(3, r) + .Real_F(4, r)) / .Real_F(1, r)
                    If .Real_F(2, r) > 0 Then .Real_F(10, r) = (.Real_F(3, r) + .Real_F(4, r)) / .Real_F(2, r) * 9
                    If .Real_F(1, r) > 0 Then .Real_F(16, r) = .Real_F(15, r) / .Real_F(1, r)
                Next
            End With
        Next tl

    End Sub
    ''' <summary>
    ''' Does the same pitching rebuild as SetRealTeamTotals, but only for teams whose Year is 1946;
    ''' X01 is untouched. Team 0 is refreshed only if at least one team matched, so a season with no
    ''' 1946 team is left unchanged.
    ''' </summary>
    Sub SetRealPitcherTeamTotals()
        If glBattersDB(1).SeasonCode = "RAFT" Then Exit Sub

        Dim flgChange As Boolean
        flgChange = False
        'Set Team pitching totals
        For tl = 1 To glTeamsDB.Count - 1
            If glTeamsDB(tl).Year = 1946 Then
                flgChange = True
                For n = 1 To 29
                    glTeamsDB(tl).Real_P(n) = 0
                Next
                For p = 1 To glPitchersDB.Count - 1
                    If glPitchersDB(p).Team = tl Then
                        For n = 1 To 29
                            glTeamsDB(tl).Real_P(n) += glPitchersDB(p).Stats.Real_T(n)
                        Next
                    End If
                Next

                With glTeamsDB(tl)
                    If .Real_P(3) > 0 Then .Real_P(29) = .Real_P(8) / 3 / .Real_P(3)
                    If .Real_P(8) > 0 Then .Real_P(28) = .Real_P(13) / (.Real_P(8) / 3) * 9
                    If .Real_P(12) > 0 Then .Real_P(27) = .Real_P(13) / .Real_P(12)
                    If .Real_P(8) > 0 Then .Real_P(25) = (.Real_P(12) + .Real_P(9)) / (.Real_P(8) / 3)
                    If .Real_P(8) > 0 Then .Real_P(24) = 9 * .Real_P(10) / (.Real_P(8) / 3)
                End With
            End If
        Next tl
        ' SetRealTotals re-sums batting and X01 as well as pitching.
        If flgChange Then SetRealTotals()

    End Sub
    ''' <summary>
    ''' Builds team 0 for RAFT seasons from player lines, scaling each player's Stats.Real_S by a
    ''' reference count from glPStatsB or glPStatsP. It has no RAFT check of its own and does not
    ''' touch Real_F.
    ''' </summary>
    Sub SetRealTotalsRAFT()
        'Set Total Team batting stats
        For n = 1 To 25
            glTeamsDB(0).Real_B(n) = 0
        Next

        'Set Total Team pitching stats
        For n = 1 To 29
            glTeamsDB(0).Real_P(n) = 0
        Next

        For ix = 1 To glBattersDB.Count - 1
            With glBattersDB(ix)
                ' Batters with no mapped BatID, or with Real_S(2) of 0, are skipped, which also
                ' keeps the division below away from zero.
                Dim bid As Integer = glUIDDB(.UID).BatID
                If bid > 0 And .Stats.Real_S(2) > 0 Then
                    Dim pct As Single = glPStatsB(bid).Data(4, 0, 0)
                    ' pct is Data(4,0,0) over Real_S(2). For example, 300 over 600 gives 0.5, so a
                    ' Real_S(4) of 151 adds Math.Round(75.5)=76 under the default
                    ' round-half-to-even.
                    pct /= .Stats.Real_S(2)

                    For n As Integer = 1 To 25
                        ' Each entry is rounded before it is added, so team 0 can differ from
                        ' rounding one scaled sum. Entries 19 to 25 are also added scaled until
                        ' they are rebuilt below.
                        glTeamsDB(0).Real_B(n) += Math.Round(.Stats.Real_S(n) * pct, 0)
                    Next
                End If
            End With

        Next
        For ix = 1 To glPitchersDB.Count - 1
            With glPitchersDB(ix)
                Dim pid As Integer = glUIDDB(.UID).PitchID
                If pid > 0 And .Stats.Real_S(18) > 0 Then
                    ' Pitchers use Data(21,0,0) over Real_S(18) in the same way.
                    Dim pct As Single = glPStatsP(pid).Data(21, 0, 0)
                    pct /= .Stats.Real_S(18)

                    For n As Integer = 1 To 29
                        glTeamsDB(0).Real_P(n) += Math.Round(.Stats.Real_S(n) * pct, 0)
                    Next
                End If
            End With

        Next

        ' Rates are recomputed from the rounded sums with the formulas from SetRealTotals.
        With glTeamsDB(0)
            If .Real_B(2) > 0 Then .Real_B(19) = .Real_B(4) / .Real_B(2)
            If .Real_B(2) + .Real_B(11) + .Real_B(16) + .Real_B(14) > 0 Then .Real_B(20) = (.Real_B(4) + .Real_B(11) + .Real_B(14)) / (.Real_B(2) + .Real_B(11) + .Real_B(16) + .Real_B(14))
            If .Real_B(2) > 0 Then .Real_B(21) = .Real_B(22) / .Real_B(2)
            If .Real_B(2) + .Real_B(11) > 0 Then .Real_B(23) = (.Real_B(4) + .Real_B(11)) * .Real_B(22) / (.Real_B(2) + .Real_B(11))
            If .Real_B(9) + .Real_B(10) > 0 Then .Real_B(24) = .Real_B(9) / (.Real_B(9) + .Real_B(10))
            If .Real_B(2) + .Real_B(11) + .Real_B(16) + .Real_B(14) > 0 Then .Real_B(25) = (.Real_B(4) + .Real_B(11) + .Real_B(14)) / (.Real_B(2) + .Real_B(11) + .Real_B(16) + .Real_B(14)) + .Real_B(22) / .Real_B(2)

            If .Real_P(3) > 0 Then .Real_P(29) = .Real_P(8) / 3 / .Real_P(3)
            If .Real_P(8) > 0 Then .Real_P(28) = .Real_P(13) / (.Real_P(8) / 3) * 9
            If .Real_P(12) > 0 Then .Real_P(27) = .Real_P(13) / .Real_P(12)
            If .Real_P(8) > 0 Then .Real_P(25) = (.Real_P(12) + .Real_P(9)) / (.Real_P(8) / 3)
            If .Real_P(8) > 0 Then .Real_P(24) = 9 * .Real_P(10) / (.Real_P(8) / 3)
        End With
    End Sub

    ''' <summary>
    ''' Writes one line per UID entry to UID_&lt;year&gt;.dat in the user folder, replacing any
    ''' existing file. Each line holds the full name, a team label and the UID, comma-separated.
    ''' </summary>
    Sub ExportUIDs()
        Dim fName As String

        Dim objWriter As System.IO.StreamWriter
        fName = glUserPath & "UID_" & glYear & ".dat"
        Dim objFS As FileStream = New FileStream(fName, FileMode.Create, FileAccess.Write, FileShare.None)
        objWriter = New StreamWriter(objFS)

        Dim s As String

        For uc = 1 To glUIDDB.Count - 1
            s = Trim(glUIDDB(uc).cName) & " " & Trim(glUIDDB(uc).sName) & ","
            Dim t As String = ""
            ' The last slot with a nonzero ReverseID_BT decides the label. Slot 0 gives that
            ' team's short name; slot tix gives tix+1 followed by Tm. With slots 0 and 1 set, t
            ' ends as 2Tm; with none set, it stays empty.
            For tix = 0 To 5
                If glUIDDB(uc).ReverseID_BT(tix) > 0 Then
                    If tix = 0 Then
                        t = glTeamsDB(glUIDDB(uc).ReverseID_BT(tix)).sName
                    Else
                        t = Format(tix + 1, "") & "Tm"
                    End If
                End If
            Next
            s &= t
            objWriter.WriteLine(s & "," & glUIDDB(uc).UID)

        Next


        ' Closing the writer before the stream flushes its buffered text to the file.
        objWriter.Close()
        objFS.Close()

        objWriter = Nothing
        objFS = Nothing
    End Sub
    ''' <summary>
    ''' Does its work only while PBImportNew is False, and never for 2012; it sets the flag when
    ''' done. For each batter it clears an Arm of -1 on Fielding(2). It sets -1 again where
    ''' RealF_S(7,2) divided by RealF_S(2,2)/9 reaches 0.165. For example, 10 and 450 give
    ''' 10/50=0.2, so Arm becomes -1.
    ''' </summary>
    Sub ImportPB()
        'Fix Errors due to new PB statistics
        If Not glSeasonOptions.PBImportNew And glYear <> "2012" Then
            For n = 1 To glBattersDB.Count - 1
                If glBattersDB(n).Fielding(2).Arm = -1 Then glBattersDB(n).Fielding(2).Arm = 0
                ' CInt rounds to the nearest integer, with halves to even, before the test.
                Dim t As Integer = CInt(glBattersDB(n).Stats.RealF_S(7, 2))
                Dim b As Integer = CInt(glBattersDB(n).Stats.RealF_S(2, 2))
                If t > 0 And b > 0 Then
                    Dim avg As Single = t / (b / 9)
                    If avg >= 0.165 Then glBattersDB(n).Fielding(2).Arm = -1
                End If
            Next
            glSeasonOptions.PBImportNew = True
        End If
    End Sub

    Sub Set1976CloserUsage()

    End Sub

    ''' <summary>
    ''' Adds to the current season each pitcher from the 1923NNL season's Pitchers.re4 whose UIDS
    ''' matches a batter who has no pitcher record yet. The added pitcher is placed on that batter's
    ''' team.
    ''' </summary>
    Sub FixNNLNew()
        Dim pSource As New ObservableCollection(Of c_PitchersDB)

        Dim fBase As String = glUserPath & "seasons\" & Trim("1923NNL") & "\"

        LSBinary(pSource, fBase & "Pitchers.re4", True)

        For nb = 1 To glBattersDB.Count - 1
            With glBattersDB(nb)
                Dim b As Boolean = False
                For npb = 1 To glPitchersDB.Count - 1
                    ' Pitchers added earlier in this loop count too, so two batters with the same
                    ' UIDS add only one pitcher.
                    If glPitchersDB(npb).UIDS = .UIDS Then b = True : Exit For
                Next
                If b = False Then
                    ' Only the first source match is taken; a batter with no match gets no
                    ' pitcher.
                    For i = 1 To pSource.Count - 1
                        If pSource(i).UIDS = .UIDS Then
                            pSource(i).Team = .Team
                            glPitchersDB.Add(pSource(i))
                            Exit For
                        End If
                    Next
                End If
            End With
        Next
        ' These run once, after every addition is made.
        SetUID()
        SetCrossPlayers()
        SetRealUIDNames()
    End Sub

    ''' <summary>
    ''' Writes each pitcher flagged Closer as cName, sName, team short name and Year, ending with a
    ''' comma. That field order matches what SetCloserUsage reads from ClosersV4.txt, with the usage
    ''' field left empty.
    ''' </summary>
    Sub OutputClosers()
        Dim sOut As String
        Dim objWriter As StreamWriter
        sOut = glUserPath & "data\Closers1986.txt"
        ' FileMode.Truncate needs the file to exist already; it is not created here.
        Dim objFS As FileStream = New FileStream(sOut, FileMode.Truncate, FileAccess.Write)
        objWriter = New StreamWriter(objFS)
        For p = 1 To glPitchersDB.Count - 1
            With glPitchersDB(p)
                If .Closer Then
                    objWriter.WriteLine(.cName & "," & .sName & "," & glTeamsDB(.Team).sName & "," & .Year & ",")
                End If
            End With
        Next

        objWriter.Close()
        objFS.Close()
    End Sub
    ''' <summary>
    ''' Resets every pitcher's closer flag and usage text, and the season's closer count.
    ''' </summary>
    Sub ClearClosers()
        For pcheck = 1 To glPitchersDB.Count - 1
            glPitchersDB(pcheck).Closer = False
            glPitchersDB(pcheck).CloserUsage = ""
        Next
        glSeasonOptions.CloserCount = 0
    End Sub
    ''' <summary>
    ''' Sets closer flags from ClosersRAFT.txt under glPath; if the file is missing, nothing
    ''' changes, not even existing flags. Each line gives team short name, year, and cName plus
    ''' sName joined by one space. Matching ignores case and outer spaces, but the record's team
    ''' name is not trimmed. CloserUsage is not read from this file.
    ''' </summary>
    Sub SetCloserUsageRAFT()


        Dim CloserList As String = glPath & "data\fix\ClosersRAFT.txt"
        If File.Exists(CloserList) Then

            Dim Reader As StreamReader
            Dim fs As FileStream = New FileStream(CloserList, FileMode.Open, FileAccess.Read)
            Dim line As String
            Reader = New StreamReader(fs)
            ' Flags are cleared only after the file is known to exist. Afterwards only listed
            ' pitchers, plus those marked CHANGE, are closers.
            For p = 1 To glPitchersDB.Count - 1
                glPitchersDB(p).Closer = False
            Next
            While Not Reader.EndOfStream
                line = Reader.ReadLine()
                Dim lineEntries() As String
                ' Each line needs at least three fields; a blank line splits into one field and
                ' throws when field 1 is read.
                lineEntries = Split(line, ",")

                For p = 1 To glPitchersDB.Count - 1
                    ' The team range test guards the nested glTeamsDB lookup. Val turns a
                    ' non-numeric year into 0.
                    If Val(lineEntries(1)) = glPitchersDB(p).Year And glPitchersDB(p).Team > 0 And glPitchersDB(p).Team <= glTeamsDB.Count - 1 Then
                        If LCase(Trim(lineEntries(2))) = LCase(Trim(glPitchersDB(p).cName)) & " " & LCase(Trim(glPitchersDB(p).sName)) Then
                            If LCase(Trim(lineEntries(0))) = LCase(glTeamsDB(glPitchersDB(p).Team).sName) Then
                                glPitchersDB(p).Closer = True
                            End If
                        End If
                    End If

                Next
            End While

            Reader.Close()
            fs.Close()
            ' An exact, case-sensitive CHANGE becomes a closer flag with empty usage. Here it can
            ' only come from state set before this call.
            For p = 1 To glPitchersDB.Count - 1
                If glPitchersDB(p).CloserUsage = "CHANGE" Then
                    glPitchersDB(p).Closer = True
                    glPitchersDB(p).CloserUsage = ""
                End If
            Next
            ' The count is copied from glData, not counted from the flags just set.
            glSeasonOptions.CloserCount = glData.CloserCount
        End If


    End Sub

    ''' <summary>
    ''' Follows the same flow as SetCloserUsageRAFT on ClosersV4.txt, with fields cName, sName, team
    ''' short name, year and usage. Each matched pitcher also stores the usage field.
    ''' </summary>
    Sub SetCloserUsage()
        Dim CloserList As String = glPath & "data\fix\ClosersV4.txt"
        Dim line As String = Nothing
        If File.Exists(CloserList) Then

            Dim Reader As StreamReader
            Dim fs As FileStream = New FileStream(CloserList, FileMode.Open, FileAccess.Read)
            Reader = New StreamReader(fs)
            For p = 1 To glPitchersDB.Count - 1
                glPitchersDB(p).Closer = False
            Next
            While Not Reader.EndOfStream
                line = Reader.ReadLine()
                Dim lineEntries() As String
                ' Field 3 is read for every line, so each line needs at least four fields; field 4
                ' is read only on a full match.
                lineEntries = Split(line, ",")

                For p = 1 To glPitchersDB.Count - 1
                    If Val(lineEntries(3)) = glPitchersDB(p).Year And glPitchersDB(p).Team > 0 And glPitchersDB(p).Team <= glTeamsDB.Count - 1 Then
                        If LCase(Trim(lineEntries(0))) = LCase(Trim(glPitchersDB(p).cName)) Then
                            If LCase(Trim(lineEntries(1))) = LCase(Trim(glPitchersDB(p).sName)) Then
                                If LCase(Trim(lineEntries(2))) = LCase(glTeamsDB(glPitchersDB(p).Team).sName) Then
                                    ' If several lines match one pitcher, the last line's usage
                                    ' stays. Pitchers no line matches keep their old usage.
                                    glPitchersDB(p).Closer = True
                                    glPitchersDB(p).CloserUsage = lineEntries(4)
                                End If
                            End If
                        End If
                    End If

                Next
            End While
            ' Prints the last line read, or nothing for an empty file.
            Debug.Print(line)
            Reader.Close()
            fs.Close()
            ' Field 4 is stored untrimmed, so only an exact CHANGE with no spaces is caught here.
            ' Pitchers listed with it, and pitchers carrying it from before the call, both end as
            ' closers with empty usage.
            For p = 1 To glPitchersDB.Count - 1
                If glPitchersDB(p).CloserUsage = "CHANGE" Then
                    glPitchersDB(p).Closer = True
                    glPitchersDB(p).CloserUsage = ""
                End If
            Next
            glSeasonOptions.CloserCount = glData.CloserCount
        End If

    End Sub


End Module
