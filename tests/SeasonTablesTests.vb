Imports System.Collections
Imports System.Collections.ObjectModel
Imports System.IO
Imports PC_Replay_Baseball
Imports Xunit

' A season the program saved (file_LoadSaveSeason.LoadSaveSeason writes glBattersDB, glPitchersDB,
' glTeamsDB and glTradesDB) is read by Create_AddTeam.AddTeamtoSeason, which Create Season,
' Create Post-season and Exhibition call. m_Def_Globals cannot load under Mono (its WPF-typed
' fields), so each table is made of the type its global is declared with, read by reflection.
Public Class SeasonTablesTests
    Inherits TempFolderTest

    Private Shared Function SavedTable(sGlobal As String, row As Object) As Object
        Dim t As Type = GetType(c_TeamsDB).Assembly.GetType("PC_Replay_Baseball.m_Def_Globals").GetField(sGlobal).FieldType
        Dim table As IList = CType(Activator.CreateInstance(t), IList)
        table.Add(row)
        Return table
    End Function

    <Fact>
    Public Sub ASavedSeasonLoadsWhereAddTeamtoSeasonReadsIt()
        glUserPath = mDir
        Dim lPath As String = glUserPath & "seasons\1983\"
        LSBinary(SavedTable("glBattersDB", New c_BattersDB), lPath & "Batters.re4", False)
        LSBinary(SavedTable("glPitchersDB", New c_PitchersDB), lPath & "Pitchers.re4", False)
        LSBinary(SavedTable("glTeamsDB", New c_TeamsDB), lPath & "Teams.re4", False)
        LSxml(SavedTable("glTradesDB", New c_TransactionsDB), lPath & "Trades.xml", False)

        Dim lTeams As New ObservableCollection(Of c_TeamsDB)
        Dim lBats As New ObservableCollection(Of c_BattersDB)
        Dim lPitch As New ObservableCollection(Of c_PitchersDB)
        Dim lTrans As New ObservableCollection(Of c_TransactionsDB)
        LSBinary(lBats, lPath & "Batters.re4", True)
        LSBinary(lPitch, lPath & "Pitchers.re4", True)
        LSBinary(lTeams, lPath & "Teams.re4", True)
        LSxml(lTrans, lPath & "Trades.xml", True)
        Assert.Equal({1, 1, 1, 1}, {lBats.Count, lPitch.Count, lTeams.Count, lTrans.Count})

        ' The shipped repair table that the start (InitialLoad) copies over a 1983 season's trades.
        File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Data", "Fix", "1983_trades.dat"), lPath & "Trades.dat", True)
        LSxml(lTrans, lPath & "Trades.xml", True)
        Assert.Empty(lTrans)
    End Sub
End Class
