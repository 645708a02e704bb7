Imports System.IO
Imports ADbasic6

Namespace My
Partial Class MyApplication

  ''' <summary>
  ''' Only called on Windows Vista and later (major version 6), where this function exists.
  ''' </summary>
  Declare Function SetProcessDPIAware Lib "user32.dll" () As Boolean


  Public Sub ADwinLog(message As String, Append As Boolean)
  End Sub


  'dient der logischen Reihenfolge beim Starten von Programmen
  Private Sub MyApplication_Startup(sender As Object, e As Microsoft.VisualBasic.ApplicationServices.StartupEventArgs) Handles Me.Startup
    Try
      ADwinLog("ADbasic Startup", False)
      ADwinLog(".NET Version:  " + Environment.Version.ToString(), True)
      'For DPI Handling!!!!!!!!
      If Environment.OSVersion.Platform = PlatformID.Win32NT AndAlso Environment.OSVersion.Version.Major >= 6 Then SetProcessDPIAware()
      ADwinLog("After >SetProcessDPIAware<", True)

      If isRESTRICTED_MODE() Then
        ' Cancelling in Startup ends the program before the main form is created.
        e.Cancel = True
        Exit Sub
      Else
        ADwinLog("After test >Restricted Mode<", True)
      End If

      Dim s As String

      'zuerst die für das Gesamtes Programm wichtigen Parameter lesen
      For Each s In Application.CommandLineArgs
        ADwinLog("Test1 Commandline >" + s + "<", True)


        If s.ToUpper = "/HD" Then
          Unsichtbar_Starten = True
        End If

        If s.ToUpper = "/RTF" Then
          RTF_Export_und_exit = True
        End If
      Next


      'jetzt nur die Module starten, die NICHT des Hauptfenster wollen
      If Unsichtbar_Starten Then Exit Sub
      ' Both switches skip the file handling and the splash, but the main form is still created.
      If RTF_Export_und_exit Then Exit Sub

      'Dialog-Datei-Parameter-Module erst mal als >true< behandeln
      Dim DialogFormModule As Boolean = True
      'bis ein Dateinamen eindeutig als Dialog-Formular-Kandidat erkannt wird
      'dann spart er sich das öffnen des Haupt-Fenster von ADbasic
      'In allen anderen fällen wird das Hauptfenster nachgeladen

      Dim i As Integer = 0

      For Each s In Application.CommandLineArgs
        ADwinLog("Test2 Commandline >" + s + "<", True)
        ' Switches and missing paths are not counted, so switches alone still open the editor.
        If FileExists(s) Then
          i += 1

          Select Case Path.GetExtension(s).ToUpper
            'hier unterscheiden, ob ADbasic oder TiCobasic
            Case ".BAS", ".INC"
              'hier ist sowohl für ADbasic als auch TiCoBasic das Format gleich
              'Unterscheidung erfolgt in der Parameterzeile
              Select Case Bestimme_Dateityp(s)
                Case eDateityp.TiCoBasic
                  TicoBasicStarten(s)

                  'alle anderen >.BAS<- und >.INC<-Dateien sind im ADbasic-Format
                  'hier brauchen wir keine weitere Unterscheidung
                Case Else
                  'ohne Angabe starten, als wenn ADbasic-Module-File 
                  DialogFormModule = False

              End Select

              'die Dialog-Dateien
            Case ".TBP"
              'ist definitiv das Dialog-Formular eines TiCoBasic-Projektes
              TicoBasicStarten(s)

            ' Any other existing file needs the main window.
            Case Else
              'bei allen anderen ist nicht eindeutig bestimmbar
              DialogFormModule = False

          End Select
        End If
      Next


      'wenn Dateien als parameter angeben, aber kein zugehöriges Formular, dann kein Editor
      If i > 0 And DialogFormModule Then
        ' Files were given and every one went to TiCoBasic, so the startup is cancelled and the
        ' editor window is never created.
        ADwinLog("Cancel ADbasic", True)
        e.Cancel = True
      Else
        ADwinLog("Bevore Splash", True)
        FSplash.Show()
        ADwinLog("After Splash", True)
        ' Lets the splash screen paint before the main form starts loading.
        Application.DoEvents()
      End If

      ADwinLog("End of Startup", True)

    Catch ex As Exception
      ADwinLog("onException1 Message: >" + ex.Message + "<", True)
      ADwinLog("onException1 Stacktrace: >" + ex.StackTrace + "<", True)
      ' An Is Nothing test on a My.Forms member does not create the form.
      If My.Forms.FHauptform Is Nothing Then
          FFehler.FehlerReport(ex, "")
      Else
          FHauptform.FeedBack(ex)
      End If
    End Try
  End Sub


  Private Sub MyApplication_UnhandledException(sender As Object, e As Microsoft.VisualBasic.ApplicationServices.UnhandledExceptionEventArgs) Handles Me.UnhandledException
    ADwinLog("onException Message: >" + e.Exception.Message + "<", True)
    ADwinLog("onException Stacktrace: >" + e.Exception.StackTrace + "<", True)
    If My.Forms.FHauptform Is Nothing Then
        FFehler.FehlerReport(e.Exception, "")
    Else
        FHauptform.FeedBack(e.Exception)
    End If
    If Environment.MachineName = "PC-DEV-W10" Then Stop

    ' Keeps the application running after the error report instead of ending it.
    e.ExitApplication = False
  End Sub


End Class
End Namespace
