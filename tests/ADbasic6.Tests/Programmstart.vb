Imports System.Reflection

''' <summary>
''' The program's main form, made once for the tests of the collection "IDE" the way
''' My.MyApplication makes it (OnCreateMainForm) and shown; disposed after the last of them. The
''' program runs one main form per process (its tool windows are the My.Forms default instances),
''' so the IDE's tests share this one: mark a test class with &lt;Collection("IDE")&gt; and take a
''' Programmstart in its constructor. The tests run on one thread (xunit -parallel none).
''' </summary>
Public Class Programmstart
    Implements IDisposable

    Public ReadOnly Haupt As ADbasic6.FHauptform
    Private ReadOnly Wache As Timer

    ''' <summary>Every dialog other than the licence dialog that came up (title: text); each is closed.</summary>
    Public ReadOnly Boxen As New List(Of String)
    ''' <summary>The dialogs that came up while the main form was made and shown.</summary>
    Public ReadOnly StartBoxen As List(Of String)

    Public Sub New()
        Dim Programm As Assembly = GetType(ADbasic6.FHauptform).Assembly
        ' The program reads its files beside itself (Application.StartupPath); in the test that is the
        ' runner's folder, so the code-snippets file is pointed at ADbasic6.exe's folder.
        Programm.GetType("ADbasic6.ModulGlobal").GetField("CodeSnippetsDatei").SetValue(Nothing, IO.Path.Combine(IO.Path.GetDirectoryName(Programm.Location), "Common", "ADbasicCS.XML"))
        ' A start without arguments: My.Application's command line is the program's, not the runner's.
        Dim Anwendung As Object = Programm.GetType("My.MyProject").GetProperty("Application", BindingFlags.Static Or BindingFlags.NonPublic Or BindingFlags.Public).GetValue(Nothing, Nothing)
        GetType(ApplicationServices.ConsoleApplicationBase).GetProperty("InternalCommandLine", BindingFlags.Instance Or BindingFlags.NonPublic).SetValue(Anwendung, New ObjectModel.ReadOnlyCollection(Of String)({}), Nothing)
        Dim AppTyp As Type = Programm.GetType("My.MyApplication")
        Dim App As Object = Activator.CreateInstance(AppTyp, True)
        AppTyp.GetMethod("OnCreateMainForm", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(App, Nothing)
        Haupt = CType(AppTyp.GetProperty("MainForm", BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.NonPublic).GetValue(App, Nothing), ADbasic6.FHauptform)

        ' Without a licence key the licence dialog comes up in demo mode: it is answered with Cancel,
        ' as a user would. Any other dialog is noted and closed.
        Wache = New Timer With {.Interval = 300}
        AddHandler Wache.Tick, Sub()
                                   For Each F As Form In Application.OpenForms.Cast(Of Form).ToList()
                                       If F Is Haupt OrElse Not F.Modal Then Continue For
                                       If Not TypeOf F Is ADbasic6.FLizenz Then Boxen.Add(F.Text & ": " & Meldung(F))
                                       F.DialogResult = DialogResult.Cancel
                                   Next
                               End Sub
        Wache.Start()
        Haupt.Show()
        Application.DoEvents()
        StartBoxen = Boxen.ToList()
    End Sub

    ''' <summary>The text of a message box (Mono keeps it in the form's field msgbox_text).</summary>
    Private Shared Function Meldung(ByVal F As Form) As String
        Dim Feld As FieldInfo = F.GetType().GetField("msgbox_text", BindingFlags.Instance Or BindingFlags.NonPublic)
        Return If(Feld Is Nothing, String.Join(" ", F.Controls.Cast(Of Control).Select(Function(c) c.Text)), CStr(Feld.GetValue(F)))
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        Wache.Stop()
        Haupt.Dispose()
    End Sub
End Class

<CollectionDefinition("IDE")>
Public Class IDESammlung
    Implements ICollectionFixture(Of Programmstart)
End Class
