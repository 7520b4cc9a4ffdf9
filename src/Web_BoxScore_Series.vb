' Builds one HTML page summarizing a series between the two teams of the current game,
' glGA(glData.RTSGame). WebBoxScore_Series opens the output file and keeps the writer in the
' module fields. It then writes the masthead with both logos, the series line score, the game
' date, per-game results and links. Next it calls Box_SeriesLineScore-free helpers in order:
' Box_LineScore_Series for the masthead table and Box_Series for the batting and pitching tables.
' All figures are read from the glSeriesR, glSeriesB and glSeriesP arrays, which are filled
' elsewhere.
Option Strict Off
Option Explicit On

Module Web_BoxScore_Series
    ''' <summary>
    ''' Shared by all three subs: WebBoxScore_Series creates both, the other two subs write through
    ''' mWebSR, and both are reset to Nothing once the page is finished, so the helpers only work
    ''' while WebBoxScore_Series is running.
    ''' </summary>
    Private mWebFS As System.IO.FileStream
    Private mWebSR As System.IO.StreamWriter

    ''' <summary>
    ''' Empty arguments fall back to the user's HTML folder for glYear. sBoxN only names the linked
    ''' box-score and play-by-play pages; the page written here takes its own name from
    ''' fGetHTMLBoxScoreName_S.
    ''' </summary>
    Public Sub WebBoxScore_Series(Optional ByVal sFileD As String = "", Optional ByVal sAssetD As String = "", Optional ByVal sBoxN As String = "")
        Dim sFileN As String
        Dim s As String, ss As String
        Dim i As Integer

        CheckHTML()

        If sFileD = "" Then sFileD = glUserPath & "HTML\" & Trim(glYear) & "\boxscores\"
        If sAssetD = "" Then sAssetD = glUserPath & "HTML\" & Trim(glYear) & "\boxscores\assets\"
        ' With the defaults, the asset folder is the assets subfolder of the output folder, which
        ' is what the relative assets/ paths in the page rely on.
        SaveAssets(sAssetD)

        If sBoxN = "" Then sBoxN = fGetHTMLBoxScoreName(0)
        sFileN = sFileD & fGetHTMLBoxScoreName_S() & ".html"
        OpenWebFile(mWebFS, sFileN)
        mWebSR = New System.IO.StreamWriter(mWebFS)
        ' The Finally block closes the writer and stream even if a write or a lookup fails
        ' partway, leaving a truncated file rather than an open handle.
        Try

        'For all reports 
        LoadBoxTxt(mWebSR)

        Column_Header_Box("wrapper", "", mWebSR)
        Column_Header_Box("masthead", "", mWebSR)

        Column_Header_Box("leftlogo-box", "", mWebSR)
        ' The logo file name is lowercased and its spaces and underscores become hyphens, so "Red
        ' Sox_Logo.png" is stored and linked as "red-sox-logo.png".
        s = fGetTeamLogo(glGA(glData.RTSGame).Team(0).id, "")
        ss = LCase(s)
        ss = Replace(ss, " ", "-")
        ss = Replace(ss, "_", "-")
        ' The logo is copied from Pictures\logos only when the normalized name is not already in
        ' the asset folder, so repeated pages reuse one copy.
        If Dir(sAssetD & ss, FileAttribute.Normal) = "" Then FileCopy(glUserPath & "Pictures\logos\" & s, sAssetD & ss)
        mWebSR.Write("<img  src=""assets/" & ss & """style=""  height: 60px; width: 60px;""  />")
        Div_Footer_Box(mWebSR)

        Column_Header_Box("maintitle-box", "", mWebSR)
        ' Writes the line-score table through the shared mWebSR, so it must run here while the
        ' file is open.
        Box_LineScore_Series()
        Div_Footer_Box(mWebSR)

        Column_Header_Box("rightlogo-box", "", mWebSR)
        s = fGetTeamLogo(glGA(glData.RTSGame).Team(1).id, "")
        ss = LCase(s)
        ss = Replace(ss, " ", "-")
        ss = Replace(ss, "_", "-")
        If Dir(sAssetD & ss, FileAttribute.Normal) = "" Then FileCopy(glUserPath & "Pictures\logos\" & s, sAssetD & ss)
        mWebSR.Write("<img  src=""assets/" & ss & """style=""  height: 60px; width: 60px;""  />")
        Div_Footer_Box(mWebSR)

        ' Closes the masthead box after its three child boxes; each Column_Header_Box in this sub
        ' is matched by a later Div_Footer_Box.
        Div_Footer_Box(mWebSR)

        Column_Header_Box("masthead1", "", mWebSR)

        Column_Header_Box("lefttitle", "", mWebSR)
        ' The date comes from the schedule entry indexed by the current game's id and is written
        ' as month name, day, year.
        ss = fGetMonth(glScheduleDB(glGA(glData.RTSGame).id).Month) & " " & Format(glScheduleDB(glGA(glData.RTSGame).id).Day) & ", " & Format(glScheduleDB(glGA(glData.RTSGame).id).Year)
        mWebSR.Write("<p " & fClassName("title1") & ">" & ss & "</p>")
        Div_Footer_Box(mWebSR)

        Column_Header_Box("middletitle", "", mWebSR)
        ss = ""
        ' Rows 21 to 30 of glSeriesR hold one game's score each, by team. The loop stops at the
        ' first game where both teams have zero, so only the games played so far are listed.
        For i = 1 To 10
            If glSeriesR(20 + i, 0) + glSeriesR(20 + i, 1) > 0 Then
                If ss <> "" Then ss = ss & ", "
                ' The team with more runs is named first with its score leading, for example "BOS:
                ' 5-3". An equal nonzero score takes the else branch and names team 1.
                If glSeriesR(20 + i, 0) > glSeriesR(20 + i, 1) Then
                    ss = ss & fGetSNameT(glGA(glData.RTSGame).Team(0).id, False)
                    ss = ss & ": " & Format(glSeriesR(20 + i, 0)) & "-"
                    ss = ss & Format(glSeriesR(20 + i, 1))
                Else
                    ss = ss & fGetSNameT(glGA(glData.RTSGame).Team(1).id, False)
                    ss = ss & ": " & Format(glSeriesR(20 + i, 1)) & "-"
                    ss = ss & Format(glSeriesR(20 + i, 0))
                End If
            Else
                Exit For
            End If
        Next i
        mWebSR.Write("<p " & fClassName("title") & ">" & ss & "</p>")
        Div_Footer_Box(mWebSR)

        Column_Header_Box("righttitle-box", "", mWebSR)
        ' The box-score link is written only when glSeriesB has more than one column in its second
        ' dimension. The play-by-play link below is always written.
        If UBound(glSeriesB, 2) > 0 Then mWebSR.Write("<a href=""" & sBoxN & ".html"">Box Score</a>")
        Div_Footer_Box(mWebSR)

        Column_Header_Box("righttitle1-box", "", mWebSR)
        mWebSR.Write("<a href=""" & sBoxN & "_pbp.html"">Play by Play</a>")
        Div_Footer_Box(mWebSR)

        Div_Footer_Box(mWebSR)

        Column_Header_Box("line", "", mWebSR)
        mWebSR.Write("<img src="" assets/weekly-line2.jpg"">")
        Div_Footer_Box(mWebSR)

        Box_Series()

        ' Closes the wrapper box opened first, after the series tables.
        Div_Footer_Box(mWebSR)


        Web_Close_PBP(mWebSR)

        Finally
        mWebSR.Close()
        mWebFS.Close()
        mWebSR = Nothing
        mWebFS = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Writes a two-row line score with innings 1 to 9 from glSeriesR rows 1 to 9, an X column for
    ''' everything scored outside those innings, and R, H and E from rows 10, 11 and 12.
    ''' </summary>
    Public Sub Box_LineScore_Series()
        Dim i As Integer, j As Integer
        Dim iR(1) As Integer

        mWebSR.Write("<table " & fClassName("hot") & " width=""100%"" border=""0"" cellspacing=""0"">")
        mWebSR.Write("<thead>")
        mWebSR.Write("</thead>")
        mWebSR.Write("<tbody>")

        mWebSR.Write("<tr>")
        mWebSR.Write("<td " & fClassName("hotl-box") & "></td>")
        For i = 1 To 9
            mWebSR.Write("<td " & fClassName("hotr-box") & "><strong>" & Format(i) & "</strong></td>")
        Next i
        mWebSR.Write("<td " & fClassName("hotr-box") & "><strong>X</strong></td>")
        mWebSR.Write("<td " & fClassName("hotr-box") & "></td>")
        mWebSR.Write("<td " & fClassName("hotr-box") & "><strong>R</strong></td>")
        mWebSR.Write("<td " & fClassName("hotr-box") & "><strong>H</strong></td>")
        mWebSR.Write("<td " & fClassName("hotr-box") & "><strong>E</strong></td>")
        mWebSR.Write("</tr>")

        For j = 0 To 1
            mWebSR.Write("<tr>")
            ' X is derived as total runs minus the nine inning values. For example, 15 runs with
            ' 13 in innings 1 to 9 shows 2 under X.
            iR(j) = glSeriesR(10, j)
            mWebSR.Write("<td " & fClassName("hotl-box") & ">" & fGetNameT(glGA(glData.RTSGame).Team(j).id, False) & "</td>")
            For i = 1 To 9
                iR(j) = iR(j) - glSeriesR(i, j)
                mWebSR.Write("<td " & fClassName("hotr-box") & ">" & Format(glSeriesR(i, j)) & "</td>")
            Next i
            mWebSR.Write("<td " & fClassName("hotr-box") & ">" & Format(iR(j)) & "</td>")
            mWebSR.Write("<td " & fClassName("hotr-box") & "></td>")
            mWebSR.Write("<td " & fClassName("hotr-box") & ">" & Format(glSeriesR(10, j)) & "</td>")
            mWebSR.Write("<td " & fClassName("hotr-box") & ">" & Format(glSeriesR(11, j)) & "</td>")
            mWebSR.Write("<td " & fClassName("hotr-box") & ">" & Format(glSeriesR(12, j)) & "</td>")
            mWebSR.Write("</tr>")
        Next j

        mWebSR.Write("</tbody>")
        mWebSR.Write("</table>")
    End Sub

    ''' <summary>
    ''' For each team in turn, writes a batting table and then a pitching table. Players are listed
    ''' in the order given by glSeriesB_S and glSeriesP_S. Each table ends with a totals row read
    ''' from the column just past the last sorted index.
    ''' </summary>
    Public Sub Box_Series()
        Dim i As Integer
        Dim vV As Single
        Dim sN As String
        Dim sH() As String
        Dim sCols As String
        Dim iP As Integer, iPStart As Integer
        Dim iR, iRStart As Integer
        Dim j As Integer
        Dim iTID As Integer
        Dim iGames As Integer

        iRStart = 120
        iPStart = 40

        For j = 0 To 1
            iTID = glGA(glData.RTSGame).Team(j).id
            iTID = glGA(glData.RTSGame).Team(j).id
            mWebSR.Write("&nbsp;")
            ' The header labels line up one-to-one with the column numbers in sCols below, so both
            ' must be changed together.
            sH = Split("G*AB*R*H*2B*3B*HR*RBI*BB*SO*SB*AVG", "*")
            mWebSR.Write("<table " & fClassName("hot_new") & " width=""85%"" border=""0"" cellspacing=""0"">")
            mWebSR.Write("<thead>")
            mWebSR.Write("</thead>")
            mWebSR.Write("<tbody>")
            mWebSR.Write("<tr class=""boxhead"">")
            mWebSR.Write("<td " & fClassName("hotl-10") & ">" & fGetNameT(iTID, False) & "</td>")
            For i = 0 To UBound(sH)
                mWebSR.Write("<td " & fClassName("hotr-2") & "><strong>" & sH(i) & "</strong></td>")
            Next i
            mWebSR.Write("<td " & fClassName("hotl-10pad") & "></td>")
            mWebSR.Write("</tr>")

            'Individual 
            For iR = 1 To UBound(glSeriesB_S)
                ' Row 3 of a batting record holds the team id; only players of the current team
                ' are listed.
                If glSeriesB(3, glSeriesB_S(iR)) = iTID Then
                    ' Column 7 supplies the AB figure, so batters with no at-bats are left out.
                    If glSeriesB(7, glSeriesB_S(iR)) > 0 Then
                        mWebSR.Write("<tr>")
                        sN = Trim(glUIDDB(glSeriesB(2, glSeriesB_S(iR))).cName) & " " & Trim(glUIDDB(glSeriesB(2, glSeriesB_S(iR))).sName)
                        mWebSR.Write("<td " & fClassName("hotl-10") & ">" & sN & "</td>")
                        ' sCols packs two-digit column numbers of glSeriesB. Its length of 24
                        ' gives 12 cells, and each Mid call reads the next pair, e.g. "07" for AB.
                        sCols = "01" & "07" & "08" & "09" & "10" & "11" & "12" & "13" & "14" & "16" & "22" & "24"
                        iGames = Len(sCols) / 2
                        For i = 1 To iGames
                            vV = Val(Mid(sCols, 1 + (i - 1) * 2, 2))
                            ' Column 24 is the average, and "#.000" drops the leading zero, so 0.3
                            ' shows as ".300".
                            If vV = 24 Then
                                sN = Format(glSeriesB(vV, glSeriesB_S(iR)), "#.000")
                            Else
                                sN = Format(glSeriesB(vV, glSeriesB_S(iR)), "")
                            End If
                            mWebSR.Write("<td " & fClassName("hotr-2") & ">" & sN & "</td>")
                        Next i
                        'Positions played

                        sN = ""
                        ' Columns 28 to 34 hold position codes. Each nonzero code is appended as
                        ' its short name, giving a list such as "SS 2B".
                        For i = 28 To 34
                            iP = glSeriesB(i, glSeriesB_S(iR))
                            If iP > 0 Then sN = sN & fGetFieldPosShort(iP, True) & " "
                        Next i
                        mWebSR.Write("<td " & fClassName("hotl-10pad") & "> " & sN & "</td>")
                        mWebSR.Write("</tr>")
                    End If
                End If
            Next iR
            'Totals
            sN = "Totals"
            mWebSR.Write("<tr class=""boxhead"">")
            mWebSR.Write("<td " & fClassName("hotl-10") & ">" & sN & "</td>")
            sCols = "01" & "07" & "08" & "09" & "10" & "11" & "12" & "13" & "14" & "16" & "22" & "24"
            iGames = Len(sCols) / 2
            For i = 1 To iGames
                vV = Val(Mid(sCols, 1 + (i - 1) * 2, 2))
                If vV = 24 Then
                    ' Team totals for team j sit at index UBound(glSeriesB_S) + j + 1, so the
                    ' arrays must have room for two totals columns past the sorted players.
                    sN = Format(glSeriesB(vV, UBound(glSeriesB_S) + j + 1), "#.000")
                Else
                    sN = Format(glSeriesB(vV, UBound(glSeriesB_S) + j + 1), "")
                End If
                mWebSR.Write("<td " & fClassName("hotr-2") & ">" & sN & "</td>")
            Next i
            mWebSR.Write("</tr>")


            mWebSR.Write("</tbody>")
            mWebSR.Write("</table>")

            'Pitching
            mWebSR.Write("&nbsp;")
            mWebSR.Write("<table " & fClassName("hot_new") & " width=""85%"" border=""0"" cellspacing=""0"">")
            mWebSR.Write("<thead>")
            mWebSR.Write("</thead>")
            mWebSR.Write("<tbody>")
            mWebSR.Write("<tr class=""boxhead"">")
            mWebSR.Write("<td " & fClassName("hotl-10") & ">" & fGetNameT(iTID, False) & "</td>")
            sH = Split("W*L*ERA*G*GS*CG*SHO*SV*IP*H*R*ER*BB*SO", "*")
            For i = 0 To UBound(sH)
                mWebSR.Write("<td " & fClassName("hotr-2") & "><strong>" & sH(i) & "</strong></td>")
            Next i
            mWebSR.Write("<td " & fClassName("hotl-10pad") & "></td>")
            mWebSR.Write("</tr>")

            'Individual 
            For iR = 1 To UBound(glSeriesP_S)
                If glSeriesP(3, glSeriesP_S(iR)) = iTID Then
                    mWebSR.Write("<tr>")
                    sN = Trim(glUIDDB(glSeriesP(2, glSeriesP_S(iR))).cName) & " " & Trim(glUIDDB(glSeriesP(2, glSeriesP_S(iR))).sName)
                    mWebSR.Write("<td " & fClassName("hotl-10") & ">" & sN & "</td>")
                    ' The column order here follows the pitching headers: 07 and 08 for W and L,
                    ' 19 for ERA, 01 for G, and so on through 16 for SO.
                    sCols = "07" & "08" & "19" & "01" & "21" & "22" & "23" & "09" & "11" & "12" & "13" & "14" & "15" & "16"
                    iGames = Len(sCols) / 2
                    For i = 1 To iGames
                        vV = Val(Mid(sCols, 1 + (i - 1) * 2, 2))
                        ' Column 11 is kept in outs and shown as innings plus leftover outs, so 20
                        ' is written as "6.2".
                        If vV = 11 Then
                            sN = Format(Int(glSeriesP(vV, glSeriesP_S(iR)) / 3), "")
                            sN = sN & "." & Format(glSeriesP(vV, glSeriesP_S(iR)) Mod 3, "")
                        ElseIf vV = 19 Then
                            ' Column 19, under ERA, is shown with two decimals.
                            sN = Format(glSeriesP(vV, glSeriesP_S(iR)), "0.00")
                        Else
                            sN = Format(glSeriesP(vV, glSeriesP_S(iR)), "")
                        End If
                        mWebSR.Write("<td " & fClassName("hotr-2") & ">" & sN & "</td>")
                    Next i
                    mWebSR.Write("</tr>")
                End If
            Next iR

            'Totals
            sN = "Totals"
            mWebSR.Write("<tr class=""boxhead"">")
            mWebSR.Write("<td " & fClassName("hotl-10") & ">" & sN & "</td>")
            sCols = "07" & "08" & "19" & "01" & "21" & "22" & "23" & "09" & "11" & "12" & "13" & "14" & "15" & "16"
            iGames = Len(sCols) / 2
            For i = 1 To iGames
                vV = Val(Mid(sCols, 1 + (i - 1) * 2, 2))
                If vV = 11 Then
                    ' Totals use the same outs-to-innings conversion, at index UBound(glSeriesP_S)
                    ' + j + 1.
                    sN = Format(Int(glSeriesP(vV, UBound(glSeriesP_S) + j + 1) / 3), "")
                    sN = sN & "." & Format(glSeriesP(vV, UBound(glSeriesP_S) + j + 1) Mod 3, "")
                ElseIf vV = 19 Then
                    sN = Format(glSeriesP(vV, UBound(glSeriesP_S) + j + 1), "0.00")
                Else
                    sN = Format(glSeriesP(vV, UBound(glSeriesP_S) + j + 1), "")
                End If
                mWebSR.Write("<td " & fClassName("hotr-2") & ">" & sN & "</td>")
            Next i
            mWebSR.Write("</tr>")

            mWebSR.Write("</tbody>")
            mWebSR.Write("</table>")
        Next j

        ' A spacer is written after the second team's pitching table, before the caller closes the
        ' wrapper.
        mWebSR.Write("&nbsp;")

    End Sub

End Module
