' Module-level objects hold the encyclopedia's shared data where any part of the program can read
' and fill them. Each is created with New at its declaration, so it starts empty rather than
' Nothing. They cover reference lists, awards, filter and option settings, games, highlights and
' hit streaks. The stat tables form three families, told apart by the _B, _P and _F suffixes.
Imports System.Collections.ObjectModel
Imports System.Data.SqlClient
Module Enc_Globals
    Public glEncFranchise As New Collection(Of c_EncFranchise)
    Public glEncTeams As New Collection(Of c_EncTeams)
    Public glEncParks As New Collection(Of c_EncPark)
    Public glEncUID As New Collection(Of c_EncUID)
    Public glEncManager As New Collection(Of c_EncManager)
    Public glEncFranchiseList As New Collection(Of c_EncFranchiseList)
    Public glEncParksList As New Collection(Of c_EncParksList)
    '----------------------------------------------------------------
    Public glEncyclopedia As New c_Encyclopedia

    Public glEncStatsM As New Collection(Of c_EncStats)
    Public glEncStatsT_B As New Collection(Of c_EncStats)
    Public glEncStatsP_B As New Collection(Of c_EncStats)
    Public glEncStatsPT_B As New Collection(Of c_EncStats)
    Public glEncStatsPY_B As New Collection(Of c_EncStats)

    Public glEncStatsT_P As New Collection(Of c_EncStats)
    Public glEncStatsP_P As New Collection(Of c_EncStats)
    Public glEncStatsPT_P As New Collection(Of c_EncStats)
    Public glEncStatsPY_P As New Collection(Of c_EncStats)

    Public glEncStatsP_F As New Collection(Of c_EncStats)
    Public glEncStatsPT_F As New Collection(Of c_EncStats)
    Public glEncStatsPY_F As New Collection(Of c_EncStats)
    ''' <summary>
    ''' Unlike the others, this array has no size and stays Nothing until something ReDims it.
    ''' </summary>
    Public glEncPlayerSort() As Long
    Public glEncData As New c_EncData
    Public glEncAwards As New Collection(Of c_encAwards)
    Public glEncFilter As New c_EncFilter
    Public glEncUserOptions As New c_EncUserOptions


    '======================================================================

    Public glEncGames As New Collection(Of c_EncGame)

    '----------------------------------------------------------------------
    Public glEncHighlights As New Collection(Of c_EncHighlights)
    Public glEncHitStreaks As New Collection(Of c_EncHitStreak)
    ''' <summary>
    ''' ObservableCollection raises change notifications on add, remove and replace, so anything
    ''' bound to these two lists follows their changes.
    ''' </summary>
    Public glEncStats As New ObservableCollection(Of c_EncStats)
    Public glEncStatsSort As New ObservableCollection(Of Integer)

    '---------------------------------------------------------------------
End Module
