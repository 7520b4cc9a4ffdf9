Module AI_wOBA
    ''' <summary>
    ''' Filled by Adjust_WOBA_LR and read by fGetwOBA_B. It must be recomputed right before each
    ''' read, since it holds only the last batter's shift.
    ''' </summary>
    Dim mAdjust(4) As Integer
    Public Sub Adjust_WOBA_LR(ByVal sT As Integer, ByVal sB As Integer, ByVal sAvg As Boolean, ByVal sHand As Integer)
        'The pitcher will be changed from side handed standpoint to right handed for both contact
        'or power.  So if the batter does lots of contact hitting to the left and little too the right,
        'we will adjust for the fact that the pitcher is a lefty.
        'First we create a new 6 x 6 addition matrix.  It goes from the left to the right.
        Dim batter As c_BattersG = New c_BattersG
        Dim pitcher As c_PitchersG = New c_PitchersG
        Dim n(4, 2) As Integer
        batter = glGame(glData.RTSGame).glTeam(sT).BatRoster(sB)
        If sAvg = False Then pitcher = fGetPitcher(1 - sT, -1)
        ' In the sAvg case the pitcher rows map to 1,2,3,4,4,5, with no pitcher read.
        For i As Integer = 1 To 6
            Dim x As Integer
            If sAvg = False Then
                x = Val(Left(pitcher.Matrix(i, 6), 1))
            End If
            If sAvg = True Then
                x = i
                If i > 4 Then x = i - 1
            End If
            For ii As Integer = 1 To 6
                Dim p1 As Integer = 0
                Dim p2 As Integer = 0
                Dim p3 As Integer = 0
                p2 = batter.Matrix(ii, 6) 'The batter
                ' Only cells with a MatrixRL value count. Column 1 tallies MatrixRL results, and
                ' column 2 tallies the batter's Matrix results for the same cells.
                If batter.MatrixRL(ii, 6) > 0 Then p1 = batter.MatrixRL(ii, 6)
                If p1 > 0 Then
                    'We need to figure out what kind of at bat is it.
                    p3 = x + p2
                    Select Case p3
                        ' Row 1 feeds singles, row 0 walks, row 2 doubles and row 3 home runs in
                        ' fGetwOBA_B.
                        Case 7 To 11, 57 To 60 : n(1, 2) += 1 '1B
                        Case 17 To 21, 32 To 41 : n(0, 2) += 1 'BB/HP
                        Case 12 To 16 : n(3, 2) += 1
                        Case 61 To 65 : n(2, 2) += 1
                        Case Else : p2 = p2
                    End Select
                    p3 = x + p1
                    Select Case p3
                        Case 7 To 11, 57 To 60 : n(1, 1) += 1 '1B
                        Case 17 To 21, 32 To 41 : n(0, 1) += 1 'BB/HP
                        Case 12 To 16 : n(3, 1) += 1
                        Case 61 To 65 : n(2, 1) += 1
                    End Select
                End If
            Next ii
        Next i
        Dim p4 As Integer
        If sAvg = False Then p4 = pitcher.Throws
        If pitcher.Switch = True And sHand > 0 Then p4 = sHand
        ' A positive sHand overrides the pitcher's own throwing hand.
        If sHand > 0 Then p4 = sHand
        ' With no hand known there is no shift to apply.
        If p4 = 0 Then
            Array.Clear(mAdjust, 0, mAdjust.Length)
            Exit Sub
        End If
        ' Each shift is the count for hand p4 minus the count for the other hand (3-p4). Example:
        ' 5 singles against 3 gives +2.
        mAdjust(0) = n(0, p4) - n(0, 3 - p4)
        mAdjust(1) = n(1, p4) - n(1, 3 - p4)
        mAdjust(2) = n(2, p4) - n(2, 3 - p4)
        mAdjust(3) = n(3, p4) - n(3, 3 - p4)
    End Sub
    Function fGetwOBA_B(ByVal sT As Integer, ByVal sB As Integer, ByVal sAvg As Boolean, ByVal sIBB As Boolean, ByVal sHand As Integer) As Single
        Dim ReturnVal As Single
        Dim singles As Integer
        Dim doubles As Integer
        Dim triples As Integer
        Dim homeRuns As Integer
        Dim walks As Integer
        Dim otherOnBase As Integer
        Dim weighted As Single
        Dim p As c_BattersDB = New c_BattersDB
        ' Slot 0 is no batter and yields 0 before any shift is computed.
        If sB = 0 Then Return 0
        p = glBattersDB(glGame(glData.RTSGame).glTeam(sT).BatRoster(sB).MainID)
        Dim n5 As Single = 0.0
        Adjust_WOBA_LR(sT, sB, sAvg, sHand)
        singles = p.Stats.Real_T(4) - p.Stats.Real_T(5) - p.Stats.Real_T(6) - p.Stats.Real_T(7)
        singles = singles + mAdjust(1) 'As we change from the left to the right the singles (in this case)
        'else we need to fix it so that we have 0 at bats or less.
        'So if it is subtracting singles and the singles become negative, then we just set the singles
        'to zero and that is it.
        If singles < 0 Then singles = 0
        doubles = p.Stats.Real_T(5) + mAdjust(2) 'Doubles
        If doubles < 0 Then doubles = 0
        triples = p.Stats.Real_T(6)
        homeRuns = p.Stats.Real_T(7) + mAdjust(3) 'Home Runs
        If homeRuns < 0 Then homeRuns = 0
        walks = p.Stats.Real_T(11) - p.Stats.Real_T(13) + mAdjust(0) 'Walks
        If walks < 0 Then walks = 0
        otherOnBase = p.Stats.Real_T(14)
        ' Example: 100 singles, 20 doubles, 2 triples, 15 HR, 40 walks and 5 others over 600 gives
        ' 179.72/600 = 0.300.
        weighted = 0.9 * singles 'Single
        weighted = weighted + 1.24 * doubles  'Double
        weighted = weighted + 1.56 * triples 'Triple
        weighted = weighted + 1.95 * homeRuns 'HR
        If sIBB = False Then weighted = weighted + 0.72 * walks + 0.75 * otherOnBase
        n5 = p.Stats.Real_T(18)
        ' With sIBB, the walk terms are left out of both the sum and the denominator. The result
        ' is then raised by 12%.
        If sIBB = True Then n5 = n5 - p.Stats.Real_T(11) - p.Stats.Real_T(14)
        If n5 > 0 Then
            ReturnVal = weighted / n5
            If sIBB = True Then
                ReturnVal = ReturnVal * 1.12 '12%, determined empirically
            End If
        Else
            ' A denominator of zero or less gives the fixed 0.2 rather than dividing.
            ReturnVal = 0.2 'It is not good to happen
        End If
        If sHand = 0 Then sHand = fGetPitcherHand_New(0)
        ' Same hand lowers the value by 0.02 and opposite hand raises it by 0.02. Switch hitters
        ' always get +0.02.
        If p.Bats = 1 Then
            If sHand = 1 Then
                ReturnVal = ReturnVal - 0.02
            Else
                ReturnVal = ReturnVal + 0.02
            End If
        End If
        If p.Bats = 2 Then
            If sHand = 2 Then
                ReturnVal = ReturnVal - 0.02
            Else
                ReturnVal = ReturnVal + 0.02
            End If
        End If
        If p.Bats = 3 Then ReturnVal = ReturnVal + 0.02
        Return ReturnVal
    End Function
End Module
