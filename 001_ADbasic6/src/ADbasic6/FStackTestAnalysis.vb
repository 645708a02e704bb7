' Measures how much of each of ten processes' stack has been used and shows the results in a
' dialog grid. Anzeigen builds one Info row per process and opens the dialog. BStart_Click walks
' the processes in two passes, software-triggered first and externally triggered second. For each
' one it calls StackTest_Process, which polls the device until a final status arrives. LInfo and
' the Abbruch flag are shared by these methods, and BAbbruch_Click sets the flag to stop polling.
Imports AlreVia.Driver
Namespace ADbasic6
Public Class FStackTestAnalysis
    ''' <summary>
    ''' One grid row per process: process number Nr lives at list index Nr - 1, and the blank 16x16
    ''' bitmap stays as an empty icon unless a high usage result replaces it.
    ''' </summary>
    Public Class Info
        Public Property ProcessNo As Integer
        Public Property UsedStackSize As String
        Public Property BMP As Bitmap
        Public Sub New(Nr As Integer)
            ProcessNo = Nr
            UsedStackSize = ""
            BMP = New Bitmap(16, 16)
        End Sub
    End Class
    Public Sub Anzeigen()
        BStart.Enabled = True
        BAbbruch.Enabled = False
        BOK.Enabled = True

        LInfo.Clear()
        ' The rows are rebuilt on every call, so results from an earlier showing are dropped.
        For i As Integer = 1 To 10
            LInfo.Add(New Info(i))
        Next
        BS.DataSource = LInfo

        ShowDialog()
    End Sub

    Private LInfo As New List(Of Info)
    Private Abbruch As Boolean
    ''' <summary>
    ''' Loops on GetUsedStackSize until a final status comes back. InUse and Pending append a dot to
    ''' the row as progress and keep polling, while each other handled status writes its text and
    ''' leaves. FirstPass stays True until the first InUse answer.
    ''' </summary>
    Public Sub StackTest_Process(Nr As Integer)
        Dim UsedStackSizeInfo As ProcessInfo.GetUsedStackSizeStatus
        Dim UsedStackSizeInBytes As Integer
        Dim FirstPass As Boolean = True
        Dim AdWinGeraet As ADwinSystem = FHauptform.clADwinTimer.ADwinDevice
        Do
            UsedStackSizeInfo = AdWinGeraet.Processes(Nr).Info.GetUsedStackSize(1D, UsedStackSizeInBytes, FirstPass, False)
            Select Case UsedStackSizeInfo
                Case ProcessInfo.GetUsedStackSizeStatus.ProcessNotDefined
                    LInfo(Nr - 1).UsedStackSize = "Process has never been started"
                    BS.ResetBindings(False)
                    Exit Do
                Case ProcessInfo.GetUsedStackSizeStatus.CompiledProgramHasNoStackSizeInfo
                    LInfo(Nr - 1).UsedStackSize = "Process has no Stack Size Info"
                    BS.ResetBindings(False)
                    Exit Do
                Case ProcessInfo.GetUsedStackSizeStatus.ProcessNoLoaded
                    LInfo(Nr - 1).UsedStackSize = "Process not loaded"
                    BS.ResetBindings(False)
                    Exit Do
                Case ProcessInfo.GetUsedStackSizeStatus.Ok
                    ' Example: 45,000 bytes used of a reduced size of 50,000 gives P = 90 and "90
                    ' % used", with the icon left blank because only values above 90 change it;
                    ' 4,500 of 100,000 keeps one decimal, "4.5".
                    Dim StackSize As Integer = AdWinGeraet.Processes(Nr).Info.GetStackSize - 20000
                    Dim P As Double = UsedStackSizeInBytes / StackSize * 100
                    Dim sP As String
                    If (P < 10) Then
                        sP = (P).ToString("0.0")
                    Else
                        sP = (P).ToString("0")
                    End If
                    LInfo(Nr - 1).UsedStackSize = (UsedStackSizeInBytes).ToString("#,###,##0") & " Bytes      " & sP & " % used"
                    ' Above 100 percent IL.Images(1) is set, above 90 up to 100 IL.Images(0).
                    If P > 90 Then
                        If P > 100 Then
                            LInfo(Nr - 1).BMP = CType(IL.Images(1), Bitmap)
                        Else
                            LInfo(Nr - 1).BMP = CType(IL.Images(0), Bitmap)
                        End If
                    End If
                    BS.ResetBindings(False)
                    Exit Do
                Case ProcessInfo.GetUsedStackSizeStatus.InUse
                    FirstPass = False
                    LInfo(Nr - 1).UsedStackSize &= "."
                    BS.ResetBindings(False)
                Case ProcessInfo.GetUsedStackSizeStatus.Pending
                    LInfo(Nr - 1).UsedStackSize &= "."
                    BS.ResetBindings(False)
            End Select
            ' DoEvents lets the cancel click run during the loop, so Abbruch can turn True and end
            ' the poll without a result.
            Application.DoEvents()
            If Abbruch Then
                Exit Sub
            End If
        Loop
        AdWinGeraet = Nothing
    End Sub

    Private Sub BStart_Click(sender As System.Object, e As System.EventArgs) Handles BStart.Click
        BStart.Enabled = False
        BAbbruch.Enabled = True
        BOK.Enabled = False
        ' Cleared first so a cancel from a previous run does not stop this one.
        Abbruch = False

        Try
            Dim AdWinGeraet As ADwinSystem = FHauptform.clADwinTimer.ADwinDevice
            For i = 1 To 10
                LInfo(i - 1).UsedStackSize = ""
                LInfo(i - 1).BMP = New Bitmap(16, 16)
            Next
            BS.ResetBindings(False)

            'Low Prio
            Dim pI As ProcessInfo
            For i = 1 To 10
                pI = AdWinGeraet.Processes(i).Info
                ' Loaded processes with any other trigger source are skipped by both passes and
                ' keep an empty row.
                If pI.Status <> ProcessStatus.Undefined Then
                    If pI.TriggerSource = ProcessTriggerSource.Software Then
                        StackTest_Process(i)
                        ' Exit Sub inside Try still runs the Finally block, so the buttons are
                        ' restored after a cancel.
                        If Abbruch Then Exit Sub
                    End If
                Else
                    LInfo(i - 1).UsedStackSize = "Process not loaded"
                    BS.ResetBindings(False)
                End If
            Next
            'High Prio
            For i = 1 To 10
                pI = AdWinGeraet.Processes(i).Info
                If pI.Status <> ProcessStatus.Undefined Then
                    If pI.TriggerSource = ProcessTriggerSource.External Then
                        StackTest_Process(i)
                        If Abbruch Then Exit Sub
                    End If
                End If
            Next
            AdWinGeraet = Nothing

        Catch ex As ADwinSystemException
            ADwinFehlermeldung(ex, "", Me)
        Catch ex As Exception
            Fehlermeldung(ex, Me)
        Finally
            BStart.Enabled = True
            BAbbruch.Enabled = False
            BOK.Enabled = True
        End Try
    End Sub

    Private Sub BAbbruch_Click(sender As System.Object, e As System.EventArgs) Handles BAbbruch.Click
        Abbruch = True
    End Sub

    Private Sub FStackTestAnalysis_HelpRequested(sender As Object, hlpevent As System.Windows.Forms.HelpEventArgs) Handles Me.HelpRequested
        FHauptform.FensterHilfe_Aufrufen(131288)
    End Sub

    Public Sub New()
        InitializeComponent()
        DataGridViewSpalten_an_DPI_anpassen(DGV)
    End Sub
End Class
End Namespace
