' Checks a space-separated example parameter string against the compiler's current processor and
' ADwin system, where tokens "PA" and "SA" accept any processor or system. If no token matches, a
' question dialog still lets the user accept. AllesOK runs the processor check first and asks
' about hardware only if that passed.
Namespace ADbasic6
Public Class cExamplesParameter

  Private Parameter As String()

  Public Sub New(Parameter As String)
    ' Splitting on a single space means repeated spaces produce empty tokens.
    Me.Parameter = Parameter.Split(" ")
  End Sub

  ''' <summary>
  ''' Compares whole tokens exactly and case-sensitively, so "P12" does not match "P121".
  ''' </summary>
  Public Function istInDenParametern(suche As String) As Boolean
    For Each p In Me.Parameter
      If p = suche Then
        Return True
      End If
    Next
    Return False
  End Function


  Public Function Processor_Pruefen() As Boolean
    If istInDenParametern("PA") Then Return True
    ' For example, processor 12 needs the token "P12".
    If istInDenParametern("P" & FCompilerOptions.intProcessor.ToString) Then Return True
    If ModulGlobal.FrageDialog(eFrage.HilfeDemo_FalscherProzessor, "") = Windows.Forms.DialogResult.OK Then Return True
    Return False
  End Function

  Public Function Hardware_Pruefen() As Boolean
    If istInDenParametern("SA") Then Return True
    Dim HW As String = ""
    Select Case FCompilerOptions.ADwinSystem
      Case FCompilerOptions.eADwinSystem.Pro
        HW &= "SP1"
      Case FCompilerOptions.eADwinSystem.Gold
        HW &= "SG1"
      Case FCompilerOptions.eADwinSystem.L16
        HW &= "SL"
      Case FCompilerOptions.eADwinSystem.Card
        HW &= "SC"
      Case FCompilerOptions.eADwinSystem.X
        HW &= "SX"
      Case FCompilerOptions.eADwinSystem.GoldIII
        HW &= "SG3"
      Case FCompilerOptions.eADwinSystem.GoldII
        HW &= "SG2"
      Case FCompilerOptions.eADwinSystem.ProII
        HW &= "SP2"
    End Select

    If istInDenParametern(HW) Then Return True
    If ModulGlobal.FrageDialog(eFrage.HilfeDemo_FalscheHardware, "") = Windows.Forms.DialogResult.OK Then Return True
    Return False
  End Function

  Public Function AllesOK() As Boolean
    Dim OK As Boolean = Processor_Pruefen()
    If OK Then OK = Hardware_Pruefen()
    Return OK
  End Function

End Class
End Namespace
