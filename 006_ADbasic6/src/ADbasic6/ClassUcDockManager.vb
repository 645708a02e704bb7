' Provides a side panel that docks tool windows into an upper and a lower half of a split
' container, either in place or in a floating tool form. Each window is kept in exactly one of two
' lists. Any change to the lists goes through Docken or the Anchor methods, which then call
' FensterEinstellen to re-parent each window's main panel and rebuild its tab strip. The panel can
' also collapse to a narrow strip, and it tints its header while it has focus. The layout,
' together with several main-window settings, is written to and restored from the registry through
' Reg.
Imports System.ComponentModel

Namespace ADbasic6
Public Class ClassUcDockManager

  ''' <summary>
  ''' Gibt an ob die angelegten Fenster aktive LostEvents haben.
  ''' </summary>
  Public Sub ActiveLostEvents_Anzeigen(ByVal Aktive As Boolean)
    ' Toolbox
    For Each Frm As FrmMuster In ClaFensterListeOben
      For Each TsbItem As ToolStripItem In Frm.TspUnten.Items
        If TsbItem.Text = "Processes" Then
          If Aktive = True Then
            TsbItem.ForeColor = Color.Red
          Else
            TsbItem.ForeColor = Color.Black
          End If
        End If
      Next
    Next
    For Each Frm As FrmMuster In ClaFensterListeUnten
      For Each TsbItem As ToolStripItem In Frm.TspUnten.Items
        If TsbItem.Text = "Processes" Then
          If Aktive = True Then
            TsbItem.ForeColor = Color.Red
          Else
            TsbItem.ForeColor = Color.Black
          End If
        End If
      Next
    Next

  End Sub


  ''' <summary>
  ''' Renderer for the collapsed strip. It fills a light background and draws a dark line down the
  ''' right edge, and each button is drawn as a tab that is open on the left side.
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
      Dim TSB As ToolStripItem = e.Item
      Dim Rechteck As RectangleF = TSB.Bounds
      ' Outline of a tab with cut corners on the right side. For a button 40 wide and 20 high, the
      ' points are (0,0), (37,0), (39,2), (39,17), (37,19) and (0,19).
      Dim Punkte = New Point() {New Point(0, 0), New Point(CInt(Rechteck.Width) - 3, 0), New Point(CInt(Rechteck.Width - 1), 2), New Point(CInt(Rechteck.Width) - 1, CInt(Rechteck.Height) - 3), New Point(CInt(Rechteck.Width) - 3, CInt(Rechteck.Height) - 1), New Point(0, CInt(Rechteck.Height) - 1)}
      ' A selected button gets the lightest fill before its outline is drawn, so the outline stays
      ' on top of the fill.
      If CType(e.Item, ToolStripButton).Selected Then
        e.Item.BackColor = SystemColors.ControlLightLight
        e.Graphics.FillRectangle(SystemBrushes.ControlLightLight, e.Item.Bounds)
      End If
      e.Graphics.DrawLines(SystemPens.ControlDark, Punkte)

    End Sub

  End Class

  Enum enuDockTyp
    Oben
    Unten
  End Enum

  ''' <summary>
  ''' Image shown both on the collapsed strip button and in the header painted by
  ''' PanKopfleiste_Paint.
  ''' </summary>
  <DefaultValue(GetType(Image), "Nothing")> _
  Public Property Bild As Image
    Get
      Return TsbAusblendung.Image
    End Get
    Set(ByVal value As Image)
      TsbAusblendung.Image = value
    End Set
  End Property

  Public Property FarbeKopfzeile As Color
    Get
      Return PanKopfleiste.BackColor
    End Get
    Set(ByVal value As Color)
      ' The buttons take the header color as both their back color and their fore color, so they
      ' blend into the header.
      PanKopfleiste.BackColor = value
      BtnAusblenden.BackColor = value
      BtnAusblenden.ForeColor = value
      BtnFenster.BackColor = value
      BtnFenster.ForeColor = value
    End Set
  End Property

  Public Property Titel As String
    Get
      Return TsbAusblendung.Text
    End Get
    Set(ByVal value As String)
      TsbAusblendung.Text = value
    End Set
  End Property

  Private ClaSplitter As System.Windows.Forms.Splitter = Nothing

  ''' <summary>
  ''' Setting the splitter hooks its SplitterMoved event. PanelsLeeren, the collapse and float
  ''' actions, and the focus handling all skip the splitter while it is Nothing.
  ''' </summary>
  Public Property Splitter As Splitter
    Get
      Return ClaSplitter
    End Get
    Set(ByVal value As Splitter)
      ClaSplitter = value
      If ClaSplitter IsNot Nothing Then
        AddHandler ClaSplitter.SplitterMoved, AddressOf ClaSplitter_SplitterMoved
      End If
    End Set
  End Property
  Private Sub ClaSplitter_SplitterMoved(ByVal sender As Object, ByVal e As System.Windows.Forms.SplitterEventArgs)
    ClaSplitter.Focus()
  End Sub


  ''' <summary>
  ''' Windows docked in the upper half and in the lower half. FensterListeAdd and FensterListeRemove
  ''' pair list membership with the hooking and unhooking of the window's docking menu handlers.
  ''' </summary>
  Private ClaFensterListeOben As New List(Of FrmMuster)
  Private ClaFensterListeUnten As New List(Of FrmMuster)

  ''' <summary>
  ''' Floating host for SpcContainer. It is created once in Initialisieren and only hidden
  ''' afterwards, never disposed.
  ''' </summary>
  Private FrmToolbox As Form
  ''' <summary>
  ''' setzt den Dieses Usercontrol wieder auf Initialzustand zurück
  ''' </summary>
  Public Sub PanelsLeeren()
    ' Removes windows from the end of the list until it is empty, and unhooks the menu handlers of
    ' each one.
    While ClaFensterListeOben.Count > 0
      FensterListeRemove(ClaFensterListeOben, ClaFensterListeOben(ClaFensterListeOben.Count - 1))
    End While
    While ClaFensterListeUnten.Count > 0
      FensterListeRemove(ClaFensterListeUnten, ClaFensterListeUnten(ClaFensterListeUnten.Count - 1))
    End While
    PanHaupt.Visible = True
    PanKopfleiste.Visible = True
    TspAusblendung.Visible = False
    If ClaSplitter IsNot Nothing Then ClaSplitter.Visible = True
    SpcContainer.Parent = PanHaupt
    ' Restores the default docked width, passed through the DPI helper. FrmToolbox must already
    ' exist here, which the constructor ensures.
    Me.Width = Mit_DPIFaktor_umrechnen(301)
    FrmToolbox.Visible = False
  End Sub
  ''' <summary>
  ''' Moves the window's main panel into the chosen half of SpcContainer and hides the form itself.
  ''' The menu item for the current half is disabled, so only the other half can be chosen.
  ''' </summary>
  Public Sub FensterEinstellen(ByVal Frm As FrmMuster, ByVal enuDockTyp As enuDockTyp)

    Select Case enuDockTyp
      Case ClassUcDockManager.enuDockTyp.Oben
        Frm.TsmiEindockenOben.Enabled = False
        Frm.TsmiEindockenUnten.Enabled = True
        Frm.PanMain.Parent = SpcContainer.Panel1
        Frm.Visible = False

      Case ClassUcDockManager.enuDockTyp.Unten
        Frm.TsmiEindockenOben.Enabled = True
        Frm.TsmiEindockenUnten.Enabled = False
        Frm.PanMain.Parent = SpcContainer.Panel2
        Frm.Visible = False


    End Select

  End Sub
  ''' <summary>
  ''' Applies both lists to the UI. Each window is re-parented, and when a half holds two or more
  ''' windows, every window there gets one tab button per window in that half, with its own tab
  ''' checked. A half with no windows is collapsed.
  ''' </summary>
  Public Sub FensterEinstellen()

    For Each Frm In ClaFensterListeOben
      FensterEinstellen(Frm, ClassUcDockManager.enuDockTyp.Oben)
      If ClaFensterListeOben.Count > 1 Then
        Frm.TspUnten.Items.Clear()
        For Each TsbFrm As FrmMuster In ClaFensterListeOben
          ' The Tag keeps a link to the window, so Auswahl_Click can find which panel to raise.
          Dim TSB = New ToolStripButton(TsbFrm.Text)
          TSB.Tag = TsbFrm
          AddHandler TSB.Click, AddressOf Auswahl_Click
          If Frm Is TsbFrm Then TSB.Checked = True
          Frm.TspUnten.Items.Add(TSB)
        Next
        Frm.TspUnten.Visible = True
      Else
        Frm.TspUnten.Visible = False
        Frm.TspUnten.Items.Clear()
      End If
    Next
    For Each Frm In ClaFensterListeUnten
      FensterEinstellen(Frm, ClassUcDockManager.enuDockTyp.Unten)
      If ClaFensterListeUnten.Count > 1 Then
        Frm.TspUnten.Items.Clear()
        For Each TsbFrm As FrmMuster In ClaFensterListeUnten
          Dim TSB = New ToolStripButton(TsbFrm.Text)
          TSB.Tag = TsbFrm
          AddHandler TSB.Click, AddressOf Auswahl_Click
          If Frm Is TsbFrm Then TSB.Checked = True
          Frm.TspUnten.Items.Add(TSB)
        Next
        Frm.TspUnten.Visible = True
      Else
        Frm.TspUnten.Visible = False
        Frm.TspUnten.Items.Clear()
      End If
    Next

    SpcContainer.Panel1Collapsed = ClaFensterListeOben.Count = 0
    SpcContainer.Panel2Collapsed = ClaFensterListeUnten.Count = 0


  End Sub


  ''' <summary>
  ''' Switches the visible window in a half. Controls(0) is the panel that currently sits on top.
  ''' Its doEventInDenHintergrund gets the flag Traffer, and the switch happens only if Traffer is
  ''' still False afterwards. Clicking the tab of the panel already on top raises it again. Any
  ''' exception here is swallowed.
  ''' </summary>
  Private Sub Auswahl_Click(ByVal sender As Object, ByVal e As EventArgs)
    Try
      Dim Frm = CType(CType(sender, ToolStripButton).Tag, FrmMuster)
      Dim ParentPan = CType(Frm.PanMain.Parent, Panel)
      If Frm.PanMain IsNot ParentPan.Controls(0) Then
        Dim Traffer As Boolean = False
        CType(ParentPan.Controls(0), PanelEx).doEventInDenHintergrund(Traffer)
        If Traffer = False Then
          Frm.PanMain.BringToFront()
        End If
      Else
        Frm.PanMain.BringToFront()
      End If

    Catch ex As Exception

    End Try
  End Sub
  ''' <summary>
  ''' Only windows in the lower list are searched, because the menu item that docks a window to the
  ''' top is enabled only for those windows.
  ''' </summary>
  Private Sub TBOben_Click(ByVal sender As Object, ByVal e As EventArgs)
    For Each Frm In ClaFensterListeUnten
      If Frm.TsmiEindockenOben Is CType(sender, ToolStripMenuItem) Then
        Docken(Frm, ClassUcDockManager.enuDockTyp.Oben)
        Exit For
      End If
    Next
  End Sub
  Private Sub TBUnten_Click(ByVal sender As Object, ByVal e As EventArgs)
    For Each Frm In ClaFensterListeOben
      If Frm.TsmiEindockenUnten Is CType(sender, ToolStripMenuItem) Then
        Docken(Frm, ClassUcDockManager.enuDockTyp.Unten)
        Exit For
      End If
    Next
  End Sub
  Private Sub FensterListeAdd(ByVal Liste As List(Of FrmMuster), ByVal Frm As FrmMuster)
    Liste.Add(Frm)
    AddHandler Frm.TsmiEindockenOben.Click, AddressOf TBOben_Click
    AddHandler Frm.TsmiEindockenUnten.Click, AddressOf TBUnten_Click
  End Sub
  Private Sub FensterListeRemove(ByVal Liste As List(Of FrmMuster), ByVal Frm As FrmMuster)
    Liste.Remove(Frm)
    RemoveHandler Frm.TsmiEindockenOben.Click, AddressOf TBOben_Click
    RemoveHandler Frm.TsmiEindockenUnten.Click, AddressOf TBUnten_Click
  End Sub
  ''' <summary>
  ''' The panel's Tag is set to the form name, which SaveLayoutToRegistry later reads from the top
  ''' panel of each half. Removing the window from the other list first makes sure it ends up in
  ''' only one list.
  ''' </summary>
  Public Sub ObenAndocken(ByVal F As FrmMuster)
    F.PanMain.Tag = F.Name
    FensterListeRemove(ClaFensterListeUnten, F)
    FensterListeAdd(ClaFensterListeOben, F)
    FensterEinstellen()
  End Sub
  Public Sub UntenAndocken(ByVal F As FrmMuster)
    F.PanMain.Tag = F.Name
    FensterListeRemove(ClaFensterListeOben, F)
    FensterListeAdd(ClaFensterListeUnten, F)
    FensterEinstellen()

  End Sub
  Public Sub Docken(ByVal F As FrmMuster, ByVal DTyp As enuDockTyp)
    Select Case DTyp
      Case enuDockTyp.Oben
        ObenAndocken(F)
      Case enuDockTyp.Unten
        UntenAndocken(F)
    End Select
  End Sub
  ''' <summary>
  ''' The cursor stays HSplit while the split is dragged and goes back to default when the move
  ''' ends.
  ''' </summary>
  Private Sub SpcContainer_SplitterMoving(ByVal sender As Object, ByVal e As System.Windows.Forms.SplitterCancelEventArgs) Handles SpcContainer.SplitterMoving
    Me.Cursor = Cursors.HSplit
  End Sub

  Private Sub SpcContainer_SplitterMoved(ByVal sender As Object, ByVal e As System.Windows.Forms.SplitterEventArgs) Handles SpcContainer.SplitterMoved
    Me.Cursor = Cursors.Default
    If ClaSplitter IsNot Nothing Then ClaSplitter.Focus()
  End Sub

  ''' <summary>
  ''' Collapses to the strip. PanHaupt keeps its width while it is hidden, and TsbAusblendung_Click
  ''' reuses that width to restore the panel.
  ''' </summary>
  Private Sub BtnAusblenden_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnAusblenden.Click
    PanKopfleiste.Visible = False
    PanHaupt.Visible = False
    If ClaSplitter IsNot Nothing Then ClaSplitter.Visible = False
    TspAusblendung.Visible = True
    Me.Width = TspAusblendung.Width
  End Sub

  ''' <summary>
  ''' Floats the panel. The split container is moved into the tool form at its current size, and
  ''' this control shrinks to zero width. FrmToolbox_FormClosing reverses these steps.
  ''' </summary>
  Private Sub BtnFenster_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnFenster.Click
    With FrmToolbox
      .Width = SpcContainer.Width
      .Height = SpcContainer.Height
      .Text = Titel
      .Icon = ProgrammIcon
      SpcContainer.Parent = FrmToolbox
      .Owner = FHauptform
      Me.Width = 0
      If ClaSplitter IsNot Nothing Then ClaSplitter.Visible = False
      FrmToolbox.Show()
    End With
  End Sub

  Private Sub TsbAusblendung_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TsbAusblendung.Click
    Me.Width = PanHaupt.Width
    If ClaSplitter IsNot Nothing Then Me.Width += ClaSplitter.Width
    TspAusblendung.Visible = False
    If ClaSplitter IsNot Nothing Then ClaSplitter.Visible = True
    PanHaupt.Visible = True
    PanKopfleiste.Visible = True
  End Sub
  ''' <summary>
  ''' Puts the container back into PanHaupt. When the user closes the form, the close is cancelled
  ''' and the form is hidden, so the same FrmToolbox instance can be shown again.
  ''' </summary>
  Private Sub FrmToolbox_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs)
    Me.Width = SpcContainer.Width
    If ClaSplitter IsNot Nothing Then ClaSplitter.Visible = True
    SpcContainer.Parent = PanHaupt
    If e.CloseReason = CloseReason.UserClosing Then
      e.Cancel = True
    End If
    FrmToolbox.Visible = False
  End Sub
  Private Sub Initialisieren()
    TspAusblendung.Visible = False
    FrmToolbox = New Form
    With FrmToolbox
      .ShowInTaskbar = False
      .FormBorderStyle = Windows.Forms.FormBorderStyle.SizableToolWindow
      .Width = SpcContainer.Width
      .Height = SpcContainer.Height
    End With

    AddHandler FrmToolbox.FormClosing, AddressOf FrmToolbox_FormClosing

    TsbAusblendung.Image = Nothing
    ' Assigning the property to itself copies the header color, as set in the designer, onto both
    ' buttons.
    FarbeKopfzeile = FarbeKopfzeile

    TspAusblendung.Renderer = New ClassRendererAusblendung

  End Sub
  Public Sub New()

    ' This call is required by the Windows Form Designer.
    InitializeComponent()

    ' Add any initialization after the InitializeComponent() call.
    Initialisieren()

  End Sub

  Private Sub PanKopfleiste_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles PanKopfleiste.Paint
    ' With an image, the title moves 16 pixels to the right. For example, it is drawn at x=20
    ' instead of x=4.
    Dim Versatz As Integer = 0
    If Bild IsNot Nothing Then
      e.Graphics.DrawImage(Bild, New Rectangle(4, 4, 16, 16))
      Versatz = 16
    End If
    ' The title is white while focus is inside the control and black otherwise. The Enter and
    ' Leave handlers call Invalidate so that this paint runs again.
    If Me.ContainsFocus Then
      e.Graphics.DrawString(Titel, Me.Font, Brushes.White, 4 + Versatz, 4)
    Else
      e.Graphics.DrawString(Titel, Me.Font, Brushes.Black, 4 + Versatz, 4)
    End If

  End Sub

  Public Sub SaveLayoutToRegistry()
    Reg.OpenForWrite("Software\GaltaTor GmbH\ADwin\TiCo\Settings\Layout")
    ' One counter runs through both lists. For example, with two upper and two lower windows, the
    ' entries are ToolboxWindow0 and ToolboxWindow1 with "Oben", then ToolboxWindow2 and
    ' ToolboxWindow3 with "Unten". The values are "Name Position", which LoadLayoutFromRegistry
    ' splits on the space.
    Dim i As Integer = 0
    For Each Frm As FrmMuster In ClaFensterListeOben
      Reg.SetValue("ToolboxWindow" & i.ToString, Frm.Name & " " & "Oben")
      i += 1
    Next
    For Each Frm As FrmMuster In ClaFensterListeUnten
      Reg.SetValue("ToolboxWindow" & i.ToString, Frm.Name & " " & "Unten")
      i += 1
    Next
    ' Controls(0) is the panel on top in that half. Its Tag holds the form name set by
    ' ObenAndocken or UntenAndocken.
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
    Reg.SetValue("ToolboxInWindow", FrmToolbox.Visible)
    Reg.SetValue("ToolboxWindowRect", New Rectangle(FrmToolbox.Location.X, FrmToolbox.Location.Y, FrmToolbox.Size.Width, FrmToolbox.Size.Height))
    Reg.SetValue("ToolboxIsHiddeen", PanKopfleiste.Visible = False)

    With FHauptform
      Reg.SetValue("MainWindowRect", New Rectangle(.LastLocation.X, .LastLocation.Y, .LastSize.Width, .LastSize.Height))
      Reg.SetValue("MainWindowMaximized", .WindowState = FormWindowState.Maximized)
      Reg.SetValue("ToolStripStandardVisible", .MenuItemStandardToolbar.Checked)
      Reg.SetValue("ToolStripEditorVisible", .MenuItemEditorToolbar.Checked)
      Reg.SetValue("StatusBarVisible", .MenuItemStatusBar.Checked)
      Reg.SetValue("ADtoolsBarVisible", .MenuItemADtoolsToolbar.Checked)

      For Each C As ColumnHeader In .UcAusgaben.OutputFenster.LV.Columns
        Reg.SetValue("InfoColumnWidth" & C.Index, C.Width)
      Next
    End With
    Reg.SetValue("OutputWindowHeight", FHauptform.UcAusgaben.Height)

    Reg.SetValue("ProjektSpalteDatei", FProject.CHDatei.Width)
    Reg.SetValue("ProjektSpaltePfad", FProject.CHPfad.Width)

    Reg.close()
  End Sub

  ''' <summary>
  ''' Returns False without changing the layout unless ToolboxWindow0 through ToolboxWindow3 all
  ''' exist and each splits into exactly two words. PanelsLeeren runs only after this check passes.
  ''' </summary>
  Public Function LoadLayoutFromRegistry() As Boolean
    Reg.OpenForRead("Software\GaltaTor GmbH\ADwin\TiCo\Settings\Layout")
    Dim Wert As String
    Dim Daten(3)() As String
    For i As Integer = 0 To 3
      Wert = Reg.getValue("ToolboxWindow" & i.ToString, "")
      If Wert = "" Then
        Reg.close()
        Return False
      End If
      Daten(i) = Wert.Split(" "c)
      If Daten(i).GetLength(0) <> 2 Then
        Reg.close()
        Return False
      End If
    Next

    PanelsLeeren()
    ' Windows are docked in their saved order, which rebuilds the list order and so the tab order.
    ' Any position word other than "Oben" docks the window at the bottom, and unknown names are
    ' skipped.
    For Each SplitDaten() As String In Daten

      Select Case SplitDaten(0)
        Case "FPar"
          If SplitDaten(1) = "Oben" Then
            Docken(FPar, ClassUcDockManager.enuDockTyp.Oben)
          Else
            Docken(FPar, ClassUcDockManager.enuDockTyp.Unten)
          End If

        Case "FProcess"
          If SplitDaten(1) = "Oben" Then
            Docken(FProcess, ClassUcDockManager.enuDockTyp.Oben)
          Else
            Docken(FProcess, ClassUcDockManager.enuDockTyp.Unten)
          End If
        Case "FProject"
          If SplitDaten(1) = "Oben" Then
            Docken(FProject, ClassUcDockManager.enuDockTyp.Oben)
          Else
            Docken(FProject, ClassUcDockManager.enuDockTyp.Unten)
          End If
        Case "FRegister"
          If SplitDaten(1) = "Oben" Then
            Docken(FRegister, ClassUcDockManager.enuDockTyp.Oben)
          Else
            Docken(FRegister, ClassUcDockManager.enuDockTyp.Unten)
          End If

      End Select


    Next


    ' Raising the saved front panel of each half brings back the tab that was on top in the upper
    ' and the lower half.
    Dim WertOben As String = Reg.getValue("ToolboxTopFocus", "")
    Select Case WertOben
      Case "FPar"
        FPar.PanMain.BringToFront()
      Case "FProcess"
        FProcess.PanMain.BringToFront()
      Case "FProject"
        FProject.PanMain.BringToFront()
      Case "FRegister"
        FRegister.PanMain.BringToFront()
    End Select
    Dim WertUnten As String = Reg.getValue("ToolboxBottomFocus", "")
    Select Case WertUnten
      Case "FPar"
        FPar.PanMain.BringToFront()
      Case "FProcess"
        FProcess.PanMain.BringToFront()
      Case "FProject"
        FProject.PanMain.BringToFront()
      Case "FRegister"
        FRegister.PanMain.BringToFront()
    End Select

    Try
      ' Setting SplitterDistance to a value that does not fit the current container size throws,
      ' so a stale value is ignored in that case.
      SpcContainer.SplitterDistance = Reg.getValue("ToolboxSplitterDistance", SpcContainer.SplitterDistance)
    Catch ex As Exception

    End Try

    ' The panel is floated first, then the saved rectangle is applied. The default rectangle has
    ' width -1, so when none was saved the size from BtnFenster_Click is kept.
    If Reg.getValue("ToolboxInWindow", False) = True Then
      BtnFenster_Click(Nothing, New EventArgs)
      Dim Rect = CType(Reg.getValue("ToolboxWindowRect", New Rectangle(-1, -1, -1, -1)), Rectangle)
      If Rect.Width > 0 Then
        FrmToolbox.Location = New Point(Rect.X, Rect.Y)
        FrmToolbox.Size = New Size(Rect.Width, Rect.Height)
      End If
    Else
      Me.Width = Reg.getValue("ToolboxWidth", PanHaupt.Width)
    End If
    ' The collapse is applied after the width, so that it overrides the docked width.
    If Reg.getValue("ToolboxIsHiddeen", False) = True Then
      BtnAusblenden_Click(Nothing, New EventArgs)
    End If

    If Reg.getValue("MainWindowMaximized", False) = True Then
      FHauptform.WindowState = FormWindowState.Maximized
    Else
      Dim Rect = CType(Reg.getValue("MainWindowRect", New Rectangle(-1, -1, -1, -1)), Rectangle)
      If Rect.Width > 0 Then
        Dim Screen As Rectangle = System.Windows.Forms.Screen.FromControl(FHauptform).WorkingArea

        ' The saved position is used only when its top-left corner lies left of and above the
        ' right and bottom edges of the working area of the screen that shows the main form.
        If Rect.X < Screen.Right And Rect.Y < Screen.Bottom Then
          With FHauptform
            .Location = New Point(Rect.X, Rect.Y)
            .Size = New Size(Rect.Width, Rect.Height)
          End With
        End If
      End If
    End If

    With FHauptform
      .MenuItemStandardToolbar.Checked = Reg.getValue("ToolStripStandardVisible", True)
      .MenuItemEditorToolbar.Checked = Reg.getValue("ToolStripEditorVisible", True)
      .MenuItemStatusBar.Checked = Reg.getValue("StatusBarVisible", True)
      .MenuItemADtoolsToolbar.Checked = Reg.getValue("ADtoolsBarVisible", True)

      For Each C As ColumnHeader In .UcAusgaben.OutputFenster.LV.Columns
        Dim Breite As Integer = Reg.getValue("InfoColumnWidth" & C.Index, -1)
        ' The default -1 means no width was saved, so the column keeps its current width.
        If Breite > 0 Then
          C.Width = Breite
        End If
      Next
    End With


    Dim Hoehe As Integer = Reg.getValue("OutputWindowHeight", FHauptform.UcAusgaben.Height)
    ' The height is raised to at least 80. For example, a stored 30 becomes 80.
    If Hoehe < 80 Then Hoehe = 80
    FHauptform.UcAusgaben.Height = Hoehe

    Try
      ' Widths are read with defaults of 130 and 100 and raised to at least 10.
      Dim Breite As Integer = Math.Max(Reg.getValue("ProjektSpalteDatei", 130), 10)
      FProject.CHDatei.Width = Breite
      Breite = Math.Max(Reg.getValue("ProjektSpaltePfad", 100), 10)
      FProject.CHPfad.Width = Breite
    Catch ex As Exception

    End Try

    Reg.close()
    Return True
  End Function

  Private Sub ClassUcDockManager_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Enter
    ' A fixed color marks the header while focus is inside the control. Leave resets it to the
    ' strip's background color.
    Dim farbe As Color = Color.FromArgb(255, 49, 106, 197)
    PanKopfleiste.BackColor = farbe
    BtnAusblenden.BackColor = farbe
    BtnAusblenden.ForeColor = farbe
    BtnFenster.BackColor = farbe
    BtnFenster.ForeColor = farbe
    PanKopfleiste.Invalidate()

  End Sub

  Private Sub ClassUcDockManager_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Leave
    PanKopfleiste.BackColor = TspAusblendung.BackColor
    BtnAusblenden.BackColor = TspAusblendung.BackColor
    BtnAusblenden.ForeColor = TspAusblendung.BackColor
    BtnFenster.BackColor = TspAusblendung.BackColor
    BtnFenster.ForeColor = TspAusblendung.BackColor
    PanKopfleiste.Invalidate()
  End Sub
End Class
End Namespace
