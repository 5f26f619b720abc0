' Shows the products that share a resistance group with one given product. The form is built with
' a connection and a product ID. On Shown it checks both, sets the title, hides the owner form and
' calls Fill_Data. Fill_Data finds the mapping entries for each resistance group of each of the
' product's active ingredients, groups them into one row per product and display text, binds the
' rows to the grid, and hands off to Format_DGV for layout. Closing the form shows the owner
' again.
Imports Atlas
Imports Atlas.Extensions
Imports Atlas.Functions.Atlas
Imports Atlas.Quartier
Imports System.Windows.Forms

Public Class frm_Info_Mittel_Resistenzgruppen

#Region "Declarations"

    ''' <summary>
    ''' Each read builds a new collection for MittelID and returns the first entry with that ID, or
    ''' Nothing. frm_Shown and Fill_Data read it several times, and every read queries again.
    ''' </summary>
    Private ReadOnly Property Mittel As Mittel
        Get
            Dim MittelCol As New MittelCollection(Connection, False, MittelID)
            Return MittelCol.Where(Function(p) p.MittelID = MittelID).FirstOrDefault
        End Get
    End Property
    Private Property Connection As SettingsClientItem = Nothing
    Private Property MittelID As Integer = 0
    ''' <summary>
    ''' When True, Format_DGV leaves the ID and detail columns visible.
    ''' </summary>
    Private Property Debug As Boolean = False

#End Region

#Region "Initialization"

    ''' <summary>
    ''' Only stores the arguments and loads nothing. Connection and MittelID are checked in
    ''' frm_Shown, not here.
    ''' </summary>
    Public Sub New(ByVal Connection As SettingsClientItem, ByVal MittelID As Integer, Optional ByVal Debug As Boolean = False)
        InitializeComponent()
        Me.Connection = Connection
        Me.MittelID = MittelID
        Me.Debug = Debug

    End Sub

    Private Sub frm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Load reads Owner's icon and text, so the form has to be shown with an owner.
        Me.Icon = Me.Owner.Icon
        Me.Text = Me.Owner.Text & " | Resistenzgruppen"
        Me.TakeOwnerStyle(False)

    End Sub

    Private Sub frm_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        If Connection Is Nothing OrElse Not Connection.ConnectionInitialized Then
            MessageBox.Show("Connection wurde nicht initialisiert.", GetMethodName, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Me.Close()
            Exit Sub
        End If

        ' A non-positive ID closes the form without a message.
        If MittelID <= 0 Then
            Me.Close()
            Exit Sub
        End If

        ' Picks the plural title for two or more ingredients and the singular one for one or none.
        ' Either way it replaces the title set in Load.
        Dim CountOf = Mittel.Wirkstoffe.Count
        If CountOf > 1 Then
            Me.Text = String.Format("Mittel der gleichen Resistenzgruppen ({0})", Mittel.MittelBezeichnung)
        Else
            Me.Text = String.Format("Mittel der gleichen Resistenzgruppe ({0})", Mittel.MittelBezeichnung)
        End If

        ' Hidden here and shown again in frm_FormClosing, so the owner returns however this form
        ' closes.
        Me.HideOwner()
        Fill_Data()

    End Sub

    Private Sub frm_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        Me.ShowOwner()

    End Sub

#End Region

    Public Sub Fill_Data()
        ' The full mapping collection is loaded once. Each resistance group of each ingredient
        ' then filters it by ResGrpID.
        Dim AllResitenzGruppen As New ResistenzgruppeMappingCollection(Connection)
        Dim result As New List(Of Resistenzgruppe)
        For Each Wirkstoff As Wirkstoff In Mittel.Wirkstoffe
            For Each Resistenzgruppe As Resistenzgruppe In Wirkstoff.Resistenzgruppen
                ' When two ingredients share a group, its entries are added twice. The grouping
                ' below collapses those repeats.
                result.AddRange((From ResGrp In AllResitenzGruppen Where ResGrp.ResGrpID.Equals(Resistenzgruppe.ResGrpID)))
            Next
        Next

        ' Grouping by product name and display text gives one row per distinct pair. For example,
        ' entries (A,X), (A,X), (B,X) give two rows, ordered by name and then by display text.
        Dim data = (From p In result
                    Group By p.MittelBezeichnung, p.DisplayMemberReistenzgruppen Into Grp = Group
                    Order By MittelBezeichnung, DisplayMemberReistenzgruppen).ToList

        With dgv_Data
            .DoubleBuffered()
            ' Old columns are cleared so they are regenerated from the new row type. Autosizing
            ' stays off during binding and is switched back on at the end of Format_DGV.
            .Columns.Clear()
            .AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.None
            .AutoSizeRowsMode = DataGridViewAutoSizeRowsMode.None
            .DataSource = data
        End With

        Format_DGV()

    End Sub

    Private Function Format_DGV() As Boolean
        With Me.dgv_Data
            ' Every column is checked with Contains first, because the generated columns depend on
            ' the bound row type. With the grouped rows, most of these names do not exist.
            If .Columns.Contains("ID") Then .Columns.Item("ID").Visible = Debug
            If .Columns.Contains("ResGrpID") Then .Columns.Item("ResGrpID").Visible = Debug
            If .Columns.Contains("Code") Then .Columns.Item("Code").Visible = Debug
            If .Columns.Contains("Komitee") Then .Columns.Item("Komitee").Visible = Debug
            If .Columns.Contains("Wirkungsweise") Then .Columns.Item("Wirkungsweise").Visible = Debug
            If .Columns.Contains("ResistenzgruppeBemerkung") Then .Columns.Item("ResistenzgruppeBemerkung").Visible = Debug
            If .Columns.Contains("Gruppenname") Then .Columns.Item("Gruppenname").Visible = Debug
            If .Columns.Contains("Farbe_Int") Then .Columns.Item("Farbe_Int").Visible = Debug
            If .Columns.Contains("Farbe") Then .Columns.Item("Farbe").Visible = Debug
            If .Columns.Contains("Zusatz") Then .Columns.Item("Zusatz").Visible = Debug
            If .Columns.Contains("MittelID") Then .Columns.Item("MittelID").Visible = Debug
            If .Columns.Contains("WirkstoffID") Then .Columns.Item("WirkstoffID").Visible = Debug
            If .Columns.Contains("Wirkstoff") Then .Columns.Item("Wirkstoff").Visible = Debug
            If .Columns.Contains("Grp") Then .Columns.Item("Grp").Visible = Debug

            ' These two columns are the ones that always show, and they are placed first in
            ' display order.
            If .Columns.Contains("MittelBezeichnung") Then .Columns.Item("MittelBezeichnung").HeaderText = "Mittel"
            If .Columns.Contains("DisplayMemberReistenzgruppen") Then .Columns.Item("DisplayMemberReistenzgruppen").HeaderText = "Wirkstoff"

            If .Columns.Contains("MittelBezeichnung") Then .Columns.Item("MittelBezeichnung").DisplayIndex = 0
            If .Columns.Contains("DisplayMemberReistenzgruppen") Then .Columns.Item("DisplayMemberReistenzgruppen").DisplayIndex = 1
            .AllowUserToAddRows = False
            .AllowUserToDeleteRows = False
            .ReadOnly = True
            .AllowUserToOrderColumns = False
            .AllowUserToResizeRows = False
            .MultiSelect = True
            .RowHeadersVisible = False
            .SelectionMode = DataGridViewSelectionMode.RowHeaderSelect

            .RowHeadersWidthSizeMode = DataGridViewRowHeadersWidthSizeMode.DisableResizing

            .ColumnHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
            .ColumnHeadersDefaultCellStyle.WrapMode = DataGridViewTriState.[False]
            .ColumnHeadersBorderStyle = DataGridViewHeaderBorderStyle.Raised

            .AlternatingRowsDefaultCellStyle.BackColor = Color.LightGray
            .DefaultCellStyle.SelectionBackColor = Color.Gray
            ' The cell font uses the form's family and style at two points smaller than the form's
            ' font.
            .DefaultCellStyle.Font = New Font(Me.Font.FontFamily, (Me.Font.Size - 2), Me.Font.Style)
            .CellBorderStyle = DataGridViewCellBorderStyle.Raised
            .GridColor = Color.DarkGray
            .BackgroundColor = Color.White
            .BorderStyle = BorderStyle.Fixed3D

            ' Sizing to all cells is turned on only after the font and styles are set, so it
            ' measures the final layout.
            .AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.AllCells
            .AutoSizeRowsMode = DataGridViewAutoSizeRowsMode.AllCells

            ' Clears the selection that binding leaves, so no row starts out selected.
            .ClearSelection()
        End With

        Return True

    End Function

    Private Sub dgv_DataError(ByVal sender As Object, ByVal e As DataGridViewDataErrorEventArgs) Handles dgv_Data.DataError
        Try
        Catch ex As Exception

        End Try
    End Sub

    Private Sub frm_KeyDown(sender As Object, e As KeyEventArgs) Handles MyBase.KeyDown
        ' Escape closes the form. F1 and F2 open modal dialogs with the support info and dispose
        ' them afterwards. F12 calls a direct-run routine with an empty argument.
        Select Case e.KeyCode
            Case Keys.Escape
                Me.Close()

            Case Keys.F1
                Using frm As New Atlas.frm_Info(This.I.SupportInfo)
                    With frm
                        .ShowDialog(Me)
                    End With
                End Using

            Case Keys.F2
                Using frm As New Atlas.frm_Problemerfassung(This.I.SupportInfo)
                    With frm
                        .ShowDialog(Me)
                    End With
                End Using

            Case Keys.F12
                Atlas.Install.Software.RustDesk.RunDirect("")

            Case Else

        End Select

    End Sub

End Class
