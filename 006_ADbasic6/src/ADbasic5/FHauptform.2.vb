' Lazily builds one editor window for printing on first access, sets its page range to page 1 only
' and fixes its allowed print options, then returns that same instance.
Imports ADbasic5.FTDI
Imports QWhale.Editor
Imports QWhale.Common
Imports QWhale.Syntax

Imports System.Drawing.Printing
Imports ADbasic5.Einstellungen


Namespace ADbasic5
Partial Public Class FHauptform
    Inherits System.Windows.Forms.Form


#Region " Menubefehle und Eventhandler "

#End Region

    Public ReadOnly Property PrintEditFenster() As FEditorFenster
        Get
            ' Setup runs only on first access, so settings callers later change on the returned
            ' window persist across calls.
            If _PrintEditFenster Is Nothing Then
                _PrintEditFenster = neues_Editorfenster("", False, False)
                _PrintEditFenster.SyntaxEdit.Printing.PrinterSettings.ToPage = 1
                _PrintEditFenster.SyntaxEdit.Printing.PrinterSettings.FromPage = 1
                _PrintEditFenster.SyntaxEdit.Printing.AllowedOptions = CType(8, PrintOptions)
                _PrintEditFenster.SyntaxEdit.Name = "SyntaxEditPrintEditFenster"
            End If
            Return _PrintEditFenster
        End Get
    End Property

End Class
End Namespace
