Namespace ADbasic6
Public Class cCreateCFiles

  Private Parser As AdwinParser

  ' Variante das Neue Datei-Info-Objekt zu benutzen
  Dim AI As New cADwinC_Info

  Dim Parameter As New List(Of String)
  Dim Init As New List(Of String)

  ''' <summary>
  ''' Erstellt die Ausgabedateien für ADwinC
  ''' </summary>
  Function CreateFiles() As String
    ' Returns "" when no MDI child is open, so callers must treat an empty string as "nothing
    ' created".
    If (FHauptform.ActiveMdiChild IsNot Nothing) Then
      Dim FE As FEditorFenster = FHauptform.ActiveMdiEditorFenster
      Parser = FE.Parser
      Return Dateien_Erzeugen(FE)
    Else
      Return ""
    End If
  End Function


  Function Dateien_Erzeugen(FE As FEditorFenster) As String
    Dim IncludeLibPfad As String = ""
    ' Starts at 1 and rises only for entries actually added by Function_Add, so entries skipped
    ' with Continue For leave no gap in the numbering.
    Dim merk_IndexToProgrammTemplate = 1

    ' Zuerst Informationen sammeln. Von den benutzten Includes
    For Each IX In Parser.IncludeStrukturListe
      ' If several of these system includes are used, the last one found wins; if none is used,
      ' IncludeLibPfad stays "" and no version history file is written.
      If IX.isSystemInclude And Not IX.istLibInfo Then
        ' Die Gold und Pro Systeme haben eigene Dateien für die ADwinC Library.
        If (IX.Filename = "ADwinGoldIII.inc" Or _
        IX.Filename = "ADwin-X.inc" Or IX.Filename = "ADwinPro2Arm.Inc") Then
          ' Diese Dateien sollten nicht in die MAinfile mit eingefügt werden. 
          IncludeLibPfad = IO.Path.Combine(IX.Pfad, IX.Filename)
        End If
      End If

      Dim HTEntry As DictionaryEntry
      For Each HTEntry In IX.HT
        Dim Name As String = HTEntry.Key
        Dim Daten As List(Of ClassStruktur.ClassStrukturEintrag) = HTEntry.Value
        For Each E In Daten
          ' Entries not for the current processor are left out of both the defines and the
          ' functions.
          If Not E.isFuerDiesenProzessor Then Continue For
          If (E.EintragTyp = ClassStruktur.eStrukturEintragTyp.Define) Then
            Dim Define As cADwinC_Info.cDefines = AI.Define_Add(E.Name, E.Wert, IX.Filename)
            If E.InfoTexte IsNot Nothing Then
              Define.InfoTexte = E.InfoTexte.CloneTexte
            End If
            Define.Hide = E.Hide
          End If
          If (E.EintragTyp = ClassStruktur.eStrukturEintragTyp.Function) Or _
             (E.EintragTyp = ClassStruktur.eStrukturEintragTyp.Sub) Then
            Select Case E.Name.ToUpper
              Case "SUB_BEGIN_CRITICAL_SECTION"
              Case "SUB_END_CRITICAL_SECTION"

                ' Bei diesen Funktionen wird auf die Ausgabe verzichtet,
                ' Campilerintern werden sie der Undefinierten Funktion zugeordnet.
              Case "CAST_LONGTOFLOAT", "CAST_FLOATTOLONG"
                ' Skips to the next entry before Function_Add, so the template index is not
                ' advanced.
                Continue For

              Case "P2_CANFD_WRITE_TMO_HEADER", "P2_CANFD_REQ_REG", _
               "P2_TC_READ_LATCH2", "P2_TC_READ_LATCH4", "P2_TC_READ_LATCH6", "P2_TC_READ_LATCH8"
                ' Im Weiteren wird dazu die Info abgespeichert
                ' Durch den Aufruf als Sub oder als Funktion wird keine Fehlermeldung provoziert,
                ' Das liegt bei der Ausgabe an der Nichtbeachtung ob Funktion oder Sub.
                merk_IndexToProgrammTemplate = merk_IndexToProgrammTemplate

              Case "RESET_EVENT"
                merk_IndexToProgrammTemplate = merk_IndexToProgrammTemplate

            End Select
            ' Bei diesen Funktionen wird auf die Ausgabe verzichtet,
            ' Campilerintern werden Sie der Undefinierten Funktion zugeordnet.
            If E.C_isIgnore Then Continue For

            ' Die Funktion zur Information hinzufügen
            Dim Funktion As cADwinC_Info.cFunctionInfo = AI.Function_Add(merk_IndexToProgrammTemplate,
                                                                         E.Name, IX.Filename)
            ' Wrapper Inhalt erzeugen


            ' Neue Version, welche ruf mehrere Zeilen ausgibt.

            Funktion.Lib_Deklaration = E.as_LibDeklaration(E, 1)
            Funktion.Lib_Aufruf = E.as_LibAufruf(E, 1)
            Funktion.Lib_Inhalt.Add(Funktion.Lib_Deklaration)
            Funktion.Lib_Inhalt.Add("  " + Funktion.Lib_Aufruf)
            Funktion.Lib_Inhalt.Add(If(E.EintragTyp = cADwinC_Info.cFunctionInfo.eTyp.Function,
                                       "Lib_EndFunction", "Lib_EndSub"))


            Funktion.Nur_Low = E.C_isLOW

            ' Aufruf der Funktion
            Funktion.Aufruf_CBenutzer = E.As_CAufruf(False, Parameter, Init, True, E, 1, Nothing)
            Funktion.Typ = If(E.EintragTyp = ClassStruktur.eStrukturEintragTyp.Sub,
                              cADwinC_Info.cFunctionInfo.eTyp.Sub,
                              cADwinC_Info.cFunctionInfo.eTyp.Function)

            If E.InfoTexte IsNot Nothing Then
              Funktion.InfoTexte = E.InfoTexte.CloneTexte
            End If
            Funktion.Hide = E.Hide

            ' Die ProgrammTemplate Nummer hochsetzen.
            Merk_IndexToProgrammTemplate += 1
          End If
        Next
      Next
    Next

    ' Lesen der Template Datei
    ' Ablegen des Templates in das Temp verzeichnis
    Dim TempPfad As String = IO.Path.GetTempPath
    ' Fixed folder under the temp path, so each run overwrites the files of the previous run.
    TempPfad = IO.Path.Combine(TempPfad, "ADwinCCreate")
    If Not IO.Directory.Exists(TempPfad) Then IO.Directory.CreateDirectory(TempPfad)

    Dim Template As New Text.StringBuilder
    ' The library file holds the editor lines first, then one block per function. Each block has
    ' an empty line, the declaration, the indented call, the end line and another empty line.
    For Each l In FE.SyntaxEdit.Lines ' Die vorhandenen Programm Zeilen (Lib Informationen werden ignoriert)
      Template.AppendLine(l)
    Next
    Template.AppendLine("")
    ' Nun die gesammelten Funktionen anfügen
    For Each F In AI.Functions
      Template.AppendLine("")
      For Each l In F.Lib_Inhalt ' Die Programm Template für eine Funktion ist als Liste hinterlegt,
        ' muss sie also zeilenweise vefügen. Der Einfachheit Syntax aus der Library
        Template.AppendLine(l)
      Next
      Template.AppendLine("") ' Es sind zwar alles 1-Zeiler, aber so ist es übersichtlicher
    Next

    ' Schreiben der Library für ADwinC (Gold, Gold2, Pro, Pro2, X)
    Dim LibaryName As String = "ADwinC.bas"
    Dim Info_VersionHistory As String = "Inc_Version_History"
    ' Example: processor 12 with ProII gives "ADwinC_Pro2_T12_HL.bas", "ADwinC_Pro2_T12_HL.xml"
    ' and "Inc_Version_History_Pro2_T12.txt". Any other processor keeps "ADwinC.bas" and a history
    ' name without an extension.
    If FCompilerOptions.intProcessor = 12 Then
      If FCompilerOptions.ADwinSystem = FCompilerOptions.eADwinSystem.ProII Then
        LibaryName = "ADwinC_Pro2_T12_HL.bas"
        Info_VersionHistory += "_Pro2_T12.txt"
      Else
        LibaryName = "ADwinC_Gold3_T12_HL.bas"
        Info_VersionHistory += "_Gold3_T12.txt"
      End If
    End If
    If FCompilerOptions.intProcessor = 121 Then
      LibaryName = "ADwinC_X_T121_HL.bas"
      Info_VersionHistory += "_X_T121.txt"
    End If
    IO.File.WriteAllText(IO.Path.Combine(TempPfad, LibaryName), Template.ToString)

    ' Schreiben der Info Datei für ADwinC (Gold, Gold2, Pro, Pro2, X)
    Dim XMLName As String = IO.Path.ChangeExtension(LibaryName, ".xml")
    IO.File.WriteAllText(IO.Path.Combine(TempPfad, XMLName), AI.als_XML)

    ' find include file and create VersionInfo
    CreateVersionInfoOfInlcude(IncludeLibPfad, IO.Path.Combine(TempPfad, Info_VersionHistory))

    ' The caller gets the .bas path; the .xml file and the history file lie next to it.
    Return IO.Path.Combine(TempPfad, LibaryName)
  End Function

  ''' <summary>
  ''' these method cerate the file with the ifno to the windows include in the c-file
  ''' </summary>
  Private Sub CreateVersionInfoOfInlcude(libarypath As String, nameVersionInfo As String)
    Dim infotext As New System.Text.StringBuilder
    Dim idxfirstcommentline = False
    ' open file of include lib
    If libarypath <> "" Then
      Dim allLines = IO.File.ReadAllLines(libarypath)
      ' find start and find end. Copy line to line
      For Each line In allLines
        ' Copying starts at the first marker line, and the marker itself is copied. Later marker
        ' lines do not restart it, because the buffer is no longer empty.
        If line.Contains("'##################################") And infotext.Length = 0 Then
          idxfirstcommentline = True
        End If
        ' Checked before the append, so the blank or "import" line that ends the block is not
        ' copied. The "import" test is case-sensitive.
        If (line.Trim = "" Or line.StartsWith("import")) And infotext.Length > 0 Then
          Exit For
        End If
        If idxfirstcommentline Then infotext.AppendLine(line)
      Next

      ' If no marker line is found, an empty file is still written.
      IO.File.WriteAllText(nameVersionInfo, infotext.ToString)
    End If
  End Sub
End Class
End Namespace
