' A tab control with one WebBrowser per tab, each showing an index page from the current help
' file. Each tab's allowed pages are registered in Eintraege. When a browser tries to open a page
' that is not registered, the navigation is cancelled and passed to the host through doNavigate.
' Pages whose names start with "ica" open in a single shared FPinbelegung window. Init must run
' after Aktuelle_Hilfedatei is set, because that file name decides both the language and the set
' of tabs.
Imports System.ComponentModel

Namespace ADbasic6
Public Class ucBefehle

    ''' <summary>
    ''' Loads only Seite1, but registers up to three pages against the same tab and browser; an
    ''' empty Seite2 or Seite3 is skipped.
    ''' </summary>
    Public Sub Tab_Anlegen(ByVal Titel As String, ByVal Seite1 As String, ByVal Seite2 As String, ByVal Seite3 As String)
        Dim tp As New TabPage(Titel)
        Dim WB As New WebBrowser()
        WB.Parent = tp
        WB.Dock = DockStyle.Fill
        TC.TabPages.Add(tp)
        WB.Navigate(Webaufruf_zusammenbauen(Seite1))
        AddHandler WB.Navigating, AddressOf WB_Navigating
        AddHandler WB.NewWindow, AddressOf WB_NewWindow
        Eintraege.Add(New cEintrag(tp, Seite1, WB))
        If Seite2 <> "" Then Eintraege.Add(New cEintrag(tp, Seite2, WB))
        If Seite3 <> "" Then Eintraege.Add(New cEintrag(tp, Seite3, WB))
    End Sub

    Public Event doNavigate(ByVal UrlString As String, ByVal NewWindow As Boolean)
    Private Pfad As String

    Private FPinout As FPinbelegung = Nothing

    ''' <summary>
    ''' Pages starting with "fzc" always pass; other names are compared case-insensitively with the
    ''' registered pages.
    ''' </summary>
    Private Function Seite_Suchen(ByVal Seite As String) As Boolean

        If Seite.StartsWith("fzc") Then Return True
        For Each Eintrag As cEintrag In Eintraege
            If Eintrag.Seite.ToUpper = Seite.ToUpper Then
                Return True
            End If
        Next

        Return False
    End Function

    ''' <summary>
    ''' Pin pages are cancelled here and shown in the separate window. Any other unregistered page
    ''' is cancelled and raised with NewWindow False, leaving the host to open it.
    ''' </summary>
    Private Sub WB_Navigating(ByVal sender As Object, ByVal e As System.Windows.Forms.WebBrowserNavigatingEventArgs)
        If e.Url Is Nothing Then Exit Sub

        Dim Seite As String = Seite_Extrahieren(e.Url)
        If Pinbelegung(e.Url) Then
            e.Cancel = True
            Exit Sub
        End If

        If Not Seite_Suchen(Seite) Then
            e.Cancel = True
            RaiseEvent doNavigate(e.Url.ToString, False)
        End If
    End Sub

    Private Sub WB_NewWindow(ByVal sender As Object, ByVal e As CancelEventArgs)
        Try

            ' The link is read from the focused anchor element; if that fails, for example because
            ' the element is not an anchor, the exception is swallowed and the new window is left
            ' as it is.
            Dim Link As String = CType(CType(sender, WebBrowser).Document.ActiveElement.DomElement, mshtml.HTMLAnchorElement).href.ToString()

            If Link.StartsWith("its") Then
                e.Cancel = True
                Dim url As New System.Uri(Link)
                Dim Seite As String = Seite_Extrahieren(url)
                If Pinbelegung(url) Then Exit Sub

                If Not Seite_Suchen(Seite) Then
                    e.Cancel = True
                    RaiseEvent doNavigate(url.ToString, True)
                End If
            End If

        Catch ex As Exception
        End Try
    End Sub


    Public Sub Init()
        Dim HD As String = Aktuelle_Hilfedatei
        Dim Ending As String
        ' Any help file name containing "GER" (in any case) selects German pages; every other name
        ' selects English.
        If HD.ToUpper.IndexOf("GER") > -1 Then
            Ending = "ger.htm"
        Else
            Ending = "eng.htm"
        End If
        ' Disposing the pages also disposes their browsers. The loop runs backwards because
        ' disposing a page can remove it from the collection.
        For i As Integer = TC.TabPages.Count - 1 To 0 Step -1
            TC.TabPages(i).Dispose()
        Next
        TC.TabPages.Clear()
        Eintraege.Clear()

        If HD.ToUpper.StartsWith("ADBASIC") Then
            Tab_Anlegen("Gold", "ADbasic_Gold-Alpha_" & Ending, "ADbasic_Gold-Thema_" & Ending, "")
            Tab_Anlegen("Gold II", "ADbasic_Gold2-Alpha_" & Ending, "ADbasic_Gold2-Thema_" & Ending, "")
            Tab_Anlegen("Pro I / II", "ADbasic_Pro-Alpha_" & Ending, "ADbasic_Pro-Thema_" & Ending, "ADbasic_Pro-ModulUebers_" & Ending)
            Tab_Anlegen("L16", "ADbasic_L16-Alpha_" & Ending, "ADbasic_L16-Thema_" & Ending, "")
        Else
            Tab_Anlegen("Gold II", "TiCoBasic_Gold2-Alpha_" & Ending, "TiCoBasic_Gold2-Thema_" & Ending, "")
            Tab_Anlegen("Pro", "TiCoBasic_Pro-Alpha_" & Ending, "TiCoBasic_Pro-Thema_" & Ending, "TiCobasic_Pro-ModulUebers_" & Ending)
        End If

        TC.setDoubleBufferTrue()


    End Sub


    ''' <summary>
    ''' Links one registered page name to the tab and browser that display it.
    ''' </summary>
    Public Class cEintrag
        Public TabPage As TabPage
        Public Seite As String
        Public WB As WebBrowser

        Public Sub Navigate()
            WB.Navigate(Webaufruf_zusammenbauen(Seite))
        End Sub
        Public Sub New(ByVal TabPage As TabPage, ByVal Seite As String, ByVal WB As WebBrowser)
            Me.TabPage = TabPage
            Me.Seite = Seite
            Me.WB = WB
        End Sub
    End Class
    Private Eintraege As New List(Of cEintrag)

    Public Function Syncronisiere(ByVal Datei As String) As Boolean
        Dim Tab As String = ""

        ' Katze has no tab, so the method returns at once. An unmapped system leaves Tab empty, so
        ' only the second pass, over all tabs, can match.
        If IPC_ADwinSystem = IPC_ADwinHelp.IPC_ADwinHelp.eADwinSystem.Katze Then Return False
        If IPC_ADwinSystem = IPC_ADwinHelp.IPC_ADwinHelp.eADwinSystem.GoldI Then
            Tab = "Gold"
        ElseIf IPC_ADwinSystem = IPC_ADwinHelp.IPC_ADwinHelp.eADwinSystem.L16 Then
            Tab = "L16"
        ElseIf IPC_ADwinSystem = IPC_ADwinHelp.IPC_ADwinHelp.eADwinSystem.ProI Then
            Tab = "Pro I / II"
        ElseIf IPC_ADwinSystem = IPC_ADwinHelp.IPC_ADwinHelp.eADwinSystem.GoldII Then
            Tab = "Gold II"
        End If


        ' The tab for the current system is searched first, e.g. GoldII searches "Gold II" before
        ' all the others.
        For Each Eintrag As cEintrag In Eintraege
            If Eintrag.TabPage.Text = Tab Then
                If Eintrag.WB.DocumentText.IndexOf(Datei) >= 0 Then
                    TC.SelectedTab = Eintrag.TabPage
                    Return True
                End If
            End If
        Next

        For Each Eintrag As cEintrag In Eintraege
            If Eintrag.WB.DocumentText.IndexOf(Datei) >= 0 Then
                TC.SelectedTab = Eintrag.TabPage
                Return True
            End If
        Next

        Return False
    End Function


    Public Function Seite_aufrufen(ByVal Seite As String) As Boolean

        ' "fzc" pages load in the first tab whose title starts with "Pro"; if there is no such
        ' tab, the ordinary lookup below runs.
        If Seite.StartsWith("fzc") Then
            For Each Eintrag As cEintrag In Eintraege
                If Eintrag.TabPage.Text.StartsWith("Pro") Then
                    TC.SelectedTab = Eintrag.TabPage
                    Eintrag.WB.Navigate(Webaufruf_zusammenbauen(Seite))
                    Return True
                End If
            Next
        End If

        For Each Eintrag As cEintrag In Eintraege
            If Eintrag.Seite.ToUpper = Seite.ToUpper Then
                TC.SelectedTab = Eintrag.TabPage
                Eintrag.Navigate()
                Return True
            End If
        Next
        Return False
    End Function

    Public Function Pinbelegung(ByVal Url As System.Uri) As Boolean
        Dim Seite As String = Seite_Extrahieren(Url)
        ' The pin window is created on first use and reused afterwards; a True result tells the
        ' caller the navigation has been handled.
        If Seite.StartsWith("ica") Then
            If FPinout Is Nothing Then FPinout = New FPinbelegung()
            FPinout.Anzeigen(Url, Me.FindForm)
            Return True
        End If
        Return False
    End Function


End Class
End Namespace
