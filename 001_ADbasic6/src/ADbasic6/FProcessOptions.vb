' Edits the compile options stored in an editor window's file info through a modal dialog.
' Anzeigen takes the window's DateiInfo and accepts only two file types. It then copies the values
' into the controls, arranges the layout, shows the dialog and writes the controls back only on
' OK. The constructor reads a per-user registry value once, and that flag, together with the
' processor setting in FCompilerOptions, decides which controls Init_Layout shows. The
' CheckedChanged handlers keep the priority, event source and optimize controls consistent, and
' the Validating handlers reject text that is not an integer before OK can save it.
#Region "Option"
Option Explicit On
Imports AlreVia.Driver
#End Region

Namespace ADbasic6
Public Class FProcessOptions
#Region "Declaration"
    ''' <summary>
    ''' Assigned only in Anzeigen from the editor window, so DateiInfo_Nach_Form and
    ''' Form_Nach_DateiInfo depend on Anzeigen having run first.
    ''' </summary>
    Dim DateiInfo As ClassDateiInfo
    ''' <summary>
    ''' Filled once at construction from the registry and mirrored into AdwinParser.BinAdwinSuper;
    ''' Init_Layout shows process slots 11 to 15 only when this is True and the processor value is 9
    ''' or more.
    ''' </summary>
    Public blnADwinSuper As Boolean = False
#End Region

    ''' <summary>
    ''' Reads the string value "User" under the current user's ETC subkey; if the subkey is absent
    ''' the flag keeps its default False and the parser flag is left untouched.
    ''' </summary>
    Private Sub LoadRegistryETCSettings()
        'registry UserETC in win7, see bug 3667
        Dim U As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\Pelrolin Meßtechnik GmbH\ADwin\ETC")
        If Not (U Is Nothing) Then
            'subKey exists
            Dim strUser As String = CStr(U.GetValue("User", ""))
            ' ToUpper makes the match case-insensitive, so "AdwinSuper" also sets the flag.
            blnADwinSuper = (strUser.ToUpper = "ADWINSUPER")
            AdwinParser.BinAdwinSuper = blnADwinSuper
            U.Close()
        End If
    End Sub

#Region "Dateioptionen in Form suchen"
    ''' <summary>
    ''' Rebuilds the optimize level list on every call, with five entries when istT12 is true and
    ''' only "1" and "2" otherwise. A process number outside 1 to 15 or an event source outside 0 to
    ''' 2 leaves the radio buttons as they were.
    ''' </summary>
    Sub DateiInfo_Nach_Form()
        CBOptimizeLevel.Items.Clear()
        If istT12() Then
            CBOptimizeLevel.Items.AddRange(New String() {"1", "2", "3", "fast", "size"})
        Else
            CBOptimizeLevel.Items.AddRange(New String() {"1", "2"})
        End If

        With DateiInfo
            Select Case .Processnumber
                Case 1
                    RBProcess1.Checked = True
                Case 2
                    RBProcess2.Checked = True
                Case 3
                    RBProcess3.Checked = True
                Case 4
                    RBProcess4.Checked = True
                Case 5
                    RBProcess5.Checked = True
                Case 6
                    RBProcess6.Checked = True
                Case 7
                    RBProcess7.Checked = True
                Case 8
                    RBProcess8.Checked = True
                Case 9
                    RBProcess9.Checked = True
                Case 10
                    RBProcess10.Checked = True
                Case 11
                    RBProcess11.Checked = True
                Case 12
                    RBProcess12.Checked = True
                Case 13
                    RBProcess13.Checked = True
                Case 14
                    RBProcess14.Checked = True
                Case 15
                    RBProcess15.Checked = True
            End Select

            Select Case .Eventsource
                Case 0
                    RBEventSourceTimer.Checked = True
                Case 1
                    RBEventSourceExternal.Checked = True
                Case 2
                    RBEventSourceNone.Checked = True
            End Select

            RBPrioHi.Checked = .PrioritaetHi
            RBPrioLo.Checked = Not .PrioritaetHi
            CBPriorityLevel.Text = .PrioritaetLowLevel.ToString()

            If .Optimize Then
                RBOptimizeYes.Checked = True
                CBOptimizeLevel.Text = .Opt_LevelToString(False)
                ' When the stored level has no valid text, the level is reset to 2 in DateiInfo
                ' itself, so this change remains even if the user later cancels the dialog.
                If .Opt_LevelToString(False) = "invalid" Then
                    Fehlermeldung(eFehlermeldung.P1_text, "Warning: Change invalid optimize level to valid optimize level '2'")
                    .Opt_Level = 2
                    CBOptimizeLevel.Text = .Opt_LevelToString(False)
                End If
            Else
                RBOptimizeNo.Checked = True
                ' "1" is only a placeholder, because the optimize handler disables the combo box
                ' while No is checked.
                CBOptimizeLevel.Text = "1"
            End If

            TBStacksize.Text = .Stacksize.ToString()
            TBInitialDelay.Text = .Delay.ToString()
            TBVersion.Text = .Version.ToString()
            TBNumberOfLoops.Text = .NumberOfLoops.ToString()

            RBLongDelayYes.Checked = .Faststop

        End With
    End Sub
#End Region

#Region "Dateioptionen in DateiInfo schreiben"
    ''' <summary>
    ''' Each field is taken from whichever radio button of its group is checked, and the text boxes
    ''' are parsed with Integer.Parse.
    ''' </summary>
    Function Form_Nach_DateiInfo() As Boolean
        With DateiInfo
            If RBProcess1.Checked Then .Processnumber = 1
            If RBProcess2.Checked Then .Processnumber = 2
            If RBProcess3.Checked Then .Processnumber = 3
            If RBProcess4.Checked Then .Processnumber = 4
            If RBProcess5.Checked Then .Processnumber = 5
            If RBProcess6.Checked Then .Processnumber = 6
            If RBProcess7.Checked Then .Processnumber = 7
            If RBProcess8.Checked Then .Processnumber = 8
            If RBProcess9.Checked Then .Processnumber = 9
            If RBProcess10.Checked Then .Processnumber = 10
            If RBProcess11.Checked Then .Processnumber = 11
            If RBProcess12.Checked Then .Processnumber = 12
            If RBProcess13.Checked Then .Processnumber = 13
            If RBProcess14.Checked Then .Processnumber = 14
            If RBProcess15.Checked Then .Processnumber = 15

            If RBEventSourceTimer.Checked Then .Eventsource = 0
            If RBEventSourceExternal.Checked Then .Eventsource = 1
            If RBEventSourceNone.Checked Then .Eventsource = 2
            .NumberOfLoops = Integer.Parse(TBNumberOfLoops.Text)
            .Faststop = RBLongDelayYes.Checked

            If RBPrioHi.Checked Then
                .PrioritaetHi = True
            Else
                .PrioritaetHi = False
                ' The low priority level is written only for low priority, so choosing high keeps
                ' the previously stored level.
                .PrioritaetLowLevel = Integer.Parse(CBPriorityLevel.Text)
            End If

            If RBOptimizeYes.Checked Then
                .Opt_Level = .StringToOpt_Level(CBOptimizeLevel.Text)
            Else
                ' Level 0 is stored together with Optimize False; otherwise StringToOpt_Level
                ' converts the combo text, for example "2".
                .Opt_Level = 0
            End If
            .Optimize = RBOptimizeYes.Checked
            .Delay = Integer.Parse(TBInitialDelay.Text)
            .Version = Integer.Parse(TBVersion.Text)
            .Stacksize = Integer.Parse(TBStacksize.Text)
        End With
        Return True
    End Function
#End Region

#Region "Zum Anzeigen aufrufen"
    ''' <summary>
    ''' Without a window, or for any other file type, it returns before the dialog opens and the
    ''' status bar is not refreshed. After the dialog the status bar is refreshed whether OK or
    ''' Cancel was chosen.
    ''' </summary>
    Sub Anzeigen(ByVal F As FEditorFenster)
        If F Is Nothing Then Exit Sub
        With F
            DateiInfo = .DateiInfo
            If (DateiInfo.DateiTyp = ClassDateiInfo.eDateityp.ADbasic2_Bas Or _
                DateiInfo.DateiTyp = ClassDateiInfo.eDateityp.ADbasic4) = False Then
                Exit Sub
            End If

            ' The values are filled in before Init_Layout, so the CheckedChanged handlers have
            ' already set the enabled states when the layout hides or moves controls.
            DateiInfo_Nach_Form()
            Init_Layout()
            If ShowDialog(FHauptform.oberstes_Fenster()) = Windows.Forms.DialogResult.OK Then
                Form_Nach_DateiInfo()
            End If
            DateiInfo.StatusBar_Aktualisieren()
        End With
    End Sub
#End Region

#Region "Grösser gleich 1 prüfen"
    ''' <summary>
    ''' Requires an integer of at least 1. For example "0" gives the greater-than-zero message and
    ''' "x" gives the integer message, and e.Cancel keeps the focus in the box.
    ''' </summary>
    Private Sub TBInitialDelay_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles TBInitialDelay.Validating
        Try
            Dim i As Integer = Integer.Parse(TBInitialDelay.Text)
            If i < 1 Then
                Fehlermeldung(eFehlermeldung.Wert_groesser_0_eingeben, "")
                e.Cancel = True
            End If
        Catch ex As Exception
            Fehlermeldung(eFehlermeldung.Integer_eingeben, "")
            e.Cancel = True
        End Try
    End Sub
#End Region

#Region "Prio Checked Changed"
    ''' <summary>
    ''' Shared by both priority buttons: low priority enables the level combo and disables the
    ''' external event source.
    ''' </summary>
    Private Sub RBPrioLo_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RBPrioLo.CheckedChanged, RBPrioHi.CheckedChanged
        CBPriorityLevel.Enabled = RBPrioLo.Checked
        RBEventSourceExternal.Enabled = Not RBPrioLo.Checked
    End Sub
#End Region

#Region "Optimize Checked Changed"
    Private Sub RBOptimizeYes_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RBOptimizeYes.CheckedChanged, RBOptimizeNo.CheckedChanged
        CBOptimizeLevel.Enabled = RBOptimizeYes.Checked
    End Sub
#End Region

#Region "Initialisieren"
    Public Sub New()
        InitializeComponent()
        Init()
    End Sub

    ''' <summary>
    ''' blnADwinLight means a processor value below 9. Without slots 11 to 15 the process group
    ''' shrinks by the vertical distance between RBProcess1 and RBProcess6. Each following group is
    ''' then placed below the previous one's Top plus Height with a scaled 6-pixel gap, so these
    ''' assignments must stay in this order.
    ''' </summary>
    Private Sub Init_Layout()
        Dim blnADwinLight As Boolean = FCompilerOptions.intProcessor < 9
        If blnADwinSuper And (Not blnADwinLight) Then
            'sichtbar machen
            RBProcess11.Visible = True
            RBProcess12.Visible = True
            RBProcess13.Visible = True
            RBProcess14.Visible = True
            RBProcess15.Visible = True
            GBProcess.Height = Mit_DPIFaktor_umrechnen(89)
        Else
            'unsichtbar machen
            RBProcess11.Visible = False
            RBProcess12.Visible = False
            RBProcess13.Visible = False
            RBProcess14.Visible = False
            RBProcess15.Visible = False
            GBProcess.Height = Mit_DPIFaktor_umrechnen(89) - (RBProcess6.Top - RBProcess1.Top)
        End If
        GBSource.Top = GBProcess.Top + GBProcess.Height + Mit_DPIFaktor_umrechnen(6)
        GBPriority.Top = GBSource.Top + GBSource.Height + Mit_DPIFaktor_umrechnen(6)
        ' Only the light variant shows the fast stop group, inserted between priority and
        ' optimize.
        If blnADwinLight Then
            'Fast Stop, Optimize
            GBControlLongDelay.Visible = True
            GBControlLongDelay.Top = GBPriority.Top + GBPriority.Height + Mit_DPIFaktor_umrechnen(6)
            GBOptimize.Top = GBControlLongDelay.Top + GBControlLongDelay.Height + Mit_DPIFaktor_umrechnen(6)
        Else
            GBControlLongDelay.Visible = False
            GBOptimize.Top = GBPriority.Top + GBPriority.Height + Mit_DPIFaktor_umrechnen(6)
        End If
        ' Debug mode makes the optimize group taller so the LDebugMode label fits.
        If FCompilerOptions.Debug_Mode Then
            Me.GBOptimize.Height = Mit_DPIFaktor_umrechnen(100)
            Me.LDebugMode.Visible = True
        Else
            Me.GBOptimize.Height = Mit_DPIFaktor_umrechnen(72)
            Me.LDebugMode.Visible = False
        End If

        PAllgemein.Top = GBOptimize.Top + GBOptimize.Height + Mit_DPIFaktor_umrechnen(6)


        '------------------
        'Prioritätslevel und Optimizelevel
        PPriorityLevel.Visible = Not blnADwinLight
        POptimizeLevel.Visible = Not blnADwinLight
        '------------stacksize etc-----------

        LNumberOfLoops.Visible = blnADwinLight
        TBNumberOfLoops.Visible = blnADwinLight

        Dim bctStacksize As Boolean = ModulGlobal.istT12()
        ' Stack size takes the same row as number of loops: loops appear for the light variant and
        ' stack size when istT12 is true.
        Me.LStacksize.Top = Me.LNumberOfLoops.Top
        Me.TBStacksize.Top = Me.TBNumberOfLoops.Top
        LStacksize.Visible = bctStacksize
        TBStacksize.Visible = bctStacksize

        If blnADwinLight Or bctStacksize Then
            PAllgemein.Height = Mit_DPIFaktor_umrechnen(135)
        Else
            ' With neither of the two shown, the panel loses one row, measured as the distance
            ' from TBVersion to TBNumberOfLoops.
            PAllgemein.Height = Mit_DPIFaktor_umrechnen(135) - (Me.TBNumberOfLoops.Top - Me.TBVersion.Top)
        End If

        '------------------
        RBEventSourceNone.Visible = blnADwinLight
    End Sub

    Private Sub Init()
        ' Runs from the constructor right after InitializeComponent, so the flag is known before
        ' the first Anzeigen.
        LoadRegistryETCSettings()
    End Sub
#End Region

    ''' <summary>
    ''' External events disable the low priority choice, the level combo and the initial delay; with
    ''' the priority handler, external events and low priority block each other's buttons.
    ''' </summary>
    Private Sub RBEventSourceExternal_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RBEventSourceExternal.CheckedChanged
        RBPrioLo.Enabled = Not RBEventSourceExternal.Checked
        If RBEventSourceExternal.Checked Then CBPriorityLevel.Enabled = False
        TBInitialDelay.Enabled = Not RBEventSourceExternal.Checked
    End Sub

    ''' <summary>
    ''' This handler refocuses and reports the exception but does not cancel. TBVersion_Validating
    ''' also handles this box and sets e.Cancel for the same text.
    ''' </summary>
    Private Sub TBNumberOfLoops_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles TBNumberOfLoops.Validating
        Try
            Dim i As Integer = Integer.Parse(TBNumberOfLoops.Text)
        Catch ex As Exception
            TBNumberOfLoops.Focus()
            Fehlermeldung(ex, Me)
        End Try
    End Sub

    Private Sub FCompilerOptions_HelpRequested(ByVal sender As Object, ByVal hlpevent As System.Windows.Forms.HelpEventArgs) Handles Me.HelpRequested
        ' The help topic depends on the processor value, with one topic below 9 and another from 9
        ' up.
        If FCompilerOptions.intProcessor < 9 Then
            FHauptform.FensterHilfe_Aufrufen(131217)
        Else
            FHauptform.FensterHilfe_Aufrufen(131178)
        End If
    End Sub

    ''' <summary>
    ''' Serves both version and number of loops through the sender, and accepts any integer,
    ''' including negative values.
    ''' </summary>
    Private Sub TBVersion_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles TBVersion.Validating, TBNumberOfLoops.Validating
        Dim tb As TextBox = CType(sender, TextBox)
        Try
            Dim I As Integer = Integer.Parse(tb.Text)

        Catch ex As Exception
            ' As in the initial delay handler, e.Cancel keeps OK from saving text that is no
            ' number.
            tb.Focus()
            Fehlermeldung(eFehlermeldung.Ungueltiger_Integerwert, "")
            e.Cancel = True
        End Try
        tb = Nothing
    End Sub

    ''' <summary>
    ''' Accepts zero or any positive integer; for example "-1" is rejected with the same message as
    ''' text that is not a number.
    ''' </summary>
    Private Sub TBStacksize_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles TBStacksize.Validating
        Dim tb As TextBox = CType(sender, TextBox)
        Try
            Dim I As Integer = Integer.Parse(tb.Text)
            If I < 0 Then
                tb.Focus()
                Fehlermeldung(eFehlermeldung.Ungueltiger_Integerwert, "")
                e.Cancel = True
            End If
        Catch ex As Exception
            tb.Focus()
            Fehlermeldung(eFehlermeldung.Ungueltiger_Integerwert, "")
            e.Cancel = True
        End Try
        tb = Nothing
    End Sub
End Class
End Namespace
