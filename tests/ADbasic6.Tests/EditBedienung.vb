Imports System.Reflection

''' <summary>
''' What the Edit and Tools tests do as a user would: open a source file of their own in an editor
''' window of the program's main form, click menu items, answer a dialog, read the editor.
''' </summary>
Friend Class EditBedienung

    Private Const AlleFlags As BindingFlags = BindingFlags.Instance Or BindingFlags.Static Or BindingFlags.Public Or BindingFlags.NonPublic

    ''' <summary>A test program: a function, the sections and a control block.</summary>
    Public Const Quelltext As String =
        "Dim zaehler As Long" & vbCrLf &
        "" & vbCrLf &
        "Function Verdopple(wert) As Long" & vbCrLf &
        "  Verdopple = wert * 2" & vbCrLf &
        "EndFunction" & vbCrLf &
        "" & vbCrLf &
        "Init:" & vbCrLf &
        "  zaehler = 0" & vbCrLf &
        "" & vbCrLf &
        "Event:" & vbCrLf &
        "  zaehler = zaehler + 1" & vbCrLf &
        "  If (zaehler > 100) Then" & vbCrLf &
        "    zaehler = 0" & vbCrLf &
        "  EndIf" & vbCrLf &
        "  Par_1 = Verdopple(zaehler)" & vbCrLf

    Private Shared Zaehler As Integer

    ''' <summary>A field, property or Friend control of an object (by name, also of its base types).</summary>
    Public Shared Function Feld(ByVal O As Object, ByVal Name As String) As Object
        Return Bedienung.Wert(O, Name)
    End Function

    ''' <summary>A folder of the test's own files.</summary>
    Public Shared Function Ordner() As String
        Dim Pfad As String = IO.Path.Combine(IO.Path.GetTempPath(), "ADbasic6EditTests")
        IO.Directory.CreateDirectory(Pfad)
        Return Pfad
    End Function

    ''' <summary>Writes the text into a new file of the test folder and opens it as the user would.</summary>
    Public Shared Function Oeffnen(ByVal Haupt As ADbasic6.FHauptform, ByVal Text As String, Optional ByVal Endung As String = ".bas") As ADbasic6.FEditorFenster
        Zaehler += 1
        Dim Datei As String = IO.Path.Combine(Ordner(), "Test" & Zaehler & Endung)
        IO.File.WriteAllText(Datei, Text)
        Dim Fenster As ADbasic6.FEditorFenster = Haupt.neues_Editorfenster(Datei, True)
        Warten(200)
        Editor(Fenster).Focus()
        Application.DoEvents()
        Return Fenster
    End Function

    ''' <summary>The editor window's SyntaxEdit (a Friend control).</summary>
    Public Shared Function Editor(ByVal Fenster As ADbasic6.FEditorFenster) As ADbasic6.MySyntaxEdit
        Return CType(Feld(Fenster, "SyntaxEdit"), ADbasic6.MySyntaxEdit)
    End Function

    ''' <summary>Closes the window without the question to save.</summary>
    Public Shared Sub Schliessen(ByVal Fenster As ADbasic6.FEditorFenster)
        Fenster.DateiInfo.Geaendert = False
        Fenster.Close()
        Application.DoEvents()
    End Sub

    ''' <summary>Lets the program's messages run (timers, BeginInvoke, painting).</summary>
    Public Shared Sub Warten(ByVal ms As Integer)
        Dim Ende As Date = Now.AddMilliseconds(ms)
        Do
            Application.DoEvents()
            Threading.Thread.Sleep(10)
        Loop While Now < Ende
    End Sub

    ''' <summary>Clicks a menu item (or toolbar button) of a form, e.g. the main form, by its name.</summary>
    Public Shared Sub Klicken(ByVal Fenster As Form, ByVal Name As String)
        CType(Feld(Fenster, Name), ToolStripItem).PerformClick()
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Runs Job; the first modal dialog whose title starts with Titel is answered by Antwort (which
    ''' fills it in and closes it). The fixture's guard, which cancels every dialog, waits meanwhile.
    ''' Returns whether the dialog came.
    ''' </summary>
    Public Shared Function MitDialog(ByVal Programm As Programmstart, ByVal Titel As String, ByVal Antwort As Action(Of Form), ByVal Job As Action) As Boolean
        Dim Wache As Timer = CType(GetType(Programmstart).GetField("Wache", AlleFlags).GetValue(Programm), Timer)
        Dim Gekommen As Boolean = False
        Dim Uhr As New Timer With {.Interval = 50}
        AddHandler Uhr.Tick, Sub()
                                 For Each F As Form In Application.OpenForms.Cast(Of Form).ToList()
                                     If Not Gekommen AndAlso F.Modal AndAlso F.Text.StartsWith(Titel) Then
                                         Gekommen = True
                                         Uhr.Stop()
                                         ' A box that the answer brings up is the guard's again.
                                         Wache.Start()
                                         Antwort(F)
                                     End If
                                 Next
                             End Sub
        Wache.Stop()
        Uhr.Start()
        Try
            Job()
            Application.DoEvents()
        Finally
            Uhr.Stop()
            Wache.Start()
        End Try
        Return Gekommen
    End Function

    ''' <summary>All controls of a type below a control.</summary>
    Public Shared Function Alle(Of T As Control)(ByVal C As Control) As List(Of T)
        Dim Liste As New List(Of T)
        For Each K As Control In C.Controls
            If TypeOf K Is T Then Liste.Add(CType(K, T))
            Liste.AddRange(Alle(Of T)(K))
        Next
        Return Liste
    End Function
End Class
