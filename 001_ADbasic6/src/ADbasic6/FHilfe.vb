' Runs a help viewer. It loads a help info file found next to the executable, fills the index,
' contents, search and command panes from it, and drives an embedded browser pane. Each public
' entry point (by ID, by name, by page, by tab) calls Init first, then navigates and shows the
' window. Init reloads only when the file name changes. Browser navigation passes through
' WB_Navigating, which sends non-help links to the system shell and routes command pages and
' pin-assignment links to the commands pane. A bounded list of request labels is kept for display
' on demand. A user close only hides the form, so the loaded file and the list survive.
Imports System.Collections.Generic
Imports System.IO
Imports System.Windows.Forms
Imports Microsoft.win32

Namespace ADbasic6
Partial Public Class FHilfe

#Region " add History "
    '----------------------------------------------------------------------------------------------------------------------
    ' Datum: 02.04.09
    ' Zweck: add History
    ' Version: 6.0.0.0
    '----------------------------------------------------------------------------------------------------------------------
    Private Sub Add_History(ByVal s As String)
        ' Shows the latest request in the browser pane's label. The list is capped at 20 entries,
        ' oldest dropped first: adding a 21st entry makes Count 21, which is greater than 20, so
        ' element 0 is removed and 20 remain.
        UcBrowser1.TSLAufruf.Text = s
        History.Add(s)
        If History.Count > 20 Then
            History.RemoveAt(0)
        End If
    End Sub
#End Region

    ''' <summary>
    ''' Raised when the browser pane asks to open text in an editor; this form passes itself as the
    ''' owner.
    ''' </summary>
    Public Event OpenInNewEditor(Owner As Control, Text As String, Parameter As String)
    ''' <summary>
    ''' Created lazily on the first Init call and replaced outright by InfoDatei_Erzeugen.
    ''' </summary>
    Private HilfeInfo As classHilfeInfo = Nothing
    ''' <summary>
    ''' Request labels in arrival order, oldest first; filled only by Add_History.
    ''' </summary>
    Private History As New List(Of String)

    Private Sub HelpHistoryAusRegistryLesen()
        Dim R As New ClassReg
        R.OpenForRead("Software\GaltaTor GmbH\ADwin\ETC")
        ' Reads the HelpDebug value with False as the default and uses it to switch the browser
        ' pane's history feature on or off; runs once, from the constructor.
        UcBrowser1.HelpHistoryOnOFF(R.getValue("HelpDebug", False))
        R.close()
    End Sub

    Public Sub New()

        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()

        ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.
        HelpHistoryAusRegistryLesen()
    End Sub
    '----------------------------------------------------------------------------------------------------------------------
    ' Name: Init
    ' Datum: 2.4.2008
    '----------------------------------------------------------------------------------------------------------------------
    Public Function Init(ByVal Hilfedatei As String) As Boolean
        ' Runs on the first call only: turns on double buffering for the tab control and creates
        ' the info object.
        If HilfeInfo Is Nothing Then
            TC.setDoubleBufferTrue()
            HilfeInfo = New classHilfeInfo
        End If

        ' With the same file name as the loaded one, Init returns True at once and leaves the
        ' panes untouched. The handler is removed before it is added, so repeated loads never
        ' attach WB_Navigating twice, which would start an external link twice per click.
        If Aktuelle_Hilfedatei <> Hilfedatei Then
            RemoveHandler UcBrowser1.Navigating, AddressOf WB_Navigating
            AddHandler UcBrowser1.Navigating, AddressOf WB_Navigating
            Aktuelle_Hilfedatei = Hilfedatei
            Me.Text = "ADbasic help [" & Hilfedatei & "]"
            ' Callers pass a bare file name, so the file is always resolved against the
            ' executable's directory.
            Dim A As String = Path.Combine(Path.GetDirectoryName(Application.ExecutablePath), Aktuelle_Hilfedatei)

            ' On success the index, contents and search panes are all rebuilt from the same Infos
            ' collection, and the commands pane is reset without data.
            If HilfeInfo.Infodatei_Laden(A) Then
                UcIndex1.Init(HilfeInfo.Infos)
                UcInhalt1.Init(HilfeInfo.Infos)
                UcSuche1.Init(HilfeInfo.Infos)
                UcBefehle1.Init()
            Else
                Fehlermeldung(eFehlermeldung.Keine_Hilfedatei, "")
                ' Clearing the name after a failed load makes the next call with the same name try
                ' loading again instead of being skipped by the comparison above.
                Aktuelle_Hilfedatei = ""
                Return False
            End If
        End If
        Return True
    End Function
    '----------------------------------------------------------------------------------------------------------------------
    ' Name: InfoDatei_Erzeugen
    ' Datum: 2.4.2008
    '----------------------------------------------------------------------------------------------------------------------
    Public Sub InfoDatei_Erzeugen(ByVal CHMDatei As String)
        ' Replaces any existing info object, so Init's lazy creation is skipped afterwards;
        ' Aktuelle_Hilfedatei is left as it was.
        HilfeInfo = New classHilfeInfo
        HilfeInfo.InfoDatei_erzeugen(CHMDatei)
    End Sub
    '----------------------------------------------------------------------------------------------------------------------
    ' Name: Hilfe_Aufrufen
    ' Datum: 2.4.2008
    '----------------------------------------------------------------------------------------------------------------------
    Public Function Hilfe_Aufrufen(ByVal Owner As IWin32Window, ByVal Datei As String, ByVal ID As Integer) As Boolean
        ' The request is recorded before loading, so lookups that fail still appear in the list.
        Add_History("ID: " & ID.ToString)
        ' Any directory part is dropped; only the file name reaches Init.
        Datei = Path.GetFileName(Datei)

        If Init(Datei) Then
            Dim pfad As String = HilfeInfo.Suche_Einsprung(ID)

            ' An empty or blank path from the lookup means the ID was not found, and the method
            ' returns False without showing the form.
            If pfad.Trim = "" Then Return False
            UcBrowser1.Navigate(Webaufruf_zusammenbauen(pfad), False)
            ' This overload always goes through doShow, so a visible window is hidden and shown
            ' again.
            doShow(Owner)
            ' Restores a minimized window so that BringToFront has a visible effect.
            If Me.WindowState = FormWindowState.Minimized Then Me.WindowState = FormWindowState.Normal
            Me.BringToFront()
            Return True
        End If
        Return False
    End Function
    '----------------------------------------------------------------------------------------------------------------------
    ' Name: Hilfe_Aufrufen
    ' Datum: 2.4.2008
    '----------------------------------------------------------------------------------------------------------------------
    Public Function Hilfe_Aufrufen(ByVal Owner As IWin32Window, ByVal Datei As String, ByVal Name As String) As Boolean
        Add_History("Name: " & Name)
        Datei = Path.GetFileName(Datei)
        If Init(Datei) Then
            Dim pfad As String = HilfeInfo.Suche_Einsprung(Name)
            If pfad.Trim = "" Then Return False

            UcBrowser1.Navigate(Webaufruf_zusammenbauen(pfad), False)
            ' Shown only when hidden; an already visible window keeps its current state.
            If Me.Visible = False Then
                doShow(Owner)
            End If
            If Me.WindowState = FormWindowState.Minimized Then Me.WindowState = FormWindowState.Normal
            Me.BringToFront()
            Return True
        End If
        Return False
    End Function
    '----------------------------------------------------------------------------------------------------------------------
    ' Name: Hilfeseite_Aufrufen
    ' Datum: 2.4.2008
    '----------------------------------------------------------------------------------------------------------------------
    Public Function Hilfeseite_Aufrufen(ByVal Owner As IWin32Window, ByVal Datei As String, ByVal Seite As String) As Boolean
        Add_History("Site: " & Seite)
        Datei = Path.GetFileName(Datei)
        If Init(Datei) Then
            ' The page is checked only after Init, so a blank page still loads the help file but
            ' returns False.
            If Seite.Trim = "" Then Return False
            UcBrowser1.Navigate(Webaufruf_zusammenbauen(Seite), False)
            If Me.Visible = False Then
                doShow(Owner)
            End If
            If Me.WindowState = FormWindowState.Minimized Then Me.WindowState = FormWindowState.Normal
            Me.BringToFront()
            Return True
        End If
        Return False
    End Function
    '----------------------------------------------------------------------------------------------------------------------
    ' Name: doShow
    ' Datum: 26.08.2008
    ' Zweck: bekommt ab und zu den fokus
    ' Version: 6.0.6
    '----------------------------------------------------------------------------------------------------------------------
    Private Sub doShow(ByVal owner As IWin32Window)
        ' The form is detached and hidden first so the following Show applies the owner choice
        ' fresh. The owner comes from the settings form, not from the parameter.
        Me.Owner = Nothing
        Me.Hide()

        ' With stay-on-top checked the form is owned by the main form and so stays above it;
        ' otherwise it is an independent top-level window.
        If FSettings.CBHelpStayOnTop.Checked Then
            Me.Show(FHauptform)
        Else
            Me.Show()
        End If
    End Sub
    '----------------------------------------------------------------------------------------------------------------------
    ' Name: Hilfe_Reiter_Aufrufen
    ' Datum: 2.4.2008
    '----------------------------------------------------------------------------------------------------------------------
    Public Function Hilfe_Reiter_Aufrufen(ByVal Owner As IWin32Window, ByVal Datei As String, ByVal Reiter As eReiter) As Boolean
        Datei = Path.GetFileName(Datei)
        If Init(Datei) Then
            If Me.Visible = False Then doShow(Owner)
            ' Tab mapping: Inhalt selects tab 0 and Index selects tab 1; other tabs cannot be
            ' chosen here.
            Select Case Reiter
                Case eReiter.Inhalt
                    TC.SelectedIndex = 0
                Case eReiter.Index
                    TC.SelectedIndex = 1
            End Select
            If Me.Visible = False Then doShow(Owner)
            Me.BringToFront()
            Return True
        End If
        Return False
    End Function
    '----------------------------------------------------------------------------------------------------------------------
    ' Name: FHilfe_FormClosing
    ' Datum: 2.4.2008
    '----------------------------------------------------------------------------------------------------------------------
    Private Sub FHilfe_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Only a close started by the user is cancelled and turned into a hide; closes for other
        ' reasons, such as the application exiting, go ahead.
        If e.CloseReason = CloseReason.UserClosing Then
            e.Cancel = True
            Me.Hide()
        End If
    End Sub

#Region "Behandlung der Funktion Syncronisieren"
    '----------------------------------------------------------------------------------------------------------------------
    ' Name: WB_Navigating
    ' Datum: 2.4.2008
    '----------------------------------------------------------------------------------------------------------------------
    Private Sub WB_Navigating(ByVal sender As Object, ByVal e As System.Windows.Forms.WebBrowserNavigatingEventArgs)
        '01.06.09 der Browser im Hintergrund kann füher auch Webbrowserevents auslösen. Problem bei Massenhilfe
        Dim wb As WebBrowser = UcBrowser1.aktueller_Webbrowser()
        ' Only events from the browser currently shown are handled; events raised by a background
        ' browser are ignored.
        If wb IsNot sender Then Exit Sub

        If e.Url Is Nothing Then Exit Sub '01.06.09
        ' XML URLs are left for the browser to load normally.
        If e.Url.ToString.ToUpper.EndsWith(".XML") Then Exit Sub ' verarbeiten der .XML Datei
        Dim S As String = Seite_Extrahieren(e.Url)

        ' An empty page name means the URL is not a help page. It is opened with the system's
        ' default handler, and the in-pane navigation is cancelled.
        If S = "" Then
            System.Diagnostics.Process.Start(e.Url.ToString)
            e.Cancel = True
            Exit Sub
        End If

        ' A command page switches to the commands tab and cancels the navigation. The
        ' pin-assignment check below still runs, and either check can cancel.
        If UcBefehle1.Seite_aufrufen(S) Then
            TC.SelectedTab = TPBefehle
            e.Cancel = True
        End If

        If UcBefehle1.Pinbelegung(e.Url) Then
            e.Cancel = True
        End If
    End Sub
    '----------------------------------------------------------------------------------------------------------------------
    ' Name: Syncronize
    ' Datum: 2.4.2008
    '----------------------------------------------------------------------------------------------------------------------
    Public Sub Syncronize(ByVal URL As Uri) Handles UcBrowser1.Syncronize
        ' The contents tree is tried first and the command list only if the contents pane finds no
        ' match. When neither matches, the selected tab stays as it was.
        Dim FName As String = Seite_Extrahieren(URL)

        If UcInhalt1.Synchgronisieren(FName) Then
            TC.SelectedTab = TPInhalt
            Exit Sub
        End If

        If UcBefehle1.Syncronisiere(FName) Then
            TC.SelectedTab = TPBefehle
            Exit Sub
        End If
    End Sub
#End Region
    '----------------------------------------------------------------------------------------------------------------------
    ' Name: Uc_doNavigate
    ' Datum: 2.4.2008
    '----------------------------------------------------------------------------------------------------------------------
    Private Sub Uc_doNavigate(ByVal UrlString As String, ByVal NewWindow As Boolean) Handles UcBefehle1.doNavigate
        ' The commands pane may ask for a new window; the contents and index panes always navigate
        ' in the current window through Uc_doNavigate2.
        UcBrowser1.Navigate(UrlString, NewWindow)
    End Sub
    '----------------------------------------------------------------------------------------------------------------------
    ' Name: Uc_doNavigate2
    ' Datum: 2.4.2008
    '----------------------------------------------------------------------------------------------------------------------
    Private Sub Uc_doNavigate2(ByVal UrlString As String) Handles UcInhalt1.doNavigate, UcIndex1.doNavigate
        Uc_doNavigate(UrlString, False)
    End Sub
    '----------------------------------------------------------------------------------------------------------------------
    ' Name: UcSuche1_getWebbrowser
    ' Datum: 2.4.2008
    '----------------------------------------------------------------------------------------------------------------------
    Private Sub UcSuche1_getWebbrowser(ByRef WB As System.Windows.Forms.WebBrowser) Handles UcSuche1.getWebbrowser

        ' The search pane receives the active browser through this ByRef argument.
        WB = UcBrowser1.aktueller_Webbrowser()

    End Sub
    '----------------------------------------------------------------------------------------------------------------------
    ' Name: UcBrowser1_OpenInNewEditor
    ' Datum: 2.4.2008
    '----------------------------------------------------------------------------------------------------------------------
    Private Sub UcBrowser1_OpenInNewEditor(ByVal owner As Object, ByVal S As String, Parameter As String) Handles UcBrowser1.OpenInNewEditor
        ' Re-raised with this form as the owner instead of the browser pane, then the help window
        ' is brought to the front.
        RaiseEvent OpenInNewEditor(Me, S, Parameter)
        Me.BringToFront()
    End Sub
    '----------------------------------------------------------------------------------------------------------------------
    ' Name: UcBrowser1_HelpHistory
    ' Datum: 2.4.2008
    '----------------------------------------------------------------------------------------------------------------------
    Private Sub UcBrowser1_HelpHistory(sender As Object) Handles UcBrowser1.HelpHistory
        ' Builds one line per request, oldest first, for a plain message box.
        Dim S As String = ""
        For Each ss As String In History
            S &= ss & vbCrLf
        Next
        MessageBox.Show(S, "History", MessageBoxButtons.OK)
    End Sub

    Private Sub UcBrowser1_OpenInNewEditor(ByVal Owner As System.Windows.Forms.Control, ByVal S As String, ByVal Parameter As String) Handles UcBrowser1.OpenInNewEditor

    End Sub

    ''' <summary>
    ''' Tab choices accepted by Hilfe_Reiter_Aufrufen.
    ''' </summary>
    Public Enum eReiter As Integer
        Inhalt
        Index
    End Enum

End Class
End Namespace
