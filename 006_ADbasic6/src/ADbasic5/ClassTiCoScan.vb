' Bundles an editor window, a file name and a project entry into one object; the constructor only
' stores the three references it is given.
Namespace ADbasic6
Public Class ClassTiCoScan
  Public EditorForm As FEditorFenster
  Public Dateiname As String
  Public Projekteintrag As FProject.ClassProjektEintrag

  Public Sub New(ByVal EditorForm As FEditorFenster, ByVal Dateiname As String, ByVal Projekteintrag As FProject.ClassProjektEintrag)
    MyBase.New()
    Me.EditorForm = EditorForm
    Me.Dateiname = Dateiname
    Me.Projekteintrag = Projekteintrag
  End Sub

End Class
End Namespace
