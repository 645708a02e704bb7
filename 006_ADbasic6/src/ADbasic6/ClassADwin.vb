' Wraps the functions of the native adwin32.dll driver in instance methods, each of which passes
' the shared DeviceNo and, where the driver can show dialogs, the message flag. After each wrapped
' call, Errorhandling polls the driver's error code. On a nonzero code it stores the code and its
' text, raises the Error event, and throws ADwinException unless RaiseException is False. Array
' transfers pass one element by reference together with a type code (1 Short, 2 Integer, 5 Single,
' 6 Double), so the driver reads or writes a run that starts at that element. Several methods
' reach per-process settings through Get_Par and Set_Par with computed parameter indices. Set
' DeviceNo before the first call, because every call reads its current value.
Namespace ADbasic6
Public Class ClassADwin
	''' <summary>
	''' Device number passed to every driver call of this instance; changing it redirects all later
	''' calls, including the internal ones made by Process_Status and getT12System.
	''' </summary>
	Public DeviceNo As Short = 336 'U-> 300 Jetzt U-> 336 , Standrt -> 224 223 ergo boot um 1 erhöhen
	''' <summary>
	''' Holds 1 or 0 as set through ShowMessages, and is passed as the msg argument by Load_Process,
	''' Boot, Net_Connect and Test_Version.
	''' </summary>
	Private message As Short
	''' <summary>
	''' Each value except Mem_Transputer equals the type code that Free_Mem passes to AD_Memory_all;
	''' Mem_Transputer uses AD_Memory instead.
	''' </summary>
	Public Enum Mem
		Mem_Transputer = 0
		Mem_PM = 1
		Mem_DM = 3
		Mem_DX = 4
		Mem_EM = 2
		Mem_T12Cache = 5
		Mem_T12unCache = 6
	End Enum
	''' <summary>
	''' Result type of getT11System and getT12System, which pick between the two values from
	''' different sources.
	''' </summary>
	Public Enum eT11_T12System
		Gold = 0
		Pro = 1
	End Enum

#Region "IMPORTE"

#Region "Prototypes aus ADwin32.h"
	''' <summary>
	''' The three declarations bind one export with different ByRef element types, so a caller hands
	''' over one array element as the first slot of the run that the driver fills.
	''' </summary>
	Private Declare Function Get_Data96I Lib "adwin32.dll" Alias "Get_Data" (ByRef arr As Integer, ByVal typ As Short, ByVal nr As Short, ByVal Start As Integer, ByVal Count As Integer, ByVal DeviceNo As Short) As Short
	Private Declare Function Get_Data96F Lib "adwin32.dll" Alias "Get_Data" (ByRef arr As Single, ByVal typ As Short, ByVal nr As Short, ByVal Start As Integer, ByVal Count As Integer, ByVal DeviceNo As Short) As Short
	Private Declare Function Get_Data96D Lib "adwin32.dll" Alias "Get_Data" (ByRef arr As Double, ByVal typ As Short, ByVal nr As Short, ByVal Start As Integer, ByVal Count As Integer, ByVal DeviceNo As Short) As Short

	Private Declare Function Set_Data96I Lib "adwin32.dll" Alias "Set_Data" (ByRef arr As Integer, ByVal typ As Short, ByVal nr As Short, ByVal Start As Integer, ByVal Count As Integer, ByVal DeviceNo As Short) As Short
	Private Declare Function Set_Data96F Lib "adwin32.dll" Alias "Set_Data" (ByRef arr As Single, ByVal typ As Short, ByVal nr As Short, ByVal Start As Integer, ByVal Count As Integer, ByVal DeviceNo As Short) As Short
	Private Declare Function Set_Data96D Lib "adwin32.dll" Alias "Set_Data" (ByRef arr As Double, ByVal typ As Short, ByVal nr As Short, ByVal Start As Integer, ByVal Count As Integer, ByVal DeviceNo As Short) As Short

	''' <summary>
	''' Get_Fifo takes no start index: the driver delivers the next Count values of the FIFO into
	''' the run beginning at the element passed.
	''' </summary>
	Private Declare Function Get_Fifo96I Lib "adwin32.dll" Alias "Get_Fifo" (ByRef arr As Integer, ByVal typ As Short, ByVal nr As Short, ByVal Count As Integer, ByVal DeviceNo As Short) As Short
	Private Declare Function Get_Fifo96F Lib "adwin32.dll" Alias "Get_Fifo" (ByRef arr As Single, ByVal typ As Short, ByVal nr As Short, ByVal Count As Integer, ByVal DeviceNo As Short) As Short
	Private Declare Function Get_Fifo96D Lib "adwin32.dll" Alias "Get_Fifo" (ByRef arr As Double, ByVal typ As Short, ByVal nr As Short, ByVal Count As Integer, ByVal DeviceNo As Short) As Short
	Private Declare Function Get_Fifo96S Lib "adwin32.dll" Alias "Get_Fifo" (ByRef arr As Short, ByVal typ As Short, ByVal nr As Short, ByVal Count As Integer, ByVal DeviceNo As Short) As Short

	Private Declare Function Set_Fifo96I Lib "adwin32.dll" Alias "Set_Fifo" (ByRef arr As Integer, ByVal typ As Short, ByVal nr As Short, ByVal Count As Integer, ByVal DeviceNo As Short) As Short
	Private Declare Function Set_Fifo96F Lib "adwin32.dll" Alias "Set_Fifo" (ByRef arr As Single, ByVal typ As Short, ByVal nr As Short, ByVal Count As Integer, ByVal DeviceNo As Short) As Short
	Private Declare Function Set_Fifo96D Lib "adwin32.dll" Alias "Set_Fifo" (ByRef arr As Double, ByVal typ As Short, ByVal nr As Short, ByVal Count As Integer, ByVal DeviceNo As Short) As Short

	Private Declare Function Get_Data_packedI Lib "adwin32.dll" Alias "Get_Data_packedI" (ByRef arr As Integer, ByVal typ As Short, ByVal nr As Short, ByVal Start As Integer, ByVal Count As Integer, ByVal DeviceNo As Short) As Short
	Private Declare Function Get_Data_packedF Lib "adwin32.dll" Alias "Get_Data_packedF" (ByRef arr As Single, ByVal typ As Short, ByVal nr As Short, ByVal Start As Integer, ByVal Count As Integer, ByVal DeviceNo As Short) As Short
	Private Declare Function Get_Data_packedD Lib "adwin32.dll" Alias "Get_Data_packedD" (ByRef arr As Double, ByVal typ As Short, ByVal nr As Short, ByVal Start As Integer, ByVal Count As Integer, ByVal DeviceNo As Short) As Short
	Private Declare Function Get_Data_packedS Lib "adwin32.dll" Alias "Get_Data_packedS" (ByRef arr As Short, ByVal typ As Short, ByVal nr As Short, ByVal Start As Integer, ByVal Count As Integer, ByVal DeviceNo As Short) As Short

	''' <summary>
	''' GetData_String passes a space-filled string of MaxCount + 1 characters as the buffer, and
	''' its Count argument matches that length.
	''' </summary>
	Private Declare Function Get_Data_String Lib "adwin32.dll" (ByVal arr As String, ByVal Count As Integer, ByVal nr As Integer, ByVal DeviceNo As Short) As Short
	Private Declare Function Set_Data_String Lib "adwin32.dll" (ByVal arr As String, ByVal nr As Integer, ByVal DeviceNo As Short) As Short


	''' <summary>
	''' Start and Count are Short, so Get_Par_Block and Get_FPar_Block convert with CShort, which
	''' throws OverflowException for values beyond the Short range.
	''' </summary>
	Private Declare Function Get_ADBPar_All Lib "adwin32.dll" (ByVal Start As Short, ByVal Count As Short, ByRef arr As Integer, ByVal DeviceNo As Short) As Short
	Private Declare Function Get_ADBFPar_All_Double Lib "adwin32.dll" (ByVal Start As Short, ByVal Count As Short, ByRef arr As Double, ByVal DeviceNo As Short) As Short
	Private Declare Function Get_ADBFPar_All Lib "adwin32.dll" (ByVal Start As Short, ByVal Count As Short, ByRef arr As Single, ByVal DeviceNo As Short) As Short

	''' <summary>
	''' Errorhandling polls this code after every wrapped call; a nonzero value marks the preceding
	''' call as failed.
	''' </summary>
	Private Declare Function ADGetErrorCode Lib "adwin32.dll" () As Integer
	Private Declare Function ADGetErrorText Lib "adwin32.dll" (ByVal ErrorCode As Integer, ByVal text As System.Text.StringBuilder, ByVal length As Integer) As Integer
	Private Declare Function Get_ADBPar Lib "adwin32.dll" (ByVal np As Short, ByVal DeviceNo As Short) As Integer
	Private Declare Function ADSetLanguage Lib "adwin32.dll" (ByVal Language As Integer) As Integer
	Private Declare Function ADboot Lib "adwin32.dll" (ByVal filename As String, ByVal DeviceNo As Short, ByVal iboardsize As Integer, ByVal msg As Short) As Integer
	Private Declare Function ADBload96 Lib "adwin32.dll" Alias "ADBload" (ByVal filename As String, ByVal DeviceNo As Short, ByVal msg As Short) As Short

	Private Declare Function ADTest_Version Lib "adwin32.dll" (ByVal DeviceNo As Short, ByVal msg As Short) As Short
	Private Declare Function ADProzessorTyp Lib "adwin32.dll" (ByVal DeviceNo As Short) As Short
	Private Declare Function AD_Auslastung Lib "adwin32.dll" (ByVal DeviceNo As Short) As Short
	Private Declare Function AD_Workload Lib "adwin32.dll" (ByVal Priority As Short, ByVal DeviceNo As Short) As Short
	Private Declare Function AD_Memory Lib "adwin32.dll" (ByVal DeviceNo As Short) As Integer
	Private Declare Function AD_Memory_all Lib "adwin32.dll" (ByVal typ As Short, ByVal DeviceNo As Short) As Integer
	Private Declare Function Get_ADC Lib "adwin32.dll" (ByVal NADC As Short, ByVal DeviceNo As Short) As Integer
	Private Declare Function Set_DAC96 Lib "adwin32.dll" Alias "Set_DAC" (ByVal ndac As Short, ByVal value As Integer, ByVal DeviceNo As Short) As Short

	Private Declare Function Set_Digout_ Lib "adwin32.dll" Alias "Set_Digout" (ByVal value As Integer, ByVal DeviceNo As Short) As Short
	Private Declare Function Set_DigoutX Lib "adwin32.dll" (ByVal iw As Integer, ByVal DeviceNo As Short) As Short
	Private Declare Function Get_Digout_ Lib "adwin32.dll" Alias "Get_Digout" (ByVal DeviceNo As Short) As Integer
	Private Declare Function Get_DigoutX Lib "adwin32.dll" (ByVal DeviceNo As Short) As Integer
	Private Declare Function Get_Digin_ Lib "adwin32.dll" Alias "Get_Digin" (ByVal DeviceNo As Short) As Integer
	Private Declare Function Get_DiginX Lib "adwin32.dll" (ByVal DeviceNo As Short) As Integer


	Private Declare Function ADB_Start Lib "adwin32.dll" (ByVal np As Short, ByVal DeviceNo As Short) As Short
	Private Declare Function ADB_Stop Lib "adwin32.dll" (ByVal np As Short, ByVal DeviceNo As Short) As Short
	Private Declare Function Clear_process_ Lib "adwin32.dll" Alias "Clear_Process" (ByVal np As Short, ByVal DeviceNo As Short) As Short
	Private Declare Function Set_ADBPar Lib "adwin32.dll" (ByVal np As Short, ByVal value As Integer, ByVal DeviceNo As Short) As Short
	Private Declare Function Set_ADBFPar Lib "adwin32.dll" (ByVal np As Short, ByVal value As Single, ByVal DeviceNo As Short) As Short
	Private Declare Function Set_ADBFPar_Double Lib "adwin32.dll" (ByVal np As Short, ByVal value As Double, ByVal DeviceNo As Short) As Short
	Private Declare Function Get_ADBFPar Lib "adwin32.dll" (ByVal np As Short, ByVal DeviceNo As Short) As Single
	Private Declare Function Get_Data_String_Length Lib "adwin32.dll" (ByVal nr As Short, ByVal DeviceNo As Short) As Integer
	Private Declare Function Get_Data_Length Lib "adwin32.dll" (ByVal nr As Short, ByVal DeviceNo As Short) As Integer
	Private Declare Function get_fifo_count96 Lib "adwin32.dll" Alias "Get_Fifo_Count" (ByVal np As Short, ByVal DeviceNo As Short) As Integer
	Private Declare Function get_fifo_empty96 Lib "adwin32.dll" Alias "Get_Fifo_Empty" (ByVal np As Short, ByVal DeviceNo As Short) As Integer
	Private Declare Function clear_fifo96 Lib "adwin32.dll" Alias "Clear_Fifo" (ByVal np As Short, ByVal DeviceNo As Short) As Short
	Private Declare Function SaveFast Lib "adwin32.dll" (ByRef DateiName As String, ByVal datanr As Short, ByVal startind As Integer, ByVal Count As Integer, ByVal Mode As Short, ByVal DeviceNo As Short) As Short
	Private Declare Function AD_Net_Connect Lib "adwin32.dll" (ByRef prot As String, ByRef addr As String, ByRef EPoint As String, ByRef Password As String, ByVal msg As Short) As Short
	Private Declare Function AD_Net_Disconnect Lib "adwin32.dll" () As Short
	Private Declare Function Get_Btl_Directory Lib "adwin32.dll" (ByRef path As String, ByRef laenge As Integer) As Short
	Private Declare Function AD_Get_Device_Port Lib "adwin32.dll" (ByRef value As Integer, ByRef text As String, ByRef laenge As Integer, ByVal adr As Integer) As Integer
	Private Declare Function Get_Known_Deviceno Lib "adwin32.dll" (ByRef adressen As Short, ByRef Anzahl As Integer) As UInt16
	Private Declare Function Get_Memory_dsp Lib "adwin32.dll" (ByVal Address As Integer, ByVal Count As Integer, ByRef arr As Integer, ByVal DeviceNo As Short) As Short
	Private Declare Function Clear_Data_ Lib "adwin32.dll" Alias "Clear_Data" (ByVal data_nr As Short, ByVal DeviceNo As Short) As Short

	Private Declare Function ADKartenTyp Lib "adwin32.dll" (ByVal Linkaddresse As Short) As Integer

	''' <summary>
	''' error_code is ByRef: the Create_ methods return whatever the driver writes there, not the
	''' Short function result.
	''' </summary>
	Private Declare Function CreateData Lib "adwin32.dll" Alias "int_e_CreateData" (ByVal datanr As Short, ByVal typ As Short, ByVal groesse As Integer, ByVal ort As Short, ByVal art As Short, ByVal nadr As Short, ByRef error_code As Integer) As Short

	''' <summary>
	''' BLT_Version passes the literal 0 for KartenTyp, so the card type that the driver writes back
	''' is not kept.
	''' </summary>
	Private Declare Function Adwin_Test_Transputer Lib "adwin32.dll" (ByRef Prozessor As Integer, ByRef KartenTyp As Integer, ByRef Version As Integer, ByVal DeviceNo As Short) As Integer


#End Region
#End Region

#Region "Eigenschaften"
	''' <summary>
	''' Stores the Boolean as 1 or 0 in message; the getter reports True only for exactly 1.
	''' </summary>
	Public Property ShowMessages() As Boolean
		Get
			Return message = 1
		End Get
		Set(ByVal value As Boolean)
			message = CShort(If(value, 1, 0))
		End Set
	End Property

	''' <summary>
	''' Raised by Errorhandling before any exception is thrown, so handlers see every failure even
	''' when RaiseException is True.
	''' </summary>
	Public Event [Error](ByVal Sender As Object, ByVal [Function] As String, ByVal Errorcode As Integer, ByVal ErrorText As String)
	''' <summary>
	''' The last nonzero driver error code. Errorhandling sets it, and only reading LastError clears
	''' it.
	''' </summary>
	Dim lngLastError As Long = 0
	Dim strLastErrorText As String = ""
	''' <summary>
	''' Read-and-clear: returns the stored code and resets it to 0, so a second read without a new
	''' failure gives 0. LastErrorText keeps its text.
	''' </summary>
	Public ReadOnly Property LastError() As Integer
		Get
			LastError = lngLastError
			lngLastError = 0
		End Get
	End Property
	Public ReadOnly Property LastErrorText() As String
		Get
			LastErrorText = strLastErrorText
		End Get
	End Property
	''' <summary>
	''' True by default, so any failed wrapped call ends in ADwinException unless a caller turns
	''' this off.
	''' </summary>
	Dim blnRaiseException As Boolean = True
	Public Property RaiseException() As Boolean
		Get
			RaiseException = blnRaiseException
		End Get
		Set(ByVal value As Boolean)
			blnRaiseException = value
		End Set
	End Property


	''' <summary>
	''' Does nothing when the driver reports code 0, so the stored code and text from an earlier
	''' failure remain. Otherwise it prefers the driver's own text and falls back to a fixed table
	''' only when the driver returns no characters. For example, code 2001 with no driver text gives
	''' "tcp/ip timeout read", and the exception message becomes that text, a CRLF, "in Function
	''' &gt;label&lt;", another CRLF, and "ADwin-error No: 2001".
	''' </summary>
	Private Sub Errorhandling(ByVal FunctionName As String)
		Dim lngErrornumber As Long
		Dim strText As New System.Text.StringBuilder(200)
		Dim n As Integer

		lngErrornumber = ADGetErrorCode()
		If lngErrornumber <> 0 Then
			lngLastError = lngErrornumber
			' The driver fills at most 200 characters of the buffer and returns how many it wrote.
			n = ADGetErrorText(CInt(lngErrornumber), strText, 200)
			If n > 0 Then
				' Math.Min keeps ToString within the builder's actual length if the reported count
				' exceeds it.
				strLastErrorText = strText.ToString(0, Math.Min(n, strText.Length))
			Else
				' Any code not listed, e.g. 5, yields "unknown".
				Select Case lngErrornumber
					Case 1
						strLastErrorText = "timeout to link"
					Case 2
						strLastErrorText = "timeout from link"
					Case 3
						strLastErrorText = "timeout fast to link"
					Case 4
						strLastErrorText = "timeout fast from link"
					Case 10
						strLastErrorText = "this link is not allowed"
					Case 11
						strLastErrorText = "this link is unknown"
					Case 100
						strLastErrorText = "data is too small"
					Case 101
						strLastErrorText = "fifo is too small"
					Case 102
						strLastErrorText = "to less data in fifo"
					Case 1000
						strLastErrorText = "net error"
					Case 1001
						strLastErrorText = "net binding compose"
					Case 1002
						strLastErrorText = "net stringbinding"
					Case 1003
						strLastErrorText = "net password"
					Case 2000
						strLastErrorText = "tcp/ip error"
					Case 2001
						strLastErrorText = "tcp/ip timeout read"
					Case 2002
						strLastErrorText = "tcp/ip password"
					Case 3000
						strLastErrorText = "unknown usb device"
					Case Else
						strLastErrorText = "unknown"
				End Select
			End If
			' The event fires first and the exception follows, so with RaiseException False a
			' failure is reported only through this event and LastError.
			RaiseEvent [Error](Me, FunctionName, CInt(lngLastError), strLastErrorText)
			If blnRaiseException Then Throw New ADwinException(strLastErrorText & Chr(13) & Chr(10) & "in Function >" & FunctionName & "<" & Chr(13) & Chr(10) & "ADwin-error No: " & lngLastError.ToString)

		End If
	End Sub


#End Region

#Region "DIM"
	''' <summary>
	''' Carries only the composed message; the numeric code is read from LastError.
	''' </summary>
	Public Class ADwinException
		Inherits Exception
		Public Sub New(ByVal Message As String)
			MyBase.New(Message)
		End Sub
	End Class
#End Region

	''' <summary>
	''' Returns True only when the driver returns exactly 1. Because Errorhandling runs after the
	''' assignment, a driver error still throws instead of returning. Process_Status relies on the
	''' Prozessor and Version values written back here.
	''' </summary>
	Public Function BLT_Version(ByRef Prozessor As Integer, ByRef Version As Integer) As Boolean
		Dim n As Integer
		n = Adwin_Test_Transputer(Prozessor, 0, Version, DeviceNo)
		BLT_Version = (n = 1)
		Errorhandling("BTL Version")
	End Function

	''' <summary>
	''' Stop_Process and Start_Process ignore the driver's return value; failure is detected only
	''' through Errorhandling.
	''' </summary>
	Public Sub Stop_Process(ByVal ProcessNo As Short)
		ADB_Stop(ProcessNo, DeviceNo)
		Errorhandling("Stop_Process")
	End Sub
	Public Sub Start_Process(ByVal ProcessNo As Short)
		ADB_Start(ProcessNo, DeviceNo)
		Errorhandling("Start_Process")
	End Sub
	''' <summary>
	''' Returns the driver's result of ADBload directly; the message flag decides whether the driver
	''' may show its own dialogs.
	''' </summary>
	Public Function Load_Process(ByVal filename As String) As Short
		Load_Process = ADBload96(filename, DeviceNo, message)
		Errorhandling("Load_Process")
	End Function

	''' <summary>
	''' Reading LastError here resets the stored code to 0 before booting, so a stale code cannot be
	''' mistaken for a boot failure. memsize goes to the driver as iboardsize.
	''' </summary>
	Public Function Boot(ByVal filename As String, ByVal memsize As Integer) As Integer
		Dim l As Integer = Me.LastError
		Boot = ADboot(filename, DeviceNo, memsize, message)
		Errorhandling("Boot " & filename)
	End Function
	''' <summary>
	''' Always reads parameters 1 through 80 into arr(1) to arr(80), so arr needs an upper bound of
	''' at least 80; arr(0) is never written. The two FPar variants below follow the same layout.
	''' </summary>
	Public Function Get_Par_All(ByVal arr() As Integer) As Short
		Get_Par_All = Get_ADBPar_All(1, 80, arr(1), DeviceNo)
		Errorhandling("Get_Par_All")
	End Function
	Public Function Get_FPar_All(ByVal arr() As Single) As Short
		Get_FPar_All = Get_ADBFPar_All(1, 80, arr(1), DeviceNo)
		Errorhandling("Get_FPar_All")
	End Function
	Public Function Get_FPar_All_Double(ByVal arr() As Double) As Short
		Get_FPar_All_Double = Get_ADBFPar_All_Double(1, 80, arr(1), DeviceNo)
		Errorhandling("Get_Fpar_All_Double")
	End Function
	''' <summary>
	''' The first requested parameter always lands in arr(1), whatever StartIndex is. For example,
	''' StartIndex 10 with Count 5 fills arr(1) to arr(5) with parameters 10 to 14.
	''' </summary>
	Public Function Get_Par_Block(ByVal arr() As Integer, ByVal StartIndex As Integer, ByVal Count As Integer) As Short
		Get_Par_Block = Get_ADBPar_All(CShort(StartIndex), CShort(Count), arr(1), DeviceNo)
		Errorhandling("Get_Par_Block")
	End Function
	Public Function Get_FPar_Block(ByVal arr() As Single, ByVal StartIndex As Integer, ByVal Count As Integer) As Short
		Get_FPar_Block = Get_ADBFPar_All(CShort(StartIndex), CShort(Count), arr(1), DeviceNo)
		Errorhandling("Get_Fpar_Block")
	End Function
	''' <summary>
	''' Reads the values as Single into temp (indices 0 to 80) and then widens each to Double. The
	''' copy runs over arr(1) to arr(Count), so a Count of 3 fills arr(1) to arr(3).
	''' </summary>
	Public Function Get_Fpar_Block_Double(ByVal arr() As Double, ByVal StartIndex As Integer, ByVal Count As Integer) As Short
		Dim temp(80) As Single
		Get_Fpar_Block_Double = Get_ADBFPar_All(CShort(StartIndex), CShort(Count), temp(1), DeviceNo)
		For i As Integer = 1 To Count
			arr(i) = temp(i)
		Next
		Errorhandling("Get_Fpar_Block_Double")
	End Function
	''' <summary>
	''' Passes a 255-character buffer and its length by reference. The driver writes the path and
	''' updates n, and the result keeps the first n - 1 characters; a reported n of 20 yields 19
	''' characters.
	''' </summary>
	Public Function Get_BTL_PATH() As String
		Dim n As Integer = 255
		Dim btl As String = New String(" "c, n)
		Dim n0 As Short
		n0 = Get_Btl_Directory(btl, n)
		btl = btl.Substring(0, n - 1)
		Get_BTL_PATH = btl
		Errorhandling("Get_BTL_PATH")
	End Function

	''' <summary>The error code of the last failed call (0: none); like LastError it clears it.</summary>
	Public Function Get_Last_Error() As Integer
		Get_Last_Error = LastError
	End Function

	''' <summary>
	''' Queries the driver for the text of any given code without going through Errorhandling, so it
	''' neither raises events nor touches LastError or LastErrorText. It keeps the first n1 - 1
	''' characters the driver reports.
	''' </summary>
	Public Function Get_Last_Error_Text(ByVal Last_Error As Integer) As String
		Dim n As Integer = 255
		Dim n1 As Integer
		Dim text As New System.Text.StringBuilder(n)
		n1 = ADGetErrorText(Last_Error, text, n)
		Get_Last_Error_Text = text.ToString().Substring(0, n1 - 1)
	End Function

	''' <summary>
	''' Reads one ADC channel value; the channel number goes to the driver unchanged.
	''' </summary>
	Public Function ADC(ByVal channel As Short) As Integer
		ADC = Get_ADC(channel, DeviceNo)
		Errorhandling("ADC")
	End Function

	Public Function Data_Length(ByVal DataNo As Short) As Integer
		Data_Length = Get_Data_Length(DataNo, DeviceNo)
		Errorhandling("Data_Length")
	End Function

	Public Function String_Length(ByVal DataNo As Short) As Integer
		String_Length = Get_Data_String_Length(DataNo, DeviceNo)
		Errorhandling("String_Length")
	End Function

	''' <summary>
	''' Reads parameter -(70 - ProcessNo), e.g. -67 for process 3. If it holds 1, Set_Par writes 0
	''' back, so a second call returns 0 until the device sets it again. The value returned is the
	''' one read before clearing.
	''' </summary>
	Public Function Activate_PC(ByVal ProcessNo As Short) As Integer
		Dim i1 As Short
		Dim n1 As Integer
		i1 = -(70 - ProcessNo)
		n1 = Get_ADBPar(i1, DeviceNo)
		Activate_PC = n1
		Errorhandling("Activate_PC")
		If n1 = 1 Then
			Set_Par(i1, 0)
		End If
		Errorhandling("Activate_PC")
	End Function
	''' <summary>
	''' Auslast asks the driver for the overall load, while Workload passes a priority and narrows
	''' it to Short with CShort.
	''' </summary>
	Public Function Auslast() As Short
		Auslast = AD_Auslastung(DeviceNo)
		Errorhandling("Auslast")
	End Function

	Public Function Workload(ByVal Priority As Integer) As Short
		Workload = AD_Workload(CShort(Priority), DeviceNo)
		Errorhandling("Workload")
	End Function

	''' <summary>
	''' Same driver call as Fifo_Clear below; only the label reported to Errorhandling differs.
	''' </summary>
	Public Sub Clear_fifo(ByVal FNo As Short)
		Dim n As Short
		n = clear_fifo96(FNo, DeviceNo)
		Errorhandling("Clear_fifo")
	End Sub

	Public Sub Fifo_Clear(ByVal FifoNo As Short)
		clear_fifo96(FifoNo, DeviceNo)
		Errorhandling("Fifo_Clear")
	End Sub

	''' <summary>
	''' Dig_In and Get_Digin make the same driver call and differ only in their error label, as do
	''' Dig_Out and Get_Digout.
	''' </summary>
	Public Function Dig_In() As Integer
		Dig_In = Get_Digin_(DeviceNo)
		Errorhandling("Dig_In")
	End Function

	Public Function Get_Digin() As Integer
		Get_Digin = Get_Digin_(DeviceNo)
		Errorhandling("Get_Digin")
	End Function

	Public Function Dig_Out() As Integer
		Dig_Out = Get_Digout_(DeviceNo)
		Errorhandling("Dig_Out")
	End Function

	Public Function Get_Digout() As Integer
		Get_Digout = Get_Digout_(DeviceNo)
		Errorhandling("Get_Digout")
	End Function

	''' <summary>
	''' Scales the driver's figure per memory type: PM by 6 and DM, DX and EM by 4, while the other
	''' types stay unscaled. For example, a PM reading of 1000 returns 6000. A value outside the
	''' enum matches no case and returns 0.
	''' </summary>
	Public Function Free_Mem(ByVal Mem_Spec As Mem) As Integer
		Select Case Mem_Spec
			Case Mem.Mem_Transputer : Free_Mem = AD_Memory(DeviceNo)
			Case Mem.Mem_PM : Free_Mem = AD_Memory_all(1, DeviceNo) * 6
			Case Mem.Mem_DM : Free_Mem = AD_Memory_all(3, DeviceNo) * 4
			Case Mem.Mem_DX : Free_Mem = AD_Memory_all(4, DeviceNo) * 4
			Case Mem.Mem_EM : Free_Mem = AD_Memory_all(2, DeviceNo) * 4
			Case Mem.Mem_T12Cache : Free_Mem = AD_Memory_all(5, DeviceNo)
			Case Mem.Mem_T12unCache : Free_Mem = AD_Memory_all(6, DeviceNo)
		End Select
		Errorhandling("Free_Mem")
	End Function

	''' <summary>
	''' Type code 2 marks Integer elements. The Count values are written from
	''' destination_data(destination_data_index) onward (index 1 by default), so that element and
	''' the Count - 1 after it must exist.
	''' </summary>
	Public Sub GetData_Integer(ByVal DataNo As Short, ByVal StartIndex As Integer, ByVal Count As Integer, ByVal destination_data() As Integer, Optional ByVal destination_data_index As Integer = 1)
		Get_Data96I(destination_data(destination_data_index), 2, DataNo, StartIndex, Count, DeviceNo)
		Errorhandling("GetData_Integer")
	End Sub

	Public Sub GetData_Float(ByVal DataNo As Short, ByVal StartIndex As Integer, ByVal Count As Integer, ByVal destination_data() As Single, Optional ByVal destination_data_index As Integer = 1)
		Get_Data96F(destination_data(destination_data_index), 5, DataNo, StartIndex, Count, DeviceNo)
		Errorhandling("GetData_Float")
	End Sub

	''' <summary>
	''' Does not call Errorhandling: a negative driver result sets data to "" and is returned as is.
	''' Otherwise the buffer is cut to the first n characters, so n = 4 keeps four characters of the
	''' MaxCount + 1 spaces' buffer.
	''' </summary>
	Public Function GetData_String(ByVal DataNo As Short, ByVal MaxCount As Integer, ByRef data As String) As Integer
		Dim n As Integer
		data = New String(" "c, MaxCount + 1)
		n = Get_Data_String(data, MaxCount + 1, CInt(DataNo), DeviceNo)
		If n >= 0 Then
			data = Left(data, n)
		Else
			data = ""
		End If
		Return n
	End Function
	Public Sub SetData_String(ByVal DataNo As Short, ByVal data As String)
		Set_Data_String(data, DataNo, DeviceNo)
		Errorhandling("SetData_String")
	End Sub

	''' <summary>
	''' Type code 6 marks Double elements; the indexing rules match GetData_Integer.
	''' </summary>
	Public Sub GetData_Double(ByVal DataNo As Short, ByVal StartIndex As Integer, ByVal Count As Integer, ByVal destination_data() As Double, Optional ByVal destination_data_index As Integer = 1)
		Get_Data96D(destination_data(destination_data_index), 6, DataNo, StartIndex, Count, DeviceNo)
		Errorhandling("GetData_Double")
	End Sub
	''' <summary>
	''' Takes the next Count FIFO values into the array from destination_data_index onward. The
	''' three typed variants differ only in element type and type code (2, 5, 6).
	''' </summary>
	Public Sub GetFifo_integer(ByVal FifoNo As Short, ByVal Count As Integer, ByVal destination_data() As Integer, Optional ByVal destination_data_index As Integer = 1)
		Get_Fifo96I(destination_data(destination_data_index), 2, FifoNo, Count, DeviceNo)
		Errorhandling("GetFifo_integer")
	End Sub
	Public Sub GetFifo_Float(ByVal FifoNo As Short, ByVal Count As Integer, ByVal destination_data() As Single, Optional ByVal destination_data_index As Integer = 1)
		Get_Fifo96F(destination_data(destination_data_index), 5, FifoNo, Count, DeviceNo)
		Errorhandling("GetFifo_Float")
	End Sub
	Public Sub GetFifo_Double(ByVal FifoNo As Short, ByVal Count As Integer, ByVal destination_data() As Double, Optional ByVal destination_data_index As Integer = 1)
		Get_Fifo96D(destination_data(destination_data_index), 6, FifoNo, Count, DeviceNo)
		Errorhandling("GetFifo_Double")
	End Sub

	''' <summary>
	''' Short elements use type code 1.
	''' </summary>
	Public Sub Get_Fifo(ByVal FifoNo As Short, ByVal Count As Integer, ByVal destination_data() As Short, Optional ByVal destination_data_index As Integer = 1)
		Get_Fifo96S(destination_data(destination_data_index), 1, FifoNo, Count, DeviceNo)
		Errorhandling("Get_Fifo")
	End Sub

	''' <summary>
	''' Returns the driver's Get_Fifo_Count value for the FIFO.
	''' </summary>
	Public Function Fifo_Full(ByVal FifoNo As Short) As Integer
		Fifo_Full = get_fifo_count96(FifoNo, DeviceNo)
		Errorhandling("Fifo_Full")
	End Function
	Public Function Fifo_Empty(ByVal FifoNo As Short) As Integer
		Fifo_Empty = get_fifo_empty96(FifoNo, DeviceNo)
		Errorhandling("Fifo_Empty")
	End Function

	''' <summary>
	''' Get_Fpar returns a Single and Get_Par an Integer for the same kind of index; Process_Status,
	''' Activate_PC's caller logic and getT12System build on Get_Par.
	''' </summary>
	Public Function Get_Fpar(ByVal Index As Short) As Single
		Get_Fpar = Get_ADBFPar(Index, DeviceNo)
		Errorhandling("Get_Fpar")
	End Function
	Public Function Get_Par(ByVal Index As Short) As Integer
		Get_Par = Get_ADBPar(Index, DeviceNo)
		Errorhandling("Get_Par")
	End Function

	''' <summary>
	''' Mode is handed to SaveFast unchanged; the return value is the driver's result.
	''' </summary>
	Public Function Data2File(ByVal filename As String, ByVal DataNo As Short, ByVal StartIndex As Integer, ByVal Count As Integer, ByVal Mode As Short) As Short
		Data2File = SaveFast(filename, DataNo, StartIndex, Count, Mode, DeviceNo)
		Errorhandling("Data2File")
	End Function
	''' <summary>
	''' The four strings are passed ByRef to the driver, and the message flag decides whether it may
	''' show dialogs.
	''' </summary>
	Public Function Net_Connect(ByVal Protocol As String, ByVal Address As String, ByVal Endpoint As String, ByVal Password As String) As Short
		Net_Connect = AD_Net_Connect(Protocol, Address, Endpoint, Password, message)
		Errorhandling("Net_Connect")
	End Function
	Public Function Net_Disconnect() As Short
		Net_Disconnect = AD_Net_Disconnect()
		Errorhandling("Net_Disconnect")
	End Function
	''' <summary>
	''' Set_Dac and DAC make the same driver call; only the error label differs.
	''' </summary>
	Public Sub Set_Dac(ByVal ndac As Short, ByVal iw As Integer)
		Dim n As Short
		n = Set_DAC96(ndac, iw, DeviceNo)
		Errorhandling("Set_Dac")
	End Sub

	Public Sub DAC(ByVal channel As Short, ByVal value As Integer)
		Set_DAC96(channel, value, DeviceNo)
		Errorhandling("DAC")
	End Sub

	''' <summary>
	''' The Set variants read Count values from source_data(source_data_index) onward and use the
	''' same type codes as the Get variants (5 Single, 6 Double, 2 Integer).
	''' </summary>
	Public Sub SetData_Float(ByVal DataNo As Short, ByVal StartIndex As Integer, ByVal Count As Integer, ByVal source_data() As Single, Optional ByVal source_data_index As Integer = 1)
		Set_Data96F(source_data(source_data_index), 5, DataNo, StartIndex, Count, DeviceNo)
		Errorhandling("SetData_Float")
	End Sub
	Public Sub SetData_Double(ByVal DataNo As Short, ByVal StartIndex As Integer, ByVal Count As Integer, ByVal source_data() As Double, Optional ByVal source_data_index As Integer = 1)
		Set_Data96D(source_data(source_data_index), 6, DataNo, StartIndex, Count, DeviceNo)
		Errorhandling("SetData_Double")
	End Sub
	Public Sub SetData_Integer(ByVal DataNo As Short, ByVal StartIndex As Integer, ByVal Count As Integer, ByVal source_data() As Integer, Optional ByVal source_data_index As Integer = 1)
		Set_Data96I(source_data(source_data_index), 2, DataNo, StartIndex, Count, DeviceNo)
		Errorhandling("SetData_Integer")
	End Sub

	''' <summary>
	''' Set_dig_out and Set_Digout make the same driver call; only the error label differs.
	''' </summary>
	Public Sub Set_dig_out(ByVal iw As Integer)
		Dim n As Short
		n = Set_Digout_(iw, DeviceNo)
		Errorhandling("Set_dig_out")
	End Sub
	Public Sub Set_Digout(ByVal value As Integer)
		Set_Digout_(value, DeviceNo)
		Errorhandling("Set_Digout")
	End Sub
	''' <summary>
	''' Sends Count values starting at source_data(source_data_index) into the FIFO; the variants
	''' differ only in element type and type code.
	''' </summary>
	Public Sub SetFifo_Integer(ByVal FifoNo As Short, ByVal Count As Integer, ByVal source_data() As Integer, Optional ByVal source_data_index As Integer = 1)
		Set_Fifo96I(source_data(source_data_index), 2, FifoNo, Count, DeviceNo)
		Errorhandling("SetFifo_Integer")
	End Sub
	Public Sub SetFifo_Float(ByVal FifoNo As Short, ByVal Count As Integer, ByVal source_data() As Single, Optional ByVal source_data_index As Integer = 1)
		Set_Fifo96F(source_data(source_data_index), 5, FifoNo, Count, DeviceNo)
		Errorhandling("SetFifo_Float")
	End Sub
	Public Sub SetFifo_Double(ByVal FifoNo As Short, ByVal Count As Integer, ByVal source_data() As Double, Optional ByVal source_data_index As Integer = 1)
		Set_Fifo96D(source_data(source_data_index), 6, FifoNo, Count, DeviceNo)
		Errorhandling("SetFifo_Double")
	End Sub
	''' <summary>
	''' Set_FPar sends a Single and Set_FPar_Double a Double to the same parameter index space.
	''' </summary>
	Public Sub Set_FPar(ByVal Index As Short, ByVal value As Single)
		Set_ADBFPar(Index, value, DeviceNo)
		Errorhandling("Set_FPar")
	End Sub
	Public Sub Set_FPar_Double(ByVal Index As Short, ByVal value As Double)
		Set_ADBFPar_Double(Index, value, DeviceNo)
		Errorhandling("Set_FPar_Double")
	End Sub
	''' <summary>
	''' Also used internally by Activate_PC and Set_Globaldelay with computed indices.
	''' </summary>
	Public Sub Set_Par(ByVal Index As Short, ByVal value As Integer)
		Set_ADBPar(Index, value, DeviceNo)
		Errorhandling("Set_Par")
	End Sub
	Public Function Test_Version() As Short
		Test_Version = ADTest_Version(DeviceNo, message)
		Errorhandling("Test_Version")
	End Function
	''' <summary>
	''' Narrows ProcessNo with CShort, so values beyond the Short range throw OverflowException
	''' before the driver is called.
	''' </summary>
	Public Function Clear_Process(ByVal ProcessNo As Integer) As Integer
		Clear_Process = Clear_process_(CShort(ProcessNo), DeviceNo)
		Errorhandling("Clear_Process")
	End Function
	''' <summary>
	''' Process numbers up to 10 read parameter -100 + ProcessNo, e.g. -97 for process 3. Above 10,
	''' it first asks BLT_Version; when that reports processor 1011 with version up to 3000000,
	''' ProcessNo is raised by one. It then reads parameter 5000 - 110 + ProcessNo, so process 12
	''' reads 4902, or 4903 after the raise. An error inside BLT_Version throws before any status is
	''' read.
	''' </summary>
	Public Function Process_Status(ByVal ProcessNo As Short) As Integer
		Dim n As Integer
		Dim f, t As Integer
		If ProcessNo > 10 Then
			If BLT_Version(f, t) Then
				If (f = 1011) And (t <= 3000000) Then ProcessNo += 1S
			End If
			n = Get_Par(CShort(5000 - 110 + ProcessNo))
		Else
			n = Get_Par(CShort(-100 + ProcessNo))
		End If
		Process_Status = n
		Errorhandling("Process_Status")
	End Function
	''' <summary>
	''' Maps known raw codes to small numbers: &amp;H92 to 5, &amp;H3E8 (1000) to 9, &amp;H3F2 to
	''' 10, &amp;H3F3 to 11 and &amp;H3F4 to 12. Any other code is returned unchanged.
	''' </summary>
	Public Function Processor_Type() As Short
		Dim n As Short
		n = ADProzessorTyp(DeviceNo)
		Processor_Type = n
		If n = &H92 Then Processor_Type = 5
		If n = &H3E8 Then Processor_Type = 9
		If n = &H3F2 Then Processor_Type = 10
		If n = &H3F3 Then Processor_Type = 11
		If n = &H3F4 Then Processor_Type = 12
		Errorhandling("Processor_Type")
	End Function
	''' <summary>
	''' Writes parameter -90 + ProcessNo, e.g. -88 for process 2. Set_Par has already checked for
	''' errors, so the second Errorhandling call only repeats that check.
	''' </summary>
	Public Sub Set_Globaldelay(ByVal ProcessNo As Short, ByVal globaldelay As Integer)
		Set_Par(CShort(-90 + ProcessNo), globaldelay)
		Errorhandling("Set_Globaldelay")
	End Sub
	''' <summary>
	''' Both branches read the same index -90 + ProcessNo, so the result does not depend on the &gt;
	''' 10 test.
	''' </summary>
	Public Function Get_Globaldelay(ByVal ProcessNo As Short) As Integer
		If ProcessNo > 10 Then
			Get_Globaldelay = Get_Par(CShort(-90 + ProcessNo))
		Else
			Get_Globaldelay = Get_Par(CShort(-90 + ProcessNo))
		End If
		Errorhandling("Get_Globaldelay")
	End Function
	''' <summary>
	''' Passes the language number to the driver and narrows the Integer result with CShort.
	''' </summary>
	Public Function Set_Language(ByVal Language As Short) As Short
		Set_Language = CShort(ADSetLanguage(Language))
		Errorhandling("Set_Language")
	End Function
	''' <summary>
	''' The packed readers take the same arguments and type codes as the plain GetData methods but
	''' call the driver's packed exports.
	''' </summary>
	Public Sub GetData_Packed_Short(ByVal DataNo As Short, ByVal StartIndex As Integer, ByVal Count As Integer, ByVal destination_data() As Short, Optional ByVal destination_data_index As Integer = 1)
		Get_Data_packedS(destination_data(destination_data_index), 1, DataNo, StartIndex, Count, DeviceNo)
		Errorhandling("GetData_Packed_Short")
	End Sub
	Public Sub GetData_Packed_Integer(ByVal DataNo As Short, ByVal StartIndex As Integer, ByVal Count As Integer, ByVal destination_data() As Integer, Optional ByVal destination_data_index As Integer = 1)
		Get_Data_packedI(destination_data(destination_data_index), 2, DataNo, StartIndex, Count, DeviceNo)
		Errorhandling("GetData_Packed_Integer")
	End Sub
	Public Sub GetData_Packed_Float(ByVal DataNo As Short, ByVal StartIndex As Integer, ByVal Count As Integer, ByVal destination_data() As Single, Optional ByVal destination_data_index As Integer = 1)
		Get_Data_packedF(destination_data(destination_data_index), 5, DataNo, StartIndex, Count, DeviceNo)
		Errorhandling("GetData_Packed_Float")
	End Sub
	Public Sub GetData_Packed_Double(ByVal DataNo As Short, ByVal StartIndex As Integer, ByVal Count As Integer, ByVal destination_data() As Double, Optional ByVal destination_data_index As Integer = 1)
		Get_Data_packedD(destination_data(destination_data_index), 6, DataNo, StartIndex, Count, DeviceNo)
		Errorhandling("GetData_Packed_Double")
	End Sub

	''' <summary>
	''' Unlike the data and FIFO methods, this writes from arr(0), so arr must hold at least Count
	''' elements.
	''' </summary>
	Public Function Get_Mem_DSP(ByVal Address As Integer, ByVal Count As Integer, ByVal arr() As Integer) As Short
		Get_Mem_DSP = Get_Memory_dsp(Address, Count, arr(0), DeviceNo)
		Errorhandling("Get_Mem_DSP")
	End Function

	Public Function Clear_Data(ByVal Data_no As Short) As Short
		Clear_Data = Clear_Data_(Data_no, DeviceNo)
		Errorhandling("Clear_Data")
	End Function

	''' <summary>
	''' Reads one word at a fixed DSP address into n(0): a positive value gives Gold, while zero or
	''' negative gives Pro. Errors surface through Get_Mem_DSP.
	''' </summary>
	Public Function getT11System() As eT11_T12System
		Dim n(0) As Integer
		Get_Mem_DSP(&HC000240, 1, n)
		If n(0) > 0 Then Return eT11_T12System.Gold
		Return eT11_T12System.Pro
	End Function

	''' <summary>
	''' Gives Pro only when parameter 30100 reads exactly 1 and Gold for any other value; errors
	''' surface through Get_Par.
	''' </summary>
	Public Function getT12System() As eT11_T12System
		Dim n(0) As Integer
		If Me.Get_Par(30100) = 1 Then Return eT11_T12System.Pro
		Return eT11_T12System.Gold
	End Function

	''' <summary>
	''' Hands DeviceNo to the driver as the link address and returns True only for a negative card
	''' type.
	''' </summary>
	Public Function isADsimDeskBTL() As Boolean
		Dim n As Integer
		n = ADKartenTyp(DeviceNo)
		Errorhandling("isADsimDeskBTL")
		Return n < 0
	End Function

	''' <summary>
	''' Creates integer data (type 0) with ort 3 and art 3. errorcode starts at -1, so -1 is
	''' returned unless the driver writes a value. Create_IntDataT12 below differs only in passing
	''' ort 2.
	''' </summary>
	Public Function Create_IntDataExtern(ByVal dataNr As Short, ByVal laenge As Integer) As Integer
		Dim errorcode As Integer = -1
		CreateData(dataNr, 0, laenge, 3, 3, DeviceNo, errorcode)
		Errorhandling("CreateData")
		Return errorcode
	End Function
	Public Function Create_IntDataT12(ByVal dataNr As Short, ByVal laenge As Integer) As Integer
		Dim errorcode As Integer = -1
		CreateData(dataNr, 0, laenge, 2, 3, DeviceNo, errorcode)
		Errorhandling("CreateData")
		Return errorcode
	End Function

End Class
End Namespace
