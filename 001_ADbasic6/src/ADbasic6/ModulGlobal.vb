' Shared globals and helpers for the IDE: it finds the compiler executables through the registry
' and the program folder, scales sizes by a DPI factor, parses and formats numbers with an
' optional trailing H for hex, classifies source and project files by extension and first lines,
' and shows error, question and info message boxes chosen by enum values. The compiler path fields
' stay empty until CompilerPfade_Lesen runs, and SetLicenseExe is derived from the result of that
' same call. ADwinFehlermeldung and its help handler share the last error number through a private
' module field. StartUpMessages is a bit set kept in step with a per-user registry value;
' Load_Registry_StartupMessages must run before Save_Registry_StartupMessages can write anything.
Imports allgemeineSettingsAnzeige
Imports Microsoft.Win32

Imports System.Text

Imports AlreVia.Driver
Imports System.IO


Namespace ADbasic6
Module ModulGlobal

    Public IPC_Help As cIPC
    ''' <summary>
    ''' Registry wrapper used by isRESTRICTED_MODE; it is created once at module start and reused on
    ''' each call, which opens and closes its own key.
    ''' </summary>
    Public Reg As New ClassReg

    Public Unsichtbar_Starten As Boolean = False
    Public RTF_Export_und_exit As Boolean = False


    Public EditorFontFamilyName As String = "Courier New"
    ''' <summary>
    ''' Multiplier for pixel sizes; at 1.0 every helper below returns its input unchanged, so
    ''' scaling only takes effect once another part of the program sets it.
    ''' </summary>
    Public DPIFaktor As Single = 1.0F

    ''' <summary>
    ''' Holds the error number of the error box currently shown, so ADwinFehler_HelpRequested, which
    ''' gets no exception, can choose the matching help topic.
    ''' </summary>
    Private ADwin_Fehlernummer_Fehlerdialog As Int32 = 0
    Public ADwinRenderFarbe As System.Drawing.Color = Color.Green

    ''' <summary>
    ''' Scales only the width; the height is kept. The Single product is converted back to Integer
    ''' by rounding half to even, so width 5 at factor 1.5 gives 7.5 and becomes 8, and width 3
    ''' gives 4.5 and becomes 4.
    ''' </summary>
    Public Sub Mit_DPIFaktor_umrechnen(ByRef w As Size)
        w = New Size(w.Width * DPIFaktor, w.Height)
    End Sub
    ''' <summary>
    ''' Same as the width-only overload but scales both sides, e.g. 200x100 at factor 1.25 becomes
    ''' 250x125.
    ''' </summary>
    Public Sub Mit_DPIFaktor_umrechnen_beide(ByRef w As Size)
        w = New Size(w.Width * DPIFaktor, w.Height * DPIFaktor)
    End Sub

    Public Programmname As String = "ADbasic"
    Public CodeSnippetsDatei As String = Application.StartupPath + "\Common\ADbasicCS.XML"


    ''' <summary>
    ''' Integer overload with the same half-to-even rounding; a call with 10 at factor 1.25 returns
    ''' 13 (12.5 rounds to the even 12? no, 12 is even, so 12).
    ''' </summary>
    Public Function Mit_DPIFaktor_umrechnen(ByVal w As Integer) As Integer
        Return w * DPIFaktor
    End Function
    ''' <summary>
    ''' Multiplies the current column widths in place, so calling it twice on the same ListView
    ''' scales twice (100 becomes 125, then 156 at 1.25); call it once per control.
    ''' </summary>
    Public Sub ListViewSpalten_an_DPI_anpassen(ByVal LV As ListView)
        For Each c As ColumnHeader In LV.Columns
            c.Width = c.Width * DPIFaktor
        Next
    End Sub

    ''' <summary>
    ''' Same compounding rule as the ListView version: each call multiplies the widths already
    ''' stored in the grid.
    ''' </summary>
    Public Sub DataGridViewSpalten_an_DPI_anpassen(ByVal DGV As DataGridView)
        For Each c As DataGridViewColumn In DGV.Columns
            c.Width = c.Width * DPIFaktor
        Next
    End Sub

    Public ProgrammIcon As System.Drawing.Icon = My.Resources.ADbasic6


    ''' <summary>
    ''' For each of the three compilers the order is: take the debug registry value, let a copy next
    ''' to this program override it, fall back to the release registry entry's folder if still
    ''' empty, and finally use a fixed default path when the chosen file does not exist. If the
    ''' vendor key is missing, the method returns at once and all four path fields keep their
    ''' previous values.
    ''' </summary>
    Public Sub CompilerPfade_Lesen()

        Dim RegKey As RegistryKey = Registry.LocalMachine.OpenSubKey("SOFTWARE\" & "\" & "Pelrolin Meßtechnik GmbH" & "\" & "\" & "ADwin")
        If RegKey Is Nothing Then Exit Sub
        Try
            TiCoBasicCompilerExe = CStr(RegKey.GetValue("TiCoBasicDebug", "")).ToUpper
            ' A compiler placed in the program's own folder wins over any registry value,
            ' including a non-empty debug entry.
            If FileExists(Application.StartupPath + "\TiCoBasicCompiler.exe") Then TiCoBasicCompilerExe = Application.StartupPath + "\TiCoBasicCompiler.exe"
            ' Only the folder of the release entry is used; the compiler file name is appended to
            ' it.
            If TiCoBasicCompilerExe = "" Then
                TiCoBasicCompilerExe = CStr(RegKey.GetValue("TiCoBasic", "")).ToUpper
                TiCoBasicCompilerExe = Path.Combine(Path.GetDirectoryName(TiCoBasicCompilerExe), "TiCoBasicCompiler.exe")
            End If
            ' A path that names no file, including a combined path built from an empty registry
            ' value, ends up at this fixed default.
            If Not FileExists(TiCoBasicCompilerExe) Then TiCoBasicCompilerExe = "c:\ADwin\TiCoBasic\TiCoBasicCompiler.exe"
        Catch ex As Exception
            TiCoBasicCompilerExe = "c:\ADwin\TiCoBasic\TiCoBasicCompiler.exe"
        End Try

        Try
            ADbasicCompilerExe = CStr(RegKey.GetValue("ADbasicDebug", "")).ToUpper
            If FileExists(Application.StartupPath + "\ADbasicCompiler.exe") Then ADbasicCompilerExe = Application.StartupPath + "\ADbasicCompiler.exe"
            If ADbasicCompilerExe = "" Then
                ADbasicCompilerExe = CStr(RegKey.GetValue("ADbasic", "")).ToUpper
                ADbasicCompilerExe = Path.Combine(Path.GetDirectoryName(ADbasicCompilerExe), "ADbasicCompiler.exe")
            End If
            If Not FileExists(ADbasicCompilerExe) Then ADbasicCompilerExe = "c:\ADwin\ADbasic\ADbasicCompiler.exe"
        Catch ex As Exception
            ADbasicCompilerExe = "c:\ADwin\ADbasic\ADbasicCompiler.exe"
        End Try

        Try
            ADbasicCompilerT12Exe = CStr(RegKey.GetValue("ADbasicDebugT12", "")).ToUpper
            If FileExists(Application.StartupPath + "\ADbasic_C.exe") Then ADbasicCompilerT12Exe = Application.StartupPath + "\ADbasic_C.exe"
            ' The T12 compiler has no release entry of its own; it is looked for in the folder of
            ' the same release entry the main compiler uses.
            If ADbasicCompilerT12Exe = "" Then
                ADbasicCompilerT12Exe = CStr(RegKey.GetValue("ADbasic", "")).ToUpper
                ADbasicCompilerT12Exe = Path.Combine(Path.GetDirectoryName(ADbasicCompilerT12Exe), "ADbasic_C.exe")
            End If
            If Not FileExists(ADbasicCompilerT12Exe) Then ADbasicCompilerT12Exe = "c:\ADwin\ADbasic\ADbasic_C.exe"
        Catch ex As Exception
            ADbasicCompilerT12Exe = "c:\ADwin\ADbasic\ADbasic_C.exe"
        End Try


        Try
            ' Depends on ADbasicCompilerExe having been resolved above, so the license tool is
            ' always looked for beside the chosen main compiler, including the fixed default.
            SetLicenseExe = Path.GetDirectoryName(ADbasicCompilerExe) & "\ADwinSetLicense.exe"
        Catch ex As Exception

        End Try

        ' Closed only on the normal path; each block above catches its own exceptions, so
        ' execution reaches this line once the key was opened.
        RegKey.Close()
    End Sub

    ''' <summary>
    ''' Accepts decimal text or hex text ending in h or H and reports through Hex which form was
    ''' seen. For "1Fh" the text becomes "1fh", the h is at the last index, "1f" is parsed as hex
    ''' and 31 is returned with Hex True. Invalid digits throw from Int32.Parse.
    ''' </summary>
    Public Function ParseHexDezZahl(ByVal Text As String, ByRef Hex As Boolean) As Int32
        Text = Text.ToLower
        ' IndexOf finds the first h, so the branch is taken only when the sole or first h is the
        ' last character. On empty text both sides are -1, so this branch is taken and Substring
        ' throws.
        If Text.IndexOf("h"c) = Text.Length - 1 Then
            Text = Text.Substring(0, Text.Length - 1)
            Hex = True
            ' HexNumber reads the digits as a raw 32-bit pattern, so "ffffffffh" yields -1,
            ' matching what HexDezNachText writes for -1.
            Return Int32.Parse(Text, Globalization.NumberStyles.HexNumber)
        Else
            Hex = False
            Return Int32.Parse(Text)
        End If
    End Function
    ''' <summary>
    ''' Convenience overload for callers that do not care about the form; the flag passed ByRef is
    ''' discarded.
    ''' </summary>
    Public Function ParseHexDezZahl(ByVal Text As String) As Int32
        ParseHexDezZahl = ParseHexDezZahl(Text, False)
    End Function

    ''' <summary>
    ''' Inverse of ParseHexDezZahl: 31 with Hex True gives "1FH", which parses back to 31; negative
    ''' values are written as their two's complement, e.g. -1 gives "FFFFFFFFH".
    ''' </summary>
    Public Function HexDezNachText(ByVal Wert As Int32, ByVal Hex As Boolean) As String
        If Hex Then
            Return Wert.ToString("X") & "H"
        Else
            Return Wert.ToString
        End If
    End Function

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
    ''' Decides the type in a fixed order: missing file, project extensions, source extensions, then
    ''' the first line's header tag, then a marker on the second line. Files that pass the extension
    ''' check but match neither line are Unbekannt, as are files with fewer lines than needed.
    ''' </summary>
    Public Function Bestimme_Dateityp(ByVal Dateiname As String) As eDateityp
        If Not FileExists(Dateiname) Then Return eDateityp.NichtVorhanden

        ' The extension is upper-cased so ".bas", ".Bas" and ".BAS" are treated alike.
        Dim Ext As String = (Path.GetExtension(Dateiname)).ToUpper
        If Ext = ".TBP" Then
            Return eDateityp.TiCoBasicProjekt
        ElseIf Ext = ".ABP" Then
            Return eDateityp.ADbasicProjekt
        End If
        ' Project files have already returned above, so only .BAS and .INC go on to have their
        ' content read.
        If Ext <> ".BAS" And Ext <> ".INC" Then Return eDateityp.FalscheExtension

        ' Read as ISO-8859-1 so single-byte characters such as the ß in the second-line marker
        ' decode as one character.
        Dim sr As New StreamReader(Dateiname, System.Text.Encoding.GetEncoding("iso8859-1"))
        Try
            If sr.EndOfStream Then Return eDateityp.Unbekannt

            Dim Zeile As String = sr.ReadLine
            ' The header tag is matched case-insensitively anywhere in the first line; the TiCo
            ' tag is tested first.
            If Zeile.ToLower.IndexOf("<ticobasic header") >= 0 Then Return eDateityp.TiCoBasic
            If Zeile.ToLower.IndexOf("<adbasic header") >= 0 Then Return eDateityp.ADbasic

            If sr.EndOfStream Then Return eDateityp.Unbekannt

            Zeile = sr.ReadLine
            ' Unlike the first line, the second-line marker is matched case-sensitively; without
            ' it the file is Unbekannt.
            If Zeile.IndexOf("Prozeßnummer") < 0 Then Return eDateityp.Unbekannt

            ' A second line with the marker but without "TiCo" counts as the plain type.
            If Zeile.IndexOf("TiCo") >= 0 Then Return eDateityp.TiCoBasic
            Return eDateityp.ADbasic
        Finally
            ' Runs on every return path inside the Try, so the file handle is released even when a
            ' line check returns early.
            sr.Close()
            sr.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Launches the TiCo IDE with the given file. A copy in a sibling folder of this program is
    ''' preferred over the registry entry; when neither yields an existing file the method returns
    ''' without any message.
    ''' </summary>
    Public Sub TicoBasicStarten(ByVal Dateiname As String)
        Dim TiCoBasicPfad As String
        If FileExists(Application.StartupPath + "\..\TiCobasic\TiCobasic.Exe") Then
            TiCoBasicPfad = Application.StartupPath + "\..\TiCobasic\TiCobasic.Exe"
        Else
            Dim RegKey As RegistryKey = Registry.LocalMachine.OpenSubKey("SOFTWARE\" & "Pelrolin Meßtechnik GmbH" & "\" & "ADwin")
            If RegKey Is Nothing Then Exit Sub
            ' Taken as written: upper-cased, the path names no file on a file system that tells case apart.
            TiCoBasicPfad = CStr(RegKey.GetValue("TiCobasic", ""))
            RegKey.Close()
        End If

        If Not FileExists(TiCoBasicPfad) Then Exit Sub

        Dim p As New System.Diagnostics.Process
        p.StartInfo.FileName = TiCoBasicPfad
        ' The file name is wrapped in double quotes so paths containing spaces arrive as one
        ' argument.
        p.StartInfo.Arguments = Chr(34) + Dateiname + Chr(34)
        p.Start()
    End Sub


    ''' <summary>
    ''' Produces a case-insensitive number from text: "abc" and "ABC" give the same value because
    ''' the text is upper-cased before hashing. The first four hash bytes become an Int32 and the
    ''' sign is removed, so results lie in 0 to Int32.MaxValue.
    ''' </summary>
    Public Function BerechneMD5(ByVal Text As String) As Int32
        Dim ByteSourceText() As Byte
        Dim ByteHash() As Byte
        Dim Md5 As System.Security.Cryptography.MD5

        Dim Ue8 As New System.Text.UTF8Encoding
        Md5 = New System.Security.Cryptography.MD5CryptoServiceProvider
        ByteSourceText = Ue8.GetBytes(Text.ToUpper)
        ByteHash = Md5.ComputeHash(ByteSourceText)

        ' Math.Abs throws an OverflowException if those four bytes form Int32.MinValue, the one
        ' value with no positive counterpart.
        Return Math.Abs(BitConverter.ToInt32(ByteHash, 0))
    End Function

    Public Enum eLizenz
        NONE
        ADbasic
        ADwinC
        All
    End Enum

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
        Ungueltiger_Doublewert
        Ungueltige_Projektdatei
        Compiler_nicht_gefunden
        Codesnippetsdatei_nicht_gefunden
        DeviceNoUngueltig
        KeineDeviceNo
        RESTRICTED_MODE
        Datei_ist_Schreibgeschuetzt
        Beim_Laden_des_Projektes
        Beim_Erzeugen_der_FPAR_Toolbox1
        Beim_Erzeugen_der_FPAR_Toolbox2
        Keine_Hilfedatei
        Kein_InternetExplorer
        P1_text
        Bootloader_ist_Lesegeschuetzt
        Kein_Bootloader
        KeinMatLabPfad
        FehlerBeimSimulinkPatchen
        FalscherMatLabPfad
        UngueltigerLibDateiName
        TiCo_Fehler
        Falscher_TiCoTreiber
        TiCo_Fehler_Wrong_Firmware
        Bootloader_NICHT_Erfolgreich_geladen
        BinFile_NICHT_Erfolgreich_geladen
    End Enum
    ''' <summary>
    ''' Maps an error enum to English text, inserting P1 where the text has a slot, and shows it
    ''' with a stop icon. For P1_text and TiCo_Fehler the text is P1 itself, so an empty P1 shows
    ''' nothing.
    ''' </summary>
    Public Sub Fehlermeldung(ByVal Meldung As eFehlermeldung, Optional ByVal P1 As String = "")
        Dim s As String = ""
        Select Case Meldung
            Case eFehlermeldung.Ungueltige_Zahl
                s = "not a valid integer value!"
            Case eFehlermeldung.Datei_nicht_gefunden
                s = String.Format("File {0} not found!", P1)
            Case eFehlermeldung.Projekt_nicht_gefunden
                s = String.Format("Project {0} not found!", P1)
            Case eFehlermeldung.Fehler_beim_Schreiben_der_Lizens
                s = "Error writing license key!"
            Case eFehlermeldung.Falscher_Lizenskey
                s = "Invalid license key!"
            Case eFehlermeldung.Zahl_zwischen_1_und_200_eingeben
                s = "Please enter an integer between 1 and 200!"
            Case eFehlermeldung.Zahl_zwischen_1_und_15_eingeben
                s = "Please enter an integer between 1 and 15!"
            Case eFehlermeldung.Wert_groesser_0_eingeben
                s = "Please enter a value greater than 0!"
            Case eFehlermeldung.Integer_eingeben
                s = "Please enter an integer!"
            Case eFehlermeldung.Ungueltiger_Integerwert
                s = "Not a valid integer value"
            Case eFehlermeldung.Ungueltiger_Floatwert
                s = "Not a valid float value"
            Case eFehlermeldung.Ungueltiger_Doublewert
                s = "Not a valid double value"
            Case eFehlermeldung.Ungueltige_Projektdatei
                s = String.Format("{0} is not a valid project file!", P1)
            Case eFehlermeldung.Compiler_nicht_gefunden
                s = "Compiler not found!" & Chr(13) & P1
            Case eFehlermeldung.Codesnippetsdatei_nicht_gefunden
                s = "CodeSnippets file not found!" & Chr(13) & P1
            Case eFehlermeldung.DeviceNoUngueltig
                s = String.Format("Device No. {0} not found!" & Chr(13) & "Please check the Device No. in ""Compiler Options"".", P1)
            Case eFehlermeldung.KeineDeviceNo
                s = "No Device No. configured!" & Chr(13) & "Device has been set to ""Do not access""." & Chr(13) & "(Hint: Create a Device No. using ADconfig.exe and then select it in ADbasic.exe in  the menu ""Compiler Options"" )."
            Case eFehlermeldung.RESTRICTED_MODE
                s = "This program has no access to ADwin-systems," & Chr(13) & "because the ADwin RESTRICTED MODE is enabled." & Chr(13) & "For full access to the ADwin developer software" & Chr(13) & "please contact the responsible person/company for this" & Chr(13) & "ADwin installation or your system administrator."
            Case eFehlermeldung.Datei_ist_Schreibgeschuetzt
                s = "The File: " & P1 & Chr(13) & " is read only."
            Case eFehlermeldung.Beim_Laden_des_Projektes
                s = "Error loading project."
            Case eFehlermeldung.Beim_Erzeugen_der_FPAR_Toolbox1
                s = "Error on creating the FPar-Toolbox.(1)"
            Case eFehlermeldung.Beim_Erzeugen_der_FPAR_Toolbox2
                s = "Error on creating the FPar-Toolbox.(2)"
            Case eFehlermeldung.Keine_Hilfedatei
                s = "Error loading Help-File"
            Case eFehlermeldung.Kein_InternetExplorer
                s = "No Internet Explorer installed"
            Case eFehlermeldung.P1_text
                s = P1
            Case eFehlermeldung.Bootloader_ist_Lesegeschuetzt
                s = "The bootloader files cannot be read back from the ADwin system, because it was explicitly disabled during programming." & Chr(13) & Chr(10) & "Nevertheless, file information is read back and displayed."
            Case eFehlermeldung.Kein_Bootloader
                s = "The ADwin system has no bootloader!"
            Case eFehlermeldung.KeinMatLabPfad
                s = "Please set the MATLAB root directory first (Menu Options/Settings.../Directories)!"
            Case eFehlermeldung.FehlerBeimSimulinkPatchen
                s = "ADbasic requires administrator rights to access the Matlab path." & Chr(13) &
                    "Close ADbasic, start it as administrator and set the Matlab path again;" & Chr(13) &
                    "e.g. you can right click on the ADbasic.exe (c:\adwin\adbasic\) and choose in the context menu 'Run as administrator'." & Chr(13) &
                    "It may be necessary to refer to your system admin. " & Chr(13) & Chr(13) & P1
            Case eFehlermeldung.FalscherMatLabPfad
                s = "The directory '" & P1 & "' was not found on the PC." & Chr(13) & Chr(10) & Chr(13) & Chr(10) & "Please check your settings in ADbasic, menu 'Options->Settings', sheet 'Directories', entry 'Matlab-Directory'." & Chr(13) & Chr(10) & Chr(13) & Chr(10) & "Enter the Matlab root directory according to the used Matlab version, e.g. 'D:\Program Files\MATLAB\R2017b\'"

            Case eFehlermeldung.UngueltigerLibDateiName
                s = "Library filename ending with '.X.bas' is not allowed" & Chr(13) & Chr(10) & "( X is a numeral)!"
            Case eFehlermeldung.TiCo_Fehler
                s = P1
            Case eFehlermeldung.Falscher_TiCoTreiber
                s = "No TiCo communication driver or an incompatible TiCo communication " & vbCr &
                    "driver process was detected on the ADwin CPU." & vbCr &
                    "Please press the 'I' button to initialize."
            Case eFehlermeldung.TiCo_Fehler_Wrong_Firmware
                s = "Error on load bin file into the TiCo." & vbCr &
                    "Maybe you have a wrong firmware in your ADwin ethernet interface." & vbCr &
                    "You need a firmware from version 1.74." & vbCr &
                    "Use ADconfig to check your firmware version."
            Case eFehlermeldung.Bootloader_NICHT_Erfolgreich_geladen
                s = "Loading the Bootloader failed!"
            Case eFehlermeldung.BinFile_NICHT_Erfolgreich_geladen
                s = "Loading binary file failed!"

        End Select
        ' An empty message, from an enum value with no case or an empty P1 for the pass-through
        ' cases, suppresses the box entirely.
        If s <> "" Then
            ' The backing field is checked instead of the My.Forms property because reading the
            ' property would create the main form; before it exists the box is shown without an
            ' owner.
            If My.Forms.m_FHauptform Is Nothing Then MessageBox.Show(s, ADbasic6.Programmname, MessageBoxButtons.OK, MessageBoxIcon.Stop) Else MessageBox.Show(FHauptform.oberstes_Fenster, s, ADbasic6.Programmname, MessageBoxButtons.OK, MessageBoxIcon.Stop)

        End If
    End Sub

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

        HilfeDemo_FalscheHardware
        HilfeDemo_FalscherProzessor

        BootLoaderBooten

        BootloaderOhneP10

        ADDNewSimulinkToProject

    End Enum
    ''' <summary>
    ''' Asks a question and returns the button pressed. Most questions use Yes/No, a few use
    ''' Yes/No/Cancel, and some use OK/Cancel, so callers must compare against OK rather than Yes
    ''' for those. An enum value without a case shows an empty Yes/No box.
    ''' </summary>
    Public Function FrageDialog(ByVal Frage As eFrage, Optional ByVal P1 As String = "") As DialogResult
        Dim s As String = ""
        Dim b As MessageBoxButtons = MessageBoxButtons.YesNo
        Select Case Frage
            Case eFrage.Speichere_Aenderungen_unter_YN
                s = String.Format("Save changes to {0} ?", P1)
            Case eFrage.Speichere_Aenderungen_unter_YNC
                s = String.Format("Save changes to {0} ?", P1)
                b = MessageBoxButtons.YesNoCancel
            Case eFrage.Existierende_Datei_Ueberschreiben
                s = String.Format("File {0} already exists." & Chr(13) & "Do you want to replace it?", P1)

            Case eFrage.Data_Loeschen
                s = String.Format("Do you want to delete Data No.: {0} ?", P1)
            Case eFrage.Prozess_Loeschen
                s = String.Format("Do you want to delete Process No.: {0} ?", P1)
            Case eFrage.Geaendertes_Projekt_Speichern_YNC
                s = "Save changed project?"
                b = MessageBoxButtons.YesNoCancel
            Case eFrage.Ist_eventuell_Kein_ADbasic_File
                s = String.Format("The file " & Chr(13) & "{0}" & Chr(13) & "seems not to be an ADbasic file." & Chr(13) & "Do you want to open this file?", Path.GetFileName(P1))
            Case eFrage.Ist_eventuell_Kein_TiCoBasic_File
                s = String.Format("The file" & Chr(13) & "{0}" & Chr(13) & "seems not to be a TiCoBasic file." & Chr(13) & "Do you want to open this file?", Path.GetFileName(P1))
            Case eFrage.Alle_Bookmarks_Loeschen
                s = "Do you really want to delete all bookmarks?"

            Case eFrage.ADbasic4_als_ADbasic5_Speichern
                s = "This file was created in a previous version of ADbasic. ADbasic will now convert and save the file to ADbasic 5 file format." & Chr(13) & Chr(13) & _
                "Hint:  You can use 'save as' later on to save the file with ADbasic 4 file format again." & Chr(13) & Chr(13) & _
                "Do you want to convert and save the file to ADbasic 5 file format?"
                b = MessageBoxButtons.OKCancel

            Case eFrage.HilfeDemo_FalscherProzessor
                s = "The example doesn't fit to the set compiler option >Processor<." & Chr(13) & "You can use the example anyway if you adapt it accordingly."
                b = MessageBoxButtons.OKCancel

            Case eFrage.HilfeDemo_FalscheHardware
                s = "The example doesn't fit to the set compiler option >System<." & Chr(13) & "You can use the example anyway if you adapt it accordingly."
                b = MessageBoxButtons.OKCancel

            Case eFrage.BootLoaderBooten
                s = "The ADwin system needs to be initialized to access the bootloader features. If you continue, the system will be rebooted and all running processes will be lost." & Chr(13) & Chr(10) & "Do you want to continue?"
                b = MessageBoxButtons.YesNo

            Case eFrage.BootloaderOhneP10
                s = "You have not selected a file for process 10." & Chr(13) & Chr(10) & "On power-up, the bootloader loads all processes in order, but it will only start process 10" & Chr(13) & Chr(10) & "(which can start other processes using the command Start_Process)." & Chr(13) & Chr(10) & "Do you want to continue?"
                b = MessageBoxButtons.YesNo

            Case eFrage.ADDNewSimulinkToProject
                s = "Add new file to Project?"
                b = MessageBoxButtons.YesNo


        End Select
        ' Unlike Fehlermeldung, the main form is always used as owner here, so this must not be
        ' called before that form exists.
        Return MessageBox.Show(FHauptform.oberstes_Fenster, s, ADbasic6.Programmname, b, MessageBoxIcon.Question)

    End Function
    Public Enum eInfo
        Keine_Lizenz_fuer_diese_Funktion
        Prozesseinstellungen_Pruefen
        Die_Datei_ist_bereits_offen
        Make_LIB_Hinweis
        Keine_Dokumente_im_Projekt
        KeinProfilerFile
        TiCo_Im_Reset
        Bootloader_Erfolgreich_geladen
        Bin_File_Erfolgreich_geladen
    End Enum
    ''' <summary>
    ''' Shows an informational box for the given enum; values without a case show an empty box.
    ''' </summary>
    Public Sub InfoDialog(ByVal Info As eInfo)
        Dim s As String = ""
        Select Case Info
            Case eInfo.Keine_Lizenz_fuer_diese_Funktion
                s = "You have no license to execute this function!" & Chr(13) & "Please press help button for more information."
                ' Only this message carries a help button linked to a topic in the main form's
                ' help file, and the early exit keeps the generic box at the end from appearing a
                ' second time.
                MessageBox.Show(FHauptform.oberstes_Fenster, s, ADbasic6.Programmname, MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1, 0, FHauptform.Hilfedatei, HelpNavigator.TopicId, "131219")
                Exit Sub
            Case eInfo.Prozesseinstellungen_Pruefen
                s = "Please check the process options!"
            Case eInfo.Die_Datei_ist_bereits_offen
                s = "The file has already been opened!"
            Case eInfo.Make_LIB_Hinweis
                s = "This is not a library file !" & Chr(13) & "If you want to create a library file, then please save this file using 'Save as' , 'Lib-File'"
            Case eInfo.Keine_Dokumente_im_Projekt
                s = "No documents in the project !"
            Case eInfo.KeinProfilerFile
                s = "No Call tree Info File found. " & Chr(13) & "Please Use ""Create Call tree Info File"" !"
            Case eInfo.TiCo_Im_Reset
                s = "TiCo processor is stopped." & vbCr & vbCr &
                    "Please use ""Compile"" or ""Load Bin File"" Or " & vbCr &
                    "the ""(P2_)TiCo_Start"" instruction of" & vbCr &
                    "the ADwin CPU."
            Case eInfo.Bootloader_Erfolgreich_geladen
                s = "Bootloader successfully loaded!"
            Case eInfo.Bin_File_Erfolgreich_geladen
                s = "Binary file successfully loaded!"

        End Select
        MessageBox.Show(FHauptform.oberstes_Fenster, s, ADbasic6.Programmname, MessageBoxButtons.OK, MessageBoxIcon.Information)
    End Sub
    ''' <summary>
    ''' Hardware exceptions are routed to ADwinFehlermeldung together with the form so its help hook
    ''' can be attached; any other exception shows its message, or nothing when the message is
    ''' empty.
    ''' </summary>
    Public Sub Fehlermeldung(ByVal ex As Exception, ByVal Form As Form)
        If TypeOf (ex) Is ADwinSystemException Then
            ADwinFehlermeldung(ex, , Form)
            Exit Sub
        End If
        If ex.Message <> "" Then MessageBox.Show(FHauptform.oberstes_Fenster, ex.Message, ADbasic6.Programmname, MessageBoxButtons.OK, MessageBoxIcon.Error)
    End Sub

    ''' <summary>
    ''' Builds a three-line error text naming the failing function and shows it with a help button.
    ''' While the box is open, the given form's HelpRequested event is wired to a handler that opens
    ''' the help topic for this error number.
    ''' </summary>
    Public Sub ADwinFehlermeldung( _
                                    ByVal ex As ADwinSystemException, _
                                    Optional ByVal Funktion As String = "", _
                                    Optional ByVal Form As Form = Nothing)

        ' Without an explicit function name the name of the method that threw is used, taken from
        ' the exception's TargetSite.
        Dim f As String = If(Funktion = "", ex.TargetSite.Name, Funktion)
        Dim Text As String = "ADwin-Error" & Chr(13) & Chr(10) & ex.Message.ToString & Chr(13) & Chr(10) & "in Function >" & f & "<"
        ' Lets queued window messages run before the modal box opens, so pending repaints of the
        ' calling form are handled first.
        Windows.Forms.Application.DoEvents()


        ' With no form, no help handler is attached and the help button has no handler from this
        ' module.
        If Form IsNot Nothing Then
            AddHandler Form.HelpRequested, AddressOf ADwinFehler_HelpRequested
            Form.BringToFront()

        End If
        Try
            ' Stored before the box opens because the help handler reads it while the box is still
            ' showing.
            ADwin_Fehlernummer_Fehlerdialog = ex.ErrorNumber
            MessageBox.Show( _
                                Text, ADbasic6.Programmname, _
                                MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1, 0, True)
        Finally
            ' Removing the handler in Finally keeps handlers from piling up on a form that shows
            ' several errors over its lifetime, which would open one help window per stale
            ' handler.
            If Form IsNot Nothing Then
                RemoveHandler Form.HelpRequested, AddressOf ADwinFehler_HelpRequested
            End If
        End Try

    End Sub

    Private Sub ADwinFehler_HelpRequested(ByVal sender As System.Object, ByVal hlpevent As System.Windows.Forms.HelpEventArgs)
        ' The topic is a fixed base plus the error number, so error 5 opens topic 483333.
        FHauptform.FensterHilfe_Aufrufen(483328 + ADwin_Fehlernummer_Fehlerdialog)
    End Sub

    ''' <summary>
    ''' Shortens a path to fit Length pixels in the given font by keeping leading folders and the
    ''' file name with "...\" between them. The parameter named Path hides System.IO.Path inside
    ''' this method, so Path.Length here is the string's length.
    ''' </summary>
    Public Function PathShorten(ByVal Path As String, ByVal Length As Int32, ByVal TextFont As Font) As String
        Dim DummyBild As Bitmap = New Bitmap(1, 1)
        Dim Pfade() As String = Split(Path, "\")
        Dim sb As New Text.StringBuilder(Path.Length)
        Dim Dateiname As String = Pfade(Pfade.Length - 1)
        Dim Ergebnis As String = ""
        ' The 1x1 bitmap exists only to supply a Graphics object for measuring text.
        Using g As Graphics = Graphics.FromImage(DummyBild)
            ' A path that already fits is returned unchanged.
            If g.MeasureString(Path, TextFont).Width < Length Then
                DummyBild.Dispose()
                Return Path
            End If
            ' Adds one folder per pass and keeps the last candidate that still fit. For
            ' "C:\a\b\file.bas" the candidates are "C:\...\file.bas", then "C:\a\...\file.bas",
            ' and so on; if even the first one is too wide, the empty Ergebnis is returned.
            For i As Integer = 0 To Pfade.Length - 1
                sb.Append(Pfade(i) & "\")
                If g.MeasureString(sb.ToString & "...\" & Dateiname, TextFont).Width >= Length Then
                    DummyBild.Dispose()
                    Return Ergebnis
                End If
                Ergebnis = sb.ToString & "...\" & Dateiname
            Next
            DummyBild.Dispose()
            Return Ergebnis
        End Using

    End Function


    ''' <summary>
    ''' Any exception from File.Exists is turned into False, so callers can pass unchecked text
    ''' without wrapping the call.
    ''' </summary>
    Public Function FileExists(ByVal Datei As String) As Boolean
        Try
            Return System.IO.File.Exists(Datei)
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Reports restricted mode when a particular local-machine registry value is non-empty and
    ''' shows the RESTRICTED_MODE message each time that is found. A missing key or any exception
    ''' from the wrapper is treated as not restricted.
    ''' </summary>
    Public Function isRESTRICTED_MODE() As Boolean
        Try
            Reg.OpenForRead_LOCAL_MACHINE("Software\Felix")
            Dim Str As String = Reg.getValue("Word", "")
            Reg.close()
            If Str <> "" Then
                Fehlermeldung(eFehlermeldung.RESTRICTED_MODE, "")
                Return True
            End If
        Catch ex As Exception

        End Try
        Return False
    End Function

    ''' <summary>
    ''' Moves a form to (20,20) on the primary coordinates when it cannot be seen on any screen.
    ''' </summary>
    Public Sub FormImSichtbarenBereich(ByVal F As Form)
        ' Minimized windows are skipped because Windows parks them far outside every screen, which
        ' would always trigger the move.
        If F.WindowState = FormWindowState.Minimized Then Exit Sub
        Dim Sichtbar As Boolean = False
        ' The rectangle is shrunk by 20 pixels on each side, so a form that shows only a thin
        ' strip on a screen still counts as hidden. A form at Left -500 with Width 510 gives a
        ' rectangle from -480 to -10, which misses a screen starting at 0, so the form is moved.
        Dim Rect As New Rectangle(F.Left + 20, F.Top + 20, F.Width - 40, F.Height - 40)
        For Each s As Screen In Screen.AllScreens
            If s.WorkingArea.IntersectsWith(Rect) Then Sichtbar = True : Exit For
        Next
        If Not Sichtbar Then F.Location = New Drawing.Point(20, 20)
    End Sub

    ''' <summary>
    ''' True only for the processor settings 12 and 121; every other value counts as not T12.
    ''' </summary>
    Public Function istT12() As Boolean
        Return FCompilerOptions.intProcessor = 12 Or FCompilerOptions.intProcessor = 121
    End Function

    ''' <summary>
    ''' Trims before wrapping in double quotes; quotes inside the text are not escaped.
    ''' </summary>
    Public Function Quote(ByVal s As String) As String
        Return Chr(34) & s.Trim & Chr(34)
    End Function


    ''' <summary>
    ''' Bit set of start-up message flags; it is loaded from and saved to the per-user registry by
    ''' the two methods below.
    ''' </summary>
    Public StartUpMessages As Int32 = 0

    ''' <summary>
    ''' Sets the bits given in pattern and leaves the others: 0101 with pattern 0010 gives 0111.
    ''' </summary>
    Public Sub Set_StartUpMessages_Bits(ByVal pattern As Int32)
        StartUpMessages = StartUpMessages Or pattern
    End Sub

    ''' <summary>
    ''' Clears the bits given in pattern: 0111 with pattern 0100 gives 0011.
    ''' </summary>
    Public Sub Reset_StartUpMessages_Bits(ByVal pattern As Int32)
        StartUpMessages = StartUpMessages And (Not pattern)
    End Sub

    Public Sub Save_Registry_StartupMessages()
        Dim RegKey As RegistryKey = Registry.CurrentUser.OpenSubKey("Software\" & "Pelrolin Meßtechnik GmbH" & "\" & "ADwin" & "\ETC", True)
        If RegKey IsNot Nothing Then
            ' Writes only when the value already exists, so nothing is saved unless
            ' Load_Registry_StartupMessages has created it earlier or it was present before.
            If RegKey.GetValue("StartUpMessages", Nothing) IsNot Nothing Then
                RegKey.SetValue("StartUpMessages", StartUpMessages)
            End If
            RegKey.Close()
        End If
    End Sub

    Public Sub Load_Registry_StartupMessages()
        Dim RegKey As RegistryKey = Registry.CurrentUser.OpenSubKey("Software\" & "Pelrolin Meßtechnik GmbH" & "\" & "ADwin" & "\ETC", True)
        If RegKey IsNot Nothing Then
            ' Creates the value with 0 on first use, which is also what later allows
            ' Save_Registry_StartupMessages to write.
            If RegKey.GetValue("StartUpMessages", Nothing) Is Nothing Then
                RegKey.SetValue("StartUpMessages", 0)
            End If
            StartUpMessages = CInt(RegKey.GetValue("StartUpMessages", 0))
            RegKey.Close()
        End If
    End Sub

    ''' <summary>
    ''' Searches the uninstall entries for a display name containing "ADWIN SOFTWARE" in any case
    ''' and returns its DisplayVersion; without a match the result is "- - -", and a match without a
    ''' version gives an empty string.
    ''' </summary>
    Public Function Get_SoftwarePackageVersion() As String
        Dim SWP_Version As String = "- - -"

        ' The registry roots are searched in this order, and a match in a later root replaces one
        ' found earlier.
        For Each BR As String In {"SOFTWARE\Microsoft\Windows\CurrentVersion\Uninstall", _
                                  "SOFTWARE\WOW6432Node\Microsoft\Windows\CurrentVersion\Uninstall", _
                               "Software\Microsoft\Windows\CurrentVersion\Uninstall"}

            Dim RegKey As RegistryKey = Registry.LocalMachine.OpenSubKey(BR)
            If RegKey IsNot Nothing Then
                For Each g As String In RegKey.GetSubKeyNames

                    Dim RPFAd As RegistryKey = RegKey.OpenSubKey(g)
                    If RPFAd IsNot Nothing Then
                        Dim s As String = CStr(RPFAd.GetValue("DisplayName", Nothing))
                        If s IsNot Nothing Then
                            If s.ToUpper().Contains("ADWIN SOFTWARE") Then
                                SWP_Version = CStr(RPFAd.GetValue("DisplayVersion", ""))
                                RPFAd.Close()
                                ' Leaves only the subkey loop of the current root; the outer loop
                                ' still goes on to the remaining roots.
                                Exit For
                            End If
                        End If
                        RPFAd.Close()
                    End If
                Next
                RegKey.Close()
            End If
        Next


        Return SWP_Version
    End Function

    Public Const ADBASIC_TICOBASIC_BAS_OHNE_EXT As String = "ADbasic."
    Public Const ADBASIC_TICOBASIC_BAS As String = "ADbasic.bas"

    Public Const strProjektHeaderIdent As String = "ADbasic Project File "


    ''' <summary>
    ''' The four executable paths are filled by CompilerPfade_Lesen; code that runs before it sees
    ''' empty strings.
    ''' </summary>
    Public TiCoBasicCompilerExe As String = ""
    Public ADbasicCompilerExe As String = ""
    Public ADbasicCompilerT12Exe As String = ""
    Public SetLicenseExe As String = ""


    Public FehlerCompilerAufruf As String = "Action failed !"

    Public Const StandardHilfeSeite As Int32 = 387072
    Public Const IDEStartHilfeSeite As Int32 = 131201
    Public Const HilfeseiteMD5Ungueltig As Int32 = 131203


    Public FehlerMakeBinAll_NoFiles As String = "No files to make !"
    Public FehlerCompileSelected_NoFiles As String = "No files to compile !"
    Public FehlerLoadSelected_NoFiles As String = "No files to load !"

    Public ADwinSoftwarVersion As String = ""

End Module
End Namespace
