' Builds an encyclopedia from saved seasons. CreateEncyclopedia makes the folder tree and adds
' each selected season through AddEncSeason. It then scans the encyclopedia's regular seasons for
' a matching " Playoffs" season folder whose schedule is fully played, and adds that too. When
' anything was added it sets qualification thresholds, names franchises through SetFranchiseNames,
' saves, and reloads the encyclopedia list. The Fix*UID methods rewrite specific hard-coded player
' UID strings in the global UID, pitcher and batter collections, starting at index 1 like the
' franchise loop.
Imports System.Collections.ObjectModel
Imports System.IO

Partial Module Enc_Create
    Dim mScore(1) As Integer
    Dim mTeamID() As Integer
    Dim mPitcher(1) As Integer

    Dim mUIDID() As Integer
    Dim mParks() As Integer
    ''' <summary>
    ''' Progress row passed to Create_Update; reset to 0 for each selected season and advanced by
    ''' one before the save message.
    ''' </summary>
    Dim mDisplayRow As Integer

    Dim mUIDSplits As Collection(Of c_EncUIDSplits)

    Private mLOB As Integer
    Private mHits As Integer
    Private mErrors As Integer
    Private mRuns As Integer

    ''' <summary>
    ''' Seasons and Selected are parallel collections read at the same index, so Selected needs at
    ''' least as many items as Seasons. With bUpdate set, the existing encyclopedia and its name are
    ''' kept rather than cleared, and the flag is also passed to the progress display and
    ''' AddEncSeason.
    ''' </summary>
    Public Sub CreateEncyclopedia(ByVal EncName As String, ByVal Seasons As Collection(Of String), ByVal Selected As Collection(Of Boolean), Optional ByVal bUpdate As Boolean = False)
        Dim SeasonAdded As Boolean = False
        If Not bUpdate Then
            ClearDownEncyclopedia()

            glData.Encname = EncName
        End If
        LoadFranchiseList()

        ' Selected seasons are counted first so each progress message can show its position, e.g.
        ' the third of five selected shows "(3/5)".
        Dim nosel As Integer = 0
        Dim count As Integer
        For count = 0 To Seasons.Count - 1 Step 1
            If Selected.Item(count) = True Then nosel = nosel + 1
        Next count

        CreateDir(glUserPath & "Encyclopedia\" & EncName)

        CreateDir(glUserPath & "Encyclopedia\" & EncName & "\players")
        CreateDir(glUserPath & "Encyclopedia\" & EncName & "\Boxscores")


        Dim TotalSeasons As Integer = 0
        For count = 0 To Seasons.Count - 1 Step 1
            If Selected.Item(count) = True Then
                mDisplayRow = 0
                TotalSeasons = TotalSeasons + 1
                Dim strNewSeason As String
                strNewSeason = glUserPath & "seasons\" & Trim(Seasons.Item(count)) & "\"


                ' The playoff flag is cleared before each regular season is added; the playoff
                ' pass below sets it, and it is cleared again before saving.
                glEncyclopedia.Playoff = False
                glYear = Seasons.Item(count)

                ' The season entry is appended and named before AddEncSeason runs, so it is the
                ' last element of Seasons during that call.
                glEncyclopedia.Seasons.Add(New c_EncSeason)
                glEncyclopedia.Seasons(glEncyclopedia.Seasons.Count - 1).Name = Seasons.Item(count)

                Create_Update("Adding " & Trim(Seasons.Item(count)) & " (" & TotalSeasons & "/" & nosel & ")", 0, bUpdate)

                AddEncSeason(glYear, bUpdate)

                SeasonAdded = True
            End If

        Next count
        ' Second pass over every season in the encyclopedia, which in update mode includes seasons
        ' added earlier; VB evaluates the loop bound once, at loop start.
        For count = 0 To glEncyclopedia.Seasons.Count - 1 Step 1
            Dim CurrSeason As c_EncSeason = glEncyclopedia.Seasons(count)
            If CurrSeason.Playoff = False Then
                Dim AddPlayoff As Boolean = False
                If Directory.Exists(glUserPath & "seasons\" & Trim(CurrSeason.Name) & " Playoffs\") = True Then
                    Dim strNewSeason As String
                    strNewSeason = glUserPath & "seasons\" & Trim(CurrSeason.Name) & " Playoffs\"
                    ' A Finished value of 2 marks a complete schedule. If it is already 2 the
                    ' schedule is not rechecked.
                    LSxml(glSeasonOptions, strNewSeason & "SeasonOptions.xml", True)
                    If glSeasonOptions.Finished = 2 Then

                    Else
                        ' Otherwise the schedule is assumed complete, and marked 1 on the first
                        ' entry that is neither cancelled nor archived. For example, entries 1 to
                        ' 3 where only entry 2 is still live give Finished = 1, so no playoff is
                        ' added. Index 0 is not examined. The result is written back to the
                        ' options file.
                        LSBinary(glScheduleDB, strNewSeason & "Schedule.re4", True)
                        glSeasonOptions.Finished = 2
                        For count3 As Integer = 1 To glScheduleDB.Count - 1 Step 1
                            Dim Sked As c_ScheduleDB = glScheduleDB.Item(count3)
                            If Sked.Cancelled Then
                            ElseIf Sked.Archived Then
                            Else
                                glSeasonOptions.Finished = 1
                                Exit For
                            End If
                            Sked = Nothing
                        Next count3
                        LSxml(glSeasonOptions, strNewSeason & "SeasonOptions.xml", False)
                    End If
                    If glSeasonOptions.Finished = 2 Then
                        AddPlayoff = True
                    End If
                End If
                ' The playoff is recorded on the regular season's own entry through its Playoff
                ' flag. glYear takes the " Playoffs" suffix so AddEncSeason reads the playoff
                ' folder.
                If AddPlayoff Then
                    CurrSeason.Playoff = True
                    glEncyclopedia.HasPlayoff = True
                    glEncyclopedia.Playoff = True
                    glYear = CurrSeason.Name & " Playoffs"
                    Create_Update("Adding " & glYear, 0, bUpdate)
                    AddEncSeason(glYear, bUpdate)
                    SeasonAdded = True
                End If
            End If
            CurrSeason = Nothing
        Next count

        If SeasonAdded Then
            ' Career thresholds grow by 60 per season in the encyclopedia. With 3 seasons, PAQualR
            ' = 580, IPQualR = 280 and InnQualR = 860. Single-season thresholds stay at their base
            ' values, and all playoff thresholds are zeroed.
            glEncyclopedia.PAQualR = 400 + (glEncyclopedia.Seasons.Count * 60)
            glEncyclopedia.IPQualR = 100 + (glEncyclopedia.Seasons.Count * 60)
            glEncyclopedia.InnQualR = 800 + (glEncyclopedia.Seasons.Count * 60)

            glEncyclopedia.PAQualSR = 400
            glEncyclopedia.IPQualSR = 100
            glEncyclopedia.InnQualSR = 800


            glEncyclopedia.PAQualP = 0
            glEncyclopedia.IPQualP = 0
            glEncyclopedia.InnQualP = 0
            glEncyclopedia.PAQualSP = 0
            glEncyclopedia.IPQualSP = 0
            glEncyclopedia.InnQualSP = 0

            glEncyclopedia.Playoff = False

            SetFranchiseNames()

            mDisplayRow = mDisplayRow + 1
            Create_Update("Saving....", mDisplayRow, bUpdate)

            SaveEnc()

            GetEncyclopedias()
        End If

        ShowEncContents()

    End Sub


    ''' <summary>
    ''' A franchise with one team entry takes its name and logo from that entry. Otherwise it uses
    ''' the full name and real colours, and takes the logo from the entry with the highest Year. The
    ''' comparison is strict, so ties keep the earliest index: years 2019, 2021, 2021 pick index 1.
    ''' </summary>
    Public Sub SetFranchiseNames()
        For count As Integer = 1 To glEncFranchise.Count - 1 Step 1
            Dim CurrFran As c_EncFranchise = glEncFranchise.Item(count)
            If CurrFran.TeamData.Count = 1 Then
                CurrFran.Name = CurrFran.TeamData.Item(0).Name
                CurrFran.LogoTeam = CurrFran.Name
            Else
                CurrFran.Name = CurrFran.FullName
                CurrFran.BColour = CurrFran.RealBColor
                CurrFran.HColour = CurrFran.RealHColor
                Dim LastY As Integer = 0
                Dim LastT As Integer = -1
                For count2 As Integer = 0 To CurrFran.TeamData.Count - 1 Step 1
                    If CurrFran.TeamData.Item(count2).Year > LastY Then
                        LastY = CurrFran.TeamData.Item(count2).Year
                        LastT = count2
                    End If
                Next count2
                CurrFran.LogoTeam = CurrFran.TeamData.Item(LastT).Name
            End If
            CurrFran = Nothing
        Next count

    End Sub
    ''' <summary>
    ''' Replaces listed old UIDs with new ones when first name, surname and (for some rules) year
    ''' match. Three surname spellings map the same UID pair. The final rule changes that UID on any
    ''' record, whatever the name. For whole-number years, "&gt;= 2019" and "&gt; 2018" select the
    ''' same records.
    ''' </summary>
    Public Sub FixEncUID()
        For count As Integer = 1 To glUIDDB.Count - 1 Step 1
            Dim PlayerN As c_UIDDB = glUIDDB.Item(count)
            If PlayerN.cName = "Adalberto" And PlayerN.sName = "Mondesi" Then
                If PlayerN.UID = "mondead01" Then
                    PlayerN.UID = "mondera02"
                End If
            End If

            If PlayerN.cName = "Daniel" And PlayerN.sName = "Robertson" And PlayerN.Year >= 2019 Then
                If PlayerN.UID = "roberda10" Then
                    PlayerN.UID = "roberda02"
                End If
            End If

            If PlayerN.cName = "Ronald" And PlayerN.sName = "Acuna" And PlayerN.Year > 2018 Then
                If PlayerN.UID = "acunaro02" Then
                    PlayerN.UID = "acunaro01"
                End If
            End If

            If PlayerN.cName = "Ronald" And PlayerN.sName = "Acuna Jr." And PlayerN.Year > 2018 Then
                If PlayerN.UID = "acunaro02" Then
                    PlayerN.UID = "acunaro01"
                End If
            End If

            If PlayerN.cName = "Ronald" And PlayerN.sName = "Acuna Jr" And PlayerN.Year > 2018 Then
                If PlayerN.UID = "acunaro02" Then
                    PlayerN.UID = "acunaro01"
                End If
            End If
            If PlayerN.UID = "reedaj02" Then
                PlayerN.UID = "reedaj01"
            End If

            PlayerN = Nothing
        Next
    End Sub

    ''' <summary>
    ''' Same rewrites as FixEncUID, applied to the UIDS field of the pitcher records.
    ''' </summary>
    Public Sub FixPitchUID()
        For count As Integer = 1 To glPitchersDB.Count - 1 Step 1
            Dim PlayerN As c_PitchersDB = glPitchersDB.Item(count)
            If PlayerN.cName = "Adalberto" And PlayerN.sName = "Mondesi" Then
                If PlayerN.UIDS = "mondead01" Then
                    PlayerN.UIDS = "mondera02"
                End If
            End If

            If PlayerN.cName = "Daniel" And PlayerN.sName = "Robertson" And PlayerN.Year > 2018 Then
                If PlayerN.UIDS = "roberda10" Then
                    PlayerN.UIDS = "roberda02"
                End If
            End If

            If PlayerN.UIDS = "reedaj02" Then
                PlayerN.UIDS = "reedaj01"
            End If
            PlayerN = Nothing
        Next
    End Sub
    ''' <summary>
    ''' Same rewrites on the UIDS field of the batter records, with the three surname spellings
    ''' folded into one Or condition. VB's And and Or evaluate both sides, which has no effect on
    ''' these plain comparisons.
    ''' </summary>
    Public Sub FixBatUID()
        For count As Integer = 1 To glBattersDB.Count - 1 Step 1
            Dim PlayerN As c_BattersDB = glBattersDB.Item(count)
            If PlayerN.cName = "Adalberto" And PlayerN.sName = "Mondesi" Then
                If PlayerN.UIDS = "mondead01" Then
                    PlayerN.UIDS = "mondera02"
                End If
            End If

            If PlayerN.cName = "Daniel" And PlayerN.sName = "Robertson" And PlayerN.Year >= 2019 Then
                If PlayerN.UIDS = "roberda10" Then
                    PlayerN.UIDS = "roberda02"
                End If
            End If

            If PlayerN.cName = "Ronald" And (PlayerN.sName = "Acuna" Or PlayerN.sName = "Acuna Jr." Or PlayerN.sName = "Acuna Jr") And PlayerN.Year > 2018 Then
                If PlayerN.UIDS = "acunaro02" Then
                    PlayerN.UIDS = "acunaro01"
                End If
            End If

            If PlayerN.UIDS = "reedaj02" Then
                PlayerN.UIDS = "reedaj01"
            End If
            PlayerN = Nothing
        Next
    End Sub

End Module
