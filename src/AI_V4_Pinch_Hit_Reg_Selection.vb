' Decides whether to send a pinch hitter up for the team now batting, picks him and makes the
' change. AI_Get_Pinch_Hitter_V4 drives the flow. GetPHList fills the module-level bench rankings
' by OBP, SLG and BA, GetLUList fills matching threshold lists for the lineup batters considered,
' and fPHFieldPos may veto the move on defensive grounds. SetCriticalSubs or SetNonCriticalSubs
' then compares the two sets of lists and leaves a BatRoster index in mThisBatter, with
' EmergencyFind as a weighted random fallback for forced calls. The routines talk only through the
' module fields, so the list builders must run before the selectors, and in scenario mode
' Scenario_ShowPHLists must create the MG and MG1 grids before the selectors write into them.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Media

Module AI_V4_Pinch_Hit_Reg_Selection
    ''' <summary>
    ''' Bench table grid for scenario mode: Scenario_ShowPHLists replaces it with a nine-column grid
    ''' listing the bench ranking in columns 0 and 1, and the selector routines then add lineup
    ''' entries in columns 3 and 4 and replacements in columns 6 and 7 of that same grid.
    ''' </summary>
    Private MG1 As New Grid
    ''' <summary>
    ''' Heading grid for scenario mode. It is Nothing until Scenario_ShowPHLists creates it, so the
    ''' selectors that add their column labels to it depend on that routine having run first in the
    ''' same decision.
    ''' </summary>
    Private MG As Grid
    ''' <summary>
    ''' Veto code for the current decision. 0 allows a substitution, 1 is set by GetLUList when the
    ''' current batter's thresholds were forced to 100, and 2 to 4 come from fPHFieldPos; the entry
    ''' point shows the matching reason in scenario mode.
    ''' </summary>
    Private mNoSub As Integer = 0
    ''' <summary>
    ''' Bench rankings built by GetPHList. Each stat has three parallel arrays: BatRoster index,
    ''' adjusted stat and usage weight. They are used from index 1, with index 0 as a placeholder,
    ''' and each is sorted descending by its own stat, so the same position can hold different
    ''' players in different rankings.
    ''' </summary>
    Private mList_OBP() As Integer
    Private mList_OBP_Stat() As Single
    Private mList_SLG_Stat() As Single
    Private mList_SLG() As Integer
    Private mList_BA_Stat() As Single
    Private mList_BA() As Integer
    Private mList_OBP_Usage() As Single
    Private mList_SLG_Usage() As Single
    Private mList_BA_Usage() As Single
    ''' <summary>
    ''' Threshold rankings for the lineup batters GetLUList examined, as parallel index and stat
    ''' arrays from index 1; when more than one batter is examined each ranking is sorted descending
    ''' by its threshold.
    ''' </summary>
    Private mLU_OBP() As Integer
    Private mLU_OBP_Stat() As Single
    Private mLU_SLG_Stat() As Single
    Private mLU_SLG() As Integer
    Private mLU_BA_Stat() As Single
    Private mLU_BA() As Integer
    ''' <summary>
    ''' The same lineup entries and thresholds kept in batting order and never sorted, so entry 1 is
    ''' always the current batter; SetNonCriticalSubs reads only that entry.
    ''' </summary>
    Private mLU_Old() As Integer
    Private mLU_Old_SLG() As Single
    Private mLU_Old_OBP() As Single
    Private mLU_Old_BA() As Single
    ''' <summary>
    ''' Result of a selection: the BatRoster index of the chosen pinch hitter, or 0 when nobody was
    ''' picked.
    ''' </summary>
    Private mThisBatter As Integer
    Private mBand As Integer

    ''' <summary>
    ''' Comma-separated record built up field by field during one decision and handed to
    ''' Test_Output.TestOutputRegSub only after a confirmed substitution. Fields are added in this
    ''' order: situation, stat type, pitcher flag, the selector's lineup and replacement blocks, and
    ''' finally the hands.
    ''' </summary>
    Dim mTest As String = ""
    ''' <summary>
    ''' Runs one pinch-hit decision. bForce asks for a substitution even when normal rules would
    ''' decline it. Critical chooses the routine (1 critical, 2 normal, 3 usage, as the scenario
    ''' labels show). Type chooses the stat compared (1 OBP, 2 SLG, 3 BA).
    ''' </summary>
    Public Sub AI_Get_Pinch_Hitter_V4(bForce As Boolean, Critical As Integer, Type As Integer)
        ' Both results are reset so nothing from a previous decision leaks into this one;
        ' GetLUList and fPHFieldPos may set mNoSub again below.
        mNoSub = 0
        mThisBatter = 0
        mBand = fGetBand()
        ' The record opens with the inning, the fGetLead value, the outs and B followed by the
        ' base string, each ending in a comma.
        mTest = Format(glGA(glData.RTSGame).inn_2020, "") & "," & fGetLead() & "," & Format(glGame(glData.RTSGame).Outs, "") & ",B" & GetBaseString() & ","



        ' In scenario mode the chosen criterion and stat are first printed to the chart book as a
        ' heading for the report that follows.
        If glData.Scenario = True Then
            Dim tCriteria As String = ""
            Select Case Critical
                Case 1
                    tCriteria = "Critical: "
                    mTest = mTest & "C,"
                Case 2
                    tCriteria = "Normal: "
                    mTest = mTest & "N,"
                Case 3
                    tCriteria = "Usage: "
                    mTest = mTest & "U,"
            End Select

            Select Case Type
                Case 1
                    tCriteria = tCriteria & " OBP"

                Case 2
                    tCriteria = tCriteria & " SLG"

                Case 3
                    tCriteria = tCriteria & " BA"

            End Select
            ChartBookStraight(tCriteria)
        End If
        ' The stat label is appended in every mode, unlike the criterion letter above, which is
        ' added only in scenario mode.
        Select Case Type
            Case 1
                mTest = mTest & "OBP,"
            Case 2
                mTest = mTest & "SLG,"
            Case 3
                mTest = mTest & "BA,"
        End Select

        ' Order matters here. GetPHList fills the bench rankings, and GetLUList then fills the
        ' thresholds and may set mNoSub to 1. Scenario_ShowPHLists reads the finished bench
        ' rankings and creates the grids that the selectors later write into.
        GetPHList(Critical)
        GetLUList(Critical, bForce)

        If glData.Scenario = True Then Scenario_ShowPHLists(Critical, Type)
        ' Lineup maps the BatterUp slot to a BatStats index. pUp is that player's current fielding
        ' position, where 1 is the value the pitcher checks in this module use.
        Dim pBatting As Integer = glGame(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).Lineup(glGame(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).BatterUp)
        Dim pUp As Integer = glGA(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).BatStats(pBatting).Field.POS
        Dim pSDP As Boolean = False
        ' pSDP marks a batter in position 1 while the batting team's SitDownPitcher flag is set.
        If glGame(glData.RTSGame).SitDownPitcher(glGame(glData.RTSGame).Bat) = True And pUp = 1 Then pSDP = True

        ' The defensive check covers only batters playing positions 2 to 9. It runs when the call
        ' is non-critical, the lead is zero or more and there is no veto yet, or when Bat is 0, or
        ' when the inning is more than one before NoInns (inning 7 of 9 qualifies, inning 8 does
        ' not). The last two conditions can replace a veto of 1 set by GetLUList.
        If pUp > 1 And pUp < 10 And ((Critical <> 1 And fGetLead() >= 0 And mNoSub = 0) Or glGame(glData.RTSGame).Bat = 0 Or glGA(glData.RTSGame).inn_2020 < glGA(glData.RTSGame).NoInns - 1) Then
            mNoSub = fPHFieldPos(pUp)
            ' Code 2 means the best bench fielder is weaker than the batter. It only blocks the
            ' sub when the batting team leads; level or behind, it is cleared so the substitution
            ' can still go ahead.
            If mNoSub = 2 And fGetLead() <= 0 Then mNoSub = 0   'removed tie
        End If
        ' Pitcher flag field: P when the batter plays position 1, otherwise an empty field so the
        ' column count stays fixed.
        If pUp = 1 Then
            mTest = mTest & "P,"
        Else
            mTest = mTest & ","
        End If


        ' Any veto stops the substitution unless bForce is set; a forced call always goes on to
        ' selection, whatever mNoSub holds.
        If mNoSub > 0 And bForce = False Then

            If glData.Scenario = True Then
                Select Case mNoSub
                    Case 1
                        ChartBookStraight("No Sub - Batter Exceeds Stat Levels")
                    Case 2
                        ChartBookStraight("No Sub - Weakens Defensive Position")
                    Case 3
                        ChartBookStraight("No Sub - Catcher Depth Issue")
                    Case 4
                        ChartBookStraight("No Sub - No Defensive Sub Available")
                    Case 5
                        ChartBookStraight("No Sub - CG Rules")
                End Select
            End If

            If pSDP = True Then pSDP = True

        Else
            ' tBat is the name of the batter being replaced; only the scenario decision line uses
            ' it.
            Dim tBat As String = fGetFullName(fGetBatter(glGame(glData.RTSGame).Bat).UID)
            Dim tName As String = ""
            Dim pProfile As Boolean = False
            ' A team profile can nominate the pinch hitter directly. The stat-based routines run
            ' only when fGetProfilePH returns 0 or no profile is in use.
            If glTeamsDB(glGA(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).id).Profile.UseProfile = True Then
                mThisBatter = fGetProfilePH(bForce)
                pProfile = True
            End If
            ' Critical 1 compares up to three upcoming lineup batters against the bench, while 2
            ' and 3 compare only the current batter; any other value leaves mThisBatter at 0.
            If mThisBatter = 0 Then
                Select Case Critical
                    Case 1
                        SetCriticalSubs(Type)
                    Case 2, 3
                        SetNonCriticalSubs(Type)
                End Select
            End If

            Dim EmergencyActive As Boolean = False
            ' Forced calls that still have no candidate fall back to EmergencyFind.
            ' EmergencyActive records that this path was taken.
            If mThisBatter = 0 And bForce = True Then
                EmergencyFind()
                EmergencyActive = True
                If mThisBatter = 0 Then
                    mThisBatter = 0
                End If
            End If

            If (mThisBatter > 0) Then

                ' mThisBatter is a BatRoster index, so it is mapped to MainID before the player is
                ' looked up in glBattersDB.
                Dim pID As Integer = glGame(glData.RTSGame).glTeam(glGame(glData.RTSGame).Bat).BatRoster(mThisBatter).MainID
                    tName = fGetFullName(glBattersDB(pID).UID)

                    If glData.Scenario = True Then ChartBookStraight("Decision: Replace " & tBat & " with " & tName)
                    If glData.Scenario = True And pProfile = True Then ChartBookStraight("Decision made via Team Profile")

                    ' Scenario runs only report the decision. The jump skips AIConfirmPH, the test
                    ' record and every roster change.
                    If glData.Scenario Then GoTo L1
                    ' AIConfirmPH has the final say; if it declines, nothing is recorded and the
                    ' lineup is left as it is.
                    If AIConfirmPH(mThisBatter) Then
                        ' The hand fields complete the record before it is written, so GetHands
                        ' must run while mThisBatter still holds the chosen player.
                        mTest = mTest & GetHands() & ","
                        Test_Output.TestOutputRegSub(mTest)

                        ' When the pitcher's batting slot is up and the batter is in position 1,
                        ' the active pitcher's game line is marked as having left and been hit
                        ' for. This happens before the lineup change is applied.
                        If glGame(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).BatterUp = glGame(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).PitcherSlot And pUp = 1 Then
                            glGA(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).PitchStats(glGame(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).PitcherUp).Left = True
                            glGA(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).PitchStats(glGame(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).PitcherUp).PHFor = True
                        End If
                        ' Sub10 receives the chosen roster index, and MakeActualSubs is then
                        ' called for the batting team.
                        Sub10(mThisBatter)
                        MakeActualSubs(glGame(glData.RTSGame).Bat)
                    End If
            Else
                If pSDP = True Then pSDP = True
                If glData.Scenario = True Then ChartBookStraight("No Replacement to be made.")
            End If
L1:
            ' Both the confirmed path and the scenario jump reach this line, so after every
            ' scenario report the chart book scrolls back to its first entry.
            If glData.Scenario = True Then glSeasonW.sv_Chartbook.ScrollToTop()
        End If
    End Sub
    ''' <summary>
    ''' Builds the three hand fields for the test record: the pitcher's hand, the new batter's side
    ''' and the replaced batter's side, each as R for 1 or L for 2.
    ''' </summary>
    Public Function GetHands() As String
        Dim PitcherHand As Integer = fGetPitcherHand_New(0)

        Dim pPH As Integer = fGetBatter(glGame(glData.RTSGame).Bat).Bats
        ' A switch hitter (3) is treated as batting from the side opposite the pitcher: 3 minus
        ' hand 1 gives 2, and 3 minus hand 2 gives 1.
        If pPH = 3 Then pPH = 3 - PitcherHand
        Dim BatID As Integer = glGame(glData.RTSGame).glTeam(glGame(glData.RTSGame).Bat).BatRoster(mThisBatter).MainID
        Dim nPH As Integer = glBattersDB(BatID).Bats
        If nPH = 3 Then nPH = 3 - PitcherHand
        ' Mid takes one letter of "RL" by position, so 1 gives R and 2 gives L. A pitcher hand of
        ' 1 with a switch-hitting replacement gives "R,L," followed by the old batter's letter.
        Return Mid("RL", PitcherHand, 1) & "," & Mid("RL", nPH, 1) & "," & Mid("RL", pPH, 1)
    End Function

    ''' <summary>
    ''' Picks mThisBatter at random among players not in the game, weighted by fGetV4Usage.
    ''' Non-pitchers are preferred; pitchers are considered only when no non-pitcher is free.
    ''' </summary>
    Public Sub EmergencyFind()
        Dim tNo As Integer
        Dim EmergencyPH(0) As Integer
        Dim EmergencyPHUsage(0) As Integer
        With glGame(glData.RTSGame).glTeam(glGame(glData.RTSGame).Bat)
            ' Roster entries are read from index 1. The candidate arrays grow one slot at a time,
            ' so candidate k and its usage share index k and index 0 stays unused.
            For i = 1 To .BatRoster.Count - 1
                If Not .BatRoster(i).InGame Then
                    If glBattersDB(.BatRoster(i).MainID).Pitcher = 0 Then
                        tNo = tNo + 1
                        ReDim Preserve EmergencyPH(tNo)
                        ReDim Preserve EmergencyPHUsage(tNo)
                        EmergencyPH(tNo) = i
                        EmergencyPHUsage(tNo) = fGetV4Usage(i)
                    End If
                End If
            Next
        End With
        ' Second pass, used only when the first found nobody: every player not in the game,
        ' pitchers included.
        If tNo = 0 Then
            With glGame(glData.RTSGame).glTeam(glGame(glData.RTSGame).Bat)

                For i = 1 To .BatRoster.Count - 1
                    If Not .BatRoster(i).InGame Then
                        tNo = tNo + 1
                        ReDim Preserve EmergencyPH(tNo)

                        ReDim Preserve EmergencyPHUsage(tNo)
                        EmergencyPH(tNo) = i
                        EmergencyPHUsage(tNo) = fGetV4Usage(i)
                    End If
                Next
            End With
        End If
        ' Weighted draw with a running total. For usages 10 and 30 the total is 40; a draw of 25
        ' passes the first running total (10) and stops at 40, so the second candidate is chosen.
        Dim tTotal As Integer = 0
        ' With no candidates both loops do nothing, and mThisBatter keeps the value it had on
        ' entry.
        For i = 1 To tNo
            tTotal = tTotal + EmergencyPHUsage(i)
        Next
        Dim tSelection As Integer = fRand(tTotal)
        tTotal = 0
        For i = 1 To tNo
            tTotal = tTotal + EmergencyPHUsage(i)
            If tTotal >= tSelection Then
                mThisBatter = EmergencyPH(i)
                Exit For
            End If
        Next

    End Sub

    ''' <summary>
    ''' Returns a defensive veto for replacing the current batter at position Pos. It gives 4 when
    ''' no bench player has a rating there and 2 when the best bench rating is below the batter's.
    ''' It gives 3 when Pos is 2 and only one bench player can play it, and otherwise 0, the
    ''' function's default value.
    ''' </summary>
    Public Function fPHFieldPos(Pos) As Integer
        Dim pBat = glGame(glData.RTSGame).Bat
        Dim pDef As Integer = fGetBatter(pBat).Fielding(Pos).Def
        Dim pArm As Integer = fGetBatter(pBat).Fielding(Pos).Arm
        ' Ratings are put on one scale where higher is better. For positions 3 to 6 a lower Def is
        ' better, so Def 1 scores 50 and Def 5 scores 10. Elsewhere Def gives the tens and Arm the
        ' units, so Def 3 with Arm 2 scores 32. A Def of 0 stays 0, meaning no rating.
        If pDef > 0 Then
            If (Pos > 2 And Pos < 7) Then
                pDef = (6 - pDef) * 10
            Else
                pDef = pDef * 10 + pArm
            End If
        End If

        Dim tNo As Integer = 0
        Dim tNoPH As Integer = 0
        Dim tVal As Integer = 0
        If glData.Scenario = True Then ChartBookStraight("Batter: " & fGetFullName(fGetBatter(pBat).UID) & " - Fielding [" & fGetFieldPosShort(Pos, True) & "]= " & Format(pDef, ""))
        ' Every player not in the game is considered here, pitchers included, unlike the bench
        ' rankings built by GetPHList.
        For i As Integer = 1 To glGame(glData.RTSGame).glTeam(pBat).BatRoster.Count - 1
            With glGame(glData.RTSGame).glTeam(pBat).BatRoster(i)
                If Not .InGame Then
                    Dim tDef As Integer = glBattersDB(.MainID).Fielding(Pos).Def
                    Dim tArm As Integer = glBattersDB(.MainID).Fielding(Pos).Arm

                    If tDef > 0 Then
                        If (Pos > 2 And Pos < 7) Then
                            tDef = (6 - tDef) * 10
                        Else
                            tDef = tDef * 10 + tArm
                        End If
                    End If
                    ' Only bench players with a positive rating count towards tNoPH, which decides
                    ' the 4 and 3 results.
                    If tDef > 0 Then
                        tNoPH = tNoPH + 1
                        Dim pMain As Integer = .MainID

                        If glData.Scenario = True Then ChartBookStraight(fGetFullName(glBattersDB(pMain).UID) & " - Fielding= " & Format(tDef, ""))
                    End If
                    ' The best rating is tracked with >=, so on ties the later roster entry wins.
                    ' While tVal is still 0, unrated players can also be recorded.
                    If tDef >= tVal Then
                        tNo = i
                        tVal = tDef
                    End If
                End If
            End With
        Next

        ' The checks run in order. A batter at position 6 with Def 1 scores 50; a best bench Def 2
        ' scores 40, and 40 < 50 returns 2. A bench tie at 50 returns 0 unless the position is 2
        ' with only one candidate.
        If tNoPH = 0 Then
            fPHFieldPos = 4
        ElseIf tVal < pDef Then
            fPHFieldPos = 2
        ElseIf tNoPH = 1 And Pos = 2 Then
            fPHFieldPos = 3
        End If
    End Function

    ''' <summary>
    ''' Usage-weighted random pick among bench players whose OBP beats the top OBP threshold,
    ''' mLU_OBP_Stat(1). GetPHList and GetLUList must have filled the lists first.
    ''' </summary>
    Public Sub SetBatUsageSubs(bForce As Boolean)
        Dim LUPH() As Integer
        Dim UsePH() As Integer
        Dim LowUsed As Integer
        Dim LastUsed As Integer
        ' The candidate arrays are sized to the whole bench ranking and filled from index 1. c
        ' counts the qualifying players and l sums their usage weights.
        ReDim LUPH(UBound(mList_OBP))
        ReDim UsePH(UBound(mList_OBP))
        Dim c As Integer = 0
        Dim l As Integer = 0
        For i = 1 To UBound(mList_OBP)
            If mList_OBP_Stat(i) > mLU_OBP_Stat(1) Then
                c = c + 1
                LUPH(c) = mList_OBP(i)
                UsePH(c) = fGetV4Usage(mList_OBP(i))
                l = l + UsePH(c)
            End If
        Next
        ' In scenario mode a local grid is built for the heading and a new one for each candidate
        ' row, each showing the name and its usage weight under a "Usage Chance" title.
        If glData.Scenario = True Then
            Dim MG1 As New Grid
            SetGrid(MG1, 1, 6, 0, "211211")
            MG1.Margin = New Thickness(3)
            Dim tBrush As Brush = Brushes.White
            If glUserOptions.WhiteCB Then tBrush = Brushes.Black
            ChartBookStraight("Usage Chance")

            AddGridTB(MG1, "In Lineup", tBrush, 0, 0, "LU", 11, 1, 1, "", "")
            AddGridTB(MG1, "Replaced by", tBrush, 0, 3, "LU", 11, 1, 1, "", "")
            glSeasonW.stk_Chartbook.Children.Add(MG1)
            For i As Integer = 1 To c
                MG1 = New Grid
                SetGrid(MG1, 1, 6, 0, "211211")
                MG1.Margin = New Thickness(3)
                If glUserOptions.WhiteCB Then tBrush = Brushes.Black

                Dim pID As Integer = glGame(glData.RTSGame).glTeam(glGame(glData.RTSGame).Bat).BatRoster(LUPH(i)).MainID
                AddGridTB(MG1, Format(i, "") & ". " & fGetFullName(glBattersDB(pID).UID), tBrush, 0, 0, "L", 11, 1, 1, "", "")

                Dim pStr As String = Format(UsePH(i), "")
                AddGridTB(MG1, pStr, tBrush, 0, 1, "R", 11, 1, 1, "", "")
                glSeasonW.stk_Chartbook.Children.Add(MG1)
            Next
        End If
        ' Running-total draw. Usages 5 and 15 give l = 20; a draw of 12 is above 5 and at most 20,
        ' so the second candidate is taken. With no candidates mThisBatter stays 0.
        LastUsed = fRand(l)
        l = 0
        mThisBatter = 0
        For i = 1 To c
            l = l + UsePH(i)
            If LastUsed <= l Then
                mThisBatter = LUPH(i)
                Exit For
            End If
        Next


    End Sub

    ''' <summary>
    ''' Usage weight for the bench player at BatRoster index iID, used by every weighted draw in
    ''' this module. An estimate of off-bench plate appearances is scaled for availability, profile
    ''' and usage factor, then passed through the handedness check below and capped at 999.
    ''' </summary>
    Public Function fGetV4Usage(iID As Integer) As Integer
        Dim pID As Integer = glGame(glData.RTSGame).glTeam(glGame(glData.RTSGame).Bat).BatRoster(iID).MainID
        Dim tPA As Integer = fGetPAStartsV4(pID)

        ' tgUsage rises when the player was available for fewer games than Games(0) holds: 162
        ' against 81 available gives 2. With no available games it stays 1.
        Dim tGame As Integer = fGetAVGames(pID)
        Dim tgUsage As Single = 1
        If tGame > 0 Then
            tgUsage = glTeamGamesDB(glGA(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).id).Games(0) / tGame
        End If
        ' pUse holds ScalePA divided by the real PA total, stored as a whole number. It stays 1
        ' when either value is missing.
        Dim pUse As Integer = 1
        If glBattersDB(pID).Stats.Real_T(GT.PA) > 0 Then
            If glBattersDB(pID).Profile.ScalePA > 0 Then pUse = glBattersDB(pID).Profile.ScalePA / glBattersDB(pID).Stats.Real_T(GT.PA)
        End If

        ' Example: 40 estimated PA with pUse 1 and tgUsage 2 gives 80.
        tPA = Math.Round(tPA * pUse * tgUsage, 0)
        Dim pFactor As Single = fGetUsageFactor(pID, False)
        ' A usage factor of exactly 0.01 sets the weight to 0, so the player cannot add to a
        ' draw's total. Any other factor scales the value with a floor of 2, so every other player
        ' keeps a nonzero weight.
        If pFactor = 0.01F Then
            tPA = 0
        Else
            tPA = tPA * pFactor

            If tPA < 2 Then tPA = 2
        End If
        ' Switch hitters (Bats 3) are always doubled. Others are doubled when fGetPitcherHand_New,
        ' given their batting side, returns a different value; 80 becomes 160 in either case.
        Dim pBatterHand As Integer = fGetPitcherHand_New(glBattersDB(pID).Bats)
        Select Case glBattersDB(pID).Bats
            Case 3
                tPA = tPA * 2
            Case Else
                If glBattersDB(pID).Bats <> pBatterHand Then tPA = tPA * 2
        End Select
        If tPA > 999 Then tPA = 999
        Return tPA
    End Function
    ''' <summary>
    ''' Estimates a player's plate appearances outside his starts. Starts in each batting spot,
    ''' Lineup(spot, 0), are weighted from 4.7 PA for spot 1 down to 3.8 for spot 9. 90% of that
    ''' total is then subtracted from 105% of the real PA.
    ''' </summary>
    Public Function fGetPAStartsV4(sB As Integer) As Integer
        Dim tPA As Integer = glBattersDB(sB).Stats.Lineup(1, 0) * 4.7

        tPA = tPA + glBattersDB(sB).Stats.Lineup(2, 0) * 4.6

        tPA = tPA + glBattersDB(sB).Stats.Lineup(3, 0) * 4.5

        tPA = tPA + glBattersDB(sB).Stats.Lineup(4, 0) * 4.4

        tPA = tPA + glBattersDB(sB).Stats.Lineup(5, 0) * 4.3

        tPA = tPA + glBattersDB(sB).Stats.Lineup(6, 0) * 4.2

        tPA = tPA + glBattersDB(sB).Stats.Lineup(7, 0) * 4.1

        tPA = tPA + glBattersDB(sB).Stats.Lineup(8, 0) * 4

        tPA = tPA + glBattersDB(sB).Stats.Lineup(9, 0) * 3.8

        ' Example: 100 starts in spot 1 give 470 start PA; with 500 real PA the result is 525 -
        ' 423 = 102.
        Dim tTPA As Integer = glBattersDB(sB).Stats.Real_T(GT.PA) * 1.05 - tPA * 0.9

        ' The floor of 5 is applied before the profile scaling, so scaling can still take the
        ' result below 5. For example, 5 with ScalePA 100 and 500 real PA gives 1.
        If tTPA < 5 Then tTPA = 5
        If glBattersDB(sB).Profile.ScalePA > 0 Then
            If glBattersDB(sB).Stats.Real_T(GT.PA) > 0 Then
                tTPA = tTPA / glBattersDB(sB).Stats.Real_T(GT.PA) * glBattersDB(sB).Profile.ScalePA
            End If
        End If

        Return tTPA
    End Function
    ''' <summary>
    ''' Critical selection: pairs the lineup entries with better bench players in the Type ranking,
    ''' then sets mThisBatter to the player paired with the current batter. GetPHList, GetLUList
    ''' and, in scenario mode, Scenario_ShowPHLists must have run first.
    ''' </summary>
    Public Sub SetCriticalSubs(Type As Integer)

        Dim tNo As Integer = UBound(mLU_OBP)
        Dim tPH As Integer = UBound(mList_OBP)
        ' Local copies are used so the sample-size filter below can zero stats without changing
        ' the shared rankings.
        Dim Used(UBound(mList_OBP)) As Boolean
        Dim mLU(UBound(mLU_OBP)) As Integer
        Dim mLU_Stat(UBound(mLU_OBP)) As Single
        Dim mPH(UBound(mList_OBP)) As Integer
        Dim mPH_Stat(UBound(mList_OBP)) As Single
        Dim tLU(UBound(mLU_OBP)) As Integer
        Dim tLU_Stat(UBound(mLU_OBP)) As Single
        For p As Integer = 1 To tPH
            Select Case Type
                Case 1
                    mPH_Stat(p) = mList_OBP_Stat(p)
                    mPH(p) = mList_OBP(p)
                Case 2
                    mPH_Stat(p) = mList_SLG_Stat(p)
                    mPH(p) = mList_SLG(p)

                Case 3
                    mPH_Stat(p) = mList_BA_Stat(p)
                    mPH(p) = mList_BA(p)
            End Select
            Dim pBat As Integer = glGame(glData.RTSGame).glTeam(glGame(glData.RTSGame).Bat).BatRoster(mPH(p)).MainID
            ' Bench players with fewer than 25 AB get a stat of 0 and so lose to any threshold of
            ' 0 or more. The AB come from total or season lines, as UseTotal selects.
            If glBattersDB(pBat).Stats.Real_T(GT.UseTotal) = 1 Then
                If glBattersDB(pBat).Stats.Real_T(GT.AB) < 25 Then mPH_Stat(p) = 0
            Else
                If glBattersDB(pBat).Stats.Real_S(GT.AB) < 25 Then mPH_Stat(p) = 0
            End If

        Next
        For l As Integer = 1 To tNo
            Select Case Type
                Case 1
                    tLU_Stat(l) = mLU_OBP_Stat(l)
                    tLU(l) = mLU_OBP(l)
                Case 2
                    tLU_Stat(l) = mLU_SLG_Stat(l)
                    tLU(l) = mLU_SLG(l)

                Case 3
                    tLU_Stat(l) = mLU_BA_Stat(l)
                    tLU(l) = mLU_BA(l)
            End Select
        Next
        Dim nUsed As Integer = 0
        Dim mNew As Integer
        Dim mNew_Stat As Single
        ' Greedy pairing: each lineup entry, highest threshold first, takes the best-ranked unused
        ' bench player who beats it. With thresholds .400 and .330 and bench stats .380 and .350,
        ' the .400 entry gets nobody and the .330 entry gets the .380 player.
        For l As Integer = 1 To tNo
            For p As Integer = 1 To tPH
                If mPH_Stat(p) > tLU_Stat(l) And Used(p) = False Then
                    Used(p) = True
                    mLU(l) = mPH(p)
                    mLU_Stat(l) = mPH_Stat(p)
                    nUsed = nUsed + 1
                    Exit For
                End If
            Next
        Next
        ' Two passes each find the first empty slot from position 2 on and move the entry just
        ' before it into that slot: [A, B, 0] becomes [A, 0, B] and then [0, A, B]. With a single
        ' entry the inner loop does not run.
        Dim tsw As Integer = 1
        Do
            For l2 As Integer = 2 To tNo
                If mLU(l2) = 0 Then
                    mLU(l2) = mLU(l2 - 1)
                    mLU_Stat(l2) = mLU_Stat(l2 - 1)
                    mLU(l2 - 1) = 0
                    mLU_Stat(l2 - 1) = 0
                    Exit For
                End If
            Next
            tsw = tsw + 1
        Loop Until tsw = 3
        ' Scenario table: MG gets the column labels. MG1 row l - 1 gets each lineup entry and its
        ' threshold in columns 3 and 4 and any replacement in columns 6 and 7, beside the bench
        ' ranking already in columns 0 and 1.
        If glData.Scenario = True Then
            Dim tBrush As Brush = Brushes.White
            If glUserOptions.WhiteCB Then tBrush = Brushes.Black



            AddGridTB(MG, "In Lineup", tBrush, 0, 1, "LU", 11, 1, 1, "", "")
            AddGridTB(MG, "Replaced by", tBrush, 0, 2, "LU", 11, 1, 1, "", "")
            For l = 1 To tNo

                If glUserOptions.WhiteCB Then tBrush = Brushes.Black

                Dim pID As Integer = glGame(glData.RTSGame).glTeam(glGame(glData.RTSGame).Bat).BatRoster(tLU(l)).MainID
                AddGridTB(MG1, Format(l, "") & ". " & fGetFullName(glBattersDB(pID).UID), tBrush, l - 1, 3, "L", 11, 1, 1, "", "")
                Dim pStr As String = Format(tLU_Stat(l), "#.000")
                AddGridTB(MG1, pStr, tBrush, l - 1, 4, "R", 11, 1, 1, "", "")

                If mLU(l) > 0 Then
                    pID = glGame(glData.RTSGame).glTeam(glGame(glData.RTSGame).Bat).BatRoster(mLU(l)).MainID
                    AddGridTB(MG1, Format(l, "") & ". " & fGetFullName(glBattersDB(pID).UID), tBrush, l - 1, 6, "L", 11, 1, 1, "", "")

                    pStr = Format(mLU_Stat(l), "#.000")
                    AddGridTB(MG1, pStr, tBrush, l - 1, 7, "R", 11, 1, 1, "", "")
                End If
            Next
        End If
        ' Test record: CR, then a name/stat pair for each fGetLUBatter offset 0 to 2 that appears
        ' in tLU, using GetActualStat without the threshold margins. Then come the same three
        ' slots for their paired replacements. A slot with no match adds two empty fields, so each
        ' block is six fields.
        mTest = mTest & "CR,"
        For l = 0 To 2
            Dim First As Boolean = False
            For lu As Integer = 1 To tNo
                Dim pID As Integer = glGame(glData.RTSGame).glTeam(glGame(glData.RTSGame).Bat).BatRoster(tLU(lu)).MainID
                If fGetLUBatter(glGame(glData.RTSGame).Bat, l).UID = glBattersDB(pID).UID Then
                    Dim pSt As String = Format(GetActualStat(l, Type), "#.000")
                    mTest = mTest & fGetFullName(fGetLUBatter(glGame(glData.RTSGame).Bat, l).UID) & "," & pSt & ","
                    First = True
                End If
            Next
            If First = False Then mTest = mTest & ",,"
        Next
        For ph = 0 To 2
            Dim First As Boolean = False
            For lu As Integer = 1 To tNo
                If mLU(lu) > 0 Then
                    Dim pID As Integer = glGame(glData.RTSGame).glTeam(glGame(glData.RTSGame).Bat).BatRoster(tLU(lu)).MainID
                    If fGetLUBatter(glGame(glData.RTSGame).Bat, ph).UID = glBattersDB(pID).UID Then
                        Dim pSt As String = Format(mLU_Stat(lu), "#.000")
                        pID = glGame(glData.RTSGame).glTeam(glGame(glData.RTSGame).Bat).BatRoster(mLU(lu)).MainID
                        mTest = mTest & fGetFullName(glBattersDB(pID).UID) & "," & pSt & ","
                        First = True
                    End If
                End If
            Next
            If First = False Then mTest = mTest & ",,"
        Next

        ' The result is the replacement stored at the same position as the current batter's lineup
        ' entry, or 0 when that position is empty.
        mThisBatter = 0
        For lu As Integer = 1 To tNo
            Dim pID As Integer = glGame(glData.RTSGame).glTeam(glGame(glData.RTSGame).Bat).BatRoster(tLU(lu)).MainID
            If fGetBatter(glGame(glData.RTSGame).Bat).UID = glBattersDB(pID).UID Then
                mThisBatter = mLU(lu)
                Exit For
            End If
        Next

    End Sub

    ''' <summary>
    ''' Looks up the current base string in rows 1 to 8 of glAIBands and returns the number in
    ''' column Outs + 1 (column 2 with one out). It returns 4 when no row matches.
    ''' </summary>
    Public Function fGetBand() As Integer
        fGetBand = 4
        Dim pFO As String = GetBaseString()
        For i As Integer = 1 To 8
            If pFO = glAIBands(i, 0) Then
                fGetBand = Val(glAIBands(i, glGame(glData.RTSGame).Outs + 1))
                Exit For
            End If
        Next

    End Function
    ''' <summary>
    ''' Normal and usage selection for the current batter only. The band from fGetBand decides which
    ''' bench rank is tried against the threshold in mLU_Old entry 1, with a wider weighted draw
    ''' when the batter is a pitcher. GetPHList and GetLUList must run first.
    ''' </summary>
    Public Sub SetNonCriticalSubs(Type As Integer)
        Dim tNo As Integer = UBound(mLU_OBP)
        Dim tPH As Integer = UBound(mList_OBP)
        Dim Used(UBound(mList_OBP)) As Boolean
        Dim mPH(UBound(mList_OBP)) As Integer
        Dim mPH_Stat(UBound(mList_OBP)) As Single
        Dim mPH_Usage(UBound(mList_OBP)) As Single

        For ph As Integer = 1 To tPH
            Select Case Type
                Case 1
                    mPH_Usage(ph) = mList_OBP_Usage(ph)
                    mPH_Stat(ph) = mList_OBP_Stat(ph)
                    mPH(ph) = mList_OBP(ph)
                Case 2
                    mPH_Usage(ph) = mList_SLG_Usage(ph)
                    mPH_Stat(ph) = mList_SLG_Stat(ph)
                    mPH(ph) = mList_SLG(ph)
                Case 3
                    mPH_Usage(ph) = mList_BA_Usage(ph)
                    mPH_Stat(ph) = mList_BA_Stat(ph)
                    mPH(ph) = mList_BA(ph)
            End Select

            ' The 25 AB filter applies only in band 4 or higher; in bands 1 to 3 low-sample
            ' players keep their stats.
            If fGetBand() > 3 Then
                Dim pBat As Integer = glGame(glData.RTSGame).glTeam(glGame(glData.RTSGame).Bat).BatRoster(mPH(ph)).MainID
                If glBattersDB(pBat).Stats.Real_T(GT.UseTotal) = 1 Then
                    If glBattersDB(pBat).Stats.Real_T(GT.AB) < 25 Then mPH_Stat(ph) = 0
                Else
                    If glBattersDB(pBat).Stats.Real_S(GT.AB) < 25 Then mPH_Stat(ph) = 0
                End If
            End If
        Next


        ' The threshold comes from unsorted entry 1, the current batter. It stays 0 when GetLUList
        ' did not fill it, for example on a forced call, so any positive stat beats it.
        Dim tLU As Integer = mLU_Old(1)
        Dim LU_Stat As Single
        Dim mNew_Stat As Single
        Select Case Type
            Case 1
                LU_Stat = mLU_Old_OBP(1)
            Case 2
                LU_Stat = mLU_Old_SLG(1)
            Case 3
                LU_Stat = mLU_Old_BA(1)
        End Select

        If tPH > 0 Then

            Dim mNew As Integer = fGetBand()


            ' Band 1 tries only the best-ranked bench player and bands 2 and 3 only the
            ' second-best; a band value outside 1 to 4 matches no case.
            Select Case mNew

                Case 1
                    If mPH_Stat(1) > LU_Stat Then
                        mThisBatter = mPH(1)
                        mNew_Stat = mPH_Stat(1)
                    End If
                Case 2, 3
                    If tPH > 1 Then
                        If mPH_Stat(2) > LU_Stat Then
                            mThisBatter = mPH(2)
                            mNew_Stat = mPH_Stat(2)
                        End If
                    End If
                ' Band 4 draws by usage among qualifying players from rank 4 down, or from the
                ' last rank when there are fewer than four. With 6 players ranks 4 to 6 are
                ' eligible; with 2 players only rank 2.
                Case 4
                    If mNew > tPH Then mNew = tPH
                    Dim tTot As Integer = 0
                    For i = mNew To tPH
                        If mPH_Stat(i) > LU_Stat Then
                            tTot = tTot + mPH_Usage(i)
                        End If
                    Next
                    Dim tRand As Integer = fRand(tTot)
                    tTot = 0
                    For i = mNew To tPH
                        If mPH_Stat(i) > LU_Stat Then
                            tTot = tTot + mPH_Usage(i)
                            If tTot >= tRand Then
                                mThisBatter = mPH(i)
                                mNew_Stat = mPH_Stat(i)
                                Exit For
                            End If
                        End If
                    Next


            End Select

            ' If the band found nobody and the current batter plays position 1, the draw is
            ' widened to every bench player who beats the threshold.
            If mThisBatter = 0 Then
                Dim pBatting As Integer = glGame(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).Lineup(glGame(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).BatterUp)
                Dim pUp As Integer = glGA(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).BatStats(pBatting).Field.POS

                If pUp = 1 Then
                    Dim tTot As Integer = 0
                    For i = 1 To tPH
                        If mPH_Stat(i) > LU_Stat Then
                            tTot = tTot + mPH_Usage(i)
                        End If
                    Next
                    Dim tRand As Integer = fRand(tTot)
                    tTot = 0
                    For i = 1 To tPH
                        If mPH_Stat(i) > LU_Stat Then
                            tTot = tTot + mPH_Usage(i)
                            If tTot >= tRand Then
                                mThisBatter = mPH(i)
                                mNew_Stat = mPH_Stat(i)
                                Exit For
                            End If
                        End If
                    Next
                    If mThisBatter = 0 Then mThisBatter = 0
                End If
            End If

        End If
        ' Band field: Mid gives A, B or C for bands 1 to 3, and an empty field for band 4 because
        ' Mid returns an empty string past the end of "ABC".
        mTest = mTest & Mid("ABC", fGetBand(), 1) & ","
        If glData.Scenario = True Then

            Dim tBrush As Brush = Brushes.White
            If glUserOptions.WhiteCB Then tBrush = Brushes.Black

            AddGridTB(MG, "In Lineup", tBrush, 0, 1, "LU", 11, 1, 1, "", "")
            AddGridTB(MG, "Replaced by", tBrush, 0, 2, "LU", 11, 1, 1, "", "")
            ' GetLUList keeps one entry for Critical 2 or 3, so this loop writes a single row,
            ' always for mLU_Old entry 1.
            For l = 1 To tNo

                If glUserOptions.WhiteCB Then tBrush = Brushes.Black

                Dim pID As Integer = glGame(glData.RTSGame).glTeam(glGame(glData.RTSGame).Bat).BatRoster(mLU_Old(1)).MainID
                AddGridTB(MG1, Format(l, "") & ". " & fGetFullName(glBattersDB(pID).UID), tBrush, l - 1, 3, "L", 11, 1, 1, "", "")
                Dim pStr As String = Format(LU_Stat, "#.000")
                AddGridTB(MG1, pStr, tBrush, l - 1, 4, "R", 11, 1, 1, "", "")

                If mThisBatter > 0 Then
                    pID = glGame(glData.RTSGame).glTeam(glGame(glData.RTSGame).Bat).BatRoster(mThisBatter).MainID
                    AddGridTB(MG1, Format(l, "") & ". " & fGetFullName(glBattersDB(pID).UID), tBrush, l - 1, 6, "L", 11, 1, 1, "", "")

                    pStr = Format(mNew_Stat, "#.000")
                    AddGridTB(MG1, pStr, tBrush, l - 1, 7, "R", 11, 1, 1, "", "")
                End If


            Next
            ' Chr(64 + band) labels the routine A for band 1 up to D for band 4.
            ChartBookStraight("Player Selection Routine " & Chr(64 + fGetBand()))
        End If

        ' Test record: the current batter's name and stat plus four empty fields, making the
        ' six-field block SetCriticalSubs writes. The same follows for the replacement, or six
        ' empty fields when there is none.
        Dim pID2 As Integer = glGame(glData.RTSGame).glTeam(glGame(glData.RTSGame).Bat).BatRoster(tLU).MainID
        Dim pSt2 As String = Format(GetActualStat(0, Type), "#.000")
        mTest = mTest & fGetFullName(glBattersDB(pID2).UID) & "," & pSt2 & ",,,,,"

        If mThisBatter > 0 Then
            pID2 = glGame(glData.RTSGame).glTeam(glGame(glData.RTSGame).Bat).BatRoster(mThisBatter).MainID
            pSt2 = Format(mNew_Stat, "#.000")
            mTest = mTest & fGetFullName(glBattersDB(pID2).UID) & "," & pSt2 & ",,,,,"
        Else
            mTest = mTest & ",,,,,,"
        End If
    End Sub
    ''' <summary>
    ''' Same pairing and shifting as SetCriticalSubs, but without the 25 AB filter and without
    ''' writing to mTest. Its scenario table shows GetActualStat for offset 0 in every lineup row
    ''' instead of each entry's threshold.
    ''' </summary>
    Public Sub SetUsageSubs(Type As Integer)
        Dim tNo As Integer = UBound(mLU_OBP)
        Dim tPH As Integer = UBound(mList_OBP)
        Dim Used(UBound(mList_OBP)) As Boolean
        Dim mLU(UBound(mLU_OBP)) As Integer
        Dim mLU_Stat(UBound(mLU_OBP)) As Single
        Dim mPH(UBound(mList_OBP)) As Integer
        Dim mPH_Stat(UBound(mList_OBP)) As Single
        Dim tLU(UBound(mLU_OBP)) As Integer
        Dim tLU_Stat(UBound(mLU_OBP)) As Single
        For p As Integer = 1 To tPH
            Select Case Type
                Case 1
                    mPH_Stat(p) = mList_OBP_Stat(p)
                    mPH(p) = mList_OBP(p)
                Case 2
                    mPH_Stat(p) = mList_SLG_Stat(p)
                    mPH(p) = mList_SLG(p)

                Case 3
                    mPH_Stat(p) = mList_BA_Stat(p)
                    mPH(p) = mList_BA(p)
            End Select
        Next
        For l As Integer = 1 To tNo
            Select Case Type
                Case 1
                    tLU_Stat(l) = mLU_OBP_Stat(l)
                    tLU(l) = mLU_OBP(l)
                Case 2
                    tLU_Stat(l) = mLU_SLG_Stat(l)
                    tLU(l) = mLU_SLG(l)

                Case 3
                    tLU_Stat(l) = mLU_BA_Stat(l)
                    tLU(l) = mLU_BA(l)
            End Select
        Next
        Dim nUsed As Integer = 0
        Dim mNew As Integer
        Dim mNew_Stat As Single
        For l As Integer = 1 To tNo
            For p As Integer = 1 To tPH
                If mPH_Stat(p) > tLU_Stat(l) And Used(p) = False Then
                    Used(p) = True
                    mLU(l) = mPH(p)
                    mLU_Stat(l) = mPH_Stat(p)
                    nUsed = nUsed + 1
                    Exit For
                End If
            Next
        Next
        Dim tsw As Integer = 1
        Do
            For l2 As Integer = 2 To tNo
                If mLU(l2) = 0 Then
                    mLU(l2) = mLU(l2 - 1)
                    mLU_Stat(l2) = mLU_Stat(l2 - 1)
                    mLU(l2 - 1) = 0
                    mLU_Stat(l2 - 1) = 0
                    Exit For
                End If
            Next
            tsw = tsw + 1
        Loop Until tsw = 3
        If glData.Scenario = True Then
            Dim tBrush As Brush = Brushes.White
            If glUserOptions.WhiteCB Then tBrush = Brushes.Black
            AddGridTB(MG, "In Lineup", tBrush, 0, 1, "LU", 11, 1, 1, "", "")
            AddGridTB(MG, "Replaced by", tBrush, 0, 2, "LU", 11, 1, 1, "", "")
            For l = 1 To tNo
                If glUserOptions.WhiteCB Then tBrush = Brushes.Black

                Dim pID As Integer = glGame(glData.RTSGame).glTeam(glGame(glData.RTSGame).Bat).BatRoster(tLU(l)).MainID
                AddGridTB(MG1, Format(l, "") & ". " & fGetFullName(glBattersDB(pID).UID), tBrush, l - 1, 3, "L", 11, 1, 1, "", "")

                Dim pStr As String = Format(GetActualStat(0, Type), "#.000")
                AddGridTB(MG1, pStr, tBrush, l - 1, 4, "R", 11, 1, 1, "", "")

                If mLU(l) > 0 Then
                    pID = glGame(glData.RTSGame).glTeam(glGame(glData.RTSGame).Bat).BatRoster(mLU(l)).MainID
                    AddGridTB(MG1, Format(l, "") & ". " & fGetFullName(glBattersDB(pID).UID), tBrush, l - 1, 6, "L", 11, 1, 1, "", "")

                    pStr = Format(mLU_Stat(l), "#.000")
                    AddGridTB(MG1, pStr, tBrush, l - 1, 7, "R", 11, 1, 1, "", "")
                End If
            Next
        End If
        ' As in SetCriticalSubs, the result is the replacement at the same position as the current
        ' batter's lineup entry, or 0.
        mThisBatter = 0
        For lu As Integer = 1 To tNo
            Dim pID As Integer = glGame(glData.RTSGame).glTeam(glGame(glData.RTSGame).Bat).BatRoster(tLU(lu)).MainID
            If fGetBatter(glGame(glData.RTSGame).Bat).UID = glBattersDB(pID).UID Then
                mThisBatter = mLU(lu)
                Exit For
            End If
        Next


    End Sub
    ''' <summary>
    ''' Rebuilds the three bench rankings from non-pitchers not in the game. Outside critical calls
    ''' a lone bench catcher is held back. In some critical spots the third-best slugger is held
    ''' back for the pitcher's later turn.
    ''' </summary>
    Public Sub GetPHList(Critical As Integer)
        Dim tNoPH As Integer = 0
        ReDim mList_OBP(0)
        ReDim mList_OBP_Stat(0)
        ReDim mList_OBP_Usage(0)
        ReDim mList_SLG(0)
        ReDim mList_SLG_Stat(0)
        ReDim mList_SLG_Usage(0)
        ReDim mList_BA(0)
        ReDim mList_BA_Stat(0)
        ReDim mList_BA_Usage(0)
        ' The first pass only counts bench catchers (a positive rating at position 2), so the
        ' second pass knows when one is the last.
        Dim tNoC As Integer = 0
        With glGame(glData.RTSGame).glTeam(glGame(glData.RTSGame).Bat)
            For i = 1 To .BatRoster.Count - 1
                If Not .BatRoster(i).InGame Then
                    If glBattersDB(.BatRoster(i).MainID).Pitcher = 0 Then
                        If glBattersDB(.BatRoster(i).MainID).Fielding(2).Def > 0 Then
                            tNoC = tNoC + 1
                        End If
                    End If
                End If
            Next
        End With


        With glGame(glData.RTSGame).glTeam(glGame(glData.RTSGame).Bat)
            For i = 1 To .BatRoster.Count - 1
                If Not .BatRoster(i).InGame Then
                    If glBattersDB(.BatRoster(i).MainID).Pitcher = 0 Then


                        ' With exactly one bench catcher and a non-critical call, he is shown as
                        ' held back and left out of every ranking.
                        If tNoC = 1 And glBattersDB(.BatRoster(i).MainID).Fielding(2).Def > 0 And Critical <> 1 Then

                            If glData.Scenario = True Then ChartBookStraight(fGetFullName(glBattersDB(.BatRoster(i).MainID).UID) & " - Held Back (Only Catcher)")
                        Else
                            tNoPH = tNoPH + 1
                            ReDim Preserve mList_OBP(tNoPH)
                            ReDim Preserve mList_OBP_Stat(tNoPH)
                            ReDim Preserve mList_OBP_Usage(tNoPH)
                            ReDim Preserve mList_SLG(tNoPH)
                            ReDim Preserve mList_SLG_Stat(tNoPH)
                            ReDim Preserve mList_SLG_Usage(tNoPH)
                            ReDim Preserve mList_BA(tNoPH)
                            ReDim Preserve mList_BA_Stat(tNoPH)
                            ReDim Preserve mList_BA_Usage(tNoPH)
                            Dim pMainID As Integer = glGame(glData.RTSGame).glTeam(glGame(glData.RTSGame).Bat).BatRoster(i).MainID
                            With glBattersDB(pMainID)
                                Dim myOBP As Single = 0
                                Dim myBA As Single = 0
                                Dim mySLG As Single = 0
                                Dim mySLG_GT As Single = 0
                                Dim myOBP_GT As Single = 0
                                Dim tName As String = fGetFullName(.UID)
                                If .Bats = 2 Then
                                    tName = tName & " - LHB - "
                                Else
                                    tName = tName & " - RHB -"
                                End If
                                ' UseTotal chooses total or season lines; the BA value is kept in
                                ' myOBP_GT.
                                If .Stats.Real_T(GT.UseTotal) = 1 Then
                                    myOBP_GT = .Stats.Real_T(GT.BA)
                                    myOBP = .Stats.Real_T(GT.OBP)
                                    mySLG = .Stats.Real_T(GT.SLG)
                                Else
                                    myOBP_GT = .Stats.Real_S(GT.BA)
                                    myOBP = .Stats.Real_S(GT.OBP)
                                    mySLG = .Stats.Real_S(GT.SLG)
                                End If
                                tName = tName & " OBP: " & Format(myOBP, ".000")
                                ' The OBP adjustment is added to both OBP and BA, while SLG gets
                                ' its own adjustment from fAdjustSLGLRNew.
                                Dim pAdjust As Single = fAdjustOBPLRNew(pMainID)
                                If pAdjust < 0 Then
                                    tName = tName & Format(pAdjust, "")
                                Else
                                    tName = tName & "+" & Format(pAdjust, ".000")
                                End If
                                myOBP = myOBP + pAdjust
                                tName = tName & "=" & Format(myOBP, ".000")


                                tName = tName & " SLG: " & Format(mySLG, ".000")
                                Dim pAdjustSlg As Single = fAdjustSLGLRNew(pMainID)

                                If pAdjust < 0 Then
                                    tName = tName & Format(pAdjustSlg, "")
                                Else
                                    tName = tName & "+" & Format(pAdjustSlg, ".000")
                                End If

                                mySLG = mySLG + pAdjustSlg
                                tName = tName & "=" & Format(mySLG, ".000")


                                tName = tName & " BA: " & Format(myOBP_GT, ".000")

                                If pAdjust < 0 Then
                                    tName = tName & Format(pAdjust, "")
                                Else
                                    tName = tName & "+" & Format(pAdjust, ".000")
                                End If
                                myOBP_GT = myOBP_GT + pAdjust

                                tName = tName & "=" & Format(myOBP_GT, ".000")
                                If glData.Scenario Then

                                End If
                                mList_OBP(tNoPH) = i
                                mList_OBP_Stat(tNoPH) = myOBP
                                mList_SLG(tNoPH) = i
                                mList_SLG_Stat(tNoPH) = mySLG
                                mList_BA(tNoPH) = i
                                mList_BA_Stat(tNoPH) = myOBP_GT
                                ' Usage is computed once and copied into all three rankings, which
                                ' SortLists then reorders independently along with their stats.
                                mList_OBP_Usage(tNoPH) = fGetV4Usage(i)
                                mList_SLG_Usage(tNoPH) = mList_OBP_Usage(tNoPH)
                                mList_BA_Usage(tNoPH) = mList_OBP_Usage(tNoPH)
                            End With
                        End If
                    End If
                End If
            Next
        End With

        SortLists(tNoPH)


        ' The hold-back applies to critical calls with more than three candidates, before the last
        ' scheduled inning and with fewer than two outs.
        If Critical = 1 And tNoPH > 3 And glGA(glData.RTSGame).inn_2020 < glGA(glData.RTSGame).NoInns And glGame(glData.RTSGame).Outs < 2 Then
            Dim pPitcherSlot As Integer = glGame(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).PitcherSlot
            Dim pLoop As Integer = 3 - glGame(glData.RTSGame).Outs
            Dim pOK As Boolean = False
            ' Checks whether the pitcher's slot is among the next 3 - Outs batters, wrapping after
            ' 9: with BatterUp 8 and no outs the slots checked are 8, 9 and 1.
            For i As Integer = 1 To pLoop
                If pPitcherSlot = ((glGame(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).BatterUp + i - 2) Mod 9) + 1 Then
                    pOK = True
                End If
            Next

            ' If the pitcher's slot is set but not due this inning, the player third in the SLG
            ' ranking gets a 0 stat in all three rankings. The re-sort then drops him below every
            ' player with a positive stat.
            If pOK = False And pPitcherSlot > 0 Then


                Dim pbID As Integer = mList_SLG(3)
                mList_SLG_Stat(3) = 0
                Dim pMain As Integer = glGame(glData.RTSGame).glTeam(glGame(glData.RTSGame).Bat).BatRoster(pbID).MainID
                If glData.Scenario = True Then ChartBookStraight(fGetFullName(glBattersDB(pMain).UID) & " Held back for Pitcher")
                For i = 1 To tNoPH
                    If mList_BA(i) = pbID Then
                        mList_BA_Stat(i) = 0
                    End If
                    If mList_OBP(i) = pbID Then
                        mList_OBP_Stat(i) = 0
                    End If
                Next
                SortLists(tNoPH)



            End If
        End If


    End Sub

    ''' <summary>
    ''' Bubble-sorts each ranking descending by its stat, moving the roster index and usage along
    ''' with it. The strict &lt; keeps players with equal stats in their existing order, and NoPH of
    ''' 0 or 1 changes nothing.
    ''' </summary>
    Public Sub SortLists(NoPH As Integer)
        Dim tsw As Boolean = False
        Do
            tsw = True
            For i = 1 To NoPH - 1
                If mList_OBP_Stat(i) < mList_OBP_Stat(i + 1) Then
                    Dim tOBP As Single = mList_OBP_Stat(i)
                    mList_OBP_Stat(i) = mList_OBP_Stat(i + 1)
                    mList_OBP_Stat(i + 1) = tOBP
                    tOBP = mList_OBP(i)
                    mList_OBP(i) = mList_OBP(i + 1)
                    mList_OBP(i + 1) = tOBP
                    tOBP = mList_OBP_Usage(i)
                    mList_OBP_Usage(i) = mList_OBP_Usage(i + 1)
                    mList_OBP_Usage(i + 1) = tOBP

                    tsw = False
                End If
            Next
        Loop Until tsw = True
        Do
            tsw = True
            For i = 1 To NoPH - 1
                If mList_SLG_Stat(i) < mList_SLG_Stat(i + 1) Then
                    Dim tSLG As Single = mList_SLG_Stat(i)
                    mList_SLG_Stat(i) = mList_SLG_Stat(i + 1)
                    mList_SLG_Stat(i + 1) = tSLG
                    tSLG = mList_SLG(i)
                    mList_SLG(i) = mList_SLG(i + 1)
                    mList_SLG(i + 1) = tSLG
                    tSLG = mList_SLG_Usage(i)
                    mList_SLG_Usage(i) = mList_SLG_Usage(i + 1)
                    mList_SLG_Usage(i + 1) = tSLG

                    tsw = False
                End If
            Next
        Loop Until tsw = True


        Do
            tsw = True
            For i = 1 To NoPH - 1
                If mList_BA_Stat(i) < mList_BA_Stat(i + 1) Then
                    Dim tBA As Single = mList_BA_Stat(i)
                    mList_BA_Stat(i) = mList_BA_Stat(i + 1)
                    mList_BA_Stat(i + 1) = tBA
                    tBA = mList_BA(i)
                    mList_BA(i) = mList_BA(i + 1)
                    mList_BA(i + 1) = tBA
                    tBA = mList_BA_Usage(i)
                    mList_BA_Usage(i) = mList_BA_Usage(i + 1)
                    mList_BA_Usage(i + 1) = tBA
                    tsw = False
                End If
            Next
        Loop Until tsw = True
    End Sub

    ''' <summary>
    ''' Builds the thresholds a bench player must beat. Critical unforced calls cover 3 - Outs
    ''' batters starting with the current one; every other call covers the current batter alone.
    ''' </summary>
    Public Sub GetLUList(Critical As Integer, bForce As Boolean)


        Dim tNoBats As Integer = 0
        Dim tBatted As Integer
        ReDim mLU_OBP(0)
        ReDim mLU_OBP_Stat(0)
        ReDim mLU_SLG(0)
        ReDim mLU_SLG_Stat(0)
        ReDim mLU_BA(0)
        ReDim mLU_BA_Stat(0)
        ReDim mLU_Old(0)
        ReDim mLU_Old_OBP(0)
        ReDim mLU_Old_SLG(0)
        ReDim mLU_Old_BA(0)

        tBatted = 3 - glGame(glData.RTSGame).Outs
        If Critical > 1 Or bForce = True Then tBatted = 1
        For i = 1 To tBatted
            ' Batting slots wrap after 9: BatterUp 8 with i = 3 gives 10, which becomes slot 1.
            Dim pBatterUp As Integer = glGame(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).BatterUp + i - 1
            Dim pSDP As Boolean = False

            If pBatterUp > 9 Then pBatterUp = pBatterUp - 9
            If pBatterUp = glGame(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).PitcherSlot Then pSDP = True

            ' The slot leads through Lineup to a BatStats index, and that entry's id is then used
            ' as a BatRoster index for the database lookup.
            pBatterUp = glGame(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).Lineup(pBatterUp)

            Dim tForce As Integer = 0
            If glGA(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).BatStats(pBatterUp).Field.POS = 1 Then
                tForce = 1
            End If

            pBatterUp = glGA(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).BatStats(pBatterUp).id
            tNoBats = tNoBats + 1
            ReDim Preserve mLU_OBP(tNoBats)
            ReDim Preserve mLU_OBP_Stat(tNoBats)
            ReDim Preserve mLU_SLG(tNoBats)
            ReDim Preserve mLU_SLG_Stat(tNoBats)
            ReDim Preserve mLU_BA(tNoBats)
            ReDim Preserve mLU_BA_Stat(tNoBats)
            ReDim Preserve mLU_Old(tNoBats)
            ReDim Preserve mLU_Old_OBP(tNoBats)
            ReDim Preserve mLU_Old_SLG(tNoBats)
            ReDim Preserve mLU_Old_BA(tNoBats)
            Dim pMainID As Integer = glGame(glData.RTSGame).glTeam(glGame(glData.RTSGame).Bat).BatRoster(pBatterUp).MainID
            With glBattersDB(pMainID)
                Dim myOBP As Single = 0
                Dim myBA As Single = 0
                Dim mySLG As Single = 0
                Dim mySLG_GT As Single = 0
                Dim myOBP_GT As Single = 0
                Dim myTotalAB As Integer = 0
                Dim tName As String = fGetFullName(.UID)
                If .Bats = 2 Then
                    tName = tName & " - LHB - "
                Else
                    tName = tName & " - RHB -"
                End If
                If .Stats.Real_T(GT.UseTotal) = 1 Then
                    myOBP_GT = .Stats.Real_T(GT.BA)
                    myOBP = .Stats.Real_T(GT.OBP)
                    mySLG = .Stats.Real_T(GT.SLG)
                    myTotalAB = .Stats.Real_T(GT.AB)
                Else
                    myOBP_GT = .Stats.Real_S(GT.BA)
                    myOBP = .Stats.Real_S(GT.OBP)
                    mySLG = .Stats.Real_S(GT.SLG)
                    myTotalAB = .Stats.Real_S(GT.AB)
                End If

                ' Pitchers with under 30 AB have their rates blended toward fixed baselines over
                ' 36 AB. For example, BA .100 in 12 AB gives (1.2 + 0.13 × 24) / 36 = .120.
                If myTotalAB < 30 And tForce = 1 Then
                    myOBP_GT = ((myOBP_GT * myTotalAB) + 0.13 * (36 - myTotalAB)) / 36
                    myOBP = ((myOBP * myTotalAB) + 0.16 * (36 - myTotalAB)) / 36
                    mySLG = ((mySLG * myTotalAB) + 0.2 * (36 - myTotalAB)) / 36
                End If

                tName = tName & " OBP: " & Format(myOBP, ".000")
                Dim pAdjust As Single = fAdjustOBPLRNew(pMainID)
                If pAdjust < 0 Then
                    tName = tName & Format(pAdjust, "")
                Else
                    tName = tName & "+" & Format(pAdjust, ".000")
                End If
                myOBP = myOBP + pAdjust
                tName = tName & "=" & Format(myOBP, ".000")

                tName = tName & " SLG: " & Format(mySLG, ".000")
                Dim pAdjustSlg As Single = fAdjustSLGLRNew(pMainID)
                If pAdjustSlg < 0 Then
                    tName = tName & Format(pAdjustSlg, "")
                Else
                    tName = tName & "+" & Format(pAdjustSlg, ".000")
                End If
                mySLG = mySLG + pAdjustSlg
                tName = tName & "=" & Format(mySLG, ".000")


                tName = tName & " BA: " & Format(myOBP_GT, ".000")

                If pAdjust < 0 Then
                    tName = tName & Format(pAdjust, "")
                Else
                    tName = tName & "+" & Format(pAdjust, ".000")
                End If
                myOBP_GT = myOBP_GT + pAdjust

                tName = tName & "=" & Format(myOBP_GT, ".000")
                If glData.Scenario Then
                End If
                mLU_OBP(tNoBats) = pBatterUp
                mLU_SLG(tNoBats) = pBatterUp
                mLU_BA(tNoBats) = pBatterUp
                mLU_Old(tNoBats) = pBatterUp
                ' Thresholds are filled only for unforced calls, and for the pitcher's slot only
                ' when its BA value exceeds 30; otherwise they stay 0.
                If bForce = False And (pSDP = False Or myOBP_GT > 30) Then
                    mLU_Old_OBP(tNoBats) = myOBP
                    mLU_Old_SLG(tNoBats) = mySLG
                    mLU_Old_BA(tNoBats) = myOBP_GT
                    ' Any stat above its glAI maximum sets all three to 100, so under the strict >
                    ' comparisons this batter can only be replaced by a stat above 100. Otherwise,
                    ' outside the pitcher's slot, the glAI margin is added, so a bench player must
                    ' beat the stat by that much.
                    If mLU_Old_OBP(tNoBats) > glAI.OBP_Max Then
                        mLU_Old_OBP(tNoBats) = 100
                        mLU_Old_SLG(tNoBats) = 100
                        mLU_Old_BA(tNoBats) = 100
                    Else
                        If pSDP = False Then mLU_Old_OBP(tNoBats) += glAI.OBP_Better
                    End If

                    If mLU_Old_SLG(tNoBats) > glAI.SLG_Max Then
                        mLU_Old_SLG(tNoBats) = 100
                        mLU_Old_OBP(tNoBats) = 100
                        mLU_Old_BA(tNoBats) = 100
                    Else
                        If pSDP = False Then mLU_Old_SLG(tNoBats) += glAI.SLG_Better
                    End If

                    If mLU_Old_BA(tNoBats) > glAI.BA_Max Then
                        mLU_Old_SLG(tNoBats) = 100
                        mLU_Old_OBP(tNoBats) = 100
                        mLU_Old_BA(tNoBats) = 100
                    Else
                        If pSDP = False Then mLU_Old_BA(tNoBats) += glAI.BA_Better
                    End If

                    mLU_OBP_Stat(tNoBats) = mLU_Old_OBP(tNoBats)
                    mLU_SLG_Stat(tNoBats) = mLU_Old_SLG(tNoBats)
                    mLU_BA_Stat(tNoBats) = mLU_Old_BA(tNoBats)
                    ' A block of 100 on the current batter (entry 1) sets veto code 1 for the
                    ' entry point.
                    If mLU_Old_BA(tNoBats) = 100 And i = 1 Then
                        mNoSub = 1
                    End If
                End If
            End With
        Next

        ' A single entry needs no sorting. Otherwise each ranking is sorted descending by
        ' threshold, while mLU_Old keeps batting order.
        If tBatted = 1 Then Exit Sub

        Dim tsw As Boolean = False
        Do
            tsw = True
            For i = 1 To tNoBats - 1
                If mLU_OBP_Stat(i) < mLU_OBP_Stat(i + 1) Then
                    Dim tOBP As Single = mLU_OBP_Stat(i)
                    mLU_OBP_Stat(i) = mLU_OBP_Stat(i + 1)
                    mLU_OBP_Stat(i + 1) = tOBP
                    tOBP = mLU_OBP(i)
                    mLU_OBP(i) = mLU_OBP(i + 1)
                    mLU_OBP(i + 1) = tOBP
                    tsw = False
                End If
            Next
        Loop Until tsw = True
        Do
            tsw = True
            For i = 1 To tNoBats - 1
                If mLU_SLG_Stat(i) < mLU_SLG_Stat(i + 1) Then
                    Dim tSLG As Single = mLU_SLG_Stat(i)
                    mLU_SLG_Stat(i) = mLU_SLG_Stat(i + 1)
                    mLU_SLG_Stat(i + 1) = tSLG
                    tSLG = mLU_SLG(i)
                    mLU_SLG(i) = mLU_SLG(i + 1)
                    mLU_SLG(i + 1) = tSLG
                    tsw = False
                End If
            Next
        Loop Until tsw = True


        Do
            tsw = True
            For i = 1 To tNoBats - 1
                If mLU_BA_Stat(i) < mLU_BA_Stat(i + 1) Then
                    Dim tBA As Single = mLU_BA_Stat(i)
                    mLU_BA_Stat(i) = mLU_BA_Stat(i + 1)
                    mLU_BA_Stat(i + 1) = tBA
                    tBA = mLU_BA(i)
                    mLU_BA(i) = mLU_BA(i + 1)
                    mLU_BA(i + 1) = tBA
                    tsw = False
                End If
            Next
        Loop Until tsw = True



    End Sub

    ''' <summary>
    ''' Stat of the lineup batter fGetLUBatter returns for offset ID, from total or season lines
    ''' with the L/R adjustment but without the margins, caps or pitcher blending used in
    ''' thresholds. BA uses the OBP adjustment, and a Type outside 1 to 3 returns 0.
    ''' </summary>
    Public Function GetActualStat(ID As Integer, Type As Integer) As Single
        Dim BatID As Integer = fGetLUBatter(glGame(glData.RTSGame).Bat, ID).MainID
        With glBattersDB(fGetLUBatter(glGame(glData.RTSGame).Bat, ID).MainID)
            Dim myOBP As Single = 0
            Dim myBA As Single = 0
            Dim mySLG As Single = 0
            Dim mySLG_GT As Single = 0
            Dim myOBP_GT As Single = 0
            If .Stats.Real_T(GT.UseTotal) = 1 Then
                myOBP_GT = .Stats.Real_T(GT.BA)
                myOBP = .Stats.Real_T(GT.OBP)
                mySLG = .Stats.Real_T(GT.SLG)
            Else
                myOBP_GT = .Stats.Real_S(GT.BA)
                myOBP = .Stats.Real_S(GT.OBP)
                mySLG = .Stats.Real_S(GT.SLG)
            End If
            Dim pBatOBP_LR As Single = fAdjustOBPLRNew(BatID)
            Dim pBatSLG_LR As Single = fAdjustSLGLRNew(BatID)
            Select Case Type
                Case 1
                    GetActualStat = myOBP + pBatOBP_LR
                Case 2
                    GetActualStat = mySLG + pBatSLG_LR
                Case 3
                    GetActualStat = myOBP_GT + pBatOBP_LR
            End Select
        End With
    End Function
    ''' <summary>
    ''' OBP adjustment for glBattersDB entry bID against the hand fGetPitcherHand_New gives for his
    ''' batting side. Code 42 or 47 in Matrix(6, 3) adds or subtracts .03, then code 16 found in the
    ''' matrix rows below adds or subtracts .03 each. The sum is halved. Example: hand 1, code 47
    ''' and one row with Matrix 16 give .06, halved to .03.
    ''' </summary>
    Public Function fAdjustOBPLRNew(bID As Integer) As Single
        fAdjustOBPLRNew = 0
        Dim pHand = fGetPitcherHand_New(glBattersDB(bID).Bats)
        Select Case glBattersDB(bID).Matrix(6, 3)
            Case 42
                If pHand = 2 Then
                    fAdjustOBPLRNew = 0.03
                Else
                    fAdjustOBPLRNew = -0.03
                End If
            Case 47
                If pHand = 1 Then
                    fAdjustOBPLRNew = 0.03
                Else
                    fAdjustOBPLRNew = -0.03
                End If
        End Select
        ' Rows count only where MatrixRL has a nonzero entry in column 6. With hand 1 MatrixRL
        ' supplies tLR and Matrix supplies tStat; with any other hand they swap.
        For i As Integer = 1 To 6
            If glBattersDB(bID).MatrixRL(i, 6) <> 0 Then

                Dim tLR As Integer = 0
                Dim tStat As Integer = 0
                If pHand = 1 Then
                    tLR = glBattersDB(bID).MatrixRL(i, 6)
                    tStat = glBattersDB(bID).Matrix(i, 6)
                Else
                    tStat = glBattersDB(bID).MatrixRL(i, 6)
                    tLR = glBattersDB(bID).Matrix(i, 6)
                End If

                If tLR = 16 Then
                    fAdjustOBPLRNew = fAdjustOBPLRNew - 0.03
                End If
                If tStat = 16 Then
                    fAdjustOBPLRNew = fAdjustOBPLRNew + 0.03
                End If
            End If
        Next
        fAdjustOBPLRNew = fAdjustOBPLRNew / 2
    End Function

    ''' <summary>
    ''' Same frame as fAdjustOBPLRNew applied to SLG, with a larger table of code pairs whose
    ''' amounts are summed and then halved.
    ''' </summary>
    Public Function fAdjustSLGLRNew(bID As Integer) As Single

        fAdjustSLGLRNew = 0
        Dim pHand = fGetPitcherHand_New(glBattersDB(bID).Bats)
        Select Case glBattersDB(bID).Matrix(6, 3)
            Case 42
                If pHand = 2 Then
                    fAdjustSLGLRNew = 0.03
                Else
                    fAdjustSLGLRNew = -0.03
                End If
            Case 47
                If pHand = 1 Then
                    fAdjustSLGLRNew = 0.03
                Else
                    fAdjustSLGLRNew = -0.03
                End If
        End Select
        For i As Integer = 1 To 6
            If glBattersDB(bID).MatrixRL(i, 6) <> 0 Then

                Dim tLR As Integer = 0
                Dim tStat As Integer = 0
                If pHand = 1 Then
                    tLR = glBattersDB(bID).MatrixRL(i, 6)
                    tStat = glBattersDB(bID).Matrix(i, 6)
                Else
                    tStat = glBattersDB(bID).MatrixRL(i, 6)
                    tLR = glBattersDB(bID).Matrix(i, 6)
                End If
                ' Each code pair is checked in both directions with opposite signs: tLR 16 with
                ' tStat 9 subtracts .08, while tLR 9 with tStat 16 adds .08. A pair not listed,
                ' such as 16 with 16, changes nothing.
                If tLR = 6 Then 'Power Lineout
                    If tStat <> 60 Then
                    Else
                        fAdjustSLGLRNew = fAdjustSLGLRNew - 0.03
                    End If
                End If
                If tLR = 60 Then
                    If tStat <> 6 Then
                    Else
                        fAdjustSLGLRNew = fAdjustSLGLRNew + 0.03
                    End If
                End If
                If tLR = 16 Then 'GB Arc (Ranger Out)
                    Select Case tStat
                        Case 6
                            fAdjustSLGLRNew = fAdjustSLGLRNew - 0.03
                        Case 7
                            fAdjustSLGLRNew = fAdjustSLGLRNew - 0.04
                        Case 8
                            fAdjustSLGLRNew = fAdjustSLGLRNew - 0.05
                        Case 9
                            fAdjustSLGLRNew = fAdjustSLGLRNew - 0.08
                        Case 10
                            fAdjustSLGLRNew = fAdjustSLGLRNew - 0.1
                        Case 11
                            fAdjustSLGLRNew = fAdjustSLGLRNew - 0.11
                        Case 60
                            fAdjustSLGLRNew = fAdjustSLGLRNew - 0.06
                    End Select
                End If
                If tStat = 16 Then 'GB Arc (Ranger Out)
                    Select Case tLR
                        Case 6
                            fAdjustSLGLRNew = fAdjustSLGLRNew + 0.03
                        Case 7
                            fAdjustSLGLRNew = fAdjustSLGLRNew + 0.04
                        Case 8
                            fAdjustSLGLRNew = fAdjustSLGLRNew + 0.05
                        Case 9
                            fAdjustSLGLRNew = fAdjustSLGLRNew + 0.08
                        Case 10
                            fAdjustSLGLRNew = fAdjustSLGLRNew + 0.1
                        Case 11
                            fAdjustSLGLRNew = fAdjustSLGLRNew + 0.11
                        Case 60
                            fAdjustSLGLRNew = fAdjustSLGLRNew + 0.06
                    End Select
                End If
                If tLR = 59 Then
                    Select Case tStat
                        Case 9
                            fAdjustSLGLRNew = fAdjustSLGLRNew - 0.03
                        Case 10
                            fAdjustSLGLRNew = fAdjustSLGLRNew - 0.05
                        Case 11
                            fAdjustSLGLRNew = fAdjustSLGLRNew - 0.06
                    End Select
                End If
                If tStat = 59 Then
                    Select Case tLR
                        Case 9
                            fAdjustSLGLRNew = fAdjustSLGLRNew + 0.03
                        Case 10
                            fAdjustSLGLRNew = fAdjustSLGLRNew + 0.05
                        Case 11
                            fAdjustSLGLRNew = fAdjustSLGLRNew + 0.06
                    End Select
                End If

            End If

        Next
        ' Example: hand 1, no 42 or 47 code and one row with MatrixRL 16 and Matrix 10 give -0.10,
        ' halved to -0.05.
        fAdjustSLGLRNew = fAdjustSLGLRNew / 2

    End Function
    ''' <summary>
    ''' Creates the scenario grids for this decision. MG holds the ranking title. MG1 lists the Type
    ''' ranking with each player's stat and, outside critical calls, his usage weight in brackets.
    ''' </summary>
    Public Sub Scenario_ShowPHLists(Critical As Integer, Type As Integer)
        MG = New Grid
        SetGrid(MG, 1, 3, 0, "111")
        MG.Margin = New Thickness(3)
        Dim bBrush As Brush = Brushes.White
        If glUserOptions.WhiteCB Then bBrush = Brushes.Black
        Select Case Type
            Case 1
                AddGridTB(MG, "OBP List", bBrush, 0, 0, "LU", 11, 1, 1, "", "")
            Case 2
                AddGridTB(MG, "SLG List", bBrush, 0, 0, "LU", 11, 1, 1, "", "")
            Case 3
                AddGridTB(MG, "BA List", bBrush, 0, 0, "LU", 11, 1, 1, "", "")
        End Select

        ' Grids are appended to the chart book stack in order, so the title appears above the
        ' table.
        glSeasonW.stk_Chartbook.Children.Add(MG)
        MG1 = New Grid

            ' MG1 gets at least three rows, so SetCriticalSubs can write up to three lineup rows
            ' beside a shorter bench ranking.
            Dim pRows As Integer = UBound(mList_OBP)
            If pRows < 3 Then pRows = 3
        SetGrid(MG1, pRows, 9, 0, "321321321")
        MG1.Margin = New Thickness(3)

        If glUserOptions.WhiteCB Then bBrush = Brushes.Black
            For l = 1 To UBound(mList_OBP)
                Dim pID As Integer = 0
                Dim pStat As Single = 0
            Dim pUsage As Integer = 0
            Select Case Type
                Case 1
                    pID = glGame(glData.RTSGame).glTeam(glGame(glData.RTSGame).Bat).BatRoster(mList_OBP(l)).MainID
                    pStat = mList_OBP_Stat(l)
                    pUsage = mList_OBP_Usage(l)
                Case 2
                    pID = glGame(glData.RTSGame).glTeam(glGame(glData.RTSGame).Bat).BatRoster(mList_SLG(l)).MainID
                    pStat = mList_SLG_Stat(l)
                    pUsage = mList_SLG_Usage(l)

                Case 3
                    pID = glGame(glData.RTSGame).glTeam(glGame(glData.RTSGame).Bat).BatRoster(mList_BA(l)).MainID
                    pStat = mList_BA_Stat(l)
                    pUsage = mList_BA_Usage(l)

            End Select
            Dim pName As String = fGetFullName(glBattersDB(pID).UID)
            If Critical <> 1 Then pName = pName & " [" & Format(pUsage, "") & "]"
            AddGridTB(MG1, Format(l, "") & ". " & pName, bBrush, l - 1, 0, "L", 11, 1, 1, "", "")
                AddGridTB(MG1, Format(pStat, "#.000"), bBrush, l - 1, 1, "R", 11, 1, 1, "", "")
            Next
            glSeasonW.stk_Chartbook.Children.Add(MG1)

    End Sub
End Module
