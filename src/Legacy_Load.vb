' Fills global lookup tables from fixed-layout text files under glPath, and turns some older text
' files into XML through SerializeXml. Each loader opens its file with OpenOrCreate and read
' access, so a missing file is created empty rather than raising an error. It then reads either a
' fixed count of lines or until end of stream, and splits each line by character position, comma
' or "#". CreateGraphicsPack copies player, park, logo and manager pictures from the user's
' pictures folders into a GraphicPacks tree for glYear, and then calls ZipGraphicsFile to zip that
' tree. glPath, glUserPath, glYear and the target arrays and collections must be set up before
' these routines run.
Imports System.IO
Imports System.Collections.ObjectModel
Imports Ionic.Zip

Module Legacy_Load
    Public Sub LegacyLoadTBC()
        Dim fs As FileStream
        Dim sr As StreamReader
        ' Each line of TBC.dat becomes one entry of glTBC, in file order. The whole list is then
        ' passed to LSBinary with the .re4 path and False.
        fs = New FileStream(glPath & "Data\TBC.dat", FileMode.OpenOrCreate, FileAccess.Read)
        sr = New StreamReader(fs)

        ' Clearing first means a second call replaces the list instead of appending to it.
        glTBC.Clear()
        While Not sr.EndOfStream
            glTBC.Add(sr.ReadLine)
        End While
        sr.Close()
        fs.Close()
        LSBinary(glTBC, glPath & "data\TBC.re4", False)
    End Sub
    Public Sub LegacyLoadBio()
        Dim File As String
        Dim fs As FileStream
        Dim sr As StreamReader
        Dim stxline As String
        Dim data() As String
        Dim bio As c_Bio
        Dim x As ObservableCollection(Of c_Bio)

        ' Every file in data\bio with the .net extension is converted to an XML file of the same
        ' base name.
        File = Dir(glPath & "data\bio\*.net")

        ' Dir with a pattern starts the listing, and Dir() with no argument moves to the next
        ' match. The "" end marker is checked before the body runs.
        Do While File <> ""
            fs = New FileStream(glPath & "Data\bio\" & File, FileMode.OpenOrCreate, FileAccess.Read)
            sr = New StreamReader(fs)
            ' A fresh collection per input file keeps each file's records in its own XML output.
            x = New ObservableCollection(Of c_Bio)
            Do
                stxline = sr.ReadLine
                ' A record is one line of 15 "#"-separated fields, read at fixed indexes 0 to 14.
                ' Text fields are trimmed. Numeric fields go through Val, which reads leading
                ' digits and gives 0 for text that does not start with a number, so "6#" style
                ' junk becomes 6 and "abc" becomes 0.
                data = Split(stxline, "#")
                bio = New c_Bio
                With bio
                    .b_City = Trim(data(0))
                    .b_Country = Trim(data(1))
                    .b_Day = Val(data(2))
                    .b_Month = Val(data(3))
                    .b_State = Trim(data(4))
                    .b_Year = Val(data(5))
                    .d_Day = Val(data(6))
                    .d_Month = Val(data(7))
                    .d_Year = Val(data(8))
                    .p_Bats = Trim(data(9))
                    .p_Height = Val(data(10))
                    .p_Nickname = Trim(data(11))
                    .p_Throws = Trim(data(12))
                    .p_Weight = Val(data(13))
                    .UID = Trim(data(14))
                End With
                x.Add(bio)

            Loop Until sr.EndOfStream

            sr.Close()
            fs.Close()


            ' Only the first 8 characters of the input name are kept. For example, "ab123456.net"
            ' becomes "ab123456.xml", while "players1999.net" becomes "players1.xml".
            SerializeXml(x, glPath & "Data\bio\" & Left(File, 8) & ".xml")


            File = Dir()
        Loop
    End Sub

    ''' <summary>
    ''' Reads 33 lines (3 hand values times 11 die1 values), each holding 10 two-character numbers,
    ''' so glBunt must accept indexes up to (3, 11, 10).
    ''' </summary>
    Public Sub LoadBunt()

        Dim fs As FileStream
        Dim sr As StreamReader
        Dim stx As String
        fs = New FileStream(glPath & "Data\Bunt.dat", FileMode.OpenOrCreate, FileAccess.Read)
        sr = New StreamReader(fs)
        For hand = 1 To 3
            For die1 = 1 To 11
                stx = sr.ReadLine
                For die2 = 1 To 10
                    ' Field die2 starts at character 1 + (die2 - 1) * 2. For die2 = 3 that is
                    ' Mid(stx, 5, 2), the 5th and 6th characters, so "010203..." gives 3. A short
                    ' or missing line yields "" and Val turns that into 0.
                    glBunt(hand, die1, die2) = Val(Mid(stx, 1 + (die2 - 1) * 2, 2))
                Next
            Next
        Next
        sr.Close()
        fs.Close()
    End Sub
    ''' <summary>
    ''' Reads exactly 8 lines of at least 4 comma-separated values into rows 1 to 8 and columns 0 to
    ''' 3 of glAIBands.
    ''' </summary>
    Public Sub LoadAIBands()
        Dim fs As FileStream
        Dim sr As StreamReader
        Dim stx() As String
        fs = New FileStream(glPath & "Data\AI\AIBands.txt", FileMode.OpenOrCreate, FileAccess.Read)
        sr = New StreamReader(fs)
        For i = 1 To 8
            stx = Split(sr.ReadLine, ",")
            For k = 0 To 3
                ' The text is assigned without Val, so any conversion is left to the element type
                ' of glAIBands.
                glAIBands(i, k) = stx(k)
            Next
        Next
        sr.Close()
        fs.Close()
        sr.Dispose()
        fs.Dispose()

    End Sub
    ''' <summary>
    ''' Reads 15 lines of 24 comma-separated values. Field b - 1 goes to column b, so columns 1 to
    ''' 24 are filled and column 0 is left untouched.
    ''' </summary>
    Public Sub LoadRaftTables()
        Dim fs As FileStream
        Dim sr As StreamReader
        Dim stx() As String
        fs = New FileStream(glPath & "Data\Cols.txt", FileMode.OpenOrCreate, FileAccess.Read)
        sr = New StreamReader(fs)
        For a = 1 To 15
            stx = Split(sr.ReadLine, ",")
            For b = 1 To 24
                glRaftTables(a, b) = stx(b - 1)
            Next
        Next

        sr.Close()
        fs.Close()
        sr.Dispose()
        fs.Dispose()

    End Sub
    Public Sub LoadTemplates()
        Dim fs As FileStream
        Dim sr As StreamReader
        Dim stx() As String

        fs = New FileStream(glPath & "Data\Template.txt", FileMode.OpenOrCreate, FileAccess.Read)
        sr = New StreamReader(fs)
        ' Index 0 holds an empty placeholder, so the first line of the file lands at index 1 and
        ' template numbers match their position in the list.
        glTemplate.Clear()
        glTemplate.Add(New c_Template)
        Do
            ' Line layout is team, year, then two Fore values and two Back values, with the last
            ' five read through Val.
            stx = Split(sr.ReadLine, ",")
            ' Each line appends a new entry and then fills it through Count - 1, which is always
            ' the entry just added.
            glTemplate.Add(New c_Template)
            glTemplate(glTemplate.Count - 1).Team = stx(0)
            glTemplate(glTemplate.Count - 1).Year = Val(stx(1))
            glTemplate(glTemplate.Count - 1).Fore(0) = Val(stx(2))
            glTemplate(glTemplate.Count - 1).Fore(1) = Val(stx(3))
            glTemplate(glTemplate.Count - 1).Back(0) = Val(stx(4))
            glTemplate(glTemplate.Count - 1).Back(1) = Val(stx(5))
        Loop Until sr.EndOfStream
        sr.Close()
        fs.Close()
        sr.Dispose()
        fs.Dispose()
    End Sub

    Public Sub LoadErrorAdj()
        Dim fs As FileStream
        Dim sr As StreamReader
        Dim stx() As String
        fs = New FileStream(glPath & "Data\ErrorAdjust.txt", FileMode.OpenOrCreate, FileAccess.Read)
        sr = New StreamReader(fs)
        ' Reads 36 lines of 3 comma-separated values into columns 1 to 3 of glErrorAdjust,
        ' shifting each field index up by one.
        For a = 1 To 36
            stx = Split(sr.ReadLine, ",")
            For b = 0 To 2
                glErrorAdjust(a, b + 1) = stx(b)
            Next
        Next

        sr.Close()
        fs.Close()
        sr.Dispose()
        fs.Dispose()

    End Sub


    ''' <summary>
    ''' Converts 24 named description files from line-based .dat into XML collections of strings,
    ''' one file per name chosen by the Select Case below.
    ''' </summary>
    Public Sub ConvertINIFIles()
        Dim fs As FileStream
        Dim sr As StreamReader
        Dim name As String = ""
        Dim datax As String

        Dim x As Collection(Of String)

        For i = 1 To 24
            Select Case i
                Case 1
                    name = "Column1"
                Case 2
                    name = "Column2"
                Case 3
                    name = "Column3"
                Case 4
                    name = "Column4"
                Case 5
                    name = "Column5"
                Case 6
                    name = "Column6"
                Case 7
                    name = "Advance"

                Case 8
                    name = "BPE"
                Case 9
                    name = "Bunt"
                Case 10
                    name = "Column4Back"
                Case 11
                    name = "Column4HW"
                Case 12
                    name = "Column4IN"
                Case 13
                    name = "General"
                Case 14
                    name = "HitandRun"
                Case 15
                    name = "RarePlay000"
                Case 16
                    name = "RarePlay100"
                Case 17
                    name = "RarePlay010"
                Case 18
                    name = "RarePlay001"
                Case 19
                    name = "RarePlay110"
                Case 20
                    name = "RarePlay011"
                Case 21
                    name = "RarePlay101"
                Case 22
                    name = "RarePlay111"

                Case 23
                    name = "Steal"
                Case 24
                    name = "TBC"
            End Select


            x = New Collection(Of String)
            ' The normal Descriptions file is always opened first, which also creates it empty if
            ' missing, even when the hidden set is chosen next.
            fs = New FileStream(glPath & "Descriptions\" & name & ".dat", FileMode.OpenOrCreate, FileAccess.Read)

            ' With HiddenGE set, the lines come from Descriptions_Hidden instead, but the XML
            ' below is still written into Descriptions.
            If glUserOptions.HiddenGE = True Then
                fs.Close()
                fs = New FileStream(glPath & "Descriptions_Hidden\" & name & ".dat", FileMode.OpenOrCreate, FileAccess.Read)
            End If
            sr = New StreamReader(fs)
            While Not sr.EndOfStream
                datax = sr.ReadLine
                ' Blank lines are skipped, so the XML collection holds only non-empty lines.
                If datax <> "" Then
                    x.Add(datax)
                End If
            End While
            sr.Close()
            fs.Close()
            SerializeXml(x, glPath & "Descriptions\" & name & ".xml")
        Next
    End Sub
    Public Sub CopyPlayerPics()
    End Sub
    Public Sub CreateGraphicsPack()
        ' Turns the default-photo option off for the rest of the session before any picture
        ' lookups run.
        glUserOptions.DefaultPhoto = False
        ' "2030" is remapped to "RAFT". That changes the target folder name and also skips the
        ' park copying below, which only runs when glYear is not "RAFT".
        If glYear = "2030" Then
            glYear = "RAFT"
        End If
        CreateDir(glUserPath & "GraphicPacks\")
        CreateDir(glUserPath & "GraphicPacks\" & glYear & "\Players")
        CreateDir(glUserPath & "GraphicPacks\" & glYear & "\Logos")
        CreateDir(glUserPath & "GraphicPacks\" & glYear & "\Managers")
        CreateDir(glUserPath & "GraphicPacks\" & glYear & "\Parks")
        CreateDir(glUserPath & "GraphicPacks\" & glYear & "\Parks\Entrances")
        CreateDir(glUserPath & "GraphicPacks\" & glYear & "\Parks\Cards")
        CreateDir(glUserPath & "GraphicPacks\" & glYear & "\Parks\Background")
        ' Names of at most four characters, such as "1977" or "RAFT", keep all players in
        ' Players\<glYear>. Longer names get one subfolder per batter year, created inside the
        ' loop.
        If Len(glYear) < 5 Then
            CreateDir(glUserPath & "GraphicPacks\" & glYear & "\Players\" & glYear)
        End If


        ' Starts at 1, so entry 0 of glBattersDB is never copied.
        For b = 1 To glBattersDB.Count - 1

            Dim pPic As String
            pPic = fGetPPic(glBattersDB(b).UID, glBattersDB(b).Team)

            If pPic <> "" Then
                Dim path As String

                path = pPic

                ' The target path is built by swapping the pictures\players prefix for the pack
                ' folder. Replace is case-sensitive here, so a source path that differs in case is
                ' left unchanged. Example with glUserPath "C:\U\" and glYear "1977":
                ' "C:\U\pictures\players\abc.jpg" and "C:\U\pictures\players\1977\abc.jpg" both
                ' become "C:\U\GraphicPacks\1977\players\1977\abc.jpg".
                If Len(glYear) > 4 Then
                    CreateDir(glUserPath & "GraphicPacks\" & glYear & "\Players\" & glBattersDB(b).Year)
                    If InStr(pPic, "\" & glBattersDB(b).Year) > 0 Then
                        path = Replace(pPic, glUserPath & "pictures\players\" & glBattersDB(b).Year, (glUserPath & "GraphicPacks\" & glYear & "\players\" & glBattersDB(b).Year))
                    Else
                        path = Replace(pPic, glUserPath & "pictures\players", (glUserPath & "GraphicPacks\" & glYear & "\players\" & glBattersDB(b).Year))
                    End If
                Else
                    If InStr(pPic, "\" & glYear) > 0 Then
                        path = Replace(pPic, glUserPath & "pictures\players\" & glYear, (glUserPath & "GraphicPacks\" & glYear & "\players\" & glYear))

                    Else
                        path = Replace(pPic, glUserPath & "pictures\players", (glUserPath & "GraphicPacks\" & glYear & "\players\" & glYear))
                    End If
                End If
                ' Existing copies are kept, so running the pack again only adds missing pictures
                ' and does not hit File.Copy's overwrite error.
                If Not IO.File.Exists(path) Then
                    IO.File.Copy(pPic, path)
                End If
            End If
            DoEvents()
        Next


        For i = 1 To glTeamsDB.Count - 1
            Dim temp As String
            Dim file As String
            Dim path As String
            If glYear <> "RAFT" Then


                ' Every jpg in the parks folders whose name starts with the team's first park name
                ' is copied. The same pattern is reused for the entrances, cards and background
                ' folders.
                file = glParkDB(glTeamsDB(i).Park).PName(0) & "*.jpg"
                path = (glUserPath & "pictures\Parks")
                Dim di As New IO.DirectoryInfo(path)
                Dim l As Integer = di.GetFiles(file).Length
                If l > 0 Then
                    Dim aryFi As IO.FileInfo() = di.GetFiles(glParkDB(glTeamsDB(i).Park).PName(0) & "*.jpg")
                    Dim fiTemp As IO.FileInfo
                    For Each fiTemp In aryFi
                        If Not IO.File.Exists(glUserPath & "GraphicPacks\" & glYear & "\Parks\" & fiTemp.Name) Then
                            IO.File.Copy(fiTemp.FullName, glUserPath & "GraphicPacks\" & glYear & "\Parks\" & fiTemp.Name)
                        End If
                    Next fiTemp
                End If

                path = (glUserPath & "pictures\parks\entrances")
                di = New IO.DirectoryInfo(path)
                l = di.GetFiles(file).Length
                If l > 0 Then
                    Dim aryFi As IO.FileInfo() = di.GetFiles(glParkDB(glTeamsDB(i).Park).PName(0) & "*.jpg")
                    Dim fiTemp As IO.FileInfo
                    For Each fiTemp In aryFi
                        If Not IO.File.Exists(glUserPath & "GraphicPacks\" & glYear & "\Parks\entrances\" & fiTemp.Name) Then
                            IO.File.Copy(fiTemp.FullName, glUserPath & "GraphicPacks\" & glYear & "\Parks\entrances\" & fiTemp.Name)
                        End If
                    Next fiTemp
                End If

                path = (glUserPath & "pictures\parks\cards")
                di = New IO.DirectoryInfo(path)
                l = di.GetFiles(file).Length
                If l > 0 Then
                    Dim aryFi As IO.FileInfo() = di.GetFiles(glParkDB(glTeamsDB(i).Park).PName(0) & "*.jpg")
                    Dim fiTemp As IO.FileInfo
                    For Each fiTemp In aryFi
                        If Not IO.File.Exists(glUserPath & "GraphicPacks\" & glYear & "\Parks\cards\" & fiTemp.Name) Then
                            IO.File.Copy(fiTemp.FullName, glUserPath & "GraphicPacks\" & glYear & "\Parks\cards\" & fiTemp.Name)
                        End If
                    Next fiTemp
                End If

                path = (glUserPath & "pictures\parks\background")
                di = New IO.DirectoryInfo(path)
                l = di.GetFiles(file).Length
                If l > 0 Then
                    Dim aryFi As IO.FileInfo() = di.GetFiles(glParkDB(glTeamsDB(i).Park).PName(0) & "*.jpg")
                    Dim fiTemp As IO.FileInfo
                    For Each fiTemp In aryFi
                        If Not IO.File.Exists(glUserPath & "GraphicPacks\" & glYear & "\Parks\background\" & fiTemp.Name) Then
                            IO.File.Copy(fiTemp.FullName, glUserPath & "GraphicPacks\" & glYear & "\Parks\background\" & fiTemp.Name)
                        End If
                    Next fiTemp
                End If
            End If
            ' fGetTeamLogo returns a file name relative to pictures\Logos, and an empty result
            ' means nothing is copied.
            temp = fGetTeamLogo(i, "")
            Dim x As String
            x = temp
            If temp <> "" Then
                If Not IO.File.Exists(glUserPath & "GraphicPacks\" & glYear & "\Logos\" & x) Then
                    IO.File.Copy(glUserPath & "pictures\Logos\" & temp, glUserPath & "GraphicPacks\" & glYear & "\Logos\" & x)
                End If
            End If


            ' Each team can list up to three managers in slots 1 to 3. Empty slots are skipped,
            ' and a manager with no picture found is only written to the debug output.
            For m = 1 To 3
                Dim mgr As String
                mgr = glTeamsDB(i).Manager(m)
                If mgr <> "" Then
                    temp = fGetManagerPicture(mgr, glTeamsDB(i).sName)
                    If temp <> "" Then
                        If Not IO.File.Exists(glUserPath & "GraphicPacks\" & glYear & "\managers\" & temp) Then
                            IO.File.Copy(glUserPath & "pictures\managers\" & temp, glUserPath & "GraphicPacks\" & glYear & "\managers\" & temp)
                        End If
                    Else
                        Debug.Print(mgr & "," & glTeamsDB(i).sName)
                    End If
                End If
            Next


            DoEvents()

        Next
        ' Zipping runs only after every copy above has finished, so the archive holds the complete
        ' pack.
        ZipGraphicsFile()

    End Sub
    Public Sub ZipGraphicsFile()
        Dim ErrMessage As String
        ErrMessage = glUserPath & "GraphicPacks\" & glYear

        Dim status As Boolean = False
        Dim errcount As Integer
        ' Retries the whole zip up to 50 times with no pause between attempts. Any exception
        ' counts as one failure, and the message appears only after all attempts fail. errcount
        ' starts at 0 by default.
        Do
            status = True
            Try
                Using zip1 As ZipFile = New ZipFile()


                    zip1.AddDirectory(glUserPath & "GraphicPacks\" & glYear)

                    ' The archive is saved beside the pack folder rather than inside it, so it is
                    ' never added to itself on a later run.
                    zip1.Save(glUserPath & "GraphicPacks\" & glYear & "_graphics.zip")
                End Using
            Catch ex As Exception
                status = False
                errcount = errcount + 1

            End Try
        Loop Until status = True Or errcount = 50
        If status = False Then
            MsgBox("Cannot Backup File")
        End If


    End Sub
End Module
