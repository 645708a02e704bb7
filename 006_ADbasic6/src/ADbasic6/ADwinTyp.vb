' Pairs two device model names with integer codes as constants.
Namespace ADbasic6
Public Class ADwinTyp
    Public Const GoldII As String = "ADwin-Gold II"
    Public Const ProII As String = "ADwin-Pro II"
    ''' <summary>
    ''' Each code pairs with the same-prefix name.
    ''' </summary>
    Public Const GoldII_Wert As Integer = 5000
    Public Const ProII_Wert As Integer = 6000

End Class
End Namespace
