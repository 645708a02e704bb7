' Shared helpers that turn a help-page name into a browser address, and pull the page name back
' out of such an address.
Imports AlreVia.Driver.ADwinSystem
Imports System.IO

Namespace ADbasic6
Module mGlobal
    Public Aktuelle_Hilfedatei As String = ""


    Public Function Seite_Extrahieren(ByVal url As Uri) As String
        Dim tmp As String = url.ToString
        Dim idx1 As Integer = tmp.IndexOf("::/")
        Dim idx2 As Integer = tmp.IndexOf(".htm")
        If idx1 > 0 And idx2 > 0 Then
            ' The length runs four characters past idx2, so ".htm" is kept: for "x::/a.htm", idx1
            ' = 1 and idx2 = 5, giving Substring(4, 5) = "a.htm".
            Dim t As String = tmp.Substring(idx1 + 3, idx2 - idx1 + 1)
            Return t
        End If
        Return ""
    End Function

    Public Function Webaufruf_zusammenbauen(ByVal Datei As String) As String
        ' The placeholder is replaced only when found after index 1, and the whole path comes back
        ' uppercased.
        If Datei.ToUpper.IndexOf("#ADwinDir#".ToUpper) > 1 Then
            Dim tmp As String = GetBtlDirectory()
            If Not tmp.EndsWith("\") Then tmp &= "\"
            Datei = Datei.ToUpper().Replace("#ADwinDir#".ToUpper, tmp)
            Return Datei
        End If
        Dim Executable As String = Path.GetDirectoryName(Windows.Forms.Application.ExecutablePath)
        Return "its:" & Path.Combine(Executable, Aktuelle_Hilfedatei) & "::/" & Datei
    End Function

End Module
End Namespace
