' Builds a player pool from season data and writes it to the Pool folder as two binary files, one
' for batters and one for pitchers. CreatePool loads each chosen season from disk and refreshes
' its derived values. It then filters batters by team, year and league, keeps one entry per player
' and year, and adds each batter's linked pitcher alongside it. CreatePoolFromYear does the same
' for the season already in memory, with no filters. Both then drop blanked entries, relink
' batters and pitchers by UIDS and Year, and rank each side by averaging a WAR place with a PV
' place. The pools are module-level and are cleared at the start of each build, with a blank
' placeholder at index 0, so every loop runs from 1.
Imports System.Collections.ObjectModel
Imports System.Windows.Controls
Imports System.Windows.Media

Module Create_Pool
    'PoolDB
    Dim mPoolB As New ObservableCollection(Of c_BattersDB)
    ''' <summary>
    ''' Working pitcher pool. Pitchers enter only in the step that adds a batter with CrossPitcher
    ''' above 0, so each pitcher entry is added paired with a batter entry.
    ''' </summary>
    Dim mPoolP As New ObservableCollection(Of c_PitchersDB)

    'Message Box
    Dim msg As New w_message
    ''' <summary>
    ''' Progress window and its label. Both are recreated in CreatePool and show which season is
    ''' being processed.
    ''' </summary>
    Dim msglbl As New Label

    ''' <summary>
    ''' An upper bound of 0 on any filter array means no filter on that field. An mPoolYear of 0
    ''' keeps only the higher-WAR year when the same UIDS appears with another Year; any other value
    ''' keeps every distinct year. mName forms the output names Pool\mName_B.re4 and
    ''' Pool\mName_P.re4.
    ''' </summary>
    Public Sub CreatePool(ByVal mSeason() As String, ByVal mLeague() As String, ByVal mTeam() As String, ByVal mPYear() As Integer, ByVal mPoolYear As Integer, ByVal mName As String)

        Dim rFinish As Boolean
        Dim i, q As Integer
        Dim d(), p() As Object
        Dim j As Boolean

        msg = New w_message
        ' Clearing and then adding a blank entry keeps real players at index 1 and up. The removal
        ' and relinking loops below start at 1, so the placeholder is never touched.
        mPoolP.Clear()
        mPoolP.Add(New c_PitchersDB)
        mPoolB.Clear()
        mPoolB.Add(New c_BattersDB)

        'Building Pool Please wait
        With msg
            .Owner = glSeasonW
            ' Sized from the season window's actual size. For a 1000 by 800 window: height
            ' 800/40*3 = 60, width 800/2.6*0.72 + 1000/20 ≈ 271.5, left ≈ 364.2 to centre it, and
            ' top (400-30)/2 = 185, halfway down to the centred position.
            .Height = (glSeasonW.ActualHeight / 40) * 3
            .Width = ((glSeasonW.ActualHeight / 2.6) * 0.72) + (glSeasonW.ActualWidth / 20)
            .Left = glSeasonW.ActualWidth / 2 - .Width / 2
            .Top = (glSeasonW.ActualHeight / 2 - .Height / 2) / 2

            msglbl = New Label
            .bdr_message.Child = msglbl
            msglbl.FontSize = GetFontSize(12, False)
            msglbl.HorizontalContentAlignment = Windows.HorizontalAlignment.Center
            msglbl.HorizontalAlignment = Windows.HorizontalAlignment.Center

            .bdr_message.BorderThickness = New Windows.Thickness((GetThickness(5)))
            .bdr_message.BorderBrush = New SolidColorBrush(glColours.Background)
            .bdr_message.CornerRadius = New Windows.CornerRadius(GetThickness(6))
            .bdr_message.Background = Brushes.White
            .Background = Brushes.Transparent
        End With
        ' Show is modeless, so the season loop below runs while the window stays up. Each label
        ' Refresh pushes the new status text.
        msg.Show()


        For i = 0 To glSeasons.Count - 1

            'check to see if season is required

            j = False
            ' An mSeason upper bound of 0 selects every season. Otherwise glSeasons(i) must equal
            ' one of mSeason(1) onward, because this search starts at 1.
            If UBound(mSeason) = 0 Then j = True
            For q = 1 To UBound(mSeason)
                If glSeasons(i) = mSeason(q) Then
                    j = True
                    Exit For
                End If
            Next

            If j Then

                msglbl.Content = "Processing " & glSeasons(i)
                msglbl.Refresh()

                'Load Season
                glYear = glSeasons(i)
                Dim path As String = glUserPath & "seasons\" & Trim(glYear) & "\"

                ' Loads the season's files into the shared globals, replacing the previously
                ' loaded season. A True third argument to LSBinary loads a file; False writes the
                ' collection out, as in the save further down.
                LSBinary(glConfDB, path & "Conf.re4", True)
                LSBinary(glBattersDB, path & "Batters.re4", True)
                LSBinary(glPitchersDB, path & "Pitchers.re4", True)
                LSBinary(glTeamsDB, path & "Teams.re4", True)
                LSBinary(glBatCardsDB, path & "BatCards.re4", True)
                LSBinary(glPitchCardsDB, path & "PitchCards.re4", True)
                LSxml(glSeasonOptions, path & "SeasonOptions.xml", True)

                'Update Season
                file_LoadSaveSeason.SetCrossPlayers()

                ' The closer and WAR values are recomputed only when the season's stored count
                ' differs from glData's. The count is then stored so an unchanged season skips the
                ' work. PV is recomputed on every run.
                If glSeasonOptions.CloserCount <> glData.CloserCount Then
                    file_LoadSaveSeason.SetCloserUsage()
                    glSeasonOptions.CloserCount = glData.CloserCount
                End If

                If glSeasonOptions.WARCount <> glData.WARCount Then
                    file_LoadSaveSeason.GetWAR()
                    glSeasonOptions.WARCount = glData.WARCount
                End If

                file_LoadSaveSeason.SetPV()
                glSeasonOptions.PVCount = glData.PVCount

                'Save Season
                LSBinary(glBattersDB, path & "Batters.re4", False)
                LSBinary(glPitchersDB, path & "Pitchers.re4", False)

                'Prepare for pool
                glSeasonOptions.SplitCards = True
                ' Cards are split for every season before the stat reset and filtering below.
                Season_Reset.SplitCards()

                For q = 1 To glBattersDB.Count - 1

                    Dim mRealScenario As Integer = glBattersDB(q).Stats.Real_T(18)
                    Dim mcount As Integer

                    'REAL Reset default values for this scenario
                    For mcount = 1 To 36
                        ' Copies the stored Real_S values over the working Real_T values for slots
                        ' 1 to 36, and the 20 by 9 RealF table. Each batter thus enters the pool
                        ' with its stored figures. A linked pitcher gets the same Real_T reset.
                        glBattersDB(q).Stats.Real_T(mcount) = glBattersDB(q).Stats.Real_S(mcount)
                    Next

                    For mrP = 1 To 9
                        For mrT = 1 To 20
                            glBattersDB(q).Stats.RealF_T(mrT, mrP) = glBattersDB(q).Stats.RealF_S(mrT, mrP)
                        Next
                    Next

                    If glBattersDB(q).CrossPitcher > 0 Then 'reset Pitching

                        For mcount = 1 To 36
                            glPitchersDB(glBattersDB(q).CrossPitcher).Stats.Real_T(mcount) = glPitchersDB(glBattersDB(q).CrossPitcher).Stats.Real_S(mcount)
                        Next

                    End If

                    'check players team is required
                    j = False
                    ' Team filter. An mTeam upper bound of 0 passes everyone. Otherwise the
                    ' batter's Team must be a valid glTeamsDB index (1 to Count-1), and that
                    ' team's Name must equal an mTeam entry, searched from index 0.
                    If UBound(mTeam) = 0 Then j = True
                    If j = False Then
                        If glBattersDB(q).Team > 0 And glBattersDB(q).Team <= glTeamsDB.Count - 1 Then
                            For s1 = 0 To UBound(mTeam)
                                If glTeamsDB(glBattersDB(q).Team).Name = mTeam(s1) Then
                                    j = True
                                    Exit For
                                End If
                            Next
                        End If
                    End If
                    If j Then

                        'check players Year is required
                        j = False
                        ' Year filter, reached only if the team check passed. Each mPYear entry
                        ' goes through Val before it is compared with the batter's Year.
                        If UBound(mPYear) = 0 Then j = True
                        If j = False Then
                            For s1 = 0 To UBound(mPYear)
                                If glBattersDB(q).Year = Val(mPYear(s1)) Then
                                    j = True
                                    Exit For
                                End If
                            Next
                        End If
                    End If

                    'check players team league is required
                    If j Then
                        ' League filter. It maps the batter's team to its conference through
                        ' glTeamsDB.Conf and glConfDB, then matches the conference Name against
                        ' mLeague.
                        If UBound(mLeague) = 0 Then
                            j = True
                        Else
                            If glBattersDB(q).Team > 0 And glBattersDB(q).Team <= glTeamsDB.Count - 1 Then
                                j = False ' reset required and check list
                                For s1 = 0 To UBound(mLeague)
                                    If glConfDB(glTeamsDB(glBattersDB(q).Team).Conf).Name = mLeague(s1) Then
                                        j = True
                                        Exit For
                                    End If
                                Next
                            End If
                        End If
                    End If

                    If j Then

                        'check if player is already in the pool
                        For z = 1 To mPoolB.Count - 1
                            ' Compares the batter against every pool entry. The same UIDS and Year
                            ' rejects it. The same UIDS with a different Year, when mPoolYear is
                            ' 0, keeps the higher combined batting plus linked-pitching WAR.
                            ' Example: a pooled 3 plus pitcher 1 = 4 against a newcomer's 5 blanks
                            ' the pooled entry and admits the newcomer. A newcomer of 4 or less is
                            ' rejected, since the test is strictly greater.
                            Dim mFound As Boolean = False
                            Dim mYearFound = False

                            If glBattersDB(q).UIDS = mPoolB(z).UIDS Then
                                'Player already in the pool so check the year
                                mFound = True
                            End If
                            If glBattersDB(q).Year = mPoolB(z).Year Then
                                mYearFound = True
                            End If
                            If mFound And mYearFound Then 'Already in the pool
                                j = False
                                Exit For
                            End If
                            If mFound And Not mYearFound Then
                                'check to see if the new year is better than the current one
                                If mPoolYear = 0 Then
                                    'take highest score
                                    Dim WAR1 As Integer = mPoolB(z).WAR
                                    ' The pooled entry's pitcher WAR is read from mPoolP, because
                                    ' a pool entry's CrossPitcher indexes the pool. The newcomer's
                                    ' CrossPitcher still indexes glPitchersDB.
                                    If mPoolB(z).CrossPitcher > 0 Then WAR1 += mPoolP(mPoolB(z).CrossPitcher).WAR
                                    Dim war2 As Integer = glBattersDB(q).WAR
                                    If glBattersDB(q).CrossPitcher > 0 Then war2 += glPitchersDB(glBattersDB(q).CrossPitcher).WAR
                                    If war2 > WAR1 Then 'remove existing player
                                        'remove existing entries
                                        mPoolB(z).cName = ""
                                        mPoolB(z).sName = ""
                                        mPoolB(z).Year = 0
                                        If mPoolB(z).CrossPitcher > 0 Then
                                            mPoolP(mPoolB(z).CrossPitcher).cName = ""
                                            mPoolP(mPoolB(z).CrossPitcher).sName = ""
                                            mPoolP(mPoolB(z).CrossPitcher).Year = 0
                                        End If

                                    Else
                                        j = False
                                        Exit For
                                    End If
                                End If
                            End If
                        Next
                    End If
                    If j Then

                        'add player to the pool
                        mPoolB.Add(glBattersDB(q))

                        ' The pitcher is added right after its batter. Both cross links are set to
                        ' the new pool indexes in place of the season database indexes.
                        If glBattersDB(q).CrossPitcher > 0 Then
                            mPoolP.Add(glPitchersDB(glBattersDB(q).CrossPitcher))
                            mPoolP(mPoolP.Count - 1).CrossBatter = mPoolB.Count - 1
                            mPoolB(mPoolB.Count - 1).CrossPitcher = mPoolP.Count - 1
                        End If
                    End If
                Next
            End If
        Next

        'remove blank entries
        rFinish = False
        ' Each pass removes the first blank entry found and starts over, because RemoveAt shifts
        ' later entries down. The loop ends after a pass that finds none.
        Do
            rFinish = False
            For q = 1 To mPoolB.Count - 1
                If mPoolB(q).cName = "" And mPoolB(q).sName = "" Then
                    mPoolB.RemoveAt(q)
                    rFinish = True
                    Exit For
                End If
            Next
        Loop While rFinish

        Do
            rFinish = False
            For q = 1 To mPoolP.Count - 1
                If mPoolP(q).cName = "" And mPoolP(q).sName = "" Then
                    mPoolP.RemoveAt(q)
                    rFinish = True
                    Exit For
                End If
            Next
        Loop While rFinish

        'reset crossplayers
        For q = 1 To mPoolP.Count - 1
            ' Removals shifted positions, so every link is cleared and rebuilt by matching UIDS
            ' and Year. The first match wins, and a batter with no match keeps CrossPitcher 0.
            mPoolP(q).CrossBatter = 0
        Next
        For q = 1 To mPoolB.Count - 1
            mPoolB(q).CrossPitcher = 0
            For p1 = 1 To mPoolP.Count - 1
                If mPoolP(p1).UIDS = mPoolB(q).UIDS Then
                    If mPoolP(p1).Year = mPoolB(q).Year Then
                        mPoolB(q).CrossPitcher = p1
                        mPoolP(p1).CrossBatter = q
                        Exit For
                    End If
                End If
            Next
        Next

        'Save POOL
        msglbl.Content = "Saving Pool"
        msglbl.Refresh()

        ' The Pool folder is created before the files are written.
        CreateDir(glUserPath & "Pool")

        'reset PID and TID
        For q = 1 To mPoolB.Count - 1
            mPoolB(q).Team = 0
        Next
        For q = 1 To mPoolP.Count - 1
            mPoolP(q).Team = 0
        Next
        ' d holds a permutation of pool indexes that the sorts reorder without moving entries. p
        ' holds each batter's primary position code. Both are sized by the batter count, and d is
        ' reused for the pitcher sorts.
        ReDim d(mPoolB.Count - 1), p(mPoolB.Count - 1)


        For q = 1 To mPoolB.Count - 1
            d(q) = q
            mPoolB(q).Team = 0

            'get the players primary spot
            Dim mhGS As Integer = 0
            Dim msp As Integer = 0
            For mc = 2 To 9
                If mPoolB(q).Stats.RealF_S(11, mc) > mhGS Then
                    mhGS = mPoolB(q).Stats.RealF_S(11, mc)
                    ' The primary position is whichever of 2 to 9 has the largest RealF_S(11, mc).
                    ' The test is strictly greater, so the first wins a tie. A larger LineupG(10,
                    ' 0) gives 10. Example: 40 at 4, 55 at 6 and a LineupG of 30 give p = 6. If
                    ' every value is 0, p is left unset and the value sort uses 0.
                    p(q) = mc
                End If
            Next
            If mPoolB(q).Stats.LineupG(10, 0) > mhGS Then p(q) = 10
        Next

        'sort the data WAR order
        Do
            ' Bubble sort of d by WAR, highest first. It swaps neighbours when the earlier one is
            ' lower and repeats until a pass makes no swap, so ties keep their prior order.
            rFinish = True
            For r1 = 1 To mPoolB.Count - 2
                If mPoolB(d(r1)).WAR < mPoolB(d(r1 + 1)).WAR Then
                    Dim r2 As Integer = d(r1)
                    d(r1) = d(r1 + 1)
                    d(r1 + 1) = r2
                    rFinish = False
                End If
            Next
        Loop Until rFinish

        'save the pool rank value
        For i1 = 1 To mPoolB.Count - 1
            ' The batter's 1-based place in WAR order, where 1 is the highest WAR.
            mPoolB(d(i1)).PoolRank = i1
        Next

        'sort the data PV=5
        For i1 = 1 To mPoolB.Count - 1
            d(i1) = i1
        Next
        Do
            rFinish = True
            For r1 = 1 To mPoolB.Count - 2

                Dim hpv1 As Single = 0
                Dim hpv2 As Single = 0
                ' The second sort key is PV at the primary position for codes 2 to 9, or
                ' Real_S(26) for code 10. It stays 0 when no position was found. The order is
                ' highest first.
                Select Case p(d(r1))
                    Case 2 To 9
                        hpv1 = mPoolB(d(r1)).PV(p(d(r1)))
                    Case 10
                        hpv1 = mPoolB(d(r1)).Stats.Real_S(26)
                End Select
                Select Case p(d(r1 + 1))
                    Case 2 To 9
                        hpv2 = mPoolB(d(r1 + 1)).PV(p(d(r1 + 1)))
                    Case 10
                        hpv2 = mPoolB(d(r1 + 1)).Stats.Real_S(26)
                End Select
                If hpv1 < hpv2 Then

                    Dim r2 As Integer = d(r1)
                    d(r1) = d(r1 + 1)
                    d(r1 + 1) = r2
                    rFinish = False
                End If
            Next
        Loop Until rFinish

        'save the pool rank value asearch
        For i1 = 1 To mPoolB.Count - 1
            ' The final batter rank averages the two places. WAR place 2 and value place 7 give
            ' 4.5 before PoolRank's own type applies. Lower means better on both sorts.
            mPoolB(d(i1)).PoolRank = (mPoolB(d(i1)).PoolRank + i1) / 2
        Next

        'pitchers
        'sort the data  by WAR
        For i1 = 1 To mPoolP.Count - 1
            d(i1) = i1
            ' The pitcher pass reuses d, reset to the identity order, and clears Team on each
            ' pitcher.
            mPoolP(i1).Team = 0
        Next
        Do
            rFinish = True
            For r1 = 1 To mPoolP.Count - 2
                If mPoolP(d(r1)).WAR < mPoolP(d(r1 + 1)).WAR Then
                    Dim r2 As Integer = d(r1)
                    d(r1) = d(r1 + 1)
                    d(r1 + 1) = r2
                    rFinish = False
                End If
            Next
        Loop Until rFinish

        'save the pool rank value
        For i1 = 1 To mPoolP.Count - 1
            ' The pitcher's 1-based place in WAR order, highest WAR first.
            mPoolP(d(i1)).PoolRank = i1
        Next

        'sort the data Advance PV=15
        For i1 = 1 To mPoolP.Count - 1
            d(i1) = i1
        Next
        Do
            rFinish = True
            For r1 = 1 To mPoolP.Count - 2
                Dim a1 As Single = 0
                Dim a2 As Single = 0
                a1 = mPoolP(d(r1)).PV
                ' Pitchers are sorted lowest first on PV, with 0.2 added when Real_S(4) is under
                ' 16. Example: PV 3.0 with Real_S(4) 10 becomes 3.2 and sorts after a PV 3.1
                ' pitcher whose Real_S(4) is 20.
                If mPoolP(d(r1)).Stats.Real_S(4) < 16 Then a1 = a1 + 0.2
                a2 = mPoolP(d(r1 + 1)).PV
                If mPoolP(d(r1 + 1)).Stats.Real_S(4) < 16 Then a2 = a2 + 0.2
                If a1 > a2 Then
                    Dim r2 As Integer = d(r1)
                    d(r1) = d(r1 + 1)
                    d(r1 + 1) = r2
                    rFinish = False
                End If
            Next
        Loop Until rFinish

        'save the pool rank value
        For i1 = 1 To mPoolP.Count - 1
            ' Same averaging as for batters: the WAR place plus the adjusted-PV place, divided by
            ' 2.
            mPoolP(d(i1)).PoolRank = (mPoolP(d(i1)).PoolRank + i1) / 2
        Next

        ' Both pools are written under Pool using mName, and then the progress window is closed
        ' and released.
        LSBinary(mPoolB, glUserPath & "Pool\" & mName & "_B.re4", False)
        LSBinary(mPoolP, glUserPath & "Pool\" & mName & "_P.re4", False)


        msg.Close()
        msg = Nothing

    End Sub
    ''' <summary>
    ''' Builds the pool from the season already loaded in the globals and writes it to
    ''' Pool\FromSeason_B.re4 and Pool\FromSeason_P.re4. It does no season loading, refreshing,
    ''' filtering or season saving, and shows no progress window.
    ''' </summary>
    Public Sub CreatePoolFromYear()

        Dim rFinish As Boolean
        Dim q As Integer
        Dim d(), p() As Object
        Dim j As Boolean

        mPoolP.Clear()
        mPoolP.Add(New c_PitchersDB)
        mPoolB.Clear()
        mPoolB.Add(New c_BattersDB)

        ' Cross links are set on the loaded season first, so CrossPitcher indexes glPitchersDB
        ' during the reset and adding below.
        file_LoadSaveSeason.SetCrossPlayers()

        j = False
        'remove cards that are not in the ranges
        For q = 1 To glBattersDB.Count - 1

            Dim mcount As Integer

            'REAL Reset default values for this scenario
            For mcount = 1 To 36
                ' Same stored-to-working stat reset as in CreatePool, done here as a separate pass
                ' over all batters before any are added.
                glBattersDB(q).Stats.Real_T(mcount) = glBattersDB(q).Stats.Real_S(mcount)
            Next

            For mrP = 1 To 9
                For mrT = 1 To 20
                    glBattersDB(q).Stats.RealF_T(mrT, mrP) = glBattersDB(q).Stats.RealF_S(mrT, mrP)
                Next
            Next

            If glBattersDB(q).CrossPitcher > 0 Then 'reset Pitching

                For mcount = 1 To 36
                    glPitchersDB(glBattersDB(q).CrossPitcher).Stats.Real_T(mcount) = glPitchersDB(glBattersDB(q).CrossPitcher).Stats.Real_S(mcount)
                Next

            End If

        Next

        'Go through all Cards
        For q = 1 To glBattersDB.Count - 1

            ' Only an exact UIDS plus Year repeat is rejected. The same player from another year
            ' is always kept, and no WAR comparison is made.
            j = True

            'check if player is already in the pool
            For z = 1 To mPoolB.Count - 1
                Dim mFound As Boolean = False
                Dim mYearFound = False

                If glBattersDB(q).UIDS = mPoolB(z).UIDS Then
                    'Player already in the pool so check the year
                    mFound = True
                End If
                If glBattersDB(q).Year = mPoolB(z).Year Then
                    mYearFound = True
                End If
                If mFound And mYearFound Then 'Already in the pool
                    j = False
                    Exit For
                End If
            Next

            If j Then

                'add player to the pool
                mPoolB.Add(glBattersDB(q))

                ' Pairing as in CreatePool: the pitcher follows its batter, and both links are set
                ' to pool indexes.
                If glBattersDB(q).CrossPitcher > 0 Then
                    mPoolP.Add(glPitchersDB(glBattersDB(q).CrossPitcher))
                    mPoolP(mPoolP.Count - 1).CrossBatter = mPoolB.Count - 1
                    mPoolB(mPoolB.Count - 1).CrossPitcher = mPoolP.Count - 1
                End If

            End If
        Next

        'remove blank entries
        rFinish = False
        ' Blank removal restarts after each RemoveAt, as in CreatePool.
        Do
            rFinish = False
            For q = 1 To mPoolB.Count - 1
                If mPoolB(q).cName = "" And mPoolB(q).sName = "" Then
                    mPoolB.RemoveAt(q)
                    rFinish = True
                    Exit For
                End If
            Next
        Loop While rFinish

        Do
            rFinish = False
            For q = 1 To mPoolP.Count - 1
                If mPoolP(q).cName = "" And mPoolP(q).sName = "" Then
                    mPoolP.RemoveAt(q)
                    rFinish = True
                    Exit For
                End If
            Next
        Loop While rFinish

        'reset crossplayers
        For q = 1 To mPoolP.Count - 1
            mPoolP(q).CrossBatter = 0
        Next
        ' Links are rebuilt by UIDS and Year after the removals shift positions.
        For q = 1 To mPoolB.Count - 1
            mPoolB(q).CrossPitcher = 0
            For p1 = 1 To mPoolP.Count - 1
                If mPoolP(p1).UIDS = mPoolB(q).UIDS Then
                    If mPoolP(p1).Year = mPoolB(q).Year Then
                        mPoolB(q).CrossPitcher = p1
                        mPoolP(p1).CrossBatter = q
                        Exit For
                    End If
                End If
            Next
        Next

        'Save POOL
        CreateDir(glUserPath & "Pool")

        'reset PID and TID

        ReDim d(mPoolB.Count - 1), p(mPoolB.Count - 1)


        For q = 1 To mPoolB.Count - 1
            ' d starts as the identity order. p gets the primary position, picked by the same rule
            ' as in CreatePool.
            d(q) = q
            mPoolB(q).Team = 0

            'get the players primary spot
            Dim mhGS As Integer = 0
            Dim msp As Integer = 0
            For mc = 2 To 9
                If mPoolB(q).Stats.RealF_S(11, mc) > mhGS Then
                    mhGS = mPoolB(q).Stats.RealF_S(11, mc)
                    p(q) = mc
                End If
            Next
            If mPoolB(q).Stats.LineupG(10, 0) > mhGS Then p(q) = 10
        Next

        'sort the data WAR order
        Do
            ' Bubble sort of batters by WAR, highest first, until a pass makes no swap.
            rFinish = True
            For r1 = 1 To mPoolB.Count - 2
                If mPoolB(d(r1)).WAR < mPoolB(d(r1 + 1)).WAR Then
                    Dim r2 As Integer = d(r1)
                    d(r1) = d(r1 + 1)
                    d(r1 + 1) = r2
                    rFinish = False
                End If
            Next
        Loop Until rFinish

        'save the pool rank value
        For i1 = 1 To mPoolB.Count - 1
            mPoolB(d(i1)).PoolRank = i1
        Next

        'sort the data PV=5
        For i1 = 1 To mPoolB.Count - 1
            d(i1) = i1
        Next
        ' Second batter sort on primary-position PV, or Real_S(26) for code 10, highest first.
        Do
            rFinish = True
            For r1 = 1 To mPoolB.Count - 2

                Dim hpv1 As Single = 0
                Dim hpv2 As Single = 0
                Select Case p(d(r1))
                    Case 2 To 9
                        hpv1 = mPoolB(d(r1)).PV(p(d(r1)))
                    Case 10
                        hpv1 = mPoolB(d(r1)).Stats.Real_S(26)
                End Select
                Select Case p(d(r1 + 1))
                    Case 2 To 9
                        hpv2 = mPoolB(d(r1 + 1)).PV(p(d(r1 + 1)))
                    Case 10
                        hpv2 = mPoolB(d(r1 + 1)).Stats.Real_S(26)
                End Select
                If hpv1 < hpv2 Then

                    Dim r2 As Integer = d(r1)
                    d(r1) = d(r1 + 1)
                    d(r1 + 1) = r2
                    rFinish = False
                End If
            Next
        Loop Until rFinish

        'save the pool rank value asearch
        For i1 = 1 To mPoolB.Count - 1
            ' The batter rank is the average of the WAR place and the value place.
            mPoolB(d(i1)).PoolRank = (mPoolB(d(i1)).PoolRank + i1) / 2
        Next

        'pitchers
        'sort the data  by WAR
        For i1 = 1 To mPoolP.Count - 1
            d(i1) = i1
            mPoolP(i1).Team = 0
        Next
        Do
            rFinish = True
            ' Pitchers are sorted by WAR, highest first, into d reset to the identity order.
            For r1 = 1 To mPoolP.Count - 2
                If mPoolP(d(r1)).WAR < mPoolP(d(r1 + 1)).WAR Then
                    Dim r2 As Integer = d(r1)
                    d(r1) = d(r1 + 1)
                    d(r1 + 1) = r2
                    rFinish = False
                End If
            Next
        Loop Until rFinish

        'save the pool rank value
        For i1 = 1 To mPoolP.Count - 1
            mPoolP(d(i1)).PoolRank = i1
        Next

        'sort the data Advance PV=15
        For i1 = 1 To mPoolP.Count - 1
            d(i1) = i1
        Next
        Do
            rFinish = True
            For r1 = 1 To mPoolP.Count - 2
                ' Unlike CreatePool, pitchers are sorted lowest first on plain PV, with no 0.2
                ' adjustment for Real_S(4).
                If mPoolP(d(r1)).PV > mPoolP(d(r1 + 1)).PV Then
                    Dim r2 As Integer = d(r1)
                    d(r1) = d(r1 + 1)
                    d(r1 + 1) = r2
                    rFinish = False
                End If
            Next
        Loop Until rFinish

        'save the pool rank value
        For i1 = 1 To mPoolP.Count - 1
            ' The pitcher rank is the average of the WAR place and the PV place.
            mPoolP(d(i1)).PoolRank = (mPoolP(d(i1)).PoolRank + i1) / 2
        Next

        LSBinary(mPoolB, glUserPath & "Pool\FromSeason_B.re4", False)
        LSBinary(mPoolP, glUserPath & "Pool\FromSeason_P.re4", False)

    End Sub
    ''' <summary>
    ''' For each batter, searches slots 0 to 5 of its glUIDDB entry, found by UID rather than UIDS.
    ''' The first slot whose ReverseID_PT equals the batter's Team links the batter and the pitcher
    ''' at ReverseID_PID in both directions. With no match, the batter's CrossPitcher is left
    ''' unchanged.
    ''' </summary>
    Public Sub GetNewPitcher()
        For q = 1 To glBattersDB.Count - 1
            Dim mUID As Integer = glBattersDB(q).UID
            For i1 = 0 To 5
                If glUIDDB(mUID).ReverseID_PT(i1) = glBattersDB(q).Team Then
                    glBattersDB(q).CrossPitcher = glUIDDB(mUID).ReverseID_PID(i1)
                    glPitchersDB(glUIDDB(mUID).ReverseID_PID(i1)).CrossBatter = q
                    Exit For
                End If
            Next
        Next
    End Sub

End Module
