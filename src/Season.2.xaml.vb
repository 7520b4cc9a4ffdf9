Imports System.Runtime.CompilerServices
Imports Ionic.Zip
Imports System.Xml.Serialization
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Markup
Imports System.Windows.Threading

Partial Public Class w_Season
    Inherits Window

#Region "season-form-global-varaibles"
    ''' <summary>
    ''' These fields are declared WithEvents so that methods of w_Season can handle their events
    ''' with Handles clauses. Assigning another object to a field moves those handlers from the old
    ''' object to the new one.
    ''' </summary>
    Friend WithEvents g_Team_UsageP As Grid
    ''' <summary>
    ''' Each field is Nothing until it is assigned, and reaching a member through it before then
    ''' throws a NullReferenceException. Friend makes the fields reachable from anywhere in the
    ''' assembly, not just from the parts of this Partial class.
    ''' </summary>
    Friend WithEvents dp_menu5 As DockPanel
    Friend WithEvents g_Player_Header As Grid
    ''' <summary>
    ''' The player menu items come in Border and Label pairs that share a number from 1 to 9. Keep
    ''' each pair matched when adding, renaming or removing an item.
    ''' </summary>
    Friend WithEvents bdrmenuplayer1 As Border
    Friend WithEvents lblmenuplayer1 As Label
    Friend WithEvents bdrmenuplayer2 As Border
    Friend WithEvents lblmenuplayer2 As Label
    Friend WithEvents bdrmenuplayer3 As Border
    Friend WithEvents lblmenuplayer3 As Label
    Friend WithEvents bdrmenuplayer4 As Border
    Friend WithEvents lblmenuplayer4 As Label
    Friend WithEvents bdrmenuplayer5 As Border
    Friend WithEvents lblmenuplayer5 As Label
    Friend WithEvents bdrmenuplayer6 As Border
    Friend WithEvents lblmenuplayer6 As Label
    Friend WithEvents bdrmenuplayer7 As Border
    Friend WithEvents lblmenuplayer7 As Label
    Friend WithEvents bdrmenuplayer8 As Border
    Friend WithEvents lblmenuplayer8 As Label
    Friend WithEvents bdrmenuplayer9 As Border
    Friend WithEvents lblmenuplayer9 As Label
    Friend WithEvents stk_PlayerExit As StackPanel
    Friend WithEvents cmbPTeam As ComboBox
    Friend WithEvents cmbPlayer As ComboBox
    Friend WithEvents sv_playerstats As ScrollViewer
    Friend WithEvents stk_playerstats As StackPanel
    Friend WithEvents dp_menu6 As DockPanel
    Friend WithEvents g_season_options As Grid
    Friend WithEvents stk_rules_options As StackPanel
    Friend WithEvents stk_replay_options As StackPanel
    Friend WithEvents stk_other_options As StackPanel
    Friend WithEvents dp_menu7 As DockPanel
    Friend WithEvents g_SetupMain As Grid
    Friend WithEvents g_SetupMainHeader As Grid
    Friend WithEvents bdr_Title As Border
    Friend WithEvents g_Title As Grid
    Friend WithEvents img_Logo1 As Image
    Friend WithEvents img_Logo2 As Image
    Friend WithEvents tb_Name1 As TextBlock
    Friend WithEvents tb_Name2 As TextBlock
    Friend WithEvents tb_Record1 As TextBlock
    Friend WithEvents tb_Record2 As TextBlock
    Friend WithEvents tb_PlayedAt As TextBlock
    Friend WithEvents tb_Park As TextBlock
    Friend WithEvents tb_Date As TextBlock
    Friend WithEvents stk_gamesetupmenu As StackPanel
    Friend WithEvents g_Setup_Left As Grid
    Friend WithEvents stk_data_buttons As StackPanel
    Friend WithEvents g_setup_Header As Grid
    Friend WithEvents sv_setup_data As ScrollViewer
    Friend WithEvents g_setup_body As Grid
    Friend WithEvents stk_Setup_cards As StackPanel
    Friend WithEvents bdr_BallparkCardS As Border
    Friend WithEvents g_BallparkCardS As Grid
    Friend WithEvents bdr_BallparkCardS2D6 As Border
    Friend WithEvents g_BallparkCardS2D6 As Grid
    Friend WithEvents bdr_BatCardS As Border
    Friend WithEvents g_BatCardS As Grid
    Friend WithEvents g_BatHeaderS As Grid
    Friend WithEvents g_BatFieldingS As Grid
    Friend WithEvents g_BatMainS As Grid
    Friend WithEvents g_BatStatsS As Grid
    Friend WithEvents bdr_PitchCardS As Border
    Friend WithEvents g_PitchCardS As Grid
    Friend WithEvents g_PitchHeaderS As Grid
    Friend WithEvents g_PitchFieldingS As Grid
    Friend WithEvents g_PitchMainS As Grid
    Friend WithEvents g_PitchStatsS As Grid
    Friend WithEvents g_Setup_Right As Grid
    Friend WithEvents g_lineup_Header As Grid
    Friend WithEvents g_SetupLineup As Grid
    Friend WithEvents g_SetupPitcher As Grid
    Friend WithEvents cnv_FieldSetup As Canvas
    Friend WithEvents dp_menu8 As DockPanel
    Friend WithEvents bdrHighlights As Border
    Friend WithEvents g_Highlights_Header As Grid
    Friend WithEvents imgHighlightLogo As Image


#End Region

End Class
