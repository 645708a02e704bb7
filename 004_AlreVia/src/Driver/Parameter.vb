' Gives access to floating-point parameters on the ADwin system by parameter number, through the
' system's NativeMethods. FParameter reads or writes one parameter as Single or Double. Each
' access checks the number first and turns a nonzero native error code into an
' ADwinSystemException. FParameterList reads many parameters at once into Single or Double arrays.
' Its overloads all funnel into the four-argument GetAsArraySingle or GetAsArrayDouble. Those
' validate the start number, the parameter range and the target array window, then make a single
' native call.
Imports System.ComponentModel
Imports System.Diagnostics.CodeAnalysis

Namespace Driver
Public Class FParameter
	Private _adwinSystem As ADwinSystem
	Private _parameterNumber As Integer

	Public Shared ReadOnly MaxIndex As Integer = Parameter.MaxIndex

	Friend Sub New(ByVal adwinSystem As ADwinSystem, ByVal parameterNumber As Integer)
		_adwinSystem = adwinSystem
		_parameterNumber = parameterNumber
	End Sub

	''' <summary>
	''' Delegates to ValueAsSingle, so Value and ValueAsSingle share the same checks and native
	''' calls.
	''' </summary>
	<SuppressMessage("Microsoft.Design", "CA1065:DoNotRaiseExceptionsInUnexpectedLocations")> _
	Public Property Value() As Single
		Get
			Return Me.ValueAsSingle
		End Get
		Set(ByVal value As Single)
			Me.ValueAsSingle = value
		End Set
	End Property

	''' <summary>
	''' Uses the separate Double native calls, GetFParDouble and SetFParDouble, instead of the
	''' Single ones.
	''' </summary>
	Public Property ValueAsDouble() As Double
		Get
			Dim ErrorCode As Integer
			' The parameter number is checked on every get and set, not in the constructor. An
			' FParameter built with an out-of-range number is created without complaint and only
			' fails on first access.
			Dim ex As Exception = Tools.CheckParameterNumber(Me._parameterNumber)
			If Not ex Is Nothing Then
				Throw ex
			End If

			Dim dblValue As Double = Me._adwinSystem.NativeMethods.GetFParDouble(Me._parameterNumber, ErrorCode)

			If ErrorCode <> 0 Then
				Throw New ADwinSystemException(ErrorCode)
			End If

			Return dblValue
		End Get
		Set(ByVal value As Double)
			Dim ErrorCode As Integer = 0
			Dim ex As Exception = Tools.CheckParameterNumber(_parameterNumber)
			If Not ex Is Nothing Then
				Throw ex
			End If
			_adwinSystem.NativeMethods.SetFParDouble(_parameterNumber, value, ErrorCode)

			If ErrorCode <> 0 Then
				Throw New ADwinSystemException(ErrorCode)
			End If
		End Set
	End Property

	Public Property ValueAsSingle() As Single
		Get
			Dim ErrorCode As Integer
			Dim ex As Exception = Tools.CheckParameterNumber(_parameterNumber)
			If Not ex Is Nothing Then
				Throw ex
			End If

			Dim result As Single = _adwinSystem.NativeMethods.GetFPar(_parameterNumber, ErrorCode)
			If ErrorCode <> 0 Then
				Throw New ADwinSystemException(ErrorCode)
			End If
			Return result
		End Get
		Set(ByVal value As Single)
			Dim ErrorCode As Integer = 0
			Dim ex As Exception = Tools.CheckParameterNumber(_parameterNumber)
			If Not ex Is Nothing Then
				Throw ex
			End If
			_adwinSystem.NativeMethods.SetFPar(_parameterNumber, value, ErrorCode)
			If ErrorCode <> 0 Then
				Throw New ADwinSystemException(ErrorCode)
			End If
		End Set
	End Property
End Class


Public Class FParameterList
	Inherits OneBasedList(Of FParameter)

	Private _ADwinSystem As ADwinSystem

	<EditorBrowsable(EditorBrowsableState.Advanced)> _
	Friend Sub New(ByVal adwinSystem As ADwinSystem)
		_ADwinSystem = adwinSystem
	End Sub


	Public Function GetAsArray() As Single()
		' Reads parameters 1 through MaxIndex into a zero-based array whose length is MaxIndex.
		Return Me.GetAsArraySingle(1, FParameter.MaxIndex, FirstArrayIndex.Zero)
	End Function

	Public Function GetAsArray(ByVal firstArrayIndex As FirstArrayIndex) As Single()
      Dim e As Exception = Tools.CheckEnum(GetType(FirstArrayIndex), firstArrayIndex, "firstArrayIndex")
      If Not e Is Nothing Then Throw e

		Return Me.GetAsArraySingle(1, FParameter.MaxIndex, firstArrayIndex)
	End Function

	Public Function GetAsArray( _
	   ByVal startParameter As Integer, _
	   ByVal count As Integer) As Single()
		Return Me.GetAsArraySingle(startParameter, count, FirstArrayIndex.Zero)
	End Function

	Public Function GetAsArray( _
		 ByVal startParameter As Integer, _
		 ByVal count As Integer, _
		 ByVal firstArrayIndex As FirstArrayIndex) As Single()
		Return Me.GetAsArraySingle(startParameter, count, firstArrayIndex)
	End Function

	Public Sub GetAsArray( _
			ByVal startParameter As Integer, _
			ByVal count As Integer, _
			ByVal pcArray As Single(), _
			ByVal pcArrayIndex As Integer)
		Me.GetAsArraySingle(startParameter, count, pcArray, pcArrayIndex)
	End Sub
	Public Function GetAsArraySingle() As Single()
		Return Me.GetAsArraySingle(1, FParameter.MaxIndex, FirstArrayIndex.Zero)
	End Function
	Public Function GetAsArraySingle(ByVal firstArrayIndex As FirstArrayIndex) As Single()
      ' Rejects values not defined in FirstArrayIndex before they are used to size the array.
      Dim e As Exception = Tools.CheckEnum(GetType(FirstArrayIndex), firstArrayIndex, "firstArrayIndex")
      If Not e Is Nothing Then Throw e

		Return Me.GetAsArraySingle(1, FParameter.MaxIndex, firstArrayIndex)
	End Function
	Public Function GetAsArraySingle( _
	   ByVal startParameter As Integer, _
	   ByVal count As Integer) As Single()

		Return Me.GetAsArraySingle(startParameter, count, FirstArrayIndex.Zero)
	End Function
	Public Function GetAsArraySingle( _
		   ByVal startParameter As Integer, _
		   ByVal count As Integer, _
		   ByVal firstArrayIndex As FirstArrayIndex) As Single()

      Dim e As Exception = Tools.CheckEnum(GetType(FirstArrayIndex), firstArrayIndex, "firstArrayIndex")
      If Not e Is Nothing Then Throw e

		' The upper bound count - 1 + firstArrayIndex makes the array length count plus the enum's
		' numeric value. That same value is then passed as pcArrayIndex, so the leading slots stay
		' at 0. For example, with count 3 and a firstArrayIndex whose value is 1, the length is 4,
		' elements 1 to 3 are filled and element 0 stays 0.
		Dim values As Single() = New Single(count - 1 + firstArrayIndex) {}
		Me.GetAsArraySingle(startParameter, count, values, firstArrayIndex)
		Return values
	End Function
	Public Sub GetAsArraySingle( _
			ByVal startParameter As Integer, _
			ByVal count As Integer, _
			ByVal pcArray As Single(), _
			ByVal pcArrayIndex As Integer)

		Dim ErrorCode As Integer
		' The checks run in a fixed order: start number, then the parameter range from start
		' through count, then whether count elements fit into pcArray from pcArrayIndex. Because
		' all of them run before the native call, bad input never reaches the device and never
		' partly fills the array.
		Dim exception As Exception = Tools.CheckParameterNumber(startParameter)
		If Not exception Is Nothing Then
			Throw exception
		End If

		exception = Tools.CheckParameterLimit(startParameter, count)
      If Not exception Is Nothing Then
          Throw exception
      End If

		exception = Tools.CheckArrayParameters(pcArrayIndex, count, _
		  pcArray.Length)
      If Not exception Is Nothing Then
          Throw exception
      End If

		' Fills count elements of pcArray in place, beginning at pcArrayIndex, with the parameters
		' that start at startParameter.
		_ADwinSystem.NativeMethods.GetFParAll(startParameter, count, _
		  pcArray, pcArrayIndex, ErrorCode)

		If ErrorCode <> 0 Then
			Throw New ADwinSystemException(ErrorCode)
		End If
	End Sub

	Public Function GetAsArrayDouble() As Double()
           Return Me.GetAsArrayDouble(1, FParameter.MaxIndex, FirstArrayIndex.Zero)
	End Function
	Public Function GetAsArrayDouble(ByVal firstArrayIndex As FirstArrayIndex) As Double()
      Dim e As Exception = Tools.CheckEnum(GetType(FirstArrayIndex), firstArrayIndex, "firstArrayIndex")
      If Not e Is Nothing Then Throw e

		Return Me.GetAsArrayDouble(1, FParameter.MaxIndex, firstArrayIndex)
	End Function
	Public Function GetAsArrayDouble( _
	   ByVal startParameter As Integer, _
	   ByVal count As Integer) As Double()

		Return Me.GetAsArrayDouble(startParameter, count, FirstArrayIndex.Zero)
	End Function
	Public Function GetAsArrayDouble( _
		   ByVal startParameter As Integer, _
		   ByVal count As Integer, _
		   ByVal firstArrayIndex As FirstArrayIndex) As Double()

      Dim e As Exception = Tools.CheckEnum(GetType(FirstArrayIndex), firstArrayIndex, "firstArrayIndex")
      If Not e Is Nothing Then Throw e

      ' The array is sized the same way as in the Single version, so leading slots below
      ' firstArrayIndex stay 0.
      Dim values(count - 1 + firstArrayIndex) As Double
      Me.GetAsArrayDouble(startParameter, count, values, firstArrayIndex)
      Return values
   End Function
   Public Sub GetAsArrayDouble( _
         ByVal startParameter As Integer, _
         ByVal count As Integer, _
         ByVal pcArray As Double(), _
         ByVal pcArrayIndex As Integer)

      Dim ErrorCode As Integer
      ' Uses the same check order as GetAsArraySingle. Only the native call differs, reading
      ' Double values instead.
      Dim exception As Exception = Tools.CheckParameterNumber(startParameter)
      If Not exception Is Nothing Then
         Throw exception
      End If

      exception = Tools.CheckParameterLimit(startParameter, count)
      If Not exception Is Nothing Then
          Throw exception
      End If

      exception = Tools.CheckArrayParameters(pcArrayIndex, count, _
          pcArray.Length)
      If Not exception Is Nothing Then
          Throw exception
      End If

      _ADwinSystem.NativeMethods.GetFParAllDouble( _
          startParameter, count, pcArray, _
          pcArrayIndex, ErrorCode)

      If ErrorCode <> 0 Then
         Throw New ADwinSystemException(ErrorCode)
      End If
   End Sub
End Class
End Namespace
