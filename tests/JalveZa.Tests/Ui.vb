Imports System.Reflection
Imports System.Threading

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Test helpers: all window work runs on one STA thread (the program's forms are module globals);
''' message boxes and file dialogs that a job opens are answered by a timer on that thread.
''' </summary>
Friend Module Ui

    Private ReadOnly Auftraege As New Concurrent.BlockingCollection(Of Action)
    Private UiThread As Thread

    ''' <summary>Runs a on the window thread and passes on its exception.</summary>
    Public Sub Run(ByVal a As Action)
        SyncLock Auftraege
            If UiThread Is Nothing Then
                UiThread = New Thread(Sub()
                                          For Each x As Action In Auftraege.GetConsumingEnumerable()
                                              x()
                                          Next
                                      End Sub)
                UiThread.SetApartmentState(ApartmentState.STA)
                UiThread.IsBackground = True
                UiThread.Start()
            End If
        End SyncLock
        Dim fehler As Exception = Nothing
        Using fertig As New ManualResetEventSlim(False)
            Auftraege.Add(Sub()
                              Try
                                  a()
                              Catch ex As Exception
                                  fehler = ex
                              Finally
                                  fertig.Set()
                              End Try
                          End Sub)
            If Not fertig.Wait(TimeSpan.FromMinutes(2)) Then Throw New TimeoutException("window thread")
        End Using
        If fehler IsNot Nothing Then Throw New Exception(fehler.Message, fehler)
    End Sub

    ''' <summary>
    ''' Runs a (on the window thread) while a timer answers each message box with the first of
    ''' antworten found among its buttons, and fills each file dialog with strDatei (an empty one
    ''' cancels a file or folder dialog). Returns the texts of the message boxes shown.
    ''' </summary>
    Public Function MitAntwort(ByVal a As Action, Optional ByVal strDatei As String = Nothing, Optional ByVal antworten() As String = Nothing) As List(Of String)
        If antworten Is Nothing Then antworten = {"Yes", "OK"}
        Dim texte As New List(Of String)
        Run(Sub()
                Dim t As New Windows.Forms.Timer With {.Interval = 150}
                AddHandler t.Tick, Sub() Beantworte(texte, antworten, strDatei)
                t.Start()
                Try
                    a()
                Finally
                    t.Stop()
                    t.Dispose()
                End Try
            End Sub)
        Return texte
    End Function

    Private Sub Beantworte(ByVal texte As List(Of String), ByVal antworten() As String, ByVal strDatei As String)
        For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
            Dim typ As String = f.GetType().Name
            If typ.Contains("MessageBox") Then
                Dim s As String = f.Text
                For Each fi As FieldInfo In f.GetType().GetFields(BindingFlags.Instance Or BindingFlags.NonPublic)
                    If fi.FieldType Is GetType(String) AndAlso fi.GetValue(f) IsNot Nothing Then s &= " | " & CStr(fi.GetValue(f))
                Next
                texte.Add(s)
                Dim knopf As Button = Nothing
                For Each antwort As String In antworten
                    knopf = Alle(Of Button)(f).FirstOrDefault(Function(b) b.Text.Replace("&", "") = antwort)
                    If knopf IsNot Nothing Then Exit For
                Next
                If knopf IsNot Nothing Then knopf.PerformClick() Else f.Close()
            ElseIf typ.Contains("DialogForm") AndAlso strDatei IsNot Nothing AndAlso strDatei = "" Then
                Alle(Of Button)(f).First(Function(b) b.Text.Replace("&", "") = "Cancel").PerformClick()
            ElseIf typ.Contains("DialogForm") AndAlso strDatei IsNot Nothing Then
                ' Mono's file dialog: the editable combo box is the file name.
                Dim name As ComboBox = Alle(Of ComboBox)(f).FirstOrDefault(Function(c) c.GetType() Is GetType(ComboBox) AndAlso c.DropDownStyle = ComboBoxStyle.DropDown)
                Dim knopf As Button = Alle(Of Button)(f).FirstOrDefault(Function(b) b.Text.Replace("&", "") = "Open" OrElse b.Text.Replace("&", "") = "Save")
                If name IsNot Nothing AndAlso knopf IsNot Nothing Then
                    name.Text = strDatei
                    knopf.PerformClick()
                End If
            End If
        Next
    End Sub

    Public Function Alle(Of T As Control)(ByVal c As Control) As List(Of T)
        Dim l As New List(Of T)
        For Each k As Control In c.Controls
            If TypeOf k Is T Then l.Add(CType(k, T))
            l.AddRange(Alle(Of T)(k))
        Next
        Return l
    End Function

End Module
