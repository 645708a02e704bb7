''' <summary>
''' The setup of a J_Form: loads and saves the values of the remembered J_ controls of its form,
''' and of every J_Form whose Speicherung is mitSetup, in a setup file (keys "Form.Control").
''' Loading raises each J_Label's VorLadeKomponente (which may cancel it) and then the form's
''' NachLade; saving raises the form's VorSpeichere first, so the form adds its own values.
''' </summary>
Public Class J_Setup

    Private ReadOnly frmBesitzer As J_Form
    Friend Shared SetupFormulare As New List(Of J_Form)

    ''' <summary>The current setup file.</summary>
    Public Property Dateiname() As String = ""
    ''' <summary>Where the file dialogs start (a folder or a file in it).</summary>
    Public Property InitialDirectory() As String = ""
    Public Property Filter() As String = "Setup file (*.set)|*.set"

    Friend Sub New(ByVal frm As J_Form)
        frmBesitzer = frm
    End Sub

    Private Function Formulare() As List(Of J_Form)
        Dim l As New List(Of J_Form)
        l.Add(frmBesitzer)
        For Each f As J_Form In SetupFormulare
            If Not l.Contains(f) AndAlso Not f.IsDisposed Then l.Add(f)
        Next
        Return l
    End Function

    Private Shared Sub Sammle(ByVal c As Control, ByVal l As List(Of Control))
        For Each k As Control In c.Controls
            If TypeOf k Is IJ_Komponente Then
                l.Add(k)
            Else
                Sammle(k, l)
            End If
        Next
    End Sub

    Friend Shared Function Komponenten(ByVal frm As J_Form) As List(Of Control)
        Dim l As New List(Of Control)
        Sammle(frm, l)
        Return l
    End Function

    ' Paths are written with "\" by the programs; on a system with "/" the dialogs get "/".
    Private Shared Function Pfad(ByVal s As String) As String
        If IO.Path.DirectorySeparatorChar = "/"c Then Return s.Replace("\"c, "/"c)
        Return s
    End Function

    Private Function Verzeichnis() As String
        Dim s As String = Pfad(If(InitialDirectory, ""))
        If s <> "" AndAlso Not IO.Directory.Exists(s) Then s = IO.Path.GetDirectoryName(s)
        Return s
    End Function

    ''' <summary>
    ''' Loads strDatei, or the file chosen in a dialog, or Dateiname when both are empty. Returns
    ''' False when the dialog is cancelled or the file does not exist.
    ''' </summary>
    Public Function LadeEinstellungen(ByVal strDatei As String, ByVal blnDialog As Boolean) As Boolean
        If blnDialog Then
            Using d As New OpenFileDialog
                d.Filter = Filter
                d.Title = If(frmBesitzer.Englisch, "Open setup", "Setup laden")
                d.InitialDirectory = Verzeichnis()
                If d.ShowDialog(frmBesitzer) <> DialogResult.OK Then Return False
                strDatei = d.FileName
            End Using
        End If
        If strDatei <> "" Then Dateiname = strDatei
        If Dateiname = "" OrElse Not IO.File.Exists(Dateiname) Then Return False

        Dim Verwaltung As New J_Verwaltung
        Verwaltung.Laden(Dateiname)
        For Each frm As J_Form In Formulare()
            For Each k As Control In Komponenten(frm)
                Dim jk As IJ_Komponente = CType(k, IJ_Komponente)
                Dim lbl As J_Label = TryCast(k, J_Label)
                If jk.Merken AndAlso Not (lbl IsNot Nothing AndAlso lbl.VorLaden(Verwaltung)) Then jk.LadeWert(Verwaltung, frm.Name & "." & k.Name)
            Next
        Next
        frmBesitzer.LoeseNachLadeAus(Verwaltung)
        Return True
    End Function

    ''' <summary>
    ''' Saves to strDatei (Dateiname stays), or to the file chosen in a dialog (it becomes
    ''' Dateiname), or to Dateiname when both are empty. Returns False when the dialog is cancelled.
    ''' </summary>
    Public Function SpeichereEinstellungen(ByVal strDatei As String, ByVal blnDialog As Boolean) As Boolean
        If blnDialog Then
            Using d As New SaveFileDialog
                d.Filter = Filter
                d.Title = If(frmBesitzer.Englisch, "Save setup", "Setup speichern")
                d.InitialDirectory = Verzeichnis()
                If d.ShowDialog(frmBesitzer) <> DialogResult.OK Then Return False
                Dateiname = d.FileName
                strDatei = Dateiname
            End Using
        End If
        If strDatei = "" Then strDatei = Dateiname
        If strDatei = "" Then Return False

        Dim Verwaltung As New J_Verwaltung
        frmBesitzer.LoeseVorSpeichereAus(Verwaltung)
        For Each frm As J_Form In Formulare()
            For Each k As Control In Komponenten(frm)
                Dim jk As IJ_Komponente = CType(k, IJ_Komponente)
                If jk.Merken Then jk.SpeichereWert(Verwaltung, frm.Name & "." & k.Name)
            Next
        Next
        Verwaltung.Speichern(strDatei)
        Return True
    End Function

End Class
