''' <summary>
''' Holds the values of a setup as key/value pairs and reads and writes them as a text file, one
''' "key=value" line each (backslash and line breaks in a value are escaped). A key that is missing
''' leaves the caller's variable as it is.
''' </summary>
Public Class J_Verwaltung

    ''' <summary>
    ''' Keys compare ordinally without case, so "Baud" and "baud" are one entry. FuegeWertAn
    ''' overwrites an existing key, and in Laden a later line for a key replaces an earlier one.
    ''' </summary>
    Private Werte As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)

    ' blnMeldung: a missing key is reported in a message box.
    Private Function Lese(ByVal strSchluessel As String, ByVal blnMeldung As Boolean, ByRef strWert As String) As Boolean
        ' When the key is missing, TryGetValue sets strWert to Nothing. That is why each
        ' LeseWertAus reads into its own local and assigns its ByRef target only on success.
        If Werte.TryGetValue(strSchluessel, strWert) Then Return True
        ' The message is shown only for a missing key; a present value that fails to parse in the
        ' typed overloads returns False silently.
        If blnMeldung Then MsgBox("The value """ & strSchluessel & """ is missing in the setup.", MsgBoxStyle.OkOnly, "Setup")
        Return False
    End Function

    Public Function LeseWertAus(ByVal strSchluessel As String, ByRef wert As String, Optional ByVal blnMeldung As Boolean = False) As Boolean
        Dim s As String = Nothing
        If Not Lese(strSchluessel, blnMeldung, s) Then Return False
        wert = s
        Return True
    End Function

    Public Function LeseWertAus(ByVal strSchluessel As String, ByRef wert As Integer, Optional ByVal blnMeldung As Boolean = False) As Boolean
        Dim s As String = Nothing
        Dim i As Integer
        ' A present but unparsable value also returns False and leaves wert unchanged. Invariant
        ' integer parsing accepts " -12 " but refuses "1.0" or "1,000".
        If Not Lese(strSchluessel, blnMeldung, s) OrElse Not Integer.TryParse(s, Globalization.NumberStyles.Integer, Globalization.CultureInfo.InvariantCulture, i) Then Return False
        wert = i
        Return True
    End Function

    Public Function LeseWertAus(ByVal strSchluessel As String, ByRef wert As Boolean, Optional ByVal blnMeldung As Boolean = False) As Boolean
        Dim s As String = Nothing
        Dim b As Boolean
        ' Boolean.TryParse ignores case and surrounding spaces, so "true" and "False" both read
        ' back, including the "True"/"False" text written by the Boolean FuegeWertAn.
        If Not Lese(strSchluessel, blnMeldung, s) OrElse Not Boolean.TryParse(s, b) Then Return False
        wert = b
        Return True
    End Function

    Public Function LeseWertAus(ByVal strSchluessel As String, ByRef wert As Single, Optional ByVal blnMeldung As Boolean = False) As Boolean
        Dim s As String = Nothing
        Dim f As Single
        ' Float style with the invariant culture accepts "1.5" and "1E-3" but not "1,5", whatever
        ' the machine's culture is.
        If Not Lese(strSchluessel, blnMeldung, s) OrElse Not Single.TryParse(s, Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture, f) Then Return False
        wert = f
        Return True
    End Function

    ' blnMeldung: overwriting a key that is already there is reported in a message box.
    Public Sub FuegeWertAn(ByVal strSchluessel As String, ByVal wert As String, Optional ByVal blnMeldung As Boolean = False)
        ' The message comes before the write and does not stop it; the old value is replaced
        ' either way.
        If blnMeldung AndAlso Werte.ContainsKey(strSchluessel) Then MsgBox("The value """ & strSchluessel & """ is written twice.", MsgBoxStyle.OkOnly, "Setup")
        ' Nothing is stored as "", so Speichern never calls Replace on a null value.
        Werte(strSchluessel) = If(wert, "")
    End Sub

    Public Sub FuegeWertAn(ByVal strSchluessel As String, ByVal wert As Integer, Optional ByVal blnMeldung As Boolean = False)
        FuegeWertAn(strSchluessel, wert.ToString(Globalization.CultureInfo.InvariantCulture), blnMeldung)
    End Sub

    Public Sub FuegeWertAn(ByVal strSchluessel As String, ByVal wert As Boolean, Optional ByVal blnMeldung As Boolean = False)
        FuegeWertAn(strSchluessel, wert.ToString(), blnMeldung)
    End Sub

    Public Sub FuegeWertAn(ByVal strSchluessel As String, ByVal wert As Single, Optional ByVal blnMeldung As Boolean = False)
        ' "R" writes a text that Single.TryParse turns back into the same Single, e.g. 0.1F is
        ' written as "0.1".
        FuegeWertAn(strSchluessel, wert.ToString("R", Globalization.CultureInfo.InvariantCulture), blnMeldung)
    End Sub

    Public Sub Speichern(ByVal strDatei As String)
        ' False truncates an existing file; keys that are no longer in Werte disappear from it.
        Using w As New IO.StreamWriter(strDatei, False, Text.Encoding.UTF8)
            For Each kv As KeyValuePair(Of String, String) In Werte
                ' The backslash is escaped first. Otherwise a literal backslash followed by n in a
                ' value would read back as a line break; with this order it is written as "\\n"
                ' and restored as backslash n. Only the value is escaped, not the key.
                w.WriteLine(kv.Key & "=" & kv.Value.Replace("\", "\\").Replace(vbCr, "\r").Replace(vbLf, "\n"))
            Next
        End Using
    End Sub

    Public Sub Laden(ByVal strDatei As String)
        ' Clearing comes before the file is read. If ReadAllLines throws, for example on a missing
        ' file, the setup is left empty and later reads keep the callers' values.
        Werte.Clear()
        For Each strZeile As String In IO.File.ReadAllLines(strDatei, Text.Encoding.UTF8)
            Dim p As Integer = strZeile.IndexOf("="c)
            ' The split is at the first "=", so a value may itself contain "=". Lines without "="
            ' and lines starting with "=" (empty key) are skipped.
            If p <= 0 Then Continue For
            Dim sb As New Text.StringBuilder
            Dim v As String = strZeile.Substring(p + 1)
            Dim i As Integer = 0
            While i < v.Length
                ' A backslash as the last character is kept as it is. A backslash before any
                ' character other than n or r yields that character, so "\\" gives one backslash.
                If v(i) = "\"c AndAlso i + 1 < v.Length Then
                    i += 1
                    Select Case v(i)
                        Case "n"c : sb.Append(vbLf)
                        Case "r"c : sb.Append(vbCr)
                        Case Else : sb.Append(v(i))
                    End Select
                Else
                    sb.Append(v(i))
                End If
                i += 1
            End While
            ' The key is taken untrimmed, so "a =1" stores the key "a " with the value 1.
            Werte(strZeile.Substring(0, p)) = sb.ToString
        Next
    End Sub

End Class
