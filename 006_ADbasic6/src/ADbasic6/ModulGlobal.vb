Imports AlreVia.Driver
Imports System.Security.Cryptography
Imports System.Text
Imports System.Xml
Imports System.Globalization
Imports Microsoft.Win32
Imports System.IO


Namespace ADbasic6
''' <summary>
''' Module-wide state and helpers that the editor's forms share: compiler executable paths read from
''' the registry, DPI scaling of sizes and grid columns, hex or decimal number text, file-type
''' detection, and the message, question and info boxes keyed by the enums below. Because it is a
''' Module, every member is shared, so a value set by one form, such as DPIFaktor or the compiler
''' paths, is seen by all the others.
''' </summary>
Module ModulGlobal
    'Globale Variablen
    Public Reg As New ClassReg

    Public Unsichtbar_Starten As Boolean = False

    Public RTF_Export_und_exit As Boolean = False

    Public Kommunikation_Starten As Boolean = False

    ''' <summary>
    ''' Alpha 255 makes the color fully opaque. Red 220, green 220 and blue 0 give a yellow tone.
    ''' </summary>
    Public ADwinRenderFarbe As Color = Color.FromArgb(255, 220, 220, 0)

    ''' <summary>
    ''' Used as the caption of every message box shown by Fehlermeldung, FrageDialog, InfoDialog and
    ''' ADwinFehlermeldung.
    ''' </summary>
    Public Programmname As String = "TiCoBasic"

    ''' <summary>
    ''' Built once, when the module is first used, from the directory of the running executable, so
    ''' it does not depend on the current working directory.
    ''' </summary>
    Public CodeSnippetsDatei As String = Application.StartupPath & "\Common\TiCoBasicCS.XML"

    Public ProgrammIcon As Icon = My.Resources.TiCo_16_32_48_256_Farben

    '----------------Fehler--------------------------------
    Public TiCoBasicCompilerExe As String = ""
    ''' <summary>
    ''' These paths stay empty until CompilerPfade_Lesen runs, and they stay empty if the registry
    ''' key it reads is missing.
    ''' </summary>
    Public ADbasicCompilerExe As String = ""
    Public ADbasicCompilerT12Exe As String = ""
    ''' <summary>
    ''' Derived from the folder of TiCoBasicCompilerExe, so it is only filled after that path has
    ''' been resolved.
    ''' </summary>
    Public SetLicenseExe As String = ""

    Public FehlerCompilerAufruf As String = "Action failed !"

    Public FehlerMakeBinAll_NoFiles As String = "No files to make !"
    Public FehlerCompileSelected_NoFiles As String = "No files to compile !"
    Public FehlerLoadSelected_NoFiles As String = "No files to load !"

    '20.05.2019 #54 - HTML-Hilfe liefert jetzt die Zoomfaktoren im Hilfefenster nur für diesen einen Anzeigevorgang. 
    ' Dann Rückstellung. Nennbreite Courier New = 6.6
    '29.11.2019 #88  Standardschriftart jetzt Courier New
    Public EditorFontFamilyName As String = "Courier New"    '17.12.2014 Editor Standardfont

    '29.11.2019 #89  Palette, Projektliste, Hilfeleiste
    Public DPIFaktor As Single = 1.0F
    ''' <summary>
    ''' Scales a pixel size by DPIFaktor and rounds with CInt, which rounds halves to even. For
    ''' example, 150 at factor 1.25 gives 187.5, which becomes 188. At the default factor 1.0 the
    ''' value is unchanged.
    ''' </summary>
    Public Function Mit_DPIFaktor_umrechnen(w As Integer) As Integer
        Mit_DPIFaktor_umrechnen = CInt(w * DPIFaktor)
    End Function
    ''' <summary>
    ''' Only the width is scaled. The height is left as it was. ByRef is needed because Size is a
    ''' value type, so without it the change would be lost on return.
    ''' </summary>
    Public Sub Mit_DPIFaktor_umrechnen(ByRef w As Size)
        w.Width = CInt(w.Width * DPIFaktor)
    End Sub
    ''' <summary>
    ''' Scales both dimensions of the caller's Size in place. With factor 1.5, a size of 200x100
    ''' becomes 300x150.
    ''' </summary>
    Public Sub Mit_DPIFaktor_umrechnen_beide(ByRef w As Size)
        w.Width = CInt(w.Width * DPIFaktor)
        w.Height = CInt(w.Height * DPIFaktor)
    End Sub
    ''' <summary>
    ''' Each call multiplies the current widths again, so calling it twice compounds the scaling. At
    ''' factor 1.25 a column of 100 becomes 125 after one call and 156 after two. Call it once per
    ''' list.
    ''' </summary>
    Public Sub ListViewSpalten_an_DPI_anpassen(LV As ListView)
        'Achtung! Bei dieser Routine muss durch Codierung im jeweiligen Aufruf abgesichert sein, dass die Hauptspalte kein AutosizeStyle hat.
        For Each I As ColumnHeader In LV.Columns
            I.Width = CInt(I.Width * DPIFaktor)
        Next I
    End Sub

    '04.09-2013-01
    Public Sub DataGridViewSpalten_an_DPI_anpassen(DGV As DataGridView)
        ' Same one-time scaling as the ListView version, applied to every grid column. A column of
        ' 80 at factor 1.5 becomes 120.
        For Each I As DataGridViewColumn In DGV.Columns
            I.Width = CInt(I.Width * DPIFaktor)
        Next I
    End Sub

    '07.12.2011
    'Compiler Pfade aus der Registry lesen
    Public Sub CompilerPfade_Lesen()
        ' The same key also supplies the install folders used to build the three compiler paths
        ' below.
        Dim RegKey As Microsoft.Win32.RegistryKey
        Dim Wert As Object


        '+ADwin, ADwin 12 -> 12.2015
        'Key geändert: LocalMachine ist für 32 bit und 64 bit zugleich zuständig.

        'Compiler Pfade aus der Registry lesen
        RegKey = Registry.LocalMachine.OpenSubKey("SOFTWARE\\Jäger Meßtechnik GmbH\\ADwin")
        ' If the key is missing, nothing is assigned. The paths keep their previous values, which
        ' are empty on first use, and the hardcoded fallbacks are not applied.
        If (Not RegKey Is Nothing) Then
            Try
                ' Resolution order for each compiler: a debug path from the registry; then a
                ' compiler file beside the running executable, which overrides it; then, if still
                ' empty, the folder of the installed program from the registry; finally a fixed
                ' path if the result does not exist.
                Wert = RegKey.GetValue("TiCoBasicDebug", "")
                ' A missing value returns the default "", which CStr keeps as "". The upper-casing
                ' only changes letters, and Windows paths ignore case.
                TiCoBasicCompilerExe = CStr(Wert).ToUpper
                ' A local copy beside the executable wins even over a registry debug value.
                If FileExists(Application.StartupPath & "\TiCoBasicCompiler.exe") Then TiCoBasicCompilerExe = Application.StartupPath & "\TiCoBasicCompiler.exe"
                If (TiCoBasicCompilerExe = "") Then
                    Wert = RegKey.GetValue("TiCoBasic", "")
                    TiCoBasicCompilerExe = CStr(Wert).ToUpper
                    ' Keeps only the folder of the registered program and attaches the compiler's
                    ' file name. For example, "C:\X\TICOBASIC.EXE" becomes
                    ' "C:\X\TiCoBasicCompiler.exe". If the registry value is empty, the path call
                    ' throws and the Catch sets the fixed fallback.
                    TiCoBasicCompilerExe = Path.Combine(Path.GetDirectoryName(TiCoBasicCompilerExe), "TiCoBasicCompiler.exe")
                End If
                ' Whatever path was chosen, it is tested for existence here. The fixed fallback
                ' itself is never checked.
                If (Not FileExists(TiCoBasicCompilerExe)) Then
                    TiCoBasicCompilerExe = "c:\ADwin\TiCoBasic\TiCoBasicCompiler.exe"
                End If
            Catch ex As Exception
                ' Any failure while reading or combining the path ends in the same fixed fallback
                ' as a missing file.
                TiCoBasicCompilerExe = "c:\ADwin\TiCoBasic\TiCoBasicCompiler.exe"
            End Try

            Try
                ' Same resolution order as the block above, for ADbasicCompilerExe, with its own
                ' debug value name and file name.
                Wert = RegKey.GetValue("ADbasicDebug", "")
                ADbasicCompilerExe = CStr(Wert).ToUpper
                If FileExists(Application.StartupPath & "\ADbasicCompiler.exe") Then ADbasicCompilerExe = Application.StartupPath & "\ADbasicCompiler.exe"
                If (ADbasicCompilerExe = "") Then
                    Wert = RegKey.GetValue("ADbasic", "")
                    ADbasicCompilerExe = CStr(Wert).ToUpper
                    ' An empty "ADbasic" value makes the path call throw, so the Catch below
                    ' applies the fixed path.
                    ADbasicCompilerExe = Path.Combine(Path.GetDirectoryName(ADbasicCompilerExe), "ADbasicCompiler.exe")
                End If
                If (Not FileExists(ADbasicCompilerExe)) Then
                    ADbasicCompilerExe = "c:\ADwin\ADbasic\ADbasicCompiler.exe"
                End If
            Catch ex As Exception
                ADbasicCompilerExe = "c:\ADwin\ADbasic\ADbasicCompiler.exe"
            End Try

            '+ADwin, ADwin 12 -> 12.2015
            Try
                ' Third compiler, resolved with the same order of steps as the two above.
                Wert = RegKey.GetValue("ADbasicDebugT12", "")
                ADbasicCompilerT12Exe = CStr(Wert).ToUpper
                If FileExists(Application.StartupPath & "\ADbasic_C.exe") Then ADbasicCompilerT12Exe = Application.StartupPath & "\ADbasic_C.exe"
                If (ADbasicCompilerT12Exe = "") Then
                    ' Reads the same "ADbasic" value as the previous block, so this compiler is
                    ' looked for in the same install folder as ADbasicCompilerExe.
                    Wert = RegKey.GetValue("ADbasic", "")
                    ADbasicCompilerT12Exe = CStr(Wert).ToUpper
                    ADbasicCompilerT12Exe = Path.Combine(Path.GetDirectoryName(ADbasicCompilerT12Exe), "ADbasic_C.exe")
                End If
                If (Not FileExists(ADbasicCompilerT12Exe)) Then
                    ADbasicCompilerT12Exe = "c:\ADwin\ADbasic\ADbasic_C.exe"
                End If
            Catch ex As Exception
                ADbasicCompilerT12Exe = "c:\ADwin\ADbasic\ADbasic_C.exe"
            End Try

            '03.2011
            Try
                ' Must run after the TiCoBasic block, since it takes the folder of the path chosen
                ' there. A failure leaves SetLicenseExe unchanged.
                SetLicenseExe = Path.GetDirectoryName(TiCoBasicCompilerExe) & "\ADwinSetLicense.exe"
            Catch ex As Exception
            End Try

            ' Closed only inside the If, because OpenSubKey returned Nothing when the key is
            ' absent.
            RegKey.Close()

        End If
    End Sub
    '20.11.2011
    Public Function ParseHexDezZahl(Text As String) As Integer
        Dim Hex As Boolean
        ' Wrapper for callers that do not need to know which notation was used. The Hex flag is
        ' discarded.
        Return ParseHexDezZahl(Text, Hex)
    End Function
    Public Function ParseHexDezZahl(Text As String, ByRef Hex As Boolean) As Integer
        ' Lower-casing lets both "1Fh" and "1FH" be recognised as hex.
        Text = Text.ToLower

        ' A trailing "h" marks hex. For example, "1Fh" becomes "1f", which parses to 31 with Hex
        ' set to True. HexNumber parsing reads eight digits as a two's-complement value, so
        ' "ffffffffh" gives -1.
        If (Text.IndexOf("h"c) = Text.Length - 1) Then
            Text = Text.Substring(0, Text.Length - 1)
            Hex = True
            Return Integer.Parse(Text, System.Globalization.NumberStyles.HexNumber)
        End If
        Hex = False
        ' Without the suffix the text is parsed as a decimal Integer in the current culture.
        ' Leading and trailing spaces and a sign are allowed. Text that is not a number throws
        ' FormatException, and values outside Int32 throw OverflowException.
        Return Integer.Parse(Text)
    End Function

    ''' <summary>
    ''' The reverse of ParseHexDezZahl. For example, (31, True) gives "1FH" and (31, False) gives
    ''' "31". A negative value in hex is written in two's complement, so -1 gives "FFFFFFFFH", which
    ''' ParseHexDezZahl reads back as -1.
    ''' </summary>
    Public Function HexDezNachText(Wert As Integer, Hex As Boolean) As String
        If (Hex) Then
            Return Wert.ToString("X") & "H"
        End If
        Return Wert.ToString()
    End Function

    'Hier ist alles deklariert, was ADbasic & TiCoBasic gemeinsam haben sollen.

    Public IPC_Help As cIPC

    'Hilfe
    Public Const StandardHilfeSeite As Integer = 387072 ' = 5E800h
    Public Const IDEStartHilfeSeite As Integer = 131201
    Public Const HilfeseiteMD5Ungueltig As Integer = 131203
    '08.07.10
    Public Const ADBASIC_TICOBASIC_BAS_OHNE_EXT As String = "TiCoBasic."
    ''' <summary>
    ''' Evaluates to "TiCoBasic.bas".
    ''' </summary>
    Public Const ADBASIC_TICOBASIC_BAS As String = ADBASIC_TICOBASIC_BAS_OHNE_EXT & "bas"

#Region "24.02.2005 verschoben aus Modul MiscSubs"
    '----------------------------------------------------------------------------------------------------
    '--------------- TiCoBasic <> ADbasic -----------------------------------------------------------
    '----------------------------------------------------------------------------------------------------

    'Achtung Def. auch in IPC_TiCo.ProzessProgramm.cs
    Public Enum eDateityp
        ''' <summary>
        ''' No values are given explicitly, so members number from 0 in declaration order, from
        ''' ADbasic = 0 to NichtVorhanden = 6. Inserting or reordering members changes these
        ''' numbers.
        ''' </summary>
        ADbasic
        TiCoBasic
        ADbasicProjekt
        TiCoBasicProjekt
        Unbekannt
        FalscheExtension
        NichtVorhanden
    End Enum

    ''' <summary>
    ''' The trailing space is part of the constant.
    ''' </summary>
    Public Const strProjektHeaderIdent As String = "TiCoBasic Project File "

    ''' <summary>
    ''' Checks run in a fixed order: existence of the file, then the extension, then, only for .BAS
    ''' and .INC files, the first two lines of content.
    ''' </summary>
    Public Function Bestimme_Dateityp(Dateiname As String) As eDateityp
        If (FileExists(Dateiname) = False) Then Return eDateityp.NichtVorhanden
        ' The extension is compared in upper case, so ".bas" and ".Bas" both match. A name with no
        ' extension yields "" and falls into FalscheExtension.
        Select Case System.IO.Path.GetExtension(Dateiname).ToUpper
            Case ".TBP"
                Return eDateityp.TiCoBasicProjekt
            Case ".ABP"
                Return eDateityp.ADbasicProjekt
            ' No Return here, so execution continues to the content checks below.
            Case ".BAS", ".INC"
                'Fall via File..
            Case Else
                Return eDateityp.FalscheExtension
        End Select

        ' ISO-8859-1 maps each byte to exactly one character. The "ß" in the marker on the second
        ' line therefore only matches when the file stores it as that single Latin-1 byte.
        Using F As New System.IO.StreamReader(Dateiname, System.Text.Encoding.GetEncoding("iso8859-1"))
            '24.02.2005
            If (F.EndOfStream) Then Return eDateityp.Unbekannt
            Dim Header As String = F.ReadLine
            'Neu ab 1.2.1.0 21.12.2005: Jetzt XML-Header
            If (Header.ToLower.IndexOf("<ticobasic header") >= 0) Then Return eDateityp.TiCoBasic
            If (Header.ToLower.IndexOf("<adbasic header") >= 0) Then Return eDateityp.ADbasic
            ' A one-line file without an XML header tag cannot be classified, so it counts as
            ' Unbekannt.
            If (F.EndOfStream) Then Return eDateityp.Unbekannt
            Header = F.ReadLine
            ' This match is case-sensitive. A second line without the marker gives Unbekannt. A
            ' line with the marker that also contains "TiCo" gives TiCoBasic.
            If (Header.IndexOf("Prozeßnummer") < 0) Then Return eDateityp.Unbekannt
            If (Header.IndexOf("TiCo") >= 0) Then Return eDateityp.TiCoBasic
        End Using

        ' Reached only for .BAS or .INC files whose second line holds the marker but not "TiCo".
        ' For example, a file whose lines are "' x" and "' Prozeßnummer: 1" returns ADbasic.
        Return eDateityp.ADbasic
    End Function

    '14.02.2005
    Public Sub ADbasicStarten(Dateiname As String)
        Dim ADbasic As String

        ' An ADbasic.exe in a sibling folder of the running program's folder is preferred over the
        ' registry.
        If (FileExists(Application.StartupPath & "\..\ADbasic\ADbasic.exe")) Then
            ADbasic = Application.StartupPath & "\..\ADbasic\ADbasic.exe"
        Else
            Dim RegKey As Microsoft.Win32.RegistryKey
            Dim Wert As Object

            '+ADwin, ADwin 12 -> 12.2015
            'Key geändert: LocalMachine ist für 32 bit und 64 bit zugleich zuständig.
            'Compiler Pfade aus der Registry lesen
            RegKey = Registry.LocalMachine.OpenSubKey("SOFTWARE\Jäger Meßtechnik GmbH\ADwin")
            ' With no registry key, the method returns without starting anything and without a
            ' message.
            If (RegKey Is Nothing) Then Return

            ' Unlike CompilerPfade_Lesen, the registered value is used directly as the program
            ' path rather than as the source of a folder.
            Wert = RegKey.GetValue("ADbasic", "")
            ADbasic = CStr(Wert).ToUpper
            If (ADbasic = "") Then
                ADbasic = "c:\ADwin\ADbasic\ADbasic.exe"
            End If
            RegKey.Close()
        End If

        ' If the chosen program is not found, nothing is started and no message is shown.
        If (FileExists(ADbasic)) Then
            'Umlaute u.a. werden durch die Argumente nicht erkannt, trotz Encoding.Default oder Unicode (Win XP default) -> Kommandozeilenargument fnfnam
            Using Box As New System.Diagnostics.Process()
                Box.StartInfo.FileName = ADbasic
                ' The file name is wrapped in double quotes so that a path containing spaces
                ' reaches the program as a single argument.
                Box.StartInfo.Arguments = Chr(34) & Dateiname & Chr(34)
                ' The Using block disposes only the Process object in this program. The started
                ' program keeps running.
                Box.Start()
            End Using
        End If

    End Sub

    ''' <summary>
    ''' Upper-casing first makes the result ignore case, so "abc" and "ABC" give the same number.
    ''' The UTF-8 bytes of the text are hashed into 16 bytes. The first four bytes are read as an
    ''' Int32 in the machine's byte order, and Math.Abs then removes the sign.
    ''' </summary>
    Public Function BerechneMD5(Text As String) As Integer
        Dim UTF8 As New System.Text.UTF8Encoding
        Dim crypto As New System.Security.Cryptography.MD5CryptoServiceProvider
        Return Math.Abs(BitConverter.ToInt32(crypto.ComputeHash(UTF8.GetBytes(Text.ToUpper())), 0))
    End Function

#End Region


    ''' <summary>
    ''' Every member has a Case in Fehlermeldung. A new member without a Case reaches Case Else and
    ''' shows no box at all.
    ''' </summary>
    Public Enum eFehlermeldung
        '----------------003--------------------------------
        Ungueltige_Zahl
        Datei_nicht_gefunden
        Projekt_nicht_gefunden
        '----------------004--------------------------------
        Fehler_beim_Schreiben_der_Lizens
        Falscher_Lizenskey
        '-------------------------------------------------------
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
        '----------------TiCo------2014-08-21----------------
        Kein_ADwin_Gold2_System
        Kein_ADwin_Pro2_System
        Nicht_Initialisert_fuer_TiCo
        Datei_ist_Kein_TiCoFile
        Keine_Compiler_Datei
        TiCo_Fehler
        Bootloader_NICHT_Erfolgreich_geladen
        BinFile_NICHT_Erfolgreich_geladen
        '25.08.2015 #48
        Falscher_TiCoTreiber
        TiCo_Fehler_Wrong_Firmware
        '23.10.2015 #49
        DeviceNoUngueltig
        KeineDeviceNo
        '+ADwin #95
        RESTRICTED_MODE
        '20.01.2016 +ADwin+ #32
        Datei_ist_Schreibgeschuetzt
        '+ADwin+ #31
        Beim_Laden_des_Projektes
        Beim_Erzeugen_der_FPAR_Toolbox1
        Beim_Erzeugen_der_FPAR_Toolbox2
        '+ADwin+ #33
        Keine_Hilfedatei
        '+ADwin+ 12.01.2016 #34
        Kein_InternetExplorer
        ' Mrz 16
        P1_text
        '12.07.2016 +ADwin+ #7
        Bootloader_ist_Lesegeschuetzt
        Kein_Bootloader
        '+ADwin+ 15.09.2017 #61
        KeinMatLabPfad
        FehlerBeimSimulinkPatchen
        FalscherMatLabPfad
        '+ADwin+ 04.09.2018 #73
        UngueltigerLibDateiName
    End Enum
    ''' <summary>
    ''' FrageDialog has no Case Else. A member without a Case shows an empty question with Yes and
    ''' No buttons.
    ''' </summary>
    Public Enum eFrage
        Speichere_Aenderungen_unter_YN
        Speichere_Aenderungen_unter_YNC
        Existierende_Datei_Ueberschreiben
        Data_Loeschen
        Prozess_Loeschen
        Geaendertes_Projekt_Speichern_YNC
        '15.02.2006
        Ist_eventuell_Kein_ADbasic_File
        Ist_eventuell_Kein_TiCoBasic_File
        '   23.07.2007
        Alle_Bookmarks_Loeschen
        ADbasic4_als_ADbasic5_Speichern
        '13.04.2015
        HilfeDemo_FalscheHardware
        HilfeDemo_FalscherProzessor
        '-----------------------------------
        '-----------------------------------
        '03.09.2015 #48
        RichtigenTrieberLaden
        '08.08.2016 #7
        BootLoaderBooten
        '28.03.2018 #13
        BootloaderOhneP10
        '30.08.2018 #75
        ADDNewSimulinkToProject
    End Enum

    ''' <summary>
    ''' Each member has a Case in InfoDialog. A new member without one shows an empty information
    ''' box.
    ''' </summary>
    Public Enum eInfo
        '-------------------Nnn---------------------------------
        Keine_Lizenz_fuer_diese_Funktion
        Prozesseinstellungen_Pruefen
        Die_Datei_ist_bereits_offen
        Make_LIB_Hinweis

        Keine_Dokumente_im_Projekt

        '20.02.2013 #37 Infotexte
        Bootloader_Erfolgreich_geladen
        Bin_File_Erfolgreich_geladen
        '25.08.2015 #48
        TiCo_Im_Reset
        '16.09.2015 #33
        Please_Save_Project_File

        KeinProfilerFile
    End Enum

    '22.02. Helpfullength oberstes Fenster
    Public Sub Fehlermeldung(Meldung As eFehlermeldung, Optional P1 As String = "")
        ' Starts empty, because an empty text at the end means that no box is shown.
        Dim Text As String = ""
        Select Case Meldung
            '----------------Nnn
            Case eFehlermeldung.Ungueltige_Zahl
                Text = "not a valid integer value!"
            '----------------005--------------------------------
            Case eFehlermeldung.Kein_ADwin_Gold2_System
                Text = "The ADwin-System is not an ADwin-Gold II-System!"
            Case eFehlermeldung.Kein_ADwin_Pro2_System
                Text = "The ADwin-System is not an ADwin-Pro II-System!"
            '----------------006--------------------------------
            Case eFehlermeldung.Nicht_Initialisert_fuer_TiCo
                Text = "The ADwin-System is not initialized to communicate with the TiCo!"
            Case eFehlermeldung.Datei_ist_Kein_TiCoFile
                Text = "This file is not a TiCoBasic file!"
            Case eFehlermeldung.Keine_Compiler_Datei
                Text = "No compiler output!"
            Case eFehlermeldung.TiCo_Fehler
                ' P1 is shown verbatim. If P1 is empty, the check at the end suppresses the box.
                Text = P1
            '----------------009--------------------------------
            Case eFehlermeldung.Bootloader_NICHT_Erfolgreich_geladen
                Text = "Loading the Bootloader failed!"
            Case eFehlermeldung.BinFile_NICHT_Erfolgreich_geladen
                Text = "Loading binary file failed!"

            Case eFehlermeldung.Falscher_TiCoTreiber
                Text = "No TiCo communication driver or an incompatible TiCo communication " & vbCr &
                    "driver process was detected on the ADwin CPU." & vbCr &
                "Please press the 'I' button to initialize."
            Case eFehlermeldung.TiCo_Fehler_Wrong_Firmware
                Text = "Error on load bin file into the TiCo." & vbCr &
                   "Maybe you have a wrong firmware in your ADwin ethernet interface." & vbCr &
                   "You need a firmware from version 1.74." & vbCr &
                   "Use ADconfig to check your firmware version."
            Case eFehlermeldung.Datei_nicht_gefunden
                ' P1 is inserted at {0}. For example, "a.bas" gives "File a.bas not found!".
                Text = String.Format("File {0} not found!", P1)
            Case eFehlermeldung.Projekt_nicht_gefunden
                Text = String.Format("Project {0} not found!", P1)
            '--------------------------------------------------------
            Case eFehlermeldung.Fehler_beim_Schreiben_der_Lizens
                Text = "Error writing license key!"
            Case eFehlermeldung.Falscher_Lizenskey
                Text = "Invalid license key!"
            '-------------------------------------------------------
            Case eFehlermeldung.Zahl_zwischen_1_und_200_eingeben
                Text = "Please enter an integer between 1 and 200!"
            Case eFehlermeldung.Zahl_zwischen_1_und_15_eingeben
                Text = "Please enter an integer between 1 and 15!"
            Case eFehlermeldung.Wert_groesser_0_eingeben
                Text = "Please enter a value greater than 0!"
            Case eFehlermeldung.Integer_eingeben
                Text = "Please enter an integer!"

            Case eFehlermeldung.Ungueltiger_Integerwert
                Text = "Not a valid integer value"
            Case eFehlermeldung.Ungueltiger_Floatwert
                Text = "Not a valid float value"
            Case eFehlermeldung.Ungueltiger_Doublewert
                Text = "Not a valid double value"
            Case eFehlermeldung.Ungueltige_Projektdatei
                Text = String.Format("{0} is not a valid project file!", P1)

            Case eFehlermeldung.Compiler_nicht_gefunden
                ' P1 is appended on a new line below the fixed text.
                Text = "Compiler not found!" & vbCr & P1

            Case eFehlermeldung.Codesnippetsdatei_nicht_gefunden
                Text = "CodeSnippets file not found!" & vbCr & P1
            '-------------------------------------------------------------
            Case eFehlermeldung.DeviceNoUngueltig
                'verschiedene Texte für DeviceNoUngueltig und KeineDeviceNo
                Text = String.Format("Device No. {0} not found!" & vbCr & _
                    "Please check the Device No. in ""Compiler Options"".", P1)
            Case eFehlermeldung.KeineDeviceNo
                Text = "No Device No. configured!" & vbCr _
                    & "Device has been set to ""Do not access""." & vbCr _
                    & "(Hint: Create a Device No. using ADconfig.exe and then select it in ADbasic.exe in" & _
                        " " & " the menu ""Compiler Options"" )."

            '+ADwin #95
            Case eFehlermeldung.RESTRICTED_MODE
                Text = "This program has no access to ADwin-systems," & vbCr _
                    & "because the ADwin RESTRICTED MODE is enabled." & vbCr _
                    & "For full access to the ADwin developer software" & vbCr _
                    & "please contact the responsible person/company for this" & vbCr _
                    & "ADwin installation or your system administrator."

            Case eFehlermeldung.Datei_ist_Schreibgeschuetzt
                ' P1 is concatenated directly, so an empty P1 leaves a gap between "The File: "
                ' and the line break.
                Text = "The File: " & P1 & vbCr & " is read only."

            '+ADwin+ #31
            Case eFehlermeldung.Beim_Laden_des_Projektes
                Text = "Error loading project."
            Case eFehlermeldung.Beim_Erzeugen_der_FPAR_Toolbox1
                Text = "Error on creating the FPar-Toolbox.(1)"
            Case eFehlermeldung.Beim_Erzeugen_der_FPAR_Toolbox2
                Text = "Error on creating the FPar-Toolbox.(2)"
            '+ADwin+ #33
            Case eFehlermeldung.Keine_Hilfedatei
                Text = "Error loading Help-File"
            Case eFehlermeldung.Kein_InternetExplorer
                Text = "No Internet Explorer installed"

            Case eFehlermeldung.P1_text
                ' Same verbatim behavior as TiCo_Fehler: an empty P1 means that no box appears.
                Text = P1

            '12.07.2016 +ADwin+ #7
            Case eFehlermeldung.Bootloader_ist_Lesegeschuetzt
                Text = "The bootloader files cannot be read back from the ADwin system, because it was explicitly disabled during programming." & vbNewLine &
                    "Nevertheless, file information is read back and displayed."
            Case eFehlermeldung.Kein_Bootloader
                Text = "The ADwin system has no bootloader!"

            '15.09.2017 #61
            Case eFehlermeldung.KeinMatLabPfad
                Text = "Please set the MATLAB root directory first (Menu Options/Settings.../Directories)!"
            Case eFehlermeldung.FehlerBeimSimulinkPatchen
                Text = "ADbasic requires administrator rights to access the Matlab path." & vbCr &
                    "Close ADbasic, start it as administrator and set the Matlab path again;" & vbCr &
                    "e.g. you can right click on the ADbasic.exe (c:\adwin\adbasic\) and choose " &
                    "in the context menu 'Run as administrator'." & vbCr &
                    "It may be necessary to refer to your system admin. " & vbCr & vbCr & P1

            Case eFehlermeldung.FalscherMatLabPfad
                Text = "The directory '" & P1 & "' was not found on the PC." & vbNewLine & vbNewLine & _
                    "Please check your settings in ADbasic, menu 'Options->Settings', sheet 'Directories'" & _
                    ", entry 'Matlab-Directory'." & vbNewLine & vbNewLine & _
                    "Enter the Matlab root directory according to the used Matlab version, e.g. 'D:\Program Files\MATLAB\R2017b\'"
            '+ADwin+ 04.09.2018 #73
            Case eFehlermeldung.UngueltigerLibDateiName
                Text = "Library filename ending with '.X.bas' is not allowed" & vbNewLine &
                    "( X is a numeral)!"
            Case Else
                ' Only integer values cast outside the enum reach this branch, because every
                ' member has its own Case.
                Text = ""
        End Select

        ' Suppresses the box whenever the text is empty, including TiCo_Fehler or P1_text called
        ' with an empty P1.
        If (Text <> "") Then
            ' When FHauptform is Nothing, the box is shown without an owner. Otherwise it is owned
            ' by FHauptform.oberstes_Fenster, so it stays on top of that window.
            If FHauptform Is Nothing Then
                MessageBox.Show(Text, Programmname, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Else
                MessageBox.Show(FHauptform.oberstes_Fenster, Text, Programmname, MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If
        End If
    End Sub

    '22.02. Helpfullength oberstes Fenster
    Public Function FrageDialog(Frage As eFrage, Optional P1 As String = "") As DialogResult
        Dim Text As String = ""
        ' Yes/No is the default. Only some cases below replace it.
        Dim Buttons As MessageBoxButtons = MessageBoxButtons.YesNo
        Select Case Frage
            '----------------Nnn
            Case eFrage.Speichere_Aenderungen_unter_YN
                Text = String.Format("Save changes to {0} ?", P1)
            ' Same text as the Yes/No variant. Only the buttons differ, so callers of this variant
            ' must also handle Cancel.
            Case eFrage.Speichere_Aenderungen_unter_YNC
                Text = String.Format("Save changes to {0} ?", P1)
                Buttons = MessageBoxButtons.YesNoCancel
            Case eFrage.Existierende_Datei_Ueberschreiben
                Text = String.Format("File {0} already exists." & vbCr _
                    & "Do you want to replace it?", P1)
            Case eFrage.Data_Loeschen
                Text = String.Format("Do you want to delete Data No.: {0} ?", P1)
            Case eFrage.Prozess_Loeschen
                Text = String.Format("Do you want to delete Process No.: {0} ?", P1)
            Case eFrage.Geaendertes_Projekt_Speichern_YNC
                Text = "Save changed project?"
                Buttons = MessageBoxButtons.YesNoCancel
            Case eFrage.Ist_eventuell_Kein_ADbasic_File
                ' Only the file name part of P1 is shown, not the folder.
                Text = String.Format("The file " & vbCr & "{0}" & vbCr & "seems not to be an ADbasic file." & vbCr & "Do you want to open this file?", System.IO.Path.GetFileName(P1))
            Case eFrage.Ist_eventuell_Kein_TiCoBasic_File
                Text = String.Format("The file" & vbCr & "{0}" & vbCr & "seems not to be a TiCoBasic file." & vbCr & "Do you want to open this file?", System.IO.Path.GetFileName(P1))

            '23.07.2007
            Case eFrage.Alle_Bookmarks_Loeschen
                Text = "Do you really want to delete all bookmarks?"
            Case eFrage.ADbasic4_als_ADbasic5_Speichern
                Text = "This file was created in a previous version of ADbasic. ADbasic will now convert and save " & _
                    "the file to ADbasic 5 file format." & vbCr & vbCr & _
                    "Hint:  You can use 'save as' later on to save the file with ADbasic 4 file format again." & vbCr & vbCr & _
                "Do you want to convert and save the file to ADbasic 5 file format?"
                ' OKCancel returns OK or Cancel rather than Yes or No, so callers must compare
                ' against those results.
                Buttons = MessageBoxButtons.OKCancel
            '13.04.2015 -OK- Message Box Change to Warning 
            Case eFrage.HilfeDemo_FalscheHardware
                Text = "The example doesn't fit to the set compiler option >System<." & vbCr &
                "You can use the example anyway if you adapt it accordingly."
                Buttons = MessageBoxButtons.OKCancel
            Case eFrage.HilfeDemo_FalscherProzessor
                Text = "The example doesn't fit to the set compiler option >Processor<." & vbCr &
                "You can use the example anyway if you adapt it accordingly."
                Buttons = MessageBoxButtons.OKCancel

            '03.09.2015 #48
            Case eFrage.RichtigenTrieberLaden
                Text = "An incompatible TiCo communication driver process was detected on the ADwin CPU." & vbCr &
                "Please press 'OK' to load the current driver."
                Buttons = MessageBoxButtons.OKCancel

            '08.08.2016 #7
            Case eFrage.BootLoaderBooten
                Text = "The ADwin system needs to be initialized to access the bootloader features. If you continue, " &
                "the system will be rebooted and all running processes will be lost." & vbNewLine &
                "Do you want to continue?"
                Buttons = MessageBoxButtons.YesNo

            Case eFrage.BootloaderOhneP10
                Text = "You have not selected a file for process 10." & Chr(13) & Chr(10) &
                "On power-up, the bootloader loads all processes in order, but it will only start process 10" & Chr(13) & Chr(10) &
                "(which can start other processes using the command Start_Process)." & Chr(13) & Chr(10) &
                "Do you want to continue?"
                Buttons = MessageBoxButtons.YesNo

            ' +ADwin+ #75 Sep 18
            Case eFrage.ADDNewSimulinkToProject
                Text = "Add new file to Project?"
                Buttons = MessageBoxButtons.YesNo

        End Select

        ' The returned DialogResult matches the buttons chosen above: Yes/No, Yes/No/Cancel or
        ' OK/Cancel.
        Return MessageBox.Show(FHauptform.oberstes_Fenster, Text, Programmname, Buttons, MessageBoxIcon.Question)
    End Function

    '22.02. Helpfullength oberstes Fenster
    Public Sub InfoDialog(Info As eInfo)
        Dim Text As String = ""
        Select Case Info
            '-------------------Nnn---------------------------------

            Case eInfo.Keine_Lizenz_fuer_diese_Funktion
                ' This case shows its own box, which adds a Help button that opens
                ' FHauptform.Hilfedatei at the given topic ID. Exit Sub then skips the generic box
                ' at the end.
                Text = "You have no license to execute this function!" & vbCr & "Please press help button for more information."
                'Helpfile einbinden und jump auf help-page  rechner lassen. 
                MessageBox.Show(FHauptform.oberstes_Fenster, Text, Programmname, MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1, CType(0, MessageBoxOptions), FHauptform.Hilfedatei, HelpNavigator.TopicId, "131219")
                Exit Sub

            Case eInfo.Prozesseinstellungen_Pruefen
                Text = "Please check the process options!"
            Case eInfo.Die_Datei_ist_bereits_offen
                Text = "The file has already been opened!"
            '11.9.
            Case eInfo.Make_LIB_Hinweis
                Text = "This is not a library file !" & vbCr & "If you want to create a library file, then please save this file using 'Save as' , 'Lib-File'"
            Case eInfo.Keine_Dokumente_im_Projekt
                Text = "No documents in the project !"

            Case eInfo.KeinProfilerFile
                Text = "No Call tree Info File found. " & vbCr & "Please Use ""Create Call tree Info File"" !"

            '05.01.2014
            Case eInfo.Bootloader_Erfolgreich_geladen
                Text = "Bootloader successfully loaded!"

            Case eInfo.Bin_File_Erfolgreich_geladen
                Text = "Binary file successfully loaded!"

            Case eInfo.TiCo_Im_Reset
                Text = "TiCo processor is stopped." & vbCr & vbCr &
                    "Please use ""Compile"" or ""Load Bin File"" Or " & vbCr &
                    "the ""(P2_)TiCo_Start"" instruction of" & vbCr &
                    "the ADwin CPU."
            '16.09.2015 #33
            Case eInfo.Please_Save_Project_File
                Text = "Please save project!"
        End Select

        ' Shared OK box for every other case, owned by FHauptform.oberstes_Fenster.
        MessageBox.Show(FHauptform.oberstes_Fenster, Text, Programmname, MessageBoxButtons.OK, MessageBoxIcon.Information)
    End Sub

    ''' <summary>
    ''' Fehlermeldung, falls eine ADwinSystemException verursacht wird.
    ''' </summary>
    ''' <param name="ex"></param>
    ''' <param name="Form"></param>
    ''' <remarks>Aufruf innerhalb eines Try-Catch Bereichs oder nach ADwin-Aufruf</remarks>
    Public Sub Fehlermeldung(ex As Exception, ByVal Form As Form)
        ' Exceptions of type ADwinSystemException are passed to ADwinFehlermeldung with an empty
        ' function name, so the throwing method's name is shown, and with Form, so F1 help can be
        ' attached.
        If (TypeOf (ex) Is AlreVia.Driver.ADwinSystemException) Then
            Call ADwinFehlermeldung(CType(ex, AlreVia.Driver.ADwinSystemException), "", Form)
            Return
        End If

        ' Any other exception shows its Message in an error box. An empty Message shows nothing.
        If ex.Message <> "" Then
            MessageBox.Show(FHauptform.oberstes_Fenster, ex.Message, Programmname, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End If

    End Sub

    ''' <summary>
    ''' Holds the error number of the ADwin error box currently or most recently shown. It is
    ''' module-level because the HelpRequested handler cannot receive the number through its
    ''' arguments.
    ''' </summary>
    Private ADwin_Fehlernummer_Fehlerdialog As Int32 = 0

    ''' <summary>
    ''' Zeigt eine Fehlermeldung zu einem ADwin-Fehler an und löst ggf. die Anzeige der Hilfe aus
    ''' </summary>
    ''' <param name="ex">Die ADwin Excepetion</param>
    ''' <param name="Funktion">Funktion, in der der Fehler aufgetreten ist.</param>
    ''' <param name="Form">Das Formular, unter dem F1 gedrückt werden kann um die Hilfe zum Fehler zu erhalten</param>
    ''' <remarks></remarks>
    Public Sub ADwinFehlermeldung(ex As AlreVia.Driver.ADwinSystemException, Optional ByVal Funktion As String = "", Optional ByVal Form As Form = Nothing)
        Dim AktFunktion As String
        ' If no function name is passed, the name of the method that threw the exception, taken
        ' from TargetSite, is used.
        AktFunktion = If(Funktion = "", ex.TargetSite.Name, Funktion)
        Dim Meldung As String = "ADwin-Error" & vbNewLine & ex.Message.ToString & vbNewLine & "in Function >" & AktFunktion & "<"
        ' Processes pending window messages before the modal box opens.
        Application.DoEvents()
        If Not Form Is Nothing Then
            ' The handler is attached only while the box is open. The Finally block removes it
            ' again even if Show throws, so repeated errors do not leave several handlers on the
            ' same form.
            AddHandler Form.HelpRequested, AddressOf ADwinFehler_HelpRequested
            Form.BringToFront()
        End If
        Try
            ' Set before Show, so that a help request raised while the box is open reads this
            ' error's number.
            ADwin_Fehlernummer_Fehlerdialog = ex.ErrorNumber
            ' The final True adds a Help button to the box.
            MessageBox.Show(Meldung, Programmname, MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1, CType(0, MessageBoxOptions), True)
        Finally
            If (Not Form Is Nothing) Then
                RemoveHandler Form.HelpRequested, AddressOf ADwinFehler_HelpRequested
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Zeigt die Hilfe zu dem LetzADwinFehler an
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="hlpevent"></param>
    ''' <remarks></remarks>
    Private Sub ADwinFehler_HelpRequested(ByVal sender As Object, ByVal hlpevent As System.Windows.Forms.HelpEventArgs)
        ' The help topic is 483328 plus the error number. For example, error 5 opens topic 483333.
        FHauptform.FensterHilfe_Aufrufen(483328 + ADwin_Fehlernummer_Fehlerdialog)
    End Sub

    ''' <summary>
    ''' Gibt den angegebenen Pfad <code>Path</code> gekürzt zurück, wenn er länger als die 
    ''' angegebene <code>Length</code> ist.
    ''' </summary>
    ''' <param name="Path">Der komplette Pfad</param>
    ''' <param name="Length">Maximal gewünschte Länge des Strings</param>
    Public Function PathShorten(Path As String, Length As Int32, TextFont As Font) As String
        'Für Grafikmessungen des Textes
        Dim D As New Bitmap(1, 1)
        ' Splits the path at each backslash. The last piece is treated as the file name and is
        ' kept in every shortened form.
        Dim Pfadteile As String() = Split(Path, "\")
        Dim pfadbuilder As New System.Text.StringBuilder(Path.Length)
        Dim Dateiname As String = Pfadteile(Pfadteile.Length - 1)
        Dim Akt As String = ""

        ' The Graphics object comes from a 1x1 bitmap and is used only to measure text width in
        ' pixels with TextFont.
        Using g As Graphics = Graphics.FromImage(D)
            ' Prüfen, ob String schon zu kurz ist
            If g.MeasureString(Path, TextFont).Width < Length Then
                D.Dispose()
                Return Path
            End If
            ' Adds folders from the left one at a time and measures each candidate of the form
            ' prefix + "...\" + file name. It returns the last candidate that still fitted. For
            ' "C:\A\B\f.txt", the candidates are "C:\...\f.txt", then "C:\A\...\f.txt", and so on.
            ' If even the first candidate is too wide, the result is "".
            For i As Int32 = 0 To Pfadteile.Length - 1
                pfadbuilder.Append(Pfadteile(i) + "\")
                ' Prüfen, ob aktueller Pfad noch nicht zu lang ist
                If g.MeasureString(pfadbuilder.ToString() + "...\" + Dateiname, TextFont).Width >= Length Then
                    ' D is not inside a Using block, so it is disposed explicitly on each way out.
                    D.Dispose()
                    Return Akt
                End If
                Akt = pfadbuilder.ToString() + "...\" + Dateiname
            Next
        End Using
        'Eigentlich inkorrekt, da Path < Length, sonst wäre oben die Funktion bereits verlassen, aber die weiteren
        'Aktionen sollen vermieden werden
        D.Dispose()
        ' Here Akt is the longest candidate, built from all the pieces including the file name.
        Return Akt
    End Function

    Public Function FileExists(Datei As String) As Boolean
        Try
            ' File.Exists already returns False for Nothing, empty or invalid paths. The Catch
            ' ensures that the function never throws, and callers such as CompilerPfade_Lesen rely
            ' on that.
            Return System.IO.File.Exists(Datei)
        Catch ex As Exception
            Return False
        End Try
    End Function

    Public Function isRESTRICTED_MODE() As Boolean
        Try
            ' Restricted mode is signalled by a value in a LocalMachine subkey. The function
            ' returns True when that value is any non-empty text.
            Reg.OpenForRead_LOCAL_MACHINE("Software\Felix")
            Dim Word As String = Reg.getValue("Word", "")
            Reg.close()
            If Word <> "" Then
                ' The error box is shown here, so callers only need to check the result and should
                ' not report the mode again.
                Fehlermeldung(eFehlermeldung.RESTRICTED_MODE)
                Return True
            End If
        Catch ex As Exception
        End Try

        Return False
    End Function

    '08.01.2017: Prüft, ob sich Form F im sichtbaren Bereich befindet und platziert sie andernfalls neu
    Public Sub FormImSichtbarenBereich(F As Form)
        ' A minimized form is skipped, because its position says nothing about where it will be
        ' restored.
        If F.WindowState = FormWindowState.Minimized Then Exit Sub
        ' The test rectangle is the form inset by 20 pixels on every side, so at least that inner
        ' part must overlap a working area. For example, a 400x300 form at x = -390 gives an inner
        ' rectangle ending at x = -10. That misses a screen starting at 0, so the form is moved.
        Dim FormX As New Rectangle(F.Left + 20, F.Top + 20, F.Width - 40, F.Height - 40)
        Dim sichtbar As Boolean = False     ' Annahme
        For Each Screendevice As Screen In Screen.AllScreens
            If Screendevice.WorkingArea.IntersectsWith(FormX) Then
                ' schon sichtbar auf einem der Bildschirme
                sichtbar = True
                Exit For
            End If
        Next
        If Not sichtbar Then
            ' Only the location changes, to 20,20 in desktop coordinates. The size is kept.
            F.Location = New Point(20, 20)
        End If
    End Sub

    '08.02.2017 Die Prüfung war schon vorher dezentral zu finden, nun wird eine Prozedur daraus gemacht.
    Public Function istT12() As Boolean
        ' True only for processor values 12 and 121 in FCompilerOptions.intProcessor.
        Return FCompilerOptions.intProcessor = 12 Or FCompilerOptions.intProcessor = 121
    End Function

    ''' <summary>
    ''' Umgibt einen String mit Anführungszeichen und entfernt vorher Leerzeichen vorn und hinten.
    ''' </summary>
    Public Function Quote(s As String) As String
        ' The text is trimmed before being quoted. For example, "  a b " becomes "a b" surrounded
        ' by double quotes. Quote characters inside the text are left as they are.
        Return Chr(34) & s.Trim & Chr(34)
    End Function

End Module
End Namespace
