Option Compare Text
Option Strict On
Option Explicit On

Imports System.IO

#Region "History"
'HISTORY -- dateYMD -- note
' 111015 -- original submission
#End Region

''' <summary>
''' package of useful directory and folders handling procedures
''' Main API is BrowseForFolders
''' </summary>
Friend Module modBrowseFoldersSimple
	Private folderBrowserDialog1 As System.Windows.Forms.FolderBrowserDialog

	Private Const ERR_BAD_ARG As Integer = -2147220470       'HEX =  8004040A

	Public Enum BrowseConstants As Integer
		BROWSE_DESKTOP = 0
		BROWSE_DESKTOPDIRECTORY = 16
		BROWSE_NETWORK = 18
		BROWSE_NETHOOD = 19
		BROWSE_DRIVES = 17
	End Enum

	''' <summary>
	''' The dialog result is not checked, so the return is whatever SelectedPath holds on close.
	''' Failures return text starting with "::error::".
	''' </summary>
	Public Function BrowseForFolders(Optional ByRef owner As Object = Nothing,
			 Optional DialogHelpString As String = "",
			 Optional root As BrowseConstants = BrowseConstants.BROWSE_DRIVES,
			 Optional startFolder As String = "",
			 Optional AddFolderButton As Boolean = False) _
			As String
		' A variable expanding to a ";" list keeps only its first entry.
		If InStr(startFolder, "%") > 0 Then
			startFolder = xExpandSZ(startFolder)
			If InStr(startFolder, ";") > 0 Then
				startFolder = Left(startFolder, InStr(startFolder, ";") - 1)
			End If
		End If
		Dim parent As System.Windows.Forms.IWin32Window
		'check if startFolder is a named special folder;  if so use it
		Dim subFolder As String = GetNamedSpecialFolder(startFolder)
		If subFolder.Length > 0 Then
			startFolder = subFolder
		End If
		'make sure that startFolder exists; else ...
		If Not (IO.Directory.Exists(startFolder)) Then
			startFolder = ""
		End If

		Try
			' A non-window owner fails this cast, and the dialog then opens unowned.
			parent = CType(owner, System.Windows.Forms.IWin32Window)
		Catch ex As Exception
			parent = Nothing
		End Try
		folderBrowserDialog1 = New System.Windows.Forms.FolderBrowserDialog

		With folderBrowserDialog1
			.Description = DialogHelpString
			.ShowNewFolderButton = AddFolderButton
			' The root is picked by keywords in the resolved path. With no match it is Desktop,
			' which shows every folder.
			.RootFolder = CType(GetNamedSpecialFolderID(startFolder),
								System.Environment.SpecialFolder)
			.SelectedPath = startFolder
			BrowseForFolders = ""
			Try
				If parent IsNot Nothing Then
					.ShowDialog(parent)
				Else
					.ShowDialog()
				End If
				BrowseForFolders = .SelectedPath
			Catch ex As Exception
				BrowseForFolders = "::error::" & ex.Message
			Finally
				.Dispose()
			End Try
		End With
	End Function


	'---------------------------------------------------------------------------------------------
	''' <summary>
	''' use this code to determine is Name is a special folder and
	''' return the actual folder path (ie return the user's Documents path for "Documents")
	''' </summary>
	Public Function GetNamedSpecialFolder(ByVal Name As String) As String
		If Name.Length = 0 Then
			Return ""
		End If
		Dim ItemNames() As String = [Enum].GetNames(GetType(Environment.SpecialFolder))
		For Each ItemName In ItemNames
			' Only a whole enum name matches, case-insensitively.
			If String.Compare(ItemName, Name, True) = 0 Then
				Dim ItemID As Environment.SpecialFolder =
							CType([Enum].Parse(GetType(Environment.SpecialFolder), ItemName),
								  Environment.SpecialFolder)
				Dim strPath As String = Environment.GetFolderPath(ItemID)
				Return strPath
			End If
		Next
		Return ""
	End Function

	''' <summary>
	''' use this code to determine the SpecialFolder ID for any Name
	''' (ie return SpecialFolder.Personal for a Name containing "Documents")
	''' </summary>
	Public Function GetNamedSpecialFolderID(ByVal Name As String) As Environment.SpecialFolder
		' "startup" is tested before "start", which it contains. Option Compare Text makes these
		' matches case-insensitive.
		If InStr(Name, "favorites") > 0 Then
			Return Environment.SpecialFolder.Favorites
		ElseIf InStr(Name, "documents") > 0 Then
			Return Environment.SpecialFolder.Personal
		ElseIf InStr(Name, "startup") > 0 Then
			Return Environment.SpecialFolder.Startup
		ElseIf InStr(Name, "start") > 0 Then
			Return Environment.SpecialFolder.StartMenu
		ElseIf InStr(Name, "programs") > 0 Then
			Return Environment.SpecialFolder.ProgramFiles
		ElseIf InStr(Name, "computer") > 0 Then
			Return Environment.SpecialFolder.MyComputer
		End If
		Return Environment.SpecialFolder.Desktop
	End Function

	'since Shell32 does NOT expand folders of types REG_SZ or REG_EXPAND_SZ, write our own expander
	Private Function xExpandSZ(ByVal arg As String) As String
		' Replaces each %NAME% with its environment value, so "%TEMP%\x" becomes the temp path
		' plus "\x". Unknown or empty names stay as written. Scanning resumes after the inserted
		' text, so a % inside a value is not expanded.
		Dim ptr1 As Integer = InStr(1, arg, "%")
		Do While ptr1 > 0
			Dim ptr2 As Integer = InStr(ptr1 + 1, arg, "%")
			If ptr2 = 0 Then Exit Do
			Dim n As Integer = ptr2 - ptr1 - 1
			Dim nextPos As Integer = ptr2 + 1
			If n > 0 Then
				Dim s As String
				s = Environ(Mid$(arg, ptr1 + 1, n))
				Dim m As Integer = s.Length
				If m > 0 Then
					arg = Left$(arg, ptr1 - 1) & s & Mid$(arg, ptr2 + 1)
					nextPos = ptr1 + m
				End If
			End If
			ptr1 = InStr(nextPos, arg, "%")
		Loop
		Return arg
	End Function

End Module
