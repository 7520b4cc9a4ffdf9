' Loads a win-probability table plus franchise, park and cFIP data from comma-separated files into
' global collections, and uses the table to credit play swings to players' MVP totals. LoadWPA
' must run before fGetWPA, which maps a play's inning, half, outs, base state and run difference
' to a cell of glWPA. AllocateWPA takes a stored change from one play record and splits it among
' batter, pitcher and fielders by the play's result code. LoadFranchiseList ends by calling
' LoadParksList, so loading franchises also refreshes the parks list.
Option Explicit On
Imports System.Drawing.Drawing2D
Imports System.IO

Module Engine_WPA
    ''' <summary>
    ''' Fills rows 1 to 432 and columns 1 to 32 of glWPA; 432 is the largest row fGetWPA can build
    ''' (384 + 24 + 16 + 8), and every line must hold at least 32 fields.
    ''' </summary>
    Public Sub LoadWPA()

        Dim FD As New FileStream(glPath & "Data\WPA.csv", FileMode.OpenOrCreate, FileAccess.Read)
        Dim SR As New StreamReader(FD)
        Dim Data() As String

        Dim I As Integer
        Dim II As Integer

        For I = 1 To 432
            Data = SR.ReadLine.Split(Chr(44))
            For II = 0 To 31
                ' Val yields 0 for blank or non-numeric fields instead of raising an error.
                glWPA(I, II + 1) = Val(Data(II))
            Next
        Next I

        SR.Close()
        FD.Close()

    End Sub
    Public Sub LoadFranchiseList()

        Dim sPath As String
        Dim Data() As String = Nothing

        sPath = glPath & "data\Franchise.txt"

        glEncyclopedia.OwnFranchise = False

        ' A user file named after the current encyclopedia replaces the default list, and
        ' OwnFranchise records which layout the lines follow.
        If IO.File.Exists(glUserPath & "Franchises\" & glData.Encname & ".txt") = True Then
            sPath = glUserPath & "Franchises\" & glData.Encname & ".txt"
            glEncyclopedia.OwnFranchise = True
        End If


        Dim FD As New FileStream(sPath, FileMode.OpenOrCreate, FileAccess.Read)
        Dim SR As New StreamReader(FD)

        glEncFranchiseList.Clear()

        Try

        Do
            Data = SR.ReadLine.Split(Chr(44))

            glEncFranchiseList.Add(New c_EncFranchiseList)
            With glEncFranchiseList.Item(glEncFranchiseList.Count - 1)

                ' User files have no separate MName column, so their fields sit one position left
                ' of the default six-field layout.
                If glEncyclopedia.OwnFranchise = True Then
                    .RName = Data(0)
                    .MName = .RName
                    .StartY = Val(Data(1))
                    .EndY = Val(Data(2))
                    .FName = Data(3)
                    .FsName = Data(4)
                    .BackColour = -1
                    .HighColour = -1
                Else
                    .RName = Data(0)
                    .MName = Data(1)
                    .StartY = Val(Data(2))
                    .EndY = Val(Data(3))
                    .FName = Data(4)
                    .FsName = Data(5)
                    .BackColour = -1
                    .HighColour = -1
                End If

            End With

        Loop Until SR.EndOfStream = True

        Finally
            SR.Close()
            FD.Close()
        End Try

        ' Parks are reloaded every time franchises are.
        LoadParksList()

    End Sub
    Public Sub LoadParksList()

        Dim sPath As String
        Dim Data() As String

        sPath = glPath & "data\EncParks.txt"

        Dim FD As New FileStream(sPath, FileMode.OpenOrCreate, FileAccess.Read)
        Dim SR As New StreamReader(FD)

        glEncParksList.Clear()

        Do
            ' Each line needs five fields; StartY and EndY go through Val, so non-numeric years
            ' become 0.
            Data = SR.ReadLine.Split(Chr(44))
            glEncParksList.Add(New c_EncParksList)

            With glEncParksList.Item(glEncParksList.Count - 1)
                .PName = Data(0)
                .CName = Data(1)
                .NewName = Data(2)
                .StartY = Val(Data(3))
                .EndY = Val(Data(4))
            End With

        Loop Until SR.EndOfStream

        SR.Close()
        FD.Close()

    End Sub
    Public Sub LoadcFIP()

        Dim Data() As String

        Dim FD As New FileStream(glPath & "Data\Fix\cFIP.txt", FileMode.OpenOrCreate, FileAccess.Read)
        Dim SR As New StreamReader(FD)

        glcFIP.Clear()

        Do
            Data = SR.ReadLine().Split(Chr(44))
            ' Only the second field is kept, appended in file order, so an entry's index in glcFIP
            ' is its line number minus one.
            glcFIP.Add(Val(Data(1)))
        Loop Until SR.EndOfStream = True

        SR.Close()
        FD.Close()

    End Sub
    Public Sub AllocateWPA(sLast As Boolean, Optional sNo As Integer = 0)

        Dim BatValue As Integer
        Dim FieldValue As Integer

        Dim RTS As Integer
        Dim II As Integer

        Dim mDelta As Integer

        Dim mOut(9) As Integer
        Dim mBase(3) As Integer

        Dim mPbp As New c_PBP

        ' sNo > 0 picks PBP(sNo) or the one before it; sNo = 0 picks the last or second-last
        ' record, chosen by sLast.
        If sNo > 0 Then
            If sLast = True Then
                mPbp = glGA(glData.RTSGame).PBP(sNo)
            Else
                mPbp = glGA(glData.RTSGame).PBP(sNo - 1)
            End If
        Else
            If sLast = True Then
                mPbp = glGA(glData.RTSGame).PBP(glGA(glData.RTSGame).PBP.Count - 1)
            Else
                mPbp = glGA(glData.RTSGame).PBP(glGA(glData.RTSGame).PBP.Count - 1 - 1)
            End If
        End If

        ' Out(0) is used as is when team 1 bats and negated when team 0 bats, so mDelta is the
        ' batter's share before weighting.
        Select Case mPbp.BatTeam
            Case 0
                mDelta = 0 - mPbp.Out(0)
            Case Else
                mDelta = mPbp.Out(0)
        End Select

        ' BatValue, FieldValue and each mOut entry are percentages of mDelta, 100 for full credit
        ' and 20 for partial; codes that set none leave that player untouched.
        Select Case mPbp.Result
            Case 1, 4, 5, 6
                BatValue = 100
                FieldValue = 100

                ' On a play with more than one out, the first three listed fielders each get a 20
                ' percent share.
                If mPbp.NOOuts > 1 Then
                    mOut(mPbp.Fielder(1)) = 20
                    mOut(mPbp.Fielder(2)) = 20
                    mOut(mPbp.Fielder(3)) = 20
                End If

            Case 2
                BatValue = 100
                FieldValue = 100

                ' A runner's base result fills mBase with minus or plus 100; these entries feed
                ' none of the MVP updates below.
                If mPbp.Base(3) > 0 And mPbp.BaseSteal(3) <> 0 Then
                    Select Case mPbp.BaseResult(3)
                        Case 1, 2, 3, 4
                            mBase(3) = -100
                        Case 8
                            mBase(3) = 100
                    End Select
                End If

                If mPbp.Base(2) > 0 And mPbp.BaseSteal(2) <> 0 Then
                    Select Case mPbp.BaseResult(2)
                        Case 1, 2, 3, 4
                            mBase(2) = -100
                        Case 7, 8
                            mBase(2) = 100
                    End Select
                End If

                If mPbp.Base(1) > 0 And mPbp.BaseSteal(1) <> 0 Then
                    Select Case mPbp.BaseResult(1)
                        Case 1, 2, 3, 4
                            mBase(1) = -100
                        Case 6, 7, 8
                            mBase(1) = 100
                    End Select
                End If

            Case 3
                BatValue = 20
                FieldValue = 100

            Case 7, 8, 9, 10, 12, 18
                BatValue = 100
                FieldValue = 100

            Case 11
                ' The whole swing goes to the fielder charged with the error.
                mOut(mPbp.ErrorFielder) = 100

            Case 13
                BatValue = 20

            Case 14
                BatValue = 20
                FieldValue = 100

            ' Position 2 in the defensive Field array receives the full share.
            Case 15
                mOut(2) = 100

            Case 16, 19, 20, 25
                FieldValue = 100

            Case 17
                If mPbp.Base(3) > 0 Then
                    Select Case mPbp.BaseResult(3)
                        Case 1, 2, 3, 4
                            mBase(3) = -100
                        Case 8
                            mBase(3) = 100
                    End Select
                End If

                If mPbp.Base(2) > 0 Then
                    Select Case mPbp.BaseResult(2)
                        Case 1, 2, 3, 4
                            mBase(2) = -100
                        Case 7, 8
                            mBase(2) = 100
                    End Select
                End If

                If mPbp.Base(1) > 0 Then
                    Select Case mPbp.BaseResult(1)
                        Case 1, 2, 3, 4
                            mBase(1) = -100
                        Case 6, 7, 8
                            mBase(1) = 100
                    End Select
                End If

            Case 21, 24, 26
                BatValue = 100
            Case 23
                BatValue = 20
                FieldValue = 100
            Case 33
                BatValue = 20
                mOut(2) = 100
            Case 34, 99
                mOut(2) = 100
            ' Codes 22 and 27 to 32 assign nothing, so only a throwing error on such a play moves
            ' any MVP value.
            Case 22

            Case 27

            Case 28

            Case 29

            Case 30

            Case 31

            Case 32

        End Select


        ' A throwing error halves the batter and pitcher shares, e.g. 100 to 50 or 20 to 10, and
        ' gives both listed throwing fielders a full share.
        If mPbp.ThrowError = True Then
            BatValue = BatValue / 2
            FieldValue = FieldValue / 2

            mOut(mPbp.ThrowErrorFielder(1)) = 100
            mOut(mPbp.ThrowErrorFielder(2)) = 100
        End If

        If BatValue > 0 Then
            ' Example: team 0 batting with Out(0) = 6 gives mDelta = -6; result 3 sets BatValue
            ' 20, so the batter gains -6 / 100 * 20 = -1.2 while the pitcher line below gains 6.
            glGA(glData.RTSGame).Team(mPbp.BatTeam).BatStats(mPbp.Batter).MVP += mDelta / 100 * BatValue
        End If

        If FieldValue > 0 Then
            glGA(glData.RTSGame).Team(1 - mPbp.BatTeam).PitchStats(mPbp.Pitcher).MVP -= mDelta / 100 * FieldValue
        End If

        For II = 1 To 9
            If mOut(II) > 0 Then
                ' Field(II) maps a defensive position to the player index used in BatStats, so
                ' fielders are credited in their batting rows.
                RTS = glGame(glData.RTSGame).Team(1 - mPbp.BatTeam).Field(II)
                glGA(glData.RTSGame).Team(1 - mPbp.BatTeam).BatStats(RTS).MVP -= mDelta / 100 * mOut(II)
            End If
        Next II

    End Sub
    Public Function fGetWPA(ByVal sThisPBP As Integer) As Integer

        Dim mInnsValue As Integer
        Dim mOutsValue As Integer
        Dim mDeficit As Integer
        Dim BaseStr As String
        Dim mBaseOuts As Integer

        Dim II As Integer
        Dim III As Integer

        ' No earlier play exists, so an even 50 is returned.
        If sThisPBP < 1 Then
            Return (50)
        End If

        Dim mPBP As c_PBP = glGA(glData.RTSGame).PBP(sThisPBP)

        ' Each inning spans 48 rows: 24 for the top half and 24 for the bottom, each half being 3
        ' out counts times 8 base states.
        mInnsValue = (mPBP.Inns - 1) * 48

        ' Extra innings reuse the ninth-inning rows, starting at 384.
        If mPBP.Inns > 9 Then mInnsValue = 384

        ' Runs are counted from plays 1 to sThisPBP - 1, by base or throw results equal to 8; team
        ' 0 scoring lowers mDeficit and team 1 scoring raises it.
        For II = 1 To sThisPBP - 1
            For III = 0 To 3
                If glGA(glData.RTSGame).PBP(II).BaseResult(III) = 8 Then
                    If glGA(glData.RTSGame).PBP(II).BatTeam = 0 Then
                        mDeficit -= 1
                    Else
                        mDeficit += 1
                    End If
                End If

                If glGA(glData.RTSGame).PBP(II).ThrowBaseResult(III) = 8 Then
                    If glGA(glData.RTSGame).PBP(II).BatTeam = 0 Then
                        mDeficit -= 1
                    Else
                        mDeficit += 1
                    End If
                End If

            Next III

        Next II

        If mPBP.BatTeam = 1 Then
            mInnsValue += 24
        End If

        ' Outs shift by 8 rows each, so outs must be 0 to 2 to stay inside the half-inning block.
        mOutsValue = 8 * mPBP.Outs

        If mPBP.Base(1) > 0 Then
            BaseStr = "1"
        Else
            BaseStr = "0"
        End If

        If mPBP.Base(2) > 0 Then
            BaseStr = BaseStr & "1"
        Else
            BaseStr = BaseStr & "0"
        End If

        If mPBP.Base(3) > 0 Then
            BaseStr = BaseStr & "1"
        Else
            BaseStr = BaseStr & "0"
        End If

        ' The base states are not in binary order: runners on first and second give 4, runner on
        ' third alone gives 5.
        Select Case BaseStr
            Case "000"
                mBaseOuts = 1
            Case "100"
                mBaseOuts = 2
            Case "010"
                mBaseOuts = 3
            Case "001"
                mBaseOuts = 5
            Case "110"
                mBaseOuts = 4
            Case "101"
                mBaseOuts = 6
            Case "011"
                mBaseOuts = 7
            Case "111"
                mBaseOuts = 8
        End Select

        ' Example: bottom of the 3rd, 1 out, runners on first and third gives 96 + 24 + 8 + 6 =
        ' 134.
        mInnsValue = mBaseOuts + mOutsValue + mInnsValue

        ' The run difference is capped at 15 either way, so the column is always between 2 and 32;
        ' a tie reads column 17.
        If mDeficit < -15 Then mDeficit = -15
        If mDeficit > 15 Then mDeficit = 15

        Return (glWPA(mInnsValue, mDeficit + 17))

    End Function
End Module
