' Lists the index entries of a cInfos and lets the user jump to them by clicking or by typing a
' prefix. Init must run first, since Listbox_Fuellen reads the stored Info. A selected entry whose
' Datei contains ".htm" is passed through Webaufruf_zusammenbauen and raised through doNavigate;
' any other Datei is taken as the name of another entry, which is then looked up and selected.
Namespace ADbasic6
Public Class ucIndex
    Dim Info As classHilfeInfo.cInfos
    Public Event doNavigate(ByVal UrlString As String)
    Public Sub Init(ByVal Info As classHilfeInfo.cInfos)
        Me.Info = Info
        Listbox_Fuellen()
    End Sub
    Public Sub Listbox_Fuellen()
        LB.Items.Clear()
        Dim i As classHilfeInfo.cInfos.cIndexInfo
        For Each i In Info.IndexInfos
            LB.Items.Add(i)
        Next i
    End Sub
    Private Sub LB_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LB.SelectedIndexChanged
        If LB.SelectedItem IsNot Nothing Then
            Dim i As classHilfeInfo.cInfos.cIndexInfo = CType(LB.SelectedItem, classHilfeInfo.cInfos.cIndexInfo)
            If i.Datei.IndexOf(".htm") >= 0 Then
                RaiseEvent doNavigate(Webaufruf_zusammenbauen(i.Datei))
            Else
                ' Selecting the target fires this handler again, so chained references are
                ' followed until an entry with ".htm" is reached.
                Eintrag_suchen_und_markieren(i.Datei)
            End If
        End If
    End Sub
    Public Sub Eintrag_suchen_und_markieren(ByVal Eintrag As String)
        If Eintrag <> "" Then
            ' Text from the first colon onward is dropped, so "Name:xyz" searches for "Name"; a
            ' colon at position 0 leaves the string unchanged.
            Dim i As Integer = Eintrag.IndexOf(":"c)
            If i > 0 Then
                Eintrag = Eintrag.Substring(0, i)
            End If

            Dim x As classHilfeInfo.cInfos.cIndexInfo
            For Each x In LB.Items
                ' Case-insensitive exact match; the first matching item wins.
                If x.ToString.ToUpper = Eintrag.ToUpper.Trim Then
                    LB.SelectedItem = x
                    ' Scrolls the list so the match sits about five rows below the top, clamped at
                    ' the first row.
                    Dim z As Integer = LB.SelectedIndex - 5
                    If z < 0 Then z = 0
                    LB.TopIndex = z
                    Exit Sub
                End If
            Next
        End If
    End Sub
    Public Sub Eintrag_Suchen(ByVal Text As String)
        ' The emptiness check reads TBSuche.Text rather than the parameter, and the match is a
        ' case-insensitive prefix test on the first fitting item.
        If (TBSuche.Text.Trim <> "") Then
            Dim x As classHilfeInfo.cInfos.cIndexInfo
            For Each x In LB.Items
                If x.ToString.ToUpper.StartsWith(Text.Trim.ToUpper) Then
                    LB.SelectedItem = x
                    Dim z As Integer = LB.SelectedIndex - 5
                    If z < 0 Then z = 0
                    LB.TopIndex = z
                    Exit Sub
                End If
            Next
        End If
    End Sub

    Private Sub TBSuche_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TBSuche.TextChanged
        Eintrag_Suchen(TBSuche.Text)
    End Sub

End Class
End Namespace
