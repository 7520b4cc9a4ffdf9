''' <summary>
''' Turns one recorded baseball play into readable text in three styles. fGetScoring_Long gives full
''' sentences and fGetScoring_Short gives abbreviations; both work on a play-by-play entry looked up
''' by index in the current game's glGA record. fGetScoring gives compact scorecard codes for the
''' current play held in glGame. Each formatter branches on the play's Result code, then walks the
''' runner slots from third base down to the batter (slot 0), and joins runner clauses to the play
''' label with ". ". Runner names come from the batting team's roster through fAddBaseText,
''' fAddBaseTextE and fAddStealText, and fielder chains for outs come from fGetFieldOutString. Every
''' method reads shared global game state selected by glData.RTSGame, so the active game must be set
''' before any call.
''' </summary>
Module Engine_GetScoring


    ''' <summary>
    ''' Builds the parenthesized fielder chain for an out on a stored play: the label from
    ''' fGetFieldPosShort for Fielder(1), then up to three more fielders joined by dashes. For
    ''' example, fielders 6, 4 and 3 give " (" + label(6) + "-" + label(4) + "-" + label(3) + ")".
    ''' Runner-out text in fAddBaseText and the throw-error section of fGetScoring_Long append this
    ''' chain after the runner's clause.
    ''' </summary>
    Function fGetFieldOutString(ByVal sThisPBP As Integer) As String
        Dim ThisPBP As New c_PBP

        ' Preset to empty, so the early exit below returns no chain rather than an unassigned
        ' value.
        fGetFieldOutString = ""
        ThisPBP = glGA(glData.RTSGame).PBP(sThisPBP)

        ' For Result codes 6, 1, 4 and 5 (Groundout, Flyout, Foul Out and Lineout in
        ' fGetScoring_Long) no chain is produced, so runner-out clauses on those plays carry only
        ' "out at <base>".
        If ThisPBP.Result = 6 Or ThisPBP.Result = 1 Or ThisPBP.Result = 4 Or ThisPBP.Result = 5 Then Exit Function


        fGetFieldOutString = " (" & fGetFieldPosShort(ThisPBP.Fielder(1), False)
        ' A zero second fielder, or the same fielder twice, counts as an unassisted out. For
        ' example, Fielder(1)=3 and Fielder(2)=3 give " (" + label(3) + " unassisted".
        If ThisPBP.Fielder(2) = 0 Or ThisPBP.Fielder(1) = ThisPBP.Fielder(2) Then
            fGetFieldOutString = fGetFieldOutString & " unassisted"
        Else
            fGetFieldOutString = fGetFieldOutString & "-" & fGetFieldPosShort(ThisPBP.Fielder(2), False)
        End If
        ' Fielders 3 and 4 are added only when positive. A repeat of the previous fielder writes "
        ' unassisted" instead of a dash: fielders 6, 4, 4 give " (" + label(6) + "-" + label(4) +
        ' " unassisted)".
        If ThisPBP.Fielder(3) > 0 Then
            If ThisPBP.Fielder(3) = ThisPBP.Fielder(2) Then
                fGetFieldOutString = fGetFieldOutString & " unassisted"
            Else
                fGetFieldOutString = fGetFieldOutString & "-" & fGetFieldPosShort(ThisPBP.Fielder(3), False)
            End If
        End If
        If ThisPBP.Fielder(4) > 0 Then
            If ThisPBP.Fielder(4) = ThisPBP.Fielder(3) Then
                fGetFieldOutString = fGetFieldOutString & " unassisted"
            Else
                fGetFieldOutString = fGetFieldOutString & "-" & fGetFieldPosShort(ThisPBP.Fielder(4), False)
            End If
        End If
        fGetFieldOutString = fGetFieldOutString & ")"

    End Function


    ''' <summary>
    ''' Writes the long sentence for stored play sThisPBP. The batter's result goes into t first,
    ''' then sacrifice suffixes, then the runner clauses gathered in tSB, then any throw-error text.
    ''' When sPlayOnly is True, the non-steal runner pass and the throw-error runner clauses are
    ''' skipped. Only the play label, any steal clauses and the E marks remain.
    ''' </summary>
    Public Function fGetScoring_Long(ByVal sThisPBP As Integer, Optional ByVal sPlayOnly As Boolean = False) As String

        ' tSB gathers runner clauses. It is emptied after the strikeout branch, so the later
        ' runner pass starts with nothing in it.
        Dim tSB As String
        Dim t As String
        Dim ThisPBP As New c_PBP
        t = ""
        tSB = ""
        ThisPBP = glGA(glData.RTSGame).PBP(sThisPBP)

        ' The bunt prefix always comes before the result label, for example "Bunt: Groundout:
        ' ...".
        If ThisPBP.Bunt = True Then t = "Bunt: "
        Dim tHit As Boolean

        Select Case ThisPBP.Result
            ' Result 0 adds no label, so t stays empty or holds only the bunt prefix.
            Case 0
            Case 1 '"Flyout"
                t = t & "Flyout: " & fGetFieldPosShort(ThisPBP.Fielder(1), False)
                ' NOOuts is the number of outs made on this play. Two or three outs add the Double
                ' Play or Triple Play wording, then the text from fGetFieldString_Long.
                If ThisPBP.NOOuts = 2 Then t = t & " Double Play"
                If ThisPBP.NOOuts = 3 Then t = t & " Triple Play"
                If ThisPBP.NOOuts > 1 Then t = t & fGetFieldString_Long(sThisPBP)

            ' On a strikeout, steal attempts made on the pitch are reported too. Only occupied
            ' bases whose BaseSteal is nonzero are checked, from third down to first, so the lead
            ' runner is listed first.
            Case 2 '"Strikeout"
                t = t & "Strikeout"
                tSB = ""
                ' Base(n) holds the batting-stats index of the runner on base n, with zero meaning
                ' empty. BaseResult codes 1 to 4 are outs at 1B, 2B, 3B and home, and 8 is a run
                ' scored, as in fAddBaseText. Caught-stealing text here always names exactly two
                ' fielders, Fielder(1)-Fielder(2).
                If ThisPBP.Base(3) > 0 And ThisPBP.BaseSteal(3) <> 0 Then
                    Select Case ThisPBP.BaseResult(3)
                        Case 1, 2, 3, 4 'Caught Stealing at Home
                            tSB = tSB & fAddStealText(sThisPBP, 3, ThisPBP.BaseSteal(3))
                            tSB = tSB & " caught stealing Home ("
                            tSB = tSB & fGetFieldPosShort(ThisPBP.Fielder(1), False) & "-"
                            tSB = tSB & fGetFieldPosShort(ThisPBP.Fielder(2), False) & ")"
                        Case 8 'Steal Home
                            tSB = tSB & fAddStealText(sThisPBP, 3, ThisPBP.BaseSteal(3))
                            tSB = tSB & " steals Home"
                    End Select
                End If
                If ThisPBP.Base(2) > 0 And ThisPBP.BaseSteal(2) <> 0 Then
                    Select Case ThisPBP.BaseResult(2)
                        Case 1, 2, 3, 4 'Caught Stealing 3B
                            If tSB <> "" Then tSB = tSB & ";"
                            tSB = tSB & fAddStealText(sThisPBP, 2, ThisPBP.BaseSteal(2))
                            tSB = tSB & " caught stealing 3B ("
                            tSB = tSB & fGetFieldPosShort(ThisPBP.Fielder(1), False) & "-"
                            tSB = tSB & fGetFieldPosShort(ThisPBP.Fielder(2), False) & ")"
                        ' For the runner from second, codes 7 and 8 are both worded "steals 3B".
                        Case 7, 8 'Stole 3
                            If tSB <> "" Then tSB = tSB & ";"
                            tSB = tSB & fAddStealText(sThisPBP, 2, ThisPBP.BaseSteal(2))
                            tSB = tSB & " steals 3B"
                    End Select
                End If
                If ThisPBP.Base(1) > 0 And ThisPBP.BaseSteal(1) <> 0 Then
                    Select Case ThisPBP.BaseResult(1)
                        Case 1, 2, 3, 4 'Caught Stealing 2B
                            If tSB <> "" Then tSB = tSB & ";"
                            tSB = tSB & fAddStealText(sThisPBP, 1, ThisPBP.BaseSteal(1))
                            tSB = tSB & " caught stealing 2B ("
                            tSB = tSB & fGetFieldPosShort(ThisPBP.Fielder(1), False) & "-"
                            tSB = tSB & fGetFieldPosShort(ThisPBP.Fielder(2), False) & ")"
                        ' For the runner from first, codes 6, 7 and 8 are all worded "steals 2B".
                        Case 6, 7, 8 'Stole 2
                            If tSB <> "" Then tSB = tSB & ";"
                            tSB = tSB & fAddStealText(sThisPBP, 1, ThisPBP.BaseSteal(1))
                            tSB = tSB & " steals 2B"
                    End Select
                End If

                ' The steal clauses are attached to the strikeout here. The later runner pass only
                ' takes runners whose BaseSteal is 0, so these stealing runners are not described
                ' twice.
                If tSB <> "" Then t = t & ". " & tSB
                tSB = ""

            Case 3 '"Walk"
                t = t & "Walk"

            Case 4
                t = t & "Foul Out: " & fGetFieldPosShort(ThisPBP.Fielder(1), False)
                If ThisPBP.NOOuts = 2 Then t = t & " Double Play"
                If ThisPBP.NOOuts = 3 Then t = t & " Triple Play"
                If ThisPBP.NOOuts > 1 Then t = t & fGetFieldString_Long(sThisPBP)

            Case 5
                t = t & "Lineout: " & fGetFieldPosShort(ThisPBP.Fielder(1), False)
                If ThisPBP.NOOuts = 2 Then t = t & " Double Play"
                If ThisPBP.NOOuts = 3 Then t = t & " Triple Play"
                If ThisPBP.NOOuts > 1 Then t = t & fGetFieldString_Long(sThisPBP)

            Case 6
                t = t & "Groundout: "
                If ThisPBP.NOOuts = 2 Then t = t & "Double Play. "
                If ThisPBP.NOOuts = 3 Then t = t & "Triple Play. "
                t = t & fGetFieldPosShort(ThisPBP.Fielder(1), False)
                ' A groundout is unassisted when the second fielder is zero or repeats the first.
                ' When Out(1) is positive and the second fielder differs, "u" is written before
                ' the dash. For example, fielders 3 and 1 with Out(1)=1 give label(3) + "u-" +
                ' label(1).
                If ThisPBP.Fielder(2) = 0 Or ThisPBP.Fielder(1) = ThisPBP.Fielder(2) Or ThisPBP.Out(1) > 0 Then
                    If ThisPBP.Fielder(2) = 0 Or ThisPBP.Fielder(1) = ThisPBP.Fielder(2) Then
                        t = t & " unassisted"
                    Else
                        t = t & "u"
                        t = t & "-" & fGetFieldPosShort(ThisPBP.Fielder(2), False)
                    End If
                Else
                    t = t & "-" & fGetFieldPosShort(ThisPBP.Fielder(2), False)
                End If
                ' A third fielder is added only when positive. If it repeats the second fielder, "
                ' unassisted" is written instead of a dash.
                If ThisPBP.Fielder(3) > 0 Then
                    If ThisPBP.Fielder(3) = ThisPBP.Fielder(2) Then
                        t = t & " unassisted"
                    Else
                        t = t & "-" & fGetFieldPosShort(ThisPBP.Fielder(3), False)
                    End If
                End If

            Case 7
                t = t & "Single"
                tHit = True

            Case 8
                t = t & "Double"
                tHit = True

            Case 9
                t = t & "Triple"
                tHit = True

            Case 10
                t = t & "Home Run"

            Case 11
                ' The long form names ErrorFielder, while fGetScoring_Short uses Fielder(1) for
                ' the same result code.
                t = t & "Error by " & fGetFieldPosShort(ThisPBP.ErrorFielder, False)

            Case 12
                t = t & "Popout: " & fGetFieldPosShort(ThisPBP.Fielder(1), False)
                If ThisPBP.NOOuts = 2 Then t = t & " Double Play"
                If ThisPBP.NOOuts = 3 Then t = t & " Triple Play"
                If ThisPBP.NOOuts > 1 Then t = t & fGetFieldString_Long(sThisPBP)

            Case 13
                t = t & "Intentional Walk"

            Case 14
                t = t & "Hit by Pitch"

            Case 15
                t = t & "Passed Ball"

            Case 16
                t = t & "Wild Pitch"
            ' Result 17 puts no label in t. Every steal and caught-stealing clause goes into tSB,
            ' which becomes the whole text at the join below. Unlike the strikeout branch,
            ' BaseSteal is not checked, and the runner pass further down is skipped for this code.
            Case 17

                If ThisPBP.Base(3) > 0 Then
                    Select Case ThisPBP.BaseResult(3)
                        Case 1, 2, 3, 4 'Caught Stealing at Home
                            tSB = tSB & fAddStealText(sThisPBP, 3, ThisPBP.BaseSteal(3))
                            tSB = tSB & " caught stealing home ("
                            tSB = tSB & fGetFieldPosShort(ThisPBP.Fielder(1), False)
                            ' Caught stealing home can name one fielder ("unassisted"), two, or
                            ' three when Fielder(3) is positive.
                            If ThisPBP.Fielder(2) = 0 Then
                                tSB = tSB & " unassisted)"
                            Else
                                If ThisPBP.Fielder(3) > 0 Then
                                    tSB = tSB & "-" & fGetFieldPosShort(ThisPBP.Fielder(2), False)
                                    tSB = tSB & "-" & fGetFieldPosShort(ThisPBP.Fielder(3), False) & ")"
                                Else
                                    tSB = tSB & "-" & fGetFieldPosShort(ThisPBP.Fielder(2), False) & ")"
                                End If
                            End If

                        Case 8 'Steal Home
                            tSB = tSB & fAddStealText(sThisPBP, 3, ThisPBP.BaseSteal(3))
                            ' When NoSteal equals this runner's base number, the advance is worded
                            ' as a plain move ("scores") rather than a steal. The same test is
                            ' used for 3B and 2B below.
                            If ThisPBP.NoSteal = 3 Then
                                tSB = tSB & " scores"
                            Else
                                tSB = tSB & " steals home"
                            End If
                    End Select
                End If
                If ThisPBP.Base(2) > 0 Then
                    Select Case ThisPBP.BaseResult(2)
                        Case 1, 2, 3, 4 'Caught Stealing 3B

                            If tSB <> "" Then tSB = tSB & ";"
                            tSB = tSB & fAddStealText(sThisPBP, 2, ThisPBP.BaseSteal(2))
                            tSB = tSB & " caught stealing 3B ("
                            tSB = tSB & fGetFieldPosShort(ThisPBP.Fielder(1), False) & "-"
                            tSB = tSB & fGetFieldPosShort(ThisPBP.Fielder(2), False) & ")"

                        Case 7, 8 'Stole 3

                            If tSB <> "" Then tSB = tSB & ";"
                            tSB = tSB & fAddStealText(sThisPBP, 2, ThisPBP.BaseSteal(2))
                            ' A successful advance is also worded "to 3B" when another runner was
                            ' put out on the play (BaseResult 1 to 4 on third or first). For
                            ' example, BaseResult(2)=7 with BaseResult(1)=2 gives "<name> to 3B".
                            If ThisPBP.NoSteal = 2 Or (ThisPBP.BaseResult(3) > 0 And ThisPBP.BaseResult(3) < 5) Or (ThisPBP.BaseResult(1) > 0 And ThisPBP.BaseResult(1) < 5) Then
                                tSB = tSB & " to 3B"
                            Else
                                tSB = tSB & " steals 3B"
                            End If

                    End Select
                End If

                If ThisPBP.Base(1) > 0 Then
                    Select Case ThisPBP.BaseResult(1)
                        Case 1, 2, 3, 4 'Caught Stealing 2B

                            ' BaseResult(1)=3 for the runner from first is shown as a steal of 2B
                            ' followed by an out at 3B. The fielder chain comes from
                            ' fGetFieldOutString, which returns text here because Result 17 is not
                            ' one of its excluded codes.
                            If ThisPBP.BaseResult(1) = 3 Then 'Steals 2B, then out at 3B
                                If tSB <> "" Then tSB = tSB & ";"
                                tSB = tSB & fAddStealText(sThisPBP, 1, ThisPBP.BaseSteal(1))
                                tSB = tSB & " steals 2B, Out at 3rd"
                                tSB = tSB & fGetFieldOutString(sThisPBP)
                            Else 'Normal Caught Stealing 2B
                                If tSB <> "" Then tSB = tSB & ";"
                                tSB = tSB & fAddStealText(sThisPBP, 1, ThisPBP.BaseSteal(1))
                                ' A normal caught-stealing of 2B lists Fielder(1) and Fielder(2),
                                ' plus Fielder(3) and Fielder(4) when they are positive.
                                tSB = tSB & " caught stealing 2B ("
                                tSB = tSB & fGetFieldPosShort(ThisPBP.Fielder(1), False) & "-"
                                tSB = tSB & fGetFieldPosShort(ThisPBP.Fielder(2), False)
                                If ThisPBP.Fielder(3) > 0 Then
                                    tSB = tSB & "-" & fGetFieldPosShort(ThisPBP.Fielder(3), False)
                                End If
                                If ThisPBP.Fielder(4) > 0 Then
                                    tSB = tSB & "-" & fGetFieldPosShort(ThisPBP.Fielder(4), False)
                                End If
                                tSB = tSB & ")"
                            End If

                        Case 6, 7, 8 'Stole 2
                            If tSB <> "" Then tSB = tSB & ";"
                            tSB = tSB & fAddStealText(sThisPBP, 1, ThisPBP.BaseSteal(1))
                            ' Same wording rule as for 3B. For example, BaseResult(1)=7 with
                            ' BaseResult(3)=4 gives "<name> to 2B" instead of "steals 2B".
                            If ThisPBP.NoSteal = 1 Or (ThisPBP.BaseResult(3) > 0 And ThisPBP.BaseResult(3) < 5) Or (ThisPBP.BaseResult(2) > 0 And ThisPBP.BaseResult(2) < 5) Then
                                tSB = tSB & " to 2B"
                            Else
                                tSB = tSB & " steals 2B"
                            End If
                    End Select
                End If

            Case 18
                t = t & "Safe on fielder's choice"

            Case 19
                t = t & "Balk"

            Case 20
                t = t & "Pickoff"

            Case 21
                t = t & "Batter out for using Illegal Bat"
            Case 26
                t = t & "Batter out by own batted ball"
            Case 23 '"Base on Balls + Wild Pitch"
                t = t & "Base on Balls + Wild Pitch"

            Case 24
                t = t & "Batter Injured"

            Case 25
                t = t & "Strikeout + Pickoff"

            Case 33 '"Base on Balls + Passed ball"
                t = t & "Base on Balls + Passed Ball"

            Case 34 ' "Strikeout + Passed Ball"
                t = t & "Strikeout + Passed Ball"

            Case 35 ' "Passed Ball + Error"
                t = t & "Passed Ball + Error"

            Case 36 '"Base on Balls + Passed Ball + Error <by>"
                t = t & "Base on Balls + Passed Ball + Error by " & fGetFieldPosShort(ThisPBP.ErrorFielder, False)

            Case 99
                t = t & "Catcher's Interference"

            ' Any Result code without a branch here, such as 22, writes the marker "NONO".
            Case Else 'Code shouldnt get here!
                t = t & "NONO"
        End Select
        ' Sacrifice suffixes follow the label and any double-play text, and come before the runner
        ' clauses.
        If ThisPBP.sH = True Then t = t & " - Sacrifice Hit"
        If ThisPBP.sF = True Then t = t & " - Sacrifice Fly"


        ' The runner pass covers non-stealing runners only (BaseSteal = 0), in the order third,
        ' second, first, then the batter in slot 0. It is skipped for Result 17, whose runners
        ' were already described, and when sPlayOnly is True.
        If ThisPBP.Result <> 17 And sPlayOnly = False Then
            If ThisPBP.Base(3) > 0 And ThisPBP.BaseSteal(3) = 0 Then
                ' For the runner from third, only outs (1 to 4) and scoring (8) add text. Other
                ' codes leave that runner out.
                Select Case ThisPBP.BaseResult(3)
                    Case 1, 2, 3, 4, 8 'Out at 1B,2B,3B & home or Scored
                        ' No separator is needed: tSB is always empty at this point, because only
                        ' the strikeout and Result 17 branches fill it and the first one clears
                        ' it.
                        tSB = tSB & fAddBaseText(sThisPBP, 3, ThisPBP.BaseResult(3))
                End Select
            End If
            If ThisPBP.Base(2) > 0 And ThisPBP.BaseSteal(2) = 0 Then
                Select Case ThisPBP.BaseResult(2)
                    Case 1, 2, 3, 4 'Out at 1B,2B,3B & home
                        If tSB <> "" Then tSB = tSB & "; "
                        tSB = tSB & fAddBaseText(sThisPBP, 2, ThisPBP.BaseResult(2))
                    ' For the runner from second, 7 (to 3B) and 8 (scores) are reported. For the
                    ' runner from first, 6, 7 and 8 are reported.
                    Case 7, 8 'To the base or Scored
                        If tSB <> "" Then tSB = tSB & "; "
                        tSB = tSB & fAddBaseText(sThisPBP, 2, ThisPBP.BaseResult(2))
                End Select
            End If
            If ThisPBP.Base(1) > 0 And ThisPBP.BaseSteal(1) = 0 Then
                Select Case ThisPBP.BaseResult(1)
                    Case 1, 2, 3, 4 'Out at 1B,2B,3B & home
                        If tSB <> "" Then tSB = tSB & "; "
                        tSB = tSB & fAddBaseText(sThisPBP, 1, ThisPBP.BaseResult(1))
                    Case 6, 7, 8 'To the base or Scored
                        If tSB <> "" Then tSB = tSB & "; "
                        tSB = tSB & fAddBaseText(sThisPBP, 1, ThisPBP.BaseResult(1))
                End Select
            End If

            ' The batter's own movement (BaseResult(0)) is reported only for the Result codes
            ' listed below. Each hit type lists only the advances beyond its base: a single
            ' reports 6 to 8, a double 7 to 8, a triple only 8. BaseResult(0)=1 never adds text.
            Select Case ThisPBP.Result
                Case 1, 2, 4, 5, 6, 11, 12, 15, 23, 33, 36
                    Select Case ThisPBP.BaseResult(0)
                        Case 2, 3, 4 'Out at the base
                            If tSB <> "" Then tSB = tSB & "; "
                            tSB = tSB & fAddBaseText(sThisPBP, 0, ThisPBP.BaseResult(0))
                        Case 5, 6, 7, 8 ' To Base ,Scored
                            ' An advance is left out when Outs + NOOuts equals 3. For example,
                            ' Outs=1 with a two-out play gives 3, and the batter's advance is not
                            ' written.
                            If ThisPBP.Outs + ThisPBP.NOOuts <> 3 Then
                                If tSB <> "" Then tSB = tSB & "; "
                                tSB = tSB & fAddBaseText(sThisPBP, 0, ThisPBP.BaseResult(0))
                            End If
                    End Select
                Case 7
                    Select Case ThisPBP.BaseResult(0)
                        Case 2, 3, 4 'Out at the base
                            If tSB <> "" Then tSB = tSB & "; "
                            tSB = tSB & fAddBaseText(sThisPBP, 0, ThisPBP.BaseResult(0))
                        Case 6, 7, 8 ' To Base ,Scored
                            If ThisPBP.Outs + ThisPBP.NOOuts <> 3 Then
                                If tSB <> "" Then tSB = tSB & "; "
                                tSB = tSB & fAddBaseText(sThisPBP, 0, ThisPBP.BaseResult(0))
                            End If
                    End Select
                Case 8
                    Select Case ThisPBP.BaseResult(0)
                        Case 2, 3, 4 'Out at the base
                            If tSB <> "" Then tSB = tSB & "; "
                            tSB = tSB & fAddBaseText(sThisPBP, 0, ThisPBP.BaseResult(0))
                        Case 7, 8 ' To Base ,Scored
                            If ThisPBP.Outs + ThisPBP.NOOuts <> 3 Then
                                If tSB <> "" Then tSB = tSB & "; "
                                tSB = tSB & fAddBaseText(sThisPBP, 0, ThisPBP.BaseResult(0))
                            End If
                    End Select
                Case 9
                    Select Case ThisPBP.BaseResult(0)
                        Case 2, 3, 4 'Out at the base
                            If tSB <> "" Then tSB = tSB & "; "
                            tSB = tSB & fAddBaseText(sThisPBP, 0, ThisPBP.BaseResult(0))
                        Case 8 ' Scored
                            If ThisPBP.Outs + ThisPBP.NOOuts <> 3 Then
                                If tSB <> "" Then tSB = tSB & "; "
                                tSB = tSB & fAddBaseText(sThisPBP, 0, ThisPBP.BaseResult(0))
                            End If
                    End Select
                ' These codes add no batter clause. Code 22 is listed here but has no label branch
                ' above, so it shows "NONO".
                Case 3, 10, 13, 14, 16, 17, 18, 19, 20, 21, 22
            End Select
        End If

        ' Runner clauses follow the play with ". ". If there is no play label, as for Result 17,
        ' the runner text stands alone.
        If tSB <> "" Then
            If t <> "" Then
                t = t & ". " & tSB
            Else
                t = tSB
            End If
        End If
        tSB = ""
        ' On a throwing error, one or two erring fielders are written as "E" followed by the
        ' fielder's number, not a position label. Two fielders are separated by " / ". The mark
        ' ends with ". ", so the runner text below can be appended with no separator.
        If ThisPBP.ThrowError = True Then
            If ThisPBP.ThrowErrorFielder(2) > 0 Then
                t = t & ". E" & Format(ThisPBP.ThrowErrorFielder(1), "")
                t = t & " / E" & Format(ThisPBP.ThrowErrorFielder(2), "") & ". "
            Else
                t = t & ". E" & Format(ThisPBP.ThrowErrorFielder(1), "") & ". "
            End If
            ' Runner outcomes after the throwing error come from ThrowBase and ThrowBaseResult, in
            ' the order third, second, first. fAddBaseTextE does not add a fielder chain, so it is
            ' appended here for out codes 1 to 4.
            If sPlayOnly = False Then

                If ThisPBP.ThrowBase(3) > 0 Then
                    Select Case ThisPBP.ThrowBaseResult(3)
                        Case 1, 2, 3, 4 'Out Plus Base Result
                            tSB = tSB & fAddBaseTextE(sThisPBP, 3, ThisPBP.ThrowBaseResult(3))
                            tSB = tSB & fGetFieldOutString(sThisPBP)

                        Case 8 ' Scored
                            tSB = tSB & fAddBaseTextE(sThisPBP, 3, ThisPBP.ThrowBaseResult(3))

                    End Select
                End If

                If ThisPBP.ThrowBase(2) > 0 Then
                    Select Case ThisPBP.ThrowBaseResult(2)
                        Case 1, 2, 3, 4 'Out Plus Base Result
                            If tSB <> "" Then tSB = tSB & "; "
                            tSB = tSB & fAddBaseTextE(sThisPBP, 2, ThisPBP.ThrowBaseResult(2))
                            tSB = tSB & fGetFieldOutString(sThisPBP)

                        Case 7, 8 ' To Base ,Scored
                            If tSB <> "" Then tSB = tSB & "; "
                            tSB = tSB & fAddBaseTextE(sThisPBP, 2, ThisPBP.ThrowBaseResult(2))

                    End Select
                End If

                If ThisPBP.ThrowBase(1) > 0 Then
                    Select Case ThisPBP.ThrowBaseResult(1)
                        Case 1, 2, 3, 4 'Out Plus Base Result
                            If tSB <> "" Then tSB = tSB & "; "
                            tSB = tSB & fAddBaseTextE(sThisPBP, 1, ThisPBP.ThrowBaseResult(1))
                            tSB = tSB & fGetFieldOutString(sThisPBP)

                        Case 6, 7, 8 ' To Base ,Scored
                            If tSB <> "" Then tSB = tSB & "; "
                            tSB = tSB & fAddBaseTextE(sThisPBP, 1, ThisPBP.ThrowBaseResult(1))

                    End Select
                End If

                t = t & tSB
            End If

        End If

        fGetScoring_Long = t
    End Function
    ''' <summary>
    ''' Returns the trimmed roster name of the runner in slot sBase (0 is the batter, 1 to 3 are the
    ''' bases) of stored play sThisPBP, followed by the outcome for sResult. Codes 1 to 4 give "out
    ''' at 1B/2B/3B/home" plus the fielder chain, 5 to 7 give "to 1B/2B/3B", and 8 gives " Scores".
    ''' Any other code returns the name alone.
    ''' </summary>
    Public Function fAddBaseText(ByVal sThisPBP As Integer, ByVal sBase As Integer, ByVal sResult As Integer) As String
        Dim ThisPBP As New c_PBP
        Dim TID As Integer
        Dim t As String
        ThisPBP = glGA(glData.RTSGame).PBP(sThisPBP)
        ' Finding the name takes two steps. Base(sBase) selects a batting-stats entry, whose id
        ' indexes BatRosterID, and that gives the record in glBattersDB.
        TID = glGA(glData.RTSGame).Team(ThisPBP.BatTeam).BatStats(ThisPBP.Base(sBase)).id
        t = Trim$(glBattersDB(glGA(glData.RTSGame).Team(ThisPBP.BatTeam).BatRosterID(TID)).sName)

        Select Case sResult
            Case 1
                t = t & " out at 1B"
                ' The chain from fGetFieldOutString is empty when the play's Result is 1, 4, 5 or
                ' 6, so on those plays this clause ends at the base name.
                t = t & fGetFieldOutString(sThisPBP)
            Case 2
                t = t & " out at 2B"
                t = t & fGetFieldOutString(sThisPBP)
            Case 3
                t = t & " out at 3B"
                t = t & fGetFieldOutString(sThisPBP)
            Case 4
                t = t & " out at home"
                t = t & fGetFieldOutString(sThisPBP)
            Case 5
                t = t & " to 1B"
            Case 6
                t = t & " to 2B"
            Case 7
                t = t & " to 3B"
            Case 8
                t = t & " Scores"
        End Select
        fAddBaseText = t
    End Function
    ''' <summary>
    ''' Same name lookup and outcome wording as fAddBaseText, but the runner comes from
    ''' ThrowBase(sBase), so it describes runners moving on a throwing error. No fielder chain is
    ''' added to out clauses; the caller in fGetScoring_Long appends it.
    ''' </summary>
    Public Function fAddBaseTextE(ByVal sThisPBP As Integer, ByVal sBase As Integer, ByVal sResult As Integer) As String
        Dim ThisPBP As New c_PBP
        Dim TID As Integer
        Dim t As String
        ThisPBP = glGA(glData.RTSGame).PBP(sThisPBP)
        TID = glGA(glData.RTSGame).Team(ThisPBP.BatTeam).BatStats(ThisPBP.ThrowBase(sBase)).id
        t = Trim$(glBattersDB(glGA(glData.RTSGame).Team(ThisPBP.BatTeam).BatRosterID(TID)).sName)
        Select Case sResult
            Case 1
                t = t & " out at 1B"
            Case 2
                t = t & " out at 2B"
            Case 3
                t = t & " out at 3B"
            Case 4
                t = t & " out at home"
            Case 5
                t = t & " to 1B"
            Case 6
                t = t & " to 2B"
            Case 7
                t = t & " to 3B"
            Case 8
                t = t & " Scores"
        End Select
        fAddBaseTextE = t
    End Function
    ''' <summary>
    ''' Returns only the trimmed roster name of the runner on base sBase, found through the same
    ''' BatStats, BatRosterID and glBattersDB lookup. The steal branches append the action text
    ''' ("steals 2B", "caught stealing 3B (...)").
    ''' </summary>
    Public Function fAddStealText(ByVal sThisPBP As Integer, ByVal sBase As Integer, ByVal sResult As Integer) As String
        Dim ThisPBP As New c_PBP
        Dim TID As Integer
        ThisPBP = glGA(glData.RTSGame).PBP(sThisPBP)
        TID = glGA(glData.RTSGame).Team(ThisPBP.BatTeam).BatStats(ThisPBP.Base(sBase)).id
        fAddStealText = Trim$(glBattersDB(glGA(glData.RTSGame).Team(ThisPBP.BatTeam).BatRosterID(TID)).sName)
    End Function
    ''' <summary>
    ''' Writes an abbreviated label for stored play sThisPBP: the bunt prefix, a short result code
    ''' with fielder labels, and sacrifice suffixes. tSB is never filled in this method, so the
    ''' output holds no runner text.
    ''' </summary>
    Public Function fGetScoring_Short(ByVal sThisPBP As Integer) As String

        Dim tSB As String
        Dim t As String
        Dim ThisPBP As New c_PBP
        t = ""
        tSB = ""
        ThisPBP = glGA(glData.RTSGame).PBP(sThisPBP)

        ' The bunt prefix is "Bnt: " here, while the long form uses "Bunt: " and the scorecard
        ' form uses "BNT:".
        If ThisPBP.Bunt = True Then t = "Bnt: "

        Select Case ThisPBP.Result
            Case 1 '"Flyout"
                t = t & "F: " & fGetFieldPosShort(ThisPBP.Fielder(1), False)
                ' Only a two-out play gets "DP ". A three-out play gets no marker but still
                ' receives the text from fGetFieldString_Long.
                If ThisPBP.NOOuts = 2 Then t = t & "DP "
                If ThisPBP.NOOuts > 1 Then t = t & fGetFieldString_Long(sThisPBP)

            Case 2 '"Strikeout"
                t = t & "K"

            Case 3 '"Walk"
                t = t & "BB"

            Case 4
                t = t & "FO: " & fGetFieldPosShort(ThisPBP.Fielder(1), False)
                If ThisPBP.NOOuts = 2 Then t = t & "DP "
                If ThisPBP.NOOuts > 1 Then t = t & fGetFieldString_Long(sThisPBP)

            Case 5
                t = t & "LO: " & fGetFieldPosShort(ThisPBP.Fielder(1), False)
                If ThisPBP.NOOuts = 2 Then t = t & "DP "
                If ThisPBP.NOOuts > 1 Then t = t & fGetFieldString_Long(sThisPBP)

            Case 6
                ' A two-out groundout is labelled "GDP: ", and any other groundout "G: ".
                If ThisPBP.NOOuts = 2 Then
                    t = t & "GDP: "
                Else
                    t = t & "G: "
                End If
                t = t & fGetFieldPosShort(ThisPBP.Fielder(1), False)
                ' An unassisted groundout is marked " u". A third fielder that repeats the second
                ' adds another " u" instead of a dash.
                If ThisPBP.Fielder(2) = 0 Or ThisPBP.Fielder(1) = ThisPBP.Fielder(2) Then
                    t = t & " u"
                Else
                    t = t & "-" & fGetFieldPosShort(ThisPBP.Fielder(2), False)
                End If
                If ThisPBP.Fielder(3) > 0 Then
                    If ThisPBP.Fielder(3) = ThisPBP.Fielder(2) Then
                        t = t & " u"
                    Else
                        t = t & "-" & fGetFieldPosShort(ThisPBP.Fielder(3), False)
                    End If
                End If

            Case 7
                t = t & "Single"
            Case 8
                t = t & "Double"
            Case 9
                t = t & "Triple"
            Case 10
                t = t & "Home Run"
            Case 11
                ' The error label uses Fielder(1), unlike the long form, which uses ErrorFielder.
                t = t & "E " & fGetFieldPosShort(ThisPBP.Fielder(1), False)
            Case 12
                t = t & "PO: " & fGetFieldPosShort(ThisPBP.Fielder(1), False)
                If ThisPBP.NOOuts = 2 Then t = t & "DP "
                If ThisPBP.NOOuts > 1 Then t = t & fGetFieldString_Long(sThisPBP)
            Case 13
                t = t & "IBB"
            Case 14
                t = t & "HBP"
            ' Passed ball (15) and wild pitch (16) produce no label in this form.
            Case 15
            Case 16

            Case 18
                t = t & "FC"

            Case 21
                t = t & "Out-Illegal Bat"
            Case 26
                t = t & "Out-own batted ball"
            Case 23 '"Base on Balls + Wild Pitch"
                t = t & "BB"
            Case 25
                t = t & "K"
            Case 33 '"Base on Balls + Passed ball"
                t = t & "BB"
            Case 34 ' "Strikeout + Passed Ball"
                t = t & "K"
            Case 99
                t = t & "CI"
            ' These codes give an empty label. Codes not listed at all (for example 35 and 36)
            ' also fall through with nothing, since there is no Case Else.
            Case 17
            Case 19
            Case 20
            Case 22
            Case 24
            Case 27
            Case 28
            Case 29
            Case 30
            Case 31
            Case 32
        End Select
        ' Suffixes attach with no space, for example "F: <label>-SF".
        If ThisPBP.sH = True Then t = t & "-Sac"
        If ThisPBP.sF = True Then t = t & "-SF"

        If tSB <> "" Then
            If t <> "" Then
                t = t & ". " & tSB
            Else
                t = tSB
            End If
        End If


        fGetScoring_Short = t
    End Function

    ''' <summary>
    ''' Writes scorecard notation for the current play, glGame(glData.RTSGame).ThisPBP, rather than
    ''' a stored entry. Fielders appear as raw numbers, so a flyout to fielder 8 gives "F8". Runner
    ''' movement is coded as base digit, then "x" for an out or "-" for an advance, then the
    ''' destination character from "123H". For example, a runner on second scoring (BaseResult 8)
    ''' gives "2-H".
    ''' </summary>
    Public Function fGetScoring() As String
        Dim tSB As String
        Dim t As String
        Dim ThisPBP As New c_PBP
        t = ""
        tSB = ""
        ThisPBP = glGame(glData.RTSGame).ThisPBP

        If ThisPBP.Bunt = True Then t = "BNT:"
        Dim tHit As Boolean

        Select Case ThisPBP.Result
            Case 0 '
            Case 1 '"Flyout"
                ' For multi-out plays, the text from fGetFieldString is appended right after the
                ' fielder number.
                t = t & "F" & Format(ThisPBP.Fielder(1), "")
                If ThisPBP.NOOuts > 1 Then t = t & fGetFieldString()
            Case 2 '"Strikeout"
                t = t & "K"
                tSB = ""
                ' Steal attempts on a strikeout become CSH/CS3/CS2 with two fielder numbers in
                ' parentheses, or SBH/SB3/SB2. They are joined by ";" and appended straight onto
                ' "K", for example "KSB2".
                If ThisPBP.Base(3) > 0 And ThisPBP.BaseSteal(3) <> 0 Then
                    Select Case ThisPBP.BaseResult(3)
                        Case 1, 2, 3, 4 'Caught Stealing at Home
                            tSB = tSB & "CSH("
                            tSB = tSB & Format(ThisPBP.Fielder(1), "")
                            tSB = tSB & Format(ThisPBP.Fielder(2), "") & ")"
                        Case 8 'Steal Home
                            tSB = tSB & "SBH"
                    End Select
                End If
                If ThisPBP.Base(2) > 0 And ThisPBP.BaseSteal(2) <> 0 Then
                    Select Case ThisPBP.BaseResult(2)
                        Case 1, 2, 3, 4 'Caught Stealing 3B
                            If tSB <> "" Then tSB = tSB & ";"
                            tSB = tSB & "CS3("
                            tSB = tSB & Format(ThisPBP.Fielder(1), "")
                            tSB = tSB & Format(ThisPBP.Fielder(2), "") & ")"
                        Case 7, 8 'Stole 3
                            If tSB <> "" Then tSB = tSB & ";"
                            tSB = tSB & "SB3"
                    End Select
                End If
                If ThisPBP.Base(1) > 0 And ThisPBP.BaseSteal(1) <> 0 Then
                    Select Case ThisPBP.BaseResult(1)
                        Case 1, 2, 3, 4 'Caught Stealing 2B
                            If tSB <> "" Then tSB = tSB & ";"
                            tSB = tSB & "CS2("
                            tSB = tSB & Format(ThisPBP.Fielder(1), "")
                            tSB = tSB & Format(ThisPBP.Fielder(2), "") & ")"
                        Case 6, 7, 8 'Stole 2
                            If tSB <> "" Then tSB = tSB & ";"
                            tSB = tSB & "SB2"
                    End Select
                End If
                t = t & tSB
                tSB = ""
            Case 3 '"Walk"
                t = t & "W"
            Case 4
                t = t & "FO" & Format(ThisPBP.Fielder(1), "")
                If ThisPBP.NOOuts > 1 Then t = t & fGetFieldString()
            Case 5
                t = t & "L" & Format(ThisPBP.Fielder(1), "")
                If ThisPBP.NOOuts > 1 Then t = t & fGetFieldString()
            Case 6
                ' Groundout fielders are written as consecutive digits, so 6, 4, 3 gives "643". A
                ' zero or repeated second fielder gives "u", so fielder 3 alone gives "3u".
                t = t & Format(ThisPBP.Fielder(1), "")
                If ThisPBP.Fielder(2) = 0 Or ThisPBP.Fielder(1) = ThisPBP.Fielder(2) Then
                    t = t & "u"
                Else
                    t = t & Format(ThisPBP.Fielder(2), "")
                End If
                If ThisPBP.Fielder(3) > 0 Then
                    If ThisPBP.Fielder(3) = ThisPBP.Fielder(2) Then
                        t = t & "u"
                    Else
                        t = t & Format(ThisPBP.Fielder(3), "")
                    End If
                End If
            Case 7
                t = t & "S"
                tHit = True
            Case 8
                t = t & "D"
                tHit = True
            Case 9
                t = t & "T"
                tHit = True
            Case 10
                t = t & "HR"
            Case 11
                t = t & "E" & Format(ThisPBP.Fielder(1), "")
            Case 12
                t = t & "P" & Format(ThisPBP.Fielder(1), "")
                If ThisPBP.NOOuts > 1 Then t = t & fGetFieldString()
            Case 13
                t = t & "IW"
            Case 14
                t = t & "HBP"
            Case 15
                t = t & "PB"
            Case 16
                t = t & "WP"
            ' As in the long form, Result 17 writes only steal codes into tSB and no label into t.
            ' The runner pass below is skipped for this code, so these codes are the whole output.
            ' Caught stealing home uses "u)" when Fielder(2) is zero.
            Case 17

                If ThisPBP.Base(3) > 0 Then
                    Select Case ThisPBP.BaseResult(3)
                        Case 1, 2, 3, 4 'Caught Stealing at Home
                            tSB = tSB & "CSH("
                            tSB = tSB & Format(ThisPBP.Fielder(1), "")
                            If ThisPBP.Fielder(2) = 0 Then
                                tSB = tSB & "u)"
                            Else
                                tSB = tSB & Format(ThisPBP.Fielder(2), "") & ")"
                            End If
                        Case 8 'Steal Home
                            tSB = tSB & "SBH"
                    End Select
                End If
                If ThisPBP.Base(2) > 0 Then
                    Select Case ThisPBP.BaseResult(2)
                        Case 1, 2, 3, 4 'Caught Stealing 3B

                            If tSB <> "" Then tSB = tSB & ";"
                            tSB = tSB & "CS3("
                            tSB = tSB & Format(ThisPBP.Fielder(1), "")
                            tSB = tSB & Format(ThisPBP.Fielder(2), "") & ")"

                        Case 7, 8 'Stole 3

                            If tSB <> "" Then tSB = tSB & ";"
                            tSB = tSB & "SB3"
                    End Select
                End If

                If ThisPBP.Base(1) > 0 Then
                    Select Case ThisPBP.BaseResult(1)
                        Case 1, 2, 3, 4 'Caught Stealing 2B
                            If tSB <> "" Then tSB = tSB & ";"
                            tSB = tSB & "CS2("
                            tSB = tSB & Format(ThisPBP.Fielder(1), "")
                            tSB = tSB & Format(ThisPBP.Fielder(2), "") & ")"

                        Case 6, 7, 8 'Stole 2
                            If tSB <> "" Then tSB = tSB & ";"
                            tSB = tSB & "SB2"
                    End Select
                End If


            Case 18
                t = t & "FC"
            Case 19
                t = t & "BK"
            Case 20
                t = t & "PO"


            Case 21
                t = t & "Out-Illegal Bat"
            Case 26
                t = t & "Out-own batted ball"
            Case 23 '"Base on Balls + Wild Pitch"
                t = t & "W+WP"
            Case 24
            Case 25
                t = t & "K+PO"
            Case 33 '"Base on Balls + Passed ball"
                t = t & "W+PB"
            Case 34 ' "Strikeout + Passed Ball"
                t = t & "K+PB"
            Case 35 ' "Passed Ball + Error"
                t = t & "PB+E"
            Case 36 '"Base on Balls + Passed Ball + Error <by>"
                t = t & "W+PB+E" & Format(ThisPBP.ErrorFielder, "")

            Case 99
                t = t & "CI"

            ' Unhandled Result codes, such as 22, produce the marker "NONO".
            Case Else 'Code shouldnt get here!
                t = t & "NONO"


        End Select
        If ThisPBP.sH = True Then t = t & "/SH"
        If ThisPBP.sF = True Then t = t & "/SF"
        ' A two-out play appends "/gdp" for a groundout and "dp" with no slash for anything else.
        ' The marker comes after the sacrifice suffix.
        If ThisPBP.NOOuts = 2 Then
            If ThisPBP.Result = 6 Then
                t = t & "/gdp"
            Else
                t = t & "dp"
            End If
        End If


        ' The runner pass is skipped for Result 17 and for strikeouts (2), because their steal
        ' codes are already written. Unlike the long form, runners are not filtered by BaseSteal.
        If ThisPBP.Result <> 17 And ThisPBP.Result <> 2 Then
            If ThisPBP.Base(3) > 0 Then
                Select Case ThisPBP.BaseResult(3)
                    Case 1, 2, 3, 4 'Out at 1B,2B,3B & home
                        ' For outs, the code value is the position in "123H": BaseResult(3)=4
                        ' gives "3xH". For advances, 4 is subtracted first: code 8 gives
                        ' Mid(...,4,1), that is "H", so "3-H".
                        tSB = tSB & "3x" & Mid("123H", ThisPBP.BaseResult(3), 1)
                    Case 8 'Scored
                        tSB = tSB & "3-" & Mid("123H", ThisPBP.BaseResult(3) - 4, 1)
                End Select
            End If
            If ThisPBP.Base(2) > 0 Then
                Select Case ThisPBP.BaseResult(2)
                    Case 1, 2, 3, 4 'Out at 1B,2B,3B & home
                        If tSB <> "" Then tSB = tSB & ";"
                        tSB = tSB & "2x" & Mid("123H", ThisPBP.BaseResult(2), 1)
                    Case 7, 8 'To the base or Scored
                        If tSB <> "" Then tSB = tSB & ";"
                        tSB = tSB & "2-" & Mid("123H", ThisPBP.BaseResult(2) - 4, 1)
                End Select
            End If

            If ThisPBP.Base(1) > 0 Then
                Select Case ThisPBP.BaseResult(1)
                    Case 1, 2, 3, 4 'Out at 1B,2B,3B & home
                        If tSB <> "" Then tSB = tSB & ";"
                        tSB = tSB & "1x" & Mid("123H", ThisPBP.BaseResult(1), 1)
                    Case 6, 7, 8 'To the base or Scored
                        If tSB <> "" Then tSB = tSB & ";"
                        tSB = tSB & "1-" & Mid("123H", ThisPBP.BaseResult(1) - 4, 1)
                End Select
            End If

            Select Case ThisPBP.Result
                ' The batter's codes use "B" as the origin. Each hit type reports only moves
                ' beyond its base, and the advance is left out when Outs + NOOuts equals 3.
                Case 1, 2, 4, 5, 6, 11, 12
                    Select Case ThisPBP.BaseResult(0)
                        Case 2, 3, 4 'Out at the base
                            If tSB <> "" Then tSB = tSB & ";"
                            tSB = tSB & "Bx" & Mid("123H", ThisPBP.BaseResult(0), 1)
                        Case 5, 6, 7, 8 ' To Base ,Scored
                            If ThisPBP.Outs + ThisPBP.NOOuts <> 3 Then
                                If tSB <> "" Then tSB = tSB & ";"
                                tSB = tSB & "B-" & Mid("123H", ThisPBP.BaseResult(0) - 4, 1)
                            End If
                    End Select
                Case 7
                    Select Case ThisPBP.BaseResult(0)
                        Case 2, 3, 4 'Out at the base
                            If tSB <> "" Then tSB = tSB & ";"
                            tSB = tSB & "Bx" & Mid("123H", ThisPBP.BaseResult(0), 1)
                        Case 6, 7, 8 ' To Base ,Scored
                            If ThisPBP.Outs + ThisPBP.NOOuts <> 3 Then
                                If tSB <> "" Then tSB = tSB & ";"
                                tSB = tSB & "B-" & Mid("123H", ThisPBP.BaseResult(0) - 4, 1)
                            End If
                    End Select
                Case 8
                    Select Case ThisPBP.BaseResult(0)
                        Case 2, 3, 4 'Out at the base
                            If tSB <> "" Then tSB = tSB & ";"
                            tSB = tSB & "Bx" & Mid("123H", ThisPBP.BaseResult(0), 1)
                        Case 7, 8 ' To Base ,Scored
                            If ThisPBP.Outs + ThisPBP.NOOuts <> 3 Then
                                If tSB <> "" Then tSB = tSB & ";"
                                tSB = tSB & "B-" & Mid("123H", ThisPBP.BaseResult(0) - 4, 1)
                            End If
                    End Select
                Case 9
                    Select Case ThisPBP.BaseResult(0)
                        Case 2, 3, 4 'Out at the base
                            If tSB <> "" Then tSB = tSB & ";"
                            tSB = tSB & "Bx" & Mid("123H", ThisPBP.BaseResult(0), 1)
                        Case 8 ' Scored
                            If ThisPBP.Outs + ThisPBP.NOOuts <> 3 Then
                                If tSB <> "" Then tSB = tSB & ";"
                                tSB = tSB & "B-" & Mid("123H", ThisPBP.BaseResult(0) - 4, 1)
                            End If
                    End Select
            End Select
        End If

        ' Runner codes follow the play with ". ". For Result 17 the runner codes are the whole
        ' text.
        If tSB <> "" Then
            If t <> "" Then
                t = t & ". " & tSB
            Else
                t = tSB
            End If
        End If
        tSB = ""
        If ThisPBP.ThrowError = True Then
            If ThisPBP.Result = 0 Then
                ThisPBP.Result = 0
            End If
            ' Only the first throw-error fielder is written, as "E" followed by the fielder number
            ' and a period. The throw-base codes below are appended straight after it with no
            ' separator.
            t = t & ". E" & Format(ThisPBP.ThrowErrorFielder(1), "") & "."

            ' Throw-error runners use the same x/- notation from ThrowBase and ThrowBaseResult.
            ' Unlike fGetScoring_Long, this form has no option to leave them out.
            If ThisPBP.ThrowBase(3) > 0 Then
                Select Case ThisPBP.ThrowBaseResult(3)
                    Case 1, 2, 3, 4 'Out at 1B,2B,3B & home
                        tSB = tSB & "3x" & Mid("123H", ThisPBP.ThrowBaseResult(3), 1)
                    Case 8 'Scored
                        tSB = tSB & "3-" & Mid("123H", ThisPBP.ThrowBaseResult(3) - 4, 1)
                End Select
            End If
            If ThisPBP.ThrowBase(2) > 0 Then
                Select Case ThisPBP.ThrowBaseResult(2)
                    Case 1, 2, 3, 4 'Out at 1B,2B,3B & home
                        If tSB <> "" Then tSB = tSB & ";"
                        tSB = tSB & "2x" & Mid("123H", ThisPBP.ThrowBaseResult(2), 1)
                    Case 7, 8 'To the base or Scored
                        If tSB <> "" Then tSB = tSB & ";"
                        tSB = tSB & "2-" & Mid("123H", ThisPBP.ThrowBaseResult(2) - 4, 1)
                End Select
            End If

            If ThisPBP.ThrowBase(1) > 0 Then
                Select Case ThisPBP.ThrowBaseResult(1)
                    Case 1, 2, 3, 4 'Out at 1B,2B,3B & home
                        If tSB <> "" Then tSB = tSB & ";"
                        tSB = tSB & "1x" & Mid("123H", ThisPBP.ThrowBaseResult(1), 1)
                    Case 6, 7, 8 'To the base or Scored
                        If tSB <> "" Then tSB = tSB & ";"
                        tSB = tSB & "1-" & Mid("123H", ThisPBP.ThrowBaseResult(1) - 4, 1)
                End Select
            End If

            t = t & tSB
        End If

        fGetScoring = t
    End Function
End Module
