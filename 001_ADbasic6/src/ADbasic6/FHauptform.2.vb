' Opens example code in a new editor window configured from a parameter string, and lazily
' provides a separate editor window for printing. Open_Example may be called from any thread; it
' hands the work to OpenInNewEditor on the UI thread.
Option Strict On
Imports ADbasic6.Main
Imports QWhale.Common
Imports QWhale.Editor
Imports System.IO.Ports
Imports ADbasic6.cMiniPascal
Imports System.Threading

Namespace ADbasic6
Partial Public Class FHauptform
    Inherits System.Windows.Forms.Form

#Region "Befehle zum Editieren"
    Public Sub OpenInNewEditor(ByVal Text As String, ByVal Parameter As String)
        Dim Options As New cExamplesParameter(Parameter)
        ' If the options are not accepted, nothing is opened.
        If Options.AllesOK() = True Then
            Dim neuesFenster As FEditorFenster
            neuesFenster = neues_Editorfenster("", True, False)
            neuesFenster.SyntaxEdit.Text = Text
            neuesFenster.DateiInfo.PrioritaetHi = Not (Options.istInDenParametern("PL"))
            ' Only the lowest PN flag counts: PN3 with PN7 gives 3; with none, Processnumber keeps
            ' its default.
            For i As Integer = 1 To 10
                If (Options.istInDenParametern("PN" + i.ToString())) Then
                    neuesFenster.DateiInfo.Processnumber = i
                    Exit For
                End If
            Next
            ' Checked as ET, EE, EN, so the last match wins: ET with EN gives 2.
            If (Options.istInDenParametern("ET")) Then
                neuesFenster.DateiInfo.Eventsource = 0
            End If
            If (Options.istInDenParametern("EE")) Then
                neuesFenster.DateiInfo.Eventsource = 1
            End If
            If (Options.istInDenParametern("EN")) Then
                neuesFenster.DateiInfo.Eventsource = 2
            End If
            neuesFenster.DateiInfo.StatusBar_Aktualisieren()
        End If
    End Sub

    Public Sub Open_Example(ByVal Text As String, ByVal Parameter As String)
        If Me.InvokeRequired Then
            ' Invoke blocks until OpenInNewEditor has run on the UI thread.
            Me.Invoke(New Open_Example_Delegate(AddressOf Open_Example), Text, Parameter)
        Else
            OpenInNewEditor(Text, Parameter)
        End If
    End Sub

    Public ReadOnly Property PrintEditFenster() As FEditorFenster
        Get
            ' Created on first access, then reused.
            If _PrintEditFenster Is Nothing Then
                _PrintEditFenster = neues_Editorfenster("", False, False)
                _PrintEditFenster.SyntaxEdit.Printing.PrinterSettings.ToPage = 1
                _PrintEditFenster.SyntaxEdit.Printing.PrinterSettings.FromPage = 1
                _PrintEditFenster.SyntaxEdit.Printing.AllowedOptions = CType(8, PrintOptions)
                CType(_PrintEditFenster.SyntaxEdit, System.Windows.Forms.Control).Name = "SyntaxEditPrintEditFenster"
            End If
            Return _PrintEditFenster
        End Get
    End Property

#End Region
End Class
End Namespace
