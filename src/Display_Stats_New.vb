' Builds the season statistics view by filling two WPF DataGrids, a main list and a footer totals
' row, plus a title label, from a report definition. GetStats supplies the column codes as a
' string of three-digit fields. GetReport supplies the header labels as a "*"-separated list and
' one format digit per code. Each entry of glSplitStats, taken in glSplitStatsSort order, becomes
' a row, and the first entry becomes the totals row. Each value is formatted to text, joined with
' ":" and parsed back into Single cells, while the chosen display format is kept per column for
' the grid bindings. FindVisualChild is a separate helper that searches a visual tree.
Imports System.Threading
Imports System.Globalization
Imports System.ComponentModel
Imports System.Windows
Imports System.Windows.Data
Imports System.Windows.Media
Imports System.Windows.Controls

Module Display_Stats_New

    Public Sub SetStatsDisplayNew() 'sets columns of a datagrid from a database of strings
        'auto sort and vertical labels would be nice but wpf does not support
        Thread.CurrentThread.CurrentCulture = CultureInfo.GetCultureInfo("en-US") 'en-US formats show decimal point
        Dim Count_Col As Integer = 0

        Dim w_Season As w_Season = glSeasonW
        w_Season = Nothing

        Dim strStats As String = ""
        Dim strTot As String = ""
        Dim strTotR As String = ""
        Dim strSort As String = ""
        Dim strStatsR As String = ""
        Dim strSortR As String = ""
        Dim intMax As Integer = 0
        ' The False/True flag selects the normal or the real set; strStats gets the "*"-separated
        ' header labels and strSort gets one format digit per stat code, read by position.
        GetReport(strStats, strSort, False, 0)
        GetReport(strStatsR, strSortR, True, 0)
        ' strTot is a run of three-character column codes, for example "005022" for codes 5 and
        ' 22; strTotR holds the codes for the second, real row.
        GetStats(strTot, False, False, 0)
        GetStats(strTotR, True, False, 0)
        Dim strArr() As String = Split(strStats, "*")
        Dim strArrR() As String = Split(strStatsR, "*")

        Dim dt As New DataTable("Stats")
        Dim dtTotal As New System.Data.DataTable("StatsTotals")
        ' intMax is the highest code with a normal header; codes above it are drawn as real-stat
        ' columns with no header text and italic cells.
        Dim BGroup As String = "Team"
        If Not glRep.Team Then
            Select Case glRep.Report
                Case 1 : BGroup = "Batters" : intMax = 50
                Case 2 : BGroup = "Pitchers" : intMax = 50
                Case 3 : BGroup = "Fielders" : intMax = 50
            End Select
        Else 'team stats
            Select Case glRep.Report
                Case 1 : intMax = 50
                Case 2 : intMax = 50
                Case 3 : intMax = 50
            End Select
        End If

        Dim dc As DataColumn
        ' Column 0 keeps the default string type for the row name; one Single column follows for
        ' each three-character code, so "005022" gives 1 + 2 = 3 columns.
        dt.Columns.Add(New DataColumn())
        dtTotal.Columns.Add(New DataColumn())
        Dim lenStats As Integer = Len(strTot) / 3
        For i As Integer = 1 To lenStats
            Dim sCode As Double = Val(Mid(strTot, 1 + (i - 1) * 3, 3)) 'DB column number
            dc = New DataColumn()
            dc.DataType = GetType(System.Single)
            dt.Columns.Add(dc)
            dc = New DataColumn()
            dc.DataType = GetType(System.Single)
            dtTotal.Columns.Add(dc)
        Next
        Count_Col = dt.Columns.Count
        ' Sized Count_Col + 1; index 0 stays Nothing for the name column, and index i holds the
        ' display format of data column i.
        Dim strFormatArr(Count_Col) As String 'string list for formatting as numbers
        For lTeam = 0 To glSplitStats.Count - 1 'go through teams
            Dim lLim As Integer = 1
            ' With real stats on, each entry yields a second row built from strTotR and strSortR;
            ' that row starts with no name text.
            If glRep.Real Then lLim = 2
            For lReal = 1 To lLim
                Dim strRow As String = ""
                Dim cS As c_Stats1_COL = glSplitStats.Item(glSplitStatsSort(lTeam))
                ' total for counting
                'also here for totals fields
                Dim ss As String = ""
                If lReal = 1 Then
                    ' The first entry in sort order is the totals row; it goes to the footer table
                    ' instead of the main list.
                    If lTeam = 0 Then 'first row total
                        ss = "Totals"
                    Else
                        If glRep.Team Then
                            ss += fGetNameT(cS.Data(1), False)
                        Else
                            ' Player rows read "surname, name, " and then the short names of the
                            ' teams found in Data(36) to Data(40), with a hyphen before any slot
                            ' after the first, for example "A-B".
                            ss += Trim(glUIDDB(cS.Data(1)).sName) & ", " & Trim(glUIDDB(cS.Data(1)).cName) & ", "
                            For i4 As Integer = 36 To 40 'add team
                                If cS.Data(i4) > 0 Then
                                    If i4 > 36 Then ss += "-"
                                    ss += fGetNameTShort(cS.Data(i4), False)
                                End If
                            Next
                        End If
                    End If
                    strRow = ss
                End If
                Dim strLoop As String = strTot
                Dim strLoopR As String = strSort
                If lReal = 2 Then
                    If lTeam = 0 Then lTeam = 0 'already did first row
                    strLoop = strTotR
                    strLoopR = strSortR
                End If
                Dim lenStats2 As Integer = Len(strLoop) / 3
                For i1 As Integer = 1 To lenStats2 'go through stats
                    Dim sCode As Double = Val(Mid(strLoop, 1 + (i1 - 1) * 3, 3)) 'DB column number
                    ss = ""
                    'special name handling
                    If sCode = 13 And glUIDDB(cS.Data(1)).sName = "White" Then sCode = 13
                    If sCode > 0 Then
                        Dim [type] As Integer = 0
                        ' Codes above 50 read the format digit from position sCode - 50, so for
                        ' example code 72 uses the same digit as code 22.
                        If sCode > 50 Then
                            [type] = Val(Mid(strLoopR, sCode - 50, 1))
                        Else
                            [type] = Val(Mid(strLoopR, sCode, 1))
                        End If
                        ' The digit picks the display: 0 whole, 1 to 3 decimal places, 4 a ratio
                        ' shown as a percent, 5 outs shown as innings, 6 a value divided by three.
                        ' The column format is stored only on the first pass.
                        Select Case [type]
                            Case 0 'no conversion
                                ss = Format(cS.Data(sCode), "")
                                If lReal = 1 Then strFormatArr(i1) = "######0"
                            Case 1
                                If fGerman() Then
                                    ss = Format(Math.Round(cS.Data(sCode) * 10, 0) / 10, "")
                                Else
                                    ss = Format(cS.Data(sCode), "###0.0")
                                    If lReal = 1 Then strFormatArr(i1) = "###0.0"
                                End If
                            Case 2
                                If fGerman() Then
                                    ss = Format(Math.Round(cS.Data(sCode) * 100, 0) / 100, "")
                                Else
                                    ss = Format(cS.Data(sCode), "###0.00")
                                    If lReal = 1 Then strFormatArr(i1) = "###0.00"
                                End If
                            Case 3
                                If fGerman() Then
                                    ss = Format(Math.Round(cS.Data(sCode) * 1000, 0) / 1000, "")
                                Else
                                    ' This format drops the leading zero, so 0.305 shows as
                                    ' ".305".
                                    ss = Format(cS.Data(sCode), "####.000")
                                    If lReal = 1 Then strFormatArr(i1) = "####.000"
                                End If
                            Case 4
                                If fGerman() Then
                                    ss = Format(cS.Data(sCode) * 100, "###0,0")
                                    ss = Format(Math.Round(cS.Data(sCode) * 1000) / 10, "")
                                Else
                                    ' Ratio to percent with one decimal, for example 0.3456
                                    ' becomes "34.6".
                                    ss = Format(cS.Data(sCode) * 100, "###0.0")
                                    If lReal = 1 Then strFormatArr(i1) = "###0.0"
                                End If
                            Case 5
                                If fGerman() Then
                                    Dim s As Single = Int(Math.Floor(cS.Data(sCode) / 3))
                                    s += (cS.Data(sCode) - s * 3) / 10
                                    ss = Format(Math.Round(cS.Data(sCode) * 10, 0) / 10, "")
                                Else
                                    ' Converts outs to innings notation, with whole innings before
                                    ' the point and leftover outs after it: 20 outs gives 6 +
                                    ' 2/10, shown as "6.2".
                                    Dim s As Single = Int(Math.Floor(cS.Data(sCode) / 3))
                                    s += (cS.Data(sCode) - s * 3) / 10
                                    If lReal = 1 Then strFormatArr(i1) = "###0.0"
                                    ss = Format(s, "###0.0")
                                End If
                            Case 6
                                If lReal = 1 Then strFormatArr(i1) = "###0"
                                ' Divides by three and rounds to a whole number, for example 20
                                ' gives "7".
                                ss = Format(cS.Data(sCode) / 3, "###0")
                        End Select
                    End If
                    ' Values are joined with ":" after the name, so field i of the split row lines
                    ' up with table column i.
                    strRow += ":" & ss
                Next 'go through stats
                If lTeam = 0 Then
                    Dim drNew As DataRow = dtTotal.NewRow
                    Dim strArr1() As String = Split(strRow, ":")
                    For i2 As Integer = 0 To UBound(strArr1)
                        ' Val turns the formatted text back into a number for the Single column;
                        ' the stored format then restores the decimals for display.
                        If i2 > 0 Then drNew(i2) = Val(strArr1(i2)) Else drNew(i2) = strArr1(i2) 'first col is name
                    Next
                    dtTotal.Rows.Add(drNew)
                Else
                    Dim drNew As DataRow = dt.NewRow
                    Dim strArr1() As String = Split(strRow, ":")
                    For i2 As Integer = 0 To UBound(strArr1)
                        If i2 > 0 Then drNew(i2) = Val(strArr1(i2)) Else drNew(i2) = strArr1(i2) 'first col is name
                    Next
                    dt.Rows.Add(drNew)
                End If
                cS = Nothing
            Next
        Next 'go through teams
        'display Data
        Dim myDataGrid As DataGrid = glSeasonW.dg_Stats
        ' TeamMenu 3 sends the output to the alternate pair of grids, both for the list here and
        ' for the footer below.
        If glData.TeamMenu = 3 Then myDataGrid = glSeasonW.dg_Stats_t
        If glRep.Real Then
        End If
        With myDataGrid
            .Columns.Clear()
            .SnapsToDevicePixels = True
            ' ColSort keeps each grid column's stat code, with 0 for the name column, so later
            ' code can map a clicked column back to its code.
            ReDim glData.ColSort(Count_Col)
            For i As Integer = 0 To Count_Col - 1 'Setup Headings
                Dim Code As Integer = 0
                If i = 0 Then
                    Code = 0
                Else
                    Code = Val(Mid(strTot, 1 + (i - 1) * 3, 3))
                    glData.ColSort(i) = Code
                End If
                Dim col As New DataGridTextColumn()
                If Code < 1 Or Code > intMax Then
                    col.Header = ""
                Else
                    ' Codes 1 to intMax take their header from GetReport's label list by position,
                    ' so code 5 uses strArr(4).
                    col.Header = strArr(Code - 1)
                End If
                Dim b As New Binding(dt.Columns.Item(i).ColumnName) 'index of data and column match
                col.Binding = b
                If i = 0 Then
                    col.Width = glSeasonW.ActualWidth / 10
                Else
                    ' Stat columns are sized to fit "888888.0" at the grid font, and the footer
                    ' uses the same widths so its totals line up under these columns.
                    col.Width = GetFontWidth(GetFontSize(11, False), "888888.0")
                    If Code > intMax Then
                        col.FontStyle = FontStyles.Italic
                        col.CellStyle = .FindResource("RightCellStyleReal")
                    Else
                        col.CellStyle = .FindResource("RightCellStyle")
                    End If
                    If Code = glRep.Sort Then col.FontWeight = FontWeights.Bold
                End If
                ' SortDirection only sets the header's sort arrow; for the pitcher report, codes
                ' 22, 23, 74 and 75 show descending.
                col.SortDirection = ComponentModel.ListSortDirection.Ascending
                If glRep.Report = 2 Then
                    'set default sort - reverse if ERA, BA AVG
                    Select Case Code
                        Case 22, 23, 74, 75
                            col.SortDirection = ComponentModel.ListSortDirection.Descending
                    End Select
                End If
                col.Binding.StringFormat = strFormatArr(i)
                .Columns.Add(col)
                .CellStyle = .FindResource("CellStyle")
            Next
            ' An extra blank column of half a stat width is added after the stat columns, and the
            ' footer adds the same column.
            Dim col2 As New DataGridTextColumn()
            col2.Width = GetFontWidth(GetFontSize(11, False), "888888.0") / 2
            .Columns.Add(col2)
            .DataContext = dt
            'end total columnns
            If glRep.Real Then
                .Style = .FindResource("DefaultDataGridR")
                .RowStyle = myDataGrid.FindResource("RealRow")
            Else
                .RowStyle = myDataGrid.FindResource("UnRealRow")
                .Style = .FindResource("DefaultDataGrid")
            End If

            .HorizontalScrollBarVisibility = Controls.ScrollBarVisibility.Hidden
            .FontSize = GetFontSize(11, False)
            .HeadersVisibility = DataGridHeadersVisibility.Column
            ' Row height scales with the window, and the grid is capped at 31 rows before it
            ' scrolls.
            .RowHeight = glSeasonW.ActualHeight / 40
            .MaxHeight = .RowHeight * 31
            .Visibility = Visibility.Visible
        End With
        'Stats Total Box
        myDataGrid = glSeasonW.dg_StatsFooter
        If glData.TeamMenu = 3 Then myDataGrid = glSeasonW.dg_StatsFooter_t
        With myDataGrid
            .Columns.Clear()
            For i As Integer = 0 To Count_Col - 1 'Setup Headings
                Dim Code As Integer = 0
                If i = 0 Then
                    Code = 0
                Else
                    Code = Val(Mid(strTot, 1 + (i - 1) * 3, 3))
                    ' Writes the same codes into ColSort again, so the footer and the main grid
                    ' agree on column order.
                    glData.ColSort(i) = Code
                End If
                Dim col As New DataGridTextColumn()
                Dim b As New Binding(dt.Columns.Item(i).ColumnName) 'index of data and column match
                col.Binding = b
                If i = 0 Then
                    .CellStyle = .FindResource("CellStyle")
                    col.Width = glSeasonW.ActualWidth / 10
                Else
                    col.Width = GetFontWidth(GetFontSize(11, False), "888888.0")
                    col.Binding.StringFormat = strFormatArr(i)
                    If Code > intMax Then
                        col.FontStyle = FontStyles.Italic
                        col.CellStyle = .FindResource("RightCellStyleReal")
                    Else
                        col.CellStyle = .FindResource("RightCellStyleBold")
                    End If
                End If
                col.SortDirection = ComponentModel.ListSortDirection.Ascending
                .Columns.Add(col)
            Next
            Dim col2 As New DataGridTextColumn()
            col2.Width = GetFontWidth(GetFontSize(11, False), "888888.0") / 2
            .Columns.Add(col2)
            ' The footer binds to the totals table, hides its headers and uses bold text, so it
            ' reads as a summary line under the list.
            .DataContext = dtTotal
            'end total columnns
            If glRep.Real Then
                .AlternatingRowBackground = System.Windows.Media.Brushes.Transparent
                .Style = .FindResource("DefaultDataGridR")
                myDataGrid.RowStyle = myDataGrid.FindResource("RealRow")
            Else
                .Style = .FindResource("DefaultDataGrid")
                myDataGrid.RowStyle = myDataGrid.FindResource("UnRealRow")
            End If
            .FontSize = GetFontSize(11, False)
            .FontWeight = FontWeights.Bold
            .HeadersVisibility = Controls.DataGridHeadersVisibility.None
            .Visibility = Visibility.Visible
        End With
        'Headers on top of datagrid 
        With glSeasonW.lblStatsName
            .FontSize = GetFontSize(16, False)
            .Content = fGetReportHeader()
        End With

    End Sub
    ''' <summary>
    ''' Returns False, so every caller in this module takes its non-German formatting path.
    ''' </summary>
    Public Function fGerman() As Boolean
        'set here for the sheet world cup sheet
        Return False
    End Function
    ''' <summary>
    ''' Depth-first, pre-order search: each child is tested before its own descendants, so the first
    ''' match in tree order is returned; a null start or no match returns Nothing.
    ''' </summary>
    Public Function FindVisualChild(Of T As DependencyObject)(ByVal depObj As DependencyObject) As T
        If depObj IsNot Nothing Then
            For i As Integer = 0 To VisualTreeHelper.GetChildrenCount(depObj) - 1
                Dim child As DependencyObject = VisualTreeHelper.GetChild(depObj, i)
                If child IsNot Nothing AndAlso TypeOf child Is T Then
                    Return CType(child, T)
                End If
                Dim childOfChild = FindVisualChild(Of T)(child)
                If childOfChild IsNot Nothing Then
                    Return childOfChild
                End If
            Next
        End If
        Return Nothing
    End Function

End Module
