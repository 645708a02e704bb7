' A user control that hosts several output panes and uses a row of toolstrip buttons to pick the
' one pane on show. One shared click handler makes the clicked button's pane visible and hides the
' rest. It also checks that button, sets it bold, and moves focus to its pane. Other code returns
' to the output pane by clicking the info button, and a new debug error switches to the debug pane
' only when the output pane reports no error.
Namespace ADbasic6
Public Class UCAusgaben

    ''' <summary>
    ''' Raw pixel height: the constructor applies it unscaled, while StandardLayOut_Setzen passes it
    ''' through the DPI conversion first.
    ''' </summary>
    Private Const DefaultHoehe As Integer = 150 ' Dpi wird weiter unten umgerechnet
    ''' <summary>
    ''' Created lazily from the control's font on the first button click, then shared by every
    ''' button's Font assignment.
    ''' </summary>
    Private FontBold As Font
    Private FontReg As Font

    Public Sub New()

        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()

        ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.
        DebugFenster.Dock = DockStyle.Fill
        DebugFenster.TSB = TSDebug
        OutputFenster.Dock = DockStyle.Fill
        ToDoFenster.Dock = DockStyle.Fill
        ToDoFenster.TSB = TSToDo
        FindDocumentsOfProject.Dock = DockStyle.Fill
        FindDocumentsOfProject.TSB = TSFind
        ParameterScan.Dock = DockStyle.Fill
        Declarations.Dock = DockStyle.Fill
        Tsp.Renderer = New ClassRendererToolstripUnten ' setzen des Unten-Renderers

        ' Runs the shared handler once so the output pane starts visible and its button checked
        ' before the height is set.
        Me.TSInfo.PerformClick() ' im Konstruktor aktualisieren weil sonst das Height nicht stimmt 
        Me.Height = UCAusgaben.DefaultHoehe


    End Sub
    Public Sub StandardLayOut_Setzen()
        Me.Height = Mit_DPIFaktor_umrechnen(UCAusgaben.DefaultHoehe) ' Dpi-Faktor hier berechnen
        OutputFenster.StandardLayout_Setzen()
    End Sub

    Public Sub DebugFenster_Disablen()
        DebugFenster.EnableListview = False
    End Sub

    Public Sub TimingFenster_Disablen()
        TimingFenster.EnableGrid = False
    End Sub


    ''' <summary>
    ''' Each pane's visibility compares against sender, so a click leaves at most one pane visible.
    ''' A TSTiming click shows none, because the timing pane and its button are always hidden here.
    ''' </summary>
    Private Sub TSInfo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TSInfo.Click, TSToDo.Click, TSFind.Click, TSParameterScan.Click, TSDeclarations.Click, TSDebug.Click, TSTiming.Click
        ' Nach dem Aufrufen einer Fehlermeldung muss das Fenster wieder zu sehen sein
        If FontBold Is Nothing Then FontBold = New Font(Me.Font, FontStyle.Bold)
        If FontReg Is Nothing Then FontReg = New Font(Me.Font, FontStyle.Regular)
        TimingFenster.Visible = False
        TSTiming.Visible = False
        TSDebug.Visible = True


        DebugFenster.Visible = (sender Is TSDebug)
        OutputFenster.Visible = (sender Is TSInfo)
        ToDoFenster.Visible = (sender Is TSToDo)
        FindDocumentsOfProject.Visible = (sender Is TSFind)
        ParameterScan.Visible = (sender Is TSParameterScan)
        Declarations.Visible = (sender Is TSDeclarations)
        TSInfo.Checked = (sender Is TSInfo)
        TSToDo.Checked = (sender Is TSToDo)
        TSFind.Checked = (sender Is TSFind)
        TSParameterScan.Checked = (sender Is TSParameterScan)
        TSDeclarations.Checked = (sender Is TSDeclarations)
        TSDebug.Checked = (sender Is TSDebug)

        TSInfo.Font = If(sender Is TSInfo, FontBold, FontReg)
        TSToDo.Font = If(sender Is TSToDo, FontBold, FontReg)
        TSFind.Font = If(sender Is TSFind, FontBold, FontReg)
        TSParameterScan.Font = If(sender Is TSParameterScan, FontBold, FontReg)
        TSDeclarations.Font = If(sender Is TSDeclarations, FontBold, FontReg)
        TSDebug.Font = If(sender Is TSDebug, FontBold, FontReg)
        If sender Is TSInfo Then OutputFenster.Focus()
        If sender Is TSToDo Then ToDoFenster.Focus()
        If sender Is TSFind Then FindDocumentsOfProject.Focus()
        If sender Is TSParameterScan Then ParameterScan.Focus()
        If sender Is TSDeclarations Then Declarations.Focus()
        If sender Is TSDebug Then DebugFenster.Focus()
        ' The declarations pane is refreshed every time it is selected, by clicking its own update
        ' button.
        If sender Is TSDeclarations Then Declarations.TSUpdate.PerformClick()

    End Sub

    Public Sub BringeDasOutPutFensterInDenVordergrund()
        Me.TSInfo.PerformClick()
    End Sub

    Private Sub TSFind_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TSFind.VisibleChanged
        ' Hiding the find button falls back to the output pane so a hidden button never stays
        ' selected.
        If Not TSFind.Visible Then TSInfo.PerformClick()
    End Sub


    Private Sub DebugFenster_Debug_Error_vorhanden(ByVal sebder As System.Object) Handles DebugFenster.Neuer_Debug_Error_vorhanden
        ' falls kein Fehler im Output-Fenster ist, dann zum Debug-Fenster springen
        If OutputFenster.Fehler_vorhanden() = False Then
            ' The Checked test avoids rerunning the handler when the debug pane is already shown.
            If Me.TSDebug.Checked = False Then TSDebug.PerformClick()
        End If
    End Sub
End Class
End Namespace
