''' <summary>
''' Serializable lets runtime formatters such as BinaryFormatter store every field, private backing
''' fields included, under the field's own name. With such a formatter, a field added or renamed
''' later needs OptionalField for older saved files to load, and changing a field's type breaks
''' those files. Such formatters also skip constructors, so field initializers do not run on loaded
''' objects. XmlSerializer, by contrast, runs the constructor and reads only public fields and
''' properties.
''' </summary>
<Serializable()> Public Class c_UserOptions
    ''' <summary>
    ''' On a new instance, fields without an initializer start at False, 0 or Nothing. The explicit
    ''' False initializers match the type default.
    ''' </summary>
    Public FirstDraft As Boolean = False
    ''' <summary>
    ''' Every field type in this class is Boolean, Integer, Single, Double or String, and all of
    ''' them are serializable. Adding a field whose type is not marked Serializable makes a runtime
    ''' formatter throw SerializationException on save, unless that field is marked NonSerialized.
    ''' </summary>
    Public DraftVersion As Integer = 0
    ''' <summary>
    ''' Update and DraftVersion keep any Integer, negatives included. Nothing in this class
    ''' increments them or compares them to anything.
    ''' </summary>
    Public Update As Integer = 0

    ''' <summary>
    ''' Each property in this class stores into its own private field and does nothing else, so a
    ''' setter never raises an event, checks its value or touches another setting.
    ''' </summary>
    Private m_HighLightCard As Boolean = False
    Public Property HighLightCard() As Boolean
        Get
            Return m_HighLightCard
        End Get
        Set(Value As Boolean)
            m_HighLightCard = Value
        End Set
    End Property

    ''' <summary>
    ''' ShowFieldersInPlay and ShowFielders, further down, are separate fields, so setting one
    ''' leaves the other as it was.
    ''' </summary>
    Private m_ShowFieldersInPlay As Boolean = False
    Public Property ShowFieldersInPlay() As Boolean
        Get
            Return m_ShowFieldersInPlay
        End Get
        Set(Value As Boolean)
            m_ShowFieldersInPlay = Value
        End Set
    End Property

    ''' <summary>
    ''' XmlSerializer writes public fields as well as public read-write properties, so Tom and the
    ''' fields after it are saved either way. Only data binding needs a property.
    ''' </summary>
    Public Tom As Boolean
    ''' <summary>
    ''' DefaultPrinter and LastSeason are Nothing on a new instance. Calling a member such as Trim
    ''' or Length on them throws NullReferenceException until a value is set or loaded.
    ''' </summary>
    Public DefaultPrinter As String
    Public SlideShow As Boolean
    Public MainSound As Boolean
    ''' <summary>
    ''' XmlSerializer writes no element for a string that is Nothing, so after a save and load such
    ''' a string is still Nothing.
    ''' </summary>
    Public LastSeason As String

    ''' <summary>
    ''' A constructor-skipping formatter that loads a file saved without this field leaves
    ''' m_ShowSeasonDD at False, because that is the field's default value whether or not the
    ''' initializer runs.
    ''' </summary>
    Private m_ShowSeasonDD As Boolean = False
    Public Property ShowSeasonDD() As Boolean
        Get
            Return m_ShowSeasonDD
        End Get
        Set(Value As Boolean)
            m_ShowSeasonDD = Value
        End Set
    End Property

    ''' <summary>
    ''' LastEnc is stored exactly as given, and this class does nothing with its text beyond holding
    ''' it.
    ''' </summary>
    Private m_LastEnc As String
    Public Property LastEnc() As String
        Get
            Return m_LastEnc
        End Get
        Set(Value As String)
            m_LastEnc = Value
        End Set
    End Property

    Private m_HideBP As Boolean = False
    Public Property HideBP() As Boolean
        Get
            Return m_HideBP
        End Get
        Set(Value As Boolean)
            m_HideBP = Value
        End Set
    End Property

    Private m_RAFTColor As Boolean = False
    Public Property RAFTColor() As Boolean
        Get
            Return m_RAFTColor
        End Get
        Set(Value As Boolean)
            m_RAFTColor = Value
        End Set
    End Property

    Private m_UsePA As Boolean = False
    Public Property UsePA() As Boolean
        Get
            Return m_UsePA
        End Get
        Set(Value As Boolean)
            m_UsePA = Value
        End Set
    End Property

    Private m_LandStadium As Boolean = False
    Public Property LandStadium() As Boolean
        Get
            Return m_LandStadium
        End Get
        Set(Value As Boolean)
            m_LandStadium = Value
        End Set
    End Property

    ''' <summary>
    ''' LineupStats and Field are plain public fields, so WPF binding cannot reach them, unlike the
    ''' properties around them.
    ''' </summary>
    Public LineupStats As Integer
    ''' <summary>
    ''' Field here is a single Integer, unrelated to the Integer array of the same name in c_Sub.
    ''' </summary>
    Public Field As Integer

    Private m_ClickEntrance As Boolean
    Public Property ClickEntrance() As Boolean
        Get
            Return m_ClickEntrance
        End Get
        Set(Value As Boolean)
            m_ClickEntrance = Value
        End Set
    End Property

    ''' <summary>
    ''' DelayPark is an Integer with no lower or upper bound here. Because 0 is both its starting
    ''' value and a value a user may set, the two cases cannot be told apart.
    ''' </summary>
    Private m_DelayPark As Integer
    Public Property DelayPark() As Integer
        Get
            Return m_DelayPark
        End Get
        Set(Value As Integer)
            m_DelayPark = Value
        End Set
    End Property

    Private m_EditParks As Boolean
    Public Property EditParks() As Boolean
        Get
            Return m_EditParks
        End Get
        Set(Value As Boolean)
            m_EditParks = Value
        End Set
    End Property

    ''' <summary>
    ''' Each AIConfirm flag is stored on its own. Nothing here makes AIConfirmALL or AIConfirmALLD
    ''' set or clear the others.
    ''' </summary>
    Private m_AIConfirmPitcher As Boolean
    ''' <summary>
    ''' AIConfirmPitcher and the AIConfirm flags after it all default to False, so a new instance
    ''' starts with every one of them cleared.
    ''' </summary>
    Public Property AIConfirmPitcher() As Boolean
        Get
            Return m_AIConfirmPitcher
        End Get
        Set(Value As Boolean)
            m_AIConfirmPitcher = Value
        End Set
    End Property

    Private m_AIConfirmALL As Boolean
    Public Property AIConfirmALL() As Boolean
        Get
            Return m_AIConfirmALL
        End Get
        Set(Value As Boolean)
            m_AIConfirmALL = Value
        End Set
    End Property
    Private m_AIConfirmALLD As Boolean
    Public Property AIConfirmALLD() As Boolean
        Get
            Return m_AIConfirmALLD
        End Get
        Set(Value As Boolean)
            m_AIConfirmALLD = Value
        End Set
    End Property
    Private m_AIConfirmPH As Boolean
    Public Property AIConfirmPH() As Boolean
        Get
            Return m_AIConfirmPH
        End Get
        Set(Value As Boolean)
            m_AIConfirmPH = Value
        End Set
    End Property
    Private m_AIConfirmPR As Boolean
    Public Property AIConfirmPR() As Boolean
        Get
            Return m_AIConfirmPR
        End Get
        Set(Value As Boolean)
            m_AIConfirmPR = Value
        End Set
    End Property
    Private m_AIConfirmDef As Boolean
    Public Property AIConfirmDef() As Boolean
        Get
            Return m_AIConfirmDef
        End Get
        Set(Value As Boolean)
            m_AIConfirmDef = Value
        End Set
    End Property
    Private m_AIConfirmBP As Boolean
    Public Property AIConfirmBP() As Boolean
        Get
            Return m_AIConfirmBP
        End Get
        Set(Value As Boolean)
            m_AIConfirmBP = Value
        End Set
    End Property
    Private m_AIConfirmIBB As Boolean
    Public Property AIConfirmIBB() As Boolean
        Get
            Return m_AIConfirmIBB
        End Get
        Set(Value As Boolean)
            m_AIConfirmIBB = Value
        End Set
    End Property
    Private m_AIConfirmBunt As Boolean
    Public Property AIConfirmBunt() As Boolean
        Get
            Return m_AIConfirmBunt
        End Get
        Set(Value As Boolean)
            m_AIConfirmBunt = Value
        End Set
    End Property
    ''' <summary>
    ''' AIConfirmHR is the last of ten AIConfirm flags, counting from AIConfirmPitcher. Nothing here
    ''' loops over them, so a new flag in this group must be read by name wherever it is used.
    ''' </summary>
    Private m_AIConfirmHR As Boolean
    Public Property AIConfirmHR() As Boolean
        Get
            Return m_AIConfirmHR
        End Get
        Set(Value As Boolean)
            m_AIConfirmHR = Value
        End Set
    End Property
    ''' <summary>
    ''' Admin_Import and Admin_Export are Nothing on a new instance, and no path check happens here.
    ''' </summary>
    Private m_Admin_Import As String
    Public Property Admin_Import() As String
        Get
            Return m_Admin_Import
        End Get
        Set(Value As String)
            m_Admin_Import = Value
        End Set
    End Property
    ''' <summary>
    ''' Admin_Export is independent of Admin_Import, and setting one path never fills in the other.
    ''' </summary>
    Private m_Admin_Export As String
    Public Property Admin_Export() As String
        Get
            Return m_Admin_Export
        End Get
        Set(Value As String)
            m_Admin_Export = Value
        End Set
    End Property
    ''' <summary>
    ''' GrayChartbook and WhiteCB are separate flags. Both may be True at once, and nothing here
    ''' chooses between them.
    ''' </summary>
    Private m_GrayChartbook As Boolean
    Public Property GrayChartbook() As Boolean
        Get
            Return m_GrayChartbook
        End Get
        Set(Value As Boolean)
            m_GrayChartbook = Value
        End Set
    End Property
    ''' <summary>
    ''' AnimateSub is a public field, while the other Animate settings are properties, so among them
    ''' only AnimateSub is out of reach of WPF binding.
    ''' </summary>
    Public AnimateSub As Boolean
    ''' <summary>
    ''' DefaultSeason and LastSeason are both Strings that start as Nothing, and nothing here copies
    ''' one into the other.
    ''' </summary>
    Public DefaultSeason As String

    Private m_DefaultPhoto As Boolean
    Public Property DefaultPhoto() As Boolean
        Get
            Return m_DefaultPhoto
        End Get
        Set(Value As Boolean)
            m_DefaultPhoto = Value
        End Set
    End Property

    Private m_ToolTips As Boolean
    Public Property ToolTips() As Boolean
        Get
            Return m_ToolTips
        End Get
        Set(Value As Boolean)
            m_ToolTips = Value
        End Set
    End Property

    Private m_HiddenGE As Boolean
    Public Property HiddenGE() As Boolean
        Get
            Return m_HiddenGE
        End Get
        Set(Value As Boolean)
            m_HiddenGE = Value
        End Set
    End Property

    Private m_AutoInfield As Boolean
    Public Property AutoInfield() As Boolean
        Get
            Return m_AutoInfield
        End Get
        Set(Value As Boolean)
            m_AutoInfield = Value
        End Set
    End Property

    Private m_NOAPControl As Boolean
    Public Property NOAPControl() As Boolean
        Get
            Return m_NOAPControl
        End Get
        Set(Value As Boolean)
            m_NOAPControl = Value
        End Set
    End Property

    ''' <summary>
    ''' AutoAI and GSAI are independent flags, and nothing here keeps them in step.
    ''' </summary>
    Private m_AutoAI As Boolean
    Public Property AutoAI() As Boolean
        Get
            Return m_AutoAI
        End Get
        Set(Value As Boolean)
            m_AutoAI = Value
        End Set
    End Property

    ''' <summary>
    ''' ClickEOPRare and ClickEOP are separate settings, so ClickEOPRare keeps its value whatever
    ''' ClickEOP holds.
    ''' </summary>
    Private m_ClickEOPRare As Boolean
    Public Property ClickEOPRare() As Boolean
        Get
            Return m_ClickEOPRare
        End Get
        Set(Value As Boolean)
            m_ClickEOPRare = Value
        End Set
    End Property

    ''' <summary>
    ''' The field name differs from its property by the m_ prefix and a capital A. VB code ignores
    ''' case, but a field-based formatter saves the exact name m_Animation.
    ''' </summary>
    Private m_Animation As Boolean
    ''' <summary>
    ''' The names animation, animspeed and initialchartbook are lower case. Serializers that match
    ''' by property name, such as XmlSerializer, are case-sensitive, so saved names must match
    ''' exactly.
    ''' </summary>
    Public Property animation() As Boolean
        Get
            Return m_Animation
        End Get
        Set(Value As Boolean)
            m_Animation = Value
        End Set
    End Property

    ''' <summary>
    ''' Speed values are Single and start at 0. No setter in this class checks range, so any value
    ''' is stored, negatives included.
    ''' </summary>
    Private m_AnimSpeed As Single
    Public Property animspeed() As Single
        Get
            Return m_AnimSpeed
        End Get
        Set(Value As Single)
            m_AnimSpeed = Value
        End Set
    End Property

    Private m_WhiteCB As Boolean
    Public Property WhiteCB() As Boolean
        Get
            Return m_WhiteCB
        End Get
        Set(Value As Boolean)
            m_WhiteCB = Value
        End Set
    End Property

    ''' <summary>
    ''' Opacity values start at 0 on a new instance and accept any Single, including values outside
    ''' 0 to 1.
    ''' </summary>
    Private m_CBOpacity As Single
    Public Property CBOpacity() As Single
        Get
            Return m_CBOpacity
        End Get
        Set(Value As Single)
            m_CBOpacity = Value
        End Set
    End Property
    ''' <summary>
    ''' A value such as 0.1 is held as the nearest Single, about 0.100000001. Comparing a loaded
    ''' opacity with = against the Double 0.1 is therefore False, because the Single widens to
    ''' 0.10000000149 first.
    ''' </summary>
    Private m_SBOpacity As Single
    Public Property SBOpacity() As Single
        Get
            Return m_SBOpacity
        End Get
        Set(Value As Single)
            m_SBOpacity = Value
        End Set
    End Property
    Private m_CardOpacity As Single
    Public Property CardOpacity() As Single
        Get
            Return m_CardOpacity
        End Get
        Set(Value As Single)
            m_CardOpacity = Value
        End Set
    End Property
    Private m_FieldOpacity As Single
    Public Property FieldOpacity() As Single
        Get
            Return m_FieldOpacity
        End Get
        Set(Value As Single)
            m_FieldOpacity = Value
        End Set
    End Property
    ''' <summary>
    ''' ReplayFonts is a Single, while FontAdd, CardFontAdd and ParkFontAdd are Integers, so
    ''' ReplayFonts can hold a fraction such as 1.5 and the others cannot.
    ''' </summary>
    Private m_ReplayFonts As Single
    Public Property ReplayFonts() As Single
        Get
            Return m_ReplayFonts
        End Get
        Set(value As Single)
            m_ReplayFonts = value
        End Set
    End Property

    ''' <summary>
    ''' PosNumber is a Single, not an Integer. Converting it with CInt rounds half to even, so 2.5
    ''' gives 2 and 3.5 gives 4.
    ''' </summary>
    Private m_PosNumber As Single
    Public Property PosNumber() As Single
        Get
            Return m_PosNumber
        End Get
        Set(value As Single)
            m_PosNumber = value
        End Set
    End Property

    Private m_ReplayWL As Boolean
    Public Property ReplayWL() As Boolean
        Get
            Return m_ReplayWL
        End Get
        Set(value As Boolean)
            m_ReplayWL = value
        End Set
    End Property
    ''' <summary>
    ''' ShowPitcherStats and ShowMatchup are independent flags, and this class does not make one
    ''' hide the other.
    ''' </summary>
    Private m_ShowPitcherStats As Boolean
    Public Property ShowPitcherStats() As Boolean
        Get
            Return m_ShowPitcherStats
        End Get
        Set(value As Boolean)
            m_ShowPitcherStats = value
        End Set
    End Property

    Private m_ReplayOnCards As Boolean
    Public Property ReplayOnCards() As Boolean
        Get
            Return m_ReplayOnCards
        End Get
        Set(value As Boolean)
            m_ReplayOnCards = value
        End Set
    End Property
    ''' <summary>
    ''' Dice, ConfirmDice, AnimateDiceRolls and DiceSound are each stored separately. DiceSound is
    ''' an Integer rather than a flag, so it can hold more than two values.
    ''' </summary>
    Private m_Dice As Boolean
    Public Property Dice() As Boolean
        Get
            Return m_Dice
        End Get
        Set(value As Boolean)
            m_Dice = value
        End Set
    End Property
    Private m_CustomBackdrop As Boolean
    Public Property CustomBackdrop() As Boolean
        Get
            Return m_CustomBackdrop
        End Get
        Set(value As Boolean)
            m_CustomBackdrop = value
        End Set
    End Property

    Private m_AnimateRunners As Boolean
    Public Property AnimateRunners() As Boolean
        Get
            Return m_AnimateRunners
        End Get
        Set(value As Boolean)
            m_AnimateRunners = value
        End Set
    End Property
    ''' <summary>
    ''' AnimateRunnersSpeed is kept even while AnimateRunners is False, so turning the flag back on
    ''' reuses the last stored speed.
    ''' </summary>
    Private m_AnimateRunnersSpeed As Single
    Public Property AnimateRunnersSpeed() As Single
        Get
            Return m_AnimateRunnersSpeed
        End Get
        Set(value As Single)
            m_AnimateRunnersSpeed = value
        End Set
    End Property

    Private m_AnimateDiceRolls As Boolean
    Public Property AnimateDiceRolls() As Boolean
        Get
            Return m_AnimateDiceRolls
        End Get
        Set(value As Boolean)
            m_AnimateDiceRolls = value
        End Set
    End Property
    ''' <summary>
    ''' TransparentCards and TransparentLineups are only flags. The opacity Singles above hold their
    ''' own values and do not change when these flip.
    ''' </summary>
    Private m_TransparentCards As Boolean
    Public Property TransparentCards() As Boolean
        Get
            Return m_TransparentCards
        End Get
        Set(value As Boolean)
            m_TransparentCards = value
        End Set
    End Property
    Private m_TransparentLineups As Boolean
    Public Property TransparentLineups() As Boolean
        Get
            Return m_TransparentLineups
        End Get
        Set(value As Boolean)
            m_TransparentLineups = value
        End Set
    End Property
    ''' <summary>
    ''' ShowPark and LandStadium are independent flags, and both can be True.
    ''' </summary>
    Private m_ShowPark As Boolean
    Public Property ShowPark() As Boolean
        Get
            Return m_ShowPark
        End Get
        Set(value As Boolean)
            m_ShowPark = value
        End Set
    End Property
    ''' <summary>
    ''' DefaultSettings is backed by m_Default. Field-based formatters store m_Default, while
    ''' property-based serializers store DefaultSettings.
    ''' </summary>
    Private m_Default As Boolean
    Public Property DefaultSettings() As Boolean
        Get
            Return m_Default
        End Get
        Set(value As Boolean)
            m_Default = value
        End Set
    End Property

    Private m_AutoHideIcons As Boolean
    Public Property AutoHideIcons() As Boolean
        Get
            Return m_AutoHideIcons
        End Get
        Set(value As Boolean)
            m_AutoHideIcons = value
        End Set
    End Property
    Private m_ShowMatchup As Boolean
    Public Property ShowMatchup() As Boolean
        Get
            Return m_ShowMatchup
        End Get
        Set(value As Boolean)
            m_ShowMatchup = value
        End Set
    End Property
    ''' <summary>
    ''' WhiteBackground, WhiteCB and CustomBackdrop are three independent flags, and nothing here
    ''' stops more than one of them from being True.
    ''' </summary>
    Private m_WhiteBackground As Boolean
    Public Property WhiteBackground() As Boolean
        Get
            Return m_WhiteBackground
        End Get
        Set(value As Boolean)
            m_WhiteBackground = value
        End Set
    End Property
    Private m_ShowFielders As Boolean
    Public Property ShowFielders() As Boolean
        Get
            Return m_ShowFielders
        End Get
        Set(value As Boolean)
            m_ShowFielders = value
        End Set
    End Property
    ''' <summary>
    ''' Single division by 0 gives Infinity rather than throwing, so a caller that divides by a
    ''' speed still at its starting 0 gets Infinity until a nonzero value is set.
    ''' </summary>
    Private m_AnimateDiceRollsSpeed As Single
    Public Property AnimateDiceRollsSpeed() As Single
        Get
            Return m_AnimateDiceRollsSpeed
        End Get
        Set(value As Single)
            m_AnimateDiceRollsSpeed = value
        End Set
    End Property

    Private m_ConfirmDice As Boolean
    Public Property ConfirmDice() As Boolean
        Get
            Return m_ConfirmDice
        End Get
        Set(value As Boolean)
            m_ConfirmDice = value
        End Set
    End Property
    Private m_ClickEOP As Boolean
    Public Property ClickEOP() As Boolean
        Get
            Return m_ClickEOP
        End Get
        Set(value As Boolean)
            m_ClickEOP = value
        End Set
    End Property
    ''' <summary>
    ''' ChartbookSpeed, PlayercardSpeed and EOPSpeed follow the same pattern as the other speeds:
    ''' they accept any Single, including negatives or NaN, and start at 0.
    ''' </summary>
    Private m_ChartbookSpeed As Single
    Public Property ChartbookSpeed() As Single
        Get
            Return m_ChartbookSpeed
        End Get
        Set(value As Single)
            m_ChartbookSpeed = value
        End Set
    End Property
    Private m_PlayercardSpeed As Single
    Public Property PlayercardSpeed() As Single
        Get
            Return m_PlayercardSpeed
        End Get
        Set(value As Single)
            m_PlayercardSpeed = value
        End Set
    End Property
    ''' <summary>
    ''' FontAdd, CardFontAdd and ParkFontAdd are Integers that may be negative. They start at 0.
    ''' </summary>
    Private m_FontAdd As Integer
    Public Property FontAdd() As Integer
        Get
            Return m_FontAdd
        End Get
        Set(value As Integer)
            m_FontAdd = value
        End Set
    End Property
    ''' <summary>
    ''' CardFontAdd and ParkFontAdd are kept apart from FontAdd. This class never adds them
    ''' together, so any combined size is a sum the caller has to make.
    ''' </summary>
    Private m_CardFontAdd As Integer
    Public Property CardFontAdd() As Integer
        Get
            Return m_CardFontAdd
        End Get
        Set(value As Integer)
            m_CardFontAdd = value
        End Set
    End Property
    Private m_ParkFontAdd As Integer
    Public Property ParkFontAdd() As Integer
        Get
            Return m_ParkFontAdd
        End Get
        Set(value As Integer)
            m_ParkFontAdd = value
        End Set
    End Property
    Private m_EOPSpeed As Single
    Public Property EOPSpeed() As Single
        Get
            Return m_EOPSpeed
        End Get
        Set(value As Single)
            m_EOPSpeed = value
        End Set
    End Property
    ''' <summary>
    ''' TestRare is stored like any other flag, and a serializer writes it out with the rest, so a
    ''' value left True is still True after the next load.
    ''' </summary>
    Private m_TestRare As Boolean
    Public Property TestRare() As Boolean
        Get
            Return m_TestRare
        End Get
        Set(value As Boolean)
            m_TestRare = value
        End Set
    End Property

    Private m_GraphicalSchedule As Boolean
    Public Property GraphicalSchedule() As Boolean
        Get
            Return m_GraphicalSchedule
        End Get
        Set(value As Boolean)
            m_GraphicalSchedule = value
        End Set
    End Property

    ''' <summary>
    ''' Radio_Intro through Radio_Infield are nine separate flags. A new instance has all nine
    ''' False, and turning one on changes no other.
    ''' </summary>
    Private m_Radio_Intro As Boolean
    Public Property Radio_Intro() As Boolean
        Get
            Return m_Radio_Intro
        End Get
        Set(value As Boolean)
            m_Radio_Intro = value
        End Set
    End Property
    Private m_Radio_InnStart As Boolean
    Public Property Radio_InnStart() As Boolean
        Get
            Return m_Radio_InnStart
        End Get
        Set(value As Boolean)
            m_Radio_InnStart = value
        End Set
    End Property
    Private m_Radio_InnEnd As Boolean
    Public Property Radio_InnEnd() As Boolean
        Get
            Return m_Radio_InnEnd
        End Get
        Set(value As Boolean)
            m_Radio_InnEnd = value
        End Set
    End Property
    Private m_Radio_AtBat As Boolean
    Public Property Radio_AtBat() As Boolean
        Get
            Return m_Radio_AtBat
        End Get
        Set(value As Boolean)
            m_Radio_AtBat = value
        End Set
    End Property
    Private m_Radio_Highlight As Boolean
    Public Property Radio_Highlight() As Boolean
        Get
            Return m_Radio_Highlight
        End Get
        Set(value As Boolean)
            m_Radio_Highlight = value
        End Set
    End Property
    Private m_Radio_Sub As Boolean
    Public Property Radio_Sub() As Boolean
        Get
            Return m_Radio_Sub
        End Get
        Set(value As Boolean)
            m_Radio_Sub = value
        End Set
    End Property
    Private m_Radio_Booth As Boolean
    Public Property Radio_Booth() As Boolean
        Get
            Return m_Radio_Booth
        End Get
        Set(value As Boolean)
            m_Radio_Booth = value
        End Set
    End Property
    Private m_Radio_Finish As Boolean
    Public Property Radio_Finish() As Boolean
        Get
            Return m_Radio_Finish
        End Get
        Set(value As Boolean)
            m_Radio_Finish = value
        End Set
    End Property
    Private m_Radio_Infield As Boolean
    Public Property Radio_Infield() As Boolean
        Get
            Return m_Radio_Infield
        End Get
        Set(value As Boolean)
            m_Radio_Infield = value
        End Set
    End Property


    ''' <summary>
    ''' GameIntroSound, Play7th, the Commercials pair and the other sound flags below are each
    ''' stored on their own. None of them is derived from MainSound, which is a public field near
    ''' the top of the class.
    ''' </summary>
    Private m_GameIntroSound As Boolean
    Public Property GameIntroSound() As Boolean
        Get
            Return m_GameIntroSound
        End Get
        Set(value As Boolean)
            m_GameIntroSound = value
        End Set
    End Property

    Private m_Play7th As Boolean
    Public Property Play7th() As Boolean
        Get
            Return m_Play7th
        End Get
        Set(value As Boolean)
            m_Play7th = value
        End Set
    End Property
    Private m_Commercials As Boolean
    Public Property Commercials() As Boolean
        Get
            Return m_Commercials
        End Get
        Set(value As Boolean)
            m_Commercials = value
        End Set
    End Property
    ''' <summary>
    ''' CommercialsStop keeps its value even when Commercials is False.
    ''' </summary>
    Private m_CommercialsStop As Boolean
    Public Property CommercialsStop() As Boolean
        Get
            Return m_CommercialsStop
        End Get
        Set(value As Boolean)
            m_CommercialsStop = value
        End Set
    End Property
    Private m_TableTopSound As Boolean
    Public Property TableTopSound() As Boolean
        Get
            Return m_TableTopSound
        End Get
        Set(value As Boolean)
            m_TableTopSound = value
        End Set
    End Property
    Private m_BackGroundSound As Boolean
    Public Property BackGroundSound() As Boolean
        Get
            Return m_BackGroundSound
        End Get
        Set(value As Boolean)
            m_BackGroundSound = value
        End Set
    End Property
    Private m_InGameSound As Boolean
    Public Property InGameSound() As Boolean
        Get
            Return m_InGameSound
        End Get
        Set(value As Boolean)
            m_InGameSound = value
        End Set
    End Property
    Private m_StopCrowd As Boolean
    Public Property StopCrowd() As Boolean
        Get
            Return m_StopCrowd
        End Get
        Set(value As Boolean)
            m_StopCrowd = value
        End Set
    End Property
    ''' <summary>
    ''' DiceSound accepts any Integer, negatives included, and this class does not map it to
    ''' anything.
    ''' </summary>
    Private m_DiceSound As Integer
    Public Property DiceSound() As Integer
        Get
            Return m_DiceSound
        End Get
        Set(value As Integer)
            m_DiceSound = value
        End Set
    End Property
    ''' <summary>
    ''' Volume is a Single with no clamp and starts at 0.
    ''' </summary>
    Private m_Volume As Single
    Public Property Volume() As Single
        Get
            Return m_Volume
        End Get
        Set(value As Single)
            m_Volume = value
        End Set
    End Property
    Private m_GSAI As Boolean
    Public Property GSAI() As Boolean
        Get
            Return m_GSAI
        End Get
        Set(value As Boolean)
            m_GSAI = value
        End Set
    End Property


    'Program Size Declarations
    Public w_Width As Double
    Public w_Height As Double
    ''' <summary>
    ''' Width and height keep fractions as Double, but Top and Left are Integer. Storing a
    ''' fractional position rounds half to even, so 12.5 becomes 12 and 13.5 becomes 14.
    ''' </summary>
    Public w_Top As Integer
    Public w_Left As Integer
    ''' <summary>
    ''' w_State stores any Integer, and a later cast of it to an enum type does not check that the
    ''' number names a defined member.
    ''' </summary>
    Public w_State As Integer

    ''' <summary>
    ''' The backing field and the property share the same lower-case name apart from the m_ prefix,
    ''' so field-based formatters save this value as m_initialchartbook.
    ''' </summary>
    Private m_initialchartbook As Integer
    Public Property initialchartbook() As Integer
        Get
            Return m_initialchartbook
        End Get
        Set(Value As Integer)
            m_initialchartbook = Value
        End Set
    End Property

End Class
