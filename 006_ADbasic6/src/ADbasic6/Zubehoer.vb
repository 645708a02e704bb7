' Turns compiler output lines into typed entries (error, warning or plain text) by matching them
' against two patterns, and shows the entries in a ListView with error and warning counts and a
' pink background when any error exists. ClassInfoZeilen parses raw text in add(Text, Einruecken)
' into ClassInfoZeile objects; each entry splits its file reference into name and directory, and
' Clone joins them again. ClassRecentFiles writes at most ten recent paths under a current-user
' registry key and rebuilds a menu item's drop-down from them after each write. ClassReg wraps one
' open registry key with typed reads that fall back to defaults. The remaining classes are
' ToolStrip renderers that paint gradient backgrounds, tab-like button outlines and separators.
Imports System.IO
Imports System.Text.RegularExpressions

Namespace ADbasic6

  Public Class ClassInfoZeilen
    Public Zeilen As New List(Of ClassInfoZeile)

    ''' <summary>
    ''' Full message: a German or English error/warning prefix, the description, the source text
    ''' after "line:"/"Zeile:", the file after "file:"/"Datei:" and the digits after "line
    ''' no.:"/"Zeilennr.:"; the file group lets its first two characters be anything, so a drive
    ''' colon such as "C:" passes, and then stops at the next colon.
    ''' </summary>
    Private Shared Re_4 As New Regex("(Fehler: |Error: |Warnung: |Warning: )(.*)( line: | Zeile: )(.*)( file: ?| Datei: ?)(..[^:]*)( line no.: | Zeilennr.: )(\d*)", RegexOptions.IgnoreCase)
    ''' <summary>
    ''' Fallback for messages that name a file but carry no source text or line number; group 4 is
    ''' the file.
    ''' </summary>
    Private Shared Re_2 As New Regex("(Fehler: |Error: |Warnung: |Warning: )(.*)( file: ?| Datei: ?)(..[^:]*)", RegexOptions.IgnoreCase)
    ''' <summary>
    ''' Appends the given instance itself, so the list and the caller share it.
    ''' </summary>
    Public Sub add(ByVal Zeile As ClassInfoZeile)
      Zeilen.Add(Zeile)
    End Sub

    ''' <summary>
    ''' Lower-casing matters because both patterns ignore case, so a prefix written as "ERROR: "
    ''' still maps to Fehler.
    ''' </summary>
    Private Function getTyp(ByVal M As Match) As ClassInfoZeile.eZeilenTyp
      Select Case M.Groups(1).Value.Trim.ToLower
        Case "fehler:", "error:"
          getTyp = ClassInfoZeile.eZeilenTyp.Fehler
        Case "warnung:", "warning:"
          getTyp = ClassInfoZeile.eZeilenTyp.Warnung
        Case Else
          getTyp = ClassInfoZeile.eZeilenTyp.Text
      End Select
    End Function

    ''' <summary>
    ''' Tries Re_4 before Re_2 because any line matching Re_4 also matches Re_2, and the reverse
    ''' order would drop the source text and line number; unmatched text becomes a plain Text entry.
    ''' Einruecken puts four spaces before the description, while the parsed cases keep the raw
    ''' input in Originalzeile for AsString.
    ''' </summary>
    Public Sub add(ByVal Text As String, ByVal Einruecken As Boolean)
      ' The compiler-call failure text is compared exactly and stored as an error with no file or
      ' line.
      If Text = FehlerCompilerAufruf Then
        add(New ClassInfoZeile(ClassInfoZeile.eZeilenTyp.Fehler, Text, "", ""))
        Exit Sub
      End If


      Dim Beschreibung As String
      Dim Datei As String
      Dim [Try] As Match
      Dim Zeile As String
      Dim Zeilennummer As String

      [Try] = Re_4.Match(Text)
      If [Try].Success Then
        ' The prefix stays in the description, so "Error: No: 42 ..." keeps the number as the
        ' third word, where Fehlerzeilennummer looks for it.
        Beschreibung = [Try].Groups(1).Value & [Try].Groups(2).Value
        Zeile = [Try].Groups(4).Value
        Datei = [Try].Groups(6).Value.Trim()
        Zeilennummer = [Try].Groups(8).Value
        ' Nr stays -1 when group 8 is empty or too large for Integer, since Parse throws in both
        ' cases; Anzeigen shows such numbers as a blank cell.
        Dim Nr As Integer = -1
        Try
          Nr = Integer.Parse(Zeilennummer)
        Catch ex As Exception

        End Try
        If Einruecken Then Beschreibung = "    " & Beschreibung
        add(New ClassInfoZeile(getTyp([Try]), Beschreibung, Zeile, Datei, Nr, Text))
        Exit Sub
      End If


      [Try] = Re_2.Match(Text)
      If [Try].Success Then
        Beschreibung = [Try].Groups(1).Value & [Try].Groups(2).Value
        Datei = [Try].Groups(4).Value.Trim()
        If Einruecken Then Beschreibung = "    " & Beschreibung
        ' The four-argument constructor leaves the source text empty and the line number at -1.
        add(New ClassInfoZeile(getTyp([Try]), Beschreibung, Datei, Text))
        Exit Sub
      End If

      ' Unlike the parsed cases, the indentation here also ends up in Originalzeile, because both
      ' fields receive the changed Text.
      If Einruecken Then Text = "    " & Text
      add(New ClassInfoZeile(Text, Text))
    End Sub

    Public Sub Clear()
      Zeilen.Clear()
    End Sub

    ''' <summary>
    ''' Deep copy: each entry is rebuilt through ClassInfoZeile.Clone, so later changes to entries
    ''' in one list do not show in the other.
    ''' </summary>
    Public Function Clone() As ClassInfoZeilen
      Clone = New ClassInfoZeilen
      For Each Zeile In Zeilen
        Clone.add(Zeile.Clone())
      Next
    End Function

    ''' <summary>
    ''' Stops at the first error; an empty list yields False.
    ''' </summary>
    Public Function Fehler_vorhanden() As Boolean
      For Each Zeile In Zeilen
        If Zeile.ZeilenTyp = ClassInfoZeile.eZeilenTyp.Fehler Then
          Fehler_vorhanden = True
          Exit Function
        End If
      Next
      Fehler_vorhanden = False
      Exit Function
    End Function

    ''' <summary>
    ''' Stops at the first error or warning; an empty list yields False.
    ''' </summary>
    Public Function FehlerOderWarnungen_vorhanden() As Boolean
      For Each Zeile In Zeilen
        If Zeile.ZeilenTyp = ClassInfoZeile.eZeilenTyp.Fehler Then
          FehlerOderWarnungen_vorhanden = True
          Exit Function
        End If
        If Zeile.ZeilenTyp = ClassInfoZeile.eZeilenTyp.Warnung Then
          FehlerOderWarnungen_vorhanden = True
          Exit Function
        End If
      Next
      FehlerOderWarnungen_vorhanden = False
      Exit Function
    End Function

    ''' <summary>
    ''' Rebuilds the view from scratch with the columns description, source text, directory, file
    ''' name and line number; image index 0 marks errors and 1 warnings in the ListView's image
    ''' list. The counters are reset before the Try, and EndUpdate runs in Finally, so the view is
    ''' redrawn even after the early Exit Sub or an exception.
    ''' </summary>
    Public Sub Anzeigen(ByVal LV As ListView, ByRef Errors As Integer, ByRef Warnings As Integer)
      LV.BeginUpdate()
      Errors = 0
      Warnings = 0
      Try
        LV.Items.Clear()
        For Each Zeile In Zeilen
          Dim LI As ListViewItem
          Select Case Zeile.ZeilenTyp
            Case ClassInfoZeile.eZeilenTyp.Fehler
              LI = New ListViewItem(Zeile.Beschreibung, 0)
              Errors += 1
            Case ClassInfoZeile.eZeilenTyp.Warnung
              LI = New ListViewItem(Zeile.Beschreibung, 1)
              Warnings += 1
            Case Else
              LI = New ListViewItem(Zeile.Beschreibung)
          End Select
          LI.Tag = Zeile
          LI.SubItems.Add(Zeile.Zeilentext)
          LI.SubItems.Add(Zeile.DateiPfad)
          LI.SubItems.Add(Zeile.Dateiname)
          ' The default -1 and any other value up to zero are shown as an empty cell.
          If Zeile.Zeilennummer > 0 Then
            LI.SubItems.Add(Zeile.Zeilennummer.ToString)
          Else
            LI.SubItems.Add("")
          End If

          LV.Items.Add(LI)
        Next
        ' Only errors turn the background pink; warnings alone keep the window colour.
        If Errors > 0 Then
          LV.BackColor = Color.LightPink
          Exit Sub
        Else
          LV.BackColor = SystemColors.Window
          Exit Sub
        End If
      Finally
        LV.EndUpdate()
      End Try
    End Sub
    ''' <summary>
    ''' Joins the stored raw lines with CRLF and no trailing break; an empty list gives an empty
    ''' string.
    ''' </summary>
    Public Function AsString() As String
      Dim TextAll As String = ""
      Dim erste As Boolean = True
      For Each Error1 In Zeilen
        If Not erste Then TextAll = TextAll & vbCrLf
        erste = False
        TextAll = TextAll & Error1.Originalzeile
      Next
      AsString = TextAll
    End Function

  End Class

  ''' <summary>
  ''' A single message line; Zeilennummer -1 means no line number, and the file reference is kept
  ''' split into Dateiname and DateiPfad.
  ''' </summary>
  Public Class ClassInfoZeile
    Public ZeilenTyp As eZeilenTyp = 0
    Public Beschreibung As String = ""
    Public Zeilentext As String = ""
    Public Dateiname As String = ""
    Public DateiPfad As String = ""
    Public Zeilennummer As Integer = -1
    Public Originalzeile As String = ""
    ''' <summary>
    ''' Reads a number from the description, not from Zeilennummer: for non-Text entries the trimmed
    ''' description is split on single spaces and the third word is returned when the second is
    ''' "No:" or "Nr:" in any case. "Error: No: 42 Syntax" gives 42; "Error:  No: 42" with two
    ''' spaces gives an empty second word and so -1.
    ''' </summary>
    Public ReadOnly Property Fehlerzeilennummer As Integer
      Get
        If ZeilenTyp = 0 Then
          Fehlerzeilennummer = -1
          Exit Property
        End If
        Dim teile() As String = Beschreibung.Trim.Split(" ")
        If teile.GetLength(0) >= 3 Then
          If teile(1).ToUpper = "No:".ToUpper Or teile(1).ToUpper = "Nr:".ToUpper Then
            Dim Zeilennummer As Integer = 0
            If Integer.TryParse(teile(2), Zeilennummer) Then
              Fehlerzeilennummer = Zeilennummer
              Exit Property
            End If

          End If
        End If
        Fehlerzeilennummer = -1
      End Get
    End Property

    ''' <summary>
    ''' Plain text entry: type stays Text, no file, line number -1.
    ''' </summary>
    Public Sub New(ByVal Beschreibung As String, ByVal Originalzeile As String)
      Me.Beschreibung = Beschreibung
      Me.Originalzeile = Originalzeile
    End Sub
    Public Sub New(ByVal ZeilenTyp As eZeilenTyp, ByVal Beschreibung As String, ByVal Zeilentext As String, ByVal Datei As String, ByVal Zeilennummer As Integer, ByVal Originalzeile As String)
      Me.ZeilenTyp = ZeilenTyp
      Me.Beschreibung = Beschreibung
      Me.Zeilentext = Zeilentext
      ' "C:\proj\main.bas" gives Dateiname "main.bas" and DateiPfad "C:\proj"; a blank file leaves
      ' both empty, and a path the Path methods reject is ignored, leaving whatever was set before
      ' the exception.
      If Datei.Trim <> "" Then
        Try
          Me.Dateiname = Path.GetFileName(Datei)
          Me.DateiPfad = Path.GetDirectoryName(Datei)
        Catch ex As Exception

        End Try
      End If
      Me.Zeilennummer = Zeilennummer
      Me.Originalzeile = Originalzeile
    End Sub
    Public Sub New(ByVal ZeilenTyp As eZeilenTyp, ByVal Beschreibung As String, ByVal Datei As String, ByVal Originalzeile As String)
      MyClass.New(ZeilenTyp, Beschreibung, "", Datei, -1, Originalzeile)
    End Sub

    ''' <summary>
    ''' Rejoins directory and name so the constructor can split them again; when Dateiname is empty
    ''' the copy gets no file at all, even if DateiPfad was set.
    ''' </summary>
    Public Function Clone() As ClassInfoZeile
      Dim Datei As String = ""
      Try

        If Dateiname <> "" Then
          Datei = Path.Combine(DateiPfad, Dateiname)
        End If
      Catch ex As Exception

      End Try
      Clone = New ClassInfoZeile(ZeilenTyp, Beschreibung, Zeilentext, Datei, Zeilennummer, Originalzeile)
    End Function

    ''' <summary>
    ''' Text is value 0, which the ZeilenTyp = 0 checks and the field default rely on.
    ''' </summary>
    Public Enum eZeilenTyp
      Text
      Fehler
      Warnung
    End Enum
  End Class

  ''' <summary>
  ''' Recent-file list stored as values File1, File2 and so on under one current-user registry key
  ''' per ListType, and mirrored into the drop-down of the given menu item.
  ''' </summary>
  Public Class ClassRecentFiles
    Private m_RegKey As String
    Private m_BasisItem As ToolStripMenuItem

    Public Sub New(ByRef ToolStripMenuItem As ToolStripMenuItem, ByVal ListType As String)
      m_BasisItem = ToolStripMenuItem
      m_RegKey = "Software\Pelrolin Meßtechnik GmbH\ADwin\TiCo\Recent " & ListType & " List"
    End Sub

    ''' <summary>
    ''' A missing key leaves the menu unchanged; otherwise the drop-down is cleared and refilled in
    ''' the order GetValueNames returns, with each item's Tag holding the path without the doubled
    ''' ampersands.
    ''' </summary>
    Public Sub ReadValues()
      Dim oKey As Microsoft.Win32.RegistryKey
      oKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey(m_RegKey)
      If Not oKey Is Nothing Then
        m_BasisItem.DropDownItems.Clear()
        Dim MenuZaehler As Integer = 1
        For Each StrINI As String In oKey.GetValueNames
          Dim Name As String = oKey.GetValue(StrINI).ToString
          Dim NamePlatzhalter As String = Name
          ' A single '&' would mark a mnemonic; doubled, the menu shows it as text. Versatz counts
          ' the copies already inserted, so each position in Name maps into NamePlatzhalter.
          Dim Versatz As Integer = 0
          ' Example: "A&B&C" gets an '&' inserted at index 1, then at 3 + 1 = 4, giving "A&&B&&C".
          For i As Integer = 0 To Name.Length - 1
            If Name(i) = "&" Then
              NamePlatzhalter = NamePlatzhalter.Insert(i + Versatz, "&")
              Versatz += 1
            End If
          Next
          ' Accelerators run &1 to &9 and then &0 for the tenth entry through Mod 10; later
          ' entries repeat the digits.
          Dim Item As New ToolStripMenuItem("&" & (MenuZaehler Mod 10).ToString & " " & NamePlatzhalter)
          Item.Tag = Name
          m_BasisItem.DropDownItems.Add(Item)
          MenuZaehler += 1
        Next
        oKey.Close()
      End If
    End Sub
    ''' <summary>
    ''' Puts NewFile first, keeps the stored paths that differ from it ignoring case, deletes every
    ''' old value, writes back at most ten as File1 to File10 and refreshes the menu. CreateSubKey
    ''' creates the key on first use.
    ''' </summary>
    Public Sub WriteValues(ByVal NewFile As String)
      Dim Files As New ArrayList
      Files.Add(NewFile)
      Dim oKey As Microsoft.Win32.RegistryKey
      oKey = Microsoft.Win32.Registry.CurrentUser.CreateSubKey(m_RegKey)
      If Not oKey Is Nothing Then
        For Each StrINI As String In oKey.GetValueNames
          Dim Name As String = oKey.GetValue(StrINI).ToString
          If Name.ToLower <> NewFile.ToLower Then Files.Add(Name)
          ' Deleting inside the loop works because GetValueNames returned an array taken before
          ' the loop started.
          oKey.DeleteValue(StrINI)
        Next
        Dim ZählerReg As Integer = 1
        For Each Name As String In Files
          oKey.SetValue("File" & ZählerReg.ToString, Name)
          ZählerReg += 1
          ' ZählerReg passes 10 right after File10 is written, so any further paths are dropped.
          If ZählerReg > 10 Then Exit For
        Next
        oKey.Close()
        ReadValues()
      End If
    End Sub

  End Class


  ''' <summary>
  ''' Holds at most one open key: each Open closes the previous one. Reads return the default when
  ''' no key is open, the value is missing or conversion throws; writes do nothing without an open
  ''' key.
  ''' </summary>
  Friend Class ClassReg
    Friend Key As Microsoft.Win32.RegistryKey
    ''' <summary>
    ''' OpenSubKey returns Nothing for a missing key, which turns every later read into its default.
    ''' </summary>
    Public Sub OpenForRead_LOCAL_MACHINE(ByVal Pfad As String)
      If Not (Key Is Nothing) Then Key.Close()
      Key = Microsoft.Win32.Registry.LocalMachine.OpenSubKey(Pfad)
    End Sub
    Public Sub OpenForRead(ByVal Pfad As String)
      If Not (Key Is Nothing) Then Key.Close()
      Key = Microsoft.Win32.Registry.CurrentUser.OpenSubKey(Pfad)
    End Sub
    ''' <summary>
    ''' CreateSubKey opens the key writable and creates it when needed.
    ''' </summary>
    Public Sub OpenForWrite(ByVal Pfad As String)
      If Not (Key Is Nothing) Then Key.Close()
      Key = Microsoft.Win32.Registry.CurrentUser.CreateSubKey(Pfad)
    End Sub

    ''' <summary>
    ''' Clearing Key makes later reads return defaults and later writes do nothing.
    ''' </summary>
    Public Sub close()
      If Not (Key Is Nothing) Then
        Key.Close()
        Key = Nothing
      End If
    End Sub

    ''' <summary>
    ''' The Object overload lets the registry choose the value kind; Integer arguments pick the
    ''' overload below, which forces DWord.
    ''' </summary>
    Public Sub SetValue(ByVal name As String, ByVal value As Object)
      If Not (Key Is Nothing) Then Key.SetValue(name, value)
    End Sub
    Public Sub SetValue(ByVal name As String, ByVal value As Integer)
      If Not (Key Is Nothing) Then Key.SetValue(name, value, Microsoft.Win32.RegistryValueKind.DWord)
    End Sub
    ''' <summary>
    ''' Stored as text "X Y W H", for example "10 20 300 200", which the Rectangle getValue parses
    ''' back.
    ''' </summary>
    Public Sub SetValue(ByVal name As String, ByVal value As Rectangle)
      SetValue(name, String.Format("{0} {1} {2} {3}", value.X, value.Y, value.Width, value.Height))
    End Sub

    ''' <summary>
    ''' The stored object is converted implicitly to String, so a DWord 5 reads as "5"; a missing
    ''' value gives Nothing and so the default.
    ''' </summary>
    Public Function getValue(ByVal name As String, ByVal DefaultValue As String) As String
      If Key Is Nothing Then
        getValue = DefaultValue
      Else
        Try
          getValue = Key.GetValue(name)
          If getValue Is Nothing Then
            getValue = DefaultValue
            Exit Function
          End If
        Catch ex As Exception
          getValue = DefaultValue
        End Try
      End If
    End Function
    ''' <summary>
    ''' Converts the stored value to String and then implicitly to Integer; text that is not a
    ''' number throws inside the Try and yields the default.
    ''' </summary>
    Public Function getValue(ByVal name As String, ByVal DefaultValue As Integer) As Integer
      If Key Is Nothing Then
        getValue = DefaultValue
      Else
        Try
          Dim Wert As String

          Wert = Key.GetValue(name)
          If Wert Is Nothing Then
            getValue = DefaultValue
            Exit Function
          End If
          getValue = Wert
        Catch ex As Exception
          getValue = DefaultValue
        End Try
      End If
    End Function
    ''' <summary>
    ''' A DWord 0 converts to False and any other number to True; text such as "True" converts too,
    ''' other text throws and yields the default.
    ''' </summary>
    Public Function getValue(ByVal name As String, ByVal DefaultValue As Boolean) As Boolean
      If Key Is Nothing Then
        getValue = DefaultValue
      Else
        Try
          If Key.GetValue(name) Is Nothing Then
            getValue = DefaultValue
            Exit Function
          End If
          getValue = Key.GetValue(name)
        Catch ex As Exception
          getValue = DefaultValue
        End Try
      End If
    End Function
    ''' <summary>
    ''' The text is read through ADbasic6.Reg; it must hold exactly four space-separated integers,
    ''' so "10 20 300" or "10 20 x 200" returns Defaultvalue.
    ''' </summary>
    Public Function getValue(ByVal name As String, ByVal Defaultvalue As Rectangle) As Rectangle
      Dim teile() As String = ADbasic6.Reg.getValue(name, "").Split(" ")
      If teile.GetLength(0) = 4 Then
        Dim Zahlen(3) As Integer
        Dim Alles_OK As Boolean = True
        For Idx As Integer = 0 To 3
          Try
            Zahlen(Idx) = Integer.Parse(teile(Idx))
          Catch exx As Exception
            Alles_OK = False
          End Try
        Next
        If Alles_OK Then
          Return New Rectangle(Zahlen(0), Zahlen(1), Zahlen(2), Zahlen(3))
        End If
      End If
      Return Defaultvalue
    End Function
  End Class

  ''' <summary>
  ''' Header strip renderer: bolds the strip font when attached, paints a vertical gradient with a
  ''' base line, records image rectangles on ClassExToolSTripButton items, outlines buttons as tabs
  ''' with a gradient fill only when checked, and draws unchecked captions grey in regular style.
  ''' </summary>
  Public Class cADwinRendererKopf
    Inherits ToolStripRenderer

    ''' <summary>
    ''' Shared for all instances; when Nothing, a bold "v" is drawn instead.
    ''' </summary>
    Public Shared OverFlowButton As Image = Nothing
    Protected Overrides Sub Initialize(ByVal toolStrip As System.Windows.Forms.ToolStrip)
      ' The bold font is set before the base call; unchecked captions later derive a regular copy
      ' from it.
      toolStrip.Font = New Font(toolStrip.Font, FontStyle.Bold)
      MyBase.Initialize(toolStrip)
    End Sub

    Protected Overrides Sub OnRenderToolStripBackground(ByVal e As ToolStripRenderEventArgs)

      ' The gradient spans twice the strip height, so the bottom edge reaches only about half way
      ' from white to ADwinRenderFarbe.
      Dim lgb As New Drawing2D.LinearGradientBrush( _
          New PointF(0, 0), _
          New PointF(0, e.AffectedBounds.Height * 2), _
          Color.White, _
          ADwinRenderFarbe)

      e.Graphics.FillRectangle(lgb, e.AffectedBounds)
      lgb.Dispose()

      With CType(e.AffectedBounds, RectangleF)
        Dim LinienBrush As Brush
        Dim LinienPen As Pen

        LinienBrush = New SolidBrush(SystemColors.ControlLightLight)
        LinienPen = New Pen(SystemColors.ControlDark)
        ' Light band from three pixels above the bottom with a dark line on its top edge; at
        ' height 25 both start at y = 22, and the oversize fill height is clipped.
        e.Graphics.FillRectangle(LinienBrush, 0, .Height - 3, .Width, .Height)

        e.Graphics.DrawLine(LinienPen, 0, .Height - 3, .Width, .Height - 3)
        LinienBrush.Dispose()
        LinienPen.Dispose()
      End With
      MyBase.OnRenderToolStripBackground(e)
    End Sub
    Protected Overrides Sub OnRenderItemImage(ByVal e As ToolStripItemImageRenderEventArgs)
      If TypeOf e.Item Is ClassExToolSTripButton Then
        Dim EB As ClassExToolSTripButton
        EB = e.Item
        EB.ImageRect = e.ImageRectangle
      End If
      MyBase.OnRenderItemImage(e)
    End Sub
    ''' <summary>
    ''' Every button on a strip using this renderer must be a ClassExToolSTripButton, because the
    ''' item is assigned to that type without a check.
    ''' </summary>
    Protected Overrides Sub OnRenderButtonBackground(ByVal e As ToolStripItemRenderEventArgs)

      MyBase.OnRenderButtonBackground(e)

      With CType(e.Item.Bounds, RectangleF)
        Dim Button As ClassExToolSTripButton
        Button = e.Item
        Dim lgb As New Drawing2D.LinearGradientBrush( _
            New PointF(0, 0), _
            New PointF(0, 25), _
            Color.White, _
            SystemColors.ControlLight)
        Dim Höhe As Integer = .Height
        Dim Punkte() As Point
        Dim MyRegion As Region
        Dim GP As New Drawing2D.GraphicsPath
        ' Tab outline for strip buttons: at height 25 the points are (0,25), (0,13), (7,6),
        ' (12,1), (W-3,1), (W-1,3), (W-1,25), a left slant, top edge and small top-right corner.
        If Not (CType(e.Item, ToolStripButton).IsOnOverflow) Then
          Punkte = New Point() { _
          New Point(0, Höhe), _
          New Point(0, Höhe - 12), _
          New Point(7, Höhe - 19), _
          New Point(12, 1), _
          New Point(CInt(.Width) - 3, 1), _
          New Point(CInt(.Width) - 1, 3), _
          New Point(CInt(.Width) - 1, .Height) _
          }

          ' Create GraphicsPath
          GP.AddPolygon(Punkte)
          ' This bottom segment closes the fill region only; DrawLines below leaves the tab open
          ' toward the strip's base line.
          GP.AddLine(0, .Height, .Width, .Height)
          MyRegion = New Region(GP)
          If Button.Checked Then
            e.Graphics.FillRegion(lgb, MyRegion)
          End If
          e.Graphics.DrawLines(SystemPens.ControlDark, Punkte)
        Else
          ' Buttons in the overflow drop-down get a closed rectangle with cut corners instead of a
          ' tab.
          Dim Breite As Integer = .Width
          Punkte = New Point() { _
          New Point(0, 1), _
          New Point(0, Höhe - 2), _
          New Point(1, Höhe - 1), _
          New Point(Breite - 2, Höhe - 1), _
          New Point(Breite - 1, Höhe - 1), _
          New Point(Breite - 1, 1), _
          New Point(Breite - 2, 0), _
          New Point(1, 0), _
          New Point(0, 1) _
          }
          GP.AddPolygon(Punkte)
          MyRegion = New Region(GP)
          If Button.Checked Then
            e.Graphics.FillRegion(lgb, MyRegion)
          End If
          e.Graphics.DrawLines(SystemPens.ControlDark, Punkte)

        End If
        MyRegion.Dispose()
        GP.Dispose()
        lgb.Dispose()
      End With
    End Sub


    ''' <summary>
    ''' Unchecked items get text colour FromArgb(0, 100, 100, 100) and a regular-style font, which
    ''' is disposed after the base call has drawn with it; NoPrefix shows '&amp;' as text.
    ''' </summary>
    Protected Overrides Sub OnRenderItemText(ByVal e As ToolStripItemTextRenderEventArgs)
      With CType(e.Item.Bounds, RectangleF)
        Dim Schrift As Font = Nothing
        If Not CType(e.Item, ClassExToolSTripButton).Checked Then
          e.TextColor = Color.FromArgb(0, 100, 100, 100)
          Schrift = New Font(e.TextFont, FontStyle.Regular)
          e.TextFont = Schrift
        End If
        e.TextFormat = TextFormatFlags.HorizontalCenter Or _
                        TextFormatFlags.NoPrefix Or _
                        TextFormatFlags.VerticalCenter
        MyBase.OnRenderItemText(e)
        If Schrift IsNot Nothing Then Schrift.Dispose()
      End With
    End Sub
    ''' <summary>
    ''' The overflow background is replaced by the shared image at (0,5), or by a "v" glyph when
    ''' none is set, before the base drawing runs.
    ''' </summary>
    Protected Overrides Sub OnRenderOverflowButtonBackground(ByVal e As ToolStripItemRenderEventArgs)
      If OverFlowButton IsNot Nothing Then
        e.Graphics.DrawImage(OverFlowButton, New PointF(0, 5))
      Else
        Using Schrift As New Font("Microsoft Sans Serif", 10, FontStyle.Bold)
          e.Graphics.DrawString("v", Schrift, Brushes.Black, 0, 0)
        End Using
      End If
      MyBase.OnRenderOverflowButtonBackground(e)
    End Sub
  End Class

  ''' <summary>
  ''' Top-level menu strips are painted plain Control colour over the system background; drop-down
  ''' menus get white with a 25-pixel margin strip whose gradient spans 50 pixels, so it reaches
  ''' about half way to ADwinRenderFarbe.
  ''' </summary>
  Public Class cADwinRendererMenu
    Inherits ToolStripSystemRenderer
    Protected Overrides Sub OnRenderToolStripBackground(ByVal e As ToolStripRenderEventArgs)

      MyBase.OnRenderToolStripBackground(e)
      If Not (TypeOf (e.ToolStrip) Is ToolStripDropDownMenu) Then
        Dim brush As New SolidBrush(SystemColors.Control)
        e.Graphics.FillRectangle(brush, e.AffectedBounds)
        brush.Dispose()
        Exit Sub
      End If
      Dim lgb As New Drawing2D.LinearGradientBrush( _
          New PointF(0, 0), _
          New PointF(50, 0), _
          Color.White, _
          ADwinRenderFarbe)
      Dim Bereich As RectangleF = e.AffectedBounds
      e.Graphics.FillRectangle(Brushes.White, Bereich)
      Bereich.Width = 25
      e.Graphics.FillRectangle(lgb, Bereich)
      lgb.Dispose()
    End Sub
    Protected Overrides Sub OnRenderSeparator(ByVal e As ToolStripSeparatorRenderEventArgs)
      Dim p As New Pen(SystemColors.ControlDark)
      Try
        ' Separators start at x = 30, past the 25-pixel margin, and run at mid-height to the right
        ' edge.
        Dim pointA As New Point(30, e.Item.Height \ 2)
        Dim pointB As New Point(e.Item.Width - 1, e.Item.Height \ 2)
        e.Graphics.DrawLine(p, pointA, pointB)
      Finally
        If p IsNot Nothing Then p.Dispose()
      End Try
    End Sub


  End Class

  ''' <summary>
  ''' Paints backgrounds exactly like cADwinRendererMenu but keeps the system separators.
  ''' </summary>
  Public Class ClassMenuRenderer
    Inherits ToolStripSystemRenderer

    Protected Overrides Sub OnRenderToolStripBackground(ByVal e As ToolStripRenderEventArgs)

      MyBase.OnRenderToolStripBackground(e)
      If Not (TypeOf (e.ToolStrip) Is ToolStripDropDownMenu) Then
        Dim brush As New SolidBrush(SystemColors.Control)
        e.Graphics.FillRectangle(brush, e.AffectedBounds)
        brush.Dispose()
        Exit Sub
      End If
      Dim lgb As New Drawing2D.LinearGradientBrush( _
          New PointF(0, 0), _
          New PointF(50, 0), _
          Color.White, _
          ADwinRenderFarbe)
      Dim Bereich As RectangleF = e.AffectedBounds
      e.Graphics.FillRectangle(Brushes.White, Bereich)
      Bereich.Width = 25
      e.Graphics.FillRectangle(lgb, Bereich)
      lgb.Dispose()
    End Sub
  End Class

  ''' <summary>
  ''' Bottom strip renderer: a white-to-Control gradient over the full height with a two-pixel light
  ''' band and a dark line at y = 2 along the top, mirroring the header strip's base line; buttons
  ''' get a rounded outline open at the top.
  ''' </summary>
  Public Class ClassRendererToolstripUnten
    Inherits ToolStripRenderer
    Protected Overrides Sub OnRenderToolStripBackground(ByVal e As ToolStripRenderEventArgs)

      Dim lgb As New Drawing2D.LinearGradientBrush( _
          New PointF(0, 0), _
          New PointF(0, e.AffectedBounds.Height), _
          Color.White, _
          SystemColors.Control)
      e.Graphics.FillRectangle(lgb, e.AffectedBounds)
      lgb.Dispose()

      With CType(e.AffectedBounds, RectangleF)
        Dim LinienBrush As Brush
        Dim LinienPen As Pen

        LinienBrush = New SolidBrush(SystemColors.ControlLightLight)
        LinienPen = New Pen(SystemColors.ControlDark)
        e.Graphics.FillRectangle(LinienBrush, 0, 0, .Width, 2)

        e.Graphics.DrawLine(LinienPen, 0, 2, .Width, 2)
        LinienBrush.Dispose()
        LinienPen.Dispose()
      End With
      MyBase.OnRenderToolStripBackground(e)
    End Sub

    Protected Overrides Sub OnRenderButtonBackground(ByVal e As ToolStripItemRenderEventArgs)

      MyBase.OnRenderButtonBackground(e)

      With CType(e.Item.Bounds, RectangleF)
        ' Only checked buttons get the gradient fill, which spans 18 pixels from the top.
        If CType(e.Item, ToolStripButton).Checked Then
          Dim Punkte() As Point = New Point() { _
          New Point(0, 1), _
          New Point(0, CInt(.Height) - 3), _
          New Point(2, CInt(.Height) - 1), _
          New Point(CInt(.Width) - 3, CInt(.Height) - 1), _
          New Point(CInt(.Width) - 1, CInt(.Height) - 3), _
          New Point(CInt(.Width) - 1, 1) _
          }

          ' Create GraphicsPath
          Dim GP As New Drawing2D.GraphicsPath
          GP.AddPolygon(Punkte)
          ' The top edge is added only to close the fill region; the drawn outline stays open at
          ' the top.
          GP.AddLine(0, 0, .Width, 0)
          Dim MyRegion As New Region(GP)


          Dim lgb As New Drawing2D.LinearGradientBrush( _
              New PointF(0, 0), _
              New PointF(0, 18), _
              Color.White, _
              SystemColors.ControlLight)

          e.Graphics.FillRegion(lgb, MyRegion)
          lgb.Dispose()
          MyRegion.Dispose()
          GP.Dispose()


          e.Graphics.DrawLines(SystemPens.ControlDark, Punkte)
        Else
          Dim Punkte() As Point = New Point() { _
          New Point(0, 1), _
          New Point(0, CInt(.Height) - 3), _
          New Point(2, CInt(.Height) - 1), _
          New Point(CInt(.Width) - 3, CInt(.Height) - 1), _
          New Point(CInt(.Width) - 1, CInt(.Height) - 3), _
          New Point(CInt(.Width) - 1, 1) _
          }

          ' Create GraphicsPath
          Dim GP As New Drawing2D.GraphicsPath
          GP.AddPolygon(Punkte)
          GP.Dispose()


          e.Graphics.DrawLines(SystemPens.ControlDark, Punkte)
        End If
      End With
    End Sub

  End Class

End Namespace
