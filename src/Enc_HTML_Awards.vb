''' <summary>
''' Generates the encyclopedia's award and leader pages as HTML tables, one page per award code or
''' fielding position. Each Enc…Awards driver loops over a fixed set of Sort codes. For each code it
''' builds a fresh glEncFilter whose Sort and Pos share that code, calls the matching GetEncAwards
''' routine, then calls the matching Show routine. A Show routine reads glEncFilter.Sort,
''' glEncStatsSort and its stats array, opens a page named awards_ plus the code, writes numbered
''' rows with a header repeated every 40 rows, and closes the page. When real stats are kept outside
''' playoffs, each player gets a second, italic row of real figures under the replay row.
''' </summary>
Module Enc_HTML_Awards

    ''' <summary>
    ''' Produces five batting pages, using the same codes that ShowEncHTMLAwardsBatting gives titles
    ''' to.
    ''' </summary>
    Public Sub EncHTMLBattingAwards()
        Dim a As Integer

        For a = 1 To 5 Step 1
            ' A new filter on each pass keeps settings from the previous award from carrying into
            ' the next one.
            glEncFilter = New c_EncFilter

            ' Takes two digits per pass from the code string: a=1 reads characters 1-2 and gives
            ' 1, a=3 reads characters 5-6 and gives 14, so the passes use 1, 3, 14, 15 and 16.
            glEncFilter.Sort = Val(Mid("0103141516", 1 + ((a - 1) * 2), 2))
            ' Pos gets the same code as Sort; the Show routines here read only Sort.
            glEncFilter.Pos = glEncFilter.Sort

            ' The Get call comes first because the Show routine lists whatever rows glEncStatsSort
            ' holds for the current filter.
            GetEncAwardsB()
            ShowEncHTMLAwardsBatting()
        Next a


    End Sub
    ''' <summary>
    ''' Produces five pitching pages, using the codes that ShowEncHTMLAwardsPitching gives titles
    ''' to.
    ''' </summary>
    Public Sub EncHTMLPitchingAwards()
        Dim a As Integer

        For a = 1 To 5 Step 1
            glEncFilter = New c_EncFilter

            ' Same two-digit slicing as for batting, so the passes use 2, 4, 17, 18 and 19.
            glEncFilter.Sort = Val(Mid("0204171819", 1 + ((a - 1) * 2), 2))
            glEncFilter.Pos = glEncFilter.Sort

            GetEncAwardsP()
            ShowEncHTMLAwardsPitching()
        Next a


    End Sub
    Public Sub EncHTMLFieldingAwards()
        Dim a As Integer

        ' Sort runs from 5 to 13, nine values that ShowEncHTMLAwardsFielding maps to its nine
        ' position names by subtracting 5.
        For a = 5 To 13 Step 1
            glEncFilter = New c_EncFilter

            glEncFilter.Sort = a
            glEncFilter.Pos = glEncFilter.Sort

            GetEncAwardsF()
            ShowEncHTMLAwardsFielding()
        Next a


    End Sub

    ''' <summary>
    ''' Writes one 28-cell header row that lines up with each batting row: five leading cells plus
    ''' 23 stat cells, indexes 0 to 22.
    ''' </summary>
    Public Sub AddHTMLAwardsBattingTitle()
        Dim s As String
        Dim sT() As String

        glWebSR.Write("<tr " & fClassName("boxhead") & ">")


        ' The leading * makes sT(0) empty, so the first cell is a blank header over the rank
        ' column, and Lg sits over the cell that shows the award's Conf value.
        sT = Split("*Batter*Year*Lg*Team*G*PA*AB*R*H*2B*3B*HR*RBI*SB*CS*BB*SO*BA*OBP*SLG*OPS*TB*GDP*HBP*SH*SF*IBB", "*")
        For a = 0 To UBound(sT)
            ' Widths are percentages: 250/22 formats as 11.4 for the name column, 250/33 as 7.6
            ' for the team column, and 250/66 as 3.8 for every other column.
            Select Case a
                Case 1
                    s = "<td align=left width=""" & Format(250 / 22, "###.0") & "%""><strong>" & sT(a) & "</strong></td>" & vbCr
                Case 4
                    s = "<td align=left width=""" & Format(250 / 33, "###.0") & "%""><strong>" & sT(a) & "</strong></td>" & vbCr
                Case 2, 3
                    s = "<td align=center width=""" & Format(250 / 66, "###.0") & "%""><strong>" & sT(a) & "</strong></td>" & vbCr
                Case Else
                    s = "<td align=right width=""" & Format(250 / 66, "###.0") & "%""><strong>" & sT(a) & "</strong></td>" & vbCr
            End Select
            glWebSR.Write(s)
        Next a
        glWebSR.Write("</tr>")
    End Sub
    ''' <summary>
    ''' Same layout as the batting header but with 30 cells: five leading cells plus 25 pitching
    ''' stats, indexes 0 to 24.
    ''' </summary>
    Public Sub AddHTMLAwardsPitchingTitle()
        Dim a As Integer
        Dim s As String
        Dim sT() As String

        glWebSR.Write("<tr " & fClassName("boxhead") & ">")


        sT = Split("*Pitcher*Year*Lg*  Team*W*L*W-L%*ERA*G*GS*GF*CG*SHO*SV*IP*H*R*ER*HR*BB*IBB*SO*HBP*BK*WP*BF*WHIP*K/BB*K/9", "*")
        For a = 0 To UBound(sT)
            Select Case a
                Case 1
                    s = "<td align=left width=""" & Format(250 / 22, "###.0") & "%""><strong>" & sT(a) & "</strong></td>" & vbCr
                Case 4
                    s = "<td align=left width=""" & Format(250 / 33, "###.0") & "%""><strong>" & sT(a) & "</strong></td>" & vbCr
                Case 2, 3
                    s = "<td align=center width=""" & Format(250 / 66, "###.0") & "%""><strong>" & sT(a) & "</strong></td>" & vbCr
                Case Else
                    s = "<td align=right width=""" & Format(250 / 66, "###.0") & "%""><strong>" & sT(a) & "</strong></td>" & vbCr
            End Select
            glWebSR.Write(s)
        Next a
        glWebSR.Write("</tr>")
    End Sub
    ''' <summary>
    ''' Same layout with 20 cells: five leading cells plus 15 fielding stats, indexes 0 to 14.
    ''' </summary>
    Public Sub AddHTMLAwardsFieldingTitle()
        Dim a As Integer
        Dim s As String
        Dim sT() As String

        glWebSR.Write("<tr " & fClassName("boxhead") & ">")


        sT = Split("*Fielder*Year*Lg*  Team*G*GS*INN*PO*A*E*TC*DP*PB*FP*RF9*RFg*SB*CS*PKO", "*")
        For a = 0 To UBound(sT)
            Select Case a
                Case 1
                    s = "<td align=left width=""" & Format(250 / 22, "###.0") & "%""><strong>" & sT(a) & "</strong></td>" & vbCr
                Case 4
                    s = "<td align=left width=""" & Format(250 / 33, "###.0") & "%""><strong>" & sT(a) & "</strong></td>" & vbCr
                Case 2, 3
                    s = "<td align=center width=""" & Format(250 / 66, "###.0") & "%""><strong>" & sT(a) & "</strong></td>" & vbCr
                Case Else
                    s = "<td align=right width=""" & Format(250 / 66, "###.0") & "%""><strong>" & sT(a) & "</strong></td>" & vbCr
            End Select
            glWebSR.Write(s)
        Next a
        glWebSR.Write("</tr>")
    End Sub

    ''' <summary>
    ''' Writes one fielding page for the position in glEncFilter.Sort, which must lie between 5 and
    ''' 13 for the sT2 lookup to stay in range.
    ''' </summary>
    Public Sub ShowEncHTMLAwardsFielding()
        Dim a As Integer
        Dim b As Integer

        Dim sT As String = glData.Encname & " MVP - "
        Dim sT2() As String = Split("Pitcher*Catcher*1st Base*2nd Base*3rd Base*Shortstop*Left Field*Center Field*Right Field", "*")

        ' Sort 5 picks sT2(0), Pitcher, and Sort 13 picks sT2(8), Right Field.
        sT = sT & " (" & Trim(sT2(glEncFilter.Sort - 5)) & ")"

        ' The page name is awards_ plus the Sort code, so each position gets its own page,
        ' awards_5 to awards_13.
        OpenEncHTML("reports", "awards_" & glEncFilter.Sort, sT, False)

        ' Starts at index 1, so entry 0 of glEncStatsSort is never listed; the loop index also
        ' serves as the rank printed in the first cell.
        For a = 1 To glEncStatsSort.Count - 1
            With glEncStatsPY_F(glEncStatsSort(a))
                ' The header row is written before rows 1, 41, 81 and so on, which repeats it
                ' every 40 players.
                If (a Mod 40) = 1 Then AddHTMLAwardsFieldingTitle()
                sT = " " & Trim(glEncUID(.UID).sName)
                sT = sT & ", " & glEncUID(.UID).cName
                Dim sTY As String = "  " & GetYearTeams(.Year, .UID)

                Dim sArad As String = ""
                ' Scans every award the player holds. An award whose Type equals this page's Sort
                ' code and whose Year matches the row supplies its Conf text, and a later match
                ' replaces an earlier one. The cell stays empty when nothing matches.
                For b = 0 To glEncUID(.UID).Awards.Count - 1
                    If glEncFilter.Sort = glEncUID(.UID).Awards(b).Type Then
                        If .Year = glEncUID(.UID).Awards(b).Year Then sArad = glEncUID(.UID).Awards(b).Conf

                    End If
                Next b


                ' When a real-stats row will follow, the first row gets no border, so the
                ' borderbottom line falls under the pair; otherwise the single row carries the
                ' border.
                If glEncyclopedia.RealStats = True And glEncyclopedia.Playoff = False Then
                    glWebSR.Write("<tr>")
                Else
                    glWebSR.Write("<tr " & fClassName("borderbottom") & ">")
                End If

                glWebSR.Write("<td align=right>" & a & ". </td>" & vbCr)
                ' The link is relative to the reports folder and points into the sibling players
                ' folder that CheckENCHTML creates.
                Dim sA As String = "<a href=""../players/" & GetEncPLink(.UID) & ".htm"">"
                glWebSR.Write("<td align=left>" & sA & sT & "</a></td>" & vbCr)
                glWebSR.Write("<td align=center>" & .Year & "</td>" & vbCr)
                glWebSR.Write("<td align=center>" & sArad & "</td>" & vbCr)
                glWebSR.Write("<td align=left>" & sTY & "</td>" & vbCr)
                Dim sB As String
                'First line
                For b2 = 0 To 14
                    sB = ""
                    ' Bolds the stat column whose index equals Sort, so Sort 5 bolds column 5.
                    If b2 = glEncFilter.Sort Then
                        sB = "B"
                    End If
                    Dim sSS As String = Format(.ReplayStats(b2))
                    Select Case b2
                        ' Index 2 is split into whole thirds and a remainder: 100 gives 33 and 1,
                        ' so 33.1, which the ###0 format prints as 33.
                        Case 2
                            Dim iI As Integer = Int(.ReplayStats(b2) / 3)
                            Dim iJ As Integer = .ReplayStats(b2) - (iI * 3)
                            sSS = Format(iI + (iJ / 10), "###0")
                        ' Index 9 gets three decimals and indexes 10 and 11 get two; every other
                        ' index goes through Format with no pattern.
                        Case 9
                            sSS = Format(.ReplayStats(b2), "#0.000")
                        Case 10, 11
                            sSS = Format(.ReplayStats(b2), "#0.00")
                    End Select
                    If sB = "B" Then
                        glWebSR.Write("<td align=right><strong>" & sSS & "</strong></td>" & vbCr)
                    Else
                        glWebSR.Write("<td align=right>" & sSS & "</td>" & vbCr)
                    End If
                Next b2
                glWebSR.Write("</tr>")

                ' The second row has five empty cells under rank, name, year, Conf and team,
                ' followed by the real figures in italics.
                If glEncyclopedia.RealStats = True And glEncyclopedia.Playoff = False Then
                    glWebSR.Write("<tr " & fClassName("borderbottom") & ">")

                    glWebSR.Write("<td align=right></td>" & vbCr)
                    glWebSR.Write("<td align=right></td>" & vbCr)
                    glWebSR.Write("<td align=right></td>" & vbCr)
                    glWebSR.Write("<td align=right></td>" & vbCr)
                    glWebSR.Write("<td align=right></td>" & vbCr)
                    For b2 = 0 To 14
                        Dim sB2 As String = "I"

                        Dim sSS As String = Format(.RealStats(b2))
                        Select Case b2
                            ' Unlike the replay row, the real value at index 2 is printed
                            ' directly, with no split into thirds.
                            Case 2
                                sSS = Format(.RealStats(b2), "####0")
                            Case 9
                                sSS = Format(.RealStats(b2), "#0.000")
                            Case 10, 11
                                sSS = Format(.RealStats(b2), "#0.00")
                        End Select
                        If sB2 = "B" Then
                            glWebSR.Write("<td align=right><strong><i>" & sSS & "</i></strong></td>" & vbCr)
                        Else
                            glWebSR.Write("<td align=right><i>" & sSS & "</i></td>" & vbCr)
                        End If
                    Next b2
                    glWebSR.Write("</tr>")
                End If

            End With
        Next a

        ' Closes the page that OpenEncHTML opened above, so each pass of EncHTMLFieldingAwards
        ' finishes its own page.
        CloseEncHTML()
    End Sub
    ''' <summary>
    ''' Writes one pitching page for the code in glEncFilter.Sort; any code other than 2, 4, 17, 18
    ''' or 19 leaves the title suffix empty.
    ''' </summary>
    Public Sub ShowEncHTMLAwardsPitching()

        Dim a As Integer
        Dim b As Integer

        Dim sT As String = ""


        Select Case glEncFilter.Sort
            Case 2
                sT = " - MVP Pitching"
            Case 4
                sT = " - Triple Crown Pitching"
            Case 17
                sT = " Leader - Wins"
            Case 18
                sT = " Leader - Strikeouts"
            Case 19
                sT = " Leader - ERA"
        End Select

        ' The title is the encyclopedia name plus the suffix, and the file name awards_ plus the
        ' code keeps each page apart, for example awards_17.
        OpenEncHTML("Reports", "awards_" & glEncFilter.Sort, glData.Encname & sT, False)

        For a = 1 To glEncStatsSort.Count - 1
            ' Rows come from glEncStatsPY_P in the order that glEncStatsSort lists them.
            With glEncStatsPY_P(glEncStatsSort(a))
                If (a Mod 40) = 1 Then AddHTMLAwardsPitchingTitle()
                sT = " " & Trim(glEncUID(.UID).sName)
                sT = sT & ", " & glEncUID(.UID).cName
                Dim sTY As String = "  " & GetYearTeams(.Year, .UID)

                Dim sArad As String = ""
                For b = 0 To glEncUID(.UID).Awards.Count - 1
                    If glEncFilter.Sort = glEncUID(.UID).Awards(b).Type Then
                        If .Year = glEncUID(.UID).Awards(b).Year Then sArad = glEncUID(.UID).Awards(b).Conf

                    End If
                Next b


                If glEncyclopedia.RealStats = True And glEncyclopedia.Playoff = False Then
                    glWebSR.Write("<tr>")
                Else
                    glWebSR.Write("<tr " & fClassName("borderbottom") & ">")
                End If

                glWebSR.Write("<td align=right>" & a & ". </td>" & vbCr)
                Dim sA As String = "<a href=""../players/" & GetEncPLink(.UID) & ".htm"">"
                glWebSR.Write("<td align=left>" & sA & sT & "</a></td>" & vbCr)
                glWebSR.Write("<td align=center>" & .Year & "</td>" & vbCr)
                glWebSR.Write("<td align=center>" & sArad & "</td>" & vbCr)
                glWebSR.Write("<td align=left>" & sTY & "</td>" & vbCr)
                Dim sB As String
                'First line
                For b2 = 0 To 24
                    sB = ""
                    ' Bold marks the stat behind the award. Code 17 bolds column 0, 18 bolds
                    ' column 17 and 19 bolds column 3. Codes 2 and 4 bold all three, matching W,
                    ' SO and ERA in the header.
                    Select Case glEncFilter.Sort
                        Case 2, 4
                            If b2 = 0 Then sB = "B"
                            If b2 = 17 Then sB = "B"
                            If b2 = 3 Then sB = "B"
                        Case 17
                            If b2 = 0 Then sB = "B"
                        Case 18
                            If b2 = 17 Then sB = "B"
                        Case 19
                            If b2 = 3 Then sB = "B"
                    End Select

                    Dim sSS As String = Format(.ReplayStats(b2))
                    Select Case b2
                        Case 2
                            sSS = Format(.ReplayStats(b2), "##.000")
                        ' The value printed for index 10 comes from the second assignment, whole
                        ' thirds only, so 100 prints as 33.
                        Case 10
                            Dim iI As Integer = Int(.ReplayStats(b2) / 3)
                            Dim iJ As Integer = .ReplayStats(b2) - (iI * 3)
                            sSS = Format(iI + (iJ / 10), "###0.0")
                            sSS = Format(Int(.ReplayStats(b2) / 3), "###0")
                        ' Index 2 gets three decimals, and indexes 3 and 22 to 24 get two.
                        Case 3, 22, 23, 24
                            sSS = Format(.ReplayStats(b2), "#0.00")
                    End Select


                    If sB = "B" Then
                        glWebSR.Write("<td align=right><strong>" & sSS & "</strong></td>" & vbCr)
                    Else
                        glWebSR.Write("<td align=right>" & sSS & "</td>" & vbCr)
                    End If
                Next b2
                glWebSR.Write("</tr>")

                If glEncyclopedia.RealStats = True And glEncyclopedia.Playoff = False Then
                    glWebSR.Write("<tr " & fClassName("borderbottom") & ">")

                    glWebSR.Write("<td align=right></td>" & vbCr)
                    glWebSR.Write("<td align=right></td>" & vbCr)
                    glWebSR.Write("<td align=right></td>" & vbCr)
                    glWebSR.Write("<td align=right></td>" & vbCr)
                    glWebSR.Write("<td align=right></td>" & vbCr)
                    For b2 = 0 To 24
                        Dim sB2 As String = "I"
                        Select Case glEncFilter.Sort
                            Case 2, 4
                                If b2 = 0 Then sB2 = sB2 & "B"
                                If b2 = 17 Then sB2 = sB2 & "B"
                                If b2 = 3 Then sB2 = sB2 & "B"
                            Case 17
                                If b2 = 0 Then sB2 = sB2 & "B"
                            Case 18
                                If b2 = 17 Then sB2 = sB2 & "B"
                            Case 19
                                If b2 = 3 Then sB2 = sB2 & "B"
                        End Select

                        Dim sSS As String = Format(.RealStats(b2))

                        Select Case b2
                            Case 2
                                sSS = Format(.RealStats(b2), "###.000")
                            Case 10
                                Dim iI As Integer = Int(.RealStats(b2) / 3)
                                Dim iJ As Integer = .RealStats(b2) - (iI * 3)
                                sSS = Format(iI + (iJ / 10), "###0.0")
                                sSS = Format(Int(.RealStats(b2) / 3), "###0")
                            ' Same decimal places as the replay row: three for index 2 and two for
                            ' 3 and 22 to 24.
                            Case 3, 22, 23, 24
                                sSS = Format(.RealStats(b2), "#0.00")
                        End Select


                        If sB2 = "IB" Then
                            glWebSR.Write("<td align=right><strong><i>" & sSS & "</i></strong></td>" & vbCr)
                        Else
                            glWebSR.Write("<td align=right><i>" & sSS & "</i></td>" & vbCr)
                        End If
                    Next b2
                    glWebSR.Write("</tr>")
                End If

            End With
        Next a

        ' Closes the page opened above before the driver moves to the next code.
        CloseEncHTML()
    End Sub
    ''' <summary>
    ''' Writes one batting page for the code in glEncFilter.Sort; any code other than 1, 3, 14, 15
    ''' or 16 leaves the title suffix empty.
    ''' </summary>
    Public Sub ShowEncHTMLAwardsBatting()

        Dim a As Integer
        Dim b As Integer

        Dim sT As String = ""

        Select Case glEncFilter.Sort
            Case 1
                sT = " - MVP Batting"
            Case 3
                sT = " - Triple Crown Batting"
            Case 14
                sT = " Leader - Batting Average"
            Case 15
                sT = " Leader - Home Runs"
            Case 16
                sT = " Leader - Runs Batted In"
        End Select

        OpenEncHTML("Reports", "awards_" & glEncFilter.Sort, glData.Encname & sT, False)

        For a = 1 To glEncStatsSort.Count - 1
            With glEncStatsPY_B(glEncStatsSort(a))


                ' Same header rhythm as the other pages: the header comes before rows 1, 41, 81
                ' and so on.
                If (a Mod 40) = 1 Then AddHTMLAwardsBattingTitle()
                sT = " " & Trim(glEncUID(.UID).sName)
                sT = sT & ", " & glEncUID(.UID).cName
                Dim sTY As String = "  " & GetYearTeams(.Year, .UID)

                Dim sArad As String = ""
                For b = 0 To glEncUID(.UID).Awards.Count - 1
                    If glEncFilter.Sort = glEncUID(.UID).Awards(b).Type Then
                        If .Year = glEncUID(.UID).Awards(b).Year Then sArad = glEncUID(.UID).Awards(b).Conf

                    End If
                Next b


                ' When a real-stats row will follow, the first row goes without a border so the
                ' line falls under the pair.
                If glEncyclopedia.RealStats = True And glEncyclopedia.Playoff = False Then
                    glWebSR.Write("<tr>")
                Else
                    glWebSR.Write("<tr " & fClassName("borderbottom") & ">")
                End If

                glWebSR.Write("<td align=right>" & a & ". </td>" & vbCr)
                Dim sA As String = "<a href=""../players/" & GetEncPLink(.UID) & ".htm"">"
                glWebSR.Write("<td align=left>" & sA & sT & "</a></td>" & vbCr)
                glWebSR.Write("<td align=center>" & .Year & "</td>" & vbCr)
                glWebSR.Write("<td align=center>" & sArad & "</td>" & vbCr)
                glWebSR.Write("<td align=left>" & sTY & "</td>" & vbCr)
                Dim sB As String
                'First line
                For b2 = 0 To 22
                    sB = ""
                    ' Code 14 bolds column 13, 15 bolds column 7 and 16 bolds column 8. Codes 1
                    ' and 3 bold all three, matching BA, HR and RBI in the header.
                    Select Case glEncFilter.Sort
                        Case 1, 3
                            If b2 = 13 Then sB = "B"
                            If b2 = 7 Then sB = "B"
                            If b2 = 8 Then sB = "B"
                        Case 14
                            If b2 = 13 Then sB = "B"
                        Case 15
                            If b2 = 7 Then sB = "B"
                        Case 16
                            If b2 = 8 Then sB = "B"
                    End Select

                    Dim sSS As String = Format(.ReplayStats(b2))
                    Select Case b2
                        ' Indexes 13 to 16, under BA, OBP, SLG and OPS, get three decimals; every
                        ' other stat goes through Format with no pattern.
                        Case 13 To 16
                            sSS = Format(.ReplayStats(b2), "##.000")
                    End Select
                    If sB = "B" Then
                        glWebSR.Write("<td align=right><strong>" & sSS & "</strong></td>" & vbCr)
                    Else
                        glWebSR.Write("<td align=right>" & sSS & "</td>" & vbCr)
                    End If
                Next b2
                glWebSR.Write("</tr>")

                If glEncyclopedia.RealStats = True And glEncyclopedia.Playoff = False Then
                    glWebSR.Write("<tr " & fClassName("borderbottom") & ">")

                    glWebSR.Write("<td align=right></td>" & vbCr)
                    glWebSR.Write("<td align=right></td>" & vbCr)
                    glWebSR.Write("<td align=right></td>" & vbCr)
                    glWebSR.Write("<td align=right></td>" & vbCr)
                    glWebSR.Write("<td align=right></td>" & vbCr)
                    For b2 = 0 To 22
                        Dim sB2 As String = "I"
                        Select Case glEncFilter.Sort
                            Case 1, 3
                                If b2 = 13 Then sB2 = sB2 & "B"
                                If b2 = 7 Then sB2 = sB2 & "B"
                                If b2 = 8 Then sB2 = sB2 & "B"
                            Case 14
                                If b2 = 13 Then sB2 = sB2 & "B"
                            Case 15
                                If b2 = 7 Then sB2 = sB2 & "B"
                            Case 16
                                If b2 = 8 Then sB2 = sB2 & "B"
                        End Select
                        Dim sSS As String = Format(.RealStats(b2))
                        Select Case b2
                            Case 13 To 16
                                sSS = Format(.RealStats(b2), "##.000")
                        End Select
                        If sB2 = "IB" Then
                            glWebSR.Write("<td align=right><strong><i>" & sSS & "</i></strong></td>" & vbCr)
                        Else
                            glWebSR.Write("<td align=right><i>" & sSS & "</i></td>" & vbCr)
                        End If
                    Next b2
                    glWebSR.Write("</tr>")
                End If

            End With
        Next a

        ' Closes the page opened above, pairing with the OpenEncHTML call near the start of this
        ' routine.
        CloseEncHTML()
    End Sub

End Module
