' Turns the C code that Simulink generates for a model into an ARM object library, plus the
' ADbasic text that calls it. MakeLib drives the build: it checks the MATLAB and GCC locations and
' refreshes the target support files. It then compiles and preprocesses the model, fills parList
' and arrayList through getDataDeclarations, runs Parser.exe, patches the model source, compiles
' every .c file, links them with ld -r, and finally calls getModelDeclarations to write the .lic,
' .licinfo and ADbasic_C_Lib header. getModelDeclarations also serves the editor: in Demo mode
' CreateADbasicFile and addRangeLines write a whole program, and in Patchen mode cPatchInfo
' replaces the marked regions of an open document. INITIALIZE_NAME, TERMINATE_NAME, fileSuffix,
' _FixedStep, the two lists and RegionsZuklappen are shared instance state, so
' getModelDeclarations must set the names before program text is built, and Regions_Zuklappen_Init
' must create the region list before addRangeLines adds to it.
Imports System.Runtime.InteropServices
Imports Microsoft.Win32
Imports QWhale.Common
Imports QWhale.Editor
Imports QWhale.Syntax
Imports System.Runtime.CompilerServices


Namespace ADbasic6
''' <summary>
''' Holds the state of one build or code-generation pass; the nested classes carry the parsed step
''' prototype, the parameter and array entries and the patch ranges. parAdbasic and arrayAdbasic
''' each construct a separate instance only to call getInBetween.
''' </summary>
Public Class cCompileSimulink
    ''' <summary>
    ''' Name of the model's initialize function, taken from the model header by
    ''' getModelDeclarations; it is used in the .lic prototypes, the C header and the lowinit
    ''' section, and nothing in this class sets it before getModelDeclarations runs.
    ''' </summary>
    Private INITIALIZE_NAME As String
    ''' <summary>
    ''' Name of the terminate function: either the third entry-point declaration, or the model name
    ''' plus suffixTerminate when the header has a customized step function. It is used in the
    ''' finish section and the exported prototypes.
    ''' </summary>
    Private TERMINATE_NAME As String
    ''' <summary>
    ''' Suffix added to the .a, .lic and ADbasic_C_Lib header names: empty for T12 and ".1" for
    ''' T121, so model Foo gives Foo.a or Foo.1.a. MakeLib and CreateADbasicFile both set it from
    ''' the processor, and getModelDeclarations and addRangeLines read whichever value was set last.
    ''' </summary>
    Private fileSuffix As String = ""
    ''' <summary>
    ''' Written before generated statements and the code-generation markers; doPatch trims every
    ''' line before matching, so the width does not affect patching.
    ''' </summary>
    Private ReadOnly indent As String = "  " '2 Spaces

    ''' <summary>
    ''' Relative library path used for the Import line of the import section; getModelDeclarations
    ''' copies its optional argument here, so a call without that argument resets it to empty.
    ''' </summary>
    Private Rel_Pfad_zur_RTW As String = ""
    ''' <summary>
    ''' Read once from the settings form while the instance is being built; a later change of the
    ''' setting is seen only by a new instance.
    ''' </summary>
    Private ReadOnly MATLAB_ROOT_DIR As String = My.Forms.FSettings.UCDirMatlab.Directory
    ''' <summary>
    ''' True when "R202" occurs in the MATLAB path after its first character. It decides whether the
    ''' model .c or the _private.h is restored from its .save copy, and which declaration format
    ''' getDataDeclarations reads.
    ''' </summary>
    Private ReadOnly MATLABR2020 As Boolean = MATLAB_ROOT_DIR.IndexOf("R202") > 0


    ''' <summary>
    ''' Einträge im ADbasic Code die immer zugeklappt (Region) werden sollen
    ''' </summary>
    ''' <remarks></remarks>
    Private RegionsZuklappen As List(Of String)


    ''' <summary>
    ''' Raised with the full path of the .licinfo file right after getModelDeclarations has
    ''' rewritten it, so listeners can reload it.
    ''' </summary>
    Public Event LicInfoNeuLaden(ByVal Datei As String)

    ''' <summary>
    ''' Receives the progress, warning and error lines; it is set only by the constructor.
    ''' </summary>
    Private OutPutFenster As UCOutputFenster

    ''' <summary>
    ''' Read from the project settings on each access. When True, getDataDeclarations also reads
    ''' block captions from the model header, and addRangeLines writes #Define aliases named after
    ''' those captions.
    ''' </summary>
    Public ReadOnly Property importSimulinkCaptions As Boolean
        Get
            Return My.Forms.FProject.ProjektEinstellungen.ADsimImportBlockCaptions
        End Get
    End Property

    ''' <summary>
    ''' Creates Pfad\Dir when it does not exist; CreateDirectory also creates any missing parent
    ''' folders.
    ''' </summary>
    Public Sub Dir_Anlegen_wenn_nicht_vorhanden(Pfad As String, Dir As String)
        Dim d As String = System.IO.Path.Combine(Pfad, Dir)
        If System.IO.Directory.Exists(d) = False Then
            System.IO.Directory.CreateDirectory(d)
        End If
    End Sub

    ''' <summary>
    ''' Removes the file if present, so a later File.Copy without overwrite, or a writer opened for
    ''' appending, starts from nothing.
    ''' </summary>
    Public Sub Loeschen_wenn_vorhanden(Datei As String)
        If System.IO.File.Exists(Datei) = True Then
            System.IO.File.Delete(Datei)
        End If
    End Sub

    ''' <summary>
    ''' Runs the whole build for one project entry and returns True only if every step succeeded. A
    ''' failing step either shows its own message and returns False, or throws; the Catch then shows
    ''' the exception text naming the .TCx or .TC1x target and also returns False. Processor must be
    ''' "T12" or "T121", and T12 also needs ProII or GoldIII as system type. Any other combination
    ''' throws before any file is touched.
    ''' </summary>
    Public Function MakeLib(PE As FProject.ClassProjektEintrag, adwinSystemType As FCompilerOptions.eADwinSystem, Processor As String, Prozessnummer As Integer) As Boolean
        Dim Name As String = System.IO.Path.GetFileNameWithoutExtension(PE.Dateiname)
        Dim MODEL_NAME As String = Name

        Dim ADbasic_Root_DIR As String = My.Application.Info.DirectoryPath


        ' The output directory is the parent of the entry's path, and the generated code sits in
        ' <model>_ert_rtw below it: for Pfad C:\proj\models and model Foo that is
        ' C:\proj\Foo_ert_rtw.
        Dim OUTPUT_DIR As String = System.IO.Directory.GetParent(PE.Pfad).FullName
        Dim MODEL_CODE_DIR As String = System.IO.Path.Combine(OUTPUT_DIR, MODEL_NAME + "_ert_rtw")

        ' Declared outside the Try so the Catch can choose its message; if an exception comes
        ' before it is assigned, it still holds the enum default, T12.
        Dim Prozessor As eProzessor


        Try
            ' A path of three characters or fewer, such as C:\, counts as no MATLAB directory
            ' configured.
            If MATLAB_ROOT_DIR.Length <= 3 Then
                Fehlermeldung(eFehlermeldung.KeinMatLabPfad, "")
                Return False
            End If

            ' The simulink\include folder must exist; it is one of the include directories passed
            ' to gcc below.
            Dim Such As String = System.IO.Path.Combine(MATLAB_ROOT_DIR, "simulink\include")
            If IO.Directory.Exists(Such) = False Then
                Fehlermeldung(eFehlermeldung.FalscherMatLabPfad, Such)
                Return False
            End If


            Dim Dir_Lib As String
            Dim Reg As RegistryKey

            Dim Targetstr As String

            ' The processor string fixes three values at once: the enum passed to Parser.exe, the
            ' /S target code (PII, GIII or X) and fileSuffix. T12 with GoldIII gives /SGIII, /T12
            ' and no suffix, while T121 always gives /SX, /T121 and ".1".
            Select Case Processor
                Case "T12"
                    Prozessor = eProzessor.T12
                    Select Case adwinSystemType
                        Case FCompilerOptions.eADwinSystem.ProII
                            Targetstr = "PII"
                        Case FCompilerOptions.eADwinSystem.GoldIII
                            Targetstr = "GIII"
                        Case Else
                            Throw New Exception("Invalid system type.")
                    End Select
                    fileSuffix = ""

                Case "T121"
                    Prozessor = eProzessor.T121
                    Targetstr = "X"
                    fileSuffix = ".1"

                Case Else
                    Throw New Exception("Invalid processor type.")
            End Select

            ' Library output folder <code dir>\<model>; getModelDeclarations builds the same path
            ' for the .lic file, so the two must stay in step.
            Dir_Lib = System.IO.Path.Combine(MODEL_CODE_DIR, Name)
            ' Opened read-only; a missing key is reported as no GCC compiler installed, and the
            ' build stops before any file is written.
            Reg = My.Computer.Registry.LocalMachine.OpenSubKey("Software\Pelrolin Meßtechnik GmbH\ADwin\ARM",
                                                       RegistryKeyPermissionCheck.ReadSubTree)
            If (Reg Is Nothing) Then
                MsgBox("Error creating " + Name + fileSuffix + ".a Library for ADbasic." + vbCrLf + indent + _
                       "No GCC compiler installed!", MsgBoxStyle.Critical)
                Return False
            End If
            ' InstallDir falls back to an empty string, which turns the GCC include options into
            ' the relative paths Include and Lib\Include.
            Dim GCCInstallDir As String = getValue(Reg, "InstallDir", "")

            ' Folder of the user's C libraries from the settings; one trailing backslash is
            ' removed before it becomes the last -I option.
            Dim CUserDir As String = My.Forms.FSettings.UCdirLIB.Directory
            If CUserDir.EndsWith("\") Then CUserDir = CUserDir.Substring(0, CUserDir.Length - 1)

            ' if we call make, use code below  
            Dim MODEL_CC_OPTS As String = " -g -pipe -fPIC -c -mfpu=vfpv3-d16  -mfloat-abi=softfp -fno-common -ffixed-r8 " + _
                                            "-marm  -march=armv7-a -mabi=aapcs-linux -mno-thumb-interwork -ffreestanding -fno-builtin " + _
                                            "-nostdinc -Wall -Wno-unused-variable -Wno-unused-but-set-variable -Wno-uninitialized -Wno-unused-label " + _
                                            "-Wno-parentheses  -Wno-strict-aliasing -Wstrict-prototypes -fno-stack-protector -O1 " + _
                                            "-I " + Quote(System.IO.Path.Combine(GCCInstallDir, "Include")) + _
                                            " -I " + Quote(System.IO.Path.Combine(GCCInstallDir, "Lib\Include")) + _
                                            " -I " + Quote(System.IO.Path.Combine(MATLAB_ROOT_DIR, "toolbox\dspblks\include")) + _
                                            " -I " + Quote(System.IO.Path.Combine(MATLAB_ROOT_DIR, "rtw\c\libsrc")) + _
                                            " -I " + Quote(System.IO.Path.Combine(MATLAB_ROOT_DIR, "simulink\include")) + _
                                            " -I " + Quote(MODEL_CODE_DIR) + _
                                            " -I " + Quote(System.IO.Path.Combine(MATLAB_ROOT_DIR, "toolbox\physmod\mech\c")) + _
                                            " -I " + Quote(System.IO.Path.Combine(MATLAB_ROOT_DIR, "extern\include")) + _
                                            " -I " + Quote(CUserDir) + " -D__KERNEL__ -DCONFIG_SYS_TEXT_BASE=0x80e80000 " + _
                                                "-DCONFIG_ARM -D__ARM__ " + _
                                                "-DMyXilinx"

            ' Object files go to obj, which cleanUpFiles empties at the end, so the folder must
            ' exist before the first gcc call writes there. Every gcc call below shares
            ' MODEL_CC_OPTS, whose -c option makes each call produce one object file.
            Dir_Anlegen_wenn_nicht_vorhanden(MODEL_CODE_DIR, "obj")
            Dir_Anlegen_wenn_nicht_vorhanden(MODEL_CODE_DIR, "Debug")

            ' clean-up after previous run
            If MATLABR2020 Then
                ' A leftover <model>.c.save replaces the current <model>.c, the same restore that
                ' cleanUpFiles performs after a successful build, so this run starts from the
                ' saved copy.
                If System.IO.File.Exists(System.IO.Path.Combine(MODEL_CODE_DIR, MODEL_NAME & ".c.save")) Then
                    System.IO.File.Delete(System.IO.Path.Combine(MODEL_CODE_DIR, MODEL_NAME & ".c"))
                    System.IO.File.Move(System.IO.Path.Combine(MODEL_CODE_DIR, MODEL_NAME & ".c.save"), System.IO.Path.Combine(MODEL_CODE_DIR, MODEL_NAME & ".c"))
                End If
            Else
                ' The same restore for <model>_private.h, used when the MATLAB path does not
                ' select the R202 mode.
                If System.IO.File.Exists(System.IO.Path.Combine(MODEL_CODE_DIR, MODEL_NAME + "_private.h.save")) Then
                    System.IO.File.Delete(System.IO.Path.Combine(MODEL_CODE_DIR, MODEL_NAME + "_private.h"))
                    System.IO.File.Move(System.IO.Path.Combine(MODEL_CODE_DIR, MODEL_NAME + "_private.h.save"), System.IO.Path.Combine(MODEL_CODE_DIR, MODEL_NAME + "_private.h"))
                End If
            End If

            ' Check for folder with system specific files and if files are not updated or present in target dir. then make a copy
            Dim systemFilesDir As String = ""
            Dim ADwin_InterfaceDir As String = System.IO.Path.GetDirectoryName(ADbasicCompilerT12Exe)
            ' The support-file root is cut from the compiler's folder just after the first ADWIN
            ' found from the second character on, ignoring case, and ADsim\Lib is appended.
            ' C:\ADwin\ADbasic\Bin gives C:\ADwin\ADsim\Lib.
            ADwin_InterfaceDir = System.IO.Path.Combine(ADwin_InterfaceDir.Substring(0, ADwin_InterfaceDir.ToUpper().IndexOf("ADWIN", 1) + 5), "ADsim\Lib")

            ' Folder name per target, also part of the file names ADwin_<folder>.c and
            ' ADwinC_<folder>_HL.c. This repeats the checks of the first Select, so both must
            ' accept the same combinations.
            Select Case Processor
                Case "T12"
                    Select Case adwinSystemType
                        Case FCompilerOptions.eADwinSystem.ProII
                            systemFilesDir = "Pro2_T12"

                        Case FCompilerOptions.eADwinSystem.GoldIII
                            systemFilesDir = "Gold3_T12"
                        Case Else
                            Throw New Exception("Invalid system type.")
                    End Select
                Case "T121"
                    systemFilesDir = "X_T121"
                Case Else
                    Throw New Exception("Invalid processor type.")
            End Select
            Dim ADwin_InterfaceDir_System As String
            Dim Files() As String
            ADwin_InterfaceDir_System = System.IO.Path.Combine(ADwin_InterfaceDir, systemFilesDir)
            Dim copySystemFiles As Boolean = False
            ' Support files are copied when ADwin_<folder>.c is missing from the code folder, or
            ' when the library copy has a later modification time. In the outdated case the old
            ' ADwin_ and HL files, and every *_wrapper.c and *.h the library folder also holds,
            ' are deleted first, because the copy step below only adds files that are absent.
            If Not System.IO.File.Exists(System.IO.Path.Combine(MODEL_CODE_DIR, "ADwin_" & systemFilesDir & ".c")) Then
                copySystemFiles = True
            Else
                If FileDateTime(System.IO.Path.Combine(ADwin_InterfaceDir_System, "ADwin_" & systemFilesDir & ".c")) > FileDateTime(System.IO.Path.Combine(MODEL_CODE_DIR, "ADwin_" & systemFilesDir & ".c")) Then
                    OutPutFenster.NeueZeile("-> Outdated system files in " & MODEL_CODE_DIR, False, True)
                    OutPutFenster.NeueZeile("   Updating system files from " & ADwin_InterfaceDir_System, False, True)
                    copySystemFiles = True

                    System.IO.File.Delete(System.IO.Path.Combine(MODEL_CODE_DIR, "ADwin_" & systemFilesDir & ".c"))
                    System.IO.File.Delete(System.IO.Path.Combine(MODEL_CODE_DIR, "ADwinC_" & systemFilesDir & "_HL.c"))

                    Files = System.IO.Directory.GetFiles(ADwin_InterfaceDir_System, "*_wrapper.c")
                    For Each File As String In Files
                        ' Substring drops the library folder and its separator, leaving the bare
                        ' file name: ...\X_T121\a_wrapper.c becomes a_wrapper.c, which is then
                        ' deleted from the code folder.
                        System.IO.File.Delete(System.IO.Path.Combine(MODEL_CODE_DIR, File.Substring(ADwin_InterfaceDir_System.Length + 1)))
                    Next
                    Files = System.IO.Directory.GetFiles(ADwin_InterfaceDir_System, "*.h")
                    For Each File As String In Files
                        System.IO.File.Delete(System.IO.Path.Combine(MODEL_CODE_DIR, File.Substring(ADwin_InterfaceDir_System.Length + 1)))
                    Next
                End If
            End If
            ' ADwin_<folder>.c is copied without overwrite, which works because it is absent here:
            ' either it never existed or the outdated branch deleted it.
            If copySystemFiles Then
                'copy system specific files
                System.IO.File.Copy(System.IO.Path.Combine(ADwin_InterfaceDir_System, "ADwin_" + systemFilesDir + ".c"), _
                                    System.IO.Path.Combine(MODEL_CODE_DIR, "ADwin_" + systemFilesDir + ".c"))
                '  if we are making several models in one app/forms/control, it is possible they reside in different folders 
                '  keep the ADwinC_Gold3_Pro2_T12_HL.c from the first run if it exists for the other runs 
                If Not System.IO.File.Exists(System.IO.Path.Combine(MODEL_CODE_DIR, "ADwinC_" + systemFilesDir + "_HL.c")) Then
                    System.IO.File.Copy(System.IO.Path.Combine(ADwin_InterfaceDir_System, "ADwinC_" + systemFilesDir + "_HL.c"), _
                                        System.IO.Path.Combine(MODEL_CODE_DIR, "ADwinC_" + systemFilesDir + "_HL.c"))
                End If
                ' Wrappers and headers are copied one at a time and only when absent, so files
                ' already in the code folder are kept unless the outdated branch removed them.
                Files = System.IO.Directory.GetFiles(ADwin_InterfaceDir_System, "*_wrapper.c")
                For Each FilePath In Files
                    Dim File As String = FilePath.Substring(ADwin_InterfaceDir_System.Length + 1)
                    If (Not System.IO.File.Exists(System.IO.Path.Combine(MODEL_CODE_DIR, File))) Then
                        System.IO.File.Copy(System.IO.Path.Combine(ADwin_InterfaceDir_System, File), System.IO.Path.Combine(MODEL_CODE_DIR, File))
                    End If
                Next
                Files = System.IO.Directory.GetFiles(ADwin_InterfaceDir_System, "*.h")
                For Each FilePath In Files
                    Dim File As String = FilePath.Substring(ADwin_InterfaceDir_System.Length + 1)
                    If (Not System.IO.File.Exists(System.IO.Path.Combine(MODEL_CODE_DIR, File))) Then
                        System.IO.File.Copy(System.IO.Path.Combine(ADwin_InterfaceDir_System, File), System.IO.Path.Combine(MODEL_CODE_DIR, File))
                    End If
                Next
            End If


            ' compile the C-code generated model file
            If Not compile("arm-linux-gnueabihf-gcc.exe", _
                           Quote(Name + ".c"), " -o " + Quote(System.IO.Path.Combine(MODEL_CODE_DIR, "obj\" & Name + ".o")), _
                           MODEL_CC_OPTS, _
                           MODEL_CODE_DIR, _
                           Name + ".o", True) Then
                ' The generated model source is compiled into obj\<model>.o first. compile returns
                ' False when a doCompile handler reports failure or the process setup throws, and
                ' the build then stops without cleanUpFiles.
                Return False
            End If
            ' create preprocessor file for investigating
            If Not compile("arm-linux-gnueabihf-gcc.exe", _
                           Quote(Name + ".c"), _
                           " -E -S -o " + Quote(System.IO.Path.Combine(MODEL_CODE_DIR, Name & ".i")), _
                           MODEL_CC_OPTS, _
                           MODEL_CODE_DIR, _
                           Name & ".i", True) Then
                ' The -E run writes the preprocessed model source as <model>.i beside the sources;
                ' it is not linked, but a failure here still ends the build.
                Return False
            End If

            ' Fills parList and arrayList from the generated declarations, and reads captions when
            ' enabled, before Parser.exe runs; a missing file stops the build.
            If Not getDataDeclarations(System.IO.Path.Combine(MODEL_CODE_DIR, Name & "_private.h")) Then Return False

            ' Parse the code generated
            If Not compile(System.IO.Path.Combine(ADbasic_Root_DIR, "Parser.exe"), _
                           "", _
                           "", _
                           Name + " " + Quote(MODEL_CODE_DIR) + " /S" + Targetstr + " /" + Prozessor.ToString(), _
                           MODEL_CODE_DIR, _
                           "execute Parser", True) Then
                ' Parser.exe receives the model name, the quoted code folder, /S<target> and
                ' /<processor>, for example Foo "C:\proj\Foo_ert_rtw" /SGIII /T12. The two empty
                ' leading parameters vanish in compile's Trim.
                Return False
            End If

            ' ert_main.c is removed before the folder is listed, so it is not compiled into the
            ' library.
            If System.IO.File.Exists(MODEL_CODE_DIR + "\ert_main.c") Then System.IO.File.Delete(MODEL_CODE_DIR + "\ert_main.c")

            ' Snapshot of every .c file after Parser.exe ran and the support files were copied. It
            ' includes the model source, which is compiled again below after patchModelFile has
            ' changed it, overwriting obj\<model>.o.
            Dim Files_demo() As String = System.IO.Directory.GetFiles(MODEL_CODE_DIR, "*.c")

            ' patchModelFile returns 0 on success and 1 after showing its own message.
            If patchModelFile(MODEL_NAME, MODEL_CODE_DIR) <> 0 Then Return False


            ' make the object files 
            Dim tmp, LibDir As String
            Dim LIBstr As String = ""
            ' Every listed file except ADwinFcn.c, matched ignoring case, becomes obj\<base>.o.
            ' LIBstr gathers the quoted object paths, each followed by a space, ready for the
            ' linker.
            For Each Datei As String In Files_demo
                tmp = System.IO.Path.GetFileNameWithoutExtension(Datei) & ".o"
                LibDir = System.IO.Path.GetFileName(Datei)
                If StrComp(LibDir, "ADwinFcn.c", CompareMethod.Text) <> 0 Then
                    If Not compile("arm-linux-gnueabihf-gcc.exe", _
                                   Quote(Datei), " -o " + Quote(System.IO.Path.Combine(MODEL_CODE_DIR, "obj\" & tmp)), _
                                   MODEL_CC_OPTS, _
                                   MODEL_CODE_DIR, _
                                   LibDir, True) Then Return False
                    LIBstr = LIBstr + """" + MODEL_CODE_DIR + "\obj\" + tmp + """" + " "
                End If
            Next


            ' make the library
            If Not IO.Directory.Exists(Dir_Lib) Then IO.Directory.CreateDirectory(Dir_Lib)
            ' ld -r merges the objects into one relocatable object named <model><suffix>.a in the
            ' library folder, for example Foo_ert_rtw\Foo\Foo.1.a for T121. The whole command sits
            ' in the first parameter; the other two are empty.
            If Not compile("arm-linux-gnueabihf-ld.exe", _
                           "-r -o " + """" + Dir_Lib + "\" & Name + fileSuffix + ".a"" " + LIBstr, _
                           "", "", _
                           MODEL_CODE_DIR, Name + ".a", True) Then
                Return False
            End If

            ' The .lic is deleted because getModelDeclarations appends to it. The .o and .h are
            ' deleted because File.Copy below does not overwrite and would throw on an existing
            ' target.
            Loeschen_wenn_vorhanden(System.IO.Path.Combine(Dir_Lib, Name + fileSuffix & ".lic"))
            Loeschen_wenn_vorhanden(System.IO.Path.Combine(Dir_Lib, Name & ".o"))
            Loeschen_wenn_vorhanden(System.IO.Path.Combine(Dir_Lib, Name & ".h"))

            If System.IO.File.Exists(Dir_Lib + "\rtwtypes.h") Then System.IO.File.Delete(Dir_Lib + "\rtwtypes.h")
            ' The model's own object file is kept beside the library, since cleanUpFiles empties
            ' obj afterwards.
            If System.IO.File.Exists(MODEL_CODE_DIR + "\obj\" + Name + ".o") Then System.IO.File.Copy(MODEL_CODE_DIR + "\obj\" + Name + ".o", Dir_Lib + "\" + Name + ".o")

            'Namen der C-Code funktionen auslesen um diese in ADbasic zu importieren 
            getModelDeclarations(PE, adwinSystemType, Prozessor)
            ' getModelDeclarations, called just above with no editor action, has written the .lic,
            ' .licinfo and ADbasic_C_Lib header; the model and rtwtypes headers are now copied
            ' into the library folder if they exist.
            If System.IO.File.Exists(System.IO.Path.Combine(MODEL_CODE_DIR, Name & ".h")) Then System.IO.File.Copy(System.IO.Path.Combine(MODEL_CODE_DIR, Name & ".h"), System.IO.Path.Combine(Dir_Lib, Name & ".h"))
            If System.IO.File.Exists(System.IO.Path.Combine(MODEL_CODE_DIR, "rtwtypes.h")) Then System.IO.File.Copy(System.IO.Path.Combine(MODEL_CODE_DIR, "rtwtypes.h"), System.IO.Path.Combine(Dir_Lib, "rtwtypes.h"))

            ' Restores the saved model file and empties obj; this runs only on the success path.
            cleanUpFiles("OK", MODEL_NAME, MODEL_CODE_DIR)
        Catch ex As Exception
            ' Every exception from inside the Try ends here. That includes the unsigned-type error
            ' from evaluateLine, a non-numeric number from parAdbasic or arrayAdbasic, and the
            ' processor and system-type checks.
            Select Case Prozessor
                Case eProzessor.T12
                    MsgBox("Error creating " + Name & ".TCx" + vbCrLf & indent + ex.Message, MsgBoxStyle.Critical)
                Case eProzessor.T121
                    MsgBox("Error creating " + Name & ".TC1x" + vbCrLf & indent + ex.Message, MsgBoxStyle.Critical)
            End Select

            Return False
        End Try
        Return True
    End Function


    ''' <summary>
    ''' compile only prepares the Process; a handler of this event is expected to run it and set OK.
    ''' With no handler attached, RaiseEvent does nothing and OK stays True.
    ''' </summary>
    Public Event doCompile(ByVal P As Process, ByVal Meldung As String, ByRef OK As Boolean)

    ''' <summary>
    ''' Builds a Process for fileName in WorkingDir with redirected output and error, and hands it
    ''' to the doCompile handlers. It returns False only when a handler sets OK to False or an
    ''' exception occurs while preparing or raising.
    ''' </summary>
    Public Function compile(ByVal fileName As String, _
                            ByVal Parameter1 As String, _
                            ByVal Parameter2 As String, _
                            ByVal arguments As String, _
                            ByVal WorkingDir As String, _
                            ByVal Meldung As String, Optional ByVal hidden As Boolean = False) As Boolean

        Dim SystemOK As Boolean = True
        Try
            ' The three argument pieces are joined with single spaces and trimmed, so empty
            ' leading pieces leave no blanks: ("", "", "Foo /SX") gives "Foo /SX".
            arguments = Trim(Parameter1 + " " + Parameter2 + " " + arguments)

            Dim make As New Process()
            With make.StartInfo
                .FileName = fileName
                .Arguments = arguments
                If hidden Then
                    .WindowStyle = ProcessWindowStyle.Hidden
                End If
                ' UseShellExecute must be False for standard output and error to be redirected;
                ' hidden only changes the window style.
                .UseShellExecute = False
                .RedirectStandardOutput = True
                .RedirectStandardError = True
                .WorkingDirectory = WorkingDir
            End With

            RaiseEvent doCompile(make, "-> " & Meldung, SystemOK)

        Catch ex As Exception
            Return False
        End Try
        Return SystemOK
    End Function

    ''' <summary>
    ''' Restores the source for the active mode by deleting the current file and moving
    ''' &lt;name&gt;.save back in its place, then deletes every .o file in obj.
    ''' </summary>
    Public Sub cleanUpFiles(status As String, Model_Name As String, MODEL_CODE_DIR As String)
        If MATLABR2020 Then
            If System.IO.File.Exists(System.IO.Path.Combine(MODEL_CODE_DIR, Model_Name & ".c")) Then
                System.IO.File.Delete(System.IO.Path.Combine(MODEL_CODE_DIR, Model_Name + ".c"))
                System.IO.File.Move(System.IO.Path.Combine(MODEL_CODE_DIR, Model_Name + ".c.save"), System.IO.Path.Combine(MODEL_CODE_DIR, Model_Name + ".c"))
            End If
        Else
            If System.IO.File.Exists(MODEL_CODE_DIR + "\" + Model_Name + "_private.h") Then
                System.IO.File.Delete(MODEL_CODE_DIR + "\" + Model_Name + "_private.h")
                System.IO.File.Move(MODEL_CODE_DIR + "\" + Model_Name + "_private.h.save", MODEL_CODE_DIR + "\" + Model_Name + "_private.h")
            End If
        End If

        ' The object files are no longer needed once the .a exists, and the model object has
        ' already been copied to the library folder.
        Dim dummy As String() = System.IO.Directory.GetFiles(MODEL_CODE_DIR + "\obj", "*.o")
        For c As Integer = 0 To dummy.Length - 1
            If System.IO.File.Exists(dummy(c)) Then System.IO.File.Delete(dummy(c))
        Next c

    End Sub


    ''' <summary>
    ''' Makes the generated model source include the extra headers, once only: if the text already
    ''' contains #define __Is_Process__ the file is left unchanged. The define and a var.h include
    ''' go right after the include of &lt;model&gt;.h, and an ADsimDefines.h include right after the
    ''' include of &lt;model&gt;_private.h. An anchor that is not found, or found at position 0,
    ''' skips that insertion. It returns 1 after a message on any exception, otherwise the Integer
    ''' default 0.
    ''' </summary>
    Public Function patchModelFile(Model_name As String, MODEL_CODE_DIR As String) As Integer
        Try
            Dim includeAnchor As String = "#include " & Quote(Model_name & ".h")

            Dim preProcessorVariableName As String = "#define __Is_Process__ "
            ' This anchor includes the CRLF, so it matches only when that include ends a Windows
            ' line, and the new include lands on the following line.
            Dim privateHeaderName As String = "#include " & Quote(Model_name & "_private.h") & vbCrLf

            Dim sourcepath As String = System.IO.Path.Combine(MODEL_CODE_DIR, Model_name & ".c")
            Dim sourceCodeString As String = System.IO.File.ReadAllText(sourcepath)
            If Not sourceCodeString.Contains(preProcessorVariableName) Then
                Dim insertPos As Integer = sourceCodeString.IndexOf(includeAnchor)
                If insertPos > 0 Then
                    ' For model Foo, the text after #include "Foo.h" gains a line with the define
                    ' and a line including var.h; the private-header anchor is then searched in
                    ' the changed text.
                    sourceCodeString = sourceCodeString.Insert(insertPos + includeAnchor.Length, vbCrLf & "#define __Is_Process__ " + vbCrLf + "#include " + Quote("var.h") + " " + vbCrLf)
                End If

                insertPos = sourceCodeString.IndexOf(privateHeaderName)
                If insertPos > 0 Then
                    sourceCodeString = sourceCodeString.Insert(insertPos + privateHeaderName.Length, vbCrLf & "#include " + Quote("ADsimDefines.h") + vbCrLf)
                End If
                System.IO.File.WriteAllText(sourcepath, sourceCodeString)
            End If
        Catch ex As Exception
            MsgBox("Error patching the source file: " + Model_name + ".c" + vbCrLf + ex.Message, MsgBoxStyle.Critical)
            Return 1
        End Try

    End Function

    ' returns true with no error message
    Public Function getDataDeclarations(Datei As String) As Boolean
        ' Name und Datentyp Variablen ausgelsen
        Dim declareState As declarationRange = declarationRange.None
        ' Collects parameter and array declarations from a generated model file into parList and
        ' arrayList through evaluateLine, then optionally reads block captions. variableBack keeps
        ' the line before a declaration block, or the comment line of a declaration pair, and is
        ' passed on as simLine, where the <S..> system number for captions comes from. It returns
        ' False when a needed file is missing; exceptions from evaluateLine reach the caller.
        Dim variableBack As String = ""
        Dim variable As String = ""
        Dim ReturSave As Boolean = True
        Dim allLines As String()
        Dim pos As Integer

        If MATLABR2020 Then
            pos = Datei.IndexOf("_private.h")
            If pos > 0 Then
                Datei = Datei.Substring(0, pos) + ".c"
            End If
        End If
        ' ISO-8859-15 is used for all generated files read here and in readSimulinkCaptions.
        Dim encoding As Text.Encoding = Text.Encoding.GetEncoding("ISO-8859-15")

        If Not System.IO.File.Exists(Datei) Then
            OutPutFenster.NeueZeile("Error: Missing file. File: " & Datei, False, True)
            Return False
        Else
            allLines = System.IO.File.ReadAllLines(Datei, encoding)

            If MATLABR2020 Then
                Dim multiLine As String = ""
                Dim InfoBlockADwinStart As String = "@@InfoADwinBlock@@ "
                Dim InfoBlockADwinEnd As String = "@@InfoADwinBlock@@End"
                ' A block starts at a line containing "@@InfoADwinBlock@@ " and ends at one
                ' containing "@@InfoADwinBlock@@End". A one-line block is evaluated at once with
                ' the text between the markers. Otherwise the text after the start marker and
                ' every later line are joined without separators until the end line, whose text
                ' before the marker completes the declaration. variable always holds the previous
                ' line, so variableBack becomes the line just above the start marker.
                For Each line As String In allLines
                    ' searches for start of simulink variables
                    If InStr(line, InfoBlockADwinStart, CompareMethod.Binary) > 0 Then
                        ' list of variable declarations from simulink
                        variableBack = variable
                        ' found single line declare
                        If InStr(line, InfoBlockADwinEnd, CompareMethod.Binary) > 0 Then
                            declareState = declarationRange.None
                            multiLine = getInBetween(line, InfoBlockADwinStart, InfoBlockADwinEnd)
                            evaluateLine(multiLine, variableBack)
                        Else
                            declareState = declarationRange.arrayStart
                        End If
                    End If

                    Select Case declareState

                        Case declarationRange.arrayStart ' found start and starting in next line
                            ' The start line is handled in the same pass: the check above sets
                            ' arrayStart, and this case takes the text after the marker.
                            multiLine = getInBetween(line, InfoBlockADwinStart)
                            declareState = declarationRange.arrayLine1

                        Case declarationRange.arrayLine1
                            If InStr(line, InfoBlockADwinEnd, CompareMethod.Binary) > 0 Then
                                multiLine &= getInBetween(line, "", InfoBlockADwinEnd)
                                evaluateLine(multiLine, variableBack)
                                declareState = declarationRange.None
                            Else
                                multiLine &= line
                            End If

                    End Select
                    variable = line
                Next line
                ' After the model file, ADwinFcn.c in the same folder is scanned by a recursive
                ' call when it exists. The recursive call returns here, so the caption step runs
                ' once, for the model file only.
                If Not Datei.IndexOf("ADwinFcn.c") > 0 Then
                    Dim FilePath As String = System.IO.Path.Combine(System.IO.Path.GetDirectoryName(Datei), "ADwinFcn.c")
                    If System.IO.File.Exists(FilePath) Then
                        If Not getDataDeclarations(FilePath) Then
                            Return False
                        End If
                    End If
                Else
                    Return ReturSave
                End If
            Else ' code for MATLABR2016b                'Zeilen zusammenfassen für Zeilenumbruch im Array!!!!
                ' In this format, each imported-states comment is followed by lines that come in
                ' pairs, a comment line and then its declaration, until a line containing #endif.
                Dim ReadFirstComment As String = "/* Imported (extern) pointer states */"
                Dim ReadSecondComment As String = "/* Imported (extern) states */"
                Dim StopComment As String = "ADwin"
                Dim ChkEndLoop As String = "#endif"

                For Each line As String In allLines

                    ' Start der Arrays finden
                    If InStr(line, ReadSecondComment, CompareMethod.Binary) > 0 Then declareState = declarationRange.arrayStart
                    If InStr(line, ReadFirstComment, CompareMethod.Binary) > 0 Then declareState = declarationRange.arrayStart
                    ' Stopcomment erkennen
                    If declareState <> declarationRange.None And InStr(line, ChkEndLoop, CompareMethod.Binary) > 0 Then
                        Exit For
                    End If
                    ' Daten auslesen
                    Select Case declareState
                        ' The header line itself only advances the state; the next line is taken
                        ' as the pair's comment, and the one after as its declaration.
                        Case declarationRange.arrayStart
                            declareState = declarationRange.arrayLine1
                        Case declarationRange.arrayLine1
                            declareState = declarationRange.arrayLine2
                            variableBack = line
                        Case declarationRange.arrayLine2
                            variable = line
                            ' Zeilenpaare finden 

                            line = getInBetween(line, "", "*" + StopComment) + " " + getInBetween(variableBack, "/*", "*/")
                            evaluateLine(line, variable)
                            declareState = declarationRange.arrayLine1
                    End Select
                Next line
            End If


            ' process captions from simulink file
            If importSimulinkCaptions Then
                ' The model header name comes from the scanned file: ...\Foo_private.h and, in
                ' R202 mode, ...\Foo.c both give ...\Foo.h. A missing header is an error only when
                ' captions are enabled.
                pos = Datei.IndexOf("_private.h")
                If pos < 0 Then
                    pos = Datei.LastIndexOf(".")
                End If
                Datei = Datei.Substring(0, pos) + ".h"
                If Not System.IO.File.Exists(Datei) Then
                    OutPutFenster.NeueZeile("Error: Missing file. File: " & Datei, False, True)
                    Return False
                Else
                    readSimulinkCaptions(Datei)
                End If
            End If

        End If
        Return ReturSave
    End Function

    ''' <summary>
    ''' Classifies one declaration text: array tags add an arrayAdbasic through addToArraylist,
    ''' parameter tags add a parAdbasic, and any other text is ignored. The number comes from
    ''' &lt;NO:n&gt; and an array's size from &lt;SIZE:n&gt;, and simLine is stored for the later
    ''' caption match.
    ''' </summary>
    Public Sub evaluateLine(ByVal line As String, ByVal simLine As String)

        Const ADwinFIFOInArray As String = "ADwinFifoIn "
        Const ADwinFIFOOutArray As String = "ADwinFifoOut "
        Const ADwinDataArray As String = "ADwinData "
        Const ADwinParArray As String = "ADwinPar "
        Const ADwinFParArray As String = "ADwinFPar "
        Const appendText As String = "ADwin"
        Const startNoToken As String = "<NO:"
        Const startSizeToken As String = "<SIZE:"
        Const endToken As String = ">"


        If line.Contains(ADwinFIFOInArray) Or line.Contains(ADwinFIFOOutArray) Or line.Contains(ADwinDataArray) Then

            ' Only ADwinData marks a normal array. FIFO in and out arrays keep their size, while a
            ' data array tagged <SIZE:100> is declared with length 99; a size that is not an
            ' integer passes through unchanged.
            Dim isFifoArray As Boolean = Not line.Contains(ADwinDataArray)
            Dim arrayNo As String = getInBetween(line, startNoToken, endToken)
            Dim arraySize As String = getInBetween(line, startSizeToken, endToken)
            'only decrement length for normal arrays, not return buffers
            Dim ret As Integer
            If Not isFifoArray Then
                If Integer.TryParse(arraySize, ret) Then
                    'FIFO arrays are just n followed by one 1 element, type double - there is no extra length necessary like for normal arrays
                    arraySize = (ret - 1).ToString()
                End If
            End If

            ' The C type is the text before the first ADwin, with its last character cut and
            ' blanks trimmed, then the part between * and [ where those exist. "real_T *ADwinData
            ' ..." gives "real_T *", then "real_T", which maps to Float64.
            Dim dataType As String = getInBetween(line, "", appendText)
            dataType = Left(dataType, dataType.Length - 1).Trim()
            dataType = getInBetween(dataType, "*", "[")
            ' Unsigned types throw, which ends the whole build with a message naming DATA_<n>; any
            ' type not listed passes unchanged into the Dim line.
            Select Case dataType
                Case "boolean_T"
                    dataType = "Long"

                Case "int8_T"
                    dataType = "Byte"

                Case "int16_T"
                    dataType = "Short"

                Case "int32_T"                       '"Byte", "", "Short", "", "Long", "Int64", "Float32", "Float64"
                    dataType = "Long"

                Case "int64_T"
                    dataType = "Int64"

                Case "real32_T"
                    dataType = "Float32"

                Case "real_T"
                    dataType = "Float64"

                Case "uint8_T", "uint16_T", "uint32_T", "uint64_T"
                    Throw New Exception("Data type " + dataType + " is not allowed in ADbasic. Change array DATA_" + arrayNo + " in Simulink to a valid data type and recompile.")
            End Select

            addToArraylist(arrayNo, arraySize, dataType, isFifoArray, simLine)

            ' process parameters           
        ElseIf line.Contains(ADwinParArray) Or line.Contains(ADwinFParArray) Then

            ' read FPar
            Dim isFloat As Boolean
            ' read No
            Dim parNo As String
            ' ADwinFPar marks a float parameter; the tag ADwinPar does not occur inside ADwinFPar,
            ' so the two cannot be confused.
            isFloat = line.Contains(ADwinFParArray)
            parNo = getInBetween(line, startNoToken, endToken)
            ' check if already existing in list with the same type
            Dim doubletEntry As Boolean = False
            For Each par As parAdbasic In parList
                If par.parNo.ToString = parNo Then
                    If par.parIsFloat = isFloat Then
                        doubletEntry = True
                        Exit For
                    End If
                End If
            Next
            If Not doubletEntry Then
                Dim newPar As New parAdbasic(parNo, simLine, isFloat)
                parList.Add(newPar)
            End If
        End If
    End Sub


    ''' <summary>
    ''' Unlike parameters, arrays are unique by number alone: a second entry for number 3 is dropped
    ''' even if its type or FIFO flag differ. Number 5, size 10, Float64 and FIFO give #Define
    ''' Data_5_length 10 and Dim Data_5[Data_5_length] As Float64 As Fifo.
    ''' </summary>
    Public Sub addToArraylist(ByVal arrayNo As String, _
                              ByVal arraySize As String, _
                              ByVal arrayDataType As String, _
                              ByVal isFifoArray As Boolean, _
                              ByVal simLine As String)


        ' check if already existing in list with the same type
        Dim doubletEntry As Boolean = False
        For Each Arr As arrayAdbasic In arrayList
            If Arr.arrayNo.ToString = arrayNo Then
                doubletEntry = True
                Exit For
            End If
        Next

        If Not doubletEntry Then
            Dim dima As String = "#Define Data_" + arrayNo + "_length " + arraySize
            Dim dim2 As String = "Dim Data_" + arrayNo + "[Data_" + arrayNo + "_length] As " + arrayDataType
            If isFifoArray Then
                dim2 += " As Fifo"
            End If
            Dim newArr As New arrayAdbasic(dima, dim2, arrayNo, simLine)
            arrayList.Add(newArr)
        End If

    End Sub

    ''' <summary>
    ''' Assigns captions from the system hierarchy comment of the model header. From the marker line
    ''' on, each line holding '&lt;S after its first character yields a system number and a caption.
    ''' For  * '&lt;S12&gt;' : 'Foo/In Block/Gain 1' the number is '&lt;S12&gt; with its quote then
    ''' dropped, giving &lt;S12&gt;, the same form parAdbasic and arrayAdbasic store. The caption is
    ''' the text after the first / up to the next quote, with / turned into _ and blanks removed:
    ''' In_Block_Gain1.
    ''' </summary>
    Public Sub readSimulinkCaptions(ByVal Datei As String)

        Dim readSystemCaptions As Boolean = False
        Dim simSystemNo As String
        Dim simCaption As String
        Const sim_system_end As String = ">"

        Dim encoding As Text.Encoding = Text.Encoding.GetEncoding("ISO-8859-15")
        Dim allLines As String() = System.IO.File.ReadAllLines(Datei, encoding)
        For Each line As String In allLines
            If InStr(line, "* Here is the system hierarchy for this model", CompareMethod.Binary) > 0 Then
                readSystemCaptions = True
            End If

            If readSystemCaptions Then
                If line.IndexOf("'<S") > 0 Then
                    simSystemNo = getInBetween(line, "'<S", sim_system_end, True)
                    simSystemNo = simSystemNo.Substring(1)
                    simCaption = getInBetween(line, "/", "'")
                    simCaption = simCaption.Replace("/", "_")
                    simCaption = simCaption.Replace(" ", "")

                    ' Every parameter and array with the same system number gets the caption; a
                    ' later line for the same number overwrites an earlier one.
                    For idx As Integer = 0 To parList.Count - 1
                        If parList(idx).parSystemNo = simSystemNo Then
                            parList(idx).parCaption = Trim(simCaption)
                        End If
                    Next

                    ' cleanup for fifo arrays, intOUT target block contains also postfix "_ADwinFifoOut", "_ADwinFifoIn"
                    If line.EndsWith("/If Action Write Fifo/ADwinFifoOut'") Then
                        simCaption = simCaption.Replace("_IfActionWriteFifo", "")
                        simCaption = simCaption.Replace("_ADwinFifoOut", "")
                        simCaption = simCaption.Replace("_ADwinFifoIn", "")
                    End If
                    For idx As Integer = 0 To arrayList.Count - 1
                        If arrayList(idx).systemNo = simSystemNo Then
                            arrayList(idx).caption = Trim(simCaption)
                            ' A non-empty caption replaces every Data_<n> in the define and Dim
                            ' lines: Dim Data_3[Data_3_length] As Float64 becomes Dim
                            ' Gain1[Gain1_length] As Float64.
                            If arrayList(idx).caption <> "" Then
                                arrayList(idx).defineLine = Replace(arrayList(idx).defineLine, arrayList(idx).arrayName, arrayList(idx).caption)
                                arrayList(idx).declarationLine = Replace(arrayList(idx).declarationLine, arrayList(idx).arrayName, arrayList(idx).caption)
                            End If
                        End If
                    Next

                End If
            End If

        Next
    End Sub


    ''' <summary>
    ''' Returns the text between startStr and endStr. An empty or missing start means the text
    ''' begins at 0, and an empty or missing end means it runs to the end; the end is searched from
    ''' the start marker's own position. Without doInclude the start marker is cut and the end
    ''' marker excluded; with doInclude the start marker is kept and a found end marker added. Any
    ''' exception yields "". ("a&lt;NO:3&gt;b", "&lt;NO:", "&gt;") gives 3, and ("x '&lt;S7&gt;' y",
    ''' "'&lt;S", "&gt;", True) gives '&lt;S7&gt;.
    ''' </summary>
    Public Function getInBetween(ByVal text As String, ByVal startStr As String, Optional ByVal endStr As String = "", Optional doInclude As Boolean = False) As String
        Try
            Dim posStart As Integer = 0
            Dim posEnd As Integer = text.Length
            Dim isFoundStart As Boolean = False
            Dim isFoundEnd As Boolean = False

            If startStr <> "" Then
                posStart = text.IndexOf(startStr)
                If posStart < 0 Then
                    posStart = 0
                Else
                    isFoundStart = True
                End If
            End If
            If endStr <> "" Then
                posEnd = text.IndexOf(endStr, posStart)
                If posEnd < 0 Then
                    posEnd = text.Length
                Else
                    isFoundEnd = True
                End If
            End If
            If doInclude Then
                If isFoundEnd Then
                    posEnd += endStr.Length
                End If
            Else
                If isFoundStart Then
                    posStart += startStr.Length
                End If
            End If
            Return text.Substring(posStart, posEnd - posStart)
        Catch ex As Exception
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Reads the entry-point prototypes from &lt;Pfad&gt;\&lt;model&gt;.h and the fixed step from
    ''' &lt;Pfad&gt;\&lt;model&gt;.rtw, then acts by BasAction. Demo writes a whole program into Se,
    ''' Patchen rewrites the marked regions of Se, and none, as used by MakeLib, writes the .lic,
    ''' .licinfo and ADbasic_C_Lib header. A header without the entry-point comment only produces an
    ''' error line.
    ''' </summary>
    Public Function getModelDeclarations(ByVal Pe As FProject.ClassProjektEintrag, _
                                         ByVal adwinSystemType As FCompilerOptions.eADwinSystem, _
                                         ByVal Prozessor As eProzessor, _
                                         Optional ByVal BasAction As eBasAction = eBasAction.none, _
                                         Optional ByVal Se As MySyntaxEdit = Nothing, _
                                         Optional ByVal Rel_Pfad_zur_RTW As String = "") As Integer

        Dim Full_HDatei As String = System.IO.Path.Combine(Pe.Pfad, System.IO.Path.ChangeExtension(Pe.Dateiname, ".h"))
        Dim OUTPUT_DIR As String = System.IO.Directory.GetParent(Pe.Pfad).FullName
        Dim MODEL_NAME As String = System.IO.Path.GetFileNameWithoutExtension(Pe.Dateiname)
        Dim Model_Pfad As String = Pe.Pfad

        Me.Rel_Pfad_zur_RTW = Rel_Pfad_zur_RTW

        If Not System.IO.File.Exists(Full_HDatei) Then
            Fehlermeldung(eFehlermeldung.Datei_nicht_gefunden, Full_HDatei)
            Exit Function
        End If

        OutPutFenster.NeueZeile("-> Reading data from RTW file...", False, True)

        Dim FileContent As String = System.IO.File.ReadAllText(Full_HDatei)
        ' Variablen lesen
        If FileContent.Contains("/* Model entry point functions */") Then
            Dim posStart As Integer
            Dim posEnd As Integer
            Dim tmp As String

            posStart = FileContent.LastIndexOf("/* Model entry point functions */")
            posEnd = FileContent.IndexOf(";", posStart)
            tmp = FileContent.Substring(posStart, posEnd - posStart + 1).Trim()
            ' get name of init function
            posStart = tmp.LastIndexOf(" ") + 1
            posEnd = tmp.IndexOf("(")
            INITIALIZE_NAME = tmp.Substring(posStart, posEnd - posStart)
            ' find step + terminate function
            If FileContent.Contains("/* Customized model step function */") Then
                posStart = FileContent.LastIndexOf("/* Customized model step function */") + "/* Customized model step function */".Length
                posEnd = FileContent.IndexOf(";", posStart)
            Else
                posStart = FileContent.LastIndexOf("/* Model entry point functions */")
                posEnd = FileContent.IndexOf(";", posStart)
                posStart = posEnd + 1
                posEnd = FileContent.IndexOf(";", posStart)
            End If
            Dim m_step As String = FileContent.Substring(posStart, posEnd - posStart + 1).Trim()
            ' With at least two blanks the first word is dropped, turning "extern real_T
            ' Foo_step(real_T u);" into "real_T Foo_step(real_T u);". Line breaks followed by a
            ' blank are then removed, so the prototype is one line for cParsedFunction and the C
            ' header.
            posStart = m_step.IndexOf(" ")
            posEnd = m_step.LastIndexOf(" ")
            If posEnd > posStart Then
                m_step = m_step.Substring(posStart).Trim()
            End If
            m_step = m_step.Replace(vbCrLf + " ", "")

            ' With a customized step function the terminate name is <model>_terminate; otherwise
            ' it is the last word before ( in the third statement after the entry-point comment.
            If FileContent.Contains("/* Customized model step function */") Then
                TERMINATE_NAME = MODEL_NAME + suffixTerminate
            Else
                ' get name of terminate function
                posStart = FileContent.LastIndexOf("/* Model entry point functions */")
                posEnd = FileContent.IndexOf(";", posStart)
                posStart = posEnd + 1
                posEnd = FileContent.IndexOf(";", posStart)
                posStart = posEnd + 1
                posEnd = FileContent.IndexOf(";", posStart)
                Dim m_terminate As String = FileContent.Substring(posStart, posEnd - posStart + 1).Trim()
                posStart = m_terminate.LastIndexOf(" ") + 1
                posEnd = m_terminate.IndexOf("(")
                TERMINATE_NAME = m_terminate.Substring(posStart, posEnd - posStart)
            End If

            ' get fixed step time from .rtw file
            Dim FilePathRTW As String = System.IO.Path.Combine(Model_Pfad, MODEL_NAME + ".rtw")
            Dim ContentRTW As String = System.IO.File.ReadAllText(FilePathRTW)
            ' The first FixedStep entry followed by digits, dots, e or minus is kept as text, so
            ' FixedStep 1e-4 gives 1e-4. Without a match 0.001 is used with a warning, and
            ' addRangeLines writes this text into the Processdelay line.
            Dim regExFixedStep As New Text.RegularExpressions.Regex("\s*FixedStep\s*([\d\.e\-]+)")
            Dim regMatch As Text.RegularExpressions.Match = regExFixedStep.Match(ContentRTW)
            If (regMatch.Success) Then
                _FixedStep = regMatch.Groups(1).Value.ToString()
                OutPutFenster.NeueZeile("-> Found Fixed Step time " & _FixedStep & " seconds", False, True)
            Else
                _FixedStep = "0.001"
                OutPutFenster.NeueZeile("-> Warning: Missing Fixed Step time, using default value " & _FixedStep & " seconds. File: " & MODEL_NAME + ".rtw", False, True)
            End If

            ' Parses the step prototype into the ADbasic declaration, the call text and one Dim
            ' line per argument.
            Dim parsedFunction As New cParsedFunction(m_step)

            If BasAction = eBasAction.Demo Then

                OutPutFenster.NeueZeile("-> Writing ADbasic code", False, True)
                ' Demo: the data declarations are read from the model files, the region list is
                ' reset to hold only generated regions, the full program replaces the editor text,
                ' and those regions are collapsed after formatting.
                If getDataDeclarations(System.IO.Path.Combine(Model_Pfad, MODEL_NAME + "_private.h")) Then

                    Regions_Zuklappen_Init(Nothing)
                    Se.Text = CreateADbasicFile(parsedFunction, MODEL_NAME, OUTPUT_DIR, adwinSystemType, Prozessor, Nothing)

                    ' Reformat
                    Se.Selection.SmartFormatDocument()

                    'Schließen von Region bei Start
                    Regions_Zuklappen(Se)

                End If
            ElseIf BasAction = eBasAction.Patchen Then

                OutPutFenster.NeueZeile("-> Updating ADbasic code", False, True)

                ' Patchen: the regions the user has collapsed are recorded first. The program text
                ' is generated only to fill Patchinfo, and its returned string is discarded. Patch
                ' then replaces the matching ranges, and the recorded and generated regions are
                ' collapsed again.
                Dim Patchinfo As New cPatchInfo
                If getDataDeclarations(System.IO.Path.Combine(Model_Pfad, MODEL_NAME + "_private.h")) Then

                    Regions_Zuklappen_Init(Se)
                    CreateADbasicFile(parsedFunction, MODEL_NAME, OUTPUT_DIR, adwinSystemType, Prozessor, Patchinfo)
                    Patchinfo.Patch(Se, adwinSystemType, Prozessor)

                    ' Reformat
                    Se.Selection.SmartFormatDocument()

                    'Schließen von Region bei Start
                    Regions_Zuklappen(Se)

                End If
            Else
                ' Schreibend || Write fuctions
                OutPutFenster.NeueZeile("-> " & MODEL_NAME & ".lic", False, True)


                Dim sb As New System.Text.StringBuilder
                'Export functions to ".lic" file:

                Dim List As String = OUTPUT_DIR
                ' The path is <output>\<model>_ert_rtw\<model>\<model><suffix>.lic, the same file
                ' MakeLib deleted in its library folder, so the appending writer starts it anew.
                List = System.IO.Path.Combine(List, MODEL_NAME & "_ert_rtw")
                List = System.IO.Path.Combine(List, MODEL_NAME)
                List = System.IO.Path.Combine(List, MODEL_NAME & fileSuffix & ".lic")

                ' With Foo on T12 this reads PROTOTYP Lib_Sub Foo_initialize()
                ' CNAME("Foo_initialize") Lib("Foo.a") Include(".\ADbasic_C_Lib.h").
                sb.AppendLine("PROTOTYP Lib_Sub " & INITIALIZE_NAME & "() CNAME(""" & INITIALIZE_NAME & """) Lib(""" + MODEL_NAME + fileSuffix + ".a"") Include("".\ADbasic_C_Lib" & fileSuffix & ".h"")")

                ' A step with a return type becomes a Lib_Function ending in As <type>; a void
                ' step becomes a Lib_Sub.
                If parsedFunction.RetValue <> "" Then
                    sb.AppendLine("PROTOTYP Lib_Function " + parsedFunction.ADbasicDeclaration + " As " + parsedFunction.RetValue + " " + "CNAME(""" & parsedFunction.FunctionsName & """) Lib(""" + MODEL_NAME + fileSuffix + ".a"") Include("".\ADbasic_C_Lib" & fileSuffix & ".h"")")
                Else
                    sb.AppendLine("PROTOTYP Lib_Sub " + parsedFunction.ADbasicDeclaration + " " + "CNAME(""" & parsedFunction.FunctionsName & """) Lib(""" & MODEL_NAME & fileSuffix + ".a"") Include("".\ADbasic_C_Lib" & fileSuffix & ".h"")")
                End If

                sb.AppendLine("PROTOTYP Lib_Sub " + TERMINATE_NAME & "() CNAME(""" + TERMINATE_NAME + """) Lib(""" + MODEL_NAME + fileSuffix + ".a"") Include("".\ADbasic_C_Lib" & fileSuffix & ".h"")")

                Using sw As New System.IO.StreamWriter(List, True)
                    sw.WriteLine(sb.ToString)
                End Using

                OutPutFenster.NeueZeile("-> " & MODEL_NAME & ".licinfo", False, True)
                ' The info file is the .lic path plus info, for example Foo.1.licinfo. It is
                ' deleted and written again with the same three entries, each preceded by a '''
                ' description line.
                List &= "info"
                If System.IO.File.Exists(List) Then System.IO.File.Delete(List)

                Dim sbInfo As New System.Text.StringBuilder
                sbInfo.AppendLine("'ADBASIC-SYSTEM-FILE--V1.00--0000--0000--LIB--ALL")
                sbInfo.AppendLine("'''Initializes the code of Simulink model " & MODEL_NAME)
                sbInfo.AppendLine("Lib_Sub " & INITIALIZE_NAME & "()")
                sbInfo.AppendLine("'''Runs the code of Simulink model " & MODEL_NAME)
                If parsedFunction.RetValue <> "" Then
                    sbInfo.AppendLine("Lib_Function " + parsedFunction.ADbasicDeclaration + " As " + parsedFunction.RetValue)
                Else
                    sbInfo.AppendLine("Lib_Sub " + parsedFunction.ADbasicDeclaration)
                End If
                sbInfo.AppendLine("'''Terminates the code of Simulink model " & MODEL_NAME)
                sbInfo.AppendLine("Lib_Sub " & TERMINATE_NAME & "()")

                Using sw As New System.IO.StreamWriter(List, True)
                    sw.WriteLine(sbInfo.ToString)
                    sw.Close()
                End Using

                ' reload Licinfo information
                RaiseEvent LicInfoNeuLaden(List)

                ' schreibend || write functions: Beispiel -> ADbasic_C_Lib.h
                OutPutFenster.NeueZeile("-> " & MODEL_NAME & ".h", False, True)

                ' The C header goes to <Pfad>\<model>\ADbasic_C_Lib<suffix>.h, the name the .lic
                ' prototypes include; it declares init, the step prototype text and terminate
                ' inside an include guard.
                List = Pe.Pfad
                List = System.IO.Path.Combine(List, MODEL_NAME)
                List = System.IO.Path.Combine(List, "ADbasic_C_Lib" & fileSuffix & ".h")

                If System.IO.File.Exists(List) Then System.IO.File.Delete(List)

                Dim sb2 As New System.Text.StringBuilder
                sb2.AppendLine("#ifndef __ADbasic_C_Lib_h__")
                sb2.AppendLine("#define __ADbasic_C_Lib_h__")
                sb2.AppendLine("")
                sb2.AppendLine("#include ""rtwtypes.h""")
                sb2.AppendLine("")
                sb2.AppendLine("void " + INITIALIZE_NAME + "(void);")
                sb2.AppendLine(m_step)
                sb2.AppendLine("void " + TERMINATE_NAME + "(void);")
                sb2.AppendLine("")
                sb2.AppendLine("#endif //__ADbasic_C_Lib_h__")

                Using sw As New System.IO.StreamWriter(List, True)
                    sw.WriteLine(sb2.ToString)
                    sw.Close()
                End Using
            End If


        Else
            ' No files are written in this case; MakeLib carries on with its remaining header
            ' copies.
            OutPutFenster.NeueZeile("Error: Missing information in RTW file. File: " & MODEL_NAME & ".rtw", False, True)

        End If

    End Function


    ''' <summary>
    ''' For each remembered text, hides the first outline range whose display text starts with it;
    ''' later ranges with the same prefix stay open.
    ''' </summary>
    Public Sub Regions_Zuklappen(ByVal se As SyntaxEdit)
        Dim Liste As New List(Of IRange)
        CType(se.Outlining, QWhale.Editor.ICollapsable).GetOutlineRanges(Liste)

        For Each Eintrag As String In RegionsZuklappen
            For Each r As OutlineRange In Liste
                If r.DisplayText.StartsWith(Eintrag) Then
                    r.Visible = False
                    Exit For
                End If
            Next
        Next

    End Sub

    ''' <summary>
    ''' Starts a new collapse list. With an editor given, the display texts of its currently hidden
    ''' ranges, except "...", are kept so a patch does not reopen what the user closed;
    ''' addRangeLines then adds the generated region headers.
    ''' </summary>
    Public Sub Regions_Zuklappen_Init(ByVal se As SyntaxEdit)
        RegionsZuklappen = New List(Of String)

        If se IsNot Nothing Then
            'Code initialisieren für Regionen zu diesem Zeitpunkt zugeklappt sein sollen 
            Dim Liste As New List(Of IRange)
            CType(se.Outlining, QWhale.Editor.ICollapsable).GetOutlineRanges(Liste)

            For Each r As OutlineRange In Liste
                If Not r.Visible Then
                    If r.DisplayText <> "..." Then RegionsZuklappen.Add(r.DisplayText)
                End If
            Next
        End If
    End Sub


    ''' <summary>
    ''' Selects what getModelDeclarations does after reading the prototypes; none is the default,
    ''' used by MakeLib.
    ''' </summary>
    Public Enum eBasAction
        none
        Demo
        Patchen
    End Enum


    ''' <summary>
    ''' Target processor; its name is passed to Parser.exe as /T12 or /T121, and it selects
    ''' fileSuffix and the Processdelay divisor.
    ''' </summary>
    Public Enum eProzessor
        T12
        T121
    End Enum

    ''' <summary>
    ''' Builds the complete program text in section order: import, includes, variables, LowInit,
    ''' Init, Event and Finish, filling the matching Patchinfo entries through addRangeLines. count
    ''' indexes insertRange, so it must advance once per section. At Init it moves past index 3
    ''' without calling addRangeLines, so that label gets only a comment and Patchinfo.Init stays
    ''' empty. It throws for a system type other than ProII, X or GoldIII.
    ''' </summary>
    Public Function CreateADbasicFile(ByVal Fc As cParsedFunction, ByVal Model_Name As String, ByVal OUTPUT_DIR As String, ByVal adwinSystemType As FCompilerOptions.eADwinSystem, ByVal Prozessor As eProzessor, Optional ByVal Patchinfo As cPatchInfo = Nothing) As String
        'Writes an ADbasic AB_File
        Dim encoding As Text.Encoding = Text.Encoding.GetEncoding("ISO-8859-15")

        'Neue Patchinfo wenn kein Patchinfo Übergeben wurde 
        If Patchinfo Is Nothing Then Patchinfo = New cPatchInfo

        Dim sb As New System.Text.StringBuilder
        Dim RetValue As Boolean = (Fc.RetValue <> "")
        Dim RetValuenstr As String = Fc.RetValue
        Dim ADbasic_Aufruf As String = Fc.ADbasicAufruf


        ' Set again from the processor, since Demo and Patchen reach this without MakeLib having
        ' set it.
        Select Case Prozessor
            Case eProzessor.T12
                fileSuffix = ""
            Case eProzessor.T121
                fileSuffix = ".1"
            Case Else

        End Select


        ' 0 => Import Funktionen
        ' 1 => Variablen
        ' 2 => Init-Teil Low   ' This part of the program is executed with high priority. Interrupting other processes for this priority, generate a Process low initialization.
        ' 3 => Init-Teil
        ' 4 => Event-Teil
        ' 5 => Finish-Teil

        ' 1. Variablen
        Dim count As Integer = 0


        addRangeLines(sb, count, RetValue, RetValuenstr, ADbasic_Aufruf, Model_Name, OUTPUT_DIR, Fc, Patchinfo.Import, Prozessor)

        sb.AppendLine("")
        sb.AppendLine("'include instructions for ADwin hardware")
        Select Case adwinSystemType
            Case FCompilerOptions.eADwinSystem.ProII
                sb.AppendLine("#Include ADwinPro_All.inc")
            Case FCompilerOptions.eADwinSystem.X
                sb.AppendLine("#Include ADwin-X.inc")
            Case FCompilerOptions.eADwinSystem.GoldIII
                sb.AppendLine("#Include ADwinGoldIII.inc")
            Case Else
                Throw New Exception("Invalid system type.")
        End Select
        sb.AppendLine("")

        count += 1
        addRangeLines(sb, count, RetValue, RetValuenstr, ADbasic_Aufruf, Model_Name, OUTPUT_DIR, Fc, Patchinfo.Variablen, Prozessor)

        sb.AppendLine("")
        sb.AppendLine("LowInit:")

        count += 1
        addRangeLines(sb, count, RetValue, RetValuenstr, ADbasic_Aufruf, Model_Name, OUTPUT_DIR, Fc, Patchinfo.Lowinit, Prozessor)

        sb.AppendLine("")
        sb.AppendLine("Init:")
        sb.AppendLine(indent + "'Initialize e.g. hardware functions. This section has high priority. ")

        ' 2. Init
        count += 1

        ' 3. Loop
        sb.AppendLine("")
        sb.AppendLine("Event:")
        ' use two blanks for indent
        sb.AppendLine(indent + "'Trigger modules synchronously according to pattern Sync1, being configured in the Simulink model")
        ' The Event section starts with a sync call using pattern 1 of syncall_simulink, which the
        ' variables section declares: ProII uses P2_Sync_All, while X and GoldIII use Sync_All.
        ' doUpgrade inserts the same lines into programs without a version line.
        Select Case adwinSystemType
            Case FCompilerOptions.eADwinSystem.ProII
                sb.AppendLine(indent + "P2_Sync_All(syncall_simulink[1])")
            Case FCompilerOptions.eADwinSystem.X, FCompilerOptions.eADwinSystem.GoldIII
                sb.AppendLine(indent + "Sync_All(syncall_simulink[1])")
            Case Else
                Throw New Exception("Invalid system type.")
        End Select
        sb.AppendLine("")

        count += 1
        addRangeLines(sb, count, RetValue, RetValuenstr, ADbasic_Aufruf, Model_Name, OUTPUT_DIR, Fc, Patchinfo.Event, Prozessor)

        ' 4. Finish
        sb.AppendLine("")
        sb.AppendLine("Finish:")

        count += 1
        addRangeLines(sb, count, RetValue, RetValuenstr, ADbasic_Aufruf, Model_Name, OUTPUT_DIR, Fc, Patchinfo.Finish, Prozessor)

        Return sb.ToString
    End Function


    ''' <summary>
    ''' Marker pieces of the code-generation ranges; addRangeLines writes the start prefix and the
    ''' region prefix as literals with the same text.
    ''' </summary>
    Public Const prefixInsertRange As String = "#code_generation_"
    Public Const postfixInsertRangeStart As String = "_start#"
    Public Const postfixInsertRangeEnd As String = "_end#"
    ' '<Region> "FuncTypes.h"
    Public Const prefixInsertRange2 As String = "<Region> ""ADsim_"
    Public Const prefixInsertRangeEnd2 As String = "<Endregion>"
    Private Const postfixInsertRangeStart2 As String = """"
    ''' <summary>
    ''' Start of the version line in the import section; doPatch compares lines against its trimmed,
    ''' uppercased form and reads the version up to the following (.
    ''' </summary>
    Private Const prefixVersion As String = "' ADsim template version     "
    ''' <summary>
    ''' Range names indexed by rangeNo: 0 import, 1 variables, 2 lowinit, 3 init, 4 event, 5 finish.
    ''' </summary>
    Private insertRange() As String = Split("import,variables,lowinit,init,event,finish", ",")

    ''' <summary>
    ''' Fixed-step time as text from the .rtw file; it stays empty until getModelDeclarations runs.
    ''' </summary>
    Private _FixedStep As String = ""
    ''' <summary>
    ''' Appends a line to the full text and, when given, to a second builder. addRangeLines passes
    ''' its body builder as the second, so only body lines reach Patcheintrag.Inhalt, while the
    ''' region header and footer go to the full text alone.
    ''' </summary>
    Private Sub Hinzu(ByVal Text As String, ByVal lines1 As System.Text.StringBuilder, Optional ByVal lines2 As System.Text.StringBuilder = Nothing)
        lines1.AppendLine(Text)
        If lines2 IsNot Nothing Then lines2.AppendLine(Text)
    End Sub
    ' create the ADbasic app code for the model <Model_Name>
    ' with the model function including return_type and arguments specified in the FC class
    ' ADbasic_Function is the name and ADbasic_ReturnType the Type of the ADbasic Function 
    '   e.g. for model SignalBuilder ADbasic_Function would be "SignalBuilder" 
    '        and for a one output model ADbasic_ReturnType would be "Long"
    ' This may deviate for parameterized models or complex signal structure
    ' OUTPUT_DIR is the ADbasic projectname_cc directory

    Private parList As New List(Of parAdbasic)
    ''' <summary>
    ''' Filled by evaluateLine, given captions by readSimulinkCaptions, and written out by the
    ''' variables range. Nothing in this class clears the two lists; repeated reads add nothing new
    ''' because entries with an existing number are skipped.
    ''' </summary>
    Private arrayList As New List(Of arrayAdbasic)

    ''' <summary>
    ''' Writes one marked section to lines and records its markers and body in Patcheintrag. The
    ''' region header is '&lt;Region&gt; "ADsim_&lt;range&gt; &lt;name&gt;", where the name is the
    ''' init name for lowinit, the step call for event, the terminate name for finish and the model
    ''' name otherwise, so lowinit for Foo gives '&lt;Region&gt; "ADsim_lowinit Foo_initialize".
    ''' Anfang and Ende hold the '#code_generation_&lt;range&gt;_start# and _end# forms, so doPatch
    ''' also finds sections marked that way.
    ''' </summary>
    Public Function addRangeLines(ByVal lines As System.Text.StringBuilder, ByVal rangeNo As Integer, ByVal IsFunction As Boolean, ByVal ADbasic_ReturnType As String, ByVal ADbasic_Function As String, ByVal Model_Name As String, ByVal OUTPUT_DIR As String, ByVal FC As cParsedFunction, ByVal Patcheintrag As cPatchInfo.cPatcheintrag, ByVal Prozessor As eProzessor) As Integer
        ' Patcheintrag aufbauen 

        Dim lines2 As New System.Text.StringBuilder
        Dim s As String
        Dim Region As String = ""

        ' def of start of loop
        s = indent + "'#code_generation_" + insertRange(rangeNo) + postfixInsertRangeStart
        Patcheintrag.Anfang = s

        s = "'<Region> ""ADsim_" + insertRange(rangeNo) + " "
        Patcheintrag.Anfang2Find = s
        If rangeNo = 2 Then
            s += INITIALIZE_NAME
        ElseIf rangeNo = 4 Then
            s += ADbasic_Function
        ElseIf rangeNo = 5 Then
            s += TERMINATE_NAME
        Else
            s += Model_Name
        End If
        s += """"
        Patcheintrag.Anfang2Replace = s
        Region = s
        Hinzu(s, lines)

        Select Case rangeNo
            Case 0 '### version ###
                Hinzu("' ------------------------------------------------------", lines, lines2)
                ' Writes the application version and current year; doPatch later reads the version
                ' back from this line.
                Hinzu(prefixVersion & String.Format("{0}", My.Application.Info.Version.ToString()) & " (" & Year(Date.Now).ToString() & ")", lines, lines2)
                Hinzu("' ------------------------------------------------------", lines, lines2)
                Hinzu("", lines, lines2)
                Hinzu("'the C library can be imported with relative path or with absolute path", lines, lines2)
                Hinzu("'a relative path allows to move the ADbasic file together with the library folders", lines, lines2)

                ' The active Import uses Rel_Pfad_zur_RTW, so ..\lib with Foo on T12 gives Import
                ' ..\lib\Foo\Foo.lic. The absolute path of the same file in the code folder
                ' follows as a commented line.
                Dim List As String = Rel_Pfad_zur_RTW
                List = System.IO.Path.Combine(List, Model_Name)
                List = System.IO.Path.Combine(List, Model_Name & fileSuffix & ".lic")
                Hinzu("Import " + List, lines, lines2)

                List = OUTPUT_DIR
                List = System.IO.Path.Combine(List, Model_Name & "_ert_rtw")
                List = System.IO.Path.Combine(List, Model_Name)
                List = System.IO.Path.Combine(List, Model_Name & fileSuffix & ".lic")
                Hinzu("'Import " + List, lines, lines2)


            Case 1 '### variables ###
                ' The variables region is left out of the collapse list.
                Region = ""
                Hinzu("'prepare ADsimDesk settings", lines, lines2)
                Hinzu("#Include ADsimDesk.inc", lines, lines2)
                Hinzu("", lines, lines2)
                Hinzu("'Variable declarations", lines, lines2)

                ' A step function with a return value gets a ret_val_<model> variable, which the
                ' event section assigns.
                If IsFunction Then
                    Hinzu("Dim ret_val_" + Model_Name + " As " + ADbasic_ReturnType, lines, lines2)
                End If

                ' One Dim line per step argument from cParsedFunction, for example Dim u As
                ' Float64.
                For Each tmp As String In FC.variableList
                    Hinzu(tmp, lines, lines2)
                Next

                If parList.Count > 0 Then
                    ' sort instance
                    Dim line As Integer = 0
                    Dim prevIsFloat As Boolean = False
                    ' Sorting puts integer parameters before float ones, each in ascending number
                    ' order, as parAdbasic.CompareTo defines.
                    parList.Sort()
                    Hinzu("", lines, lines2)
                    ' With captions, each parameter gets #Define <caption> PAR_n or FPAR_n.
                    If importSimulinkCaptions Then
                        Hinzu("' ADwin parameters (PAR, FPAR) being used in the Simulink model", lines, lines2)
                        For Each par As parAdbasic In parList
                            ' generate #define for all par names
                            Hinzu("#Define " + par.parCaption + " " + par.parName, lines, lines2)
                        Next
                    Else
                        Hinzu("' For your information: List of ADwin parameters (PAR, FPAR) being used in the Simulink model:", lines, lines2)
                        Dim lineStr As String = ""
                        ' Without captions, the names are listed in comment lines of up to 10,
                        ' with a new line when the list changes from PAR to FPAR: PAR_1, PAR_2 and
                        ' FPAR_4 give ' PAR_1, PAR_2 and ' FPAR_4.
                        For Each par As parAdbasic In parList
                            If par.parIsFloat <> prevIsFloat Then
                                ' reset tabulator for new par type
                                line = 0
                                Hinzu("' " + lineStr, lines, lines2)
                                lineStr = ""
                            End If
                            prevIsFloat = par.parIsFloat
                            If line <> 0 Then lineStr += ", "
                            lineStr += par.parName
                            line += 1
                            If line = 10 Then
                                line = 0
                                ' tabulator
                                Hinzu("' " + lineStr, lines, lines2)
                                lineStr = ""
                            End If
                        Next
                        If lineStr <> "" Then
                            Hinzu("' " + lineStr, lines, lines2)
                        End If
                    End If
                    Hinzu("", lines, lines2)
                End If
                ' Arrays are sorted by number. With captions, each array first gets #Define
                ' <caption> DATA_n, then all define lines and all Dim lines follow, which
                ' readSimulinkCaptions may already have renamed.
                arrayList.Sort()

                If importSimulinkCaptions Then
                    For Each arr As arrayAdbasic In arrayList
                        ' create #define with caption name instead of ADC_1..
                        If arr.declarationLine <> "" Then
                            Hinzu("#Define " + arr.caption + " DATA_" + arr.arrayNo.ToString, lines, lines2)
                        End If
                    Next
                End If


                For Each arr As arrayAdbasic In arrayList
                    If arr.declarationLine <> "" Then
                        Hinzu(arr.defineLine, lines, lines2)
                    End If
                Next

                For Each arr As arrayAdbasic In arrayList
                    If arr.declarationLine <> "" Then
                        Hinzu(arr.declarationLine, lines, lines2)
                    End If
                Next

                Hinzu("", lines, lines2)
                Hinzu("' ADwin synchronize patterns are saved in the array Syncall_Simulink[]", lines, lines2)
                Hinzu("' Patterns are configured in the Simulink model inside the ADwin module blocks,", lines, lines2)
                Hinzu("' with four options 'Synchronize at: '.", lines, lines2)
                Hinzu("' As default, option 'Sync 1' is active, pattern is saved in Syncall_Simulink[1].", lines, lines2)
                ' Four sync patterns, set in the Simulink blocks; the Event section uses index 1.
                Hinzu("Dim syncall_simulink[4] As Long", lines, lines2)

            Case 2 '### lowinit ###

                ' Processdelay is written as an expression, the fixed step divided by 1E-9 for T12
                ' or by 1.5E-9 for T121: 0.001 / 1E-9 is 1,000,000.
                Select Case Prozessor
                    Case eProzessor.T12
                        Hinzu(indent & "Processdelay = " + _FixedStep + " / 1E-9   'see fixed-step size in Simulink Solver", lines, lines2)
                    Case eProzessor.T121
                        Hinzu(indent & "Processdelay = " + _FixedStep + " / 1.5E-9   'see fixed-step size in Simulink Solver", lines, lines2)
                End Select

                Hinzu(indent & "'Initialize C function", lines, lines2)
                Hinzu(indent & INITIALIZE_NAME + "()", lines, lines2)
                Hinzu("", lines, lines2)
                Hinzu(indent & "' set process priority high", lines, lines2)
                Hinzu(indent & "Set_ADsim_Priority_High()", lines, lines2)

            ' Reached only for rangeNo 3, which CreateADbasicFile does not request.
            Case 3 '### init ###
                Hinzu(indent & "'Initialize e.g. hardware functions. This section has high priority. ", lines, lines2)
                Hinzu(indent & "'The program section has the priority as set for the process (menu entry ""Options / Process""). ", lines, lines2)
                Hinzu(indent & "'With high priority the section cannot be interrupted and should then be as short as possible.", lines, lines2)

            Case 4 '### event ###
                Hinzu(indent & "' do ADsimDesk settings", lines, lines2)
                Hinzu(indent & "Set_ADsimDesk()", lines, lines2)

                Hinzu(indent & "'Call main C function", lines, lines2)
                ' The call text comes from cParsedFunction.ADbasicAufruf, giving for example
                ' ret_val_Foo = Foo_step(u, y).
                If IsFunction Then
                    Hinzu(indent & "ret_val_" + Model_Name + " = " + ADbasic_Function, lines, lines2)
                Else
                    Hinzu(indent & ADbasic_Function, lines, lines2)
                End If

            Case 5 '### finish ###
                Hinzu(indent & "' set process priority low", lines, lines2)
                Hinzu(indent & "Set_ADsim_Priority_Low()", lines, lines2)

                Hinzu("", lines, lines2)
                Hinzu(indent & "'Terminate C function", lines, lines2)
                Hinzu(indent & TERMINATE_NAME + "()", lines, lines2)

        End Select

        ' Inhalt holds only the body; doPatch inserts it between Anfang2Replace and Ende2.
        Patcheintrag.Inhalt = lines2.ToString
        ' end of loop

        s = indent + "'#code_generation_" + insertRange(rangeNo) + postfixInsertRangeEnd
        Patcheintrag.Ende = s

        s = "'<Endregion>"
        Hinzu(s, lines)
        Patcheintrag.Ende2 = s

        ' Every region except variables is collapsed after Demo or Patchen; RegionsZuklappen must
        ' already exist, which Regions_Zuklappen_Init ensures.
        If Region <> "" Then
            'Liste aufbauen für Linien bei Start geschlossen (Zugeklappt) werden sollen
            RegionsZuklappen.Add(Region)
        End If

    End Function


    ''' <summary>
    ''' Returns the named value as a string, or DefaultValue when the key is Nothing, the value is
    ''' absent, or reading or converting it throws.
    ''' </summary>
    Public Function getValue(ByVal Reg As RegistryKey, ByVal name As String, ByVal DefaultValue As String) As String
        If Reg Is Nothing Then
            Return DefaultValue
        End If

        Try
            Dim value As String = CStr(Reg.GetValue(name))
            If value Is Nothing Then
                Return DefaultValue
            End If

            Return value
        Catch ex As Exception
            Return DefaultValue
        End Try
    End Function

    ''' <summary>
    ''' Rewrites MATLAB's toolbox\local\pathdef.m below MatlabPathdefPath so the listed folders
    ''' under BTLPfad appear exactly once. Each line that, trimmed and ignoring case, ends in one of
    ''' the folders followed by ;', ... is dropped, whatever base path it has. Fresh entries are
    ''' then inserted after the %%% BEGIN ENTRIES %%% line. Nothing happens when the file is
    ''' missing, and a write error is reported through Fehlermeldung.
    ''' </summary>
    Public Sub SetADsimPathInMatlab(ByVal MatlabPathdefPath As String, ByVal BTLPfad As String)

        Dim SimulinkBiblioteken() As String = {"ADsim\toolbox\help", _
                                               "ADsim\toolbox\rtw", _
                                               "ADsim\toolbox\adwin", _
                                               "ADsim\toolbox\adwinmasks", _
                                               "ADsim\Developer\Matlab\ADsim", _
                                               "ADsim\toolbox\help\adwindemos", _
                                               "ADsim\toolbox\help\adwindemos\html", _
                                               "Developer\Matlab\ADwin", _
                                               "ADsim\Lib\Pro2_T12\", _
                                               "ADsim\Lib\X_T121\", _
                                               "ADsim\Lib\Gold3_T12\"}

        ' adapt for Matlab-R2020b
        If My.Forms.FSettings.UCDirMatlab.Directory.Contains("R202") Then
            ' With an R202 MATLAB directory the third entry becomes adwin_slx, both for filtering
            ' old lines and for adding new ones.
            SimulinkBiblioteken(2) = "ADsim\toolbox\adwin_slx"
        End If

        ' pathdef path and btl directory has to have an endless backwhack
        Dim pathdefFile As String = System.IO.Path.Combine(MatlabPathdefPath, "toolbox\local\pathdef.m")

        ' BTLPfad gets a trailing backslash so base and folder join directly: C:\ADwin gives an
        ' entry 'C:\ADwin\ADsim\toolbox\help;', ... after five blanks.
        If Not BTLPfad.EndsWith("\") Then BTLPfad += "\"

        If System.IO.File.Exists(pathdefFile) Then

            ' read pathdef.m file
            Dim lines() As String = System.IO.File.ReadAllLines(pathdefFile)
            Dim linesModifed As New List(Of String)
            Dim placeToInsert As Integer = 0
            Dim lineCount As Integer = 0
            For Each line As String In lines
                ' find correct Insertion-Point in the list
                If line.StartsWith("%%% BEGIN ENTRIES %%%") Then placeToInsert = lineCount + 1
                lineCount += 1

                ' only filter $SimulinkBiblioteken values or other deprecated ADsim values here
                Dim deprecated As Boolean = False
                For Each item As String In SimulinkBiblioteken
                    If line.Trim().ToUpper().EndsWith(item.ToUpper() + ";', ...") Then
                        deprecated = True
                        Exit For
                    End If
                Next
                If deprecated Then


                Else
                    linesModifed.Add(line)
                End If
            Next

            ' add new entries to the re-ordered list
            For Each item As String In SimulinkBiblioteken
                ' Each entry is inserted at the same index, so they end up in reverse array order,
                ' with Gold3_T12 first.
                linesModifed.Insert(placeToInsert, "     '" & BTLPfad & item + ";', ...")
            Next
            Try
                System.IO.File.WriteAllLines(pathdefFile, linesModifed.ToArray)
            Catch ex As Exception
                Fehlermeldung(eFehlermeldung.FehlerBeimSimulinkPatchen, ex.Message)
            End Try
        End If
    End Sub


    ''' <summary>
    ''' The output pane is the only dependency passed in; the MATLAB fields are computed from the
    ''' settings form while the instance is built.
    ''' </summary>
    Public Sub New(ByVal OutPutFenster As UCOutputFenster)
        Me.OutPutFenster = OutPutFenster
    End Sub

    ''' <summary>
    ''' Turns a one-line C prototype into ADbasic text. For "real_T Foo_step(real_T u, real_T *y);",
    ''' RetValue is Float64 and FunctionsName is Foo_step. ADbasicDeclaration becomes Foo_step(ByVal
    ''' u As Float64, ByRef y As Float64), ADbasicAufruf becomes Foo_step(u, y), and variableList
    ''' holds Dim u As Float64 and Dim y As Float64.
    ''' </summary>
    Public Class cParsedFunction
        ' this class will parse the MATLAB function and the passed arguments, return types
        ' and create ADbasic compatible Names and declarations

        Public FunctionsDeklaration As String
        Public FunctionsName As String
        Public RetValue As String = ""
        Public ADbasicDeclaration As String = ""
        Public ADbasicAufruf As String = ""
        Public variableList As New List(Of String)


        ''' <summary>
        ''' Maps C type names, compared trimmed and ignoring case, to ADbasic types. void gives an
        ''' empty string, meaning no return value, and anything else gives ?. Here boolean_T maps to
        ''' Byte, while evaluateLine maps it to Long for data arrays.
        ''' </summary>
        Public Function TransformType(ByVal CTyp As String) As String
            Select Case CTyp.Trim.ToUpper()
                Case "INT32_T"
                    Return "Long"
                Case "REAL_T"
                    Return "Float64"
                Case "REAL32_T"
                    Return "Float32"
                Case "INT8_T"
                    Return "Byte"
                Case "INT16_T"
                    Return "Short"
                Case "INT64_T"
                    Return "Int64"
                Case "BOOLEAN_T"
                    Return "Byte"
                Case "VOID"
                    Return ""
                Case Else
                    Return "?"
            End Select
        End Function

        Public Sub Parse_RetValue(ByVal s As String)
            RetValue = TransformType(s)
        End Sub

        ''' <summary>
        ''' Splits the argument list at commas; i counts arguments so each is followed by ", " and
        ''' the last by ")". A * or [ makes the argument ByRef. Runs of blanks are shrunk by ten
        ''' rounds of replacing double blanks, then the first word is the type and the rest the
        ''' name. A one-word argument such as void adds only the separator, so "void" gives
        ''' Foo_step().
        ''' </summary>
        Public Sub Parse_Variables(ByVal Variablen As String)


            Dim Vars() As String = Variablen.Split(","c)
            Dim i As Integer = 0
            For Each V As String In Vars
                i += 1
                ' this should be an array of names if more than one var passed
                Dim isAddrOf As Boolean = V.IndexOf("*") > -1
                If V.IndexOf("[") > -1 Then isAddrOf = True
                V = V.Replace("*", "")
                Dim t() As String
                Dim str As String
                Dim cnt As Integer = 1
                Do
                    V = V.Replace("  ", " ")
                    cnt += 1
                Loop While cnt <= 10
                t = V.Trim.Split(" "c)
                str = ""
                If t.GetLength(0) > 1 Then
                    str = "Dim "
                    Dim t2 As String = t(1)
                    If t.GetLength(0) = 3 Then t2 += t(2)
                    ' Arrays starten in C mit Lengh 0 und nicht mit 1 
                    ' Falscher Code: Dim Data[3] as long  -> hat in matlab gar nicht existiert 
                    ' Richtig: Dim Data[2] as long -> Richtig 

                    If (t2.IndexOf("[") > -1 And t2.IndexOf("]") > -1) Then
                        ' For real_T y[4] the Dim becomes Dim y[3] As Float64; a bound that does
                        ' not parse as an integer is left unchanged.
                        Dim startIndex As Integer = t2.IndexOf("[")
                        Dim endIndex As Integer = t2.IndexOf("]")

                        Dim Value As String = t2.Substring(startIndex + 1, endIndex - startIndex - 1)
                        Try
                            Dim sizeDef As Integer = Integer.Parse(Value) - 1
                            t2 = t2.Substring(0, startIndex + 1) + sizeDef.ToString + "]"
                        Catch ex As Exception
                        End Try
                    End If

                    str += t2 & " As " + TransformType(t(0))

                    '   save value declaration for ADbasic code
                    Dim tmpdec() As String = t2.Split(New Char() {"["c, "]"c})
                    ' Splitting y[3] at [ and ] gives three parts, which marks an array and adds
                    ' [] to the declaration, as in ByRef y[] As Float64; the call text gets only
                    ' the name.
                    ADbasicDeclaration += If(isAddrOf, "ByRef ", "ByVal ") + tmpdec(0)
                    ADbasicAufruf += tmpdec(0)
                    If tmpdec.GetLength(0) = 3 Then ADbasicDeclaration += "[]"
                    ADbasicDeclaration += " As " & TransformType(t(0))
                End If

                ADbasicDeclaration += If(i < Vars.GetLength(0), ", ", ")")
                ADbasicAufruf += If(i < Vars.GetLength(0), ", ", ")")

                If str <> "" Then variableList.Add(str)
            Next
        End Sub

        ''' <summary>
        ''' Splits the prototype at (: the first word before it is the return type, the second the
        ''' function name, and the rest is the argument list with ( and ); removed. Any exception,
        ''' such as one from a prototype without (, is swallowed and leaves the fields filled only
        ''' as far as parsing got.
        ''' </summary>
        Public Sub New(ByVal FunctionsDeklaration As String)
            Me.FunctionsDeklaration = FunctionsDeklaration
            Dim s1() As String = FunctionsDeklaration.Split("("c)
            Try

                Dim strings() As String = s1(0).Split(" "c)
                ' Parse der Rückgabewerte.
                Parse_RetValue(strings(0))
                FunctionsName = strings(1)


                Dim temp As String = s1(1).Replace("(", "").Replace(");", "")
                ADbasicDeclaration = FunctionsName + "("
                ADbasicAufruf = ADbasicDeclaration
                Parse_Variables(temp)

            Catch ex As Exception

            End Try


        End Sub


    End Class

    ''' <summary>
    ''' One PAR or FPAR used by the model. It carries the &lt;S..&gt; system number from the
    ''' declaration's simLine for the caption lookup, and the caption that readSimulinkCaptions
    ''' sets.
    ''' </summary>
    Public Class parAdbasic
        Implements IComparable
        Public parNo As Integer
        Public parName As String
        Public parIsFloat As Boolean
        Public parCaption As String
        Public parSystemNo As String

        ''' <summary>
        ''' CInt throws for a non-numeric number, which ends the caller's build; number 7 gives
        ''' parName PAR_7 or FPAR_7. With doInclude, getInBetween extracts &lt;S12&gt; from a line
        ''' containing it.
        ''' </summary>
        Public Sub New(ByVal parNo As String, ByVal line As String, ByVal parIsFloat As Boolean)
            Dim inst As New cCompileSimulink(New UCOutputFenster)
            Me.parNo = CInt(parNo)
            Me.parIsFloat = parIsFloat
            parName = "PAR_" & parNo
            If Me.parIsFloat Then
                parName = "F" + parName
            End If
            parSystemNo = inst.getInBetween(line, "<S", ">", True)

        End Sub


        ''' <summary>
        ''' Integer parameters sort before float ones, and within one kind by ascending number; an
        ''' object of another type compares as equal.
        ''' </summary>
        Public Function CompareTo(ByVal obj As Object) As Integer Implements IComparable.CompareTo
            Dim ret As Integer

            If TypeOf obj Is parAdbasic Then
                If CType(obj, parAdbasic).parIsFloat = Me.parIsFloat Then
                    If CType(obj, parAdbasic).parNo = Me.parNo Then
                        ret = 0

                    ElseIf CType(obj, parAdbasic).parNo < Me.parNo Then
                        ret = 1
                    Else
                        ret = -1
                    End If
                Else
                    If Me.parIsFloat Then
                        ret = 1
                    Else
                        ret = -1
                    End If
                End If
            End If

            Return ret
        End Function
    End Class

    ''' <summary>
    ''' One array: its #Define length line and Dim line, its number, the Data_&lt;n&gt; name that
    ''' readSimulinkCaptions replaces, and its system number and caption.
    ''' </summary>
    Public Class arrayAdbasic
        Implements IComparable
        Public defineLine As String
        Public declarationLine As String
        Public arrayNo As Integer
        Public arrayName As String
        Public systemNo As String
        Public caption As String

        Public Sub New(ByVal defineLine As String, ByVal declarationLine As String, ByVal arrayNo As String, ByVal line As String)
            Dim inst As New cCompileSimulink(New UCOutputFenster)
            Me.defineLine = defineLine
            Me.declarationLine = declarationLine
            Me.arrayNo = CInt(arrayNo)
            arrayName = "Data_" & arrayNo
            systemNo = inst.getInBetween(line, "<S", ">", True)
        End Sub

        ''' <summary>
        ''' Orders by ascending array number only; an object of another type compares as equal.
        ''' </summary>
        Public Function CompareTo(ByVal obj As Object) As Integer Implements IComparable.CompareTo
            Dim ret As Integer

            If TypeOf obj Is arrayAdbasic Then
                If CType(obj, arrayAdbasic).arrayNo = Me.arrayNo Then
                    ret = 0

                ElseIf CType(obj, arrayAdbasic).arrayNo < Me.arrayNo Then
                    ret = 1
                Else
                    ret = -1
                End If
            End If

            Return ret
        End Function
    End Class

    Public Enum dataTypeADbasic
        typeByte
        typeShort
        typeLong
        typeInt64
        typeFloat32
        typeFloat64
    End Enum


    ''' <summary>
    ''' States of the line scanner in getDataDeclarations: arrayStart marks the line where a block
    ''' begins, and arrayLine1 and arrayLine2 mark the lines that follow.
    ''' </summary>
    Public Enum declarationRange
        None
        arrayStart
        arrayLine1
        arrayLine2
        skipLine
    End Enum

    Private Const suffixInit As String = "_initialize"
    Private Const suffixStep As String = "_step"
    ''' <summary>
    ''' Appended to the model name to form the terminate function when the header uses a customized
    ''' step function.
    ''' </summary>
    Private Const suffixTerminate As String = "_terminate"
    Private Const maxArguments As Long = 30

    ' Patcheintrag enthält alle Informationen die für das Patchen benötigt werden. 
    ' Alle Informationen kommen aus dem Compilierten Simulinkeinträgen
    ' Das patchen arbeitet anders geht den Original kommentaren die im ADbasicFile vorhanden sind in den Text durch um die einzufügenden einträge zu finden. 

    Public Class cPatchInfo
        ''' <summary>
        ''' One entry per generated section, filled by addRangeLines; Patch uses every entry except
        ''' Init.
        ''' </summary>
        Public Import As New cPatcheintrag
        Public Variablen As New cPatcheintrag
        Public Lowinit As New cPatcheintrag
        Public Init As New cPatcheintrag
        Public [Event] As New cPatcheintrag
        Public Finish As New cPatcheintrag

        ' Hier Patchcode ausführen Rangecode vom ADbasic File durch Patchencode ersetzen 
        Public Class cPatcheintrag
            ''' <summary>
            ''' Anfang and Ende are the '#code_generation_ markers, while Anfang2Find and Ende2 are
            ''' the region header prefix and footer; a range may start with either start form and
            ''' end with either end form. Anfang2Replace is the full new header and Inhalt the body
            ''' text.
            ''' </summary>
            Public Anfang As String = ""
            Public Anfang2Find As String = ""
            Public Anfang2Replace As String = ""
            Public Inhalt As String = ""
            Public Ende As String = ""
            Public Ende2 As String = ""

        End Class


        ''' <summary>
        ''' Replaces the first marked range in the editor with the regenerated one, comparing
        ''' trimmed, uppercased lines with trimmed, uppercased markers. The range runs from the
        ''' first line starting with a start form to the next line starting with an end form. Those
        ''' lines are removed, then footer, body lines in reverse and header are inserted at the
        ''' same index, leaving header, body and footer in order. A range with no end line is left
        ''' unchanged.
        ''' </summary>
        Private Sub doPatch(ByVal PE As cPatcheintrag, ByVal se As QWhale.Editor.SyntaxEdit, Optional ByRef TemplateVersion As String = "")

            Dim RangeStart As Integer = -1
            Dim RangeEnde As Integer = -1

            For i As Integer = 0 To se.Lines.Count - 1
                Dim s As String = se.Lines(i).ToUpper().Trim()
                ' Also reads the template version from the first version line met, taking the text
                ' between the prefix and (; only the first doPatch call in Patch passes this ByRef
                ' argument.
                If TemplateVersion = "" And s.StartsWith(prefixVersion.Trim().ToUpper()) Then
                    TemplateVersion = s.Substring(prefixVersion.Length, s.IndexOf("(", prefixVersion.Length) - prefixVersion.Length)
                End If

                If RangeStart = -1 Then
                    If s.StartsWith(PE.Anfang.Trim().ToUpper()) Or s.StartsWith(PE.Anfang2Find.Trim().ToUpper()) Then
                        RangeStart = i
                    End If
                Else
                    If s.StartsWith(PE.Ende.Trim().ToUpper()) Or s.StartsWith(PE.Ende2.Trim().ToUpper()) Then
                        RangeEnde = i
                        'Bereich löschen
                        For j As Integer = RangeStart To RangeEnde
                            se.Lines.RemoveAt(RangeStart)
                        Next
                        se.Lines.Insert(RangeStart, PE.Ende2)

                        ' Inhalt is trimmed before splitting on CRLF, so blank lines at the start
                        ' or end of the body are dropped.
                        Dim s2() As String = PE.Inhalt.Trim().Split(New String() {vbCrLf}, StringSplitOptions.None)

                        ' lines are added backwards, so order will kept when re inserted 
                        For j As Integer = (s2.GetLength(0) - 1) To 0 Step -1
                            se.Lines.Insert(RangeStart, s2(j))
                        Next

                        se.Lines.Insert(RangeStart, PE.Anfang2Replace)
                        Exit For
                    End If
                End If
            Next

        End Sub
        ' function only needed until all sim2adbas files are upgraded with new call to Syncall_simulink pattern 
        ' does not really patch but upgrade
        Private Sub doUpgrade(ByVal se As QWhale.Editor.SyntaxEdit, ByVal adwinSystemType As FCompilerOptions.eADwinSystem, ByVal Processor As eProzessor, ByVal TemplateVersion As String)
            ' Adds the sync call after the Event: label in programs whose import region has no
            ' version line. When the previous line starts with EVENT:, a comment, the system's
            ' sync call and a blank line are inserted before the current line in that order.
            ' TemplateVersion then becomes Done, so only the first Event: label is handled.
            Dim lastLine As String = ""
            For i As Integer = 0 To se.Lines.Count - 1
                Dim s As String = se.Lines(i).ToUpper().Trim()
                If TemplateVersion = "" And lastLine.StartsWith("Event:".ToUpper()) Then
                    se.Lines.Insert(i, "")
                    Select Case adwinSystemType
                        Case FCompilerOptions.eADwinSystem.ProII
                            se.Lines.Insert(i, "P2_Sync_All(syncall_simulink[1])")
                        Case FCompilerOptions.eADwinSystem.X, FCompilerOptions.eADwinSystem.GoldIII
                            se.Lines.Insert(i, "Sync_All(syncall_simulink[1])")
                        Case Else
                            Throw New Exception("Invalid system type.")
                    End Select
                    se.Lines.Insert(i, "'Trigger modules synchronously according to pattern Sync1, being configured in the Simulink model")
                    TemplateVersion = "Done"
                End If
                lastLine = s
            Next

        End Sub

        ''' <summary>
        ''' Patches import, variables, lowinit, event and finish in that order; the version read
        ''' while patching import decides whether doUpgrade also runs.
        ''' </summary>
        Public Sub Patch(ByVal se As QWhale.Editor.SyntaxEdit, ByVal adwinSystemType As FCompilerOptions.eADwinSystem, ByVal Processor As eProzessor)
            Dim templateVersion As String = ""
            doPatch(Import, se, templateVersion)
            doPatch(Variablen, se)
            doPatch(Lowinit, se)
            doPatch(Me.Event, se)
            doPatch(Finish, se)

            If templateVersion = "" Then
                doUpgrade(se, adwinSystemType, Processor, templateVersion)
            End If

        End Sub
    End Class

End Class


End Namespace
