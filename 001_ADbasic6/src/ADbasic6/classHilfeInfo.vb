' Builds, saves and loads a help-info index stored as XML in a .chmi file next to a compiled help
' file, and looks up topic files by context ID or name. Infos_Erzeugen runs four generator classes
' in a fixed order: entry points from m2rhids.h and .hha, a full-text search index from the
' folder's HTML pages, keywords from .hhk, and contents from .hhc. Each generator does its work in
' its constructor and fills one list of a shared cInfos instance. Generators report progress and
' problems through cInfos events, which this class shows in an FHilfeInfo window and passes back
' as a cancel flag. A stage that leaves its list empty stops the chain, and nothing is saved.
Imports System.IO
Imports System.Xml.Serialization


Namespace ADbasic6

Public Class classHilfeInfo



    ' Infos start
    Private Pfad As String
    ''' <summary>
    ''' Cancel flag for one build. The progress handler sets it from the window's cancel state, and
    ''' Infos_Erzeugen reads it between stages.
    ''' </summary>
    Private Abbruch As Boolean

    ''' <summary>
    ''' Cache key for Infodatei_Laden. It is empty until a file has been loaded, and again after a
    ''' build.
    ''' </summary>
    Public Hilfedatei As String = ""

    ''' <summary>
    ''' Progress window, created anew by each build. While it is Nothing, for example before the
    ''' first build, both event handlers do nothing.
    ''' </summary>
    Private FormHilfeInfo As FHilfeInfo


    ''' <summary>
    ''' Returns the file of the first entry with this ID, or "" when there is none. Entries that
    ''' came only from the .hha file carry ID 0, so a lookup of 0 can match any of them. Infos must
    ''' already be loaded or built, or the loop fails on Nothing.
    ''' </summary>
    Function Suche_Einsprung(ByVal ID As Integer) As String
        For Each C In Infos.EinsprungInfo
            If C.ID = ID Then
                Return C.Datei
            End If
        Next
        Return ""
    End Function


    Function Suche_Einsprung(ByVal Name As String) As String
        ' cEinsprungInfo stores its names in lower case, so lowering the argument makes the lookup
        ' case-insensitive; for example "IDH_Start" and "idh_start" find the same entry.
        Name = Name.ToLower
        For Each C In Infos.EinsprungInfo
            If C.Name = Name Then
                Return C.Datei
            End If
        Next
        Return ""

    End Function


    ''' <summary>
    ''' Declared WithEvents so that assigning a new cInfos connects the two handlers below to it.
    ''' </summary>
    Public WithEvents Infos As cInfos

    ''' <summary>
    ''' Abbruch is ByRef on the event, so setting it here reaches the generator's own variable
    ''' through RaiseEvent. DoEvents lets the window process its cancel button between steps.
    ''' </summary>
    Private Sub Erzeugungsfortschritt(ByVal Text As String, ByRef Abbruch As Boolean) Handles Infos.Erzeugungsfortschritt
        If FormHilfeInfo Is Nothing Then Exit Sub
        FormHilfeInfo.LInfo.Text = Text
        System.Windows.Forms.Application.DoEvents()
        If FormHilfeInfo.Abbruch Then
            ' Also set on the field, so that Infos_Erzeugen skips the remaining stages even when a
            ' generator ignores the flag it gets back.
            Me.Abbruch = True
            Abbruch = True
        End If
    End Sub

    ''' <summary>
    ''' Appends each reported problem as one line. After a successful build, Infos_Erzeugen writes
    ''' the collected text to the .log file.
    ''' </summary>
    Private Sub Fehlerausgabe(ByVal Text As String) Handles Infos.Fehlerausgabe
        If FormHilfeInfo Is Nothing Then Exit Sub
        With FormHilfeInfo.TBInfo
            .Text += Text & ControlChars.CrLf
            System.Windows.Forms.Application.DoEvents()
        End With
    End Sub



    ''' <summary>
    ''' Datei is the .chmi target path. The other source files are found from it: the HTML pages in
    ''' its folder, and .hha, .hhk and .hhc by changing its extension. Returns False after a cancel
    ''' or when any stage produced nothing.
    ''' </summary>
    Private Function Infos_Erzeugen(ByVal Datei As String) As Boolean
        FormHilfeInfo = New FHilfeInfo
        FormHilfeInfo.Show()

        Abbruch = False

        Dim Pfad As String = IO.Path.GetDirectoryName(Datei)

        ' Assigning the WithEvents field connects the handlers to the new instance. The generators
        ' do all their work in their constructors. The loaded file's data is gone, so its cache key
        ' goes too.
        Infos = New cInfos
        Hilfedatei = ""

        Dim EinsprungInfo As New cEinsprungErzeugung(Datei, Infos)
        ' The count checks catch stages that failed without a cancel. cEinsprungErzeugung, for
        ' example, clears its list on any error.
        If Infos.EinsprungInfo.Count = 0 Then
            Abbruch = True
        End If
        If Not Abbruch Then
            Dim SuchInfo As New cSuchindexErzeugung(Pfad, Infos)
            If Infos.SuchInfos.Count = 0 Then
                Abbruch = True
            End If

        End If
        If Not Abbruch Then
            Dim IndexInfo As New cIndexErzeugung(Datei, Infos)
            If Infos.IndexInfos.Count = 0 Then
                Abbruch = True
            End If
        End If
        If Not Abbruch Then
            Dim InhaltInfo As New cInhaltErzeugung(Datei, Infos)
            If Infos.Inhaltinfos.Count = 0 Then
                Abbruch = True
            End If
        End If
        If Not Abbruch Then
            ' Saving happens only when all four lists are non-empty and no cancel occurred. An
            ' aborted build leaves partial data in Infos but writes no file.
            Speichern(Datei, Infos)
        End If

        FormHilfeInfo.Hide()
        If Abbruch Then
            MessageBox.Show("Die Erzeugung der Indexdatei wurde abgbrochen" _
                            , "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        End If
        ' The old log is always removed, and a new one is written only when problems were
        ' reported. A clean build therefore leaves no .log behind.
        Dim LogDatei As String = IO.Path.ChangeExtension(Datei, ".log")
        If File.Exists(LogDatei) Then
            File.Delete(LogDatei)
        End If
        If FormHilfeInfo.TBInfo.Text.Trim <> "" Then
            File.WriteAllText(LogDatei, FormHilfeInfo.TBInfo.Text)
        End If
        Return True

    End Function

    ''' <summary>
    ''' Replaces the caller's cInfos with a freshly deserialized instance through the ByRef
    ''' parameter.
    ''' </summary>
    Private Sub Laden(ByVal Dateiname As String, ByRef Z As cInfos)
        Dim x As Stream = New FileStream(Dateiname, FileMode.Open)
        Dim s As New XmlSerializer(GetType(cInfos))
        Z = CType(s.Deserialize(x), cInfos)
        x.Close()
    End Sub

    ''' <summary>
    ''' XmlSerializer writes the public fields of cInfos and its nested lists. This is why every
    ''' nested class keeps a public parameterless constructor, which the serializer needs to read
    ''' the file back.
    ''' </summary>
    Private Sub Speichern(ByVal Dateiname As String, ByRef Z As cInfos)
        Dim x As New StreamWriter(Dateiname)
        Dim s As New XmlSerializer(Z.GetType)
        s.Serialize(x, Z)
        x.Close()
    End Sub


    ' Infos end




    Private Sub Info_Dateien_erzeugenxx(ByVal Pfad As String)

        With FormHilfeInfo
        End With

        ' With a three-letter extension pattern, Directory.GetFiles also returns files whose
        ' extension only begins with it, such as .chmi. The extension test on the next line keeps
        ' only real .chm files.
        For Each Datei In IO.Directory.GetFiles(Pfad, "*.chm")
            If IO.Path.GetExtension(Datei) = ".chm" Then
                Datei = IO.Path.ChangeExtension(Datei, ".chmi")
                If File.Exists(Datei) Then
                    Dim x As New FileInfo(Datei)
                    ' A .chmi below 1000 bytes is deleted here and then treated as missing, so the
                    ' user is asked whether to rebuild it.
                    If x.Length < 1000 Then
                        File.Delete(Datei)
                    End If
                End If

                If Not File.Exists(Datei) Then
                    Dim X1 = MessageBox.Show("Die Indexdatei > " & Path.GetFileName(Datei) _
                              & " < ist nicht vorhanden!" & ControlChars.CrLf & "Neu erzeugen?", "Fehler", MessageBoxButtons.YesNo _
                              , MessageBoxIcon.Question)
                    If X1 = Windows.Forms.DialogResult.Yes Then
                        If Not Infos_Erzeugen(Datei) Then
                            If File.Exists(Datei) Then
                                File.Delete(Datei)
                            End If
                        End If
                    End If
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Always rebuilds, and first deletes any existing .chmi. A failed build removes whatever file
    ''' was left, so a .chmi exists only after a complete build.
    ''' </summary>
    Public Sub InfoDatei_erzeugen(ByVal CHMDatei As String)
        Dim Pfad As String = IO.Path.GetDirectoryName(CHMDatei)
        If File.Exists(CHMDatei) Then
            CHMDatei = IO.Path.ChangeExtension(CHMDatei, ".chmi")
            If File.Exists(CHMDatei) Then
                File.Delete(CHMDatei)
            End If
            If Not Infos_Erzeugen(CHMDatei) Then
                If File.Exists(CHMDatei) Then
                    File.Delete(CHMDatei)
                End If
            End If
        Else
            MessageBox.Show("Die CHM-Datei existeirt nicht!" & ControlChars.CrLf & CHMDatei, "Fehler", MessageBoxButtons.OK _
                            , MessageBoxIcon.Error)
        End If
    End Sub


    ''' <summary>
    ''' Returns True without reading when this help file is already loaded. Hilfedatei is set only
    ''' by a successful load, and a build clears it. Without a .chmi, Infos stays unchanged.
    ''' </summary>
    Public Function Infodatei_Laden(ByVal Hilfedatei As String) As Boolean
        If Hilfedatei = Me.Hilfedatei Then
            Return True
        End If
        ' The index sits beside the help file with the same base name; for example "hilfe.chm"
        ' gives "hilfe.chmi".
        Dim InfoDatei As String = IO.Path.ChangeExtension(Hilfedatei, ".chmi")

        If IO.File.Exists(InfoDatei) Then
            Laden(InfoDatei, Infos)
            Me.Hilfedatei = Hilfedatei
            Return True
        Else
            Return False
        End If

    End Function


#Region "********** Klasse cInfos"
    ''' <summary>
    ''' Shared result of one build, and also the type that is serialized. Events can only be raised
    ''' from inside their declaring class, so the generators call the two _ausloesen methods to
    ''' report through this instance.
    ''' </summary>
    Public Class cInfos

        Public SuchInfos As New List(Of cSuchInfo)
        Public IndexInfos As New List(Of cIndexInfo)
        Public Inhaltinfos As New List(Of cInhaltInfo)
        Public EinsprungInfo As New List(Of cEinsprungInfo)

        Public Sub Erzeugungsfortschritt_ausloesen(ByVal Text As String, ByRef Abbruch As Boolean)
            RaiseEvent Erzeugungsfortschritt(Text, Abbruch)
        End Sub
        Public Event Erzeugungsfortschritt(ByVal Text As String, ByRef Abbruch As Boolean)


        Public Sub Fehlerausgabe_ausloesen(ByVal Text As String)
            RaiseEvent Fehlerausgabe(Text)
        End Sub
        Public Event Fehlerausgabe(ByVal Text As String)

#Region "Klasse SuchInfo"
        ''' <summary>
        ''' One search-index entry per HTML page: the page's file name without its folder, the page
        ''' title, and the cleaned word list from Text_breinigen.
        ''' </summary>
        Public Class cSuchInfo
            Public HTMLDatei As String
            Public Titel As String
            Public Woerter As String

            Public Sub New(ByVal HTMLDatei As String, ByVal Titel As String, ByVal Woerter As String)
                Me.HTMLDatei = HTMLDatei
                Me.Titel = Titel
                Me.Woerter = Woerter
            End Sub
            Public Sub New()

            End Sub

            ''' <summary>
            ''' Lists that display these entries show the title.
            ''' </summary>
            Public Overrides Function ToString() As String
                Return Titel
            End Function
        End Class
#End Region

#Region "Klasse Index"
        ''' <summary>
        ''' One keyword from the .hhk file. Ebene is its &lt;ul&gt; nesting depth, which starts at 1
        ''' for the outermost list.
        ''' </summary>
        Public Class cIndexInfo
            Public Titel As String
            Public Datei As String
            Public Ebene As Integer

            Public Sub New(ByVal Titel As String, ByVal Datei As String, ByVal Ebene As Integer)
                Me.Titel = Titel
                Me.Datei = Datei
                Me.Ebene = Ebene
            End Sub

            Public Overrides Function ToString() As String
                ' Indents two blanks per level below 1; for example Ebene 3 gives four blanks
                ' before the title. The value of Ebene must be at least 1.
                Dim sp As String = New String(" "c, (Ebene - 1) * 2)
                Return (sp & Titel)
            End Function

            Public Sub New()
            End Sub
        End Class
#End Region


#Region "Klasse cInhaltInfo"
        ''' <summary>
        ''' One table-of-contents node from the .hhc file. Its Ebene counts from 0 for the outermost
        ''' list.
        ''' </summary>
        Public Class cInhaltInfo
            Public Titel As String
            Public Datei As String
            Public Ebene As Integer
            Public Sub New(ByVal Titel As String, ByVal Pfad As String, ByVal Ebene As Integer)
                Me.Titel = Titel
                Me.Datei = Pfad
                Me.Ebene = Ebene
            End Sub

            Public Sub New()
            End Sub
        End Class
#End Region

#Region "Klasse cEinsprungInfo"
        ''' <summary>
        ''' Maps a context name and a numeric ID to a topic file. Either side may be missing:
        ''' .hha-only entries have ID 0, and header-only entries keep Datei "".
        ''' </summary>
        Public Class cEinsprungInfo
            Public Name As String
            Public ID As Integer
            Public Datei As String

            Public Sub New(ByVal Name As String, ByVal ID As Integer, ByVal Datei As String)
                ' Lower-casing here is what Suche_Einsprung(Name) and the .hha matching depend on.
                Me.Name = Name.ToLower
                Me.Datei = Datei
                Me.ID = ID
            End Sub

            Public Sub New()
            End Sub


        End Class
#End Region

    End Class
#End Region

#Region "********** Klasse  cSuchindexErzeugung"
    ''' <summary>
    ''' Loads each HTML page into a hidden WebBrowser, waits for DocumentCompleted, and then reads
    ''' the links and body text from its DOM. Datei and Fertig pass the current file and the
    ''' finished state between the loading loop and the event handler.
    ''' </summary>
    Public Class cSuchindexErzeugung

        Private Info As cInfos

        ''' <summary>
        ''' Created per instance and never shown. It is used only to parse the pages.
        ''' </summary>
        Private WithEvents WB As New System.Windows.Forms.WebBrowser

        ''' <summary>
        ''' Set by the DocumentCompleted handler and polled by the loop in Suchindex_erzeugen.
        ''' </summary>
        Private Fertig As Boolean
        Private Datei As String
        Private Dateiname As String

        ''' <summary>
        ''' All pages in the folder. Link targets are checked against this list.
        ''' </summary>
        Private Dateien() As String

        ' ersetzt überflüssige Zeichen (nicht Buchstabe oder Zahl) durch ein Blank
        Private Function Text_breinigen(ByVal s As String) As String

            Dim i As Integer
            ' In VB, comparing a string with Nothing is true both for Nothing and for "".
            If s = Nothing Then Return ""

            ' ein Zeichen mit 173 
            s = s.Replace(Chr(173), "")

            ' Letters, digits, underscore, umlauts and hyphens survive; any other character
            ' becomes a blank, so punctuation splits words.
            Dim re As New System.Text.RegularExpressions.Regex("[^\wäüöÄÜÖ-]")
            Dim s1 = re.Replace(s, " ")

            Dim Worte As New List(Of String)
            For Each x In s1.Split(New Char() {" "c})
                Worte.Add(x)
            Next

            ' Duplicates are removed only when the sort places them next to each other. The
            ' comparison ignores case, so only one spelling of "Wert"/"wert" is kept.
            Worte.Sort()

            If Worte.Count = 0 Then Return ""

            i = 0
            While i < Worte.Count - 1
                If Worte(i).ToUpper = Worte(i + 1).ToUpper Then
                    Worte.RemoveAt(i + 1)
                Else
                    i += 1
                End If

            End While

            ' Drops empty pieces from repeated blanks and one-character words. The result starts
            ' with a blank and has a blank after each word. For example "Wert, wert 5" gives "
            ' Wert " or " wert ", and the "5" and the empty piece are discarded.
            Dim Z As New Text.StringBuilder
            Z.Append(" ")
            For Each w In Worte
                If w.Length > 1 Then Z.Append(w & " ")
            Next
            Return Z.ToString
        End Function

        Private Sub IndexDocumentCompleted(ByVal sender As System.Object, ByVal e As System.Windows.Forms.WebBrowserDocumentCompletedEventArgs) Handles WB.DocumentCompleted
            Try
                With WB
                    Dim hd As mshtml.IHTMLDocument2
                    ' The MSHTML DOM of the loaded page. A text range over the body yields its
                    ' rendered text without tags.
                    hd = .Document.DomDocument

                    Dim hel As mshtml.IHTMLBodyElement

                    hel = CType(hd.body, mshtml.IHTMLBodyElement)
                    Dim b As mshtml.IHTMLTxtRange = hel.createTextRange()
                    Try
                        For Each h As mshtml.HTMLAnchorElement In hd.links
                            ' Only links into local files are checked.
                            If h.href.StartsWith("file") Then
                                Dim gefunden As Boolean = False
                                Dim Link As String
                                If h.hash IsNot Nothing Then
                                    ' The code treats nameProp as the file part including the
                                    ' anchor and cuts the hash off; for example "seite.html#teil"
                                    ' minus "#teil" leaves "seite.html".
                                    Link = h.nameProp.Substring(0, h.nameProp.Length - h.hash.Length)
                                Else
                                    Link = h.nameProp
                                End If
                                If Link = "" Then
                                    Debug.WriteLine("xx")
                                End If

                                ' Only .html targets are checked. A target counts as found when
                                ' any folder file ends with it, ignoring case.
                                If Link.ToUpper.EndsWith(".HTML") Then
                                    For Each Dlink As String In Dateien
                                        If Dlink.ToUpper.EndsWith(Link.ToUpper) Then
                                            gefunden = True
                                            Exit For
                                        End If

                                    Next
                                    If Not gefunden Then
                                        MessageBox.Show("toter Link in :" & e.Url.ToString & ControlChars.CrLf & "zu Datei: " & Link)
                                    End If

                                End If

                            End If

                        Next
                    Catch ex As Exception
                        ' A failure while checking links is only shown. The page's text is still
                        ' indexed below.
                        MessageBox.Show(ex.Message)
                    End Try
                    Dim StrText As String = Text_breinigen(b.text)
                    If StrText.Trim <> "" Then
                        ' Pages without text are skipped. The title is stored even when it is
                        ' empty; such pages are listed after the loop.
                        Info.SuchInfos.Add(New cInfos.cSuchInfo(IO.Path.GetFileName(Datei), hd.title, StrText))
                    End If

                End With
            Finally
                ' Set in Finally so that the waiting loop ends even when the handler fails.
                Fertig = True
            End Try
        End Sub


        ''' <summary>
        ''' Processes pages one at a time: it loads one, pumps messages until the handler has
        ''' indexed it, and then moves to the next. A cancel returns at once, with only part of the
        ''' pages indexed.
        ''' </summary>
        Public Sub Suchindex_erzeugen(ByVal Pfad As String, ByRef Info As cInfos)

            Me.Info = Info
            Dim Fehlersuch As Integer = 0


            Dim istext As String
            Dim Abbruch As Boolean
            Dateien = IO.Directory.GetFiles(Pfad, "*.htm")

            Abbruch = False
            Dim AnzDateien = Dateien.GetLength(0)
            ' With no pages, nothing is indexed, SuchInfos stays empty and the caller aborts the
            ' build.
            If AnzDateien = 0 Then
                MessageBox.Show("Keine htm-Dateien gefunden", "Fehler", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If
            For Each D In Dateien
                Fertig = False
                Datei = IO.Path.GetFullPath(D)

                ' Pages are read as code page 1252, and carriage returns are replaced by blanks
                ' before the text is given to the browser.
                istext = File.ReadAllText(Datei, System.Text.Encoding.GetEncoding(1252))
                WB.DocumentText = istext.Replace(Chr(13), " ")
                Threading.Thread.Sleep(10)

                ' DocumentCompleted is delivered only while messages are processed, hence DoEvents
                ' inside the wait. The counter shown starts at 0, so the first page is reported as
                ' "0 von N".
                While Not Fertig
                    Info.Erzeugungsfortschritt_ausloesen("Verarbeite Datei " & Fehlersuch.ToString & " von " & AnzDateien.ToString & ControlChars.CrLf & D, Abbruch)
                    Application.DoEvents()
                    If Abbruch Then Exit Sub
                End While

                Fehlersuch += 1
                If Abbruch Then Exit Sub
            Next

            ' The counter is reused here to emit the header line only once, before the first page
            ' that has no title.
            Fehlersuch = 0
            For Each x In Info.SuchInfos
                If x.Titel = "" Then
                    If Fehlersuch = 0 Then
                        Info.Fehlerausgabe_ausloesen("Fehlender Html-Titel in Suchinfos:")
                    End If
                    Fehlersuch += 1
                    Info.Fehlerausgabe_ausloesen(String.Format("  Html-Datei: {0}", x.HTMLDatei))
                End If
            Next
            If Fehlersuch > 0 Then
                Info.Fehlerausgabe_ausloesen("")
            End If
        End Sub


        Public Sub New(ByVal Pfad As String, ByVal Info As cInfos)
            Suchindex_erzeugen(Pfad, Info)
        End Sub

    End Class
#End Region

#Region "        Klasse cIndexErzeugung"
    Public Class cIndexErzeugung

        ''' <summary>
        ''' Parses the .hhk keyword sitemap line by line. Each tag is recognised only at the start
        ''' of a trimmed line, and each &lt;param&gt; must sit on one line.
        ''' </summary>
        Public Sub Laden(ByVal Dateiname As String, ByVal Info As cInfos)
            Dateiname = IO.Path.ChangeExtension(Dateiname, ".hhk")
            Try


                Dim Ebene As Integer = 0
                Dim intext As String() = File.ReadAllLines(Dateiname, System.Text.Encoding.Default)
                Dim z As String
                Dim I = 0
                Dim Titel As String = ""
                Dim Datei As String = ""
                Dim Abbruch As Boolean = False

                Dim zst() As String


                ' Ebene follows <ul>/</ul> depth. <li> starts a new keyword, and only the first
                ' Name inside it becomes the title.
                While I < intext.GetLength(0)
                    z = intext(I).Trim
                    If z.StartsWith("<ul>") Then Ebene += 1
                    If z.StartsWith("</ul>") Then Ebene -= 1
                    If z.StartsWith("<li>") Then Titel = ""
                    If z.StartsWith("<param name=") Then
                        ' Splitting on double quotes puts the parameter name at index 1 and its
                        ' value at index 3; for example <param name="Local" value="a.htm"> gives
                        ' "Local" and "a.htm".
                        zst = z.Split(New Char() {CChar("""")})

                        If zst.GetLength(0) > 3 Then
                            Select Case zst(1)
                                ' A See Also value is stored as the keyword's file.
                                Case "See Also"
                                    If Titel <> "" Then
                                        Datei = zst(3)
                                        Info.IndexInfos.Add(New cInfos.cIndexInfo(Titel, Datei, Ebene))
                                    End If

                                Case "Name"
                                    If Titel = "" Then
                                        Titel = zst(3)
                                    End If
                                Case "Local"
                                    Datei = zst(3)
                                    ' Each Local adds an entry, so a keyword with two Local params
                                    ' yields two entries with the same title.
                                    If Titel <> "" And Datei <> "" Then
                                        Info.IndexInfos.Add(New cInfos.cIndexInfo(Titel, Datei, Ebene))
                                    End If
                            End Select
                        End If


                    End If
                    Info.Erzeugungsfortschritt_ausloesen("Verarbeite: Zeile " & I.ToString & " der Index-Datei", Abbruch)
                    ' A cancel or an exception leaves the entries read so far. The caller only
                    ' checks whether the list is empty.
                    If Abbruch Then Exit Sub
                    I += 1
                End While

            Catch ex As Exception
                MessageBox.Show(ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try

        End Sub


        Public Sub New(ByVal Dateiname As String, ByVal Info As cInfos)
            Laden(Dateiname, Info)
        End Sub
    End Class
#End Region

#Region " Klasse cEinsprungErzeugung"
    Public Class cEinsprungErzeugung

        ''' <summary>
        ''' Builds the entry-point list in two passes. First the numeric IDs come from m2rhids.h in
        ''' the help folder, then .hha assigns files by name. Returns False on a cancel or on any
        ''' error, and the constructor then empties the list.
        ''' </summary>
        Public Function Laden(ByVal Hilfedatei As String, ByVal Info As cInfos) As Boolean

            Dim HilfeDirectory = IO.Path.GetDirectoryName(Hilfedatei)

            Try

                Dim Abbruch As Boolean
                Dim Datei As String
                Dim Infos() As String
                Dim Zeileh As Integer
                Dim i, id As Integer
                Dim Name As String
                Dim Zeilen() As String
                Dim pos As Integer

                Dim Z As String
                Dim z1() As String

                ' ***** m2rhids.h einlesen ************
                Datei = Path.Combine(HilfeDirectory, "m2rhids.h")
                ' A fresh list, so the result holds only what this load reads.
                Info.EinsprungInfo = New List(Of cInfos.cEinsprungInfo)

                Infos = File.ReadAllLines(Datei, System.Text.Encoding.Default)
                Zeileh = 1
                i = Infos.GetLength(0)

                Abbruch = False
                For Each Z In Infos
                    Try
                        ' Only lines that begin exactly with "#define " count. A define without
                        ' "0x" aborts the whole load.
                        If Z.StartsWith("#define ") Then
                            pos = Z.IndexOf("0x")
                            If pos = -1 Then
                                MessageBox.Show("Fehler in Zeile " & Zeileh.ToString & "  >" _
                                                & Z & "<" & ControlChars.CrLf & _
                                                "Keine HexZahl", "Fehler" _
                                    , MessageBoxButtons.OK, MessageBoxIcon.Error)
                                Return False

                            End If
                            ' "#define " is 8 characters long, so the name lies between it and
                            ' "0x". For example "#define IDH_X 0x0010" gives the name "IDH_X", the
                            ' token "0010" and the ID 16.
                            Name = Z.Substring(8, pos - 8).Trim
                            Z = Z.Substring(pos)
                            Zeilen = Z.Split(CChar(" "))
                            Z = Zeilen(0).Replace("0x", "")
                            Try
                                ' A token that does not parse as hex skips only this line.
                                id = Integer.Parse(Z, Globalization.NumberStyles.HexNumber)
                                Info.EinsprungInfo.Add(New cInfos.cEinsprungInfo(Name, id, ""))
                            Catch ex As Exception
                                ' skip
                            End Try
                        End If
                        Info.Erzeugungsfortschritt_ausloesen("m2rhids.h: Verarbeite Zeile " & i.ToString & " von " & Zeileh.ToString & ControlChars.CrLf & Z, Abbruch)
                        If Abbruch Then Return False
                        Zeileh += 1


                    Catch ex As Exception
                        Fehlermeldung(ex)
                        Return False
                    End Try
                Next

                ' ********* .hha einlesen

                Dim einsprungdatei As String = IO.Path.ChangeExtension(Hilfedatei, ".hha")
                ' When einsprungdatei is already rooted, Path.Combine returns it unchanged.
                Datei = Path.Combine(HilfeDirectory, einsprungdatei)
                Infos = File.ReadAllLines(Datei, System.Text.Encoding.Default)
                Zeileh = 1
                i = Infos.GetLength(0)
                For Each Z In Infos
                    Try
                        ' Only lines with exactly one "=" are used, as name=file. Both sides are
                        ' taken as they are, so blanks around "=" become part of the name and the
                        ' file.
                        z1 = Z.Split(New Char() {CChar("=")})
                        If z1.GetLength(0) = 2 Then
                            Dim gefunden As Boolean = False
                            Dim name1 = z1(0).ToLower
                            ' The first entry with the same lower-cased name gets the file. Names
                            ' not found in the header are added with ID 0.
                            For Each E In Info.EinsprungInfo
                                If E.Name = name1 Then

                                    E.Datei = z1(1)
                                    gefunden = True
                                    Exit For
                                End If
                            Next
                            If Not gefunden Then
                                Info.EinsprungInfo.Add(New cInfos.cEinsprungInfo(z1(0), 0, z1(1)))
                            End If
                        End If
                        Info.Erzeugungsfortschritt_ausloesen(einsprungdatei & ": Verarbeite Zeile " & i.ToString & " von " & Zeileh.ToString & ControlChars.CrLf & Z, Abbruch)
                        If Abbruch Then Return False
                        Zeileh += 1


                    Catch ex As Exception
                        Fehlermeldung(ex)
                        Return False
                    End Try
                Next


                Dim dateifehlt As Integer = 0
                ' After both passes, entries that still have no file are reported, with one header
                ' line before them and a blank line after.
                For Each x In Info.EinsprungInfo
                    If x.Datei = "" Then
                        If dateifehlt = 0 Then
                            Info.Fehlerausgabe_ausloesen("Fehlender Dateiname in Einsprunginfos:")
                        End If
                        dateifehlt += 1
                        Info.Fehlerausgabe_ausloesen(String.Format("  ID: {0}  Name: {1}", x.ID, x.Name))
                    End If
                Next
                If dateifehlt > 0 Then
                    Info.Fehlerausgabe_ausloesen("")
                End If


            Catch ex As Exception
                Fehlermeldung(ex)
                Return False
            Finally


            End Try
            Return True
        End Function

        Public Sub New(ByVal Hilfedatei As String, ByVal Info As cInfos)
            ' Emptying the list on failure is what makes Infos_Erzeugen stop after this stage.
            If Not Laden(Hilfedatei, Info) Then
                Info.EinsprungInfo.Clear()
            End If

        End Sub
    End Class
#End Region

#Region " Klasse cInhaltErzeugung"
    Public Class cInhaltErzeugung

        ''' <summary>
        ''' Parses the .hhc contents sitemap. Unlike the keyword parser, each &lt;object&gt; block
        ''' yields at most one entry, built from its last Name and last Local.
        ''' </summary>
        Public Sub Laden(ByVal Dateiname As String, ByVal Info As cInfos)
            Dateiname = IO.Path.ChangeExtension(Dateiname, ".hhc")
            Try
                ' Starting at -1 gives the outermost <ul> level 0.
                Dim Ebene As Integer = -1
                Dim intext As String() = File.ReadAllLines(Dateiname, System.Text.Encoding.Default)
                Dim z As String
                Dim I As Integer = 0
                Dim Titel As String = ""
                Dim Datei As String = ""
                Dim Abbruch As Boolean = False

                Dim zst() As String


                While I < intext.GetLength(0)
                    z = intext(I).Trim
                    If z.StartsWith("<ul>") Then Ebene += 1
                    If z.StartsWith("</ul>") Then Ebene -= 1
                    If z.StartsWith("<li>") Then Titel = ""
                    If z.StartsWith("<param name=") Then
                        zst = z.Split(New Char() {CChar("""")})

                        If zst.GetLength(0) > 3 Then
                            Select Case zst(1)
                                Case "Name"
                                    Titel = zst(3)

                                Case "Local"
                                    Datei = zst(3)
                            End Select
                        End If
                    End If

                    ' </object> must start its own trimmed line. Blocks without a Name are
                    ' dropped, and both values are reset so they do not carry over into the next
                    ' block.
                    If z.StartsWith("</object>") Then
                        If Titel <> "" Then
                            Info.Inhaltinfos.Add(New cInfos.cInhaltInfo(Titel, Datei, Ebene))
                        End If
                        Titel = ""
                        Datei = ""
                    End If

                    Info.Erzeugungsfortschritt_ausloesen("Verarbeite: Zeile " & I.ToString & " der Inhalt-Datei", Abbruch)

                    If Abbruch Then Exit Sub
                    I += 1

                End While

                ' Nodes without a Local are kept with Datei "" and only reported, so they do not
                ' stop the build.
                Dim nul = 0
                For Each x In Info.Inhaltinfos
                    If x.Datei = "" Then
                        If nul = 0 Then
                            Info.Fehlerausgabe_ausloesen("Fehlender Dateiname in Inhaltinfos:")
                        End If
                        nul += 1
                        Info.Fehlerausgabe_ausloesen(String.Format("  Titel: {0}  Ebene: {1}", x.Titel, x.Ebene))
                    End If
                Next
                If nul > 0 Then
                    Info.Fehlerausgabe_ausloesen("")
                End If

            Catch ex As Exception
                MessageBox.Show(ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        End Sub

        Public Sub New(ByVal Dateiname As String, ByVal Info As cInfos)
            Laden(Dateiname, Info)
        End Sub
    End Class
#End Region


End Class
End Namespace
