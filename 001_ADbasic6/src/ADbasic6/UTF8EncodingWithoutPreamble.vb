' UTF-8 encoding whose GetPreamble returns an empty array, so output carries no byte-order mark.
Imports System.Text

Namespace ADbasic6
Public Class UTF8EncodingWithoutPreamble
  Inherits UTF8Encoding

  Dim Preamble() As Byte

  Public Sub New()
    Me.Preamble = New Byte() {}
  End Sub

  Public Overrides Function GetPreamble() As Byte()
    Return Preamble
  End Function

End Class
End Namespace
