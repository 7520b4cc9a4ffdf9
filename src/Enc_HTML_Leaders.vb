''' <summary>
''' Builds four HTML leader pages for the encyclopedia: career and single-season leaders, each for
''' batting and for pitching, with eighteen categories per page. Each routine follows the same path.
''' It derives the folder name from the encyclopedia name and the playoff flag, prepares that folder
''' and its assets, and opens the shared glWebFS/glWebSR writer. It then writes the page header,
''' ranks the top five records per category into a local dblLeaders array, writes one table per
''' category from that array, and calls CloseEncHTML. glEncyclopedia.Playoff decides both the output
''' folder and which records are ranked, and the helper calls rely on the global writer staying open
''' between them.
''' </summary>
Module Enc_HTML_Leaders


    ''' <summary>
    ''' Writes leaders_batting.htm to the reports folder from glEncStatsP_B. It reads glData,
    ''' glEncyclopedia, glUserPath and the stats collections directly, so all of them must be loaded
    ''' before it is called.
    ''' </summary>
    Public Sub ShowEncHTMLLeadersBatting()

        Dim strEnc As String
        Dim strOutPath As String
        ' The trimmed, lower-cased encyclopedia name becomes the folder name, with "_playoffs"
        ' added when the playoff flag is on, so regular-season and playoff pages land in separate
        ' trees. For example, " My League " becomes "my league", or "my league_playoffs" for
        ' playoffs.
        strEnc = LCase(Trim(glData.Encname))
        If glEncyclopedia.Playoff Then strEnc = strEnc & "_playoffs"

        ' Both preparation helpers run before the page file is opened, and both use the same
        ' folder name that strOutPath and strIPath are built from.
        CheckENCHTML(strEnc)
        strOutPath = glUserPath & "ENCHTML\" & strEnc & "\" & LCase("reports") & "\"
        SaveEncAssets(glUserPath & "ENCHTML\" & strEnc)

        ' OpenWebFile fills the shared glWebFS, and glWebSR wraps it. Every later Write and helper
        ' call in this routine goes through that global writer until CloseEncHTML.
        OpenWebFile(glWebFS, strOutPath & "leaders_batting.htm")
        glWebSR = New System.IO.StreamWriter(glWebFS)

        ' Called before any box or table is written, so whatever it produces comes ahead of the
        ' page body.
        LoadEncHTMLHeader(False)

        Column_Header_Box("wrapper", "", glWebSR)
        Column_Header_Box("franchiseheaderrow", "", glWebSR)
        ' The title keeps the name's original case and has no playoff suffix, unlike the folder
        ' name.
        AddEncHTMLHeader(Trim(glData.Encname) & " Career Batting Leaders")
        Div_Footer_Box(glWebSR)

        Dim strIPath As String
        ' Player photos are copied here. The page refers to them as ../assets/ because it sits in
        ' the sibling reports folder.
        strIPath = glUserPath & "ENCHTML\" & strEnc & "\assets\"

        ' dblLeaders(rank, category, field) holds rank 1 to 5 and category 1 to 18; field 0 is the
        ' stat value and field 1 is the record's position p in the scanned collection. Index 0 of
        ' the first two dimensions is never used. Everything starts at 0, so a position of 0 marks
        ' an empty rank, which is why the writing loop tests field 1 > 0.
        Dim dblLeaders(5, 18, 1) As Single
        'Find Leaders For categories 1-18
        'Symbolize a career leader with career year = 0, Team Index=0, Franchise = 0
        ' Pull StatsPointr.replaystats(#) to find the right stat
        Dim PitcherListX As Integer
        ' Each of the 18 categories makes its own full pass over the collection, so ranking costs
        ' 18 passes over every record.
        For PitcherListX = 1 To 18
            Dim p As Integer
            ' The loop counter p is the position that gets stored as the leader reference and is
            ' later used to fetch the record again.
            For p = 1 To glEncStatsP_B.Count - 1
                With glEncStatsP_B(p)

                    ' A record with any of these four fields nonzero is skipped in every category.
                    If .Year = 0 And .Franchise = 0 And .Team = 0 And .Pitcher = 0 Then
                        Dim bAddStats As Boolean
                        bAddStats = True
                        ' Check Playoffs Selection 
                        If .bPlayoff <> glEncyclopedia.Playoff Then bAddStats = False

                        ' Added 11/3/21 to only do AVG for a player with a minimum PA not IP
                        Dim intQual As Integer
                        ' The minimum follows the playoff flag, PAQualR or PAQualP, matching the
                        ' bPlayoff filter just above.
                        intQual = glEncyclopedia.PAQualR
                        If glEncyclopedia.Playoff Then intQual = glEncyclopedia.PAQualP

                        Select Case PitcherListX
                            Case 1, 4, 5, 6

                                ' Only BATTING AVG, OBP, SLG and OPS (categories 1, 4, 5 and 6)
                                ' require the minimum. ReplayStats(1) is the value
                                ' compared with it, whatever the category. All other categories
                                ' rank every matching record.
                                If .ReplayStats(1) < intQual Then bAddStats = False
                            Case Else

                        End Select

                        ' OK How do I find the top 5 leaders here.
                        If bAddStats = True Then
                            Dim t As Single
                            ' Mid picks a two-digit ReplayStats index for each category. Category
                            ' n starts at character (n - 1) * 2 + 1, so category 1 reads
                            ' characters 1-2 and category 18 reads 35-36, and Val turns them into
                            ' the index. The writer loop uses the same string, so both copies must
                            ' change together or the shown value will differ from the ranked one.
                            t = .ReplayStats(Val(Mid("130708141516030417050623091012111820", (PitcherListX - 1) * 2 + 1, 2)))
                            ' Quick rejection: a value that does not beat rank 5 cannot enter.
                            ' Slots start at 0 and the test is strict, so values of 0 or below are
                            ' never ranked, and a value tied with rank 5 stays out.
                            If t > dblLeaders(5, PitcherListX, 0) Then
                                Dim r, s As Integer
                                ' Finds the first rank the new value beats. Because the test is
                                ' strict, on a tie the record scanned earlier keeps the higher
                                ' rank.
                                For r = 1 To 5
                                    If t > dblLeaders(r, PitcherListX, 0) Then
                                        ' Moves ranks r to 4 down one place, working from the
                                        ' bottom so nothing is overwritten before it is copied,
                                        ' and the old rank 5 drops out. Example: values 30, 25,
                                        ' 20, 15, 10 with t = 22 give r = 3; 15 moves to rank 5
                                        ' and 20 to rank 4, leaving 30, 25, 22, 20, 15.
                                        For s = 4 To r Step -1
                                            dblLeaders(s + 1, PitcherListX, 0) = dblLeaders(s, PitcherListX, 0)
                                            dblLeaders(s + 1, PitcherListX, 1) = dblLeaders(s, PitcherListX, 1)
                                        Next
                                        dblLeaders(r, PitcherListX, 0) = t
                                        ' The writer uses the stored position, not the value, to
                                        ' fetch the record again for its UID and its stat.
                                        dblLeaders(r, PitcherListX, 1) = p
                                        Exit For
                                    End If
                                Next
                            End If

                        End If

                    End If
                End With
            Next p
        Next PitcherListX

        ' Now write out the html
        Dim i As Integer
        ' One table per category in fixed order. The label list, the index string and the Case
        ' lists for rate stats all depend on this same 1 to 18 numbering.
        For i = 1 To 18
            ' Split returns a zero-based array of 18 labels, hence strLks0(i - 1) below.
            Dim strLks0() As String = Split("BATTING AVG*HOME RUNS*RBI*OBP*SLG*OPS*RUNS*HITS*TB*DOUBLES*TRIPLES*RUNS CREATED*STOLEN BASES*CAUGHT STEALING*STRIKEOUTS*BASE ON BALLS*GIDP*SACRIFICE HITS", "*")
            Column_Header_Box("franchiseleader", "", glWebSR)
            ' Chr(34) supplies the double quotes around attribute values in the generated HTML.
            glWebSR.Write("<table alignment=center border=" & Chr(34) & "0" & Chr(34) & " cellspacing=" & Chr(34) & "2" & Chr(34) & ">" & vbCr)
            glWebSR.Write("<thead>" & vbCr)
            glWebSR.Write(strLks0(i - 1) & vbCr)

            glWebSR.Write("</thead>" & vbCr)
            glWebSR.Write("<tbody>" & vbCr)
            ' This first row is empty and only sets widths for the three columns: 5%, 50% and 45%.
            glWebSR.Write("<tr>")
            glWebSR.Write("<td width=5%></td>" & vbCr)
            glWebSR.Write("<td width=50%></td>" & vbCr)
            glWebSR.Write("<td width=45%></td>" & vbCr)
            glWebSR.Write("</tr>" & vbCr)

            ' Show Leader
            If dblLeaders(1, i, 1) > 0 Then
                Dim PL As c_EncStats
                ' The Single position stored during ranking indexes back into the same collection
                ' that was scanned.
                PL = glEncStatsP_B(dblLeaders(1, i, 1))
                Dim strCPic As String
                Dim strEncWPic As String
                ' An empty result means no photo. A non-empty result is treated as a full path
                ' separated by backslashes.
                strEncWPic = GetEncWebPPic(PL.UID, 0)

                strCPic = ""
                glWebSR.Write("<tr>" & vbCr)
                If strEncWPic <> "" Then

                    Dim strSplit() As String
                    strSplit = Split(strEncWPic, "\")
                    ' The text after the last backslash is used both as the copy target name in
                    ' assets and in the img src, so two photos with the same file name share one
                    ' asset file.
                    strCPic = strSplit(UBound(strSplit))
                    ' The copy runs each time a leader with a photo is written, so a player who
                    ' leads several categories has the photo copied once per category.
                    FileCopy(strEncWPic, strIPath & strCPic)

                    glWebSR.Write("<td></td>" & vbCr)
                    ' The rowspan=3 photo fills column 2 for the name, second-name and value rows,
                    ' which is why those two later rows write only two cells. Without a photo, an
                    ' empty rowspan=3 cell keeps the layout.
                    glWebSR.Write("<td rowspan=3 align=left><img src=" & Chr(34) & "../assets/" & strCPic & Chr(34) & "height= " & Chr(34) & "90" & Chr(34) & " width=" & Chr(34) & "60" & Chr(34) & " /></td>" & vbCr)
                Else
                    glWebSR.Write("<td></td>" & vbCr)
                    glWebSR.Write("<td rowspan=3></td>" & vbCr)
                End If

                Dim PLink As String
                ' The link is built once and reused for both name rows. The path is relative to
                ' the reports folder.
                PLink = "<a href=" & Chr(34) & "../players/" & GetEncPLink(PL.UID) & ".htm" & Chr(34) & ">"

                ' The leader gets two linked name rows, cName and then sName. Ranks 2 to 5 show
                ' one name from GetEncUIDName instead.
                glWebSR.Write("<td align=center><strong>" & PLink & glEncUID(PL.UID).cName & "</a></strong></td>" & vbCr)
                glWebSR.Write("</tr>" & vbCr)

                glWebSR.Write("<tr>" & vbCr)
                glWebSR.Write("<td></td>" & vbCr)
                glWebSR.Write("<td align=center><strong>" & PLink & glEncUID(PL.UID).sName & "</a></strong></td>" & vbCr)
                glWebSR.Write("</tr>" & vbCr)

                glWebSR.Write("<tr>" & vbCr)
                glWebSR.Write("<td></td>" & vbCr)

                Dim strSt As String
                Dim sgSI As Single
                strSt = ""
                ' Uses the same index lookup as the ranking pass, so the shown number is the one
                ' that was ranked.
                sgSI = PL.ReplayStats(Val(Mid("130708141516030417050623091012111820", (i - 1) * 2 + 1, 2)))
                Select Case i
                    Case 1, 4, 5, 6
                        ' Rate categories show three decimals, and the leading # placeholders drop
                        ' the zero before the point: 0.3456 appears as .346. Counts use "###0", so
                        ' 0 appears as 0.
                        strSt = Format(sgSI, "###.000")
                    Case Else
                        strSt = Format(sgSI, "###0")
                End Select

                glWebSR.Write("<td align=center><strong>" & strSt & "</strong></td>" & vbCr)
                glWebSR.Write("</tr>")

                PL = Nothing

            End If

            Dim q As Integer
            ' Ranks fill from the top, so once a rank is empty every later rank is empty too. q +
            ' 1 is the printed rank number.
            For q = 1 To 4
                If dblLeaders(q + 1, i, 1) > 0 Then
                    Dim A As c_EncStats
                    A = glEncStatsP_B(dblLeaders(q + 1, i, 1))

                    glWebSR.Write("<tr>" & vbCr)

                    ' Rows for ranks 2 to 5 have no photo: rank number, linked name, then value.
                    glWebSR.Write("<td align=left>" & q + 1 & ". </td>" & vbCr)
                    Dim ALink As String
                    ALink = "<a href=" & Chr(34) & "../players/" & GetEncPLink(A.UID) & ".htm" & Chr(34) & ">"
                    ' The name comes from GetEncUIDName(A.UID), while the leader rows read
                    ' glEncUID(PL.UID) fields directly.
                    glWebSR.Write("<td align=left>" & ALink & GetEncUIDName(A.UID) & "</a></td>" & vbCr)

                    Dim strSt As String
                    Dim sgSI As Single
                    strSt = ""
                    ' Same lookup and formatting rules as the leader row above.
                    sgSI = A.ReplayStats(Val(Mid("130708141516030417050623091012111820", (i - 1) * 2 + 1, 2)))
                    Select Case i
                        Case 1, 4, 5, 6
                            strSt = Format(sgSI, "###.000")
                        Case Else
                            strSt = Format(sgSI, "###0")
                    End Select

                    glWebSR.Write("<td align=center>" & strSt & "</td>" & vbCr)

                    glWebSR.Write("</tr>" & vbCr)

                    A = Nothing

                End If
            Next q

            glWebSR.Write("</tbody>" & vbCr)
            glWebSR.Write("</table>" & vbCr)

            ' Paired with the Column_Header_Box call that opened this category's table.
            Div_Footer_Box(glWebSR)

        Next i

        ' Called once after all 18 tables. Nothing is written to glWebSR after it in this routine.
        CloseEncHTML()

    End Sub

    ''' <summary>
    ''' Writes leaders_batting_season.htm from glEncStatsPY_B. It differs from the career page in
    ''' three ways: Year must be above 0, a year column is added, and each player season competes
    ''' separately, so one player can hold several ranks in a category.
    ''' </summary>
    Public Sub ShowEncHTMLLeadersBattingSeason()

        Dim strEnc As String
        Dim strOutPath As String
        strEnc = LCase(Trim(glData.Encname))
        ' The playoff suffix also applies here, so season pages go to the same folder as the
        ' matching career pages.
        If glEncyclopedia.Playoff Then strEnc = strEnc & "_playoffs"

        CheckENCHTML(strEnc)
        strOutPath = glUserPath & "ENCHTML\" & strEnc & "\" & LCase("reports") & "\"
        SaveEncAssets(glUserPath & "ENCHTML\" & strEnc)

        OpenWebFile(glWebFS, strOutPath & "leaders_batting_season.htm")
        glWebSR = New System.IO.StreamWriter(glWebFS)

        LoadEncHTMLHeader(False)

        Column_Header_Box("wrapper", "", glWebSR)
        Column_Header_Box("franchiseheaderrow", "", glWebSR)
        AddEncHTMLHeader(Trim(glData.Encname) & " Single Season Batting Leaders")
        Div_Footer_Box(glWebSR)

        Dim strIPath As String
        strIPath = glUserPath & "ENCHTML\" & strEnc & "\assets\"

        Dim dblLeaders(5, 18, 1) As Single
        'Find Leaders For categories 1-18
        ' Pull StatsPointr.replaystats(#) to find the right stat
        Dim PitcherListX As Integer
        For PitcherListX = 1 To 18
            Dim p As Integer
            For p = 1 To glEncStatsPY_B.Count - 1
                With glEncStatsPY_B(p)

                    ' Year > 0 separates season records from the Year 0 career totals used by the
                    ' career routine.
                    If .Year > 0 And .Franchise = 0 And .Team = 0 And .Pitcher = 0 Then
                        Dim bAddStats As Boolean
                        bAddStats = True
                        ' Check Playoffs Selection 
                        If .bPlayoff <> glEncyclopedia.Playoff Then bAddStats = False

                        ' Added 11/3/21 to only do AVG for a player with a minimum PA not IP
                        Dim intQual As Integer
                        intQual = glEncyclopedia.PAQualR
                        ' The PA minimum follows the playoff flag, as on the career page.
                        If glEncyclopedia.Playoff Then intQual = glEncyclopedia.PAQualP

                        Select Case PitcherListX
                            Case 1, 4, 5, 6

                                ' Applied to each season record separately, so a player can
                                ' qualify in one season and be left out in another.
                                If .ReplayStats(1) < intQual Then bAddStats = False
                            Case Else

                        End Select

                        ' OK How do I find the top 5 leaders here.
                        If bAddStats = True Then
                            Dim t As Single
                            ' The same index string as the career batting routine; all four
                            ' batting copies must stay in step.
                            t = .ReplayStats(Val(Mid("130708141516030417050623091012111820", (PitcherListX - 1) * 2 + 1, 2)))
                            ' The strict comparison against rank 5 again rules out values of 0 or
                            ' below and ties with rank 5.
                            If t > dblLeaders(5, PitcherListX, 0) Then
                                Dim r, s As Integer
                                For r = 1 To 5
                                    If t > dblLeaders(r, PitcherListX, 0) Then
                                        ' Same downward shift as the career page: ranks r to 4
                                        ' move down one place and rank 5 drops out.
                                        For s = 4 To r Step -1
                                            dblLeaders(s + 1, PitcherListX, 0) = dblLeaders(s, PitcherListX, 0)
                                            dblLeaders(s + 1, PitcherListX, 1) = dblLeaders(s, PitcherListX, 1)
                                        Next
                                        dblLeaders(r, PitcherListX, 0) = t
                                        dblLeaders(r, PitcherListX, 1) = p
                                        Exit For
                                    End If
                                Next
                            End If

                        End If

                    End If
                End With
            Next p
        Next PitcherListX

        ' Now write out the html
        Dim i As Integer
        For i = 1 To 18
            Dim strLks0() As String = Split("BATTING AVG*HOME RUNS*RBI*OBP*SLG*OPS*RUNS*HITS*TB*DOUBLES*TRIPLES*RUNS CREATED*STOLEN BASES*CAUGHT STEALING*STRIKEOUTS*BASE ON BALLS*GIDP*SACRIFICE HITS", "*")
            Column_Header_Box("franchiseleader", "", glWebSR)
            glWebSR.Write("<table alignment=center border=" & Chr(34) & "0" & Chr(34) & " cellspacing=" & Chr(34) & "2" & Chr(34) & ">" & vbCr)
            glWebSR.Write("<thead>" & vbCr)
            glWebSR.Write(strLks0(i - 1) & vbCr)

            glWebSR.Write("</thead>" & vbCr)
            glWebSR.Write("<tbody>" & vbCr)
            glWebSR.Write("<tr>")
            ' Four columns here instead of three, because a season year column sits before the
            ' value.
            glWebSR.Write("<td width=5%></td>" & vbCr)
            glWebSR.Write("<td width=50%></td>" & vbCr)
            glWebSR.Write("<td width=25%></td>" & vbCr)
            glWebSR.Write("<td width=20%></td>" & vbCr)
            glWebSR.Write("</tr>" & vbCr)

            ' Show Leader
            If dblLeaders(1, i, 1) > 0 Then
                Dim PL As c_EncStats
                ' Indexes glEncStatsPY_B, the collection this routine ranked, not the career
                ' collection.
                PL = glEncStatsPY_B(dblLeaders(1, i, 1))
                Dim strCPic As String
                Dim strEncWPic As String
                strEncWPic = GetEncWebPPic(PL.UID, 0)

                strCPic = ""
                glWebSR.Write("<tr>" & vbCr)
                If strEncWPic <> "" Then

                    Dim strSplit() As String
                    strSplit = Split(strEncWPic, "\")
                    strCPic = strSplit(UBound(strSplit))
                    ' The photo goes to the same assets folder the career pages use.
                    FileCopy(strEncWPic, strIPath & strCPic)

                    glWebSR.Write("<td></td>" & vbCr)
                    glWebSR.Write("<td rowspan=3 align=left><img src=" & Chr(34) & "../assets/" & strCPic & Chr(34) & "height= " & Chr(34) & "90" & Chr(34) & " width=" & Chr(34) & "60" & Chr(34) & " /></td>" & vbCr)
                Else
                    glWebSR.Write("<td></td>" & vbCr)
                    glWebSR.Write("<td rowspan=3></td>" & vbCr)
                End If

                Dim PLink As String
                PLink = "<a href=" & Chr(34) & "../players/" & GetEncPLink(PL.UID) & ".htm" & Chr(34) & ">"

                glWebSR.Write("<td align=center><strong>" & PLink & glEncUID(PL.UID).cName & "</a></strong></td>" & vbCr)
                glWebSR.Write("</tr>" & vbCr)

                glWebSR.Write("<tr>" & vbCr)
                glWebSR.Write("<td></td>" & vbCr)
                glWebSR.Write("<td align=center><strong>" & PLink & glEncUID(PL.UID).sName & "</a></strong></td>" & vbCr)
                glWebSR.Write("</tr>" & vbCr)

                glWebSR.Write("<tr>" & vbCr)
                glWebSR.Write("<td></td>" & vbCr)

                Dim strSt As String
                Dim sgSI As Single
                strSt = ""
                sgSI = PL.ReplayStats(Val(Mid("130708141516030417050623091012111820", (i - 1) * 2 + 1, 2)))
                Select Case i
                    Case 1, 4, 5, 6
                        strSt = Format(sgSI, "###.000")
                    Case Else
                        strSt = Format(sgSI, "###0")
                End Select

                ' The third leader row adds the season year in parentheses ahead of the value.
                glWebSR.Write("<td align=center><strong>(" & PL.Year & ")</strong></td>" & vbCr)
                glWebSR.Write("<td align=center><strong>" & strSt & "</strong></td>" & vbCr)
                glWebSR.Write("</tr>")

                PL = Nothing

            End If

            Dim q As Integer
            For q = 1 To 4
                If dblLeaders(q + 1, i, 1) > 0 Then
                    Dim A As c_EncStats
                    A = glEncStatsPY_B(dblLeaders(q + 1, i, 1))

                    glWebSR.Write("<tr>" & vbCr)

                    glWebSR.Write("<td align=left>" & q + 1 & ". </td>" & vbCr)
                    Dim ALink As String
                    ALink = "<a href=" & Chr(34) & "../players/" & GetEncPLink(A.UID) & ".htm" & Chr(34) & ">"
                    glWebSR.Write("<td align=left>" & ALink & GetEncUIDName(A.UID) & "</a></td>" & vbCr)

                    Dim strSt As String
                    Dim sgSI As Single
                    strSt = ""
                    sgSI = A.ReplayStats(Val(Mid("130708141516030417050623091012111820", (i - 1) * 2 + 1, 2)))
                    Select Case i
                        Case 1, 4, 5, 6
                            strSt = Format(sgSI, "###.000")
                        Case Else
                            strSt = Format(sgSI, "###0")
                    End Select

                    ' Ranks 2 to 5 also show the year, so each of their rows has four cells.
                    glWebSR.Write("<td align=center>(" & A.Year & ")</td>" & vbCr)
                    glWebSR.Write("<td align=center>" & strSt & "</td>" & vbCr)

                    glWebSR.Write("</tr>" & vbCr)

                    A = Nothing

                End If
            Next q

            glWebSR.Write("</tbody>" & vbCr)
            glWebSR.Write("</table>" & vbCr)

            Div_Footer_Box(glWebSR)

        Next i

        ' Called once after every category table has been written.
        CloseEncHTML()

    End Sub

    ''' <summary>
    ''' Writes leaders_pitching_season.htm from glEncStatsPY_P season records. It applies an
    ''' innings-based minimum and ranks four categories lowest-first; the folder, header and table
    ''' steps match the batting routines.
    ''' </summary>
    Public Sub ShowEncHTMLLeadersPitchingSeason()

        Dim strEnc As String
        Dim strOutPath As String
        strEnc = LCase(Trim(glData.Encname))
        If glEncyclopedia.Playoff Then strEnc = strEnc & "_playoffs"

        CheckENCHTML(strEnc)
        strOutPath = glUserPath & "ENCHTML\" & strEnc & "\" & LCase("reports") & "\"
        SaveEncAssets(glUserPath & "ENCHTML\" & strEnc)

        OpenWebFile(glWebFS, strOutPath & "leaders_pitching_season.htm")
        glWebSR = New System.IO.StreamWriter(glWebFS)

        LoadEncHTMLHeader(False)

        Column_Header_Box("wrapper", "", glWebSR)
        Column_Header_Box("franchiseheaderrow", "", glWebSR)
        AddEncHTMLHeader(Trim(glData.Encname) & " Single Season Pitching Leaders")
        Div_Footer_Box(glWebSR)

        Dim strIPath As String
        strIPath = glUserPath & "ENCHTML\" & strEnc & "\assets\"

        Dim dblLeaders(5, 18, 1) As Single
        'Find Leaders For categories 1-18
        ' Pull StatsPointr.replaystats(#) to find the right stat
        Dim PitcherListX As Integer
        For PitcherListX = 1 To 18
            Dim p As Integer
            For p = 1 To glEncStatsPY_P.Count - 1
                With glEncStatsPY_P(p)

                    ' Season pitching records need Year above 0 and zero Franchise, Team and
                    ' Pitcher, the same rule as season batting.
                    If .Year > 0 And .Franchise = 0 And .Team = 0 And .Pitcher = 0 Then
                        Dim bAddStats As Boolean
                        bAddStats = True
                        If .bPlayoff <> glEncyclopedia.Playoff Then bAddStats = False

                        Dim intQual As Integer
                        ' The minimum follows the playoff flag, IPQualR or IPQualP, which matches
                        ' the bPlayoff filter.
                        intQual = glEncyclopedia.IPQualR
                        If glEncyclopedia.Playoff Then intQual = glEncyclopedia.IPQualP

                        Select Case PitcherListX
                            ' Categories 2 and 4 to 9 need ReplayStats(10) divided by 3 to reach
                            ' the minimum. For example, a stored 450 gives 150 and passes a
                            ' minimum of 150, because only values below are rejected. All other
                            ' categories rank every matching record.
                            Case 2, 4, 5, 6, 7, 8, 9
                                If .ReplayStats(10) / 3 < intQual Then bAddStats = False

                            Case Else

                        End Select

                        If bAddStats = True Then
                            Dim t As Single
                            ' The pitching index string is separate from the batting one. It is
                            ' shared with this routine's writer loop and with the career pitching
                            ' routine.
                            t = .ReplayStats(Val(Mid("000217032223242627091415100507082101", (PitcherListX - 1) * 2 + 1, 2)))
                            ' Categories 4, 5, 8 and 9 rank lowest first; every other category
                            ' ranks highest first.
                            Select Case PitcherListX
                                Case 4, 5, 8, 9
                                    ' A stored 0 counts as an open slot, so the first qualifying
                                    ' records fill the ranks, and a record whose value is 0 also
                                    ' enters and leaves its slot open to the next one. Example:
                                    ' ranks 2.5, 3.1, 0, 0, 0 with t = 2.8 give r = 2, leaving
                                    ' 2.5, 2.8, 3.1, 0, 0.
                                    If t < dblLeaders(5, PitcherListX, 0) Or dblLeaders(5, PitcherListX, 0) = 0 Then
                                        Dim r, s As Integer
                                        For r = 1 To 5
                                            If t < dblLeaders(r, PitcherListX, 0) Or dblLeaders(r, PitcherListX, 0) = 0 Then
                                                ' The same bottom-up shift as the descending branch,
                                                ' so rank 5 drops out when a lower value arrives.
                                                For s = 4 To r Step -1
                                                    dblLeaders(s + 1, PitcherListX, 0) = dblLeaders(s, PitcherListX, 0)
                                                    dblLeaders(s + 1, PitcherListX, 1) = dblLeaders(s, PitcherListX, 1)
                                                Next
                                                dblLeaders(r, PitcherListX, 0) = t
                                                dblLeaders(r, PitcherListX, 1) = p
                                                Exit For
                                            End If
                                        Next

                                    End If
                                Case Else
                                    ' The descending branch works exactly as the batting ranking,
                                    ' with strict greater-than tests.
                                    If t > dblLeaders(5, PitcherListX, 0) Then
                                        Dim r, s As Integer
                                        For r = 1 To 5
                                            If t > dblLeaders(r, PitcherListX, 0) Then
                                                For s = 4 To r Step -1
                                                    dblLeaders(s + 1, PitcherListX, 0) = dblLeaders(s, PitcherListX, 0)
                                                    dblLeaders(s + 1, PitcherListX, 1) = dblLeaders(s, PitcherListX, 1)
                                                Next
                                                dblLeaders(r, PitcherListX, 0) = t
                                                dblLeaders(r, PitcherListX, 1) = p
                                                Exit For
                                            End If
                                        Next

                                    End If
                            End Select
                        End If

                    End If
                End With
            Next p
        Next PitcherListX

        ' Now write out the html
        Dim i As Integer
        For i = 1 To 18
            ' Eighteen pitching labels in the same order as the index string. Entry i - 1 labels
            ' category i.
            Dim strLks0() As String = Split("WINS*W-L%*STRIKEOUTS*ERA*WHIP*K/BB*K/9*BB/9*H/9*SAVES*HR*BB*IP*GS*CG*SHO*BF*L", "*")
            Column_Header_Box("franchiseleader", "", glWebSR)
            glWebSR.Write("<table alignment=center border=" & Chr(34) & "0" & Chr(34) & " cellspacing=" & Chr(34) & "2" & Chr(34) & ">" & vbCr)
            glWebSR.Write("<thead>" & vbCr)
            glWebSR.Write(strLks0(i - 1) & vbCr)

            glWebSR.Write("</thead>" & vbCr)
            glWebSR.Write("<tbody>" & vbCr)
            ' Four columns, with a year column as on the season batting page.
            glWebSR.Write("<tr>")
            glWebSR.Write("<td width=5%></td>" & vbCr)
            glWebSR.Write("<td width=50%></td>" & vbCr)
            glWebSR.Write("<td width=25%></td>" & vbCr)
            glWebSR.Write("<td width=20%></td>" & vbCr)
            glWebSR.Write("</tr>" & vbCr)

            ' Show Leader
            If dblLeaders(1, i, 1) > 0 Then
                Dim PL As c_EncStats
                ' The stored position indexes glEncStatsPY_P, the collection ranked above.
                PL = glEncStatsPY_P(dblLeaders(1, i, 1))
                Dim strCPic As String
                Dim strEncWPic As String
                strEncWPic = GetEncWebPPic(PL.UID, 0)

                strCPic = ""
                glWebSR.Write("<tr>" & vbCr)
                If strEncWPic <> "" Then

                    Dim strSplit() As String
                    strSplit = Split(strEncWPic, "\")
                    strCPic = strSplit(UBound(strSplit))
                    FileCopy(strEncWPic, strIPath & strCPic)

                    glWebSR.Write("<td></td>" & vbCr)
                    glWebSR.Write("<td rowspan=3 align=left><img src=" & Chr(34) & "../assets/" & strCPic & Chr(34) & "height= " & Chr(34) & "90" & Chr(34) & " width=" & Chr(34) & "60" & Chr(34) & " /></td>" & vbCr)
                Else
                    glWebSR.Write("<td></td>" & vbCr)
                    glWebSR.Write("<td rowspan=3></td>" & vbCr)
                End If

                Dim PLink As String
                PLink = "<a href=" & Chr(34) & "../players/" & GetEncPLink(PL.UID) & ".htm" & Chr(34) & ">"

                glWebSR.Write("<td align=center><strong>" & PLink & glEncUID(PL.UID).cName & "</a></strong></td>" & vbCr)
                glWebSR.Write("</tr>" & vbCr)

                glWebSR.Write("<tr>" & vbCr)
                glWebSR.Write("<td></td>" & vbCr)
                glWebSR.Write("<td align=center><strong>" & PLink & glEncUID(PL.UID).sName & "</a></strong></td>" & vbCr)
                glWebSR.Write("</tr>" & vbCr)

                glWebSR.Write("<tr>" & vbCr)
                glWebSR.Write("<td></td>" & vbCr)

                Dim strSt As String
                Dim sgSI As Single
                strSt = ""
                sgSI = PL.ReplayStats(Val(Mid("000217032223242627091415100507082101", (i - 1) * 2 + 1, 2)))
                Select Case i
                    ' Category 2 is multiplied by 100 and shown with one decimal: 0.625 appears as
                    ' 62.5.
                    Case 2
                        strSt = Format(sgSI * 100, "###.0")
                    Case 4, 5, 6, 7, 8, 9
                        ' Categories 4 to 9 show two decimals with a leading zero kept by
                        ' "###0.00": 3.456 appears as 3.46 and 0.5 as 0.50.
                        strSt = Format(sgSI, "###0.00")
                    Case 13
                        Dim W As Integer
                        Dim b As Integer
                        ' Category 13 splits the stored value by 3 into a whole part W and a
                        ' remainder b, and b is shown after the point. Example: 700 gives W = 233
                        ' and b = 1, shown as 233.1. The digit after the point is a count of
                        ' thirds, not a decimal fraction.
                        W = Int(sgSI / 3)
                        b = sgSI - W * 3
                        strSt = Format(W + (b / 10), "###0.0")
                    Case Else
                        strSt = Format(sgSI, "###0")
                End Select

                ' The season year sits in its own cell ahead of the value in the leader's third
                ' row.
                glWebSR.Write("<td align=center><strong>(" & PL.Year & ")</strong></td>" & vbCr)
                glWebSR.Write("<td align=center><strong>" & strSt & "</strong></td>" & vbCr)
                glWebSR.Write("</tr>")

                PL = Nothing

            End If

            Dim q As Integer
            For q = 1 To 4
                If dblLeaders(q + 1, i, 1) > 0 Then
                    Dim A As c_EncStats
                    A = glEncStatsPY_P(dblLeaders(q + 1, i, 1))

                    glWebSR.Write("<tr>" & vbCr)

                    glWebSR.Write("<td align=left>" & q + 1 & ". </td>" & vbCr)
                    Dim ALink As String
                    ALink = "<a href=" & Chr(34) & "../players/" & GetEncPLink(A.UID) & ".htm" & Chr(34) & ">"
                    glWebSR.Write("<td align=left>" & ALink & GetEncUIDName(A.UID) & "</a></td>" & vbCr)

                    Dim strSt As String
                    Dim sgSI As Single
                    strSt = ""
                    ' The same lookup and per-category formatting as the leader row, so ranks 2 to
                    ' 5 match rank 1.
                    sgSI = A.ReplayStats(Val(Mid("000217032223242627091415100507082101", (i - 1) * 2 + 1, 2)))
                    Select Case i
                        Case 2
                            strSt = Format(sgSI * 100, "###.0")
                        Case 4, 5, 6, 7, 8, 9
                            strSt = Format(sgSI, "###0.00")
                        Case 13
                            Dim W As Integer
                            Dim b As Integer
                            W = Int(sgSI / 3)
                            b = sgSI - W * 3
                            strSt = Format(W + (b / 10), "###0.0")
                        Case Else
                            strSt = Format(sgSI, "###0")
                    End Select

                    ' On this page the year cell for ranks 2 to 5 is bold, while their value cell
                    ' is not.
                    glWebSR.Write("<td align=center><strong>(" & A.Year & ")</strong></td>" & vbCr)
                    glWebSR.Write("<td align=center>" & strSt & "</td>" & vbCr)

                    glWebSR.Write("</tr>" & vbCr)

                    A = Nothing

                End If
            Next q

            glWebSR.Write("</tbody>" & vbCr)
            glWebSR.Write("</table>" & vbCr)

            Div_Footer_Box(glWebSR)

        Next i

        ' Called once after every category table has been written.
        CloseEncHTML()

    End Sub


    ''' <summary>
    ''' Writes leaders_pitching.htm from glEncStatsP_P career records with Year 0. It uses the same
    ''' innings minimum, lowest-first categories and formatting as the season pitching page, without
    ''' the year column.
    ''' </summary>
    Public Sub ShowEncHTMLLeadersPitching()

        Dim strEnc As String
        Dim strOutPath As String
        strEnc = LCase(Trim(glData.Encname))
        If glEncyclopedia.Playoff Then strEnc = strEnc & "_playoffs"

        CheckENCHTML(strEnc)
        strOutPath = glUserPath & "ENCHTML\" & strEnc & "\" & LCase("reports") & "\"
        SaveEncAssets(glUserPath & "ENCHTML\" & strEnc)

        OpenWebFile(glWebFS, strOutPath & "leaders_pitching.htm")
        glWebSR = New System.IO.StreamWriter(glWebFS)

        LoadEncHTMLHeader(False)

        Column_Header_Box("wrapper", "", glWebSR)
        Column_Header_Box("franchiseheaderrow", "", glWebSR)
        AddEncHTMLHeader(Trim(glData.Encname) & " Career Pitching Leaders")
        Div_Footer_Box(glWebSR)

        Dim strIPath As String
        strIPath = glUserPath & "ENCHTML\" & strEnc & "\assets\"

        Dim dblLeaders(5, 18, 1) As Single
        'Find Leaders For categories 1-18
        'Symbolize a career leader with career year = 0, Team Index=0, Franchise = 0
        ' Pull StatsPointr.replaystats(#) to find the right stat
        Dim PitcherListX As Integer
        For PitcherListX = 1 To 18
            Dim p As Integer
            For p = 1 To glEncStatsP_P.Count - 1
                With glEncStatsP_P(p)

                    ' Only career totals pass: Year, Franchise, Team and Pitcher must all be 0.
                    If .Year = 0 And .Franchise = 0 And .Team = 0 And .Pitcher = 0 Then
                        Dim bAddStats As Boolean
                        bAddStats = True
                        If .bPlayoff <> glEncyclopedia.Playoff Then bAddStats = False

                        Dim intQual As Integer
                        intQual = glEncyclopedia.IPQualR
                        If glEncyclopedia.Playoff Then intQual = glEncyclopedia.IPQualP

                        Select Case PitcherListX
                            Case 2, 4, 5, 6, 7, 8, 9
                                ' Here the divided value is a career total, so intQual is compared
                                ' with a player's whole-career figure, not a single season.
                                If .ReplayStats(10) / 3 < intQual Then bAddStats = False

                            Case Else

                        End Select

                        If bAddStats = True Then
                            Dim t As Single
                            ' The same pitching index string as the season routine; keep both
                            ' copies in step with the writer loop below.
                            t = .ReplayStats(Val(Mid("000217032223242627091415100507082101", (PitcherListX - 1) * 2 + 1, 2)))
                            Select Case PitcherListX
                                Case 4, 5, 8, 9
                                    ' A 0 slot is open for the first qualifying records. Otherwise
                                    ' a value must be strictly below rank 5 to enter.
                                    If t < dblLeaders(5, PitcherListX, 0) Or dblLeaders(5, PitcherListX, 0) = 0 Then
                                        Dim r, s As Integer
                                        For r = 1 To 5
                                            If t < dblLeaders(r, PitcherListX, 0) Or dblLeaders(r, PitcherListX, 0) = 0 Then
                                                For s = 4 To r Step -1
                                                    dblLeaders(s + 1, PitcherListX, 0) = dblLeaders(s, PitcherListX, 0)
                                                    dblLeaders(s + 1, PitcherListX, 1) = dblLeaders(s, PitcherListX, 1)
                                                Next
                                                dblLeaders(r, PitcherListX, 0) = t
                                                dblLeaders(r, PitcherListX, 1) = p
                                                Exit For
                                            End If
                                        Next

                                    End If
                                Case Else
                                    ' Higher values rank first here. Zero or negative values never
                                    ' enter because slots start at 0.
                                    If t > dblLeaders(5, PitcherListX, 0) Then
                                        Dim r, s As Integer
                                        For r = 1 To 5
                                            If t > dblLeaders(r, PitcherListX, 0) Then
                                                For s = 4 To r Step -1
                                                    dblLeaders(s + 1, PitcherListX, 0) = dblLeaders(s, PitcherListX, 0)
                                                    dblLeaders(s + 1, PitcherListX, 1) = dblLeaders(s, PitcherListX, 1)
                                                Next
                                                dblLeaders(r, PitcherListX, 0) = t
                                                dblLeaders(r, PitcherListX, 1) = p
                                                Exit For
                                            End If
                                        Next

                                    End If
                            End Select
                        End If

                    End If
                End With
            Next p
        Next PitcherListX

        ' Now write out the html
        Dim i As Integer
        For i = 1 To 18
            Dim strLks0() As String = Split("WINS*W-L%*STRIKEOUTS*ERA*WHIP*K/BB*K/9*BB/9*H/9*SAVES*HR*BB*IP*GS*CG*SHO*BF*L", "*")
            Column_Header_Box("franchiseleader", "", glWebSR)
            glWebSR.Write("<table alignment=center border=" & Chr(34) & "0" & Chr(34) & " cellspacing=" & Chr(34) & "2" & Chr(34) & ">" & vbCr)
            glWebSR.Write("<thead>" & vbCr)
            glWebSR.Write(strLks0(i - 1) & vbCr)

            glWebSR.Write("</thead>" & vbCr)
            glWebSR.Write("<tbody>" & vbCr)
            glWebSR.Write("<tr>")
            glWebSR.Write("<td width=5%></td>" & vbCr)
            glWebSR.Write("<td width=50%></td>" & vbCr)
            ' Three columns again, since career rows have no year.
            glWebSR.Write("<td width=45%></td>" & vbCr)
            glWebSR.Write("</tr>" & vbCr)

            ' Show Leader
            If dblLeaders(1, i, 1) > 0 Then
                Dim PL As c_EncStats
                PL = glEncStatsP_P(dblLeaders(1, i, 1))
                Dim strCPic As String
                Dim strEncWPic As String
                strEncWPic = GetEncWebPPic(PL.UID, 0)

                strCPic = ""
                glWebSR.Write("<tr>" & vbCr)
                If strEncWPic <> "" Then

                    Dim strSplit() As String
                    strSplit = Split(strEncWPic, "\")
                    strCPic = strSplit(UBound(strSplit))
                    FileCopy(strEncWPic, strIPath & strCPic)

                    glWebSR.Write("<td></td>" & vbCr)
                    glWebSR.Write("<td rowspan=3 align=left><img src=" & Chr(34) & "../assets/" & strCPic & Chr(34) & "height= " & Chr(34) & "90" & Chr(34) & " width=" & Chr(34) & "60" & Chr(34) & " /></td>" & vbCr)
                Else
                    glWebSR.Write("<td></td>" & vbCr)
                    glWebSR.Write("<td rowspan=3></td>" & vbCr)
                End If

                Dim PLink As String
                PLink = "<a href=" & Chr(34) & "../players/" & GetEncPLink(PL.UID) & ".htm" & Chr(34) & ">"

                glWebSR.Write("<td align=center><strong>" & PLink & glEncUID(PL.UID).cName & "</a></strong></td>" & vbCr)
                glWebSR.Write("</tr>" & vbCr)

                glWebSR.Write("<tr>" & vbCr)
                glWebSR.Write("<td></td>" & vbCr)
                glWebSR.Write("<td align=center><strong>" & PLink & glEncUID(PL.UID).sName & "</a></strong></td>" & vbCr)
                glWebSR.Write("</tr>" & vbCr)

                glWebSR.Write("<tr>" & vbCr)
                glWebSR.Write("<td></td>" & vbCr)

                Dim strSt As String
                Dim sgSI As Single
                strSt = ""
                ' The career value is looked up with the same index as the ranking pass above.
                sgSI = PL.ReplayStats(Val(Mid("000217032223242627091415100507082101", (i - 1) * 2 + 1, 2)))
                Select Case i
                    Case 2
                        strSt = Format(sgSI * 100, "###.0")
                    Case 4, 5, 6, 7, 8, 9
                        strSt = Format(sgSI, "###0.00")
                    ' The same thirds split as the season page: 455 gives W = 151 and b = 2, shown
                    ' as 151.2.
                    Case 13
                        Dim W As Integer
                        Dim b As Integer
                        W = Int(sgSI / 3)
                        b = sgSI - W * 3
                        strSt = Format(W + (b / 10), "###0.0")
                    Case Else
                        strSt = Format(sgSI, "###0")
                End Select

                glWebSR.Write("<td align=center><strong>" & strSt & "</strong></td>" & vbCr)
                glWebSR.Write("</tr>")

                PL = Nothing

            End If

            Dim q As Integer
            For q = 1 To 4
                If dblLeaders(q + 1, i, 1) > 0 Then
                    Dim A As c_EncStats
                    A = glEncStatsP_P(dblLeaders(q + 1, i, 1))

                    glWebSR.Write("<tr>" & vbCr)

                    glWebSR.Write("<td align=left>" & q + 1 & ". </td>" & vbCr)
                    Dim ALink As String
                    ALink = "<a href=" & Chr(34) & "../players/" & GetEncPLink(A.UID) & ".htm" & Chr(34) & ">"
                    glWebSR.Write("<td align=left>" & ALink & GetEncUIDName(A.UID) & "</a></td>" & vbCr)

                    Dim strSt As String
                    Dim sgSI As Single
                    strSt = ""
                    sgSI = A.ReplayStats(Val(Mid("000217032223242627091415100507082101", (i - 1) * 2 + 1, 2)))
                    Select Case i
                        Case 2
                            strSt = Format(sgSI * 100, "###.0")
                        Case 4, 5, 6, 7, 8, 9
                            strSt = Format(sgSI, "###0.00")
                        Case 13
                            Dim W As Integer
                            Dim b As Integer
                            W = Int(sgSI / 3)
                            b = sgSI - W * 3
                            strSt = Format(W + (b / 10), "###0.0")
                        Case Else
                            strSt = Format(sgSI, "###0")
                    End Select

                    ' The value cell for ranks 2 to 5 is not bold, unlike the leader's value.
                    glWebSR.Write("<td align=center>" & strSt & "</td>" & vbCr)

                    glWebSR.Write("</tr>" & vbCr)

                    A = Nothing

                End If
            Next q

            glWebSR.Write("</tbody>" & vbCr)
            glWebSR.Write("</table>" & vbCr)

            Div_Footer_Box(glWebSR)

        Next i

        ' Called once after all 18 pitching tables.
        CloseEncHTML()

    End Sub

End Module
