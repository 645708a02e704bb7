' Holds the lines of a ''' description block, builds display strings from them and writes them
' back as ''' comment lines. ADD collects lines only while their line numbers follow on one
' another. Zeile is the line number of the last line added, so Outline can work out where the
' block starts. A line starting with "+" continues the entry before it; Beschreibung,
' Beschreibung_einzeilig and Parameter join such lines onto that entry. The file also holds a
' line/text pair for to-do entries, a toolbar text box that drops focus on Escape, and a menu
' strip that hides the MDI system-menu item and lets the first click on an inactive window reach
' the menu.
Imports QWhale.Syntax

Namespace ADbasic6
Public Class ClassInfoTexte
    Private Texte As New List(Of String)
    ''' <summary>
    ''' -100 means no line has been recorded yet. While Zeile is negative, ADD does not check that
    ''' lines are consecutive.
    ''' </summary>
    Public Zeile As Integer = -100

    Public Function C_Zeile() As String
        For Each z In Texte
            ' Returns the first line whose trimmed, upper-cased text starts with "#C;", trimmed;
            ' returns "" if there is none.
            If z.Trim.ToUpper.StartsWith("#C;") Then
                Return z.Trim
            End If
        Next
        Return ""
    End Function

    Public Function CloneTexte() As List(Of String)
        Dim t As New List(Of String)
        For Each z In Texte
            t.Add(z)
        Next
        Return t
    End Function

    Public Function AnzahlZeilen() As Integer
        Return Texte.Count
    End Function

    Public Sub Loeschen()
        Texte.Clear()
        Zeile = -100
    End Sub

    Public Sub ADD(ByVal Text As String, ByVal Zeile As Integer)
        ' A line that does not directly follow the last one starts a new block. For example, with
        ' Zeile=10, ADD(x,11) appends, but ADD(x,13) clears the block first and then leaves
        ' Zeile=13.
        If (Me.Zeile >= 0) And (Me.Zeile <> (Zeile - 1)) Then
            Loeschen()
        End If
        Texte.Add(Text)
        Me.Zeile = Zeile
    End Sub

    Public Function Clone() As ClassInfoTexte
        Dim Kopie As New ClassInfoTexte
        For Each z In Texte
            Kopie.Texte.Add(z)
        Next
        Kopie.Zeile = Zeile
        Return Kopie
    End Function

    Public Sub New()
    End Sub

    Public Sub New(ByVal Text As String)
        ' Lines end with CR-LF or, as in the built-in descriptions, with a lone CR; neither is left
        ' in the pieces.
        Dim str = Text.Split(New String() {vbCrLf, vbCr}, StringSplitOptions.None)
        For Each z In str
            Texte.Add(z)
        Next
    End Sub

    Public Function Beschreibung_einzeilig() As String
        Try
            Dim s As String = ""
            If Texte.Count > 0 Then
                s = Texte(0).Trim
            End If
            Dim zeileText As String

            For i = 1 To Texte.Count - 1
                zeileText = CStr(Texte(i))
                ' Only a "+" in the very first column marks a continuation, and the first line
                ' without one ends the entry. For example, {"Foo","+bar","x"} gives "Foo bar".
                If zeileText.IndexOf("+"c) = 0 Then
                    s = s & " " & zeileText.Substring(1)
                Else
                    Exit For
                End If
            Next
            ' Only these exact spellings of bold, italic and lowercase br tags are removed.
            s = s.Replace("<b>", "")
            s = s.Replace("</b>", "")
            s = s.Replace("<B>", "")
            s = s.Replace("</B>", "")
            s = s.Replace("<i>", "")
            s = s.Replace("</i>", "")
            s = s.Replace("<I>", "")
            s = s.Replace("</I>", "")
            s = s.Replace("<br>", "")
            Return s
        Catch ex As Exception
            ' Errors come back as the exception message in place of the description.
            Return ex.Message
        End Try
    End Function

    Public Function Beschreibung() As String
        Try
            Dim s As String = ""
            If Texte.Count > 0 Then
                s = Texte(0).Trim
            End If
            Dim zeileText As String

            For i = 1 To Texte.Count - 1
                zeileText = CStr(Texte(i))
                If zeileText.IndexOf("+"c) = 0 Then
                    s = s & "<br>" & zeileText.Substring(1)
                Else
                    Exit For
                End If
            Next

            Return s
        Catch ex As Exception
            Return ex.Message
        End Try
    End Function

    Public Function AlleZeilen() As String
        Try
            Dim s As String = ""
            If Texte.Count > 0 Then
                s = Texte(0).Trim
            End If
            Dim zeileText As String

            For i = 1 To Texte.Count - 1
                ' Unlike Beschreibung, every line is included. Each line is trimmed before one
                ' leading "+" is dropped.
                zeileText = Texte(i).Trim
                If zeileText.StartsWith("+") Then
                    zeileText = zeileText.Substring(1)
                End If
                s = s & "<br>" & zeileText

            Next

            Return s
        Catch ex As Exception
            Return ex.Message
        End Try
    End Function

    Public Function Parameter(ByVal nr As Integer) As String
        Try
            If Texte.Count() = 0 Then
                Return ""
            End If
            Dim zeilenNr As Integer = 0
            Dim s As String = ""
            ' Each pass takes one entry plus its "+" lines. With {"A","+a2","B"}, nr=0 gives
            ' "A<br>a2", nr=1 gives "B", and nr=2 gives "" because the lines run out.
            For i = 0 To nr
                s = CStr(Texte(zeilenNr))
                zeilenNr += 1
                While zeilenNr < Texte.Count
                    Dim z2 As String = CStr(Texte(zeilenNr))
                    If z2.IndexOf("+"c) = 0 Then
                        s = s & "<br>" & z2.Substring(1)
                        zeilenNr += 1
                    Else
                        Exit While
                    End If
                End While
                If i = nr Then
                    s = s.Replace(vbLf, "")
                    s = s.Replace(vbCr, "")
                    Return s
                ElseIf zeilenNr = Texte.Count Then
                    Return ""
                End If
            Next
            Return ""
        Catch ex As Exception
            Return ex.Message
        End Try
    End Function

    Public Sub Outline(ByVal Outlines As List(Of OutlineRange))
        Try
            ' The range starts Count-1 lines above Zeile. Its end column is the last text's length
            ' plus 3, for the "'''" prefix. An empty block raises an exception here, which is
            ' ignored, so no range is added.
            Outlines.Add(New OutlineRange(New Point(0, Zeile - Texte.Count + 1), New Point(Texte(Texte.Count - 1).Length + 3, Zeile), 0, " Description "))
        Catch ex As Exception

        End Try
    End Sub

    Public Sub in_File_Schreiben(ByVal SR As System.IO.StreamWriter)
        For Each s As String In Texte
            SR.WriteLine("'''" & s)
        Next
    End Sub

    ''' <summary>
    ''' Zeilen must have room for AnzahlZeilen entries from Pos onward. Pos is passed by value, so
    ''' the caller's index is not advanced.
    ''' </summary>
    Public Sub in_Zeilen_eintragen(ByRef Zeilen As String(), ByVal Pos As Integer)
        For Each s As String In Texte
            Zeilen(Pos) = "'''" & s
            Pos += 1
        Next
    End Sub

End Class

Public Class ClassToDo
    Public Zeile As Integer
    Public Text As String

    Public Sub New(ByVal Zeile As Integer, ByVal Text As String)
        Me.Zeile = Zeile
        Me.Text = Text
    End Sub

End Class

Public Class ToolSTripTextBoxEx
    Inherits System.Windows.Forms.ToolStripTextBox

    Private Const WM_KEYDOWN As UInteger = &H100
    Private Const VK_ESC As UInteger = &H1B
    Public ESC_Gedrueckt As Boolean = False

    Public Sub New()
        MyBase.New()
    End Sub


    Protected Overrides Sub OnEnter(e As System.EventArgs)
        ESC_Gedrueckt = False
        MyBase.OnEnter(e)
    End Sub
    Protected Overrides Function ProcessCmdKey(ByRef m As System.Windows.Forms.Message, keyData As System.Windows.Forms.Keys) As Boolean
        ' The flag is updated on every command key after the base handling, and is true only for
        ' Escape; OnEnter clears it again.
        Dim Ergebnis As Boolean = MyBase.ProcessCmdKey(m, keyData)
        ESC_Gedrueckt = keyData = Keys.Escape
        Try
            If keyData = Keys.Escape Then
                ' Clearing the owning form's active control takes the focus out of the box.
                ' Failures, such as having no owner or form, are ignored.
                Owner.FindForm.ActiveControl = Nothing
            End If
        Catch ex As Exception

        End Try
        Return Ergebnis
    End Function

End Class

Public Class MenuStripEx
    Inherits MenuStrip

    Private Const WM_MOUSEACTIVATE As UInteger = &H21
    Private Const MA_ACTIVATE As UInteger = 1
    Private Const MA_ACTIVATEANDEAT As UInteger = 2
    Private Const MA_NOACTIVATE As UInteger = 3
    Private Const MA_NOACTIVATEANDEAT As UInteger = 4

    Public Sub New()
        MyBase.New()
    End Sub

    Protected Overrides Sub OnItemAdded(ByVal e As System.Windows.Forms.ToolStripItemEventArgs)
        MyBase.OnItemAdded(e)
        ' The MDI system-menu item is recognised by its ToString text and hidden.
        If e.Item.ToString = "System.Windows.Forms.MdiControlStrip+SystemMenuItem" Then
            e.Item.Visible = False
        End If
    End Sub

    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
        MyBase.WndProc(m)
        ' Changing MA_ACTIVATEANDEAT to MA_ACTIVATE lets the click that activates the window also
        ' reach the menu items.
        If (m.Msg = WM_MOUSEACTIVATE) And (m.Result = MA_ACTIVATEANDEAT) Then
            m.Result = MA_ACTIVATE
            Return
        End If
    End Sub

End Class


End Namespace
