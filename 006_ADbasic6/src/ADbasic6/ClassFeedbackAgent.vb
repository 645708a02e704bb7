' Builds an error report from program and machine settings plus an exception or free text and the
' caller's window information, then mails it over SMTP on a background thread. One MailMessage is
' reused for all reports, so each send first waits for the previous send thread to finish. Send
' failures are swallowed, so callers are never told whether the mail went out.
Imports System.Net.Mail
Imports System.Text
Imports System.Threading

Namespace ADbasic6
Public Class ClassFeedbackAgent

    Dim _SendThread As Thread
    Dim _MailMsg As MailMessage

    Sub New()
        _MailMsg = New MailMessage("reports@vendor.example", "support@vendor.example")
        _MailMsg.BodyEncoding = Encoding.UTF8
    End Sub

    ''' <summary>
    ''' The report holds settings, then the message, source, stack trace and target site, then
    ''' Fensterinfo.
    ''' </summary>
    Public Sub SendExceptionReport(ByVal Ex As Exception, ByVal Fensterinfo As String)
        Dim message As String = SettingsToString()

        message &= Ex.Message & vbCrLf
        message &= Ex.Source & vbCrLf
        message &= Ex.StackTrace & vbCrLf
        message &= Ex.TargetSite.ToString & vbCrLf

        SendEmail("Exception Report for ADbasic5: " & Ex.Message, message & Fensterinfo)
    End Sub

    Public Sub SendExceptionReport(ByVal ErrorText As String, ByVal Fensterinfo As String)

        Dim message As String = SettingsToString() & vbCrLf
        message &= ErrorText
        SendEmail("Exception Report for ADbasic5: Custom", message & Fensterinfo)
    End Sub


    ''' <summary>
    ''' Lists the application version, user name, OS platform and version, current directory,
    ''' logical drives, machine name, user domain, runtime version and working set.
    ''' </summary>
    Private Function SettingsToString() As String
        Dim Message As String = ""

        Message &= "Version : " & My.Application.Info.Version.ToString & vbCrLf

        Message &= "Environment.UserName = " & Environment.UserName & vbCrLf & vbCrLf
        Message &= "Environment.OSVersion.Platform = " & Environment.OSVersion.Platform.ToString & vbCrLf
        Message &= "Environment.OSVersion.Version = " & Environment.OSVersion.Version.ToString & vbCrLf
        Message &= "Environment.CurrentDirectory = " & Environment.CurrentDirectory & vbCrLf
        Message &= "Environment.GetLogicalDrives = " & String.Join(", ", Environment.GetLogicalDrives) & vbCrLf
        Message &= "Environment.MachineName = " & Environment.MachineName & vbCrLf
        Message &= "Environment.UserDomainName = " & Environment.UserDomainName & vbCrLf
        Message &= "Environment.Version = " & Environment.Version.ToString & vbCrLf
        Message &= "Environment.WorkingSet = " & Environment.WorkingSet.ToString & vbCrLf & vbCrLf

        Return Message
    End Function

    ''' <summary>
    ''' Runs on the background thread; the client gets only a host, and any failure is dropped.
    ''' </summary>
    Private Sub SendEmailThread()
        Try
            Dim Client As New SmtpClient
            Client.Host = "mail.vendor.example"
            Client.Send(_MailMsg)
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' The Join blocks the calling thread until the previous send is done, so two reports never
    ''' share the message while it is being sent.
    ''' </summary>
    Private Sub SendEmail(ByVal Subject As String, ByVal Body As String)
        Try
            If Not _SendThread Is Nothing Then _SendThread.Join()
            ' MailMessage does not accept line breaks in a subject, so a two-line exception
            ' message is turned into one line.
            _MailMsg.Subject = Subject.Replace(vbCr, " ").Replace(vbLf, " ")
            _MailMsg.Body = Body
            Try
                ' A previous send has finished before the message is changed, so the new thread
                ' simply replaces its reference.
                _SendThread = New Thread(AddressOf SendEmailThread)
                _SendThread.Start()
            Catch sockEx As Exception
            End Try
        Catch ex As Exception
        End Try
    End Sub

End Class
End Namespace
