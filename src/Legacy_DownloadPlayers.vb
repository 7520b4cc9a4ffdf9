' Builds List.dat from the .htm player pages in the user's 2019_PlayerDownload folder, one line
' per page. Each line has the file name without its extension, then the name from the page
' heading, then bats and throws, separated by commas. Each page is read only until its throws line
' is found.
Imports System.IO

Module Legacy_DownloadPlayers
    Public Sub LegacyPlayerDownload()
        Dim dirInfo As DirectoryInfo = New IO.DirectoryInfo(glUserPath & "2019_PlayerDownload\")
        Dim files() As IO.FileInfo 'use array of files info
        Dim file As IO.FileInfo 'to iterate as each file 
        Dim fs As FileStream
        Dim sw As StreamWriter
        Dim fs2 As FileStream
        Dim sr As StreamReader
        Dim szFile As String
        Dim bGood As Boolean

        files = dirInfo.GetFiles("*.htm")

        fs = New FileStream(glUserPath & "\2019_PlayerDownload\List.dat", FileMode.Create, FileAccess.Write)
        sw = New StreamWriter(fs)

        For Each file In files

            ' Cuts the last four characters (".htm"), so "abc01.htm" becomes "abc01".
            szFile = Left(file.Name, Len(file.Name) - 4) & ","

            fs2 = New FileStream(glUserPath & "\2019_PlayerDownload\" & file.Name, FileMode.OpenOrCreate, FileAccess.Read)
            sr = New StreamReader(fs2)
            bGood = False
            ' Stops at the throws line. A page without one is still written, with only the fields
            ' found so far.
            Do While sr.EndOfStream = False And bGood = False

                Dim xLine As String = sr.ReadLine

                If InStr(xLine, "<h1 itemprop=""name""") > 0 Then
                    Dim ex1() As String = Split(xLine, ">")
                    ' Keeps the text between the first ">" and the next "<", which is the
                    ' heading's inner text.
                    Dim ex2() As String = Split(ex1(1), "<")
                    szFile &= Trim(ex2(0)) & ","
                End If

                If InStr(xLine, "<strong>Bats: </strong>") > 0 Then
                    Dim ex1() As String = Split(xLine, ">")
                    ' Takes the third segment after splitting on ">", which is the text after the
                    ' closing strong tag.
                    szFile &= Trim(ex1(2)) & ","
                End If

                If InStr(xLine, "<strong>Throws: </strong>") > 0 Then
                    Dim ex1() As String = Split(xLine, ">")
                    ' No trailing comma, because throws is the last field on the line.
                    szFile &= Trim(ex1(2))
                    bGood = True
                End If

            Loop

            sw.WriteLine(szFile)
            sr.Close()
            fs2.Close()
        Next
        sw.Close()
        fs.Close()

    End Sub

End Module
