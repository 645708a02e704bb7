Imports System.Windows.Forms.Control.ControlCollection
Imports QWhale.Common
Namespace ADbasic6
Public Class UCDebugFenster

#Region "Subklassen"
    Public Class DebugError
        Public Nr As Integer
        Public Englisch As String
        Public Deutsch As String

        Public Sub New(ByVal Nr As Integer, ByVal Englisch As String, ByVal Deutsch As String)
            Me.Nr = Nr
            Me.Deutsch = Deutsch
            Me.Englisch = Englisch
        End Sub

    End Class
#End Region

#Region "Variablendeklarationen"
    ''' <summary>
    ''' Indices 1 to 10 are process numbers and index 0 stays unused; 0 as a value means no error.
    ''' </summary>
    Dim Alte_Fehler(10) As Integer  'Merkt sich, welche (Debug-Fehler-Nummer) vorherigen Fehler aufgetaucht sind
    Dim Neuer_Fehler As Boolean 'Wird beim Einlesen aktualisiert, um zu sehen, ob DEBUG_ERROR neu muss
    Dim Fehler_Zeit(10) As Date 'Merkt sich, wann die Fehler (DEBUG-Error-Nummer) zuletzt angemeldet wurden
    Public TSB As System.Windows.Forms.ToolStripButton = Nothing

    Dim Toggle As Boolean = True
    Private _EnableListview As Boolean = True
    Private DefaultHoehe As Integer = 60

#End Region

#Region "Funktionen"
    Public Sub Fehler_Loeschen(ByVal ProzessNr As Integer)
        ' Resetting the remembered number makes the next DoDebugInfo treat a still-present error
        ' as new: it gets a fresh time and raises the event again. Numbers outside 1 to 10 are
        ' ignored.
        If ProzessNr >= 1 And ProzessNr <= 10 Then Alte_Fehler(ProzessNr) = 0
    End Sub

    Private Sub UCOutputFenster_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Height = DefaultHoehe
    End Sub

#End Region



#Region "Zeilen in Fehler-Listview einfügen"
    Public Event Neuer_Debug_Error_vorhanden(ByVal sebder As Object)

    Public Property EnableListview() As Boolean
        Get
            Return _EnableListview
        End Get
        Set(ByVal value As Boolean)
            If _EnableListview <> value Then
                _EnableListview = value
                LV.BackColor = If(_EnableListview, SystemColors.Window, SystemColors.Control)
            End If

        End Set
    End Property

    Private Sub Neuer_Eintrag(ByVal ProzessNr As Integer, ByVal Fehler As String, ByVal Zeitpunkt As Date)
        Dim LVI As New ListViewItem(ProzessNr.ToString)
        LVI.SubItems.Add(Fehler)
        LVI.SubItems.Add(Zeitpunkt.ToString)
        LV.Items.Add(LVI)
    End Sub
    Public Sub DoDebugInfo(ByVal Daten As ClassADwinTimer.ClassADwinDaten)
        EnableListview = True
        If Daten.DebugFehlerVorhanden Then
            Neuer_Fehler = False 'wird aktualisiert, ob ein neuer Fehler vorliegt

            Dim anderer_Fehler As Boolean = False
            For ProzessNr As Int16 = 1 To 10
                Dim akt_Fehler As Integer = Daten.DebugInfo(ProzessNr)    'nun wird Zeile für Zeile eingelesen
                ' Any single difference forces a full rebuild, so the remaining processes need not
                ' be compared here.
                If Alte_Fehler(ProzessNr) <> akt_Fehler Then    'falls irgendwo ein Fehler sich geändert hat:
                    anderer_Fehler = True
                    Exit For
                    'die anderen Prozessnr nicht mehr überprüfen, da Listview auf alle Fälle verändert werden muss
                End If
            Next
            'nur wenn in Mem_debug sich zum letzten Male was geändert hat, muss Listview aktualisiert werden:
            If anderer_Fehler Then
                LV.BeginUpdate() 'um Flickern bei Veränderung zu vermeiden

                'alle Einträge in ListView löschen
                Do While LV.Items.Count > 0
                    LV.Items.RemoveAt(0)
                Loop

                Dim Fehler As String = "" 'Fehler als Text
                For ProzessNr As Int16 = 1 To 10
                    Dim akt_Fehler As Integer = Daten.DebugInfo(ProzessNr)    'nun wird Zeile für Zeile eingelesen
                    ' A time is stamped only when a process shows a nonzero number different from
                    ' the remembered one, so an unchanged error keeps its first time across list
                    ' rebuilds.
                    If akt_Fehler <> Alte_Fehler(ProzessNr) And akt_Fehler <> 0 Then
                        Neuer_Fehler = True
                        Fehler_Zeit(ProzessNr) = Now 'aktuelle Fehlerzeit hinzufügen, um später nachschauen zu können
                    End If
                    ' Every process is stored here, including ones that went back to 0, so the
                    ' next call compares against this reading.
                    Alte_Fehler(ProzessNr) = akt_Fehler
                    If akt_Fehler <> 0 Then 'falls bei Prozessnr in Zeile ein irgendein Fehler auftaucht:...
                        'Ausgabe in Listview entsteht:
                        Fehler = Suche_DebugError(Daten.DebugInfo(ProzessNr))
                        If Fehler = "" Then Fehler = "Error No.: " & Daten.DebugInfo(ProzessNr).ToString & " - unknown"
                        Me.Neuer_Eintrag(ProzessNr, Fehler, Fehler_Zeit(ProzessNr))

                        Me.Timer.Enabled = True


                    End If
                Next
                LV.BackColor = Color.LightPink
                ' TSB must be assigned before the first call, because this line and the Else
                ' branch use it without a check.
                Me.TSB.Image = My.Resources.DebugRot


                LV.EndUpdate()

                ' A process dropping back to 0 rebuilds the list but does not raise the event;
                ' only a new nonzero number does.
                If Neuer_Fehler Then
                    RaiseEvent Neuer_Debug_Error_vorhanden(Me)
                End If
            End If
        Else    'wenn alle Debug-Fehler repariert wurden
            Me.TSB.Image = My.Resources.Debug
            ' Clears 10 elements starting at index 1, so indices 1 to 10.
            Array.Clear(Alte_Fehler, 1, 10) 'zurücksetzen auf "Alles fehlerfrei"
            LV.Items.Clear()
            Me.Timer.Enabled = False
            Me.TSB.ForeColor = Color.Black
            LV.BackColor = SystemColors.Window
        End If
    End Sub

#End Region

#Region "XML-listen"
    Private DebugErrors As New List(Of DebugError)

    Private anzFehler As Integer = 0
#End Region

    Public Sub New()

        ' Dieser Aufruf ist für Designer erforderlich.
        InitializeComponent()

        ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.

        Load_XML()
        Timer.Enabled = True
        ' Because the field starts True, this changes the background; while False, each timer tick
        ' keeps the button black.
        Me.EnableListview = False

        ModulGlobal.ListViewSpalten_an_DPI_anpassen(Me.LV)

    End Sub

    Private Sub Load_XML()
        Dim pfad As Object = My.Computer.Registry.GetValue("HKEY_LOCAL_MACHINE\SOFTWARE\Pelrolin Meßtechnik GmbH\ADwin", "Debug_Errors", "C:\ADwin\ADbasic\Common\Debug_Errors.xml")
        If pfad Is Nothing Then pfad = "C:\ADwin\ADbasic\Common\Debug_Errors.xml"
        If pfad IsNot Nothing AndAlso ModulGlobal.FileExists(CStr(pfad)) Then
            Try
                Dim x As New System.Xml.XmlDocument
                x.XmlResolver = Nothing
                x.Load(CStr(pfad))

                For Each node As System.Xml.XmlNode In x.SelectNodes("//DebugError")
                    Try
                        ' A node without No, English or German, or with a non-integer No, is
                        ' skipped.
                        Dim Nr As Integer = Integer.Parse(node.Attributes.GetNamedItem("No").InnerText)
                        Dim Englisch As String = node.SelectSingleNode("English").InnerText
                        Dim Deutsch As String = node.SelectSingleNode("German").InnerText
                        DebugErrors.Add(New DebugError(Nr, Englisch, Deutsch))
                    Catch ex As Exception
                        'Nicht gefunden, zum nächsten Node springen
                    End Try
                Next

            Catch ex As Exception
                MessageBox.Show(ex.Message)
            End Try

        End If
    End Sub

    ''' <summary>
    ''' Returns "" when the number is unknown or the lookup throws; with duplicate numbers the first
    ''' entry loaded wins.
    ''' </summary>
    Public Function Suche_DebugError(ByVal Nr As Integer) As String

        Try

            For Each t As DebugError In DebugErrors
                If t.Nr = Nr Then
                    If FSettings.rbDeutsch.Checked Then Return t.Deutsch Else Return t.Englisch
                End If
            Next
        Catch ex As Exception
        End Try
        Return ""
    End Function

    Private Sub Timer_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer.Tick
        If Me.TSB Is Nothing Then Exit Sub
        If LV.Items.Count = 0 Or Not _EnableListview Then Me.TSB.ForeColor = Color.Black : Exit Sub
        ' With a 500 ms interval the button changes colour twice a second while errors are listed.
        Me.TSB.ForeColor = If(Toggle, Color.Black, Color.Red)
        Toggle = Not Toggle
    End Sub

    Private Sub UCDebugFenster_HelpRequested(ByVal sender As Object, ByVal hlpevent As System.Windows.Forms.HelpEventArgs) Handles Me.HelpRequested
        FHauptform.FensterHilfe_Aufrufen(131286)
    End Sub


End Class
End Namespace
