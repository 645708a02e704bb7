' Edits the process options of a source document in a modal dialog: `Anzeigen` takes the
' `ClassDateiInfo` of an editor window, and `DateiInfo_Nach_Form` copies its values into the
' controls. `Init_Layout` then shows, hides and stacks the groups according to the processor
' setting in `FCompilerOptions`, the `istT12` check and the `blnADwinSuper` registry flag. If the
' dialog is confirmed, `Form_Nach_DateiInfo` writes the controls back. While the dialog is open,
' the `CheckedChanged` handlers keep the priority, event-source and optimize controls consistent,
' and the `Validating` handlers stop focus from leaving text boxes that hold text `Integer.Parse`
' rejects.
Namespace ADbasic5
Partial Public Class FProcessOptions
    Inherits ADbasic5.FMuster

    ''' <summary>
    ''' Set by `Anzeigen` from the editor window; both transfer methods read and write through it,
    ''' so it must be assigned before either is called.
    ''' </summary>
    Dim DateiInfo As ClassDateiInfo

    ''' <summary>
    ''' Sets `blnADwinSuper` to True only when the key exists and its "User" value, upper-cased,
    ''' equals a fixed keyword. A missing value reads as "" and gives False. A missing key leaves
    ''' the field at its False initializer and the parser flag untouched.
    ''' </summary>
    Private Sub LoadRegistryETCSettings()
        Dim key As Microsoft.Win32.RegistryKey

        'Hole Schlüssel
        key = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\GaltaTor GmbH\ADwin\ETC")

        'Wenn UserKey auch einen Wert hat
        If Not key Is Nothing Then
            'Dann hole den Value
            Me.blnADwinSuper = CType(key.GetValue("User", ""), String).ToUpper = "ADWINSUPER"
            'Nimm ihn zur Warnung bei Win7-OpenCamWindowClass Aufruf
            AlreVia.AdwinParser.BinAdwinSuper = Me.blnADwinSuper
            ' The key is closed only on the path where it was opened.
            key.Close()
        End If
    End Sub


    ''' <summary>
    ''' Schiebe Infos aus DateiInfo in Eigenschaften des Formulars
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub DateiInfo_Nach_Form()
        'ProcessNummer:----------------------------
        'Optimize-Level
        With CBOptimizeLevel
            ' The item list is rebuilt on every call, before `.Text` is set further down, so the
            ' level names offered match the current target.
            .Items.Clear()
            If istT12() Then
                .Items.AddRange(New String() {"1", "2", "3", "fast", "size"})
            Else
                .Items.AddRange(New String() {"1", "2"})
            End If
        End With

        ' A `Processnumber` outside 1 to 15, or an `Eventsource` outside 0 to 2, checks no radio
        ' button, so the previous selection stays.
        With Me.DateiInfo
            Select Case .Processnumber
                Case 1 : Me.RBProcess1.Checked = True
                Case 2 : Me.RBProcess2.Checked = True
                Case 3 : Me.RBProcess3.Checked = True
                Case 4 : Me.RBProcess4.Checked = True
                Case 5 : Me.RBProcess5.Checked = True
                Case 6 : Me.RBProcess6.Checked = True
                Case 7 : Me.RBProcess7.Checked = True
                Case 8 : Me.RBProcess8.Checked = True
                Case 9 : Me.RBProcess9.Checked = True
                Case 10 : Me.RBProcess10.Checked = True
                Case 11 : Me.RBProcess11.Checked = True
                Case 12 : Me.RBProcess12.Checked = True
                Case 13 : Me.RBProcess13.Checked = True
                Case 14 : Me.RBProcess14.Checked = True
                Case 15 : Me.RBProcess15.Checked = True
            End Select

            'Eventsource:----------------------------
            Select Case .Eventsource
                Case 0 : Me.RBEventSourceTimer.Checked = True
                Case 1 : Me.RBEventSourceExternal.Checked = True
                Case 2 : Me.RBEventSourceNone.Checked = True
            End Select 'Eventsource

            'Priority:-------------------------------------
            Me.RBPrioHi.Checked = .PrioritaetHi
            ' Priority and level are both loaded. `Form_Nach_DateiInfo` writes the level back only
            ' when low priority is chosen.
            Me.RBPrioLo.Checked = Not .PrioritaetHi
            Me.CBPriorityLevel.Text = .PrioritaetLowLevel.ToString()

            'Optimize:-------------------------------------
            If .Optimize Then     'Optimize Ja mit Head-Erweiterung
                Me.RBOptimizeYes.Checked = True
                ' With optimize on, the stored level is shown as text through `Opt_LevelToString`.
                ' With it off, the combo is reset to "1" so that a later switch to optimize starts
                ' at level 1.
                Me.CBOptimizeLevel.Text = .Opt_LevelToString()
            Else 'Kein Optimize
                Me.RBOptimizeNo.Checked = True
                Me.CBOptimizeLevel.Text = "1"
            End If

            'Datei:----------------------------------------
            Me.TBStacksize.Text = .Stacksize.ToString()
            Me.TBInitialDelay.Text = .Delay.ToString()
            Me.TBVersion.Text = .Version.ToString()
            'Anzahl der Messwerte
            Me.TBNumberOfLoops.Text = .NumberOfLoops.ToString()

            'ADwinSuper
            Me.RBLongDelayYes.Checked = .Faststop
        End With

    End Sub 'DateiInfo_Nach_Form


    ''' <summary>
    ''' Schiebe Infos aus Eigenschaften des Formulars in DateiInfo
    ''' </summary>
    ''' <remarks></remarks>
    Public Function Form_Nach_DateiInfo() As Boolean

        ' Each checked radio button overwrites `Processnumber` in turn. If none is checked, the
        ' stored number is kept. The same holds for `Eventsource`.
        With Me.DateiInfo
            'ProcessNummer

            If Me.RBProcess1.Checked Then
                .Processnumber = 1
            End If
            If Me.RBProcess2.Checked Then
                .Processnumber = 2
            End If
            If Me.RBProcess3.Checked Then
                .Processnumber = 3
            End If
            If Me.RBProcess4.Checked Then
                .Processnumber = 4
            End If
            If Me.RBProcess5.Checked Then
                .Processnumber = 5
            End If
            If Me.RBProcess6.Checked Then
                .Processnumber = 6
            End If

            If Me.RBProcess7.Checked Then
                .Processnumber = 7
            End If
            If Me.RBProcess8.Checked Then
                .Processnumber = 8
            End If
            If Me.RBProcess9.Checked Then
                .Processnumber = 9
            End If
            If Me.RBProcess10.Checked Then
                .Processnumber = 10
            End If

            If Me.RBProcess11.Checked Then
                .Processnumber = 11
            End If
            If Me.RBProcess12.Checked Then
                .Processnumber = 12
            End If
            If Me.RBProcess13.Checked Then
                .Processnumber = 13
            End If
            If Me.RBProcess14.Checked Then
                .Processnumber = 14
            End If
            If Me.RBProcess15.Checked Then
                .Processnumber = 15
            End If

            'Eventsource:----------------------------
            If Me.RBEventSourceTimer.Checked Then
                .Eventsource = 0
            End If

            If Me.RBEventSourceExternal.Checked Then
                .Eventsource = 1
            End If

            If Me.RBEventSourceNone.Checked Then
                .Eventsource = 2
            End If

            'Anzahl der Messwerte
            .NumberOfLoops = Integer.Parse(Me.TBNumberOfLoops.Text)
            'ADwinSuper
            .Faststop = Me.RBLongDelayYes.Checked

            'Priority:-------------------------------------
            If Me.RBPrioHi.Checked Then
                ' In high priority the low level is not written, so the previous low level
                ' survives for a later switch back.
                .PrioritaetHi = True
            Else
                .PrioritaetHi = False
                ' Each `Integer.Parse` throws on text that is not an integer. The `Validating`
                ' handlers block such text for delay, version, stack size and loops. There is no
                ' handler for `CBPriorityLevel`.
                .PrioritaetLowLevel = Integer.Parse(Me.CBPriorityLevel.Text)
            End If

            'Optimize:-------------------------------------
            If Me.RBOptimizeYes.Checked Then        'Optimize Ja mit Head-Erweiterung
                ' Optimize off stores level 0. Optimize on converts the combo text through
                ' `StringToOpt_Level`.
                .Opt_Level = .StringToOpt_Level(Me.CBOptimizeLevel.Text)
            Else                                'Kein Optimize
                .Opt_Level = 0
            End If
            .Optimize = Me.RBOptimizeYes.Checked

            'Datei:----------------------------------------
            .Delay = Integer.Parse(Me.TBInitialDelay.Text)
            .Version = Integer.Parse(Me.TBVersion.Text)

            .Stacksize = Integer.Parse(Me.TBStacksize.Text)

        End With
        ' Every path that ends normally returns True.
        Return True
    End Function 'Form_Nach_DateiInfo

    ''' <summary>
    ''' Does nothing for a null window or for a file type other than BAS or ADbasic4. In that case
    ''' the status bar is not refreshed either.
    ''' </summary>
    Public Sub Anzeigen(ByVal F As FEditorFenster)
        If F Is Nothing Then Return
        With F
            Me.DateiInfo = .DateiInfo

            If Not (Me.DateiInfo.DateiTyp = ClassDateiInfo.eDateityp.BAS) And Not (Me.DateiInfo.DateiTyp = ClassDateiInfo.eDateityp.ADbasic4) Then
                Exit Sub
            End If

            ' Values are loaded before layout, and layout before `ShowDialog`. On Cancel,
            ' `DateiInfo` is not written back, but the status bar is refreshed in both cases.
            Me.DateiInfo_Nach_Form()
            Me.Init_Layout()
            If Me.ShowDialog(My.Forms.FHauptform.oberstes_Fenster()) = System.Windows.Forms.DialogResult.OK Then
                Me.Form_Nach_DateiInfo()
            End If
            Me.DateiInfo.StatusBar_Aktualisieren()

        End With

    End Sub
    Private Sub TBInitialDelay_Validating(ByVal sender As Object, _
     ByVal e As System.ComponentModel.CancelEventArgs) Handles _
     TBInitialDelay.Validating
        Dim i As Integer
        Try
            i = Integer.Parse(Me.TBInitialDelay.Text)
            If i < 1 Then
                Fehlermeldung(eFehlermeldung.Wert_groesser_0_eingeben, "")
                e.Cancel = True
                Exit Sub
            End If
        Catch ex As Exception
            Fehlermeldung(eFehlermeldung.Integer_eingeben, "")
            e.Cancel = True
            Exit Sub
        End Try
    End Sub

    Private Sub RBPrioLo_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RBPrioLo.CheckedChanged, _
    RBPrioHi.CheckedChanged
        Me.CBPriorityLevel.Enabled = Me.RBPrioLo.Checked
        Me.RBEventSourceExternal.Enabled = Not Me.RBPrioLo.Checked
    End Sub

    Private Sub RBOptimizeYes_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RBOptimizeYes.CheckedChanged, _
    RBOptimizeNo.CheckedChanged
        Me.CBOptimizeLevel.Enabled = Me.RBOptimizeYes.Checked
    End Sub

    ''' <summary>
    ''' Read by `Init_Layout` to decide whether processes 11 to 15 are offered. It is filled from
    ''' the registry during construction.
    ''' </summary>
    Public blnADwinSuper As Boolean = False

    Public Sub New()

        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()
        ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.
        Me.Init()
    End Sub

    Private Sub Init_Layout()
        ' A processor value below 9 selects the older target, here called `se4`. That target hides
        ' the level panels, shows the loop count and the long-delay group, and offers event source
        ' "none".
        Dim se4 As Boolean = (My.Forms.FCompilerOptions.intProcessor < 9) 'Assembler

        If Me.blnADwinSuper And Not se4 Then      'ADwin-Super-Prozessoren anzeigen und positionieren

            Me.RBProcess11.Visible = True
            Me.RBProcess12.Visible = True
            Me.RBProcess13.Visible = True
            Me.RBProcess14.Visible = True
            Me.RBProcess15.Visible = True

            ' With the extra processes shown, the group keeps its full height of 89. Otherwise one
            ' row pitch is removed: if `RBProcess6` sits 20 pixels below `RBProcess1`, the height
            ' becomes 69.
            Me.GBProcess.Height = 89

        Else 'Superprozessoren nicht anzeigen
            Me.RBProcess11.Visible = False
            Me.RBProcess12.Visible = False
            Me.RBProcess13.Visible = False
            Me.RBProcess14.Visible = False
            Me.RBProcess15.Visible = False

            Me.GBProcess.Height = 89 - (Me.RBProcess6.Top - Me.RBProcess1.Top)

        End If

        ' Each group is placed 6 pixels below the bottom of the one above. That is why the heights
        ' must be final before these lines run.
        Me.GBSource.Top = Me.GBProcess.Top + Me.GBProcess.Height + 6
        Me.GBPriority.Top = Me.GBSource.Top + Me.GBSource.Height + 6

        If se4 Then
            Me.GBControlLongDelay.Visible = True
            Me.GBControlLongDelay.Top = Me.GBPriority.Top + Me.GBPriority.Height + 6
            Me.GBOptimize.Top = Me.GBControlLongDelay.Top + Me.GBControlLongDelay.Height + 6
        Else
            Me.GBControlLongDelay.Visible = False
            Me.GBOptimize.Top = Me.GBPriority.Top + Me.GBPriority.Height + 6
        End If

        If My.Forms.FCompilerOptions.Debug_Mode Then
            ' Debug mode makes the optimize group taller so that `LDebugMode` fits.
            Me.GBOptimize.Height = 100
            Me.LDebugMode.Visible = True
        Else
            Me.GBOptimize.Height = 72
            Me.LDebugMode.Visible = False
        End If

        Me.PAllgemein.Top = Me.GBOptimize.Top + Me.GBOptimize.Height + 6

        Me.PPriorityLevel.Visible = Not se4
        Me.POptimizeLevel.Visible = Not se4

        'ADbasic4-Optionen
        Me.LNumberOfLoops.Visible = se4
        Me.TBNumberOfLoops.Visible = se4
        'Anzahl der Messungen in Prozess
        Dim t12 As Boolean = istT12()
        'Stacksize nur bei T12
        Me.LStacksize.Top = Me.LNumberOfLoops.Top
        ' Stack size takes the same slot as the loop count, so that whichever of the two is
        ' visible fills that row.
        Me.TBStacksize.Top = Me.TBNumberOfLoops.Top
        Me.LStacksize.Visible = t12
        Me.TBStacksize.Visible = t12
        If se4 Or t12 Then
            ' The general panel keeps its full height of 135 when a loop-count or stack-size row
            ' is visible. Otherwise it shrinks by the distance from the version row to the loop
            ' row.
            Me.PAllgemein.Height = 135
        Else
            'Bei ADbasic5 und 10 und 11
            Me.PAllgemein.Height = 135 - (Me.TBNumberOfLoops.Top - Me.TBVersion.Top)
        End If
        'Selection von "none" bei ADbasic4
        Me.RBEventSourceNone.Visible = se4


    End Sub 'Init_Layout

    ''' <summary>
    ''' Called from the constructor after `InitializeComponent`, so the registry flag is set before
    ''' the first `Init_Layout`.
    ''' </summary>
    Private Sub Init()
        'SubKeys laden
        Me.LoadRegistryETCSettings()
    End Sub

    ''' <summary>
    ''' External events and low priority exclude each other. This handler disables low priority, its
    ''' level combo and the initial delay, and `RBPrioLo_CheckedChanged` disables the external
    ''' source. Unchecking external re-enables low priority but not the level combo. The combo
    ''' follows the next priority change.
    ''' </summary>
    Private Sub RBEventSourceExternal_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RBEventSourceExternal.CheckedChanged
        Me.RBPrioLo.Enabled = Not Me.RBEventSourceExternal.Checked
        If Me.RBEventSourceExternal.Checked Then
            Me.CBPriorityLevel.Enabled = False
        End If
        Me.TBInitialDelay.Enabled = Not Me.RBEventSourceExternal.Checked
    End Sub

    
    ''' <summary>
    ''' `TBNumberOfLoops.Validating` is also handled by `TBVersion_Validating`, so on bad text both
    ''' handlers run and each cancels and reports.
    ''' </summary>
    Private Sub TBNumberOfLoops_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles TBNumberOfLoops.Validating
        Try
            Dim i As Integer = Integer.Parse(Me.TBNumberOfLoops.Text)
        Catch ex As Exception
            Me.TBNumberOfLoops.Focus()
            Fehlermeldung(ex)
            e.Cancel = True
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' Opens a different help topic depending on the same processor threshold that `Init_Layout`
    ''' uses.
    ''' </summary>
    Private Sub FCompilerOptions_HelpRequested(ByVal sender As Object, ByVal hlpevent As System.Windows.Forms.HelpEventArgs) Handles MyBase.HelpRequested
        If My.Forms.FCompilerOptions.intProcessor < 9 Then  'Assembler
            My.Forms.FHauptform.FensterHilfe_Aufrufen(131217)
        Else
            My.Forms.FHauptform.FensterHilfe_Aufrufen(131178)
        End If
    End Sub

    Private Sub TBVersion_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles TBVersion.Validating, TBNumberOfLoops.Validating
        Dim i As Integer
        With CType(sender, TextBox)
            Try
                i = Integer.Parse(.Text)
            Catch ex As Exception
                .Focus()
                Fehlermeldung(ModulGlobal.eFehlermeldung.Ungueltiger_Integerwert, "")
                e.Cancel = True
            End Try
        End With

    End Sub

    ''' <summary>
    ''' Stack size accepts zero, unlike the initial delay, which must be at least 1. Negative and
    ''' non-integer text are both reported as an invalid integer.
    ''' </summary>
    Private Sub TBStacksize_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles TBStacksize.Validating
        Dim i As Integer
        With CType(sender, TextBox)
            Try
                i = Integer.Parse(.Text)
                If i < 0 Then
                    .Focus()
                    Fehlermeldung(ModulGlobal.eFehlermeldung.Ungueltiger_Integerwert, "")
                    e.Cancel = True
                End If
            Catch ex As Exception
                .Focus()
                Fehlermeldung(ModulGlobal.eFehlermeldung.Ungueltiger_Integerwert, "")
                e.Cancel = True
            End Try
        End With
    End Sub

End Class
End Namespace
