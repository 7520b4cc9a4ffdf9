' Patches cards in the loaded batter and pitcher databases (glBattersDB, glPitchersDB) with
' corrected records read by LSBinary from binary fix files under the data\fix folder of glPath.
' Each routine reads its fix records into local collections, scans the live database from index 1,
' and overwrites chosen rating fields in place on every live record that matches a fix record by
' trimmed names and year, or by UIDS. Most routines also set a flag on
' m_Def_Globals.glSeasonOptions. FixAll sets none and also hard-codes corrections for one batter's
' stats and one pitcher's ratings. Matching never stops at the first hit, so when several fix
' records match one live record, the last one in the file wins.
Imports System.IO
Imports System.Collections.ObjectModel

Partial Module file_LoadSaveSeason
    ''' <summary>
    ''' Applies the 1985 batter file and then the 1985 pitcher file. The season flag is assigned
    ''' first, so it is already set if a later load or copy step fails.
    ''' </summary>
    Public Sub Fix1985()
        m_Def_Globals.glSeasonOptions.Fix1985 = True
        Dim BattersDB_City As New Collection(Of c_BattersDB)
        ' The fix records live only in this local collection and are discarded when the method
        ' returns; only matched live records keep the changes.
        LSBinary(BattersDB_City, glPath & "data\fix\fix_cards_B_1985.re4", True)

        ' The scan starts at index 1, so glBattersDB(0) is never patched. Each live batter is
        ' compared with every fix record, so the work grows as live count times fix count.
        For x As Integer = 1 To glBattersDB.Count - 1
            With glBattersDB(x)

                ' Batters from other years jump to c_Exit, the label placed just before Next,
                ' which acts as a continue for the outer loop.
                If .Year <> 1985 Then : GoTo c_Exit : End If

                For t As Integer = 0 To BattersDB_City.Count - 1
                    ' A match needs equal trimmed sName and cName plus equal year, so padded text
                    ' such as "Jones  " still matches "Jones". VB's And evaluates all three tests,
                    ' and there is no Exit For, so a later matching fix record overwrites an
                    ' earlier one.
                    If Trim(.sName) = Trim(BattersDB_City(t).sName) And
                        Trim(.cName) = Trim(BattersDB_City(t).cName) And
                        .Year = Trim(BattersDB_City(t).Year) Then

                        ' Only Bats and the four matrices are replaced here; fielding, stats and
                        ' every other batter field keep their loaded values.
                        .Bats = BattersDB_City(t).Bats

                        ' Cells are copied over indices 0 to 6 in both dimensions, so both the
                        ' live and the fix arrays must be at least 7 by 7 or an index error is
                        ' raised.
                        For a As Integer = 0 To 6
                            For c As Integer = 0 To 6
                                .Matrix(a, c) = BattersDB_City(t).Matrix(a, c)
                                .Matrix1(a, c) = BattersDB_City(t).Matrix1(a, c)
                            Next
                        Next
                        For a As Integer = 0 To 6
                            For c As Integer = 0 To 6
                                .MatrixRL(a, c) = BattersDB_City(t).MatrixRL(a, c)
                            Next
                        Next

                        For a As Integer = 0 To 6
                            For c As Integer = 0 To 6
                                If BattersDB_City(t).MatrixBP(a, c) = 1 Then
                                    BattersDB_City(t).MatrixBP(a, c) = BattersDB_City(t).MatrixBP(a, c)
                                End If
                                ' Every MatrixBP cell is taken from the fix record as it stands.
                                .MatrixBP(a, c) = BattersDB_City(t).MatrixBP(a, c)
                            Next
                        Next
                    End If
                Next


            End With

c_Exit:
        Next


        ' Pitchers are patched from a second, separate file only after every batter has been
        ' processed.
        Dim PitchersDB_City As New Collection(Of c_PitchersDB)
        LSBinary(PitchersDB_City, glPath & "data\fix\fix_cards_P_1985.re4", True)
        For x As Integer = 1 To glPitchersDB.Count - 1
            With glPitchersDB(x)

                ' Same continue pattern as the batter loop: pitchers from other years skip to
                ' c_NextPitcher.
                If .Year <> 1985 Then : GoTo c_NextPitcher : End If

                For t As Integer = 0 To PitchersDB_City.Count - 1
                    ' Pitchers match on trimmed sName and cName only. The fix record's Year is not
                    ' compared, so a fix entry applies to every 1985 pitcher with those names.
                    If Trim(.sName) = Trim(PitchersDB_City(t).sName) And
                        Trim(.cName) = Trim(PitchersDB_City(t).cName) Then

                        ' Inside this With the dot refers to the fix record, which is why each
                        ' target field is written out through glPitchersDB(x).
                        With PitchersDB_City(t)
                            glPitchersDB(x).BatHand = .BatHand
                            glPitchersDB(x).Bunt = .Bunt
                            glPitchersDB(x).BCard = .BCard
                            glPitchersDB(x).BF = .BF
                            ' Fielding is assigned as a whole from the fix record before its
                            ' FError_Base is checked.
                            glPitchersDB(x).Fielding = .Fielding
                            ' A zero FError_Base is filled from FError. For example, FError 12
                            ' with FError_Base 0 leaves both at 12, while a nonzero FError_Base
                            ' from the fix file is kept.
                            If glPitchersDB(x).Fielding.FError_Base = 0 Then
                                glPitchersDB(x).Fielding.FError_Base = glPitchersDB(x).Fielding.FError
                            End If
                            glPitchersDB(x).Hold = .Hold
                            ' HR is copied as 7 rows by 3 columns, a different shape from the 7 by
                            ' 7 matrices below.
                            For a As Integer = 0 To 6
                                For c As Integer = 0 To 2
                                    glPitchersDB(x).HR(a, c) = .HR(a, c)
                                Next
                            Next
                            glPitchersDB(x).Jump = .Jump
                            glPitchersDB(x).Relief = .Relief
                            glPitchersDB(x).ReliefBonus = .ReliefBonus
                            glPitchersDB(x).RRLL = .RRLL
                            glPitchersDB(x).GBFB = .GBFB
                            glPitchersDB(x).Start = .Start
                            glPitchersDB(x).StartBonus = .StartBonus
                            glPitchersDB(x).Speed = .Speed
                            glPitchersDB(x).Steal = .Steal
                            glPitchersDB(x).Throws = .Throws
                            glPitchersDB(x).wp = .wp
                            ' Pitchers get only Matrix and Matrix1; MatrixRL and MatrixBP are not
                            ' touched on this path.
                            For a As Integer = 0 To 6
                                For c As Integer = 0 To 6
                                    glPitchersDB(x).Matrix(a, c) = .Matrix(a, c)
                                    glPitchersDB(x).Matrix1(a, c) = .Matrix1(a, c)
                                Next
                            Next
                        End With
                    End If
                Next

            End With
c_NextPitcher:
        Next
    End Sub

    ''' <summary>
    ''' Same flow as Fix1985, applied to 2018 cards and the 2018 files, with one addition: matched
    ''' batters also receive fielding values.
    ''' </summary>
    Public Sub Fix2018()
        m_Def_Globals.glSeasonOptions.Fix2018 = True
        Dim BattersDB_City As New Collection(Of c_BattersDB)
        LSBinary(BattersDB_City, glPath & "data\fix\fix_cards_B_2018.re4", True)

        For x As Integer = 1 To glBattersDB.Count - 1
            With glBattersDB(x)

                If .Year <> 2018 Then : GoTo c_Exit : End If

                For t As Integer = 0 To BattersDB_City.Count - 1
                    If Trim(.sName) = Trim(BattersDB_City(t).sName) And
                        Trim(.cName) = Trim(BattersDB_City(t).cName) And
                        .Year = Trim(BattersDB_City(t).Year) Then

                        .Bats = BattersDB_City(t).Bats

                        For a As Integer = 0 To 6
                            For c As Integer = 0 To 6
                                .Matrix(a, c) = BattersDB_City(t).Matrix(a, c)
                                .Matrix1(a, c) = BattersDB_City(t).Matrix1(a, c)
                            Next
                        Next
                        For a As Integer = 0 To 6
                            For c As Integer = 0 To 6
                                .MatrixRL(a, c) = BattersDB_City(t).MatrixRL(a, c)
                            Next
                        Next

                        For a As Integer = 0 To 6
                            For c As Integer = 0 To 6
                                If BattersDB_City(t).MatrixBP(a, c) = 1 Then
                                    BattersDB_City(t).MatrixBP(a, c) = BattersDB_City(t).MatrixBP(a, c)
                                End If
                                .MatrixBP(a, c) = BattersDB_City(t).MatrixBP(a, c)
                            Next
                        Next

                        ' Fielding entries 0 through 9 get Arm, Def, FError and Fav from the fix
                        ' record. Any other members of each entry keep their loaded values, and
                        ' both arrays need at least ten entries.
                        For a As Integer = 0 To 9
                            .Fielding(a).Arm = BattersDB_City(t).Fielding(a).Arm
                            .Fielding(a).Def = BattersDB_City(t).Fielding(a).Def
                            .Fielding(a).FError = BattersDB_City(t).Fielding(a).FError
                            .Fielding(a).Fav = BattersDB_City(t).Fielding(a).Fav
                        Next

                    End If
                Next


            End With

c_Exit:
        Next


        Dim PitchersDB_City As New Collection(Of c_PitchersDB)
        ' Pitcher handling matches Fix1985 except for the file name and the 2018 year filter.
        LSBinary(PitchersDB_City, glPath & "data\fix\fix_cards_P_2018.re4", True)
        For x As Integer = 1 To glPitchersDB.Count - 1
            With glPitchersDB(x)

                If .Year <> 2018 Then : GoTo c_NextPitcher : End If

                For t As Integer = 0 To PitchersDB_City.Count - 1
                    If Trim(.sName) = Trim(PitchersDB_City(t).sName) And
                        Trim(.cName) = Trim(PitchersDB_City(t).cName) Then

                        With PitchersDB_City(t)
                            glPitchersDB(x).BatHand = .BatHand
                            glPitchersDB(x).Bunt = .Bunt
                            glPitchersDB(x).BCard = .BCard
                            glPitchersDB(x).BF = .BF
                            glPitchersDB(x).Fielding = .Fielding
                            If glPitchersDB(x).Fielding.FError_Base = 0 Then
                                glPitchersDB(x).Fielding.FError_Base = glPitchersDB(x).Fielding.FError
                            End If
                            glPitchersDB(x).Hold = .Hold
                            For a As Integer = 0 To 6
                                For c As Integer = 0 To 2
                                    glPitchersDB(x).HR(a, c) = .HR(a, c)
                                Next
                            Next
                            glPitchersDB(x).Jump = .Jump
                            glPitchersDB(x).Relief = .Relief
                            glPitchersDB(x).ReliefBonus = .ReliefBonus
                            glPitchersDB(x).RRLL = .RRLL
                            glPitchersDB(x).GBFB = .GBFB
                            glPitchersDB(x).Start = .Start
                            glPitchersDB(x).StartBonus = .StartBonus
                            glPitchersDB(x).Speed = .Speed
                            glPitchersDB(x).Steal = .Steal
                            glPitchersDB(x).Throws = .Throws
                            glPitchersDB(x).wp = .wp
                            For a As Integer = 0 To 6
                                For c As Integer = 0 To 6
                                    glPitchersDB(x).Matrix(a, c) = .Matrix(a, c)
                                    glPitchersDB(x).Matrix1(a, c) = .Matrix1(a, c)
                                Next
                            Next
                        End With
                    End If
                Next

            End With
c_NextPitcher:
        Next
    End Sub

    ''' <summary>
    ''' Pitcher-only fix for 2021 cards that matches records by UIDS instead of names.
    ''' </summary>
    Public Sub Fix2021()
        m_Def_Globals.glSeasonOptions.Fix2021 = True

        ' The flag was already set above, so it records the fix as applied even when this file is
        ' absent and nothing changes.
        If Not File.Exists(glPath & "data\fix\fix_cards_P_2021.re4") Then
            Return
        End If

        Dim PitchersDB_City As New Collection(Of c_PitchersDB)
        LSBinary(PitchersDB_City, glPath & "data\fix\fix_cards_P_2021.re4", True)
        For x As Integer = 1 To glPitchersDB.Count - 1
            With glPitchersDB(x)

                If .Year <> 2021 Then : GoTo c_Exit : End If

                For t As Integer = 0 To PitchersDB_City.Count - 1
                    ' Only UIDS is compared, not sName or cName. Two live 2021 pitchers with the
                    ' same trimmed UIDS would both receive the same card.
                    If Trim(.UIDS) = Trim(PitchersDB_City(t).UIDS) Then

                        With PitchersDB_City(t)
                            glPitchersDB(x).BatHand = .BatHand
                            glPitchersDB(x).Bunt = .Bunt
                            glPitchersDB(x).BCard = .BCard
                            glPitchersDB(x).BF = .BF
                            ' From here on, the copied fields and the FError_Base fill-in are the
                            ' same as in the name-matched pitcher fixes.
                            glPitchersDB(x).Fielding = .Fielding
                            If glPitchersDB(x).Fielding.FError_Base = 0 Then
                                glPitchersDB(x).Fielding.FError_Base = glPitchersDB(x).Fielding.FError
                            End If
                            glPitchersDB(x).Hold = .Hold
                            For a As Integer = 0 To 6
                                For c As Integer = 0 To 2
                                    glPitchersDB(x).HR(a, c) = .HR(a, c)
                                Next
                            Next
                            glPitchersDB(x).Jump = .Jump
                            glPitchersDB(x).Relief = .Relief
                            glPitchersDB(x).ReliefBonus = .ReliefBonus
                            glPitchersDB(x).RRLL = .RRLL
                            glPitchersDB(x).GBFB = .GBFB
                            glPitchersDB(x).Start = .Start
                            glPitchersDB(x).StartBonus = .StartBonus
                            glPitchersDB(x).Speed = .Speed
                            glPitchersDB(x).Steal = .Steal
                            glPitchersDB(x).Throws = .Throws
                            glPitchersDB(x).wp = .wp
                            For a As Integer = 0 To 6
                                For c As Integer = 0 To 6
                                    glPitchersDB(x).Matrix(a, c) = .Matrix(a, c)
                                    glPitchersDB(x).Matrix1(a, c) = .Matrix1(a, c)
                                Next
                            Next
                        End With
                    End If
                Next

            End With
c_Exit:
        Next
    End Sub

    ''' <summary>
    ''' Same as Fix2021, but it reads a different fix file and records FixWebb instead.
    ''' </summary>
    Public Sub FixWebb()
        m_Def_Globals.glSeasonOptions.FixWebb = True

        ' A missing file returns quietly, with the flag already set.
        If Not File.Exists(glPath & "data\fix\webb_cards_fix_P.re4") Then
            Return
        End If

        Dim PitchersDB_City As New Collection(Of c_PitchersDB)
        LSBinary(PitchersDB_City, glPath & "data\fix\webb_cards_fix_P.re4", True)
        For x As Integer = 1 To glPitchersDB.Count - 1
            With glPitchersDB(x)

                ' As in Fix2021, only 2021 pitchers are examined.
                If .Year <> 2021 Then : GoTo c_Exit : End If

                For t As Integer = 0 To PitchersDB_City.Count - 1
                    If Trim(.UIDS) = Trim(PitchersDB_City(t).UIDS) Then

                        With PitchersDB_City(t)
                            glPitchersDB(x).BatHand = .BatHand
                            glPitchersDB(x).Bunt = .Bunt
                            glPitchersDB(x).BCard = .BCard
                            glPitchersDB(x).BF = .BF
                            glPitchersDB(x).Fielding = .Fielding
                            If glPitchersDB(x).Fielding.FError_Base = 0 Then
                                glPitchersDB(x).Fielding.FError_Base = glPitchersDB(x).Fielding.FError
                            End If
                            glPitchersDB(x).Hold = .Hold
                            For a As Integer = 0 To 6
                                For c As Integer = 0 To 2
                                    glPitchersDB(x).HR(a, c) = .HR(a, c)
                                Next
                            Next
                            glPitchersDB(x).Jump = .Jump
                            glPitchersDB(x).Relief = .Relief
                            glPitchersDB(x).ReliefBonus = .ReliefBonus
                            glPitchersDB(x).RRLL = .RRLL
                            glPitchersDB(x).GBFB = .GBFB
                            glPitchersDB(x).Start = .Start
                            glPitchersDB(x).StartBonus = .StartBonus
                            glPitchersDB(x).Speed = .Speed
                            glPitchersDB(x).Steal = .Steal
                            glPitchersDB(x).Throws = .Throws
                            glPitchersDB(x).wp = .wp
                            For a As Integer = 0 To 6
                                For c As Integer = 0 To 6
                                    glPitchersDB(x).Matrix(a, c) = .Matrix(a, c)
                                    glPitchersDB(x).Matrix1(a, c) = .Matrix1(a, c)
                                Next
                            Next
                        End With
                    End If
                Next

            End With
c_Exit:
        Next
    End Sub

    ''' <summary>
    ''' Batter-only fix from the 1976 file. It sets the season option named Fix2015.
    ''' </summary>
    Public Sub Fix1976()
        m_Def_Globals.glSeasonOptions.Fix2015 = True
        Dim BattersDB_City As New Collection(Of c_BattersDB)
        LSBinary(BattersDB_City, glPath & "data\fix\fix_cards_1976.re4", True)

        ' There is no year pre-filter here: every live batter from index 1 is compared, and year
        ' equality is checked only inside the match condition.
        For x As Integer = 1 To glBattersDB.Count - 1
            With glBattersDB(x)
                For t As Integer = 0 To BattersDB_City.Count - 1

                    If Trim(.sName) = Trim(BattersDB_City(t).sName) And
                        Trim(.cName) = Trim(BattersDB_City(t).cName) And
                        .Year = Trim(BattersDB_City(t).Year) Then

                        .Bats = BattersDB_City(t).Bats

                        For a As Integer = 0 To 6
                            For c As Integer = 0 To 6
                                .Matrix(a, c) = BattersDB_City(t).Matrix(a, c)
                                .Matrix1(a, c) = BattersDB_City(t).Matrix1(a, c)
                            Next
                        Next
                        For a As Integer = 0 To 6
                            For c As Integer = 0 To 6
                                .MatrixRL(a, c) = BattersDB_City(t).MatrixRL(a, c)
                            Next
                        Next

                        For a As Integer = 0 To 6
                            For c As Integer = 0 To 6
                                If BattersDB_City(t).MatrixBP(a, c) = 1 Then
                                    BattersDB_City(t).MatrixBP(a, c) = BattersDB_City(t).MatrixBP(a, c)
                                End If
                                .MatrixBP(a, c) = BattersDB_City(t).MatrixBP(a, c)
                            Next
                        Next
                        ' After the copy, MatrixBP(4, 6) is forced to 1 on every matched batter,
                        ' whatever the fix file held for that cell.
                        .MatrixBP(4, 6) = 1
                    End If

                Next

            End With
        Next

    End Sub

    ''' <summary>
    ''' Batter-only fix from the 2015 file. Like Fix1976 it has no year pre-filter and relies on the
    ''' year test in the match.
    ''' </summary>
    Public Sub Fix2015()
        m_Def_Globals.glSeasonOptions.Fix2015 = True
        Dim BattersDB_City As New Collection(Of c_BattersDB)
        LSBinary(BattersDB_City, glPath & "data\fix\fix_cards_2015.re4", True)

        For x As Integer = 1 To glBattersDB.Count - 1
            With glBattersDB(x)
                For t As Integer = 0 To BattersDB_City.Count - 1

                    If Trim(.sName) = Trim(BattersDB_City(t).sName) And
                        Trim(.cName) = Trim(BattersDB_City(t).cName) And
                        .Year = Trim(BattersDB_City(t).Year) Then

                        .Bats = BattersDB_City(t).Bats

                        For a As Integer = 0 To 6
                            For c As Integer = 0 To 6
                                .Matrix(a, c) = BattersDB_City(t).Matrix(a, c)
                                .Matrix1(a, c) = BattersDB_City(t).Matrix1(a, c)
                            Next
                        Next
                        For a As Integer = 0 To 6
                            For c As Integer = 0 To 6
                                .MatrixRL(a, c) = BattersDB_City(t).MatrixRL(a, c)
                            Next
                        Next

                        ' MatrixBP is copied directly, and unlike Fix1976 no cell is forced
                        ' afterwards. Fielding is left as loaded.
                        For a As Integer = 0 To 6
                            For c As Integer = 0 To 6
                                .MatrixBP(a, c) = BattersDB_City(t).MatrixBP(a, c)
                            Next
                        Next

                    End If

                Next

            End With
        Next

    End Sub

    ''' <summary>
    ''' General fix with no year filter and no season flag. It runs one hard-coded stats correction,
    ''' the fix_cards.re4 batter patch, and one hard-coded pitcher rating correction, in that order.
    ''' </summary>
    Public Sub FixAll()
        Dim BattersDB_City As New Collection(Of c_BattersDB)
        LSBinary(BattersDB_City, glPath & "data\fix\fix_cards.re4", True)

        For x As Integer = 1 To glBattersDB.Count - 1
            With glBattersDB(x)

                ' The Fielding(2).Def > 0 test limits the stats correction to the record of that
                ' batter-season that has a nonzero Def at Fielding(2).
                If Trim(.sName) = "Shaw" And Trim(.cName) = "Al" And .Year = 1908 And .Fielding(2).Def > 0 Then
                    ' The 25 comma-separated values fill Real_T(1) through Real_T(25) in order;
                    ' Real_T(0) is not touched. Val reads a leading period such as ".82" as 0.82
                    ' whatever the culture setting.
                    Dim vals() As String = Split("32,49,0,4,1,0,0,2,0,0,2,10,0,0,1,0,0,52,.82,.118,.102,5,0,0,.220", ",")
                    For q As Integer = 0 To 24
                        .Stats.Real_T(q + 1) = Val(vals(q))
                    Next

                    ' Entries 19, 20, 21, 23 and 25 are then recomputed from the counts just
                    ' loaded, each behind a guard against a zero divisor. With Real_T(2) = 49 and
                    ' Real_T(4) = 4, Real_T(19) becomes 4 / 49 ≈ 0.082, replacing the loaded .82.
                    If .Stats.Real_T(2) > 0 Then .Stats.Real_T(19) = .Stats.Real_T(4) / .Stats.Real_T(2)

                    ' Real_T(20) = (T4 + T11 + T14) / (T2 + T11 + T16 + T14). Here that is (4 + 2
                    ' + 0) / (49 + 2 + 0 + 0) = 6 / 51 ≈ 0.118.
                    If .Stats.Real_T(2) + .Stats.Real_T(11) + .Stats.Real_T(16) + .Stats.Real_T(14) > 0 Then .Stats.Real_T(20) =
                   (.Stats.Real_T(4) + .Stats.Real_T(11) + .Stats.Real_T(14)) / (.Stats.Real_T(2) + .Stats.Real_T(11) + .Stats.Real_T(16) + .Stats.Real_T(14))

                    ' Real_T(21) = T22 / T2 = 5 / 49 ≈ 0.102.
                    If .Stats.Real_T(2) > 0 Then .Stats.Real_T(21) = .Stats.Real_T(22) / .Stats.Real_T(2)

                    ' Real_T(23) = (T4 + T11) × T22 / (T2 + T11) = 6 × 5 / 51 ≈ 0.588, replacing
                    ' the loaded 0.
                    If .Stats.Real_T(2) + .Stats.Real_T(11) > 0 Then .Stats.Real_T(23) = (.Stats.Real_T(4) + .Stats.Real_T(11)) * .Stats.Real_T(22) / (.Stats.Real_T(2) + .Stats.Real_T(11))

                    ' Here T9 and T10 are both 0, so the guard fails and Real_T(24) keeps its
                    ' loaded value of 0.
                    If .Stats.Real_T(9) + .Stats.Real_T(10) > 0 Then .Stats.Real_T(24) = .Stats.Real_T(9) / (.Stats.Real_T(9) + .Stats.Real_T(10))

                    ' Real_T(25) is the Real_T(20) formula plus T22 / T2: 0.1176 + 0.1020 ≈ 0.220.
                    If .Stats.Real_T(2) + .Stats.Real_T(11) + .Stats.Real_T(16) + .Stats.Real_T(14) > 0 Then .Stats.Real_T(25) =
                   (.Stats.Real_T(4) + .Stats.Real_T(11) + .Stats.Real_T(14)) / (.Stats.Real_T(2) + .Stats.Real_T(11) + .Stats.Real_T(16) + .Stats.Real_T(14)) + .Stats.Real_T(22) / .Stats.Real_T(2)

                    ' Real_S(1) through Real_S(25) receive a copy of the corrected Real_T values,
                    ' so both arrays hold the same figures.
                    For q As Integer = 0 To 24
                        .Stats.Real_S(q + 1) = .Stats.Real_T(q + 1)
                    Next
                End If

                ' The file patch runs for every batter, including the one corrected above. It
                ' never writes Stats, so both corrections survive.
                For t As Integer = 0 To BattersDB_City.Count - 1
                    If Trim(.sName) = Trim(BattersDB_City(t).sName) And
                        Trim(.cName) = Trim(BattersDB_City(t).cName) And
                        .Year = Trim(BattersDB_City(t).Year) Then

                        .Bats = BattersDB_City(t).Bats

                        For a As Integer = 0 To 6
                            For c As Integer = 0 To 6
                                .Matrix(a, c) = BattersDB_City(t).Matrix(a, c)
                                .Matrix1(a, c) = BattersDB_City(t).Matrix1(a, c)
                            Next
                        Next
                        For a As Integer = 0 To 6
                            For c As Integer = 0 To 6
                                .MatrixRL(a, c) = BattersDB_City(t).MatrixRL(a, c)
                            Next
                        Next

                        For a As Integer = 0 To 6
                            For c As Integer = 0 To 6
                                .MatrixBP(a, c) = BattersDB_City(t).MatrixBP(a, c)
                            Next
                        Next

                        ' Unlike the 1985, 1976 and 2015 batter patches, this one also copies
                        ' fielding for entries 0 through 9.
                        For a As Integer = 0 To 9
                            .Fielding(a).Arm = BattersDB_City(t).Fielding(a).Arm
                            .Fielding(a).Def = BattersDB_City(t).Fielding(a).Def
                            .Fielding(a).FError = BattersDB_City(t).Fielding(a).FError
                            .Fielding(a).Fav = BattersDB_City(t).Fielding(a).Fav
                        Next

                    End If
                Next


            End With
        Next

        ' Second pass over pitchers from index 1. It applies one hard-coded ratings correction;
        ' FixAll reads no pitcher fix file.
        For x As Integer = 1 To glPitchersDB.Count - 1
            With glPitchersDB(x)
                ' Only the pitcher matching these trimmed names in 1941 changes. It gets Start 7,
                ' StartBonus 5, BF 26, Relief 7 and ReliefBonus 8, and all its other fields stay
                ' as loaded.
                If Trim(.sName) = "Krist" And Trim(.cName) = "Howie" And .Year = 1941 Then
                    .Start = 7
                    .StartBonus = 5
                    .BF = 26
                    .Relief = 7 : .ReliefBonus = 8
                End If
            End With

        Next


    End Sub

End Module
