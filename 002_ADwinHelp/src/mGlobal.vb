' Shared state and helpers for the help viewer. Webaufruf_zusammenbauen builds help URLs of the
' form its:<help file>::/<page>, and Seite_Extrahieren cuts the page name back out of such a URI.
' Assigning IPC_ADwinCompiler also recolours ADwinRenderFarbe. Error messages and questions go
' through MessageBox wrappers with the caption "ADwin help".
Option Strict On
Imports IPC_ADwinHelp.IPC_ADwinHelp
Imports AlreVia.Driver
Imports System.Windows.Forms
Imports System.Drawing.Color
Imports System.IO.Path
Imports System.Reflection
Imports System.Drawing

Module mGlobal

    ''' <summary>
    ''' The help file name, which is combined with the executable's folder into each its: URL built
    ''' without the #ADwinDir# marker.
    ''' </summary>
    Public Aktuelle_Hilfedatei As String = ""
    Public Prozessor As Integer = 0
    Public ADwinSystem_kurz As String = "SP1"
    Public ADwinSystem_lang As String = "Gold"
    Public IPC_ADwinSystem As eADwinSystem

    Public IPC_Server As cIPC
    Public Reg As New ClassReg
    ''' <summary>
    ''' Stays gray until the IPC_ADwinCompiler setter runs; writing the backing field directly
    ''' leaves it unchanged.
    ''' </summary>
    Public ADwinRenderFarbe As Color = Color.Gray

    Private _IPC_ADwinCompiler As eADwinCompiler
    Public Property IPC_ADwinCompiler() As eADwinCompiler
        Get
            Return _IPC_ADwinCompiler
        End Get
        Set(ByVal value As eADwinCompiler)
            _IPC_ADwinCompiler = value
            If value = eADwinCompiler.ADbasic Then
                ADwinRenderFarbe = Color.Green
            Else
                ADwinRenderFarbe = Color.Yellow
            End If
        End Set
    End Property



    ''' <summary>
    ''' Returns the text from just after "::/" up to and including ".htm", which is the page part of
    ''' a URL built by Webaufruf_zusammenbauen.
    ''' </summary>
    Public Function Seite_Extrahieren(ByVal url As System.Uri) As String
        Dim s As String
        Dim Pos1 As Integer
        Dim Pos2 As Integer
        s = url.ToString
        Pos1 = s.IndexOf("::/")
        Pos2 = s.IndexOf(".htm")
        ' If either marker is missing (IndexOf gives -1) or sits at index 0, the result is an
        ' empty string.
        If Pos1 > 0 And Pos2 > 0 Then
            ' For "its:a::/ica.htm", Pos1 = 5 and Pos2 = 11, so the substring starts at 8 with
            ' length 7, giving "ica.htm".
            Return s.Substring(Pos1 + 3, (Pos2 - Pos1) + 1)
        Else
            Return ""
        End If
    End Function

    Public Function Webaufruf_zusammenbauen(ByVal Datei As String) As String
        Dim Hilfepfad As String
        Dim Dateiname_komplett As String

        ' The check ignores case, and only a marker starting at index 2 or later takes this
        ' branch.
        If Datei.ToUpper.IndexOf("#ADwinDir#".ToUpper) > 1 Then
            Hilfepfad = ADwinSystem.GetBtlDirectory

            If Not Hilfepfad.EndsWith("\") Then Hilfepfad &= "\"

            ' This replaces the marker but also upper-cases the whole string, so the returned path
            ' is entirely in capitals.
            Datei = Datei.ToUpper.Replace("#ADwinDir#".ToUpper, Hilfepfad)

            Return Datei
        Else
            Hilfepfad = GetDirectoryName(Application.ExecutablePath)

            ' With the executable in D:\Hilfe, the help file x.chm and Datei "ica1.htm", this
            ' gives "its:D:\Hilfe\x.chm::/ica1.htm".
            Dateiname_komplett = "its:" & Combine(Hilfepfad, Aktuelle_Hilfedatei) & "::/" & Datei
        End If

        Return Dateiname_komplett
    End Function


    Public Sub Fehlermeldung(ByVal Meldung As String)
        MessageBox.Show(Meldung, "ADwin help", MessageBoxButtons.OK, MessageBoxIcon.Error)

    End Sub

    ''' <summary>
    ''' Only the exception's Message is shown.
    ''' </summary>
    Public Sub Fehlermeldung(ByVal ex As Exception)
        Fehlermeldung(ex.Message)

    End Sub

#Region "Frage-Dialog"
    Public Enum eFrage
        Speichere_Aenderungen_unter_YN
        Speichere_Aenderungen_unter_YNC
        Existierende_Datei_Ueberschreiben
        Data_Loeschen
        Prozess_Loeschen
        Geaendertes_Projekt_Speichern_YNC
        Ist_eventuell_Kein_ADbasic_File
        Ist_eventuell_Kein_TiCoBasic_File
        Alle_Bookmarks_Loeschen
        ADbasic4_als_ADbasic5_Speichern
        HilfeDemo_FalscheHardware
        HilfeDemo_FalscherProzessor

    End Enum

    ''' <summary>
    ''' Each eFrage value selects a message text and, where needed, a button set. P1 fills the
    ''' message's placeholder, and the two file checks show only its file name part.
    ''' </summary>
    Public Function FrageDialog(ByVal Frage As eFrage, Optional ByVal P1 As String = "") As System.Windows.Forms.DialogResult
        Dim s As String = ""
        ' Cases that don't set a button set keep Yes/No.
        Dim ButtonsToShow As System.Windows.Forms.MessageBoxButtons = MessageBoxButtons.YesNo

        Select Case Frage
            Case eFrage.Speichere_Aenderungen_unter_YN
                s = String.Format("Save changes to {0} ?", P1)

            Case eFrage.Speichere_Aenderungen_unter_YNC
                s = String.Format("Save changes to {0} ?", P1)
                ButtonsToShow = MessageBoxButtons.YesNoCancel

            Case eFrage.Existierende_Datei_Ueberschreiben
                s = String.Format("File {0} already exists.{1}Do you want to replace it?", P1, vbCr)

            Case eFrage.Data_Loeschen
                s = String.Format("Do you want to delete Data No.: {0} ?", P1)

            Case eFrage.Prozess_Loeschen
                s = String.Format("Do you want to delete Process No.: {0} ?", P1)

            Case eFrage.Geaendertes_Projekt_Speichern_YNC
                s = "Save changed project?"
                ButtonsToShow = MessageBoxButtons.YesNoCancel

            Case eFrage.Ist_eventuell_Kein_ADbasic_File
                ' Here {0} is the line break and {1} is the file name, so the file name appears on
                ' a line of its own.
                s = String.Format("The file {0}{1}{0}seems not to be an ADbasic file.{0}Do you want to open this file?", vbCr, GetFileName(P1))

            Case eFrage.Ist_eventuell_Kein_TiCoBasic_File
                s = String.Format("The file{0}{1}{0}seems not to be a TiCoBasic file.{0}Do you want to open this file?", vbCr, GetFileName(P1))

            Case eFrage.Alle_Bookmarks_Loeschen
                s = "Do you really want to delete all bookmarks?"

            Case eFrage.ADbasic4_als_ADbasic5_Speichern
                s = "This file was created in a previous version of ADbasic. ADbasic will now convert and save the file to ADbasic 5 file format." & vbCr _
                       & vbCr & "Hint:  You can use 'save as' later on to save the file with ADbasic 4 file format again." _
                       & vbCr & vbCr & "Do you want to convert and save the file to ADbasic 5 file format?"
                ButtonsToShow = MessageBoxButtons.OKCancel

            Case eFrage.HilfeDemo_FalscherProzessor
                s = "The example doesn't fit to the set compiler option >Processor<." & vbCr _
               & "You can use the example anyway if you adapt it accordingly."
                ButtonsToShow = MessageBoxButtons.OKCancel

            Case eFrage.HilfeDemo_FalscheHardware
                s = "The example doesn't fit to the set compiler option >System<." & vbCr _
               & "You can use the example anyway if you adapt it accordingly."
                ButtonsToShow = MessageBoxButtons.OKCancel

        End Select

        ' The caller compares the returned DialogResult with the buttons chosen above.
        Return MessageBox.Show(s, "ADwin help", ButtonsToShow, MessageBoxIcon.Question)

    End Function

#End Region

End Module
