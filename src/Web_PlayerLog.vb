' Writes one HTML game-log page for the player in glData.PID: a batting log when sWhich is 1, and
' a pitching log for any other value. WebPlayerLog builds the file name and copies the player
' picture and team logo into the season's players\assets folder. It then opens the shared writer
' glWebSR, writes the masthead with a link to the player's summary page, and hands off to
' Web_BatLog or Web_PitchLog for the table before WebClose. Both table writers take no arguments
' and read glWebSR and glData.PID, so they only work between the open and the close in
' WebPlayerLog. Each table row is one game, read through a per-player index into glLogB or glLogP
' and joined with glScheduleDB and glTeamsDB for the date, the opponent and the score.
Imports System.IO

Module Web_PlayerLog

    ''' <summary>
    ''' sWhich = 1 selects batting and every other value selects pitching. The choice sets the file
    ''' suffix, the team array scanned and the table routine called.
    ''' </summary>
    Public Sub WebPlayerLog(sWhich As Integer)

        Call CheckHTML()

        Dim cStyleID As Integer
        Dim d As Integer
        Dim filename As String
        Dim filename1 As String
        Dim filename2 As String

        Dim path As String
        Dim pathassets As String

        Dim path1 As String
        Dim ir As Integer
        Dim sStr As String

        ' Pages go under glUserPath\HTML\<year>\players\, and every image the page references by
        ' the relative path assets/ is copied into the assets folder beneath it.
        path = glUserPath & "HTML\" & Trim$(glYear) & "\players\"


        pathassets = glUserPath & "HTML\" & Trim$(glYear) & "\players\assets\"
        SaveAssets(pathassets)

        ' The base name is the year, sName and cName joined by underscores, lowercased, with
        ' spaces turned to underscores and periods dropped. For example, sName "De La" and cName
        ' "A.B." give "<year>_de_la_ab".
        filename = Format$(glUIDDB(glData.PID).Year) & "_"
        filename = filename & Trim$(glUIDDB(glData.PID).sName) & "_" & Trim$(glUIDDB(glData.PID).cName)
        filename = LCase$(filename)
        filename = Replace$(filename, " ", "_")
        filename = Replace$(filename, ".", "")

        ' path1 keeps the base name for the summary link written later, while filename gets this
        ' page's suffix. _bl and _pl name this log page; _b and _p name the summary page in the
        ' same folder.
        path1 = filename

        If sWhich = 1 Then
            filename = filename & "_bl.html"
            path1 = path1 & "_b.html"

            'find the first team
            For d = 5 To 0 Step -1
                ' The scan runs from slot 5 down to 0 and stops at the first positive team id, so
                ' the highest filled slot wins. If no slot is positive, cStyleID stays 0, the
                ' picture lookup gets 0 and the right-hand logo is skipped.
                If glUIDDB(glData.PID).TeamBT(d) > 0 Then
                    cStyleID = glUIDDB(glData.PID).TeamBT(d)
                    ir = d
                    Exit For
                End If
            Next d
        Else
            filename = filename & "_pl.html"
            path1 = path1 & "_p.html"

            'find the first team
            For d = 5 To 0 Step -1
                ' Same scan over TeamPT for the pitching page.
                If glUIDDB(glData.PID).TeamPT(d) > 0 Then
                    cStyleID = glUIDDB(glData.PID).TeamPT(d)
                    ir = d
                    Exit For
                End If
            Next d
        End If

        Dim sFolder As String = ""
        ' The team id is passed negated. filename1 keeps the returned name for reading the source
        ' file. filename2 is the normalized name (lowercase, spaces and underscores turned to
        ' hyphens) used both for the copy in assets and for the img src.
        sStr = fFindWebPPic(glData.PID, -cStyleID, sFolder)
        filename1 = sStr
        sStr = LCase$(sStr)
        sStr = Replace(sStr, " ", "-")
        filename2 = Replace(sStr, "_", "-")


        ' The copy happens only when assets lacks the file, so an existing asset is never
        ' overwritten. The fallback player.png is read from glPath\Pictures\, and any other
        ' picture from glPath\Pictures\players\ joined with sFolder.
        If filename1 = "player.png" Then
            If Dir(pathassets & filename2, vbNormal) = "" Then FileCopy(glPath & "Pictures\" & filename1, pathassets & filename2)
        Else
            If Dir(pathassets & filename2, vbNormal) = "" Then FileCopy(glPath & "Pictures\players\" & sFolder & filename1, pathassets & filename2)
        End If

        ' OpenWebFile fills glWebFS, and the StreamWriter wrapped around it is the shared writer
        ' used by every later write in this module, including both table routines.
        OpenWebFile(glWebFS, path & filename)

        glWebSR = New StreamWriter(glWebFS)

        Call LoadBoxTxt(glWebSR)
        ' Each Column_Header_Box call in this routine pairs with a later Div_Footer_Box, eleven of
        ' each, so adding a box means adding its footer in the matching nested position.
        Column_Header_Box("wrapper", "", glWebSR)

        Column_Header_Box("masthead", "", glWebSR)
        Column_Header_Box("leftlogo-box", "", glWebSR)
        glWebSR.Write("<img src=" & Chr(34) & "assets/" & filename2 & Chr(34) & "height= " & Chr(34) & "60" & Chr(34) & _
         " width=" & Chr(34) & "45" & Chr(34) & " />")

        Div_Footer_Box(glWebSR)
        Column_Header_Box("maintitle-box", "", glWebSR)

        ' filename is reused here for the display name: cName, then a space, then sName.
        filename = Trim$(glUIDDB(glData.PID).cName)
        filename = filename & " " & Trim$(glUIDDB(glData.PID).sName)

        glWebSR.Write("<p " & fClassName("header_stats") & ">" & filename & "</p>")
        Div_Footer_Box(glWebSR)

        Column_Header_Box("rightlogo-box", "", glWebSR)

        ' A logo is written only for a positive team id with a non-empty name from fGetTeamLogo.
        ' Logos are read from glUserPath\Pictures\logos\, not glPath, and follow the same hyphen
        ' normalization and copy-if-missing rule as the player picture.
        If cStyleID > 0 Then
            filename = fGetTeamLogo(cStyleID, "")
            If filename <> "" Then
                filename1 = LCase$(filename)
                filename1 = Replace(filename1, " ", "-")
                filename2 = Replace(filename1, "_", "-")

                If Dir(pathassets & filename2, vbNormal) = "" Then FileCopy(glUserPath & "Pictures\logos\" & filename, pathassets & filename2)

                glWebSR.Write("<img  src=" & Chr(34) & "assets/" & filename2 & Chr(34) & _
                 "style=" & Chr(34) & "  height: 60px; width: 60px;" & Chr(34) & "  />")
            End If
        End If

        ' The first footer closes rightlogo-box and the second closes masthead.
        Div_Footer_Box(glWebSR)
        Div_Footer_Box(glWebSR)

        Column_Header_Box("masthead1", "", glWebSR)
        Column_Header_Box("lefttitle_team", "", glWebSR)

        Div_Footer_Box(glWebSR)
        Column_Header_Box("middletitle_team", "", glWebSR)

        glWebSR.Write("<p " & fClassName("header_player") & ">" & Trim$(glYear) & "</p>")
        Div_Footer_Box(glWebSR)
        Column_Header_Box("righttitle_team", "", glWebSR)
        ' The link is relative, so it resolves to the summary page beside this one in the players
        ' folder.
        glWebSR.Write("<a " & "href=" & Chr(34) & path1 & Chr(34) & ">" & "Summary" & "</a>")
        Div_Footer_Box(glWebSR)

        ' Closes masthead1 after its three title boxes.
        Div_Footer_Box(glWebSR)

        Column_Header_Box("line", "", glWebSR)
        glWebSR.Write("<img src=" & Chr(34) & " assets/weekly-line2.jpg" & Chr(34) & ">")
        Div_Footer_Box(glWebSR)

        glWebSR.Write("&nbsp;")
        glWebSR.Write("&nbsp;")

        Column_Header_Box("colwrapper", "", glWebSR)

        ' The table is written inside the still-open colwrapper box. The two footers that follow
        ' close colwrapper and then wrapper before WebClose runs.
        If sWhich = 1 Then
            Call Web_BatLog()
        Else
            Call Web_PitchLog()
        End If

        Div_Footer_Box(glWebSR)
        Div_Footer_Box(glWebSR)


        Call WebClose()

    End Sub
    ''' <summary>
    ''' Writes the batting table for glData.PID to glWebSR and depends on WebPlayerLog having opened
    ''' the writer. The header has five text columns, nineteen stat columns and POS, and every data
    ''' row writes the same number of cells in the same order.
    ''' </summary>
    Public Sub Web_BatLog()

        Dim d As Integer
        Dim Col As Integer
        Dim x As Integer
        Dim cp As Integer



        glWebSR.Write("<table " & fClassName("hot_new") & " width=" & Chr(34) & "98%" & Chr(34) & " border=" & Chr(34) & "0" & Chr(34) & " " & "cellspacing=" & Chr(34) & "0" & Chr(34) & ">")
        glWebSR.Write("<thead>")


        glWebSR.Write("</thead>")
        glWebSR.Write("<tbody>")

        glWebSR.Write("<tr class=" & Chr(34) & "boxhead" & Chr(34) & ">")

        glWebSR.Write("<td " & fClassName("highl4") & "><strong>" & "Rk" & "</strong></td>")
        glWebSR.Write("<td " & fClassName("highl6") & "><strong>" & "Date" & "</strong></td>")
        glWebSR.Write("<td " & fClassName("highl8") & "><strong>" & "</strong></td>")
        glWebSR.Write("<td " & fClassName("highl5") & "><strong>" & "RSLT" & "</strong></td>")
        glWebSR.Write("<td " & fClassName("highl4") & "><strong>" & "INN" & "</strong></td>")

        Dim sStat() As String
        Dim aRows As Integer
        ' Nineteen labels at indexes 0 to 18. Indexes 16 to 18 (BA, OBP, OPS) get highr4, matching
        ' the three-decimal cells in the rows.
        Dim Str As String = "PA*AB*R*H*2B*3B*HR*RBI*BB*SO*HBP*SH*SF*GDP*SB*CS*BA*OBP*OPS"
        sStat = Split(Str, "*")
        Col = UBound(sStat)

        For d = 0 To Col
            If d > 15 Then
                glWebSR.Write("<td " & fClassName("highr4") & "><strong>" & sStat(d) & "</strong></td>")
            Else
                glWebSR.Write("<td " & fClassName("highr3") & "><strong>" & sStat(d) & "</strong></td>")
            End If

        Next d
        glWebSR.Write("<td " & fClassName("highc5") & "><strong>" & "POS" & "</strong></td>")

        glWebSR.Write("</tr>")

        Dim lData As String
        Dim z1 As Integer
        Dim fieldx As String
        Dim monthx As Integer
        Dim gid_ As Integer


        ' Games(0) holds the game count, and each row number 1 to aRows maps through glLogB_Index
        ' to one record in glLogB. A count of 0 leaves only the header row.
        aRows = CInt(glGameLog_B(glData.PID).Games(0))

        For d = 1 To aRows
            ' Odd rows (1, 3, 5 and so on) get the rowhigh class and even rows a plain <tr>, so
            ' shading alternates starting with the first game.
            If d Mod 2 = 0 Then
                glWebSR.Write("<tr>")
            Else
                glWebSR.Write("<tr " & fClassName("rowhigh") & ">")
            End If

            cp = CInt(glLogB_Index(glData.PID).Data(d))
            With glLogB(cp)
                ' monthx is used as 0 or 1 to pick this player's side in the schedule's Team and
                ' Score arrays, with 1 - monthx as the opponent.
                monthx = CInt(.Data(53))
                gid_ = CInt(.Data(1))

                glWebSR.Write("<td " & fClassName("highl4") & ">" & Format$(d) & "</td>")
                ' The date shows the first three letters of the month name and the day number.
                lData = Left$(fGetMonth(glScheduleDB(gid_).Month), 3) & " " & Format$(glScheduleDB(gid_).Day)
                glWebSR.Write("<td " & fClassName("highl6") & ">" & lData & "</td>")

                ' The player's team name comes first, then "@" when monthx is 0 or "v" otherwise,
                ' then the opponent's name.
                lData = Trim$(glTeamsDB(glScheduleDB(gid_).Team(monthx)).sName)
                If monthx = 0 Then
                    lData = lData & "@"
                Else
                    lData = lData & "v"
                End If
                lData = lData & Trim$(glTeamsDB(glScheduleDB(gid_).Team(1 - monthx)).sName)
                glWebSR.Write("<td " & fClassName("highl8") & ">" & lData & "</td>")

                lData = ""
                ' Score(0, side) for this side is compared with the other side, and a tie gets no
                ' prefix. For example, 4 to 2 shows "W,4-2", while 3 to 3 shows "3-3".
                If glScheduleDB(gid_).Score(0, monthx) > glScheduleDB(gid_).Score(0, 1 - monthx) Then lData = "W,"
                If glScheduleDB(gid_).Score(0, monthx) < glScheduleDB(gid_).Score(0, 1 - monthx) Then lData = "L,"
                lData = lData & Format$(glScheduleDB(gid_).Score(0, monthx)) & "-"
                lData = lData & Format$(glScheduleDB(gid_).Score(0, 1 - monthx))


                ' The result links to a page in the sibling boxscores folder only when
                ' fFoundHTMLBoxScore finds one for this game.
                If fFoundHTMLBoxScore(gid_) Then
                    glWebSR.Write("<td " & fClassName("highl5") & "><A " & "href=" & Chr(13) & _
                                                                       "../boxscores/" & fGetHTMLBoxScoreName(gid_) & ".html" & Chr(13) & _
                                                                       ">" & lData & "</td>")
                Else
                    glWebSR.Write("<td " & fClassName("highl5") & ">" & lData & "</td>")
                End If

                lData = ""
                ' Data(54) and Data(55) are checked against the game's inn. Values of 0 and inn
                ' give "CG", with the inning count added past nine, as in "CG(11)". Otherwise the
                ' start is "GS" for 0 or the number, and the end is "GF" when it equals inn or the
                ' number. In a nine-inning game, 3 and 7 give "3-7", and 0 and 6 give "GS-6".
                If .Data(54) = 0 And .Data(55) = glScheduleDB(gid_).inn Then
                    lData = "CG"
                    If glScheduleDB(gid_).inn > 9 Then lData = lData & "(" & Format$(glScheduleDB(gid_).inn) & ")"
                Else
                    If .Data(54) = 0 Then
                        lData = "GS-"
                    Else
                        lData = Format$(.Data(54)) & "-"
                    End If
                    If .Data(55) = glScheduleDB(gid_).inn Then
                        lData = lData & "GF"
                    Else
                        lData = lData & Format$(.Data(55))
                    End If
                End If

                glWebSR.Write("<td " & fClassName("highl4") & ">" & lData & "</td>")

                fieldx = "06070809101112131416171819212223242526"
                ' Each two-digit pair is one Data index, and pair k feeds the k-th stat column, so
                ' the 38 characters give the 19 cells for the 19 labels. For cK = 3, Mid$ takes
                ' characters 5 and 6, "05", so the R column prints Data(5).
                fieldx = "25040506070809101314221920231112151624"

                Dim i1 As Integer
                Dim cK As Integer
                For cK = 1 To Len(fieldx) / 2
                    i1 = CInt(Val(Mid$(fieldx, 1 + (cK - 1) * 2, 2)))
                    ' Indexes 15, 16 and 24 are the last three pairs, the BA, OBP and OPS columns,
                    ' printed with three decimals. "#.000" drops the leading zero, so 0.3 shows as
                    ' ".300".
                    If i1 = 15 Or i1 = 16 Or i1 = 24 Then
                        glWebSR.Write("<td " & fClassName("highr4") & ">" & Format$(.Data(i1), "#.000") & "</td>")
                    Else
                        glWebSR.Write("<td " & fClassName("highr3") & ">" & Format$(.Data(i1)) & "</td>")
                    End If
                Next cK


                lData = ""
                ' There are six position slots, Data(30) to Data(35). Each positive code becomes a
                ' short position name followed by a space, and zero or negative slots are skipped,
                ' so a row with none gets an empty cell.
                For z1 = 0 To 5
                    x = CInt(.Data(30 + z1))
                    If x > 0 Then
                        lData = lData & fGetFieldPosShort(x, True) & " "
                    End If
                Next z1
                glWebSR.Write("<td " & fClassName("highc5") & ">" & lData & "</td>")
                glWebSR.Write("</tr>")

            End With
        Next d

        glWebSR.Write("</tbody>")
        glWebSR.Write("</table>")
        glWebSR.Write("&nbsp;")

    End Sub
    ''' <summary>
    ''' Writes the pitching table the same way as the batting one, from glLogP through glLogP_Index.
    ''' It adds a DEC column, eleven stat columns, a spacer, and Entered and Exited columns that
    ''' describe the game situation.
    ''' </summary>
    Public Sub Web_PitchLog()

        Dim d As Integer
        Dim Col As Integer

        glWebSR.Write("<table " & fClassName("hot_new") & " width=" & Chr(34) & "98%" & Chr(34) & " border=" & Chr(34) & "0" & Chr(34) & " " & "cellspacing=" & Chr(34) & "0" & Chr(34) & ">")
        glWebSR.Write("<thead>")


        glWebSR.Write("</thead>")
        glWebSR.Write("<tbody>")

        glWebSR.Write("<tr class=" & Chr(34) & "boxhead" & Chr(34) & ">")
        glWebSR.Write("<td " & fClassName("highl2") & "><strong>" & "Rk" & "</strong></td>")
        glWebSR.Write("<td " & fClassName("highl3") & "><strong>" & "Date" & "</strong></td>")
        glWebSR.Write("<td " & fClassName("highl5") & "><strong>" & "</strong></td>")
        glWebSR.Write("<td " & fClassName("highl3") & "><strong>" & "RSLT" & "</strong></td>")
        glWebSR.Write("<td " & fClassName("highl3") & "><strong>" & "INN" & "</strong></td>")
        glWebSR.Write("<td " & fClassName("highl3") & "><strong>" & "DEC" & "</strong></td>")

        Dim sStat() As String
        Dim aRows As Integer
        Dim Str As String = "DR*IP*H*R*ER*BB*SO*HR*HBP*ERA*BF"
        sStat = Split(Str, "*")
        Col = UBound(sStat)

        For d = 0 To Col
            If d = 1 Or d = 9 Then
                glWebSR.Write("<td " & fClassName("highr3") & "><strong>" & sStat(d) & "</strong></td>")

            Else
                glWebSR.Write("<td " & fClassName("highr3") & "><strong>" & sStat(d) & "</strong></td>")
            End If
        Next d

        ' An empty highr1 cell separates the stats from the Entered and Exited columns, and each
        ' row writes a matching empty cell.
        glWebSR.Write("<td " & fClassName("highr1") & "></td>")

        glWebSR.Write("<td " & fClassName("highl8") & "><strong>" & "Entered" & "</strong></td>")
        glWebSR.Write("<td " & fClassName("highl8") & "><strong>" & "Exited" & "</strong></td>")

        glWebSR.Write("</tr>")

        Dim lData As String
        Dim POS1 As Integer
        Dim POS2 As String
        Dim monthX As Integer
        Dim gid_ As Integer
        ' The five counters run across the rows in log order and include the current row, so each
        ' decision shows the total to date. They sum Data(3) for wins, Data(4) for losses,
        ' Data(10) for saves, and Data(27) and Data(28).
        Dim acounter As Integer
        Dim bcounter As Integer
        Dim ccounter As Integer
        Dim hcounter As Integer
        Dim bhcounter As Integer
        Dim cp As Integer

        acounter = 0
        bcounter = 0
        ccounter = 0
        hcounter = 0
        bhcounter = 0

        ' The row count and index lookup work as in the batting table, over glGameLog_P and
        ' glLogP_Index.
        aRows = CInt(glGameLog_P(glData.PID).Games(0))

        For d = 1 To aRows
            If d Mod 2 = 0 Then
                glWebSR.Write("<tr>")
            Else
                glWebSR.Write("<tr " & fClassName("rowhigh") & ">")
            End If

            cp = CInt(glLogP_Index(glData.PID).Data(d))
            With glLogP(cp)
                monthX = CInt(.Data(53))
                gid_ = CInt(.Data(1))
                acounter = CInt(acounter + .Data(3))
                bcounter = CInt(bcounter + .Data(4))
                ccounter = CInt(ccounter + .Data(10))
                hcounter = CInt(hcounter + .Data(27))
                bhcounter = CInt(bhcounter + .Data(28))

                glWebSR.Write("<td " & fClassName("highl2") & ">" & Format$(d) & "</td>")
                lData = Left$(fGetMonth(glScheduleDB(gid_).Month), 3) & " " & Format$(glScheduleDB(gid_).Day)
                glWebSR.Write("<td " & fClassName("highl3") & ">" & lData & "</td>")

                lData = Trim$(glTeamsDB(glScheduleDB(gid_).Team(monthX)).sName)
                If monthX = 0 Then
                    lData = lData & "@"
                Else
                    lData = lData & "v"
                End If
                lData = lData & Trim$(glTeamsDB(glScheduleDB(gid_).Team(1 - monthX)).sName)
                glWebSR.Write("<td " & fClassName("highl5") & ">" & lData & "</td>")

                lData = ""
                If glScheduleDB(gid_).Score(0, monthX) > glScheduleDB(gid_).Score(0, 1 - monthX) Then lData = "W,"
                If glScheduleDB(gid_).Score(0, monthX) < glScheduleDB(gid_).Score(0, 1 - monthX) Then lData = "L,"
                lData = lData & Format$(glScheduleDB(gid_).Score(0, monthX)) & "-"
                lData = lData & Format$(glScheduleDB(gid_).Score(0, 1 - monthX))
                If fFoundHTMLBoxScore(gid_) Then
                    glWebSR.Write("<td " & fClassName("highl3") & "><A " & "href=" & Chr(13) & _
                                                                       "../boxscores/" & fGetHTMLBoxScoreName(gid_) & ".html" & Chr(13) & _
                                                                       ">" & lData & "</td>")
                Else
                    glWebSR.Write("<td " & fClassName("highl3") & ">" & lData & "</td>")
                End If

                lData = ""
                ' A complete game needs Data(32) = -1 at entry, Data(36) = -2 at exit and Data(6)
                ' = 1. The first two are the same markers the Entered and Exited columns print as
                ' Start and End.
                If .Data(32) = -1 And .Data(36) = -2 And .Data(6) = 1 Then
                    lData = "CG"
                    If glScheduleDB(gid_).inn > 9 Then lData = lData & "(" & Format$(glScheduleDB(gid_).inn) & ")"
                Else
                    ' Otherwise the start shows "GS-" for inning 1 with the start marker, just the
                    ' inning when the entry and exit innings match, or "n-". The exit adds "GF"
                    ' when Data(55) is 0, or else the exit inning unless it equals the entry. So 5
                    ' and 7 give "5-7", 6 and 6 give "6", and 1 with the start marker and 4 give
                    ' "GS-4".
                    If .Data(54) = 1 And .Data(32) = -1 Then
                        lData = "GS-"
                    Else
                        If .Data(54) = .Data(55) Then
                            lData = Format$(.Data(54))
                        Else
                            lData = Format$(.Data(54)) & "-"
                        End If
                    End If
                    If .Data(55) = 0 Then
                        lData = lData & "GF"
                    Else
                        If Not (.Data(54) = .Data(55)) Then lData = lData & Format$(.Data(55))
                    End If
                End If

                glWebSR.Write("<td " & fClassName("highl3") & ">" & lData & "</td>")

                lData = ""

                Dim t1 As String

                ' t1 is the running wins-losses record. After a row whose counters reach 3 wins
                ' and 1 loss, a win shows "W(3-1)", or "BW(3-1)" when Data(27) is also 1.
                t1 = Format$(acounter) & "-" & Format$(bcounter)

                If .Data(3) = 1 Then
                    If .Data(27) = 1 Then
                        lData = "BW(" & t1 & ")"
                    Else
                        lData = "W(" & t1 & ")"
                    End If
                End If
                ' Later checks overwrite earlier ones, so a loss replaces a win and a save
                ' replaces either. BS and H are tried only when no decision is set, and H wins
                ' when both flags are 1.
                If .Data(4) = 1 Then
                    If .Data(27) = 1 Then
                        lData = "BL(" & t1 & ")"
                    Else
                        lData = "L(" & t1 & ")"
                    End If
                End If
                If .Data(10) = 1 Then lData = "S(" & Format$(ccounter) & ")"
                If lData = "" Then
                    If .Data(27) = 1 Then lData = "BS(" & Format$(hcounter) & ")"
                    If .Data(28) = 1 Then lData = "H(" & Format$(bhcounter) & ")"
                End If

                glWebSR.Write("<td " & fClassName("highl3") & ">" & lData & "</td>")

                POS2 = "1011121314151617181920"
                ' Eleven two digit indexes, one per label. The index 11 column is IP and the index
                ' 22 column is ERA, the tenth label.
                POS2 = "4611121314161815192221"
                Dim i1 As Integer

                ' Pitch Gamelog
                For POS1 = 1 To Len(POS2) / 2
                    i1 = CInt(Val(Mid$(POS2, 1 + (POS1 - 1) * 2, 2)))
                    If i1 = 10 Then
                        If .Data(i1) < 1 Then
                            glWebSR.Write("<td " & fClassName("highr3") & ">" & "-" & "</td>")
                        Else
                            glWebSR.Write("<td " & fClassName("highr3") & ">" & Format$(.Data(i1)) & "</td>")
                        End If
                    ElseIf i1 = 11 Then
                        ' The remaining outs show after the decimal point. For example, 20
                        ' gives "6.2".
                        lData = Format$(Int(.Data(i1) / 3) + (.Data(i1) Mod 3) / 10, "##0.0")
                        glWebSR.Write("<td " & fClassName("highr3") & ">" & lData & "</td>")
                    ElseIf i1 = 22 Then
                        ' ERA prints two decimals with one integer digit kept, so 0 shows "0.00".
                        glWebSR.Write("<td " & fClassName("highr3") & ">" & Format$(.Data(i1), "#0.00") & "</td>")
                    Else
                        glWebSR.Write("<td " & fClassName("highr3") & ">" & Format$(.Data(i1)) & "</td>")
                    End If
                Next POS1

                glWebSR.Write("<td " & fClassName("highr1") & "></td>")

                ' Entered shows the inning from Data(54), then "b" when monthX is 0 or "t"
                ' otherwise. Next comes " Start" for the start marker, or the GetBaseLog text for
                ' Data(33) with Data(34) outs. Last comes the margin from Data(35): positive gives
                ' "a n", negative gives "b n" with the sign removed, and zero gives "tie". For
                ' example, -2 gives " b2".
                lData = Format$(.Data(54))
                If monthX = 0 Then
                    lData = lData & "b"
                Else
                    lData = lData & "t"
                End If
                If .Data(32) = -1 Then
                    lData = lData & " Start"
                Else
                    lData = lData & GetBaseLog(CInt(.Data(33)))
                    lData = lData & " " & Format$(.Data(34)) & " out"
                End If

                If .Data(35) > 0 Then
                    lData = lData & " a" & Format$(.Data(35))
                ElseIf .Data(35) < 0 Then
                    lData = lData & " b" & Format$(-.Data(35))
                Else
                    lData = lData & " tie"
                End If

                glWebSR.Write("<td " & fClassName("highl8") & ">" & lData & "</td>")

                ' Exited uses the same layout, taking Data(55) through Data(39). Data(36) = -2
                ' prints " End" and -1 prints " 3 Out"; otherwise the bases and outs come from
                ' Data(37) and Data(38).
                lData = Format$(.Data(55))
                If monthX = 0 Then
                    lData = lData & "b"
                Else
                    lData = lData & "t"
                End If
                If .Data(36) = -2 Then
                    lData = lData & " End"
                ElseIf .Data(36) = -1 Then
                    lData = lData & " 3 Out"
                Else
                    lData = lData & GetBaseLog(CInt(.Data(37)))
                    lData = lData & " " & Format$(.Data(38)) & " out"
                End If
                If .Data(39) > 0 Then
                    lData = lData & " a" & Format$(.Data(39))
                ElseIf .Data(39) < 0 Then
                    lData = lData & " b" & Format$(-.Data(39))
                Else
                    lData = lData & " tie"
                End If
                glWebSR.Write("<td " & fClassName("highl8") & ">" & lData & "</td>")
            End With

            glWebSR.Write("</tr> ")
        Next d

        glWebSR.Write("</tbody>")
        glWebSR.Write("</table>")
        glWebSR.Write("&nbsp;")
    End Sub

End Module
