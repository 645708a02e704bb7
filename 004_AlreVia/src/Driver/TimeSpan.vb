Namespace Driver

    ''' <summary>
    ''' A time span in seconds, formatted with a unit prefix (like Frequency).
    ''' Optimal picks the prefix from the magnitude: 0.002 s gives "2 ms".
    ''' </summary>
    Public Class TimeSpan
        ''' <summary>
        ''' Held in seconds; a prefix only scales it when it is formatted.
        ''' </summary>
        Private _Seconds As Double

        Friend Sub New(ByVal seconds As Double)
            _Seconds = seconds
        End Sub

        ''' <summary>
        ''' Optimal calls this method again with a fixed prefix, so the scaling is done in one
        ''' branch only.
        ''' </summary>
        Public Overloads Function ToString(ByVal prefixFormat As TimeSpan.PrefixFormat, ByVal formatString As String) As String
            Select Case prefixFormat
                Case TimeSpan.PrefixFormat.Optimal
                    Dim magnitude As Double = Math.Abs(_Seconds)
                    ' Zero goes with values of 1 s and above, so it prints in seconds instead of
                    ' reaching nanoseconds; Abs lets a negative span take the same prefix as its
                    ' positive value.
                    If magnitude >= 1.0# OrElse magnitude = 0.0# Then
                        Return Me.ToString(TimeSpan.PrefixFormat.Seconds, formatString)
                    ElseIf magnitude >= 0.001# Then
                        Return Me.ToString(TimeSpan.PrefixFormat.MilliSeconds, formatString)
                    ElseIf magnitude >= 0.000001# Then
                        Return Me.ToString(TimeSpan.PrefixFormat.MicroSeconds, formatString)
                    Else
                        ' Below 1 µs: 0.0000005 s fails the 0.000001 test, so it is scaled by 1E9
                        ' to 500 and gets " ns".
                        Return Me.ToString(TimeSpan.PrefixFormat.NanoSeconds, formatString)
                    End If
                Case TimeSpan.PrefixFormat.MilliSeconds
                    Return Tools.NumberToString(_Seconds * 1000.0#, formatString) & " ms"
                Case TimeSpan.PrefixFormat.MicroSeconds
                    Return Tools.NumberToString(_Seconds * 1000000.0#, formatString) & " µs"
                Case TimeSpan.PrefixFormat.NanoSeconds
                    Return Tools.NumberToString(_Seconds * 1000000000.0#, formatString) & " ns"
                ' Seconds and any value outside the enum land here, and the number is printed
                ' unscaled with " s".
                Case Else
                    Return Tools.NumberToString(_Seconds, formatString) & " s"
            End Select
        End Function

        Public Overloads Function ToString(ByVal prefixFormat As TimeSpan.PrefixFormat) As String
            Return Me.ToString(prefixFormat, "G")
        End Function

        Public Overrides Function ToString() As String
            Return Me.ToString(PrefixFormat.Optimal)
        End Function

        ''' <summary>
        ''' Optimal is 0, so it is also the default value of this enum.
        ''' </summary>
        Public Enum PrefixFormat As Integer
            Optimal = 0
            Seconds = 1
            MilliSeconds = 2
            MicroSeconds = 3
            NanoSeconds = 4
        End Enum
    End Class

    ''' <summary>
    ''' The delay (cycle time) of a timer triggered process: ticks / ticksPerSecond seconds.
    ''' </summary>
    Public Class ProcessDelay
        Inherits TimeSpan

        Public Sub New(ByVal ticks As Double, ByVal ticksPerSecond As Double)
            ' 40000 ticks at 40000000 ticks per second give 0.001 s, which Optimal formats with
            ' the millisecond prefix.
            MyBase.New(ticks / ticksPerSecond)
        End Sub
    End Class

    ''' <summary>
    ''' The length of one processor tick: 1 / ticksPerSecond seconds (25 ns for a T9).
    ''' </summary>
    Public Class ProcessorTickLength
        Inherits TimeSpan

        Friend Sub New(ByVal ticksPerSecond As Double)
            ' The reciprocal of the tick rate: 1E9 ticks per second give 1E-9 s, which Optimal
            ' formats in nanoseconds.
            MyBase.New(1.0# / ticksPerSecond)
        End Sub
    End Class

End Namespace
