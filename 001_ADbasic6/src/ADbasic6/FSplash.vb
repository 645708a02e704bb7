Namespace ADbasic6
''' <summary>
''' Splash screen shown by My.MyApplication while the main window loads. FHauptform releases it
''' (FSplash = Nothing) once it is shown.
''' </summary>
Public Class FSplash

    Public Sub New()

        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()

    End Sub

    Private Sub FSplash_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        LProduct.Text = My.Application.Info.ProductName
        LVersion.Text = String.Format("Version {0}", My.Application.Info.Version.ToString)
        LCopyright.Text = My.Application.Info.Copyright
    End Sub

End Class
End Namespace
