' Reworks the schema and data of the tbl_global_* tables by building SQL text in a StringBuilder
' and running it over the connection held by a SettingsClientItem. CorrectTables sends two SQL
' Server scripts in a fixed order. The first drops indexes and renames columns. The second widens
' columns, fills NULLs, makes columns NOT NULL, adds defaults, removes orphan rows, recreates
' indexes and adds foreign keys. CorrectValues fills missing dates and cleans ApiKey values, and
' RemoveBehandlungsliste blanks one row's Behandlungsliste on SQL Server or MySQL. No method keeps
' state between calls; each opens the shared connection only when it is not already open and
' leaves it open afterwards.
Imports Atlas
Imports Atlas.Connector
Imports Atlas.Extensions
Imports Atlas.Functions
Imports Atlas.Dialog
Imports Atlas.Excel.Operations

Imports Microsoft.Data.SqlClient
Imports Microsoft.VisualBasic.FileIO

Imports MySqlConnector

Imports System.Data
Imports System.Drawing.Text

Namespace Maintenance.Server
    ''' <summary>
    ''' Holds only Shared methods and no fields, so it serves as a container and never needs an
    ''' instance; every method receives the connection settings as an argument.
    ''' </summary>
    Public Structure Database
        ''' <summary>
        ''' The statements assume the older layout: they refer to columns such as MyID that this
        ''' method renames away. When Debug is True, each script is passed to the Debug extension on
        ''' the StringBuilder instead of being executed here.
        ''' </summary>
        Public Shared Sub CorrectTables(ByVal Connection As SettingsClientItem, Debug As Boolean)
            ' A missing connection is reported to the user, and the method returns without
            ' touching any database; no exception reaches the caller.
            If Connection Is Nothing Then
                MessageBox.Show("Connection wurde nicht initialisiert.", Atlas.GetMethodName, MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub
            End If

            Try
                Dim sql As New Text.StringBuilder

                ' Only the SQL Server case builds and runs statements.
                Select Case Connection.DatabaseType
                    Case DatabaseType.SQLServer
                        With sql
                            .Clear()
                            ' Each script starts with USE so that it runs in InitialDatabase even
                            ' when the connection's current database is a different one.
                            .AppendLine("USE " & Connection.InitialDatabase)

                            ' These indexes are removed first because SQL Server refuses to change
                            ' the type of a column that an index depends on. The second script
                            ' widens these columns to VARCHAR(MAX) and then creates the indexes
                            ' again.
                            .AppendLine("DROP INDEX IX_MT_Anwendungsbedingungen ON tbl_global_pflanzenschutzmittel;")
                            .AppendLine("DROP INDEX IX_MT_Bemerkung ON tbl_global_pflanzenschutzmittel;")
                            .AppendLine("DROP INDEX IX_MT_Nebenwirkungen ON tbl_global_pflanzenschutzmittel;")
                            .AppendLine("DROP INDEX IX_MT_Schadorganismus ON tbl_global_pflanzenschutzmittel;")
                            .AppendLine("DROP INDEX IX_MT_Text_Zusatz_1 ON tbl_global_pflanzenschutzmittel;")
                            .AppendLine("DROP INDEX IX_MT_Text_Zusatz_2 ON tbl_global_pflanzenschutzmittel;")
                            .AppendLine("DROP INDEX IX_MT_WiederbetretungsFristen ON tbl_global_pflanzenschutzmittel;")

                            ' sp_rename takes the 'table.column' name, the new name and the object
                            ' type 'COLUMN'. Each table's key gets a table-specific name, for
                            ' example tbl_global_duenger.MyID becomes DuengerID, and the indexes
                            ' and foreign keys in the second script use these names.
                            .AppendLine("EXEC sp_rename'tbl_global_duenger.MyID', 'DuengerID', 'COLUMN';")
                            .AppendLine("EXEC sp_rename'tbl_global_duenger.Bezeichnung', 'DuengerBezeichnung', 'COLUMN';")
                            .AppendLine("EXEC sp_rename'tbl_global_pflanzenschutzmittel.MyID', 'MittelID', 'COLUMN';")
                            .AppendLine("EXEC sp_rename'tbl_global_pflanzenschutzmittel.Bezeichnung', 'MittelBezeichnung', 'COLUMN';")

                            .AppendLine("EXEC sp_rename'tbl_global_kunden.MyID', 'KundeID', 'COLUMN';")
                            .AppendLine("EXEC sp_rename'tbl_global_genehmigungen.MyID', 'GenehmigungID', 'COLUMN';")
                            .AppendLine("EXEC sp_rename'tbl_global_kunden.AktivierungsKey', 'ApiKey', 'COLUMN';")
                            ' The two Bezeichnung columns in tbl_global_genehmigungen get a Tmp_
                            ' prefix rather than being dropped, so their data stays in the table.
                            .AppendLine("EXEC sp_rename'tbl_global_genehmigungen.KundeBezeichnung', 'Tmp_KundeBezeichnung', 'COLUMN';")
                            .AppendLine("EXEC sp_rename'tbl_global_genehmigungen.MittelBezeichnung', 'Tmp_MittelBezeichnung', 'COLUMN';")
                            .AppendLine("EXEC sp_rename'tbl_global_historie.MyID', 'HistorieID', 'COLUMN';")
                            ' Both this column and tbl_global_historie_kategorie.MyID end up named
                            ' HistorieKategorieID; each rename is scoped to its own table, so the
                            ' shared new name does not clash.
                            .AppendLine("EXEC sp_rename'tbl_global_historie.KategorieID', 'HistorieKategorieID', 'COLUMN';")
                            .AppendLine("EXEC sp_rename'tbl_global_historie_kategorie.MyID', 'HistorieKategorieID', 'COLUMN';")

                        End With

                        ' In debug mode the first script is handed on and not executed here, and
                        ' the second script is still built and goes through the same branch
                        ' further down.
                        If Debug Then
                            sql.Debug()
                        Else
                            ' The whole script is sent as one batch with ExecuteNonQuery.
                            ' Disposing the command at End Using does not close the connection, so
                            ' the connection stays open for the second script and for later calls.
                            Using cmd As New SqlCommand(sql.ToString(), Connection.SqlConnection)
                                With cmd
                                    With .Connection
                                        ' The shared connection may already be open from an
                                        ' earlier call, and opening an open SqlConnection throws,
                                        ' so Open is called only when the state is not Open.
                                        If .State <> ConnectionState.Open Then .Open()
                                    End With

                                    .ExecuteNonQuery()
                                End With
                            End Using
                        End If

                        ' The second script is sent as a separate batch so that it is compiled
                        ' after the renames have taken effect; its statements already use the new
                        ' names such as MittelID, KundeID and HistorieKategorieID.
                        With sql
                            .Clear()
                            .AppendLine("USE " & Connection.InitialDatabase)
                            ' Widening happens while the old indexes are gone. The columns are
                            ' those whose indexes were dropped earlier, plus Abstand and
                            ' ResistenzGruppe.
                            .AppendLine("ALTER TABLE tbl_global_pflanzenschutzmittel ALTER COLUMN Abstand VARCHAR(MAX);")
                            .AppendLine("ALTER TABLE tbl_global_pflanzenschutzmittel ALTER COLUMN Anwendungsbedingungen VARCHAR(MAX);")
                            .AppendLine("ALTER TABLE tbl_global_pflanzenschutzmittel ALTER COLUMN Bemerkung VARCHAR(MAX);")
                            .AppendLine("ALTER TABLE tbl_global_pflanzenschutzmittel ALTER COLUMN Nebenwirkungen VARCHAR(MAX);")
                            .AppendLine("ALTER TABLE tbl_global_pflanzenschutzmittel ALTER COLUMN ResistenzGruppe VARCHAR(MAX);")
                            .AppendLine("ALTER TABLE tbl_global_pflanzenschutzmittel ALTER COLUMN Schadorganismus VARCHAR(MAX);")
                            .AppendLine("ALTER TABLE tbl_global_pflanzenschutzmittel ALTER COLUMN Text_Zusatz_1 VARCHAR(MAX);")
                            .AppendLine("ALTER TABLE tbl_global_pflanzenschutzmittel ALTER COLUMN Text_Zusatz_2 VARCHAR(MAX);")
                            .AppendLine("ALTER TABLE tbl_global_pflanzenschutzmittel ALTER COLUMN WiederbetretungsFristen VARCHAR(MAX);")

                            ' NULLs are replaced before the ALTER COLUMN ... NOT NULL statements
                            ' further down, because SQL Server rejects making a column NOT NULL
                            ' while any row still holds NULL.
                            .AppendLine("UPDATE tbl_global_duenger SET TypID=0 WHERE TypID IS NULL;")

                            .AppendLine("UPDATE tbl_global_pflanzenschutzmittel SET TypID=0 WHERE TypID IS NULL;")
                            ' False.ToSql(Connection) inserts the literal that ToSql produces for
                            ' False on this connection. The same call is used for every Boolean
                            ' fill and default below, so fills and defaults agree.
                            .AppendLine("UPDATE tbl_global_pflanzenschutzmittel SET AufbrauchIgnorieren=" & False.ToSql(Connection) & " WHERE AufbrauchIgnorieren IS NULL;")
                            .AppendLine("UPDATE tbl_global_pflanzenschutzmittel SET GenehmigungsPflichtig=" & False.ToSql(Connection) & " WHERE GenehmigungsPflichtig IS NULL;")
                            .AppendLine("UPDATE tbl_global_pflanzenschutzmittel SET BedingtGenehmigungsPflichtig=" & False.ToSql(Connection) & " WHERE BedingtGenehmigungsPflichtig IS NULL;")
                            .AppendLine("UPDATE tbl_global_pflanzenschutzmittel SET AnwendungBegrenzen=" & False.ToSql(Connection) & " WHERE AnwendungBegrenzen IS NULL;")
                            .AppendLine("UPDATE tbl_global_pflanzenschutzmittel SET Max_Anwendungen=99 WHERE Max_Anwendungen IS NULL;")

                            .AppendLine("UPDATE tbl_global_kunden SET IstMitglied=" & False.ToSql(Connection) & " WHERE IstMitglied IS NULL;")
                            .AppendLine("UPDATE tbl_global_kunden SET Aktiviert=" & False.ToSql(Connection) & " WHERE Aktiviert IS NULL;")
                            .AppendLine("UPDATE tbl_global_kunden SET AdressIDBBR=0 WHERE AdressIDBBR IS NULL;")
                            .AppendLine("UPDATE tbl_global_kunden SET AdressIDCSR=0 WHERE AdressIDCSR IS NULL;")
                            .AppendLine("UPDATE tbl_global_kunden SET BDBNummer=0 WHERE BDBNummer IS NULL;")
                            .AppendLine("UPDATE tbl_global_kunden SET PLZ=0 WHERE PLZ IS NULL;")
                            ' FTPPort gets 21 not only where it is NULL but also where it is zero
                            ' or negative; for example, a stored -1 becomes 21.
                            .AppendLine("UPDATE tbl_global_kunden SET FTPPort=21 WHERE FTPPort IS NULL OR FTPPort<=0;")

                            .AppendLine("UPDATE tbl_global_kunden SET fnk_Rundschreiben=" & False.ToSql(Connection) & " WHERE fnk_Rundschreiben IS NULL;")

                            ' Links whose first four characters are numeric get the PDF export
                            ' directory and a slash put in front, so a PDFLink of 1234.pdf becomes
                            ' the directory, then "/", then 1234.pdf. ISNUMERIC returns 1 for such
                            ' a prefix, and that is compared with what ToSql gives for True.
                            .AppendLine("UPDATE tbl_global_genehmigungen SET PDFLink=CONCAT(" & RealSQLEscape(Api.ExportStructure.Directories.PDF & "/") & ", PDFLink) WHERE ISNUMERIC(SUBSTRING(PDFLink, 1, 4))=" & True.ToSql(Connection) & ";")
                            ' The same directory prefix is added to AnhangLink values whose first
                            ' 13 characters, the length of AnhangUploads, equal that word. With no
                            ' wildcard in the pattern, LIKE acts as a plain comparison here.
                            .AppendLine("UPDATE tbl_global_historie SET AnhangLink=CONCAT(" & RealSQLEscape(Api.ExportStructure.Directories.PDF & "/") & ", AnhangLink) WHERE SUBSTRING(AnhangLink, 1, 13) LIKE" & RealSQLEscape("AnhangUploads") & ";")

                            ' Units spelled Liter become Ltr in both product tables. The pattern
                            ' has no wildcard, so only values equal to Liter under the column's
                            ' collation change, not values that merely contain it.
                            .AppendLine("UPDATE tbl_global_duenger SET Einheit=" & RealSQLEscape("Ltr") & " WHERE Einheit LIKE " & RealSQLEscape("Liter"))
                            .AppendLine("UPDATE tbl_global_pflanzenschutzmittel SET Einheit=" & RealSQLEscape("Ltr") & " WHERE Einheit LIKE " & RealSQLEscape("Liter"))

                            ' The type keyword for each NOT NULL change is looked up in
                            ' SqlDbTypeCollection by SqlDbType rather than written inline; Int and
                            ' Bit are the only types used.
                            .AppendLine("ALTER TABLE tbl_global_duenger ALTER COLUMN TypID " & SqlDbTypeCollection.GetByValue(SqlDbType.Int).SqlValue & " NOT NULL;")

                            .AppendLine("ALTER TABLE tbl_global_kunden ALTER COLUMN FTPPort " & SqlDbTypeCollection.GetByValue(SqlDbType.Int).SqlValue & " NOT NULL;")

                            .AppendLine("ALTER TABLE tbl_global_pflanzenschutzmittel ALTER COLUMN TypID " & SqlDbTypeCollection.GetByValue(SqlDbType.Int).SqlValue & " NOT NULL;")
                            .AppendLine("ALTER TABLE tbl_global_pflanzenschutzmittel ALTER COLUMN AufbrauchIgnorieren " & SqlDbTypeCollection.GetByValue(SqlDbType.Bit).SqlValue & " NOT NULL;")
                            .AppendLine("ALTER TABLE tbl_global_pflanzenschutzmittel ALTER COLUMN GenehmigungsPflichtig " & SqlDbTypeCollection.GetByValue(SqlDbType.Bit).SqlValue & " NOT NULL;")
                            .AppendLine("ALTER TABLE tbl_global_pflanzenschutzmittel ALTER COLUMN BedingtGenehmigungsPflichtig " & SqlDbTypeCollection.GetByValue(SqlDbType.Bit).SqlValue & " NOT NULL;")
                            .AppendLine("ALTER TABLE tbl_global_pflanzenschutzmittel ALTER COLUMN AnwendungBegrenzen " & SqlDbTypeCollection.GetByValue(SqlDbType.Bit).SqlValue & " NOT NULL;")
                            .AppendLine("ALTER TABLE tbl_global_pflanzenschutzmittel ALTER COLUMN Max_Anwendungen " & SqlDbTypeCollection.GetByValue(SqlDbType.Int).SqlValue & " NOT NULL;")

                            .AppendLine("ALTER TABLE tbl_global_kunden ALTER COLUMN Aktiviert " & SqlDbTypeCollection.GetByValue(SqlDbType.Bit).SqlValue & " NOT NULL;")
                            .AppendLine("ALTER TABLE tbl_global_kunden ALTER COLUMN IstMitglied " & SqlDbTypeCollection.GetByValue(SqlDbType.Bit).SqlValue & " NOT NULL;")

                            .AppendLine("ALTER TABLE tbl_global_kunden ALTER COLUMN fnk_Rundschreiben " & SqlDbTypeCollection.GetByValue(SqlDbType.Bit).SqlValue & " NOT NULL;")

                            .AppendLine("ALTER TABLE tbl_global_kunden ALTER COLUMN AdressIDBBR " & SqlDbTypeCollection.GetByValue(SqlDbType.Int).SqlValue & " NOT NULL;")
                            .AppendLine("ALTER TABLE tbl_global_kunden ALTER COLUMN AdressIDCSR " & SqlDbTypeCollection.GetByValue(SqlDbType.Int).SqlValue & " NOT NULL;")
                            .AppendLine("ALTER TABLE tbl_global_kunden ALTER COLUMN BDBNummer " & SqlDbTypeCollection.GetByValue(SqlDbType.Int).SqlValue & " NOT NULL;")
                            .AppendLine("ALTER TABLE tbl_global_kunden ALTER COLUMN PLZ " & SqlDbTypeCollection.GetByValue(SqlDbType.Int).SqlValue & " NOT NULL;")
                            .AppendLine("ALTER TABLE tbl_global_kunden ALTER COLUMN FTPPort " & SqlDbTypeCollection.GetByValue(SqlDbType.Int).SqlValue & " NOT NULL;")

                            ' Defaults are added after the NOT NULL changes, so inserts that leave
                            ' these columns out still satisfy the constraint. ADD DEFAULT without
                            ' a name lets SQL Server generate the constraint name.
                            .AppendLine("ALTER TABLE tbl_global_duenger ADD DEFAULT 0 FOR TypID;")

                            .AppendLine("ALTER TABLE tbl_global_pflanzenschutzmittel ADD DEFAULT 0 FOR TypID;")
                            .AppendLine("ALTER TABLE tbl_global_pflanzenschutzmittel ADD DEFAULT " & False.ToSql(Connection) & " FOR AnwendungBegrenzen;")
                            .AppendLine("ALTER TABLE tbl_global_pflanzenschutzmittel ADD DEFAULT 0 FOR Max_Anwendungen;")

                            .AppendLine("ALTER TABLE tbl_global_kunden ADD DEFAULT " & False.ToSql(Connection) & " FOR Aktiviert;")
                            .AppendLine("ALTER TABLE tbl_global_kunden ADD DEFAULT " & False.ToSql(Connection) & " FOR IstMitglied;")

                            .AppendLine("ALTER TABLE tbl_global_kunden ADD DEFAULT " & False.ToSql(Connection) & " FOR fnk_Rundschreiben;")

                            .AppendLine("ALTER TABLE tbl_global_kunden ADD DEFAULT 0 FOR AdressIDBBR;")
                            .AppendLine("ALTER TABLE tbl_global_kunden ADD DEFAULT 0 FOR AdressIDCSR;")
                            .AppendLine("ALTER TABLE tbl_global_kunden ADD DEFAULT 0 FOR BDBNummer;")
                            .AppendLine("ALTER TABLE tbl_global_kunden ADD DEFAULT 0 FOR PLZ;")

                            .AppendLine("ALTER TABLE tbl_global_historie DROP COLUMN Gelesen;")

                            ' Approvals whose KundeID has no matching customer are deleted now,
                            ' because the foreign key on KundeID added at the end cannot be
                            ' created while existing rows violate it.
                            .AppendLine("DELETE FROM tbl_global_genehmigungen WHERE tbl_global_genehmigungen.KundeID NOT IN (SELECT tbl_global_kunden.KundeID FROM tbl_global_kunden);")

                            ' Indexes are created after the renames and type changes and use the
                            ' new key names; the IX_MT_* names dropped in the first script are
                            ' reused for the same columns.
                            .AppendLine("CREATE INDEX IX_DG_DuengerID ON tbl_global_duenger(DuengerID);")
                            .AppendLine("CREATE INDEX IX_DG_DuengerBezeichnung ON tbl_global_duenger(DuengerBezeichnung);")
                            .AppendLine("CREATE INDEX IX_DG_Hinweis ON tbl_global_duenger(Hinweis);")
                            .AppendLine("CREATE INDEX IX_DG_Naehrstoffe ON tbl_global_duenger(Naehrstoffe);")
                            .AppendLine("CREATE INDEX IX_DG_TypID ON tbl_global_duenger(TypID);")

                            .AppendLine("CREATE INDEX IX_MT_MittelID ON tbl_global_pflanzenschutzmittel(MittelID);")
                            .AppendLine("CREATE INDEX IX_MT_Anwendungsbedingungen ON tbl_global_pflanzenschutzmittel(Anwendungsbedingungen);")
                            .AppendLine("CREATE INDEX IX_MT_Bemerkung ON tbl_global_pflanzenschutzmittel(Bemerkung);")
                            .AppendLine("CREATE INDEX IX_MT_MittelBezeichnung ON tbl_global_pflanzenschutzmittel(MittelBezeichnung);")
                            .AppendLine("CREATE INDEX IX_MT_Nebenwirkungen ON tbl_global_pflanzenschutzmittel(Nebenwirkungen);")
                            .AppendLine("CREATE INDEX IX_MT_Schadorganismus ON tbl_global_pflanzenschutzmittel(Schadorganismus);")
                            .AppendLine("CREATE INDEX IX_MT_Text_Zusatz_1 ON tbl_global_pflanzenschutzmittel(Text_Zusatz_1);")
                            .AppendLine("CREATE INDEX IX_MT_Text_Zusatz_2 ON tbl_global_pflanzenschutzmittel(Text_Zusatz_2);")
                            .AppendLine("CREATE INDEX IX_MT_TypID ON tbl_global_pflanzenschutzmittel(TypID);")
                            .AppendLine("CREATE INDEX IX_MT_WiederbetretungsFristen ON tbl_global_pflanzenschutzmittel(WiederbetretungsFristen);")
                            .AppendLine("CREATE INDEX IX_MT_Wirkstoff ON tbl_global_pflanzenschutzmittel(Wirkstoff);")

                            .AppendLine("CREATE INDEX IX_KD_KundeID ON tbl_global_kunden(KundeID);")
                            .AppendLine("CREATE INDEX IX_KD_Ansprechpartner ON tbl_global_kunden(Ansprechpartner);")
                            .AppendLine("CREATE INDEX IX_KD_BDBNummer ON tbl_global_kunden(BDBNummer);")
                            .AppendLine("CREATE INDEX IX_KD_Betrieb ON tbl_global_kunden(Betrieb);")
                            .AppendLine("CREATE INDEX IX_KD_EMailAdresse ON tbl_global_kunden(EMailAdresse);")
                            .AppendLine("CREATE INDEX IX_KD_Ort ON tbl_global_kunden(Ort);")
                            .AppendLine("CREATE INDEX IX_KD_Strasse ON tbl_global_kunden(Strasse);")
                            .AppendLine("CREATE INDEX IX_KD_Telefon ON tbl_global_kunden(Telefon);")
                            .AppendLine("CREATE INDEX IX_KD_ZusatzInfo ON tbl_global_kunden(ZusatzInfo);")

                            .AppendLine("CREATE INDEX IX_GN_GenehmigungID ON tbl_global_genehmigungen(GenehmigungID);")
                            .AppendLine("CREATE INDEX IX_GN_Bemerkung ON tbl_global_genehmigungen(Bemerkung);")
                            .AppendLine("CREATE INDEX IX_GN_KundeID ON tbl_global_genehmigungen(KundeID);")
                            .AppendLine("CREATE INDEX IX_GN_MittelID ON tbl_global_genehmigungen(MittelID);")

                            .AppendLine("CREATE INDEX IX_HI_HistorieID ON tbl_global_historie(HistorieID);")
                            .AppendLine("CREATE INDEX IX_HI_HistorieKategorieID ON tbl_global_historie(HistorieKategorieID);")
                            .AppendLine("CREATE INDEX IX_HI_AnhangLink ON tbl_global_historie(AnhangLink);")

                            .AppendLine("CREATE INDEX IX_HIK_HistorieKategorieID ON tbl_global_historie_kategorie(HistorieKategorieID);")
                            .AppendLine("CREATE INDEX IX_HIK_Kategorie ON tbl_global_historie_kategorie(Kategorie);")
                            .AppendLine("CREATE INDEX IX_HIK_Beschreibung ON tbl_global_historie_kategorie(Beschreibung);")

                            ' Both foreign keys cascade, so deleting or renumbering a customer or
                            ' a product also deletes or updates its rows in
                            ' tbl_global_genehmigungen.
                            .AppendLine("ALTER TABLE tbl_global_genehmigungen ADD CONSTRAINT [FK_GN_KundeID] FOREIGN KEY(KundeID) REFERENCES tbl_global_kunden(KundeID) ON UPDATE CASCADE ON DELETE CASCADE;")
                            .AppendLine("ALTER TABLE tbl_global_genehmigungen ADD CONSTRAINT [FK_GN_MittelID] FOREIGN KEY(MittelID) REFERENCES tbl_global_pflanzenschutzmittel(MittelID) ON UPDATE CASCADE ON DELETE CASCADE;")
                        End With

                        If Debug Then
                            sql.Debug()
                        Else
                            Using cmd As New SqlCommand(sql.ToString(), Connection.SqlConnection)
                                With cmd
                                    With .Connection
                                        If .State <> ConnectionState.Open Then .Open()
                                    End With

                                    .ExecuteNonQuery()
                                End With
                            End Using
                        End If
                    Case DatabaseType.MySQL

                    Case DatabaseType.Unknown

                End Select
            Catch ex As Exception
                ' Any SQL or connection error from either script is shown with its message and the
                ' method name. The caller sees a normal return and cannot tell whether the changes
                ' were applied, and an error in the first script means the second one never runs.
                MessageBox.Show(ex.Message, Atlas.GetMethodName, MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
            Return

        End Sub

        ''' <summary>
        ''' Cleans stored values on SQL Server in a single script. Unlike CorrectTables it has no
        ''' debug mode and always executes, with the same null check and message-box error handling.
        ''' </summary>
        Public Shared Sub CorrectValues(ByVal Connection As SettingsClientItem)
            If Connection Is Nothing Then
                MessageBox.Show("Connection wurde nicht initialisiert.", Atlas.GetMethodName, MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub
            End If

            Try
                Dim sql As New Text.StringBuilder

                Select Case Connection.DatabaseType
                    Case DatabaseType.SQLServer
                        With sql
                            ' Every backslash is removed from ApiKey; for example, a\b\c becomes
                            ' abc. Both the search string and the empty replacement pass through
                            ' RealSQLEscape.
                            .AppendLine("UPDATE tbl_global_kunden SET ApiKey=REPLACE(ApiKey, " & RealSQLEscape("\") & ", " & RealSQLEscape("") & ");")

                            ' The two updates run in order within one batch. Rows whose
                            ' ZugelassenBis was NULL first receive the parameter date, and the
                            ' next statement then derives their AufbrauchBis from it instead of
                            ' leaving it NULL.
                            .AppendLine("UPDATE tbl_global_pflanzenschutzmittel SET ZugelassenBis=@ZugelassenBis WHERE ZugelassenBis IS NULL;")
                            ' AufbrauchBis is set 18 months after ZugelassenBis: January gives
                            ' July of the following year. DATEADD moves a day the target month
                            ' lacks to that month's last day, so a 31 in August becomes the end of
                            ' February. Rows that already have an AufbrauchBis are left unchanged.
                            .AppendLine("UPDATE tbl_global_pflanzenschutzmittel SET AufbrauchBis=DATEADD(MONTH, 18, ZugelassenBis) WHERE AufbrauchBis IS NULL;")
                        End With

                        Using cmd As New SqlCommand(sql.ToString(), Connection.SqlConnection)
                            With cmd
                                With .Connection
                                    If .State <> ConnectionState.Open Then .Open()
                                End With

                                With .Parameters
                                    ' The fill date is passed as a parameter rather than
                                    ' concatenated into the text. Its value comes from
                                    ' Atlas.Common.DefaultValues.DateTime.Sinatra, and
                                    ' AddWithValue infers the SQL type from that value.
                                    .AddWithValue("@ZugelassenBis", Atlas.Common.DefaultValues.DateTime.Sinatra)
                                End With

                                .ExecuteNonQuery()
                            End With
                        End Using
                    Case DatabaseType.MySQL

                    Case DatabaseType.Unknown

                End Select
            Catch ex As Exception
                MessageBox.Show(ex.Message, Atlas.GetMethodName, MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
            Return

        End Sub

        ''' <summary>
        ''' Clears the Behandlungsliste of the single tbl_global_pflanzenschutzmittel row with the
        ''' given MittelID. Unlike the other methods it has no Try block and no check of
        ''' SettingsClient, so connection and SQL errors propagate to the caller.
        ''' </summary>
        Public Shared Sub RemoveBehandlungsliste(ByVal SettingsClient As SettingsClientItem, ByVal MittelID As Integer)

            ' IDs of zero or below select no row, and the method returns without opening the
            ' connection.
            If MittelID <= 0 Then Exit Sub

            ' The builder exists only as the With target; each provider branch below reads its
            ' text with .ToString.
            With New Text.StringBuilder
                ' Append returns the same StringBuilder, so the inner With keeps appending to it.
                ' The finished statement is UPDATE tbl_global_pflanzenschutzmittel SET
                ' Behandlungsliste=@Behandlungsliste WHERE MittelID=@MittelID.
                With .Append("UPDATE tbl_global_pflanzenschutzmittel SET ")
                    .Append("Behandlungsliste=@Behandlungsliste")
                    .Append(" WHERE MittelID=@MittelID")
                End With

                ' Both providers accept the @name parameter syntax, so one statement text serves
                ' both branches; any other database type falls to Case Else and nothing is
                ' executed.
                Select Case SettingsClient.DatabaseType
                    Case DatabaseType.SQLServer
                        Using cmd As New SqlCommand(.ToString, SettingsClient.SqlConnection)
                            With cmd
                                With .Connection
                                    If .State <> ConnectionState.Open Then .Open()
                                End With

                                With .Parameters
                                    ' The list is set to an empty string rather than NULL, so
                                    ' readers of the column get an empty value, not a missing one.
                                    .AddWithValue("@Behandlungsliste", String.Empty)
                                    .AddWithValue("@MittelID", MittelID)
                                End With

                                .ExecuteNonQuery()
                            End With
                        End Using
                    Case DatabaseType.MySQL
                        ' Repeats the SQL Server steps with MySqlConnector types, using the
                        ' MySQLConnection of the same settings object.
                        Using cmd As New MySqlCommand(.ToString, SettingsClient.MySQLConnection)
                            With cmd
                                With .Connection
                                    If .State <> ConnectionState.Open Then .Open()
                                End With

                                With .Parameters
                                    .AddWithValue("@Behandlungsliste", String.Empty)
                                    .AddWithValue("@MittelID", MittelID)
                                End With

                                .ExecuteNonQuery()
                            End With
                        End Using
                    Case Else

                End Select
            End With
        End Sub

    End Structure
End Namespace
