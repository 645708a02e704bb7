' Sizes and shows two panels to fill the form's client area, depending on which of two menu items
' are checked: one panel at full height, or both stacked in halves.
Partial Public Class J_frmMain
    Inherits JKomponente.J_Form


#Region "Steuerelementdeklarationen und generischer Code - bitte nicht bearbeiten!"

#End Region

    Private Sub PanelsAnordnen()

        If mnuCANdb.Checked Then
            Panel2.Height = Me.ClientSize.Height
            Panel2.Top = 0
            Panel2.Visible = True
            Panel1.Visible = False
        End If

        If mnuAuswahl.Checked Then
            Panel1.Height = Me.ClientSize.Height
            Panel1.Top = 0
            Panel1.Visible = True
            Panel2.Visible = False
        End If

        ' When both are checked, this overrides the blocks above. Panel2 stays at top 0 and Panel1
        ' is placed below it, e.g. client height 401 gives two 200-high panels.
        If mnuCANdb.Checked And mnuAuswahl.Checked Then
            Panel2.Height = CInt((Me.ClientSize.Height - 1) / 2)
            Panel1.Top = Panel2.Top + Panel2.Height
            Panel1.Height = Panel2.Height
            Panel1.Visible = True
            Panel2.Visible = True
        End If

    End Sub


End Class
