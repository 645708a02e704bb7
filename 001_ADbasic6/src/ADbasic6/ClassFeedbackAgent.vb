' Builds error reports from exception details, caller-supplied window text and environment data,
' and mails them on a background thread. One MailMessage is reused for every report: SendEmail
' waits for the previous send thread to finish, then overwrites subject and body and starts a new
' thread that sends that shared message. Exceptions during sending are caught and discarded, so
' callers never learn whether delivery worked.
Imports System.Threading
Imports System.Net.Mail
Imports System.Text

Namespace ADbasic6
Public Class ClassFeedbackAgent


  Dim _SendThread As Thread
  Dim _MailMsg As MailMessage


#Region "PUBLIC"

  Public Sub New()
    Me._MailMsg = New MailMessage("reports@feedback.example", "support@feedback.example")
    With Me._MailMsg
      .BodyEncoding = Encoding.UTF8
    End With
  End Sub

  ''' <summary>
  ''' Body order is environment block, message, source, stack trace and target method, each on its
  ''' own line, with Fensterinfo appended directly after.
  ''' </summary>
  Public Sub SendExceptionReport(ByVal Ex As System.Exception, ByVal  Fensterinfo As String)

    Dim body As String = Me.SettingsToString

    body = body & Ex.Message & ControlChars.NewLine
    body = body & Ex.Source & ControlChars.NewLine
    body = body & Ex.StackTrace & ControlChars.NewLine
    body = body & Ex.TargetSite.ToString & ControlChars.NewLine

    Me.SendEmail("Exception Report for ADbasic5: " & Ex.Message, body & Fensterinfo)

  End Sub
  Public Sub SendExceptionReport(ByVal ErrorText As String, ByVal  Fensterinfo As String)

    Dim body As String = Me.SettingsToString & ControlChars.NewLine & ErrorText

    Me.SendEmail("Exception Report for ADbasic5: Custom", body & Fensterinfo)

  End Sub

#End Region

#Region "PRIVATE"

  ''' <summary>
  ''' Version comes first, then one "name = value" line per environment value; blank lines after the
  ''' user name and after the working set separate the groups.
  ''' </summary>
  Private Function SettingsToString() As String

    Dim st_back As String = ""

    st_back = st_back & "Version : " & My.Application.Info.Version.ToString & ControlChars.NewLine

    st_back = st_back & "Environment.UserName = " & Environment.UserName & ControlChars.NewLine & ControlChars.NewLine
    st_back = st_back & "Environment.OSVersion.Platform = " & Environment.OSVersion.Platform.ToString & ControlChars.NewLine
    st_back = st_back & "Environment.OSVersion.Version = " & Environment.OSVersion.Version.ToString & ControlChars.NewLine
    st_back = st_back & "Environment.CurrentDirectory = " & Environment.CurrentDirectory & ControlChars.NewLine
    st_back = st_back & "Environment.GetLogicalDrives = " & String.Join(", ", Environment.GetLogicalDrives) & ControlChars.NewLine
    st_back = st_back & "Environment.MachineName = " & Environment.MachineName & ControlChars.NewLine
    st_back = st_back & "Environment.UserDomainName = " & Environment.UserDomainName & ControlChars.NewLine
    st_back = st_back & "Environment.Version = " & Environment.Version.ToString & ControlChars.NewLine
    st_back = st_back & "Environment.WorkingSet = " & Environment.WorkingSet.ToString & ControlChars.NewLine & ControlChars.NewLine

    Return st_back

  End Function

  ''' <summary>
  ''' Runs on the worker thread and reads the shared message, so SendEmail must not change it until
  ''' this returns, which its Join before editing ensures.
  ''' </summary>
  Private Sub SendEmailThread()

    Try

      Dim Msg As MailMessage = Me._MailMsg

      Dim SmtpClient As New SmtpClient
      SmtpClient.Host = "MX01.Schlund.de"
      SmtpClient.Send(Msg)

    Catch Ex As Exception

    End Try


  End Sub

  Private Sub SendEmail(ByVal Subject As String, ByVal Body As String)

    Try

      If Me._SendThread IsNot Nothing Then Me._SendThread.Join()

      ' CR and LF each become a space so the subject stays on one line; for example "a" CR LF "b"
      ' becomes "a  b" with two spaces.
      Me._MailMsg.Subject = Subject.Replace(ControlChars.Cr, " ").Replace(ControlChars.Lf, " ")
      Me._MailMsg.Body = Body

      Try

        ' A previous send has finished before the message is changed, so the new thread simply
        ' replaces its reference.
        Me._SendThread = New Thread(AddressOf Me.SendEmailThread)
        Me._SendThread.Start()

      Catch Ex As Exception

      End Try

    Catch Ex As Exception

    End Try

  End Sub

#End Region

End Class
End Namespace
