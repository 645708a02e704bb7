' A user control that shows a directory path in a label and lets the user replace it through a
' folder browser. DirType sets the caption and a default path, and Directory reads or overwrites
' the shown path directly. A confirmed dialog stores the chosen folder and raises Pfad_Geaendert
' with it.
Option Explicit On
Imports System
Namespace ADbasic6
Public Class UCdirSelect

    Public Event Pfad_Geaendert(ByVal sender As Control, ByVal Pfad As String)
    Public Enum type
        BTL
        Include
        Library
        OpenDialog
        Matlab
    End Enum
    Private pDirType As type
    Public Property DirType() As type
        Get
            Return pDirType
        End Get
        Set(ByVal value As type)
            ' Each enum member replaces the shown path with its default, so set Directory after
            ' DirType or the path is overwritten.
            pDirType = value
            Me.lblText.Text = value.ToString & "-Directory:"
            Select Case value
                Case type.BTL
                    lbldir.Text = "C:\ADwin\"
                Case type.Matlab
                    lbldir.Text = "C:\"
                Case type.Include
                    lbldir.Text = "C:\ADwin\ADbasic\Inc\"
                Case type.Library
                    lbldir.Text = "C:\ADwin\ADbasic\Lib\"
                Case type.OpenDialog
                    ' This overrides the caption set above.
                    lblText.Text = "Default Working-Directory"
                    Try
                        lbldir.Text = My.Computer.FileSystem.SpecialDirectories.MyDocuments
                    Catch ex As Exception
                        lbldir.Text = ""
                    End Try

            End Select
        End Set
    End Property
    ''' <summary>
    ''' Hidden from the designer and not serialized, so the default comes from DirType.
    ''' </summary>
    <System.ComponentModel.Browsable(False)> _
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Property [Directory]() As String
        Get
            Return lbldir.Text
        End Get
        Set(ByVal value As String)
            lbldir.Text = value
        End Set
    End Property

    Private Sub Button_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button.Click

        Dim dia As New FolderBrowserDialog
        dia.ShowNewFolderButton = False
        dia.Description = "Please select the default " & pDirType.ToString & " Directory"
        dia.SelectedPath = lbldir.Text

        If dia.ShowDialog(FHauptform.oberstes_Fenster) = Windows.Forms.DialogResult.OK Then
            Dim pfad As String = dia.SelectedPath
            ' For example, "D:\Data" becomes "D:\Data\" while "C:\" stays as it is, so paths end
            ' in a backslash like the defaults do.
            If pfad.EndsWith("\") = False Then pfad = pfad + "\"
            lbldir.Text = pfad
            ' This is raised only when the dialog returns OK; setting Directory or DirType raises
            ' nothing.
            RaiseEvent Pfad_Geaendert(Me, lbldir.Text)
        End If
    End Sub

End Class
End Namespace
