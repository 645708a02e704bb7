' Holds program-wide mutable state: header and body strings with their separators, the current
' message box and message counters, the license flag, the last grid hit test and the ADwin object.
' Any code can change these values, and every later reader sees the change.
Option Strict On
Option Explicit On 

Public Module Variablen

  Public strmodulecan_noHeader As String = "module,can_no,"
  Public strmodulecan_noRumpf As String = "module,can_no,"

  Public strSendMsgboxHeader As String = "send_msgbox"
  Public strTrennungmoduleMessageHeader As String = ","
  Public strTrennungmoduleMessageRumpf As String = ","

  Public strSendMsgboxRumpf As String = "send_msgbox"
  Public strReceiveMsgboxHeader As String = "receive_msgbox"
  Public strReceiveMsgboxRumpf As String = "receive_msgbox"

  Public strTrennungSendReceive As String = ","

  Public strTransmit As String = "TRANSMIT"

  Public intAktMessagebox As Integer = 0
  Public intAktMessage As Integer = 0
  Public blnLicenseOK As Boolean = False
  Public hit As DataGrid.HitTestInfo
  ' The ADwin device the bus monitor works with; errors are read with Get_Last_Error.
  Public AlreVia As New ADbasic6.ClassADwin With {.RaiseException = False}

End Module
