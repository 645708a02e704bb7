' Gives access to the numbered global integer parameters of an AlreViaSystem. Parameter reads and
' writes one value through NativeMethods.GetPar and SetPar. Each access first checks the number
' with Tools.CheckParameterNumber, and a nonzero processor status becomes an
' AlreViaSystemException. ParameterList is a one-based list of Parameter objects with bulk reads.
' Its GetAsArray overloads all end in the Sub form, which checks the start number, the range and
' the target array before one GetParAll call fills the array.
#Const CODE_ANALYSIS = True

Namespace Driver

#Region "Parameter"

    ''' <summary>Provides access to a global integer parameter.</summary>
    Public Class Parameter

        Private _alreviaSystem As AlreViaSystem
        ''' <summary>
        ''' The number is validated on every Value access rather than here, so an invalid number
        ''' only fails when Value is first read or written.
        ''' </summary>
        Private _parameterNumber As Integer

        ''' <summary>
        ''' Used as the count for a full read: starting at 1 with count 80 covers parameters 1 to
        ''' 80.
        ''' </summary>
        Public Shared ReadOnly MaxIndex As Integer = 80

        Friend Sub New(ByVal alreviaSystem As AlreViaSystem, ByVal parameterNumber As Integer)
            Me._alreviaSystem = alreviaSystem
            Me._parameterNumber = parameterNumber
        End Sub

        ''' <summary>Gets or sets the value of the parameter.</summary>
        <System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Design", "CA1065:DoNotRaiseExceptionsInUnexpectedLocations")> _
        Public Property Value() As Integer
            Get
                Dim processorStatus As Integer
                Dim ex As Exception = Tools.CheckParameterNumber(Me._parameterNumber)
                If Not ex Is Nothing Then Throw ex
                ' The result is returned only when the status checked below is 0; any other status
                ' is thrown with that status.
                Dim result As Integer = Me._alreviaSystem.NativeMethods.GetPar(Me._parameterNumber, processorStatus)
                If processorStatus <> 0 Then
                    Throw New AlreViaSystemException(processorStatus)
                End If
                Return result
            End Get
            Set(ByVal value As Integer)
                ' Set to 0 before the call, so only a status written by SetPar can lead to the
                ' exception below.
                Dim processorStatus As Integer = 0
                Dim ex As Exception = Tools.CheckParameterNumber(Me._parameterNumber)
                If Not ex Is Nothing Then Throw ex
                Me._alreviaSystem.NativeMethods.SetPar(Me._parameterNumber, value, processorStatus)
                If processorStatus <> 0 Then
                    Throw New AlreViaSystemException(processorStatus)
                End If
            End Set
        End Property

    End Class

    ''' <summary>Provides access to the global integer parameters.</summary>
    Public Class ParameterList
        Inherits OneBasedList(Of Parameter)

        ''' <summary>
        ''' Used only by the bulk read; the constructor does not add any Parameter items to the
        ''' list.
        ''' </summary>
        Private _AlreViaSystem As AlreViaSystem

        <System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Advanced)> _
        Friend Sub New(ByVal alreviaSystem As AlreViaSystem)
            Me._AlreViaSystem = alreviaSystem
        End Sub

        Public Function GetAsArray() As Integer()
            ' Reads all parameters into a zero-based array of length MaxIndex.
            Return Me.GetAsArray(1, Parameter.MaxIndex, FirstArrayIndex.Zero)
        End Function

        Public Function GetAsArray(ByVal firstArrayIndex As FirstArrayIndex) As Integer()
            ' The enum is checked before its numeric value is used as an array offset.
            Dim ex As Exception = Tools.CheckEnum(GetType(FirstArrayIndex), firstArrayIndex, "firstArrayIndex")
            If Not ex Is Nothing Then Throw ex
            Return Me.GetAsArray(1, Parameter.MaxIndex, firstArrayIndex)
        End Function

        Public Function GetAsArray(ByVal startParameter As Integer, ByVal count As Integer) As Integer()
            Return Me.GetAsArray(startParameter, count, FirstArrayIndex.Zero)
        End Function

        Public Function GetAsArray(ByVal startParameter As Integer, ByVal count As Integer, ByVal firstArrayIndex As FirstArrayIndex) As Integer()
            Dim ex As Exception = Tools.CheckEnum(GetType(FirstArrayIndex), firstArrayIndex, "firstArrayIndex")
            If Not ex Is Nothing Then Throw ex
            ' The enum's numeric value is the offset: with offset 1 and count 5 the bounds are 0
            ' to 5, values land in 1 to 5, and slot 0 stays 0.
            Dim result(count - 1 + CInt(firstArrayIndex)) As Integer
            Me.GetAsArray(startParameter, count, result, CInt(firstArrayIndex))
            Return result
        End Function

        Public Sub GetAsArray(ByVal startParameter As Integer, ByVal count As Integer, ByVal pcArray() As Integer, ByVal pcArrayIndex As Integer)
            Dim processorStatus As Integer
            ' The checks run in order: start number, then start plus count against the parameter
            ' limit, then pcArrayIndex plus count against pcArray.Length. The native call happens
            ' only when all three pass, and a Nothing array fails at .Length.
            Dim ex As Exception = Tools.CheckParameterNumber(startParameter)
            If Not ex Is Nothing Then Throw ex
            ex = Tools.CheckParameterLimit(startParameter, count)
            If Not ex Is Nothing Then Throw ex
            ex = Tools.CheckArrayParameters(pcArrayIndex, count, pcArray.Length)
            If Not ex Is Nothing Then Throw ex
            ' Fills pcArray from pcArrayIndex onward with count values starting at startParameter.
            Me._AlreViaSystem.NativeMethods.GetParAll(startParameter, count, pcArray, pcArrayIndex, processorStatus)
            If processorStatus <> 0 Then
                Throw New AlreViaSystemException(processorStatus)
            End If
        End Sub

    End Class

#End Region

End Namespace
