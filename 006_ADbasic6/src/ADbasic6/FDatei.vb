' Routes a file path to an opening action chosen by its detected type: ADbasic files and projects
' open in the main form, TiCoBasic projects start TiCoBasic, and unknown files open only after a
' confirmation. For TiCoBasic files this form is shown modally, and its button handlers only store
' the choice in Aktion, which Datei_Typabhaengig_Oeffnen reads once ShowDialog returns.
Option Explicit On
Option Strict On

Imports System.IO

Namespace ADbasic6
Public Class FDatei
    Enum eAktion
        Oeffnen
        OeffnenMit
        Abbrechen
    End Enum

    Private Aktion As eAktion = eAktion.Oeffnen

    ''' <summary>
    ''' Opens a file according to its detected type. Only TiCoBasic files show this form (open here
    ''' or with TiCoBasic). A missing file only reports an error.
    ''' </summary>
    Public Sub Datei_Typabhaengig_Oeffnen(ByVal Datei As String)
        Dim Dateityp As eDateityp = Bestimme_Dateityp(Datei)
        With FHauptform
            Select Case Dateityp
                Case eDateityp.NichtVorhanden
                    Fehlermeldung(eFehlermeldung.Datei_nicht_gefunden, Datei)
                Case eDateityp.ADbasicProjekt
                    .OpenProjectFile(Datei)
                    .LetzterPfad = Path.GetDirectoryName(Datei)
                Case eDateityp.TiCoBasicProjekt
                    TicoBasicStarten(Datei)
                Case eDateityp.TiCoBasic
                    Me.LText.Text = Path.GetFileName(Datei) & vbCr & " is a TiCoBasic file." & vbCr & "What do you want to do ?"
                    BOpenWith.Text = "Open with TiCoBasic"
                    ' Preset to cancel so that closing the form without pressing a button leaves
                    ' the file unopened.
                    Aktion = eAktion.Abbrechen
                    Me.ShowDialog(FHauptform.oberstes_Fenster)
                    Select Case Aktion
                        Case eAktion.Oeffnen
                            ' neues_Editorfenster returns Nothing when no window was opened, so
                            ' the process-settings hint appears only for an opened file whose
                            ' extension is .BAS in any letter case.
                            If .neues_Editorfenster(Datei, True, False) IsNot Nothing AndAlso Path.GetExtension(Datei).ToUpper = ".BAS" Then
                                InfoDialog(eInfo.Prozesseinstellungen_Pruefen)
                            End If
                            .LetzterPfad = Path.GetDirectoryName(Datei)
                        Case eAktion.OeffnenMit
                            TicoBasicStarten(Datei)
                    End Select
                Case eDateityp.Unbekannt
                    ' Only a Yes answer opens the file and updates LetzterPfad; any other answer
                    ' does nothing.
                    If FrageDialog(eFrage.Ist_eventuell_Kein_ADbasic_File, Datei) = Windows.Forms.DialogResult.Yes Then
                        If .neues_Editorfenster(Datei, True, False) IsNot Nothing AndAlso Path.GetExtension(Datei).ToUpper = ".BAS" Then
                            InfoDialog(eInfo.Prozesseinstellungen_Pruefen)
                        End If
                        .LetzterPfad = Path.GetDirectoryName(Datei)
                    End If
                Case eDateityp.ADbasic
                    ' Here the return value is not checked and no hint is shown, unlike the
                    ' TiCoBasic and unknown branches.
                    .neues_Editorfenster(Datei, True, False)
                    .LetzterPfad = Path.GetDirectoryName(Datei)
            End Select
        End With
    End Sub

    Private Sub BOpen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BOpen.Click
        Aktion = eAktion.Oeffnen
    End Sub

    Private Sub BOpenWith_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BOpenWith.Click
        Aktion = eAktion.OeffnenMit
    End Sub

    Private Sub BCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BCancel.Click
        Aktion = eAktion.Abbrechen
    End Sub

    Public Sub New()
        InitializeComponent()
        Me.Text = Programmname
    End Sub

    Private Sub FDatei_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Shown
        ' Setting TopMost and clearing it again raises the form above other windows once without
        ' keeping it pinned there.
        Me.TopMost = True
        Me.TopMost = False
    End Sub
End Class
End Namespace
