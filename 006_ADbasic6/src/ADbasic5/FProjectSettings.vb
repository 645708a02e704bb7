' Lets the user edit four storage flags and the description of a Projectsettings object in a modal
' dialog, and writes them back only on OK. Anzeigen fills the controls from the object before
' ShowDialog; the Load handler then adjusts the layout before the form appears.
Option Strict On
Namespace ADbasic6
Public Class FProjectSettings

    ''' <summary>True when the settings were taken over with OK.</summary>
    Public Function Anzeigen(ByVal Projekteinstellungen As Projectsettings) As Boolean
        CBDeviceNo.Checked = Projekteinstellungen.StoreDeviceNo()
        CBADwinSystem.Checked = Projekteinstellungen.StoreADwinSystem()
        CBTiCoProcessor.Checked = Projekteinstellungen.StoreTiCoProcessor()
        CBModulAdress.Checked = Projekteinstellungen.StoreModuleAddress()
        TBDescription.Text = Projekteinstellungen.Description()

        ' Any result other than OK leaves the passed object unchanged and returns False.
        If Me.ShowDialog = Windows.Forms.DialogResult.OK Then
            Projekteinstellungen.StoreDeviceNo = CBDeviceNo.Checked
            Projekteinstellungen.StoreADwinSystem = CBADwinSystem.Checked
            Projekteinstellungen.StoreTiCoProcessor = CBTiCoProcessor.Checked
            Projekteinstellungen.StoreModuleAddress = CBModulAdress.Checked
            Projekteinstellungen.Description = TBDescription.Text
            Return True
        End If
        Return False
    End Function

    Private Sub FProjectSettings_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Disposing these checkboxes takes them off the form.
        CBDebugMode.Dispose()
        CBTimingAnalyzer.Dispose()

        ' Lines these two checkboxes up with CBADwinSystem.
        CBTiCoProcessor.Left = CBADwinSystem.Left
        CBModulAdress.Left = CBADwinSystem.Left
        CBADwinSystem.Text = "ADwin System and ADwin CPU"

        LText2.Visible = False
    End Sub
End Class
End Namespace
