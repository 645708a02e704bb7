' Checks whether an example fits the current processor and system using tokens from a
' space-separated parameter string; when a required token is missing the user is asked and may
' continue anyway.
Namespace ADbasic6
Public Class cExamplesParameter

    Private Parameter As String()

    Sub New(ByVal Parameter As String)
        Dim teil() As String
        ' Splits on single spaces, so two spaces in a row produce an empty token.
        teil = Parameter.Split(CType(" ", Char))
        Me.Parameter = teil
    End Sub

    ''' <summary>
    ''' Exact, case-sensitive comparison with each token.
    ''' </summary>
    Public Function istInDenParametern(ByVal suche As String) As Boolean
        For Each Element In Parameter
            If Element = suche Then Return True
        Next
        Return False
    End Function

    Function Processor_Pruefen() As Boolean

        ' PA accepts any processor; otherwise the token must be P followed by TiCoNr, for example
        ' P2 when TiCoNr is 2.
        If istInDenParametern("PA") Then Return True
        If istInDenParametern("P" & FCompilerOptions.TiCoNr) Then Return True

        Dim Antwort As DialogResult
        Antwort = FrageDialog(eFrage.HilfeDemo_FalscherProzessor, "")

        If Antwort = Windows.Forms.DialogResult.OK Then
            Return True
        Else
            Return False
        End If

    End Function
    Public Function Hardware_Pruefen() As Boolean

        Dim hardware As String

        ' SA accepts any system; GoldII needs SG2 and ProII needs SP2.
        If istInDenParametern("SA") Then Return True

        hardware = ""
        Select Case FCompilerOptions.ADwinSystem
            Case FCompilerOptions.eADwinSystem.GoldII
                hardware &= "SG2"
            Case FCompilerOptions.eADwinSystem.ProII
                hardware &= "SP2"
        End Select

        If istInDenParametern(hardware) Then Return True

        Dim Antwort As DialogResult
        Antwort = FrageDialog(eFrage.HilfeDemo_FalscheHardware, "")

        If Antwort = Windows.Forms.DialogResult.OK Then
            Return True
        Else
            Return False
        End If

    End Function
    Public Function AllesOK() As Boolean

        ' The processor check runs first and a refusal returns at once, so the hardware dialog
        ' never follows a declined processor dialog.
        If Processor_Pruefen() = False Then Return False
        If Hardware_Pruefen() = False Then Return False

        Return True

    End Function
End Class

End Namespace
