' A tabbed web browser control: each tab is a ClassBrowserButton owning its own WebBrowser, shown
' on the TSBrowser tool strip next to a plus button that adds tabs. doCheck checks one tab,
' unchecks the rest and updates the back and forward buttons, and the toolbar actions then act on
' the checked tab's browser. Every tab's navigation passes through WB_Navigating, which intercepts
' example links, switches to a tab already showing the URL, or sends the page into an empty tab.
' Finished pages get their "#ADwinDir#" link placeholders rewritten, and example code is passed
' out through the OpenInNewEditor event.
Imports System.ComponentModel

Namespace ADbasic6
Public Class ucBrowser

#Region "Initialisiere Browser"
    Public Sub New()
        InitializeComponent()

        ' The renderer and button images are set before any button exists, and the plus button is
        ' created before the first browser tab so that it comes first on the strip.
        TSBrowser.Renderer = New cADwinRendererWebBrowser


        ClassBrowserButton.imageEnabled = ILReiter.Images(0)
        ClassBrowserButton.imageDisabled = ILReiter.Images(1)
        ' Assigned through the renderer type itself, not through the instance set just above.
        cADwinRendererWebBrowser.OverFlowButton = ILReiter.Images(2)


        PlusButton_erzeugen()
        BrowserButton_erzeugen()
    End Sub

#Region "Event's weitergeben"
    Public Event OpenInNewEditor(ByVal owner As Control, ByVal S As String, ByVal Parameter As String)
#End Region


#End Region

#Region "Tastaturbefehle"
    Private Sub PlusButton_erzeugen()
        ' Built with Nothing instead of the browser panel; every loop below recognises it through
        ' isPlusButton and skips it.
        Dim TSB As New ClassBrowserButton(Nothing)
        AddHandler TSB.Click, AddressOf Plus_Click
        TSBrowser.Items.Add(TSB)
    End Sub

    Private Sub Plus_Click(ByVal sender As Object, ByVal e As EventArgs)
        BrowserButton_erzeugen()
    End Sub

    ''' <summary>
    ''' Adds a tab whose browser lives in PBrowser, checks it at once through doCheck so it becomes
    ''' the current tab, then hooks its browser events to this control.
    ''' </summary>
    Public Sub BrowserButton_erzeugen()
        Dim TSB As New ClassBrowserButton(PBrowser)

        TSBrowser.Items.Add(TSB)
        ' The count includes the plus button; doCheck on the next lines recomputes every close box
        ' with the stricter count > 2 rule, so a lone tab ends up without one.
        TSB.enable_Closebox = TSBrowser.Items.Count > 1

        AddHandler TSB.doCheck, AddressOf doCheck
        AddHandler TSB.doClose, AddressOf doClose
        doCheck(TSB)
        AddHandler TSB.Webbrowser.Navigated, AddressOf WB_Navigated
        AddHandler TSB.Webbrowser.Navigating, AddressOf WB_Navigating
        AddHandler TSB.Webbrowser.NewWindow, AddressOf WB_NewWindow

        'Beispiele einfächern
        AddHandler TSB.Webbrowser.DocumentCompleted, AddressOf WB_DocumentCompleted

    End Sub


#Region "Beispiele einfächern"
    ''' <summary>
    ''' Each link whose href contains "#ADwinDir#" has that marker replaced with the directory from
    ''' GetBtlDirectory, given a trailing backslash if it lacks one, so a directory "X" becomes
    ''' "X\". Any exception is swallowed and leaves the remaining links unchanged.
    ''' </summary>
    Private Sub WB_DocumentCompleted(ByVal sender As Object, ByVal e As System.Windows.Forms.WebBrowserDocumentCompletedEventArgs)
        Try
            Dim WB As WebBrowser = CType(sender, WebBrowser)
            Dim oDoc As mshtml.IHTMLDocument2 = CType(WB.Document.DomDocument, mshtml.IHTMLDocument2)
            Dim oLink As mshtml.HTMLAnchorElement
            For Each oLink In oDoc.links
                If CType(oLink, mshtml.DispHTMLAnchorElement).href.IndexOf("#ADwinDir#") > -1 Then
                    Dim BtlDir As String
                    BtlDir = AlreVia.Driver.ADwinSystem.GetBtlDirectory()
                    If BtlDir.EndsWith("\") = False Then BtlDir += "\"
                    ' The replacement is made in the anchor's outerHTML, so the marker is replaced
                    ' wherever it appears in the tag, not only in the href.
                    CType(oLink, mshtml.DispHTMLAnchorElement).outerHTML = CType(oLink, mshtml.DispHTMLAnchorElement).outerHTML.Replace("#ADwinDir#", BtlDir)
                End If
            Next
        Catch ex As Exception

        End Try
    End Sub
#End Region


#End Region

#Region "Container für eine Liste von Buttons, welcher in einer Klasse liegt"

    ''' <summary>
    ''' The first pass checks only the sender and enables close boxes only while more than one tab
    ''' exists besides the plus button. The second pass brings the checked tab out of the overflow
    ''' drop-down by moving it to index 0.
    ''' </summary>
    Sub doCheck(ByVal sender As ClassBrowserButton)
        'disable
        Dim It As ClassBrowserButton
        For Each It In TSBrowser.Items
            If It.isPlusButton Then
                'tue uns nix
            Else
                If It Is sender Then
                    It.Checked = True
                    VorZurueck_einstellen(It)
                Else
                    It.Checked = False
                End If
                It.enable_Closebox = (TSBrowser.Items.Count > 2)
            End If
        Next

        'den inaktiven Vorwärtsbutton einsortieren
        For Each It In TSBrowser.Items
            If It.isPlusButton Then
                'tue uns nix
            Else
                If It.Checked Then
                    If It.IsOnDropDown Then
                        TSBrowser.Items.Remove(It)
                        TSBrowser.Items.Insert(0, It)
                    End If
                    ' The loop ends right after the collection may have been changed, so the
                    ' enumeration never continues over a modified list.
                    Exit Sub
                End If
            End If
        Next
    End Sub

    Private Sub VorZurueck_einstellen(ByVal TSB As ClassBrowserButton)
        Dim Webb As System.Windows.Forms.WebBrowser = TSB.Webbrowser
        TSBZurueck.Enabled = Webb.CanGoBack
        TSBvor.Enabled = Webb.CanGoForward
    End Sub

    ''' <summary>
    ''' Returns the first checked tab, or Nothing; aktueller_Webbrowser and the toolbar handlers
    ''' take it for granted that a tab is checked.
    ''' </summary>
    Function aktueller_Button() As ClassBrowserButton
        Dim It As ClassBrowserButton
        For Each It In TSBrowser.Items
            If It.isPlusButton Then
                'tue uns nix
            Else
                If It.Checked Then Return It
            End If
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' A tab whose browser has never loaded a page (Url is Nothing) is preferred over the checked
    ''' tab, which lets Navigate fill a freshly created tab.
    ''' </summary>
    Function neuer_oder_aktueller_Button() As ClassBrowserButton
        Dim It As ClassBrowserButton
        For Each It In TSBrowser.Items
            If It.isPlusButton Then
                'tue uns nix
            Else
                If It.Webbrowser.Url Is Nothing Then Return It
            End If
        Next
        Return aktueller_Button()
    End Function

    Function aktueller_Webbrowser() As System.Windows.Forms.WebBrowser
        Return aktueller_Button.Webbrowser
    End Function

    ''' <summary>
    ''' With NewWindow, an existing empty tab is reused or a new one is created; either way the
    ''' first empty tab receives the URL, and without NewWindow an empty tab still wins over the
    ''' checked one.
    ''' </summary>
    Sub Navigate(ByVal UrlString As String, ByVal NewWindow As Boolean)
        Dim Erzeugt As Boolean
        Dim TSB As ClassBrowserButton = Nothing
        Erzeugt = False
        If NewWindow Then
            TSB = SucheLeerenBrowser()
            If TSB Is Nothing Then
                BrowserButton_erzeugen()
                Erzeugt = True
            End If
        End If
        TSB = neuer_oder_aktueller_Button()
        TSB.Webbrowser.Navigate(UrlString)
        ' Url is still Nothing until the page has loaded. The new tab is closed when URL_Schon_Offen
        ' has selected the tab that already shows the URL instead.
        If NewWindow Then
            If Erzeugt AndAlso Not TSB.Checked Then
                doClose(TSB)
            End If
        End If
    End Sub

    ''' <summary>
    ''' An unchecked tab is simply detached, disposed and removed, then the close boxes are
    ''' recomputed. A checked tab first hands its check to a neighbour.
    ''' </summary>
    Public Sub doClose(ByVal sender As ClassBrowserButton)
        If sender.Checked = False Then
            sender.Webbrowser.Parent = Nothing
            sender.Webbrowser.Dispose()
            TSBrowser.Items.Remove(sender)
            Dim It As ClassBrowserButton
            For Each It In TSBrowser.Items
                If It.isPlusButton Then
                    'tue uns nix
                Else
                    It.enable_Closebox = (TSBrowser.Items.Count > 2)
                End If
            Next
        Else
            Dim I As Integer = 0
            For Each It As ClassBrowserButton In TSBrowser.Items
                If It.isPlusButton Then
                    'tue uns nix
                Else
                    If It Is sender Then
                        Dim ItLeft As ClassBrowserButton
                        ' The check passes to the right neighbour tab, or to the left one if the
                        ' closed tab is last, before the tab is removed; the plus button is skipped.
                        Dim J As Integer = I + 1
                        If J < TSBrowser.Items.Count AndAlso CType(TSBrowser.Items(J), ClassBrowserButton).isPlusButton Then J += 1
                        If J >= TSBrowser.Items.Count Then J = I - 1
                        If J >= 0 AndAlso CType(TSBrowser.Items(J), ClassBrowserButton).isPlusButton Then J -= 1
                        ItLeft = TSBrowser.Items(J)
                        ' The browser is taken out of its parent before disposing, so the panel no
                        ' longer holds it.
                        It.Webbrowser.Parent = Nothing
                        It.Webbrowser.Dispose()
                        TSBrowser.Items.Remove(It)
                        doCheck(ItLeft)
                        Exit Sub
                    End If
                End If
                I += 1
            Next
        End If
    End Sub
#End Region


#Region "Handling der Events, weil das hier so einfach ist..."
    Public Event Navigated(ByVal sender As Object, ByVal e As System.Windows.Forms.WebBrowserNavigatedEventArgs)
    ''' <summary>
    ''' Back and forward are refreshed for the checked tab whichever browser raised the event, and
    ''' the checked tab is pulled out of the overflow drop-down before the event is passed on.
    ''' </summary>
    Private Sub WB_Navigated(ByVal sender As Object, ByVal e As System.Windows.Forms.WebBrowserNavigatedEventArgs)
        VorZurueck_einstellen(aktueller_Button)

        Dim TSB As ClassBrowserButton = aktueller_Button()
        If TSB.Checked AndAlso TSB.IsOnDropDown Then
            TSBrowser.Items.Remove(TSB)
            TSBrowser.Items.Insert(0, TSB)
        End If
        RaiseEvent Navigated(sender, e)
    End Sub

    Public Event Navigating(ByVal sender As Object, ByVal e As System.Windows.Forms.WebBrowserNavigatingEventArgs)

    Public Function SucheLeerenBrowser() As ClassBrowserButton
        Dim It As ClassBrowserButton
        For Each It In TSBrowser.Items
            If It.isPlusButton Then
                'tue uns nix
            Else
                If It.Webbrowser.Url Is Nothing Then Return It
            End If
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Compares with Uri equality; on a match that tab becomes the checked one, which is how a
    ''' navigation switches to an open page instead of loading it again.
    ''' </summary>
    Public Function URL_Schon_Offen(ByVal URL As System.Uri) As Boolean
        Dim It As ClassBrowserButton
        For Each It In TSBrowser.Items
            If It.isPlusButton Then
                'tue uns nix
            Else
                If Not It.Webbrowser.Url Is Nothing _
                       AndAlso It.Webbrowser.Url = URL Then
                    doCheck(It)
                    Return True
                End If
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' Only called from WB_Navigating after the "#OpenExample" marker was found case-insensitively,
    ''' so LinkStartet is never -1 and LinkName is the marker and everything after it.
    ''' </summary>
    Public Sub OpenExample(ByVal Link As String, ByVal WB As System.Windows.Forms.WebBrowser)
        Dim LinkStartet As Integer = Link.ToUpper.IndexOf("#OpenExample".ToUpper())
        Dim LinkName As String = Link.Substring(LinkStartet)

        Try
            Dim oDoc As mshtml.IHTMLDocument2 = CType(WB.Document.DomDocument, mshtml.IHTMLDocument2)
            Dim oCurrentLink As mshtml.HTMLAnchorElement
            For Each oCurrentLink In oDoc.links
                If CType(oCurrentLink, mshtml.DispHTMLAnchorElement).href.IndexOf(LinkName) > -1 Then
                    '.href, .parentElement and .name properties
                    Dim sParameter As String = CType(oCurrentLink, mshtml.DispHTMLAnchorElement).name
                    Dim result() As String = sParameter.Split(" ")

                    Dim oParentDiv As mshtml.IHTMLElement = CType(oCurrentLink, mshtml.DispHTMLAnchorElement).parentElement
                    Dim bla As Boolean = TypeOf oParentDiv Is mshtml.HTMLDivElementClass
                    ' Climbs from the anchor to the nearest enclosing div, whose class decides
                    ' whether it holds an example.
                    While TypeOf (oParentDiv) Is mshtml.HTMLDivElementClass = False
                        oParentDiv = oParentDiv.parentElement
                    End While

                    '.ClassName on the div
                    Dim oDiv As mshtml.HTMLDivElementClass = CType(oParentDiv, mshtml.HTMLDivElementClass)

                    If oDiv.className = "example" Then
                        Dim S As String = ""

                        ' Only direct PRE children of the div are collected, each followed by a
                        ' new line, so blocks "a" and "b" give "a", newline, "b", newline.
                        Dim SubChild As mshtml.IHTMLDOMNode = oDiv.firstChild
                        While SubChild IsNot Nothing
                            If TypeOf SubChild Is mshtml.HTMLBlockElement Then
                                Dim Block As mshtml.HTMLBlockElement = CType(SubChild, mshtml.HTMLBlockElement)
                                If Block.nodeName = "PRE" Then
                                    Console.WriteLine(Block.innerText)

                                    S &= Block.innerText & vbNewLine
                                End If
                            End If
                            SubChild = SubChild.nextSibling
                        End While

                        ' An example with only blank code raises nothing; the anchor's name is
                        ' passed along as the parameter string.
                        If S.Trim <> "" Then
                            RaiseEvent OpenInNewEditor(Me, S, CType(oCurrentLink, mshtml.DispHTMLAnchorElement).name)
                        End If
                    End If
                End If

            Next
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' The order matters: example links are always cancelled and handled here; otherwise outside
    ''' handlers may cancel first, then a tab already showing the URL is selected instead.
    ''' </summary>
    Private Sub WB_Navigating(ByVal sender As Object, ByVal e As System.Windows.Forms.WebBrowserNavigatingEventArgs)
        If e.Url.ToString.ToUpper.IndexOf("#OpenExample".ToUpper) > -1 Then
            e.Cancel = True

            OpenExample(e.Url.ToString, sender)
        Else
            RaiseEvent Navigating(sender, e)
            If e.Cancel Then Exit Sub
            If URL_Schon_Offen(e.Url) Then e.Cancel = True : Exit Sub

            ' Only a browser that already shows a page sends the link to an empty tab, so a tab's
            ' first load, as started by Navigate, stays in that tab.
            If Not CType(sender, WebBrowser).Url Is Nothing Then
                Dim TSB As ClassBrowserButton = SucheLeerenBrowser()
                If TSB IsNot Nothing Then
                    TSB.Webbrowser.Navigate(e.Url)
                    e.Cancel = True
                End If
            End If
        End If
    End Sub
#End Region

#Region "Tastaturbefehle"
    Private Sub ToolStripButton2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TSBPrint.Click
        aktueller_Webbrowser.ShowPrintDialog()
    End Sub
    Private Sub TSBPrintPrevies_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TSBPrintPrevies.Click
        aktueller_Webbrowser.ShowPrintPreviewDialog()
    End Sub

    Private Sub TSBZurueck_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TSBZurueck.Click
        aktueller_Webbrowser.GoBack()
    End Sub

    Private Sub TSBvor_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TSBvor.Click
        aktueller_Webbrowser.GoForward()
    End Sub

    ''' <summary>
    ''' Raises Syncronize with the checked tab's URL; an empty tab ends the handler without raising
    ''' it.
    ''' </summary>
    Private Sub ToolStripButton1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripButton1.Click
        Dim TSB As ClassBrowserButton
        For Each TSB In TSBrowser.Items
            If TSB.Checked Then
                'Aktuelle URL für  die Syncronisierung holen
                If TSB.Webbrowser.Url Is Nothing Then 'Keine Url da also ist das Blatt leer
                    Exit Sub
                End If

                Dim info As String = TSB.Webbrowser.Url.ToString.Trim
                If info <> "" Then
                    RaiseEvent Syncronize(TSB.Webbrowser.Url)
                End If

            End If
        Next
    End Sub

    Public Event Syncronize(ByVal URL As Uri)

    ''' <summary>
    ''' When the focused element is an anchor whose href starts with "its", the page opens in a tab
    ''' through Navigate and the separate window is cancelled. Any other case, including an
    ''' exception when the focused element is not an anchor, leaves the default new window alone.
    ''' </summary>
    Private Sub WB_NewWindow(ByVal sender As Object, ByVal e As CancelEventArgs)
        Try
            'Aktuelles Element bekommen
            Dim Inhalt As String = CType(CType(CType(sender, WebBrowser).Document.ActiveElement.DomElement, mshtml.HTMLAnchorElement), mshtml.DispHTMLAnchorElement).href.ToString
            If Inhalt.StartsWith("its") Then
                Navigate(Inhalt, True)
                e.Cancel = True
            End If
        Catch ex As Exception

        End Try
    End Sub

    Public Event HelpHistory(ByVal sender As Object)
    ''' <summary>
    ''' The history button and its label are shown or hidden together.
    ''' </summary>
    Public Sub HelpHistoryOnOFF(ByVal [on] As Boolean)
        TSBHelpHistory.Visible = [on]
        TSLAufruf.Visible = [on]
    End Sub

    Private Sub TSBHelpHistory_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TSBHelpHistory.Click
        RaiseEvent HelpHistory(Me)
    End Sub

#End Region

End Class
End Namespace
