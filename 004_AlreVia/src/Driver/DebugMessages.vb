' Looks up debug error message texts by numeric code, in English or German depending on
' AlreViaSystem.Language. The texts come from an XML file whose path is read from the registry.
' The file is parsed on first use into a shared Hashtable keyed by the code plus the language
' name, and that table is reused afterwards. A failure to locate or parse the file surfaces from
' the first Lookup call, and because the map stays unset, the next call tries again.
Imports System.Xml
Imports System.Globalization
Imports System.Text.RegularExpressions

Namespace Driver

    Friend NotInheritable Class DebugMessages


        ''' <summary>
        ''' Stays Nothing until a load completes, because the map is built in a local variable and
        ''' assigned only at the end, so a load that throws leaves it Nothing.
        ''' </summary>
        Private Shared _DebugErrorMap As Hashtable

        Private Shared ReadOnly Property DebugErrorMap() As Hashtable
            Get
                If _DebugErrorMap Is Nothing Then
                    ' initialize debug error map
                    Dim map As Hashtable = New Hashtable()

                    ' find debug error code text file (for current system language)
                    Dim debugErrorsFilename As String = FindDebugErrorCodeFilename()
                    ' first open the file for Read access, checking if it exists
                    System.IO.File.Open(debugErrorsFilename, System.IO.FileMode.Open, System.IO.FileAccess.Read).Close()
                    Dim doc As XmlDocument = New XmlDocument()
                    ' With no resolver, loading the document does not fetch external DTDs or
                    ' entities.
                    doc.XmlResolver = Nothing
                    doc.Load(debugErrorsFilename)

                    For Each debugErrorNode As XmlNode In doc.SelectNodes("//DebugError")
                        Dim debugErrorNumber As Integer = Integer.Parse(debugErrorNode.Attributes.GetNamedItem("No").InnerText, System.Globalization.CultureInfo.InvariantCulture)
                        Dim debugErrorEnglish As String = debugErrorNode.SelectSingleNode("English").InnerText
                        Dim debugErrorGerman As String = debugErrorNode.SelectSingleNode("German").InnerText

                        ' Keys are the code followed by the language, so code 42 yields
                        ' "42English" and "42German"; a repeated No attribute makes Hashtable.Add
                        ' throw ArgumentException.
                        map.Add(debugErrorNumber.ToString() & "English", debugErrorEnglish)
                        map.Add(debugErrorNumber.ToString() & "German", debugErrorGerman)
                    Next
                    _DebugErrorMap = map
                End If

                Return _DebugErrorMap
            End Get
        End Property

        Public Shared Function Lookup(ByVal debugErrorCode As Integer) As String
            Dim lookupKey As String = debugErrorCode.ToString()
            If AlreViaSystem.Language = AlreViaSystem.LanguageId.German Then
                lookupKey &= "German"
            Else
                lookupKey &= "English"
            End If
            ' An unknown code raises KeyNotFoundException rather than returning a default text.
            If DebugErrorMap.ContainsKey(lookupKey) Then
                Return CStr(DebugErrorMap(lookupKey))
            Else
                Throw New KeyNotFoundException("No debug message found for debug code " & Tools.NumberToString(debugErrorCode))
            End If
        End Function

        Private Shared Function FindDebugErrorCodeFilename() As String
            ' try finding Debug_Errors.xml at the path given by the values Debug_Errors or ADbasic at HKEY_LOCAL_MACHINE\SOFTWARE\Pelrolin Meßtechnik GmbH\AlreVia
            Dim path As String = CStr(My.Computer.Registry.GetValue("HKEY_LOCAL_MACHINE\SOFTWARE\Pelrolin Meßtechnik GmbH\AlreVia", "Debug_Errors", Nothing))
            If path Is Nothing Then
                path = CStr(My.Computer.Registry.GetValue("HKEY_LOCAL_MACHINE\SOFTWARE\Pelrolin Meßtechnik GmbH\AlreVia", "ADbasic", Nothing))
                If path IsNot Nothing Then
                    ' Replaces the executable name in the ADbasic value case-insensitively, so
                    ' ...\adbasic.exe becomes ...\Common\Debug_Errors.xml; a value without that
                    ' name passes through unchanged.
                    path = Regex.Replace(path, "adbasic.exe", "Common\Debug_Errors.xml", RegexOptions.IgnoreCase)
                End If
            End If
            If path Is Nothing Then
                Throw New System.Configuration.ConfigurationErrorsException("Could not determine the location of the file that contains the mappings of debug error codes to debug message texts." & _
                "Please check your AlreVia installation.")
            End If
            Return path
        End Function
    End Class
End Namespace
