' A UTF-8 encoding whose GetPreamble returns an empty array, so writers using it put no byte-order
' mark in front of the text.
Imports System.Text

Namespace ADbasic6
Public Class UTF8EncodingWithoutPreamble
    Inherits UTF8Encoding

    Private Preamble(-1) As Byte

    Public Overrides Function GetPreamble() As Byte()
        Return Preamble
    End Function

End Class
End Namespace
