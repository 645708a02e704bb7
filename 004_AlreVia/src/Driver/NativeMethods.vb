Imports System.ComponentModel
Imports System.Runtime.InteropServices
Imports System.Runtime.CompilerServices
Imports System.Security.Permissions

Namespace Driver

    ''' <summary>
    ''' Hidden from the property grid and IntelliSense. While the owning system is in design mode,
    ''' every instance method returns a default value without calling the driver and leaves
    ''' errorNumber unchanged. Shared members do not check design mode.
    ''' </summary>
    <EditorBrowsable(EditorBrowsableState.Never), Browsable(False)> _
    Friend NotInheritable Class NativeMethods


        '#################################################################################################################################
        ' Code for loading the DLL based on the process bitness.
        '#################################################################################################################################

#Region "Loading the DLL based on the process bitness."

        ''' <summary>
        ''' Codes handed to the driver as the dataType argument for data, FIFO and file transfers.
        ''' They are always derived from the managed element type through TypeCodeToADwinSystemType,
        ''' so the code matches the array being pinned.
        ''' </summary>
        Private Enum ADwinSystemType As Integer
            Int8 = 10     'Not a viable value from the ADwin system. This value is used only to mean Int8 not a 16bit value.
            Int16 = 1
            Int32 = 2
            [Single] = 5
            [Double] = 6
            Int64 = 7
        End Enum

        ''' <summary>
        ''' Only Byte, Int16, Int32, Int64, Single and Double are accepted. SByte, unsigned types,
        ''' Decimal and every other code throw NotSupportedException before any driver call is made.
        ''' </summary>
        Private Shared Function TypeCodeToADwinSystemType(ByVal typeCode As TypeCode) As ADwinSystemType

            Select Case typeCode
                Case System.TypeCode.Byte
                    Return ADwinSystemType.Int8
                Case System.TypeCode.Int16
                    Return ADwinSystemType.Int16
                Case System.TypeCode.Int32
                    Return ADwinSystemType.Int32
                Case System.TypeCode.Int64
                    Return ADwinSystemType.Int64
                Case System.TypeCode.Single
                    Return ADwinSystemType.Single
                Case System.TypeCode.Double
                    Return ADwinSystemType.Double
                Case Else
                    Throw New NotSupportedException("The TypeCode " & typeCode.ToString & " is not supported.")
            End Select

        End Function

        'Get the version of the DLLs that are being used.
        <DllImport("adwin32.dll", EntryPoint:="Get_Version", ExactSpelling:=True, CharSet:=CharSet.Ansi, SetLastError:=True)> _
        Private Shared Function GetVersion32() As Integer
        End Function
        ''' <summary>
        ''' The version calls have no handler field because InitIfNecessary calls them directly. The
        ''' version is needed before binding, to decide whether the sanitize entry point may be
        ''' bound.
        ''' </summary>
        <DllImport("adwin64.dll", EntryPoint:="Get_Version", ExactSpelling:=True, CharSet:=CharSet.Ansi, SetLastError:=True)> _
        Private Shared Function GetVersion64() As Integer
        End Function

        'Handlers for the procedures that are not processor specific.
        Private Delegate Function TestVersionHandler(ByVal deviceNumber As Short, ByVal msg As Short, ByRef errorNumber As Integer) As Short
        ''' <summary>
        ''' Set by InitIfNecessary to TestVersion32 or TestVersion64. Every handler field below
        ''' follows this pattern and stays Nothing until setup has run.
        ''' </summary>
        Private Shared TestVersionAnyCpu As TestVersionHandler
        ''' <summary>
        ''' The 32-bit import is used only when InitIfNecessary sees IntPtr.Size = 4. ExactSpelling
        ''' stops the runtime from also probing for an A- or W-suffixed variant, so the DLL must
        ''' export exactly this name.
        ''' </summary>
        <DllImport("adwin32.dll", EntryPoint:="e_ADTest_Version", ExactSpelling:=True, CharSet:=CharSet.Ansi, SetLastError:=True)> _
        Private Shared Function TestVersion32(ByVal deviceNumber As Short, ByVal msg As Short, ByRef errorNumber As Integer) As Short
        End Function
        ''' <summary>
        ''' The runtime loads a DllImport library only when one of its imports is first invoked. A
        ''' process therefore needs only the DLL that matches its width, since the other branch of
        ''' InitIfNecessary never runs.
        ''' </summary>
        <DllImport("adwin64.dll", EntryPoint:="e_ADTest_Version", ExactSpelling:=True, CharSet:=CharSet.Ansi, SetLastError:=True)> _
        Private Shared Function TestVersion64(ByVal deviceNumber As Short, ByVal msg As Short, ByRef errorNumber As Integer) As Short
        End Function

        ''' <summary>
        ''' The file name is marshalled as VBByRefStr, so the driver gets a writable ANSI buffer as
        ''' long as the string. Boot passes its own ByVal copy, so anything the driver writes back
        ''' never reaches the caller.
        ''' </summary>
        Private Delegate Function BootHandler(ByRef btlFileName As String, ByVal deviceNumber As Short, ByVal boardSize As Integer, ByVal adwin32DllMessage As Short, ByRef errorNumber As Integer) As Integer
        ''' <summary>
        ''' Boot invokes this field without a Nothing check. It relies on the constructor having run
        ''' InitIfNecessary before any instance method can be reached.
        ''' </summary>
        Private Shared BootAnyCpu As BootHandler
        ''' <summary>
        ''' Both imports name the same entry point. Only the one matching the process width is bound
        ''' into BootAnyCpu.
        ''' </summary>
        <DllImport("adwin32.dll", EntryPoint:="e_ADboot", ExactSpelling:=True, CharSet:=CharSet.Ansi, SetLastError:=True)> _
        Private Shared Function Boot32(<MarshalAs(UnmanagedType.VBByRefStr)> ByRef btlFileName As String, ByVal deviceNumber As Short, ByVal boardSize As Integer, ByVal adwin32DllMessage As Short, ByRef errorNumber As Integer) As Integer
        End Function
        ''' <summary>
        ''' The MarshalAs attribute sits on the import, not on BootHandler. Invoking the delegate
        ''' still marshals the string as VBByRefStr, because the delegate calls this method and the
        ''' method carries the attribute.
        ''' </summary>
        <DllImport("adwin64.dll", EntryPoint:="e_ADboot", ExactSpelling:=True, CharSet:=CharSet.Ansi, SetLastError:=True)> _
        Private Shared Function Boot64(<MarshalAs(UnmanagedType.VBByRefStr)> ByRef btlFileName As String, ByVal deviceNumber As Short, ByVal boardSize As Integer, ByVal adwin32DllMessage As Short, ByRef errorNumber As Integer) As Integer
        End Function

        ''' <summary>
        ''' The driver gets only the device number and the error slot. GetFreeMemory passes the
        ''' Integer result through unchanged.
        ''' </summary>
        Private Delegate Function GetFreeMemoryHandler(ByVal deviceNumber As Short, ByRef errorNumber As Integer) As Integer
        ''' <summary>
        ''' Bound in both branches of InitIfNecessary, and read only by GetFreeMemory.
        ''' </summary>
        Private Shared GetFreeMemoryAnyCpu As GetFreeMemoryHandler
        ''' <summary>
        ''' Same shape as the 64-bit import below. For AddressOf to bind either one to
        ''' GetFreeMemoryHandler, both must keep a signature compatible with that delegate.
        ''' </summary>
        <DllImport("adwin32.dll", EntryPoint:="e_AD_Memory", ExactSpelling:=True, CharSet:=CharSet.Ansi, SetLastError:=True)> _
        Private Shared Function GetFreeMemory32(ByVal deviceNumber As Short, ByRef errorNumber As Integer) As Integer
        End Function
        <DllImport("adwin64.dll", EntryPoint:="e_AD_Memory", ExactSpelling:=True, CharSet:=CharSet.Ansi, SetLastError:=True)> _
        Private Shared Function GetFreeMemory64(ByVal deviceNumber As Short, ByRef errorNumber As Integer) As Integer
        End Function

        ''' <summary>
        ''' memoryType is the first argument, ahead of the device number. GetFreeMemoryAll feeds it
        ''' from a MemoryTypes.Type value by implicit conversion to Short.
        ''' </summary>
        Private Delegate Function GetFreeMemoryAllHandler(ByVal memoryType As Short, ByVal deviceNumber As Short, ByRef errorNumber As Integer) As Integer
        ''' <summary>
        ''' Used only by GetFreeMemoryAll. It stays Nothing until setup has bound the import that
        ''' matches the process width.
        ''' </summary>
        Private Shared GetFreeMemoryAllAnyCpu As GetFreeMemoryAllHandler
        <DllImport("adwin32.dll", EntryPoint:="e_AD_Memory_all", ExactSpelling:=True, CharSet:=CharSet.Ansi, SetLastError:=True)> _
        Private Shared Function GetFreeMemoryAll32(ByVal memoryType As Short, ByVal deviceNumber As Short, ByRef errorNumber As Integer) As Integer
        End Function
        <DllImport("adwin64.dll", EntryPoint:="e_AD_Memory_all", ExactSpelling:=True, CharSet:=CharSet.Ansi, SetLastError:=True)> _
        Private Shared Function GetFreeMemoryAll64(ByVal memoryType As Short, ByVal deviceNumber As Short, ByRef errorNumber As Integer) As Integer
        End Function

        ''' <summary>
        ''' Both priority and the result are Short, so the wrapper narrows neither on the way in nor
        ''' on the way out.
        ''' </summary>
        Private Delegate Function GetWorkloadHandler(ByVal priority As Short, ByVal deviceNumber As Short, ByRef errorNumber As Integer) As Short
        ''' <summary>
        ''' Read by the GetWorkload wrapper, which is marked Overloads although only one signature
        ''' is declared here.
        ''' </summary>
        Private Shared GetWorkloadAnyCpu As GetWorkloadHandler
        <DllImport("adwin32.dll", EntryPoint:="e_AD_Workload", ExactSpelling:=True, CharSet:=CharSet.Ansi, SetLastError:=True)> _
        Private Shared Function GetWorkload32(ByVal priority As Short, ByVal deviceNumber As Short, ByRef errorNumber As Integer) As Short
        End Function
        <DllImport("adwin64.dll", EntryPoint:="e_AD_Workload", ExactSpelling:=True, CharSet:=CharSet.Ansi, SetLastError:=True)> _
        Private Shared Function GetWorkload64(ByVal priority As Short, ByVal deviceNumber As Short, ByRef errorNumber As Integer) As Short
        End Function

        ''' <summary>
        ''' The driver returns a Boolean and fills three out values through ByRef.
        ''' </summary>
        Private Delegate Function GetProcessorInfoHandler(ByRef processor As Integer, ByRef card_type As Integer, ByRef version As Integer, ByVal deviceNumber As Short, ByRef errorcode As Integer) As Boolean
        ''' <summary>
        ''' Two wrappers share this field. GetProcessorType keeps only the first output, and
        ''' GetProcessorInfo hands all three outputs back to its caller.
        ''' </summary>
        Private Shared GetProcessorInfoAnyCpu As GetProcessorInfoHandler
        ''' <summary>
        ''' The Boolean return is marshalled as a 4-byte Win32 BOOL, the default for Boolean in
        ''' platform invoke. Neither wrapper looks at it.
        ''' </summary>
        <DllImport("adwin32.dll", EntryPoint:="e_Adwin_Test_Transputer", ExactSpelling:=True, CharSet:=CharSet.Ansi, SetLastError:=True)> _
        Private Shared Function GetProcessorInfo32(ByRef processor As Integer, ByRef card_type As Integer, ByRef version As Integer, ByVal deviceNumber As Short, ByRef errorcode As Integer) As Boolean
        End Function
        <DllImport("adwin64.dll", EntryPoint:="e_Adwin_Test_Transputer", ExactSpelling:=True, CharSet:=CharSet.Ansi, SetLastError:=True)> _
        Private Shared Function GetProcessorInfo64(ByRef processor As Integer, ByRef card_type As Integer, ByRef version As Integer, ByVal deviceNumber As Short, ByRef errorcode As Integer) As Boolean
        End Function

        ''' <summary>
        ''' value travels as a 32-bit Integer. The Single and Double setters below have their own
        ''' entry points instead of sharing this one.
        ''' </summary>
        Private Delegate Function SetParHandler(ByVal parameterNumber As Short, ByVal value As Integer, ByVal deviceNumber As Short, ByRef errorNumber As Integer) As Short
        Private Shared SetParAnyCpu As SetParHandler
        ''' <summary>
        ''' The result is a Short status. The separate ByRef errorNumber is where the driver reports
        ''' failure to the caller.
        ''' </summary>
        <DllImport("adwin32.dll", EntryPoint:="e_Set_ADBPar", ExactSpelling:=True, CharSet:=CharSet.Ansi, SetLastError:=True)> _
        Private Shared Function SetPar32(ByVal parameterNumber As Short, ByVal value As Integer, ByVal deviceNumber As Short, ByRef errorNumber As Integer) As Short
        End Function
        <DllImport("adwin64.dll", EntryPoint:="e_Set_ADBPar", ExactSpelling:=True, CharSet:=CharSet.Ansi, SetLastError:=True)> _
        Private Shared Function SetPar64(ByVal parameterNumber As Short, ByVal value As Integer, ByVal deviceNumber As Short, ByRef errorNumber As Integer) As Short
        End Function

        ''' <summary>
        ''' value crosses as a 4-byte Single, so the value is not widened to Double anywhere on this
        ''' path.
        ''' </summary>
        Private Delegate Function SetFParHandler(ByVal parameterNumber As Short, ByVal value As Single, ByVal deviceNumber As Short, ByRef errorNumber As Integer) As Short
        Private Shared SetFParAnyCpu As SetFParHandler
        <DllImport("adwin32.dll", EntryPoint:="e_Set_ADBFPar", ExactSpelling:=True, CharSet:=CharSet.Ansi, SetLastError:=True)> _
        Private Shared Function SetFPar32(ByVal parameterNumber As Short, ByVal value As Single, ByVal deviceNumber As Short, ByRef errorNumber As Integer) As Short
        End Function
        <DllImport("adwin64.dll", EntryPoint:="e_Set_ADBFPar", ExactSpelling:=True, CharSet:=CharSet.Ansi, SetLastError:=True)> _
        Private Shared Function SetFPar64(ByVal parameterNumber As Short, ByVal value As Single, ByVal deviceNumber As Short, ByRef errorNumber As Integer) As Short
        End Function

        ''' <summary>
        ''' Same argument order as SetFParHandler. Only the 8-byte Double value type differs.
        ''' </summary>
        Private Delegate Function SetFParDoubleHandler(ByVal parameterNumber As Short, ByVal value As Double, ByVal deviceNumber As Short, ByRef errorNumber As Integer) As Short
        Private Shared SetFParDoubleAnyCpu As SetFParDoubleHandler
        <DllImport("adwin32.dll", EntryPoint:="e_Set_ADBFPar_Double", ExactSpelling:=True, CharSet:=CharSet.Ansi, SetLastError:=True)> _
        Private Shared Function SetFParDouble32(ByVal parameterNumber As Short, ByVal value As Double, ByVal deviceNumber As Short, ByRef errorNumber As Integer) As Short
        End Function
        <DllImport("adwin64.dll", EntryPoint:="e_Set_ADBFPar_Double", ExactSpelling:=True, CharSet:=CharSet.Ansi, SetLastError:=True)> _
        Private Shared Function SetFParDouble64(ByVal parameterNumber As Short, ByVal value As Double, ByVal deviceNumber As Short, ByRef errorNumber As Integer) As Short
        End Function

        ''' <summary>
        ''' The parameter is read back as the function's Integer result. errorNumber is the only
        ''' channel for failure.
        ''' </summary>
        Private Delegate Function GetParHandler(ByVal parameterNumber As Short, ByVal deviceNumber As Short, ByRef errorNumber As Integer) As Integer
        Private Shared GetParAnyCpu As GetParHandler
        <DllImport("adwin32.dll", EntryPoint:="e_Get_ADBPar", ExactSpelling:=True, CharSet:=CharSet.Ansi, SetLastError:=True)> _
        Private Shared Function GetPar32(ByVal parameterNumber As Short, ByVal deviceNumber As Short, ByRef errorNumber As Integer) As Integer
        End Function
        <DllImport("adwin64.dll", EntryPoint:="e_Get_ADBPar", ExactSpelling:=True, CharSet:=CharSet.Ansi, SetLastError:=True)> _
        Private Shared Function GetPar64(ByVal parameterNumber As Short, ByVal deviceNumber As Short, ByRef errorNumber As Integer) As Integer
        End Function

        ''' <summary>
        ''' Returns the value directly as Single. On an error, the returned number comes straight
        ''' from the driver and has to be judged by errorNumber.
        ''' </summary>
        Private Delegate Function GetFParHandler(ByVal parameterNumber As Short, ByVal deviceNumber As Short, ByRef errorNumber As Integer) As Single
        Private Shared GetFParAnyCpu As GetFParHandler
        <DllImport("adwin32.dll", EntryPoint:="e_Get_ADBFPar", ExactSpelling:=True, CharSet:=CharSet.Ansi, SetLastError:=True)> _
        Private Shared Function GetFPar32(ByVal parameterNumber As Short, ByVal deviceNumber As Short, ByRef errorNumber As Integer) As Single
        End Function
        <DllImport("adwin64.dll", EntryPoint:="e_Get_ADBFPar", ExactSpelling:=True, CharSet:=CharSet.Ansi, SetLastError:=True)> _
        Private Shared Function GetFPar64(ByVal parameterNumber As Short, ByVal deviceNumber As Short, ByRef errorNumber As Integer) As Single
        End Function

        ''' <summary>
        ''' Double counterpart of GetFParHandler, used by GetFParDouble.
        ''' </summary>
        Private Delegate Function GetFParDoubleHandler(ByVal parameterNumber As Short, ByVal deviceNumber As Short, ByRef errorNumber As Integer) As Double
        Private Shared GetFParDoubleAnyCpu As GetFParDoubleHandler
        <DllImport("adwin32.dll", EntryPoint:="e_Get_ADBFPar_Double", ExactSpelling:=True, CharSet:=CharSet.Ansi, SetLastError:=True)> _
        Private Shared Function GetFParDouble32(ByVal parameterNumber As Short, ByVal deviceNumber As Short, ByRef errorNumber As Integer) As Double
        End Function
        <DllImport("adwin64.dll", EntryPoint:="e_Get_ADBFPar_Double", ExactSpelling:=True, CharSet:=CharSet.Ansi, SetLastError:=True)> _
        Private Shared Function GetFParDouble64(ByVal parameterNumber As Short, ByVal deviceNumber As Short, ByRef errorNumber As Integer) As Double
        End Function

        ''' <summary>
        ''' pcArray is a raw address into a managed array that the wrapper pins for the duration of
        ''' the call.
        ''' </summary>
        Private Delegate Function GetParAllHandler(ByVal startParameter As Short, ByVal count As Short, ByVal pcArray As IntPtr, ByVal deviceNumber As Short, ByRef errorNumber As Integer) As Short
        ''' <summary>
        ''' Shared by every instance. The pointer handed through it is valid only while the calling
        ''' wrapper holds its pinned GCHandle.
        ''' </summary>
        Private Shared GetParAllAnyCpu As GetParAllHandler
        <DllImport("adwin32.dll", EntryPoint:="e_Get_ADBPar_All", ExactSpelling:=True, CharSet:=CharSet.Ansi, SetLastError:=True)> _
        Private Shared Function GetParAll32(ByVal startParameter As Short, ByVal count As Short, ByVal pcArray As IntPtr, ByVal deviceNumber As Short, ByRef errorNumber As Integer) As Short
        End Function
        <DllImport("adwin64.dll", EntryPoint:="e_Get_ADBPar_All", ExactSpelling:=True, CharSet:=CharSet.Ansi, SetLastError:=True)> _
        Private Shared Function GetParAll64(ByVal startParameter As Short, ByVal count As Short, ByVal pcArray As IntPtr, ByVal deviceNumber As Short, ByRef errorNumber As Integer) As Short
        End Function

        ''' <summary>
        ''' Same signature as GetParAllHandler. Only the element type behind pcArray differs, and
        ''' that is 4-byte Single.
        ''' </summary>
        Private Delegate Function GetFParAllHandler(ByVal startParameter As Short, ByVal count As Short, ByVal pcArray As IntPtr, ByVal deviceNumber As Short, ByRef errorNumber As Integer) As Short
        Private Shared GetFParAllAnyCpu As GetFParAllHandler
        <DllImport("adwin32.dll", EntryPoint:="e_Get_ADBFPar_All", ExactSpelling:=True, CharSet:=CharSet.Ansi, SetLastError:=True)> _
        Private Shared Function GetFParAll32(ByVal startParameter As Short, ByVal count As Short, ByVal pcArray As IntPtr, ByVal deviceNumber As Short, ByRef errorNumber As Integer) As Short
        End Function
        <DllImport("adwin64.dll", EntryPoint:="e_Get_ADBFPar_All", ExactSpelling:=True, CharSet:=CharSet.Ansi, SetLastError:=True)> _
        Private Shared Function GetFParAll64(ByVal startParameter As Short, ByVal count As Short, ByVal pcArray As IntPtr, ByVal deviceNumber As Short, ByRef errorNumber As Integer) As Short
        End Function

        ''' <summary>
        ''' Same signature again. Here pcArray points at 8-byte Double elements, which is why
        ''' GetFParAllDouble uses an 8-byte stride.
        ''' </summary>
        Private Delegate Function GetFParAllDoubleHandler(ByVal startParameter As Short, ByVal count As Short, ByVal pcArray As IntPtr, ByVal deviceNumber As Short, ByRef errorNumber As Integer) As Short
        Private Shared GetFParAllDoubleAnyCpu As GetFParAllDoubleHandler
        <DllImport("adwin32.dll", EntryPoint:="e_Get_ADBFPar_All_Double", ExactSpelling:=True, CharSet:=CharSet.Ansi, SetLastError:=True)> _
        Private Shared Function GetFParAllDouble32(ByVal startParameter As Short, ByVal count As Short, ByVal pcArray As IntPtr, ByVal deviceNumber As Short, ByRef errorNumber As Integer) As Short
        End Function
        <DllImport("adwin64.dll", EntryPoint:="e_Get_ADBFPar_All_Double", ExactSpelling:=True, CharSet:=CharSet.Ansi, SetLastError:=True)> _
        Private Shared Function GetFParAllDouble64(ByVal startParameter As Short, ByVal count As Short, ByVal pcArray As IntPtr, ByVal deviceNumber As Short, ByRef errorNumber As Integer) As Short
        End Function

        ''' <summary>
        ''' This entry takes no device number and no error slot. It works on a pinned Short array
        ''' plus the in/out anzahl value.
        ''' </summary>
        Private Delegate Function GetKnownDevicenoHandler(ByVal deviceNumbers As IntPtr, ByRef anzahl As Integer) As Short
        ''' <summary>
        ''' Invoked only from the shared GetKnownDeviceno, so it can run before any ADwinSystem
        ''' instance exists.
        ''' </summary>
        Private Shared GetKnownDevicenoAnyCpu As GetKnownDevicenoHandler
        <DllImport("adwin32.dll", EntryPoint:="Get_Known_Deviceno", ExactSpelling:=True, CharSet:=CharSet.Ansi, SetLastError:=True)> _
        Private Shared Function GetKnownDeviceno32(ByVal deviceNumbers As IntPtr, ByRef anzahl As Integer) As Short
        End Function
        <DllImport("adwin64.dll", EntryPoint:="Get_Known_Deviceno", ExactSpelling:=True, CharSet:=CharSet.Ansi, SetLastError:=True)> _
        Private Shared Function GetKnownDeviceno64(ByVal deviceNumbers As IntPtr, ByRef anzahl As Integer) As Short
        End Function

        ''' <summary>
        ''' getText is a writable buffer whose length on entry is the room the driver has.
        ''' </summary>
        Private Delegate Function GetErrorTextHandler(ByVal errorCode As Integer, ByRef getText As String, ByVal maxStringLength As Integer) As Integer
        ''' <summary>
        ''' Used by the shared GetErrorText. maxStringLength is passed separately, so the caller
        ''' decides how much of the buffer the driver is told about.
        ''' </summary>
        Private Shared GetErrorTextAnyCpu As GetErrorTextHandler
        <DllImport("adwin32.dll", EntryPoint:="ADGetErrorText", ExactSpelling:=True, CharSet:=CharSet.Ansi, SetLastError:=True)> _
        Private Shared Function GetErrorText32(ByVal errorCode As Integer, <MarshalAs(UnmanagedType.VBByRefStr)> ByRef getText As String, ByVal maxStringLength As Integer) As Integer
        End Function
        <DllImport("adwin64.dll", EntryPoint:="ADGetErrorText", ExactSpelling:=True, CharSet:=CharSet.Ansi, SetLastError:=True)> _
        Private Shared Function GetErrorText64(ByVal errorCode As Integer, <MarshalAs(UnmanagedType.VBByRefStr)> ByRef getText As String, ByVal maxStringLength As Integer) As Integer
        End Function

        ''' <summary>
        ''' fileName is ByRef only for VBByRefStr marshalling. LoadProcess passes its own ByVal
        ''' copy.
        ''' </summary>
        Private Delegate Function LoadProcessHandler(ByRef fileName As String, ByVal deviceNumber As Short, ByVal message As Short, ByRef errorNumber As Integer) As Short
        Private Shared LoadProcessAnyCpu As LoadProcessHandler
        <DllImport("adwin32.dll", EntryPoint:="e_ADBload", ExactSpelling:=True, CharSet:=CharSet.Ansi, SetLastError:=True)> _
        Private Shared Function LoadProcess32(<MarshalAs(UnmanagedType.VBByRefStr)> ByRef fileName As String, ByVal deviceNumber As Short, ByVal message As Short, ByRef errorNumber As Integer) As Short
        End Function
        <DllImport("adwin64.dll", EntryPoint:="e_ADBload", ExactSpelling:=True, CharSet:=CharSet.Ansi, SetLastError:=True)> _
        Private Shared Function LoadProcess64(<MarshalAs(UnmanagedType.VBByRefStr)> ByRef fileName As String, ByVal deviceNumber As Short, ByVal message As Short, ByRef errorNumber As Integer) As Short
        End Function

        ''' <summary>
        ''' Start, stop and clear share one shape: process number, device number and error slot,
        ''' with a Short status.
        ''' </summary>
        Private Delegate Function StartProcessHandler(ByVal processNumber As Short, ByVal deviceNumber As Short, ByRef errorNumber As Integer) As Short
        Private Shared StartProcessAnyCpu As StartProcessHandler
        <DllImport("adwin32.dll", EntryPoint:="e_ADB_Start", ExactSpelling:=True, CharSet:=CharSet.Ansi, SetLastError:=True)> _
        Private Shared Function StartProcess32(ByVal processNumber As Short, ByVal deviceNumber As Short, ByRef errorNumber As Integer) As Short
        End Function
        <DllImport("adwin64.dll", EntryPoint:="e_ADB_Start", ExactSpelling:=True, CharSet:=CharSet.Ansi, SetLastError:=True)> _
        Private Shared Function StartProcess64(ByVal processNumber As Short, ByVal deviceNumber As Short, ByRef errorNumber As Integer) As Short
        End Function

        ''' <summary>
        ''' Same shape as StartProcessHandler. It is bound to a different entry point.
        ''' </summary>
        Private Delegate Function StopProcessHandler(ByVal processNumber As Short, ByVal deviceNumber As Short, ByRef errorNumber As Integer) As Short
        Private Shared StopProcessAnyCpu As StopProcessHandler
        <DllImport("adwin32.dll", EntryPoint:="e_ADB_Stop", ExactSpelling:=True, CharSet:=CharSet.Ansi, SetLastError:=True)> _
        Private Shared Function StopProcess32(ByVal processNumber As Short, ByVal deviceNumber As Short, ByRef errorNumber As Integer) As Short
        End Function
        <DllImport("adwin64.dll", EntryPoint:="e_ADB_Stop", ExactSpelling:=True, CharSet:=CharSet.Ansi, SetLastError:=True)> _
        Private Shared Function StopProcess64(ByVal processNumber As Short, ByVal deviceNumber As Short, ByRef errorNumber As Integer) As Short
        End Function

        ''' <summary>
        ''' Third member of the process group. ClearProcess narrows its Integer argument to Short
        ''' exactly like StartProcess.
        ''' </summary>
        Private Delegate Function ClearProcessHandler(ByVal processNumber As Short, ByVal deviceNumber As Short, ByRef errorNumber As Integer) As Short
        Private Shared ClearProcessAnyCpu As ClearProcessHandler
        <DllImport("adwin32.dll", EntryPoint:="e_Clear_Process", ExactSpelling:=True, CharSet:=CharSet.Ansi, SetLastError:=True)> _
        Private Shared Function ClearProcess32(ByVal processNumber As Short, ByVal deviceNumber As Short, ByRef errorNumber As Integer) As Short
        End Function
        <DllImport("adwin64.dll", EntryPoint:="e_Clear_Process", ExactSpelling:=True, CharSet:=CharSet.Ansi, SetLastError:=True)> _
        Private Shared Function ClearProcess64(ByVal processNumber As Short, ByVal deviceNumber As Short, ByRef errorNumber As Integer) As Short
        End Function

        ''' <summary>
        ''' There are seven arguments, and size is the only 32-bit value among the first six.
        ''' CreateData passes its Integer dataNumber, location and dataType through Short
        ''' conversions.
        ''' </summary>
        Private Delegate Function CreateDataHandler(ByVal dataNumber As Short, ByVal dataOrFifo As Short, ByVal size As Integer, ByVal location As Short, ByVal dataType As Short, ByVal deviceNumber As Short, ByRef errorNumber As Integer) As Integer
        Private Shared CreateDataAnyCpu As CreateDataHandler
        <DllImport("adwin32.dll", EntryPoint:="int_e_CreateData", ExactSpelling:=True, CharSet:=CharSet.Ansi, SetLastError:=True)> _
        Private Shared Function CreateData32(ByVal dataNumber As Short, ByVal dataOrFifo As Short, ByVal size As Integer, ByVal location As Short, ByVal dataType As Short, ByVal deviceNumber As Short, ByRef errorNumber As Integer) As Integer
        End Function
        <DllImport("adwin64.dll", EntryPoint:="int_e_CreateData", ExactSpelling:=True, CharSet:=CharSet.Ansi, SetLastError:=True)> _
        Private Shared Function CreateData64(ByVal dataNumber As Short, ByVal dataOrFifo As Short, ByVal size As Integer, ByVal location As Short, ByVal dataType As Short, ByVal deviceNumber As Short, ByRef errorNumber As Integer) As Integer
        End Function

        ''' <summary>
        ''' Returns the length as Integer. GetDataLength forwards it without change.
        ''' </summary>
        Private Delegate Function GetDataLengthHandler(ByVal dataNumber As Short, ByVal deviceNumber As Short, ByRef errorNumber As Integer) As Integer
        Private Shared GetDataLengthAnyCpu As GetDataLengthHandler
        <DllImport("adwin32.dll", EntryPoint:="e_GetDataLength", ExactSpelling:=True, CharSet:=CharSet.Ansi, SetLastError:=True)> _
        Private Shared Function GetDataLength32(ByVal dataNumber As Short, ByVal deviceNumber As Short, ByRef errorNumber As Integer) As Integer
        End Function
        <DllImport("adwin64.dll", EntryPoint:="e_GetDataLength", ExactSpelling:=True, CharSet:=CharSet.Ansi, SetLastError:=True)> _
        Private Shared Function GetDataLength64(ByVal dataNumber As Short, ByVal deviceNumber As Short, ByRef errorNumber As Integer) As Integer
        End Function

        ''' <summary>
        ''' The driver answers with an Integer. IsDataFifo, not this delegate, turns it into a
        ''' Boolean.
        ''' </summary>
        Private Delegate Function IsDataFifoHandler(ByVal dataNumber As Short, ByVal deviceNumber As Short, ByRef errorNumber As Integer) As Integer
        Private Shared IsDataFifoAnyCpu As IsDataFifoHandler
        <DllImport("adwin32.dll", EntryPoint:="e_Ist_Data_Fifo", ExactSpelling:=True, CharSet:=CharSet.Ansi, SetLastError:=True)> _
        Private Shared Function IsDataFifo32(ByVal dataNumber As Short, ByVal deviceNumber As Short, ByRef errorNumber As Integer) As Integer
        End Function
        <DllImport("adwin64.dll", EntryPoint:="e_Ist_Data_Fifo", ExactSpelling:=True, CharSet:=CharSet.Ansi, SetLastError:=True)> _
        Private Shared Function IsDataFifo64(ByVal dataNumber As Short, ByVal deviceNumber As Short, ByRef errorNumber As Integer) As Integer
        End Function

        ''' <summary>
        ''' Only one handler exists for all six typed GetData wrappers. The element type reaches the
        ''' driver as the dataType code, and the element size is fixed by the pointer stride each
        ''' wrapper uses.
        ''' </summary>
        Private Delegate Function GetDataHandler(ByVal pcArray As IntPtr, ByVal dataType As Short, ByVal dataNumber As Short, ByVal start As Integer, ByVal count As Integer, ByVal deviceNumber As Short, ByRef errorNumber As Integer) As Short
        Private Shared GetDataAnyCpu As GetDataHandler
        <DllImport("adwin32.dll", EntryPoint:="e_Get_Data", ExactSpelling:=True, CharSet:=CharSet.Ansi, SetLastError:=True)> _
        Private Shared Function GetData32(ByVal pcArray As IntPtr, ByVal dataType As Short, ByVal dataNumber As Short, ByVal start As Integer, ByVal count As Integer, ByVal deviceNumber As Short, ByRef errorNumber As Integer) As Short
        End Function
        <DllImport("adwin64.dll", EntryPoint:="e_Get_Data", ExactSpelling:=True, CharSet:=CharSet.Ansi, SetLastError:=True)> _
        Private Shared Function GetData64(ByVal pcArray As IntPtr, ByVal dataType As Short, ByVal dataNumber As Short, ByVal start As Integer, ByVal count As Integer, ByVal deviceNumber As Short, ByRef errorNumber As Integer) As Short
        End Function

        ''' <summary>
        ''' Mirror of GetDataHandler for writes. The driver reads from pcArray instead of writing
        ''' into it.
        ''' </summary>
        Private Delegate Function SetDataHandler(ByVal pcArray As IntPtr, ByVal dataType As Short, ByVal dataNumber As Short, ByVal start As Integer, ByVal count As Integer, ByVal deviceNumber As Short, ByRef errorNumber As Integer) As Short
        Private Shared SetDataAnyCpu As SetDataHandler
        <DllImport("adwin32.dll", EntryPoint:="e_Set_Data", ExactSpelling:=True, CharSet:=CharSet.Ansi, SetLastError:=True)> _
        Private Shared Function SetData32(ByVal pcArray As IntPtr, ByVal dataType As Short, ByVal dataNumber As Short, ByVal start As Integer, ByVal count As Integer, ByVal deviceNumber As Short, ByRef errorNumber As Integer) As Short
        End Function
        <DllImport("adwin64.dll", EntryPoint:="e_Set_Data", ExactSpelling:=True, CharSet:=CharSet.Ansi, SetLastError:=True)> _
        Private Shared Function SetData64(ByVal pcArray As IntPtr, ByVal dataType As Short, ByVal dataNumber As Short, ByVal start As Integer, ByVal count As Integer, ByVal deviceNumber As Short, ByRef errorNumber As Integer) As Short
        End Function

        ''' <summary>
        ''' Compared with GetDataHandler there is no start argument, so the FIFO wrappers take one
        ''' parameter fewer.
        ''' </summary>
        Private Delegate Function GetFifoHandler(ByVal pcArray As IntPtr, ByVal dataType As Short, ByVal dataNumber As Short, ByVal count As Integer, ByVal deviceNumber As Short, ByRef errorNumber As Integer) As Short
        Private Shared GetFifoAnyCpu As GetFifoHandler
        <DllImport("adwin32.dll", EntryPoint:="e_Get_Fifo", ExactSpelling:=True, CharSet:=CharSet.Ansi, SetLastError:=True)> _
        Private Shared Function GetFifo32(ByVal pcArray As IntPtr, ByVal dataType As Short, ByVal dataNumber As Short, ByVal count As Integer, ByVal deviceNumber As Short, ByRef errorNumber As Integer) As Short
        End Function
        <DllImport("adwin64.dll", EntryPoint:="e_Get_Fifo", ExactSpelling:=True, CharSet:=CharSet.Ansi, SetLastError:=True)> _
        Private Shared Function GetFifo64(ByVal pcArray As IntPtr, ByVal dataType As Short, ByVal dataNumber As Short, ByVal count As Integer, ByVal deviceNumber As Short, ByRef errorNumber As Integer) As Short
        End Function

        ''' <summary>
        ''' Write counterpart of GetFifoHandler, shared by the six SetFifo wrappers.
        ''' </summary>
        Private Delegate Function SetFifoHandler(ByVal pcArray As IntPtr, ByVal dataType As Short, ByVal dataNumber As Short, ByVal count As Integer, ByVal deviceNumber As Short, ByRef errorNumber As Integer) As Short
        Private Shared SetFifoAnyCpu As SetFifoHandler
        <DllImport("adwin32.dll", EntryPoint:="e_Set_Fifo", ExactSpelling:=True, CharSet:=CharSet.Ansi, SetLastError:=True)> _
        Private Shared Function SetFifo32(ByVal pcArray As IntPtr, ByVal dataType As Short, ByVal dataNumber As Short, ByVal count As Integer, ByVal deviceNumber As Short, ByRef errorNumber As Integer) As Short
        End Function
        <DllImport("adwin64.dll", EntryPoint:="e_Set_Fifo", ExactSpelling:=True, CharSet:=CharSet.Ansi, SetLastError:=True)> _
        Private Shared Function SetFifo64(ByVal pcArray As IntPtr, ByVal dataType As Short, ByVal dataNumber As Short, ByVal count As Integer, ByVal deviceNumber As Short, ByRef errorNumber As Integer) As Short
        End Function

        ''' <summary>
        ''' The device is passed as DeviceNo, the same kind of value the other handlers call
        ''' deviceNumber.
        ''' </summary>
        Private Delegate Function GetFifoCountHandler(ByVal fifoNumber As Short, ByVal DeviceNo As Short, ByRef errorNumber As Integer) As Integer
        Private Shared GetFifoCountAnyCpu As GetFifoCountHandler
        <DllImport("adwin32.dll", EntryPoint:="e_Get_Fifo_Count", ExactSpelling:=True, CharSet:=CharSet.Ansi, SetLastError:=True)> _
        Private Shared Function GetFifoCount32(ByVal fifoNumber As Short, ByVal DeviceNo As Short, ByRef errorNumber As Integer) As Integer
        End Function
        <DllImport("adwin64.dll", EntryPoint:="e_Get_Fifo_Count", ExactSpelling:=True, CharSet:=CharSet.Ansi, SetLastError:=True)> _
        Private Shared Function GetFifoCount64(ByVal fifoNumber As Short, ByVal DeviceNo As Short, ByRef errorNumber As Integer) As Integer
        End Function

        ''' <summary>
        ''' Returns Integer. GetFifoEmpty returns it as is instead of reducing it to a Boolean.
        ''' </summary>
        Private Delegate Function GetFifoEmptyHandler(ByVal fifoNumber As Short, ByVal DeviceNo As Short, ByRef errorNumber As Integer) As Integer
        Private Shared GetFifoEmptyAnyCpu As GetFifoEmptyHandler
        <DllImport("adwin32.dll", EntryPoint:="e_Get_Fifo_Empty", ExactSpelling:=True, CharSet:=CharSet.Ansi, SetLastError:=True)> _
        Private Shared Function GetFifoEmpty32(ByVal fifoNumber As Short, ByVal DeviceNo As Short, ByRef errorNumber As Integer) As Integer
        End Function
        <DllImport("adwin64.dll", EntryPoint:="e_Get_Fifo_Empty", ExactSpelling:=True, CharSet:=CharSet.Ansi, SetLastError:=True)> _
        Private Shared Function GetFifoEmpty64(ByVal fifoNumber As Short, ByVal DeviceNo As Short, ByRef errorNumber As Integer) As Integer
        End Function

        ''' <summary>
        ''' Same arguments as the count and empty queries, but the result is a Short status.
        ''' </summary>
        Private Delegate Function ClearFifoHandler(ByVal fifoNumber As Short, ByVal DeviceNo As Short, ByRef errorNumber As Integer) As Short
        Private Shared ClearFifoAnyCpu As ClearFifoHandler
        <DllImport("adwin32.dll", EntryPoint:="e_Clear_Fifo", ExactSpelling:=True, CharSet:=CharSet.Ansi, SetLastError:=True)> _
        Private Shared Function ClearFifo32(ByVal fifoNumber As Short, ByVal DeviceNo As Short, ByRef errorNumber As Integer) As Short
        End Function
        <DllImport("adwin64.dll", EntryPoint:="e_Clear_Fifo", ExactSpelling:=True, CharSet:=CharSet.Ansi, SetLastError:=True)> _
        Private Shared Function ClearFifo64(ByVal fifoNumber As Short, ByVal DeviceNo As Short, ByRef errorNumber As Integer) As Short
        End Function

        ''' <summary>
        ''' pcArray is a string buffer that the driver fills in place; count and dataNumber travel
        ''' as Integer here, not Short.
        ''' </summary>
        Private Delegate Function GetDataStringHandler(ByRef pcArray As String, ByVal count As Integer, ByVal dataNumber As Integer, ByVal deviceNumber As Short, ByRef errorNumber As Integer) As Short
        ''' <summary>
        ''' Used by GetDataString, whose ByRef parameter lets the written text reach the caller.
        ''' </summary>
        Private Shared GetDataStringAnyCpu As GetDataStringHandler
        <DllImport("adwin32.dll", EntryPoint:="e_Get_Data_String", ExactSpelling:=True, CharSet:=CharSet.Ansi, SetLastError:=True)> _
        Private Shared Function GetDataString32(<MarshalAs(UnmanagedType.VBByRefStr)> ByRef pcArray As String, ByVal count As Integer, ByVal dataNumber As Integer, ByVal deviceNumber As Short, ByRef errorNumber As Integer) As Short
        End Function
        <DllImport("adwin64.dll", EntryPoint:="e_Get_Data_String", ExactSpelling:=True, CharSet:=CharSet.Ansi, SetLastError:=True)> _
        Private Shared Function GetDataString64(<MarshalAs(UnmanagedType.VBByRefStr)> ByRef pcArray As String, ByVal count As Integer, ByVal dataNumber As Integer, ByVal deviceNumber As Short, ByRef errorNumber As Integer) As Short
        End Function

        ''' <summary>
        ''' There is no count argument. The string's own length defines what the driver receives.
        ''' </summary>
        Private Delegate Function SetDataStringHandler(ByRef pcArray As String, ByVal dataNumber As Integer, ByVal deviceNumber As Short, ByRef errorNumber As Integer) As Short
        Private Shared SetDataStringAnyCpu As SetDataStringHandler
        <DllImport("adwin32.dll", EntryPoint:="e_Set_Data_String", ExactSpelling:=True, CharSet:=CharSet.Ansi, SetLastError:=True)> _
        Private Shared Function SetDataString32(<MarshalAs(UnmanagedType.VBByRefStr)> ByRef pcArray As String, ByVal dataNumber As Integer, ByVal deviceNumber As Short, ByRef errorNumber As Integer) As Short
        End Function
        <DllImport("adwin64.dll", EntryPoint:="e_Set_Data_String", ExactSpelling:=True, CharSet:=CharSet.Ansi, SetLastError:=True)> _
        Private Shared Function SetDataString64(<MarshalAs(UnmanagedType.VBByRefStr)> ByRef pcArray As String, ByVal dataNumber As Integer, ByVal deviceNumber As Short, ByRef errorNumber As Integer) As Short
        End Function

        ''' <summary>
        ''' Queried separately from GetDataString. A caller can use it to size the buffer string
        ''' before reading.
        ''' </summary>
        Private Delegate Function GetDataStringLengthHandler(ByVal dataNumber As Short, ByVal deviceNumber As Short, ByRef errorNumber As Integer) As Integer
        Private Shared GetDataStringLengthAnyCpu As GetDataStringLengthHandler
        <DllImport("adwin32.dll", EntryPoint:="e_Get_Data_String_Length", ExactSpelling:=True, CharSet:=CharSet.Ansi, SetLastError:=True)> _
        Private Shared Function GetDataStringLength32(ByVal dataNumber As Short, ByVal deviceNumber As Short, ByRef errorNumber As Integer) As Integer
        End Function
        <DllImport("adwin64.dll", EntryPoint:="e_Get_Data_String_Length", ExactSpelling:=True, CharSet:=CharSet.Ansi, SetLastError:=True)> _
        Private Shared Function GetDataStringLength64(ByVal dataNumber As Short, ByVal deviceNumber As Short, ByRef errorNumber As Integer) As Integer
        End Function

        ''' <summary>
        ''' mode is the Short produced by FileModeToADwinFileMode, not the System.IO.FileMode value
        ''' itself.
        ''' </summary>
        Private Delegate Function GetDataToFileHandler(ByRef fileName As String, ByVal dataNumber As Short, ByVal startIndex As Integer, ByVal count As Integer, ByVal mode As Short, ByVal deviceNumber As Short, ByRef errorNumber As Integer) As Short
        Private Shared GetDataToFileAnyCpu As GetDataToFileHandler
        <DllImport("adwin32.dll", EntryPoint:="e_SaveFast", ExactSpelling:=True, CharSet:=CharSet.Ansi, SetLastError:=True)> _
        Private Shared Function GetDataToFile32(<MarshalAs(UnmanagedType.VBByRefStr)> ByRef fileName As String, ByVal dataNumber As Short, ByVal startIndex As Integer, ByVal count As Integer, ByVal mode As Short, ByVal deviceNumber As Short, ByRef errorNumber As Integer) As Short
        End Function
        <DllImport("adwin64.dll", EntryPoint:="e_SaveFast", ExactSpelling:=True, CharSet:=CharSet.Ansi, SetLastError:=True)> _
        Private Shared Function GetDataToFile64(<MarshalAs(UnmanagedType.VBByRefStr)> ByRef fileName As String, ByVal dataNumber As Short, ByVal startIndex As Integer, ByVal count As Integer, ByVal mode As Short, ByVal deviceNumber As Short, ByRef errorNumber As Integer) As Short
        End Function

        ''' <summary>
        ''' This entry point has no error argument, unlike the other data calls.
        ''' </summary>
        Private Delegate Function SetDataFromFileHandler(ByRef fileName As String, ByVal dataType As Short, ByVal dataNumber As Short, ByVal startIndex As Integer, ByVal deviceNumber As Short) As Short
        ''' <summary>
        ''' dataType here is the Short form of the ADwinSystemType code from
        ''' TypeCodeToADwinSystemType.
        ''' </summary>
        Private Shared SetDataFromFileAnyCpu As SetDataFromFileHandler
        <DllImport("adwin32.dll", EntryPoint:="File2Data", ExactSpelling:=True, CharSet:=CharSet.Ansi, SetLastError:=True)> _
        Private Shared Function SetDataFromFile32(<MarshalAs(UnmanagedType.VBByRefStr)> ByRef fileName As String, ByVal dataType As Short, ByVal dataNumber As Short, ByVal startIndex As Integer, ByVal deviceNumber As Short) As Short
        End Function
        <DllImport("adwin64.dll", EntryPoint:="File2Data", ExactSpelling:=True, CharSet:=CharSet.Ansi, SetLastError:=True)> _
        Private Shared Function SetDataFromFile64(<MarshalAs(UnmanagedType.VBByRefStr)> ByRef fileName As String, ByVal dataType As Short, ByVal dataNumber As Short, ByVal startIndex As Integer, ByVal deviceNumber As Short) As Short
        End Function


        ''' <summary>
        ''' Here count comes before the pointer. SetMemoryT12xHandler takes them in the opposite
        ''' order.
        ''' </summary>
        Private Delegate Function GetMemoryDSPHandler(ByVal address As Integer, ByVal count As Integer, ByVal pcArray As IntPtr, ByVal deviceNumber As Short, ByRef errorNumber As Integer) As Short
        Private Shared GetMemoryDSPAnyCpu As GetMemoryDSPHandler
        <DllImport("adwin32.dll", EntryPoint:="e_Get_Memory_dsp", ExactSpelling:=True, CharSet:=CharSet.Ansi, SetLastError:=True)> _
        Private Shared Function GetMemoryDSP32(ByVal address As Integer, ByVal count As Integer, ByVal pcArray As IntPtr, ByVal deviceNumber As Short, ByRef errorNumber As Integer) As Short
        End Function
        <DllImport("adwin64.dll", EntryPoint:="e_Get_Memory_dsp", ExactSpelling:=True, CharSet:=CharSet.Ansi, SetLastError:=True)> _
        Private Shared Function GetMemoryDSP64(ByVal address As Integer, ByVal count As Integer, ByVal pcArray As IntPtr, ByVal deviceNumber As Short, ByRef errorNumber As Integer) As Short
        End Function

        ''' <summary>
        ''' Returns Integer rather than Short, and SetMemoryT12x keeps it as Integer.
        ''' </summary>
        Private Delegate Function SetMemoryT12xHandler(ByVal address As Integer, ByVal pcArray As IntPtr, ByVal count As Integer, ByVal deviceNumber As Short, ByRef errorNumber As Integer) As Integer
        Private Shared SetMemoryT12xAnyCpu As SetMemoryT12xHandler
        <DllImport("adwin32.dll", EntryPoint:="e_Set_Value", ExactSpelling:=True, CharSet:=CharSet.Ansi, SetLastError:=True)> _
        Private Shared Function SetMemoryT12x32(ByVal address As Integer, ByVal pcArray As IntPtr, ByVal count As Integer, ByVal deviceNumber As Short, ByRef errorNumber As Integer) As Integer
        End Function
        <DllImport("adwin64.dll", EntryPoint:="e_Set_Value", ExactSpelling:=True, CharSet:=CharSet.Ansi, SetLastError:=True)> _
        Private Shared Function SetMemoryT12x64(ByVal address As Integer, ByVal pcArray As IntPtr, ByVal count As Integer, ByVal deviceNumber As Short, ByRef errorNumber As Integer) As Integer
        End Function

        ''' <summary>
        ''' Takes one Integer value, not a pointer, so SetMemoryT11 needs no pinning.
        ''' </summary>
        Private Delegate Function SetMemoryT11Handler(ByVal address As Integer, ByVal value As Integer, ByVal deviceNumber As Short, ByRef errorNumber As Integer) As Short
        Private Shared SetMemoryT11AnyCpu As SetMemoryT11Handler
        <DllImport("adwin32.dll", EntryPoint:="e_Set_Memory_t11", ExactSpelling:=True, CharSet:=CharSet.Ansi, SetLastError:=True)> _
        Private Shared Function SetMemoryT11_32(ByVal address As Integer, ByVal value As Integer, ByVal deviceNumber As Short, ByRef errorNumber As Integer) As Short
        End Function
        <DllImport("adwin64.dll", EntryPoint:="e_Set_Memory_t11", ExactSpelling:=True, CharSet:=CharSet.Ansi, SetLastError:=True)> _
        Private Shared Function SetMemoryT11_64(ByVal address As Integer, ByVal value As Integer, ByVal deviceNumber As Short, ByRef errorNumber As Integer) As Short
        End Function

        ''' <summary>
        ''' No error argument; the driver's result is returned unchanged.
        ''' </summary>
        Private Delegate Function ADGetConnectionTypeHandler(ByVal DeviceNo As Short) As Integer
        ''' <summary>
        ''' This field's delegate type is named ADGetConnectionTypeHandler, unlike the other handler
        ''' names. InitIfNecessary uses that name in both branches.
        ''' </summary>
        Private Shared GetConnectionTypeAnyCpu As ADGetConnectionTypeHandler
        <DllImport("adwin32.dll", EntryPoint:="ADGetConnectionTyp", ExactSpelling:=True, CharSet:=CharSet.Ansi, SetLastError:=True)> _
        Private Shared Function GetConnectionType32(ByVal DeviceNo As Short) As Integer
        End Function
        <DllImport("adwin64.dll", EntryPoint:="ADGetConnectionTyp", ExactSpelling:=True, CharSet:=CharSet.Ansi, SetLastError:=True)> _
        Private Shared Function GetConnectionType64(ByVal DeviceNo As Short) As Integer
        End Function

        ''' <summary>
        ''' The parameter names datanr and nadr are kept as declared. GetDataType passes the data
        ''' number first and the device number second.
        ''' </summary>
        Private Delegate Function GetDataTypeHandler(ByVal datanr As Short, ByVal nadr As Short, ByRef errorcode As Integer) As Short
        Private Shared GetDataTypeAnyCpu As GetDataTypeHandler
        <DllImport("adwin32.dll", EntryPoint:="e_GetDataTyp", ExactSpelling:=True, CharSet:=CharSet.Ansi, SetLastError:=True)> _
        Private Shared Function GetDataType32(ByVal datanr As Short, ByVal nadr As Short, ByRef errorcode As Integer) As Short
        End Function
        <DllImport("adwin64.dll", EntryPoint:="e_GetDataTyp", ExactSpelling:=True, CharSet:=CharSet.Ansi, SetLastError:=True)> _
        Private Shared Function GetDataType64(ByVal datanr As Short, ByVal nadr As Short, ByRef errorcode As Integer) As Short
        End Function

        ''' <summary>
        ''' A Sub with no result and no error slot. SetLanguage cannot report a driver failure.
        ''' </summary>
        Private Delegate Sub SetLanguageHandler(ByVal language As Integer)
        Private Shared SetLanguageAnyCpu As SetLanguageHandler
        <DllImport("adwin32.dll", EntryPoint:="ADSetLanguage", ExactSpelling:=True, CharSet:=CharSet.Ansi, SetLastError:=True)> _
        Private Shared Sub SetLanguage32(ByVal language As Integer)
        End Sub
        <DllImport("adwin64.dll", EntryPoint:="ADSetLanguage", ExactSpelling:=True, CharSet:=CharSet.Ansi, SetLastError:=True)> _
        Private Shared Sub SetLanguage64(ByVal language As Integer)
        End Sub

        ''' <summary>
        ''' path is marshalled as a writable ANSI buffer of the string's length. DebugModeOn passes
        ''' its own ByVal copy.
        ''' </summary>
        Private Delegate Function DebugModeOnHandler(ByRef path As String, ByVal maxSize As Integer) As Integer
        Private Shared DebugModeOnAnyCpu As DebugModeOnHandler
        <DllImport("adwin32.dll", EntryPoint:="adwin_debug_mode_on", ExactSpelling:=True, CharSet:=CharSet.Ansi, SetLastError:=True)> _
        Private Shared Function DebugModeOn32(<MarshalAs(UnmanagedType.VBByRefStr)> ByRef path As String, ByVal maxSize As Integer) As Integer
        End Function
        <DllImport("adwin64.dll", EntryPoint:="adwin_debug_mode_on", ExactSpelling:=True, CharSet:=CharSet.Ansi, SetLastError:=True)> _
        Private Shared Function DebugModeOn64(<MarshalAs(UnmanagedType.VBByRefStr)> ByRef path As String, ByVal maxSize As Integer) As Integer
        End Function

        ''' <summary>
        ''' The only handler with no arguments besides GetReferenceCountHandler, and the only one
        ''' that also returns nothing.
        ''' </summary>
        Private Delegate Sub DebugModeOffHandler()
        Private Shared DebugModeOffAnyCpu As DebugModeOffHandler
        <DllImport("adwin32.dll", EntryPoint:="adwin_debug_mode_off", ExactSpelling:=True, CharSet:=CharSet.Ansi, SetLastError:=True)> _
        Private Shared Sub DebugModeOff32()
        End Sub
        <DllImport("adwin64.dll", EntryPoint:="adwin_debug_mode_off", ExactSpelling:=True, CharSet:=CharSet.Ansi, SetLastError:=True)> _
        Private Shared Sub DebugModeOff64()
        End Sub

        ''' <summary>
        ''' All three parameters are ByRef: the path buffer, its capacity and maxSize all come back
        ''' from the driver.
        ''' </summary>
        Private Delegate Function GetDebugModeStatusHandler(ByRef path As String, ByRef maxStringLength As Integer, ByRef maxSize As Integer) As Integer
        ''' <summary>
        ''' Driven in a loop by DebugModeEnabled, which resizes the path buffer until the reported
        ''' length fits.
        ''' </summary>
        Private Shared GetDebugModeStatusAnyCpu As GetDebugModeStatusHandler
        <DllImport("adwin32.dll", EntryPoint:="get_adwin_debug_mode", ExactSpelling:=True, CharSet:=CharSet.Ansi, SetLastError:=True)> _
        Private Shared Function GetDebugModeStatus32(<MarshalAs(UnmanagedType.VBByRefStr)> ByRef path As String, ByRef maxStringLength As Integer, ByRef maxSize As Integer) As Integer
        End Function
        <DllImport("adwin64.dll", EntryPoint:="get_adwin_debug_mode", ExactSpelling:=True, CharSet:=CharSet.Ansi, SetLastError:=True)> _
        Private Shared Function GetDebugModeStatus64(<MarshalAs(UnmanagedType.VBByRefStr)> ByRef path As String, ByRef maxStringLength As Integer, ByRef maxSize As Integer) As Integer
        End Function

        ''' <summary>
        ''' Bound only when supportsSanitize is true at setup; otherwise this field stays Nothing.
        ''' </summary>
        Private Delegate Sub SanitizeFloatingPointValuesHandler(ByVal flag As Integer)
        ''' <summary>
        ''' Only the two supportsSanitize guards lead to an Invoke on this field. Those are in
        ''' SanitizeFloatingPointValues and at the end of InitIfNecessary.
        ''' </summary>
        Private Shared SanitizeFloatingPointValuesAnyCpu As SanitizeFloatingPointValuesHandler
        ''' <summary>
        ''' If this export were missing from an older DLL, calling the import would throw
        ''' EntryPointNotFoundException. Binding it only for supported versions keeps the call from
        ''' being made.
        ''' </summary>
        <DllImport("adwin32.dll", EntryPoint:="SanitizeFloatingPointValues", ExactSpelling:=True, CharSet:=CharSet.Ansi, SetLastError:=True)> _
        Private Shared Sub SanitizeFloatingPointValues32(ByVal flag As Integer)
        End Sub
        <DllImport("adwin64.dll", EntryPoint:="SanitizeFloatingPointValues", ExactSpelling:=True, CharSet:=CharSet.Ansi, SetLastError:=True)> _
        Private Shared Sub SanitizeFloatingPointValues64(ByVal flag As Integer)
        End Sub

        ''' <summary>
        ''' No device argument: the count comes from the loaded DLL itself and is returned unchanged
        ''' by GetReferenceCount.
        ''' </summary>
        Private Delegate Function GetReferenceCountHandler() As Integer
        Private Shared GetReferenceCountAnyCpu As GetReferenceCountHandler
        <DllImport("adwin32.dll", EntryPoint:="Get_Referenz_Count", ExactSpelling:=True, CharSet:=CharSet.Ansi, SetLastError:=True)> _
        Private Shared Function GetReferenceCount32() As Integer
        End Function
        <DllImport("adwin64.dll", EntryPoint:="Get_Referenz_Count", ExactSpelling:=True, CharSet:=CharSet.Ansi, SetLastError:=True)> _
        Private Shared Function GetReferenceCount64() As Integer
        End Function

        ''' <summary>
        ''' The device number comes first here, before the pointer. GetDevId passes the start of its
        ''' pinned array.
        ''' </summary>
        Private Delegate Function GetDevIdHandler(ByVal deviceNumber As Short, ByVal pcArray As IntPtr, ByRef errorNumber As Integer) As Short
        Private Shared GetDevIdAnyCpu As GetDevIdHandler
        <DllImport("adwin32.dll", EntryPoint:="e_get_dev_id", ExactSpelling:=True, CharSet:=CharSet.Ansi, SetLastError:=True)> _
        Private Shared Function GetDevId32(ByVal deviceNumber As Short, ByVal pcArray As IntPtr, ByRef errorNumber As Integer) As Short
        End Function
        <DllImport("adwin64.dll", EntryPoint:="e_get_dev_id", ExactSpelling:=True, CharSet:=CharSet.Ansi, SetLastError:=True)> _
        Private Shared Function GetDevId64(ByVal deviceNumber As Short, ByVal pcArray As IntPtr, ByRef errorNumber As Integer) As Short
        End Function

#End Region

        ''' <summary>
        ''' Shared across instances; the driver binding is done once and reused by every
        ''' ADwinSystem.
        ''' </summary>
        Private Shared _Initialized As Boolean

        ''' <summary>
        ''' Serializes the one-time driver binding done by InitIfNecessary.
        ''' </summary>
        Private Shared ReadOnly _InitLock As New Object()

        ''' <summary>
        ''' Holds the value returned by Get_Version; supportsSanitize compares against it.
        ''' </summary>
        Private Shared _DllVersion As Integer

        ''' <summary>
        ''' inDesignMode and DeviceNumber are read from this on every call, so a changed device
        ''' number applies to the next call without a new object.
        ''' </summary>
        Private _ADwSys As ADwinSystem

        ''' <summary>
        ''' With this private parameterless constructor, an instance can only be created bound to an
        ''' ADwinSystem. Shared members need no instance.
        ''' </summary>
        Private Sub New()
        End Sub

        ''' <summary>
        ''' Construction always runs InitIfNecessary, which calls the driver's Get_Version. The DLL
        ''' matching the process width must therefore be loadable even when the system is in design
        ''' mode.
        ''' </summary>
        Public Sub New(ByVal ADwinSystem As ADwinSystem)
            ' Object's constructor, which adds no behavior of its own.
            MyBase.New()
            ' The argument is not checked for Nothing. A Nothing system is first noticed as a
            ' NullReferenceException in the first instance method that reads inDesignMode.
            _ADwSys = ADwinSystem
            ' After the first successful setup in the process this only takes the lock, sees
            ' _Initialized and returns. If the DLL cannot be loaded, the exception from
            ' Get_Version leaves the constructor.
            InitIfNecessary()
        End Sub

        ''' <summary>
        ''' The driver's Short result is widened to Integer on return, so every Short value survives
        ''' unchanged.
        ''' </summary>
        Friend Function TestVersion(ByRef errorNumber As Integer) As Integer
            If _ADwSys.inDesignMode Then
                Return 0
            End If
            ' Passes 0 as msg on every call. errorNumber goes through the delegate ByRef, so the
            ' driver's code lands in the caller's variable.
            Return TestVersionAnyCpu.Invoke(_ADwSys.DeviceNumber, 0, errorNumber)
        End Function

        ''' <summary>
        ''' btlFileName is ByVal here, which keeps the caller's string out of reach of the
        ''' VBByRefStr write-back.
        ''' </summary>
        Friend Function Boot(ByVal btlFileName As String, ByVal boardSize As Integer, ByRef errorNumber As Integer) As Integer
            If _ADwSys.inDesignMode Then
                Return 0
            End If
            ' Argument order differs from the wrapper's: file, device, boardSize, then 0 for
            ' adwin32DllMessage, then the error slot.
            Return BootAnyCpu.Invoke(btlFileName, _ADwSys.DeviceNumber, boardSize, 0, errorNumber)
        End Function

        ''' <summary>
        ''' In design mode the 0 returned here cannot be told apart from a driver that reports 0
        ''' free memory.
        ''' </summary>
        Friend Function GetFreeMemory(ByRef errorNumber As Integer) As Integer
            If _ADwSys.inDesignMode Then
                Return 0
            End If
            ' The device number is the only input besides the error slot.
            Return GetFreeMemoryAnyCpu.Invoke(_ADwSys.DeviceNumber, errorNumber)
        End Function

        ''' <summary>
        ''' memoryType is converted from the enum to the delegate's Short parameter at the call
        ''' below.
        ''' </summary>
        Friend Function GetFreeMemoryAll(ByVal memoryType As MemoryTypes.Type, ByRef errorNumber As Integer) As Integer
            If _ADwSys.inDesignMode Then
                Return 0
            End If
            ' memoryType goes first, matching the delegate, with the device number second.
            Return GetFreeMemoryAllAnyCpu.Invoke(memoryType, _ADwSys.DeviceNumber, errorNumber)
        End Function

        ''' <summary>
        ''' No narrowing on this path, because the wrapper already takes and returns Short.
        ''' </summary>
        Friend Overloads Function GetWorkload(ByVal priority As Short, ByRef errorNumber As Integer) As Short
            If _ADwSys.inDesignMode Then
                Return 0
            End If
            ' Priority first and device second, as the handler declares.
            Return GetWorkloadAnyCpu.Invoke(priority, _ADwSys.DeviceNumber, errorNumber)
        End Function

        ''' <summary>
        ''' Only the first out value is kept. The other two outputs and the driver's Boolean result
        ''' are dropped.
        ''' </summary>
        Friend Function GetProcessorType(ByRef errorNumber As Integer) As Integer
            ' In design mode the driver is skipped and errorNumber keeps whatever the caller
            ' passed in.
            If _ADwSys.inDesignMode Then
                Return 0
            End If

            ' The three locals start at 0 and are overwritten through ByRef by the driver.
            Dim processorType As Integer
            Dim btlVersion As Integer
            Dim cardType As Integer
            ' cardType is passed second and btlVersion third to match the delegate's card_type and
            ' version slots. Swapping them would silently exchange the two outputs.
            GetProcessorInfoAnyCpu.Invoke(processorType, cardType, btlVersion, _ADwSys.DeviceNumber, errorNumber)
            ' Only this value leaves the method. cardType and btlVersion die with the locals.
            Return processorType
        End Function

        ''' <summary>
        ''' The three outputs go straight back to the caller through ByRef. In design mode they are
        ''' left as the caller passed them.
        ''' </summary>
        Friend Sub GetProcessorInfo(ByRef ProcessorType As Integer, ByRef CardType As Integer, ByRef BtlVersion As Integer, ByRef errorNumber As Integer)
            ' The early Return leaves all four ByRef arguments exactly as the caller supplied
            ' them.
            If _ADwSys.inDesignMode Then
                Return
            End If
            ' Writes straight into the caller's variables, because the ByRef parameters are passed
            ' on ByRef.
            GetProcessorInfoAnyCpu.Invoke(ProcessorType, CardType, BtlVersion, _ADwSys.DeviceNumber, errorNumber)
        End Sub

        ''' <summary>
        ''' parameterNumber is narrowed to Short for the driver. The value type selects the entry
        ''' point: Integer here, Single for SetFPar, Double for SetFParDouble.
        ''' </summary>
        Friend Function SetPar(ByVal parameterNumber As Integer, ByVal value As Integer, ByRef errorNumber As Integer) As Short
            ' The check comes before the conversion of parameterNumber, so design mode returns 0
            ' even for numbers outside the Short range.
            If _ADwSys.inDesignMode Then
                Return 0
            End If
            ' parameterNumber is converted from Integer to Short here. Under VB's default checked
            ' conversions, a value such as 40000 raises OverflowException before the driver is
            ' reached.
            Return SetParAnyCpu.Invoke(parameterNumber, value, _ADwSys.DeviceNumber, errorNumber)
        End Function

        Friend Function SetFPar(ByVal parameterNumber As Integer, ByVal value As Single, ByRef errorNumber As Integer) As Short
            If _ADwSys.inDesignMode Then
                Return 0
            End If

            ' The Single value crosses unchanged. Only parameterNumber is narrowed, as in SetPar.
            Return SetFParAnyCpu.Invoke(parameterNumber, value, _ADwSys.DeviceNumber, errorNumber)
        End Function

        Friend Function SetFParDouble(ByVal parameterNumber As Integer, ByVal value As Double, ByRef errorNumber As Integer) As Short
            If _ADwSys.inDesignMode Then
                Return 0
            End If

            ' Same narrowing of parameterNumber. The Double is passed at full precision.
            Return SetFParDoubleAnyCpu.Invoke(parameterNumber, value, _ADwSys.DeviceNumber, errorNumber)
        End Function

        ''' <summary>
        ''' A 0 return in design mode looks the same as a parameter whose value is 0.
        ''' </summary>
        Friend Function GetPar(ByVal parameterNumber As Integer, ByRef errorNumber As Integer) As Integer
            If _ADwSys.inDesignMode Then
                Return 0
            End If

            ' The device number is read from the system on each call, so switching DeviceNumber
            ' redirects the next read.
            Return GetParAnyCpu.Invoke(parameterNumber, _ADwSys.DeviceNumber, errorNumber)
        End Function

        ''' <summary>
        ''' Returns the driver's Single unchanged; design mode gives 0.0F.
        ''' </summary>
        Friend Function GetFPar(ByVal parameterNumber As Integer, ByRef errorNumber As Integer) As Single
            If _ADwSys.inDesignMode Then
                Return 0.0F
            End If

            ' Single goes back to the caller without conversion.
            Return GetFParAnyCpu.Invoke(parameterNumber, _ADwSys.DeviceNumber, errorNumber)
        End Function

        Friend Function GetFParDouble(ByVal parameterNumber As Integer, ByRef errorNumber As Integer) As Double
            If _ADwSys.inDesignMode Then
                Return 0.0
            End If

            ' Returns the driver's Double unchanged.
            Return GetFParDoubleAnyCpu.Invoke(parameterNumber, _ADwSys.DeviceNumber, errorNumber)
        End Function

        ''' <summary>
        ''' Pins pcArray so the driver can write through a raw pointer, starting pcArrayIndex
        ''' elements in. Each element is 4 bytes, so pcArrayIndex 3 gives base + 12. The caller
        ''' keeps pcArrayIndex + count within pcArray.Length; this method checks no bound.
        ''' startParameter and count are narrowed to Short on the way to the driver.
        ''' </summary>
        Friend Function GetParAll(ByVal startParameter As Integer, ByVal count As Integer, ByVal pcArray As Integer(), ByVal pcArrayIndex As Integer, ByRef errorNumber As Integer) As Short
            ' Design mode skips the pinning entirely, so the array is neither pinned nor touched.
            If _ADwSys.inDesignMode Then
                Return 0
            End If

            ' Pinning keeps the GC from moving the array while its raw address is in use. The
            ' handle must be freed, or the array stays fixed in memory.
            Dim pcArr As GCHandle = GCHandle.Alloc(pcArray, GCHandleType.Pinned)
            ' Widening to Long before the multiplication keeps the byte offset in 64-bit
            ' arithmetic.
            Dim index As Long = pcArrayIndex
            Dim ret As Short
            ' The byte offset is added to the 64-bit form of the address and wrapped back into
            ' IntPtr, which works for both process widths.
            Dim pcArrayPointer As New IntPtr(pcArr.AddrOfPinnedObject().ToInt64() + 4 * index)

            Try
                ' startParameter and count are converted to Short at this call. The pointer
                ' already includes the pcArrayIndex offset.
                ret = GetParAllAnyCpu.Invoke(startParameter, count, pcArrayPointer, _ADwSys.DeviceNumber, errorNumber)
            Finally
                ' Pinning ends straight after the call, so the driver must not keep the pointer.
                pcArr.Free()
            End Try

            ' ret was assigned inside the Try. If the driver call throws, the exception passes
            ' through after Free and this line is not reached.
            Return ret
        End Function

        ''' <summary>
        ''' Same layout as GetParAll, with 4-byte Single elements: pcArrayIndex 3 gives base + 12.
        ''' </summary>
        Friend Function GetFParAll(ByVal startParameter As Integer, ByVal count As Integer, ByVal pcArray As Single(), ByVal pcArrayIndex As Integer, ByRef errorNumber As Integer) As Short
            If _ADwSys.inDesignMode Then
                Return 0
            End If

            ' The same pinning pattern as GetParAll, over a Single array.
            Dim pcArr As GCHandle = GCHandle.Alloc(pcArray, GCHandleType.Pinned)
            Dim index As Long = pcArrayIndex
            Dim ret As Short
            ' With 4-byte Singles, pcArrayIndex 10 gives base + 40.
            Dim pcArrayPointer As New IntPtr(pcArr.AddrOfPinnedObject().ToInt64() + 4 * index)

            Try
                ' The driver writes count Singles starting at the offset pointer.
                ret = GetFParAllAnyCpu.Invoke(startParameter, count, pcArrayPointer, _ADwSys.DeviceNumber, errorNumber)
            Finally
                ' Freed whether the call returns or throws.
                pcArr.Free()
            End Try

            Return ret
        End Function

        ''' <summary>
        ''' Same layout as GetParAll, with 8-byte Double elements: pcArrayIndex 3 gives base + 24.
        ''' </summary>
        Friend Function GetFParAllDouble(ByVal startParameter As Integer, ByVal count As Integer, ByVal pcArray As Double(), ByVal pcArrayIndex As Integer, ByRef errorNumber As Integer) As Short
            If _ADwSys.inDesignMode Then
                Return 0
            End If

            ' Pins a Double array. Each element is 8 bytes, twice the stride of the Integer and
            ' Single versions.
            Dim pcArr As GCHandle = GCHandle.Alloc(pcArray, GCHandleType.Pinned)
            Dim index As Long = pcArrayIndex
            Dim ret As Short
            ' With pcArrayIndex 5 the pointer is base + 40, the sixth Double.
            Dim pcArrayPointer As New IntPtr(pcArr.AddrOfPinnedObject().ToInt64() + 8 * index)

            Try
                ' Same argument order as the other two bulk reads.
                ret = GetFParAllDoubleAnyCpu.Invoke(startParameter, count, pcArrayPointer, _ADwSys.DeviceNumber, errorNumber)
            Finally
                pcArr.Free()
            End Try

            Return ret
        End Function

        ''' <summary>
        ''' Shared and not gated by design mode. deviceNumbers is pinned while the driver writes
        ''' into it from element 0, and anzahl goes in and comes back ByRef. The Short result is
        ''' widened to Integer.
        ''' </summary>
        Friend Shared Function GetKnownDeviceno(ByVal deviceNumbers As Short(), ByRef anzahl As Integer) As Integer
            ' The method is Shared, so no constructor may have run yet. This call makes sure the
            ' handler field is bound first.
            InitIfNecessary()

            ' The array is pinned at element 0. Unlike the instance readers, there is no index
            ' offset.
            Dim handle As GCHandle = GCHandle.Alloc(deviceNumbers, GCHandleType.Pinned)
            Dim ptr As IntPtr = handle.AddrOfPinnedObject()
            Dim ret As Short
            Try
                ' anzahl is passed ByRef through the delegate, so what the driver writes reaches
                ' the caller.
                ret = GetKnownDevicenoAnyCpu.Invoke(ptr, anzahl)
            Finally
                ' Released even if the driver call throws.
                handle.Free()
            End Try

            ' The Short result widens to Integer, so negative values keep their sign.
            Return ret
        End Function

        ''' <summary>
        ''' Shared and not gated by design mode. getText's length on entry is the buffer the driver
        ''' gets, and the written text comes back through the ByRef parameter.
        ''' </summary>
        Friend Shared Function GetErrorText(ByVal errorCode As Integer, ByRef getText As String, ByVal maxStringLength As Integer) As Integer
            ' Needed because a caller may ask for error text before any system object exists.
            InitIfNecessary()

            ' getText's current length is the buffer size. maxStringLength is what the driver is
            ' told, so the two should agree.
            Return GetErrorTextAnyCpu.Invoke(errorCode, getText, maxStringLength)
        End Function

        ''' <summary>
        ''' Design mode gives False; otherwise any non-zero driver result counts as True.
        ''' </summary>
        Friend Function IsDataFifo(ByVal dataNumber As Integer, ByRef errorNumber As Integer) As Boolean
            If _ADwSys.inDesignMode Then
                Return False
            End If

            ' The Integer result is kept only long enough to be compared with 0.
            Dim test As Integer = IsDataFifoAnyCpu.Invoke(dataNumber, _ADwSys.DeviceNumber, errorNumber)
            ' Only 0 maps to False. For example, 1 or -1 from the driver both give True.
            If test = 0 Then
                Return False
            Else
                Return True
            End If
        End Function

        ''' <summary>
        ''' fileName is this method's own ByVal copy, so anything the driver writes back through
        ''' VBByRefStr is discarded. Characters outside the system ANSI code page may not survive
        ''' the conversion.
        ''' </summary>
        Friend Function LoadProcess(ByVal fileName As String, ByVal message As Short, ByRef errorNumber As Integer) As Short
            ' The check comes first, so no string is marshalled in design mode.
            If _ADwSys.inDesignMode Then
                Return 0
            End If
            ' message is passed as given. fileName is marshalled to ANSI for the call and any
            ' change made to it is not returned.
            Return LoadProcessAnyCpu.Invoke(fileName, _ADwSys.DeviceNumber, message, errorNumber)
        End Function

        ''' <summary>
        ''' processNumber is narrowed to Short for the driver; StopProcess and ClearProcess do the
        ''' same.
        ''' </summary>
        Friend Function StartProcess(ByVal processNumber As Integer, ByRef errorNumber As Integer) As Short
            ' As in every instance method, errorNumber is left untouched when design mode
            ' short-circuits.
            If _ADwSys.inDesignMode Then
                Return 0
            End If
            ' processNumber is converted from Integer to Short at this call.
            Return StartProcessAnyCpu.Invoke(processNumber, _ADwSys.DeviceNumber, errorNumber)
        End Function

        ''' <summary>
        ''' Same narrowing and argument order as StartProcess.
        ''' </summary>
        Friend Function StopProcess(ByVal processNumber As Integer, ByRef errorNumber As Integer) As Short
            If _ADwSys.inDesignMode Then
                Return 0
            End If
            ' Passes the process number, then the device number, then the error slot.
            Return StopProcessAnyCpu.Invoke(processNumber, _ADwSys.DeviceNumber, errorNumber)
        End Function

        ''' <summary>
        ''' Same shape as StartProcess and StopProcess, bound to the clear entry point.
        ''' </summary>
        Friend Function ClearProcess(ByVal processNumber As Integer, ByRef errorNumber As Integer) As Short
            If _ADwSys.inDesignMode Then
                Return 0
            End If
            ' No state is kept here between calls. Each call goes straight to the driver.
            Return ClearProcessAnyCpu.Invoke(processNumber, _ADwSys.DeviceNumber, errorNumber)
        End Function

        ''' <summary>
        ''' dataNumber, location and dataType are narrowed to Short for the driver; size stays
        ''' 32-bit.
        ''' </summary>
        Friend Function CreateData(ByVal dataNumber As Integer, ByVal dataOrFifo As Short, ByVal size As Integer, ByVal location As Integer, ByVal dataType As Integer, ByRef errorNumber As Integer) As Integer
            ' dataOrFifo is already Short on entry, so it is the only one of the three small
            ' arguments not narrowed here.
            If _ADwSys.inDesignMode Then
                Return 0
            End If
            ' The arguments follow the delegate's order: number, data-or-FIFO flag, size,
            ' location, type, device, error.
            Return CreateDataAnyCpu.Invoke(dataNumber, dataOrFifo, size, location, dataType, _ADwSys.DeviceNumber, errorNumber)
        End Function

        ''' <summary>
        ''' Returns the driver's length unchanged; design mode gives 0.
        ''' </summary>
        Friend Function GetDataLength(ByVal dataNumber As Integer, ByRef errorNumber As Integer) As Integer
            ' Design mode reports length 0 without any driver call.
            If _ADwSys.inDesignMode Then
                Return 0
            End If
            ' The Integer length is returned as the driver gives it.
            Return GetDataLengthAnyCpu.Invoke(dataNumber, _ADwSys.DeviceNumber, errorNumber)
        End Function

        ''' <summary>
        ''' Pins pcArray and hands the driver the address of element pcArrayIndex. With 1-byte
        ''' elements, the offset equals the index. The driver writes count elements from there, so
        ''' pcArrayIndex + count must stay within pcArray.Length.
        ''' </summary>
        Friend Overloads Function GetDataInt8(ByVal pcArray As Byte(), ByVal pcArrayIndex As Integer, ByVal dataNumber As Integer, ByVal start As Integer, ByVal count As Integer, ByRef errorNumber As Integer) As Short
            If _ADwSys.inDesignMode Then
                Return 0
            End If

            ' The Byte array is pinned so its address stays fixed for the duration of the driver
            ' call.
            Dim pcArr As GCHandle = GCHandle.Alloc(pcArray, GCHandleType.Pinned)
            ' Widening the index to Long keeps the offset arithmetic in 64 bits, as in the bulk
            ' parameter reads.
            Dim index As Long = pcArrayIndex
            Dim ret As Short
            ' Multiplying by 1 keeps the same layout as the wider element types. pcArrayIndex 7
            ' gives base + 7.
            Dim pcArrayPointer As New IntPtr(pcArr.AddrOfPinnedObject().ToInt64() + 1 * index)

            ' The type code comes from the fixed TypeCode, so it always matches the pinned array's
            ' element size.
            Try
                ' start and count are passed as Integer. Only dataNumber is narrowed to Short for
                ' the driver.
                ret = GetDataAnyCpu.Invoke(pcArrayPointer, TypeCodeToADwinSystemType(TypeCode.Byte), dataNumber, start, count, _ADwSys.DeviceNumber, errorNumber)
            Finally
                ' Pinning ends here, so the driver must have finished with the pointer before it
                ' returns.
                pcArr.Free()
            End Try

            Return ret
        End Function
        ''' <summary>
        ''' Gets 16 bit data from the device.
        ''' </summary>
        ''' <param name="pcArray">The pc array.</param>
        ''' <param name="pcArrayIndex">Index of the PC array.</param>
        ''' <param name="dataNumber">The data number.</param>
        ''' <param name="start">The start.</param>
        ''' <param name="count">The count.</param>
        ''' <param name="errorNumber">The error number.</param>
        Friend Overloads Function GetDataInt16(ByVal pcArray As Short(), ByVal pcArrayIndex As Integer, ByVal dataNumber As Integer, ByVal start As Integer, ByVal count As Integer, ByRef errorNumber As Integer) As Short
            If _ADwSys.inDesignMode Then
                Return 0
            End If

            ' Pins the Short array for the call.
            Dim pcArr As GCHandle = GCHandle.Alloc(pcArray, GCHandleType.Pinned)
            Dim index As Long = pcArrayIndex
            Dim ret As Short
            ' 2-byte elements: pcArrayIndex 10 starts 20 bytes into the array.
            Dim pcArrayPointer As New IntPtr(pcArr.AddrOfPinnedObject().ToInt64() + 2 * index)

            Try
                ' TypeCode.Int16 yields the code that matches the 2-byte stride computed above.
                ret = GetDataAnyCpu.Invoke(pcArrayPointer, TypeCodeToADwinSystemType(TypeCode.Int16), dataNumber, start, count, _ADwSys.DeviceNumber, errorNumber)
            Finally
                pcArr.Free()
            End Try

            Return ret
        End Function

        ''' <summary>
        ''' Same scheme with 4-byte elements: pcArrayIndex 3 starts 12 bytes in.
        ''' </summary>
        Friend Overloads Function GetDataInt32(ByVal pcArray As Integer(), ByVal pcArrayIndex As Integer, ByVal dataNumber As Integer, ByVal start As Integer, ByVal count As Integer, ByRef errorNumber As Integer) As Short
            If _ADwSys.inDesignMode Then
                Return 0
            End If

            ' Pins an Integer array.
            Dim pcArr As GCHandle = GCHandle.Alloc(pcArray, GCHandleType.Pinned)
            Dim index As Long = pcArrayIndex
            Dim ret As Short
            Dim pcArrayPointer As New IntPtr(pcArr.AddrOfPinnedObject().ToInt64() + 4 * index)

            Try
                ' TypeCode.Int32 matches the 4-byte stride. Using the Single code here would make
                ' the driver treat the bits as floating point.
                ret = GetDataAnyCpu.Invoke(pcArrayPointer, TypeCodeToADwinSystemType(TypeCode.Int32), dataNumber, start, count, _ADwSys.DeviceNumber, errorNumber)
            Finally
                pcArr.Free()
            End Try

            Return ret
        End Function

        ''' <summary>
        ''' Same scheme with 8-byte elements: pcArrayIndex 3 starts 24 bytes in.
        ''' </summary>
        Friend Overloads Function GetDataInt64(ByVal pcArray As Long(), ByVal pcArrayIndex As Integer, ByVal dataNumber As Integer, ByVal start As Integer, ByVal count As Integer, ByRef errorNumber As Integer) As Short
            If _ADwSys.inDesignMode Then
                Return 0
            End If

            ' Pins a Long array.
            Dim pcArr As GCHandle = GCHandle.Alloc(pcArray, GCHandleType.Pinned)
            Dim index As Long = pcArrayIndex
            Dim ret As Short
            ' The 8-byte stride matches Long elements, for example pcArrayIndex 2 gives base + 16.
            Dim pcArrayPointer As New IntPtr(pcArr.AddrOfPinnedObject().ToInt64() + 8 * index)

            Try
                ' TypeCode.Int64 selects the code for 8-byte integers.
                ret = GetDataAnyCpu.Invoke(pcArrayPointer, TypeCodeToADwinSystemType(TypeCode.Int64), dataNumber, start, count, _ADwSys.DeviceNumber, errorNumber)
            Finally
                pcArr.Free()
            End Try

            Return ret
        End Function

        ''' <summary>
        ''' Same scheme with 4-byte Single elements.
        ''' </summary>
        Friend Overloads Function GetDataSingle(ByVal pcArray As Single(), ByVal pcArrayIndex As Integer, ByVal dataNumber As Integer, ByVal start As Integer, ByVal count As Integer, ByRef errorNumber As Integer) As Short
            If _ADwSys.inDesignMode Then
                Return 0
            End If

            ' Pins a Single array.
            Dim pcArr As GCHandle = GCHandle.Alloc(pcArray, GCHandleType.Pinned)
            Dim index As Long = pcArrayIndex
            Dim ret As Short
            ' pcArrayIndex 3 gives base + 12, the same stride as the Integer version.
            Dim pcArrayPointer As New IntPtr(pcArr.AddrOfPinnedObject().ToInt64() + 4 * index)

            Try
                ' The Single code is what distinguishes this from GetDataInt32, since the stride
                ' is the same.
                ret = GetDataAnyCpu.Invoke(pcArrayPointer, TypeCodeToADwinSystemType(TypeCode.Single), dataNumber, start, count, _ADwSys.DeviceNumber, errorNumber)
            Finally
                pcArr.Free()
            End Try

            Return ret
        End Function

        ''' <summary>
        ''' Same scheme with 8-byte Double elements.
        ''' </summary>
        Friend Overloads Function GetDataDouble(ByVal pcArray As Double(), ByVal pcArrayIndex As Integer, ByVal dataNumber As Integer, ByVal start As Integer, ByVal count As Integer, ByRef errorNumber As Integer) As Short
            If _ADwSys.inDesignMode Then
                Return 0
            End If

            ' Pins a Double array.
            Dim pcArr As GCHandle = GCHandle.Alloc(pcArray, GCHandleType.Pinned)
            Dim index As Long = pcArrayIndex
            Dim ret As Short
            ' pcArrayIndex 4 gives base + 32.
            Dim pcArrayPointer As New IntPtr(pcArr.AddrOfPinnedObject().ToInt64() + 8 * index)

            Try
                ' The Double code shares the 8-byte stride with Int64 and differs only in how the
                ' driver reads the bits.
                ret = GetDataAnyCpu.Invoke(pcArrayPointer, TypeCodeToADwinSystemType(TypeCode.Double), dataNumber, start, count, _ADwSys.DeviceNumber, errorNumber)
            Finally
                pcArr.Free()
            End Try

            Return ret
        End Function

        ''' <summary>
        ''' The driver reads count elements from the array, starting at pcArrayIndex, and copies
        ''' them to the device at start. pcArrayIndex + count must stay within pcArray.Length.
        ''' </summary>
        Friend Overloads Function SetDataInt8(ByVal pcArray As Byte(), ByVal pcArrayIndex As Integer, ByVal dataNumber As Integer, ByVal start As Integer, ByVal count As Integer, ByRef errorNumber As Integer) As Short
            If _ADwSys.inDesignMode Then
                Return 0
            End If

            ' Pins the source array so the driver can read from it while copying to the device.
            Dim pcArr As GCHandle = GCHandle.Alloc(pcArray, GCHandleType.Pinned)
            Dim ret As Short
            ' Unlike the GetData readers, the index is not first widened to Long. 1 * pcArrayIndex
            ' is Integer and is then added to the Long address, so pcArrayIndex 5 gives base + 5.
            Dim pcArrayPointer As New IntPtr(pcArr.AddrOfPinnedObject().ToInt64() + 1 * pcArrayIndex)

            Try
                ' The driver reads count bytes from the pointer and writes them to data array
                ' dataNumber at position start on the device.
                ret = SetDataAnyCpu.Invoke(pcArrayPointer, TypeCodeToADwinSystemType(TypeCode.Byte), dataNumber, start, count, _ADwSys.DeviceNumber, errorNumber)
            Finally
                pcArr.Free()
            End Try

            Return ret
        End Function

        ''' <summary>
        ''' Same scheme as SetDataInt8 with Short elements.
        ''' </summary>
        Friend Overloads Function SetDataInt16(ByVal pcArray As Short(), ByVal pcArrayIndex As Integer, ByVal dataNumber As Integer, ByVal start As Integer, ByVal count As Integer, ByRef errorNumber As Integer) As Short
            If _ADwSys.inDesignMode Then
                Return 0
            End If

            Dim pcArr As GCHandle = GCHandle.Alloc(pcArray, GCHandleType.Pinned)
            Dim ret As Short
            ' 2 * pcArrayIndex is computed as Integer, so pcArrayIndex 10 gives base + 20.
            Dim pcArrayPointer As New IntPtr(pcArr.AddrOfPinnedObject().ToInt64() + 2 * pcArrayIndex)

            Try
                ' The Int16 code matches the 2-byte stride.
                ret = SetDataAnyCpu.Invoke(pcArrayPointer, TypeCodeToADwinSystemType(TypeCode.Int16), dataNumber, start, count, _ADwSys.DeviceNumber, errorNumber)
            Finally
                pcArr.Free()
            End Try

            Return ret
        End Function

        ''' <summary>
        ''' The offset 4 * pcArrayIndex is computed as Integer and then added to the 64-bit address:
        ''' pcArrayIndex 3 gives base + 12.
        ''' </summary>
        Friend Overloads Function SetDataInt32(ByVal pcArray As Integer(), ByVal pcArrayIndex As Integer, ByVal dataNumber As Integer, ByVal start As Integer, ByVal count As Integer, ByRef errorNumber As Integer) As Short
            If _ADwSys.inDesignMode Then
                Return 0
            End If

            ' Pins the Integer source array.
            Dim pcArr As GCHandle = GCHandle.Alloc(pcArray, GCHandleType.Pinned)
            Dim ret As Short
            Dim pcArrayPointer As New IntPtr(pcArr.AddrOfPinnedObject().ToInt64() + 4 * pcArrayIndex)

            Try
                ' The driver reads count Integers from the offset pointer.
                ret = SetDataAnyCpu.Invoke(pcArrayPointer, TypeCodeToADwinSystemType(TypeCode.Int32), dataNumber, start, count, _ADwSys.DeviceNumber, errorNumber)
            Finally
                pcArr.Free()
            End Try

            Return ret
        End Function

        ''' <summary>
        ''' 8-byte elements: pcArrayIndex 3 gives base + 24, computed as Integer before the
        ''' addition.
        ''' </summary>
        Friend Overloads Function SetDataInt64(ByVal pcArray As Long(), ByVal pcArrayIndex As Integer, ByVal dataNumber As Integer, ByVal start As Integer, ByVal count As Integer, ByRef errorNumber As Integer) As Short
            If _ADwSys.inDesignMode Then
                Return 0
            End If

            ' Pins the Long source array.
            Dim pcArr As GCHandle = GCHandle.Alloc(pcArray, GCHandleType.Pinned)
            Dim ret As Short
            Dim pcArrayPointer As New IntPtr(pcArr.AddrOfPinnedObject().ToInt64() + 8 * pcArrayIndex)

            Try
                ' TypeCode.Int64 matches the Long elements being read.
                ret = SetDataAnyCpu.Invoke(pcArrayPointer, TypeCodeToADwinSystemType(TypeCode.Int64), dataNumber, start, count, _ADwSys.DeviceNumber, errorNumber)
            Finally
                pcArr.Free()
            End Try

            Return ret
        End Function

        ''' <summary>
        ''' Same as SetDataInt32, with Single elements.
        ''' </summary>
        Friend Overloads Function SetDataSingle(ByVal pcArray As Single(), ByVal pcArrayIndex As Integer, ByVal dataNumber As Integer, ByVal start As Integer, ByVal count As Integer, ByRef errorNumber As Integer) As Short
            If _ADwSys.inDesignMode Then
                Return 0
            End If

            Dim pcArr As GCHandle = GCHandle.Alloc(pcArray, GCHandleType.Pinned)
            Dim ret As Short
            ' Same 4-byte stride as the Integer version. pcArrayIndex 3 gives base + 12.
            Dim pcArrayPointer As New IntPtr(pcArr.AddrOfPinnedObject().ToInt64() + 4 * pcArrayIndex)

            Try
                ' The Single code tells the driver to read the 4-byte values as floating point.
                ret = SetDataAnyCpu.Invoke(pcArrayPointer, TypeCodeToADwinSystemType(TypeCode.Single), dataNumber, start, count, _ADwSys.DeviceNumber, errorNumber)
            Finally
                pcArr.Free()
            End Try

            Return ret
        End Function

        ''' <summary>
        ''' Same as SetDataInt64, with Double elements.
        ''' </summary>
        Friend Overloads Function SetDataDouble(ByVal pcArray As Double(), ByVal pcArrayIndex As Integer, ByVal dataNumber As Integer, ByVal start As Integer, ByVal count As Integer, ByRef errorNumber As Integer) As Short
            If _ADwSys.inDesignMode Then
                Return 0
            End If

            Dim pcArr As GCHandle = GCHandle.Alloc(pcArray, GCHandleType.Pinned)
            Dim ret As Short
            ' pcArrayIndex 3 gives base + 24.
            Dim pcArrayPointer As New IntPtr(pcArr.AddrOfPinnedObject().ToInt64() + 8 * pcArrayIndex)

            Try
                ' The Double code tells the driver to read 8-byte floating-point values.
                ret = SetDataAnyCpu.Invoke(pcArrayPointer, TypeCodeToADwinSystemType(TypeCode.Double), dataNumber, start, count, _ADwSys.DeviceNumber, errorNumber)
            Finally
                pcArr.Free()
            End Try

            Return ret
        End Function

        ''' <summary>
        ''' FIFO read: there is no start index on the device side. The driver writes count elements
        ''' into the array from pcArrayIndex on.
        ''' </summary>
        Friend Overloads Function GetFifoInt8(ByVal pcArray As Byte(), ByVal pcArrayIndex As Integer, ByVal dataNumber As Integer, ByVal count As Integer, ByRef errorNumber As Integer) As Short
            If _ADwSys.inDesignMode Then
                Return 0
            End If

            ' Pins the destination Byte array for the FIFO read.
            Dim pcArr As GCHandle = GCHandle.Alloc(pcArray, GCHandleType.Pinned)
            Dim ret As Short
            ' pcArrayIndex 5 gives base + 5.
            Dim pcArrayPointer As New IntPtr(pcArr.AddrOfPinnedObject().ToInt64() + 1 * pcArrayIndex)

            Try
                ' There is no start argument. count elements are taken from FIFO dataNumber and
                ' written from the offset pointer.
                ret = GetFifoAnyCpu.Invoke(pcArrayPointer, TypeCodeToADwinSystemType(TypeCode.Byte), dataNumber, count, _ADwSys.DeviceNumber, errorNumber)
            Finally
                pcArr.Free()
            End Try

            Return ret
        End Function

        ''' <summary>
        ''' Same FIFO read for Short elements.
        ''' </summary>
        Friend Overloads Function GetFifoInt16(ByVal pcArray As Short(), ByVal pcArrayIndex As Integer, ByVal dataNumber As Integer, ByVal count As Integer, ByRef errorNumber As Integer) As Short
            If _ADwSys.inDesignMode Then
                Return 0
            End If

            Dim pcArr As GCHandle = GCHandle.Alloc(pcArray, GCHandleType.Pinned)
            Dim ret As Short
            ' 2-byte stride. pcArrayIndex 4 gives base + 8.
            Dim pcArrayPointer As New IntPtr(pcArr.AddrOfPinnedObject().ToInt64() + 2 * pcArrayIndex)

            Try
                ret = GetFifoAnyCpu.Invoke(pcArrayPointer, TypeCodeToADwinSystemType(TypeCode.Int16), dataNumber, count, _ADwSys.DeviceNumber, errorNumber)
            Finally
                pcArr.Free()
            End Try

            Return ret
        End Function

        ''' <summary>
        ''' Same FIFO read for Integer elements.
        ''' </summary>
        Friend Overloads Function GetFifoInt32(ByVal pcArray As Integer(), ByVal pcArrayIndex As Integer, ByVal dataNumber As Integer, ByVal count As Integer, ByRef errorNumber As Integer) As Short
            If _ADwSys.inDesignMode Then
                Return 0
            End If

            Dim pcArr As GCHandle = GCHandle.Alloc(pcArray, GCHandleType.Pinned)
            Dim ret As Short
            ' 4-byte stride, pcArrayIndex 2 gives base + 8.
            Dim pcArrayPointer As New IntPtr(pcArr.AddrOfPinnedObject().ToInt64() + 4 * pcArrayIndex)

            Try
                ret = GetFifoAnyCpu.Invoke(pcArrayPointer, TypeCodeToADwinSystemType(TypeCode.Int32), dataNumber, count, _ADwSys.DeviceNumber, errorNumber)
            Finally
                pcArr.Free()
            End Try

            Return ret
        End Function

        ''' <summary>
        ''' Same FIFO read for Long elements.
        ''' </summary>
        Friend Overloads Function GetFifoInt64(ByVal pcArray As Long(), ByVal pcArrayIndex As Integer, ByVal dataNumber As Integer, ByVal count As Integer, ByRef errorNumber As Integer) As Short
            If _ADwSys.inDesignMode Then
                Return 0
            End If

            Dim pcArr As GCHandle = GCHandle.Alloc(pcArray, GCHandleType.Pinned)
            Dim ret As Short
            ' 8-byte stride, pcArrayIndex 2 gives base + 16.
            Dim pcArrayPointer As New IntPtr(pcArr.AddrOfPinnedObject().ToInt64() + 8 * pcArrayIndex)

            Try
                ret = GetFifoAnyCpu.Invoke(pcArrayPointer, TypeCodeToADwinSystemType(TypeCode.Int64), dataNumber, count, _ADwSys.DeviceNumber, errorNumber)
            Finally
                pcArr.Free()
            End Try

            Return ret
        End Function

        ''' <summary>
        ''' Same FIFO read for Single elements.
        ''' </summary>
        Friend Overloads Function GetFifoSingle(ByVal pcArray As Single(), ByVal pcArrayIndex As Integer, ByVal dataNumber As Integer, ByVal count As Integer, ByRef errorNumber As Integer) As Short
            If _ADwSys.inDesignMode Then
                Return 0
            End If

            Dim pcArr As GCHandle = GCHandle.Alloc(pcArray, GCHandleType.Pinned)
            Dim ret As Short
            Dim pcArrayPointer As New IntPtr(pcArr.AddrOfPinnedObject().ToInt64() + 4 * pcArrayIndex)

            Try
                ' The Single code distinguishes this call from GetFifoInt32, since the stride is
                ' the same.
                ret = GetFifoAnyCpu.Invoke(pcArrayPointer, TypeCodeToADwinSystemType(TypeCode.Single), dataNumber, count, _ADwSys.DeviceNumber, errorNumber)
            Finally
                pcArr.Free()
            End Try

            Return ret
        End Function

        ''' <summary>
        ''' Same FIFO read for Double elements.
        ''' </summary>
        Friend Overloads Function GetFifoDouble(ByVal pcArray As Double(), ByVal pcArrayIndex As Integer, ByVal dataNumber As Integer, ByVal count As Integer, ByRef errorNumber As Integer) As Short
            If _ADwSys.inDesignMode Then
                Return 0
            End If

            Dim pcArr As GCHandle = GCHandle.Alloc(pcArray, GCHandleType.Pinned)
            Dim ret As Short
            Dim pcArrayPointer As New IntPtr(pcArr.AddrOfPinnedObject().ToInt64() + 8 * pcArrayIndex)

            Try
                ' The Double code distinguishes this call from GetFifoInt64, since the stride is
                ' the same.
                ret = GetFifoAnyCpu.Invoke(pcArrayPointer, TypeCodeToADwinSystemType(TypeCode.Double), dataNumber, count, _ADwSys.DeviceNumber, errorNumber)
            Finally
                pcArr.Free()
            End Try

            Return ret
        End Function

        ''' <summary>
        ''' FIFO write: the driver reads count elements from the array, starting at pcArrayIndex.
        ''' </summary>
        Friend Overloads Function SetFifoInt8(ByVal pcArray As Byte(), ByVal pcArrayIndex As Integer, ByVal dataNumber As Integer, ByVal count As Integer, ByRef errorNumber As Integer) As Short
            If _ADwSys.inDesignMode Then
                Return 0
            End If

            ' Pins the source Byte array for the FIFO write.
            Dim pcArr As GCHandle = GCHandle.Alloc(pcArray, GCHandleType.Pinned)
            Dim ret As Short
            Dim pcArrayPointer As New IntPtr(pcArr.AddrOfPinnedObject().ToInt64() + 1 * pcArrayIndex)

            Try
                ' The driver reads count bytes from the pointer into FIFO dataNumber.
                ret = SetFifoAnyCpu.Invoke(pcArrayPointer, TypeCodeToADwinSystemType(TypeCode.Byte), dataNumber, count, _ADwSys.DeviceNumber, errorNumber)
            Finally
                pcArr.Free()
            End Try

            Return ret
        End Function

        ''' <summary>
        ''' FIFO write with Short elements.
        ''' </summary>
        Friend Overloads Function SetFifoInt16(ByVal pcArray As Short(), ByVal pcArrayIndex As Integer, ByVal dataNumber As Integer, ByVal count As Integer, ByRef errorNumber As Integer) As Short
            If _ADwSys.inDesignMode Then
                Return 0
            End If

            Dim pcArr As GCHandle = GCHandle.Alloc(pcArray, GCHandleType.Pinned)
            Dim ret As Short
            ' 2 * pcArrayIndex, for example index 6 gives base + 12.
            Dim pcArrayPointer As New IntPtr(pcArr.AddrOfPinnedObject().ToInt64() + 2 * pcArrayIndex)

            Try
                ret = SetFifoAnyCpu.Invoke(pcArrayPointer, TypeCodeToADwinSystemType(TypeCode.Int16), dataNumber, count, _ADwSys.DeviceNumber, errorNumber)
            Finally
                pcArr.Free()
            End Try

            Return ret
        End Function

        ''' <summary>
        ''' FIFO write with Integer elements.
        ''' </summary>
        Friend Overloads Function SetFifoInt32(ByVal pcArray As Integer(), ByVal pcArrayIndex As Integer, ByVal dataNumber As Integer, ByVal count As Integer, ByRef errorNumber As Integer) As Short
            If _ADwSys.inDesignMode Then
                Return 0
            End If

            Dim pcArr As GCHandle = GCHandle.Alloc(pcArray, GCHandleType.Pinned)
            Dim ret As Short
            ' 4 * pcArrayIndex, for example index 6 gives base + 24.
            Dim pcArrayPointer As New IntPtr(pcArr.AddrOfPinnedObject().ToInt64() + 4 * pcArrayIndex)

            Try
                ret = SetFifoAnyCpu.Invoke(pcArrayPointer, TypeCodeToADwinSystemType(TypeCode.Int32), dataNumber, count, _ADwSys.DeviceNumber, errorNumber)
            Finally
                pcArr.Free()
            End Try

            Return ret
        End Function

        ''' <summary>
        ''' FIFO write with Long elements.
        ''' </summary>
        Friend Overloads Function SetFifoInt64(ByVal pcArray As Long(), ByVal pcArrayIndex As Integer, ByVal dataNumber As Integer, ByVal count As Integer, ByRef errorNumber As Integer) As Short
            If _ADwSys.inDesignMode Then
                Return 0
            End If

            Dim pcArr As GCHandle = GCHandle.Alloc(pcArray, GCHandleType.Pinned)
            Dim ret As Short
            ' 8 * pcArrayIndex, for example index 6 gives base + 48.
            Dim pcArrayPointer As New IntPtr(pcArr.AddrOfPinnedObject().ToInt64() + 8 * pcArrayIndex)

            Try
                ret = SetFifoAnyCpu.Invoke(pcArrayPointer, TypeCodeToADwinSystemType(TypeCode.Int64), dataNumber, count, _ADwSys.DeviceNumber, errorNumber)
            Finally
                pcArr.Free()
            End Try

            Return ret
        End Function

        ''' <summary>
        ''' FIFO write with Single elements.
        ''' </summary>
        Friend Overloads Function SetFifoSingle(ByVal pcArray As Single(), ByVal pcArrayIndex As Integer, ByVal dataNumber As Integer, ByVal count As Integer, ByRef errorNumber As Integer) As Short
            If _ADwSys.inDesignMode Then
                Return 0
            End If

            Dim pcArr As GCHandle = GCHandle.Alloc(pcArray, GCHandleType.Pinned)
            Dim ret As Short
            Dim pcArrayPointer As New IntPtr(pcArr.AddrOfPinnedObject().ToInt64() + 4 * pcArrayIndex)

            Try
                ' The Single code makes the driver read the 4-byte values as floating point.
                ret = SetFifoAnyCpu.Invoke(pcArrayPointer, TypeCodeToADwinSystemType(TypeCode.Single), dataNumber, count, _ADwSys.DeviceNumber, errorNumber)
            Finally
                pcArr.Free()
            End Try

            Return ret
        End Function

        ''' <summary>
        ''' FIFO write with Double elements.
        ''' </summary>
        Friend Overloads Function SetFifoDouble(ByVal pcArray As Double(), ByVal pcArrayIndex As Integer, ByVal dataNumber As Integer, ByVal count As Integer, ByRef errorNumber As Integer) As Short
            If _ADwSys.inDesignMode Then
                Return 0
            End If

            Dim pcArr As GCHandle = GCHandle.Alloc(pcArray, GCHandleType.Pinned)
            Dim ret As Short
            Dim pcArrayPointer As New IntPtr(pcArr.AddrOfPinnedObject().ToInt64() + 8 * pcArrayIndex)

            Try
                ' The Double code makes the driver read the 8-byte values as floating point.
                ret = SetFifoAnyCpu.Invoke(pcArrayPointer, TypeCodeToADwinSystemType(TypeCode.Double), dataNumber, count, _ADwSys.DeviceNumber, errorNumber)
            Finally
                pcArr.Free()
            End Try

            Return ret
        End Function

        ''' <summary>
        ''' Returns the driver's Integer unchanged, with no conversion of the kind IsDataFifo does.
        ''' </summary>
        Friend Function GetFifoCount(ByVal fifoNumber As Integer, ByRef errorNumber As Integer) As Integer
            If _ADwSys.inDesignMode Then
                Return 0
            End If
            ' fifoNumber is converted to Short at this call, as dataNumber is elsewhere.
            Return GetFifoCountAnyCpu.Invoke(fifoNumber, _ADwSys.DeviceNumber, errorNumber)
        End Function

        ''' <summary>
        ''' Returns the driver's Integer as is, not a Boolean.
        ''' </summary>
        Friend Function GetFifoEmpty(ByVal fifoNumber As Integer, ByRef errorNumber As Integer) As Integer
            If _ADwSys.inDesignMode Then
                Return 0
            End If
            ' A caller that needs a Boolean must compare the result itself. Unlike IsDataFifo, no
            ' mapping happens here.
            Return GetFifoEmptyAnyCpu.Invoke(fifoNumber, _ADwSys.DeviceNumber, errorNumber)
        End Function

        Friend Function ClearFifo(ByVal fifoNumber As Integer, ByRef errorNumber As Integer) As Short
            If _ADwSys.inDesignMode Then
                Return 0
            End If
            ' Returns the driver's Short status.
            Return ClearFifoAnyCpu.Invoke(fifoNumber, _ADwSys.DeviceNumber, errorNumber)
        End Function

        ''' <summary>
        ''' pcArray is both buffer and result. VBByRefStr hands the driver a buffer as long as the
        ''' string, and the written text replaces the caller's variable.
        ''' </summary>
        Friend Function GetDataString(ByRef pcArray As String, ByVal count As Integer, ByVal dataNumber As Integer, ByRef errorNumber As Integer) As Short
            ' In design mode pcArray is left as the caller passed it.
            If _ADwSys.inDesignMode Then
                Return 0
            End If
            ' count and dataNumber travel as Integer. Only the device number is Short in this
            ' call.
            Return GetDataStringAnyCpu.Invoke(pcArray, count, dataNumber, _ADwSys.DeviceNumber, errorNumber)
        End Function

        ''' <summary>
        ''' The driver gets an ANSI copy of pcArray. Because the parameter is ByVal, nothing written
        ''' back reaches the caller.
        ''' </summary>
        Friend Function SetDataString(ByVal pcArray As String, ByVal dataNumber As Integer, ByRef errorNumber As Integer) As Short
            If _ADwSys.inDesignMode Then
                Return 0
            End If
            ' The string is marshalled to ANSI, so its length defines how much the driver
            ' receives.
            Return SetDataStringAnyCpu.Invoke(pcArray, dataNumber, _ADwSys.DeviceNumber, errorNumber)
        End Function

        Friend Function GetDataStringLength(ByVal dataNumber As Integer, ByRef errorNumber As Integer) As Integer
            If _ADwSys.inDesignMode Then
                Return 0
            End If
            ' Often used to size the buffer string before GetDataString.
            Return GetDataStringLengthAnyCpu.Invoke(dataNumber, _ADwSys.DeviceNumber, errorNumber)
        End Function

        ''' <summary>
        ''' The FileMode is converted just before the call. An unsupported mode throws
        ''' NotSupportedException, but only outside design mode, because the design-mode check comes
        ''' first.
        ''' </summary>
        Friend Function GetDataToFile(ByVal fileName As String, ByVal dataNumber As Integer, ByVal startIndex As Integer, ByVal count As Integer, ByVal mode As System.IO.FileMode, ByRef errorNumber As Integer) As Short
            ' In design mode even an unsupported FileMode returns 0 without throwing.
            If _ADwSys.inDesignMode Then
                Return 0
            End If

            ' FileModeToADwinFileMode runs while the arguments are evaluated, so an unsupported
            ' mode throws before the driver sees the file name.
            Return GetDataToFileAnyCpu.Invoke(fileName, dataNumber, startIndex, count, FileModeToADwinFileMode(mode), _ADwSys.DeviceNumber, errorNumber)

        End Function

        ''' <summary>
        ''' The driver entry has no error argument, so its return value serves both as errorNumber
        ''' and as the result. An unsupported dataType throws before the call.
        ''' </summary>
        Friend Function SetDataFromFile(ByVal fileName As String, ByVal dataType As TypeCode, ByVal dataNumber As Integer, ByVal startIndex As Integer, ByRef errorNumber As Integer) As Integer
            ' Design mode leaves errorNumber unchanged, unlike the normal path, which always
            ' overwrites it.
            If _ADwSys.inDesignMode Then
                Return 0
            End If
            ' TypeCodeToADwinSystemType can throw NotSupportedException here, for example for
            ' TypeCode.UInt32, before anything is sent.
            errorNumber = SetDataFromFileAnyCpu.Invoke(fileName, TypeCodeToADwinSystemType(dataType), dataNumber, startIndex, _ADwSys.DeviceNumber)
            ' The same number goes to the caller twice: through errorNumber and as the Integer
            ' result.
            Return errorNumber
        End Function

        ''' <summary>
        ''' Pins an array of 4-byte elements: pcArrayIndex 2 starts 8 bytes in, and count elements
        ''' are written from there.
        ''' </summary>
        Friend Function GetMemoryDSP(ByVal address As Integer, ByVal count As Integer, ByVal pcArray As Integer(), ByVal pcArrayIndex As Integer, ByRef errorNumber As Integer) As Short
            If _ADwSys.inDesignMode Then
                Return 0
            End If

            ' Pins the destination Integer array.
            Dim pcArr As GCHandle = GCHandle.Alloc(pcArray, GCHandleType.Pinned)
            Dim ret As Short
            ' 4 * pcArrayIndex is Integer arithmetic added to the 64-bit address.
            Dim pcArrayPointer As New IntPtr(pcArr.AddrOfPinnedObject().ToInt64() + 4 * pcArrayIndex)

            Try
                ' count comes before the pointer, matching GetMemoryDSPHandler.
                ret = GetMemoryDSPAnyCpu.Invoke(address, count, pcArrayPointer, _ADwSys.DeviceNumber, errorNumber)
            Finally
                pcArr.Free()
            End Try

            Return ret
        End Function

        ''' <summary>
        ''' Byte array, so pcArrayIndex is itself the byte offset. The driver takes the pointer
        ''' before count, the reverse order of GetMemoryDSP.
        ''' </summary>
        Friend Function SetMemoryT12x(ByVal address As Integer, ByVal count As Integer, ByVal pcArray As Byte(), ByVal pcArrayIndex As Integer, ByRef errorNumber As Integer) As Integer
            If _ADwSys.inDesignMode Then
                Return 0
            End If

            ' Pins the source Byte array.
            Dim pcArr As GCHandle = GCHandle.Alloc(pcArray, GCHandleType.Pinned)
            Dim ret As Integer
            ' There is no multiplier, so for example pcArrayIndex 9 gives base + 9.
            Dim pcArrayPointer As New IntPtr(pcArr.AddrOfPinnedObject().ToInt64() + pcArrayIndex)

            Try
                ' The pointer comes before count here, matching SetMemoryT12xHandler.
                ret = SetMemoryT12xAnyCpu.Invoke(address, pcArrayPointer, count, _ADwSys.DeviceNumber, errorNumber)
            Finally
                pcArr.Free()
            End Try

            Return ret
        End Function

        ''' <summary>
        ''' Writes a single value, so no buffer or pinning is involved.
        ''' </summary>
        Friend Function SetMemoryT11(ByVal address As Integer, ByVal value As Integer, ByRef errorNumber As Integer) As Integer
            If _ADwSys.inDesignMode Then
                Return 0
            End If
            ' The Short status from the driver is widened to Integer.
            Return SetMemoryT11AnyCpu.Invoke(address, value, _ADwSys.DeviceNumber, errorNumber)
        End Function

        ''' <summary>
        ''' Shared and not gated by design mode; deviceNumber is narrowed to Short.
        ''' </summary>
        Friend Shared Function GetConnectionType(ByVal deviceNumber As Integer) As Integer
            ' The method is Shared and needs the handlers bound before the first Invoke.
            InitIfNecessary()

            ' deviceNumber is converted from Integer to Short at this call.
            Return GetConnectionTypeAnyCpu.Invoke(deviceNumber)
        End Function

        ''' <summary>
        ''' The driver's Short is converted to the enum without checking that it is a defined
        ''' member.
        ''' </summary>
        Friend Function GetDataType(ByVal dataNumber As Integer, ByRef errorNumber As Integer) As DataTypes.ADwinType
            ' In design mode the literal 0 is converted to DataTypes.ADwinType.
            If _ADwSys.inDesignMode Then
                Return 0
            End If

            ' The Short result becomes the enum value as is.
            Return GetDataTypeAnyCpu.Invoke(dataNumber, _ADwSys.DeviceNumber, errorNumber)
        End Function

        ''' <summary>
        ''' Shared and not gated by design mode; this only forwards the value to the driver.
        ''' </summary>
        Friend Shared Sub SetLanguage(ByVal language As Integer)
            ' Setup runs first because this may be the first call into the class.
            InitIfNecessary()
            ' The driver gives no result, so a bad language value cannot be detected here.
            SetLanguageAnyCpu.Invoke(language)
        End Sub

        ''' <summary>
        ''' path is a ByVal copy, so anything the driver writes back is discarded.
        ''' </summary>
        Friend Shared Function DebugModeOn(ByVal path As String, ByVal maxSize As Integer) As Integer
            ' Setup has to run before DebugModeOnAnyCpu can be invoked.
            InitIfNecessary()

            ' maxSize is passed by value. The Integer result is returned as the driver gives it.
            Return DebugModeOnAnyCpu.Invoke(path, maxSize)
        End Function

        Friend Shared Sub DebugModeOff()
            ' Binds the handler if no earlier call has done so.
            InitIfNecessary()
            ' Takes no arguments and returns nothing.
            DebugModeOffAnyCpu.Invoke()
        End Sub

        ''' <summary>
        ''' Returns the driver's status. path and maxSize come back through ByRef; a caller that
        ''' omits them gets nothing back.
        ''' </summary>
        Friend Shared Function DebugModeEnabled(Optional ByRef path As String = "", Optional ByRef maxSize As Integer = 0) As Integer
            ' Required because this Shared method may be the first call into the class.
            InitIfNecessary()

            ' This is only the seed value; the first buffer handed to the driver is twice this.
            Dim stringSize As Integer = 256
            ' Declared outside the loop. Each round sets it to the capacity before the call.
            Dim returnSize As Integer

            ' The buffer starts at 512 characters, because stringSize is doubled before the first
            ' call. It then grows to 1024, 2048 and so on until the driver reports a length
            ' smaller than the buffer. A reported length equal to or above the buffer size means
            ' the text may not have fit, so the call is repeated with a new, larger buffer.
            Do
                ' Holds the status of the current round only. The final Return uses the last
                ' assignment.
                Dim ret As Integer

                ' Doubling comes before the call, so each round's capacity is already the larger
                ' size, and the size never shrinks within one call.
                stringSize *= 2
                ' A new space-filled string is built each round because VBByRefStr sizes the
                ' native buffer from the string's current length.
                path = New String(" "c, stringSize)
                ' Capacity and string length are kept equal, so the driver is never told of more
                ' room than the buffer has.
                returnSize = stringSize

                ' returnSize goes in as the buffer capacity and comes back as the length the
                ' driver reports. maxSize is written back to the caller through both ByRef
                ' parameters.
                ret = GetDebugModeStatusAnyCpu.Invoke(path, returnSize, maxSize)
                ' Worked case: the buffer is 512 and the driver reports 700, so 700 >= 512 and the
                ' loop runs again with 1024. If the driver again reports 700, that is below 1024,
                ' so the kept text is the first 699 characters.
                If returnSize < stringSize Then
                    ' get_adwin_debug_mode filled the string buffer with data
                    If returnSize > 0 Then
                        ' The kept text is one character shorter than the reported size: a
                        ' returned size of 12 keeps the first 11 characters. When the size is 0,
                        ' path stays the space-filled buffer.
                        path = path.Substring(0, returnSize - 1)
                    End If
                    ' Returns the status from the last round. Results from earlier, too-small
                    ' rounds are discarded.
                    Return ret
                End If
            Loop

        End Function

        ''' <summary>
        ''' Shared by all instances. InitIfNecessary sends this value to the driver after binding.
        ''' </summary>
        Private Shared _SanitizeFloatingPointValues As Integer = 0
        ''' <summary>
        ''' On DLLs below the version supportsSanitize checks, the request is ignored and the stored
        ''' flag keeps its old value. Otherwise the flag is kept in the shared field as 1 or 0 and
        ''' sent to the driver at once.
        ''' </summary>
        Friend Shared Sub SanitizeFloatingPointValues(ByVal flag As Boolean)
            ' Setup reads _DllVersion, so this must run before supportsSanitize is asked.
            InitIfNecessary()

            ' Returns early on old DLLs, where SanitizeFloatingPointValuesAnyCpu was never bound.
            If Not supportsSanitize() Then
                Exit Sub
            End If
            ' True is stored as 1 and False as 0.
            _SanitizeFloatingPointValues = If(flag, 1, 0)
            ' Sends the new value at once. Later setups have already happened, so InitIfNecessary
            ' does not send it again.
            SanitizeFloatingPointValuesAnyCpu.Invoke(_SanitizeFloatingPointValues)
        End Sub

        ''' <summary>
        ''' Shared and not gated by design mode; returns the driver's count unchanged.
        ''' </summary>
        Friend Shared Function GetReferenceCount() As Integer
            ' This may be the first call into the class, so the handler may not be bound yet.
            InitIfNecessary()

            ' No design-mode check, because this is a Shared method with no system object.
            Return GetReferenceCountAnyCpu.Invoke()
        End Function

        ''' <summary>
        ''' Passes the start of pcArray with no index offset. The Short result is widened to
        ''' Integer.
        ''' </summary>
        Friend Function GetDevId(ByVal pcArray As Integer(), ByRef errorNumber As Integer) As Integer
            If _ADwSys.inDesignMode Then
                Return 0
            End If

            ' Pins the array for the driver.
            Dim pcArr As GCHandle = GCHandle.Alloc(pcArray, GCHandleType.Pinned)
            ' Passes the base address with no offset. The driver writes from element 0.
            Dim pcArrayPointer As New IntPtr(pcArr.AddrOfPinnedObject().ToInt64())
            Dim ret As Short
            Try
                ' The device number comes first here, unlike most calls, which put it near the
                ' end.
                ret = GetDevIdAnyCpu.Invoke(_ADwSys.DeviceNumber, pcArrayPointer, errorNumber)
            Finally
                ' Released whether the call returns or throws.
                pcArr.Free()
            End Try

            ' The Short status is widened to Integer.
            Return ret
        End Function

        ''' <summary>
        ''' Support for SanitizeFloatingPointValues may not be in the DLL.  If the DLL does not have it don't use it.
        ''' </summary>
        Private Shared Function supportsSanitize() As Boolean
            ' Versions below 3000480 are treated as lacking SanitizeFloatingPointValues, and the
            ' entry point is neither bound nor called for them. _DllVersion is 0 until
            ' InitIfNecessary has run, so an earlier call always gives False.
            If _DllVersion < 3000480 Then
                ' Old DLLs return here, which covers both the binding choice and the two Invoke
                ' sites.
                Return False
            End If
            ' At or above the threshold the entry point is treated as present.
            Return True
        End Function

        ''' <summary>
        ''' Every shared member and the constructor call this first, so the handler fields are bound
        ''' before any Invoke.
        ''' </summary>
        Private Shared Sub InitIfNecessary()
            ' The lock serializes setup across threads. Return inside SyncLock still releases the
            ' lock.
            SyncLock _InitLock
            ' Checked under the lock, so a second thread waiting here sees True and returns once
            ' the first thread has finished.
            If _Initialized Then
                ' Later calls cost only the lock and this check.
                Return
            End If

            ' The flag is set under the lock only after every handler is bound, so concurrent
            ' callers wait for setup to finish, and a failed attempt is repeated on the next call.
            ' IntPtr.Size is 4 only in a 32-bit process. Both branches bind every handler field to
            ' the import from the matching DLL. The rest of the class then calls one field
            ' whatever the process width, and only the entry points of the matching library are
            ' invoked.
            If IntPtr.Size = 4 Then
                ' 32bit process
                _DllVersion = GetVersion32()

                ' Binding only stores a delegate to the import method. The DLL entry point is
                ' resolved at the first Invoke.
                TestVersionAnyCpu = New TestVersionHandler(AddressOf TestVersion32)
                ' Boot32 keeps its VBByRefStr marshalling when it is called through the delegate.
                BootAnyCpu = New BootHandler(AddressOf Boot32)
                GetFreeMemoryAnyCpu = New GetFreeMemoryHandler(AddressOf GetFreeMemory32)
                GetFreeMemoryAllAnyCpu = New GetFreeMemoryAllHandler(AddressOf GetFreeMemoryAll32)
                GetWorkloadAnyCpu = New GetWorkloadHandler(AddressOf GetWorkload32)
                GetProcessorInfoAnyCpu = New GetProcessorInfoHandler(AddressOf GetProcessorInfo32)
                SetParAnyCpu = New SetParHandler(AddressOf SetPar32)
                SetFParAnyCpu = New SetFParHandler(AddressOf SetFPar32)
                SetFParDoubleAnyCpu = New SetFParDoubleHandler(AddressOf SetFParDouble32)
                GetParAnyCpu = New GetParHandler(AddressOf GetPar32)
                GetFParAnyCpu = New GetFParHandler(AddressOf GetFPar32)
                GetFParDoubleAnyCpu = New GetFParDoubleHandler(AddressOf GetFParDouble32)
                GetParAllAnyCpu = New GetParAllHandler(AddressOf GetParAll32)
                GetFParAllAnyCpu = New GetFParAllHandler(AddressOf GetFParAll32)
                GetFParAllDoubleAnyCpu = New GetFParAllDoubleHandler(AddressOf GetFParAllDouble32)
                GetKnownDevicenoAnyCpu = New GetKnownDevicenoHandler(AddressOf GetKnownDeviceno32)
                GetErrorTextAnyCpu = New GetErrorTextHandler(AddressOf GetErrorText32)
                LoadProcessAnyCpu = New LoadProcessHandler(AddressOf LoadProcess32)
                StartProcessAnyCpu = New StartProcessHandler(AddressOf StartProcess32)
                StopProcessAnyCpu = New StopProcessHandler(AddressOf StopProcess32)
                ClearProcessAnyCpu = New ClearProcessHandler(AddressOf ClearProcess32)
                GetDataLengthAnyCpu = New GetDataLengthHandler(AddressOf GetDataLength32)
                IsDataFifoAnyCpu = New IsDataFifoHandler(AddressOf IsDataFifo32)
                CreateDataAnyCpu = New CreateDataHandler(AddressOf CreateData32)
                ' One GetData binding serves all six typed GetData wrappers.
                GetDataAnyCpu = New GetDataHandler(AddressOf GetData32)
                ' Likewise, one SetData binding serves all six typed SetData wrappers.
                SetDataAnyCpu = New SetDataHandler(AddressOf SetData32)
                ' One binding for all six GetFifo wrappers.
                GetFifoAnyCpu = New GetFifoHandler(AddressOf GetFifo32)
                ' One binding for all six SetFifo wrappers.
                SetFifoAnyCpu = New SetFifoHandler(AddressOf SetFifo32)
                GetFifoCountAnyCpu = New GetFifoCountHandler(AddressOf GetFifoCount32)
                GetFifoEmptyAnyCpu = New GetFifoEmptyHandler(AddressOf GetFifoEmpty32)
                ClearFifoAnyCpu = New ClearFifoHandler(AddressOf ClearFifo32)
                GetDataStringAnyCpu = New GetDataStringHandler(AddressOf GetDataString32)
                SetDataStringAnyCpu = New SetDataStringHandler(AddressOf SetDataString32)
                GetDataStringLengthAnyCpu = New GetDataStringLengthHandler(AddressOf GetDataStringLength32)
                GetDataToFileAnyCpu = New GetDataToFileHandler(AddressOf GetDataToFile32)
                ' Bound like the others, even though its entry point has no error slot.
                SetDataFromFileAnyCpu = New SetDataFromFileHandler(AddressOf SetDataFromFile32)
                GetMemoryDSPAnyCpu = New GetMemoryDSPHandler(AddressOf GetMemoryDSP32)
                SetMemoryT11AnyCpu = New SetMemoryT11Handler(AddressOf SetMemoryT11_32)
                SetMemoryT12xAnyCpu = New SetMemoryT12xHandler(AddressOf SetMemoryT12x32)
                ' Uses the ADGetConnectionTypeHandler delegate type.
                GetConnectionTypeAnyCpu = New ADGetConnectionTypeHandler(AddressOf GetConnectionType32)
                GetDataTypeAnyCpu = New GetDataTypeHandler(AddressOf GetDataType32)
                SetLanguageAnyCpu = New SetLanguageHandler(AddressOf SetLanguage32)
                DebugModeOnAnyCpu = New DebugModeOnHandler(AddressOf DebugModeOn32)
                DebugModeOffAnyCpu = New DebugModeOffHandler(AddressOf DebugModeOff32)
                GetDebugModeStatusAnyCpu = New GetDebugModeStatusHandler(AddressOf GetDebugModeStatus32)
                ' Relies on the _DllVersion read at the top of this branch. Binding before the
                ' version is read would make supportsSanitize see 0 and leave this field Nothing.
                If supportsSanitize() Then
                    ' On DLLs below the checked version this field stays Nothing. Every use of it
                    ' is guarded by supportsSanitize.
                    SanitizeFloatingPointValuesAnyCpu = New SanitizeFloatingPointValuesHandler(AddressOf SanitizeFloatingPointValues32)
                End If
                ' Bound after the sanitize check, which does not affect this field.
                GetReferenceCountAnyCpu = New GetReferenceCountHandler(AddressOf GetReferenceCount32)
                GetDevIdAnyCpu = New GetDevIdHandler(AddressOf GetDevId32)
            Else
                ' 64bit process
                _DllVersion = GetVersion64()

                ' The same fields in the same order as the 32-bit branch, each bound to its 64-bit
                ' import.
                TestVersionAnyCpu = New TestVersionHandler(AddressOf TestVersion64)
                ' Boot64 keeps VBByRefStr marshalling like Boot32.
                BootAnyCpu = New BootHandler(AddressOf Boot64)
                GetFreeMemoryAnyCpu = New GetFreeMemoryHandler(AddressOf GetFreeMemory64)
                GetFreeMemoryAllAnyCpu = New GetFreeMemoryAllHandler(AddressOf GetFreeMemoryAll64)
                GetWorkloadAnyCpu = New GetWorkloadHandler(AddressOf GetWorkload64)
                GetProcessorInfoAnyCpu = New GetProcessorInfoHandler(AddressOf GetProcessorInfo64)
                SetParAnyCpu = New SetParHandler(AddressOf SetPar64)
                SetFParAnyCpu = New SetFParHandler(AddressOf SetFPar64)
                SetFParDoubleAnyCpu = New SetFParDoubleHandler(AddressOf SetFParDouble64)
                GetParAnyCpu = New GetParHandler(AddressOf GetPar64)
                GetFParAnyCpu = New GetFParHandler(AddressOf GetFPar64)
                GetFParDoubleAnyCpu = New GetFParDoubleHandler(AddressOf GetFParDouble64)
                GetParAllAnyCpu = New GetParAllHandler(AddressOf GetParAll64)
                GetFParAllAnyCpu = New GetFParAllHandler(AddressOf GetFParAll64)
                GetFParAllDoubleAnyCpu = New GetFParAllDoubleHandler(AddressOf GetFParAllDouble64)
                GetKnownDevicenoAnyCpu = New GetKnownDevicenoHandler(AddressOf GetKnownDeviceno64)
                GetErrorTextAnyCpu = New GetErrorTextHandler(AddressOf GetErrorText64)
                LoadProcessAnyCpu = New LoadProcessHandler(AddressOf LoadProcess64)
                StartProcessAnyCpu = New StartProcessHandler(AddressOf StartProcess64)
                StopProcessAnyCpu = New StopProcessHandler(AddressOf StopProcess64)
                ClearProcessAnyCpu = New ClearProcessHandler(AddressOf ClearProcess64)
                GetDataLengthAnyCpu = New GetDataLengthHandler(AddressOf GetDataLength64)
                IsDataFifoAnyCpu = New IsDataFifoHandler(AddressOf IsDataFifo64)
                CreateDataAnyCpu = New CreateDataHandler(AddressOf CreateData64)
                ' One binding for all typed GetData wrappers, as in the 32-bit branch.
                GetDataAnyCpu = New GetDataHandler(AddressOf GetData64)
                ' One binding for all typed SetData wrappers.
                SetDataAnyCpu = New SetDataHandler(AddressOf SetData64)
                GetFifoAnyCpu = New GetFifoHandler(AddressOf GetFifo64)
                SetFifoAnyCpu = New SetFifoHandler(AddressOf SetFifo64)
                GetFifoCountAnyCpu = New GetFifoCountHandler(AddressOf GetFifoCount64)
                GetFifoEmptyAnyCpu = New GetFifoEmptyHandler(AddressOf GetFifoEmpty64)
                ClearFifoAnyCpu = New ClearFifoHandler(AddressOf ClearFifo64)
                GetDataStringAnyCpu = New GetDataStringHandler(AddressOf GetDataString64)
                SetDataStringAnyCpu = New SetDataStringHandler(AddressOf SetDataString64)
                GetDataStringLengthAnyCpu = New GetDataStringLengthHandler(AddressOf GetDataStringLength64)
                GetDataToFileAnyCpu = New GetDataToFileHandler(AddressOf GetDataToFile64)
                SetDataFromFileAnyCpu = New SetDataFromFileHandler(AddressOf SetDataFromFile64)
                GetMemoryDSPAnyCpu = New GetMemoryDSPHandler(AddressOf GetMemoryDSP64)
                SetMemoryT11AnyCpu = New SetMemoryT11Handler(AddressOf SetMemoryT11_64)
                SetMemoryT12xAnyCpu = New SetMemoryT12xHandler(AddressOf SetMemoryT12x64)
                GetConnectionTypeAnyCpu = New ADGetConnectionTypeHandler(AddressOf GetConnectionType64)
                GetDataTypeAnyCpu = New GetDataTypeHandler(AddressOf GetDataType64)
                SetLanguageAnyCpu = New SetLanguageHandler(AddressOf SetLanguage64)
                DebugModeOnAnyCpu = New DebugModeOnHandler(AddressOf DebugModeOn64)
                DebugModeOffAnyCpu = New DebugModeOffHandler(AddressOf DebugModeOff64)
                GetDebugModeStatusAnyCpu = New GetDebugModeStatusHandler(AddressOf GetDebugModeStatus64)
                ' Same rule as the 32-bit branch: bound only when the version read above is high
                ' enough.
                If supportsSanitize() Then
                    ' Left Nothing on older 64-bit DLLs, the same as the 32-bit rule.
                    SanitizeFloatingPointValuesAnyCpu = New SanitizeFloatingPointValuesHandler(AddressOf SanitizeFloatingPointValues64)
                End If
                GetReferenceCountAnyCpu = New GetReferenceCountHandler(AddressOf GetReferenceCount64)
                GetDevIdAnyCpu = New GetDevIdHandler(AddressOf GetDevId64)
            End If

            ' Runs after binding so the driver's setting matches _SanitizeFloatingPointValues. The
            ' field still holds its initial 0 here, because SanitizeFloatingPointValues calls
            ' InitIfNecessary before it stores a new value.
            If supportsSanitize() Then
                ' Sends the stored flag, which is 0 unless an earlier successful call changed it.
                SanitizeFloatingPointValuesAnyCpu.Invoke(_SanitizeFloatingPointValues)
            End If
            ' Set last inside the lock. If any step above throws, fields bound in the failed
            ' attempt are simply reassigned on the retry.
            _Initialized = True
            End SyncLock
        End Sub

        ''' <summary>
        ''' Create and Truncate give the same driver value. Every other mode throws before any
        ''' driver call, so nothing is written for an unsupported mode.
        ''' </summary>
        Private Shared Function FileModeToADwinFileMode(ByVal mode As System.IO.FileMode) As Short
            ' Public Enum FileMode
            '     Append = 6
            '     Create = 2
            '     CreateNew = 1
            '     Open = 3
            '     OpenOrCreate = 4
            '     Truncate = 5
            ' End Enum
            '
            ' The DLL allows Create = 0 and Append = 1
            Select Case mode
                ' Append maps to 1, so GetDataToFile adds to an existing file.
                Case System.IO.FileMode.Append
                    Return 1
                ' Create and Truncate both map to 0, so FileMode.Truncate reaches the driver
                ' exactly like FileMode.Create.
                Case System.IO.FileMode.Create, System.IO.FileMode.Truncate
                    ' Create
                    Return 0
                ' CreateNew, Open and OpenOrCreate land here and throw. GetDataToFile then never
                ' calls the driver.
                Case Else
                    ' CreateNew, Open, and OpenOrCreate are not supported
                    Throw New NotSupportedException("Only FileMode.Create, FileMode.Append and FileMode.Truncate are supported.")
            End Select

        End Function

    End Class

End Namespace
