''' <summary>
''' Builds a one-page pregame sheet for the game indexed by glData.RTSGame: BeginPrint picks the
''' printer from the user options, then the PrintPage handler draws a header line with the matchup,
''' park, night flag and date, a dividing line, and one half-page per team. Each half holds a block
''' starting two thirds across with available relievers and unused non-pitchers, plus fielding depth
''' charts for positions 2 to 9 in four stacked row bands on the left. Every list is gathered as
''' 1-based roster indexes in a local array, bubble-sorted by its own key, then printed one row per
''' entry. Row y values come from a row counter times TextHeight, and x values from fixed fractions
''' of the usable width. The functions at the end read the same global game arrays to tell which
''' field position a batter holds and whether a pitcher is one of the team's listed starters.
''' </summary>
Module Print_Scorecard_Additional
    ''' <summary>
    ''' Prints a single page with both teams, Team(0) in the top half and Team(1) in the bottom.
    ''' HasMorePages is never set, so the document ends after this page.
    ''' </summary>
    Public Class c_PrintScorecard_Additional
        Inherits Drawing.Printing.PrintDocument

        '****************************************************************************************************
        '****************************************************************************************************
        Private Sub PrintScorecard_Additional_BeginPrint(sender As Object, e As System.Drawing.Printing.PrintEventArgs) Handles Me.BeginPrint
            '****************************************************************************************************
            'Sets the printer used.
            '****************************************************************************************************

            Me.PrinterSettings.PrinterName = glUserOptions.DefaultPrinter

        End Sub
        '****************************************************************************************************
        'End Print_Scorecard_Additional.PrintScorecard_Additional_BeginPrint
        '****************************************************************************************************

        '****************************************************************************************************
        '****************************************************************************************************
        Private Sub PrintScorecard_Additional_PrintPage(sender As Object, e As System.Drawing.Printing.PrintPageEventArgs) Handles Me.PrintPage
            '****************************************************************************************************
            'Main printing sub
            '****************************************************************************************************
            Dim iHeight As Integer
            Dim iWidth As Integer
            '
            Dim xPosMargin, yPosMargin As Single
            '
            Dim iPMTop, iPMLeft, iPMRight, iPMBottom As Integer
            '
            Dim TextHeight As Integer
            Dim iDayNumber As Integer
            '
            Dim i, ii, iii, ic As Integer
            '
            Dim TempOut As String
            '
            Dim xPos, yPos As Single
            '
            Dim iPark As Integer
            Dim iLineFont As Integer
            ' Row number where the current fielding band begins; each later band starts at the
            ' previous start plus its longest column plus two.
            Dim iLineEnd As Integer
            '
            With Me.DefaultPageSettings.PaperSize
                ' The names are crossed. iHeight takes the paper width and is used for every
                ' horizontal position, while iWidth takes the paper height and drives every
                ' vertical one.
                iHeight = .Width
                iWidth = .Height
            End With
            '
            xPosMargin = Me.DefaultPageSettings.HardMarginX
            ' Hard margins are the printer's unprintable border, in hundredths of an inch like
            ' Margins, so the two can be added and subtracted directly below.
            yPosMargin = Me.DefaultPageSettings.HardMarginY
            '
            With Me.DefaultPageSettings.Margins
                ' Margins are in hundredths of an inch. The target is 40 from the paper edge less
                ' the hard margin, so a hard margin of 25 gives Left 15. When the hard margin is
                ' over 40, the margin is set to the hard margin itself instead.
                .Left = If(40 - xPosMargin < 0, xPosMargin, 40 - xPosMargin)
                If .Left < 0 Then .Left = xPosMargin
                ' Right copies Left and Bottom copies Top, so the usable area is centred on the
                ' paper.
                .Right = .Left
                .Top = If(40 - yPosMargin < 0, yPosMargin, 40 - yPosMargin)
                If .Top < 0 Then .Top = yPosMargin
                .Bottom = .Top
                '
                iPMLeft = .Left
                iPMRight = .Right
                iPMTop = .Top
                iPMBottom = .Bottom


                '
                iHeight = iHeight - (.Left + .Right + (xPosMargin * 2))  'Do this so we arn't going over the margins
                ' Usable height, worked the same way: a paper height of 1100 with a hard margin of
                ' 25 gives 1100 - 80 = 1020. Half of this value is where the second team's half
                ' begins.
                iWidth = iWidth - (.Top + .Bottom + (yPosMargin * 2))   'Do this so we arn't going over the margins
            End With
            'Set conversion factor based on size of line(must be 8.5pt font) and the max page width
            TextHeight = iWidth / 72
            '
            'Get the day number of the game
            iDayNumber = fGetDayNumber(glScheduleDB(glGA(glData.RTSGame).id).Day, glScheduleDB(glGA(glData.RTSGame).id).Month)
            '
            TempOut = fGetNameT(glGA(glData.RTSGame).Team(0).id, False) & " at " & fGetNameT(glGA(glData.RTSGame).Team(1).id, False)
            ' The park comes from the schedule entry of the game, not from the game record.
            iPark = glScheduleDB(glGA(glData.RTSGame).id).GamePark
            ' A GamePark of 0 means the game is played at the park of schedule Team(1).
            If iPark = 0 Then iPark = glTeamsDB(glScheduleDB(glGA(glData.RTSGame).id).Team(1)).Park
            ' Only the first entry of the park's PName array is printed, followed by its city.
            TempOut &= ", played at " & glParkDB(iPark).PName(0) & ", " & glParkDB(iPark).City
            ' The night marker is inserted before the date so the line reads "... (Night) on
            ' <date>".
            If glScheduleDB(glGA(glData.RTSGame).id).Night = True Then TempOut &= " (Night)"
            TempOut &= " on " & fGetDateG(glScheduleDB(glGA(glData.RTSGame).id).Day, glScheduleDB(glGA(glData.RTSGame).id).Month, glScheduleDB(glGA(glData.RTSGame).id).Year)
            ' The header sits on row 0 of the page at iPMTop with no row offset, which is why each
            ' team's own rows begin at row 2.
            PrintTextC(e, TempOut, iHeight / 2, iPMTop, True, False, False, 8, TextHeight)
            'Center line
            PPLine(e, iHeight * 0.1 + iPMLeft, ((iWidth / 2) + iPMTop), iHeight * 0.8, 1)
            '
            For i = 0 To 1
                ' The bullpen and bench block starts at 66% of the usable width and is 33% wide.
                ' Column offsets below are fractions of the same width.
                xPos = iHeight * 0.66
                ' yPos is the offset of the team's half: 0 for Team(0) and half the usable height
                ' for Team(1). iPMTop is added at each print call.
                yPos = (i * iWidth) / 2
                ' ii is the row counter within a team's half, and each row's y is yPos +
                ' TextHeight * ii + iPMTop. With a usable height of 1020, TextHeight is 1020 / 72
                ' = 14.17, stored as 14, and Team(1)'s row 2 lands at 510 + 28 + iPMTop.
                ii = 2
                'Team name
                PrintTextC(e, fGetNameT(glGA(glData.RTSGame).Team(i).id, False), iHeight / 2, yPos + (TextHeight * ii) + iPMTop, True, False, False, 8, TextHeight)
                'Print bullpen header line
                Dim ipitches() As Integer = New Integer() {0}
                ' e1 counts the entries in ipitches; slot 0 is never filled, so the lists are read
                ' from 1 to e1.
                Dim e1 As Integer = 0
                ' The team name uses row 2 and the bullpen header row 4, leaving row 3 blank.
                ii += 2
                ' Base font size for the block; some columns print one point smaller and long
                ' fielding names two points smaller.
                Dim FontSizeP As Integer = 8
                'Get the team's game number
                Dim iDayNo As Integer
                ' Team game number, used to index the FAT_Relief profile below.
                iDayNo = fGetTeamGameNo(glGA(glData.RTSGame).Team(i).id, glGA(glData.RTSGame).id)
                'Print
                PrintRectangle(e, xPos, yPos + (TextHeight * ii) + iPMTop, iHeight * (0.33), TextHeight)
                PrintText(e, "Bullpen", xPos, yPos + (TextHeight * ii) + iPMTop, True, False, False, FontSizeP, TextHeight)
                ' The IP column is filled from the pitcher's stats with this team, the Act column
                ' from the database totals; both print a count divided by 3 and cut down by Int.
                PrintTextR(e, "IP", xPos + (iHeight * (0.22)), yPos + (TextHeight * ii) + iPMTop, True, False, False, FontSizeP, TextHeight)
                PrintTextR(e, "Act", xPos + (iHeight * (0.26)), yPos + (TextHeight * ii) + iPMTop, True, False, False, FontSizeP, TextHeight)
                PrintTextR(e, "ERA", xPos + (iHeight * (0.3)), yPos + (TextHeight * ii) + iPMTop, True, False, False, FontSizeP, TextHeight)
                'Print relief availabilty(are they listed as available for THIS game)
                For iii = 1 To glGame(glData.RTSGame).glTeam(i).PitchRoster.Count - 1
                    With glGame(glData.RTSGame).glTeam(i).PitchRoster(iii)
                        ' Pitchers already used in this game and those with a Relief of 0 are left
                        ' out of the bullpen list.
                        If .InGame = False And .Relief > 0 Then
                            e1 += 1
                            ' ReDim Preserve grows the array by one slot per match, keeping the
                            ' roster indexes already stored.
                            ReDim Preserve ipitches(e1)
                            ipitches(e1) = iii
                        End If
                    End With
                Next iii
                'Sort by Back stats
                Dim bSwitch As Boolean
                Dim iTemp As Integer
                ' Bubble sort, repeated until a pass makes no swap. It orders ascending by
                ' ReliefBonus, and ties put the higher Relief first. With 0 or 1 pitcher the inner
                ' loop does not run.
                Do
                    ' The flag starts each pass as true and is cleared by any swap, so the loop
                    ' ends after a full pass with no swap.
                    bSwitch = True
                    ' Each pass compares neighbours 1 and 2 up to e1-1 and e1, so the last pair
                    ' reaches the final slot without going past it.
                    For iii = 1 To e1 - 1
                        Dim bSwitchCriteria As Boolean = False
                        If glGame(glData.RTSGame).glTeam(i).PitchRoster(ipitches(iii)).ReliefBonus > glGame(glData.RTSGame).glTeam(i).PitchRoster(ipitches(iii + 1)).ReliefBonus Then bSwitchCriteria = True
                        ' Tie example: two pitchers both with ReliefBonus 1 and Relief 3 then 5
                        ' are swapped, so the Relief 5 pitcher prints first.
                        If glGame(glData.RTSGame).glTeam(i).PitchRoster(ipitches(iii)).ReliefBonus = glGame(glData.RTSGame).glTeam(i).PitchRoster(ipitches(iii + 1)).ReliefBonus Then If glGame(glData.RTSGame).glTeam(i).PitchRoster(ipitches(iii)).Relief < glGame(glData.RTSGame).glTeam(i).PitchRoster(ipitches(iii + 1)).Relief Then bSwitchCriteria = True
                        If bSwitchCriteria Then
                            iTemp = ipitches(iii)
                            ipitches(iii) = ipitches(iii + 1)
                            ipitches(iii + 1) = iTemp
                            ' Any swap forces another full pass.
                            bSwitch = False
                        End If
                    Next iii
                Loop Until bSwitch = True
                '
                For ic = 1 To e1
                    With glGame(glData.RTSGame).glTeam(i).PitchRoster(ipitches(ic))
                        ' One row per listed reliever below the header; nothing here limits how
                        ' many rows the bullpen takes.
                        ii += 1
                        'Pitcher name
                        TempOut = Trim(.cName) & " " & Trim(.sName)
                        ' Trim strips padding from both name parts before they are joined with a
                        ' single space.
                        PrintText(e, TempOut, xPos, yPos + (TextHeight * ii) + iPMTop, False, False, False, FontSizeP, TextHeight)
                        'Pitcher throws
                        TempOut = "L"
                        ' Throws 1 prints "R" and anything else "L". Switch overrides both with
                        ' "B".
                        If .Throws = 1 Then TempOut = "R"
                        If .Switch = True Then TempOut = "B"
                        ' Hand column at 0.16 of the usable width past the start of the block.
                        PrintTextR(e, TempOut, xPos + (iHeight * 0.16), yPos + (TextHeight * ii) + iPMTop, False, False, False, FontSizeP, TextHeight)
                        'Pitcher reliec value
                        TempOut = Format(.Relief, "")
                        ' Format with an empty format string prints the plain number, for example
                        ' 4 as "4".
                        PrintTextR(e, TempOut, xPos + (iHeight * 0.18), yPos + (TextHeight * ii) + iPMTop, False, False, False, FontSizeP, TextHeight)
                        'days rest codes(watch font size)
                        If .ReliefBonus > 0 Then
                            TempOut = Format(.ReliefBonus, "")
                            ' The bonus is drawn one point smaller at 0.19, just past the Relief
                            ' value at 0.18, and is skipped entirely when it is 0 or less.
                            PrintTextR(e, TempOut, xPos + (iHeight * 0.19), (yPos + (TextHeight * ii) + iPMTop), False, False, False, FontSizeP - 1, TextHeight)
                        End If
                        'IP in relief... currently in total
                        TempOut = Format(Int((glPitchersDB(.MainID).Stats.Real_T(8)) / 3), "")
                        ' Example: a total of 47 gives Int(47 / 3) = 15, so the remainder is
                        ' dropped rather than rounded.
                        PrintTextR(e, TempOut, xPos + (iHeight * 0.26), yPos + (TextHeight * ii) + iPMTop, False, False, False, FontSizeP, TextHeight)
                        'ERA
                        Dim FoundP, iSEP As Integer
                        ' Reset for each pitcher; a value of 0 means no team stats entry was found
                        ' and the IP column stays blank.
                        iSEP = 0
                        ' The player's six team slots are scanned for this game's team id; the
                        ' first match gives the index into glPTStatsP.
                        For iii = 0 To 5
                            If glUIDDB(.UID).TeamPT(iii) = glGA(glData.RTSGame).Team(i).id Then
                                iSEP = glUIDDB(.UID).TeamPS(iii)
                                Exit For
                            End If
                        Next iii
                        ' Only slot values above 0 are used as indexes, so a found slot holding 0
                        ' also leaves the column empty.
                        If iSEP > 0 Then
                            ' FoundP is an Integer here, so the value is the truncated third of
                            ' Data(11, 0, 0).
                            FoundP = Int(glPTStatsP(iSEP).Data(11, 0, 0) / 3)
                            PrintTextR(e, Format(FoundP, ""), xPos + (iHeight * 0.22), yPos + (TextHeight * ii) + iPMTop, False, False, False, FontSizeP, TextHeight)
                        End If
                        ' The "#0.00" pattern keeps the leading digit and two decimals, so 0.5
                        ' prints as "0.50".
                        TempOut = Format(fGetERAT(glPitchersDB(.MainID).Stats), "#0.00")
                        PrintTextR(e, TempOut, xPos + (iHeight * 0.3), yPos + (TextHeight * ii) + iPMTop, False, False, False, FontSizeP, TextHeight)
                        'Starter code
                        TempOut = ""
                        ' "S" marks one of the team's six listed starters. "B" is appended when
                        ' FAT_Relief for this team game number is above 0, so "SB" is possible.
                        If fIsStarterP(ipitches(ic), i) = True Then TempOut = "S"
                        'Final...(labeled in courier)
                        If glPitchersDB(.MainID).Profile.FAT_Relief(iDayNo) > 0 Then TempOut &= "B"
                        ' The code column at 0.32 is the last one inside the 0.33-wide block; an
                        ' empty string prints when neither mark applies.
                        PrintTextR(e, TempOut, xPos + (iHeight * 0.32), yPos + (TextHeight * ii) + iPMTop, False, False, False, FontSizeP, TextHeight)
                    End With
                Next ic
                'Print bench header line
                ii += 2
                Dim iTotals As Integer
                ' The reliever count is kept for the 35-row cap below. ReDim without Preserve
                ' empties the list for the bench.
                iTotals = e1   'save the end of relieve pitchers, beginning of benter
                ' e1 is reused as the bench count, and the header row sits two rows below the last
                ' reliever row.
                e1 = 0
                ReDim ipitches(0)
                'Print
                PrintRectangle(e, xPos, yPos + (TextHeight * ii) + iPMTop, iHeight * (0.33), TextHeight)
                PrintText(e, "Bench", xPos, yPos + (TextHeight * ii) + iPMTop, True, False, False, FontSizeP, TextHeight)
                ' Bench columns mirror the bullpen ones: AB from the player's stats with this
                ' team, Act from database totals Real_T(2), Avg from Real_T(19).
                PrintTextR(e, "AB", xPos + (iHeight * (0.22)), yPos + (TextHeight * ii) + iPMTop, True, False, False, FontSizeP, TextHeight)
                PrintTextR(e, "Act", xPos + (iHeight * (0.26)), yPos + (TextHeight * ii) + iPMTop, True, False, False, FontSizeP, TextHeight)
                PrintTextR(e, "Avg", xPos + (iHeight * (0.3)), yPos + (TextHeight * ii) + iPMTop, True, False, False, FontSizeP, TextHeight)
                '
                For iii = 1 To glGame(glData.RTSGame).glTeam(i).BatRoster.Count - 1
                    ' Like the bullpen loop, roster index 0 is skipped.
                    With glGame(glData.RTSGame).glTeam(i).BatRoster(iii)
                        ' Only players not in the game with Pitcher 0 are listed.
                        If .InGame = False And .Pitcher = 0 Then  'Only get benter batters
                            ' Same 1-based growth pattern as the bullpen list, starting again from
                            ' an empty array.
                            e1 += 1
                            ReDim Preserve ipitches(e1)
                            ipitches(e1) = iii
                        End If
                    End With
                Next iii
                'Sort by Back stats
                Do
                    bSwitch = True
                    For iii = 1 To e1 - 1
                        Dim bSwitchCriteria As Boolean = False
                        ' The swap happens when the left value is smaller, so the list runs from
                        ' highest to lowest Real_T(19); equal values are never swapped and keep
                        ' roster order.
                        If glBattersDB(glGame(glData.RTSGame).glTeam(i).BatRoster(ipitches(iii)).MainID).Stats.Real_T(19) < glBattersDB(glGame(glData.RTSGame).glTeam(i).BatRoster(ipitches(iii + 1)).MainID).Stats.Real_T(19) Then bSwitchCriteria = True
                        If bSwitchCriteria Then
                            iTemp = ipitches(iii)
                            ipitches(iii) = ipitches(iii + 1)
                            ipitches(iii + 1) = iTemp
                            bSwitch = False
                        End If
                    Next iii
                Loop Until bSwitch = True
                'Cannot overflow down
                If iTotals + e1 > 35 Then e1 = 35 - iTotals
                '
                For ic = 1 To e1
                    ' The list is sorted before the cap, so the cut rows are the lowest
                    ' Real_T(19). Example: 9 relievers and 30 bench players give e1 = 26. If the
                    ' relievers alone exceed 35, e1 goes negative and no bench row prints.
                    With glGame(glData.RTSGame).glTeam(i).BatRoster(ipitches(ic))
                        ii += 1
                        'Batter name
                        TempOut = Trim(.cName) & " " & Trim(.sName)
                        ' Same trimmed two-part name as the bullpen rows.
                        PrintText(e, TempOut, xPos, yPos + (TextHeight * ii) + iPMTop, False, False, False, FontSizeP, TextHeight)
                        'Batter Bats
                        TempOut = "L"
                        ' Bats 1 prints "R", 4 prints "S", and any other value "L".
                        If .Bats = 1 Then TempOut = "R"
                        If .Bats = 4 Then TempOut = "S"
                        PrintTextR(e, TempOut, xPos + (iHeight * 0.16), yPos + (TextHeight * ii) + iPMTop, False, False, False, FontSizeP, TextHeight)
                        'Speed, steal
                        TempOut = Format(.Speed, "") & .Steal
                        ' Steal is appended directly after Speed with no separator, so the two
                        ' appear as one string.
                        PrintTextR(e, TempOut, xPos + (iHeight * 0.185), yPos + (TextHeight * ii) + iPMTop, False, False, False, FontSizeP, TextHeight)
                        'Jump
                        TempOut = Format(.Jump, "")
                        ' Jump sits at 0.193, close to the Speed and Steal string at 0.185.
                        PrintTextR(e, TempOut, xPos + (iHeight * 0.193), yPos + (TextHeight * ii) + iPMTop, False, False, False, FontSizeP, TextHeight)
                        '
                        TempOut = Format(glBattersDB(.MainID).Stats.Real_T(2), "")
                        ' Real_T(2) from the database totals fills the Act column.
                        PrintTextR(e, TempOut, xPos + (iHeight * 0.26), yPos + (TextHeight * ii) + iPMTop, False, False, False, FontSizeP, TextHeight)
                        'AB with this team
                        Dim FoundP As Single
                        Dim iSEP As Integer
                        iSEP = 0
                        For iii = 0 To 5
                            ' Same six-slot search as for pitchers, using the batter slot arrays
                            ' TeamBT and TeamBS.
                            If glUIDDB(.UID).TeamBT(iii) = glGA(glData.RTSGame).Team(i).id Then
                                iSEP = glUIDDB(.UID).TeamBS(iii)
                                Exit For
                            End If
                        Next iii
                        ' With no matching slot the AB column is left empty for this row.
                        If iSEP > 0 Then
                            FoundP = glPTStatsB(iSEP).Data(4, 0, 0)
                            PrintTextR(e, Format(FoundP, ""), xPos + (iHeight * 0.22), yPos + (TextHeight * ii) + iPMTop, False, False, False, FontSizeP, TextHeight)
                        End If
                        ' The "#.000" pattern prints no digit before the point, so 0.275 prints as
                        ' ".275".
                        TempOut = Format(glBattersDB(.MainID).Stats.Real_T(19), "#.000")
                        PrintTextR(e, TempOut, xPos + (iHeight * 0.3), yPos + (TextHeight * ii) + iPMTop, False, False, False, FontSizeP, TextHeight)
                    End With
                Next ic
                '
                'Print fielding by position
                '
                Dim BenchEnd As Integer
                ' bs is passed as the bold flag: true only for the player in the lineup at the
                ' position being listed.
                Dim bs As Boolean
                Dim sc As Integer
                ' BenchEnd is reset for each band and holds the longest column count in it.
                BenchEnd = 0
                ' iLineFont is a field position number here. Positions 7, 8 and 9 share the first
                ' row band, centered at 10%, 30% and 50% of the usable width, each column 18%
                ' wide.
                For iLineFont = 7 To 9
                    ' Every column in a band starts at row 4. BenchEnd keeps the longest column so
                    ' the next band starts below all of them.
                    ii = 4
                    ' Each position builds its list from an emptied single-slot array.
                    e1 = 0
                    ReDim ipitches(e1)
                    ' Every roster batter is checked here, including players in the game, unlike
                    ' the bench list.
                    For iii = 1 To glGame(glData.RTSGame).glTeam(i).BatRoster.Count - 1
                        With glGame(glData.RTSGame).glTeam(i).BatRoster(iii)
                            ' Only players with a Def rating above 0 at this position are listed.
                            If .Fielding(iLineFont).Def > 0 Then
                                e1 += 1
                                ReDim Preserve ipitches(e1)
                                ipitches(e1) = iii
                            End If
                        End With
                    Next iii
                    '
                    'Sort by getter Defense
                    Do
                        bSwitch = True
                        For iii = 1 To e1 - 1
                            Dim bSwitchCriteria As Boolean = False
                            'Get the top defesne
                            Dim TD, tArm, PInNum As Integer
                            Dim ix As Integer
                            '
                            PInNum = fInLineupP(ipitches(iii), i)
                            ' Ranking key, largest first. Being in the lineup at this position
                            ' adds 10000, then Def counts 1000 each, Arm 100 each and FError 1
                            ' each. Example: Def 2, Arm 3, FError 8 gives 2308, or 12308 for the
                            ' player playing here. The parts stay in separate digits only while
                            ' Arm is under 10 and FError under 100. A larger FError ranks higher.
                            TD = glGame(glData.RTSGame).glTeam(i).BatRoster(ipitches(iii)).Fielding(iLineFont).Def * 1000
                            tArm = glGame(glData.RTSGame).glTeam(i).BatRoster(ipitches(iii)).Fielding(iLineFont).Arm * 100
                            TD += tArm
                            TD += glGame(glData.RTSGame).glTeam(i).BatRoster(ipitches(iii)).Fielding(iLineFont).FError
                            If PInNum = iLineFont Then TD += 10000
                            '
                            'Sort here
                            PInNum = fInLineupP(ipitches(iii + 1), i)
                            ' For the neighbour, tArm holds the whole key and ix its Arm part, so
                            ' the names do not match their contents here.
                            tArm = glGame(glData.RTSGame).glTeam(i).BatRoster(ipitches(iii + 1)).Fielding(iLineFont).Def * 1000
                            ix = glGame(glData.RTSGame).glTeam(i).BatRoster(ipitches(iii + 1)).Fielding(iLineFont).Arm * 100
                            tArm += ix
                            tArm += glGame(glData.RTSGame).glTeam(i).BatRoster(ipitches(iii + 1)).Fielding(iLineFont).FError
                            If PInNum = iLineFont Then tArm += 10000
                            ' Swapping when the left key is smaller sorts the column from largest
                            ' key to smallest. Example: a bench player at 2308 is moved below the
                            ' starter at 12100.
                            If TD < tArm Then bSwitchCriteria = True
                            If bSwitchCriteria Then
                                iTemp = ipitches(iii)
                                ipitches(iii) = ipitches(iii + 1)
                                ipitches(iii + 1) = iTemp
                                bSwitch = False
                            End If
                        Next iii
                    Loop Until bSwitch = True
                    '
                    If e1 > BenchEnd Then BenchEnd = e1
                    '
                    Select Case iLineFont
                        ' Column centres for the band: left field at 10%, centre at 30%, right at
                        ' 50% of the usable width, shifted by the left margin.
                        Case 7
                            xPos = iHeight * 0.1 + iPMLeft
                        Case 8
                            xPos = iHeight * 0.3 + iPMLeft
                        Case 9
                            xPos = iHeight * 0.5 + iPMLeft
                    End Select
                    ' The header box starts 0.09 of the width left of the column centre and is
                    ' 0.18 wide, so it spans the centre symmetrically. With a width of 770 and
                    ' xPos 92, it runs from about 23 to 161.
                    PrintRectangle(e, xPos - (0.09 * iHeight), yPos + (TextHeight * ii) + iPMTop, iHeight * 0.18, TextHeight)
                    ' The position's full name is written on the header row; the entries start one
                    ' row lower.
                    PrintTextC(e, fGetFieldPos(iLineFont), xPos, yPos + (TextHeight * ii) + iPMTop, True, False, False, FontSizeP, TextHeight)
                    '
                    For ic = 1 To e1
                        ' ii advances one row per player, so a band's column ends at its start row
                        ' plus its entry count.
                        ii += 1
                        'PIn
                        iii = fInLineupP(ipitches(ic), i)
                        '
                        If iii = iLineFont Then
                            ' The player in the current lineup at this position prints bold, and
                            ' all others print plain.
                            bs = True
                        Else
                            bs = False
                        End If
                        'Name
                        With glGame(glData.RTSGame).glTeam(i).BatRoster(ipitches(ic))
                            TempOut = fGetName1(.UID)
                            ' A player in the lineup at another position gets that position in
                            ' brackets, for example "Name [1B]"; players not in the lineup get
                            ' nothing added.
                            If iii > 0 And iii <> iLineFont Then TempOut &= " [" & fGetFieldPosShort(iii, False) & "]"
                            ' Names of 15 characters or fewer print at size 8; longer ones drop to
                            ' size 6 to fit the 0.18-wide column.
                            If Len(TempOut) <= 15 Then
                                PrintText(e, TempOut, xPos - (0.09 * iHeight), yPos + (TextHeight * ii) + iPMTop, bs, False, False, FontSizeP, TextHeight)
                            Else
                                PrintText(e, TempOut, xPos - (0.09 * iHeight), yPos + (TextHeight * ii) + iPMTop, bs, False, False, FontSizeP - 2, TextHeight)
                            End If
                            '
                            TempOut = Format(.Fielding(iLineFont).Def, "") & "-(" & Format(.Fielding(iLineFont).Arm, "") & ")-"
                            ' The rating string is Def, Arm in brackets, then FError: Def 2, Arm 3
                            ' and FError 8 print as "2-(3)-8".
                            TempOut &= Format(.Fielding(iLineFont).FError, "")
                            ' The rating is placed at 0.03 of the width right of the centre,
                            ' between the name and the tally.
                            PrintTextC(e, TempOut, xPos + (0.03 * iHeight), yPos + (TextHeight * ii) + iPMTop, bs, False, False, FontSizeP - 1, TextHeight)
                            'Second Def tally
                            TempOut = Format(glBattersDB(.MainID).Stats.RealF_T(1, iLineFont), "")
                            ' The tally from RealF_T(1, position) goes at the column's right edge,
                            ' 0.09 past the centre.
                            PrintTextR(e, TempOut, xPos + (0.09 * iHeight), yPos + (TextHeight * ii) + iPMTop, bs, False, False, FontSizeP - 1, TextHeight)
                        End With
                    Next ic
                Next iLineFont
                '
                ii = 4 + BenchEnd + 2
                ' Example: if the longest outfield column has 5 players, rows 5 to 9 hold them,
                ' row 10 is blank and this band's headers go on row 4 + 5 + 2 = 11.
                iLineEnd = ii
                ' Reset so only the columns in this band decide where the next one starts.
                BenchEnd = 0
                For sc = 4 To 5
                    ' Changing the loop variable means this loop runs only for positions 4 and 6.
                    ' On the second pass sc jumps from 5 to 6, and Next then moves it to 7, which
                    ' is past the limit of 5. Both positions share the same row band.
                    If sc = 5 Then sc = 6
                    ' Both columns in the band start on the same row.
                    ii = iLineEnd
                    e1 = 0
                    ReDim ipitches(e1)
                    For iii = 1 To glGame(glData.RTSGame).glTeam(i).BatRoster.Count - 1
                        With glGame(glData.RTSGame).glTeam(i).BatRoster(iii)
                            If .Fielding(sc).Def > 0 Then
                                e1 += 1
                                ReDim Preserve ipitches(e1)
                                ipitches(e1) = iii
                            End If
                        End With
                    Next iii
                    '
                    'Sort by getter Defense
                    Do
                        bSwitch = True
                        For iii = 1 To e1 - 1
                            Dim bSwitchCriteria As Boolean = False
                            'Get the top defesne
                            Dim TD, tArm, PInNum As Integer
                            Dim ix As Integer
                            '
                            PInNum = fInLineupP(ipitches(iii), i)
                            ' Same ranking key as the outfield lists. Arm counts in the order here
                            ' even though the printed rating for these positions leaves it out.
                            TD = glGame(glData.RTSGame).glTeam(i).BatRoster(ipitches(iii)).Fielding(sc).Def * 1000
                            tArm = glGame(glData.RTSGame).glTeam(i).BatRoster(ipitches(iii)).Fielding(sc).Arm * 100
                            TD += tArm
                            TD += glGame(glData.RTSGame).glTeam(i).BatRoster(ipitches(iii)).Fielding(sc).FError
                            If PInNum = sc Then TD += 10000
                            '
                            'Sort here
                            PInNum = fInLineupP(ipitches(iii + 1), i)
                            tArm = glGame(glData.RTSGame).glTeam(i).BatRoster(ipitches(iii + 1)).Fielding(sc).Def * 1000
                            ix = glGame(glData.RTSGame).glTeam(i).BatRoster(ipitches(iii + 1)).Fielding(sc).Arm * 100
                            tArm += ix
                            tArm += glGame(glData.RTSGame).glTeam(i).BatRoster(ipitches(iii + 1)).Fielding(sc).FError
                            If PInNum = sc Then tArm += 10000
                            If TD < tArm Then bSwitchCriteria = True
                            If bSwitchCriteria Then
                                iTemp = ipitches(iii)
                                ipitches(iii) = ipitches(iii + 1)
                                ipitches(iii + 1) = iTemp
                                bSwitch = False
                            End If
                        Next iii
                    Loop Until bSwitch = True
                    '
                    If e1 > BenchEnd Then BenchEnd = e1
                    '
                    Select Case sc
                        Case 4
                            ' Position 4 is centred at 40% and position 6 at 20%, between the
                            ' outfield columns above.
                            xPos = iHeight * 0.4 + iPMLeft
                        Case 6
                            xPos = iHeight * 0.2 + iPMLeft
                    End Select
                    ' Same centred 0.18-wide header box as the outfield bands.
                    PrintRectangle(e, xPos - (0.09 * iHeight), yPos + (TextHeight * ii) + iPMTop, iHeight * 0.18, TextHeight)
                    PrintTextC(e, fGetFieldPos(sc), xPos, yPos + (TextHeight * ii) + iPMTop, True, False, False, FontSizeP, TextHeight)
                    '
                    For ic = 1 To e1
                        ii += 1
                        'PIn
                        iii = fInLineupP(ipitches(ic), i)
                        '
                        If iii = sc Then
                            bs = True
                        Else
                            bs = False
                        End If
                        'Name
                        With glGame(glData.RTSGame).glTeam(i).BatRoster(ipitches(ic))
                            TempOut = fGetName1(.UID)
                            If iii > 0 And iii <> sc Then TempOut &= " [" & fGetFieldPosShort(iii, False) & "]"
                            If Len(TempOut) <= 15 Then
                                PrintText(e, TempOut, xPos - (0.09 * iHeight), yPos + (TextHeight * ii) + iPMTop, bs, False, False, FontSizeP, TextHeight)
                            Else
                                PrintText(e, TempOut, xPos - (0.09 * iHeight), yPos + (TextHeight * ii) + iPMTop, bs, False, False, FontSizeP - 2, TextHeight)
                            End If
                            '
                            TempOut = Format(.Fielding(sc).Def, "") & "-"
                            ' Here the rating is only Def and FError, so Def 2 with FError 8
                            ' prints "2-8".
                            TempOut &= Format(.Fielding(sc).FError, "")
                            PrintTextC(e, TempOut, xPos + (0.03 * iHeight), yPos + (TextHeight * ii) + iPMTop, bs, False, False, FontSizeP - 1, TextHeight)
                            'Second Def tally
                            TempOut = Format(glBattersDB(.MainID).Stats.RealF_T(1, sc), "")
                            PrintTextR(e, TempOut, xPos + (0.09 * iHeight), yPos + (TextHeight * ii) + iPMTop, bs, False, False, FontSizeP - 1, TextHeight)
                        End With
                    Next ic
                Next sc
                '
                ii = iLineEnd + BenchEnd + 2
                ' The third band starts two rows below the longest column of the 4-and-6 band.
                iLineEnd = ii
                BenchEnd = 0
                For sc = 3 To 4
                    ' Same jump as the 4-and-6 band. On the second pass sc is set from 4 to 5, and
                    ' Next takes it to 6, so only positions 3 and 5 are printed here.
                    If sc = 4 Then sc = 5
                    ' Each column in the band restarts at the shared first row.
                    ii = iLineEnd
                    e1 = 0
                    ReDim ipitches(e1)
                    For iii = 1 To glGame(glData.RTSGame).glTeam(i).BatRoster.Count - 1
                        With glGame(glData.RTSGame).glTeam(i).BatRoster(iii)
                            If .Fielding(sc).Def > 0 Then
                                e1 += 1
                                ReDim Preserve ipitches(e1)
                                ipitches(e1) = iii
                            End If
                        End With
                    Next iii
                    '
                    'Sort by getter Defense
                    Do
                        bSwitch = True
                        For iii = 1 To e1 - 1
                            Dim bSwitchCriteria As Boolean = False
                            'Get the top defesne
                            Dim TD, tArm, PInNum As Integer
                            Dim ix As Integer
                            '
                            PInNum = fInLineupP(ipitches(iii), i)
                            TD = glGame(glData.RTSGame).glTeam(i).BatRoster(ipitches(iii)).Fielding(sc).Def * 1000
                            tArm = glGame(glData.RTSGame).glTeam(i).BatRoster(ipitches(iii)).Fielding(sc).Arm * 100
                            TD += tArm
                            TD += glGame(glData.RTSGame).glTeam(i).BatRoster(ipitches(iii)).Fielding(sc).FError
                            If PInNum = sc Then TD += 10000
                            '
                            'Sort here
                            PInNum = fInLineupP(ipitches(iii + 1), i)
                            tArm = glGame(glData.RTSGame).glTeam(i).BatRoster(ipitches(iii + 1)).Fielding(sc).Def * 1000
                            ix = glGame(glData.RTSGame).glTeam(i).BatRoster(ipitches(iii + 1)).Fielding(sc).Arm * 100
                            tArm += ix
                            tArm += glGame(glData.RTSGame).glTeam(i).BatRoster(ipitches(iii + 1)).Fielding(sc).FError
                            If PInNum = sc Then tArm += 10000
                            If TD < tArm Then bSwitchCriteria = True
                            If bSwitchCriteria Then
                                iTemp = ipitches(iii)
                                ipitches(iii) = ipitches(iii + 1)
                                ipitches(iii + 1) = iTemp
                                bSwitch = False
                            End If
                        Next iii
                    Loop Until bSwitch = True
                    '
                    If e1 > BenchEnd Then BenchEnd = e1
                    '
                    Select Case sc
                        Case 3
                            ' Position 3 is centred at 50% and position 5 at 10%.
                            xPos = iHeight * 0.5 + iPMLeft
                        Case 5
                            xPos = iHeight * 0.1 + iPMLeft
                    End Select
                    PrintRectangle(e, xPos - (0.09 * iHeight), yPos + (TextHeight * ii) + iPMTop, iHeight * 0.18, TextHeight)
                    PrintTextC(e, fGetFieldPos(sc), xPos, yPos + (TextHeight * ii) + iPMTop, True, False, False, FontSizeP, TextHeight)
                    '
                    For ic = 1 To e1
                        ii += 1
                        'PIn
                        iii = fInLineupP(ipitches(ic), i)
                        '
                        If iii = sc Then
                            bs = True
                        Else
                            bs = False
                        End If
                        'Name
                        With glGame(glData.RTSGame).glTeam(i).BatRoster(ipitches(ic))
                            TempOut = fGetName1(.UID)
                            If iii > 0 And iii <> sc Then TempOut &= " [" & fGetFieldPosShort(iii, False) & "]"
                            If Len(TempOut) <= 15 Then
                                PrintText(e, TempOut, xPos - (0.09 * iHeight), yPos + (TextHeight * ii) + iPMTop, bs, False, False, FontSizeP, TextHeight)
                            Else
                                PrintText(e, TempOut, xPos - (0.09 * iHeight), yPos + (TextHeight * ii) + iPMTop, bs, False, False, FontSizeP - 2, TextHeight)
                            End If
                            '
                            TempOut = Format(.Fielding(sc).Def, "") & "-"
                            TempOut &= Format(.Fielding(sc).FError, "")
                            PrintTextC(e, TempOut, xPos + (0.03 * iHeight), yPos + (TextHeight * ii) + iPMTop, bs, False, False, FontSizeP - 1, TextHeight)
                            'Second Def tally
                            TempOut = Format(glBattersDB(.MainID).Stats.RealF_T(1, sc), "")
                            PrintTextR(e, TempOut, xPos + (0.09 * iHeight), yPos + (TextHeight * ii) + iPMTop, bs, False, False, FontSizeP - 1, TextHeight)
                        End With
                    Next ic
                Next sc
                '
                ii = iLineEnd + BenchEnd + 2
                iLineEnd = ii
                ' Reset so the final band measures only its own column.
                BenchEnd = 0
                ' Single pass for position 2 alone, centered 30% across.
                For sc = 2 To 2
                    ' Position 2 starts two rows below the longest column of the 3-and-5 band.
                    ii = iLineEnd
                    e1 = 0
                    ReDim ipitches(e1)
                    For iii = 1 To glGame(glData.RTSGame).glTeam(i).BatRoster.Count - 1
                        With glGame(glData.RTSGame).glTeam(i).BatRoster(iii)
                            If .Fielding(sc).Def > 0 Then
                                e1 += 1
                                ReDim Preserve ipitches(e1)
                                ipitches(e1) = iii
                            End If
                        End With
                    Next iii
                    '
                    'Sort by getter Defense
                    Do
                        bSwitch = True
                        For iii = 1 To e1 - 1
                            Dim bSwitchCriteria As Boolean = False
                            'Get the top defesne
                            Dim TD, tArm, PInNum As Integer
                            Dim ix As Integer
                            '
                            PInNum = fInLineupP(ipitches(iii), i)
                            TD = glGame(glData.RTSGame).glTeam(i).BatRoster(ipitches(iii)).Fielding(sc).Def * 1000
                            tArm = glGame(glData.RTSGame).glTeam(i).BatRoster(ipitches(iii)).Fielding(sc).Arm * 100
                            TD += tArm
                            TD += glGame(glData.RTSGame).glTeam(i).BatRoster(ipitches(iii)).Fielding(sc).FError
                            If PInNum = sc Then TD += 10000
                            '
                            'Sort here
                            PInNum = fInLineupP(ipitches(iii + 1), i)
                            tArm = glGame(glData.RTSGame).glTeam(i).BatRoster(ipitches(iii + 1)).Fielding(sc).Def * 1000
                            ix = glGame(glData.RTSGame).glTeam(i).BatRoster(ipitches(iii + 1)).Fielding(sc).Arm * 100
                            tArm += ix
                            tArm += glGame(glData.RTSGame).glTeam(i).BatRoster(ipitches(iii + 1)).Fielding(sc).FError
                            If PInNum = sc Then tArm += 10000
                            If TD < tArm Then bSwitchCriteria = True
                            If bSwitchCriteria Then
                                iTemp = ipitches(iii)
                                ipitches(iii) = ipitches(iii + 1)
                                ipitches(iii + 1) = iTemp
                                bSwitch = False
                            End If
                        Next iii
                    Loop Until bSwitch = True
                    '
                    If e1 > BenchEnd Then BenchEnd = e1
                    '
                    Select Case sc
                        Case 2
                            ' The Select has a single case, so xPos is always set for this band.
                            xPos = iHeight * 0.3 + iPMLeft
                    End Select
                    PrintRectangle(e, xPos - (0.09 * iHeight), yPos + (TextHeight * ii) + iPMTop, iHeight * 0.18, TextHeight)
                    PrintTextC(e, fGetFieldPos(sc), xPos, yPos + (TextHeight * ii) + iPMTop, True, False, False, FontSizeP, TextHeight)
                    '
                    For ic = 1 To e1
                        ii += 1
                        'PIn
                        iii = fInLineupP(ipitches(ic), i)
                        '
                        If iii = sc Then
                            bs = True
                        Else
                            bs = False
                        End If
                        'Name
                        With glGame(glData.RTSGame).glTeam(i).BatRoster(ipitches(ic))
                            TempOut = fGetName1(.UID)
                            If iii > 0 And iii <> sc Then TempOut &= " [" & fGetFieldPosShort(iii, False) & "]"
                            If Len(TempOut) <= 15 Then
                                PrintText(e, TempOut, xPos - (0.09 * iHeight), yPos + (TextHeight * ii) + iPMTop, bs, False, False, FontSizeP, TextHeight)
                            Else
                                PrintText(e, TempOut, xPos - (0.09 * iHeight), yPos + (TextHeight * ii) + iPMTop, bs, False, False, FontSizeP - 2, TextHeight)
                            End If
                            '
                            TempOut = Format(.Fielding(sc).Def, "") & "-(" & Format(.Fielding(sc).Arm, "") & ")-"
                            ' Unlike positions 3 to 6, position 2 prints its Arm in brackets, for
                            ' example "2-(3)-8".
                            TempOut &= Format(.Fielding(sc).FError, "")
                            PrintTextC(e, TempOut, xPos + (0.03 * iHeight), yPos + (TextHeight * ii) + iPMTop, bs, False, False, FontSizeP - 1, TextHeight)
                            'Second Def tally
                            TempOut = Format(glBattersDB(.MainID).Stats.RealF_T(1, sc), "")
                            PrintTextR(e, TempOut, xPos + (0.09 * iHeight), yPos + (TextHeight * ii) + iPMTop, bs, False, False, FontSizeP - 1, TextHeight)
                        End With
                    Next ic
                Next sc

            Next i
        End Sub
    End Class

#Region "General Functions"

    ''' <summary>
    ''' sRos is compared directly with the id returned for each field slot, so a match needs that
    ''' BatStats id to equal the BatRoster index passed in; sT picks the team.
    ''' </summary>
    Public Function fInLineupP(ByVal sRos As Integer, ByVal sT As Integer) As Integer
        '****************************************************************************************************
        '
        '****************************************************************************************************
        Dim I As Integer
        ' Checks positions 2 to 9 only. Returns the first position whose fielder matches sRos, or
        ' 0 when none does, since the function value is then never set.
        For I = 2 To 9
            ' Each comparison looks up the current field slot again, so the answer follows the
            ' live lineup at the moment of printing.
            If fGetFielderID_NewP(I, sT) = sRos Then
                ' The first matching position wins and the search stops there.
                fInLineupP = I
                Exit For
            End If
        Next I
    End Function
    ''' <summary>
    ''' The field slot holds an index into the game's BatStats, and that entry's id is what gets
    ''' returned.
    ''' </summary>
    Public Function fGetFielderID_NewP(ByVal sPos As Integer, ByVal sT As Integer) As Integer
        '
        fGetFielderID_NewP = glGame(glData.RTSGame).Team(sT).Field(sPos)
        ' The return variable first holds the field slot value and is then overwritten with the id
        ' read at that index of the team's BatStats.
        fGetFielderID_NewP = glGA(glData.RTSGame).Team(sT).BatStats(fGetFielderID_NewP).id
        '
    End Function
    ''' <summary>
    ''' True only when the roster entry's id is in one of the six Starters slots of the team's
    ''' database record.
    ''' </summary>
    Public Function fIsStarterP(ByVal sP As Integer, ByVal sT As Integer) As Boolean
        '
        fIsStarterP = False
        Dim i As Integer
        ' sP is a PitchRoster index, and only that entry's id is compared against the team record.
        Dim iT As Integer = glGame(glData.RTSGame).glTeam(sT).PitchRoster(sP).id
        ' The team record is found through the game's team id, and six Starters slots are checked.
        For i = 0 To 5
            If iT = glTeamsDB(glGA(glData.RTSGame).Team(sT).id).Starters(i) Then
                fIsStarterP = True
                ' The function leaves as soon as a match is found; otherwise it returns the False
                ' set before the loop.
                Exit Function
            End If
        Next i
        '
    End Function

#End Region


End Module
