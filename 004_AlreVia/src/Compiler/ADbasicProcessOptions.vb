Imports AlreVia.Driver
Imports System.Globalization

Namespace Compiler

  ''' <summary>
  ''' The process settings handed to the ADbasic compiler. Each property set to a value gives
  ''' one switch: /PN process number, /PH or /PL level priority, /PD delay, /ET or /EE trigger
  ''' source, /O optimization level, /D debug mode, /T timing analyzer, /PS stack size (T12).
  ''' A property left at its default (0, Unknown, -1, False) gives no switch.
  ''' </summary>
  Public Class ADbasicProcessOptions

    Private _ProcessNumber As Integer
    ''' <summary>1 to 15; 0 leaves the number of the source file.</summary>
    Public Property ProcessNumber() As Integer
      Get
        Return _ProcessNumber
      End Get
      Set(ByVal value As Integer)
        If value < 0 Or value > Process.MaxIndex Then Throw New ArgumentOutOfRangeException("value")
        _ProcessNumber = value
      End Set
    End Property

    Public Property Priority() As ProcessPriority = ProcessPriority.Unknown

    Private _LowPriorityLevel As Integer
    ''' <summary>-10 to 10, used with Priority Low.</summary>
    Public Property LowPriorityLevel() As Integer
      Get
        Return _LowPriorityLevel
      End Get
      Set(ByVal value As Integer)
        If value < -10 Or value > 10 Then Throw New ArgumentOutOfRangeException("value")
        _LowPriorityLevel = value
      End Set
    End Property

    ''' <summary>The process delay in processor ticks; 0 gives no switch.</summary>
    Public Property Delay() As Integer

    Public Property TriggerSource() As ProcessTriggerSource = ProcessTriggerSource.Unknown

    ''' <summary>Optimization level 0 to 2 (T12: up to 3); -1 gives no switch.</summary>
    Public Property OptimizeLevel() As Integer = -1

    Public Property DebugMode() As Boolean

    Public Property TimingAnalyzer() As Boolean

    ''' <summary>Stack size of a T12 process; 0 gives no switch.</summary>
    Public Property StackSize() As Integer

    Public Function CreateCommandLineArguments() As List(Of String)
      Dim args As New List(Of String)
      If ProcessNumber > 0 Then args.Add("/PN" & ProcessNumber.ToString(CultureInfo.InvariantCulture))
      Select Case Priority
        Case ProcessPriority.High
          args.Add("/PH")
        Case ProcessPriority.Low
          args.Add("/PL" & LowPriorityLevel.ToString(CultureInfo.InvariantCulture))
      End Select
      If Delay > 0 Then args.Add("/PD" & Delay.ToString(CultureInfo.InvariantCulture))
      Select Case TriggerSource
        Case ProcessTriggerSource.Timer
          args.Add("/ET")
        Case ProcessTriggerSource.External
          args.Add("/EE")
      End Select
      If OptimizeLevel >= 0 Then args.Add("/O" & OptimizeLevel.ToString(CultureInfo.InvariantCulture))
      If DebugMode Then args.Add("/D")
      If TimingAnalyzer Then args.Add("/T")
      If StackSize > 0 Then args.Add("/PS" & StackSize.ToString(CultureInfo.InvariantCulture))
      Return args
    End Function

  End Class

End Namespace
