' Hooks the application's startup and unhandled-exception events. At startup it marks the process
' DPI-aware when the OS major version is 6 or higher, and cancels the launch when
' isRESTRICTED_MODE reports true. It then sets flags from command-line switches and shows FSplash
' unless /HD or /RTF was given. Errors in either path are logged through ADwinLog and go to
' FHauptform.FeedBack once that form exists, otherwise to FFehler.FehlerReport.
Option Explicit On
Option Strict On

Namespace My

    Partial Friend Class MyApplication

        Public Declare Function SetProcessDPIAware Lib "user32.dll" () As Boolean

        Sub ADwinLog(message As String, Append As Boolean)
        End Sub

        Private Sub MyApplication_Startup(ByVal sender As Object, ByVal e As Microsoft.VisualBasic.ApplicationServices.StartupEventArgs) Handles Me.Startup
            Try
                ADwinLog("ADbasic Startup", False)
                ADwinLog(".NET Version:  " & Environment.Version.ToString(), True)
                ' SetProcessDPIAware exists in user32 only from OS major version 6, so the check
                ' avoids calling a missing entry point on older systems.
                If Environment.OSVersion.Version.Major >= 6 Then
                    SetProcessDPIAware()
                End If
                ADwinLog("After >SetProcessDPIAware<", True)

                If isRESTRICTED_MODE() Then
                    ' Cancelling in Startup ends the application before any main form is created.
                    e.Cancel = True ' RESTRICTED_MODE
                    Return
                End If
                ADwinLog("After test >Restricted Mode<", True)

                For Each cmdline As String In My.Application.CommandLineArgs
                    ADwinLog("Test1 Commandline >" & cmdline & "<", True)
                    ' Switches are compared after ToUpper, so /hd matches as well, and arguments
                    ' that match no switch are ignored.
                    If cmdline.ToUpper = "/HD" Then Unsichtbar_Starten = True
                    If cmdline.ToUpper = "/RTF" Then RTF_Export_und_exit = True
                    If cmdline.ToUpper = "/START_COM" Then Kommunikation_Starten = True
                Next

                ' With /HD or /RTF the splash screen is skipped, while /START_COM alone still
                ' shows it.
                If Unsichtbar_Starten Then Return
                If RTF_Export_und_exit Then Return

                FSplash.Show()
                ' DoEvents lets the splash window paint before startup continues.
                My.Application.DoEvents()
                ADwinLog("End of Startup", True)

            Catch ex As Exception
                ADwinLog("onException1 Message: >" & ex.Message & "<", True)
                ADwinLog("onException1 Stacktrace: >" & ex.StackTrace & "<", True)

                ' Until FHauptform exists, errors go to FFehler instead.
                If FHauptform Is Nothing Then
                    FFehler.FehlerReport(ex, "")
                Else
                    FHauptform.FeedBack(ex)
                End If
            End Try

        End Sub

        Private Sub MyApplication_UnhandledException(ByVal sender As Object, ByVal e As Microsoft.VisualBasic.ApplicationServices.UnhandledExceptionEventArgs) Handles Me.UnhandledException
            ADwinLog("onException Message: >" & e.Exception.Message & "<", True)
            ADwinLog("onException Stacktrace: >" & e.Exception.StackTrace & "<", True)

            If FHauptform Is Nothing Then
                FFehler.FehlerReport(e.Exception, "")
            Else
                FHauptform.FeedBack(e.Exception)
            End If
            If Environment.MachineName = "devbox.example" Then Debugger.Break()
            ' Setting ExitApplication to False keeps the application running after the error has
            ' been reported.
            e.ExitApplication = False
        End Sub

    End Class

End Namespace
