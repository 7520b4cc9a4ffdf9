' Writes the encyclopedia's leader-board report pages as HTML tables for batting, pitching and
' fielding, each in career and single-season form. WebEncCareerStats drives the run: for each page
' it opens a file into the shared glWebFS/glWebSR, resets glEncFilter with a sort column (and for
' fielding a position), calls a Get…Stats routine, then calls the matching Show…HTML renderer.
' Each renderer opens the table through SetNewStatsHTML and walks glEncStatsSort from index 1,
' using each entry to pick a c_EncStats record from a stats collection. It writes a replay row per
' player, and an italic real-stats row under it when real stats are shown outside playoffs. It
' repeats a header row from an AddHTML…Title helper at intervals, then closes the table. glWebSR
' must point at an open file before any renderer runs, and the header helpers must only be called
' inside a table opened by SetNewStatsHTML.
Imports System.IO

Module Enc_HTML_Stats
    ''' <summary>
    ''' Opens a stats table and leaves it open. After the title box it starts the stattable box, the
    ''' table, an empty thead and the tbody. Every Show method later writes &lt;/tbody&gt;,
    ''' &lt;/table&gt; and Div_Footer_Box to close them, so this must run before any row is written
    ''' and the caller owns the closing.
    ''' </summary>
    Public Sub SetNewStatsHTML(Title As String)
        Column_Header_Box("franchiseheaderrow", "", glWebSR)
        AddEncHTMLHeader(Title)
        Div_Footer_Box(glWebSR)

        Column_Header_Box("stattable", "", glWebSR)
        ' Attribute values are quoted with Chr(34). Header rows go in the body through the
        ' AddHTML…Title helpers rather than in the thead, so they can repeat down the table.
        glWebSR.Write("<table padding=5px " & fClassName("hot_new") & " width=" & Chr(34) & "100%" & Chr(34) & " border=" & Chr(34) & "0" & Chr(34) & " cellspacing=" & Chr(34) & "2" & Chr(34) & ">" & vbCr)

        glWebSR.Write("<thead>" & vbCr)
        glWebSR.Write("</thead>" & vbCr)

        glWebSR.Write("<tbody>" & vbCr)
    End Sub
    ''' <summary>
    ''' Writes one header row of 25 cells: rank, name, and the 23 batting stats z = 0..22 that
    ''' ShowCareerBattingHTML writes for each player.
    ''' </summary>
    Public Sub AddHTMLCareerBattingTitle()
        If True Then
            glWebSR.Write("<tr" & fClassName("boxhead") & ">")
            ' The leading '*' yields a blank first element, which heads the rank column. Element 1
            ' heads the name column and the rest follow ReplayStats order, so BA is stat 13, HR 7,
            ' RBI 8, and OBP, SLG and OPS are 14 to 16.
            Dim s() As String = Split("*Batter*G*PA*AB*R*H*2B*3B*HR*RBI*SB*CS*BB*SO*BA*OBP*SLG*OPS*TB*GDP*HBP*SH*SF*IBB", "*")
            For y = 0 To UBound(s)
                Select Case y
                Case 1
                    ' Widths are percentages of a notional 11.36 units. The name column gets 1.2
                    ' units: 100 / 11.36 * 1.2 = 10.56, printed 10.6%. Every other column gets 0.4
                    ' units: 3.52, printed 3.5%.
                    glWebSR.Write("<td align=left width=" & Chr(34) & Format(100 / 11.36 * 1.2, "###.0") & "%" & Chr(34) & ">" & "<strong>" & s(y) & "</strong></td>" & vbCr)
                Case Else
                    glWebSR.Write("<td align=right width=" & Chr(34) & Format(100 / 11.36 * 0.4, "###.0") & "%" & Chr(34) & ">" & "<strong>" & s(y) & "</strong></td>" & vbCr)
                End Select
            Next y
            glWebSR.Write("</tr>")
        End If
    End Sub
    ''' <summary>
    ''' Header for ShowCareerFieldingHTML with 17 cells: rank, name and the 15 stats z = 0..14. INN
    ''' is stat 2, FP is 9, RF9 and RFg are 10 and 11.
    ''' </summary>
    Public Sub AddHTMLCareerFieldingTitle()
        If True Then
            Dim s1() As String = Split("*Fielder*G*GS*INN*PO*A*E*TC*DP*PB*FP*RF9*RFg*SB*CS*PKO", "*")
            glWebSR.Write("<tr" & fClassName("boxhead") & ">")
            For y = 0 To UBound(s1)
                Select Case y
                Case 1
                    glWebSR.Write("<td align=left width=" & Chr(34) & Format(100 / 11.36 * 1.2, "###.0") & "%" & Chr(34) & ">" & "<strong>" & s1(y) & "</strong></td>" & vbCr)
                Case Else
                    glWebSR.Write("<td align=right width=" & Chr(34) & Format(100 / 11.36 * 0.4, "###.0") & "%" & Chr(34) & ">" & "<strong>" & s1(y) & "</strong></td>" & vbCr)
                End Select
            Next y
            glWebSR.Write("</tr>")
        End If
    End Sub
    ''' <summary>
    ''' Adds Year (centered, 0.4 units) and Team (left, 0.8 units: 100 / 11.36 * 0.8 = 7.04, printed
    ''' 7.0%) between the name and the stats. This matches the four leading cells that
    ''' ShowSeasonFieldingHTML writes per row.
    ''' </summary>
    Public Sub AddHTMLSeasonFieldingTitle()
        Dim s1() As String = Split("*Fielder*Year*Team*G*GS*INN*PO*A*E*TC*DP*PB*FP*RF9*RFg*SB*CS*PKO", "*")
        glWebSR.Write("<tr" & fClassName("boxhead") & ">")
        For y1 = 0 To UBound(s1)
            Select Case y1
            Case 1
                glWebSR.Write("<td align=left width=" & Chr(34) & Format(100 / 11.36 * 1.2, "###.0") & "%" & Chr(34) & ">" & "<strong>" & s1(y1) & "</strong></td>" & vbCr)
            Case 2
                glWebSR.Write("<td align=center width=" & Chr(34) & Format(100 / 11.36 * 0.4, "###.0") & "%" & Chr(34) & ">" & "<strong>" & s1(y1) & "</strong></td>" & vbCr)
            Case 3
                glWebSR.Write("<td align=left width=" & Chr(34) & Format(100 / 11.36 * 0.8, "###.0") & "%" & Chr(34) & ">" & "<strong>" & s1(y1) & "</strong></td>" & vbCr)
            Case Else
                glWebSR.Write("<td align=right width=" & Chr(34) & Format(100 / 11.36 * 0.4, "###.0") & "%" & Chr(34) & ">" & "<strong>" & s1(y1) & "</strong></td>" & vbCr)
            End Select
        Next y1
        glWebSR.Write("</tr>")
    End Sub
    ''' <summary>
    ''' Renders the career fielding leader table from glEncStatsP_F, indexed through glEncStatsSort.
    ''' The caller runs GetFielderStats before this. Fielding names carry no player link.
    ''' </summary>
    Public Sub ShowCareerFieldingHTML()
        Dim s1$ = glData.Encname & " Career Fielding" & fGetRP()
        Dim sPos$()

        ' Pos is 1-based here: Pos 1 picks element 0, Pitcher, and Pos 9 picks Right Field. Pos 0
        ' leaves the title without a position.
        If glEncFilter.Pos > 0 Then
            sPos = Split("  Pitcher*  Catcher*  1st Base*  2nd Base*  3rd Base*  Shortstop*  Left Field*  Center Field*  Right Field", "*")
            s1 = s1 & " (" & Trim(sPos(glEncFilter.Pos - 1)) & ")"
        End If
        SetNewStatsHTML(s1)
        ' Index 0 of glEncStatsSort is skipped, so the printed rank equals x and starts at 1.
        For x = 1 To glEncStatsSort.Count - 1
            ' With real stats each player takes two table rows, so the header repeats every 20
            ' players (x = 1, 21, 41…) instead of every 40. Either way there are about 40 table
            ' rows between headers.
            If glEncyclopedia.RealStats And Not glEncyclopedia.Playoff Then
                If x Mod 20 = 1 Then AddHTMLCareerFieldingTitle()
            Else
                If x Mod 40 = 1 Then AddHTMLCareerFieldingTitle()
            End If
            Dim xE As c_EncStats = glEncStatsP_F(glEncStatsSort(x))

            Dim y = x - glEncData.StatStart
            If glEncyclopedia.RealStats And Not glEncyclopedia.Playoff Then y *= 2

            Dim sName$ = " " & Trim(glEncUID(xE.UID).sName)
            sName = sName & ", " & glEncUID(xE.UID).cName

            ' In two-row mode the replay row has no bottom border; the italic real row below it
            ' carries the border, so each pair shows a single divider.
            If glEncyclopedia.RealStats And Not glEncyclopedia.Playoff Then
                glWebSR.Write("<tr>")
            Else
                glWebSR.Write("<tr " & fClassName("borderbottom") & ">")
            End If

            glWebSR.Write("<td align=right>" & x & ". </td>" & vbCr)
            glWebSR.Write("<td align=left> " & sName & "</td>" & vbCr)

            ' Fifteen stat cells matching the title row. The cell whose index equals
            ' glEncFilter.Sort is bolded so the ranking column stands out.
            For z = 0 To 14
                Dim s$ = Format(xE.ReplayStats(z))
                Dim iR As Integer
                Dim eR As Integer
                Select Case z
                ' INN is split by three: 301 gives iR = 100 and eR = 1, so 100.1. The "###0"
                ' pattern prints no decimals, so the cell shows 100.
                Case 2
                    iR = Int(xE.ReplayStats(z) / 3)
                    eR = xE.ReplayStats(z) - iR * 3
                    s = Format(iR + eR / 10, "###0")
                ' FP shows three decimals (0.9876 prints 0.988); the range factors at 10 and 11
                ' show two.
                Case 9
                    s = Format(xE.ReplayStats(z), "#0.000")
                Case 10, 11
                    s = Format(xE.ReplayStats(z), "#0.00")
                End Select
                If z = glEncFilter.Sort Then
                    glWebSR.Write("<td align=right>" & "<strong>" & s & "</strong></td>" & vbCr)
                Else
                    glWebSR.Write("<td align=right>" & s & "</td>" & vbCr)
                End If
            Next
            glWebSR.Write("</tr>")

            ' Real row: two empty cells under rank and name keep its stat cells aligned. Its
            ' values are italic and never bolded.
            If glEncyclopedia.RealStats And Not glEncyclopedia.Playoff Then
                glWebSR.Write("<tr " & fClassName("borderbottom") & ">")
                glWebSR.Write("<td></td>" & vbCr)
                glWebSR.Write("<td></td>" & vbCr)


                For z = 0 To 14
                    Dim s$ = Format(xE.RealStats(z))
                    Select Case z
                    ' The real INN value is printed as stored, without the divide-by-three step
                    ' applied to the replay value.
                    Case 2
                        s = Format(xE.RealStats(z), "####0")
                    Case 9
                        s = Format(xE.RealStats(z), "#0.000")
                    Case 10, 11
                        s = Format(xE.RealStats(z), "#0.00")
                    End Select
                    glWebSR.Write("<td align=right><i>" & s & "</i></td>" & vbCr)
                Next
                glWebSR.Write("</tr>")
            End If
            xE = Nothing
        Next
        ' Closes the tbody and table opened by SetNewStatsHTML, then the stattable box.
        glWebSR.Write("</tbody>" & vbCr)
        glWebSR.Write("</table>" & vbCr)
        Div_Footer_Box(glWebSR)

    End Sub
    ''' <summary>
    ''' Same layout as the career fielding table, with Year and Team cells after the name. Rows come
    ''' from glEncStatsPY_F, and the team text comes from GetYearTeams for that record's year and
    ''' player.
    ''' </summary>
    Public Sub ShowSeasonFieldingHTML()
        Dim s1$ = glData.Encname & " Season Fielding" & fGetRP()
        Dim sPos$()

        If glEncFilter.Pos > 0 Then
            sPos = Split("  Pitcher*  Catcher*  1st Base*  2nd Base*  3rd Base*  Shortstop*  Left Field*  Center Field*  Right Field", "*")
            s1 = s1 & " (" & Trim(sPos(glEncFilter.Pos - 1)) & ")"
        End If
        SetNewStatsHTML(s1)
        For x = 1 To glEncStatsSort.Count - 1
            If glEncyclopedia.RealStats And Not glEncyclopedia.Playoff Then
                If x Mod 20 = 1 Then AddHTMLSeasonFieldingTitle()
            Else
                If x Mod 40 = 1 Then AddHTMLSeasonFieldingTitle()
            End If
            Dim xE As c_EncStats = glEncStatsPY_F(glEncStatsSort(x))

            Dim sName$ = " " & Trim(glEncUID(xE.UID).sName)
            sName = sName & ", " & glEncUID(xE.UID).cName

            Dim sTeam$ = GetYearTeams(xE.Year, xE.UID)
            If glEncyclopedia.RealStats And Not glEncyclopedia.Playoff Then
                glWebSR.Write("<tr>")
            Else
                glWebSR.Write("<tr " & fClassName("borderbottom") & ">")
            End If

            ' Rank, name, year, then team: this order must match the Fielder, Year, Team headings
            ' of AddHTMLSeasonFieldingTitle.
            glWebSR.Write("<td align=right>" & x & ". </td>" & vbCr)
            glWebSR.Write("<td align=left> " & sName & "</td>" & vbCr)
            glWebSR.Write("<td align=center> " & xE.Year & "</td>" & vbCr)
            glWebSR.Write("<td align=left> " & sTeam & "</td>" & vbCr)

            For z = 0 To 14
                Dim s$ = Format(xE.ReplayStats(z))
                Select Case z
                Case 2
                    Dim iR As Integer = Int(xE.ReplayStats(z) / 3)
                    Dim eR As Integer = xE.ReplayStats(z) - iR * 3
                    s = Format(iR + eR / 10, "###0")
                Case 9
                    s = Format(xE.ReplayStats(z), "#0.000")
                Case 10, 11
                    s = Format(xE.ReplayStats(z), "#0.00")
                End Select
                If z = glEncFilter.Sort Then
                    glWebSR.Write("<td align=right>" & "<strong>" & s & "</strong></td>" & vbCr)
                Else
                    glWebSR.Write("<td align=right>" & s & "</td>" & vbCr)
                End If
            Next
            glWebSR.Write("</tr>")

            If glEncyclopedia.RealStats And Not glEncyclopedia.Playoff Then
                ' Four blank cells cover rank, name, year and team, so the italic real values sit
                ' under their replay counterparts.
                glWebSR.Write("<tr " & fClassName("borderbottom") & ">")
                glWebSR.Write("<td></td>" & vbCr)
                glWebSR.Write("<td></td>" & vbCr)
                glWebSR.Write("<td></td>" & vbCr)
                glWebSR.Write("<td></td>" & vbCr)

                For z = 0 To 14
                    Dim s$ = Format(xE.RealStats(z))
                    Select Case z
                    Case 2
                        s = Format(xE.RealStats(z), "####0")
                    Case 9
                        s = Format(xE.RealStats(z), "#0.000")
                    Case 10, 11
                        s = Format(xE.RealStats(z), "#0.00")
                    End Select
                    glWebSR.Write("<td align=right><i>" & s & "</i></td>" & vbCr)
                Next
                glWebSR.Write("</tr>")
            End If
            xE = Nothing
        Next
        glWebSR.Write("</tbody>" & vbCr)
        glWebSR.Write("</table>" & vbCr)
        Div_Footer_Box(glWebSR)
    End Sub
    ''' <summary>
    ''' The title gains " - &lt;franchise name&gt;" when glEncData.FranchiseID is set. Separately,
    ''' the data source switches to glEncStatsPT_B when glEncFilter.Franchise is set; the two
    ''' settings are read independently of each other.
    ''' </summary>
    Public Sub ShowCareerBattingHTML()

        Dim s1$ = ""
        If glEncData.FranchiseID > 0 Then s1 = " - " & glEncFranchise(glEncData.FranchiseID).Name

        SetNewStatsHTML(glData.Encname & " Career Batting" & fGetRP() & s1)

        For x = 1 To glEncStatsSort.Count - 1
            If glEncyclopedia.RealStats And Not glEncyclopedia.Playoff Then
                If x Mod 20 = 1 Then AddHTMLCareerBattingTitle()
            Else
                If x Mod 40 = 1 Then AddHTMLCareerBattingTitle()
            End If

            Dim xE As c_EncStats = glEncStatsP_B(glEncStatsSort(x))
            If glEncFilter.Franchise > 0 Then xE = glEncStatsPT_B(glEncStatsSort(x))

            With xE
                ' The displayed name is the trimmed sName, a comma, then cName.
                Dim sName$ = " " & Trim(glEncUID(.UID).sName)
                sName = sName & ", " & glEncUID(.UID).cName

                If glEncyclopedia.RealStats And Not glEncyclopedia.Playoff Then
                    glWebSR.Write("<tr>")
                Else
                    glWebSR.Write("<tr " & fClassName("borderbottom") & ">")
                End If

                glWebSR.Write("<td align=right>" & x & ". </td>" & vbCr)
                ' Only ranks 1 to 10 link to a player page. The ../players/ path is relative to
                ' the reports folder these pages are written into.
                If x < 11 Then
                    Dim s$ = "<a href=" & Chr(34) & "../players/" & GetEncPLink(.UID) & ".htm" & Chr(34) & ">"
                    glWebSR.Write("<td align=left>" & s & sName & "</a></td>" & vbCr)
                Else
                    glWebSR.Write("<td align=left> " & sName & "</td>" & vbCr)
                End If

                ' 23 stat cells, z = 0..22. BA, OBP, SLG and OPS (13 to 16) use "##.000", so
                ' 0.3126 prints .313 with no leading zero; counting stats use default formatting.
                For z = 0 To 22
                    Dim s$ = Format(.ReplayStats(z))
                    Select Case z
                    Case 13 To 16
                        s = Format(.ReplayStats(z), "##.000")
                    End Select
                    If z = glEncFilter.Sort Then
                        glWebSR.Write("<td align=right>" & "<strong>" & s & "</strong></td>" & vbCr)
                    Else
                        glWebSR.Write("<td align=right>" & s & "</td>" & vbCr)
                    End If

                Next
                glWebSR.Write("</tr>")

                ' The italic real-stats row uses the same formatting as the replay row, behind two
                ' blank alignment cells.
                If glEncyclopedia.RealStats And Not glEncyclopedia.Playoff Then
                    glWebSR.Write("<tr " & fClassName("borderbottom") & ">")
                    glWebSR.Write("<td></td>" & vbCr)
                    glWebSR.Write("<td></td>" & vbCr)

                    For z = 0 To 22
                        Dim s$ = Format(.RealStats(z))
                        Select Case z
                        Case 13 To 16
                            s = Format(.RealStats(z), "##.000")
                        End Select
                        glWebSR.Write("<td align=right><i>" & s & "</i></td>" & vbCr)

                    Next
                    glWebSR.Write("</tr>")
                End If
            End With
            xE = Nothing
        Next
        glWebSR.Write("</tbody>" & vbCr)
        glWebSR.Write("</table>" & vbCr)
        Div_Footer_Box(glWebSR)
    End Sub
    ''' <summary>
    ''' Year is centered at 0.4 units and Team is left-aligned at 0.6 units (100 / 11.36 * 0.6 =
    ''' 5.28, printed 5.3%). Both sit between Batter and the 23 stat headings.
    ''' </summary>
    Public Sub AddHTMLSeasonBattingTitle()
        Dim s() As String = Split("*Batter*Year*Team*G*PA*AB*R*H*2B*3B*HR*RBI*SB*CS*BB*SO*BA*OBP*SLG*OPS*TB*GDP*HBP*SH*SF*IBB", "*")
        glWebSR.Write("<tr" & fClassName("boxhead") & ">")
        For y = 0 To UBound(s)
            Select Case y
            Case 1
                glWebSR.Write("<td align=left width=" & Chr(34) & Format(100 / 11.36 * 1.2, "###.0") & "%" & Chr(34) & ">" & "<strong>" & s(y) & "</strong></td>" & vbCr)
            Case 3
                glWebSR.Write("<td align=left width=" & Chr(34) & Format(100 / 11.36 * 0.6, "###.0") & "%" & Chr(34) & ">" & "<strong>" & s(y) & "</strong></td>" & vbCr)
            Case 2
                glWebSR.Write("<td align=center width=" & Chr(34) & Format(100 / 11.36 * 0.4, "###.0") & "%" & Chr(34) & ">" & "<strong>" & s(y) & "</strong></td>" & vbCr)
            Case Else
                glWebSR.Write("<td align=right width=" & Chr(34) & Format(100 / 11.36 * 0.4, "###.0") & "%" & Chr(34) & ">" & "<strong>" & s(y) & "</strong></td>" & vbCr)
            End Select
        Next y
        glWebSR.Write("</tr>")
    End Sub
    ''' <summary>
    ''' Season rows always come from glEncStatsPY_B; unlike the career view there is no switch to a
    ''' team collection. The title still shows the franchise name when glEncData.FranchiseID is set.
    ''' </summary>
    Public Sub ShowSeasonBattingHTML()

        Dim s1$ = ""
        If glEncData.FranchiseID > 0 Then s1 = " - " & glEncFranchise(glEncData.FranchiseID).Name

        SetNewStatsHTML(glData.Encname & " Season Batting" & fGetRP() & s1)

        For x = 1 To glEncStatsSort.Count - 1
            If glEncyclopedia.RealStats And Not glEncyclopedia.Playoff Then
                If x Mod 20 = 1 Then AddHTMLSeasonBattingTitle()
            Else
                If x Mod 40 = 1 Then AddHTMLSeasonBattingTitle()
            End If

            Dim xE As c_EncStats = glEncStatsPY_B(glEncStatsSort(x))

            With xE
                Dim sName$ = " " & Trim(glEncUID(.UID).sName)
                sName = sName & ", " & glEncUID(.UID).cName

                ' GetYearTeams is given the record's year and player id; its text fills the Team
                ' column.
                Dim sTeam$ = GetYearTeams(xE.Year, xE.UID)
                If glEncyclopedia.RealStats And Not glEncyclopedia.Playoff Then
                    glWebSR.Write("<tr>")
                Else
                    glWebSR.Write("<tr " & fClassName("borderbottom") & ">")
                End If

                glWebSR.Write("<td align=right>" & x & ". </td>" & vbCr)
                If x < 11 Then
                    Dim s$ = "<a href=" & Chr(34) & "../players/" & GetEncPLink(.UID) & ".htm" & Chr(34) & ">"
                    glWebSR.Write("<td align=left>" & s & sName & "</a></td>" & vbCr)
                Else
                    glWebSR.Write("<td align=left> " & sName & "</td>" & vbCr)
                End If
                ' Year and team follow the linked or plain name, matching the Batter, Year, Team
                ' heading order.
                glWebSR.Write("<td align=center> " & xE.Year & "</td>" & vbCr)
                glWebSR.Write("<td align=left> " & sTeam & "</td>" & vbCr)

                For z = 0 To 22
                    Dim s$ = Format(.ReplayStats(z))
                    Select Case z
                    Case 13 To 16
                        s = Format(.ReplayStats(z), "##.000")
                    End Select

                    If z = glEncFilter.Sort Then
                        glWebSR.Write("<td align=right>" & "<strong>" & s & "</strong></td>" & vbCr)
                    Else
                        glWebSR.Write("<td align=right>" & s & "</td>" & vbCr)
                    End If

                Next
                glWebSR.Write("</tr>")

                ' Four blank cells align the italic real row under the stat columns.
                If glEncyclopedia.RealStats And Not glEncyclopedia.Playoff Then
                    glWebSR.Write("<tr " & fClassName("borderbottom") & ">")
                    glWebSR.Write("<td></td>" & vbCr)
                    glWebSR.Write("<td></td>" & vbCr)
                    glWebSR.Write("<td></td>" & vbCr)
                    glWebSR.Write("<td></td>" & vbCr)

                    For z = 0 To 22
                        Dim s$ = Format(.RealStats(z))
                        Select Case z
                        Case 13 To 16
                            s = Format(.RealStats(z), "##.000")
                        End Select
                        glWebSR.Write("<td align=right><i>" & s & "</i></td>" & vbCr)

                    Next
                    glWebSR.Write("</tr>")
                End If
            End With
            xE = Nothing
        Next
        glWebSR.Write("</tbody>" & vbCr)
        glWebSR.Write("</table>" & vbCr)
        Div_Footer_Box(glWebSR)
    End Sub
    ''' <summary>
    ''' Uses 11.76 as the width total: the name column is 100 / 11.76 * 1.2 = 10.20, printed 10.2%,
    ''' and the others 3.40, printed 3.4%. After the blank and Pitcher cells come 25 stat headings
    ''' in ReplayStats order: W is 0, W-L% 2, ERA 3, IP 10, SO 17, and WHIP, K/BB and K/9 are 22 to
    ''' 24.
    ''' </summary>
    Public Sub AddHTMLCareerPitchingtitle()
        Dim s() As String = Split("*Pitcher*W*L*W-L%*ERA*G*GS*GF*CG*SHO*SV*IP*H*R*ER*HR*BB*IBB*SO*HBP*BK*WP*BF*WHIP*K/BB*K/9", "*")
        glWebSR.Write("<tr" & fClassName("boxhead") & ">")
        For y = 0 To UBound(s)
            Select Case y
            Case 1
                glWebSR.Write("<td align=left width=" & Chr(34) & Format(100 / 11.76 * 1.2, "###.0") & "%" & Chr(34) & ">" & "<strong>" & s(y) & "</strong></td>" & vbCr)
            Case Else
                glWebSR.Write("<td align=right width=" & Chr(34) & Format(100 / 11.76 * 0.4, "###.0") & "%" & Chr(34) & ">" & "<strong>" & s(y) & "</strong></td>" & vbCr)
            End Select
        Next y
        glWebSR.Write("</tr>")
    End Sub
    ''' <summary>
    ''' Career pitching rows come from glEncStatsP_P, or from glEncStatsPT_P when
    ''' glEncFilter.Franchise is set. Each row has 25 stat cells.
    ''' </summary>
    Public Sub ShowCareerPitchingHTML()

        Dim s1$ = ""
        If glEncData.FranchiseID > 0 Then s1 = " - " & glEncFranchise(glEncData.FranchiseID).Name

        SetNewStatsHTML(glData.Encname & " Career Pitching" & fGetRP() & s1)

        For x = 1 To glEncStatsSort.Count - 1
            If glEncyclopedia.RealStats And Not glEncyclopedia.Playoff Then
                If x Mod 20 = 1 Then AddHTMLCareerPitchingtitle()
            Else
                If x Mod 40 = 1 Then AddHTMLCareerPitchingtitle()
            End If
            Dim xE As c_EncStats = glEncStatsP_P(glEncStatsSort(x))
            If glEncFilter.Franchise > 0 Then xE = glEncStatsPT_P(glEncStatsSort(x))

            With xE
                Dim sName$ = " " & Trim(glEncUID(.UID).sName)
                sName = sName & ", " & glEncUID(.UID).cName

                If glEncyclopedia.RealStats And Not glEncyclopedia.Playoff Then
                    glWebSR.Write("<tr>")
                Else
                    glWebSR.Write("<tr " & fClassName("borderbottom") & ">")
                End If
                glWebSR.Write("<td align=right>" & x & ". </td>" & vbCr)
                If x < 11 Then
                    Dim s$ = "<a href=" & Chr(34) & "../players/" & GetEncPLink(.UID) & ".htm" & Chr(34) & ">"
                    glWebSR.Write("<td align=left>" & s & sName & "</a></td>" & vbCr)
                Else
                    glWebSR.Write("<td align=left> " & sName & "</td>" & vbCr)
                End If
                For z = 0 To 24
                    Dim s$ = Format(.ReplayStats(z))
                    Select Case z
                    ' W-L% prints with three decimals and no leading zero, so 0.6 becomes .600.
                    Case 2
                        s = Format(.ReplayStats(z), "###.000")
                    Case 10
                        Dim iR As Integer = Int(.ReplayStats(z) / 3)
                        Dim eR As Integer = .ReplayStats(z) - iR * 3
                        s = Format(iR + eR / 10, "###0.0")
                        ' The displayed IP is the replay value divided by three and rounded to a
                        ' whole number: 301 gives 100.33 and prints 100.
                        s = Format(Math.Round(.ReplayStats(z) / 3), "###0")
                    ' ERA and the three ratio columns (WHIP, K/BB, K/9) get two decimals, e.g.
                    ' 3.456 prints 3.46.
                    Case 3, 22, 23, 24
                        s = Format(.ReplayStats(z), "#0.00")
                    End Select
                    If z = glEncFilter.Sort Then
                        glWebSR.Write("<td align=right>" & "<strong>" & s & "</strong></td>" & vbCr)
                    Else
                        glWebSR.Write("<td align=right>" & s & "</td>" & vbCr)
                    End If
                Next
                glWebSR.Write("</tr>")
                If glEncyclopedia.RealStats And Not glEncyclopedia.Playoff Then
                    glWebSR.Write("<tr " & fClassName("borderbottom") & ">")
                    glWebSR.Write("<td></td>" & vbCr)
                    glWebSR.Write("<td></td>" & vbCr)
                    For z = 0 To 24
                        Dim s$ = Format(.RealStats(z))
                        Select Case z
                        Case 2
                            s = Format(.RealStats(z), "###.000")
                        Case 10
                            Dim iR As Integer = Int(.RealStats(z) / 3)
                            Dim eR As Integer = .RealStats(z) - iR * 3
                            s = Format(iR + eR / 10, "###0.0")
                            ' In the real row, IP is the stored value itself, formatted as a whole
                            ' number.
                            s = Format(.RealStats(z), "###0")
                        Case 3, 22, 23, 24
                            s = Format(.RealStats(z), "#0.00")
                        End Select

                        glWebSR.Write("<td align=right><i>" & s & "</i></td>" & vbCr)
                    Next
                    glWebSR.Write("</tr>")
                End If
            End With
            xE = Nothing
        Next

        glWebSR.Write("</tbody>" & vbCr)
        glWebSR.Write("</table>" & vbCr)
        Div_Footer_Box(glWebSR)
    End Sub
    ''' <summary>
    ''' Same widths on the 11.76 basis. Year is centered at 0.4 units and Team is left-aligned at
    ''' 0.6 units (100 / 11.76 * 0.6 = 5.10, printed 5.1%).
    ''' </summary>
    Public Sub AddHTMLSeasonPitchingTitle()
        glWebSR.Write("<tr" & fClassName("boxhead") & ">")
        Dim s() As String = Split("*Pitcher*Year*Team*W*L*W-L%*ERA*G*GS*GF*CG*SHO*SV*IP*H*R*ER*HR*BB*IBB*SO*HBP*BK*WP*BF*WHIP*K/BB*K/9", "*")
        For y = 0 To UBound(s)
            Select Case y
            Case 1
                glWebSR.Write("<td align=left width=" & Chr(34) & Format(100 / 11.76 * 1.2, "###.0") & "%" & Chr(34) & ">" & "<strong>" & s(y) & "</strong></td>" & vbCr)
            Case 2
                glWebSR.Write("<td align=center width=" & Chr(34) & Format(100 / 11.76 * 0.4, "###.0") & "%" & Chr(34) & ">" & "<strong>" & s(y) & "</strong></td>" & vbCr)
            Case 3
                glWebSR.Write("<td align=left width=" & Chr(34) & Format(100 / 11.76 * 0.6, "###.0") & "%" & Chr(34) & ">" & "<strong>" & s(y) & "</strong></td>" & vbCr)

            Case Else
                glWebSR.Write("<td align=right width=" & Chr(34) & Format(100 / 11.76 * 0.4, "###.0") & "%" & Chr(34) & ">" & "<strong>" & s(y) & "</strong></td>" & vbCr)
            End Select
        Next y
        glWebSR.Write("</tr>")
    End Sub
    ''' <summary>
    ''' Season pitching rows come from glEncStatsPY_P, with year and team cells after the name. The
    ''' stat formatting matches the career pitching page.
    ''' </summary>
    Public Sub ShowSeasonPitchingHTML()
        Dim s1$ = ""
        If glEncData.FranchiseID > 0 Then s1 = " - " & glEncFranchise(glEncData.FranchiseID).Name

        SetNewStatsHTML(glData.Encname & " Season Pitching" & fGetRP() & s1)

        For x = 1 To glEncStatsSort.Count - 1
            If glEncyclopedia.RealStats And Not glEncyclopedia.Playoff Then
                If x Mod 20 = 1 Then AddHTMLSeasonPitchingTitle()
            Else
                If x Mod 40 = 1 Then AddHTMLSeasonPitchingTitle()
            End If
            Dim xE As c_EncStats = glEncStatsPY_P(glEncStatsSort(x))

            With xE
                Dim sName$ = " " & Trim(glEncUID(.UID).sName)
                sName = sName & ", " & glEncUID(.UID).cName

                ' The team text for the record's year and player comes from GetYearTeams.
                Dim sTeam$ = GetYearTeams(xE.Year, xE.UID)
                If glEncyclopedia.RealStats And Not glEncyclopedia.Playoff Then
                    glWebSR.Write("<tr>")
                Else
                    glWebSR.Write("<tr " & fClassName("borderbottom") & ">")
                End If
                glWebSR.Write("<td align=right>" & x & ". </td>" & vbCr)
                If x < 11 Then
                    Dim s$ = "<a href=" & Chr(34) & "../players/" & GetEncPLink(.UID) & ".htm" & Chr(34) & ">"
                    glWebSR.Write("<td align=left>" & s & sName & "</a></td>" & vbCr)
                Else
                    glWebSR.Write("<td align=left> " & sName & "</td>" & vbCr)
                End If
                glWebSR.Write("<td align=center> " & xE.Year & "</td>" & vbCr)
                glWebSR.Write("<td align=left> " & sTeam & "</td>" & vbCr)

                For z = 0 To 24
                    Dim s$ = Format(.ReplayStats(z))
                    Select Case z
                    Case 2
                        s = Format(.ReplayStats(z), "###.000")
                    Case 10
                        Dim iR As Integer = Int(.ReplayStats(z) / 3)
                        Dim eR As Integer = .ReplayStats(z) - iR * 3
                        s = Format(iR + eR / 10, "###0.0")
                        s = Format(Math.Round(.ReplayStats(z) / 3), "###0")
                    Case 3, 22, 23, 24
                        s = Format(.ReplayStats(z), "#0.00")
                    End Select
                    If z = glEncFilter.Sort Then
                        glWebSR.Write("<td align=right>" & "<strong>" & s & "</strong></td>" & vbCr)
                    Else
                        glWebSR.Write("<td align=right>" & s & "</td>" & vbCr)
                    End If
                Next
                glWebSR.Write("</tr>")
                ' Four blank cells cover rank, name, year and team in the italic real row.
                If glEncyclopedia.RealStats And Not glEncyclopedia.Playoff Then
                    glWebSR.Write("<tr " & fClassName("borderbottom") & ">")
                    glWebSR.Write("<td></td>" & vbCr)
                    glWebSR.Write("<td></td>" & vbCr)
                    glWebSR.Write("<td></td>" & vbCr)
                    glWebSR.Write("<td></td>" & vbCr)
                    For z = 0 To 24
                        Dim s$ = Format(.RealStats(z))
                        Select Case z
                        Case 2
                            s = Format(.RealStats(z), "###.000")
                        Case 10
                            Dim iR As Integer = Int(.RealStats(z) / 3)
                            Dim eR As Integer = .RealStats(z) - iR * 3
                            s = Format(iR + eR / 10, "###0.0")
                            s = Format(.RealStats(z), "###0")
                        Case 3, 22, 23, 24
                            s = Format(.RealStats(z), "#0.00")
                        End Select
                        glWebSR.Write("<td align=right><i>" & s & "</i></td>" & vbCr)
                    Next
                    glWebSR.Write("</tr>")
                End If
            End With
            xE = Nothing
        Next
        glWebSR.Write("</tbody>" & vbCr)
        glWebSR.Write("</table>" & vbCr)
        Div_Footer_Box(glWebSR)
    End Sub
    ''' <summary>
    ''' Builds the full report set: career and season pages for AVG, HR and RBI batting, ERA, W and
    ''' K pitching, and ten fielding pages each for career and season, 32 files in all. Every page
    ''' goes through the same sequence: open the file into glWebFS, wrap it in glWebSR, write the
    ''' page head and wrapper box, reset glEncFilter, gather stats, render, close.
    ''' </summary>
    Public Sub WebEncCareerStats()
        ' The folder name is the lower-cased, trimmed encyclopedia name, with "_playoffs" appended
        ' for playoff stats so the two sets of pages land in separate folders.
        Dim uName$ = LCase(Trim(glData.Encname))
        If glEncyclopedia.Playoff Then uName = uName & "_playoffs"

        CheckENCHTML(uName)
        ' Clearing FranchiseID keeps the franchise suffix out of every title written here.
        glEncData.FranchiseID = 0
        glEncData.PlayerID = 0
        ' Every page is written into <name>\reports\; the ../players/ links in the renderers are
        ' relative to this folder.
        Dim basePath$ = glUserPath & "ENCHTML\" & uName & "\reports\"
        SaveEncAssets(glUserPath & "ENCHTML\" & uName)
        For x = 1 To 3
            Dim v$ = "career_avg"
            If x = 2 Then v = "career_hr"
            If x = 3 Then v = "career_rbi"
            OpenWebFile(glWebFS, basePath & v & ".htm")
            ' The renderers write only to the shared glWebSR, so it must wrap this file's stream
            ' before anything is rendered.
            glWebSR = New StreamWriter(glWebFS)
            LoadEncHTMLHeader(False)
            Column_Header_Box("wrapper", "", glWebSR)
            ' A fresh filter for each page drops the previous page's Sort and Pos. In batting
            ' column order, Sort 13 is BA, 7 is HR and 8 is RBI, matching the file names.
            glEncFilter = New c_EncFilter
            Select Case x
            Case 1
                glEncFilter.Sort = 13
                GetBatterStats()
                ShowCareerBattingHTML()
            Case 2
                glEncFilter.Sort = 7
                GetBatterStats()
                ShowCareerBattingHTML()
            Case 3
                glEncFilter.Sort = 8
                GetBatterStats()
                ShowCareerBattingHTML()
            End Select
            Web_Close_PBP(glWebSR)

            ' Closing the writer first flushes its buffered text into the file. Both globals are
            ' then cleared before the next page opens its own.
            glWebSR.Close()
            glWebFS.Close()
            glWebSR = Nothing
            glWebFS = Nothing
        Next
        ' The same three batting sorts, applied to single-season records through
        ' GetBatterStatsSeason and ShowSeasonBattingHTML.
        For x = 1 To 3
            Dim v$ = "season_avg"
            If x = 2 Then v = "season_hr"
            If x = 3 Then v = "season_rbi"
            OpenWebFile(glWebFS, basePath & v & ".htm")
            glWebSR = New StreamWriter(glWebFS)
            LoadEncHTMLHeader(False)
            Column_Header_Box("wrapper", "", glWebSR)
            glEncFilter = New c_EncFilter
            Select Case x
            Case 1
                glEncFilter.Sort = 13
                GetBatterStatsSeason()
                ShowSeasonBattingHTML()
            Case 2
                glEncFilter.Sort = 7
                GetBatterStatsSeason()
                ShowSeasonBattingHTML()
            Case 3
                glEncFilter.Sort = 8
                GetBatterStatsSeason()
                ShowSeasonBattingHTML()
            End Select
            Web_Close_PBP(glWebSR)

            glWebSR.Close()
            glWebFS.Close()
            glWebSR = Nothing
            glWebFS = Nothing
        Next
        For x = 1 To 3
            Dim v$ = "career_era"
            If x = 2 Then v = "career_w"
            If x = 3 Then v = "career_k"
            OpenWebFile(glWebFS, basePath & v & ".htm")
            glWebSR = New StreamWriter(glWebFS)
            LoadEncHTMLHeader(False)
            Column_Header_Box("wrapper", "", glWebSR)

            glEncFilter = New c_EncFilter
            Select Case x
            Case 1
                ' Pitching sorts: 3 is ERA, 0 is W and 17 is SO, matching the era, w and k file
                ' names.
                glEncFilter.Sort = 3
            Case 2
                glEncFilter.Sort = 0
            Case 3
                glEncFilter.Sort = 17
            End Select
            GetPitcherStats()
            ShowCareerPitchingHTML()
            Web_Close_PBP(glWebSR)

            glWebSR.Close()
            glWebFS.Close()
            glWebSR = Nothing
            glWebFS = Nothing
        Next
        ' The same three pitching sorts, applied to single-season records.
        For x = 1 To 3
            Dim v$ = "season_era"
            If x = 2 Then v = "season_w"
            If x = 3 Then v = "season_k"
            OpenWebFile(glWebFS, basePath & v & ".htm")
            glWebSR = New StreamWriter(glWebFS)
            LoadEncHTMLHeader(False)
            Column_Header_Box("wrapper", "", glWebSR)
            glEncFilter = New c_EncFilter

            Select Case x
            Case 1
                glEncFilter.Sort = 3
            Case 2
                glEncFilter.Sort = 0
            Case 3
                glEncFilter.Sort = 17
            End Select
            GetPitcherStatsSeason()
            ShowSeasonPitchingHTML()
            Web_Close_PBP(glWebSR)

            glWebSR.Close()
            glWebFS.Close()
            glWebSR = Nothing
            glWebFS = Nothing
        Next

        For x = 0 To 9
            ' Takes two characters per position from the string: x = 1 gives "p", x = 2 "c", x = 3
            ' "1b", up to x = 9 "rf". For x = 0 it picks the two leading blanks, which Trim
            ' removes, and with Pos 0 the renderer adds no position to the title.
            Dim p$ = LCase(Trim(Mid("  P C 1B2B3BSSLFCFRF", 2 * x + 1, 2)))
            Dim Link$ = "career_fielding_" & p


            OpenWebFile(glWebFS, basePath & Link & ".htm")
            glWebSR = New StreamWriter(glWebFS)
            LoadEncHTMLHeader(False)
            Column_Header_Box("wrapper", "", glWebSR)
            glEncFilter = New c_EncFilter
            glEncFilter.Pos = x
            ' Sort 9 is FP in fielding column order, so every fielding page bolds fielding
            ' percentage.
            glEncFilter.Sort = 9
            GetFielderStats()
            ShowCareerFieldingHTML()
            Web_Close_PBP(glWebSR)

            glWebSR.Close()
            glWebFS.Close()
            glWebSR = Nothing
            glWebFS = Nothing
        Next
        ' The same ten position pages for single seasons, using the season fielder data and the
        ' season renderer.
        For x = 0 To 9
            Dim p$ = LCase(Trim(Mid("  P C 1B2B3BSSLFCFRF", 2 * x + 1, 2)))
            Dim Link$ = "season_fielding_" & p

            OpenWebFile(glWebFS, basePath & Link & ".htm")
            glWebSR = New StreamWriter(glWebFS)
            LoadEncHTMLHeader(False)
            Column_Header_Box("wrapper", "", glWebSR)
            glEncFilter = New c_EncFilter
            glEncFilter.Pos = x
            glEncFilter.Sort = 9
            GetFielderStatsSeason()
            ShowSeasonFieldingHTML()
            Web_Close_PBP(glWebSR)

            glWebSR.Close()
            glWebFS.Close()
            glWebSR = Nothing
            glWebFS = Nothing
        Next

    End Sub
End Module
