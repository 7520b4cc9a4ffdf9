' Builds the list of usable seasons and the franchise lookup arrays from files under glUserPath,
' gated by registration codes. GetSeasons reads the first line of data\registration.txt and splits
' it into six-character blocks. Each block goes to fRegOK, which uses fgetID to build four
' characters from glData.MID and returns a season token when they match; matching tokens are
' gathered in glData.SeasonString as "*token*". GetSeasons then calls fRegisteredSeasonV3 for each
' folder under Seasons\, which checks that season's codes against SeasonString, so SeasonString
' and glData.Registered must be set before that call. Accepted seasons fill glSeasons and
' glSeasonStatus and feed the sorted franchise arrays, while GetEncyclopedias separately lists
' encyclopedia folders.
Imports System.IO
Imports System.Collections.ObjectModel

Module m_Register_LoadSeasons
    ''' <summary>
    ''' Rebuilds every season global from scratch. If anything throws, the Catch shows only sCheck,
    ''' and the globals are left as filled up to that point.
    ''' </summary>
    Public Sub GetSeasons(Optional sCheckReg As Boolean = False)
        ' Holds a label naming the step in progress, such as "Registering 1985", so the error box
        ' can point at the season that failed.
        Dim sCheck As String = ""

        Try

            ' Clearing before any file access means a failed run leaves empty or partial lists
            ' rather than stale ones from an earlier call.
            glSeasons.Clear()
            glSeasonStatus.Clear()
            glData.SeasonString = ""
            glData.EncReg = False
            Call OutPutDortatec("KillFile")
            ' fRegisteredSeasonV3 opens this log in Append mode. Unless Dortatec is set, it is
            ' deleted here so it only holds the lines from this run.
            If glData.Dortatec = False Then
                KillFile(glUserPath & "data\Registration_Status_V4.txt")
            End If
            Dim sResString As String = ""
            ' Only the first line is used. A missing file leaves sResString empty, so no tokens
            ' are decoded and the code below falls into evaluation mode.
            If File.Exists(glUserPath & "data\registration.txt") Then
                Dim itreamWrite As New FileStream(glUserPath & "data\registration.txt", FileMode.Open, FileAccess.Read)
                Dim oFileWrite As New StreamReader(itreamWrite)
                sResString = oFileWrite.ReadLine
                oFileWrite.Close()
                itreamWrite.Close()
            End If
            OutputTalterio("ResString=" & sResString)
            ' Drops the first four characters, so a 16-character line leaves 12, which is two
            ' blocks. The guard is needed because Right with a negative length throws on an empty
            ' string.
            If sResString <> "" Then sResString = Right(sResString, Len(sResString) - 4)
            Debug.Print(sResString)
            '============================================================================================================================================
            For i = 1 To Len(sResString) / 6
                ' Block i starts at character 1 + (i - 1) * 6, so i = 2 reads characters 7 to 12.
                ' A block that fails in fRegOK returns Nothing, which appends "**" and matches no
                ' real token.
                Dim sResCheck As String = fRegOK(Mid(sResString, 1 + (i - 1) * 6, 6))
                If Not sResString = "" Then
                    glData.SeasonString &= "*" & sResCheck & "*"
                End If

            Next
            ' bMarlins is set only for the two listed machine IDs. It lets folder "1977" through
            ' in the loop below without passing the registration check.
            Dim bMarlins As Boolean = False
            If glData.MID = "BC19BCEC-E9B7-400A-8F9E-DA5021E48FDARZSUUVVWSZ05090720D5QQ7" Then bMarlins = True
            If glData.MID = "BF509238-64E2-4DFA-ACF8-76DB39D84176UWTXYQRXW35003A231238E1QQ7" Then bMarlins = True
            ' A decoded V4Program token is required. Without it Registered is False and
            ' SeasonString becomes "*2014*", so fRegisteredSeasonV3 considers only the 2014 folder
            ' and accepts it only if all its codes are 2014.
            glData.Registered = True
            glData.EncReg = False
            If InStr(glData.SeasonString, "V4Program") = 0 Then
                glData.Registered = False
                glData.SeasonString = "*2014*"
            Else
                ' EncReg is set only when a block decoded to the Encyclopedia token.
                glData.EncReg = InStr(glData.SeasonString, "Encyclopedia") > 0
            End If

            '===Now check seasons

            Dim olddirectoryinfo As New DirectoryInfo(glUserPath & "Seasons\")
            ' GetDirectories throws if Seasons\ is missing. The Catch then shows sCheck while it
            ' is still empty.
            Dim oldsubdirectoryinfolist() As IO.DirectoryInfo = olddirectoryinfo.GetDirectories
            Call OutPutDortatec("GetDirectories")

            For Each oldsubdirectoryinfo In oldsubdirectoryinfolist
                sCheck = "Registering " & oldsubdirectoryinfo.Name
                ' And binds tighter than Or, so this reads "registered, or (1977 and bMarlins)".
                ' Or does not short-circuit, so fRegisteredSeasonV3 runs, and logs a line, for
                ' every folder.
                If fRegisteredSeasonV3(oldsubdirectoryinfo.Name) = True Or oldsubdirectoryinfo.Name = "1977" And bMarlins = True Then
                    ' glSeasons and glSeasonStatus are appended together, so index i in one always
                    ' describes the same season as index i in the other.
                    glSeasons.Add(oldsubdirectoryinfo.Name)
                    Dim sPath As String = glUserPath & "seasons\" & Trim(oldsubdirectoryinfo.Name) & "\"
                    ' The Playoff, Exhibition and Finished values tested below come from these two
                    ' loads of the season's own files.
                    LSBinary(glMiscDB, sPath & "Misc.re4", True)
                    LSxml(glSeasonOptions, sPath & "SeasonOptions.xml", True)
                    ' Finished = 2 marks a completed season, so the schedule is read only when
                    ' that is not already recorded.
                    If glSeasonOptions.Finished <> 2 Then
                        LSBinary(glScheduleDB, sPath & "Schedule.re4", True)
                        glSeasonOptions.Finished = 2
                        ' Entries start at index 1, as in every collection loop here. Any game
                        ' that is neither cancelled nor archived drops Finished to 1. An empty
                        ' schedule leaves Finished at 2.
                        For i = 1 To glScheduleDB.Count - 1
                            With glScheduleDB(i)
                                If .Cancelled = False Then
                                    If .Archived = False Then
                                        glSeasonOptions.Finished = 1
                                        Exit For
                                    End If
                                End If
                            End With
                        Next
                    End If
                    ' Status is True only for a finished regular season, meaning neither a playoff
                    ' nor an exhibition.
                    If glMiscDB.Playoff Or glSeasonOptions.Exhibition Or glSeasonOptions.Finished <> 2 Then
                        glSeasonStatus.Add(False)
                    Else
                        glSeasonStatus.Add(True)
                    End If
                End If

            Next
            ' The franchise arrays are 1-based: element 0 stays unused, and each count holds the
            ' index of the last filled slot.
            ReDim glFranchise(0)
            Dim intFranchiseCount As Integer = 0
            ReDim glFranchiseY(0)
            Dim intFranchiseCountY As Integer = 0
            ReDim glFranchiseL(0)
            Dim intFranchiseCountL As Integer = 0
            For i = 0 To glSeasons.Count - 1
                sCheck = "FranchiseL " & glSeasons(i)
                Dim colTeams As New Collection(Of c_ConfDB)
                ' Names are made unique across all accepted seasons by a linear scan of what is
                ' already stored. A name in several seasons' Conf.re4 appears once.
                LSBinary(colTeams, glUserPath & "Seasons\" & glSeasons(i) & "\Conf.re4", True)

                For j = 1 To colTeams.Count - 1
                    Dim bFlag As Boolean = True
                    For k = 1 To intFranchiseCountL
                        If glFranchiseL(k) = colTeams(j).Name Then bFlag = False
                    Next
                    If bFlag = True Then
                        intFranchiseCountL += 1
                        ReDim Preserve glFranchiseL(intFranchiseCountL)
                        glFranchiseL(intFranchiseCountL) = colTeams(j).Name
                    End If
                Next

            Next
            ' Bubble sort: passes repeat until a pass makes no swap, leaving glFranchiseL(1 to
            ' count) in ascending string order.
            Dim bCheckSort As Boolean = False
            Do
                bCheckSort = True
                For i = 1 To intFranchiseCountL - 1
                    If glFranchiseL(i) > glFranchiseL(i + 1) Then
                        Dim sText As String = glFranchiseL(i)
                        glFranchiseL(i) = glFranchiseL(i + 1)
                        glFranchiseL(i + 1) = sText
                        bCheckSort = False
                    End If
                Next
            Loop Until bCheckSort = True

            ' Teams.re4 feeds two lists at once: unique team names into glFranchise and unique
            ' years into glFranchiseY.
            For i = 0 To glSeasons.Count - 1
                sCheck = "FranchiseY " & glSeasons(i)
                Dim colTeams As New Collection(Of c_TeamsDB)
                LSBinary(colTeams, glUserPath & "Seasons\" & glSeasons(i) & "\Teams.re4", True)

                For j = 1 To colTeams.Count - 1
                    Dim bFlag As Boolean = True
                    For k = 1 To intFranchiseCount
                        If glFranchise(k) = colTeams(j).Name Then bFlag = False
                    Next
                    Dim bFlagY As Boolean = True
                    For k = 1 To intFranchiseCountY
                        If glFranchiseY(k) = colTeams(j).Year Then bFlagY = False
                    Next

                    If bFlag = True Then
                        intFranchiseCount += 1
                        ReDim Preserve glFranchise(intFranchiseCount)
                        glFranchise(intFranchiseCount) = colTeams(j).Name
                    End If
                    ' A team with Year 0 or below still adds its name, but its year is left out of
                    ' glFranchiseY.
                    If bFlagY = True And colTeams(j).Year > 0 Then
                        intFranchiseCountY += 1
                        ReDim Preserve glFranchiseY(intFranchiseCountY)
                        glFranchiseY(intFranchiseCountY) = colTeams(j).Year
                    End If
                Next

            Next
            ' Both arrays are sorted with the same bubble sort used for glFranchiseL, over indexes
            ' 1 to their counts.
            Do
                bCheckSort = True
                For i = 1 To intFranchiseCount - 1
                    If glFranchise(i) > glFranchise(i + 1) Then
                        Dim sText As String = glFranchise(i)
                        glFranchise(i) = glFranchise(i + 1)
                        glFranchise(i + 1) = sText
                        bCheckSort = False
                    End If
                Next
            Loop Until bCheckSort = True
            Do
                bCheckSort = True
                For i = 1 To intFranchiseCountY - 1
                    If glFranchiseY(i) > glFranchiseY(i + 1) Then
                        Dim sText As Integer = glFranchiseY(i)
                        glFranchiseY(i) = glFranchiseY(i + 1)
                        glFranchiseY(i + 1) = sText
                        bCheckSort = False
                    End If
                Next
            Loop Until bCheckSort = True

        Catch
            ' Only the step label is shown, for example "FranchiseY 1985", not the exception
            ' itself.
            MsgBox(sCheck)
        End Try

    End Sub


    ''' <summary>
    ''' A folder under encyclopedia\ counts only if it holds UID.re4. A missing encyclopedia\ folder
    ''' makes GetDirectories throw, with no Catch here.
    ''' </summary>
    Public Sub GetEncyclopedias()
        glEncList.Clear()
        Dim olddirectoryinfo As New DirectoryInfo(glUserPath & "encyclopedia\")
        Dim oldsubdirectoryinfolist() As IO.DirectoryInfo = olddirectoryinfo.GetDirectories
        For Each oldsubdirectoryinfo In oldsubdirectoryinfolist
            If File.Exists(glUserPath & "encyclopedia\" & oldsubdirectoryinfo.Name & "\UID.re4") Then
                glEncList.Add(oldsubdirectoryinfo.Name)
            End If
        Next
    End Sub
    ''' <summary>
    ''' Decides whether one season folder may be used, and appends exactly one status line to the
    ''' log on each return path before closing it.
    ''' </summary>
    Public Function fRegisteredSeasonV3(sSeason As String) As Boolean
        Call OutPutDortatec("Registration_Status_V4 - " & sSeason)
        Dim oFile As New FileStream(glUserPath & "data\Registration_Status_V4.txt", FileMode.Append, FileAccess.Write)
        Dim oFileWrite As New StreamWriter(oFile)
        OutputTalterio("Registration Started for " & sSeason)
        ' In evaluation mode only folder "2014" goes on to the checks; the empty Then branch
        ' simply falls through.
        If glData.Registered = False Then
            If sSeason = "2014" Then
            Else
                oFileWrite.WriteLine(sSeason & " - Evaluation Mode.")
                oFileWrite.Close()
                oFile.Close()
                oFile = Nothing
                oFileWrite = Nothing
                Return False
            End If
        End If
        ' A folder without misc.re4 is not a season at all and is rejected before any code check.
        If Not File.Exists(glUserPath & "Seasons\" & sSeason & "\misc.re4") Then
            OutputTalterio("misc.re4 not found")
            oFileWrite.WriteLine(sSeason & " - Not a Valid Season.")
            oFileWrite.Close()
            oFile.Close()
            oFile = Nothing
            oFileWrite = Nothing
            Return False
        Else
            OutputTalterio("misc.re4 OK")
        End If
        Dim bVal As Boolean
        Dim bNoCheck As Boolean
        ' replay.re4 caches the codes this season needs, joined by "*" on its first line. If the
        ' file is missing or that line is empty, the codes are rebuilt from Batters.re4 below.
        If Not File.Exists(glUserPath & "Seasons\" & sSeason & "\replay.re4") Then
            bNoCheck = True
            OutputTalterio("replay.re4 not found")
        Else
            OutputTalterio("replay.re4 found")
            Dim itreamWrite As New FileStream(glUserPath & "Seasons\" & sSeason & "\replay.re4", FileMode.Open, FileAccess.Read)
            Dim oFileWrite2 As New StreamReader(itreamWrite)
            Dim sCheck As String = oFileWrite2.ReadLine
            oFileWrite2.Close()
            itreamWrite.Close()
            itreamWrite = Nothing
            oFileWrite2 = Nothing
            OutputTalterio("sCheck=" & sCheck)
            ' ReadLine returns Nothing for an empty file, and VB string comparison treats Nothing
            ' as equal to "", so an empty file also takes the rebuild path.
            If sCheck = "" Then
                bNoCheck = True
                OutputTalterio("NoCheck")
            Else
                bVal = True
                Dim sCheckSplit() As String = Split(sCheck, "*")
                If UBound(sCheckSplit) = -1 Then
                    bVal = False
                    OutputTalterio("NoCheckSplit")
                Else

                    ' Every piece must appear whole in SeasonString. A cached line of "1985*MM2"
                    ' needs both "*1985*" and "*MM2*"; the first missing piece rejects the season.
                    For intText As Integer = 0 To UBound(sCheckSplit)
                        sCheck = Trim(sCheckSplit(intText))
                        If InStr(glData.SeasonString, "*" & sCheck & "*") = 0 Then
                            OutputTalterio("sCheck not in season string " & glData.SeasonString)
                            bVal = False
                            Exit For
                        End If
                    Next
                End If
            End If
        End If

        ' Rebuild path: starts from True and collects each distinct code used by the batters. It
        ' fails on the first code that is absent from SeasonString.
        If bNoCheck = True Then
            Dim colBats As New Collection(Of c_BattersDB)
            LSBinary(colBats, glUserPath & "Seasons\" & sSeason & "\Batters.re4", True)
            bVal = True
            'now get all unique seasons codes in batters.re4
            Dim sBatCheck(0) As String
            For i = 1 To colBats.Count - 1
                Dim sText As String = Trim(colBats(i).SeasonCode)
                ' A SeasonCode starting with character 0 counts as blank, so the batter's Year is
                ' used instead.
                If Asc(sText) = 0 Then sText = Format(colBats(i).Year)
                Debug.Print(Len(sText))
                ' Codes are normalized to match fRegOK's tokens: any 20-character code maps to
                ' "100W", and "1923" maps to "1923NNL".
                If Len(sText) = 20 Then sText = "100W"
                If sText = "1923" Then sText = "1923NNL"
                If InStr(glData.SeasonString, "*" & sText & "*") = 0 Then
                    OutputTalterio("Check " & sText & " not in season string " & glData.SeasonString)
                    bVal = False
                    ' Leaving the loop here still writes replay.re4 below, holding the codes
                    ' gathered before the failing batter.
                    Exit For
                End If
                ' An empty slot 0 means no code is stored yet. After that, each new distinct code
                ' is appended with ReDim Preserve.
                If sBatCheck(0) = "" Then
                    sBatCheck(0) = sText
                    OutputTalterio("BatCheck(0)=" & sText)
                Else
                    Dim bFound As Boolean = False
                    For intText = 0 To UBound(sBatCheck)
                        If sBatCheck(intText) = sText Then
                            bFound = True
                            Exit For
                        End If
                    Next
                    If bFound = False Then
                        ReDim Preserve sBatCheck(UBound(sBatCheck) + 1)
                        sBatCheck(UBound(sBatCheck)) = sText
                    End If
                End If


            Next
            ' Joins the distinct codes with "*", so {"1985","MM2"} becomes "1985*MM2", the same
            ' format read back at the start of this function.
            Dim sCheck As String = sBatCheck(0)
            For i = 1 To UBound(sBatCheck)
                sCheck &= "*" & sBatCheck(i)
            Next
            OutputTalterio("Check to replay.re4")
            ' OpenOrCreate does not truncate, so bytes from a longer older file can remain after
            ' the new line. Only the first line is ever read back.
            Dim ofilestream As New System.IO.FileStream(glUserPath & "Seasons\" & sSeason & "\replay.re4", System.IO.FileMode.OpenOrCreate, System.IO.FileAccess.Write)
            Dim oStreamWriter As New System.IO.StreamWriter(ofilestream)
            oStreamWriter.WriteLine(sCheck)
            oStreamWriter.Close()
            ofilestream.Close()
            oStreamWriter = Nothing
            ofilestream = Nothing
        End If

        ' For this one machine ID, the result is forced to True whatever the checks above found.
        If glData.MID = "7369E086-05CD-4152-B8F6-E8B579CCF543RUYRVSVYZW071410321F0B0366D73QQ7" Then bVal = True
        If bVal = False Then
            OutputTalterio("Failed")
            oFileWrite.WriteLine(sSeason & " - Registration Not Successful.")
            oFileWrite.Close()
            oFile.Close()
            oFile = Nothing
            oFileWrite = Nothing
            Return False
        End If
        oFileWrite.WriteLine(sSeason & " - Registration OK.")
        oFileWrite.Close()
        oFile.Close()
        oFile = Nothing
        oFileWrite = Nothing

        Return True

    End Function

    ''' <summary>
    ''' Takes one six-character block. The first two characters pick a season token and an
    ''' eight-digit position list. The token is returned only if fgetID's four characters equal the
    ''' block's last four.
    ''' </summary>
    Public Function fRegOK(sReg As String) As String
        Dim sYear As String = Left(sReg, 2)
        Dim sCheck As String
        Dim sReturn As String
        ' The prefix is matched as an exact two-character string. An unknown prefix matches no
        ' Case, sCheck stays Nothing, and the function returns Nothing.
        Select Case sYear
            Case "AL"
                sCheck = fgetID("09140531")
                sReturn = "1983"
            Case "AK"
                sCheck = fgetID("30310312")
                sReturn = "1946"
            Case "AJ"
                sCheck = fgetID("11192514")
                sReturn = "2025"
            Case "AI"
                sCheck = fgetID("03262104")
                sReturn = "1990"
            Case "AH"
                sCheck = fgetID("08172934")
                sReturn = "1924"
            Case "AG"
                sCheck = fgetID("09390820")
                sReturn = "2024"
            Case "AF"
                sCheck = fgetID("20171234")
                sReturn = "1981"
            Case "AE"
                sCheck = fgetID("06222505")
                sReturn = "1935"
            Case "AD"
                sCheck = fgetID("10071519")
                sReturn = "1947"
            Case "AC"
                sCheck = fgetID("21382030")
                sReturn = "MM7"
            Case "10"
                sCheck = fgetID("28053525")
                sReturn = "1998F"
            Case "AB"
                sCheck = fgetID("10172816")
                sReturn = "2023"
            Case "37"
                sCheck = fgetID("35391021")
                sReturn = "1986"

            Case "97"
                sCheck = fgetID("38191603")
                sReturn = "1938"
            Case "96"
                sCheck = fgetID("34010339")
                sReturn = "1949"
            Case "95"
                sCheck = fgetID("20131413")
                sReturn = "2022"
            Case "AA"
                sCheck = fgetID("38183908")
                sReturn = "RAFT"
            Case "98"
                sCheck = fgetID("11223344")
                sReturn = "Encyclopedia"


            Case "94"
                sCheck = fgetID("15200125")
                sReturn = "1982"
            Case "93"
                sCheck = fgetID("28120920")
                sReturn = "1953"
            Case "92"
                sCheck = fgetID("28242436")
                sReturn = "1952"
            Case "91"
                sCheck = fgetID("03240425")
                sReturn = "2021"
            Case "90"
                sCheck = fgetID("33291333")
                sReturn = "2020"

            Case "89"
                sCheck = fgetID("16331702")
                sReturn = "MM6"
            Case "88"
                sCheck = fgetID("15133633")
                sReturn = "1991"
            Case "87"
                sCheck = fgetID("07342116")
                sReturn = "1951"
            Case "86"
                sCheck = fgetID("39293202")
                sReturn = "1977"
            Case "85"
                sCheck = fgetID("15083440")
                sReturn = "1990DD"

            Case "84"
                sCheck = fgetID("15092528")
                sReturn = "2019"
            Case "83"
                sCheck = fgetID("16343721")
                sReturn = "1974"
            Case "82"
                sCheck = fgetID("37083325")
                sReturn = "1944"
            Case "81"
                sCheck = fgetID("24350332")
                sReturn = "100W"
            Case "80"
                sCheck = fgetID("14202226")
                sReturn = "1934"

            Case "79"
                sCheck = fgetID("30120814")
                sReturn = "1954"
            Case "78"
                sCheck = fgetID("30201212")
                sReturn = "MM5"
            Case "77"
                sCheck = fgetID("17183921")
                sReturn = "2018"
            Case "76"
                sCheck = fgetID("36310534")
                sReturn = "1980"
            Case "75"
                sCheck = fgetID("11361110")
                sReturn = "1960DD"

            Case "74"
                sCheck = fgetID("27033811")
                sReturn = "1958"
            Case "73"
                sCheck = fgetID("21401138")
                sReturn = "1973"
            Case "72"
                sCheck = fgetID("37083313")
                sReturn = "1928"
            Case "71"
                sCheck = fgetID("08172124")
                sReturn = "2000"
            Case "70"
                sCheck = fgetID("31100310")
                sReturn = "2017"

            Case "69"
                sCheck = fgetID("03023826")
                sReturn = "1963"
            Case "68"
                sCheck = fgetID("36021423")
                sReturn = "1970DD"
            Case "67"
                sCheck = fgetID("34012610")
                sReturn = "1930"
            Case "66"
                sCheck = fgetID("38112806")
                sReturn = "MM4"
            Case "65"
                ' This case alone also logs the machine ID, the derived check and the block
                ' through OutputTalterio before setting the token.
                Call OutputTalterio("Mid=" & glData.MID)
                Call OutputTalterio("Check ID=12372936")
                sCheck = fgetID("12372936")
                Call OutputTalterio("sCheck=" & sCheck)
                Call OutputTalterio("sReg=" & sReg)

                sReturn = "1970"

            Case "64"
                sCheck = fgetID("25272832")
                sReturn = "1950"
            Case "63"
                sCheck = fgetID("23391238")
                sReturn = "2016"
            Case "62"
                sCheck = fgetID("09202819")
                sReturn = "1979"
            Case "61"
                sCheck = fgetID("33221923")
                sReturn = "1999"
            Case "59"
                sCheck = fgetID("25230131")
                sReturn = "1959"

            Case "60"
                sCheck = fgetID("12023225")
                sReturn = "MM3"
            Case "58"
                sCheck = fgetID("16362630")
                sReturn = "1948"
            Case "57"
                sCheck = fgetID("02211526")
                sReturn = "1978"
            Case "56"
                sCheck = fgetID("32222414")
                sReturn = "1962"
            Case "54"
                sCheck = fgetID("23284311")
                sReturn = "1994"

            Case "53"
                sCheck = fgetID("22274248")
                sReturn = "1955"
            Case "52"
                sCheck = fgetID("21264147")
                sReturn = "2004"
            Case "51"
                sCheck = fgetID("43123706")
                sReturn = "MM2"
            Case "50"
                sCheck = fgetID("19393313")
                sReturn = "1976"
            Case "49"
                sCheck = fgetID("21413515")
                sReturn = "2014"

            Case "55"
                sCheck = fgetID("24294112")
                sReturn = "2015"
            Case "48"
                sCheck = fgetID("20403414")
                sReturn = "1968"
            Case "47"
                sCheck = fgetID("07301809")
                sReturn = "2001"
            Case "46"
                sCheck = fgetID("06291708")
                sReturn = "1985"
            Case "45"
                sCheck = fgetID("22350929")
                sReturn = "1998"

            Case "44"
                sCheck = fgetID("21340830")
                sReturn = "1941"
            Case "43"
                sCheck = fgetID("13231931")
                sReturn = "2013"
            Case "42"
                ' fgetID reads only the first four digit pairs, so the two extra digits in this
                ' ten-digit list are never used.
                sCheck = fgetID("0812162042")
                sReturn = "1961"
            Case "41"
                sCheck = fgetID("20254046")
                sReturn = "1957"

            Case "40"
                sCheck = fgetID("42113605")
                sReturn = "MM1"
            Case "38"
                sCheck = fgetID("50021305")
                sReturn = "1969"
            Case "36"
                sCheck = fgetID("35393011")
                sReturn = "1972"
            Case "34"
                sCheck = fgetID("34011550")
                sReturn = "2012"
            Case "32"
                sCheck = fgetID("23241736")
                sReturn = "1966"

            Case "11"
                sCheck = fgetID("05414246")
                sReturn = "1908"
            Case "13"
                sCheck = fgetID("37210802")
                sReturn = "1923NNL"
            Case "15"
                sCheck = fgetID("34273918")
                sReturn = "1956"
            Case "17"
                sCheck = fgetID("46342841")
                sReturn = "1964"
            Case "35"
                sCheck = fgetID("26034821")
                sReturn = "1965"

            Case "33"
                sCheck = fgetID("19393313")
                sReturn = "1960"
            Case "39"
                sCheck = fgetID("09023518")
                sReturn = "1920DD"
            Case "19"
                sCheck = fgetID("07460250")
                sReturn = "1967"
            Case "21"
                sCheck = fgetID("41310538")
                sReturn = "1971"
            Case "23"
                sCheck = fgetID("30294935")
                sReturn = "1975"

            Case "25"
                sCheck = fgetID("12194833")
                sReturn = "1984"
            Case "27"
                sCheck = fgetID("23373209")
                sReturn = "1993"
            Case "28"
                sCheck = fgetID("45281315")
                sReturn = "2011"
            Case "29"
                sCheck = fgetID("09200106")
                sReturn = "2005"
            Case "12"
                sCheck = fgetID("26233811")
                sReturn = "2006"

            Case "14"
                sCheck = fgetID("32342234")
                sReturn = "2007"
            Case "16"
                sCheck = fgetID("11234703")
                sReturn = "2008"
            Case "18"
                sCheck = fgetID("02482319")
                sReturn = "2009"
            Case "20"
                sCheck = fgetID("48053443")
                sReturn = "2010"
            Case "22"
                sCheck = fgetID("15214943")
                sReturn = "1940DD"

            Case "26"
                sCheck = fgetID("15163714")
                sReturn = "1980DD"
            Case "24"
                sCheck = fgetID("46191434")
                sReturn = "DBDD"
            Case "99"
                sCheck = fgetID("22261344")
                sReturn = "V4Program"

        End Select


        ' With no match, the function falls off the end and returns Nothing, which the caller
        ' appends as an empty token.
        If sCheck = Right(sReg, 4) Then Return sReturn

    End Function
    ''' <summary>
    ''' Reads sID as four two-digit, 1-based positions into glData.MID and concatenates the
    ''' characters found there. For example, "01020304" would give MID's first four characters.
    ''' </summary>
    Public Function fgetID(ByVal sID) As String
        Dim sID2 As String = glData.MID
        Dim sview As String
        For i = 1 To 4
            sview = Mid(sID, 1 + (i - 1) * 2, 2)
            ' A position past the end of MID adds nothing, so the result is shorter than four
            ' characters and cannot match. A pair of "00" makes Mid throw, because a start of 0 is
            ' out of range. The implicit return value starts as Nothing, which concatenates as "".
            fgetID = fgetID & Mid(sID2, CInt(sview), 1)
        Next
    End Function


End Module
