' A grid that ignores the Delete key unless it is bound to the CANdb member.
Option Strict On
Option Explicit On 

Public Class datagrid_custom
  Inherits JKomponente.datagrid_custom

  Public Overrides Function PreProcessMessage(ByRef msg As System.Windows.Forms.Message) As Boolean
    Dim keyData As System.Windows.Forms.Keys = CType(msg.WParam.ToInt32() And &HFFFF, Keys)

    If Not Me.DataMember = "CANdb" Then
      ' The low 16 bits of WParam hold the key code. Returning True for key-down 0x100 marks the
      ' message as handled.
      If ((msg.Msg = &H100) And (keyData = Keys.Delete)) Then
        Return True
      End If
    End If

    Return MyBase.PreProcessMessage(msg)
  End Function
End Class
