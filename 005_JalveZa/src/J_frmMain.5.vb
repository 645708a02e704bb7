Imports System.IO

Partial Public Class J_frmMain
    Inherits JKomponente.J_Form

    ''' <summary>
    ''' Generates CAN access code from every active unit, message and signal of the loaded CAN
    ''' databases and writes it to disk. Settings come from frmADwin, and from frmOnlineModus where
    ''' blnOnlinemode is True; online mode also forces dynamic transmit and the shared DATA array.
    ''' An empty strFilename opens a dialog. If the dialog is cancelled the path stays empty and
    ''' nothing is generated. blnBeispiel builds only from the first rows to fill the example
    ''' labels, and returns before any file is written. All text is collected in lists first and
    ''' written in one pass at the end.
    ''' </summary>
    Sub Quellcode_erstellen(Optional ByVal strFilename As String = "", Optional ByVal blnOnlinemode As Boolean = False, Optional ByVal blnBeispiel As Boolean = False)
        ' The progress window is created on every call but shown only outside example mode. The
        ' Finally block disposes it on every way out, including the early Exit Sub paths taken on
        ' configuration errors.
        Dim frmQuellcode As New formProgressBar
        Dim blnStringEin As Boolean
        ' Counts active messages. The count sizes the DATA array (count times intByteProMessage)
        ' and bounds the block loop emitted in Copy_Messages. It must therefore advance exactly
        ' once per active message, in step with intAktMessage, or the array and the #DEFINE
        ' offsets disagree.
        Dim intAnzMessage As Integer = 0
        Dim intAnzSignal As Integer = 0
        ' Float and long signals are numbered separately. The counter gives each signal its pair
        ' of slots in its online array: the nth signal of a kind uses slots 2n-1 and 2n, and the
        ' final counts size the two arrays.
        Dim intAnzSignalFloat As Integer = 0
        Dim intAnzSignallong As Integer = 0
        ' Number of channel rows in the multiple can_no mode. It is set from the module count
        ' below, and it bounds the row loops in Init_ and Copy_Messages.
        Dim intAnzCanBox As Integer
        ' Positions in the Simulink read and write lists where the current message's header lines
        ' are inserted once its signals are done. They are recorded when the message's first
        ' active signal is reached, so the header lands in front of that signal's code.
        Dim intReadInsert As Integer
        Dim intWriteInsert As Integer
        ' Completes a two-dimensional index such as DATA_n[(module-1) * 2 + can_no][name + i].
        ' For module 3, can_no 2 the row is (3-1) * 2 + 2 = 6. Gold systems use can_no alone
        ' and ADwinLight has no row.
        Dim strAnfangboxSignal As String = "(module-1) * 2 + can_no]["
        Dim strExtended As String
        Dim strCANDataFloat As String
        Dim strCANData As String
        Dim strkanaloffset As String = ""
        ' Comma placed after the loop arguments in Init_all calls, as in
        ' set_can_baudrate(i,j,500000). On ADwinLight it becomes empty together with the
        ' arguments, which gives set_can_baudrate(500000).
        Dim strMsgAdd As String = ","
        ' Argument list used inside the emitted Init_all loops: the loop variables i and j on
        ' ADwinPro, only j on ADwinGold, and nothing on ADwinLight.
        Dim strModMsgAdd As String = "i,j"
        Dim strCANDataLong As String
        ' Separator between the module and channel parameters and buffer[] or value in the
        ' generated Get_, Set_ and Write_ headers. It is recomputed as soon as the header text is
        ' known.
        Dim strTrennungModuleFunctionHeader As String = ","
        ' Prefix for ADwinPro II library calls, so init_can becomes P2_init_can and Read_Msg
        ' becomes P2_Read_Msg. It stays empty for every other system.
        Dim strP2 As String = ""
        Dim ProgressPosition As Point
        ' The hex display state is captured before the reload switches the view to decimal. The
        ' Finally block clicks the hex menu again only when this flag was set, so the user's view
        ' is restored exactly once.
        Dim blnHex As Boolean = mnuHEX.Checked

        ' Library read call used in each Receive_. It is replaced per message by the consistent or
        ' the plain variant, with the P2_ prefix where needed.
        Dim strReceive As String = "Read_Msg"

        Dim myMsg As ArrayList
        Dim myDefine As ArrayList
        Dim myList As ArrayList
        Dim myMessageList As ArrayList
        Dim myinclude As ArrayList
        Dim myinitList As ArrayList
        Dim myVariablenlist As ArrayList
        Dim myGetComments As ArrayList
        Dim myInitComments As ArrayList
        Dim myReceiveComments As ArrayList
        Dim myCommentList As ArrayList
        Dim mySendComments As ArrayList
        Dim mySetComments As ArrayList
        Dim myTimeStampComments As ArrayList
        Dim mySetPhysicalComments As ArrayList
        Dim myWork As ArrayList
        Dim myProjectfile As ArrayList
        Dim myFunctionList As ArrayList
        Dim myMsgAdmin As ArrayList
        Dim myGetPhysicalList As ArrayList
        Dim mySetPhysicalList As ArrayList
        Dim BeginSave As DateTime
        ' ID_length of the previous active message, and whether every active message so far had
        ' the same one. Both span all databases. Once the flag turns False it stays False, and it
        ' is checked only in dynamic mode before writing.
        Dim strInRowCANdbID_length As String
        Dim blnInRowCANdbID_length As Boolean
        Dim strfunctionList As String
        Dim strPopupMessages As String
        Dim myCANdbRow As System.Data.DataRow
        Dim myUnitRow As System.Data.DataRow
        Dim myMsgRow As System.Data.DataRow
        Dim myMessageToSignal As System.Data.DataRow
        ' Name of the message whose signal header was last started. It is cleared for each
        ' message, so the first active signal of that message records the insert positions and the
        ' popup entry exactly once.
        Dim strCANidMessagebox As String
        Dim strCANidMsg As String
        Dim blnFloat As Boolean
        Dim Zeile2EinCode As String
        Dim strModRet As String

        ' Two CAN channels per module: 3 modules give 6 rows in the DATA array and in the
        ' Init_ and Copy_Messages loops.
        intAnzCanBox = frmADwin.J_nmbAnzCANModule.IntegerWert * 2
        ' Holds "1" or "0" per message. The value left by the last message processed is the one
        ' reused by the code emitted after the message loop.
        strExtended = ""
        blnStringEin = False
        intReadInsert = 0
        intWriteInsert = 0
        ' Simulink selects MATLAB output: read and write function files per message instead of
        ' ADbasic include, project and process files.
        If frmADwin.J_CmbADwinSystem.Text = "Simulink" Then
            blnStringEin = True
        End If
        ' Reset to a placeholder. Only example generation in dynamic or online mode replaces it
        ' with the Copy_Messages header, so otherwise it keeps showing the dashes.
        frmADwin.J_Lbl_BeispielCopy.Text = "---"

        '----------------------------------------------------------------
        'initialisieren des Speicherortes
        '----------------------------------------------------------------
        If frmADwin.J_CmbADwinSystem.Text = "ADwinPro" Or frmADwin.J_CmbADwinSystem.Text = "ADwinPro II" Or (blnOnlinemode = True And frmOnlineModus.J_CmbADwinSystem.Text = "ADwinPro" Or frmOnlineModus.J_CmbADwinSystem.Text = "ADwinPro II") Then
            strModMsgAdd = "i,j"
            strMsgAdd = ","
            strAnfangboxSignal = "(module-1) * 2 + can_no]["

            ' Fixed channel: the numbers are written into the calls, e.g. "3,2" on ADwinPro,
            ' and the generated SUBs take no module or channel parameters. Otherwise
            ' "module,can_no" is both parameter list and argument list.
            If frmADwin.J_rdbcan_noFixed.Checked = True Then
                If blnOnlinemode = True Then
                    ' In online mode the fixed numbers come from the online form, so the same
                    ' include can target a different module and channel than the offline settings.
                    strmodulecan_noRumpf = frmOnlineModus.J_nmbModuladresse.IntegerWert.ToString & "," & frmOnlineModus.J_nmbKanalnummer.IntegerWert.ToString
                Else
                    strmodulecan_noRumpf = frmADwin.J_nmbModuladresse.IntegerWert.ToString & "," & frmADwin.J_nmbKanalnummer.IntegerWert.ToString
                End If
                ' Empty header text makes the generated SUB and FUNCTION headers carry no module
                ' or channel parameters, e.g. SUB Init_all_3_2() with the suffix option.
                strmodulecan_noHeader = ""
            Else
                ' These are literal names rather than numbers. The generated code refers to module
                ' and can_no, and the generated msgadmin process defines both names with #DEFINE
                ' lines in flexible and online mode.
                strmodulecan_noRumpf = "module,can_no"
                strmodulecan_noHeader = "module,can_no"
            End If
            ' ADwinPro II keeps every ADwinPro setting and only adds the P2_ prefix to library
            ' calls.
            If frmADwin.J_CmbADwinSystem.Text = "ADwinPro II" Then
                strP2 = "P2_"
            End If
        End If

        ' ADwinGold has no module address, so only the channel is passed and the DATA row index is
        ' the channel number itself.
        If frmADwin.J_CmbADwinSystem.Text = "ADwinGold" Or frmADwin.J_CmbADwinSystem.Text = "ADwinGold II" Then
            strModMsgAdd = "j"
            strMsgAdd = ","
            strAnfangboxSignal = "can_no]["

            If frmADwin.J_rdbcan_noFixed.Checked = True Then
                ' A fixed Gold channel 2 gives calls such as init_can(2), and headers without
                ' parameters.
                strmodulecan_noRumpf = frmADwin.J_nmbKanalnummer.IntegerWert.ToString
                strmodulecan_noHeader = ""
            Else
                strmodulecan_noRumpf = "can_no"
                strmodulecan_noHeader = "can_no"
            End If
        End If
        ' ADwinLight has a single interface. All module and channel text is empty, so calls read
        ' init_can() and EN_TRANSMIT(box,id,ext).
        If frmADwin.J_CmbADwinSystem.Text = "ADwinLight" Then
            strModMsgAdd = ""
            strMsgAdd = ""

            strmodulecan_noRumpf = ""
            strmodulecan_noHeader = ""
        End If

        ' An empty parameter list must not be followed by a comma before buffer[] or value.
        If strmodulecan_noHeader = "" Then
            ' Example: with no module parameters a header reads "(buffer[])" instead of
            ' "(,buffer[])", which would not compile.
            strTrennungModuleFunctionHeader = ""
        Else
            strTrennungModuleFunctionHeader = ","
        End If

        '----------------------------------------------------------------
        'Einstellen der Messageboxen und ob zu übergeben oder nicht.
        '----------------------------------------------------------------
        If (frmADwin.J_chbMitKanalunterscheidung.Checked = True And frmADwin.J_chbMitKanalunterscheidung.Enabled = True) Then
            If (frmADwin.J_rdbcan_noMultible.Checked = True) And (blnOnlinemode = False) Then
                strkanaloffset = ""
            Else
                If frmADwin.J_CmbADwinSystem.Text = "ADwinPro" Or frmADwin.J_CmbADwinSystem.Text = "ADwinPro II" Then
                    ' ADwinPro module 3, channel 2 gives the suffix "_3_2", e.g. SUB Init_all_3_2.
                    ' The offline form values are used here even in online mode.
                    strkanaloffset = "_" & frmADwin.J_nmbModuladresse.IntegerWert.ToString & "_" & frmADwin.J_nmbKanalnummer.IntegerWert.ToString
                End If
                If frmADwin.J_CmbADwinSystem.Text = "ADwinGold" Or frmADwin.J_CmbADwinSystem.Text = "ADwinGold II" Then
                    ' Gold channel 2 gives "_2".
                    strkanaloffset = "_" & frmADwin.J_nmbKanalnummer.IntegerWert.ToString
                End If
                ' A user-typed name replaces the numeric suffix and is used exactly as typed, e.g.
                ' "_Front". On ADwinLight this is the only way to get a suffix at all.
                If (frmADwin.J_trbKanalunterscheidungName.Checked = True) Then
                    strkanaloffset = "_" & frmADwin.J_TbxName.Text
                End If
            End If
        Else
            strkanaloffset = ""
        End If
        ' Passed boxes: Init_, Send_ and Receive_ get parameters named send_msgbox and
        ' receive_msgbox, and the same names are used in their bodies, so the calling program
        ' chooses the box numbers.
        If (frmADwin.J_rtbMessageboxUebergeben.Checked = True) And (blnOnlinemode = False) Then
            strSendMsgboxHeader = "send_msgbox"
            strSendMsgboxRumpf = "send_msgbox"

            strReceiveMsgboxHeader = "receive_msgbox"
            strReceiveMsgboxRumpf = "receive_msgbox"
            ' Plain TRANSMIT sends through a box that Init_ has already bound to the message ID
            ' with EN_TRANSMIT.
            strTransmit = strP2 & "TRANSMIT"
        End If
        ' Fixed boxes: no box parameters, and the numbers are written straight into the code. The
        ' values set here are placeholders, because each message overwrites them with its own two
        ' box numbers before they are used.
        If (frmADwin.J_rtbMessageboxFest.Checked = True) And (blnOnlinemode = False) Then
            strSendMsgboxHeader = ""
            strSendMsgboxRumpf = intAktMessagebox.ToString

            strReceiveMsgboxHeader = ""
            strReceiveMsgboxRumpf = intAktMessagebox.ToString
            strTransmit = strP2 & "TRANSMIT"

        End If
        ' Evaluated after the passed and fixed cases and in online mode too, so it overrides
        ' them.
        If frmADwin.J_rtnMessageboxDynamisch.Checked Or blnOnlinemode = True Then
            strSendMsgboxHeader = ""
            strSendMsgboxRumpf = ""

            strReceiveMsgboxHeader = ""
            strReceiveMsgboxRumpf = ""
            ' Dynamic and online modes call the generated TRANSMIT_DYN helper under the same
            ' suffix as the SUB emitted for it later, so within one include the call and the
            ' definition agree.
            strTransmit = "TRANSMIT_DYN" & strkanaloffset
        End If
        ' Each separator is "," only when the parts on both sides are non-empty, so generated
        ' lists never start, end or double with a comma. ADwinPro flexible with passed boxes
        ' gives "module,can_no,send_msgbox,receive_msgbox".
        If (strmodulecan_noHeader <> "") And (strSendMsgboxHeader <> "") Then
            strTrennungmoduleMessageHeader = ","

        Else
            strTrennungmoduleMessageHeader = ""
        End If
        ' The same rule for call arguments: fixed Pro module 3, channel 2 with fixed send box 5
        ' joins "3,2" and "5" into "3,2,5".
        If (strmodulecan_noRumpf <> "") And (strSendMsgboxRumpf <> "") Then
            strTrennungmoduleMessageRumpf = ","
        Else
            strTrennungmoduleMessageRumpf = ""
        End If
        ' Only the passed-box mode has both box parameters non-empty, giving
        ' "send_msgbox,receive_msgbox" in the Init_ header.
        If (strSendMsgboxHeader <> "") And (strReceiveMsgboxHeader <> "") Then
            strTrennungSendReceive = ","
        Else
            strTrennungSendReceive = ""
        End If
        ' The number field picks the array name, e.g. 5 gives "DATA_5".
        If blnOnlinemode = True Then
            strCANData = "DATA_" & frmOnlineModus.J_nmbSpeicherData.IntegerWert.ToString
        Else
            strCANData = "DATA_" & frmADwin.J_nmbSpeicherData.IntegerWert.ToString
        End If
        ' Always taken from the online form; these arrays are declared and filled only in
        ' online mode, while their indices also appear in the DEF file.
        strCANDataLong = "DATA_" & frmOnlineModus.J_nmbLongData.IntegerWert.ToString
        ' Both names use the numbers set on the online form, e.g. long field 3 and float field 4
        ' give DATA_3 and DATA_4.
        strCANDataFloat = "DATA_" & frmOnlineModus.J_nmbFloatData.IntegerWert.ToString

        'Ordnerauswahl

        If blnStringEin = True Then
            ' Simulink output goes to a folder, under which one subfolder per database is created.
            ' ADbasic output is a single include path, from which the names of the other files are
            ' derived.
            FolderBrowserDialog.Description = "Save Simulinkfile"
            If Me.J_lblSimulinkPfadMerker.Text <> "" Then
                FolderBrowserDialog.SelectedPath = Me.J_lblSimulinkPfadMerker.Text
            Else
                FolderBrowserDialog.SelectedPath = System.Windows.Forms.Application.StartupPath
            End If
        Else
            SaveFileDialog.Title = "Save Include"
            SaveFileDialog.Filter = "Include file (*.inc)|*.inc"
        End If

        'Standardpfad setzen
        If Me.J_lblIncludePfadMerker.Text <> "" Then
            ' The remembered label holds the last chosen include file path. When it is empty, the
            ' program's startup folder is offered instead. This is set even in Simulink mode,
            ' where the save dialog is not shown.
            SaveFileDialog.InitialDirectory = Me.J_lblIncludePfadMerker.Text
        Else
            SaveFileDialog.InitialDirectory = System.Windows.Forms.Application.StartupPath
        End If

        'Dateipfad auswählen
        If blnStringEin = True Then
            ' A caller-supplied path skips the dialog entirely. If the dialog is cancelled,
            ' strFilename stays empty, the whole generation block is skipped, and only the cleanup
            ' in Finally runs.
            If strFilename = "" Then
                If FolderBrowserDialog.ShowDialog = System.Windows.Forms.DialogResult.OK Then
                    strFilename = FolderBrowserDialog.SelectedPath
                    ' Remembered for the folder dialog of the next call.
                    Me.J_lblSimulinkPfadMerker.Text = FolderBrowserDialog.SelectedPath
                End If
            End If
        Else
            If strFilename = "" Then
                If SaveFileDialog.ShowDialog = System.Windows.Forms.DialogResult.OK Then 'durchsuchen im windows Explorer
                    ' The remembered value is the full file name, which is later offered as the
                    ' initial directory.
                    strFilename = SaveFileDialog.FileName
                    Me.J_lblIncludePfadMerker.Text = SaveFileDialog.FileName
                End If
            End If
        End If
        ' Repaints the main form after the dialog closes, before the long generation begins.
        Me.Update()

        ' There is no Catch here. An exception still reaches the caller, but only after the
        ' Finally block has restored the hex view and disposed the progress window.
        Try
        '-------------Progressbar erstellen--- Start-----------------
        If Not blnBeispiel Then
            'Progressbar in die Mitte des Elternfensters positionieren
            ProgressPosition.X = Me.Location.X + CInt((Me.Width - frmQuellcode.Width) / 2)
            ' Centres the progress window on this form. A 1000-pixel-wide form and a
            ' 300-pixel-wide window put it 350 pixels to the right of the form's left edge, and
            ' the same is done vertically.
            ProgressPosition.Y = Me.Location.Y + CInt((Me.Height - frmQuellcode.Height) / 2)
            frmQuellcode.Location = ProgressPosition
            frmQuellcode.Show()
            ' Progress is set to fixed steps at milestones (10, 30, 40 and then up to 100), not
            ' measured from the work done. This happens only outside example mode.
            frmQuellcode.PgbCreation.Value = 10
        End If
        '-------------Progressbar erstellen--- END-----------------

        If strFilename <> "" Then

            ' myList collects the #Define lines of long signals and myDefine those of float
            ' signals. Both go to the .DEF file, longs first.
            myList = New ArrayList
            myDefine = New ArrayList
            ' myinclude is the commented header of the include file: date, version and one line
            ' per generated routine. It is also the list checked for duplicate names before
            ' anything is written.
            myinclude = New ArrayList
            ' Declarations: the DATA array, the online arrays, and one #DEFINE or DIM per message.
            ' They are written right after the header.
            myMessageList = New ArrayList
            ' All ADbasic SUB and FUNCTION bodies, in the order they are generated.
            myFunctionList = New ArrayList
            ' MATLAB write and read function text for Simulink. Marker lines inside these lists
            ' decide the folders and files when they are written.
            mySetPhysicalList = New ArrayList
            myGetPhysicalList = New ArrayList
            ' Body of Init_all. It is written to the file unless boxes are passed offline.
            myinitList = New ArrayList
            ' Text of the msgadmin process file. It is also the template for the header of the
            ' work file.
            myMsgAdmin = New ArrayList
            ' myWork becomes ReadOnlineMode and myVariablenlist becomes InitOnlineMode. Both are
            ' written only in online mode.
            myWork = New ArrayList
            myVariablenlist = New ArrayList
            myProjectfile = New ArrayList
            ' Example call lines. The work file takes items 0 to 2 from this list.
            myMsg = New ArrayList
            ' Comment blocks refilled by create_comments before each routine. Each block is copied
            ' into myFunctionList in front of the routine it belongs to.
            mySendComments = New ArrayList
            myCommentList = New ArrayList
            myTimeStampComments = New ArrayList
            myInitComments = New ArrayList
            myReceiveComments = New ArrayList
            mySetPhysicalComments = New ArrayList
            myGetComments = New ArrayList
            mySetComments = New ArrayList
            ' Signal names of the current message, used for the Simulink function signatures.
            ' strPopupMessages collects the message entries of one database.
            strfunctionList = ""
            strPopupMessages = ""

            If Not blnBeispiel Then
                ' Every CANdb is reloaded before generating. A False result stops the whole
                ' run, while an exception for one database is ignored and the next one is
                ' loaded. Loading writes decimal IDs, so all IDs go to decimal first.
                If blnHex Then mnuDEC.PerformClick()
                For Each myCANdbRow In myDataSet.Tables("CANdb").Rows
                    Try
                        If ladeCANdb(False, CStr(myCANdbRow.Item("CANdbName")), False) = False Then
                            ' Exit Sub here still passes through Finally, so the hex view is
                            ' restored and the progress window closed. No file has been written at
                            ' this point.
                            Exit Sub
                        End If
                    Catch
                    End Try
                Next
            End If

            myList.Clear()
            myDefine.Clear()
            myFunctionList.Clear()
            mySetPhysicalList.Clear()
            myGetPhysicalList.Clear()
            myMessageList.Clear()
            myinclude.Clear()
            myinitList.Clear()
            myMsgAdmin.Clear()
            myWork.Clear()
            myVariablenlist.Clear()
            myProjectfile.Clear()
            ' strEinzug is the indentation prefix for function bodies and strInitEinzug the one
            ' for Init_all. The inc and dec helpers grow and shrink them, so every emitted block
            ' must call them in balanced pairs.
            strEinzug = ""
            strInitEinzug = ""

            ' Item positions in this header matter. Date, time and version end up at items 3 to 5
            ' and a blank line at item 6, which is where the setup file line is inserted later.
            myinclude.Add("'<ADbasic Header, Headerversion 001.001>")
            myinclude.Add("'<Header End>")
            myinclude.Add("'Include-File to enable CANdb use on ADwin system.")
            ' A single captured moment gives the time lines of the DEF and include headers the
            ' same value.
            BeginSave = Now()
            ' Fields are not zero-padded, so 9:05:03 is written as 9:5:3.
            myList.Add("'Date               : " & CStr(Date.Today))
            myList.Add("'Time               : " & BeginSave.TimeOfDay.Hours.ToString & ":" & BeginSave.TimeOfDay.Minutes.ToString & ":" & BeginSave.TimeOfDay.Seconds.ToString)
            myList.Add("'Version            : " & System.Windows.Forms.Application.ProductVersion)
            myList.Add("")
            myList.Add("'This file inherrits Defines corresponding to the Signalnames.")
            myList.Add("'The numbers corresponding to the position in the Datas")
            myList.Add("'by using the onlinemode. So you can use the funktions")
            myList.Add("'in combination with the Defines.")
            myList.Add("")
            ' The DEF file is written as myList followed by myDefine, so these two introductory
            ' blocks become the long section followed by the float section.
            myList.Add("'Signals with Long return values  :")
            myList.Add("")
            myDefine.Add("")
            myDefine.Add("'Signals with float return values :")
            myDefine.Add("")
            myinclude.Add("'Date               : " & CStr(Date.Today))
            myinclude.Add("'Time               : " & BeginSave.TimeOfDay.Hours.ToString & ":" & BeginSave.TimeOfDay.Minutes.ToString & ":" & BeginSave.TimeOfDay.Seconds.ToString)
            myinclude.Add("'Version            : " & System.Windows.Forms.Application.ProductVersion)
            myinclude.Add("")
            myinclude.Add("'This include file defines the following functions and procedures:")

            '---------------------------------------------------------
            'erstellen der Include Datei.
            '---------------------------------------------------------
            myinclude.Add("")

            ' In Simulink mode myFunctionList is never written, so its leading blank line is left
            ' out.
            If Not (blnStringEin) Then myFunctionList.Add("")
            myinitList.Add("")
            myWork.Add("")
            ' The two online routines are opened here and closed after all signals have been
            ' processed. The signal lines are appended in between.
            myWork.Add("SUB ReadOnlineMode()")
            myVariablenlist.Add("")
            myVariablenlist.Add("SUB InitOnlineMode()")

            ' In the multiple can_no mode Init_all loops over every module (ADwinPro only) and
            ' both channels. Its NEXT lines are added after all messages, together with the
            ' box 15 setup.
            If (frmADwin.J_rdbcan_noMultible.Checked = True) And (blnOnlinemode = False) Then
                ' In this branch blnOnlinemode is False, so the header depends only on the
                ' passed-box option. With passed boxes the Init_all block is never written to the
                ' file.
                If (frmADwin.J_rtbMessageboxUebergeben.Checked = False) Or blnOnlinemode = True Then
                    myinitList.Add("'******************************************************************************")
                    myinitList.Add("'''Initialize CAN interface, CAN baud rate and all message boxes.")
                    myinitList.Add("'''******************************************************************************")
                    myinitList.Add("SUB Init_all()")
                End If
                ' The last list item is the line just added. It is copied into the include summary
                ' behind a comment mark and a tab.
                myinclude.Add("'" & vbTab & CStr(myinitList.Item(myinitList.Count - 1)))
                ' The first increment gives the DIM level and the second the loop level. The
                ' closing code emitted after all messages undoes them in reverse.
                incInitEinzug()
                myinitList.Add(strInitEinzug & "DIM ret AS LONG")
                myinitList.Add(strInitEinzug & "DIM j AS LONG")
                incInitEinzug()

                If frmADwin.J_CmbADwinSystem.Text = "ADwinPro" Or frmADwin.J_CmbADwinSystem.Text = "ADwinPro II" Then
                    ' Steps back one level so DIM i lines up with the other DIMs, then returns to
                    ' the loop level.
                    decInitEinzug()
                    myinitList.Add(strInitEinzug & "DIM i AS LONG")
                    incInitEinzug()
                    ' Outer loop over the modules, e.g. FOR i = 1 TO 3 for three CAN modules.
                    myinitList.Add(strInitEinzug & "FOR i = 1 TO " & frmADwin.J_nmbAnzCANModule.IntegerWert.ToString)
                    incInitEinzug()

                End If
                ' Inner loop over the two channels of each module. On ADwinGold it is the only
                ' loop.
                myinitList.Add(strInitEinzug & "FOR j = 1 TO 2")
                incInitEinzug()
                ' Each channel is initialised with the loop arguments, e.g. init_can(i,j) on
                ' ADwinPro or P2_init_can(i,j) on ADwinPro II.
                myinitList.Add(strInitEinzug & strP2 & "init_can(" & strModMsgAdd & ")")
                If blnOnlinemode = True Then
                    myinitList.Add(strInitEinzug & "ret = " & strP2 & "set_can_baudrate(" & strModMsgAdd & strMsgAdd & frmOnlineModus.J_NmbBaudrate.IntegerWert.ToString & ")")
                Else
                    myinitList.Add(strInitEinzug & "ret = " & strP2 & "set_can_baudrate(" & strModMsgAdd & strMsgAdd & frmADwin.J_NmbBaudrate.IntegerWert.ToString & ")")
                End If

            Else
                myinitList.Add("'******************************************************************************")
                myinitList.Add("'''Initialize CAN interface, CAN baud rate and all message boxes.")
                myinitList.Add("'''******************************************************************************")
                ' Flexible ADwinPro gives "SUB Init_all(module,can_no)". Fixed with the suffix
                ' option gives "SUB Init_all_3_2()".
                myinitList.Add("SUB Init_all" & strkanaloffset & "(" & strmodulecan_noHeader & ")")
                myinclude.Add("'" & vbTab & CStr(myinitList.Item(myinitList.Count - 1)))
                incInitEinzug()
                myinitList.Add(strInitEinzug & "DIM ret AS LONG")
                incInitEinzug()
                ' strmodulecan_noRumpf is used here, so fixed mode writes the numbers into the
                ' call, e.g. init_can(3,2).
                myinitList.Add(strInitEinzug & strP2 & "init_can(" & strmodulecan_noRumpf & ")")
                If blnOnlinemode = True Then
                    ' On ADwinLight both the module text and the separator are empty, giving
                    ' set_can_baudrate(500000) for 500000 baud.
                    myinitList.Add(strInitEinzug & "ret = " & strP2 & "set_can_baudrate(" & strmodulecan_noRumpf & strMsgAdd & frmOnlineModus.J_NmbBaudrate.IntegerWert.ToString & ")")
                Else
                    myinitList.Add(strInitEinzug & "ret = " & strP2 & "set_can_baudrate(" & strmodulecan_noRumpf & strMsgAdd & frmADwin.J_NmbBaudrate.IntegerWert.ToString & ")")
                End If
            End If

            ' The box and block counters restart for every run, so box numbers and DATA offsets
            ' depend only on the order of the active messages across all databases.
            intAktMessagebox = 0
            intAktMessage = 0
            strInRowCANdbID_length = ""

            ' Assumed uniform until two active messages differ. The first message only records its
            ' length.
            blnInRowCANdbID_length = True

            ' Walks the DataSet through its relations: database, unit, message, signal. Inactive
            ' units and messages are skipped entirely, so they get no offset, no box and no code.
            For Each myCANdbRow In myDataSet.Tables("CANdb").Rows

                ' The popup list is kept per database. It is added as a marker line to the
                ' Simulink read list for each message of that database.
                strPopupMessages = ""

                For Each myUnitRow In myCANdbRow.GetChildRows("CANdbToUnit")
                    If CBool(myUnitRow.Item("UnitAktiv")) Then

                        For Each myMsgRow In myUnitRow.GetChildRows("UnitToMessage")

                            If CBool(myMsgRow.Item("MessageAktiv")) Then
                                'Überprüfung des inRowCANdbID_length
                                If strInRowCANdbID_length <> "" Then
                                    ' Compared as text with the previous active message, also
                                    ' across a database boundary.
                                    If strInRowCANdbID_length <> CStr(myMsgRow.Item("ID_length")) Then
                                        blnInRowCANdbID_length = False
                                    End If
                                End If
                                strInRowCANdbID_length = CStr(myMsgRow.Item("ID_length"))

                                'Setzt die Function Read_Msg entweder consistent or inconsistent
                                If CBool(myMsgRow.Item("Konsistent")) Then
                                    ' Messages marked consistent use the consistent read variant
                                    ' in their Receive_. The choice is made separately for each
                                    ' message.
                                    strReceive = strP2 & "Read_Msg_Con"
                                Else
                                    strReceive = strP2 & "Read_Msg"
                                End If


                                'Setzt die MessageboxID
                                strCANidMessagebox = ""
                                ' Fixed boxes apply offline only; online mode always uses
                                ' dynamic transmit.
                                If frmADwin.J_rtbMessageboxFest.Checked = True And blnOnlinemode = False Then
                                    'Increases the Countervariables for Messageboxes 
                                    Call inc(intAktMessagebox)
                                    ' With two boxes per message, the first message sends on box 1
                                    ' and receives on box 2, and the third message uses boxes 5
                                    ' and 6.
                                    strSendMsgboxRumpf = intAktMessagebox.ToString
                                    Call inc(intAktMessagebox)
                                    strReceiveMsgboxRumpf = intAktMessagebox.ToString
                                    ' Each message takes two boxes: message n sends on box
                                    ' 2n-1 and receives on box 2n. The counter runs across all
                                    ' CAN databases, because it is reset only before the
                                    ' traversal. An 8th message would need box 16, so at most
                                    ' 7 messages fit, and the run stops before that message's
                                    ' code is emitted.
                                    If intAktMessagebox > intAktMessageboxMax Then
                                        MsgBox("There are to many messages for fix allocation of the messageboxes." & vbNewLine & "The creation of the include file will be stopped.", MsgBoxStyle.OkOnly, "Configurationerror")
                                        ' The run stops with nothing written, and Finally still
                                        ' restores the view.
                                        Exit Sub
                                    End If
                                End If

                                ' strMessagename is a field shared with the helper routines. It is
                                ' the base of every generated name for this message.
                                strMessagename = CStr(myMsgRow.Item("MessageName"))
                                ' The checkbox removes the unit prefix. Two units with the same
                                ' message name then produce identical routine names, which the
                                ' duplicate check stops before writing.
                                If frmADwin.J_chbOhneUnit.Checked = False Then
                                    strMessagename = CStr(myUnitRow.Item("Unitname")) & "_" & strMessagename
                                End If

                                'Erstellt den Kommentar über der Function für Send, Get, Set, Write, Read, Init
                                create_comments(mySendComments, myTimeStampComments, myInitComments, myReceiveComments, mySetPhysicalComments, myGetComments, mySetComments, myCommentList)


                                'erstellt die Konstanten für Get und Set
                                Call inc(intAnzMessage)
                                ' The shared array is forced in online mode, because the online
                                ' routines and Copy_Messages address each message by its offset.
                                If (frmADwin.J_ChbDatenglobal.Checked = True) Or (blnOnlinemode = True) Then
                                    ' Offset of this message's 12-slot block in the shared
                                    ' DATA array. intAktMessage advances only after the
                                    ' message's signals, so offsets are 0, 12, 24, and so on.
                                    ' The third message therefore uses slots 25..36: 1-8 data
                                    ' bytes, 9 DLC, 10 ID, 11 timestamp, 12 flag (-1 = never
                                    ' received, 0 = received).
                                    myMessageList.Add("#DEFINE " & strMessagename & " " & (intAktMessage * intByteProMessage).ToString & "   ''<HIDE>")
                                Else
                                    ' Without the shared array each message gets its own 12-slot
                                    ' array named after it, e.g. "DIM Motor_Status[12] AS LONG",
                                    ' with the same slot layout as a block.
                                    myMessageList.Add("DIM " & strMessagename & "[12] AS LONG")
                                End If

                                ' Simulink output has no per-message ADbasic routines. Only the
                                ' signals produce MATLAB code.
                                If Not (blnStringEin) Then
                                    'Erstellt die Get function message
                                    If (frmADwin.J_rdbcan_noMultible.Checked = True) And (blnOnlinemode = False) Then
                                        myFunctionList.AddRange(myGetComments)
                                        ' The multiple can_no mode adds the module and channel
                                        ' parameters, e.g. "SUB
                                        ' Get_Motor_Status(module,can_no,buffer[])" on ADwinPro,
                                        ' so one routine serves every channel row.
                                        myFunctionList.Add(strEinzug & "SUB Get_" & strMessagename & "(" & strmodulecan_noHeader & strTrennungModuleFunctionHeader & "buffer[])")
                                    Else
                                        myFunctionList.AddRange(myGetComments)
                                        myFunctionList.Add(strEinzug & "SUB Get_" & strMessagename & "(buffer[])")
                                    End If
                                    myinclude.Add("")
                                    myinclude.Add("'" & vbTab & CStr(myFunctionList.Item(myFunctionList.Count - 1)))
                                    ' Two indentation levels are opened, one for the DIM and one
                                    ' for the loop body. The two decEinzug calls before ENDSUB
                                    ' close them.
                                    incEinzug()
                                    myFunctionList.Add(strEinzug & "DIM i AS LONG")
                                    myFunctionList.Add(strEinzug & "FOR i = 1 To 8")
                                    incEinzug()
                                    If (frmADwin.J_rdbcan_noMultible.Checked = True) And (blnOnlinemode = False) Then
                                        ' Example on ADwinPro: buffer[i] = DATA_5[(module-1) * 2 +
                                        ' can_no][Motor_Status + i], i.e. data slots 1 to 8 of the
                                        ' block in the selected row.
                                        myFunctionList.Add(strEinzug & "buffer[i] = " & strCANData & "[" & strAnfangboxSignal & strMessagename & " + i]")
                                    Else
                                        If frmADwin.J_ChbDatenglobal.Checked = True Then
                                            myFunctionList.Add(strEinzug & "buffer[i] = " & strCANData & "[" & strMessagename & " + i]")
                                        Else
                                            ' Local arrays are indexed from 1 directly, without an
                                            ' offset.
                                            myFunctionList.Add(strEinzug & "buffer[i] = " & strMessagename & "[i]")
                                        End If
                                    End If

                                    decEinzug()
                                    myFunctionList.Add(strEinzug & "NEXT i")
                                    decEinzug()
                                    myFunctionList.Add(strEinzug & "ENDSUB")
                                    myFunctionList.Add("")

                                    'erstellt die Set function message
                                    If (frmADwin.J_rdbcan_noMultible.Checked = True) And (blnOnlinemode = False) Then
                                        ' Set_ mirrors Get_. It overwrites data slots 1 to 8 only,
                                        ' so the DLC, ID, timestamp and received flag keep their
                                        ' values.
                                        myFunctionList.AddRange(mySetComments)
                                        myFunctionList.Add(strEinzug & "SUB Set_" & strMessagename & "(" & strmodulecan_noHeader & strTrennungModuleFunctionHeader & "buffer[])")
                                    Else
                                        myFunctionList.AddRange(mySetComments)
                                        myFunctionList.Add(strEinzug & "SUB Set_" & strMessagename & "(buffer[])")
                                    End If
                                    myinclude.Add("'" & vbTab & CStr(myFunctionList.Item(myFunctionList.Count - 1)))
                                    incEinzug()
                                    myFunctionList.Add(strEinzug & "DIM i AS LONG")
                                    myFunctionList.Add(strEinzug & "FOR i = 1 To 8")
                                    incEinzug()

                                    If (frmADwin.J_rdbcan_noMultible.Checked = True) And (blnOnlinemode = False) Then
                                        myFunctionList.Add(strEinzug & strCANData & "[" & strAnfangboxSignal & strMessagename & " + i] = buffer[i]")
                                    Else
                                        If frmADwin.J_ChbDatenglobal.Checked = True Then
                                            myFunctionList.Add(strEinzug & strCANData & "[" & strMessagename & " + i] = buffer[i]")
                                        Else
                                            myFunctionList.Add(strEinzug & strMessagename & "[i] = buffer[i]")
                                        End If
                                    End If
                                    decEinzug()
                                    myFunctionList.Add(strEinzug & "NEXT i")
                                    decEinzug()
                                    myFunctionList.Add(strEinzug & "ENDSUB")
                                    myFunctionList.Add("") 'erstellt eine leere Zeile

                                    'Zuweisen des Wertes in die strExtended bei der Init-Function (Empfangs-Filter)
                                    If CBool(myMsgRow.Item("extendet")) Then
                                        ' Stored as text because it is concatenated into the
                                        ' emitted EN_TRANSMIT and EN_RECEIVE calls.
                                        strExtended = "1"
                                    Else
                                        strExtended = "0"
                                    End If
                                    ' With passed boxes the Init_ header adds the box parameters,
                                    ' e.g. "SUB
                                    ' Init_Motor_Status(module,can_no,send_msgbox,receive_msgbox)".
                                    If (frmADwin.J_rtbMessageboxUebergeben.Checked = True) And (blnOnlinemode = False) Then
                                        'Erstellt die Init function der Messagefunction
                                        myFunctionList.AddRange(myInitComments)
                                        myFunctionList.Add(strEinzug & "SUB Init_" & strMessagename & "(" & strmodulecan_noHeader & strTrennungmoduleMessageHeader & strSendMsgboxHeader & strTrennungSendReceive & strReceiveMsgboxHeader & ")")
                                    Else

                                        myFunctionList.AddRange(myInitComments)
                                        ' Otherwise Init_ takes only the module and channel, or
                                        ' nothing when they are fixed or absent.
                                        myFunctionList.Add(strEinzug & "SUB Init_" & strMessagename & "(" & strmodulecan_noHeader & ")")
                                    End If

                                    If blnBeispiel = True Then
                                        ' The example label receives the Init_ header just built.
                                        frmADwin.J_Lbl_BeispielInit.Text = CStr(myFunctionList.Item(myFunctionList.Count - 1))
                                    End If
                                    ' Mid(..., 5) drops "SUB ". Outside example mode myMsg
                                    ' holds the Init and Send examples of each message and the
                                    ' Read example of each signal. The work file takes items 0
                                    ' to 2, so it needs at least one active message with an
                                    ' active signal.
                                    myMsg.Add("'Example code:  '  " & Mid(CStr(myFunctionList.Item(myFunctionList.Count - 1)), 5))
                                    ' Listed in the include summary right after Get_ and Set_.
                                    myinclude.Add("'" & vbTab & CStr(myFunctionList.Item(myFunctionList.Count - 1)))

                                    'Erstellt den Messagecall
                                    If (frmADwin.J_rdbcan_noMultible.Checked = True) And (blnOnlinemode = False) Then
                                        ' Uses the loop variables i and j of the emitted
                                        ' Init_all loops.
                                        myinitList.Add(strInitEinzug & "INIT_" & strMessagename & "(i,j)")
                                    Else
                                        ' The call inside Init_all passes Init_all's own parameter
                                        ' names, so it matches the parameters Init_all declares,
                                        ' e.g. INIT_Motor_Status(module,can_no).
                                        myinitList.Add(strInitEinzug & "INIT_" & strMessagename & "(" & strmodulecan_noHeader & strTrennungmoduleMessageHeader & strSendMsgboxHeader & strTrennungSendReceive & strReceiveMsgboxHeader & ")")
                                    End If


                                    ' Opens the DIM level of Init_. The second increment below
                                    ' opens the body level.
                                    incEinzug()
                                    myFunctionList.Add(strEinzug & "DIM i AS LONG")
                                    If (frmADwin.J_rdbcan_noMultible.Checked = True) And (blnOnlinemode = False) Then
                                        ' j is the row counter of the clearing loop, and it is
                                        ' declared only when that loop is emitted.
                                        myFunctionList.Add(strEinzug & "DIM j AS LONG")
                                    End If

                                    incEinzug()

                                    If (frmADwin.J_rdbcan_noMultible.Checked = True) And (blnOnlinemode = False) Then
                                        ' In the multiple can_no mode Init_ clears and primes
                                        ' the block in every channel row 1..intAnzCanBox, so
                                        ' Copy_Messages can match the ID in any row.
                                        myFunctionList.Add(strEinzug & "FOR j = 1 TO " & CStr(intAnzCanBox))
                                        incEinzug()
                                    End If
                                    ' Clears data slots 1 to 8 before the DLC and ID are written,
                                    ' so the block starts with zeroed data.
                                    myFunctionList.Add(strEinzug & "FOR i = 1 TO 8") 'Setzen der Data Variablen
                                    incEinzug()
                                    If frmADwin.J_ChbDatenglobal.Checked = True Or blnOnlinemode = True Then
                                        If (frmADwin.J_rdbcan_noMultible.Checked = True) And (blnOnlinemode = False) Then
                                            ' The row index is the loop variable j itself, not the
                                            ' module and channel formula, because every row is
                                            ' initialised.
                                            myFunctionList.Add(strEinzug & strCANData & "[j][" & strMessagename & " + i] = 0")
                                        Else
                                            myFunctionList.Add(strEinzug & strCANData & "[" & strMessagename & " + i] = 0")
                                        End If
                                    Else
                                        ' Local arrays receive only the DLC. Slots 10 and 12 are
                                        ' not set for them.
                                        myFunctionList.Add(strEinzug & strMessagename & "[i] = 0")
                                    End If

                                    decEinzug()
                                    myFunctionList.Add(strEinzug & "NEXT i")
                                    If frmADwin.J_ChbDatenglobal.Checked = True Or blnOnlinemode = True Then

                                        If (frmADwin.J_rdbcan_noMultible.Checked = True) And (blnOnlinemode = False) Then
                                            ' Slot 10 must hold the ID before Copy_Messages can
                                            ' match incoming frames. Slot 12 = -1 keeps Read_
                                            ' and Read_Timestamp_ at their "no value" result.
                                            myFunctionList.Add(strEinzug & strCANData & "[j][" & strMessagename & " + 9] = " & CStr(myMsgRow.Item("DLC")))
                                            ' The ID is written as the row holds it. Copy_Messages
                                            ' compares incoming IDs against this slot.
                                            myFunctionList.Add(strEinzug & strCANData & "[j][" & strMessagename & " + 10] = " & CStr(myMsgRow.Item("ID")))
                                            myFunctionList.Add(strEinzug & strCANData & "[j][" & strMessagename & " + 12] = -1")
                                        Else
                                            myFunctionList.Add(strEinzug & strCANData & "[" & strMessagename & " + 9] = " & CStr(myMsgRow.Item("DLC")))
                                            myFunctionList.Add(strEinzug & strCANData & "[" & strMessagename & " + 10] = " & CStr(myMsgRow.Item("ID")))
                                            myFunctionList.Add(strEinzug & strCANData & "[" & strMessagename & " + 12] = -1")
                                        End If
                                    Else
                                        myFunctionList.Add(strEinzug & strMessagename & "[9] = " & CStr(myMsgRow.Item("DLC")))
                                    End If

                                    If (frmADwin.J_rdbcan_noMultible.Checked = True) And (blnOnlinemode = False) Then
                                        decEinzug()
                                        myFunctionList.Add(strEinzug & "NEXT j")
                                    End If
                                    ' The emitted IF lets the caller pass box 0 to skip
                                    ' enabling that direction.
                                    If (frmADwin.J_rtbMessageboxUebergeben.Checked = True) And (blnOnlinemode = False) Then 'Überprüfung der Messageboxen auf 0
                                        myFunctionList.Add(strEinzug & "IF (" & strSendMsgboxRumpf & " <> 0) THEN")
                                        incEinzug()
                                        If frmADwin.J_CmbADwinSystem.Text = "ADwinLight" Then
                                            ' ADwinLight calls have no module list, so the
                                            ' arguments are box, ID and extended flag, e.g.
                                            ' EN_TRANSMIT(send_msgbox,256,0).
                                            myFunctionList.Add(strEinzug & strP2 & "EN_TRANSMIT(" & strSendMsgboxRumpf & "," & CStr(myMsgRow.Item("Id")) & "," & strExtended & ")")
                                        Else
                                            ' On other systems the module and channel arguments
                                            ' come first, e.g.
                                            ' EN_TRANSMIT(module,can_no,send_msgbox,256,0).
                                            myFunctionList.Add(strEinzug & strP2 & "EN_TRANSMIT(" & strmodulecan_noRumpf & "," & strSendMsgboxRumpf & "," & CStr(myMsgRow.Item("Id")) & "," & strExtended & ")")
                                        End If

                                        decEinzug()
                                        myFunctionList.Add(strEinzug & "ENDIF")
                                        myFunctionList.Add(strEinzug & "IF (" & strReceiveMsgboxRumpf & " <> 0) THEN")
                                        incEinzug()
                                        If frmADwin.J_CmbADwinSystem.Text = "ADwinLight" Then
                                            myFunctionList.Add(strEinzug & strP2 & "EN_RECEIVE(" & strReceiveMsgboxRumpf & "," & CStr(myMsgRow.Item("Id")) & "," & strExtended & ")")
                                        Else
                                            myFunctionList.Add(strEinzug & strP2 & "EN_RECEIVE(" & strmodulecan_noRumpf & "," & strReceiveMsgboxRumpf & "," & CStr(myMsgRow.Item("Id")) & "," & strExtended & ")")
                                        End If

                                        decEinzug()
                                        myFunctionList.Add(strEinzug & "ENDIF")
                                    End If
                                    ' Fixed boxes are enabled unconditionally with the message's
                                    ' own pair. For the second message on fixed module 3, channel
                                    ' 2, with ID 257, this gives EN_TRANSMIT(3,2,3,257,0) and
                                    ' EN_RECEIVE(3,2,4,257,0).
                                    If (frmADwin.J_rtbMessageboxFest.Checked = True) And (blnOnlinemode = False) Then
                                        If frmADwin.J_CmbADwinSystem.Text = "ADwinLight" Then
                                            myFunctionList.Add(strEinzug & strP2 & "EN_TRANSMIT(" & strSendMsgboxRumpf & "," & CStr(myMsgRow.Item("Id")) & "," & strExtended & ")")
                                            myFunctionList.Add(strEinzug & strP2 & "EN_RECEIVE(" & strReceiveMsgboxRumpf & "," & CStr(myMsgRow.Item("Id")) & "," & strExtended & ")")
                                        Else
                                            myFunctionList.Add(strEinzug & strP2 & "EN_TRANSMIT(" & strmodulecan_noRumpf & "," & strSendMsgboxRumpf & "," & CStr(myMsgRow.Item("Id")) & "," & strExtended & ")")
                                            myFunctionList.Add(strEinzug & strP2 & "EN_RECEIVE(" & strmodulecan_noRumpf & "," & strReceiveMsgboxRumpf & "," & CStr(myMsgRow.Item("Id")) & "," & strExtended & ")")
                                        End If

                                    End If
                                    ' The two decEinzug calls undo the incEinzug calls for the
                                    ' DIM level and the body level. An unbalanced count shifts
                                    ' the indentation of every later function.
                                    decEinzug()
                                    decEinzug()
                                    myFunctionList.Add(strEinzug & "ENDSUB")
                                    ' strEinzug is back at the base level here, so this adds an
                                    ' empty line.
                                    myFunctionList.Add(strEinzug & "")

                                    'Erstellt die Get function Timestamp Message
                                    myFunctionList.AddRange(myTimeStampComments)
                                    ' The header takes module and channel whenever the header text
                                    ' is non-empty, also outside the multiple mode. The function
                                    ' returns a LONG.
                                    myFunctionList.Add(strEinzug & "FUNCTION Read_Timestamp_" & strMessagename & "(" & strmodulecan_noHeader & ") AS LONG")
                                    myinclude.Add("'" & vbTab & CStr(myFunctionList.Item(myFunctionList.Count - 1)))
                                    incEinzug()
                                    If (frmADwin.J_ChbDatenglobal.Checked = True) Or (blnOnlinemode = True) Then
                                        If (frmADwin.J_rdbcan_noMultible.Checked = True) And (blnOnlinemode = False) Then
                                            ' Returns the lowest LONG value until the message
                                            ' has been received, and slot 11 after that.
                                            myFunctionList.Add(strEinzug & "Read_Timestamp_" & strMessagename & " = -2147483648")
                                            ' Uses the same row expression as Get_, so the
                                            ' multiple mode reads the flag of the module and
                                            ' channel passed in.
                                            myFunctionList.Add(strEinzug & " IF(" & strCANData & "[" & strAnfangboxSignal & strMessagename & " + 12" & "] <> -1) THEN")
                                            incEinzug()
                                            myFunctionList.Add(strEinzug & "Read_Timestamp_" & strMessagename & " = " & strCANData & "[" & strAnfangboxSignal & strMessagename & " + 11]")
                                        Else
                                            myFunctionList.Add(strEinzug & "Read_Timestamp_" & strMessagename & " = -2147483648")
                                            myFunctionList.Add(strEinzug & " IF(" & strCANData & "[" & strMessagename & " + 12" & "] <> -1) THEN")
                                            incEinzug()
                                            myFunctionList.Add(strEinzug & "Read_Timestamp_" & strMessagename & " = " & strCANData & "[" & strMessagename & " + 11]")
                                        End If
                                    Else
                                        myFunctionList.Add(strEinzug & "Read_Timestamp_" & strMessagename & " = -2147483648")
                                        myFunctionList.Add(strEinzug & " IF(" & strMessagename & "[12] <> -1) THEN")
                                        incEinzug()
                                        myFunctionList.Add(strEinzug & "Read_Timestamp_" & strMessagename & " = " & strMessagename & "[11]")
                                    End If
                                    ' The first decrement closes the IF body and the second the
                                    ' function body.
                                    decEinzug()
                                    myFunctionList.Add(strEinzug & "ENDIF")
                                    decEinzug()
                                    myFunctionList.Add(strEinzug & "ENDFUNCTION")
                                    myFunctionList.Add("")


                                    'Erstellt die Send function Message
                                    myFunctionList.AddRange(mySendComments)
                                    ' Send_ has module and channel parameters when flexible, and a
                                    ' send box parameter only when boxes are passed. The dynamic
                                    ' and fixed modes leave the box out.
                                    myFunctionList.Add(strEinzug & "SUB Send_" & strMessagename & "(" & strmodulecan_noHeader & strTrennungmoduleMessageHeader & strSendMsgboxHeader & ")")
                                    If blnBeispiel = True Then
                                        frmADwin.J_Lbl_BeispielSend.Text = CStr(myFunctionList.Item(myFunctionList.Count - 1))
                                    End If
                                    ' The second example line. The work file puts it into the
                                    ' Event section.
                                    myMsg.Add("'Example code:  '  " & Mid(CStr(myFunctionList.Item(myFunctionList.Count - 1)), 5))
                                    myinclude.Add("'" & vbTab & CStr(myFunctionList.Item(myFunctionList.Count - 1)))
                                    incEinzug()
                                    myFunctionList.Add(strEinzug & "DIM i AS LONG")
                                    incEinzug()
                                    ' Only DLC bytes are copied out; CAN_MSG[9] carries the
                                    ' length.
                                    myFunctionList.Add(strEinzug & "FOR i = 1 TO " & CStr(myMsgRow.Item("DLC")))
                                    ' For DLC 4 the loop copies data slots 1 to 4 into CAN_MSG.
                                    incEinzug()
                                    If frmADwin.J_ChbDatenglobal.Checked = True Or blnOnlinemode = True Then
                                        If (frmADwin.J_rdbcan_noMultible.Checked = True) And (blnOnlinemode = False) Then
                                            myFunctionList.Add(strEinzug & "CAN_MSG[i] = " & strCANData & "[" & strAnfangboxSignal & strMessagename & " + i]")
                                        Else
                                            myFunctionList.Add(strEinzug & "CAN_MSG[i] = " & strCANData & "[" & strMessagename & " + i]")
                                        End If

                                    Else
                                        myFunctionList.Add(strEinzug & "CAN_MSG[i] = " & strMessagename & "[i]")
                                    End If

                                    decEinzug()
                                    myFunctionList.Add(strEinzug & "NEXT i")
                                    myFunctionList.Add(strEinzug & "CAN_MSG[9] = " & CStr(myMsgRow.Item("DLC")))
                                    ' The ID is passed only in dynamic and online mode, where
                                    ' TRANSMIT_DYN needs it to pick a box. A comma is added
                                    ' only if an argument precedes it, e.g. "TRANSMIT_DYN(id)"
                                    ' on ADwinLight.
                                    If (frmADwin.J_rtnMessageboxDynamisch.Checked = True) Or (blnOnlinemode = True) Then
                                        If (strSendMsgboxRumpf <> "") Or (strmodulecan_noHeader <> "") Then
                                            ' On ADwinPro, flexible and in dynamic mode, ID 256
                                            ' leads to the call TRANSMIT_DYN(module,can_no,256).
                                            strCANidMsg = "," & CStr(myMsgRow.Item("ID"))
                                        Else
                                            strCANidMsg = CStr(myMsgRow.Item("ID"))
                                        End If
                                    Else
                                        ' With fixed or passed boxes the ID is not repeated,
                                        ' because Init_ has already bound it to the send box with
                                        ' EN_TRANSMIT.
                                        strCANidMsg = ""
                                    End If
                                    ' TRANSMIT_DYN gets the Send SUB's own parameter names, so
                                    ' the call matches its parameter list built from the same
                                    ' header string; TRANSMIT gets the module, channel and box
                                    ' values, as Read_Msg does in Receive_.
                                    myFunctionList.Add(strEinzug & strTransmit & "(" & If(strTransmit.StartsWith("TRANSMIT_DYN"), strmodulecan_noHeader & strTrennungmoduleMessageHeader, strmodulecan_noRumpf & strTrennungmoduleMessageRumpf) & strSendMsgboxRumpf & strCANidMsg & ")")
                                    ' Closes the body and DIM levels of Send_.
                                    decEinzug()
                                    decEinzug()
                                    myFunctionList.Add(strEinzug & "ENDSUB")
                                    myFunctionList.Add(strEinzug & "")

                                    'Erstellt die Receive function Message
                                    If (Not (frmADwin.J_rtnMessageboxDynamisch.Checked Or blnOnlinemode)) Then
                                        myFunctionList.AddRange(myReceiveComments)
                                        ' Receive_ takes the module and channel and the receive
                                        ' box parameter. It exists only for fixed and passed
                                        ' boxes; in dynamic and online mode Copy_Messages fills
                                        ' the blocks instead.
                                        myFunctionList.Add(strEinzug & "FUNCTION Receive_" & strMessagename & "(" & strmodulecan_noHeader & strTrennungmoduleMessageHeader & strReceiveMsgboxHeader & ") AS LONG")
                                        myinclude.Add("'" & vbTab & CStr(myFunctionList.Item(myFunctionList.Count - 1)))
                                        incEinzug()
                                        myFunctionList.Add(strEinzug & "DIM i AS LONG")
                                        myFunctionList.Add(strEinzug & "DIM ret AS LONG")
                                        incEinzug()
                                        ' Reads the receive box, e.g. ret =
                                        ' Read_Msg_Con(module,can_no,receive_msgbox) for a
                                        ' consistent message.
                                        myFunctionList.Add(strEinzug & "ret = " & strReceive & "(" & strmodulecan_noRumpf & strTrennungmoduleMessageRumpf & strReceiveMsgboxRumpf & ")")
                                        ' Receive_ returns the ID on a match and -1 otherwise.
                                        ' It copies CAN_MSG[9] bytes and sets slot 12 to 0 so
                                        ' that Read_ starts decoding.
                                        myFunctionList.Add(strEinzug & "IF (ret = " & CStr(myMsgRow.Item("Id")) & ") THEN")
                                        incEinzug()
                                        ' The received length, not the configured DLC, bounds the
                                        ' copy. Bytes beyond a shorter frame keep their previous
                                        ' contents.
                                        myFunctionList.Add(strEinzug & "FOR i = 1 TO CAN_MSG[9]")
                                        incEinzug()
                                        If frmADwin.J_ChbDatenglobal.Checked = True Or blnOnlinemode = True Then
                                            If (frmADwin.J_rdbcan_noMultible.Checked = True) And (blnOnlinemode = False) Then
                                                myFunctionList.Add(strEinzug & strCANData & "[" & strAnfangboxSignal & strMessagename & " + i] = CAN_MSG[i]")
                                            Else
                                                myFunctionList.Add(strEinzug & strCANData & "[" & strMessagename & " + i] = CAN_MSG[i]")
                                            End If
                                        Else
                                            myFunctionList.Add(strEinzug & strMessagename & "[i] = CAN_MSG[i]")
                                        End If
                                        decEinzug()
                                        myFunctionList.Add(strEinzug & "NEXT i")
                                        If frmADwin.J_ChbDatenglobal.Checked = True Or blnOnlinemode = True Then

                                            If (frmADwin.J_rdbcan_noMultible.Checked = True) And (blnOnlinemode = False) Then
                                                myFunctionList.Add(strEinzug & strCANData & "[" & strAnfangboxSignal & strMessagename & " + 9] = CAN_MSG[9]")
                                                myFunctionList.Add(strEinzug & strCANData & "[" & strAnfangboxSignal & strMessagename & " + 12] = 0")
                                            Else
                                                myFunctionList.Add(strEinzug & strCANData & "[" & strMessagename & " + 9] = CAN_MSG[9]")
                                                myFunctionList.Add(strEinzug & strCANData & "[" & strMessagename & " + 12] = 0")
                                            End If
                                        Else

                                            myFunctionList.Add(strEinzug & strMessagename & "[9] = CAN_MSG[9]")
                                            myFunctionList.Add(strEinzug & strMessagename & "[12] = 0")

                                        End If
                                        ' On a match the function returns the ID it compared.
                                        myFunctionList.Add(strEinzug & "Receive_" & strMessagename & " = ret")
                                        decEinzug()
                                        myFunctionList.Add(strEinzug & "ELSE")
                                        incEinzug()
                                        myFunctionList.Add(strEinzug & "Receive_" & strMessagename & " = -1")
                                        decEinzug()
                                        myFunctionList.Add(strEinzug & "ENDIF")
                                        decEinzug()
                                        decEinzug()
                                        myFunctionList.Add(strEinzug & "ENDSUB")
                                        myFunctionList.Add(strEinzug & "")
                                    End If
                                End If

                                ' Every signal of an active message is visited. Inactive signals
                                ' are counted but produce no code, no define and no online slots.
                                For Each myMessageToSignal In myMsgRow.GetChildRows("MessageToSignal")
                                    ' intAnzSignal counts all signals, active or not.
                                    Call inc(intAnzSignal)

                                    ' The progress bar is set to 30 for every signal, so it stays
                                    ' at that value until all the loops end.
                                    If Not blnBeispiel Then frmQuellcode.PgbCreation.Value = 30
                                    ' The Float flag selects the online array and, in the Simulink
                                    ' code, a double or an int32 result. Together with internTyp
                                    ' it also selects the return type.
                                    blnFloat = CBool(myMessageToSignal.Item("Float"))

                                    'Setzt die Namen für die functions
                                    strSignalname = CStr(myMsgRow.Item("MessageName")) & "_" & CStr(myMessageToSignal.Item("SignalName"))
                                    ' The name built on the line above joins the message and
                                    ' signal names, e.g. Status_Speed. The unit prefix is added
                                    ' further down unless it is switched off.
                                    strPhysicalUnit = CStr(myMessageToSignal.Item("Physical unit"))
                                    ' FLOAT/double when the raw bits are a float (internTyp 2)
                                    ' or the signal is marked Float; otherwise LONG/int32.
                                    If (CInt(myMessageToSignal.Item("internTyp")) = gin_dll.DBCsignaltypes.DST_Float) Or (blnFloat = True) Then
                                        strRueckgabe = "FLOAT"
                                        If blnStringEin Then
                                            strRueckgabe = "double"
                                        End If
                                    Else
                                        strRueckgabe = "LONG"
                                        If blnStringEin Then
                                            strRueckgabe = "int32"
                                        End If
                                    End If


                                    'erstellt die Kommentare für den Include File
                                    create_comments(mySendComments, myTimeStampComments, myInitComments, myReceiveComments, mySetPhysicalComments, myGetComments, mySetComments, myCommentList)

                                    If blnStringEin Then
                                        ' Simulink functions are per message, so the bare
                                        ' signal name is used as the MATLAB variable name and
                                        ' no message or unit prefix is added.
                                        strSignalname = CStr(myMessageToSignal.Item("SignalName"))
                                    End If
                                    ' With the unit prefix the ADbasic names become e.g.
                                    ' Motor_Status_Speed. Simulink names stay bare.
                                    If (frmADwin.J_chbOhneUnit.Checked = False) And (Not blnStringEin) Then
                                        strSignalname = CStr(myUnitRow.Item("Unitname")) & "_" & strSignalname
                                    End If
                                    ' strAdd and strVS start empty for every signal, and only pass
                                    ' 1 sets them.
                                    Dim strAdd As String = ""

                                    Dim strVS As String = ""
                                    'Erstellung der Setfunktion ENDE und Getfunktion Anfang
                                    If CBool(myMessageToSignal.Item("SignalAktiv")) Then
                                        ' Pass 0 produces the physical Write_ routine and pass 1
                                        ' the raw variant. Both use the same bit layout of the
                                        ' signal.
                                        For intDurchlauf As Integer = 0 To 1

                                            ' Pass 1 emits Write_<signal>_Raw marked ''<HIDE>.
                                            ' It stores value as a raw number without offset or
                                            ' multiplier. Only pass 0 is listed in the include
                                            ' header and only pass 0 is emitted for Simulink.
                                            If intDurchlauf = 1 Then
                                                strVS = " ''<HIDE>"
                                                strAdd = "_Raw"
                                            End If

                                            ' Rebuilt in each pass from the rows, with the same
                                            ' unit-prefix rule as at the start of the message, so
                                            ' the comparison below sees the message's full name.
                                            If (frmADwin.J_chbOhneUnit.Checked = True) Then
                                                strMessagename = CStr(myMsgRow.Item("MessageName"))
                                            Else
                                                strMessagename = CStr(myUnitRow.Item("Unitname")) & "_" & CStr(myMsgRow.Item("MessageName"))
                                            End If
                                            ' Runs on the first active signal of each message,
                                            ' because strCANidMessagebox was cleared per
                                            ' message. The insert positions taken here put the
                                            ' message's function header in front of its signal
                                            ' code. strfunctionList starts fresh for that
                                            ' message.
                                            If strMessagename <> strCANidMessagebox Then
                                                strfunctionList = ""
                                                intReadInsert = myGetPhysicalList.Count
                                                intWriteInsert = mySetPhysicalList.Count
                                                strCANidMessagebox = strMessagename
                                                ' Entries are joined with |, e.g. "Motor_Status (ID
                                                ' 256)|Motor_Temp (ID 257)". Each entry carries the
                                                ' unit prefix when it is enabled.
                                                If strPopupMessages.Length = 0 Then
                                                    strPopupMessages = strMessagename & " (ID " & CStr(myMsgRow.Item("ID")) & ")"
                                                Else
                                                    strPopupMessages = strPopupMessages & "|" & strMessagename & " (ID " & CStr(myMsgRow.Item("ID")) & ")"
                                                End If
                                            End If

                                            ' Erstellt die WRITE function ( set physikalisch)
                                            If (frmADwin.J_rdbcan_noMultible.Checked = True) And (blnOnlinemode = False) And (Not (frmADwin.J_CmbADwinSystem.Text = "ADwinLight")) Then
                                                ' Write_ takes module and channel only in the
                                                ' multiple mode on Pro or Gold. Otherwise it takes
                                                ' only value, e.g. "SUB
                                                ' Write_Motor_Status_Speed(value)" and its hidden
                                                ' "_Raw" twin.
                                                myFunctionList.AddRange(mySetPhysicalComments)
                                                myFunctionList.Add(strEinzug & "SUB Write_" & strSignalname & strAdd & "(" & strmodulecan_noHeader & strTrennungModuleFunctionHeader & "value)" & strVS)
                                            Else
                                                myFunctionList.AddRange(mySetPhysicalComments)
                                                myFunctionList.Add(strEinzug & "SUB Write_" & strSignalname & strAdd & "(value)" & strVS)
                                            End If
                                            If (Not blnStringEin) And (intDurchlauf = 0) Then
                                                ' Two tabs indent signal routines under their
                                                ' message in the summary.
                                                myinclude.Add("'" & vbTab & vbTab & CStr(myFunctionList.Item(myFunctionList.Count - 1)))
                                            End If

                                            'Variablen für den Beispielcode Sichern
                                            If (blnBeispiel = True) And (strAdd = "") Then
                                                ' Example mode fills the labels only from pass 0 of
                                                ' the first active signal.
                                                frmADwin.J_Lbl_BeispielWrite.Text = CStr(myFunctionList.Item(myFunctionList.Count - 1))
                                                frmADwin.J_Lbl_unit.Text = CStr(myUnitRow.Item("Unitname"))
                                                frmADwin.J_Lbl_Message.Text = CStr(myMsgRow.Item("MessageName"))
                                                frmADwin.J_Lbl_Signal.Text = CStr(myMessageToSignal.Item("SignalName"))

                                                myMsg.Add("'Example code:  '  " & Mid(CStr(myFunctionList.Item(myFunctionList.Count - 1)), 5))

                                            End If


                                            incEinzug()
                                            If Not blnStringEin Then
                                                ' Ivalue holds the raw bits to be packed, and Fvalue
                                                ' the scaled value before it is assigned to Ivalue.
                                                myFunctionList.Add(strEinzug & "DIM Ivalue AS LONG")
                                                myFunctionList.Add(strEinzug & "DIM Fvalue AS FLOAT")
                                                myFunctionList.Add(strEinzug & "DIM i AS LONG")
                                                ' internFormat False takes this branch. True is
                                                ' handled as Motorola below. The DIM lists differ
                                                ' between the branches, so a variable added to one
                                                ' must be declared there as well.
                                                If Not CBool(myMessageToSignal.Item("internFormat")) Then
                                                    ' These DIMs belong to the byte order in which the
                                                    ' signal's top bit is StartBit + Length - 1.
                                                    myFunctionList.Add(strEinzug & "DIM ziel_byte AS LONG")
                                                    myFunctionList.Add(strEinzug & "DIM bit_in_byte AS LONG")
                                                    myFunctionList.Add(strEinzug & "DIM buffer1 AS LONG")
                                                    myFunctionList.Add(strEinzug & "DIM buffer2 AS LONG")
                                                    incEinzug()
                                                    If (intDurchlauf = 1) Then
                                                        ' The raw variant skips the offset and the
                                                        ' multiplier, but still adds 0.5 before the value
                                                        ' goes into the LONG.
                                                        myFunctionList.Add(strEinzug & "Fvalue = value + 0.5")
                                                    Else
                                                        ' Physical to raw: (value - Offset) / Multiplier,
                                                        ' plus 0.5 before the result goes into the LONG
                                                        ' Ivalue. With Offset -40, Multiplier 0.5 and value
                                                        ' 20 this gives 60 / 0.5 + 0.5 = 120.5. CStr follows
                                                        ' the current culture, so a decimal comma is turned
                                                        ' into a dot for the generated code.
                                                        myFunctionList.Add(strEinzug & "Fvalue = ((value - " & CStr(myMessageToSignal.Item("Offset")).Replace(",", ".") & ") / " & CStr(myMessageToSignal.Item("Multiplier")).Replace(",", ".") & ") + 0.5")
                                                    End If
                                                    ' For internTyp 2 the scaled Fvalue is replaced by
                                                    ' value itself, and its float bit pattern is packed
                                                    ' through CAST_FLOATTOLONG.
                                                    If (CInt(myMessageToSignal.Item("internTyp")) = gin_dll.DBCsignaltypes.DST_Float) Then
                                                        myFunctionList.Add(strEinzug & "Fvalue = value")
                                                        myFunctionList.Add(strEinzug & "Ivalue = CAST_FLOATTOLONG(Fvalue)")
                                                    ElseIf (CStr(myMessageToSignal.Item("Offset")) = "0") And (CStr(myMessageToSignal.Item("Multiplier")) = "1") Then
                                                        ' The comparison is on the text of the row values,
                                                        ' so only exactly "0" and "1" take this path. A
                                                        ' value such as "1.0" goes through Fvalue.
                                                        myFunctionList.Add(strEinzug & "Ivalue = value")
                                                    Else
                                                        myFunctionList.Add(strEinzug & "Ivalue = Fvalue")
                                                    End If
                                                    ' Length 8 gives FOR i = 0 TO 7, one pass per signal
                                                    ' bit.
                                                    myFunctionList.Add(strEinzug & "FOR i = 0 TO " & (CInt(myMessageToSignal.Item("Length")) - 1))
                                                    incEinzug()
                                                    ' Mirror of the read loop: bit Length-1-i of Ivalue
                                                    ' goes to bit (StartBit+Length-1) - i. For StartBit
                                                    ' 12, Length 8 the emitted literal is 19, and bit 7
                                                    ' of the value lands on bit 19.
                                                    myFunctionList.Add(strEinzug & "ziel_byte = (" & (CInt(myMessageToSignal.Item("StartBit")) + CInt(myMessageToSignal.Item("Length")) - 1) & "-i) / 8 + 1")
                                                    ' bit_in_byte is the target bit position minus the
                                                    ' first bit position of ziel_byte, i.e. the bit
                                                    ' index inside that byte.
                                                    myFunctionList.Add(strEinzug & "bit_in_byte = (" & (CInt(myMessageToSignal.Item("StartBit")) + CInt(myMessageToSignal.Item("Length")) - 1) & "-i) - (ziel_byte - 1)  * 8")
                                                    ' Takes the value's bits from the top down: i = 0
                                                    ' reads bit Length-1 of Ivalue.
                                                    myFunctionList.Add(strEinzug & "buffer1 = SHIFT_RIGHT(Ivalue, " & (CInt(myMessageToSignal.Item("Length")) - 1) & " - i) AND 1")
                                                    ' Moves the single bit to its position inside the
                                                    ' target byte.
                                                    myFunctionList.Add(strEinzug & "buffer1 = SHIFT_LEFT(buffer1, bit_in_byte)")
                                                    ' buffer2 has every bit set except the target bit.
                                                    ' The AND clears that bit and the OR then writes the
                                                    ' new one, so other signals sharing the byte keep
                                                    ' their bits. The two statements must stay in this
                                                    ' order.
                                                    myFunctionList.Add(strEinzug & "buffer2 = 0ffffffffh XOR SHIFT_LEFT(1,bit_in_byte)")
                                                    If (frmADwin.J_ChbDatenglobal.Checked = True) Or (blnOnlinemode = True) Then
                                                        If (frmADwin.J_rdbcan_noMultible.Checked = True) And (blnOnlinemode = False) Then
                                                            ' The multiple mode addresses the block in the row
                                                            ' of the passed module and channel. ziel_byte is
                                                            ' added to the message offset to reach the data
                                                            ' slot.
                                                            myFunctionList.Add(strEinzug & strCANData & "[" & strAnfangboxSignal & strMessagename & " + ziel_byte] = " & strCANData & "[" & strAnfangboxSignal & strMessagename & " + ziel_byte] AND buffer2")
                                                            myFunctionList.Add(strEinzug & strCANData & "[" & strAnfangboxSignal & strMessagename & " + ziel_byte] = " & strCANData & "[" & strAnfangboxSignal & strMessagename & " + ziel_byte] OR buffer1")
                                                        Else
                                                            myFunctionList.Add(strEinzug & strCANData & "[" & strMessagename & " + ziel_byte] = " & strCANData & "[" & strMessagename & " + ziel_byte] AND buffer2")
                                                            myFunctionList.Add(strEinzug & strCANData & "[" & strMessagename & " + ziel_byte] = " & strCANData & "[" & strMessagename & " + ziel_byte] OR buffer1")
                                                        End If
                                                    Else
                                                        myFunctionList.Add(strEinzug & strMessagename & "[ziel_byte] = " & strMessagename & "[ziel_byte] AND buffer2")
                                                        myFunctionList.Add(strEinzug & strMessagename & "[ziel_byte] = " & strMessagename & "[ziel_byte] OR buffer1")
                                                    End If
                                                    decEinzug()
                                                    myFunctionList.Add(strEinzug & "NEXT i")
                                                Else 'internFormat = Motorola
                                                    ' This byte order uses its own set of DIMs. It is
                                                    ' taken when internFormat is True.
                                                    myFunctionList.Add(strEinzug & "DIM buffer1 AS LONG")
                                                    myFunctionList.Add(strEinzug & "DIM buffer2 AS LONG")
                                                    myFunctionList.Add(strEinzug & "DIM ziel_byte AS LONG")
                                                    myFunctionList.Add(strEinzug & "DIM ziel_bit AS LONG")
                                                    myFunctionList.Add(strEinzug & "DIM bytes_belegt AS LONG")
                                                    myFunctionList.Add(strEinzug & "DIM quelle_byte AS LONG")
                                                    myFunctionList.Add(strEinzug & "DIM bit_high_byte AS LONG")
                                                    myFunctionList.Add(strEinzug & "DIM quelle_bit AS LONG")
                                                    incEinzug()
                                                    ' All helpers start at 0 before the loop.
                                                    myFunctionList.Add(strEinzug & "ziel_byte = 0")
                                                    myFunctionList.Add(strEinzug & "ziel_bit = 0")
                                                    myFunctionList.Add(strEinzug & "quelle_byte = 0")
                                                    myFunctionList.Add(strEinzug & "quelle_bit = 0")
                                                    myFunctionList.Add(strEinzug & "bytes_belegt = 0")
                                                    ' Equals (StartBit + Length - 1) Mod 8. For StartBit
                                                    ' 12, Length 8: 19 - 16 = 3.
                                                    myFunctionList.Add(strEinzug & "bit_high_byte = " & (CInt(myMessageToSignal.Item("StartBit")) + CInt(myMessageToSignal.Item("Length")) - 1 - Int((CInt(myMessageToSignal.Item("StartBit")) + CInt(myMessageToSignal.Item("Length")) - 1) / 8) * 8))
                                                    ' The same scaling formula as the physical pass of
                                                    ' the other byte order.
                                                    myFunctionList.Add(strEinzug & "Fvalue = ((value - " & CStr(myMessageToSignal.Item("Offset")).Replace(",", ".") & ") / " & CStr(myMessageToSignal.Item("Multiplier")).Replace(",", ".") & ") + 0.5")
                                                    If (CInt(myMessageToSignal.Item("internTyp")) = gin_dll.DBCsignaltypes.DST_Float) Then
                                                        myFunctionList.Add(strEinzug & "Fvalue = value")
                                                        myFunctionList.Add(strEinzug & "Ivalue = CAST_FLOATTOLONG(Fvalue)")
                                                    ElseIf (CStr(myMessageToSignal.Item("Offset")) = "0") And (CStr(myMessageToSignal.Item("Multiplier")) = "1") Then
                                                        myFunctionList.Add(strEinzug & "Ivalue = value")
                                                    Else
                                                        myFunctionList.Add(strEinzug & "Ivalue = Fvalue")
                                                    End If
                                                    myFunctionList.Add(strEinzug & "FOR i = 0 TO " & (CInt(myMessageToSignal.Item("Length")) - 1))
                                                    incEinzug()
                                                    ' i = 0 takes the value's top bit first, as in the
                                                    ' other byte order.
                                                    myFunctionList.Add(strEinzug & "quelle_bit = " & (CInt(myMessageToSignal.Item("Length")) - 1) & "-i")
                                                    ' Offsets are folded into literals here. Mod binds
                                                    ' tighter than minus, so the first literal is 7 -
                                                    ' (StartBit Mod 8) + (StartBit \ 8) * 8. For
                                                    ' StartBit 12 that is 7 - 4 + 8 = 11, and the bit
                                                    ' literal is 4 - 16 = -12. Read_ and the Simulink
                                                    ' code use the same two literals.
                                                    myFunctionList.Add(strEinzug & "ziel_byte = (" & (7 - CInt(myMessageToSignal.Item("StartBit")) Mod 8 + (CInt(myMessageToSignal.Item("StartBit")) \ 8) * 8) & "+i) / 8 + 1")
                                                    myFunctionList.Add(strEinzug & "ziel_bit = (" & (CInt(myMessageToSignal.Item("StartBit")) Mod 8 - ((CInt(myMessageToSignal.Item("StartBit")) \ 8) + 1) * 8) & "-i) + (ziel_byte * 8)")
                                                    ' Bit quelle_bit of Ivalue is placed at ziel_bit of
                                                    ' ziel_byte. The AND and OR pair that follows keeps
                                                    ' the neighbouring bits.
                                                    myFunctionList.Add(strEinzug & "buffer1 = SHIFT_RIGHT(Ivalue, quelle_bit) AND 1")
                                                    myFunctionList.Add(strEinzug & "buffer1 = SHIFT_LEFT(buffer1, ziel_bit)")
                                                    myFunctionList.Add(strEinzug & "buffer2 = 0ffffffffh XOR SHIFT_LEFT(1,ziel_bit)")
                                                    If (frmADwin.J_ChbDatenglobal.Checked = True) Or (blnOnlinemode = True) Then
                                                        If (frmADwin.J_rdbcan_noMultible.Checked = True) And (blnOnlinemode = False) Then
                                                            myFunctionList.Add(strEinzug & strCANData & "[" & strAnfangboxSignal & strMessagename & " + ziel_byte] = " & strCANData & "[" & strAnfangboxSignal & strMessagename & " + ziel_byte] AND buffer2")
                                                            myFunctionList.Add(strEinzug & strCANData & "[" & strAnfangboxSignal & strMessagename & " + ziel_byte] = " & strCANData & "[" & strAnfangboxSignal & strMessagename & " + ziel_byte] OR buffer1")
                                                        Else
                                                            myFunctionList.Add(strEinzug & strCANData & "[" & strMessagename & " + ziel_byte] = " & strCANData & "[" & strMessagename & " + ziel_byte] AND buffer2")
                                                            myFunctionList.Add(strEinzug & strCANData & "[" & strMessagename & " + ziel_byte] = " & strCANData & "[" & strMessagename & " + ziel_byte] OR buffer1")
                                                        End If
                                                    Else
                                                        myFunctionList.Add(strEinzug & strMessagename & "[ziel_byte] = " & strMessagename & "[ziel_byte] AND buffer2")
                                                        myFunctionList.Add(strEinzug & strMessagename & "[ziel_byte] = " & strMessagename & "[ziel_byte] OR buffer1")
                                                    End If
                                                    decEinzug()
                                                    myFunctionList.Add(strEinzug & "NEXT i")
                                                End If
                                                decEinzug()
                                                decEinzug()
                                                ' ENDSUB and the blank line are written without
                                                ' indentation after the two levels are closed.
                                                myFunctionList.Add("ENDSUB")
                                                myFunctionList.Add("")

                                            ElseIf intDurchlauf = 0 Then 'Erstellt WRITEFUNCTION for Simulink

                                                ' Simulink code resets the indentation to empty
                                                ' instead of relying on balanced inc/dec calls.
                                                strEinzug = ""
                                                ' A blank line separates the signals inside one
                                                ' MATLAB write function.
                                                mySetPhysicalList.Add("")

                                                'Konvertieren
                                                mySetPhysicalList.Add(strEinzug & "Fvalue = ((double(" & strSignalname & ") - " & CStr(myMessageToSignal.Item("Offset")).Replace(",", ".") & ") / " & CStr(myMessageToSignal.Item("Multiplier")).Replace(",", ".") & ");")
                                                ' The MATLAB code reads the signal argument by its
                                                ' bare name, e.g. double(Speed), and scales it like
                                                ' the ADbasic version but without adding 0.5.
                                                If Not CBool(myMessageToSignal.Item("internFormat")) Then
                                                    If (CInt(myMessageToSignal.Item("internTyp")) = gin_dll.DBCsignaltypes.DST_Float) Then
                                                        ' typecast keeps the bit pattern: internTyp 2 is
                                                        ' packed as a single, 0 as int32 and everything else
                                                        ' as uint32, all viewed as uint32 for bitset.
                                                        mySetPhysicalList.Add(strEinzug & "Ivalue = typecast(single(Fvalue),'uint32');")
                                                    ElseIf (CInt(myMessageToSignal.Item("internTyp")) = gin_dll.DBCsignaltypes.DST_Signed) Then
                                                        mySetPhysicalList.Add(strEinzug & "Ivalue = typecast(int32(Fvalue),'uint32');")
                                                    Else
                                                        mySetPhysicalList.Add(strEinzug & "Ivalue = typecast(uint32(Fvalue),'uint32');")
                                                    End If
                                                    ' MATLAB loop over the signal bits, with k from 0 to
                                                    ' Length - 1.
                                                    mySetPhysicalList.Add(strEinzug & "for k = 0:" & (CInt(myMessageToSignal.Item("Length")) - 1))
                                                    incEinzug()
                                                    ' Worked example for StartBit 40, Length 8: the top
                                                    ' bit is 47. At k = 0, ziel_dword = floor(47/32 + 1)
                                                    ' = 2 and bit_in_dword = 47 - 32 = 15. The value's
                                                    ' bit at position Length - k = 8 (its MSB) goes to
                                                    ' bit 15 of dword 2.
                                                    mySetPhysicalList.Add(strEinzug & "ziel_dword = floor((" & (CInt(myMessageToSignal.Item("StartBit")) + CInt(myMessageToSignal.Item("Length")) - 1) & "-k) / 32 + 1);")
                                                    mySetPhysicalList.Add(strEinzug & "bit_in_dword = (" & (CInt(myMessageToSignal.Item("StartBit")) + CInt(myMessageToSignal.Item("Length")) - 1) & "-k) - (ziel_dword - 1)  * 32;")
                                                    mySetPhysicalList.Add(strEinzug & "buffer1 = bitget(Ivalue, " & (CInt(myMessageToSignal.Item("Length")) - 1) & " - k + 1);")
                                                    ' bitset changes only one bit of the 32-bit word, so
                                                    ' other signals sharing the word keep their bits.
                                                    ' The + 1 converts to MATLAB's 1-based bit
                                                    ' positions.
                                                    mySetPhysicalList.Add(strEinzug & "CANMessage(ziel_dword) = bitset(CANMessage(ziel_dword), bit_in_dword + 1, buffer1);")
                                                    decEinzug()
                                                    mySetPhysicalList.Add(strEinzug & "end")
                                                    mySetPhysicalList.Add("")
                                                Else
                                                    If (CInt(myMessageToSignal.Item("internTyp")) = gin_dll.DBCsignaltypes.DST_Float) Then
                                                        mySetPhysicalList.Add(strEinzug & "Ivalue = typecast(single(Fvalue),'uint32');")
                                                    ElseIf (CInt(myMessageToSignal.Item("internTyp")) = gin_dll.DBCsignaltypes.DST_Signed) Then
                                                        mySetPhysicalList.Add(strEinzug & "Ivalue = typecast(int32(Fvalue),'uint32');")
                                                    Else
                                                        mySetPhysicalList.Add(strEinzug & "Ivalue = typecast(uint32(Fvalue),'uint32');")
                                                    End If
                                                    mySetPhysicalList.Add(strEinzug & "for k = 0:" & (CInt(myMessageToSignal.Item("Length")) - 1))
                                                    incEinzug()
                                                    ' quelle_bit runs from Length - 1 down to 0, so k =
                                                    ' 0 places the value's top bit.
                                                    mySetPhysicalList.Add(strEinzug & "quelle_bit = " & (CInt(myMessageToSignal.Item("Length")) - 1) & "-k;")
                                                    ' Worked example for StartBit 12, k = 0: ziel_byte =
                                                    ' floor(11/8 + 1) = 2, ziel_bit = -12 - 0 + 16 = 4,
                                                    ' ziel_dword = floor(11/32 + 1) = 1, bit_in_dword =
                                                    ' 4 + (2 - 0 - 1) * 8 = 12. bitset is then called
                                                    ' with position 13, because MATLAB counts bit
                                                    ' positions from 1.
                                                    mySetPhysicalList.Add(strEinzug & "ziel_byte = floor((" & (7 - CInt(myMessageToSignal.Item("StartBit")) Mod 8 + (CInt(myMessageToSignal.Item("StartBit")) \ 8) * 8) & "+k) / 8 + 1);")
                                                    mySetPhysicalList.Add(strEinzug & "ziel_bit = (" & (CInt(myMessageToSignal.Item("StartBit")) Mod 8 - ((CInt(myMessageToSignal.Item("StartBit")) \ 8) + 1) * 8) & "-k) + (ziel_byte * 8);")
                                                    mySetPhysicalList.Add(strEinzug & "ziel_dword = floor((" & (7 - CInt(myMessageToSignal.Item("StartBit")) Mod 8 + (CInt(myMessageToSignal.Item("StartBit")) \ 8) * 8) & "+k) / 32 + 1);")
                                                    ' A word holds four bytes, and bit_in_dword adds
                                                    ' eight bits for each byte that comes before
                                                    ' ziel_byte in its word.
                                                    mySetPhysicalList.Add(strEinzug & "bit_in_dword = ziel_bit + (ziel_byte - (ziel_dword - 1) * 4 - 1) * 8;")
                                                    mySetPhysicalList.Add(strEinzug & "buffer1 = bitget(Ivalue, quelle_bit + 1);")
                                                    mySetPhysicalList.Add(strEinzug & "CANMessage(ziel_dword) = bitset(CANMessage(ziel_dword),bit_in_dword + 1,buffer1);")
                                                    decEinzug()
                                                    mySetPhysicalList.Add(strEinzug & "end")
                                                End If
                                                ' These two lines go to myFunctionList, which is not
                                                ' written in Simulink mode.
                                                myFunctionList.Add("ENDSUB")
                                                myFunctionList.Add("")
                                                ' The comma list, e.g. "Speed,Gear", becomes the
                                                ' parameter list of Write_<message> and the output
                                                ' list of Read_<message>.
                                                If (strfunctionList.Length = 0) Then
                                                    ' The first signal starts the list without a leading
                                                    ' comma.
                                                    strfunctionList = strSignalname
                                                Else
                                                    strfunctionList = strfunctionList & "," & strSignalname
                                                End If
                                            End If
                                        Next

                                        If CBool(myMessageToSignal.Item("Float")) Then
                                            Call inc(intAnzSignalFloat)
                                            ' Online arrays hold pairs: the odd slot has the
                                            ' SignalID and the even slot the value. The third
                                            ' long signal uses slot 5 for its ID and slot 6 for
                                            ' its value, and its #Define is 6. Float and long
                                            ' signals are counted separately.
                                            myWork.Add(vbTab & strCANDataFloat & "[" & (intAnzSignalFloat * 2).ToString & "] = READ_" & strSignalname & "()")
                                            ' The odd slot is filled once with the SignalID from
                                            ' the row, e.g. DATA_4[1] = 17 for SignalID 17 as the
                                            ' first float signal.
                                            myVariablenlist.Add(vbTab & strCANDataFloat & "[" & (intAnzSignalFloat * 2 - 1).ToString & "] = " & CStr(myMessageToSignal.Item("SignalID")))
                                            ' Starts at the lowest LONG value, the same "no
                                            ' value yet" marker Read_ returns.
                                            myVariablenlist.Add(vbTab & strCANDataFloat & "[" & (intAnzSignalFloat * 2).ToString & "] = -2147483648")
                                            ' The define holds the even slot index, so the name
                                            ' addresses the value, e.g. #Define Motor_Status_Temp
                                            ' 2 for the first float signal.
                                            myDefine.Add("#Define" & vbTab & strSignalname & vbTab & (intAnzSignalFloat * 2).ToString)
                                        Else
                                            Call inc(intAnzSignallong)
                                            ' ReadOnlineMode refreshes the even slot by calling
                                            ' the signal's Read_ function, e.g. DATA_3[2] =
                                            ' READ_Motor_Status_Speed().
                                            myWork.Add(vbTab & strCANDataLong & "[" & (intAnzSignallong * 2).ToString & "] = READ_" & strSignalname & "()")
                                            myVariablenlist.Add(vbTab & strCANDataLong & "[" & (intAnzSignallong * 2 - 1).ToString & "] = " & CStr(myMessageToSignal.Item("SignalID")))
                                            myVariablenlist.Add(vbTab & strCANDataLong & "[" & (intAnzSignallong * 2).ToString & "] = -2147483648")
                                            myList.Add("#Define" & vbTab & strSignalname & vbTab & (intAnzSignallong * 2).ToString)
                                        End If

                                        'Erstellt die Read functions
                                        If Not (blnStringEin) Then
                                            ' Read_ takes module and channel only in the multiple
                                            ' mode. Its return type is the FLOAT or LONG chosen
                                            ' above.
                                            If (frmADwin.J_rdbcan_noMultible.Checked = True) And (blnOnlinemode = False) Then
                                                myFunctionList.AddRange(myReceiveComments)
                                                myFunctionList.Add(strEinzug & "Function Read_" & strSignalname & "(" & strmodulecan_noHeader & ") AS " & strRueckgabe)
                                            Else
                                                myFunctionList.AddRange(myReceiveComments)
                                                myFunctionList.Add(strEinzug & "Function Read_" & strSignalname & "() AS " & strRueckgabe)
                                            End If
                                        End If

                                        If (blnBeispiel = True) And (Not blnStringEin) Then
                                            ' The example label receives the Read_ header.
                                            frmADwin.J_Lbl_BeispielRead.Text = CStr(myFunctionList.Item(myFunctionList.Count - 1))
                                        End If

                                        If Not blnStringEin Then
                                            ' Listed with two tabs under its message in the
                                            ' summary.
                                            myinclude.Add("'" & vbTab & vbTab & CStr(myFunctionList.Item(myFunctionList.Count - 1)))

                                        End If

                                        If Not blnStringEin Then
                                            ' Keeps the text from the tenth character, dropping
                                            ' "Function ", and cuts 16 characters from the
                                            ' length, producing the "Par_1 = Read_..." example
                                            ' line of the work file.
                                            myMsg.Add("'Example code:  '  Par_1 = " & Mid(CStr(myFunctionList.Item(myFunctionList.Count - 1)), 10, Len(CStr(myFunctionList.Item(myFunctionList.Count - 1))) - 16))


                                            ' Opens the DIM level. The next increment opens the
                                            ' body level, and a third follows for the IF block.
                                            incEinzug()
                                            myFunctionList.Add(strEinzug & "DIM buffer1 AS LONG")
                                            myFunctionList.Add(strEinzug & "DIM buffer2 AS LONG")
                                            myFunctionList.Add(strEinzug & "DIM byte AS LONG")
                                            myFunctionList.Add(strEinzug & "DIM byte_offset AS LONG")
                                            myFunctionList.Add(strEinzug & "DIM alt_byte AS LONG")
                                            myFunctionList.Add(strEinzug & "DIM bit_in_byte AS LONG")
                                            myFunctionList.Add(strEinzug & "DIM i AS LONG")
                                            myFunctionList.Add(strEinzug & "DIM ret AS LONG")
                                            incEinzug()
                                            ' Stays at the lowest LONG value when the message
                                            ' block has never been received.
                                            myFunctionList.Add(strEinzug & "Read_" & strSignalname & " = -2147483648")
                                            ' ret accumulates the raw bits and must start at 0.
                                            myFunctionList.Add(strEinzug & "ret = 0")
                                        Else
                                            ' In Simulink mode this line goes to myFunctionList,
                                            ' which is not written in that mode. The read list
                                            ' starts its own ret further down.
                                            myFunctionList.Add(strEinzug & "ret = uint32(0);")
                                        End If
                                        If Not blnStringEin Then

                                            If (frmADwin.J_ChbDatenglobal.Checked = True) Or (blnOnlinemode = True) Then
                                                If (frmADwin.J_rdbcan_noMultible.Checked = True) And (blnOnlinemode = False) Then
                                                    ' Slot 12 is -1 from Init_ until Receive_ or
                                                    ' Copy_Messages sets it to 0. Until then no bits are
                                                    ' decoded.
                                                    myFunctionList.Add(strEinzug & "IF(" & strCANData & "[" & strAnfangboxSignal & strMessagename & " + 12" & "] <> -1) THEN")
                                                Else
                                                    myFunctionList.Add(strEinzug & "IF(" & strCANData & "[" & strMessagename & " + 12" & "] <> -1) THEN")
                                                End If
                                            Else
                                                myFunctionList.Add(strEinzug & "IF(" & strMessagename & "[12" & "] <> -1) THEN")
                                            End If
                                            ' Opens the IF body level.
                                            incEinzug()

                                        End If

                                        If Not blnStringEin Then

                                            If Not CBool(myMessageToSignal.Item("internFormat")) Then
                                                myFunctionList.Add(strEinzug & "FOR i = 0 TO " & (CInt(myMessageToSignal.Item("Length")) - 1))
                                                incEinzug()
                                                ' Shifting before each OR moves the earlier bits up,
                                                ' so after Length passes the first bit read is the
                                                ' most significant one.
                                                myFunctionList.Add(strEinzug & "ret = SHIFT_LEFT(ret, 1)")
                                                ' The literal is StartBit + Length - 1, the signal's
                                                ' top bit. The loop walks from there down and shifts
                                                ' ret left before each OR, so the top bit becomes
                                                ' the MSB of ret. For StartBit 12, Length 8 the
                                                ' literal is 19 and bits 19..12 are read.
                                                myFunctionList.Add(strEinzug & "byte = (" & (CInt(myMessageToSignal.Item("StartBit")) + CInt(myMessageToSignal.Item("Length")) - 1) & "-i) / 8 + 1")
                                                myFunctionList.Add(strEinzug & "bit_in_byte = (" & (CInt(myMessageToSignal.Item("StartBit")) + CInt(myMessageToSignal.Item("Length")) - 1) & "-i) - (byte - 1)  * 8")
                                                If (frmADwin.J_ChbDatenglobal.Checked = True) Or (blnOnlinemode = True) Then
                                                    If (frmADwin.J_rdbcan_noMultible.Checked = True) And (blnOnlinemode = False) Then
                                                        myFunctionList.Add(strEinzug & "buffer1 = SHIFT_RIGHT(" & strCANData & "[" & strAnfangboxSignal & strMessagename & " + byte],bit_in_byte) AND 1")
                                                    Else
                                                        myFunctionList.Add(strEinzug & "buffer1 = SHIFT_RIGHT(" & strCANData & "[" & strMessagename & " + byte],bit_in_byte) AND 1")
                                                    End If
                                                Else
                                                    myFunctionList.Add(strEinzug & "buffer1 = SHIFT_RIGHT(" & strMessagename & "[byte],bit_in_byte) AND 1")
                                                End If

                                                ' ORs the extracted bit into bit 0 of ret.
                                                myFunctionList.Add(strEinzug & "ret = ret OR buffer1")

                                                decEinzug()
                                                myFunctionList.Add(strEinzug & "NEXT i")

                                                If CInt(myMessageToSignal.Item("internTyp")) = gin_dll.DBCsignaltypes.DST_Float Then
                                                    ' Float signals reinterpret the 32 collected bits
                                                    ' with CAST_LONGTOFLOAT before scaling.
                                                    myFunctionList.Add(strEinzug & "Read_" & strSignalname & " = CAST_LONGTOFLOAT(ret) * " & CStr(myMessageToSignal.Item("Multiplier")).Replace(",", ".") & " + " & CStr(myMessageToSignal.Item("Offset")).Replace(",", "."))
                                                Else
                                                    ' Physical = raw * Multiplier + Offset, the inverse
                                                    ' of Write_. Raw 120 with Multiplier 0.5 and Offset
                                                    ' -40 gives 120 * 0.5 + -40 = 20. A negative offset
                                                    ' is emitted as "+ -40".
                                                    myFunctionList.Add(strEinzug & "Read_" & strSignalname & " = ret * " & CStr(myMessageToSignal.Item("Multiplier")).Replace(",", ".") & " + " & CStr(myMessageToSignal.Item("Offset")).Replace(",", "."))
                                                End If

                                            Else
                                                myFunctionList.Add(strEinzug & "byte = 0")
                                                'setzt den Wert innerhalb der global gesetzten Variable
                                                myFunctionList.Add(strEinzug & "FOR i = 0 TO " & (CInt(myMessageToSignal.Item("Length")) - 1))
                                                incEinzug()
                                                ' Same literals as the Motorola write: for StartBit
                                                ' 12, 11 and -12.
                                                myFunctionList.Add(strEinzug & "byte = (" & (7 - CInt(myMessageToSignal.Item("StartBit")) Mod 8 + (CInt(myMessageToSignal.Item("StartBit")) \ 8) * 8) & "+i) / 8 + 1")
                                                myFunctionList.Add(strEinzug & "bit_in_byte =  (" & (CInt(myMessageToSignal.Item("StartBit")) Mod 8 - ((CInt(myMessageToSignal.Item("StartBit")) \ 8) + 1) * 8) & "-i) + (byte * 8)")
                                                If (frmADwin.J_ChbDatenglobal.Checked = True) Or (blnOnlinemode = True) Then
                                                    If (frmADwin.J_rdbcan_noMultible.Checked = True) And (blnOnlinemode = False) Then
                                                        myFunctionList.Add(strEinzug & "buffer1 = SHIFT_RIGHT(" & strCANData & "[" & strAnfangboxSignal & strMessagename & " + byte],bit_in_byte) AND 1")
                                                    Else
                                                        myFunctionList.Add(strEinzug & "buffer1 = SHIFT_RIGHT(" & strCANData & "[" & strMessagename & " + byte],bit_in_byte) AND 1")
                                                    End If
                                                Else
                                                    myFunctionList.Add(strEinzug & "buffer1 = SHIFT_RIGHT(" & strMessagename & "[byte],bit_in_byte) AND 1")
                                                End If

                                                ' Unlike the other byte order, each bit is placed
                                                ' directly at weight Length-1-i instead of shifting
                                                ' ret, because the source bits are not visited from
                                                ' the top.
                                                myFunctionList.Add(strEinzug & "ret = ret OR SHIFT_LEFT(buffer1, " & (CInt(myMessageToSignal.Item("Length")) - 1) & "-i)")
                                                decEinzug()
                                                myFunctionList.Add(strEinzug & "NEXT i")

                                                If CInt(myMessageToSignal.Item("internTyp")) = gin_dll.DBCsignaltypes.DST_Float Then
                                                    myFunctionList.Add(strEinzug & "Read_" & strSignalname & " = CAST_LONGTOFLOAT(ret) * " & CStr(myMessageToSignal.Item("Multiplier")).Replace(",", ".") & " + " & CStr(myMessageToSignal.Item("Offset")).Replace(",", "."))
                                                Else
                                                    myFunctionList.Add(strEinzug & "Read_" & strSignalname & " = ret * " & CStr(myMessageToSignal.Item("Multiplier")).Replace(",", ".") & " + " & CStr(myMessageToSignal.Item("Offset")).Replace(",", "."))
                                                End If

                                                decEinzug()
                                            End If
                                            'Überprüfung ob das letzte Bit ein Vorzeichen ist.

                                            If (CInt(myMessageToSignal.Item("internTyp")) = gin_dll.DBCsignaltypes.DST_Signed) Then
                                                ' Two's-complement fix-up: buffer1 is the sign bit
                                                ' and buffer2 a mask of Length ones. For Length 8
                                                ' and raw 240, 240 AND 128 = 128, so ret becomes
                                                ' (240 XOR 255) + 1 = 16 and then -16, and Read_ is
                                                ' computed again from -16.
                                                myFunctionList.Add(strEinzug & "buffer1 = 1")
                                                myFunctionList.Add(strEinzug & "buffer1 = SHIFT_LEFT(buffer1, " & (CInt(myMessageToSignal.Item("Length")) - 1) & ")")
                                                myFunctionList.Add(strEinzug & "buffer2 = 0")
                                                ' Builds the mask by shifting in one 1 per bit,
                                                ' giving 255 for Length 8.
                                                myFunctionList.Add(strEinzug & "FOR i = 1 TO " & CInt(myMessageToSignal.Item("Length")))
                                                incEinzug()
                                                myFunctionList.Add(strEinzug & "buffer2 = SHIFT_LEFT(buffer2, 1)")
                                                myFunctionList.Add(strEinzug & "buffer2 = buffer2 OR 1")
                                                decEinzug()
                                                myFunctionList.Add(strEinzug & "NEXT i")

                                                myFunctionList.Add(strEinzug & "IF ((ret AND buffer1) = buffer1) THEN")
                                                incEinzug()
                                                myFunctionList.Add(strEinzug & "ret = ret XOR buffer2")
                                                myFunctionList.Add(strEinzug & "ret = ret + 1")
                                                myFunctionList.Add(strEinzug & "ret = ret * -1")
                                                ' Replaces the unsigned result assigned earlier, and
                                                ' only when the sign bit is set.
                                                myFunctionList.Add(strEinzug & "Read_" & strSignalname & " = ret * " & CStr(myMessageToSignal.Item("Multiplier")).Replace(",", ".") & " + " & CStr(myMessageToSignal.Item("Offset")).Replace(",", "."))
                                                decEinzug()
                                                myFunctionList.Add(strEinzug & "ENDIF")
                                                decEinzug()
                                            End If

                                        Else 'Erstellt die Read function für Simulink
                                            ' Each Simulink signal starts its read code with no
                                            ' indentation.
                                            strEinzug = ""
                                            If Not CBool(myMessageToSignal.Item("internFormat")) Then
                                                myGetPhysicalList.Add(strEinzug & "ret = uint32(0);")
                                                myGetPhysicalList.Add(strEinzug & "for k = 0:" & (CInt(myMessageToSignal.Item("Length")) - 1))
                                                incEinzug()
                                                ' bitshift by 1 doubles ret before the next bit is
                                                ' ORed in, as in the ADbasic version.
                                                myGetPhysicalList.Add(strEinzug & "ret = uint32(bitshift(ret, 1));")
                                                ' CANMessage is indexed by 32-bit words starting at
                                                ' 1. For StartBit 0, Length 16 and k = 0, the top
                                                ' bit 15 lies in word 1 at bit 15.
                                                myGetPhysicalList.Add(strEinzug & "dword = floor((" & (CInt(myMessageToSignal.Item("StartBit")) + CInt(myMessageToSignal.Item("Length")) - 1) & "-k) / 32 + 1);")
                                                myGetPhysicalList.Add(strEinzug & "bit_in_dword = (" & (CInt(myMessageToSignal.Item("StartBit")) + CInt(myMessageToSignal.Item("Length")) - 1) & "-k) - (dword - 1)  * 32;")
                                                ' bitget positions start at 1, hence the + 1.
                                                myGetPhysicalList.Add(strEinzug & "buffer1 = bitget(CANMessage(dword),uint32(bit_in_dword+1));")
                                                myGetPhysicalList.Add(strEinzug & "ret = bitor(ret,buffer1);")
                                                decEinzug()
                                                myGetPhysicalList.Add(strEinzug & "end")
                                                If CInt(myMessageToSignal.Item("internTyp")) = gin_dll.DBCsignaltypes.DST_Float Then
                                                    ' Reinterprets the collected 32 bits as a single.
                                                    ' The result is double or int32 depending on the
                                                    ' signal's Float flag.
                                                    myGetPhysicalList.Add(strEinzug & strSignalname & "1 = typecast(ret,'single');")
                                                    ' A double result keeps fractions. An int32 result
                                                    ' is rounded by MATLAB's int32 conversion.
                                                    If blnFloat = True Then
                                                        myGetPhysicalList.Add(strEinzug & strSignalname & " = double(double(" & strSignalname & "1(1)) * " & CStr(myMessageToSignal.Item("Multiplier")).Replace(",", ".") & " + " & CStr(myMessageToSignal.Item("Offset")).Replace(",", ".") & ");")
                                                    Else
                                                        myGetPhysicalList.Add(strEinzug & strSignalname & " = int32(double(" & strSignalname & "1(1)) * " & CStr(myMessageToSignal.Item("Multiplier")).Replace(",", ".") & " + " & CStr(myMessageToSignal.Item("Offset")).Replace(",", ".") & ");")
                                                    End If

                                                Else
                                                    If blnFloat Then
                                                        myGetPhysicalList.Add(strEinzug & strSignalname & " = double(double(ret) * " & CStr(myMessageToSignal.Item("Multiplier")).Replace(",", ".") & " + " & CStr(myMessageToSignal.Item("Offset")).Replace(",", ".") & ");")
                                                    Else
                                                        myGetPhysicalList.Add(strEinzug & strSignalname & " = int32(double(ret) * " & CStr(myMessageToSignal.Item("Multiplier")).Replace(",", ".") & " + " & CStr(myMessageToSignal.Item("Offset")).Replace(",", ".") & ");")
                                                    End If
                                                End If
                                            Else '---- Motorola -------------------
                                                myGetPhysicalList.Add(strEinzug & "ret = uint32(0);")
                                                myGetPhysicalList.Add(strEinzug & "for k = 0:" & (CInt(myMessageToSignal.Item("Length")) - 1))
                                                incEinzug()
                                                myGetPhysicalList.Add(strEinzug & "ziel_byte = floor((" & (7 - CInt(myMessageToSignal.Item("StartBit")) Mod 8 + (CInt(myMessageToSignal.Item("StartBit")) \ 8) * 8) & "+k) / 8 + 1);")
                                                myGetPhysicalList.Add(strEinzug & "ziel_bit =  (" & (CInt(myMessageToSignal.Item("StartBit")) Mod 8 - ((CInt(myMessageToSignal.Item("StartBit")) \ 8) + 1) * 8) & "-k) + (ziel_byte * 8);")
                                                myGetPhysicalList.Add(strEinzug & "ziel_dword = floor((" & (7 - CInt(myMessageToSignal.Item("StartBit")) Mod 8 + (CInt(myMessageToSignal.Item("StartBit")) \ 8) * 8) & "+k) / 32 + 1);")
                                                myGetPhysicalList.Add(strEinzug & "bit_in_dword = ziel_bit + (ziel_byte - (ziel_dword - 1) * 4 -1)*8;")
                                                myGetPhysicalList.Add(strEinzug & "buffer1 = bitget(CANMessage(ziel_dword),uint32(bit_in_dword+1));")
                                                ' bitshift places each bit directly at weight Length
                                                ' - 1 - k.
                                                myGetPhysicalList.Add(strEinzug & "ret = bitor(ret,bitshift(buffer1," & (CInt(myMessageToSignal.Item("Length")) - 1) & "-k));")
                                                decEinzug()
                                                myGetPhysicalList.Add(strEinzug & "end")
                                                If CInt(myMessageToSignal.Item("internTyp")) = gin_dll.DBCsignaltypes.DST_Float Then
                                                    myGetPhysicalList.Add(strEinzug & strSignalname & "1 = typecast(ret,'single');")
                                                    If blnFloat = True Then
                                                        myGetPhysicalList.Add(strEinzug & strSignalname & " = double(double(" & strSignalname & "1(1)) * " & CStr(myMessageToSignal.Item("Multiplier")).Replace(",", ".") & " + " & CStr(myMessageToSignal.Item("Offset")).Replace(",", ".") & ");")
                                                    Else
                                                        myGetPhysicalList.Add(strEinzug & strSignalname & " = int32(double(" & strSignalname & "1(1)) * " & CStr(myMessageToSignal.Item("Multiplier")).Replace(",", ".") & " + " & CStr(myMessageToSignal.Item("Offset")).Replace(",", ".") & ");")
                                                    End If
                                                Else
                                                    If blnFloat Then
                                                        myGetPhysicalList.Add(strEinzug & strSignalname & " = double(double(ret) * " & CStr(myMessageToSignal.Item("Multiplier")).Replace(",", ".") & " + " & CStr(myMessageToSignal.Item("Offset")).Replace(",", ".") & ");")
                                                    Else
                                                        myGetPhysicalList.Add(strEinzug & strSignalname & " = int32(double(ret) * " & CStr(myMessageToSignal.Item("Multiplier")).Replace(",", ".") & " + " & CStr(myMessageToSignal.Item("Offset")).Replace(",", ".") & ");")
                                                    End If
                                                End If
                                                decEinzug()
                                            End If
                                            '---------------------
                                            If CInt(myMessageToSignal.Item("internTyp")) = gin_dll.DBCsignaltypes.DST_Signed Then
                                                ' The same two's-complement fix-up as in the ADbasic
                                                ' Read_, using uint32 masks.
                                                myGetPhysicalList.Add(strEinzug & "buffer1 = uint32(1);")
                                                myGetPhysicalList.Add(strEinzug & "buffer1 = bitshift(buffer1, " & (CInt(myMessageToSignal.Item("Length")) - 1) & ");")
                                                myGetPhysicalList.Add(strEinzug & "buffer2 = uint32(0);")
                                                myGetPhysicalList.Add(strEinzug & "for k = 1:" & CInt(myMessageToSignal.Item("Length")))
                                                incEinzug()
                                                myGetPhysicalList.Add(strEinzug & "buffer2 = bitshift(buffer2, 1);")
                                                myGetPhysicalList.Add(strEinzug & "buffer2 = bitor(buffer2,1);")
                                                decEinzug()
                                                myGetPhysicalList.Add(strEinzug & "end")
                                                myGetPhysicalList.Add(strEinzug & "if (bitand(ret,buffer1) == buffer1)")
                                                incEinzug()
                                                myGetPhysicalList.Add(strEinzug & "ret = bitxor(ret,buffer2);")
                                                ' ret stays uint32, so the negated value is built in
                                                ' the int32 variable ret1. For Length 8 and raw 240,
                                                ' ret1 is 16 and then -16.
                                                myGetPhysicalList.Add(strEinzug & "ret1 = int32(ret + 1);")
                                                myGetPhysicalList.Add(strEinzug & "ret1 = ret1 * -1;")
                                                ' The signal is reassigned from ret1 only when the
                                                ' sign bit is set.
                                                If blnFloat Then
                                                    myGetPhysicalList.Add(strEinzug & strSignalname & " = double(double(ret1) * " & CStr(myMessageToSignal.Item("Multiplier")).Replace(",", ".") & " + " & CStr(myMessageToSignal.Item("Offset")).Replace(",", ".") & ");")
                                                Else
                                                    myGetPhysicalList.Add(strEinzug & strSignalname & " = int32(double(ret1) * " & CStr(myMessageToSignal.Item("Multiplier")).Replace(",", ".") & " + " & CStr(myMessageToSignal.Item("Offset")).Replace(",", ".") & ");")
                                                End If
                                                decEinzug()
                                                myGetPhysicalList.Add(strEinzug & "end")
                                                decEinzug()
                                            End If
                                        End If

                                        If Not (blnStringEin) Then
                                            ' Three decEinzug calls match the incEinzug calls
                                            ' made for the DIMs, the body and the IF block.
                                            myFunctionList.Add(strEinzug & "ENDIF")
                                            decEinzug()
                                            decEinzug()
                                            decEinzug()
                                            myFunctionList.Add(strEinzug & "ENDFUNCTION")
                                        End If



                                        ' A blank line follows every active signal, both in the
                                        ' function list and in the read list.
                                        myFunctionList.Add("")
                                        myGetPhysicalList.Add("")
                                    End If 'ENDIF Prüfung SignalAktiv
                                    '(Beispielcode)
                                    If blnBeispiel = True Then Exit For

                                Next

                                ' Each Insert at the same index pushes the earlier ones down,
                                ' so the lines are inserted in reverse. The final order is the
                                ' CANdbName marker, the function header, a blank line, the
                                ' CANMessage initialisation, and then the signal code
                                ' collected since intWriteInsert. The third vector element
                                ' carries the DLC.
                                mySetPhysicalList.Insert(intWriteInsert, "CANMessage = uint32([0,0," & myMsgRow.Item("DLC").ToString & "]);")
                                mySetPhysicalList.Insert(intWriteInsert, "")
                                ' Example header: "function CANMessage =
                                ' Write_Motor_Status(Speed,Gear)". Its name later becomes the file
                                ' name.
                                mySetPhysicalList.Insert(intWriteInsert, "function CANMessage = Write_" & strMessagename & "(" & strfunctionList & ")")
                                mySetPhysicalList.Insert(intWriteInsert, "CANdbName: " & myCANdbRow.Item("CANdbName").ToString)
                                ' Reverse insertion again, giving the order CANdbName,
                                ' PopupMessages, function header, blank line. The two marker
                                ' lines drive the folder and file split when the files are
                                ' written.
                                myGetPhysicalList.Insert(intReadInsert, "")
                                ' Example header: "function [Speed,Gear] =
                                ' Read_Motor_Status(CANMessage)". The writer takes the file name
                                ' from it.
                                myGetPhysicalList.Insert(intReadInsert, "function [" & strfunctionList & "] = Read_" & strMessagename & "(CANMessage)")
                                ' strPopupMessages grows across all messages of one CANdb and
                                ' is reset per CANdb. JalveZaMessageList.txt is rewritten at
                                ' each marker, so the last write holds the full list for that
                                ' database.
                                myGetPhysicalList.Insert(intReadInsert, "PopupMessages: " & strPopupMessages)
                                myGetPhysicalList.Insert(intReadInsert, "CANdbName: " & myCANdbRow.Item("CANdbName").ToString)
                                Call inc(intAktMessage)
                            End If
                            ' Example mode stops after the first message row, the first unit row
                            ' and the first database row.
                            If blnBeispiel = True Then Exit For
                        Next
                    End If
                    If blnBeispiel = True Then Exit For
                Next

                If blnBeispiel = True Then Exit For
            Next


            ' Progress moves to 40 once all rows are processed.
            If Not blnBeispiel Then frmQuellcode.PgbCreation.Value = 40
            ' Closes the loops opened in Init_all; the number of decInitEinzug calls must
            ' match the incInitEinzug calls made when they were opened.
            If (frmADwin.J_ChbDatenglobal.Checked = True) Or (blnOnlinemode = True) Then
                ' The multiple mode uses the loop arguments, e.g. Set_CAN_REG(i,j,0CH,0H) on
                ' ADwinPro, inside the loops that are still open.
                If (frmADwin.J_rdbcan_noMultible.Checked = True) And (blnOnlinemode = False) Then
                    myinitList.Add(strInitEinzug & strP2 & "Set_CAN_REG(" & strModMsgAdd & strMsgAdd & "0CH,0H)")
                    myinitList.Add(strInitEinzug & strP2 & "Set_CAN_REG(" & strModMsgAdd & strMsgAdd & "0DH,0H)")
                    myinitList.Add(strInitEinzug & strP2 & "Set_CAN_REG(" & strModMsgAdd & strMsgAdd & "0EH,0H)")
                    myinitList.Add(strInitEinzug & strP2 & "Set_CAN_REG(" & strModMsgAdd & strMsgAdd & "0FH,0H)")
                    ' Box 15 is the box Copy_Messages reads from. strExtended still holds the
                    ' extended flag of the last message processed. Mixed ID lengths are
                    ' refused in dynamic mode at the end of the run.
                    myinitList.Add(strInitEinzug & strP2 & "EN_RECEIVE(" & strModMsgAdd & strMsgAdd & "15,1," & strExtended & ")")
                    ' Closes the channel loop, then on ADwinPro the module loop, then steps back
                    ' one more level.
                    decInitEinzug()
                    myinitList.Add(strInitEinzug & "NEXT j")
                    If frmADwin.J_CmbADwinSystem.Text = "ADwinPro" Or frmADwin.J_CmbADwinSystem.Text = "ADwinPro II" Then
                        decInitEinzug()
                        myinitList.Add(strInitEinzug & "NEXT i")
                    End If
                    decInitEinzug()
                Else
                    If frmADwin.J_CmbADwinSystem.Text = "ADwinLight" Then
                        ' ADwinLight register calls have no module list.
                        myinitList.Add(strInitEinzug & strP2 & "Set_CAN_REG(0CH,0H)")
                        myinitList.Add(strInitEinzug & strP2 & "Set_CAN_REG(0DH,0H)")
                        myinitList.Add(strInitEinzug & strP2 & "Set_CAN_REG(0EH,0H)")
                        myinitList.Add(strInitEinzug & strP2 & "Set_CAN_REG(0FH,0H)")
                        myinitList.Add(strInitEinzug & strP2 & "EN_RECEIVE(15,1," & strExtended & ")")
                    Else
                        ' Fixed ADwinPro module 3, channel 2 gives Set_CAN_REG(3,2,0CH,0H).
                        ' Flexible gives Set_CAN_REG(module,can_no,0CH,0H).
                        myinitList.Add(strInitEinzug & strP2 & "Set_CAN_REG(" & strmodulecan_noRumpf & ",0CH,0H)")
                        myinitList.Add(strInitEinzug & strP2 & "Set_CAN_REG(" & strmodulecan_noRumpf & ",0DH,0H)")
                        myinitList.Add(strInitEinzug & strP2 & "Set_CAN_REG(" & strmodulecan_noRumpf & ",0EH,0H)")
                        myinitList.Add(strInitEinzug & strP2 & "Set_CAN_REG(" & strmodulecan_noRumpf & ",0FH,0H)")
                        myinitList.Add(strInitEinzug & strP2 & "EN_RECEIVE(" & strmodulecan_noRumpf & ",15,1," & strExtended & ")")
                    End If
                End If
                decInitEinzug()
            End If
            ' The three SUBs end without indentation. The two online SUBs are written only in
            ' online mode.
            myinitList.Add("ENDSUB")
            myWork.Add("ENDSUB")
            myVariablenlist.Add("ENDSUB")

            'Globale Variablen deklarieren
            If ((frmADwin.J_ChbDatenglobal.Checked = True) Or (blnOnlinemode = True)) And (Not (blnStringEin)) Then
                ' Zeile2EinCode separates the module and channel list from the id parameter of the
                ' dynamic helpers, e.g. "(module,can_no,id)" on ADwinPro and "(id)" on ADwinLight.
                Zeile2EinCode = ""
                If strmodulecan_noHeader = "" Then
                    Zeile2EinCode = ""
                End If
                If strmodulecan_noHeader <> "" Then
                    Zeile2EinCode = ","
                End If
                If (frmADwin.J_rdbcan_noMultible.Checked = True) And (blnOnlinemode = False) Then
                    ' Sized intAnzMessage * 12. This matches the #DEFINE offsets because both
                    ' counters advance once per active message. In the multiple can_no mode
                    ' the first dimension has one row per module channel.
                    myMessageList.Insert(0, "DIM " & strCANData & "[" & CStr(intAnzCanBox) & "][" & (intAnzMessage * intByteProMessage).ToString & "] AS LONG  ' Array to store the current CAN values")
                Else
                    ' Five active messages give DIM DATA_5[60] AS LONG, with 12 slots per message.
                    myMessageList.Insert(0, "DIM " & strCANData & "[" & (intAnzMessage * intByteProMessage).ToString & "] AS LONG  ' Array to store the current CAN values")
                End If
                If blnOnlinemode = True Then
                    If intAnzSignalFloat > 0 Then
                        ' Each Insert(0) lands on top, so the final order is long array, float
                        ' array, DATA array, then the per-message defines.
                        myMessageList.Insert(0, "DIM " & strCANDataFloat & "[" & (intAnzSignalFloat * 2).ToString & "] AS FLOAT  ' DATA to transfer values to the PC in modus Online")
                    End If
                    If intAnzSignallong > 0 Then
                        ' Example for two long signals and one float signal: DIM DATA_3[4] AS LONG
                        ' and DIM DATA_4[2] AS FLOAT.
                        myMessageList.Insert(0, "DIM " & strCANDataLong & "[" & (intAnzSignallong * 2).ToString & "] AS LONG  ' DATA to transfer values to the PC in modus Online")
                    End If
                    ' With both online arrays the blank line lands between the float array and the
                    ' DATA array. With only one online array it follows the DATA array.
                    If myMessageList.Count > 1 Then
                        myMessageList.Insert(2, "")
                    End If
                Else
                    If myMessageList.Count > 0 Then
                        ' Separates the DATA array from the per-message defines.
                        myMessageList.Insert(1, "")
                    End If
                End If

                ' The box search, dynamic transmit and Copy_Messages routines are generated only
                ' for dynamic boxes or online mode.
                If frmADwin.J_rtnMessageboxDynamisch.Checked = True Or blnOnlinemode = True Then

                    ' Emitted once after all messages, hidden with ''<HIDE>. Its parameter
                    ' list must match the call inside TRANSMIT_DYN.
                    myFunctionList.Add("Function GetFreeHardwareBox" & strkanaloffset & "(" & strmodulecan_noHeader & Zeile2EinCode & "id) AS LONG   ''<HIDE>")
                    incEinzug()
                    myFunctionList.Add(strEinzug & "DIM Control1 AS LONG")
                    myFunctionList.Add(strEinzug & "DIM Arbitration0 AS LONG")
                    myFunctionList.Add(strEinzug & "DIM Arbitration1 AS LONG")
                    myFunctionList.Add(strEinzug & "DIM cntMessagebox AS LONG")
                    myFunctionList.Add(strEinzug & "DIM TxRqst AS LONG")
                    myFunctionList.Add(strEinzug & "DIM HardID AS LONG")
                    incEinzug()
                    ' -1 means no suitable box was found. It is also the loop's stop test.
                    myFunctionList.Add(strEinzug & "GetFreeHardwareBox" & strkanaloffset & " = -1")
                    myFunctionList.Add(strEinzug & "cntMessagebox = 0")
                    myFunctionList.Add(strEinzug & "DO")
                    incEinzug()

                    ' The counter starts at 0 and is incremented first, so the first box examined
                    ' is box 1.
                    myFunctionList.Add(strEinzug & "INC(cntMessagebox)")

                    ' Register address is box * 16 + offset; box 3 reads 49, 50 and 51. The ID
                    ' compared below is built from the last two reads: the first shifted left
                    ' by 3, ORed with the second shifted right by 5.
                    myFunctionList.Add(strEinzug & "Control1 = " & strP2 & "get_can_reg(" & strmodulecan_noRumpf & ",(cntMessagebox * 010h) + 1)")
                    myFunctionList.Add(strEinzug & "Arbitration0 = " & strP2 & "get_can_reg(" & strmodulecan_noRumpf & ",(cntMessagebox * 010h) + 2)")
                    myFunctionList.Add(strEinzug & "Arbitration1 = " & strP2 & "get_can_reg(" & strmodulecan_noRumpf & ",(cntMessagebox * 010h) + 3)")
                    ' Control1 is masked with 030H. A box qualifies when the masked value equals
                    ' 010H or when its stored ID matches.
                    myFunctionList.Add(strEinzug & "TxRqst = Control1 AND 030H")
                    myFunctionList.Add(strEinzug & "HardID = SHIFT_LEFT(Arbitration0,3) OR SHIFT_RIGHT(Arbitration1,5)")
                    myFunctionList.Add(strEinzug & "IF((HardID = ID) OR (TxRqst = 010H)) THEN GetFreeHardwareBox" & strkanaloffset & " = cntMessagebox")
                    decEinzug()
                    ' cntMessagebox is incremented before use and the loop stops at 14, so
                    ' only boxes 1..14 are searched and box 15, used for receiving, is never
                    ' handed out. If no box qualifies, the function returns -1 and
                    ' TRANSMIT_DYN sends nothing.
                    myFunctionList.Add(strEinzug & "UNTIL((GetFreeHardwareBox" & strkanaloffset & " <> -1) OR (cntMessagebox >= 14))")
                    decEinzug()
                    decEinzug()
                    myFunctionList.Add("ENDFUNCTION")
                    myFunctionList.Add("")

                    ' The parameters of TRANSMIT_DYN repeat the header names, so the call built in
                    ' each Send_ matches this list.
                    myFunctionList.Add("SUB TRANSMIT_DYN" & strkanaloffset & "(" & strmodulecan_noHeader & Zeile2EinCode & "id)   ''<HIDE>")
                    incEinzug()
                    myFunctionList.Add(strEinzug & "DIM HardBox AS LONG")
                    incEinzug()
                    ' Asks for a box, and sends only if one was found.
                    myFunctionList.Add(strEinzug & "HardBox = GetFreeHardwareBox" & strkanaloffset & "(" & strmodulecan_noHeader & Zeile2EinCode & "id)")
                    myFunctionList.Add(strEinzug & "IF (HardBox <> -1) THEN")
                    incEinzug()
                    If frmADwin.J_CmbADwinSystem.Text = "ADwinLight" Then
                        ' The found box is bound to the id with the flag in strExtended and then
                        ' transmitted. This one extended flag is used for every ID, and mixed ID
                        ' lengths are refused in dynamic mode before writing.
                        myFunctionList.Add(strEinzug & strP2 & "EN_TRANSMIT(HardBox,ID," & strExtended & ")")
                        myFunctionList.Add(strEinzug & strP2 & "TRANSMIT(HardBox)")
                    Else
                        myFunctionList.Add(strEinzug & strP2 & "EN_TRANSMIT(" & strmodulecan_noRumpf & ",HardBox,ID," & strExtended & ")")
                        myFunctionList.Add(strEinzug & strP2 & "TRANSMIT(" & strmodulecan_noRumpf & ",HardBox)")
                    End If

                    decEinzug()
                    myFunctionList.Add(strEinzug & "ENDIF")
                    decEinzug()
                    decEinzug()
                    myFunctionList.Add("ENDSUB")
                    myFunctionList.Add("")

                    myFunctionList.Add("'******************************************************************************")
                    myFunctionList.Add("'''Read and copy incoming CAN messages to the array " & strCANData & ".")
                    myFunctionList.Add("'''******************************************************************************")
                    If (frmADwin.J_rdbcan_noMultible.Checked = True) And (blnOnlinemode = False) Then
                        ' The multiple mode loops over all rows inside the routine, so
                        ' Copy_Messages takes no parameters.
                        myFunctionList.Add("SUB Copy_Messages()")
                    Else
                        myFunctionList.Add("SUB Copy_Messages" & strkanaloffset & "(" & strmodulecan_noHeader & ")")
                    End If
                    If blnBeispiel = True Then
                        frmADwin.J_Lbl_BeispielCopy.Text = CStr(myFunctionList.Item(myFunctionList.Count - 1))
                        ' In example mode only, the Copy_Messages call is added to the example
                        ' lines without the "SUB " prefix.
                        myMsg.Add(Mid(CStr(myFunctionList.Item(myFunctionList.Count - 1)), 5))
                    End If
                    myinclude.Add("")
                    myinclude.Add("'" & vbTab & CStr(myFunctionList.Item(myFunctionList.Count - 1)))

                    incEinzug()
                    myFunctionList.Add(strEinzug & "DIM ret AS LONG")
                    myFunctionList.Add(strEinzug & "DIM i AS LONG")
                    myFunctionList.Add(strEinzug & "DIM j AS LONG")
                    If (frmADwin.J_rdbcan_noMultible.Checked = True) And (blnOnlinemode = False) Then
                        myFunctionList.Add(strEinzug & "DIM k AS LONG")
                    End If
                    incEinzug()
                    If (frmADwin.J_rdbcan_noMultible.Checked = True) And (blnOnlinemode = False) Then
                        ' One pass per channel row, e.g. FOR k = 1 TO 6 for three modules.
                        myFunctionList.Add(strEinzug & "FOR k = 1 TO " & CStr(intAnzCanBox))
                        incEinzug()
                    End If
                    myFunctionList.Add(strEinzug & "DO")
                    incEinzug()

                    If (frmADwin.J_rdbcan_noMultible.Checked = True) And (blnOnlinemode = False) Then
                        If frmADwin.J_CmbADwinSystem.Text = "ADwinPro" Or frmADwin.J_CmbADwinSystem.Text = "ADwinPro II" Then
                            ' Turns the row counter k back into module and channel, the
                            ' inverse of the row formula used by Read_/Write_. For example, k
                            ' = 1 gives module 1, channel (2 AND 1) + 1 = 1, and k = 3 gives
                            ' module 2, channel 1.
                            myFunctionList.Add(strEinzug & "ret = " & strP2 & "READ_MSG(((k + 1) / 2),(((k + 1) AND 1) + 1),15)")
                        End If
                        ' Gold rows map to the channels alternately: k = 1 gives channel 1 and k =
                        ' 2 gives channel 2.
                        If frmADwin.J_CmbADwinSystem.Text = "ADwinGold" Or frmADwin.J_CmbADwinSystem.Text = "ADwinGold II" Then
                            myFunctionList.Add(strEinzug & "ret = " & strP2 & "READ_MSG((((k + 1) AND 1) + 1),15)")
                        End If
                        ' "[k]" is spliced between the array name and the block index, so the copy
                        ' addresses the row explicitly.
                        strModRet = "[k]"
                    Else
                        If frmADwin.J_CmbADwinSystem.Text = "ADwinLight" Then
                            myFunctionList.Add(strEinzug & "ret = " & strP2 & "READ_MSG(15)")
                        Else
                            ' Flexible gives READ_MSG(module,can_no,15). Fixed gives, for example,
                            ' READ_MSG(3,2,15).
                            myFunctionList.Add(strEinzug & "ret = " & strP2 & "READ_MSG(" & strmodulecan_noRumpf & ",15)")
                        End If

                        strModRet = ""
                    End If

                    myFunctionList.Add(strEinzug & "IF(ret <> -1) THEN")
                    incEinzug()
                    ' Checks every message block in turn, e.g. FOR i = 0 TO 4 for five messages.
                    myFunctionList.Add(strEinzug & "FOR i = 0  TO " & CStr(intAnzMessage - 1))
                    incEinzug()
                    ' Slot 10 holds the ID that Init_ wrote. A block receives data only after
                    ' its Init_ has run. Every block whose ID matches is updated, not just the
                    ' first.
                    myFunctionList.Add(strEinzug & "IF (ret = " & strCANData & strModRet & "[(i * " & intByteProMessage & ") + 10]) THEN")
                    incEinzug()
                    myFunctionList.Add(strEinzug & "FOR j = 1 TO 9")
                    incEinzug()
                    ' Copies nine slots, the eight data bytes and the DLC. For i = 2 these are
                    ' slots 25 to 33.
                    myFunctionList.Add(strEinzug & strCANData & strModRet & "[(i * " & intByteProMessage & ") + j] = CAN_MSG[j]")
                    decEinzug()
                    myFunctionList.Add(strEinzug & "NEXT j")
                    ' The timestamp in slot 11 and the flag 0 in slot 12 are what Read_ and
                    ' Read_Timestamp_ test before they return anything other than the lowest
                    ' LONG value.
                    myFunctionList.Add(strEinzug & strCANData & strModRet & "[(i * " & intByteProMessage & ") + 11] = READ_TIMER()")
                    myFunctionList.Add(strEinzug & strCANData & strModRet & "[(i * " & intByteProMessage & ") + 12] = 0")
                    decEinzug()
                    myFunctionList.Add(strEinzug & "ENDIF")
                    decEinzug()

                    myFunctionList.Add(strEinzug & "NEXT i")

                    decEinzug()
                    myFunctionList.Add(strEinzug & "ENDIF")

                    decEinzug()
                    ' Reads box 15 repeatedly until READ_MSG returns -1, so all frames waiting
                    ' in that box are taken in one event.
                    myFunctionList.Add(strEinzug & "UNTIL(ret = -1)")

                    If (frmADwin.J_rdbcan_noMultible.Checked = True) And (blnOnlinemode = False) Then
                        decEinzug()
                        myFunctionList.Add(strEinzug & "NEXT k")
                    End If
                    decEinzug()
                    myFunctionList.Add("ENDSUB")

                End If
                ' Set_Processdelay is emitted whenever the shared array or online mode is used,
                ' also with fixed or passed boxes.
                myFunctionList.Add("")
                myFunctionList.Add("'******************************************************************************")
                myFunctionList.Add("'''Set processdelay fast enough to ensure no message to be lost.")
                myFunctionList.Add("'''+ Use only in program section ""Init""")
                myFunctionList.Add("'''******************************************************************************")
                myFunctionList.Add("SUB Set_Processdelay" & strkanaloffset & "()")

                myinclude.Add("'" & vbTab & CStr(myFunctionList.Item(myFunctionList.Count - 1)))

                ' ADbasic conditional compilation picks the clock constant for the processor the
                ' program is compiled for.
                myFunctionList.Add("#IF PROZESSOR = T11 THEN")
                incEinzug()
                If blnOnlinemode = True Then
                    ' Worked example for 500000 baud: 300000000 / (500000 / 92) = 55200 here,
                    ' and 7360 in the #ELSE branch. The baud rate must not be 0.
                    myFunctionList.Add(strEinzug & "PROCESSDELAY = " & CStr(CLng(intT11ProzessorTakt / (frmOnlineModus.J_NmbBaudrate.IntegerWert / 92)))) 'Calculate the best processdelay
                Else
                    myFunctionList.Add(strEinzug & "PROCESSDELAY = " & CStr(CLng(intT11ProzessorTakt / (frmADwin.J_NmbBaudrate.IntegerWert / 92)))) 'Calculate the best processdelay
                End If

                decEinzug()
                myFunctionList.Add("#ELSE")
                incEinzug()
                If blnOnlinemode = True Then
                    ' The same formula as in the first branch, with the other processor constant.
                    myFunctionList.Add(strEinzug & "PROCESSDELAY = " & CStr(CLng(intT9ProzessorTakt / (frmOnlineModus.J_NmbBaudrate.IntegerWert / 92)))) 'Calculate the best processdelay
                Else
                    myFunctionList.Add(strEinzug & "PROCESSDELAY = " & CStr(CLng(intT9ProzessorTakt / (frmADwin.J_NmbBaudrate.IntegerWert / 92)))) 'Calculate the best processdelay
                End If


                decEinzug()
                myFunctionList.Add("#ENDIF")
                myFunctionList.Add("ENDSUB")

                ' Item 0 is the header line and item 1 the Process_Number line. The work file
                ' relies on that position.
                myMsgAdmin.Add("'<ADbasic Header, Headerversion 001.001>")

                If blnOnlinemode = True Then
                    ' Online mode uses the process number chosen on the online form. Offline the
                    ' number is 1.
                    myMsgAdmin.Add("' Process_Number = " & frmOnlineModus.J_nmbProzessnummer.IntegerWert.ToString)
                Else
                    myMsgAdmin.Add("' Process_Number = 1")
                End If
                myMsgAdmin.Add("' Initial_Processdelay           = 3000")
                myMsgAdmin.Add("' Eventsource                    = Timer")
                myMsgAdmin.Add("' Control_long_Delays_for_Stop   = No")
                myMsgAdmin.Add("' Priority                       = High")
                myMsgAdmin.Add("' Version                        = 1")
                myMsgAdmin.Add("' ADbasic_Version                = 5.0.0")
                myMsgAdmin.Add("' Optimize                       = Yes")
                myMsgAdmin.Add("' Optimize_Level                 = 1")
                myMsgAdmin.Add("'<Header End>")
                myMsgAdmin.Add("'This process is used in combination with the dynamic mode.")
                myMsgAdmin.Add("'To ensure to loose no message the process must run with high priority")
                myMsgAdmin.Add("'and with enough speed. It must run fast enough that the messages")
                myMsgAdmin.Add("'are read faster from the controller that they can arrive by")
                myMsgAdmin.Add("'CAN bus.")
                myMsgAdmin.Add("'After creating this process by JalveZa the process is configurated")
                myMsgAdmin.Add("'fast enough that no message will be lost.")
                myMsgAdmin.Add("'The calculation is based on the baudrate which is selected in JalveZa.")
                myMsgAdmin.Add("")

                ' Each system includes its own library file. Gold and Gold II differ, while Pro
                ' and Pro II share one.
                If frmADwin.J_CmbADwinSystem.Text = "ADwinPro" Or frmADwin.J_CmbADwinSystem.Text = "ADwinPro II" Then
                    myMsgAdmin.Add("#INCLUDE ADwinPro_ALL.INC")
                End If
                If frmADwin.J_CmbADwinSystem.Text = "ADwinGold" Then
                    myMsgAdmin.Add("#INCLUDE ADwGCAN.INC")
                End If
                If frmADwin.J_CmbADwinSystem.Text = "ADwinGold II" Then
                    myMsgAdmin.Add("#INCLUDE ADwinGoldII.INC")
                End If
                If frmADwin.J_CmbADwinSystem.Text = "ADwinLight" Then
                    myMsgAdmin.Add("#INCLUDE ADwL16.INC")
                End If

                ' The generated include is referenced by its full chosen path.
                myMsgAdmin.Add("#INCLUDE " & strFilename)
                ' Flexible channel offline: msgadmin calls "module,can_no", so both names are
                ' defined from the form values. Online mode defines them from the online form
                ' instead.
                If (frmADwin.J_rdbcan_noFlexible.Checked = True) And ((Not (frmADwin.J_CmbADwinSystem.Text = "ADwinLight")) And (blnOnlinemode = False)) Then
                    myMsgAdmin.Add("#DEFINE module " & frmADwin.J_nmbModuladresse.IntegerWert.ToString)
                    myMsgAdmin.Add("#DEFINE can_no " & frmADwin.J_nmbKanalnummer.IntegerWert.ToString)
                End If
                If blnOnlinemode = True Then
                    ' Online mode always defines module and can_no, even when the offline choice
                    ' is fixed.
                    myMsgAdmin.Add("#DEFINE module " & frmOnlineModus.J_nmbModuladresse.IntegerWert.ToString)
                    myMsgAdmin.Add("#DEFINE can_no " & frmOnlineModus.J_nmbKanalnummer.IntegerWert.ToString)
                    myMsgAdmin.Add("DIM i AS LONG")
                End If

                'Init -------------------------------------------------------------------------------------------------
                myMsgAdmin.Add("")
                myMsgAdmin.Add("Init:")
                ' The Init section sets the delay and then calls Init_all with the same suffix and
                ' parameter names that the include declares.
                myMsgAdmin.Add(vbTab & "Set_Processdelay" & strkanaloffset & "()")
                If (frmADwin.J_rdbcan_noMultible.Checked = True) And (blnOnlinemode = False) Then
                    myMsgAdmin.Add(vbTab & "Init_all()")
                Else
                    myMsgAdmin.Add(vbTab & "Init_all" & strkanaloffset & "(" & strmodulecan_noHeader & ")")
                End If


                If blnOnlinemode = True Then
                    myMsgAdmin.Add(vbTab & "InitOnlineMode()")
                    ' i counts the events between two online refreshes.
                    myMsgAdmin.Add(vbTab & "i = 1")
                End If

                'Event -------------------------------------------------------------------------------------------------
                myMsgAdmin.Add("")
                myMsgAdmin.Add("Event:")

                If (frmADwin.J_rdbcan_noMultible.Checked = True) And (blnOnlinemode = False) Then
                    ' Every timer event drains the receive box into the DATA array.
                    myMsgAdmin.Add(vbTab & "Copy_Messages()")
                Else
                    myMsgAdmin.Add(vbTab & "Copy_Messages" & strkanaloffset & "(" & strmodulecan_noHeader & ")")
                End If

                If blnOnlinemode = True Then
                    myMsgAdmin.Add(vbTab & "INC i")
                    ' For 500000 baud the emitted bound is CInt(5434.78) = 5435 events between
                    ' two ReadOnlineMode calls.
                    myMsgAdmin.Add(vbTab & "IF(i > " & CStr(CInt(frmOnlineModus.J_NmbBaudrate.IntegerWert / 92)) & ") THEN       'Reducing the update rate to 1 Hz für die visualisation on PC")
                    ' Refreshes the online arrays and restarts the counter.
                    myMsgAdmin.Add(vbTab & vbTab & "ReadOnlineMode()")
                    myMsgAdmin.Add(vbTab & vbTab & "i = 1")
                    myMsgAdmin.Add(vbTab & "ENDIF")
                End If
            End If
            '----------Ende---des---Quellcodes----------------------
            If blnBeispiel = True Then Exit Sub
            ' Runs after every list has been built but before any file is written, and only in
            ' dynamic mode. Example mode has already returned at this point.
            If frmADwin.J_rtnMessageboxDynamisch.Checked = True And blnInRowCANdbID_length = False Then
                MsgBox("It is not possible to mix 11 bit and 29 bit ID in dynamic mode.", MsgBoxStyle.OkOnly, "Error")
                Exit Sub
            End If

            Dim strInclude As String = ""
            Dim strmsgadmin As String = ""
            Dim strWork As String = ""
            Dim strProjectfile As String = ""
            Dim strProjectname As String = ""
            ' Start position for the file-name scan below.
            Dim intZeilenumbruch As Integer = 1
            Dim k As Integer
            Dim n As Integer
            Dim strRow As String
            Dim streamwriter As StreamWriter
            Dim streamwriterList As StreamWriter
            Dim streamwriterSimulink As StreamWriter
            '----------------------------------

            If Not blnBeispiel Then frmQuellcode.PgbCreation.Value = 50

            If Not blnStringEin Then
                '-------------Include ------file -------------
                ' Index 0 (the header line) and blank lines are skipped. Any function line
                ' listed twice, e.g. the same message name in two units with the unit prefix
                ' turned off, stops the run and shows the first duplicate.
                For n = 1 To myinclude.Count - 1
                    ' Compares every pair of summary lines. Because n is the outer loop, the line
                    ' reported is the earliest one that has a twin.
                    For k = 1 To myinclude.Count - 1
                        If (myinclude(n).ToString = myinclude(k).ToString AndAlso myinclude(n).ToString <> "" AndAlso n <> k) Then
                            MsgBox("The Selection causes functions with the same name." & vbNewLine & "The creation of the file will be stopped." & vbNewLine & " The first double function is:" & vbNewLine & myinclude(n).ToString, MsgBoxStyle.OkOnly, "Bug")
                            Exit Sub
                        End If
                    Next
                Next
                ' False overwrites an existing file.
                streamwriter = New StreamWriter(strFilename, False, System.Text.Encoding.Default)
                ' suchen des Titels für die Projektdatei und Message Administration
                Do
                    ' Each pass drops one more leading character until no backslash remains, so
                    ' "C:\x\Car.inc" ends as "Car.inc".
                    strInclude = Mid(strFilename, intZeilenumbruch)
                    Call inc(intZeilenumbruch)
                Loop Until (InStr(strInclude, "\") = 0)
                ' Also cuts at the last forward slash. When there is none, InStrRev returns 0 and
                ' the whole name is kept.
                strInclude = Mid(strInclude, InStrRev(strInclude, "/") + 1)
                ' The project name is the part before the first dot, e.g. "Car".
                strProjectname = Mid(strInclude, 1, InStr(strInclude, ".") - 1)
                ' The process and project files are written beside the include file.
                Dim strOrdner As String = Mid(strFilename, 1, strFilename.Length - strInclude.Length)

                '------------Projektdatei ------file -------------
                myProjectfile.Add("ADbasic Project File 1002000")
                myProjectfile.Add("3")
                myProjectfile.Add("44 0 1 -1 -1 -1 -1 86 50 1856 1038")
                ' The three source entries are given relative to the project folder, beside the
                ' project file.
                myProjectfile.Add("""" & ".\" & strInclude & """ 0 44 0 1 -1 -1 -1 -1 0 0 785 412")
                ' For Car.inc the names are Car_msgadmin.bas, Car_work.bas and Car.abp.
                strmsgadmin = (strProjectname & "_msgadmin.bas")
                myProjectfile.Add("""" & ".\" & strmsgadmin & """ 0 44 0 1 -1 -1 -1 -1 0 224 1388 448")
                strWork = (strProjectname & "_work.bas")
                myProjectfile.Add("""" & ".\" & strWork & """ 0 44 2 3 -1 -1 -1 -1 -4 -30 1492 678")
                strProjectfile = (strProjectname & ".abp")

                Dim strsetup As String
                ' Same folder and name with the .set extension, e.g. C:\x\Car.set.
                strsetup = System.IO.Path.ChangeExtension(strFilename, "set")


                'hinzufügen der Setup file informationen in der Include file.
                myinclude.Insert(6, "'Setup file         : " & strsetup)
                ' The setup line was just inserted at item 6, after the Version line, so the blank
                ' line follows it. The settings routine is then called with the same path.
                Setup.SpeichereEinstellungen(strsetup, False)

                myinclude.Add("")
                ' The order of writing is summary header, declarations, Init_all, routines, and
                ' finally the online SUBs.
                For Each strRow In myinclude
                    streamwriter.WriteLine(strRow)
                Next

                For Each strRow In myMessageList
                    streamwriter.WriteLine(strRow)
                Next

                If Not blnBeispiel Then frmQuellcode.PgbCreation.Value = 60

                ' When message boxes are passed by the caller offline, Init_all is not written
                ' and each Init_<message> must be called with its box numbers.
                If Not (frmADwin.J_rtbMessageboxUebergeben.Checked = True) Or (blnOnlinemode = True) Then
                    For Each strRow In myinitList
                        streamwriter.WriteLine(strRow)
                    Next
                End If
                For Each strRow In myFunctionList
                    streamwriter.WriteLine(strRow)
                Next

                If Not blnBeispiel Then frmQuellcode.PgbCreation.Value = 70

                ' ReadOnlineMode and InitOnlineMode are written only in online mode. Their Read_
                ' calls refer to routines written above them.
                If blnOnlinemode = True Then
                    For Each strRow In myVariablenlist
                        streamwriter.WriteLine(strRow)
                    Next
                    For Each strRow In myWork
                        streamwriter.WriteLine(strRow)
                    Next
                End If

                If Not blnBeispiel Then frmQuellcode.PgbCreation.Value = 80

                ' msgadmin, project and work files exist only in dynamic or online mode, where
                ' Copy_Messages needs its own process.
                If (frmADwin.J_rtnMessageboxDynamisch.Checked = True) Or (blnOnlinemode = True) Then
                    ' Closes the include before the variable is reused for the next file.
                    streamwriter.Close()
                    ' strOrdner ends with the separator, so joining it with the bare name gives a
                    ' path in the include's folder.
                    streamwriter = New StreamWriter(strOrdner & strmsgadmin, False, System.Text.Encoding.Default)
                    For Each strRow In myMsgAdmin
                        streamwriter.WriteLine(strRow)
                    Next
                    streamwriter.Close()

                    streamwriter = New StreamWriter(strOrdner & strProjectfile, False, System.Text.Encoding.Default)
                    For Each strRow In myProjectfile
                        streamwriter.WriteLine(strRow)
                    Next

                    If Not blnBeispiel Then frmQuellcode.PgbCreation.Value = 90
                    streamwriter.Close()

                    streamwriter = New StreamWriter(strOrdner & strWork, False, System.Text.Encoding.Default)
                    ' Index 1 is the Process_Number line, since index 0 is the header line.
                    ' msgadmin has already been written with its own number; only the work
                    ' file gets 2.
                    myMsgAdmin(1) = "' Process_Number = 2"
                    ' Only the header up to '<Header End> is copied, and the loop stops there.
                    For Each strRow In myMsgAdmin
                        ' Only the header up to "'<Header End>" is copied from msgadmin. The
                        ' Init and Event sections with the example calls are written instead
                        ' of msgadmin's body.
                        If strRow = "'<Header End>" Then
                            streamwriter.WriteLine(strRow)
                            streamwriter.WriteLine("'This process is used for customers application.")
                            streamwriter.WriteLine("")
                            streamwriter.WriteLine("")
                            streamwriter.WriteLine("Init:")
                            ' Item 0 is the first message's Init_ example, and items 1 and 2 are
                            ' its Send_ example and the Read_ example of its first active signal.
                            streamwriter.WriteLine(myMsg.Item(0))
                            streamwriter.WriteLine("")
                            streamwriter.WriteLine("Event:")
                            streamwriter.WriteLine(myMsg.Item(1))
                            streamwriter.WriteLine(myMsg.Item(2))
                            streamwriter.WriteLine("")
                            Exit For
                        Else
                            streamwriter.WriteLine(strRow)
                        End If
                    Next
                End If

                ' Closes whichever file is still open: the include, or the work file in dynamic
                ' and online mode.
                streamwriter.Close()

                '--------------- Erstellen der Defines in einen extra File --------------
                streamwriter = New StreamWriter(Mid(strFilename, 1, strFilename.Length - 3) & "DEF", False, System.Text.Encoding.Default)
                ' Mid drops the last three characters and keeps the dot, so Car.inc becomes
                ' Car.DEF.
                For Each strRow In myList
                    streamwriter.WriteLine(strRow)
                Next
                For Each strRow In myDefine
                    streamwriter.WriteLine(strRow)
                Next
                streamwriter.Close()

                If Not blnBeispiel Then frmQuellcode.PgbCreation.Value = 100
            Else 'Simulink
                Dim strDirName As String
                Dim strTxtName As String
                Dim strDirPath As String
                Dim bolNewFile As Boolean
                streamwriterSimulink = Nothing
                strTxtName = ""
                strDirPath = ""
                For Each strRow In myGetPhysicalList
                    bolNewFile = False
                    If (InStr(strRow, "CANdbName:") <> 0) Then
                        ' The text after "CANdbName:" starts with a space. The loop then cuts
                        ' everything up to the last backslash.
                        strDirName = Mid(strRow, InStr(strRow, "CANdbName:") + 10)
                        Do While (InStr(strDirName, "\") <> 0)
                            strDirName = Mid(strDirName, InStr(strDirName, "\") + 1)
                        Loop
                        strDirName = Mid(strDirName, InStrRev(strDirName, "/") + 1)
                        ' Keeps the text after the last backslash up to ".dbc", matched
                        ' case-insensitively. "C:\dbc\Body.DBC" becomes the folder
                        ' JalveZa_Body under the chosen folder.
                        strDirName = Mid(strDirName, 1, InStr(strDirName, ".dbc", CompareMethod.Text) - 1)
                        strDirPath = strFilename & "\JalveZa_" & strDirName
                        ' Folders are created only while the read list is written. The write
                        ' list reuses strDirPath and does not create them, so the read files
                        ' must be written first.
                        System.IO.Directory.CreateDirectory(strDirPath)
                        bolNewFile = True
                    End If
                    If (InStr(strRow, "PopupMessages: ") <> 0) Then
                        strDirName = Mid(strRow, InStr(strRow, "PopupMessages: ") + 15)
                        ' Each PopupMessages marker rewrites the list file in the current database
                        ' folder.
                        streamwriterList = New StreamWriter(strDirPath & "\JalveZaMessageList.txt", False, System.Text.Encoding.Default)
                        streamwriterList.Write(strDirName)
                        streamwriterList.Close()
                        bolNewFile = True
                    End If

                    ' A read function header closes the previous file and opens a new one.
                    If InStr(strRow, "function [") <> 0 Then
                        If Not (streamwriterSimulink Is Nothing) Then
                            streamwriterSimulink.Close()
                        End If
                        ' The header reads "function [a,b] = Read_X(CANMessage)". Starting 8
                        ' characters after " = " skips " = Read_", so "X.txt" is kept and the
                        ' file becomes Read_X.txt.
                        strTxtName = Mid(strRow, InStr(strRow, " = ") + 8)
                        strTxtName = Mid(strTxtName, 1, InStr(strTxtName, "(") - 1) & ".txt"
                        streamwriterSimulink = New StreamWriter(strDirPath & "\Read_" & strTxtName, False, System.Text.Encoding.Default)
                    End If
                    ' Marker lines are never written. Lines before the first function header
                    ' are dropped because no writer is open yet.
                    If (Not (streamwriterSimulink Is Nothing)) And (bolNewFile = False) Then
                        ' A line is written only while a file is open and the line is not a
                        ' marker.
                        streamwriterSimulink.WriteLine(strRow)
                    End If
                Next
                If Not (streamwriterSimulink Is Nothing) Then
                    streamwriterSimulink.Close()
                End If
                streamwriterSimulink = Nothing

                If Not blnBeispiel Then frmQuellcode.PgbCreation.Value = 90

                For Each strRow In mySetPhysicalList
                    bolNewFile = False
                    ' The write list uses the same database markers but contains no PopupMessages
                    ' line.
                    If (InStr(strRow, "CANdbName:") <> 0) Then
                        strDirName = Mid(strRow, InStr(strRow, "CANdbName:") + 10)
                        Do While (InStr(strDirName, "\") <> 0)
                            strDirName = Mid(strDirName, InStr(strDirName, "\") + 1)
                        Loop
                        strDirName = Mid(strDirName, InStrRev(strDirName, "/") + 1)
                        strDirName = Mid(strDirName, 1, InStr(strDirName, ".dbc", CompareMethod.Text) - 1)
                        strDirPath = strFilename & "\JalveZa_" & strDirName
                        bolNewFile = True
                    End If
                    ' Any line containing "function " starts a new Write_ file. The lines between
                    ' two headers belong to the earlier message.
                    If (InStr(strRow, "function ") <> 0) Then
                        If Not (streamwriterSimulink Is Nothing) Then
                            streamwriterSimulink.Close()
                        End If
                        ' " = Write_" is 9 characters long, hence +9 here against +8 in the
                        ' read loop. "function CANMessage = Write_X(a,b)" gives Write_X.txt.
                        strTxtName = Mid(strRow, InStr(strRow, " = ") + 9)
                        strTxtName = Mid(strTxtName, 1, InStr(strTxtName, "(") - 1) & ".txt"
                        streamwriterSimulink = New StreamWriter(strDirPath & "\Write_" & strTxtName, False, System.Text.Encoding.Default)
                    End If
                    If (Not (streamwriterSimulink Is Nothing)) And (bolNewFile = False) Then
                        streamwriterSimulink.WriteLine(strRow)
                    End If
                Next
                If Not (streamwriterSimulink Is Nothing) Then
                    streamwriterSimulink.Close()
                End If

                If Not blnBeispiel Then frmQuellcode.PgbCreation.Value = 100
            End If
        End If 'Speicherort existiert
        Finally
            ' Every way out, also the early exits above, restores the hex view once and closes
            ' the progress window.
            If blnHex Then mnuHEX.PerformClick()
            frmQuellcode.Dispose()
        End Try
    End Sub

End Class
