''' <summary>
''' Lists the farms; the farm chosen with "Kopieren" (or a double click) is the target of the
''' approvals to copy, in SelectedItem, with DialogResult.OK.
''' </summary>
Public Class frm_Copy_Genehmigungen
    Inherits Form

    Friend WithEvents dgv_Betriebe As New DataGridView With {.Name = "dgv_Betriebe", .Dock = DockStyle.Fill, .ReadOnly = True, .MultiSelect = False, .AllowUserToAddRows = False,
        .SelectionMode = DataGridViewSelectionMode.FullRowSelect, .RowHeadersVisible = False}
    Friend WithEvents btn_Copy As New Button With {.Name = "btn_Copy", .Text = "Kopieren", .Dock = DockStyle.Bottom, .Height = 32}

    Public ReadOnly Property SelectedItem As BetriebItem
        Get
            Return TryCast(dgv_Betriebe.CurrentRow?.DataBoundItem, BetriebItem)
        End Get
    End Property

    Public Sub New(Connection As SettingsClientItem)
        Text = "Genehmigungen kopieren nach"
        StartPosition = FormStartPosition.CenterParent
        Height = 600
        Controls.Add(dgv_Betriebe)
        Controls.Add(btn_Copy)
        dgv_Betriebe.DataSource = New BetriebCollection(Connection).ToList
    End Sub

    Private Sub Choose(sender As Object, e As EventArgs) Handles btn_Copy.Click, dgv_Betriebe.DoubleClick
        If SelectedItem Is Nothing Then Exit Sub
        DialogResult = DialogResult.OK
    End Sub

End Class
