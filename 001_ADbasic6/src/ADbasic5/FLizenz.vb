Imports System.Windows.Forms
Imports Microsoft.Win32

Namespace ADbasic5
''' <summary>
''' Dialog for entering and checking a license key. The constructor reads the stored key from the
''' LocalMachine registry, and Lizenzkey_OK turns it into the public validity and version flags.
''' Erlaubnis maps those flags to a permission level, which the public query functions read. The OK
''' button checks the typed text, stores it through an external program and then reads the registry
''' again.
''' </summary>
Public Class FLizenz

    ''' <summary>
    ''' Set only in LizenzKey_Lesen, copied from Gueltig_fuer_ADbasic after a key has been checked.
    ''' </summary>
    Private blnKeyIstGueltig As Boolean = False

    ''' <summary>
    ''' Starts as True. Lizenzkey_OK clears both tier flags and sets them again from key character
    ''' 8.
    ''' </summary>
    Public Version2 As Boolean = True
    Public Version3 As Boolean = False

    Public Lizenzkey As String = ""
    Public Version As String = ""


    Public Gueltig_fuer_TiCoBasic As Boolean = False
    Public Gueltig_fuer_ADlab As Boolean = False
    Public Gueltig_fuer_ADbasic As Boolean = False
    Public Gueltig_fuer_ADbasic_Version As String = ""
    Public Testkey As Boolean = False
    Public Gueltiger_Testkey As Boolean = False
    Public Gueltiger_Testkey_Laufzeit As String = ""

    ''' <summary>
    ''' XOR masks applied to the first ten key characters. The checksum loops index 0 to 9, so each
    ''' mask needs at least ten characters.
    ''' </summary>
    Private wort1 As String = "KEYPART001"
    Private wort2 As String = "KEYPART002"

    Public Enum eErlaubnis
        bis_T8
        bis_T9
        alle
        Demomode
    End Enum

    ''' <summary>
    ''' The first matching rule wins. A valid key with '2' at position 8 sets Version2 and gives
    ''' bis_T8 even when blnKeyIstGueltig is True. Only '4' to '9', or a valid test key, which
    ''' clears both tier flags, reach alle. An expired test key leaves Testkey set but
    ''' Gueltiger_Testkey clear, so it falls to Demomode.
    ''' </summary>
    Private Function Erlaubnis() As eErlaubnis
        If Lizenzkey = "Demomode" Then Return eErlaubnis.Demomode
        If Testkey And Not Gueltiger_Testkey Then Return eErlaubnis.Demomode
        If Version2 Then Return eErlaubnis.bis_T8
        If Version3 Then Return eErlaubnis.bis_T9
        If blnKeyIstGueltig Then Return eErlaubnis.alle
        Return eErlaubnis.Demomode
    End Function

    ''' <summary>
    ''' The processor limit depends on the tier: bis_T8 allows FCompilerOptions.intProcessor up to
    ''' 8, and bis_T9 up to 9.
    ''' </summary>
    Public Function Darf_Make_Bin_Make_Lib() As Boolean

        Select Case Erlaubnis()
            Case eErlaubnis.alle : Return True
            Case eErlaubnis.bis_T8 : Return FCompilerOptions.intProcessor <= 8
            Case eErlaubnis.bis_T9 : Return FCompilerOptions.intProcessor <= 9
            Case eErlaubnis.Demomode : Return False
        End Select

    End Function

    ''' <summary>
    ''' Tells the user when the license does not cover the function and returns False.
    ''' </summary>
    Public Function MakeLizensOK() As Boolean
        If Darf_Make_Bin_Make_Lib() Then Return True
        InfoDialog(eInfo.Keine_Lizenz_fuer_diese_Funktion)
        Return False
    End Function


    Public Function Demomode() As Boolean
        Return Erlaubnis() = eErlaubnis.Demomode
    End Function

    Private Sub LizenzKey_Lesen()
        Dim reg As RegistryKey

        ' Starts from the demo state, so every early exit below (missing key or missing value)
        ' leaves the program in demo mode.
        blnKeyIstGueltig = False
        Lizenzkey = "Demomode"

        reg = Registry.LocalMachine.OpenSubKey("SOFTWARE\\Classes\\Services\\SuCDGen.Ide.3")
        If reg Is Nothing Then Exit Sub
        Dim o = reg.GetValue("EditFlags")
        If o Is Nothing Then Exit Sub

        Lizenzkey = o.ToString
        reg.Close()

        If Lizenzkey Is Nothing Then
            Lizenzkey = "Demomode"
            Exit Sub
        End If

        ' Lizenzkey_OK is called for its side effects on the flags, and its return value is not
        ' used here. Only Gueltig_fuer_ADbasic decides the outcome.
        Lizenzkey_OK(Lizenzkey)
        blnKeyIstGueltig = Gueltig_fuer_ADbasic
        If blnKeyIstGueltig = False Then Lizenzkey = "Demomode"

    End Sub

    ''' <summary>
    ''' Runs SetLicenseExe with "/w" and the key, then waits for it to finish. The path is loaded
    ''' lazily through CompilerPfade_Lesen when it is still empty. An exit code of -1 is reported as
    ''' a write error.
    ''' </summary>
    Private Sub LizenzKey_Schreiben(ByVal Liz As String)
        Dim p As New Process

        If SetLicenseExe = "" Then CompilerPfade_Lesen()
        p.StartInfo.FileName = SetLicenseExe
        p.StartInfo.Arguments = "/w " & Liz
        p.StartInfo.CreateNoWindow = True
        p.StartInfo.UseShellExecute = True


        p.Start()
        p.WaitForExit()
        If p.ExitCode = -1 Then Fehlermeldung(eFehlermeldung.Fehler_beim_Schreiben_der_Lizens, "")

    End Sub

    Public Sub New()
        InitializeComponent()
        ' Reads the key when the form is built, so the permission queries work before the dialog
        ' is ever shown.
        LizenzKey_Lesen()
    End Sub

    ''' <summary>
    ''' A valid test key unlocks all three products with version "-". The expiry is stored as
    ''' "MM/YYYY".
    ''' </summary>
    Private Sub setzeGueltigen_Testkey(ByVal bis As String)

        Gueltig_fuer_ADbasic = True
        Gueltig_fuer_TiCoBasic = True
        Gueltig_fuer_ADlab = True
        Gueltig_fuer_ADbasic_Version = "-"
        Gueltiger_Testkey = True
        Gueltiger_Testkey_Laufzeit = bis

    End Sub

    ''' <summary>
    ''' Upper-cases the key, clears every flag and requires exactly 16 characters. Characters 0 to 9
    ''' form the body, and characters 10 to 15 are two three-digit hex checksums computed from that
    ''' body.
    ''' </summary>
    Private Function Lizenzkey_OK(ByVal key As String) As Boolean
        Dim key_OK As String
        Dim crypt1, crypt2 As String
        Dim crypt1_ASCII, crypt2_ASCII, Zeichen_key As Integer
        Dim i, ASCII_teil1, ASCII_teil2 As Integer
        Dim Monat As String
        Dim Jahr As Long
        Dim liz_jahr As String
        Dim liz_monat As Long


        key = key.ToUpper
        Version2 = False : Version3 = False
        Gueltig_fuer_ADbasic = False : Gueltig_fuer_TiCoBasic = False
        Gueltig_fuer_ADlab = False : Gueltig_fuer_ADbasic_Version = ""


        Gueltiger_Testkey = False : Testkey = False

        If key.Length <> 16 Then Return False


        ' Test key layout: "TEST" first, month at positions 4 and 5, two-digit year at positions 6
        ' and 7.
        If key.IndexOf("TEST") = 0 And key.Chars(5) <> " "c Then
            'Testkey

            If key.Chars(8) < "3"c Then Return False
            If key.Chars(9) < "0"c Then Return False
            key_OK = key.Substring(0, 10)
            crypt1 = ""
            crypt2 = ""

            ASCII_teil1 = 0
            ASCII_teil2 = 0

            ' XORs each body character with both masks and adds up the resulting character codes
            ' into two sums.
            For i = 0 To 9
                crypt1_ASCII = Asc(wort1.Chars(i))
                Zeichen_key = Asc(key_OK.Chars(i))
                Zeichen_key = crypt1_ASCII Xor Zeichen_key
                crypt1 = crypt1 & Chr(Zeichen_key)
                crypt2_ASCII = Asc(wort2.Chars(i))
                Zeichen_key = Asc(key_OK.Chars(i))
                Zeichen_key = crypt2_ASCII Xor Zeichen_key
                crypt2 = crypt2 & Chr(Zeichen_key)

                ASCII_teil1 = ASCII_teil1 + Asc(crypt1.Chars(i))
                ASCII_teil2 = ASCII_teil2 + Asc(crypt2.Chars(i))
            Next

            ' Only the last three hex digits of each product are kept. For example, 0x1A2B3 gives
            ' "2B3". A negative Int32 formats as eight hex digits, so -1 gives "FFF".
            i = (ASCII_teil1 + ASCII_teil2) * ASCII_teil2
            ASCII_teil1 = (ASCII_teil1 - ASCII_teil2) * ASCII_teil2
            crypt1 = (i).ToString("X")
            key_OK = key_OK & crypt1.Substring(crypt1.Length - 3, 3)
            crypt1 = (ASCII_teil1).ToString("X")
            key_OK = key_OK & crypt1.Substring(crypt1.Length - 3, 3)

            key_OK = key_OK.ToUpper
            If key_OK <> key Then Return False

            Monat = key.Chars(6) & key.Chars(7)

            Try
                Jahr = Int32.Parse(Monat)
            Catch ex As Exception
                Return False
            End Try

            ' Year "99" means 1999. Any other value is added to 2000, so "27" gives 2027.
            If Jahr = 99 Then
                Jahr = 1999
            Else
                Jahr = Jahr + 2000
            End If

            ' The key has expired once the current year is past the key's year.
            If Now.Date.Year > Jahr Then Return False

            liz_jahr = ""
            liz_jahr = key.Chars(4) & key.Chars(5)
            Try
                liz_monat = Int64.Parse(liz_jahr)
            Catch ex As Exception
                Return False
            End Try

            liz_jahr = liz_monat.ToString("00") & "/" & Jahr.ToString
            Testkey = True

            ' A later year is valid whatever the month. In the same year, the key is valid through
            ' the month given, so "06" lasts until the end of June.
            If Now.Date.Year < Jahr Then
                setzeGueltigen_Testkey(liz_jahr)
                Return True
            End If

            If Now.Date.Month > liz_monat Then Return False

            setzeGueltigen_Testkey(liz_jahr)
            Return True
        End If

        ' Character 8 picks the tier: '0' to '2' set Version2, '3' sets Version3, and higher
        ' digits set neither. This runs before the digit check below.
        If key.Chars(8) < "3"c Then
            Version2 = True
        Else
            Version2 = False
            If key.Chars(8) < "4"c Then
                Version3 = True
            Else
                Version3 = False
            End If
        End If

        If key.Chars(8) < "0"c Or key.Chars(8) > "9"c Then Return False
        If key.Chars(9) < "0"c Or key.Chars(9) > "9"c Then Return False

        ' "00" at positions 8 and 9 means the key is not valid for ADbasic. Otherwise the version
        ' is shown as digit, dot, digit, so "45" becomes "4.5".
        Gueltig_fuer_ADbasic = Not (key.Chars(8) = "0"c And key.Chars(9) = "0"c)

        If Gueltig_fuer_ADbasic Then
            Gueltig_fuer_ADbasic_Version = key.Chars(8) & "." & key.Chars(9)
        Else
            Gueltig_fuer_ADbasic_Version = ""
        End If

        key_OK = key.Substring(0, 10)
        crypt1 = ""
        crypt2 = ""

        ASCII_teil1 = 0
        ASCII_teil2 = 0

        ' The same checksum as in the test-key branch.
        For i = 0 To 9
            crypt1_ASCII = Asc(wort1.Chars(i))
            Zeichen_key = Asc(key_OK.Chars(i))
            Zeichen_key = crypt1_ASCII Xor Zeichen_key
            crypt1 = crypt1 & Chr(Zeichen_key)
            crypt2_ASCII = Asc(wort2.Chars(i))
            Zeichen_key = Asc(key_OK.Chars(i))
            Zeichen_key = crypt2_ASCII Xor Zeichen_key
            crypt2 = crypt2 & Chr(Zeichen_key)

            ASCII_teil1 = ASCII_teil1 + Asc(crypt1.Chars(i))
            ASCII_teil2 = ASCII_teil2 + Asc(crypt2.Chars(i))
        Next

        i = (ASCII_teil1 + ASCII_teil2) * ASCII_teil2
        ASCII_teil1 = (ASCII_teil1 - ASCII_teil2) * ASCII_teil2
        crypt1 = (i).ToString("X")
        key_OK = key_OK & crypt1.Substring(crypt1.Length - 3, 3)
        crypt1 = (ASCII_teil1).ToString("X")
        key_OK = key_OK & crypt1.Substring(crypt1.Length - 3, 3)

        key_OK = key_OK.ToUpper
        If key_OK = key Then
            ' An underscore at position 6 enables TiCoBasic, and one at position 7 enables ADlab.
            Gueltig_fuer_TiCoBasic = (key.Chars(6) = "_")
            Gueltig_fuer_ADlab = (key.Chars(7) = "_")
            Return True
        End If
        Return False
    End Function


    ''' <summary>
    ''' On success the key is stored and the dialog closes with OK. LizenzKey_Lesen then reads the
    ''' registry again, so the flags reflect what was actually stored rather than what was typed.
    ''' The text box is cleared in both cases.
    ''' </summary>
    Private Sub ButtonOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButtonOK.Click

        If Lizenzkey_OK(TBLizens.Text) = True Then
            LizenzKey_Schreiben(TBLizens.Text)
            DialogResult = Windows.Forms.DialogResult.OK
        Else
            Fehlermeldung(eFehlermeldung.Falscher_Lizenskey, "")
        End If
        LizenzKey_Lesen()
        TBLizens.Text = ""
    End Sub
    ''' <summary>
    ''' F1 opens the help topic for this dialog.
    ''' </summary>
    Private Sub FCompilerOptions_HelpRequested(ByVal sender As Object, ByVal hlpevent As System.Windows.Forms.HelpEventArgs) Handles Me.HelpRequested
        FHauptform.FensterHilfe_Aufrufen(131219)
    End Sub
    Private Sub FLizenz_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub
End Class
End Namespace
