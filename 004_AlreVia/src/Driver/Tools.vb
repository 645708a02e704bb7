Imports System.ComponentModel
Imports System.Globalization
Imports Microsoft.Win32

Namespace Driver

    ''' <summary>
    ''' Shared helpers of the driver classes: argument checks (they return the exception instead of
    ''' throwing it, so the caller decides when to throw), file and registry lookups, number
    ''' formatting and the process number of a process file name.
    ''' </summary>
    Public NotInheritable Class Tools

        Private Sub New()
        End Sub

        ''' <summary>
        ''' The registry hives that GetRegistryValue searches. Both tries the current user first,
        ''' then the local machine.
        ''' </summary>
        Public Enum RegistryRegions
            AllUsers
            LocalMachine
            Both
        End Enum

        ''' <summary>
        ''' The characters that end the extension of a process file, at the index of their process
        ''' number: ".T91" is process 1, ".TB0" process 10, ".TC1D" process 14.
        ''' </summary>
        Private Const ProcessNumberCharacters As String = " 1234567890ABCDE"

        Friend Shared Function CheckEnum(ByVal enumType As Type, ByVal value As Object, ByVal parameterName As String) As Exception
            If Not [Enum].IsDefined(enumType, value) Then
                Return New InvalidEnumArgumentException(parameterName, Convert.ToInt32(value, CultureInfo.InvariantCulture), enumType)
            End If
            Return Nothing
        End Function

        ''' <summary>
        ''' pcArrayIndex must not be negative, count must not be negative, and the count elements
        ''' from pcArrayIndex on must fit into the array.
        ''' </summary>
        Friend Shared Function CheckArrayParameters(ByVal pcArrayIndex As Integer, ByVal count As Integer, ByVal pcArrayLength As Integer) As Exception
            If pcArrayIndex < 0 Then
                Return New ArgumentOutOfRangeException("pcArrayIndex", pcArrayIndex, "pcArrayIndex must not be negative.")
            End If
            If count < 0 Then
                Return New ArgumentOutOfRangeException("count", count, "count must not be negative.")
            End If
            If CLng(pcArrayIndex) + count > pcArrayLength Then
                Return New ArgumentException("pcArrayIndex + count is greater than the length of the array.", "count")
            End If
            Return Nothing
        End Function

        ''' <summary>number must be between 1 and maxIndex; the message names it "The (what) number".</summary>
        Private Shared Function CheckNumber(ByVal name As String, ByVal number As Integer, ByVal maxIndex As Integer, ByVal what As String) As Exception
            If number < 1 Or number > maxIndex Then
                Return New ArgumentOutOfRangeException(name, number, _
                    String.Format(CultureInfo.InvariantCulture, "The {0} number must be between 1 and {1}.", what, maxIndex))
            End If
            Return Nothing
        End Function

        Friend Shared Function CheckParameterNumber(ByVal parameterNumber As Integer) As Exception
            Return CheckNumber("parameterNumber", parameterNumber, Parameter.MaxIndex, "parameter")
        End Function

        ''' <summary>
        ''' The count parameters from startParameter on must end at Parameter.MaxIndex at the latest.
        ''' </summary>
        Friend Shared Function CheckParameterLimit(ByVal startParameter As Integer, ByVal count As Integer) As Exception
            If count < 1 Then
                Return New ArgumentOutOfRangeException("count", count, "count must be positive.")
            End If
            If CLng(startParameter) + count - 1 > Parameter.MaxIndex Then
                Return New ArgumentOutOfRangeException("count", count, _
                    String.Format(CultureInfo.InvariantCulture, "startParameter + count - 1 must not be greater than {0}.", Parameter.MaxIndex))
            End If
            Return Nothing
        End Function

        Friend Shared Function CheckDataNumber(ByVal dataNumber As Integer) As Exception
            Return CheckNumber("dataNumber", dataNumber, Data.MaxIndexExtended, "data")
        End Function

        Friend Shared Function CheckProcessNumber(ByVal processNumber As Integer) As Exception
            Return CheckNumber("processNumber", processNumber, Process.MaxIndex, "process")
        End Function

        ''' <summary>
        ''' If the candidate file exists, fileName is set to it and True is returned; otherwise
        ''' fileName stays unchanged.
        ''' </summary>
        Friend Shared Function TestFile(ByVal candidate As String, ByRef fileName As String) As Boolean
            If Not String.IsNullOrEmpty(candidate) AndAlso System.IO.File.Exists(candidate) Then
                fileName = candidate
                Return True
            End If
            Return False
        End Function

        ''' <summary>
        ''' Gets the process number from the extension of a process file: ".T" + processor +
        ''' the process character, e.g. "test.T91" is process 1, "test.TC1D" process 14.
        ''' </summary>
        ''' <exception cref="ArgumentException">The name is no process file name.</exception>
        Public Shared Function ProcessFilenameToProcessNumber(ByVal fileName As String) As Integer
            Dim extension As String = System.IO.Path.GetExtension(fileName).ToUpperInvariant()
            If extension.Length >= 4 AndAlso extension.StartsWith(".T", StringComparison.Ordinal) Then
                Dim processNumber As Integer = ProcessNumberCharacters.IndexOf(extension.Chars(extension.Length - 1))
                If processNumber > 0 Then Return processNumber
            End If
            Throw New ArgumentException("The file name '" & fileName & "' has no process file extension (.T<processor><process number>).", "fileName")
        End Function

        ''' <summary>
        ''' Reads a string value from the registry; a missing key or value gives "" (never Nothing).
        ''' AllUsers and LocalMachine read HKEY_LOCAL_MACHINE, Both reads HKEY_CURRENT_USER first
        ''' and then HKEY_LOCAL_MACHINE.
        ''' </summary>
        Friend Shared Function GetRegistryValue(ByVal path As String, ByVal name As String, ByVal regions As RegistryRegions) As String
            Dim value As String = Nothing
            If regions = RegistryRegions.Both Then
                value = ReadRegistryValue(Registry.CurrentUser, path, name)
            End If
            If String.IsNullOrEmpty(value) Then
                value = ReadRegistryValue(Registry.LocalMachine, path, name)
            End If
            If value Is Nothing Then Return String.Empty
            Return value
        End Function

        Private Shared Function ReadRegistryValue(ByVal hive As RegistryKey, ByVal path As String, ByVal name As String) As String
            Try
                Using key As RegistryKey = hive.OpenSubKey(path)
                    If key Is Nothing Then Return Nothing
                    Dim value As Object = key.GetValue(name)
                    If value Is Nothing Then Return Nothing
                    Return value.ToString()
                End Using
            Catch ex As System.Security.SecurityException
                Return Nothing
            Catch ex As UnauthorizedAccessException
                Return Nothing
            Catch ex As System.IO.IOException
                Return Nothing
            End Try
        End Function

        Friend Shared Function NumberToString(ByVal value As Double, Optional ByVal format As String = "G") As String
            Return value.ToString(format, CultureInfo.CurrentCulture)
        End Function

        Private Shared _ExtendedDebugPattern As String = String.Empty

        ''' <summary>
        ''' Sets the pattern that selects the extended debug output of the driver classes
        ''' (e.g. "AdWiN_All"); "" switches it off.
        ''' </summary>
        Public Shared Sub SetExtendedDebugPattern(ByVal pattern As String)
            If pattern Is Nothing Then pattern = String.Empty
            _ExtendedDebugPattern = pattern
        End Sub

    End Class

End Namespace
