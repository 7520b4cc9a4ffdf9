' Finds image files for team logos, manager and player photos, and ballpark backdrops by probing
' folders under glUserPath, with default pictures under glPath. It also loads those images into
' WPF controls. Each lookup builds candidates from most to least specific and returns the first
' non-empty one. The order is a year folder, then a team-suffixed name, then an embedded
' "_YYYY-YYYY" year range, then the bare name, then a default picture. Several searches use VB
' Dir(), whose no-argument form continues the last pattern search, so a new Dir(pattern) call
' inside an enumeration loop would restart it. fGetBallParkPic also sets panel opacities on
' glSeasonW as a side effect and reads the current game from glGA and glScheduleDB.
Imports System.Collections.ObjectModel
Imports System.IO
Imports System.Windows
Imports System.Windows.Controls
Module Library_Graphics

  ''' <summary>
  ''' Paints an image as the background of any object that has a Background property. O is late
  ''' bound, so the assignment is resolved at run time. A bad path, a non-absolute path that New Uri
  ''' rejects, or an object without a Background member all end in the message box rather than an
  ''' exception.
  ''' </summary>
  Public Sub LoadBackground(ByVal sPic As String, ByVal O As Object)

    Try
      Dim imgBG1 As New System.Windows.Media.Imaging.BitmapImage(New Uri(sPic))
      Dim ImgBrushBackground As New System.Windows.Media.ImageBrush(imgBG1)
      O.Background = ImgBrushBackground
    Catch
      MsgBox("Picture file error: " & sPic)
    End Try


  End Sub

  ''' <summary>
  ''' Returns only a logo file name, not a full path, or "" when nothing matches; AddLogo adds the
  ''' logos folder to it. With OverRideName the team database is not read and the year is 0, so in
  ''' practice only an exact "&lt;name&gt;.png" is likely to match.
  ''' </summary>
  Public Function fGetTeamLogo(ByVal iTeam As Integer, Optional ByVal OverRideName As String = "") As String
    Dim sName As String = ""
    Dim sN2 As String = ""
    fGetTeamLogo = ""

    Dim iYear As Integer : Dim sTeamName As String
    If OverRideName <> "" Then
      sTeamName = OverRideName : iYear = "0"
    Else
      sTeamName = Trim(glTeamsDB(iTeam).Name)
      iYear = Trim(glTeamsDB(iTeam).Year)
    End If
    ' Exact "<team>.png" match, kept as the last fallback if no year-range file fits.
    sN2 = Dir(glUserPath & "pictures\logos\" & Trim(sTeamName) & ".png")
    ' First of two scans over every "<team>*.png" file. This one accepts only a range whose first
    ' and last years both equal the team year, for example "_1995-1995" when the year is 1995.
    Dim S As String : S = Dir(glUserPath & "pictures\logos\" & Trim(sTeamName) & "*.png")
    If S <> "" Then
      Dim ST2 As String : Dim ST As String
      Dim First As Integer : Dim Last As Integer
      Do
        If InStr(S, "_") <> 0 And InStr(S, "-") <> 0 Then 'has a date range
          ' Drops the 4-character ".png" extension and takes the last 9 characters as the range.
          ' For "Sox_1990-1999.png" this gives ST = "1990-1999", First = 1990 and Last = 1999.
          ' Later matches overwrite earlier ones, so the last matching file Dir returns wins.
          ST2 = Left$(S, Len(S) - 4)
          ST = Right$(ST2, 9)
          First = Val(Left$(ST, 4)) : Last = Val(Right$(ST, 4))
          If iYear = First And iYear = Last Then sName = S
        End If
        S = Dir()
      Loop While S <> ""
    End If
    ' Second scan runs only when no exact-year file was found, and accepts any range containing
    ' the year. With year 1995, "Sox_1990-1999.png" matches.
    If sName = "" Then
      S = Dir(glUserPath & "pictures\logos\" & Trim(sTeamName) & "*.png")
      If S <> "" Then
        Dim ST2 As String : Dim ST As String
        Dim First As Integer : Dim Last As Integer
        Do
          If InStr(S, "_") <> 0 And InStr(S, "-") <> 0 Then 'has a date range
            ST2 = Left$(S, Len(S) - 4)
            ST = Right$(ST2, 9)
            First = Val(Left$(ST, 4)) : Last = Val(Right$(ST, 4))
            If iYear >= First And iYear <= Last Then sName = S
          End If
          S = Dir()
        Loop While S <> ""
      End If
    End If

    If sName <> "" Then
      fGetTeamLogo = sName
    ElseIf sN2 <> "" Then
      fGetTeamLogo = sN2
    End If

  End Function
  ''' <summary>
  ''' Turns spaces into underscores and removes periods, so "J. Smith" becomes "J_Smith". It prefers
  ''' "&lt;name&gt;_&lt;team&gt;.jpg", then "&lt;name&gt;.jpg", in the managers folder. It returns
  ''' the file name only, or "" when neither exists.
  ''' </summary>
  Public Function fGetManagerPicture(ByVal MName As String, ByVal sTeam As String) As String
    fGetManagerPicture = ""

    MName = Replace(MName, " ", "_")
    MName = Replace(MName, ".", "")

    If File.Exists(glUserPath & "pictures\managers\" & Trim(MName) & "_" & Trim(sTeam) & ".jpg") Then
      fGetManagerPicture = Trim(MName) & "_" & Trim(sTeam) & ".jpg"
    Else
      If File.Exists(glUserPath & "pictures\managers\" & Trim(MName) & ".jpg") Then
        fGetManagerPicture = Trim(MName) & ".jpg"
      End If
    End If

  End Function

  ''' <summary>
  ''' Resolves the team's logo and shows it in the given Image control. The logos folder is
  ''' prepended here because fGetTeamLogo returns a bare file name; nothing happens when no logo is
  ''' found.
  ''' </summary>
  Public Sub AddLogo(ByVal iT As Integer, ByVal image As System.Windows.Controls.Image)
    Dim sLogo As String = fGetTeamLogo(iT, "")
    If sLogo <> "" Then
      Try
        Dim imgBG1 As New System.Windows.Media.Imaging.BitmapImage(New Uri(glUserPath & "pictures\logos\" & sLogo))
        image.Source = imgBG1
      Catch
        MsgBox("Picture file error: " & glUserPath & "pictures\logos\" & sLogo)
      End Try
    End If

  End Sub
  ''' <summary>
  ''' Returns a full path for a player photo, or "" when nothing is found and the default-photo
  ''' option is off. The priority is the year folder (fGetYearPic), then a team file whose range
  ''' covers the player's year, then the exact name_team file, then any name file, then the default.
  ''' </summary>
  Public Function fGetPPic(ByVal sUID As Integer, ByVal iTeam As Integer) As String
    Dim sName As String = ""
    Dim sN2 As String = ""
    Dim sN3 As String = ""

    Dim sN4 As String = ""
    fGetPPic = ""

    ' Defaults are used only when the DefaultPhoto option is on; player.png wins over
    ' player_trans.png.
    If glUserOptions.DefaultPhoto Then
      If Dir(glPath & "pictures\player.png") <> "" Then
        sName = glPath & "pictures\player.png"
      Else
        If File.Exists(glPath & "pictures\player_trans.png") Then
          sName = glPath & "pictures\player_trans.png" 'default trans player if nothing else available
        End If
      End If
    End If

    Dim ST As String
    ' The base name is "<cName>_<sName>" with periods removed, so "J.D." and "Smith" give
    ' "JD_Smith".
    Dim pName As String = Trim(glUIDDB(sUID).cName) & "_" & Trim(glUIDDB(sUID).sName)
    pName = Replace(pName, ".", "")

    Dim GYear As Integer
    Dim TName As String
    Dim ST2 As String
    Dim S As String
    Dim First As Integer
    Dim Last As Integer

    Dim S1 As String = fGetYearPic(sUID, iTeam)
    ' Root-folder searches run only when the year folder had nothing, because S1 would outrank
    ' them anyway.
    If S1 = "" Then
      If Dir(glUserPath & "pictures\players\" & pName & ".jpg") <> "" Then
        sN4 = glUserPath & "pictures\players\" & pName & ".jpg"
      End If
      If sN4 = "" Then
        ' Fallback to the first file Dir returns starting with the base name; this can also be a
        ' team-suffixed or ranged file.
        ST = Dir(glUserPath & "pictures\players\" & pName & "*.jpg")
        If ST <> "" Then
          sN4 = glUserPath & "pictures\players\" & ST
        End If
      End If
      If iTeam > 0 Then
        TName = Trim(glTeamsDB(iTeam).sName)
        pName = pName & "_" & TName
        If Dir(glUserPath & "pictures\players\" & pName & ".jpg") <> "" Then
          sN3 = glUserPath & "pictures\players\" & pName & ".jpg"
        End If
        ST = Dir(glUserPath & "pictures\players\" & pName & "*.jpg")
        GYear = glUIDDB(sUID).Year
        If ST <> "" Then
          Do
            ' pName always contains an underscore, so this test passes for every match. The First
            ' <> 0 test is what skips names whose last nine characters do not start with a number.
            If InStr(ST, "_") <> 0 Then 'has a date range
              ST2 = Left$(ST, Len(ST) - 4)
              S = Right$(ST2, 9)
              First = Val(Left$(S, 4)) : Last = Val(Right$(S, 4))
              ' With a player year of 2004 and "JD_Smith_Sox_2001-2006.jpg", First = 2001 and Last
              ' = 2006, so the file is kept. A later match in the enumeration replaces it.
              If First <> 0 And GYear >= First And GYear <= Last Then sN2 = glUserPath & "pictures\players\" & ST
            End If
            ST = Dir()
          Loop While ST <> ""
        End If
      End If
    End If


    If S1 <> "" Then
      fGetPPic = S1
    ElseIf sN2 <> "" Then
      fGetPPic = sN2
    ElseIf sN3 <> "" Then
      fGetPPic = sN3
    ElseIf sN4 <> "" Then
      fGetPPic = sN4
    ElseIf sName <> "" Then
      fGetPPic = sName
    End If


  End Function

  ''' <summary>
  ''' Looks only inside players\&lt;year&gt;\, or players\RAFT\ when the player's bRaft flag is set,
  ''' and returns a full path or "". A "&lt;name&gt;_&lt;team&gt;.jpg" file outranks
  ''' "&lt;name&gt;.jpg", which outranks any "&lt;name&gt;*.jpg".
  ''' </summary>
  Public Function fGetYearPic(ByVal sUID As Integer, ByVal sT As Integer) As String
    Dim sName As String = ""
    Dim sN2 As String = ""
    Dim sN3 As String = ""

    fGetYearPic = ""

    Dim TName As String
    Dim pName As String = Trim(glUIDDB(sUID).cName) & "_" & Trim(glUIDDB(sUID).sName)
    Dim ST2 As String
    Dim GYear As String = glUIDDB(sUID).Year
    If glUIDDB(sUID).bRaft Then GYear = "RAFT"
    pName = Replace(pName, ".", "")
    If Dir(glUserPath & "pictures\players\" & GYear & "\" & pName & ".jpg") <> "" Then
      sN3 = glUserPath & "pictures\players\" & GYear & "\" & pName & ".jpg"
    End If

    'check if no player pic for this year, case was a player who changed name mid season, so had 2 years of stuff
    If sN3 = "" Then
      ' The wildcard fallback picks whichever matching file Dir returns first, for example a file
      ' with an extra suffix after the name.
      ST2 = Dir(glUserPath & "pictures\players\" & GYear & "\" & pName & "*.jpg")
      If ST2 <> "" Then
        sN3 = glUserPath & "pictures\players\" & GYear & "\" & ST2
      End If
    End If

    ' A team index of 0 or less skips the team-specific file, so only the name-based result can be
    ' returned.
    If sT > 0 Then
      TName = Trim(glTeamsDB(sT).sName)
      pName = pName & "_" & TName
      If Dir(glUserPath & "pictures\players\" & GYear & "\" & pName & ".jpg") <> "" Then
        sN2 = glUserPath & "pictures\players\" & GYear & "\" & pName & ".jpg"
      Else
        If GYear = "RAFT" Then Debug.Print("No RAFT Pic:" & pName)
      End If
    End If

    If sN2 <> "" Then
      fGetYearPic = sN2
    ElseIf sN3 <> "" Then
      fGetYearPic = sN3
    ElseIf sName <> "" Then
      fGetYearPic = sName
    End If

  End Function
  ''' <summary>
  ''' Works like fGetYearPic but takes the name, team and year folder as strings, so callers can
  ''' pass "RAFT" as the folder. An empty tName skips the team-specific file.
  ''' </summary>
  Public Function fGetYearPicN(ByVal spName As String, ByVal tName As String, ByVal Year As String) As String
    Dim sName As String = ""
    Dim sN2 As String = ""
    Dim sN3 As String = ""

    fGetYearPicN = ""

    spName = Replace(spName, ".", "")

    If Dir(glUserPath & "pictures\players\" & Year & "\" & spName & ".jpg") <> "" Then
      sN3 = glUserPath & "pictures\players\" & Year & "\" & spName & ".jpg"
    End If

    Dim ST As String

    If sN3 = "" Then
      ST = Dir(glUserPath & "pictures\players\" & Year & "\" & spName & "*.jpg")
      If ST <> "" Then
        sN3 = glUserPath & "pictures\players\" & Year & "\" & ST
      End If
    End If

    ' The team file outranks the name-only file because sN2 is checked first below.
    If tName <> "" Then
      spName = spName & "_" & tName

      If Dir(glUserPath & "pictures\players\" & Year & "\" & spName & ".jpg") <> "" Then
        sN2 = glUserPath & "pictures\players\" & Year & "\" & spName & ".jpg"
      End If

      ST = Dir(glUserPath & "pictures\players\" & Year & "\" & spName & "*.jpg")

    End If

    If sN2 <> "" Then
      fGetYearPicN = sN2
    ElseIf sN3 <> "" Then
      fGetYearPicN = sN3
    ElseIf sName <> "" Then
      fGetYearPicN = sName
    End If

  End Function

  ''' <summary>
  ''' Pitcher version of the player photo lookup, returning a full path or "". The year-folder
  ''' result from fGetYearPicN comes first, then a ranged team file, the exact name_team file, any
  ''' name file, and the default.
  ''' </summary>
  Public Function fGetPPic_P(ByVal ID As Integer, ByVal iTeam As Integer) As String
    Dim sName As String = ""
    Dim sN2 As String = ""
    Dim sN3 As String = ""

    Dim sN4 As String = ""
    fGetPPic_P = ""

    ' Unlike fGetPPic, player_trans.png is used whenever player.png is not chosen, even with the
    ' DefaultPhoto option off.
    If Dir(glPath & "pictures\player.png") <> "" And glUserOptions.DefaultPhoto Then
      'find something to stick in if no image
      sName = glPath & "pictures\player.png" 'default blank player if nothing else available
    Else
      If File.Exists(glPath & "pictures\player_trans.png") Then
        sName = glPath & "pictures\player_trans.png" 'default trans player if nothing else available
      End If
    End If

    Dim ST As String
    Dim pName As String = Trim(glPitchersDB(ID).cName) & "_" & Trim(glPitchersDB(ID).sName)
    pName = Replace(pName, ".", "")

    Dim GYear As Integer
    Dim TName As String
    Dim ST2 As String
    Dim S As String
    Dim First As Integer
    Dim Last As Integer

    ' S1 keeps the base name before the team suffix is added, because fGetYearPicN appends the
    ' team itself.
    Dim S1 As String = pName
    If Dir(glUserPath & "pictures\players\" & pName & ".jpg") <> "" Then
      sN4 = glUserPath & "pictures\players\" & pName & ".jpg"
    End If

    If sN4 = "" Then
      ST = Dir(glUserPath & "pictures\players\" & pName & "*.jpg")
      If ST <> "" Then
        sN4 = glUserPath & "pictures\players\" & ST
      End If
    End If
    Dim teamPic As String = ""
    If iTeam > 0 Then
      TName = Trim(glTeamsDB(iTeam).sName)
      teamPic = TName
      pName = pName & "_" & TName
      If Dir(glUserPath & "pictures\players\" & pName & ".jpg") <> "" Then
        sN3 = glUserPath & "pictures\players\" & pName & ".jpg"
      End If
      ST = Dir(glUserPath & "pictures\players\" & pName & "*.jpg")
      GYear = glPitchersDB(ID).Year
      If ST <> "" Then
        Do
          If InStr(ST, "_") <> 0 Then 'has a date range
            ST2 = Left$(ST, Len(ST) - 4)
            S = Right$(ST2, 9)
            First = Val(Left$(S, 4)) : Last = Val(Right$(S, 4))
            ' Keeps the last ranged file whose years include the pitcher's year; First <> 0 skips
            ' non-range suffixes.
            If First <> 0 And GYear >= First And GYear <= Last Then sN2 = glUserPath & "pictures\players\" & ST
          End If
          ST = Dir()
        Loop While ST <> ""
      End If
    End If
    Dim S2 As String = ""
    ' The RAFT flag sends the year-folder search to players\RAFT\; otherwise the numeric year is
    ' formatted as the folder name.
    If glPitchersDB(ID).bRaft Then
      S2 = fGetYearPicN(S1, teamPic, "RAFT")
    Else
      S2 = fGetYearPicN(S1, teamPic, Format(glPitchersDB(ID).Year))
    End If

    If S2 <> "" Then
      fGetPPic_P = S2
    ElseIf sN2 <> "" Then
      fGetPPic_P = sN2
    ElseIf sN3 <> "" Then
      fGetPPic_P = sN3
    ElseIf sN4 <> "" Then
      fGetPPic_P = sN4
    ElseIf sName <> "" Then
      fGetPPic_P = sName
    End If

  End Function

  ''' <summary>
  ''' Same search as the pitcher and batter lookups, but driven by a name, team name and year string
  ''' instead of a database record. Year is compared numerically against file ranges and also names
  ''' the year folder.
  ''' </summary>
  Public Function fGetPPic_Name(ByVal pName As String, ByVal tName As String, ByVal Year As String) As String
    Dim sName As String = ""
    Dim sN2 As String = ""
    Dim sN3 As String = ""

    Dim sN4 As String = ""
    fGetPPic_Name = ""

    If Dir(glPath & "pictures\player.png") <> "" And glUserOptions.DefaultPhoto Then
      'find something to stick in if no image
      sName = glPath & "pictures\player.png" 'default blank player if nothing else available
    Else
      If File.Exists(glPath & "pictures\player_trans.png") Then
        sName = glPath & "pictures\player_trans.png" 'default trans player if nothing else available
      End If
    End If

    Dim ST As String
    ' Only periods are removed here; spaces are left as they are, unlike in fGetManagerPicture.
    pName = Replace(pName, ".", "")

    Dim ST2 As String
    Dim S As String
    Dim First As Integer
    Dim Last As Integer

    Dim S1 As String = pName
    If Dir(glUserPath & "pictures\players\" & pName & ".jpg") <> "" Then
      sN4 = glUserPath & "pictures\players\" & pName & ".jpg"
    End If


    If sN4 = "" Then
      ST = Dir(glUserPath & "pictures\players\" & pName & "*.jpg")
      If ST <> "" Then
        sN4 = glUserPath & "pictures\players\" & ST
      End If
    End If

    ' An empty tName skips every team-specific candidate, leaving the year folder, the name-only
    ' files and the default.
    If tName <> "" Then
      pName = pName & "_" & tName
      If Dir(glUserPath & "pictures\players\" & pName & ".jpg") <> "" Then
        sN3 = glUserPath & "pictures\players\" & pName & ".jpg"
      End If
      ST = Dir(glUserPath & "pictures\players\" & pName & "*.jpg")
      If ST <> "" Then
        Do
          If InStr(ST, "_") <> 0 Then 'has a date range
            ST2 = Left$(ST, Len(ST) - 4)
            S = Right$(ST2, 9)
            First = Val(Left$(S, 4)) : Last = Val(Right$(S, 4))
            If First <> 0 And Year >= First And Year <= Last Then sN2 = glUserPath & "pictures\players\" & ST
          End If
          ST = Dir()
        Loop While ST <> ""
      End If
    End If

    ' The year-folder lookup gets the base name without the team suffix, for the same reason as in
    ' fGetPPic_P.
    Dim S2 As String = fGetYearPicN(S1, tName, Format(Year))


    If S2 <> "" Then
      fGetPPic_Name = S2
    ElseIf sN2 <> "" Then
      fGetPPic_Name = sN2
    ElseIf sN3 <> "" Then
      fGetPPic_Name = sN3
    ElseIf sN4 <> "" Then
      fGetPPic_Name = sN4
    ElseIf sName <> "" Then
      fGetPPic_Name = sName
    End If

  End Function

  ''' <summary>
  ''' Batter version of the player photo lookup, identical in priority to fGetPPic_P. The only
  ''' difference is that the RAFT folder is chosen when SeasonCode equals "RAFT" rather than from a
  ''' flag.
  ''' </summary>
  Public Function fGetPPic_B(ByVal bID As Integer, ByVal iTeam As Integer) As String
    Dim sName As String = ""
    Dim sN2 As String = ""
    Dim sN3 As String = ""

    Dim sN4 As String = ""
    fGetPPic_B = ""

    If Dir(glPath & "pictures\player.png") <> "" And glUserOptions.DefaultPhoto Then
      'find something to stick in if no image
      sName = glPath & "pictures\player.png" 'default blank player if nothing else available
    Else
      If File.Exists(glPath & "pictures\player_trans.png") Then
        sName = glPath & "pictures\player_trans.png" 'default trans player if nothing else available
      End If
    End If

    Dim ST As String
    Dim pName As String = Trim(glBattersDB(bID).cName) & "_" & Trim(glBattersDB(bID).sName)
    pName = Replace(pName, ".", "")

    Dim GYear As Integer
    Dim TName As String
    Dim ST2 As String
    Dim S As String
    Dim First As Integer
    Dim Last As Integer

    Dim S1 As String = pName
    If Dir(glUserPath & "pictures\players\" & pName & ".jpg") <> "" Then
      sN4 = glUserPath & "pictures\players\" & pName & ".jpg"
    End If
    If sN4 = "" Then
      ST = Dir(glUserPath & "pictures\players\" & pName & "*.jpg")
      If ST <> "" Then
        sN4 = glUserPath & "pictures\players\" & ST
      End If
    End If
    Dim TeamPic As String = ""

    If iTeam > 0 Then
      TName = Trim(glTeamsDB(iTeam).sName)
      TeamPic = TName
      pName = pName & "_" & TName
      If Dir(glUserPath & "pictures\players\" & pName & ".jpg") <> "" Then
        sN3 = glUserPath & "pictures\players\" & pName & ".jpg"
      End If
      ST = Dir(glUserPath & "pictures\players\" & pName & "*.jpg")
      GYear = glBattersDB(bID).Year
      If ST <> "" Then
        Do
          If InStr(ST, "_") <> 0 Then 'has a date range
            ST2 = Left$(ST, Len(ST) - 4)
            S = Right$(ST2, 9)
            First = Val(Left$(S, 4)) : Last = Val(Right$(S, 4))
            If First <> 0 And GYear >= First And GYear <= Last Then sN2 = glUserPath & "pictures\players\" & ST
          End If
          ST = Dir()
        Loop While ST <> ""
      End If
    End If
    Dim S2 As String = ""
    ' Any other season code uses the batter's numeric year as the year-folder name.
    If glBattersDB(bID).SeasonCode = "RAFT" Then
      S2 = fGetYearPicN(S1, TeamPic, "RAFT")
    Else
      S2 = fGetYearPicN(S1, TeamPic, Format(glBattersDB(bID).Year))
    End If

    If S2 <> "" Then
      fGetPPic_B = S2
    ElseIf sN2 <> "" Then
      fGetPPic_B = sN2
    ElseIf sN3 <> "" Then
      fGetPPic_B = sN3
    ElseIf sN4 <> "" Then
      fGetPPic_B = sN4
    ElseIf sName <> "" Then
      fGetPPic_B = sName
    End If

  End Function
  ''' <summary>
  ''' True when the current game's park has a stored default picture that exists on disk. It checks
  ''' the night picture for a night game and the day picture otherwise.
  ''' </summary>
  Function fStoredBP() As Boolean
    fStoredBP = False

    'thinking we may need this for postsim stuff
    Dim iPark As Integer = glTeamsDB(glGA(glData.RTSGame).Team(1).id).Park
    If glScheduleDB(glGA(glData.RTSGame).id).GamePark > 0 Then
      iPark = glScheduleDB(glGA(glData.RTSGame).id).GamePark
    End If

    If glScheduleDB(glGA(glData.RTSGame).id).Night Then
      If glParkDB(iPark).DefaultN <> "" Then
        If File.Exists(glUserPath & "pictures\parks\" & glParkDB(iPark).DefaultN) Then
          fStoredBP = True
        End If
      End If
    Else
      If glParkDB(iPark).DefaultD <> "" Then
        If File.Exists(glUserPath & "pictures\parks\" & glParkDB(iPark).DefaultD) Then
          fStoredBP = True
        End If
      End If
    End If

  End Function
  ''' <summary>
  ''' Returns a full path to a park picture. Type 1 is the field backdrop, Type 2 an entrance and
  ''' Type 3 a card. Stored defaults on the park record win; otherwise the relevant folder is
  ''' searched by park name, year range and night marker, with a generic default picture as the last
  ''' resort.
  ''' </summary>
  Public Function fGetBallParkPic(ByVal BallPark As c_BallParkDB, ByVal Type As Integer, Optional ByVal Team As Boolean = False, Optional ByVal Boxscore As Boolean = False) As String
    fGetBallParkPic = ""

    Dim Era As Integer
    'if team name found, give some kind of update so search can widen
    Dim iYear As Integer = BallPark.Year
    ' A year of 2030 is searched as 2021. Years above 2020 get a second pass that searches as 2020
    ' and replaces the first pass's result unless that pass already exited.
    If iYear = 2030 Then iYear = 2021 'override with most recent
    If BallPark.Year > 2020 Then Era = 2 Else Era = 1
    For ixx As Integer = 1 To Era
      ' The second pass clears the earlier result so that only the 2020 search decides the
      ' picture.
      If ixx = 2 Then iYear = 2020 : fGetBallParkPic = ""
      ' Stored defaults apply only to Types 1 and 2; Type 3 always goes to the folder search.
      If Type < 3 Then
        If Type = 2 Then 'check entrances
          If File.Exists(glUserPath & "pictures\parks\entrances\" & BallPark.DefaultE) Then
            fGetBallParkPic = glUserPath & "pictures\parks\entrances\" & BallPark.DefaultE
          End If

        Else
          ' Non-entrance types read the current game's night flag here even when Team is True, so
          ' an active game record is needed.
          If glScheduleDB(glGA(glData.RTSGame).id).Night Then
            If BallPark.DefaultN <> "" Then
              If File.Exists(glUserPath & "pictures\parks\" & BallPark.DefaultN) Then
                fGetBallParkPic = glUserPath & "pictures\parks\" & BallPark.DefaultN
                ' Opacities are applied only when the picture is for the season window, not a box
                ' score. Lineup borders stay fully opaque unless the transparent-lineups option is
                ' on.
                If Not Boxscore Then
                  glSeasonW.stk_Chartbook.Background.Opacity = BallPark.Opacity_ChartbookN
                  glSeasonW.bdrScoreboard.Background.Opacity = BallPark.Opacity_ScoreboardN
                  glSeasonW.cnvField.Background.Opacity = BallPark.Opacity_FieldN
                  If Not glUserOptions.TransparentLineups Then
                    glSeasonW.bdr_Lineup1.Background.Opacity = 1 : glSeasonW.bdr_Lineup2.Background.Opacity = 1
                  Else
                    glSeasonW.bdr_Lineup1.Background.Opacity = BallPark.Opacity_CardsN
                    glSeasonW.bdr_Lineup2.Background.Opacity = BallPark.Opacity_CardsN
                  End If
                End If
              End If

            End If
          Else 'day
            If BallPark.DefaultD <> "" Then
              If File.Exists(glUserPath & "pictures\parks\" & BallPark.DefaultD) Then
                fGetBallParkPic = glUserPath & "pictures\parks\" & BallPark.DefaultD
                If Not Boxscore Then
                  glSeasonW.stk_Chartbook.Background.Opacity = BallPark.Opacity_Chartbook
                  glSeasonW.bdrScoreboard.Background.Opacity = BallPark.Opacity_Scoreboard
                  glSeasonW.cnvField.Background.Opacity = BallPark.Opacity_Field
                  If Not glUserOptions.TransparentLineups Then
                    glSeasonW.bdr_Lineup1.Background.Opacity = 1 : glSeasonW.bdr_Lineup2.Background.Opacity = 1
                  Else
                    glSeasonW.bdr_Lineup1.Background.Opacity = BallPark.Opacity_Cards
                    glSeasonW.bdr_Lineup2.Background.Opacity = BallPark.Opacity_Cards
                  End If
                End If
              End If

            End If
          End If
        End If
      End If
      ' A stored default that exists ends the whole search, including any second pass.
      If fGetBallParkPic <> "" Then Exit For
      ' Without a stored default, the season window gets the user's own opacity settings; this
      ' happens only for Type 1, outside box scores and when Team is False.
      If Not Team And Type = 1 And Not Boxscore Then
        glSeasonW.stk_Chartbook.Background.Opacity = glUserOptions.CBOpacity
        glSeasonW.bdrScoreboard.Background.Opacity = glUserOptions.SBOpacity
        glSeasonW.cnvField.Background.Opacity = glUserOptions.FieldOpacity
        If Not glUserOptions.TransparentLineups Then
          glSeasonW.bdr_Lineup1.Background.Opacity = 1
          glSeasonW.bdr_Lineup2.Background.Opacity = 1
        Else
          glSeasonW.bdr_Lineup1.Background.Opacity = glUserOptions.CardOpacity
          glSeasonW.bdr_Lineup2.Background.Opacity = glUserOptions.CardOpacity
        End If
      End If

      Dim sName As String = Trim(BallPark.PName(0) & " " & BallPark.PName(1))
      sName = Replace(sName, ".", "")
      ' Generic default returned when the folder or any matching file is missing; the small
      ' version is used for cards.
      fGetBallParkPic = glPath & "pictures\Default_Park2.jpg"
      If Type = 3 Then fGetBallParkPic = glPath & "pictures\Default_Park2_Small.jpg"
      Dim s As String = glUserPath & "pictures\Parks" : Dim s2 As String = sName & "*.jpg"
      ' Entrance and card files are named with an "E" or "S" right after the park name and live in
      ' their own subfolders.
      If Type = 2 Then
        s = glUserPath & "pictures\parks\entrances" : sName = sName & "E"
      ElseIf Type = 3 Then
        s = glUserPath & "pictures\parks\cards" : sName = sName & "S"
      End If
      Dim d As New DirectoryInfo(s)
      Dim f9 As New Collection(Of String) ' regular
      Dim f7 As New Collection(Of String) 'neon
      Dim f8 As New Collection(Of String) 'regular
      Dim f6 As New Collection(Of String) 'neon
      Dim Has20 As Boolean = False
      If d.Exists Then
        ' Counts files against the name pattern without the E or S suffix; a zero count skips the
        ' scan.
        Dim iTest As Integer = d.GetFiles(s2).Length : Dim iPos As Integer
        Dim RangeExists As Boolean : Dim NightExists As Boolean

        If iTest > 0 Then
          For Each f In d.GetFiles(sName & "*.jpg")
            ' ds is the 9 characters after the first underscore. For "Main FieldN_2001-2010.jpg"
            ' with sName "Main Field", ds = "2001-2010" and SN = "N".
            iPos = InStr(f.Name, "_") : Dim ds As String = ""
            If iPos > 0 Then ds = Mid(f.Name, iPos + 1, 9)
            Dim SN As String = Mid(f.Name, Len(sName) + 1, 1)
            Dim rProceed As Boolean = False : Dim bRange As Boolean = False
            Dim bNight As Boolean = False
            'get stuff here from filename to narrow down
            If Len(ds) = 9 Then 'should catch specified ranges
              If Mid(ds, 5, 1) = "-" Then
                rProceed = True
                Dim First As Integer : Dim Last As Integer
                First = Val(Left$(ds, 4)) : Last = Val(Right$(ds, 4))
                ' Has20 records that at least one file's range contains the search year.
                If iYear >= First And iYear <= Last Then bRange = True : Has20 = True
              End If
            End If
            If Len(ds) = 9 Then 'should catch specified ranges
              If Mid(ds, 5, 1) = "-" Then
                rProceed = True
                Dim First As Integer : Dim Last As Integer
                First = Val(Left$(ds, 4)) : Last = Val(Right$(ds, 4))
                If iYear >= First And iYear <= Last Then bRange = True : Has20 = True
              End If
            End If

            ' SN is the character right after the park name (plus any suffix); "N" marks a night
            ' picture.
            If SN = "N" Then bNight = True

            ' f9 and f7 collect day and night files whose range covers the year; f8 and f6 collect
            ' day and night files with no range or a range that does not cover it.
            If bRange Then
              If bNight Then : f7.Add(f.FullName) : Else : f9.Add(f.FullName) : End If
            Else
              If bNight Then : f6.Add(f.FullName) : Else : f8.Add(f.FullName) : End If
            End If

          Next
        End If
        ' When nothing covers 2021 or 2022, files whose range includes 2020 are also added to the
        ' ranged collections.
        If Not Has20 And (iYear = 2021 Or iYear = 2022) Then 'include range of default batting practice ballparks
          If iTest > 0 Then
            For Each f In d.GetFiles(sName & "*.jpg")
              iPos = InStr(f.Name, "_") : Dim ds As String = ""
              If iPos > 0 Then ds = Mid(f.Name, iPos + 1, 9)
              Dim SN As String = Mid(f.Name, Len(sName) + 1, 1)
              Dim rProceed As Boolean = False : Dim bRange As Boolean = False
              Dim bNight As Boolean = False
              'get stuff here from filename to narrow down
              If Len(ds) = 9 Then 'should catch specified ranges
                If Mid(ds, 5, 1) = "-" Then
                  rProceed = True
                  Dim First As Integer : Dim Last As Integer
                  First = Val(Left$(ds, 4)) : Last = Val(Right$(ds, 4))
                  If 2020 >= First And 2020 <= Last Then bRange = True
                End If
              End If
              If Len(ds) = 9 Then 'should catch specified ranges
                If Mid(ds, 5, 1) = "-" Then
                  rProceed = True
                  Dim First As Integer : Dim Last As Integer
                  First = Val(Left$(ds, 4)) : Last = Val(Right$(ds, 4))
                  If 2020 >= First And 2020 <= Last Then bRange = True
                End If
              End If

              If SN = "N" Then bNight = True

              If bRange Then
                If bNight Then : f7.Add(f.FullName) : Else : f9.Add(f.FullName) : End If
              Else
                If bNight Then : f6.Add(f.FullName) : Else : f8.Add(f.FullName) : End If
              End If

            Next
          End If

        End If

        Dim GotOne As Boolean = False

        Dim UseFree As Boolean = False : Dim bNightGame As Boolean = False
        ' Night preference applies only when Team is False; team pictures always use the day
        ' order.
        If Not Team Then bNightGame = glScheduleDB(glGA(glData.RTSGame).id).Night
        ' Preference order is ranged night (night games only), ranged day, unranged night (night
        ' games only), then unranged day.
        If bNightGame Then
          If f7.Count > 0 Then
            GotOne = True
            If f7.Count = 1 Then
              fGetBallParkPic = f7(0)
            Else
              ' Picks a random member when there are several; fRand(Count) - 1 is used as a
              ' zero-based index into the collection.
              Dim iPic As Integer = fRand(f7.Count) - 1
              fGetBallParkPic = f7(iPic)
            End If
          End If
        End If
        If Not GotOne Then
          If f9.Count > 0 Then
            GotOne = True
            If f9.Count = 1 Then
              fGetBallParkPic = f9(0)
            Else
              Dim iPic As Integer = fRand(f9.Count) - 1
              fGetBallParkPic = f9(iPic)
            End If
          End If
        End If
        If Not GotOne Then
          If bNightGame Then
            If f6.Count > 0 Then
              GotOne = True
              If f6.Count = 1 Then
                fGetBallParkPic = f6(0)
              Else
                Dim iPic As Integer = fRand(f6.Count) - 1
                fGetBallParkPic = f6(iPic)
              End If
            End If
          End If
        End If
        If Not GotOne Then
          If f8.Count > 0 Then
            GotOne = True
            If f8.Count = 1 Then
              fGetBallParkPic = f8(0)
            Else
              Dim iPic As Integer = fRand(f8.Count) - 1
              fGetBallParkPic = f8(iPic)
            End If
          End If
        End If

      End If
      ' A 2021 or 2022 search stops here only when the chosen path contains that year. Otherwise
      ' the loop goes on to the 2020 pass, whose result becomes final.
      If iYear = 2021 Then 'just use generic for previous season
        If InStr(fGetBallParkPic, "2021") Then Exit For
      End If
      If iYear = 2022 Then 'just use generic for previous season
        If InStr(fGetBallParkPic, "2022") Then Exit For
      End If
      If iYear = 2020 Then 'just use generic for previous season
        fGetBallParkPic = fGetBallParkPic
      End If
    Next

  End Function

  ''' <summary>
  ''' Adds an image from an absolute path or URI to the end of a StackPanel. It stretches vertically
  ''' with a 2-pixel margin, and a load failure shows a message box instead of throwing.
  ''' </summary>
  Public Sub AddStackImage(ByVal pic As String, ByVal stk As System.Windows.Controls.StackPanel)
    Try
      Dim iimg As New System.Windows.Controls.Image
      Dim iBM As New System.Windows.Media.Imaging.BitmapImage(New Uri(pic))
      iimg.Source = iBM
      iimg.Margin = New Thickness(2)
      iimg.VerticalAlignment = VerticalAlignment.Stretch
      stk.Children.Add(iimg)
    Catch
      MsgBox("Picture file error: " & pic)
    End Try

  End Sub
  ''' <summary>
  ''' Builds a WPF colour from the team's first stored colour entry: 1 is the fore colour, 2 the
  ''' back colour, 3 the highlight. Team 0 gets white text on black instead of reading the database.
  ''' </summary>
  Public Function GetTeamColor(ByVal t As Integer, Optional ByVal iWhich As Integer = 1) As System.Windows.Media.Color
    Dim i As Long
    If t = 0 Then
      ' For team 0 with any other iWhich, no Case returns, so control reaches the final Return
      ' with i still 0.
      Select Case iWhich
        Case 1 'forecolor
          Return System.Windows.Media.Colors.White
        Case 2, 3 'backcolor, highlight
          Return System.Windows.Media.Colors.Black
      End Select
    Else
      Select Case iWhich
        Case 1
          i = glTeamsDB(t).ForeColour(0)
        Case 2
          i = glTeamsDB(t).BackColour(0)
        Case 3
          i = glTeamsDB(t).HighColour(0)
      End Select
    End If
    ' The stored Long is split into red, green and blue bytes by fRGB_R, fRGB_G and fRGB_B.
    Return System.Windows.Media.Color.FromRgb(fRGB_R(i), fRGB_G(i), fRGB_B(i))

  End Function
  ''' <summary>
  ''' Same as GetTeamColor but reads element 1 of each colour array and has no team-0 shortcut.
  ''' </summary>
  Public Function GetTeamColorR(ByVal t As Integer, ByVal iWhich As Integer) As System.Windows.Media.Color
    Dim i As Long
    Select Case iWhich
      Case 1
        i = glTeamsDB(t).ForeColour(1)
      Case 2
        i = glTeamsDB(t).BackColour(1)
      Case 3
        i = glTeamsDB(t).HighColour(1)
    End Select
    Return System.Windows.Media.Color.FromRgb(fRGB_R(i), fRGB_G(i), fRGB_B(i))

  End Function
  ''' <summary>
  ''' Places an image in a grid cell with the given spans. b2D6 forces Fill stretch and ignores the
  ''' other sizing options. Otherwise bFill gives Uniform stretch, else height is capped at 90, and
  ''' a positive MaxHeight replaces that cap and centres the image vertically.
  ''' </summary>
  Public Sub AddGridImage(ByVal pic As String, ByVal g As System.Windows.Controls.Grid, ByVal irow As Integer, ByVal icol As Integer, Optional ByVal iRowSpan As Integer = 1, Optional ByVal iColSpan As Integer = 1, Optional ByVal bFill As Boolean = False, Optional ByVal MaxHeight As Single = 0, Optional ByVal Note As String = "", Optional ByVal b2D6 As Boolean = False)
    Try
      Dim iimg As New System.Windows.Controls.Image
      Dim iBM As New System.Windows.Media.Imaging.BitmapImage(New Uri(pic))
      iimg.Source = iBM

      iimg.Margin = New Thickness(2)
      iimg.VerticalAlignment = Windows.VerticalAlignment.Stretch
      If b2D6 Then
        iimg.Stretch = Media.Stretch.Fill
      Else
        If bFill Then
          iimg.Stretch = Media.Stretch.Uniform
        Else
          iimg.MaxHeight = 90
        End If
        If MaxHeight > 0 Then
          iimg.MaxHeight = MaxHeight
          iimg.VerticalAlignment = Windows.VerticalAlignment.Center
        End If
      End If
      Grid.SetRow(iimg, irow) : Grid.SetColumn(iimg, icol)
      Grid.SetColumnSpan(iimg, iColSpan)
      Grid.SetRowSpan(iimg, iRowSpan)
      ' Note "L" or "R" pins the image to that side of its cell; any other value keeps the default
      ' alignment.
      If Note = "L" Then iimg.HorizontalAlignment = HorizontalAlignment.Left
      If Note = "R" Then iimg.HorizontalAlignment = HorizontalAlignment.Right

      g.Children.Add(iimg)
    Catch
      MsgBox("Picture file error: " & pic)
    End Try
  End Sub
  ''' <summary>
  ''' Maps a replay font option from 1 to 6 to a font family name; any other value gives "".
  ''' </summary>
  Function fGetReplayFont(ByVal iFont As Integer) As String
    fGetReplayFont = ""
    Select Case iFont
      Case 1
        fGetReplayFont = "Swis721 Cn BT"
      Case 2
        fGetReplayFont = "Newtext Rg BT"
      Case 3
        fGetReplayFont = "UniversalBlack"
      Case 4
        fGetReplayFont = "Swis721 Md BT"
      Case 5
        fGetReplayFont = "Geometr212 BkCn BT"
      Case 6
        fGetReplayFont = "Humnst777 BT"

    End Select
  End Function


End Module
