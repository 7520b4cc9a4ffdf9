' Turns chartbook entries into on-screen commentary. ShowInitialChart and ShowChartBook queue
' coded text lines as commentary entries on glAnim.Roo_Anim through AddComm. ShowChartBook builds
' those lines from a description XML section and pending gray before/after notes, kept in
' glData.Comm_Des. ChartBookComm_New takes one such line, reads the flag and digit in its last two
' characters, fills in placeholder tokens, and splits the text on "[" into styled runs.
' ChartBookText renders those runs into a TextBlock appended to the chartbook panel.
' ChartBookStraight adds unstyled text in scenario mode.
Imports System.Collections.ObjectModel
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Documents
Imports System.Windows.Media
Imports PC_Replay_Baseball.Sound_Chartbook

Module Anim_Comm

    Public Sub ShowInitialChart()
        If glGame(glData.RTSGame).Auto Or glUserOptions.HiddenGE Then Exit Sub

        ' The line ends in "T" plus a digit because ChartBookComm_New always strips the last two
        ' characters as a flag letter and a target digit. [R renders the result and the column as
        ' red badges.
        AddComm("[XResult [R" & Format(glGame(glData.RTSGame).pitch.Result) & "[X in Column [R" &
                Format(glGame(glData.RTSGame).ThisPBP.Column) & "T" & Format(glUserOptions.initialchartbook), "")

        SetCommentaryTimer()
        SetAnimationTimer()

    End Sub

    Public Sub ShowChartBook(Optional sS As String = "", Optional sY As String = "", Optional BlankLine As Boolean = False,
                             Optional noDelay As Boolean = False)
        Dim F As Integer, l As Integer, i As Integer
        Dim FL As Boolean, Desc As Collection(Of String) = New Collection(Of String)

        If glGame(glData.RTSGame).Auto Then Exit Sub
        ' With an empty sS the stored Comm_Des list is not rebuilt, so the previous set of lines
        ' is queued again.
        If sS <> "" Then
            FL = True
            glData.Comm_Des.Clear()
            If glGame(glData.RTSGame).ChartBookBefore <> "" And Not glUserOptions.HiddenGE And
               glUserOptions.GrayChartbook Then
                glData.Comm_Des.Add("C=[Y" & glGame(glData.RTSGame).ChartBookBefore & "T9")
                glGame(glData.RTSGame).ChartBookBefore = ""
            End If

            ' Section headers in the description file are bracketed, so "12" is matched as the
            ' entry "[12]".
            sY = "[" & sY & "]"

            If glUserOptions.HiddenGE Then
                DeSerializeXml(Desc, glPath & "Descriptions_Hidden\" & sS & ".xml")
            Else
                DeSerializeXml(Desc, glPath & "Descriptions\" & sS & ".xml")
            End If

            For F = 0 To Desc.Count - 1
                If Desc(F) = sY Then
                    ' Copies the lines under the matched header up to the next line starting with
                    ' "[". If the header is missing, only the gray notes are added.
                    For l = F + 1 To Desc.Count - 1
                        If Left(Desc(l), 1) = "[" Then Exit For

                        ' Only once (FL), and only while an after-note is pending, the first
                        ' non-"A=" line gets its last character changed to 9. For example
                        ' "C=textT3" becomes "C=textT9", which ChartBookComm_New turns into target
                        ' 10, wrapped to 0.
                        If FL And glGame(glData.RTSGame).ChartBookAfter <> "" And Left(Desc(l), 2) <> "A=" Then
                            Mid(Desc(l), Len(Desc(l)), 1) = "9"
                            FL = False
                        End If

                        glData.Comm_Des.Add(Desc(l))
                    Next
                    Exit For
                End If
            Next

            If glGame(glData.RTSGame).ChartBookAfter <> "" And Not glUserOptions.HiddenGE And
               glUserOptions.GrayChartbook Then
                ' The after-note ends in T0, giving target 1, and is cleared so it is shown only
                ' once.
                glData.Comm_Des.Add("C=[Y" & glGame(glData.RTSGame).ChartBookAfter & "T0")
                glGame(glData.RTSGame).ChartBookAfter = ""
            End If
        End If

        For i = 0 To glData.Comm_Des.Count - 1

            ' Auto is checked again for each line, so all remaining lines are skipped rather than
            ' queued.
            If glGame(glData.RTSGame).Auto Then Continue For

            ' By default the code is the first character and the text starts at the third. When
            ' the third character is "=", as in "AB=text", the code is "AB" and the text starts at
            ' the fourth.
            Dim c As String = Left(glData.Comm_Des(i), 1), t As String = Right(glData.Comm_Des(i),
                Len(glData.Comm_Des(i)) - 2)

            If Mid(glData.Comm_Des(i), 3, 1) = "=" Then
                c = Left(glData.Comm_Des(i), 2)
                t = Right(glData.Comm_Des(i), Len(glData.Comm_Des(i)) - 3)
            End If

            ' Lines coded A or N are never queued.
            Select Case c

                Case "A"
                Case "N"
                Case Else
                    AddComm(t, c)
            End Select
        Next
    End Sub

    ''' <summary>
    ''' Each entry is marked as commentary with start time 0, and Header carries the line code.
    ''' </summary>
    Public Sub AddComm(Text As String, Header As String)
        Dim Anim As New Roo_Animation
        With Anim
            .Commentary = True
            .Target = Text
            .CommHeader = Header
            .StartTime = 0
        End With
        glAnim.Roo_Anim.Add(Anim)
    End Sub

    Public Sub GetCommFielder(f As Integer)
        ' Maps position numbers 1 to 9 to names for the #DIRF# token. Any other value leaves DirF
        ' unchanged.
        Select Case glGame(glData.RTSGame).ThisPBP.Fielder(f)
            Case 1
                glComm.DirF = "PITCHER"
            Case 2
                glComm.DirF = "CATCHER"
            Case 3
                glComm.DirF = "FIRST BASE"
            Case 4
                glComm.DirF = "SECOND BASE"
            Case 5
                glComm.DirF = "THIRD BASE"
            Case 6
                glComm.DirF = "SHORTSTOP"
            Case 7
                glComm.DirF = "LEFT FIELD"
            Case 8
                glComm.DirF = "CENTER FIELD"
            Case 9
                glComm.DirF = "RIGHT FIELD"
        End Select
    End Sub

    Public Sub ChartBookComm_New(Text As String)
        Dim TB As TextBlock
        ' The last character is a digit plus one, and 9 wraps to 0. A non-digit gives Val 0 and so
        ' target 1. An "F" just before it turns on field highlighting at the end.
        glAnim.CommTgt = Val(Right(Text, 1)) + 1
        If glAnim.CommTgt = 10 Then glAnim.CommTgt -= 10
        Dim X As Boolean = (Mid(Text, Len(Text) - 1, 1) = "F")

        Text = Left(Text, Len(Text) - 2)

        ' Names are wrapped in [D...[X so they later render bold and the following text goes back
        ' to plain.
        Text = Replace(Text, "#NO#", Format(glGame(glData.RTSGame).pitch.Result), 1, -1, CompareMethod.Binary)
        Text = Replace(Text, "#RP#", Format(glGame(glData.RTSGame).Dice.RarePlayRoll(0)), 1, -1, CompareMethod.Binary)
        Text = Replace(Text, "#DR#", glComm.DR, 1, -1, CompareMethod.Binary)
        Text = Replace(Text, "#DIRF#", glComm.DirF, 1, -1, CompareMethod.Binary)
        Text = Replace(Text, "#MISC#", glComm.Misc, 1, -1, CompareMethod.Binary)
        Text = Replace(Text, "#MG#", glComm.MG, 1, -1, CompareMethod.Binary)
        Text = Replace(Text, "#PITCHER0#", fGetPitcherName(0), 1, -1, CompareMethod.Binary)
        Text = Replace(Text, "#PITCHER1#", fGetPitcherName(1), 1, -1, CompareMethod.Binary)
        Text = Replace(Text, "#PNS#", fGetPitcherNameS(1 - glGame(glData.RTSGame).Bat), 1, -1, CompareMethod.Binary)
        Text = Replace(Text, "#PN#", fGetPitcherName(1 - glGame(glData.RTSGame).Bat), 1, -1, CompareMethod.Binary)
        Text = Replace(Text, "#DH#", "[XAs the die is [Dhigher[X", 1, -1, CompareMethod.Binary)
        Text = Replace(Text, "#DNH#", "[XAs the die is [Dnot higher[X", 1, -1, CompareMethod.Binary)
        Text = Replace(Text, "#R1D#", "[BRoll one die[X", 1, -1, CompareMethod.Binary)
        Text = Replace(Text, "BN0", "[D" & Trim(fGetRunnerOld(0).sName) & "[X", 1, -1, CompareMethod.Binary)
        Text = Replace(Text, "BNS0", "[D" & Trim(fGetRunnerOldNameS(0)) & "[X", 1, -1, CompareMethod.Binary)

        For A As Integer = 1 To 9
            Text = Replace(Text, "FN" & Format(A), "[D" & Trim(fGetFielderName(A)) & "[X", 1, -1, CompareMethod.Binary)
        Next
        For A As Integer = 1 To 3
            Text = Replace(Text, "BN" & Format(A), "[D" & Trim(fGetRunnerOld(A).sName) & "[X", 1, -1,
                           CompareMethod.Binary)
        Next
        For A As Integer = 1 To 9
            Text = Replace(Text, "FNS" & Format(A), "[D" & Trim(fGetFielderNameS(A)) & "[X", 1, -1, CompareMethod.Binary)
        Next
        For A As Integer = 1 To 3
            Text = Replace(Text, "BNS" & Format(A), "[D" & Trim(fGetRunnerOldNameS(A)) & "[X", 1, -1,
                           CompareMethod.Binary)
        Next

        ' fGetHRDescription is only called when the token is present.
        If InStr(Text, "#HR#", CompareMethod.Binary) > 0 Then _
            Text = Replace(Text, "#HR#", fGetHRDescription(), 1, -1, CompareMethod.Binary)
        ' [E] adds "to end the inning" only with two outs, and [E2] only with one out. Otherwise
        ' the marker is removed.
        If glGame(glData.RTSGame).Outs = 2 Then _
            Text = Replace(Text, "[E]", "[X to end the inning", 1, -1,
                           CompareMethod.Binary) Else Text = Replace(Text, "[E]", "", 1, -1, CompareMethod.Binary)
        If glGame(glData.RTSGame).Outs = 1 Then _
            Text = Replace(Text, "[E2]", "[X to end the inning", 1, -1,
                           CompareMethod.Binary) Else Text = Replace(Text, "[E2]", "", 1, -1, CompareMethod.Binary)

        TB = New TextBlock
        TB.VerticalAlignment = VerticalAlignment.Center
        TB.HorizontalAlignment = HorizontalAlignment.Stretch
        TB.Height = Double.NaN
        TB.Width = Double.NaN
        TB.Padding = New Thickness(10, 1, 10, 1)
        TB.TextWrapping = TextWrapping.Wrap
        TB.Background = Brushes.Transparent
        TB.SnapsToDevicePixels = True
        TB.FontSize = GetFontSize(10, False)

        ' Each "["-separated segment is a style letter followed by its text. For example "[XResult
        ' [R7" gives "", "XResult " and "R7": "Result " is plain and " 7 " is a red badge. The
        ' leading empty segment is skipped.
        Dim S() As String = Split(Text, "[")
        For A2 As Integer = 0 To UBound(S)
            If S(A2) <> "" Then
                Dim A3 As Integer = InStr(S(A2), "@", CompareMethod.Binary)
                ' "@" plus two digits, as in "Goal@05", plays sound 5, and those three characters
                ' are removed before rendering. Only the first "@" in a segment is handled.
                If A3 > 0 Then
                    PlayChartBookSound(Val(Mid(S(A2), A3 + 1, 2)))
                    Dim s2 As String = Mid(S(A2), A3, 3)
                    S(A2) = Replace(S(A2), s2, "", 1, -1, CompareMethod.Binary)
                End If
                ChartBookText(Left(S(A2), 1), Right(S(A2), Len(S(A2)) - 1), TB)
            End If
        Next

        glSeasonW.stk_Chartbook.Children.Add(TB)
        glSeasonW.sv_Chartbook.ScrollToBottom()

        If X Then SetFieldingHighlight()

        ' The commentary timer is restarted only when animation is off and no input is awaited.
        If Not glUserOptions.animation And Not glGame(glData.RTSGame).Input Then SetCommentaryTimer()

    End Sub


    ''' <summary>
    ''' Adds plain text with no token or style parsing, and only in scenario mode.
    ''' </summary>
    Public Sub ChartBookStraight(ByVal Text As String)
        Dim TB As TextBlock
        If Not glData.Scenario Then Exit Sub 'only for scenario mode
        If (glGame(glData.RTSGame).Auto) Then Exit Sub

        TB = New TextBlock
        TB.VerticalAlignment = VerticalAlignment.Center
        TB.HorizontalAlignment = HorizontalAlignment.Stretch
        TB.Height = Double.NaN
        TB.Width = Double.NaN
        TB.Padding = New Thickness(10, 1, 10, 1)
        TB.TextWrapping = TextWrapping.Wrap
        TB.Background = Brushes.Transparent
        TB.Text = Text
        TB.Foreground = Brushes.White
        If glUserOptions.WhiteCB Then TB.Foreground = Brushes.Black
        TB.SnapsToDevicePixels = True
        TB.FontSize = GetFontSize(10, False)
        glSeasonW.stk_Chartbook.Children.Add(TB)
        glSeasonW.sv_Chartbook.ScrollToBottom()

    End Sub

    Sub ChartBookText(ByVal Special As String, ByVal text As String, TB As TextBlock)
        'Setup Fontsize
        Dim iFontsize As Single = GetFontSize(12, False)
        Dim ForeColor As Windows.Media.Brush = Brushes.White
        If glUserOptions.WhiteCB Then ForeColor = Brushes.Black
        Dim BackColor As Windows.Media.Brush = Brushes.Transparent

        With TB
            ' Unknown style letters add nothing, so their text is dropped.
            Select Case Special
                Case "D"
                    Dim Bold As New Bold(New Run(text))
                    With Bold
                        .Foreground = ForeColor
                        .Background = BackColor
                        .FontSize = iFontsize
                    End With
                    TB.Inlines.Add(Bold)
                Case "G"
                    Dim Bold As New Bold(New Run(" " & text & " "))
                    With Bold
                        .Foreground = Brushes.White
                        .Background = Brushes.ForestGreen
                        .FontSize = iFontsize
                    End With
                    TB.Inlines.Add(Bold)
                Case "P"
                    Dim Bold As New Bold(New Run(" " & text & " "))
                    With Bold
                        .Foreground = Brushes.White
                        .Background = Brushes.Purple
                        .FontSize = iFontsize
                    End With
                    TB.Inlines.Add(Bold)
                Case "R"
                    Dim Bold As New Bold(New Run(" " & text & " "))
                    With Bold
                        .Foreground = Brushes.White
                        .Background = Brushes.DarkRed
                        .FontSize = iFontsize
                    End With
                    TB.Inlines.Add(Bold)
                Case "B"
                    Dim Bold As New Bold(New Run(" " & text & " "))
                    With Bold
                        .Foreground = Brushes.White
                        .Background = Brushes.Blue
                        .FontSize = iFontsize
                    End With
                    TB.Inlines.Add(Bold)
                Case "X"
                    Dim Bolder As New Run(text)
                    With Bolder
                        .Foreground = ForeColor
                        .Background = BackColor
                        .FontSize = iFontsize
                    End With
                    TB.Inlines.Add(Bolder)
                Case "Y"
                    Dim Bold As New Bold(New Run(text))
                    With Bold
                        .Foreground = Brushes.Gray
                        .Background = BackColor
                        .FontSize = iFontsize
                    End With
                    TB.Inlines.Add(Bold)
                Case "I"
                    Dim Italic As New Run(text)
                    With Italic
                        .Foreground = ForeColor
                        .Background = BackColor
                        .FontStyle = FontStyles.Italic
                        ' Italic runs are one size smaller than the other runs.
                        .FontSize = iFontsize - 1
                    End With
                    TB.Inlines.Add(Italic)
            End Select
        End With

    End Sub

End Module
