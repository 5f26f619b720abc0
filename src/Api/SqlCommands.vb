' Each read-only property builds a parameterized SELECT text with a fresh StringBuilder on every
' access; nothing is cached and no query runs here. Callers bind @KundeID and, for the approval
' queries, @Verwendbar before executing the text. The customer-scoped queries read the FTP
' connection row, the fertilizers and plant protection products mapped to a customer, and that
' customer's approvals. SelectCommand_Website instead spans all customers and filters only by the
' usability flag.
Imports Atlas.Connector

Namespace Api

    ''' <summary>
    ''' Beinhaltet statische vorgefertigte SQL-Befehle für Exportzwecke.
    ''' </summary>
    Friend Module SqlCommands

        ''' <summary>
        ''' Returns at most the row of the given KundeID, and only when FTPServer is not NULL and
        ''' does not match the LIKE pattern produced by Format.RealSQLEscape. A customer without a
        ''' configured server therefore yields an empty result rather than a row with missing
        ''' connection data.
        ''' </summary>
        Public ReadOnly Property SelectCommand_Betriebe_Ftp As String
            Get
                With New Text.StringBuilder

                    .Append("SELECT ")
                    ' The column list covers what a file-server connection needs: host, port,
                    ' protocol, credentials, mode, security, root directory, and the overwrite and
                    ' transfer settings.
                    .Append("KundeID, Betrieb, FTPServer, FTPPort, Protocol, FTPLogin, FTPPasswort, FileServerFTPMode, FileServerFTPSecure, FTPRootDirectory, FileServerOverwriteMode, FileServerTransferMode")
                    .Append(" FROM tbl_global_kunden")
                    .Append(" WHERE KundeID=@KundeID AND NOT (FTPServer IS NULL OR FTPServer LIKE " & Format.RealSQLEscape("") & ")")

                    Return .ToString
                End With
            End Get
        End Property

        ''' <summary>
        ''' Only fertilizers linked to the customer through tbl_global_mapping_duenger are returned.
        ''' The INNER JOIN drops mapping rows whose DuengerID has no entry in tbl_global_duenger,
        ''' and a fertilizer that is mapped twice appears twice.
        ''' </summary>
        Public ReadOnly Property SelectCommand_Duenger_Betrieb As String
            Get
                With New Text.StringBuilder

                    .Append("SELECT ")
                    ' Every column is aliased to its bare name, so readers can address the fields
                    ' without the table prefix; the ECPM and ECP columns follow the same pattern.
                    .Append("tbl_global_duenger.DuengerID AS DuengerID, tbl_global_duenger.Verwendbar AS Verwendbar, tbl_global_duenger.Typ AS Typ, tbl_global_duenger.DuengerBezeichnung AS DuengerBezeichnung, tbl_global_duenger.Naehrstoffe AS Naehrstoffe, tbl_global_duenger.Einheit AS Einheit, tbl_global_duenger.Einheit_Dosierung AS Einheit_Dosierung, tbl_global_duenger.N AS N, tbl_global_duenger.P AS P, tbl_global_duenger.K AS K, tbl_global_duenger.MgO AS MgO, tbl_global_duenger.S AS S, tbl_global_duenger.CaO AS CaO, tbl_global_duenger.Fe AS Fe, tbl_global_duenger.Cu AS Cu, tbl_global_duenger.ECPM0_5 AS ECPM0_5, tbl_global_duenger.ECPM1_0 AS ECPM1_0, tbl_global_duenger.ECPM1_5 AS ECPM1_5, tbl_global_duenger.ECPM2_0 AS ECPM2_0, tbl_global_duenger.ECPM2_5 AS ECPM2_5, tbl_global_duenger.ECPM3_0 AS ECPM3_0, tbl_global_duenger.ECP001 AS ECP001, tbl_global_duenger.ECP005 AS ECP005, tbl_global_duenger.ECP010 AS ECP010, tbl_global_duenger.ECP020 AS ECP020, tbl_global_duenger.Hersteller AS Hersteller, tbl_global_duenger.Wirkung_N AS Wirkung_N, tbl_global_duenger.Wirkung_P AS Wirkung_P, tbl_global_duenger.Wirkung_K AS Wirkung_K, tbl_global_duenger.Wirkung_MgO AS Wirkung_MgO, tbl_global_duenger.Wirkung_S AS Wirkung_S, tbl_global_duenger.Wirkung_CaO AS Wirkung_CaO, tbl_global_duenger.Wirkung_Fe AS Wirkung_Fe, tbl_global_duenger.Wirkung_Cu AS Wirkung_Cu, tbl_global_duenger.Hinweis AS Hinweis")
                    .Append(" FROM tbl_global_mapping_duenger")
                    .Append(" INNER JOIN tbl_global_duenger ON tbl_global_duenger.DuengerID=tbl_global_mapping_duenger.DuengerID")
                    .Append(" WHERE tbl_global_mapping_duenger.KundeID=@KundeID")
                    ' Sorting by designation hands consumers an alphabetical list without further
                    ' work.
                    .Append(" ORDER BY tbl_global_duenger.DuengerBezeichnung ASC")

                    Return .ToString
                End With
            End Get
        End Property

        Public ReadOnly Property SelectCommand_Genehmigungen As String
            Get
                With New Text.StringBuilder

                    .Append("SELECT ")
                    .Append("GenehmigungID, KundeID, MittelID, PDFLink")
                    .Append(" FROM tbl_global_genehmigungen")
                    .Append(" WHERE KundeID=@KundeID AND Verwendbar=@Verwendbar AND NOT (PDFLink IS NULL OR PDFLink LIKE '')")
                    ' Oldest approvals come first because of the ascending ErstelltAm sort; rows
                    ' with equal timestamps have no defined order.
                    .Append(" ORDER BY ErstelltAm ASC")

                    Return .ToString
                End With
            End Get
        End Property

        ''' <summary>
        ''' Joins customer master data with each approval and the product name. The LEFT JOINs keep
        ''' the customer row even when no approval exists, and then all approval and product columns
        ''' are NULL. A customer with three approvals yields three rows that repeat the customer
        ''' columns, and no ORDER BY is applied.
        ''' </summary>
        Public ReadOnly Property SelectCommand_Genehmigungen_Betrieb As String
            Get
                With New Text.StringBuilder

                    .Append("SELECT ")
                    .Append("tbl_global_kunden.KundeID AS KundeID, tbl_global_kunden.Betrieb AS Betrieb, tbl_global_kunden.Ansprechpartner AS Ansprechpartner, tbl_global_kunden.AdressIDBBR AS AdressIDBBR, tbl_global_kunden.AdressIDCSR AS AdressIDCSR, tbl_global_kunden.BDBNummer AS BDBNummer, tbl_global_kunden.fnk_Rundschreiben AS fnk_Rundschreiben, tbl_global_kunden.IstMitglied AS IstMitglied, tbl_global_kunden.Strasse AS Strasse, tbl_global_kunden.PLZ AS PLZ, tbl_global_kunden.Ort AS Ort, tbl_global_kunden.Land AS Land, tbl_global_kunden.Latitude AS Latitude, tbl_global_kunden.Longitude AS Longitude, tbl_global_kunden.IdaUrl AS IdaUrl, tbl_global_kunden.IdaFmis AS IdaFmis, tbl_global_kunden.IdaSecretKey AS IdaSecretKey, tbl_global_kunden.GlobalGapNr AS GlobalGapNr, tbl_global_kunden.Telefon AS Telefon, tbl_global_kunden.EMailAdresse AS EMailAdresse, tbl_global_genehmigungen.GenehmigungID AS GenehmigungID, tbl_global_genehmigungen.MittelID AS MittelID, tbl_global_pflanzenschutzmittel.MittelBezeichnung AS MittelBezeichnung, tbl_global_genehmigungen.GueltigBis AS GueltigBis, tbl_global_genehmigungen.PDFLink AS PDFLink, tbl_global_genehmigungen.FlaecheFreiland AS FlaecheFreiland, tbl_global_genehmigungen.FlaecheGewaechshaus AS FlaecheGewaechshaus, tbl_global_genehmigungen.Zusatztext AS Zusatztext, tbl_global_kunden.ApiKey AS ApiKey, tbl_global_genehmigungen.Verwendbar AS Verwendbar")
                    .Append(" FROM tbl_global_kunden")
                    .Append(" LEFT JOIN tbl_global_genehmigungen ON tbl_global_genehmigungen.KundeID=tbl_global_kunden.KundeID")
                    ' The product is joined through the approval's MittelID, so an approval that
                    ' points to an unknown product still appears, with MittelBezeichnung NULL.
                    .Append(" LEFT JOIN tbl_global_pflanzenschutzmittel ON tbl_global_pflanzenschutzmittel.MittelID=tbl_global_genehmigungen.MittelID")
                    .Append(" WHERE tbl_global_kunden.KundeID=@KundeID")

                    Return .ToString
                End With
            End Get
        End Property

        ''' <summary>
        ''' Returns the plant protection products mapped to the customer through
        ''' tbl_global_mapping_mittel, with their full product data; the INNER JOIN removes mappings
        ''' that have no matching product.
        ''' </summary>
        Public ReadOnly Property SelectCommand_Mittel_Betrieb As String
            Get
                With New Text.StringBuilder

                    .Append("SELECT ")
                    .Append("tbl_global_pflanzenschutzmittel.MittelID AS MittelID, tbl_global_pflanzenschutzmittel.Verwendbar AS Verwendbar, tbl_global_pflanzenschutzmittel.Typ AS Typ, tbl_global_pflanzenschutzmittel.MittelBezeichnung AS MittelBezeichnung, tbl_global_pflanzenschutzmittel.Dosierung AS Dosierung, tbl_global_pflanzenschutzmittel.Einheit AS Einheit, tbl_global_pflanzenschutzmittel.WiederbetretungsFristen AS WiederbetretungsFristen, tbl_global_pflanzenschutzmittel.Schutzausruestung AS Schutzausruestung, tbl_global_pflanzenschutzmittel.ResGr AS ResGr, tbl_global_pflanzenschutzmittel.ResistenzGruppe AS ResistenzGruppe, tbl_global_pflanzenschutzmittel.ZugelassenBis AS ZugelassenBis, tbl_global_pflanzenschutzmittel.AufbrauchIgnorieren AS AufbrauchIgnorieren, tbl_global_pflanzenschutzmittel.GenehmigungsPflichtig AS GenehmigungsPflichtig, tbl_global_pflanzenschutzmittel.BedingtGenehmigungsPflichtig AS BedingtGenehmigungsPflichtig, tbl_global_pflanzenschutzmittel.Bemerkung AS Bemerkung, tbl_global_pflanzenschutzmittel.Kosten AS Kosten, tbl_global_pflanzenschutzmittel.Wirkstoff AS Wirkstoff, tbl_global_pflanzenschutzmittel.Abstand AS Abstand, tbl_global_pflanzenschutzmittel.Einsatzgebiet AS Einsatzgebiet, tbl_global_pflanzenschutzmittel.Einsatzbereich AS Einsatzbereich, tbl_global_pflanzenschutzmittel.Anwendungstechnik AS Anwendungstechnik, tbl_global_pflanzenschutzmittel.Anwendungen_Pro_Jahr AS Anwendungen_Pro_Jahr, tbl_global_pflanzenschutzmittel.Kennzeichnung AS Kennzeichnung, tbl_global_pflanzenschutzmittel.Zulassungsnummer AS Zulassungsnummer, tbl_global_pflanzenschutzmittel.Schadorganismus AS Schadorganismus, tbl_global_pflanzenschutzmittel.AnwendungBegrenzen AS AnwendungBegrenzen, tbl_global_pflanzenschutzmittel.Max_Anwendungen AS Max_Anwendungen, tbl_global_pflanzenschutzmittel.Praeparat AS Praeparat, tbl_global_pflanzenschutzmittel.Anwendungsbedingungen AS Anwendungsbedingungen, tbl_global_pflanzenschutzmittel.Nebenwirkungen AS Nebenwirkungen, tbl_global_pflanzenschutzmittel.Text_Zusatz_1 AS Text_Zusatz_1, tbl_global_pflanzenschutzmittel.Text_Zusatz_2 AS Text_Zusatz_2, tbl_global_pflanzenschutzmittel.AufbrauchBis AS AufbrauchBis, tbl_global_pflanzenschutzmittel.Behandlungsliste AS Behandlungsliste, tbl_global_pflanzenschutzmittel.Wirkung AS Wirkung")
                    .Append(" FROM tbl_global_mapping_mittel")
                    .Append(" INNER JOIN tbl_global_pflanzenschutzmittel ON tbl_global_pflanzenschutzmittel.MittelID=tbl_global_mapping_mittel.MittelID")
                    .Append(" WHERE tbl_global_mapping_mittel.KundeID=@KundeID")
                    ' Kennzeichnung breaks ties: two products both named A are ordered by their
                    ' Kennzeichnung, while products with different names are ordered by name
                    ' alone.
                    .Append(" ORDER BY tbl_global_pflanzenschutzmittel.MittelBezeichnung ASC, tbl_global_pflanzenschutzmittel.Kennzeichnung ASC")

                    Return .ToString
                End With
            End Get
        End Property

        ''' <summary>
        ''' Covers all customers rather than one, and selects a subset of the Genehmigungen_Betrieb
        ''' columns without aliases.
        ''' </summary>
        Public ReadOnly Property SelectCommand_Website As String
            Get
                With New Text.StringBuilder

                    .Append("SELECT ")
                    .Append("tbl_global_kunden.KundeID, tbl_global_kunden.Betrieb, tbl_global_kunden.Ansprechpartner, tbl_global_kunden.AdressIDBBR, tbl_global_kunden.AdressIDCSR, tbl_global_kunden.BDBNummer, tbl_global_kunden.fnk_Rundschreiben, tbl_global_kunden.IstMitglied, tbl_global_kunden.Strasse, tbl_global_kunden.PLZ, tbl_global_kunden.Ort, tbl_global_kunden.Telefon, tbl_global_kunden.EMailAdresse, tbl_global_genehmigungen.GenehmigungID, tbl_global_genehmigungen.MittelID, tbl_global_pflanzenschutzmittel.MittelBezeichnung, tbl_global_genehmigungen.GueltigBis, tbl_global_genehmigungen.PDFLink, tbl_global_genehmigungen.FlaecheFreiland, tbl_global_genehmigungen.FlaecheGewaechshaus, tbl_global_genehmigungen.Zusatztext, tbl_global_kunden.ApiKey, tbl_global_genehmigungen.Verwendbar")
                    .Append(" FROM tbl_global_kunden")
                    .Append(" LEFT JOIN tbl_global_genehmigungen ON tbl_global_genehmigungen.KundeID=tbl_global_kunden.KundeID")
                    .Append(" LEFT JOIN tbl_global_pflanzenschutzmittel ON tbl_global_pflanzenschutzmittel.MittelID=tbl_global_genehmigungen.MittelID")
                    ' The filter is on a column of the left-joined approval table, and customers
                    ' without approvals have NULL there, so the comparison excludes them. Only
                    ' customer–approval pairs whose Verwendbar equals the parameter are returned.
                    .Append(" WHERE tbl_global_genehmigungen.Verwendbar=@Verwendbar")

                    Return .ToString
                End With
            End Get
        End Property

    End Module

End Namespace
