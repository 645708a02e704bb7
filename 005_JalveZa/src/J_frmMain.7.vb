' Builds the documentation comment blocks for generated ADbasic instructions and holds two menu
' handlers, one opening a licence-key dialog and one for help. create_comments empties eight
' caller-supplied ArrayLists and refills each with one block of text lines for one kind of
' instruction: send, receive, timestamp, init, read, write, get and set. Each line already starts
' with the apostrophe markers, so the lines can be written out unchanged. The text draws on the
' class fields strMessagename, strSignalname, strPhysicalUnit and strRueckgabe, and it reads them
' as they stand at call time. The header fields strmodulecan_noHeader, strSendMsgboxHeader and
' strReceiveMsgboxHeader decide which parameter lines a block gets, and the ADwin system combo box
' on frmADwin decides which module range is shown.
Partial Public Class J_frmMain
    Inherits JKomponente.J_Form

    'Variables to create the comments

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Write the comments for the ADbasic-Files
    ''' </summary>
    ''' -----------------------------------------------------------------------------
    Public Sub create_comments(ByRef arlKommentarSend As ArrayList, ByRef arlKommentarTimestamp As ArrayList, ByRef arlKommentarInit As ArrayList, ByRef arlKommentarRead As ArrayList, ByRef arlKommentarWrite As ArrayList, ByRef arlKommentarGet As ArrayList, ByRef arlKommentarSet As ArrayList, ByRef arlKommentarReceive As ArrayList)
        'Delete all Elements in the ArrayList
        arlKommentarSend.Clear()
        ' All eight lists are cleared before any text is added, so calling this again for another
        ' message replaces the old blocks. Without the clearing, the new lines would be appended
        ' after the lines from the previous call.
        arlKommentarReceive.Clear()
        arlKommentarTimestamp.Clear()
        arlKommentarInit.Clear()
        arlKommentarRead.Clear()
        arlKommentarWrite.Clear()
        arlKommentarGet.Clear()
        arlKommentarSet.Clear()

        '********************************************************************************
        '1. Comment: Sending of a message
        arlKommentarSend.Add("'******************************************************************************")
        ' Each block starts with a separator line and then a summary line that includes the
        ' current message name. Lines starting with "'''+" continue the text of the line before
        ' them.
        arlKommentarSend.Add("''' Enable sending of the message " & strMessagename & " to the CAN bus as soon as possible.")

        'Add the comment for the parameter module
        If InStr(strmodulecan_noHeader, "module") Then
            ' InStr returns the 1-based position of the substring, or 0 when it is absent, and any
            ' nonzero value counts as True here. A header such as "module, can_no" gives 1 for
            ' "module" and 9 for "can_no", so both lines are added. The module range depends only
            ' on an exact match of the combo box text: "ADwinPro II" gives 1..15, and any other
            ' text gives 1..255.
            If frmADwin.J_CmbADwinSystem.Text = "ADwinPro II" Then
                arlKommentarSend.Add("''' module: module address in the ADwinPro-System (1..15)")
            Else
                arlKommentarSend.Add("''' module: module address in the ADwinPro-System (1..255)")
            End If
        End If

        'Add the comment for the parameter can_no
        If InStr(strmodulecan_noHeader, "can_no") Then
            ' The can_no line is added only when the header text contains "can_no", and its range
            ' is always 1..2.
            arlKommentarSend.Add("''' can_no: number of the CAN channel (1..2)")
        End If

        'Add the commentar for the parameter send_msgbox
        If InStr(strSendMsgboxHeader, "send_msgbox") Then
            ' Send message boxes are documented as 1..14, while the receive block below uses
            ' 1..15.
            arlKommentarSend.Add("''' send_msgbox: number of the message box sending the message " & _
            strMessagename & " (1..14)")
        End If

        ' The closing separator ends the send block; every other block ends the same way.
        arlKommentarSend.Add("'''****************************************************************************")



        '********************************************************************************
        '1. Comment: Receiving of a message
        arlKommentarReceive.Add("'******************************************************************************")
        arlKommentarReceive.Add("''' Receiving the message " & strMessagename & " from the message box.")
        ' These two continuation lines document the return convention for receiving. A result of
        ' -1 means no new message, and any larger value is the identifier of the new message.
        arlKommentarReceive.Add("'''+ result: -1 no new message in the message box")
        arlKommentarReceive.Add("'''+ result: >-1 Identifier of the new message")

        'Add the comment for the parameter module
        If InStr(strmodulecan_noHeader, "module") Then
            If frmADwin.J_CmbADwinSystem.Text = "ADwinPro II" Then
                arlKommentarReceive.Add("''' module: module address in the ADwinPro-System (1..15)")
            Else
                arlKommentarReceive.Add("''' module: module address in the ADwinPro-System (1..255)")
            End If
        End If

        'Add the comment for the parameter can_no
        If InStr(strmodulecan_noHeader, "can_no") Then
            arlKommentarReceive.Add("''' can_no: number of the CAN channel (1..2)")
        End If

        'Add the commentar for the parameter receive_msgbox
        If InStr(strReceiveMsgboxHeader, "receive_msgbox") Then
            arlKommentarReceive.Add("''' receive_msgbox: number of the message box to receive (1..15) the message " & _
                strMessagename)
        End If

        arlKommentarReceive.Add("'''****************************************************************************")

        '********************************************************************************
        '2. Comment: Returning of the message timestamp
        arlKommentarTimestamp.Add("'******************************************************************************")
        ' The timestamp block documents only the optional module and can_no parameters, with no
        ' message box parameter.
        arlKommentarTimestamp.Add("''' Return the timestamp of the most recently received message " & strMessagename & ".")
        arlKommentarTimestamp.Add("'''+ The timestamp refers to the system clock of the ADwin system.")

        'Add the comment for the parameter module
        If InStr(strmodulecan_noHeader, "module") Then
            If frmADwin.J_CmbADwinSystem.Text = "ADwinPro II" Then
                arlKommentarTimestamp.Add("''' module: module address in the ADwinPro-System (1..15)")
            Else
                arlKommentarTimestamp.Add("''' module: module address in the ADwinPro-System (1..255)")
            End If
        End If

        'Add the comment for the parameter can_no
        If InStr(strmodulecan_noHeader, "can_no") Then
            arlKommentarTimestamp.Add("''' can_no: number of the CAN channel (1..2)")
        End If
        arlKommentarTimestamp.Add("'''****************************************************************************")

        '********************************************************************************
        '3. Comment: Initialisation of the messagebox
        arlKommentarInit.Add("'******************************************************************************")
        arlKommentarInit.Add("''' Initialize the message box to send and/or receive the message " & strMessagename & ".")
        ' The doubled quotes inside the VB string literal produce one quote character each, so the
        ' written line reads: Use only in program section "Init".
        arlKommentarInit.Add("'''+ Use only in program section ""Init""")

        'Add the comment for the parameter module
        If InStr(strmodulecan_noHeader, "module") Then
            If frmADwin.J_CmbADwinSystem.Text = "ADwinPro II" Then
                arlKommentarInit.Add("''' module: module address in the ADwinPro system (1..15)")
            Else
                arlKommentarInit.Add("''' module: module address in the ADwinPro system (1..255)")
            End If
        End If

        'Add the comment for the parameter can_no
        If InStr(strmodulecan_noHeader, "can_no") Then
            arlKommentarInit.Add("''' can_no: number of the CAN channel (1..2)")
        End If

        'Add the commentar for the parameter send_msgbox
        If InStr(strSendMsgboxHeader, "send_msgbox") Then
            ' The init block documents 0 as a separate case meaning the box is not enabled for
            ' sending, followed by a continuation line for the valid box numbers 1..14.
            arlKommentarInit.Add("''' send_msgbox: 0: no message box is enabled for sending the message " & _
            strMessagename)
            arlKommentarInit.Add("'''+1..14: number of the message box which will be enabled for sending the message " & _
            strMessagename)
        End If

        'Add the comment for the parameter receive_msgbox
        If InStr(strReceiveMsgboxHeader, "receive_msgbox") Then
            ' Receiving follows the same pattern as sending, with 0 meaning disabled and 1..15 as
            ' the valid box numbers.
            arlKommentarInit.Add("''' receive_msgbox: 0: no message box is enabled for receiving the message " & _
            strMessagename)
            arlKommentarInit.Add("'''+1..15: number of the message box which will be enabled for receiving the message " & _
            strMessagename)
        End If
        arlKommentarInit.Add("'''****************************************************************************")

        '********************************************************************************
        '4. Comment: Signal Read
        arlKommentarRead.Add("'******************************************************************************")
        arlKommentarRead.Add("''' Read the value of the signal " & strSignalname & ".")
        ' The unit is wrapped in brackets and the return type is appended, so unit "km/h" with
        ' type "Float" gives "...value in [km/h] with the data type Float."
        arlKommentarRead.Add("'''+ result: The instruction returns the signal value in [" & strPhysicalUnit & "] with the data type " & strRueckgabe & ".")

        'Add the comment for the parameter module
        If InStr(strmodulecan_noHeader, "module") Then
            If frmADwin.J_CmbADwinSystem.Text = "ADwinPro II" Then
                arlKommentarRead.Add("''' module: module address in the ADwinPro-System (1..15)")
            Else
                arlKommentarRead.Add("''' module: module address in the ADwinPro-System (1..255)")
            End If
        End If

        'Add the comment for the parameter can_no
        If InStr(strmodulecan_noHeader, "can_no") Then
            arlKommentarRead.Add("''' can_no: number of the CAN channel (1..2)")
        End If
        arlKommentarRead.Add("'''****************************************************************************")


        '********************************************************************************
        '5. Comment: Signal Write
        arlKommentarWrite.Add("'******************************************************************************")
        ' Read and write blocks are keyed to the signal name, while the other five blocks mention
        ' only the message name in their summary.
        arlKommentarWrite.Add("'''Write the value of a signal " & strSignalname & " into the message " & strMessagename & ".")
        ' The continuation line points to an instruction named "Send_" followed by the signal
        ' name.
        arlKommentarWrite.Add("'''+ Use Send_" & strSignalname & " to send the message (including the signal) to the CAN bus.")

        'Add the comment for the parameter module
        If InStr(strmodulecan_noHeader, "module") Then
            If frmADwin.J_CmbADwinSystem.Text = "ADwinPro II" Then
                arlKommentarWrite.Add("''' module: module address in the ADwinPro-System (1..15)")
            Else
                arlKommentarWrite.Add("''' module: module address in the ADwinPro-System (1..255)")
            End If
        End If

        'Add the comment for the parameter can_no
        If InStr(strmodulecan_noHeader, "can_no") Then
            arlKommentarWrite.Add("''' can_no: number of the CAN channel (1..2)")
        End If
        ' Unlike module and can_no, the value parameter line is added unconditionally, because
        ' every write block documents it.
        arlKommentarWrite.Add("''' value: Value of the signal " & strSignalname & " given in [" & strPhysicalUnit & "]")
        arlKommentarWrite.Add("'''****************************************************************************")

        '********************************************************************************
        '6. Comment: Message get
        arlKommentarGet.Add("'******************************************************************************")
        ' The get block uses four lines of description before its parameters, explaining that the
        ' data is raw and meant to be paired with a set instruction.
        arlKommentarGet.Add("'''Get the raw data From the message " & strMessagename & " and copy it to buffer[].")
        arlKommentarGet.Add("'''+ Data is copied only without any changes.")
        arlKommentarGet.Add("'''+ This instruction is intended to copy data from the Message " & strMessagename)
        arlKommentarGet.Add("'''+ to a different message or CAN Channel in combination with a 'set' instruction.")


        'Add the comment for the parameter module
        If InStr(strmodulecan_noHeader, "module") Then
            If frmADwin.J_CmbADwinSystem.Text = "ADwinPro II" Then
                arlKommentarGet.Add("''' module: module address in the ADwinPro-System (1..15)")
            Else
                arlKommentarGet.Add("''' module: module address in the ADwinPro-System (1..255)")
            End If
        End If

        'Add the comment for the parameter can_no
        If InStr(strmodulecan_noHeader, "can_no") Then
            arlKommentarGet.Add("''' can_no: number of the CAN channel (1..2)")
        End If
        ' Like the value line for write, the buffer lines are added without any header check. The
        ' minimum of 8 elements is stated as fixed text and is not checked here.
        arlKommentarGet.Add("''' buffer[]: buffer for the raw data of the message " & strMessagename & ".")
        arlKommentarGet.Add("'''+ The array must have a minimum size of 8 elements.")
        arlKommentarGet.Add("'''****************************************************************************")

        '********************************************************************************
        '7. Comment: Message set
        arlKommentarSet.Add("'******************************************************************************")
        ' The set block mirrors the get block: the same module, can_no and buffer lines, with the
        ' copy direction reversed.
        arlKommentarSet.Add("'''Copy the raw data from buffer[] to the message " & strMessagename & ".")
        arlKommentarSet.Add("'''+ Data is copied only without any calculation.")
        arlKommentarSet.Add("'''+ This instruction is intended ot copy data from a different messagebox or CAN channel")
        arlKommentarSet.Add("'''+ to the message " & strMessagename & " in combination with a 'get' instruction.")

        'Add the comment for the parameter module
        If InStr(strmodulecan_noHeader, "module") Then
            If frmADwin.J_CmbADwinSystem.Text = "ADwinPro II" Then
                arlKommentarSet.Add("''' module: module address in the ADwinPro-System (1..15)")
            Else
                arlKommentarSet.Add("''' module: module address in the ADwinPro-System (1..255)")
            End If
        End If

        'Add the comment for the parameter can_no
        If InStr(strmodulecan_noHeader, "can_no") Then
            arlKommentarSet.Add("''' can_no: number of the CAN channel (1..2)")
        End If
        arlKommentarSet.Add("''' buffer[]: buffer for the raw data of the message " & strMessagename & ".")
        arlKommentarSet.Add("'''+ The array must have a minimum size of 8 elements.")
        arlKommentarSet.Add("'''****************************************************************************")
    End Sub

    ''' <summary>
    ''' A new licence-key form is created on each click. ShowDialog shows it modally, so the main
    ''' form is blocked until the dialog is closed.
    ''' </summary>
    Private Sub MenuItem9_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItem9.Click
        Dim frmLicence As New frmLicenceKey
        frmLicence.ShowDialog()

    End Sub

    Private Sub MenuItem10_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItem10.Click
        ' Help is not opened directly here: an F1 keystroke is queued to the active window, so
        ' whatever F1 handling that window has is what runs.
        SendKeys.Send("{F1}")
    End Sub 'ShowHelp

End Class
