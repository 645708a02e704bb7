' Talks to a TiCo module through the shared data arrays and a FIFO of a driver connection, using a
' claim, command, response and release handshake built around one random ID per instance. Each
' command first claims the module by pushing the ID into FIFO 204 and waiting until the Sperre
' position of Data202 shows that ID. It then writes the command block into Data202, polls Data201
' until a response with the same ID and command number arrives, and writes the ID to the Freigabe
' position to release the claim. Responses land in the instance buffer Ergebnis, from which the
' callers unpack parameters, registers, load, memory sizes, bootloader state or EEPROM bytes.
' Loading or flashing a process also copies the program words into Data203 first and reports
' progress through the Flash_fortschritt event. Two shared fields, the detected driver type and
' the reset flag, are set by istRichtigerProzess and Get_Par_All_and_Processstatus_TiCo, and they
' steer later bootloader, EEPROM, start and stop calls.
Namespace ADbasic6
Public Class ClassTiCo
    ''' <summary>
    ''' Driver connection passed in by the constructor; every read and write in this class goes
    ''' through its Datas and Fifos collections.
    ''' </summary>
    Private cADWin As AlreVia.Driver.ADwinSystem
    ''' <summary>
    ''' Response buffer for the latest command. Ergebnis_Abholen fills it from index 1, so index 1
    ''' holds the responder ID, 2 the command number, 3 the driver version, and payload word n sits
    ''' at index 3 + n. Each command overwrites it, so callers copy values out before they issue the
    ''' next command.
    ''' </summary>
    Private Ergebnis(1000) As Integer

    ''' <summary>
    ''' Timeout in milliseconds for both the claim poll and the response poll; divided by the 100 ms
    ''' poll interval it gives 10 attempts.
    ''' </summary>
    Private Const cTimeout As Integer = 1000

    ''' <summary>
    ''' Written to Data202 position ModuleNr with every command block.
    ''' </summary>
    Public ModulNr As Integer = 1
    ''' <summary>
    ''' The tick count is masked to a non-negative 31-bit value so that it fits the Integer seed of
    ''' Random.
    ''' </summary>
    Private R As New Random(DateAndTime.Now.Ticks And Integer.MaxValue)
    ''' <summary>
    ''' Non-negative number identifying this instance. It is pushed to claim the module, expected
    ''' back in Sperre and in each response's ErgebnisID, and written to Freigabe to release the
    ''' claim.
    ''' </summary>
    Private ID As Integer = R.Next()

    ''' <summary>
    ''' Must match the version the TiCo reports: istRichtigerProzess compares the low 8 bits, and
    ''' every response check compares the low 16 bits.
    ''' </summary>
    Private Const AktuelleTreiberVersion As Integer = 7

    Public Enum eTreibertyp
        Pro = 0
        Gold = 1
    End Enum
    ''' <summary>
    ''' Shared by all instances. istRichtigerProzess overwrites it with the type the TiCo reports,
    ''' and the bootloader and EEPROM calls use it to pick their values; it stays Pro until that
    ''' check has run.
    ''' </summary>
    Private Shared Treibertyp As eTreibertyp = eTreibertyp.Pro
    ''' <summary>
    ''' Shared flag copied from the last Get_Par_All_and_Processstatus_TiCo. While it is True, start
    ''' and stop requests are refused without talking to the module.
    ''' </summary>
    Private Shared TiCoImReset As Boolean = False

    ''' <summary>
    ''' Passed to Fehlermeldung together with an exception that escapes a load.
    ''' </summary>
    Private OwnerForm As Form

    Public Sub New(ByVal cADwin As AlreVia.Driver.ADwinSystem, ByVal OwnerForm As Form)
        cADWin = cADwin
        Me.OwnerForm = OwnerForm
        AlreVia.Driver.Tools.SetExtendedDebugPattern("AdWiN_All")
    End Sub

#Region "Helferfunktionen zum Lesen/Schreiben"

    ''' <summary>
    ''' Pushes one value into FIFO 204; it is used only by Anforderung, to queue this instance's ID
    ''' for the claim.
    ''' </summary>
    Private Sub FiFo204Wert_schreiben(ByVal Wert As Integer)
        cADWin.Fifos(204).SetAsInteger(Wert)
    End Sub

    ''' <summary>
    ''' Positions inside Data202 that form the command block and the claim handshake; the flash
    ''' progress counters at positions 17 and 18 are addressed by literal elsewhere.
    ''' </summary>
    Public Enum eData202

        'Parameter:
        ModuleNr = 1
        TiCoNr = 2

        'Parameter für jeden Befehl
        Befehl = 9
        Zusatz1 = 4
        Zusatz2 = 5

        'Kontrolle
        Anforderung = 10
        Freigabe = 11
        'Die folgenden Werte werden ausschließlich vom TiCo in Data202 geschrieben
        Sperre = 12
        TimeoutCount = 13
        Version = 14
        Treiber = 15
    End Enum

    ''' <summary>
    ''' Positions of the response header inside Data201. Because the response is read into Ergebnis
    ''' starting at index 1, these values index Ergebnis directly; FehlerCode coincides with the
    ''' first payload word.
    ''' </summary>
    Public Enum eData201
        'Daten die das TiCo zurückgibt
        ErgebnisID = 1
        ErgebnisBefehlsNr = 2
        ErgebnisTreiberVersion = 3
        FehlerCode = 4
    End Enum
    ''' <summary>
    ''' Writes a single value at the given Data202 position through a one-element array;
    ''' Data202Wert_lesen reads one value the same way.
    ''' </summary>
    Private Sub Data202Wert_schreiben(ByVal Pos As eData202, ByVal Wert As Integer)
        Dim ADwinWerte(0) As Integer
        ADwinWerte(0) = Wert
        cADWin.Datas(202).SetAsInteger(Pos, 1, ADwinWerte, 0)
    End Sub

    Private Function Data202Wert_lesen(ByVal Pos As eData202) As Integer
        Dim ADwinWerte(0) As Integer
        cADWin.Datas(202).GetAsInteger(Pos, 1, ADwinWerte, 0)
        Return ADwinWerte(0)
    End Function

    ''' <summary>
    ''' Polls Data201 every 100 ms, for up to Timeout / 100 attempts, until a response header with a
    ''' positive ID appears, and then validates it. Laenge is the number of payload words, so Laenge
    ''' + 3 words are read. A response is accepted only when its ID and command number match this
    ''' request, the error word is zero where it is checked, and the low 16 bits of the reported
    ''' driver version equal AktuelleTreiberVersion.
    ''' </summary>
    Private Function Ergebnis_Abholen(ByVal Befehl As eBefehle, ByVal Laenge As Integer, ByVal Timeout As Integer, Optional ByVal FehlerCode_Pruefen As Boolean = False, Optional ByVal FlashFortschritt As Boolean = False) As retTyp
        ' Timeout / 100 is a Double that is rounded to Integer, so 1000 gives 10 polls and 5000
        ' gives 50. The last poll returns without sleeping, so the actual wait is slightly under
        ' Timeout.
        Dim TimeoutCount As Integer = Timeout / 100
        Dim ADwinDaten(2) As Integer

        Debug.WriteLine("Erg: " & Befehl.ToString)

        Do
            If FlashFortschritt Then
                ' Data202 positions 17 and 18 hold the progress as done and total counts; they are
                ' copied into ADwinDaten(1) and ADwinDaten(2).
                cADWin.Datas(202).GetAsInteger(17, 2, ADwinDaten, 1)
                If ADwinDaten(1) > 0 Then
                    Try
                        ' Adding 0.5 before the conversion to Integer rounds the percentage: 3 of
                        ' 8 gives 37.5 + 0.5 = 38. A total of zero makes the division infinite,
                        ' the conversion then throws, and the empty Catch swallows the exception
                        ' so that polling continues.
                        Dim Prozent As Integer = ADwinDaten(1) / ADwinDaten(2) * 100 + 0.5
                        If Prozent < 0 Then Prozent = 0
                        If Prozent > 100 Then Prozent = 100
                        ' No 0 % event is raised here; Load_Bin raises that one itself before it
                        ' sends the command.
                        If Prozent > 0 Then
                            RaiseEvent Flash_fortschritt(Me, Prozent)
                        End If
                    Catch ex As Exception

                    End Try
                End If
            End If

            ' When the error code is checked, payload word 1 must be read even if the caller asked
            ' for no payload.
            If FehlerCode_Pruefen And Laenge = 0 Then Laenge = 1

            'Ergebnis Abholen:
            cADWin.Datas(201).GetAsInteger(1, Laenge + 3, Ergebnis, 1)

            ' A positive ID is taken as a finished response; any other value keeps the poll going.
            If Ergebnis(eData201.ErgebnisID) > 0 Then
                ' A response carrying a different ID is not waited out; it ends the call as a
                ' communication error.
                If Ergebnis(eData201.ErgebnisID) <> ID Then
                    Return retTyp.TiCoKommunikationsError
                End If

                If Ergebnis(eData201.ErgebnisBefehlsNr) <> Befehl Then
                    Return retTyp.TiCoKommunikationsError
                End If

                If FehlerCode_Pruefen AndAlso Ergebnis(eData201.FehlerCode) <> 0 Then
                    Return retTyp.TiCoFehlercode
                End If

                ' Only the low 16 bits carry the version; the upper half is masked off before the
                ' comparison.
                If (Ergebnis(eData201.ErgebnisTreiberVersion) And &HFFFF) <> AktuelleTreiberVersion Then
                    Return retTyp.FalscherTreiber
                End If

                Return retTyp.OK
            End If

            TimeoutCount -= 1
            If TimeoutCount <= 0 Then
                Debug.WriteLine("Timeout")
                Return retTyp.TiCoKommunikationsError
            End If

            System.Threading.Thread.Sleep(100)
        Loop
    End Function
#End Region
#Region "Ablaufsteuerung"
    ''' <summary>
    ''' Claims the TiCo by queuing this instance's ID in FIFO 204 and then polling the Sperre
    ''' position every 100 ms, until it shows that ID or Timeout / 100 attempts are used up. Each
    ''' successful claim must be paired with Freigabe, which the callers place in a Finally block.
    ''' </summary>
    Private Function Anforderung(ByVal Timeout As Integer) As retTyp
        Dim TimeoutCount As Integer = Timeout / 100

        FiFo204Wert_schreiben(ID)
        Debug.WriteLine("Anforderung")


        Do
            If Data202Wert_lesen(eData202.Sperre) = ID Then
                Return retTyp.OK
            End If

            TimeoutCount -= 1
            If TimeoutCount <= 0 Then Return retTyp.TiCoKommunikationsError

            System.Threading.Thread.Sleep(100)
        Loop
    End Function

    ''' <summary>
    ''' Releases the claim by writing this instance's ID to the Freigabe position. Because callers
    ''' run it from Finally, the release also happens when the command write or the response poll
    ''' fails. It is not called when Anforderung itself failed.
    ''' </summary>
    Private Function Freigabe() As Boolean
        Data202Wert_schreiben(eData202.Freigabe, ID)
        Debug.WriteLine("Freig " & ID.ToString)

    End Function
#End Region
#Region "Kommunikation"
    ''' <summary>
    ''' Builds the command block in ADwinDaten(1..9) and writes it to Data202 positions 1 to 9 in
    ''' one call: the module number at 1, the value 1 at 2, the two extra values at 4 and 5, the
    ''' command code at 9, and zeros at 3, 6, 7 and 8. Any exception from the driver becomes
    ''' ADwinError.
    ''' </summary>
    Private Function SchreibeBefehl(ByVal Befehl As eBefehle, Optional ByVal Zusatz1 As Integer = 0, Optional ByVal Zusatz2 As Integer = 0) As retTyp
        Dim ADwinDaten(20) As Integer

        ADwinDaten(2) = 1 'Version des Protokolls

        ADwinDaten(1) = ModulNr
        ADwinDaten(9) = Befehl
        ADwinDaten(4) = Zusatz1
        ADwinDaten(5) = Zusatz2

        Try
            'Adwin Schreiben:
            cADWin.Datas(202).SetAsInteger(1, 9, ADwinDaten, 1)
        Catch ex As Exception
            Return retTyp.ADwinError
        End Try

        Return retTyp.OK
    End Function

#Region "Prozess Abhängig"

    ''' <summary>
    ''' Reads the 160-word parameter block and unpacks it into AdwinDaten. It fills parameters 1 to
    ''' 80 from payload words 1 to 80, and for each of the four processes its global delay, run
    ''' state, debug info and status byte. It also refreshes the shared reset flag that
    ''' Start_Process_TiCo and Stop_Process_TiCo check.
    ''' </summary>
    Public Function Get_Par_All_and_Processstatus_TiCo(ByVal AdwinDaten As ADbasic6.ClassADwinTimer.ClassADwinDaten) As retTyp
        Try
            Dim Ret As retTyp

            'Anforderung:
            Ret = Anforderung(cTimeout)
            If Ret <> retTyp.OK Then Return Ret

            ' Once the claim is held, the Finally block makes Freigabe run on every path,
            ' including the early Return after a failed command write.
            Try
                'Befehl schreiben:
                Ret = SchreibeBefehl(eBefehle.Get_Par_all)
                If Ret <> retTyp.OK Then Return Ret

                'Ergebnis Abholen:
                Ret = Ergebnis_Abholen(eBefehle.Get_Par_all, 160, cTimeout)
            Finally
                Freigabe()
            End Try

            If Ret <> retTyp.OK Then Return Ret

            ' 160 \ 2 = 80, so Parameter(1) to Parameter(80) receive Ergebnis(4) through
            ' Ergebnis(83).
            For i = 1 To 160 \ 2
                AdwinDaten.Parameter(i) = Ergebnis(3 + i)
            Next

            ' Ergebnis(160) is payload word 157; zero there means the TiCo is in reset.
            AdwinDaten.TiCoImReset = (Ergebnis(160) = 0)
            TiCoImReset = AdwinDaten.TiCoImReset

            AdwinDaten.DebugFehlerVorhanden = False
            ' The bit with value 32 in Ergebnis(148) is one debug flag, copied to all four
            ' processes. Ergebnis(148) is also process 1's status byte, but only its low five bits
            ' are decoded below, so the two uses do not overlap.
            AdwinDaten.MitDebugInformation(1) = ((Ergebnis(148) And 32) > 0)
            For Pro = 1 To 4
                With AdwinDaten
                    .MitDebugInformation(Pro) = .MitDebugInformation(1)

                    ' For process Pro, the delay sits at Ergebnis(131 + Pro), which is payload
                    ' word 128 + Pro and the same parameter number Set_Delay_TiCo writes. The run
                    ' state is payload word 136 + Pro, the debug info is payload word 148 + Pro,
                    ' and the status byte is at Ergebnis(147 + Pro).
                    .Globaldelay(Pro) = Ergebnis(131 + Pro)
                    .ProcessStatus(Pro) = If(Ergebnis(131 + Pro + 8) = 0, AlreVia.Driver.ProcessStatus.[Stop], AlreVia.Driver.ProcessStatus.Running)
                    .DebugInfo(Pro) = Ergebnis(151 + Pro)
                    ' A non-zero debug info on any process sets the summary flag, which was
                    ' cleared before the loop.
                    If .DebugInfo(Pro) <> 0 Then .DebugFehlerVorhanden = True

                    ' During a reset all four processes are reported as unloaded and without a
                    ' trigger, whatever their status bytes say.
                    If .TiCoImReset Then
                        .ProcessLoaded(Pro) = False
                        .ProcessHigh(Pro) = False
                        .TiCoTriggerTyp(Pro) = ClassADwinTimer.eTiCoTriggerTyp.None
                    Else
                        ' Bits 0 and 1 of the status byte: 0 or 2 mean loaded and high, 1 means
                        ' neither, and 3 means loaded but not high.
                        Select Case (Ergebnis(147 + Pro) And &H3)
                            Case 0, 2
                                .ProcessLoaded(Pro) = True
                                .ProcessHigh(Pro) = True
                            Case 1
                                .ProcessLoaded(Pro) = False
                                .ProcessHigh(Pro) = False
                            Case 3
                                .ProcessLoaded(Pro) = True
                                .ProcessHigh(Pro) = False
                        End Select

                        ' Bits 2 to 4 select the trigger type; values 4 to 7 match no case and
                        ' leave the previous TiCoTriggerTyp unchanged. Example: status 7 gives low
                        ' bits 3, so loaded but not high, and (7 >> 2) And 7 = 1, so Extern.
                        Select Case ((Ergebnis(147 + Pro) >> 2) And &H7)
                            Case 0 : .TiCoTriggerTyp(Pro) = ClassADwinTimer.eTiCoTriggerTyp.Timer
                            Case 1 : .TiCoTriggerTyp(Pro) = ClassADwinTimer.eTiCoTriggerTyp.Extern
                            Case 2 : .TiCoTriggerTyp(Pro) = ClassADwinTimer.eTiCoTriggerTyp.None
                            Case 3 : .TiCoTriggerTyp(Pro) = ClassADwinTimer.eTiCoTriggerTyp.ADwinCPU
                        End Select
                    End If
                End With
            Next
            Return Ret
        Catch ex As Exception
            Return retTyp.ADwinError
        End Try
    End Function
#End Region

    ''' <summary>
    ''' Uses the same handshake with a 14-word response; registers 1 to 14 come from Ergebnis(4)
    ''' through Ergebnis(17).
    ''' </summary>
    Public Function Get_All_Register_TiCo(ByVal AdwinDaten As ADbasic6.ClassADwinTimer.ClassADwinDaten) As retTyp
        Try
            Dim Ret As retTyp

            'Anforderung:
            Ret = Anforderung(cTimeout)
            If Ret <> retTyp.OK Then Return Ret
            Try

                'Befehl schreiben:
                Ret = SchreibeBefehl(eBefehle.Get_All_registers)
                If Ret <> retTyp.OK Then Return Ret

                'Ergebnis Abholen:
                Ret = Ergebnis_Abholen(eBefehle.Get_All_registers, 14, cTimeout)
            Finally
                Freigabe()
            End Try
            If Ret <> retTyp.OK Then Return Ret

            For i = 1 To 14
                AdwinDaten.Registers(i) = Ergebnis(3 + i)
            Next

            Return retTyp.OK
        Catch exp As Exception
            Return retTyp.ADwinError
        End Try
    End Function

    ''' <summary>
    ''' Reads a single payload word, Ergebnis(4), as the load value.
    ''' </summary>
    Public Function Get_Auslastung_TiCo(ByVal AdwinDaten As ADbasic6.ClassADwinTimer.ClassADwinDaten) As retTyp
        Try
            Dim Ret As retTyp

            'Anforderung:
            Ret = Anforderung(cTimeout)
            If Ret <> retTyp.OK Then Return Ret
            Try
                'Befehl schreiben:
                Ret = SchreibeBefehl(eBefehle.Get_Auslastung)
                If Ret <> retTyp.OK Then Return Ret

                Ret = Ergebnis_Abholen(eBefehle.Get_Auslastung, 1, cTimeout)
            Finally
                Freigabe()
            End Try

            If Ret <> retTyp.OK Then Return Ret

            AdwinDaten.Auslastung = Ergebnis(3 + 1)

            Return retTyp.OK
        Catch exp As Exception
            Return retTyp.ADwinError
        End Try
    End Function

    ''' <summary>
    ''' Starts process Nr, which is sent as the first extra value. When the last parameter read
    ''' reported a reset, an info dialog is shown and nothing is sent. The response carries no
    ''' payload, so only the header checks decide the result.
    ''' </summary>
    Public Function Start_Process_TiCo(ByVal Nr As Integer) As retTyp
        If TiCoImReset Then
            InfoDialog(ModulGlobal.eInfo.TiCo_Im_Reset)
            Return retTyp.Fehler
        End If
        'Syntax: res = Start_Process_TiCo (Number)
        Try
            Dim Ret As retTyp

            'Anforderung:
            Ret = Anforderung(cTimeout)
            If Ret <> retTyp.OK Then Return Ret
            Try
                'Befehl schreiben:
                Ret = SchreibeBefehl(eBefehle.Start_Process, Nr, 0)
                If Ret <> retTyp.OK Then Return Ret

                Ret = Ergebnis_Abholen(eBefehle.Start_Process, 0, cTimeout)
            Finally
                Freigabe()
            End Try

            Return Ret
        Catch exp As Exception
            Return retTyp.ADwinError
        End Try
    End Function
    ''' <summary>
    ''' Works like Start_Process_TiCo, but during a reset it returns Fehler silently, without a
    ''' dialog.
    ''' </summary>
    Public Function Stop_Process_TiCo(ByVal Nr As Integer) As retTyp
        If TiCoImReset Then
            Return retTyp.Fehler
        End If
        'Syntax: res = Stop_Process_TiCo (Number)
        Try
            Dim Ret As retTyp

            'Anforderung:
            Ret = Anforderung(cTimeout)
            If Ret <> retTyp.OK Then Return Ret
            Try
                'Befehl schreiben:
                Ret = SchreibeBefehl(eBefehle.Stop_Process, Nr)
                If Ret <> retTyp.OK Then Return Ret

                'Ergebnis Abholen:
                Ret = Ergebnis_Abholen(eBefehle.Stop_Process, 0, cTimeout)
            Finally
                Freigabe()
            End Try

            Return Ret
        Catch exp As Exception
            Return retTyp.ADwinError
        End Try
    End Function
    ''' <summary>
    ''' Sends the reset command with no payload. It is called only at the end of Load_Resource_Bin,
    ''' whose result it does not change.
    ''' </summary>
    Private Function Reset_TiCo() As retTyp
        'Syntax: res = Reset_TiCo
        Try
            'Anforderung:
            Dim Ret = Anforderung(cTimeout)
            If Ret <> retTyp.OK Then Return Ret
            Try
                'Befehl schreiben:
                Ret = SchreibeBefehl(eBefehle.Reset)
                If Ret <> retTyp.OK Then Return Ret

                'Ergebnis abholen:
                Ret = Ergebnis_Abholen(eBefehle.Reset, 0, cTimeout)
            Finally
                Freigabe()
            End Try

            Return Ret
        Catch exp As Exception
            Return retTyp.ADwinError
        End Try
    End Function
    ''' <summary>
    ''' Sets a process delay by writing parameter 128 + Nr through Set_Par. For Nr = 2 that is
    ''' parameter 130, which Get_Par_All_and_Processstatus_TiCo reads back as Ergebnis(133), the
    ''' Globaldelay of process 2.
    ''' </summary>
    Public Function Set_Delay_TiCo(ByVal Nr As Integer, ByVal Delay As Integer) As retTyp
        Try
            'Anforderung:
            Dim Ret = Anforderung(cTimeout)
            If Ret <> retTyp.OK Then Return Ret
            Try
                'Befehl schreiben:
                Ret = SchreibeBefehl(eBefehle.Set_Par, 128 + Nr, Delay)
                If Ret <> retTyp.OK Then Return Ret

                Ret = Ergebnis_Abholen(eBefehle.Set_Par, 0, cTimeout)
            Finally
                Freigabe()
            End Try

            Return Ret
        Catch exp As Exception
            Return retTyp.ADwinError
        End Try
    End Function

    ''' <summary>
    ''' Writes new_value to parameter par_nr; no range check is made on this side, so only the
    ''' TiCo's response header decides success.
    ''' </summary>
    Public Function Set_Par_TiCo(ByVal par_nr As Integer, ByVal new_value As Integer) As retTyp
        Try
            'Anforderung:
            Dim Ret = Anforderung(cTimeout)
            If Ret <> retTyp.OK Then Return Ret
            Try
                'Befehl schreiben:
                Ret = SchreibeBefehl(eBefehle.Set_Par, par_nr, new_value)
                If Ret <> retTyp.OK Then Return Ret

                'Ergebnis Abholen:
                Ret = Ergebnis_Abholen(eBefehle.Set_Par, 0, cTimeout)
            Finally
                Freigabe()
            End Try
            Return Ret
        Catch exp As Exception
            Return retTyp.ADwinError
        End Try
    End Function

    ''' <summary>
    ''' Reads eight payload words that describe the module. Memory sizes are payload words 1, 2, 3
    ''' and 6, scaled by 1024 or by 1024 * 1024; the frequency is word 4 as it stands, and presence
    ''' means word 7 is positive.
    ''' </summary>
    Public Function Tico_Info(ByVal AdwinDaten As ClassADwinTimer.ClassADwinDaten) As retTyp
        Try
            'Anforderung:
            Dim Ret = Anforderung(cTimeout)
            If Ret <> retTyp.OK Then Return Ret
            Try
                'Befehl schreiben:
                Ret = SchreibeBefehl(eBefehle.TiCo_Info)
                If Ret <> retTyp.OK Then Return Ret
                'Ergebnis Abholen:
                Ret = Ergebnis_Abholen(eBefehle.TiCo_Info, 8, cTimeout)
            Finally
                Freigabe()
            End Try
            If Ret <> retTyp.OK Then Return Ret

            AdwinDaten.TiCoVorhanden = (Ergebnis(10) > 0)

            AdwinDaten.Mem_DX = Ergebnis(4) * 1024 * 1024
            AdwinDaten.Mem_PM = Ergebnis(5) * 1024
            AdwinDaten.Mem_DM = Ergebnis(6) * 1024
            AdwinDaten.TiCoFrequenz = Ergebnis(7)
            AdwinDaten.Mem_SX = Ergebnis(9) * 1024 * 1024

            Return Ret
        Catch exp As Exception
            Return retTyp.ADwinError
        End Try
    End Function


#Region "BootLoader"
    ''' <summary>
    ''' Switches the bootloader on or off. The first extra value depends on the detected driver
    ''' type; a type other than Pro or Gold leaves it at 0, and the call returns Fehler without
    ''' claiming the module. The second extra value is 1 to enable and 0 to disable.
    ''' </summary>
    Public Function Enable_Bootloader_TiCo(ByVal enable As Boolean) As retTyp
        Dim Version As Integer = 0
        If Treibertyp = eTreibertyp.Pro Then
            Version = 55
        End If
        If Treibertyp = eTreibertyp.Gold Then
            Version = &H7F
        End If
        If Version = 0 Then Return retTyp.Fehler

        Try
            'Anforderung:
            Dim Ret = Anforderung(cTimeout)
            If Ret <> retTyp.OK Then Return Ret
            Try
                'Befehl schreiben:
                Ret = SchreibeBefehl(eBefehle.Enable_Bootloader, Version, IIf(enable, 1, 0))
                If Ret <> retTyp.OK Then Return Ret

                'Ergebnis Abholen:
                Ret = Ergebnis_Abholen(eBefehle.Enable_Bootloader, 0, cTimeout)
            Finally
                Freigabe()
            End Try
            Return Ret
        Catch exp As Exception
            Return retTyp.ADwinError
        End Try
    End Function

    ''' <summary>
    ''' Queries the bootloader state with the same type-dependent value. enabled is assigned only
    ''' when the response is OK, and it is True only when payload word 1 equals 1; otherwise it
    ''' keeps the value the caller passed in.
    ''' </summary>
    Public Function Get_Enable_Bootloader_TiCo(ByRef enabled As Boolean) As retTyp
        Dim Version As Integer = 0
        If Treibertyp = eTreibertyp.Pro Then
            Version = 55
        End If
        If Treibertyp = eTreibertyp.Gold Then
            Version = &H7F
        End If
        If Version = 0 Then Return retTyp.Fehler

        Try
            'Anforderung:
            Dim Ret = Anforderung(cTimeout)
            If Ret <> retTyp.OK Then Return Ret
            Try

                'Befehl schreiben:
                Ret = SchreibeBefehl(eBefehle.Get_Enable_Bootloader, Version, 1)
                If Ret <> retTyp.OK Then Return Ret

                'Ergebnis Abholen:
                Ret = Ergebnis_Abholen(eBefehle.Get_Enable_Bootloader, 1, cTimeout)
                If Ret <> retTyp.OK Then Return Ret
                enabled = (Ergebnis(3 + 1) = 1)
            Finally
                Freigabe()
            End Try
            Return Ret
        Catch exp As Exception
            Return retTyp.ADwinError
        End Try
    End Function

    ''' <summary>
    ''' Reads Anzahl words, starting at EEPROM address Adresse, into Ergebnis(4) onward. It sends
    ''' the same command code as the bootloader query, with the address and the count as the extra
    ''' values. Nothing is copied out, so callers read Ergebnis right after an OK; Anzahl + 3 words
    ''' must fit the 1000 slots from index 1.
    ''' </summary>
    Public Function Get_EEProm_Werte(ByVal Adresse As Integer, ByVal Anzahl As Integer) As retTyp
        Try
            'Anforderung:
            Dim Ret = Anforderung(cTimeout)
            If Ret <> retTyp.OK Then Return Ret
            Try
                'Befehl schreiben:
                Ret = SchreibeBefehl(eBefehle.Get_Enable_Bootloader, Adresse, Anzahl)
                If Ret <> retTyp.OK Then Return Ret

                'Ergebnis Abholen:
                Ret = Ergebnis_Abholen(eBefehle.Get_Enable_Bootloader, Anzahl, cTimeout)
            Finally
                Freigabe()
            End Try
            Return Ret
        Catch exp As Exception
            Return retTyp.ADwinError
        End Try
    End Function

    ''' <summary>
    ''' Reads 28 EEPROM words at an address that depends on the driver type and builds a text of a
    ''' 20-character name followed by a local timestamp; each word carries one byte in its low 8
    ''' bits. Returns an empty string for an unknown driver type, a failed read or an erased byte
    ''' (&amp;HFF) in the name, and "???" on any exception.
    ''' </summary>
    Public Function GetFileNameAndDate() As String
        Dim txt As String = ""
        Try
            Dim i, k As Integer
            Dim Adresse As Integer = 0
            If Treibertyp = eTreibertyp.Pro Then
                Adresse = 100
            End If
            If Treibertyp = eTreibertyp.Gold Then
                Adresse = &H1E4
            End If
            If Adresse = 0 Then Return txt


            If Get_EEProm_Werte(Adresse, 28) <> retTyp.OK Then
                Return txt
            End If

            ' The name bytes are payload words 9 to 28, taken in groups of four with each group
            ' read in reverse. For i = 8 that means Ergebnis(15), 14, 13 and 12; five groups give
            ' 20 characters.
            For i = 8 To 24 Step 4
                For k = 3 To 0 Step -1
                    Dim Daten As Integer = Ergebnis(3 + 1 + i + k) And &HFF
                    If Daten = &HFF Then
                        Return ""
                    End If
                    txt &= Chr(Daten)
                Next
            Next

            Dim Sekunden As Integer = 0

            'Zeit auslesen TimeStamp 4 Bytes
            For i = 0 To 3
                Sekunden *= 256
                Dim Daten As Integer = Ergebnis(3 + 1 + i) And &HFF
                Sekunden += Daten
            Next

            ' The seconds count from 1 January 1970 and are marked as UTC, so ToLocalTime shifts
            ' them into the local zone; the text uses the current culture's default format.
            Dim d As DateTime = New DateTime(1970, 1, 1).AddSeconds(Sekunden)
            d = DateTime.SpecifyKind(d, DateTimeKind.Utc)
            txt &= "   " & d.ToLocalTime.ToString
        Catch exp As Exception
            txt = "???"
        End Try
        Return txt
    End Function
#End Region
#End Region
#Region "Hilfsprogramm"


    ''' <summary>
    ''' Checks that the expected TiCo program answers. It clears the Treiber position, waits 50 ms
    ''' and requires the TiCo to have written a fixed marker value back. The Version word is then
    ''' split: its upper 16 bits give the driver type and must equal the argument, and its low 8
    ''' bits must equal AktuelleTreiberVersion. Any exception counts as False.
    ''' </summary>
    Public Function istRichtigerProzess(ByVal Treibertyp As ClassTiCo.eTreibertyp) As Boolean
        Try
            'Testen ob der TiCo da ist:
            Data202Wert_schreiben(eData202.Treiber, 0)
            System.Threading.Thread.Sleep(50)
            If Data202Wert_lesen(eData202.Treiber) <> 30061972 Then
                Return False
            End If

            Dim Ver As Integer = Data202Wert_lesen(eData202.Version) 'Versionsstand
            ' The parameter shadows the shared field, so the class name is needed to reach it. The
            ' reported type is stored even when the checks below then return False.
            ClassTiCo.Treibertyp = Ver >> 16
            If (Ver >> 16) <> Treibertyp Then
                Return False
            End If
            If (Ver And &HFF) <> AktuelleTreiberVersion Then
                Return False
            End If
        Catch ex As Exception
            Return False
        End Try
        Return True
    End Function

#Region "Prozess laden"
    ''' <summary>
    ''' Loads a binary file of 32-bit little-endian words and sends it with the Load or Flash
    ''' command. The words go into Data203 from index 1, after the array is grown if it is too
    ''' small; then the command is issued and the response's first payload word is turned into a
    ''' message text. The claim is held from before the buffer write until the error code has been
    ''' read.
    ''' </summary>
    Private Function Load_Bin(ByVal Dateiname As String, Optional ByVal Befehl As eBefehle = eBefehle.Load) As retTyp
        Dim Wert(32768) As Integer
        Dim Groesse As Integer
        Dim Fehlertext As String = ""
        Dim Zeit As Integer

        Dim Reader As IO.FileStream = Nothing
        Try
            If Not FileExists(Dateiname) Then Return retTyp.Fehler

            Dim BinReader As IO.BinaryReader
            Reader = New IO.FileStream(Dateiname, IO.FileMode.Open, IO.FileAccess.Read)
            BinReader = New IO.BinaryReader(Reader)

            ' Length / 4 is rounded to whole words. Wert(i) holds word i, starting at 1 to match
            ' the write into Data203 from index 1.
            Groesse = Reader.Length / 4
            ReDim Wert(Groesse)

            For i As Integer = 1 To Groesse
                Wert(i) = BinReader.ReadInt32
            Next

            BinReader.Close()
            Reader.Close()
        Catch
            If Reader IsNot Nothing Then Reader.Close()
            Return retTyp.Fehler
        End Try

        Try
            'Anforderung:
            Dim Ret = Anforderung(cTimeout)
            If Ret <> retTyp.OK Then Return Ret
            Try
                ' Progress is reported as 0 before the progress counters are cleared.
                RaiseEvent Flash_fortschritt(Me, 0)

                'Lesen ob CompilerOptions richtig eingestellt sind
                Dim ProgrammSaveData(2) As Integer
                ' Writes two zeros to positions 17 and 18, the progress counters that
                ' Ergebnis_Abholen reads, so progress from an earlier transfer is not reported
                ' again.
                cADWin.Datas(202).SetAsInteger(17, 2, ProgrammSaveData, 0)
                ' Data203 must hold more than Groesse words. Otherwise it is recreated with
                ' Groesse + 10 entries, with the last argument chosen by the configured processor
                ' setting, and its length is checked again after 100 ms; a length still below
                ' Groesse aborts with the wrong-firmware message.
                If cADWin.Datas(203).Length <= Groesse Then
                    If FCompilerOptions.intProcessor = 12 Then
                        cADWin.Datas(203).Create(System.TypeCode.Int32, Groesse + 10, 2)
                    Else
                        cADWin.Datas(203).Create(System.TypeCode.Int32, Groesse + 10, 3)
                    End If
                    System.Threading.Thread.Sleep(100)
                    If cADWin.Datas(203).Length < Groesse Then
                        'Falsche Firmware im TiCo!
                        Fehlermeldung(ModulGlobal.eFehlermeldung.TiCo_Fehler_Wrong_Firmware, "")
                        Return retTyp.Fehler
                    End If

                End If

                cADWin.Datas(203).SetAsInteger(1, Groesse, Wert, 1)

                'Befehl schreiben:
                Ret = SchreibeBefehl(Befehl)
                If Ret = retTyp.OK Then
                    'Ergebnis Abholen:
                    'Timeout berechnen:
                    Zeit = 2000
                    If Befehl = eBefehle.Flash Then
                        Zeit = 2 * CInt(Groesse * 4 / 51.2) + 5000
                    End If

                    ' One payload word is read for the TiCo's load result, with progress reporting
                    ' switched on.
                    Ret = Ergebnis_Abholen(Befehl, 1, Zeit, , True)
                End If

                If Ret = retTyp.OK Then
                    'Testen ob Fehlercode zurückgekommen ist:
                    Select Case Ergebnis(3 + 1)
                        Case 0 : Fehlertext = ""
                        Case 1 : Fehlertext = "Invalid processor number !"
                        Case 2 : Fehlertext = "Program memory too small !"
                        Case 3 : Fehlertext = "Data memory too small !"
                        Case 4 : Fehlertext = "Programm and data memory to small !"
                        Case 5 : Fehlertext = "Password wrong !"
                        Case 6 : Fehlertext = "DRAM memory too small !"
                        Case 7 : Fehlertext = "EEPROM to small !"
                        Case 10 : Fehlertext = "SRAM memory too small !"
                        Case 11 : Fehlertext = "Invalid process datas !"
                        Case 12 : Fehlertext = "Wrong TiCo processor !"
                        Case -2 : Fehlertext = "No TiCo found at this module address !"
                        Case Else : Fehlertext = "unknown No.:" & Ergebnis(3 + 1).ToString
                    End Select
                    If Ergebnis(3 + 1) <> 0 Then
                        Ret = retTyp.TiCoFehlercode
                    End If
                End If
            Finally
                Freigabe()
            End Try

            ' Reached after the claim is released whenever the buffer check passed, and called
            ' with an empty text when no TiCo error code came back.
            Fehlermeldung(ModulGlobal.eFehlermeldung.TiCo_Fehler, Fehlertext)
            Return Ret
        Catch exp As Exception
            Fehlermeldung(exp, OwnerForm)
            Return retTyp.ADwinError
        End Try
    End Function

    ''' <summary>
    ''' Performs the same transfer as Load_Bin, but from bytes already in memory, always with the
    ''' Load command and a fixed 5000 ms timeout, and without clearing or reporting progress. After
    ''' a 100 ms pause the module is reset on every path that gets that far, including a failed
    ''' claim, and the result of the reset is ignored.
    ''' </summary>
    Public Function Load_Resource_Bin(ByVal Bytes() As Byte) As retTyp
        Dim Wert(32768) As Integer
        Dim Groesse As Integer
        Dim Fehlertext As String = ""
        Dim Zeit As Integer

        Try
            Groesse = Bytes.GetLength(0) / 4
            ReDim Wert(Groesse)
            ' The destination offset of 4 bytes puts the first word at Wert(1), the same layout
            ' Load_Bin builds with BinaryReader.
            Buffer.BlockCopy(Bytes, 0, Wert, 4, Bytes.GetLength(0))


        Catch ex As Exception
            Return retTyp.Fehler
        End Try

        Try
            'Anforderung:
            Dim Ret = Anforderung(cTimeout)
            If Ret = retTyp.OK Then
                Try

                    'Lesen ob CompilerOptions richtig eingestellt sind
                    If cADWin.Datas(203).Length <= Groesse Then
                        If FCompilerOptions.intProcessor = 12 Then
                            cADWin.Datas(203).Create(System.TypeCode.Int32, Groesse + 10, 2)
                        Else
                            cADWin.Datas(203).Create(System.TypeCode.Int32, Groesse + 10, 3)
                        End If
                        System.Threading.Thread.Sleep(100)
                        If cADWin.Datas(203).Length < Groesse Then
                            'Falsche Firmware im TiCo!
                            Fehlermeldung(ModulGlobal.eFehlermeldung.TiCo_Fehler_Wrong_Firmware, "")
                            Return retTyp.Fehler
                        End If
                    End If

                    cADWin.Datas(203).SetAsInteger(1, Groesse, Wert, 1)

                    'Befehl schreiben:
                    Ret = SchreibeBefehl(eBefehle.Load)
                    If Ret = retTyp.OK Then
                        'Ergebnis Abholen:
                        Ret = Ergebnis_Abholen(eBefehle.Load, 1, 5000)
                    End If

                    If Ret = retTyp.OK Then
                        'Testen ob Fehlercode zurückgekommen ist:
                        Select Case Ergebnis(3 + 1)
                            Case 0 : Fehlertext = ""
                            Case 1 : Fehlertext = "Invalid processor number !"
                            Case 2 : Fehlertext = "Program memory too small !"
                            Case 3 : Fehlertext = "Data memory too small !"
                            Case 4 : Fehlertext = "Programm and data memory to small !"
                            Case 5 : Fehlertext = "Password wrong !"
                            Case 6 : Fehlertext = "DRAM memory too small !"
                            Case 7 : Fehlertext = "EEPROM to small !"
                            Case 10 : Fehlertext = "SRAM memory too small !"
                            Case 11 : Fehlertext = "Invalid process datas !"
                            Case 12 : Fehlertext = "Wrong TiCo processor !"
                            Case -2 : Fehlertext = "No TiCo found at this module address !"
                            Case Else : Fehlertext = "unknown No.:" & Ergebnis(3 + 1).ToString
                        End Select
                        If Ergebnis(3 + 1) <> 0 Then
                            Ret = retTyp.TiCoFehlercode
                        End If
                    End If
                Finally
                    Freigabe()
                End Try

                Fehlermeldung(ModulGlobal.eFehlermeldung.TiCo_Fehler, Fehlertext)
            End If

            System.Threading.Thread.Sleep(100)
            Reset_TiCo()
            Return Ret
        Catch exp As Exception
            Fehlermeldung(exp, OwnerForm)
            Return retTyp.ADwinError
        End Try
    End Function

    ''' <summary>
    ''' Raised with 0 at the start of a Load_Bin transfer, and with 1 to 100 percent while
    ''' Ergebnis_Abholen polls a load or a flash.
    ''' </summary>
    Public Event Flash_fortschritt(ByVal sender As Object, ByVal Prozent As Integer)

    ''' <summary>
    ''' Both entry points share Load_Bin; only the command differs, and with it the response
    ''' timeout.
    ''' </summary>
    Public Function LoadProcess_TiCo(ByVal Dateiname As String) As retTyp
        Return Load_Bin(Dateiname, eBefehle.Load)
    End Function

    Public Function FlashProcess_TiCo(ByVal Dateiname As String) As retTyp
        Return Load_Bin(Dateiname, eBefehle.Flash)
    End Function
#End Region

#End Region
#Region "Interne Enums und Exec"

#Region "Enum"
    ''' <summary>
    ''' Command codes written to the Befehl position of Data202 and expected back in
    ''' ErgebnisBefehlsNr.
    ''' </summary>
    Public Enum eBefehle
        Load = 1
        Flash = 2
        Set_Par = 3
        Get_Par_all = 4

        Get_Auslastung = 5

        Start_Process = 6
        Stop_Process = 7

        Get_Enable_Bootloader = 8
        Enable_Bootloader = 9

        Get_All_registers = 10

        TiCo_Info = 11

        Reset = 16

    End Enum

    ''' <summary>
    ''' Result of every command method: OK is 0, and the other values number on from 1 in the order
    ''' shown.
    ''' </summary>
    Public Enum retTyp
        OK = 0
        ADwinError
        TiCoKommunikationsError
        TiCoFehlercode
        Fehler
        FalscherTreiber
    End Enum
#End Region

#End Region
    Public Class TiCoException
        Inherits Exception

        Public Sub New(ByVal Message As String)
            MyBase.New(Message)
        End Sub
    End Class
End Class
End Namespace
