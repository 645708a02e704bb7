' Builds toolbar buttons and menu entries for a fixed set of external tool programs and for
' user-defined file and folder shortcuts, all sharing one ImageList, ToolStrip and parent menu
' item. The constructor first reads the tool install directory from the registry and adds the tool
' items, then creates the nested Applications object. Applications appends a separator, loads the
' saved shortcuts from the registry and attaches a context menu to the toolbar for adding,
' removing and resizing. Tool items carry their executable path as a string Tag, while shortcut
' items carry their ApplicationEintrag entry. Click handlers and the context menu tell the two
' kinds apart by that Tag.
Imports System.IO
Imports System.Windows.Forms
Imports Microsoft.Win32


Namespace ADbasic5
''' <summary>
''' Diese Klasse wird dafür verantwortlich sein, dass das Hauptfenster von ADbasic nicht mehr 
''' weiss, ob ADtools installiert ist die Workbench dafür verantwortlich ist ob die ADtools 
''' installiert sind, diese Klasse soll dieses ganze Registry handling übernehmen und 
''' abnehmen
''' </summary>
    Public Class ClassADTools
        Private Menu As System.Windows.Forms.ToolStripMenuItem
        Private Toolbar As System.Windows.Forms.ToolStrip
        Private IL As ImageList
        ''' <summary>
        ''' Fallback location, used only when the TiCo ADtools registry key is absent. The name is
        ''' appended directly, so the path must end with a backslash: "c:\AlreVia\Tools\ADTools\"
        ''' &amp; "TGraph" &amp; ".exe".
        ''' </summary>
        Private Pfad As String = "c:\AlreVia\Tools\ADTools\"
        Private AnzahlApplikationen As Integer = 0
        Private Apps As Applications
        ''' <summary>
        ''' Holds both the toolbar button and the menu item of each fixed tool, so AnAusSchalten can
        ''' switch a tool's two items together; user shortcuts are never added here.
        ''' </summary>
        Private ToolStripItems As New List(Of ToolStripItem)
        ''' <summary>
        ''' Matches the name case-insensitively against item text, which is the tool name for both
        ''' the button and the menu item. For example, AnAusSchalten("tgraph", False) hides the
        ''' TGraph button and its menu entry, and a name matching nothing changes nothing.
        ''' </summary>
        Public Sub AnAusSchalten _
            (ByVal Name As String, ByVal Sichtbar As Boolean)
            For Each TSI As ToolStripItem In ToolStripItems
                If TSI.Text.ToUpper = Name.ToUpper Then
                    TSI.Visible = Sichtbar
                End If
            Next
        End Sub
        Sub New _
            (ByVal Menu As System.Windows.Forms.ToolStripMenuItem, ByVal Toolbar As System.Windows.Forms.ToolStrip,
             ByVal IL As ImageList)
            Me.Menu = Menu
            Me.Toolbar = Toolbar
            Me.IL = IL
            ' Tool items are added before Applications is created, so the fixed tools come first
            ' on the toolbar and in the menu, followed by the shortcut separator and the loaded
            ' shortcuts.
            Me.ADToolsAnlegen()

            Apps = New Applications(IL, Toolbar, Menu)
        End Sub
        ''' <summary>
        ''' Adds one tool as a toolbar button and a menu item; both carry the full executable path
        ''' in Tag and share the ADtool_Aufrufen handler.
        ''' </summary>
        Private Sub ADtool_Einfuegen _
            (ByVal Name As String, ByVal IconNr As Integer)
            Dim Pfad As String = Me.Pfad & Name & ".exe"
            ' Image 13 of the list is the fallback when no icon can be extracted. The exception
            ' from ExtractAssociatedIcon is swallowed, so a missing executable still gets a
            ' button.
            Dim Bild As Image = IL.Images(13)
            Try
                Dim icon As Drawing.Icon = Drawing.Icon.ExtractAssociatedIcon(Pfad)
                If Not icon Is Nothing Then
                    Bild = icon.ToBitmap
                End If
            Catch ex As Exception
            End Try


            'Das TGraph tool soll Anzeige erfolgen
            Dim TGrapahTool As New ToolStripButton()
            With TGrapahTool
                .Text = Name
                .Image = Bild
                .ImageScaling = ToolStripItemImageScaling.None
                .Tag = Pfad
                .ToolTipText = Name
                .DisplayStyle = ToolStripItemDisplayStyle.Image
            End With
            Toolbar.Items.Add(TGrapahTool)
            ToolStripItems.Add(TGrapahTool)
            AddHandler TGrapahTool.Click, AddressOf ADtool_Aufrufen
            'Menuitem
            Dim TgraphMenuItem As New ToolStripMenuItem()
            With TgraphMenuItem
                ' The menu item uses the list image at IconNr rather than the file's associated
                ' icon, so the menu and the toolbar can show different pictures.
                .Image = IL.Images(IconNr)
                .Text = Name
                .Tag = Pfad
            End With
            Menu.DropDownItems.Add(TgraphMenuItem)
            ToolStripItems.Add(TgraphMenuItem)
            AddHandler TgraphMenuItem.Click, AddressOf ADtool_Aufrufen
            ' Items for an executable missing at startup stay visible but disabled; nothing here
            ' re-enables them if the file appears later.
            If FileExists(Pfad) = False Then
                TGrapahTool.Enabled = False
                TgraphMenuItem.Enabled = False
            End If
        End Sub
        Private Sub ADtool_Aufrufen _
            (ByVal sender As System.Object, ByVal e As System.EventArgs)
            ' The Tag holds the executable path set in ADtool_Einfuegen. The existence check is
            ' repeated because the file may have gone since startup.
            Dim Pfad As String = CType(CType(sender, ToolStripItem).Tag, String)
            If FileExists(Pfad) = False Then
                Exit Sub
            End If
            ' Unless device use is switched off in FCompilerOptions, the current device number is
            ' written as Linkadresse into the ADtools registry key before the process is started.
            If FCompilerOptions.blnDoNotUseDevice = False Then
                Reg.OpenForWrite("Software\GaltaTor GmbH\ADtools")
                If Reg IsNot Nothing Then
                    Reg.SetValue("Linkadresse", FCompilerOptions.shtDeviceNo)
                    Reg.close()
                End If
            End If
            Dim p As New Process
            p.StartInfo.FileName = Pfad
            p.Start()
        End Sub
        Private Sub ADToolsAnlegen()
            ' Reads InstallDir from HKLM; when the key is absent, the fallback in Pfad stays. The
            ' key is closed even if reading fails, because the exception is caught inside the
            ' block.
            Dim Key As RegistryKey = Registry.LocalMachine.OpenSubKey("SOFTWARE\GaltaTor GmbH\AlreVia\TiCo\ADtools")
            If Key IsNot Nothing Then
                Try
                    Dim Gefundener_Pfad As String = CType(Key.GetValue("InstallDir", ""), String)
                    If Gefundener_Pfad IsNot Nothing Then
                        Pfad = Gefundener_Pfad
                    End If
                Catch ex As Exception
                End Try
                Key.Close()
            End If
            ' This order is the order of the tool buttons and menu entries, and the second
            ' argument is each tool's menu image index in the list.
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
        ''' Manages the user's file and folder shortcuts, with one ApplicationEintrag per shortcut.
        ''' It also owns the separators, which are shown only when a shortcut exists, the toolbar
        ''' context menu, the large-icon setting and the registry values under RegPfad.
        ''' </summary>
        Private Class Applications

            ''' <summary>
            ''' One shortcut with its own toolbar button and menu item. Both items carry this entry
            ''' in Tag, which is how Context_Opening recognises removable shortcuts.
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
                ''' Detaches both items from their containers; the caller must also take the entry
                ''' out of the Apps list, as RemoveApp_Click does.
                ''' </summary>
                Public Sub Remove()
                    Toolbar.Items.Remove(TSB)
                    Menu.DropDownItems.Remove(TSM)
                    TSB = Nothing
                    TSM = Nothing
                End Sub

                Private Sub Applikation_Aufrufen _
                    (ByVal sender As System.Object, ByVal e As System.EventArgs)
                    ' Folders are opened by starting a process with the folder path, leaving the
                    ' opening to the shell; failures are ignored.
                    If IstOrdner Then
                        Try
                            Dim Ordner As New Process
                            Ordner.StartInfo.FileName = Me.Name
                            Ordner.Start()
                        Catch ex As Exception
                        End Try
                    Else
                        If FileExists(Me.Name) Then
                            Try
                                ' Files ending in .TBP, in any letter case, are opened inside the
                                ' program through FDatei instead of being started as an external
                                ' process.
                                If Path.GetExtension(Name).ToUpper = ".TBP" Then
                                    FDatei.Datei_Typabhaengig_Oeffnen(Name)
                                    Exit Sub
                                End If
                                Dim p As New Process
                                p.StartInfo.FileName = Me.Name
                                p.Start()
                            Catch ex As Exception
                            End Try
                        Else
                            ' A file that has vanished since the items were built disables both
                            ' items on the first click.
                            TSB.Enabled = False
                            TSM.Enabled = False
                        End If
                    End If
                End Sub
                Sub New _
                    (ByVal Name As String, ByVal IL As ImageList, ByVal TB As ToolStrip, ByVal Menu As ToolStripMenuItem,
                     ByVal StandardIconNr As Integer, Optional ByVal isFolder As Boolean = False)
                    Me.Name = Name
                    Me.Toolbar = TB
                    Me.Menu = Menu
                    Me.IL = IL
                    Me.isFolder = isFolder
                    Dim DisplayName As String
                    Dim Bild As Image
                    ' Folders show their full path and image 14. Files show the name without
                    ' extension, e.g. "C:\x\Plot.exe" becomes "Plot", with the associated icon or
                    ' image 13 as fallback.
                    If isFolder Then
                        Bild = IL.Images(14)
                        DisplayName = Name
                    Else
                        DisplayName = Path.GetFileNameWithoutExtension(Name)
                        Bild = IL.Images(13)
                        Try
                            Dim icon As Drawing.Icon = Drawing.Icon.ExtractAssociatedIcon(Name)
                            If Not icon Is Nothing Then
                                Bild = icon.ToBitmap
                            End If
                        Catch ex As Exception
                        End Try
                    End If
                    TSB = New Global.System.Windows.Forms.ToolStripButton()
                    With TSB
                        .ImageScaling = Global.System.Windows.Forms.ToolStripItemImageScaling.None
                        .Text = DisplayName
                        .Image = Bild
                        ' Tag points back to this entry for the context menu. The tooltip shows
                        ' the full path, while Text holds only DisplayName.
                        .Tag = Me
                        .ToolTipText = Name
                        .DisplayStyle = Global.System.Windows.Forms.ToolStripItemDisplayStyle.Image
                    End With
                    Toolbar.Items.Add(TSB)
                    AddHandler TSB.Click, AddressOf Applikation_Aufrufen
                    'Menuitem
                    TSM = New ToolStripMenuItem
                    With TSM
                        .Image = Bild
                        .Text = DisplayName
                        .Tag = Me
                        .ToolTipText = Name
                    End With
                    Menu.DropDownItems.Add(TSM)
                    AddHandler TSM.Click, AddressOf Applikation_Aufrufen

                    ' Only file entries are checked for existence; folder entries are never
                    ' disabled, here or on click.
                    If isFolder = False AndAlso FileExists(Name) = False Then
                        TSB.Enabled = False
                        TSM.Enabled = False
                    End If
                End Sub

            End Class

            Private Apps As New List(Of ApplicationEintrag)

            Private IL As ImageList
            Private StandardIconNr As Integer
            Private Toolbar As ToolStrip
            Private Menu As ToolStripMenuItem
            Private ContextMenu As ContextMenuStrip
            Private MenuToolstripSeperatorApplikationen As New ToolStripSeparator
            Private ToolbarToolstripSeperatorApplikationen As New ToolStripSeparator
            Private Reg As New ClassReg
            Private geaendert As Boolean = False
            Private Large_Icons As Boolean = False
            Private MILarge As ToolStripMenuItem
            Private MIRemoveApp As ToolStripMenuItem
            Private RegPfad As String = "SOFTWARE\GaltaTor GmbH\AlreVia\TiCo\Apps"


            ''' <summary>
            ''' Applies to every ToolStripButton on the shared toolbar, including the fixed tool
            ''' buttons of the outer class. Large icons keep the native image size; otherwise images
            ''' are scaled to fit the button.
            ''' </summary>
            Private Sub Format_Icons()
                For Each TSI As ToolStripItem In Toolbar.Items
                    If TypeOf TSI Is ToolStripButton Then
                        Dim BT As ToolStripButton = DirectCast(TSI, ToolStripButton)
                        BT.ImageScaling = If(Large_Icons, ToolStripItemImageScaling.None, ToolStripItemImageScaling.SizeToFit)
                        BT.Padding = New Padding(1)
                    End If
                Next
            End Sub
            ''' <summary>
            ''' Writes Count, LargeIcons and 1-based pairs App&lt;i&gt;/isFolder&lt;i&gt; in list
            ''' order; e.g. two entries give App1, isFolder1, App2, isFolder2 and Count 2.
            ''' Higher-numbered values left from an earlier, longer list stay, but Laden reads only
            ''' up to Count.
            ''' </summary>
            Private Sub Speichern()
                Reg.OpenForWrite(RegPfad)
                Try
                    Reg.SetValue("Count", Apps.Count)
                    Reg.SetValue("LargeIcons", Large_Icons)
                    Dim i As Integer = 1
                    For Each TSB As ApplicationEintrag In Apps
                        Reg.SetValue("App" & i.ToString, TSB.ProgrammName)
                        Reg.SetValue("isFolder" & i.ToString, TSB.IstOrdner)
                        i = i + 1
                    Next
                Catch ex As Exception
                End Try
                Reg.close()
            End Sub
            ''' <summary>
            ''' Rebuilds shortcut entries from the registry, and MILarge must already exist, so
            ''' ContextMenu_Anlegen has to run first. Empty names are skipped, and an exception ends
            ''' reading at that entry. The key is still closed, and separators and icon scaling are
            ''' updated for what was loaded.
            ''' </summary>
            Private Sub Laden()
                Apps.Clear()
                Reg.OpenForRead(RegPfad)
                Try

                    Large_Icons = Reg.getValue("LargeIcons", False)
                    MILarge.Checked = Large_Icons
                    Dim Anzahl_Appliktionen As Integer = Reg.getValue("Count", 0)
                    For i As Integer = 1 To Anzahl_Appliktionen
                        Dim nName As String = Reg.getValue("App" & i.ToString, "")
                        Dim folder As Boolean = Reg.getValue("isFolder" & i.ToString, False)

                        If nName <> "" Then
                            Apps.Add _
                                (New ApplicationEintrag _
                                     (nName, IL, Toolbar, Menu, StandardIconNr, isFolder:=folder))
                        End If
                    Next
                Catch ex As Exception
                End Try
                Reg.close()
                Seperatoranzeige()
                Format_Icons()
            End Sub
            ''' <summary>
            ''' Hit-tests the toolbar at the mouse position when the context menu opens. Remove is
            ''' enabled only over a shortcut button, whose Tag is an ApplicationEintrag. Over a
            ''' fixed tool button, whose Tag is a path string, or over empty space, it stays
            ''' disabled. The entry is kept in MIRemoveApp.Tag for RemoveApp_Click.
            ''' </summary>
            Public Sub Context_Opening(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs)
                Dim p As Point = Cursor.Position
                p = Toolbar.PointToClient(p)
                Dim TSI As ToolStripItem = Toolbar.GetItemAt(p.X, p.Y)
                MIRemoveApp.Enabled = False
                MIRemoveApp.Text = "Remove: no file link selected"
                Try
                    If TSI IsNot Nothing Then
                        If TypeOf (TSI.Tag) Is ApplicationEintrag Then
                            MIRemoveApp.Enabled = True
                            MIRemoveApp.Tag = TSI.Tag
                            MIRemoveApp.Text = "Remove: " & CType(TSI.Tag, ApplicationEintrag).ProgrammName
                        End If
                    End If
                Catch ex As Exception
                End Try
            End Sub
            ''' <summary>
            ''' Both separators are hidden while the list is empty, so no divider trails the fixed
            ''' tools.
            ''' </summary>
            Private Sub Seperatoranzeige()
                MenuToolstripSeperatorApplikationen.Visible = Apps.Count > 0
                ToolbarToolstripSeperatorApplikationen.Visible = Apps.Count > 0
            End Sub
            Private Sub AddApp_Click _
                (ByVal sender As System.Object, ByVal e As System.EventArgs)

                NeueApplication()
            End Sub
            Private Sub AddFolder_Click _
                (ByVal sender As System.Object, ByVal e As System.EventArgs)

                NeuerFolder()
            End Sub
            Public Sub NeueApplication()
                Dim OD As New OpenFileDialog
                OD.Title = "Select a file to add a file shortcut"
                OD.Filter = "All files (*.*)|*.*"
                If OD.ShowDialog = DialogResult.OK Then
                    Apps.Add(New ApplicationEintrag(OD.FileName, IL, Toolbar, Menu, StandardIconNr))
                    Format_Icons()
                    geaendert = True
                End If
                Seperatoranzeige()
            End Sub
            Public Sub NeuerFolder()
                Dim FD As New FolderBrowserDialog
                FD.ShowNewFolderButton = False
                FD.Description = "Select a folder to add a folder shortcut"
                If FD.ShowDialog = DialogResult.OK Then
                    Apps.Add _
                        (New ApplicationEintrag(FD.SelectedPath, IL, Toolbar, Menu, StandardIconNr, isFolder:=True))
                    Format_Icons()
                    geaendert = True
                End If
                Seperatoranzeige()
            End Sub
            Private Sub RemoveApp_Click _
                (ByVal sender As System.Object, ByVal e As System.EventArgs)

                Try
                    ' The entry comes from the Tag set in Context_Opening, and any failure during
                    ' removal is caught.
                    Dim TSI As ApplicationEintrag = CType(CType(sender, ToolStripMenuItem).Tag, ApplicationEintrag)
                    geaendert = True
                    TSI.Remove()
                    Apps.Remove(TSI)
                    TSI = Nothing
                    Seperatoranzeige()
                Catch ex As Exception
                End Try
            End Sub
            Private Sub MILarge_Click _
                (ByVal sender As System.Object, ByVal e As System.EventArgs)
                ' Toggles the check mark by hand because CheckOnClick is not set; the new state
                ' becomes the icon size and is applied at once.
                Dim Me_ As ToolStripMenuItem = CType(sender, ToolStripMenuItem)
                Me_.Checked = Not Me_.Checked
                Large_Icons = Me_.Checked
                Format_Icons()
                geaendert = True
            End Sub

            ''' <summary>
            ''' The context menu is attached to the whole toolbar, so it also opens over the fixed
            ''' tool buttons. MIRemoveApp and MILarge are kept in fields because Context_Opening and
            ''' Laden update them.
            ''' </summary>
            Private Sub ContextMenu_Anlegen()
                ContextMenu = New ContextMenuStrip
                'Renderer in allen submenus
                ContextMenu.Renderer = New cAlreViaRendererMenu()

                AddHandler ContextMenu.Opening, AddressOf Context_Opening
                Toolbar.ContextMenuStrip = ContextMenu
                'Add Menuitem
                Dim MIAddApp As New ToolStripMenuItem("Add file shortcut...")
                ContextMenu.Items.Add(MIAddApp)
                AddHandler MIAddApp.Click, AddressOf AddApp_Click
                'Add folder
                Dim MIAddFolder As New ToolStripMenuItem("Add folder shortcut...")
                ContextMenu.Items.Add(MIAddFolder)
                AddHandler MIAddFolder.Click, AddressOf AddFolder_Click
                'Remove Menuitem
                MIRemoveApp = New ToolStripMenuItem("Remove link")
                ContextMenu.Items.Add(MIRemoveApp)
                AddHandler MIRemoveApp.Click, AddressOf RemoveApp_Click
                'Grosse Icons Item
                MILarge = New ToolStripMenuItem("Large icons")
                ContextMenu.Items.Add(MILarge)
                AddHandler MILarge.Click, AddressOf MILarge_Click
            End Sub

            Public Sub New _
                (ByVal IL As ImageList, ByVal Toolbar As ToolStrip, ByVal Menu As ToolStripMenuItem)
                Me.IL = IL
                ' The last image in the list is taken as the standard icon number.
                StandardIconNr = IL.Images.Count - 1
                Me.Toolbar = Toolbar
                Me.Menu = Menu
                ' Order matters here. The context menu must exist before Laden sets
                ' MILarge.Checked, and the separators are added before Laden so that loaded
                ' shortcuts appear after them.
                Me.ContextMenu_Anlegen()
                Me.Menu.DropDownItems.Add(MenuToolstripSeperatorApplikationen)
                Me.Toolbar.Items.Add(ToolbarToolstripSeperatorApplikationen)
                Me.Seperatoranzeige()
                Me.Laden()
            End Sub

        End Class
    End Class
End Namespace
