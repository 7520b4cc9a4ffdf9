''' <summary>
''' Rescales fielding error ratings when batters from more than one error band are in the season.
''' Each run first restores every FError from its saved FError_Base and records which of bands 1 to
''' 3 appear. It then picks a glErrorAdjust column for non-RAFT batters according to that mix.
''' Finally it copies each pitcher's error rating from a linked batter record.
''' </summary>
Module Create_CrossEra

    Sub CrossEra()
        Dim msg As String
        Dim i, ii, j As Integer
        Dim lError As Integer
        Dim First, Second, SeasonBase As Integer

        ' Three flags, one per error band: position n becomes 1 when any batter has ErrorBand n,
        ' so bands 1 and 3 give 101.
        msg = "000"

        For i = 1 To glBattersDB.Count - 1
            For j = 1 To 9
                ' A zero base means no earlier run saved one, so the current rating is stored;
                ' otherwise the rating is restored from it, so repeated runs never compound
                ' adjustments. Only positions 1 to 9 are handled.
                If glBattersDB(i).Fielding(j).FError_Base = 0 Then
                    glBattersDB(i).Fielding(j).FError_Base = glBattersDB(i).Fielding(j).FError
                Else
                    glBattersDB(i).Fielding(j).FError = glBattersDB(i).Fielding(j).FError_Base
                End If
            Next j
            Mid(msg, glBattersDB(i).ErrorBand, 1) = "1"
        Next i

        For i = 1 To glPitchersDB.Count - 1
            ' Pitchers get the same save-or-restore step on their single fielding record.
            If glPitchersDB(i).Fielding.FError_Base = 0 Then glPitchersDB(i).Fielding.FError_Base = glPitchersDB(i).Fielding.FError Else glPitchersDB(i).Fielding.FError = glPitchersDB(i).Fielding.FError_Base
        Next i


        Select Case msg
            ' With at most one band present, the restored ratings stand and the pitcher step at
            ' the end is skipped.
            Case "000", "100", "010", "001"
                'no defensive change
                Exit Sub

            Case "110", "011"
                'ALL BATTERS
                For i = 1 To glBattersDB.Count - 1
                    ' RAFT batters keep their restored ratings in every case.
                    If glBattersDB(i).SeasonCode <> "RAFT" Then
                        'MIDDLE BASE
                        For ii = 1 To 9
                            If (glBattersDB(i).Fielding(ii).Def > 0) Then
                                lError = glBattersDB(i).Fielding(ii).FError_Base
                                ' The base rating is read as tens and units digits. Example: 23
                                ' gives First 2 and Second 3, so SeasonBase = 3 + 1*6 = 9, row 9
                                ' of glErrorAdjust; a base of 5 gives 5 - 6 = -1, clamped to row
                                ' 1.
                                First = Int(lError / 10)
                                Second = lError - First * 10

                                SeasonBase = Second + (First - 1) * 6

                                If SeasonBase < 1 Then SeasonBase = 1
                                glBattersDB(i).Fielding(ii).FError = glErrorAdjust(SeasonBase, 2)
                            End If
                        Next ii
                    End If
                Next i

            ' Bands 1 and 3 without band 2 use column 3 instead of column 2.
            Case "101"
                'ALL BATTERS
                For i = 1 To glBattersDB.Count - 1
                    If glBattersDB(i).SeasonCode <> "RAFT" Then
                        'MIDDLE BASE
                        For ii = 1 To 9
                            If (glBattersDB(i).Fielding(ii).Def > 0) Then
                                lError = glBattersDB(i).Fielding(ii).FError_Base
                                First = Int(lError / 10)
                                Second = lError - First * 10

                                SeasonBase = Second + (First - 1) * 6

                                If SeasonBase < 1 Then SeasonBase = 1
                                glBattersDB(i).Fielding(ii).FError = glErrorAdjust(SeasonBase, 3)
                            End If
                        Next ii
                    End If
                Next i

            Case "111"
                'ALL BATTERS
                For i = 1 To glBattersDB.Count - 1
                    For ii = 1 To 9
                        If (glBattersDB(i).Fielding(ii).Def > 0) Then
                            If glBattersDB(i).SeasonCode <> "RAFT" Then
                                'MIDDLE BASE
                                lError = glBattersDB(i).Fielding(ii).FError_Base
                                First = Int(lError / 10)
                                Second = lError - First * 10

                                SeasonBase = Second + (First - 1) * 6

                                If SeasonBase < 1 Then SeasonBase = 1
                                ' With all three bands present, the column depends on the batter's
                                ' own band: band 2 uses column 2, bands 1 and 3 use column 3, and
                                ' any other value leaves the restored rating.
                                Select Case glBattersDB(i).ErrorBand
                                    Case 1
                                        glBattersDB(i).Fielding(ii).FError = glErrorAdjust(SeasonBase, 3)
                                    Case 2
                                        glBattersDB(i).Fielding(ii).FError = glErrorAdjust(SeasonBase, 2)
                                    Case 3
                                        glBattersDB(i).Fielding(ii).FError = glErrorAdjust(SeasonBase, 3)
                                End Select
                            End If
                        End If
                    Next ii
                Next i

        End Select

        'Pitcher Errors.. TEAM PLAYER ERROR IS BY 1ST BASEMAN
        For a = 1 To glPitchersDB.Count - 1
            ' Only pitchers with a linked batter record (pid above 0) are changed; the rest keep
            ' their restored rating.
            Dim pid As Integer = GetPitcherBatID(a, glPitchersDB(a).Team)
            If pid > 0 Then glPitchersDB(a).Fielding.FError = glBattersDB(pid).Fielding(1).FError
        Next a

    End Sub

End Module
