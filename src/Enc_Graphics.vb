' Finds the image file to show for a player by searching the user's pictures folder under several
' file naming schemes. fGetEncPPic drives the search. It gathers candidates from plain-name files,
' team-suffixed files and year-range files, and it asks fGetEncYearPic for a picture stored in a
' per-season subfolder. It then returns the most specific candidate found. fGetPic is the shared
' wildcard helper. An empty result means that not even a default image was found.
Option Strict Off
Option Explicit On

Imports System.IO

Module Enc_Graphics
    ''' <summary>
    ''' Returns the full path of the first entry that GetFiles yields for the pattern in sPath. It
    ''' returns an empty string when the folder does not exist or nothing matches.
    ''' </summary>
    Public Function fGetPic(ByVal sPath As String, ByVal sFile As String) As String
        Dim di As New DirectoryInfo(sPath)
        Dim fi As FileInfo
        Dim aFiles As FileInfo() = Nothing

        If di.Exists Then
            aFiles = di.GetFiles(sFile)
            For Each fi In aFiles
                Return fi.FullName
            Next
        End If
        Return ""

    End Function

    Public Function fGetEncPPic(ByVal pName As String, ByVal tName As String, ByVal Year As Integer, ByVal bRaft As Boolean) As String
        Dim wsPic As String
        Dim slePic As String
        Dim stPic As String
        Dim syPic As String
        Dim spPic As String
        Dim sPic As String

        slePic = ""
        syPic = ""
        stPic = ""
        sPic = ""
        spPic = ""
        Dim ssPic As String = ""

        ' The fallback image is player.png only when that file exists and the DefaultPhoto option
        ' is on. Otherwise player_white.jpg is used if it is present.
        If Dir(glPath & "pictures\player.png") <> "" And glUserOptions.DefaultPhoto Then
            slePic = glPath & "pictures\player.png"
        Else
            If File.Exists(glPath & "pictures\player_white.jpg") Then
                slePic = glPath & "pictures\player_white.jpg"
            End If
        End If


        ' Dots are stripped so that a name with initials maps to a file name without periods. For
        ' example, "A.B. Smith" becomes "AB Smith".
        pName = Replace(pName, ".", "")

        If File.Exists(glUserPath & "pictures\players\" & pName & ".jpg") Then
            sPic = glUserPath & "pictures\players\" & pName & ".jpg"
        End If

        ' When there is no exact match, any file whose name starts with the player name is
        ' accepted.
        If sPic = "" Then
            ssPic = fGetPic(glUserPath & "pictures\players\", pName & "*.jpg")
            If ssPic <> "" Then sPic = ssPic
        End If

        ' Keeps the dot-free name without the team suffix, because fGetEncYearPic adds its own
        ' team suffix.
        Dim swPic As String = pName
        If tName <> "" Then
            pName = pName & "_" & tName
            ssPic = fGetPic(glUserPath & "pictures\players\", pName & "*.jpg")
            If ssPic <> "" Then sPic = ssPic
            ssPic = fGetPic(glUserPath & "pictures\players\", pName & ".jpg")
            If ssPic <> "" Then stPic = ssPic
            Dim di As New DirectoryInfo(glUserPath & "pictures\players\")
            Dim fi As FileInfo
            Dim aFiles As FileInfo() = Nothing

            ' The last nine characters before ".jpg" are read as a start and end year. For
            ' example, "Name_Team_1998-2003.jpg" gives 1998 and 2003, so a Year of 2000 selects
            ' it. A zero start year, which comes from non-numeric text, never matches. The first
            ' match wins.
            If di.Exists Then aFiles = di.GetFiles(pName & "*.jpg") Else aFiles = New FileInfo() {}
            For Each fi In aFiles
                If InStr(fi.Name, "_") <> 0 Then
                    wsPic = Left(fi.Name, Len(fi.Name) - 4)
                    Dim yr As String = Right(wsPic, 9)
                    Dim syr As Integer = CInt(Val(Left(yr, 4)))
                    Dim fyr As Integer = CInt(Val(Right(yr, 4)))

                    If syr <> 0 And Year >= syr And Year <= fyr Then
                        syPic = glUserPath & "pictures\players\" & fi.Name
                        Exit For
                    End If
                End If
            Next
        End If

        ' Candidates are ranked from most specific to least: the season-folder picture, the
        ' year-range team picture, the exact team picture, any wildcard name or team picture, and
        ' finally the default image.
        Dim sYearPic As String = fGetEncYearPic(swPic, tName, Year, bRaft)

        If sYearPic <> "" Then
            spPic = sYearPic
        Else
            If syPic <> "" Then
                spPic = syPic
            Else
                If stPic <> "" Then
                    spPic = stPic
                Else
                    If sPic <> "" Then
                        spPic = sPic
                    Else
                        If slePic <> "" Then
                            spPic = slePic
                        End If
                    End If
                End If
            End If
        End If
        Return spPic

    End Function

    ''' <summary>
    ''' Looks in the subfolder named after the season, or in "RAFT" when bRaft is set. It tries the
    ''' plain name first and then name_team. A team-specific file beats a plain one, and an empty
    ''' string is returned when neither is found.
    ''' </summary>
    Public Function fGetEncYearPic(ByVal spName As String, ByVal tName As String, ByVal iYear As Integer, ByVal bRaft As Boolean) As String
        Dim slePic As String
        Dim stPic As String
        Dim spPic As String

        slePic = ""
        stPic = ""
        Dim sPic As String = ""
        spPic = ""


        spName = Replace(spName, ".", "")

        Dim sYear As String = Format(iYear)
        If bRaft = True Then
            sYear = "RAFT"
        End If

        If File.Exists(glUserPath & "pictures\players\" & sYear & "\" & spName & ".jpg") Then
            sPic = glUserPath & "pictures\players\" & sYear & "\" & spName & ".jpg"
        End If

        If sPic = "" Then
            Dim ssPic As String = fGetPic(glUserPath & "pictures\players\" & sYear & "\", spName & "*.jpg")
            If ssPic <> "" Then sPic = ssPic
        End If

        If tName <> "" Then
            spName = spName & "_" & tName
            If File.Exists(glUserPath & "pictures\players\" & sYear & "\" & spName & ".jpg") Then
                stPic = glUserPath & "pictures\players\" & sYear & "\" & spName & ".jpg"
            Else
                Dim ssPic As String = fGetPic(glUserPath & "pictures\players\" & sYear & "\", spName & "*.jpg")
                If ssPic <> "" Then stPic = ssPic
            End If

        End If

        If stPic <> "" Then
            spPic = stPic
        Else
            If sPic <> "" Then
                spPic = sPic
            Else
                If slePic <> "" Then
                    spPic = slePic
                End If
            End If
        End If
        Return spPic

    End Function
End Module
