Option Strict Off
Imports System.Runtime.Serialization
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Threading
Imports System.Globalization
Imports System.IO
Imports System.IO.Ports
Imports System.Xml
Imports System.Xml.Serialization
Imports System.Reflection
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Media
Imports System.Windows.Media.Imaging
Imports Un4seen.Bass

''' <summary>
''' Shared helpers used across the program. They scale sizes and fonts to the main window, sort team
''' and park indexes, build icon images, load and save objects as XML or binary files, and run the
''' save-and-return-to-menu sequence after a game.
''' </summary>
Module Library_AllProjects
    ''' <summary>
    ''' One generator created when the module loads, so every caller draws from the same random
    ''' sequence.
    ''' </summary>
    Public glRG As MTRandom = New MTRandom(True)
    ''' <summary>
    ''' Base folder for resources: GetYesNo and AddIcon append "pictures\" straight onto it, while
    ''' LoadBass appends "\Bass\...".
    ''' </summary>
    Public glPath As String
    ''' <summary>
    ''' LSxml treats any file whose path contains this folder as user data and may keep it as a
    ''' binary .dat file instead of XML.
    ''' </summary>
    Public glUserPath As String
    ''' <summary>
    ''' Set by LoadBass from the result of BASS_Init; UnLoadBass frees the library only when this is
    ''' True.
    ''' </summary>
    Public glSoundOK As Boolean

    ''' <summary>
    ''' Scales a thickness from a 1080-pixel-high layout to the window's current height, rounded by
    ''' CInt. For example, 3 at a height of 720 gives 2, and 1 at 540 gives 0.5, which rounds to 0
    ''' and is raised to the floor of 1.
    ''' </summary>
    Function GetThickness(iThick As Double) As Double
        GetThickness = CInt(iThick / 1080 * glSeasonW.ActualHeight)
        If GetThickness < 1 Then GetThickness = 1
    End Function
    ''' <summary>
    ''' Plural suffix: returns "s" for every count except exactly 1, so 0 gives "s".
    ''' </summary>
    Function fGetS1(sS As Integer) As String
        fGetS1 = ""
        If sS <> 1 Then fGetS1 = "s"
    End Function
    ''' <summary>
    ''' Maps fGetDay's result for the schedule date, 1 to 7, onto Sunday to Saturday; any other
    ''' value leaves the empty string.
    ''' </summary>
    Function fGetDayString(sSched As c_ScheduleDB) As String
        fGetDayString = ""
        Select Case fGetDay(sSched.Day, sSched.Month, sSched.Year)
            Case 1
                fGetDayString = "Sunday"
            Case 2
                fGetDayString = "Monday"
            Case 3
                fGetDayString = "Tuesday"
            Case 4
                fGetDayString = "Wednesday"
            Case 5
                fGetDayString = "Thursday"
            Case 6
                fGetDayString = "Friday"
            Case 7
                fGetDayString = "Saturday"
        End Select
    End Function
    ''' <summary>
    ''' Builds a fresh Image of pictures\Yes.jpg or pictures\No.jpg, sized as a square 95% of one
    ''' fortieth of the window height. At a height of 800 that is 800 / 40 * 0.95 = 19 pixels.
    ''' </summary>
    Function GetYesNo(bYes As Boolean) As Image
        Dim im As Image
        Dim Pic As String = "No"
        If bYes Then Pic = "Yes"
        Dim bitmap As New BitmapImage(New Uri(glPath & "pictures\" & Pic & ".jpg"))
        im = New Image
        im.Source = bitmap
        ' The image is not in the visual tree yet, so FindResource falls back to application-level
        ' resources; if the "DisplayImage" key is missing, it throws.
        im.Style = im.FindResource("DisplayImage")
        im.Margin = New Thickness(1)
        im.Height = (glSeasonW.ActualHeight / 40 * 0.95)
        im.Width = (glSeasonW.ActualHeight / 40 * 0.95)
        GetYesNo = im
        bitmap = Nothing
        im = Nothing
    End Function
    ''' <summary>
    ''' Registers a name in the main window's name scope. If registration throws for any reason,
    ''' such as the name already being taken, the name is unregistered and registered again, so it
    ''' ends up pointing at the new element. A failure on the second attempt propagates to the
    ''' caller.
    ''' </summary>
    Sub RegisterName(name As String, scopedElement As Object)
        Try
            glSeasonW.RegisterName(name, scopedElement)
        Catch error_Renamed As Exception
            glSeasonW.UnregisterName(name)
            glSeasonW.RegisterName(name, scopedElement)
        End Try
    End Sub
    ''' <summary>
    ''' Team display name. When teams span several years (OneYear is False, which SortTeamNames
    ''' decides) and the team's Year is positive, the year is prefixed: in full as "1927 Name", or
    ''' short as the last two digits, "27 Name". A Year of 3000 gets the prefix "AF " instead.
    ''' Otherwise only the trimmed sName is returned.
    ''' </summary>
    Function fGetSNameT(sT As Integer, Optional sFull As Boolean = False) As String
        If glData.OneYear = False And glTeamsDB(sT).Year > 0 Then
            If sFull = True Then
                fGetSNameT = Format(glTeamsDB(sT).Year, "") & " " & Trim(glTeamsDB(sT).sName)
                If glTeamsDB(sT).Year = 3000 Then fGetSNameT = "AF " & Trim(glTeamsDB(sT).sName)
            Else
                fGetSNameT = Right(Format(glTeamsDB(sT).Year, ""), 2) & " " & Trim(glTeamsDB(sT).sName)
                If glTeamsDB(sT).Year = 3000 Then fGetSNameT = "AF " & Trim(glTeamsDB(sT).sName)
            End If
        Else
            fGetSNameT = Trim(glTeamsDB(sT).sName)
        End If
    End Function
    ''' <summary>
    ''' Fills glTeamSort with team indexes, sorted by Year and then by Name, and sets
    ''' glData.OneYear. Index 0 is unused, with teams held in 1 to Count-1. When only slot 0 exists,
    ''' the method returns without touching glTeamSort or OneYear.
    ''' </summary>
    Sub SortTeamNames()
        If glTeamsDB.Count - 1 = 0 Then Exit Sub
        ReDim glTeamSort(glTeamsDB.Count - 1)
        ' OneYear starts True and is cleared as soon as any team's Year differs from team 1's;
        ' fGetSNameT reads it to decide on year prefixes.
        glData.OneYear = True
        Dim Compare As Integer = glTeamsDB(1).Year
        For iTeam = 1 To glTeamsDB.Count - 1
            glTeamSort(iTeam) = iTeam
            If glTeamsDB(iTeam).Year <> Compare Then
                glData.OneYear = False
            End If
        Next iTeam
        Dim Done As Boolean = True
        ' Bubble sort over the index array: each pass swaps adjacent entries that are out of
        ' order, and the loop ends after a pass with no swap. Equal keys are never swapped, so
        ' teams tied on both Year and Name keep their original order.
        Do
            Done = True
            For iTeam = 1 To glTeamsDB.Count - 2
                Dim iSwitch As Boolean = False
                If glTeamsDB(glTeamSort(iTeam)).Year > glTeamsDB(glTeamSort(iTeam + 1)).Year Then iSwitch = True
                If glTeamsDB(glTeamSort(iTeam)).Year = glTeamsDB(glTeamSort(iTeam + 1)).Year Then
                    If glTeamsDB(glTeamSort(iTeam)).Name > glTeamsDB(glTeamSort(iTeam + 1)).Name Then iSwitch = True
                End If
                If iSwitch = True Then
                    Dim Hold As Integer = glTeamSort(iTeam)
                    glTeamSort(iTeam) = glTeamSort(iTeam + 1)
                    glTeamSort(iTeam + 1) = Hold
                    Done = False
                End If
            Next iTeam
        Loop Until Done = True
    End Sub
    ''' <summary>
    ''' Spells out 1 to 20 as words; for example, 3 maps to Parts(2) = "Three". A value outside 1 to
    ''' 20 makes the array index throw. The parameter is untyped, so any value convertible to a
    ''' number is accepted.
    ''' </summary>
    Function GetNumberString(iNO) As String
        Dim Parts() As String
        Parts = Split("One:Two:Three:Four:Five:Six:Seven:Eight:Nine:Ten:Eleven:Twelve:Thirteen:Fourteen:Fifteen:Sixteen:Seventeen:Eighteen:Nineteen:Twenty", ":")
        GetNumberString = Parts(iNO - 1)
    End Function
    ''' <summary>
    ''' Builds glParkSort, slot 0 unused, as the distinct parks in use. Every team's home park is
    ''' added, then every schedule GamePark above 0 not already present, and the list is
    ''' bubble-sorted by each park's first name entry. For example, team parks 3, 5, 3 and a
    ''' scheduled park 7 give the slots 3, 5, 7 before sorting. It finishes by rebuilding the full
    ''' park list.
    ''' </summary>
    Sub SortParkNames()
        If glTeamsDB.Count - 1 = 0 Then Exit Sub
        ReDim glParkSort(0)
        For iTeam = 1 To glTeamsDB.Count - 1
            Dim sP As Integer
            Dim Found As Boolean

            sP = glTeamsDB(iTeam).Park
            Found = False
            ' Linear duplicate check against the entries collected so far; slot 0 is skipped
            ' because it is never filled.
            For i = 1 To UBound(glParkSort)
                If sP = glParkSort(i) Then Found = True : Exit For
            Next i
            If Found = False Then
                ReDim Preserve glParkSort(UBound(glParkSort) + 1)
                glParkSort(UBound(glParkSort)) = sP
            End If
        Next iTeam
        For iG = 1 To glScheduleDB.Count - 1
            ' Schedule park values of 0 or less are ignored; only positive ones can add a park.
            Dim iP As Integer = CInt(glScheduleDB(iG).GamePark)
            If iP > 0 Then
                Dim Found As Boolean = False
                For i = 1 To UBound(glParkSort)
                    If iP = glParkSort(i) Then Found = True : Exit For
                Next i
                If Found = False Then
                    ReDim Preserve glParkSort(UBound(glParkSort) + 1)
                    glParkSort(UBound(glParkSort)) = iP
                End If
            End If
        Next iG
        Dim Done As Boolean = True
        Do
            Done = True
            For iPark = 1 To UBound(glParkSort) - 1
                Dim iSwitch As Boolean = False
                ' Only the first element of PName is compared, and the swap needs a strictly
                ' greater name, so parks with equal first names stay in the order they were
                ' collected.
                If glParkDB(glParkSort(iPark)).PName(0) > glParkDB(glParkSort(iPark + 1)).PName(0) Then iSwitch = True
                If iSwitch Then
                    Dim Hold As Integer = glParkSort(iPark)
                    glParkSort(iPark) = glParkSort(iPark + 1)
                    glParkSort(iPark + 1) = Hold
                    Done = False
                End If
            Next iPark
        Loop Until Done = True
        SortFullParkNames()
    End Sub
    ''' <summary>
    ''' Lists every park index 1 to glParkDB.Count-1 in glParkSortFull, slot 0 unused, sorted by
    ''' Year and then by first name. Unlike glParkSort, it includes parks no team or game uses.
    ''' </summary>
    Sub SortFullParkNames()
        ReDim glParkSortFull(0)
        For iPark = 1 To glParkDB.Count - 1
            ' The array grows one element at a time with ReDim Preserve, so slot k holds park k
            ' before sorting begins.
            ReDim Preserve glParkSortFull(UBound(glParkSortFull) + 1)
            glParkSortFull(UBound(glParkSortFull)) = iPark
        Next iPark

        Dim Done As Boolean = True
        Do
            Done = True
            For iPark = 1 To UBound(glParkSortFull) - 1
                Dim iSwitch As Boolean = False
                Dim iNeedSwitch As Boolean = False
                If glParkDB(glParkSortFull(iPark)).Year > glParkDB(glParkSortFull(iPark + 1)).Year Then iNeedSwitch = True
                If glParkDB(glParkSortFull(iPark)).Year = glParkDB(glParkSortFull(iPark + 1)).Year Then
                    If glParkDB(glParkSortFull(iPark)).PName(0) > glParkDB(glParkSortFull(iPark + 1)).PName(0) Then iNeedSwitch = True
                End If
                If iNeedSwitch Then
                    Dim Hold As Integer = glParkSortFull(iPark)
                    glParkSortFull(iPark) = glParkSortFull(iPark + 1)
                    glParkSortFull(iPark + 1) = Hold
                    Done = False
                End If
            Next iPark
        Loop Until Done = True
    End Sub
    ''' <summary>
    ''' Rebuilds the grid's rows and columns from scratch, discarding any existing definitions. Rows
    ''' are either a fixed pixel height or Auto. With sWidth empty, columns are Auto; otherwise each
    ''' character of sWidth is one column's star weight, so "121" gives 1*, 2*, 1*.
    ''' </summary>
    Sub SetGrid(g As Grid, iRow As Integer, Optional iCol As Integer = 0, Optional Height As Single = 0, Optional sWidth As String = "")
        g.RowDefinitions.Clear()
        g.ColumnDefinitions.Clear()
        For iR = 1 To iRow
            Dim RD As New RowDefinition
            If Height > 0 Then
                RD.Height = New GridLength(Height, GridUnitType.Pixel)
            Else
                RD.Height = New GridLength(1, GridUnitType.Auto)
            End If
            g.RowDefinitions.Add(RD)
            RD = Nothing
        Next iR

        For iCo = 1 To iCol
            Dim cd As New ColumnDefinition
            If sWidth = "" Then
                cd.Width = New GridLength(1, GridUnitType.Auto)
            Else
                ' Only one character is read per column. A column past the end of sWidth, or a
                ' non-digit character, gets Val("") or a non-numeric value of 0, which gives a 0*
                ' column that takes no space.
                cd.Width = New GridLength(Val(Mid$(sWidth, iCo, 1)), GridUnitType.Star)
            End If
            g.ColumnDefinitions.Add(cd)
            cd = Nothing
        Next iCo
    End Sub
    ''' <summary>
    ''' Scales a margin from a 1936-pixel design height to the window height; for example, 20 at a
    ''' height of 968 gives 10.
    ''' </summary>
    Function fGetMargin(iM As Integer) As Integer
        fGetMargin = CInt(iM / 1936 * glSeasonW.ActualHeight)
    End Function
    ''' <summary>
    ''' Recolours only the direct children whose exact type is TextBlock. Text inside nested panels,
    ''' and subclasses of TextBlock, are left alone because the full type names must match exactly.
    ''' </summary>
    Sub SetGridForeColor(g As Grid, iC As Brush)
        With g
            For iG = 0 To .Children.Count - 1
                If .Children(iG).GetType.FullName = GetType(TextBlock).FullName Then
                    Dim myT As TextBlock = CType(.Children(iG), TextBlock)
                    myT.Foreground = iC
                End If
            Next iG
        End With
    End Sub
    ''' <summary>
    ''' Unpacks a colour packed as &amp;HBBGGRR, with red in the low byte. For &amp;HFF8040 this
    ''' gives R = &amp;H40 = 64.
    ''' </summary>
    Function fRGB_R(ByVal Value As Long) As Byte
        fRGB_R = CByte(Value Mod &H100&)
    End Function
    ''' <summary>
    ''' The green byte is the second byte; for &amp;HFF8040, Int(&amp;HFF8040 / 256) = &amp;HFF80,
    ''' and Mod 256 gives &amp;H80 = 128.
    ''' </summary>
    Function fRGB_G(ByVal Value As Long) As Byte
        fRGB_G = CByte(Int(Value / &H100&) Mod &H100&)
    End Function
    ''' <summary>
    ''' The blue byte is the third byte; Mod 256 drops anything above it, so &amp;HFF8040 gives
    ''' &amp;HFF = 255.
    ''' </summary>
    Function fRGB_B(ByVal Value As Long) As Byte
        fRGB_B = CByte(Int(Value / &H100& / &H100&) Mod &H100&)
    End Function
    ''' <summary>
    ''' Loads the native BASS library from the folder matching the process bitness: IntPtr.Size is 4
    ''' in a 32-bit process, 8 in a 64-bit one. A load failure only shows a message and execution
    ''' continues. The default output device (-1) is then initialised at 44100 Hz, and whether that
    ''' worked is recorded in glSoundOK for UnLoadBass.
    ''' </summary>
    Sub LoadBass()
        BassNet.OmitCheckVersion = True
        BassNet.Registration("registration@example.com", "YOUR_BASS_REGISTRATION_KEY")

        If IntPtr.Size = 4 Then
            If Not Bass.LoadMe(glPath & "\Bass\32bit\") Then MsgBox("Could not load 32bit version of Bass")
        Else
            If Not Bass.LoadMe(glPath & "\Bass\64bit\") Then MsgBox("Could not load 64bit version of Bass")
        End If

        glSoundOK = Bass.BASS_Init(-1, 44100, BASSInit.BASS_DEVICE_DEFAULT, IntPtr.Zero)
    End Sub
    ''' <summary>
    ''' Freeing is skipped when BASS_Init failed or was never run, because glSoundOK is still False.
    ''' </summary>
    Sub UnLoadBass()
        If glSoundOK = True Then
            Bass.BASS_Free()
        End If
    End Sub
    ''' <summary>
    ''' Finds the first application window whose Tag equals sName, then shows and focuses it.
    ''' Windows are identified by Tag, not by title or type, and when nothing matches nothing
    ''' happens.
    ''' </summary>
    Sub ShowWindow(sName As String)
        For Each win As Window In Application.Current.Windows
            If win.Tag = sName Then
                win.Visibility = Windows.Visibility.Visible
                win.Focus()
                Exit For
            End If
        Next
    End Sub
    ''' <summary>
    ''' Routes a load (bLoad True) or save through the right serializer. Files outside glUserPath,
    ''' files not ending in "xml", and user files containing "_LU.xml" always use XML. Any other
    ''' user .xml file is kept as a binary twin with the same name and a .dat extension: a load
    ''' prefers the .dat and, the first time, reads the XML and writes the .dat; a save writes only
    ''' the .dat. Obj is ByRef because the deserializers replace it with a new object.
    ''' </summary>
    Sub LSxml(ByRef Obj As Object, sFile As String, bLoad As Boolean)
        Dim bUser As Boolean = False
        If InStr(sFile, glUserPath) > 0 Then bUser = True

        ' The extension test is case-insensitive and uses only the last three characters. A
        ' non-xml file such as "x.dat" outside this branch still goes through the XML serializer.
        If LCase(Right$(sFile, 3)) <> "xml" Or Not bUser Then
            If bLoad Then
                DeSerializeXml(Obj, sFile)
            Else
                SerializeXml(Obj, sFile)
            End If
        Else
            If InStr(sFile, "_LU.xml") > 0 Then
                If bLoad Then
                    DeSerializeXml(Obj, sFile)
                Else
                    SerializeXml(Obj, sFile)
                End If
            Else
                ' Drops the last four characters (".xml"), so glUserPath\teams.xml pairs with
                ' glUserPath\teams.dat.
                Dim sBin As String = Left$(sFile, Len(sFile) - 4)
                If bLoad Then
                    If System.IO.File.Exists(sBin & ".dat") Then
                        DeSerializeBinary(Obj, sBin & ".dat")
                    Else
                        DeSerializeXml(Obj, sFile)
                        ' After the first load from XML, the binary copy is written immediately,
                        ' so later loads read the .dat and ignore edits made to the .xml.
                        SerializeBinary(Obj, sBin & ".dat")
                    End If
                Else
                    SerializeBinary(Obj, sBin & ".dat")
                End If
            End If
        End If
    End Sub
    Sub HideWindow(sName As String)
        For Each win As Window In Application.Current.Windows
            If win.Tag = sName Then
                win.Visibility = Windows.Visibility.Hidden
                Exit For
            End If
        Next
    End Sub
    ''' <summary>
    ''' Writes the object as XML without ever leaving a half-written target. It serializes to a
    ''' randomly named file in the same folder, flushes it to disk, then swaps it in with
    ''' File.Replace, or File.Move when the target is new. IO and access errors delete the temp
    ''' file, wait 100 ms and retry, up to 10 attempts. Any other error shows a message and stops,
    ''' leaving the original file as it was.
    ''' </summary>
    Sub SerializeXml(ByRef sObj As Object, ByVal sFile As String)
        Dim x As New XmlSerializer(sObj.GetType)
        Dim iC As Integer = 0
        Dim sDir As String = Path.GetDirectoryName(sFile)
        ' Path.GetDirectoryName returns an empty string for a bare file name, so the temp file is
        ' placed in the current directory, next to where the relative target resolves.
        If String.IsNullOrWhiteSpace(sDir) Then sDir = Directory.GetCurrentDirectory()
        System.IO.Directory.CreateDirectory(sDir)

        Do
            ' The temp file sits in the target's own folder because File.Replace and File.Move
            ' need both paths on the same volume to swap the file in one step.
            Dim sTmp As String = Path.Combine(sDir, Path.GetRandomFileName())
            Try
                ' CreateNew throws IOException if the random name already exists, which lands in
                ' the retry branch with a new name. WriteThrough and Flush(True) push the data to
                ' disk before the swap.
                Using fs As New FileStream(sTmp, FileMode.CreateNew, FileAccess.Write, FileShare.None, 4096, FileOptions.WriteThrough)
                    x.Serialize(fs, sObj)
                    fs.Flush(True)
                End Using
                If File.Exists(sFile) Then
                    ' No backup file is requested; the final True ignores metadata errors such as
                    ' failing to copy ACLs.
                    File.Replace(sTmp, sFile, Nothing, True)
                Else
                    File.Move(sTmp, sFile)
                End If
                Return
            Catch ex As IOException
                iC += 1
                Try
                    If File.Exists(sTmp) Then File.Delete(sTmp)
                Catch
                End Try
                System.Threading.Thread.Sleep(100)
            Catch ex As UnauthorizedAccessException
                iC += 1
                Try
                    If File.Exists(sTmp) Then File.Delete(sTmp)
                Catch
                End Try
                System.Threading.Thread.Sleep(100)
            Catch ex As Exception
                Try
                    If File.Exists(sTmp) Then File.Delete(sTmp)
                Catch
                End Try
                MsgBox("File Error - " & sFile & vbCrLf & ex.Message)
                Return
            End Try
        Loop While iC < 10
        ' Reached only after 10 IO or access failures in a row.
        MsgBox("File Error - " & sFile)
    End Sub
    ''' <summary>
    ''' Deletes the target with KillFile, then creates it fresh and serializes. Only failures in
    ''' deleting or opening are caught and counted, up to 100 attempts with no pause. The serialize
    ''' call runs in Finally, outside the Catch.
    ''' </summary>
    Sub SerializexmlOld(ByRef sObj As Object, ByVal sFile As String)
        Dim x As New XmlSerializer(sObj.GetType)
        Dim isLoaded As Boolean = False
        Dim iCount As Integer = 0

        Do
            Dim errnotice As Boolean = False
            Dim fStream As FileStream = Nothing
            Try
                KillFile(sFile)
                fStream = New FileStream(sFile, FileMode.Create, FileAccess.Write, FileShare.None)
            Catch ex As Exception
                iCount = iCount + 1 : errnotice = True
            Finally
                If Not errnotice Then isLoaded = True : x.Serialize(fStream, sObj) : fStream.Close()
            End Try
        Loop Until isLoaded = True Or iCount = 100
        If isLoaded = False Then MsgBox("File Error - " & sFile)
    End Sub
    ''' <summary>
    ''' Replaces sObj with the object read from an XML file. A missing file returns at once and
    ''' leaves sObj unchanged, so callers keep whatever they passed in. The serializer is built from
    ''' sObj's runtime type, so sObj must already be an instance of the expected type. The file is
    ''' opened with FileShare.Read so other readers are not blocked; IO and access errors retry 10
    ''' times, 100 ms apart.
    ''' </summary>
    Sub DeSerializeXml(ByRef sObj As Object, ByVal sFile As String)
        If System.IO.File.Exists(sFile) = False Then Exit Sub
        Dim formatter As New XmlSerializer(sObj.GetType)
        Dim iC As Integer = 0
        Do
            Try
                Using fStream As New FileStream(sFile, FileMode.Open, FileAccess.Read, FileShare.Read)
                    sObj = formatter.Deserialize(fStream)
                End Using
                Return
            Catch ex As IOException
                iC += 1
                System.Threading.Thread.Sleep(100)
            Catch ex As UnauthorizedAccessException
                iC += 1
                System.Threading.Thread.Sleep(100)
            Catch ex As Exception
                MsgBox("File Error - " & sFile & vbCrLf & ex.Message)
                Return
            End Try
        Loop While iC < 10
        MsgBox("File Error - " & sFile)
    End Sub
    ''' <summary>
    ''' Opens the file with FileShare.None and retries only a failed open, up to 100 times without
    ''' waiting; deserialization itself runs in Finally.
    ''' </summary>
    Sub DeSerializexmlOld(ByRef sObj As Object, ByVal sFile As String)
        Dim formatter As New XmlSerializer(sObj.GetType)
        Dim isLoaded As Boolean = False
        Dim iCount As Integer = 0
        If System.IO.File.Exists(sFile) = False Then Exit Sub
        Do
            Dim errnotice As Boolean = False
            Dim fStream As FileStream = Nothing
            Try
                fStream = New FileStream(sFile, FileMode.Open, FileAccess.Read, FileShare.None)
            Catch ex As Exception
                iCount = iCount + 1 : errnotice = True
            Finally
                If Not errnotice Then isLoaded = True : sObj = formatter.Deserialize(fStream) : fStream.Close()
            End Try
        Loop Until isLoaded = True Or iCount = 100
        If isLoaded = False Then MsgBox("File Error - " & sFile)
    End Sub
    ''' <summary>
    ''' A load simply delegates to DeSerializeBinary. A save serializes again until the file on disk
    ''' has non-zero length or 100 attempts have been made.
    ''' </summary>
    Sub LSBinary(ByRef Obj As Object, sFile As String, Optional bLoad As Boolean = False)
        If bLoad Then
            DeSerializeBinary(Obj, sFile)
        Else
            Dim fi As System.IO.FileInfo
            Dim iC As Integer = 0
            Do
                iC += 1
                SerializeBinary(Obj, sFile)
                fi = My.Computer.FileSystem.GetFileInfo(sFile)
            Loop Until fi.Length <> 0 Or iC = 100
        End If
    End Sub
    ''' <summary>
    ''' Writes the object with BinaryFormatter using the same temp-file-and-swap scheme as
    ''' SerializeXml, so a failure leaves the previous file intact. File.Replace is given sFile.bak
    ''' as its backup. Any stale .bak is deleted first, and the backup is deleted again after the
    ''' swap, so on success only sFile remains. IO and access errors retry up to 10 times, 100 ms
    ''' apart; anything else, including a type that is not serializable, shows a message and stops.
    ''' </summary>
    Sub SerializeBinary(ByRef sObj As Object, ByVal sFile As String)
        Dim iC As Integer = 0
        Dim sDir As String = Path.GetDirectoryName(sFile)
        If String.IsNullOrWhiteSpace(sDir) Then sDir = Directory.GetCurrentDirectory()
        Directory.CreateDirectory(sDir)

        Dim fsTmpName As String
        Do
            fsTmpName = Path.Combine(sDir, Path.GetRandomFileName())
            Dim fsBackName As String = sFile & ".bak"
            Try
                Using fs As New FileStream(fsTmpName, FileMode.CreateNew, FileAccess.Write, FileShare.None, 4096, FileOptions.WriteThrough)
                    Dim formatter As New BinaryFormatter
                    formatter.Serialize(fs, sObj)
                    fs.Flush(True)
                End Using

                If File.Exists(sFile) Then
                    If File.Exists(fsBackName) Then File.Delete(fsBackName)
                    File.Replace(fsTmpName, sFile, fsBackName, True)
                    If File.Exists(fsBackName) Then File.Delete(fsBackName)
                Else
                    File.Move(fsTmpName, sFile)
                End If

                Return
            Catch ex As IOException
                iC += 1
                Try
                    If File.Exists(fsTmpName) Then File.Delete(fsTmpName)
                Catch
                End Try
                System.Threading.Thread.Sleep(100)
            Catch ex As UnauthorizedAccessException
                iC += 1
                Try
                    If File.Exists(fsTmpName) Then File.Delete(fsTmpName)
                Catch
                End Try
                System.Threading.Thread.Sleep(100)
            Catch ex As Exception
                Try
                    If File.Exists(fsTmpName) Then File.Delete(fsTmpName)
                Catch
                End Try
                MsgBox("File Error - " & sFile & vbCrLf & ex.Message)
                Return
            End Try

        Loop While iC < 10
        MsgBox("File Error - " & sFile)

    End Sub
    ''' <summary>
    ''' Deletes the target and reopens it on every attempt; the delete and the open sit outside the
    ''' Try. Only serialization errors are counted toward the 100-attempt limit.
    ''' </summary>
    Sub SerializeBinaryOld(ByRef sObj As Object, ByVal sFile As String)
        Dim isLoaded As Boolean = False
        Dim iCount As Integer = 0
        Dim errnotice As Boolean = False

        Do
            errnotice = False
            KillFile(sFile)
            Dim fStream As New FileStream(sFile, FileMode.Create, FileAccess.Write, FileShare.None)
            Try
                Dim formatter As New BinaryFormatter
                formatter.Serialize(fStream, sObj)
                fStream.Close()
            Catch ex As Exception
                iCount = iCount + 1 : errnotice = True
            Finally
                If Not errnotice Then isLoaded = True Else fStream.Close()
            End Try
        Loop Until isLoaded = True Or iCount = 100
        If isLoaded = False Then MsgBox("File Error - " & sFile)
    End Sub
    ''' <summary>
    ''' Binary counterpart of DeSerializeXml. A missing file leaves sObj untouched; otherwise sObj
    ''' is replaced by whatever BinaryFormatter reads, whatever its type. IO and access errors retry
    ''' 10 times, 100 ms apart, and other errors show a message and return.
    ''' </summary>
    Sub DeSerializeBinary(ByRef sObj As Object, ByVal sFile As String)
        If System.IO.File.Exists(sFile) = False Then Exit Sub
        Dim iC As Integer = 0
        Do
            Try
                Using fStream As New FileStream(sFile, FileMode.Open, FileAccess.Read, FileShare.Read)
                    Dim formatter As New BinaryFormatter
                    sObj = formatter.Deserialize(fStream)
                End Using

                Return
            Catch ex As IOException
                iC += 1
                System.Threading.Thread.Sleep(100)
            Catch ex As UnauthorizedAccessException
                iC += 1
                System.Threading.Thread.Sleep(100)
            Catch ex As Exception
                MsgBox("File Error - " & sFile & vbCrLf & ex.Message)
                Return
            End Try
        Loop While iC < 10
        MsgBox("File Error - " & sFile)
    End Sub
    ''' <summary>
    ''' Calls DoEvents before each attempt and opens the file with FileShare.None; up to 100
    ''' attempts, with no pause beyond DoEvents.
    ''' </summary>
    Sub DeSerializeBinaryOld(ByRef sObj As Object, ByVal sFile As String)
        Dim isLoaded As Boolean = False
        Dim iCount As Integer = 0
        Dim errnotice As Boolean = False
        If System.IO.File.Exists(sFile) = False Then Exit Sub
        Do
            errnotice = False
            DoEvents()
            Dim fStream As New FileStream(sFile, FileMode.Open, FileAccess.Read, FileShare.None)
            Try
                Dim formatter As New BinaryFormatter
                sObj = formatter.Deserialize(fStream)
                fStream.Close()
            Catch ex As Exception
                iCount = iCount + 1 : errnotice = True
            Finally
                If Not errnotice Then isLoaded = True Else fStream.Close()
            End Try
        Loop Until isLoaded = True Or iCount = 100
        If isLoaded = False Then MsgBox("File Error - " & sFile)
    End Sub
    Function fIsFile(ByVal sFile As String) As Boolean
        Return System.IO.File.Exists(sFile)
    End Function
    ''' <summary>
    ''' Creates the folder if it is missing, then deletes only the files directly inside it;
    ''' subfolders and their contents are kept. A file that cannot be deleted throws out of this
    ''' method.
    ''' </summary>
    Sub RemoveFiles(sDir As String)
        If System.IO.Directory.Exists(sDir) = False Then CreateDir(sDir)
        Dim sFiles() As String = System.IO.Directory.GetFiles(sDir)
        Dim sFile As String
        For Each sFile In sFiles
            System.IO.File.Delete(sFile)
        Next
    End Sub
    ''' <summary>
    ''' Deletes the file if it exists, retrying up to 100 times back to back with no pause, and
    ''' shows a message if every attempt failed. A missing file does nothing.
    ''' </summary>
    Sub KillFile(sFile As String)
        If My.Computer.FileSystem.FileExists(sFile) = True Then
            Dim iCount As Integer
            Dim errnotice, isLoaded As Boolean
            Do
                errnotice = False
                Try
                    System.IO.File.Delete(sFile)
                Catch ex As Exception
                    iCount = iCount + 1
                    errnotice = True
                Finally
                    If Not errnotice Then
                        isLoaded = True
                    End If
                End Try
            Loop Until isLoaded = True Or iCount = 100
            If isLoaded = False Then MsgBox("File Error - " & sFile)
        End If
    End Sub
    ''' <summary>
    ''' Creates the folder only when it is absent; the My.Computer.FileSystem call also creates any
    ''' missing parent folders.
    ''' </summary>
    Sub CreateDir(sD As String)
        With My.Computer.FileSystem
            If .DirectoryExists(sD) = False Then .CreateDirectory(sD)
        End With
    End Sub
    ''' <summary>
    ''' Ordinal suffix from the last digit: 1 gives "1st", 22 gives "22nd", 103 gives "103rd". The
    ''' check below then overrides any number ending in 11, 12 or 13 to "th", so 11 and 112 give
    ''' "11th" and "112th".
    ''' </summary>
    Function fGetTH(sTH As Integer) As String
        Select Case sTH Mod 10
            Case 1
                fGetTH = Format(sTH) & "st"
            Case 2
                fGetTH = Format(sTH) & "nd"
            Case 3
                fGetTH = Format(sTH) & "rd"
            Case Else
                fGetTH = Format(sTH) & "th"
        End Select
        If sTH Mod 100 = 11 Or sTH Mod 100 = 12 Or sTH Mod 100 = 13 Then
            fGetTH = Format(sTH) & "th"
        End If
    End Function

    ''' <summary>
    ''' Adds an icon image from pictures\icons\&lt;name&gt;.png to the stack panel. Tag keeps the
    ''' icon's name. A disabled icon is drawn at half opacity and gets no click handler or tooltip.
    ''' An enabled one is wired by WhichClick to a MouseDown action, plus a tooltip when the user
    ''' has tooltips on. A WhichClick value with no matching Case gets no handler. Tooltip
    ''' assignments are wrapped in Try so a failure there never stops the icon from being added.
    ''' </summary>
    Sub AddIcon(name As String, stk As StackPanel, MaxHeight As Integer, IsEnabled As Boolean, WhichClick As Integer, Optional Small As Boolean = False)
        Dim src As Image

        src = New Image

        Dim img = New BitmapImage(New Uri(glPath & "pictures\icons\" & name & ".png"))
        src.Source = img
        src.Style = src.FindResource("DisplayImage")
        ' Normal icons get a wider left margin, 15 pixels, to space them along the panel; Small
        ' icons get 3 on every side. Case 1 below replaces both.
        If Small = True Then
            src.Margin = New Thickness(3)
        Else
            src.Margin = New Thickness(15, 3, 3, 3)
        End If
        src.MaxHeight = MaxHeight
        src.IsEnabled = IsEnabled
        src.Tag = name
        If IsEnabled = False Then
            src.Opacity = 0.5
        Else
            Select Case WhichClick
                Case 1
                    ' Every main-screen icon is wired to the same method, and its tooltip is
                    ' chosen by name; a name not listed gets no tooltip.
                    AddHandler src.MouseDown, AddressOf Display_MainScreen.OnMainIcon_Click
                    If glUserOptions.ToolTips = True Then
                        Try
                            Select Case name
                                Case "about" : src.ToolTip = GetToolTip("Program Information", "General information.")
                                Case "register" : src.ToolTip = GetToolTip("Register", "Register main program or purchased seasons.")
                                Case "convert" : src.ToolTip = GetToolTip("V3 Conversion", "Convert an existing version 3 season.")
                                Case "masterrestore" : src.ToolTip = GetToolTip("Install Season", "Installs a fresh copy of a season.")
                                Case "restore" : src.ToolTip = GetToolTip("Season Restore", "Restore a previously backed-up season.")
                                Case "parkhr" : src.ToolTip = GetToolTip("Park HR Descriptions", "Create or Edit Park Specific Descriptions.")
                                Case "camera_on", "camera_off" : src.ToolTip = GetToolTip("Slideshow", "Toggle main screen slideshow on/off.")
                                Case "radio_on", "radio_off" : src.ToolTip = GetToolTip("Intro Sounds", "Toggle intro sounds on/off.")
                                Case "internet" : src.ToolTip = GetToolTip("Internet", "Connect to another computer for an internet game.")
                                Case "images" : src.ToolTip = GetToolTip("User Created Graphics", "Download user created graphics.")
                            End Select
                        Catch
                        End Try
                    End If
                    src.Margin = New Thickness(3, 1, 3, 1)
                Case 2
                    ' These lambdas ignore the sender and event arguments, so each icon's action
                    ' is fixed when the handler is added.
                    AddHandler src.MouseDown, Sub() Display_Dice.OnInput_Click()
                    Try
                        If glUserOptions.ToolTips = True Then src.ToolTip = GetToolTip("Manual Input", "Toggle Manual Input Screen.")
                    Catch
                    End Try
                Case 11
                    AddHandler src.MouseDown, Sub() Display_GameSetup.SetPitchers()
                Case 3
                    AddHandler src.MouseDown, Sub() Display_GameSetup.CancelGameSetup()
                Case 4
                    AddHandler src.MouseDown, Sub() Display_GameSetup.PlayBall()
                Case 5
                    AddHandler src.MouseDown, Sub() Save_Game()
                    Try
                        If glUserOptions.ToolTips = True Then src.ToolTip = GetToolTip("Save/Exit", "Save and exit game.")
                    Catch
                    End Try
                Case 6
                    AddHandler src.MouseDown, Sub() Game_Control.Undo_Sub()
                    Try
                        If glUserOptions.ToolTips = True Then src.ToolTip = GetToolTip("Undo Sub", "Clear ALL player changes.")
                    Catch
                    End Try
                Case 7
                    AddHandler src.MouseDown, Sub() Game_Control.Undo_AI()
                    Try
                        If glUserOptions.ToolTips = True Then src.ToolTip = GetToolTip("Undo Sub", "Clear ALL AI player changes.")
                    Catch
                    End Try
                Case 8
                    AddHandler src.MouseDown, Sub() Display_Batter_Pitcher.DisplayMatchup()
                    Try
                        If glUserOptions.ToolTips = True Then src.ToolTip = GetToolTip("Matchup Screen", "Toggle Batter/Pitcher Matchup Screen.")
                    Catch
                    End Try
                Case 9
                    AddHandler src.MouseDown, Sub() Display_AIAP.APGame_Click()
                    Try
                        If glUserOptions.ToolTips = True Then src.ToolTip = GetToolTip("Auto-Play", "to specified point.")
                    Catch
                    End Try
                Case 10
                    AddHandler src.MouseDown, Sub() Display_AIAP.AIGame_click1st()
                    Try
                        If glUserOptions.ToolTips = True Then src.ToolTip = GetToolTip("AI Options", "Set team AI options.")
                    Catch
                    End Try
                Case 12
                    AddHandler src.MouseDown, Sub() Display_Stadium.RN_Click()
                    Try
                        If glUserOptions.ToolTips = True Then src.ToolTip = GetToolTip("Replay Network", "Toggle Replay Network display.")
                    Catch
                    End Try
                Case 15
                    AddHandler src.MouseDown, Sub() Display_SubsNew.ShowFullSubs()
                    Try
                        If glUserOptions.ToolTips = True Then src.ToolTip = GetToolTip("Make Sub", "Non Quick-Sub Screen.")
                    Catch
                    End Try
                Case 13
                    AddHandler src.MouseDown, Sub() Game_Control.BoxScore_click()
                Case 14
                    AddHandler src.MouseDown, Sub() Game_Control.Options_Click()
                Case 16
                    AddHandler src.MouseDown, Sub() Display_Scenario.Scenario_Click()
                Case 17
                    AddHandler src.MouseDown, Sub() Display_ParkEdit.DisplayBallParkEdit()
                Case 21
                    AddHandler src.MouseDown, Sub() Display_RR.web_home()
                Case 22
                    AddHandler src.MouseDown, Sub() Display_RR.web_back()
                Case 23
                    AddHandler src.MouseDown, Sub() Display_RR.web_forward()
                Case 24
                    AddHandler src.MouseDown, Sub() Display_Input.Input_Undo()
                    Try
                        If glUserOptions.ToolTips = True Then src.ToolTip = GetToolTip("Undo Play", "Undo Last Play.")
                    Catch
                    End Try
                Case 25
                    AddHandler src.MouseDown, Sub() Display_Input.Input_Undo_Inn()
                    Try
                        If glUserOptions.ToolTips = True Then src.ToolTip = GetToolTip("Undo Inning", "Undo Complete Inn.")
                    Catch
                    End Try
                ' These Case labels are strings, but under Option Strict Off they are converted to
                ' numbers for comparison with the Integer WhichClick, so a value of 101 matches
                ' "101".
                Case "101"
                    AddHandler src.MouseDown, Sub() Display_PreGame.PreGameStart()
                    Try
                        If glUserOptions.ToolTips = True Then src.ToolTip = GetToolTip("Play Ball!", "Start Game.")
                    Catch
                    End Try
                Case "102"
                    AddHandler src.MouseDown, Sub() Display_PreGame.PreGamePrint()
                    Try
                        If glUserOptions.ToolTips = True Then src.ToolTip = GetToolTip("Print Scorecard", "Print scorecard to score game.")
                    Catch
                    End Try
                Case "103"
                    AddHandler src.MouseDown, Sub() Display_PreGame.PreGameScore()
                    Try
                        If glUserOptions.ToolTips = True Then src.ToolTip = GetToolTip("Score Game", "Save game to score later.")
                    Catch
                    End Try
                Case "105"
                    AddHandler src.MouseDown, Sub() Display_PreGame.PreGameCSV()
                    Try
                        If glUserOptions.ToolTips = True Then src.ToolTip = GetToolTip("CSV Output", "Output Lineup Info To File..")
                    Catch
                    End Try
                Case "104"
                    AddHandler src.MouseDown, Sub() Display_PreGame.PreGameexit()
                    Try
                        If glUserOptions.ToolTips = True Then src.ToolTip = GetToolTip("Cancel Game", "Cancel Game.")
                    Catch
                    End Try
                Case "199"
                    AddHandler src.MouseDown, Sub() Internet_General.Disconnect()
                ' The emergency icon also pins itself to the top-left of its container, in
                ' addition to getting its own handler.
                Case "911"
                    AddHandler src.MouseDown, AddressOf Display_Dice.EmergencyReLoad
                    src.VerticalAlignment = VerticalAlignment.Top
                    src.HorizontalAlignment = HorizontalAlignment.Left
                    Try
                        If glUserOptions.ToolTips = True Then src.ToolTip = GetToolTip("EMERGENCY RELOAD", "Only click this if the game has frozen.  It should then take you back to the start of the current at bat")
                    Catch
                    End Try
            End Select
        End If
        stk.Children.Add(src)
        src = Nothing
    End Sub
    ''' <summary>
    ''' Ends the current game or games and returns to the main menu. A connected internet client
    ''' skips the local save. Otherwise every game in glGA that is not over is saved and its
    ''' schedule entry updated. A running RTS session is then closed, the AI override and lock flags
    ''' are reset, and the schedule is shown when offline. An internet peer is told "#SAVE" if game
    ''' 0 is unfinished, or "#CLOSE" if it is over. Finally sounds are restarted, the season is
    ''' saved, and the menu or background is restored.
    ''' </summary>
    Sub ActuallySaveGame()
        If glInternet.Connected = True And glInternet.AmIClient = True Then
        Else
            ' glData.RTSGame itself is the loop counter, so each SaveGame call sees it as the
            ' current game, and after the loop it is left at glGA.Count.
            For glData.RTSGame = 0 To glGA.Count - 1
                If Not glGA(glData.RTSGame).Over Then
                    SaveGame(glGA(glData.RTSGame).id, glData.RTSGame)
                    UpdateScheduleSave(glData.RTSGame)
                End If
            Next
        End If
        If glRTS.InProgress Then
            FinishRTS()
            AddAPButtons()
        End If

        glData.AIOverRideP = False
        glData.AIOverRideB = False
        glData.Lock = False
        glData.LockSub = False

        If Not glInternet.Connected Then ShowSchedule(False, True)
        If glData.NeedRestRedo Then ReDoRest()

        glSeasonW.dp_stadium.Visibility = Windows.Visibility.Collapsed
        glData.MainMenu = 1
        glData.Scenario = False
        If glInternet.Connected = True Then
            If glGA(0).Over = False Then
                SendMessage("#SAVE")
            Else
                SendMessage("#CLOSE")
            End If
        End If

        CloseSounds()
        If glUserOptions.MainSound Then StartMainSound()
        LoadSaveSeason(False, False)

        glData.StadiumScreenMenu = 0
        If glInternet.Connected Then
            ShowMainScreenMenu(1)
        Else
            If glUserOptions.GraphicalSchedule Then
                SetGraphicalBackground()
            Else
                SetBlankBackground()
            End If
            ' FindName returns Object, and the late-bound .visibility call works only because
            ' Option Strict is Off.
            glSeasonW.FindName("dp_menu1").visibility = Visibility.Visible
            glSeasonW.FindName("dp_mnusummary").visibility = Visibility.Visible
        End If
    End Sub
    ''' <summary>
    ''' In an RTS session where the current game is over, saving is refused while any of the first
    ''' glRTS.NoGames games is still running; the in-progress notice is shown instead. Otherwise the
    ''' full save runs.
    ''' </summary>
    Sub Save_Game()
        If glRTS.InProgress = True And glGA(glData.RTSGame).Over Then
            For iL = 0 To glRTS.NoGames - 1
                If Not glGA(iL).Over Then ShowRTSINProgress() : Exit Sub
            Next
        End If
        ActuallySaveGame()
    End Sub
    ''' <summary>
    ''' Returns Nothing whatever the arguments, so every tooltip AddIcon assigns through it is
    ''' Nothing.
    ''' </summary>
    Function GetToolTip(Title As String, Message As String, Optional Title1 As String = "", Optional Message1 As String = "") As ToolTip
        Return Nothing
    End Function

    Function GetToolTipNew(Tip As String) As ToolTip
        Return Nothing
    End Function

    ''' <summary>
    ''' Line height for Verdana at the given size: the measured height of "A", rounded up, plus 15%,
    ''' then rounded by CInt. A measured 14 gives 16.1, which becomes 16.
    ''' </summary>
    Function GetFontHeight(Size As Integer) As Integer
        Dim t As New System.Windows.Media.FormattedText("A", System.Globalization.CultureInfo.GetCultureInfo("en-us"), System.Windows.FlowDirection.LeftToRight, New System.Windows.Media.Typeface("Verdana"), Size, Brushes.Black)
        Return CInt(System.Math.Ceiling(t.Height) * 1.15)
    End Function
    ''' <summary>
    ''' Width in pixels of a sample string in Verdana, rounded up. The default "888888.0" uses wide
    ''' digits to size a column that holds numbers.
    ''' </summary>
    Function GetFontWidth(Size As Integer, Optional s As String = "888888.0") As Integer
        Dim t As New System.Windows.Media.FormattedText(s, System.Globalization.CultureInfo.GetCultureInfo("en-us"), System.Windows.FlowDirection.LeftToRight, New System.Windows.Media.Typeface("Verdana"), Size, Brushes.Black)
        Return CInt(System.Math.Ceiling(t.Width))
    End Function
    ''' <summary>
    ''' Waits dblSecs seconds by looping on DoEvents until the clock passes the end time. When the
    ''' current game is in Auto mode, the wait is skipped unless Tom is True.
    ''' </summary>
    Sub Delay(dblSecs As Double, Optional Tom As Boolean = False)
        If Tom = False Then If glGame(glData.RTSGame).Auto = True Then Exit Sub

        Dim endTime As DateTime
        endTime = Now
        endTime = endTime.AddSeconds((1 / 86400))
        endTime = endTime.AddSeconds(dblSecs)
        Do
            DoEvents()
        Loop Until Now > endTime
    End Sub
    ''' <summary>
    ''' Same wait as Delay, but with no Auto-game check, so it always waits.
    ''' </summary>
    Sub DelayNew(dblSecs As Double)
        Dim endTime As DateTime
        endTime = Now
        endTime = endTime.AddSeconds((1 / 86400))
        endTime = endTime.AddSeconds(dblSecs)
        Do
            DoEvents()
        Loop Until Now > endTime
    End Sub
    ''' <summary>
    ''' Font size adjusted to the window. The height-based Select runs last and sets the value
    ''' outright, so it alone decides the reduction: iSize 14 at a height of 900 gives 9, whatever
    ''' the width. FontAdd is added next, then ParkFontAdd when BP is True, or otherwise CardFontAdd
    ''' while a card is shown. The result never goes below 5. With no As clause, the function
    ''' returns Object.
    ''' </summary>
    Function GetFontSize(iSize As Integer, Optional BP As Boolean = False)
        GetFontSize = iSize
        Select Case glSeasonW.ActualWidth
            Case Is < 800
                GetFontSize = iSize - 5
            Case 800 To 1024
                GetFontSize = iSize - 4
            Case 1025 To 1279
                GetFontSize = iSize - 3
            Case 1280 To 1400
                GetFontSize = iSize - 2
            Case Else
                GetFontSize = iSize
        End Select
        Select Case glSeasonW.ActualHeight
            Case Is < 600
                GetFontSize = iSize - 5
            Case 600 To 767
                GetFontSize = iSize - 4
            Case 768 To 1024
                GetFontSize = iSize - 5
            Case Else
                GetFontSize = iSize
        End Select
        GetFontSize = GetFontSize + glUserOptions.FontAdd
        If BP = True Then
            GetFontSize = GetFontSize + glUserOptions.ParkFontAdd
        Else
            If glData.ShowingCard Then GetFontSize = GetFontSize + glUserOptions.CardFontAdd
        End If
        If GetFontSize < 5 Then GetFontSize = 5
    End Function
    ''' <summary>
    ''' Same window-based reduction as GetFontSize, but with a fixed +3 instead of the user's font
    ''' offsets, and the same minimum of 5. For iSize 10 at a height of 700, that is 10 - 4 + 3 = 9.
    ''' </summary>
    Function GetFontSizeObj(iSize)
        Select Case glSeasonW.ActualWidth
            Case Is < 800
                GetFontSizeObj = iSize - 5
            Case 800 To 1024
                GetFontSizeObj = iSize - 4
            Case 1025 To 1279
                GetFontSizeObj = iSize - 3
            Case 1280 To 1400
                GetFontSizeObj = iSize - 2
            Case Else
                GetFontSizeObj = iSize
        End Select
        Select Case glSeasonW.ActualHeight
            Case Is < 600
                GetFontSizeObj = iSize - 5
            Case 600 To 767
                GetFontSizeObj = iSize - 4
            Case 768 To 1024
                GetFontSizeObj = iSize - 5
            Case Else
                GetFontSizeObj = iSize
        End Select
        GetFontSizeObj = GetFontSizeObj + 3

        If GetFontSizeObj < 5 Then GetFontSizeObj = 5
    End Function
    ''' <summary>
    ''' Deletes a folder and everything in it, retrying up to 50 times back to back while the delete
    ''' throws. A missing folder returns at once; a message is shown if every attempt failed.
    ''' </summary>
    Sub DeleteDirectory(sDir As String)
        Dim Done As Boolean = True
        Dim Check As Integer = 0

        If Not System.IO.Directory.Exists(sDir) Then Exit Sub
        Do
            Done = True
            Try
                System.IO.Directory.Delete(sDir, True)
            Catch ex As Exception
                Done = False
                Check += 1
            End Try
        Loop Until Check = 50 Or Done = True
        If Not Done Then MsgBox("Cannot Delete Directory" & vbCr & sDir)
    End Sub
End Module
