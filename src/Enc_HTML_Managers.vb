''' <summary>
''' Builds the career manager leaderboard. ShowEncHTMLCareerManager sets up a new filter with Sort 1
''' and loads ranked manager stats through GetManagerStats, then writes a detail page for each
''' ranked entry with ShowEncHTMLCareerManagerDetail. Only then does it open the career_managers
''' report and write one row per manager linking to that page, with the AddHTMLManagerTitle header
''' repeated every 40 rows. The detail pages have to come first, because each one closes and clears
''' the shared glWebSR that the report rows are written to.
''' </summary>
Module Enc_HTML_Managers
    Public Sub AddHTMLManagerTitle()
        glWebSR.Write("<tr " & fClassName("boxhead") & ">")
        ' There are 19 titles, and the first is empty, over the rank column; widths are fractions
        ' of 26.4 units, so Manager's three units format as "11.4" percent and every other
        ' column's one unit as "3.8".
        Dim sTitle() As String = Split("*Manager*Years*From*To*G*W*L*W/L%*G>.500*BEST F*WST F*AV FIN*PSG*PSW*PSL*PSW-L%*CHMP*PENN", "*")
        Dim i As Integer
        For i = 0 To UBound(sTitle)
            Select Case i
                Case 1
                    glWebSR.Write("<td align=left width=" & Chr(34) & Format(100 / 26.4 * 3, "###.0") & "%" & Chr(34) & "><strong>" & sTitle(i) & "</strong></td>" & vbCr)
                Case 2, 3, 4
                    glWebSR.Write("<td align=center width=" & Chr(34) & Format(100 / 26.4 * 1, "###.0") & "%" & Chr(34) & "><strong>" & sTitle(i) & "</strong></td>" & vbCr)
                Case Else
                    glWebSR.Write("<td align=right width=" & Chr(34) & Format(100 / 26.4 * 1, "###.0") & "%" & Chr(34) & "><strong>" & sTitle(i) & "</strong></td>" & vbCr)
            End Select
        Next
        glWebSR.Write("</tr>")
    End Sub
    Sub ShowEncHTMLCareerManager()
        glEncFilter = New c_EncFilter
        ' Sort 1 also decides which column is bolded in each row, because the row loop compares
        ' the column number with glEncFilter.Sort.
        glEncFilter.Sort = 1
        GetManagerStats()
        Dim m As Integer
        ' glEncStatsSort holds glEncStatsM indexes in ranked order from position 1, and each
        ' record's UID indexes glEncManager.
        For m = 1 To glEncStatsSort.Count - 1
            With glEncStatsM(glEncStatsSort(m))
                ShowEncHTMLCareerManagerDetail(.UID)
            End With
        Next
        OpenEncHTML("reports", "career_managers", glData.Encname & " Career Manager Records", False)
        For m = 1 To glEncStatsSort.Count - 1
            With glEncStatsM(glEncStatsSort(m))
                ' m Mod 40 = 1 puts a title row before rows 1, 41, 81, and so on.
                If m Mod 40 = 1 Then
                    AddHTMLManagerTitle()
                End If
                Dim sTempName As String = " " & Trim(glEncManager(.UID).sName)
                sTempName = sTempName & ", " & glEncManager(.UID).cName
                ' With real stats on, the replay row has no bottom border and the italic real row
                ' below carries it, so the two rows read as one entry.
                If glEncyclopedia.RealStats = True Then
                    glWebSR.Write("<tr>")
                Else
                    glWebSR.Write("<tr " & fClassName("borderbottom") & ">")
                End If
                glWebSR.Write("<td align=right>" & m & ". </td>" & vbCr)
                ' The link must match the file name the detail page builds from sName, an
                ' underscore and cName.
                glWebSR.Write("<td align=left><a href=" & Chr(34) & "../managers/" & glEncManager(.UID).sName & "_" & glEncManager(.UID).cName & ".htm" & Chr(34) & ">" & sTempName & "</a></td>" & vbCr)
                glWebSR.Write("<td align=center>" & glEncManager(.UID).Years & "</td>" & vbCr)
                glWebSR.Write("<td align=center>" & glEncManager(.UID).StartY & "</td>" & vbCr)
                glWebSR.Write("<td align=center>" & glEncManager(.UID).EndYear & "</td>" & vbCr)
                Dim cd As Integer
                ' ReplayStats is written by direct index with no column map: 3 and 11 get three
                ' decimals, 7 gets one, and the rest use the default format, which with the five
                ' leading cells gives the 19 cells of the title row.
                For cd = 0 To 13
                    Dim sFont As String = ""
                    If cd = glEncFilter.Sort Then sFont = "B"
                    Dim sData As String = Format(.ReplayStats(cd), "")
                    Select Case cd
                        Case 3, 11
                            sData = Format(.ReplayStats(cd), "##.000")
                        Case 7
                            sData = Format(.ReplayStats(cd), "##0.0")
                    End Select
                    Select Case sFont
                        Case "B"
                            glWebSR.Write("<td align=right><strong>" & sData & "</strong></td>" & vbCr)
                        Case Else
                            glWebSR.Write("<td align=right>" & sData & "</td>" & vbCr)
                    End Select
                Next
                glWebSR.Write("</tr>")

                If glEncyclopedia.RealStats = True Then
                    glWebSR.Write("<tr " & fClassName("borderbottom") & ">")
                    ' Five blank cells sit under rank, name, years, from and to; after them, only
                    ' RealStats 0 to 7 are written.
                    glWebSR.Write("<td align=right></td>" & vbCr)
                    glWebSR.Write("<td align=right></td>" & vbCr)
                    glWebSR.Write("<td align=right></td>" & vbCr)
                    glWebSR.Write("<td align=right></td>" & vbCr)
                    glWebSR.Write("<td align=right></td>" & vbCr)
                    For cd = 0 To 7
                        Dim sFont As String = "I"
                        Dim sData As String = Format(.RealStats(cd), "")
                        Select Case cd
                            Case 3, 11
                                sData = Format(.RealStats(cd), "##.000")
                            Case 7
                                sData = Format(.RealStats(cd), "##0.0")
                        End Select
                        glWebSR.Write("<td align=right><i>" & sData & "</i></td>" & vbCr)
                    Next
                End If
            End With
        Next
        CloseEncHTML()
    End Sub
End Module
