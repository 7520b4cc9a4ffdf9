' Builds glData.PList, a list of indices into glPitchersDB or glBattersDB for players whose Team
' equals glData.Team, and reorders it in place by a numeric sort code. A builder must run before
' its sorts: SetManagerP fills the list from glPitchersDB for SortManagerP, while SetManagerB and
' SetManagerF fill it from glBattersDB for SortManagerB, SortManagerFI and SortManagerFO. Each
' builder clears the list and resets glData.ManagerP, which ends equal to PList.Count. Each sort
' repeats adjacent-swap passes until one pass makes no swap, and the pitcher sort takes its
' tie-break rules from fGetStarterOK and fGetRelieverOK.
Option Strict On

Module Manager_Sort

    ''' <summary>
    ''' The loop starts at index 1, so entry 0 of glPitchersDB is never listed. A team with no
    ''' pitchers leaves PList empty and ManagerP at 0.
    ''' </summary>
    Public Sub SetManagerP()
        Dim x As Integer

        glData.ManagerP = 0
        glData.PList.Clear()

        For x = 1 To glPitchersDB.Count - 1

            If glPitchersDB(x).Team = glData.Team Then
                glData.ManagerP += 1
                glData.PList.Add(x)
            End If

        Next x

    End Sub

    ''' <summary>
    ''' Returns True when batter sB has a Def above zero in any of four Fielding slots. For sWhich 1
    ''' these are slots 3 to 6. For sWhich 2 they are slots 2, 7, 8 and 9. These are the same slot
    ''' groups that SortManagerFI and SortManagerFO sort on.
    ''' </summary>
    Public Function fPosOK(ByVal sWhich As Integer, ByVal sB As Integer) As Boolean
        Dim lookUp As String = ""
        Dim barePosition As String
        Dim p As Integer


        fPosOK = False

        ' With any other sWhich, lookUp stays empty, Mid returns an empty string and Val gives 0,
        ' so Fielding(0) is tested on all four passes.
        Select Case sWhich
            Case 1
                lookUp = "3456"
            Case 2
                lookUp = "2789"
        End Select

        For p = 1 To 4
            barePosition = Mid(lookUp, p, 1)
            ' Each character of lookUp is one slot number; for example, "2789" checks slot 2, then
            ' 7, 8 and 9, and stops at the first slot with a positive Def.
            If glBattersDB(sB).Fielding(CInt(Val(barePosition))).Def > 0 Then
                fPosOK = True
                Exit For
            End If
        Next p

    End Function

    ''' <summary>
    ''' Lists team batters for which fIsPitcher(b, False, False) is False or fIsBoth(b) is True, and
    ''' which also pass fPosOK for iWhich. VB's Or and And evaluate every operand, so all three
    ''' functions run for each team batter.
    ''' </summary>
    Public Sub SetManagerF(ByVal iWhich As Integer)

        Dim b As Integer

        glData.ManagerP = 0
        glData.PList.Clear()

        For b = 1 To glBattersDB.Count - 1

            If glBattersDB(b).Team = glData.Team Then
                If (fIsPitcher(b, False, False) = False Or fIsBoth(b)) And fPosOK(iWhich, b) Then
                    glData.ManagerP += 1
                    glData.PList.Add(b)
                End If
            End If

        Next b

    End Sub

    ''' <summary>
    ''' Decides whether PList entries sP and sP + 1 should swap: it returns True when s1 &gt; s2, so
    ''' the sort ascends on the score. On a tie, the entry with the larger Profile.ScaleGS goes
    ''' first, then the one with the larger ScaleIP. For example, with s1 = s2 = 3 and ScaleGS 10
    ''' against 12, it returns True and the 12 moves up. sP + 1 must be a valid PList index, which
    ''' the sort loop ensures by stopping at Count - 2.
    ''' </summary>
    Public Function fGetStarterOK(ByVal s1 As Integer, ByVal s2 As Integer, ByVal sP As Integer) As Boolean

        fGetStarterOK = False

        If s1 > s2 Then
            fGetStarterOK = True
        ElseIf s1 = s2 Then
            If glPitchersDB(glData.PList(sP)).Profile.ScaleGS < glPitchersDB(glData.PList(sP + 1)).Profile.ScaleGS Then
                fGetStarterOK = True
            End If
            If glPitchersDB(glData.PList(sP)).Profile.ScaleGS = glPitchersDB(glData.PList(sP + 1)).Profile.ScaleGS Then
                If glPitchersDB(glData.PList(sP)).Profile.ScaleIP < glPitchersDB(glData.PList(sP + 1)).Profile.ScaleIP Then
                    fGetStarterOK = True
                End If
            End If
        End If

    End Function

    ''' <summary>
    ''' Uses the same swap test as fGetStarterOK, but breaks ties by ReliefBonus and then Relief,
    ''' larger first. Passing 0, 0 makes those two fields the whole ordering.
    ''' </summary>
    Public Function fGetRelieverOK(ByVal s1 As Integer, ByVal s2 As Integer, ByVal sP As Integer) As Boolean
        fGetRelieverOK = False

        If s1 > s2 Then
            fGetRelieverOK = True
        ElseIf s1 = s2 Then
            If glPitchersDB(glData.PList(sP)).ReliefBonus < glPitchersDB(glData.PList(sP + 1)).ReliefBonus Then fGetRelieverOK = True
            If glPitchersDB(glData.PList(sP)).ReliefBonus = glPitchersDB(glData.PList(sP + 1)).ReliefBonus Then
                If glPitchersDB(glData.PList(sP)).Relief < glPitchersDB(glData.PList(sP + 1)).Relief Then fGetRelieverOK = True
            End If
        End If

    End Function

    ''' <summary>
    ''' Bubble-sorts the pitcher indices in glData.PList by the key sSort selects. Each pass
    ''' compares neighbours and swaps them when CheckSwitch is set, and the Do loop repeats until a
    ''' full pass makes no swap. Lists with fewer than two entries skip the For loop and finish
    ''' after one pass. sSort values above 20 match no case, so the list is left unchanged.
    ''' </summary>
    Public Sub SortManagerP(ByVal sSort As Integer)

        Dim x As Integer
        Dim CheckSwitch As Boolean
        Dim bDone As Boolean
        Dim tempInt As Integer
        Dim i1 As Integer
        Dim s1 As Integer
        Dim s2 As Integer
        Dim b1 As String
        Dim b2 As String

        Do
            bDone = True

            For x = 0 To glData.PList.Count - 2
                CheckSwitch = False

                Select Case sSort
                    ' Zero, negative values, 2 and 3 all land here and order purely by ScaleGS and
                    ' then ScaleIP, because the two scores passed are equal.
                    Case Is < 1, 2, 3           'Throw Arm
                        CheckSwitch = fGetStarterOK(0, 0, x)
                    Case 1              'Left & Right
                        If glPitchersDB(glData.PList(x)).Throws > glPitchersDB(glData.PList(x + 1)).Throws Then CheckSwitch = True
                    Case 4              'Starter
                        ' Scores each pitcher as -Start * 10 + StartBonus and sorts ascending, so
                        ' a higher Start comes first. For example, Start 5 with StartBonus 2 gives
                        ' -48, which sorts ahead of Start 4 with StartBonus 0 at -40.
                        s1 = ((0 - glPitchersDB(glData.PList(x)).Start) * 10) + glPitchersDB(glData.PList(x)).StartBonus
                        s2 = ((0 - glPitchersDB(glData.PList(x + 1)).Start) * 10) + glPitchersDB(glData.PList(x + 1)).StartBonus
                        CheckSwitch = fGetStarterOK(s1, s2, x)
                    Case 5              'Started Game
                        s1 = glPitchersDB(glData.PList(x)).Profile.StarterP
                        s2 = glPitchersDB(glData.PList(x + 1)).Profile.StarterP
                        ' A zero rank becomes 99, so unranked pitchers sink below every ranked one
                        ' in this ascending sort.
                        If s1 = 0 Then s1 = 99
                        If s2 = 0 Then s2 = 99
                        CheckSwitch = fGetStarterOK(s1, s2, x)
                    Case 6              'Hook
                        s1 = glPitchersDB(glData.PList(x)).Profile.HookS
                        s2 = glPitchersDB(glData.PList(x + 1)).Profile.HookS
                        If s1 = 0 Then s1 = 99
                        If s2 = 0 Then s2 = 99
                        CheckSwitch = fGetStarterOK(s1, s2, x)
                    Case 5              'Reliever
                        CheckSwitch = fGetRelieverOK(0, 0, x)
                    Case 7              'Save
                        ' Builds a text key for each pitcher: L or R from RRLL 1 or 2, then G if
                        ' any of rows 1 to 6 in Matrix column 6 holds "2b", then F if any of those
                        ' rows in column 4 holds "c6".
                        b1 = ""
                        Select Case glPitchersDB(glData.PList(x)).RRLL
                            Case 1 : b1 = "L"
                            Case 2 : b1 = "R"
                        End Select
                        For i1 = 1 To 6
                            If glPitchersDB(glData.PList(x)).Matrix(i1, 6) = "2b" Then
                                b1 = b1 & "G"
                                Exit For
                            End If
                        Next i1
                        For i1 = 1 To 6
                            If glPitchersDB(glData.PList(x)).Matrix(i1, 4) = "c6" Then
                                b1 = b1 & "F"
                                Exit For
                            End If
                        Next i1

                        b2 = ""
                        Select Case glPitchersDB(glData.PList(x + 1)).RRLL
                            Case 1 : b2 = "L"
                            Case 2 : b2 = "R"
                        End Select
                        For i1 = 1 To 6
                            If glPitchersDB(glData.PList(x + 1)).Matrix(i1, 6) = "2b" Then
                                b2 = b2 & "G"
                                Exit For
                            End If
                        Next i1
                        For i1 = 1 To 6
                            If glPitchersDB(glData.PList(x + 1)).Matrix(i1, 4) = "c6" Then
                                b2 = b2 & "F"
                                Exit For
                            End If
                        Next i1
                        ' Swapping when b1 < b2 sorts the keys in descending text order; for
                        ' example, "RG" ends up above "L".
                        If b1 < b2 Then CheckSwitch = True


                    Case 8             'ERA
                        ' Negating the difference gives Real_T(4) - Real_T(3), rounded to an
                        ' Integer. A zero result becomes 999 so those pitchers fall to the end,
                        ' and ties are broken by ReliefBonus and then Relief.
                        s1 = CInt(-(glPitchersDB(glData.PList(x)).Stats.Real_T(3) - glPitchersDB(glData.PList(x)).Stats.Real_T(4)))
                        s2 = CInt(-(glPitchersDB(glData.PList(x + 1)).Stats.Real_T(3) - glPitchersDB(glData.PList(x + 1)).Stats.Real_T(4)))
                        If s1 = 0 Then s1 = 999
                        If s2 = 0 Then s2 = 999
                        CheckSwitch = fGetRelieverOK(s1, s2, x)
                    Case 10             'Won
                        ' Scores each pitcher as -ReliefBonus * 10 - Relief and sorts ascending,
                        ' so higher ratings come first. For example, ReliefBonus 2 with Relief 3
                        ' gives -23, ahead of ReliefBonus 1 with Relief 5 at -15. A score of zero
                        ' becomes 999 and sorts last.
                        s1 = ((0 - glPitchersDB(glData.PList(x)).ReliefBonus) * 10) - glPitchersDB(glData.PList(x)).Relief
                        s2 = ((0 - glPitchersDB(glData.PList(x + 1)).ReliefBonus) * 10) - glPitchersDB(glData.PList(x + 1)).Relief
                        If s1 = 0 Then s1 = 999
                        If s2 = 0 Then s2 = 999
                        CheckSwitch = fGetRelieverOK(s1, s2, x)
                    Case 9             'Lost
                        ' The value is negated so the larger Real_T(7) comes first; pitchers with
                        ' zero there move to the end as 999.
                        s1 = CInt(-glPitchersDB(glData.PList(x)).Stats.Real_T(7))
                        s2 = CInt(-glPitchersDB(glData.PList(x + 1)).Stats.Real_T(7))
                        If s1 = 0 Then s1 = 999
                        If s2 = 0 Then s2 = 999
                        CheckSwitch = fGetRelieverOK(s1, s2, x)
                    Case 11             'Long Relief
                        ' Cases 11 to 20 each sort ascending on one Profile field. A zero becomes
                        ' 99 so those pitchers come last, and ties are ordered by ReliefBonus and
                        ' then Relief.
                        s1 = glPitchersDB(glData.PList(x)).Profile.LongRelief
                        s2 = glPitchersDB(glData.PList(x + 1)).Profile.LongRelief
                        If s1 = 0 Then s1 = 99
                        If s2 = 0 Then s2 = 99
                        CheckSwitch = fGetRelieverOK(s1, s2, x)
                    Case 12             'Middle Relief
                        s1 = glPitchersDB(glData.PList(x)).Profile.MiddleRelief
                        s2 = glPitchersDB(glData.PList(x + 1)).Profile.MiddleRelief
                        If s1 = 0 Then s1 = 99
                        If s2 = 0 Then s2 = 99
                        CheckSwitch = fGetRelieverOK(s1, s2, x)

                    Case 13             'Setup
                        s1 = glPitchersDB(glData.PList(x)).Profile.Setup
                        s2 = glPitchersDB(glData.PList(x + 1)).Profile.Setup
                        If s1 = 0 Then s1 = 99
                        If s2 = 0 Then s2 = 99
                        CheckSwitch = fGetRelieverOK(s1, s2, x)

                    Case 14             'Close
                        s1 = glPitchersDB(glData.PList(x)).Profile.Closer
                        s2 = glPitchersDB(glData.PList(x + 1)).Profile.Closer
                        If s1 = 0 Then s1 = 99
                        If s2 = 0 Then s2 = 99
                        CheckSwitch = fGetRelieverOK(s1, s2, x)

                    Case 15             'LOOGY
                        s1 = glPitchersDB(glData.PList(x)).Profile.Loogy
                        s2 = glPitchersDB(glData.PList(x + 1)).Profile.Loogy
                        If s1 = 0 Then s1 = 99
                        If s2 = 0 Then s2 = 99
                        CheckSwitch = fGetRelieverOK(s1, s2, x)

                    Case 16             'Mop Up
                        s1 = glPitchersDB(glData.PList(x)).Profile.MopUp
                        s2 = glPitchersDB(glData.PList(x + 1)).Profile.MopUp
                        If s1 = 0 Then s1 = 99
                        If s2 = 0 Then s2 = 99
                        CheckSwitch = fGetRelieverOK(s1, s2, x)

                    Case 17             'Hook
                        s1 = glPitchersDB(glData.PList(x)).Profile.HookR
                        s2 = glPitchersDB(glData.PList(x + 1)).Profile.HookR
                        If s1 = 0 Then s1 = 99
                        If s2 = 0 Then s2 = 99
                        CheckSwitch = fGetRelieverOK(s1, s2, x)

                    Case 18              'Set Up in 8th
                        s1 = glPitchersDB(glData.PList(x)).Profile.Setup8
                        s2 = glPitchersDB(glData.PList(x + 1)).Profile.Setup8
                        If s1 = 0 Then s1 = 99
                        If s2 = 0 Then s2 = 99
                        CheckSwitch = fGetRelieverOK(s1, s2, x)

                    Case 19              'Set Up in 9th
                        s1 = glPitchersDB(glData.PList(x)).Profile.Setup9
                        s2 = glPitchersDB(glData.PList(x + 1)).Profile.Setup9
                        If s1 = 0 Then s1 = 99
                        If s2 = 0 Then s2 = 99
                        CheckSwitch = fGetRelieverOK(s1, s2, x)

                    Case 20              'Set Up in 10th
                        s1 = glPitchersDB(glData.PList(x)).Profile.Setup10
                        s2 = glPitchersDB(glData.PList(x + 1)).Profile.Setup10
                        If s1 = 0 Then s1 = 99
                        If s2 = 0 Then s2 = 99
                        CheckSwitch = fGetRelieverOK(s1, s2, x)

                End Select


                ' Swaps the two stored indices rather than the records, and clears bDone so at
                ' least one more full pass runs.
                If CheckSwitch Then
                    tempInt = glData.PList(x)
                    glData.PList(x) = glData.PList(x + 1)
                    glData.PList(x + 1) = tempInt
                    bDone = False
                End If
            Next x

        Loop While Not bDone


    End Sub

    ''' <summary>
    ''' When glSeasonOptions.ShowPitchers is True, team batters for which fIsPitcher(x, False,
    ''' False) returns True are left out. When it is False, every team batter from index 1 on is
    ''' listed and fIsPitcher is never called.
    ''' </summary>
    Public Sub SetManagerB()
        Dim x As Integer
        Dim bCheck As Boolean

        glData.ManagerP = 0
        glData.PList.Clear()

        For x = 1 To glBattersDB.Count - 1
            If glBattersDB(x).Team = glData.Team Then
                bCheck = False
                If glSeasonOptions.ShowPitchers Then
                    bCheck = fIsPitcher(x, False, False)
                End If

                If Not glSeasonOptions.ShowPitchers Or bCheck = False Then
                    glData.ManagerP += 1
                    glData.PList.Add(x)
                End If
            End If
        Next x
    End Sub

    ''' <summary>
    ''' Sorts batter indices in two stages: first by Profile.ScalePA, larger first, then by the key
    ''' sSort picks. The swap pass only exchanges strictly out-of-order neighbours, so it keeps
    ''' equal keys in their existing order. As a result, players tied on the chosen key stay ranked
    ''' by ScalePA.
    ''' </summary>
    Public Sub SortManagerB(ByVal sSort As Integer)
        'Sort 1 = Bunt - Offense
        'Sort 2 = Bunt - Profile
        'Sort 3 = HR - Profile
        'Sort 4 = Bats
        'Sort 5 = Pinch - vs. R
        'Sort 6 = Pinch - vs. L
        'Sort 7 = Key Man
        'Pitcher Running - Hide
        'Sort 9 = Running
        'Sort 10 = PR
        'Sort 12 = Sub in vs. L
        Dim x As Integer
        Dim CheckSwitch As Boolean
        Dim bDone As Boolean
        Dim tempInt As Integer
        Dim s1 As Integer
        Dim s2 As Integer
        Dim b1 As String
        Dim b2 As String

        ' Codes 8, 11 and anything above 15 return before either stage, leaving PList as built.
        ' Zero and negative codes match no case in the second stage, so they end with the ScalePA
        ' order alone.
        Select Case sSort
            Case 8, 11
                'Pitchers - Do nothing
                Exit Sub
            Case Is > 15
                Exit Sub
        End Select

        Do
            bDone = True

            For x = 0 To glData.PList.Count - 2
                CheckSwitch = False

                If glBattersDB(glData.PList(x)).Profile.ScalePA < glBattersDB(glData.PList(x + 1)).Profile.ScalePA Then CheckSwitch = True

                If CheckSwitch Then
                    tempInt = glData.PList(x)
                    glData.PList(x) = glData.PList(x + 1)
                    glData.PList(x + 1) = tempInt
                    bDone = False
                End If
            Next x

        Loop While Not bDone


        Do
            bDone = True

            For x = 0 To glData.PList.Count - 2
                CheckSwitch = False

                Select Case sSort 'Bunt O or P
                    Case 1
                        s1 = glBattersDB(glData.PList(x)).Bunt
                        ' For case 1, a zero becomes -99 and the list ascends, so zeros come
                        ' first. Cases 2 and 3 use the same -99 with a descending test, which puts
                        ' zeros last.
                        If s1 = 0 Then s1 = -99
                        s2 = glBattersDB(glData.PList(x + 1)).Bunt
                        If s2 = 0 Then s2 = -99
                        If s1 > s2 Then CheckSwitch = True

                    Case 2
                        s1 = glBattersDB(glData.PList(x)).Profile.Bunt
                        If s1 = 0 Then s1 = -99
                        s2 = glBattersDB(glData.PList(x + 1)).Profile.Bunt
                        If s2 = 0 Then s2 = -99
                        If s1 < s2 Then CheckSwitch = True

                    Case 3
                        s1 = glBattersDB(glData.PList(x)).Profile.HR
                        If s1 = 0 Then s1 = -99
                        s2 = glBattersDB(glData.PList(x + 1)).Profile.HR
                        If s2 = 0 Then s2 = -99
                        If s1 < s2 Then CheckSwitch = True

                    Case 4 'Bats
                        If glBattersDB(glData.PList(x)).Bats > glBattersDB(glData.PList(x + 1)).Bats Then CheckSwitch = True

                    Case 5, 6
                        ' Codes 5 and 6 read PH(0) and PH(1). A zero becomes 99 and the list
                        ' ascends, so unrated entries go last.
                        s1 = glBattersDB(glData.PList(x)).Profile.PH(sSort - 5)
                        If s1 = 0 Then s1 = 99
                        s2 = glBattersDB(glData.PList(x + 1)).Profile.PH(sSort - 5)
                        If s2 = 0 Then s2 = 99
                        If s1 > s2 Then CheckSwitch = True

                    Case 7 'Key Man
                        If glBattersDB(glData.PList(x)).Profile.Key < glBattersDB(glData.PList(x + 1)).Profile.Key Then CheckSwitch = True

                    Case 9 'Running to H & P Running
                        ' Joins 6 - Speed, Steal and 6 - Jump as text and sorts ascending on that
                        ' text; for example, Speed 5, Steal 2 and Jump 4 give "122". The parts are
                        ' compared character by character, not as numbers.
                        b1 = Format(6 - glBattersDB(glData.PList(x)).Speed, "")
                        b1 = b1 & Format(glBattersDB(glData.PList(x)).Steal, "")
                        b1 = b1 & Format(6 - glBattersDB(glData.PList(x)).Jump, "")

                        b2 = Format(6 - glBattersDB(glData.PList(x + 1)).Speed, "")
                        b2 = b2 & Format(glBattersDB(glData.PList(x + 1)).Steal, "")
                        b2 = b2 & Format(6 - glBattersDB(glData.PList(x + 1)).Jump, "")

                        If b1 > b2 Then CheckSwitch = True

                    Case 10
                        If glBattersDB(glData.PList(x)).Profile.PR < glBattersDB(glData.PList(x + 1)).Profile.PR Then CheckSwitch = True

                    Case 12 To 15
                        ' Codes 12 to 15 map to NoSub(1) through NoSub(4), with larger values
                        ' first.
                        If glBattersDB(glData.PList(x)).Profile.NoSub(sSort - 11) < glBattersDB(glData.PList(x + 1)).Profile.NoSub(sSort - 11) Then CheckSwitch = True
                    Case Else

                End Select

                If CheckSwitch Then
                    tempInt = glData.PList(x)
                    glData.PList(x) = glData.PList(x + 1)
                    glData.PList(x + 1) = tempInt
                    bDone = False
                End If

            Next x

        Loop While Not bDone

    End Sub

    ''' <summary>
    ''' Sorts batters on one Fielding slot chosen from sSort: codes 0 to 4 give slot 3, 6 to 9 give
    ''' slot 4, 11 to 14 give slot 5, and 15 to 19 give slot 6. Codes 5 and 10, negative codes, and
    ''' codes of 20 or more leave the list untouched.
    ''' </summary>
    Public Sub SortManagerFI(ByVal sSort As Integer)
        Dim x As Integer
        Dim CheckSwitch As Boolean
        Dim bDone As Boolean
        Dim tempInt As Integer
        Dim t1 As Integer
        Dim t2 As Integer
        Dim Current As Integer

        Select Case sSort
            Case 0 To 4
                Current = 3
            Case 6 To 9
                Current = 4
            Case 11 To 14
                Current = 5
            Case 15 To 19
                Current = 6
            Case Else
                Exit Sub
        End Select


        Do
            bDone = True

            For x = 0 To glData.PList.Count - 2
                CheckSwitch = False

                ' A Def of zero scores 0; otherwise the score is (10 - Def) * 100 + FError, so Def
                ' 3 with FError 5 gives 705. The score only matters through its sign, because any
                ' positive score is replaced below.
                If glBattersDB(glData.PList(x)).Fielding(Current).Def = 0 Then
                    t1 = 0
                Else
                    t1 = (10 - glBattersDB(glData.PList(x)).Fielding(Current).Def) * 100 + glBattersDB(glData.PList(x)).Fielding(Current).FError
                End If

                If glBattersDB(glData.PList(x + 1)).Fielding(Current).Def = 0 Then
                    t2 = 0
                Else
                    t2 = (10 - glBattersDB(glData.PList(x + 1)).Fielding(Current).Def) * 100 + glBattersDB(glData.PList(x + 1)).Fielding(Current).FError
                End If

                ' A player with a positive score is ranked by CInt(Stats.RealF_T(2, Current))
                ' instead. That value is raised to 1 when it is zero, so these players still sort
                ' above those scored 0. The list then descends on this value.
                If t1 > 0 Then
                    t1 = CInt(glBattersDB(glData.PList(x)).Stats.RealF_T(2, Current))
                    If t1 = 0 Then t1 = 1
                End If

                If t2 > 0 Then
                    t2 = CInt(glBattersDB(glData.PList(x + 1)).Stats.RealF_T(2, Current))
                    If t2 = 0 Then t2 = 1
                End If

                If t1 < t2 Then CheckSwitch = True

                If CheckSwitch Then
                    tempInt = glData.PList(x)
                    glData.PList(x) = glData.PList(x + 1)
                    glData.PList(x + 1) = tempInt
                    bDone = False
                End If

            Next x

        Loop While Not bDone

    End Sub

    ''' <summary>
    ''' Works like SortManagerFI, but maps sSort 0 to 5 to Fielding slot 2, 7 to 11 to slot 7, 13 to
    ''' 17 to slot 8, and 19 to 23 to slot 9. Any other code exits without sorting.
    ''' </summary>
    Public Sub SortManagerFO(ByVal sSort As Integer)
        Dim x As Integer
        Dim CheckSwitch As Boolean
        Dim bDone As Boolean
        Dim tempInt As Integer
        Dim t1 As Integer
        Dim t2 As Integer
        Dim Current As Integer

        Select Case sSort
            Case 0 To 5
                Current = 2
            Case 7 To 11
                Current = 7
            Case 13 To 17
                Current = 8
            Case 19 To 23
                Current = 9
            Case Else
                Exit Sub
        End Select

        Do
            bDone = True

            For x = 0 To glData.PList.Count - 2
                CheckSwitch = False

                If glBattersDB(glData.PList(x)).Fielding(Current).Def = 0 Then
                    t1 = 0
                Else
                    ' The Def * 1000 + Arm * 100 + FError score (Def 2, Arm 3 and FError 4 give
                    ' 2304) only decides, through its sign, whether the player is ranked by
                    ' RealF_T(2, Current) below.
                    t1 = glBattersDB(glData.PList(x)).Fielding(Current).Def * 1000 + glBattersDB(glData.PList(x)).Fielding(Current).Arm * 100 + glBattersDB(glData.PList(x)).Fielding(Current).FError
                End If

                If glBattersDB(glData.PList(x + 1)).Fielding(Current).Def = 0 Then
                    t2 = 0
                Else
                    t2 = glBattersDB(glData.PList(x + 1)).Fielding(Current).Def * 1000 + glBattersDB(glData.PList(x + 1)).Fielding(Current).Arm * 100 + glBattersDB(glData.PList(x + 1)).Fielding(Current).FError
                End If

                If t1 > 0 Then
                    t1 = CInt(glBattersDB(glData.PList(x)).Stats.RealF_T(2, Current))
                    If t1 = 0 Then t1 = 1
                End If

                If t2 > 0 Then
                    t2 = CInt(glBattersDB(glData.PList(x + 1)).Stats.RealF_T(2, Current))
                    If t2 = 0 Then t2 = 1
                End If

                If t1 < t2 Then CheckSwitch = True

                If CheckSwitch Then
                    tempInt = glData.PList(x)
                    glData.PList(x) = glData.PList(x + 1)
                    glData.PList(x + 1) = tempInt
                    bDone = False
                End If

            Next x

        Loop While Not bDone

    End Sub

End Module
