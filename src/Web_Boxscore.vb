' Writes an HTML box score page for the game at glGA(glData.RTSGame), then calls the play-by-play
' writer and, when series data exists, the series-page writer. WebBoxscore opens the output file
' into the module fields mWebFS and mWebSR. Box_Detail, Box_Pitchers, Web_Box_Subs and
' Web_Box_Detail write through mWebSR directly instead of taking a writer, so they can only run
' while WebBoxscore has the file open. The layout is nested divs: Column_Header_Box opens one and
' Div_Footer_Box closes one, so each opening call needs exactly one matching footer. Page names
' come from fGetHTMLBoxScoreName: year label, home team, padded date and a same-day game counter.
Imports System.IO
Module Web_Boxscore


    ''' <summary>
    ''' Shared by every writer routine in this module. WebBoxscore sets both fields before writing
    ''' and resets them to Nothing in its Finally block, so a writer routine called at any other
    ''' time meets a Nothing writer.
    ''' </summary>
    Private mWebFS As FileStream
    Private mWebSR As StreamWriter
    ''' <summary>
    ''' Each optional argument that is an empty string gets a default: both folders go under
    ''' glUserPath HTML\&lt;trimmed glYear&gt;\boxscores, and the base name comes from
    ''' fGetHTMLBoxScoreName. The page is sFileD &amp; sWebF_O &amp; ".html". The same three values
    ''' are then passed to the play-by-play and series writers, so all pages share folders and base
    ''' name.
    ''' </summary>
    Public Sub WebBoxscore(Optional sFileD As String = "", Optional sAssetD As String = "", Optional sWebF_O As String = "")
        Dim fName As String
        Dim sF As String
        Dim Team_Name As String
        GetSeriesStats()
        CheckHTML()
        If sFileD = "" Then sFileD = glUserPath & "HTML\" & Trim(glYear) & "\boxscores\"
        If sAssetD = "" Then sAssetD = glUserPath & "HTML\" & Trim(glYear) & "\boxscores\assets\"
        SaveAssets(sAssetD)
        ' With no argument, fGetHTMLBoxScoreName names the page after the game at glData.RTSGame.
        If sWebF_O = "" Then sWebF_O = fGetHTMLBoxScoreName()


        sF = sFileD & sWebF_O & ".html"
        OpenWebFile(mWebFS, sF)
        ' The writer wraps the stream that OpenWebFile opened. The Try starts here, so the Finally
        ' closes both even if a later step throws.
        mWebSR = New StreamWriter(mWebFS)
        Try
        ' The template is copied first, so all markup below is written after it.
        LoadBoxTxt(mWebSR)
        Team_Name = ""
        Column_Header_Box("wrapper", "", mWebSR)
        Column_Header_Box("masthead", "", mWebSR)
        Column_Header_Box("leftlogo-box", "", mWebSR)

        ' The logo name is lowercased, and spaces and underscores become hyphens. For example "Big
        ' Team_Logo.png" becomes "big-team-logo.png". The copy from Pictures\logos keeps the
        ' original name as its source and happens only when the asset folder lacks the file, so an
        ' existing asset is never overwritten.
        fName = fGetTeamLogo(glGA(glData.RTSGame).Team(0).id, "")
        Dim fLogoName As String = LCase(fName)
        fLogoName = Replace(fLogoName, " ", "-")
        fLogoName = Replace(fLogoName, "_", "-")
        If Dir(sAssetD & fLogoName, vbNormal) = "" Then
            FileCopy(glUserPath & "Pictures\logos\" & fName, sAssetD & fLogoName)
        End If
        mWebSR.Write("<img  src=" & Chr(34) & "assets/" & fLogoName & Chr(34) & "style=" & Chr(34) & "  height: 60px; width: 60px;" & Chr(34) & "  />")
        Div_Footer_Box(mWebSR)
        Column_Header_Box("maintitle-box", "", mWebSR)
        Team_Name = Trim(glTeamsDB(glGA(glData.RTSGame).Team(0).id).Name)
        If glScheduleDB(glGA(glData.RTSGame).id).Neutral Then Team_Name = Team_Name & " v " Else Team_Name = Team_Name & " at "
        Team_Name = Team_Name & Trim(glTeamsDB(glGA(glData.RTSGame).Team(1).id).Name)

        ' The line score sits in maintitle-box, between Team(0)'s logo on the left and Team(1)'s
        ' logo on the right.
        Box_LineScore(mWebSR)
        Div_Footer_Box(mWebSR)
        Column_Header_Box("rightlogo-box", "", mWebSR)
        ' Same name normalisation and copy-if-missing rule as the left logo, applied to Team(1).
        fName = fGetTeamLogo(glGA(glData.RTSGame).Team(1).id, "")
        fLogoName = LCase(fName)
        fLogoName = Replace(fLogoName, " ", "-")
        fLogoName = Replace(fLogoName, "_", "-")
        If Dir(sAssetD & fLogoName, vbNormal) = "" Then
            FileCopy(glUserPath & "Pictures\logos\" & fName, sAssetD & fLogoName)
        End If
        mWebSR.Write("<img  src=" & Chr(34) & "assets/" & fLogoName & Chr(34) & "style=" & Chr(34) & "  height: 60px; width: 60px;" & Chr(34) & "  />")
        Div_Footer_Box(mWebSR)
        Div_Footer_Box(mWebSR)
        Column_Header_Box("masthead1", "", mWebSR)
        Column_Header_Box("lefttitle", "", mWebSR)
        ' Team_Name is reused here as scratch text for the date line "<month name> <day>, <year>",
        ' built from the schedule entry.
        Team_Name = fGetMonth(glScheduleDB(glGA(glData.RTSGame).id).Month) & " " & Format(glScheduleDB(glGA(glData.RTSGame).id).Day) & ", " & Format(glScheduleDB(glGA(glData.RTSGame).id).Year)
        mWebSR.Write("<p " & fClassName("title1") & ">" & Team_Name & "</p>")
        Div_Footer_Box(mWebSR)
        Column_Header_Box("middletitle", "", mWebSR)
        Team_Name = ""
        ' The schedule's GamePark is used when positive. A value of 0 or less falls back to the
        ' home park of Team(1). Only the first PName entry is shown.
        If glScheduleDB(glGA(glData.RTSGame).id).GamePark > 0 Then Team_Name = "at " & Trim(glParkDB(glScheduleDB(glGA(glData.RTSGame).id).GamePark).PName(0)) Else Team_Name = "at " & Trim(glParkDB(glTeamsDB(glGA(glData.RTSGame).Team(1).id).Park).PName(0))
        mWebSR.Write("<p " & fClassName("title") & ">" & Team_Name & "</p>")
        Div_Footer_Box(mWebSR)
        Column_Header_Box("righttitle-box", "", mWebSR)
        If UBound(glSeriesB, 2) > 0 Then mWebSR.Write("<a href=" & Chr(34) & fGetHTMLBoxScoreName_S() & ".html" & Chr(34) & ">Series Stats</a>")
        Div_Footer_Box(mWebSR)
        Column_Header_Box("righttitle1-box", "", mWebSR)
        mWebSR.Write("<a href=" & Chr(34) & sWebF_O & "_pbp.html" & Chr(34) & ">Play by Play</a>")
        Div_Footer_Box(mWebSR)
        Div_Footer_Box(mWebSR)
        Column_Header_Box("line", "", mWebSR)
        mWebSR.Write("<img src=" & Chr(34) & " assets/weekly-line2.jpg" & Chr(34) & ">")
        Div_Footer_Box(mWebSR)

        ' Two colwrapper sections follow: batting tables (with subs and notes) first, then
        ' pitching tables. Both routines write through mWebSR rather than a passed writer.
        Column_Header_Box("colwrapper", "", mWebSR)
        Box_Detail()
        Div_Footer_Box(mWebSR)
        Column_Header_Box("colwrapper", "", mWebSR)

        Box_Pitchers()

        Div_Footer_Box(mWebSR)

        Div_Footer_Box(mWebSR)

        Web_Close_PBP(mWebSR)
        Finally
        ' The writer is closed before the stream it wraps. Clearing both fields makes any later
        ' stray call fail instead of writing to a closed file.
        Call mWebSR.Close()
        Call mWebFS.Close()
        mWebSR = Nothing
        mWebFS = Nothing
        End Try
        ' Runs only after the box score file is closed, with the same folders and base name.
        Call WebBoxscore_PBP(sFileD, sAssetD, sWebF_O)

        If UBound(glSeriesB, 2) > 0 Then Call WebBoxScore_Series(sFileD, sAssetD, sWebF_O)

    End Sub

    ''' <summary>
    ''' Builds the series page name from the schedule entry whose index is stored in glSeriesR(40,
    ''' 0). The pattern matches fGetHTMLBoxScoreName, but with no same-day counter, a "_s" suffix,
    ''' and no final lowercasing, so the team name keeps its case. Month and day are left-padded to
    ''' two digits (7 becomes "07") and the year to four.
    ''' </summary>
    Public Function fGetHTMLBoxScoreName_S() As String
        Dim TmpS As String
        Dim a As Integer
        Dim b As Integer
        a = CInt(glSeriesR(40, 0))
        ' A home team whose Year field is 3000 gets "_AF_" in place of "_<year>_". Spaces in
        ' glYear become underscores, but spaces in the team's sName are kept.
        If glTeamsDB(glScheduleDB(a).Team(1)).Year = 3000 Then TmpS = LCase(Replace(Trim(glYear), " ", "_")) & "_AF_" & Trim(glTeamsDB(glScheduleDB(a).Team(1)).sName) Else TmpS = LCase(Replace(Trim(glYear), " ", "_")) & "_" & Format(glTeamsDB(glScheduleDB(a).Team(1)).Year) & "_" & Trim(glTeamsDB(glScheduleDB(a).Team(1)).sName)
        TmpS = TmpS & Microsoft.VisualBasic.Right("0000" & Format(glScheduleDB(a).Year), 4)
        TmpS = TmpS & Microsoft.VisualBasic.Right("0000" & Format(glScheduleDB(a).Month), 2)
        b = glScheduleDB(a).Day
        TmpS = TmpS & Microsoft.VisualBasic.Right("0000" & Format(b), 2) & "_s"

        Return TmpS
    End Function

    ''' <summary>
    ''' Writes the substitution notes for team sT by scanning every play-by-play entry's Subs(sT)
    ''' string. Each string is a run of 10-character records: character 1 is the type, 3-4 is the
    ''' inning passed to fGetTH, 5-6 is NewP, 7-8 is vPID and 9-10 is POrd. Character 2 is never
    ''' read.
    ''' </summary>
    Public Sub Web_Box_Subs(ByVal sT As Integer)


        Dim tS As String
        Dim sText As String
        Dim sSub As String
        Dim nS As Integer
        Dim PBP As Integer
        Dim VT As Integer
        Dim subT As Integer
        Dim POrd As Integer
        Dim Pos As Integer
        Dim vPID As Integer
        Dim NewP As Integer

        mWebSR.Write("<div class=" & Chr(34) & "boxout-box" & Chr(34) & ">")
        mWebSR.Write("&nbsp;")
        For PBP = 1 To glGA(glData.RTSGame).PBP.Count
            ' The last entry's subs are read from glGame(...).ThisPBP instead of the stored PBP
            ' item while the game is in progress. Once the game is over, the last entry
            ' contributes nothing.
            If glGA(glData.RTSGame).PBP.Count = PBP Then
                If glGA(glData.RTSGame).Over = True Then sSub = "" Else sSub = glGame(glData.RTSGame).ThisPBP.Subs(sT)
            Else
                sSub = glGA(glData.RTSGame).PBP(PBP).Subs(sT)
            End If
            ' The record count is the string length divided by 10, rounded by CInt. For example,
            ' 20 characters give two records. For record "1 03120000": VT=1, inning 3, NewP=12,
            ' vPID=0, POrd=0, which yields "<batter 12> batted for <fGetSubbed(12)> in the
            ' <fGetTH(3)>".
            nS = CInt(Len(sSub) / 10)
            For subT = 1 To nS
                tS = Mid(sSub, 1 + (subT - 1) * 10, 10)
                VT = CInt(Val(Mid(tS, 1, 1)))
                Pos = CInt(Val(Mid(tS, 3, 2)))
                NewP = CInt(Val(Mid(tS, 5, 2)))
                vPID = CInt(Val(Mid(tS, 7, 2)))
                POrd = CInt(Val(Mid(tS, 9, 2)))
                sText = ""

                ' The fields change role by type. Types 1, 2 and 4 name the player from NewP.
                ' Types 5 and 9 name the player from POrd. Type 4 uses POrd as the position code,
                ' and type 5 uses vPID. Type 3 names a pitcher only when vPID is above 0, type 5
                ' writes nothing when vPID is 1, and any other type writes nothing.
                Select Case VT
                    Case 1
                        sText = Trim(glBattersDB(glGA(glData.RTSGame).Team(sT).BatRosterID(NewP)).sName)
                        sText = sText & " batted for "
                        sText = sText & fGetSubbed(NewP, sT)
                    Case 2
                        sText = Trim(glBattersDB(glGA(glData.RTSGame).Team(sT).BatRosterID(NewP)).sName)
                        sText = sText & " ran for "
                        sText = sText & fGetSubbed(NewP, sT)
                    Case 3
                        If vPID > 0 Then sText = Trim(glPitchersDB(glGA(glData.RTSGame).Team(sT).PitchRosterID(vPID)).sName) & " pitching"
                    Case 4
                        sText = Trim(glBattersDB(glGA(glData.RTSGame).Team(sT).BatRosterID(NewP)).sName)
                        sText = sText & " inserted at " & fGetFPosLong(POrd)
                    Case 5
                        If vPID <> 1 Then
                            sText = Trim(glBattersDB(glGA(glData.RTSGame).Team(sT).BatRosterID(POrd)).sName)
                            sText = sText & " playing " & fGetFPosLong(vPID)
                        End If
                    Case 9
                        sText = Trim(glBattersDB(glGA(glData.RTSGame).Team(sT).BatRosterID(POrd)).sName)
                        sText = sText & " batting in DH spot"

                End Select
                ' A record naming no player writes nothing; the rest end with the inning as an ordinal.
                If sText <> "" Then mWebSR.Write("<p " & fClassName("title1") & ">" & sText & " in the " & fGetTH(Pos) & "</p>")
            Next
        Next PBP
        Div_Footer_Box(mWebSR)

    End Sub

    ''' <summary>
    ''' Writes one pitching table per team inside its own column-box. Entry 0 of PitchStats holds
    ''' the totals and is printed as the last row, on the pass where j equals Count. Entries 1 to
    ''' Count-1 are individual pitchers, and any with id 0 are skipped. After the first team's
    ''' table, game-level notes follow: balks, wild pitches, IBB, HBP, pickoffs, and, once the game
    ''' is over, called-game, time and MVP lines.
    ''' </summary>
    Public Sub Box_Pitchers()
        Dim nID As Integer, i As Integer, j As Integer
        Dim tObj() As String
        Dim PInn As Single
        Dim PERA As Single

        Dim team As String
        Dim team_no As Integer
        ' In VB.NET all three of these are String. strCheck therefore holds the text "True" or
        ' "False" as a row flag, and If converts it back. strCheck2 holds an InStr position as
        ' text and is compared numerically.
        Dim strCheck, nP, strCheck2 As String
        For team_no = 0 To 1
            Column_Header_Box("column-box", "", mWebSR)
            mWebSR.Write("&nbsp;")
            mWebSR.Write("<table " & fClassName("hot") & " width=" & Chr(34) & "100%" & Chr(34) & " border=" & Chr(34) & "0" & Chr(34) & " cellspacing=" & Chr(34) & "0" & Chr(34) & ">")
            mWebSR.Write("<thead>")

            mWebSR.Write("</thead>")
            mWebSR.Write("<tbody>")
            mWebSR.Write("<tr" & " class=" & Chr(34) & "boxhead" & Chr(34) & ">")
            team = fGetNameT(glGA(glData.RTSGame).Team(team_no).id, False)
            mWebSR.Write("<td " & fClassName("hotl-box") & ">" & team & "</td>")
            tObj = Split("IP*H*R*ER*BB*SO*HR*ERA", "*")
            For i = 0 To UBound(tObj)
                mWebSR.Write("<td " & fClassName("hotr-box") & ">" & tObj(i) & "</td>")
            Next
            mWebSR.Write("</tr>")
            For j = 1 To glGA(glData.RTSGame).Team(team_no).PitchStats.Count
                ' A row is printed unless it is a non-final entry whose id is 0.
                strCheck = True
                If j <> glGA(glData.RTSGame).Team(team_no).PitchStats.Count Then
                    If glGA(glData.RTSGame).Team(team_no).PitchStats(j).id = 0 Then strCheck = False
                End If
                If strCheck Then
                    Dim PS As c_PitchStats = New c_PitchStats
                    If j = glGA(glData.RTSGame).Team(team_no).PitchStats.Count Then

                        ' The Totals row reads entry 0 and uses the boxhead style. It skips the
                        ' decision tags, which are added only for named pitchers once the game is
                        ' over.
                        PS = glGA(glData.RTSGame).Team(team_no).PitchStats(0)
                        nID = glGA(glData.RTSGame).Team(team_no).PitchStats(0).id
                        nP = "Totals"
                        mWebSR.Write("<tr" & " class=" & Chr(34) & "boxhead" & Chr(34) & ">")
                    Else
                        mWebSR.Write("<tr>")
                        PS = glGA(glData.RTSGame).Team(team_no).PitchStats(j)
                        nID = glGA(glData.RTSGame).Team(team_no).PitchStats(j).id
                        nP = Microsoft.VisualBasic.Left(glPitchersDB(glGA(glData.RTSGame).Team(team_no).PitchRosterID(nID)).cName, 1) & "." & Trim(glPitchersDB(glGA(glData.RTSGame).Team(team_no).PitchRosterID(nID)).sName)
                        If glGA(glData.RTSGame).Over Then
                            strCheck = ""
                            ' Win and loss tags show the record stored on the schedule entry
                            ' (WPWin-WPLoss and LPWin-LPLoss). The save tag shows SPS. One pitcher
                            ' can collect several tags in turn.
                            If nID = glGA(glData.RTSGame).Team(team_no).wp Then
                                ' After a blown save (Track_BS) the win is labelled BW instead of W.
                                ' The record comes from the schedule entry, not from PS.
                                If PS.Track_BS = 1 Then strCheck = " (BW, " Else strCheck = " (W, "
                                strCheck = strCheck & Format(glScheduleDB(glGA(glData.RTSGame).id).WPWin) & "-" & Format(glScheduleDB(glGA(glData.RTSGame).id).WPLoss)
                                strCheck = strCheck & ")"
                                nP = nP & strCheck
                            End If
                            If nID = glGA(glData.RTSGame).Team(team_no).LP Then
                                If PS.Track_BS = 1 Then strCheck = " (BL, " Else strCheck = " (L, "
                                strCheck = strCheck & Format(glScheduleDB(glGA(glData.RTSGame).id).LPWin) & "-" & Format(glScheduleDB(glGA(glData.RTSGame).id).LPLoss)
                                strCheck = strCheck & ")"
                                nP = nP & strCheck
                            End If
                            If nID = glGA(glData.RTSGame).Team(team_no).sP Then
                                strCheck = " (S, "
                                strCheck = strCheck & Format(glScheduleDB(glGA(glData.RTSGame).id).SPS)
                                strCheck = strCheck & ")"
                                nP = nP & strCheck
                            End If
                            If PS.Track_BS = 1 And nID <> glGA(glData.RTSGame).Team(team_no).LP Then
                                ' The number shown is Track_BS_Cum + 1, so the stored count is taken
                                ' not to include this game. The losing pitcher never gets the BS tag.
                                strCheck = " (BS, " & Format(PS.Track_BS_Cum + 1) & ")"
                                nP = nP & strCheck
                            End If
                            If PS.Track_Hold = 1 And PS.Track_BS = 0 And nID <> glGA(glData.RTSGame).Team(team_no).LP And nID <> glGA(glData.RTSGame).Team(team_no).wp And nID <> glGA(glData.RTSGame).Team(team_no).sP Then
                                ' A hold is credited only without a blown save and when the pitcher
                                ' is not the W, L or S pitcher. The count shown is Track_Hold_Cum + 1.
                                strCheck = strCheck & " (H, " & Format(PS.Track_Hold_Cum + 1) & ")"
                                nP = nP & strCheck
                            End If

                        End If
                    End If
                    mWebSR.Write("<td " & fClassName("hotl-box") & ">" & nP & "</td>")
                    ' IP(0) counts outs and is shown in baseball notation as whole innings plus
                    ' leftover outs after the point. For example, 17 outs gives Int(17/3) + (17
                    ' Mod 3)/10 = 5 + 0.2 = 5.2.
                    PInn = Int(PS.IP(0) / 3) + (PS.IP(0) Mod 3) / 10
                    mWebSR.Write("<td " & fClassName("hotr-box") & ">" & Format(PInn, "#0.0") & "</td>")
                    mWebSR.Write("<td " & fClassName("hotr-box") & ">" & Format(PS.Hits(0, 0)) & "</td>")
                    mWebSR.Write("<td " & fClassName("hotr-box") & ">" & Format(PS.r(0)) & "</td>")
                    mWebSR.Write("<td " & fClassName("hotr-box") & ">" & Format(PS.eR(0)) & "</td>")
                    mWebSR.Write("<td " & fClassName("hotr-box") & ">" & Format(PS.BB(0)) & "</td>")
                    mWebSR.Write("<td " & fClassName("hotr-box") & ">" & Format(PS.k(0)) & "</td>")
                    mWebSR.Write("<td " & fClassName("hotr-box") & ">" & Format(PS.Hits(4, 0)) & "</td>")
                    ' The Totals row gets no ERA cell, so it has one cell fewer than the header.
                    If nP <> "Totals" Then
                        PERA = 0.0
                        ' The per-game ERA is earned runs times 27 divided by outs. For example, 2
                        ' ER over 15 outs gives 54/15 = 3.6. It is used only when the stored
                        ' PS.ERA is not positive, and it stays 0 when no outs were recorded.
                        If PS.IP(0) > 0 Then PERA = (((PS.eR(0) * 27) / PS.IP(0)))
                        If PS.ERA > 0 Then mWebSR.Write("<td " & fClassName("hotr-box") & ">" & Format(PS.ERA, "#0.#0") & "</td>") Else mWebSR.Write("<td " & fClassName("hotr-box") & ">" & Format(PERA, "#0.#0") & "</td>")
                    End If
                    mWebSR.Write("</tr>")
                End If
            Next

            mWebSR.Write("</tbody>")
            mWebSR.Write("</table>")
            ' The game-level notes are written once, under the first team's table only. Each
            ' lookup receives -1. Every note gets its label prefixed, then the text up to and
            ' including the first colon is wrapped in strong tags. For example, "WP: X 2" has its
            ' colon at position 3, giving "<strong> WP: </strong>  X 2". An empty lookup still
            ' writes an empty paragraph.
            If team_no = 0 Then
                mWebSR.Write("<div class=" & Chr(34) & "boxout-box" & Chr(34) & ">")
                mWebSR.Write("&nbsp;")
                strCheck = Display_BoxScore.fGetBalk_Box(-1)
                If strCheck <> "" Then strCheck = "Balks: " & strCheck
                strCheck2 = InStr(strCheck, ":")
                If strCheck2 > 0 Then strCheck = "<strong> " & Microsoft.VisualBasic.Left(strCheck, strCheck2) & " </strong> " & Microsoft.VisualBasic.Right(strCheck, Len(strCheck) - strCheck2)
                mWebSR.Write("<p " & fClassName("title1") & ">" & strCheck & "</p>")

                strCheck = Display_BoxScore.fGetWP_Box(-1)
                If strCheck <> "" Then strCheck = "WP: " & strCheck
                strCheck2 = InStr(strCheck, ":")
                If strCheck2 > 0 Then strCheck = "<strong> " & Microsoft.VisualBasic.Left(strCheck, strCheck2) & " </strong> " & Microsoft.VisualBasic.Right(strCheck, Len(strCheck) - strCheck2)
                mWebSR.Write("<p " & fClassName("title1") & ">" & strCheck & "</p>")

                strCheck = Display_BoxScore.fGetIBB_Box(-1)
                If strCheck <> "" Then strCheck = "IBB: " & strCheck
                strCheck2 = InStr(strCheck, ":")
                If strCheck2 > 0 Then strCheck = "<strong> " & Microsoft.VisualBasic.Left(strCheck, strCheck2) & " </strong> " & Microsoft.VisualBasic.Right(strCheck, Len(strCheck) - strCheck2)
                mWebSR.Write("<p " & fClassName("title1") & ">" & strCheck & "</p>")

                strCheck = Display_BoxScore.fGetHBP_Box(-1)
                If strCheck <> "" Then strCheck = "HBP: " & strCheck
                strCheck2 = InStr(strCheck, ":")
                If strCheck2 > 0 Then strCheck = "<strong> " & Microsoft.VisualBasic.Left(strCheck, strCheck2) & " </strong> " & Microsoft.VisualBasic.Right(strCheck, Len(strCheck) - strCheck2)
                mWebSR.Write("<p " & fClassName("title1") & ">" & strCheck & "</p>")
                strCheck = Display_BoxScore.fGetPO_P(-1)
                If strCheck <> "" Then strCheck = "PO: " & strCheck
                strCheck2 = InStr(strCheck, ":")
                If strCheck2 > 0 Then strCheck = "<strong> " & Microsoft.VisualBasic.Left(strCheck, strCheck2) & " </strong> " & Microsoft.VisualBasic.Right(strCheck, Len(strCheck) - strCheck2)
                mWebSR.Write("<p " & fClassName("title1") & ">" & strCheck & "</p>")
                ' These lines appear only after the game is over. The called-game line uses the
                ' ordinal of inn_2020, the innings actually played.
                If glGA(glData.RTSGame).Over Then
                    mWebSR.Write("&nbsp;")
                    If glGA(glData.RTSGame).Called > 0 Then
                        strCheck = "Game Called in " & fGetTH(glGA(glData.RTSGame).inn_2020) & "."
                        mWebSR.Write("<p " & fClassName("title1") & ">" & strCheck & "</p>")
                    End If
                    ' GameLength is treated as minutes and shown as h:mm. For example, 185 gives
                    ' Int(185/60) = 3, and 185 - 180 = 5 padded to "05", so the result is "3:05".
                    strCheck = "Time of Game: " & Format(Int(glScheduleDB(glGA(glData.RTSGame).id).GameLength / 60))
                    strCheck = strCheck & ":" & Right("00" & Format(glScheduleDB(glGA(glData.RTSGame).id).GameLength - Int(glScheduleDB(glGA(glData.RTSGame).id).GameLength / 60) * 60), 2)
                    mWebSR.Write("<p " & fClassName("title1") & ">" & strCheck & "</p>")
                    mWebSR.Write("<p " & fClassName("title1") & ">MVP: " & fGetMVP() & "</p>")
                End If
                ' Closes the notes' boxout-box. The footer below closes this team's column-box on
                ' every pass.
                Div_Footer_Box(mWebSR)
            End If

            Div_Footer_Box(mWebSR)
        Next
    End Sub

    ''' <summary>
    ''' Writes one batting table per team, then the team's substitution notes and stat notes, all
    ''' inside one column-box. Row order comes from BoxOrder, a string of two-digit BatStats slot
    ''' numbers. One extra pass after the last pair prints slot 0 as the Totals row.
    ''' </summary>
    Public Sub Box_Detail()
        Dim nT As Integer
        Dim team As String

        Dim Note As String
        Dim Comma As String
        Dim num1 As Integer
        Dim pos_num As Integer
        Dim pPos As String
        Dim oS As String
        Dim h As Integer

        For nT = 0 To 1
            Column_Header_Box("column-box", "", mWebSR)
            mWebSR.Write("<table " & fClassName("hot") & " width=" & Chr(34) & "100%" & Chr(34) & " border=" & Chr(34) & "0" & Chr(34) & " cellspacing=" & Chr(34) & "0" & Chr(34) & ">")
            mWebSR.Write("<thead>")

            mWebSR.Write("</thead>")
            mWebSR.Write("<tbody>")
            mWebSR.Write("<tr" & " class=" & Chr(34) & "boxhead" & Chr(34) & ">")
            team = fGetNameT(glGA(glData.RTSGame).Team(nT).id, False)
            mWebSR.Write("<td " & fClassName("hotl-box") & ">" & team & "</td>")
            Dim tObj() As String
            tObj = Split("AB*R*H*RBI*BB*SO*Avg", "*")
            Dim i As Integer
            For i = 0 To UBound(tObj)
                mWebSR.Write("<td " & fClassName("hotr-box") & ">" & tObj(i) & "</td>")
            Next
            mWebSR.Write("</tr>")


            ' A BoxOrder of 22 characters holds 11 slots, so h runs 1 to 12, and h = 12 selects
            ' slot 0 for totals.
            For h = 1 To CInt(Len(glGA(glData.RTSGame).Team(nT).BoxOrder) / 2 + 1)
                oS = ""
                team = ""
                Note = ""
                Comma = ""

                If h = Len(glGA(glData.RTSGame).Team(nT).BoxOrder) / 2 + 1 Then
                    pos_num = 0
                Else
                    pos_num = Val(Mid(glGA(glData.RTSGame).Team(nT).BoxOrder, (h * 2 - 1), 2))
                    ' Slots above DH + 9 are indented with two non-breaking spaces. With DH = 1,
                    ' for example, slots 11 and up are indented, which marks them as entering
                    ' after the starting lineup.
                    If pos_num > (glGA(glData.RTSGame).Team(nT).DH + 9) Then
                        team = ""
                        oS = "&nbsp;&nbsp;"
                    Else
                        team = ""
                    End If
                End If

                ' The With block binds to the slot chosen above before pos_num is overwritten with
                ' that slot's player id. Stats therefore come from the slot, while the id is used
                ' only for the roster lookup and the Totals test.
                With glGA(glData.RTSGame).Team(nT).BatStats(pos_num)
                    pos_num = glGA(glData.RTSGame).Team(nT).BatStats(pos_num).id
                    If pos_num = 0 Then
                        team = "Totals"
                        mWebSR.Write("<tr" & " class=" & Chr(34) & "boxhead" & Chr(34) & ">")
                    Else
                        mWebSR.Write("<tr>")
                        team = team & Microsoft.VisualBasic.Left(glBattersDB(glGA(glData.RTSGame).Team(nT).BatRosterID(pos_num)).cName, 1) & "." & Trim(glBattersDB(glGA(glData.RTSGame).Team(nT).BatRosterID(pos_num)).sName)

                        pPos = ""
                        ' Up to six fielding positions are read. Each non-zero code is converted
                        ' with fGetFieldPosShort and joined with spaces after the comma, giving
                        ' "F.Surname,pos pos ". The <> 0 test converts the trimmed string to a
                        ' number.
                        For num1 = 0 To 5
                            If Trim(.Field.PosString(num1)) <> 0 Then pPos = pPos & fGetFieldPosShort(.Field.PosString(num1), True) & " "
                        Next
                        team = team & "," & pPos
                    End If
                    mWebSR.Write("<td " & fClassName("hotl-box") & ">" & oS & team & "</td>")
                    mWebSR.Write("<td " & fClassName("hotr-box") & ">" & Format(.AB(0)) & "</td>")
                    mWebSR.Write("<td " & fClassName("hotr-box") & ">" & Format(.Runs(0)) & "</td>")
                    mWebSR.Write("<td " & fClassName("hotr-box") & ">" & Format(.Hits(0, 0)) & "</td>")
                    mWebSR.Write("<td " & fClassName("hotr-box") & ">" & Format(.RBI(0)) & "</td>")
                    mWebSR.Write("<td " & fClassName("hotr-box") & ">" & Format(.BB(0)) & "</td>")
                    mWebSR.Write("<td " & fClassName("hotr-box") & ">" & Format(.k(0)) & "</td>")
                    ' The "#.000" format drops the leading zero, so .25 prints as ".250".
                    mWebSR.Write("<td " & fClassName("hotr-box") & ">" & Format(.AVG, "#.000") & "</td>")
                    mWebSR.Write("</tr>")
                End With
            Next
            mWebSR.Write("</tbody>")
            mWebSR.Write("</table>")
            ' Both note blocks are written inside this team's column-box, after the table closes
            ' and before the footer.
            Web_Box_Subs(nT)
            Call Web_Box_Detail(nT)


            Div_Footer_Box(mWebSR)
        Next
    End Sub

    ''' <summary>
    ''' Writes team sT's stat notes in three groups, each item labelled and bolded up to its colon.
    ''' The BATTING heading is always written, and Team LOB is always non-empty because it is a
    ''' formatted number. FIELDING and BASERUNNING appear only when at least one of their items is
    ''' non-empty, which tvar tracks. Es(c) pairs with label tObj(c - 1).
    ''' </summary>
    Public Sub Web_Box_Detail(ByVal sT As Integer)

        Dim Es(13) As String
        Dim tvar As Boolean

        Dim c As Integer

        Dim cap As Integer

        mWebSR.Write("<div class=" & Chr(34) & "boxout-box" & Chr(34) & ">")
        mWebSR.Write("&nbsp;")
        Es(1) = Display_BoxScore.fGetHits(sT, 2)
        Es(2) = Display_BoxScore.fGetHits(sT, 3)
        Es(3) = Display_BoxScore.fGetHits(sT, 4)
        For c = 4 To 7
            Es(c) = Display_BoxScore.fGetHBP_Bat(sT, c)
        Next
        Es(8) = Display_BoxScore.fGetTB(sT)
        Es(9) = Display_BoxScore.fGetHBP_Bat(sT, 8)
        Es(10) = Display_BoxScore.fGetHBP_Bat(sT, 9)
        Es(11) = Display_BoxScore.fGet2OutRBI(sT)
        Es(12) = Format(glGA(glData.RTSGame).Team(sT).LOB)
        Es(13) = Display_BoxScore.fGetWithRISP(sT)
        Dim tObj() As String
        tObj = Split("2B*3B*HR*HBP*SH*SF*IBB*TB*GIDP*RBI*2-Out RBI*Team LOB*With RISP", "*")
        For c = 1 To 13
            If Es(c) <> "" Then Es(c) = tObj(c - 1) & ": " & Es(c)
        Next
        mWebSR.Write("&nbsp;")
        mWebSR.Write("<h1 " & fClassName("title1") & ">" & "BATTING" & "</h1>")
        For c = 1 To 13
            ' InStr finds the first colon, which is the one after the label. For example, "2B: X"
            ' gives cap = 3, so "2B:" is bolded.
            cap = InStr(Es(c), ":")
            If cap > 0 Then Es(c) = "<strong>" & Microsoft.VisualBasic.Left(Es(c), cap) & "</strong>" & Microsoft.VisualBasic.Right(Es(c), Len(Es(c)) - cap)
            If Es(c) <> "" Then mWebSR.Write("<p " & fClassName("title1") & ">" & Es(c) & "</p>")
        Next
        tvar = False
        ' ReDim without Preserve empties the array, so no batting text carries into the fielding
        ' slots.
        ReDim Es(4)
        Es(1) = Display_BoxScore.fGetDP(sT, 2)
        If Es(1) <> "" Then tvar = True
        Es(2) = Display_BoxScore.fGetDP(sT, 3)
        If Es(2) <> "" Then tvar = True
        Es(3) = Display_BoxScore.fGetErrors_Box(sT)
        If Es(3) <> "" Then tvar = True
        Es(4) = Display_BoxScore.fGetPB(sT)
        If Es(4) <> "" Then tvar = True
        If tvar Then
            mWebSR.Write("&nbsp;")
            mWebSR.Write("<h1 " & fClassName("title1") & ">" & "FIELDING" & "</h1>")
            tObj = Split("DP*TP*E*PB", "*")
            For c = 1 To 4
                If Es(c) <> "" Then Es(c) = tObj(c - 1) & ": " & Es(c)
            Next
            For c = 1 To 4
                cap = InStr(Es(c), ":")
                If cap > 0 Then Es(c) = "<strong>" & Microsoft.VisualBasic.Left(Es(c), cap) & "</strong>" & Microsoft.VisualBasic.Right(Es(c), Len(Es(c)) - cap)
                If Es(c) <> "" Then mWebSR.Write("<p " & fClassName("title1") & ">" & Es(c) & "</p>")
            Next
        End If
        tvar = False
        ReDim Es(3)
        Es(1) = Display_BoxScore.fGetStealBox(sT, 1)
        If Es(1) <> "" Then tvar = True
        Es(2) = Display_BoxScore.fGetStealBox(sT, 2)
        If Es(2) <> "" Then tvar = True
        Es(3) = Display_BoxScore.fGetPO(sT)
        If Es(3) <> "" Then tvar = True
        If tvar Then
            mWebSR.Write("&nbsp;")
            mWebSR.Write("<h1 " & fClassName("title1") & ">" & "BASERUNNING" & "</h1>")
            tObj = Split("SB*CS*PO", "*")
            For c = 1 To 3
                If Es(c) <> "" Then Es(c) = tObj(c - 1) & ": " & Es(c)
            Next
            For c = 1 To 3
                cap = InStr(Es(c), ":")
                If cap > 0 Then Es(c) = "<strong>" & Microsoft.VisualBasic.Left(Es(c), cap) & "</strong>" & Microsoft.VisualBasic.Right(Es(c), Len(Es(c)) - cap)
                If Es(c) <> "" Then mWebSR.Write("<p " & fClassName("title1") & ">" & Es(c) & "</p>")
            Next
        End If

        Div_Footer_Box(mWebSR)

    End Sub

    ''' <summary>
    ''' Writes the line score to the writer passed in: one column per inning up to inn_2020, a
    ''' spacer, then R, H and E. Hits come from BatStats(0), the same totals slot Box_Detail prints.
    ''' </summary>
    Public Sub Box_LineScore(ByVal SR As StreamWriter)
        Dim j As Integer, nTeam As Integer

        SR.Write("<table " & fClassName("hot") & " width=" & Chr(34) & "100%" & Chr(34) & " border=" & Chr(34) & "0" & Chr(34) & " cellspacing=" & Chr(34) & "0" & Chr(34) & ">")
        SR.Write("<thead>")
        SR.Write("</thead>")
        SR.Write("<tbody>")
        SR.Write("<tr>")
        SR.Write("<td " & fClassName("hotl-box") & "></td>")
        For j = 1 To glGA(glData.RTSGame).inn_2020
            SR.Write("<td " & fClassName("hotr-box") & "><strong>" & Format(j) & "</strong></td>")
        Next
        SR.Write("<td " & fClassName("hotr-box") & "></td>")
        SR.Write("<td " & fClassName("hotr-box") & "><strong>R</strong></td>")
        SR.Write("<td " & fClassName("hotr-box") & "><strong>H</strong></td>")
        SR.Write("<td " & fClassName("hotr-box") & "><strong>E</strong></td>")
        SR.Write("</tr>")

        For nTeam = 0 To 1
            SR.Write("<tr>")
            SR.Write("<td " & fClassName("hotl-box") & ">" & fGetNameT(glGA(glData.RTSGame).Team(nTeam).id, False) & "</td>")

            For j = 1 To glGA(glData.RTSGame).inn_2020
                If j = glGA(glData.RTSGame).inn_2020 Then
                    ' Only Team(1)'s last column can show "x": it must be the final inning played,
                    ' at or past NoInns, with ScoreX set. With NoInns 9 and inn_2020 9, for
                    ' example, 9 > 8, so the home ninth prints "x". This also holds in extra
                    ' innings.
                    If j > glGA(glData.RTSGame).NoInns - 1 And glGA(glData.RTSGame).ScoreX And nTeam = 1 Then
                        SR.Write("<td " & fClassName("hotr-box") & ">x</td>")
                    Else
                        SR.Write("<td " & fClassName("hotr-box") & ">" & Format(glGA(glData.RTSGame).Team(nTeam).InnScore(j)) & "</td>")
                    End If
                Else
                    SR.Write("<td " & fClassName("hotr-box") & ">" & Format(glGA(glData.RTSGame).Team(nTeam).InnScore(j)) & "</td>")
                End If

            Next j
            SR.Write("<td " & fClassName("hotr-box") & "></td>")
            SR.Write("<td " & fClassName("hotr-box") & ">" & Format(glGA(glData.RTSGame).Team(nTeam).Score) & "</td>")
            SR.Write("<td " & fClassName("hotr-box") & ">" & Format(glGA(glData.RTSGame).Team(nTeam).BatStats(0).Hits(0, 0)) & "</td>")
            SR.Write("<td " & fClassName("hotr-box") & ">" & Format((glGA(glData.RTSGame).Team(nTeam).Errors)) & "</td>")
            SR.Write("</tr>")
        Next nTeam
        SR.Write("</tbody>")
        SR.Write("</table>")
    End Sub
    ''' <summary>
    ''' Closes exactly one div. Every Column_Header_Box call needs one of these.
    ''' </summary>
    Public Sub Div_Footer_Box(ByVal SR As StreamWriter)
        SR.Write("</div>" & vbCr)
    End Sub
  
    ''' <summary>
    ''' Opens a boxout div that it does not close, so the caller must add a Div_Footer_Box.
    ''' </summary>
    Public Sub Box_Header_Box(ByVal sHeader As String, SR As StreamWriter)
        SR.Write("<div class=" & Chr(34) & "boxout" & Chr(34) & ">")
        If sHeader <> "" Then SR.Write("<h3>" & sHeader & "</h3>")
    End Sub
    ''' <summary>
    ''' Opens a div with the given id and leaves it open. When a header is given, it is written
    ''' inside its own boxout div, which is closed here.
    ''' </summary>
    Public Sub Column_Header_Box(ByVal sID As String, ByVal sHeader As String, SR As StreamWriter)

        SR.Write("<div id=" & Chr(34) & sID & Chr(34) & ">" & vbCr)
        If sHeader <> "" Then
            SR.Write("<div class=" & Chr(34) & "boxout" & Chr(34) & ">" & vbCr)
            SR.Write("<h2>" & sHeader & "</h2>" & vbCr)
            Div_Footer_Box(SR)
        End If
    End Sub
    ''' <summary>
    ''' Builds the box score base name for schedule entry sGA, or for the game at glData.RTSGame
    ''' when sGA is 0 or less. The prefix matches fGetHTMLBoxScoreName_S, and the whole result is
    ''' lowercased. The final digit counts games on the same month and day with the same home team,
    ''' walking back from the game's own index. The first such game gets 1, and a doubleheader's
    ''' second game gets 2.
    ''' </summary>
    Public Function fGetHTMLBoxScoreName(Optional ByVal sGA As Integer = 0) As String
        Dim TmpS As String
        Dim X As Integer
        Dim i As Integer
        If sGA > 0 Then
            If glTeamsDB(glScheduleDB(sGA).Team(1)).Year = 3000 Then
                TmpS = LCase(Replace(Trim(glYear), " ", "_")) & "_AF_" & Trim(glTeamsDB(glScheduleDB(sGA).Team(1)).sName)
            Else
                TmpS = LCase(Replace(Trim(glYear), " ", "_")) & "_" & Format(glTeamsDB(glScheduleDB(sGA).Team(1)).Year) & "_" & Trim(glTeamsDB(glScheduleDB(sGA).Team(1)).sName)
            End If
            TmpS = TmpS & Microsoft.VisualBasic.Right("0000" & Format(glScheduleDB(sGA).Year), 4)
            TmpS = TmpS & Microsoft.VisualBasic.Right("0000" & Format(glScheduleDB(sGA).Month), 2)
            TmpS = TmpS & Microsoft.VisualBasic.Right("0000" & Format(glScheduleDB(sGA).Day), 2)
            ' The walk counts the starting entry itself, then stops at the first earlier entry
            ' with a different day. This assumes same-day games sit next to each other in
            ' glScheduleDB.
            For X = sGA To 1 Step -1
                If glScheduleDB(X).Month = glScheduleDB(sGA).Month Then
                    If glScheduleDB(X).Day = glScheduleDB(sGA).Day Then
                        If glScheduleDB(X).Team(1) = glScheduleDB(sGA).Team(1) Then i = i + 1
                    End If
                End If
                If (glScheduleDB(X).Day <> glScheduleDB(sGA).Day) Then Exit For
            Next X
        Else
            If glTeamsDB(glGA(glData.RTSGame).Team(1).id).Year = 3000 Then
                TmpS = LCase(Replace(Trim(glYear), " ", "_")) & "_AF_" & Trim(glTeamsDB(glGA(glData.RTSGame).Team(1).id).sName)
            Else
                TmpS = LCase(Replace(Trim(glYear), " ", "_")) & "_" & Format(glTeamsDB(glGA(glData.RTSGame).Team(1).id).Year) & "_" & Trim(glTeamsDB(glGA(glData.RTSGame).Team(1).id).sName)
            End If
            TmpS = TmpS & Microsoft.VisualBasic.Right("0000" & Format(glScheduleDB(glGA(glData.RTSGame).id).Year), 4)
            TmpS = TmpS & Microsoft.VisualBasic.Right("0000" & Format(glScheduleDB(glGA(glData.RTSGame).id).Month), 2)
            TmpS = TmpS & Microsoft.VisualBasic.Right("0000" & Format(glScheduleDB(glGA(glData.RTSGame).id).Day), 2)
            For X = glGA(glData.RTSGame).id To 1 Step -1
                If glScheduleDB(X).Month = glScheduleDB(glGA(glData.RTSGame).id).Month Then
                    If glScheduleDB(X).Day = glScheduleDB(glGA(glData.RTSGame).id).Day Then
                        If glScheduleDB(X).Team(1) = glScheduleDB(glGA(glData.RTSGame).id).Team(1) Then i = i + 1
                    End If
                End If
                If (glScheduleDB(X).Day <> glScheduleDB(glGA(glData.RTSGame).id).Day) Then Exit For
            Next X

        End If
        TmpS = TmpS & Format(i)
        Return LCase(TmpS)
    End Function
    ''' <summary>
    ''' Copies every line of the web-boxscore.txt template under glPath unchanged into the page, as
    ''' its opening markup. The reader and stream are closed when copying finishes.
    ''' </summary>
    Public Sub LoadBoxTxt(WebSR As StreamWriter)
        Dim f As FileStream
        Dim s As StreamReader
        Dim y As String

        f = New FileStream(glPath & "data\web\web-boxscore.txt", FileMode.OpenOrCreate, FileAccess.Read)
        s = New StreamReader(f)
        Do Until s.EndOfStream
            y = s.ReadLine
            WebSR.WriteLine(y)
        Loop
        s.Close()
        f.Close()
        s = Nothing
        f = Nothing
    End Sub

End Module
