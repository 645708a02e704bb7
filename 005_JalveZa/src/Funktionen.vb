' Small helpers: an increment by reference, a Double parser that accepts a period as the decimal
' point under comma cultures, and a DataGrid bool column painted with a light gray background.
Imports System.Data.OleDb
Imports Microsoft.VisualBasic.DateAndTime
Imports Microsoft.Win32

Friend Module funktionen

    Public Sub inc(ByRef wert As Integer)
        wert = wert + 1
    End Sub

    Public Function dblParser(ByVal wert As String) As Double

        Dim parsStr As String = wert
        Dim sDec As String = System.Globalization.NumberFormatInfo.CurrentInfo.NumberDecimalSeparator
        ' Under a comma culture, "1.5" becomes "1,5" before CType converts it with the current
        ' culture, while other cultures convert the string unchanged.
        If sDec = "," Then
            parsStr = Replace(wert, ".", ",")
        End If
        Return CType(parsStr, Double)
    End Function

    Public Class DataGridBoolColumnInherit
        Inherits System.Windows.Forms.DataGridBoolColumn


        Private trueBrush As System.Drawing.SolidBrush = CType(System.Drawing.Brushes.LightGray, System.Drawing.SolidBrush)

        Private expressionColumn As DataColumn = Nothing

        Protected Overrides Sub Paint(ByVal g As System.Drawing.Graphics, ByVal bounds As System.Drawing.Rectangle, ByVal source As System.Windows.Forms.CurrencyManager, ByVal rowNum As Integer, ByVal backBrush As System.Drawing.Brush, ByVal foreBrush As System.Drawing.Brush, ByVal alignToRight As Boolean)

            ' Passes trueBrush in place of backBrush, so every row ignores the grid's background
            ' brush.
            MyBase.Paint(g, bounds, source, rowNum, trueBrush, foreBrush, alignToRight)
        End Sub

    End Class

End Module
