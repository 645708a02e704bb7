' Lets the user edit the ''' documentation comment of the identifier under the editor cursor.
' Bearbeiten looks up the word in the parser's structure table and takes the first matching entry.
' It builds one tab per text through neuerTab and keeps the text boxes in Edits. On OK it turns
' those boxes back into ''' lines, deletes the old comment block above the cursor line and inserts
' the new lines there. Tabs and Edits are rebuilt on each call that finds an entry, so the dialog
' only shows the latest one.
Imports QWhale.Editor

Namespace ADbasic6
Public Class FBeschreibung
    ''' <summary>
    ''' Holds the text boxes in tab order, which is the order their lines are written back, so the
    ''' routine text comes before the parameter texts.
    ''' </summary>
    Dim Edits As New List(Of TextBox)
    Sub New()

        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()

        ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.

    End Sub
    ''' <summary>
    ''' Stores Tag on the box and strips it from the start of the text. For example, Tag "x: " and
    ''' Beschreibung "x: count&lt;br&gt;max 10" give the lines "count" and "max 10".
    ''' </summary>
    Private Sub neuerTab(ByVal se As SyntaxEdit, ByVal Text As String, ByVal Tag As String, ByVal Beschreibung As String)
        Dim NP As New TabPage(Text)
        Me.TC.TabPages.Add(NP)
        Dim T As New TextBox
        T.Parent = NP
        T.Multiline = True
        T.Dock = DockStyle.Fill
        T.Tag = Tag
        T.Font = se.Font
        ' Routine and variable tabs pass an empty tag, so nothing is stripped for them.
        If Tag <> "" Then
            If Beschreibung.StartsWith(Tag) Then
                Beschreibung = Beschreibung.Remove(0, Tag.Length)
            End If
        End If
        T.Lines = Beschreibung.Split(New String() {"<br>"}, StringSplitOptions.None)
        Edits.Add(T)
    End Sub
    Public Sub Bearbeiten(ByVal Se As SyntaxEdit, ByVal AP As AdwinParser)
        ' Captured before any edit; it is compared with VonZeile to find the declaration and is
        ' reused for outlining after the insert.
        Dim ZeilenNr As Integer = Se.Position.Y
        Dim WortAnCursor As String = Se.Lines.GetTextAt(Se.Position)

        Dim ZeilenAnzahl As Integer = 0
        Dim Typ As ClassStruktur.eStrukturEintragTyp = ClassStruktur.eStrukturEintragTyp.Dim

        ' The table is keyed in lower case, so the lookup ignores case; an unknown word gives
        ' Nothing and the method returns without touching the existing tabs.
        Dim Ls As List(Of ClassStruktur.ClassStrukturEintrag) = CType(AP.Struktur.HT.Item(WortAnCursor.ToLower), Generic.List(Of ClassStruktur.ClassStrukturEintrag))
        If Ls Is Nothing Then Exit Sub

        ' Disposing each page also frees the text box it holds from the previous call before the
        ' collection is cleared.
        For iSeite As Integer = Me.TC.TabPages.Count - 1 To 0 Step -1
            Me.TC.TabPages(iSeite).Dispose()
        Next
        Me.TC.TabPages.Clear()
        Me.Edits.Clear()


        ' Only the first entry that qualifies is shown (Exit For); Typ and ZeilenAnzahl end up
        ' holding that entry's values, which drive the write-back below.
        For Each Eintrag As ClassStruktur.ClassStrukturEintrag In Ls
            If Eintrag.InfoTexte IsNot Nothing Then
                ZeilenAnzahl = Eintrag.InfoTexte.AnzahlZeilen
            Else
                ZeilenAnzahl = 0
            End If
            Typ = Eintrag.EintragTyp
            If Eintrag.EintragTyp = ClassStruktur.eStrukturEintragTyp.Sub Or Eintrag.EintragTyp = ClassStruktur.eStrukturEintragTyp.Function Then
                ' A Sub or Function only qualifies when the cursor sits on its declaration line,
                ' not on a call.
                If Eintrag.VonZeile <> ZeilenNr Then Continue For
                Dim Beschreibung As String = ""
                If Eintrag.InfoTexte IsNot Nothing Then
                    Beschreibung = Eintrag.InfoTexte.Beschreibung
                End If
                neuerTab(Se, If(Eintrag.EintragTyp = ADbasic6.ClassStruktur.eStrukturEintragTyp.Sub, "Sub " & WortAnCursor, "Function " & WortAnCursor), "", Beschreibung)
                ' Parameter descriptions are looked up by 1-based position, matching Nr.
                Dim Nr As Integer = 1
                If Eintrag.Parameter IsNot Nothing Then
                    Dim Para As ClassStruktur.ClassStrukturEintrag
                    For Each Para In Eintrag.Parameter
                        If Eintrag.InfoTexte IsNot Nothing Then
                            Beschreibung = Eintrag.InfoTexte.Parameter(Nr)
                        End If
                        ' Captions form a signature across tabs: parameters a and b give "( a ,"
                        ' and "b )", and a single parameter a gives "( a )".
                        neuerTab(Se, If(Nr = 1, "( ", "") & Para.Name & If(Nr < Eintrag.Parameter.Count, " ,", " )"), Para.Name & ": ", Beschreibung)
                        Nr += 1
                    Next
                End If
                Exit For
            ElseIf Eintrag.EintragTyp = ClassStruktur.eStrukturEintragTyp.Dim Or Eintrag.EintragTyp = ClassStruktur.eStrukturEintragTyp.Define Or Eintrag.EintragTyp = ClassStruktur.eStrukturEintragTyp.[const] Then
                ' Dim, Define and Const entries are only taken when VonZeile is -1; entries
                ' carrying a line number are skipped.
                If Eintrag.VonZeile <> -1 Then Continue For
                Dim Beschreibung As String = ""
                If Eintrag.InfoTexte IsNot Nothing Then
                    ' Variables get their whole info text in a single tab.
                    Beschreibung = Eintrag.InfoTexte.AlleZeilen
                End If
                Select Case Eintrag.EintragTyp
                    Case ClassStruktur.eStrukturEintragTyp.Dim
                        neuerTab(Se, "Dim " & WortAnCursor, "", Beschreibung)
                    Case ClassStruktur.eStrukturEintragTyp.Define
                        neuerTab(Se, "#Define " & WortAnCursor, "", Beschreibung)
                    Case ClassStruktur.eStrukturEintragTyp.[const]
                        neuerTab(Se, "#Const " & WortAnCursor, "", Beschreibung)
                End Select

                Exit For
            End If
        Next
        If Me.Edits.Count > 0 Then
            ' Cancel leaves the source untouched.
            If ShowDialog() = Windows.Forms.DialogResult.OK Then

                Dim NewText As New List(Of String)
                For Each Edi As TextBox In Edits
                    Dim tag As String = CType(Edi.Tag, String)
                    Dim LAnz As Integer = Edi.Lines.GetLength(0)
                    ' An empty box has no lines, so one line holding only the tag is written to
                    ' keep that parameter's entry.
                    If LAnz = 0 Then
                        NewText.Add("'''" & tag)
                    End If
                    For i As Integer = 0 To LAnz - 1
                        ' Variables write each line with a plain ''' prefix; routines put the tag
                        ' on the first line and mark continuations with '''+, for example "'''a:
                        ' count" followed by "'''+max 10".
                        If Typ = ClassStruktur.eStrukturEintragTyp.Dim Or Typ = ClassStruktur.eStrukturEintragTyp.Define Or Typ = ClassStruktur.eStrukturEintragTyp.[const] Then
                            NewText.Add("'''" & Edi.Lines(i))
                        Else
                            If i = 0 Then
                                NewText.Add("'''" & tag & Edi.Lines(i))
                            Else
                                NewText.Add("'''+" & Edi.Lines(i))
                            End If
                        End If
                    Next
                Next

                ' Brackets the delete and all inserts so the editor treats them as one update.
                Se.Source.BeginUpdate()
                Se.Selection.BeginUpdate()
                ' Starting at column 0 of the cursor line, ZeilenAnzahl upward line selections
                ' cover the old block; for example, 3 comment lines need 3 SelectLineUp calls.
                If ZeilenAnzahl > 0 Then
                    Se.Position = New Point(0, Se.Position.Y)
                    For i As Integer = 1 To ZeilenAnzahl
                        Se.Selection.SelectLineUp()
                    Next
                    Se.Selection.Delete()
                End If
                Se.Selection.Clear()
                ' Each inserted string is followed by NewLine, which pushes the declaration line
                ' down below the new comment.
                Se.Position = New Point(0, Se.Position.Y)
                For i As Integer = 0 To NewText.Count - 1
                    Se.Selection.InsertString(NewText(i))
                    Se.Selection.NewLine()
                Next
                Se.Selection.EndUpdate()
                Se.Source.EndUpdate()
                Se.Selection.SmartFormatDocument()
                ' Only when no comment block existed before is the outline at the original cursor
                ' line collapsed.
                If ZeilenAnzahl = 0 Then
                    Se.Outlining.Collapse(ZeilenNr - ZeilenAnzahl)

                End If
            End If
        End If
    End Sub
End Class
End Namespace
