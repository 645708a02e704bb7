''' <summary>
''' Hosts a tabbed help browser in which each tab is a ClassBrowserButton on the TSBrowser tool
''' strip that owns a WebBrowser, plus one extra button that only adds tabs. Exactly one tab is kept
''' checked through doCheck, and the toolbar actions (print, back, forward, sync) act on that tab.
''' Navigation requests from the host go through Navigate, while the WebBrowser events routed to the
''' WB_ handlers turn "#OpenExample" links into OpenInNewEditor events, switch to a tab that already
''' shows a URL, and prefer empty tabs for new pages. Loaded pages get their "#ADwinDir#" link
''' placeholders replaced, and Navigating and Navigated are re-raised to the host.
''' </summary>
Public Class ucBrowser
    Inherits System.Windows.Forms.UserControl

    Public Event OpenInNewEditor(ByVal owner As System.Windows.Forms.Control, ByVal S As String, ByVal Parameter As String)
    ''' <summary>
    ''' Holds the last URL string passed to Navigate, even when the navigation is later cancelled or
    ''' redirected to another tab.
    ''' </summary>
    Public Letzte_URL As String = ""


    Public Sub New()

        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()

        TSBrowser.Renderer = New cADwinRendererWebBrowser

        ' The images are assigned through the type name, so they are shared by every browser
        ' button rather than set per instance.
        ClassBrowserButton.imageEnabled = ILReiter.Images(0)
        ClassBrowserButton.imageDisabled = ILReiter.Images(1)

        cADwinRendererWebBrowser.OverFlowButton = ILReiter.Images(2)

        ' The add-tab button is added before the first tab, and it sits to the left of it.
        PlusButton_erzeugen()

        Me.BrowserButton_erzeugen()

        ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.
    End Sub

    Private Sub PlusButton_erzeugen()
        ' Constructed without a browser host; the other methods recognise this button by
        ' isPlusButton and skip it.
        Dim TSB As New ClassBrowserButton(Nothing)

        AddHandler TSB.Click, AddressOf Plus_Click

        TSBrowser.Items.Add(TSB)

    End Sub

    Private Sub Plus_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Me.BrowserButton_erzeugen()
    End Sub

    Public Sub BrowserButton_erzeugen()
        ' Each tab hosts its own WebBrowser inside PBrowser, and the handlers wired below route
        ' all of that browser's events back into this control.
        Dim TSB As New ClassBrowserButton(Me.PBrowser)


        'neuen browserbutton hinzufügen
        TSBrowser.Items.Add(TSB)

        'closebox einschalten 
        TSB.enable_Closebox = TSBrowser.Items.Count > 1


        AddHandler TSB.doCheck, AddressOf Me.doCheck

        AddHandler TSB.doClose, AddressOf Me.doClose

        ' Selects the new tab and recomputes every close box with the add button counted, so the
        ' value set just above is overwritten.
        Me.doCheck(TSB)

        AddHandler TSB.Webbrowser.Navigated, AddressOf WB_Navigated
        AddHandler TSB.Webbrowser.Navigating, AddressOf WB_Navigating
        AddHandler TSB.Webbrowser.NewWindow, AddressOf WB_NewWindow
        AddHandler TSB.Webbrowser.DocumentCompleted, AddressOf WB_DocumentCompleted
    End Sub

    Private Sub WB_DocumentCompleted(ByVal sender As Object, ByVal e As System.Windows.Forms.WebBrowserDocumentCompletedEventArgs)
        Try

            Dim WB As WebBrowser = CType(sender, WebBrowser)
            Dim doc As mshtml.IHTMLDocument2 = WB.Document.DomDocument
            ' Each link's outerHTML is rewritten with the placeholder replaced. For example, a
            ' directory of "X:\dir" becomes "X:\dir\", and "#ADwinDir#a.bas" becomes
            ' "X:\dir\a.bas".
            For Each link As mshtml.HTMLAnchorElement In doc.links
                If link.href.IndexOf("#ADwinDir#") > -1 Then
                    Dim Path As String = AlreVia.Driver.ADwinSystem.GetBtlDirectory
                    If Not Path.EndsWith("\") Then Path = Path & "\"
                    link.outerHTML = link.outerHTML.Replace("#ADwinDir#", Path)

                End If
            Next

        Catch ex As Exception
            ' Any failure, including a document that is not HTML, ends the scan and is only shown
            ' to the user.
            MessageBox.Show(ex.Message, "DocumentComplete")
        End Try
    End Sub

    Sub doCheck(ByVal sender As ClassBrowserButton)
        For Each TS As ClassBrowserButton In TSBrowser.Items
            If TS.isPlusButton Then Continue For
            If TS Is sender Then
                TS.Checked = True
                VorZurueck_einstellen(TS)
            Else
                TS.Checked = False
            End If

            'closebox einschalten 
            TS.enable_Closebox = (TSBrowser.Items.Count > 2)


        Next

        'letzten danach nach vorne setzen
        For Each TS As ClassBrowserButton In TSBrowser.Items
            If TS.isPlusButton Then Continue For

            ' The collection is changed inside the loop, so the Exit For right after it is needed
            ' to stop the enumeration. A checked tab that has been pushed into the overflow menu
            ' is moved to the front so it is visible again.
            If TS.Checked Then
                If TS.IsOnDropDown Then
                    TSBrowser.Items.Remove(TS)
                    TSBrowser.Items.Insert(0, TS)
                End If
                Exit For
            End If
        Next


    End Sub

    Private Sub VorZurueck_einstellen(ByVal TSB As ClassBrowserButton)
        Dim WB As WebBrowser = TSB.Webbrowser
        ' Back and forward follow the given tab's history and must be refreshed after each tab
        ' switch or navigation.
        Me.TSBZurueck.Enabled = WB.CanGoBack
        Me.TSBvor.Enabled = WB.CanGoForward
    End Sub

    ''' <summary>
    ''' liefert den aktuellen Browsertab zurück
    ''' </summary>
    Public Function aktueller_Button() As ClassBrowserButton

        ' Returns the first checked tab, skipping the add button. It returns Nothing when no tab
        ' is checked.
        For Each b As ClassBrowserButton In TSBrowser.Items
            If b.isPlusButton Then Continue For
            If b.Checked Then
                Return b
            End If
        Next b

        Return Nothing
    End Function

    ''' <summary>
    ''' liefert den aktuellen oder neuen Browsertab zurück
    ''' </summary>
    Public Function neuer_oder_aktueller_Button() As ClassBrowserButton

        For Each b As ClassBrowserButton In TSBrowser.Items
            If b.isPlusButton Then Continue For
            ' A tab whose Url is still Nothing has not loaded a page yet, so it is reused before
            ' the current tab.
            If b.Webbrowser.Url Is Nothing Then
                Return b
            End If
        Next b


        Return aktueller_Button()

    End Function


    Public Function aktueller_Webbrowser() As WebBrowser
        Return aktueller_Button.Webbrowser

    End Function

    Public Sub Navigate(ByVal UrlString As String, ByVal NewWindow As Boolean)
        Dim TSB As ClassBrowserButton
        TSB = Nothing

        'In einen neuen Reiter sollen, ist aber noch kein neuer gleich aufzumachen
        Dim zugemacht As Boolean = False

        ' A new-window request first reuses an empty tab. Only if none exists is a tab created,
        ' and zugemacht marks it so it can be discarded below.
        If NewWindow Then
            TSB = Me.SucheLeerenBrowser

            'leeren Browser neu anlegen
            If TSB Is Nothing Then
                Me.BrowserButton_erzeugen()
                zugemacht = True
            End If

            'neuen oder aktuellen Browser suchen
            TSB = Me.neuer_oder_aktueller_Button

        Else
            'aktuellen Browser suchen
            TSB = Me.neuer_oder_aktueller_Button
        End If
        ' This raises Navigating, whose handler may select another tab that already shows this
        ' URL.
        TSB.Webbrowser.Navigate(UrlString)
        Me.Letzte_URL = UrlString

        'ist der Browser leer, dann löschen
        ' Url is still Nothing until the page has loaded. The new tab is closed when URL_Schon_Offen
        ' has selected the tab that already shows the URL instead.
        If NewWindow AndAlso zugemacht Then
            ' Only a tab created in this call is closed. A reused empty tab stays open.
            If Not TSB.Checked Then
                Me.doClose(TSB)
            End If
        End If

    End Sub


    ''' <summary>
    ''' Closing an unselected tab only detaches and disposes its browser. Otherwise the tab to the
    ''' right is selected next, or the one to the left if it was last.
    ''' </summary>
    Public Sub doClose(ByVal sender As ClassBrowserButton)
        If Not sender.Checked Then
            sender.Webbrowser.Parent = Nothing
            sender.Webbrowser.Dispose()
            Me.TSBrowser.Items.Remove(sender)


            'closebox auschalten 
            For Each TS As ClassBrowserButton In Me.TSBrowser.Items
                If TS.isPlusButton Then Continue For
                ' Counts include the add button, so a count above 2 means more than one tab
                ' remains.
                TS.enable_Closebox = (Me.TSBrowser.Items.Count > 2)

            Next
            Exit Sub
        End If

        '===========
        'rechts automatisch auswählen

        Dim TSB As ClassBrowserButton

        Dim index As Integer = 0
        ' The index counts the tabs only: the plus button is no tab.
        Dim Reiter As List(Of ClassBrowserButton) = Me.TSBrowser.Items.Cast(Of ClassBrowserButton).Where(Function(b) Not b.isPlusButton).ToList
        For Each TS As ClassBrowserButton In Reiter
            If TS Is sender Then
                ' For example, with tabs A, B and C, closing B (index 1) selects C, and closing C
                ' (index 2 of 3) selects B.
                If (index + 1 < Reiter.Count) Then
                    TSB = Reiter(index + 1)
                Else
                    TSB = Reiter(index - 1)
                End If

                sender.Webbrowser.Parent = Nothing
                sender.Webbrowser.Dispose()
                Me.TSBrowser.Items.Remove(sender)
                ' doCheck also recomputes the close boxes for the remaining tabs.
                Me.doCheck(TSB)
                Exit Sub
            End If
            index += 1
        Next TS
    End Sub


    Public Event Navigated(ByVal sender As Object, ByVal e As WebBrowserNavigatedEventArgs)

    Private Sub WB_Navigated(ByVal sender As Object, ByVal e As System.Windows.Forms.WebBrowserNavigatedEventArgs)
        ' Uses the checked tab rather than sender, so a load finishing in a background tab
        ' refreshes the buttons of the visible one.
        VorZurueck_einstellen(Me.aktueller_Button)

        'rechts automatisch auswählen
        Dim TSB As ClassBrowserButton = Me.aktueller_Button
        If TSB.Checked Then
            If TSB.IsOnDropDown Then
                Me.TSBrowser.Items.Remove(TSB)
                Me.TSBrowser.Items.Insert(0, TSB)
            End If
        End If

        RaiseEvent Navigated(sender, e)
    End Sub

    Public Event Navigating(ByVal sender As Object, ByVal e As WebBrowserNavigatingEventArgs)

    Public Function SucheLeerenBrowser() As ClassBrowserButton

        For Each b As ClassBrowserButton In Me.TSBrowser.Items
            If b.isPlusButton Then Continue For

            ' A Url of Nothing marks a tab that was never navigated or whose first page has not
            ' finished loading.
            If b.Webbrowser.Url Is Nothing Then
                Return b
            End If
        Next b

        Return Nothing

    End Function


    Public Function URL_Schon_Offen(ByVal URL As Uri) As Boolean

        For Each b As ClassBrowserButton In Me.TSBrowser.Items
            If b.isPlusButton Then Continue For


            'schon offen? 
            If b.Webbrowser.Url IsNot Nothing Then
                ' Compares with the Uri equality operator. A match also selects that tab as a side
                ' effect, which callers rely on to switch tabs.
                If b.Webbrowser.Url = URL Then
                    Me.doCheck(b)
                    Return True

                End If
            End If
        Next b

        Return False
    End Function


    Public Sub OpenExample(ByVal Link As String, ByVal WB As WebBrowser)

        Dim Pos As Integer = Link.ToUpper.IndexOf("#OpenExample".ToUpper)
        ' LinkName is the link text from the marker onward, found case-insensitively, and it is
        ' used to find the clicked anchor in the page.
        Dim LinkName As String = Link.Substring(Pos)

        Try

            Dim doc As mshtml.IHTMLDocument2 = WB.Document.DomDocument

            For Each anchor As mshtml.HTMLAnchorElement In doc.links

                If anchor.href.IndexOf(LinkName) > -1 Then
                    Dim [ParamArray]() As String = anchor.name.Split(" "c)

                    Dim links As mshtml.IHTMLElement = anchor.parentElement

                    ' Walks up from the anchor until the COM wrapper's type name shows a div. The
                    ' search goes up until such a div is found.
                    While Not links.ToString.IndexOf("HTMLDivElement") > -1
                        links = links.parentElement
                    End While
                    Dim n As mshtml.HTMLDivElement = links

                    ' Only divs with class "example" are read. Each direct child PRE block adds
                    ' its text plus a line break, so the example's blocks are joined in page
                    ' order.
                    If n.className = "example" Then
                        Dim code As String = ""
                        Dim xNode As mshtml.IHTMLDOMNode = n.firstChild

                        While xNode IsNot Nothing
                            If TypeOf xNode Is mshtml.HTMLBlockElement Then
                                Dim block As mshtml.HTMLBlockElement = CType(xNode, mshtml.HTMLBlockElement)
                                If block.nodeName = "PRE" Then
                                    Console.WriteLine(block.innerText)

                                    code &= block.innerText & vbCrLf

                                End If
                            End If
                            xNode = xNode.nextSibling
                        End While

                        If code.Trim <> "" Then
                            ' The anchor's name is passed as Parameter, and every anchor that
                            ' matches raises its own event when its code is not blank.
                            RaiseEvent OpenInNewEditor(Me, code, anchor.name)
                        End If

                    End If
                End If
            Next
        Catch ex As Exception
            MessageBox.Show(ex.Message & vbCrLf & ex.StackTrace, "Exception")
        End Try
    End Sub

    Private Sub WB_Navigating(ByVal sender As Object, ByVal e As WebBrowserNavigatingEventArgs)


        ' Example links never navigate. They are cancelled and handed to OpenExample with the page
        ' they were clicked in.
        If e.Url.ToString.ToUpper.IndexOf("#OpenExample".ToUpper) > -1 Then
            e.Cancel = True
            Me.OpenExample(e.Url.ToString, CType(sender, WebBrowser))
            Exit Sub
        End If

        ' Host handlers run first and may cancel; the tab logic below applies only if they did
        ' not.
        RaiseEvent Navigating(sender, e)

        'Wenn Eventhandler nicht gecanceld ist,
        'muss geprüft werden ob, URL
        '   schon vorhanden ist
        '   aber auch, ob freier Tab da ist


        If Not e.Cancel Then
            ' A URL already open in any tab just switches to that tab.
            If URL_Schon_Offen(e.Url) Then
                e.Cancel = True
                Exit Sub
            End If
            ' A browser that already shows a page sends the link to an empty tab if one exists.
            ' Otherwise, and on a browser's first load, navigation continues in the sender.
            If CType(sender, WebBrowser).Url IsNot Nothing Then
                Dim TSB As ClassBrowserButton = Me.SucheLeerenBrowser

                If TSB IsNot Nothing Then
                    TSB.Webbrowser.Navigate(e.Url)
                    e.Cancel = True
                Else
                    'Hier in einen neuen Reiter
                End If
            Else
                'erster Start 
            End If
        Else
            'cancel durch anderen Eventhandler

        End If
    End Sub

    Private Sub TSBPrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TSBPrint.Click
        Me.aktueller_Webbrowser.ShowPrintDialog()
    End Sub

    Private Sub TSBPrintPrevies_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TSBPrintPrevies.Click
        Me.aktueller_Webbrowser.ShowPrintPreviewDialog()
    End Sub

    Private Sub TSBZurueck_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TSBZurueck.Click
        Me.aktueller_Webbrowser.GoBack()
    End Sub

    Private Sub TSBvor_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TSBvor.Click
        Me.aktueller_Webbrowser.GoForward()
    End Sub


    Private Sub ToolStripButton1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripButton1.Click
        For Each b As ClassBrowserButton In TSBrowser.Items
            ' Only the checked tab is synchronised, and nothing is raised while it has no URL.
            If b.Checked Then

                If b.Webbrowser.Url Is Nothing Then Exit Sub
                If b.Webbrowser.Url.ToString.Trim <> "" Then
                    RaiseEvent Syncronize(b.Webbrowser.Url)
                End If
            End If
        Next b
    End Sub

    Public Event Syncronize(ByVal URL As Uri)

    Private Sub WB_NewWindow(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs)
        Try
            Dim WB As WebBrowser = CType(sender, WebBrowser)
            ' The link comes from the page's focused element. If that is not an anchor, the cast
            ' throws and the exception is swallowed, so the new window opens unchanged.
            Dim Link As String = CType(WB.Document.ActiveElement.DomElement, mshtml.HTMLAnchorElement).href.ToString

            ' Only links starting with "its" are opened in a tab of this control instead of a
            ' separate window.
            If Link.StartsWith("its") Then
                Me.Navigate(Link, True)
                e.Cancel = True
            End If

        Catch ex As Exception

        End Try
    End Sub

    Public Event HelpHistory(ByVal sender As Object)

    Public Sub HelpHistoryOnOFF(ByVal [on] As Boolean)

        ' Shows or hides the help-history button together with the TSLAufruf label.
        Me.TSBHelpHistory.Visible = [on]
        Me.TSLAufruf.Visible = [on]

    End Sub

    Private Sub TSBHelpHistory_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TSBHelpHistory.Click
        RaiseEvent HelpHistory(Me)
    End Sub
End Class
