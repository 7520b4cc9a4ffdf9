' Builds one manager's career page for the encyclopedia HTML output, in a managers folder under
' the encyclopedia's directory, or under its playoffs directory. ShowEncHTMLCareerManagerDetail
' copies a franchise logo and a manager picture into the assets folder and opens the shared
' glWebFS/glWebSR pair. It then writes the header boxes and calls ShowEncManagerHTMLSummary for
' the year-by-year table, before closing and clearing both globals. The summary writes its header
' row through AddEncManagerHTMLHeaderDetail and each data row through AddEncManagerHTMLStatLine,
' and all of them write to glWebSR, so they work only while the detail routine has the stream
' open. The glEncStatsM records listed in the manager's YearStat are picked out by their zero
' fields: Team and Year both set for a team season, Team 0 for a season total, Year 0 with a
' Franchise for a franchise total, and Year, Team and Franchise all 0 for the career total.
Imports System.IO

Module Enc_HTML_Manager_Detail
    ''' <summary>
    ''' sWhich is a glEncManager index, and it is also stored in glEncData.PlayerID, which the loops
    ''' below and the summary routine read instead of the parameter.
    ''' </summary>
    Sub ShowEncHTMLCareerManagerDetail(sWhich As Integer)
        Dim sEncName As String = LCase(Trim(glData.Encname))
        If glEncyclopedia.Playoff = True Then
            ' Playoff pages go to a separate folder tree, so a manager's regular-season and
            ' playoff pages can share a file name.
            sEncName = sEncName & "_playoffs"
        End If
        CheckENCHTML(sEncName)
        Dim sPath As String = glUserPath & "ENCHTML\" & sEncName & "\managers\"
        Dim sPathAsset As String = glUserPath & "ENCHTML\" & sEncName & "\assets\"
        glEncData.PlayerID = sWhich
        ' Element 0 is a glEncFranchise index, used both for the logo and to pick the
        ' picture.
        Dim sBestFranchiseM As String() = Split(fGetBestFranchiseM(glEncData.PlayerID), ":")
        With glEncManager(sWhich)
            ' The logo path is cut down to its name relative to pictures\logos, so the same name
            ' serves as the copy target in assets and as the img src; if no logo is found, sLogo
            ' stays empty and the right-hand image gets an empty file name.
            Dim sLogo As String = fGetFranchiseLogo(glEncFranchise(Val(sBestFranchiseM(0))).LogoTeam, 0)
            If sLogo <> "" Then
                sLogo = Replace(sLogo, glUserPath & "pictures\logos\", "")
                FileCopy(glUserPath & "pictures\logos\" & sLogo, sPathAsset & sLogo)
            End If
            ' This call is given the folder built from the trimmed encyclopedia name, without the
            ' lowercasing or the _playoffs suffix used for sPath.
            SaveEncAssets(glUserPath & "ENCHTML\" & Trim(glData.Encname))
            ' Start the HTML
            OpenWebFile(glWebFS, sPath & .sName & "_" & .cName & ".htm")
            ' Every helper called from here to the close writes through glWebSR, so this one
            ' writer carries the whole page.
            glWebSR = New StreamWriter(glWebFS)
            LoadEncHTMLHeader(False)
            Column_Header_Box("wrapper", "", glWebSR)
            Column_Header_Box("franchiseheader", "", glWebSR)
            Dim sLastTeam As String = ""
            Dim iIndex As Integer = 0
            Dim sLastImage As String = ""
            Dim iIndexE As Integer = 0
            Dim i As Integer
            ' Finds the career-total record, the one with Year, Team and Franchise all 0, for the
            ' Record line; if there is none, iIndexE stays 0 and glEncStatsM(0) is used.
            For i = 0 To glEncManager(glEncData.PlayerID).YearStat.Count - 1
                With glEncStatsM(glEncManager(glEncData.PlayerID).YearStat(i))
                    If .Year = 0 And .Team = 0 And .Franchise = 0 Then
                        iIndexE = glEncManager(glEncData.PlayerID).YearStat(i)
                        Exit For
                    End If
                End With
            Next
            ' The picture comes from the first season, in stored order, whose team belongs to
            ' the franchise in element 0 of the best franchise.
            For i = 0 To .YearStat.Count - 1
                With glEncStatsM(.YearStat(i))
                    ' Year > 0 skips the Year 0 total records before glEncTeams is indexed by
                    ' Team.
                    If .Year > 0 Then
                        If glEncTeams(.Team).Franchise = Val(sBestFranchiseM(0)) Then
                            sLastTeam = glEncTeams(.Team).sName
                            ' The returned picture path is relative to pictures\managers, because
                            ' the copy below prefixes that folder.
                            sLastImage = fGetManagerPicture(glEncManager(glEncData.PlayerID).UID, sLastTeam)
                            Exit For
                        End If
                    End If
                End With
            Next
            ' Write out the Code to create the HTML
            Dim sLogoBest As String
            If sLastImage <> "" Then
                ' Only the last backslash part becomes the asset name, for example "a\b.jpg" gives
                ' "b.jpg", so pictures in subfolders are stored flat in assets.
                Dim sLast As String() = Split(sLastImage, "\")
                sLogoBest = sLast(UBound(sLast))
                FileCopy(glUserPath & "pictures\managers\" & sLastImage, sPathAsset & sLogoBest)
            End If

            Column_Header_Box("franchiselogo", "", glWebSR)
            ' The manager picture is shown on the left at a fixed 120 by 90.
            glWebSR.WriteLine("<img align=center src=" & Chr(34) & "../assets/" & sLogoBest & Chr(34) & "height= " & Chr(34) & "120" & Chr(34) & " width=" & Chr(34) & "90" & Chr(34) & " />")
            Div_Footer_Box(glWebSR)

            Column_Header_Box("franchisetitle", "", glWebSR)
            Dim sData As String = ""
            With glEncManager(glEncData.PlayerID)
                sData = Trim(.cName)
                sData = sData & " " & .sName
                glWebSR.WriteLine("<p " & fClassName("header_stats") & ">" & sData & "</p>")
                sData = ""
                ' For example, Years 3 with StartY 5 and EndYear 7 gives " Seasons: 3 (5 to 7)",
                ' while a career that starts and ends in the same year shows only "(5)".
                sData = " Seasons: " & .Years & " (" & .StartY
                If .StartY <> .EndYear Then
                    sData = sData & " to " & .EndYear
                End If
                sData = sData & ")"
            End With
            glWebSR.WriteLine("<p" & fClassName("jc") & ">" & sData & "</p>")
            With glEncStatsM(iIndexE)
                ' ReplayStats 1, 2 and 3 fill the W-L record and percentage, where "#.000" turns
                ' 0.6 into ".600"; items 12 and 13 fill the Championships and Div Wins counts.
                sData = " Record: " & .ReplayStats(1) & "-" & .ReplayStats(2) & ",  " & Format(.ReplayStats(3), "#.000") & " W-L%"
                sData = sData & ", " & .ReplayStats(12) & " Championships, " & .ReplayStats(13) & " Div Wins"
                glWebSR.WriteLine("<p" & fClassName("jc") & " >" & sData & "</p>")
            End With
            Div_Footer_Box(glWebSR)

            Column_Header_Box("franchiselogor", "", glWebSR)
            ' The franchise logo copied at the start goes on the right, matching the picture on
            ' the left.
            glWebSR.WriteLine("<img align=center src=" & Chr(34) & "../assets/" & sLogo & Chr(34) & "height= " & Chr(34) & "120" & Chr(34) & " width=" & Chr(34) & "90" & Chr(34) & " />")
            Div_Footer_Box(glWebSR)
            ' The second footer closes the franchiseheader box that was opened before the season
            ' loops.
            Div_Footer_Box(glWebSR)

            glWebSR.WriteLine("&nbsp;")
            glWebSR.WriteLine("&nbsp;")
            ' Create the record by Season table
            ShowEncManagerHTMLSummary()

            ' Close the web page
            Web_Close_PBP(glWebSR)
            ' The writer is closed before the stream it wraps, and both globals are then cleared,
            ' so the next page must open a new pair.
            glWebSR.Close()
            glWebFS.Close()
            glWebSR = Nothing
            glWebFS = Nothing
        End With
    End Sub
    ''' <summary>
    ''' Writes the year-by-year table in this order: one row per team season sorted by year, an
    ''' italic Total row after the last team of a year with several teams, bold franchise rows, a
    ''' CAREER row, and an optional REAL row.
    ''' </summary>
    Sub ShowEncManagerHTMLSummary()
        Column_Header_Box("franchiseheaderrow", "", glWebSR)
        glWebSR.WriteLine("<p" & fClassName("jc") & " >RECORD YEAR-BY-YEAR" & UCase(fGetRP) & "</p>")
        Div_Footer_Box(glWebSR)
        Column_Header_Box("stattable", "", glWebSR)
        glWebSR.Write("<table padding=5px " & fClassName("hot_new") & " width=" & Chr(34) & "100%" & Chr(34) & " border=" & Chr(34) & "0" & Chr(34) & " cellspacing=" & Chr(34) & "2" & Chr(34) & ">" & vbCr)
        glWebSR.Write("<thead>" & vbCr)
        glWebSR.Write("</thead>" & vbCr)
        glWebSR.Write("<tbody>" & vbCr)
        AddEncManagerHTMLHeaderDetail()
        ' iSortYears holds positions in the manager's YearStat list, not glEncStatsM indexes;
        ' element 0 is a placeholder, so real entries run from 1 to UBound, and a UBound of 0
        ' means there are no team seasons.
        Dim iSortYears() As Integer = {0}
        Dim bSorted As Boolean
        Dim iCount As Integer
        ' Add years from Managers file which are actual seasons
        Dim k As Integer
        For k = 0 To glEncManager(glEncData.PlayerID).YearStat.Count - 1
            With glEncStatsM(glEncManager(glEncData.PlayerID).YearStat(k))
                ' Only records with both a team and a year become table rows; the season,
                ' franchise and career totals are found later by their zero fields.
                If .Team > 0 And .Year > 0 Then
                    ReDim Preserve iSortYears(UBound(iSortYears) + 1)
                    iSortYears(UBound(iSortYears)) = k
                End If
            End With
        Next
        ' Sort the years so we will be able to display the manager's career chronologically
        Do
            ' A bubble sort on Year over entries 1 to UBound, repeated until a pass makes no swap;
            ' only a strictly greater year swaps, so equal years keep their stored order, for
            ' example 5,3,3 becomes 3,5,3, then 3,3,5, and the next pass stops.
            bSorted = True
            For iCount = 1 To UBound(iSortYears) - 1
                ' Sort Actual seasons
                If glEncStatsM(glEncManager(glEncData.PlayerID).YearStat(iSortYears(iCount))).Year > glEncStatsM(glEncManager(glEncData.PlayerID).YearStat(iSortYears(iCount + 1))).Year Then
                    bSorted = False
                    Dim iTemp As Integer = iSortYears(iCount)
                    iSortYears(iCount) = iSortYears(iCount + 1)
                    iSortYears(iCount + 1) = iTemp
                End If
            Next
        Loop While bSorted = False
        ' Show actual seasons (many actual seasons will be two or more records if he has managed multiple teams)
        Dim iFranchiseYears As Integer = 0
        Dim y As Integer
        For y = 1 To UBound(iSortYears)
            With glEncStatsM(glEncManager(glEncData.PlayerID).YearStat(iSortYears(y)))
                ' For sorted years 5,6,6, the year cells read "5", "6" and blank, because the
                ' second 6 matches its predecessor and becomes -1.
                Dim iYear As Integer = .Year
                ' If this record has the same year as the last, set iYear to -1
                If y > 1 Then
                    ' We know .year will never be 0, so these will never match in the first loop
                    If glEncStatsM(glEncManager(glEncData.PlayerID).YearStat(iSortYears(y - 1))).Year = iYear Then
                        ' A repeated year is passed as -1, which the stat line shows as a
                        ' blank; only 0 is turned into TOTAL.
                        iYear = -1
                    End If
                End If
                AddEncManagerHTMLStatLine(glEncTeams(.Team).Name, iYear, glSeasonW.g_EncManagerDetail.RowDefinitions.Count - 1, .ReplayStats)

                ' If this is the last record for the season, show the seasons stats as a record
                Dim bStatsThisSeason As Boolean = False
                Dim iYearCheck As Integer = .Year
                ' A total follows only the last entry of a run of equal years: for sorted years
                ' 4,5,5,6, it comes after the third entry, whose predecessor is 5 and whose
                ' successor is 6; entry 1 never gets one.
                If UBound(iSortYears) > 1 And y <> 1 Then
                    If y = UBound(iSortYears) Then
                        'Last Line(not first)
                        'If the previous line is the same year then add a total
                        If glEncStatsM(glEncManager(glEncData.PlayerID).YearStat(iSortYears(y - 1))).Year = iYearCheck Then
                            bStatsThisSeason = True
                        End If
                    Else
                        'If the previous line is the same year and the next line is not, add a subtotal
                        If glEncStatsM(glEncManager(glEncData.PlayerID).YearStat(iSortYears(y - 1))).Year = iYearCheck And glEncStatsM(glEncManager(glEncData.PlayerID).YearStat(iSortYears(y + 1))).Year <> iYearCheck Then
                            bStatsThisSeason = True
                        End If
                    End If
                End If
                If bStatsThisSeason Then
                    ' Add net line for this season
                    For i As Integer = 0 To glEncManager(glEncData.PlayerID).YearStat.Count - 1
                        With glEncStatsM(glEncManager(glEncData.PlayerID).YearStat(i))
                            If .Year = iYearCheck And .Team = 0 Then
                                AddEncManagerHTMLStatLine("Total", -1, glSeasonW.g_EncManagerDetail.RowDefinitions.Count - 1, .ReplayStats, False, True)
                            End If
                        End With
                    Next
                End If
            End With
        Next
        ' If there is only one entry, we probably got drafted or moved to a single team, so don't show so many totals
        If UBound(iSortYears) > 1 Then
            ' Find All Franchises
            iFranchiseYears = 0
            ' bFranchise marks franchises already written, so each franchise gets one total row
            ' however many seasons the manager had there; it is indexed by
            ' glEncTeams(.Team).Franchise, so franchise numbers must be below
            ' glEncFranchise.Count.
            Dim bFranchise(glEncFranchise.Count - 1) As Boolean
            Dim j As Integer
            For k = 0 To glEncManager(glEncData.PlayerID).YearStat.Count - 1
                With glEncStatsM(glEncManager(glEncData.PlayerID).YearStat(k))
                    ' Franchise rows follow the stored YearStat order of each franchise's first
                    ' season, not the sorted year order.
                    If .Team > 0 And .Year > 0 And bFranchise(glEncTeams(.Team).Franchise) = False Then
                        bFranchise(glEncTeams(.Team).Franchise) = True
                        ' Find the franchise totals in the Manager stats
                        For j = 0 To glEncManager(glEncData.PlayerID).YearStat.Count - 1
                            With glEncStatsM(glEncManager(glEncData.PlayerID).YearStat(j))
                                If .Franchise = glEncTeams(glEncStatsM(glEncManager(glEncData.PlayerID).YearStat(k)).Team).Franchise And .Year = 0 Then
                                    ' Add a line for the Franchise
                                    AddEncManagerHTMLStatLine(glEncFranchise(.Franchise).Name, .Year, glSeasonW.g_EncManagerDetail.RowDefinitions.Count - 1, .ReplayStats, True)
                                    iFranchiseYears += 1
                                End If
                            End With
                        Next
                    End If
                End With
            Next
            ' If there is only one entry, we probably got drafted or moved to a single team, so don't show so many totals
            If iFranchiseYears > 1 Then
                ' Add Career Totals
                For i As Integer = 0 To glEncManager(glEncData.PlayerID).YearStat.Count - 1
                    With glEncStatsM(glEncManager(glEncData.PlayerID).YearStat(i))
                        ' The CAREER row appears only when more than one franchise row was
                        ' written, and Exit For keeps it to the first career record found; a
                        ' manager with several seasons at one franchise gets that franchise's
                        ' total but no CAREER row.
                        If .Year = 0 And .Franchise = 0 And .Team = 0 Then
                            AddEncManagerHTMLStatLine("CAREER", 0, glSeasonW.g_EncManagerDetail.RowDefinitions.Count - 1, .ReplayStats, True)
                            Exit For
                        End If
                    End With
                Next
            End If
        End If
        ' The REAL row is written only for the regular-season book with real stats enabled, and it
        ' reads RealStats from the career-total record.
        If glEncyclopedia.Playoff = False And glEncyclopedia.NoRealStats = False Then
            glWebSR.Write("<tr " & fClassName("borderbottom") & ">")
            glWebSR.Write("<td align=center><i>REAL</i></td>" & vbCr)
            glWebSR.Write("<td align=left></td>" & vbCr)
            For i As Integer = 0 To glEncManager(glEncData.PlayerID).YearStat.Count - 1
                With glEncStatsM(glEncManager(glEncData.PlayerID).YearStat(i))
                    If .Year = 0 And .Franchise = 0 And .Team = 0 Then
                        Dim x As Integer
                        For x = 0 To 5
                            ' The string is read in two-character pairs, so x from 0 to 5 picks
                            ' columns 0, 1, 2, 3, 4 and 7; for example, x = 5 reads characters 11
                            ' and 12, "07".
                            Dim iCol As Integer = Val(Mid("000102030407080910111213", 1 + x * 2, 2))
                            Dim sData As String = Format(.RealStats(iCol), "")
                            Select Case x
                                Case 3, 9
                                    sData = Format(.RealStats(iCol), "##.000")
                                Case 5
                                    sData = Format(.RealStats(iCol), "##.0")
                                Case Else
                                    sData = Format(.RealStats(iCol), "###0")
                            End Select
                            glWebSR.Write("<td align=right><i>" & sData & "</i></td>" & vbCr)
                        Next
                        ' The five blank cells and the RealStats(13) cell bring this row to 14
                        ' cells, the same as the header row.
                        glWebSR.Write("<td align=left></td>" & vbCr)
                        glWebSR.Write("<td align=left></td>" & vbCr)
                        glWebSR.Write("<td align=left></td>" & vbCr)
                        glWebSR.Write("<td align=left></td>" & vbCr)
                        glWebSR.Write("<td align=left></td>" & vbCr)
                        glWebSR.Write("<td align=right><i>" & Format(.RealStats(13), "") & "</i></td>" & vbCr)
                        glWebSR.Write("</tr>")
                        Exit For
                    End If
                End With
            Next
            ' Leave record by season table
        End If
        ' Closes the table and then the stattable box; the franchiseheaderrow box was closed
        ' before the table began.
        glWebSR.Write("</tbody>" & vbCr)
        glWebSR.Write("</table>" & vbCr)
        Div_Footer_Box(glWebSR)
    End Sub
    ''' <summary>
    ''' Writes a 14-cell header: Year, Team and the twelve titles in sTitle; widths are fractions of
    ''' 28 units, so one unit formats as "3.6" percent and Team's three units as "10.7".
    ''' </summary>
    Sub AddEncManagerHTMLHeaderDetail()
        Dim sTitle() As String = Split("G*W*L*W/L%*G>500*FIN*POG*POW*POL*POW-L%*CHAMP*PENN", "*")
        glWebSR.Write("<tr" & fClassName("boxhead") & ">")
        glWebSR.Write("<td align=center width=" & Chr(34) & Format(100 / 28 * 1, "###.0") & "%" & Chr(34) & "><strong>Year</strong></td>" & vbCr)
        glWebSR.Write("<td align=left width=" & Chr(34) & Format(100 / 28 * 3, "###.0") & "%" & Chr(34) & "><strong>Team</strong></td>" & vbCr)
        Dim i As Integer
        For i = 0 To UBound(sTitle)
            glWebSR.Write("<td align=right width=" & Chr(34) & Format(100 / 28 * 1, "###.0") & "%" & Chr(34) & "><strong>" & sTitle(i) & "</strong></td>" & vbCr)
        Next
        glWebSR.Write("</tr>")
    End Sub
    ''' <summary>
    ''' Writes one table row; iYears -1 shows a blank year cell and 0 shows TOTAL with the
    ''' borderbottom3 class, and when both bBold and bItalic are set, bold is used; Stats is read up
    ''' to index 13.
    ''' </summary>
    Sub AddEncManagerHTMLStatLine(Name As String, iYears As Integer, iRow As Integer, Stats() As Single, Optional bBold As Boolean = False, Optional bItalic As Boolean = False)
        Dim sDB As String = ""
        If bBold = True Then sDB = "B"
        If bItalic = True Then sDB = sDB & "I"
        Dim sYear As String = iYears
        If iYears = -1 Then sYear = ""
        If iYears = 0 Then
            sYear = "TOTAL"
            glWebSR.Write("<tr " & fClassName("borderbottom3") & ">")
        Else
            glWebSR.Write("<tr " & fClassName("borderbottom") & ">")
        End If
        If bBold = True Then
            glWebSR.Write("<td align=center><strong>" & sYear & "</strong></td>" & vbCr)
            glWebSR.Write("<td align=left><strong>" & Name & "</strong></td>" & vbCr)
        ElseIf bItalic = True Then
            glWebSR.Write("<td align=center><i>" & sYear & "</i></td>" & vbCr)
            glWebSR.Write("<td align=left><i>" & Name & "</i></td>" & vbCr)
        Else
            glWebSR.Write("<td align=center>" & sYear & "</td>" & vbCr)
            glWebSR.Write("<td align=left>" & Name & "</td>" & vbCr)
        End If
        Dim i As Integer
        For i = 0 To 11
            ' i from 0 to 11 reads the string in pairs and gives columns 0, 1, 2, 3, 4, 7, 8, 9,
            ' 10, 11, 12 and 13, so i = 3 and 9 (columns 3 and 11) get three decimals and i = 5
            ' (column 7) gets a whole number.
            Dim iCol As Integer = Val(Mid("000102030407080910111213", 1 + i * 2, 2))
            Dim sData As String = Format(Stats(iCol), "")
            Select Case i
                Case 3, 9
                    sData = Format(Stats(iCol), "##.000")
                Case 5
                    sData = Format(Stats(iCol), "##0")
                Case Else
                    sData = Format(Stats(iCol), "###0")
            End Select
            If bBold = True Then
                glWebSR.Write("<td align=right><strong>" & sData & "</strong></td>" & vbCr)
            ElseIf bItalic = True Then
                glWebSR.Write("<td align=right><i>" & sData & "</i></td>" & vbCr)
            Else
                glWebSR.Write("<td align=right>" & sData & "</td>" & vbCr)
            End If
        Next
        glWebSR.Write("</tr>")
    End Sub

End Module
