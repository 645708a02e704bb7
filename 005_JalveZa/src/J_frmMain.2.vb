' Sets up the main form's in-memory CANdb model and moves it to and from the setup store. On load,
' five DataTables get their columns and grid styles. The CANdb, Unit, Message and Signal tables
' are then chained by three parent-child relations, and both grids are bound to the one DataSet
' before the stored setup is read. The NachLade handler rebuilds the tables from the store through
' AddCANdb, AddUnit, AddMessage and AddSignal, and VorSpeichere writes them back under the same
' numbered keys. AddUnit looks up its row under the CANdb id that AddCANdb last left in
' aktCANdbindex, and AddMessage looks under the unit id that AddUnit left in aktUnitindex, so
' calls must run parent first.
Imports JKomponente
Imports System.Data.OleDb

Partial Public Class J_frmMain
    Inherits J_Form
#Region " Vom Designer generiert "

#End Region

    ''' <summary>
    ''' Order matters here: every column must exist before the primary key and the relations name
    ''' it, and the relations and bindings must exist before the setup values and ids are applied at
    ''' the end.
    ''' </summary>
    Private Sub J_frmMain_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        init()
        ' The title is built from the base text plus strSetupDatei; further down, that suffix is
        ' cut off again before the new setup file name is appended.
        Me.Text = "JalveZa - CANdb configurator for ADwin-Systems         " & Me.Text & strSetupDatei
        Dim PK(1) As DataColumn
        strAnfangspfad = Application.StartupPath
        OpenFileDialog.Title = "Load CANdb"
        OpenFileDialog.Filter = "CANdb file (*.dbc)|*.dbc"
        OpenFileDialog.InitialDirectory = strAnfangspfad

        ' This fixes which index holds each signal type name, so any lookup into
        ' gin_dll.strDBCsignaltypes by index depends on this order.
        gin_dll.strDBCsignaltypes(0) = "DST_Signed"
        gin_dll.strDBCsignaltypes(1) = "DST_Unsigned"
        gin_dll.strDBCsignaltypes(2) = "DST_Float"


        ' All five tables are added to myDataSet below, and the Selection grid is bound to
        ' myDataSet as well, not to mySelection.
        myDataSet = New System.Data.DataSet("myDataSet")
        mySelection = New System.Data.DataSet("mySelection")

        ' Each column is added together with the table's grid style (ts1 to ts5). The fourth
        ' argument is True only for the Id column of each table.
        AddColumn(tCANdb, ts1, "CANdbId", True, Konstanten.Spaltentyp._Integer, False, 50, "CANdbId")
        AddColumn(tCANdb, ts1, "CANdbAktiv", False, Konstanten.Spaltentyp._Boolean, True, 50, "CANdbAktiv")
        AddColumn(tCANdb, ts1, "Dummy", False, Konstanten.Spaltentyp._String, True, 0, "")
        AddColumn(tCANdb, ts1, "CANdbName", False, Konstanten.Spaltentyp._String, True, 500, "CANdb name")
        AddColumn(tCANdb, ts1, "CANdbVorhanden", False, Konstanten.Spaltentyp._Boolean, False, 50, "CANdbVorhanden")
        ' The unique constraint means a name lookup in AddCANdb can match at most one row; adding
        ' a second row with the same name raises a ConstraintException.
        tCANdb.Columns("CANdbName").Unique = True
        PK(1) = tCANdb.Columns("CANdbName")
        tCANdb.PrimaryKey = PK

        AddColumn(tUnit, ts2, "UnitId", True, Konstanten.Spaltentyp._Integer, False, 50, "UnitId")
        AddColumn(tUnit, ts2, "UnitCANdb", False, Konstanten.Spaltentyp._Integer, False, 50, "UnitCANdb")
        AddColumn(tUnit, ts2, "UnitAktiv", False, Konstanten.Spaltentyp._Boolean, True, 50, "UnitAktiv")
        AddColumn(tUnit, ts2, "Dummy", False, Konstanten.Spaltentyp._String, True, 0, "")
        AddColumn(tUnit, ts2, "Unitname", False, Konstanten.Spaltentyp._String, True, 200, "Unit name")
        AddColumn(tUnit, ts2, "UnitVorhanden", False, Konstanten.Spaltentyp._Boolean, False, 50, "UnitVorhanden")

        AddColumn(tMessage, ts3, "MessageAktiv", False, Konstanten.Spaltentyp._Boolean, True, 50, "MessageAktiv")
        AddColumn(tMessage, ts3, "MessageVorhanden", False, Konstanten.Spaltentyp._Boolean, False, 50, "MessageVorhanden")
        AddColumn(tMessage, ts3, "Extendet", False, Konstanten.Spaltentyp._Boolean, False, 100, "Extendet")
        AddColumn(tMessage, ts3, "Konsistent", False, Konstanten.Spaltentyp._Boolean, True, 60, "Consistent")
        AddColumn(tMessage, ts3, "MessageId", True, Konstanten.Spaltentyp._Integer, False, 50, "MessageId")
        AddColumn(tMessage, ts3, "MessageUnit", False, Konstanten.Spaltentyp._Integer, False, 50, "MessageUnit")
        AddColumn(tMessage, ts3, "MessageName", False, Konstanten.Spaltentyp._String, True, 200, "Message name")
        AddColumn(tMessage, ts3, "DLC", False, Konstanten.Spaltentyp._Integer, True, 50, "DLC")
        AddColumn(tMessage, ts3, "ID", False, Konstanten.Spaltentyp._String, True, 50, "ID")
        AddColumn(tMessage, ts3, "ID_Length", False, Konstanten.Spaltentyp._String, True, 100, "ID length")

        AddColumn(tSignal, ts4, "SignalAktiv", False, Konstanten.Spaltentyp._Boolean, True, 50, "SignalAktiv")
        AddColumn(tSignal, ts4, "SignalVorhanden", False, Konstanten.Spaltentyp._Boolean, False, 50, "SignalVorhanden")
        AddColumn(tSignal, ts4, "internFormat", False, Konstanten.Spaltentyp._Boolean, False, 50, "internFormat")
        AddColumn(tSignal, ts4, "Float", False, Konstanten.Spaltentyp._Boolean, True, 51, "Float")
        AddColumn(tSignal, ts4, "ModeAnhaengig", False, Konstanten.Spaltentyp._Boolean, False, 50, "ModeAnhaengig")
        AddColumn(tSignal, ts4, "SignalId", True, Konstanten.Spaltentyp._Integer, False, 50, "SignalId")
        AddColumn(tSignal, ts4, "SignalMessage", False, Konstanten.Spaltentyp._Integer, False, 50, "SignalMessage")
        AddColumn(tSignal, ts4, "SignalName", False, Konstanten.Spaltentyp._String, True, 200, "Signal name")
        AddColumn(tSignal, ts4, "StartBit", False, Konstanten.Spaltentyp._Integer, True, 50, "StartBit")
        AddColumn(tSignal, ts4, "Length", False, Konstanten.Spaltentyp._Integer, True, 50, "Length")
        AddColumn(tSignal, ts4, "Format", False, Konstanten.Spaltentyp._String, True, 100, "Format")
        AddColumn(tSignal, ts4, "Typ", False, Konstanten.Spaltentyp._String, True, 100, "Typ")
        AddColumn(tSignal, ts4, "internTyp", False, Konstanten.Spaltentyp._Integer, False, 50, "internTyp")
        AddColumn(tSignal, ts4, "Multiplier", False, Konstanten.Spaltentyp._Single, True, 50, "Multiplier")
        AddColumn(tSignal, ts4, "Offset", False, Konstanten.Spaltentyp._Single, True, 50, "Offset")
        AddColumn(tSignal, ts4, "Physical unit", False, Konstanten.Spaltentyp._String, True, 100, "Physical unit")
        AddColumn(tSignal, ts4, "Mode", False, Konstanten.Spaltentyp._Integer, False, 50, "Mode")
        ' Message, Unit and CANdb hold text beside the numeric SignalMessage link; VorSpeichere
        ' does not write these three columns.
        AddColumn(tSignal, ts4, "Message", False, Konstanten.Spaltentyp._String, True, 0, "Message")
        AddColumn(tSignal, ts4, "Unit", False, Konstanten.Spaltentyp._String, True, 0, "Unit")
        AddColumn(tSignal, ts4, "CANdb", False, Konstanten.Spaltentyp._String, True, 0, "CANdb")

        ' tSelection repeats most signal columns and adds Wert, but no relation links it to the
        ' other tables, so its rows are filled separately from the CANdb tree.
        AddColumn(tSelection, ts5, "SignalAktiv", False, Konstanten.Spaltentyp._Boolean, False, 50, "SignalAktiv")
        AddColumn(tSelection, ts5, "SignalVorhanden", False, Konstanten.Spaltentyp._Boolean, False, 50, "SignalVorhanden")
        AddColumn(tSelection, ts5, "internFormat", False, Konstanten.Spaltentyp._Boolean, False, 50, "internFormat")
        AddColumn(tSelection, ts5, "Float", False, Konstanten.Spaltentyp._Boolean, True, 50, "Float")
        AddColumn(tSelection, ts5, "ModeAnhaengig", False, Konstanten.Spaltentyp._Boolean, False, 50, "ModeAnhaengig")
        AddColumn(tSelection, ts5, "SignalId", True, Konstanten.Spaltentyp._Integer, False, 50, "SignalId")
        AddColumn(tSelection, ts5, "SignalMessage", False, Konstanten.Spaltentyp._Integer, False, 50, "SignalMessage")
        AddColumn(tSelection, ts5, "SignalName", False, Konstanten.Spaltentyp._String, True, 200, "SignalName")
        AddColumn(tSelection, ts5, "Wert", False, Konstanten.Spaltentyp._String, True, 0, "Wert")
        AddColumn(tSelection, ts5, "Physical unit", False, Konstanten.Spaltentyp._String, True, 100, "Physical unit")
        AddColumn(tSelection, ts5, "StartBit", False, Konstanten.Spaltentyp._Integer, True, 50, "Start bit")
        AddColumn(tSelection, ts5, "Length", False, Konstanten.Spaltentyp._Integer, True, 50, "Length")
        AddColumn(tSelection, ts5, "Format", False, Konstanten.Spaltentyp._String, True, 100, "Format")
        AddColumn(tSelection, ts5, "Typ", False, Konstanten.Spaltentyp._String, True, 100, "Typ")
        AddColumn(tSelection, ts5, "internTyp", False, Konstanten.Spaltentyp._Integer, False, 50, "internTyp")
        AddColumn(tSelection, ts5, "Multiplier", False, Konstanten.Spaltentyp._Single, True, 50, "Multiplier")
        AddColumn(tSelection, ts5, "Offset", False, Konstanten.Spaltentyp._Single, True, 50, "Offset")
        AddColumn(tSelection, ts5, "Mode", False, Konstanten.Spaltentyp._Integer, False, 50, "Mode")
        AddColumn(tSelection, ts5, "Message", False, Konstanten.Spaltentyp._String, True, 200, "Message")
        AddColumn(tSelection, ts5, "Unit", False, Konstanten.Spaltentyp._String, True, 200, "Unit")
        AddColumn(tSelection, ts5, "CANdb", False, Konstanten.Spaltentyp._String, True, 200, "CANdb")


        ' All tables share one DataSet so the relations can join them and both grids can bind to
        ' the same set by table name.
        myDataSet.Tables.Add(tCANdb)
        myDataSet.Tables.Add(tUnit)
        myDataSet.Tables.Add(tMessage)
        myDataSet.Tables.Add(tSignal)
        myDataSet.Tables.Add(tSelection)

        ' A DataRelation created this way also adds a unique constraint on the parent Id column
        ' and a foreign-key constraint on the child column, so a child row whose link id has no
        ' parent row cannot be added.
        Dim Dr As DataRelation
        Dr = New DataRelation("CANdbToUnit", tCANdb.Columns("CANdbId"), tUnit.Columns("UnitCANdb"))
        myDataSet.Relations.Add(Dr)

        Dr = New DataRelation("UnitToMessage", tUnit.Columns("UnitId"), tMessage.Columns("MessageUnit"))
        myDataSet.Relations.Add(Dr)

        Dr = New DataRelation("MessageToSignal", tMessage.Columns("MessageId"), tSignal.Columns("SignalMessage"))
        myDataSet.Relations.Add(Dr)

        ' A DataGrid applies a table style only when its MappingName equals the DataTable name;
        ' with four styles in dgCANdb, each level reached through the relations gets its own
        ' style.
        ts1.MappingName = "CANdb"
        ts2.MappingName = "Unit"
        ts3.MappingName = "Message"
        ts4.MappingName = "Signal"
        dgCANdb.TableStyles.Add(ts1)
        dgCANdb.TableStyles.Add(ts2)
        dgCANdb.TableStyles.Add(ts3)
        dgCANdb.TableStyles.Add(ts4)

        ' Binding to "CANdb" shows the CANdb table at the top level; units, messages and signals
        ' are reached by following the relations from there.
        dgCANdb.SetDataBinding(myDataSet, "CANdb")

        ts5.MappingName = "Selection"
        ts5.ReadOnly = True
        dgSelection.TableStyles.Add(ts5)

        dgSelection.SetDataBinding(myDataSet, "Selection")
        dgSelection.CaptionText = "Selected Signals"


        ' The setup file is init.set in the application folder. The J_lbl…Merker labels below are
        ' read only after LadeEinstellungen has run.
        Setup.Dateiname = strAnfangspfad & "\init.set"
        Setup.LadeEinstellungen("", False)
        ' An empty remembered setup path falls back to the setup file's own path.
        If J_lblSetupPfadMerker.Text = "" Then
            Setup.InitialDirectory = Setup.Dateiname
        Else
            Setup.InitialDirectory = J_lblSetupPfadMerker.Text
        End If
        OpenFileDialog.InitialDirectory = J_lblCANdbPfadMerker.Text
        SaveFileDialog.InitialDirectory = J_lblIncludePfadMerker.Text
        If strSetupDatei <> "" AndAlso InStr(Me.Text, strSetupDatei) > 0 Then Me.Text = Mid(Me.Text, 1, InStr(Me.Text, strSetupDatei) - 1)
        strSetupDatei = "        Setup file: " & Setup.Dateiname
        Me.Text = Me.Text & strSetupDatei
        ' The remembered format is stored as the menu item's ToString text, so only the item whose
        ' text matches gets checked.
        If J_lblFormatmerker.Text = mnuHEX.ToString Then mnuHEX.Checked = True
        If J_lblFormatmerker.Text = mnuDEC.ToString Then mnuDEC.Checked = True

        ' The current ids come from label text and are converted implicitly from String. They are
        ' set before AnsichtRekonstruieren and UpdateSelection run.
        CANdbId = J_lblCANdbID.Text
        UnitId = J_lblUnitID.Text
        MessageId = J_lblMessageID.Text

        AnsichtRekonstruieren()
        UpdateSelection()

    End Sub

    ''' <summary>
    ''' Tables are cleared child first, from Signal up to CANdb, so under the relation constraints
    ''' no remaining row refers to a parent that has already been removed.
    ''' </summary>
    Private Sub J_frmMain_NachLade(ByVal Verwaltung As J_Verwaltung) Handles Me.NachLade

        tSignal.Rows.Clear()
        tMessage.Rows.Clear()
        tUnit.Rows.Clear()
        tCANdb.Rows.Clear()

        Dim Konsistent, Extendet, MessageAktiv, SignalAktiv, blnModeAnhaengig, barFloat, CANdbAktiv, UnitAktiv, internFormat As Boolean, i, CANdbRows, UnitRows, MessageRows, SignalRows, intCANdbId, intUnitCANdb, intUnitId, intMessageUnit, intMessageId, intSignalMessage, SignalId, StartBit, Length, internTyp, Mode, DLC As Integer, Faktor, Offset As Single
        Dim CANdbName, UnitName, MessageName, strId, ID_length, SignalName, Einheit As String

        ' These keys must match the names written in J_frmMain_VorSpeichere exactly. Some differ from
        ' the column names ("Signal_Länge" for Length, "Signal_Faktor" for Multiplier,
        ' "Signal_Einheit" for Physical unit), and "Konsistent", "ID_Length" and "Extendet" have
        ' no "Message_" prefix. Renaming either side stops existing setup files from loading those
        ' values.
        Verwaltung.LeseWertAus("CANdbRows", CANdbRows, False)
        ' The row counts are the loop bounds below; a count of 0 skips that loop entirely.
        Verwaltung.LeseWertAus("UnitRows", UnitRows, False)

        Verwaltung.LeseWertAus("MessageRows", MessageRows, False)
        Verwaltung.LeseWertAus("SignalRows", SignalRows, False)

        ' The string locals get "" before the loops because they are handed to LeseWertAus before
        ' anything else has assigned them.
        CANdbName = ""

        ' Keys are the field name plus the row index, e.g. "CANdb_CANdbName0" and
        ' "CANdb_CANdbName1", matching the gap-free numbering VorSpeichere writes. With blnLinking
        ' False, AddCANdb finds the row by name or creates it with the stored id.
        For i = 0 To CANdbRows - 1
            Verwaltung.LeseWertAus("CANdb_CANdbId" & i.ToString, intCANdbId, False)
            Verwaltung.LeseWertAus("CANdb_CANdbName" & i.ToString, CANdbName, False)
            Verwaltung.LeseWertAus("CANdb_CANdbAktiv" & i.ToString, CANdbAktiv, False)
            AddCANdb(CANdbName, intCANdbId, False, CANdbAktiv)
        Next

        UnitName = ""
        ' Units load after all CANdbs so their UnitCANdb foreign key finds a parent. AddUnit
        ' searches under aktCANdbindex, which now holds the id of the last CANdb added, and a new
        ' row takes the stored intUnitCANdb.
        For i = 0 To UnitRows - 1
            Verwaltung.LeseWertAus("Unit_UnitId" & i.ToString, intUnitId, False)
            Verwaltung.LeseWertAus("Unit_UnitCANdb" & i.ToString, intUnitCANdb, False)
            Verwaltung.LeseWertAus("Unit_UnitName" & i.ToString, UnitName, False)
            Verwaltung.LeseWertAus("Unit_UnitAktiv" & i.ToString, UnitAktiv, False)
            AddUnit(UnitName, UnitAktiv, intUnitCANdb, intUnitId)
        Next

        MessageName = ""
        strId = ""
        ID_length = ""

        ' Messages follow the same pattern: AddMessage searches under aktUnitindex, set by the
        ' last AddUnit call, and a new row takes the stored unit id.
        For i = 0 To MessageRows - 1
            Verwaltung.LeseWertAus("Message_MessageId" & i.ToString, intMessageId, False)
            Verwaltung.LeseWertAus("Message_MessageUnit" & i.ToString, intMessageUnit, False)
            Verwaltung.LeseWertAus("Message_MessageAktiv" & i.ToString, MessageAktiv, False)
            Verwaltung.LeseWertAus("Message_Messagename" & i.ToString, MessageName, False)
            Verwaltung.LeseWertAus("Message_DLC" & i.ToString, DLC, False)
            Verwaltung.LeseWertAus("Message_Id" & i.ToString, strId, False)
            Verwaltung.LeseWertAus("Konsistent" & i.ToString, Konsistent, False)
            Verwaltung.LeseWertAus("ID_Length" & i.ToString, ID_length, False)
            Verwaltung.LeseWertAus("Extendet" & i.ToString, Extendet, False)
            AddMessage(MessageName, DLC, strId, ID_length, Extendet, MessageAktiv, intMessageUnit, intMessageId, Konsistent)
        Next

        SignalName = ""
        Einheit = ""

        ' Signals load last, so every stored SignalMessage id already has its message row;
        ' AddSignal gets the stored link and id.
        For i = 0 To SignalRows - 1
            Verwaltung.LeseWertAus("Signal_SignalId" & i.ToString, SignalId, False)
            Verwaltung.LeseWertAus("Signal_SignalMessage" & i.ToString, intSignalMessage, False)
            Verwaltung.LeseWertAus("Signal_SignalAktiv" & i.ToString, SignalAktiv, False)
            Verwaltung.LeseWertAus("Signal_Signalname" & i.ToString, SignalName, False)
            Verwaltung.LeseWertAus("Signal_StartBit" & i.ToString, StartBit, False)
            Verwaltung.LeseWertAus("Signal_Länge" & i.ToString, Length, False)
            Verwaltung.LeseWertAus("Signal_internFormat" & i.ToString, internFormat, False)
            Verwaltung.LeseWertAus("Signal_internTyp" & i.ToString, internTyp, False)
            Verwaltung.LeseWertAus("Signal_Faktor" & i.ToString, Faktor, False)
            Verwaltung.LeseWertAus("Signal_Offset" & i.ToString, Offset, False)
            Verwaltung.LeseWertAus("Signal_Einheit" & i.ToString, Einheit, False)
            Verwaltung.LeseWertAus("Signal_ModeAnhaengig" & i.ToString, blnModeAnhaengig, False)
            Verwaltung.LeseWertAus("Signal_Mode" & i.ToString, Mode, False)
            Verwaltung.LeseWertAus("Signal_Float" & i.ToString, barFloat, False)
            AddSignal(SignalName, StartBit, Length, internFormat, internTyp, Faktor, Offset, Einheit, blnModeAnhaengig, Mode, SignalAktiv, intSignalMessage, SignalId, barFloat)
        Next

        ' The view checkboxes restored from the setup are copied to the menu check marks before
        ' PanelsAnordnen runs.
        If J_chbAnsichtCANdb.Checked = True Then
            mnuCANdb.Checked = True
        End If
        If J_chbAnsichtSelection.Checked = True Then
            mnuAuswahl.Checked = True
        End If

        PanelsAnordnen()

        ' After loading, the current ids are set to -1, replacing the label values taken in the
        ' Load handler, before UpdateSelection runs.
        MessageId = -1
        UnitId = -1
        CANdbId = -1

        UpdateSelection()

    End Sub


    ''' <summary>
    ''' Each loop advances i only for rows it writes, so keys stay numbered 0 to n-1 with no gaps,
    ''' and the count is written last. Example: CANdb rows A, one with no name, B give keys 0 and 1
    ''' and CANdbRows = 2.
    ''' </summary>
    Private Sub J_frmMain_VorSpeichere(ByVal Verwaltung As J_Verwaltung) Handles Me.VorSpeichere
        Dim i As Integer

        i = 0
        Dim eCANdb As DataRow
        For Each eCANdb In tCANdb.Rows
            ' TypeOf … Is String is False for DBNull, so rows with no name are skipped. Column
            ' lookup by name falls back to ignoring case, so "CANdbname" finds CANdbName.
            If TypeOf eCANdb.Item("CANdbname") Is String Then
                Verwaltung.FuegeWertAn("CANdb_CANdbId" & i.ToString, CStr(eCANdb.Item("CANdbId")), False)
                Verwaltung.FuegeWertAn("CANdb_CANdbName" & i.ToString, CStr(eCANdb.Item("CANdbname")), False)
                Verwaltung.FuegeWertAn("CANdb_CANdbAktiv" & i.ToString, CBool(eCANdb.Item("CANdbAktiv")), False)
                i = i + 1
            End If
        Next
        Verwaltung.FuegeWertAn("CANdbRows", i, False)

        i = 0
        Dim eUnit As DataRow
        For Each eUnit In tUnit.Rows
            If TypeOf eUnit.Item("Unitname") Is String Then
                Verwaltung.FuegeWertAn("Unit_UnitId" & i.ToString, CStr(eUnit.Item("UnitId")), False)
                Verwaltung.FuegeWertAn("Unit_UnitCANdb" & i.ToString, CInt(eUnit.Item("UnitCANdb")), False)
                Verwaltung.FuegeWertAn("Unit_UnitAktiv" & i.ToString, CBool(eUnit.Item("UnitAktiv")), False)
                Verwaltung.FuegeWertAn("Unit_UnitName" & i.ToString, CStr(eUnit.Item("Unitname")), False)
                i = i + 1
            End If
        Next
        Verwaltung.FuegeWertAn("UnitRows", i, False)


        i = 0
        Dim eMessage As DataRow
        For Each eMessage In tMessage.Rows
            ' Messages are filtered on their Id text, not on their name as the other tables are.
            If TypeOf eMessage.Item("Id") Is String Then
                Verwaltung.FuegeWertAn("Message_MessageId" & i.ToString, CStr(eMessage.Item("MessageId")), False)
                Verwaltung.FuegeWertAn("Message_MessageUnit" & i.ToString, CInt(eMessage.Item("MessageUnit")), False)
                Verwaltung.FuegeWertAn("Message_MessageAktiv" & i.ToString, CBool(eMessage.Item("MessageAktiv")), False)
                Verwaltung.FuegeWertAn("Message_Messagename" & i.ToString, CStr(eMessage.Item("Messagename")), False)
                Verwaltung.FuegeWertAn("Message_DLC" & i.ToString, CInt(eMessage.Item("DLC")), False)
                Verwaltung.FuegeWertAn("Message_Id" & i.ToString, CStr(eMessage.Item("Id")), False)
                Verwaltung.FuegeWertAn("Konsistent" & i.ToString, CBool(eMessage.Item("Konsistent")), False)
                Verwaltung.FuegeWertAn("ID_Length" & i.ToString, CStr(eMessage.Item("ID_Length")), False)
                Verwaltung.FuegeWertAn("Extendet" & i.ToString, CBool(eMessage.Item("Extendet")), False)
                i = i + 1
            End If
        Next
        Verwaltung.FuegeWertAn("MessageRows", i, False)

        i = 0
        Dim eSignal As DataRow
        For Each eSignal In tSignal.Rows
            If TypeOf eSignal.Item("Signalname") Is String Then
                ' Length, Multiplier and Physical unit are written under the keys Signal_Länge,
                ' Signal_Faktor and Signal_Einheit, which NachLade reads back.
                Verwaltung.FuegeWertAn("Signal_SignalId" & i.ToString, CInt(eSignal.Item("SignalId")), False)
                Verwaltung.FuegeWertAn("Signal_SignalMessage" & i.ToString, CInt(eSignal.Item("SignalMessage")), False)
                Verwaltung.FuegeWertAn("Signal_SignalAktiv" & i.ToString, CBool(eSignal.Item("SignalAktiv")), False)
                Verwaltung.FuegeWertAn("Signal_Signalname" & i.ToString, CStr(eSignal.Item("Signalname")), False)
                Verwaltung.FuegeWertAn("Signal_StartBit" & i.ToString, CInt(eSignal.Item("StartBit")), False)
                Verwaltung.FuegeWertAn("Signal_Länge" & i.ToString, CInt(eSignal.Item("Length")), False)
                Verwaltung.FuegeWertAn("Signal_internFormat" & i.ToString, CBool(eSignal.Item("internFormat")), False)
                Verwaltung.FuegeWertAn("Signal_internTyp" & i.ToString, CInt(eSignal.Item("internTyp")), False)
                Verwaltung.FuegeWertAn("Signal_Faktor" & i.ToString, CSng(eSignal.Item("Multiplier")), False)
                Verwaltung.FuegeWertAn("Signal_Offset" & i.ToString, CSng(eSignal.Item("Offset")), False)
                Verwaltung.FuegeWertAn("Signal_Einheit" & i.ToString, CStr(eSignal.Item("Physical unit")), False)
                Verwaltung.FuegeWertAn("Signal_ModeAnhaengig" & i.ToString, CBool(eSignal.Item("ModeAnhaengig")), False)
                Verwaltung.FuegeWertAn("Signal_Mode" & i.ToString, CInt(eSignal.Item("Mode")), False)
                Verwaltung.FuegeWertAn("Signal_Float" & i.ToString, CBool(eSignal.Item("Float")), False)
                i = i + 1
            End If
        Next
        Verwaltung.FuegeWertAn("SignalRows", i, False)

    End Sub

    ''' <summary>
    ''' Finds a CANdb row by name or creates one, then records its id in aktCANdbindex for AddUnit.
    ''' Doubling quotes keeps the filter valid: "A'B" becomes CANdbName = 'A''B'.
    ''' </summary>
    Private Sub AddCANdb(ByVal strCANdbName As String, Optional ByVal intCANdbId As Integer = -1, Optional ByVal blnLinking As Boolean = False, Optional ByVal blnCANdb_CANdbAktiv As Boolean = False)
        Dim eCANdb As DataRow

        Dim arrCANdb() As DataRow = tCANdb.Select("CANdbName = '" & Replace(strCANdbName, "'", "''") & "'")
        ' In linking mode, the first row of the whole table is overwritten in place. The check
        ' that follows then sees all rows, so the existing-row branch is taken only when the table
        ' holds exactly one row.
        If blnLinking Then
            arrCANdb = tCANdb.Select
            arrCANdb(0)("CANdbName") = strCANdbName
            arrCANdb(0)("CANdbAktiv") = blnCANdb_CANdbAktiv
            arrCANdb(0)("Dummy") = ""
        End If
        ' One match reuses the row and marks it present; otherwise a new row is created.
        If arrCANdb.Length = 1 Then
            aktCANdbindex = arrCANdb(0)("CANdbId")
            arrCANdb(0)("CANdbVorhanden") = True
        Else
            eCANdb = tCANdb.NewRow
            ' With -1, CANdbId is not set here and keeps whatever value the column gives a new
            ' row; that value is read back into aktCANdbindex after the row is added.
            If intCANdbId <> -1 Then eCANdb("CANdbId") = intCANdbId
            eCANdb("CANdbName") = strCANdbName
            eCANdb("Dummy") = ""
            eCANdb("CANdbAktiv") = blnCANdb_CANdbAktiv
            eCANdb("CANdbVorhanden") = True
            tCANdb.Rows.Add(eCANdb)
            aktCANdbindex = eCANdb("CANdbId")
        End If
    End Sub

    ''' <summary>
    ''' Find-or-create for a unit, scoped to the current CANdb; the resulting id goes into
    ''' aktUnitindex for AddMessage.
    ''' </summary>
    Private Sub AddUnit(ByVal strUnitName As String, Optional ByVal blnUnitAktiv As Boolean = False, Optional ByVal intUnitCANdb As Integer = -1, Optional ByVal intUnitId As Integer = -1)
        Dim eUnit As DataRow
        ' The filter uses both the parent and the name, so units with the same name under
        ' different CANdbs stay separate rows, e.g. "UnitCANdb = 3 AND Unitname = 'ECU'".
        Dim arrUnit() As DataRow = tUnit.Select("UnitCANdb = " & aktCANdbindex.ToString & " AND Unitname = '" & Replace(strUnitName, "'", "''") & "'")
        If arrUnit.Length = 1 Then
            aktUnitindex = arrUnit(0)("UnitId")
            ' A matched unit keeps its UnitAktiv value; only the presence flag and Dummy are set.
            arrUnit(0)("UnitVorhanden") = True
            arrUnit(0)("Dummy") = ""
        Else
            eUnit = tUnit.NewRow
            If intUnitId <> -1 Then eUnit("UnitId") = intUnitId
            ' A parent id passed in (when loading) wins; otherwise the unit goes under the current
            ' CANdb.
            If intUnitCANdb <> -1 Then
                eUnit("UnitCANdb") = intUnitCANdb
            Else
                eUnit("UnitCANdb") = aktCANdbindex
            End If
            eUnit("Unitname") = strUnitName
            eUnit("Dummy") = ""
            eUnit("UnitAktiv") = blnUnitAktiv
            eUnit("UnitVorhanden") = True
            tUnit.Rows.Add(eUnit)
            aktUnitindex = eUnit("UnitId")
        End If
    End Sub

    ''' <summary>
    ''' Find-or-create for a message under the current unit. The resulting id goes into
    ''' aktMessageindex; intId is a String and is stored as text in the ID column.
    ''' </summary>
    Private Sub AddMessage(ByVal strMessageName As String, ByVal intDLC As Integer, ByVal intId As String, ByVal ID_Length As String, ByVal extendet As Boolean, Optional ByVal blnMessageAktiv As Boolean = False, Optional ByVal intMessageUnit As Integer = -1, Optional ByVal intMessageId As Integer = -1, Optional ByVal blnKonsistent As Boolean = False)
        Dim eMessage As DataRow

        Dim arrMessage() As DataRow = tMessage.Select("MessageUnit = " & aktUnitindex.ToString & " AND MessageName = '" & Replace(strMessageName, "'", "''") & "'")


        ' A matched message takes the new DLC, Id and ID_Length and is marked present, while
        ' MessageAktiv, Konsistent and Extendet keep their existing values.
        If arrMessage.Length = 1 Then
            aktMessageindex = arrMessage(0)("MessageId")
            arrMessage(0)("DLC") = intDLC
            arrMessage(0)("Id") = intId
            arrMessage(0)("MessageVorhanden") = True
            arrMessage(0)("ID_Length") = ID_Length
        Else
            ' With more than one match, the error box is shown and a new row is still added below.
            If arrMessage.Length > 1 Then
                MsgBox("The CANdb is corrupt.", , "Error")
            End If
            eMessage = tMessage.NewRow
            If intMessageId <> -1 Then eMessage("MessageId") = intMessageId
            ' A stored unit id (when loading) wins; otherwise the message goes under aktUnitindex.
            If intMessageUnit <> -1 Then
                eMessage("MessageUnit") = intMessageUnit
            Else
                eMessage("MessageUnit") = aktUnitindex
            End If
            eMessage("Messagename") = strMessageName
            eMessage("MessageAktiv") = blnMessageAktiv
            eMessage("DLC") = intDLC
            eMessage("Id") = intId
            eMessage("Konsistent") = blnKonsistent
            eMessage("MessageVorhanden") = True
            eMessage("ID_Length") = ID_Length
            eMessage("Extendet") = extendet
            tMessage.Rows.Add(eMessage)
            aktMessageindex = eMessage("MessageId")
        End If
    End Sub

End Class
