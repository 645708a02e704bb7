' Mirrors the source model as a target model of file, units, messages and signals, again linked
' through untyped ArrayLists. Its fields are stricter: the message ID is an Integer instead of a
' string, the Motorola and mode flags are Boolean instead of Byte, and the signal type is the
' DBCsignaltypes enum instead of an Integer.
Option Strict On
Option Explicit On 


Imports System.Object
Imports System

Public Module Zielfelder

  Public Class Zielfile
    Public strFileName As String
    Public arlUnit As New ArrayList
  End Class

  Public Class ZielUnit
    Public strName As String
    Public arlMessage As New ArrayList
    Public strComment As String
  End Class

  Public Class ZielMessage
    Public intId As Integer
    Public strName As String
    Public intDLC As Integer
    Public strComment As String
    Public intSignalCount As Integer
    Public arlSignals As New ArrayList
  End Class

  Public Class ZielSignal
    Public strName As String
    Public intSBit As Integer
    Public intBits As Integer
    Public blnMotorola As Boolean
    ''' <summary>
    ''' DBCsignaltypes comes from gin_dll.
    ''' </summary>
    Public enmType As DBCsignaltypes
    Public sngFactor As Double
    Public sngOffset As Double
    Public strUnit As String
    Public blnModeDependent As Boolean
    Public intModeValue As Integer
    Public strComment As String
  End Class

End Module
