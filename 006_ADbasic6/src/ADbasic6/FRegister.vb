Namespace ADbasic6
''' <summary>
''' Zeigt permanent Registerinhalt an
''' </summary>
Public Class FRegister
    ' nur für Textbox-indizierung ios, fixe Zuweisung zu Controls
    Public Enum eRegister As Integer

        ''' <summary>
        ''' The values are fixed indices into Daten.Registers, so renumbering one moves its value to
        ''' another text box. Counting starts at 1, so index 0 is never read.
        ''' </summary>
        Timer = 1
        PC = 2
        StA = 3
        StB = 4
        StC = 5
        StD = 6
        I1 = 7
        I2 = 8
        I3 = 9
        I4 = 10
        E1 = 11
        E2 = 12

    End Enum

    ''' <summary>
    ''' The window starts greyed out until the first data update arrives.
    ''' </summary>
    Public Sub New()
        MyBase.New

        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()

        ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.
        isEnabled = False

    End Sub

    ''' <summary>
    ''' Status
    ''' </summary>
    Public Property isEnabled() As Boolean
        Get
            ' This state lives only in PanClient.Enabled, so disabling it greys all register boxes
            ' at once.
            Return PanClient.Enabled
        End Get
        Set(ByVal value As Boolean)
            PanClient.Enabled = value
        End Set
    End Property

    ''' <summary>
    ''' Neue Daten erhalten -> Textboxen füllen
    ''' </summary>
    ''' <param name="Sender">Senderobjekt, wird nicht benötigt</param>
    ''' <param name="Daten">Neue Registerwerte</param>
    ''' <remarks>Zeigt die Registerinhalte an, enabled das Fenster, wenn es disabled ist. </remarks>
    Public Sub Neue_Daten(ByVal Sender As ClassADwinTimer, _
    ByVal Daten As ClassADwinTimer.ClassADwinDaten)

        ' Any update re-enables the window after a stop.
        If Not isEnabled Then
            isEnabled = True
        End If

        ' Register A-D
        TBA.Text = Daten.Registers(eRegister.StA).ToString
        ' Registers must reach index 12 (E2) or these reads fail.
        TBB.Text = Daten.Registers(eRegister.StB).ToString
        TBC.Text = Daten.Registers(eRegister.StC).ToString
        TBD.Text = Daten.Registers(eRegister.StD).ToString
        ' Timer / PC

        TBTimer.Text = Daten.Registers(eRegister.Timer).ToString
        TBPC.Text = Daten.Registers(eRegister.PC).ToString
        ' Indexregister 1-4
        TBI1.Text = Daten.Registers(eRegister.I1).ToString
        TBI2.Text = Daten.Registers(eRegister.I2).ToString
        TBI3.Text = Daten.Registers(eRegister.I3).ToString
        TBI4.Text = Daten.Registers(eRegister.I4).ToString

        ' Externregister
        TBE1.Text = Daten.Registers(eRegister.E1).ToString
        TBE2.Text = Daten.Registers(eRegister.E2).ToString
    End Sub

    ''' <summary>
    ''' Reagiert darauf, das der Timer abgestürzt ist oder angehalten wurde. Soll Fenster disablen
    ''' </summary>
    Public Sub Timer_hat_sich_abgeschaltet(ByVal Sender As ClassADwinTimer)
        isEnabled = False
    End Sub

    Private Sub PanMain_HelpRequested(ByVal sender As System.Object, ByVal hlpevent As System.Windows.Forms.HelpEventArgs) Handles PanMain.HelpRequested
        FHauptform.FensterHilfe_Aufrufen(20250)
    End Sub
End Class
End Namespace
