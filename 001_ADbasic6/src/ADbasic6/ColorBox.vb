Namespace ADbasic6
''' <summary>
''' Colour picker: a combo box listing the named colours, each drawn with a colour swatch.
''' Text is the colour name, as Color.Name gives it and Color.FromName reads it.
''' </summary>
Public Class ColorBox
    Inherits ComboBox

    Public Sub New()
        MyBase.New()
        DrawMode = Windows.Forms.DrawMode.OwnerDrawFixed
        DropDownStyle = ComboBoxStyle.DropDownList
        For Each kc As KnownColor In [Enum].GetValues(GetType(KnownColor))
            Dim c As Color = Color.FromKnownColor(kc)
            If Not c.IsSystemColor AndAlso c.A = 255 Then Items.Add(c.Name)
        Next
    End Sub

    ''' <summary>
    ''' A colour that has no name (its Name is the ARGB value in hex, e.g. "ff008000") selects
    ''' the named colour of the same value, if there is one.
    ''' </summary>
    Public Overrides Property Text() As String
        Get
            Return MyBase.Text
        End Get
        Set(ByVal value As String)
            If value IsNot Nothing AndAlso FindStringExact(value) < 0 Then
                Dim argb As Integer
                If Integer.TryParse(value, Globalization.NumberStyles.HexNumber, Nothing, argb) Then
                    For Each Name As String In Items
                        If Color.FromName(Name).ToArgb = argb Then
                            value = Name
                            Exit For
                        End If
                    Next
                End If
            End If
            MyBase.Text = value
        End Set
    End Property

    Protected Overrides Sub OnDrawItem(ByVal e As DrawItemEventArgs)
        e.DrawBackground()
        If e.Index >= 0 Then
            Dim Name As String = CStr(Items(e.Index))
            Dim Feld As New Rectangle(e.Bounds.Left + 2, e.Bounds.Top + 2, 20, e.Bounds.Height - 5)
            Using b As New SolidBrush(Color.FromName(Name))
                e.Graphics.FillRectangle(b, Feld)
            End Using
            e.Graphics.DrawRectangle(Pens.Black, Feld)
            TextRenderer.DrawText(e.Graphics, Name, e.Font, New Point(Feld.Right + 4, e.Bounds.Top + 1), e.ForeColor)
        End If
        e.DrawFocusRectangle()
        MyBase.OnDrawItem(e)
    End Sub

End Class
End Namespace
