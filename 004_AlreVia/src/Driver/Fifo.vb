Imports System.ComponentModel
Imports System.Diagnostics.CodeAnalysis

Namespace Driver
''' <summary>
''' Accessor for one global Data_ array used as a fifo on the device, addressed by its number.
''' Counts, free space and lengths are queried from the device on every access and never cached.
''' </summary>
<EditorBrowsable(EditorBrowsableState.Never), Browsable(False)> Public Class Fifo
    Private _ADwinSystem As ADwinSystem
    Private _FifoNumber As Integer

    Public Shared ReadOnly MaxIndexExtended As Integer = _
     Data.MaxIndexExtended
    Public Shared ReadOnly MaxIndex As Integer = _
     Data.MaxIndex

    Friend Sub New(ByVal ADwinSystem As ADwinSystem, ByVal index As Integer)
        Me._ADwinSystem = ADwinSystem
        Me._FifoNumber = index
    End Sub

    ''' <summary>
    ''' The getter throws on a device error, which is why the design rule is suppressed. Two reads
    ''' are two native calls and need not return the same value.
    ''' </summary>
    <SuppressMessage("Microsoft.Design", "CA1065:DoNotRaiseExceptionsInUnexpectedLocations")> _
    Public ReadOnly Property Count() As Integer
        Get
            Dim ErrorCode As Integer
            Dim fifoCount As Integer = _ADwinSystem.NativeMethods.GetFifoCount(_FifoNumber, ErrorCode)

            If ErrorCode <> 0 Then
                Throw New ADwinSystemException(ErrorCode)
            End If
            Return fifoCount
        End Get
    End Property

    <SuppressMessage("Microsoft.Design", "CA1065:DoNotRaiseExceptionsInUnexpectedLocations")> _
    Public ReadOnly Property Free() As Integer
        Get
            Dim ErrorCode As Integer
            Dim fifoFree As Integer = _
              _ADwinSystem.NativeMethods.GetFifoEmpty(Me._FifoNumber, _
              ErrorCode)
            If ErrorCode <> 0 Then
                Throw New ADwinSystemException(ErrorCode)
            End If

            Return fifoFree
        End Get
    End Property

    <SuppressMessage("Microsoft.Design", "CA1065:DoNotRaiseExceptionsInUnexpectedLocations")> _
    <Browsable(False)> _
    Public ReadOnly Property DataType() As TypeCode
        Get
            ' Taken from the Datas entry with the same number, not from a native fifo query.
            Return Me._ADwinSystem.Datas(Me._FifoNumber).DataType
        End Get
    End Property
  
    <Browsable(False), _
      SuppressMessage("Microsoft.Design", "CA1065:DoNotRaiseExceptionsInUnexpectedLocations")> _
    Public ReadOnly Property Exists() As Boolean
        Get
            ' Returns False for a zero length, but still throws when the device reports an error
            ' code.
            Dim ErrorCode As Integer
            Dim dataLength As Integer = _
              _ADwinSystem.NativeMethods.GetDataLength(Me._FifoNumber, ErrorCode)

            If ErrorCode <> 0 Then
                Throw New ADwinSystemException(ErrorCode)
            End If
            Return dataLength > 0
        End Get
    End Property

    <SuppressMessage("Microsoft.Design", "CA1065:DoNotRaiseExceptionsInUnexpectedLocations")> _
    Public ReadOnly Property Length() As Integer
        Get
            Dim ErrorCode As Integer
            Dim dataLength As Integer = _
              _ADwinSystem.NativeMethods.GetDataLength(Me._FifoNumber, ErrorCode)
            If ErrorCode <> 0 Then
                Throw New ADwinSystemException(ErrorCode)
            End If

            ' Unlike Exists, a zero length here counts as a missing array and raises an exception.
            If dataLength = 0 Then
                Throw New ADwinSystemException( _
                  String.Format("Global array Data_[{0}] (As Fifo) does not exist on ADwin system.", _
                  Me._FifoNumber))
            End If

            Return dataLength
        End Get
    End Property

    Public Sub Clear()
        Dim ErrorCode As Integer
        ' A nonzero error code from the native call becomes an ADwinSystemException. The same
        ' pattern follows every native call in this class.
        _ADwinSystem.NativeMethods.ClearFifo(_FifoNumber, ErrorCode)
        If ErrorCode <> 0 Then
            Throw New ADwinSystemException(ErrorCode)
        End If
    End Sub

    Public Function IsFifo() As Boolean
        Return Me._ADwinSystem.Datas(Me._FifoNumber).IsFifo()
    End Function

    Public Function GetAsInt8() As Byte()
        Return Me.GetAsInt8(Me.Count)
    End Function
    Public Function GetAsInt8(ByVal count As Integer) As Byte()
        ' The upper bound works out to count - 1, so the array holds exactly count elements. A
        ' count of 0 gives an empty array.
        Dim result As Byte() = New Byte(count - 1 + 1 - 1) {}
        Me.GetAsInt8(count, result, 0)
        Return result
    End Function
    Public Function GetAsInt8(ByVal pcArray As Byte()) As Integer
        Return Me.GetAsInt8(pcArray, 0)
    End Function
    Public Sub GetAsInt8(ByVal count As Integer, ByVal pcArray As Byte())
        Me.GetAsInt8(count, pcArray, 0)
    End Sub
    Public Function GetAsInt8( _
      ByVal pcArray As Byte(), _
      ByVal pcArrayIndex As Integer) As Integer
        ' Count is read once, used for the read and returned. The caller therefore learns how many
        ' elements were written into pcArray.
        Dim fifoCount As Integer = Me.Count
        Me.GetAsInt8(fifoCount, pcArray, pcArrayIndex)
        Return fifoCount
    End Function
    Public Sub GetAsInt8( _
      ByVal count As Integer, _
      ByVal pcArray As Byte(), _
      ByVal pcArrayIndex As Integer)
        Dim ErrorCode As Integer
        ' Index, count and array length are checked before the device is touched. The helper
        ' returns the exception instead of throwing it, and a non-Nothing result is thrown here.
        Dim exception As Exception = Tools.CheckArrayParameters(pcArrayIndex, count, pcArray.Length)
        If (Not (exception) Is Nothing) Then
            Throw exception
        End If
        ' Checked before the read, so a fifo holding fewer than count elements fails with nothing
        ' read. Count is queried again here, separately from any count the caller passed in.
        If count > Me.Count Then
            Throw New ADwinSystemException("Not enough elements in fifo.")
        End If
        _ADwinSystem.NativeMethods.GetFifoInt8(pcArray, pcArrayIndex, _
            Me._FifoNumber, count, ErrorCode)
        If ErrorCode <> 0 Then
            Throw New ADwinSystemException(ErrorCode)
        End If
    End Sub

    Public Function GetAsInt16() As Short()
        Return Me.GetAsInt16(Me.Count)
    End Function
    Public Function GetAsInt16(ByVal count As Integer) As Short()
        ' The array holds exactly count elements, as in GetAsInt8.
        Dim result As Short() = New Short(count - 1 + 1 - 1) {}
        Me.GetAsInt16(count, result, 0)
        Return result
    End Function
    Public Function GetAsInt16(ByVal pcArray As Short()) As Integer
        Return Me.GetAsInt16(pcArray, 0)
    End Function
    Public Sub GetAsInt16(ByVal count As Integer, ByVal pcArray As Short())
        Me.GetAsInt16(count, pcArray, 0)
    End Sub
    Public Function GetAsInt16( _
      ByVal pcArray As Short(), _
      ByVal pcArrayIndex As Integer) As Integer
        Dim fifoCount As Integer = Me.Count
        Me.GetAsInt16(fifoCount, pcArray, pcArrayIndex)
        Return fifoCount
    End Function
    Public Sub GetAsInt16( _
      ByVal count As Integer, _
      ByVal pcArray As Short(), _
      ByVal pcArrayIndex As Integer)
        Dim ErrorCode As Integer

        ' Same order as GetAsInt8: array bounds, then fifo count, then the native read.
        Dim exception As Exception = _
          Tools.CheckArrayParameters(pcArrayIndex, count, _
          pcArray.Length)

        If Not exception Is Nothing Then
            Throw exception
        End If

        If count > Me.Count Then
            Throw New ADwinSystemException("Not enough elements in fifo.")
        End If

        _ADwinSystem.NativeMethods.GetFifoInt16(pcArray, pcArrayIndex, _
          Me._FifoNumber, count, ErrorCode)
        If ErrorCode <> 0 Then
            Throw New ADwinSystemException(ErrorCode)
        End If
    End Sub

		Public Function GetAsInt32() As Integer()
			Return Me.GetAsInt32(Me.Count)
		End Function
		Public Function GetAsInt32(ByVal count As Integer) As Integer()
			' The array holds exactly count elements, as in GetAsInt8.
			Dim result As Integer() = New Integer(count - 1 + 1 - 1) {}
			Me.GetAsInt32(count, result, 0)
			Return result
		End Function
		Public Function GetAsInt32(ByVal pcArray As Integer()) As Integer
			Return Me.GetAsInt32(pcArray, 0)
		End Function
		Public Sub GetAsInt32(ByVal count As Integer, ByVal pcArray As Integer())
			Me.GetAsInt32(count, pcArray, 0)
		End Sub
		Public Function GetAsInt32( _
		  ByVal pcArray As Integer(), _
		  ByVal pcArrayIndex As Integer) As Integer
			Dim fifoCount As Integer = Me.Count
			Me.GetAsInt32(fifoCount, pcArray, pcArrayIndex)
			Return fifoCount
		End Function
    Public Sub GetAsInt32( _
			ByVal count As Integer, _
			ByVal pcArray As Integer(), _
      ByVal pcArrayIndex As Integer)
      Dim ErrorCode As Integer

      ' Same order as GetAsInt8: array bounds, then fifo count, then the native read.
      Dim exception As Exception = _
         Tools.CheckArrayParameters(pcArrayIndex, count, _
         pcArray.Length)

      If Not exception Is Nothing Then
        Throw exception
      End If

			If count > Me.Count Then
				Throw New ADwinSystemException("Not enough elements in fifo.")
			End If

      _ADwinSystem.NativeMethods.GetFifoInt32(pcArray, pcArrayIndex, _
        Me._FifoNumber, count, ErrorCode)

			If ErrorCode <> 0 Then
				Throw New ADwinSystemException(ErrorCode)
			End If

		End Sub

    ''' <summary>
    ''' Gets all 32 bit integer values as array from this fifo.
    ''' </summary>
    ''' <returns>Array containing all 32 bit integer values of this fifo.</returns>
    ''' <remarks>This method is equal to the GetAsInt32(ByVal count As Integer, 
    ''' ByVal pcArray As Integer(), ByVal pcArrayIndex As Integer) method call.
    ''' </remarks>
    Public Function GetAsInteger() As Integer()
        Return GetAsInt32()
    End Function
    ''' <summary>
    ''' Gets 32 bit integer values as array from this fifo.
    ''' </summary>
    ''' <param name="count">The number of values to be obtained.</param>
    ''' <returns>Array containing the obtained 32 bit integer values of this fifo.</returns>
    ''' <remarks>This method is equal to the GetAsInt32(ByVal count As Integer, 
    ''' ByVal pcArray As Integer(), ByVal pcArrayIndex As Integer) method call.
    ''' </remarks>
    Public Function GetAsInteger(ByVal count As Integer) As Integer()
        Return GetAsInt32(count)
    End Function
    ''' <summary>
    ''' Gets all 32 bit integer values as array from this fifo.
    ''' </summary>
    ''' <param name="pcArray">The integer array to be loaded with data.</param>
    ''' <returns>Amount of the obtained data.</returns>
    ''' <remarks>This method is equal to the GetAsInt32(ByVal count As Integer, 
    ''' ByVal pcArray As Integer(), ByVal pcArrayIndex As Integer) method call when pcArrayIndex is 0.
    ''' </remarks>
    Public Function GetAsInteger(ByVal pcArray As Integer()) As Integer
        Return GetAsInt32(pcArray)
    End Function
    ''' <summary>
    ''' Gets 32 bit integer values as array from this fifo.
    ''' </summary>
    ''' <param name="count">The number of integers to be obtained.</param>
    ''' <param name="pcArray">The array to be loaded with obtained integers.</param>
    ''' <remarks>This method is the same as the GetAsInt32(ByVal count As Integer, 
    ''' ByVal pcArray As Integer(), ByVal pcArrayIndex As Integer) method when pcArrayIndex is 0. The only difference 
    ''' is that pcArray can be larger than count; elements are assigned at the beginning.</remarks>
    Public Sub GetAsInteger(ByVal count As Integer, ByVal pcArray As Integer())
        Me.GetAsInt32(count, pcArray)
    End Sub
    ''' <summary>
    ''' Gets all 32 bit integer values as array from this fifo.
    ''' </summary>
    ''' <param name="pcArray">The array to be loaded with obtained integers.</param>
    ''' <param name="pcArrayIndex">The starting array Index of the integers to be assigned.</param>
    ''' <returns>The number of integers that are assigned.</returns>
    ''' <remarks>This method is equal to the GetAsInt32(ByVal count As Integer, 
    ''' ByVal pcArray As Integer(), ByVal pcArrayIndex As Integer) method.</remarks>
    Public Function GetAsInteger( _
      ByVal pcArray As Integer(), _
      ByVal pcArrayIndex As Integer) As Integer
        Return Me.GetAsInt32(pcArray, pcArrayIndex)
    End Function
    ''' <summary>
    ''' Gets 32 bit integer values as array from this fifo.
    ''' </summary>
    ''' <param name="count">The number of integers to be obtained.</param>
    ''' <param name="pcArray">The array to be loaded with obtained integers.</param>
    ''' <param name="pcArrayIndex">The starting array Index of the integers to be assigned.</param>
    ''' <remarks>This method is equal to the GetAsInt32(ByVal count As Integer, 
    ''' ByVal pcArray As Integer(), ByVal pcArrayIndex As Integer) method.</remarks>
    Public Sub GetAsInteger( _
      ByVal count As Integer, _
      ByVal pcArray As Integer(), _
      ByVal pcArrayIndex As Integer)
        Me.GetAsInt32(count, pcArray, pcArrayIndex)
    End Sub

    Public Function GetAsInt64() As Long()
        Return Me.GetAsInt64(Me.Count)
    End Function
    Public Function GetAsInt64(ByVal count As Integer) As Long()
        ' The array holds exactly count elements, as in GetAsInt8.
        Dim result As Long() = New Long(count - 1 + 1 - 1) {}
        Me.GetAsInt64(count, result, 0)
        Return result
    End Function
    Public Function GetAsInt64(ByVal pcArray As Long()) As Integer
        Return Me.GetAsInt64(pcArray, 0)
    End Function
    Public Sub GetAsInt64(ByVal count As Integer, ByVal pcArray As Long())
        Me.GetAsInt64(count, pcArray, 0)
    End Sub
    Public Function GetAsInt64( _
      ByVal pcArray As Long(), _
      ByVal pcArrayIndex As Integer) As Integer
        Dim fifoCount As Integer = Me.Count
        Me.GetAsInt64(fifoCount, pcArray, pcArrayIndex)
        Return fifoCount
    End Function
    Public Sub GetAsInt64( _
      ByVal count As Integer, _
      ByVal pcArray As Long(), _
      ByVal pcArrayIndex As Integer)
        Dim ErrorCode As Integer
        ' Same order as GetAsInt8: array bounds, then fifo count, then the native read.
        Dim exception As Exception = _
           Tools.CheckArrayParameters(pcArrayIndex, count, _
           pcArray.Length)
        If Not exception Is Nothing Then
            Throw exception
        End If
        If count > Me.Count Then
            Throw New ADwinSystemException("Not enough elements in fifo.")
        End If
        _ADwinSystem.NativeMethods.GetFifoInt64(pcArray, pcArrayIndex, _
          Me._FifoNumber, count, ErrorCode)
        If ErrorCode <> 0 Then
            Throw New ADwinSystemException(ErrorCode)
        End If
    End Sub

    Public Function GetAsSingle() As Single()
        Return Me.GetAsSingle(Me.Count)
    End Function
    Public Function GetAsSingle(ByVal count As Integer) As Single()
        ' The array holds exactly count elements, as in GetAsInt8.
        Dim result As Single() = New Single(count - 1 + 1 - 1) {}
        Me.GetAsSingle(count, result, 0)
        Return result
    End Function
    Public Function GetAsSingle(ByVal pcArray As Single()) As Single
        Return Me.GetAsSingle(pcArray, 0)
    End Function
    Public Sub GetAsSingle(ByVal count As Integer, ByVal pcArray As Single())
        Me.GetAsSingle(count, pcArray, 0)
    End Sub
    Public Function GetAsSingle( _
      ByVal pcArray As Single(), _
      ByVal pcArrayIndex As Integer) As Single
        Dim fifoCount As Integer = Me.Count
        Me.GetAsSingle(fifoCount, pcArray, pcArrayIndex)
        Return fifoCount
    End Function
    Public Sub GetAsSingle( _
      ByVal count As Integer, _
      ByVal pcArray As Single(), _
      ByVal pcArrayIndex As Integer)
        Dim ErrorCode As Integer
        ' Same order as GetAsInt8: array bounds, then fifo count, then the native read.
        Dim exception As Exception = _
           Tools.CheckArrayParameters(pcArrayIndex, count, _
           pcArray.Length)
        If Not exception Is Nothing Then
            Throw exception
        End If
        If count > Me.Count Then
            Throw New ADwinSystemException("Not enough elements in fifo.")
        End If
        _ADwinSystem.NativeMethods.GetFifoSingle(pcArray, pcArrayIndex, _
          _FifoNumber, count, ErrorCode)

        If ErrorCode <> 0 Then
            Throw New ADwinSystemException(ErrorCode)
        End If
    End Sub

    Public Function GetAsDouble() As Double()
        Return Me.GetAsDouble(Me.Count)
    End Function
    Public Function GetAsDouble(ByVal count As Integer) As Double()
        ' The array holds exactly count elements, as in GetAsInt8.
        Dim result As Double() = New Double(count - 1 + 1 - 1) {}
        Me.GetAsDouble(count, result, 0)
        Return result
    End Function
    Public Function GetAsDouble(ByVal pcArray As Double()) As Double
        Return Me.GetAsDouble(pcArray, 0)
    End Function
    Public Sub GetAsDouble(ByVal count As Integer, ByVal pcArray As Double())
        Me.GetAsDouble(count, pcArray, 0)
    End Sub
    Public Function GetAsDouble( _
      ByVal pcArray As Double(), _
      ByVal pcArrayIndex As Integer) As Double
        Dim fifoCount As Integer = Me.Count
        Me.GetAsDouble(fifoCount, pcArray, pcArrayIndex)
        Return fifoCount
    End Function
    Public Sub GetAsDouble( _
      ByVal count As Integer, _
      ByVal pcArray As Double(), _
      ByVal pcArrayIndex As Integer)
        Dim ErrorCode As Integer
        ' Same order as GetAsInt8: array bounds, then fifo count, then the native read.
        Dim exception As Exception = _
           Tools.CheckArrayParameters(pcArrayIndex, count, _
           pcArray.Length)
        If Not exception Is Nothing Then
            Throw exception
        End If
        If count > Me.Count Then
            Throw New ADwinSystemException("Not enough elements in fifo.")
        End If
        _ADwinSystem.NativeMethods.GetFifoDouble(pcArray, pcArrayIndex, _
          Me._FifoNumber, count, ErrorCode)
        If ErrorCode <> 0 Then
            Throw New ADwinSystemException(ErrorCode)
        End If
    End Sub

    Public Sub SetAsInt8(ByVal value As Byte)
        ' A single value goes through the full overload as a one-element array, so it gets the
        ' same bounds and free-space checks.
        Me.SetAsInt8(1, New Byte() {value})
    End Sub
    Public Sub SetAsInt8(ByVal pcArray As Byte())
        ' Writes the whole array from index 0. An empty array gives a count of 0.
        Me.SetAsInt8(pcArray.Length, pcArray, 0)
    End Sub
    Public Sub SetAsInt8(ByVal count As Integer, ByVal pcArray As Byte())
        Me.SetAsInt8(count, pcArray, 0)
    End Sub
    Public Sub SetAsInt8( _
      ByVal count As Integer, _
      ByVal pcArray As Byte(), _
      ByVal pcArrayIndex As Integer)
        Dim ErrorCode As Integer
        ' The array range is checked before the device is queried for free space.
        Dim exception As Exception = _
           Tools.CheckArrayParameters(pcArrayIndex, count, _
           pcArray.Length)
        If Not exception Is Nothing Then
            Throw exception
        End If
        ' Checked before writing, so a request larger than the free space is rejected with nothing
        ' written.
        If count > Me.Free Then
            Throw New ADwinSystemException("Not enough free elements in fifo")
        End If
        _ADwinSystem.NativeMethods.SetFifoInt8(pcArray, pcArrayIndex, _
          _FifoNumber, count, ErrorCode)
        If ErrorCode <> 0 Then
            Throw New ADwinSystemException(ErrorCode)
        End If
    End Sub

    Public Sub SetAsInt16(ByVal value As Short)
        Me.SetAsInt16(1, New Short() {value})
    End Sub
    Public Sub SetAsInt16(ByVal pcArray As Short())
        Me.SetAsInt16(pcArray.Length, pcArray, 0)
    End Sub
    Public Sub SetAsInt16(ByVal count As Integer, ByVal pcArray As Short())
        Me.SetAsInt16(count, pcArray, 0)
    End Sub
    Public Sub SetAsInt16( _
      ByVal count As Integer, _
      ByVal pcArray As Short(), _
      ByVal pcArrayIndex As Integer)
        Dim ErrorCode As Integer

        ' Same order as SetAsInt8: array bounds, then free space, then the native write.
        Dim exception As Exception = _
          Tools.CheckArrayParameters(pcArrayIndex, count, _
          pcArray.Length)

        If Not exception Is Nothing Then
            Throw exception
        End If

        If count > Me.Free Then
            Throw New ADwinSystemException("Not enough free elements in fifo")
        End If

        _ADwinSystem.NativeMethods.SetFifoInt16(pcArray, pcArrayIndex, _
          _FifoNumber, count, ErrorCode)

        If ErrorCode <> 0 Then
            Throw New ADwinSystemException(ErrorCode)
        End If
    End Sub

		Public Sub SetAsInt32(ByVal value As Integer)
			Me.SetAsInt32(1, New Integer() {value})
		End Sub
		Public Sub SetAsInt32(ByVal pcArray As Integer())
			Me.SetAsInt32(pcArray.Length, pcArray, 0)
		End Sub
		Public Sub SetAsInt32(ByVal count As Integer, ByVal pcArray As Integer())
			Me.SetAsInt32(count, pcArray, 0)
		End Sub

		Public Sub SetAsInt32( _
		  ByVal count As Integer, _
		  ByVal pcArray As Integer(), _
		  ByVal pcArrayIndex As Integer)
      Dim ErrorCode As Integer
	
      ' Same order as SetAsInt8: array bounds, then free space, then the native write.
      Dim exception As Exception = _
        Tools.CheckArrayParameters(pcArrayIndex, count, _
        pcArray.Length)

      If Not exception Is Nothing Then
        Throw exception
      End If

			If count > Me.Free Then
				Throw New ADwinSystemException("Not enough free elements in fifo")
      End If

      _ADwinSystem.NativeMethods.SetFifoInt32(pcArray, pcArrayIndex, _
				_FifoNumber, count, ErrorCode)

			If ErrorCode <> 0 Then
				Throw New ADwinSystemException(ErrorCode)
			End If

		End Sub

  '''<summary>
    ''' Sets a 32 bit integer to this fifo.
    ''' </summary>
    ''' <param name="value">The value to be set to this fifo.</param>
    ''' <remarks>
    ''' This method is equal to SetAsInt32(ByVal value As Integer)
    ''' </remarks>
    Public Sub SetAsInteger(ByVal value As Integer)
        SetAsInt32(value)
    End Sub
    ''' <summary>
    ''' Sets 32 bit integers to this fifo.
    ''' </summary>
    ''' <param name="pcArray">The integers to be set to this fifo.</param>
    ''' <remarks>
    ''' This method is equal to SetAsInt32(ByVal pcArray As Integer())
    ''' </remarks>
    Public Sub SetAsInteger(ByVal pcArray As Integer())
        SetAsInt32(pcArray)
    End Sub
    ''' <summary>
    ''' Sets 32 bit integers to this fifo.
    ''' </summary>
    ''' <param name="count">The number of integers to be set.</param>
    ''' <param name="pcArray">The integers to be set to this fifo.</param>
    ''' <remarks>
    ''' This method is equal to SetAsInt32(ByVal count as Integer, ByVal pcArray As Integer())
    ''' </remarks>
    Public Sub SetAsInteger(ByVal count As Integer, ByVal pcArray As Integer())
        SetAsInt32(count, pcArray)
    End Sub
    ''' <summary>
    ''' Sets 32 bit integers to this fifo.
    ''' </summary>
    ''' <param name="count">The number of integers to be set.</param>
    ''' <param name="pcArray">The integers to be set to this fifo.</param>
    ''' <param name="pcArrayIndex">The starting array index in this array.</param>
    ''' <remarks>
    ''' This method is equal to SetAsInt32(ByVal count as Integer, ByVal pcArray As Integer(), ByVal pcArrayIndex As Integer)
    ''' </remarks>
    Public Sub SetAsInteger( _
      ByVal count As Integer, _
      ByVal pcArray As Integer(), _
      ByVal pcArrayIndex As Integer)
        SetAsInt32(count, pcArray, pcArrayIndex)
    End Sub
  
    Public Sub SetAsInt64(ByVal value As Long)
        Me.SetAsInt64(1, New Long() {value})
    End Sub
    Public Sub SetAsInt64(ByVal pcArray As Long())
        Me.SetAsInt64(pcArray.Length, pcArray, 0)
    End Sub
    Public Sub SetAsInt64(ByVal count As Integer, ByVal pcArray As Long())
        Me.SetAsInt64(count, pcArray, 0)
    End Sub
    Public Sub SetAsInt64( _
      ByVal count As Integer, _
      ByVal pcArray As Long(), _
      ByVal pcArrayIndex As Integer)
        Dim ErrorCode As Integer

        ' Same order as SetAsInt8: array bounds, then free space, then the native write.
        Dim exception As Exception = _
          Tools.CheckArrayParameters(pcArrayIndex, count, _
          pcArray.Length)

        If Not exception Is Nothing Then
            Throw exception
        End If

        If count > Me.Free Then
            Throw New ADwinSystemException("Not enough free elements in fifo")
        End If

        _ADwinSystem.NativeMethods.SetFifoInt64(pcArray, pcArrayIndex, _
         _FifoNumber, count, ErrorCode)

        If ErrorCode <> 0 Then
            Throw New ADwinSystemException(ErrorCode)
        End If
    End Sub

    Public Sub SetAsSingle(ByVal value As Single)
        Me.SetAsSingle(1, New Single() {value})
    End Sub
    Public Sub SetAsSingle(ByVal pcArray As Single())
        Me.SetAsSingle(pcArray.Length, pcArray, 0)
    End Sub
    Public Sub SetAsSingle(ByVal count As Integer, ByVal pcArray As Single())
        Me.SetAsSingle(count, pcArray, 0)
    End Sub
    Public Sub SetAsSingle( _
      ByVal count As Integer, _
      ByVal pcArray As Single(), _
      ByVal pcArrayIndex As Integer)
        Dim ErrorCode As Integer
        ' Same order as SetAsInt8: array bounds, then free space, then the native write.
        Dim exception As Exception = _
          Tools.CheckArrayParameters(pcArrayIndex, count, _
          pcArray.Length)

        If Not exception Is Nothing Then
            Throw exception
        End If

        If count > Me.Free Then
            Throw New ADwinSystemException("Not enough free elements in fifo.")
        End If

        _ADwinSystem.NativeMethods.SetFifoSingle(pcArray, pcArrayIndex, _
          _FifoNumber, count, ErrorCode)

        If ErrorCode <> 0 Then
            Throw New ADwinSystemException(ErrorCode)
        End If
    End Sub

    Public Sub SetAsDouble(ByVal value As Double)
        Me.SetAsDouble(1, New Double() {value})
    End Sub
    Public Sub SetAsDouble(ByVal pcArray As Double())
        Me.SetAsDouble(pcArray.Length, pcArray, 0)
    End Sub
    Public Sub SetAsDouble(ByVal count As Integer, ByVal pcArray As Double())
        Me.SetAsDouble(count, pcArray, 0)
    End Sub
    Public Sub SetAsDouble( _
      ByVal count As Integer, _
      ByVal pcArray As Double(), _
      ByVal pcArrayIndex As Integer)

        Dim ErrorCode As Integer
        ' Same order as SetAsInt8: array bounds, then free space, then the native write.
        Dim exception As Exception = _
          Tools.CheckArrayParameters(pcArrayIndex, count, _
          pcArray.Length)

        If Not exception Is Nothing Then
            Throw exception
        End If

        If count > Me.Free Then
            Throw New ADwinSystemException("Not enough free elements in fifo.")
        End If

        _ADwinSystem.NativeMethods.SetFifoDouble(pcArray, pcArrayIndex, _
          _FifoNumber, count, ErrorCode)

        If ErrorCode <> 0 Then
            Throw New ADwinSystemException(ErrorCode)
        End If
    End Sub

    Public Function IsEmpty() As Boolean
        ' Each call is a device query through Count.
        Return (Me.Count = 0)
    End Function

    Public Function IsFull() As Boolean
        ' The fifo counts as full when its element count equals the array length. Length throws if
        ' the array does not exist, and the two values come from separate device calls.
        Return Me.Length = Me.Count
    End Function

    <EditorBrowsable(EditorBrowsableState.Never), Browsable(False)> _
    Public Sub Create(ByVal dataType As TypeCode, ByVal size As _
    Integer, ByVal location As Data.CreateDataLocation)
        Dim e As Integer
        ' The length passed to CreateData is size + 1, not size. Keep this in mind when comparing
        ' size with Length afterwards.
        _ADwinSystem.NativeMethods.CreateData(_FifoNumber, 1, size + 1, _
          location, DataTypes.TypeCodeToADwinType(dataType), e)
        If e <> 0 Then
            Throw New ADwinSystemException(e)
        End If
    End Sub
End Class
End Namespace
