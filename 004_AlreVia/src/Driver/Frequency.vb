' Wraps a frequency in hertz and turns it into text with a chosen or automatically picked unit
' prefix. The Auto choice compares the value against powers of 1000, then calls the same ToString
' again with the chosen prefix. That call scales the number and hands it to Tools.NumberToString
' with the caller's format string. ProcessFrequency and ProcessorFrequency inherit this behaviour
' and only add overloads that forward to the base formatting with Auto or a given prefix.
Imports System.ComponentModel

Namespace Driver
	Public Class Frequency
		Private _Frequency As Double

		''' <summary>
		''' Leaves _Frequency at its default of 0, which Auto formats in millihertz.
		''' </summary>
		Friend Sub New()
		End Sub

		Friend Sub New(ByVal frequency As Double)
			_Frequency = frequency
		End Sub

		Public ReadOnly Property Value() As Double
			Get
				Return _Frequency
			End Get
		End Property

		''' <summary>
		''' Scales _Frequency (hertz) by the prefix and appends the unit. For example, with a value
		''' of 2,500,000 and Auto, the value is not below 1,000,000 but is below 1,000,000,000, so
		''' MegaHertz is chosen and the text is 2.5 formatted with formatString, followed by " MHz".
		''' </summary>
		Public Overloads Function ToString(ByVal prefixFormat As Frequency.PrefixFormat, ByVal formatString As String) As String
			Select Case prefixFormat
				Case Frequency.PrefixFormat.Auto
					' Every value below 1, including zero and negative values, falls into the
					' millihertz branch. The Else branch takes everything from one billion upward.
					If _Frequency < 1.0# Then
						Return Me.ToString(Frequency.PrefixFormat.MilliHertz, formatString)
					ElseIf _Frequency < 1000.0# Then
						Return Me.ToString(Frequency.PrefixFormat.Hertz, formatString)
					ElseIf _Frequency < (1000.0# * 1000.0#) Then
						Return Me.ToString(Frequency.PrefixFormat.KiloHertz, formatString)
					ElseIf _Frequency < (1000.0# * 1000.0# * 1000.0#) Then
						Return Me.ToString(Frequency.PrefixFormat.MegaHertz, formatString)
					Else
						Return Me.ToString(Frequency.PrefixFormat.GigaHertz, formatString)
					End If
				Case Frequency.PrefixFormat.GigaHertz
					Return Tools.NumberToString( _
					  _Frequency _
					    / (1000.0# * 1000.0# * 1000.0#), _
					  formatString) & " GHz"
				Case Frequency.PrefixFormat.Hertz
					Return Tools.NumberToString(_Frequency, formatString) & " Hz"
				Case Frequency.PrefixFormat.KiloHertz
					Return Tools.NumberToString(_Frequency / 1000.0#, formatString) & " kHz"
				Case Frequency.PrefixFormat.MegaHertz
					Return Tools.NumberToString( _
					  _Frequency / (1000.0# * 1000.0#), _
					  formatString) _
					  & " MHz"
				Case Frequency.PrefixFormat.MilliHertz
					Return Tools.NumberToString(_Frequency * 1000.0#, formatString) & " mHz"
				' An undefined enum value stops in debug builds through the assert. Release builds
				' fall back to plain hertz.
				Case Else
					Debug.Assert(False)
					Return Tools.NumberToString(_Frequency, formatString) & " Hz"
			End Select
		End Function

		Public Overloads Function ToString(ByVal format As PrefixFormat) As String
			' "G" is the general numeric format, so digits are not cut to a fixed count.
			Return Me.ToString(format, "G")
		End Function
		Public Overrides Function ToString() As String
			Return Me.ToString(PrefixFormat.Auto)
		End Function

		Public Overloads Function ToString(ByVal format As String) As String
			Return Me.ToString(PrefixFormat.Auto, format)
		End Function


		''' <summary>
		''' Auto is 0, so an uninitialized PrefixFormat variable selects automatic prefixing.
		''' </summary>
		Public Enum PrefixFormat As Integer
			Auto = 0
			MilliHertz = 1
			Hertz = 2
			KiloHertz = 3
			MegaHertz = 4
			GigaHertz = 5
		End Enum
	End Class

	<EditorBrowsable(EditorBrowsableState.Advanced), Browsable(False)> Public Class ProcessFrequency
		Inherits Frequency

		''' <summary>
		''' Hides the base Value by name and returns the same stored number.
		''' </summary>
		Public ReadOnly Property Value() As Double
			Get
				Return MyBase.Value
			End Get
		End Property

		Public Sub New(ByVal frequency As Double)
			MyBase.New(frequency)
		End Sub

		<Obsolete("Please use ToString(ADwin.Driver.Frequency.PrefixFormat) instead.")> _
		Public Overloads Function ToString(ByVal frequencyFormat As ProcessFrequencyFormat) As String
			' CType converts the enum by its underlying integer. Each ProcessFrequencyFormat
			' member therefore maps to the PrefixFormat member with the same number.
			Return MyBase.ToString(CType(frequencyFormat, Frequency.PrefixFormat))
		End Function
		Public Overloads Function ToString(ByVal frequencyFormat As Frequency.PrefixFormat) As String
			Return MyBase.ToString(frequencyFormat)
		End Function

		Public Overrides Function ToString() As String
			Return MyBase.ToString(PrefixFormat.Auto)
		End Function
	End Class

	<Browsable(False), EditorBrowsable(EditorBrowsableState.Advanced)> Public Class ProcessorFrequency
		Inherits Frequency

		Friend Sub New(ByVal frequency As Double)
			MyBase.New(frequency)
		End Sub

		Public ReadOnly Property Value() As Double
			Get
				Return MyBase.Value
			End Get
		End Property

		<Obsolete("Please use ToString(Frequency.PrefixFormat) instead.")> _
		Public Overloads Function ToString(ByVal frequencyFormat As PrefixFormat) As String
			Return MyBase.ToString(frequencyFormat)
		End Function

		Public Overrides Function ToString() As String
			Return MyBase.ToString(PrefixFormat.Auto)
		End Function
	End Class
End Namespace
