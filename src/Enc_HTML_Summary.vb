''' <summary>
''' Writes the encyclopedia's table-of-contents page, summary.htm, whose rows link to franchise
''' pages and to report pages under reports/. ShowEncHTMLSummary prepares the output folder and
''' assets, opens the file stream, wraps it in the module-level writer glWebSR, and emits the
''' chapters in a fixed order through that one shared writer, finishing with CloseEncHTML.
''' AddEncHTMLHeader writes the centred title through the same writer, so it only works after
''' glWebSR has been created. When glEncyclopedia.Playoff is set, the run changes in four ways: it
''' writes to a "_playoffs" folder, skips franchises with no playoffs, reads highlight flags from
''' column 2 instead of column 1, and leaves out the awards chapter.
''' </summary>
Module Enc_HTML_Summary

    ''' <summary>
    ''' Writes a full-width, one-row banner table with sText bold and centred in a single cell, with
    ''' a non-breaking-space line above and below. sText is written as is, with no escaping, and
    ''' glWebSR must already be open.
    ''' </summary>
    Public Sub AddEncHTMLHeader(ByVal sText As String)
        glWebSR.WriteLine("&nbsp;")                                             'TITLE TOP ROW
        glWebSR.Write("<table " & fClassName("hot_new") & "  width=""100%"" border=""0"" cellspacing=""0"">" & vbCr)
        glWebSR.Write("<thead>" & vbCr)
        glWebSR.Write("</thead>" & vbCr)
        glWebSR.Write("<tbody>" & vbCr)
        glWebSR.Write("<tr " & fClassName("headerborder") & ">")
        glWebSR.Write("<td align=center><strong>" & sText & "</strong></td>" & vbCr)
        glWebSR.Write("</tbody>" & vbCr)
        glWebSR.Write("</table>" & vbCr)
        glWebSR.WriteLine("&nbsp;")
    End Sub

    ''' <summary>
    ''' Builds the whole contents page in one pass from glData, glEncyclopedia, glEncFranchise and
    ''' glEncAwards. Each chapter box opens with Column_Header_Box, writes its table, and closes
    ''' with Div_Footer_Box, and the writer is handed back through CloseEncHTML at the end.
    ''' </summary>
    Public Sub ShowEncHTMLSummary()

        Dim iHighlight As Integer
        Dim sDestFile As String

        ' The lower-cased, trimmed encyclopedia name is the output folder name. For example, " My
        ' League " becomes "my league", or "my league_playoffs" in playoff mode, so playoff and
        ' regular-season books go to separate folders.
        Dim HTMLName = LCase(Trim(glData.Encname))
        If glEncyclopedia.Playoff Then
            HTMLName = HTMLName & "_playoffs"
        End If

        '******************************************
        '*********** BEGIN HTML FILE **************
        '******************************************

        CheckENCHTML(HTMLName)  'CHECK FOR DIRECTORIES

        ' The trailing backslash lets a file name be appended directly. CheckENCHTML and
        ' SaveEncAssets are called first, so the folder and its assets are handled before the file
        ' is opened.
        sDestFile = glUserPath & "ENCHTML\" & HTMLName & "\"
        SaveEncAssets(glUserPath & "ENCHTML\" & HTMLName)    'GET NEED IMAGES
        ' The stream must be opened before the StreamWriter is built on glWebFS; every Write below
        ' goes to summary.htm through glWebSR.
        OpenWebFile(glWebFS, sDestFile & "summary.htm")
        glWebSR = New System.IO.StreamWriter(glWebFS)

        'MAKE HEADER
        LoadEncHTMLHeader(True)                                               'STYLES AND MENU
        ' Two boxes are opened around the title banner before AddEncHTMLHeader writes it.
        Column_Header_Box("wrapper", "", glWebSR)                    'LINE BOX
        Column_Header_Box("franchiseheaderrow", "", glWebSR)         'LINE BOX

        '************************TITLE
        AddEncHTMLHeader(glData.Encname & " TABLE OF CONTENTS")
        Div_Footer_Box(glWebSR)
        '************************TITLE

        '********** BASEBALL IMAGES
        Dim FileName = glUserPath & "ENCHTML\" & Trim(glData.Encname) & "\assets\"

        'FRANCHISE SECTION
        Column_Header_Box("summary", "", glWebSR)                    'LINE BOX

        ' Chapter 1 table. Its first row of empty cells, at 20/10/60 percent, sets the column
        ' widths that later colspan rows fall into.
        glWebSR.Write("<table alignment=center border=""0"" cellspacing=""2"">" & vbCr)
        glWebSR.Write("<thead>" & vbCr)
        glWebSR.Write("</thead>" & vbCr)
        glWebSR.Write("<tbody>" & vbCr)
        glWebSR.Write("<tr>")
        glWebSR.Write("<td width=20%></td>" & vbCr)
        glWebSR.Write("<td width=10%></td>" & vbCr)
        glWebSR.Write("<td width=60%></td>" & vbCr)
        glWebSR.Write("</tr>" & vbCr)
        glWebSR.Write("<tr>")
        glWebSR.Write("<td align=left colspan=3>" & "CHAPTER 1" & "</td>" & vbCr)
        glWebSR.Write("</tr>")
        glWebSR.Write("<tr>")
        glWebSR.Write("<td align=left colspan=3><strong>" & "FRANCHISES" & "</strong></td>" & vbCr)
        glWebSR.Write("</tr>")

        'SORT
        Dim SortCnt = glEncFranchise.Count - 1
        Dim SortFlag As Boolean
        ' NameA holds indexes into glEncFranchise, not names. Sorting it leaves the franchise
        ' collection in its original order, and NameA(0) is never used.
        Dim NameA()
        ReDim NameA(SortCnt)
        Dim k As Integer
        Dim SortA As Integer
        ' Starts from the identity order 1..SortCnt before the sort rearranges it.
        For k = 1 To SortCnt
            NameA(k) = k
        Next k
        ' Bubble sort by Name, repeating passes until one makes no swap. For example, Reds, Cubs,
        ' Astros becomes Cubs, Astros, Reds after pass 1 and Astros, Cubs, Reds after pass 2, and
        ' pass 3 makes no swap and ends the loop. With fewer than two franchises the inner loop
        ' never runs and the Do exits at once. The > comparison follows the project's Option
        ' Compare setting, so letter case can affect the order.
        Do
            SortFlag = True
            For k = 1 To SortCnt - 1
                If glEncFranchise(NameA(k)).Name > glEncFranchise(NameA(k + 1)).Name Then
                    SortFlag = False
                    SortA = NameA(k)
                    NameA(k) = NameA(k + 1)
                    NameA(k + 1) = SortA
                End If
            Next k
        Loop Until SortFlag
        'SORT

        Dim sLink As String = ""
        ' Counts only the franchises actually written, so the "1.n" numbers stay consecutive when
        ' playoff filtering skips some. For example, with three franchises and the second skipped,
        ' the numbers are 1.1 and 1.2.
        Dim frcount As Integer = 0
        Dim bShowFranchise As Boolean
        ' Walks through NameA, so rows come out in alphabetical order rather than collection
        ' order.
        For k = 1 To glEncFranchise.Count - 1
            bShowFranchise = True
            ' In playoff mode a franchise with Playoffs = 0 is left out of the list entirely.
            If glEncyclopedia.Playoff = True Then
                If glEncFranchise(NameA(k)).Playoffs = 0 Then
                    bShowFranchise = False
                End If
            End If
            If bShowFranchise = True Then
                frcount = frcount + 1
                glWebSR.Write("<tr>")
                glWebSR.Write("<td align=left>" & "1." & frcount & "</td>" & vbCr)
                Dim frname As String
                ' The href is unquoted, so spaces become underscores to keep the attribute whole.
                ' For example, "New York" links to franchises/New_York.htm; other characters are
                ' left unchanged.
                frname = Replace(glEncFranchise(NameA(k)).Name, " ", "_")
                sLink = "<a href=franchises/" & frname & ".htm>"
                glWebSR.Write("<td align=left colspan=2>" & sLink & glEncFranchise(NameA(k)).Name & "</a></td>" & vbCr)
                glWebSR.Write("</tr>")
            End If
        Next k
        glWebSR.Write("</tbody>" & vbCr)
        glWebSR.Write("</table>" & vbCr)

        Div_Footer_Box(glWebSR)


        'INDIVIDUAL PLAYER CAREER
        Column_Header_Box("summary", "", glWebSR)                    'LINE BOX

        ' Chapter 2 table. It uses cellpadding and 5/25/70 percent widths, so the section numbers
        ' sit in the first two columns and the report rows indent under them.
        glWebSR.Write("<table alignment=center border=""0"" cellpadding=""2"">" & vbCr)
        glWebSR.Write("<thead>" & vbCr)
        glWebSR.Write("</thead>" & vbCr)
        glWebSR.Write("<tbody>" & vbCr)
        glWebSR.Write("<tr>")
        glWebSR.Write("<td width=5%></td>" & vbCr)
        glWebSR.Write("<td width=25%></td>" & vbCr)
        glWebSR.Write("<td width=70%></td>" & vbCr)
        glWebSR.Write("</tr>" & vbCr)
        glWebSR.Write("<tr>")
        glWebSR.Write("<td align=left colspan=3>" & "CHAPTER 2" & "</td>" & vbCr)
        glWebSR.Write("</tr>")
        glWebSR.Write("<tr>")
        glWebSR.Write("<td align=left colspan=3><strong>" & "PLAYER STATISTICS" & "</strong></td>" & vbCr)
        glWebSR.Write("</tr>")

        ' Nine position labels in the order pitcher, catcher, 1B, 2B, 3B, SS, LF, CF, RF.
        ' Splitting on "*" keeps the two leading spaces on each label, and Pos(0) is Pitcher. This
        ' order must match the two-letter code string used in the fielding loops.
        Dim Pos = Split("  Pitcher*  Catcher*  1st Base*  2nd Base*  3rd Base*  Shortstop*  Left Field*  Center Field*  Right Field", "*")

        'CAREER BATTING
        glWebSR.Write("<tr>")
        ' Section heading rows carry no link. Report rows below have an empty first cell, then the
        ' number, then the link.
        glWebSR.Write("<td align=left colspan=2>" & "2.1" & "</td>" & vbCr)
        glWebSR.Write("<td align=left colspan=2>" & "Career Batting" & "</a></td>" & vbCr)
        glWebSR.Write("</tr>")

        ' Report links are relative to summary.htm, so every report is expected under the reports
        ' subfolder of the same output folder.
        sLink = "<a href=reports/career_avg.htm>"
        glWebSR.Write("<tr>")
        glWebSR.Write("<td align=left></td>" & vbCr)
        glWebSR.Write("<td align=left>" & "2.1.1" & "</td>" & vbCr)
        glWebSR.Write("<td align=left colspan=2>" & sLink & "Batting Average" & "</a></td>" & vbCr)
        glWebSR.Write("</tr>")

        sLink = "<a href=reports/career_hr.htm>"
        glWebSR.Write("<tr>")
        glWebSR.Write("<td align=left></td>" & vbCr)
        glWebSR.Write("<td align=left>" & "2.1.2" & "</td>" & vbCr)
        glWebSR.Write("<td align=left colspan=2>" & sLink & "Home Runs" & "</a></td>" & vbCr)
        glWebSR.Write("</tr>")

        sLink = "<a href=reports/career_rbi.htm>"
        glWebSR.Write("<tr>")
        glWebSR.Write("<td align=left></td>" & vbCr)
        glWebSR.Write("<td align=left>" & "2.1.3" & "</td>" & vbCr)
        glWebSR.Write("<td align=left colspan=2>" & sLink & "Runs Batted In" & "</a></td>" & vbCr)
        glWebSR.Write("</tr>")

        'CAREER PITCHING
        glWebSR.Write("<tr>")
        glWebSR.Write("<td align=left colspan=2>" & "2.2" & "</td>" & vbCr)
        glWebSR.Write("<td align=left colspan=2>" & "Career Pitching" & "</a></td>" & vbCr)
        glWebSR.Write("</tr>")

        sLink = "<a href=reports/career_era.htm>"
        glWebSR.Write("<tr>")
        glWebSR.Write("<td align=left></td>" & vbCr)
        glWebSR.Write("<td align=left>" & "2.2.1" & "</td>" & vbCr)
        glWebSR.Write("<td align=left colspan=2>" & sLink & "Earned Run Average" & "</a></td>" & vbCr)
        glWebSR.Write("</tr>")

        sLink = "<a href=reports/career_w.htm>"
        glWebSR.Write("<tr>")
        glWebSR.Write("<td align=left></td>" & vbCr)
        glWebSR.Write("<td align=left>" & "2.2.2" & "</td>" & vbCr)
        glWebSR.Write("<td align=left colspan=2>" & sLink & "Wins" & "</a></td>" & vbCr)
        glWebSR.Write("</tr>")

        sLink = "<a href=reports/career_k.htm>"
        glWebSR.Write("<tr>")
        glWebSR.Write("<td align=left></td>" & vbCr)
        glWebSR.Write("<td align=left>" & "2.2.3" & "</td>" & vbCr)
        glWebSR.Write("<td align=left colspan=2>" & sLink & "Strikeouts" & "</a></td>" & vbCr)
        glWebSR.Write("</tr>")

        'CAREER FIELDING
        glWebSR.Write("<tr>")
        glWebSR.Write("<td align=left colspan=2>" & "2.3" & "</td>" & vbCr)
        glWebSR.Write("<td align=left colspan=2>" & "Career Fielding" & "</a></td>" & vbCr)
        glWebSR.Write("</tr>")

        Dim iExt As Integer
        For iExt = 1 To 9
            ' Takes two-character slices of the code string at 1 + (iExt - 1) * 2 and trims them.
            ' For example, iExt = 1 gives "p " then "p", and iExt = 3 gives "1b", so the links are
            ' career_fielding_p.htm, career_fielding_1b.htm and so on. Pos(iExt - 1) supplies the
            ' matching label.
            sLink = "<a href=reports/career_fielding_" & Trim(Mid("p c 1b2b3bsslfcfrf", 1 + (iExt - 1) * 2, 2)) & ".htm>"
            glWebSR.Write("<tr>")
            glWebSR.Write("<td align=left></td>" & vbCr)
            glWebSR.Write("<td align=left>" & "2.3." & iExt & "</td>" & vbCr)
            glWebSR.Write("<td align=left colspan=2>" & sLink & Pos(iExt - 1) & "</a></td>" & vbCr)
            glWebSR.Write("</tr>")
        Next iExt

        'SEASON BATTING
        glWebSR.Write("<tr>")
        glWebSR.Write("<td align=left colspan=2>" & "2.4" & "</td>" & vbCr)
        glWebSR.Write("<td align=left colspan=2>" & "Season Batting" & "</a></td>" & vbCr)
        glWebSR.Write("</tr>")

        sLink = "<a href=reports/season_avg.htm>"
        glWebSR.Write("<tr>")
        glWebSR.Write("<td align=left></td>" & vbCr)
        glWebSR.Write("<td align=left>" & "2.4.1" & "</td>" & vbCr)
        glWebSR.Write("<td align=left colspan=2>" & sLink & "Batting Average" & "</a></td>" & vbCr)
        glWebSR.Write("</tr>")

        sLink = "<a href=reports/season_hr.htm>"
        glWebSR.Write("<tr>")
        glWebSR.Write("<td align=left></td>" & vbCr)
        glWebSR.Write("<td align=left>" & "2.4.2" & "</td>" & vbCr)
        glWebSR.Write("<td align=left colspan=2>" & sLink & "Home Runs" & "</a></td>" & vbCr)
        glWebSR.Write("</tr>")

        sLink = "<a href=reports/season_rbi.htm>"
        glWebSR.Write("<tr>")
        glWebSR.Write("<td align=left></td>" & vbCr)
        glWebSR.Write("<td align=left>" & "2.4.3" & "</td>" & vbCr)
        glWebSR.Write("<td align=left colspan=2>" & sLink & "Runs Batted In" & "</a></td>" & vbCr)
        glWebSR.Write("</tr>")

        'SEASON PITCHING
        glWebSR.Write("<tr>")
        glWebSR.Write("<td align=left colspan=2>" & "2.5" & "</td>" & vbCr)
        glWebSR.Write("<td align=left colspan=2>" & "Season Pitching" & "</a></td>" & vbCr)
        glWebSR.Write("</tr>")

        sLink = "<a href=reports/season_era.htm>"
        glWebSR.Write("<tr>")
        glWebSR.Write("<td align=left></td>" & vbCr)
        glWebSR.Write("<td align=left>" & "2.5.1" & "</td>" & vbCr)
        glWebSR.Write("<td align=left colspan=2>" & sLink & "Earned Run Average" & "</a></td>" & vbCr)
        glWebSR.Write("</tr>")

        sLink = "<a href=reports/season_w.htm>"
        glWebSR.Write("<tr>")
        glWebSR.Write("<td align=left></td>" & vbCr)
        glWebSR.Write("<td align=left>" & "2.5.2" & "</td>" & vbCr)
        glWebSR.Write("<td align=left colspan=2>" & sLink & "Wins" & "</a></td>" & vbCr)
        glWebSR.Write("</tr>")

        sLink = "<a href=reports/season_k.htm>"
        glWebSR.Write("<tr>")
        glWebSR.Write("<td align=left></td>" & vbCr)
        glWebSR.Write("<td align=left>" & "2.5.3" & "</td>" & vbCr)
        glWebSR.Write("<td align=left colspan=2>" & sLink & "Strikeouts" & "</a></td>" & vbCr)
        glWebSR.Write("</tr>")

        'SEASON FIELDING
        glWebSR.Write("<tr>")
        glWebSR.Write("<td align=left colspan=2>" & "2.6" & "</td>" & vbCr)
        glWebSR.Write("<td align=left colspan=2>" & "Season Fielding" & "</a></td>" & vbCr)
        glWebSR.Write("</tr>")

        ' Same slicing as the career fielding loop, giving season_fielding_p.htm through
        ' season_fielding_rf.htm, numbered 2.6.1 to 2.6.9.
        For iExt = 1 To 9
            sLink = "<a href=reports/season_fielding_" & Trim(Mid("p c 1b2b3bsslfcfrf", 1 + (iExt - 1) * 2, 2)) & ".htm>"
            glWebSR.Write("<tr>")
            glWebSR.Write("<td align=left></td>" & vbCr)
            glWebSR.Write("<td align=left>" & "2.6." & iExt & "</td>" & vbCr)
            glWebSR.Write("<td align=left colspan=2>" & sLink & Pos(iExt - 1) & "</a></td>" & vbCr)
            glWebSR.Write("</tr>")
        Next iExt

        'HITTING STREAKS
        Dim iStreakHighlight As Integer = 1
        If glEncyclopedia.Playoff Then iStreakHighlight = 2
        ' Row 8 of Highlights decides whether section 2.7 and its single streaks link appear at
        ' all.
        If glEncyclopedia.Highlights(8, iStreakHighlight) = True Then
            glWebSR.Write("<tr>")
            glWebSR.Write("<td align=left colspan=2>" & "2.7" & "</td>" & vbCr)
            glWebSR.Write("<td align=left colspan=2>" & "Hitting Streaks" & "</a></td>" & vbCr)
            glWebSR.Write("</tr>")

            sLink = "<a href=reports/streaks.htm>"
            glWebSR.Write("<tr>")
            glWebSR.Write("<td align=left></td>" & vbCr)
            glWebSR.Write("<td align=left>" & "2.7.1" & "</td>" & vbCr)
            glWebSR.Write("<td align=left colspan=2>" & sLink & "15+ Games" & "</a></td>" & vbCr)
            glWebSR.Write("</tr>")
        End If

        glWebSR.Write("</tbody>" & vbCr)
        glWebSR.Write("</table>" & vbCr)
        Div_Footer_Box(glWebSR)

        'FRANCHISES
        Column_Header_Box("summary", "", glWebSR)                    'LINE BOX

        ' This table holds chapters 3, 4 and 5 together and is only closed after the managers row.
        glWebSR.Write("<table alignment=center border=""0"" cellspacing=""2"">" & vbCr)

        glWebSR.Write("<thead>" & vbCr)
        glWebSR.Write("</thead>" & vbCr)
        glWebSR.Write("<tbody>" & vbCr)
        glWebSR.Write("<tr>")
        glWebSR.Write("<td width=20%></td>" & vbCr)
        glWebSR.Write("<td width=10%></td>" & vbCr)
        glWebSR.Write("<td width=60%></td>" & vbCr)
        glWebSR.Write("</tr>" & vbCr)
        glWebSR.Write("<tr>")
        glWebSR.Write("<td align=left colspan=3>" & "CHAPTER 3" & "</td>" & vbCr)
        glWebSR.Write("</tr>")
        glWebSR.Write("<tr>")
        glWebSR.Write("<td align=left colspan=3><strong>" & "FRANCHISE STATISTICS" & "</strong></td>" & vbCr)
        glWebSR.Write("</tr>")

        ' Chapter 3 rows use a two-part number and a link spanning the last two columns. Their
        ' file names are fixed and are not filtered by playoff mode.
        sLink = "<a href=reports/franchise_records.htm>"
        glWebSR.Write("<tr>")
        glWebSR.Write("<td align=left>" & "3.1" & "</td>" & vbCr)
        glWebSR.Write("<td align=left colspan=2>" & sLink & "Franchise Record" & "</a></td>" & vbCr)
        glWebSR.Write("</tr>")

        sLink = "<a href=reports/franchise_records_season.htm>"
        glWebSR.Write("<tr>")
        glWebSR.Write("<td align=left>" & "3.2" & "</td>" & vbCr)
        glWebSR.Write("<td align=left colspan=2>" & sLink & "Franchise Record By Year" & "</a></td>" & vbCr)
        glWebSR.Write("</tr>")

        sLink = "<a href=reports/franchise_batting.htm>"
        glWebSR.Write("<tr>")
        glWebSR.Write("<td align=left>" & "3.3" & "</td>" & vbCr)
        glWebSR.Write("<td align=left colspan=2>" & sLink & "Franchise Batting" & "</a></td>" & vbCr)
        glWebSR.Write("</tr>")

        sLink = "<a href=reports/franchise_pitching.htm>"
        glWebSR.Write("<tr>")
        glWebSR.Write("<td align=left>" & "3.4" & "</td>" & vbCr)
        glWebSR.Write("<td align=left colspan=2>" & sLink & "Franchise Pitching" & "</a></td>" & vbCr)
        glWebSR.Write("</tr>")

        sLink = "<a href=reports/franchise_batting_season.htm>"
        glWebSR.Write("<tr>")
        glWebSR.Write("<td align=left>" & "3.5" & "</td>" & vbCr)
        glWebSR.Write("<td align=left colspan=2>" & sLink & "Franchise Season Batting" & "</a></td>" & vbCr)
        glWebSR.Write("</tr>")

        sLink = "<a href=reports/franchise_pitching_season.htm>"
        glWebSR.Write("<tr>")
        glWebSR.Write("<td align=left>" & "3.6" & "</td>" & vbCr)
        glWebSR.Write("<td align=left colspan=2>" & sLink & "Franchise Season Pitching" & "</a></td>" & vbCr)
        glWebSR.Write("</tr>")

        'INDIVIDUAL LEADERS
        glWebSR.Write("<tr>")
        glWebSR.Write("<td align=left colspan=3>" & "CHAPTER 4" & "</td>" & vbCr)
        glWebSR.Write("</tr>")
        glWebSR.Write("<tr>")
        glWebSR.Write("<td align=left colspan=3><strong>" & "INDIVIDUAL LEADERS" & "</strong></td>" & vbCr)
        glWebSR.Write("</tr>")

        sLink = "<a href=reports/leaders_batting.htm>"
        glWebSR.Write("<tr>")
        glWebSR.Write("<td align=left>" & "4.1" & "</td>" & vbCr)
        glWebSR.Write("<td align=left colspan=2>" & sLink & "Career Batting" & "</a></td>" & vbCr)
        glWebSR.Write("</tr>")

        sLink = "<a href=reports/leaders_pitching.htm>"
        glWebSR.Write("<tr>")
        glWebSR.Write("<td align=left>" & "4.2" & "</td>" & vbCr)
        glWebSR.Write("<td align=left colspan=2>" & sLink & "Career Pitching" & "</a></td>" & vbCr)
        glWebSR.Write("</tr>")

        sLink = "<a href=reports/leaders_batting_season.htm>"
        glWebSR.Write("<tr>")
        glWebSR.Write("<td align=left>" & "4.3" & "</td>" & vbCr)
        glWebSR.Write("<td align=left colspan=2>" & sLink & "Single Season Batting" & "</a></td>" & vbCr)
        glWebSR.Write("</tr>")

        sLink = "<a href=reports/leaders_pitching_season.htm>"
        glWebSR.Write("<tr>")
        glWebSR.Write("<td align=left>" & "4.4" & "</td>" & vbCr)
        glWebSR.Write("<td align=left colspan=2>" & sLink & "Single Season Pitching" & "</a></td>" & vbCr)
        glWebSR.Write("</tr>")

        'MANAGERS
        glWebSR.Write("<tr>")
        glWebSR.Write("<td align=left colspan=3>" & "CHAPTER 5" & "</td>" & vbCr)
        glWebSR.Write("</tr>")
        glWebSR.Write("<tr>")
        glWebSR.Write("<td align=left colspan=3><strong>" & "MANAGERS" & "</strong></td>" & vbCr)
        glWebSR.Write("</tr>")

        sLink = "<a href=reports/career_managers.htm>"
        glWebSR.Write("<tr>")
        glWebSR.Write("<td align=left>" & "5.1" & "</td>" & vbCr)
        glWebSR.Write("<td align=left colspan=2>" & sLink & "Manager Records" & "</a></td>" & vbCr)
        glWebSR.Write("</tr>")

        glWebSR.Write("</tbody>" & vbCr)
        glWebSR.Write("</table>" & vbCr)
        Div_Footer_Box(glWebSR)

        'PLAYER HIGHLIGHTS
        Column_Header_Box("summary", "", glWebSR)                    'LINE BOX

        ' Chapter 6 table, laid out with 5/25/70 percent widths like chapter 2 so the highlight
        ' numbers indent.
        glWebSR.Write("<table alignment=center border=""0"" cellspacing=""2"">" & vbCr)
        glWebSR.Write("<thead>" & vbCr)
        glWebSR.Write("</thead>" & vbCr)
        glWebSR.Write("<tbody>" & vbCr)
        glWebSR.Write("<tr>")
        glWebSR.Write("<td width=5%></td>" & vbCr)
        glWebSR.Write("<td width=25%></td>" & vbCr)
        glWebSR.Write("<td width=70%></td>" & vbCr)
        glWebSR.Write("</tr>" & vbCr)
        glWebSR.Write("<tr>")
        glWebSR.Write("<td align=left colspan=3>" & "CHAPTER 6" & "</td>" & vbCr)
        glWebSR.Write("</tr>")
        glWebSR.Write("<tr>")
        glWebSR.Write("<td align=left colspan=3><strong>" & "PLAYER HIGHLIGHTS" & "</strong></td>" & vbCr)
        glWebSR.Write("</tr>")

        ' There are seven batting labels. Their Highlights rows are not contiguous: labels 0 to 5
        ' map to rows 1 to 6, and the last maps to row 10.
        Dim Highlight = Split("5+ Hits*3+ Doubles*2+ Triples*3+ Home Runs*6+ RBI*Cycle Hitters*Game Ending GS", "*")

        'BATTING HIGHLIGHTS
        glWebSR.Write("<tr>")
        glWebSR.Write("<td align=left colspan=2>" & "6.1" & "</td>" & vbCr)
        glWebSR.Write("<td align=left>" & "Batting" & "</a></td>" & vbCr)
        glWebSR.Write("</tr>")
        ' Numbers come from iHighlight + 1, not from a counter, so a disabled highlight leaves a
        ' gap. For example, if row 2 is off, the list shows 6.1.1 then 6.1.3.
        For iHighlight = 0 To UBound(Highlight)
            Dim iCheck As Boolean = False
            Dim iEncHighlight As Integer = 1
            If glEncyclopedia.Playoff Then iEncHighlight = 2
            Dim iPos As Integer = 0
            ' For example, iHighlight = 6 ("Game Ending GS") gives iPos = 10, so the link is
            ' reports/highlights_bat_10.htm and the entry is numbered 6.1.7.
            Select Case iHighlight
                Case 0 To 5
                    iPos = 1 + iHighlight
                Case 6
                    iPos = 10
            End Select
            If glEncyclopedia.Highlights(iPos, iEncHighlight) = True Then
                sLink = "<a href=reports/highlights_bat_" & iPos & ".htm>"
                glWebSR.Write("<tr>")
                glWebSR.Write("<td></td>" & vbCr)
                glWebSR.Write("<td align=left>" & "6.1." & 1 + iHighlight & "</td>" & vbCr)
                glWebSR.Write("<td align=left>" & sLink & Highlight(iHighlight) & "</a></td>" & vbCr)
                glWebSR.Write("</tr>")
            End If
        Next iHighlight

        'PITCHER HIGHLIGHTS
        glWebSR.Write("<tr>")
        glWebSR.Write("<td align=left colspan=2>" & "6.2" & "</td>" & vbCr)
        glWebSR.Write("<td align=left>" & "Pitching" & "</a></td>" & vbCr)
        glWebSR.Write("</tr>")

        ' Reuses Highlight for the four pitching labels; Split returns a new array, so the batting
        ' labels are replaced.
        Highlight = Split("Perfect Games*No Hit Games*1 Hit Games*12 Strikeout Games", "*")

        For iHighlight = 0 To UBound(Highlight)
            Dim iPos As Integer = 0
            ' Pitching rows are 21, 22 and 23, then 25. For example, "12 Strikeout Games"
            ' (iHighlight = 3) uses row 25 and links to highlights_pitch_25.htm.
            Select Case iHighlight
                Case 0 To 2
                    iPos = 21 + iHighlight
                Case 3
                    iPos = 25
            End Select
            Dim iCheck As Boolean = False
            Dim iEncHighlight As Integer = 1
            If glEncyclopedia.Playoff Then iEncHighlight = 2
            If glEncyclopedia.Highlights(iPos, iEncHighlight) = True Then
                sLink = "<a href=reports/highlights_pitch_" & iPos & ".htm>"
                glWebSR.Write("<tr>")
                glWebSR.Write("<td></td>" & vbCr)
                glWebSR.Write("<td align=left>" & "6.2." & 1 + iHighlight & "</td>" & vbCr)
                glWebSR.Write("<td align=left>" & sLink & Highlight(iHighlight) & "</a></td>" & vbCr)
                glWebSR.Write("</tr>")
            End If
        Next iHighlight

        'FIELDING HIGHLIGHTS
        glWebSR.Write("<tr>")
        glWebSR.Write("<td align=left colspan=2>" & "6.3" & "</td>" & vbCr)
        glWebSR.Write("<td align=left>" & "Fielding" & "</a></td>" & vbCr)
        glWebSR.Write("</tr>")

        ' Six fielding labels mapped to the contiguous rows 31 to 36.
        Highlight = Split("Triple Plays*3+ Errors*3+ Outfield Assists*In 5+ Double Plays*3+ CS (Catcher)*5+ SB (Catcher)", "*")

        For iHighlight = 0 To UBound(Highlight)
            Dim iPos As Integer = 0
            ' For example, "3+ Outfield Assists" (iHighlight = 2) checks row 33 and links to
            ' highlights_field_33.htm.
            iPos = 31 + iHighlight
            Dim iCheck As Boolean = False
            Dim iEncHighlight As Integer = 1
            If glEncyclopedia.Playoff Then iEncHighlight = 2
            If glEncyclopedia.Highlights(iPos, iEncHighlight) = True Then
                sLink = "<a href=reports/highlights_field_" & iPos & ".htm>"
                glWebSR.Write("<tr>")
                glWebSR.Write("<td></td>" & vbCr)
                glWebSR.Write("<td align=left>" & "6.3." & 1 + iHighlight & "</td>" & vbCr)
                glWebSR.Write("<td align=left>" & sLink & Highlight(iHighlight) & "</a></td>" & vbCr)
                glWebSR.Write("</tr>")
            End If
        Next iHighlight

        'GAME HIGHLIGHTS
        glWebSR.Write("<tr>")
        glWebSR.Write("<td align=left colspan=2>" & "6.4" & "</td>" & vbCr)
        glWebSR.Write("<td align=left>" & "Games" & "</a></td>" & vbCr)
        glWebSR.Write("</tr>")

        ' Fifteen game labels. With UBound = 14, the loop covers Highlights rows 51 through 65.
        Highlight = Split("15+ Innings*15+ Runs (1Tm)*25+ Runs (2Tm)*20+ Hits (1Tm)*35+ Hits (2Tm)*5+ Errors (1Tm)*6+ Errors (2Tm)*5+ SB (1Tm)*6+ SB (2Tm)*3+ CS (1Tm)*4+ CS (2Tm)*4+ HR (1Tm)*6+ HR (2Tm)*45+ AB (9 Inn)*2+ Grand Slams", "*")

        For iHighlight = 0 To UBound(Highlight)
            Dim iPos As Integer = 0
            ' For example, "2+ Grand Slams" (iHighlight = 14) uses row 65, so the link is
            ' highlights_team_65.htm and the entry is numbered 6.4.15.
            iPos = 51 + iHighlight
            Dim iCheck As Boolean = False
            Dim iEncHighlight As Integer = 1
            If glEncyclopedia.Playoff Then iEncHighlight = 2
            If glEncyclopedia.Highlights(iPos, iEncHighlight) = True Then
                sLink = "<a href=reports/highlights_team_" & iPos & ".htm>"
                glWebSR.Write("<tr>")
                glWebSR.Write("<td></td>" & vbCr)
                glWebSR.Write("<td align=left>" & "6.4." & 1 + iHighlight & "</td>" & vbCr)
                glWebSR.Write("<td align=left>" & sLink & Highlight(iHighlight) & "</a></td>" & vbCr)
                glWebSR.Write("</tr>")
            End If
        Next iHighlight

        glWebSR.Write("</tbody>" & vbCr)
        glWebSR.Write("</table>" & vbCr)
        Div_Footer_Box(glWebSR)

        ' Chapter 7 is written only for regular-season books; playoff books end after chapter 6.
        If glEncyclopedia.Playoff = False Then
            'PLAYER AWARDS
            Column_Header_Box("summary", "", glWebSR)                    'LINE BOX

            glWebSR.Write("<table alignment=center border=""0"" cellspacing=""2"">" & vbCr)
            glWebSR.Write("<thead>" & vbCr)
            glWebSR.Write("</thead>" & vbCr)
            glWebSR.Write("<tbody>" & vbCr)
            glWebSR.Write("<tr>")
            glWebSR.Write("<td width=20%></td>" & vbCr)
            glWebSR.Write("<td width=10%></td>" & vbCr)
            glWebSR.Write("<td width=60%></td>" & vbCr)
            glWebSR.Write("</tr>" & vbCr)
            glWebSR.Write("<tr>")
            glWebSR.Write("<td align=left colspan=3>" & "CHAPTER 7" & "</td>" & vbCr)
            glWebSR.Write("</tr>")
            glWebSR.Write("<tr>")
            glWebSR.Write("<td align=left colspan=3><strong>" & "PLAYER AWARDS" & "</strong></td>" & vbCr)
            glWebSR.Write("</tr>")

            ' Nineteen award labels. Each label's position plus one is both its award type and its
            ' file number, so "MVP Batting" is type 1 and links to awards_1.htm.
            Highlight = Split("MVP Batting*MVP Pitching*Triple Crown Batting*Triple Crown Pitching*Fielding-Pitcher*Fielding-Catcher*Fielding-1st Base*Fielding-2nd Base*Fielding-3rd Base*Fielding-Shortstop*Fielding-Left Field*Fielding-Center Field*Fielding-Right Field*Leader - BA*Leader - HR*Leader - RBI*Leader - Wins*Leader - Strikeouts*Leader - ERA", "*")

            'AWARDS
            For iHighlight = 0 To UBound(Highlight)
                Dim bCheck = True
                ' Only the two Triple Crown entries (types 3 and 4) are conditional. They are
                ' listed only if at least one glEncAwards entry has that Type, and every other
                ' award is always listed.
                If iHighlight = 2 Or iHighlight = 3 Then
                    bCheck = False
                    Dim j As Integer
                    ' Scans glEncAwards from index 0, unlike the franchise list, and stops at the
                    ' first match. An empty collection leaves bCheck False, so the Triple Crown
                    ' rows are dropped.
                    For j = 0 To glEncAwards.Count - 1
                        If glEncAwards(j).Type = iHighlight + 1 Then
                            bCheck = True
                            Exit For
                        End If
                    Next j
                End If
                If bCheck = True Then
                    sLink = "<a href=reports/awards_" & iHighlight + 1 & ".htm>"
                    glWebSR.Write("<tr>")
                    ' Numbering uses the fixed type, so a missing Triple Crown leaves a gap, for
                    ' example 7.2 followed by 7.5.
                    glWebSR.Write("<td align=left>" & "7." & iHighlight + 1 & "</td>" & vbCr)
                    glWebSR.Write("<td align=left colspan=2>" & sLink & Highlight(iHighlight) & "</a></td>" & vbCr)
                    glWebSR.Write("</tr>")
                End If
            Next iHighlight

            glWebSR.Write("</tbody>" & vbCr)
            glWebSR.Write("</table>" & vbCr)
            Div_Footer_Box(glWebSR)
        End If

        ' Runs in both modes after the last chapter box; nothing may be written to glWebSR after
        ' this call.
        CloseEncHTML()
    End Sub

End Module
