''' <summary>
''' Handles BPE plays. fGetBPE reads the current batter's BP matrix to decide whether a BPE applies
''' in a given column. BPE gives the reroll to the fielding side and shows the matching chart pages
''' for columns 2, 3 and 6. For column 2 it also picks fielder 7, 8 or 9, either from the third die
''' or, with the RerollFielders option, from RerollFielder36 banded by batter hand.
''' </summary>
Module Engine_BPE
    ''' <summary>
    ''' Expects the pitch dice to be rolled already. Dice(1) selects the column, and only columns 2,
    ''' 3 and 6 do anything beyond setting the reroll fields.
    ''' </summary>
    Sub BPE()
        'FOR COLUMN 2, need to pass the column result first
        glGame(glData.RTSGame).pitch.ReRollTeam = 1 - glGame(glData.RTSGame).Bat
        glGame(glData.RTSGame).pitch.NeedReRoll = 100
        If glGame(glData.RTSGame).Dice.RerollFielder36 = 0 Then glGame(glData.RTSGame).Dice.RerollFielder36 = 0

        Select Case glGame(glData.RTSGame).Dice.Dice(1)
            Case 2

                glGame(glData.RTSGame).NoCol2Display = True
                ' The third die maps to a fielder in pairs, because Int rounds down: 1 or 2 gives
                ' 6 + 1 = 7, 3 or 4 gives 8, and 5 or 6 gives 9.
                glGame(glData.RTSGame).ThisPBP.Fielder(1) = 6 + Int((glGame(glData.RTSGame).Dice.Dice(3) + 1) / 2)
                ' With RerollFielders on, RerollFielder36 replaces the die result according to
                ' batter hand. A hand value other than 1 or 2 keeps the die result.
                If glSeasonOptions.RerollFielders = True Then
                    glGame(glData.RTSGame).pitch.ReRollFielder = glGame(glData.RTSGame).Dice.RerollFielder36
                    Select Case fGetBatterHand()
                        Case 1 'Right
                            ' For a right-handed batter, 1 to 9 gives 7, 10 to 23 gives 8 and
                            ' anything else gives 9; for example, 12 gives 8.
                            Select Case glGame(glData.RTSGame).pitch.ReRollFielder
                                Case 1 To 9
                                    glGame(glData.RTSGame).ThisPBP.Fielder(1) = 7
                                Case 10 To 23
                                    glGame(glData.RTSGame).ThisPBP.Fielder(1) = 8
                                Case Else
                                    glGame(glData.RTSGame).ThisPBP.Fielder(1) = 9
                            End Select
                        Case 2 'Left
                            ' The left-handed bands are shifted up, so 1 to 14 gives 7 and 15 to
                            ' 28 gives 8; the same 12 gives 7 here.
                            Select Case glGame(glData.RTSGame).pitch.ReRollFielder
                                Case 1 To 14
                                    glGame(glData.RTSGame).ThisPBP.Fielder(1) = 7
                                Case 15 To 28
                                    glGame(glData.RTSGame).ThisPBP.Fielder(1) = 8
                                Case Else
                                    glGame(glData.RTSGame).ThisPBP.Fielder(1) = 9
                            End Select
                    End Select
                End If
                glGame(glData.RTSGame).pitch.InitialChart = True
                Anim_Comm.ShowInitialChart()
                ' After the initial chart is shown, a fielder of 0 or below 7 is rebuilt with the
                ' same die and reroll rules as above.
                If glGame(glData.RTSGame).ThisPBP.Fielder(1) = 0 Or glGame(glData.RTSGame).ThisPBP.Fielder(1) < 7 Then 'IF no Fielder Defined
                    glGame(glData.RTSGame).ThisPBP.Fielder(1) = 6 + Int((glGame(glData.RTSGame).Dice.Dice(3) + 1) / 2)
                    If glSeasonOptions.RerollFielders = True Then 'Reroll fielders set for a BPE
                        glGame(glData.RTSGame).pitch.ReRollFielder = glGame(glData.RTSGame).Dice.RerollFielder36
                        Select Case fGetBatterHand()
                            Case 1 'Right
                                Select Case glGame(glData.RTSGame).pitch.ReRollFielder
                                    Case 1 To 9
                                        glGame(glData.RTSGame).ThisPBP.Fielder(1) = 7
                                    Case 10 To 23
                                        glGame(glData.RTSGame).ThisPBP.Fielder(1) = 8
                                    Case Else
                                        glGame(glData.RTSGame).ThisPBP.Fielder(1) = 9
                                End Select
                            Case 2 'Left
                                Select Case glGame(glData.RTSGame).pitch.ReRollFielder
                                    Case 1 To 14
                                        glGame(glData.RTSGame).ThisPBP.Fielder(1) = 7
                                    Case 15 To 28
                                        glGame(glData.RTSGame).ThisPBP.Fielder(1) = 8
                                    Case Else
                                        glGame(glData.RTSGame).ThisPBP.Fielder(1) = 9
                                End Select
                        End Select
                    End If
                End If
                ' The short position name for the chosen fielder is stored in glComm.Misc.
                glComm.Misc = fGetFieldPosShort(glGame(glData.RTSGame).ThisPBP.Fielder(1), True)
                If glGame(glData.RTSGame).ThisPBP.Fielder(1) = 0 Then glGame(glData.RTSGame).ThisPBP.Fielder(1) = 0

                glGame(glData.RTSGame).NoCol2Display = True
                ' A pitch.Bat of 55 selects the 5660 page and any other value selects the 6165
                ' page; ShowCol25660 runs in both cases.
                If glGame(glData.RTSGame).pitch.Bat = 55 Then
                    Anim_Comm.ShowChartBook("Column2", "5660")
                    ShowCol25660()
                Else
                    Anim_Comm.ShowChartBook("Column2", "6165")
                    ShowCol25660()
                End If
                ' For columns 2, 3 and 6, the BPE page appears in its 2D6 form only when the park
                ' has D26 set and f2D6 agrees.
                If glGame(glData.RTSGame).Park.D26 = True And f2D6(glGame(glData.RTSGame).Park) = True Then Anim_Comm.ShowChartBook("BPE", "Col22D6") Else Anim_Comm.ShowChartBook("BPE", "Col2")
            Case 3
                If glGame(glData.RTSGame).Park.D26 = True And f2D6(glGame(glData.RTSGame).Park) = True Then Anim_Comm.ShowChartBook("BPE", "Col32D6") Else Anim_Comm.ShowChartBook("BPE", "Col3")
            Case 6
                If glGame(glData.RTSGame).Park.D26 = True And f2D6(glGame(glData.RTSGame).Park) = True Then Anim_Comm.ShowChartBook("BPE", "Col62D6") Else Anim_Comm.ShowChartBook("BPE", "Col6")
        End Select

    End Sub

    ''' <summary>
    ''' Returns True when the BPE season option is on and the current batter's BP matrix cell for
    ''' row Dice(2) and column sWhich is above zero. The batter is found in three steps: BatterUp
    ''' gives a lineup slot, Lineup gives the batting index, and glGA's BatStats id gives the roster
    ''' index pIndex.
    ''' </summary>
    Function fGetBPE(sWhich As Integer) As Boolean
        fGetBPE = False
        Dim BPagain As String, bat As Integer, pIndex As Integer

        bat = glGame(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).BatterUp
        bat = glGame(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).Lineup(bat)
        With glGA(glData.RTSGame)
            pIndex = .Team(glGame(glData.RTSGame).Bat).BatStats(bat).id
        End With

        ' The matrix cell is text converted with CDbl, so it must hold a numeric value.
        BPagain = glGame(glData.RTSGame).glTeam(glGame(glData.RTSGame).Bat).BatRoster(pIndex).MatrixBP(glGame(glData.RTSGame).Dice.Dice(2), sWhich)
        If CDbl(BPagain) > 0 And glSeasonOptions.BPE = True Then fGetBPE = True
        ' Column 6 is further limited to pitch.Bat values 7 to 11; outside that range the result
        ' is False even when the cell is positive.
        If sWhich = 6 Then
            If glGame(glData.RTSGame).pitch.Bat < 7 Or glGame(glData.RTSGame).pitch.Bat > 11 Then fGetBPE = False
        End If
    End Function
End Module
