''' <summary>
''' Builds six HTML franchise reports by writing table markup straight to glWebSR: career batting,
''' career pitching, season batting, season pitching, franchise records, and records by season. Each
''' Show routine follows the same order. It resets glEncFilter with the stat index to emphasize,
''' calls a Get routine that fills glEncStatsSort (and, for the stats reports, glEncStatsT_B or
''' glEncStatsT_P), opens the page with OpenEncHTML, writes one or two table rows per sorted entry,
''' and finishes with CloseEncHTML. The matching Title routine re-emits the column header at regular
''' intervals so long tables stay readable. AddRightTD and AddCenterTD are shared cell writers that
''' bold a cell when passed the note "B".
''' </summary>
Module Enc_HTML_FranchiseStats
    ''' <summary>
    ''' Writes the header row for the career batting table, with one cell per column that
    ''' ShowEncHTMLFranchiseCareerBatting emits.
    ''' </summary>
    Sub AddHTMLFranchiseCareerBattingTitle()
        Dim i As Integer
        Dim sTitle() As String

        glWebSR.Write("<tr " & fClassName("boxhead") & ">")
        ' The leading "*" makes sTitle(0) an empty string, which gives a blank header over the
        ' rank column. Franchise lands at index 1, and the 23 stat headings run W through Fld%.
        sTitle = Split("*Franchise*W*L*R/G*G*PA*AB*R*H*2B*3B*HR*RBI*SB*CS*BB*SO*BA*OBP*SLG*OPS*E*DP*Fld%", "*")
        For i = 0 To UBound(sTitle)
            If i = 1 Then
                ' Only the Franchise column gets the wide width. Format with "###.0" renders
                ' 13.392857142857142 as "13.4", and the other columns' 4.464285714285714 as "4.5".
                glWebSR.Write("<td align=left width=""" & Format(13.392857142857142, "###.0") & "%""><strong>" & sTitle(i) & "</strong></td>" & vbCr)
            Else
                glWebSR.Write("<td align=right width=""" & Format(4.464285714285714, "###.0") & "%""><strong>" & sTitle(i) & "</strong></td>" & vbCr)
            End If
        Next
        glWebSR.Write("</tr>")
    End Sub

    ''' <summary>
    ''' Lists franchises ranked by career batting. Each franchise gets a replay row, plus an italic
    ''' real-stats row beneath it when real stats are on and this is not a playoff encyclopedia.
    ''' </summary>
    Sub ShowEncHTMLFranchiseCareerBatting()
        Dim r As Integer
        Dim i As Integer
        Dim E As c_EncStats 'record object
        Dim E2 As c_EncStats 'record object
        Dim sFranchise As String
        Dim s As String
        Dim C As Integer

        glEncFilter = New c_EncFilter
        ' Stat index 17 is the one bolded in each row. Because index 2 is skipped below, index 17
        ' falls under the "BA" heading.
        glEncFilter.Sort = 17
        ' Must run before the loop, because the loop reads the sort order in glEncStatsSort and
        ' the records in glEncStatsT_B.
        GetFranchiseBatterStats()
        OpenEncHTML("Reports", "franchise_batting", glData.Encname & " Franchise Batting" & Display_Enc_Franchise.fGetRP(), False)
        ' Position 0 of glEncStatsSort is never read, so ranks start at 1. With a Count of 0 or 1,
        ' the page is opened and closed with no rows, not even a header.
        For r = 1 To glEncStatsSort.Count - 1
            E = glEncStatsT_B(glEncStatsSort(r))
            E2 = E 'copy

            ' In VB, And binds tighter than Or. The test therefore means: two-row mode with r Mod
            ' 20 = 1, or one-row mode with r Mod 40 = 1. For example, two-row mode repeats the
            ' header at r = 1, 21, 41, and one-row mode at r = 1, 41, 81, so a header appears
            ' every 40 table rows either way.
            If (glEncyclopedia.RealStats And Not glEncyclopedia.Playoff) And r Mod 20 = 1 Or (Not glEncyclopedia.RealStats Or glEncyclopedia.Playoff) And r Mod 40 = 1 Then AddHTMLFranchiseCareerBattingTitle()

            sFranchise = " " & Trim(glEncFranchise(E2.Franchise).Name)

            ' In two-row mode the bottom border goes on the second (real) row, so the border
            ' separates franchise pairs rather than splitting them.
            If glEncyclopedia.RealStats And Not glEncyclopedia.Playoff Then
                glWebSR.Write("<tr>")
            Else
                glWebSR.Write("<tr " & fClassName("borderbottom") & ">")
            End If
            glWebSR.Write("<td align=right>" & r & ". </td>" & vbCr)
            glWebSR.Write("<td align=left> " & sFranchise & "</td>" & vbCr)
            For i = 0 To 23
                ' Stat index 2 has no column. Indexes 0 and 1 map to W and L, and from index 3 on,
                ' index i sits under header i+1; for example, 3 sits under R/G.
                If i = 2 Then
                Else
                    s = Format(E2.ReplayStats(i), "")
                    C = i
                    ' Index 3 (R/G) gets two decimals, and 17 to 20 and 23 (BA, OBP, SLG, OPS,
                    ' Fld%) get three. All other indexes keep the default formatting.
                    Select Case C 'Replay
                        Case 3
                            s = Format(E2.ReplayStats(i), "##0.00")
                        Case 17, 18, 19, 20, 23
                            s = Format(E2.ReplayStats(i), "##.000")
                    End Select
                    ' Compares against glEncFilter.Sort, so changing the Sort value set above
                    ' moves the bold column without other edits.
                    If i = glEncFilter.Sort Then
                        glWebSR.Write("<td align=right><strong>" & s & "</strong></td>" & vbCr)
                    Else
                        glWebSR.Write("<td align=right>" & s & "</td>" & vbCr)
                    End If
                End If
            Next i
            glWebSR.Write("</tr>")

            ' The real-stats row leaves the rank and franchise cells empty so its values line up
            ' under the replay row. It uses the same index skip and formats, rendered in italics.
            If glEncyclopedia.RealStats And Not glEncyclopedia.Playoff Then 'real
                glWebSR.Write("<tr " & fClassName("borderbottom") & ">")
                glWebSR.Write("<td align=right></td>" & vbCr)
                glWebSR.Write("<td align=left></td>" & vbCr)
                For i = 0 To 23
                    If i = 2 Then
                    Else
                        s = Format(E2.RealStats(i), "")
                        C = i
                        Select Case C 'Real
                            Case 3
                                s = Format(E2.RealStats(i), "##0.00")
                            Case 17, 18, 19, 20, 23
                                s = Format(E2.RealStats(i), "##.000")
                        End Select
                        If i = glEncFilter.Sort Then
                            glWebSR.Write("<td align=right><i><strong>" & s & "</strong></i></td>" & vbCr)
                        Else
                            glWebSR.Write("<td align=right><i>" & s & "</i></td>" & vbCr)
                        End If
                    End If
                Next i
                glWebSR.Write("</tr>")
            End If

            E2 = Nothing
        Next r

        ' Must follow the loop so the table and page opened by OpenEncHTML are closed after every
        ' row is written.
        CloseEncHTML()
    End Sub

    ''' <summary>
    ''' Writes the career pitching header. Its 21 stat headings match the cells emitted when index 2
    ''' is skipped.
    ''' </summary>
    Sub AddHTMLFranchiseCareerPitchingTitle()
        Dim i As Integer
        Dim sTitle() As String

        glWebSR.Write("<tr " & fClassName("boxhead") & ">")
        ' As in the batting header, the leading "*" leaves a blank first cell over the rank
        ' column.
        sTitle = Split("*Franchise*W*L*RA/G*ERA*G*CG*SHO*SV*IP*H*R*ER*HR*BB*SO*WHIP*SO9*HR9*E*DP*Fld%", "*")
        For i = 0 To UBound(sTitle)
            If i = 1 Then
                glWebSR.Write("<td align=left width=""" & Format(13.392857142857142, "###.0") & "%""><strong>" & sTitle(i) & "</strong></td>" & vbCr)
            Else
                glWebSR.Write("<td align=right width=""" & Format(4.464285714285714, "###.0") & "%""><strong>" & sTitle(i) & "</strong></td>" & vbCr)
            End If
        Next
        glWebSR.Write("</tr>")
    End Sub

    ''' <summary>
    ''' Lists franchises ranked by career pitching, with the same row pairing, header repetition and
    ''' border rules as the career batting report.
    ''' </summary>
    Sub ShowEncHTMLFranchiseCareerPitching()
        Dim r As Integer
        Dim i As Integer
        Dim E As c_EncStats 'record object
        Dim E2 As c_EncStats 'record object
        Dim sFranchise As String
        Dim s As String
        Dim C As Integer

        glEncFilter = New c_EncFilter
        ' Index 4 is bolded. With index 2 skipped, it falls under "ERA".
        glEncFilter.Sort = 4
        ' Fills glEncStatsSort and glEncStatsT_P, which the loop reads, so it must come before the
        ' loop.
        GetFranchisePitcherStats()
        OpenEncHTML("Reports", "franchise_pitching", glData.Encname & " Franchise Pitching" & Display_Enc_Franchise.fGetRP(), False)

        For r = 1 To glEncStatsSort.Count - 1
            E = glEncStatsT_P(glEncStatsSort(r))
            E2 = E 'copy

            If (glEncyclopedia.RealStats And Not glEncyclopedia.Playoff) And r Mod 20 = 1 Or (Not glEncyclopedia.RealStats Or glEncyclopedia.Playoff) And r Mod 40 = 1 Then AddHTMLFranchiseCareerPitchingTitle()

            sFranchise = " " & Trim(glEncFranchise(E2.Franchise).Name)

            If glEncyclopedia.RealStats And Not glEncyclopedia.Playoff Then
                glWebSR.Write("<tr>")
            Else
                glWebSR.Write("<tr " & fClassName("borderbottom") & ">")
            End If
            glWebSR.Write("<td align=right>" & r & ". </td>" & vbCr)
            glWebSR.Write("<td align=left> " & sFranchise & "</td>" & vbCr)

            ' Indexes 0 to 21 minus index 2 give 21 cells: W and L, then index i under header i+1,
            ' ending with 21 under Fld%.
            For i = 0 To 21
                If i = 2 Then
                Else
                    s = Format(E2.ReplayStats(i), "")
                    C = i
                    Select Case C 'Replay
                        ' RA/G, ERA, WHIP, SO9 and HR9 (3, 4, 16, 17, 18) get two decimals, and
                        ' Fld% (21) gets three. Every other value, IP included, is rounded to a
                        ' whole number by "##0".
                        Case 3, 4, 16, 17, 18
                            s = Format(E2.ReplayStats(i), "##0.00")
                        Case 21
                            s = Format(E2.ReplayStats(i), "##.000")
                        Case Else
                            s = Format(E2.ReplayStats(i), "##0")
                    End Select
                    If i = glEncFilter.Sort Then
                        glWebSR.Write("<td align=right><strong>" & s & "</strong></td>" & vbCr)
                    Else
                        glWebSR.Write("<td align=right>" & s & "</td>" & vbCr)
                    End If
                End If
            Next i
            glWebSR.Write("</tr>")

            ' The real row repeats the replay layout in italics, with empty rank and franchise
            ' cells, only in two-row mode.
            If glEncyclopedia.RealStats And Not glEncyclopedia.Playoff Then 'real
                glWebSR.Write("<tr " & fClassName("borderbottom") & ">")
                glWebSR.Write("<td align=right></td>" & vbCr)
                glWebSR.Write("<td align=left></td>" & vbCr)
                For i = 0 To 21
                    If i = 2 Then
                    Else
                        s = Format(E2.RealStats(i), "")
                        C = i
                        Select Case C 'Real
                            Case 3, 4, 16, 17, 18
                                s = Format(E2.RealStats(i), "##0.00")
                            Case 21
                                s = Format(E2.RealStats(i), "##.000")
                            Case Else
                                s = Format(E2.RealStats(i), "##0")
                        End Select
                        If i = glEncFilter.Sort Then
                            glWebSR.Write("<td align=right><i><strong>" & s & "</strong></i></td>" & vbCr)
                        Else
                            glWebSR.Write("<td align=right><i>" & s & "</i></td>" & vbCr)
                        End If
                    End If
                Next i
                glWebSR.Write("</tr>")
            End If

            E2 = Nothing
        Next r

        CloseEncHTML()
    End Sub

    ''' <summary>
    ''' Season batting header. It adds a centered Year column after Franchise and a Pos column after
    ''' W and L, giving 24 stat headings.
    ''' </summary>
    Sub AddHTMLFranchiseSeasonBattingTitle()
        Dim i As Integer
        Dim sTitle() As String

        glWebSR.Write("<tr " & fClassName("boxhead") & ">")
        ' The heading order must stay in step with stat indexes 0 to 23, because the season rows
        ' emit every index with none skipped.
        sTitle = Split("*Franchise*Year*W*L*Pos*R/G*G*PA*AB*R*H*2B*3B*HR*RBI*SB*CS*BB*SO*BA*OBP*SLG*OPS*E*DP*Fld%", "*")
        For i = 0 To UBound(sTitle)
            Select Case i
                Case 1
                    glWebSR.Write("<td align=left width=""" & Format(13.392857142857142, "###.0") & "%""><strong>" & sTitle(i) & "</strong></td>" & vbCr)
                Case 2
                    glWebSR.Write("<td align=center width=""" & Format(4.464285714285714, "###.0") & "%""><strong>" & sTitle(i) & "</strong></td>" & vbCr)
                Case Else
                    glWebSR.Write("<td align=right width=""" & Format(4.464285714285714, "###.0") & "%""><strong>" & sTitle(i) & "</strong></td>" & vbCr)
            End Select
        Next
        glWebSR.Write("</tr>")
    End Sub

    ''' <summary>
    ''' Lists individual franchise seasons ranked by batting. Each row adds the season's year after
    ''' the franchise name.
    ''' </summary>
    Sub ShowEncHTMLFranchiseSeasonBatting()
        Dim r As Integer
        Dim i As Integer
        Dim E As c_EncStats 'record object
        Dim E2 As c_EncStats 'record object
        Dim sNote As String
        Dim sFranchise As String
        Dim s As String
        Dim C As Integer

        glEncFilter = New c_EncFilter
        ' With no index skipped here, index 17 still falls under "BA", because the added Pos
        ' column takes the slot of index 2.
        glEncFilter.Sort = 17
        GetFranchiseBatterSeasonStats()
        OpenEncHTML("Reports", "franchise_batting_season", glData.Encname & " Franchise Batting - By Season" & Display_Enc_Franchise.fGetRP(), False)

        For r = 1 To glEncStatsSort.Count - 1
            E = glEncStatsT_B(glEncStatsSort(r))
            E2 = E 'copy

            If (glEncyclopedia.RealStats And Not glEncyclopedia.Playoff) And r Mod 20 = 1 Or (Not glEncyclopedia.RealStats Or glEncyclopedia.Playoff) And r Mod 40 = 1 Then AddHTMLFranchiseSeasonBattingTitle()

            sFranchise = " " & Trim(glEncFranchise(E2.Franchise).Name)

            If glEncyclopedia.RealStats And Not glEncyclopedia.Playoff Then
                glWebSR.Write("<tr>")
            Else
                glWebSR.Write("<tr " & fClassName("borderbottom") & ">")
            End If
            glWebSR.Write("<td align=right>" & r & ". </td>" & vbCr)
            glWebSR.Write("<td align=left> " & sFranchise & "</td>" & vbCr)
            glWebSR.Write("<td align=center> " & E2.Year & "</td>" & vbCr)
            ' Unlike the career report, index 2 is emitted, showing under Pos. That gives 24 stat
            ' cells to match the header.
            For i = 0 To 23
                sNote = ""
                If i = glEncFilter.Sort Then sNote = "B"

                ' Index 3 (R/G) gets two decimals, and 17 to 20 and 23 get three, the same as the
                ' career batting columns.
                s = Format(E2.ReplayStats(i), "")
                C = i
                Select Case C 'Replay
                    Case 3
                        s = Format(E2.ReplayStats(i), "##0.00")
                    Case 17, 18, 19, 20, 23
                        s = Format(E2.ReplayStats(i), "##.000")
                End Select
                If i = glEncFilter.Sort Then
                    glWebSR.Write("<td align=right><strong>" & s & "</strong></td>" & vbCr)
                Else
                    glWebSR.Write("<td align=right>" & s & "</td>" & vbCr)
                End If
            Next i
            glWebSR.Write("</tr>")

            ' The real row pads three empty cells for rank, franchise and year, then writes all 24
            ' real values in italics.
            If glEncyclopedia.RealStats And Not glEncyclopedia.Playoff Then
                glWebSR.Write("<tr " & fClassName("borderbottom") & ">")
                glWebSR.Write("<td align=right></td>" & vbCr)
                glWebSR.Write("<td align=left></td>" & vbCr)
                glWebSR.Write("<td align=left></td>" & vbCr)
                For i = 0 To 23
                    s = Format(E2.RealStats(i), "")
                    C = i
                    Select Case C 'Real
                        Case 3
                            s = Format(E2.RealStats(i), "##0.00")
                        Case 17, 18, 19, 20, 23
                            s = Format(E2.RealStats(i), "##.000")
                    End Select
                    If i = glEncFilter.Sort Then
                        glWebSR.Write("<td align=right><i><strong>" & s & "</strong></i></td>" & vbCr)
                    Else
                        glWebSR.Write("<td align=right><i>" & s & "</i></td>" & vbCr)
                    End If
                Next i
                glWebSR.Write("</tr>")
            End If

            E2 = Nothing
        Next r

        CloseEncHTML()
    End Sub

    ''' <summary>
    ''' Writes the franchise records header. Years, From and To are centered, and the remaining
    ''' headings are right-aligned.
    ''' </summary>
    Sub AddHTMLFranchiseRecordsTitle()
        Dim i As Integer
        Dim sTitle() As String

        glWebSR.Write("<tr " & fClassName("boxhead") & ">")
        ' After the blank rank cell come Franchise, the three year columns, and 14 headings that
        ' match YearStat indexes 0 to 13 in order.
        sTitle = Split("*Franchise*Years*From*To*G*W*L*W/L%*G>.500*BEST F*WST F*AV FIN*PSG*PSW*PSL*PSW-L%*CHMP*PENN", "*")
        For i = 0 To UBound(sTitle)
            Select Case i
                Case 1
                    glWebSR.Write("<td align=left width=""" & Format(13.392857142857142, "###.0") & "%""><strong>" & sTitle(i) & "</strong></td>" & vbCr)
                Case 2, 3, 4
                    glWebSR.Write("<td align=center width=""" & Format(4.464285714285714, "###.0") & "%""><strong>" & sTitle(i) & "</strong></td>" & vbCr)
                Case Else
                    glWebSR.Write("<td align=right width=""" & Format(4.464285714285714, "###.0") & "%""><strong>" & sTitle(i) & "</strong></td>" & vbCr)
            End Select
        Next
        glWebSR.Write("</tr>")
    End Sub

    ''' <summary>
    ''' Writes the header for the by-season records table. It sets its own column widths because
    ''' this table holds more, and differently sized, columns than the stats tables.
    ''' </summary>
    Sub AddHTMLFranchiseRecordsSeasonTitle()
        Dim i As Integer
        Dim sTitle() As String

        glWebSR.Write("<tr " & fClassName("boxhead") & ">")
        ' The three ChrW(160) non-breaking spaces push the Managers heading right without HTML
        ' collapsing them. The empty entry before it gives a blank header over the spacer cell
        ' each row writes.
        sTitle = Split("*Year*Team*Lg*G*W*L*W-L%*Finish*GB*Playoffs*R*RA*BAge*PAge*#Bat*#Pit**" & ChrW(160) & ChrW(160) & ChrW(160) & "Managers", "*")
        For i = 0 To UBound(sTitle)
            Select Case i
                Case 2
                    ' Widths render as "10.2", "3.4", "6.8", "8.5" and "17.0" after "###.0"
                    ' formatting. The Team column is left-aligned and wider, and Managers is the
                    ' widest.
                    glWebSR.Write("<td align=left width=""" & Format(10.204081632653061, "###.0") & "%""><strong>" & sTitle(i) & "</strong></td>" & vbCr)
                Case 1
                    glWebSR.Write("<td align=center width=""" & Format(3.4013605442176873, "###.0") & "%""><strong>" & sTitle(i) & "</strong></td>" & vbCr)
                Case 3
                    glWebSR.Write("<td align=left width=""" & Format(6.802721088435375, "###.0") & "%""><strong>" & sTitle(i) & "</strong></td>" & vbCr)
                Case 8
                    glWebSR.Write("<td align=center width=""" & Format(6.802721088435375, "###.0") & "%""><strong>" & sTitle(i) & "</strong></td>" & vbCr)
                Case 10
                    glWebSR.Write("<td align=center width=""" & Format(8.503401360544217, "###.0") & "%""><strong>" & sTitle(i) & "</strong></td>" & vbCr)
                Case 18 'managers
                    glWebSR.Write("<td align=left width=""" & Format(17.006802721088434, "###.0") & "%""><strong>" & sTitle(i) & "</strong></td>" & vbCr)
                Case Else
                    glWebSR.Write("<td align=right width=""" & Format(3.4013605442176873, "###.0") & "%""><strong>" & sTitle(i) & "</strong></td>" & vbCr)
            End Select
        Next
        glWebSR.Write("</tr>")
    End Sub

    ''' <summary>
    ''' Lists every franchise season in sorted order with its record, finish, run totals, ages,
    ''' roster counts and managers. When real stats are on, it adds a second row of real values.
    ''' </summary>
    Sub ShowEncHTMLFranchiseRecordsSeason()
        Dim r As Integer
        Dim E As c_EncYearLog 'record object

        Dim sNote As String
        Dim sFranchise As String
        Dim C1 As Integer
        Dim C2 As Integer
        Dim c3 As Integer
        Dim RS As String
        Dim m1 As c_EncManagerRecord

        glEncFilter = New c_EncFilter
        ' Sort 2 bolds the second replay value, written under the W heading.
        glEncFilter.Sort = 2
        GetFranchiseYBYStats()
        OpenEncHTML("Reports", "franchise_records_season", glData.Encname & " Franchise Records By Season" & Display_Enc_Franchise.fGetRP(), False)

        ' Unlike the stats reports, the header test here checks only RealStats and ignores
        ' Playoff. It repeats every 20 entries when real rows are added, otherwise every 40.
        For r = 1 To glEncStatsSort.Count - 1
            'sort: year *1000 + ID

            If (glEncyclopedia.RealStats And r Mod 20 = 1) Or (Not glEncyclopedia.RealStats And r Mod 40 = 1) Then AddHTMLFranchiseRecordsSeasonTitle()

            ' Each sort entry packs two indexes as C1 * 1000 + C2, and Int drops the fraction. For
            ' example, 12045 gives C1 = 12 and C2 = 45, so this decoding holds only while C2 stays
            ' below 1000.
            C1 = Int(glEncStatsSort(r) / 1000)
            C2 = glEncStatsSort(r) - C1 * 1000
            ' C1 selects the franchise and C2 its year-log entry, which supplies both the replay
            ' and real values for that season.
            E = glEncFranchise(C1).YearLog(C2)

            sFranchise = glEncFranchise(C1).Name
            glWebSR.Write("<tr " & fClassName("border") & ">")
            glWebSR.Write("<td align=right>" & r & ". </td>" & vbCr)

            glWebSR.Write("<td align=center> " & E.Year & "</td>" & vbCr)
            glWebSR.Write("<td align=left> " & sFranchise & "</td>" & vbCr)
            glWebSR.Write("<td align=left> " & E.League & "</td>" & vbCr)
            'Replay Stats
            sNote = ""
            ' Each cell is bolded only when its own index equals glEncFilter.Sort. The GB cell
            ' uses 7 and the Playoffs cell uses 6, so the check does not follow column order.
            If glEncFilter.Sort = 1 Then sNote = "B" Else sNote = ""
            AddRightTD(E.ReplayStats(1), sNote)
            If glEncFilter.Sort = 2 Then sNote = "B" Else sNote = ""
            AddRightTD(E.ReplayStats(2), sNote)
            If glEncFilter.Sort = 3 Then sNote = "B" Else sNote = ""
            AddRightTD(E.ReplayStats(3), sNote)
            If glEncFilter.Sort = 4 Then sNote = "B" Else sNote = ""
            AddRightTD(Format(E.ReplayStats(4), "#.000"), sNote) 'pct
            If glEncFilter.Sort = 5 Then sNote = "B" Else sNote = ""
            ' Finish combines two values: fGetTH of ReplayStats(5), then " of ", then
            ' ReplayStats(6).
            AddCenterTD(fGetTH(E.ReplayStats(5)) & " of " & E.ReplayStats(6), sNote) 'pos

            If glEncFilter.Sort = 7 Then sNote = "B" Else sNote = "" 'GB
            ' A games-behind value of exactly 0 prints as "--"; any other value prints with one
            ' decimal.
            If E.ReplayStats(7) = 0 Then
                AddRightTD("--", sNote)
            Else
                AddRightTD(Format(E.ReplayStats(7), "##0.0"), sNote)
            End If

            If glEncFilter.Sort = 6 Then sNote = "B" Else sNote = ""
            AddCenterTD(E.Playoff, sNote)  'Playoffs
            If glEncFilter.Sort = 8 Then sNote = "B" Else sNote = ""
            AddRightTD(E.ReplayStats(8), sNote)  'RS
            If glEncFilter.Sort = 9 Then sNote = "B" Else sNote = ""
            AddRightTD(E.ReplayStats(9), sNote)  'RA
            If glEncFilter.Sort = 10 Then sNote = "B" Else sNote = ""
            ' Indexes 10 and 11 (the BAge and PAge columns) print with one decimal. Indexes 12 and
            ' 13 print as passed.
            AddRightTD(Format(E.ReplayStats(10), "##0.0"), sNote) 'AvgAge
            If glEncFilter.Sort = 11 Then sNote = "B" Else sNote = ""
            AddRightTD(Format(E.ReplayStats(11), "##0.0"), sNote) 'AvgAge
            If glEncFilter.Sort = 12 Then sNote = "B" Else sNote = ""
            AddRightTD(E.ReplayStats(12), sNote)
            If glEncFilter.Sort = 13 Then sNote = "B" Else sNote = ""
            AddRightTD(E.ReplayStats(13), sNote)


            ' Joins the managers into one cell, each as " Name (W-L)" using replay wins and
            ' losses. Every entry after the first is preceded by a comma, and an empty Manager
            ' collection leaves the cell blank.
            RS = "" 'manager name
            For c3 = 0 To E.Manager.Count - 1
                m1 = E.Manager(c3)
                If RS <> "" Then RS = RS & ","
                RS = RS & " " & m1.Name & " (" & m1.ReplayW & "-" & m1.ReplayL & ")"
                m1 = Nothing
            Next c3

            ' This empty cell sits under the blank header entry, before the Managers cell.
            AddRightTD("", sNote)
            glWebSR.Write("<td align=left> " & RS & "</td>" & vbCr)
            glWebSR.Write("</tr>")

            ' The real row fills only the columns from G through RA and stops there. It writes no
            ' age, count or manager cells, and its finish cell is right-aligned rather than
            ' centered.
            If glEncyclopedia.RealStats Then 'real
                glWebSR.Write("<tr>")
                sNote = ""
                AddRightTD("", sNote)

                AddRightTD("", sNote)

                AddRightTD("", sNote)
                AddRightTD("", sNote)
                AddRightTD(E.RealStats(1), sNote)
                AddRightTD(E.RealStats(2), sNote)
                AddRightTD(E.RealStats(3), sNote)
                AddRightTD(Format(E.RealStats(4), "#.000"), sNote) 'pct

                AddRightTD(fGetTH(E.RealStats(5)) & " of " & E.RealStats(6), sNote) 'pos

                AddRightTD("", sNote)
                AddRightTD("", sNote)  'Playoffs
                AddRightTD(E.RealStats(8), sNote)  'RS
                AddRightTD(E.RealStats(9), sNote)  'RA
                glWebSR.Write("</tr>")
            End If

            E = Nothing
        Next r

        CloseEncHTML()
    End Sub

    ''' <summary>
    ''' Lists each franchise's overall record: seasons, first and last year, win-loss totals, finish
    ''' summaries and postseason results. When real stats are on, it adds a second row.
    ''' </summary>
    Sub ShowEncHTMLFranchiseRecords()
        Dim r As Integer
        Dim i As Integer
        Dim E2 As c_EncFranchiseRecord 'record object
        Dim sFranchise As String
        Dim s As String
        Dim C As Integer

        glEncFilter = New c_EncFilter
        ' Sort 3 bolds YearStat(3), which sits under "W/L%".
        glEncFilter.Sort = 3
        GetFranchiseRecordStats()
        OpenEncHTML("Reports", "franchise_records", glData.Encname & " Franchise Records" & Display_Enc_Franchise.fGetRP(), False)

        For r = 1 To glEncStatsSort.Count - 1
            If (glEncyclopedia.RealStats And r Mod 20 = 1) Or (Not glEncyclopedia.RealStats And r Mod 40 = 1) Then AddHTMLFranchiseRecordsTitle()

            ' Here glEncStatsSort holds franchise indexes directly, unlike the by-season report,
            ' which packs two indexes.
            E2 = glEncFranchise(glEncStatsSort(r)).Record

            sFranchise = glEncFranchise(glEncStatsSort(r)).Name
            glWebSR.Write("<tr " & fClassName("border") & ">")

            glWebSR.Write("<td align=right>" & r & ". </td>" & vbCr)
            glWebSR.Write("<td align=left> " & sFranchise & "</td>" & vbCr)

            ' Years, StartY and EndYear fill the three centered columns ahead of the 14 stat
            ' cells.
            glWebSR.Write("<td align=center> " & E2.Years & "</td>" & vbCr)
            glWebSR.Write("<td align=center> " & E2.StartY & "</td>" & vbCr)
            glWebSR.Write("<td align=center> " & E2.EndYear & "</td>" & vbCr)

            ' YearStat indexes 0 to 13 map in order to the headings G through PENN, one cell each.
            For i = 0 To 13
                s = Format(E2.YearStat(i), "")
                C = i
                Select Case C 'Replay
                    ' Win percentages (3 and 11) get three decimals, and the average finish (7)
                    ' gets one.
                    Case 3, 11
                        s = Format(E2.YearStat(i), "##.000")
                    Case 7
                        s = Format(E2.YearStat(i), "##0.0")
                End Select
                If i = glEncFilter.Sort Then
                    glWebSR.Write("<td align=right><strong>" & s & "</strong></td>" & vbCr)
                Else
                    glWebSR.Write("<td align=right>" & s & "</td>" & vbCr)
                End If
            Next i

            glWebSR.Write("</tr>")

            ' Five empty cells cover rank, franchise and the three year columns. The loop then
            ' writes only RealStat 0 to 7, that is, G through AV FIN, in italics.
            If glEncyclopedia.RealStats Then 'real
                glWebSR.Write("<tr>")
                glWebSR.Write("<td align=right></td>" & vbCr)
                glWebSR.Write("<td align=left></td>" & vbCr)
                glWebSR.Write("<td align=left></td>" & vbCr)
                glWebSR.Write("<td align=left></td>" & vbCr)
                glWebSR.Write("<td align=left></td>" & vbCr)

                For i = 0 To 7
                    s = "I"
                    sFranchise = Format(E2.RealStat(i), "")
                    C = i
                    Select Case C
                        Case 3, 11
                            sFranchise = Format(E2.RealStat(i), "##.000")
                        Case 7
                            sFranchise = Format(E2.RealStat(i), "##0.0")
                    End Select
                    Select Case i
                        Case Else
                            If i = glEncFilter.Sort Then
                                glWebSR.Write("<td align=right><i><strong>" & sFranchise & "</strong></i></td>" & vbCr)
                            Else
                                glWebSR.Write("<td align=right><i>" & sFranchise & "</i></td>" & vbCr)
                            End If
                    End Select
                Next i
                glWebSR.Write("</tr>")
            End If

            E2 = Nothing
        Next r

        CloseEncHTML()
    End Sub

    ''' <summary>
    ''' Writes a right-aligned cell, in bold only when sNote is exactly "B". Numeric arguments are
    ''' converted to text by the ByVal String parameter.
    ''' </summary>
    Public Sub AddRightTD(ByVal sText As String, ByVal sNote As String)
        If sNote = "B" Then
            glWebSR.Write("<td align=right><strong>" & sText & "</strong></td>" & vbCr)
        Else
            glWebSR.Write("<td align=right>" & sText & "</td>" & vbCr)
        End If
    End Sub

    ''' <summary>
    ''' Centered counterpart of AddRightTD, with the same "B" rule for bold.
    ''' </summary>
    Public Sub AddCenterTD(ByVal sText As String, ByVal sNote As String)
        If sNote = "B" Then
            glWebSR.Write("<td align=center><strong>" & sText & "</strong></td>" & vbCr)
        Else
            glWebSR.Write("<td align=center>" & sText & "</td>" & vbCr)
        End If
    End Sub

    ''' <summary>
    ''' Writes the season pitching header, adding a centered Year column and a POS heading to the
    ''' career pitching layout.
    ''' </summary>
    Sub AddHTMLFranchiseSeasonPitchingTitle()
        Dim i As Integer
        Dim sTitle() As String

        glWebSR.Write("<tr " & fClassName("boxhead") & ">")
        ' These 22 stat headings match indexes 0 to 21, all emitted with none skipped.
        sTitle = Split("*Franchise*Year*W*L*POS*RA/G*ERA*G*CG*SHO*SV*IP*H*R*ER*HR*BB*SO*WHIP*SO9*HR9*E*DP*Fld%", "*")
        For i = 0 To UBound(sTitle)
            Select Case i
                Case 1
                    glWebSR.Write("<td align=left width=""" & Format(13.392857142857142, "###.0") & "%""><strong>" & sTitle(i) & "</strong></td>" & vbCr)
                Case 2
                    glWebSR.Write("<td align=center width=""" & Format(4.464285714285714, "###.0") & "%""><strong>" & sTitle(i) & "</strong></td>" & vbCr)
                Case Else
                    glWebSR.Write("<td align=right width=""" & Format(4.464285714285714, "###.0") & "%""><strong>" & sTitle(i) & "</strong></td>" & vbCr)
            End Select
        Next
        glWebSR.Write("</tr>")
    End Sub

    ''' <summary>
    ''' Lists individual franchise seasons ranked by pitching, with the same row pairing and header
    ''' repetition as the other stats reports.
    ''' </summary>
    Sub ShowEncHTMLFranchiseSeasonPitching()
        Dim r As Integer
        Dim i As Integer
        Dim E As c_EncStats 'record object
        Dim E2 As c_EncStats 'record object
        Dim sNote As String
        Dim sFranchise As String
        Dim s As String
        Dim C As Integer

        glEncFilter = New c_EncFilter
        ' With POS at index 2, index 4 falls under "ERA".
        glEncFilter.Sort = 4
        GetFranchisePitcherSeasonStats()
        OpenEncHTML("Reports", "franchise_pitching_season", glData.Encname & " Franchise Pitching - By Season" & Display_Enc_Franchise.fGetRP(), False)

        For r = 1 To glEncStatsSort.Count - 1
            E = glEncStatsT_P(glEncStatsSort(r))
            E2 = E 'copy

            If (glEncyclopedia.RealStats And Not glEncyclopedia.Playoff) And r Mod 20 = 1 Or (Not glEncyclopedia.RealStats Or glEncyclopedia.Playoff) And r Mod 40 = 1 Then AddHTMLFranchiseSeasonPitchingTitle()

            sFranchise = " " & Trim(glEncFranchise(E2.Franchise).Name)

            If glEncyclopedia.RealStats And Not glEncyclopedia.Playoff Then
                glWebSR.Write("<tr>")
            Else
                glWebSR.Write("<tr " & fClassName("borderbottom") & ">")
            End If

            glWebSR.Write("<td align=right>" & r & ". </td>" & vbCr)
            glWebSR.Write("<td align=left> " & sFranchise & "</td>" & vbCr)
            glWebSR.Write("<td align=center> " & E2.Year & "</td>" & vbCr)
            ' Every index 0 to 21 is emitted. Index 2 lands under POS, and index 21 under Fld%.
            For i = 0 To 21
                sNote = ""
                If i = glEncFilter.Sort Then sNote = "B"

                s = Format(E2.ReplayStats(i), "###0")
                C = i
                Select Case C 'Replay
                    ' Two decimals for RA/G, ERA, WHIP, SO9 and HR9, three for Fld%, and whole
                    ' numbers for all the rest.
                    Case 3, 4, 16, 17, 18
                        s = Format(E2.ReplayStats(i), "##0.00")
                    Case 21
                        s = Format(E2.ReplayStats(i), "##.000")
                    Case Else
                        s = Format(E2.ReplayStats(i), "##0")
                End Select
                If i = glEncFilter.Sort Then
                    glWebSR.Write("<td align=right><strong>" & s & "</strong></td>" & vbCr)
                Else
                    glWebSR.Write("<td align=right>" & s & "</td>" & vbCr)
                End If
            Next i
            glWebSR.Write("</tr>")

            ' The real row pads three empty cells for rank, franchise and year before writing the
            ' 22 real values in italics.
            If glEncyclopedia.RealStats And Not glEncyclopedia.Playoff Then
                glWebSR.Write("<tr " & fClassName("borderbottom") & ">")
                glWebSR.Write("<td align=right></td>" & vbCr)
                glWebSR.Write("<td align=left></td>" & vbCr)
                glWebSR.Write("<td align=left></td>" & vbCr)
                For i = 0 To 21
                    s = Format(E2.RealStats(i), "###0")
                    C = i
                    Select Case C 'Real
                        Case 3, 4, 16, 17, 18
                            s = Format(E2.RealStats(i), "##0.00")
                        Case 21
                            s = Format(E2.RealStats(i), "##.000")
                        Case Else
                            s = Format(E2.RealStats(i), "##0")
                    End Select
                    If i = glEncFilter.Sort Then
                        glWebSR.Write("<td align=right><i><strong>" & s & "</strong></i></td>" & vbCr)
                    Else
                        glWebSR.Write("<td align=right><i>" & s & "</i></td>" & vbCr)
                    End If
                Next i
                glWebSR.Write("</tr>")
            End If

            E2 = Nothing
        Next r

        ' Closes the page only after every row has been written.
        CloseEncHTML()
    End Sub

End Module
