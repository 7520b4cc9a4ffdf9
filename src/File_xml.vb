' Scans a highlights XML file for the title whose id matches, and builds an index into
' glData.HRResult from the pitch result, batter hand and Bat flag.
Imports System.Xml

Module File_xml


	Function GetHighlightxml(ByVal ID As Integer, Optional ByVal PS As Boolean = False) As String
		Dim title As String = ""
		Dim file As String = glPath & "data\highlights.xml"
		If PS Then file = glPath & "data\highlightsP.xml"
		Dim reader As New XmlTextReader(file)
		reader.WhitespaceHandling = WhitespaceHandling.None
		reader.XmlResolver = Nothing
		' Skip the xml declaration
		reader.Read()
		' Skip the root element
		reader.Read()
		Do While Not reader.EOF
			' Read each highlight until the requested id is found
			reader.Read()
			' Reaching a non-start element ends the scan, so an unmatched id returns the last
			' title read, or an empty string if there are none.
			If Not reader.IsStartElement Then Exit Do
			Dim nodeId As String = reader.GetAttribute("id")
			reader.Read()
			Title = reader.ReadElementString("title")
			If nodeId = ID Then Exit Do
		Loop
		reader.Close()

		Return title
	End Function

	Function fGetHRDescription() As String
		' Result 13 with hand 1 and Bat 1 gives index 2 + 5 + 10 = 17.
		Dim GetNum As Integer = glGame(glData.RTSGame).pitch.Result - 11
		If fGetBatterHand() = 1 Then GetNum += 5
		If glGame(glData.RTSGame).Bat = 1 Then GetNum += 10
		Return glData.HRResult(GetNum)
	End Function


End Module
