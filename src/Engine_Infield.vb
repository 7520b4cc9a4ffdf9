''' <summary>
''' Sets the fielding team's infield depth, a value of 0, 1 or 2 in each of Infield(3) to
''' Infield(6), from the base state, outs, inning and score of the current game. SetInField is the
''' entry point: it encodes the bases as a three-character string, clears the four slots, applies
''' the chartbook defaults and then, for an automated fielding side, the AI override, and finally
''' reconciles the result with the runner on first and the out count. SetAIInfield consults the
''' GetRule functions, which return 0 or 2 and, like the bunt checks, append notes to the shared
''' mText, which then ends a comma-separated trace line. The fielding team is always indexed as 1 -
''' Bat.
''' </summary>
Module Engine_Infield
    ''' <summary>
    ''' Running trace of which rules fired during one SetAIInfield call; cleared there after the
    ''' two-out exit, appended to by the GetRule functions and bunt checks, then tacked onto the log
    ''' line.
    ''' </summary>
    Private mText As String
    Public Sub SetInField()

        ' Base key with one character per base, first to third, "1" when Bases(n) > 0; runners on
        ' first and third give "101".
        Dim TestBase As String


        If glGame(glData.RTSGame).Bases(1) > 0 Then
            TestBase = "1"
        Else
            TestBase = "0"
        End If
        If glGame(glData.RTSGame).Bases(2) > 0 Then
            TestBase &= "1"
        Else
            TestBase &= "0"
        End If
        If glGame(glData.RTSGame).Bases(3) > 0 Then
            TestBase &= "1"
        Else
            TestBase &= "0"
        End If
        'ClearInfield
        glGame(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).Infield(3) = 0
        glGame(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).Infield(4) = 0
        glGame(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).Infield(5) = 0
        glGame(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).Infield(6) = 0

        ' Chartbook defaults run when the user option asks for them or when the fielding side is
        ' automated; otherwise the slots keep the zeros just written.
        Dim AutoInfield As Boolean = glUserOptions.AutoInfield
        If glGame(glData.RTSGame).AutoOptions.AutoDecide(1 - glGame(glData.RTSGame).Bat) = True Or glGame(glData.RTSGame).Auto = True Then
            AutoInfield = True
        End If
        If AutoInfield = True Then
            SetDefaultChartbookInfield(TestBase)
        End If
        ' For an automated fielding side the AI pass runs after the chartbook, so wherever it
        ' writes a slot its value wins; slots it leaves alone keep the chartbook value.
        If glGame(glData.RTSGame).AutoOptions.AutoDecide(1 - glGame(glData.RTSGame).Bat) = True Or glGame(glData.RTSGame).Auto = True Then
            SetAIInfield(TestBase)
        End If

        ' With fewer than two outs and a runner on first, any slot still at 0 is raised to 1 while
        ' slots at 2 are kept; when neither chartbook nor AI ran, this is the only source of
        ' nonzero values.
        If glGame(glData.RTSGame).Outs < 2 Then
            If glGame(glData.RTSGame).Bases(1) > 0 Then
                For n = 3 To 6
                    If glGame(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).Infield(n) = 0 Then
                        glGame(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).Infield(n) = 1
                    End If
                Next
            End If
        End If
        ' The reverse cleanup: with first base empty or two outs, every 1 drops to 0, again
        ' leaving 2 untouched, so after this step a slot holds 1 only when first is occupied and
        ' outs are not two.
        If glGame(glData.RTSGame).Bases(1) = 0 Or glGame(glData.RTSGame).Outs = 2 Then
            For n = 3 To 6
                If glGame(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).Infield(n) = 1 Then
                    glGame(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).Infield(n) = 0
                End If
            Next
        End If

        ' RadioField runs only when the fielding side's AutoDecide flag is set, not for the
        ' game-wide Auto flag alone.
        If glGame(glData.RTSGame).AutoOptions.AutoDecide(1 - glGame(glData.RTSGame).Bat) = True Then
            RadioField()
        End If

    End Sub


    ''' <summary>
    ''' Fixed table keyed by base string and outs, followed by score adjustments when third is
    ''' occupied. Keys and out counts with no branch leave the slots as they were on entry, and the
    ''' final block may still overwrite them.
    ''' </summary>
    Sub SetDefaultChartbookInfield(ByVal BaseString As String)
        Select Case BaseString
            Case "100"
                If glGame(glData.RTSGame).Outs = 0 Then
                    glGame(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).Infield(3) = 1
                    glGame(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).Infield(4) = 1
                    glGame(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).Infield(5) = 2
                    glGame(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).Infield(6) = 1
                ElseIf glGame(glData.RTSGame).Outs = 1 Then
                    glGame(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).Infield(3) = 1
                    glGame(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).Infield(4) = 1
                    glGame(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).Infield(5) = 1
                    glGame(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).Infield(6) = 1
                End If
            Case "010"
                If glGame(glData.RTSGame).Outs = 0 Then
                    glGame(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).Infield(3) = 2
                    glGame(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).Infield(4) = 0
                    glGame(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).Infield(5) = 0
                    glGame(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).Infield(6) = 0
                ElseIf glGame(glData.RTSGame).Outs = 1 Then
                    glGame(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).Infield(3) = 0
                    glGame(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).Infield(4) = 0
                    glGame(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).Infield(5) = 0
                    glGame(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).Infield(6) = 0
                End If
            ' Runner on third with first empty sets all four slots to 2 at any out count, though
            ' two outs are zeroed below.
            Case "001", "011"
                glGame(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).Infield(3) = 2
                glGame(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).Infield(4) = 2
                glGame(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).Infield(5) = 2
                glGame(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).Infield(6) = 2
            Case "110", "101", "111"
                If glGame(glData.RTSGame).Outs = 0 Then
                    glGame(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).Infield(3) = 2
                    glGame(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).Infield(4) = 1
                    glGame(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).Infield(5) = 1
                    glGame(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).Infield(6) = 1
                ElseIf glGame(glData.RTSGame).Outs = 1 Then
                    glGame(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).Infield(3) = 1
                    glGame(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).Infield(4) = 1
                    glGame(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).Infield(5) = 1
                    glGame(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).Infield(6) = 1
                End If
        End Select
        ' Two outs or empty bases override everything above with zeros; this also wipes the 2s
        ' written for "001" and "011" at two outs.
        If glGame(glData.RTSGame).Outs = 2 Or BaseString = "000" Then
            glGame(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).Infield(3) = 0
            glGame(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).Infield(4) = 0
            glGame(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).Infield(5) = 0
            glGame(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).Infield(6) = 0
        Else
            ' Runner on third only. A margin of at most one after the sixth pulls all slots to 2;
            ' a margin above three sets them to 1 with first occupied late, else 0. Margins of two
            ' or three, or a close game before the seventh, keep the table values. Example: "101",
            ' one out, eighth inning, margin 5 gives all 1; the same in the fifth gives all 0.
            If Right(BaseString, 1) = "1" Then
                If Math.Abs(fGetLead()) <= 1 And glGA(glData.RTSGame).inn_2020 > 6 Then
                    glGame(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).Infield(3) = 2
                    glGame(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).Infield(4) = 2
                    glGame(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).Infield(5) = 2
                    glGame(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).Infield(6) = 2
                End If
                If Math.Abs(fGetLead) > 3 Then
                    If Left(BaseString, 1) = "1" And glGA(glData.RTSGame).inn_2020 > 6 Then
                        glGame(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).Infield(3) = 1
                        glGame(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).Infield(4) = 1
                        glGame(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).Infield(5) = 1
                        glGame(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).Infield(6) = 1
                    Else
                        glGame(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).Infield(3) = 0
                        glGame(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).Infield(4) = 0
                        glGame(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).Infield(5) = 0
                        glGame(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).Infield(6) = 0
                    End If
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' AI override for the fielding side, skipped at two outs so the chartbook and SetInField
    ''' results stand. Score-driven blocks run in order and later ones can overwrite earlier ones,
    ''' then a lead-and-inning table handles a runner on third with first empty, then bunt and
    ''' middle-slot adjustments, and a trace line is written last.
    ''' </summary>
    Sub SetAIInfield(ByVal BaseString As String)
        Dim mc As Integer = 0
        ' Snapshot of the inning used by the Select tables below.
        Dim inn As Integer = glGA(glData.RTSGame).inn_2020
        Dim mOuts As Integer = glGame(glData.RTSGame).Outs
        If mOuts = 2 Then
            Exit Sub
        End If
        mText = ""
        With glGame(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat)

            'the following moves are to take away the bail out strategy when the game is clear
            If glGA(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).Score - glGA(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).Score > 3 And glGame(glData.RTSGame).Bases(3) > 0 And glGA(glData.RTSGame).inn_2020 > 6 Then
                ' Fielding side ahead by more than three with a runner on third after the sixth:
                ' slots drop to 0, or to 1 with a runner on first.
                If glGame(glData.RTSGame).Bases(1) = 0 Then
                    .Infield(3) = 0
                    .Infield(4) = 0
                    .Infield(5) = 0
                    .Infield(6) = 0
                Else
                    .Infield(3) = 1
                    .Infield(4) = 1
                    .Infield(5) = 1
                    .Infield(6) = 1
                End If
            End If

            'the following piece is because if run down a lot the computer will switch its strategy
            If glGA(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).Score - glGA(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).Score > 3 Then
                ' Also for a lead of more than three: runner on first alone with no outs, or bases
                ' loaded, sets every slot to 1.
                If BaseString = "100" And glGame(glData.RTSGame).Outs = 0 Then
                    .Infield(3) = 1
                    .Infield(4) = 1
                    .Infield(5) = 1
                    .Infield(6) = 1
                End If
                If BaseString = "111" And glGame(glData.RTSGame).Outs < 2 Then
                    .Infield(3) = 1
                    .Infield(4) = 1
                    .Infield(5) = 1
                    .Infield(6) = 1
                End If
            End If


            ' Before the seventh with a margin of two or more either way, slots 4 and 6 are capped
            ' at 1; slots 3 and 5 may stay at 2.
            If glGA(glData.RTSGame).inn_2020 < 7 And Math.Abs(glGA(glData.RTSGame).Team(0).Score - glGA(glData.RTSGame).Team(1).Score) >= 2 Then
                If glGame(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).Infield(4) = 2 Then glGame(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).Infield(4) = 1
                If glGame(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).Infield(6) = 2 Then glGame(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).Infield(6) = 1
            End If
            ' Only a margin under two after the eighth reaches the first branch, where a lone
            ' runner on third brings every slot to 2. Every other state goes to the Else, which
            ' with third empty rewrites the slots from the bunt check and so overrides the score
            ' blocks above.
            If Math.Abs(glGA(glData.RTSGame).Team(0).Score - glGA(glData.RTSGame).Team(1).Score) < 2 And glGame(glData.RTSGame).Outs < 2 And glGA(glData.RTSGame).inn_2020 > 8 Then

                If glGame(glData.RTSGame).Bases(3) > 0 And glGame(glData.RTSGame).Bases(2) = 0 And glGame(glData.RTSGame).Bases(1) = 0 Then
                    .Infield(3) = 2
                    .Infield(4) = 2
                    .Infield(5) = 2
                    .Infield(6) = 2
                End If
            Else
                ' BuntChance is zeroed before DoesAIBunt so the threshold test reads only what
                ' that call leaves; with third occupied it stays 0 and no slot is touched here.
                glGame(glData.RTSGame).Pitch.BuntChance = 0
                If glGame(glData.RTSGame).Bases(3) = 0 Then
                    DoesAIBunt(True, False)
                    ' A bunt chance above 17 sets slots 3 and 5 to 2 and leaves 4 and 6 as they
                    ' were; otherwise all four follow the runner on first, 1 if occupied, 0 if
                    ' not.
                    If glGame(glData.RTSGame).Pitch.BuntChance > 17 Then
                        mText &= "Bunt Chance >17:"
                        .Infield(3) = 2
                        .Infield(5) = 2
                    ElseIf glGame(glData.RTSGame).Bases(1) = 0 Then
                        .Infield(3) = 0
                        .Infield(5) = 0
                        .Infield(4) = 0
                        .Infield(6) = 0
                    Else
                        .Infield(3) = 1
                        .Infield(5) = 1
                        .Infield(4) = 1
                        .Infield(6) = 1
                    End If
                End If
            End If

        End With


        With glGame(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat)

            ' Runner on third alone: mLead is the negated fGetLead value, and each band of it
            ' picks a fixed depth or a rule by inning. Example: mLead -1 in the fifth calls
            ' GetRule4, giving 2 if ERA is under 3.25 or the average under .150; mLead -2 in the
            ' ninth falls to Case Else and gives 2.
            If BaseString = "001" Then
                Dim mLead As Integer = 0 - fGetLead()
                Select Case mLead
                    Case Is < -8
                        mc = 0
                    Case -8 To -4
                        mc = 2
                    ' -3 defaults to 2 and consults GetRule1 only before the fourth inning.
                    Case -3
                        mc = 2
                        Select Case inn
                            Case Is < 4
                                mc = GetRule1()
                        End Select
                    Case -2
                        Select Case inn
                            Case 1 To 3
                                mc = GetRule1()
                            Case 4 To 7
                                mc = GetRule4()
                            Case Else
                                mc = 2
                        End Select
                    Case -1
                        Select Case inn
                            Case 1 To 3
                                mc = GetRule2()
                            Case 4 To 7
                                mc = GetRule4()
                            Case Else
                                mc = 2
                        End Select
                    Case 0, 1
                        Select Case inn
                            Case 1 To 3
                                mc = GetRule2()
                            Case 4 To 7
                                mc = GetRule5()
                            Case Else
                                mc = 2
                        End Select
                    ' An mLead of 2 or more uses GetRule3 through the seventh and 0 afterward.
                    Case Else
                        Select Case inn
                            Case 1 To 7
                                mc = GetRule3()
                            Case Else
                                mc = 0
                        End Select
                End Select
                ' Demotes a 2 when the batter's bunt rating exceeds 3 and third is empty, to 1
                ' with a runner on first or 0 otherwise.
                If mc = 2 And fGetBatterBunt() > 3 And glGame(glData.RTSGame).Bases(3) = 0 Then
                    mText &= "Bunt Rating >3:"
                    If glGame(glData.RTSGame).Bases(1) = 0 Then
                        mc = 0
                    Else
                        mc = 1
                    End If
                End If
                ' The chosen depth goes into all four slots, replacing anything the earlier blocks
                ' set.
                .Infield(3) = mc
                .Infield(4) = mc
                .Infield(5) = mc
                .Infield(6) = mc
            End If

            ' Runners on second and third with first empty: the same lead bands as above but using
            ' GetRule2, GetRule5 and GetRule3, with a flat 0 in innings 1 to 3 for mLead of -1 or
            ' more.
            If BaseString = "011" Then
                Dim mLead As Integer = 0 - fGetLead()
                Select Case mLead
                    Case Is < -8
                        mc = 0
                    Case -8 To -4
                        mc = 2
                    Case -3
                        mc = 2
                        Select Case inn
                            Case Is < 4
                                mc = GetRule2()
                        End Select
                    Case -2
                        Select Case inn
                            Case 1 To 3
                                mc = GetRule2()
                            Case 4 To 7
                                mc = GetRule5()
                            Case Else
                                mc = 2
                        End Select
                    Case -1, 0, 1
                        Select Case inn
                            Case 1 To 3
                                mc = 0
                            Case 4 To 7
                                mc = GetRule5()
                            Case Else
                                mc = 2
                        End Select
                    Case Else
                        Select Case inn
                            Case 1 To 3
                                mc = 0
                            Case 4 To 7
                                mc = GetRule3()
                            Case Else
                                mc = 0
                        End Select
                End Select
                If mc = 2 And fGetBatterBunt() > 3 And glGame(glData.RTSGame).Bases(3) = 0 Then
                    If glGame(glData.RTSGame).Bases(1) = 0 Then
                        mc = 0
                    Else
                        mc = 1

                    End If
                End If
                .Infield(3) = mc
                .Infield(4) = mc
                .Infield(5) = mc
                .Infield(6) = mc
            End If

            ' Unless slot 3 is at 2, slots 4 and 6 are forced to match the runner on first, 1 if
            ' occupied and 0 if not, whatever the blocks above chose.
            If .Infield(3) <> 2 Then
                If glGame(glData.RTSGame).Bases(1) = 0 Then
                    .Infield(4) = 0
                    .Infield(6) = 0
                Else
                    .Infield(4) = 1
                    .Infield(6) = 1
                End If
            End If

            Dim bpc As Boolean = False
            For n = 3 To 6
                If .Infield(n) = 2 Then
                    bpc = True
                End If
            Next

            ' The empty first branch exempts a game with a margin under three, fewer than two outs
            ' and past the sixth; otherwise, with slot 3 at 2, a batter with bunt rating above 3
            ' and third empty pulls slots 4 and 6 back to 1 or 0 by the runner on first.
            If Math.Abs(glGA(glData.RTSGame).Team(0).Score - glGA(glData.RTSGame).Team(1).Score) < 3 And glGame(glData.RTSGame).Outs < 2 And glGA(glData.RTSGame).inn_2020 > 6 Then
            ElseIf .Infield(3) = 2 Then
                If fGetBatterBunt() > 3 And glGame(glData.RTSGame).Bases(3) = 0 Then
                    mText &= "Bunt Rating>3:"
                    If glGame(glData.RTSGame).Bases(1) = 0 Then
                        .Infield(4) = 0
                        .Infield(6) = 0
                    Else
                        .Infield(4) = 1
                        .Infield(6) = 1
                    End If
                End If
            End If

            ' One comma-separated row per non-empty base state: three base flags, inning, negated
            ' lead, outs, ERA to two decimals, average to three decimals without a leading zero,
            ' bunt rating and the four slot values. mText follows the last value with no
            ' separating comma, so a row can end "1,1,1,1Rule 4=0:".
            If BaseString <> "000" Then
                Dim logText As String = Left(BaseString, 1) & "," & Mid(BaseString, 2, 1) & "," & Right(BaseString, 1) & ","
                logText &= glGA(glData.RTSGame).inn_2020 & ","
                logText &= Format(0 - fGetLead(), "") & ","
                logText &= Format(glGame(glData.RTSGame).Outs, "") & ","
                logText &= Format(fGetPitcherERA(), "#0.00") & ","
                logText &= Format(fGetBatterBA(), "#.000") & ","
                logText &= Format(fGetBatterBunt(), "") & ","
                logText &= Format(.Infield(3), "") & "," & Format(.Infield(4), "") & "," & Format(.Infield(5), "") & "," & Format(.Infield(6), "")
                logText &= mText
                TestOutputInfield(logText)
            End If
        End With


    End Sub


    ''' <summary>
    ''' Returns 2 when the pitcher's ERA is under 3 or the batter's average is under .150, else 0,
    ''' and records the result in mText; Or does not short-circuit, so both values are fetched.
    ''' </summary>
    Function GetRule1() As Integer
        'if pitcher is good or this batter can't hit then play the infield in
        GetRule1 = 0
        If fGetPitcherERA() < 3 Or fGetBatterBA() < 0.15 Then
            GetRule1 = 2
        End If
        mText &= "Rule 1=" & Format(GetRule1, "") & ":"
    End Function


    ''' <summary>
    ''' Same as GetRule1 with the ERA threshold raised to 3.25: an ERA of 3.10 returns 2 here but 0
    ''' from GetRule1 when the batter hits .150 or better.
    ''' </summary>
    Function GetRule4() As Integer
        'late innings with a good pitcher or bad hitter
        GetRule4 = 0
        If fGetPitcherERA() < 3.25 Or fGetBatterBA() < 0.15 Then
            GetRule4 = 2
        End If
        mText &= "Rule 4=" & Format(GetRule4, "") & ":"
    End Function

    ''' <summary>
    ''' Declared without a return type, so it returns Object, converted when assigned to the Integer
    ''' mc. And binds tighter than Or, so an ERA under 3 returns 2 at any out count; the out check
    ''' applies only to the batting-average test.
    ''' </summary>
    Function GetRule2()
        'Computer doesn't want runner from third to score
        'if pitcher is good or this batter can't hit then play the infield in
        'Note that if two are out then this good pitcher, bad batter doesn't help much
        GetRule2 = 0
        If fGetPitcherERA() < 3 Or fGetBatterBA() < 0.15 And glGame(glData.RTSGame).Outs < 2 Then
            GetRule2 = 2
        End If
        mText &= "Rule 2=" & Format(GetRule2, "") & ":"
    End Function

    ''' <summary>
    ''' Returns 2 only for a batter under .150 with exactly one out; the pitcher is not considered.
    ''' </summary>
    Function GetRule3()
        GetRule3 = 0
        If fGetBatterBA() < 0.15 And glGame(glData.RTSGame).Outs = 1 Then
            GetRule3 = 2
        End If
        mText &= "Rule 3=" & Format(GetRule3, "") & ":"
    End Function

    ''' <summary>
    ''' Returns 2 for an ERA under 3.25 with exactly one out, or a batter under .150 with fewer than
    ''' two outs; like GetRule2 and GetRule3 its untyped return reaches mc through conversion.
    ''' </summary>
    Function GetRule5()

        'if pitcher is good with one out or batter is pitiful then play the infield in
        GetRule5 = 0
        If (fGetPitcherERA() < 3.25 And glGame(glData.RTSGame).Outs = 1) Or (fGetBatterBA() < 0.15 And glGame(glData.RTSGame).Outs < 2) Then
            GetRule5 = 2
        End If
        mText &= "Rule 5=" & Format(GetRule5, "") & ":"

    End Function


End Module
