Imports System.Windows.Controls

Partial Public Class w_Season
    Inherits System.Windows.Window

#Region "Controls"
    ''' <summary>
    ''' WithEvents lets any method in this partial class attach to these fields through a Handles
    ''' clause. Assigning a new control to a field moves those handlers to it, and setting the field
    ''' to Nothing detaches them. Friend makes every field visible across the whole assembly. A
    ''' field with the same name in another part of w_Season would not compile.
    ''' </summary>
    Friend WithEvents lblmenuoptions2 As Label
    Friend WithEvents bdrmenuoptions3 As Border
    Friend WithEvents lblmenuoptions3 As Label
    Friend WithEvents bdrmenuoptions4 As Border
    Friend WithEvents lblmenuoptions4 As Label
    Friend WithEvents bdrmenuoptions5 As Border
    Friend WithEvents lblmenuoptions5 As Label
    Friend WithEvents bdrmenuoptions6 As Border
    Friend WithEvents lblmenuoptions6 As Label
    Friend WithEvents bdrmenuoptions7 As Border
    Friend WithEvents lblmenuoptions7 As Label
    Friend WithEvents bdrmenuoptions8 As Border
    Friend WithEvents lblmenuoptions8 As Label
    Friend WithEvents bdroptionsexit As Border
    Friend WithEvents sv_options As ScrollViewer
    Friend WithEvents g_season_optionsnew As Grid
    Friend WithEvents stk_options1 As StackPanel
    Friend WithEvents stk_options2 As StackPanel
    Friend WithEvents stk_options3 As StackPanel
    Friend WithEvents sv_Team_Edit As ScrollViewer
    Friend WithEvents g_Team_Edit As Grid
    Friend WithEvents dp_pregame As DockPanel
    Friend WithEvents dp_Draft As DockPanel
    Friend WithEvents bdrDraft As Border
    Friend WithEvents g_Draft_Header As Grid
    Friend WithEvents stkDraftRoster As StackPanel
    Friend WithEvents cmbDraftYear As ComboBox
    ''' <summary>
    ''' The full name keeps this a WPF Image even if another imported namespace also defines an
    ''' Image type.
    ''' </summary>
    Friend WithEvents imgDraftLogo As System.Windows.Controls.Image
    Friend WithEvents lblDraftName As Label
    Friend WithEvents g_Draft As Grid
    Friend WithEvents g_Draft_Left As Grid
    Friend WithEvents g_Draft_Top As Grid
    Friend WithEvents g_Draft_Setup As Grid
    ''' <summary>
    ''' The Handles wiring through WithEvents covers this grid's events only while this field refers
    ''' to it.
    ''' </summary>
    Friend WithEvents dg_Draft As DataGrid
    Friend WithEvents dp_Encyclopedia_Main As DockPanel
    Friend WithEvents g_Encyclopedia_New As Grid
    Friend WithEvents dp_EncMenu As DockPanel
    Friend WithEvents stk_EncMenu As StackPanel
    Friend WithEvents dp_Encyclopedia_Create As DockPanel
    Friend WithEvents stk_Encyclopedia_Create As StackPanel
    Friend WithEvents dp_Encyclopedia As DockPanel
    Friend WithEvents g_Encyclopedia As Grid
    Friend WithEvents dp_EncPlayersNew As DockPanel
    Friend WithEvents g_EncPlayersNew As Grid
    Friend WithEvents dp_EncPlayersDetail As DockPanel
    Friend WithEvents g_EncPlayerDetailRound As Grid
    Friend WithEvents bdr_EncPlayersDetail As Border
    Friend WithEvents sv_EncPlayersDetail As ScrollViewer
    Friend WithEvents g_EncPlayerDetail As Grid
    Friend WithEvents dp_EncManager As DockPanel
    Friend WithEvents g_EncManager As Grid
    Friend WithEvents dp_EncFranchiseRecord As DockPanel
    Friend WithEvents g_EncFranchiseRecord As Grid
    Friend WithEvents dp_EncFranchiseYBY As DockPanel
    Friend WithEvents g_EncFranchiseYBY As Grid
    Friend WithEvents dp_EncManagerDetail As DockPanel
    Friend WithEvents bdr_EncManagerDetail As Border
    Friend WithEvents sv_EncManagerDetail As ScrollViewer
    Friend WithEvents g_EncManagerDetail As Grid
    Friend WithEvents dp_EncBox As DockPanel
    Friend WithEvents bdr_EncBox As Border
    Friend WithEvents sv_EncBox As ScrollViewer
    Friend WithEvents g_EncBox As Grid
    Friend WithEvents dp_EncFranchiseDetail As DockPanel
    Friend WithEvents bdr_EncFranchiseDetail As Border
    Friend WithEvents sv_EncFranchiseDetail As ScrollViewer
    Friend WithEvents g_EncFranchiseDetail As Grid
    Friend WithEvents dp_EncStats As DockPanel
    Friend WithEvents g_EncStats As Grid
    Friend WithEvents dp_EncHighlights As DockPanel
    Friend WithEvents g_EncHighlights As Grid
    Friend WithEvents dp_EncLeaders As DockPanel
    Friend WithEvents g_EncLeaders As Grid
    Friend WithEvents dp_EncAwards As DockPanel
    Friend WithEvents g_EncAwards As Grid
    Friend WithEvents dp_stadium As DockPanel
#End Region

End Class
