Imports System.Text

Namespace Compiler

  ''' <summary>
  ''' Runs an external program, collects its standard output and error output and returns its
  ''' exit code. A program still running after the timeout is killed (exit code -1).
  ''' </summary>
  Friend Class ExternalCommandRunner

    ''' <param name="workingDirectory">The folder the program runs in; "" keeps the current one.</param>
    ''' <param name="timeout">In milliseconds.</param>
    Public Function RunCommand(ByVal command As String, ByVal arguments As String, ByRef stdout As String, ByRef stderr As String, ByVal workingDirectory As String, ByVal timeout As Integer) As Integer
      Dim outText As New StringBuilder
      Dim errText As New StringBuilder
      Dim info As New System.Diagnostics.ProcessStartInfo(command, arguments)
      info.UseShellExecute = False
      info.CreateNoWindow = True
      info.RedirectStandardOutput = True
      info.RedirectStandardError = True
      If Not String.IsNullOrEmpty(workingDirectory) Then info.WorkingDirectory = workingDirectory
      Using p As New System.Diagnostics.Process
        p.StartInfo = info
        AddHandler p.OutputDataReceived, Sub(s, e) If e.Data IsNot Nothing Then SyncLock outText : outText.Append(e.Data).Append(vbCrLf) : End SyncLock
        AddHandler p.ErrorDataReceived, Sub(s, e) If e.Data IsNot Nothing Then SyncLock errText : errText.Append(e.Data).Append(vbCrLf) : End SyncLock
        p.Start()
        p.BeginOutputReadLine()
        p.BeginErrorReadLine()
        Dim exitCode As Integer
        If p.WaitForExit(timeout) Then
          ' The parameterless wait lets the asynchronous readers reach the end of both streams.
          p.WaitForExit()
          exitCode = p.ExitCode
        Else
          Try
            p.Kill()
          Catch ex As InvalidOperationException
          End Try
          errText.Append("Timeout: the program did not end within " & timeout & " ms." & vbCrLf)
          exitCode = -1
        End If
        SyncLock outText
          stdout = TrimLastLineEnd(outText.ToString())
        End SyncLock
        SyncLock errText
          stderr = TrimLastLineEnd(errText.ToString())
        End SyncLock
        Return exitCode
      End Using
    End Function

    ''' <summary>
    ''' The lines are joined with CRLF; the line end after the last line is dropped, so the
    ''' result splits into exactly the lines the program wrote.
    ''' </summary>
    Private Shared Function TrimLastLineEnd(ByVal text As String) As String
      If text.EndsWith(vbCrLf, StringComparison.Ordinal) Then Return text.Substring(0, text.Length - 2)
      Return text
    End Function

  End Class

End Namespace
