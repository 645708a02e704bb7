' BAS_DMO1: the process that the demo basdmo1 loads as process 1 (BAS_DMO1.T91, T9).
' It measures ADC channel 1, keeps the smallest value in Par_1 and the largest in Par_2,
' and sets Par_10 = 1 once both hold a value.

Dim value As Long

Init:
  Processdelay = 40000
  Par_1 = 65535
  Par_2 = 0
  Par_10 = 0

Event:
  value = ADC(1)
  If (value < Par_1) Then
    Par_1 = value
  EndIf
  If (value > Par_2) Then
    Par_2 = value
  EndIf
  Par_10 = 1
