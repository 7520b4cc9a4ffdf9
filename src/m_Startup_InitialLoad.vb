' Runs the application's one-time startup and holds a set of season maintenance and export
' routines. InitialLoad forces software rendering, resolves the user folder (optionally redirected
' by a text file in Documents), builds the folder tree, wires and times the dispatcher timers,
' loads shared data tables, and rewrites stored ballpark records, in a fixed order. The other
' routines load season files into the shared collections (glBattersDB, glPitchersDB, glTeamsDB,
' glParkDB, glSeasonOptions) and write comma-separated text files or resave the season. Most set
' glYear before calling LoadSaveSeason, and all of them overwrite the shared collections, so
' calling one replaces whatever season was loaded before.
Imports System.IO
Imports System.Collections.ObjectModel
Imports System.Windows.Media

Module m_Startup_InitialLoad
    ''' <summary>
    ''' Everything runs inside one Try, so the first exception skips every later step, including
    ''' timer intervals, park data and colours, and only reaches the Catch at the end; the program
    ''' then carries on with whatever state was set so far.
    ''' </summary>
    Sub InitialLoad()
        ' iCount records the last step reached and the Catch reports it. For example, an exception
        ' while loading AIPBSituation.xml reports "Fail at 11". The values are not in rising order
        ' (99, 100, 101, then 1 upwards), so read them as labels rather than positions.
        Dim iCount As Integer = 99999
        Try
            iCount = 99
            ' ProcessRenderMode applies to the whole WPF process, so every window this program
            ' opens renders in software.
            RenderOptions.ProcessRenderMode = System.Windows.Interop.RenderMode.SoftwareOnly

            iCount = 100
            ' glPath is the application's base directory. Shipped read-only data such as AI.xml,
            ' GenericPC.re4, TBC.re4 and the Lineup files is read from here, while user data lives
            ' under glUserPath.
            Library_AllProjects.glPath = AppDomain.CurrentDomain.BaseDirectory

            iCount = 101
            ' Looking up the Documents folder can throw, so a fixed drive path is used as a
            ' fallback. Both values end in a backslash, which later concatenations such as
            ' glUserPath & "StartupCheck.txt" depend on.
            Try
                Library_AllProjects.glUserPath = My.Computer.FileSystem.SpecialDirectories.MyDocuments & "\LansaDex\Baseball\"
            Catch
                Library_AllProjects.glUserPath = "C:\LansaDex\Baseball\"
            End Try

            iCount = 1
            ' The base user folder is created before the redirect check and the StartupCheck
            ' delete, both of which act on paths under it.
            CreateDir(glUserPath)

            iCount = 2
            Try
                ' The redirect file is looked for in the Documents root, not inside the user
                ' folder, so it can point the user folder elsewhere.
                Dim strPath As String = My.Computer.FileSystem.SpecialDirectories.MyDocuments & "\"
                Dim strFile As String = strPath & "RBBUserDirectory.txt"
                Dim fs As FileStream, sr As StreamReader
                iCount = 3
                ' The first line of RBBUserDirectory.txt, if it has one, replaces the user folder,
                ' and master files are copied there. Any error is swallowed, leaving glUserPath at
                ' whatever it held when the error occurred. The folders made at step 5 go under
                ' this redirected path.
                If File.Exists(strFile) Then
                    fs = New FileStream(strFile, FileMode.Open)
                    sr = New StreamReader(fs)
                    Dim sLine As String = sr.ReadLine
                    ' The line is taken verbatim. It must end in a backslash for later paths like
                    ' glUserPath & "StartupCheck.txt" to land inside the folder rather than beside
                    ' it. An empty file returns Nothing from ReadLine, which leaves the default
                    ' path in place.
                    If sLine IsNot Nothing Then Library_AllProjects.glUserPath = sLine
                    sr.Close() : fs.Close()
                    ' This is reached only when the redirect file exists, after the streams are
                    ' closed and glUserPath already holds the new folder.
                    CreateUserDir.CopyMasterFilesMain()
                End If
            Catch
            End Try

            iCount = 4
            KillFile(glUserPath & "StartupCheck.txt")

            ' The OutPutJoe calls throughout this routine pass distinct numbers and strings, which
            ' mark how far startup got, separately from iCount.
            glData.Joe = True
            Test_Output.OutPutJoe(1)


            ' SetClosersAcrossAllSeasons compares CloserCount, WARCount and PVCount against each
            ' season's stored values. Raising one of them here makes that routine recompute and
            ' resave every season whose stored value differs. SliderCount is not compared anywhere
            ' in this module.
            glData.CloserCount = 102
            glData.WARCount = 103
            glData.PVCount = 101
            glData.SliderCount = 101

            glData.LinkBrush = New SolidColorBrush(Color.FromRgb(32, 91, 176))
            ' VB array bounds are inclusive, so this allocates ten elements, indexes 0 to 9.
            glData.OutAss = New Integer(9) {}
            iCount = 5
            ' These folders go under the possibly redirected glUserPath. Each parent folder is
            ' listed before its children, for example pictures before pictures\splash and
            ' pictures\parks before pictures\parks\entrances.
            CreateDir(glUserPath & "\pictures")
            CreateDir(glUserPath & "\pictures\splash")
            CreateDir(glUserPath & "\pictures\logos")
            CreateDir(glUserPath & "\pictures\managers")
            CreateDir(glUserPath & "\data")
            CreateDir(glUserPath & "\seasons")
            CreateDir(glUserPath & "\season_C")
            CreateDir(glUserPath & "\Backup")
            CreateDir(glUserPath & "\Backup_E")
            CreateDir(glUserPath & "\Encyclopedia")
            CreateDir(glUserPath & "\Franchises")
            CreateDir(glUserPath & "\Master")
            CreateDir(glUserPath & "\Sounds")
            CreateDir(glUserPath & "\Sounds\Intros")
            CreateDir(glUserPath & "\Sounds\Commercials")
            CreateDir(glUserPath & "\Sounds\game_intro")
            CreateDir(glUserPath & "\Import_V3")
            CreateDir(glUserPath & "\pictures\players")
            CreateDir(glUserPath & "\pictures\parks")
            CreateDir(glUserPath & "\pictures\backgrounds")
            CreateDir(glUserPath & "\pictures\parks\entrances")
            CreateDir(glUserPath & "\pictures\parks\cards")
            CreateDir(glUserPath & "\Manager_Import")
            CreateDir(glUserPath & "\Manager_Export")
            CreateDir(glUserPath & "\Internet_Files")
            CreateDir(glUserPath & "\Pool")
            CreateDir(glUserPath & "\Teams")
            CreateDir(glUserPath & "\ParkDescriptions")
            CreateDir(glUserPath & "\Downloads")
            iCount = 6
            SetInternet()

            iCount = 7
            RegisterAppSen()

            iCount = 8
            glSound = New c_Sound

            ' AddHandler adds a handler each time it runs. A second call to InitialLoad would
            ' attach every handler again, and each would then fire twice per tick. gltmr_AC and
            ' gltmr_Internet get handlers here but no interval.
            AddHandler gltmr_Dice.Tick, AddressOf dispatcherTimer_Tick
            AddHandler gltmr_AC.Tick, AddressOf engine_AutoContinue.AC_Tick
            AddHandler gltmr_Radio.Tick, AddressOf dispatcherRadio_Tick
            AddHandler gltmr_Sound.Tick, AddressOf dispatcherSound_Tick
            AddHandler gltmr_SlideShow.Tick, AddressOf display_mainScreen_timers.SlideShow_Tick
            AddHandler gltmr_MainSound.Tick, AddressOf display_mainScreen_timers.MainSound_Tick
            AddHandler gltmr_Internet.Tick, AddressOf Internet_Timer.Internet_Tick

            iCount = 9
            Test_Output.OutPutJoe(2)

            ' Intervals are set after the handlers are attached. Starting the timers is left to
            ' other code.
            gltmr_Sound.Interval = TimeSpan.FromMilliseconds(150)
            Test_Output.OutPutJoe(3000)

            gltmr_Radio.Interval = TimeSpan.FromMilliseconds(150)
            Test_Output.OutPutJoe(3001)

            gltmr_Dice.Interval = TimeSpan.FromMilliseconds(10)
            Test_Output.OutPutJoe(3002)

            gltmr_MainSound.Interval = TimeSpan.FromMilliseconds(1)
            Test_Output.OutPutJoe(3003)

            gltmr_SlideShow.Interval = TimeSpan.FromSeconds(3)
            Test_Output.OutPutJoe(3004)

            ' glRep is created before the park and AI tables are loaded.
            glRep = New c_Rep
            Test_Output.OutPutJoe(3005)

            iCount = 10
            ' Whether BallParks.dat is present decides this, but the XML file is what gets
            ' written. The new file holds a single default record at index 0, which is then
            ' reloaded at step 15.
            If File.Exists(glUserPath & "Data\BallParks.dat") = False Then
                Test_Output.OutPutJoe(3006)
                glParkDB.Clear()
                ' Index 0 of glParkDB is a placeholder. Every loop over parks in this module
                ' starts at 1, so a file containing only this record yields no park rows.
                glParkDB.Add(New c_BallParkDB)
                ' The third argument of LSxml and LSBinary selects loading (True) or saving
                ' (False), as the pairing of loads and later saves throughout this module shows.
                LSxml(glParkDB, glUserPath & "Data\BallParks.XML", False)
            End If

            Test_Output.OutPutJoe(3007)
            glAI = New c_AI
            Test_Output.OutPutJoe(3008)
            ' AI tables come from the install folder (glPath), so edits in the user folder do not
            ' affect them.
            LSxml(glAI, glPath & "Data\AI\AI.xml", True)
            Test_Output.OutPutJoe(3009)

            iCount = 11
            Test_Output.OutPutJoe(3)
            LSxml(glAIPHSituations, glPath & "Data\AI\AIPBSituation.xml", True)

            iCount = 12
            LSBinary(glGenericPC, glPath & "data\GenericPC.re4", True)

            iCount = 13
            ' The replacement happens on every startup, but only when the user already has a 1983
            ' trades file. A user without one gets nothing copied.
            If IO.File.Exists(glUserPath & "Seasons\1983\trades.dat") Then
                KillFile(glUserPath & "Seasons\1983\trades.dat")
                FileCopy(glPath & "data\fix\1983_trades.dat", glUserPath & "Seasons\1983\trades.dat")
            End If

            Dim fsHost As FileStream, srHost As StreamReader, strHost As String
            ' test.txt is read positionally. Line one turns on the test flag and line two chooses
            ' the internet mode, with both compared in lower case. A missing line gives Nothing,
            ' which matches neither value and leaves the flags unchanged. FileShare.None locks the
            ' file while it is read.
            If File.Exists(glUserPath & "\data\test.txt") Then
                fsHost = New FileStream(glUserPath & "\data\test.txt", FileMode.Open, IO.FileAccess.Read, IO.FileShare.None)
                srHost = New StreamReader(fsHost)

                strHost = srHost.ReadLine
                If LCase(strHost) = "test=onnew" Then
                    glData.Test = True
                End If

                strHost = srHost.ReadLine
                If LCase(strHost) = "internet=server" Then
                    ' Each mode creates a fresh c_Internet. Server and client cannot both be set
                    ' because they are tested against the same single line.
                    glInternet = New c_Internet
                    glInternet.AmIServer = True
                    glInternet.Connected = True
                End If

                If LCase(strHost) = "internet=client" Then
                    glInternet = New c_Internet
                    glInternet.AmIClient = True
                    glInternet.Connected = True
                End If

                fsHost.Close()
                srHost.Close()
                srHost = Nothing
                fsHost = Nothing

            End If


            iCount = 14
            ' A binary TBC file in the install folder takes precedence, and LegacyLoadTBC is used
            ' only when it is absent.
            If File.Exists(glPath & "data\TBC.re4") Then
                LSBinary(glTBC, glPath & "data\TBC.re4", True)
            Else
                LegacyLoadTBC()
            End If

            iCount = 15
            ' This load fills glParkDB from the user copy, which the rewrite loops below then
            ' correct in place.
            LSxml(glParkDB, glUserPath & "Data\BallParks.XML", True)

            Dim blFound As Boolean = False
            iCount = 17
            ' This loop rewrites known stored park names, years and column values, saving the
            ' whole XML after a change. Rules run in sequence on the same entry, so a rename can
            ' be caught by a rule that has already been passed only on the next startup. For
            ' example, "Oakland-Alameda County Coliseum" becomes "Oakland County Coliseum" at the
            ' end of this pass, and with Year 1970 becomes "Oakland Coliseum" on the following
            ' startup.
            For i = 1 To glParkDB.Count - 1
                ' Year is compared with the string "1985" here and with numbers in the other
                ' rules, so each comparison relies on VB's implicit conversion.
                If glParkDB(i).Year = "1985" Then
                    If glParkDB(i).PName(0) = "Exhibitiion Stadium" Then
                        glParkDB(i).PName(0) = "Exhibition Stadium"
                        LSxml(glParkDB, glUserPath & "Data\BallParks.XML", False)
                    End If
                End If
                If glParkDB(i).PName(0) = "Three Rivers Stadium" Then
                    If glParkDB(i).Year = 1966 Then
                        glParkDB(i).Year = 1972
                        LSxml(glParkDB, glUserPath & "Data\BallParks.XML", False)
                    End If
                End If
                If glParkDB(i).PName(0) = "San Diego Stadium" Then
                    If glParkDB(i).Year = 1967 Then
                        glParkDB(i).Year = 1972
                        LSxml(glParkDB, glUserPath & "Data\BallParks.XML", False)
                    End If
                End If

                ' Only 1984 entries are renamed here. A 1975 "Atlanta County Stadium" turned into
                ' "Atlanta Stadium" further down is not revisited in this pass.
                If glParkDB(i).PName(0) = "Atlanta Stadium" Then
                    Select Case glParkDB(i).Year
                        Case 1984
                            glParkDB(i).PName(0) = "Fulton County Stadium"
                            LSxml(glParkDB, glUserPath & "Data\BallParks.XML", False)
                    End Select
                End If

                ' This branch saves nothing itself. The rename reaches disk only if a later save
                ' in this startup writes the collection.
                If glParkDB(i).PName(0) = "Royals Stadium" Then
                    Select Case glParkDB(i).Year
                        Case 1970
                            glParkDB(i).PName(0) = "KC Municipal Stadium"
                    End Select
                End If
                ' The save below sits outside the Select, so any entry with this name triggers a
                ' write, whatever its year.
                If glParkDB(i).PName(0) = "Oakland County Coliseum" Then
                    Select Case glParkDB(i).Year
                        Case 1970, 1974
                            glParkDB(i).PName(0) = "Oakland Coliseum"
                    End Select
                    LSxml(glParkDB, glUserPath & "Data\BallParks.XML", False)
                End If
                ' Years other than 1975 and 1985 keep their name, but the save below still runs
                ' for every entry with this name.
                If glParkDB(i).PName(0) = "Atlanta County Stadium" Then
                    Select Case glParkDB(i).Year
                        Case 1975
                            glParkDB(i).PName(0) = "Atlanta Stadium"
                        Case 1985
                            glParkDB(i).PName(0) = "Fulton County Stadium"
                        Case Else
                            i = i
                    End Select
                    LSxml(glParkDB, glUserPath & "Data\BallParks.XML", False)
                End If
                If glParkDB(i).PName(0) = "Atlanta-Fulton County Stadium" Then
                    glParkDB(i).PName(0) = "Fulton County Stadium"
                    LSxml(glParkDB, glUserPath & "Data\BallParks.XML", False)
                End If
                ' Because the new name does not match the old one, these unconditional renames run
                ' once and then stop matching on later startups.
                If glParkDB(i).PName(0) = "Globe Life Park in Arlington" Then
                    glParkDB(i).PName(0) = "Globe Life Park"
                    LSxml(glParkDB, glUserPath & "Data\BallParks.XML", False)
                End If
                If glParkDB(i).PName(0) = "Jarry Park" And glParkDB(i).Year = 1978 Then
                    glParkDB(i).PName(0) = "Olympic Stadium"
                    LSxml(glParkDB, glUserPath & "Data\BallParks.XML", False)
                End If
                If glParkDB(i).PName(0) = "West Side Park" Then
                    glParkDB(i).PName(0) = "West Side Grounds"
                    LSxml(glParkDB, glUserPath & "Data\BallParks.XML", False)
                End If
                If glParkDB(i).PName(0) = "Oakland-Alameda County Coliseum" Then
                    glParkDB(i).PName(0) = "Oakland County Coliseum"
                    LSxml(glParkDB, glUserPath & "Data\BallParks.XML", False)
                End If
                ' Only the 1956 entry gets new values, filling indexes 1 to 6 of each array and
                ' leaving index 0 untouched. The save still runs for every Crosley Field entry, so
                ' it repeats on each startup.
                If glParkDB(i).PName(0) = "Crosley Field" Then
                    Select Case glParkDB(i).Year
                        Case 1956
                            glParkDB(i).Col6L(1) = 9
                            glParkDB(i).Col6L(2) = 10
                            glParkDB(i).Col6L(3) = 10
                            glParkDB(i).Col6L(4) = 10
                            glParkDB(i).Col6L(5) = 11
                            glParkDB(i).Col6L(6) = 11
                            glParkDB(i).Col6R(1) = 10
                            glParkDB(i).Col6R(2) = 10
                            glParkDB(i).Col6R(3) = 9
                            glParkDB(i).Col6R(4) = 8
                            glParkDB(i).Col6R(5) = 8
                            glParkDB(i).Col6R(6) = 7
                    End Select
                    LSxml(glParkDB, glUserPath & "Data\BallParks.XML", False)
                End If
                ' Same pattern as the previous block: the 1956 values are replaced, and a save
                ' runs for every entry with this name.
                If glParkDB(i).PName(0) = "Connie Mack Stadium" Then
                    Select Case glParkDB(i).Year
                        Case 1956
                            glParkDB(i).Col6L(1) = 6
                            glParkDB(i).Col6L(2) = 6
                            glParkDB(i).Col6L(3) = 6
                            glParkDB(i).Col6L(4) = 7
                            glParkDB(i).Col6L(5) = 7
                            glParkDB(i).Col6L(6) = 8
                            glParkDB(i).Col6R(1) = 11
                            glParkDB(i).Col6R(2) = 11
                            glParkDB(i).Col6R(3) = 10
                            glParkDB(i).Col6R(4) = 8
                            glParkDB(i).Col6R(5) = 8
                            glParkDB(i).Col6R(6) = 7
                    End Select
                    LSxml(glParkDB, glUserPath & "Data\BallParks.XML", False)
                End If

            Next
            iCount = 18
            ' Exit For stops at the first matching 1964 entry. The City overwrite happens in
            ' memory only, and blFound then prevents the append below.
            For i = 1 To glParkDB.Count - 1

                If glParkDB(i).Year = 1964 Then
                    If glParkDB(i).PName(0) = "Chavez Ravine Stadium" Then
                        glParkDB(i).City = "Los Angeles"
                        blFound = True
                        Exit For
                    End If
                End If
            Next

            ' When no 1964 entry exists, a complete one is appended at index Count - 1 and saved.
            ' On the next startup the search finds it and replaces City "Los Angeles(A)" with "Los
            ' Angeles" in memory.
            If blFound = False Then
                glParkDB.Add(New c_BallParkDB)
                With glParkDB(glParkDB.Count - 1)
                    .City = "Los Angeles(A)"
                    .Col2(1) = 1
                    .Col2(2) = 1
                    .Col2(3) = 2
                    .Col2(4) = 2
                    .Col2(5) = 3
                    .Col2(6) = 4
                    .Col3(1) = 2
                    .Col3(2) = 2
                    .Col3(3) = 3
                    .Col3(4) = 4
                    .Col3(5) = 4
                    .Col3(6) = 4
                    .Col6L(1) = 6
                    .Col6L(2) = 6
                    .Col6L(3) = 6
                    .Col6L(4) = 7
                    .Col6L(5) = 7
                    .Col6L(6) = 7
                    .Col6R(1) = 7
                    .Col6R(2) = 7
                    .Col6R(3) = 7
                    .Col6R(4) = 6
                    .Col6R(5) = 6
                    .Col6R(6) = 6
                    .Dome = False
                    .Foul = 5
                    .PName(0) = "Chavez Ravine Stadium"
                    .Year = 1964
                End With
                LSxml(glParkDB, glUserPath & "Data\BallParks.XML", False)
            End If

            ' SetRAFTParks runs after every park rename and append above, so it sees the final
            ' park list.
            SetRAFTParks()

            Test_Output.OutPutJoe(9)
            Test_Output.OutPutJoe("Bass")
            iCount = 19
            ' LoadBass runs before StartMainSound, and main sound starts only when
            ' glUserOptions.MainSound is on.
            LoadBass()
            If glUserOptions.MainSound = True Then
                StartMainSound()
            End If

            iCount = 20
            Test_Output.OutPutJoe("WPA")
            ' The loaders from here to LoadRaftTables run in this order, each preceded by a string
            ' checkpoint, and iCount names the group that fails.
            LoadWPA()
            LoadcFIP()

            iCount = 21
            Test_Output.OutPutJoe("Bunt")
            LoadBunt()
            iCount = 22
            Test_Output.OutPutJoe("AIBands")
            LoadAIBands()
            iCount = 23
            Test_Output.OutPutJoe("ErrorAdj")
            LoadErrorAdj()

            iCount = 24
            Test_Output.OutPutJoe("AIOptions")
            LoadAIOptions()

            iCount = 25
            Test_Output.OutPutJoe("GetSeasons")
            GetSeasons(True)
            iCount = 26
            Test_Output.OutPutJoe("GetEncyclopedias")
            GetEncyclopedias()
            iCount = 27
            Test_Output.OutPutJoe("LoadTemplates")
            LoadTemplates()
            LoadRaftTables()

            iCount = 28
            Test_Output.OutPutJoe("ALL Done")
            ' These colours are assigned only if every earlier step succeeded, since any exception
            ' jumps straight to the Catch.
            glColours.Background = System.Windows.Media.Color.FromRgb(18, 107, 1)
            glColours.Highlight = System.Windows.Media.Color.FromRgb(55, 162, 30)
            glColours.ReplayBlue = System.Windows.Media.Color.FromRgb(128, 175, 194)

        Catch
            ' All exceptions are swallowed here. The only trace is the step number passed to
            ' OutPutJoe.
            Test_Output.OutPutJoe("Fail at " & iCount)
        End Try



    End Sub
    ''' <summary>
    ''' Loads the "RBL22 Draft" season and then clears its batters and pitchers back to the index 0
    ''' placeholder, so only 2021 players from the listed team numbers remain. Each is added once by
    ''' UIDS, every Team is reset to 0, SetUID runs and the season is saved. RegData.txt is then
    ''' rewritten with one line per batter.
    ''' </summary>
    Public Sub FixReg()
        glYear = "RBL22 Draft"
        LoadSaveSeason(True, False)

        Dim bdb As New Collection(Of c_BattersDB)
        Dim pdb As New Collection(Of c_PitchersDB)

        ' Trim(2021) turns the integer into the string "2021", so this path always points at the
        ' 2021 season folder.
        Dim strSub As String = glUserPath & "seasons\" & Trim(2021) & "\"

        LSBinary(bdb, strSub & "Batters.re4", True)
        LSBinary(pdb, strSub & "Pitchers.re4", True)

        glBattersDB.Clear()
        glBattersDB.Add(New c_BattersDB)
        glPitchersDB.Clear()
        glPitchersDB.Add(New c_PitchersDB)
        ' Players on any team number not in this Case list are skipped. The duplicate check is a
        ' linear scan of the growing list, so a second 2021 record with the same UIDS, such as a
        ' traded player, is dropped and the first one kept.
        For i = 1 To bdb.Count - 1
            Select Case bdb(i).Team
                Case 1, 7, 11, 14, 17, 18, 20, 24, 27, 29
                Case Else
                    Continue For
            End Select
            Dim blFound As Boolean = False
            For j = 1 To glBattersDB.Count - 1
                If glBattersDB(j).UIDS = bdb(i).UIDS Then
                    blFound = True
                    Exit For
                End If
            Next
            If blFound = False Then
                glBattersDB.Add(bdb(i))
            End If
        Next

        For i = 1 To pdb.Count - 1
            Select Case pdb(i).Team
                Case 1, 7, 11, 14, 17, 18, 20, 24, 27, 29
                Case Else
                    Continue For
            End Select
            Dim blFound As Boolean = False
            For j = 1 To glPitchersDB.Count - 1
                If glPitchersDB(j).UIDS = pdb(i).UIDS Then
                    blFound = True
                    Exit For
                End If
            Next
            If blFound = False Then
                glPitchersDB.Add(pdb(i))
            End If
        Next

        ' Team is zeroed only after both merges, so the team filter above still sees the 2021 team
        ' numbers.
        For i = 1 To glBattersDB.Count - 1
            glBattersDB(i).Team = 0
        Next

        For i = 1 To glPitchersDB.Count - 1
            glPitchersDB(i).Team = 0
        Next

        SetUID()
        LoadSaveSeason(False, False)

        ' FileMode.Create replaces any earlier RegData.txt. Each line is "UIDS,first,last", with
        ' ",P" added when fIsPitcher or fIsBoth is true for that batter index.
        Dim fs As New System.IO.FileStream(glUserPath & "RegData.txt", IO.FileMode.Create, IO.FileAccess.Write)
        Dim sw As System.IO.StreamWriter = New System.IO.StreamWriter(fs)
        For i = 1 To glBattersDB.Count - 1
            With glBattersDB(i)
                Dim strNew As String = .UIDS & "," & .cName & "," & .sName
                If Library_Baseball.fIsPitcher(i, False, False) Or Library_Baseball.fIsBoth(i) Then
                    strNew = strNew & ",P"
                End If
                sw.WriteLine(strNew)
            End With
        Next
        sw.Close()
        fs.Close()

    End Sub
    ''' <summary>
    ''' Each season is loaded in turn, but only the state left by the last load remains when the
    ''' park lines are written. The file is opened in Append mode, so repeated runs add duplicate
    ''' lines. Each line ends with a trailing comma.
    ''' </summary>
    Public Sub UpdateandOutPutParks()
        For i = 0 To glSeasons.Count - 1
            glYear = glSeasons(i)
            LoadSaveSeason(True, False)
        Next
        Dim fs As New System.IO.FileStream(glUserPath & "ParkData.txt", IO.FileMode.Append, IO.FileAccess.Write)
        Dim sw As System.IO.StreamWriter = New System.IO.StreamWriter(fs)
        For i = 1 To glParkDB.Count - 1
            Dim strLine As String = ""
            With glParkDB(i)
                strLine = CStr(.Year) & "," & .PName(0) & "," & .PName(1) & "," & .City & ","
            End With
            sw.WriteLine(strLine)
        Next
        sw.Close()
        fs.Close()
    End Sub
    ''' <summary>
    ''' Debug.Print output appears only when a debugger is listening. Each season's Teams.re4
    ''' replaces glTeamsDB before its names are printed.
    ''' </summary>
    Public Sub ExportTeams()
        For i = 0 To glSeasons.Count - 1
            LSBinary(glTeamsDB, glUserPath & "Seasons\" & glSeasons(i) & "\Teams.re4", True)
            For j = 1 To glTeamsDB.Count - 1
                Debug.Print(glTeamsDB(j).Year & "," & glTeamsDB(j).Name)
            Next
        Next
    End Sub
    ''' <summary>
    ''' Appends 48 values per park (eight arrays, indexes 1 to 6 of each, with index 0 never
    ''' written), each followed by a comma, so every line ends in a comma.
    ''' </summary>
    Public Sub OutputParks()
        Dim fs As New System.IO.FileStream(glUserPath & "Parkd.txt", IO.FileMode.Append, IO.FileAccess.Write)
        Dim sw As System.IO.StreamWriter = New System.IO.StreamWriter(fs)
        For i = 1 To glParkDB.Count - 1
            Dim strLine As String = ""
            With glParkDB(i)
                For j = 1 To 6
                    strLine = strLine & CStr(.Col2(j)) & ","
                Next
                For j = 1 To 6
                    strLine = strLine & CStr(.Col3(j)) & ","
                Next
                For j = 1 To 6
                    strLine = strLine & CStr(.Col6L(j)) & ","
                Next
                For j = 1 To 6
                    strLine = strLine & CStr(.Col6R(j)) & ","
                Next

                For j = 1 To 6
                    strLine = strLine & CStr(.Col2New(j)) & ","
                Next
                For j = 1 To 6
                    strLine = strLine & CStr(.Col3New(j)) & ","
                Next
                For j = 1 To 6
                    strLine = strLine & CStr(.Col6LNew(j)) & ","
                Next
                For j = 1 To 6
                    strLine = strLine & CStr(.Col6RNew(j)) & ","
                Next
            End With
            sw.WriteLine(strLine)
        Next
        sw.Close()
        fs.Close()
    End Sub

    ''' <summary>
    ''' For each season this loads batters, pitchers and teams, then links each pitcher to his
    ''' batter record through CrossBatter via SetCrossPlayers. Hitter is reset to False for every
    ''' pitcher first, and the changes stay in memory only, since nothing is saved here.
    ''' </summary>
    Public Sub OutPutPitcherHitter()
        Dim fs As New System.IO.FileStream(glUserPath & "Pitcher_Hitter.txt", IO.FileMode.Append, IO.FileAccess.Write)
        Dim sw As System.IO.StreamWriter = New System.IO.StreamWriter(fs)
        For i = 0 To glSeasons.Count - 1
            glYear = glSeasons(i)
            Dim STRsUB As String = glUserPath & "seasons\" & Trim(glYear) & "\"
            LSBinary(glBattersDB, STRsUB & "Batters.re4", True)
            LSBinary(glPitchersDB, STRsUB & "Pitchers.re4", True)
            LSBinary(glTeamsDB, STRsUB & "Teams.re4", True)

            SetCrossPlayers()
            For j = 1 To glPitchersDB.Count - 1
                glPitchersDB(j).Hitter = False
                If glPitchersDB(j).CrossBatter > 0 Then
                    With glBattersDB(glPitchersDB(j).CrossBatter)
                        ' Worked example for a batter record after 1940 with FieldG(1) = 2 and
                        ' FieldG(2..10) summing to 15: 2 * 5 = 10 < 15 and 2 < 3 both pass. If
                        ' Real_S(8) is 12, which is under 20, Hitter becomes True and a line is
                        ' written.
                        If .Year > 1940 Then
                            Dim RegBat As Integer = .Stats.FieldG(1)
                            Dim TotBat As Integer = 0
                            For k = 2 To 10
                                TotBat = TotBat + .Stats.FieldG(k)
                            Next
                            If RegBat * 5 < TotBat And RegBat < 3 Then
                                If glPitchersDB(j).Stats.Real_S(8) < 20 Then
                                    glPitchersDB(j).Hitter = True
                                    sw.WriteLine(glYear & "," & glPitchersDB(j).cName & " " & glPitchersDB(j).sName & "," & glTeamsDB(glPitchersDB(j).Team).Name & "," & RegBat & "," & TotBat & "," & glPitchersDB(j).Stats.Real_S(8))
                                End If
                            End If
                        End If
                    End With
                Else
                    ' A pitcher with no linked batter record produces a debug line instead. The
                    ' team lookup assumes Team is a valid index into glTeamsDB.
                    Debug.Print("Error:" & glPitchersDB(j).sName & "," & glTeamsDB(glPitchersDB(j).Team).Name)
                End If
            Next

        Next
        sw.Close()
        fs.Close()

    End Sub
    ''' <summary>
    ''' The two exports and LoadColors run first, and then SeasonOptions is reset and saved when the
    ''' .dat file exists. glYear is assigned last because ExportForWAR and ExportForStarts both
    ''' change it while they run.
    ''' </summary>
    Public Sub UpdateV4Season(ByVal sYear As String)
        Dim sDir As String = glUserPath & "seasons\" & Trim(sYear) & "\"
        Dim strFile As String = sDir & "SeasonOptions.dat"
        ExportForStarts(sYear)
        ExportForWAR(sYear)
        LoadColors()
        If IO.File.Exists(strFile) = True Then
            LSxml(glSeasonOptions, sDir & "SeasonOptions.xml", True)

            ' Zeroing the three counts makes the stored values differ from glData's nonzero
            ' counts, so SetClosersAcrossAllSeasons will recompute this season's WAR and PV.
            glSeasonOptions.BFBoost_Hook = False
            glSeasonOptions.Keep_Profiles = True
            glSeasonOptions.SliderCount = 0
            glSeasonOptions.WARCount = 0
            glSeasonOptions.PVCount = 0
            LSxml(glSeasonOptions, sDir & "SeasonOptions.xml", False)

        End If

        glYear = sYear
    End Sub

    ''' <summary>
    ''' Maps a pitcher to a relief role of 2 to 5. Closer wins outright with 5. A ReliefBonus of 0
    ''' to 4 gives 2 and 5 to 6 gives 3. Anything else, including negative values and 7 or more,
    ''' gives 4. Role 1 is assigned separately by ExportPitcherPV for starters.
    ''' </summary>
    Public Function fGetPitcherRole(ByVal iP As Integer) As Integer
        If glPitchersDB(iP).Closer Then Return 5
        Select Case glPitchersDB(iP).ReliefBonus
            Case 0 To 4
                Return 2
            Case 5 To 6
                Return 3
            Case Else
                Return 4
        End Select
    End Function
    ''' <summary>
    ''' Appends one line per batter: name, WAR and Real_S(26), then seven values for each of
    ''' positions 2 to 9. The file is not deleted first, unlike in ExportBatterPVNEW, and the
    ''' season's test folder must already exist for the FileStream to open.
    ''' </summary>
    Sub ExportBatterPV(ByVal iYear As String)
        glYear = iYear
        LoadSaveSeason(True, False)
        Dim fs As New System.IO.FileStream(glUserPath & "Seasons\" & glYear & "\test\Batter_PV.txt", IO.FileMode.Append, IO.FileAccess.Write)
        Dim sw As System.IO.StreamWriter = New System.IO.StreamWriter(fs)
        Dim strLine As String = ""
        For i = 1 To glBattersDB.Count - 1
            With glBattersDB(i)
                strLine = .cName & " " & .sName & ","
                strLine = strLine & Format(.WAR, "") & ","
                strLine = strLine & Format(.Stats.Real_S(26), "") & ","
                For j = 2 To 9
                    strLine = strLine & Format(.Stats.RealF_S(1, j), "") & ","
                    strLine = strLine & Format(.Stats.RealF_S(11, j), "") & ","
                    strLine = strLine & Format(.Fielding(j).Def, "") & ","
                    strLine = strLine & Format(.Fielding(j).Arm, "") & ","
                    strLine = strLine & Format(.Fielding(j).FError, "") & ","
                    Dim inArm, iError, inDef As Integer
                    Dim dPT As Integer, dPV As Single
                    dPT = 0 : dPV = 0
                    inArm = .Fielding(j).Arm : If inArm < 0 Then inArm = 0
                    inDef = .Fielding(j).Def
                    ' Int rounds toward negative infinity, so an FError of 25 gives 2. Negative
                    ' arms are clamped to 0 above.
                    iError = Int(.Fielding(j).FError / 10)
                    Select Case j
                        ' For positions 2, 7, 8 and 9, with Def 3, Arm 2 and FError 25: dPT = 2 *
                        ' 42 + 2 * 7 + 2 = 100, and dPV = 0.25 + 100 / 210 * 0.2, about 0.345. For
                        ' the other positions, with Def 2 and FError 15: dPT = 3 * 7 + 1 = 22, and
                        ' dPV = 0.25 + 22 / 34 * 0.2, about 0.379. The / operator divides in
                        ' floating point even though dPT is an Integer.
                        Case 2, 7, 8, 9
                            dPT = (inDef - 1) * 42 + inArm * 7 + iError
                            dPV = 0.25 + dPT / 210 * 0.2
                        Case Else
                            dPT = (5 - inDef) * 7 + iError
                            dPV = 0.25 + dPT / 34 * 0.2
                    End Select


                    strLine = strLine & Format(dPV, "") & ","

                    ' The stored PV(j) is written next to the computed dPV so the two can be
                    ' compared column by column.
                    strLine = strLine & Format(.PV(j), "") & ","
                Next

            End With
            sw.WriteLine(strLine)
        Next

        sw.Close()
        fs.Close()

        sw = Nothing : fs = Nothing
    End Sub
    ''' <summary>
    ''' Deletes the old file first, so Append mode then holds only this run. Each line is name,
    ''' Real_S(18), WAR and Real_S(26), followed by RealF_S(11, j) and PV(j) for positions 2 to 9.
    ''' </summary>
    Sub ExportBatterPVNEW(ByVal iYear As String)
        glYear = iYear
        LoadSaveSeason(True, False)
        KillFile(glUserPath & "Seasons\" & glYear & "\test\Batter_PV.txt")
        Dim fs As New System.IO.FileStream(glUserPath & "Seasons\" & glYear & "\test\Batter_PV.txt", IO.FileMode.Append, IO.FileAccess.Write)
        Dim sw As System.IO.StreamWriter = New System.IO.StreamWriter(fs)
        Dim strLine As String = ""
        For i = 1 To glBattersDB.Count - 1
            With glBattersDB(i)
                strLine = .cName & " " & .sName & ","
                strLine = strLine & Format(.Stats.Real_S(18), "") & ","
                strLine = strLine & Format(.WAR, "") & ","
                strLine = strLine & Format(.Stats.Real_S(26), "") & ","
                For j = 2 To 9

                    strLine = strLine & Format(.Stats.RealF_S(11, j), "") & ","
                    strLine = strLine & Format(.PV(j), "") & ","
                Next

            End With
            sw.WriteLine(strLine)
        Next

        sw.Close()
        fs.Close()

        sw = Nothing : fs = Nothing
    End Sub
    ''' <summary>
    ''' Rewrites Batter_Starts.txt with one line per batter: name, UIDS, ten RealF_S(11, j) values,
    ''' ten FieldG values, 30 Lineup values and 33 LineupG values. The Lineup arrays are written
    ''' with the second index in the outer loop, the reverse of ExportForStarts.
    ''' </summary>
    Sub ExportBatterStarts(ByVal iYear As String)
        glYear = iYear
        LoadSaveSeason(True, False)
        KillFile(glUserPath & "Seasons\" & glYear & "\test\Batter_Starts.txt")
        Dim fs As New System.IO.FileStream(glUserPath & "Seasons\" & glYear & "\test\Batter_Starts.txt", IO.FileMode.Append, IO.FileAccess.Write)
        Dim sw As System.IO.StreamWriter = New System.IO.StreamWriter(fs)
        Dim strLine As String = ""
        For i = 1 To glBattersDB.Count - 1
            With glBattersDB(i)
                strLine = .cName & " " & .sName & ","
                strLine = strLine & .UIDS & ","
                For j = 0 To 9
                    strLine = strLine & Format(.Stats.RealF_S(11, j), "") & ","
                Next
                For j = 0 To 9
                    strLine = strLine & Format(.Stats.FieldG(j), "") & ","
                Next

                For j = 0 To 2
                    For k = 0 To 9
                        strLine = strLine & Format(.Stats.Lineup(k, j), "") & ","
                    Next
                Next
                For j = 0 To 2
                    For k = 0 To 10
                        strLine = strLine & Format(.Stats.LineupG(k, j), "") & ","
                    Next
                Next


            End With
            sw.WriteLine(strLine)
        Next

        sw.Close()
        fs.Close()

        sw = Nothing : fs = Nothing
    End Sub
    ''' <summary>
    ''' The role defaults to fGetPitcherRole and is forced to 1 when twice Real_S(4) exceeds
    ''' Real_S(3). The second value subtracts the GetRelIP result from Real_S(8) / 3, and CInt
    ''' rounds half to even. For example, Real_S(8) = 300 and GetRelIP = 40 give 100 - 40 = 60. The
    ''' file is appended to without deleting it first.
    ''' </summary>
    Sub ExportPitcherPV(ByVal iYear As String)
        glYear = iYear
        LoadSaveSeason(True, False)
        Dim fs As New System.IO.FileStream(glUserPath & "Seasons\" & glYear & "\test\Pitcher_PV.txt", IO.FileMode.Append, IO.FileAccess.Write)
        Dim sw As System.IO.StreamWriter = New System.IO.StreamWriter(fs)
        Dim strLine As String = ""
        For i = 1 To glPitchersDB.Count - 1
            With glPitchersDB(i)
                strLine = .cName & " " & .sName & ","
                Dim inRelIP As Integer = Display_Draft_Roster.GetRelIP(CInt(.Stats.Real_S(4)), .Start, .Stats.Real_S(8))
                Dim instm As Integer = CInt(.Stats.Real_S(8) / 3 - inRelIP)
                Dim iROle As Integer = fGetPitcherRole(i)
                If .Stats.Real_S(4) * 2 > .Stats.Real_S(3) Then
                    iROle = 1
                End If

                strLine = strLine & Format(iROle, "") & ","
                strLine = strLine & Format(instm, "") & ","
                strLine = strLine & Format(inRelIP, "") & ","

                strLine = strLine & Format(.Stats.Real_S(24), "") & ","
                strLine = strLine & Format(.Stats.Real_S(25), "") & ","
                strLine = strLine & Format(.WAR, "") & ","

                strLine = strLine & Format(.Stats.Real_S(31), "") & ","
                strLine = strLine & Format(.Stats.Real_S(30), "") & ","
                strLine = strLine & Format(.Stats.Real_S(32), "")


            End With
            sw.WriteLine(strLine)
        Next

        sw.Close()
        fs.Close()

        sw = Nothing : fs = Nothing
    End Sub

    ''' <summary>
    ''' Totals are kept per team, role (1 to 5) and slot (1 to 4) in an Object array. Entries start
    ''' as Nothing, and late-bound += treats Nothing as 0. Team must be below glTeamsDB.Count, or
    ''' the indexing throws.
    ''' </summary>
    Sub ExportPitcherRoles(ByVal iYear As Integer)
        glYear = Format(iYear, "")
        LoadSaveSeason(True, False)
        Dim TRoles(glTeamsDB.Count - 1, 5, 4) As Object
        For i = 1 To glPitchersDB.Count - 1
            With glPitchersDB(i)
                Dim inRelIP As Integer = 0, inRelC As Integer = 0
                ' For a pitcher with Real_T(4) = 10, Real_T(8) = 450 and GetRelIP = 30: 150 - 30 =
                ' 120 goes to role 1 slot 1 and role 1 slot 2 gets 1. If Relief > 0 and the role
                ' is 3, role 3 slots 1 to 4 get 30, 1, 30 and 1. Slots 3 and 4 therefore count
                ' only the relief share of pitchers who also have Real_T(4) > 0.
                If .Stats.Real_T(4) > 0 Then
                    inRelIP = Display_Draft_Roster.GetRelIP(CInt(.Stats.Real_T(4)), .Start, .Stats.Real_T(8))
                    If inRelIP < 0 Then inRelIP = 0
                    Dim inROut As Integer = CInt((.Stats.Real_T(8) / 3) - inRelIP)
                    TRoles(.Team, 1, 1) += inROut
                    TRoles(.Team, 1, 2) += 1
                    If inRelIP > 0 And .Relief > 0 Then
                        inRelC = fGetPitcherRole(i)
                        TRoles(.Team, inRelC, 1) += inRelIP
                        TRoles(.Team, inRelC, 2) += 1
                        TRoles(.Team, inRelC, 3) += inRelIP
                        TRoles(.Team, inRelC, 4) += 1
                    End If
                Else
                    inRelIP = CInt((.Stats.Real_T(8) / 3))
                    inRelC = fGetPitcherRole(i)
                    TRoles(.Team, inRelC, 1) += inRelIP
                    TRoles(.Team, inRelC, 2) += 1
                End If
            End With
        Next
        Dim fs As New System.IO.FileStream(glUserPath & "Seasons\" & glYear & "\test\Roles.txt", IO.FileMode.Append, IO.FileAccess.Write)
        Dim sw As System.IO.StreamWriter = New System.IO.StreamWriter(fs)
        ' Writes 20 values per team (roles 1 to 5, slots 1 to 4). Row and slot 0 are never
        ' written, and the file is appended to.
        For j = 1 To glTeamsDB.Count - 1
            Dim strLine As String = glTeamsDB(j).Name & ","
            For i = 1 To 5
                For k = 1 To 4
                    strLine = strLine & Format(TRoles(j, i, k), "") & ","
                Next
            Next
            sw.WriteLine(strLine)
        Next
        sw.Close()
        fs.Close()

        sw = Nothing : fs = Nothing

    End Sub
    ''' <summary>
    ''' DraftVersion acts as a run-once flag. Draft.re4 is deleted from every listed season, and the
    ''' flag is then saved as 1, so later calls return immediately.
    ''' </summary>
    Sub ClearDraft()
        If glUserOptions.DraftVersion = 1 Then
            Exit Sub
        End If
        For i = 0 To glSeasons.Count - 1
            Dim strSub As String = glUserPath & "seasons\" & Trim(glSeasons(i)) & "\"
            KillFile(strSub & "Draft.re4")
        Next
        glUserOptions.DraftVersion = 1
        SaveUserOptions()
    End Sub
    ''' <summary>
    ''' Each season's SeasonOptions.xml is loaded, and only when a stored count differs from
    ''' glData's are the season's binaries loaded. Then only the stale parts are recomputed, the
    ''' count is stamped and all four files are saved. For example, stored WARCount 102 against 103
    ''' runs only GetWAR, and the next call skips that season.
    ''' </summary>
    Sub SetClosersAcrossAllSeasons()
        For i = 0 To glSeasons.Count - 1
            glYear = glSeasons(i)
            Dim strSub As String = glUserPath & "seasons\" & Trim(glYear) & "\"

            LSxml(glSeasonOptions, strSub & "SeasonOptions.xml", True)
            Dim blResave As Boolean = False
            If glSeasonOptions.CloserCount <> glData.CloserCount Then blResave = True
            If glSeasonOptions.WARCount <> glData.WARCount Then blResave = True
            If glSeasonOptions.PVCount <> glData.PVCount Then blResave = True
            If blResave = True Then
                LSBinary(glBattersDB, strSub & "Batters.re4", True)
                LSBinary(glPitchersDB, strSub & "Pitchers.re4", True)
                LSBinary(glTeamsDB, strSub & "Teams.re4", True)


                ' When several parts are stale they run in this order: closer usage, then WAR,
                ' then PV, all on the same loaded collections before one save.
                If glSeasonOptions.CloserCount <> glData.CloserCount Then

                    SetCloserUsage()
                    glSeasonOptions.CloserCount = glData.CloserCount
                End If

                If glSeasonOptions.WARCount <> glData.WARCount Then
                    GetWAR()
                    glSeasonOptions.WARCount = glData.WARCount
                End If

                If glSeasonOptions.PVCount <> glData.PVCount Then
                    SetPV()
                    glSeasonOptions.PVCount = glData.PVCount
                End If


                ' All four files are saved together, so the new counts are written only alongside
                ' the data that was recomputed for them.
                LSBinary(glBattersDB, strSub & "Batters.re4", False)
                LSxml(glSeasonOptions, strSub & "SeasonOptions.xml", False)
                LSBinary(glPitchersDB, strSub & "Pitchers.re4", False)
                LSBinary(glTeamsDB, strSub & "Teams.re4", False)


            End If


        Next
    End Sub
    ''' <summary>
    ''' Template.txt is deleted once and then appended to for every team of every season. Each line
    ''' holds name, year and the two entries of each of ForeColour, BackColour and HighColour, in
    ''' that order. The file is opened and closed for every line.
    ''' </summary>
    Sub ExportTemplate()
        If IO.File.Exists(glUserPath & "Template.txt") Then
            Kill(glUserPath & "Template.txt")
        End If
        For i = 0 To glSeasons.Count - 1
            glYear = glSeasons(i)
            Create_Exhibition.LoadSeasonTeams(glYear)
            For j = 1 To glTeamsDB.Count - 1
                Dim StrTemp As String = glTeamsDB(j).Name & "," & glTeamsDB(j).Year & "," & glTeamsDB(j).ForeColour(0) & "," & glTeamsDB(j).ForeColour(1) & "," & glTeamsDB(j).BackColour(0) & "," & glTeamsDB(j).BackColour(1) & "," & glTeamsDB(j).HighColour(0) & "," & glTeamsDB(j).HighColour(1)
                Dim fs As New System.IO.FileStream(glUserPath & "Template.txt", IO.FileMode.Append, IO.FileAccess.Write)
                Dim sw As System.IO.StreamWriter = New System.IO.StreamWriter(fs)
                sw.WriteLine(StrTemp)
                sw.Close()
                fs.Close()
                sw = Nothing : fs = Nothing
            Next
        Next
    End Sub
    ''' <summary>
    ''' Only the season whose name equals sYear is exported. Each UID record's team is the first
    ''' nonzero entry of ReverseID_BT(0..5). Exactly one nonzero entry writes that team's sName,
    ''' while zero or several write "2TM".
    ''' </summary>
    Sub ExportForWAR(ByVal sYear As String)
        For i2 = 0 To m_Def_Globals.glSeasons.Count - 1
            m_Def_Globals.glYear = m_Def_Globals.glSeasons(i2)
            If glYear = sYear Then
                Dim sDir As String = Library_AllProjects.glUserPath & "seasons\" & Trim(glYear) & "\"
                LSBinary(m_Def_Globals.glUIDDB, sDir & "UID.re4", True)
                LSBinary(m_Def_Globals.glTeamsDB, sDir & "Teams.re4", True)

                For i = 1 To m_Def_Globals.glUIDDB.Count - 1
                    Dim inTeamCount As Integer = 0
                    Dim inTeam As Integer = 0
                    For j = 0 To 5
                        If m_Def_Globals.glUIDDB(i).ReverseID_BT(j) > 0 Then
                            If inTeam = 0 Then inTeam = m_Def_Globals.glUIDDB(i).ReverseID_BT(j)
                            inTeamCount += 1
                        End If
                    Next
                    Dim strLine As String = m_Def_Globals.glUIDDB(i).cName & "," & m_Def_Globals.glUIDDB(i).sName & "," & m_Def_Globals.glUIDDB(i).Year & "," & m_Def_Globals.glUIDDB(i).UID
                    If inTeamCount = 1 Then
                        strLine = strLine & "," & m_Def_Globals.glTeamsDB(inTeam).sName
                    Else
                        strLine &= ",2TM"
                    End If
                    ' Lines are appended to a file named after each record's own Year under
                    ' WAR-Seasons, not after the season folder being read.
                    sYear = m_Def_Globals.glUIDDB(i).Year
                    Dim fs As New System.IO.FileStream(Library_AllProjects.glUserPath & "WAR-Seasons\" & sYear & ".txt", IO.FileMode.Append, IO.FileAccess.Write)
                    Dim sw As System.IO.StreamWriter = New System.IO.StreamWriter(fs)
                    sw.WriteLine(strLine)
                    sw.Close()
                    fs.Close()

                    sw = Nothing : fs = Nothing
                Next

            End If
        Next
    End Sub

    ''' <summary>
    ''' The single-pass loop always loads the season named by glData.Year. sYear only names the
    ''' Lineup file that is deleted first, while lines go to files named after each batter's Year
    ''' under the install folder, so files for other years keep growing.
    ''' </summary>
    Sub ExportForStarts(ByVal sYear As String)

        For i = 0 To 0
            m_Def_Globals.glYear = m_Def_Globals.glData.Year
            Dim sDir As String = Library_AllProjects.glUserPath & "seasons\" & Trim(m_Def_Globals.glYear) & "\"
            LSBinary(m_Def_Globals.glBattersDB, sDir & "Batters.re4", True)

            If IO.File.Exists(Library_AllProjects.glPath & "Data\Lineup\" & sYear & ".txt") Then
                Kill(Library_AllProjects.glPath & "Data\Lineup\" & sYear & ".txt")
            End If
            ' For each record, all records with the same UIDS and Year, itself included, are
            ' summed. A player with two records, for example with LineupG(0, 0) of 3 and 5, gets
            ' two identical lines each carrying 8. The scan is quadratic in the number of batters.
            For i2 = 1 To m_Def_Globals.glBattersDB.Count - 1
                Dim strUIDS As String = m_Def_Globals.glBattersDB(i2).UIDS
                Dim inYear As Integer = m_Def_Globals.glBattersDB(i2).Year
                Dim inLineupG(10, 2), inLineup(9, 2) As Integer
                For j = 1 To m_Def_Globals.glBattersDB.Count - 1
                    If m_Def_Globals.glBattersDB(j).UIDS = strUIDS Then
                        If m_Def_Globals.glBattersDB(j).Year = inYear Then
                            For k1 = 0 To 10
                                For k2 = 0 To 2
                                    inLineupG(k1, k2) += m_Def_Globals.glBattersDB(j).Stats.LineupG(k1, k2)
                                Next
                            Next
                            For k1 = 0 To 9
                                For k2 = 0 To 2
                                    inLineup(k1, k2) += m_Def_Globals.glBattersDB(j).Stats.Lineup(k1, k2)
                                Next
                            Next
                        End If
                    End If
                Next
                Dim fs As New System.IO.FileStream(Library_AllProjects.glPath & "Data\Lineup\" & Format(inYear, "") & ".txt", IO.FileMode.Append, IO.FileAccess.Write)
                Dim sw As System.IO.StreamWriter = New System.IO.StreamWriter(fs)
                ' Each line is UIDS and year, then 33 LineupG values and 30 Lineup values, with
                ' the first index in the outer loop.
                Dim strLine As String = strUIDS & "," & inYear
                For k1 = 0 To 10
                    For k2 = 0 To 2
                        strLine &= "," & Format(inLineupG(k1, k2), "")
                    Next
                Next
                For k1 = 0 To 9
                    For k2 = 0 To 2
                        strLine &= "," & Format(inLineup(k1, k2), "")
                    Next
                Next
                sw.WriteLine(strLine)
                sw.Close()
                fs.Close()

                sw = Nothing : fs = Nothing
            Next
        Next
    End Sub

End Module
