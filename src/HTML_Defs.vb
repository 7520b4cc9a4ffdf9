' Sets up the per-year HTML output folders, manages the shared page writer, and builds file names,
' links and short labels from glUIDDB. WebOpen and WebClose pair up around the globals glWebFS and
' glWebSR. WebOpen creates or truncates the file, page code writes through glWebSR, and WebClose
' appends the closing tags, closes the writer and then the stream, and clears both globals so a
' new WebOpen is needed before the next page.
Imports System.IO

Module HTML_Defs
    Public Sub CheckHTML()
        ' Builds HTML\<year> with boxscores, players, teams, reports and statistics folders, each
        ' with an assets subfolder (reports has a nested one), listing parents before children.
        CreateDir(glUserPath & "HTML")
        CreateDir(glUserPath & "HTML\" & glYear)
        CreateDir(glUserPath & "HTML\" & glYear & "\boxscores")
        CreateDir(glUserPath & "HTML\" & glYear & "\assets")
        CreateDir(glUserPath & "HTML\" & glYear & "\boxscores\assets")
        CreateDir(glUserPath & "HTML\" & glYear & "\players")
        CreateDir(glUserPath & "HTML\" & glYear & "\players\assets")
        CreateDir(glUserPath & "HTML\" & glYear & "\teams")
        CreateDir(glUserPath & "HTML\" & glYear & "\teams\assets")
        CreateDir(glUserPath & "HTML\" & glYear & "\reports")
        CreateDir(glUserPath & "HTML\" & glYear & "\reports\assets")
        CreateDir(glUserPath & "HTML\" & glYear & "\reports\assets\assets")
        CreateDir(glUserPath & "HTML\" & glYear & "\statistics")
        CreateDir(glUserPath & "HTML\" & glYear & "\statistics\assets")
    End Sub


    Public Sub WebOpen(File As String)
        glWebFS = New FileStream(File, FileMode.Create, FileAccess.Write)
        glWebSR = New StreamWriter(glWebFS)
    End Sub

    Public Sub WebClose()

        glWebSR.Write("</div>")

        glWebSR.Write("&nbsp;")

        glWebSR.Write("</body>")
        glWebSR.Write("</html>")
        'Close the StreamWriter object.
        glWebSR.Close()
        'Close the file.
        glWebFS.Close()

        glWebSR = Nothing
        glWebFS = Nothing
    End Sub
    ''' <summary>
    ''' Deletes any old file, then tries up to 100 times, with no pause, to open Name for writing.
    ''' On success FS holds the new stream; if every try throws, FS keeps whatever the caller passed
    ''' in.
    ''' </summary>
    Public Sub OpenWebFile(ByRef FS As FileStream, Name As String)

        KillFile(Name)

        Dim tries As Integer = 0
        Dim errors As Boolean = False
        Dim success As Boolean = False

        Do
            errors = False

            Try
                FS = New FileStream(Name, FileMode.OpenOrCreate, FileAccess.Write)

            Catch ex As Exception
                tries = tries + 1
                errors = True
            Finally
                If errors = False Then success = True
            End Try

        Loop Until success = True Or tries = 100
    End Sub
    Public Function fFoundHTMLBoxScore(Optional sGA As Integer = 0) As Boolean

        Return File.Exists(glUserPath & "HTML\" & glYear & "\boxscores\" & Web_Boxscore.fGetHTMLBoxScoreName(sGA) & ".html")
    End Function

    Public Function fGetPlayerLink(sUID As Integer, sWhich As Integer, Optional sNoDot As Boolean = False) As String

        ' Type 3 is mapped to 1, so it gets the batting page; any value other than 1 gets the
        ' pitching page.
        If sWhich = 3 Then sWhich = 1

        Dim link As String
        Dim pName As String

        ' Example: sName "Van Dyke" and cName "T.J." become <year>_van_dyke_tj, lowercased, with
        ' spaces turned into underscores and dots removed.
        pName = Format$(glUIDDB(sUID).Year, "") & "_"
        pName &= Trim$(glUIDDB(sUID).sName) & "_" & Trim$(glUIDDB(sUID).cName)
        pName = LCase$(pName)
        pName = Replace(pName, " ", "_", 1, -1, CompareMethod.Binary)
        pName = Replace(pName, ".", "", 1, -1, CompareMethod.Binary)

        If sWhich = 1 Then
            pName &= "_b.html"
        Else
            pName &= "_p.html"
        End If

        ' When no page exists, link is never assigned and Nothing is returned. sNoDot gives a path
        ' from the year folder rather than from a sibling subfolder.
        If File.Exists(glUserPath & "HTML\" & Trim$(glYear) & "\players\" & pName) Then
            If sNoDot Then
                link = "players/" & pName
            Else
                link = "../players/" & pName
            End If
        End If

        Return link
    End Function
    Public Function fGetPN(sUID As Single) As String

        Dim playerName As String

        playerName = Trim$(Left$(glUIDDB(CInt(sUID)).cName, 1)) & "."
        playerName &= Trim$(glUIDDB(CInt(sUID)).sName)

        Return playerName

    End Function

    Public Function fGetTeamString(sUID As Single, Type As Integer) As String

        Dim playerName As String

        Dim ii As Integer

        Dim iTeam As Integer

        ' Walks up to six team slots and stops at the first zero, joining names with backslashes:
        ' slots 4, 9, 0 give name(4)\name(9). A Type other than 1 to 3 leaves iTeam at 0, so
        ' Nothing is returned.
        For ii = 0 To 5 Step 1

            Select Case Type
                Case 1
                    iTeam = glUIDDB(CInt(sUID)).TeamBT(ii)
                Case 2
                    iTeam = glUIDDB(CInt(sUID)).TeamPT(ii)
                Case 3
                    iTeam = glUIDDB(CInt(sUID)).TeamFT(ii, 0)
            End Select

            If iTeam = 0 Then Exit For

            If ii > 0 Then playerName &= "\"

            playerName &= fGetSNameT(iTeam, False)

        Next ii


        Return playerName

    End Function
End Module
