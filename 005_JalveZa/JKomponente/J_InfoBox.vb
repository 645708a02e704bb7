''' <summary>
''' The About box of a program: its title, version (the first Versionsstellen parts), description
''' and copyright from the assembly of the owner window, and the lines of Versionsverwaltung (version history).
''' </summary>
Public Class J_InfoBox
    Inherits Component

    <DefaultValue(False)> Public Property Englisch() As Boolean
    <DefaultValue(3)> Public Property Versionsstellen() As Integer = 3
    Public Property Versionsverwaltung() As String()

    ''' <summary>
    ''' Returns the first attribute of type T declared on the assembly itself (not inherited), or
    ''' Nothing when it has none.
    ''' </summary>
    Private Shared Function Attribut(Of T As Attribute)(ByVal a As Reflection.Assembly) As T
        Dim l As Object() = a.GetCustomAttributes(GetType(T), False)
        If l.Length = 0 Then Return Nothing
        Return CType(l(0), T)
    End Function

    Public Function ShowDialog(ByVal owner As IWin32Window) As DialogResult
        ' The program is the one whose window owns the box.
        Dim a As Reflection.Assembly = If(owner IsNot Nothing, owner.GetType().Assembly, Reflection.Assembly.GetCallingAssembly())
        Dim v As Version = a.GetName().Version
        Dim n As Integer = Math.Max(1, Math.Min(4, Versionsstellen))
        Dim titel As Reflection.AssemblyTitleAttribute = Attribut(Of Reflection.AssemblyTitleAttribute)(a)
        Dim beschr As Reflection.AssemblyDescriptionAttribute = Attribut(Of Reflection.AssemblyDescriptionAttribute)(a)
        Dim copy As Reflection.AssemblyCopyrightAttribute = Attribut(Of Reflection.AssemblyCopyrightAttribute)(a)
        ' A missing title attribute or an empty title falls back to the assembly's simple name.
        Dim strName As String = If(titel IsNot Nothing AndAlso titel.Title <> "", titel.Title, a.GetName().Name)

        ' The Using disposes the form and the controls added to it once ShowDialog returns.
        Using frm As New Form
            frm.Text = If(Englisch, "About ", "Info über ") & strName
            frm.FormBorderStyle = FormBorderStyle.FixedDialog
            frm.MaximizeBox = False
            frm.MinimizeBox = False
            frm.ShowInTaskbar = False
            frm.StartPosition = FormStartPosition.CenterParent
            frm.ClientSize = New Size(380, 240)
            Dim txt As New TextBox
            txt.Multiline = True
            txt.ReadOnly = True
            txt.ScrollBars = ScrollBars.Vertical
            txt.SetBounds(10, 10, 360, 186)
            Dim l As New List(Of String)
            l.Add(strName)
            l.Add("Version " & v.ToString(n))
            If beschr IsNot Nothing AndAlso beschr.Description <> "" Then l.Add(beschr.Description)
            If copy IsNot Nothing AndAlso copy.Copyright <> "" Then l.Add(copy.Copyright)
            ' With no history, neither the blank separator line nor any history line is added.
            If Versionsverwaltung IsNot Nothing Then
                l.Add("")
                l.AddRange(Versionsverwaltung)
            End If
            txt.Lines = l.ToArray
            Dim ok As New Button
            ok.Text = "OK"
            ok.DialogResult = DialogResult.OK
            ok.SetBounds(295, 205, 75, 25)
            frm.Controls.Add(txt)
            frm.Controls.Add(ok)
            frm.AcceptButton = ok
            ' The one button is both accept and cancel button, so Enter and Esc both close the box
            ' with OK.
            frm.CancelButton = ok
            Return frm.ShowDialog(owner)
        End Using
    End Function

End Class
