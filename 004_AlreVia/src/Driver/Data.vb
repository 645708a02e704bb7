Option Explicit On
Option Strict On

Imports System.IO

Namespace Driver

    ''' <summary>
    ''' Represents a global array defined in the Bin file loaded into the ADwin system.
    ''' </summary>
    ''' <remarks>
    ''' Use the <see cref="ADwin.Driver.ADwinSystem.Data"/> indexer to retrieve an
    ''' instance of this class.
    ''' </remarks>
    <Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Naming", "CA1724:TypeNamesShouldNotMatchNamespaces")> _
    Public Class Data

        ''' <summary>
        ''' Set only in the constructor. Every property and transfer goes through this system's
        ''' driver calls, and nothing about the array is cached locally.
        ''' </summary>
        Private _ADwinSystem As ADwinSystem

        ''' <summary>
        ''' The global array number on the device, fixed for the life of the instance and sent with
        ''' every driver call.
        ''' </summary>
        Private _dataNumber As Integer

        ''' <summary>
        ''' The highest valid index for a global array when using extended DRAM information.
        ''' </summary>
        Public Shared ReadOnly MaxIndexExtended As Integer = 255

        ''' <summary>
        ''' The highest valid index for a global array when not using extended DRAM information.
        ''' </summary>
        Public Shared ReadOnly MaxIndex As Integer = 200

        ''' <summary>
        ''' Creates a new instance of the <see cref="Data"/> class.
        ''' </summary>
        ''' <param name="ADwinSystem">The <see cref="ADwinSystem"/> instance.</param>
        ''' <param name="dataNumber">The index of the global array.</param>
        ''' <remarks>
        ''' This constructor is for internal use and should not be called by clients. Use the
        ''' <see cref="ADwin.Driver.ADwinSystem.Data"/> indexer to create an
        ''' instance of this class.
        ''' </remarks>
        Friend Sub New(ByVal ADwinSystem As ADwinSystem, ByVal dataNumber As Integer)
            ' Instances are made through the system's Data indexer, so the instance shares that
            ' system's driver connection.
            _ADwinSystem = ADwinSystem
            _dataNumber = dataNumber
        End Sub

        ''' <summary>
        ''' Gets the index of the global array.
        ''' </summary>
        Public ReadOnly Property DataNumber() As Integer
            Get
                Return _dataNumber
            End Get
        End Property

        ''' <summary>
        ''' Gets the type of the array.
        ''' </summary>
        <Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Design", _
            "CA1065:DoNotRaiseExceptionsInUnexpectedLocations")> _
        <System.ComponentModel.Browsable(False)> _
        Public ReadOnly Property DataType() As TypeCode
            Get
                Dim res As DataTypes.ADwinType
                Dim err As Integer
                res = _ADwinSystem.NativeMethods.GetDataType(_dataNumber, err)
                If err <> 0 Then
                    Throw New ADwinSystemException(err)
                End If
                ' The driver's own type code is mapped to a TypeCode, so callers never see the
                ' device encoding.
                Return DataTypes.ADwinTypeToTypeCode(res)
            End Get
        End Property

        ''' <summary>
        ''' Gets a value indicating whether the array exists on the ADwin system, i.e. has been
        ''' defined in the Bin file and no out-of-memory error occurred while loading it.
        ''' </summary>
        <Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Design", _
            "CA1065:DoNotRaiseExceptionsInUnexpectedLocations")> _
        <System.ComponentModel.Browsable(False)> _
        Public ReadOnly Property Exists() As Boolean
            Get
                Dim res As Integer
                Dim err As Integer
                res = _ADwinSystem.NativeMethods.GetDataLength(_dataNumber, err)
                If err <> 0 Then
                    Throw New ADwinSystemException(err)
                End If
                ' A length of 0 means the array is not defined or was not loaded, and reads as
                ' False. Driver errors still throw rather than giving False.
                Return res > 0
            End Get
        End Property

        ''' <summary>
        ''' Gets the length of the array.
        ''' </summary>
        ''' <exception cref="ADwinSystemException">
        ''' Array is not defined or out of memory when loading the Bin file.
        ''' </exception>
        <Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Design", _
            "CA1065:DoNotRaiseExceptionsInUnexpectedLocations")> _
        Public ReadOnly Property Length() As Integer
            Get
                Dim res As Integer
                Dim err As Integer
                res = _ADwinSystem.NativeMethods.GetDataLength(_dataNumber, err)
                If err <> 0 Then
                    Throw New ADwinSystemException(err)
                ElseIf res = 0 Then
                    ' Every read and write range check goes through Length, so this message is
                    ' also what a missing array reports during a transfer.
                    Throw New ADwinSystemException(String.Format( _
                        "Global array Data[{0}] does not exist on ADwin system", _
                        _dataNumber))
                End If
                Return res
            End Get
        End Property

        ''' <summary>
        ''' Gets the length of a string variable.
        ''' </summary>
        ''' <exception cref="ADwinSystemException">
        ''' The string variable is not defined or the bin file is not loaded.
        ''' </exception>
        <Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Design", _
            "CA1065:DoNotRaiseExceptionsInUnexpectedLocations")> _
        <System.ComponentModel.Browsable(False)> _
        Public ReadOnly Property StringLength() As Integer
            Get
                Dim err As Integer
                Dim res As Integer
                res = _ADwinSystem.NativeMethods.GetDataStringLength(_dataNumber, err)
                If err <> 0 Then
                    Throw New ADwinSystemException(err)
                End If
                ' Negative values are passed back unchanged. GetAsString treats them as "not a
                ' string".
                Return res
            End Get
        End Property

        ''' <summary>
        ''' Gets a value indicating whether the array is used as a FIFO (first-in first-out
        ''' memory).
        ''' </summary>
        Public Function IsFifo() As Boolean
            Dim err As Integer
            ' Driver errors throw, so False always means the array exists and is not a FIFO.
            Dim res As Boolean = _ADwinSystem.NativeMethods.IsDataFifo(_dataNumber, err)
            If err <> 0 Then
                Throw New ADwinSystemException(err)
            End If
            Return res
        End Function

        ''' <summary>
        ''' Retrieves the elements of the array as unsigned 8 bit numbers.
        ''' </summary>
        Public Function GetAsInt8() As Byte()
            ' The default layout puts the first device element at host index 0.
            Return GetAsInt8(FirstArrayIndex.Zero)
        End Function

        ''' <summary>
        ''' Retrieves the elements of the array as unsigned 8 bit numbers.
        ''' </summary>
        ''' <param name="firstArrayIndex">Specifies how the first array index is treated.</param>
        Public Function GetAsInt8(ByVal firstArrayIndex As FirstArrayIndex) As Byte()
            ' Reading starts at ADwin index 1 because device indices are one-based.
            Return GetAsInt8(1, firstArrayIndex)
        End Function

        ''' <summary>
        ''' Retrieves elements of the array as unsigned 8 bit numbers.
        ''' </summary>
        ''' <param name="ADwinIndex">The one-based ADwin start index.</param>
        ''' <param name="firstArrayIndex">Specifies how the first array index is treated.</param>
        ''' <exception cref="ArgumentOutOfRangeException"><paramref name="ADwinIndex"/> is less than
        ''' one.</exception>
        <Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Naming", _
            "CA1709:IdentifiersShouldBeCasedCorrectly")> _
        Public Function GetAsInt8(ByVal ADwinIndex As Integer, _
                ByVal firstArrayIndex As FirstArrayIndex) As Byte()
            ' The read runs to the last element. With a Length of 100 and ADwinIndex 1, count is
            ' 100; with ADwinIndex 10 it is 91. Length throws if the array does not exist.
            ' CheckParameters later queries Length again, so this path asks the driver twice.
            Dim count As Integer = Length - ADwinIndex + 1
            Return GetAsInt8(ADwinIndex, count, firstArrayIndex)
        End Function

        ''' <summary>
        ''' Retrieves elements of the array as unsigned 8 bit numbers.
        ''' </summary>
        ''' <param name="ADwinIndex">The one-based ADwin start index.</param>
        ''' <param name="count">The number of array elements.</param>
        ''' <param name="firstArrayIndex">Specifies how the first array index is treated.</param>
        ''' <exception cref="ArgumentOutOfRangeException"><paramref name="ADwinIndex"/> is less than
        ''' one.</exception>
        <Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Naming", _
            "CA1709:IdentifiersShouldBeCasedCorrectly")> _
        Public Function GetAsInt8(ByVal ADwinIndex As Integer, _
                ByVal count As Integer, ByVal firstArrayIndex As FirstArrayIndex) As Byte()
            Dim ex As Exception = Tools.CheckEnum(GetType(FirstArrayIndex), _
                firstArrayIndex, "firstArrayIndex")
            ' The enum is validated before its integer value is used to size the array and to
            ' offset the copy. An undefined value would otherwise change both.
            If ex IsNot Nothing Then Throw ex
            ' The enum's integer value serves both as extra length and as the start offset passed
            ' below. If it were 1 and count 5, the array would have 6 elements, with data in
            ' indices 1 to 5 and index 0 left at 0.
            Dim pcArray(count - 1 + CInt(firstArrayIndex)) As Byte
            ' The copy starts at the same offset that was added to the array size, so the last
            ' element lands at the last index.
            GetAsInt8(ADwinIndex, count, pcArray, CInt(firstArrayIndex))
            Return pcArray
        End Function

        ''' <summary>
        ''' Retrieves elements of the array as unsigned 8 bit numbers.
        ''' </summary>
        ''' <param name="ADwinIndex">The one-based ADwin start index.</param>
        ''' <param name="count">The number of array elements.</param>
        ''' <param name="pcArray">The array to which the elements are copied.</param>
        ''' <exception cref="ArgumentNullException"><paramref name="pcArray"/> is a null
        ''' reference.</exception>
        ''' <exception cref="ArgumentOutOfRangeException"><paramref name="ADwinIndex"/> is less than
        ''' one.</exception>
        ''' <exception cref="ArgumentException"><paramref name="count"/> is greater than the length
        ''' of <paramref name="pcArray"/>.</exception>
        <Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Naming", _
            "CA1709:IdentifiersShouldBeCasedCorrectly")> _
        Public Sub GetAsInt8(ByVal ADwinIndex As Integer, _
                ByVal count As Integer, ByVal pcArray() As Byte)
            ' Host copying starts at index 0 in this overload.
            GetAsInt8(ADwinIndex, count, pcArray, 0)
        End Sub

        ''' <summary>
        ''' Retrieves elements of the array as unsigned 8 bit numbers.
        ''' </summary>
        ''' <param name="ADwinIndex">The one-based ADwin start index.</param>
        ''' <param name="count">The number of array elements.</param>
        ''' <param name="pcArray">The array to which the elements are copied.</param>
        ''' <param name="pcArrayIndex">The zero-based start index of the array, to which the
        ''' elements are copied.</param>
        ''' <exception cref="ArgumentNullException"><paramref name="pcArray"/> is a null
        ''' reference.</exception>
        ''' <exception cref="ArgumentOutOfRangeException"><paramref name="ADwinIndex"/> is less
        ''' than one, <paramref name="pcArrayIndex"/> is negative or <paramref name="count"/> is
        ''' less than one.</exception>
        ''' <exception cref="ArgumentException"><paramref name="pcArrayIndex"/> is greater than the
        ''' length of <paramref name="pcArray"/>.</exception>
        <Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Naming", _
            "CA1709:IdentifiersShouldBeCasedCorrectly")> _
        Public Sub GetAsInt8(ByVal ADwinIndex As Integer, _
                ByVal count As Integer, ByVal pcArray() As Byte, ByVal pcArrayIndex As Integer)
            Dim err As Integer
            ' All argument and range checks finish before the driver is called, so a rejected call
            ' never touches device memory.
            Dim ex As Exception = CheckParameters(ADwinIndex, count, pcArray.Length, pcArrayIndex)
            If ex IsNot Nothing Then Throw ex
            _ADwinSystem.NativeMethods.GetDataInt8( _
                pcArray, pcArrayIndex, _dataNumber, ADwinIndex, count, err)
            ' A nonzero driver error code means the transfer failed. The host array may then be
            ' partly written.
            If err <> 0 Then Throw New ADwinSystemException(err)
        End Sub

        ''' <summary>
        ''' Retrieves the elements of the array as signed 16 bit numbers.
        ''' </summary>
        Public Function GetAsInt16() As Int16()
            Return GetAsInt16(FirstArrayIndex.Zero)
        End Function

        ''' <summary>
        ''' Retrieves the elements of the array as signed 16 bit numbers.
        ''' </summary>
        ''' <param name="firstArrayIndex">Specifies how the first array index is treated.</param>
        Public Function GetAsInt16(ByVal firstArrayIndex As FirstArrayIndex) As Int16()
            Return GetAsInt16(1, firstArrayIndex)
        End Function

        ''' <summary>
        ''' Retrieves elements of the array as signed 16 bit numbers.
        ''' </summary>
        ''' <param name="ADwinIndex">The one-based ADwin start index.</param>
        ''' <param name="firstArrayIndex">Specifies how the first array index is treated.</param>
        ''' <exception cref="ArgumentOutOfRangeException"><paramref name="ADwinIndex"/> is less than
        ''' one.</exception>
        <Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Naming", _
            "CA1709:IdentifiersShouldBeCasedCorrectly")> _
        Public Function GetAsInt16(ByVal ADwinIndex As Integer, _
                ByVal firstArrayIndex As FirstArrayIndex) As Int16()
            ' Same count rule as the 8-bit read: a Length of 100 from index 10 gives 91 elements.
            Dim count As Integer = Length - ADwinIndex + 1
            Return GetAsInt16(ADwinIndex, count, firstArrayIndex)
        End Function

        ''' <summary>
        ''' Retrieves elements of the array as signed 16 bit numbers.
        ''' </summary>
        ''' <param name="ADwinIndex">The one-based ADwin start index.</param>
        ''' <param name="count">The number of array elements.</param>
        ''' <param name="firstArrayIndex">Specifies how the first array index is treated.</param>
        ''' <exception cref="ArgumentOutOfRangeException"><paramref name="ADwinIndex"/> is less than
        ''' one.</exception>
        <Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Naming", _
            "CA1709:IdentifiersShouldBeCasedCorrectly")> _
        Public Function GetAsInt16(ByVal ADwinIndex As Integer, _
                ByVal count As Integer, ByVal firstArrayIndex As FirstArrayIndex) As Int16()
            ' The enum is checked before its value sizes the array below.
            Dim ex As Exception = Tools.CheckEnum(GetType(FirstArrayIndex), _
                firstArrayIndex, "firstArrayIndex")
            If ex IsNot Nothing Then Throw ex
            ' Same sizing rule as the 8-bit read: the enum value is both extra length and start
            ' offset.
            Dim pcArray(count - 1 + CInt(firstArrayIndex)) As Int16
            GetAsInt16(ADwinIndex, count, pcArray, CInt(firstArrayIndex))
            Return pcArray
        End Function

        ''' <summary>
        ''' Retrieves elements of the array as signed 16 bit numbers.
        ''' </summary>
        ''' <param name="ADwinIndex">The one-based ADwin start index.</param>
        ''' <param name="count">The number of array elements.</param>
        ''' <param name="pcArray">The array to which the elements are copied.</param>
        ''' <exception cref="ArgumentNullException"><paramref name="pcArray"/> is a null
        ''' reference.</exception>
        ''' <exception cref="ArgumentOutOfRangeException"><paramref name="ADwinIndex"/> is less than
        ''' one.</exception>
        ''' <exception cref="ArgumentException"><paramref name="count"/> is greater than the length
        ''' of <paramref name="pcArray"/>.</exception>
        <Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Naming", _
            "CA1709:IdentifiersShouldBeCasedCorrectly")> _
        Public Sub GetAsInt16(ByVal ADwinIndex As Integer, _
                ByVal count As Integer, ByVal pcArray() As Int16)
            GetAsInt16(ADwinIndex, count, pcArray, 0)
        End Sub

        ''' <summary>
        ''' Retrieves elements of the array as signed 16 bit numbers.
        ''' </summary>
        ''' <param name="ADwinIndex">The one-based ADwin start index.</param>
        ''' <param name="count">The number of array elements.</param>
        ''' <param name="pcArray">The array to which the elements are copied.</param>
        ''' <param name="pcArrayIndex">The zero-based start index of the array, to which the
        ''' elements are copied.</param>
        ''' <exception cref="ArgumentNullException"><paramref name="pcArray"/> is a null
        ''' reference.</exception>
        ''' <exception cref="ArgumentOutOfRangeException"><paramref name="ADwinIndex"/> is less
        ''' than one, <paramref name="pcArrayIndex"/> is negative or <paramref name="count"/> is
        ''' less than one.</exception>
        ''' <exception cref="ArgumentException"><paramref name="pcArrayIndex"/> is greater than the
        ''' length of <paramref name="pcArray"/>.</exception>
        <Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Naming", _
            "CA1709:IdentifiersShouldBeCasedCorrectly")> _
        Public Sub GetAsInt16(ByVal ADwinIndex As Integer, _
                ByVal count As Integer, _
                ByVal pcArray() As Int16, ByVal pcArrayIndex As Integer)
            Dim err As Integer
            ' The checks complete before the driver call, so invalid arguments never reach the
            ' device.
            Dim ex As Exception = CheckParameters(ADwinIndex, count, pcArray.Length, pcArrayIndex)
            If ex IsNot Nothing Then Throw ex
            _ADwinSystem.NativeMethods.GetDataInt16( _
                pcArray, pcArrayIndex, _dataNumber, ADwinIndex, count, err)
            If err <> 0 Then Throw New ADwinSystemException(err)
        End Sub

        ''' <summary>
        ''' Retrieves the elements of the array as signed 32 bit numbers.
        ''' </summary>
        Public Function GetAsInt32() As Int32()
            Return GetAsInt32(FirstArrayIndex.Zero)
        End Function

        ''' <summary>
        ''' Retrieves the elements of the array as signed 32 bit numbers.
        ''' </summary>
        ''' <param name="firstArrayIndex">Specifies how the first array index is treated.</param>
        Public Function GetAsInt32(ByVal firstArrayIndex As FirstArrayIndex) As Int32()
            Return GetAsInt32(1, firstArrayIndex)
        End Function

        ''' <summary>
        ''' Retrieves elements of the array as signed 32 bit numbers.
        ''' </summary>
        ''' <param name="ADwinIndex">The one-based ADwin start index.</param>
        ''' <param name="firstArrayIndex">Specifies how the first array index is treated.</param>
        ''' <exception cref="ArgumentOutOfRangeException"><paramref name="ADwinIndex"/> is less than
        ''' one.</exception>
        <Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Naming", _
            "CA1709:IdentifiersShouldBeCasedCorrectly")> _
        Public Function GetAsInt32(ByVal ADwinIndex As Integer, _
                ByVal firstArrayIndex As FirstArrayIndex) As Int32()
            ' Same count rule: Length - ADwinIndex + 1, for example 100 - 10 + 1 = 91.
            Dim count As Integer = Length - ADwinIndex + 1
            Return GetAsInt32(ADwinIndex, count, firstArrayIndex)
        End Function

        ''' <summary>
        ''' Retrieves elements of the array as signed 32 bit numbers.
        ''' </summary>
        ''' <param name="ADwinIndex">The one-based ADwin start index.</param>
        ''' <param name="count">The number of array elements.</param>
        ''' <param name="firstArrayIndex">Specifies how the first array index is treated.</param>
        ''' <exception cref="ArgumentOutOfRangeException"><paramref name="ADwinIndex"/> is less than
        ''' one.</exception>
        <Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Naming", _
            "CA1709:IdentifiersShouldBeCasedCorrectly")> _
        Public Function GetAsInt32(ByVal ADwinIndex As Integer, _
                ByVal count As Integer, ByVal firstArrayIndex As FirstArrayIndex) As Int32()
            ' The enum is checked before its value sizes the array below.
            Dim ex As Exception = Tools.CheckEnum(GetType(FirstArrayIndex), _
                firstArrayIndex, "firstArrayIndex")
            If ex IsNot Nothing Then Throw ex
            ' Same sizing rule as the 8-bit read: the enum value is both extra length and start
            ' offset.
            Dim pcArray(count - 1 + CInt(firstArrayIndex)) As Int32
            GetAsInt32(ADwinIndex, count, pcArray, CInt(firstArrayIndex))
            Return pcArray
        End Function

        ''' <summary>
        ''' Retrieves elements of the array as signed 32 bit numbers.
        ''' </summary>
        ''' <param name="ADwinIndex">The one-based ADwin start index.</param>
        ''' <param name="count">The number of array elements.</param>
        ''' <param name="pcArray">The array to which the elements are copied.</param>
        ''' <exception cref="ArgumentNullException"><paramref name="pcArray"/> is a null
        ''' reference.</exception>
        ''' <exception cref="ArgumentOutOfRangeException"><paramref name="ADwinIndex"/> is less than
        ''' one.</exception>
        ''' <exception cref="ArgumentException"><paramref name="count"/> is greater than the length
        ''' of <paramref name="pcArray"/>.</exception>
        <Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Naming", _
            "CA1709:IdentifiersShouldBeCasedCorrectly")> _
        Public Sub GetAsInt32(ByVal ADwinIndex As Integer, _
                ByVal count As Integer, ByVal pcArray() As Int32)
            GetAsInt32(ADwinIndex, count, pcArray, 0)
        End Sub

        ''' <summary>
        ''' Retrieves elements of the array as signed 32 bit numbers.
        ''' </summary>
        ''' <param name="ADwinIndex">The one-based ADwin start index.</param>
        ''' <param name="count">The number of array elements.</param>
        ''' <param name="pcArray">The array to which the elements are copied.</param>
        ''' <param name="pcArrayIndex">The zero-based start index of the array, to which the
        ''' elements are copied.</param>
        ''' <exception cref="ArgumentNullException"><paramref name="pcArray"/> is a null
        ''' reference.</exception>
        ''' <exception cref="ArgumentOutOfRangeException"><paramref name="ADwinIndex"/> is less
        ''' than one, <paramref name="pcArrayIndex"/> is negative or <paramref name="count"/> is
        ''' less than one.</exception>
        ''' <exception cref="ArgumentException"><paramref name="pcArrayIndex"/> is greater than the
        ''' length of <paramref name="pcArray"/>.</exception>
        <Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Naming", _
            "CA1709:IdentifiersShouldBeCasedCorrectly")> _
        Public Sub GetAsInt32(ByVal ADwinIndex As Integer, _
                ByVal count As Integer, ByVal pcArray() As Int32, ByVal pcArrayIndex As Integer)
            Dim err As Integer
            ' The checks complete before the driver call, so invalid arguments never reach the
            ' device.
            Dim ex As Exception = CheckParameters(ADwinIndex, count, pcArray.Length, pcArrayIndex)
            If ex IsNot Nothing Then Throw ex
            _ADwinSystem.NativeMethods.GetDataInt32( _
                pcArray, pcArrayIndex, _dataNumber, ADwinIndex, count, err)
            If err <> 0 Then Throw New ADwinSystemException(err)
        End Sub

        ''' <summary>
        ''' Same as <see cref="GetAsInt32()"/>.
        ''' </summary>
        Public Function GetAsInteger() As Int32()
            ' The GetAsInteger overloads only forward to the Int32 versions and add no checks of
            ' their own.
            Return GetAsInt32()
        End Function

        ''' <summary>
        ''' Same as <see cref="GetAsInt32(FirstArrayIndex)"/>.
        ''' </summary>
        Public Function GetAsInteger(ByVal firstArrayIndex As FirstArrayIndex) As Int32()
            Return GetAsInt32(firstArrayIndex)
        End Function

        ''' <summary>
        ''' Same as <see cref="GetAsInt32(Integer, FirstArrayIndex)"/>.
        ''' </summary>
        <Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Naming", _
            "CA1709:IdentifiersShouldBeCasedCorrectly")> _
        Public Function GetAsInteger(ByVal ADwinIndex As Integer, _
                ByVal firstArrayIndex As FirstArrayIndex) As Int32()
            Return GetAsInt32(ADwinIndex, firstArrayIndex)
        End Function

        ''' <summary>
        ''' Same as <see cref="GetAsInt32(Integer, Integer, FirstArrayIndex)"/>.
        ''' </summary>
        <Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Naming", _
            "CA1709:IdentifiersShouldBeCasedCorrectly")> _
        Public Function GetAsInteger(ByVal ADwinIndex As Integer, _
                ByVal count As Integer, ByVal firstArrayIndex As FirstArrayIndex) As Int32()
            Return GetAsInt32(ADwinIndex, count, firstArrayIndex)
        End Function

        ''' <summary>
        ''' Same as <see cref="GetAsInt32(Integer, Integer, Int32())"/>.
        ''' </summary>
        <Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Naming", _
            "CA1709:IdentifiersShouldBeCasedCorrectly")> _
        Public Sub GetAsInteger(ByVal ADwinIndex As Integer, _
                ByVal count As Integer, ByVal pcArray() As Int32)
            GetAsInt32(ADwinIndex, count, pcArray)
        End Sub

        ''' <summary>
        ''' Same as <see cref="GetAsInt32(Integer, Integer, Int32(), Integer)"/>.
        ''' </summary>
        <Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Naming", _
            "CA1709:IdentifiersShouldBeCasedCorrectly")> _
        Public Sub GetAsInteger(ByVal ADwinIndex As Integer, _
                ByVal count As Integer, ByVal pcArray() As Integer, ByVal pcArrayIndex As Integer)
            GetAsInt32(ADwinIndex, count, pcArray, pcArrayIndex)
        End Sub

        ''' <summary>
        ''' Retrieves the elements of the array as signed 64 bit numbers.
        ''' </summary>
        Public Function GetAsInt64() As Int64()
            Return GetAsInt64(FirstArrayIndex.Zero)
        End Function

        ''' <summary>
        ''' Retrieves the elements of the array as signed 64 bit numbers.
        ''' </summary>
        ''' <param name="firstArrayIndex">Specifies how the first array index is treated.</param>
        Public Function GetAsInt64(ByVal firstArrayIndex As FirstArrayIndex) As Int64()
            Return GetAsInt64(1, firstArrayIndex)
        End Function

        ''' <summary>
        ''' Retrieves elements of the array as signed 64 bit numbers.
        ''' </summary>
        ''' <param name="ADwinIndex">The one-based ADwin start index.</param>
        ''' <param name="firstArrayIndex">Specifies how the first array index is treated.</param>
        ''' <exception cref="ArgumentOutOfRangeException"><paramref name="ADwinIndex"/> is less than
        ''' one.</exception>
        <Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Naming", _
            "CA1709:IdentifiersShouldBeCasedCorrectly")> _
        Public Function GetAsInt64(ByVal ADwinIndex As Integer, _
                ByVal firstArrayIndex As FirstArrayIndex) As Int64()
            ' Same count rule: Length - ADwinIndex + 1.
            Dim count As Integer = Length - ADwinIndex + 1
            Return GetAsInt64(ADwinIndex, count, firstArrayIndex)
        End Function

        ''' <summary>
        ''' Retrieves elements of the array as signed 64 bit numbers.
        ''' </summary>
        ''' <param name="ADwinIndex">The one-based ADwin start index.</param>
        ''' <param name="count">The number of array elements.</param>
        ''' <param name="firstArrayIndex">Specifies how the first array index is treated.</param>
        ''' <exception cref="ArgumentOutOfRangeException"><paramref name="ADwinIndex"/> is less than
        ''' one.</exception>
        <Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Naming", _
            "CA1709:IdentifiersShouldBeCasedCorrectly")> _
        Public Function GetAsInt64(ByVal ADwinIndex As Integer, _
                ByVal count As Integer, ByVal firstArrayIndex As FirstArrayIndex) As Int64()
            Dim ex As Exception = Tools.CheckEnum(GetType(FirstArrayIndex), _
                firstArrayIndex, "firstArrayIndex")
            If ex IsNot Nothing Then Throw ex
            ' Same sizing rule as the 8-bit read: the enum value is both extra length and start
            ' offset.
            Dim pcArray(count - 1 + CInt(firstArrayIndex)) As Int64
            GetAsInt64(ADwinIndex, count, pcArray, CInt(firstArrayIndex))
            Return pcArray
        End Function

        ''' <summary>
        ''' Retrieves elements of the array as signed 64 bit numbers.
        ''' </summary>
        ''' <param name="ADwinIndex">The one-based ADwin start index.</param>
        ''' <param name="count">The number of array elements.</param>
        ''' <param name="pcArray">The array to which the elements are copied.</param>
        ''' <exception cref="ArgumentNullException"><paramref name="pcArray"/> is a null
        ''' reference.</exception>
        ''' <exception cref="ArgumentOutOfRangeException"><paramref name="ADwinIndex"/> is less than
        ''' one.</exception>
        ''' <exception cref="ArgumentException"><paramref name="count"/> is greater than the length
        ''' of <paramref name="pcArray"/>.</exception>
        <Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Naming", _
            "CA1709:IdentifiersShouldBeCasedCorrectly")> _
        Public Sub GetAsInt64(ByVal ADwinIndex As Integer, _
                ByVal count As Integer, ByVal pcArray() As Int64)
            GetAsInt64(ADwinIndex, count, pcArray, 0)
        End Sub

        ''' <summary>
        ''' Retrieves elements of the array as signed 64 bit numbers.
        ''' </summary>
        ''' <param name="ADwinIndex">The one-based ADwin start index.</param>
        ''' <param name="count">The number of array elements.</param>
        ''' <param name="pcArray">The array to which the elements are copied.</param>
        ''' <param name="pcArrayIndex">The zero-based start index of the array, to which the
        ''' elements are copied.</param>
        ''' <exception cref="ArgumentNullException"><paramref name="pcArray"/> is a null
        ''' reference.</exception>
        ''' <exception cref="ArgumentOutOfRangeException"><paramref name="ADwinIndex"/> is less
        ''' than one, <paramref name="pcArrayIndex"/> is negative or <paramref name="count"/> is
        ''' less than one.</exception>
        ''' <exception cref="ArgumentException"><paramref name="pcArrayIndex"/> is greater than the
        ''' length of <paramref name="pcArray"/>.</exception>
        <Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Naming", _
            "CA1709:IdentifiersShouldBeCasedCorrectly")> _
        Public Sub GetAsInt64(ByVal ADwinIndex As Integer, _
                ByVal count As Integer, ByVal pcArray() As Int64, ByVal pcArrayIndex As Integer)
            Dim err As Integer
            ' The checks complete before the driver call, so invalid arguments never reach the
            ' device.
            Dim ex As Exception = CheckParameters(ADwinIndex, count, pcArray.Length, pcArrayIndex)
            If ex IsNot Nothing Then Throw ex
            _ADwinSystem.NativeMethods.GetDataInt64( _
                pcArray, pcArrayIndex, _dataNumber, ADwinIndex, count, err)
            If err <> 0 Then Throw New ADwinSystemException(err)
        End Sub

        ''' <summary>
        ''' Retrieves the elements of the array as floating point numbers.
        ''' </summary>
        Public Function GetAsSingle() As Single()
            Return GetAsSingle(FirstArrayIndex.Zero)
        End Function

        ''' <summary>
        ''' Retrieves the elements of the array as floating point numbers.
        ''' </summary>
        ''' <param name="firstArrayIndex">Specifies how the first array index is treated.</param>
        Public Function GetAsSingle(ByVal firstArrayIndex As FirstArrayIndex) As Single()
            Return GetAsSingle(1, firstArrayIndex)
        End Function

        ''' <summary>
        ''' Retrieves elements of the array as floating point numbers.
        ''' </summary>
        ''' <param name="ADwinIndex">The one-based ADwin start index.</param>
        ''' <param name="firstArrayIndex">Specifies how the first array index is treated.</param>
        ''' <exception cref="ArgumentOutOfRangeException"><paramref name="ADwinIndex"/> is less than
        ''' one.</exception>
        <Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Naming", _
            "CA1709:IdentifiersShouldBeCasedCorrectly")> _
        Public Function GetAsSingle(ByVal ADwinIndex As Integer, _
                ByVal firstArrayIndex As FirstArrayIndex) As Single()
            ' Same count rule: Length - ADwinIndex + 1.
            Dim count As Integer = Length - ADwinIndex + 1
            Return GetAsSingle(ADwinIndex, count, firstArrayIndex)
        End Function

        ''' <summary>
        ''' Retrieves elements of the array as floating point numbers.
        ''' </summary>
        ''' <param name="ADwinIndex">The one-based ADwin start index.</param>
        ''' <param name="count">The number of array elements.</param>
        ''' <param name="firstArrayIndex">Specifies how the first array index is treated.</param>
        ''' <exception cref="ArgumentOutOfRangeException"><paramref name="ADwinIndex"/> is less than
        ''' one.</exception>
        <Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Naming", _
            "CA1709:IdentifiersShouldBeCasedCorrectly")> _
        Public Function GetAsSingle(ByVal ADwinIndex As Integer, _
                ByVal count As Integer, ByVal firstArrayIndex As FirstArrayIndex) As Single()
            Dim ex As Exception = Tools.CheckEnum(GetType(FirstArrayIndex), _
                firstArrayIndex, "firstArrayIndex")
            If ex IsNot Nothing Then Throw ex
            ' Same sizing rule as the 8-bit read: the enum value is both extra length and start
            ' offset.
            Dim pcArray(count - 1 + CInt(firstArrayIndex)) As Single
            GetAsSingle(ADwinIndex, count, pcArray, CInt(firstArrayIndex))
            Return pcArray
        End Function

        ''' <summary>
        ''' Retrieves elements of the array as floating point numbers.
        ''' </summary>
        ''' <param name="ADwinIndex">The one-based ADwin start index.</param>
        ''' <param name="count">The number of array elements.</param>
        ''' <param name="pcArray">The array to which the elements are copied.</param>
        ''' <exception cref="ArgumentNullException"><paramref name="pcArray"/> is a null
        ''' reference.</exception>
        ''' <exception cref="ArgumentOutOfRangeException"><paramref name="ADwinIndex"/> is less than
        ''' one.</exception>
        ''' <exception cref="ArgumentException"><paramref name="count"/> is greater than the length
        ''' of <paramref name="pcArray"/>.</exception>
        <Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Naming", _
            "CA1709:IdentifiersShouldBeCasedCorrectly")> _
        Public Sub GetAsSingle(ByVal ADwinIndex As Integer, _
                ByVal count As Integer, ByVal pcArray() As Single)
            GetAsSingle(ADwinIndex, count, pcArray, 0)
        End Sub

        ''' <summary>
        ''' Retrieves elements of the array as floating point numbers.
        ''' </summary>
        ''' <param name="ADwinIndex">The one-based ADwin start index.</param>
        ''' <param name="count">The number of array elements.</param>
        ''' <param name="pcArray">The array to which the elements are copied.</param>
        ''' <param name="pcArrayIndex">The zero-based start index of the array, to which the
        ''' elements are copied.</param>
        ''' <exception cref="ArgumentNullException"><paramref name="pcArray"/> is a null
        ''' reference.</exception>
        ''' <exception cref="ArgumentOutOfRangeException"><paramref name="ADwinIndex"/> is less
        ''' than one, <paramref name="pcArrayIndex"/> is negative or <paramref name="count"/> is
        ''' less than one.</exception>
        ''' <exception cref="ArgumentException"><paramref name="pcArrayIndex"/> is greater than the
        ''' length of <paramref name="pcArray"/>.</exception>
        <Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Naming", _
            "CA1709:IdentifiersShouldBeCasedCorrectly")> _
        Public Sub GetAsSingle(ByVal ADwinIndex As Integer, ByVal count As Integer, _
                ByVal pcArray() As Single, ByVal pcArrayIndex As Integer)
            Dim err As Integer
            ' The checks complete before the driver call, so invalid arguments never reach the
            ' device.
            Dim ex As Exception = CheckParameters(ADwinIndex, count, pcArray.Length, pcArrayIndex)
            If ex IsNot Nothing Then Throw ex
            _ADwinSystem.NativeMethods.GetDataSingle( _
                pcArray, pcArrayIndex, _dataNumber, ADwinIndex, count, err)
            If err <> 0 Then Throw New ADwinSystemException(err)
        End Sub

        ''' <summary>
        ''' Retrieves the elements of the array as double precision numbers.
        ''' </summary>
        Public Function GetAsDouble() As Double()
            Return GetAsDouble(FirstArrayIndex.Zero)
        End Function

        ''' <summary>
        ''' Retrieves the elements of the array as double precision numbers.
        ''' </summary>
        ''' <param name="firstArrayIndex">Specifies how the first array index is treated.</param>
        Public Function GetAsDouble(ByVal firstArrayIndex As FirstArrayIndex) As Double()
            Return GetAsDouble(1, firstArrayIndex)
        End Function

        ''' <summary>
        ''' Retrieves elements of the array as double precision numbers.
        ''' </summary>
        ''' <param name="ADwinIndex">The one-based ADwin start index.</param>
        ''' <param name="firstArrayIndex">Specifies how the first array index is treated.</param>
        ''' <exception cref="ArgumentOutOfRangeException"><paramref name="ADwinIndex"/> is less than
        ''' one.</exception>
        <Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Naming", _
            "CA1709:IdentifiersShouldBeCasedCorrectly")> _
        Public Function GetAsDouble(ByVal ADwinIndex As Integer, _
                ByVal firstArrayIndex As FirstArrayIndex) As Double()
            ' Same count rule: Length - ADwinIndex + 1.
            Dim count As Integer = Length - ADwinIndex + 1
            Return GetAsDouble(ADwinIndex, count, firstArrayIndex)
        End Function

        ''' <summary>
        ''' Retrieves elements of the array as double precision numbers.
        ''' </summary>
        ''' <param name="ADwinIndex">The one-based ADwin start index.</param>
        ''' <param name="count">The number of array elements.</param>
        ''' <param name="firstArrayIndex">Specifies how the first array index is treated.</param>
        ''' <exception cref="ArgumentOutOfRangeException"><paramref name="ADwinIndex"/> is less than
        ''' one.</exception>
        <Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Naming", _
            "CA1709:IdentifiersShouldBeCasedCorrectly")> _
        Public Function GetAsDouble(ByVal ADwinIndex As Integer, _
                ByVal count As Integer, ByVal firstArrayIndex As FirstArrayIndex) As Double()
            Dim ex As Exception = Tools.CheckEnum(GetType(FirstArrayIndex), _
                firstArrayIndex, "firstArrayIndex")
            If ex IsNot Nothing Then Throw ex
            ' Same sizing rule as the 8-bit read: the enum value is both extra length and start
            ' offset.
            Dim pcArray(count - 1 + CInt(firstArrayIndex)) As Double
            GetAsDouble(ADwinIndex, count, pcArray, CInt(firstArrayIndex))
            Return pcArray
        End Function

        ''' <summary>
        ''' Retrieves elements of the array as double precision numbers.
        ''' </summary>
        ''' <param name="ADwinIndex">The one-based ADwin start index.</param>
        ''' <param name="count">The number of array elements.</param>
        ''' <param name="pcArray">The array to which the elements are copied.</param>
        ''' <exception cref="ArgumentNullException"><paramref name="pcArray"/> is a null
        ''' reference.</exception>
        ''' <exception cref="ArgumentOutOfRangeException"><paramref name="ADwinIndex"/> is less than
        ''' one.</exception>
        ''' <exception cref="ArgumentException"><paramref name="count"/> is greater than the length
        ''' of <paramref name="pcArray"/>.</exception>
        <Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Naming", _
            "CA1709:IdentifiersShouldBeCasedCorrectly")> _
        Public Sub GetAsDouble(ByVal ADwinIndex As Integer, _
                ByVal count As Integer, ByVal pcArray() As Double)
            GetAsDouble(ADwinIndex, count, pcArray, 0)
        End Sub

        ''' <summary>
        ''' Retrieves elements of the array as double precision numbers.
        ''' </summary>
        ''' <param name="ADwinIndex">The one-based ADwin start index.</param>
        ''' <param name="count">The number of array elements.</param>
        ''' <param name="pcArray">The array to which the elements are copied.</param>
        ''' <param name="pcArrayIndex">The zero-based start index of the array, to which the
        ''' elements are copied.</param>
        ''' <exception cref="ArgumentNullException"><paramref name="pcArray"/> is a null
        ''' reference.</exception>
        ''' <exception cref="ArgumentOutOfRangeException"><paramref name="ADwinIndex"/> is less
        ''' than one, <paramref name="pcArrayIndex"/> is negative or <paramref name="count"/> is
        ''' less than one.</exception>
        ''' <exception cref="ArgumentException"><paramref name="pcArrayIndex"/> is greater than the
        ''' length of <paramref name="pcArray"/>.</exception>
        <Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Naming", _
            "CA1709:IdentifiersShouldBeCasedCorrectly")> _
        Public Sub GetAsDouble(ByVal ADwinIndex As Integer, _
                ByVal count As Integer, ByVal pcArray() As Double, ByVal pcArrayIndex As Integer)
            Dim err As Integer
            ' The checks complete before the driver call, so invalid arguments never reach the
            ' device.
            Dim ex As Exception = CheckParameters(ADwinIndex, count, pcArray.Length, pcArrayIndex)
            If ex IsNot Nothing Then Throw ex
            _ADwinSystem.NativeMethods.GetDataDouble( _
                pcArray, pcArrayIndex, _dataNumber, ADwinIndex, count, err)
            If err <> 0 Then Throw New ADwinSystemException(err)
        End Sub

        ''' <summary>
        ''' Sets the elements of the array.
        ''' </summary>
        ''' <param name="pcArray">The array which elements are to be copied to the ADwin system.</param>
        ''' <param name="pcArrayIndex">The zero-based start index of <paramref name="pcArray"/>.</param>
        ''' <exception cref="ArgumentNullException"><paramref name="pcArray"/> is a null
        ''' reference.</exception>
        ''' <exception cref="ArgumentOutOfRangeException"><paramref name="pcArrayIndex"/> is
        ''' negative.</exception>
        ''' <remarks>
        ''' In order to save bandwidth, this method can be used if you know that the global array
        ''' will contain only values that fit into unsigned 8 bit integers (range 0 to 255). This
        ''' method does not perform range check.
        ''' </remarks>
        Public Sub SetAsInt8(ByVal pcArray() As Byte, ByVal pcArrayIndex As Integer)
            ' Everything from pcArrayIndex to the end of the host array is written, starting at
            ' ADwin index 1. A 10-element array with pcArrayIndex 3 writes 7 values to device
            ' indices 1 to 7. If the device array is shorter, CheckParameters rejects the call.
            SetAsInt8(1, pcArray.Length - pcArrayIndex, pcArray, pcArrayIndex)
        End Sub

        ''' <summary>
        ''' Sets the elements of the array.
        ''' </summary>
        ''' <param name="pcArray">The array which elements are to be copied to the ADwin system.</param>
        ''' <exception cref="ArgumentNullException"><paramref name="pcArray"/> is a null
        ''' reference.</exception>
        ''' <remarks>
        ''' In order to save bandwidth, this method can be used if you know that the global array
        ''' will contain only values that fit into unsigned 8 bit integers (range 0 to 255). This
        ''' method does not perform range check.
        ''' </remarks>
        Public Sub SetAsInt8(ByVal pcArray() As Byte)
            SetAsInt8(pcArray, 0)
        End Sub

        ''' <summary>
        ''' Sets elements of the array.
        ''' </summary>
        ''' <param name="ADwinIndex">The one-based ADwin start index.</param>
        ''' <param name="count">The number of array elements.</param>
        ''' <param name="pcArray">The array which elements are to be copied to the ADwin system.</param>
        ''' <exception cref="ArgumentNullException"><paramref name="pcArray"/> is a null
        ''' reference.</exception>
        ''' <exception cref="ArgumentOutOfRangeException"><paramref name="ADwinIndex"/> is less than
        ''' one.</exception>
        ''' <exception cref="ArgumentException"><paramref name="count"/> is greater than the length
        ''' of <paramref name="pcArray"/>.</exception>
        <Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Naming", _
            "CA1709:IdentifiersShouldBeCasedCorrectly")> _
        Public Sub SetAsInt8(ByVal ADwinIndex As Integer, _
                ByVal count As Integer, ByVal pcArray() As Byte)
            SetAsInt8(ADwinIndex, count, pcArray, 0)
        End Sub

        ''' <summary>
        ''' Sets elements of the array.
        ''' </summary>
        ''' <param name="ADwinIndex">The one-based ADwin start index.</param>
        ''' <param name="count">The number of array elements.</param>
        ''' <param name="pcArray">The array which elements are to be copied to the ADwin system.</param>
        ''' <param name="pcArrayIndex">The zero-based start index of the array, from which the
        ''' elements are copied.</param>
        ''' <exception cref="ArgumentNullException"><paramref name="pcArray"/> is a null
        ''' reference.</exception>
        ''' <exception cref="ArgumentOutOfRangeException"><paramref name="ADwinIndex"/> is less
        ''' than one, <paramref name="pcArrayIndex"/> is negative or <paramref name="count"/> is
        ''' less than one.</exception>
        ''' <exception cref="ArgumentException"><paramref name="pcArrayIndex"/> is greater than the
        ''' length of <paramref name="pcArray"/>.</exception>
        ''' <remarks>
        ''' In order to save bandwidth, this method can be used if you know that the global array
        ''' will contain only values that fit into unsigned 8 bit integers (range 0 to 255). This
        ''' method does not perform range check.
        ''' </remarks>
        <Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Naming", _
            "CA1709:IdentifiersShouldBeCasedCorrectly")> _
        Public Sub SetAsInt8(ByVal ADwinIndex As Integer, _
                ByVal count As Integer, ByVal pcArray() As Byte, ByVal pcArrayIndex As Integer)
            Dim err As Integer
            ' The checks complete before the driver call, so an out-of-range write never reaches
            ' the device. No conversion or range check is applied to the values themselves.
            Dim ex As Exception = CheckParameters(ADwinIndex, count, pcArray.Length, pcArrayIndex)
            If ex IsNot Nothing Then Throw ex
            _ADwinSystem.NativeMethods.SetDataInt8( _
                pcArray, pcArrayIndex, _dataNumber, ADwinIndex, count, err)
            If err <> 0 Then Throw New ADwinSystemException(err)
        End Sub

        ''' <summary>
        ''' Sets the elements of the array.
        ''' </summary>
        ''' <param name="pcArray">The array which elements are to be copied to the ADwin system.</param>
        ''' <param name="pcArrayIndex">The zero-based start index of <paramref name="pcArray"/>.</param>
        ''' <exception cref="ArgumentNullException"><paramref name="pcArray"/> is a null
        ''' reference.</exception>
        ''' <exception cref="ArgumentOutOfRangeException"><paramref name="pcArrayIndex"/> is
        ''' negative.</exception>
        ''' <remarks>
        ''' In order to save bandwidth, this method can be used if you know that the global array
        ''' will contain only values that fit into signed 16 bit integers (range -32768 to 32767).
        ''' This method does not perform range check.
        ''' </remarks>
        Public Sub SetAsInt16(ByVal pcArray() As Int16, ByVal pcArrayIndex As Integer)
            ' Same rule as the 8-bit write: pcArray.Length - pcArrayIndex elements go to device
            ' indices starting at 1.
            SetAsInt16(1, pcArray.Length - pcArrayIndex, pcArray, pcArrayIndex)
        End Sub

        ''' <summary>
        ''' Sets the elements of the array.
        ''' </summary>
        ''' <param name="pcArray">The array which elements are to be copied to the ADwin system.</param>
        ''' <exception cref="ArgumentNullException"><paramref name="pcArray"/> is a null
        ''' reference.</exception>
        ''' <remarks>
        ''' In order to save bandwidth, this method can be used if you know that the global array
        ''' will contain only values that fit into signed 16 bit integers (range -32768 to 32767).
        ''' This method does not perform range check.
        ''' </remarks>
        Public Sub SetAsInt16(ByVal pcArray() As Int16)
            SetAsInt16(pcArray, 0)
        End Sub

        ''' <summary>
        ''' Sets elements of the array.
        ''' </summary>
        ''' <param name="ADwinIndex">The one-based ADwin start index.</param>
        ''' <param name="count">The number of array elements.</param>
        ''' <param name="pcArray">The array which elements are to be copied to the ADwin system.</param>
        ''' <exception cref="ArgumentNullException"><paramref name="pcArray"/> is a null
        ''' reference.</exception>
        ''' <exception cref="ArgumentOutOfRangeException"><paramref name="ADwinIndex"/> is less than
        ''' one.</exception>
        ''' <exception cref="ArgumentException"><paramref name="count"/> is greater than the length
        ''' of <paramref name="pcArray"/>.</exception>
        <Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Naming", _
            "CA1709:IdentifiersShouldBeCasedCorrectly")> _
        Public Sub SetAsInt16(ByVal ADwinIndex As Integer, _
                ByVal count As Integer, ByVal pcArray() As Int16)
            SetAsInt16(ADwinIndex, count, pcArray, 0)
        End Sub

        ''' <summary>
        ''' Sets elements of the array.
        ''' </summary>
        ''' <param name="ADwinIndex">The one-based ADwin start index.</param>
        ''' <param name="count">The number of array elements.</param>
        ''' <param name="pcArray">The array which elements are to be copied to the ADwin system.</param>
        ''' <param name="pcArrayIndex">The zero-based start index of the array, from which the
        ''' elements are copied.</param>
        ''' <exception cref="ArgumentNullException"><paramref name="pcArray"/> is a null
        ''' reference.</exception>
        ''' <exception cref="ArgumentOutOfRangeException"><paramref name="ADwinIndex"/> is less
        ''' than one, <paramref name="pcArrayIndex"/> is negative or <paramref name="count"/> is
        ''' less than one.</exception>
        ''' <exception cref="ArgumentException"><paramref name="pcArrayIndex"/> is greater than the
        ''' length of <paramref name="pcArray"/>.</exception>
        ''' <remarks>
        ''' In order to save bandwidth, this method can be used if you know that the global array
        ''' will contain only values that fit into signed 16 bit integers (range -32768 to 32767).
        ''' This method does not perform range check.
        ''' </remarks>
        <Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Naming", _
            "CA1709:IdentifiersShouldBeCasedCorrectly")> _
        Public Sub SetAsInt16(ByVal ADwinIndex As Integer, _
                ByVal count As Integer, _
                ByVal pcArray() As Int16, ByVal pcArrayIndex As Integer)
            Dim err As Integer
            ' The checks complete before the driver call, so an out-of-range write never reaches
            ' the device.
            Dim ex As Exception = CheckParameters(ADwinIndex, count, pcArray.Length, pcArrayIndex)
            If ex IsNot Nothing Then Throw ex
            _ADwinSystem.NativeMethods.SetDataInt16( _
                pcArray, pcArrayIndex, _dataNumber, ADwinIndex, count, err)
            If err <> 0 Then Throw New ADwinSystemException(err)
        End Sub

        ''' <summary>
        ''' Sets the elements of the array.
        ''' </summary>
        ''' <param name="pcArray">The array which elements are to be copied to the ADwin system.</param>
        ''' <param name="pcArrayIndex">The zero-based start index of <paramref name="pcArray"/>.</param>
        ''' <exception cref="ArgumentNullException"><paramref name="pcArray"/> is a null
        ''' reference.</exception>
        ''' <exception cref="ArgumentOutOfRangeException"><paramref name="pcArrayIndex"/> is
        ''' negative.</exception>
        Public Sub SetAsInt32(ByVal pcArray() As Int32, ByVal pcArrayIndex As Integer)
            ' Same rule as the 8-bit write: the tail of pcArray from pcArrayIndex goes to device
            ' indices starting at 1.
            SetAsInt32(1, pcArray.Length - pcArrayIndex, pcArray, pcArrayIndex)
        End Sub

        ''' <summary>
        ''' Sets the elements of the array.
        ''' </summary>
        ''' <param name="pcArray">The array which elements are to be copied to the ADwin system.</param>
        ''' <exception cref="ArgumentNullException"><paramref name="pcArray"/> is a null
        ''' reference.</exception>
        Public Sub SetAsInt32(ByVal pcArray() As Int32)
            SetAsInt32(pcArray, 0)
        End Sub

        ''' <summary>
        ''' Sets elements of the array.
        ''' </summary>
        ''' <param name="ADwinIndex">The one-based ADwin start index.</param>
        ''' <param name="count">The number of array elements.</param>
        ''' <param name="pcArray">The array which elements are to be copied to the ADwin system.</param>
        ''' <exception cref="ArgumentNullException"><paramref name="pcArray"/> is a null
        ''' reference.</exception>
        ''' <exception cref="ArgumentOutOfRangeException"><paramref name="ADwinIndex"/> is less than
        ''' one.</exception>
        ''' <exception cref="ArgumentException"><paramref name="count"/> is greater than the length
        ''' of <paramref name="pcArray"/>.</exception>
        <Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Naming", _
            "CA1709:IdentifiersShouldBeCasedCorrectly")> _
        Public Sub SetAsInt32(ByVal ADwinIndex As Integer, _
                ByVal count As Integer, ByVal pcArray() As Int32)
            SetAsInt32(ADwinIndex, count, pcArray, 0)
        End Sub

        ''' <summary>
        ''' Sets elements of the array.
        ''' </summary>
        ''' <param name="ADwinIndex">The one-based ADwin start index.</param>
        ''' <param name="count">The number of array elements.</param>
        ''' <param name="pcArray">The array which elements are to be copied to the ADwin system.</param>
        ''' <param name="pcArrayIndex">The zero-based start index of the array, from which the
        ''' elements are copied.</param>
        ''' <exception cref="ArgumentNullException"><paramref name="pcArray"/> is a null
        ''' reference.</exception>
        ''' <exception cref="ArgumentOutOfRangeException"><paramref name="ADwinIndex"/> is less
        ''' than one, <paramref name="pcArrayIndex"/> is negative or <paramref name="count"/> is
        ''' less than one.</exception>
        ''' <exception cref="ArgumentException"><paramref name="pcArrayIndex"/> is greater than the
        ''' length of <paramref name="pcArray"/>.</exception>
        <Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Naming", _
            "CA1709:IdentifiersShouldBeCasedCorrectly")> _
        Public Sub SetAsInt32(ByVal ADwinIndex As Integer, _
                ByVal count As Integer, ByVal pcArray() As Int32, ByVal pcArrayIndex As Integer)
            Dim err As Integer
            ' The checks complete before the driver call, so an out-of-range write never reaches
            ' the device.
            Dim ex As Exception = CheckParameters(ADwinIndex, count, pcArray.Length, pcArrayIndex)
            If ex IsNot Nothing Then Throw ex
            _ADwinSystem.NativeMethods.SetDataInt32( _
                pcArray, pcArrayIndex, _dataNumber, ADwinIndex, count, err)
            If err <> 0 Then Throw New ADwinSystemException(err)
        End Sub

        ''' <summary>
        ''' Same as <see cref="SetAsInt32(Int32(), Integer)"/>.
        ''' </summary>
        Public Sub SetAsInteger(ByVal pcArray() As Int32, ByVal pcArrayIndex As Integer)
            ' The SetAsInteger overloads only forward to the Int32 versions and add no checks of
            ' their own.
            SetAsInt32(pcArray, pcArrayIndex)
        End Sub

        ''' <summary>
        ''' Same as <see cref="SetAsInt32(Int32())"/>.
        ''' </summary>
        Public Sub SetAsInteger(ByVal pcArray() As Int32)
            SetAsInt32(pcArray)
        End Sub

        ''' <summary>
        ''' Same as <see cref="SetAsInt32(Integer, Integer, Int32())"/>.
        ''' </summary>
        <Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Naming", _
            "CA1709:IdentifiersShouldBeCasedCorrectly")> _
        Public Sub SetAsInteger(ByVal ADwinIndex As Integer, _
                ByVal count As Integer, ByVal pcArray() As Int32)
            SetAsInt32(ADwinIndex, count, pcArray)
        End Sub

        ''' <summary>
        ''' Same as <see cref="SetAsInt32(Integer, Integer, Int32(), Integer)"/>.
        ''' </summary>
        <Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Naming", _
            "CA1709:IdentifiersShouldBeCasedCorrectly")> _
        Public Sub SetAsInteger(ByVal ADwinIndex As Integer, _
                ByVal count As Integer, ByVal pcArray() As Integer, ByVal pcArrayIndex As Integer)
            SetAsInt32(ADwinIndex, count, pcArray, pcArrayIndex)
        End Sub

        ''' <summary>
        ''' Sets the elements of the array.
        ''' </summary>
        ''' <param name="pcArray">The array which elements are to be copied to the ADwin system.</param>
        ''' <param name="pcArrayIndex">The zero-based start index of <paramref name="pcArray"/>.</param>
        ''' <exception cref="ArgumentNullException"><paramref name="pcArray"/> is a null
        ''' reference.</exception>
        ''' <exception cref="ArgumentOutOfRangeException"><paramref name="pcArrayIndex"/> is
        ''' negative.</exception>
        Public Sub SetAsInt64(ByVal pcArray() As Int64, ByVal pcArrayIndex As Integer)
            ' Same rule as the 8-bit write: the tail of pcArray goes to device indices starting at
            ' 1.
            SetAsInt64(1, pcArray.Length - pcArrayIndex, pcArray, pcArrayIndex)
        End Sub

        ''' <summary>
        ''' Sets the elements of the array.
        ''' </summary>
        ''' <param name="pcArray">The array which elements are to be copied to the ADwin system.</param>
        ''' <exception cref="ArgumentNullException"><paramref name="pcArray"/> is a null
        ''' reference.</exception>
        Public Sub SetAsInt64(ByVal pcArray() As Int64)
            SetAsInt64(pcArray, 0)
        End Sub

        ''' <summary>
        ''' Sets elements of the array.
        ''' </summary>
        ''' <param name="ADwinIndex">The one-based ADwin start index.</param>
        ''' <param name="count">The number of array elements.</param>
        ''' <param name="pcArray">The array which elements are to be copied to the ADwin system.</param>
        ''' <exception cref="ArgumentNullException"><paramref name="pcArray"/> is a null
        ''' reference.</exception>
        ''' <exception cref="ArgumentOutOfRangeException"><paramref name="ADwinIndex"/> is less than
        ''' one.</exception>
        ''' <exception cref="ArgumentException"><paramref name="count"/> is greater than the length
        ''' of <paramref name="pcArray"/>.</exception>
        <Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Naming", _
            "CA1709:IdentifiersShouldBeCasedCorrectly")> _
        Public Sub SetAsInt64(ByVal ADwinIndex As Integer, _
                ByVal count As Integer, ByVal pcArray() As Int64)
            SetAsInt64(ADwinIndex, count, pcArray, 0)
        End Sub

        ''' <summary>
        ''' Sets elements of the array.
        ''' </summary>
        ''' <param name="ADwinIndex">The one-based ADwin start index.</param>
        ''' <param name="count">The number of array elements.</param>
        ''' <param name="pcArray">The array which elements are to be copied to the ADwin system.</param>
        ''' <param name="pcArrayIndex">The zero-based start index of the array, from which the
        ''' elements are copied.</param>
        ''' <exception cref="ArgumentNullException"><paramref name="pcArray"/> is a null
        ''' reference.</exception>
        ''' <exception cref="ArgumentOutOfRangeException"><paramref name="ADwinIndex"/> is less
        ''' than one, <paramref name="pcArrayIndex"/> is negative or <paramref name="count"/> is
        ''' less than one.</exception>
        ''' <exception cref="ArgumentException"><paramref name="pcArrayIndex"/> is greater than the
        ''' length of <paramref name="pcArray"/>.</exception>
        <Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Naming", _
            "CA1709:IdentifiersShouldBeCasedCorrectly")> _
        Public Sub SetAsInt64(ByVal ADwinIndex As Integer, _
                ByVal count As Integer, ByVal pcArray() As Int64, ByVal pcArrayIndex As Integer)
            Dim err As Integer
            ' The checks complete before the driver call, so an out-of-range write never reaches
            ' the device.
            Dim ex As Exception = CheckParameters(ADwinIndex, count, pcArray.Length, pcArrayIndex)
            If ex IsNot Nothing Then Throw ex
            _ADwinSystem.NativeMethods.SetDataInt64( _
                pcArray, pcArrayIndex, _dataNumber, ADwinIndex, count, err)
            If err <> 0 Then Throw New ADwinSystemException(err)
        End Sub

        ''' <summary>
        ''' Sets the elements of the array.
        ''' </summary>
        ''' <param name="pcArray">The array which elements are to be copied to the ADwin system.</param>
        ''' <param name="pcArrayIndex">The zero-based start index of <paramref name="pcArray"/>.</param>
        ''' <exception cref="ArgumentNullException"><paramref name="pcArray"/> is a null
        ''' reference.</exception>
        ''' <exception cref="ArgumentOutOfRangeException"><paramref name="pcArrayIndex"/> is
        ''' negative.</exception>
        Public Sub SetAsSingle(ByVal pcArray() As Single, ByVal pcArrayIndex As Integer)
            ' Same rule as the 8-bit write: the tail of pcArray goes to device indices starting at
            ' 1.
            SetAsSingle(1, pcArray.Length - pcArrayIndex, pcArray, pcArrayIndex)
        End Sub

        ''' <summary>
        ''' Sets the elements of the array.
        ''' </summary>
        ''' <param name="pcArray">The array which elements are to be copied to the ADwin system.</param>
        ''' <exception cref="ArgumentNullException"><paramref name="pcArray"/> is a null
        ''' reference.</exception>
        Public Sub SetAsSingle(ByVal pcArray() As Single)
            SetAsSingle(pcArray, 0)
        End Sub

        ''' <summary>
        ''' Sets elements of the array.
        ''' </summary>
        ''' <param name="ADwinIndex">The one-based ADwin start index.</param>
        ''' <param name="count">The number of array elements.</param>
        ''' <param name="pcArray">The array which elements are to be copied to the ADwin system.</param>
        ''' <exception cref="ArgumentNullException"><paramref name="pcArray"/> is a null
        ''' reference.</exception>
        ''' <exception cref="ArgumentOutOfRangeException"><paramref name="ADwinIndex"/> is less than
        ''' one.</exception>
        ''' <exception cref="ArgumentException"><paramref name="count"/> is greater than the length
        ''' of <paramref name="pcArray"/>.</exception>
        <Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Naming", _
            "CA1709:IdentifiersShouldBeCasedCorrectly")> _
        Public Sub SetAsSingle(ByVal ADwinIndex As Integer, _
                ByVal count As Integer, ByVal pcArray() As Single)
            SetAsSingle(ADwinIndex, count, pcArray, 0)
        End Sub

        ''' <summary>
        ''' Sets elements of the array.
        ''' </summary>
        ''' <param name="ADwinIndex">The one-based ADwin start index.</param>
        ''' <param name="count">The number of array elements.</param>
        ''' <param name="pcArray">The array which elements are to be copied to the ADwin system.</param>
        ''' <param name="pcArrayIndex">The zero-based start index of the array, from which the
        ''' elements are copied.</param>
        ''' <exception cref="ArgumentNullException"><paramref name="pcArray"/> is a null
        ''' reference.</exception>
        ''' <exception cref="ArgumentOutOfRangeException"><paramref name="ADwinIndex"/> is less
        ''' than one, <paramref name="pcArrayIndex"/> is negative or <paramref name="count"/> is
        ''' less than one.</exception>
        ''' <exception cref="ArgumentException"><paramref name="pcArrayIndex"/> is greater than the
        ''' length of <paramref name="pcArray"/>.</exception>
        <Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Naming", _
            "CA1709:IdentifiersShouldBeCasedCorrectly")> _
        Public Sub SetAsSingle(ByVal ADwinIndex As Integer, ByVal count As Integer, _
                ByVal pcArray() As Single, ByVal pcArrayIndex As Integer)
            Dim err As Integer
            ' The checks complete before the driver call, so an out-of-range write never reaches
            ' the device.
            Dim ex As Exception = CheckParameters(ADwinIndex, count, pcArray.Length, pcArrayIndex)
            If ex IsNot Nothing Then Throw ex
            _ADwinSystem.NativeMethods.SetDataSingle( _
                pcArray, pcArrayIndex, _dataNumber, ADwinIndex, count, err)
            If err <> 0 Then Throw New ADwinSystemException(err)
        End Sub

        ''' <summary>
        ''' Sets the elements of the array.
        ''' </summary>
        ''' <param name="pcArray">The array which elements are to be copied to the ADwin system.</param>
        ''' <param name="pcArrayIndex">The zero-based start index of <paramref name="pcArray"/>.</param>
        ''' <exception cref="ArgumentNullException"><paramref name="pcArray"/> is a null
        ''' reference.</exception>
        ''' <exception cref="ArgumentOutOfRangeException"><paramref name="pcArrayIndex"/> is
        ''' negative.</exception>
        Public Sub SetAsDouble(ByVal pcArray() As Double, ByVal pcArrayIndex As Integer)
            ' Same rule as the 8-bit write: the tail of pcArray goes to device indices starting at
            ' 1.
            SetAsDouble(1, pcArray.Length - pcArrayIndex, pcArray, pcArrayIndex)
        End Sub

        ''' <summary>
        ''' Sets the elements of the array.
        ''' </summary>
        ''' <param name="pcArray">The array which elements are to be copied to the ADwin system.</param>
        ''' <exception cref="ArgumentNullException"><paramref name="pcArray"/> is a null
        ''' reference.</exception>
        Public Sub SetAsDouble(ByVal pcArray() As Double)
            SetAsDouble(pcArray, 0)
        End Sub

        ''' <summary>
        ''' Sets elements of the array.
        ''' </summary>
        ''' <param name="ADwinIndex">The one-based ADwin start index.</param>
        ''' <param name="count">The number of array elements.</param>
        ''' <param name="pcArray">The array which elements are to be copied to the ADwin system.</param>
        ''' <exception cref="ArgumentNullException"><paramref name="pcArray"/> is a null
        ''' reference.</exception>
        ''' <exception cref="ArgumentOutOfRangeException"><paramref name="ADwinIndex"/> is less than
        ''' one.</exception>
        ''' <exception cref="ArgumentException"><paramref name="count"/> is greater than the length
        ''' of <paramref name="pcArray"/>.</exception>
        <Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Naming", _
            "CA1709:IdentifiersShouldBeCasedCorrectly")> _
        Public Sub SetAsDouble(ByVal ADwinIndex As Integer, _
                ByVal count As Integer, ByVal pcArray() As Double)
            SetAsDouble(ADwinIndex, count, pcArray, 0)
        End Sub

        ''' <summary>
        ''' Sets elements of the array.
        ''' </summary>
        ''' <param name="ADwinIndex">The one-based ADwin start index.</param>
        ''' <param name="count">The number of array elements.</param>
        ''' <param name="pcArray">The array which elements are to be copied to the ADwin system.</param>
        ''' <param name="pcArrayIndex">The zero-based start index of the array, from which the
        ''' elements are copied.</param>
        ''' <exception cref="ArgumentNullException"><paramref name="pcArray"/> is a null
        ''' reference.</exception>
        ''' <exception cref="ArgumentOutOfRangeException"><paramref name="ADwinIndex"/> is less
        ''' than one, <paramref name="pcArrayIndex"/> is negative or <paramref name="count"/> is
        ''' less than one.</exception>
        ''' <exception cref="ArgumentException"><paramref name="pcArrayIndex"/> is greater than the
        ''' length of <paramref name="pcArray"/>.</exception>
        <Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Naming", _
            "CA1709:IdentifiersShouldBeCasedCorrectly")> _
        Public Sub SetAsDouble(ByVal ADwinIndex As Integer, _
                ByVal count As Integer, ByVal pcArray() As Double, ByVal pcArrayIndex As Integer)
            Dim err As Integer
            ' The checks complete before the driver call, so an out-of-range write never reaches
            ' the device.
            Dim ex As Exception = CheckParameters(ADwinIndex, count, pcArray.Length, pcArrayIndex)
            If ex IsNot Nothing Then Throw ex
            _ADwinSystem.NativeMethods.SetDataDouble( _
                pcArray, pcArrayIndex, _dataNumber, ADwinIndex, count, err)
            If err <> 0 Then Throw New ADwinSystemException(err)
        End Sub

        ''' <summary>
        ''' Gets the array as a string. 
        ''' </summary>
        ''' <returns>
        ''' The string as contained in the array. The ADwin system's string terminator
        ''' character is excluded.
        ''' </returns>
        ''' <exception cref="ADwinSystemException">The array does not contain a string or a handle
        ''' to the device has not been opened yet with <see cref="ADwinSystem.Init"/>.</exception>
        <Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Design", _
            "CA1024:UsePropertiesWhereAppropriate")> _
        Public Function GetAsString() As String
            ' Integer.MaxValue means no limit. A stored length can never exceed it, so the
            ' truncation branch in the overload is never taken.
            Return GetAsString(Integer.MaxValue)
        End Function

        ''' <summary>
        ''' Gets the array as a string. 
        ''' </summary>
        ''' <param name="maxLength">
        ''' The maximum number of characters to be returned. For larger strings arrays the
        ''' string is truncated.
        ''' </param>
        ''' <returns>
        ''' The string as contained in the array. The ADwin system's string terminator
        ''' character is excluded.
        ''' </returns>
        ''' <exception cref="ADwinSystemException">The array does not contain a string or a handle
        ''' to the device has not been opened yet with <see cref="ADwinSystem.Init"/>.</exception>
        <Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Design", _
            "CA1024:UsePropertiesWhereAppropriate")> _
        Public Function GetAsString(ByVal maxLength As Integer) As String
            Dim err As Integer
            Dim strLength As Integer = _
                _ADwinSystem.NativeMethods.GetDataStringLength(_dataNumber, err)
            If err <> 0 Then
                Throw New ADwinSystemException(err)
            ElseIf strLength = 0 Then
                ' An empty string variable returns "" without a second driver call. A
                ' one-character buffer would otherwise be read only to hold the terminator.
                Return ""
            ElseIf strLength < 0 Then
                ' A negative length is how the driver reports an array that is not a string. It is
                ' turned into an exception here, whereas StringLength passes the same negative
                ' value back unchanged.
                Throw New ADwinSystemException( _
                    "Global array is not declared as string or not yed initialized.")
            ElseIf strLength > maxLength Then
                ' The result keeps maxLength characters. For example, with maxLength 10 and a
                ' stored length of 20, strLength becomes 10, the buffer holds 11 characters and 10
                ' are returned. With the default Integer.MaxValue this branch is never taken.
                strLength = maxLength
            End If
            ' The buffer is one character longer than the string so the driver has room to write
            ' the ADwin string terminator. The same length, strLength + 1, is passed as the buffer
            ' size on the next line.
            Dim s As String = New String(" "c, strLength + 1)
            ' The driver fills the preallocated buffer s in place. Its size argument must match
            ' the buffer length built above, or the terminator slot is lost.
            _ADwinSystem.NativeMethods.GetDataString(s, strLength + 1, _dataNumber, err)
            If err <> 0 Then Throw New ADwinSystemException(err)
            ' truncate string at string terminator
            s = s.Substring(0, strLength)
            ' Only the first strLength characters are returned, so the terminator and any unused
            ' padding from the buffer never reach the caller.
            Return s
        End Function

        ''' <summary>
        ''' Loads data into the array from a file.
        ''' </summary>
        ''' <param name="fileName">The file name.</param>
        ''' <param name="ADwinIndex">The one-based ADwin start index.</param>
        ''' <param name="dataType">
        ''' Specifies the file layout as one of the <see cref="TypeCode"/> enumerated values.
        ''' </param>
        <Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Naming", _
            "CA1709:IdentifiersShouldBeCasedCorrectly")> _
        Public Sub LoadFromFile(ByVal ADwinIndex As Integer, _
                ByVal dataType As TypeCode, ByVal fileName As String)
            If fileName Is Nothing Then Throw New ArgumentNullException("fileName")
            ' The result is discarded. The call matters only for the ArgumentException that .NET
            ' Framework raises for a path with invalid characters.
            Path.IsPathRooted(fileName)
            File.Exists(fileName)
            ' Opening and closing the file at once makes a missing, locked or inaccessible file
            ' fail with the usual .NET file exceptions before the driver is called. It also runs
            ' before the parameter and type checks, so file errors are reported first.
            File.Open(fileName, FileMode.Open, _
                FileAccess.Read, FileShare.Read).Close()
            Dim err As Integer
            ' There is no host array here, so count 1 and length 1 are placeholders. With them the
            ' array checks always pass, and only the positive start index and the existence and
            ' length of the device array are checked.
            Dim ex As Exception = CheckParameters(ADwinIndex, 1, 1, 0)
            If ex IsNot Nothing Then Throw ex
            ' Only Int32 and Single files are accepted. Every other TypeCode is rejected here,
            ' after the file and index checks have already passed.
            If dataType <> TypeCode.Int32 And dataType <> TypeCode.Single Then
                Throw New  _
                    ArgumentException("Only data types Int32 and Single are supported.", _
                    "dataType")
            End If
            ' The driver reads the file itself by name, so the path is resolved against the
            ' current directory of this process.
            _ADwinSystem.NativeMethods.SetDataFromFile(fileName, dataType, _
                _dataNumber, ADwinIndex, err)
            ' A nonzero code from the driver is raised after the .NET file checks have passed, so
            ' it reflects a device or driver failure rather than a missing file.
            If err <> 0 Then Throw New ADwinSystemException(err)
        End Sub

        ''' <summary>
        ''' Saves data from the array to a file.
        ''' </summary>
        ''' <param name="ADwinIndex">The one-based ADwin start index.</param>
        ''' <param name="count">The number of array elements.</param>
        ''' <param name="fileName">The file name.</param>
        ''' <param name="mode">
        ''' Specifies how the operating system is to open the file.
        ''' </param>
        ''' <exception cref="ArgumentNullException"><paramref name="fileName"/> is a null
        ''' reference.</exception>
        <Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Naming", _
            "CA1709:IdentifiersShouldBeCasedCorrectly")> _
        Public Sub SaveToFile(ByVal ADwinIndex As Integer, ByVal count As Integer, _
                ByVal fileName As String, ByVal mode As FileMode)
            If fileName Is Nothing Then Throw New ArgumentNullException("fileName")
            Path.IsPathRooted(fileName)
            File.Exists(fileName)
            Dim err As Integer
            ' The host-array length is given as count because no host buffer exists. The array
            ' checks then test only count itself, and the range check still requires ADwinIndex +
            ' count - 1 to fit within Length.
            Dim ex As Exception = CheckParameters(ADwinIndex, count, count, 0)
            If ex IsNot Nothing Then Throw ex
            _ADwinSystem.NativeMethods.GetDataToFile( _
                fileName, _dataNumber, ADwinIndex, count, mode, err)
            ' Errors writing the file come back as a driver code here, not as .NET IO exceptions,
            ' because the driver writes the file itself.
            If err <> 0 Then Throw New ADwinSystemException(err)
        End Sub

        ''' <summary>
        ''' Saves data from the array to a file.
        ''' </summary>
        ''' <param name="ADwinIndex">The one-based ADwin start index.</param>
        ''' <param name="count">The number of array elements.</param>
        ''' <param name="fileName">The file name.</param>
        <Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Naming", _
            "CA1709:IdentifiersShouldBeCasedCorrectly")> _
        Public Sub SaveToFile(ByVal ADwinIndex As Integer, ByVal count As Integer, _
                ByVal fileName As String)
            ' FileMode.Create is the default, so an existing file of that name is overwritten.
            SaveToFile(ADwinIndex, count, fileName, FileMode.Create)
        End Sub

        ''' <summary>
        ''' Sets the global string variable.
        ''' </summary>
        ''' <param name="text">The string which is to be copied to the ADwin system.</param>
        ''' <exception cref="ArgumentNullException"><paramref name="text"/> is a null
        ''' reference.</exception>
        Public Sub SetAsString(ByVal text As String)
            ' Null is rejected here. An empty string is passed to the driver unchanged.
            If text Is Nothing Then Throw New ArgumentNullException("text")
            Dim err As Integer
            _ADwinSystem.NativeMethods.SetDataString(text, _dataNumber, err)

            ' A nonzero code means the driver rejected the string. The device variable may then
            ' keep its previous contents.
            If err <> 0 Then Throw New ADwinSystemException(err)
        End Sub

        ''' <summary>
        ''' The ADwin system's memory area used to store the array.
        ''' </summary>
        <System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)> _
        <System.ComponentModel.Browsable(False)> _
        Public Enum CreateDataLocation As Integer
            ''' <summary>
            ''' The three families reuse the same integers. T12Auto, T11PM and T9DM are all 0 but
            ''' name different memory areas, so the meaning of a value depends on the processor
            ''' type. Converting a value back to its name with ToString may give a name from another
            ''' family.
            ''' </summary>
            T12Auto = 0
            T12Cached = 1
            T12Uncached = 2

            ''' <summary>
            ''' T11 has four locations, 0 to 3. T12 and T9 each have three, 0 to 2.
            ''' </summary>
            T11PM = 0
            T11EM = 1
            T11DM = 2
            T11DramExt = 3

            ''' <summary>
            ''' In the T9 family, 0 and 1 are in the reverse order of the T11 family's first two
            ''' entries, DM and PM.
            ''' </summary>
            T9DM = 0
            T9PM = 1
            T9DramExt = 2
        End Enum

        ''' <summary>
        ''' Hidden from IntelliSense and from designers, so the method stays callable but is not
        ''' offered.
        ''' </summary>
        <System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)> _
        <System.ComponentModel.Browsable(False)> _
        Public Sub Create(ByVal dataType As TypeCode, ByVal size As Integer, ByVal location As CreateDataLocation)
            Dim err As Integer
            ' The driver receives size + 1, so a size of 100 is passed as 101. The location enum
            ' is passed as its raw integer, so the family of the name used makes no difference.
            ' The TypeCode is converted to the driver's own type code first.
            _ADwinSystem.NativeMethods.CreateData(_dataNumber, 0, size + 1, CInt(location), _
                CInt(DataTypes.TypeCodeToADwinType(dataType)), err)
            ' A nonzero code means the array was not created. The instance still refers to the
            ' same array number.
            If err <> 0 Then Throw New ADwinSystemException(err)
        End Sub

        ''' <summary>
        ''' Builds the exception instead of throwing it, so every caller decides when to throw. The
        ''' host-array checks run first, then the ADwin start index, then the range against the
        ''' device length. A bad host array is therefore reported before the device is queried.
        ''' </summary>
        Private Function CheckParameters(ByVal dataIndex As Integer, ByVal count As Integer, _
                ByVal pcArrayLength As Integer, ByVal pcArrayIndex As Integer) As Exception
            Dim ex As Exception = Tools.CheckArrayParameters(pcArrayIndex, count, _
                pcArrayLength)
            If ex IsNot Nothing Then Return ex
            ' Unlike a FIFO, a Data array takes no empty transfer.
            If count < 1 Then
                Return New ArgumentOutOfRangeException("count", count, "count must be positive.")
            End If
            ' ADwin indices are one-based, so index 0 is rejected even though it is valid on the
            ' host side.
            If dataIndex < 1 Then
                Return New ArgumentOutOfRangeException("ADwinIndex", _
                    "ADwinIndex must be positive.")
            ElseIf dataIndex + count - 1 > Length Then
                Return New ADwinSystemException(String.Format( _
                    "Length of global array Data[{0}] on ADwin system is less than " & _
                    "ADwinIndex + count - 1.", _dataNumber))
            End If
            Return Nothing
        End Function

    End Class

End Namespace
