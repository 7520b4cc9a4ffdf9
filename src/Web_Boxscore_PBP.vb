''' <summary>
''' Writes a play-by-play HTML page for the current game, glGA(glData.RTSGame), to sit beside that
''' game's boxscore page. WebBoxscore_PBP opens the output file and writes the masthead with both
''' logos, the date, the park and the links, then calls WebPBP to walk the game's play list and
''' write one block of tables per half-inning. WebPBP hands the half-inning heading to
''' HTMLInningsHeader and substitution lines to ShowPBPSub. All three write through the module-level
''' writer mWebSR, so they work only while WebBoxscore_PBP has it open. Running counts of runs, hits
''' and errors, the score and the current pitchers live in module fields that WebPBP resets at its
''' start.
''' </summary>
Module Web_Boxscore_PBP
    ''' <summary>
    ''' The stream and writer are module fields so every routine here writes to the same page
    ''' without passing the writer around. WebBoxscore_PBP sets them and clears them again in its
    ''' Finally block.
    ''' </summary>
    Dim mWebFS As System.IO.FileStream
    Dim mWebSR As System.IO.StreamWriter
    Dim mLine As Integer
    Dim mLOB As Integer
    ''' <summary>
    ''' Hits, errors and runs for the half-inning being written. They are reset when the batting
    ''' team changes and printed in the summary row that closes each half.
    ''' </summary>
    Dim mHits As Integer
    Dim mErrors As Integer
    Dim mRuns As Integer
    ''' <summary>
    ''' Running game score, indexed like Team(). The inning heading reads it before that half's
    ''' plays are added, so the heading shows the score at the start of the half.
    ''' </summary>
    Dim mScore(1) As Integer
    ''' <summary>
    ''' Last pitcher slot seen for each fielding team, indexed like Team(). A value of 0 means none
    ''' seen yet, so each side's first pitcher is stored without printing a change line.
    ''' </summary>
    Dim mPitcher(1) As Integer

    ''' <summary>
    ''' An empty argument selects the default: folders under the user HTML path for glYear, and a
    ''' base name from fGetHTMLBoxScoreName(0). The page is written to sFileD &amp; sWebF_O &amp;
    ''' "_pbp.html", so a base name "g12" produces "g12_pbp.html", and the Boxscore link further
    ''' down points to "g12.html".
    ''' </summary>
    Public Sub WebBoxscore_PBP(Optional sFileD As String = "", Optional sAssetD As String = "", Optional sWebF_O As String = "")
        CheckHTML()

        If sFileD = "" Then sFileD = glUserPath & "HTML\" & Trim(glYear) & "\boxscores\"
        If sAssetD = "" Then sAssetD = glUserPath & "HTML\" & Trim(glYear) & "\boxscores\assets\"
        RR_Weekly.SaveAssets(sAssetD)

        If sWebF_O = "" Then sWebF_O = fGetHTMLBoxScoreName(0)

        Dim sText1 As String
        Dim sText2 As String
        Dim sText3 As String
        Dim sDWebF As String = sFileD & sWebF_O & "_pbp.html"

        OpenWebFile(mWebFS, sDWebF)
        ' The writer is created before Try, so Finally always has both objects to close. An
        ' exception inside OpenWebFile itself never reaches the Finally block.
        mWebSR = New System.IO.StreamWriter(mWebFS)
        Try

        LoadBoxTxt(mWebSR)

        Column_Header_Box("wrapper", "", mWebSR)

        Column_Header_Box("masthead", "", mWebSR)

        'TEAM A LOGO
        Column_Header_Box("leftlogo-box", "", mWebSR)
        ' The logo name is normalized for the web copy: it is lowercased and spaces and
        ' underscores become hyphens, so "Bay Hawks_Main.png" becomes "bay-hawks-main.png". The
        ' original name is still used as the copy source in Pictures\logos.
        sText1 = fGetTeamLogo(glGA(glData.RTSGame).Team(0).id, "")
        sText2 = LCase(sText1)
        sText2 = Replace(sText2, " ", "-")
        sText2 = Replace(sText2, "_", "-")
        ' The logo is copied only when no file with the normalized name exists yet. An asset left
        ' by an earlier game is reused and never overwritten.
        If Dir(sAssetD & sText2, FileAttribute.Normal) = "" Then
            FileCopy(glUserPath & "Pictures\logos\" & sText1, sAssetD & sText2)
        End If
        'logos no change based on league type, use whatever is in folder
        mWebSR.Write("<img  src=" & Chr(34) & "assets/" & sText2 & Chr(34) & "style=" & Chr(34) & "  height: 60px; width: 60px;" & Chr(34) & "  />")
        Div_Footer_Box(mWebSR)


        Column_Header_Box("maintitle-box", "", mWebSR)
        sText3 = Trim(glTeamsDB(glGA(glData.RTSGame).Team(0).id).Name)
        ' The joiner before the second team's name is " v " for a neutral-site game and " at "
        ' otherwise, which treats Team(1) as the host.
        If glScheduleDB(glGA(glData.RTSGame).id).Neutral Then
            sText3 = sText3 & " v "
        Else
            sText3 = sText3 & " at "
        End If
        sText3 = sText3 & Trim(glTeamsDB(glGA(glData.RTSGame).Team(1).id).Name)
        Web_Boxscore.Box_LineScore(mWebSR)
        Div_Footer_Box(mWebSR)

        'TEAM B LOGO
        Column_Header_Box("rightlogo-box", "", mWebSR)
        ' Team(1)'s logo follows the same normalize-and-copy-once rule as Team(0)'s.
        sText1 = fGetTeamLogo(glGA(glData.RTSGame).Team(1).id, "")
        sText2 = LCase(sText1)
        sText2 = Replace(sText2, " ", "-")
        sText2 = Replace(sText2, "_", "-")
        If Dir(sAssetD & sText2, FileAttribute.Normal) = "" Then
            FileCopy(glUserPath & "Pictures\logos\" & sText1, sAssetD & sText2)
        End If
        'logos no change based on league type, use whatever is in folder
        mWebSR.Write("<img  src=" & Chr(34) & "assets/" & sText2 & Chr(34) & "style=" & Chr(34) & "  height: 60px; width: 60px;" & Chr(34) & "  />")
        Div_Footer_Box(mWebSR)

        ' Each Column_Header_Box call has a matching Div_Footer_Box call later on. This one closes
        ' masthead after its three inner boxes, so any box added here needs its own closer in the
        ' same nesting order.
        Div_Footer_Box(mWebSR) 'end masthead

        Column_Header_Box("masthead1", "", mWebSR)

        Column_Header_Box("lefttitle", "", mWebSR)
        ' The date is built from the month name returned by fGetMonth, then the day and the year
        ' as plain unpadded numbers. For example, day 5 gives "<month name> 5, <year>".
        sText3 = fGetMonth(glScheduleDB(glGA(glData.RTSGame).id).Month) & " " & Format(glScheduleDB(glGA(glData.RTSGame).id).Day, "") & ", " & Format(glScheduleDB(glGA(glData.RTSGame).id).Year, "")

        mWebSR.Write("<p " & fClassName("title1") & ">" & sText3 & "</p>")
        Div_Footer_Box(mWebSR)

        Column_Header_Box("middletitle", "", mWebSR)
        sText3 = ""
        ' A positive GamePark on the schedule entry overrides the default. Zero falls back to the
        ' home park of Team(1).
        If glScheduleDB(glGA(glData.RTSGame).id).GamePark > 0 Then
            sText3 = "at " & Trim(glParkDB(glScheduleDB(glGA(glData.RTSGame).id).GamePark).PName(0))
        Else
            sText3 = "at " & Trim(glParkDB(glTeamsDB(glGA(glData.RTSGame).Team(1).id).Park).PName(0))
        End If
        mWebSR.Write("<p " & fClassName("title") & ">" & sText3 & "</p>")
        Div_Footer_Box(mWebSR)

        Column_Header_Box("righttitle-box", "", mWebSR)
        ' The Series Stats link is written only when glSeriesB's second dimension has an upper
        ' bound above 0.
        If UBound(glSeriesB, 2) > 0 Then
            mWebSR.Write("<a href=" & Chr(34) & fGetHTMLBoxScoreName_S() & ".html" & Chr(34) & ">Series Stats</a>")
        End If
        Div_Footer_Box(mWebSR)

        Column_Header_Box("righttitle1-box", "", mWebSR)
        ' Links back to the main boxscore page, which uses the same base name with no "_pbp"
        ' suffix.
        mWebSR.Write("<a href=" & Chr(34) & sWebF_O & ".html" & Chr(34) & ">Boxscore</a>")

        Div_Footer_Box(mWebSR)
        ' Closes masthead1, after righttitle1-box was closed on the line above.
        Div_Footer_Box(mWebSR)

        Column_Header_Box("line", "", mWebSR)
        mWebSR.Write("<img src=" & Chr(34) & " assets/weekly-line2.jpg" & Chr(34) & ">")
        Div_Footer_Box(mWebSR)

        Column_Header_Box("colwrapper", "", mWebSR)

        ' All play-by-play tables are written inside colwrapper.
        WebPBP()

        ' Closes colwrapper and then wrapper. Web_Close_PBP then appends the remaining closing
        ' tags.
        Div_Footer_Box(mWebSR)
        Div_Footer_Box(mWebSR)
        Web_Close_PBP(mWebSR)

        Finally
        ' The writer is closed before its underlying stream. Both fields are then cleared so a
        ' later call cannot pick up a stale writer.
        mWebSR.Close()
        mWebFS.Close()
        mWebSR = Nothing
        mWebFS = Nothing
        End Try

    End Sub
    ''' <summary>
    ''' Appends a closing div, a spacer and the body and html end tags. The writer comes in as a
    ''' parameter rather than from mWebSR.
    ''' </summary>
    Public Sub Web_Close_PBP(SR As System.IO.StreamWriter)
        SR.Write("</div>")
        SR.Write("&nbsp;")
        SR.Write("</body>")
        SR.Write("</html>")
    End Sub
    ''' <summary>
    ''' Walks the plays from index 1 to Count - 1, so index 0 is not written. For each play, in
    ''' order: on a change of batting team it closes the previous half with a summary and writes a
    ''' new heading; it prints any pitching change; it prints substitutions; it writes the play row;
    ''' it lists any ejections. After the loop it writes the Game Called note and the last half's
    ''' summary.
    ''' </summary>
    Public Sub WebPBP()
        Dim sThisPBP As Integer
        Dim w2 As String
        Dim sBatteryN As Integer, sPitcherN As Integer
        Dim tstring As String
        Dim myBat As Integer
        mScore(0) = 0
        mScore(1) = 0
        ' Starting at 1 means a first play batted by team 0 counts as a change of batting team and
        ' gets an inning heading.
        Dim myBatTeam As Integer = 1

        mPitcher(0) = 0
        mPitcher(1) = 0

        For sThisPBP = 1 To glGA(glData.RTSGame).PBP.Count - 1
            With glGA(glData.RTSGame).PBP(sThisPBP)
                If .BatTeam <> myBatTeam Then
                    ' The first play has no earlier half to summarize. On every later change, the
                    ' summary uses the counters for the half just ended, before they are reset
                    ' below.
                    If sThisPBP <> 1 Then
                        tstring = ""
                        If mRuns = 1 Then
                            tstring = Format(mRuns, "") & " run, "
                        Else
                            tstring = Format(mRuns, "") & " runs, "
                        End If
                        If mHits = 1 Then
                            tstring = tstring & Format(mHits, "") & " hit, "
                        Else
                            tstring = tstring & Format(mHits, "") & " hits, "
                        End If
                        If mErrors = 1 Then
                            tstring = tstring & Format(mErrors, "") & " error, "
                        Else
                            tstring = tstring & Format(mErrors, "") & " errors, "
                        End If
                        ' LOB is read from the previous play, the last one of the finished half,
                        ' because the current play already belongs to the new half. With 1 run, 2
                        ' hits, 0 errors and LOB 1, the text is "1 run, 2 hits, 0 errors, 1 LOB. "
                        ' followed by each team name and score.
                        tstring = tstring & Format(glGA(glData.RTSGame).PBP(sThisPBP - 1).LOB, "") & " LOB. "
                        tstring = tstring & fGetNameT(glGA(glData.RTSGame).Team(0).id, False) & " " & Format(mScore(0), "") & ", " & fGetNameT(glGA(glData.RTSGame).Team(1).id, False) & " " & Format(mScore(1), "")

                        ' Closes the play table left open by HTMLInningsHeader. The summary then
                        ' goes in its own table, which is also closed here before the next heading
                        ' opens new ones.
                        mWebSR.Write("</tbody>") 'tbody
                        mWebSR.Write("</table>")
                        mWebSR.Write("<table " & fClassName("hot") & " width=" & Chr(34) & "100%" & Chr(34) & " border=" & Chr(34) & "0" & Chr(34) & " cellspacing=" & Chr(34) & "0" & Chr(34) & ">")
                        mWebSR.Write("<thead>")
                        mWebSR.Write("</thead>")
                        mWebSR.Write("<tbody>")

                        mWebSR.Write("<tr class=" & Chr(34) & "boxhead" & Chr(34) & ">")
                        mWebSR.Write("<td class=" & Chr(34) & "hotl-pbp" & Chr(34) & "></TD>") ' Empty hidden Cell
                        mWebSR.Write("<td class=" & Chr(34) & "hotl-pbp" & Chr(34) & "></TD>") ' Empty hidden Cell
                        mWebSR.Write("<td class=" & Chr(34) & "hotpbp" & Chr(34) & fColSpan(2) & ">" & tstring & "</TD>")
                        mWebSR.Write("</tr>")

                        mWebSR.Write("</tbody>") 'tbody
                        mWebSR.Write("</table>")

                        mWebSR.Write("&nbsp;")
                    End If

                    myBatTeam = .BatTeam

                    ' The heading is written before the counters reset and reads mScore, which by
                    ' now holds every run through the previous half.
                    HTMLInningsHeader(sThisPBP)
                    mRuns = 0
                    mLOB = 0
                    mHits = 0
                    mErrors = 0
                End If

                ' The fielding team is 1 - BatTeam. A change is detected by comparing this play's
                ' pitcher with the one last stored for that team.
                If mPitcher(1 - .BatTeam) <> .Pitcher Then
                    If mPitcher(1 - .BatTeam) > 0 Then
                        ' The name is looked up through a chain: PitchStats(slot).id gives a
                        ' roster position, PitchRosterID maps that to a glPitchersDB index, and
                        ' cName and sName are joined with a space. The new pitcher is named first,
                        ' then the one stored in mPitcher.
                        sPitcherN = glGA(glData.RTSGame).Team(1 - .BatTeam).PitchStats(.Pitcher).id
                        tstring = Trim(glPitchersDB(glGA(glData.RTSGame).Team(1 - .BatTeam).PitchRosterID(sPitcherN)).cName) & " " & Trim(glPitchersDB(glGA(glData.RTSGame).Team(1 - .BatTeam).PitchRosterID(sPitcherN)).sName)
                        sPitcherN = glGA(glData.RTSGame).Team(1 - .BatTeam).PitchStats(mPitcher(1 - .BatTeam)).id
                        tstring = tstring & " replaces " & Trim(glPitchersDB(glGA(glData.RTSGame).Team(1 - .BatTeam).PitchRosterID(sPitcherN)).cName) & " " & Trim(glPitchersDB(glGA(glData.RTSGame).Team(1 - .BatTeam).PitchRosterID(sPitcherN)).sName)
                        tstring = tstring & " pitching"
                        mWebSR.Write("<tr class=" & Chr(34) & "boxhead-pbp" & Chr(34) & ">")
                        mWebSR.Write("<td class=" & Chr(34) & "hotl-pbp" & Chr(34) & "></TD>") ' Empty hidden Cell
                        mWebSR.Write("<td class=" & Chr(34) & "hotl-pbp" & Chr(34) & "></TD>") ' Empty hidden Cell
                        mWebSR.Write("<td class=" & Chr(34) & "hotpbp" & Chr(34) & fColSpan(2) & "><Ital> " & tstring & " </Ital></TD>")
                        mWebSR.Write("</tr>")
                    End If

                    ' The pitcher is stored even when no line was printed, so each side's first
                    ' pitcher becomes the baseline for later changes.
                    mPitcher(1 - .BatTeam) = .Pitcher
                End If

                ' Substitutions are written before the play row, so they appear above the play
                ' they come before.
                ShowPBPSub(sThisPBP)

                w2 = ""
                ' The first column gets one "O" for each nonzero Out(1..5). It then gets one "R"
                ' for each base slot 0..3 whose BaseResult or ThrowBaseResult is 8, and each R
                ' adds a run. One slot can add two runs if both values are 8. For example, one out
                ' plus one BaseResult of 8 gives "OR".
                For myBat = 1 To 5
                    If .Out(myBat) > 0 Then
                        w2 = w2 & "O"
                    End If
                Next
                For myBat = 0 To 3
                    If .BaseResult(myBat) = 8 Then
                        w2 = w2 & "R"
                        mRuns = mRuns + 1
                        ' Each run counts toward both the half-inning total and the batting team's
                        ' game score.
                        mScore(.BatTeam) += 1
                    End If
                    If .ThrowBaseResult(myBat) = 8 Then
                        w2 = w2 & "R"
                        mRuns = mRuns + 1
                        mScore(.BatTeam) += 1
                    End If
                Next

                mWebSR.Write("<tr class=" & Chr(34) & "boxhead-pbp" & Chr(34) & ">")

                mWebSR.Write("<td class=" & Chr(34) & "hotl-pbp" & Chr(34) & ">" & w2 & "</TD>")

                ' The runners column starts as "---" and a digit replaces the position of each
                ' occupied base. Runners on first and third give "1-3"; empty bases stay "---".
                w2 = "---"
                If .Base(1) > 0 Then
                    Mid(w2, 1, 1) = "1"
                End If
                If .Base(2) > 0 Then
                    Mid(w2, 2, 1) = "2"
                End If
                If .Base(3) > 0 Then
                    Mid(w2, 3, 1) = "3"
                End If
                mWebSR.Write("<td class=" & Chr(34) & "hotl-pbp" & Chr(34) & ">" & w2 & "</TD>")

                ' The batter's name uses the same kind of chain as the pitchers:
                ' BatStats(.Batter).id, then BatRosterID, then glBattersDB.
                sBatteryN = glGA(glData.RTSGame).Team(.BatTeam).BatStats(.Batter).id
                w2 = Trim(glBattersDB(glGA(glData.RTSGame).Team(.BatTeam).BatRosterID(sBatteryN)).cName) & " " & Trim(glBattersDB(glGA(glData.RTSGame).Team(.BatTeam).BatRosterID(sBatteryN)).sName)
                mWebSR.Write("<td class=" & Chr(34) & "hotbat-pbp" & Chr(34) & ">" & w2 & "</TD>")

                ' Results 7 to 10 count as hits, and 11 and 99 count as errors. A ThrowError adds
                ' a further error, so one play can add two errors.
                Select Case .Result
                    Case 7, 8, 9, 10
                        mHits = mHits + 1
                    Case 11, 99
                        mErrors = mErrors + 1

                End Select
                If .ThrowError Then
                    mErrors = mErrors + 1
                End If

                mWebSR.Write("<td class=" & Chr(34) & "hotpbp-pbp" & Chr(34) & ">" & fGetScoring_Long(sThisPBP, False) & "</TD>")
                w2 = ""
                mWebSR.Write("</tr>")


                ' The ejection list is built only when slot 1 is filled, and it then scans slots 1
                ' to 8. Column 0 is the database index, and column 1 picks glBattersDB when it is
                ' 0 and glPitchersDB otherwise. Left drops the trailing ", ".
                If .Ejected(1, 0) > 0 Then
                    w2 = "Ejected: "
                    For myBat = 1 To 8
                        If .Ejected(myBat, 0) > 0 Then
                            If .Ejected(myBat, 1) = 0 Then
                                w2 = w2 & Trim(glBattersDB(.Ejected(myBat, 0)).sName) & ", "
                            Else
                                w2 = w2 & Trim(glPitchersDB(.Ejected(myBat, 0)).sName) & ", "
                            End If
                        End If
                    Next
                    w2 = Left(w2, Len(w2) - 2)
                    mWebSR.Write("<tr class=" & Chr(34) & "boxhead-pbp" & Chr(34) & ">")
                    mWebSR.Write("<td class=" & Chr(34) & "hotl-pbp" & Chr(34) & "></TD>") ' Empty hidden Cell
                    mWebSR.Write("<td class=" & Chr(34) & "hotl-pbp" & Chr(34) & "></TD>") ' Empty hidden Cell
                    mWebSR.Write("<td class=" & Chr(34) & "hotpbp" & Chr(34) & fColSpan(2) & ">" & w2 & "</TD>")
                    mWebSR.Write("</tr>")
                End If

            End With
        Next

        ' The Game Called row goes into the last half's open play table, ahead of its summary.
        If glGA(glData.RTSGame).Called > 0 Then
            w2 = "Game Called."
            mWebSR.Write("<tr class=" & Chr(34) & "boxhead-pbp" & Chr(34) & ">")
            mWebSR.Write("<td class=" & Chr(34) & "hotl-pbp" & Chr(34) & "></TD>") ' Empty hidden Cell
            mWebSR.Write("<td class=" & Chr(34) & "hotl-pbp" & Chr(34) & "></TD>") ' Empty hidden Cell
            mWebSR.Write("<td class=" & Chr(34) & "hotpbp" & Chr(34) & fColSpan(2) & ">" & w2 & "</TD>")
            mWebSR.Write("</tr>")
        End If

        ' The last half gets its summary here, because no later change of batting team triggers
        ' one inside the loop. Its LOB comes from the final play.
        w2 = ""
        If mRuns = 1 Then
            w2 = Format(mRuns, "") & " run, "
        Else
            w2 = Format(mRuns, "") & " runs, "
        End If
        If mHits = 1 Then
            w2 = w2 & Format(mHits, "") & " hit, "
        Else
            w2 = w2 & Format(mHits, "") & " hits, "
        End If
        If mErrors = 1 Then
            w2 = w2 & Format(mErrors, "") & " error, "
        Else
            w2 = w2 & Format(mErrors, "") & " errors, "
        End If
        w2 = w2 & Format(glGA(glData.RTSGame).PBP(glGA(glData.RTSGame).PBP.Count - 1).LOB, "") & " LOB. "
        w2 = w2 & fGetNameT(glGA(glData.RTSGame).Team(0).id, False) & " " & Format(mScore(0), "") & ", " & fGetNameT(glGA(glData.RTSGame).Team(1).id, False) & " " & Format(mScore(1), "")

        ' The summary is written only when the loop walked at least one play. The </tbody></table>
        ' after this block closes whichever table is then open.
        If glGA(glData.RTSGame).PBP.Count > 1 Then
            mWebSR.Write("</tbody>") 'tbody
            mWebSR.Write("</table>")
            mWebSR.Write("<table " & fClassName("hot") & " width=" & Chr(34) & "100%" & Chr(34) & " border=" & Chr(34) & "0" & Chr(34) & " cellspacing=" & Chr(34) & "0" & Chr(34) & ">")
            mWebSR.Write("<thead>")
            mWebSR.Write("</thead>")
            mWebSR.Write("<tbody>")

            mWebSR.Write("<tr class=" & Chr(34) & "boxhead" & Chr(34) & ">")
            mWebSR.Write("<td class=" & Chr(34) & "hotl-pbp" & Chr(34) & "></TD>") ' Empty hidden Cell
            mWebSR.Write("<td class=" & Chr(34) & "hotl-pbp" & Chr(34) & "></TD>") ' Empty hidden Cell
            mWebSR.Write("<td class=" & Chr(34) & "hotpbp" & Chr(34) & fColSpan(2) & ">" & w2 & "</TD>")
            mWebSR.Write("</tr>")
        End If

        mWebSR.Write("</tbody>")
        mWebSR.Write("</table>")

    End Sub
    ''' <summary>
    ''' For each team w, .Subs(w) holds fixed-width 10-character records, so 20 characters give two
    ''' records. In each record, character 1 is the type, characters 5-6 give the incoming roster
    ''' slot, 7-8 give a position, and 9-10 give a player slot or a position depending on the type.
    ''' Fields are read with Val, so a blank field reads as 0. A team's records are joined into one
    ''' comma-separated line written in italics.
    ''' </summary>
    Sub ShowPBPSub(sThisPBP As Integer)
        Dim w As Integer
        Dim w2 As String
        Dim rBat As Integer, rText As Integer

        Dim tstring As String
        Dim myT As Integer, myTT As Integer, mySub As Integer
        Dim myT2 As String

        Dim sSubN1 As Integer, sSubN2 As Integer
        With glGA(glData.RTSGame).PBP(sThisPBP)
            For w = 0 To 1
                w2 = .Subs(w)
                ' Dividing the length by 10 gives the record count, e.g. 30 characters gives 3
                ' records.
                myT = Len(w2) / 10

                tstring = ""
                For myTT = 1 To myT
                    myT2 = Mid(w2, 1 + ((myTT - 1) * 10), 10)
                    mySub = Val(Mid(myT2, 1, 1))
                    rBat = Val(Mid(myT2, 3, 2))
                    sSubN1 = Val(Mid(myT2, 5, 2))
                    sSubN2 = Val(Mid(myT2, 7, 2))
                    rText = Val(Mid(myT2, 9, 2))
                    Select Case mySub
                        ' Types 1 and 2 name the incoming player from sSubN1 and the replaced
                        ' player from rText. Type 4 instead treats rText as the position the new
                        ' player takes.
                        Case 1 'pinch hitter
                            If tstring <> "" Then
                                tstring = tstring & ", "
                            End If
                            tstring = tstring & Trim(glBattersDB(glGA(glData.RTSGame).Team(w).BatRosterID(sSubN1)).sName)
                            tstring = tstring & " batting for "
                            tstring = tstring & Trim(glBattersDB(glGA(glData.RTSGame).Team(w).BatRosterID(rText)).sName)
                        Case 2 'pinch runner
                            If tstring <> "" Then
                                tstring = tstring & ", "
                            End If
                            tstring = tstring & Trim(glBattersDB(glGA(glData.RTSGame).Team(w).BatRosterID(sSubN1)).sName)
                            tstring = tstring & " pinch running for "
                            tstring = tstring & Trim(glBattersDB(glGA(glData.RTSGame).Team(w).BatRosterID(rText)).sName)
                        Case 4 'fielder replace
                            If tstring <> "" Then
                                tstring = tstring & ", "
                            End If
                            tstring = tstring & Trim(glBattersDB(glGA(glData.RTSGame).Team(w).BatRosterID(sSubN1)).sName)
                            tstring = tstring & " inserted at " & fGetFPosLong(rText)
                        ' Type 5 moves player rText to position sSubN2. A target position of 1
                        ' produces no text.
                        Case 5
                            If sSubN2 = 1 Then
                                ' do nothing
                            Else 'only record shift of fielder
                                If tstring <> "" Then
                                    tstring = tstring & ", "
                                End If
                                tstring = tstring & Trim(glBattersDB(glGA(glData.RTSGame).Team(w).BatRosterID(rText)).sName)
                                tstring = tstring & " playing " & fGetFPosLong(sSubN2)
                            End If
                        ' Type 9 names the player moving into the DH spot. Any type not listed
                        ' adds no text.
                        Case 9
                            If tstring <> "" Then
                                tstring = tstring & ", "
                            End If
                            tstring = tstring & Trim(glBattersDB(glGA(glData.RTSGame).Team(w).BatRosterID(rText)).sName)
                            tstring = tstring & " batting in DH spot"
                    End Select
                Next

                ' The line is written only if at least one record produced text, so a team with no
                ' shown changes adds no row.
                If tstring <> "" Then
                    mWebSR.Write("<tr class=" & Chr(34) & "boxhead-pbp" & Chr(34) & ">")
                    mWebSR.Write("<td class=" & Chr(34) & "hotl-pbp" & Chr(34) & "></TD>") ' Empty hidden Cell
                    mWebSR.Write("<td class=" & Chr(34) & "hotl-pbp" & Chr(34) & "></TD>") ' Empty hidden Cell
                    mWebSR.Write("<td class=" & Chr(34) & "hotpbp" & Chr(34) & fColSpan(2) & "><Ital> " & tstring & " </Ital></TD>")
                    mWebSR.Write("</tr>")
                End If
            Next
        End With
    End Sub

    ''' <summary>
    ''' Writes a heading such as "Top of the " &amp; fGetTH(.Inns) &amp; ", &lt;team&gt; Batting,
    ''' Behind 1-2, &lt;pitcher&gt; facing 4-5-6". It then opens the table that WebPBP fills with
    ''' play rows.
    ''' </summary>
    Sub HTMLInningsHeader(sThisPBP As Integer)
        Dim w1 As String
        Dim w2 As String
        Dim sPitcherN As Integer


        With glGA(glData.RTSGame).PBP(sThisPBP)
            If .BatTeam = 1 Then
                w1 = "Bottom of the "
            Else
                w1 = "Top of the "
                If .Inns > 1 Then
                End If
            End If

            w1 = w1 & fGetTH(.Inns) & ", "
            w1 = w1 & fGetNameT(glGA(glData.RTSGame).Team(.BatTeam).id, False) & " Batting, "
            ' Tied, Ahead or Behind is judged from the batting team's side, and the score is
            ' written batting team first. With the batting team on 1 and the fielding team on 3,
            ' the text is "Behind 1-3, ".
            If mScore(.BatTeam) = mScore(1 - .BatTeam) Then
                w1 = w1 & "Tied "
            ElseIf mScore(.BatTeam) > mScore(1 - .BatTeam) Then
                w1 = w1 & "Ahead "
            Else
                w1 = w1 & "Behind "
            End If
            w1 = w1 & Format(mScore(.BatTeam), "") & "-" & Format(mScore(1 - .BatTeam), "") & ", "
            ' The pitcher named is the one on the half's first play, looked up through the same
            ' roster chain as in WebPBP.
            sPitcherN = glGA(glData.RTSGame).Team(1 - .BatTeam).PitchStats(.Pitcher).id
            w2 = Trim(glPitchersDB(glGA(glData.RTSGame).Team(1 - .BatTeam).PitchRosterID(sPitcherN)).cName) & " " & Trim(glPitchersDB(glGA(glData.RTSGame).Team(1 - .BatTeam).PitchRosterID(sPitcherN)).sName)
            w1 = w1 & w2
            w1 = w1 & " facing "

            ' Lists the next three lineup spots, wrapping after 9: 4 gives "4-5-6", 8 gives
            ' "8-9-1" and 9 gives "9-1-2". A value outside 1-9 adds nothing.
            Select Case .BatterUp
                Case 1 To 7
                    w1 = w1 & Format(.BatterUp, "")
                    w1 = w1 & "-" & Format(.BatterUp + 1, "")
                    w1 = w1 & "-" & Format(.BatterUp + 2, "")
                Case 8
                    w1 = w1 & "8-9-1"
                Case 9
                    w1 = w1 & "9-1-2"
            End Select

            ' Two tables are written here. The heading table is closed at once. The second holds
            ' the column headings and stays open for WebPBP's play rows, and is closed by the next
            ' half's summary or at the end of WebPBP.
            mWebSR.Write("<table " & fClassName("hot") & " width=" & Chr(34) & "100%" & Chr(34) & " border=" & Chr(34) & "0" & Chr(34) & " cellspacing=" & Chr(34) & "0" & Chr(34) & ">")
            mWebSR.Write("<thead>")
            mWebSR.Write("</thead>")
            mWebSR.Write("<tbody>")

            mWebSR.Write("<tr class=" & Chr(34) & "boxhead" & Chr(34) & ">")
            mWebSR.Write("<td class=" & Chr(34) & "hotl-pbp" & Chr(34) & "></TD>") ' Empty hidden Cell
            mWebSR.Write("<td class=" & Chr(34) & "hotl-pbp" & Chr(34) & "></TD>") ' Empty hidden Cell
            mWebSR.Write("<td class=" & Chr(34) & "hotpbp-inn" & Chr(34) & fColSpan(2) & ">" & w1 & "</TD>")
            mWebSR.Write("</tr>")

            mWebSR.Write("</tbody>") 'tbody
            mWebSR.Write("</table>")

            mWebSR.Write("<table " & fClassName("hot") & " width=" & Chr(34) & "100%" & Chr(34) & " border=" & Chr(34) & "0" & Chr(34) & " cellspacing=" & Chr(34) & "0" & Chr(34) & ">")
            mWebSR.Write("<thead>")
            mWebSR.Write("</thead>")
            mWebSR.Write("<tbody>")

            mWebSR.Write("<tr class=" & Chr(34) & "boxhead" & Chr(34) & ">")
            mWebSR.Write("<td class=" & Chr(34) & "hotl-pbp" & Chr(34) & "><strong>O/R</strong></TD>")
            mWebSR.Write("<td class=" & Chr(34) & "hotl-pbp" & Chr(34) & "><strong>RoB</strong></TD>")
            mWebSR.Write("<td class=" & Chr(34) & "hotbat-pbp" & Chr(34) & "><strong>Batter</strong></TD>")
            mWebSR.Write("<td class=" & Chr(34) & "hotpbp-pbp" & Chr(34) & "><strong>Play Detail</strong></TD>")
            mWebSR.Write("</tr>")

        End With


    End Sub
End Module
