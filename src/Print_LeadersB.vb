' Prints a two-page leaders report: batting leaders on the first page and pitching leaders on the
' second, each laid out as a four-column grid of top-ten lists. BeginPrint resets the module-level
' mWhich to 0 and selects the user's default printer. Each PrintPage call reads mWhich to choose
' batting or pitching stats. For every category it sets glRep.Sort, re-sorts, and reads up to ten
' entries through glSplitStatsSort into glSplitStats. After the batting page, mWhich becomes 1 and
' HasMorePages requests the pitching page, which ends the job.
Option Explicit On

Imports System.Drawing.Printing

Module Print_LeadersB

    ''' <summary>
    ''' Page selector shared by both events: 0 prints the batting page and 1 the pitching page.
    ''' </summary>
    Dim mWhich As Integer = 0

    Public Class c_PrintLeaders
        Inherits PrintDocument

        ''' <summary>
        ''' Runs once per job before the first page, so a repeated print starts again at the batting
        ''' page.
        ''' </summary>
        Private Sub PrintLeaders_BeginPrint(sender As Object, e As PrintEventArgs) Handles MyBase.BeginPrint
            mWhich = 0
            Dim ps = Me.PrinterSettings
            ps.PrinterName = glUserOptions.DefaultPrinter
            ' Each resolution whose Kind is High is assigned in turn, so the last High entry
            ' listed is the one kept. If none is High, the default resolution stays.
            For ix = 0 To ps.PrinterResolutions.Count - 1
                If ps.PrinterResolutions.Item(ix).Kind = PrinterResolutionKind.High Then
                    Me.DefaultPageSettings.PrinterResolution = ps.PrinterResolutions(ix)
                End If
            Next ix
        End Sub

        Private Sub PrintLeaders_PrintPage(sender As Object, e As PrintPageEventArgs) Handles MyBase.PrintPage

            Dim mLHTML() As String, mCode() As String, iSort As String, iDec As String 'ROWOUT

            Dim mWidth, mHeight, mLeft, mRight, mTop, mBottom As Integer 'PrintArea
            Dim mMarginX, mMarginY As Single                    'PrintArea

            Dim iRowH As Integer, iRowS As Integer, iBW As Integer
            Dim iRowIMG As Single
            Dim mDec As String

            'PrintArea - width, height & right & bottom margin
            Dim pth As Printing.PageSettings = DefaultPageSettings
            mWidth = pth.PaperSize.Width
            mHeight = pth.PaperSize.Height
            mMarginX = pth.HardMarginX
            mMarginY = pth.HardMarginY
            With pth.Margins
                ' Aims for a 40-unit margin measured from the printable edge. With HardMarginX 12
                ' the margin is 28, and when the hard margin exceeds 40 the hard margin itself is
                ' used.
                .Left = If(40 - mMarginX < 0, mMarginX, 40 - mMarginX)
                If .Left < 0 Then .Left = mMarginX
                .Right = .Left
                .Top = If(40 - mMarginY < 0, mMarginY, 40 - mMarginY)
                If .Top < 0 Then .Top = mMarginY
                .Bottom = .Top
                mLeft = .Left
                mRight = .Right
                mTop = .Top
                mBottom = .Bottom
            End With
            ' Usable width removes both margins and both hard margins: paper 850 wide with margin
            ' 28 and hard margin 12 gives 850 - (28 + 28 + 24) = 770.
            mWidth = mWidth - (mLeft + mRight + (mMarginX * 2))
            mHeight = mHeight - (mTop + mBottom + (mMarginY * 2))

            ' The page is divided into 83 rows, and assigning to an Integer rounds the quotient,
            ' so a usable height of 1020 gives a row height of 12.
            iRowH = mHeight / 83
            iRowS = -1

            iBW = mWidth / 4
            iRowIMG = 0.22

            ' mCol starts at 3 so its first increment wraps to 0 and moves iRowS from -1 to 0,
            ' putting the first category top-left. l walks the page's two category sets: 1 and 2
            ' for batting, 3 and 4 for pitching.
            Dim iBegBatPitch As Integer = 1, iEndBatPitch As Integer = 2, mCol As Integer = 3

            '1=Bat, 2 = Pitch
            Dim iType As Integer = 1, iHead As Integer = 8
            ' Category blocks start three rows below the top margin, leaving room for the page
            ' titles.
            Const iCtr As Integer = 3

            Select Case mWhich
                Case 1
                    iType = 2
                    GetPitchStats()
                    iBegBatPitch = 3
                    iEndBatPitch = 4
                Case Else
                    GetBatStats()
            End Select

            ' mCol and iRowS are not reset between the two sets, so the second set continues the
            ' grid where the first ended.
            For l = iBegBatPitch To iEndBatPitch

                Select Case l
                    Case 1
                        ' The four values are parallel by position. For category i, the title is
                        ' mLHTML(i) and the column label is mCode(i). The sort column is the two
                        ' digits at 1 + i*2 of iSort, and the format code is the digit at 1 + i of
                        ' iDec.
                        mLHTML = Split("BATTING AVG*ON BASE %*SLUGGING %*ON BASE PLUS SLUGGING*GAMES*AT BATS*PLATE APPEARANCES*RUNS*TOTAL BASES*HITS*DOUBLES*TRIPLES*HOME RUNS*RUNS BATTED IN*RUNS CREATED", "*")
                        mCode = Split("AVG*OBP*SLG*OPS*G*AB*PA*RUNS*TB*HITS*2B*3B*HR*RBI*RC", "*")
                        iSort = "151617240304250518060708091027"
                        iDec = "111100000000000"
                    Case 2
                        mLHTML = Split("STRIKEOUTS*WALKS*STOLEN BASES*CAUGHT STEALING*HIT BY PITCH*SAC HITS*SAC FLIES*INTENTIONAL WALKS*GIDP", "*")
                        ' Split yields trailing empty entries here, but the category loop is
                        ' bounded by UBound(mLHTML), so only the nine titled categories print.
                        mCode = Split("K*BB*SB*CS*HBP*SAC*SF*IBB*GDP******", "*")
                        iSort = "1413111222192021232600000000"
                        iDec = "00000000000000"
                    Case 3
                        mLHTML = Split("ERA*WINS*WON-LOSS%*WHIP*HITS/9 INN*WALKS/9 INN*K/9 INN*GAMES*" &
                    "SAVES*INNINGS PITCHED*STRIKEOUTS*GAMES STARTED*COMPLETE GAMES*SHUTOUTS*BATTERS FACED", "*")
                        mCode = Split("ERA*W*W-L%*WHIP*H/9*BB/9*K/9*G*SV*IP*K*GS*CG*SHO*BF", "*")
                        iSort = "220331232930270510111806080921"
                        iDec = "201222200300000"
                    Case 4
                        mLHTML = Split("HOME RUNS*WALKS*HITS*SO TO WALK*LOSSES*EARNED RUNS*WILD PITCHES*HIT BATSMEN*" &
                    "GAMES FINISHED", "*")
                        mCode = Split("HR*W*H*K/W*L*ER*WP*HBP*GF", "*")
                        iSort = "151612260414201907323433000"
                        iDec = "000200000000"
                End Select

                If mWhich = 0 Then
                    PrintTextC(e, "BATTING", mLeft + (mWidth / 2), mTop, True, False, False, 10, iRowH)
                Else
                    PrintTextC(e, "PITCHING", mLeft + (mWidth / 2), mTop, True, False, False, 10, iRowH)
                End If
                ' A nonzero glRep.TeamF puts the sName of that glConfDB entry into the title; 0
                ' gives the year-only title.
                Select Case glRep.TeamF
                    Case 0
                        PrintText(e, glYear & " Leaders", mLeft, mTop, True, False, False, 9, iRowH)
                    Case Else
                        PrintText(e, glYear & " " & glConfDB(glRep.TeamF).sName & " Leaders", mLeft, mTop, True, False, False, 9, iRowH)
                End Select
                PrintTextR(e, Today(), mLeft + mWidth, mTop, True, False, False, 9, iRowH)

                For i = 0 To UBound(mLHTML)

                    ' Each category re-sorts on its own column. For i = 0 on the batting page,
                    ' Mid(iSort, 1, 2) is "15", so glRep.Sort becomes 15 before SortBatStats runs.
                    glRep.Sort = Val(Mid(iSort, 1 + i * 2, 2))
                    Select Case mWhich
                        Case 1
                            SortPitchStats(0, False)
                        Case Else
                            SortBatStats(0, False)
                    End Select

                    ' For BATTING AVG the digit is 1, so "#.000" prints 0.3 as ".300". Codes other
                    ' than 1 to 3, including 0, print a whole number with thousands separators.
                    Select Case Val(Mid(iDec, 1 + i, 1))
                        Case 1
                            mDec = "#.000"
                        Case 2
                            mDec = "0.00"
                        Case 3
                            mDec = "##0.0"
                        Case Else
                            mDec = "#,##0"
                    End Select

                    mCol = mCol + 1
                    ' After the fourth column the position wraps to 0 and the next block row
                    ' begins.
                    If mCol = 4 Then mCol = 0 : iRowS = iRowS + 1

                    ' Each block spans 13 rows: title at iCtr + iRowS*13, labels one row lower,
                    ' then up to ten leaders. With 24 categories per page iRowS reaches 5, and the
                    ' last leader sits on row 3 + 1 + 10 + 65 = 79, inside the 83 rows.
                    PrintTextC(e, mLHTML(i), mLeft + (mCol * iBW) + (iBW * 0.95) / 2, (iRowH * (iCtr + (iRowS * 13)) + mTop), True, False, False, 9, iRowH)
                    PrintText(e, "Player", mLeft + (mCol * iBW), (iRowH * (iCtr + 1 + (iRowS * 13)) + mTop), False, False, True, iHead, iRowH)
                    PrintTextR(e, "Team", mLeft + (mCol * iBW) + (iBW * 0.78), (iRowH * (iCtr + 1 + (iRowS * 13)) + mTop), False, False, True, iHead, iRowH)
                    PrintTextR(e, mCode(i), mLeft + (mCol * iBW) + (iBW * 0.95), (iRowH * (iCtr + 1 + (iRowS * 13)) + mTop), False, False, True, iHead, iRowH)

                    ' Sorted entries start at index 1; at most ten print, fewer when the list is
                    ' shorter.
                    If UBound(glSplitStatsSort) > 0 Then
                        For r = 1 To 10
                            If Not r > UBound(glSplitStatsSort) Then
                                ' Column 1 of Data is the player id used for the name and team
                                ' lookups.
                                Dim iPID As Integer = glSplitStats(glSplitStatsSort(r)).Data(1)
                                Dim mStat As Single = glSplitStats(glSplitStatsSort(r)).Data(glRep.Sort)

                                ' On the pitching page, INNINGS PITCHED maps to column 11 (its
                                ' iSort pair is "11"), and that value is divided by three before
                                ' formatting.
                                If glRep.Sort = 11 And iType = 2 Then mStat = mStat / 3

                                PrintText(e, fGetName(iPID), mLeft + (mCol * iBW), (iRowH * (iCtr + 1 + r + (iRowS * 13)) + mTop), False, False, False, iHead, iRowH)

                                PrintTextR(e, fGetTeamString(iPID, iType), mLeft + (mCol * iBW) + (iBW * 0.78), (iRowH * (iCtr + 1 + r + (iRowS * 13)) + mTop), False, False, False, iHead, iRowH)

                                PrintTextR(e, Format(mStat, mDec), mLeft + (mCol * iBW) + (iBW * 0.95), (iRowH * (iCtr + 1 + r + (iRowS * 13)) + mTop), False, False, False, iHead, iRowH)
                            End If
                        Next
                    End If
                Next i

            Next l

            ' After batting, mWhich becomes 1 and HasMorePages asks for exactly one more PrintPage
            ' call, which prints pitching and ends the job.
            If mWhich = 1 Then
                e.HasMorePages = False
            Else
                mWhich = 1
                e.HasMorePages = True
            End If

        End Sub

    End Class

End Module
