''' <summary>
''' Chooses a relief option code of 3, 5 or 6 by summing how far the pitcher's matrix rows 2 to 6
''' exceed row 1 in columns 3, 5 and 6, then using the batter's GndFly stat and the pitcher's GBFB
''' value to pick one.
''' </summary>
Module AI_ReliefOption

    Public Function fGetAIReliefOption() As Integer

        'ExtremeWindup, HighWindup, Normal, LowWindup, SidearmWindup, Submarine, Closer
        Dim iCmd As Integer
        Dim i As Integer
        ' Only indexes 1 to 3 are used, holding the sums for matrix columns 3, 5 and 6
        ' respectively.
        Dim Value(3) As Integer
        Dim vPlus As Integer
        Dim vMinus As Integer
        Dim Pitcher As New c_PitchersG
        Dim batter As New c_BattersG

        iCmd = 0
        ' When Bat is 0 or 1, 1 - Bat picks the fielding side's pitcher.
        Pitcher = fGetPitcher(1 - glGame(glData.RTSGame).Bat, -1)

        For i = 2 To 6
            ' Val of the first character reads a single leading digit; for example, "4" in row 1
            ' and "7" in row i add 3 to the sum.
            vPlus = Val(Left(Pitcher.Matrix(1, 3), 1))
            vMinus = Val(Left(Pitcher.Matrix(i, 3), 1))
            Value(1) = Value(1) + vMinus - vPlus

            vPlus = Val(Left(Pitcher.Matrix(1, 5), 1))
            vMinus = Val(Left(Pitcher.Matrix(i, 5), 1))
            Value(2) = Value(2) + vMinus - vPlus

            vPlus = Val(Left(Pitcher.Matrix(1, 6), 1))
            vMinus = Val(Left(Pitcher.Matrix(i, 6), 1))
            Value(3) = Value(3) + vMinus - vPlus
        Next

        batter = fGetBatter(glGame(glData.RTSGame).Bat)

        ' A GndFly above 20 with a column-6 sum above 10 returns 6 without comparing the other
        ' sums.
        If glBattersDB(batter.MainID).Stats.Real_S(SKill.GndFly) > 20 Then

            If Value(3) > 10 Then
                iCmd = 6
            End If

        End If

        If iCmd = 0 Then
            ' With the column-6 sum forced to 0, option 6 can still win, but only when the sum
            ' that would otherwise win is negative.
            If Pitcher.GBFB > 0 Then Value(3) = 0
            iCmd = 3
            ' Strict comparisons mean ties keep the lower option, for example equal sums of 4 and
            ' 4 keep 3.
            If Value(2) > Value(1) Then iCmd = 5
            If iCmd = 3 And Value(3) > Value(1) Then iCmd = 6
            If iCmd = 5 And Value(3) > Value(2) Then iCmd = 6
        End If

        Return iCmd

    End Function

End Module
