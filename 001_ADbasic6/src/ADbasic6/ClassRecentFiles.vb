Option Strict On
Option Explicit On

Imports System.Windows.Forms

Namespace ADbasic6
''' <summary>
''' Verwaltung von letzten geöffneten Files
''' </summary>
Public Class ClassRecentFiles
	Private m_RegKey As String
	Private m_BasisItem As ToolStripMenuItem

	Public Sub New(ByRef ToolStripMenuItem As ToolStripMenuItem, ByVal ListType As String)
		m_BasisItem = ToolStripMenuItem
		' ListType selects a separate key, so several recent lists coexist under HKCU.
		m_RegKey = "Software\Pelrolin Meßtechnik GmbH\ADwin\Recent " + ListType + " List"
	End Sub

	''' <summary>
	''' Lesen der Liste aus der Registry
	''' </summary>
	''' <remarks></remarks>
	Public Sub ReadValues()
		' Open registry key for last values
		Dim key As Microsoft.Win32.RegistryKey
		key = Microsoft.Win32.Registry.CurrentUser.OpenSubKey(m_RegKey)
		If key Is Nothing Then
			Exit Sub
		End If

		' read the last files from the key
		m_BasisItem.DropDownItems.Clear()
		Dim i As Integer = 1
		Dim file, fileTemp As String
		For Each valueName As String In Eintragsnamen(key)
			file = key.GetValue(valueName).ToString()
			fileTemp = file
			' Doubles each "&" so the menu shows it literally rather than as a mnemonic, e.g.
			' "a&b" becomes "a&&b". The inserted character is skipped.
			Dim iSearch As Integer = 0
			While iSearch < fileTemp.Length
				If CStr(fileTemp.Chars(iSearch)) = "&" Then
					fileTemp = fileTemp.Insert(iSearch, "&")
					iSearch = iSearch + 1
				End If
				iSearch = iSearch + 1
			End While
			' Mnemonics run &1..&9, and the tenth entry gets &0 through Mod 10. Tag keeps the
			' unescaped path.
			Dim recentFileMenuItem As New ToolStripMenuItem("&" + (i Mod 10).ToString() + " " + fileTemp)
			recentFileMenuItem.Tag = file
			m_BasisItem.DropDownItems.Add(recentFileMenuItem)
			i += 1
		Next
		key.Close()
	End Sub

	''' <summary>
	''' Beschreiben der Registry mit dieser Liste
	''' </summary>
	''' <param name="NewFile"></param>
	''' <remarks></remarks>
	Public Sub WriteValues(ByVal NewFile As String)
		' Array of last files
		Dim files As New ArrayList()
		files.Add(NewFile)

		' Open key for writing
		Dim key As Microsoft.Win32.RegistryKey
		key = Microsoft.Win32.Registry.CurrentUser.CreateSubKey(m_RegKey)
		If key Is Nothing Then
			Exit Sub
		End If

		' Write values, delete old ones
		Dim valueName As String
		Dim oldFile As String
		For Each valueName In Eintragsnamen(key)
			oldFile = key.GetValue(valueName).ToString()
			' The case-insensitive comparison drops an earlier entry for the same path, so
			' reopening a file moves it to the top instead of duplicating it.
			If oldFile.ToLower() <> NewFile.ToLower() Then
				files.Add(oldFile)
			End If
			' All old values are deleted and then rewritten as File1..File10, with File1 newest
			' and at most ten kept.
			key.DeleteValue(valueName)
		Next valueName
		Dim i As Integer = 1
		For Each lastFile As String In files
			key.SetValue("File" + i.ToString(), lastFile)
			i += 1
			If i > 10 Then
				Exit For
			End If
		Next
		key.Close()

		ReadValues()
	End Sub

	''' <summary>
	''' The value names File1..File10 in the order of their numbers, newest first (the registry
	''' hands its names back in no fixed order).
	''' </summary>
	Private Shared Function Eintragsnamen(ByVal key As Microsoft.Win32.RegistryKey) As String()
		Dim Namen As String() = key.GetValueNames()
		Array.Sort(Namen, Function(a As String, b As String) Nummer(a).CompareTo(Nummer(b)))
		Return Namen
	End Function

	Private Shared Function Nummer(ByVal Name As String) As Integer
		Dim Wert As Integer
		If Integer.TryParse(Name.Substring(Math.Min(4, Name.Length)), Wert) Then Return Wert
		Return Integer.MaxValue
	End Function
End Class
End Namespace
