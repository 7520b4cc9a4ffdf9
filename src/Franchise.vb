' Exports every season's batters to Lahman_Output.txt in the user's Documents folder, one
' comma-separated line per batter: ID, year, nine Def values, nine Arm values, then bunt, speed
' and steal.
Imports System.IO

Module Franchise

	Public Sub ExportFranchise()
		Dim vFile As String
		Dim filewriter As StreamWriter
		Dim objfile As FileStream
		vFile = My.Computer.FileSystem.SpecialDirectories.MyDocuments & "\Replay Baseball Franchise\"
		objfile = New FileStream(vFile & "Lahman_Output.txt", FileMode.Create, FileAccess.Write)
		filewriter = New StreamWriter(objfile)
		Try
		For q = 0 To glSeasons.Count - 1
			LSBinary(glBattersDB, glUserPath & "seasons\" & glSeasons(q) & "\batters.re4", True)
			' Starts at 1, so the entry at index 0 is never written.
			For p = 1 To glBattersDB.Count - 1
				With glBattersDB(p)
					Dim x As String = .UIDS & "," & .Year
					For d = 1 To 9
						x = x & "," & .Fielding(d).Def
					Next
					For d = 1 To 9
						x = x & "," & .Fielding(d).Arm
					Next
					x = x & "," & .Bunt & "," & .Speed & "," & .Steal
					filewriter.WriteLine(x)
				End With
			Next
		Next
		Finally
		filewriter.Close()
		objfile.Close()
		End Try
	End Sub
End Module
