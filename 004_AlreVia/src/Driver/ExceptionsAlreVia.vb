' Defines exceptions for errors reported through NativeMethods. GetErrorText turns a numeric error
' code into message text. The number is kept in ErrorNumber and carried through serialisation
' under the key "ErrorNumber". Optional Hashtable entries passed to a constructor are copied into
' the exception's Data dictionary. InvalidProcessorException adds only a default message and the
' standard constructor set.
Imports System.Security.Permissions

Namespace Driver

    <Serializable()> _
    Public Class ADwinSystemException
        Inherits Exception

        ''' <summary>
        ''' Set only by the error-number and serialisation constructors; the message-only
        ''' constructors leave it at 0.
        ''' </summary>
        Private _errorNumber As Integer

        Public NotOverridable Overrides ReadOnly Property Data() As IDictionary
            Get
                Return MyBase.Data
            End Get
        End Property

        Public ReadOnly Property ErrorNumber() As Integer
            Get
                Return _errorNumber
            End Get
        End Property

        Public Shared Function GetErrorText(ByVal errorNumber As Integer) As String
            ' the size of the error text buffer is increased until we retrieve the full error text
            Dim errorTextBufferSize As Integer = 250
            Dim errorText As String = String.Empty
            ' The buffer starts at 250 characters and doubles until the returned length plus one
            ' is below the buffer size. A 300-character text fails at 250 (301 is not below 250)
            ' and succeeds at 500. A negative length ends the loop with a fixed text.
            While True
                errorText = New String(" "c, errorTextBufferSize)
                ' The language is set before every call, so the text follows
                ' AlreViaSystem.Language.
                NativeMethods.SetLanguage(AlreViaSystem.Language)
                Dim length As Integer = NativeMethods.GetErrorText(errorNumber, errorText, errorText.Length())
                If length < 0 Then
                    Return "Unknown Error Code"
                ElseIf length + 1 < errorText.Length() Then
                    ' Only the first length characters are text; the rest is the space padding the
                    ' buffer was created with.
                    Return errorText.Substring(0, length)
                End If
                errorTextBufferSize *= 2
            End While
        End Function


        Public Sub New()
            MyBase.new()
        End Sub

        Public Sub New(ByVal message As String, ByVal innerException As System.Exception)
            MyBase.New(message, innerException)
        End Sub

        Public Sub New(ByVal errorNumber As Integer)
            ' The message is the looked-up text followed by " (Error number n)", for example "...
            ' (Error number 5)".
            MyBase.New(AlreViaSystemException.GetErrorText(errorNumber) & " (Error number " & errorNumber.ToString() & ")")
            _errorNumber = errorNumber
        End Sub

        Public Sub New(ByVal errorNumber As Integer, ByVal dataEntries As Hashtable)
            Me.New(errorNumber)
            ' Reading dataEntries.Keys throws NullReferenceException if dataEntries is Nothing;
            ' since Data starts empty and the source keys are unique, Data.Add meets no
            ' duplicates.
            For Each key As Object In dataEntries.Keys
                Data.Add(key, dataEntries(key))
            Next
        End Sub

        Public Sub New(ByVal message As String)
            MyBase.New(message)
        End Sub

        Public Sub New(ByVal message As String, ByVal dataEntries As Hashtable)
            MyBase.New(message)
            For Each key As Object In dataEntries.Keys
                Data.Add(key, dataEntries(key))
            Next
        End Sub

        Protected Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
            MyBase.New(info, context)
            ' Reads the value written by GetObjectData; a stream without an "ErrorNumber" entry
            ' makes GetInt32 throw SerializationException.
            _errorNumber = info.GetInt32("ErrorNumber")
        End Sub

        <SecurityPermission(SecurityAction.LinkDemand, Flags:=SecurityPermissionFlag.SerializationFormatter)> _
        Public Overrides Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
            MyBase.GetObjectData(info, context)
            If info Is Nothing Then
                Throw New ArgumentNullException("info")
            End If
            info.AddValue("ErrorNumber", _errorNumber)
        End Sub


    End Class


    <Serializable()> _
    Public Class InvalidProcessorException
        Inherits AlreViaSystemException

        Public Sub New()
            ' Routes a fixed default message through the message-only constructor.
            Me.New("You specified an invalid processor type.")
        End Sub

        Public Sub New(ByVal message As String)
            MyBase.New(message)
        End Sub

        Public Sub New(ByVal message As String, ByVal innerException As Exception)
            MyBase.New(message, innerException)
        End Sub

        Protected Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
            MyBase.New(info, context)
        End Sub

    End Class
End Namespace
