' Turns single keystrokes into shorthand play codes, gathered in glData.InputKey and echoed in
' glData.InputTB, and acts on each code once it is complete. After every key, KeyInput calls
' fKeyOK, which matches the whole string against the code table, checks the bases and outs of
' glGame(glData.RTSGame), and then starts the matching entry routine or turns the text red. Codes
' that are also the start of longer codes make fKeyOK return True, so nothing runs until Enter,
' when InputKey calls fKeyOK again and then PostKey. glData.WaitForFielder carries a mode number
' that the fielder-code families set and CapGreen clears.
Imports System.Windows.Input
Imports System.Windows.Media

Module Display_Input_Keys

    ''' <summary>
    ''' Only the listed letters, "+", Backspace, digits 1 to 9 and Enter do anything; any other key
    ''' falls through the Select and leaves InputKey unchanged.
    ''' </summary>
    Public Sub InputKey(KeyCode As System.Windows.Input.Key, Shift As Boolean)
        ' Keystrokes are ignored unless the input display is in state 1.
        If glData.InputShowing <> 1 Then Exit Sub
        Select Case KeyCode
            ' U is the only letter appended in lower case, and the code table in fKeyOK spells it
            ' as lowercase "u" to match.
            Case Key.U
                KeyInput("u")
            Case Key.K
                KeyInput("K")
            Case Key.F
                KeyInput("F")
            Case Key.A
                KeyInput("A")
            Case Key.B
                KeyInput("B")
            Case Key.G
                KeyInput("G")
            Case Key.C
                KeyInput("C")
            Case Key.I
                KeyInput("I")
            Case Key.E
                KeyInput("E")
            Case Key.OemPlus
                KeyInput("+")
            Case Key.L
                KeyInput("L")
            Case Key.P
                KeyInput("P")
            Case Key.O
                KeyInput("O")
            Case Key.H
                KeyInput("H")
            Case Key.S
                KeyInput("S")
            Case Key.D
                KeyInput("D")
            Case Key.T
                KeyInput("T")
            Case Key.R
                KeyInput("R")
            Case Key.W
                KeyInput("W")
            Case Key.Back
                KeyInput("Back")
            ' Digit 0 from either row is outside both ranges, so it can never be typed into a
            ' code.
            Case Key.D1 To Key.D9, Key.NumPad1 To Key.NumPad9
                Dim vKey As Integer = KeyCode - Key.D0
                ' The NumPad keys sit after the top-row digits in the Key enum, so a NumPad key
                ' first gives a result that is too large and is then recomputed against NumPad0;
                ' for example Key.NumPad5 minus Key.NumPad0 gives 5, and Key.D5 minus Key.D0 also
                ' gives 5.
                If KeyCode > Key.NumPad0 Then vKey = KeyCode - Key.NumPad0
                ' The Integer is converted implicitly to a String here, so 5 is appended as "5".
                KeyInput(vKey)
            Case Key.Enter
                ' fKeyOK runs again on Enter, so the base and out checks are made against the
                ' current game state before PostKey dispatches a waiting code.
                If fKeyOK() Then PostKey()
        End Select
    End Sub

    ''' <summary>
    ''' Edits the pending code and then revalidates it. Because fKeyOK does its dispatching as a
    ''' side effect, a code is acted on as soon as its last character is typed.
    ''' </summary>
    Public Sub KeyInput(sC As String)
        If sC = "Back" Then
            ' Backspace drops the last character; on an empty string it just keeps the string
            ' empty.
            If Len(glData.InputKey) > 0 Then glData.InputKey = Left(glData.InputKey, Len(glData.InputKey) - 1) Else glData.InputKey = ""
        Else
            glData.InputKey += sC
        End If

        ' This colour is applied after any colouring done inside fKeyOK. fKeyOK returns False for
        ' every case except the codes waiting for Enter, so partial codes, refused codes and codes
        ' whose action has already run all end with red text here.
        If fKeyOK() Then UpdateInputKey(glColours.Background) Else UpdateInputKey(Colors.Red)
    End Sub

    ''' <summary>
    ''' Redraws the text box from glData.InputKey and sets its text colour with a new brush; every
    ''' accept or refuse path in this module goes through it.
    ''' </summary>
    Public Sub UpdateInputKey(Color As Windows.Media.Color)
        glData.InputTB.Text = glData.InputKey
        glData.InputTB.Foreground = New SolidColorBrush(Color)
    End Sub

    ''' <summary>
    ''' Marks the current code as accepted by resetting the text to the background colour, and
    ''' clears any fielder-wait mode left by an earlier code.
    ''' </summary>
    Public Sub CapGreen()
        UpdateInputKey(glColours.Background)
        glData.WaitForFielder = 0
    End Sub

    ''' <summary>
    ''' Passes sClick to FONew only when Bases(1) is above zero; otherwise the code is refused in
    ''' red. Check2B and Check3B follow the same pattern for bases 2 and 3.
    ''' </summary>
    Public Sub Check1B(sClick As Integer)
        If glGame(glData.RTSGame).Bases(1) > 0 Then
            CapGreen()
            FONew(sClick, True)
        Else
            UpdateInputKey(Colors.Red)
        End If
    End Sub

    Public Sub Check2B(sClick As Integer)
        If glGame(glData.RTSGame).Bases(2) > 0 Then
            CapGreen()
            G3New(sClick, True)
        Else
            UpdateInputKey(Colors.Red)
        End If
    End Sub

    Public Sub Check3B(sClick As Integer)
        If glGame(glData.RTSGame).Bases(3) > 0 Then
            CapGreen()
            G4New(sClick, True)
        Else
            UpdateInputKey(Colors.Red)
        End If
    End Sub

    ''' <summary>
    ''' Returns True only for "S", "S+", "D", and for "SB3" and "SBH" when their base checks pass.
    ''' Each of these is also the start of a longer code, so it must wait for Enter. Every other
    ''' case either does its work right away (or refuses in red) and returns the default False.
    ''' </summary>
    Public Function fKeyOK() As Boolean
        ' True when all three base values add up to zero. FC, PB, WP, BK and POE are refused on
        ' this condition, and the SAC families check the same sum inline.
        Dim No1B As Boolean = (glGame(glData.RTSGame).Bases(1) + glGame(glData.RTSGame).Bases(2) + glGame(glData.RTSGame).Bases(3)) = 0
        Dim On1B As Boolean = glGame(glData.RTSGame).Bases(1) > 0
        Dim On2B As Boolean = glGame(glData.RTSGame).Bases(2) > 0
        Dim On3B As Boolean = glGame(glData.RTSGame).Bases(3) > 0
        Select Case glData.InputKey
            ' Where a code would repeat the digit before it, the table uses "u" in its place: the
            ' GoNew series runs "1u", "31", "13", "23", "3u", "43", "53", "63", and "11" or "33"
            ' match nothing.
            Case "31"
                CapGreen()
                GoNew(2, True)
            Case "23"
                CapGreen()
                GoNew(4, True)
            Case "3u"
                CapGreen()
                GoNew(5, True)
            Case "43"
                CapGreen()
                GoNew(6, True)
            Case "53"
                CapGreen()
                GoNew(7, True)
            Case "63"
                CapGreen()
                GoNew(8, True)
            Case "1u"
                CapGreen()
                GoNew(1, True)
            Case "13"
                CapGreen()
                GoNew(3, True)
            ' The codes ending in 5 pass positions 1 to 6 to Check2B, so they need base 2
            ' occupied.
            Case "15"
                Check2B(1)
            Case "25"
                Check2B(2)
            Case "35"
                Check2B(3)
            Case "45"
                Check2B(4)
            Case "5u"
                Check2B(5)
            Case "65"
                Check2B(6)
            ' The codes ending in 2 pass positions 1 to 6 to Check3B, so they need base 3
            ' occupied.
            Case "12"
                Check3B(1)
            Case "2u"
                Check3B(2)
            Case "32"
                Check3B(3)
            Case "42"
                Check3B(4)
            Case "52"
                Check3B(5)
            Case "62"
                Check3B(6)
            ' The GF codes pass 1 to 6 for the "4" endings and 7 to 12 for the "6" endings to
            ' Check1B; for example "GF36" gives 9.
            Case "GF14"
                Check1B(1)
            Case "GF24"
                Check1B(2)
            Case "GF34"
                Check1B(3)
            Case "GF4u"
                Check1B(4)
            Case "GF54"
                Check1B(5)
            Case "GF64"
                Check1B(6)
            Case "GF16"
                Check1B(7)
            Case "GF26"
                Check1B(8)
            Case "GF36"
                Check1B(9)
            Case "GF46"
                Check1B(10)
            Case "GF56"
                Check1B(11)
            Case "GF6u"
                Check1B(12)
            Case "PK1"
                ' Refused when base 1 is empty or Outs is more than 1. The ":" keeps the Exit on
                ' the same single-line If, so the rest of the case runs only when the test fails.
                If glGame(glData.RTSGame).Bases(1) = 0 Or glGame(glData.RTSGame).Outs > 1 Then UpdateInputKey(Colors.Red) : Exit Function
                ' StrikeOut runs before the ThisPBP fields are written, and FinishInput is called
                ' only after they are all set.
                CapGreen() : glData.WaitForFielder = 0 : StrikeOut()
                With glGame(glData.RTSGame).ThisPBP
                    .Result = 25
                    .Fielder(1) = 2
                    .Fielder(2) = 3
                    .Out(2) = 1
                    .BaseResult(1) = 1
                End With
                FinishInput(False)
            Case "PK3"
                If glGame(glData.RTSGame).Bases(3) = 0 Or glGame(glData.RTSGame).Outs > 1 Then UpdateInputKey(Colors.Red) : Exit Function
                CapGreen() : glData.WaitForFielder = 0
                With glGame(glData.RTSGame).ThisPBP
                    ' In PK3, StrikeOut is called inside the With block but still before any field
                    ' is assigned, which gives the same order as PK1.
                    StrikeOut()
                    .Result = 25
                    .Fielder(1) = 2
                    .Fielder(2) = 5
                    .Out(2) = 1
                    .BaseResult(3) = 3
                End With
                FinishInput(False)
            ' The DL codes need a runner on second and are refused when there are two outs.
            Case "DL64"
                If glGame(glData.RTSGame).Bases(2) = 0 Or glGame(glData.RTSGame).Outs = 2 Then UpdateInputKey(Colors.Red) : Exit Function
                CapGreen() : GDPNew(16, True)
            Case "DL46"
                If glGame(glData.RTSGame).Bases(2) = 0 Or glGame(glData.RTSGame).Outs = 2 Then UpdateInputKey(Colors.Red) : Exit Function
                CapGreen() : GDPNew(10, True)
            ' The D codes and the two DL codes pass 19 distinct GDPNew indices, covering 1 to 19.
            ' D143 gives 2 and DL64 gives 16, for example. Like the DL codes, each one is refused
            ' at two outs.
            Case "D743"
                If glGame(glData.RTSGame).Bases(1) = 0 Or glGame(glData.RTSGame).Outs = 2 Then UpdateInputKey(Colors.Red) : Exit Function
                CapGreen() : GDPNew(17, True)
            Case "D843"
                If glGame(glData.RTSGame).Bases(1) = 0 Or glGame(glData.RTSGame).Outs = 2 Then UpdateInputKey(Colors.Red) : Exit Function
                CapGreen() : GDPNew(18, True)
            Case "D943"
                If glGame(glData.RTSGame).Bases(1) = 0 Or glGame(glData.RTSGame).Outs = 2 Then UpdateInputKey(Colors.Red) : Exit Function
                CapGreen() : GDPNew(19, True)
            Case "D163"
                If glGame(glData.RTSGame).Bases(1) = 0 Or glGame(glData.RTSGame).Outs = 2 Then UpdateInputKey(Colors.Red) : Exit Function
                CapGreen() : GDPNew(3, True)
            ' D123, D323, D423, D523 and D623 check base 3, while the other D codes check base 1.
            Case "D123"
                If glGame(glData.RTSGame).Bases(3) = 0 Or glGame(glData.RTSGame).Outs = 2 Then UpdateInputKey(Colors.Red) : Exit Function
                CapGreen() : GDPNew(1, True)
            Case "D363"
                If glGame(glData.RTSGame).Bases(1) = 0 Or glGame(glData.RTSGame).Outs = 2 Then UpdateInputKey(Colors.Red) : Exit Function
                CapGreen() : GDPNew(6, True)
            Case "D143"
                If glGame(glData.RTSGame).Bases(1) = 0 Or glGame(glData.RTSGame).Outs = 2 Then UpdateInputKey(Colors.Red) : Exit Function
                CapGreen() : GDPNew(2, True)
            Case "D343"
                If glGame(glData.RTSGame).Bases(1) = 0 Or glGame(glData.RTSGame).Outs = 2 Then UpdateInputKey(Colors.Red) : Exit Function
                CapGreen() : GDPNew(5, True)
            Case "D4u3"
                If glGame(glData.RTSGame).Bases(1) = 0 Or glGame(glData.RTSGame).Outs = 2 Then UpdateInputKey(Colors.Red) : Exit Function
                CapGreen() : GDPNew(8, True)
            Case "D543"
                If glGame(glData.RTSGame).Bases(1) = 0 Or glGame(glData.RTSGame).Outs = 2 Then UpdateInputKey(Colors.Red) : Exit Function
                CapGreen() : GDPNew(12, True)
            Case "D643"
                If glGame(glData.RTSGame).Bases(1) = 0 Or glGame(glData.RTSGame).Outs = 2 Then UpdateInputKey(Colors.Red) : Exit Function
                CapGreen() : GDPNew(14, True)
            Case "D463"
                If glGame(glData.RTSGame).Bases(1) = 0 Or glGame(glData.RTSGame).Outs = 2 Then UpdateInputKey(Colors.Red) : Exit Function
                CapGreen() : GDPNew(9, True)
            Case "D6u3"
                If glGame(glData.RTSGame).Bases(1) = 0 Or glGame(glData.RTSGame).Outs = 2 Then UpdateInputKey(Colors.Red) : Exit Function
                CapGreen() : GDPNew(15, True)
            Case "D323"
                If glGame(glData.RTSGame).Bases(3) = 0 Or glGame(glData.RTSGame).Outs = 2 Then UpdateInputKey(Colors.Red) : Exit Function
                CapGreen() : GDPNew(4, True)
            Case "D423"
                If glGame(glData.RTSGame).Bases(3) = 0 Or glGame(glData.RTSGame).Outs = 2 Then UpdateInputKey(Colors.Red) : Exit Function
                CapGreen() : GDPNew(7, True)
            Case "D523"
                If glGame(glData.RTSGame).Bases(3) = 0 Or glGame(glData.RTSGame).Outs = 2 Then UpdateInputKey(Colors.Red) : Exit Function
                CapGreen() : GDPNew(11, True)
            Case "D623"
                If glGame(glData.RTSGame).Bases(3) = 0 Or glGame(glData.RTSGame).Outs = 2 Then UpdateInputKey(Colors.Red) : Exit Function
                CapGreen() : GDPNew(13, True)
            ' "S" is the start of "S+", "SB2" and other codes, so it only returns True and leaves
            ' the action to PostKey on Enter.
            Case "S"
                Return True
            Case "S+"
                Return True
            ' These codes have no longer code that starts with them, so they go to InputButton at
            ' once, using the typed code itself as the button name.
            Case "SL+"
                CapGreen() : InputButton(glData.InputKey)
            Case "D"
                Return True
            Case "D+"
                CapGreen() : InputButton(glData.InputKey)
            Case "T"
                CapGreen() : InputButton(glData.InputKey)
            Case "HR"
                CapGreen() : InputButton(glData.InputKey)
            Case "S+B+"
                CapGreen() : InputButton(glData.InputKey)
            Case "CI"
                CapGreen() : InputButton(glData.InputKey)
            ' Refused when the bases sum to zero, which is the No1B test; PB, WP and BK use the
            ' same guard.
            Case "FC"
                If Not No1B Then
                    CapGreen() : InputButton(glData.InputKey)
                Else
                    UpdateInputKey(Colors.Red)
                End If
            Case "BB"
                CapGreen() : InputButton(glData.InputKey)
            Case "PB"
                If Not No1B Then
                    CapGreen() : InputButton(glData.InputKey)
                Else
                    UpdateInputKey(Colors.Red)
                End If
            Case "WP"
                If Not No1B Then
                    CapGreen() : InputButton(glData.InputKey)
                Else
                    UpdateInputKey(Colors.Red)
                End If
            Case "BK"
                If Not No1B Then
                    CapGreen() : InputButton(glData.InputKey)
                Else
                    UpdateInputKey(Colors.Red)
                End If
            ' The typed code "HB" is sent on as the button "HBP", so the typed text and the button
            ' name differ here.
            Case "HB"
                CapGreen() : InputButton("HBP")
            ' Each steal code checks its own base pattern and is translated to an "SB" button
            ' number. For example "SB2" needs base 1 occupied and base 2 empty, and then sends
            ' "SB01".
            Case "SB2"
                If On1B And Not (On2B) Then
                    CapGreen() : InputButton("SB01")
                Else
                    UpdateInputKey(Colors.Red)
                End If
            ' "SB3" is the start of "SB3+", so when it is valid it waits for Enter, and PostKey
            ' sends "SB02".
            Case "SB3"
                If On2B And Not (On3B) Then
                    Return True
                Else
                    UpdateInputKey(Colors.Red)
                End If
            Case "SBH"
                If On3B Then
                    Return True
                Else
                    UpdateInputKey(Colors.Red)
                End If
            Case "SB3+"
                If On1B And On2B And Not (On3B) Then
                    CapGreen() : InputButton("SB04")
                Else
                    UpdateInputKey(Colors.Red)
                End If
            Case "SBH+"
                If On3B And (On1B Or On2B) Then
                    CapGreen() : InputButton("SB05")
                Else
                    UpdateInputKey(Colors.Red)
                End If
            ' CS24 and CS26 share one guard (base 1 occupied, base 2 empty) but send different
            ' buttons, "CS01" and "CS02".
            Case "CS24"
                If On1B And Not (On2B) Then
                    CapGreen() : InputButton("CS01")
                Else
                    UpdateInputKey(Colors.Red)
                End If
            Case "CS26"
                If On1B And Not (On2B) Then
                    CapGreen() : InputButton("CS02")
                Else
                    UpdateInputKey(Colors.Red)
                End If
            Case "CS3"
                If (On2B) And Not (On3B) Then
                    CapGreen() : InputButton("CS03")
                Else
                    UpdateInputKey(Colors.Red)
                End If
            Case "CSH"
                If On3B Then
                    CapGreen() : InputButton("CS04")
                Else
                    UpdateInputKey(Colors.Red)
                End If
            ' PO1 to PO3 each need their own base occupied. POC also checks base 1 and sends
            ' "PO04".
            Case "PO1"
                If On1B Then
                    CapGreen() : InputButton("PO01")
                Else
                    UpdateInputKey(Colors.Red)
                End If
            Case "PO2"
                If On2B Then
                    CapGreen() : InputButton("PO02")
                Else
                    UpdateInputKey(Colors.Red)
                End If
            Case "PO3"
                If On3B Then
                    CapGreen() : InputButton("PO03")
                Else
                    UpdateInputKey(Colors.Red)
                End If
            Case "POC"
                If On1B Then
                    CapGreen() : InputButton("PO04")
                Else
                    UpdateInputKey(Colors.Red)
                End If
            ' POE needs at least one base value above zero and sends the button "PE".
            Case "POE"
                If Not No1B Then
                    CapGreen() : InputButton("PE")
                Else
                    UpdateInputKey(Colors.Red)
                End If
            Case "IBB"
                CapGreen() : InputButton("IBB")
            Case "K"
                CapGreen() : InputButton("K")
            ' The fielder-wait families set the colour directly and then store a mode number in
            ' WaitForFielder, which CapGreen would have cleared to 0, before passing the trailing
            ' digit to InputFielder.
            Case "SAC1", "SAC2", "SAC3", "SAC4", "SAC5", "SAC6", "SAC7", "SAC8", "SAC9"
                If glGame(glData.RTSGame).Bases(1) + glGame(glData.RTSGame).Bases(2) + glGame(glData.RTSGame).Bases(3) = 0 Then UpdateInputKey(Colors.Red) : Exit Function
                UpdateInputKey(glColours.Background)
                glData.WaitForFielder = 8
                ' Val(Right(...,1)) takes the last character as the fielder number; for example
                ' "SAC7" gives 7.
                InputFielder(Val(Right(glData.InputKey, 1)))
            Case "SACE1", "SACE2", "SACE3", "SACE4", "SACE5", "SACE6", "SACE7", "SACE8", "SACE9"
                If glGame(glData.RTSGame).Bases(1) + glGame(glData.RTSGame).Bases(2) + glGame(glData.RTSGame).Bases(3) = 0 Then UpdateInputKey(Colors.Red) : Exit Function
                UpdateInputKey(glColours.Background)
                glData.WaitForFielder = 9
                InputFielder(Val(Right(glData.InputKey, 1)))
            ' The mode numbers are F 1, FO 2, L 3, P 4, E 5, E+ 6, SE 7, SAC 8, SACE 9 and SF 10;
            ' only the SAC, SACE and SF families check the game state first.
            Case "F1", "F2", "F3", "F4", "F5", "F6", "F7", "F8", "F9"
                UpdateInputKey(glColours.Background)
                glData.WaitForFielder = 1
                InputFielder(Val(Right(glData.InputKey, 1)))
            Case "P1", "P2", "P3", "P4", "P5", "P6", "P7", "P8", "P9"
                UpdateInputKey(glColours.Background)
                glData.WaitForFielder = 4
                InputFielder(Val(Right(glData.InputKey, 1)))
            Case "L1", "L2", "L3", "L4", "L5", "L6", "L7", "L8", "L9"
                UpdateInputKey(glColours.Background)
                glData.WaitForFielder = 3
                InputFielder(Val(Right(glData.InputKey, 1)))
            ' SF takes only digits 7 to 9, and is accepted only with fewer than two outs and base
            ' 3 occupied.
            Case "SF7", "SF8", "SF9"
                If glGame(glData.RTSGame).Outs < 2 And glGame(glData.RTSGame).Bases(3) > 0 Then
                    UpdateInputKey(glColours.Background)
                    glData.WaitForFielder = 10
                    InputFielder(Val(Right(glData.InputKey, 1)))
                Else
                    UpdateInputKey(Colors.Red)
                End If
            Case "E1", "E2", "E3", "E4", "E5", "E6", "E7", "E8", "E9"
                UpdateInputKey(glColours.Background)
                glData.WaitForFielder = 5
                InputFielder(Val(Right(glData.InputKey, 1)))
            Case "E+1", "E+2", "E+3", "E+4", "E+5", "E+6", "E+7", "E+8", "E+9"
                UpdateInputKey(glColours.Background)
                glData.WaitForFielder = 6
                InputFielder(Val(Right(glData.InputKey, 1)))
            Case "FO1", "FO2", "FO3", "FO4", "FO5", "FO6", "FO7", "FO8", "FO9"
                UpdateInputKey(glColours.Background)
                glData.WaitForFielder = 2
                InputFielder(Val(Right(glData.InputKey, 1)))
            Case "SE1", "SE2", "SE3", "SE4", "SE5", "SE6", "SE7", "SE8", "SE9"
                UpdateInputKey(glColours.Background)
                glData.WaitForFielder = 7
                InputFielder(Val(Right(glData.InputKey, 1)))
        End Select
    End Function

    ''' <summary>
    ''' Runs on Enter, after fKeyOK has returned True for the same string. It turns the waiting
    ''' codes into button names, mapping "SB3" to "SB02" and "SBH" to "SB03".
    ''' </summary>
    Public Sub PostKey()
        Select Case glData.InputKey
            Case "S"
                InputButton("S")
            Case "D"
                InputButton("D")
            Case "S+"
                InputButton("S+")
            Case "D+"
                InputButton("D+")
            Case "SB3"
                InputButton("SB02")
            Case "SBH"
                InputButton("SB03")
        End Select
    End Sub

End Module
