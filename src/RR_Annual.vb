''' <summary>
''' Builds the season-end awards web page by streaming HTML through the shared writer glWebSR, so
''' the order of calls in CreateAnnual is the order of the page. CreateAnnual sets the module paths
''' and opens the output file. It copies the weekly template in through LoadAnnual, whose lines
''' ParseAnnual rewrites, and then writes three columns: per-conference leader tables, award
''' winners, and either the playoff champion or the division winners. The leader tables reuse the
''' globals glRep, glSplitStats and glSplitStatsSort for each table. ShowAwardWinner and
''' ShowDivWinner copy images into mAssetD, so they depend on CreateAnnual having set it first.
''' </summary>
Module RR_Annual

#Region "Global Variables"

    Dim mWebF As String
    ''' <summary>
    ''' Asset folder set by CreateAnnual; the image-copy routines build both their copy target and
    ''' their existence check from it.
    ''' </summary>
    Dim mAssetD As String
    Dim mFileD As String

    Dim mWeek As Integer

#End Region

    Public Sub CreateAnnual()
        'Purpose:   Create annual awards page for web

        glRep = New c_Rep
        CheckHTML()
        ' Output goes under a per-season folder, so each year's reports are kept apart.
        mFileD = glUserPath & "HTML\" & Trim$(glYear) & "\reports\"
        mAssetD = glUserPath & "HTML\" & Trim$(glYear) & "\reports\assets\"
        SaveAssets(mAssetD)
        mWebF = mFileD & "rr-awards.html"

        ' The writer must be open before LoadAnnual, because every later step writes through
        ' glWebSR.
        WebOpen(mWebF)

        LoadAnnual()

        ' Opens the column wrapper; the Div_Footer after the last column is its matching close.
        glWebSR.Write("<div id=""colwrapper"">")

        Column_Header("sidebar", "The Triple Crown")
        ' Conferences are read from index 1, so entry 0 of glConfDB is never given a table set;
        ' each conference gets a name box and then six leader tables.
        For lC = 1 To glConfDB.Count - 1
            ' The name box is closed straight away, so it serves only as a heading above the six
            ' tables.
            Box_Header(Trim(glConfDB(lC).Name))
            Div_Footer()

            Box_Header("Batting Avg")
            ShowTripleCrownB(1, lC)
            Div_Footer()

            Box_Header("Home Runs")
            ShowTripleCrownB(2, lC)
            Div_Footer()

            Box_Header("Runs Batted In")
            ShowTripleCrownB(3, lC)
            Div_Footer()

            Box_Header("Earned Run Average")
            ShowTripleCrownP(1, lC)
            Div_Footer()

            Box_Header("Strikeouts")
            ShowTripleCrownP(2, lC)
            Div_Footer()

            Box_Header("Wins")
            ShowTripleCrownP(3, lC)
            Div_Footer()

        Next lC
        ' Closes the sidebar column that Column_Header opened before the loop.
        Div_Footer()


        Column_Header("maincontent", "Awards")
        ShowAwardsWeb()
        Div_Footer()

        ' Only one of the two right-hand columns is written: the playoff winner when playoffs are
        ' on, otherwise each conference's division leaders.
        If glMiscDB.Playoff = True Then
            Column_Header("sidebar", "Champion")
            ShowPlayoffChamp()
            Div_Footer()
        Else
            Column_Header("sidebar", "Pennant Winners")
            ShowDivChamps()
            Div_Footer()
        End If

        Div_Footer()

        WebClose()

    End Sub

    ''' <summary>
    ''' Each template line is passed ByRef to ParseAnnual before it is written, so tag replacements
    ''' reach the output. If the file is absent it is created empty and nothing is written.
    ''' </summary>
    Public Sub LoadAnnual()
        'Purpose:   loads web-weekly file into web publication so it can be added to.   Each column is tagged in this file.
        'Called by: CreateAnnual()

        'read from these files
        Dim dStream As New System.IO.FileStream(glPath & "data\web\web-weekly.txt", IO.FileMode.OpenOrCreate, IO.FileAccess.Read)
        Dim srInput As New System.IO.StreamReader(dStream)

        Dim dText As String

        Do While srInput.EndOfStream <> True
            dText = srInput.ReadLine
            ParseAnnual(dText)
            ' Write adds no line break, so the template lines are joined together in the output.
            glWebSR.Write(dText)
        Loop

        srInput.Close()
        dStream.Close()
        srInput = Nothing
        dStream = Nothing

    End Sub

    ''' <summary>
    ''' Runs once per template line, so the date and price are worked out again for every line. Both
    ''' come from the last schedule entry, at index Count - 1.
    ''' </summary>
    Public Sub ParseAnnual(ByRef sText As String)
        'Purpose:   Replaces the issue, date and cost tags in a line of the template.
        'Called by: LoadAnnual()

        Dim sDate As String
        Dim sCost As String
        sDate = fGetMonth(glScheduleDB(glScheduleDB.Count - 1).Month) & " " & Format(glScheduleDB(glScheduleDB.Count - 1).Day) & ", " & Format(glScheduleDB(glScheduleDB.Count - 1).Year)

        ' The cover price steps by decade of that year, e.g. 1955 gives 5 cents, 1975 gives 20
        ' cents, any year up to 1920 gives 1 cent and anything after 2000 gives $1; &#162; is the
        ' HTML cent sign.
        With glScheduleDB(glScheduleDB.Count - 1)
            If .Year <= 1920 Then
                sCost = "1&#162;"
            ElseIf .Year >= 1921 And .Year <= 1930 Then
                sCost = "2&#162;"
            ElseIf .Year >= 1931 And .Year <= 1940 Then
                sCost = "3&#162;"
            ElseIf .Year >= 1941 And .Year <= 1950 Then
                sCost = "4&#162;"
            ElseIf .Year >= 1951 And .Year <= 1960 Then
                sCost = "5&#162;"
            ElseIf .Year >= 1961 And .Year <= 1970 Then
                sCost = "10&#162;"
            ElseIf .Year >= 1971 And .Year <= 1980 Then
                sCost = "20&#162;"
            ElseIf .Year >= 1981 And .Year <= 1990 Then
                sCost = "25&#162;"
            ElseIf .Year >= 1991 And .Year <= 2000 Then
                sCost = "50&#162;"
            Else
                sCost = "$1"
            End If
        End With

        If InStr(sText, "#ISSUE#") > 0 Then sText = Replace(sText, "#ISSUE#", "Awards Issue")
        If InStr(sText, "#DATE#") > 0 Then sText = Replace(sText, "#DATE#", sDate)
        If InStr(sText, "#COST#") > 0 Then sText = Replace(sText, "#COST#", sCost)
        ' Swaps the weekly subtitle for a yearly one, so the weekly template can serve this issue
        ' too.
        If InStr(sText, "Covering this Week in Replay Baseball") > 0 Then _
            sText = Replace(sText, "Covering this Week in Replay Baseball", "Reviewing the Year in Replay Baseball")

    End Sub

    ''' <summary>
    ''' Writes the top three batters of conference sConf for one category: 1 gives Data column 15, 2
    ''' gives 9 and 3 gives 10.
    ''' </summary>
    Public Sub ShowTripleCrownB(ByVal sWhich As Integer, ByVal sConf As Integer)

        Dim lC As Integer, CutGames As Integer
        Dim sValue() As Integer = New Integer(3) {}
        Dim PName As String
        Dim avgG As Integer

        ' avgG is the mean games per team, worked out as (W+L+T) summed over teams 1 to Count-1,
        ' divided by that team count. For example, 10 teams with 1540 decisions give 154. The
        ' standings are indexed the same way as the teams.
        avgG = 0
        For lC = 1 To glTeamsDB.Count - 1
            avgG += glStandingsDB(lC).W
            avgG += glStandingsDB(lC).l
            avgG += glStandingsDB(lC).t
        Next
        ' CInt rounds half to even, so 1545 / 10 = 154.5 becomes 154.
        avgG = CInt(avgG / (glTeamsDB.Count - 1))

        ' A fresh c_Rep resets the report settings before the conference filter and sort column
        ' are set.
        glRep = New c_Rep
        glRep.TeamF = sConf
        GetBatStats()

        Select Case sWhich
            Case 1
                glRep.Sort = 15
            Case 2
                glRep.Sort = 9
            Case 3
                glRep.Sort = 10
        End Select

        SortBatStats(avgG, False)

        glWebSR.Write("<table " & fClassName("hot") & " width=""100%"" border=""0"" cellspacing=""0"">")
        glWebSR.Write("<thead>")
        glWebSR.Write("</thead>")
        glWebSR.Write("<tbody>")

        ' Shows at most three rows, or fewer when the sorted list holds fewer players; entries are
        ' read from index 1.
        CutGames = 3
        If UBound(glSplitStatsSort) < 3 Then CutGames = UBound(glSplitStatsSort)

        For lC = 1 To CutGames
            glWebSR.Write("<tr>")
            ' A value equal to the row above is shown as "=." instead of a rank. For example, two
            ' players tied at 40 home runs in rows 2 and 3 show "2." and "=.".
            If lC > 1 Then
                If glSplitStats(glSplitStatsSort(lC)).Data(glRep.Sort) = _
                            glSplitStats(glSplitStatsSort(lC - 1)).Data(glRep.Sort) Then
                    glWebSR.Write("<td " & fClassName("hotl") & ">=.</td>")
                Else
                    glWebSR.Write("<td " & fClassName("hotl") & ">" & Format(lC) & ".</td>")
                End If
            Else
                glWebSR.Write("<td " & fClassName("hotl") & ">" & Format(lC) & ".</td>")
            End If

            ' Data(1) holds the player's index into glUIDDB, used here for the full name.
            PName = Trim$(glUIDDB(CInt(glSplitStats(glSplitStatsSort(lC)).Data(1))).cName) & " " & Trim$(glUIDDB(CInt(glSplitStats(glSplitStatsSort(lC)).Data(1))).sName)
            glWebSR.Write("<td " & fClassName("hotc") & ">" & PName & "</td>")
            ' Column 15 is printed to three decimals with no leading zero, e.g. 0.3456 shows as
            ' ".346".
            If glRep.Sort = 15 Then
                glWebSR.Write("<td " & fClassName("hotr") & ">" & Format(glSplitStats(glSplitStatsSort(lC)).Data(glRep.Sort), "#.000") & "</td>")
            Else
                glWebSR.Write("<td " & fClassName("hotr") & ">" & Format(glSplitStats(glSplitStatsSort(lC)).Data(glRep.Sort)) & "</td>")
            End If
            glWebSR.Write("</tr>")
        Next lC

        glWebSR.Write("</tbody>")
        glWebSR.Write("</table>")

    End Sub

    ''' <summary>
    ''' Same layout as ShowTripleCrownB but for pitchers: sWhich 1, 2 and 3 pick Data columns 22, 18
    ''' and 3, after GetPitchStats and SortPitchStats.
    ''' </summary>
    Public Sub ShowTripleCrownP(ByVal sWhich As Integer, ByVal sConf As Integer)

        Dim lC As Integer, CutGames As Integer
        Dim PName As String
        Dim sValue() As Integer = New Integer(3) {}
        Dim avgG As Integer

        avgG = 0
        For lC = 1 To glTeamsDB.Count - 1
            avgG += glStandingsDB(lC).W
            avgG += glStandingsDB(lC).l
            avgG += glStandingsDB(lC).t
        Next
        avgG = CInt(avgG / (glTeamsDB.Count - 1))

        'get stats
        glRep = New c_Rep
        glRep.TeamF = sConf
        GetPitchStats()

        Select Case sWhich
            Case 1
                glRep.Sort = 22
            Case 2
                glRep.Sort = 18
            Case 3
                glRep.Sort = 3
        End Select

        SortPitchStats(avgG, False)

        glWebSR.Write("<table " & fClassName("hot") & " width=""100%"" border=""0"" cellspacing=""0"">")
        glWebSR.Write("<thead>")
        glWebSR.Write("</thead>")
        glWebSR.Write("<tbody>")

        CutGames = 3
        If UBound(glSplitStatsSort) < 3 Then CutGames = UBound(glSplitStatsSort)

        For lC = 1 To CutGames
            glWebSR.Write("<tr>")
            If lC > 1 Then
                If glSplitStats(glSplitStatsSort(lC)).Data(glRep.Sort) = _
                            glSplitStats(glSplitStatsSort(lC - 1)).Data(glRep.Sort) Then
                    glWebSR.Write("<td " & fClassName("hotl") & ">=.</td>")
                Else
                    glWebSR.Write("<td " & fClassName("hotl") & ">" & Format(lC) & ".</td>")
                End If
            Else
                glWebSR.Write("<td " & fClassName("hotl") & ">" & Format(lC) & ".</td>")
            End If

            PName = Trim$(glUIDDB(CInt(glSplitStats(glSplitStatsSort(lC)).Data(1))).cName) & " " & Trim$(glUIDDB(CInt(glSplitStats(glSplitStatsSort(lC)).Data(1))).sName)
            glWebSR.Write("<td " & fClassName("hotc") & ">" & PName & "</td>")
            ' Column 22 is printed to two decimals, e.g. 3.456 shows as "3.46" and 0.5 as ".50".
            If glRep.Sort = 22 Then
                glWebSR.Write("<td " & fClassName("hotr") & ">" & Format(glSplitStats(glSplitStatsSort(lC)).Data(glRep.Sort), "##.00") & "</td>")
            Else
                glWebSR.Write("<td " & fClassName("hotr") & ">" & Format(glSplitStats(glSplitStatsSort(lC)).Data(glRep.Sort)) & "</td>")
            End If
            glWebSR.Write("</tr>")
        Next lC

        glWebSR.Write("</tbody>")
        glWebSR.Write("</table>")

    End Sub

    Public Sub ShowAwardsWeb()

        Dim lC As Integer, tC As Integer
        Dim dName As String

        ' SetAwards fills glAwards before it is read. Entry 0 holds the league-wide winners and
        ' entries 1 onward hold each conference's winners.
        SetAwards(False)

        ' A league-wide award is written once above the conference loop; a per-league award is
        ' written inside the loop for each conference instead.
        If glSeasonOptions.MVP_By_League = False Then _
                    ShowAwardWinner(glAwards(0).MVP, Trim(glSeasonOptions.MVP_Name))

        If glSeasonOptions.CY_By_League = False Then _
                    ShowAwardWinner(glAwards(0).CyYoung, Trim(glSeasonOptions.CY_Name))

        For lC = 1 To glConfDB.Count - 1
            If glConfDB.Count - 1 > 0 Then
                Box_Header(Trim(glConfDB(lC).Name))
                Div_Footer()
            End If

            If glSeasonOptions.MVP_By_League = True Then _
                        ShowAwardWinner(glAwards(lC).MVP, Trim(glSeasonOptions.MVP_Name))

            If glSeasonOptions.CY_By_League = True Then _
                        ShowAwardWinner(glAwards(lC).CyYoung, Trim(glSeasonOptions.CY_Name))

            glWebSR.Write("<div class=""boxout"">")
            glWebSR.Write("<h1>Gold Glove Winners</h1>")
            glWebSR.Write("<table " & fClassName("hotGG") & " cellspacing=""0"">")


            glWebSR.Write("<thead>")
            glWebSR.Write("</thead>")
            glWebSR.Write("<tbody>")

            ' Positions 1 to 9 are checked; a zero entry means no winner for that position, and
            ' its row is left out.
            For tC = 1 To 9
                If glAwards(lC).GG(tC) > 0 Then
                    glWebSR.Write("<tr>")
                    glWebSR.Write("<td " & fClassName("hotl") & ">" & fGetFieldPosShort(tC, True) & "</td>")
                    dName = Trim$(glUIDDB(glAwards(lC).GG(tC)).cName) & " " & Trim$(glUIDDB(glAwards(lC).GG(tC)).sName)
                    glWebSR.Write("<td " & fClassName("hotc") & ">" & dName & "</td>")
                    glWebSR.Write("</tr>")
                End If
            Next tC

            glWebSR.Write("</tbody>")
            glWebSR.Write("</table>")

            Div_Footer()
        Next lC

    End Sub

    Public Sub ShowAwardWinner(ByVal sP As Integer, ByVal sAward As String)

        Dim PNameS As String, sT As Integer, FileN As String
        Dim PicS As String, AssetS As String

        ' The award is treated as pitching only when its name matches the CY name. The player's
        ' team comes from the six pitching or batting team slots, and the last nonzero slot wins,
        ' e.g. slots 4,0,7,0,0,0 give team 7.
        If sAward = Trim$(glSeasonOptions.CY_Name) Then

            For lC = 0 To 5
                If glUIDDB(sP).TeamPT(lC) > 0 Then sT = glUIDDB(sP).TeamPT(lC)
            Next lC
        Else
            For lC = 0 To 5
                If glUIDDB(sP).TeamBT(lC) > 0 Then sT = glUIDDB(sP).TeamBT(lC)
            Next lC
        End If

        'player or team picture
        PicS = ""
        ' PicS starts empty and is later used as a subfolder prefix in the copy source path.
        FileN = fFindWebPPic_NOTeam(sP, sT, PicS)

        ' The asset name is lowercased, with spaces and underscores made hyphens, e.g. "Big_Photo
        ' 2.PNG" becomes "big-photo-2.png"; the img tag uses this same name.
        AssetS = LCase(FileN)
        AssetS = Replace(AssetS, " ", "-")
        AssetS = Replace(AssetS, "_", "-")


        PNameS = Trim$(glUIDDB(sP).cName) & " " & Trim$(glUIDDB(sP).sName)

        'copy photo to assets - if asset does not already exist
        If FileN = "player.png" Then
            ' Dir returns an empty string when the file is absent, so each asset is copied only
            ' once and an existing copy is never replaced.
            If Dir(mAssetD & AssetS) = "" Then FileCopy(glPath & "Pictures\" & FileN, mAssetD & AssetS)
        Else
            If Dir(mAssetD & AssetS) = "" Then FileCopy(glUserPath & "Pictures\players\" & PicS & FileN, mAssetD & AssetS)
        End If

        Box_Header("")

        glWebSR.Write("<h1>" & sAward & "</h1>")

        glWebSR.Write("<div class=""pogphoto"">")
        glWebSR.Write("<img src=""assets/" & AssetS & """height= ""120"" width=""90"" />")
        Div_Footer()

        glWebSR.Write("<h1>" & PNameS & "</h1>")

        Div_Footer()

    End Sub

    Public Sub ShowDivChamps()

        Dim lC As Integer
        ' DivFin counts divisions per conference and is indexed by conference number.
        Dim DivFin() As Integer = New Integer(glConfDB.Count - 1) {}
        Dim CFin As Integer, DFin As Integer


        For lC = 1 To glDivDB.Count - 1
            DivFin(glDivDB(lC).Conf) += 1
        Next lC

        For lC = 1 To glConfDB.Count - 1
            Box_Header(Trim(glConfDB(lC).Name))
            Div_Footer()

            ' A conference with exactly one division gets a single "Champions" box. Otherwise each
            ' of its divisions is shown under the division's own name.
            If DivFin(lC) = 1 Then

                Box_Header("Champions")
                For DFin = 1 To glDivDB.Count - 1
                    If glDivDB(DFin).Conf = lC Then
                        CFin = fFindChamps(DFin)
                        ' Only the first division of the conference is used in the one-division
                        ' case.
                        Exit For
                    End If
                Next DFin
                ShowDivWinner(CFin, "")
                Div_Footer()
            Else

                For DFin = 1 To glDivDB.Count - 1
                    If glDivDB(DFin).Conf = lC Then
                        CFin = fFindChamps(DFin)
                        ShowDivWinner(CFin, Trim(glDivDB(DFin).Name))
                    End If
                Next DFin
            End If
        Next lC

    End Sub

    ''' <summary>
    ''' Returns the first team, in team order, that leads its standings and belongs to division
    ''' sDiv. When no team matches, Nothing converts to 0 for the Integer result.
    ''' </summary>
    Public Function fFindChamps(ByVal sDiv As Integer) As Integer

        For lC = 1 To glTeamsDB.Count - 1
            If glStandingsDB(lC).DivPos = 1 Then
                If glTeamsDB(lC).Div = sDiv Then
                    Return lC
                End If
            End If
        Next lC

        Return Nothing

    End Function

    Public Sub ShowDivWinner(ByVal sTM As Integer, ByVal sDiv As String)

        Dim LogoS As String, TNameS As String
        Dim AssetS As String

        ' The logo file name is normalised the same way as player photos, so the copied asset and
        ' the img tag agree.
        LogoS = fGetTeamLogo(sTM, "")
        AssetS = LCase(LogoS)
        AssetS = Replace(AssetS, " ", "-")
        AssetS = Replace(AssetS, "_", "-")

        TNameS = Trim$(glTeamsDB(sTM).Name)

        Box_Header("")
        glWebSR.Write("<h1>" & sDiv & "</h1>")
        ' Copies the logo from the user's logos folder only when it is not already in the asset
        ' folder.
        If Dir(mAssetD & AssetS) = "" Then FileCopy(glUserPath & "Pictures\logos\" & LogoS, mAssetD & AssetS)

        glWebSR.Write("<div class=""pogphoto"">")

        glWebSR.Write("<img src=""assets/" & AssetS & """height= ""60"" width=""60"" />")
        Div_Footer()

        glWebSR.Write("<h1>" & TNameS & "</h1>")

        Div_Footer()

    End Sub

    Public Sub ShowPlayoffChamp()

        Dim OGame As Integer

        ' GetPlayoffGames fills glData.PlayoffGames before row 31 is read.
        GetPlayoffGames()

        ' When column 4 exceeds column 5 the team in column 2 is shown; otherwise, ties included,
        ' the team in column 3 is shown.
        If glData.PlayoffGames(31, 4) > glData.PlayoffGames(31, 5) Then
            OGame = glData.PlayoffGames(31, 2)
        Else
            OGame = glData.PlayoffGames(31, 3)
        End If

        ' The heading is the name of playoff round 5.
        Box_Header(Trim(glPlayoff.Round(5)))
        Div_Footer()
        Box_Header("Winners")
        ShowDivWinner(OGame, "")
        Div_Footer()

    End Sub

End Module
