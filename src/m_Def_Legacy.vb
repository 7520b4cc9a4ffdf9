''' <summary>
''' Declares fixed-layout records for league-wide settings. tMiscDB holds Int16 start day, month and
''' year, schedule, game, transaction and playoff positions, a VBFixedString(20) password padded to
''' 20 characters in VB file I/O, and a draft flag. It embeds tMiscCountDB, whose Int16 fields count
''' schedule entries, batters, pitchers, teams, conferences, divisions and the stat tables, so each
''' count is capped at 32767. Initialize resets every count to zero.
''' </summary>
Module m_Def_Legacy

    Public Structure tMiscDB
        Public Count As tMiscCountDB
        Public StartD As Int16
        Public StartM As Int16
        Public StartY As Int16
        Public NextGame As Int16
        Public ThisSchedule As Int16
        Public Highlights As Int16
        Public ThisTransaction As Int16
        Public Playoff As Int16
        Public AITeam As Int16
        Public Year1 As Int16
        <VBFixedString(20)> Public Password As String
        Public Draft As Boolean

        Public Sub Initialize()
            Count = New tMiscCountDB
        End Sub
    End Structure

    Public Structure tMiscCountDB
        Public Schedule As Int16
        Public Batters As Int16
        Public Pitchers As Int16
        Public Teams As Int16
        Public Conf As Int16
        Public Div As Int16
        Public TStatsB As Int16
        Public TStatsP As Int16
        Public TStatsF As Int16
        Public PStatsB As Int16
        Public PStatsP As Int16
        Public PStatsF As Int16
        Public PTStatsB As Int16
        Public PTStatsP As Int16
        Public PTStatsF As Int16
        Public UID As Int16
        Public ODRosters As Int16
        Public Transactions As Int16
    End Structure

End Module
