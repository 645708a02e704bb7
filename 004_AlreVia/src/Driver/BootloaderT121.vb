' Implements the bootloader contract by exchanging integers with a control process on the device
' through data array 224. Fixed header slots hold a state word, sizes and check values. The
' process table starts at index 100, with one 128-integer entry per slot, and file contents are
' placed at index 100 plus their byte position divided by 4, beginning 64 KiB past the table
' start. Every public operation first calls CheckDriver, which verifies the header and, on
' mismatch, asks the handler, boots the system and loads the control process. Commands are issued
' by writing a State value and polling with WaitForIdle until the device reports Idle or an error.
Imports AlreVia.Driver
Imports System.Text
Imports System.IO

Namespace Driver
  Public Class BootloaderT121
    Implements BootloaderInterface

    Sub New(alreviaSystem As AlreViaSystem)
      _alreviaSystem = alreviaSystem
      CommData = New Data(alreviaSystem, 224)

    End Sub
    Private _alreviaSystem As AlreViaSystem
    Private S As String = ""
    ''' <summary>
    ''' Command and status codes for the state slot: the host writes a Start value, and the device
    ''' returns Idle when done or a negative value on failure.
    ''' </summary>
    Public Enum State
      Idle = 1
      StartWrite = 2
      StartReadInfo = 3
      StartReadAll = 4
      StartDisable = 5
      StartEnable = 6
      StateStartDetectBootloaderAvailable = 7
      FlashError = -1
      ValueError = -2
    End Enum

    ''' <summary>
    ''' Returns False when the user declines loading the control process. It also turns the
    ''' BootloaderNotAvailableException, which CheckDriverHelper always lets escape, into False;
    ''' other exceptions propagate.
    ''' </summary>
    Public Function GetBootloaderAvailable() As Boolean Implements BootloaderInterface.GetBootloaderAvailable
      Try
        DebugWriteline("GetBootloaderAvailable Rein")
        If Not CheckDriver() Then
          DebugWriteline("GetBootloaderAvailable Raus CheckDriver False")
          Return False
        End If
        Dim ret As Boolean = GetVal(Offset_BootloaderAvailable) = 1
        DebugWriteline("GetBootloaderAvailable Raus: " & ret.ToString)
        Return ret
      Catch e As BootloaderNotAvailableException
        DebugWriteline("GetBootloaderAvailable Raus Exception")
        Return False
      End Try
    End Function
    Private Sub DebugWriteline(msg As String)
    End Sub

    Public Sub Program(ByVal bc As BootloaderInterface.BootloaderContent) Implements BootloaderInterface.Program
      If Not CheckDriver() Then Exit Sub
      ' Bound 16283 gives 16284 integers, which covers all eleven 128-integer entries (1408
      ' integers). The buffer is sent in one write, so any field not set below is written as zero.
      Dim commBuffer(16283) As Integer
      ' The first file starts one sector (64 KiB) past the table start, and later files follow
      ' directly after the previous one.
      Dim nextSectorStart As Integer = QSPI_SECTOR_SIZE
      For i As Integer = 0 To bc.BootloaderItems.Length - 1
        ' When the content is disabled, no file is written and no entry is marked active, but the
        ' read-back flag is still stored for each slot.
        If bc.Enabled Then
          If bc.BootloaderItems(i).Filename Is Nothing Then Continue For
          If bc.BootloaderItems(i).Filename = String.Empty Then Continue For
          Dim FileContent() As Byte = System.IO.File.ReadAllBytes(bc.BootloaderItems(i).Filename)
          ' Files are sent as 32-bit integers, so their length must be a multiple of 4; for
          ' example, 1000 bytes become 250 integers.
          If FileContent.Length Mod 4 <> 0 Then Throw New System.Exception("Size of " + bc.BootloaderItems(i).Filename + " is not divisible by 4. Maybe a corrupted file?")
          Dim intFileLen = FileContent.Length \ 4
          Dim FileContentInt(intFileLen) As Integer
          For j As Integer = 0 To intFileLen - 1
            FileContentInt(j) = BitConverter.ToInt32(FileContent, j * 4)
          Next
          If nextSectorStart + FileContent.Length >= QSPI_SIZE Then
            Throw New System.Exception("Selected files are too large for bootloader." & vbCrLf & "Usable flash size is approximately " & (QSPI_SIZE \ 1024).ToString & "kbyte.")
          End If

          ' Files fit in memory, can be written now
          Me.CommData.SetAsInteger(PROCESS_TABLE_START_POSITION + nextSectorStart \ 4, intFileLen, FileContentInt, 0)
          ' Entry i occupies integers i*128 to i*128+127 of the table, so for slot 2 the
          ' start-sector field is integer 257.
          commBuffer(i * 128 + PROC_TABLE_OFFSET_ACTIVE) = 1
          commBuffer(i * 128 + PROC_TABLE_OFFSET_START_SECTOR) = nextSectorStart
          commBuffer(i * 128 + PROC_TABLE_OFFSET_LENGTH_BYTES) = FileContent.Length
          CopyDateToBuffer(bc.BootloaderItems(i).Filename, commBuffer, i * 128 + PROC_TABLE_OFFSET_TIMESTAMP_LOW)
          commBuffer(i * 128 + PROC_TABLE_OFFSET_MAGIC_FLAG) = MAGIC_FLAG_PROCESS_TABLE_ENTRIES
          CopyFilenameToBuffer(bc.BootloaderItems(i).Filename, commBuffer, i * 128 + PROC_TABLE_OFFSET_FILENAME)
          ' For example, a 1000-byte file moves the next start from 65536 to 66540.
          nextSectorStart += (FileContent.Length \ 4) * 4 + 4 ' Align to next multiple of 4 (QSPI page size in SPI mode)
        End If
        commBuffer(i * 128 + PROC_TABLE_OFFSET_READBACK_ALLOWED) = If(bc.ReadBackAllowed, 1, 0)
      Next
      CommData.SetAsInt32(PROCESS_TABLE_START_POSITION, commBuffer.Length, commBuffer)

      SetVal(Offset_MaxSector, nextSectorStart)
      SetVal(Offset_State, State.StartWrite)
      If Not WaitForIdle() Then Exit Sub
    End Sub
    ''' <summary>
    ''' Stores the file's last write time as the 8 bytes of Date.ToBinary, split into a low integer
    ''' (bytes 0 to 3) and a high integer (bytes 4 to 7).
    ''' </summary>
    Private Sub CopyDateToBuffer(Filename As String, Buffer() As Integer, BufferIndex As Integer)
      Dim LastWriteTime As Date = System.IO.File.GetLastWriteTime(Filename)
      Dim timeBytes() As Byte = BitConverter.GetBytes(LastWriteTime.ToBinary)
      Buffer(BufferIndex) = BitConverter.ToInt32(timeBytes, 0)
      Buffer(BufferIndex + 1) = BitConverter.ToInt32(timeBytes, 4)
    End Sub
    ''' <summary>
    ''' Writes the name as 64 integers, that is 256 UTF-8 bytes, zero-padded. A name of 256 bytes or
    ''' more keeps only its tail behind three dots: for 300 bytes j starts at 47, so bytes 47 to 299
    ''' (253 bytes) follow the dots and fill 256 bytes exactly.
    ''' </summary>
    Private Sub CopyFilenameToBuffer(Filename As String, Buffer() As Integer, BufferIndex As Integer)
      Dim fn As Byte() = System.Text.Encoding.UTF8.GetBytes(Filename)
      Dim arrChars(MAX_FILENAME_LENGTH) As Byte

      Dim j As Integer = 0
      If fn.Length >= MAX_FILENAME_LENGTH Then j = fn.Length - MAX_FILENAME_LENGTH + 3
      'Find beginning of a UTF8-character
      While j < fn.Length AndAlso (fn(j) And &HC0) = &H80
        j += 1
      End While
      Dim i As Integer = 0
      If j > 0 Then
        ' 46 is the '.' character. The dots are written only when the start was moved, so shorter
        ' names are stored unchanged.
        arrChars(0) = 46 : arrChars(1) = 46 : arrChars(2) = 46
        i += 3
      End If
      While j < fn.Length
        arrChars(i) = fn(j)
        i += 1 : j += 1
      End While
      For i = 0 To 63
        Buffer(BufferIndex + i) = BitConverter.ToInt32(arrChars, i * 4)
      Next
    End Sub
    ''' <summary>
    ''' Expected values of the device header slots. CheckDriverHelper compares each one and treats
    ''' any mismatch as the control process not running.
    ''' </summary>
    Const CurrentVersion As Integer = 10

    Const MagicFlag As Integer = &H5CF21A21
    Const QSPI_SIZE As Integer = 10_616_832 '10.37Mbyte
    Const QSPI_SECTOR_SIZE As Integer = &H1_0000 ' 64kbyte
    Const MAGIC_FLAG_PROCESS_TABLE_ENTRIES As Integer = &H3F98AB32
    Const MAX_FILENAME_LENGTH As Integer = 256
    Const PROCESS_TABLE_LENGTH As Integer = 11
    Const PROCESS_TABLE_START_POSITION As Integer = 100

    Private CommData As Data

    Const Offset_State As Integer = 1
    Const Offset_MaxSector As Integer = 2
    Const Offset_Version As Integer = 3
    Const Offset_MagicFlag As Integer = 4
    Const Offset_CurrentSector As Integer = 5
    Const Offset_QspiSectorSize As Integer = 6
    Const Offset_MaxAllowedSector As Integer = 7
    Const Offset_ProcessTableLength As Integer = 8
    Const Offset_ProcessTableStartPosition As Integer = 9
    Const Offset_BootloaderAvailable As Integer = 10

    Dim MagicFlagPar As Parameter
    Dim MaxSectorPar As Parameter


    ''' <summary>
    ''' Integer offsets of fields inside one 128-integer table entry. The filename takes offsets 6
    ''' to 69, so the read-back flag follows at 70.
    ''' </summary>
    Const PROC_TABLE_OFFSET_ACTIVE As Integer = 0
    Const PROC_TABLE_OFFSET_START_SECTOR As Integer = 1
    Const PROC_TABLE_OFFSET_LENGTH_BYTES As Integer = 2
    Const PROC_TABLE_OFFSET_TIMESTAMP_LOW As Integer = 3
    Const PROC_TABLE_OFFSET_TIMESTAMP_HIGH As Integer = 4
    Const PROC_TABLE_OFFSET_MAGIC_FLAG As Integer = 5
    Const PROC_TABLE_OFFSET_FILENAME As Integer = 6
    Const PROC_TABLE_OFFSET_READBACK_ALLOWED As Integer = 70


    ''' <summary>
    ''' Requests either the table only or the table plus file contents, waits for the device, then
    ''' reads 16384 integers from index 100 and rebuilds an item for each active entry.
    ''' </summary>
    Public Function Readback(ByVal get_binary_files As Boolean) As BootloaderInterface.BootloaderContent Implements BootloaderInterface.Readback
      If Not CheckDriver() Then Return Nothing
      Dim bc As New BootloaderInterface.BootloaderContent
      If get_binary_files Then
        SetVal(Offset_State, State.StartReadAll)
      Else
        SetVal(Offset_State, State.StartReadInfo)
      End If
      If Not WaitForIdle() Then Return Nothing

      Dim rawData() As Integer = CommData.GetAsInt32(PROCESS_TABLE_START_POSITION, 16384, AlreVia.Driver.FirstArrayIndex.Zero)

      For i As Integer = 0 To bc.BootloaderItems.Length - 1
        If rawData(i * 128 + PROC_TABLE_OFFSET_ACTIVE) > 0 Then
          If i = 0 Then bc.Enabled = True
          ' Found active bootloader
          Dim BootDataStart As Integer = rawData(i * 128 + PROC_TABLE_OFFSET_START_SECTOR)

          bc.BootloaderItems(i).FileSize = rawData(i * 128 + PROC_TABLE_OFFSET_LENGTH_BYTES)
          bc.ReadBackAllowed = (rawData(i * 128 + PROC_TABLE_OFFSET_READBACK_ALLOWED) > 0)
          If get_binary_files Then
            If bc.ReadBackAllowed Then
              ' The byte array has FileSize elements while FileSize \ 4 integers are read, so the
              ' copy relies on Program having stored only lengths divisible by 4.
              Dim FileContent(bc.BootloaderItems(i).FileSize - 1) As Byte
              Dim intFileLen = bc.BootloaderItems(i).FileSize \ 4
              Dim FileContentInt() As Integer = CommData.GetAsInt32(PROCESS_TABLE_START_POSITION + BootDataStart \ 4, intFileLen, AlreVia.Driver.FirstArrayIndex.Zero)
              System.Buffer.BlockCopy(FileContentInt, 0, FileContent, 0, FileContent.Length)
              bc.BootloaderItems(i).Binfile = FileContent
            Else
              Throw New AlreViaSystemException("The bootloader files cannot be read back from the AlreVia system, because it was explicitly disabled during programming.")
            End If
          End If

          ' Rejoins the two timestamp integers into one Int64 and decodes it with Date.FromBinary,
          ' which reverses CopyDateToBuffer.
          Dim ct(0) As Int64
          System.Buffer.BlockCopy(rawData, (i * 128 + PROC_TABLE_OFFSET_TIMESTAMP_LOW) * 4, ct, 0, 8)
          bc.BootloaderItems(i).LastWriteTime = Date.FromBinary(ct(0))

          Dim entryMagicFlag As Integer = rawData(i * 128 + PROC_TABLE_OFFSET_MAGIC_FLAG)
          Dim fileNameBytes = New Byte(MAX_FILENAME_LENGTH) {}
          System.Buffer.BlockCopy(rawData, (i * 128 + PROC_TABLE_OFFSET_FILENAME) * 4, fileNameBytes, 0, MAX_FILENAME_LENGTH)
          bc.BootloaderItems(i).Filename = System.Text.Encoding.UTF8.GetString(fileNameBytes).TrimEnd(ControlChars.NullChar)
        End If
      Next
      Return bc
    End Function

    Public Sub Enable(ByVal enable As Boolean) Implements BootloaderInterface.Enable
      If Not CheckDriver() Then Exit Sub
      If enable Then
        SetVal(Offset_State, State.StartEnable)
      Else
        SetVal(Offset_State, State.StartDisable)
      End If
      WaitForIdle()
    End Sub
    Public Event BootloaderFeedback(ByVal feedback As BootloaderInterface.FeedBackEnum, ByVal e As System.ComponentModel.CancelEventArgs) Implements BootloaderInterface.BootloaderFeedback

    ''' <summary>
    ''' Progress in percent, from 2 during setup to 100 at the end of a wait; setting Cancel stops
    ''' WaitForIdle.
    ''' </summary>
    Public Event BootloaderProgress(ByVal value As Single, ByVal e As System.ComponentModel.CancelEventArgs) Implements BootloaderInterface.BootloaderProgress


    Private Sub SetVal(ByVal offset As Integer, ByVal value As Integer)
      CommData.SetAsInt32(offset, 1, {value}, 0)
    End Sub
    Private Function GetVal(ByVal offset As Integer) As Integer
      Dim data() As Integer = CommData.GetAsInt32(offset, 1, AlreVia.Driver.FirstArrayIndex.Zero)
      Return data(0)
    End Function

    ''' <summary>
    ''' Polls the state slot every 250 ms until it reads Idle, and either negative state throws
    ''' AlreViaSystemException. With eventHandling True it reports progress and returns False when a
    ''' handler cancels, otherwise True.
    ''' </summary>
    Private Function WaitForIdle(Optional ByVal eventHandling As Boolean = True) As Boolean
      Dim e As New System.ComponentModel.CancelEventArgs(False)
      Do
        Select Case GetVal(Offset_State)
          Case State.Idle
            Exit Do
          Case State.ValueError
            Throw New AlreViaSystemException("General error accessing flash")
          Case State.FlashError
            Throw New AlreViaSystemException("Error accessing flash")
        End Select
        Threading.Thread.Sleep(250) ' Wait for 250 ms
        If eventHandling Then
          Dim maxSector = GetVal(Offset_MaxSector)
          Dim currentSector = GetVal(Offset_CurrentSector)
          ' Maps the current position onto 20 to 90 percent as current*70/(max+65536)+20; with max
          ' 131072 and current 98304 the value is 55.
          Dim value As Single = 1.0F * GetVal(Offset_CurrentSector) * (100 - 10 - 20) / (GetVal(Offset_MaxSector) + QSPI_SECTOR_SIZE) + 20
          RaiseEvent BootloaderProgress(value, e)
          If e.Cancel Then Return False
        End If
      Loop
      If eventHandling Then
        RaiseEvent BootloaderProgress(100, e)
        If e.Cancel Then Return False
      End If
      Return True
    End Function

    ''' <summary>
    ''' Reads header slots 1 to 10 in one call, and the One first-index option lets the Offset_
    ''' constants index pars directly. Any mismatch with the expected constants returns False.
    ''' </summary>
    Private Function CheckDriverHelper(ByVal rethrow As Boolean) As Boolean
      Try
        DebugWriteline("CDH1")
        Dim pars() As Integer = CommData.GetAsInt32(Offset_State, 10, AlreVia.Driver.FirstArrayIndex.One)
        DebugWriteline("CDH2")
        If pars(Offset_Version) <> CurrentVersion Then Return False
        DebugWriteline("CDH3")
        If pars(Offset_MagicFlag) <> MagicFlag Then Return False
        DebugWriteline("CDH4")
        If pars(Offset_MaxAllowedSector) <> QSPI_SIZE Then Return False
        DebugWriteline("CDH5")
        If pars(Offset_QspiSectorSize) <> QSPI_SECTOR_SIZE Then Return False
        DebugWriteline("CDH6")
        If pars(Offset_ProcessTableLength) <> PROCESS_TABLE_LENGTH Then Return False
        DebugWriteline("CDH7")
        If pars(Offset_ProcessTableStartPosition) <> PROCESS_TABLE_START_POSITION Then
          Return False
        End If
        DebugWriteline("CDH8")
        WaitForIdle(False)
        DebugWriteline("CDH9")
        If GetVal(Offset_BootloaderAvailable) <> 1 Then
          DebugWriteline("CDH10")
          ' Forcing rethrow makes the not-available exception leave the Catch below even when the
          ' caller passed False.
          rethrow = True
          Throw New BootloaderNotAvailableException
        End If
        Return True
      Catch ex As Exception
        DebugWriteline("CDH11" + ex.StackTrace)
        If rethrow Then
          Throw
        Else
          Return False
        End If
      End Try
    End Function

    ''' <summary>
    ''' Returns True at once when the control process already answers correctly. Otherwise it asks
    ''' the handler, boots the system as T12_1, loads and starts the control process as process 14,
    ''' waits, and checks again, this time letting every failure propagate.
    ''' </summary>
    Private Function CheckDriver() As Boolean
      DebugWriteline("CheckDriver rein")
      If CheckDriverHelper(False) Then
        DebugWriteline("CheckDriver raus false1")
        Return True
      End If
      Dim e As New System.ComponentModel.CancelEventArgs(False)

      RaiseEvent BootloaderFeedback(BootloaderInterface.FeedBackEnum.System_Not_Initialized, e)
      If e.Cancel Then
        DebugWriteline("CheckDriver raus e.cancle true")
        Return False
      End If
      RaiseEvent BootloaderProgress(2, e)

      _alreviaSystem.Boot(ProcessorType.T12_1)
      RaiseEvent BootloaderProgress(10, e)

      ' Load bootloader control process
      Dim p As New Process(_alreviaSystem, 14)
      p.Load("AlreVia-X-Bootloader.TC1D")
      p.Start()
      RaiseEvent BootloaderProgress(15, e)
      ' Pauses for PROCESS_TABLE_START_POSITION milliseconds, that is 100, before the second
      ' check.
      Threading.Thread.Sleep(PROCESS_TABLE_START_POSITION)
      If CheckDriverHelper(True) Then
        DebugWriteline("CheckDriver raus ende true")
        Return True
      End If
      DebugWriteline("CheckDriver raus exception")
      Throw New AlreViaSystemException("Could not load bootloader programming process.")
    End Function


  End Class
End Namespace
