' Prints a season "Key Highlights" report through a PrintDocument subclass that reads the shared
' highlight, schedule and streak tables. BeginPrint counts how many records exist for each
' highlight type (0 to 80) into mHighExists. Each PrintPage call sets margins and a 60-row grid,
' prints the header, then walks the types from mStart and hands each type that has records to a
' section printer (batting, pitching, fielding or game). A section printer picks the records tied
' for the top Stat, sorts them by game, prints a title through a Print_High*Title sub and one row
' per record through PrintHighLight. A section printer returns True, without printing, when its
' section would run past row 58; PrintPage then saves that type in mStart and asks for another
' page, so the next page resumes with that section. All of these routines share the module-level
' row cursor mThisRow and the layout fields, so a title must be printed before its rows and the
' cursor must only move forward within a page.
Imports System.Drawing.Printing

Module Print_Highlights
#Region "DataStructures - Highlights"
    Class c_PrintHighlights
        Inherits PrintDocument

        ''' <summary>
        ''' Runs once per print job before the first page, so printer choice, the starting section
        ''' and the per-type counts are rebuilt each time the report is printed.
        ''' </summary>
        Private Sub PrintHighlights_BeginPrint(ByVal sender As Object, ByVal e As PrintEventArgs) Handles Me.BeginPrint

            Dim I As Integer

            ' The printer must be selected first because PrinterResolutions belongs to the
            ' selected printer. The loop below keeps the last resolution of kind High; if there is
            ' none, the default resolution stays.
            Me.PrinterSettings.PrinterName = glUserOptions.DefaultPrinter
            For I = 0 To Me.PrinterSettings.PrinterResolutions.Count - 1
                If Me.PrinterSettings.PrinterResolutions(I).Kind = Printing.PrinterResolutionKind.High Then
                    Me.DefaultPageSettings.PrinterResolution = Me.PrinterSettings.PrinterResolutions(I)
                End If
            Next

            ' The first page starts at type 1; type 0 is never printed because the PrintPage loop
            ' starts at mStart.
            mStart = 1

            ' Indices 0 to 80 match the PrintPage loop bound of 80, so every highlight type must
            ' lie in that range. Only whether a count is above zero is used later.
            ReDim mHighExists(80)
            Dim NoStreak As Boolean = False
            For I = 0 To glHighlightsDB.Count - 1
                mHighExists(glHighlightsDB(I).type) = mHighExists(glHighlightsDB(I).type) + 1
            Next
            ' Type 8 records need not be stored. When there are none, streak rows whose Data(2) is
            ' above 14 are counted instead, so section 8 still prints; PrintBatHighLights builds
            ' those records on the fly from the same rows and the same test.
            If mHighExists(8) = 0 Then
                For I = 1 To glUIDDB.Count - 1
                    If glBatStreaksDB(I).Data(2) > 14 Then
                        mHighExists(8) = mHighExists(8) + 1
                    End If
                Next
            End If
        End Sub

        ''' <summary>
        ''' Draws one page per call. The only state kept between pages is mStart, the type to resume
        ''' at; everything else on the page is recomputed here.
        ''' </summary>
        Private Sub PrintHighlights_PrintPage(ByVal sender As Object, ByVal e As PrintPageEventArgs) Handles Me.PrintPage
            Dim I As Integer
            Dim leftM, rightM As Integer
            Dim xMarginV, yMarginV As Single
            Dim mContinue As Boolean

            With Me.DefaultPageSettings.PaperSize
                Dim PW As Integer = .Width
                Dim PH As Integer = .Height
                ' HardMarginX/Y is the printer's unprintable strip. The margins below are measured
                ' from it, in hundredths of an inch like the paper size.
                xMarginV = Me.DefaultPageSettings.HardMarginX
                yMarginV = Me.DefaultPageSettings.HardMarginY
                'will either reset to Normal margin or use existing if it is wider
                With Me.DefaultPageSettings.Margins
                    ' Aims for 40 hundredths of an inch from the paper edge in total. Hard margin
                    ' 25 gives Left 15 (15 + 25 = 40); hard margin 50 is above 40, so the hard
                    ' margin itself, 50, is used.
                    .Left = If(40 - xMarginV < 0, xMarginV, 40 - xMarginV)
                    If .Left < 0 Then
                        .Left = xMarginV
                    End If
                    ' Right matches left, and bottom matches top below, so the printable area is
                    ' centred.
                    .Right = .Left
                    .Top = If(40 - yMarginV < 0, yMarginV, 40 - yMarginV)
                    If .Top < 0 Then
                        .Top = yMarginV
                    End If
                    'below I do the top, left, bottom, right margins for now
                    .Bottom = .Top
                    'Used for right and left text printing
                    mLMargin = .Left
                    rightM = .Right
                    'Used for vertical sizing - may not have to worry about these, all printers are probably 55 rows per page 
                    mTMargin = .Top
                    'Rffectively the bottom margin.
                    leftM = .Bottom
                    ' Printable width is the paper width minus both margins and both hard margins.
                    ' Example: paper 850 and hard margin 25 give Left = Right = 15, so the width
                    ' is 850 - (30 + 50) = 770.
                    mPrintWidth = PW - (.Left + .Right + (xMarginV * 2))
                    ' Printable height is worked out the same way. Paper 1100 with hard margin 25
                    ' gives top and bottom 15, so PH = 1100 - 80 = 1020.
                    PH = PH - (.Top + .Bottom + (yMarginV * 2))
                End With

                ' The page is divided into 60 equal rows (1020 / 60 = 17 in the example above).
                ' Every y position is mTMargin + mThisRow * mRowH, and section printers will not
                ' start a section that would pass row 58.
                mRowH = PH / 60

                ' The header uses row 0. Title subs add two rows before their text, so the first
                ' section title lands on row 2.
                mThisRow = 0

                PrintText(e, glYear & " Key Highlights", mLMargin, mTMargin, True, False, False, 9, mRowH)
                ' The date is right-aligned at the right edge of the printable width, on the same
                ' row as the left-aligned title.
                PrintTextR(e, Library_Baseball.Today(), mLMargin + mPrintWidth, mTMargin, True, False, False, 9, mRowH)

                mContinue = False
                ' Resumes at the type saved from the previous page, so a section that was
                ' postponed is tried first on the fresh page.
                For I = mStart To 80
                    mContinue = False
                    ' Types with no records, according to BeginPrint's counts, are skipped without
                    ' calling a section printer.
                    If mHighExists(I) > 0 Then
                        Select Case I
                            Case 1, 2, 3, 4, 5, 6, 10
                                mContinue = PrintBatHighLights(e, I)
                            Case 8
                                ' Type 8 goes to the batting printer, which builds the streak
                                ' records from glBatStreaksDB before selecting.
                                mContinue = PrintBatHighLights(e, I)
                            Case 21, 22, 23, 25
                                mContinue = PrintPitchHighLights(e, I)
                            Case 31 To 36
                                mContinue = PrintFieldHighLights(e, I)
                            Case 51 To 65
                                mContinue = PrintGameHighLights(e, I)
                        End Select
                    End If
                    ' A section that does not fit even on an empty page is skipped, so the
                    ' document can still end.
                    If mContinue And mThisRow = 0 Then
                        mContinue = False
                    End If
                    ' Saves the section that did not fit and stops filling this page. Example:
                    ' type 21 reports no room at row 52, so mStart becomes 21 and the next
                    ' PrintPage call starts with it on row 2.
                    If mContinue Then
                        mStart = I
                        Exit For
                    End If
                Next I
                ' After the loop reaches type 80 with every section printed, mContinue is False
                ' and the print job ends.
                e.HasMorePages = mContinue
            End With

        End Sub

    End Class

    ''' <summary>
    ''' These module-level fields are shared by the document class and all of the print routines
    ''' below. The starting 0 is overwritten by BeginPrint before any page is drawn.
    ''' </summary>
    Private mStart As Integer = 0
    ''' <summary>
    ''' A count of records per highlight type code, filled in BeginPrint and read by PrintPage to
    ''' skip empty types.
    ''' </summary>
    Private mHighExists() As Integer
    Private mRowH As Single
    ''' <summary>
    ''' Column x positions are fractions of this width measured from mLMargin, for example mLMargin
    ''' + mPrintWidth * 0.15 for the team column.
    ''' </summary>
    Private mPrintWidth As Integer
    ''' <summary>
    ''' A row cursor for the current page. Each title adds 4 rows, each entry adds 1, and each
    ''' footer line adds 1 more. It is reset at the start of each page.
    ''' </summary>
    Private mThisRow As Integer
    Private mLMargin As Integer
    Private mTMargin As Integer

    ''' <summary>
    ''' Prints one batting section (types 1 to 6, 8 and 10): the records tied for the highest Stat,
    ''' in game order. Returns True without printing when the section would not fit on the rest of
    ''' the page.
    ''' </summary>
    Function PrintBatHighLights(ByRef e As PrintPageEventArgs, ByVal iType As Integer) As Boolean
        Dim TopS, TopV As Integer
        Dim I, J, K As Integer
        Dim [Continue] As Boolean
        Dim SnL As Integer
        Dim H As Boolean
        Dim CHigh As c_HighlightsDB
        Dim iRows As Integer = 0
        Dim Highs() As Integer

        ' Streak records are built here as temporary entries. Score(0) holds the game index used
        ' as the start date by PrintPlayerHitStreak, Stat holds the streak length, and inn is a
        ' copy of Team. They are appended at the end of glHighlightsDB so they can be taken off
        ' the end again; iRows counts them.
        If iType = 8 Then
            For I = 1 To glUIDDB.Count - 1
                If glBatStreaksDB(I).Data(2) > 14 Then
                    CHigh = New c_HighlightsDB
                    CHigh.Score(0) = glBatStreaksDB(I).Data(0)
                    CHigh.Stat = glBatStreaksDB(I).Data(2)
                    CHigh.Team = glBatStreaksDB(I).Data(1)
                    CHigh.type = 8
                    CHigh.UID = I
                    CHigh.inn = CHigh.Team
                    glHighlightsDB.Add(CHigh)
                    iRows += 1
                End If
            Next
        End If

        ' Highs is used from index 1; element 0 stays unused, so TopV is both the count and the
        ' last index.
        ReDim Highs(0)

        ' TopS is the largest Stat for this type. Because it starts at 0, a type whose stats are
        ' all 0 or below keeps TopS = 0 and selects only the records with Stat exactly 0.
        TopS = 0
        For I = 0 To glHighlightsDB.Count - 1
            If glHighlightsDB(I).type = iType Then
                If glHighlightsDB(I).Stat > TopS Then
                    TopS = glHighlightsDB(I).Stat
                End If
            End If
        Next

        'Get All of the highlights of the top number
        TopV = 0
        ' Collects every record tied at the top value. Example: stats 4, 5, 5 give TopS = 5 and
        ' TopV = 2.
        For I = 0 To glHighlightsDB.Count - 1
            If glHighlightsDB(I).type = iType Then
                If glHighlightsDB(I).Stat = TopS Then
                    TopV += 1
                    ReDim Preserve Highs(TopV)
                    Highs(TopV) = I
                End If
            End If
        Next

        ' SnL is the number of rows each entry uses; type 10 rows carry a footer line, so each
        ' takes two.
        SnL = 1
        If iType = 10 Then
            SnL = 2
        End If

        ' Fit test: current row plus entry rows plus 3 must not exceed 58. Example: mThisRow 50,
        ' TopV 3, SnL 2 gives 50 + 6 + 3 = 59, so the section is put off to the next page.
        If mThisRow + (TopV * SnL) + 3 > 58 Then
            ' The temporary streak records are removed before returning, so the table is unchanged
            ' and the next page rebuilds exactly one copy of each instead of adding duplicates.
            If iRows > 0 Then
                For I = 1 To iRows
                    glHighlightsDB.RemoveAt(glHighlightsDB.Count - 1)
                Next
            End If
            PrintBatHighLights = True
        Else

            'Games in chronologic order
            [Continue] = False
            ' A bubble sort on Highs(1..TopV) by Game index, ascending, repeated until a pass
            ' makes no swap. Equal games keep the order in which they were found in the table.
            Do
                [Continue] = True
                For J = 1 To TopV - 1
                    H = False
                    If glHighlightsDB(Highs(J)).Game > glHighlightsDB(Highs(J + 1)).Game Then
                        H = True
                    End If
                    If H Then
                        [Continue] = False
                        K = Highs(J)
                        Highs(J) = Highs(J + 1)
                        Highs(J + 1) = K
                    End If
                Next
            Loop Until [Continue]

            ' The title advances mThisRow by 4, and each PrintHighLight call then adds at least 1,
            ' so the rows print under the column labels.
            Print_HighBatterTitle(e, iType, TopS)

            For I = 1 To TopV
                PrintHighLight(e, glHighlightsDB(Highs(I)))
            Next

            ' The temporary type 8 records are removed after printing as well, for the same reason
            ' as on the early-return path.
            If iRows > 0 Then
                For I = 1 To iRows
                    glHighlightsDB.RemoveAt(glHighlightsDB.Count - 1)
                Next
            End If
        End If
    End Function

    ''' <summary>
    ''' Fielding counterpart of PrintBatHighLights for types 31 to 36: the same top-Stat selection,
    ''' fit test and game-order sort, with one row per entry and no temporary records.
    ''' </summary>
    Function PrintFieldHighLights(ByRef e As PrintPageEventArgs, ByVal iType As Integer) As Boolean
        Dim TopS, TopV As Integer
        Dim I, J, K As Integer
        Dim [Continue] As Boolean
        Dim SnL As Integer
        Dim H As Boolean
        Dim Highs(0) As Integer

        TopS = 0
        For I = 0 To glHighlightsDB.Count - 1
            If glHighlightsDB(I).type = iType Then
                If glHighlightsDB(I).Stat > TopS Then
                    TopS = glHighlightsDB(I).Stat
                End If
            End If
        Next

        'Get All of the highlights of the top number
        TopV = 0
        For I = 0 To glHighlightsDB.Count - 1
            If glHighlightsDB(I).type = iType Then
                If glHighlightsDB(I).Stat = TopS Then
                    TopV += 1
                    ReDim Preserve Highs(TopV)
                    Highs(TopV) = I
                End If
            End If
        Next

        SnL = 1

        ' Every fielding entry is one row, so the test is mThisRow + TopV + 3 > 58.
        If mThisRow + (TopV * SnL) + 3 > 58 Then
            PrintFieldHighLights = True
        Else

            'Games in chronologic order
            [Continue] = False
            Do
                [Continue] = True
                For J = 1 To TopV - 1
                    H = False
                    If glHighlightsDB(Highs(J)).Game > glHighlightsDB(Highs(J + 1)).Game Then
                        H = True
                    End If
                    If H Then
                        [Continue] = False
                        K = Highs(J)
                        Highs(J) = Highs(J + 1)
                        Highs(J + 1) = K
                    End If
                Next
            Loop Until [Continue]

            Print_HighFieldTitle(e, iType, TopS)

            For I = 1 To TopV
                PrintHighLight(e, glHighlightsDB(Highs(I)))
            Next

        End If
    End Function

    ''' <summary>
    ''' Pitching counterpart for types 21, 22, 23 and 25. It differs in how records are selected and
    ''' in the two-row entries for type 23.
    ''' </summary>
    Function PrintPitchHighLights(ByRef e As PrintPageEventArgs, ByVal iType As Integer) As Boolean
        Dim TopS, TopV As Integer
        Dim I, J, K As Integer
        Dim [Continue] As Boolean
        Dim SnL As Integer
        Dim H As Boolean
        Dim Highs(0) As Integer

        TopS = 0
        For I = 0 To glHighlightsDB.Count - 1
            If glHighlightsDB(I).type = iType Then
                If glHighlightsDB(I).Stat > TopS Then
                    TopS = glHighlightsDB(I).Stat
                End If
            End If
        Next

        'Get All of the highlights of the top number
        TopV = 0
        For I = 0 To glHighlightsDB.Count - 1
            If glHighlightsDB(I).type = iType Then
                ' For types 21 to 23, every record of the type whose Pitchers(2) is 0 is selected,
                ' whatever its Stat; TopS is still passed to the title. Type 25 uses the top-Stat
                ' tie rule like the other sections.
                Select Case iType
                    Case 21 To 23
                        If glHighlightsDB(I).Pitchers(2) = 0 Then
                            TopV += 1
                            ReDim Preserve Highs(TopV)
                            Highs(TopV) = I
                        End If
                    Case Else
                        If glHighlightsDB(I).Stat = TopS Then
                            TopV += 1
                            ReDim Preserve Highs(TopV)
                            Highs(TopV) = I
                        End If
                End Select
            End If
        Next

        SnL = 1
        ' Type 23 rows print a footer line from fPrintHighlightFooter, so each entry needs two
        ' rows in the fit test.
        If iType = 23 Then
            SnL = 2
        End If


        If mThisRow + (TopV * SnL) + 3 > 58 Then
            PrintPitchHighLights = True
        Else

            'Games in chronologic order
            [Continue] = False
            Do
                [Continue] = True
                For J = 1 To TopV - 1
                    H = False
                    If glHighlightsDB(Highs(J)).Game > glHighlightsDB(Highs(J + 1)).Game Then
                        H = True
                    End If
                    If H Then
                        [Continue] = False
                        K = Highs(J)
                        Highs(J) = Highs(J + 1)
                        Highs(J + 1) = K
                    End If
                Next
            Loop Until [Continue]

            Print_HighPitcherTitle(e, iType, TopS)

            For I = 1 To TopV
                PrintHighLight(e, glHighlightsDB(Highs(I)))
            Next

        End If
    End Function

    ''' <summary>
    ''' Game-level counterpart for types 51 to 65: the same top-Stat selection and game-order sort,
    ''' one row per entry, with the title and column layout chosen by Print_HighGameTitle.
    ''' </summary>
    Function PrintGameHighLights(ByRef e As PrintPageEventArgs, ByVal iType As Integer) As Boolean
        Dim TopS, TopV As Integer
        Dim I, J, K As Integer
        Dim [Continue] As Boolean
        Dim SnL As Integer
        Dim H As Boolean
        Dim Highs(0) As Integer

        TopS = 0
        For I = 0 To glHighlightsDB.Count - 1
            If glHighlightsDB(I).type = iType Then
                If glHighlightsDB(I).Stat > TopS Then
                    TopS = glHighlightsDB(I).Stat
                End If
            End If
        Next

        'Get All of the highlights of the top number
        TopV = 0
        For I = 0 To glHighlightsDB.Count - 1
            If glHighlightsDB(I).type = iType Then
                If glHighlightsDB(I).Stat = TopS Then
                    TopV += 1
                    ReDim Preserve Highs(TopV)
                    Highs(TopV) = I
                End If
            End If
        Next


        SnL = 1

        If mThisRow + (TopV * SnL) + 3 > 58 Then
            PrintGameHighLights = True
        Else

            'Games in chronologic order
            [Continue] = False
            Do
                [Continue] = True
                For J = 1 To TopV - 1
                    H = False
                    If glHighlightsDB(Highs(J)).Game > glHighlightsDB(Highs(J + 1)).Game Then
                        H = True
                    End If
                    If H Then
                        [Continue] = False
                        K = Highs(J)
                        Highs(J) = Highs(J + 1)
                        Highs(J + 1) = K
                    End If
                Next
            Loop Until [Continue]

            Print_HighGameTitle(e, iType, TopS)

            For I = 1 To TopV
                PrintHighLight(e, glHighlightsDB(Highs(I)))
            Next

        End If
    End Function

    Function PrintStreakHighLights(ByRef e As PrintPageEventArgs, ByVal iType As Integer) As Boolean
        Dim TopS, TopV As Integer
        Dim I, J, K As Integer
        Dim [Continue] As Boolean
        Dim SnL As Integer
        Dim H As Boolean
        Dim Highs(0) As Integer

        TopS = 0
        For I = 0 To glHighlightsDB.Count - 1
            If glHighlightsDB(I).type = iType Then
                If glHighlightsDB(I).Stat > TopS Then
                    TopS = glHighlightsDB(I).Stat
                End If
            End If
        Next

        'Get All of the highlights of the top number
        TopV = 0
        For I = 0 To glHighlightsDB.Count - 1
            If glHighlightsDB(I).type = iType Then
                If glHighlightsDB(I).Stat = TopS Then
                    TopV += 1
                    ReDim Preserve Highs(TopV)
                    Highs(TopV) = I
                End If
            End If
        Next

        SnL = 1
        If iType = 10 Then
            SnL = 2
        End If

        If mThisRow + (TopV * SnL) + 3 > 58 Then
            PrintStreakHighLights = True
        Else

            'Games in chronologic order
            [Continue] = False
            Do
                [Continue] = True
                For J = 1 To TopV - 1
                    H = False
                    If glHighlightsDB(Highs(J)).Game > glHighlightsDB(Highs(J + 1)).Game Then
                        H = True
                    End If
                    If H Then
                        [Continue] = False
                        K = Highs(J)
                        Highs(J) = Highs(J + 1)
                        Highs(J + 1) = K
                    End If
                Next
            Loop Until [Continue]

            Print_HighBatterTitle(e, iType, TopS)

            For I = 1 To TopV
                PrintHighLight(e, glHighlightsDB(Highs(I)))
            Next

        End If
    End Function

    ''' <summary>
    ''' Advances the row cursor before drawing, so each entry lands one row below the previous line.
    ''' It dispatches on type with the same groups as PrintPage; a type outside these groups only
    ''' moves the cursor.
    ''' </summary>
    Sub PrintHighLight(ByRef e As PrintPageEventArgs, ByVal High As c_HighlightsDB)
        mThisRow += 1
        With High
            Select Case .type
                Case 1 To 6, 10
                    PrintPlayerandGameB(e, High)
                Case 8
                    PrintPlayerHitStreak(e, High)
                Case 21 To 23, 25
                    PrintPlayerandGameP(e, High)
                Case 31 To 36
                    PrintPlayerandGameF(e, High)
                Case 51 To 65
                    PrintGame(e, High)
            End Select
        End With

    End Sub

    ''' <summary>
    ''' Builds the text of the italic second line for an entry from the record's detail fields.
    ''' Types not matched here get an empty string.
    ''' </summary>
    Function fPrintHighlightFooter(ByVal iHigh As c_HighlightsDB)
        Dim tstr As String = ""
        With iHigh
            Select Case .type
                Case 6
                    tstr = "Completed with "
                    ' Hit type codes 1 to 4 add the hit name; any other code adds nothing, leaving
                    ' only "Completed with in the ...".
                    Select Case .CycleHitType
                        Case 1
                            tstr &= "single "
                        Case 2
                            tstr &= "double "
                        Case 3
                            tstr &= "triple "
                        Case 4
                            tstr &= "home run "
                    End Select
                    tstr &= "in the " & fGetTH(.CycleInn)
                Case 9, 10
                    ' Example: GSOuts 2 with GSScore 3 and 5 gives fGetTH(GSInn) & " inning, 2
                    ' outs, trailing 3-5, off " followed by fGetFullName(GSPitcher).
                    tstr = fGetTH(.GSInn) & " inning, " & Format(.GSOuts, "")
                    ' The singular form is used only for exactly one out; zero outs gets the
                    ' plural.
                    If .GSOuts = 1 Then
                        tstr &= " out, "
                    Else
                        tstr &= " outs, "
                    End If
                    ' The leading/trailing/tied word compares GSScore(0) with GSScore(1), and the
                    ' score is then printed in that same order.
                    If .GSScore(0) > .GSScore(1) Then
                        tstr &= "leading "
                    Else
                        If .GSScore(0) < .GSScore(1) Then
                            tstr &= "trailing "
                        Else
                            tstr &= "tied "
                        End If
                    End If
                    tstr &= Format$(.GSScore(0), "") & "-" & Format$(.GSScore(1), "")
                    tstr &= ", off " & fGetFullName(.GSPitcher)
                Case 23
                    ' Example: NoHitterOuts 1 with NoHitterHitType 2 gives "Broken up with 1 out
                    ' in the " & fGetTH(NoHitterInn) & " by a double.".
                    tstr = "Broken up with " & Format(.NoHitterOuts, "")
                    If .NoHitterOuts = 1 Then
                        tstr &= " out "
                    Else
                        tstr &= " outs "
                    End If
                    tstr &= "in the " & fGetTH(.NoHitterInn)
                    tstr &= " by a "
                    Select Case .NoHitterHitType
                        Case 1
                            tstr &= "single."
                        Case 2
                            tstr &= "double."
                        Case 3
                            tstr &= "triple."
                        Case 4
                            tstr &= "home run."
                    End Select
            End Select
        End With

        Return tstr
    End Function

    ''' <summary>
    ''' Takes the title template from GetHighlightxml and swaps the number literal for this type
    ''' (for example "25" for type 53) with the actual top value, so TopHigh 28 turns every "25" in
    ''' the text into "28". It then picks the label for the stat column.
    ''' </summary>
    Sub Print_HighGameTitle(ByRef e As PrintPageEventArgs, ByVal iType As Integer, ByVal TopHigh As Integer)
        Dim tstr As String = GetHighlightxml(iType, False)
        Select Case iType
            Case 51, 52
                tstr = Replace(tstr, "15", Format$(TopHigh))
            Case 53
                tstr = Replace(tstr, "25", Format$(TopHigh))
            Case 54
                tstr = Replace(tstr, "20", Format$(TopHigh))
            Case 55
                tstr = Replace(tstr, "35", Format$(TopHigh))
            Case 56, 58, 59
                tstr = Replace(tstr, "5", Format$(TopHigh))
            Case 57, 63
                tstr = Replace(tstr, "6", Format$(TopHigh))
            Case 60
                tstr = Replace(tstr, "3", Format$(TopHigh))
            Case 61, 62
                tstr = Replace(tstr, "4", Format$(TopHigh))
            Case 64
                tstr = Replace(tstr, "45", Format$(TopHigh))
            Case 65
                tstr = Replace(tstr, "2", Format$(TopHigh))
        End Select
        Dim TopL As String
        Select Case iType
            Case 51
                TopL = "INN"
            Case 52, 53
                TopL = "RUNS"
            Case 54, 55
                TopL = "HITS"
            Case 56, 57
                TopL = "E"
            Case 58, 59
                TopL = "SB"
            Case 60, 61
                TopL = "CS"
            Case 62, 63
                TopL = "HR"
            Case 64
                TopL = "AB"
            Case 65
                TopL = "GS"
        End Select

        ' Two rows of space before the title and two after it, for four rows per title in all,
        ' before the first entry.
        mThisRow += 2

        PrintText(e, tstr, mLMargin, mTMargin + (mThisRow * mRowH), True, False, False, 12, mRowH)
        mThisRow += 2
        ' Even types list the team, then the date, then the opponent. Odd types list the date,
        ' then both teams. These positions must stay in step with the two branches of PrintGame.
        Select Case iType
            Case 52, 54, 56, 58, 60, 62, 64
                ' The stat label is right-aligned at 5% of the width so it lines up with the
                ' right-aligned Stat values that PrintGame prints at the same x position.
                PrintTextR(e, TopL, mLMargin + (mPrintWidth * 0.05), mTMargin + (mThisRow * mRowH), False, False, True, 9, mRowH)
                PrintText(e, "TM", mLMargin + (mPrintWidth * 0.15), mTMargin + (mThisRow * mRowH), False, False, True, 9, mRowH)
                PrintText(e, "Date", mLMargin + (mPrintWidth * 0.25), mTMargin + (mThisRow * mRowH), False, False, True, 9, mRowH)
                PrintText(e, "OPP", mLMargin + (mPrintWidth * 0.35), mTMargin + (mThisRow * mRowH), False, False, True, 9, mRowH)
                PrintText(e, "Score", mLMargin + (mPrintWidth * 0.45), mTMargin + (mThisRow * mRowH), False, False, True, 9, mRowH)
            Case 51, 53, 55, 57, 59, 61, 63, 65
                PrintTextR(e, TopL, mLMargin + (mPrintWidth * 0.05), mTMargin + (mThisRow * mRowH), False, False, True, 9, mRowH)
                PrintText(e, "Date", mLMargin + (mPrintWidth * 0.15), mTMargin + (mThisRow * mRowH), False, False, True, 9, mRowH)
                PrintText(e, "TM", mLMargin + (mPrintWidth * 0.25), mTMargin + (mThisRow * mRowH), False, False, True, 9, mRowH)
                PrintText(e, "TM", mLMargin + (mPrintWidth * 0.35), mTMargin + (mThisRow * mRowH), False, False, True, 9, mRowH)
                PrintText(e, "Score", mLMargin + (mPrintWidth * 0.45), mTMargin + (mThisRow * mRowH), False, False, True, 9, mRowH)
        End Select

    End Sub

    ''' <summary>
    ''' The pitching title uses the same four-row spacing; for type 25, GetNumberString(TopHigh)
    ''' replaces the word "Twelve" in the template.
    ''' </summary>
    Sub Print_HighPitcherTitle(ByRef e As PrintPageEventArgs, ByVal iType As Integer, ByVal TopHigh As Integer)

        mThisRow += 2
        Dim tstr As String = GetHighlightxml(iType, False)
        Select Case iType
            Case 25
                tstr = Replace(tstr, "Twelve", GetNumberString(TopHigh))
        End Select
        PrintText(e, tstr, mLMargin, mTMargin + (mThisRow * mRowH), True, False, False, 12, mRowH)
        mThisRow += 2
        ' The column positions from 0.15 to 0.82 match those used by PrintPlayerandGameP. The
        ' numeric columns are right-aligned at 0.4 to 0.7 and the text columns are left-aligned.
        PrintText(e, "Player", mLMargin, mTMargin + (mThisRow * mRowH), False, False, True, 9, mRowH)
        PrintText(e, "TM", mLMargin + (mPrintWidth * 0.15), mTMargin + (mThisRow * mRowH), False, False, True, 9, mRowH)
        PrintText(e, "Date", mLMargin + (mPrintWidth * 0.25), mTMargin + (mThisRow * mRowH), False, False, True, 9, mRowH)
        PrintTextR(e, "IP", mLMargin + (mPrintWidth * 0.4), mTMargin + (mThisRow * mRowH), False, False, True, 9, mRowH)
        PrintTextR(e, "H", mLMargin + (mPrintWidth * 0.45), mTMargin + (mThisRow * mRowH), False, False, True, 9, mRowH)
        PrintTextR(e, "R", mLMargin + (mPrintWidth * 0.5), mTMargin + (mThisRow * mRowH), False, False, True, 9, mRowH)
        PrintTextR(e, "ER", mLMargin + (mPrintWidth * 0.55), mTMargin + (mThisRow * mRowH), False, False, True, 9, mRowH)
        PrintTextR(e, "BB", mLMargin + (mPrintWidth * 0.6), mTMargin + (mThisRow * mRowH), False, False, True, 9, mRowH)
        PrintTextR(e, "SO", mLMargin + (mPrintWidth * 0.65), mTMargin + (mThisRow * mRowH), False, False, True, 9, mRowH)
        PrintTextR(e, "HR", mLMargin + (mPrintWidth * 0.7), mTMargin + (mThisRow * mRowH), False, False, True, 9, mRowH)
        PrintText(e, "OPP", mLMargin + (mPrintWidth * 0.72), mTMargin + (mThisRow * mRowH), False, False, True, 9, mRowH)
        PrintText(e, "Score", mLMargin + (mPrintWidth * 0.82), mTMargin + (mThisRow * mRowH), False, False, True, 9, mRowH)


    End Sub

    ''' <summary>
    ''' The fielding title replaces "Three" (types 32, 33, 35) or "Five" (types 34, 36) in the
    ''' template with GetNumberString(TopHigh).
    ''' </summary>
    Sub Print_HighFieldTitle(ByRef e As PrintPageEventArgs, ByVal iType As Integer, ByVal TopHigh As Integer)
        Dim tstr As String

        mThisRow += 2

        tstr = GetHighlightxml(iType, False)
        Select Case iType
            Case 32, 33, 35
                tstr = Replace(tstr, "Three", GetNumberString(TopHigh))
            Case 34, 36
                tstr = Replace(tstr, "Five", GetNumberString(TopHigh))
        End Select
        PrintText(e, tstr, mLMargin, mTMargin + (mThisRow * mRowH), True, False, False, 12, mRowH)
        mThisRow += 2

        ' The stat headers sit at 0.4, 0.45, 0.5 and 0.55, the same positions PrintPlayerandGameF
        ' computes as 0.4 + 0.05 * (I - 1). Type 31 has no player column because its rows list
        ' fielders at the end.
        Select Case iType
            Case 32, 33, 34 '3, 3, 5...
                PrintText(e, "Player", mLMargin, mTMargin + (mThisRow * mRowH), False, False, True, 9, mRowH)
                PrintText(e, "TM", mLMargin + (mPrintWidth * 0.15), mTMargin + (mThisRow * mRowH), False, False, True, 9, mRowH)
                PrintText(e, "Date", mLMargin + (mPrintWidth * 0.25), mTMargin + (mThisRow * mRowH), False, False, True, 9, mRowH)
                PrintTextR(e, "PO", mLMargin + (mPrintWidth * 0.4), mTMargin + (mThisRow * mRowH), False, False, True, 9, mRowH)
                PrintTextR(e, "A", mLMargin + (mPrintWidth * 0.45), mTMargin + (mThisRow * mRowH), False, False, True, 9, mRowH)
                PrintTextR(e, "E", mLMargin + (mPrintWidth * 0.5), mTMargin + (mThisRow * mRowH), False, False, True, 9, mRowH)
                PrintTextR(e, "DP", mLMargin + (mPrintWidth * 0.55), mTMargin + (mThisRow * mRowH), False, False, True, 9, mRowH)
                PrintText(e, "OPP", mLMargin + (mPrintWidth * 0.57), mTMargin + (mThisRow * mRowH), False, False, True, 9, mRowH)
                PrintText(e, "Score", mLMargin + (mPrintWidth * 0.67), mTMargin + (mThisRow * mRowH), False, False, True, 9, mRowH)
            Case 35, 36 'Stealing, Catching
                PrintText(e, "Player", mLMargin, mTMargin + (mThisRow * mRowH), False, False, True, 9, mRowH)
                PrintText(e, "TM", mLMargin + (mPrintWidth * 0.15), mTMargin + (mThisRow * mRowH), False, False, True, 9, mRowH)
                PrintText(e, "Date", mLMargin + (mPrintWidth * 0.25), mTMargin + (mThisRow * mRowH), False, False, True, 9, mRowH)
                PrintTextR(e, "SB", mLMargin + (mPrintWidth * 0.4), mTMargin + (mThisRow * mRowH), False, False, True, 9, mRowH)
                PrintTextR(e, "CS", mLMargin + (mPrintWidth * 0.45), mTMargin + (mThisRow * mRowH), False, False, True, 9, mRowH)
                PrintTextR(e, "PB", mLMargin + (mPrintWidth * 0.5), mTMargin + (mThisRow * mRowH), False, False, True, 9, mRowH)
                PrintText(e, "OPP", mLMargin + (mPrintWidth * 0.57), mTMargin + (mThisRow * mRowH), False, False, True, 9, mRowH)
                PrintText(e, "Score", mLMargin + (mPrintWidth * 0.67), mTMargin + (mThisRow * mRowH), False, False, True, 9, mRowH)
            Case 31
                PrintText(e, "TM", mLMargin, mTMargin + (mThisRow * mRowH), False, False, True, 9, mRowH)
                PrintText(e, "Date", mLMargin + (mPrintWidth * 0.15), mTMargin + (mThisRow * mRowH), False, False, True, 9, mRowH)
                PrintText(e, "OPP", mLMargin + (mPrintWidth * 0.25), mTMargin + (mThisRow * mRowH), False, False, True, 9, mRowH)
                PrintText(e, "Score", mLMargin + (mPrintWidth * 0.35), mTMargin + (mThisRow * mRowH), False, False, True, 9, mRowH)
                PrintText(e, "Fielders", mLMargin + (mPrintWidth * 0.45), mTMargin + (mThisRow * mRowH), False, False, True, 9, mRowH)
        End Select

    End Sub

    ''' <summary>
    ''' The batting title replaces a number word in the template for types 1 to 5, prefixes the
    ''' number word for type 7, and for type 8 replaces the digits "15" with TopHigh as a numeral.
    ''' </summary>
    Sub Print_HighBatterTitle(ByRef e As PrintPageEventArgs, ByVal iType As Integer, ByVal TopHigh As Integer)

        Dim tstr As String

        mThisRow += 2
        tstr = GetHighlightxml(iType, False)
        Select Case iType
            Case 1
                tstr = Replace(tstr, "Five", GetNumberString(TopHigh))
            Case 2
                tstr = Replace(tstr, "Three", GetNumberString(TopHigh))
            Case 3
                tstr = Replace(tstr, "Two", GetNumberString(TopHigh))
            Case 4
                tstr = Replace(tstr, "Three", GetNumberString(TopHigh))
            Case 5
                tstr = Replace(tstr, "Six", GetNumberString(TopHigh))
            Case 7
                tstr = GetNumberString(TopHigh) & " " & tstr
            Case 8
                tstr = Replace(tstr, "15", Format$(TopHigh))
        End Select
        PrintText(e, tstr, mLMargin, mTMargin + (mThisRow * mRowH), True, False, False, 12, mRowH)
        mThisRow += 2

        ' Streak sections get Player/TM/Start/End/Games headers that match PrintPlayerHitStreak;
        ' all other batting types get the box-score columns that match PrintPlayerandGameB.
        If iType = 8 Then
            PrintText(e, "Player", mLMargin, mTMargin + (mThisRow * mRowH), False, False, True, 9, mRowH)
            PrintText(e, "TM", mLMargin + (mPrintWidth * 0.15), mTMargin + (mThisRow * mRowH), False, False, True, 9, mRowH)
            PrintText(e, "Start", mLMargin + (mPrintWidth * 0.25), mTMargin + (mThisRow * mRowH), False, False, True, 9, mRowH)
            PrintText(e, "End", mLMargin + (mPrintWidth * 0.35), mTMargin + (mThisRow * mRowH), False, False, True, 9, mRowH)
            PrintText(e, "Games", mLMargin + (mPrintWidth * 0.45), mTMargin + (mThisRow * mRowH), False, False, True, 9, mRowH)
        Else
            PrintText(e, "Player", mLMargin, mTMargin + (mThisRow * mRowH), False, False, True, 9, mRowH)
            PrintText(e, "TM", mLMargin + (mPrintWidth * 0.15), mTMargin + (mThisRow * mRowH), False, False, True, 9, mRowH)
            PrintText(e, "Date", mLMargin + (mPrintWidth * 0.25), mTMargin + (mThisRow * mRowH), False, False, True, 9, mRowH)
            PrintTextR(e, "AB", mLMargin + (mPrintWidth * 0.4), mTMargin + (mThisRow * mRowH), False, False, True, 9, mRowH)
            PrintTextR(e, "R", mLMargin + (mPrintWidth * 0.45), mTMargin + (mThisRow * mRowH), False, False, True, 9, mRowH)
            PrintTextR(e, "H", mLMargin + (mPrintWidth * 0.5), mTMargin + (mThisRow * mRowH), False, False, True, 9, mRowH)
            PrintTextR(e, "2B", mLMargin + (mPrintWidth * 0.55), mTMargin + (mThisRow * mRowH), False, False, True, 9, mRowH)
            PrintTextR(e, "3B", mLMargin + (mPrintWidth * 0.6), mTMargin + (mThisRow * mRowH), False, False, True, 9, mRowH)
            PrintTextR(e, "HR", mLMargin + (mPrintWidth * 0.65), mTMargin + (mThisRow * mRowH), False, False, True, 9, mRowH)
            PrintTextR(e, "RBI", mLMargin + (mPrintWidth * 0.7), mTMargin + (mThisRow * mRowH), False, False, True, 9, mRowH)
            PrintText(e, "OPP", mLMargin + (mPrintWidth * 0.72), mTMargin + (mThisRow * mRowH), False, False, True, 9, mRowH)
            PrintText(e, "Score", mLMargin + (mPrintWidth * 0.82), mTMargin + (mThisRow * mRowH), False, False, True, 9, mRowH)
        End If

    End Sub

    ''' <summary>
    ''' Prints one batting entry on the current row, from the highlight record and the scheduled
    ''' game it points to.
    ''' </summary>
    Sub PrintPlayerandGameB(ByRef e As PrintPageEventArgs, ByVal iHigh As c_HighlightsDB)
        Dim tstr As String, pstr As String

        'PLAYER
        PrintText(e, fGetFullName(iHigh.UID), mLMargin, mTMargin + (mThisRow * mRowH), False, False, False, 9, mRowH)

        Dim xScore As Integer

        With glScheduleDB(iHigh.Game)
            'Get Game #, score, 
            pstr = fGetMonthNameShort(.Month) & " " & fGetTH(.Day)
            xScore = 0
            tstr = ""
            ' xScore selects the player's side: 1 when the record's team is Team(1) of the game,
            ' otherwise 0. Example: Score(0,1) = 7 and Score(0,0) = 3 with the player on Team(1)
            ' prints "7-3", with Team(0) as the opponent.
            If iHigh.Team = glScheduleDB(iHigh.Game).Team(1) Then
                xScore = 1
            End If
            tstr = Format$(.Score(0, xScore), "") & "-" & Format$(.Score(0, 1 - xScore), "")

            PrintText(e, fGetNameTShort(.Team(xScore), False), mLMargin + (mPrintWidth * 0.15), mTMargin + (mThisRow * mRowH), False, False, False, 9, mRowH)
            PrintText(e, pstr, mLMargin + (mPrintWidth * 0.25), mTMargin + (mThisRow * mRowH), False, False, False, 9, mRowH)
            ' GameStats(1) to GameStats(7) fill the AB, R, H, 2B, 3B, HR and RBI columns in that
            ' order, right-aligned at 0.4 to 0.7.
            PrintTextR(e, Format$(iHigh.GameStats(1), ""), mLMargin + (mPrintWidth * 0.4), mTMargin + (mThisRow * mRowH), False, False, False, 9, mRowH)
            PrintTextR(e, Format$(iHigh.GameStats(2), ""), mLMargin + (mPrintWidth * 0.45), mTMargin + (mThisRow * mRowH), False, False, False, 9, mRowH)
            PrintTextR(e, Format$(iHigh.GameStats(3), ""), mLMargin + (mPrintWidth * 0.5), mTMargin + (mThisRow * mRowH), False, False, False, 9, mRowH)
            PrintTextR(e, Format$(iHigh.GameStats(4), ""), mLMargin + (mPrintWidth * 0.55), mTMargin + (mThisRow * mRowH), False, False, False, 9, mRowH)
            PrintTextR(e, Format$(iHigh.GameStats(5), ""), mLMargin + (mPrintWidth * 0.6), mTMargin + (mThisRow * mRowH), False, False, False, 9, mRowH)
            PrintTextR(e, Format$(iHigh.GameStats(6), ""), mLMargin + (mPrintWidth * 0.65), mTMargin + (mThisRow * mRowH), False, False, False, 9, mRowH)
            PrintTextR(e, Format$(iHigh.GameStats(7), ""), mLMargin + (mPrintWidth * 0.7), mTMargin + (mThisRow * mRowH), False, False, False, 9, mRowH)
            PrintText(e, fGetNameTShort(.Team(1 - xScore), False), mLMargin + (mPrintWidth * 0.72), mTMargin + (mThisRow * mRowH), False, False, False, 9, mRowH)
            PrintText(e, tstr, mLMargin + (mPrintWidth * 0.82), mTMargin + (mThisRow * mRowH), False, False, False, 9, mRowH)
            ' The type 10 footer goes on the next row, and the cursor moves with it; this is the
            ' second row counted by SnL = 2 in the fit test.
            If iHigh.type = 10 Then
                mThisRow += 1
                PrintText(e, fPrintHighlightFooter(iHigh), mLMargin, mTMargin + (mThisRow * mRowH), False, True, False, 9, mRowH)
            End If
        End With


    End Sub

    Sub PrintGame(ByRef e As PrintPageEventArgs, ByVal iHigh As c_HighlightsDB)
        'Score: TM,#,Date,OPP,Score
        'GS: Inn(Stat),Date,TM,OPP,Score, Broken up  with, 1 out in the xx inning by a single 

        With glScheduleDB(iHigh.Game)
            ' The Stat value goes in the first column, right-aligned under the stat label from
            ' Print_HighGameTitle.
            PrintTextR(e, Format$(iHigh.Stat, ""), mLMargin + (mPrintWidth * 0.05), mTMargin + (mThisRow * mRowH), False, False, False, 9, mRowH)
            Dim pstr As String = fGetMonthNameShort(.Month) & " " & fGetTH(.Day)
            Dim xScore As Integer = 0
            Dim tstr As String = ""
            Select Case iHigh.type
                ' For even types the score is shown from the record team's side, using the same
                ' xScore rule as the batting rows.
                Case 52, 54, 56, 58, 60, 62, 64
                    If iHigh.Team = glScheduleDB(iHigh.Game).Team(1) Then
                        xScore = 1
                    End If
                    tstr = Format$(.Score(0, xScore), "") & "-" & Format$(.Score(0, 1 - xScore), "")
                    PrintText(e, fGetNameTShort(.Team(xScore), False), mLMargin + (mPrintWidth * 0.15), mTMargin + (mThisRow * mRowH), False, False, False, 9, mRowH)
                    PrintText(e, pstr, mLMargin + (mPrintWidth * 0.25), mTMargin + (mThisRow * mRowH), False, False, False, 9, mRowH)
                    PrintText(e, fGetNameTShort(.Team(1 - xScore), False), mLMargin + (mPrintWidth * 0.35), mTMargin + (mThisRow * mRowH), False, False, False, 9, mRowH)
                    PrintText(e, tstr, mLMargin + (mPrintWidth * 0.45), mTMargin + (mThisRow * mRowH), False, False, False, 9, mRowH)
                ' For odd types the record's team is not used: Team(0) is always listed first and
                ' Score(0,0) is always the first number of the score.
                Case Else
                    xScore = 0
                    tstr = Format$(.Score(0, xScore), "") & "-" & Format$(.Score(0, 1 - xScore), "")
                    PrintText(e, pstr, mLMargin + (mPrintWidth * 0.15), mTMargin + (mThisRow * mRowH), False, False, False, 9, mRowH)
                    PrintText(e, fGetNameTShort(.Team(xScore), False), mLMargin + (mPrintWidth * 0.25), mTMargin + (mThisRow * mRowH), False, False, False, 9, mRowH)
                    PrintText(e, fGetNameTShort(.Team(1 - xScore), False), mLMargin + (mPrintWidth * 0.35), mTMargin + (mThisRow * mRowH), False, False, False, 9, mRowH)
                    PrintText(e, tstr, mLMargin + (mPrintWidth * 0.45), mTMargin + (mThisRow * mRowH), False, False, False, 9, mRowH)
            End Select
        End With
    End Sub

    Sub PrintPlayerandGameP(ByRef e As PrintPageEventArgs, ByVal iHigh As c_HighlightsDB)
        Dim tstr As String

        ' Type 25 names the player by UID; the other pitching types name the pitcher stored in
        ' Pitchers(1).
        If iHigh.type = 25 Then
            PrintText(e, fGetFullName(iHigh.UID), mLMargin, mTMargin + (mThisRow * mRowH), False, False, False, 9, mRowH)
        Else
            PrintText(e, fGetFullName(iHigh.Pitchers(1)), mLMargin, mTMargin + (mThisRow * mRowH), False, False, False, 9, mRowH)
        End If

        Dim xScore As Integer
        Dim pstr As String

        With glScheduleDB(iHigh.Game)
            pstr = fGetMonthNameShort(.Month) & " " & fGetTH(.Day)
            xScore = 0
            tstr = ""
            If iHigh.Team = glScheduleDB(iHigh.Game).Team(1) Then
                xScore = 1
            End If
            tstr = Format$(.Score(0, xScore), "") & "-" & Format$(.Score(0, 1 - xScore), "")
            PrintText(e, fGetNameTShort(.Team(xScore), False), mLMargin + (mPrintWidth * 0.15), mTMargin + (mThisRow * mRowH), False, False, False, 9, mRowH)
            PrintText(e, pstr, mLMargin + (mPrintWidth * 0.25), mTMargin + (mThisRow * mRowH), False, False, False, 9, mRowH)
            Dim Outs, OutR As Integer

            ' GameStats(1) is converted to innings notation. Example: 20 gives 6 full innings with
            ' 2 left over, shown as "6.2"; 21 gives "7" with no decimal part.
            Outs = Math.Floor(iHigh.GameStats(1) / 3)
            OutR = iHigh.GameStats(1) - (Outs * 3)
            pstr = Format$(Outs, "")
            If OutR > 0 Then
                pstr &= "." & Format$(OutR, "")
            End If
            PrintTextR(e, pstr, mLMargin + (mPrintWidth * 0.4), mTMargin + (mThisRow * mRowH), False, False, False, 9, mRowH)
            ' GameStats(2) to GameStats(7) fill the H, R, ER, BB, SO and HR columns in header
            ' order.
            PrintTextR(e, Format$(iHigh.GameStats(2), ""), mLMargin + (mPrintWidth * 0.45), mTMargin + (mThisRow * mRowH), False, False, False, 9, mRowH)
            PrintTextR(e, Format$(iHigh.GameStats(3), ""), mLMargin + (mPrintWidth * 0.5), mTMargin + (mThisRow * mRowH), False, False, False, 9, mRowH)
            PrintTextR(e, Format$(iHigh.GameStats(4), ""), mLMargin + (mPrintWidth * 0.55), mTMargin + (mThisRow * mRowH), False, False, False, 9, mRowH)
            PrintTextR(e, Format$(iHigh.GameStats(5), ""), mLMargin + (mPrintWidth * 0.6), mTMargin + (mThisRow * mRowH), False, False, False, 9, mRowH)
            PrintTextR(e, Format$(iHigh.GameStats(6), ""), mLMargin + (mPrintWidth * 0.65), mTMargin + (mThisRow * mRowH), False, False, False, 9, mRowH)
            PrintTextR(e, Format$(iHigh.GameStats(7), ""), mLMargin + (mPrintWidth * 0.7), mTMargin + (mThisRow * mRowH), False, False, False, 9, mRowH)
            PrintText(e, fGetNameTShort(.Team(1 - xScore), False), mLMargin + (mPrintWidth * 0.72), mTMargin + (mThisRow * mRowH), False, False, False, 9, mRowH)
            PrintText(e, tstr, mLMargin + (mPrintWidth * 0.82), mTMargin + (mThisRow * mRowH), False, False, False, 9, mRowH)
            ' Only type 23 gets a footer row; its extra cursor step matches SnL = 2 in
            ' PrintPitchHighLights.
            If iHigh.type = 23 Then
                mThisRow += 1
                PrintText(e, fPrintHighlightFooter(iHigh), mLMargin, mTMargin + (mThisRow * mRowH), False, True, False, 9, mRowH)
            End If
        End With

    End Sub

    Sub PrintPlayerandGameF(ByRef e As PrintPageEventArgs, ByVal iHigh As c_HighlightsDB)
        Select Case iHigh.type
            ' Type 31 is a team row. The team, date, opponent and score sit in the first four
            ' columns, and the fielders are listed at 45% of the width.
            Case 31
                Dim xScore As Integer
                Dim [Continue] As Boolean
                Dim pstr As String

                With glScheduleDB(iHigh.Game)
                    'Get Game #, score, 
                    pstr = fGetMonthNameShort(.Month) & " " & fGetTH(.Day)
                    xScore = 0
                    Dim tstr As String = ""
                    If iHigh.Team = glScheduleDB(iHigh.Game).Team(1) Then
                        xScore = 1
                    End If
                    tstr = Format$(.Score(0, xScore), "") & "-" & Format$(.Score(0, 1 - xScore), "")

                    PrintText(e, fGetNameTShort(.Team(xScore), False), mLMargin, mTMargin + (mThisRow * mRowH), False, False, False, 9, mRowH)
                    PrintText(e, pstr, mLMargin + (mPrintWidth * 0.15), mTMargin + (mThisRow * mRowH), False, False, False, 9, mRowH)
                    PrintText(e, fGetNameTShort(.Team(1 - xScore), False), mLMargin + (mPrintWidth * 0.25), mTMargin + (mThisRow * mRowH), False, False, False, 9, mRowH)
                    PrintText(e, tstr, mLMargin + (mPrintWidth * 0.35), mTMargin + (mThisRow * mRowH), False, False, False, 9, mRowH)
                    pstr = ""
                    ' Builds a "-"-joined list from Pitchers(1..3), skipping zeros and any id
                    ' already seen earlier. Example: 12, 12, 30 prints two names. Each id is
                    ' looked up through glBattersDB before fGetFullName.
                    For I As Integer = 1 To 3
                        [Continue] = True
                        For J As Integer = 1 To I - 1
                            If iHigh.Pitchers(J) = iHigh.Pitchers(I) Then
                                [Continue] = False
                                Exit For
                            End If
                        Next
                        If [Continue] And iHigh.Pitchers(I) > 0 Then
                            If pstr <> "" Then
                                pstr &= "-"
                            End If
                            pstr &= fGetFullName(glBattersDB(iHigh.Pitchers(I)).UID)
                        End If
                    Next
                    PrintText(e, pstr, mLMargin + (mPrintWidth * 0.45), mTMargin + (mThisRow * mRowH), False, False, False, 9, mRowH)
                End With
            Case Else
                PrintText(e, fGetFullName(iHigh.UID), mLMargin, mTMargin + (mThisRow * mRowH), False, False, False, 9, mRowH)

                Dim xScore As Integer
                Dim pstr As String

                With glScheduleDB(iHigh.Game)
                    'Get Game #, score, 
                    pstr = fGetMonthNameShort(.Month) & " " & fGetTH(.Day)
                    xScore = 0
                    Dim tstr As String = ""
                    If iHigh.Team = glScheduleDB(iHigh.Game).Team(1) Then
                        xScore = 1
                    End If
                    tstr = Format$(.Score(0, xScore), "") & "-" & Format$(.Score(0, 1 - xScore), "")

                    PrintText(e, fGetNameTShort(.Team(xScore), False), mLMargin + (mPrintWidth * 0.15), mTMargin + (mThisRow * mRowH), False, False, False, 9, mRowH)
                    PrintText(e, pstr, mLMargin + (mPrintWidth * 0.25), mTMargin + (mThisRow * mRowH), False, False, False, 9, mRowH)
                    ' Types 35 and 36 print three stats (SB, CS, PB) and skip I = 4; the other
                    ' fielding types print four (PO, A, E, DP). The x positions are 0.4, 0.45, 0.5
                    ' and 0.55.
                    For I As Integer = 1 To 4
                        Select Case iHigh.type
                            Case 35, 36
                                If I < 4 Then
                                    PrintTextR(e, Format$(iHigh.GameStats(I), ""), mLMargin + (mPrintWidth * (0.4 + (0.05 * (I - 1)))), mTMargin + (mThisRow * mRowH), False, False, False, 9, mRowH)
                                End If
                            Case Else
                                PrintTextR(e, Format$(iHigh.GameStats(I), ""), mLMargin + (mPrintWidth * (0.4 + (0.05 * (I - 1)))), mTMargin + (mThisRow * mRowH), False, False, False, 9, mRowH)
                        End Select
                    Next
                    PrintText(e, fGetNameTShort(.Team(1 - xScore), False), mLMargin + (mPrintWidth * 0.57), mTMargin + (mThisRow * mRowH), False, False, False, 9, mRowH)
                    PrintText(e, tstr, mLMargin + (mPrintWidth * 0.67), mTMargin + (mThisRow * mRowH), False, False, False, 9, mRowH)
                End With
        End Select
    End Sub

    Sub PrintPlayerHitStreak(ByRef e As PrintPageEventArgs, ByVal iHigh As c_HighlightsDB)
        'BATTER: Player,TM,Dates,Hits
        PrintText(e, fGetFullName(iHigh.UID), mLMargin, mTMargin + (mThisRow * mRowH), False, False, False, 9, mRowH)
        Dim pstr As String

        ' Shows the record's team. When inn holds a different, positive team, both are joined as
        ' "Team-Team"; the records built in PrintBatHighLights copy Team into inn, so they show a
        ' single name.
        pstr = fGetSNameT(iHigh.Team, False)
        If iHigh.inn > 0 And iHigh.inn <> iHigh.Team Then
            pstr &= "-" & fGetSNameT(iHigh.inn, False)
        End If
        PrintText(e, pstr, mLMargin + (mPrintWidth * 0.15), mTMargin + (mThisRow * mRowH), False, False, False, 9, mRowH)
        ' Score(0) and Score(1) are used as schedule indexes for the start and end games. The end
        ' date is printed only when Score(1) is above 0.
        PrintText(e, fGetMonth(glScheduleDB(iHigh.Score(0)).Month) & " " & Format$(glScheduleDB(iHigh.Score(0)).Day, ""), mLMargin + (mPrintWidth * 0.25), mTMargin + (mThisRow * mRowH), False, False, False, 9, mRowH)
        If iHigh.Score(1) > 0 Then
            PrintText(e, fGetMonth(glScheduleDB(iHigh.Score(1)).Month) & " " & Format$(glScheduleDB(iHigh.Score(1)).Day, ""), mLMargin + (mPrintWidth * 0.35), mTMargin + (mThisRow * mRowH), False, False, False, 9, mRowH)
        End If
        ' Stat, the streak length, fills the Games column.
        PrintText(e, Format$(iHigh.Stat), mLMargin + (mPrintWidth * 0.45), mTMargin + (mThisRow * mRowH), False, False, False, 9, mRowH)
    End Sub

#End Region

End Module
