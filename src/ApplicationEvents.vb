' Provides a shared server-info slot and a grid extension that turns the selected rows of a grid
' bound to a List(Of Mittel) into fresh Mittel objects.
Imports System.Runtime.CompilerServices
Imports Atlas.Extensions
Imports Atlas.Quartier

Public NotInheritable Class ThisProgram

    Public Shared Property ServerInfo As Server = Nothing

End Class

Public Module ThebeExtensions

    <Extension>
    Public Function GetSelectedMittel(ByVal dgv As DataGridView) As IEnumerable(Of Mittel)
        ' Returns an empty list when the grid, its selection or its data source is missing, or
        ' when the source is not a List(Of Mittel).
        If dgv Is Nothing Then Return New List(Of Mittel)
        If dgv.SelectedRows Is Nothing Then Return New List(Of Mittel)
        If dgv.DataSource Is Nothing Then Return New List(Of Mittel)
        If TryCast(dgv.DataSource, List(Of Mittel)) Is Nothing Then Return New List(Of Mittel)
        ' Skips the placeholder new row and builds new Mittel objects from the row cells by column
        ' name, so the bound items are not returned.
        Return dgv.SelectedRows.Cast(Of DataGridViewRow).Where(Function(q As DataGridViewRow) Not q.IsNewRow).Select(Function(q As DataGridViewRow) New Mittel() With {.MittelID = q.GetValue("MittelID", .MittelID, False), .MittelBezeichnung = q.GetValue("MittelBezeichnung", .MittelBezeichnung, False), .Verwendbar = q.GetValue("Verwendbar", .Verwendbar, False)})
    End Function

End Module
