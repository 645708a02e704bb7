' Builds and maintains the main form's in-memory CAN database: a loaded database file is copied
' level by level into the CANdb, unit, message and signal tables. These tables are linked by the
' CANdbToUnit, UnitToMessage and MessageToSignal relations and shown in a drill-down grid.
' ladeCANdb fills the tables through the Add methods, then AnsichtRekonstruieren returns the grid
' to the remembered CANdbId, UnitId and MessageId, and UpdateSelection rebuilds tSelection from
' the signals whose whole parent chain is active. Grid navigation and mouse events keep those IDs
' and the last hit test current, and a timer applies checkbox clicks to the selection afterwards.
' The refresh menu reloads every listed file and removes rows no longer found, and closing the
' form goes through programmende, which saves the settings and ends the process.
Option Strict Off
Option Explicit On

Imports System
Imports System.Drawing
Imports System.ComponentModel
Imports System.Windows.Forms
Imports System.Data
Imports JKomponente

Partial Public Class J_frmMain
	Inherits JKomponente.J_Form

#Region "Deklarationen"

#End Region

#Region "Spalten anhängen"

    ''' <summary>
    ''' Writes one signal into tSignal, keyed by message index plus signal name: an existing match
    ''' is updated in place, otherwise a new row is built and added. intTyp must be a valid index
    ''' into gin_dll.strDBCsignaltypes, because both paths read the type text from that array.
    ''' </summary>
    Private Sub AddSignal(ByVal strSignalName As String, ByVal intStartBit As Integer, _
                                 ByVal intLaenge As Integer, _
                                 ByVal blninternFormat As Boolean, _
                                 ByVal intTyp As Integer, _
                                 ByVal dblFaktor As Double, ByVal dblOffset As Double, ByVal strEinheit As String, ByVal blnModeanhaengig As [Boolean], _
                                 ByVal intMode As Integer, _
                                 Optional ByVal blnSignalAktiv As Boolean = False, _
                                 Optional ByVal intSignalMessage As Integer = -1, _
                                 Optional ByVal intSignalId As Integer = -1, _
                                 Optional ByVal blnFloat As Boolean = False)

        Dim myRows() As DataRow
        Dim myRow As DataRow

        ' An explicit message index wins; with the default -1 the form's aktMessageindex is used,
        ' which is what ladeCANdb relies on, since it never passes one.
        If intSignalMessage <> -1 Then
            ' Single quotes are doubled so the name stays one literal in the filter expression,
            ' e.g. O'Neil becomes 'O''Neil'.
            myRows = tSignal.Select("SignalMessage = " & intSignalMessage.ToString & " AND SignalName = '" & Replace(strSignalName, "'", "''") & "'")
        Else
            myRows = tSignal.Select("SignalMessage = " & aktMessageindex.ToString & " AND SignalName = '" & Replace(strSignalName, "'", "''") & "'")
        End If

        If myRows.Length > 1 Then
            MsgBox("The CANdb is corrupt.", MsgBoxStyle.OkOnly, "Error")
        End If


        ' The update path leaves SignalId, SignalAktiv, Float and the copied Message, Unit and
        ' CANdb names untouched, so a reloaded signal keeps the user's pick.
        If myRows.Length = 1 Then
            myRows(0)("StartBit") = intStartBit
            myRows(0)("Length") = intLaenge
            ' True is shown as Motorola and False as Intel; the raw flag is kept as well in
            ' internFormat.
            If blninternFormat Then
                myRows(0)("Format") = "Motorola"
            Else
                myRows(0)("Format") = "Intel"
            End If
            myRows(0)("internFormat") = blninternFormat
            myRows(0)("Typ") = gin_dll.strDBCsignaltypes(intTyp)
            myRows(0)("internTyp") = intTyp
            myRows(0)("Multiplier") = dblFaktor
            myRows(0)("Offset") = dblOffset
            ' A missing unit string is stored as an empty string, so the column never receives
            ' Nothing from here.
            If strEinheit Is Nothing Then
                myRows(0)("Physical unit") = ""
            Else
                myRows(0)("Physical unit") = strEinheit
            End If
            myRows(0)("ModeAnhaengig") = blnModeanhaengig
            myRows(0)("Mode") = intMode
            ' Marks the row as found again, which keeps it through the sweep in MnuCANdbUpdaten.
            myRows(0)("SignalVorhanden") = True

        Else

            myRow = tSignal.NewRow
            ' With -1 the column keeps its own value, which is a generated number when AddColumn
            ' made SignalId an auto-increment column.
            If intSignalId <> -1 Then
                myRow("SignalId") = intSignalId
            End If

            If intSignalMessage <> -1 Then
                myRow("SignalMessage") = intSignalMessage
            Else
                myRow("SignalMessage") = aktMessageindex
            End If
            myRow("Signalname") = strSignalName
            myRow("SignalAktiv") = blnSignalAktiv
            myRow("StartBit") = intStartBit
            myRow("Length") = intLaenge
            If blninternFormat Then
                myRow("Format") = "Motorola"
            Else
                myRow("Format") = "Intel"
            End If

            myRow("internFormat") = blninternFormat
            myRow("Typ") = gin_dll.strDBCsignaltypes(intTyp)
            myRow("internTyp") = intTyp
            myRow("Multiplier") = dblFaktor
            myRow("Offset") = dblOffset
            If strEinheit Is Nothing Then
                myRow("Physical unit") = ""
            Else
                myRow("Physical unit") = strEinheit
            End If
            myRow("ModeAnhaengig") = blnModeanhaengig
            myRow("Mode") = intMode
            ' The display names are read through the relations from message up to CANdb, so the
            ' parent message row must already exist, or GetParentRow returns Nothing and the
            ' chained lookup throws.
            myRow("Message") = myRow.GetParentRow("MessageToSignal")("MessageName")
            myRow("Unit") = myRow.GetParentRow("MessageToSignal").GetParentRow("UnitToMessage")("Unitname")
            myRow("CANdb") = myRow.GetParentRow("MessageToSignal").GetParentRow("UnitToMessage").GetParentRow("CANdbToUnit")("CANdbName")
            myRow("Float") = blnFloat
            myRow("SignalVorhanden") = True


            ' The row joins the table only after every field is set, so constraints and relation
            ' checks see the complete row.
            tSignal.Rows.Add(myRow)


        End If
    End Sub

    ''' <summary>
    ''' Rebuilds tSelection from scratch on every call instead of patching it, so it always mirrors
    ''' the current checkboxes in tSignal.
    ''' </summary>
    Private Sub UpdateSelection()
        Dim myRow As DataRow
        Dim neueZeile As DataRow

        dgSelection.SuspendLayout()

        If tSelection.Rows.Count > 0 Then
            tSelection.Rows.Clear()
        End If

        For Each myRow In tSignal.Rows

            ' A signal is copied only if it and its message, unit and CANdb are all active;
            ' unchecking any parent hides all of its signals without touching their own flags.
            If CBool(myRow("SignalAktiv")) Then
                If CBool(myRow.GetParentRow("MessageToSignal")("MessageAktiv")) Then
                    If CBool(myRow.GetParentRow("MessageToSignal").GetParentRow("UnitToMessage")("UnitAktiv")) Then
                        If CBool(myRow.GetParentRow("MessageToSignal").GetParentRow("UnitToMessage").GetParentRow("CANdbToUnit")("CANdbAktiv")) Then

                            ' Every shown column is copied by value, so later edits in tSignal
                            ' only reach the selection on the next rebuild.
                            neueZeile = tSelection.NewRow

                            neueZeile("SignalId") = myRow("SignalId")
                            neueZeile("Signalname") = myRow("Signalname")
                            neueZeile("SignalAktiv") = myRow("SignalAktiv")
                            neueZeile("StartBit") = myRow("StartBit")
                            neueZeile("Length") = myRow("Length")
                            neueZeile("Format") = myRow("Format")
                            neueZeile("internFormat") = myRow("internFormat")
                            neueZeile("Typ") = myRow("Typ")
                            neueZeile("internTyp") = myRow("internTyp")
                            neueZeile("Multiplier") = myRow("Multiplier")
                            neueZeile("Offset") = myRow("Offset")
                            neueZeile("Physical unit") = myRow("Physical unit")
                            neueZeile("ModeAnhaengig") = myRow("ModeAnhaengig")
                            neueZeile("Mode") = myRow("Mode")
                            neueZeile("SignalVorhanden") = myRow("SignalVorhanden")
                            neueZeile("Message") = myRow("Message")
                            neueZeile("Unit") = myRow("Unit")
                            neueZeile("CANdb") = myRow("CANdb")
                            neueZeile("Float") = myRow("Float")

                            tSelection.Rows.Add(neueZeile)

                        End If
                    End If
                End If
            End If

        Next

        dgSelection.ResumeLayout()

        ' Code generation is only offered while at least one signal is selected.
        If tSelection.Rows.Count = 0 Then
            mnuErstellen.Enabled = False
        Else
            mnuErstellen.Enabled = True
        End If

    End Sub

    ''' <summary>
    ''' Adds one typed column to tTable and, when visible, a matching grid column style to sStyle.
    ''' enumSpaltentyp must be one of the four handled types, because otherwise no column is created
    ''' before Columns.Add.
    ''' </summary>
    Private Sub AddColumn(ByVal tTable As DataTable, ByVal sStyle As DataGridTableStyle, ByVal strColName As String, ByVal blnRelation As Boolean, ByVal enumSpaltentyp As JalveZa.Konstanten.Spaltentyp, ByVal blnVisible As Boolean, ByVal intBreite As Integer, ByVal strHeadertext As String)
        Dim dcMyColumn As DataColumn = Nothing


        ' Boolean columns default to False, so new rows have a value that the CBool checks in
        ' UpdateSelection can read.
        Select Case enumSpaltentyp
            Case Konstanten.Spaltentyp._Boolean
                'Datenwert Spalte wird erstellt
                dcMyColumn = New DataColumn(strColName, GetType(Boolean))
                dcMyColumn.ReadOnly = False
                dcMyColumn.DefaultValue = False
            Case Konstanten.Spaltentyp._Integer
                dcMyColumn = New DataColumn(strColName, GetType(Integer))
                dcMyColumn.ReadOnly = False

            Case Konstanten.Spaltentyp._Single

                dcMyColumn = New DataColumn(strColName, GetType(Single))
                dcMyColumn.ReadOnly = False

            Case Konstanten.Spaltentyp._String

                ' Without a type argument the column holds strings.
                dcMyColumn = New DataColumn(strColName)
                dcMyColumn.ReadOnly = False
        End Select


        ' A relation Integer column becomes an auto-numbered unique key, which gives each row the
        ' ID the relations and the navigation code look up; blnRelation has no effect on other
        ' types.
        If blnRelation And enumSpaltentyp = Konstanten.Spaltentyp._Integer Then
            dcMyColumn.AutoIncrement = True
            dcMyColumn.Unique = True

        End If


                tTable.Columns.Add(dcMyColumn)

        ' Invisible columns exist only in the table and get no grid style.
        If blnVisible = False Then Exit Sub

        Select Case enumSpaltentyp
            Case Konstanten.Spaltentyp._Boolean
                '-----------------------------------------------------
                ' First DataGridColumn - Add to tablestyle Columnstyle 
                '-----------------------------------------------------
                If Not (strHeadertext = "Float" And intBreite = 50) Then
                    ' Every Boolean column except the one with header Float and width 50 uses the
                    ' custom bool column; that one uses the stock DataGridBoolColumn.
                    Dim myDataGridBoolColumn As New funktionen.DataGridBoolColumnInherit
                    ' Define a mappingname for this column, so that it can be mapped to
                    ' a actual table column.
                    myDataGridBoolColumn.MappingName = strColName
                    ' InStr returns the match position and any non-zero position counts as True,
                    ' so any name containing Aktiv, e.g. SignalAktiv, gets the header Selected.
                    If InStr(strColName, "Aktiv") Then
                        myDataGridBoolColumn.HeaderText = "Selected"
                    Else
                        myDataGridBoolColumn.HeaderText = strHeadertext
                    End If

                    myDataGridBoolColumn.Width = intBreite
                    ' Null is not allowed, so the checkbox toggles only between checked and
                    ' unchecked.
                    myDataGridBoolColumn.AllowNull = False
                    myDataGridBoolColumn.ReadOnly = False
                    ' Add this column to the table style.
                    sStyle.GridColumnStyles.Add(myDataGridBoolColumn)
                Else
                    Dim myDataGridBoolColumn As New DataGridBoolColumn
                    ' Define a mappingname for this column, so that it can be mapped to
                    ' a actual table column.
                    myDataGridBoolColumn.MappingName = strColName
                    If InStr(strColName, "Aktiv") Then
                        myDataGridBoolColumn.HeaderText = "Selected"
                    Else
                        myDataGridBoolColumn.HeaderText = strHeadertext
                    End If

                    myDataGridBoolColumn.Width = intBreite
                    myDataGridBoolColumn.AllowNull = False
                    myDataGridBoolColumn.ReadOnly = False
                    ' Add this column to the table style.
                    sStyle.GridColumnStyles.Add(myDataGridBoolColumn)

                End If
        '-----------------------------------------------------
        ' Second DataGridColumn - Add to tablestyle Columnstyle 
        '-----------------------------------------------------
            Case Konstanten.Spaltentyp._Integer
                ' Number and text columns are read-only in the grid; only the Boolean checkboxes
                ' can be edited by the user.
                Dim myDataGridColumn As New DataGridTextBoxColumn

                ' Define a mappingname for this column, so that it can be mapped to
                ' a actual table column.
                myDataGridColumn.MappingName = strColName

                ' Set this column to be read-only ( user cannot modify it's fields ).
                ' Incrementing id's shouldn't be modified by hand :-)
                myDataGridColumn.HeaderText = strColName
                myDataGridColumn.Width = intBreite
                myDataGridColumn.ReadOnly = True
                ' The header is set twice and this second value from strHeadertext is the one that
                ' stays.
                myDataGridColumn.HeaderText = strHeadertext
                ' Add this column to the table style.
                sStyle.GridColumnStyles.Add(myDataGridColumn)
            Case Konstanten.Spaltentyp._Single
                Dim myDataGridColumn As New DataGridTextBoxColumn
                myDataGridColumn.MappingName = strColName
                myDataGridColumn.HeaderText = strColName
                myDataGridColumn.Width = intBreite
                myDataGridColumn.ReadOnly = True
                myDataGridColumn.HeaderText = strHeadertext
                sStyle.GridColumnStyles.Add(myDataGridColumn)

            Case Konstanten.Spaltentyp._String
                Dim myDataGridColumn As New DataGridTextBoxColumn
                myDataGridColumn.MappingName = strColName
                myDataGridColumn.HeaderText = strColName
                myDataGridColumn.Width = intBreite
                myDataGridColumn.ReadOnly = True
                myDataGridColumn.HeaderText = strHeadertext
                sStyle.GridColumnStyles.Add(myDataGridColumn)

        End Select
        '-----------------------------------------------------
    End Sub

#End Region

#Region "Programm starten/Navigieren"


    ''' <summary>
    ''' The indent is kept as a string of tabs, one tab per level.
    ''' </summary>
    Private Sub incEinzug()
        strEinzug &= vbTab
    End Sub

    ''' <summary>
    ''' Drops the first character, one tab; on an empty string Mid returns an empty string, so extra
    ''' calls never fail.
    ''' </summary>
    Private Sub decEinzug()
        strEinzug = Mid(strEinzug, 2)
    End Sub

    Private Sub incInitEinzug()
        strInitEinzug &= vbTab
    End Sub

    Private Sub decInitEinzug()
        strInitEinzug = Mid(strInitEinzug, 2)
    End Sub

    ''' <summary>
    ''' Returns True after a load and False when the dialog is cancelled or the file does not
    ''' exist or cannot be read. Only the first entry of DateiLesen.Candbfiles is transferred.
    ''' </summary>
    Public Function ladeCANdb(ByVal showdialog As Boolean, Optional ByVal strfile As String = "", Optional ByVal blnLinking As Boolean = False) As Boolean

        Dim lngUnit As Long
        Dim lngMessage As Long
        Dim lngSignal As Long
        ' Overwritten by Lese_CANDb before it is checked; only 0 counts as success.
        Dim intLeseCANdbresult As Integer = 1
        Dim msgExtended As Boolean
        Dim msgFormat As String
        Dim quelMessage As Quellfelder.QuellMessage
        Dim quelSignal As Quellfelder.QuellSignal

        ' A cancelled dialog leaves the function with its default result False.
        If showdialog Then
            If OpenFileDialog.ShowDialog <> Windows.Forms.DialogResult.OK Then
                Exit Function
            End If
            strfile = OpenFileDialog.FileName
            J_lblCANdbPfadMerker.Text = strfile
        End If


        ' The target file data is cleared before the file is checked, so a failed load also leaves
        ' it empty.
        myZielFile.strFileName = ""
        myZielFile.arlUnit.Clear()

        If System.IO.File.Exists(strfile) = False Then
            MsgBox("The file " & strfile & " does not exist. The process will be stopped.", MsgBoxStyle.OkOnly, "Dateifehler")
            Exit Function
        End If

        ' Lese_CANDb fills DateiLesen.Candbfiles, from which the following loops read the first
        ' entry only.
        intLeseCANdbresult = DateiLesen.Lese_CANDb(strfile, DateiLesen.Candbfiles)
        If intLeseCANdbresult <> 0 Then
            MsgBox("The file " & strfile & " could not be read. The process will be stopped.", MsgBoxStyle.OkOnly, "Dateifehler")
            Exit Function
        End If

        ' The CANdb row comes first, then units, messages and signals in nested order, each Add
        ' call writing the level below the one before it.
        AddCANdb(CType(DateiLesen.Candbfiles(0), Quellfelder.Quellfile).strFileName, -1, blnLinking, False)

        'Die pro Quellfile vorhandenen Units übertragen

        For lngUnit = 0 To CType(DateiLesen.Candbfiles(0), Quellfelder.Quellfile).arlUnit.Count - 1

            AddUnit(CType(CType(DateiLesen.Candbfiles(0), Quellfelder.Quellfile).arlUnit(CInt(lngUnit)), Quellfelder.QuellUnit).BusUnitName, False, -1, -1)

            For lngMessage = 0 To CType(CType(DateiLesen.Candbfiles(0), Quellfelder.Quellfile).arlUnit(CInt(lngUnit)), Quellfelder.QuellUnit).arlMessage.Count - 1

                'Über alle Messages 

                quelMessage = CType(CType(CType(DateiLesen.Candbfiles(0), Quellfelder.Quellfile).arlUnit(CInt(lngUnit)), Quellfelder.QuellUnit).arlMessage(CInt(lngMessage)), Quellfelder.QuellMessage)

                ' Messages mit Extended Identifier identifizieren

                If (CLng(quelMessage.strId) And &H80000000L) = &H80000000L Then
                    ' Bit 31 of the numeric ID marks an extended frame: "2147483939" (&H80000123)
                    ' gives 29 bit, "291" gives 11 bit.
                    msgFormat = "29 bit"
                    msgExtended = True
                Else
                    msgFormat = "11 bit"
                    msgExtended = False
                End If

                'Message in Message-Tabelle schreiben

                AddMessage(quelMessage.MsgName, quelMessage.DLC, CStr(quelMessage.VectorId), msgFormat, msgExtended, False, -1, -1, False)


                ' Each signal of the current message is written right after its message, so it
                ' attaches under that message.
                For lngSignal = 0 To CType(CType(CType(DateiLesen.Candbfiles(0), Quellfelder.Quellfile).arlUnit(CInt(lngUnit)), Quellfelder.QuellUnit).arlMessage(CInt(lngMessage)), Quellfelder.QuellMessage).arlSignals.Count - 1
                    'Über alle Signals

                    quelSignal = CType(CType(CType(CType(DateiLesen.Candbfiles(0), Quellfelder.Quellfile).arlUnit(CInt(lngUnit)), Quellfelder.QuellUnit).arlMessage(CInt(lngMessage)), Quellfelder.QuellMessage).arlSignals(CInt(lngSignal)), Quellfelder.QuellSignal)

                    ' The source Motorola flag is negated before it reaches AddSignal's format
                    ' argument, and no message index is passed.
                    AddSignal(quelSignal.SigName, quelSignal.SBit, quelSignal.bits, Not CBool(quelSignal.Motorola), quelSignal.Typ, quelSignal.Factor, quelSignal.Offset, quelSignal.Unitstr, CBool(quelSignal.ModeDependent), quelSignal.ModeValue)

                    'Signal in Signal-Tabelle übertragen

                Next

            Next

        Next


        ' The grid is returned to the remembered level first, then the selection is rebuilt from
        ' the new table contents.
        AnsichtRekonstruieren()

        UpdateSelection()


        ' Only this point returns True; every early exit above returns False.
        ladeCANdb = True

    End Function

    ''' <summary>
    ''' Drills the grid back down to the rows named by CANdbId, UnitId and MessageId; a value of -1
    ''' stops the descent at that level.
    ''' </summary>
    Private Sub AnsichtRekonstruieren()

        Dim i As Integer
        Dim myBusunitRow, myUnitRow, myMessageRow As DataRow

        ' Set during the whole rebuild so DataGrid_Navigate ignores these programmatic moves and
        ' keeps the stored IDs.
        blnHandNavigation = True

        ' Three steps back reach the top level from the deepest level, the signal list.
        dgCANdb.NavigateBack()
        dgCANdb.NavigateBack()
        dgCANdb.NavigateBack()

        i = 0

        If Not (CANdbId = -1) Then
            For Each myBusunitRow In tCANdb.Rows
                If CType(myBusunitRow("CANdbId"), Integer) = CANdbId Then
                    ' i is the position in tCANdb.Rows, which is the row index NavigateTo expects
                    ' at the top level.
                    dgCANdb.NavigateTo(i, "CANdbToUnit")
                End If
                i += 1
            Next
        End If

        If Not (UnitId = -1) Then
            For Each myUnitRow In tUnit.Rows
                If CType(myUnitRow("UnitId"), Integer) = UnitId Then
                    ' Below the top the grid shows only the children of the current parent, so the
                    ' index is the unit's position among its CANdb's child rows.
                    dgCANdb.NavigateTo(Array.IndexOf(myUnitRow.GetParentRow("CANdbToUnit").GetChildRows("CANdbToUnit"), myUnitRow), "UnitToMessage")
                End If
            Next
        End If

        If Not (MessageId = -1) Then
            For Each myMessageRow In tMessage.Rows
                If CType(myMessageRow("MessageId"), Integer) = MessageId Then
                    ' Same for the message: its position among the child rows of its unit opens
                    ' its signal list.
                    dgCANdb.NavigateTo(Array.IndexOf(myMessageRow.GetParentRow("UnitToMessage").GetChildRows("UnitToMessage"), myMessageRow), "MessageToSignal")
                End If
            Next
        End If

        ' From here on user navigation updates the IDs again.
        blnHandNavigation = False

    End Sub

    ''' <summary>
    ''' Forward navigation records the ID of the row under the last mouse hit test, so
    ''' DataGrid_MouseDown must have run first. myHitTest.Row indexes the whole CANdb table, and
    ''' below it the child rows of the current CANdb or unit. Navigating back resets the ID of the
    ''' level just left to -1.
    ''' </summary>
    Private Sub DataGrid_Navigate(ByVal sender As Object, ByVal ne As System.Windows.Forms.NavigateEventArgs) Handles dgCANdb.Navigate

        ' Moves made by AnsichtRekonstruieren must not overwrite the IDs it is restoring.
        If blnHandNavigation Then Exit Sub

        If ne.Forward Then
            If dgCANdb.DataMember = "CANdb.CANdbToUnit" Then
                ' DataMember already names the new level, so after entering a CANdb it reads
                ' CANdb.CANdbToUnit and the clicked top-level row gives the CANdbId.
                CANdbId = CType(tCANdb.Rows(myHitTest.Row)("CANdbId"), Integer)
                intUnitreihe = myHitTest.Row

            End If

            If dgCANdb.DataMember = "CANdb.CANdbToUnit.UnitToMessage" Then
                ' The unit is found as the clicked child of the CANdb stored one level earlier, so
                ' the IDs must be set in top-down order.
                UnitId = CType(tCANdb.Select("CANdbId = " & CANdbId.ToString)(0).GetChildRows("CANdbToUnit")(myHitTest.Row)("UnitId"), Integer)
                intMessagereihe = myHitTest.Row
            End If

            If dgCANdb.DataMember = "CANdb.CANdbToUnit.UnitToMessage.MessageToSignal" Then
                MessageId = CType(tUnit.Select("UnitId = " & UnitId.ToString)(0).GetChildRows("UnitToMessage")(myHitTest.Row)("MessageId"), Integer)
                intSignalreihe = myHitTest.Row
            End If
        Else

            ' Going back to a level clears the ID of the level that was just left, e.g. returning
            ' to CANdb sets CANdbId to -1.
            If dgCANdb.DataMember = "CANdb" Then
                CANdbId = -1
            End If

            If dgCANdb.DataMember = "CANdb.CANdbToUnit" Then
                UnitId = -1
            End If

            If dgCANdb.DataMember = "CANdb.CANdbToUnit.UnitToMessage" Then
                MessageId = -1
            End If
        End If

    End Sub

#End Region

#Region "Hauptmenüaufrufe"

    ''' <summary>
    ''' Stores the hit test for DataGrid_Navigate and the update timer, and flags checkbox clicks so
    ''' the timer can rebuild the selection.
    ''' </summary>
    Private Sub DataGrid_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles dgCANdb.MouseDown
        Dim strZelleninhalt As String

        myHitTest = dgCANdb.HitTest(e.X, e.Y)

        ' Only clicks in columns 0 and 9 request a selection update; the row is remembered to
        ' detect a click on a different row.
        If myHitTest.Column = 0 Or myHitTest.Column = 9 Then
            blnUpdateSelectionmerker = True
            If intOldRow <> myHitTest.Row Then blnRowChangednmerker = True

            If intOldRow <> myHitTest.Row Then
                blnRowChangednmerker = True
            End If
            intOldRow = myHitTest.Row
        End If

        ' Wenn in den leeren Bereich hineingeklickt wird, entsteht ein Fehler
        Try

            ' Reading column 0 of the hit row throws when the click is outside the rows, and the
            ' caught error moves the cursor one row up.
            strZelleninhalt = CStr(DirectCast(sender, datagrid_custom).Item(myHitTest.Row, 0))
        Catch
            System.Windows.Forms.SendKeys.Send("{UP}")
        End Try

    End Sub

    ''' <summary>
    ''' In Simulink mode each signal's SignalAktiv is copied from its message's MessageAktiv, across
    ''' all messages, so signals follow their message's checkbox.
    ''' </summary>
    Private Sub DataGrid_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles dgCANdb.Click

        Dim myRow As DataRow
        Dim myMessageRowenarray() As DataRow
        Dim myMessageRow As DataRow

        If main.frmADwin.J_CmbADwinSystem.Text = "Simulink" Then
            For Each myRow In myDataSet.Tables("Message").Rows
                myMessageRowenarray = myRow.GetChildRows("MessageToSignal")
                For Each myMessageRow In myMessageRowenarray
                    myMessageRow("SignalAktiv") = myRow("MessageAktiv")
                Next
            Next
        End If
    End Sub

    ''' <summary>
    ''' Same empty-area guard as the main grid, then a select and unselect of row 1 whose errors are
    ''' ignored.
    ''' </summary>
    Private Sub dgSelection_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        Dim strZelleninhalt As String

        ' Wenn in den leeren Bereich hineingeklickt wird, entsteht ein Fehler
        Try
            strZelleninhalt = CStr(DirectCast(sender, datagrid_custom).Item(DirectCast(sender, datagrid_custom).HitTest(e.X, e.Y).Row, 0))
        Catch
            System.Windows.Forms.SendKeys.Send("{UP}")
        End Try

        Try
            DirectCast(sender, datagrid_custom).Select(1)

            DirectCast(sender, datagrid_custom).UnSelect(1)
        Catch
        End Try

    End Sub

    ''' <summary>
    ''' After loading, any earlier setup suffix is cut from the form title and the new file name is
    ''' appended.
    ''' </summary>
    Private Sub mnuSetupLaden_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuSetupLaden.Click
        Setup.LadeEinstellungen("", True)
        J_lblSetupPfadMerker.Text = Setup.Dateiname
        ' Example: a title "X        Setupdatei: a.set" is cut back to "X" before the new suffix
        ' is added, so suffixes never pile up.
        If strSetupDatei <> "" AndAlso InStr(Me.Text, strSetupDatei) > 0 Then Me.Text = Mid(Me.Text, 1, InStr(Me.Text, strSetupDatei) - 1)
        strSetupDatei = "        Setupdatei: " & Setup.Dateiname
        Me.Text = Me.Text & strSetupDatei
    End Sub

    ''' <summary>
    ''' Saves the settings, then updates the path label and the title suffix as when loading.
    ''' </summary>
    Private Sub MnuSetupSpeichernAls_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuSetupSpeichernAls.Click
        Setup.SpeichereEinstellungen("", True)
        J_lblSetupPfadMerker.Text = Setup.Dateiname
        If strSetupDatei <> "" AndAlso InStr(Me.Text, strSetupDatei) > 0 Then Me.Text = Mid(Me.Text, 1, InStr(Me.Text, strSetupDatei) - 1)
        strSetupDatei = "        Setupdatei: " & Setup.Dateiname
        Me.Text = Me.Text & strSetupDatei
    End Sub

    Private Sub MnuCANdbLaden_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuCANdbLaden.Click
        Dim blnHex As Boolean = mnuHEX.Checked
        ' Loading writes decimal values, so all IDs go to decimal first and the hex view is
        ' reapplied once, also when the dialog is cancelled.
        If blnHex Then mnuDEC.PerformClick()
        ' The load result is not used here; on failure the user has already seen a message box.
        Call ladeCANdb(True, "", False)
        If blnHex Then mnuHEX.PerformClick()
    End Sub

    Private Sub MnuCANdbUpdaten_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuCANdbUpdaten.Click
    Dim blnHex As Boolean = mnuHEX.Checked
    Dim CANDb As DataRow
    Dim Bus As DataRow
    Dim Nachricht As DataRow
    Dim Signal As DataRow
    Dim DB As DataRow
    Dim BU As DataRow
    Dim Nr As DataRow
    Dim Sg As DataRow

    ' Refresh works as mark and sweep. First every row at every level is marked as not present.
    ' Reloading each file marks again whatever still exists, and the loop below deletes the rest.
    ' Signals found again keep their SignalAktiv pick, because AddSignal only updates such rows.
    ' The reload writes decimal values, so all IDs go to decimal first and the hex view is
    ' reapplied once at the end, also when a file fails to load.
    If blnHex Then mnuDEC.PerformClick()
    Try
    ' Marks every row on all four levels as not present before the reload.
    For Each CANDb In myDataSet.Tables("CANdb").Rows
        CANDb("CANdbVorhanden") = False
        For Each Bus In CANDb.GetChildRows("CANdbToUnit")
            Bus("UnitVorhanden") = False
            For Each Nachricht In Bus.GetChildRows("UnitToMessage")
                Nachricht("MessageVorhanden") = False
                For Each Signal In Nachricht.GetChildRows("MessageToSignal")
                    Signal("SignalVorhanden") = False
                Next
            Next
        Next
    Next

    ' The grid is returned to the remembered rows before the files are read again.
    AnsichtRekonstruieren()

    For Each DB In myDataSet.Tables("CANdb").Rows
        ' Each file is reloaded under its stored name without a dialog; a failed file ends the
        ' refresh before the sweep, so rows stay only marked, and the Finally block still restores
        ' the hex view.
        If ladeCANdb(False, CStr(DB("CANdbName"))) = False Then Exit Sub
    Next

    ' Sweep: a row still marked not present is deleted; children are checked only below parents
    ' that were found again.
    For Each DB In myDataSet.Tables("CANdb").Rows
        If CBool(DB("CANdbVorhanden")) = False Then
            DB.Delete()
        Else
            For Each BU In DB.GetChildRows("CANdbToUnit")
                If CBool(BU("UnitVorhanden")) = False Then
                    BU.Delete()
                Else
                    For Each Nr In BU.GetChildRows("UnitToMessage")
                        If CBool(Nr("MessageVorhanden")) = False Then
                            Nr.Delete()
                        Else
                            For Each Sg In Nr.GetChildRows("MessageToSignal")
                                If CBool(Sg("SignalVorhanden")) = False Then
                                    Sg.Delete()
                                End If
                            Next
                        End If
                    Next
                End If
            Next
        End If
    Next

    ' The selection is rebuilt after the deletions so it no longer lists removed signals.
    UpdateSelection()
    Finally
        If blnHex Then mnuHEX.PerformClick()
    End Try
End Sub

    Private Sub MnuProgrammende_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuProgrammende.Click
        programmende()
    End Sub

    Private Sub mnuErstellen_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuErstellen.Click
        Quellcode_erstellen("", False, False)
    End Sub

    Private Sub mnuADwinSystem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuADwinSystem.Click
        main.frmADwin.ShowDialog()
    End Sub

    ''' <summary>
    ''' Closing is always cancelled and passed on to programmende, which ends the process itself.
    ''' </summary>
    Private Sub J_frmMain_Closing(ByVal sender As Object, ByVal e As CancelEventArgs) Handles Me.Closing
        e.Cancel = True
        programmende()
    End Sub

    Private Sub programmende()

        ' The current navigation IDs are shown in labels before the settings are saved to init.set
        ' in the start folder.
        J_lblCANdbID.Text = CANdbId.ToString
        J_lblUnitID.Text = UnitId.ToString
        J_lblMessageID.Text = MessageId.ToString

        dgCANdb.NavigateBack()
        dgCANdb.Update()

        ' End follows at once and stops the process, so nothing after the save runs.
        Setup.SpeichereEinstellungen(strAnfangspfad & "\init.set", False)
        End


    End Sub

    ''' <summary>
    ''' The panels are laid out again on every resize.
    ''' </summary>
    Private Sub J_frmMain_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        PanelsAnordnen()
    End Sub


#End Region

    Private Sub tmrUpdate_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tmrUpdate.Tick
        ' Example: a first click on a checkbox in a new row sets both flags and the next tick
        ' rebuilds; a second click on the same row's checkbox waits until a later click hits
        ' another column or another row.
        If blnUpdateSelectionmerker AndAlso ((myHitTest.Column <> 0 And myHitTest.Column <> 9) Or blnRowChangednmerker) Then
            blnUpdateSelectionmerker = False
            blnRowChangednmerker = False

            UpdateSelection()
        End If
    End Sub


    ''' <summary>
    ''' The CANdb view cannot be hidden while the selection view is hidden, so at least one view is
    ''' always shown; the checkbox mirrors the menu state.
    ''' </summary>
    Private Sub mnuCANdb_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuCANdb.Click
        If mnuCANdb.Checked = True And mnuAuswahl.Checked = False Then Exit Sub
        mnuCANdb.Checked = Not (mnuCANdb.Checked)
        J_chbAnsichtCANdb.Checked = mnuCANdb.Checked
        PanelsAnordnen()
    End Sub


    ''' <summary>
    ''' Same rule for the selection view: it cannot be hidden while the CANdb view is hidden.
    ''' </summary>
    Private Sub mnuAuswahl_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuAuswahl.Click
        If mnuAuswahl.Checked = True And mnuCANdb.Checked = False Then Exit Sub
        mnuAuswahl.Checked = Not (mnuAuswahl.Checked)
        J_chbAnsichtSelection.Checked = mnuAuswahl.Checked
        PanelsAnordnen()

    End Sub
End Class
