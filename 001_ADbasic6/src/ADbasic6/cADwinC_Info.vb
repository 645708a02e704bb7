Imports System.Xml.Serialization
Imports System.IO

Namespace ADbasic6
''' <summary> Klasse zum Sammeln der Informationen aus der ADwinC.h Datei </summary>
Public Class cADwinC_Info
	''' <summary>Liste der Funktionen</summary>
	Public Functions As New List(Of cFunctionInfo)

	''' <summary>Liste der Defines</summary>
	Public defines As New List(Of cDefines)

	''' <summary> Hinzufügen einer Funktion </summary>
	Public Function Function_Add(ByVal nr As Integer, ByVal Name As String, ByVal Include As String) As cFunctionInfo
		' No check for a duplicate number or name; every call appends.
		Dim Temp As New cFunctionInfo(nr, Name, Include)
		Functions.Add(Temp)
		Return Temp
	End Function

	Public Function Define_Add(ByVal Name As String, ByVal Wert As String, ByVal Include As String) As cDefines
		Dim Temp As New cDefines(Name, Wert, Include)
		defines.Add(Temp)
		Return Temp
	End Function

	''' <summary> In XML-String umwandeln </summary>
	Public Function Als_XML() As String
		' StringWriter reports UTF-16, so the XML declaration names utf-16.
		Dim Puffer As New StringWriter
		' Public fields are written as elements under their own names; renaming a field stops
		' previously saved XML from loading.
		Dim Konverter As New XmlSerializer(Me.GetType)
		Konverter.Serialize(Puffer, Me)
		Return Puffer.ToString
	End Function


	''' <summary> Aus XML laden </summary>
	Public Shared Function Aus_XML(ByVal Text As String) As cADwinC_Info
		' Text is opened as a file path; the file's content is deserialized, not the string
		' itself.
		Dim Puffer As New StreamReader(Text)
		Dim Konverter As New XmlSerializer(GetType(cADwinC_Info))
		Return CType(Konverter.Deserialize(Puffer), cADwinC_Info)
	End Function

	''' <summary> Infos zu defines </summary>
	Public Class cDefines
		Public Name As String	'Name der Funktion
		Public Wert As String		'Wert
		Public Include As String	'Dateiname in der die Definition zu finden ist

		Public InfoTexte As New List(Of String)	'Zeilen die vor beim Bearbeiten aufgenommen wurden
		Public Hide As Boolean = False

		Public Sub New(ByVal Name As String, ByVal Wert As String, ByVal Include As String)
			Me.Name = Name
			Me.Wert = Wert
			Me.Include = Include
		End Sub

		''' <summary>
		''' Required by XmlSerializer to create instances when loading.
		''' </summary>
		Public Sub New()
		End Sub
	End Class


	''' <summary> Info-Klasse zu einer Funktion </summary>
	Public Class cFunctionInfo
		''' <summary>
		''' Written to XML by member name, so renaming Function or Sub breaks saved files.
		''' </summary>
		Public Typ As eTyp
		Public Nr As Integer

		Public Name As String	'Name der Funktion

		Public Lib_Aufruf As String	'Aufruf in der library(ADbasic)
		Public Lib_Deklaration As String 'deklaration in der library(ADbasic)
		Public Lib_Inhalt As New List(Of String)

		Public Aufruf_CBenutzer As String 'Funktionsaufruf (statisch und dynamisch ID main)

		Public Include As String 'Dateiname bei der die Funktion zu finden ist
		Public Nur_Low As Boolean = False
		Public Nur_im_Finish As Boolean = False

		Public InfoTexte As New List(Of String)	'Zeilen die vor beim Bearbeiten aufgenommen wurden
		Public Hide As Boolean = False
		Public ByrefInfos As New List(Of ByRefInfo)

		Public Sub New(ByVal Nr As Integer, ByVal Name As String, ByVal Include As String)
			Me.Nr = Nr
			Me.Name = Name
			Me.Include = Include
		End Sub

		''' <summary>
		''' Required by XmlSerializer to create instances when loading.
		''' </summary>
		Public Sub New()
		End Sub

		''' <summary> Info zum Erzeugen des Parameters in basic und c bei Rückgabeparametern (byref) </summary>
		Public Class ByRefInfo
			Public ParameterNr As Integer = 0	'Nummer in der Liste der Parameter (vorsichtig mit Me aufrufe)
			Public ParameterName As String = ""	'Name für die Deklaration der Variable
		End Class

		Public Enum eTyp
			[Function] = 0
			[Sub] = 1
		End Enum
	End Class
End Class
End Namespace
