' Diagnostic routines that write trace lines about the game selected by glData.RTSGame.
' TestOutput45Loogy either builds a comma-separated matchup line or numbers a "CHANGE MADE" note,
' then passes the result to OutputToProfileCheck, but only when the pitching team's profile is in
' use. OutPutDortatec and OutPutJoe append text to StartupCheck.txt through WriteTestDortatec,
' which opens and closes the file on every call. The module-level counters mCount and mCountStrip
' persist between calls. The second module's fGetInternetDie reads one digit per call from the
' game's FielderDieS string, using the game's DiceCount as a cycling cursor.
Option Strict On

Imports System.IO

Module Test_Output
    ''' <summary>
    ''' Sequence number for "CHANGE MADE" notes written with bStrip False. Nothing here resets it,
    ''' so numbering continues for as long as the module lives.
    ''' </summary>
    Dim mCount As Integer
    ''' <summary>
    ''' Separate sequence used in place of mCount when bStrip is True, so the two kinds of note are
    ''' numbered independently of each other.
    ''' </summary>
    Dim mCountStrip As Integer

    Public Sub OutputUO(Text As String)
        '/1/
        Dim sOut As String

    End Sub

    Public Sub TestOutputBFBoost()

        '/1/
        Dim sOut As String

        '/2/
        Dim iT As Integer
        Dim iB As Integer
        Dim iP As Integer
        '/3/
        Dim SR As String

        '/4/
        Dim bLHB As Boolean
    End Sub

    Public Sub OutputRPH()
        '/1/
        Dim sOut As String

        '/2/
        Dim iT As Integer
        Dim iB As Integer
        Dim iP As Integer
        '/3/
        Dim SR As String
        '/4/
        Dim bLHB As Boolean

    End Sub

    Public Sub OutputEffective3()
        '/1/
        Dim sOut As String
        '/4/
        Dim bPH As Boolean


    End Sub

    Public Sub TestOutputInfield(Text As String)
        '/1/
        Dim st As String
        '/2/
        Dim bInfielder As Boolean
    End Sub

    Public Sub OutPutTestHR(Text As String)
        '/1/
        Dim sOut As String

    End Sub
    Public Sub OutPutTestHRY(Text As String)
        '/1/
        Dim sOut As String


    End Sub

    Public Sub TestOutput45Defense(ByVal iIn As Integer, ByVal iOut As Integer, ByVal iPos As Integer, Optional ByVal bRep As Boolean = False, Optional ByVal iAround As Integer = 0)
        '/1/
        Dim iT As Integer
        Dim sOut As String
        '/2/
        Dim iB As Integer
        '/3/
        Dim bInfielder As Boolean
        Dim bCatcher As Boolean
        Dim sIn As String
        Dim sOutName As String
        Dim iP As Integer
        Dim bPitcher As Boolean
        Dim sRep As String
        Dim pIn As c_BattersG
        Dim bInOK As Boolean
        Dim bOutOK As Boolean
        Dim pOut As c_BattersG
        '/4/
        Dim bOver As Boolean
        Dim bNot As Boolean
        Dim bAround As Boolean


    End Sub

    Public Sub TestOutput45Loogy(ByVal Text1 As String, ByVal Sit As Boolean, ByVal bStrip As Boolean, ByVal bStarter As Boolean)
        ' Sit True for Situational Pitcher , false for interference borrow
        '/1/
        Dim iT As Integer
        Dim sOutput As String
        '/2/
        Dim iBatter As Integer
        Dim iPitcher As Integer
        Dim iL As Integer

        ' The two team slots are 0 and 1, so 1 - Bat selects the side that is not batting, which
        ' is the pitching team. For example, Bat = 0 gives iT = 1.
        iT = 1 - glGame(glData.RTSGame).Bat

        ' This early exit comes before the counters are touched, so notes for a team without
        ' UseProfile are neither numbered nor written.
        If glTeamsDB(glGA(glData.RTSGame).Team(iT).id).Profile.UseProfile = False Then
            Exit Sub
        End If

        ' The sign of fGetLead is flipped here, and iL then drives sLead below. For example,
        ' fGetLead = 2 gives iL = -2, which prints "Trail by 2".
        iL = -fGetLead

        ' Only the exact text "CHANGE MADE" gets a prefix. The counter is incremented before it is
        ' formatted, so the first note reads "1. CHANGE MADE", and the third non-strip note reads
        ' "3. CHANGE MADE".
        If Text1 = "CHANGE MADE" Then
            Dim sCount As String
            If bStrip Then
                mCountStrip = mCountStrip + 1
                sCount = Format(mCountStrip)
                Text1 = sCount + ". " + Text1
            Else
                mCount = mCount + 1
                sCount = Format(mCount)
                Text1 = sCount + ". " + Text1
            End If
        End If
        If Sit Then
            '/3/
            Dim sLead As String = ""
            '/5/
            Dim Skill As Single

            ' PitcherUp is a slot index into the team's pitching stats. The next line turns that
            ' slot into the pitcher id that fGetwOBA expects.
            iPitcher = glGame(glData.RTSGame).Team(iT).PitcherUp
            iPitcher = glGA(glData.RTSGame).Team(iT).PitchStats(iPitcher).id

            sOutput = "Pitching Team: " + glTeamsDB(glGA(glData.RTSGame).Team(iT).id).Name + ",Pitcher: " + fGetPitcherName(iT)
            ' Hand code 1 appends (R) and 2 appends (L). Any other value adds no hand marker.
            Select Case fGetPitcherHand_New(0)
                Case 1
                    sOutput = sOutput + " (R)"
                Case 2
                    sOutput = sOutput + " (L)"
            End Select
            ' Pitching slot 1 is labelled STARTER. A later slot gets no label.
            If glGame(glData.RTSGame).Team(iT).PitcherUp = 1 Then
                sOutput += " STARTER"
            End If


            Skill = AI_SubPitcher.fGetwOBA(iPitcher, -1)

            ' The pitcher's value is divided by 1000 before formatting. For example, 320 becomes
            ' 0.32, and the "#.000" pattern drops the leading zero, giving ".320".
            sOutput = sOutput + " wOBA=" + Format((Skill / 1000), "#.000")

            '/2/

            sOutput = sOutput + ", Batter " + fGetBatter(1 - iT).sName

            '/4/
            Select Case fGetBatterHand()
                ' The batter hand codes follow the same pattern as the pitcher's, with an extra
                ' code 3 for (B). An unknown code adds nothing.
                Case 1
                    sOutput = sOutput + " (R)"
                Case 2
                    sOutput = sOutput + " (L)"
                Case 3
                    sOutput = sOutput + " (B)"
            End Select

            '/3/
            iBatter = glGame(glData.RTSGame).Team(1 - iT).Lineup(glGame(glData.RTSGame).Team(1 - iT).BatterUp)
            iBatter = glGA(glData.RTSGame).Team(1 - iT).BatStats(iBatter).id


            '/5/

            Skill = AI_wOBA.fGetwOBA_B(1 - iT, iBatter, False, False, fGetBatterHand)


            ' The sign of iL picks the text. A negative margin is negated again so that "Trail by"
            ' always shows a positive number.
            Select Case iL
                Case Is > 0
                    sLead = "Lead by " + Format(iL)
                Case Is = 0
                    sLead = "Tie Game"
                Case Is < 0
                    sLead = "Trail by " + Format(-iL)
            End Select

            sOutput = sOutput + " wOBA=" + Format(Skill, "#.000")
            ' The line ends with three more comma-separated fields: the inning text from fGetTH
            ' applied to inn_2020, the lead text, and the base string.
            sOutput = sOutput + "," + fGetTH(glGA(glData.RTSGame).inn_2020) + "," + sLead + "," + Format(GetBaseString)


            ' In the matchup branch, the numbered Text1 is built but not written. Only sOutput
            ' goes out.
            OutputToProfileCheck(sOutput)
        Else : OutputToProfileCheck(Text1)
        End If

    End Sub

    Public Sub TestOutputPitcherBats(bCloser As Boolean, bBunt As Boolean)
        '/1/
        Dim sOut As String
        '/2/
        Dim iT As Integer
        '/4/
        Dim bPH As Boolean
        Dim bDH As Boolean
        Dim bCpPH As Boolean

    End Sub

    Public Sub testImbalance()
        '/1/
        Dim Out As String
        '/4/
        Dim bReg As Boolean

    End Sub

    Public Sub OutputPB(ByVal iLoop As Integer)


    End Sub

    Public Sub TestOutPutAIBunt()

        '/4/
        Dim bAIBunt As Boolean '  glGame(RTSGame).AIBunt
        Dim bBuntFlag As Boolean '  glGame(RTSGame).BuntFlag
        '/2/
        Dim iT As Integer
        Dim iB As Integer
        '/1/
        Dim sOut As String
        Dim sPitcher As String
        Dim sBatter As String
        Dim iCount As Integer
        '/3/
        Dim bIntentional As Boolean

    End Sub
    Public Sub TestOutputBoxIssue(ByVal Text As String)


    End Sub

    Public Sub TestOutputPitchingOnB1()
        '/1/
        Dim sOutput As String
        Dim sPitcher As String
        Dim sBatter As String
        '/4/
        Dim bRightHander As Boolean
        '/2/
        Dim iT As Integer
        Dim iP As Integer
        Dim iB As Integer
        '/5/
        Dim lInning As Integer
        '/6/
        Dim bOpposite As Boolean

    End Sub

    Public Sub TestOutputPitchingOnB(ByVal Text1 As String)
        '/1/
        Dim sOutput As String
        Dim sPitcher As String
        Dim sBatter As String
        '/4/
        Dim bRightHander As Boolean
        '/2/
        Dim iT As Integer
        Dim iP As Integer
        Dim iB As Integer
        '/5/
        Dim lInning As Integer
        '/6/
        Dim bOpposite As Boolean


    End Sub


    Public Sub TestOutputRegSub(ByVal Text As String)
        '/1/
        Dim text1 As String
        '/4/
        Dim bRecheck As Boolean
        Dim bHand As Boolean

    End Sub
    Public Sub TestPelranix(ByVal Text As String)
        '/1/
        Dim text1 As String

    End Sub

    Public Sub OutPutDortatec(ByVal Text As String)

        Dim text1 As String
        ' The file name is joined straight onto glUserPath with no separator added, so glUserPath
        ' has to end in one for the file to land inside that folder.
        text1 = glUserPath + "StartupCheck.txt"

        ' Unlike OutPutJoe, this sub has no glData.Joe check, so the text is appended whenever it
        ' is called.
        WriteTestDortatec(text1, Text)

    End Sub

    ''' <summary>
    ''' Start-up trace checkpoint (InitialLoad): appends Text to StartupCheck.txt while glData.Joe
    ''' is set.
    ''' </summary>
    Public Sub OutPutJoe(ByVal Text As String)

        If glData.Joe = False Then Exit Sub
        WriteTestDortatec(glUserPath + "StartupCheck.txt", Text)

    End Sub

    Public Sub OutputTalterio(ByVal Text As String)
        Dim text1 As String
        ' Reg_Check.txt goes through WriteTest, not WriteTestDortatec, so it follows whatever
        ' WriteTest does rather than the append logic below.
        text1 = glUserPath + "Reg_Check.txt"
        WriteTest(text1, Text)


    End Sub

    Public Sub TestDordevan(ByVal Text As String)

    End Sub

    Public Sub Elsavex(Text As String)

    End Sub

    Sub TestOutputBunt()
        '/1/
        Dim Sub1 As String
        Dim txt As String

        '/4/
        Dim bVLeft As Boolean


    End Sub

    Sub ExportRuns()

        '/1/
        Dim sLine As String
        Dim iT As Integer
        Dim iD As Integer

        '/4/
        Dim bA As Boolean

        Dim text1 As String


    End Sub

    Public Sub TestOutputCloser(ByVal Pitch As c_PitchersDB)
        '/1/
        Dim sOut As String
        Dim sB As String
        '/4/
        Dim bRecheck As Boolean
    End Sub

    Public Sub TestOutputLockPitcher(ByVal Reason As String)
        '/1/
        Dim sOutput As String
        '/2/
        Dim iT As Integer
        Dim iP As Integer
        Dim iB As Integer
        '/4/
        Dim bImmune As Boolean

        Dim sBNA As String

    End Sub

    Public Sub TestOutputBFDanger(ByVal Reason As String)
        '/1/
        Dim text1 As String
        '/2/
        Dim iT As Integer
        Dim iP As Integer
        Dim iL As Integer
        Dim sLine As String
        '/4/
        Dim bOK As Boolean


    End Sub

    Public Sub Test_Output_RelieveB(ByVal iT As Integer, ByVal iP As Integer)
        '/1/
        Dim Text1 As String
        Dim Text2 As String
        '/4/
        Dim bGoing As Boolean
        Dim bEmergency As Boolean
        Dim bHere As Boolean
        Dim bEmerOK As Boolean
        Dim bEm As Boolean
        Dim bOK As Boolean

        '/2/
        Dim iPitcher As Integer
        Dim iB As Integer
        '/5/
        Dim pGame As c_PitchersG


    End Sub
    Public Sub OutPutTestComm(ByVal Text As String)
        Dim OutScreen As String
        Dim TXT As Boolean


    End Sub
    Public Sub Test_Output_NoEmergency(ByVal iT As Integer)
        '/1/
        Dim Text1 As String
        Dim Text2 As String
        '/4/
        Dim bGoing As Boolean
        Dim bEmergency As Boolean
        Dim bHere As Boolean
        Dim bEmerOK As Boolean
        Dim bEm As Boolean
        Dim bOK As Boolean
        '/2/
        Dim iP As Integer
        Dim iB As Integer
        '/5/
        Dim pGame As c_PitchersG


    End Sub

    Public Sub Test_Output_Starter9()
        '/1/
        Dim iT As Integer
        Dim sOut As String
        Dim sPitcher As String
        '/2/
        Dim iStarter As Integer
        Dim iBatter9 As Integer
        '/4/
        Dim bPitcher As Boolean
        Dim bStarter As Boolean

    End Sub
    Public Sub Test_Output_Starter9PH()
        '/1/
        Dim iT As Integer
        Dim sOut As String
        Dim sPitcher As String
        '/2/
        Dim iStarter As Integer
        Dim iBatter9 As Integer
        '/4/
        Dim bPitcher As Boolean
        Dim bStarter As Boolean


    End Sub

    Public Sub TestOutputError()


        '/1/
        Dim text1 As String
        Dim sLine As String

        '/4/
        Dim bPitcher As Boolean
        Dim bError As Boolean
        Dim bDefense As Boolean

    End Sub

    Public Sub TestOutputIBB(ByVal iWhich As Integer)

        Return

        '/1/
        Dim sOut As String
        Dim sPitcher As String
        '/2/
        Dim iT As Integer
        Dim iP As Integer
        Dim iB As Integer
        '/3/
        Dim BIQ As Single
        Dim PIQ As Single

        '/4/
        Dim bIntentional As Boolean

        Dim bSimIB As Boolean
        Dim bEndIB As Boolean
        '/5/
        Dim iCount As Integer


    End Sub
    Public Sub TestOutputBFBoostERA()

        '/1/
        Dim sOut As String

        '/2/
        Dim iT As Integer
        Dim iB As Integer
        Dim iP As Integer
        '/3/
        Dim SR As String

        '/4/
        Dim bLHB As Boolean

    End Sub

    Public Sub Test_Output_Setup8()
        '/1/
        Dim sOut As String
        '/2/
        Dim iT As Integer
        Dim iWhich As Integer
        Dim iP As Integer
        '/3/
        Dim sPitcher As String
        Dim Skill As Single
        '/4/
        Dim bReg As Boolean
        Dim bClo As Boolean


    End Sub

    Public Sub Test_Output_Setup(ByVal Text As String)
        '/1/
        Dim text1 As String
        '/4/
        Dim bRecheck As Boolean

    End Sub

    Public Sub TestOutputEHFail()

        '/1/
        Dim sLine As String

        '/2/
        Dim iT As Integer
        Dim iP As Integer
        Dim iL As Integer
        Dim text1 As String
        '/4/
        Dim bOK As Boolean


    End Sub
    Public Sub ExportCG()

        ' The flag is tested before any declarations, so nothing else in the sub runs unless
        ' glData.Test is set.
        If glData.Test = False Then
            Exit Sub
        End If

        '/1/
        Dim sTeam As String
        '/2/
        Dim iT As Integer
        Dim iP As Integer
        Dim iPitchunt As Integer
        '/3/
        Dim Pitch As c_PitchersDB
        Dim sSpells As String
        '/4/
        Dim bAbove As Boolean
        Dim bA As Boolean
        Dim bOK As Boolean
        Dim bStarter As Boolean
        Dim bReliever As Boolean
        Dim bCloser As Boolean

    End Sub

    Public Sub TestOutputEHPass()
        '/1/
        Dim sLine As String
        '/2/
        Dim iT As Integer
        Dim iP As Integer
        Dim iL As Integer
        Dim text1 As String
        '/4/
        Dim bOK As Boolean

    End Sub

    Public Sub OutPutAnalysis()



    End Sub
    Public Sub TestOutputEHReplace(ByVal Reason As String)
        '/1/
        Dim sLine As String

        '/2/
        Dim iT As Integer
        Dim iP As Integer
        Dim iL As Integer
        Dim text1 As String
        '/4/
        Dim bOK As Boolean

    End Sub

    Public Sub TestOutputEHB()
        '/1/
        Dim sLine As String
        '/2/
        Dim iT As Integer
        Dim iP As Integer
        Dim iL As Integer
        Dim text1 As String
        '/4/
        Dim bOK As Boolean

    End Sub

    Public Sub TestFreeze(ByVal Text As String)


    End Sub

    Public Sub TestNewFreeze(ByVal iW As Integer, Optional ByVal Needed As Integer = -99)


    End Sub


    ''' <summary>
    ''' The file is opened in append mode, which creates it if it is missing. FileShare.None makes
    ''' the open fail while another handle holds the file, and in that case the text is silently
    ''' dropped.
    ''' </summary>
    Public Sub WriteTestDortatec(ByVal File As String, ByVal text As String)

        Dim fsout As FileStream = Nothing
        Dim sw As StreamWriter = Nothing

        Try
            fsout = New FileStream(File, FileMode.Append, FileAccess.Write, FileShare.None)
            sw = New StreamWriter(fsout)
        Catch ex As Exception
            ' Exit Sub inside Catch still runs the Finally block. If the FileStream opened but the
            ' StreamWriter failed, fsout is closed there, and because sw is Nothing, nothing is
            ' written.
            Exit Sub
        Finally
            If sw IsNot Nothing Then
                ' The write sits in Finally and runs only when both objects were created. Closing
                ' sw also closes fsout, and the second Close call on fsout below is harmless on a
                ' closed FileStream.
                sw.WriteLine(text)
                sw.Close()
            End If
            If fsout IsNot Nothing Then
                fsout.Close()
            End If
        End Try

    End Sub

    Public Sub WriteTest(ByVal File As String, ByVal text As String)
        '/1/
        Dim Sw As StreamWriter

        '/2/
        Dim fs As FileStream

        '/4/
        Dim ex As Exception

    End Sub

    Function FGetGameText() As String

        ' The text is built as team slot 0 "@" team slot 1, followed by the schedule's month and
        ' day, with the names trimmed. For example, month 7 and day 4 end the string with "- 7/4".
        FGetGameText = Trim(glTeamsDB(glGA(glData.RTSGame).Team(0).id).Name) + " @ " + Trim(glTeamsDB(glGA(glData.RTSGame).Team(1).id).Name) + " - " + Format(glScheduleDB(glGA(glData.RTSGame).id).Month) + "/" + Format(glScheduleDB(glGA(glData.RTSGame).id).Day)

    End Function
End Module

Module Test_SubsToDo
    Public Sub SetGameOver()

    End Sub

    Function fGetInternetDie() As Integer
        ' The counter is advanced before it is read, so a DiceCount of 0 reads position 1. When it
        ' reaches 16 it wraps to 1, so only positions 1 to 15 of FielderDieS are used. For
        ' example, 15 advances to 16, wraps to 1, and reads the first character.
        glGame(glData.RTSGame).DiceCount = glGame(glData.RTSGame).DiceCount + 1
        If glGame(glData.RTSGame).DiceCount = 16 Then
            glGame(glData.RTSGame).DiceCount = 1
        End If

        ' Mid is 1-based and returns "" past the end of the string. Val of "" or of a non-digit
        ' character is 0, so such positions yield a die value of 0.
        fGetInternetDie = CInt(Val(Mid(glGame(glData.RTSGame).FielderDieS, glGame(glData.RTSGame).DiceCount, 1)))

    End Function
End Module
