''' <summary>
''' Read-only lookups that answer questions about the current game state for the engine and display
''' code; MakeNewSubs, for example, calls fGetTiredNote, fGetPitcherUID and fGetBatterUID. Each
''' lookup starts from glGame(glData.RTSGame). There, Bat is the batting team and 1 - Bat is the
''' fielding team. A pitcher is reached in hops: PitcherUp is a slot into the game-stats PitchStats
''' list, whose ID indexes the team's PitchRoster, whose MainID indexes glPitchersDB. Batters take
''' one more hop, BatterUp → Lineup → BatStats → BatRoster → glBattersDB. No function writes game
''' state or checks indices, so the current game, lineups and bases must be set before any call.
''' </summary>
Module Engine_Stuff

    Public Function fGetTired() As Boolean

        Dim PitchSlot As Integer = glGame(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).PitcherUp
        ' Tired is the default result; the ForcedB check below can only turn it to True, never
        ' back to False.
        fGetTired = glGA(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).PitchStats(PitchSlot).Tired
        ' Try if X21 Is set...
        If glGA(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).PitchStats(PitchSlot).ForcedB < 0 Then
            fGetTired = True
        End If

    End Function

    Function fGetTiredNote() As String

        ' The checks run in order and each later match overwrites the earlier one, so TempB wins:
        ' a pitcher both Tired and TempB yields "B", and a pitcher with none of the three flags
        ' yields the empty string.
        fGetTiredNote = ""
        Dim PitchSlot As Integer = glGame(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).PitcherUp
        ' Try if alread tired...
        If glGA(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).PitchStats(PitchSlot).Tired = True Then
            fGetTiredNote = "T"
        End If
        ' Try if X21 Is set...
        If glGA(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).PitchStats(PitchSlot).ForcedB < 0 Then
            fGetTiredNote = "T"
        End If
        ' Try if Temp B
        If glGA(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).PitchStats(PitchSlot).TempB = True Then
            fGetTiredNote = "B"
        End If

    End Function

    Public Function fGetPitcher41() As Integer

        Dim PitchSlot As Integer = glGame(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).PitcherUp
        Dim PitchID As Integer = glGA(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).PitchStats(PitchSlot).ID
        ' Only the first character of Matrix(4, 1) is read. Val turns it into a number and yields
        ' 0 when that character is not a digit or the entry is empty, so "7x" gives 7.
        fGetPitcher41 = CInt(Val(Left(glGame(glData.RTSGame).glTeam(1 - glGame(glData.RTSGame).Bat).PitchRoster(PitchID).Matrix(4, 1), 1)))

    End Function

    Public Function fGetRunnerUID(ByVal sBase As Integer) As String

        ' Bases holds, per base, an index into the batting team's BatStats, with 0 for an empty
        ' base; that 0 is not tested here and is looked up like any other index.
        Dim BatIDX As Integer = glGame(glData.RTSGame).Bases(sBase)
        Dim BatID As Integer = glGA(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).BatStats(BatIDX).ID
        fGetRunnerUID = glGame(glData.RTSGame).glTeam(glGame(glData.RTSGame).Bat).BatRoster(BatID).UIDS

        Return fGetRunnerUID

    End Function

    Function fGetPitcherUID(ByVal sTeam As Integer) As String

        ' This overload takes any team index and returns the String UIDS field. The parameterless
        ' fGetPitcherUID below always uses the fielding team and returns the Integer UID field.
        Dim PitchSlot As Integer = glGame(glData.RTSGame).Team(sTeam).PitcherUp
        Dim PitchID As Integer = glGA(glData.RTSGame).Team(sTeam).PitchStats(PitchSlot).ID
        fGetPitcherUID = glGame(glData.RTSGame).glTeam(sTeam).PitchRoster(PitchID).UIDS

        Return fGetPitcherUID

    End Function

    Function fGetPitcherERA() As Single

        Dim PitchSlot As Integer = glGame(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).PitcherUp
        Dim PitchID As Integer = glGA(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).PitchStats(PitchSlot).ID
        Dim PitchMainDB As Integer = glGame(glData.RTSGame).glTeam(1 - glGame(glData.RTSGame).Bat).PitchRoster(PitchID).MainID

        ' Takes element 24 of the pitcher's Real_S stats from the main pitchers database, reached
        ' through the roster entry's MainID.
        fGetPitcherERA = glPitchersDB(PitchMainDB).Stats.Real_S(24)

    End Function

    Function fGetBatterBA() As Single

        Dim MainID As Integer = 0

        fGetBatterBA = 0

        Dim BatSlot As Integer = glGame(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).BatterUp
        MainID = glGame(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).Lineup(BatSlot)
        ' MainID is reused across hops: lineup slot to BatStats index, then BatStats index to
        ' roster index, before the roster's MainID picks the database row.
        MainID = glGA(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).BatStats(MainID).ID
        Dim MainDB As Integer = glGame(glData.RTSGame).glTeam(glGame(glData.RTSGame).Bat).BatRoster(MainID).MainID
        fGetBatterBA = glBattersDB(MainDB).Stats.Real_S(19)

        Return fGetBatterBA

    End Function

    Public Function fGetPitcherAge(sT As Integer) As Integer

        fGetPitcherAge = 0
        Dim PSlot As Integer = glGame(glData.RTSGame).Team(sT).PitcherUp
        Dim PitchID As Integer = glGA(glData.RTSGame).Team(sT).PitchStats(PSlot).ID
        fGetPitcherAge = glGame(glData.RTSGame).glTeam(sT).PitchRoster(PitchID).Age

        Return fGetPitcherAge

    End Function

    Public Function fGetBatterYear() As Integer

        Dim PitchSlot As Integer = glGame(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).BatterUp
        ' PitchSlot holds batter indices here: first the lineup slot, then the BatStats index read
        ' from Lineup.
        PitchSlot = glGame(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).Lineup(PitchSlot)
        Dim PitchID As Integer = glGA(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).BatStats(PitchSlot).ID
        fGetBatterYear = glGame(glData.RTSGame).glTeam(glGame(glData.RTSGame).Bat).BatRoster(PitchID).Year

        Return fGetBatterYear

    End Function

    Public Function GetBaseString()

        ' One character per base, first to third, set to "1" when Bases holds an index above 0.
        ' Runners on first and third give "101"; empty bases give "000". With no As clause,
        ' callers receive the string as Object.
        Dim TStr As String = "000"

        ' Add Ons
        If glGame(glData.RTSGame).Bases(1) > 0 Then
            Mid(TStr, 1, 1) = "1"
        End If
        If glGame(glData.RTSGame).Bases(2) > 0 Then
            Mid(TStr, 2, 1) = "1"
        End If
        If glGame(glData.RTSGame).Bases(3) > 0 Then
            Mid(TStr, 3, 1) = "1"
        End If

        Return TStr

    End Function
    Function fGetPitcherHold() As Integer

        Dim PitchIDX As Integer = glGame(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).PitcherUp
        Dim PitchID As Integer = glGA(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).PitchStats(PitchIDX).ID
        fGetPitcherHold = glGame(glData.RTSGame).glTeam(1 - glGame(glData.RTSGame).Bat).PitchRoster(PitchID).Hold

        Return fGetPitcherHold

    End Function

    Function fGetPitcherWP() As Integer

        Dim PitchIDX As Integer = glGame(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).PitcherUp
        Dim PitchID As Integer = glGA(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).PitchStats(PitchIDX).ID
        fGetPitcherWP = glGame(glData.RTSGame).glTeam(1 - glGame(glData.RTSGame).Bat).PitchRoster(PitchID).wp

    End Function

    Public Function fGetPitcherName(ByVal sT As Integer) As String

        fGetPitcherName = ""
        Dim PConnect As Integer = glGame(glData.RTSGame).Team(sT).PitcherUp
        PConnect = glGA(glData.RTSGame).Team(sT).PitchStats(PConnect).ID
        ' The two name fields are trimmed separately and joined by one space, so a blank field
        ' leaves a leading or trailing space.
        fGetPitcherName = Trim(glGame(glData.RTSGame).glTeam(sT).PitchRoster(PConnect).cName) & " " & Trim(glGame(glData.RTSGame).glTeam(sT).PitchRoster(PConnect).sName)
    End Function

    Function fGetBatterSpeed() As Integer

        Dim BatIDX As Integer = glGame(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).BatterUp
        ' BatIDX is reused: it first holds the lineup slot, then the BatRoster index taken from
        ' BatStats.
        Dim BatID As Integer = glGame(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).Lineup(BatIDX)

        BatIDX = glGA(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).BatStats(BatID).ID
        fGetBatterSpeed = glGame(glData.RTSGame).glTeam(glGame(glData.RTSGame).Bat).BatRoster(BatIDX).Speed

        Return fGetBatterSpeed

    End Function

    ''' <summary>
    ''' MakeNewSubs stores this Integer UID in Subbing.OldBatter after subs are applied, alongside
    ''' the pitcher's UID.
    ''' </summary>
    Function fGetBatterUID() As Integer

        Dim BatIDX As Integer = glGame(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).BatterUp
        Dim BatID As Integer = glGame(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).Lineup(BatIDX)

        BatIDX = glGA(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).BatStats(BatID).ID

        fGetBatterUID = glGame(glData.RTSGame).glTeam(glGame(glData.RTSGame).Bat).BatRoster(BatIDX).UID

    End Function

    ''' <summary>
    ''' Always uses the fielding team and returns the Integer UID; MakeNewSubs stores it in
    ''' Subbing.OldPitcher.
    ''' </summary>
    Function fGetPitcherUID() As Integer

        Dim PitchSlot As Integer = glGame(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).PitcherUp
        Dim PitchID As Integer = glGA(glData.RTSGame).Team(1 - glGame(glData.RTSGame).Bat).PitchStats(PitchSlot).ID
        fGetPitcherUID = glGame(glData.RTSGame).glTeam(1 - glGame(glData.RTSGame).Bat).PitchRoster(PitchID).UID

    End Function

    Function fGetBatterPOS() As Integer

        Dim BatSlot As Integer = glGame(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).BatterUp
        ' Returns the Lineup entry for the current batting slot, the same BatStats index the other
        ' batter lookups pass to BatStats.
        fGetBatterPOS = glGame(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).Lineup(BatSlot)

    End Function

    Function fOccupied(ByVal sB As Integer) As Boolean

        'BUG110
        fOccupied = False
        ' A base counts as occupied only when it holds a runner and the current play's BaseResult
        ' for that base is not 8. And evaluates both sides even when the base is empty.
        If glGame(glData.RTSGame).Bases(sB) > 0 And glGame(glData.RTSGame).ThisPBP.BaseResult(sB) <> 8 Then
            fOccupied = True
        End If

    End Function

    Function fPitcherGone(ByVal iT As Integer) As Boolean
        fPitcherGone = False
        ' Any one of the three flags is enough. MakeNewSubs sets Left on the current pitcher when
        ' the pitcher's batting slot gets a new player, so this then reports True.
        With glGA(glData.RTSGame).Team(iT).PitchStats(glGame(glData.RTSGame).Team(iT).PitcherUp)
            If .Injured = True Then
                fPitcherGone = True
            End If
            If .Ejected = True Then
                fPitcherGone = True
            End If
            If .Left = True Then
                fPitcherGone = True
            End If
        End With
    End Function

    'BUG110
    Function fRunnerGone(ByVal sBase As Integer) As Boolean

        fRunnerGone = False

        ' An empty base returns False before any stats lookup, so BatStats(0) is never read here.
        If glGame(glData.RTSGame).Bases(sBase) = 0 Then Exit Function

        ' Unlike fPitcherGone, only Injured and Ejected count for a runner; Left is not checked.
        With glGA(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).BatStats(glGame(glData.RTSGame).Bases(sBase))
            If .Injured = True Then fRunnerGone = True
            If .Ejected = True Then fRunnerGone = True
        End With

    End Function

    Function fBatterGone() As Boolean

        fBatterGone = False
        Dim BatSlot As Integer = glGame(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).BatterUp
        ' Lineup maps the batting slot to the BatStats index whose Injured and Ejected flags are
        ' tested below.
        BatSlot = glGame(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).Lineup(BatSlot)
        If glGA(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).BatStats(BatSlot).Injured = True Then
            fBatterGone = True
        End If
        If glGA(glData.RTSGame).Team(glGame(glData.RTSGame).Bat).BatStats(BatSlot).Ejected = True Then
            fBatterGone = True
        End If

    End Function

    Public Function fGetPitcherYear(ByVal sT As Integer) As Integer

        fGetPitcherYear = 0
        Dim PSlot As Integer = glGame(glData.RTSGame).Team(sT).PitcherUp
        Dim PitchID As Integer = glGA(glData.RTSGame).Team(sT).PitchStats(PSlot).ID
        ' The initial 0 is replaced by the roster's Year whenever the lookups succeed.
        fGetPitcherYear = glGame(glData.RTSGame).glTeam(sT).PitchRoster(PitchID).Year

        Return fGetPitcherYear

    End Function

End Module
