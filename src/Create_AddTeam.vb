' Copies a team and its players into the global team, batter and pitcher lists of the season being
' built, either from a stored season folder or from a standalone team file. Each added team is
' appended to glTeamsDB and placed in conference 1 and division 1. Every player copied in gets UID
' 0, an id equal to its new list index, and a Team equal to the new team's index. From a stored
' season, the RAFT usage files and the team's real lineup files are also copied into the glYear
' folder. The season's trade setting decides which traded players come along.
Imports System.Collections.ObjectModel
Imports System.IO

Module Create_AddTeam

    ''' <summary>
    ''' sYear names the source season folder and sTeam is the team's index in that season's
    ''' Teams.re4 list; players are matched to the team by their Team value in the source files.
    ''' </summary>
    Sub AddTeamtoSeason(ByVal sYear As String, ByVal sTeam As Integer)

        ' The placeholder is appended first so the new team's index, glTeamsDB.Count - 1, is fixed
        ' before any player is pointed at it; the source team record overwrites it further down.
        glTeamsDB.Add(New c_TeamsDB)

        Dim lPath As String
        Dim curYear As New c_MiscDB
        Dim lTeams As New ObservableCollection(Of c_TeamsDB)
        Dim lBats As New ObservableCollection(Of c_BattersDB)
        Dim lPitch As New ObservableCollection(Of c_PitchersDB)
        Dim lTrans As New ObservableCollection(Of c_TransactionsDB)

        lPath = glUserPath & "seasons\" & Trim(sYear) & "\"

        LSBinary(lBats, lPath & "Batters.re4", True)
        LSBinary(lPitch, lPath & "Pitchers.re4", True)
        LSBinary(lTeams, lPath & "Teams.re4", True)
        LSBinary(curYear, lPath & "Misc.re4", True)
        LSxml(lTrans, lPath & "Trades.xml", True)

        ' Both tables are indexed by player UID, so UIDs must stay within 0 to 5000. Column 0
        ' holds the largest Real_T value seen so far and column 1 the team of the record that had
        ' it.
        Dim paSeasonOnly(5000, 1) As Integer
        Dim bSeasonOnly(5000, 1) As Integer

        Dim lNew As String
        Dim lFut As String

        'ADD RAFT FILES
        If IO.File.Exists(glUserPath & "Seasons\" & sYear & "\RAFTUsageNEWB.txt") Then
            ' Files that already exist in the target season are never overwritten, so repeated
            ' adds keep the first copy.
            If File.Exists(glUserPath & "Seasons\" & glYear & "\RAFTUsageNEWB.txt") = False Then
                FileCopy(glUserPath & "Seasons\" & sYear & "\RAFTUsageNEWB.txt", glUserPath & "Seasons\" & glYear & "\RAFTUsageNEWB.txt")
            End If
        End If
        If IO.File.Exists(glUserPath & "Seasons\" & sYear & "\RAFTUsageNEWP.txt") Then
            If File.Exists(glUserPath & "Seasons\" & glYear & "\RAFTUsageNEWP.txt") = False Then
                FileCopy(glUserPath & "Seasons\" & sYear & "\RAFTUsageNEWP.txt", glUserPath & "Seasons\" & glYear & "\RAFTUsageNEWP.txt")
            End If
        End If

        Dim tempTrans As c_TransactionsDB
        ' Setting 4 keeps a traded player with one team only: for each transaction, the referenced
        ' record replaces the stored entry when its Real_T value is larger. Example: UID 42
        ' appears on team 3 with 120 and on team 7 with 40, so the entry ends as (120, 3), and
        ' adding team 7 later leaves that record out.
        If lTrans.Count > 0 And glSeasonOptions.Trades = 4 Then
            'TRADES ONLY ONE WAY
            For a = 1 To lTrans.Count - 1
                tempTrans = lTrans(a)

                ' A transaction with pitch above zero refers to a pitcher record; any other
                ' transaction is read as a batter record through Bat.
                If tempTrans.pitch > 0 Then
                    If lPitch(tempTrans.pitch).Stats.Real_T(8) > paSeasonOnly(lPitch(tempTrans.pitch).UID, 0) Then
                        paSeasonOnly(lPitch(tempTrans.pitch).UID, 0) = lPitch(tempTrans.pitch).Stats.Real_T(8)
                        paSeasonOnly(lPitch(tempTrans.pitch).UID, 1) = lPitch(tempTrans.pitch).Team
                    End If
                Else
                    If lBats(tempTrans.Bat).Stats.Real_T(18) > bSeasonOnly(lBats(tempTrans.Bat).UID, 0) Then
                        bSeasonOnly(lBats(tempTrans.Bat).UID, 0) = lBats(tempTrans.Bat).Stats.Real_T(18)
                        bSeasonOnly(lBats(tempTrans.Bat).UID, 1) = lBats(tempTrans.Bat).Team
                    End If
                End If
            Next
        End If


        'LOAD REALLU'S FOR NEW TEAM
        lNew = glUserPath & "Seasons\" & Trim(sYear) & "\RealLU\" & Format(lTeams(sTeam).Year, "") & "_" & Trim(lTeams(sTeam).Name) & ".rlu"
        lFut = glUserPath & "Seasons\" & Trim(glYear) & "\RealLU\" & Format(lTeams(sTeam).Year, "") & "_" & Trim(lTeams(sTeam).Name) & ".rlu"
        ' Lineup files are named by team year and trimmed name, so year 1927 and name X give
        ' 1927_X.rlu. The file is copied only when it exists in the source season and is not yet
        ' in the glYear folder, and the _F variant below follows the same rule.
        If File.Exists(lNew) = True And File.Exists(lFut) = False Then File.Copy(lNew, lFut)


        lNew = glUserPath & "Seasons\" & Trim(sYear) & "\RealLU\" & Format(lTeams(sTeam).Year, "") & "_" & Trim(lTeams(sTeam).Name) & "_F.rlu"
        lFut = glUserPath & "Seasons\" & Trim(glYear) & "\RealLU\" & Format(lTeams(sTeam).Year, "") & "_" & Trim(lTeams(sTeam).Name) & "_F.rlu"
        If File.Exists(lNew) = True And File.Exists(lFut) = False Then File.Copy(lNew, lFut)

        ' Replaces the placeholder with the source team record, then resets its conference,
        ' division and ControlNew flag for the new season.
        glTeamsDB(glTeamsDB.Count - 1) = lTeams(sTeam)
        glTeamsDB(glTeamsDB.Count - 1).Conf = 1
        glTeamsDB(glTeamsDB.Count - 1).Div = 1
        glTeamsDB(glTeamsDB.Count - 1).ControlNew = False

        'DID ADDED TEAM HAVE SETUP 8-10
        Try
            ' Reading element 1 throws when Setup8 is missing or has fewer than two entries. The
            ' catch then gives Setup8, Setup9 and Setup10 six zeroed entries each (indices 0 to
            ' 5).
            Dim a = glTeamsDB(glTeamsDB.Count - 1).Setup8(1)
        Catch ex As Exception
            glTeamsDB(glTeamsDB.Count - 1).Setup8 = New Integer(5) {}
            glTeamsDB(glTeamsDB.Count - 1).Setup9 = New Integer(5) {}
            glTeamsDB(glTeamsDB.Count - 1).Setup10 = New Integer(5) {}
        End Try

        'BATTERS
        For a = 1 To lBats.Count - 1
            Dim tradeCount As Integer
            Dim addBat As Boolean
            tradeCount = 0
            addBat = False
            ' Index 0 of the source list is skipped; every other record on sTeam starts as
            ' included, and the trade setting may then drop it.
            If lBats(a).Team = sTeam Then
                addBat = True
                ' Trade handling applies only with setting 2 or above and a non-empty Trades.xml;
                ' otherwise every batter on the team is kept.
                If lTrans.Count > 0 And glSeasonOptions.Trades > 1 Then
                    If glSeasonOptions.Trades = 4 Then
                        'ONE WAY TRADES ONLY
                        tradeCount = 0
                        ' Drops the batter when the UID table assigns him to a different team; a
                        ' column-1 value of 0 means no transaction set an entry for him, so he
                        ' stays.
                        If bSeasonOnly(lBats(a).UID, 1) > 0 And bSeasonOnly(lBats(a).UID, 1) <> sTeam Then addBat = False ' goes back to prev team

                    Else
                        tradeCount = 0
                        ' Every transaction naming this batter and this team is checked, and the
                        ' last match decides. Setting 2 drops on Trans 1 and keeps on Trans 0;
                        ' setting 3 does the opposite.
                        For tran = 0 To lTrans.Count - 1
                            If lTrans(tran).Bat = a And lTrans(tran).Team = sTeam Then
                                '2=traded for.. 3=traded away
                                If lTrans(tran).Trans = 1 And glSeasonOptions.Trades = 2 Then addBat = False 'traded away
                                If lTrans(tran).Trans = 0 And glSeasonOptions.Trades = 2 Then addBat = True
                                If lTrans(tran).Trans = 0 And glSeasonOptions.Trades = 3 Then addBat = False 'traded here
                                If lTrans(tran).Trans = 1 And glSeasonOptions.Trades = 3 Then addBat = True
                                tradeCount += 1
                            End If
                        Next
                    End If
                End If
                If addBat = True Then
                    glBattersDB.Add(lBats(a))

                    'RESET ARRAY
                    For b = 0 To 9
                        ' Fielding entries 0 to 9 are assigned one by one, so the array needs at
                        ' least ten entries.
                        glBattersDB(glBattersDB.Count - 1).Fielding(b) = lBats(a).Fielding(b)
                    Next
                    glBattersDB(glBattersDB.Count - 1).Stats = lBats(a).Stats
                    glBattersDB(glBattersDB.Count - 1).Profile = lBats(a).Profile
                    ' UID is cleared and id set to the new list index, so the player is identified
                    ' by its place in glBattersDB.
                    glBattersDB(glBattersDB.Count - 1).UID = 0
                    glBattersDB(glBattersDB.Count - 1).id = glBattersDB.Count - 1
                    ' Runs while Team still holds the source-season team number; Team is switched
                    ' to the new team's index only afterwards.
                    CheckBatSplit(glBattersDB.Count - 1, sYear)
                    glBattersDB(glBattersDB.Count - 1).Team = glTeamsDB.Count - 1

                End If
            End If
        Next a


        'PITCHERS
        For a = 1 To lPitch.Count - 1
            Dim tradeCount As Integer
            Dim addPitch As Boolean
            addPitch = False
            tradeCount = 0
            If lPitch(a).Team = sTeam Then
                addPitch = True
                If lTrans.Count > 0 And glSeasonOptions.Trades > 1 Then
                    tradeCount = 0
                    If glSeasonOptions.Trades = 4 Then
                        'ONE WAY TRADES ONLY
                        tradeCount = 0
                        ' Applies the same one-way rule as for batters, using the pitcher UID
                        ' table.
                        If paSeasonOnly(lPitch(a).UID, 1) > 0 And paSeasonOnly(lPitch(a).UID, 1) <> sTeam Then addPitch = False 'return
                    Else
                        tradeCount = 0
                        For tran = 0 To lTrans.Count - 1
                            ' Unlike batters, a pitcher is never re-added by a later transaction.
                            ' Setting 2 drops on Trans 1 and setting 3 drops on Trans 0.
                            If lTrans(tran).pitch = a And lTrans(tran).Team = sTeam Then
                                '2=traded for.. 3=traded away
                                If lTrans(tran).Trans = 1 And glSeasonOptions.Trades = 2 Then addPitch = False 'traded away
                                If lTrans(tran).Trans = 0 And glSeasonOptions.Trades = 3 Then addPitch = False 'traded here
                                tradeCount += 1

                            End If
                        Next
                    End If
                    ' A pitcher named in more than one transaction for this team is left out under
                    ' settings 2 and 3; under setting 4 tradeCount stays 0.
                    If tradeCount > 1 Then addPitch = False
                End If
                If addPitch = True Then
                    glPitchersDB.Add(lPitch(a))
                    glPitchersDB(glPitchersDB.Count - 1).Fielding = lPitch(a).Fielding
                    glPitchersDB(glPitchersDB.Count - 1).Stats = lPitch(a).Stats
                    glPitchersDB(glPitchersDB.Count - 1).Profile = lPitch(a).Profile
                    glPitchersDB(glPitchersDB.Count - 1).UID = 0
                    glPitchersDB(glPitchersDB.Count - 1).id = glPitchersDB.Count - 1
                    ' As with batters, the split check sees the source team number because Team is
                    ' reassigned only on the next line.
                    CheckPitchSplit(glPitchersDB.Count - 1, sYear)
                    glPitchersDB(glPitchersDB.Count - 1).Team = glTeamsDB.Count - 1

                End If
            End If
        Next a

    End Sub
    ''' <summary>
    ''' sTeam is a 1-based position among the *.rst files in the Teams folder, in the order GetFiles
    ''' returns them.
    ''' </summary>
    Sub AddSingleTeamtoSeason(ByVal sTeam As Integer)

        Dim count, aA As Integer
        Dim dir As IO.DirectoryInfo = New DirectoryInfo(glUserPath & "Teams")
        Dim sr() As FileInfo = dir.GetFiles("*.rst")
        Dim file As FileInfo
        Dim fileName As String

        count = 0
        ' glST is recreated before the search, so data from a previously loaded team is not
        ' reused.
        glST = New c_SingleTeam

        For Each file In sr
            count += 1
            fileName = Left(file.Name, Len(file.Name) - 4)

            If count = sTeam Then
                LSBinary(glST, file.FullName, True)
                ' SetSingleTeamPark runs right after loading, while glST holds the chosen team.
                file_LoadSaveSeason.SetSingleTeamPark()
                Exit For 'get team
            End If


        Next

        glTeamsDB.Add(New c_TeamsDB)
        glTeamsDB(glTeamsDB.Count - 1) = glST.Team
        glTeamsDB(glTeamsDB.Count - 1).Conf = 1
        glTeamsDB(glTeamsDB.Count - 1).Div = 1
        glTeamsDB(glTeamsDB.Count - 1).ControlNew = False

        'BATTERS
        For a = 0 To glST.Batter.Count - 1
            ' Unlike the season path, this starts at index 0, applies no trade filtering and runs
            ' no split checks, so every batter and pitcher in the file joins the new team.
            glBattersDB.Add(glST.Batter(a))

            'RESET ARRAY
            For aA = 0 To 9
                glBattersDB(glBattersDB.Count - 1).Fielding(aA) = glST.Batter(a).Fielding(aA)
            Next
            glBattersDB(glBattersDB.Count - 1).Stats = glST.Batter(a).Stats
            glBattersDB(glBattersDB.Count - 1).Profile = glST.Batter(a).Profile
            glBattersDB(glBattersDB.Count - 1).UID = 0
            glBattersDB(glBattersDB.Count - 1).id = glBattersDB.Count - 1
            glBattersDB(glBattersDB.Count - 1).Team = glTeamsDB.Count - 1
        Next a


        'PITCHERS
        For a = 0 To glST.Pitcher.Count - 1
            glPitchersDB.Add(glST.Pitcher(a))
            glPitchersDB(glPitchersDB.Count - 1).Fielding = glST.Pitcher(a).Fielding
            glPitchersDB(glPitchersDB.Count - 1).Stats = glST.Pitcher(a).Stats
            glPitchersDB(glPitchersDB.Count - 1).Profile = glST.Pitcher(a).Profile
            glPitchersDB(glPitchersDB.Count - 1).UID = 0
            glPitchersDB(glPitchersDB.Count - 1).id = glPitchersDB.Count - 1
            glPitchersDB(glPitchersDB.Count - 1).Team = glTeamsDB.Count - 1
        Next a


    End Sub

End Module
