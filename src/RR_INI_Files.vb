' Picks a random line from a bracketed section of a string list read from data\web\RR.xml, then
' fills its placeholders from a highlight record. fGetWeekly_INI finds the "[section]" header and
' gathers the lines up to the next header. It uses fRand(c) minus one as a zero-based index to
' choose one of those lines. The chosen line goes through fWeeklyReplace unless sStop is True, in
' which case it is returned raw.
Imports System.Collections.ObjectModel

Module RR_INI_Files

    Public Function fGetWeekly_INI(ByVal sSection As String, ByVal sHigh As c_HighlightsDB, Optional ByVal sStop As Boolean = False) As String
        Dim s As String
        Dim i As Integer
        Dim c As Integer
        Dim t As String
        Dim ti As New Collection(Of String)
        Dim ti1 As New Collection(Of String)

        ' Brackets are added so the name matches a header line exactly, e.g. "Hits" becomes
        ' "[Hits]".
        sSection = "[" & sSection & "]"
        DeSerializeXml(ti, glPath & "data\web\RR.xml")

        For i = 0 To ti.Count - 1
            If ti(i) = sSection Then
                ' Lines are gathered until the next line starting with "[". The Exit For after
                ' this loop stops the search at the first matching header, so any later duplicate
                ' header is ignored.
                For c = (i + 1) To (ti.Count - 1)
                    If Left(ti(c), 1) <> "[" Then
                        ti1.Add(ti(c))
                    Else
                        Exit For
                    End If
                Next
                Exit For
            End If
        Next

        c = ti1.Count
        ' A missing or empty section leaves the function value unassigned, so the caller gets
        ' Nothing.
        If c = 0 Then Exit Function
        i = fRand(c)
        t = ti1(i - 1)

        If sStop = True Then
            fGetWeekly_INI = t
        Else
            fGetWeekly_INI = fWeeklyReplace(t, sHigh)
        End If
    End Function

    Public Function fWeeklyReplace(ByVal sText As String, ByVal sHigh As c_HighlightsDB) As String
        Dim iPID As Integer
        Dim sName As String
        Dim sFName As String
        Dim sLName As String

        iPID = sHigh.UID
        ' If there is no player UID, the first pitcher is used. If both are 0, the result is
        ' Nothing, except for a triple play (type 31), which names no player.
        If iPID = 0 Then iPID = sHigh.Pitchers(1)
        If iPID = 0 And sHigh.type <> 31 Then Exit Function

        If sHigh.type <> 31 Then
            sLName = Trim(glUIDDB(iPID).sName)
            sFName = Trim(glUIDDB(iPID).cName)
            ' When the first name contains a period it is joined to the last name with no space;
            ' otherwise a single space separates them.
            If InStr(sFName, ".") > 0 Then
                sName = sFName & sLName
            Else
                sName = sFName & " " & sLName
            End If

            sText = Replace(sText, "*PLAYER FULL NAME*", sName)
            sText = Replace(sText, "*PLAYER LAST NAME*", sLName)
            sText = Replace(sText, "*PLAYER FIRST NAME*", sFName)
        End If

        ' The park is looked up only when the text contains the *PARK* placeholder.
        If InStr(sText, "*PARK*") > 0 Then sText = Replace(sText, "*PARK*", fGetScheduleParkN(sHigh.Game))
        sText = Replace(sText, "*PLAYER TEAM*", Trim(glTeamsDB(sHigh.Team).Name))
        ' The *HITS* placeholder is filled with sHigh.Stat, whatever the highlight type.
        sText = Replace(sText, "*HITS*", Format(sHigh.Stat, ""))

        fWeeklyReplace = sText
    End Function
End Module
