' Holds the source-side data model of CAN units. A Quellfile lists units, each unit lists
' messages, and each message lists its signals. The lists are untyped ArrayLists, so under Option
' Strict each element must be cast back to its class when it is read.
Option Strict On
Option Explicit On 


Public Module Quellfelder

  Public Class Quellfile
    Public strFileName As String
    Public arlUnit As New ArrayList

  End Class

  Public Class QuellUnit
    Public BusUnitName As String
    Public arlMessage As New ArrayList
    Public strComment As String
  End Class

  Public Class QuellSignal
    Public SigName As String
    Public SBit As Integer
    Public bits As Integer
    Public Motorola As Byte
    Public Typ As Integer
    Public Factor As Double
    Public Offset As Double
    Public Unitstr As String
    Public SignalMinValue As Double
    Public SignalMaxValue As Double
    Public ModeDependent As Byte
    Public ModeValue As Integer
  End Class

  Public Class QuellMessage
    Public strId As String
    Public VectorId As Integer
    Public MsgName As String

    Public DLC As Byte
    Public MessageFrameFormat As Long
    Public Comment As String
    Public SignalCount As Integer
    Public arlSignals As New ArrayList
    Public Unit As String
  End Class

End Module
