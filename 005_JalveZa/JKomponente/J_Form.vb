''' <summary>
''' Base form of the J_ programs: a setup (Setup) for its remembered controls, and OK/Cancel
''' buttons at the bottom for its use as a dialog. Cancel (or closing a dialog otherwise) puts the
''' remembered values back as they were when the dialog was shown.
''' </summary>
Public Class J_Form
    Inherits Form

    Public Enum enumSpeicherung
        ''' <summary>The form's values are stored only by its own Setup.</summary>
        keine
        ''' <summary>The form's values are stored with the setup of the program's other J_Forms.</summary>
        mitSetup
    End Enum

    Public Event NachLade(ByVal Verwaltung As J_Verwaltung)
    Public Event VorSpeichere(ByVal Verwaltung As J_Verwaltung)

    Private ReadOnly objSetup As J_Setup
    Private enmSpeicherung As enumSpeicherung = enumSpeicherung.keine
    Private blnEnglisch As Boolean
    Private Merker As J_Verwaltung
    Protected pnlKnoepfe As New FlowLayoutPanel
    Protected WithEvents btnOK As New Button
    Protected WithEvents btnAbbrechen As New Button

    Public Sub New()
        objSetup = New J_Setup(Me)
        btnOK.Name = "btnOK"
        btnAbbrechen.Name = "btnAbbrechen"
        btnOK.DialogResult = DialogResult.OK
        btnAbbrechen.DialogResult = DialogResult.Cancel
        pnlKnoepfe.FlowDirection = FlowDirection.RightToLeft
        pnlKnoepfe.Dock = DockStyle.Bottom
        pnlKnoepfe.Height = 34
        pnlKnoepfe.Controls.Add(btnAbbrechen)
        pnlKnoepfe.Controls.Add(btnOK)
        Me.Controls.Add(pnlKnoepfe)
        Me.AcceptButton = btnOK
        Me.CancelButton = btnAbbrechen
        Englisch = False
    End Sub

    <Browsable(False)> Public ReadOnly Property Setup() As J_Setup
        Get
            Return objSetup
        End Get
    End Property

    <DefaultValue(False)> Public Property Englisch() As Boolean
        Get
            Return blnEnglisch
        End Get
        Set(ByVal value As Boolean)
            blnEnglisch = value
            btnOK.Text = "OK"
            btnAbbrechen.Text = If(value, "Cancel", "Abbrechen")
        End Set
    End Property

    <DefaultValue(True)> Public Property OKVisible() As Boolean
        Get
            Return btnOK.Visible
        End Get
        Set(ByVal value As Boolean)
            btnOK.Visible = value
            pnlKnoepfe.Visible = value Or btnAbbrechen.Visible
        End Set
    End Property

    <DefaultValue(True)> Public Property AbbrechenVisible() As Boolean
        Get
            Return btnAbbrechen.Visible
        End Get
        Set(ByVal value As Boolean)
            btnAbbrechen.Visible = value
            pnlKnoepfe.Visible = value Or btnOK.Visible
        End Set
    End Property

    <DefaultValue(GetType(enumSpeicherung), "keine")> Public Property Speicherung() As enumSpeicherung
        Get
            Return enmSpeicherung
        End Get
        Set(ByVal value As enumSpeicherung)
            enmSpeicherung = value
            If value = enumSpeicherung.mitSetup Then
                If Not J_Setup.SetupFormulare.Contains(Me) Then J_Setup.SetupFormulare.Add(Me)
            Else
                J_Setup.SetupFormulare.Remove(Me)
            End If
        End Set
    End Property

    Friend Sub LoeseNachLadeAus(ByVal Verwaltung As J_Verwaltung)
        RaiseEvent NachLade(Verwaltung)
    End Sub

    Friend Sub LoeseVorSpeichereAus(ByVal Verwaltung As J_Verwaltung)
        RaiseEvent VorSpeichere(Verwaltung)
    End Sub

    ' A dialog remembers its values when it is shown, to put them back when it is not confirmed.
    Protected Overrides Sub OnVisibleChanged(ByVal e As EventArgs)
        If Me.Visible AndAlso btnOK.Visible Then
            Merker = New J_Verwaltung
            For Each k As Control In J_Setup.Komponenten(Me)
                CType(k, IJ_Komponente).SpeichereWert(Merker, k.Name)
            Next
        End If
        MyBase.OnVisibleChanged(e)
    End Sub

    Protected Overrides Sub OnClosing(ByVal e As CancelEventArgs)
        MyBase.OnClosing(e)
        If Not e.Cancel AndAlso Merker IsNot Nothing AndAlso Me.DialogResult <> DialogResult.OK Then
            For Each k As Control In J_Setup.Komponenten(Me)
                CType(k, IJ_Komponente).LadeWert(Merker, k.Name)
            Next
        End If
        If Not e.Cancel Then Merker = Nothing
    End Sub

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then J_Setup.SetupFormulare.Remove(Me)
        MyBase.Dispose(disposing)
    End Sub

End Class
