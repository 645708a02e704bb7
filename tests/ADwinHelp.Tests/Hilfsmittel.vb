Imports System.Reflection

''' <summary>
''' Finds the shipped help content and reaches the viewer's Friend members (its controls are Friend
''' WithEvents fields of the forms).
''' </summary>
Module Hilfsmittel
    ''' <summary>
    ''' Resolves the folder from the caller's own source path, fixed when the code is built, and not
    ''' from the run folder. It goes two levels up from that file's folder into 002_ADwinHelp/help;
    ''' for a caller in tests/ADwinHelp.Tests that is tests/ADwinHelp.Tests, then tests, then the
    ''' top folder. Callers must not pass Quelle themselves.
    ''' </summary>
    Public Function HilfeOrdner(<Runtime.CompilerServices.CallerFilePath> Optional ByVal Quelle As String = "") As String
        Return Path.GetFullPath(Path.Combine(Path.GetDirectoryName(Quelle), "..", "..", "002_ADwinHelp", "help"))
    End Function

    ''' <summary>
    ''' Reads an instance member of any visibility by name. It tries a field first and then a
    ''' property of the same name. If the name matches neither, GetProperty gives Nothing and the
    ''' GetValue call throws.
    ''' </summary>
    Public Function Feld(ByVal Objekt As Object, ByVal Name As String) As Object
        ' WithEvents fields are properties.
        Dim f As FieldInfo = Objekt.GetType.GetField(Name, BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public)
        If f IsNot Nothing Then Return f.GetValue(Objekt)
        Return Objekt.GetType.GetProperty(Name, BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public).GetValue(Objekt, Nothing)
    End Function

    ''' <summary>
    ''' Calls a method of any visibility, passing the arguments as given. The method is looked up by
    ''' name alone, so the name must not be overloaded, or GetMethod throws an
    ''' AmbiguousMatchException.
    ''' </summary>
    Public Function Aufruf(ByVal Objekt As Object, ByVal Name As String, ByVal ParamArray Argumente() As Object) As Object
        Return Objekt.GetType.GetMethod(Name, BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public).Invoke(Objekt, Argumente)
    End Function

    ''' <summary>The viewer's global state (Friend module mGlobal).</summary>
    Public Sub Global_Setzen(ByVal Name As String, ByVal Wert As Object)
        ' The module cannot be named from here, so it is taken by its full name from the viewer's
        ' assembly. Its members compile to Shared members, which is why the lookup uses Static and
        ' the target is Nothing.
        Dim m As Type = GetType(ADwinHelp.FHilfe).Assembly.GetType("ADwinHelp.mGlobal")
        Dim f As FieldInfo = m.GetField(Name, BindingFlags.Static Or BindingFlags.Public Or BindingFlags.NonPublic)
        If f IsNot Nothing Then
            f.SetValue(Nothing, Wert)
        Else
            m.GetProperty(Name, BindingFlags.Static Or BindingFlags.Public Or BindingFlags.NonPublic).SetValue(Nothing, Wert, Nothing)
        End If
    End Sub

    ''' <summary>
    ''' HilfeOrdner is called from this file, so the caller path is this module's own. The default
    ''' "eng" loads ADbasic_eng.chm from the help folder, and a False from Infodatei_Laden fails the
    ''' calling test.
    ''' </summary>
    Public Function Infos_Laden(Optional ByVal Sprache As String = "eng") As ADwinHelp.ADbasic6.classHilfeInfo
        Dim H As New ADwinHelp.ADbasic6.classHilfeInfo
        Assert.True(H.Infodatei_Laden(Path.Combine(HilfeOrdner(), "ADbasic_" & Sprache & ".chm")))
        Return H
    End Function
End Module
