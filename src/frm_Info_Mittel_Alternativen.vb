' Shows a dialog listing possible alternatives to one Mittel and lets the user pick one. The
' constructor only stores the connection, the Mittel ID and the optional filter, and the Shown
' handler does the work: it checks the input, looks up the base Mittel, hides the owner form and
' fills the grid. Fill_Data narrows all Mittel to those sharing an active ingredient and a
' resistance group link with the base, then applies the filter. A click on the button column
' stores the row's Mittel in SelectedItem and closes the form, which shows the owner again.
Imports Atlas.Quartier.Master

Public Class frm_Info_Mittel_Alternativen

    ''' <summary>
    ''' Button column that Format_DGV adds back to the grid after each rebind, because Fill_Data
    ''' clears all columns; a click in it selects that row's Mittel.
    ''' </summary>
    Private Property dgvbtn_Select As New Atlas.ExtendedDataGridViewButtonColumn("dgvbtn_Select", String.Empty, "Auswählen", True, 0, True)
    ''' <summary>
    ''' Stays Nothing unless the select button was clicked, so a caller reading SelectedItem after
    ''' the dialog closes gets Nothing when the user left without choosing.
    ''' </summary>
    Private Property FieldSelectedItem As Atlas.Quartier.Mittel = Nothing
    Public ReadOnly Property SelectedItem As Atlas.Quartier.Mittel
        Get
            Return FieldSelectedItem
        End Get
    End Property
    ''' <summary>
    ''' Every read builds a new collection from the connection. Without an initialized connection it
    ''' returns an empty list, so lookups simply find nothing.
    ''' </summary>
    Private ReadOnly Property LstMittel As IEnumerable(Of Atlas.Quartier.Mittel)
        Get
            If Connection Is Nothing OrElse Connection.ConnectionInitialized = False Then
                Return New List(Of Atlas.Quartier.Mittel)
            Else
                Return New MittelCollection(Connection)
            End If
        End Get
    End Property
    Private Property Mittel As Atlas.Quartier.Mittel = Nothing
    Private Property Connection As SettingsClientItem = Nothing
    Private Property MittelID As Integer = Nothing
    Private Property Alternative As Thebe.MittelAlternative = Nothing
    Private Property Debug As Boolean = Nothing

    ''' <summary>
    ''' Only stores the arguments; loading and validation wait for the Shown event, so the form must
    ''' be shown before it has data.
    ''' </summary>
    Sub New(Connection As SettingsClientItem, MittelID As Integer, Alternative As Thebe.MittelAlternative, Debug As Boolean)
        InitializeComponent()
        Me.Connection = Connection
        Me.MittelID = MittelID
        Me.Alternative = Alternative
        Me.Debug = Debug
    End Sub

    Private Sub frm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Reads Owner directly, so the form has to be shown with an owner.
        Me.Icon = Owner.Icon
        Me.Text = Owner.Text & " | Alternativen"
        Atlas.Extensions.Extensions_Form.TakeOwnerStyle(Me, False)
    End Sub

    Private Sub frm_Shown(sender As Object, e As EventArgs) Handles MyBase.Shown

        ' Invalid input ends the dialog at once; SelectedItem is still Nothing in that case.
        If Connection Is Nothing OrElse Connection.ConnectionInitialized = False Then MessageBox.Show("Connection wurde nicht initialisiert.", Atlas.Functions.Atlas.GetMethodName, MessageBoxButtons.OK, MessageBoxIcon.Error) : Me.Close() : Exit Sub
        If MittelID <= 0 Then Me.Close() : Exit Sub

        ' Finds the base Mittel by ID; Fill_Data relies on this field being set and is only
        ' reached when the lookup succeeds.
        Mittel = LstMittel.FirstOrDefault(Function(f) f.MittelID.Equals(MittelID))
        If Mittel Is Nothing Then MessageBox.Show("Mittel wurde nicht initialisiert.", Atlas.Functions.Atlas.GetMethodName, MessageBoxButtons.OK, MessageBoxIcon.Error) : Me.Close() : Exit Sub
        If Mittel IsNot Nothing Then Me.Text = "Alternativen für Mittel: " & Chr(34) & Mittel.MittelBezeichnung & Chr(34)
        ' Hiding the owner here is paired with ShowOwner in FormClosing, so every path that closes
        ' the form brings the owner back.
        Atlas.Extensions.Extensions_Form.HideOwner(Me)
        Fill_Data()

    End Sub

    Private Sub frm_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        Atlas.Extensions.Extensions_Form.ShowOwner(Me)
    End Sub

#Region "Datagrid"

    ''' <summary>
    ''' Narrows the candidates step by step with RemoveAll on one list, so each step only sees what
    ''' the steps before it kept.
    ''' </summary>
    Public Sub Fill_Data()

        Dim LstAlternativen = New List(Of Atlas.Quartier.Mittel)(New MittelCollection(Connection, True))
        ' The base Mittel can never be its own alternative.
        LstAlternativen.RemoveAll(Function(R) R.MittelID.Equals(Mittel.MittelID))

        Dim lstWirkstoffeID_Base = Mittel.Wirkstoffe.Select(Function(q) q.WirkstoffID)
        Dim lstMittelID_WirkstoffeIsFound_Base = New List(Of Integer)
        ' Keeps only Mittel that have at least one Wirkstoff whose ID also occurs among the base
        ' Mittel's Wirkstoffe; Mittel without any Wirkstoff are dropped.
        LstAlternativen.RemoveAll(Function(q) q.Wirkstoffe.Any = False OrElse Not q.Wirkstoffe.Any(Function(R) lstWirkstoffeID_Base.Contains(R.WirkstoffID)))

        Dim lstRes_Base = Mittel.Wirkstoffe.Select(Function(q) q.Resistenzgruppen)
        Dim lstMittelID_Res_Base = New List(Of Integer)
        ' Collects the distinct MittelIDs found in the Resistenzgruppen of each base Wirkstoff;
        ' grouping by MittelID yields each ID once per Wirkstoff.
        For Each lres In lstRes_Base
            lstMittelID_Res_Base.AddRange(From q In lres Group q By q.MittelID Into GroupResult = Group Select MittelID)
        Next

        Dim lstMittelID_Res = New List(Of Integer)
        ' For every remaining candidate, gathers the MittelIDs from its Wirkstoffe'
        ' Resistenzgruppen that also appear in the base set. Example: the base groups hold IDs 5
        ' and 7, and candidate 7 has groups with IDs 7 and 9, so 7 is collected and 9 is not.
        For Each lres In LstAlternativen.Select(Function(q) q.Wirkstoffe)
            For Each lResStoff In lres.Select(Function(q) q.Resistenzgruppen)
                lstMittelID_Res.AddRange((From q2 In lResStoff Group q2 By q2.MittelID Into GroupResult = Group Select MittelID).Where(Function(q1) lstMittelID_Res_Base.Contains(q1)))
            Next
        Next

        lstMittelID_WirkstoffeIsFound_Base.AddRange(lstMittelID_Res.OrderBy(Function(q) q))

        ' A candidate survives only if its own MittelID was collected above; in the example
        ' candidate 7 stays. The sort on the list before this step has no effect on the outcome.
        LstAlternativen.RemoveAll(Function(R) lstMittelID_WirkstoffeIsFound_Base.Contains(R.MittelID) = False)

        ' Optional user filter. Each part that is set removes more rows, so all set parts must
        ' match.
        If Alternative IsNot Nothing Then
            With Alternative

                If .MittelFilter IsNot Nothing Then

                    ' Text matches are case-insensitive substring tests.
                    ' SchadorganismusNebenwirkungen keeps a Mittel if either field contains the
                    ' search text.
                    Select Case .MittelFilter.Value
                        Case Filters.MittelValue.Bezeichnung
                            LstAlternativen.RemoveAll(Function(R) R.MittelBezeichnung.ToLower.Contains(.MittelFilter.SearchText.ToLower) = False)
                        Case Filters.MittelValue.Schadorganismus
                            LstAlternativen.RemoveAll(Function(R) R.Schadorganismus.ToLower.Contains(.MittelFilter.SearchText.ToLower) = False)
                        Case Filters.MittelValue.Nebenwirkungen
                            LstAlternativen.RemoveAll(Function(R) R.Nebenwirkungen.ToLower.Contains(.MittelFilter.SearchText.ToLower) = False)
                        Case Filters.MittelValue.SchadorganismusNebenwirkungen
                            LstAlternativen.RemoveAll(Function(R) ((R.Schadorganismus.ToLower.Contains(.MittelFilter.SearchText.ToLower)) Or (R.Nebenwirkungen.ToLower.Contains(.MittelFilter.SearchText.ToLower))) = False)
                        Case Filters.MittelValue.Wirkstoff
                            LstAlternativen.RemoveAll(Function(R) R.WirkstoffeTxt.ToLower.Contains(.MittelFilter.SearchText.ToLower) = False)
                    End Select

                End If

                If .Kennzeichnung IsNot Nothing Then
                    ' Keeps Mittel that carry the chosen Kennzeichnung among their
                    ' Kennzeichnungen.
                    LstAlternativen.RemoveAll(Function(R) (R.Kennzeichnungen.Any(Function(R2) R2.KennzeichnungID.Equals(.Kennzeichnung.KennzeichnungID))) = False)
                End If

                If .Auflage IsNot Nothing Then
                    ' Keeps Mittel where any Wirkstoff has the chosen Auflage.
                    LstAlternativen.RemoveAll(Function(R) (R.Wirkstoffe.Any(Function(R2) R2.Auflagen.Any(Function(R3) R3.AuflageID.Equals(.Auflage.AuflageID)))) = False)
                End If

            End With
        End If

        With dgv_Data

            Atlas.Extensions.Extensions_DataGridView.DoubleBuffered(dgv_Data)
            ' Clearing first drops the columns of an earlier binding, including the button column.
            ' Auto sizing is off while binding and is turned on again in Format_DGV.
            .Columns.Clear()
            .AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.None
            .AutoSizeRowsMode = DataGridViewAutoSizeRowsMode.None
            ' Binds a sorted copy of the list, so rows appear alphabetically by Mittel name.
            .DataSource = LstAlternativen.OrderBy(Function(q) q.MittelBezeichnung).ToList

        End With

        Format_DGV()


    End Sub

    Private Function Format_DGV() As Boolean

        ' Only the bound properties named here stay visible; every other generated column,
        ' MittelID included, is hidden but can still be read from the row.
        Dim lstDisplayed_Base As New List(Of String) From {"MittelBezeichnung",
                                                                        "TypText",
                                                                        "ResistenzgruppenTxt",
                                                                        "AuflagenTxt",
                                                                        "Schadorganismus",
                                                                        "Bemerkung",
                                                                        "WirkstoffeTxt",
                                                                        "KennzeichnungenTxt",
                                                                        "Nebenwirkungen"}
        With dgv_Data

            For Each c As DataGridViewColumn In .Columns.Cast(Of DataGridViewColumn)
                c.Visible = lstDisplayed_Base.Contains(c.Name)
            Next
            If .Columns.Contains("MittelBezeichnung") Then .Columns("MittelBezeichnung").HeaderText = "Mittel"
            If .Columns.Contains("TypText") Then .Columns("TypText").HeaderText = "Typ"
            If .Columns.Contains("ResistenzgruppenTxt") Then .Columns("ResistenzgruppenTxt").HeaderText = "Res. Gruppen"
            If .Columns.Contains("AuflagenTxt") Then .Columns("AuflagenTxt").HeaderText = "Auflagen"
            If .Columns.Contains("WirkstoffeTxt") Then .Columns("WirkstoffeTxt").HeaderText = "Wirkstoffe"
            If .Columns.Contains("KennzeichnungenTxt") Then .Columns("KennzeichnungenTxt").HeaderText = "Kennzeichnung"

            ' The button column is added after the visibility loop, so that loop never hides it,
            ' and it is put at display position 0 before the data columns.
            With dgvbtn_Select
                .Frozen = False
                If dgv_Data.Columns.Contains(.Name) = False Then dgv_Data.Columns.Add(.Column)
                .DisplayIndex = 0
            End With

            If .Columns.Contains("MittelBezeichnung") Then .Columns("MittelBezeichnung").DisplayIndex = 1
            If .Columns.Contains("TypText") Then .Columns("TypText").DisplayIndex = 2
            If .Columns.Contains("ResistenzgruppenTxt") Then .Columns("ResistenzgruppenTxt").DisplayIndex = 3
            If .Columns.Contains("AuflagenTxt") Then .Columns("AuflagenTxt").DisplayIndex = 4
            If .Columns.Contains("Schadorganismus") Then .Columns("Schadorganismus").DisplayIndex = 5
            If .Columns.Contains("WirkstoffeTxt") Then .Columns("WirkstoffeTxt").DisplayIndex = 6
            If .Columns.Contains("Bemerkung") Then .Columns("Bemerkung").DisplayIndex = 7
            If .Columns.Contains("KennzeichnungenTxt") Then .Columns("KennzeichnungenTxt").DisplayIndex = 8
            If .Columns.Contains("Nebenwirkungen") Then .Columns("Nebenwirkungen").DisplayIndex = 9

            .AllowUserToAddRows = False
            .AllowUserToDeleteRows = False
            .ReadOnly = True
            .AllowUserToOrderColumns = False
            .AllowUserToResizeRows = False
            .MultiSelect = True
            .RowHeadersVisible = False
            .SelectionMode = DataGridViewSelectionMode.FullRowSelect

            .RowHeadersWidthSizeMode = DataGridViewRowHeadersWidthSizeMode.DisableResizing

            .ColumnHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
            .ColumnHeadersDefaultCellStyle.WrapMode = DataGridViewTriState.False
            .ColumnHeadersBorderStyle = DataGridViewHeaderBorderStyle.Raised

            .AlternatingRowsDefaultCellStyle.BackColor = Color.LightGray
            .DefaultCellStyle.SelectionBackColor = Color.Gray
            .DefaultCellStyle.Font = New Font(Me.Font.FontFamily, Me.Font.Size - 2, Me.Font.Style)
            .CellBorderStyle = DataGridViewCellBorderStyle.Raised
            .GridColor = Color.DarkGray
            .BackgroundColor = Color.White
            .BorderStyle = BorderStyle.Fixed3D

            ' Sizing to all cells happens only after all columns and styles are set.
            .AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.AllCells
            .AutoSizeRowsMode = DataGridViewAutoSizeRowsMode.AllCells

            .ClearSelection()
        End With

        ' Always returns True; Fill_Data ignores the result.
        Return True
    End Function

    Private Sub dgv_CellClick(sender As Object, e As DataGridViewCellEventArgs) Handles dgv_Data.CellClick

        ' Header clicks come with a negative index and are ignored.
        If e.ColumnIndex < 0 OrElse e.RowIndex < 0 Then Exit Sub
        If dgv_Data.Rows(e.RowIndex).IsNewRow Then Exit Sub

        ' The temporary Mittel only holds the MittelID read from the hidden column, with its own
        ' MittelID as the fallback value.
        Dim selectedValue As New Atlas.Quartier.Mittel With {.MittelID = Atlas.Extensions.Extensions_DataGridViewRow.GetValue(CType(sender, DataGridView).Rows(e.RowIndex), "MittelID", .MittelID, False)}
        ' Looks the ID up in a fresh collection, so the item returned in SelectedItem comes from
        ' the current data and is not the bound row object.
        Dim lst = LstMittel.Where(Function(q) q.MittelID.Equals(selectedValue.MittelID))
        If lst.Any = False Then Exit Sub

        Dim clickedColumn = dgv_Data.Columns(e.ColumnIndex).Name

        ' Only the button column acts; clicks on data cells merely select the row.
        Select Case clickedColumn

            Case dgvbtn_Select.Name
                FieldSelectedItem = lst.First
                Me.Close()
            Case Else
                Exit Sub

        End Select

    End Sub

    ''' <summary>
    ''' Attaching a handler keeps the grid from showing its default error dialog when a cell value
    ''' cannot be displayed.
    ''' </summary>
    Private Sub dgv_DataError(sender As Object, e As DataGridViewDataErrorEventArgs) Handles dgv_Data.DataError
        Try

        Catch ex As Exception


        End Try
    End Sub

    Private Sub frm_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown

        ' Escape closes without a selection. F1 and F2 open modal dialogs that receive the support
        ' info and are owned by this form, and Using disposes each dialog when it closes.
        Select Case e.KeyCode

            Case Keys.Escape
                Me.Close()
            Case Keys.F1
                Using f As New Atlas.frm_Info(This.I.SupportInfo)
                    f.ShowDialog(Me)
                End Using
            Case Keys.F2
                Using f As New Atlas.frm_Problemerfassung(This.I.SupportInfo)
                    f.ShowDialog(Me)
                End Using
            Case Keys.F12
                Atlas.Install.Software.RustDesk.RunDirect("")

        End Select

    End Sub


#End Region

End Class
