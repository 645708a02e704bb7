' Manages a side toolbox that hosts the main panels of several FrmMuster windows in an upper and a
' lower half of a split container, and lets the user move each window between the halves. Docking
' calls move a window from one internal list to the other and then rebuild everything: each
' window's panel is reparented into its half, and a button strip for switching between windows is
' created when a half holds more than one. The whole container can collapse to a narrow strip or
' float in a separate tool window that is created once and only hidden on user close. Layout,
' together with main-window and column settings, is written to and restored from the registry
' through Reg, which must be opened before and closed after each batch of values.
Imports Microsoft.Win32

Namespace ADbasic6
Public Class ClassUcDockManager
    '--------------------------------------enuDockTyp----------------------------------------------------
    Public Enum enuDockTyp
        Oben
        Unten
    End Enum

    'Attribute - Der Zugriff auf die Toolbox 
    Private ClaSplitter As Splitter = Nothing
    ''' <summary>
    ''' Windows currently docked in the upper half, in docking order; that order decides the order
    ''' of the switch buttons and of the saved registry entries.
    ''' </summary>
    Private ClaFensterListeOben As New List(Of FrmMuster)
    Private ClaFensterListeUnten As New List(Of FrmMuster)
    ''' <summary>
    ''' Floating window that receives SpcContainer when the toolbox is undocked; created once in
    ''' Initialisieren and reused, never disposed here.
    ''' </summary>
    Private FrmToolbox As Form

    '--------------------------------ActiveLostEvents_Anzeigen---------------------------------------
    Public Sub ActiveLostEvents_Anzeigen(ByVal Aktive As Boolean)
        For Each Frm As FrmMuster In ClaFensterListeOben
            For Each TI As ToolStripItem In Frm.TspUnten.Items
                If TI.Text = "Processes" Then
                    TI.ForeColor = If(Aktive, Color.Red, Color.Black)
                End If
            Next TI
        Next Frm
        For Each Frm As FrmMuster In ClaFensterListeUnten
            For Each TI As ToolStripItem In Frm.TspUnten.Items
                If TI.Text = "Processes" Then
                    TI.ForeColor = If(Aktive, Color.Red, Color.Black)
                End If
            Next TI
        Next Frm
    End Sub

    '--------------------------------Bild----------------------------------------------
    <System.ComponentModel.DefaultValue(GetType(Image), "Nothing")> _
    Public Property Bild() As Image
        Get
            Return Me.TsbAusblendung.Image
        End Get
        Set(ByVal value As Image)
            Me.TsbAusblendung.Image = value
        End Set
    End Property

    '-------------------------------FarbeKopfzeile-------------------------------------------
    Public Property FarbeKopfzeile() As Color
        Get
            Return Me.PanKopfleiste.BackColor
        End Get
        Set(ByVal value As Color)
            ' The two buttons get the header color as both back and fore color, so any text on
            ' them is drawn in the background color and cannot be seen.
            Me.PanKopfleiste.BackColor = value
            Me.BtnAusblenden.BackColor = value
            Me.BtnAusblenden.ForeColor = value
            Me.BtnFenster.BackColor = value
            Me.BtnFenster.ForeColor = value
        End Set
    End Property

    '-------------------------------Titel-------------------------------------------
    Public Property Titel() As String
        Get
            Return Me.TsbAusblendung.Text
        End Get
        Set(ByVal value As String)
            Me.TsbAusblendung.Text = value
        End Set
    End Property
    '-------------------------------Splitter-------------------------------------------
    Public Property Splitter() As Splitter
        Get
            Return Me.ClaSplitter
        End Get
        Set(ByVal value As Splitter)
            ' Each assignment of a splitter adds one more SplitterMoved handler; passing Nothing
            ' just forgets the splitter, and every other method checks for Nothing before using
            ' it.
            ClaSplitter = value
            If ClaSplitter IsNot Nothing Then
                AddHandler ClaSplitter.SplitterMoved, AddressOf ClaSplitter_SplitterMoved
            End If
        End Set
    End Property
    Private Sub ClaSplitter_SplitterMoved(ByVal sender As Object, ByVal e As System.Windows.Forms.SplitterEventArgs)
        ClaSplitter.Focus()
    End Sub
    '-------------------------------PanelsLeeren-------------------------------------------
    Public Sub PanelsLeeren()
        ' Removes from the end so the index stays valid while the list shrinks; going through
        ' FensterListeRemove also detaches the dock menu handlers of each window.
        While ClaFensterListeOben.Count > 0
            FensterListeRemove(ClaFensterListeOben, ClaFensterListeOben(ClaFensterListeOben.Count - 1))
        End While

        While ClaFensterListeUnten.Count > 0
            FensterListeRemove(ClaFensterListeUnten, ClaFensterListeUnten(ClaFensterListeUnten.Count - 1))
        End While

        ' Returns to the docked, expanded view: header and main panel shown, collapsed strip
        ' hidden, container moved back from the floating window, and width taken from
        ' Mit_DPIFaktor_umrechnen(301).
        Me.PanHaupt.Visible = True
        Me.PanKopfleiste.Visible = True
        Me.TspAusblendung.Visible = False
        If ClaSplitter IsNot Nothing Then Me.ClaSplitter.Visible = True
        Me.SpcContainer.Parent = Me.PanHaupt
        Me.Width = Mit_DPIFaktor_umrechnen(301)

        FrmToolbox.Visible = False

    End Sub

    '-------------------------------FensterEinstellen-------------------------------------------
    Public Sub FensterEinstellen(ByVal Frm As FrmMuster, ByVal enuDockTyp As enuDockTyp)
        ' Puts one window's content into a half: its PanMain is reparented into Panel1 (upper) or
        ' Panel2 (lower) and the form itself is hidden, so only the panel is shown inside the
        ' toolbox. The menu item for the half it already sits in is disabled, which is why
        ' TBOben_Click only has to search the lower list and TBUnten_Click the upper list.
        Dim Panel1, Panel2 As Panel

        Panel1 = Me.SpcContainer.Panel1
        Panel2 = Me.SpcContainer.Panel2

        Select Case enuDockTyp
            Case enuDockTyp.Oben
                Frm.TsmiEindockenOben.Enabled = False
                Frm.TsmiEindockenUnten.Enabled = True
                Frm.PanMain.Parent = Panel1
                Frm.Visible = False
            Case enuDockTyp.Unten
                Frm.TsmiEindockenOben.Enabled = True
                Frm.TsmiEindockenUnten.Enabled = False
                Frm.PanMain.Parent = Panel2
                Frm.Visible = False
        End Select
    End Sub
    '-------------------------------FensterEinstellen-------------------------------------------
    Public Sub FensterEinstellen()
        ' Rebuilds both halves from the two lists. In a half with two or more windows each
        ' window's strip gets one button per window of that half, tagged with that window and
        ' checked for itself; for example, upper FPar and FProcess each get two buttons, FPar's
        ' with its own button checked. A window alone in its half has its strip hidden and
        ' emptied.
        For Each Frm In ClaFensterListeOben
            FensterEinstellen(Frm, enuDockTyp.Oben)

            If ClaFensterListeOben.Count > 1 Then
                Frm.TspUnten.Items.Clear()

                For Each FrmItem In ClaFensterListeOben
                    Dim Button As ToolStripButton

                    Button = New ToolStripButton(FrmItem.Text)
                    Button.Tag = FrmItem

                    ' Every rebuild creates fresh buttons, so the click handler attaches to new
                    ' objects each time rather than accumulating on old ones.
                    AddHandler Button.Click, AddressOf Auswahl_Click
                    If Frm Is FrmItem Then Button.Checked = True
                    Frm.TspUnten.Items.Add(Button)
                Next FrmItem
                Frm.TspUnten.Visible = True
            Else
                Frm.TspUnten.Visible = False
                Frm.TspUnten.Items.Clear()
            End If
        Next Frm

        For Each Frm In ClaFensterListeUnten
            FensterEinstellen(Frm, enuDockTyp.Unten)

            If ClaFensterListeUnten.Count > 1 Then
                Frm.TspUnten.Items.Clear()

                For Each FrmItem As FrmMuster In ClaFensterListeUnten
                    Dim Button As ToolStripButton

                    Button = New ToolStripButton(FrmItem.Text)
                    Button.Tag = FrmItem

                    AddHandler Button.Click, AddressOf Auswahl_Click
                    If Frm Is FrmItem Then Button.Checked = True
                    Frm.TspUnten.Items.Add(Button)
                Next FrmItem
                Frm.TspUnten.Visible = True
            Else
                Frm.TspUnten.Visible = False
                Frm.TspUnten.Items.Clear()
            End If
        Next Frm


        ' A half with no windows is collapsed so the other half takes the whole height; with both
        ' lists empty both flags are set.
        Me.SpcContainer.Panel1Collapsed = (Me.ClaFensterListeOben.Count = 0)
        Me.SpcContainer.Panel2Collapsed = (Me.ClaFensterListeUnten.Count = 0)

    End Sub

    '-------------------------------------------------Auswahl_Click----------------------------------
    Private Sub Auswahl_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' Switches the visible window within one half. Controls(0) of the half is the panel in
        ' front; if it is not the clicked window's panel, the front PanelEx is asked through
        ' doEventInDenHintergrund, and the clicked panel is brought forward only when
        ' FlgEreignisseAusgefuehrt is still False afterwards. Any exception, for example from a
        ' cast, ends the click with no change.
        Try
            Dim Frm As FrmMuster
            Dim Panel As Panel
            Dim ClaPanelEx As PanelEx

            Frm = CType(CType(sender, ToolStripButton).Tag, FrmMuster)
            Panel = CType(Frm.PanMain.Parent, Panel)

            If Not Frm.PanMain Is Panel.Controls(0) Then
                Dim FlgEreignisseAusgefuehrt As Boolean = False

                ClaPanelEx = CType(Panel.Controls(0), PanelEx)

                ClaPanelEx.doEventInDenHintergrund(FlgEreignisseAusgefuehrt)

                If Not FlgEreignisseAusgefuehrt Then Frm.PanMain.BringToFront()
            Else
                Frm.PanMain.BringToFront()
            End If
        Catch ex As Exception
        End Try
    End Sub

    '-------------------------------------------------TBOben_Click----------------------------------
    Private Sub TBOben_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' The sender is the "dock top" item of one window; matching it against the lower list
        ' finds its owner, and Return stops after the first match since Docken changes the list
        ' being iterated.
        For Each Frm As FrmMuster In ClaFensterListeUnten
            If Frm.TsmiEindockenOben Is CType(sender, ToolStripMenuItem) Then
                Docken(Frm, enuDockTyp.Oben)
                Return
            End If
        Next
    End Sub
    '-------------------------------------------------TBUnten_Click----------------------------------
    Private Sub TBUnten_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        For Each Frm As FrmMuster In ClaFensterListeOben
            If Frm.TsmiEindockenUnten Is CType(sender, ToolStripMenuItem) Then
                Docken(Frm, enuDockTyp.Unten)
                Return
            End If
        Next
    End Sub

    '-------------------------------------------------FensterListeAdd----------------------------------


    Private Sub FensterListeAdd(ByVal Liste As List(Of FrmMuster), ByVal Frm As FrmMuster)
        ' Paired with FensterListeRemove so a window carries the dock menu handlers only while it
        ' sits in one of the lists; this control removes them again when the window leaves.
        Liste.Add(Frm)
        AddHandler Frm.TsmiEindockenOben.Click, AddressOf TBOben_Click
        AddHandler Frm.TsmiEindockenUnten.Click, AddressOf TBUnten_Click
    End Sub
    '-------------------------------------------------FensterListeRemove----------------------------------
    Private Sub FensterListeRemove(ByVal Liste As List(Of FrmMuster), ByVal Frm As FrmMuster)
        Liste.Remove(Frm)
        RemoveHandler Frm.TsmiEindockenOben.Click, AddressOf TBOben_Click
        RemoveHandler Frm.TsmiEindockenUnten.Click, AddressOf TBUnten_Click
    End Sub
    '-------------------------------------------------ObenAndocken----------------------------------
    Public Sub ObenAndocken(ByVal F As FrmMuster)
        ' The tag on PanMain is what SaveLayoutToRegistry stores as the front window of each half,
        ' and LoadLayoutFromRegistry compares it against the form names.
        F.PanMain.Tag = F.Name

        ' Removing from the other list first means a window is never listed in both halves; Remove
        ' on a list that does not contain it just returns False.
        FensterListeRemove(ClaFensterListeUnten, F)
        FensterListeAdd(ClaFensterListeOben, F)

        FensterEinstellen()
    End Sub
    '-------------------------------------------------UntenAndocken----------------------------------
    Public Sub UntenAndocken(ByVal F As FrmMuster)
        F.PanMain.Tag = F.Name

        FensterListeRemove(ClaFensterListeOben, F)
        FensterListeAdd(ClaFensterListeUnten, F)

        FensterEinstellen()
    End Sub
    '-------------------------------------------------Docken----------------------------------
    Public Sub Docken(ByVal F As FrmMuster, ByVal DTyp As enuDockTyp)

        Select Case DTyp
            Case enuDockTyp.Oben
                Me.ObenAndocken(F)
            Case enuDockTyp.Unten
                Me.UntenAndocken(F)
        End Select

    End Sub

    '-------------------------------SpcContainer_SplitterMoving-------------------------------------------
    Private Sub SpcContainer_SplitterMoving(ByVal sender As System.Object, ByVal e As System.Windows.Forms.SplitterCancelEventArgs) Handles SpcContainer.SplitterMoving
        ' SpcContainer is split horizontally, so the horizontal-split cursor is shown while
        ' dragging and reset in SplitterMoved.
        Me.Cursor = Cursors.HSplit
    End Sub

    '-------------------------------SpcContainer_SplitterMoved-------------------------------------------

    Private Sub SpcContainer_SplitterMoved(ByVal sender As System.Object, ByVal e As System.Windows.Forms.SplitterEventArgs) Handles SpcContainer.SplitterMoved
        Me.Cursor = Cursors.Default
        If ClaSplitter IsNot Nothing Then ClaSplitter.Focus()
    End Sub

    '-------------------------------BtnAusblenden_Click-------------------------------------------
    Private Sub BtnAusblenden_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnAusblenden.Click
        ' Collapses the toolbox to the strip holding TsbAusblendung; the control's width shrinks
        ' to that strip, while PanHaupt keeps its own width for the restore in
        ' TsbAusblendung_Click.
        Me.PanKopfleiste.Visible = False
        Me.PanHaupt.Visible = False
        If ClaSplitter IsNot Nothing Then ClaSplitter.Visible = False
        Me.TspAusblendung.Visible = True
        Me.Width = Me.TspAusblendung.Width
    End Sub
    '-------------------------------BtnFenster_Click-------------------------------------------
    Private Sub BtnFenster_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnFenster.Click
        With FrmToolbox
            ' The floating window takes the container's current size, so it first appears with the
            ' same dimensions it had while docked.
            .Width = SpcContainer.Width
            .Height = SpcContainer.Height
            .Text = Me.Titel
            .Icon = ModulGlobal.ProgrammIcon

            ' Moving the container into the floating window empties PanHaupt; the control's width
            ' is then set to 0 so the main form gives the space to its other content.
            Me.SpcContainer.Parent = FrmToolbox
            .Owner = FHauptform
        End With

        Me.Width = 0
        If ClaSplitter IsNot Nothing Then Me.ClaSplitter.Visible = False
        FrmToolbox.Show()

    End Sub
    '-------------------------------TsbAusblendung_Click-------------------------------------------
    Private Sub TsbAusblendung_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TsbAusblendung.Click
        ' Restored width is PanHaupt's remembered width plus the external splitter's width when
        ' one is set, for example 300 + 4 = 304.
        Me.Width = Me.PanHaupt.Width
        If ClaSplitter IsNot Nothing Then Me.Width += ClaSplitter.Width
        Me.TspAusblendung.Visible = False
        If ClaSplitter IsNot Nothing Then Me.ClaSplitter.Visible = True
        Me.PanHaupt.Visible = True
        Me.PanKopfleiste.Visible = True
    End Sub

    '-------------------------------FrmToolbox_FormClosing-------------------------------------------
    Private Sub FrmToolbox_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs)
        ' Docks the container back before deciding on the close: only a user close is cancelled,
        ' so the same window object can be shown again; other close reasons are let through after
        ' the container has been moved back.
        Me.Width = SpcContainer.Width
        If ClaSplitter IsNot Nothing Then Me.ClaSplitter.Visible = True
        Me.SpcContainer.Parent = Me.PanHaupt

        If e.CloseReason = CloseReason.UserClosing Then
            e.Cancel = True
        End If
        FrmToolbox.Visible = False

    End Sub

    '-------------------------------Initialisieren-------------------------------------------
    Private Sub Initialisieren()
        Me.TspAusblendung.Visible = False

        ' The floating window has no taskbar button and a tool-window frame, and starts with the
        ' container's size from the designer layout.
        FrmToolbox = New Form
        With FrmToolbox
            .ShowInTaskbar = False
            .FormBorderStyle = FormBorderStyle.SizableToolWindow
            .Width = Me.SpcContainer.Width
            .Height = Me.SpcContainer.Height
        End With

        AddHandler FrmToolbox.FormClosing, AddressOf FrmToolbox_FormClosing

        Me.TsbAusblendung.Image = Nothing
        ' Assigning the property to itself runs its setter, which copies the designer's header
        ' color onto both header buttons.
        Me.FarbeKopfzeile = Me.FarbeKopfzeile

        Me.TspAusblendung.Renderer = New ClassRendererAusblendung

    End Sub

    'Konstruktor 
    Public Sub New()

        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()

        ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.
        Me.Initialisieren()

    End Sub

    '----------------------------------------PanKopfleiste_Paint---------------------------------------------------------------
    Private Sub PanKopfleiste_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles PanKopfleiste.Paint
        ' Text starts 4 pixels from the left, or 20 when the 16x16 image is drawn first at (4,4).
        ' Title is drawn white while this control holds focus and black otherwise; Enter and Leave
        ' invalidate the header so this is repainted when focus changes.
        Dim Abstand As Int32 = 0

        If Me.Bild IsNot Nothing Then
            e.Graphics.DrawImage(Me.Bild, New Rectangle(4, 4, 16, 16))
            Abstand = 16
        End If

        If Me.ContainsFocus Then
            e.Graphics.DrawString(Me.Titel, Me.Font, Brushes.White, 4 + Abstand, 4.0!)
        Else
            e.Graphics.DrawString(Me.Titel, Me.Font, Brushes.Black, 4 + Abstand, 4.0!)
        End If

    End Sub

    '----------------------------------------SaveLayoutToRegistry---------------------------------------------------------------
    Public Sub SaveLayoutToRegistry()
        Dim Index As Int32 = 0
        Dim Frm As FrmMuster
        Dim FrmHauptform As FHauptform

        ' Reg is opened for writing once and closed at the end; every SetValue in between goes to
        ' that one key.
        Reg.OpenForWrite("Software\Example Instruments\ADwin\Settings\Layout")

        ' Windows are numbered across both lists, upper first, so for upper FPar and lower
        ' FProcess and FProject the values are "FPar Oben", "FProcess Unten" and "FProject Unten"
        ' at indices 0, 1 and 2.
        For Each Frm In ClaFensterListeOben
            Reg.SetValue("ToolboxWindow" & Index.ToString, Frm.Name & " Oben")
            Index += 1
        Next

        For Each Frm In ClaFensterListeUnten
            Reg.SetValue("ToolboxWindow" & Index.ToString, Frm.Name & " Unten")
            Index += 1
        Next

        ' The front panel of each half is Controls(0); its Tag is the form name set when the
        ' window was docked, or an empty string when the half holds nothing.
        If SpcContainer.Panel1.Controls.Count > 0 Then
            Reg.SetValue("ToolboxTopFocus", SpcContainer.Panel1.Controls(0).Tag)
        Else
            Reg.SetValue("ToolboxTopFocus", "")
        End If

        If SpcContainer.Panel2.Controls.Count > 0 Then
            Reg.SetValue("ToolboxBottomFocus", SpcContainer.Panel2.Controls(0).Tag)
        Else
            Reg.SetValue("ToolboxBottomFocus", "")
        End If

        Reg.SetValue("ToolboxSplitterDistance", SpcContainer.SplitterDistance)
        Reg.SetValue("ToolboxWidth", PanHaupt.Width)
        ' Floating state is the visibility of the floating window, and its rectangle is saved
        ' whether or not it is visible; the hidden flag is taken as the header panel being
        ' invisible.
        Reg.SetValue("ToolboxInWindow", FrmToolbox.Visible)
        Reg.SetValue("ToolboxWindowRect", New Rectangle(FrmToolbox.Location.X, FrmToolbox.Location.Y, FrmToolbox.Size.Width, FrmToolbox.Size.Height))
        Reg.SetValue("ToolboxIsHiddeen", Not PanKopfleiste.Visible)

        FrmHauptform = FHauptform
        Reg.SetValue("MainWindowRect", New Rectangle(FrmHauptform.LastLocation.X, FrmHauptform.LastLocation.Y, FrmHauptform.LastSize.Width, FrmHauptform.LastSize.Height))
        Reg.SetValue("MainWindowMaximized", FrmHauptform.WindowState = FormWindowState.Maximized)

        Reg.SetValue("ToolStripStandardVisible", FrmHauptform.MenuItemStandardToolbar.Checked)
        Reg.SetValue("ToolStripEditorVisible", FrmHauptform.MenuItemEditorToolbar.Checked)
        Reg.SetValue("StatusBarVisible", FrmHauptform.MenuItemStatusBar.Checked)
        Reg.SetValue("ADtoolsBarVisible", FrmHauptform.MenuItemADtoolsToolbar.Checked)
        Reg.SetValue("ADsimBarVisible", FrmHauptform.MIADsimToolbar.Checked)

        Dim ACH As ColumnHeader

        ' Column widths are keyed by column index, so loading matches them to whatever columns sit
        ' at the same positions.
        For Each ACH In FrmHauptform.UcAusgaben.OutputFenster.LV.Columns
            Reg.SetValue("InfoColumnWidth" & ACH.Index, ACH.Width)
        Next

        Reg.SetValue("OutputWindowHeight", FHauptform.UcAusgaben.Height)
        Reg.SetValue("ProjektSpalteDatei", FProject.CHDatei.Width)
        Reg.SetValue("ProjektSpaltePfad", FProject.CHPfad.Width)

        Reg.close()
    End Sub

    '----------------------------------------Versucht die Fenster anzuordnen---------------------------------------------------------------
    Public Function LoadLayoutFromRegistry() As Boolean
        ' Restores the layout written by SaveLayoutToRegistry and returns False without touching
        ' the docked windows when the layout entries are missing or malformed; True means every
        ' step ran, although individual values may have fallen back to defaults.
        Dim Fenster As String
        Dim Dock(2)() As String
        Dim FrmEbene1, FrmEbene2 As String
        Dim FlgInWindow As Boolean
        Dim Index As Int32
        Dim Monitor As Rectangle
        Dim ex As Exception


        Reg.OpenForRead("Software\Example Instruments\ADwin\Settings\Layout")

        ' Exactly three entries, indices 0 to 2, must exist; each must split at spaces into
        ' exactly two parts, so a name containing a space fails the check. Every failure closes
        ' Reg before returning False.
        For Index = 0 To 2
            Fenster = Reg.GetValue("ToolboxWindow" & Index.ToString, "")
            If Fenster = "" Then Reg.close() : Return False

            Dock(Index) = Fenster.Split(" ")

            If Dock(Index).GetLength(0) <> 2 Then Reg.close() : Return False
        Next

        ' Clearing only happens after all three entries passed validation, so a failed load leaves
        ' the current layout untouched.
        PanelsLeeren()

        For Each Dockeintrag As String() In Dock
            ' Unknown window names are skipped; any side text other than "Oben" docks the window
            ' in the lower half.
            Select Case Dockeintrag(0)
                Case "FPar"
                    If CStr(Dockeintrag(1)) = "Oben" Then
                        Docken(FPar, enuDockTyp.Oben)
                    Else
                        Docken(FPar, enuDockTyp.Unten)
                    End If
                Case "FProcess"
                    If CStr(Dockeintrag(1)) = "Oben" Then
                        Docken(FProcess, enuDockTyp.Oben)
                    Else
                        Docken(FProcess, enuDockTyp.Unten)
                    End If
                Case "FProject"
                    If CStr(Dockeintrag(1)) = "Oben" Then
                        Docken(FProject, enuDockTyp.Oben)
                    Else
                        Docken(FProject, enuDockTyp.Unten)
                    End If
            End Select
        Next

        ' The two halves are separate panels, so bringing the upper front window forward and then
        ' the lower one do not interfere; an empty or unknown name leaves the docking order as it
        ' is.
        FrmEbene1 = Reg.GetValue("ToolboxTopFocus", "")
        Select Case FrmEbene1
            Case "FPar"
                FPar.PanMain.BringToFront()
            Case "FProcess"
                FProcess.PanMain.BringToFront()
            Case "FProject"
                FProject.PanMain.BringToFront()
        End Select

        FrmEbene2 = Reg.GetValue("ToolboxBottomFocus", "")
        Select Case FrmEbene2
            Case "FPar"
                FPar.PanMain.BringToFront()
            Case "FProcess"
                FProcess.PanMain.BringToFront()
            Case "FProject"
                FProject.PanMain.BringToFront()
        End Select

        Try
            ' The saved distance can be invalid for the current container size, in which case the
            ' assignment throws and the present distance is kept.
            SpcContainer.SplitterDistance = Reg.GetValue("ToolboxSplitterDistance", SpcContainer.SplitterDistance)
        Catch ex
        End Try

        FlgInWindow = Reg.GetValue("ToolboxInWindow", False)

        If FlgInWindow Then
            ' The floating window is opened first and then moved and sized; a stored width of 0 or
            ' less, including the default -1 for a missing value, keeps the size copied from the
            ' container.
            Me.BtnFenster_Click(Nothing, New EventArgs)
            With Reg.GetValue("ToolboxWindowRect", New Rectangle(-1, -1, -1, -1))
                If .Width > 0 Then
                    FrmToolbox.Location = New Point(.X, .Y)
                    FrmToolbox.Size = New Size(.Width, .Height)
                End If
            End With
        Else
            Me.Width = Reg.GetValue("ToolboxWidth", PanHaupt.Width)
        End If

        ' Hiding is applied last so it works on the width restored just before it.
        If Reg.GetValue("ToolboxIsHiddeen", False) Then Me.BtnAusblenden_Click(Nothing, New EventArgs)

        'Einstellungen aus der Registry.
        'Gibt es schon Einstellungen, dann nimm Sie
        'sonst wähle Default-Werte
        If Reg.GetValue("MainWindowMaximized", False) Then
            FHauptform.WindowState = FormWindowState.Maximized
        Else
            With Reg.GetValue("MainWindowRect", New Rectangle(-1, -1, -1, -1))
                If .Width > 0 Then
                    Monitor = Screen.FromControl(FHauptform).WorkingArea
                    ' The saved position is used only if its top-left corner lies left of and
                    ' above the right and bottom edges of the working area of the screen
                    ' containing the main form; for example X = 3000 against a right edge of 1920
                    ' keeps the current position.
                    If (.X < Monitor.Right) And (.Y < Monitor.Bottom) Then
                        FHauptform.Location = New Point(.X, .Y)
                        FHauptform.Size = New Size(.Width, .Height)
                    End If
                End If
            End With
        End If

        With FHauptform
            .MenuItemStandardToolbar.Checked = Reg.GetValue("ToolStripStandardVisible", True)
            .MenuItemEditorToolbar.Checked = Reg.GetValue("ToolStripEditorVisible", True)
            .MenuItemStatusBar.Checked = Reg.GetValue("StatusBarVisible", True)
            .MenuItemADtoolsToolbar.Checked = Reg.GetValue("ADtoolsBarVisible", True)
            .MIADsimToolbar.Checked = Reg.GetValue("ADsimBarVisible", True)

            Dim ACH As ColumnHeader
            Dim Width As Int32

            For Each ACH In .UcAusgaben.OutputFenster.LV.Columns
                ' The default of -1 means a column without a saved width keeps its designer width.
                Width = Reg.GetValue("InfoColumnWidth" & CStr(ACH.Index), -1)
                If Width > 0 Then ACH.Width = Width
            Next

            Index = CInt(Reg.getValue("OutputWindowHeight", FHauptform.UcAusgaben.Height))
            ' Output area height is held to at least 80, so a stored 0 or 50 becomes 80.
            If Index < 80 Then Index = 80
            FHauptform.UcAusgaben.Height = Index
        End With

        Try
            ' Project column widths default to 130 and 100 and are held to at least 10; a value
            ' that cannot be converted throws and leaves both columns, or the second one,
            ' unchanged.
            Index = Math.Max(CInt(Reg.getValue("ProjektSpalteDatei", 130)), 10)
            FProject.CHDatei.Width = Index
            Index = Math.Max(CInt(Reg.getValue("ProjektSpaltePfad", 100)), 10)
            FProject.CHPfad.Width = Index
        Catch ex
        End Try

        Reg.close()

        Return True
    End Function

    ''' <summary>
    ''' Draws the collapsed strip: a light background with a dark line at its right edge, and each
    ''' button as an outline open on the left side.
    ''' </summary>
    Public Class ClassRendererAusblendung
        Inherits ToolStripRenderer

        Protected Overrides Sub OnRenderToolStripBackground(ByVal e As System.Windows.Forms.ToolStripRenderEventArgs)
            MyBase.OnRenderToolStripBackground(e)

            e.Graphics.FillRectangle(SystemBrushes.ControlLight, e.AffectedBounds)

            e.Graphics.DrawLine(SystemPens.ControlDark, e.AffectedBounds.Width - 1, 0, e.AffectedBounds.Width - 1, e.AffectedBounds.Height - 1)

        End Sub

        Protected Overrides Sub OnRenderButtonBackground(ByVal e As System.Windows.Forms.ToolStripItemRenderEventArgs)
            MyBase.OnRenderButtonBackground(e)

            Dim R As RectangleF = CType(e.Item.Bounds, RectangleF)

            ' Outline with the right corners cut by two pixels; for a 24 by 80 button the points
            ' are (0,0), (21,0), (23,2), (23,77), (21,79), (0,79). Only the left edge is left
            ' undrawn.
            Dim Points() As Point = New Point() {New Point(0, 0), New Point(CInt(R.Width) - 3, 0), New Point(R.Width - 1, 2), New Point(CInt(R.Width) - 1, CInt(R.Height) - 3), New Point(CInt(R.Width) - 3, CInt(R.Height) - 1), New Point(0, CInt(R.Height) - 1)}

            ' The cast means only ToolStripButton items can be drawn here; a hovered button gets
            ' the lightest system color as both background and fill.
            If CType(e.Item, ToolStripButton).Selected Then
                e.Item.BackColor = SystemColors.ControlLightLight
                e.Graphics.FillRectangle(SystemBrushes.ControlLightLight, e.Item.Bounds)
            End If

            e.Graphics.DrawLines(SystemPens.ControlDark, Points)
        End Sub

    End Class

    Private Sub ClassUcDockManager_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Enter
        ' Fixed header color while the control holds focus; FarbeKopfzeile is not changed, so its
        ' getter returns this color while focused.
        Dim ClaColor As Color = Color.FromArgb(255, 49, 106, 197)

        Me.PanKopfleiste.BackColor = ClaColor
        Me.BtnAusblenden.BackColor = ClaColor
        Me.BtnAusblenden.ForeColor = ClaColor
        Me.BtnFenster.BackColor = ClaColor
        Me.BtnFenster.ForeColor = ClaColor

        PanKopfleiste.Invalidate()
    End Sub

    Private Sub ClassUcDockManager_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Leave
        ' On leaving, the header takes the strip's background color, not the value last set
        ' through FarbeKopfzeile.
        Me.PanKopfleiste.BackColor = Me.TspAusblendung.BackColor

        Me.BtnAusblenden.BackColor = Me.TspAusblendung.BackColor
        Me.BtnAusblenden.ForeColor = Me.TspAusblendung.BackColor

        Me.BtnFenster.BackColor = Me.TspAusblendung.BackColor
        Me.BtnFenster.ForeColor = Me.TspAusblendung.BackColor

        PanKopfleiste.Invalidate()
    End Sub

End Class
End Namespace
