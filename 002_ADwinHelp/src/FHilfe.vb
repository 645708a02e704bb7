' Hosts the help viewer window, which loads a help index file on demand and navigates its embedded
' browser to pages found by ID, name or page path, with fallbacks when a lookup fails. Outside
' callers use the public request methods, which first move onto the UI thread with Invoke and
' store the requested compiler and system in shared fields. They then call Init so the index is
' loaded before Suche_Einsprung resolves a link. Navigation events come back through WB_Navigating
' and Syncronize, which hand pages to the command and contents panes and select the matching tab
' page. On load the form either opens stand-alone with /R or starts an IPC server from its first
' argument, and a watchdog timer exits the application once that server stops answering.
Imports System.Windows.Forms
Imports System.IO
Imports System.Collections.Generic
Partial Public Class FHilfe

    ''' <summary>
    ''' Loaded help index: created on the first Init and replaced by InfoDatei_Erzeugen. It stays
    ''' Nothing until then, so lookups need Init to have run first.
    ''' </summary>
    Private HilfeInfo As classHilfeInfo = Nothing
    Private History As New List(Of String)
    ''' <summary>
    ''' Records a request for the history dialog and shows it in the browser's status label. The
    ''' list keeps the 20 newest entries, so adding a 21st removes index 0, the oldest.
    ''' </summary>
    Private Sub Add_History(ByVal s As String)
        UcBrowser1.TSLAufruf.Text = s
        History.Add(s)
        If History.Count > 20 Then History.RemoveAt(0)
    End Sub

    ''' <summary>
    ''' Raised with this form as owner when the browser asks to open text in a new editor.
    ''' </summary>
    Public Event OpenInNewEditor(ByVal Owner As Control, ByVal Text As String, ByVal Parameter As String)


    ''' <summary>
    ''' Turns the browser's help-history feature on or off from the HelpDebug registry value, with
    ''' False passed as the default.
    ''' </summary>
    Private Sub HelpHistoryAusRegistryLesen()
        Dim R As New ClassReg
        R.OpenForRead("Software\Contoso Instruments\ADwin\ETC")
        UcBrowser1.HelpHistoryOnOFF(R.getValue("HelpDebug", False))
        R.close()
    End Sub

    ''' <summary>
    ''' The registry setting is read only after InitializeComponent, because it is applied to
    ''' UcBrowser1, which that call creates.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        ' InitializeComponent wird für den Windows Form-Designer benötigt.
        InitializeComponent()
        ' Fügen Sie Initalisierungen nach dem InitializeComponent()-Aufruf hinzu.
        HelpHistoryAusRegistryLesen()
    End Sub

    ''' <summary>
    ''' Set by Hilfe_Beenden so that FHilfe_FormClosing lets a programmatic close through instead of
    ''' hiding the window.
    ''' </summary>
    Private IPC_Beenden As Boolean = False

    ''' <summary>
    ''' Makes sure the named help file is the one loaded and that its panes are initialised. Returns
    ''' True when the file was already loaded or loads now, and False after a failed load, which
    ''' also shows an error message. Every request method calls this before any lookup.
    ''' </summary>
    Public Function Init(ByVal Hilfedatei As String) As Boolean
        If HilfeInfo Is Nothing Then
            TC.setDoubleBufferTrue()
            HilfeInfo = New classHilfeInfo
        End If
        ' The help file is reloaded only when the name changes. On a failed load the name is
        ' reset to "" so that the next request with the same name tries again.
        If Aktuelle_Hilfedatei <> Hilfedatei Then
            ' Removing the handler before adding it keeps exactly one Navigating subscription,
            ' however often the file changes.
            RemoveHandler UcBrowser1.Navigating, AddressOf WB_Navigating
            AddHandler UcBrowser1.Navigating, AddressOf WB_Navigating
            Aktuelle_Hilfedatei = Hilfedatei
            UcSuche1.Suchergebnisse_Loeschen()
            If IPC_ADwinCompiler = IPC_ADwinHelp.IPC_ADwinHelp.eADwinCompiler.TiCobasic Then
                Me.Text = "TiCoBasic help [" & Hilfedatei & "]"
            Else : Me.Text = "ADbasic help [" & Hilfedatei & "]"
            End If
            ' The file name is resolved next to the executable, not in the current directory; the
            ' error text shows the current directory alongside the name.
            Dim ADbasic_datei As String = Path.Combine(Path.GetDirectoryName(Application.ExecutablePath), Aktuelle_Hilfedatei)
            If HilfeInfo.Infodatei_Laden(ADbasic_datei) Then
                UcIndex1.Init(HilfeInfo.Infos)
                UcInhalt1.Init(HilfeInfo.Infos)
                UcSuche1.Init(HilfeInfo.Infos)
                UcBefehle1.Init()
            Else
                Fehlermeldung("Error loading Help-File" & vbCrLf & Hilfedatei & vbCrLf & vbCrLf & Directory.GetCurrentDirectory)
                Aktuelle_Hilfedatei = ""
                Return False
            End If
        End If
        Return True
    End Function

    Public Sub InDenVordergrund()
        ' Any state other than Normal, minimized or maximized, is reset. Switching TopMost on and
        ' off raises the window above the others without leaving it always on top.
        If Not Me.WindowState = FormWindowState.Normal Then Me.WindowState = FormWindowState.Normal
        Me.TopMost = True
        Me.TopMost = False
        Me.Activate()
    End Sub


    Delegate Sub InfoDatei_ErzeugenDelegate(ByVal CHMDatei As String)
    Public Sub InfoDatei_Erzeugen(ByVal CHMDatei As String)
        ' Invoke is synchronous, so a caller on another thread waits until the UI thread has run
        ' this same method with the same argument.
        If InvokeRequired Then
            Invoke(New InfoDatei_ErzeugenDelegate(AddressOf InfoDatei_Erzeugen), CHMDatei)
            Exit Sub
        End If
        ' A fresh loader is built, replacing the previously loaded index.
        HilfeInfo = New classHilfeInfo
        HilfeInfo.InfoDatei_erzeugen(CHMDatei)
    End Sub

    Private Delegate Sub Hilfe_Aufrufen_IDDelegate(ByVal ADwinCompiler As IPC_ADwinHelp.IPC_ADwinHelp.eADwinCompiler, ByVal ADwinSystem As IPC_ADwinHelp.IPC_ADwinHelp.eADwinSystem, ByVal Datei As String, ByVal ID As Integer, ByVal ID_Nicht_Gefunden As Integer)
    Public Sub Hilfe_Aufrufen_ID(ByVal ADwinCompiler As IPC_ADwinHelp.IPC_ADwinHelp.eADwinCompiler, ByVal ADwinSystem As IPC_ADwinHelp.IPC_ADwinHelp.eADwinSystem, ByVal Datei As String, ByVal ID As Integer, ByVal ID_Nicht_Gefunden As Integer)
        If InvokeRequired Then
            Invoke(New Hilfe_Aufrufen_IDDelegate(AddressOf Hilfe_Aufrufen_ID), ADwinCompiler, ADwinSystem, Datei, ID, ID_Nicht_Gefunden)
            Exit Sub
        End If
        IPC_ADwinCompiler = ADwinCompiler
        IPC_ADwinSystem = ADwinSystem
        ' The fallback ID is tried whenever the first lookup fails, with no check that it is
        ' positive.
        If Not Hilfe_Aufrufen(Datei, ID) Then Hilfe_Aufrufen(Datei, ID_Nicht_Gefunden)
    End Sub


    ''' <summary>
    ''' Returns False when the file fails to load, when the ID has no entry (a blank link) or when
    ''' any exception is thrown, so that callers can try a fallback. The attempt goes into the
    ''' history first, so failed attempts appear there too.
    ''' </summary>
    Public Function Hilfe_Aufrufen(ByVal Datei As String, ByVal ID As Integer) As Boolean
        Try
            Add_History("ID: " & ID.ToString)
            ' Only the file name is kept; Init resolves it against the executable's folder.
            Datei = Path.GetFileName(Datei)

            If Init(Datei) Then
                Dim Link As String = HilfeInfo.Suche_Einsprung(ID)
                If Link.Trim = "" Then Return False
                UcBrowser1.Navigate(Webaufruf_zusammenbauen(Link), False)
                ' Brings the contents and command panes in line with the page the browser reports
                ' as last navigated.
                Syncronize(New System.Uri(UcBrowser1.Letzte_URL))
                doShow(Owner)
                If Me.WindowState = FormWindowState.Minimized Then Me.WindowState = FormWindowState.Normal
                InDenVordergrund()
                Return True
            End If
        Catch ex As Exception
        End Try
        Return False
    End Function


    Delegate Sub Hilfe_Aufrufen_NameDelegate(ByVal ADwinCompiler As IPC_ADwinHelp.IPC_ADwinHelp.eADwinCompiler, ByVal ADwinSystem As IPC_ADwinHelp.IPC_ADwinHelp.eADwinSystem, ByVal Datei As String, ByVal Name As String, ByVal Name_nicht_gefunden As String, ByVal ID_nicht_gefunen As Integer)
    Public Sub Hilfe_Aufrufen_Name(ByVal ADwinCompiler As IPC_ADwinHelp.IPC_ADwinHelp.eADwinCompiler, ByVal ADwinSystem As IPC_ADwinHelp.IPC_ADwinHelp.eADwinSystem, ByVal Datei As String, ByVal Name As String, ByVal Name_nicht_gefunden As String, ByVal ID_nicht_gefunen As Integer)
        If InvokeRequired Then
            Invoke(New Hilfe_Aufrufen_NameDelegate(AddressOf Hilfe_Aufrufen_Name), ADwinCompiler, ADwinSystem, Datei, Name, Name_nicht_gefunden, ID_nicht_gefunen)
            Exit Sub
        End If
        IPC_ADwinCompiler = ADwinCompiler
        IPC_ADwinSystem = ADwinSystem
        ' Tries the name, then the fallback name, then the fallback ID only if it is above zero.
        ' For example, with ID 0 and both names unknown, nothing is shown.
        If Not Hilfe_Aufrufen(Datei, Name) Then If Not Hilfe_Aufrufen(Datei, Name_nicht_gefunden) Then If ID_nicht_gefunen > 0 Then Hilfe_Aufrufen(Datei, ID_nicht_gefunen)
    End Sub
    Public Function Hilfe_Aufrufen(ByVal Datei As String, ByVal Name As String) As Boolean
        Try
            Add_History("Name: " & Name)
            Datei = Path.GetFileName(Datei)
            If Init(Datei) Then
                Dim Link As String = HilfeInfo.Suche_Einsprung(Name)
                If Link.Trim = "" Then Return False
                UcBrowser1.Navigate(Webaufruf_zusammenbauen(Link), False)
                Syncronize(New System.Uri(UcBrowser1.Letzte_URL))
                If Not Me.Visible Then doShow(Owner)
                If Me.WindowState = FormWindowState.Minimized Then Me.WindowState = FormWindowState.Normal
                InDenVordergrund()
                Return True
            End If
        Catch ex As Exception
        End Try
        Return False
    End Function


    Delegate Sub Hilfeseite_AufrufenDelegate(ByVal ADwinCompiler As IPC_ADwinHelp.IPC_ADwinHelp.eADwinCompiler, ByVal AdwinSystem As IPC_ADwinHelp.IPC_ADwinHelp.eADwinSystem, ByVal Datei As String, ByVal Seite As String, ByVal ID_Nicht_Gefunden As Integer)
    Public Sub Hilfeseite_Aufrufen(ByVal ADwinCompiler As IPC_ADwinHelp.IPC_ADwinHelp.eADwinCompiler, ByVal AdwinSystem As IPC_ADwinHelp.IPC_ADwinHelp.eADwinSystem, ByVal Datei As String, ByVal Seite As String, ByVal ID_Nicht_Gefunden As Integer)
        If InvokeRequired Then
            Invoke(New Hilfeseite_AufrufenDelegate(AddressOf Hilfeseite_Aufrufen), ADwinCompiler, AdwinSystem, Datei, Seite, ID_Nicht_Gefunden)
            Exit Sub
        End If
        IPC_ADwinCompiler = ADwinCompiler
        IPC_ADwinSystem = AdwinSystem
        If Not Hilfeseite_Aufrufen(Datei, Seite) Then Hilfe_Aufrufen(Datei, ID_Nicht_Gefunden)
    End Sub
    ''' <summary>
    ''' Unlike the ID and name lookups, this navigates to the page path directly, with no index
    ''' search and no pane sync. An empty or blank page returns False after the file has been
    ''' loaded.
    ''' </summary>
    Public Function Hilfeseite_Aufrufen(ByVal Datei As String, ByVal Seite As String) As Boolean
        Try
            Add_History("Site: " & Seite)
            Datei = Path.GetFileName(Datei)
            If Init(Datei) Then
                If Seite.Trim = "" Then Return False
                UcBrowser1.Navigate(Webaufruf_zusammenbauen(Seite), False)
                If Not Me.Visible Then doShow(Owner)
                If Me.WindowState = FormWindowState.Minimized Then Me.WindowState = FormWindowState.Normal
                InDenVordergrund()

                Return True
            End If

        Catch ex As Exception
        End Try
        Return False
    End Function

    Delegate Sub Hilfe_Reiter_AufrufenDelegate(ByVal Datei As String, ByVal Reiter As IPC_ADwinHelp.IPC_ADwinHelp.eReiter)
    ''' <summary>
    ''' Shows the window and sets TC.SelectedIndex to 0 for Inhalt or 1 for Befehle; any other value
    ''' leaves the selection as it is.
    ''' </summary>
    Public Sub Hilfe_Reiter_Aufrufen(ByVal Datei As String, ByVal Reiter As IPC_ADwinHelp.IPC_ADwinHelp.eReiter)
        If InvokeRequired Then
            Invoke(New Hilfe_Reiter_AufrufenDelegate(AddressOf Hilfe_Reiter_Aufrufen), Datei, Reiter)
            Exit Sub
        End If
        Datei = Path.GetFileName(Datei)
        If Init(Datei) Then
            If Not Me.Visible Then doShow(Owner)
            Select Case Reiter
                Case IPC_ADwinHelp.IPC_ADwinHelp.eReiter.Inhalt
                    TC.SelectedIndex = 0
                Case IPC_ADwinHelp.IPC_ADwinHelp.eReiter.Befehle
                    TC.SelectedIndex = 1
            End Select
            If Not Me.Visible Then doShow(Owner)
            InDenVordergrund()
        End If
    End Sub

    Delegate Sub Hilfe_AufrufenDelegate(ByVal ADwinCompiler As IPC_ADwinHelp.IPC_ADwinHelp.eADwinCompiler, ByVal ADwinSystem As IPC_ADwinHelp.IPC_ADwinHelp.eADwinSystem, ByVal Datei As String, ByVal Aufrufe() As IPC_ADwinHelp.IPC_ADwinHelp.cAufr)
    Public Sub Hilfe_Aufrufen(ByVal ADwinCompiler As IPC_ADwinHelp.IPC_ADwinHelp.eADwinCompiler, ByVal ADwinSystem As IPC_ADwinHelp.IPC_ADwinHelp.eADwinSystem, ByVal Datei As String, ByVal Aufrufe() As IPC_ADwinHelp.IPC_ADwinHelp.cAufr)
        If InvokeRequired Then
            Invoke(New Hilfe_AufrufenDelegate(AddressOf Hilfe_Aufrufen), ADwinCompiler, ADwinSystem, Datei, Aufrufe)
            Exit Sub
        End If
        IPC_ADwinCompiler = ADwinCompiler
        IPC_ADwinSystem = ADwinSystem
        ' The help file is loaded once per request, so a failed load is reported once.
        If Not Init(Path.GetFileName(Datei)) Then Return
        ' Requests are tried in order, and the first one that succeeds ends the loop, so later
        ' entries act only as fallbacks. The inner calls reach Init again with the same name,
        ' which then returns True without reloading.
        For Each Auf As IPC_ADwinHelp.IPC_ADwinHelp.cAufr In Aufrufe
            With Auf
                Select Case .Typ
                    Case IPC_ADwinHelp.IPC_ADwinHelp.cAufr.etyp.ID
                        If Hilfe_Aufrufen(Datei, .ID) Then Return
                    Case IPC_ADwinHelp.IPC_ADwinHelp.cAufr.etyp.Seite
                        If Hilfeseite_Aufrufen(Datei, .Text) Then Return
                    Case IPC_ADwinHelp.IPC_ADwinHelp.cAufr.etyp.Name
                        If Hilfe_Aufrufen(Datei, .Text) Then Return
                End Select

            End With
        Next
    End Sub

    Public Sub Hilfe_Beenden()
        IPC_Beenden = True
        Me.Close()
    End Sub

    ''' <summary>
    ''' Hiding and then showing re-shows the window even when it is already visible, with any owner
    ''' cleared.
    ''' </summary>
    Private Sub doShow(ByVal owner As System.Windows.Forms.IWin32Window)
        Me.Owner = Nothing
        Me.Hide()
        Me.Show()
    End Sub

    Private Sub FHilfe_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' A close by the user only hides the window of the viewer that an IDE drives over IPC, so
        ' the process and its IPC server stay alive; the stand-alone viewer (/R, no IPC server)
        ' ends. Hilfe_Beenden sets IPC_Beenden first so that its Close is not cancelled.
        If Not IPC_Beenden AndAlso IPC_Server IsNot Nothing Then
            ' Closes for any other reason, such as the application exiting, are not cancelled.
            If e.CloseReason = CloseReason.UserClosing Then
                e.Cancel = True
                Me.Hide()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Acts only on navigation in the current browser: events from other browsers, null URLs and
    ''' URLs ending in .XML pass untouched.
    ''' </summary>
    Private Sub WB_Navigating(ByVal sender As Object, ByVal e As System.Windows.Forms.WebBrowserNavigatingEventArgs)
        Dim WB As WebBrowser = UcBrowser1.aktueller_Webbrowser()
        If (WB IsNot sender) Then Exit Sub
        If e.Url Is Nothing Then Exit Sub
        If e.Url.ToString.ToUpper.EndsWith(".XML") Then Exit Sub
        Dim Name As String = Seite_Extrahieren(e.Url)
        ' A URL with no extractable page name is handed to the shell through Process.Start and
        ' cancelled in the browser.
        If Name = "" Then
            System.Diagnostics.Process.Start(e.Url.ToString)
            e.Cancel = True
        Else
            ' A page the command pane can show switches to its tab page and cancels the browser
            ' navigation. The Pinbelegung check can also cancel the navigation on its own.
            If UcBefehle1.Seite_aufrufen(Name) Then
                TC.SelectedTab = TPBefehle
                e.Cancel = True
            End If
            If UcBefehle1.Pinbelegung(e.Url) Then e.Cancel = True
        End If
    End Sub

    ''' <summary>
    ''' The contents pane takes precedence; the command pane is tried only if the contents pane does
    ''' not recognise the page.
    ''' </summary>
    Public Sub Syncronize(ByVal URL As System.Uri) Handles UcBrowser1.Syncronize
        Dim Name As String = Seite_Extrahieren(URL)
        If UcInhalt1.Synchgronisieren(Name) Then
            TC.SelectedTab = TPInhalt
        Else
            If UcBefehle1.Syncronisiere(Name) Then
                TC.SelectedTab = TPBefehle
            End If
        End If
    End Sub

    Private Sub Uc_doNavigate(ByVal UrlString As String, ByVal NewWindow As Boolean) Handles UcBefehle1.doNavigate
        UcBrowser1.Navigate(UrlString, NewWindow)
    End Sub
    Private Sub Uc_doNavigate2(ByVal UrlString As String) Handles UcInhalt1.doNavigate, UcIndex1.doNavigate
        Uc_doNavigate(UrlString, False)
    End Sub
    ''' <summary>
    ''' Gives the search pane the browser currently in use through the ByRef argument.
    ''' </summary>
    Private Sub UcSuche1_getWebbrowser(ByRef WB As System.Windows.Forms.WebBrowser) Handles UcSuche1.getWebbrowser
        WB = UcBrowser1.aktueller_Webbrowser()
    End Sub

    Private Sub UcBrowser1_OpenInNewEditor(ByVal owner As Object, ByVal S As String, ByVal Parameter As String) Handles UcBrowser1.OpenInNewEditor
        RaiseEvent OpenInNewEditor(Me, S, Parameter)
        BringToFront()
    End Sub

    ''' <summary>
    ''' Lists the history entries oldest first, one per line.
    ''' </summary>
    Private Sub UcBrowser1_HelpHistory(ByVal sender As Object) Handles UcBrowser1.HelpHistory
        Dim S As String = ""
        For Each h As String In History
            S &= h & vbCrLf
        Next
        MessageBox.Show(S, "History", MessageBoxButtons.OK)

    End Sub
    Private Sub FHilfe_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' /R, in any letter case, opens the viewer stand-alone with no IPC server. It loads the
        ' named help file, and the empty page makes the page request return before navigating.
        If My.Application.CommandLineArgs.Count > 0 Then
            If My.Application.CommandLineArgs.Item(0).ToUpper = "/R" Then
                Hilfeseite_Aufrufen("ADbasic_ger.chm", "")
                Exit Sub
            End If
        End If
        ' Any other first argument initialises the IPC server. A failed init, or no argument at
        ' all, ends the application; otherwise the watchdog starts.
        IPC_Server = New cIPC
        If My.Application.CommandLineArgs.Count > 0 Then
            If Not IPC_Server.Init_Server(My.Application.CommandLineArgs.Item(0), Me) Then
                Application.Exit()
            Else
                TimerWatchdog.Enabled = True
            End If
        Else
            Application.Exit()
        End If
    End Sub
    Private Sub UcBrowser1_OpenInNewEditor(ByVal Owner As System.Windows.Forms.Control, ByVal S As String, ByVal Parameter As String) Handles UcBrowser1.OpenInNewEditor
        ' Passes the editor request on to the IPC server as an example to open.
        IPC_Server.IPC_Open_Example(S, Parameter)
    End Sub

    Private Sub TimerWatchdog_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TimerWatchdog.Tick
        ' The timer is stopped during the check so that ticks cannot pile up while the remote call
        ' blocks, and it is restarted afterwards.
        TimerWatchdog.Enabled = False

        Try
            ' Reading Version serves only as a probe: any exception is taken to mean the server is
            ' gone, and the application exits.
            Dim ServerVersion As String = IPC_Server.IPC_ADwin_Server.Version

        Catch ex As Exception
            Application.Exit()
        End Try
        TimerWatchdog.Enabled = True
    End Sub

End Class
