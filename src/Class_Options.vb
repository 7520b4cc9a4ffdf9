''' <summary>
''' Holds the season's option settings as one serializable object graph: c_SeasonOptions owns a
''' c_AutoPlayoff instance plus a long run of public fields and private backing fields. Runtime
''' serialization stores fields, including the private ones, not properties. Most properties read
''' and write their field unchanged. BF3, Rules2020DH9 and Rules2020 present Boolean fields as
''' Single values. The BPRAFT, BP2D6 and BPE setters clear one another, and BPRAFT also forces
''' Col4Umpire and Col6HR on. These three setters call ShowOptionsScreen(2) only when a True is
''' assigned while glData.ShowingOptions is set.
''' </summary>
<Serializable()> Public Class c_AutoPlayoff
    ''' <summary>
    ''' Each of the three arrays is declared with upper bound 3, so it has four elements, indices 0
    ''' to 3. The Integer slots start at 0 and the String slots at Nothing until assigned.
    ''' </summary>
    Public DayDelay(3) As Integer
    Public RoundName(3) As String
    Public GameFormat(3) As String
End Class

<Serializable()> Public Class c_SeasonOptions
    ''' <summary>
    ''' Every initializer in this block is False or 0, the same as the type default. Fields written
    ''' without one, such as Fix1983, bForFeited, Fix1970 and Champ, therefore also start False.
    ''' </summary>
    Public DBDDFix As Boolean = False
    Public Fix1983 As Boolean

    ''' <summary>
    ''' Created together with the options object, so AutoPlayoff is not Nothing on a newly
    ''' constructed instance, though its arrays hold only defaults.
    ''' </summary>
    Public AutoPlayoff As New c_AutoPlayoff
    ''' <summary>
    ''' Starts as Nothing, not an empty string, until assigned.
    ''' </summary>
    Public ForFeit As String
    Public Fix2023 As Boolean = False
    Public Fix2024 As Boolean = False
    Public Fix2024Fielding As Boolean = False
    Public Fix2025Fielding As Boolean = False
    Public Fix1981Batting As Boolean = False
    Public Fix2022 As Boolean = False
    Public ColorFix As Boolean = False
    Public TradeFix As Boolean = False
    Public bForFeited As Boolean
    Public FixBalks As Boolean = False
    Public FixRF9 As Boolean = False
    Public Closer1976 As Boolean = False
    Public Fix1950 As Boolean = False
    Public Fix1941P As Boolean = False
    Public Fix2021 As Boolean = False
    Public Fix2018 As Boolean = False
    Public Fix1985 As Boolean = False
    Public Fix1941 As Boolean = False
    ''' <summary>
    ''' Unlike the Boolean flags around it, Fix1969 is an Integer, so it holds a number rather than
    ''' an on/off switch and should be compared numerically.
    ''' </summary>
    Public Fix1969 As Integer
    Public Fix2015 As Boolean = False
    Public FixWebb As Boolean = False
    Public FixAll As Boolean = False
    ''' <summary>
    ''' These counters start at 0. They are separate storage from c_Data's fields with the same
    ''' names, so writing one set does not change the other.
    ''' </summary>
    Public SliderCount As Integer = 0
    Public CloserCount As Integer = 0
    Public SplitSchedule As Boolean = False
    Public Finished As Integer = 0
    Public WARCount As Integer = 0
    Public PVCount As Integer = 0
    Public Draft As Boolean = False
    Public Fix1970 As Boolean
    Public CloserUsageNew As Boolean = False
    Public CloserUsage As Boolean = False
    Public NewPitcher As Boolean = False
    Public WAR As Boolean = False
    Public PBImportNew As Boolean = False
    Public PBImport As Boolean = False
    Public PlayoffFix As Boolean = False

    Public PitcherCards As Boolean = False
    Public PitcherCardsNew As Boolean = False
    Public Closers As Boolean = False
    ''' <summary>
    ''' A separate field from c_Data.Champ; the two are not linked by either class.
    ''' </summary>
    Public Champ As Boolean

    ''' <summary>
    ''' Both strings start as Nothing. VB's = comparison treats Nothing as equal to "", but calling
    ''' a String instance member on Nothing throws.
    ''' </summary>
    Public EMailAttach_Admin As String
    Public EMailAttach_Team As String

    'Admin Options for This Season
    Private m_Roster25P As Integer
    ''' <summary>
    ''' Private backing fields start here. Booleans start False, numbers start 0 and strings start
    ''' Nothing. Because serialization stores these fields, renaming one changes the stored shape
    ''' even when the public property name stays the same.
    ''' </summary>
    Private m_RAFTTop As Boolean

    Private m_BF As Boolean
    ''' <summary>
    ''' m_Pitcher, m_SFRule and m_SaveRules are Integer codes; their explicit 0 matches the default.
    ''' </summary>
    Private m_Pitcher As Integer = 0
    Private m_AlwaysA As Boolean
    Private m_GenericPC As Boolean
    Private m_ReliefPitcherOption As Boolean
    Private m_ReduceHR As Boolean
    Private m_Reliever2 As Boolean
    Private m_SFRule As Integer = 0
    Private m_SFasSH As Boolean

    Private m_SaveRules As Integer = 0
    Private m_AutoTBC As Boolean
    Private m_TBCArm As Boolean
    Private m_ManualSteal As Boolean
    Private m_PHCD As Boolean
    Private m_BPE As Boolean
    Private m_BP2D6 As Boolean
    Private m_BPRAFT As Boolean
    Private m_RerollFielders As Boolean
    Private m_Col4Umpire As Boolean
    Private m_CB2014 As Boolean


    Private m_Col4Pivot As Boolean
    Private m_CrossEra As Boolean
    Private m_ShowPitchers As Boolean

    Private m_ShowPitchersBat As Boolean

    Private m_RealStandings As Boolean
    Private m_ShowWC As Boolean

    Private m_Usage_Force As Boolean
    Private m_StrictRotation As Boolean
    Private m_MissedGames As Boolean
    Private m_ScaleUsage As Boolean
    Private m_EarlyRestChart As Boolean
    Private m_MVP_By_League As Boolean
    Private m_CY_By_League As Boolean
    ''' <summary>
    ''' Both names start as Nothing, so MVP_Name and CY_Name return Nothing until something assigns
    ''' them.
    ''' </summary>
    Private m_MVP_Name As String
    Private m_CY_Name As String
    Private m_RAFTUsage As Boolean
    Private m_RealLU As Boolean
    Private m_RealTrans As Boolean
    Private m_AsPlayed As Boolean
    Private m_AsScheduled As Boolean
    Private m_Usage_Games As Integer
    Private m_Delete_Import As Boolean
    Private m_StrictBF2023 As Boolean
    Private m_SplitCards As Boolean
    Private m_Trades As Integer
    Private m_Keep_Profiles As Boolean
    Private m_Keep_Starts As Boolean
    Private m_Reset_Usage As Boolean
    Private m_Official As Integer
    Private m_StrictBF As Boolean
    Private m_StrictSchedule As Boolean
    ''' <summary>
    ''' Stored exactly as assigned; neither the field nor its property checks the format.
    ''' </summary>
    Private m_CommishEMail As String
    Private m_HRFreq As Integer
    Private m_Exhibition As Boolean
    Private m_Chartbook As Boolean
    Private m_EH As Boolean

    Private m_Roster25 As Boolean
    Private m_RL0 As Integer
    Private m_RL1 As Integer
    Private m_RL2 As Integer
    Private m_RLD1 As Integer
    Private m_RLD2 As Integer
    Private m_RLM1 As Integer
    Private m_RLM2 As Integer

    Private m_BFBoost_Hook As Boolean
    ''' <summary>
    ''' An Integer, whereas c_SingleTeam.DH is a Boolean; nothing here keeps the two in step.
    ''' </summary>
    Private mDH As Integer
    ''' <summary>
    ''' Also written by the BPRAFT setter, through the Col6HR property, whenever BPRAFT is assigned
    ''' True.
    ''' </summary>
    Private mCol6HR As Boolean

    Private m_Undo As Boolean
    Private m_Balk As Integer
    Private m_ShowUndo As Integer
    Private m_HomeAdvantage As Integer
    Private m_UsageByGames As Boolean
    ''' <summary>
    ''' A real Single that starts at 0.0; unlike m_BF3 it keeps fractional values.
    ''' </summary>
    Private m_Boost_Factor As Single
    ''' <summary>
    ''' Stored as Boolean although BF3 and Rules2020DH9 are exposed as Single.
    ''' </summary>
    Private m_BF3 As Boolean
    Private m_Rules2020DH9 As Boolean

    ''' <summary>
    ''' Same Boolean-behind-Single storage as m_BF3, exposed through Rules2020.
    ''' </summary>
    Private m_Rules2020 As Boolean

    'Admin Options
    Private m_AdminUseLimits As Boolean
    Private m_EarlyEraBoost As Boolean
    ''' <summary>
    ''' The three usage strings start as Nothing and are stored as given.
    ''' </summary>
    Private m_AdminBatUsage As String
    Private m_AdminStartUsage As String
    Private m_AdminReliefUsage As String
    Private m_teamTrack As Integer

    Private m_Col5New As Boolean
    Private mLRPriority As Boolean

    Private m_AdminProfileTeam As Integer
    Private m_AllowEdits As Boolean
    Private m_AllowPlayerEdits As Boolean
    Private m_AdminProfileIncBox As Boolean
    Private m_AdminProfileFrom As String
    Private m_AdminProfileEMail As Integer
    Private m_AdminImportFile As String
    Private m_AdminProfileDelete As Boolean
    Private m_AdminIncBox As Boolean
    Private m_AdminIncFile As Boolean
    Private m_AdminFrom As String
    Private m_AdminDelete As Boolean
    Private m_AdminMyTeam As Integer
    Private m_Generate As Boolean
    Private m_SplitBracket As Boolean

    ''' <summary>
    ''' RAFTTop and most properties after it are plain pass-throughs: no range check, no Nothing
    ''' check and no side effect. Negative integers and Nothing strings are stored unchanged. The
    ''' exceptions are BF3, Rules2020DH9, Rules2020, BPRAFT, BP2D6 and BPE.
    ''' </summary>
    Public Property RAFTTop As Boolean
        Get
            Return m_RAFTTop
        End Get
        Set
            m_RAFTTop = Value
        End Set
    End Property

    ''' <summary>
    ''' Only zero versus nonzero survives a write. Example: assigning 0.5 stores True, and the
    ''' getter returns CSng(True), which VB evaluates to -1. Assigning -3 also reads back -1, and
    ''' only 0 reads back 0. Callers should test the result against zero rather than expect 1 or the
    ''' value they wrote.
    ''' </summary>
    Public Property BF3 As Single
        Get
            Return CSng(m_BF3)
        End Get
        Set
            m_BF3 = (Value <> 0)
        End Set
    End Property
    ''' <summary>
    ''' Uses the same conversion as BF3. Any nonzero Single stores True and reads back as -1; 0
    ''' stores False and reads back as 0.
    ''' </summary>
    Public Property Rules2020DH9 As Single
        Get
            Return CSng(m_Rules2020DH9)
        End Get
        Set
            m_Rules2020DH9 = (Value <> 0)
        End Set
    End Property


    ''' <summary>
    ''' Uses the same conversion as BF3. For example, writing 2 and then reading gives -1, not 2.
    ''' </summary>
    Public Property Rules2020 As Single
        Get
            Return CSng(m_Rules2020)
        End Get
        Set
            m_Rules2020 = (Value <> 0)
        End Set
    End Property
    ''' <summary>
    ''' Unlike the three properties above, this value reads back exactly as written, fractions and
    ''' negatives included.
    ''' </summary>
    Public Property Boost_Factor As Single
        Get
            Return m_Boost_Factor
        End Get
        Set
            m_Boost_Factor = Value
        End Set
    End Property
    Public Property EarlyEraBoost As Boolean
        Get
            Return m_EarlyEraBoost
        End Get
        Set
            m_EarlyEraBoost = Value
        End Set
    End Property
    Public Property AdminUseLimits As Boolean
        Get
            Return m_AdminUseLimits
        End Get
        Set
            m_AdminUseLimits = Value
        End Set
    End Property
    Public Property AdminBatUsage As String
        Get
            Return m_AdminBatUsage
        End Get
        Set
            m_AdminBatUsage = Value
        End Set
    End Property
    Public Property AdminStartUsage As String
        Get
            Return m_AdminStartUsage
        End Get
        Set
            m_AdminStartUsage = Value
        End Set
    End Property
    Public Property AdminReliefUsage As String
        Get
            Return m_AdminReliefUsage
        End Get
        Set
            m_AdminReliefUsage = Value
        End Set
    End Property
    Public Property TeamTrack As Integer
        Get
            Return m_teamTrack
        End Get
        Set
            m_teamTrack = Value
        End Set
    End Property

    Public Property UsageByGames As Boolean
        Get
            Return m_UsageByGames
        End Get
        Set
            m_UsageByGames = Value
        End Set
    End Property
    Public Property HomeAdvantage As Integer
        Get
            Return m_HomeAdvantage
        End Get
        Set
            m_HomeAdvantage = Value
        End Set
    End Property

    ''' <summary>
    ''' An Integer kept apart from the Boolean Undo property; setting one does not affect the other.
    ''' </summary>
    Public Property ShowUndo As Integer
        Get
            Return m_ShowUndo
        End Get
        Set
            m_ShowUndo = Value
        End Set
    End Property
    Public Property Balk As Integer
        Get
            Return m_Balk
        End Get
        Set
            m_Balk = Value
        End Set
    End Property

    Public Property Undo As Boolean
        Get
            Return m_Undo
        End Get
        Set
            m_Undo = Value
        End Set
    End Property
    Public Property Col5New As Boolean
        Get
            Return m_Col5New
        End Get
        Set
            m_Col5New = Value
        End Set
    End Property
    ''' <summary>
    ''' Assigning BPRAFT = True forces this to True. A later False from a caller stands until BPRAFT
    ''' is assigned True again.
    ''' </summary>
    Public Property Col6HR As Boolean
        Get
            Return mCol6HR
        End Get
        Set
            mCol6HR = Value
        End Set
    End Property

    Public Property LRPriority As Boolean
        Get
            Return mLRPriority
        End Get
        Set
            mLRPriority = Value
        End Set
    End Property

    Public Property AdminProfileTeam As Integer
        Get
            Return m_AdminProfileTeam
        End Get
        Set
            m_AdminProfileTeam = Value
        End Set
    End Property
    Public Property AllowEdits As Boolean
        Get
            Return m_AllowEdits
        End Get
        Set
            m_AllowEdits = Value
        End Set
    End Property
    Public Property AllowPlayerEdits As Boolean
        Get
            Return m_AllowPlayerEdits
        End Get
        Set
            m_AllowPlayerEdits = Value
        End Set
    End Property

    Public Property AdminProfileIncBox As Boolean
        Get
            Return m_AdminProfileIncBox
        End Get
        Set
            m_AdminProfileIncBox = Value
        End Set
    End Property

    Public Property AdminProfileFrom As String
        Get
            Return m_AdminProfileFrom
        End Get
        Set
            m_AdminProfileFrom = Value
        End Set
    End Property
    Public Property AdminProfileEMail As Integer
        Get
            Return m_AdminProfileEMail
        End Get
        Set
            m_AdminProfileEMail = Value
        End Set
    End Property
    Public Property AdminImportFile As String
        Get
            Return m_AdminImportFile
        End Get
        Set
            m_AdminImportFile = Value
        End Set
    End Property
    Public Property AdminProfileDelete As Boolean
        Get
            Return m_AdminProfileDelete
        End Get
        Set
            m_AdminProfileDelete = Value
        End Set
    End Property

    Public Property AdminIncBox As Boolean
        Get
            Return m_AdminIncBox
        End Get
        Set
            m_AdminIncBox = Value
        End Set
    End Property
    Public Property AdminIncFile As Boolean
        Get
            Return m_AdminIncFile
        End Get
        Set
            m_AdminIncFile = Value
        End Set
    End Property

    Public Property AdminFrom As String
        Get
            Return m_AdminFrom
        End Get
        Set
            m_AdminFrom = Value
        End Set
    End Property

    Public Property AdminDelete As Boolean
        Get
            Return m_AdminDelete
        End Get
        Set
            m_AdminDelete = Value
        End Set
    End Property

    Public Property AdminMyTeam As Integer
        Get
            Return m_AdminMyTeam
        End Get
        Set
            m_AdminMyTeam = Value
        End Set
    End Property
    ''' <summary>
    ''' Holds any Integer with no range check; it is unrelated to the Boolean DH field on
    ''' c_SingleTeam.
    ''' </summary>
    Public Property DH As Integer
        Get
            Return mDH
        End Get
        Set
            mDH = Value
        End Set
    End Property


    Public Property Generate As Boolean
        Get
            Return m_Generate
        End Get
        Set
            m_Generate = Value
        End Set
    End Property

    Public Property Roster25P As Integer
        Get
            Return m_Roster25P
        End Get
        Set
            m_Roster25P = Value
        End Set
    End Property
    Public Property RL0 As Integer
        Get
            Return m_RL0
        End Get
        Set
            m_RL0 = Value
        End Set
    End Property
    Public Property RL1 As Integer
        Get
            Return m_RL1
        End Get
        Set
            m_RL1 = Value
        End Set
    End Property
    Public Property RL2 As Integer
        Get
            Return m_RL2
        End Get
        Set
            m_RL2 = Value
        End Set
    End Property


    Public Property RLD1 As Integer
        Get
            Return m_RLD1
        End Get
        Set
            m_RLD1 = Value
        End Set
    End Property


    Public Property RLD2 As Integer
        Get
            Return m_RLD2
        End Get
        Set
            m_RLD2 = Value
        End Set
    End Property

    Public Property RLM1 As Integer
        Get
            Return m_RLM1
        End Get
        Set
            m_RLM1 = Value
        End Set
    End Property

    Public Property RLM2 As Integer
        Get
            Return m_RLM2
        End Get
        Set
            m_RLM2 = Value
        End Set
    End Property

    Public Property EH As Boolean
        Get
            Return m_EH
        End Get
        Set
            m_EH = Value
        End Set
    End Property

    Public Property BFBoost_Hook As Boolean
        Get
            Return m_BFBoost_Hook
        End Get
        Set
            m_BFBoost_Hook = Value
        End Set
    End Property

    Public Property Chartbook As Boolean
        Get
            Return m_Chartbook
        End Get
        Set
            m_Chartbook = Value
        End Set
    End Property

    Public Property Exhibition As Boolean
        Get
            Return m_Exhibition
        End Get
        Set
            m_Exhibition = Value
        End Set
    End Property
    Public Property Roster25 As Boolean
        Get
            Return m_Roster25
        End Get
        Set
            m_Roster25 = Value
        End Set
    End Property


    Public Property BF As Boolean
        Get
            Return m_BF
        End Get
        Set
            m_BF = Value
        End Set
    End Property

    Public Property Pitcher As Integer
        Get
            Return m_Pitcher
        End Get
        Set
            m_Pitcher = Value
        End Set
    End Property

    Public Property AlwaysA As Boolean
        Get
            Return m_AlwaysA
        End Get
        Set
            m_AlwaysA = Value
        End Set
    End Property

    Public Property GenericPC As Boolean
        Get
            Return m_GenericPC
        End Get
        Set
            m_GenericPC = Value
        End Set
    End Property

    Public Property ReliefPitcherOption As Boolean
        Get
            Return m_ReliefPitcherOption
        End Get
        Set
            m_ReliefPitcherOption = Value
        End Set
    End Property

    Public Property ReduceHR As Boolean
        Get
            Return m_ReduceHR
        End Get
        Set
            m_ReduceHR = Value
        End Set
    End Property

    Public Property Reliever2 As Boolean
        Get
            Return m_Reliever2
        End Get
        Set
            m_Reliever2 = Value
        End Set
    End Property

    Public Property SFRule As Integer
        Get
            Return m_SFRule
        End Get
        Set
            m_SFRule = Value
        End Set
    End Property
    Public Property SFasSH As Boolean
        Get
            Return m_SFasSH
        End Get
        Set
            m_SFasSH = Value
        End Set
    End Property

    Public Property SaveRules As Integer
        Get
            Return m_SaveRules
        End Get
        Set
            m_SaveRules = Value
        End Set
    End Property
    Public Property AutoTBC As Boolean
        Get
            Return m_AutoTBC
        End Get
        Set
            m_AutoTBC = Value
        End Set
    End Property
    Public Property TBCArm As Boolean
        Get
            Return m_TBCArm
        End Get
        Set
            m_TBCArm = Value
        End Set
    End Property
    Public Property ManualSteal As Boolean
        Get
            Return m_ManualSteal
        End Get
        Set
            m_ManualSteal = Value
        End Set
    End Property
    Public Property PHCD As Boolean
        Get
            Return m_PHCD
        End Get
        Set
            m_PHCD = Value
        End Set
    End Property
    'Admin Options
    Public Property BPRAFT As Boolean
        Get
            ' BPRAFT, BP2D6 and BPE form a linked group. Example starting with all three False:
            ' BPRAFT = True clears BP2D6 and BPE and sets Col4Umpire and Col6HR. A following BPE =
            ' True clears BPRAFT but leaves Col4Umpire and Col6HR True.
            Return m_BPRAFT
        End Get
        Set
            ' The field is written first; the branch below then reads the stored value.
            m_BPRAFT = Value
            ' Only a True assignment starts the cascade. Assigning False just clears the field and
            ' leaves BP2D6, BPE, Col4Umpire, Col6HR and the screen untouched.
            If m_BPRAFT Then
                ' These go through the BP2D6 and BPE properties, so their setters run. Because the
                ' value is False, those setters skip their own branches: neither writes m_BPRAFT
                ' back nor calls ShowOptionsScreen. The screen call happens once per BPRAFT =
                ' True.
                BP2D6 = False
                BPE = False
                ' Both are forced True on every True assignment, even when BPRAFT was already
                ' True, so they overwrite any False set earlier.
                Col4Umpire = True
                Col6HR = True
                ' The call comes after all four dependent values are written, so anything it reads
                ' from these options already shows the complete change. When glData.ShowingOptions
                ' is False, only the field updates happen.
                If glData.ShowingOptions Then ShowOptionsScreen(2)
            End If
        End Set
    End Property

    Public Property BP2D6 As Boolean
        Get
            Return m_BP2D6
        End Get
        Set
            ' The field is written first; the branch below runs only when the value is True.
            m_BP2D6 = Value
            If m_BP2D6 Then
                ' Writes the m_BPRAFT field directly rather than through the BPRAFT property, so
                ' BPRAFT's branch does not run and Col4Umpire and Col6HR keep their values. m_BPE
                ' is not touched here. Example: BPE = True followed by BP2D6 = True leaves both
                ' True and BPRAFT False.
                m_BPRAFT = False
                ' One call per True assignment; a False assignment neither clears anything nor
                ' calls the screen.
                If glData.ShowingOptions Then ShowOptionsScreen(2)
            End If
        End Set
    End Property

    ''' <summary>
    ''' The counterpart of BP2D6: a True value clears only BPRAFT, and BP2D6 keeps whatever value it
    ''' had.
    ''' </summary>
    Public Property BPE As Boolean
        Get
            Return m_BPE
        End Get
        Set
            ' The field is written first; the branch below runs only when the value is True.
            m_BPE = Value
            If m_BPE Then
                ' Goes through the BPRAFT property with False. That setter's False path only
                ' clears m_BPRAFT, so Col4Umpire and Col6HR are left as they were and no extra
                ' screen call occurs.
                BPRAFT = False
                ' Called once, after m_BPRAFT has been cleared, so a redraw sees BPE True and
                ' BPRAFT False.
                If glData.ShowingOptions Then ShowOptionsScreen(2)
            End If
        End Set
    End Property

    Public Property RerollFielders As Boolean
        Get
            Return m_RerollFielders
        End Get
        Set
            m_RerollFielders = Value
        End Set
    End Property
    ''' <summary>
    ''' Besides direct assignment, the BPRAFT setter writes True here; the BP2D6 and BPE setters
    ''' never change it.
    ''' </summary>
    Public Property Col4Umpire As Boolean
        Get
            Return m_Col4Umpire
        End Get
        Set
            m_Col4Umpire = Value
        End Set
    End Property

    Public Property CB2014 As Boolean
        Get
            Return m_CB2014
        End Get
        Set
            m_CB2014 = Value
        End Set
    End Property
    Public Property Col4Pivot As Boolean
        Get
            Return m_Col4Pivot
        End Get
        Set
            m_Col4Pivot = Value
        End Set
    End Property
    Public Property CrossEra As Boolean
        Get
            Return m_CrossEra
        End Get
        Set
            m_CrossEra = Value
        End Set
    End Property
    'end Admin Options

    Public Property ShowPitchers As Boolean
        Get
            Return m_ShowPitchers
        End Get
        Set
            m_ShowPitchers = Value
        End Set
    End Property

    Public Property ShowPitchersBat As Boolean
        Get
            Return m_ShowPitchersBat
        End Get
        Set
            m_ShowPitchersBat = Value
        End Set
    End Property

    Public Property RealStandings As Boolean
        Get
            Return m_RealStandings
        End Get
        Set
            m_RealStandings = Value
        End Set
    End Property
    Public Property ShowWC As Boolean
        Get
            Return m_ShowWC
        End Get
        Set
            m_ShowWC = Value
        End Set
    End Property


    Public Property Usage_Force As Boolean
        Get
            Return m_Usage_Force
        End Get
        Set
            m_Usage_Force = Value
        End Set
    End Property

    Public Property StrictRotation As Boolean
        Get
            Return m_StrictRotation
        End Get
        Set
            m_StrictRotation = Value
        End Set
    End Property

    Public Property MissedGames As Boolean
        Get
            Return m_MissedGames
        End Get
        Set
            m_MissedGames = Value
        End Set
    End Property

    ''' <summary>
    ''' A plain pass-through like its neighbours; its False default comes from the Boolean type.
    ''' </summary>
    Public Property SplitBracket As Boolean
        Get
            Return m_SplitBracket
        End Get
        Set
            m_SplitBracket = Value
        End Set
    End Property

    Public Property ScaleUsage As Boolean
        Get
            Return m_ScaleUsage
        End Get
        Set
            m_ScaleUsage = Value
        End Set
    End Property

    Public Property EarlyRestChart As Boolean
        Get
            Return m_EarlyRestChart
        End Get
        Set
            m_EarlyRestChart = Value
        End Set
    End Property

    Public Property MVP_By_League As Boolean
        Get
            Return m_MVP_By_League
        End Get
        Set
            m_MVP_By_League = Value
        End Set
    End Property

    Public Property CY_By_League As Boolean
        Get
            Return m_CY_By_League
        End Get
        Set
            m_CY_By_League = Value
        End Set
    End Property

    ''' <summary>
    ''' Returns Nothing until assigned, since m_MVP_Name has no initializer.
    ''' </summary>
    Public Property MVP_Name As String
        Get
            Return m_MVP_Name
        End Get
        Set
            m_MVP_Name = Value
        End Set
    End Property

    Public Property CY_Name As String
        Get
            Return m_CY_Name
        End Get
        Set
            m_CY_Name = Value
        End Set
    End Property

    Public Property RAFTUsage As Boolean
        Get
            Return m_RAFTUsage
        End Get
        Set
            m_RAFTUsage = Value
        End Set
    End Property

    Public Property RealLU As Boolean
        Get
            Return m_RealLU
        End Get
        Set
            m_RealLU = Value
        End Set
    End Property

    Public Property RealTrans As Boolean
        Get
            Return m_RealTrans
        End Get
        Set
            m_RealTrans = Value
        End Set
    End Property

    Public Property AsPlayed As Boolean
        Get
            Return m_AsPlayed
        End Get
        Set
            m_AsPlayed = Value
        End Set
    End Property

    Public Property AsScheduled As Boolean
        Get
            Return m_AsScheduled
        End Get
        Set
            m_AsScheduled = Value
        End Set
    End Property

    ''' <summary>
    ''' Any Integer, including 0 or a negative value, is stored as given.
    ''' </summary>
    Public Property Usage_Games As Integer
        Get
            Return m_Usage_Games
        End Get
        Set
            m_Usage_Games = Value
        End Set
    End Property

    Public Property Delete_Import As Boolean
        Get
            Return m_Delete_Import
        End Get
        Set
            m_Delete_Import = Value
        End Set
    End Property

    Public Property StrictBF2023 As Boolean
        Get
            Return m_StrictBF2023
        End Get
        Set
            m_StrictBF2023 = Value
        End Set
    End Property


    Public Property SplitCards As Boolean
        Get
            Return m_SplitCards
        End Get
        Set
            m_SplitCards = Value
        End Set
    End Property
    ''' <summary>
    ''' Stored as given with no range check, like Official and HRFreq below.
    ''' </summary>
    Public Property Trades As Integer
        Get
            Return m_Trades
        End Get
        Set
            m_Trades = Value
        End Set
    End Property
    Public Property Keep_Profiles As Boolean
        Get
            Return m_Keep_Profiles
        End Get
        Set
            m_Keep_Profiles = Value
        End Set
    End Property
    Public Property Keep_Starts As Boolean
        Get
            Return m_Keep_Starts
        End Get
        Set
            m_Keep_Starts = Value
        End Set
    End Property

    Public Property Reset_Usage As Boolean
        Get
            Return m_Reset_Usage
        End Get
        Set
            m_Reset_Usage = Value
        End Set
    End Property
    ''' <summary>
    ''' An Integer code with no range check; it starts at 0.
    ''' </summary>
    Public Property Official As Integer
        Get
            Return m_Official
        End Get
        Set
            m_Official = Value
        End Set
    End Property

    Public Property StrictBF As Boolean
        Get
            Return m_StrictBF
        End Get
        Set
            m_StrictBF = Value
        End Set
    End Property
    Public Property StrictSchedule As Boolean
        Get
            Return m_StrictSchedule
        End Get
        Set
            m_StrictSchedule = Value
        End Set
    End Property

    ''' <summary>
    ''' Returns Nothing until assigned; no address format is checked.
    ''' </summary>
    Public Property CommishEMail As String
        Get
            Return m_CommishEMail
        End Get
        Set
            m_CommishEMail = Value
        End Set
    End Property

    ''' <summary>
    ''' The last option property. It starts at 0 and accepts any Integer unchanged.
    ''' </summary>
    Public Property HRFreq As Integer
        Get
            Return m_HRFreq
        End Get
        Set
            m_HRFreq = Value
        End Set
    End Property
End Class
