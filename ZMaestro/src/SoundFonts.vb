' Finds SoundFont files under the current user's documents folder and the shared documents folder,
' and loads a project's SoundFonts into a FluidSynth synthesizer. The SoundFonts list is filled on
' first read by searching both folders recursively, creating the folders if they are missing.
' Errors at each stage are swallowed, so an unreadable folder only yields fewer entries. Project
' SoundFonts are stored as file names relative to these folders, and the user folder is checked
' before the shared one.
Imports System.IO
Imports System.Runtime.InteropServices

Public Module SoundFonts
	Private _soundFonts As Specialized.StringCollection

	Public ReadOnly Property SoundFonts() As Specialized.StringCollection
		Get
			If _soundFonts Is Nothing Then
				LoadSoundFonts()
			End If
			Return _soundFonts
		End Get
	End Property

	Public Sub LoadSoundFonts()
		_soundFonts = New Specialized.StringCollection
		Try
			If Not Directory.Exists(GetUserFolderPath()) Then
				Directory.CreateDirectory(GetUserFolderPath())
			End If
			If Not Directory.Exists(GetAllUsersFolderPath()) Then
				Directory.CreateDirectory(GetAllUsersFolderPath())
			End If
		Catch ex As Exception

		End Try
		Try
			LoadDir(GetUserFolderPath)
			LoadDir(GetAllUsersFolderPath)
		
		Catch ex As Exception

		End Try
	End Sub

	Private Sub LoadDir(ByVal path As String)
		Try
			Dim d As New DirectoryInfo(path)
			For Each f As FileInfo In d.GetFiles()
				If FluidSynthWrapper.Synthesizer.IsSoundFont(f.FullName) Then
					' This adds through the SoundFonts property, which works because _soundFonts
					' is already set before LoadDir runs.
					SoundFonts.Add(f.FullName)
				End If
			Next
			For Each di As DirectoryInfo In d.GetDirectories
				' A failure inside one subdirectory is caught by that call, so its sibling
				' directories are still scanned.
				LoadDir(di.FullName)
			Next
		Catch ex As Exception

		End Try
	End Sub

	Public Function GetUserFolderPath() As String
		' The trailing separator lets file names from the project be appended directly.
		Return IO.Path.Combine(My.Computer.FileSystem.SpecialDirectories.MyDocuments, "SoundFonts") + IO.Path.DirectorySeparatorChar
	End Function

	Public Function GetAllUsersFolderPath() As String
		Return IO.Path.Combine(Win32.GetFolderPath(Win32.FolderID.CommonDocuments, Win32.FolderType.Current), "SoundFonts") + IO.Path.DirectorySeparatorChar
	End Function

	Public Sub LoadProjectSoundFonts(ByVal synth As FluidSynthWrapper.Synthesizer, ByVal proj As DOM.Project, Optional ByVal defaultFile As String = "")
		Dim id As Integer
		' The default file is loaded before any of the project's SoundFonts.
		If FluidSynthWrapper.Synthesizer.IsSoundFont(defaultFile) Then
			id = synth.SFontLoad(defaultFile)
		End If
		For Each f As String In proj.SoundFonts
			Try
				' For example, the entry "piano.sf2" is tried first as the user folder path plus
				' that name and then in the shared folder. If neither path holds a SoundFont, the
				' entry is skipped.
				If FluidSynthWrapper.Synthesizer.IsSoundFont(GetUserFolderPath() + f) Then
					id = synth.SFontLoad(GetUserFolderPath() + f)
				ElseIf FluidSynthWrapper.Synthesizer.IsSoundFont(GetAllUsersFolderPath() + f) Then
					id = synth.SFontLoad(GetAllUsersFolderPath() + f)
				End If
			Catch ex As Exception

			End Try
		Next
	End Sub
End Module
