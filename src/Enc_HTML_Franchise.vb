' Builds one static HTML page for a single franchise of the encyclopedia and copies the franchise
' logo and leader photos into the shared assets folder. WebEncFranchise sets
' glEncData.FranchiseID, opens the page on the global glWebFS/glWebSR pair, writes the title block
' and then calls the section writers in a fixed order before closing the stream. Every section
' writer writes through glWebSR and reads glEncData.FranchiseID, so they only work between the
' open and close steps of WebEncFranchise. glEncyclopedia.Playoff decides throughout whether
' playoff or regular-season rows are selected. GetEncPLink builds the player page names used in
' links and records each linked UID in glEncData.HTMLUID.
Imports System.IO

Module Enc_HTML_Franchise
    ''' <summary>
    ''' Entry point for one franchise page; sWhich is the index into glEncFranchise, and the whole
    ''' page is written from that entry and from the global stat lists filtered by it.
    ''' </summary>
    Public Sub WebEncFranchise(ByVal sWhich As Integer)

        ' The output folder name is the trimmed, lower-cased encyclopedia name, with "_playoffs"
        ' appended in playoff mode, so regular-season and playoff pages land in separate trees,
        ' e.g. " Classic " becomes "classic" or "classic_playoffs".
        Dim sFile As String = LCase$(Trim$(glData.Encname))
        If glEncyclopedia.Playoff = True Then sFile = sFile & "_playoffs"
        ' CheckENCHTML receives the folder name before any path below it (franchises, assets) is
        ' used to copy or open files.
        CheckENCHTML(sFile)
        Dim sSP As String = glUserPath & "ENCHTML\" & sFile & "\franchises\"
        Dim sAssetD As String = glUserPath & "ENCHTML\" & sFile + "\assets\"

        ' Stored globally because every ShowFranchiseHTML* helper below reads
        ' glEncData.FranchiseID instead of taking a parameter; it must be set before any of them
        ' run.
        glEncData.FranchiseID = sWhich
        With glEncFranchise(sWhich)
            ' The logo path comes back as a full path or an empty string; only the file name part
            ' is needed for the page.
            Dim sPLogo As String = fGetFranchiseLogo(.LogoTeam, 0)
            ' Parsed as (sPLogo = "") = False, so the copy only happens when a logo path was
            ' returned.
            If sPLogo = "" = False Then
                ' Removing the logos folder prefix leaves the file name, which is then copied
                ' under the same name into the page's assets folder so the relative src
                ' "../assets/..." resolves from the franchises folder.
                sPLogo = Replace(sPLogo, glUserPath & "pictures\logos\", "")
                FileCopy(glUserPath & "pictures\logos\" & sPLogo, sAssetD & sPLogo)
            End If


            SaveEncAssets(glUserPath & "ENCHTML\" & Trim$(glData.Encname))
            ' The page file name is the franchise name with spaces turned into underscores, e.g.
            ' "Port City Grays" becomes "Port_City_Grays.htm"; the writer is created on the global
            ' stream so all helpers share it.
            OpenWebFile(glWebFS, sSP & Replace(.Name, " ", "_") & ".htm")
            glWebSR = New StreamWriter(glWebFS)
            ' The franchise colour is copied into the global HTML settings before any HTML for
            ' this page is written.
            glEncData.HTMLColor = .BColour

            LoadEncHTMLHeader(False)

            ' Three nested boxes are opened here: wrapper, then franchiseheader, then
            ' franchiselogo; the footer after the image closes only the innermost one.
            Column_Header_Box("wrapper", "", glWebSR)
            Column_Header_Box("franchiseheader", "", glWebSR)
            Column_Header_Box("franchiselogo", "", glWebSR)
            ' The same logo image is written again in the right-hand box further down; when no
            ' logo was found sPLogo is empty and the src becomes just "../assets/".
            glWebSR.WriteLine("<img align=center src=" & Chr(34) & "../assets/" & sPLogo & Chr(34) & "height= " & Chr(34) & "120" & Chr(34) & " width=" & Chr(34) & "90" & Chr(34) & " />")

            Div_Footer_Box(glWebSR)

            Column_Header_Box("franchisetitle", "", glWebSR)
            glWebSR.WriteLine("<p " & fClassName("header_stats") & ">" & .Name & "</p>")


            ' YearLog entry 0 is not counted as a season: it supplies the overall record below,
            ' and the year-by-year table also starts at entry 1, so a log of 11 entries reports 10
            ' seasons.
            Dim buf As String = "Seasons: " & .YearLog.Count - 1 & " (" & .StartY
            ' Parsed as (.StartY = .EndY) = False, so a one-year franchise shows "(1950)" while a
            ' longer one shows "(1950 to 1960)".
            If .StartY = .EndY = False Then buf = buf & " to " & .EndY
            buf = buf & ")"

            glWebSR.WriteLine("<p" & fClassName("jc") & " >" & buf & "</p>")

            ' ReplayStats 2, 3 and 4 of the summary entry are wins, losses and winning percentage;
            ' "#.000" drops the leading zero, so 0.5 prints as ".500".
            buf = "Record: " & .YearLog(0).ReplayStats(2) & "-" & .YearLog(0).ReplayStats(3) & ",  " & Format(.YearLog(0).ReplayStats(4), "#.000") & " W-L%"
            glWebSR.WriteLine("<p" & fClassName("jc") & " >" & buf & "</p>")

            buf = "Div Wins: " & .Pennants & ", Playoffs: " & .Playoffs & ", Championships: " & .Champs
            glWebSR.WriteLine("<p" & fClassName("jc") & " >" & buf & "</p>")

            Dim sTeams As New List(Of String)

            ' Collects the name of every team whose Franchise field equals the current franchise,
            ' giving every name this franchise has played under.
            For i As Integer = 0 To glEncTeams.Count - 1
                If glEncTeams(i).Franchise = glEncData.FranchiseID Then
                    sTeams.Add(glEncTeams(i).Name)
                End If
            Next i
            sTeams.Sort()
            buf = "Teams"
            ' The Teams line is written only when more than one name exists; with names "Grays"
            ' and "Blues" sorted it reads "Teams, Blues, Grays", and a single-name franchise gets
            ' no line at all.
            If sTeams.Count > 1 Then
                For i As Integer = 0 To sTeams.Count - 1
                    buf = buf & ", " & sTeams(i)
                Next i
                glWebSR.WriteLine("<p" & fClassName("jc") & " >" & buf & "</p>")
            End If
            ' Closes franchisetitle; the logo box that follows sits beside the title inside
            ' franchiseheader.
            Div_Footer_Box(glWebSR)

            Column_Header_Box("franchiselogor", "", glWebSR)
            glWebSR.WriteLine("<img align=center src=" & Chr(34) & "../assets/" & sPLogo & Chr(34) & "height= " & Chr(34) & "120" & Chr(34) & " width=" & Chr(34) & "90" & Chr(34) & " />")
            Div_Footer_Box(glWebSR)
            ' The second footer closes franchiseheader; wrapper stays open for the sections that
            ' follow.
            Div_Footer_Box(glWebSR)

            glWebSR.WriteLine("&nbsp;")
            glWebSR.WriteLine("&nbsp;")

            ' The sections appear on the page in this call order; the last four each replace
            ' glEncFilter and glEncData.StatCat, so nothing set by one carries into the next.
            ShowFranchiseHTMLLeaders(sAssetD)
            ShowFranchiseHTMLYBY()
            ShowFranchiseHTMLBatting()
            ShowFranchiseHTMLPitching()
            ShowFranchiseHTMLBattingIND()
            ShowFranchiseHTMLPitchingIND()
            ShowFranchiseHTMLBattingSeason()
            ShowFranchiseHTMLPitchingSeason()


            ' Web_Close_PBP writes the page ending before the writer is closed.
            Web_Close_PBP(glWebSR)

            ' The writer is closed before the stream so its buffered text is flushed into the
            ' file; both globals are then cleared so the next page starts with a fresh pair.
            glWebSR.Close()
            glWebFS.Close()
            glWebSR = Nothing
            glWebFS = Nothing

        End With
    End Sub

    ''' <summary>
    ''' Career batting table for the franchise: a new filter drops any earlier filter settings, then
    ''' GetBatterStatsTeam fills the data that ShowCareerBattingHTML renders, so the two calls must
    ''' stay in this order.
    ''' </summary>
    Sub ShowFranchiseHTMLBattingIND()

        glEncData.StatCat = 1

        glEncFilter = New c_EncFilter

        glEncFilter.Sort = 13
        glEncFilter.Franchise = glEncData.FranchiseID
        GetBatterStatsTeam()

        ShowCareerBattingHTML()

    End Sub

    ''' <summary>
    ''' Pitching counterpart of the career batting table, using StatCat 2 and sort key 3 with the
    ''' same fill-then-render order.
    ''' </summary>
    Sub ShowFranchiseHTMLPitchingIND()

        glEncData.StatCat = 2

        glEncFilter = New c_EncFilter
        glEncFilter.Sort = 3
        glEncFilter.Franchise = glEncData.FranchiseID
        GetPitcherStatsTeam()

        ShowCareerPitchingHTML()

    End Sub

    ''' <summary>
    ''' Single-season batting table; it differs from the career version only in StatCat 4 and the
    ''' season getter and renderer.
    ''' </summary>
    Sub ShowFranchiseHTMLBattingSeason()

        glEncData.StatCat = 4

        glEncFilter = New c_EncFilter
        glEncFilter.Sort = 13
        glEncFilter.Franchise = glEncData.FranchiseID
        GetBatterStatsSeason()

        ShowSeasonBattingHTML()

    End Sub

    ''' <summary>
    ''' Single-season pitching table with StatCat 5, sort key 3 and the season getter and renderer.
    ''' </summary>
    Sub ShowFranchiseHTMLPitchingSeason()

        glEncData.StatCat = 5

        glEncFilter = New c_EncFilter
        glEncFilter.Sort = 3
        glEncFilter.Franchise = glEncData.FranchiseID
        GetPitcherStatsSeason()

        ShowSeasonPitchingHTML()

    End Sub

    ''' <summary>
    ''' Writes the team batting table: one row per season of the franchise that matches the current
    ''' playoff mode, sorted by year, then a bold TOTAL row and, for regular-season pages with real
    ''' stats available, an italic REAL row.
    ''' </summary>
    Sub ShowFranchiseHTMLBatting()


        Column_Header_Box("franchiseheaderrow", "", glWebSR)
        AddEncHTMLHeader("FRANCHISE BATTING" & UCase$(fGetRP()))
        Div_Footer_Box(glWebSR)

        Column_Header_Box("stattable", "", glWebSR)

        ' The thead is opened and closed empty; the column header row is written as the first row
        ' of tbody.
        glWebSR.Write("<table padding=5px " & fClassName("hot_new") & " width=" & Chr(34) & "100%" & Chr(34) & " border=" & Chr(34) & "0" & Chr(34) & " cellspacing=" & Chr(34) & "2" & Chr(34) & ">" + vbCr)
        glWebSR.Write("<thead>" + vbCr)
        glWebSR.Write("</thead>" + vbCr)
        glWebSR.Write("<tbody>" + vbCr)
        Dim wd As String = "12111112121111118"
        ' 26 labels: Year and Team, then 24 stat columns that line up with ReplayStats indexes 0
        ' to 23, so index 0 is W, 3 is R/G, 17 to 20 are BA to OPS and 23 is Fld%.
        Dim xHead() As String = Split("Year*Team*W*L*POS*R/G*G*PA*AB*R*H*2B*3B*HR*RBI*SB*CS*BB*SO*BA*OBP*SLG*OPS*E*DP*Fld%", "*")

        glWebSR.Write("<tr" & fClassName("boxhead") & ">")

        ' Widths are shares of 28.4 units: Team gets 3 units (3 / 28.4 * 100 = 10.6%) and every
        ' other column 1 unit (3.5%), so the 26 columns total about 98.6%.
        For i As Integer = 0 To UBound(xHead)
            Select Case i
                Case 1
                    glWebSR.Write("<td align=left width=" & Chr(34) & Format(3 / 28.4 * 100, "###.0") & "%" & Chr(34) & "><strong>" & xHead(i) & "</strong></td>" & vbCr)
                Case 0
                    glWebSR.Write("<td align=center width=" & Chr(34) & Format(1 / 28.4 * 100, "###.0") & "%" & Chr(34) & "><strong>" & xHead(i) & "</strong></td>" & vbCr)
                Case Else
                    glWebSR.Write("<td align=right width=" & Chr(34) & Format(1 / 28.4 * 100, "###.0") & "%" & Chr(34) & "><strong>" & xHead(i) & "</strong></td>" & vbCr)
            End Select
        Next i

        glWebSR.Write("</tr>")
        With glEncFranchise(glEncData.FranchiseID)
            ' Slot 0 of Years is never filled; real entries start at 1 so that UBound(Years)
            ' equals the number of matching seasons.
            Dim Years(0) As Integer
            Dim bDone As Boolean
            Dim iY, iStart As Integer
            For i As Integer = 0 To glEncFranchise(glEncData.FranchiseID).TeamStatBNew.Count - 1
                ' Only team-stat records whose playoff flag equals the current mode are kept, so
                ' playoff pages list playoff seasons only.
                If glEncStatsT_B(glEncFranchise(glEncData.FranchiseID).TeamStatBNew(i)).bPlayoff = glEncyclopedia.Playoff Then
                    ReDim Preserve Years(UBound(Years) + 1)
                    Years(UBound(Years)) = glEncFranchise(glEncData.FranchiseID).TeamStatBNew(i)
                End If
            Next

            ' Bubble sort by year over slots 1 onward; it repeats passes until one makes no swap,
            ' e.g. years 1952, 1950, 1951 become 1950, 1951, 1952 after two swapping passes. With
            ' zero or one entry the inner loop does nothing.
            Do
                bDone = True
                For i As Integer = 1 To UBound(Years) - 1
                    If glEncStatsT_B(Years(i)).Year > glEncStatsT_B(Years(i + 1)).Year Then
                        bDone = False
                        iY = Years(i)
                        Years(i) = Years(i + 1)
                        Years(i + 1) = iY
                    End If

                Next i
            Loop Until bDone = True

            iStart = 1
            For i As Integer = 1 To UBound(Years)
                With glEncStatsT_B(Years(i))
                    glWebSR.Write("<tr " & fClassName("borderbottom") & ">")

                    glWebSR.Write("<td align=center>" & .Year & "</td>" & vbCr)
                    ' The team name comes from that season's team index, so seasons under
                    ' different names show their own name.
                    glWebSR.Write("<td align=left>" & glEncTeams(.Team).Name & "</td>" & vbCr)

                    For j As Integer = 0 To 23
                        ' The general format is used by default; indexes 17 to 20 and 23 get three
                        ' decimals and index 3 (R/G) gets two, e.g. 4.567 prints as "4.57".
                        Dim sS As String = Format$(.ReplayStats(j), "")
                        Select Case j
                            Case 17 To 20, 23
                                sS = Format$(.ReplayStats(j), "##.000")
                            Case 3
                                sS = Format$(.ReplayStats(j), "#0.00")
                        End Select
                        glWebSR.Write("<td align=right>" & sS & "</td>" & vbCr)

                    Next
                    glWebSR.Write("</tr>")


                End With

            Next
            ' The franchise keeps separate summary records for regular season and playoffs; the
            ' one matching the mode feeds the TOTAL row.
            Dim iTStat As Integer = .BatStatR
            If glEncyclopedia.Playoff = True Then iTStat = .BatStatP

            With glEncStatsT_B(iTStat)
                glWebSR.Write("<tr " & fClassName("borderbottom3") & ">")

                glWebSR.Write("<td align=center></td>" & vbCr)
                glWebSR.Write("<td align=left><strong>TOTAL</strong></td>" & vbCr)

                For i As Integer = 0 To 23
                    Dim sS As String = Format$(.ReplayStats(i), "")
                    Select Case i
                        Case 17 To 20, 23
                            sS = Format$(.ReplayStats(i), "##.000")
                        Case 3
                            sS = Format$(.ReplayStats(i), "#0.00")
                        ' Only the TOTAL and REAL rows format index 2 with one decimal; the season
                        ' rows show it in the general format.
                        Case 2
                            sS = Format$(.ReplayStats(i), "#0.0")
                    End Select
                    glWebSR.Write("<td align=right><strong>" & sS & "</strong></td>" & vbCr)
                Next
                glWebSR.Write("</tr>")
            End With

            ' The REAL row is written only for regular-season pages and only when the encyclopedia
            ' holds real stats; inside this block Playoff is False, so iTStat stays BatStatR.
            If glEncyclopedia.Playoff = False And glEncyclopedia.NoRealStats = False Then
                iTStat = .BatStatR
                If glEncyclopedia.Playoff = True Then iTStat = .BatStatP

                With glEncStatsT_B(iTStat)
                    glWebSR.Write("<tr " & fClassName("borderbottom") & ">")

                    glWebSR.Write("<td align=center></td>" & vbCr)
                    glWebSR.Write("<td align=left><i>REAL</i></td>" & vbCr)
                    For i As Integer = 0 To 23
                        Dim sS As String = Format$(.RealStats(i), "")
                        Select Case i
                            Case 17 To 20, 23
                                sS = Format$(.RealStats(i), "##.000")
                            Case 3
                                sS = Format$(.RealStats(i), "#0.00")
                            Case 2
                                sS = Format$(.RealStats(i), "#0.0")
                        End Select
                        glWebSR.Write("<td align=right><i>" & sS & "</i></td>" & vbCr)
                    Next
                    glWebSR.Write("</tr>")
                End With
            End If
        End With
        glWebSR.Write("</tbody>" + vbCr)
        glWebSR.Write("</table>" + vbCr)

        Div_Footer_Box(glWebSR)

    End Sub

    ''' <summary>
    ''' Pitching version of the team table, built the same way from TeamStatPNew and glEncStatsT_P,
    ''' with TOTAL and REAL rows from the pitching summary records.
    ''' </summary>
    Sub ShowFranchiseHTMLPitching()


        Column_Header_Box("franchiseheaderrow", "", glWebSR)
        AddEncHTMLHeader("FRANCHISE PITCHING" & UCase$(fGetRP()))
        Div_Footer_Box(glWebSR)

        Column_Header_Box("stattable", "", glWebSR)

        glWebSR.Write("<table padding=5px " & fClassName("hot_new") & " width=" & Chr(34) & "100%" & Chr(34) & " border=" & Chr(34) & "0" & Chr(34) & " cellspacing=" & Chr(34) & "2" & Chr(34) & ">" + vbCr)
        glWebSR.Write("<thead>" + vbCr)
        glWebSR.Write("</thead>" + vbCr)
        glWebSR.Write("<tbody>" + vbCr)
        ' 24 labels: Year, Team, then 22 stat columns matching ReplayStats 0 to 21, so 3 is RA/G,
        ' 4 ERA, 16 to 18 WHIP, SO9 and HR9, and 21 Fld%.
        Dim xHead() As String = Split("Year*Team*W*L*POS*RA/G*ERA*G*CG*SHO*SV*IP*H*R*ER*HR*BB*SO*WHIP*SO9*HR9*E*DP*Fld%", "*")

        glWebSR.Write("<tr" & fClassName("boxhead") & ">")

        For i As Integer = 0 To UBound(xHead)
            Select Case i
                Case 1
                    ' Widths are shares of 27.4 units: Team is 3 units (10.9%) and the rest 1 unit
                    ' (3.6%), about 94.9% in all.
                    glWebSR.Write("<td align=left width=" & Chr(34) & Format(3 / 27.4 * 100, "###.0") & "%" & Chr(34) & "><strong>" & xHead(i) & "</strong></td>" & vbCr)
                Case 0
                    glWebSR.Write("<td align=center width=" & Chr(34) & Format(1 / 27.4 * 100, "###.0") & "%" & Chr(34) & "><strong>" & xHead(i) & "</strong></td>" & vbCr)
                Case Else
                    glWebSR.Write("<td align=right width=" & Chr(34) & Format(1 / 27.4 * 100, "###.0") & "%" & Chr(34) & "><strong>" & xHead(i) & "</strong></td>" & vbCr)
            End Select
        Next i
        glWebSR.Write("</tr>")

        With glEncFranchise(glEncData.FranchiseID)
            Dim Years(0) As Integer
            Dim bDone As Boolean
            Dim iY, iStart As Integer
            For i As Integer = 0 To glEncFranchise(glEncData.FranchiseID).TeamStatPNew.Count - 1
                If glEncStatsT_P(glEncFranchise(glEncData.FranchiseID).TeamStatPNew(i)).bPlayoff = glEncyclopedia.Playoff Then
                    ReDim Preserve Years(UBound(Years) + 1)
                    Years(UBound(Years)) = glEncFranchise(glEncData.FranchiseID).TeamStatPNew(i)
                End If
            Next

            Do
                bDone = True
                ' Same bubble sort as the batting table, ordering the kept pitching records by
                ' year from slot 1 up.
                For i As Integer = 1 To UBound(Years) - 1
                    If glEncStatsT_P(Years(i)).Year > glEncStatsT_P(Years(i + 1)).Year Then
                        bDone = False
                        iY = Years(i)
                        Years(i) = Years(i + 1)
                        Years(i + 1) = iY
                    End If

                Next i
            Loop Until bDone = True

            iStart = 1
            For i As Integer = 1 To UBound(Years)
                With glEncStatsT_P(Years(i))
                    glWebSR.Write("<tr " & fClassName("borderbottom") & ">")

                    glWebSR.Write("<td align=center>" & .Year & "</td>" & vbCr)
                    glWebSR.Write("<td align=left>" & glEncTeams(.Team).Name & "</td>" & vbCr)

                    For j As Integer = 0 To 21
                        Dim sS As String = Format$(.ReplayStats(j), "")
                        Select Case j
                            ' Rate columns RA/G, ERA, WHIP, SO9 and HR9 get two decimals; fielding
                            ' percentage gets three; all other columns keep the general format.
                            Case 3, 4, 16, 17, 18
                                sS = Format$(.ReplayStats(j), "#0.00")
                            Case 21
                                sS = Format$(.ReplayStats(j), "##.000")
                        End Select

                        glWebSR.Write("<td align=right>" & sS & "</td>" & vbCr)

                    Next
                    glWebSR.Write("</tr>")


                End With

            Next
            ' The summary record for the current mode supplies the TOTAL row, which also formats
            ' index 2 with one decimal.
            Dim iTStat As Integer = .PitchStatR
            If glEncyclopedia.Playoff = True Then iTStat = .PitchStatP

            With glEncStatsT_P(iTStat)
                glWebSR.Write("<tr " & fClassName("borderbottom3") & ">")
                glWebSR.Write("<td align=center></td>" & vbCr)
                glWebSR.Write("<td align=left><strong>TOTAL</strong></td>" & vbCr)

                For i As Integer = 0 To 21
                    Dim sS As String = Format$(.ReplayStats(i), "")
                    Select Case i
                        Case 21
                            sS = Format$(.ReplayStats(i), "##.000")
                        Case 3, 4, 16, 17, 18
                            sS = Format$(.ReplayStats(i), "#0.00")
                        Case 2
                            sS = Format$(.ReplayStats(i), "#0.0")
                    End Select
                    glWebSR.Write("<td align=right><strong>" & sS & "</strong></td>" & vbCr)
                Next
                glWebSR.Write("</tr>")
            End With

            If glEncyclopedia.Playoff = False And glEncyclopedia.NoRealStats = False Then
                iTStat = .PitchStatR
                If glEncyclopedia.Playoff = True Then iTStat = .PitchStatP

                With glEncStatsT_P(iTStat)
                    glWebSR.Write("<tr " & fClassName("borderbottom") & ">")
                    glWebSR.Write("<td align=center></td>" & vbCr)
                    glWebSR.Write("<td align=left><i>REAL</i></td>" & vbCr)
                    For i As Integer = 0 To 21
                        ' The REAL row defaults to "###0", so plain counts show as whole numbers;
                        ' the same rate-column overrides as the TOTAL row follow.
                        Dim sS As String = Format$(.RealStats(i), "###0")
                        Select Case i
                            Case 21
                                sS = Format$(.RealStats(i), "##.000")
                            Case 3, 4, 16, 17, 18
                                sS = Format$(.RealStats(i), "#0.00")
                            Case 2
                                sS = Format$(.RealStats(i), "#0.0")
                        End Select

                        glWebSR.Write("<td align=right><i>" & sS & "</i></td>" & vbCr)
                    Next
                    glWebSR.Write("</tr>")
                End With
            End If
        End With


        glWebSR.Write("</tbody>" + vbCr)
        glWebSR.Write("</table>" + vbCr)

        Div_Footer_Box(glWebSR)

    End Sub

    ''' <summary>
    ''' Writes the year-by-year history: one row per YearLog entry from 1 up, sorted by year, a
    ''' TOTAL row when there is more than one season, and a REAL row whenever real stats exist.
    ''' </summary>
    Sub ShowFranchiseHTMLYBY()

        Column_Header_Box("franchiseheaderrow", "", glWebSR)
        AddEncHTMLHeader("YEAR BY YEAR HISTORY")
        Div_Footer_Box(glWebSR)

        Column_Header_Box("stattable", "", glWebSR)

        glWebSR.Write("<table padding=5px " & fClassName("hot_new") & " width=" & Chr(34) & "100%" & Chr(34) & " border=" & Chr(34) & "0" & Chr(34) & " cellspacing=" & Chr(34) & "2" & Chr(34) & ">" + vbCr)
        glWebSR.Write("<thead>" + vbCr)
        ' 17 labels; the spaces before Team and Managers match the leading space written into
        ' those cells.
        Dim xHead() As String = Split("Year* Team*Lg*G*W*L*W-L%*Finish*GB*Playoffs*R*RA*BAge*PAge*#Bat*#Pit* Managers", "*")
        glWebSR.Write("</thead>" + vbCr)
        glWebSR.Write("<tbody>" + vbCr)

        ' Each digit of wd is the width in units of the column at that position, divided by 27.4;
        ' e.g. Team reads Mid$(wd, 2, 1) = "2", giving 2 / 27.4 * 100 = 7.3%, and Managers reads
        ' "8", giving 29.2%.
        Dim wd As String = "12111112131111118"
        glWebSR.Write("<tr" & fClassName("boxhead") & ">")

        For i As Integer = 0 To UBound(xHead)
            Select Case i
                ' Team and Managers are left-aligned, the columns listed next are centred, and the
                ' numeric rest is right-aligned.
                Case 1, 16
                    glWebSR.Write("<td align=left width=" & Chr(34) & Format((Val(Mid$(wd, i + 1, 1)) / 27.4 * 100), "###.0") & "%" & Chr(34) & "><strong>" & xHead(i) & "</strong></td>" & vbCr)
                Case 0, 2, 7, 9, 12, 13, 14, 15
                    ' Lg ignores its wd digit and uses 1.5 units, 1.5 * 100 / 27.4 = 5.5%.
                    If i = 2 Then
                        glWebSR.Write("<td align=center width=" & Chr(34) & Format(1.5 * 100 / 27.4, "###.0") & "%" & Chr(34) & "><strong>" & xHead(i) & "</strong></td>" & vbCr)
                    Else
                        glWebSR.Write("<td align=center width=" & Chr(34) & Format((Val(Mid$(wd, i + 1, 1)) / 27.4 * 100), "###.0") & "%" & Chr(34) & "><strong>" & xHead(i) & "</strong></td>" & vbCr)
                    End If
                Case Else
                    glWebSR.Write("<td align=right width=" & Chr(34) & Format((Val(Mid$(wd, i + 1, 1)) / 27.4 * 100), "###.0") & "%" & Chr(34) & "><strong>" & xHead(i) & "</strong></td>" & vbCr)

            End Select
        Next

        glWebSR.Write("</tr>" + vbCr)

        Dim YearIndex() As Integer
        Dim bDone As Boolean

        ' YearIndex holds positions into YearLog; slot 0 stays 0 and is skipped, matching the
        ' summary entry 0 that is never listed.
        ReDim YearIndex(glEncFranchise(glEncData.FranchiseID).YearLog.Count - 1)
        For y As Integer = 1 To glEncFranchise(glEncData.FranchiseID).YearLog.Count - 1
            YearIndex(y) = y
        Next
        ' Sorts the positions by the year stored in YearLog, e.g. positions 1, 2, 3 holding 1952,
        ' 1950, 1951 become 2, 3, 1; YearLog itself is not reordered.
        Do
            bDone = True
            For i As Integer = 1 To UBound(YearIndex) - 1
                If glEncFranchise(glEncData.FranchiseID).YearLog(YearIndex(i)).Year > glEncFranchise(glEncData.FranchiseID).YearLog(YearIndex(i + 1)).Year Then
                    bDone = False
                    Dim iX As Integer = YearIndex(i)
                    YearIndex(i) = YearIndex(i + 1)
                    YearIndex(i + 1) = iX
                End If
            Next

        Loop Until bDone = True
        ' Running sums for the TOTAL and REAL rows: yRecord gathers runs scored and ManRecord runs
        ' allowed, with element 1 for replay and 2 for real figures; element 0 is unused.
        Dim ManRecord(2) As Integer
        Dim yRecord(2) As Integer
        For a As Integer = 1 To UBound(YearIndex)
            glWebSR.Write("<tr " & fClassName("borderbottom") & ">")
            With glEncFranchise(glEncData.FranchiseID).YearLog(YearIndex(a))
                glWebSR.Write("<td align=center>" & .Year & "</td>" & vbCr)
                glWebSR.Write("<td align=left> " & glEncTeams(.Team).Name & "</td>" & vbCr)

                glWebSR.Write("<td align=center>" & .League & "</td>" & vbCr)

                ' ReplayStats 1 to 4 are games, wins, losses and winning percentage, matching the
                ' G, W, L and W-L% headers.
                glWebSR.Write("<td align=right>" & .ReplayStats(1) & "</td>" & vbCr)
                glWebSR.Write("<td align=right>" & .ReplayStats(2) & "</td>" & vbCr)
                glWebSR.Write("<td align=right>" & .ReplayStats(3) & "</td>" & vbCr)
                glWebSR.Write("<td align=right>" & Format(.ReplayStats(4), "#.000") & "</td>" & vbCr)       'Winning Percentage
                ' Finish prints the place from ReplayStats(5), via fGetTH, followed by " of " and
                ' the size of the field from ReplayStats(6).
                glWebSR.Write("<td align=center>" & fGetTH(CInt(.ReplayStats(5))) & " of " & .ReplayStats(6) & "</td>" & vbCr)        'Div finish
                ' A games-behind value of 0 is shown as "--"; otherwise one decimal, e.g. 3.5
                ' prints as "3.5".
                If .ReplayStats(7) = 0 Then
                    glWebSR.Write("<td align=right>--</td>" & vbCr)        'GB
                Else
                    glWebSR.Write("<td align=right>" & Format(.ReplayStats(7), "##0.0") & "</td>" & vbCr)        'GB
                End If
                glWebSR.Write("<td align=center>" & .Playoff & "</td>" & vbCr)
                glWebSR.Write("<td align=right>" & .ReplayStats(8) & "</td>" & vbCr)      'Runs SCored
                glWebSR.Write("<td align=right>" & .ReplayStats(9) & "</td>" & vbCr)      'Runs Allowed
                ' Real runs are summed on every row even when the REAL row is not written later.
                yRecord(1) += .ReplayStats(8)
                yRecord(2) += .RealStats(8)
                ManRecord(1) += .ReplayStats(9)
                ManRecord(2) += .RealStats(9)
                glWebSR.Write("<td align=center>" & Format(.ReplayStats(10), "##0.0") & "</td>" & vbCr)      'Batting Age 
                glWebSR.Write("<td align=center>" & Format(.ReplayStats(11), "##0.0") & "</td>" & vbCr)
                glWebSR.Write("<td align=center>" & .ReplayStats(12) & "</td>" & vbCr)
                glWebSR.Write("<td align=center>" & .ReplayStats(13) & "</td>" & vbCr)
                Dim sM As String = ""
                ' Managers are joined with commas, each with a leading space and replay record,
                ' e.g. " A (40-30), B (50-42)"; a year with no managers leaves the cell holding
                ' only a space.
                For im As Integer = 0 To .Manager.Count - 1
                    With .Manager(im)
                        If sM = "" = False Then sM = sM & ","
                        sM = sM & " " & .Name & " (" & .ReplayW & "-" & .ReplayL & ")"

                    End With
                Next
                glWebSR.Write("<td align=left> " & sM & "</td>" & vbCr)

            End With
            glWebSR.Write("</tr>")

        Next


        ' With exactly one listed season the TOTAL row is skipped; the row stops after the RA
        ' column, and its games, wins, losses and percentage come from the franchise Record rather
        ' than from the sums.
        If UBound(YearIndex) > 1 Then
            glWebSR.Write("<tr " & fClassName("borderbottom3") & ">")

            With glEncFranchise(glEncData.FranchiseID).Record
                glWebSR.Write("<td></td>" & vbCr)
                glWebSR.Write("<td align=left><B>TOTAL</B></td>" & vbCr)
                glWebSR.Write("<td></td>" & vbCr)
                glWebSR.Write("<td align=right><B>" & .YearStat(0) & "</B></td>" & vbCr)
                glWebSR.Write("<td align=right><B>" & .YearStat(1) & "</B></td>" & vbCr)
                glWebSR.Write("<td align=right><B>" & .YearStat(2) & "</B></td>" & vbCr)
                glWebSR.Write("<td align=right><B>" & Format(.YearStat(3), "#.000") & "</B></td>" & vbCr)
                glWebSR.Write("<td></td>" & vbCr)
                glWebSR.Write("<td></td>" & vbCr)
                glWebSR.Write("<td></td>" & vbCr)
                glWebSR.Write("<td align=right><B>" & yRecord(1) & "</B></td>" & vbCr)
                glWebSR.Write("<td align=right><B>" & ManRecord(1) & "</B></td>" & vbCr)

            End With
            glWebSR.Write("</tr>")
        End If
        ' Unlike the batting and pitching tables, this REAL row does not depend on playoff mode.
        If glEncyclopedia.NoRealStats = False Then
            glWebSR.Write("<tr " & fClassName("borderbottom") & ">")

            With glEncFranchise(glEncData.FranchiseID).Record
                glWebSR.Write("<td></td>" & vbCr)
                glWebSR.Write("<td align=left><I>REAL</I></td>" & vbCr)
                glWebSR.Write("<td></td>" & vbCr)
                glWebSR.Write("<td align=right><I>" & .RealStat(0) & "</I></td>" & vbCr)
                glWebSR.Write("<td align=right><I>" & .RealStat(1) & "</I></td>" & vbCr)
                glWebSR.Write("<td align=right><I>" & .RealStat(2) & "</I></td>" & vbCr)
                glWebSR.Write("<td align=right><I>" & Format(.RealStat(3), "#.000") & "</I></td>" & vbCr)
                glWebSR.Write("<td></td>" & vbCr)
                glWebSR.Write("<td></td>" & vbCr)
                glWebSR.Write("<td></td>" & vbCr)
                glWebSR.Write("<td align=right><i>" & yRecord(2) & "</i></td>" & vbCr)
                glWebSR.Write("<td align=right><i>" & ManRecord(2) & "</i></td>" & vbCr)

            End With
            glWebSR.Write("</tr>")

        End If

        glWebSR.Write("</tbody>" + vbCr)
        glWebSR.Write("</table>" + vbCr)
        Div_Footer_Box(glWebSR)

    End Sub

    ''' <summary>
    ''' Writes career and single-season top-five lists: three batting and three pitching categories
    ''' for each, picked by scanning the player stat lists; the photo of each list's leader is
    ''' copied into sAssetD.
    ''' </summary>
    Sub ShowFranchiseHTMLLeaders(ByVal sAssetD As String)

        Column_Header_Box("franchiseheaderrow", "", glWebSR)
        If glEncyclopedia.Playoff = True Then
            glWebSR.WriteLine("<p" & fClassName("jc") & " >CAREER LEADERS - PLAYOFFS</p>")
        Else
            glWebSR.WriteLine("<p" & fClassName("jc") & " >CAREER LEADERS - REGULAR SEASON</p>")
        End If

        Div_Footer_Box(glWebSR)
        Column_Header_Box("stattable", "", glWebSR)

        ' Leader(rank, stat, 0) holds the value and Leader(rank, stat, 1) the index of the stat
        ' record; ranks 1 to 5 and stats 1 to 3 are used, index 0 of each dimension is not.
        Dim Leader(5, 3, 1) As Single
        ' The whole player list is scanned once per category; records start at index 1, so an
        ' index of 0 in the table means an empty rank.
        For stat As Integer = 1 To 3
            For b As Integer = 1 To glEncStatsPT_B.Count - 1
                With glEncStatsPT_B(b)
                    ' Year = 0 marks career rows; a row counts when either its own franchise or
                    ' its team's franchise is the current one.
                    If .Year = 0 And (.Franchise = glEncData.FranchiseID Or glEncTeams(.Team).Franchise = glEncData.FranchiseID) Then
                        Dim bGo As Boolean = True
                        ' Parsed as (.bPlayoff = glEncyclopedia.Playoff) = False, so records from
                        ' the other mode are skipped.
                        If .bPlayoff = glEncyclopedia.Playoff = False Then bGo = False
                        Dim iQual As Integer = glEncyclopedia.PAQualR
                        If glEncyclopedia.Playoff = True Then iQual = glEncyclopedia.PAQualP

                        ' The qualifier applies only to batting average; home run and RBI lists
                        ' take any player in the franchise and mode.
                        If .ReplayStats(1) < iQual And stat = 1 Then bGo = False
                        If bGo = True Then
                            ' Category 1 uses ReplayStats(13), 2 uses (7) and 3 uses (8), matching
                            ' the BATTING AVG, HOME RUNS and RBI headings written below.
                            Dim sngTest As Single = .ReplayStats(13)
                            If stat = 2 Then sngTest = .ReplayStats(7)
                            If stat = 3 Then sngTest = .ReplayStats(8)
                            ' A value enters only if it beats the fifth value, so zeros never
                            ' enter and ties keep the earlier record; e.g. list .320 .310 .300
                            ' .290 .280 and new .305 stops at rank 3, shifts .300 and .290 down
                            ' and drops .280.
                            If sngTest > Leader(5, stat, 0) Then
                                For i As Integer = 1 To 5
                                    If sngTest > Leader(i, stat, 0) Then
                                        Dim x As Integer = i
                                        ' Shifts ranks x to 4 down one place, from the bottom up
                                        ' so no entry is overwritten before it is copied.
                                        For i2 As Integer = 4 To x Step -1
                                            Leader(i2 + 1, stat, 0) = Leader(i2, stat, 0)
                                            Leader(i2 + 1, stat, 1) = Leader(i2, stat, 1)
                                        Next
                                        Leader(i, stat, 0) = sngTest
                                        Leader(i, stat, 1) = b
                                        Exit For
                                    End If
                                Next
                            End If
                        End If
                    End If
                End With
            Next
        Next
        For j As Integer = 1 To 3
            Column_Header_Box("franchiseleader", "", glWebSR)
            ' The category title is written as plain text inside thead, and an empty first row
            ' fixes the column widths at 5%, 50% and 45%.
            glWebSR.Write("<table alignment=center border=" & Chr(34) & "0" & Chr(34) & " cellspacing=" & Chr(34) & "2" & Chr(34) & ">" + vbCr)
            glWebSR.Write("<thead>" + vbCr)
            Dim xHead() As String = Split("BATTING AVG*HOME RUNS*RBI", "*")
            glWebSR.Write(xHead(j - 1) & vbCr)
            glWebSR.Write("</thead>" + vbCr)
            glWebSR.Write("<tbody>" + vbCr)
            glWebSR.Write("<tr>")
            glWebSR.Write("<td width=5%></td>" & vbCr)
            glWebSR.Write("<td width=50%></td>" & vbCr)
            glWebSR.Write("<td width=45%></td>" & vbCr)
            glWebSR.Write("</tr>" & vbCr)

            ' The leader gets a three-row block: photo cell spanning the rows, then cName, sName
            ' and the value on separate rows; an empty list writes nothing below the width row.
            If Leader(1, j, 1) > 0 Then

                With glEncStatsPT_B(Leader(1, j, 1))
                    Dim ImageD As String = ""
                    Dim sP As String = GetEncWebPPic(.UID, glEncData.FranchiseID)
                    glWebSR.Write("<tr>" & vbCr)
                    If sP = "" = False Then
                        ' The photo's file name is the last segment of its backslash path; it is
                        ' copied into assets under that name and referenced relatively.
                        Dim sPA() As String = Split(sP, "\")
                        ImageD = sPA(UBound(sPA))
                        FileCopy(sP, sAssetD & ImageD)
                        glWebSR.Write("<td></td>" & vbCr)
                        glWebSR.Write("<td rowspan=3 align=left><img src=" & Chr(34) & "../assets/" & ImageD & Chr(34) & "height= " & Chr(34) & "90" & Chr(34) & " width=" & Chr(34) & "60" & Chr(34) & " /></td>" & vbCr)

                    Else
                        glWebSR.Write("<td></td>" & vbCr)
                        glWebSR.Write("<td rowspan=3></td>" & vbCr)

                    End If

                    ' The link points to the player's page under ../players, named by GetEncPLink,
                    ' which also records the UID.
                    Dim sName As String = "<a href=" & Chr(34) & "../players/" & GetEncPLink(.UID) & ".htm" & Chr(34) & ">"

                    glWebSR.Write("<td align=center><strong>" & sName & glEncUID(.UID).cName & "</a></strong></td>" & vbCr)
                    glWebSR.Write("</tr>" & vbCr)

                    glWebSR.Write("<tr>" & vbCr)
                    glWebSR.Write("<td></td>" & vbCr)
                    glWebSR.Write("<td align=center><strong>" & sName & glEncUID(.UID).sName & "</a></strong></td>" & vbCr)
                    glWebSR.Write("</tr>" & vbCr)
                    glWebSR.Write("<tr>" & vbCr)
                    glWebSR.Write("<td></td>" & vbCr)
                    Dim sV As String = ""
                    Select Case j
                        Case 1
                            sV = Format$(.ReplayStats(13), "###.000")
                        Case 2
                            sV = Format$(.ReplayStats(7), "")
                        Case 3
                            sV = Format$(.ReplayStats(8), "")
                    End Select
                    glWebSR.Write("<td align=center><strong>" & sV & "</strong></td>" & vbCr)
                    glWebSR.Write("</tr>")
                End With
            End If
            ' Ranks 2 to 5 get one row each with the rank number, full name and value; empty ranks
            ' are skipped.
            For i As Integer = 1 To 4
                If Leader(i + 1, j, 1) > 0 Then
                    With glEncStatsPT_B(Leader(i + 1, j, 1))
                        glWebSR.Write("<tr>" & vbCr)
                        glWebSR.Write("<td align=right>" & i + 1 & ". </td>" & vbCr)

                        Dim sName As String = "<a href=" & Chr(34) & "../players/" & GetEncPLink(.UID) & ".htm" & Chr(34) & ">"

                        glWebSR.Write("<td align=left>" & sName & GetEncUIDName(.UID) & "</a></td>" & vbCr)

                        Dim sV As String = ""
                        Select Case j
                            Case 1
                                sV = Format$(.ReplayStats(13), "###.000")
                            Case 2
                                sV = Format$(.ReplayStats(7), "")
                            Case 3
                                sV = Format$(.ReplayStats(8), "")

                        End Select
                        glWebSR.Write("<td align=center>" & sV & "</td>" & vbCr)
                        glWebSR.Write("</tr>" & vbCr)
                    End With
                End If
            Next
            glWebSR.Write("</tbody>" + vbCr)
            glWebSR.Write("</table>" + vbCr)

            Div_Footer_Box(glWebSR)
        Next


        ' ReDim without Preserve clears the table so the pitching categories start empty.
        ReDim Leader(5, 3, 1)
        For stat As Integer = 1 To 3
            For b As Integer = 1 To glEncStatsPT_P.Count - 1
                With glEncStatsPT_P(b)
                    If .Year = 0 And (.Franchise = glEncData.FranchiseID Or glEncTeams(.Team).Franchise = glEncData.FranchiseID) Then
                        Dim bGo As Boolean = True
                        If .bPlayoff = glEncyclopedia.Playoff = False Then bGo = False
                        Dim iQual As Integer = glEncyclopedia.IPQualR
                        If glEncyclopedia.Playoff = True Then iQual = glEncyclopedia.IPQualP

                        ' Only the ERA list is qualified: ReplayStats(10) is divided by 3 before
                        ' comparison with the innings qualifier, so 450 becomes 150.
                        If .ReplayStats(10) / 3 < iQual And stat = 3 Then bGo = False
                        If bGo = True Then
                            ' Category 1 uses ReplayStats(0), 2 uses (17) and 3 uses (3), matching
                            ' WINS, STRIKEOUTS and ERA.
                            Dim sngTest As Single = .ReplayStats(0)
                            If stat = 2 Then sngTest = .ReplayStats(17)
                            If stat = 3 Then sngTest = .ReplayStats(3)
                            ' For ERA a lower value ranks higher and an empty rank is recognised
                            ' by a stored value of 0.
                            If stat = 3 Then
                                If sngTest < Leader(5, stat, 0) Or Leader(5, stat, 0) = 0 Then
                                    For i As Integer = 1 To 5
                                        ' Example: ranks 2.50, 2.80, empty, empty, empty and a new
                                        ' 2.60 stops at rank 2, shifts 2.80 to rank 3 and gives
                                        ' 2.50, 2.60, 2.80.
                                        If sngTest < Leader(i, stat, 0) Or Leader(i, stat, 0) = 0 Then
                                            Dim x As Integer = i
                                            For i2 As Integer = 4 To x Step -1
                                                Leader(i2 + 1, stat, 0) = Leader(i2, stat, 0)
                                                Leader(i2 + 1, stat, 1) = Leader(i2, stat, 1)
                                            Next
                                            Leader(i, stat, 0) = sngTest
                                            Leader(i, stat, 1) = b
                                            Exit For
                                        End If
                                    Next
                                End If
                            Else
                                If sngTest > Leader(5, stat, 0) Then
                                    For i As Integer = 1 To 5
                                        If sngTest > Leader(i, stat, 0) Then
                                            Dim x As Integer = i
                                            For i2 As Integer = 4 To x Step -1
                                                Leader(i2 + 1, stat, 0) = Leader(i2, stat, 0)
                                                Leader(i2 + 1, stat, 1) = Leader(i2, stat, 1)
                                            Next
                                            Leader(i, stat, 0) = sngTest
                                            Leader(i, stat, 1) = b
                                            Exit For
                                        End If
                                    Next
                                End If
                            End If
                        End If
                    End If
                End With
            Next
        Next
        For j As Integer = 1 To 3


            Column_Header_Box("franchiseleader", "", glWebSR)
            glWebSR.Write("<table alignment=center border=" & Chr(34) & "0" & Chr(34) & " cellspacing=" & Chr(34) & "2" & Chr(34) & ">" + vbCr)
            glWebSR.Write("<thead>" + vbCr)
            Dim xHead() As String = Split("WINS*STRIKEOUTS*ERA", "*")
            glWebSR.Write(xHead(j - 1) & vbCr)
            glWebSR.Write("</thead>" + vbCr)
            glWebSR.Write("<tbody>" + vbCr)
            glWebSR.Write("<tr>")
            glWebSR.Write("<td width=5%></td>" & vbCr)
            glWebSR.Write("<td width=50%></td>" & vbCr)
            glWebSR.Write("<td width=45%></td>" & vbCr)
            glWebSR.Write("</tr>" & vbCr)

            If Leader(1, j, 1) > 0 Then
                With glEncStatsPT_P(Leader(1, j, 1))
                    Dim ImageD As String = ""
                    Dim sP As String = GetEncWebPPic(.UID, glEncData.FranchiseID)
                    glWebSR.Write("<tr>" & vbCr)
                    If sP = "" = False Then
                        Dim sPA() As String = Split(sP, "\")
                        ImageD = sPA(UBound(sPA))
                        FileCopy(sP, sAssetD & ImageD)
                        glWebSR.Write("<td></td>" & vbCr)
                        glWebSR.Write("<td rowspan=3 align=left><img src=" & Chr(34) & "../assets/" & ImageD & Chr(34) & "height= " & Chr(34) & "90" & Chr(34) & " width=" & Chr(34) & "60" & Chr(34) & " /></td>" & vbCr)

                    Else
                        glWebSR.Write("<td></td>" & vbCr)
                        glWebSR.Write("<td rowspan=3></td>" & vbCr)

                    End If

                    Dim sName As String = "<a href=" & Chr(34) & "../players/" & GetEncPLink(.UID) & ".htm" & Chr(34) & ">"

                    glWebSR.Write("<td align=center><strong>" & sName & glEncUID(.UID).cName & "</a></strong></td>" & vbCr)
                    glWebSR.Write("</tr>" & vbCr)

                    glWebSR.Write("<tr>" & vbCr)
                    glWebSR.Write("<td></td>" & vbCr)
                    glWebSR.Write("<td align=center><strong>" & sName & glEncUID(.UID).sName & "</a></strong></td>" & vbCr)
                    glWebSR.Write("</tr>" & vbCr)
                    glWebSR.Write("<tr>" & vbCr)
                    glWebSR.Write("<td></td>" & vbCr)
                    Dim sV As String = ""
                    Select Case j
                        Case 1
                            sV = Format$(.ReplayStats(0), "")
                        Case 2
                            sV = Format$(.ReplayStats(17), "")
                        Case 3
                            ' ERA prints with two decimals, e.g. 2.6 becomes "2.60"; wins and
                            ' strikeouts keep the general format.
                            sV = Format$(.ReplayStats(3), "##0.00")

                    End Select
                    glWebSR.Write("<td align=center><strong>" & sV & "</strong></td>" & vbCr)
                    glWebSR.Write("</tr>")


                End With
            End If
            For i As Integer = 1 To 4
                If Leader(i + 1, j, 1) > 0 Then
                    With glEncStatsPT_P(Leader(i + 1, j, 1))
                        glWebSR.Write("<tr>" & vbCr)
                        glWebSR.Write("<td align=left>" & i + 1 & ". </td>" & vbCr)

                        Dim sName As String = "<a href=" & Chr(34) & "../players/" & GetEncPLink(.UID) & ".htm" & Chr(34) & ">"

                        glWebSR.Write("<td align=left>" & sName & GetEncUIDName(.UID) & "</a></td>" & vbCr)

                        Dim sV As String = ""
                        Select Case j
                            Case 1
                                sV = Format$(.ReplayStats(0), "")
                            Case 2
                                sV = Format$(.ReplayStats(17), "")
                            Case 3
                                sV = Format$(.ReplayStats(3), "##0.00")
                        End Select
                        glWebSR.Write("<td align=center>" & sV & "</td>" & vbCr)
                        glWebSR.Write("</tr>" & vbCr)

                    End With
                End If
            Next
            glWebSR.Write("</tbody>" + vbCr)
            glWebSR.Write("</table>" + vbCr)

            Div_Footer_Box(glWebSR)


        Next


        ' Heading for the single-season lists, written inside the stattable box that is still
        ' open.
        Column_Header_Box("franchiseheaderrow", "", glWebSR)
        If glEncyclopedia.Playoff = True Then
            glWebSR.WriteLine("<p" & fClassName("jc") & " >SEASON LEADERS - PLAYOFFS</p>")
        Else
            glWebSR.WriteLine("<p" & fClassName("jc") & " >SEASON LEADERS - REGULAR SEASON</p>")
        End If
        Div_Footer_Box(glWebSR)

        ' Cleared again so season batting starts with empty ranks.
        ReDim Leader(5, 3, 1)
        For stat As Integer = 1 To 3
            For b As Integer = 1 To glEncStatsPY_B.Count - 1
                With glEncStatsPY_B(b)
                    ' Year > 0 selects single-season rows, so one player can appear several times
                    ' with different years.
                    If .Year > 0 And (.Franchise = glEncData.FranchiseID Or glEncTeams(.Team).Franchise = glEncData.FranchiseID) Then
                        Dim bGo As Boolean = True
                        If .bPlayoff = glEncyclopedia.Playoff = False Then bGo = False
                        ' Season lists use their own regular-season and playoff plate-appearance
                        ' qualifiers.
                        Dim iQual As Integer = glEncyclopedia.PAQualSR
                        If glEncyclopedia.Playoff = True Then iQual = glEncyclopedia.PAQualSP

                        If .ReplayStats(1) < iQual And stat = 1 Then bGo = False
                        If bGo = True Then
                            Dim sngTest As Single = .ReplayStats(13)
                            If stat = 2 Then sngTest = .ReplayStats(7)
                            If stat = 3 Then sngTest = .ReplayStats(8)
                            If sngTest > Leader(5, stat, 0) Then
                                For i As Integer = 1 To 5
                                    If sngTest > Leader(i, stat, 0) Then
                                        Dim x As Integer = i
                                        For i2 As Integer = 4 To x Step -1
                                            Leader(i2 + 1, stat, 0) = Leader(i2, stat, 0)
                                            Leader(i2 + 1, stat, 1) = Leader(i2, stat, 1)
                                        Next
                                        Leader(i, stat, 0) = sngTest
                                        Leader(i, stat, 1) = b
                                        Exit For
                                    End If
                                Next
                            End If
                        End If
                    End If
                End With
            Next
        Next
        For j As Integer = 1 To 3


            Column_Header_Box("franchiseleader", "", glWebSR)
            glWebSR.Write("<table alignment=center border=" & Chr(34) & "0" & Chr(34) & " cellspacing=" & Chr(34) & "2" & Chr(34) & ">" + vbCr)
            glWebSR.Write("<thead>" + vbCr)
            Dim xHead() As String = Split("BATTING AVG*HOME RUNS*RBI", "*")
            glWebSR.Write(xHead(j - 1) & vbCr)
            glWebSR.Write("</thead>" + vbCr)
            glWebSR.Write("<tbody>" + vbCr)
            glWebSR.Write("<tr>")
            ' Season tables have four columns, the extra one holding the year shown in
            ' parentheses.
            glWebSR.Write("<td width=5%></td>" & vbCr)
            glWebSR.Write("<td width=50%></td>" & vbCr)
            glWebSR.Write("<td width=25%></td>" & vbCr)
            glWebSR.Write("<td width=20%></td>" & vbCr)
            glWebSR.Write("</tr>" & vbCr)

            If Leader(1, j, 1) > 0 Then

                With glEncStatsPY_B(Leader(1, j, 1))
                    Dim ImageD As String = ""
                    Dim sP As String = GetEncWebPPic(.UID, glEncData.FranchiseID)
                    glWebSR.Write("<tr>" & vbCr)
                    If sP = "" = False Then
                        Dim sPA() As String = Split(sP, "\")
                        ImageD = sPA(UBound(sPA))
                        FileCopy(sP, sAssetD & ImageD)
                        glWebSR.Write("<td></td>" & vbCr)
                        glWebSR.Write("<td rowspan=3 align=left><img src=" & Chr(34) & "../assets/" & ImageD & Chr(34) & "height= " & Chr(34) & "90" & Chr(34) & " width=" & Chr(34) & "60" & Chr(34) & " /></td>" & vbCr)

                    Else
                        glWebSR.Write("<td></td>" & vbCr)
                        glWebSR.Write("<td rowspan=3></td>" & vbCr)

                    End If

                    Dim sName As String = "<a href=" & Chr(34) & "../players/" & GetEncPLink(.UID) & ".htm" & Chr(34) & ">"

                    glWebSR.Write("<td align=center><strong>" & sName & glEncUID(.UID).cName & "</a></strong></td>" & vbCr)
                    glWebSR.Write("</tr>" & vbCr)

                    glWebSR.Write("<tr>" & vbCr)
                    glWebSR.Write("<td></td>" & vbCr)
                    glWebSR.Write("<td align=center><strong>" & sName & glEncUID(.UID).sName & "</a></strong></td>" & vbCr)
                    glWebSR.Write("</tr>" & vbCr)
                    glWebSR.Write("<tr>" & vbCr)
                    glWebSR.Write("<td></td>" & vbCr)
                    Dim sV As String = ""
                    Select Case j
                        Case 1
                            sV = Format$(.ReplayStats(13), "###.000")
                        Case 2
                            sV = Format$(.ReplayStats(7), "")
                        Case 3
                            sV = Format$(.ReplayStats(8), "")
                    End Select

                    ' The year cell comes before the value, e.g. "(1950)" then ".352".
                    glWebSR.Write("<td align=center><strong>(" & .Year & ")</strong></td>" & vbCr)
                    glWebSR.Write("<td align=center><strong>" & sV & "</strong></td>" & vbCr)
                    glWebSR.Write("</tr>")
                End With
            End If
            For i As Integer = 1 To 4
                If Leader(i + 1, j, 1) > 0 Then
                    With glEncStatsPY_B(Leader(i + 1, j, 1))
                        glWebSR.Write("<tr>" & vbCr)
                        glWebSR.Write("<td align=left>" & i + 1 & ". </td>" & vbCr)

                        Dim sName As String = "<a href=" & Chr(34) & "../players/" & GetEncPLink(.UID) & ".htm" & Chr(34) & ">"

                        glWebSR.Write("<td align=left>" & sName & GetEncUIDName(.UID) & "</a></td>" & vbCr)

                        Dim sV As String = ""
                        Select Case j
                            Case 1
                                sV = Format$(.ReplayStats(13), "###.000")
                            Case 2
                                sV = Format$(.ReplayStats(7), "")
                            Case 3
                                sV = Format$(.ReplayStats(8), "")

                        End Select
                        glWebSR.Write("<td align=center>(" & .Year & ")</td>" & vbCr)
                        glWebSR.Write("<td align=center>" & sV & "</td>" & vbCr)
                        glWebSR.Write("</tr>" & vbCr)
                    End With
                End If
            Next
            glWebSR.Write("</tbody>" + vbCr)
            glWebSR.Write("</table>" + vbCr)

            Div_Footer_Box(glWebSR)
        Next


        ReDim Leader(5, 3, 1)
        For stat As Integer = 1 To 3
            For b As Integer = 1 To glEncStatsPY_P.Count - 1
                With glEncStatsPY_P(b)
                    If .Year > 0 And (.Franchise = glEncData.FranchiseID Or glEncTeams(.Team).Franchise = glEncData.FranchiseID) Then
                        Dim bGo As Boolean = True
                        If .bPlayoff = glEncyclopedia.Playoff = False Then bGo = False
                        ' Season pitching uses the season innings qualifiers, applied again only
                        ' to the ERA list.
                        Dim iQual As Integer = glEncyclopedia.IPQualSR
                        If glEncyclopedia.Playoff = True Then iQual = glEncyclopedia.IPQualSP
                        If .ReplayStats(10) / 3 < iQual And stat = 3 Then bGo = False
                        If bGo = True Then
                            Dim sngTest As Single = .ReplayStats(0)
                            If stat = 2 Then sngTest = .ReplayStats(17)
                            If stat = 3 Then sngTest = .ReplayStats(3)
                            If stat = 3 Then
                                If sngTest < Leader(5, stat, 0) Or Leader(5, stat, 0) = 0 Then
                                    For i As Integer = 1 To 5
                                        If sngTest < Leader(i, stat, 0) Or Leader(i, stat, 0) = 0 Then
                                            Dim x As Integer = i
                                            For i2 As Integer = 4 To x Step -1
                                                Leader(i2 + 1, stat, 0) = Leader(i2, stat, 0)
                                                Leader(i2 + 1, stat, 1) = Leader(i2, stat, 1)
                                            Next
                                            Leader(i, stat, 0) = sngTest
                                            Leader(i, stat, 1) = b
                                            Exit For
                                        End If
                                    Next

                                End If
                            Else
                                If sngTest > Leader(5, stat, 0) Then
                                    For i As Integer = 1 To 5
                                        If sngTest > Leader(i, stat, 0) Then
                                            Dim x As Integer = i
                                            For i2 As Integer = 4 To x Step -1
                                                Leader(i2 + 1, stat, 0) = Leader(i2, stat, 0)
                                                Leader(i2 + 1, stat, 1) = Leader(i2, stat, 1)
                                            Next
                                            Leader(i, stat, 0) = sngTest
                                            Leader(i, stat, 1) = b
                                            Exit For
                                        End If
                                    Next
                                End If
                            End If
                        End If
                    End If
                End With
            Next
        Next
        For j As Integer = 1 To 3


            Column_Header_Box("franchiseleader", "", glWebSR)
            glWebSR.Write("<table alignment=center border=" & Chr(34) & "0" & Chr(34) & " cellspacing=" & Chr(34) & "2" & Chr(34) & ">" + vbCr)
            glWebSR.Write("<thead>" + vbCr)
            Dim xHead() As String = Split("WINS*STRIKEOUTS*ERA", "*")
            glWebSR.Write(xHead(j - 1) & vbCr)
            glWebSR.Write("</thead>" + vbCr)
            glWebSR.Write("<tbody>" + vbCr)
            glWebSR.Write("<tr>")
            glWebSR.Write("<td width=5%></td>" & vbCr)
            glWebSR.Write("<td width=50%></td>" & vbCr)
            glWebSR.Write("<td width=25%></td>" & vbCr)
            glWebSR.Write("<td width=20%></td>" & vbCr)
            glWebSR.Write("</tr>" & vbCr)

            If Leader(1, j, 1) > 0 Then
                With glEncStatsPY_P(Leader(1, j, 1))
                    Dim ImageD As String = ""
                    Dim sP As String = GetEncWebPPic(.UID, glEncData.FranchiseID)
                    glWebSR.Write("<tr>" & vbCr)
                    If sP = "" = False Then
                        Dim sPA() As String = Split(sP, "\")
                        ImageD = sPA(UBound(sPA))
                        FileCopy(sP, sAssetD & ImageD)
                        glWebSR.Write("<td></td>" & vbCr)
                        glWebSR.Write("<td rowspan=3 align=left><img src=" & Chr(34) & "../assets/" & ImageD & Chr(34) & "height= " & Chr(34) & "90" & Chr(34) & " width=" & Chr(34) & "60" & Chr(34) & " /></td>" & vbCr)

                    Else
                        glWebSR.Write("<td></td>" & vbCr)
                        glWebSR.Write("<td rowspan=3></td>" & vbCr)

                    End If

                    Dim sName As String = "<a href=" & Chr(34) & "../players/" & GetEncPLink(.UID) & ".htm" & Chr(34) & ">"

                    glWebSR.Write("<td align=center><strong>" & sName & glEncUID(.UID).cName & "</a></strong></td>" & vbCr)
                    glWebSR.Write("</tr>" & vbCr)

                    glWebSR.Write("<tr>" & vbCr)
                    glWebSR.Write("<td></td>" & vbCr)
                    glWebSR.Write("<td align=center><strong>" & sName & glEncUID(.UID).sName & "</a></strong></td>" & vbCr)
                    glWebSR.Write("</tr>" & vbCr)
                    glWebSR.Write("<tr>" & vbCr)
                    glWebSR.Write("<td></td>" & vbCr)
                    Dim sV As String = ""
                    Select Case j
                        Case 1
                            sV = Format$(.ReplayStats(0), "")
                        Case 2
                            sV = Format$(.ReplayStats(17), "")
                        Case 3
                            sV = Format$(.ReplayStats(3), "##0.00")
                    End Select
                    glWebSR.Write("<td align=center><strong>(" & .Year & ")</strong></td>" & vbCr)
                    glWebSR.Write("<td align=center><strong>" & sV & "</strong></td>" & vbCr)
                    glWebSR.Write("</tr>")

                End With
            End If
            For i As Integer = 1 To 4
                If Leader(i + 1, j, 1) > 0 Then
                    With glEncStatsPY_P(Leader(i + 1, j, 1))
                        glWebSR.Write("<tr>" & vbCr)
                        glWebSR.Write("<td align=left>" & i + 1 & ". </td>" & vbCr)

                        Dim sName As String = "<a href=" & Chr(34) & "../players/" & GetEncPLink(.UID) & ".htm" & Chr(34) & ">"

                        glWebSR.Write("<td align=left>" & sName & GetEncUIDName(.UID) & "</a></td>" & vbCr)

                        Dim sV As String = ""
                        Select Case j
                            Case 1
                                sV = Format$(.ReplayStats(0), "")
                            Case 2
                                sV = Format$(.ReplayStats(17), "")
                            Case 3
                                sV = Format$(.ReplayStats(3), "##0.00")
                        End Select
                        glWebSR.Write("<td align=center>(" & .Year & ")</td>" & vbCr)
                        glWebSR.Write("<td align=center>" & sV & "</td>" & vbCr)
                        glWebSR.Write("</tr>" & vbCr)
                    End With
                End If
            Next
            glWebSR.Write("</tbody>" + vbCr)
            glWebSR.Write("</table>" + vbCr)

            Div_Footer_Box(glWebSR)
        Next

        ' Closes the stattable box opened at the top of this routine, which holds all twelve
        ' leader tables.
        Div_Footer_Box(glWebSR)


    End Sub

    ''' <summary>
    ''' Returns the lower-cased page name used in player links and records the UID in
    ''' glEncData.HTMLUID the first time it is linked.
    ''' </summary>
    Function GetEncPLink(ByVal UID As Integer) As String

        Dim bF As Boolean = False

        ' Linear search keeps HTMLUID free of duplicates, so a player linked from several tables
        ' is added once.
        For h As Integer = 0 To glEncData.HTMLUID.Count - 1
            If UID = glEncData.HTMLUID(h) Then
                bF = True
                Exit For
            End If
        Next
        If bF = False Then glEncData.HTMLUID.Add(UID)

        ' The name joins the record's own UID field, sName and cName with underscores, all lower
        ' case, e.g. UID 42 with sName "ABC" and cName "Def" gives "42_abc_def".
        GetEncPLink = LCase$(glEncUID(UID).UID & "_" & glEncUID(UID).sName & "_" & glEncUID(UID).cName)

    End Function

End Module
