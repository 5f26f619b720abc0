' Copies selected approval rows into another customer's approvals with one INSERT … SELECT
' statement. The IDs come from the grid selection and the target customer from a dialog. The
' statement runs against SQL Server or MySQL, depending on the connection's database type. The
' result is the chosen target BetriebItem, or Nothing when input is missing, the dialog is
' cancelled or the database type is not handled.
Imports System.Text
Imports Atlas
Imports Atlas.Connector
Imports Atlas.Extensions

Imports Microsoft.Data.SqlClient
Imports MySqlConnector

Namespace Maintenance.Server
Public Structure Copy

#Region "Copy: Genehmigungen"

    Private Shared ReadOnly Property CopyCommand_Genehmigungen(IDs As List(Of Integer),
                                                                Destination As Integer) As String
        Get
            ' A Nothing list is replaced by an empty one so that the ToSql call below still has an
            ' object to work on.
            If IDs Is Nothing Then IDs = New List(Of Integer)()

            Dim C As New StringBuilder
            With C
                .Append("INSERT INTO tbl_global_genehmigungen (")
                .Append("KundeID, MittelID, GueltigBis, FlaecheFreiland, FlaecheGewaechshaus, ")
                .Append("Zusatztext, Bemerkung, Verwendbar, ErstelltAm")
                .Append(") SELECT ")
                .Append("@KundeID AS KundeID, MittelID, GueltigBis, FlaecheFreiland, FlaecheGewaechshaus, ")
                .Append("Zusatztext, Bemerkung, Verwendbar, @ErstelltAm AS ErstelltAm")
                .Append(" FROM tbl_global_genehmigungen")
                .Append(" WHERE GenehmigungID IN (" & IDs.ToSql(True) & ")")
                ' Rows whose MittelID the target customer already has are left out. For example,
                ' if the target already holds MittelID 7, a selected row with MittelID 7 is not
                ' copied.
                .Append(" AND NOT MittelID IN (SELECT MittelID FROM tbl_global_genehmigungen WHERE KundeID=@KundeID)")
            End With : Return C.ToString()
        End Get
    End Property

    Public Shared Function Genehmigungen(Connection As SettingsClientItem,
                                         SelectedRows As DataGridViewSelectedRowCollection) As BetriebItem

        If Connection Is Nothing OrElse Not Connection.ConnectionInitialized Then Return Nothing
        If SelectedRows Is Nothing OrElse SelectedRows.Count = 0 Then Return Nothing

        Dim IDs As New List(Of Integer)
        ' The grid's placeholder new row is skipped, and a missing or unreadable GenehmigungID
        ' comes back as 0.
        For Each Row As DataGridViewRow In SelectedRows.Cast(Of DataGridViewRow).Where(Function(q) Not q.IsNewRow)
            IDs.Add(Row.GetValue("GenehmigungID", 0, False))
        Next
        ' Zero and negative IDs are removed, so a selection made only of such rows ends at the Any
        ' check below.
        IDs.RemoveAll(Function(R) R <= 0)

        If Not IDs.Any Then Return Nothing

        Dim Betrieb As BetriebItem = Nothing

        Using FC As New frm_Copy_Genehmigungen(Connection)
            FC.Size = New Size(1280, FC.Height)
            ' Cancelling the dialog returns Nothing before any database work is done.
            If FC.ShowDialog() <> DialogResult.OK Then Return Nothing
            Betrieb = FC.SelectedItem
        End Using

        If Betrieb Is Nothing Then Return Nothing

        Dim RowsAffected As Integer = 0

        With Connection
            Select Case .DatabaseType
                Case DatabaseType.SQLServer
                    Using Command As New SqlCommand(CopyCommand_Genehmigungen(IDs, Betrieb.KundeID), Connection.SqlConnection)
                        With Command
                            ' The connection is opened only when it is not already open.
                            If .Connection.State <> ConnectionState.Open Then .Connection.Open()
                            With .Parameters
                                .AddWithValue("@KundeID", Betrieb.KundeID)
                                .AddWithValue("@ErstelltAm", Date.Now)
                            End With
                            RowsAffected = .ExecuteNonQuery()
                        End With
                    End Using
                Case DatabaseType.MySQL
                    Using Command As New MySqlCommand(CopyCommand_Genehmigungen(IDs, Betrieb.KundeID), Connection.MySqlConnection)
                        With Command
                            If .Connection.State <> ConnectionState.Open Then .Connection.Open()
                            With .Parameters
                                .AddWithValue("@KundeID", Betrieb.KundeID)
                                .AddWithValue("@ErstelltAm", Date.Now)
                            End With
                            RowsAffected = .ExecuteNonQuery()
                        End With
                    End Using
                ' Any other database type returns Nothing without running a statement.
                Case Else : Return Nothing
            End Select
        End With

        ' The target is returned even when zero rows were inserted because every MittelID already
        ' existed.
        Return Betrieb
    End Function

#End Region

End Structure
End Namespace
