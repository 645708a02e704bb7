' Turns compiler output lines into classified entries and shows them in a list view. add(Text,
' Einruecken) tries the detailed pattern Re_4 first, then the shorter Re_2, and otherwise keeps
' the line as plain text; each result is appended to Zeilen as a ClassInfoZeile. The two
' _vorhanden checks scan that list, Anzeigen fills a ListView from it while counting errors and
' warnings, and AsString rejoins the stored original lines.
Option Strict On
Option Explicit On
#Disable Warning BC42016 ' Implizite Konvertierung von "System.Collections.Generic.List(Of ADbasic6.ClassInfoZeile)" nach "Object".
Imports System.Text.RegularExpressions
Imports System.IO


Namespace ADbasic6
Public Class ClassInfoZeilen
	Public Zeilen As List(Of ClassInfoZeile)
	''' <summary>
	''' Needs a type prefix, a description, " line: " with the offending text, " file: " with a path
	''' and " line no.: " with digits, matched anywhere in the line and in any case. The path group
	''' takes any two characters before stopping at a colon, so a drive letter survives: "Error: bad
	''' x line: x=1 file: C:\p\a.bas line no.: 12" gives groups 2 "bad x", 4 "x=1", 6 "C:\p\a.bas",
	''' 8 "12".
	''' </summary>
	Shared Re_4 As Regex = New Regex("(Fehler: |Error: |Warnung: |Warning: )(.*)( line: | Zeile: )(.*)( file: ?| Datei: ?)(..[^:]*)( line no.: | Zeilennr.: )(\d*)", RegexOptions.IgnoreCase)
	''' <summary>
	''' For messages that name a file but carry no line data; groups 2 and 4 give description and
	''' path.
	''' </summary>
	Shared Re_2 As Regex = New Regex("(Fehler: |Error: |Warnung: |Warning: )(.*)( file: ?| Datei: ?)(..[^:]*)", RegexOptions.IgnoreCase)

	Public Sub New()
		Zeilen = New List(Of ClassInfoZeile)
	End Sub

	Public Sub add(ByVal Zeile As ClassInfoZeile)
		Zeilen.Add(Zeile)
	End Sub

	''' <summary>
	''' Lowercasing lets "ERROR:" and "error:" count alike, in step with the IgnoreCase patterns.
	''' </summary>
	Private Function getTyp(ByVal M As Match) As ClassInfoZeile.eZeilenTyp
		Select Case M.Groups(1).Value.Trim().ToLower()
			Case "fehler:", "error:"
				Return ClassInfoZeile.eZeilenTyp.Fehler
			Case "warnung:", "warning:"
				Return ClassInfoZeile.eZeilenTyp.Warnung
		End Select
		Return ClassInfoZeile.eZeilenTyp.Text
	End Function
	Public Sub add(ByVal Text As String, ByVal Einruecken As Boolean)
		' The compiler-call failure text becomes an error entry with no file.
		If Text = ModulGlobal.FehlerCompilerAufruf Then
			add(New ClassInfoZeile(ClassInfoZeile.eZeilenTyp.Fehler, Text, "", ""))
			Return
		End If

		Dim B As String
		Dim D As String
		Dim Z As String
		Dim L As String
		' Re_4 goes first because Re_2 would also match the longer form and drop the line number.
		Dim M As Match = Re_4.Match(Text)
		If M.Success Then
			B = M.Groups(1).Value + M.Groups(2).Value
			D = M.Groups(4).Value
			Z = M.Groups(6).Value.Trim()
			L = M.Groups(8).Value
			' \d* may match nothing, and a number may overflow; either way zl stays -1, which
			' Anzeigen shows as a blank cell.
			Dim zl As Integer = -1
			Try
				zl = Integer.Parse(L)
			Catch ex As Exception
			End Try
			If Einruecken Then
				B = "    " + B
			End If
			' Only the description is indented; Originalzeile keeps Text as received.
			add(New ClassInfoZeile(getTyp(M), B, D, Z, zl, Text))
		Else
			M = Re_2.Match(Text)
			If M.Success Then
				B = M.Groups(1).Value + M.Groups(2).Value
				D = M.Groups(4).Value.Trim()
				If Einruecken Then
					B = "    " + B
				End If
				add(New ClassInfoZeile(getTyp(M), B, D, Text))
			Else
				' Here Text itself is indented, so the stored original line carries the four
				' spaces too.
				If Einruecken Then
					Text = "    " + Text
				End If
				add(New ClassInfoZeile(Text, Text))
			End If
		End If
	End Sub

	Public Sub Clear()
		Zeilen.Clear()
	End Sub

	Public Function Clone() As ClassInfoZeilen
		Dim R As ClassInfoZeilen = New ClassInfoZeilen
		For Each Z As ClassInfoZeile In Zeilen
			R.add(Z.Clone())
		Next
		Return R
	End Function

	Public Function Fehler_vorhanden() As Boolean
		For Each Z As ClassInfoZeile In Zeilen
			If Z.ZeilenTyp = ClassInfoZeile.eZeilenTyp.Fehler Then
				Return True
			End If
		Next
		Return False
	End Function

	Public Function FehlerOderWarnungen_vorhanden() As Boolean
		For Each Z As ClassInfoZeile In Zeilen
			If Z.ZeilenTyp = ClassInfoZeile.eZeilenTyp.Fehler Then
				Return True
			End If
			If Z.ZeilenTyp = ClassInfoZeile.eZeilenTyp.Warnung Then
				Return True
			End If
		Next
		Return False
	End Function

	''' <summary>
	''' Columns are description, line text, directory, file name and line number; image index 0
	''' marks errors and 1 warnings, and each item's Tag holds its entry.
	''' </summary>
	Public Sub Anzeigen(ByVal LV As System.Windows.Forms.ListView, ByRef Errors As Integer, _
		ByRef Warnings As Integer)
		' Suppresses repaints while items are replaced; the Finally still calls EndUpdate if an
		' item fails.
		LV.BeginUpdate()
		Errors = 0
		Warnings = 0
		Try
			LV.Items.Clear()
			For Each Z As ClassInfoZeile In Zeilen
				Dim LVI As System.Windows.Forms.ListViewItem
				Select Case Z.ZeilenTyp
					Case ClassInfoZeile.eZeilenTyp.Fehler
						LVI = New System.Windows.Forms.ListViewItem(Z.Beschreibung, 0)
						Errors = Errors + 1
					Case ClassInfoZeile.eZeilenTyp.Warnung
						LVI = New System.Windows.Forms.ListViewItem(Z.Beschreibung, 1)
						Warnings = Warnings + 1
					Case Else
						LVI = New System.Windows.Forms.ListViewItem(Z.Beschreibung)
				End Select
				LVI.Tag = Z
				LVI.SubItems.Add(Z.Zeilentext)

				LVI.SubItems.Add(Z.DateiPfad)
				LVI.SubItems.Add(Z.Dateiname)
				If Z.Zeilennummer > 0 Then
					LVI.SubItems.Add(Z.Zeilennummer.ToString())
				Else
					LVI.SubItems.Add("")
				End If

				LV.Items.Add(LVI)
			Next
			If Errors > 0 Then
				LV.BackColor = System.Drawing.Color.LightPink
			Else
				LV.BackColor = System.Drawing.SystemColors.Window
			End If
		Finally
			LV.EndUpdate()
		End Try
	End Sub

	''' <summary>
	''' Lines are joined by CrLf with no trailing break; an empty list gives "".
	''' </summary>
	Public Function AsString() As String
		Dim R As String = ""
		Dim erste As Boolean = True
		For Each Z As ClassInfoZeile In Zeilen
			If Not erste Then
				R = R & ControlChars.CrLf
			End If
			erste = False
			R = R & Z.Originalzeile
		Next
		Return R
	End Function
End Class

Public Class ClassInfoZeile
	Public Enum eZeilenTyp
		Text
		Fehler
		Warnung
	End Enum

	Public ZeilenTyp As eZeilenTyp = eZeilenTyp.Text
	Public Beschreibung As String = ""
	Public Zeilentext As String = ""
	Public Dateiname As String = ""
	Public DateiPfad As String = ""
	Public Zeilennummer As Integer = -1
	Public Originalzeile As String = ""

	''' <summary>
	''' After trimming and splitting on single spaces, the second word must be "No:" or "Nr:" in any
	''' case and the third an integer: "    Error: No: 42 bad" yields 42. Text entries and every
	''' other shape give -1.
	''' </summary>
	Public ReadOnly Property Fehlerzeilennummer() As Integer
		Get
			If ZeilenTyp = eZeilenTyp.Text Then
				Return -1
			End If
			Dim temp() As String = Beschreibung.Trim().Split(" "c)
			If temp.GetLength(0) >= 3 Then
				If (temp(1).ToUpper() = "No:".ToUpper() Or temp(1).ToUpper() = "Nr:".ToUpper()) Then
					Dim zahl As Integer = 0
					If Integer.TryParse(temp(2), zahl) Then
						Return zahl
					End If
				End If
			End If
			Return -1
		End Get
	End Property

	Sub New(ByVal Beschreibung As String, ByVal Originalzeile As String)
		Me.Beschreibung = Beschreibung
		Me.Originalzeile = Originalzeile
	End Sub

	''' <summary>
	''' A blank path, or one that Path rejects, leaves both file name and directory empty.
	''' </summary>
	Sub New(ByVal ZeilenTyp As eZeilenTyp, ByVal Beschreibung As String, ByVal Zeilentext As String, _
			ByVal Datei As String, ByVal Zeilennummer As Integer, ByVal Originalzeile As String)
		Me.ZeilenTyp = ZeilenTyp
		Me.Beschreibung = Beschreibung
		Me.Zeilentext = Zeilentext
		If Datei.Trim() <> "" Then
			Try
				Me.Dateiname = Path.GetFileName(Datei)
				Me.DateiPfad = Path.GetDirectoryName(Datei)
			Catch ex As Exception
			End Try
		End If
		Me.Zeilennummer = Zeilennummer
		Me.Originalzeile = Originalzeile
	End Sub
	Sub New(ByVal ZeilenTyp As eZeilenTyp, ByVal Beschreibung As String, ByVal Datei As String, ByVal Originalzeile As String)
		Me.New(ZeilenTyp, Beschreibung, "", Datei, -1, Originalzeile)
	End Sub

	''' <summary>
	''' Recombines directory and file name so the main constructor can split them again; entries
	''' without a file name get an empty path.
	''' </summary>
	Public Function Clone() As ClassInfoZeile
		Dim Datei As String = ""
		Try
			If Dateiname <> "" Then
				Datei = Path.Combine(DateiPfad, Dateiname)
			End If
		Catch ex As Exception
		End Try
		Return New ClassInfoZeile(Me.ZeilenTyp, Me.Beschreibung, Me.Zeilentext, Datei, _
			Me.Zeilennummer, Me.Originalzeile)
	End Function

End Class
End Namespace
