''' <summary>The product list with its filter, and the three windows of a product.</summary>
Public Class ProductTests
    Implements IDisposable

    ''' <summary>
    ''' Checks the product list filter of the main window and the info windows opened for a product,
    ''' on a seeded database. The constructor sets the name filter before the window starts, so each
    ''' test begins with all four products listed by name. Shown reads the names from the items
    ''' bound to the grid rows, and Filter sets the filter kind and search text, which re-filter the
    ''' list at once. Grid selects a product, opens an info window through a menu item, reads the
    ''' visible cells of that window's dgv_Data while Run holds it open, and then closes it.
    ''' </summary>
    Private ReadOnly Main As frm_Main

    Public Sub New()
        Thebe.My.MySettings.Default.Global_FilterMittel = CInt(Filters.MittelValue.Bezeichnung)
        Main = Ui.StartWith(Db.Seed())
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Main.Dispose()
    End Sub

    Private Function Shown() As String()
        ' Reads the bound items rather than the cell text, so column order and formatting have no
        ' effect.
        Return Main.dgv_Mittel.Rows.Cast(Of DataGridViewRow).Select(Function(r) CType(r.DataBoundItem, Atlas.Quartier.Mittel).MittelBezeichnung).ToArray
    End Function

    Private Sub Filter(Value As Filters.MittelValue, Optional Search As String = "")
        ' The combo box holds the filter values as integers, so the enum is converted first.
        Main.cb_FilterMittel.SelectedValue = CInt(Value)
        Main.tb_SearchMittel.Text = Search
    End Sub

    <Fact>
    Public Sub ListShowsTheProductsThatPassTheFilter()
        Assert.Equal({"Alpha", "Beta", "Delta", "Gamma"}, Shown)
        ' The search ignores case: ET matches only Beta.
        Filter(Filters.MittelValue.Bezeichnung, "ET")
        Assert.Equal({"Beta"}, Shown)
        Filter(Filters.MittelValue.Verwendbar_Nein)
        Assert.Equal({"Delta"}, Shown)
        Filter(Filters.MittelValue.Wirkstoff, "folpet")
        Assert.Equal({"Beta"}, Shown)
        Filter(Filters.MittelValue.SchadorganismusNebenwirkungen, "nütz")
        Assert.Equal({"Gamma"}, Shown)
        Main.cb_FilterMittel.SelectedValue = CInt(Filters.MittelValue.Typ)
        ' With the Typ filter the type combo box chooses the products, and the search text is not
        ' used.
        Main.cb_TypMittel.SelectedItem = Main.cb_TypMittel.Items.Cast(Of Atlas.Quartier.MittelTyp).Single(Function(t) t.Value = Atlas.Quartier.MittelTypValue.Insektizid)
        Assert.Equal({"Gamma"}, Shown)
        ' Changing the filter is written back to the settings.
        Assert.Equal(CInt(Filters.MittelValue.Typ), Thebe.My.MySettings.Default.Global_FilterMittel)

        Filter(Filters.MittelValue.Bezeichnung)
        ' With all four products listed, rows 0 and 2 are Alpha and Delta, which have IDs 1 and 4.
        Main.dgv_Mittel.Rows(0).Selected = True
        Main.dgv_Mittel.Rows(2).Selected = True
        ' The IDs are sorted, because the selected rows can come back in any order.
        Assert.Equal({1, 4}, Main.dgv_Mittel.GetSelectedMittel.Select(Function(q) q.MittelID).OrderBy(Function(q) q).ToArray)
    End Sub

    <Fact>
    Public Sub AlternativesShareASubstanceAndThePickedOneIsSelected()
        Main.SelectMittel(3)
        ' Opened for product 3 and closed at once. A window that is not a message box must be
        ' closed by the handler, or Run would not return.
        Dim Texts = Ui.Run(Sub() Main.tsmi_Alternativen.PerformClick(), Sub(f) f.Close())
        Main.SelectMittel(1)
        Dim Rows As String() = Nothing
        Ui.Run(Sub() Main.tsmi_Alternativen.PerformClick(),
               Sub(f)
                   Dim Grid = CType(f, frm_Info_Mittel_Alternativen).dgv_Data
                   Rows = Grid.Rows.Cast(Of DataGridViewRow).Select(Function(r) CStr(r.Cells("MittelBezeichnung").Value)).ToArray
                   ' Clicks the select button of the first row through the protected OnCellClick,
                   ' as a mouse click would.
                   GetType(DataGridView).GetMethod("OnCellClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(Grid, {New DataGridViewCellEventArgs(Grid.Columns("dgvbtn_Select").Index, 0)})
               End Sub)
        Assert.Equal({"Beta"}, Rows)
        ' Picking Beta selects product 2 in the main window.
        Assert.Equal(2, Main.SelectedMittel.MittelID)
        Main.tb_SearchMittel.Text = "al"
        ' With the list narrowed to names containing al, Beta is no longer listed, so the
        ' alternatives of product 1 are expected to be empty.
        Assert.Empty(Grid(Of frm_Info_Mittel_Alternativen)(1, Main.tsmi_Alternativen))
    End Sub

    Private Function Grid(Of T As Form)(MittelID As Integer, Item As ToolStripMenuItem) As String()
        Dim Rows As String() = Nothing
        Main.SelectMittel(MittelID)
        Ui.Run(Sub() Item.PerformClick(),
               Sub(f)
                   ' Found by name anywhere in the control tree, because the generic form type
                   ' does not expose the grid.
                   Dim g = CType(f.Controls.Find("dgv_Data", True).Single, DataGridView)
                   ' Each row becomes its visible, formatted cell values joined by |, without the
                   ' Grp column.
                   Rows = g.Rows.Cast(Of DataGridViewRow).Select(Function(r) String.Join("|", r.Cells.Cast(Of DataGridViewCell).Where(Function(c) c.Visible AndAlso c.OwningColumn.Name <> "Grp").Select(Function(c) c.FormattedValue))).ToArray
                   f.Close()
               End Sub)
        Return Rows
    End Function

    <Fact>
    Public Sub ResistanceGroupWindowListsTheProductsOfTheSameGroups()
        Assert.Equal({"Alpha|Captan: M4 (FRAC)", "Beta|Captan: M4 (FRAC)", "Beta|Folpet: M4 (FRAC)"}, Grid(Of frm_Info_Mittel_Resistenzgruppen)(1, Main.tsmi_Resistenzgruppen))
        Assert.Equal({"Gamma|Pirimicarb: 1A (IRAC)"}, Grid(Of frm_Info_Mittel_Resistenzgruppen)(3, Main.tsmi_Resistenzgruppen))

        Db.Exec("INSERT INTO tbl_Mapping_MittelWirkstoffe (MittelID, WirkstoffID, Menge, Einheit) VALUES (1, 3, 1, 'g/l')")
        Dim Beta = New MittelCollection(Main.Connection).ItemsWithResGrp(False).Single(Function(m) m.MittelID = 2)
        ' Once substance 3 is mapped to product 1, Beta's Captan is expected to carry 1A besides
        ' M4, while Folpet keeps only M4; Distinct removes repeated codes.
        Assert.Equal({"Captan: M4 1A", "Folpet: M4"}, Beta.Wirkstoffe.Select(Function(w) $"{w.Wirkstoff}: {String.Join(" ", w.ResistenzgruppenGesamt.Select(Function(r) r.Code).Distinct)}"))
    End Sub

    <Fact>
    Public Sub SubstanceWindowListsSubstancesConditionsAndGroups()
        Dim Rows = Grid(Of frm_Info_Mittel_Wirkstoffe_Resistenzgruppen)(2, Main.tsmi_WirkstoffeResistenzgruppen)
        Assert.Equal(2, Rows.Length)
        ' Product 2 has two substances, and only Captan's row carries the condition NW605.
        Assert.Contains("Captan", Rows(0)) : Assert.Contains("NW605", Rows(0)) : Assert.Contains("800 g/kg", Rows(0)) : Assert.Contains("M4 (FRAC)", Rows(0))
        Assert.Contains("Folpet", Rows(1)) : Assert.DoesNotContain("NW605", Rows(1))
    End Sub

End Class
