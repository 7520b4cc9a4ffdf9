Imports System.Data.SqlClient
Imports Microsoft.Win32
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Controls.Primitives

Partial Public Class w_Season
    Inherits Window

    ''' <summary>
    ''' Boolean fields start as False because there is no initializer, so any read before the first
    ''' assignment sees False.
    ''' </summary>
    Dim mResized As Boolean
    ''' <summary>
    ''' Starts as False for the same reason as mResized; nothing in this declaration assigns it.
    ''' </summary>
    Dim mFirstNew As Boolean

    ''' <summary>
    ''' Every control reference from here on is declared WithEvents, so a method can handle its
    ''' events with a Handles clause that names the field. Assigning a different element to the
    ''' field moves those handlers to the new element and detaches them from the old one. Setting
    ''' the field to Nothing detaches them. Until the field is assigned it is Nothing and none of
    ''' its handlers can fire.
    ''' </summary>
    Friend WithEvents bdr_Main As Border
    Friend WithEvents dp_main As DockPanel
    ''' <summary>
    ''' A WPF Popup is shown only while IsOpen is True and renders in its own top-level window, so
    ''' the window's layout panels never clip it.
    ''' </summary>
    Friend WithEvents pu_seasonreset As Popup
    Friend WithEvents bdr_puseasonreset As Border
    Friend WithEvents g_seasonreset As Grid
    Friend WithEvents tb_reset As TextBlock
    Friend WithEvents stk_reset1 As StackPanel
    Friend WithEvents stk_reset2 As StackPanel
    Friend WithEvents stk_resetbuttons As StackPanel
    Friend WithEvents pu_score As Popup
    Friend WithEvents bdr_puscore As Border
    Friend WithEvents g_puscore As Grid
    Friend WithEvents tbscoresub As TextBlock
    Friend WithEvents cmbScoreSub As ComboBox
    Friend WithEvents stkScoreSub As StackPanel
    Friend WithEvents stk_puscore As StackPanel
    Friend WithEvents pu_scorefielding As Popup
    Friend WithEvents bdr_puscorefielding As Border
    Friend WithEvents g_puscorefielding As Grid
    Friend WithEvents g_puscorefieldingtot As Grid
    Friend WithEvents stk_puscorefieldingbutton As StackPanel
    Friend WithEvents dp_mnusummary As DockPanel
    ''' <summary>
    ''' Menu entries come as a Border and a Label that share a number. Since none of these fields
    ''' has an initializer, the order of the declarations has no effect at run time.
    ''' </summary>
    Friend WithEvents bdrmenu1 As Border
    Friend WithEvents lblmenu1 As Label
    Friend WithEvents bdrmenu2 As Border
    Friend WithEvents lblmenu2 As Label
    Friend WithEvents bdrmenu3 As Border
    Friend WithEvents lblmenu3 As Label
    Friend WithEvents bdrmenu12 As Border
    Friend WithEvents lblmenu12 As Label
    Friend WithEvents bdrmenu8 As Border
    Friend WithEvents lblmenu8 As Label
    Friend WithEvents bdrmenu4 As Border
    Friend WithEvents lblmenu4 As Label
    Friend WithEvents bdrmenu5 As Border
    Friend WithEvents lblmenu5 As Label
    Friend WithEvents bdrmenu6 As Border
    Friend WithEvents lblmenu6 As Label
    Friend WithEvents bdrmenu7 As Border
    Friend WithEvents lblmenu7 As Label
    Friend WithEvents bdrmenu9 As Border
    Friend WithEvents lblmenu9 As Label
    Friend WithEvents bdrmenu10 As Border
    Friend WithEvents lblmenu10 As Label
    Friend WithEvents bdrmenu11 As Border
    Friend WithEvents lblmenu11 As Label
    Friend WithEvents bdrmenu13 As Border
    Friend WithEvents lblmenu13 As Label
    Friend WithEvents dp_mnumain As DockPanel
    Friend WithEvents bdrmenumain1 As Border
    Friend WithEvents lblmenumain1 As Label
    Friend WithEvents bdrmenumain2 As Border
    Friend WithEvents lblmenumain2 As Label
    Friend WithEvents bdrmenumain3 As Border
    Friend WithEvents lblmenumain3 As Label
    Friend WithEvents bdrmenumain4 As Border
    Friend WithEvents lblmenumain4 As Label
    Friend WithEvents bdrmenumain5 As Border
    Friend WithEvents lblmenumain5 As Label
    Friend WithEvents bdrmenumain7 As Border
    Friend WithEvents lblmenumain7 As Label
    Friend WithEvents bdrmenumain8 As Border
    Friend WithEvents lblmenumain8 As Label
    ''' <summary>
    ''' bdrmenumain6 comes after 7 and 8, but field order carries no meaning here, so these
    ''' declarations can be reordered without changing behaviour.
    ''' </summary>
    Friend WithEvents bdrmenumain6 As Border
    Friend WithEvents lblmenumain6 As Label
    Friend WithEvents dp_help_main As DockPanel
    Friend WithEvents bdrhelpmain As Border
    Friend WithEvents g_helpmain_Header As Grid
    Friend WithEvents lblhelpmainName As Label
    Friend WithEvents bdrhelpButton As Border
    Friend WithEvents imghelpmainLogo As Image
    Friend WithEvents stk_help_main As StackPanel
    Friend WithEvents stk_help_main1 As StackPanel
    ''' <summary>
    ''' A WPF RichTextBox has no Text property; its content is read and written through Document, a
    ''' FlowDocument.
    ''' </summary>
    Friend WithEvents rtbhelpmain As RichTextBox
    Friend WithEvents dp_menumain1 As DockPanel
    Friend WithEvents g_mainscreen As Grid
    Friend WithEvents bdr_icons As Border
    Friend WithEvents stk_icons As StackPanel
    Friend WithEvents bdr_mainscreen As Border
    Friend WithEvents cmb_MainSeason As ComboBox
    Friend WithEvents stk_LastSeason As StackPanel
    Friend WithEvents stk_Enc As StackPanel
    Friend WithEvents g_seasons As Grid
    Friend WithEvents stk_Seasons As StackPanel
    Friend WithEvents dp_menu1 As DockPanel
    Friend WithEvents bdrschedule As Border
    Friend WithEvents g_Schedule_Header As Grid
    Friend WithEvents imgScheduleLogo As Image
    Friend WithEvents lblScheduleName As Label
    Friend WithEvents g_Header As Grid
    Friend WithEvents grd_autoplay1 As Grid
    Friend WithEvents stk_autoplay As StackPanel
    Friend WithEvents stk_nav As StackPanel
    Friend WithEvents sv_schedule As ScrollViewer
    Friend WithEvents g_Schedule As Grid
    Friend WithEvents sv_RTS As ScrollViewer
    Friend WithEvents g_RTS As Grid
    Friend WithEvents sv_replaydaily As ScrollViewer
    Friend WithEvents g_ReplayDaily As Grid
    Friend WithEvents bdr_replaydaily As Border
    Friend WithEvents tbdaily1 As TextBlock
    Friend WithEvents tbdaily2 As TextBlock
    Friend WithEvents stk_replaydaily1 As StackPanel
    Friend WithEvents stk_replaydaily2 As StackPanel
    Friend WithEvents stk_replaydaily3 As StackPanel
    Friend WithEvents stk_replaydaily4 As StackPanel
    Friend WithEvents stk_replaydaily5 As StackPanel
    Friend WithEvents sv_TeamTrack As ScrollViewer
    Friend WithEvents g_TeamTrack As Grid
    Friend WithEvents bdr_TeamTrack As Border
    Friend WithEvents stk_TeamTrack1 As StackPanel
    Friend WithEvents stk_TeamTrack2 As StackPanel
    Friend WithEvents stk_TeamTrack3 As StackPanel
    Friend WithEvents stk_TeamTrack4 As StackPanel
    Friend WithEvents stk_TeamTrack5 As StackPanel
    Friend WithEvents dp_menu2 As DockPanel
    Friend WithEvents bdrstandings As Border
    Friend WithEvents g_standings_Header As Grid
    Friend WithEvents lblstandingsName As Label
    Friend WithEvents imgstandingsLogo As Image
    Friend WithEvents stk_standings_menu As StackPanel
    Friend WithEvents sb_Standings As ScrollViewer
    Friend WithEvents g_Standings As Grid
    Friend WithEvents dp_menu3 As DockPanel
    Friend WithEvents bdrStats As Border
    Friend WithEvents g_stats_Header As Grid
    Friend WithEvents lblStatsName As Label
    Friend WithEvents imgStatsLogo As Image
    Friend WithEvents stk_stats_header As StackPanel
    ''' <summary>
    ''' WPF keeps no link between two DataGrid controls. Any matching of columns, widths or scroll
    ''' position between dg_Stats and dg_StatsFooter has to be done explicitly.
    ''' </summary>
    Friend WithEvents dg_Stats As DataGrid
    Friend WithEvents dg_StatsFooter As DataGrid
    Friend WithEvents dp_menu4 As DockPanel
    Friend WithEvents bdrteam As Border
    Friend WithEvents g_Team_Header As Grid
    Friend WithEvents imgTeamPrint As Image
    Friend WithEvents imgTeamHTML As Image
    Friend WithEvents imgTeamLogo As Image
    Friend WithEvents lblTeamName As Label
    Friend WithEvents lblTeamDiv As Label
    Friend WithEvents stk_teamMenu As StackPanel
    Friend WithEvents bdrmenuteam1 As Border
    Friend WithEvents lblmenuteam1 As Label
    Friend WithEvents bdrmenuteam2 As Border
    Friend WithEvents lblmenuteam2 As Label
    Friend WithEvents bdrmenuteam3 As Border
    Friend WithEvents lblmenuteam3 As Label
    Friend WithEvents bdrmenuteam4 As Border
    Friend WithEvents lblmenuteam4 As Label
    Friend WithEvents bdrmenuteam5 As Border
    Friend WithEvents lblmenuteam5 As Label
    Friend WithEvents bdrmenuteam6 As Border
    Friend WithEvents lblmenuteam6 As Label
    Friend WithEvents bdrmenuteam7 As Border
    Friend WithEvents lblmenuteam7 As Label
    Friend WithEvents bdrmenuteam8 As Border
    Friend WithEvents lblmenuteam8 As Label
    Friend WithEvents bdrmenuteam9 As Border
    Friend WithEvents lblmenuteam9 As Label
    Friend WithEvents stk_TeamExit As StackPanel
    Friend WithEvents cmbTTeam As ComboBox
    Friend WithEvents stk_stats_header_t As StackPanel
    ''' <summary>
    ''' Same pairing as dg_Stats and dg_StatsFooter; nothing in WPF ties dg_Stats_t and
    ''' dg_StatsFooter_t together.
    ''' </summary>
    Friend WithEvents dg_Stats_t As DataGrid
    Friend WithEvents dg_StatsFooter_t As DataGrid
    Friend WithEvents sv_teamsummary As ScrollViewer
    Friend WithEvents dp_TeamStuff As DockPanel
    Friend WithEvents dp_teamavailability As DockPanel
    Friend WithEvents g_Team_Usage_Header As Grid
    Friend WithEvents stk_Team_Usage As StackPanel
    Friend WithEvents sv_av_Transactions As ScrollViewer
    Friend WithEvents g_av_Transactions As Grid
    Friend WithEvents g_av_holder As Grid
    Friend WithEvents g_av_header1 As Grid
    ''' <summary>
    ''' sv_av_header2, sv_av_body1 and sv_av_body2 are separate ScrollViewers. Each scrolls on its
    ''' own unless offsets are copied from one to another.
    ''' </summary>
    Friend WithEvents sv_av_header2 As ScrollViewer
    Friend WithEvents g_av_header2 As Grid
    Friend WithEvents sv_av_body1 As ScrollViewer
    Friend WithEvents g_av_body1 As Grid
    Friend WithEvents sv_av_body2 As ScrollViewer
    Friend WithEvents g_av_body2 As Grid
    Friend WithEvents dp_teamlineups As DockPanel
    Friend WithEvents stk_Team_Lineup_Header As StackPanel
    Friend WithEvents g_Team_Lineup_Selection_Header As Grid
    Friend WithEvents sv_teamlineup As ScrollViewer
    Friend WithEvents g_Team_Lineup_Selection As Grid
    Friend WithEvents g_setuplineupT As Grid
    Friend WithEvents g_lineup_HeaderT As Grid
    Friend WithEvents g_lineupT As Grid
    Friend WithEvents g_Team_Lineup_Footer As Grid
    Friend WithEvents bdr_BallparkCardT As Border
    Friend WithEvents g_BallparkCardT As Grid
    Friend WithEvents bdr_BallparkCardT2D6 As Border
    Friend WithEvents g_BallparkCardT2D6 As Grid
    Friend WithEvents bdr_BatCardT As Border
    Friend WithEvents g_BatCardT As Grid
    Friend WithEvents g_BatHeaderT As Grid
    Friend WithEvents g_BatFieldingT As Grid
    Friend WithEvents g_BatMainT As Grid
    Friend WithEvents g_BatStatsT As Grid
    ''' <summary>
    ''' A Canvas neither sizes nor arranges its children. Each child is placed only by its
    ''' Canvas.Left and Canvas.Top values, and a child without them sits at the top-left corner. The
    ''' same holds for cnv_FieldSetup and cnvField.
    ''' </summary>
    Friend WithEvents cnv_FieldSetupT As Canvas
    Friend WithEvents dp_Team_Usage As DockPanel
    Friend WithEvents g_Team_UsageAll As Grid
    Friend WithEvents g_Team_Usage_HeaderB As Grid
    Friend WithEvents sv_Team_UsageB As ScrollViewer
    Friend WithEvents g_Team_UsageB As Grid
    Friend WithEvents g_Team_Usage_HeaderP As Grid
    Friend WithEvents sv_Team_UsageP As ScrollViewer
    Friend WithEvents lblHighlightName As Label
    Friend WithEvents stk_highlights As StackPanel
    Friend WithEvents sv_highlights_menu As ScrollViewer
    Friend WithEvents stk_highlights_menu As StackPanel
    Friend WithEvents sv_highlights As ScrollViewer
    Friend WithEvents stk_highlights_Detail As StackPanel
    Friend WithEvents dp_menu9 As DockPanel
    Friend WithEvents g_analysis As Grid
    Friend WithEvents dp_menu10 As DockPanel
    Friend WithEvents bdrweb As Border
    Friend WithEvents g_web_Header As Grid
    Friend WithEvents lblwebName As Label
    Friend WithEvents imgwebLogo As Image
    Friend WithEvents stk_web_menu As StackPanel
    Friend WithEvents bdrmenuweb1 As Border
    Friend WithEvents lblmenuweb1 As Label
    Friend WithEvents bdrmenuweb2 As Border
    Friend WithEvents lblmenuweb2 As Label
    Friend WithEvents g_webcreate As Grid
    Friend WithEvents stk_reports1 As StackPanel
    Friend WithEvents stk_reports2 As StackPanel
    Friend WithEvents stk_reports3 As StackPanel
    Friend WithEvents stk_webcontrol As StackPanel
    Friend WithEvents stk_webnav As StackPanel
    ''' <summary>
    ''' The WPF WebBrowser wraps a native browser control. It always paints over WPF elements in its
    ''' area whatever their z-order, and WPF opacity, clipping and transforms do not apply to it.
    ''' </summary>
    Friend WithEvents webControl As WebBrowser
    Friend WithEvents dp_menu11 As DockPanel
    Friend WithEvents bdrTrading As Border
    Friend WithEvents g_Trading_Header As Grid
    Friend WithEvents lblTradingName As Label
    Friend WithEvents imgTradingLogo As Image
    Friend WithEvents stk_Trading_menu As StackPanel
    Friend WithEvents g_TradeImport As Grid
    Friend WithEvents g_Trading As Grid
    Friend WithEvents stk_tradeFrom As StackPanel
    Friend WithEvents stk_Grid As StackPanel
    Friend WithEvents stk_GridTitle As StackPanel
    Friend WithEvents dg_Trade As DataGrid
    Friend WithEvents stk_QT_ALL As StackPanel
    Friend WithEvents stk_QT As StackPanel
    Friend WithEvents stk_tradeTo As StackPanel
    Friend WithEvents dp_menu12 As DockPanel
    Friend WithEvents bdrLeaders As Border
    Friend WithEvents g_Leaders_Header As Grid
    Friend WithEvents lblLeadersName As Label
    Friend WithEvents imgLeadersLogo As Image
    Friend WithEvents stk_Leaders_menu As StackPanel
    Friend WithEvents sb_Leaders As ScrollViewer
    Friend WithEvents g_Leaders As Grid
    Friend WithEvents dp_Create_Exhibition As DockPanel
    Friend WithEvents bdrExhibition As Border
    Friend WithEvents g_Exhibition_Header As Grid
    Friend WithEvents imgExhibitionLogo As Image
    Friend WithEvents lblExhibitionName As Label
    Friend WithEvents g_Exhibition As Grid
    Friend WithEvents dp_ScoreGame As DockPanel
    Friend WithEvents bdrScoreGame As Border
    Friend WithEvents g_ScoreGame_Header As Grid
    Friend WithEvents sv_score As ScrollViewer
    Friend WithEvents stk_ScoreGame As StackPanel
    Friend WithEvents stk_ScoreButtons As StackPanel
    Friend WithEvents stk_ScoreMVP As StackPanel
    Friend WithEvents tb_Score_MVP As TextBlock
    Friend WithEvents cmbScoreMVP As ComboBox
    Friend WithEvents g_ScoreTeams As Grid
    Friend WithEvents g_ScoreBatting As Grid
    Friend WithEvents g_ScoreBattingTotals As Grid
    Friend WithEvents g_ScorePitching As Grid
    Friend WithEvents g_ScorePitchingTotals As Grid
    Friend WithEvents dp_boxscore As DockPanel
    Friend WithEvents dp_Options As DockPanel
    Friend WithEvents bdroptions As Border
    Friend WithEvents g_options_Header As Grid
    Friend WithEvents lblOptionsName As Label
    Friend WithEvents imgOptionsLogo As Image
    Friend WithEvents stk_option_menu As StackPanel
    Friend WithEvents bdrmenuoptions1 As Border
    Friend WithEvents lblmenuoptions1 As Label
    Friend WithEvents bdrmenuoptions2 As Border
    Friend WithEvents imgGS As Image
    Friend WithEvents dp_mnustadium As DockPanel
    Friend WithEvents bdrmenustadium1 As Border
    Friend WithEvents lblmenustadium1 As Label
    Friend WithEvents bdrmenustadium2 As Border
    Friend WithEvents lblmenustadium2 As Label
    Friend WithEvents bdrmenustadium3 As Border
    Friend WithEvents lblmenustadium3 As Label
    Friend WithEvents bdrmenustadium4 As Border
    Friend WithEvents lblmenustadium4 As Label
    Friend WithEvents dp_stadiumboxscore As DockPanel
    Friend WithEvents dp_StadiumOptions As DockPanel
    Friend WithEvents bdrStadiumoptions As Border
    Friend WithEvents g_Stadiumoptions_Header As Grid
    Friend WithEvents lblStadiumOptionsName As Label
    Friend WithEvents imgStadiumOptionsLogo As Image
    Friend WithEvents stk_stadiumoption_menu As StackPanel
    Friend WithEvents bdrstadiummenuoptions1 As Border
    Friend WithEvents lblstadiummenuoptions1 As Label
    Friend WithEvents bdrstadiummenuoptions2 As Border
    Friend WithEvents lblstadiummenuoptions2 As Label
    Friend WithEvents bdrstadiummenuoptions3 As Border
    Friend WithEvents lblstadiummenuoptions3 As Label
    Friend WithEvents bdrstadiummenuoptions4 As Border
    Friend WithEvents lblstadiummenuoptions4 As Label
    Friend WithEvents bdrstadiummenuoptions5 As Border
    Friend WithEvents lblstadiummenuoptions5 As Label
    Friend WithEvents bdrstadiummenuoptions6 As Border
    Friend WithEvents lblstadiummenuoptions6 As Label
    Friend WithEvents bdrstadiummenuoptions7 As Border
    Friend WithEvents lblstadiummenuoptions7 As Label
    Friend WithEvents bdrstadiumoptionsexit As Border
    Friend WithEvents sv_stadiumoptions As ScrollViewer
    Friend WithEvents g_season_stadiumoptionsnew As Grid
    Friend WithEvents stk_stadium_options1 As StackPanel
    Friend WithEvents stk_stadium_options2 As StackPanel
    Friend WithEvents stk_stadium_options3 As StackPanel
    Friend WithEvents g_Stadium As Grid
    Friend WithEvents Heading As Grid
    Friend WithEvents stk_Icon1 As StackPanel
    Friend WithEvents stk_Icon2 As StackPanel
    Friend WithEvents g_Cards As Grid
    Friend WithEvents bdr_PitchCard As Border
    Friend WithEvents g_PitchCard As Grid
    Friend WithEvents g_PitchHeader As Grid
    Friend WithEvents g_PitchFielding As Grid
    Friend WithEvents g_PitchMain As Grid
    Friend WithEvents g_PitchStats As Grid
    Friend WithEvents bdr_BatCard As Border
    Friend WithEvents g_BatCard As Grid
    Friend WithEvents g_BatHeader As Grid
    Friend WithEvents g_BatFielding As Grid
    Friend WithEvents g_BatMain As Grid
    Friend WithEvents g_BatStats As Grid
    Friend WithEvents g_Lineups As Grid
    Friend WithEvents bdr_BallparkCard As Border
    Friend WithEvents g_BallparkCard As Grid
    Friend WithEvents bdr_BallparkCard2D6 As Border
    Friend WithEvents g_BallparkCard2D6 As Grid
    Friend WithEvents bdr_Lineup1 As Border
    Friend WithEvents bdr_Lineup2 As Border
    Friend WithEvents g_ReplayNetwork As Grid
    Friend WithEvents img_AC As Image
    Friend WithEvents bdrScoreboard As Border
    Friend WithEvents g_Scoreboard As Grid
    Friend WithEvents stk_BallParkRight As StackPanel
    Friend WithEvents stk_ReRolls As StackPanel
    Friend WithEvents g_Field As Grid
    Friend WithEvents bdr_matchup As Border
    Friend WithEvents sv_Chartbook As ScrollViewer
    Friend WithEvents stk_Chartbook As StackPanel
    Friend WithEvents bdr_final As Border
    Friend WithEvents cnvField As Canvas
    Friend WithEvents img_replay_logo As Image
    Friend WithEvents stk_batoptions As StackPanel
    Friend WithEvents stk_pitchoptions As StackPanel

End Class
