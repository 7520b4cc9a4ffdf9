''' <summary>
''' Writes one player's encyclopedia page as a static HTML file, for the regular season or the
''' playoffs depending on glEncyclopedia.Playoff. WebEncPlayer sets glEncData.PlayerID, loads the
''' player's split records into the module field mUIDSplit, and opens the shared writer glWebSR. It
''' then writes the heading block and calls the Show* section methods in page order before closing
''' the writer. Every Show* method finds the player through glEncData.PlayerID and writes to
''' glWebSR, so they only produce output while WebEncPlayer has the file open; the split sections
''' also need mUIDSplit loaded. Each section opens a boxed table, writes a header row from an
''' AddEncHTMLPlayer*Header method, then rows from the matching AddEncPlayerHTMLStatLine* writer,
''' whose cell order follows that header's column list.
''' </summary>
Module Enc_HTML_Player
    ''' <summary>
    ''' Split records for the player now being written. WebEncPlayer fills it from disk, and the
    ''' park, opponent and situational split sections read it. It is replaced on every call, so
    ''' those sections always show the player loaded most recently.
    ''' </summary>
    Dim mUIDSplit As c_EncUIDSplits
    ''' <summary>
    ''' Builds the whole page for the player at index sWhich in glEncUID. The same index is stored
    ''' in glEncData.PlayerID, where every section method below looks it up.
    ''' </summary>
    Public Sub WebEncPlayer(ByVal sWhich As Integer)
        ' The output folder name is the trimmed, lower-cased encyclopedia name. Playoff pages get
        ' a "_playoffs" suffix so both kinds of page can sit side by side.
        Dim sDir As String = LCase(Trim(glData.Encname))
        If glEncyclopedia.Playoff = True Then sDir = sDir & "_playoffs"
        CheckENCHTML(sDir)
        ' Pages go in the players folder and images in the sibling assets folder. That is why
        ' every img tag below uses the relative path "../assets/".
        Dim sDir2 As String = glUserPath & "ENCHTML\" & sDir & "\players\"
        Dim sDir3 As String = glUserPath & "ENCHTML\" & sDir & "\assets\"

        Dim tFileName As String

        ' Must be set before any section method runs, because they all read the player through
        ' this shared field rather than through a parameter.
        glEncData.PlayerID = sWhich
        ' The best-franchise result is a colon-separated string. Only its first field, a franchise
        ' index, is used: for the logo, the page colour and the choice of player picture.
        Dim sVal() As String = Split(fGetBestFranchise(glEncData.PlayerID), ":")


        ' A fresh object is created each time so that no split rows are left over from the
        ' previous player if the load fills nothing.
        mUIDSplit = New c_EncUIDSplits
        ' The split data is read from the Encyclopedia tree under the trimmed name as stored, not
        ' the lower-cased ENCHTML folder name.
        Dim sDirx As String = glUserPath & "Encyclopedia\" & Trim(glData.Encname) & "\players\"
        ' Playoff split data lives in a separate file whose name adds "_P" to the player's UID
        ' before ".dat".
        If glEncyclopedia.Playoff = True Then
            LSBinary(mUIDSplit, sDirx & glEncUID(glEncData.PlayerID).UID & "_P.dat", True)
        Else
            LSBinary(mUIDSplit, sDirx & glEncUID(glEncData.PlayerID).UID & ".dat", True)
        End If


        With glEncUID(sWhich)
            ' The logo comes back as a full path, or as an empty string when there is none. In the
            ' empty case no copy is made.
            Dim strFrLogo As String = fGetFranchiseLogo(glEncFranchise(Val(sVal(0))).LogoTeam, 0)
            If strFrLogo <> "" Then
                ' Stripping the logos folder prefix leaves the path relative to that folder. The
                ' same relative name is then used for the copy in assets and, further down, for
                ' the right-hand img tag.
                strFrLogo = Replace(strFrLogo, glUserPath & "pictures\logos\", "")
                FileCopy(glUserPath & "pictures\logos\" & strFrLogo, sDir3 & strFrLogo)
            End If
            ' Writes the shared asset files under the trimmed encyclopedia name, without the
            ' lower-casing or playoff suffix that the page folder gets.
            SaveEncAssets(glUserPath & "ENCHTML\" & Trim(glData.Encname))
            ' The page file is named from the UID plus the two name fields, joined by underscores;
            ' for example UID "abc01", sName "Smith" and cName "John" give "abc01_Smith_John.htm".
            OpenWebFile(glWebFS, sDir2 & .UID & "_" & .sName & "_" & .cName & ".htm")

            ' glWebSR wraps the stream that OpenWebFile opened. Both are shared globals that every
            ' writer in this module uses, and both are closed and cleared at the end.
            glWebSR = New IO.StreamWriter(glWebFS)
            ' The franchise's colour is stored in the shared encyclopedia data before the page
            ' header is written.
            glEncData.HTMLColor = glEncFranchise(CInt(sVal(0))).BColour
            LoadEncHTMLHeader(False)
            Column_Header_Box("wrapper", "", glWebSR)
            Column_Header_Box("franchiseheader", "", glWebSR)
            Dim strPic As String = ""
            Dim lYear As Integer = 0
            Dim sPic As String = ""
            ' Scans the player's batting season rows in list order. It stops at the first row of
            ' the current mode whose team belongs to the best franchise, and takes that row's
            ' picture team and year to look up the player photo.
            For i = 0 To .YearStatBNew.Count - 1
                With .YearStatBNew(i)
                    ' YearID 0 marks a total row rather than a season, so those rows are passed
                    ' over.
                    If .YearID > 0 And .bPlayoff = glEncyclopedia.Playoff Then
                        If glEncTeams(.TeamID).Franchise = Val(sVal(0)) Then
                            strPic = glEncStatsPY_B(.StatID).PicTeam : lYear = .YearID
                            ' A UID longer than nine characters is passed to the picture lookup as
                            ' a flag. The bio lookup further down makes the same length test.
                            Dim blDouble As Boolean = Len(glEncUID(glEncData.PlayerID).UID) > 9
                            ' The picture lookup gets the player name as cName, underscore, sName,
                            ' together with the team and year found above. It returns a full path,
                            ' or an empty string when nothing is found.
                            sPic = fGetEncPPic(glEncUID(glEncData.PlayerID).cName & "_" & glEncUID(glEncData.PlayerID).sName, strPic, lYear, blDouble)
                            Exit For
                        End If
                    End If
                End With
            Next
            Dim strTemp() As String
            ' Only the last path segment is kept, so the picture keeps its own file name when
            ' copied into assets.
            If sPic <> "" Then
                strTemp = Split(sPic, "\")
                tFileName = strTemp(UBound(strTemp))
                FileCopy(sPic, sDir3 & tFileName)
            End If
            Column_Header_Box("franchiselogo", "", glWebSR)
            ' The portrait is written at a fixed 90 by 120 size. No img tag is written when no
            ' picture was found, but the franchiselogo box is still opened and closed.
            If sPic <> "" Then glWebSR.WriteLine("<img" & " align=center" & " src=" & Chr(34) & "../assets/" & tFileName & Chr(34) & "height= " & Chr(34) & "120" & Chr(34) & " width=" & Chr(34) & "90" & Chr(34) & " />")
            Div_Footer_Box(glWebSR)


            Column_Header_Box("franchisetitle", "", glWebSR)
            ' Builds "First Last (start-end)", where the end year keeps only its last two digits.
            ' StartY 1990 and EndYear 2004 give "(1990-04)"; when the two years are equal the
            ' result is just "(1990)".
            Dim sText As String = Trim(glEncUID(glEncData.PlayerID).cName)
            sText = sText & " " & glEncUID(glEncData.PlayerID).sName
            sText = sText & " (" & CStr(glEncUID(glEncData.PlayerID).StartY)
            If glEncUID(glEncData.PlayerID).StartY <> glEncUID(glEncData.PlayerID).EndYear Then
                sText = sText & "-" & Right(glEncUID(glEncData.PlayerID).EndYear, 2)
            End If
            sText = sText & ")"
            glWebSR.WriteLine("<p " & fClassName("header_stats") & ">" & sText & "</p>")


            ' Slots 1 to 9 hold position numbers (1 pitcher through 9 right field), and slot 0 is
            ' never used. Sorting this index array leaves the career fielding records themselves
            ' untouched.
            Dim iOrder(9) As Integer
            For i = 1 To 9
                iOrder(i) = i
            Next
            Dim bFound As Boolean = False
            Dim bStats As Integer
            Dim bStatsX As Integer
            Dim zTemp As Integer
            ' Bubble sort that repeats full passes until one pass makes no swap. It sorts
            ' positions in descending order of the value in index 2 of the career fielding stats,
            ' which is the column shown under INN in the fielding tables.
            While Not bFound
                bFound = True
                For i = 1 To 8
                    ' The playoff record is read first and then replaced by the regular-season
                    ' record when the page is not for the playoffs. Both indexes are looked up on
                    ' every pass either way.
                    bStats = glEncStatsP_F(.FieldStatP(iOrder(i))).ReplayStats(2)
                    bStatsX = glEncStatsP_F(.FieldStatP(iOrder(i + 1))).ReplayStats(2)
                    If glEncyclopedia.Playoff = False Then
                        bStats = glEncStatsP_F(.FieldStatR(iOrder(i))).ReplayStats(2)
                        bStatsX = glEncStatsP_F(.FieldStatR(iOrder(i + 1))).ReplayStats(2)
                    End If
                    If bStats < bStatsX Then
                        zTemp = iOrder(i) : iOrder(i) = iOrder(i + 1) : iOrder(i + 1) = zTemp : bFound = False
                    End If
                Next
            End While

            Dim sText2 As String = ""
            ' Lists the positions in sorted order, skipping any with a zero value. For example, a
            ' player with most innings at pitcher and some at first base gives "PITCHER, 1B".
            For i = 1 To 9
                bStats = glEncStatsP_F(.FieldStatP(iOrder(i))).ReplayStats(2)
                If glEncyclopedia.Playoff = False Then
                    bStats = glEncStatsP_F(.FieldStatR(iOrder(i))).ReplayStats(2)
                End If
                If bStats > 0 Then
                    If sText2 <> "" Then sText2 = sText2 & ", "
                    ' The label list starts with an empty element, so a position number indexes
                    ' its name directly; position 6 gives "SHORTSTOP".
                    Dim sTemp() As String = Split("*PITCHER*CATCHER*1ST BASE*2ND BASE*3RD BASE*SHORTSTOP*LEFT FIELD*CENTER FIELD*RIGHT FIELD", "*")
                    ' Only the first slot in sorted order, which holds the position with the most
                    ' innings, is spelled out. Later positions use the short form.
                    If i = 1 Then
                        sText2 = sText2 & sTemp(iOrder(i))
                    Else
                        ' The short forms are packed two characters each. Position 4 starts at
                        ' character 1 + 3*2 = 7 and reads "2B"; position 1 reads "P " and is
                        ' trimmed to "P".
                        sText2 = sText2 & Trim(Mid("P C 1B2B3BSSLFCFRF", 1 + (iOrder(i) - 1) * 2, 2))
                    End If
                End If
            Next
            glWebSR.WriteLine("<p" & fClassName("jc") & " >" & sText2 & "</p>")

            Dim mEncBio As c_Bio = New c_Bio
            ' For a UID longer than nine characters, the bio is looked up with its last three
            ' characters removed and the flag set to True; otherwise the whole UID is used with
            ' False. Both cases pass BioYear from the player record.
            If Len(glEncUID(glEncData.PlayerID).UID) > 9 Then
                mEncBio = GetEncBio(Left(glEncUID(glEncData.PlayerID).UID, Len(glEncUID(glEncData.PlayerID).UID) - 3), .BioYear, True)
            Else
                mEncBio = GetEncBio(glEncUID(glEncData.PlayerID).UID, .BioYear, False)
            End If


            Dim sTemp2 As String = "Bats: " & mEncBio.p_Bats & "    Throws: " & mEncBio.p_Throws
            ' Height is stored in inches and shown as feet and inches; 74 becomes 6'2. A zero
            ' height or weight leaves that part out.
            If mEncBio.p_Height > 0 Then _
                    sTemp2 = sTemp2 & ",  " & Format(Int(mEncBio.p_Height / 12), "") &
                                "'" & Format((mEncBio.p_Height - (Int(mEncBio.p_Height / 12) * 12)), "") & "    "
            If mEncBio.p_Weight > 0 Then _
                    sTemp2 = sTemp2 & Format(mEncBio.p_Weight, "") & "lb"
            glWebSR.WriteLine("<p" & fClassName("jc") & " >" & sTemp2 & "</p>")
            sTemp2 = ""
            ' The birth date is written month-day-year, and only when a day is recorded.
            If mEncBio.b_Day > 0 Then _
                    sTemp2 = "  Born: " & Format(mEncBio.b_Month, "") & "-" & Format(mEncBio.b_Day, "") & "-" & Format(mEncBio.b_Year, "")
            ' The birthplace is always appended: city and state for "USA", otherwise city and
            ' country. It is appended even when the date part above is empty.
            If Trim(mEncBio.b_Country) = "USA" Then
                sTemp2 = sTemp2 & ",  " & Trim(mEncBio.b_City) & ", " & Trim(mEncBio.b_State)
            Else
                sTemp2 = sTemp2 & ",  " & Trim(mEncBio.b_City) & ", " & Trim(mEncBio.b_Country)
            End If
            glWebSR.WriteLine("<p" & fClassName("jc") & " >" & sTemp2 & "</p>")
            sTemp2 = ""
            ' One text slot per award type. The output loop below reads slots 1 to 19, which line
            ' up with the 19 labels.
            Dim strTmp(19) As String
            ' Index array over the awards, so they can be read in year order without reordering
            ' the player's own collection. With no awards the array is empty and every loop below
            ' is skipped.
            Dim Queue(.Awards.Count - 1) As Integer
            For i = 0 To .Awards.Count - 1
                Queue(i) = i
            Next
            bFound = False
            ' Bubble sort, ascending by award year, repeated until a pass makes no swap. This puts
            ' the years inside each award type in order.
            While bFound = False
                bFound = True
                For i = 0 To .Awards.Count - 2
                    If .Awards(Queue(i)).Year > .Awards(Queue(i + 1)).Year Then
                        zTemp = Queue(i) : Queue(i) = Queue(i + 1) : Queue(i + 1) = zTemp : bFound = False
                    End If
                Next
            End While
            ' Appends each award's year to the slot for its Type, comma-separated. Two batting
            ' MVPs in 1995 and 1998 give slot 1 the text "1995, 1998".
            For i = 0 To .Awards.Count - 1
                If strTmp(.Awards(Queue(i)).Type) <> "" Then strTmp(.Awards(Queue(i)).Type) = strTmp(.Awards(Queue(i)).Type) & ", "
                strTmp(.Awards(Queue(i)).Type) = strTmp(.Awards(Queue(i)).Type) & .Awards(Queue(i)).Year
            Next
            sTemp2 = ""
            For i = 1 To 19
                If strTmp(i) <> "" Then
                    If sTemp2 <> "" Then sTemp2 = sTemp2 & ", "
                    ' Slot i gets label i-1, so slot 1 prints as "MVP-Batting 1995, 1998". Empty
                    ' slots are skipped and the awards held appear on one line, comma-separated.
                    Dim ssText() As String = Split("MVP-Batting*MVP-Pitching*Triple Crown-Batting*Triple Crown-Pitching*" &
                                                       "Golden Glove-P*Golden Glove-C*Golden Glove-1B*Golden Glove-2B*Golden Glove-3B*Golden Glove-SS*" &
                                                       "Golden Glove-LF*Golden Glove-CF*Golden Glove-RF*Leader-BA*Leader-HR*" &
                                                       "Leader-RBI*Leader-Wins*Leader-Strikeouts*Leader-ERA", "*")
                    sTemp2 = sTemp2 & ssText(i - 1) & " " & strTmp(i)
                End If
            Next
            glWebSR.WriteLine("<p" & fClassName("jc") & " >" & sTemp2 & "</p>")


            ' Closes the franchisetitle box that holds the name, positions, bio and awards lines.
            Div_Footer_Box(glWebSR)

            Column_Header_Box("franchiselogor", "", glWebSR)

            ' The franchise logo is shown again on the right, using the relative name worked out
            ' near the top.
            glWebSR.WriteLine("<img" & " align=center" & " src=" & Chr(34) & "../assets/" & strFrLogo & Chr(34) & "height= " & Chr(34) & "120" & Chr(34) & " width=" & Chr(34) & "90" & Chr(34) & " />")
            Div_Footer_Box(glWebSR)
            ' The second footer closes the franchiseheader box opened at the start of the page
            ' heading.
            Div_Footer_Box(glWebSR)


            glWebSR.WriteLine("&nbsp;")
            glWebSR.WriteLine("&nbsp;")
            Dim iPA As Integer, iIP As Integer
            Dim iBatID As Integer, iPitchID As Integer
            ' iPA and iIP decide which sections are written; with both zero, only the summary and
            ' fielding tables appear. Each is first read from the regular-season career record.
            ' When the page is for the playoffs it is instead read from the playoff record, and
            ' stays zero when that record index is zero.
            iBatID = .BatStatR(0) : If iBatID > 0 Then iPA = glEncStatsP_B(.BatStatR(0)).ReplayStats(1) + glEncStatsP_B(.BatStatR(0)).ReplayStats(9) + glEncStatsP_B(.BatStatR(0)).ReplayStats(10)
            If glEncyclopedia.Playoff Then
                iPA = 0
                iBatID = .BatStatP(0) : If iBatID > 0 Then iPA = glEncStatsP_B(.BatStatP(0)).ReplayStats(1) + glEncStatsP_B(.BatStatP(0)).ReplayStats(9) + glEncStatsP_B(.BatStatP(0)).ReplayStats(10)
            End If
            iPitchID = .PitchStatR(0) : If iPitchID > 0 Then iIP = glEncStatsP_P(.PitchStatR(0)).ReplayStats(10)
            If glEncyclopedia.Playoff Then
                iIP = 0
                iPitchID = .PitchStatP(0) : If iPitchID > 0 Then iIP = glEncStatsP_P(.PitchStatP(0)).ReplayStats(10)
            End If

            ' Sections appear in this order: career summary, year-by-year batting and pitching,
            ' fielding, then batting splits and pitching splits. Summary and fielding are always
            ' written; the rest depend on the batting and pitching values above.
            ShowEncPlayerHTMLSummary()
            If iPA > 0 Then ShowEncPlayerHTMLBatting()
            If iIP > 0 Then ShowEncPlayerHTMLPitching()
            ShowEncPlayerHTMLFielding()
            If iPA > 0 Then ShowEncPlayerHTMLBattingSplits()
            If iPA > 0 Then ShowEncPlayerHTMLBattingSplitsTeam()
            If iPA > 0 Then ShowEncPlayerHTMLBattingSplitsParks()
            If iIP > 0 Then ShowEncPlayerHTMLPitchingSplits()
            If iIP > 0 Then ShowEncPlayerHTMLPitchingSplitsTeam()
            If iIP > 0 Then ShowEncPlayerHTMLpitchingSplitsParks()
            ' After the closing markup, the writer and the stream are closed and cleared, so the
            ' next page starts from a fresh OpenWebFile.
            Web_Close_PBP(glWebSR)
            glWebSR.Close() : glWebFS.Close()
            glWebSR = Nothing : glWebFS = Nothing
        End With


    End Sub
    ''' <summary>
    ''' Writes one row per park the player batted in, most plate appearances first, followed by a
    ''' bold career row. It reads mUIDSplit, so WebEncPlayer must have loaded the split file first.
    ''' </summary>
    Public Sub ShowEncPlayerHTMLBattingSplitsParks()
        Column_Header_Box("franchiseheaderrow", "", glWebSR)
        ' fGetRP adds a suffix to the section title; it is upper-cased to match the rest of the
        ' title.
        AddEncHTMLHeader("BATTING SPLITS BY PARK" & UCase(fGetRP()))
        Div_Footer_Box(glWebSR)
        Column_Header_Box("stattable", "", glWebSR)
        ' Every stat table opens the same way: full width, no border, 2-pixel cell spacing, styled
        ' through the hot_new class. The thead is left empty and the column names go in as the
        ' first body row.
        glWebSR.Write("<table padding=5px " & fClassName("hot_new") & " width=" & Chr(34) & "100%" & Chr(34) & " border=" & Chr(34) & "0" & Chr(34) & " cellspacing=" & Chr(34) & "2" & Chr(34) & ">" & vbCr)
        glWebSR.Write("<thead>" & vbCr)
        glWebSR.Write("</thead>" & vbCr)
        glWebSR.Write("<tbody>" & vbCr)

        ' Index array over the park splits, so the rows can be written in sorted order. With no
        ' parks, ReDim to -1 gives an empty array and no rows are written.
        Dim iPitchOrder() As Object
        ReDim iPitchOrder(mUIDSplit.BatSplitPark.Count - 1)
        For i As Integer = 0 To UBound(iPitchOrder)
            iPitchOrder(i) = i
        Next
        Dim bFound As Boolean = False
        Dim zTemp As Integer

        AddEncHTMLPlayerBatHeaderSplit()
        ' Bubble sort, descending by index 1 of the split stats, which is the value under PA in
        ' the split header. Passes repeat until none swaps.
        While bFound = False
            bFound = True
            For i = 0 To mUIDSplit.BatSplitPark.Count - 2
                If mUIDSplit.BatSplitPark(iPitchOrder(i)).ReplayStats(1) < mUIDSplit.BatSplitPark(iPitchOrder(i + 1)).ReplayStats(1) Then
                    bFound = False : zTemp = iPitchOrder(i) : iPitchOrder(i) = iPitchOrder(i + 1) : iPitchOrder(i + 1) = zTemp
                End If
            Next
        End While
        For i As Integer = 0 To UBound(iPitchOrder)
            Dim tpPS As c_EncStatsSplit = mUIDSplit.BatSplitPark(iPitchOrder(i))
            ' The row label is the park's first name entry. The row number from the on-screen grid
            ' is passed along, but the HTML writer builds its row only from the stats.
            AddEncPlayerHTMLStatLineSplit(glEncParks(tpPS.Park).PName(0), glSeasonW.g_EncPlayerDetail.RowDefinitions.Count - 1, tpPS.ReplayStats, False, False, 0)
        Next

        ' The career row comes from the player's own career batting record, playoff or regular
        ' season to match the page, not from a sum of the park rows.
        If glEncyclopedia.Playoff = True Then
            AddEncPlayerHTMLStatLineSplit("Career", glSeasonW.g_EncPlayerDetail.RowDefinitions.Count - 1, glEncStatsP_B(glEncUID(glEncData.PlayerID).BatStatP(0)).ReplayStats, True, False, 0)
        Else
            AddEncPlayerHTMLStatLineSplit("Career", glSeasonW.g_EncPlayerDetail.RowDefinitions.Count - 1, glEncStatsP_B(glEncUID(glEncData.PlayerID).BatStatR(0)).ReplayStats, True, False, 0)
        End If

        glWebSR.Write("</tbody>" & vbCr) : glWebSR.Write("</table>" & vbCr)
        Div_Footer_Box(glWebSR)
    End Sub
    ''' <summary>
    ''' Same layout as the batting park table, but for pitching. Rows are sorted by index 10, the
    ''' innings column, which the row writer shows in thirds.
    ''' </summary>
    Public Sub ShowEncPlayerHTMLpitchingSplitsParks()
        Column_Header_Box("franchiseheaderrow", "", glWebSR)
        AddEncHTMLHeader("PITCHING SPLITS BY PARK" & UCase(fGetRP()))
        Div_Footer_Box(glWebSR)
        Column_Header_Box("stattable", "", glWebSR)

        glWebSR.Write("<table padding=5px " & fClassName("hot_new") & " width=" & Chr(34) & "100%" & Chr(34) & " border=" & Chr(34) & "0" & Chr(34) & " cellspacing=" & Chr(34) & "2" & Chr(34) & ">" & vbCr)
        glWebSR.Write("<thead>" & vbCr)
        glWebSR.Write("</thead>" & vbCr)
        glWebSR.Write("<tbody>" & vbCr)
        With mUIDSplit
            Dim iPitchOrder() As Object
            ReDim iPitchOrder(.PitchSplitPark.Count - 1)
            For i As Integer = 0 To UBound(iPitchOrder)
                iPitchOrder(i) = i
            Next
            Dim bFound As Boolean = False
            Dim zTemp As Integer
            AddEncHTMLPlayerPitchHeaderSplit()
            While bFound = False
                bFound = True
                For i = 0 To .PitchSplitPark.Count - 2
                    ' Descending by innings, so the parks where the player pitched most come
                    ' first.
                    If .PitchSplitPark(iPitchOrder(i)).ReplayStats(10) < .PitchSplitPark(iPitchOrder(i + 1)).ReplayStats(10) Then
                        bFound = False : zTemp = iPitchOrder(i) : iPitchOrder(i) = iPitchOrder(i + 1) : iPitchOrder(i + 1) = zTemp
                    End If
                Next
            End While
            For i As Integer = 0 To UBound(iPitchOrder)
                Dim tpPS As c_EncStatsSplit = .PitchSplitPark(iPitchOrder(i))
                ' The last argument False keeps every column printed; only the handedness rows in
                ' the main pitching splits blank some columns.
                AddEncPlayerHTMLStatLineSplitP(glEncParks(tpPS.Park).PName(0), glSeasonW.g_EncPlayerDetail.RowDefinitions.Count - 1, tpPS.ReplayStats, False, False, 0, False)
            Next
            If glEncyclopedia.Playoff = True Then
                AddEncPlayerHTMLStatLineSplitP("Career", glSeasonW.g_EncPlayerDetail.RowDefinitions.Count - 1, glEncStatsP_P(glEncUID(glEncData.PlayerID).PitchStatP(0)).ReplayStats, True, False, 0, False)
            Else
                AddEncPlayerHTMLStatLineSplitP("Career", glSeasonW.g_EncPlayerDetail.RowDefinitions.Count - 1, glEncStatsP_P(glEncUID(glEncData.PlayerID).PitchStatR(0)).ReplayStats, True, False, 0, False)
            End If

        End With
        glWebSR.Write("</tbody>" & vbCr) : glWebSR.Write("</table>" & vbCr)
        Div_Footer_Box(glWebSR)
    End Sub
    ''' <summary>
    ''' Pitching splits by opposing team, sorted by innings pitched in descending order and ended
    ''' with a bold career row from the player's career pitching record.
    ''' </summary>
    Public Sub ShowEncPlayerHTMLPitchingSplitsTeam()
        Column_Header_Box("franchiseheaderrow", "", glWebSR)
        AddEncHTMLHeader("PITCHING SPLITS BY OPPONENT" & UCase(fGetRP()))
        Div_Footer_Box(glWebSR)
        Column_Header_Box("stattable", "", glWebSR)

        glWebSR.Write("<table padding=5px " & fClassName("hot_new") & " width=" & Chr(34) & "100%" & Chr(34) & " border=" & Chr(34) & "0" & Chr(34) & " cellspacing=" & Chr(34) & "2" & Chr(34) & ">" & vbCr)
        glWebSR.Write("<thead>" & vbCr)
        glWebSR.Write("</thead>" & vbCr)
        glWebSR.Write("<tbody>" & vbCr)
        With mUIDSplit
            Dim iPitchOrder() As Object
            ReDim iPitchOrder(.PitchSplitTeam.Count - 1)
            For i As Integer = 0 To UBound(iPitchOrder)
                iPitchOrder(i) = i
            Next
            Dim bFound As Boolean = False
            Dim zTemp As Integer
            AddEncHTMLPlayerPitchHeaderSplit()
            While bFound = False
                bFound = True
                For i = 0 To .PitchSplitTeam.Count - 2
                    ' Bubble sort on index 10 of the split stats, the innings value, until a pass
                    ' makes no swap.
                    If .PitchSplitTeam(iPitchOrder(i)).ReplayStats(10) < .PitchSplitTeam(iPitchOrder(i + 1)).ReplayStats(10) Then
                        bFound = False : zTemp = iPitchOrder(i) : iPitchOrder(i) = iPitchOrder(i + 1) : iPitchOrder(i + 1) = zTemp
                    End If
                Next
            End While
            For i As Integer = 0 To UBound(iPitchOrder)
                Dim tpPS As c_EncStatsSplit = .PitchSplitTeam(iPitchOrder(i))
                ' The opponent is shown by the team name at the split's Team index in glEncTeams.
                AddEncPlayerHTMLStatLineSplitP(glEncTeams(tpPS.Team).Name, glSeasonW.g_EncPlayerDetail.RowDefinitions.Count - 1, tpPS.ReplayStats, False, False, 0, False)
            Next


            If glEncyclopedia.Playoff = True Then
                AddEncPlayerHTMLStatLineSplitP("Career", glSeasonW.g_EncPlayerDetail.RowDefinitions.Count - 1, glEncStatsP_P(glEncUID(glEncData.PlayerID).PitchStatP(0)).ReplayStats, True, False, 0, False)
            Else
                AddEncPlayerHTMLStatLineSplitP("Career", glSeasonW.g_EncPlayerDetail.RowDefinitions.Count - 1, glEncStatsP_P(glEncUID(glEncData.PlayerID).PitchStatR(0)).ReplayStats, True, False, 0, False)
            End If

            glWebSR.Write("</tbody>" & vbCr) : glWebSR.Write("</table>" & vbCr)
            Div_Footer_Box(glWebSR)
        End With
    End Sub
    ''' <summary>
    ''' Batting splits by opposing team, sorted with the most plate appearances first and ended with
    ''' a bold career row.
    ''' </summary>
    Public Sub ShowEncPlayerHTMLBattingSplitsTeam()
        Column_Header_Box("franchiseheaderrow", "", glWebSR)
        AddEncHTMLHeader("BATTING SPLITS BY OPPONENT" & UCase(fGetRP()))
        Div_Footer_Box(glWebSR)
        Column_Header_Box("stattable", "", glWebSR)

        glWebSR.Write("<table padding=5px " & fClassName("hot_new") & " width=" & Chr(34) & "100%" & Chr(34) & " border=" & Chr(34) & "0" & Chr(34) & " cellspacing=" & Chr(34) & "2" & Chr(34) & ">" & vbCr)
        glWebSR.Write("<thead>" & vbCr)
        glWebSR.Write("</thead>" & vbCr)
        glWebSR.Write("<tbody>" & vbCr)
        With mUIDSplit
            Dim iPitchOrder() As Object
            ReDim iPitchOrder(.BatSplitTeam.Count - 1)
            For i As Integer = 0 To UBound(iPitchOrder)
                iPitchOrder(i) = i
            Next
            Dim bFound As Boolean = False
            Dim zTemp As Integer
            AddEncHTMLPlayerBatHeaderSplit()
            While bFound = False
                bFound = True
                For i = 0 To .BatSplitTeam.Count - 2
                    ' Bubble sort on index 1, the PA column, descending, repeated until no pass
                    ' swaps.
                    If .BatSplitTeam(iPitchOrder(i)).ReplayStats(1) < .BatSplitTeam(iPitchOrder(i + 1)).ReplayStats(1) Then
                        bFound = False : zTemp = iPitchOrder(i) : iPitchOrder(i) = iPitchOrder(i + 1) : iPitchOrder(i + 1) = zTemp
                    End If
                Next
            End While
            For i As Integer = 0 To UBound(iPitchOrder)
                Dim tpPS As c_EncStatsSplit = .BatSplitTeam(iPitchOrder(i))
                AddEncPlayerHTMLStatLineSplit(glEncTeams(tpPS.Team).Name, glSeasonW.g_EncPlayerDetail.RowDefinitions.Count - 1, tpPS.ReplayStats, False, False, 0)
            Next

            If glEncyclopedia.Playoff = True Then
                AddEncPlayerHTMLStatLineSplit("Career", glSeasonW.g_EncPlayerDetail.RowDefinitions.Count - 1, glEncStatsP_B(glEncUID(glEncData.PlayerID).BatStatP(0)).ReplayStats, True, False, 0)
            Else
                AddEncPlayerHTMLStatLineSplit("Career", glSeasonW.g_EncPlayerDetail.RowDefinitions.Count - 1, glEncStatsP_B(glEncUID(glEncData.PlayerID).BatStatR(0)).ReplayStats, True, False, 0)
            End If

        End With
        glWebSR.Write("</tbody>" & vbCr) : glWebSR.Write("</table>" & vbCr)
        Div_Footer_Box(glWebSR)
    End Sub
    ''' <summary>
    ''' Main batting splits table: a career line, lines against right- and left-handed pitchers,
    ''' then the fixed situational splits from mUIDSplit. Each group gets its own repeated header
    ''' row.
    ''' </summary>
    Public Sub ShowEncPlayerHTMLBattingSplits()
        Column_Header_Box("franchiseheaderrow", "", glWebSR)
        AddEncHTMLHeader("BATTING SPLITS" & UCase(fGetRP()))
        Div_Footer_Box(glWebSR)
        Column_Header_Box("stattable", "", glWebSR)

        glWebSR.Write("<table padding=5px " & fClassName("hot_new") & " width=" & Chr(34) & "100%" & Chr(34) & " border=" & Chr(34) & "0" & Chr(34) & " cellspacing=" & Chr(34) & "2" & Chr(34) & ">" & vbCr)

        glWebSR.Write("<thead>" & vbCr)
        glWebSR.Write("</thead>" & vbCr)
        glWebSR.Write("<tbody>" & vbCr)
        AddEncHTMLPlayerBatHeaderSplit()

        ' Unlike the park and opponent tables, the career line here is written in normal weight,
        ' not bold.
        If glEncyclopedia.Playoff = True Then
            AddEncPlayerHTMLStatLineSplit("Career", glSeasonW.g_EncPlayerDetail.RowDefinitions.Count - 1, glEncStatsP_B(glEncUID(glEncData.PlayerID).BatStatP(0)).ReplayStats, False, False, 0)
        Else
            AddEncPlayerHTMLStatLineSplit("Career", glSeasonW.g_EncPlayerDetail.RowDefinitions.Count - 1, glEncStatsP_B(glEncUID(glEncData.PlayerID).BatStatR(0)).ReplayStats, False, False, 0)
        End If

        AddEncHTMLPlayerBatHeaderSplit()
        If glEncyclopedia.Playoff = True Then
            ' Index 1 of the career batting array holds the split against right-handers and index
            ' 2 the split against left-handers, for both the playoff and regular-season sets.
            AddEncPlayerHTMLStatLineSplit("vs RHP", glSeasonW.g_EncPlayerDetail.RowDefinitions.Count - 1, glEncStatsP_B(glEncUID(glEncData.PlayerID).BatStatP(1)).ReplayStats, False, False, 1)
            AddEncPlayerHTMLStatLineSplit("vs LHP", glSeasonW.g_EncPlayerDetail.RowDefinitions.Count - 1, glEncStatsP_B(glEncUID(glEncData.PlayerID).BatStatP(2)).ReplayStats, False, False, 1)
        Else
            AddEncPlayerHTMLStatLineSplit("vs RHP", glSeasonW.g_EncPlayerDetail.RowDefinitions.Count - 1, glEncStatsP_B(glEncUID(glEncData.PlayerID).BatStatR(1)).ReplayStats, False, False, 1)
            AddEncPlayerHTMLStatLineSplit("vs LHP", glSeasonW.g_EncPlayerDetail.RowDefinitions.Count - 1, glEncStatsP_B(glEncUID(glEncData.PlayerID).BatStatR(2)).ReplayStats, False, False, 1)
        End If

        AddEncHTMLPlayerBatHeaderSplit()

        ' Writes the 15 fixed splits in label order. A header row goes in before splits 2, 4 and
        ' 6, giving the groups home/road, starter/sub, wins/losses and batting order 1st to 9th.
        For i As Integer = 0 To 14
            Select Case i
                Case 2, 4, 6
                    AddEncHTMLPlayerBatHeaderSplit()
            End Select
            Dim tpPS As c_EncStatsSplit = mUIDSplit.BatSplits(i)
            ' A split is left out when index 1 (PA) plus index 3 (R) add up to zero, so empty
            ' situations such as a lineup spot never used write no row.
            If tpPS.ReplayStats(1) + tpPS.ReplayStats(3) > 0 Then
                Dim ssText() As String = Split("Home*Road*As Starter*As Sub*In Wins*In Losses*Batting 1st*Batting 2nd*" &
                                               "Batting 3rd*Batting 4th*Batting 5th*Batting 6th*Batting 7th*Batting 8th*" &
                                               "Batting 9th", "*")
                AddEncPlayerHTMLStatLineSplit(ssText(i), glSeasonW.g_EncPlayerDetail.RowDefinitions.Count - 1, tpPS.ReplayStats, False, False, 0)
            End If

        Next
        glWebSR.Write("</tbody>" & vbCr) : glWebSR.Write("</table>" & vbCr)
        Div_Footer_Box(glWebSR)
    End Sub
    ''' <summary>
    ''' Main pitching splits table: career line, lines against right- and left-handed batters, then
    ''' the first six situational splits. Each group is separated by a repeated header row.
    ''' </summary>
    Public Sub ShowEncPlayerHTMLPitchingSplits()
        Column_Header_Box("franchiseheaderrow", "", glWebSR)
        AddEncHTMLHeader("PITCHING SPLITS" & UCase(fGetRP()))
        Div_Footer_Box(glWebSR)
        Column_Header_Box("stattable", "", glWebSR)

        glWebSR.Write("<table padding=5px " & fClassName("hot_new") & " width=" & Chr(34) & "100%" & Chr(34) & " border=" & Chr(34) & "0" & Chr(34) & " cellspacing=" & Chr(34) & "2" & Chr(34) & ">" & vbCr)
        glWebSR.Write("<thead>" & vbCr)
        glWebSR.Write("</thead>" & vbCr)
        glWebSR.Write("<tbody>" & vbCr)

        AddEncHTMLPlayerPitchHeaderSplit()
        If glEncyclopedia.Playoff = True Then
            AddEncPlayerHTMLStatLineSplitP("Career", glSeasonW.g_EncPlayerDetail.RowDefinitions.Count - 1, glEncStatsP_P(glEncUID(glEncData.PlayerID).PitchStatP(0)).ReplayStats, False, False, 0, False)
        Else
            AddEncPlayerHTMLStatLineSplitP("Career", glSeasonW.g_EncPlayerDetail.RowDefinitions.Count - 1, glEncStatsP_P(glEncUID(glEncData.PlayerID).PitchStatR(0)).ReplayStats, False, False, 0, False)
        End If

        AddEncHTMLPlayerPitchHeaderSplit()
        If glEncyclopedia.Playoff = True Then
            ' The final True blanks the cells in columns 0 to 2 and 4 to 9 (W through SV, except
            ' ERA), while still writing an empty cell for each so the row keeps its alignment.
            AddEncPlayerHTMLStatLineSplitP("vs RHB", glSeasonW.g_EncPlayerDetail.RowDefinitions.Count - 1, glEncStatsP_P(glEncUID(glEncData.PlayerID).PitchStatP(1)).ReplayStats, False, False, 1, True)
            AddEncPlayerHTMLStatLineSplitP("vs LHB", glSeasonW.g_EncPlayerDetail.RowDefinitions.Count - 1, glEncStatsP_P(glEncUID(glEncData.PlayerID).PitchStatP(2)).ReplayStats, False, False, 1, True)
        Else
            AddEncPlayerHTMLStatLineSplitP("vs RHB", glSeasonW.g_EncPlayerDetail.RowDefinitions.Count - 1, glEncStatsP_P(glEncUID(glEncData.PlayerID).PitchStatR(1)).ReplayStats, False, False, 1, True)
            AddEncPlayerHTMLStatLineSplitP("vs LHB", glSeasonW.g_EncPlayerDetail.RowDefinitions.Count - 1, glEncStatsP_P(glEncUID(glEncData.PlayerID).PitchStatR(2)).ReplayStats, False, False, 1, True)

        End If

        AddEncHTMLPlayerPitchHeaderSplit()
        ' Only the first six labels apply here: home, road, as starter, as sub, in wins and in
        ' losses. A header row goes in before splits 2 and 4.
        For i As Integer = 0 To 5
            Select Case i
                Case 2, 4
                    AddEncHTMLPlayerPitchHeaderSplit()
            End Select
            Dim tpPS As c_EncStatsSplit = mUIDSplit.PitchSplits(i)
            ' A situation with zero innings (index 10) writes no row.
            If tpPS.ReplayStats(10) > 0 Then
                Dim ssText() As String = Split("Home*Road*As Starter*As Sub*In Wins*In Losses*Batting 1st*Batting 2nd*" &
                                               "Batting 3rd*Batting 4th*Batting 5th*Batting 6th*Batting 7th*Batting 8th*" &
                                               "Batting 9th", "*")
                AddEncPlayerHTMLStatLineSplitP(ssText(i), glSeasonW.g_EncPlayerDetail.RowDefinitions.Count - 1, tpPS.ReplayStats, False, False, 0, False)
            End If
        Next
        glWebSR.Write("</tbody>" & vbCr) : glWebSR.Write("</table>" & vbCr)
        Div_Footer_Box(glWebSR)
    End Sub
    ''' <summary>
    ''' Year-by-year fielding, one block per position played. Each block holds the season rows in
    ''' year order, per-year totals for seasons spent with more than one team, a bold position total
    ''' and an optional real-stats row. A career row closes the table when more than one position
    ''' appeared.
    ''' </summary>
    Public Sub ShowEncPlayerHTMLFielding()
        Column_Header_Box("franchiseheaderrow", "", glWebSR)
        AddEncHTMLHeader("FIELDING YEAR-BY-YEAR" & UCase(fGetRP()))
        Div_Footer_Box(glWebSR)
        Column_Header_Box("stattable", "", glWebSR)

        glWebSR.Write("<table padding=5px " & fClassName("hot_new") & " width=" & Chr(34) & "100%" & Chr(34) & " border=" & Chr(34) & "0" & Chr(34) & " cellspacing=" & Chr(34) & "2" & Chr(34) & ">" & vbCr)

        glWebSR.Write("<thead>" & vbCr)
        glWebSR.Write("</thead>" & vbCr)
        glWebSR.Write("<tbody>" & vbCr)


        Dim tTeam As Integer
        Dim iRows As Integer = 0

        For iT = 1 To 9
            ' A career fielding record index of zero means the player has no record at that
            ' position, and the whole block is skipped.
            tTeam = glEncUID(glEncData.PlayerID).FieldStatR(iT)
            If glEncyclopedia.Playoff = True Then tTeam = glEncUID(glEncData.PlayerID).FieldStatP(iT)

            If tTeam > 0 Then
                ' Counts positions that produced a block; the career rows at the end need at least
                ' two.
                iRows = iRows + 1
                AddEncHTMLPlayerFieldHeaderDetail(iT)

                ' tIndex starts with one unused slot 0, and each match is appended after it. All
                ' the loops below therefore run from 1 to UBound, and UBound equals the number of
                ' matching season rows.
                Dim tIndex(0) As Integer
                Dim iRows2 As Integer = 0
                For i As Integer = 0 To glEncUID(glEncData.PlayerID).YearStatFNew.Count - 1
                    With glEncUID(glEncData.PlayerID).YearStatFNew(i)
                        ' Only real season rows qualify: a team, a year, this position and the
                        ' current mode. Rows with TeamID 0 are per-year totals and are added
                        ' separately below.
                        If .TeamID > 0 And .YearID > 0 And .PosID = iT And .bPlayoff = glEncyclopedia.Playoff Then
                            ReDim Preserve tIndex(UBound(tIndex) + 1)
                            tIndex(UBound(tIndex)) = i
                        End If
                    End With
                Next i

                Dim bFound As Boolean = False
                ' Bubble sort of slots 1 and up by year, ascending, repeated until no pass swaps.
                ' Rows from the same year keep no set order.
                While bFound = False
                    bFound = True
                    For i As Integer = 1 To UBound(tIndex) - 1
                        If glEncUID(glEncData.PlayerID).YearStatFNew(tIndex(i)).YearID > glEncUID(glEncData.PlayerID).YearStatFNew(tIndex(i + 1)).YearID Then
                            bFound = False
                            Dim iTmp As Integer
                            iTmp = tIndex(i)
                            tIndex(i) = tIndex(i + 1)
                            tIndex(i + 1) = iTmp
                        End If
                    Next i
                End While


                For i As Integer = 1 To UBound(tIndex)

                    With glEncUID(glEncData.PlayerID).YearStatFNew(tIndex(i))
                        iRows2 += 1
                        Dim iHRows As Integer = CInt(.YearID)
                        ' The year is shown only on the first row of each year. Later rows with
                        ' the same year pass -1, which the row writer turns into an empty cell.
                        If i > 1 Then If (glEncUID(glEncData.PlayerID).YearStatFNew(tIndex(i - 1))).YearID = iHRows Then iHRows = -1


                        AddEncPlayerHTMLStatLineDetailF(glEncTeams(.TeamID).Name, iHRows, glSeasonW.g_EncPlayerDetail.RowDefinitions.Count - 1, glEncStatsPY_F(.StatID).ReplayStats, False, False, False)
                        Dim iYear As Boolean = False, iCurrentYear As Integer = CInt(.YearID)

                        ' A per-year total row is added after the last row of a year that has more
                        ' than one row. That is when the previous row has the same year and either
                        ' this is the final row or the next row's year differs. For 2001 TeamA,
                        ' 2001 TeamB, 2002 TeamB, the total for 2001 comes right after the TeamB
                        ' 2001 row.
                        If UBound(tIndex) > 1 And i <> 1 Then
                            If i = UBound(tIndex) Then
                                If glEncUID(glEncData.PlayerID).YearStatFNew(tIndex(i - 1)).YearID = iCurrentYear Then iYear = True
                            Else
                                If glEncUID(glEncData.PlayerID).YearStatFNew(tIndex(i - 1)).YearID = iCurrentYear And glEncUID(glEncData.PlayerID).YearStatFNew(tIndex(i + 1)).YearID <> iCurrentYear Then iYear = True
                            End If
                        End If
                        If iYear = True Then
                            For k As Integer = 0 To glEncUID(glEncData.PlayerID).YearStatFNew.Count - 1
                                With glEncUID(glEncData.PlayerID).YearStatFNew(k)
                                    ' The total is the TeamID 0 row for the same year, position
                                    ' and mode, written italic and labelled with the year.
                                    If .YearID = iCurrentYear And .TeamID = 0 And .PosID = iT And .bPlayoff = glEncyclopedia.Playoff Then
                                        AddEncPlayerHTMLStatLineDetailF("TOTAL", CInt(.YearID), glSeasonW.g_EncPlayerDetail.RowDefinitions.Count - 1, glEncStatsPY_F(.StatID).ReplayStats, False, True, False)
                                    End If
                                End With
                            Next k

                        End If
                    End With
                Next i
                ' The position total is only written when the position has more than one season
                ' row. Passing 0 as the year makes the writer print "Total" in that column.
                If iRows2 > 1 Then
                    Dim ssText() As String = Split("Pitcher*Catcher*1st Base*2nd Base*3rd Base*Shortstop*Left Field*Center Field*Right Field", "*")
                    If glEncyclopedia.Playoff = True Then
                        AddEncPlayerHTMLStatLineDetailF(UCase(ssText(iT - 1)), 0, glSeasonW.g_EncPlayerDetail.RowDefinitions.Count - 1, glEncStatsP_F(glEncUID(glEncData.PlayerID).FieldStatP(iT)).ReplayStats, True, False, False)
                    Else
                        AddEncPlayerHTMLStatLineDetailF(UCase(ssText(iT - 1)), 0, glSeasonW.g_EncPlayerDetail.RowDefinitions.Count - 1, glEncStatsP_F(glEncUID(glEncData.PlayerID).FieldStatR(iT)).ReplayStats, True, False, False)
                    End If
                End If

                ' Real-world figures are only shown for regular-season pages, and only when the
                ' encyclopedia has them. They use the RealStats array of the same career record,
                ' and the true last argument prints innings as whole numbers.
                If glEncyclopedia.Playoff = False And glEncyclopedia.NoRealStats = False Then
                    AddEncPlayerHTMLStatLineDetailF("REAL", -1, glSeasonW.g_EncPlayerDetail.RowDefinitions.Count - 1, glEncStatsP_F(glEncUID(glEncData.PlayerID).FieldStatR(iT)).RealStats, False, True, True)
                End If
            End If

        Next
        ' A career row is written only when at least two positions produced a block. Passing -1
        ' leaves its year cell empty.
        If iRows > 1 Then
            If glEncyclopedia.Playoff = True Then
                AddEncPlayerHTMLStatLineDetailF("CAREER", -1, glSeasonW.g_EncPlayerDetail.RowDefinitions.Count - 1, glEncStatsP_F(glEncUID(glEncData.PlayerID).FieldStatP(0)).ReplayStats, True, False, False)
            Else
                AddEncPlayerHTMLStatLineDetailF("CAREER", -1, glSeasonW.g_EncPlayerDetail.RowDefinitions.Count - 1, glEncStatsP_F(glEncUID(glEncData.PlayerID).FieldStatR(0)).ReplayStats, True, False, False)
            End If
            If glEncyclopedia.Playoff = False And glEncyclopedia.NoRealStats = False Then
                AddEncPlayerHTMLStatLineDetailF("REAL", -1, glSeasonW.g_EncPlayerDetail.RowDefinitions.Count - 1, glEncStatsP_F(glEncUID(glEncData.PlayerID).FieldStatR(0)).RealStats, False, True, True)
            End If
        End If
        glWebSR.Write("</tbody>" & vbCr) : glWebSR.Write("</table>" & vbCr)
        Div_Footer_Box(glWebSR)
    End Sub
    ''' <summary>
    ''' Year-by-year batting: season rows by team in year order, per-year totals for split seasons,
    ''' then one total per team and a career line when the player had more than one team total.
    ''' </summary>
    Public Sub ShowEncPlayerHTMLBatting()

        Column_Header_Box("franchiseheaderrow", "", glWebSR)
        AddEncHTMLHeader("BATTING YEAR-BY-YEAR" & UCase(fGetRP()))
        Div_Footer_Box(glWebSR)
        Column_Header_Box("stattable", "", glWebSR)

        glWebSR.Write("<table padding=5px " & fClassName("hot_new") & " width=" & Chr(34) & "100%" & Chr(34) & " border=" & Chr(34) & "0" & Chr(34) & " cellspacing=" & Chr(34) & "2" & Chr(34) & ">" & vbCr)
        glWebSR.Write("<thead>" & vbCr)
        glWebSR.Write("</thead>" & vbCr)
        glWebSR.Write("<tbody>" & vbCr)

        AddEncHTMLPlayerBatHeaderDetail()
        ' Slot 0 of tIndex is a placeholder; matching season rows go into slots 1 to UBound, and
        ' both loops below start at 1.
        Dim tIndex(0) As Integer
        For i As Integer = 0 To glEncUID(glEncData.PlayerID).YearStatBNew.Count - 1
            With glEncUID(glEncData.PlayerID).YearStatBNew(i)
                If .TeamID > 0 And .YearID > 0 And .bPlayoff = glEncyclopedia.Playoff Then
                    ReDim Preserve tIndex(UBound(tIndex) + 1)
                    tIndex(UBound(tIndex)) = i
                End If
            End With
        Next i

        Dim bFound As Boolean = False
        ' Bubble sort by year, ascending, over slots 1 and up, until a pass makes no swap.
        While bFound = False
            bFound = True
            For i As Integer = 1 To UBound(tIndex) - 1
                If glEncUID(glEncData.PlayerID).YearStatBNew(tIndex(i)).YearID > glEncUID(glEncData.PlayerID).YearStatBNew(tIndex(i + 1)).YearID Then
                    bFound = False
                    Dim iTmp As Integer
                    iTmp = tIndex(i)
                    tIndex(i) = tIndex(i + 1)
                    tIndex(i + 1) = iTmp
                End If
            Next i
        End While

        Dim iRows As Integer = 0

        For i As Integer = 1 To UBound(tIndex)

            With glEncUID(glEncData.PlayerID).YearStatBNew(tIndex(i))
                Dim iHRows As Integer = CInt(.YearID)
                ' Repeats of a year get -1, so the year shows only on the first row of that year.
                If i > 1 Then If glEncUID(glEncData.PlayerID).YearStatBNew(tIndex(i - 1)).YearID = iHRows Then iHRows = -1


                AddEncPlayerHTMLStatLineDetail(glEncTeams(CInt(.TeamID)).Name, iHRows, glSeasonW.g_EncPlayerDetail.RowDefinitions.Count - 1, glEncStatsPY_B(.StatID).ReplayStats, False, False)
                Dim iYear As Boolean = False, iCurrentYear As Integer = CInt(.YearID)

                ' A year with two or more teams gets an italic TOTAL row after its last team row.
                ' The TOTAL row is the TeamID 0 entry for that year and mode, labelled with the
                ' year.
                If UBound(tIndex) > 1 And i <> 1 Then
                    If i = UBound(tIndex) Then
                        If glEncUID(glEncData.PlayerID).YearStatBNew(tIndex(i - 1)).YearID = iCurrentYear Then iYear = True
                    Else
                        If glEncUID(glEncData.PlayerID).YearStatBNew(tIndex(i - 1)).YearID = iCurrentYear And glEncUID(glEncData.PlayerID).YearStatBNew(tIndex(i + 1)).YearID <> iCurrentYear Then iYear = True
                    End If
                End If


                If iYear = True Then
                    For k As Integer = 0 To glEncUID(glEncData.PlayerID).YearStatBNew.Count - 1
                        With glEncUID(glEncData.PlayerID).YearStatBNew(k)
                            If .YearID = iCurrentYear And .TeamID = 0 And .bPlayoff = glEncyclopedia.Playoff Then
                                AddEncPlayerHTMLStatLineDetail("TOTAL", CInt(.YearID), glSeasonW.g_EncPlayerDetail.RowDefinitions.Count - 1, glEncStatsPY_B(.StatID).ReplayStats, False, True)
                            End If
                        End With
                    Next k
                End If


            End With
        Next i
        ' Team totals are only listed when there is more than one season row. With a single season
        ' the one row already shows everything.
        If UBound(tIndex) > 1 Then
            ' One flag per team index, so each team's total is written once, in the order the team
            ' first appears in the season list.
            Dim bTemp(glEncTeams.Count - 1) As Boolean

            For i As Integer = 0 To glEncUID(glEncData.PlayerID).YearStatBNew.Count - 1
                With glEncUID(glEncData.PlayerID).YearStatBNew(i)
                    If .TeamID > 0 And .YearID > 0 And Not bTemp(.TeamID) And .bPlayoff = glEncyclopedia.Playoff Then

                        bTemp(.TeamID) = True
                        For k As Integer = 0 To glEncUID(glEncData.PlayerID).YearStatBNew.Count - 1
                            With glEncUID(glEncData.PlayerID).YearStatBNew(k)
                                ' A team's total is its row with YearID 0 in the same mode. Year 0
                                ' makes the writer print "Total" in the year column, and the row
                                ' is bold.
                                If .TeamID = glEncUID(glEncData.PlayerID).YearStatBNew(i).TeamID And .YearID = 0 And .bPlayoff = glEncyclopedia.Playoff Then
                                    AddEncPlayerHTMLStatLineDetail(glEncTeams(.TeamID).Name, .YearID, glSeasonW.g_EncPlayerDetail.RowDefinitions.Count - 1, glEncStatsPY_B(.StatID).ReplayStats, True, False)
                                    If glEncyclopedia.Playoff = False And glEncyclopedia.NoRealStats = False Then
                                        AddEncPlayerHTMLStatLineDetail("REAL", -1, glSeasonW.g_EncPlayerDetail.RowDefinitions.Count - 1, glEncStatsPY_B(.StatID).RealStats, False, True)
                                    End If
                                    ' Counts team total rows; the career line below needs at least
                                    ' two.
                                    iRows = iRows + 1
                                End If
                            End With
                        Next
                    End If
                End With
            Next

        End If
        ' The Career line comes from the player's career batting record, not from a sum of the
        ' team rows, and is followed in regular-season pages by the real-stats line when the
        ' encyclopedia has them.
        If iRows > 1 Then
            If glEncyclopedia.Playoff = True Then
                AddEncPlayerHTMLStatLineDetail("Career", 0, glSeasonW.g_EncPlayerDetail.RowDefinitions.Count - 1, glEncStatsP_B(glEncUID(glEncData.PlayerID).BatStatP(0)).ReplayStats, True, False)
            Else
                AddEncPlayerHTMLStatLineDetail("Career", 0, glSeasonW.g_EncPlayerDetail.RowDefinitions.Count - 1, glEncStatsP_B(glEncUID(glEncData.PlayerID).BatStatR(0)).ReplayStats, True, False)
            End If
            If glEncyclopedia.NoRealStats = False And glEncyclopedia.Playoff = False Then
                AddEncPlayerHTMLStatLineDetail("REAL", -1, glSeasonW.g_EncPlayerDetail.RowDefinitions.Count - 1, glEncStatsP_B(glEncUID(glEncData.PlayerID).BatStatR(0)).RealStats, False, True)
            End If

        End If

        glWebSR.Write("</tbody>" & vbCr) : glWebSR.Write("</table>" & vbCr)
        Div_Footer_Box(glWebSR)

    End Sub
    ''' <summary>
    ''' Year-by-year pitching, built the same way as batting: season rows in year order, per-year
    ''' totals, team totals, then a career line when there are at least two team totals.
    ''' </summary>
    Public Sub ShowEncPlayerHTMLPitching()


        Column_Header_Box("franchiseheaderrow", "", glWebSR)
        AddEncHTMLHeader("PITCHING YEAR-BY-YEAR" & UCase(fGetRP()))
        Div_Footer_Box(glWebSR)
        Column_Header_Box("stattable", "", glWebSR)

        glWebSR.Write("<table padding=5px " & fClassName("hot_new") & " width=" & Chr(34) & "100%" & Chr(34) & " border=" & Chr(34) & "0" & Chr(34) & " cellspacing=" & Chr(34) & "2" & Chr(34) & ">" & vbCr)
        glWebSR.Write("<thead>" & vbCr)
        glWebSR.Write("</thead>" & vbCr)
        glWebSR.Write("<tbody>" & vbCr)

        AddEncHTMLPlayerPitchHeaderDetail()

        Dim tIndex(0) As Integer
        For i As Integer = 0 To glEncUID(glEncData.PlayerID).YearStatPNew.Count - 1
            With glEncUID(glEncData.PlayerID).YearStatPNew(i)
                ' Pitching season rows must also have FranchiseID 0, on top of the team, year and
                ' mode checks used for batting.
                If .TeamID > 0 And .YearID > 0 And .FranchiseID = 0 And .bPlayoff = glEncyclopedia.Playoff Then
                    ReDim Preserve tIndex(UBound(tIndex) + 1)
                    tIndex(UBound(tIndex)) = i
                End If
            End With
        Next i
        Dim iRows As Integer = 0

        Dim bFound As Boolean = False
        ' Bubble sort of slots 1 and up by year, ascending, repeated until no pass swaps.
        While bFound = False
            bFound = True
            For i As Integer = 1 To UBound(tIndex) - 1
                If glEncUID(glEncData.PlayerID).YearStatPNew(tIndex(i)).YearID > glEncUID(glEncData.PlayerID).YearStatPNew(tIndex(i + 1)).YearID Then
                    bFound = False
                    Dim iTmp As Integer
                    iTmp = tIndex(i)
                    tIndex(i) = tIndex(i + 1)
                    tIndex(i + 1) = iTmp
                End If
            Next i
        End While

        For i As Integer = 1 To UBound(tIndex)

            With glEncUID(glEncData.PlayerID).YearStatPNew(tIndex(i))
                Dim iHRows As Integer = CInt(.YearID)
                ' Only the first row of a year shows the year; repeats pass -1 for an empty cell.
                If i > 1 Then If glEncUID(glEncData.PlayerID).YearStatPNew(tIndex(i - 1)).YearID = iHRows Then iHRows = -1
                AddEncPlayerHTMLStatLineDetailP(glEncTeams(.TeamID).Name, iHRows, glSeasonW.g_EncPlayerDetail.RowDefinitions.Count - 1, glEncStatsPY_P(.StatID).ReplayStats, False, False)
                Dim iYear As Boolean = False, iCurrentYear As Integer = CInt(.YearID)

                If UBound(tIndex) > 1 And i <> 1 Then
                    If i = UBound(tIndex) Then
                        If glEncUID(glEncData.PlayerID).YearStatPNew(tIndex(i - 1)).YearID = iCurrentYear Then iYear = True
                    Else
                        If glEncUID(glEncData.PlayerID).YearStatPNew(tIndex(i - 1)).YearID = iCurrentYear And glEncUID(glEncData.PlayerID).YearStatPNew(tIndex(i + 1)).YearID <> iCurrentYear Then iYear = True
                    End If
                End If
                If iYear = True Then
                    For k As Integer = 0 To glEncUID(glEncData.PlayerID).YearStatPNew.Count - 1
                        With glEncUID(glEncData.PlayerID).YearStatPNew(k)
                            If .YearID = iCurrentYear And .TeamID = 0 And .bPlayoff = glEncyclopedia.Playoff Then
                                ' The per-year total row is labelled "Total" with an empty year
                                ' cell, where batting shows the year instead.
                                AddEncPlayerHTMLStatLineDetailP("Total", -1, glSeasonW.g_EncPlayerDetail.RowDefinitions.Count - 1, glEncStatsPY_P(.StatID).ReplayStats, False, True)

                            End If
                        End With
                    Next k
                End If
            End With
        Next i

        ' Team totals and the career line are both inside this block, so a single-season pitcher
        ' gets neither.
        If UBound(tIndex) > 1 Then
            Dim bTemp(glEncTeams.Count - 1) As Boolean

            For i As Integer = 0 To glEncUID(glEncData.PlayerID).YearStatPNew.Count - 1
                With glEncUID(glEncData.PlayerID).YearStatPNew(i)
                    If .TeamID > 0 And .YearID > 0 And Not bTemp(.TeamID) And .bPlayoff = glEncyclopedia.Playoff Then
                        bTemp(.TeamID) = True
                        For k As Integer = 0 To glEncUID(glEncData.PlayerID).YearStatPNew.Count - 1
                            With glEncUID(glEncData.PlayerID).YearStatPNew(k)
                                ' The team's total is its YearID 0 row in the current mode,
                                ' written bold with "Total" in the year column.
                                If .TeamID = glEncUID(glEncData.PlayerID).YearStatPNew(i).TeamID And .YearID = 0 And .bPlayoff = glEncyclopedia.Playoff Then
                                    AddEncPlayerHTMLStatLineDetailP(glEncTeams(.TeamID).Name, CInt(.YearID), glSeasonW.g_EncPlayerDetail.RowDefinitions.Count - 1, glEncStatsPY_P(.StatID).ReplayStats, True, False)
                                    If glEncyclopedia.Playoff = False And glEncyclopedia.NoRealStats = False Then
                                        AddEncPlayerHTMLStatLineDetailP("REAL", -1, glSeasonW.g_EncPlayerDetail.RowDefinitions.Count - 1, glEncStatsPY_P(.StatID).RealStats, False, True)
                                    End If
                                    iRows = iRows + 1
                                End If
                            End With
                        Next

                    End If
                End With
            Next

            ' The career line needs two or more team totals. In regular-season pages it is
            ' followed by the real-stats line unless the encyclopedia has none.
            If iRows > 1 Then
                If glEncyclopedia.Playoff = True Then
                    AddEncPlayerHTMLStatLineDetailP("CAREER", 0, glSeasonW.g_EncPlayerDetail.RowDefinitions.Count - 1, glEncStatsP_P(glEncUID(glEncData.PlayerID).PitchStatP(0)).ReplayStats, True, False)
                Else
                    AddEncPlayerHTMLStatLineDetailP("CAREER", 0, glSeasonW.g_EncPlayerDetail.RowDefinitions.Count - 1, glEncStatsP_P(glEncUID(glEncData.PlayerID).PitchStatR(0)).ReplayStats, True, False)
                    If glEncyclopedia.NoRealStats = False Then
                        AddEncPlayerHTMLStatLineDetailP("REAL", -1, glSeasonW.g_EncPlayerDetail.RowDefinitions.Count - 1, glEncStatsP_P(glEncUID(glEncData.PlayerID).PitchStatR(0)).RealStats, False, True)
                    End If
                End If
            End If
        End If

        glWebSR.Write("</tbody>" & vbCr) : glWebSR.Write("</table>" & vbCr)
        Div_Footer_Box(glWebSR)

    End Sub
    ''' <summary>
    ''' Career summary: batting by franchise, then pitching by franchise if the player has a career
    ''' pitching record, then fielding by position if there is a career fielding record. lYears
    ''' carries distinct-year counts across these tables.
    ''' </summary>
    Public Sub ShowEncPlayerHTMLSummary()

        Column_Header_Box("franchiseheaderrow", "", glWebSR)
        AddEncHTMLHeader("CAREER BATTING" & UCase(fGetRP()))
        Div_Footer_Box(glWebSR)
        Column_Header_Box("stattable", "", glWebSR)

        glWebSR.Write("<table padding=5px " & fClassName("hot_new") & " width=" & Chr(34) & "100%" & Chr(34) & " border=" & Chr(34) & "0" & Chr(34) & " cellspacing=" & Chr(34) & "2" & Chr(34) & ">" & vbCr)
        glWebSR.Write("<thead>" & vbCr)
        glWebSR.Write("</thead>" & vbCr)
        glWebSR.Write("<tbody>" & vbCr)

        ' The summary header uses the Franchise and Yrs columns, matching the name and year-count
        ' cells that AddEncPlayerHTMLStatLine writes.
        AddEncHTMLPlayerBatHeader()

        Dim lTotalRows As Integer
        Dim lYears As New System.Collections.ObjectModel.Collection(Of Integer)
        Dim lTotal As Integer
        Dim lYTTotal As Integer
        lTotalRows = 0
        With glEncUID(glEncData.PlayerID)

            ' Each franchise-total row of the current mode becomes one table row. The rows appear
            ' in the stored order of the franchise totals.
            For iH As Integer = 0 To .TeamStatBNew.Count - 1
                If .TeamStatBNew(iH).bPlayoff = glEncyclopedia.Playoff Then

                    Dim Franchise As Integer = .TeamStatBNew(iH).FranchiseID : lTotal = 0

                    For k As Integer = 0 To .YearStatBNew.Count - 1
                        ' lTotal counts season rows whose team belongs to this franchise, so a
                        ' season split between two teams of the same franchise counts twice.
                        ' lYears collects distinct years across all franchises for the Career row.
                        If glEncTeams(.YearStatBNew(k).TeamID).Franchise = Franchise And .YearStatBNew(k).YearID > 0 And .YearStatBNew(k).bPlayoff = glEncyclopedia.Playoff Then
                            lTotal = lTotal + 1
                            Dim bFound As Boolean = False
                            For ls As Integer = 0 To lYears.Count - 1
                                If .YearStatBNew(k).YearID = lYears(ls) Then bFound = True
                            Next
                            If Not bFound Then lYears.Add(.YearStatBNew(k).YearID)
                        End If
                    Next

                    lTotalRows = lTotalRows + 1
                    ' The franchise row's stats come from its own franchise-total record, found
                    ' through StatID in glEncStatsPT_B.
                    AddEncPlayerHTMLStatLine(glEncFranchise(Franchise).Name, lTotal, glSeasonW.g_EncPlayerDetail.RowDefinitions.Count - 1, glEncStatsPT_B(.TeamStatBNew(iH).StatID).ReplayStats, False, False)
                End If
            Next

            ' A Career line is only added when more than one franchise row was written. Its year
            ' count is the number of distinct years, not a sum of the franchise counts.
            If lTotalRows > 1 Then
                If glEncyclopedia.Playoff = True Then

                    AddEncPlayerHTMLStatLine("Career", lYears.Count, glSeasonW.g_EncPlayerDetail.RowDefinitions.Count - 1, glEncStatsP_B(.BatStatP(0)).ReplayStats, True, False)
                Else
                    AddEncPlayerHTMLStatLine("Career", lYears.Count, glSeasonW.g_EncPlayerDetail.RowDefinitions.Count - 1, glEncStatsP_B(.BatStatR(0)).ReplayStats, True, False)
                End If
            End If
            ' The real-stats line is written for regular-season pages whenever the encyclopedia
            ' has real stats, even when there is only one franchise row.
            If glEncyclopedia.Playoff = False And glEncyclopedia.NoRealStats = False Then
                AddEncPlayerHTMLStatLine("REAL", lYears.Count, glSeasonW.g_EncPlayerDetail.RowDefinitions.Count - 1, glEncStatsP_B(.BatStatR(0)).RealStats, False, True)
            End If

            ' The pitching table is written only when the player has a career pitching record for
            ' the current mode.
            lYTTotal = .PitchStatR(0) : If glEncyclopedia.Playoff = True Then lYTTotal = .PitchStatP(0)

        End With

        glWebSR.Write("</tbody>" & vbCr) : glWebSR.Write("</table>" & vbCr)
        Div_Footer_Box(glWebSR)


        If lYTTotal > 0 Then
            ' The year list is reset so the pitching Career and REAL rows count distinct pitching
            ' years only.
            lYears.Clear()
            lTotalRows = 0

            Column_Header_Box("franchiseheaderrow", "", glWebSR)
            AddEncHTMLHeader("CAREER PITCHING" & UCase(fGetRP()))
            Div_Footer_Box(glWebSR)
            Column_Header_Box("stattable", "", glWebSR)

            glWebSR.Write("<table padding=5px " & fClassName("hot_new") & " width=" & Chr(34) & "100%" & Chr(34) & " border=" & Chr(34) & "0" & Chr(34) & " cellspacing=" & Chr(34) & "2" & Chr(34) & ">" & vbCr)
            glWebSR.Write("<thead>" & vbCr)
            glWebSR.Write("</thead>" & vbCr)
            glWebSR.Write("<tbody>" & vbCr)

            AddEncHTMLPlayerPitchHeader()

            With glEncUID(glEncData.PlayerID)
                For iH As Integer = 0 To .TeamStatPNew.Count - 1
                    If .TeamStatPNew(iH).bPlayoff = glEncyclopedia.Playoff Then
                        Dim Franchise As Integer = .TeamStatPNew(iH).FranchiseID : lTotal = 0

                        For k As Integer = 0 To .YearStatPNew.Count - 1
                            ' Same counting as batting: season rows per franchise for the row, and
                            ' distinct years across franchises for the Career line.
                            If glEncTeams(.YearStatPNew(k).TeamID).Franchise = Franchise And .YearStatPNew(k).YearID > 0 And .YearStatPNew(k).bPlayoff = glEncyclopedia.Playoff Then
                                lTotal = lTotal + 1
                                Dim bFound As Boolean = False
                                For ls As Integer = 0 To lYears.Count - 1
                                    If .YearStatPNew(k).YearID = lYears(ls) Then bFound = True
                                Next
                                If Not bFound Then lYears.Add(.YearStatPNew(k).YearID)
                            End If
                        Next

                        lTotalRows = lTotalRows + 1
                        AddEncPlayerHTMLStatLineP(glEncFranchise(Franchise).Name, lTotal, glSeasonW.g_EncPlayerDetail.RowDefinitions.Count - 1, glEncStatsPT_P(.TeamStatPNew(iH).StatID).ReplayStats, False, False)
                    End If
                Next
                If lTotalRows > 1 Then
                    If glEncyclopedia.Playoff = True Then
                        AddEncPlayerHTMLStatLineP("Career", lYears.Count, glSeasonW.g_EncPlayerDetail.RowDefinitions.Count - 1, glEncStatsP_P(.PitchStatP(0)).ReplayStats, True, False)

                    Else
                        AddEncPlayerHTMLStatLineP("Career", lYears.Count, glSeasonW.g_EncPlayerDetail.RowDefinitions.Count - 1, glEncStatsP_P(.PitchStatR(0)).ReplayStats, True, False)
                    End If
                End If
                If glEncyclopedia.Playoff = False And glEncyclopedia.NoRealStats = False Then
                    AddEncPlayerHTMLStatLineP("REAL", lYears.Count, glSeasonW.g_EncPlayerDetail.RowDefinitions.Count - 1, glEncStatsP_P(.PitchStatR(0)).RealStats, False, True)
                End If

                glWebSR.Write("</tbody>" & vbCr) : glWebSR.Write("</table>" & vbCr)
                Div_Footer_Box(glWebSR)
            End With
        End If


        ' Taken before lYears is cleared. It is the distinct pitching-year count when the pitching
        ' table was written, and the distinct batting-year count otherwise. The fielding TOTAL and
        ' REAL rows show this number.
        lTotal = lYears.Count
        Dim iTotal As Integer
        With glEncUID(glEncData.PlayerID)
            ' A zero career fielding index means there is no fielding record in this mode, and the
            ' table is left out.
            iTotal = .FieldStatR(0) : If glEncyclopedia.Playoff = True Then iTotal = .FieldStatP(0)

            If iTotal > 0 Then
                lYears.Clear()
                lTotalRows = 0
                Column_Header_Box("franchiseheaderrow", "", glWebSR)
                AddEncHTMLHeader("CAREER FIELDING" & UCase(fGetRP()))
                Div_Footer_Box(glWebSR)
                Column_Header_Box("stattable", "", glWebSR)

                glWebSR.Write("<table padding=5px " & fClassName("hot_new") & " width=" & Chr(34) & "100%" & Chr(34) & " border=" & Chr(34) & "0" & Chr(34) & " cellspacing=" & Chr(34) & "2" & Chr(34) & ">" & vbCr)
                glWebSR.Write("<thead>" & vbCr)
                glWebSR.Write("</thead>" & vbCr)
                glWebSR.Write("<tbody>" & vbCr)

                AddEncHTMLPlayerFieldHeader()

                For iT As Integer = 1 To 9
                    Dim ssText() As String = Split("Pitcher*Catcher*1st Base*2nd Base*3rd Base*Shortstop*Left Field*Center Field*Right Field", "*")
                    ' Each position with a career fielding record gets a row. Its year count is
                    ' the number of per-year total rows (TeamID 0) for that position.
                    iTotal = .FieldStatR(iT)
                    If glEncyclopedia.Playoff = True Then iTotal = .FieldStatP(iT)
                    If iTotal > 0 Then
                        lYears.Clear()
                        Dim tYears As Integer = 0
                        For i As Integer = 0 To .YearStatFNew.Count - 1
                            With .YearStatFNew(i)
                                If .PosID = iT And .YearID > 0 And .TeamID = 0 And .bPlayoff = glEncyclopedia.Playoff Then
                                    tYears = tYears + 1
                                    Dim bb As Boolean = False
                                    For k As Integer = 0 To lYears.Count - 1
                                        If .YearID = lYears(k) Then bb = True
                                    Next k
                                    If Not bb Then lYears.Add(.YearID)
                                End If
                            End With
                        Next
                        lTotalRows = lTotalRows + 1
                        If glEncyclopedia.Playoff = True Then
                            AddEncPlayerHTMLStatLineF(ssText(iT - 1), tYears, glSeasonW.g_EncPlayerDetail.RowDefinitions.Count - 1, glEncStatsP_F(.FieldStatP(iT)).ReplayStats, False, False, False)
                        Else
                            AddEncPlayerHTMLStatLineF(ssText(iT - 1), tYears, glSeasonW.g_EncPlayerDetail.RowDefinitions.Count - 1, glEncStatsP_F(.FieldStatR(iT)).ReplayStats, False, False, False)
                        End If
                    End If
                Next

                ' The TOTAL row needs at least two position rows. It uses the overall career
                ' fielding record at index 0 and the year count saved above.
                If lTotalRows > 1 Then
                    Dim tYears As Integer = 0
                    For i As Integer = 0 To .YearStatFNew.Count - 1
                        With .YearStatFNew(i)
                            If .PosID = 0 And .YearID > 0 And .TeamID = 0 And Not (.bPlayoff = glEncyclopedia.Playoff) Then
                                tYears = tYears + 1
                            End If
                        End With
                    Next
                    If glEncyclopedia.Playoff = True Then
                        AddEncPlayerHTMLStatLineF("TOTAL", lTotal, glSeasonW.g_EncPlayerDetail.RowDefinitions.Count - 1, glEncStatsP_F(.FieldStatP(0)).ReplayStats, True, False, False)

                    Else
                        AddEncPlayerHTMLStatLineF("TOTAL", lTotal, glSeasonW.g_EncPlayerDetail.RowDefinitions.Count - 1, glEncStatsP_F(.FieldStatR(0)).ReplayStats, True, False, False)
                    End If
                End If
                If glEncyclopedia.Playoff = False And glEncyclopedia.NoRealStats = False Then
                    AddEncPlayerHTMLStatLineF("REAL", lTotal, glSeasonW.g_EncPlayerDetail.RowDefinitions.Count - 1, glEncStatsP_F(.FieldStatR(0)).RealStats, False, True, True)
                End If

                glWebSR.Write("</tbody>" & vbCr) : glWebSR.Write("</table>" & vbCr)
                Div_Footer_Box(glWebSR)
            End If
        End With

    End Sub
    ''' <summary>
    ''' Writes one pitching row for the career summary: name, year count, then 25 stat cells in the
    ''' order of AddEncHTMLPlayerPitchHeader. Bold rows get the borderbottom3 class and strong text.
    ''' Italic is only applied when bold is false.
    ''' </summary>
    Public Sub AddEncPlayerHTMLStatLineP(ByVal Name As String, ByVal iYears As Integer, ByVal iRow As Integer, ByVal Stats() As Single, Optional bBold As Boolean = False, Optional bItalic As Boolean = False)
        Dim sStyle As String = ""
        If bBold = True Then sStyle = "B"
        If bItalic = True Then sStyle = sStyle & "I"
        If bBold = True Then
            glWebSR.Write("<tr " & fClassName("borderbottom3") & ">")
        Else
            glWebSR.Write("<tr " & fClassName("borderbottom") & ">")
        End If
        If bBold = True Then
            glWebSR.Write("<td align=left><strong>" & Name & "</strong></td>" & vbCr)
            glWebSR.Write("<td align=right><strong>" & CStr(iYears) & "</strong></td>" & vbCr)
        ElseIf bItalic = True Then
            glWebSR.Write("<td align=left><i>" & Name & "</i></td>" & vbCr)
            glWebSR.Write("<td align=right><i>" & CStr(iYears) & "</i></td>" & vbCr)
        Else
            glWebSR.Write("<td align=left>" & Name & "</td>" & vbCr)
            glWebSR.Write("<td align=right>" & CStr(iYears) & "</td>" & vbCr)
        End If

        ' Index 2 (W-L%) gets three decimals; index 3 (ERA) and 22 to 24 (WHIP, K/BB, K/9) get
        ' two; all other cells use the general format.
        For N As Integer = 0 To 24
            Dim sText As String = Format(Stats(N), "")
            Select Case N
                Case 2
                    sText = Format(Stats(N), "###.000")
                Case 10
                    ' Innings are stored as thirds and shown as whole innings plus a digit for the
                    ' thirds left over. 20 gives Base 6 and Extra 2, so "6.2"; 21 gives "7.0".
                    Dim Base As Integer = Int(Stats(N) / 3), Extra As Integer = Stats(N) - (Base * 3)
                    sText = Format(Base + (Extra / 10), "###0.0")
                Case 3, 22, 23, 24
                    sText = Format(Stats(N), "#0.00")
            End Select
            If bBold = True Then
                glWebSR.Write("<td align=right><strong>" & sText & "</strong></td>" & vbCr)
            ElseIf bItalic = True Then
                glWebSR.Write("<td align=right><i>" & sText & "</i></td>" & vbCr)
            Else
                glWebSR.Write("<td align=right>" & sText & "</td>" & vbCr)
            End If
        Next

        glWebSR.Write("</tr>")

    End Sub
    ''' <summary>
    ''' Writes one fielding row for the career summary: name, year count and 15 cells from G to PKO,
    ''' matching AddEncHTMLPlayerFieldHeader. That header adds nine blank cells after its labels, so
    ''' it has more cells than these rows.
    ''' </summary>
    Public Sub AddEncPlayerHTMLStatLineF(ByVal Name As String, ByVal iYears As Integer, ByVal iRow As Integer, ByVal Stats() As Single, Optional bBold As Boolean = False, Optional bItalic As Boolean = False, Optional bReal As Boolean = False)
        Dim sStyle As String = ""
        If bBold = True Then sStyle = "B"
        If bItalic = True Then sStyle = sStyle & "I"

        If bBold = True Then
            glWebSR.Write("<tr " & fClassName("borderbottom3") & ">")
        Else
            glWebSR.Write("<tr " & fClassName("borderbottom") & ">")
        End If

        If bBold = True Then
            glWebSR.Write("<td align=left><strong>" & Name & "</strong></td>" & vbCr)
            glWebSR.Write("<td align=right><strong>" & CStr(iYears) & "</strong></td>" & vbCr)
        ElseIf bItalic = True Then
            glWebSR.Write("<td align=left><i>" & Name & "</i></td>" & vbCr)
            glWebSR.Write("<td align=right><i>" & CStr(iYears) & "</i></td>" & vbCr)
        Else
            glWebSR.Write("<td align=left>" & Name & "</td>" & vbCr)
            glWebSR.Write("<td align=right>" & CStr(iYears) & "</td>" & vbCr)
        End If

        Dim N As Integer
        For N = 0 To 14
            Dim sText As String = Format(Stats(N), "")
            Select Case N
                Case 2
                    ' Replay innings go through the thirds conversion and are then formatted with
                    ' no decimal: 20 becomes 6.2 and is printed as 6. Real-stats rows (bReal) skip
                    ' the conversion and print the stored value as a whole number.
                    Dim Base As Integer = Int(Stats(N) / 3), Extra As Integer = Stats(N) - (Base * 3)
                    sText = Format(Base + (Extra / 10), "###0")
                    If bReal = True Then sText = Format(Stats(N), "####0")
                ' Index 9 (FP) gets three decimals; 10 and 11 (RF9 and RFg) get two.
                Case 9
                    sText = Format(Stats(N), "#.000")
                Case 10, 11
                    sText = Format(Stats(N), "#0.00")
            End Select

            If bBold = True Then
                glWebSR.Write("<td align=right><strong>" & sText & "</strong></td>" & vbCr)
            ElseIf bItalic = True Then
                glWebSR.Write("<td align=right><i>" & sText & "</i></td>" & vbCr)
            Else
                glWebSR.Write("<td align=right>" & sText & "</td>" & vbCr)
            End If
        Next
        glWebSR.Write("</tr>")
    End Sub
    ''' <summary>
    ''' Writes one year-by-year batting row. The year column uses a code: 0 prints "Total", a
    ''' positive value prints the year, and a negative value leaves the cell empty. Callers pass -1
    ''' for repeated years and for lines that need no year.
    ''' </summary>
    Public Sub AddEncPlayerHTMLStatLineDetail(Name As String, iYears As Integer, iRow As Integer, ByVal Stats() As Single, Optional bBold As Boolean = False, Optional bItalic As Boolean = False)
        Dim sStyle As String = ""
        If bBold = True Then sStyle = "B"
        If bItalic = True Then sStyle = sStyle & "I"

        If bBold = True Then
            glWebSR.Write("<tr " & fClassName("borderbottom3") & ">")
        Else
            glWebSR.Write("<tr " & fClassName("borderbottom") & ">")
        End If


        If bBold = True Then
            glWebSR.Write("<td align=left><strong>" & Name & "</strong></td>" & vbCr)
            If iYears = 0 Then
                glWebSR.Write("<td align=right><strong>" & "Total" & "</strong></td>" & vbCr)
            ElseIf iYears > 0 Then
                glWebSR.Write("<td align=right><strong>" & CStr(iYears) & "</strong></td>" & vbCr)
            Else
                glWebSR.Write("<td align=right><strong>" & "</strong></td>" & vbCr)
            End If
        ElseIf bItalic = True Then
            glWebSR.Write("<td align=left><i>" & Name & "</i></td>" & vbCr)
            If iYears = 0 Then
                glWebSR.Write("<td align=right><i>" & "Total" & "</i></td>" & vbCr)
            ElseIf iYears > 0 Then
                glWebSR.Write("<td align=right><i>" & CStr(iYears) & "</i></td>" & vbCr)
            Else
                glWebSR.Write("<td align=right><i>" & "</i></td>" & vbCr)
            End If
        Else
            glWebSR.Write("<td align=left>" & Name & "</td>" & vbCr)
            If iYears = 0 Then
                glWebSR.Write("<td align=right>Total</td>" & vbCr)
            ElseIf iYears > 0 Then
                glWebSR.Write("<td align=right>" & CStr(iYears) & "</td>" & vbCr)
            Else
                glWebSR.Write("<td align=right>" & "</td>" & vbCr)
            End If
        End If

        ' 23 stat cells in the order of AddEncHTMLPlayerBatHeaderDetail after Year. Indexes 13 to
        ' 16 (BA, OBP, SLG and OPS) get three decimals.
        For N = 0 To 22
            Dim sText As String = Format(Stats(N), "")
            Select Case N
                Case 13 To 16
                    sText = Format(Stats(N), "##.000")
            End Select

            If bBold = True Then
                glWebSR.Write("<td align=right><strong>" & sText & "</strong></td>" & vbCr)
            ElseIf bItalic = True Then
                glWebSR.Write("<td align=right><i>" & sText & "</i></td>" & vbCr)
            Else
                glWebSR.Write("<td align=right>" & sText & "</td>" & vbCr)
            End If
        Next
        glWebSR.Write("</tr>")
    End Sub
    ''' <summary>
    ''' Writes one year-by-year pitching row. It uses the same year-column code as the batting
    ''' detail row (0 "Total", positive year, negative blank) and the same 25-cell formatting as the
    ''' summary pitching row.
    ''' </summary>
    Public Sub AddEncPlayerHTMLStatLineDetailP(Name As String, iYears As Integer, iRow As Integer, ByVal Stats() As Single, Optional bBold As Boolean = False, Optional bItalic As Boolean = False)
        Dim sStyle As String = ""
        If bBold = True Then sStyle = "B"
        If bItalic = True Then sStyle = sStyle & "I"

        If bBold = True Then
            glWebSR.Write("<tr " & fClassName("borderbottom3") & ">")
        Else
            glWebSR.Write("<tr " & fClassName("borderbottom") & ">")
        End If


        If bBold = True Then
            glWebSR.Write("<td align=left><strong>" & Name & "</strong></td>" & vbCr)
            If iYears = 0 Then
                glWebSR.Write("<td align=right><strong>" & "Total" & "</strong></td>" & vbCr)
            ElseIf iYears > 0 Then
                glWebSR.Write("<td align=right><strong>" & CStr(iYears) & "</strong></td>" & vbCr)
            Else
                glWebSR.Write("<td align=right><strong>" & "</strong></td>" & vbCr)
            End If
        ElseIf bItalic = True Then
            glWebSR.Write("<td align=left><i>" & Name & "</i></td>" & vbCr)
            If iYears = 0 Then
                glWebSR.Write("<td align=right><i>" & "Total" & "</i></td>" & vbCr)
            ElseIf iYears > 0 Then
                glWebSR.Write("<td align=right><i>" & CStr(iYears) & "</i></td>" & vbCr)
            Else
                glWebSR.Write("<td align=right><i>" & "</i></td>" & vbCr)
            End If
        Else
            glWebSR.Write("<td align=left>" & Name & "</td>" & vbCr)
            If iYears = 0 Then
                glWebSR.Write("<td align=right>Total</td>" & vbCr)
            ElseIf iYears > 0 Then
                glWebSR.Write("<td align=right>" & CStr(iYears) & "</td>" & vbCr)
            Else
                glWebSR.Write("<td align=right>" & "</td>" & vbCr)
            End If
        End If

        For N = 0 To 24
            Dim sText As String = Format(Stats(N), "")
            Select Case N
                Case 2
                    sText = Format(Stats(N), "###.000")
                Case 10
                    ' Thirds of innings to the display form: 31 gives 10 whole innings and 1
                    ' third, shown as "10.1".
                    Dim Base As Integer = Int(Stats(N) / 3), Extra As Integer = Stats(N) - (Base * 3)
                    sText = Format(Base + (Extra / 10), "###0.0")
                Case 3, 22, 23, 24
                    sText = Format(Stats(N), "#0.00")
            End Select

            If bBold = True Then
                glWebSR.Write("<td align=right><strong>" & sText & "</strong></td>" & vbCr)
            ElseIf bItalic = True Then
                glWebSR.Write("<td align=right><i>" & sText & "</i></td>" & vbCr)
            Else
                glWebSR.Write("<td align=right>" & sText & "</td>" & vbCr)
            End If
        Next
        glWebSR.Write("</tr>")
    End Sub
    ''' <summary>
    ''' Writes one year-by-year fielding row. The year column follows the detail-row code, and the
    ''' 15 cells use the same formats as the summary fielding row, including whole-number innings
    ''' and the raw value for real-stats rows.
    ''' </summary>
    Public Sub AddEncPlayerHTMLStatLineDetailF(Name As String, iYears As Integer, iRow As Integer, ByVal Stats() As Single, Optional bBold As Boolean = False, Optional bItalic As Boolean = False, Optional bReal As Boolean = False)
        Dim sStyle As String = ""
        If bBold = True Then sStyle = "B"
        If bItalic = True Then sStyle = sStyle & "I"

        If bBold = True Then
            glWebSR.Write("<tr " & fClassName("borderbottom3") & ">")
        Else
            glWebSR.Write("<tr " & fClassName("borderbottom") & ">")
        End If


        If bBold = True Then
            glWebSR.Write("<td align=left><strong>" & Name & "</strong></td>" & vbCr)
            If iYears = 0 Then
                glWebSR.Write("<td align=right><strong>" & "Total" & "</strong></td>" & vbCr)
            ElseIf iYears > 0 Then
                glWebSR.Write("<td align=right><strong>" & CStr(iYears) & "</strong></td>" & vbCr)
            Else
                glWebSR.Write("<td align=right><strong>" & "</strong></td>" & vbCr)
            End If
        ElseIf bItalic = True Then
            glWebSR.Write("<td align=left><i>" & Name & "</i></td>" & vbCr)
            If iYears = 0 Then
                glWebSR.Write("<td align=right><i>" & "Total" & "</i></td>" & vbCr)
            ElseIf iYears > 0 Then
                glWebSR.Write("<td align=right><i>" & CStr(iYears) & "</i></td>" & vbCr)
            Else
                glWebSR.Write("<td align=right><i>" & "</i></td>" & vbCr)
            End If
        Else
            glWebSR.Write("<td align=left>" & Name & "</td>" & vbCr)
            If iYears = 0 Then
                glWebSR.Write("<td align=right>Total</td>" & vbCr)
            ElseIf iYears > 0 Then
                glWebSR.Write("<td align=right>" & CStr(iYears) & "</td>" & vbCr)
            Else
                glWebSR.Write("<td align=right>" & "</td>" & vbCr)
            End If
        End If

        For N = 0 To 14
            Dim sText As String = Format(Stats(N), "")
            Select Case N
                Case 2
                    Dim Base As Integer = Int(Stats(N) / 3), Extra As Integer = Stats(N) - (Base * 3)
                    sText = Format(Base + (Extra / 10), "###0")
                    If bReal = True Then sText = Format(Stats(N), "####0")
                Case 9
                    sText = Format(Stats(N), "#.000")
                Case 10, 11
                    sText = Format(Stats(N), "#0.00")
            End Select

            If bBold = True Then
                glWebSR.Write("<td align=right><strong>" & sText & "</strong></td>" & vbCr)
            ElseIf bItalic = True Then
                glWebSR.Write("<td align=right><i>" & sText & "</i></td>" & vbCr)
            Else
                glWebSR.Write("<td align=right>" & sText & "</td>" & vbCr)
            End If
        Next
        glWebSR.Write("</tr>")
    End Sub

    ''' <summary>
    ''' Writes one batting split row: label, then 23 stat cells in the order of
    ''' AddEncHTMLPlayerBatHeaderSplit, with no year column. BA, OBP, SLG and OPS (13 to 16) get
    ''' three decimals.
    ''' </summary>
    Public Sub AddEncPlayerHTMLStatLineSplit(ByVal Name As String, ByVal iRow As Integer, ByVal Stats() As Single, Optional bBold As Boolean = False, Optional bItalic As Boolean = False, Optional ByVal iStart As Integer = 0)
        Dim sStyle As String = ""
        If bBold = True Then sStyle = "B"
        If bItalic = True Then sStyle = sStyle & "I"

        If bBold = True Then
            glWebSR.Write("<tr " & fClassName("borderbottom3") & ">")
        Else
            glWebSR.Write("<tr " & fClassName("borderbottom") & ">")
        End If
        If bBold = True Then
            glWebSR.Write("<td align=left><strong>" & Name & "</strong></td>" & vbCr)
        ElseIf bItalic = True Then
            glWebSR.Write("<td align=left><i>" & Name & "</i></td>" & vbCr)
        Else
            glWebSR.Write("<td align=left>" & Name & "</td>" & vbCr)
        End If


        For N = 0 To 22
            Dim sText As String = Format(Stats(N), "")
            Select Case N
                Case 13 To 16
                    sText = Format(Stats(N), "##.000")
            End Select

            If bBold = True Then
                glWebSR.Write("<td align=right><strong>" & sText & "</strong></td>" & vbCr)
            ElseIf bItalic = True Then
                glWebSR.Write("<td align=right><i>" & sText & "</i></td>" & vbCr)
            Else
                glWebSR.Write("<td align=right>" & sText & "</td>" & vbCr)
            End If
        Next

        glWebSR.Write("</tr>")

    End Sub

    ''' <summary>
    ''' Writes one pitching split row: label plus 25 cells. When bTrueSplit is set, columns 0 to 2
    ''' and 4 to 9 are written as empty cells rather than left out, so the rest of the row stays
    ''' under the right headings.
    ''' </summary>
    Public Sub AddEncPlayerHTMLStatLineSplitP(ByVal Name As String, ByVal iRow As Integer, ByVal Stats() As Single, Optional bBold As Boolean = False, Optional bItalic As Boolean = False, Optional ByVal iStart As Integer = 0, Optional ByVal bTrueSplit As Boolean = False)
        Dim sStyle As String = ""
        If bBold = True Then sStyle = "B"
        If bItalic = True Then sStyle = sStyle & "I"

        If bBold = True Then
            glWebSR.Write("<tr " & fClassName("borderbottom3") & ">")
        Else
            glWebSR.Write("<tr " & fClassName("borderbottom") & ">")
        End If
        If bBold = True Then
            glWebSR.Write("<td align=left><strong>" & Name & "</strong></td>" & vbCr)
        ElseIf bItalic = True Then
            glWebSR.Write("<td align=left><i>" & Name & "</i></td>" & vbCr)
        Else
            glWebSR.Write("<td align=left>" & Name & "</td>" & vbCr)
        End If


        For N = 0 To 24
            Dim bPrint As Boolean = True
            If bTrueSplit = True Then
                Select Case N
                    Case 0 To 2, 4 To 9
                        bPrint = False
                End Select
            End If
            If bPrint = True Then

                Dim sText As String = Format(Stats(N), "")
                Select Case N
                    Case 2
                        sText = Format(Stats(N), "###.000")
                    Case 10
                        ' Same thirds conversion as the other pitching writers: 14 gives "4.2".
                        Dim Base As Integer = Int(Stats(N) / 3), Extra As Integer = Stats(N) - (Base * 3)
                        sText = Format(Base + (Extra / 10), "###0.0")
                    Case 3, 22, 23, 24
                        sText = Format(Stats(N), "#0.00")
                End Select

                If bBold = True Then
                    glWebSR.Write("<td align=right><strong>" & sText & "</strong></td>" & vbCr)
                ElseIf bItalic = True Then
                    glWebSR.Write("<td align=right><i>" & sText & "</i></td>" & vbCr)
                Else
                    glWebSR.Write("<td align=right>" & sText & "</td>" & vbCr)
                End If
            Else
                glWebSR.Write("<td align=right></td>" & vbCr)
            End If
        Next

        glWebSR.Write("</tr>")

    End Sub
    ''' <summary>
    ''' On-screen version of the pitching split row. It places text blocks in the g_EncPlayerDetail
    ''' grid at row iRow instead of writing HTML. The label goes in column 0 with a two-space indent
    ''' and stat N in column N+1.
    ''' </summary>
    Public Sub AddEncPlayerStatLineSplitP(ByVal Name As String, ByVal iRow As Integer, ByVal Stats() As Single, Optional bBold As Boolean = False, Optional bItalic As Boolean = False, Optional ByVal iStart As Integer = 0, Optional ByVal bTrueSplit As Boolean = False)
        Dim sStyle As String = ""
        If bBold = True Then sStyle = "B"
        If bItalic = True Then sStyle = sStyle & "I"

        ' The style code starts with "L" or "R" for alignment and adds "B" or "I" from the flags;
        ' the label is left-aligned.
        AddGridTB(glSeasonW.g_EncPlayerDetail, "  " & Name, System.Windows.Media.Brushes.Black, iRow, 0, "L" & sStyle, 12, 1, 1, "", "")


        For N = 0 To 24
            Dim bPrint As Boolean = True
            If bTrueSplit = True Then
                Select Case N
                    ' With bTrueSplit, the skipped columns get no text block at all, so those grid
                    ' cells stay empty.
                    Case 0 To 2, 4 To 9
                        bPrint = False
                End Select
            End If
            If bPrint = True Then

                Dim sText As String = Format(Stats(N), "")
                Select Case N
                    Case 2
                        sText = Format(Stats(N), "###.000")
                    Case 10
                        Dim Base As Integer = Int(Stats(N) / 3), Extra As Integer = Stats(N) - (Base * 3)
                        sText = Format(Base + (Extra / 10), "###0.0")
                    Case 3, 22, 23, 24
                        sText = Format(Stats(N), "#0.00")
                End Select

                AddGridTB(glSeasonW.g_EncPlayerDetail, sText, System.Windows.Media.Brushes.Black, iRow, 1 + N, "R" & sStyle, 12, 1, 1, "", "")
            End If
            AddEncPlayerBorder("", iRow, 26)
        Next


    End Sub

    ''' <summary>
    ''' Writes one batting row for the career summary: name, year count and 23 stat cells under
    ''' AddEncHTMLPlayerBatHeader. The row is a plain tr with no border class, unlike the other
    ''' writers.
    ''' </summary>
    Public Sub AddEncPlayerHTMLStatLine(ByVal Name As String, ByVal iYears As Integer, ByVal iRow As Integer, ByVal Stats() As Single, Optional bBold As Boolean = False, Optional bItalic As Boolean = False)
        Dim sStyle As String = ""
        If bBold = True Then sStyle = "B"
        If bItalic = True Then sStyle = sStyle & "I"

        glWebSR.Write("<tr>")
        If bBold = True Then
            glWebSR.Write("<td align=left><strong>" & Name & "</strong></td>" & vbCr)
            glWebSR.Write("<td align=right><strong>" & CStr(iYears) & "</strong></td>" & vbCr)
        ElseIf bItalic = True Then
            glWebSR.Write("<td align=left><i>" & Name & "</i></td>" & vbCr)
            glWebSR.Write("<td align=right><i>" & CStr(iYears) & "</i></td>" & vbCr)
        Else
            glWebSR.Write("<td align=left>" & Name & "</td>" & vbCr)
            glWebSR.Write("<td align=right>" & CStr(iYears) & "</td>" & vbCr)
        End If

        ' Three decimals for indexes 13 to 16 (BA, OBP, SLG, OPS); the rest use the general
        ' format.
        For N = 0 To 22
            Dim sText As String = Format(Stats(N), "")
            Select Case N
                Case 13 To 16
                    sText = Format(Stats(N), "##.000")
            End Select

            If bBold = True Then
                glWebSR.Write("<td align=right><strong>" & sText & "</strong></td>" & vbCr)
            ElseIf bItalic = True Then
                glWebSR.Write("<td align=right><i>" & sText & "</i></td>" & vbCr)
            Else
                glWebSR.Write("<td align=right>" & sText & "</td>" & vbCr)
            End If
        Next
        glWebSR.Write("</tr>")
    End Sub

    ''' <summary>
    ''' Header for the career batting summary. Widths are set in 28ths of the table: 3/28 for the
    ''' Franchise label (Format gives "10.7%") and 1/28 ("3.6%") for each of the 24 named columns
    ''' and a trailing blank, 28 units in all.
    ''' </summary>
    Public Sub AddEncHTMLPlayerBatHeader()

        Dim sCols() As String
        sCols = Split("Yrs*G*PA*AB*R*H*2B*3B*HR*RBI*SB*CS*BB*SO*BA*OBP*SLG*OPS*TB*GDP*HBP*SH*SF*IBB", "*")
        glWebSR.Write("<tr" & fClassName("boxhead") & ">")
        glWebSR.Write("<td align=left" & " width=" & Chr(34) & Format(100 / 28 * 3, "###.0") & "%" & Chr(34) & "><strong>Franchise</strong></td>" & vbCr)
        For i As Integer = 0 To UBound(sCols)
            glWebSR.Write("<td align=right" & " width=" & Chr(34) & Format(100 / 28, "###.0") & "%" & Chr(34) & "><strong>" & sCols(i) & "</strong></td>" & vbCr)
        Next
        glWebSR.Write("<td align=right" & " width=" & Chr(34) & Format(100 / 28, "###.0") & "%" & Chr(34) & "><strong>" & "</strong></td>" & vbCr)

        glWebSR.Write("</tr>")
    End Sub

    ''' <summary>
    ''' Header for the batting split tables. It is the summary header without Yrs, because split
    ''' rows have no year-count cell, and the label column reads SPLIT.
    ''' </summary>
    Public Sub AddEncHTMLPlayerBatHeaderSplit()

        Dim sCols() As String
        sCols = Split("G*PA*AB*R*H*2B*3B*HR*RBI*SB*CS*BB*SO*BA*OBP*SLG*OPS*TB*GDP*HBP*SH*SF*IBB", "*")
        glWebSR.Write("<tr" & fClassName("boxhead") & ">")
        glWebSR.Write("<td align=left" & " width=" & Chr(34) & Format(100 / 28 * 3, "###.0") & "%" & Chr(34) & "><strong>SPLIT</strong></td>" & vbCr)
        For i As Integer = 0 To UBound(sCols)
            glWebSR.Write("<td align=right" & " width=" & Chr(34) & Format(100 / 28, "###.0") & "%" & Chr(34) & "><strong>" & sCols(i) & "</strong></td>" & vbCr)
        Next
        glWebSR.Write("<td align=right" & " width=" & Chr(34) & Format(100 / 28, "###.0") & "%" & Chr(34) & "><strong>" & "</strong></td>" & vbCr)

        glWebSR.Write("</tr>")
    End Sub

    ''' <summary>
    ''' Header for the pitching split tables: SPLIT plus the 25 pitching columns, with no trailing
    ''' blank. That matches the label-plus-25-cell rows that AddEncPlayerHTMLStatLineSplitP writes.
    ''' </summary>
    Public Sub AddEncHTMLPlayerPitchHeaderSplit()
        Dim sCols() As String
        sCols = Split("W*L*W-L%*ERA*G*GS*GF*CG*SHO*SV*IP*H*R*ER*HR*BB*IBB*SO*HBP*BK*WP*BF*WHIP*K/BB*K/9", "*")
        glWebSR.Write("<tr" & fClassName("boxhead") & ">")
        glWebSR.Write("<td align=left" & " width=" & Chr(34) & Format(100 / 28 * 3, "###.0") & "%" & Chr(34) & "><strong>SPLIT</strong></td>" & vbCr)
        For i As Integer = 0 To UBound(sCols)
            glWebSR.Write("<td align=right" & " width=" & Chr(34) & Format(100 / 28, "###.0") & "%" & Chr(34) & "><strong>" & sCols(i) & "</strong></td>" & vbCr)
        Next
        glWebSR.Write("</tr>")
    End Sub
    ''' <summary>
    ''' Header for the year-by-year batting table. The Year heading sits over the year cell that
    ''' AddEncPlayerHTMLStatLineDetail writes, and the label column reads Team.
    ''' </summary>
    Public Sub AddEncHTMLPlayerBatHeaderDetail()

        Dim sCols() As String
        sCols = Split("Year*G*PA*AB*R*H*2B*3B*HR*RBI*SB*CS*BB*SO*BA*OBP*SLG*OPS*TB*GDP*HBP*SH*SF*IBB", "*")

        glWebSR.Write("<tr" & fClassName("boxhead") & ">")
        glWebSR.Write("<td align=left" & " width=" & Chr(34) & Format(100 / 28 * 3, "###.0") & "%" & Chr(34) & "><strong>Team</strong></td>" & vbCr)
        For i As Integer = 0 To UBound(sCols)
            glWebSR.Write("<td align=right" & " width=" & Chr(34) & Format(100 / 28, "###.0") & "%" & Chr(34) & "><strong>" & sCols(i) & "</strong></td>" & vbCr)
        Next
        glWebSR.Write("<td align=right" & " width=" & Chr(34) & Format(100 / 28, "###.0") & "%" & Chr(34) & "><strong>" & "</strong></td>" & vbCr)
        glWebSR.Write("</tr>")
    End Sub

    ''' <summary>
    ''' Header for the year-by-year pitching table: Team, Year, the 25 pitching columns and a
    ''' trailing blank cell.
    ''' </summary>
    Public Sub AddEncHTMLPlayerPitchHeaderDetail()

        Dim sCols() As String
        sCols = Split("Year*W*L*W-L%*ERA*G*GS*GF*CG*SHO*SV*IP*H*R*ER*HR*BB*IBB*SO*HBP*BK*WP*BF*WHIP*K/BB*K/9", "*")

        glWebSR.Write("<tr" & fClassName("boxhead") & ">")
        glWebSR.Write("<td align=left" & " width=" & Chr(34) & Format(100 / 28 * 3, "###.0") & "%" & Chr(34) & "><strong>Team</strong></td>" & vbCr)
        For i As Integer = 0 To UBound(sCols)
            glWebSR.Write("<td align=right" & " width=" & Chr(34) & Format(100 / 28, "###.0") & "%" & Chr(34) & "><strong>" & sCols(i) & "</strong></td>" & vbCr)
        Next
        glWebSR.Write("<td align=right" & " width=" & Chr(34) & Format(100 / 28, "###.0") & "%" & Chr(34) & "><strong>" & "</strong></td>" & vbCr)
        glWebSR.Write("</tr>")


    End Sub

    ''' <summary>
    ''' Header for the career pitching summary: Franchise, Yrs and the 25 pitching columns, 3 plus
    ''' 25 = 28 width units.
    ''' </summary>
    Public Sub AddEncHTMLPlayerPitchHeader()


        Dim sCols() As String
        sCols = Split("Yrs*W*L*W-L%*ERA*G*GS*GF*CG*SHO*SV*IP*H*R*ER*HR*BB*IBB*SO*HBP*BK*WP*BF*WHIP*K/BB*K/9", "*")

        glWebSR.Write("<tr" & fClassName("boxhead") & ">")
        glWebSR.Write("<td align=left" & " width=" & Chr(34) & Format(100 / 28 * 3, "###.0") & "%" & Chr(34) & "><strong>Franchise</strong></td>" & vbCr)
        For i As Integer = 0 To UBound(sCols)
            glWebSR.Write("<td align=right" & " width=" & Chr(34) & Format(100 / 28, "###.0") & "%" & Chr(34) & "><strong>" & sCols(i) & "</strong></td>" & vbCr)
        Next
        glWebSR.Write("</tr>")

    End Sub
    ''' <summary>
    ''' Header for the career fielding summary: Position, Yrs and 15 stat columns, then nine blank
    ''' cells so the widths add up to 3 + 16 + 9 = 28 units like the batting tables.
    ''' </summary>
    Public Sub AddEncHTMLPlayerFieldHeader()

        Dim sText() As String
        sText = Split("Yrs*G*GS*INN*PO*A*E*TC*DP*PB*FP*RF9*RFg*SB*CS*PKO", "*")

        glWebSR.Write("<tr" & fClassName("boxhead") & ">")
        glWebSR.Write("<td align=left" & " width=" & Chr(34) & Format(100 / 28 * 3, "###.0") & "%" & Chr(34) & "><strong>Position</strong></td>" & vbCr)
        For i As Integer = 0 To UBound(sText)
            glWebSR.Write("<td align=right" & " width=" & Chr(34) & Format(100 / 28, "###.0") & "%" & Chr(34) & "><strong>" & sText(i) & "</strong></td>" & vbCr)
        Next
        For i As Integer = 1 To 9
            glWebSR.Write("<td align=right" & " width=" & Chr(34) & Format(100 / 28, "###.0") & "%" & Chr(34) & "><strong>" & "</strong></td>" & vbCr)
        Next
        glWebSR.Write("</tr>")
    End Sub

    ''' <summary>
    ''' Header opening each position block in the fielding table. Pos must be 1 to 9; the empty
    ''' first element of the column list is replaced by that position's name, so the label cell
    ''' names the position.
    ''' </summary>
    Public Sub AddEncHTMLPlayerFieldHeaderDetail(ByVal Pos As Integer)

        Dim sText(), sPos() As String
        sPos = Split("Pitcher*Catcher*1st Base*2nd Base*3rd Base*Shortstop*Left Field*Center Field*Right Field", "*")
        sText = Split("*Year*G*GS*INN*PO*A*E*TC*DP*PB*FP*RF9*RFg*SB*CS*PKO", "*")
        sText(0) = sPos(Pos - 1)

        glWebSR.Write("<tr" & fClassName("boxhead") & ">")
        glWebSR.Write("<td align=left" & " width=" & Chr(34) & Format(100 / 28 * 3, "###.0") & "%" & Chr(34) & "><strong>" & sText(0) & "</strong></td>" & vbCr)
        For i As Integer = 1 To UBound(sText)
            glWebSR.Write("<td align=right" & " width=" & Chr(34) & Format(100 / 28, "###.0") & "%" & Chr(34) & "><strong>" & sText(i) & "</strong></td>" & vbCr)
        Next
        ' Nine blank cells pad the row to 28 width units, the same as the summary fielding header.
        For i As Integer = 1 To 9
            glWebSR.Write("<td align=right" & " width=" & Chr(34) & Format(100 / 28, "###.0") & "%" & Chr(34) & "><strong>" & "</strong></td>" & vbCr)
        Next
        glWebSR.Write("</tr>")
    End Sub

End Module
