' Holds application-wide state and helpers: compiler executable paths resolved from the registry,
' file-type detection, hex/decimal number conversion, and message boxes driven by enum codes.
' CompilerPfade_Lesen fills the module-level path fields, and SetLicenseExe is derived from the
' TiCoBasic compiler path that it resolves first. Fehlermeldung, FrageDialog and InfoDialog each
' map an enum value to English text, sometimes inserting P1, and show it owned by
' FHauptform.oberstes_Fenster. Every existence check here goes through FileExists, which turns any
' exception into False.
Imports Microsoft.Win32
Imports System.Security.Cryptography
Imports System.Text
Imports System.Windows.Forms

Namespace ADbasic5
Module ModulGlobal


    ''' <summary>
    ''' Shared module-wide instance; isRESTRICTED_MODE opens it for reading, reads one value and
    ''' closes it before acting on the result.
    ''' </summary>
    Public Reg As New ClassReg

    Public Unsichtbar_Starten As Boolean = False
    Public RTF_Export_und_exit As Boolean = False
    Public Kommunikation_Starten As Boolean = False


    ''' <summary>
    ''' Result of Bestimme_Dateityp: the two project types come from the extension alone, the two
    ''' source types from the file's first lines, and the last three cover undecidable content, an
    ''' unsupported extension and a missing file.
    ''' </summary>
    Public Enum eDateityp
        ADbasic
        TiCoBasic
        ADbasicProjekt
        TiCoBasicProjekt
        Unbekannt
        FalscheExtension
        NichtVorhanden
    End Enum

    ''' <summary>
    ''' Keys for Fehlermeldung(eFehlermeldung); each value needs a Case there, because an unmatched
    ''' value leaves the text empty and no box is shown.
    ''' </summary>
    Public Enum eFehlermeldung
        Ungueltige_Zahl
        Datei_nicht_gefunden
        Projekt_nicht_gefunden
        Fehler_beim_Schreiben_der_Lizens
        Falscher_Lizenskey
        Zahl_zwischen_1_und_200_eingeben
        Zahl_zwischen_1_und_15_eingeben
        Wert_groesser_0_eingeben
        Integer_eingeben
        Ungueltiger_Integerwert
        Ungueltiger_Floatwert
        Ungueltige_Projektdatei
        Compiler_nicht_gefunden
        Codesnippetsdatei_nicht_gefunden
        Kein_ADwin_Gold2_System
        Kein_ADwin_Pro2_System
        Nicht_Initialisert_fuer_TiCo
        Datei_ist_Kein_TiCoFile
        Keine_Compiler_Datei
        TiCo_Fehler
        Bootloader_NICHT_Erfolgreich_geladen
        BinFile_NICHT_Erfolgreich_geladen
        Falscher_TiCoTreiber
        TiCo_Fehler_Wrong_Firmware
        DeviceNoUngueltig
        KeineDeviceNo
        RESTRICTED_MODE
        Datei_ist_Schreibgeschuetzt
        Beim_Laden_des_Projektes
        Beim_Erzeugen_der_FPAR_Toolbox1
        Beim_Erzeugen_der_FPAR_Toolbox2
    End Enum

    ''' <summary>
    ''' Keys for FrageDialog; the value also chooses the buttons, which are YesNo unless its Case
    ''' sets YesNoCancel or OKCancel.
    ''' </summary>
    Public Enum eFrage
        Speichere_Aenderungen_unter_YN
        Speichere_Aenderungen_unter_YNC
        Existierende_Datei_Ueberschreiben
        Data_Loeschen
        Prozess_Loeschen
        Geaendertes_Projekt_Speichern_YNC
        Ist_eventuell_Kein_ADbasic_File
        Ist_eventuell_Kein_TiCoBasic_File
        Alle_Bookmarks_Loeschen
        ADbasic4_als_ADbasic5_Speichern
        RichtigenTrieberLaden
    End Enum


    ''' <summary>
    ''' Keys for InfoDialog, which shows each one as an OK-only information box.
    ''' </summary>
    Public Enum eInfo
        Keine_Lizenz_fuer_diese_Funktion
        Prozesseinstellungen_Pruefen
        Die_Datei_ist_bereits_offen
        Make_LIB_Hinweis
        Keine_Dokumente_im_Projekt
        Bootloader_Erfolgreich_geladen
        Bin_File_Erfolgreich_geladen
        TiCo_Im_Reset
        Please_Save_Project_File
        KeinProfilerFile
    End Enum

    Public Const ADBASIC_TICOBASIC_BAS_OHNE_EXT As String = "TiCoBasic."
    Public Const ADBASIC_TICOBASIC_BAS = "TiCoBasic.bas"
    Public Const strProjektHeaderIdent As String = "TiCoBasic Project File "
    Public Const StandardHilfeSeite As Integer = 387072
    Public Const IDEStartHilfeSeite As Integer = 131201

    Public Const HilfeseiteMD5Ungueltig = 131203

    ''' <summary>
    ''' Empty until CompilerPfade_Lesen runs, and still empty afterwards if the registry key is
    ''' absent.
    ''' </summary>
    Public TiCoBasicCompilerExe As String = ""
    Public ADbasicCompilerExe As String = ""
    Public ADbasicCompilerT12Exe As String = ""
    Public SetLicenseExe As String = ""
    ''' <summary>
    ''' Opaque colour with red 220, green 220 and blue 0.
    ''' </summary>
    Public ADwinRenderFarbe As Drawing.Color = Color.FromArgb(255, 220, 220, 0)


    ''' <summary>
    ''' Built once at module initialization from the application's startup folder.
    ''' </summary>
    Public CodeSnippetsDatei As String = Application.StartupPath & "\Common\TiCoBasicCS.XML"
    Public ProgrammIcon As Icon = My.Resources.TiCo_16_32_48_256_Farben

    Public Programmname As String = "TiCoBasic"
    Public FehlerCompilerAufruf As String = "Action failed !"

    Public FehlerMakeBinAll_NoFiles As String = "No files to make !"
    Public FehlerCompileSelected_NoFiles As String = "No files to compile !"
    Public FehlerLoadSelected_NoFiles As String = "No files to load !"

#Region "Compiler Pfade"
    ''' <summary>
    ''' Fills the compiler path fields in three independent Try blocks, each ending in a fixed
    ''' default path when its file is missing or anything throws. The ADbasic and T12 blocks try, in
    ''' order: the registry debug value, an executable beside this application, then the directory
    ''' of the registry's main value combined with the executable name.
    ''' </summary>
    Public Sub CompilerPfade_Lesen()
        Dim RegCompiler As RegistryKey
        RegCompiler = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("SOFTWARE\\Pelrolin Meßtechnik GmbH\\ADwin")
        ' Without the key every path keeps its previous value (empty on the first call) and
        ' SetLicenseExe is not set.
        If RegCompiler Is Nothing Then Exit Sub
        Try
            TiCoBasicCompilerExe = CStr(RegCompiler.GetValue("TiCoBasicDebug", "")).ToUpper() '2018-11-27 "Debug" zum Path hinzu
            If FileExists(Application.StartupPath & "\ADbasicCompiler.exe") Then
                ADbasicCompilerExe = Application.StartupPath & "\TiCoBasicCompiler.exe" ' ''''''2018-10-11 nicht unbedingt die richtige Entscheidung'''''
            End If
            If TiCoBasicCompilerExe = "" Then
                TiCoBasicCompilerExe = CStr(RegCompiler.GetValue("TiCoBasic", "")).ToUpper()
                ' Example: a registry value C:\X\TICOBASIC.EXE becomes C:\X\TiCoBasicCompiler.exe.
                ' An empty value makes GetDirectoryName or Combine throw, so execution lands in
                ' the Catch and gets the fixed default.
                TiCoBasicCompilerExe = System.IO.Path.Combine(System.IO.Path.GetDirectoryName(TiCoBasicCompilerExe), "TiCoBasicCompiler.exe")
            End If
            ' A path that was resolved but names no existing file is replaced by the default as
            ' well.
            If Not FileExists(TiCoBasicCompilerExe) Then TiCoBasicCompilerExe = "c:\ADwin\TiCoBasic\TiCoBasicCompiler.exe"
        Catch ex As Exception
            TiCoBasicCompilerExe = "c:\ADwin\TiCoBasic\TiCoBasicCompiler.exe"
        End Try
        Try
            ADbasicCompilerExe = CStr(RegCompiler.GetValue("ADbasicDebug", "")).ToUpper() '2018-11-27
            ' An ADbasicCompiler.exe beside the application takes precedence over the registry
            ' debug value.
            If FileExists(Application.StartupPath & "\ADbasicCompiler.exe") Then
                ADbasicCompilerExe = Application.StartupPath & "\ADbasicCompiler.exe"
            End If
            If ADbasicCompilerExe = "" Then
                ADbasicCompilerExe = CStr(RegCompiler.GetValue("ADbasic", "")).ToUpper()
                ADbasicCompilerExe = System.IO.Path.Combine(System.IO.Path.GetDirectoryName(ADbasicCompilerExe), "ADbasicCompiler.exe")
            End If
            If Not FileExists(ADbasicCompilerExe) Then ADbasicCompilerExe = "c:\ADwin\ADbasic\ADbasicCompiler.exe"
        Catch ex As Exception
            ADbasicCompilerExe = "c:\ADwin\ADbasic\ADbasicCompiler.exe"
        End Try
        Try
            ADbasicCompilerT12Exe = CStr(RegCompiler.GetValue("ADbasicDebugT12", "")).ToUpper()
            If FileExists(Application.StartupPath & "\ADbasic_C.exe") Then
                ADbasicCompilerT12Exe = Application.StartupPath & "\ADbasic_C.exe"
            End If
            If ADbasicCompilerT12Exe = "" Then
                ' Uses the same ADbasic registry value as the plain compiler, but with
                ' ADbasic_C.exe as the file name.
                ADbasicCompilerT12Exe = CStr(RegCompiler.GetValue("ADbasic", "")).ToUpper()
                ADbasicCompilerT12Exe = System.IO.Path.Combine(System.IO.Path.GetDirectoryName(ADbasicCompilerT12Exe), "ADbasic_C.exe")
            End If
            If Not FileExists(ADbasicCompilerT12Exe) Then ADbasicCompilerT12Exe = "c:\ADwin\ADbasic\ADbasic_C.exe"
        Catch ex As Exception
            ADbasicCompilerT12Exe = "c:\ADwin\ADbasic\ADbasic_C.exe"
        End Try
        Try
            ' Must run after the TiCoBasic block because it takes that compiler's folder; errors
            ' are ignored and leave the previous value.
            SetLicenseExe = System.IO.Path.GetDirectoryName(TiCoBasicCompilerExe) & "\ADwinSetLicense.exe"
        Catch ex As Exception
        End Try
        RegCompiler.Close()
    End Sub
#End Region

#Region "Funktionen"
    ''' <summary>
    ''' Accepts decimal text, or hex text ending in h or H, and reports the form it found through
    ''' Hex so that HexDezNachText can write the value back the same way. Example: "1Fh" becomes
    ''' "1f", Hex is True and the result is 31; "31" gives 31 with Hex False.
    ''' </summary>
    Public Function ParseHexDezZahl(ByVal Text As String, ByRef Hex As Boolean) As Integer
        Text = Text.ToLower
        ' IndexOf finds the first h, so text counts as hex only when its single h is the last
        ' character. Empty text also matches because both sides are -1, and Substring then throws.
        If Text.IndexOf("h"c) = Text.Length - 1 Then
            Text = Text.Substring(0, Text.Length - 1)
            Hex = True
            ' HexNumber allows no sign or prefix, and eight digits wrap into negatives:
            ' "FFFFFFFFh" gives -1. Invalid or too-long text throws FormatException or
            ' OverflowException to the caller.
            Return Int32.Parse(Text, System.Globalization.NumberStyles.HexNumber)
        Else
            Hex = False
            ' Parses with the current culture; failures propagate as exceptions.
            Return Int32.Parse(Text)
        End If
    End Function
    ''' <summary>
    ''' Overload for callers that do not need the detected form.
    ''' </summary>
    Public Function ParseHexDezZahl(ByVal Text As String) As Integer
        Dim Hex As Boolean
        Return ParseHexDezZahl(Text, Hex)
    End Function

    ''' <summary>
    ''' Inverse of ParseHexDezZahl: 31 with Hex True gives "1FH", and -1 gives "FFFFFFFFH", which
    ''' parses back to -1.
    ''' </summary>
    Public Function HexDezNachText(ByVal Wert As Integer, ByVal Hex As Boolean) As String
        If Hex Then
            Return Wert.ToString("X") & "H"
        Else
            Return Wert.ToString
        End If
    End Function

    ''' <summary>
    ''' Checks in a fixed order: existence, then extension, then content. Project extensions decide
    ''' on their own, and only .BAS and .INC files are opened.
    ''' </summary>
    Public Function Bestimme_Dateityp(ByVal Dateiname As String) As eDateityp
        Dim Ext As String
        Dim R As IO.StreamReader
        Dim Zeile1, Zeile2 As String

        If Not FileExists(Dateiname) Then Return eDateityp.NichtVorhanden

        Ext = System.IO.Path.GetExtension(Dateiname).ToUpper
        If Ext = ".TBP" Then Return eDateityp.TiCoBasicProjekt
        If Ext = ".ABP" Then Return eDateityp.ADbasicProjekt
        ' The extension was upper-cased, so .bas and .Inc pass too.
        If Ext <> ".BAS" And Ext <> ".INC" Then
            Return eDateityp.FalscheExtension
        End If
        ' Read as ISO-8859-1 so that a single-byte ß in the second line decodes to the character
        ' searched for below.
        R = New IO.StreamReader(Dateiname, System.Text.Encoding.GetEncoding("iso8859-1"))
        Try
            ' An empty file, or one with a single line and no header tag, is Unbekannt.
            If R.EndOfStream Then Return eDateityp.Unbekannt
            Zeile1 = R.ReadLine
            ' A header tag anywhere in the first line decides, compared without regard to case;
            ' the TiCoBasic tag is tested first.
            If Zeile1.ToLower.IndexOf("<ticobasic header") >= 0 Then
                Return eDateityp.TiCoBasic
            End If
            If Zeile1.ToLower.IndexOf("<adbasic header") >= 0 Then   '2018-07-24 für lib
                Return eDateityp.ADbasic
            End If
            If R.EndOfStream Then Return eDateityp.Unbekannt
            Zeile2 = R.ReadLine

            ' Without a header tag, the second line must contain Prozeßnummer (case-sensitive),
            ' and TiCo anywhere in that line selects TiCoBasic. Example: a second line containing
            ' both words returns TiCoBasic, while one with only Prozeßnummer returns ADbasic.
            If Zeile2.IndexOf("Prozeßnummer") < 0 Then Return eDateityp.Unbekannt
            If Zeile2.IndexOf("TiCo") >= 0 Then Return eDateityp.TiCoBasic
            Return eDateityp.ADbasic
        Finally
            R.Close()
            R.Dispose()
        End Try
    End Function


    ''' <summary>
    ''' Opens the file in ADbasic.exe. A copy in the sibling ADbasic folder of the startup path is
    ''' preferred over the registry, and every failure exits silently without starting anything.
    ''' </summary>
    Public Sub ADbasicStarten(ByVal Dateiname As String)
        Dim KO As RegistryKey
        Dim Path As String

        If FileExists(Application.StartupPath & "\..\ADbasic\ADbasic.exe") Then
            Path = Application.StartupPath & "\..\ADbasic\ADbasic.exe"
        Else
            KO = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("SOFTWARE\Pelrolin Meßtechnik GmbH\ADwin")
            If KO Is Nothing Then Exit Sub
            Path = CStr(KO.GetValue("ADbasic", "")).ToUpper()
            ' An empty registry value falls back to the fixed install path, which the check below
            ' then tests like any other path.
            If Path = "" Then Path = "c:\ADwin\ADbasic\ADbasic.exe"
            KO.Close()
        End If
        If Not FileExists(Path) Then Exit Sub

        Dim prc As New System.Diagnostics.Process()
        prc.StartInfo.FileName = Path
        ' Quoting keeps a path that contains spaces as a single argument.
        prc.StartInfo.Arguments = """" & Dateiname & """"

        ' Returns right after starting; nothing waits for the process.
        prc.Start()
    End Sub
#End Region


    ''' <summary>
    ''' Derives a non-negative Integer from the MD5 digest of the upper-cased text, so the result
    ''' ignores letter case. The first four digest bytes are read as an Int32 in machine byte order
    ''' and made positive. If those bytes equal Int32.MinValue, Math.Abs throws OverflowException.
    ''' </summary>
    Public Function BerechneMD5(ByVal Text As String) As Integer
        Dim enc As New UTF8Encoding
        Dim MD5CryptoService As New MD5CryptoServiceProvider()
        Dim hash() As Byte
        'MD5-Kryptofuntion benützen um hash-Wert zu berechnen
        hash = MD5CryptoService.ComputeHash(enc.GetBytes(Text.ToUpper()))
        'Hash-Value als Integer (4 Byte) zurückgeben
        Return Math.Abs(BitConverter.ToInt32(hash, 0))
    End Function

    ''' <summary>
    ''' Maps an error code to English text, inserting P1 into a placeholder or appending it on a new
    ''' line, and shows an error box. When FHauptform is Nothing the box has no owner window.
    ''' </summary>
    Public Sub Fehlermeldung(ByVal Meldung As eFehlermeldung, Optional ByVal P1 As String = "")
        Dim F As String = ""
        Select Case Meldung
            Case eFehlermeldung.Ungueltige_Zahl
                F = "not a valid integer value!"
            Case eFehlermeldung.Kein_ADwin_Gold2_System
                F = "The ADwin-System is not an ADwin-Gold II-System!"
            Case eFehlermeldung.Kein_ADwin_Pro2_System
                F = "The ADwin-System is not an ADwin-Pro II-System!"
            Case eFehlermeldung.Nicht_Initialisert_fuer_TiCo
                F = "The ADwin-System is not initialized to communicate with the TiCo!"
            Case eFehlermeldung.Datei_ist_Kein_TiCoFile
                F = "This file is not a TiCoBasic file!"
            Case eFehlermeldung.Keine_Compiler_Datei
                F = "No compiler output!"
            Case eFehlermeldung.TiCo_Fehler
                F = P1
            Case eFehlermeldung.Bootloader_NICHT_Erfolgreich_geladen
                F = "Loading the Bootloader failed!"
            Case eFehlermeldung.BinFile_NICHT_Erfolgreich_geladen
                F = "Loading binary file failed!"
            Case eFehlermeldung.Falscher_TiCoTreiber
                F = "No TiCo communication driver or an incompatible TiCo communication " & vbCr & _
                    "driver process was detected on the ADwin CPU." & vbCr & _
                    "Please press the 'I' button to initialize."
            Case eFehlermeldung.TiCo_Fehler_Wrong_Firmware
                F = "Error on load bin file into the TiCo." & vbCr & _
                    "Maybe you have a wrong firmware in your ADwin ethernet interface." & vbCr & _
                    "You need a firmware from version 1.74." & vbCr & _
                    "Use ADconfig to check your firmware version."
            Case eFehlermeldung.Datei_nicht_gefunden
                F = String.Format("File {0} not found!", P1)
            Case eFehlermeldung.Projekt_nicht_gefunden
                F = String.Format("Project {0} not found!", P1)

            Case eFehlermeldung.Fehler_beim_Schreiben_der_Lizens
                F = "Error writing license key!"
            Case eFehlermeldung.Falscher_Lizenskey
                F = "Invalid license key!"
            Case eFehlermeldung.Zahl_zwischen_1_und_200_eingeben
                F = "Please enter an integer between 1 and 200!"
            Case eFehlermeldung.Zahl_zwischen_1_und_15_eingeben
                F = "Please enter an integer between 1 and 15!"
            Case eFehlermeldung.Wert_groesser_0_eingeben
                F = "Please enter a value greater than 0!"
            Case eFehlermeldung.Integer_eingeben
                F = "Please enter an integer!"
            Case eFehlermeldung.Ungueltiger_Integerwert
                F = "Not a valid integer value"
            Case eFehlermeldung.Ungueltiger_Floatwert
                F = "Not a valid float value"
            Case eFehlermeldung.Ungueltige_Projektdatei
                F = String.Format("{0} is not a valid project file!", P1)
            Case eFehlermeldung.Compiler_nicht_gefunden
                F = "Compiler not found!" & vbCr & P1
            Case eFehlermeldung.Codesnippetsdatei_nicht_gefunden
                F = "CodeSnippets file not found!" & vbCr & P1
            Case eFehlermeldung.DeviceNoUngueltig
                F = String.Format("Device No. {0} not found!" & Chr(13) & _
                                "Please check the Device No. in ""Compiler Options"".", P1)
            Case eFehlermeldung.KeineDeviceNo
                F = "No Device No. configured!" & vbCr & _
                    "Device has been set to ""Do not access""." & vbCr & _
                    "(Hint: Create a Device No. using ADconfig.exe and then select it in ADbasic.exe in  " & _
                    "the menu ""Compiler Options"" )."

            Case eFehlermeldung.RESTRICTED_MODE
                F = "This program has no access to ADwin-systems," & vbCr & _
                    "because the ADwin RESTRICTED MODE is enabled." & vbCr & _
                    "For full access to the ADwin developer software" & vbCr & _
                    "please contact the responsible person/company for this" & vbCr & _
                    "ADwin installation or your system administrator."
            Case eFehlermeldung.Datei_ist_Schreibgeschuetzt
                F = "The File: " & P1 & vbCr & " is read only."
            Case eFehlermeldung.Beim_Laden_des_Projektes
                F = "Error loading project."
            Case eFehlermeldung.Beim_Erzeugen_der_FPAR_Toolbox1
                F = "Error on creating the FPar-Toolbox.(1)"
            Case eFehlermeldung.Beim_Erzeugen_der_FPAR_Toolbox2
                F = "Error on creating the FPar-Toolbox.(2)"
        End Select

        ' Every enum value above sets text, so only TiCo_Fehler with an empty P1, or a value
        ' outside the enum, ends here without a box.
        If F <> "" Then
            If FHauptform Is Nothing Then
                MessageBox.Show(F, Programmname, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Else
                MessageBox.Show(FHauptform.oberstes_Fenster, F, Programmname, MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If
        End If

    End Sub


    ''' <summary>
    ''' Returns the button pressed: Yes/No by default, Yes/No/Cancel for the YNC cases, and
    ''' OK/Cancel for the conversion and driver questions. Callers must compare against the
    ''' DialogResult values that match those buttons.
    ''' </summary>
    Public Function FrageDialog(ByVal Frage As eFrage, Optional ByVal P1 As String = "") As DialogResult
        Dim F As String = ""
        Dim b As MessageBoxButtons = MessageBoxButtons.YesNo
        Select Case Frage
            Case eFrage.Speichere_Aenderungen_unter_YN
                F = String.Format("Save changes to {0} ?", P1)
            Case eFrage.Speichere_Aenderungen_unter_YNC
                F = String.Format("Save changes to {0} ?", P1)
                b = MessageBoxButtons.YesNoCancel
            Case eFrage.Existierende_Datei_Ueberschreiben
                F = String.Format("File {0} already exists." & vbCr & _
                            "Do you want to replace it?", P1)
            Case eFrage.Data_Loeschen
                F = String.Format("Do you want to delete Data No.: {0} ?", P1)
            Case eFrage.Prozess_Loeschen
                F = String.Format("Do you want to delete Process No.: {0} ?", P1)
            Case eFrage.Geaendertes_Projekt_Speichern_YNC
                F = "Save changed project?"
                b = MessageBoxButtons.YesNoCancel
            Case eFrage.Ist_eventuell_Kein_ADbasic_File
                ' Only the file-name part of P1 is shown, not the full path.
                F = String.Format("The file " & vbCr & _
                    "{0}" & vbCr & "seems not to be an ADbasic file." & vbCr & _
                    "Do you want to open this file?", System.IO.Path.GetFileName(P1))
            Case eFrage.Ist_eventuell_Kein_TiCoBasic_File
                F = String.Format("The file" & vbCr & _
                    "{0}" & vbCr & "seems not to be a TiCoBasic file." & vbCr & _
                    "Do you want to open this file?", System.IO.Path.GetFileName(P1))
            Case eFrage.Alle_Bookmarks_Loeschen
                F = "Do you really want to delete all bookmarks?"
            Case eFrage.ADbasic4_als_ADbasic5_Speichern
                F = "This file was created in a previous version of ADbasic. " & _
                    "ADbasic will now convert and save the file to ADbasic 5 file format." & _
                    Chr(13) & Chr(13) & _
                    "Hint:  You can use 'save as' later on to save the file with ADbasic 4 file format again." & Chr(13) & Chr(13) & _
                    "Do you want to convert and save the file to ADbasic 5 file format?"
                b = MessageBoxButtons.OKCancel
            Case eFrage.RichtigenTrieberLaden
                F = "An incompatible TiCo communication driver process was detected on the ADwin CPU." & vbCr & _
                    "Please press 'OK' to load the current driver."
                b = MessageBoxButtons.OKCancel
        End Select
        ' An unmatched value shows an empty question with Yes/No buttons.
        Return MessageBox.Show(FHauptform.oberstes_Fenster, F, Programmname, b, MessageBoxIcon.Question)
    End Function

    Public Sub InfoDialog(ByVal Info As eInfo)
        Dim F As String = ""
        Select Case Info
            Case eInfo.Keine_Lizenz_fuer_diese_Funktion
                F = "You have no license to execute this function!" & vbCr & _
                    "Please press help button for more information."
                ' This box adds a Help button that opens FHauptform.Hilfedatei at a topic id; the
                ' Exit Sub keeps the common box at the end from appearing as well.
                MessageBox.Show(FHauptform.oberstes_Fenster, F, Programmname, MessageBoxButtons.OK, MessageBoxIcon.Information, Windows.Forms.MessageBoxDefaultButton.Button1, 0, FHauptform.Hilfedatei, HelpNavigator.TopicId, "131219")
                Exit Sub

            Case eInfo.Prozesseinstellungen_Pruefen
                F = "Please check the process options!"
            Case eInfo.Die_Datei_ist_bereits_offen
                F = "The file has already been opened!"
            Case eInfo.Make_LIB_Hinweis
                F = "This is not a library file !" & vbCr & _
                    "If you want to create a library file, then please save this file using 'Save as' , 'Lib-File'"
            Case eInfo.Keine_Dokumente_im_Projekt
                F = "No documents in the project !"
            Case eInfo.KeinProfilerFile
                F = "No Profiler file found. " & vbCr & _
                    "Please Use ""Create Profiler Info File"" !"
            Case eInfo.Bootloader_Erfolgreich_geladen
                F = "Bootloader successfully loaded!"
            Case eInfo.Bin_File_Erfolgreich_geladen
                F = "Binary file successfully loaded!"
            Case eInfo.TiCo_Im_Reset
                F = "TiCo processor is stopped." & vbCr & Chr(13) & _
                        "Please use ""Compile"" or ""Load Bin File"" Or " & vbCr & _
                        "the ""(P2_)TiCo_Start"" instruction of" & vbCr & _
                        "the ADwin CPU."

            Case eInfo.Please_Save_Project_File
                F = "Please save project!"
        End Select

        MessageBox.Show(FHauptform.oberstes_Fenster, F, Programmname, MessageBoxButtons.OK, MessageBoxIcon.Information)
    End Sub


    ''' <summary>
    ''' Shows an exception's message as an error box and skips exceptions with an empty message.
    ''' </summary>
    Public Sub Fehlermeldung(ByVal ex As Exception)
        If ex.Message <> "" Then MessageBox.Show(FHauptform.oberstes_Fenster, ex.Message, Programmname, MessageBoxButtons.OK, MessageBoxIcon.Error)
    End Sub

    ''' <summary>
    ''' Shortens a path for display to leading folders, then ...\, then the file name. Widths are
    ''' measured in pixels with TextFont on the Graphics of a 1x1 bitmap. Path is returned unchanged
    ''' if it is already narrower than Length.
    ''' </summary>
    Public Function PathShorten(ByVal Path As String, ByVal Length As Integer, ByVal TextFont As Font) As String
        Dim i As Integer, Name As String, sb As System.Text.StringBuilder
        Dim SplittedPath() As String
        Dim bmp As Bitmap
        Dim PathShort As String

        bmp = New Bitmap(1, 1)
        SplittedPath = Split(Path, "\")
        sb = New System.Text.StringBuilder(Path.Length)
        ' The last segment after the final backslash, or the whole text if it has no backslash.
        Name = SplittedPath(SplittedPath.Length - 1)
        PathShort = ""
        Using gfx = Graphics.FromImage(bmp)
            If gfx.MeasureString(Path, TextFont).Width < Length Then
                ' The bitmap is disposed by hand on each return because Using covers only gfx.
                bmp.Dispose()
                Return Path
            End If
            ' Each pass adds one leading segment and keeps the last candidate that fit; the first
            ' candidate reaching Length ends the loop with the previous one. Example: for
            ' C:\A\B\file.bas the candidates are C:\...\file.bas, then C:\A\...\file.bas, and so
            ' on. If even the first is too wide, the result is an empty string.
            For i = 0 To SplittedPath.Length - 1
                sb.Append(SplittedPath(i) + "\")
                If gfx.MeasureString(sb.ToString + "...\" + Name, TextFont).Width >= Length Then
                    bmp.Dispose()
                    Return PathShort
                End If
                PathShort = sb.ToString + "...\" + Name
            Next
            bmp.Dispose()
            Return PathShort
        End Using
    End Function


    ''' <summary>
    ''' Any exception counts as the file not existing, so callers get no exception from a check.
    ''' </summary>
    Public Function FileExists(ByVal Datei As String) As Boolean
        Try
            Return IO.File.Exists(Datei)
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Returns True and shows the RESTRICTED_MODE error when the registry value is non-empty. A
    ''' missing key or any exception counts as not restricted. Each call that returns True shows the
    ''' box again.
    ''' </summary>
    Public Function isRESTRICTED_MODE() As Boolean
        Try
            Reg.OpenForRead_LOCAL_MACHINE("SYSTEM\CurrentControlSet\Services\Felix")
            Dim ADwin_Var As String = Reg.getValue("Word", "")
            Reg.close()
            If ADwin_Var <> "" Then
                Fehlermeldung(eFehlermeldung.RESTRICTED_MODE)
                Return True
            End If
        Catch ex As Exception
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Tests whether a 20-pixel strip along the top of the form, starting 10 pixels in from its
    ''' left edge, touches the bounds of any screen; if none does, the form moves to (20, 20).
    ''' Example: a form at Left = -5000 on a single 1920x1080 screen is moved, while one with part
    ''' of its title bar visible stays.
    ''' </summary>
    Public Sub FormImSichtbarenBereich(ByVal F As Form)
        Dim Sichtbar As Boolean, TitelzeilePos As Rectangle
        Dim Screen As Windows.Forms.Screen
        Dim ScreenBounds As System.Drawing.Rectangle
        ' Sichern, ob Titelzeile im sichtbarem Bereich ist
        Sichtbar = False
        TitelzeilePos = New Rectangle(F.Left + 10, F.Top, F.Width, 20)
        For Each Screen In System.Windows.Forms.Screen.AllScreens
            ScreenBounds = Screen.Bounds
            If ScreenBounds.IntersectsWith(TitelzeilePos) Then
                Sichtbar = True
                Exit For
            End If
        Next
        If Not Sichtbar Then
            F.Location = New Point(20, 20)
        End If
    End Sub

    ''' <summary>
    ''' Reads FCompilerOptions on each call, so a changed processor setting takes effect
    ''' immediately.
    ''' </summary>
    Public Function istT12() As Boolean
        Return FCompilerOptions.intProcessor = 12          'Symbol Processor =T12
    End Function


End Module
End Namespace
