Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports System.Windows.Media

Module Engine_Chartbook_Options
    ''' <summary>
    ''' Shared option list for whichever chooser ran last. Each entry is a label followed by one
    ''' digit that is the option number, so "Hold Runner2" shows as "Hold Runner" and selects 2.
    ''' Every chooser clears it before adding, so entries from an earlier choice are not carried
    ''' over.
    ''' </summary>
    Dim mText As New System.Collections.ObjectModel.Collection(Of String)

    Public Sub BuntLead()
        ' glsim@ ThisPBP.Base(1) > 0 And ThisPBP.Base(2) = 0 And ThisPBP.Base(3) = 0
        glGame(glData.RTSGame).Pitch.CBOption = 14 '  Runner 1st No Bunt Failure: Retire the Runner or Runner 2
        ' Bat is used as a 0/1 team index: 1 - Bat is the fielding team and Bat is the batting
        ' team. ShowOption compares OptionTeam with Bat and colours the buttons by it.
        glGame(glData.RTSGame).Pitch.OptionTeam = 1 - glGame(glData.RTSGame).Bat  ' Fielding Team
        AI_Chartbook_Options.AutoBuntLead()
        mText.Clear()
        mText.Add("Retire Batter1")
        mText.Add("Try for Lead Runner2")
        ShowOption()
        ShowBuntUmp(False)
    End Sub

    Public Sub RareBouncer101()
        ' glSim@2x 1,,,,,,, 1st  100: 2,,,,,,x, last
        glGame(glData.RTSGame).Pitch.CBOption = 28 '  Rare Bouncer 101
        glGame(glData.RTSGame).Pitch.OptionTeam = 1 - glGame(glData.RTSGame).Bat  ' Fielding Team
        AI_Chartbook_Options.AutoRareBouncer101()
        mText.Clear()
        mText.Add("Retire Lead Runner1")
        mText.Add("Double Play?2")
        ShowOption()
    End Sub

    Public Sub StealOrHold111()
        ' glSim@3 3,,,,,,, 1st 100: 1,,,,,,,
        glGame(glData.RTSGame).Pitch.CBOption = 30 '  StealOrHold111
        glGame(glData.RTSGame).Pitch.OptionTeam = glGame(glData.RTSGame).Bat  ' Batting Team
        AI_Chartbook_Options.AutoStealorHold111()
        mText.Clear()
        mText.Add("Hold Runners1")
        mText.Add("Triple Steal2")
        ShowOption()
    End Sub

    Public Sub RareTag111()
        '  glsim@3 100: 2,,, 2x,, 2nd
        '			100: 2,,, 2x,, 2nd- if 3 play at 3rd add 3 to play
        glGame(glData.RTSGame).Pitch.CBOption = 32 '  Rare Tag 111
        glGame(glData.RTSGame).Pitch.OptionTeam = 1 - glGame(glData.RTSGame).Bat  ' Fielding Team
        AI_Chartbook_Options.AutoRareTag111()
        mText.Clear()
        mText.Add("Make play at 2nd1")
        mText.Add("Make play at 3rd2")
        mText.Add("Make play at Home3")
        ShowOption()
    End Sub

    Public Sub RPSACOrFoul()
        ' glSim@xF 1,xF, 1st 100: 2,xF
        glGame(glData.RTSGame).Pitch.CBOption = 31 '   Make the Catch
        glGame(glData.RTSGame).Pitch.OptionTeam = 1 - glGame(glData.RTSGame).Bat  ' Fielding Team
        AI_Chartbook_Options.AutoRPSACOrFoul()
        mText.Clear()
        mText.Add("Make the Catch1")
        mText.Add("Let the ball Drop2")
        ShowOption()
    End Sub

    Public Sub BreakForSecond()
        ' glsim@12, LD
        glGame(glData.RTSGame).Pitch.CBOption = 29 '    Break for second
        glGame(glData.RTSGame).Pitch.OptionTeam = 1 - glGame(glData.RTSGame).Bat  ' Fielding Team
        AI_Chartbook_Options.AutoBreakForSecond()
        mText.Clear()
        mText.Add("Allow Steal1")
        mText.Add("Make Play at 2nd2")
        mText.Add("Throw Home3")
        ShowOption()
    End Sub

    Public Sub RPCutOff()
        '  glsim@4 RP
        glGame(glData.RTSGame).Pitch.CBOption = 15 '    Throw Home or COT
        glGame(glData.RTSGame).Pitch.OptionTeam = 1 - glGame(glData.RTSGame).Bat  ' Fielding Team
        AI_Chartbook_Options.AutoRPCutOff()
        mText.Clear()
        mText.Add("Throw Home1")
        mText.Add("Cut off Throw2")
        ShowOption()
    End Sub

    Public Sub RPManagerDoubleSteal()
        '  glsim@4,5,6 H LD..............SCT 1st, no 3rd
        glGame(glData.RTSGame).Pitch.CBOption = 25 '  PR Manager has PR option of Double Steal (27-28)
        glGame(glData.RTSGame).Pitch.OptionTeam = glGame(glData.RTSGame).Bat  ' Batting Team
        AI_Chartbook_Options.AutoRPManagerDoubleSteal()
        mText.Clear()
        mText.Add("Double Steal1")
        mText.Add("Hold Runners2")
        ShowOption()
    End Sub

    Public Sub RPDoubleSteal()
        '  glsim@ runner on 1st only .............ISCSDLTG
        'and has chart and speed > 1
        'plus runner on 1st only ..............SCT chart plus speed > 1
        'and no 3rd baseman number
        glGame(glData.RTSGame).Pitch.CBOption = 26 '  RP has double steal ( 1st -> SCT, no 3rd) option
        glGame(glData.RTSGame).Pitch.OptionTeam = 1 - glGame(glData.RTSGame).Bat  ' Fielding Team
        AI_Chartbook_Options.AutoRPDoubleSteal()
        mText.Clear()
        mText.Add("Throw to Second1")
        mText.Add("Throw to Third2")
        ShowOption()
    End Sub

    Public Sub RPManagerSqueeze()
        ' glsim@= and not striking out & not foul
        glGame(glData.RTSGame).Pitch.CBOption = 23 '     PR Manager has Squeeze option
        glGame(glData.RTSGame).Pitch.OptionTeam = glGame(glData.RTSGame).Bat  ' Batting Team
        AI_Chartbook_Options.AutoRPManagerSqueeze()
        mText.Clear()
        mText.Add("Squeeze Attempt1")
        mText.Add("Hold Runner2")
        ShowRP6Table(False, False)
        ShowOption()
    End Sub

    Public Sub RPManagerSacrifice()
        'Option_PR in Main
        '  glsim@ batter runner with C2 bunt ability and HIT AND RUN
        '  and not squeeze or HR Run situation 
        glGame(glData.RTSGame).Pitch.CBOption = 27 '   Manager has a PR Sacrifice Bunt Option
        glGame(glData.RTSGame).Pitch.OptionTeam = glGame(glData.RTSGame).Bat  ' Batting Team
        AI_Chartbook_Options.AutoRPManagerSacrifice()
        mText.Clear()
        mText.Add("Sacrifice Bunt1")
        mText.Add("No Bunt2")
        ShowRP6Table(False, True)
        ShowOption()
    End Sub

    Public Sub RPManagerStealHome()
        '  glsim@6 
        'and chart @ 5=y but not 4=y
        'and batter runner with C row 1-2 or 5-6
        glGame(glData.RTSGame).Pitch.CBOption = 24 '    PR Manager has Option to Steal home ( C-2,6 & Ahead 3 or less)
        glGame(glData.RTSGame).Pitch.OptionTeam = glGame(glData.RTSGame).Bat  ' Batting Team
        AI_Chartbook_Options.AutoRPManagerStealHome()
        mText.Clear()
        mText.Add("Steal Home1")
        mText.Add("Hold Runner2")
        ShowOption()
    End Sub

    Public Sub TryOnWP()
        ' glsim@wp, Runner on 2nd and +1
        glGame(glData.RTSGame).Pitch.CBOption = 22 '    Runner on 2nd go to Home on WP
        glGame(glData.RTSGame).Pitch.OptionTeam = glGame(glData.RTSGame).Bat  ' Batting Team
        AI_Chartbook_Options.AutoTryOnWP()
        mText.Clear()
        mText.Add("Hold at Third1")
        mText.Add("Try for Home2")
        ShowOption()
    End Sub

    Public Sub FoulOrSF()
        'glsim@9 f
        glGame(glData.RTSGame).Pitch.CBOption = 20 '    Foul or Shallow Fly
        glGame(glData.RTSGame).Pitch.OptionTeam = 1 - glGame(glData.RTSGame).Bat  ' Fielding Team
        AI_Chartbook_Options.AutoFoulOrSF()
        mText.Clear()
        mText.Add("Let Ball Drop1")
        mText.Add("Make Catch2")
        ShowOption()
    End Sub

    Public Sub TagUp()
        '  Runner on 3B can try to score when the Batter hits a Deep Fly Ball DF
        '		Lg@DF/collision roll: 1-11 OR DF: 3-18/19 or DF: 6-21
        'glsim@F Runner on Third before hit & Not Fielded by Bunt
        'AI@DF 3-18, 6-21 
        'Human=HiLite DF3,18 & DF 6-21
        glGame(glData.RTSGame).Pitch.CBOption = 21  '  Runner on 3B can try to score when the Batter hits a Deep Fly Ball DF
        glGame(glData.RTSGame).Pitch.OptionTeam = glGame(glData.RTSGame).Bat  ' Batting Team
        AI_Chartbook_Options.AutoTagUp()
        mText.Clear()
        mText.Add("Try to Score1")
        mText.Add("Hold at Third2")
        ShowOption()
    End Sub

    Public Sub BatterOrHome()
        'glsim@7R
        glGame(glData.RTSGame).Pitch.CBOption = 16 '    Batter or Runner to home
        glGame(glData.RTSGame).Pitch.OptionTeam = 1 - glGame(glData.RTSGame).Bat  ' Fielding Team
        '  Auto - Throw to Home or Do Not Roll Die if need second out by col 4 DP
        AI_Chartbook_Options.AutoBatterOrHome()
        mText.Clear()
        mText.Add("Hold Batter1")
        mText.Add("Throw Home2")
        ShowOption()
    End Sub

    Public Sub RunnerOrBatter78()
        ' glsim@7, 78, 7r, 78r & ThisPBP.Column < 8
        glGame(glData.RTSGame).Pitch.CBOption = 78  ' Batter or Runner 3B
        glGame(glData.RTSGame).Pitch.OptionTeam = 1 - glGame(glData.RTSGame).Bat  ' Fielding Team
        '  Auto - Throw to Home or Do Not Roll Die if need second out by col 4 DP
        AI_Chartbook_Options.AutoRunnerOrBatter78()
        mText.Clear()
        mText.Add("Throw Batter Out1")
        mText.Add("Throw to Third2")
        ShowOption()
    End Sub

    Public Sub HoldOrHome()
        ' glsim@NB or TB
        glGame(glData.RTSGame).Pitch.CBOption = 17 '    Hold or Home option
        glGame(glData.RTSGame).Pitch.OptionTeam = glGame(glData.RTSGame).Bat  ' Batting Team
        AI_Chartbook_Options.AutoHoldOrHome()
        mText.Clear()
        mText.Add("Hold at Third1")
        mText.Add("Try for Home2")
        ShowOption()
    End Sub

    Public Sub BatterDouble()
        ' glSim@0 100: 2,,,,,,, 1st
        glGame(glData.RTSGame).Pitch.CBOption = 11 '   Batter Double
        glGame(glData.RTSGame).Pitch.OptionTeam = glGame(glData.RTSGame).Bat  ' Batting Team
        AI_Chartbook_Options.AutoBatterDouble()
        mText.Clear()
        mText.Add("Hold1")
        mText.Add("Batter to 2nd2")
        ShowOption()
        Display_ReRoll.ShowBatterDoubleTableNew(False)
    End Sub

    Public Sub WPtoThird()
        '  glSim@2 Runner on 1st & Passed_Ball or Wild_Pitch
        glGame(glData.RTSGame).Pitch.CBOption = 19 '    WP to third
        glGame(glData.RTSGame).Pitch.OptionTeam = glGame(glData.RTSGame).Bat  ' Batting Team
        AI_Chartbook_Options.AutoWPtoThird()
        mText.Clear()
        mText.Add("Hold at Second1")
        mText.Add("Try for Third2")
        ShowOption()
    End Sub

    Public Sub ShowBatterDoubleTable(Optional Dice As Integer = 0)
        ' Auto games skip the table.
        If glGame(glData.RTSGame).Auto Then
            Return
        End If
        glSeasonW.stk_ReRolls.Children.Clear()
        ' The table is half the window width.
        Dim Grd As System.Windows.Controls.Grid = Display_ReRoll.SetNewReRollGrid(True, 0, True, CInt(glSeasonW.ActualWidth / 2))
        Dim FS As Single = GetFontSize(12, False)
        ' Seven rows: a header plus one row per die face, each one forty-fifth of the window
        ' height.
        For I = 0 To 6
            Grd.RowDefinitions.Add(New RowDefinition())
            Grd.RowDefinitions(I).Height = New GridLength(glSeasonW.ActualHeight / 45)
        Next
        For I = 0 To 1
            Grd.ColumnDefinitions.Add(New ColumnDefinition())
            Grd.ColumnDefinitions(I).Width = New GridLength(1, GridUnitType.Star)
        Next
        Grd.Margin = New Thickness(4)

        'Top Row
        AddTB(Grd, "STRETCH SINGLE", FS, 0, 0, Colors.Black, "CB\", 1, 2, 0, 0, "", False)
        For I = 1 To 6
            Dim Text1 As String = "", Text2 As String = "", Findlite As String = ""
            Dim FillColor As Color = Colors.Transparent
            Dim TextColor As Color = Colors.Black
            ' With Dice 0 no row is marked. With Dice 1 to 6, every row except the rolled one is
            ' passed "O".
            If Dice > 0 Then
                If I = Dice Then

                Else
                    Findlite = "O"
                End If
            End If
            AddBorder(Grd, I, 0, Colors.Black, FillColor, 1, 1, 1, Findlite)
            AddTB(Grd, Format(I), FS, I, 0, TextColor, "C" & Text2, 1, 1, 0, 0, "", False)
            Select Case I
                Case 1, 2, 3, 4
                    Text1 = "SAFE"
                Case 5
                    Text1 = "SAFE 1"
                    ' Batter speed 3 gives "SAFE 1-3". Speed 1 or less leaves "SAFE 1".
                    If fGetBatterSpeed() > 1 Then
                        Text1 = Text1 & "-" & fGetBatterSpeed()
                    End If
                Case 6
                    Text1 = "SAFE "
                    ' Fielder arm 5 gives "SAFE 6". Arm 3 gives "SAFE 4-6".
                    If fGetFielderArm(glGame(glData.RTSGame).ThisPBP.Fielder(1)) = 5 Then
                        Text1 = Text1 & "6"
                    Else
                        Text1 = Text1 & Format(fGetFielderArm(glGame(glData.RTSGame).ThisPBP.Fielder(1)) + 1) & "-6"
                    End If

            End Select
            AddBorder(Grd, I, 1, Colors.Black, FillColor, 1, 1, 1, Findlite)
            AddTB(Grd, " " & Text1 & " ", FS, I, 1, TextColor, "C" & Text2, 1, 1, 0, 0, "", False)
        Next
    End Sub

    Public Sub HRForce15()
        '  glsim@15 DF
        glGame(glData.RTSGame).Pitch.CBOption = 12
        glGame(glData.RTSGame).Pitch.OptionTeam = 1 - glGame(glData.RTSGame).Bat  ' Fielding Team
        AI_Chartbook_Options.AutoHRForce()
        mText.Clear()
        mText.Add("Retire Batter1")
        mText.Add("Make play at 2nd2")
        ShowOption()
    End Sub

    Public Sub HRForce22()
        '  glsim@16 LD
        glGame(glData.RTSGame).Pitch.CBOption = 13  '  HR Force 22
        glGame(glData.RTSGame).Pitch.OptionTeam = 1 - glGame(glData.RTSGame).Bat  ' Fielding Team
        AI_Chartbook_Options.AutoHRForce()
        mText.Clear()
        mText.Add("Retire Batter1")
        mText.Add("Make play at 2nd2")
        ShowOption()
    End Sub

    Public Sub ScoreFrom2nd()
        ' OptionTeam is set before CBOption here. Both must be in place before ShowOption, which
        ' reads OptionTeam.
        glGame(glData.RTSGame).Pitch.OptionTeam = glGame(glData.RTSGame).Bat ' Batting Team
        'runner on 3B SCT chart plus speed > 1
        glGame(glData.RTSGame).Pitch.CBOption = 10 '    Runner on 2nd Score from
        AI_Chartbook_Options.AutoScoreFrom2nd()
        mText.Clear()
        mText.Add("Hold Runner on 3rd1")
        mText.Add("Send Runner on 3rd2")
        ShowOption()
    End Sub

    Public Sub ThrowHome()
        'glsim@7 Runner on Third Base and 1G-3 = Ball
        glGame(glData.RTSGame).Pitch.CBOption = 18
        glGame(glData.RTSGame).Pitch.OptionTeam = 1 - glGame(glData.RTSGame).Bat  ' Fielding Team
        AI_Chartbook_Options.AutoThrowHome()
        mText.Clear()
        mText.Add("Allow run1")
        mText.Add("Throw home2")
        ShowOption()
    End Sub

    Public Sub TurnSingle()
        glGame(glData.RTSGame).Pitch.CBOption = 2 '  glsim@TB
        glGame(glData.RTSGame).Pitch.OptionTeam = glGame(glData.RTSGame).Bat  ' Batting Team
        AI_Chartbook_Options.AutoTurnSingle()
        mText.Clear()
        mText.Add("Hold at 1st1")
        mText.Add("Try for Second2")
        ShowOption()
    End Sub

    Public Sub ShowNewOption()
        ' In auto games no base markers are drawn.
        If glGame(glData.RTSGame).Auto = True Then
            Return
        End If
        Dim FB As Border
        For I = 0 To mText.Count - 1
            FB = New Border
            With FB

                .Width = glSeasonW.FindName("FS_1").width * 1.5
                .Height = .Width
                .Background = New SolidColorBrush(Colors.Yellow)
                .Background.Opacity = 0.1
                .BorderBrush = Brushes.Yellow
                .BorderThickness = New Thickness(3)
                .CornerRadius = New System.Windows.CornerRadius(14)
                Dim BasePoint As Point
                BasePoint = New Point()
                ' For base entries "B0" to "B3", the trailing digit indexes glAnim.Bases. Any
                ' other entry gets no canvas position.
                Dim B As Integer = Val(Right(mText(I), 1))
                Select Case mText(I)
                    Case "B1", "B2", "B3", "B0"
                        BasePoint = glAnim.Bases(B)
                        ' Shifts the marker by half its size so it is centred on the base.
                        BasePoint.X = BasePoint.X - .Width / 2
                        BasePoint.Y = BasePoint.Y - .Height / 2
                        .SetValue(Canvas.LeftProperty, BasePoint.X)
                        .SetValue(Canvas.TopProperty, BasePoint.Y)
                    Case Else

                End Select


                ' Add to canvas
                Panel.SetZIndex(FB, 10)

                glSeasonW.cnvField.Children.Add(FB)
                ' The tag is the list position plus one, and OnOptionNew_Click takes it directly
                ' as the option number. ShowOption uses the trailing digit instead.
                .Tag = Format(I + 1)
                AddHandler .MouseDown, AddressOf OnOptionNew_Click
            End With
        Next


    End Sub

    Public Sub OnOptionNew_Click(sender As Object, e As MouseButtonEventArgs)
        e.Handled = True
        glGame(glData.RTSGame).Pitch.OptionSelected = Val(CType(sender, FrameworkElement).Tag)
        ClearFieldChildren(False, False)
        FinishOption()
    End Sub

    Public Sub LetBallDrop()
        glGame(glData.RTSGame).Pitch.CBOption = 3
        glGame(glData.RTSGame).Pitch.OptionTeam = 1 - glGame(glData.RTSGame).Bat  ' Fielding Team
        AI_Chartbook_Options.AutoLetBallDrop()
        mText.Clear()
        mText.Add("Let Ball Drop1")
        mText.Add("Complete Catch2")
        ShowOption()
    End Sub

    '  glsim@BB, B*
    Public Sub Col4Roll()
        glGame(glData.RTSGame).Pitch.CBOption = 5
        glGame(glData.RTSGame).Pitch.OptionTeam = glGame(glData.RTSGame).Bat  ' Batting Team
        AI_Chartbook_Options.AutoCol4Roll()
        mText.Clear()
        mText.Add("No Roll1")
        mText.Add("Roll Die2")
        ShowOption()
    End Sub

    Public Sub SetFieldersChoice()
        glGame(glData.RTSGame).Pitch.OptionTeam = 1 - glGame(glData.RTSGame).Bat  ' Fielding Team
        AI_Chartbook_Options.AutoSetFieldersChoice()
        glGame(glData.RTSGame).Pitch.CBOption = 6
        '  glsim@0,NP,DP,TP based on results of the play (choose which out to make)
        mText.Clear()
        ' Only occupied bases are offered, and each keeps its base number, so gaps can appear.
        ' With the bases empty the list is empty, and ShowOption draws no buttons unless the
        ' choice is auto-decided.
        If glGame(glData.RTSGame).ThisPBP.Base(1) > 0 Then
            mText.Add("Throw Out 1st1")
        End If
        If glGame(glData.RTSGame).ThisPBP.Base(2) > 0 Then
            mText.Add("Throw Out 2nd2")
        End If
        If glGame(glData.RTSGame).ThisPBP.Base(3) > 0 Then
            mText.Add("Throw Out 3rd3")
        End If
        ShowOption()
    End Sub

    Public Sub Steal13()
        ' runner on 3B (1H-2Lx outs displayed in cell 2x) and column steal number = 3,
        ' steal home, throw to second
        '		Option_StH in Main
        glGame(glData.RTSGame).Pitch.CBOption = 700 '  Special Steal Option under STL Engine (Display_ROll not used)
        '  Column 3 Steal with Hold Option
        glGame(glData.RTSGame).Pitch.OptionTeam = 1 - glGame(glData.RTSGame).Bat  ' Fielding Team
        ' No AI routine is called here, so the auto pick is set directly; 1 is "Hold Runner on
        ' 3rd".
        glGame(glData.RTSGame).Pitch.AIOption = 1 '  Auto Hold
        mText.Clear()
        mText.Add("Hold Runner on 3rd1")
        mText.Add("Throw Home2")
        mText.Add("Throw to Second3")
        ShowOption()
    End Sub

    '  glsim@' and column steal number = 1 or 2 and speed > 1
    Public Sub Steal12()
        glGame(glData.RTSGame).Pitch.CBOption = 701
        '  Column 1-2 Steal Option
        glGame(glData.RTSGame).Pitch.OptionTeam = 1 - glGame(glData.RTSGame).Bat  ' Fielding Team
        glGame(glData.RTSGame).Pitch.AIOption = 1 '  Auto Hold
        mText.Clear()
        mText.Add("Throw to Third1")
        mText.Add("Throw to Second2")
        ShowOption()
    End Sub

    '  glsim@4X LD/DF
    '  RS: 1st -> NONE  
    '		Option_ScoreSub in Main
    Public Sub ScoreFrom1st()
        glGame(glData.RTSGame).Pitch.CBOption = 8 '    Runner on 1st Score
        glGame(glData.RTSGame).Pitch.OptionTeam = glGame(glData.RTSGame).Bat  ' Batting Team
        AI_Chartbook_Options.AutoScoreFrom1st()
        mText.Clear()
        mText.Add("Hold Runner1")
        mText.Add("Advance Runner2")
        ShowOption()
    End Sub

    Public Sub RunnerOrBatter()
        '  Runner or Batter going to first
        glGame(glData.RTSGame).Pitch.CBOption = 7 '     Batter or Lead Runner to 1st (bunt)
        glGame(glData.RTSGame).Pitch.OptionTeam = 1 - glGame(glData.RTSGame).Bat  ' Fielding Team
        AI_Chartbook_Options.AutoRunnerOrBatter()
        mText.Clear()
        mText.Add("Batter1")
        mText.Add("Lead Runner2")
        ShowOption()
    End Sub

    '  glsim@33, 77, 33r or 77r
    '		Option_DP in Main
    Public Sub RunnerOrBatter77()
        glGame(glData.RTSGame).Pitch.CBOption = 77
        glGame(glData.RTSGame).Pitch.OptionTeam = 1 - glGame(glData.RTSGame).Bat  ' Fielding Team
        ' This shares the AI routine used by RunnerOrBatter, but with a different CBOption and a
        ' second label.
        AI_Chartbook_Options.AutoRunnerOrBatter()
        mText.Clear()
        mText.Add("Batter1")
        mText.Add("Runner on 1st2")
        ShowOption()
    End Sub

    '  glsim@4 DP
    Public Sub Col4DP()
        glGame(glData.RTSGame).Pitch.CBOption = 88 '    Col 4 DP to get 2nd out (must decide with non-Force)
        glGame(glData.RTSGame).Pitch.OptionTeam = 1 - glGame(glData.RTSGame).Bat  ' Fielding Team
        AI_Chartbook_Options.AutoCol4DP()
        mText.Clear()
        mText.Add("No1")
        mText.Add("Yes2")
        ShowOption()
    End Sub

    '  glsim@WP or CS & ThisPBP.Column = 3
    '		Option_WP in Main
    '    (Special Code to revert to normal function)
    Public Sub Col3WPCS()
        glGame(glData.RTSGame).Pitch.CBOption = 1000
        glGame(glData.RTSGame).Pitch.OptionTeam = glGame(glData.RTSGame).Bat  ' Batting Team
        ' 2 selects "Do Not Roll Die".
        glGame(glData.RTSGame).Pitch.AIOption = 2 '  Auto Do Not Roll Die
        mText.Clear()
        mText.Add("Roll Die1")
        mText.Add("Do Not Roll Die2")

        ShowOption()
    End Sub

    Public Sub SetTBCOption()
        glGame(glData.RTSGame).Pitch.CBOption = 1
        glGame(glData.RTSGame).Pitch.OptionTeam = glGame(glData.RTSGame).Bat  ' Batting Team
        '  TB: Runner on 1st -> SAFE on Both 1st and 2nd - Send to 3rd Option
        mText.Clear()
        ' The wording of option 1 depends on which runner TBCRunner names and on the column or the
        ' first base result. Option 2 is always "Hold Runner".
        If glGame(glData.RTSGame).Pitch.TBCRunner = 3 Then
            If glGame(glData.RTSGame).ThisPBP.Column = 7 Then
                mText.Add("2nd to 3rd1")
            Else
                mText.Add("3rd to Home1")
            End If
        Else
            '  TB: Runner on 1st -> SAFE on Both 1st and 2nd - Send to 3rd Option
            If glGame(glData.RTSGame).Pitch.TBCRunner = 1 Then
                If glGame(glData.RTSGame).ThisPBP.BaseResult(1) = 6 Then
                    mText.Add("2nd to 3rd1")
                Else
                    mText.Add("2nd to Home1")
                End If
            Else
                mText.Add("3rd to Home1")
            End If
        End If
        mText.Add("Hold Runner2")
        ShowOption()
    End Sub

    Public Sub SetPitchersChoice()
        glGame(glData.RTSGame).Pitch.CBOption = 4
        glGame(glData.RTSGame).Pitch.OptionTeam = 1 - glGame(glData.RTSGame).Bat  ' Fielding Team
        AI_Chartbook_Options.AutoSetPitchersChoice()
        mText.Clear()
        mText.Add("Throw out Batter1")
        ' The batter is always option 1, so each base runner is numbered one higher than its base;
        ' the runner on 3rd is option 4.
        If glGame(glData.RTSGame).ThisPBP.Base(1) > 0 Then
            mText.Add("Throw Out 1st2")
        End If
        If glGame(glData.RTSGame).ThisPBP.Base(2) > 0 Then
            mText.Add("Throw Out 2nd3")
        End If
        If glGame(glData.RTSGame).ThisPBP.Base(3) > 0 Then
            mText.Add("Throw Out 3rd4")
        End If
        ShowOption()
    End Sub

    Public Sub ShowOption()
        'Calling Option_... Subs
        If glInternet.Connected Then
            If glGame(glData.RTSGame).Pitch.OptionTeam = glGame(glData.RTSGame).Bat And AmIFieldingTeam() Then
                Exit Sub
            End If

            If glGame(glData.RTSGame).Pitch.OptionTeam = 1 - glGame(glData.RTSGame).Bat And AmIBattingTeam() Then
                Exit Sub
            End If
        End If

        Dim xCtl As System.Windows.Controls.Border
        ' Positions 1 to 4 are reset because no chooser here lists more than four entries; four
        ' occurs in SetPitchersChoice with the bases loaded. Positions past mText.Count stay 0.
        For I = 1 To 4
            glData.OptionNumbers(I) = 0
        Next
        ' When the deciding team is on auto, Pitch.AIOption is taken as the pick at once. So every
        ' caller must set AIOption, directly or through its AI_Chartbook_Options call, before it
        ' calls ShowOption.
        If glGame(glData.RTSGame).AutoOptions.AutoDecide(glGame(glData.RTSGame).Pitch.OptionTeam) = True Then
            glGame(glData.RTSGame).Pitch.OptionSelected = glGame(glData.RTSGame).Pitch.AIOption
            FinishOption()
        Else
            For A = 0 To mText.Count - 1
                xCtl = New Border
                ' A failure while building the tooltip is swallowed, so the button is still drawn.
                Try
                    If glUserOptions.ToolTips = True Then
                        xCtl.ToolTip = GetToolTip("Click", "Select Option", "Keyboard", "Enter Option Number")
                    End If
                Catch

                End Try
                xCtl.Height = glSeasonW.ActualHeight / 40
                xCtl.Width = glSeasonW.ActualWidth / 8
                xCtl.Background = New SolidColorBrush(GetTeamColor(glGame(glData.RTSGame).Pitch.OptionTeam, 2))
                xCtl.BorderBrush = New SolidColorBrush(GetTeamColor(glGame(glData.RTSGame).Pitch.OptionTeam, 1))
                xCtl.BorderThickness = New System.Windows.Thickness(2)
                ' The tag holds the option number, not the row position. OnOption_Click reads its
                ' last character, and ClearOptions finds these borders by the "Option_" prefix.
                xCtl.Tag = "Option_" & Right(mText(A), 1)
                ' OptionNumbers maps the shown row to the real option number, and the two can
                ' differ. In SetFieldersChoice with runners on 2nd and 3rd only, row "1." selects
                ' 2 and row "2." selects 3.
                glData.OptionNumbers(A + 1) = Val(Right(mText(A), 1))
                xCtl.Margin = New System.Windows.Thickness(5, 0, 0, 0)
                ' Buttons stack upward above the dice grid, with the first entry highest. With
                ' three entries of height h, entry 0 sits 3.3h plus 1.1 times the dice grid height
                ' above the canvas bottom, and entry 2 sits 1.1h above that grid allowance.
                xCtl.SetValue(Canvas.TopProperty, glSeasonW.cnvField.ActualHeight - xCtl.Height * (mText.Count - A) * 1.1 - glSeasonW.grd_dice.Height * 1.1)
                AddHandler xCtl.MouseDown, AddressOf OnOption_Click
                Dim mTB As New TextBlock
                With mTB
                    .FontSize = GetFontSize(12, False)
                    .TextAlignment = Windows.TextAlignment.Left
                    .Margin = New Thickness(5, 0, 0, 0)
                    .FontWeight = FontWeights.Bold
                    .Foreground = Brushes.White
                    ' The number shown is the row position plus one, and the trailing digit is cut
                    ' from the label.
                    .Text = Format(A + 1) & ". " & Left(mText(A), Len(mText(A)) - 1)

                End With
                xCtl.Child = mTB
                glSeasonW.cnvField.Children.Add(xCtl)
            Next
            ' Records how many options are on screen. OnOption_Click sets it back to 0.
            glData.OptionShowing = mText.Count
        End If
    End Sub

    Public Sub OnOption_Click(sender As Object, e As MouseButtonEventArgs)
        e.Handled = True
        glData.OptionShowing = 0
        Dim A = CType(sender, FrameworkElement).Tag
        ' A tag of "Option_3" gives 3. The buttons are removed before FinishOption runs.
        glGame(glData.RTSGame).Pitch.OptionSelected = Val(Right(A, 1))
        ClearOptions()
        FinishOption()
    End Sub

    Public Sub ClearOptions()
        With glSeasonW.cnvField
            Dim mFinded As Boolean
            ' The scan restarts after each removal because removing a child shifts the indexes of
            ' the rest. The loop ends only when a full pass finds no Border tagged "Option_".
            Do
                mFinded = False  ' Reset variable
                For Child = 0 To .Children.Count - 1
                    ' This compares exact type names, so subclasses of Border are never removed
                    ' here.
                    If .Children(Child).GetType.FullName = GetType(System.Windows.Controls.Border).FullName Then
                        Dim Find = CType(.Children(Child), System.Windows.Controls.Border)
                        If Left(Find.Tag, 7) = "Option_" Then
                            .Children.Remove(.Children(Child))
                            mFinded = True
                            Exit For
                        End If
                    End If
                Next   ' Repeat search, because we changed the collection.
            Loop While mFinded = True

        End With
    End Sub

End Module
