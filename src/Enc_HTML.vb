''' <summary>
''' Builds the folder tree for a generated encyclopedia site and copies a page-header template into
''' the open writer glWebSR. While copying, it adjusts the stylesheet path and inserts a border
''' colour.
''' </summary>
Module Enc_HTML


    Public Sub CheckENCHTML(sDir As String)
        CreateDir(glUserPath & "ENCHTML")
        CreateDir(glUserPath & "ENCHTML\" & sDir)

        CreateDir(glUserPath & "ENCHTML\" & sDir & "\boxscores")
        CreateDir(glUserPath & "ENCHTML\" & sDir & "\assets")
        CreateDir(glUserPath & "ENCHTML\" & sDir & "\players")
        CreateDir(glUserPath & "ENCHTML\" & sDir & "\managers")
        CreateDir(glUserPath & "ENCHTML\" & sDir & "\franchises")
        CreateDir(glUserPath & "ENCHTML\" & sDir & "\reports")

    End Sub
    Public Sub SaveEncAssets(sD As String)
        KillFile(sD & "enc.css")
    End Sub
    Public Sub LoadEncHTMLHeader(Optional bSumm As Boolean = False)
        Dim b As System.IO.FileStream
        Dim a As System.IO.StreamReader
        Dim s As String

        b = New System.IO.FileStream(glPath & "data\web\web-Enc.txt", IO.FileMode.OpenOrCreate, IO.FileAccess.Read)
        a = New System.IO.StreamReader(b)
        Do While a.EndOfStream = False
            s = a.ReadLine
            ' Only the exact line "@import url(../enc.css);" is rewritten, and only when bSumm is
            ' True, for a page stored beside enc.css rather than one folder below it.
            If s = "@import url(../enc.css);" And bSumm = True Then
                s = "@import url(enc.css);"
            End If
            ' Every #COLOR# token becomes a CSS border-color built from the three channels of
            ' glEncData.HTMLColor.
            s = Replace(s, "#COLOR#", "border-color: rgb(" & fRGB_R(glEncData.HTMLColor) & ", " & fRGB_G(glEncData.HTMLColor) & ", " & fRGB_B(glEncData.HTMLColor) & ")")
            glWebSR.WriteLine(s)
        Loop
        a.Close()
        b.Close()

        a = Nothing
        b = Nothing

    End Sub

End Module
