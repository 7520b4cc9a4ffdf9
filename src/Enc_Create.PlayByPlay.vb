' Turns the current game's play list into the rows of an encyclopedia box score's play-by-play.
' AddEncPBP walks the plays from index 1 on. For each play it may add a half-inning footer and
' header, a pitching-change row, the substitution rows from ShowEncPBPSub, the play row itself and
' an ejection note. After the last play it adds a rain note and a final footer.
' GetEncInningsHeader supplies each header's text by recounting runs from the first play. The
' running totals for runs, hits, errors, the score and each side's current pitcher are
' module-level, and AddEncPBP resets them when it starts, so each call rebuilds them from the
' first play.
Imports System.Data.SqlClient

Partial Module Enc_Create

    '-----------------------------------------------------------------------------------------------
    Public Sub AddEncPBP(ByRef Game As c_EncBox)
        Dim EncStat As c_EncStats
        Dim PBP As c_EncBoxPBP
        Dim sString As String
        Dim sData As String
        Dim sBatTeam As Integer
        Dim I As Integer
        Dim IDX As Long
        Dim Last As Integer
        Dim UID As Integer
        Dim BID As Integer
        Dim PID As Integer
        Dim pTH As String
        Dim pBat As String
        Dim pPit As String
        Dim Temp As c_EncGame

        ' Nothing here clears Game.PBP, so rows are appended after any already in it. The score
        ' and both pitcher slots are reset first because the footers and pitching-change checks
        ' read them.
        mScore(0) = 0
        mScore(1) = 0
        ' sBatTeam starts at 1, so a first play with BatTeam 0 differs from it and produces the
        ' opening header. The I <> 1 check below keeps that first change from also writing a
        ' footer.
        sBatTeam = 1
        mPitcher(0) = 0
        mPitcher(1) = 0

        mRuns = 0
        sString = ""
        ' Index 0 of the play list is never read; plays run from 1 to Count - 1. With only index 0
        ' present the loop body never runs.
        For I = 1 To glGA(glData.RTSGame).PBP.Count - 1
            With glGA(glData.RTSGame).PBP(I)
                sString = ""
                ' A change of batting team marks a new half inning. The finished half gets a
                ' footer built from the counters, then the new half gets a header and the counters
                ' start over.
                If sBatTeam <> .BatTeam Then
                    If I <> 1 Then

                        If mRuns = 1 Then
                            sString = Format(mRuns, "") & " run, "
                        Else
                            sString = Format(mRuns, "") & " runs, "
                        End If

                        If mHits = 1 Then
                            sString = sString & Format(mHits, "") & " hit, "
                        Else
                            sString = sString & Format(mHits, "") & " hits, "
                        End If

                        If mErrors = 1 Then
                            sString = sString & Format(mErrors, "") & " error, "
                        Else
                            sString = sString & Format(mErrors, "") & " errors, "
                        End If

                        ' LOB comes from the previous play, which is the last play of the finished
                        ' half. The score shown is the running total through that half. Example: 1
                        ' run, 2 hits, no errors and 1 left on base give "1 run, 2 hits, 0 errors,
                        ' 1 LOB. ", followed by both team names and scores.
                        sString = sString & Format(glGA(glData.RTSGame).PBP(I - 1).LOB, "") & " LOB. "

                        sString = sString & fGetNameT(glGA(glData.RTSGame).Team(0).id, False) & " " & Format(mScore(0), "") & ", "
                        sString = sString & fGetNameT(glGA(glData.RTSGame).Team(1).id, False) & " " & Format(mScore(1), "")

                        Game.PBP.Add(New c_EncBoxPBP)
                        With Game.PBP(Game.PBP.Count - 1)
                            .Inn = glGA(glData.RTSGame).PBP(I - 1).Inns
                            .Footer = True
                            .Detail = sString
                        End With

                    End If
                    sBatTeam = .BatTeam

                    Game.PBP.Add(New c_EncBoxPBP)
                    With Game.PBP(Game.PBP.Count - 1)
                        .Inn = glGA(glData.RTSGame).PBP(I).Inns
                        .Header = True
                        sString = GetEncInningsHeader(I)
                        .Detail = sString
                    End With
                    ' mLOB is reset with the others, but the footers take LOB from the play record
                    ' instead.
                    mRuns = 0
                    mLOB = 0
                    mHits = 0
                    mErrors = 0
                End If

                ' mPitcher is indexed by the fielding side, 1 - BatTeam. A slot of 0 means that
                ' side has no pitcher recorded yet, so its first pitcher is stored without a
                ' change row. Only a later, different pitcher produces "new replaces old
                ' pitching".
                If mPitcher(1 - .BatTeam) <> .Pitcher Then
                    If mPitcher(1 - .BatTeam) > 0 Then
                        ' This first lookup uses the play's pitcher, the one coming in; the second
                        ' uses the stored one, the one leaving. A Throws value of 2 gives "(L) "
                        ' and anything else "(R) ". Both prefixes are dropped unless glData.Test
                        ' is True.
                        PID = glGA(glData.RTSGame).Team(1 - .BatTeam).PitchStats(.Pitcher).id
                        pPit = "(R) "
                        If glPitchersDB(glGA(glData.RTSGame).Team(1 - .BatTeam).PitchRosterID(PID)).Throws = 2 Then pPit = "(L) "
                        If glData.Test = False Then pPit = ""
                        sData = pPit & Trim(glPitchersDB(glGA(glData.RTSGame).Team(1 - .BatTeam).PitchRosterID(PID)).cName) & " " & Trim(glPitchersDB(glGA(glData.RTSGame).Team(1 - .BatTeam).PitchRosterID(PID)).sName)

                        PID = glGA(glData.RTSGame).Team(1 - .BatTeam).PitchStats(mPitcher(1 - .BatTeam)).id
                        pPit = "(R) "
                        If glPitchersDB(glGA(glData.RTSGame).Team(1 - .BatTeam).PitchRosterID(PID)).Throws = 2 Then pPit = "(L) "
                        If glData.Test = False Then pPit = ""
                        sData = sData & " replaces " & pPit & Trim(glPitchersDB(glGA(glData.RTSGame).Team(1 - .BatTeam).PitchRosterID(PID)).cName) & " " & Trim(glPitchersDB(glGA(glData.RTSGame).Team(1 - .BatTeam).PitchRosterID(PID)).sName)

                        sData = sData & " pitching"

                        Game.PBP.Add(New c_EncBoxPBP)
                        With Game.PBP(Game.PBP.Count - 1)
                            .Inn = glGA(glData.RTSGame).PBP(I).Inns
                            .BoxSub = True
                            .Detail = sData
                        End With
                    End If
                    mPitcher(1 - .BatTeam) = .Pitcher
                End If

                ' Substitution rows for this play go in before the play's own row.
                ShowEncPBPSub(Game, I)

                sString = ""

                ' This is the play's own row. Its Score is set before this play's runs are added,
                ' so it shows the score when the play began.
                Game.PBP.Add(New c_EncBoxPBP)
                Game.PBP(Game.PBP.Count - 1).Inn = glGA(glData.RTSGame).PBP(I).Inns

                ' OutsRuns holds one "O" per out recorded on the play, followed by one "R" per
                ' run. Example: two outs and one run give "OOR".
                If glGA(glData.RTSGame).PBP(I).NOOuts > 0 Then
                    For NoOuts = 1 To glGA(glData.RTSGame).PBP(I).NOOuts
                        sString = sString & "O"
                    Next
                End If

                Dim NO As String
                NO = ""

                Game.PBP(Game.PBP.Count - 1).Score = mScore(0) & "-" & mScore(1)

                ' A base result or throw base result of 8 counts as a run for the batting side.
                ' Bases 0 to 3 are checked in both arrays, so one play can score several runs.
                For Base = 0 To 3
                    If .BaseResult(Base) = 8 Then
                        sString = sString & "R"
                        mRuns += 1
                        mScore(.BatTeam) += 1
                        NO = "B"
                    End If
                    If .ThrowBaseResult(Base) = 8 Then
                        sString = sString & "R"
                        mRuns += 1
                        mScore(.BatTeam) += 1
                        NO = "B"
                    End If
                Next

                Game.PBP(Game.PBP.Count - 1).OutsRuns = sString

                'Base Runners on base coming into this play
                sString = "- - -"

                ' ROB starts as "- - -", and positions 1, 3 and 5 are overwritten for occupied
                ' bases. Example: runners on first and third give "1 - 3".
                If .Base(1) > 0 Then Mid$(sString, 1, 1) = "1"
                If .Base(2) > 0 Then Mid$(sString, 3, 1) = "2"
                If .Base(3) > 0 Then Mid$(sString, 5, 1) = "3"

                Game.PBP(Game.PBP.Count - 1).ROB = sString

                'Batter
                UID = glGA(glData.RTSGame).Team(sBatTeam).BatStats(.Batter).id
                sString = ""
                ' A batter id of 0 leaves the Batter field unset. Bats 2 gives "(L) ", 3 gives
                ' "(B) " and anything else "(R) ". sBatTeam equals .BatTeam here because the
                ' header block above synced it.
                If UID > 0 Then
                    pBat = "(R) "
                    If glBattersDB(glGA(glData.RTSGame).Team(sBatTeam).BatRosterID(UID)).Bats = 2 Then pBat = "(L) "
                    If glBattersDB(glGA(glData.RTSGame).Team(sBatTeam).BatRosterID(UID)).Bats = 3 Then pBat = "(B) "
                    sString = pBat & Trim(glBattersDB(glGA(glData.RTSGame).Team(sBatTeam).BatRosterID(UID)).cName) & " " & Trim(glBattersDB(glGA(glData.RTSGame).Team(sBatTeam).BatRosterID(UID)).sName)
                    Game.PBP(Game.PBP.Count - 1).Batter = sString
                End If

                'Pitcher
                UID = glGA(glData.RTSGame).Team(1 - sBatTeam).PitchStats(.Pitcher).id
                ' Unlike the change row and the header, the pitcher column always carries the
                ' handedness prefix, whatever glData.Test holds.
                pPit = "(R) "
                If glPitchersDB(glGA(glData.RTSGame).Team(1 - sBatTeam).PitchRosterID(UID)).Throws = 2 Then pPit = "(L) "
                Game.PBP(Game.PBP.Count - 1).Pitcher = pPit & Trim(glPitchersDB(glGA(glData.RTSGame).Team(1 - sBatTeam).PitchRosterID(UID)).cName) & " " & Trim(glPitchersDB(glGA(glData.RTSGame).Team(1 - sBatTeam).PitchRosterID(UID)).sName)

                ' For the half-inning footer, results 7 to 10 count as hits and 11 or 99 as
                ' errors. A throwing error on the same play adds one more error.
                Select Case .Result
                    Case 7, 8, 9, 10
                        mHits += 1
                    Case 11, 99
                        mErrors += 1
                End Select

                If .ThrowError = True Then mErrors += 1
                Game.PBP(Game.PBP.Count - 1).Detail = Engine_GetScoring.fGetScoring_Long(I, False)

                'Chart
                sString = ""

                ' Column -1 shows "B", -2 shows "HR" and 7 shows "RP"; other columns show their
                ' number. Column 7 pairs with RPR and the rest with PitchResult. So column 3 with
                ' pitch result 12 gives "3/12", and column 7 with RPR 5 gives "RP/5". Column 0
                ' leaves Chart unset.
                If .Column = -1 Then
                    sString = "B"
                ElseIf .Column = -2 Then
                    sString = "HR"
                ElseIf .Column = 7 Then
                    sString = "RP"
                Else : sString = Format(.Column, "")
                End If

                If .Column = 7 Then
                    sString = sString & "/" & Format(.RPR, "")
                Else
                    sString = sString & "/" & Format(.PitchResult, "")
                End If

                If .Column <> 0 Then Game.PBP(Game.PBP.Count - 1).Chart = sString

                'Ejected
                If .Ejected(1, 0) > 0 Then
                    ' Only slot 1 decides whether a note is written. Slots 1 to 8 are then each
                    ' listed if filled. A second column of 0 looks the id up among batters; any
                    ' other value looks it up among pitchers.
                    sString = "Ejected: "
                    For X = 1 To 8
                        If .Ejected(X, 0) > 0 Then
                            If .Ejected(X, 1) = 0 Then
                                sString = sString & Trim(glBattersDB(.Ejected(X, 0)).sName) & ", "
                            Else
                                sString = sString & Trim(glPitchersDB(.Ejected(X, 0)).sName) & ", "
                            End If
                        End If
                    Next
                    ' Drops the trailing ", " left by the last name added.
                    sString = Left$(sString, Len(sString) - 2)
                    Game.PBP.Add(New c_EncBoxPBP)
                    With Game.PBP(Game.PBP.Count - 1)
                        .Inn = glGA(glData.RTSGame).PBP(I).Inns
                        .Note = True
                        .Detail = sString
                    End With
                End If
            End With
        Next

        ' A called game gets a note placed in the inning of the last play.
        If glGA(glData.RTSGame).Called > 0 Then
            sString = "Game called due to rain."
            Game.PBP.Add(New c_EncBoxPBP)
            With Game.PBP(Game.PBP.Count - 1)
                .Inn = glGA(glData.RTSGame).PBP(glGA(glData.RTSGame).PBP.Count - 1).Inns
                .Note = True
                .Detail = sString
            End With
        End If

        sString = ""

        ' The final half inning never reaches a batting-team change, so its footer is written
        ' here, using the last play's LOB. With no plays past index 0 it is skipped.
        If glGA(glData.RTSGame).PBP.Count > 1 Then

            If mRuns = 1 Then
                sString = Format(mRuns, "") & " run, "
            Else
                sString = Format(mRuns, "") & " runs, "
            End If

            If mHits = 1 Then
                sString = sString & Format(mHits, "") & " hit, "
            Else
                sString = sString & Format(mHits, "") & " hits, "
            End If

            If mErrors = 1 Then
                sString = sString & Format(mErrors, "") & " error, "
            Else
                sString = sString & Format(mErrors, "") & " errors, "
            End If

            sString = sString & Format(glGA(glData.RTSGame).PBP(glGA(glData.RTSGame).PBP.Count - 1).LOB, "") & " LOB. "

            sString = sString & fGetNameT(glGA(glData.RTSGame).Team(0).id, False) & " " & Format(mScore(0), "") & ", "
            sString = sString & fGetNameT(glGA(glData.RTSGame).Team(1).id, False) & " " & Format(mScore(1), "")

            Game.PBP.Add(New c_EncBoxPBP)
            With Game.PBP(Game.PBP.Count - 1)
                .Inn = glGA(glData.RTSGame).PBP(glGA(glData.RTSGame).PBP.Count - 1).Inns
                .Footer = True
                .Detail = sString
            End With
        End If
    End Sub
    '-----------------------------------------------------------------------------------------------
    Public Function GetEncInningsHeader(ByVal sThisPBP As Integer) As String
        ' Builds the header for the play at sThisPBP, for example "Top of the " plus fGetTH of the
        ' inning, the batting team, "Behind 2-3, ", the pitcher and "facing 4-5-6".
        Dim sString As String
        Dim Score() As Integer
        Dim sTH As String
        Dim sHandedness As String

        ' ReDim gives two zeroed slots indexed by team 0 and 1, so each call recounts from
        ' nothing.
        ReDim Score(1)

        With glGA(glData.RTSGame).PBP(sThisPBP)

            sString = ""

            If .BatTeam = 1 Then
                sString = "Bottom of the "
            Else
                sString = "Top of the "
            End If
            sString = sString & fGetTH(.Inns) & ", "

            sString = sString & fGetNameT(glGA(glData.RTSGame).Team(.BatTeam).id, False) & " Batting, "

            ' The score is recounted from play 1 up to the play before this one. The scan stops
            ' early at any earlier play with the same batting team in the same inning, so runs
            ' from this half inning are left out.
            For I = 1 To sThisPBP - 1

                If glGA(glData.RTSGame).PBP(I).BatTeam = .BatTeam And glGA(glData.RTSGame).PBP(I).Inns = .Inns Then Exit For
                For R = 0 To 3

                    If glGA(glData.RTSGame).PBP(I).BaseResult(R) = 8 Then Score(glGA(glData.RTSGame).PBP(I).BatTeam) += 1
                    If glGA(glData.RTSGame).PBP(I).ThrowBaseResult(R) = 8 Then Score(glGA(glData.RTSGame).PBP(I).BatTeam) += 1
                Next
            Next

            ' Scores are compared from the batting side's view: 2 for the batting side and 3 for
            ' the other give "Behind 2-3, ".
            If Score(.BatTeam) = Score(1 - .BatTeam) Then
                sString = sString & "Tied "
            ElseIf Score(.BatTeam) > Score(1 - .BatTeam) Then
                sString = sString & "Ahead "
            Else
                sString = sString & "Behind "
            End If
            sString = sString & Format(Score(.BatTeam), "") & "-" & Format(Score(1 - .BatTeam), "") & ", "


            Dim P As Integer
            P = glGA(glData.RTSGame).Team(1 - .BatTeam).PitchStats(.Pitcher).id
            sTH = Trim(glPitchersDB(glGA(glData.RTSGame).Team(1 - .BatTeam).PitchRosterID(P)).cName) & " " & Trim(glPitchersDB(glGA(glData.RTSGame).Team(1 - .BatTeam).PitchRosterID(P)).sName)

            sHandedness = "(R) "
            If (glPitchersDB(glGA(glData.RTSGame).Team(1 - .BatTeam).PitchRosterID(P)).Throws = 2) Then sHandedness = "(L) "
            ' As in AddEncPBP, the handedness prefix appears only when glData.Test is True.
            If glData.Test = False Then sHandedness = ""
            sString = sString & sHandedness & sTH & " facing "

            ' Lists the next three lineup spots, wrapping from 9 to 1: BatterUp 8 gives "8-9-1". A
            ' value outside 1 to 9 adds nothing after "facing ".
            Select Case .BatterUp
                Case 1 To 7
                    sString = sString & Format(.BatterUp, "")
                    sString = sString & "-" & Format(.BatterUp + 1, "")
                    sString = sString & "-" & Format(.BatterUp + 2, "")
                Case 8
                    sString = sString & "8-9-1"
                Case 9
                    sString = sString & "9-1-2"
            End Select

        End With

        Return sString
    End Function
    '-----------------------------------------------------------------------------------------------
    Public Sub ShowEncPBPSub(ByRef Game As c_EncBox, ByVal ThisPBP As Integer)
        ' Reads the play's substitution string for each team, 0 then 1. It writes at most one
        ' BoxSub row per team, joining all of that team's descriptions with ", ".
        Dim I As Integer
        With glGA(glData.RTSGame).PBP(ThisPBP)
            For J = 0 To 1
                Dim sString As String = .Subs(J)
                Dim X As Integer, PBP As String, K As Integer, A As Integer, B As Integer, C As Integer, D As Integer, E As Integer, S As String

                ' The string is read as fixed 10-character records. Each has a code digit at
                ' position 1 and two-digit fields at 5-6 (A), 7-8 (B) and 9-10 (C), each read with
                ' Val.
                X = Len(sString) / 10
                PBP = ""

                For I = 1 To X
                    S = Mid(sString, 1 + ((I - 1) * 10), 10)
                    K = Val(Mid(S, 1, 1))
                    E = Val(Mid(S, 3, 2))
                    A = Val(Mid(S, 5, 2))
                    B = Val(Mid(S, 7, 2))
                    C = Val(Mid(S, 9, 2))
                    Select Case K
                        Case 1  '= substitution: pinch-hitting
                            If PBP <> "" Then PBP = PBP & ", "
                            ' A is a roster slot. The name comes from the batter database through
                            ' glUIDDB, and fGetSubbed names the player replaced.
                            PBP = PBP & glUIDDB(glBattersDB(glGA(glData.RTSGame).Team(J).BatRosterID(A)).UID).sNameF & " batting for " & Display_BoxScore.fGetSubbed(A, J)
                        Case 2  '= substitution: pinch-running
                            If PBP <> "" Then PBP = PBP & ", "
                            PBP = PBP & glUIDDB(glBattersDB(glGA(glData.RTSGame).Team(J).BatRosterID(A)).UID).sNameF & " running for " & Display_BoxScore.fGetSubbed(A, J)
                        Case 3  '= change in field position
                        Case 4  '= insert new player in the game (always means that the number is now 10)
                            If PBP <> "" Then PBP = PBP & ", "
                            PBP = PBP & glUIDDB(glBattersDB(glGA(glData.RTSGame).Team(J).BatRosterID(A)).UID).sNameF
                            ' C is the field position passed to fGetFPosLong.
                            PBP = PBP & " inserted at " & fGetFPosLong(C)
                        Case 5  '= singles out the field position. it will always accompany 6.
                            ' A position change to 1 writes nothing. Otherwise player C is
                            ' reported at position B.
                            If B = 1 Then

                            Else
                                If PBP <> "" Then PBP = PBP & ", "
                                PBP = PBP & glUIDDB(glBattersDB(glGA(glData.RTSGame).Team(J).BatRosterID(C)).UID).sNameF
                                PBP = PBP & " playing " & fGetFPosLong(B)

                            End If
                        ' Codes 3 and 6 write no text.
                        Case 6  '= removed from the game without replacement (always means that the number is now 8). bb=0
                        Case 9  '= for DH only: batter has replaced pitcher as the DH
                            ' Code 9 appends like the other codes, after any text built from
                            ' earlier records for this team.
                            If PBP <> "" Then PBP = PBP & ", "
                            PBP = PBP & glUIDDB(glBattersDB(glGA(glData.RTSGame).Team(J).BatRosterID(C)).UID).sNameF
                            PBP = PBP & " batting in DH spot"
                    End Select

                Next
                ' A team whose records produce no text gets no row.
                If PBP <> "" Then
                    Game.PBP.Add(New c_EncBoxPBP)
                    With Game.PBP(Game.PBP.Count - 1)
                        .Inn = glGA(glData.RTSGame).PBP(ThisPBP).Inns
                        .BoxSub = True
                        .Detail = PBP
                    End With
                End If
            Next

        End With


    End Sub
    '-----------------------------------------------------------------------------------------------
End Module
