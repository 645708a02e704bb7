' Creates and manages the editor child windows of the main MDI form: it opens files into new
' editor windows, visible or hidden, and resolves include files for the parser. It also checks
' whether a file is already open, asks about unsaved changes on close and saves through a save
' dialog. neues_Editorfenster is the central path: it drops a hidden window for the same file,
' refuses duplicates, configures the editor, routes its events to handlers in this class, loads
' the file and registers the window with FProject. doOpenInclude opens includes as hidden windows
' via neues_Editorfenster and hands two shared lists to the parser's OpenIncludes so that no
' include is processed twice. Closing runs through FEditorFenster_FormClosing, Speichern and, for
' untitled windows, SpeichernAls with SaveDialog_FileOk.
Imports System.Reflection
Imports System.ComponentModel

Namespace ADbasic6
Partial Public Class FHauptform
  Inherits System.Windows.Forms.Form

  ''' <summary>
  ''' Returns Nothing when the file is already open; the existing window is then activated. An empty
  ''' Dateiname creates an untitled window instead of loading a file.
  ''' </summary>
  Public Function neues_Editorfenster(ByVal Dateiname As String, ByVal ShowWindow As Boolean, Optional ByVal BleibtUnsichtbar As Boolean = False) As FEditorFenster
    Dim NewForm As FEditorFenster = Nothing
    Dim TmpChild As FEditorFenster
    Console.WriteLine(Dateiname)
    ' Hidden windows come from include parsing (BleibtUnsichtbar). A hidden window for the same
    ' path, compared case-insensitively, is closed so the file can be opened again as a normal
    ' window. Only the first match is closed.
    For Each TmpChild In Me.MdiChildren
      If TmpChild.Visible = False Then 'Fenster offen ohne reiter
        If String.Compare(TmpChild.DateiInfo.DateiNameMitPfad, Dateiname, True) = 0 Then
          TmpChild.Filewatcher_Zerstoeren()
          TmpChild.Close()
          Exit For
        End If
      End If
    Next

    ' The check is made after the hidden window is closed. The message appears only for visible
    ' opens, so hidden include opens fail silently and return Nothing.
    If IstDieDateiBereitsOffen(Dateiname) Then
      If ShowWindow Then
        InfoDialog(eInfo.Die_Datei_ist_bereits_offen)
      End If
      Exit Function
    End If

    NewForm = New FEditorFenster(Not BleibtUnsichtbar)

    If Dateiname <> "" Then FHinweis.Anzeigen("opening " & System.IO.Path.GetFileName(Dateiname) & " ...")

    ' The Finally block closes the hint window even when configuring or loading throws; the
    ' exception still reaches the caller.
    Try
      FSettings.setzeEditoreinstellungen(NewForm.SyntaxEdit, Not BleibtUnsichtbar)
      FCompilerOptions.setzeProzessoreinstellung(NewForm.SyntaxEdit)

      NewForm.MdiParent = Me
      NewForm.SyntaxEdit.ContextMenuStrip = ContextMenuEditor
      AddHandler NewForm.SyntaxEdit.SourceStateChanged, AddressOf SyntaxEdit_SourceStateChanged
      AddHandler NewForm.SyntaxEdit.MouseDown, AddressOf SyntaxEdit_MouseDown
      AddHandler NewForm.DragOver, AddressOf FHauptform_DragOver
      AddHandler NewForm.DragDrop, AddressOf FHauptform_DragDrop
      AddHandler NewForm.SyntaxEdit.DragOver, AddressOf FHauptform_DragOver
      AddHandler NewForm.SyntaxEdit.DragDrop, AddressOf FHauptform_DragDrop
      AddHandler NewForm.StatusStrip.DoubleClick, AddressOf EditFensterStatusStrip_DoubleClick

      AddHandler NewForm.eventOpenInclude, AddressOf doOpenInclude

      AddHandler NewForm.SyntaxEdit.ADwinParser.getProjektIncludes, AddressOf getProjektIncludes

      ' Untitled windows are numbered by a running counter; the third one gets "TiCoBasic3". One
      ' empty line is added so the new source is not empty.
      If Dateiname = "" Then
        m_ChildFormNumber += 1
        NewForm.Infos_Setzen("TiCoBasic" & m_ChildFormNumber)
        NewForm.SyntaxEdit.Source.Lines.Add("")
      Else
        ToolStripStatusLabel.Text = "opening " & System.IO.Path.GetFileName(Dateiname)
        Application.DoEvents()

        '#18259 Gross-/Kleinschreibung berücksichtigen (davor war alles 'lowercase')
        Try
          ' Looks up the file in its directory to get the name as spelled on disk. The name is
          ' replaced only on exactly one match, and any error, such as a missing directory, keeps
          ' the given name.
          Dim DirectoryInfo As New System.IO.DirectoryInfo(IO.Path.GetDirectoryName(Dateiname))
          Dim Files() As System.IO.FileInfo
          Files = DirectoryInfo.GetFiles(IO.Path.GetFileName(Dateiname))
          If Files IsNot Nothing AndAlso Files.GetLength(0) = 1 Then
            Dateiname = Files(0).FullName
          End If
        Catch ex As Exception
        End Try
        NewForm.Datei_Laden(Dateiname, False, BleibtUnsichtbar)
        ' Only visible opens go into the recent files list.
        If ShowWindow Then AddRecentFilesEntry(Dateiname)
      End If

      AddHandler NewForm.FormClosing, AddressOf FEditorFenster_FormClosing
      AddHandler NewForm.FormClosed, AddressOf FEditorFenster_FormClosed
      If ShowWindow Then
        NewForm.StartPosition = FormStartPosition.WindowsDefaultLocation
        NewForm.Show()
      End If

      ' The display refresh and auto-correction come only after the text is loaded and the window
      ' is shown.
      NewForm.Parser.Anzeige_Aktualisieren()
      NewForm.SyntaxEdit.AutoCorrection = True
      ToolStripStatusLabel.Text = ""
      ' Every window, hidden ones included, is registered with FProject. FEditorFenster_FormClosed
      ' removes it again.
      FProject.Fenster_eintragen(NewForm)
    Finally
      If FHinweis.Visible Then FHinweis.Close()
    End Try

    Return NewForm
  End Function

  ''' <summary>
  ''' Handler for the parser's request for include structures: project includes are added first,
  ''' then those from the settings.
  ''' </summary>
  Public Sub getProjektIncludes(ByVal Struktur As ClassStruktur)
    FProject.getProjektIncludes(Struktur)
    FSettings.getTiCoIncludes(Struktur)
  End Sub

  Private Sub EditFensterStatusStrip_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs)
    ActionOptionsProcess.Execute()
  End Sub

  ''' <summary>
  ''' Handler for eventOpenInclude. A bare name with no directory is looked up in the library
  ''' directory if its extension starts with ".TI", otherwise in the include directory, joined
  ''' without an added separator. A name with a directory part is resolved against the including
  ''' window's path, so "sub\a.inc" in a window at C:\p becomes C:\p\sub\a.inc.
  ''' </summary>
  Private Sub doOpenInclude(ByVal Editorfenster As FEditorFenster, ByVal Datei As String, ByVal Includeliste As List(Of String), ByVal IncludeStrukturListe As List(Of ClassStruktur),
  ByVal Prozessor As String)
    Dim Pfad, fn As String
    Dim StopIt As Boolean
    ' GetDirectoryName throws on invalid path characters; such an include is ignored.
    Try
      Pfad = IO.Path.GetDirectoryName(Datei)
    Catch ex As Exception
      Exit Sub
    End Try
    StopIt = True
    If Pfad IsNot Nothing AndAlso Pfad <> "" Then StopIt = False
    If StopIt Then
      If IO.Path.GetExtension(Datei).ToUpper.StartsWith(".TI") Then
        fn = FSettings.UCdirLIB.Directory & Datei
      Else
        fn = FSettings.UCdirINC.Directory & Datei
      End If
    Else
      fn = System.IO.Path.Combine(Editorfenster.DateiInfo.Pfad, Datei)
      Try
        fn = IO.Path.GetFullPath(fn)
      Catch ex As Exception

      End Try
    End If

    ' Includes that do not exist are skipped without a message.
    If ModulGlobal.FileExists(fn) Then
      ' The comparison is exact and case-sensitive. Because a resolved path is added before its
      ' own includes are followed, a cycle ends here.
      For Each DateiName As String In Includeliste
        If DateiName = fn Then Exit Sub
      Next
      ' When the file is already in some editor window, visible or not, that window's parser is
      ' reused instead of opening another window. Both sides go through GetFullPath and are
      ' compared in lower case.
      For Each Fenster As FEditorFenster In Me.MdiChildren
        If IO.Path.GetFullPath(Fenster.DateiInfo.Pfad & "\" & Fenster.DateiInfo.Dateiname).ToLower <> IO.Path.GetFullPath(fn).ToLower Then Continue For
        'Die Datei ist bereits im Editor.

        Includeliste.Add(fn)

        With Fenster.SyntaxEdit.ADwinParser
          Dim name As String = (.Struktur.Pfad & .Struktur.Filename).ToUpper
          ' A second guard on the structure list compares path plus file name in upper case. The
          ' structure is added before OpenIncludes, so a nested include that leads back to it
          ' stops here.
          For Each strukt As ClassStruktur In IncludeStrukturListe
            If ((strukt.Pfad & strukt.Filename).ToUpper = name) Then
              Exit Sub
            End If
          Next
          'Sicherstellen, dass dieser Inc nicht schon geparst wurde.

          IncludeStrukturListe.Add(.Struktur)
          .OpenIncludes(Includeliste, IncludeStrukturListe, Prozessor)
        End With
        ' Only the first matching window is used.
        Exit Sub

      Next


      'Die Datei muss geöffnet werden.
      'Sie wird dabei vom Userinterface unsichtbar erzeugt und geparst.

      Dim Neu As FEditorFenster
      ' Opens as a hidden window without a message. Nothing means the file was found open after
      ' all.
      Neu = Me.neues_Editorfenster(fn, False, True)
      If Neu IsNot Nothing Then
        Includeliste.Add(fn)
        'Diese Liste wird oberhalb des Procedure-Aufrufes 'OpenIncludes' erzeugt.
        'Die Liste sorgt dafür, dass ein Include-File bei verschachtelten Includes jeweils nur einmal geöffnet wird,
        'auch bei Includesverschachtelungen wie folgt:
        'inc1.inc: #include inc2.inc
        'inc2.inc: #include inc1.inc
        'inc2.inc: #include inc3.inc
        'dieses Beispiel erzeugt somit auch keinen Stack overflow

        With Neu.SyntaxEdit.ADwinParser
          Dim name As String = (.Struktur.Pfad & .Struktur.Filename).ToUpper
          For Each strukt As ClassStruktur In IncludeStrukturListe
            If ((strukt.Pfad & strukt.Filename).ToUpper = name) Then
              Exit Sub
            End If
          Next
          'Sicherstellen, dass dieser Inc nicht schon geparst wurde.

          IncludeStrukturListe.Add(Neu.SyntaxEdit.ADwinParser.Struktur)

          Neu.SyntaxEdit.ADwinParser.OpenIncludes(Includeliste, IncludeStrukturListe, Prozessor)
          'In dieser Procedure werden rekusiv alle Include-Files gesucht und geöffnet.
        End With

      End If

    End If

  End Sub

  ''' <summary>
  ''' Remembers the display line under a right click, presumably so the context menu set on the
  ''' editor can act on that line.
  ''' </summary>
  Private Sub SyntaxEdit_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs)
    If e.Button = Windows.Forms.MouseButtons.Right Then
      SyntaxEditAktuelleZeile = CType(sender, QWhale.Editor.SyntaxEdit).ScreenToDisplay(e.X, e.Y).Y
    End If
  End Sub

  ''' <summary>
  ''' Compares the combined path and name in upper case only, with no path normalisation, and
  ''' activates the match. A child whose path cannot be combined is skipped by the empty Catch.
  ''' </summary>
  Private Function IstDieDateiBereitsOffen(ByVal Dateiname As String) As Boolean
    For Each Child As FEditorFenster In Me.MdiChildren
      If Not Child Is Nothing Then
        Try
          If IO.Path.Combine(Child.DateiInfo.Pfad, Child.DateiInfo.Dateiname).ToUpper = Dateiname.ToUpper Then
            Child.Activate()
            Return True
          End If
        Catch ex As Exception
        End Try
      End If
    Next
    Return False
  End Function

  ''' <summary>
  ''' Counts only visible windows, trims both strings and activates the match.
  ''' </summary>
  Public Function IstDieDateiBereitsOffenUndSIchtbar(ByVal Dateiname As String) As Boolean
    For Each Child As FEditorFenster In Me.MdiChildren
      If Not Child Is Nothing Then
        If Child.Visible Then
          If IO.Path.Combine(Child.DateiInfo.Pfad, Child.DateiInfo.Dateiname).ToUpper.Trim = Dateiname.ToUpper.Trim Then
            Child.Activate()
            Return True
          End If
        End If
      End If
    Next
    Return False
  End Function

  ''' <summary>
  ''' Like the overload above, but it does not activate or trim and returns the match through
  ''' GefundeneEditorForm.
  ''' </summary>
  Public Function IstDieDateiBereitsOffenUndSIchtbar(ByVal Dateiname As String, ByRef GefundeneEditorForm As FEditorFenster) As Boolean
    For Each Child As FEditorFenster In Me.MdiChildren
      If Not Child Is Nothing Then
        If Child.Visible Then
          If IO.Path.Combine(Child.DateiInfo.Pfad, Child.DateiInfo.Dateiname).ToUpper = Dateiname.ToUpper Then
            GefundeneEditorForm = Child
            Return True
          End If
        End If
      End If
    Next
    Return False
  End Function

  ''' <summary>
  ''' Includes hidden windows, does not activate and returns the match through GefundeneEditorForm;
  ''' a failing path combination is not caught here.
  ''' </summary>
  Public Function IstDieDateiBereitsOffen(ByVal Dateiname As String, ByRef GefundeneEditorForm As FEditorFenster) As Boolean
    For Each Child As FEditorFenster In Me.MdiChildren
      If Not Child Is Nothing Then
        If IO.Path.Combine(Child.DateiInfo.Pfad, Child.DateiInfo.Dateiname).ToUpper = Dateiname.ToUpper Then
          GefundeneEditorForm = Child
          Return True
        End If
      End If
    Next
    Return False
  End Function


  ''' <summary>
  ''' Hidden include windows close without a prompt. For a changed visible window, Yes saves and
  ''' cancels if saving fails, No closes without saving, and Cancel keeps the window open.
  ''' </summary>
  Private Sub FEditorFenster_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs)
    Dim CF As FEditorFenster
    Dim Result As DialogResult
    Dim f As Reflection.FieldInfo
    CF = CType(sender, FEditorFenster)

    With CF
      If .Visible Then  'Falls nicht sichtbar, einfach als unverändert ignorieren
        If .DateiInfo.Geaendert Then
          Result = FrageDialog(eFrage.Speichere_Aenderungen_unter_YNC, .DateiInfo.Dateiname)
          Select Case Result
            Case Windows.Forms.DialogResult.Yes
              If Not Speichern(CF) Then e.Cancel = True 'Falls nicht speicherbar, auch abbrechen
            Case Windows.Forms.DialogResult.Cancel
              e.Cancel = True
          End Select
        End If
      End If
    End With
    ' After a cancelled close, the private closeReason field of Form is set to None through
    ' reflection. If the field is not found, GetField returns Nothing and SetValue throws, which
    ' the empty Catch absorbs.
    If e.Cancel = True Then
      Try
        f = GetType(System.Windows.Forms.Form).GetField("closeReason", BindingFlags.Instance Or BindingFlags.NonPublic)
        f.SetValue(CF, System.Windows.Forms.CloseReason.None)
      Catch ex As Exception
      End Try
    End If

  End Sub

  ''' <summary>
  ''' Detaches the tab's click handler, unregisters the window from FProject and disposes its tab.
  ''' </summary>
  Private Sub FEditorFenster_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs)
    Dim CF As FEditorFenster
    CF = CType(sender, FEditorFenster)
    RemoveHandler CF.Reiter.MouseUp, AddressOf Child_Wechsel_Click
    FProject.Fenster_austragen(CF)
    CF.Reiter.Dispose()
  End Sub

  ''' <summary>
  ''' True only for an existing file whose type is TiCoBasic; a missing file shows an error and
  ''' returns False.
  ''' </summary>
  Public Function istDatei_Fuer_diesen_Compiler(ByVal Datei As String) As Boolean
    Dim Dateityp As eDateityp

    If FileExists(Datei) Then
      Dateityp = ModulGlobal.Bestimme_Dateityp(Datei)
      Return (Dateityp = eDateityp.TiCoBasic)

    Else
      Fehlermeldung(eFehlermeldung.Datei_nicht_gefunden, Datei)
      Return False
    End If
  End Function

  Public Sub OpenRecentFile(ByVal sender As Object, ByVal e As System.EventArgs)
    ' The menu item's Tag holds the full path.
    Dim Datei As String = CType(CType(sender, ToolStripMenuItem).Tag, String)
    FDatei.Datei_Typabhaengig_Oeffnen(Datei)
  End Sub

  Public Sub OpenRecentProject(ByVal sender As Object, ByVal e As System.EventArgs)
    Dim Datei As String = CType(CType(sender, ToolStripMenuItem).Tag, String)
    FDatei.Datei_Typabhaengig_Oeffnen(Datei)
    ' Unlike a recent file, a project also moves the main form into the visible screen area and
    ' clears the jump list.
    FormImSichtbarenBereich(Me)
    Sprungliste.Liste_Loeschen()
  End Sub

  Private Sub SaveDialog_FileOk(ByVal sender As Object, ByVal e As CancelEventArgs)
    Dim SaveDialog2 As SaveFileDialog

    SaveDialog2 = CType(sender, SaveFileDialog)
    ' Filter alternates description and pattern, so index (FilterIndex - 1) * 2 + 1 picks the
    ' pattern. FilterIndex 2 gives "*.inc", and removing the first character leaves ".inc".
    Dim dateityp As String = SaveDialog2.Filter.Split(New Char() {"|"c})((SaveDialog2.FilterIndex - 1) * 2 + 1) 'muss wegen win mit 2 multipliziert werden
    dateityp = dateityp.Remove(0, 1)
    SaveDialog2.FileName = System.IO.Path.ChangeExtension(SaveDialog2.FileName, dateityp)
    ' A file that already exists gets its own overwrite question, because the extension has just
    ' been changed. Answering No cancels FileOk and keeps the dialog open.
    If FileExists(SaveDialog2.FileName) Then
      If FrageDialog(eFrage.Existierende_Datei_Ueberschreiben, SaveDialog2.FileName) = Windows.Forms.DialogResult.No Then
        e.Cancel = True
      End If
    End If
  End Sub

  Private Function SpeichernAls(ByRef Child As FEditorFenster) As Boolean
    Dim Save As SaveFileDialog
    Dim neuerDateityp As ClassDateiInfo.eDateityp
    Dim Verzeichnisname As String
    If Child Is Nothing Then Return False
    Try
      Save = New SaveFileDialog
      AddHandler Save.FileOk, AddressOf SaveDialog_FileOk
      ' The built-in prompt would check the name before the extension is forced in
      ' SaveDialog_FileOk.
      Save.OverwritePrompt = False 'kann falsch positiv sein. Kommt mit OK nocheinmal.

      Save.InitialDirectory = LetzterPfad

      ' ChangeExtension with "." leaves a trailing dot, which is removed: "prog.bas" becomes
      ' "prog." and then "prog".
      Save.FileName = System.IO.Path.ChangeExtension(Child.DateiInfo.Dateiname, ".")
      If Save.FileName.Length > 0 Then Save.FileName = Save.FileName.Remove(Save.FileName.Length - 1, 1)
      Save.Filter = "Bas-File (*.bas)|*.bas|Inc-File (*.inc)|*.inc|Lib-File (*.bas)|*.bas"
      ' Untitled windows propose their name plus "_Pr" and the process number; saved files start
      ' in their own directory.
      If Child.DateiInfo.Pfad = "" Then
        Save.FileName = Child.DateiInfo.Dateiname & "_Pr" & Child.DateiInfo.Processnumber.ToString
      Else
        Save.InitialDirectory = Child.DateiInfo.Pfad
      End If

      ' Filter indexes are 1-based and follow the order of the filter string. Lib files also use
      ' the *.bas pattern.
      Select Case Child.DateiInfo.DateiTyp
        Case ClassDateiInfo.eDateityp.BAS
          Save.FilterIndex = 1
        Case ClassDateiInfo.eDateityp.INC
          Save.FilterIndex = 2
        Case ClassDateiInfo.eDateityp.LIB
          Save.FilterIndex = 3
      End Select

      If Save.ShowDialog(oberstes_Fenster()) = Windows.Forms.DialogResult.OK Then
        Verzeichnisname = Save.FileName
        Select Case Save.FilterIndex
          Case 1
            neuerDateityp = ClassDateiInfo.eDateityp.BAS
          Case 2
            neuerDateityp = ClassDateiInfo.eDateityp.INC
          Case 3
            neuerDateityp = ClassDateiInfo.eDateityp.LIB
        End Select

        ' A failed save returns the default False. After a successful one, the tabs are rebuilt,
        ' the directory is remembered and the MDI change handling is run.
        If Not Child.Datei_SpeichernAls(Save.FileName, neuerDateityp, True) Then Exit Function
        AddRecentFilesEntry(Save.FileName)

        DateiReiter_Erzeugen()
        LetzterPfad = IO.Path.GetDirectoryName(Save.FileName)
        MDIHatGewechselt()
        Return True
      Else
        Return False
      End If
    Catch ex As Exception
      ' Errors are shown to the user and the function returns False.
      Fehlermeldung(ex, Me)
    End Try

  End Function

  ''' <summary>
  ''' Windows without a path go through the save-as dialog; any exception is shown and yields False.
  ''' </summary>
  Private Function Speichern(ByRef Child As FEditorFenster) As Boolean

    Try

      If Child Is Nothing Then Return False
      If Child.DateiInfo.Pfad = "" Then
        Return SpeichernAls(Child)
      Else
        Return Child.Datei_Speichern()
      End If

    Catch ex As Exception
      Fehlermeldung(ex, Me)
    End Try

  End Function

  ''' <summary>
  ''' Aktion auf das Projekt-Eingabe-Fenster.
  ''' </summary>
  Private Sub FProjectContextClick(ByVal Action As FProject.ContextAction)

    Select Case Action

      ' Only visible windows are added. An untitled window must first be saved through the dialog,
      ' and cancelling skips that window.
      Case FProject.ContextAction.AddOpenFilesToProject
        For Each MDIForm As FEditorFenster In Me.MdiChildren
          If MDIForm.Visible Then
            If MDIForm.DateiInfo.Pfad <> "" OrElse SpeichernAls(MDIForm) Then
              FProject.Addentry(MDIForm)
            End If
          End If
        Next

      Case FProject.ContextAction.SaveAllFilesOfProject
        ActionFileSaveAllFilesOfProject.Execute()
      Case FProject.ContextAction.Open
        Dim Dateiname As String

        Dateiname = FProject.SelectedDateiname()

        ' The check activates an already visible window, so the file is opened only when no
        ' visible window shows it.
        If Not IstDieDateiBereitsOffenUndSIchtbar(Dateiname) Then
          FDatei.Datei_Typabhaengig_Oeffnen(Dateiname)
        End If

      Case FProject.ContextAction.SaveProject
        ActionFileSaveProject.Execute()

    End Select

  End Sub

  ''' <summary>
  ''' Docks the tool windows. The timer's Neue_Daten and shutdown events feed FPar, FProcess and
  ''' FRegister alike. The global parameter scan events share the scan handlers with FPar. Each
  ''' process control's delay, start and stop buttons are wired to the device handlers.
  ''' </summary>
  Private Sub Toolboxfenster_erzeugen()

    classUcDockManager.Docken(FProject, ClassUcDockManager.enuDockTyp.Oben)
    AddHandler FProject.ProjectContextClick, AddressOf Me.FProjectContextClick

    classUcDockManager.Docken(FPar, ClassUcDockManager.enuDockTyp.Unten)
    AddHandler clADwinTimer.Neue_Daten, AddressOf FPar.Neue_Daten
    AddHandler clADwinTimer.Timer_hat_sich_abgeschaltet, AddressOf FPar.Timer_hat_sich_abgeschaltet
    AddHandler FPar.Parameter_setzen, AddressOf Me.Parameter_setzen
    AddHandler FPar.Processor_type, AddressOf Me.Processor_type
    AddHandler FPar.eventScan, AddressOf Parameter_Scannen
    AddHandler FPar.eventUnscan, AddressOf Parameter_Unscan

    'ADwin-Global-Parameter
    AddHandler UcAusgaben.ParameterScan.eventScanADwinGlobals, AddressOf Parameter_Scannen
    AddHandler UcAusgaben.ParameterScan.eventUnscanADwinGlobals, AddressOf Parameter_Unscan


    classUcDockManager.Docken(FProcess, ClassUcDockManager.enuDockTyp.Unten)
    AddHandler clADwinTimer.Neue_Daten, AddressOf FProcess.Neue_ADwin_Daten
    AddHandler clADwinTimer.Timer_hat_sich_abgeschaltet, AddressOf FProcess.Timer_hat_sich_abgeschaltet
    classUcDockManager.Docken(FRegister, ClassUcDockManager.enuDockTyp.Unten)
    AddHandler clADwinTimer.Neue_Daten, AddressOf FRegister.Neue_Daten
    AddHandler clADwinTimer.Timer_hat_sich_abgeschaltet, AddressOf FRegister.Timer_hat_sich_abgeschaltet
    For Each Process As UCProcess In FProcess.UCProcesses
      AddHandler Process.SetProcessDelay, AddressOf SetADwinProcessDelay
      AddHandler Process.StartPressed, AddressOf StartADwinProcess
      AddHandler Process.StopPressed, AddressOf StopADwinProcess
    Next

    FPar.StatusLabel = ToolStripStatusLabel

  End Sub

  ''' <summary>
  ''' Fills the ByRef argument with the processor type reported by the connected device.
  ''' </summary>
  Private Sub Processor_type(ByRef Type As AlreVia.Driver.ProcessorType)
    Type = clADwinTimer.ADwinDevice.ProcessorInfo.Type
  End Sub

  ''' <summary>
  ''' Only the Par type is handled, with a new ClassTiCo created on each call for the configured
  ''' module address. CInt rounds the value and throws for non-numeric input; any error is shown in
  ''' a message box.
  ''' </summary>
  Private Sub Parameter_setzen(ByVal Wert As Object, ByVal Index As Short, ByVal typ As FPar.eParameterTyp)
    Dim clTiCo As ClassTiCo

    Try
      Select Case typ
        Case FPar.eParameterTyp.Par
          clTiCo = New ClassTiCo(clADwinTimer.ADwinDevice, Me)
          clTiCo.ModulNr = FCompilerOptions.intModulAddress
          clTiCo.Set_Par_TiCo(Index, CInt(Wert))
      End Select
    Catch ex As Exception
      MsgBox(ex.Message.ToString)
    End Try

  End Sub

  ''' <summary>
  ''' Refreshes the editor toolbar each time the main form is activated.
  ''' </summary>
  Private Sub FHauptform_Activated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Activated
    Editor_Toolbar_einstellen()
  End Sub
End Class
End Namespace
