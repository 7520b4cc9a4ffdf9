''' <summary>
''' Rebuilds the current team's pinch-hitter and relief-role lists from glData.PList. Batter
''' candidates are loaded with SetManagerB and pitchers with SetManagerP. Before each role, the list
''' is re-sorted with SortManagerB or SortManagerP by a numeric key. The first five or fewer entries
''' whose profile rating for that role is positive are then written into the team's arrays at their
''' sorted position. Every role array is zeroed before it is refilled, so a slot stays 0 when the
''' player at that position lacks the role.
''' </summary>
Module Manager_TeamLists

    Public Sub ReDoTeamLists()
        Dim x, t, j As Integer
        ' A team index past the end of glTeamsDB leaves all lists untouched.
        If glData.Team > glTeamsDB.Count - 1 Then Exit Sub

        Try
            ' Probes Setup8; if reading index 1 throws, the three late-inning arrays are allocated
            ' with indices 0 to 5 so the clearing loop below can write to them. ReDim without
            ' Preserve starts each array empty.
            j = glTeamsDB(glData.Team).Setup8(1)
        Catch
            ReDim glTeamsDB(glData.Team).Setup8(5)
            ReDim glTeamsDB(glData.Team).Setup9(5)
            ReDim glTeamsDB(glData.Team).Setup10(5)
        End Try
        'RE_DO LINEUPS

        SetManagerB()
        t = 4
        ' t is the last list index read, capped at 4; with 3 candidates t is 2, and with none it
        ' is -1, so the loops below do nothing.
        If glData.PList.Count < 5 Then t = glData.PList.Count - 1
        SortManagerB(5)
        For x = 1 To 5
            glTeamsDB(glData.Team).PHL(x) = 0
            glTeamsDB(glData.Team).PHR(x) = 0
            glTeamsDB(glData.Team).PHL(x) = 0
            glTeamsDB(glData.Team).PHL(x) = 0
        Next
        For x = 0 To t
            If glBattersDB(glData.PList(x)).Profile.PH(0) > 0 Then
                ' Pinch-hitter arrays are filled from index 1, so sorted position 0 lands in slot
                ' 1.
                glTeamsDB(glData.Team).PHL(1 + x) = glData.PList(x)
            End If
        Next
        SortManagerB(6)

        For x = 0 To t
            If glBattersDB(glData.PList(x)).Profile.PH(1) > 0 Then
                glTeamsDB(glData.Team).PHR(1 + x) = glData.PList(x)
            End If
        Next

        'RE_DO PITCHERS
        SetManagerP()
        t = 4
        ' Recomputed after SetManagerP, since the pitcher candidate count can differ from the
        ' batter count.
        If glData.PList.Count < 5 Then t = glData.PList.Count - 1
        SortManagerP(5)
        ' Clears indices 0 to 5, one more than the fill loops reach, so each role array needs an
        ' upper bound of at least 5.
        For x = 0 To 5
            glTeamsDB(glData.Team).Rotation(x) = 0
            glTeamsDB(glData.Team).Closer(x) = 0
            glTeamsDB(glData.Team).MiddleR(x) = 0
            glTeamsDB(glData.Team).LongR(x) = 0
            glTeamsDB(glData.Team).Setup(x) = 0
            glTeamsDB(glData.Team).MopUp(x) = 0
            glTeamsDB(glData.Team).Setup8(x) = 0
            glTeamsDB(glData.Team).Setup9(x) = 0
            glTeamsDB(glData.Team).Setup10(x) = 0
            glTeamsDB(glData.Team).Loogy(x) = 0
        Next


        'Rotation
        For x = 0 To t
            ' Pitcher roles keep 0-based slots that match sorted position; a candidate without a
            ' positive rating leaves a 0 gap rather than shifting later players up.
            If glPitchersDB(glData.PList(x)).Profile.StarterP > 0 Then
                glTeamsDB(glData.Team).Rotation(x) = glData.PList(x)
            End If
        Next

        'Closer
        SortManagerP(14)
        For x = 0 To t
            If glPitchersDB(glData.PList(x)).Profile.Closer > 0 Then
                glTeamsDB(glData.Team).Closer(x) = glData.PList(x)
            End If
        Next

        'LongRelief
        SortManagerP(11)
        For x = 0 To t
            If glPitchersDB(glData.PList(x)).Profile.LongRelief > 0 Then
                glTeamsDB(glData.Team).LongR(x) = glData.PList(x)
            End If
        Next

        'MiddleRelief
        SortManagerP(12)
        For x = 0 To t
            If glPitchersDB(glData.PList(x)).Profile.MiddleRelief > 0 Then
                glTeamsDB(glData.Team).MiddleR(x) = glData.PList(x)
            End If
        Next

        'SetupRelief
        SortManagerP(13)
        For x = 0 To t
            If glPitchersDB(glData.PList(x)).Profile.Setup > 0 Then
                glTeamsDB(glData.Team).Setup(x) = glData.PList(x)
            End If
        Next

        'Loogy
        SortManagerP(15)
        For x = 0 To t
            If glPitchersDB(glData.PList(x)).Profile.Loogy > 0 Then
                glTeamsDB(glData.Team).Loogy(x) = glData.PList(x)
            End If
        Next

        'MopUp
        SortManagerP(16)
        For x = 0 To t
            If glPitchersDB(glData.PList(x)).Profile.MopUp > 0 Then
                glTeamsDB(glData.Team).MopUp(x) = glData.PList(x)
            End If
        Next

        'Setup8
        SortManagerP(18)
        ' Setup8 through Setup10 follow the same pattern with their own sort keys 18, 19 and 20.
        For x = 0 To t
            If glPitchersDB(glData.PList(x)).Profile.Setup8 > 0 Then
                glTeamsDB(glData.Team).Setup8(x) = glData.PList(x)
            End If
        Next
        'Setup9
        SortManagerP(19)
        For x = 0 To t
            If glPitchersDB(glData.PList(x)).Profile.Setup9 > 0 Then
                glTeamsDB(glData.Team).Setup9(x) = glData.PList(x)
            End If
        Next
        'Setup10
        SortManagerP(20)
        For x = 0 To t
            If glPitchersDB(glData.PList(x)).Profile.Setup10 > 0 Then
                glTeamsDB(glData.Team).Setup10(x) = glData.PList(x)
            End If
        Next
    End Sub


End Module
