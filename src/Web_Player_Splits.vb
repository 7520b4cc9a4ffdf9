Imports System.IO

''' <summary>
''' Web tables of split statistics: a player's splits (glSplits, from Display_Player_GetSplits),
''' a team page's batting, pitching and fielding lines and the statistics site's leader reports
''' (glSplitStats in glSplitStatsSort order). The columns are those of the player page's season
''' tables (Web_StatsB, Web_StatsP).
''' </summary>
Module Web_Player_Splits

    ' The player page's columns, shared with the player screen (Display_Player_Screen).
    Friend Const BAT_HEAD As String = "G*PA*AB*R*H*2B*3B*HR*RBI*SB*CS*BB*IBB*SO*SH*SF*HBP*BA*OBP*SLG*OPS"
    Friend Const BAT_DATA As String = "003025004005006007008009010011012013021014019020022015016017024"
    Friend Const PITCH_HEAD As String = "W*L*S*ERA*G*GS*CG*IP*H*R*ER*HR*BB*IBB*SO*HBP*BF*WHIP"
    Friend Const PITCH_DATA As String = "003004010022005006008011012013014015016017018019021023"
    Private Const FIELD_HEAD As String = "G*PO*A*E*DP*PCT*GS*INN*RF9"
    Private Const FIELD_DATA As String = "004005006007008009010011013"
    Private Const CATCH_HEAD As String = "G*PO*A*E*DP*PCT*GS*INN*RF9*PB*SB*CS"
    Private Const CATCH_DATA As String = "004005006007008009010011013014016017"

    ''' <summary>
    ''' The batting splits of glData.PID's page, from GetBatterSplits (run by the caller before
    ''' WebPlayer).
    ''' </summary>
    Public Sub Web_SplitsB(SR As StreamWriter)
        WebSplits(SR, "BATTING SPLITS", BAT_HEAD, BAT_DATA, 1)
    End Sub

    ''' <summary>
    ''' The pitching splits of glData.PID's page, from GetPitcherSplits (run by the caller before
    ''' WebPlayer).
    ''' </summary>
    Public Sub Web_SplitsP(SR As StreamWriter)
        WebSplits(SR, "PITCHING SPLITS", PITCH_HEAD, PITCH_DATA, 2)
    End Sub

    Private Sub WebSplits(SR As StreamWriter, sTitle As String, sHead As String, sData As String, sType As Integer)
        SR.WriteLine("&nbsp;")
        SR.WriteLine("<p " & fClassName("header_player") & ">" & sTitle & "</p>")
        WebSplitHead(SR, "", sHead)
        For r As Integer = 0 To glSplits.Count - 1
            Dim sGroup As String = ""
            Dim sSplit As String = fSplitLabel(r, sType = 2, sGroup)
            If sGroup <> "" Then WebSplitGroup(SR, sGroup, sHead)
            If sSplit <> "" Then WebSplitLine(SR, sSplit, glSplits(r).Data, sData, sType, False)
        Next
        SR.WriteLine("</tbody>")
        SR.WriteLine("</table>")
    End Sub

    ''' <summary>
    ''' Row r of glSplits (bPitch: as GetPitcherSplits fills it, else as GetBatterSplits does):
    ''' sGroup gets the heading of the group the row opens ("" inside a group), and the row's label
    ''' is returned, or "" for a row without a plate appearance (batting) or a game (pitching),
    ''' which is left out. The fixed rows come first, then a row an opponent in glTeamSort order,
    ''' then a row a ballpark (its glParkDB index in Data(0)). Pitching row 0 holds his games for
    ''' the home side, row 1 for the visitors (a log line's Data(53) is the side, 0 the visitors,
    ''' and the row is 1 minus it).
    ''' </summary>
    Friend Function fSplitLabel(ByVal r As Integer, ByVal bPitch As Boolean, ByRef sGroup As String) As String
        Dim iOpp As Integer = 19, iUsed As Integer = 25
        Dim sFixed As String = "Mar/Apr*May*June*July*August*Sep/Oct*Starter*Sub*Win*Loss*" &
                               "Batting 1st*Batting 2nd*Batting 3rd*Batting 4th*Batting 5th*" &
                               "Batting 6th*Batting 7th*Batting 8th*Batting 9th"
        sGroup = ""
        If bPitch Then
            iOpp = 13 : iUsed = 5
            sFixed = "Home*Away*Mar/Apr*May*June*July*August*Sep/Oct*Starter*Reliever*Win*Loss*No Decision"
            Select Case r
                Case 0 : sGroup = "Home or Away"
                Case 2 : sGroup = "Month"
                Case 8 : sGroup = "Starter or Reliever"
                Case 10 : sGroup = "Decision"
            End Select
        Else
            Select Case r
                Case 0 : sGroup = "Month"
                Case 6 : sGroup = "Starter or Substitute"
                Case 8 : sGroup = "Game Outcome for Team"
                Case 10 : sGroup = "Batting Order Position"
            End Select
        End If
        If r = iOpp Then sGroup = "Opponent"
        If r = iOpp - 1 + glTeamsDB.Count Then sGroup = "Ballpark"

        If glSplits(r).Data(iUsed) <= 0 Then Return ""
        If r < iOpp Then Return Split(sFixed, "*")(r)
        If r < iOpp - 1 + glTeamsDB.Count Then Return fGetNameT(glTeamSort(r - iOpp + 1), False)
        Return Trim(glParkDB(glSplits(r).Data(0)).PName(0))
    End Function

    ''' <summary>
    ''' A team page's table (sType 1 batting, 2 pitching, 3 fielding at glRep.FPos) of the players
    ''' that the caller's report selected for team sT and sorted, with the team's totals last.
    ''' Written to the open team page (glWebSR).
    ''' </summary>
    Public Sub Web_Split(ByVal sType As Integer, ByVal sT As Integer)
        Dim sTitle As String, sHead As String, sData As String
        Select Case sType
            Case 1
                sTitle = "BATTING" : sHead = BAT_HEAD : sData = BAT_DATA
            Case 2
                sTitle = "PITCHING" : sHead = PITCH_HEAD : sData = PITCH_DATA
            Case Else
                sTitle = "FIELDING - " & UCase(fGetFieldPos(glRep.FPos))
                sHead = FIELD_HEAD : sData = FIELD_DATA
                If glRep.FPos = 2 Then sHead = CATCH_HEAD : sData = CATCH_DATA
        End Select
        glWebSR.WriteLine("&nbsp;")
        glWebSR.WriteLine("<p " & fClassName("header_player") & ">" & sTitle & "</p>")
        WebSplitHead(glWebSR, "", sHead)
        For i As Integer = 1 To UBound(glSplitStatsSort)
            Dim iUID As Integer = glSplitStats(glSplitStatsSort(i)).Data(1)
            WebSplitLine(glWebSR, fWebPlayerName(iUID, sType), glSplitStats(glSplitStatsSort(i)).Data, sData, sType, False)
        Next
        WebSplitLine(glWebSR, Trim(glTeamsDB(sT).sName) & " Total", glSplitStats(0).Data, sData, sType, True)
        glWebSR.WriteLine("</tbody>")
        glWebSR.WriteLine("</table>")
    End Sub

    ''' <summary>
    ''' A statistics site page (HTML\year\statistics\sWebF_O) of the report glRep selected and
    ''' sorted: every player in sort order with his team and line (sType 1 batting, 2 pitching),
    ''' headed by the category (the sorted column) and the league glRep.TeamF. Blank folders mean
    ''' the season's statistics folder and its assets.
    ''' </summary>
    Public Sub WebSplitReport(ByVal sFileD As String, ByVal sAssetD As String, ByVal sWebF_O As String, ByVal sType As Integer)
        Dim sHead As String = BAT_HEAD, sData As String = BAT_DATA, sTitle As String
        Dim iLast As Integer

        If sType = 2 Then sHead = PITCH_HEAD : sData = PITCH_DATA

        ' The latest archived game dates the page, as on the leaders page.
        For iLast = glScheduleDB.Count - 1 To 1 Step -1
            If glScheduleDB(iLast).Archived = True Then Exit For
        Next iLast

        CheckHTML()
        If sFileD = "" Then sFileD = glUserPath & "HTML\" & Trim(glYear) & "\statistics\"
        If sAssetD = "" Then sAssetD = sFileD & "assets\"
        SaveAssets(sAssetD)

        OpenWebFile(glWebFS, sFileD & sWebF_O)
        glWebSR = New StreamWriter(glWebFS)
        LoadSplitTxt()

        Column_Header_Box("wrapper", "", glWebSR)
        Column_Header_Box("masthead1", "", glWebSR)
        Column_Header_Box("lefttitle_stats", "", glWebSR)
        sTitle = Trim(glYear) & " - "
        If sType = 2 Then sTitle &= "Pitching" Else sTitle &= "Batting"
        ' The category is the heading of the sorted column.
        Dim mHead() As String = Split(sHead, "*")
        For c As Integer = 1 To Len(sData) \ 3
            If Val(Mid(sData, 1 + (c - 1) * 3, 3)) = glRep.Sort Then sTitle &= " - " & mHead(c - 1)
        Next
        If glRep.TeamF > 0 Then sTitle &= ", " & Trim(glConfDB(glRep.TeamF).Name)
        glWebSR.Write("<p " & fClassName("title3") & ">" & sTitle & "</p>")
        Div_Footer_Box(glWebSR)

        Column_Header_Box("righttitle_stats", "", glWebSR)
        sTitle = fGetMonth(glScheduleDB(iLast).Month) & " " & Format(glScheduleDB(iLast).Day, "") & ", " & Format(glScheduleDB(iLast).Year, "")
        glWebSR.Write("<p " & fClassName("title4") & ">" & sTitle & "</p>")
        Div_Footer_Box(glWebSR)
        Div_Footer_Box(glWebSR)

        Column_Header_Box("line", "", glWebSR)
        glWebSR.Write("<img src="" assets/weekly-line2.jpg"">")
        Div_Footer_Box(glWebSR)

        Column_Header_Box("colwrapper", "", glWebSR)
        WebSplitHead(glWebSR, "Player", "Team*" & sHead)
        For i As Integer = 1 To UBound(glSplitStatsSort)
            Dim iUID As Integer = glSplitStats(glSplitStatsSort(i)).Data(1)
            WebSplitLine(glWebSR, Format(i) & ". " & fWebPlayerName(iUID, sType), glSplitStats(glSplitStatsSort(i)).Data, sData, sType, False, fGetTeamString(iUID, sType))
        Next
        WebSplitLine(glWebSR, "Total", glSplitStats(0).Data, sData, sType, True, "")
        glWebSR.Write("</tbody>")
        glWebSR.Write("</table>")
        Div_Footer_Box(glWebSR)
        Div_Footer_Box(glWebSR)

        WebClose()
    End Sub

    ''' <summary>The player's short name, linked to his page (batting for 1 and 3) when it exists.</summary>
    Private Function fWebPlayerName(ByVal iUID As Integer, ByVal sType As Integer) As String
        Dim sLink As String = fGetPlayerLink(iUID, sType)
        If sLink <> "" Then Return "<a href=""" & sLink & """>" & fGetPN(iUID) & "</a>"
        Return fGetPN(iUID)
    End Function

    ''' <summary>Opens a stats table and writes its heading row: sFirst, then one cell per heading.</summary>
    Private Sub WebSplitHead(SR As StreamWriter, sFirst As String, sHead As String)
        SR.WriteLine("<table " & fClassName("hot_new") & " width=" & ChrW(&H22) & "98%" & ChrW(&H22) & " border=" & ChrW(&H22) & "0" & ChrW(&H22) & " cellspacing=" & ChrW(&H22) & "0" & ChrW(&H22) & ">")
        SR.WriteLine("<thead>")
        SR.WriteLine("</thead>")
        SR.WriteLine("<tbody>")
        SR.WriteLine("<tr class=" & ChrW(&H22) & "boxhead" & ChrW(&H22) & ">")
        SR.WriteLine("<td " & fClassName("highl5") & "><strong>" & sFirst & "</strong></td>")
        For Each sCol As String In Split(sHead, "*")
            SR.WriteLine("<td " & fClassName("highr5") & "><strong>" & sCol & "</strong></td>")
        Next
        SR.WriteLine("</tr>")
    End Sub

    ''' <summary>A group heading across the whole table.</summary>
    Private Sub WebSplitGroup(SR As StreamWriter, sGroup As String, sHead As String)
        SR.WriteLine("<tr class=" & ChrW(&H22) & "boxhead" & ChrW(&H22) & ">")
        SR.WriteLine("<td " & fClassName("highl5") & fColSpan(UBound(Split(sHead, "*")) + 2) & "><strong>" & sGroup & "</strong></td>")
        SR.WriteLine("</tr>")
    End Sub

    ''' <summary>
    ''' One table row: the name, the team when sTeam is given, then the figures of the three-digit
    ''' Data numbers in sData, formatted as the player page formats them for sType.
    ''' </summary>
    Private Sub WebSplitLine(SR As StreamWriter, sName As String, Data() As Single, sData As String, sType As Integer, bTotal As Boolean, Optional sTeam As String = Nothing)
        Dim sB As String = "", sE As String = ""
        If bTotal Then sB = "<strong>" : sE = "</strong>"
        SR.WriteLine("<tr>")
        SR.WriteLine("<td " & fClassName("highl5") & ">" & sB & sName & sE & "</td>")
        If sTeam IsNot Nothing Then SR.WriteLine("<td " & fClassName("highr5") & ">" & sTeam & "</td>")
        For c As Integer = 1 To Len(sData) \ 3
            Dim n As Integer = Val(Mid(sData, 1 + (c - 1) * 3, 3))
            Dim VData As Single = Data(n)
            Dim sFormat As String = "##0"
            Select Case sType
                Case 1
                    If n = 15 Or n = 16 Or n = 17 Or n = 24 Then sFormat = ".000"
                Case 2
                    If n = 11 Then
                        ' Outs as innings.thirds: 20 outs give 6.2.
                        VData = Int(VData / 3) + (VData - Int(VData / 3) * 3) / 10
                        sFormat = "#0.0"
                    End If
                    If n = 22 Or n = 23 Then sFormat = "#0.00"
                Case Else
                    If n = 9 Then sFormat = ".000"
                    If n = 13 Then sFormat = "#0.00"
            End Select
            SR.WriteLine("<td " & fClassName("highr5") & ">" & sB & Format(VData, sFormat) & sE & "</td>")
        Next
        SR.WriteLine("</tr>")
    End Sub

End Module
