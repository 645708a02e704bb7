''' <summary>
''' Starts the program either as a dialog or, with the arguments GB, a CANdb path and a target path,
''' as a batch run. The batch run shows the main form minimized, loads the CANdb, marks all rows
''' active and float, and generates the include source. It then writes any error texts, or a success
''' line, to Error.txt.
''' </summary>
Module main
  Public frmMain As J_frmMain = New J_frmMain
  Public frmADwin As J_frmADwin = New J_frmADwin
  Public frmOnlineModus As J_frmOnlinemodus = New J_frmOnlinemodus

  <STAThread()> _
  Public Sub Main()
    ' Index 0 is the program path, so 3 means at least two user arguments. With three or more
    ' arguments but no GB, nothing runs.
    If Environment.GetCommandLineArgs.Length >= 3 Then
      If Environment.GetCommandLineArgs(1) = "GB" Then
        Dim Err As New System.Collections.ArrayList
        Err.Clear()

        frmMain.WindowState = FormWindowState.Minimized
        frmMain.Show()
        frmMain.WindowState = FormWindowState.Minimized

        If IO.File.Exists(Environment.GetCommandLineArgs(2)) Then
          frmMain.ladeCANdb(False, Environment.GetCommandLineArgs(2), False)

          frmMain.mnuAlleAktivieren_Click(frmMain.mnuAlleAktivieren, Nothing)
          frmMain.mnuAlleAktivieren_Click(frmMain.munAlleFloat, Nothing)
          If Environment.GetCommandLineArgs.Length >= 4 Then
            frmMain.Quellcode_erstellen(Environment.GetCommandLineArgs(3), False, False)
          Else
            Err.Add("Es wurde keine Zieldatei angegeben.")
          End If
        Else
          Err.Add("Die angegebene CANdb existiert nicht. " + Environment.GetCommandLineArgs(2))
        End If

        Dim objFileWriter As New System.IO.StreamWriter("Error.txt", False, System.Text.Encoding.Default)
        If Err.Count = 0 Then
          Err.Add("Das Includefile wurde ohne Fehler erstellt.")
        End If
        For Each strAktLine As String In Err
          objFileWriter.WriteLine(strAktLine)
        Next
        objFileWriter.Close()
      End If
    Else
      frmMain.ShowDialog()
    End If

  End Sub

End Module
