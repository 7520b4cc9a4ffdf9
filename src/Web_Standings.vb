''' <summary>
''' Writes the current year's standings page as an HTML file. WebStandings finds the latest archived
''' game to date the page, prepares the year's output folder and assets, and opens the shared writer
''' glWebSR. It then writes the masthead, and ao fills the column area with one block per
''' conference, calling Web_Div for each division in that conference. Web_Div writes one table per
''' division, with rows in division-position order. Every writer call goes through glWebSR, so it
''' must be opened before ao runs and closed by WebClose after the last write.
''' </summary>
Module Web_Standings

    Public Sub WebStandings(Optional sFileD As String = "", Optional sAssetD As String = "", Optional sWebF_O As String = "")

        Dim X, STR_m, sMo As String
        Dim A, L, r, LCV As Integer

        Dim sN As Boolean

        Dim sLastG As Integer

        ' Scans backwards for the most recent archived game. If none is archived, the loop
        ' finishes with sLastG at 0, so the page date is taken from entry 0.
        For sLastG = glScheduleDB.Count - 1 To 1 Step -1

            If glScheduleDB(sLastG).Archived = True Then
                Exit For
            End If

        Next

        CheckHTML()

        ' Both folders are built from the user path and year, whatever the caller passed in.
        sFileD = glUserPath & "HTML\" & Trim(glYear) & "\"
        sAssetD = glUserPath & "HTML\" & Trim(glYear) & "\assets\"

        SaveAssets(sAssetD)


        Dim sFile As String

        sWebF_O = "standings"

        sFile = sFileD & sWebF_O & ".html"

        ' The StreamWriter on the next line wraps glWebFS, so the file must be opened first.
        OpenWebFile(glWebFS, sFile)

        glWebSR = New System.IO.StreamWriter(glWebFS)

        Call LoadSplitTxt()


        ' Header boxes and Div_Footer_Box calls nest in pairs: wrapper holds masthead1 (left and
        ' right title boxes), then line, then colwrapper. Adding or removing one side breaks the
        ' nesting.
        Column_Header_Box("wrapper", "", glWebSR)

        Column_Header_Box("masthead1", "", glWebSR)
        Column_Header_Box("lefttitle_stats", "", glWebSR)

        X = Trim(glYear) & " - Standings"
        glWebSR.Write("<p " & fClassName("title3") & ">" & X & "</p>")


        Div_Footer_Box(glWebSR)


        Column_Header_Box("righttitle_stats", "", glWebSR)

        ' The date shown is the archived game found by the backward scan, not today's date.
        X = fGetMonth(glScheduleDB(sLastG).Month) & " " & Format(glScheduleDB(sLastG).Day) & ", " & Format(glScheduleDB(sLastG).Year)
        glWebSR.Write("<p " & fClassName("title4") & ">" & X & "</p>")


        Div_Footer_Box(glWebSR)
        Div_Footer_Box(glWebSR)

        Column_Header_Box("line", "", glWebSR)
        glWebSR.Write("<img src="" assets/weekly-line2.jpg"">")
        Div_Footer_Box(glWebSR)

        Column_Header_Box("colwrapper", "", glWebSR)

        ao()

        Div_Footer_Box(glWebSR)


        Div_Footer_Box(glWebSR)


        ' Runs after every write to glWebSR, including those made inside ao and Web_Div.
        WebClose()

    End Sub

    Sub ao()

        Dim D, Conf As Integer
        Dim f As Integer
        Dim LCV As Integer

        ' Conference and division lists are walked from index 1, so entry 0 is never written.
        For Conf = 1 To glConfDB.Count - 1

            Column_Header_Box("colwrapper", Trim(glConfDB(Conf).Name), glWebSR)


            For D = 1 To glDivDB.Count - 1
                ' Only divisions whose Conf field equals this conference index get a table. The
                ' False argument selects regular-season standings.
                If glDivDB(D).Conf = Conf Then
                    Web_Div(D, False)
                End If
            Next

            Div_Footer_Box(glWebSR)

            glWebSR.Write("&nbsp;")
        Next

    End Sub

    Sub Web_Div(sNoDiv As Integer, Optional sChamp As Boolean = False)
        Dim A, X, S, L As Integer
        Dim r As Integer
        Dim N, N_Sc, sO_ScoreStr, sC_ScoreStr As String
        Dim STR_m As String

        Dim s10 As String
        Dim w10, L10 As Integer

        Dim HW As Integer
        Dim HL As Integer
        Dim RW As Integer
        Dim RL As Integer

        Dim B_L As Integer

        Dim ew_HL(2) As Integer
        Dim ew_RL(1) As Integer

        Dim sW As Integer
        Dim sL As Integer

        Dim end_w As Integer
        Dim end_L As Integer

        Dim PCT1 As Single

        Dim t_SB As Integer
        Dim t_SP As Integer

        Dim sNeut As Boolean
        Dim sNeut_Y As Integer

        For X = 1 To glScheduleDB.Count - 1
            If glScheduleDB(X).Neutral = True Then
                sNeut = True
                sNeut_Y = 40
            End If
        Next

        Dim sDiv() As Integer
        Dim sHead() As String
        Dim S_T_data As c_StandingsDB


        ' One table per division. The first row holds the division name followed by the twelve
        ' stat headings from sHead.
        glWebSR.Write("<table " & fClassName("hot_new") & " width=""80%"" border=""0"" cellspacing=""0"">")
        glWebSR.Write("<thead>")

        glWebSR.Write("</thead>")

        glWebSR.Write("<tbody>")


        N_Sc = Trim(glDivDB(sNoDiv).Name)

        sHead = Split("W*L*PCT*GB*E#*L10*Strk*Home*Road*1-Run*X-Inn*X W-L", "*")


        glWebSR.Write("<tr class=""boxhead"">")
        glWebSR.Write("<td " & fClassName("hotl-9") & ">" & Trim(glDivDB(sNoDiv).Name) & "</td>")


        For X = 0 To UBound(sHead)
            glWebSR.Write("<td " & fClassName("hotr-4") & "><strong>" & sHead(X) & "</strong></td>")
        Next
        glWebSR.Write("</tr>")

        S_T_data = New c_StandingsDB
        ' sDiv maps division position to team index so rows come out sorted by DivPos. For
        ' example, a team with DivPos 2 lands in sDiv(2). If two teams share a position, the later
        ' team overwrites the earlier one.
        ReDim sDiv(glTeamsDB.Count - 1)
        For A = 1 To glTeamsDB.Count - 1


            If glTeamsDB(A).Div = sNoDiv Then

                If sChamp = True Then S_T_data = glStandingsDB_C(A) Else S_T_data = glStandingsDB(A)

                sDiv(S_T_data.DivPos) = A

            End If

        Next
        ' Walks positions 1 upward. Empty slots stay 0 and are skipped.
        For A = 1 To glTeamsDB.Count - 1

            If sDiv(A) > 0 Then

                If sChamp = True Then S_T_data = glStandingsDB_C(sDiv(A)) Else S_T_data = glStandingsDB(sDiv(A))

                ' In championship mode, teams with no wins, losses or ties are left out. In
                ' regular mode, every division team gets a row.
                If S_T_data.W + S_T_data.L + S_T_data.T > 0 Or sChamp = False Then

                    glWebSR.Write("<tr>")

                    N_Sc = fGetNameT(sDiv(A), False)

                    glWebSR.Write("<td " & fClassName("hotl-9") & ">" & N_Sc & "</td>")


                    glWebSR.Write("<td " & fClassName("hotr-4") & ">" & Format(S_T_data.W) & "</td>")
                    glWebSR.Write("<td " & fClassName("hotr-4") & ">" & Format(S_T_data.L) & "</td>")
                    glWebSR.Write("<td " & fClassName("hotr-4") & ">" & Format(S_T_data.PCT, "#.000") & "</td>")

                    ' A GB of zero is shown as a dash rather than "0.0".
                    If S_T_data.GB = 0 Then
                        glWebSR.Write("<td " & fClassName("hotr-4") & ">" & "-" & "</td>")
                    Else
                        glWebSR.Write("<td " & fClassName("hotr-4") & ">" & Format(S_T_data.GB, "#.0") & "</td>")
                    End If


                    ' The division leader shows a dash. Any other team with Elim below 1 shows E;
                    ' otherwise the number is shown.
                    If S_T_data.DivPos = 1 Then
                        glWebSR.Write("<td " & fClassName("hotr-4") & ">" & "-" & "</td>")
                    ElseIf S_T_data.Elim < 1 Then
                        glWebSR.Write("<td " & fClassName("hotr-4") & ">" & "E" & "</td>")
                    Else
                        glWebSR.Write("<td " & fClassName("hotr-4") & ">" & Format(S_T_data.Elim) & "</td>")
                    End If


                    w10 = 0
                    L10 = 0

                    ' L10 is read character by character: "1" counts as a win, "0" as a loss, and
                    ' anything else is ignored. For example, "1101" gives 3-1, since Mid past the
                    ' end returns an empty string.
                    For r = 1 To 10
                        If Mid(S_T_data.L10, r, 1) = "1" Then

                            w10 = w10 + 1

                        End If

                        If Mid(S_T_data.L10, r, 1) = "0" Then
                            L10 = L10 + 1
                        End If

                    Next

                    glWebSR.Write("<td " & fClassName("hotr-4") & ">" & Format(w10) & "-" & Format(L10) & "</td>")


                    ' A positive Streak means wins and a negative one means losses. For example,
                    ' -3 prints L3, and 0 prints a dash.
                    If S_T_data.Streak > 0 Then
                        glWebSR.Write("<td " & fClassName("hotr-4") & ">" & "W" & Format(S_T_data.Streak) & "</td>")
                    ElseIf S_T_data.Streak < 0 Then
                        glWebSR.Write("<td " & fClassName("hotr-4") & ">" & "L" & Format(-S_T_data.Streak) & "</td>")
                    Else
                        glWebSR.Write("<td " & fClassName("hotr-4") & ">" & "-" & "</td>")
                    End If

                    glWebSR.Write("<td " & fClassName("hotr-4") & ">" & Format(S_T_data.HW) & "-" & Format(S_T_data.HL) & "</td>")
                    glWebSR.Write("<td " & fClassName("hotr-4") & ">" & Format(S_T_data.RW) & "-" & Format(S_T_data.RL) & "</td>")


                    'ONE-RUN AND EXTRA-INNING GAMES

                    ew_HL(0) = 0
                    ew_HL(1) = 0


                    ew_RL(0) = 0
                    ew_RL(1) = 0

                    ' Games(0) holds the count of game slots. Only slots with a positive schedule
                    ' index are counted.
                    For X = 1 To glTeamGamesDB(sDiv(A)).Games(0)


                        If glTeamGamesDB(sDiv(A)).Games(X) > 0 Then

                            With glScheduleDB(glTeamGamesDB(sDiv(A)).Games(X))

                                ' Championship tables count only games of type 2. Regular tables
                                ' count every archived game.
                                If (sChamp = False Or .type = 2) Then

                                    If .Archived = True Then
                                        ' S picks this team's score column: 1 when it is Team(1),
                                        ' otherwise 0. The opponent's score is in column 1 - S.
                                        S = 0
                                        If .Team(1) = sDiv(A) Then
                                            S = 1
                                        End If


                                        ' A one-run game is any final margin of exactly 1. For
                                        ' example, 4-3 counts as a win if this team scored 4.
                                        If Math.Abs(.Score(0, 0) - .Score(0, 1)) = 1 Then
                                            If .Score(0, S) > .Score(0, 1 - S) Then
                                                ew_RL(0) = ew_RL(0) + 1
                                            Else
                                                ew_RL(1) = ew_RL(1) + 1
                                            End If
                                        End If

                                        ' Games longer than nine innings count as extra-inning
                                        ' games. A tied score falls into the loss slot ew_HL(1).
                                        If .inn > 9 Then

                                            If .Score(0, S) > .Score(0, 1 - S) Then
                                                ew_HL(0) = ew_HL(0) + 1
                                            Else
                                                ew_HL(1) = ew_HL(1) + 1
                                            End If

                                        End If

                                    End If

                                End If

                            End With

                        End If
                    Next


                    glWebSR.Write("<td " & fClassName("hotr-4") & ">" & Format(ew_RL(0)) & "-" & Format(ew_RL(1)) & "</td>")
                    glWebSR.Write("<td " & fClassName("hotr-4") & ">" & Format(ew_HL(0)) & "-" & Format(ew_HL(1)) & "</td>")



                    ' ew_HL is reused here for the expected record, so it is reset after the
                    ' extra-inning cell has been written.
                    t_SB = glTStatsB(sDiv(A)).data(5, 0, 0)
                    t_SP = glTStatsP(sDiv(A)).data(13, 0, 0)

                    ew_HL(0) = 0
                    ew_HL(1) = 0


                    ' When both totals are zero, the formula would divide by zero, so the expected
                    ' record stays 0-0.
                    If t_SB > 0 Or t_SP > 0 Then

                        ' This is a Pythagorean-style ratio with exponent 1.82. For example, 500
                        ' and 400 give about 1.501 / 2.501 ≈ 0.600, so 100 games become 60-40.
                        PCT1 = t_SB ^ 1.82 / (t_SB ^ 1.82 + t_SP ^ 1.82)

                        ew_HL(0) = Math.Round((S_T_data.W + S_T_data.L + S_T_data.T) * PCT1, 0)

                        ' Caps expected wins at games played (ties included), so the expected-loss
                        ' count below can never go negative.
                        If ew_HL(0) > S_T_data.W + S_T_data.L + S_T_data.T Then ew_HL(0) = S_T_data.W + S_T_data.L + S_T_data.T
                        ew_HL(1) = S_T_data.W + S_T_data.L + S_T_data.T - ew_HL(0)

                    End If

                    glWebSR.Write("<td " & fClassName("hotr-4") & ">" & Format(ew_HL(0)) & "-" & Format(ew_HL(1)) & "</td>")

                    glWebSR.Write("</tr>")
                End If
            End If

        Next


        glWebSR.Write("</tbody>")
        glWebSR.Write("</table>")

        ' A non-breaking space separates this division's table from the next one.
        glWebSR.Write("&nbsp;")

    End Sub

End Module
