' Chooses a relief pitcher for the fielding team and posts the substitution. Each entry point
' (AISubPitcher_V2_TJ, GetBestV45Loogy, FindEmergencyPitcher, GetSetup8, fFindProfileCloserV4)
' resets module state and classifies or fixes the situation. It then fills five parallel candidate
' arrays, either from the team's profile lists, which keep list order, or from roster-wide passes
' with loosening rating thresholds, which are sorted by estimated wOBA. A picker such as
' FindRandom, FindSetupNP, FindProfileSetup or FindNonSetup sets mPitcherIN from those arrays, and
' fMakeSub_JT encodes the change into the team's substitution strings. Everything shares
' module-level fields, so mPT, mProfile, mSituation and the cleared arrays must be set before any
' candidate routine runs; profile teams also get a trace of each list and candidate through
' OutputToProfileCheck.
Option Strict Off
Option Explicit On

Module AI_SubPitcher
	
	' Called from Make_Subs.setpitchingchanges
	' Called from Make_SubsB.setbatpitchingchanges
	' Called from BaseRunning.AIBaseRunningNormal - Emergency pitcher B Hitter
	' Called from OT.SelectPitcher
	
    Private mFound As Integer
    ''' <summary>
    ''' mFoundID, mFoundIP, mFoundGA, mFoundJPct and mFoundwOBA are parallel arrays used from index
    ''' 1 to mFound; ClearFoundJ leaves index 0 unused. Every add routine grows all five together
    ''' with ReDim Preserve, and SortPitchers swaps all five, so a new array must be handled in both
    ''' places to stay aligned.
    ''' </summary>
    Private mFoundID() As Integer
    Private mFoundIP() As Integer
    Private mFoundGA() As Integer
    Private mFoundJPct() As Single
    Private mFoundwOBA() As Integer
    ''' <summary>
    ''' Set by GetSituation, or directly by GetSetup8 and fFindProfileCloserV4, and never reset
    ''' between calls. Routines that skip GetSituation (GetBestV45Loogy, the non-profile path of
    ''' GetSetup8) read whatever value the previous decision left, and both SortPitchers and the Add
    ''' routines change behaviour on it.
    ''' </summary>
    Private mSituation As Integer  'My pitching situation number
    ''' <summary>
    ''' Run difference from fGetLead, filled by the entry points before GetSituation. GetSituation
    ''' uses its absolute value for the mopup and long/middle thresholds, and FindNonSetup uses it
    ''' to choose the top or the bottom of the list.
    ''' </summary>
    Private mLead As Integer
    Private mProfile As Boolean
    ''' <summary>
    ''' Index of the fielding team, computed as 1 - Bat at every entry point; most roster lookups in
    ''' this module go through it, so it must be set before any Add, Find or Set routine runs.
    ''' </summary>
    Private mPT As Integer
    ''' <summary>
    ''' GetSituation sets it when the absolute lead exceeds 2 from inning NoInns-3 onward and forces
    ''' it False for profile teams; when True, the setup routines choose by a hand-aware random draw
    ''' instead of FindSetupNP.
    ''' </summary>
    Private mUsage As Boolean 'Decides I should continually save relievers for later
    ''' <summary>
    ''' Roster index of the chosen reliever, with 0 meaning none; each picker writes it, and callers
    ''' test it for &gt; 0 before calling fMakeSub_JT.
    ''' </summary>
    Private mPitcherIN As Integer
    ''' <summary>
    ''' Trace text built by GetSetupHand and extended by FindSetupNP; AISubPitcher_V2_TJ passes it
    ''' to Test_Output when it is not empty.
    ''' </summary>
    Private mSetup As String
    ''' <summary>
    ''' 0 means no hand preference; 1 and 2 are the values GetSetupHand labels right and left, and
    ''' switch pitchers count as matching whichever hand is wanted.
    ''' </summary>
    Private mSetupHand As Integer 'Hand of pitchers left, right, or both for platooning
	
	''' <summary>
	''' Situation codes stored in mSituation and copied to Pitcher_Role. FindProfilePitchers maps
	''' the first four codes onto profile lists shifted by one: cMopUp reads LongR, cLong reads
	''' MiddleR, cMiddle reads Setup and cSetup reads MopUp. cSetup8, cSetup9 and cSetup10 read
	''' their like-named lists, and cPull reads Closer.
	''' </summary>
	Private Const cMopUp As Integer = 1
	Private Const cLong As Integer = 2
	Private Const cMiddle As Integer = 3
	Private Const cSetup As Integer = 4
	Private Const cSetup8 As Integer = 8
	Private Const cSetup9 As Integer = 9
	Private Const cSetup10 As Integer = 10
	Private Const cPull As Integer = 11
	Private Const cCloser As Integer = 12
    ''' <summary>
    ''' Required throwing hand for the current search, 0 for none. Only GetBestV45Loogy sets it
    ''' non-zero; AISubPitcher_V2_TJ and fFindProfileCloserV4 clear it, while FindEmergencyPitcher
    ''' and GetSetup8 keep the previous value.
    ''' </summary>
    Private mForceHand As Integer = 0
	''' <summary>
	''' Tries a reliever of the forced hand iHand against the current batter. Profile teams draw
	''' from their loogy list and others from the setup search. The pick must pass a
	''' bullpen-capacity check and one or two wOBA checks before the substitution is made, and True
	''' is returned only when fMakeSub_JT succeeds.
	''' </summary>
	Public Function GetBestV45Loogy(ByVal iHand As Integer, ByVal bStrip As Boolean, ByVal iNeedP As Integer, ByVal bCritical As Boolean) As Boolean
        mForceHand = iHand
        mPT = 1 - glGame(glData.RTSGame).Bat
        mPitcherIN = 0
        mFound = 0
        mProfile = glTeamsDB(glGA(glData.RTSGame).Team(mPT).id).Profile.UseProfile
        mUsage = False
        ' LoogyText in the AI_Loogy module is resized to 0..cSetup10 on each call; the profile
        ' branch later writes out every non-empty entry.
        ReDim Global.PC_Replay_Baseball.AI_Loogy.LoogyText(cSetup10)
        ClearFoundJ()

        glData.ProfileHold = True
        If mProfile = True Then
            AI_Loogy()
        Else
            AI_Setup()
        End If

        Dim bBS As Boolean = False 'if true way ahead as we have the top of the order coming up
        glData.ProfileHold = False
        If glGame(glData.RTSGame).Team(mPT).PitcherUp = 1 Then bBS = True
        Dim iFW As Integer = 0
        If mFound > 0 Then
            Dim i As Integer
            ' Finds the candidate slot of the chosen pitcher so his wOBA can be compared below;
            ' iFW stays 0 when mPitcherIN is not among the found IDs, which happens when no pick
            ' was made.
            For i = 1 To mFound
                If mFoundID(i) = mPitcherIN Then iFW = i
            Next i
            ' Bullpen capacity is reduced by the chosen pitcher's relief value plus his fGetBFAdd
            ' adjustment, halved when the team plays again today, then compared with the projected
            ' need. Example: capacity 20 and a pick worth 4 give 16, or 8 with a second game
            ' today; in the sixth of nine innings the need is 12, so the pick is cancelled.
            Dim iInn As Integer = AI_V4_Pitcher_Stuff.fBPPitcherInn(mPT, True)
            If mPitcherIN > 0 Then
                Dim iBF As Integer = 0
                With glGame(glData.RTSGame).glTeam(mPT).PitchRoster(mPitcherIN)
                    iBF = .Relief + Engine_Subs.fGetBFAdd(mPitcherIN, mPT)
                End With
                Dim sOut As String = "Bullpen Inn: " & Format(iInn, "") & ", Selected P: " & Format(iBF, "")
                iInn -= iBF
                If glGame(glData.RTSGame).Team(mPT).NextGameToday = True Then iInn /= 2 'Is bullpend going to play again today?

                ' This is the projected bullpen need, at 4 per remaining inning and counted from
                ' NoInns. At inn_2020 = 6 of 9 it is (9 - 6) * 4 = 12. At or past NoInns it is
                ' 4, or 8 when the score is tied.
                Dim [iN] As Integer = 1 * 4
                If glGA(glData.RTSGame).inn_2020 < glGA(glData.RTSGame).NoInns Then
                    [iN] = (glGA(glData.RTSGame).NoInns - glGA(glData.RTSGame).inn_2020) * 4
                Else
                    If glGA(glData.RTSGame).Team(0).Score = glGA(glData.RTSGame).Team(1).Score Then
                        [iN] = 2 * 4
                    End If
                End If

                sOut &= ", Projected Left: " & Format([iN], "")

                ' A pick that would leave less bullpen capacity than the projected need is
                ' dropped, and each later test requires mPitcherIN > 0.
                If iInn < [iN] Then
                    sOut &= ", CANCELLED"
                    mPitcherIN = 0
                End If

                ' PitcherUp indexes the current pitcher's game stats; its id is a roster index
                ' that fGetwOBA turns into the estimated wOBA, in thousandths, of the pitcher now
                ' on the mound.
                Dim iPitchBP As Integer = glGame(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).PitcherUp
                Dim iPID As Integer = glGA(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).PitchStats(iPitchBP).id
                Dim lwOBA As Single = fGetwOBA(iPID)
                Dim iP As Integer = glTeamsDB(glGA(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).id).LRPriority
                Dim iT As Integer
                If mPitcherIN > 0 Then
                    ' The current pitcher stays when his wOBA is at or below a bar that falls 25
                    ' points per LRPriority step and is floored at 250. Example: LRPriority 2
                    ' gives 300, so a current 295 cancels the change; LRPriority 5 gives 225,
                    ' which is raised to 250.
                    iT = 350 - (iP * 25)
                    If iT < 250 Then iT = 250
                    If lwOBA <= iT Then
                        sOut &= ", CANCELLED (Current wOBA: " & Format(lwOBA, "") & ")"
                        mPitcherIN = 0
                    End If
                End If
                ' In a critical spot the candidate must beat the current pitcher by a margin of
                ' (0.8 - 0.2 * LRPriority) * 100 points. Example: LRPriority 1 gives 60, so a
                ' candidate at 250 against a current 300 fails because 250 + 60 = 310 is above
                ' 300.
                If mPitcherIN > 0 And bCritical = True Then
                    Dim iT2 As Integer = ((0.8 - (iP * 0.2)) * 100)
                    If mFoundwOBA(iFW) + iT2 > lwOBA Then
                        sOut &= ", CANCELLED (wOBA: " & Format(lwOBA, "") & " vs " & Format(mFoundwOBA(iFW), "") & ")"
                        mPitcherIN = 0
                    End If
                End If

                If mPitcherIN > 0 Then
                    ' After a successful substitution, the profile path writes the loogy situation
                    ' and every non-empty LoogyText line, records role 6 and then the loogy
                    ' reason; non-profile teams record the current mSituation as the role.
                    If fMakeSub_JT(mPitcherIN, True) = True Then
                        If mProfile = True Then
                            OutputLoogySituation()
                            Dim s As Integer
                            For s = 0 To cSetup10
                                If Global.PC_Replay_Baseball.AI_Loogy.LoogyText(s) <> "" Then OutputToProfileCheck(Global.PC_Replay_Baseball.AI_Loogy.LoogyText(s))
                            Next s
                            glGame(glData.RTSGame).glTeam(1 - glGame(glData.RTSGame).Bat).Pitcher_Role = 6
                        Else
                            glGame(glData.RTSGame).glTeam(1 - glGame(glData.RTSGame).Bat).Pitcher_Role = mSituation
                        End If

                        If mProfile = True Then
                            glData.AIReason = glData.AILoogyReason
                            OutPutProfileSelected()
                        End If
                        Return True
                    End If
                End If
            End If
        End If

        Return False
    End Function
    ''' <summary>
    ''' Main relief decision. After resetting state and classifying the situation, it tries that
    ''' situation's routine and then other roles in a fixed fallback order, then the emergency
    ''' search, then a last-resort scan, and finally checks that the pitcher may relieve before
    ''' substituting. sForced lets an emergency or restricted pick stand; sCanDS is passed through
    ''' to fMakeSub_JT.
    ''' </summary>
    Public Sub AISubPitcher_V2_TJ(Optional ByVal sForced As Boolean = False, Optional ByVal sCanDS As Boolean = False)

        mPT = 1 - glGame(glData.RTSGame).Bat
        mLead = fGetLead()
        mUsage = False
        mForceHand = 0
        mSetup = ""
        mPitcherIN = 0
        ClearFoundJ()
        mProfile = glTeamsDB(glGA(glData.RTSGame).Team(mPT).id).Profile.UseProfile

        ' GetSituation reads mLead and mProfile, so both must be set first; it may also set
        ' mUsage.
        GetSituation()
        If mProfile = True Then OutputSituation()

        ' Only the mopup, long and middle situations fall through to other roles here; the setup
        ' situations rely on the fallback lists inside their own AI_Setup routine.
        Select Case mSituation
            Case cMopUp
                AI_MopUp()
                If mFound = 0 Then AI_Long()
                If mFound = 0 Then AI_Middle()
                If mFound = 0 Then AI_Setup()
                If mFound = 0 Then AI_Setup8()
                If mFound = 0 Then AI_Setup9()
                If mFound = 0 Then AI_Setup10()
            Case cLong
                AI_Long()
                If mFound = 0 Then AI_Middle()
                If mFound = 0 Then AI_Setup()
                If mFound = 0 Then AI_Setup8()
                If mFound = 0 Then AI_Setup9()
                If mFound = 0 Then AI_Setup10()
            Case cMiddle
                AI_Middle()
                If mFound = 0 Then AI_Long()
                If mFound = 0 Then AI_Setup()
                If mFound = 0 Then AI_Setup8()
                If mFound = 0 Then AI_Setup9()
                If mFound = 0 Then AI_Setup10()
            Case cSetup
                AI_Setup()
            Case cSetup8
                AI_Setup8()
            Case cSetup9
                AI_Setup9()
            Case cSetup10
                AI_Setup10()
        End Select

        ' With the default IStop the emergency search runs passes 1 to 4, but only passes 1 to 3
        ' can add anyone, and it stops at the first pass that finds a candidate.
        If mPitcherIN = 0 Then AI_Emergency(sForced, cSetup)  'SETUP FORCED

        ' When nothing was found and the current pitcher's BFOnB count is above 6,
        ' FindLastResortPitcher scans the roster without the role and rating tests.
        If mPitcherIN = 0 Then
            If glGA(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).PitchStats(glGame(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).PitcherUp).BFOnB > 6 Then
                FindLastResortPitcher()
            End If
        End If

        ' These checks apply while the current pitcher's BFOnB count is below cSetup10, used here
        ' as the number 10. A pick that fCanRelieve rejects is first replaced by a last-resort
        ' scan; if that pick is still rejected and the call is not forced, the change is dropped.
        If mPitcherIN > 0 And glGA(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).PitchStats(glGame(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).PitcherUp).BFOnB < cSetup10 Then
            If fCanRelieve(glGame(glData.RTSGame).glTeam(mPT).PitchRoster(mPitcherIN).id, 1 - glGame(glData.RTSGame).Bat) = False Then FindLastResortPitcher()
        End If

        If mPitcherIN > 0 Then
            If fCanRelieve(glGame(glData.RTSGame).glTeam(mPT).PitchRoster(mPitcherIN).id, 1 - glGame(glData.RTSGame).Bat) = False And sForced = False Then
                If glGA(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).PitchStats(glGame(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).PitcherUp).BFOnB < cSetup10 Then mPitcherIN = 0
            End If
        End If

        ' From here, a pick that fCanRelieve rejects is still used (for example under sForced); it
        ' is only logged through Test_Output before fMakeSub_JT.
        If mPitcherIN > 0 Then
            If fCanRelieve(glGame(glData.RTSGame).glTeam(mPT).PitchRoster(mPitcherIN).id, 1 - glGame(glData.RTSGame).Bat) = False Then
                Test_Output.Test_Output_RelieveB(mPT, mPitcherIN)
            End If
            Test_Output.Test_Output_Starter9()
            If fMakeSub_JT(mPitcherIN, sCanDS) = True Then
                glGame(glData.RTSGame).glTeam(1 - glGame(glData.RTSGame).Bat).Pitcher_Role = mSituation
                OutPutProfileSelected()
            End If
        End If
        If mSetup <> "" Then Test_Output.Test_Output_Setup(mSetup)
    End Sub
    ''' <summary>
    ''' Roster scan in three widening passes, taking the first qualifying pitcher in roster order
    ''' from index 1. The first pass wants someone not in the game who can relieve and has
    ''' Starter_Days of 0 or less. The second wants someone who can relieve with Starter_Days of at
    ''' least 4, and the third anyone not in the game with Starter_Days of at least 4. If every pass
    ''' fails, mPitcherIN is left as it was.
    ''' </summary>
    Public Sub FindLastResortPitcher()
        Dim me1 As Integer = 0
        For mM As Integer = 1 To glGame(glData.RTSGame).glTeam(mPT).PitchRoster.Count - 1
            Dim bR As Boolean = True
            With glGame(glData.RTSGame).glTeam(mPT).PitchRoster(mM)
                If .InGame = True Then
                    bR = False
                ElseIf fCanRelieve(.id, mPT) = False Then
                    bR = False
                ElseIf Starter_Days(mM, mPT) > 0 Then
                    bR = False
                End If
                If bR = True Then
                    me1 = mM
                    Exit For
                End If
            End With
        Next mM
        If me1 > 0 Then
            mPitcherIN = me1
        Else 'Find pitchers with 4 days rest who can be a reliever today
            For mM As Integer = 1 To glGame(glData.RTSGame).glTeam(mPT).PitchRoster.Count - 1
                Dim bR As Boolean = True
                With glGame(glData.RTSGame).glTeam(mPT).PitchRoster(mM)
                    If .InGame = True Then
                        bR = False
                    ElseIf fCanRelieve(.id, mPT) = False Then
                        bR = False
                    ElseIf Starter_Days(mM, mPT) < 4 Then
                        bR = False
                    End If
                    If bR = True Then
                        me1 = mM
                        Exit For
                    End If
                End With
            Next mM
            If me1 > 0 Then
                mPitcherIN = me1
            Else 'Find pitchers with 4 days rest
                For mM As Integer = 1 To glGame(glData.RTSGame).glTeam(mPT).PitchRoster.Count - 1
                    Dim bR As Boolean = True
                    With glGame(glData.RTSGame).glTeam(mPT).PitchRoster(mM)
                        If .InGame = True Then
                            bR = False
                        ElseIf Starter_Days(mM, mPT) < 4 Then
                            bR = False
                        End If
                        If bR = True Then
                            mPitcherIN = mM
                            Exit For
                        End If
                    End With
                Next mM
            End If
        End If
    End Sub
    ''' <summary>
    ''' True when the roster pitcher's id appears in any of the six loogy slots of the fielding
    ''' team's profile; the emergency passes use it to keep loogy specialists out.
    ''' </summary>
    Public Function fLoogy(ByVal sP As Integer) As Boolean
        Dim bR As Boolean = False
        Dim i As Integer
        For i = 0 To 5
            If glTeamsDB(glGA(glData.RTSGame).Team(mPT).id).Loogy(i) = sP Then
                bR = True
                Exit For
            End If
        Next i
        Return bR
    End Function
    ''' <summary>
    ''' Runs only the first two emergency passes (IStop = cLong) and reports whether any candidate
    ''' was found; mPitcherIN is set to the best one, but no substitution is made here.
    ''' </summary>
    Public Function FindEmergencyPitcher() As Boolean
        mPT = 1 - glGame(glData.RTSGame).Bat
        mLead = fGetLead()
        mSetup = ""
        mPitcherIN = 0
        ClearFoundJ()
        mProfile = glTeamsDB(glGA(glData.RTSGame).Team(mPT).id).Profile.UseProfile

        GetSituation()
        AI_Emergency(False, cLong)
        Return (mFound > 0)
    End Function
    ''' <summary>
    ''' Returns the roster index of the top eighth-inning setup candidate, or 0 when none is found
    ''' or his Real_S(24) value exceeds the ERA argument. Profile teams use their Setup8 list in
    ''' list order. Otherwise, or when that list yields no one, only the first SetAISetupPitchers
    ''' pass runs (ReliefBonus above 7), sorted by wOBA with the direction set by the current
    ''' mSituation.
    ''' </summary>
    Public Function GetSetup8(ByVal ERA As Single) As Integer
        Dim iR As Integer = 0
        mPT = 1 - glGame(glData.RTSGame).Bat
        mLead = fGetLead()
        mSetup = ""
        mPitcherIN = 0
        ClearFoundJ()
        mProfile = glTeamsDB(glGA(glData.RTSGame).Team(mPT).id).Profile.UseProfile
        If mProfile = True Then
            mSituation = cSetup8
            If mProfile = True Then OutputSituation()
            FindProfilePitchers(cSetup8)
        End If
        If mFound = 0 Then SetAISetupPitchers(True)
        Select Case mFound
            Case 0
                iR = 0
            Case Else
                iR = mFoundID(1)
        End Select
        If iR > 0 Then
            Dim r As Single = glPitchersDB(glGame(glData.RTSGame).glTeam(mPT).PitchRoster(iR).MainID).Stats.Real_S(24)
            If r > ERA Then iR = 0
        End If
        Return iR
    End Function

    ''' <summary>
    ''' Picks the first eligible pitcher from the profile Closer list and substitutes him with role
    ''' 99. mSituation is set to cCloser before the search because AddProfilePitcher rejects the
    ''' team closer in any other situation. mProfile is not refreshed here, so the log lines depend
    ''' on the value left by the previous entry point.
    ''' </summary>
    Public Function fFindProfileCloserV4(ByVal sCanDS As Boolean) As Integer

        Dim iR As Integer = 0
        mPT = 1 - glGame(glData.RTSGame).Bat
        mLead = fGetLead()
        mSetup = ""
        mPitcherIN = 0
        mForceHand = 0
        ClearFoundJ()

        mSituation = cCloser
        OutputSituation()
        FindProfilePitchers(cPull)
        Select Case mFound
            Case 0
                iR = 0
            Case Else
                iR = mFoundID(1)
                mPitcherIN = mFoundID(1)
        End Select
        If mPitcherIN > 0 Then
            If fMakeSub_JT(mPitcherIN, sCanDS) = True Then
                glGame(glData.RTSGame).glTeam(1 - glGame(glData.RTSGame).Bat).Pitcher_Role = 99
                glData.AIReason = "Closer"
                OutPutProfileSelected()
            End If
        End If
        Return iR

    End Function
    ''' <summary>
    ''' Fills the candidate arrays from the whole roster in up to IStop passes with loosening rules,
    ''' stopping at the first pass that finds anyone, then sorts them and takes the top one. Each
    ''' pass skips loogy-list pitchers, and pass 1 also needs a positive Real_T(3) - Real_T(4)
    ''' difference and a ScaleIP above 0.
    ''' </summary>
    Public Sub AI_Emergency(ByVal sForced As Boolean, Optional ByVal IStop As Integer = cSetup)
        ' Calls AddPitcherNP
        ' Sub which goes into emergency pitching, due either subbing when pitcher has enough problems
        ' sForced=True just means we are going to sub no matter what.
        Dim i As Integer
        Dim mTeamsDB As New c_TeamsDB
        Dim mP As Integer
        Dim mPitchMax(3) As Integer

        For mP = 1 To IStop
            For i = 1 To glGame(glData.RTSGame).glTeam(mPT).PitchRoster.Count - 1
                With glGame(glData.RTSGame).glTeam(mPT).PitchRoster(i)
                    If .Year = 1930 And .sName = "Mosolf" Then
                        'Don't do anything, Mosolf not done with the juice
                    Else
                        Select Case mP
                            Case 1   '    LAST RESORT (l)--On B (No P), P with B Hitter Started < Setup 10 or CG, not closer, not in game
                                If fLoogy(.id) = False Then
                                    If glPitchersDB(.MainID).Stats.Real_T(3) - glPitchersDB(.MainID).Stats.Real_T(4) > 0 And glPitchersDB(.MainID).Profile.ScaleIP > 0 Then
                                        AddPitcherNP(i, False, False, True)
                                    End If
                                End If
                            Case 2  '       EMERGENCY ALWAYS (m)--On B (No P), P with B Hitter Started < Closer, not closer, not in game
                                ' Pass 2 treats a call with IStop = cLong as an emergency add,
                                ' which skips the fCanRelieve and hitter checks in AddPitcherNP;
                                ' with the default IStop those checks apply.
                                If fLoogy(.id) = False Then AddPitcherNP(i, IStop = cLong, False, True)
                            Case 3  '    EMERGENCY (n)--On B (No P), P << not closer, not in game, unless forced
                                ' Pass 3 always uses the emergency rules and passes sForced, which
                                ' in AddPitcherNP lifts the StarterIPAllowed and early-closer
                                ' exclusions.
                                If fLoogy(.id) = False Then AddPitcherNP(i, True, sForced, False)
                        End Select
                    End If
                End With
            Next i
            If mFound > 0 Then Exit For
        Next mP

        ' SortPitchers is called even when no candidate was found; with fewer than two entries it
        ' returns at once.
        SortPitchers()

        If mFound > 0 Then
            mPitcherIN = mFoundID(1)
        End If
        If mFound = 0 Then Test_Output.Test_Output_NoEmergency(mPT)
    End Sub
    ''' <summary>
    ''' Mopup choice. With several candidates, profile teams take the first in list order and others
    ''' draw through FindRandom, which limits mopup draws to the top three.
    ''' </summary>
    Public Sub AI_MopUp()
        Dim i As Integer
        ' Profile teams try their MopUp list first (through the cSetup code), then the LongR list
        ' (through cMopUp).
        If mProfile = True Then 'This is mopup code.
            FindProfilePitchers(cSetup)
            i = mFound
            If mFound = 0 Then FindProfilePitchers(cMopUp)
            ' Code 6 matches no list, so this call adds no one and logs only a separator line.
            If mFound = 0 Then FindProfilePitchers(6)
        End If
        If mFound = 0 Then
            Dim iInn As Integer = glGA(glData.RTSGame).inn_2020
            ' Non-profile teams take the long pool first in inning NoInns-3 and the middle pool
            ' first in any other inning.
            If iInn = glGA(glData.RTSGame).NoInns - 3 Then
                SetAILongPitchers()
                If mFound = 0 Then SetAIMiddlePitchers()
            Else
                SetAIMiddlePitchers()
                If mFound = 0 Then SetAILongPitchers()
            End If
            i = 3
            If i > mFound Then i = mFound
        End If

        Select Case mFound
            Case 0
                mPitcherIN = 0
            Case 1
                mPitcherIN = mFoundID(1)
            Case Else
                If mProfile = True Then
                    mPitcherIN = mFoundID(1)
                Else
                    FindRandom()
                End If
        End Select
    End Sub
    ''' <summary>
    ''' Chooses mPitcherIN from the candidates, preferring the hand in mSetupHand. Non-profile teams
    ''' with bTop take the lowest wOBA; otherwise a fRand(2) result of 1 takes the highest JPct. If
    ''' nothing is chosen yet, a draw weighted by JPct among hand-matched pitchers follows, then a
    ''' weighted draw over all candidates.
    ''' </summary>
    Public Sub FindRandom(Optional ByVal sSetup As Boolean = False, Optional ByVal bTop As Boolean = False)
        'Calls GetSetupHand
        'Attempts to find a random pitcher of mSetupHand
        'Called from AI_MopUp, AI_Middle, AI_Long, AI_Setup, AI_Setup8
        Dim i As Integer
        Dim Rand As Long
        Dim Random As Integer
        Dim iL As Integer = mFound
        Dim iHand As Integer
        mSetupHand = 0
        ' mSetupHand starts at 0 (any hand) unless sSetup asks GetSetupHand to pick one from the
        ' coming batters.
        If sSetup = True Then GetSetupHand()
        If mSituation = cMopUp Then
            iL = 3
            If iL > mFound Then iL = mFound
        End If
        If mProfile = False Then
            ' The lowest estimated wOBA among hand-matched candidates wins; iLO starts at 10000,
            ' so the first match always replaces it.
            If bTop Then
                Dim iLO As Integer = 10000
                For i = 1 To iL
                    iHand = glGame(glData.RTSGame).glTeam(mPT).PitchRoster(mFoundID(i)).Throws
                    If glGame(glData.RTSGame).glTeam(mPT).PitchRoster(mFoundID(i)).Switch = True Then iHand = mSetupHand
                    If iHand = mSetupHand Or mSetupHand = 0 Then
                        If mFoundwOBA(i) < iLO Then
                            iLO = mFoundwOBA(i)
                            mPitcherIN = mFoundID(i)
                        End If
                    End If
                Next i
            Else
                ' When fRand(2) gives 1, the hand-matched candidate with the largest JPct is
                ' taken, retrying over all hands if none matched; any other result leaves the
                ' choice to the weighted draw below.
                Dim iDir As Integer = fRand(2)
                Dim iLO As Integer = 0
                If iDir = 1 Then
                    For i = 1 To iL
                        iHand = glGame(glData.RTSGame).glTeam(mPT).PitchRoster(mFoundID(i)).Throws
                        If glGame(glData.RTSGame).glTeam(mPT).PitchRoster(mFoundID(i)).Switch = True Then iHand = mSetupHand
                        If iHand = mSetupHand Or mSetupHand = 0 Then
                            If mFoundJPct(i) > iLO Then
                                iLO = mFoundJPct(i) : mPitcherIN = mFoundID(i)
                                If mFoundJPct(i) <= 0 Then mPitcherIN = mPitcherIN
                            End If
                        End If
                    Next i
                    If mPitcherIN = 0 And mSetupHand <> 0 Then
                        For i = 1 To iL
                            If mFoundJPct(i) > iLO Then
                                iLO = mFoundJPct(i) : mPitcherIN = mFoundID(i)
                                If mFoundJPct(i) <= 0 Then mPitcherIN = mPitcherIN
                            End If
                        Next i
                    End If
                End If
            End If
        End If
        ' Weighted draw: the JPct values of the hand-matched candidates are summed, fRand picks a
        ' number from that total, and the running sum is walked until it reaches the number.
        ' Example: JPct 50, 30 and 20 give 100; a draw of 65 passes 50 and stops at 80, choosing
        ' the second candidate.
        If mPitcherIN = 0 Then
            For i = 1 To iL
                iHand = glGame(glData.RTSGame).glTeam(mPT).PitchRoster(mFoundID(i)).Throws
                With glGame(glData.RTSGame).glTeam(mPT).PitchRoster(mFoundID(i))
                    If .Switch = True Then iHand = mSetupHand
                    If .sName = "" Then iHand = iHand
                End With

                If iHand = mSetupHand Or mSetupHand = 0 Then
                    Rand += mFoundJPct(i)
                End If
            Next i
            Random = fRand(Rand)
            Rand = 0
            For i = 1 To iL
                iHand = glGame(glData.RTSGame).glTeam(mPT).PitchRoster(mFoundID(i)).Throws
                If glGame(glData.RTSGame).glTeam(mPT).PitchRoster(mFoundID(i)).Switch = True Then iHand = mSetupHand
                If iHand = mSetupHand Or mSetupHand = 0 Then
                    Rand += mFoundJPct(i)
                End If

                If Random <= Rand Then
                    mPitcherIN = mFoundID(i)
                    If mFoundJPct(i) <= 0 Then mPitcherIN = mPitcherIN
                    Exit For
                End If
            Next i
        End If
        ' When no hand matched, the same weighted walk is made over every candidate among the
        ' first iL.
        If mPitcherIN = 0 Then 'No one with correct hand
            For i = 1 To iL
                Rand += mFoundJPct(i)
            Next i
            Random = fRand(Rand)
            Rand = 0
            For i = 1 To iL
                Rand += mFoundJPct(i)
                If Random <= Rand Then
                    mPitcherIN = mFoundID(i)
                    If mFoundJPct(i) <= 0 Then mPitcherIN = mPitcherIN
                    Exit For
                End If
            Next i
        End If
        If mPitcherIN = 0 Then mPitcherIN = mPitcherIN
    End Sub
    ''' <summary>
    ''' Profile teams search LongR first (through the cMopUp code), then MiddleR, Setup, Setup8,
    ''' Setup9 and Setup10; others use the SetAILongPitchers passes. One candidate is taken
    ''' directly; with more, profile teams choose by lead through FindNonSetup and others draw with
    ''' FindRandom.
    ''' </summary>
    Public Sub AI_Long()
        'Calls FindProfilePitchers
        'Calls FindNonSetup
        'Calls set_long_pitchers
        If mProfile = True Then
            FindProfilePitchers(cMopUp)
            If mFound = 0 Then FindProfilePitchers(cLong)
            If mFound = 0 Then FindProfilePitchers(cMiddle)
            If mFound = 0 Then FindProfilePitchers(cSetup8)
            If mFound = 0 Then FindProfilePitchers(cSetup9)
            If mFound = 0 Then FindProfilePitchers(cSetup10)
        End If

        If mFound = 0 Then SetAILongPitchers()

        Select Case mFound
            Case 0
                mPitcherIN = 0
            Case 1
                mPitcherIN = mFoundID(1)
            Case Else
                If mProfile = False Then
                    FindRandom()
                Else
                    FindNonSetup()
                End If
        End Select
    End Sub
    ''' <summary>
    ''' Same shape as AI_Long, but profile teams start with the MiddleR list (through cLong) and end
    ''' with LongR; non-profile teams use the SetAIMiddlePitchers passes.
    ''' </summary>
    Public Sub AI_Middle()
        'Calls get_pitcher_in
        'Calls set_middle_pitchers
        If mProfile = True Then
            FindProfilePitchers(cLong)
            If mFound = 0 Then FindProfilePitchers(cMiddle)
            If mFound = 0 Then FindProfilePitchers(cSetup8)
            If mFound = 0 Then FindProfilePitchers(cSetup9)
            If mFound = 0 Then FindProfilePitchers(cSetup10)
            If mFound = 0 Then FindProfilePitchers(cMopUp)
        End If
        If mFound = 0 Then SetAIMiddlePitchers()

        Select Case mFound
            Case 0
                mPitcherIN = 0
            Case 1
                mPitcherIN = mFoundID(1)
            Case Else
                If mProfile = False Then
                    FindRandom()
                Else
                    FindNonSetup()
                End If
        End Select
    End Sub
    ''' <summary>
    ''' Setup-role choice. Profile teams search Setup (through cMiddle), Setup8, Setup9, Setup10,
    ''' MiddleR and LongR in that order and settle multiple candidates with FindProfileSetup.
    ''' Non-profile teams use the SetAISetupPitchers passes and choose by a hand-aware random draw
    ''' when mUsage is set, otherwise by FindSetupNP.
    ''' </summary>
    Public Sub AI_Setup(Optional ByVal bHold As Boolean = False)
        'Calls get_pitcher_in
        'Calls find_setup_np
        'Calls set_setup_pitchers
        If mProfile = True Then
            FindProfilePitchers(cMiddle)
            If mFound = 0 Then FindProfilePitchers(cSetup8)
            If mFound = 0 Then FindProfilePitchers(cSetup9)
            If mFound = 0 Then FindProfilePitchers(cSetup10)
            If mFound = 0 Then FindProfilePitchers(cLong)
            If mFound = 0 Then FindProfilePitchers(cMopUp)
        End If
        If mFound = 0 Then SetAISetupPitchers()

        Select Case mFound
            Case 0
                mPitcherIN = 0
            Case 1
                mPitcherIN = mFoundID(1)
            Case Else
                If mProfile = True Then
                    FindProfileSetup()
                Else
                    If mUsage = True Then
                        FindRandom(True)
                    Else
                        FindSetupNP()
                    End If
                End If
        End Select
    End Sub
    ''' <summary>
    ''' Extra-inning setup choice. The profile order runs Setup10, Setup9, Setup8 and Setup, then
    ''' the Closer list (only when the absolute fGetLead is 4 or less), then MiddleR and LongR.
    ''' </summary>
    Public Sub AI_Setup10()
        'Calls get_pitcher_in
        'Calls set_setup_pitchers
        If mProfile = True Then
            FindProfilePitchers(cSetup10)
            If mFound = 0 Then FindProfilePitchers(cSetup9)
            If mFound = 0 Then FindProfilePitchers(cSetup8)
            If mFound = 0 Then FindProfilePitchers(cMiddle)
            If mFound = 0 And System.Math.Abs(fGetLead()) <= 4 Then FindProfilePitchers(cPull)
            If mFound = 0 Then FindProfilePitchers(cLong)
            If mFound = 0 Then FindProfilePitchers(cMopUp)
        End If
        If mFound = 0 Then SetAISetupPitchers()

        Select Case mFound
            Case 0
                mPitcherIN = 0
            Case 1
                mPitcherIN = mFoundID(1)
            Case Else
                If mProfile = True Then
                    FindProfileSetup()
                Else
                    If mUsage = True Then
                        FindRandom(True)
                    Else
                        FindSetupNP()
                    End If
                End If
        End Select
    End Sub
    ''' <summary>
    ''' Ninth-inning choice. The Closer list is tried after Setup9 only within a narrow band of the
    ''' negated fGetLead: 0 to 3 when mPT is 1, and 1 to 3 otherwise. Example: iLead 0 brings in the
    ''' Closer list for team 1 but not for team 0.
    ''' </summary>
    Public Sub AI_Setup9()
        'Calls get_pitcher_in
        'Calls set_setup_pitchers
        If mProfile = True Then
            Dim iLead As Integer = fGetLead() * -1
            FindProfilePitchers(cSetup9)
            If mPT = 1 Then
                If (iLead > -1 And iLead < 4) Then
                    If mFound = 0 Then FindProfilePitchers(cPull)
                End If
            Else
                If iLead > 0 And iLead < 4 Then
                    If mFound = 0 Then FindProfilePitchers(cPull)
                End If
            End If
            If mFound = 0 Then FindProfilePitchers(cSetup10)
            If mFound = 0 Then FindProfilePitchers(cSetup8)
            If mFound = 0 Then FindProfilePitchers(cMiddle)
            If mFound = 0 Then FindProfilePitchers(cLong)
            If mFound = 0 Then FindProfilePitchers(cMopUp)
        End If
        If mFound = 0 Then SetAISetupPitchers()

        Select Case mFound
            Case 0
                mPitcherIN = 0
            Case 1
                mPitcherIN = mFoundID(1)
            Case Else
                If mProfile = True Then
                    FindProfileSetup()
                Else
                    If mUsage = True Then
                        FindRandom(True)
                    Else
                        FindSetupNP()
                    End If
                End If
        End Select
    End Sub
    ''' <summary>
    ''' Eighth-inning choice: the profile order is Setup8, Setup9, Setup10, Setup, MiddleR and
    ''' LongR, so the Closer list is never searched here.
    ''' </summary>
    Public Sub AI_Setup8()
        'Calls get_pitcher_in
        'Calls set_setup_pitchers
        If mProfile = True Then
            FindProfilePitchers(cSetup8)
            If mFound = 0 Then FindProfilePitchers(cSetup9)
            If mFound = 0 Then FindProfilePitchers(cSetup10)
            If mFound = 0 Then FindProfilePitchers(cMiddle)
            If mFound = 0 Then FindProfilePitchers(cLong)
            If mFound = 0 Then FindProfilePitchers(cMopUp)
        End If
        If mFound = 0 Then SetAISetupPitchers()

        Select Case mFound
            Case 0
                mPitcherIN = 0
            Case 1
                mPitcherIN = mFoundID(1)
            Case Else
                If mProfile = True Then
                    FindProfileSetup()
                Else
                    If mUsage = True Then
                        FindRandom(True)
                    Else
                        FindSetupNP()
                    End If
                End If
        End Select
    End Sub
    ''' <summary>
    ''' Logs a header, then adds eligible pitchers from slots 0 to 5 of one profile list, converting
    ''' each stored pitcher id to a roster index. Entries are not sorted, so mFoundID(1) is the
    ''' first eligible pitcher in the profile's own order. A sWhich outside the mapped codes adds no
    ''' one, and its empty header prints as a separator line.
    ''' </summary>
    Public Sub FindProfilePitchers(ByVal sWhich As Integer)
        'Calls convert_pitcher
        Dim i As Integer
        Dim mTeamsDB As New c_TeamsDB
        mTeamsDB = glTeamsDB(glGA(glData.RTSGame).Team(mPT).id)

        Dim mP As Integer
        Dim tText As String = ""
        Select Case sWhich
            Case cMopUp : tText = "List: Long"
            Case cLong : tText = "List: Middle"
            Case cMiddle : tText = "List: Setup 7"
            Case cSetup : tText = "List: Mopup"
            Case cSetup8 : tText = "List: Setup 8"
            Case cSetup9 : tText = "List: Setup 9"
            Case cSetup10 : tText = "List: Setup 10"
            Case cPull : tText = "List: Closer"
        End Select
        OutputToProfileCheck(tText)
        For i = 0 To 5
            Select Case sWhich
                Case cMopUp : mP = mTeamsDB.LongR(i)
                Case cLong : mP = mTeamsDB.MiddleR(i)
                Case cMiddle : mP = mTeamsDB.Setup(i)
                Case cSetup : mP = mTeamsDB.MopUp(i)
                Case cSetup8 : mP = mTeamsDB.Setup8(i)
                Case cSetup9 : mP = mTeamsDB.Setup9(i)
                Case cSetup10 : mP = mTeamsDB.Setup10(i)
                Case cPull : mP = mTeamsDB.Closer(i)
            End Select
            ' Slots holding 0 are empty; a stored id that is not on the current roster converts to
            ' 0 and is skipped without a log line.
            If mP > 0 Then
                Dim Pitcher As Integer = fConvertPitcher(mP)
                If Pitcher > 0 Then AddProfilePitcher(Pitcher)
            End If
        Next i
    End Sub
    ''' <summary>
    ''' Adds the profile's loogy pitchers (slots 0 to 5, converted through the AI_Loogy module),
    ''' then lets FindProfileSetup choose by coming batters, platoon flag and score margin.
    ''' </summary>
    Public Sub AI_Loogy()
        'Calls fConvertPitcherLoogy
        'Calls FindProfileSetup
        Dim i As Integer

        For i = 0 To 5
            Dim mP As Integer = glTeamsDB(glGA(glData.RTSGame).Team(mPT).id).Loogy(i)
            If mP > 0 Then
                Dim iPitcher As Integer = Global.PC_Replay_Baseball.AI_Loogy.fConvertPitcherLoogy(mP, mPT)
                If iPitcher > 0 Then AddProfilePitcher(iPitcher)
            End If
        Next i
        FindProfileSetup()
    End Sub
    ''' <summary>
    ''' Reliever rating for a roster index: the Relief value, or the Start value when Relief is 0,
    ''' plus the fGetBFAdd adjustment. Example: Relief 0, Start 6 and an adjustment of 1 give 7.
    ''' </summary>
    Public Function fGetRRating(ByVal sPlayer As Integer) As Integer
        Dim iR As Integer = glGame(glData.RTSGame).glTeam(mPT).PitchRoster(sPlayer).Relief
        If iR = 0 Then iR = glGame(glData.RTSGame).glTeam(mPT).PitchRoster(sPlayer).Start
        iR += Engine_Subs.fGetBFAdd(sPlayer, mPT)
        Return iR
    End Function
    ''' <summary>
    ''' Up to three roster passes, each with a lower Relief floor (above 6, above 4, above 3) and a
    ''' ReliefBonus below 9. Each pass skips the team closer and anyone without a positive Real_T(3)
    ''' - Real_T(4) difference. The first pass that adds anyone ends the search, and the result is
    ''' sorted by wOBA. Example: Relief 5 fails pass 1 but is taken in pass 2 if pass 1 found no
    ''' one.
    ''' </summary>
    Public Sub SetAILongPitchers()
        'Calls get_IP_new
        'Calls add_pitcher
        'Calls sort_pitchers
        Dim i As Integer
        Dim mTeamsDB As New c_TeamsDB
        Dim mP As Integer
        Dim mPitchMax(3) As Integer
        Dim R As Integer
        For mP = 1 To 3
            For i = 1 To glGame(glData.RTSGame).glTeam(mPT).PitchRoster.Count - 1
                If fAmICloser(i) = False Then
                    With glGame(glData.RTSGame).glTeam(mPT).PitchRoster(i)
                        If .Year = 1930 And .sName = "Mosolf" Then
                            'Don't do anything, Mosolf not done with the juice
                        Else
                            If glPitchersDB(.MainID).Stats.Real_T(3) - glPitchersDB(.MainID).Stats.Real_T(4) > 0 Then
                                R = fGetRRating(i)
                                Select Case mP
                                    Case 1   'LONG Hard to pitch n+ times in a row, 60 % of original
                                        If .Relief > 6 And .ReliefBonus < 9 Then AddPitcherNP(i)
                                    Case 2    'Middle Has to be able to pitch again the next day -- 30 % of original
                                        If .Relief > 4 And .ReliefBonus < 9 Then AddPitcherNP(i)
                                    Case 3    'EMERGENCY Relievers only  (Adds all starters in sub situation
                                        If .Relief > 3 And .ReliefBonus < 9 Then AddPitcherNP(i)
                                End Select
                            End If
                        End If
                    End With
                End If
            Next i
            If mFound > 0 Then Exit For
        Next mP
        SortPitchers()
    End Sub
    ''' <summary>
    ''' Four passes with loosening limits: Relief above 4 with ReliefBonus below 7, Relief above 2
    ''' with a bonus below 8, Relief above 2 with a bonus below 9, then any bonus below 9. The other
    ''' rules and the stop-at-first-success order match SetAILongPitchers.
    ''' </summary>
    Public Sub SetAIMiddlePitchers()
        'Calls get_IP_new
        'Calls add_pitchers
        'Calls sort_pitchers
        Dim i As Integer
        Dim mTeamsDB As New c_TeamsDB
        Dim mP As Integer
        Dim mPitchMax(3) As Integer
        Dim R As Integer

        For mP = 1 To 4
            For i = 1 To glGame(glData.RTSGame).glTeam(mPT).PitchRoster.Count - 1
                If fAmICloser(i) = False Then
                    With glGame(glData.RTSGame).glTeam(mPT).PitchRoster(i)
                        If .Year = 1930 And .sName = "Mosolf" Then
                            'Don't do anything, Mosolf not done with the juice
                        Else
                            If glPitchersDB(.MainID).Stats.Real_T(3) - glPitchersDB(.MainID).Stats.Real_T(4) > 0 Then
                                R = fGetRRating(i)
                                Select Case mP
                                    Case 1
                                        If .Relief > 4 And .ReliefBonus < 7 Then AddPitcherNP(i) 'Get up -- 50 % of original
                                    Case 2
                                        If .Relief > 2 And .ReliefBonus < 8 Then AddPitcherNP(i) 'Middle -- 30 % of original
                                    Case 3
                                        If .Relief > 2 And .ReliefBonus < 9 Then AddPitcherNP(i) 'EMERGENCY Relievers only  (Adds all starters in sub situation
                                    Case 4
                                        If .ReliefBonus < 9 Then AddPitcherNP(i) 'ANY but Closer (Unless I'm also forced to sub
                                End Select
                            End If
                        End If
                    End With
                End If
            Next i

            If mFound > 0 Then Exit For
        Next mP
        SortPitchers()
    End Sub
    ''' <summary>
    ''' Pass 1 keeps high ReliefBonus pitchers (above 7 with Setup8, otherwise above 6 and only
    ''' after inning NoInns-3). Pass 2 takes an fGetRRating below 8, and pass 3 takes anyone. With
    ''' Setup8 only pass 1 runs.
    ''' </summary>
    Public Sub SetAISetupPitchers(Optional ByVal Setup8 As Boolean = False)
        'Calls get_IP_new
        'Calls add_pitchers
        'Calls sort_pitchers
        Dim i As Integer
        Dim mTeamsDB As New c_TeamsDB
        Dim mP As Integer
        Dim mPitchMax(3) As Integer
        Dim R As Integer

        Dim mT As Integer = 3
        If Setup8 = True Then mT = 1
        For mP = 1 To mT
            For i = 1 To glGame(glData.RTSGame).glTeam(mPT).PitchRoster.Count - 1
                ' Pass 3 stops skipping the team closer at this level, although AddPitcherNP still
                ' applies its own closer rules by situation.
                If fAmICloser(i) = False Or mP = 3 Then
                    With glGame(glData.RTSGame).glTeam(mPT).PitchRoster(i)
                        If .Year = 1930 And .sName = "Mosolf" Then
                            'Don't do anything, Mosolf not done with the juice
                        Else
                            If glPitchersDB(.MainID).Stats.Real_T(3) - glPitchersDB(.MainID).Stats.Real_T(4) > 0 Then
                                R = fGetRRating(i)
                                Select Case mP
                                    Case 1
                                        If Setup8 = True Then
                                            If .ReliefBonus > 7 Then AddPitcherNP(i)
                                        Else
                                            If .ReliefBonus > 6 And glGA(glData.RTSGame).inn_2020 > glGA(glData.RTSGame).NoInns - 3 Then AddPitcherNP(i)
                                        End If
                                    Case 2
                                        If R < 8 Then AddPitcherNP(i)
                                    Case 3
                                        AddPitcherNP(i)  'Only used if planned ahead, so take anyone
                                End Select

                            End If
                        End If
                    End With
                End If
            Next i
            If mFound > 0 Then Exit For
        Next mP
        SortPitchers()
    End Sub
    ''' <summary>
    ''' Classifies the moment from inning and mLead. Mopup wins when the absolute lead is large for
    ''' the inning and MopUpOK agrees; otherwise the inning alone sets long, middle or a setup
    ''' level. Example with NoInns 9: inning 6 needs a lead over 7, innings 7 and 8 over 6, and
    ''' inning 9 or later over 5. Otherwise innings 1 to 4 are long, 5 is long only with a lead of 3
    ''' or more, 6 is middle, 7 is cSetup, 8 cSetup8, 9 cSetup9 and extras cSetup10.
    ''' </summary>
    Public Sub GetSituation()
        'calls Engine_Subs.fGetLead
        'calls mopup_ok
        If glGA(glData.RTSGame).inn_2020 = glGA(glData.RTSGame).NoInns - 3 Then
            If System.Math.Abs(mLead) > 7 Then
                mSituation = cMopUp
                ' If MopUpOK fails, mSituation holds cMopUp for now but is overwritten by the
                ' inning-based choice below.
                If MopUpOK() = True Then Exit Sub
            End If
        End If
        If glGA(glData.RTSGame).inn_2020 = glGA(glData.RTSGame).NoInns - 2 Or glGA(glData.RTSGame).inn_2020 = glGA(glData.RTSGame).NoInns - 1 Then
            If System.Math.Abs(mLead) > 6 Then
                mSituation = cMopUp
                If MopUpOK() = True Then Exit Sub
            End If
        End If
        If glGA(glData.RTSGame).inn_2020 > glGA(glData.RTSGame).NoInns - 1 Then
            If System.Math.Abs(mLead) > 5 Then
                mSituation = cMopUp
                If MopUpOK() = True Then Exit Sub
            End If
        End If

        Select Case glGA(glData.RTSGame).inn_2020
            Case 1 To glGA(glData.RTSGame).NoInns - 5
                mSituation = cLong
            Case glGA(glData.RTSGame).NoInns - 4
                If System.Math.Abs(mLead) >= 3 Then
                    mSituation = cLong
                Else
                    mSituation = cMiddle
                End If
            Case glGA(glData.RTSGame).NoInns - 3
                ' mUsage is only turned on here, from inning NoInns-3 onward with a lead above 2;
                ' entry points clear it first, and profile teams end with it False.
                If System.Math.Abs(mLead) > 2 Then mUsage = True
                mSituation = cMiddle
            Case Else
                If System.Math.Abs(mLead) > 2 Then mUsage = True
                mSituation = cSetup
                Select Case glGA(glData.RTSGame).inn_2020
                    Case glGA(glData.RTSGame).NoInns - 1
                        mSituation = cSetup8
                    Case glGA(glData.RTSGame).NoInns
                        mSituation = cSetup9
                    Case Is > glGA(glData.RTSGame).NoInns
                        mSituation = cSetup10
                End Select
        End Select
        If mProfile = True Then mUsage = False
    End Sub
    ''' <summary>
    ''' Non-profile teams can always go to mopup; profile teams need at least one filled MopUp slot
    ''' among slots 1 to 5.
    ''' </summary>
    Public Function MopUpOK() As Boolean
        If mProfile = False Then Return True
        Dim i As Integer
        Dim mTeamsDB As c_TeamsDB
        mTeamsDB = glTeamsDB(glGA(glData.RTSGame).Team(mPT).id)
        For i = 1 To 5
            If mTeamsDB.MopUp(i) > 0 Then Return True
        Next i
        Return False
    End Function
    ''' <summary>
    ''' Bubble sort repeated until a full pass makes no swap. Lower wOBA comes first, except in
    ''' mopup, where the highest comes first, and all five parallel arrays swap together. Example:
    ''' wOBA 320 followed by 290 becomes 290, 320 in a setup spot but stays as it is in mopup.
    ''' </summary>
    Public Sub SortPitchers()
        'Sorts the found pitchers so we get the best one first.
        If mFound < 2 Then Exit Sub
        Dim NoDice As Boolean
        Dim i, temp As Integer
        Dim Replace As Boolean
        Dim tempJ As Single
        Do
            NoDice = True
            For i = 1 To mFound - 1
                Replace = False

                If mSituation = cMopUp Then
                    If mFoundwOBA(i) < mFoundwOBA(i + 1) Then Replace = True
                Else
                    If mFoundwOBA(i) > mFoundwOBA(i + 1) Then Replace = True
                End If
                If Replace = True Then
                    temp = mFoundwOBA(i) : mFoundwOBA(i) = mFoundwOBA(i + 1) : mFoundwOBA(i + 1) = temp
                    temp = mFoundID(i) : mFoundID(i) = mFoundID(i + 1) : mFoundID(i + 1) = temp
                    temp = mFoundIP(i) : mFoundIP(i) = mFoundIP(i + 1) : mFoundIP(i + 1) = temp
                    temp = mFoundGA(i) : mFoundGA(i) = mFoundGA(i + 1) : mFoundGA(i + 1) = temp
                    tempJ = mFoundJPct(i) : mFoundJPct(i) = mFoundJPct(i + 1) : mFoundJPct(i + 1) = tempJ
                    NoDice = False
                End If
            Next i
        Loop Until NoDice = True
    End Sub
    ''' <summary>
    ''' Resets the candidate count and shrinks each array to index 0 alone; the add routines then
    ''' grow them from index 1. Entry points call this before any search so that old candidates do
    ''' not carry over.
    ''' </summary>
    Public Sub ClearFoundJ()
        'Called from find_emergency_pitcher and AI_Subpitcher
        mFound = 0
        ReDim mFoundID(0)
        ReDim mFoundIP(0)
        ReDim mFoundGA(0)
        ReDim mFoundJPct(0)
        ReDim mFoundwOBA(0)

    End Sub
    Public Function fConvertPitcher(ByVal sPDB As Integer) As Integer
        'Taken from AI_Sub
        'Returns the pitchroster number of the sPDB, or 0 if not able to find.
        Dim R As Integer = 0
        Dim i As Integer
        ' Linear search of roster indexes 1 to Count - 1 by id; the first match wins.
        For i = 1 To glGame(glData.RTSGame).glTeam(mPT).PitchRoster.Count - 1
            If glGame(glData.RTSGame).glTeam(mPT).PitchRoster(i).id = sPDB Then
                R = i : Exit For
            End If
        Next i
        Return R
    End Function
    Public Function fAmICloser(ByVal sPlayer As Integer) As Boolean
        Dim iR As Boolean = False
        ' Compares a roster index with the game's TeamCloser entry for the fielding team.
        If sPlayer = glGame(glData.RTSGame).TeamCloser(mPT) Then iR = True
        Return iR
    End Function
    Public Function fAmIHitter(ByVal sP As Integer) As Boolean
        ' Reads the Hitter flag from glPitchersDB using the roster entry's id, not its MainID.
        Return glPitchersDB(glGame(glData.RTSGame).glTeam(mPT).PitchRoster(sP).id).Hitter
    End Function
    ''' <summary>
    ''' Applies the eligibility rules for roster-pass candidates and, when one is accepted, appends
    ''' him with his IP budget, games available, selection weight and wOBA. Pitchers already in the
    ''' game are rejected. Under a forced hand, off-hand non-switch pitchers and the closer are
    ''' rejected. Non-emergency adds also need fCanRelieve and must not be flagged as hitters.
    ''' </summary>
    Public Sub AddPitcherNP(ByVal sP As Integer, Optional ByVal sEmergency As Boolean = False, Optional ByVal sForced As Boolean = False, Optional ByVal sEmergency2 As Boolean = False)
        'Called from AI_Emergency
        'Calls get_GA_new
        'Calls get_IP_new
        Dim bC As Boolean
        Dim iIP As Integer, iGA As Integer
        Dim iJPct As Single
        With glGame(glData.RTSGame).glTeam(mPT).PitchRoster(sP)
            bC = True
            If .InGame = True Then bC = False
            If mForceHand > 0 Then
                If .Throws <> mForceHand And .Switch = False Then bC = False
                If fAmICloser(sP) = True Then bC = False
            End If

            If sEmergency = False Then
                If fCanRelieve(.id, mPT) = False Then bC = False
                If fAmIHitter(sP) = True Then bC = False
            End If
            ' For emergency adds, unless fNoRelief holds or sForced is set, a negative
            ' StarterIPAllowed and the closer before inning NoInns-2 are excluded. Normal adds
            ' always exclude a negative StarterIPAllowed and exclude the closer in every situation
            ' but cSetup. In cSetup, profile teams skip the closer check, while others exclude him
            ' before inning NoInns-1 and otherwise ask fAmICloserBlocked.
            If sEmergency = True Then
                If fNoRelief(.id, mPT) = False Then
                    If sForced = False Then
                        If .StarterIPAllowed < 0 Then bC = False
                        If fAmICloser(sP) = True And glGA(glData.RTSGame).inn_2020 < glGA(glData.RTSGame).NoInns - 2 Then
                            bC = False
                        End If
                    End If
                End If
            Else
                If .StarterIPAllowed < 0 Then bC = False
                Select Case mSituation
                    Case cSetup
                        If mProfile = True Then
                            'See below
                        Else
                            If glGA(glData.RTSGame).inn_2020 < glGA(glData.RTSGame).NoInns - 1 Then
                                If fAmICloser(sP) = True Then bC = False
                            Else
                                If fAmICloserBlocked(sP) = True Then bC = False
                            End If
                        End If
                    Case Else
                        If fAmICloser(sP) = True Then bC = False
                End Select
            End If
            If .sName = "Mosolf" And .Year = 1930 Then bC = False
            If bC = True Then
                iIP = fGetIP_New(.id)
                iGA = fGetGA_New(.id)

                ' Selection weight: profile teams use the IP budget itself; others use IP per game
                ' available times 100, clamped to 1..1000 and left at 0 when no games are
                ' available. Example: a budget of 150 over 50 games gives 300.
                If mProfile = True Then
                    iJPct = iIP
                Else
                    If iGA > 0 Then
                        iJPct = iIP / iGA * 100
                        If iJPct < 0 Then iJPct = 1
                        If iJPct > 1000 Then iJPct = 1000
                    End If
                End If

                ' Non-profile pitchers with a zero weight are kept only when one of the emergency
                ' flags is set.
                If mProfile = True Or iJPct > 0 Or sEmergency = True Or sEmergency2 = True Then
                    If glPitchersDB(.MainID).sName <> "" Then 'short term workaround
                        mFound = mFound
                    End If
                    mFound += 1
                    ReDim Preserve mFoundID(mFound), mFoundIP(mFound), mFoundwOBA(mFound), mFoundGA(mFound), mFoundJPct(mFound)
                    mFoundID(mFound) = sP : mFoundIP(mFound) = iIP
                    mFoundGA(mFound) = iGA : mFoundJPct(mFound) = iJPct
                    mFoundwOBA(mFound) = fGetwOBA(sP)
                End If
            End If
        End With
    End Sub
    ''' <summary>
    ''' Loogy-list variant of AddProfilePitcher. It logs the pitcher with his hand prefix, platoon
    ''' mark and every rejection reason, and it rejects the team closer in all situations. Accepted
    ''' pitchers get a weight equal to their IP budget.
    ''' </summary>
    Public Sub AddProfileLoogy(ByVal sP As Integer)
        'Special code for the loogy profile list
        With glGame(glData.RTSGame).glTeam(mPT).PitchRoster(sP)
            Dim bC As Boolean
            Dim iIP As Integer, iGA As Integer
            Dim iJPct As Single
            Dim sName As String = ""
            Select Case .Throws
                Case 1 : sName = "R: "
                Case 2 : sName = "L: "
                Case 3 : sName = "B: "
            End Select
            sName += .cName & " " & .sName
            Select Case mSituation
                Case cSetup, cSetup8, cSetup9, cSetup10
                    If glPitchersDB(.id).Profile.Platoon <> 0 Then
                        sName &= " (P)"
                    End If
            End Select
            bC = True
            If .InGame = True Then
                bC = False : sName &= " X-In Game"
            End If
            If fCanRelieve(.id, mPT) = False Then
                bC = False : sName &= " X-On B"
            End If
            If fAmICloser(sP) = True Then
                bC = False : sName &= " X-Closer"
            End If
            If mForceHand > 0 Then
                If .Throws <> mForceHand And .Switch = False Then
                    bC = False : sName &= " X-Forced Hand"
                End If
            End If

            OutputToProfileCheck(sName)

            If bC = True Then
                iIP = fGetIP_New(.id)
                iGA = fGetGA_New(.id)
                iJPct = iIP
                mFound += 1
                ReDim Preserve mFoundID(mFound), mFoundIP(mFound), mFoundwOBA(mFound), mFoundGA(mFound), mFoundJPct(mFound)
                mFoundID(mFound) = sP : mFoundIP(mFound) = iIP
                mFoundGA(mFound) = iGA : mFoundJPct(mFound) = iJPct
                mFoundwOBA(mFound) = fGetwOBA(sP)
            End If

        End With
    End Sub
    ''' <summary>
    ''' Adds one profile-list pitcher after logging him with a hand prefix, a (P) mark for platoon
    ''' pitchers in setup situations, and each reason he is rejected. The reasons are: in the game,
    ''' unable to relieve, the team closer outside the cCloser situation, or off the forced hand.
    ''' The weight is the IP budget, since profile choices follow list order rather than a draw.
    ''' </summary>
    Public Sub AddProfilePitcher(ByVal sP As Integer)

        With glGame(glData.RTSGame).glTeam(mPT).PitchRoster(sP)
            Dim bC As Boolean
            Dim iIP As Integer, iGA As Integer
            Dim iJPct As Single
            Dim sName As String = ""
            Select Case .Throws
                Case 1 : sName = "R: "
                Case 2 : sName = "L: "
                Case 3 : sName = "B: "
            End Select
            sName += .cName & " " & .sName
            Select Case mSituation
                Case cSetup, cSetup8, cSetup9, cSetup10
                    If glPitchersDB(.id).Profile.Platoon <> 0 Then
                        sName &= " (P)"
                    End If
            End Select
            bC = True
            If .InGame = True Then
                bC = False : sName &= " X-In Game"
            End If
            If fCanRelieve(.id, mPT) = False Then
                bC = False : sName &= " X-On B"
            End If
            If fAmICloser(sP) = True And mSituation <> cCloser Then
                bC = False : sName &= " X-Closer"
            End If
            ' The fixed year-and-surname exclusion rejects that pitcher silently, with no X-
            ' reason in the log.
            If .Year = 1930 And .sName = "Mosolf" Then bC = False
            If mForceHand > 0 Then
                If .Throws <> mForceHand And .Switch = False Then
                    bC = False : sName &= " X-Forced Hand"
                End If
            End If
            If .sName = "Mosolf" And .Year = 1930 Then bC = False
            OutputToProfileCheck(sName)
            If bC = True Then
                iIP = fGetIP_New(.id)
                iGA = fGetGA_New(.id)
                iJPct = iIP
                mFound += 1
                ReDim Preserve mFoundID(mFound), mFoundIP(mFound), mFoundwOBA(mFound), mFoundGA(mFound), mFoundJPct(mFound)
                mFoundID(mFound) = sP : mFoundIP(mFound) = iIP
                mFoundGA(mFound) = iGA : mFoundJPct(mFound) = iJPct
                mFoundwOBA(mFound) = fGetwOBA(sP)
            End If

        End With
    End Sub
    ''' <summary>
    ''' Estimates the wOBA a pitcher allows, in thousandths, from his Real_T counters. It divides a
    ''' weighted on-base total by Real_T(18), using 0.34 when that count is 0; cPull and cCloser
    ''' serve here only as indexes 11 and 12. Below 150 in Real_T(8), the rate is blended toward
    ''' 0.34: Real_T(8) of 50 and a raw 0.40 give (34 + 20) / 150 = 0.36, returned as 360. iT
    ''' selects another team's roster.
    ''' </summary>
    Public Function fGetwOBA(ByVal sP As Integer, Optional ByVal iT As Integer = -1) As Integer
        'It took this code out of old pitcher_stuff, removed the formula that I rarely use for offense.
        'Taken from AI_SubPitcher
        'Called from AddPitcherNP
        Dim wOBA As Integer
        Dim TOB As Single, TRS As Single
        Dim TSB As Integer      'Total bases on balls
        Dim iT2 As Integer = mPT
        If iT > -1 Then iT2 = iT
        With glPitchersDB(glGame(glData.RTSGame).glTeam(iT2).PitchRoster(sP).MainID)
            TSB = .Stats.Real_T(9) - .Stats.Real_T(cPull)
            TOB = (.Stats.Real_T(cCloser) - .Stats.Real_T(14)) * 0.72  'subtract out sac flys, then 0.72 to put hits/errors on base
            TOB += (.Stats.Real_T(16) * 0.75)  'Add in HBP, 0.75 to put on base
            TOB += TSB
            TOB += (.Stats.Real_T(cPull) * 1.95) 'Be nice to add some extra bases for doubles later (Or not)

            TRS = .Stats.Real_T(18)
            Dim tBA As Single
            If TRS = 0 Then
                tBA = 0.34
            Else
                tBA = TOB / TRS
            End If

            If .Stats.Real_T(8) < 150 Then tBA = ((0.34 * (150 - .Stats.Real_T(8))) + (tBA * .Stats.Real_T(8))) / 150

            wOBA = Int(tBA * 1000)
        End With

        Return wOBA
    End Function
    Public Function fAmICloserBlocked(ByVal sP As Integer) As Boolean
        Dim bR As Boolean = False
        Dim i As Integer
        Dim iOuts, iG, iGS, iIP, iSV As Integer
        'Figure out it The candidate has a bunch of saves
        'Take outs Ipo from the season, and convert to 0.6% out of the IP

        If glTeamsDB(glGA(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).id).Closer(0) > 0 Then
            For i = 0 To 5
                If glTeamsDB(glGA(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).id).Closer(i) = glGA(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).PitchRosterID(sP) Then
                    iOuts = glPitchersDB(glGame(glData.RTSGame).glTeam(1 - glGame(glData.RTSGame).Bat).PitchRoster(sP).MainID).Stats.Real_T(7)
                    iG = glPitchersDB(glGame(glData.RTSGame).glTeam(1 - glGame(glData.RTSGame).Bat).PitchRoster(sP).MainID).Stats.Real_T(3)
                    iGS = iOuts / 0.75
                    iIP = iG - iGS
                    iSV = iIP / iG * 100
                    bR = True
                    If iSV > 0 Then
                        Select Case iSV
                            Case Is <= 10
                                If fGetSave8() = True Then bR = False
                            Case Is <= 20
                                If fGetSave8() = True Then bR = False
                                If fGetLead() > -1 And fGetLead() < 3 And glGA(glData.RTSGame).inn_2020 > glGA(glData.RTSGame).NoInns - 2 Then
                                    bR = False
                                End If
                            Case Else
                                If fGetSave8() = True Then bR = False
                                If System.Math.Abs(fGetLead()) < 2 And glGA(glData.RTSGame).inn_2020 > glGA(glData.RTSGame).NoInns - 2 Then
                                    bR = False
                                End If
                                If System.Math.Abs(fGetLead()) = 0 And glGA(glData.RTSGame).inn_2020 = glGA(glData.RTSGame).NoInns - 2 Then bR = False
                        End Select
                    Else
                        bR = True
                    End If
                    If glGA(glData.RTSGame).inn_2020 < glGA(glData.RTSGame).NoInns - 1 Then bR = True
                    Exit For
                End If
            Next i
        Else 'No closer set, well make sure sP is not closer
            If glPitchersDB(glGame(glData.RTSGame).glTeam(1 - glGame(glData.RTSGame).Bat).PitchRoster(sP).MainID).Closer = True Then
                iOuts = glPitchersDB(glGame(glData.RTSGame).glTeam(1 - glGame(glData.RTSGame).Bat).PitchRoster(sP).MainID).Stats.Real_T(7)
                iG = glPitchersDB(glGame(glData.RTSGame).glTeam(1 - glGame(glData.RTSGame).Bat).PitchRoster(sP).MainID).Stats.Real_T(3)
                iGS = iOuts / 0.67
                iIP = iG - iGS
                iSV = iIP / iG * 100
                bR = True
                If iSV > 0 Then
                    Select Case iSV
                        Case Is <= 10
                            If fGetSave8() = True Then bR = False
                        Case Is <= 20
                            If fGetSave8() = True Then bR = False
                            If fGetLead() > -1 And fGetLead() < 3 And glGA(glData.RTSGame).inn_2020 > glGA(glData.RTSGame).NoInns - 2 Then
                                bR = False
                            End If
                        Case Else
                            If fGetSave8() = True Then bR = False
                            If System.Math.Abs(fGetLead()) < 3 And glGA(glData.RTSGame).inn_2020 > glGA(glData.RTSGame).NoInns - 2 Then
                                bR = False
                            End If
                            If System.Math.Abs(fGetLead()) = 0 And glGA(glData.RTSGame).inn_2020 = glGA(glData.RTSGame).NoInns - 2 Then bR = False
                    End Select
                Else
                    bR = True
                End If
                If glGA(glData.RTSGame).inn_2020 < glGA(glData.RTSGame).NoInns - 1 Then bR = True
            End If
        End If

        bR = False 'Note:  Updated 03/25/2021

        Return bR
    End Function
    ''' <summary>
    ''' Save-style test for the fielding team, False before inning NoInns-1; iBases is 2 plus one
    ''' per occupied base. It is True when the fielding team leads and either the lead is under 4
    ''' with no outs or the lead minus iBases is below 1. Example: a 3-run lead with runners on
    ''' first and second gives 3 - 4 = -1, so True; a 5-run lead with the bases empty gives 3, so
    ''' False.
    ''' </summary>
    Public Function fGetSave8() As Boolean
        Dim bSave As Boolean = False
        Dim iBases As Integer
        Dim b As Integer = 1 - glGame(glData.RTSGame).Bat
        If glGA(glData.RTSGame).inn_2020 < glGA(glData.RTSGame).NoInns - 1 Then Return False

        iBases = 2
        If glGame(glData.RTSGame).Bases(1) > 0 Then iBases += 1
        If glGame(glData.RTSGame).Bases(2) > 0 Then iBases += 1
        If glGame(glData.RTSGame).Bases(3) > 0 Then iBases += 1
        If glGA(glData.RTSGame).Team(b).Score > glGA(glData.RTSGame).Team(1 - b).Score Then
            If glGA(glData.RTSGame).Team(b).Score - glGA(glData.RTSGame).Team(1 - b).Score < 4 And glGame(glData.RTSGame).Outs = 0 Then
                bSave = True
            End If
            Dim iSavePoints As Integer
            iSavePoints = glGA(glData.RTSGame).Team(b).Score - glGA(glData.RTSGame).Team(1 - b).Score - iBases
            If iSavePoints < 1 Then bSave = True
        End If
        Return bSave
    End Function
    ''' <summary>
    ''' Counts the team's games in order from Games(1), up to the count in Games(0) or the first 0
    ''' entry. A game counts when it is not archived and the pitcher's INJ value for it is below 1.
    ''' In the playoffs or an exhibition season, the pitcher's own Games total is returned instead.
    ''' </summary>
    Public Function fGetGA_New(ByVal sP As Integer) As Integer
        'Taken from AI_Sub
        'Called from AddPitcherNP
        'I gave up on GP scale and games played is just games played.
        Dim R As Integer = 0
        Dim i As Integer
        'and find out how many games the team has played
        'and remove archived games if this is for trading (AI)
        For i = 1 To glTeamGamesDB(glGA(glData.RTSGame).Team(mPT).id).Games(0)
            If glTeamGamesDB(glGA(glData.RTSGame).Team(mPT).id).Games(i) = 0 Then Exit For
            If glScheduleDB(glTeamGamesDB(glGA(glData.RTSGame).Team(mPT).id).Games(i)).Archived = False Then  'New comparison
                If glPitchersDB(sP).Profile.INJ(i, 0) < 1 Then R += 1
            End If
        Next i
        If glMiscDB.Playoff = True Or glSeasonOptions.Exhibition = True Then R = glPitchersDB(sP).Games
        Return R
    End Function
    ''' <summary>
    ''' Returns the pitcher's innings budget in outs, clamped to 0..1000. The base is his ScaleIP;
    ''' for non-profile teams, the outs credited to starts (Real_T(4) or ScaleGS, times Start, times
    ''' 3, with ScaleGS taking precedence) are subtracted. The budget is then scaled to Usage_Games
    ''' in a regular non-exhibition season and to TradePct when that is set.
    ''' </summary>
    Public Function fGetIP_New(ByVal sP As Integer) As Integer
        ' TEST CODE --- Uniform into of now
        Dim i As Integer
        Dim iPS As Integer
        ' Finds this team's slot among the pitcher's six team links to read the outs already used;
        ' a pitcher with no link keeps 0 used.
        For i = 0 To 5
            If glUIDDB(glPitchersDB(sP).UID).TeamPT(i) = glGA(glData.RTSGame).Team(mPT).id Then
                iPS = glUIDDB(glPitchersDB(sP).UID).TeamPS(i)
                Exit For
            End If
        Next i
        Dim iIP As Integer
        If iPS > 0 Then iIP = glPTStatsP(iPS).Data(cPull, 0, 0)
        'Now reduce Career IP by GS *  IP+?
        Dim sOutsStart As Integer
        Dim sOutsGS As Integer = glPitchersDB(sP).Profile.ScaleIP
        If glPitchersDB(sP).Stats.Real_T(4) > 0 And mProfile = False Then sOutsStart = glPitchersDB(sP).Stats.Real_T(4) * glPitchersDB(sP).Start * 3
        If glPitchersDB(sP).Profile.ScaleGS > 0 And mProfile = False Then sOutsStart = glPitchersDB(sP).Profile.ScaleGS * glPitchersDB(sP).Start * 3
        sOutsGS -= sOutsStart
        If glMiscDB.Playoff = False Then
            If glSeasonOptions.Exhibition = False Then
                'Adjust for games played
                If glSeasonOptions.Usage_Games > 0 Then
                    ' The budget is divided by the pitcher's Games and multiplied by Usage_Games;
                    ' for example, 300 / 150 * 75 gives 150.
                    sOutsGS = System.Math.Round(System.Math.Round(sOutsGS / glPitchersDB(sP).Games * glSeasonOptions.Usage_Games, 0))
                End If
            End If
        End If
        ' TradePct works as a percentage, so 40 turns 300 outs into 120.
        If glPitchersDB(sP).TradePct > 0 Then sOutsGS = sOutsGS / 100 * glPitchersDB(sP).TradePct
        ' Profile teams get the whole budget; others get what is left after usage, raised by 15
        ' percent. Example: a budget of 300 with 100 used gives 230.
        If mProfile = True Then
            iIP = sOutsGS
        Else
            iIP = (sOutsGS - iIP) * 1.15  'So we don't ignore starters
        End If
        If iIP < 0 Then iIP = 0
        If iIP > 1000 Then iIP = 1000
        Return iIP
    End Function
    ''' <summary>
    ''' Confirmation for a bullpen change. Auto and auto-continue games accept at once; otherwise
    ''' the dialog appears only when the user asked to confirm all AI moves or bullpen moves, and
    ''' its answer comes back through glData.AIConfirm.
    ''' </summary>
    Public Function AIConfirmBP(ByVal sP As Integer) As Boolean
        Dim b As Boolean = True
        If glGame(glData.RTSGame).Auto = True Or glGame(glData.RTSGame).AutoContinue = True Then Return b
        If glUserOptions.AIConfirmALL = True Or glUserOptions.AIConfirmBP = True Then
            ShowConfirmBP(sP)
            b = glData.AIConfirm
        End If
        Return b
    End Function
    ''' <summary>
    ''' Unlike the other confirmations, this one clears AIConfirm first and shows its dialog
    ''' whenever the game is not automatic, without checking any user option.
    ''' </summary>
    Public Function AIConfirmPitcherBat() As Boolean
        Dim b As Boolean = True
        glData.AIConfirm = False
        If glGame(glData.RTSGame).Auto = True Or glGame(glData.RTSGame).AutoContinue = True Then Return b
        ShowConfirmPitcher()
        b = glData.AIConfirm
        Return b
    End Function
    ''' <summary>
    ''' Pinch-hitter confirmation with the same auto and option rules as AIConfirmBP.
    ''' </summary>
    Public Function AIConfirmPH(ByVal sP As Integer) As Boolean
        Dim b As Boolean = True
        If glGame(glData.RTSGame).Auto = True Or glGame(glData.RTSGame).AutoContinue = True Then Return b
        If glUserOptions.AIConfirmALL = True Or glUserOptions.AIConfirmPH = True Then
            ShowConfirmPH(sP)
            b = glData.AIConfirm
        End If
        Return b
    End Function
    ''' <summary>
    ''' Pinch-runner confirmation with the same rules; iBase is passed to the dialog.
    ''' </summary>
    Public Function AIConfirmPR(ByVal sP As Integer, ByVal iBase As Integer) As Boolean
        Dim b As Boolean = True
        If glGame(glData.RTSGame).Auto = True Or glGame(glData.RTSGame).AutoContinue = True Then Return b
        If glUserOptions.AIConfirmALL = True Or glUserOptions.AIConfirmPR = True Then
            ShowConfirmPR(sP, iBase)
            b = glData.AIConfirm
        End If
        Return b
    End Function
    ''' <summary>
    ''' Records a pitching change for the fielding team and applies it through
    ''' Game_Subs.MakeActualSubs. A 0 roster index (Nothing for an Integer) leaves at once with the
    ''' default False; otherwise the result is True. sCanDS runs DoubleSwitch first, and mPT is
    ''' recomputed after it.
    ''' </summary>
    Public Function fMakeSub_JT(ByVal sP As Integer, ByVal sCanDS As Boolean) As Boolean
        'Called from AI (AI_Sub module), Game (GameButtons module), Commentary Module (OT) (T2_Results_33
        'Calls get_pitchbat
        'Called from subpitcher,
        'AI_Emergency, empire,
        ' testvars_unknown, finddefensiveswitch, pinchrunner, checkswitch
        If sP = Nothing Then Exit Function
        Dim iR As Boolean = True
        If sCanDS = True Then
            DoubleSwitch()
        End If
        mPT = 1 - glGame(glData.RTSGame).Bat

        ' The outgoing pitcher is taken from the id of the current PitchStats entry, a roster
        ' index, even though the variable is named Batter.
        Dim Batter As Integer = glGA(glData.RTSGame).Team(mPT).PitchStats(glGame(glData.RTSGame).Team(mPT).PitcherUp).id
        With glGame(glData.RTSGame).Team(mPT)
            ' A pitching change is code 30 followed by four two-digit fields: inning, outgoing
            ' pitcher, incoming pitcher and batting slot. Right("00" & x, 2) pads 5 to 05 and
            ' keeps only the last two digits, so each value must stay below 100. The same record
            ' goes to the team string and to this play's per-team string, and SubPosted gains one
            ' 0 per record.
            .Subs &= "30" & Right("00" & Format(glGA(glData.RTSGame).inn_2020, ""), 2) 'Code for pitcher sub
            .Subs &= Right("00" & Format(Batter, ""), 2)                       'Send own pitcher away
            .Subs &= Right("00" & Format(sP, ""), 2)                           'Starts in char out pitcher
            .Subs &= Right("00" & Format(glGame(glData.RTSGame).Team(mPT).PitcherSlot, ""), 2) 'Batting spot in the lineup
        End With
        'games 4.6.6
        With glGame(glData.RTSGame).ThisPBP
            .Subs(mPT) &= "30" & Right("00" & Format(glGA(glData.RTSGame).inn_2020, ""), 2) 'Code for pitcher sub
            .Subs(mPT) &= Right("00" & Format(Batter, ""), 2)                       'Send own pitcher away
            .Subs(mPT) &= Right("00" & Format(sP, ""), 2)                           'Starts in char out pitcher
            .Subs(mPT) &= Right("00" & Format(glGame(glData.RTSGame).Team(mPT).PitcherSlot, ""), 2) 'Batting spot in the lineup
        End With
        glGame(glData.RTSGame).Team(mPT).SubPosted &= "0"

        ' Without a DH, the pitcher also enters the batting order: code 40 with the inning, the
        ' incoming pitcher's batting-roster index from fGetPitchBat_JT, the pitcher slot and a
        ' fixed 01 flag, plus another SubPosted marker.
        If glGA(glData.RTSGame).Team(mPT).DH = 0 Then 'Sub him for a pinch hitter (for now)
            With glGame(glData.RTSGame).Team(mPT)
                .Subs &= "40" & Right("00" & Format(glGA(glData.RTSGame).inn_2020, ""), 2)  'Pinch hitter code and inning
                .Subs &= Right("00" & Format(fGetPitchBat_JT(sP), ""), 2)            ' Batter subbing out
                .Subs &= Right("00" & Format(glGame(glData.RTSGame).Team(mPT).PitcherSlot, ""), 2) 'Send pitcher to this spot in lineup
                .Subs &= Right("00" & Format("1", ""), 2)                          ' 1 if not subject to triple switch rule
            End With
            glGame(glData.RTSGame).Team(mPT).SubPosted &= "0"
        End If

        Game_Subs.MakeActualSubs(mPT)
        Return iR
    End Function
    ''' <summary>
    ''' Finds the batting-roster index whose UIDS string equals the given pitcher's on team iT, or 0
    ''' when he has no batting entry; the one-argument overload does the same for mPT.
    ''' </summary>
    Public Function fGetPitchBat_JT(ByVal sBestP As Integer, ByVal iT As Integer) As Integer
        'Taken from AI   20190301
        'Called from make_sub
        Dim iR As Integer = 0
        Dim i As Integer
        Dim pID, bID As String
        pID = glGame(glData.RTSGame).glTeam(iT).PitchRoster(sBestP).UIDS
        For i = 1 To glGame(glData.RTSGame).glTeam(iT).BatRoster.Count - 1
            bID = glGame(glData.RTSGame).glTeam(iT).BatRoster(i).UIDS
            If bID = pID Then iR = i : Exit For
        Next i
        Return iR
    End Function
    Public Function fGetPitchBat_JT(ByVal sBestP As Integer) As Integer
        'Taken from AI   20190301
        'Called from make_sub
        Dim iR As Integer = 0
        Dim i As Integer
        Dim pID, bID As String
        pID = glGame(glData.RTSGame).glTeam(mPT).PitchRoster(sBestP).UIDS
        For i = 1 To glGame(glData.RTSGame).glTeam(mPT).BatRoster.Count - 1
            bID = glGame(glData.RTSGame).glTeam(mPT).BatRoster(i).UIDS
            If bID = pID Then iR = i : Exit For
        Next i
        Return iR
    End Function
    ''' <summary>
    ''' Chooses the hand to face the coming batters, using a forced hand as it is. Otherwise each
    ''' hand gets a weighted wOBA of the next four batters, wrapping past 9 to 1. The weights are
    ''' 0.30/0.29/0.29/0.12 with none out, 0.44/0.44/0.12 with one out and 0.85/0.15 with two, and
    ''' profile teams always use the no-out weights. bID collects batting sides (R, L, S) and is
    ''' trimmed to the batters weighted.
    ''' </summary>
    Public Sub GetSetupHand()
        Dim i As Integer
        Dim iPOut(2) As Integer
        Dim fPA() As Single
        Dim Temp As Single
        Dim bID As String = ""
        Dim p2, p3, iHa As Integer
        Dim iHand(2) As Integer

        If mForceHand > 0 Then
            mSetupHand = mForceHand
            Select Case mSetupHand
                Case 1 : mSetup = "- RIGHT FORCED"
                Case 2 : mSetup = "- LEFT FORCED"
            End Select
            If mProfile = True Then OutputToProfileCheck(mSetup)
            Exit Sub
        End If

        mSetupHand = 0
        For iHa = 1 To 2
            ReDim fPA(3)
            For i = 0 To 3
                p3 = glGame(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).BatterUp + i
                If p3 > 9 Then p3 = p3 - 9
                p2 = glGame(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).Lineup(p3)
                p2 = glGA(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).BatStats(p2).id
                If iHa = 1 Then
                    Select Case glGame(glData.RTSGame).glTeam(glGame(glData.RTSGame).Bat).BatRoster(p2).Bats
                        Case 1 : bID &= "R"
                        Case 2 : bID &= "L"
                        Case 3 : bID &= "S"
                        Case Else : bID = bID
                    End Select
                End If
                fPA(i) = AI_wOBA.fGetwOBA_B(glGame(glData.RTSGame).Bat, p2, True, False, iHa)
            Next i

            Dim iOut As Integer = glGame(glData.RTSGame).Outs
            If mProfile = True Then iOut = 0
            Select Case iOut
                Case 0 '         Pct in each spot
                    Temp = fPA(0) * 0.3
                    Temp += (fPA(1) * 0.29)
                    Temp += (fPA(2) * 0.29)
                    Temp += (fPA(3) * 0.12)
                Case 1
                    Temp = fPA(0) * 0.44
                    Temp += (fPA(1) * 0.44)
                    Temp += (fPA(2) * 0.12)
                    If iHa = 1 Then bID = Left(bID, 3)
                Case 2
                    Temp = fPA(0) * 0.85
                    Temp += (fPA(1) * 0.15)
                    If iHa = 1 Then bID = Left(bID, 2)
            End Select
            ' Example with no outs: batter values .300, .350, .320 and .280 give .3179, stored as
            ' 318.
            iPOut(iHa) = System.Math.Round(Temp * 1000, 0)
        Next iHa


        mSetupHand = 0
        ' A hand is required only when the two totals differ by more than 14 points, and the hand
        ' with the lower total wins: 2 unless hand 1 is lower. Example: 318 against 340 differ by
        ' 22, so hand 1.
        If System.Math.Abs(iPOut(1) - iPOut(2)) > 14 Then
            mSetupHand = 2 'Initialize to left handed
            If iPOut(1) < iPOut(2) Then mSetupHand = 1   'Now see if another hitter is better
        End If
        mSetup = Format(iPOut(1), "") & " v " & Format(iPOut(2), "") & " facing " & bID
        Select Case mSetupHand
            Case 1 : mSetup &= " - RIGHT CRITICAL"
            Case 2 : mSetup &= " - LEFT CRITICAL"
        End Select
        If mProfile = True Then OutputToProfileCheck(mSetup)
    End Sub
    ''' <summary>
    ''' Non-profile setup pick. With a score margin of 0 to 4 it walks the candidates from the best
    ''' wOBA down, otherwise from the bottom up, taking the first pitcher who matches mSetupHand. If
    ''' none fits, it takes the first candidate in walking order, and the direction is appended to
    ''' mSetup for the trace.
    ''' </summary>
    Public Sub FindSetupNP()
        'Calls GetSetupHand
        'Calls add_random
        Dim i, iHand, iStart, iStop, iStep As Integer
        GetSetupHand()
        If mForceHand > 0 Then mSetupHand = mForceHand
        Dim iD As Integer = System.Math.Abs(glGA(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).Score - glGA(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).Score)
        If iD >= 0 And iD <= 4 Then
            iStart = 1 : iStop = mFound : iStep = 1 'TB to BU
        Else
            iStart = mFound : iStop = 1 : iStep = -1 'WE BU to TB
        End If
        For i = iStart To iStop Step iStep
            iHand = glGame(glData.RTSGame).glTeam(mPT).PitchRoster(mFoundID(i)).Throws
            If glGame(glData.RTSGame).glTeam(mPT).PitchRoster(mFoundID(i)).Switch = True Then iHand = mSetupHand
            If iHand = mSetupHand Or mSetupHand = 0 Then
                mPitcherIN = mFoundID(i)
                If mFoundJPct(i) <= 0 Then mPitcherIN = mPitcherIN
                Exit For
            End If
        Next i
        If mPitcherIN = 0 Then
            mPitcherIN = mFoundID(iStart)
            If mFoundJPct(iStart) <= 0 Then mPitcherIN = mPitcherIN
        End If
        If iStep = 1 Then
            mSetup &= " - TOP-DOWN"
        Else
            mSetup &= " - BOTTOM-UP"
        End If
    End Sub
    ''' <summary>
    ''' Profile setup pick using the same direction rule as FindSetupNP, but candidates keep profile
    ''' order. A pitcher whose Platoon flag is not 1 is taken as soon as he is reached; platoon
    ''' pitchers are taken only when their hand matches mSetupHand or no hand is needed. The reason
    ''' is added to sWhich and logged.
    ''' </summary>
    Public Sub FindProfileSetup()
        'Calls GetSetupHand
        'Calls add_random
        Dim i, iHand, iStart, iStop, iStep As Integer
        Dim sWhich As String = ""
        GetSetupHand()

        If mForceHand > 0 Then mSetupHand = mForceHand
        Dim iD As Integer = System.Math.Abs(glGA(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).Score - glGA(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).Score)
        If iD >= 0 And iD <= 4 Then
            iStart = 1 : iStop = mFound : iStep = 1 'TB to BU
            sWhich = "(Top to Bottom)"
        Else
            iStart = mFound : iStop = 1 : iStep = -1 'WE BU to TB
            sWhich = "(Bottom to Top)"
        End If
        'Pick Left or Right
        For i = iStart To iStop Step iStep
            With glGame(glData.RTSGame).glTeam(mPT).PitchRoster(mFoundID(i))
                iHand = .Throws
                Dim bP As Boolean = glPitchersDB(.id).Profile.Platoon = 1
                If .Switch = True Then iHand = mSetupHand
                If bP = False Then
                    mPitcherIN = mFoundID(i) : sWhich &= " (Best-Not Platooned)" : Exit For
                End If

                If iHand = mSetupHand Or mSetupHand = 0 Then
                    mPitcherIN = mFoundID(i)
                    If mSetupHand = 0 Then
                        sWhich &= " (Best-No Platoon Situation)"
                    Else
                        sWhich &= " (Platooned Choice)"
                    End If
                    Exit For
                End If
            End With
        Next i
        ' With no candidates the walk does nothing and mPitcherIN stays 0; otherwise the first
        ' candidate in walking order is the fallback.
        If mPitcherIN = 0 And mFound > 0 Then
            mPitcherIN = mFoundID(iStart)
            sWhich &= " (Best Available)"
            If mFoundJPct(iStart) <= 0 Then mPitcherIN = mPitcherIN
        End If
        If mProfile = True Then
            OutputToProfileCheck(sWhich)
        Else
            mProfile = mProfile
        End If
    End Sub
    ''' <summary>
    ''' With an absolute mLead of 4 or less the first candidate is used, otherwise the last; in
    ''' profile searches this is the first or last eligible pitcher in list order. Callers reach
    ''' this only with two or more candidates.
    ''' </summary>
    Public Sub FindNonSetup()
        Dim sWhich As String = ""

        Dim iD As Integer = System.Math.Abs(mLead)
        If iD >= 0 And iD <= 4 Then
            mPitcherIN = mFoundID(1)
            sWhich = "(Top to Bottom)"
        Else
            mPitcherIN = mFoundID(mFound)
            sWhich = "(Bottom to Top)"
        End If
        OutputToProfileCheck(sWhich)
    End Sub
    ''' <summary>
    ''' Writes a separator block around one line showing the inning, the stored lead, a fresh
    ''' fGetLead and the situation name, with ProfileHold lowered for that line and restored
    ''' afterwards; cSetup9 is labelled Closer 9.
    ''' </summary>
    Public Sub OutputSituation()
        Dim sText As String, SitText As String
        Dim i, iPT As Integer
        Dim bHold As Boolean
        With glGA(glData.RTSGame)
            'Situation

            'Difference
            SitText = ""
            Select Case mSituation
                Case cMopUp : SitText = "Mopup"
                Case cLong : SitText = "Long"
                Case cMiddle : SitText = "Middle"
                Case cSetup : SitText = "Setup 7"
                Case cSetup8 : SitText = "Setup 8"
                Case cSetup9 : SitText = "Closer 9"
                Case cSetup10 : SitText = "Setup 10"
                Case cCloser : SitText = "Closer"
            End Select
            sText = ""

            OutputToProfileCheck(sText)
            OutputToProfileCheck(sText)
            bHold = glData.ProfileHold
            glData.ProfileHold = False
            OutputToProfileCheck("Inn: " & Format(.inn_2020, "") & ", Lead: " & Format(mLead, "") & ", F-sL: " & Format(fGetLead(), "") & ", Situation: " & SitText)

            glData.ProfileHold = bHold
            OutputToProfileCheck(sText)
        End With
    End Sub
    ''' <summary>
    ''' Same output as OutputSituation, used on the loogy path, but with no label for cCloser.
    ''' </summary>
    Public Sub OutputLoogySituation()
        Dim sText As String, SitText As String
        Dim i, iPT As Integer
        Dim bHold As Boolean
        With glGA(glData.RTSGame)
            'Situation

            'Difference
            SitText = ""
            Select Case mSituation
                Case cMopUp : SitText = "Mopup"
                Case cLong : SitText = "Long"
                Case cMiddle : SitText = "Middle"
                Case cSetup : SitText = "Setup 7"
                Case cSetup8 : SitText = "Setup 8"
                Case cSetup9 : SitText = "Closer 9"
                Case cSetup10 : SitText = "Setup 10"
            End Select
            sText = ""

            OutputToProfileCheck(sText)
            OutputToProfileCheck(sText)
            bHold = glData.ProfileHold
            glData.ProfileHold = False
            OutputToProfileCheck("Inn: " & Format(.inn_2020, "") & ", Lead: " & Format(mLead, "") & ", F-sL: " & Format(fGetLead(), "") & ", Situation: " & SitText)

            glData.ProfileHold = bHold
            OutputToProfileCheck(sText)
        End With
    End Sub
    ''' <summary>
    ''' Writes one trace line through OutPut.outText with ProfileHold lowered, then restores the
    ''' caller's ProfileHold value; an empty text is written as a row of 84 equals signs.
    ''' </summary>
    Public Sub OutputToProfileCheck(ByVal Text As String)
        'This is output so it only outputs when I want it to during the profile when I'm not using the profile
        Dim i As Integer
        Dim bHold As Boolean = glData.ProfileHold
        glData.ProfileHold = False
        If Text = "" Then
            For i = 1 To 84 : Text &= "=" : Next i
            OutPut.outText(Text)
        Else
            OutPut.outText(Text)
        End If

        glData.ProfileHold = bHold
    End Sub
    ''' <summary>
    ''' Logs the chosen pitcher's name and the stored Pitcher_Role for profile teams only; it reads
    ''' mPitcherIN and mPT, so it must follow the role assignment.
    ''' </summary>
    Public Sub OutPutProfileSelected()
        If mProfile = True Then OutputToProfileCheck("SELECTED: " & glPitchersDB(glGame(glData.RTSGame).glTeam(mPT).PitchRoster(mPitcherIN).id).sName & ", Role: " & Format(glGame(glData.RTSGame).glTeam(mPT).Pitcher_Role, ""))
    End Sub
End Module
