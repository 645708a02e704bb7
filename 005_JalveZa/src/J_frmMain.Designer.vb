<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class J_frmMain
    Inherits JKomponente.J_Form

    Public Sub New()
        InitializeComponent()
    End Sub

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    Friend WithEvents OpenFileDialog As System.Windows.Forms.OpenFileDialog
    Friend WithEvents lblSignal As System.Windows.Forms.Label
    Friend WithEvents SaveFileDialog As System.Windows.Forms.SaveFileDialog
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents dgCANdb As JalveZa.datagrid_custom
    Friend WithEvents dgSelection As JalveZa.datagrid_custom
    Friend WithEvents Splitter1 As System.Windows.Forms.Splitter
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents MainMenu1 As System.Windows.Forms.MainMenu
    Friend WithEvents mnuSetupLaden As System.Windows.Forms.MenuItem
    Friend WithEvents mnuErstellen As System.Windows.Forms.MenuItem
    Friend WithEvents mnuDatei As System.Windows.Forms.MenuItem
    Friend WithEvents mnuCANdbLaden As System.Windows.Forms.MenuItem
    Friend WithEvents mnuCANdbUpdaten As System.Windows.Forms.MenuItem
    Friend WithEvents mnuProgrammende As System.Windows.Forms.MenuItem
    Friend WithEvents mnuADwinSystem As System.Windows.Forms.MenuItem
    Friend WithEvents tmrUpdate As System.Windows.Forms.Timer
    Friend WithEvents mnuAnsicht As System.Windows.Forms.MenuItem
    Friend WithEvents mnuCANdb As System.Windows.Forms.MenuItem
    Friend WithEvents mnuAuswahl As System.Windows.Forms.MenuItem
    Friend WithEvents mnuOnline As System.Windows.Forms.MenuItem
    Friend WithEvents tmrOnline As System.Windows.Forms.Timer
    Friend WithEvents mnuGruppe As System.Windows.Forms.MenuItem
    Friend WithEvents mnuAlleAktivieren As System.Windows.Forms.MenuItem
    Friend WithEvents mnuAlleDeaktivieren As System.Windows.Forms.MenuItem
    Friend WithEvents munAlleFloat As System.Windows.Forms.MenuItem
    Friend WithEvents munAlleInteger As System.Windows.Forms.MenuItem
    Friend WithEvents J_lblSetupPfadMerker As JKomponente.J_Label
    Friend WithEvents J_lblCANdbPfadMerker As JKomponente.J_Label
    Friend WithEvents J_lblIncludePfadMerker As JKomponente.J_Label
    Friend WithEvents J_InfoBox As JKomponente.J_InfoBox
    Friend WithEvents MenuItem1 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuHEX As System.Windows.Forms.MenuItem
    Friend WithEvents mnuDEC As System.Windows.Forms.MenuItem
    Friend WithEvents J_lblFormatmerker As JKomponente.J_Label
    Friend WithEvents mnuEinstellungen As System.Windows.Forms.MenuItem
    Friend WithEvents mnuOnlinemodus As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem3 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem4 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuSetupSpeichernAls As System.Windows.Forms.MenuItem
    Friend WithEvents mnuSetupSpeichern As System.Windows.Forms.MenuItem
    Friend WithEvents J_lblUnitID As JKomponente.J_Label
    Friend WithEvents J_lblMessageID As JKomponente.J_Label
    Friend WithEvents J_lblCANdbID As JKomponente.J_Label
    Friend WithEvents MenuItem5 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem6 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem7 As System.Windows.Forms.MenuItem
    Friend WithEvents J_chbAnsichtSelection As JKomponente.J_CheckBox
    Friend WithEvents J_chbAnsichtCANdb As JKomponente.J_CheckBox
    Friend WithEvents MenuItem2 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem8 As System.Windows.Forms.MenuItem
    Friend WithEvents FolderBrowserDialog As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents J_lblSimulinkPfadMerker As JKomponente.J_Label
    Friend WithEvents MenuItem9 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem10 As System.Windows.Forms.MenuItem

    Public myZielFile As Zielfelder.Zielfile = New Zielfelder.Zielfile()
    Public myDataSet As System.Data.DataSet
    Public mySelection As System.Data.DataSet
    Public strEinzug As String = ""
    Public strInitEinzug As String = ""
    Public strAnfangspfad As String
    Public tCANdb As System.Data.DataTable = New System.Data.DataTable("CANdb")
    Public tUnit As System.Data.DataTable = New System.Data.DataTable("Unit")
    Public tMessage As System.Data.DataTable = New System.Data.DataTable("Message")
    Public tSignal As System.Data.DataTable = New System.Data.DataTable("Signal")
    Public tSelection As System.Data.DataTable = New System.Data.DataTable("Selection")
    Public ts1 As System.Windows.Forms.DataGridTableStyle = New System.Windows.Forms.DataGridTableStyle()
    Public ts2 As System.Windows.Forms.DataGridTableStyle = New System.Windows.Forms.DataGridTableStyle()
    Public ts3 As System.Windows.Forms.DataGridTableStyle = New System.Windows.Forms.DataGridTableStyle()
    Public ts4 As System.Windows.Forms.DataGridTableStyle = New System.Windows.Forms.DataGridTableStyle()
    Public ts5 As System.Windows.Forms.DataGridTableStyle = New System.Windows.Forms.DataGridTableStyle()
    Public aktCANdbindex As Integer
    Public aktUnitindex As Integer
    Public aktMessageindex As Integer
    Public myHitTest As System.Windows.Forms.DataGrid.HitTestInfo
    Public CANdbId As Integer = -1
    Public UnitId As Integer = -1
    Public MessageId As Integer = -1
    Public blnHandNavigation As Boolean
    Public blnUpdateSelectionmerker As Boolean
    Public blnRowChangednmerker As Boolean = False
    Public intOldRow As Integer = 0
    Public intSignalreihe As Integer
    Public intMessagereihe As Integer
    Public intUnitreihe As Integer
    Public strMessagename As String
    Public strSignalname As String
    Public strPhysicalUnit As String
    Public strRueckgabe As String
    Private strOnline As String = "      bus monitor started"
    Private strSetupDatei As String = "        Setupdatei: init.set"
End Class
