' Builds a fixed set of tool launchers and a user-editable list of file and folder shortcuts, each
' shown both as a toolbar button and as an entry in a drop-down menu. The outer constructor first
' adds the tool items, resolving their executable folder from the registry, and only then creates
' the nested shortcut manager, so shortcut items and their separators always follow the tools. The
' shortcut manager owns a toolbar context menu for adding, removing and resizing shortcuts, and
' restores its list and icon size from registry values when it is constructed. Each shortcut entry
' keeps its own button and menu item and removes both together.
Namespace ADbasic6
Public Class ClassADTools

    Private Menu As ToolStripMenuItem
    Private Toolbar As ToolStrip
    Private IL As ImageList
    ''' <summary>
    ''' Default folder for the tool executables; ADToolsAnlegen replaces it when the registry holds
    ''' a non-empty install directory, and it must end in a path separator because tool names are
    ''' appended to it directly.
    ''' </summary>
    Private Pfad As String = "c:\ADwin\Tools\ADTools\"
    Private AnzahlApplikationen As Integer = 0
    Private Apps As Applications
    ''' <summary>
    ''' Holds both the button and the menu item of every tool, so AnAusSchalten can switch them
    ''' together; shortcut entries are not stored here.
    ''' </summary>
    Private ToolStripItems As New List(Of ToolStripItem)

    ''' <summary>
    ''' Matches by display text ignoring case, so a name such as "tgraph" hides or shows both the
    ''' TGraph button and its menu item in one call; a name with no match changes nothing.
    ''' </summary>
    Public Sub AnAusSchalten(ByVal Name As String, ByVal Sichtbar As Boolean)
        For Each Item As ToolStripItem In ToolStripItems
            If Item.Text.ToUpper = Name.ToUpper Then
                Item.Visible = Sichtbar
            End If
        Next
    End Sub

    Sub New(ByVal Menu As ToolStripMenuItem, ByVal Toolbar As ToolStrip, ByVal IL As ImageList)
        Me.Menu = Menu
        Me.Toolbar = Toolbar
        Me.IL = IL
        ' The tools must be added before Applications is constructed, because Applications appends
        ' its separators and shortcut items to the same toolbar and menu.
        ADToolsAnlegen()
        Apps = New Applications(IL, Toolbar, Menu)
    End Sub

    ''' <summary>
    ''' Creates a button and a menu item for one tool, both tagged with the full executable path
    ''' that ADtool_Aufrufen later reads; the button always starts with image 13 of the list, while
    ''' the menu item uses IconNr.
    ''' </summary>
    Private Sub ADtool_Einfuegen(ByVal Name As String, ByVal IconNr As Integer)
        Dim Datei As String = Pfad & Name & ".exe"
        Dim Bild As Image = IL.Images(13)

        Dim Button As New ToolStripButton
        Button.Text = Name
        Button.Image = Bild
        Button.ImageScaling = ToolStripItemImageScaling.None
        Button.Tag = Datei
        Button.ToolTipText = Name
        Button.DisplayStyle = ToolStripItemDisplayStyle.Image
        Toolbar.Items.Add(Button)
        ToolStripItems.Add(Button)
        AddHandler Button.Click, AddressOf ADtool_Aufrufen

        Dim MenuItem As New ToolStripMenuItem
        MenuItem.Image = IL.Images(IconNr)
        MenuItem.Text = Name
        MenuItem.Tag = Datei
        Menu.DropDownItems.Add(MenuItem)
        ToolStripItems.Add(MenuItem)
        AddHandler MenuItem.Click, AddressOf ADtool_Aufrufen

        ' The path and the button are handed to cBackroundIconRead; the instance is not kept in a
        ' field here.
        Dim IconLeser As New cBackroundIconRead(Datei, Button, Nothing)

        ' Tools whose executable is missing at startup stay visible but disabled.
        If Not FileExists(Datei) Then
            Button.Enabled = False
            MenuItem.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Shared click handler for tool buttons and menu items; the sender's Tag carries the
    ''' executable path set in ADtool_Einfuegen, and a file that has disappeared since startup is
    ''' silently ignored.
    ''' </summary>
    Private Sub ADtool_Aufrufen(ByVal sender As Object, ByVal e As EventArgs)
        Dim Datei As String = CStr(CType(sender, ToolStripItem).Tag)
        If FileExists(Datei) Then
            ' Unless device use is switched off in the compiler options, the current device number
            ' is written to the registry value Linkadresse before the process starts; if the key
            ' could not be opened the tool still starts.
            If Not FCompilerOptions.blnDoNotUseDevice Then
                Reg.OpenForWrite("Software\Pelrolin Meßtechnik GmbH\ADtools")
                If Reg IsNot Nothing Then
                    Reg.SetValue("Linkadresse", CInt(FCompilerOptions.shtDeviceNo))
                    Reg.close()
                End If
            End If
            Dim Prozess As New Process
            Prozess.StartInfo.FileName = Datei
            Prozess.Start()
        End If
    End Sub

    ''' <summary>
    ''' Reads the install directory from HKEY_LOCAL_MACHINE; a missing key, an empty value or a read
    ''' error keeps the default Pfad, and the key is closed in every case once opened.
    ''' </summary>
    Private Sub ADToolsAnlegen()
        Dim Schluessel As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("SOFTWARE\Pelrolin Meßtechnik GmbH\ADwin\TiCo\ADtools")
        If Schluessel IsNot Nothing Then
            Try
                Dim Verzeichnis As String = CStr(Schluessel.GetValue("InstallDir", ""))
                If Verzeichnis <> "" Then
                    Pfad = Verzeichnis
                End If
            Catch ex As Exception
            End Try
            Schluessel.Close()
        End If

        ' Every path is built from Pfad, so it must be settled before the first insert; the second
        ' argument is the menu icon index, 0 through 12.
        ADtool_Einfuegen("ADtools", 0)
        ADtool_Einfuegen("TGraph", 1)
        ADtool_Einfuegen("TProcess", 2)
        ADtool_Einfuegen("TPar_FPar", 3)
        ADtool_Einfuegen("TButton", 4)
        ADtool_Einfuegen("TFiFo", 5)
        ADtool_Einfuegen("TString", 6)
        ADtool_Einfuegen("TBin", 7)
        ADtool_Einfuegen("TLed", 8)
        ADtool_Einfuegen("TPoti", 9)
        ADtool_Einfuegen("TMeter", 10)
        ADtool_Einfuegen("TDigit", 11)
        ADtool_Einfuegen("TGraphTiCo", 12)
    End Sub

    ''' <summary>
    ''' Manages user-added shortcuts to files and folders, persisted under RegPfad as a count plus
    ''' numbered entries, together with the toolbar context menu that edits them.
    ''' </summary>
    Private Class Applications

        Private Apps As New List(Of ApplicationEintrag)
        Private IL As ImageList
        Private StandardIconNr As Integer
        Private Toolbar As ToolStrip
        Private Menu As ToolStripMenuItem
        Private ContextMenu As ContextMenuStrip
        ''' <summary>
        ''' Separators between the tool items and the shortcut items; Seperatoranzeige shows them
        ''' only while at least one shortcut exists.
        ''' </summary>
        Private MenuToolstripSeperatorApplikationen As New ToolStripSeparator
        Private ToolbarToolstripSeperatorApplikationen As New ToolStripSeparator
        Private Reg As New ClassReg
        Private geaendert As Boolean = False
        Private Large_Icons As Boolean = False
        Private MILarge As ToolStripMenuItem
        Private MIRemoveApp As ToolStripMenuItem
        Private RegPfad As String = "SOFTWARE\Pelrolin Meßtechnik GmbH\ADwin\TiCo\Apps"

        ''' <summary>
        ''' Applies to every button on the toolbar, the tool buttons included: large mode draws
        ''' images at their own size, otherwise they are scaled to fit the button.
        ''' </summary>
        Private Sub Format_Icons()
            For Each Item As ToolStripItem In Toolbar.Items
                If TypeOf Item Is ToolStripButton Then
                    Dim Button As ToolStripButton = CType(Item, ToolStripButton)
                    Button.ImageScaling = If(Large_Icons, ToolStripItemImageScaling.None, ToolStripItemImageScaling.SizeToFit)
                    Button.Padding = New Padding(1)
                End If
            Next
        End Sub

        ''' <summary>
        ''' Writes Count, LargeIcons and, numbering entries from 1, AppN with the path and isFolderN
        ''' with the folder flag, so three entries give App1 to App3. Values left over from a longer
        ''' earlier list stay in the registry but are ignored, because Laden stops at Count. A write
        ''' error ends the loop silently and the key is still closed.
        ''' </summary>
        Private Sub Speichern()
            Reg.OpenForWrite(RegPfad)
            Dim Nr As Integer
            Try
                Reg.SetValue("Count", Apps.Count)
                Reg.SetValue("LargeIcons", Large_Icons)
                Nr = 1
                For Each App As ApplicationEintrag In Apps
                    Reg.SetValue("App" & Nr.ToString, App.ProgrammName)
                    Reg.SetValue("isFolder" & Nr.ToString, App.IstOrdner)
                    Nr += 1
                Next
            Catch ex As Exception
            End Try
            Reg.close()
        End Sub

        ''' <summary>
        ''' Rebuilds the list from the layout Speichern writes; MILarge must already exist, so the
        ''' context menu is created before this runs. A Count of 0 or a missing count skips the
        ''' loop, empty paths are skipped, and an exception stops loading at that entry while
        ''' keeping those already added.
        ''' </summary>
        Private Sub Laden()
            Apps.Clear()
            Reg.OpenForRead(RegPfad)
            Try
                Large_Icons = Reg.getValue("LargeIcons", False)
                MILarge.Checked = Large_Icons
                For Nr As Integer = 1 To Reg.getValue("Count", 0)
                    Dim Programm As String = Reg.getValue("App" & Nr.ToString, "")
                    Dim Ordner As Boolean = Reg.getValue("isFolder" & Nr.ToString, False)
                    If Programm <> "" Then
                        Apps.Add(New ApplicationEintrag(Programm, IL, Toolbar, Menu, StandardIconNr, Ordner))
                    End If
                Next
            Catch ex As Exception
            End Try
            Reg.close()
            ' Separators and scaling are refreshed after loading so the new buttons follow the
            ' stored icon size.
            Seperatoranzeige()
            Format_Icons()
        End Sub

        ''' <summary>
        ''' Runs as the context menu opens: the cursor's screen position is converted to toolbar
        ''' coordinates to find the item under it. Only shortcut items carry an ApplicationEintrag
        ''' in Tag, so right-clicking a tool button or empty space leaves Remove disabled; otherwise
        ''' the entry is stored in MIRemoveApp.Tag for RemoveApp_Click.
        ''' </summary>
        Public Sub Context_Opening(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs)
            Dim Punkt As Point = Cursor.Position
            Punkt = Toolbar.PointToClient(Punkt)
            Dim Item As ToolStripItem = Toolbar.GetItemAt(Punkt.X, Punkt.Y)
            MIRemoveApp.Enabled = False
            MIRemoveApp.Text = "Remove: no file link selected"
            Try
                If Item IsNot Nothing AndAlso TypeOf Item.Tag Is ApplicationEintrag Then
                    MIRemoveApp.Enabled = True
                    MIRemoveApp.Tag = Item.Tag
                    MIRemoveApp.Text = "Remove: " & CType(Item.Tag, ApplicationEintrag).ProgrammName
                End If
            Catch ex As Exception
            End Try
        End Sub

        Private Sub Seperatoranzeige()
            MenuToolstripSeperatorApplikationen.Visible = Apps.Count > 0
            ToolbarToolstripSeperatorApplikationen.Visible = Apps.Count > 0
        End Sub

        Private Sub AddApp_Click(ByVal sender As Object, ByVal e As EventArgs)
            NeueApplication()
        End Sub

        Private Sub AddFolder_Click(ByVal sender As Object, ByVal e As EventArgs)
            NeuerFolder()
        End Sub

        ''' <summary>
        ''' On OK the chosen path becomes a file shortcut and Format_Icons gives its new button the
        ''' current scaling; cancelling changes no entry.
        ''' </summary>
        Public Sub NeueApplication()
            Dim Dialog As New OpenFileDialog
            Dialog.Title = "Select a file to add a file shortcut"
            Dialog.Filter = "All files (*.*)|*.*"
            If Dialog.ShowDialog = DialogResult.OK Then
                Apps.Add(New ApplicationEintrag(Dialog.FileName, IL, Toolbar, Menu, StandardIconNr, False))
                Format_Icons()
                geaendert = True
            End If
            Seperatoranzeige()
        End Sub

        Public Sub NeuerFolder()
            Dim Dialog As New FolderBrowserDialog
            Dialog.ShowNewFolderButton = False
            Dialog.Description = "Select a folder to add a folder shortcut"
            If Dialog.ShowDialog = DialogResult.OK Then
                Apps.Add(New ApplicationEintrag(Dialog.SelectedPath, IL, Toolbar, Menu, StandardIconNr, True))
                Format_Icons()
                geaendert = True
            End If
            Seperatoranzeige()
        End Sub

        ''' <summary>
        ''' Reads the entry saved by Context_Opening, removes its button and menu item first and
        ''' then drops it from the list; any failure, such as a Tag that holds no entry, is
        ''' swallowed.
        ''' </summary>
        Private Sub RemoveApp_Click(ByVal sender As Object, ByVal e As EventArgs)
            Try
                Dim Eintrag As ApplicationEintrag = CType(CType(sender, ToolStripMenuItem).Tag, ApplicationEintrag)
                geaendert = True
                Eintrag.Remove()
                Apps.Remove(Eintrag)
                Eintrag = Nothing
                Seperatoranzeige()
            Catch ex As Exception
            End Try
        End Sub

        ''' <summary>
        ''' The item does not check itself on click, so the state is flipped here before the new
        ''' size is applied to all toolbar buttons.
        ''' </summary>
        Private Sub MILarge_Click(ByVal sender As Object, ByVal e As EventArgs)
            Dim Item As ToolStripMenuItem = CType(sender, ToolStripMenuItem)
            Item.Checked = Not Item.Checked
            Large_Icons = Item.Checked
            Format_Icons()
            geaendert = True
        End Sub

        ''' <summary>
        ''' Attaches a context menu to the whole toolbar with four items; MIRemoveApp and MILarge
        ''' are kept in fields because Context_Opening and Laden change them later.
        ''' </summary>
        Private Sub ContextMenu_Anlegen()
            ContextMenu = New ContextMenuStrip
            ContextMenu.Renderer = New cADwinRendererMenu
            AddHandler ContextMenu.Opening, AddressOf Context_Opening
            Toolbar.ContextMenuStrip = ContextMenu

            Dim MIAddApp As New ToolStripMenuItem("Add file shortcut...")
            ContextMenu.Items.Add(MIAddApp)
            AddHandler MIAddApp.Click, AddressOf AddApp_Click

            Dim MIAddFolder As New ToolStripMenuItem("Add folder shortcut...")
            ContextMenu.Items.Add(MIAddFolder)
            AddHandler MIAddFolder.Click, AddressOf AddFolder_Click

            MIRemoveApp = New ToolStripMenuItem("Remove link")
            ContextMenu.Items.Add(MIRemoveApp)
            AddHandler MIRemoveApp.Click, AddressOf RemoveApp_Click

            MILarge = New ToolStripMenuItem("Large icons")
            ContextMenu.Items.Add(MILarge)
            AddHandler MILarge.Click, AddressOf MILarge_Click
        End Sub

        Public Sub New(ByVal IL As ImageList, ByVal Toolbar As ToolStrip, ByVal Menu As ToolStripMenuItem)
            Me.IL = IL
            Me.Toolbar = Toolbar
            Me.Menu = Menu
            ' The last index of the image list, for example 15 with sixteen images; an empty list
            ' gives -1.
            StandardIconNr = IL.Images.Count - 1
            ContextMenu_Anlegen()
            ' Added here, after the tool items already present, so every loaded or newly added
            ' shortcut lands behind the separators.
            Me.Menu.DropDownItems.Add(MenuToolstripSeperatorApplikationen)
            Me.Toolbar.Items.Add(ToolbarToolstripSeperatorApplikationen)
            ' Hidden before loading; Laden shows them again if any entry is restored.
            Seperatoranzeige()
            Laden()
        End Sub

        ''' <summary>
        ''' One shortcut: the stored path, a folder flag, and its own toolbar button and menu item,
        ''' both tagged with this object so the handlers can reach it.
        ''' </summary>
        Private Class ApplicationEintrag

            Private Name As String
            Private TSB As ToolStripButton
            Private TSM As ToolStripMenuItem
            Private IL As ImageList
            Private Toolbar As ToolStrip
            Private Menu As ToolStripMenuItem
            Private isFolder As Boolean

            Public ReadOnly Property IstOrdner() As Boolean
                Get
                    Return isFolder
                End Get
            End Property

            Public ReadOnly Property ProgrammName() As String
                Get
                    Return Name
                End Get
            End Property

            ''' <summary>
            ''' Takes both items off the toolbar and menu; the owner must still remove the entry
            ''' from its list.
            ''' </summary>
            Public Sub Remove()
                Toolbar.Items.Remove(TSB)
                Menu.DropDownItems.Remove(TSM)
                TSB = Nothing
                TSM = Nothing
            End Sub

            ''' <summary>
            ''' Folders are passed straight to Process.Start. Existing files ending in .TBP, in any
            ''' letter case, open through FDatei.Datei_Typabhaengig_Oeffnen and other existing files
            ''' start as processes, while a file that no longer exists disables both items instead.
            ''' Launch errors are swallowed.
            ''' </summary>
            Private Sub Applikation_Aufrufen(ByVal sender As Object, ByVal e As EventArgs)
                If IstOrdner Then
                    Try
                        Dim Prozess As New Process
                        Prozess.StartInfo.FileName = Name
                        Prozess.Start()
                    Catch ex As Exception
                    End Try
                ElseIf FileExists(Name) Then
                    Try
                        If System.IO.Path.GetExtension(Name).ToUpper = ".TBP" Then
                            FDatei.Datei_Typabhaengig_Oeffnen(Name)
                        Else
                            Dim Prozess As New Process
                            Prozess.StartInfo.FileName = Name
                            Prozess.Start()
                        End If
                    Catch ex As Exception
                    End Try
                Else
                    TSB.Enabled = False
                    TSM.Enabled = False
                End If
            End Sub

            Public Sub New(ByVal Name As String, ByVal IL As ImageList, ByVal TB As ToolStrip, ByVal Menu As ToolStripMenuItem, ByVal StandardIconNr As Integer, Optional ByVal isFolder As Boolean = False)
                Me.Name = Name
                Toolbar = TB
                Me.Menu = Menu
                Me.IL = IL
                Me.isFolder = isFolder

                Dim Anzeigetext As String
                Dim Bild As Image
                ' Folders show their full path and image 14; files show the name without folder or
                ' extension, so C:\Data\run.bat appears as run, with image 13.
                If isFolder Then
                    Bild = IL.Images(14)
                    Anzeigetext = Name
                Else
                    Anzeigetext = System.IO.Path.GetFileNameWithoutExtension(Name)
                    Bild = IL.Images(13)
                End If

                TSB = New ToolStripButton
                TSB.ImageScaling = ToolStripItemImageScaling.None
                TSB.Text = Anzeigetext
                TSB.Image = Bild
                TSB.Tag = Me
                TSB.ToolTipText = Name
                TSB.DisplayStyle = ToolStripItemDisplayStyle.Image
                Toolbar.Items.Add(TSB)
                AddHandler TSB.Click, AddressOf Applikation_Aufrufen

                TSM = New ToolStripMenuItem
                TSM.Image = Bild
                TSM.Text = Anzeigetext
                TSM.Tag = Me
                TSM.ToolTipText = Name
                Menu.DropDownItems.Add(TSM)
                AddHandler TSM.Click, AddressOf Applikation_Aufrufen

                ' Only file entries pass path, button and menu item to cBackroundIconRead.
                If Not isFolder Then
                    Dim IconLeser As New cBackroundIconRead(Name, TSB, TSM)
                End If

                ' A file missing at creation is disabled; folder paths are not checked.
                If Not isFolder AndAlso Not FileExists(Name) Then
                    TSB.Enabled = False
                    TSM.Enabled = False
                End If
            End Sub
        End Class
    End Class
End Class
End Namespace
