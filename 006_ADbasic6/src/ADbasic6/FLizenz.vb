Imports Microsoft.Win32

Namespace ADbasic6
''' <summary>
''' Dialog that loads the stored license into public permission flags as soon as it is constructed,
''' and checks keys typed into TBLizens. The permission methods read those flags through Erlaubnis,
''' so every flag assignment below changes what they return.
''' </summary>
Public Class FLizenz
  ''' <summary>
  ''' Set only by LizenzKey_Lesen, copied from Gueltig_fuer_TiCoBasic after a key check. Erlaubnis
  ''' looks at it only when neither Version2 nor Version3 is set.
  ''' </summary>
  Private blnKeyIstGueltig As Boolean = False
  ''' <summary>
  ''' Starts True, but Lizenzkey_OK clears it and sets it again only when the version digit key(8)
  ''' is below '3'.
  ''' </summary>
  Public Version2 As Boolean = True
  Public Version3 As Boolean = False
  Public Lizenzkey As String = ""
  Public Version As String = ""
    Public Gueltig_fuer_TiCoBasic As Boolean = False
    Public Gueltig_fuer_ADlab As Boolean = False
    Public Gueltig_fuer_ADsim_T11 As Boolean = False
    Public Gueltig_fuer_ADsim_T12 As Boolean = False
    Public Gueltig_fuer_ADsim_T121 As Boolean = False
  Public Gueltig_fuer_ADbasic As Boolean = False
  Public Gueltig_fuer_ADbasic_Version As String = ""
  Public Testkey As Boolean = False
  Public Gueltiger_Testkey As Boolean = False
  Public Gueltiger_Testkey_Laufzeit As String = ""
  Public Gueltig_fuer_ADwinC As Boolean = False
  ''' <summary>
  ''' Fixed masks that are XORed character by character with the first ten key characters.
  ''' wort1/wort2 serve main keys and Simuwort1/Simuwort2 serve Simulink keys, so changing any of
  ''' them invalidates every key already issued.
  ''' </summary>
  Private wort1 As String = "Ma Rc UsL1"
  Private wort2 As String = "L2J ae ger"
  Private Simuwort1 As String = "Ma Su UsL1"
  Private Simuwort2 As String = "L2J Su ger"

  Public Enum eErlaubnis
    bis_T8
    bis_T9
    alle
    Demomode
  End Enum
  ''' <summary>
  ''' The first matching test wins. For example, a valid test key leaves Version2 and Version3
  ''' False, because Lizenzkey_OK resets them and its test branch never sets them. Such a key
  ''' therefore reaches blnKeyIstGueltig and yields alle. A test key whose month has passed leaves
  ''' Testkey True and Gueltiger_Testkey False, which gives Demomode.
  ''' </summary>
  Private Function Erlaubnis() As eErlaubnis
    If Lizenzkey = "Demomode" Then
      Return FLizenz.eErlaubnis.Demomode
    ElseIf Testkey And Not Gueltiger_Testkey Then
      Return FLizenz.eErlaubnis.Demomode
    ElseIf Version2 Then
      Return FLizenz.eErlaubnis.bis_T8
    ElseIf Version3 Then
      Return FLizenz.eErlaubnis.bis_T9
    ElseIf blnKeyIstGueltig Then
      Return FLizenz.eErlaubnis.alle
    Else
      Return FLizenz.eErlaubnis.Demomode
    End If
  End Function

  ''' <summary>
  ''' Compares the limit with FCompilerOptions.intProcessor. For example, bis_T9 with intProcessor
  ''' 10 gives False. The four cases cover every enum value.
  ''' </summary>
  Public Function Darf_Make_Bin_Make_Lib() As Boolean
    Select Case Erlaubnis()
      Case eErlaubnis.alle
        Return True
      Case eErlaubnis.bis_T8
        Return FCompilerOptions.intProcessor <= 8
      Case eErlaubnis.bis_T9
        Return FCompilerOptions.intProcessor <= 9
      Case eErlaubnis.Demomode
        Return False
    End Select
  End Function

  ''' <summary>
  ''' Same decision as Darf_Make_Bin_Make_Lib, but a refusal also shows the missing-license info
  ''' dialog.
  ''' </summary>
  Public Function MakeLizensOK() As Boolean
    If Darf_Make_Bin_Make_Lib() Then
      Return True
    Else
      InfoDialog(eInfo.Keine_Lizenz_fuer_diese_Funktion)
      Return False
    End If
  End Function

  Public Function Demomode() As Boolean
    Return Erlaubnis() = FLizenz.eErlaubnis.Demomode
  End Function


  ''' <summary>
  ''' The return value of Lizenzkey_OK is ignored. Only its flag side effects are used, and validity
  ''' is taken from Gueltig_fuer_TiCoBasic.
  ''' </summary>
  Private Sub LizenzKey_Lesen()
    Try
      Dim YourKey As RegistryKey
      Dim Key As Object
      ' The demo defaults are set before any registry access, so each early Exit Sub leaves the
      ' demo state.
      blnKeyIstGueltig = False
      Lizenzkey = "Demomode"
      YourKey = Registry.LocalMachine.OpenSubKey("SOFTWARE\\Classes\\Services\\SuCDGen.Ide.3")
      If YourKey Is Nothing Then Exit Sub
      Key = YourKey.GetValue("EditFlags")
      If Key Is Nothing Then Exit Sub
      Lizenzkey = Key.ToString
      YourKey.Close()
      If Lizenzkey Is Nothing Then
        Lizenzkey = "Demomode"
        Exit Sub
      End If
      Lizenzkey_OK(Lizenzkey)
            ' Gueltig_fuer_TiCoBasic becomes True only after the check sum matches or through
            ' setzeGueltigen_Testkey, so a key with a bad check sum can never set
            ' blnKeyIstGueltig.
            blnKeyIstGueltig = Gueltig_fuer_TiCoBasic
      If Not blnKeyIstGueltig Then Lizenzkey = "Demomode"
    Finally
      ' The Finally block runs on every exit path, including the Exit Sub lines above. The
      ' Simulink flags are therefore refreshed even when no main key exists. There is no Catch, so
      ' an exception still propagates after this call.
      Simulink_LizenzKey_Lesen()
    End Try
  End Sub

    Public Sub Simu_Lizens_enablen(ByVal T11 As Boolean, ByVal T12 As Boolean, ByVal T121 As Boolean)
        Me.Gueltig_fuer_ADsim_T11 = T11
        Me.Gueltig_fuer_ADsim_T12 = T12
        Me.Gueltig_fuer_ADsim_T121 = T121
    End Sub

  ''' <summary>
  ''' All three flags are cleared first, so any failed step below leaves every Simulink product
  ''' disabled.
  ''' </summary>
  Private Sub Simulink_LizenzKey_Lesen()
    Gueltig_fuer_ADsim_T11 = False
    Gueltig_fuer_ADsim_T12 = False
    Gueltig_fuer_ADsim_T121 = False
    Dim SimuKey As String = ""
    Dim YourKey As RegistryKey
    Dim Key As Object
    YourKey = Registry.LocalMachine.OpenSubKey("SOFTWARE\\Classes\\Services\\SuCDGen.Ide.3")
    If YourKey Is Nothing Then Exit Sub
    Key = YourKey.GetValue("EditFlags2")
    If Key Is Nothing Then Exit Sub
    SimuKey = Key.ToString
    YourKey.Close()
    If Not SimuKey Is Nothing Then
      If Not Simulink_Lizenzkey_OK(SimuKey) Then Exit Sub
      ' For a non-test key, character 6 selects the product set. For example, 'D' enables T11 and
      ' T12 but not T121.
      Select Case SimuKey(6)

        Case "A"
          Simu_Lizens_enablen(True, True, True)

        Case "B"
          Simu_Lizens_enablen(True, False, False)

        Case "C"
          Simu_Lizens_enablen(False, True, False)

        Case "D"
          Simu_Lizens_enablen(True, True, False)

        Case "E"
          Simu_Lizens_enablen(False, False, True)

        Case "F"
          Simu_Lizens_enablen(True, False, True)

        Case "G"
          Simu_Lizens_enablen(False, True, True)

        Case Else
          ' A test key normally lands here, because its character 6 is a year digit rather than a
          ' letter. It enables all three products.
          If SimuKey.IndexOf("TEST") = 0 And SimuKey(5) <> " " Then
            Simu_Lizens_enablen(True, True, True)
          End If
      End Select
    End If
  End Sub

  ''' <summary>
  ''' The key is written by the external SetLicenseExe, using the /w switch for main keys and /ws
  ''' for Simulink keys. The path is loaded through CompilerPfade_Lesen when still empty.
  ''' WaitForExit blocks the dialog until the tool finishes, and only exit code -1 is reported as an
  ''' error.
  ''' </summary>
  Private Sub LizenzKey_Schreiben(ByVal Liz As String, ByVal Simulingkey As Boolean)
    Dim p As New Process
    If SetLicenseExe = "" Then CompilerPfade_Lesen()

    p.StartInfo.FileName = SetLicenseExe
    p.StartInfo.Arguments = If(Simulingkey, "/ws ", "/w ") & Liz
    p.StartInfo.CreateNoWindow = True

    p.StartInfo.UseShellExecute = True
    p.Start()
    p.WaitForExit()
    If p.ExitCode = -1 Then
      Fehlermeldung(eFehlermeldung.Fehler_beim_Schreiben_der_Lizens, "")
    End If
  End Sub

  ''' <summary>
  ''' Reading the license here means the flags are ready as soon as the form object exists, before
  ''' it is shown.
  ''' </summary>
  Public Sub New()

    ' Dieser Aufruf ist für den Designer erforderlich.
    InitializeComponent()

    ' Fügen Sie Initialisierungen nach dem InitializeComponent() Aufruf hinzu.
    LizenzKey_Lesen()

  End Sub

  ''' <summary>
  ''' A valid test key grants every product flag and shows "-" as the version. The bis value has the
  ''' form MM/YYYY, built in Lizenzkey_OK.
  ''' </summary>
  Private Sub setzeGueltigen_Testkey(ByVal bis As String)
    Gueltig_fuer_ADbasic = True
        Gueltig_fuer_TiCoBasic = True
        Gueltig_fuer_ADlab = True
    Gueltig_fuer_ADwinC = True
    Gueltig_fuer_ADbasic_Version = "-"
    Gueltiger_Testkey = True
    Gueltiger_Testkey_Laufzeit = bis
  End Sub

  ''' <summary>
  ''' A key has 16 characters compared in upper case. The first ten characters are payload and the
  ''' last six are two check groups. Each group is the last three hex digits of a product built from
  ''' the sums of the masked characters. For example, a product of 0x1A2B3 contributes "2B3". A
  ''' negative difference formats as eight hex digits, of which again only the last three count.
  ''' </summary>
  Private Function Simulink_Lizenzkey_OK(ByVal key As String) As Boolean
    key = key.ToUpper
    If key.Length <> 16 Then Return False
    Dim StdKey, StdHash, SHash As String
    Dim summe2, summe1, ihash As Integer
    ' A test key starts with "TEST". Characters 4–5 hold the month and characters 6–7 hold the
    ' two-digit year.
    If key.IndexOf("TEST") = 0 And key(5) <> " " Then
      StdKey = key.Substring(0, 10)
      StdHash = ""
      SHash = ""
      summe1 = 0
      summe2 = 0
      ihash = 0
      Do
        Dim wchar = Asc(Simuwort1(ihash))
        Dim ichar = Asc(StdKey(ihash))
        Dim hchar = wchar Xor ichar
        StdHash = StdHash & Chr(hchar)
        wchar = Asc(Simuwort2(ihash))
        ichar = Asc(StdKey(ihash))
        hchar = wchar Xor ichar
        SHash = SHash & Chr(hchar)
        summe1 = summe1 + Asc(StdHash(ihash))
        summe2 = summe2 + Asc(SHash(ihash))
        ihash = ihash + 1
      Loop Until ihash = 10
      ihash = (summe1 + summe2) * summe2
      summe1 = (summe1 - summe2) * summe2
      StdHash = ihash.ToString("X")
      StdKey = StdKey & StdHash.Substring(StdHash.Length - 3, 3)
      StdHash = summe1.ToString("X")
      StdKey = StdKey & StdHash.Substring(StdHash.Length - 3, 3)
      StdKey = StdKey.ToUpper
      If StdKey <> key Then Return False ' Hash stimmt nicht
      Dim yearToGo As String = key(6) & key(7)
      Dim YearToGoNum As Long
      Try
        YearToGoNum = Int32.Parse(yearToGo)
      Catch ex As Exception
        Return False
      End Try
      ' "99" maps to 1999 and any other value to 20xx. For example, "27" becomes 2027.
      If YearToGoNum = 99 Then YearToGoNum = 1999 Else YearToGoNum = YearToGoNum + 2000
      If Now.Date.Year > YearToGoNum Then
        ' ADbasic wurde laenger nicht gestartet
        Return False
      ElseIf Now.Date.Year < YearToGoNum Then
        ' Lizenz ist gueltig
        Return True
      Else
        ' In the expiry year, the key stays valid through the end of its month. For example, month
        ' 06 passes in June and fails in July.
        Dim monthToGo As String = ""
        monthToGo = key(4) & key(5)
        Dim MonthToGoNum As Long
        Try
          MonthToGoNum = Long.Parse(monthToGo)
        Catch ex As Exception
          Return False
        End Try
        If Now.Date.Month > MonthToGoNum Then ' Testversion ist abgelaufen
          Return False
        Else
          ' Lizenz ist gueltig
          Return True
        End If
      End If

    Else
      ' A non-test Simulink key must have 'S' at index 7 and a digit-or-higher character at index
      ' 9 before the check sum is computed.
      If key(7) <> "S" Then Return False
      If key(9) < "0"c Then Return False
      StdKey = key.Substring(0, 10)
      StdHash = ""
      SHash = ""
      summe1 = 0
      summe2 = 0
      ihash = 0
      Do
        Dim wchar = Asc(Simuwort1(ihash))
        Dim ichar = Asc(StdKey(ihash))
        Dim hchar = wchar Xor ichar
        StdHash = StdHash & Chr(hchar)
        wchar = Asc(Simuwort2(ihash))
        ichar = Asc(StdKey(ihash))
        hchar = wchar Xor ichar
        SHash = SHash & Chr(hchar)
        summe1 = summe1 + Asc(StdHash(ihash))
        summe2 = summe2 + Asc(SHash(ihash))
        ihash = ihash + 1
      Loop Until ihash = 10
      ihash = (summe1 + summe2) * summe2
      summe1 = (summe1 - summe2) * summe2
      StdHash = ihash.ToString("X")
      StdKey = StdKey & StdHash.Substring(StdHash.Length - 3, 3)
      StdHash = summe1.ToString("X")
      StdKey = StdKey & StdHash.Substring(StdHash.Length - 3, 3)
      StdKey = StdKey.ToUpper
      If StdKey <> key Then Return False ' Hash stimmt nicht
      Return True
    End If
  End Function

  ''' <summary>
  ''' Most flags are cleared before the length check, so a rejected key leaves them False.
  ''' ButtonOK_Click then restores them by re-reading the registry.
  ''' </summary>
  Private Function Lizenzkey_OK(ByVal key As String) As Boolean
    key = key.ToUpper
    Version2 = False
    Version3 = False
    Gueltig_fuer_ADbasic = False
    Gueltig_fuer_TiCoBasic = False
    Gueltig_fuer_ADlab = False
    Gueltig_fuer_ADbasic_Version = ""
    Gueltiger_Testkey = False
    Testkey = False
    If key.Length <> 16 Then Return False
    Dim StdKey, StdHash, SHash As String
    Dim summe2, summe1, ihash As Integer
    If key.IndexOf("TEST") = 0 And key(5) <> " " Then
      ' Main test keys additionally require key(8) to be at least '3' and key(9) not below '0'.
      If key(8) < "3"c Then Return False
      If key(9) < "0"c Then Return False
      StdKey = key.Substring(0, 10)
      StdHash = ""
      SHash = ""
      summe1 = 0
      summe2 = 0
      ihash = 0
      Do
        Dim wchar = Asc(wort1(ihash))
        Dim ichar = Asc(StdKey(ihash))
        Dim hchar = wchar Xor ichar
        StdHash = StdHash & Chr(hchar)
        wchar = Asc(wort2(ihash))
        ichar = Asc(StdKey(ihash))
        hchar = wchar Xor ichar
        SHash = SHash & Chr(hchar)
        summe1 = summe1 + Asc(StdHash(ihash))
        summe2 = summe2 + Asc(SHash(ihash))
        ihash = ihash + 1
      Loop Until ihash = 10
      ihash = (summe1 + summe2) * summe2
      summe1 = (summe1 - summe2) * summe2
      StdHash = ihash.ToString("X")
      StdKey = StdKey & StdHash.Substring(StdHash.Length - 3, 3)
      StdHash = summe1.ToString("X")
      StdKey = StdKey & StdHash.Substring(StdHash.Length - 3, 3)
      StdKey = StdKey.ToUpper
      If StdKey <> key Then Return False ' Hash stimmt nicht
      Dim yearToGo As String = key(6) & key(7)
      Dim YearToGoNum As Long
      Try
        YearToGoNum = Int32.Parse(yearToGo)
      Catch ex As Exception
        Return False
      End Try
      If YearToGoNum = 99 Then YearToGoNum = 1999 Else YearToGoNum = YearToGoNum + 2000
      If Now.Date.Year > YearToGoNum Then
        ' ADbasic wurde laenger nicht gestartet
        Return False
      End If
      Dim monthToGo As String = ""
      monthToGo = key(4) & key(5)
      Dim MonthToGoNum As Long
      Try
        MonthToGoNum = Long.Parse(monthToGo)
      Catch ex As Exception
        Return False
      End Try
            Dim BisDatum As String = MonthToGoNum.ToString("00") & "/" & YearToGoNum.ToString
      ' Testkey is set only after the year check passes. An expired month in the current year
      ' therefore returns False with Testkey True and Gueltiger_Testkey False. BisDatum for month
      ' 3 of 2027 is "03/2027".
      Testkey = True
      If Now.Date.Year < YearToGoNum Then
        setzeGueltigen_Testkey(BisDatum)
        Return True
      ElseIf Now.Date.Month > MonthToGoNum Then ' Testversion ist abgelaufen
        Return False
      Else
        setzeGueltigen_Testkey(BisDatum)
        Return True
      End If

    Else
      ' key(8) below '3' sets Version2, exactly '3' sets Version3, and higher digits set neither,
      ' which leaves full rights to blnKeyIstGueltig. These flags are set before the digit and
      ' check-sum tests, so they reflect key(8) even for a key rejected later.
      If key(8) < "3"c Then
        Me.Version2 = True
      Else
        Me.Version2 = False
        If key(8) < "4"c Then
          Me.Version3 = True
        Else
          Me.Version3 = False
        End If
      End If
      If key(8) < "0"c Or key(8) > "9"c Then Return False
      If key(9) < "0"c Or key(9) > "9"c Then Return False
      ' ADbasic is granted unless both digits are '0'. Digits '6' and '1' give version "6.1".
      Gueltig_fuer_ADbasic = key(8) <> "0"c Or key(9) <> "0"c
      Gueltig_fuer_ADbasic_Version = If(Gueltig_fuer_ADbasic, key(8) & "." & key(9), "")
      ' Only for version digit 6 or higher: ADwinC is granted when the minor digit is 1 or 3.
      If key(8) >= "6"c Then
        Gueltig_fuer_ADwinC = (key(9) = "1"c Or key(9) = "3"c)
      End If
      StdKey = key.Substring(0, 10)
      StdHash = ""
      SHash = ""
      summe1 = 0
      summe2 = 0
      ihash = 0
      Do
        Dim wchar = Asc(wort1(ihash))
        Dim ichar = Asc(StdKey(ihash))
        Dim hchar = wchar Xor ichar
        StdHash = StdHash & Chr(hchar)
        wchar = Asc(wort2(ihash))
        ichar = Asc(StdKey(ihash))
        hchar = wchar Xor ichar
        SHash = SHash & Chr(hchar)
        summe1 = summe1 + Asc(StdHash(ihash))
        summe2 = summe2 + Asc(SHash(ihash))
        ihash = ihash + 1
      Loop Until ihash = 10
      ihash = (summe1 + summe2) * summe2
      summe1 = (summe1 - summe2) * summe2
      StdHash = ihash.ToString("X")
      StdKey = StdKey & StdHash.Substring(StdHash.Length - 3, 3)
      StdHash = summe1.ToString("X")
      StdKey = StdKey & StdHash.Substring(StdHash.Length - 3, 3)
      StdKey = StdKey.ToUpper
      If StdKey <> key Then Return False ' Hash stimmt nicht
            ' These two product flags are set only after the check sum matches. An underscore at
            ' index 6 grants TiCoBasic and at index 7 grants ADlab.
            Gueltig_fuer_TiCoBasic = key(6) = "_"c
      Gueltig_fuer_ADlab = key(7) = "_"c
      Return True
    End If
  End Function

  ''' <summary>
  ''' The main key format is tried first, then the Simulink format, and each is written with its own
  ''' switch. Re-reading afterwards makes the flags reflect what the registry actually holds, not
  ''' the text typed in.
  ''' </summary>
  Private Sub ButtonOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButtonOK.Click
    If Lizenzkey_OK(TBLizens.Text) Then
      LizenzKey_Schreiben(TBLizens.Text, False)
      Me.DialogResult = Windows.Forms.DialogResult.OK
    ElseIf Simulink_Lizenzkey_OK(TBLizens.Text) Then
      LizenzKey_Schreiben(TBLizens.Text, True)
      Me.DialogResult = Windows.Forms.DialogResult.OK
    Else
      Fehlermeldung(eFehlermeldung.Falscher_Lizenskey, "")
    End If
    LizenzKey_Lesen()
    TBLizens.Text = ""
  End Sub

  ''' <summary>
  ''' F1 on this dialog is forwarded to FHauptform.FensterHilfe_Aufrufen with this dialog's fixed
  ''' topic id.
  ''' </summary>
  Private Sub FCompilerOptions_HelpRequested(ByVal sender As Object, ByVal hlpevent As System.Windows.Forms.HelpEventArgs) Handles Me.HelpRequested
    FHauptform.FensterHilfe_Aufrufen(131219)
  End Sub

  Private Sub FLizenz_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
    ' The label is rewritten at load, so the product name shown comes from this replacement, not
    ' from the designer text.
    Me.Label1.Text = Me.Label1.Text.Replace("ADbasic", "TiCoBasic")
  End Sub
End Class
End Namespace
