Imports Atlas.Quartier.Api.PSM
Imports Atlas
Imports Atlas.Extensions
Imports Atlas.Quartier
Imports Atlas.Quartier.Settings
Imports MySqlConnector
Imports NPOI.SS.UserModel
Imports System.Data.SQLite
Imports System.Net.Http
Imports System.Windows.Forms
Imports Atlas.Utilities
Imports Atlas.Functions
Imports NPOI.OOXML.XSSF.UserModel
Imports NPOI.XSSF.UserModel
Imports Microsoft.Data.SqlClient
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq

Namespace Api.PSM
    Partial Public NotInheritable Class ImportAgent : Inherits Agent

        '-- waehrend der laufzeit eines imports gesammelte daten
        Private Property TmpMittelCollection As Thebe.MittelCollection

        ''' <summary>The import starts with the lists of the API and the products of the server.</summary>
        Public Sub New(Connection As SettingsClientItem)
            ' The base constructor runs before anything else here, and the product collection on
            ' the next line is built from the same connection item.
            MyBase.New(Connection)
            ' The product collection is built once for each agent. ImportAsync, GetMittel and
            ' GetSchutzausruestungMapping all join against it, so every product-level result in
            ' this class depends on what it holds.
            TmpMittelCollection = New Thebe.MittelCollection(Connection)
        End Sub

        ''' <summary>The code with its German text; a code the API does not list keeps an empty text.</summary>
        Private Function Kode(Code As String) As KodeItem
            ' The lookup needs both a matching KodeID and the language "DE"; when several items
            ' match, the first wins. When none matches, If() returns a new item with only KodeID
            ' set, so callers can read KodeText without a null check.
            Return If(Data.LstKode.FirstOrDefault(Function(k) k.KodeID = Code AndAlso k.Sprache = "DE"), New KodeItem With {.KodeID = Code})
        End Function

        ''' <summary>
        ''' Merges the substances, labels, protective equipment and re-entry periods of the API into the
        ''' server database, then the product mappings, and reads the products. Returns a line for each
        ''' step with its counts.
        ''' </summary>
        Public Async Function ImportAsync() As Task(Of List(Of String))
            ' Lines are added in the order the steps run. That order matters: the mapping steps
            ' further down build server collections that are meant to see the rows merged by the
            ' earlier steps.
            Dim Report As New List(Of String)

            ' Each API substance is wrapped in a Thebe.WirkstoffItem paired with a fresh, empty
            ' ResistenzgruppeItem, and the same list feeds the number update, the rename step and
            ' the merge.
            Dim Substances As New WirkstoffCollection(Connection)
            Dim ApiSubstances = Data.LstWirkstoff.Select(Function(w) New Thebe.WirkstoffItem(w, New ResistenzgruppeItem)).ToList
            Dim Numbered = Substances.UpdateWirkstoffNr(ApiSubstances)
            ' Reload sits between the number update and the rename step, so the rename and merge
            ' work on the collection as it stands after numbers were filled in.
            Substances.Reload()
            Dim Renamed = Await Substances.UpdateViaApiPsmAsync(ApiSubstances)
            ' The merge result comes first in the report line, followed by the counts from the
            ' number and rename steps.
            Report.Add($"Wirkstoffe: {Await Substances.MergeAsync(ApiSubstances)} (Nummern ergänzt: {Numbered}, Namen aktualisiert: {Renamed})")

            ' ToList fixes the label rows once, because they are used twice: for the label merge
            ' and for the product-to-label join further down.
            Dim Kennzeichen = GetKennzeichen(Data.LstAuflagen, Data.LstHinweise, Data.LstGhsGefahrensymbole, Data.LstGhsSignalwoerter).ToList
            ' Only distinct KzText values become label items, each with its German text from Kode.
            ' For example, two products that both carry the code "X" produce a single label item.
            Report.Add($"Kennzeichnungen: {Await New KennzeichnungCollection(Connection).MergeAsync(Kennzeichen.Select(Function(k) k.KzText).Distinct.Select(Function(c) New Thebe.KennzeichnungItem(Kode(c))).ToList)}")
            ' Distinct condition codes, shared by the protective-equipment and re-entry-period
            ' steps.
            Dim Codes = Data.LstAuflagen.Select(Function(a) a.Auflage).Distinct.ToList
            ' A code is dropped when its first two characters are in CodeFilter. For example,
            ' "SF245" yields the prefix "SF" and is excluded here; it reappears on the next line
            ' as a re-entry period.
            Report.Add($"Schutzausrüstung: {Await New SchutzausruestungCollection(Connection).MergeAsync(Codes.Where(Function(c) Not CodeFilter.Contains(c.XSubString(0, 2))).Select(Function(c) New Thebe.SchutzausruestungItem With {.KodeID = c, .ZusatzText = Kode(c).KodeText}).ToList)}")
            ' Only codes starting with "SF" become re-entry periods, so codes starting with "EO"
            ' end up in neither this list nor the equipment list.
            Report.Add($"Wiederbetretungsfristen: {Await New WiederbetretungsfristCollection(Connection).MergeAsync(Codes.Where(Function(c) c.StartsWith("SF")).Select(Function(c) New Thebe.WiederbetretungsfristItem With {.KodeID = c, .Zusatz = Kode(c).KodeText}).ToList)}")

            ' Only usable products are kept. They are materialized once because three of the joins
            ' below enumerate them.
            Dim Products = TmpMittelCollection.Where(Function(m) m.Verwendbar).ToList
            ' The label collection is constructed only after the label merge has finished. The
            ' join on the next line needs its KennzeichnungID values looked up by KodeID.
            Dim Labels = New Thebe.KennzeichnungCollection(Connection)
            ' Two inner joins link product to label row by StofflisteId = MittelId, then label row
            ' to server label by KzText = KodeID. Products without labels, and texts with no
            ' server entry, drop out. A product listing the same text twice yields two identical
            ' pairs.
            Report.Add($"Mittel / Kennzeichnungen: {Await New KennzeichnungMappingCollection(Connection).MergeAsync((From m In Products Join k In Kennzeichen On m.StofflisteId Equals k.MittelId Join l In Labels On k.KzText Equals l.KodeID Select New Kennzeichnung With {.MittelID = m.MittelID, .KennzeichnungID = l.KennzeichnungID}).ToList)}")
            ' GetSchutzausruestungMapping returns a deferred query; ToList here is where all its
            ' joins and debug windows actually run.
            Report.Add($"Mittel / Schutzausrüstung: {Await New SchutzausruestungMappingCollection(Connection).MergeAsync(GetSchutzausruestungMapping(True, True).ToList)}")
            Dim Periods = New Thebe.WiederbetretungsfristCollection(Connection)
            ' This is a cross join filtered by Where, not a keyed join. A condition attaches to a
            ' product when its Ebene equals either the product's StofflisteId or its AnwendungID,
            ' so 100 products and 5000 conditions mean 500,000 comparisons.
            Report.Add($"Mittel / Wiederbetretungsfristen: {Await New WiederbetretungsfristMappingCollection(Connection).MergeAsync((From m In Products From a In Data.LstAuflagen Where a.Ebene = m.StofflisteId OrElse a.Ebene = m.AnwendungID Join f In Periods On a.Auflage Equals f.KodeID Select New Wiederbetretungsfrist With {.MittelID = m.MittelID, .FristID = f.FristID}).ToList)}")
            ' Constructed after the substance merge has finished, so the WirkstoffNr join below
            ' runs against the collection as it stands after that step.
            Dim Known = New Thebe.WirkstoffCollection(Connection)
            ' Content rows link to products by StofflisteId and to server substances by
            ' WirkstoffNr. Gehalt and Einheit are copied unchanged into Menge and Einheit.
            Report.Add($"Mittel / Wirkstoffe: {Await New WirkstoffMappingCollection(Connection).MergeAsync((From m In Products Join g In Data.LstWirkstoffGehalt On m.StofflisteId Equals g.StofflisteId Join w In Known On g.WirkstoffNr Equals w.WirkstoffNr Select New Wirkstoff With {.MittelID = m.MittelID, .WirkstoffID = w.WirkstoffID, .Menge = g.Gehalt, .Einheit = g.Einheit}).ToList)}")

            ' Count enumerates the deferred result of GetMittel, which runs every query in that
            ' method, including its debug windows.
            Report.Add($"Mittel der API: {GetMittel(True).Count}")
            Return Report
        End Function

        ''' <summary>
        ''' Prefixes are compared against the first two characters of a code, taken with
        ''' XSubString(0, 2).
        ''' </summary>
        Private ReadOnly Property CodeFilter() As IEnumerable(Of String)
            Get
                ' Fresh array per call; callers cannot change the filter for later reads.
                Return New String() {"SF", "EO"}
            End Get
        End Property

        ''' <summary>
        ''' Reports how many products the import currently holds.
        ''' </summary>
        Private ReadOnly Property TmpDataOverallCount As Integer
            Get
                ' No collection yet counts as zero items.
                Return If(TmpMittelCollection Is Nothing, 0, TmpMittelCollection.Count)
            End Get
        End Property

        ''' <summary>
        ''' Builds product objects from API uses, API products and the collection. Each Group Join
        ''' followed by FirstOrDefault works as a left join, so a missing match leaves Nothing
        ''' instead of dropping the row.
        ''' </summary>
        Public Function GetMittel(ByVal NurVerwendbar As Boolean) As IEnumerable(Of Quartier.Mittel)

            'Kennzeichnung
            Dim Kennzeichen =
                From Ke In Global.Atlas.Quartier.Api.PSM.PSM.GetKennzeichen(Me.Data.LstAuflagen, Me.Data.LstHinweise, Me.Data.LstGhsGefahrensymbole, Me.Data.LstGhsSignalwoerter)
                Where Ke.VerwendungVerboten = False
                Group By Ke.KzText, Ke.HinweisAenderungKzText, Ke.Typ Into Group
                Select Ki = Group.FirstOrDefault
                Order By Ki.KzText, Ki.HinweisAenderungKzText

            ' The label query keeps rows whose use is not forbidden, groups them by text, hint and
            ' type, and keeps the first row of each group.
            Me.SX.Add($"Get Kennzeichen ({Functions.Atlas.GetMethodName})")
            ' Using creates and disposes the debug form at once. The Count in its title evaluates
            ' the deferred query.
            Using New frm_ListDebug(Kennzeichen, "Kennzeichen: " & Kennzeichen.Count & " | " & Functions.Atlas.GetMethodName, True, False)
            End Using

            'JoinWirkstoffe
            Dim JoinWirkstoffe =
                From W In Me.Data.LstWirkstoffGehalt
                Join M In Me.Data.LstMittel On W.StofflisteId Equals M.StofflisteId
                Group Join UnUsed In Me.Data.LstKode.Where(Function(p) p.IsHhnSpiszettelmerkmaleAndUnused) On W.Konzentration Equals UnUsed.KodeS Into UnUsedGroup = Group
                Group Join Gew In Me.Data.LstWirkstoff On W.StofflisteId Equals Gew.StofflisteId Into WP = Group
                Let WirkstoffId = WP.FirstOrDefault?.WirkstoffId
                Let WirkstoffName = WP.FirstOrDefault?.WirkstoffName
                Order By M.StofflisteId, W.Konzentration, WirkstoffName
                Select W.Konzentration, M.StofflisteId, WirkstoffId, WirkstoffName

            ' Substances that have no match get Nothing for WirkstoffId and WirkstoffName through
            ' ?., and the row itself is kept.
            Me.SX.Add($"Get JoinWirkstoffe ({Functions.Atlas.GetMethodName})")
            ' Again, Count in the title forces evaluation of the query.
            Using New frm_ListDebug(JoinWirkstoffe, "JoinWirkstoffe: " & JoinWirkstoffe.Count & " | " & Functions.Atlas.GetMethodName, True, False)
            End Using

            'Query
            Dim JoinedQuery =
                From Awg In Me.Data.LstAwg
                Join M In Me.Data.LstMittel On Awg.AwgId Equals M.AwgId
                Join S In TmpMittelCollection On M.StofflisteId Equals S.StofflisteId
                Group Join HhnSpiszettelAn In JoinWirkstoffe On S.StofflisteId Equals HhnSpiszettelAn.StofflisteId Into SpiszettelGroup = Group
                Group Join Gkz In Kennzeichen On S.StofflisteId Equals Gkz.MittelId Into KzGroup = Group
                Group Join AwgTypKode In Me.Data.LstKode.Where(Function(p) p.IsHhnSpiszettelmerkmaleAndUnused) On Awg.AwgTyp Equals AwgTypKode.KodeS Into AwgTypGroup = Group
                Group Join WirkstufeKode In Me.Data.LstKode.Where(Function(p) p.IsHhnSpiszettelmerkmaleAndUnused) On Awg.MittelWirkStufe Equals WirkstufeKode.KodeS Into WirkstufeGroup = Group
                Group Join AwgTypSKode In Me.Data.LstKode.Where(Function(p) p.IsHhnSpiszettelmerkmaleAndUnused) On S.AwgTypS Equals AwgTypSKode.KodeS Into AwgTypSGroup = Group
                Group Join Wb In Me.Data.LstMittelWirkbereich On S.StofflisteId Equals Wb.MittelId Into WbGroup = Group
                Group Join Au In Me.Data.LstAwgAufwand On Awg.AwgTyp Equals Au.KodeA Into AG = Group
                Group Join Aufl In Me.Data.LstAuflagen On S.AuflagenNr Equals Aufl.AuflagenNr Into AGroup = Group
                Group Join Hw In Me.Data.LstHinweise On S.HinweisAenderungNr Equals Hw.HinweisAenderungNr Into HwGroup = Group
                Group Join Ghs In Me.Data.LstGhsGefahrensymbole On S.GhsGefahrensymboleId Equals Ghs.GhsGefahrensymboleId Into GhsGroup = Group
                Group Join GhsS In Me.Data.LstGhsSignalwoerter On S.GhsSignalwortId Equals GhsS.GhsSignalwortId Into OutGroup = Group
                Group Join Sch In Me.Data.LstAwgSchadorg On Awg.AwgTyp Equals Sch.AwgTyp Into SchGroup = Group
                Let Wirkbereich = WbGroup.FirstOrDefault
                Let Aufwand = AG.Where(Function(p) p IsNot Nothing)
                Order By S.StofflisteId, Awg.AwgTyp
                Select
                    ' The approval number takes the collection entry's MittelId. The three code
                    ' fields hold the first matching code item, or Nothing. Spiszettel leaves out
                    ' entries without a Konzentration, and Kennzeichnung leaves out Nothing
                    ' entries.
                    AwgZulassungsNummer = S.MittelId,
                    StofflisteId = S.StofflisteId,
                    AwgId = Awg.AwgId,
                    AwgTyp = AwgTypGroup.FirstOrDefault,
                    MittelWirkstufe = WirkstufeGroup.FirstOrDefault,
                    AwgTypS = AwgTypSGroup.FirstOrDefault,
                    MittelTyp = S.MittelTyp,
                    MittelName = S.MittelName,
                    AwgWeitere = Awg.AwgWeitere,
                    Spiszettel = SpiszettelGroup.Where(Function(p) p.Konzentration IsNot Nothing).ToList,
                    GefahreinstufungText = Awg.GefahreinstufungText,
                    Kennzeichnung = KzGroup.Where(Function(p) p IsNot Nothing).ToKennzeichnung,
                    Verwendungszweck = S.Verwendungszweck,
                    GewaesserSchutzAuflagenText = S.GewaesserSchutzAuflagenText.ToList,
                    Abweichende_Einstufung_gemaess_CLP = S.Abweichende_Einstufung_gemaess_CLP,
                    FristhinweisText = S.FristhinweisText,
                    Frist_abverkauf = S.Frist_abverkauf,
                    Frist_aufbrauch = S.Frist_aufbrauch

            ' JoinedQuery is deferred, so this Count and each later enumeration run all the joins
            ' again.
            Me.SX.Add($"Get JoinQuery ({Functions.Atlas.GetMethodName})")
            ' The list shows only rows whose approval number is greater than zero, while the title
            ' counts every row.
            Using New frm_ListDebug(JoinedQuery.Where(Function(p) p.AwgZulassungsNummer > 0), "JoinQuery: " & JoinedQuery.Count & " | " & Functions.Atlas.GetMethodName, True, False)
            End Using

            ' Deferred projection: each enumeration builds new Mittel objects from JoinedQuery,
            ' passing only the Konzentration values of Spiszettel.
            Dim UpdateItems = JoinedQuery.Select(Function(p)
                                                     Return New Quartier.Mittel(p.AwgZulassungsNummer, p.AwgTyp, p.MittelWirkstufe, p.AwgTypS, p.StofflisteId, p.AwgId, p.MittelName, p.MittelTyp, p.AwgWeitere, p.Spiszettel.Select(Function(x) x.Konzentration).ToList, p.GefahreinstufungText, p.Kennzeichnung, p.Verwendungszweck, p.GewaesserSchutzAuflagenText, p.Abweichende_Einstufung_gemaess_CLP, p.Frist_abverkauf, p.Frist_aufbrauch, p.FristhinweisText)
                                                 End Function)

            Me.SX.Add($"Get UpdateItems ({Functions.Atlas.GetMethodName})")

            ' Debug-only projection. It removes single quotes from GefahreinstufungText, formats
            ' Zulassungsende as dd.MM.yyyy, and joins label texts and water-protection texts with
            ' line breaks.
            Dim UpdateItemsDebug = UpdateItems.Select(Function(x) New With {
                                                   x.MittelID,
                                                   x.AwgTypS,
                                                   x.MittelName,
                                                   x.MittelTyp,
                                                   x.Spiszettel,
                                                   .GefahreinstufungText = x.GefahreinstufungText?.Replace("'", ""),
                                                   x.Verwendungszweck,
                                                   x.Wasserwirtschaft,
                                                   .Zulassungsende = x.Zulassungsende.ToString("dd.MM.yyyy"),
                                                   .Kennzeichnung = x.Kennzeichnung.Select(Function(g) g.VollText).ToArray.Joined(vbNewLine),
                                                   .GewaesserschutzAuflagenText = x.GewaesserschutzAuflagenText.Join(vbNewLine),
                                                   x.FristhinweisText,
                                                   x.Frist_abverkauf,
                                                   x.Frist_aufbrauch})

            Me.SX.Add($"Get UpdateItemsDebug ({Functions.Atlas.GetMethodName})")
            ' Count here enumerates UpdateItems, which builds a complete set of Mittel objects
            ' just for the title.
            Using New frm_ListDebug(UpdateItemsDebug, "UpdateItemsDebug: " & UpdateItemsDebug.Count & " | " & Functions.Atlas.GetMethodName, True, False)
            End Using
            ' Returned unevaluated, so the Count in ImportAsync repeats all the joins.
            Return UpdateItems
        End Function

#Region "Mappings"

        ''' <summary>
        ''' Collects protective-equipment rows for usable products from product conditions and use
        ''' conditions. Only codes that match a known equipment entry are kept.
        ''' </summary>
        Public Function GetSchutzausruestungMapping(NurVerwendbar As Boolean, NurZugeordnete As Boolean) As IEnumerable(Of Atlas.Quartier.Schutzausruestung)

            ' Only usable entries pass, and the inner joins drop any entry without a matching use
            ' or product. ID keeps the entry's own product ID. MittelID comes from the use and is
            ' the key for the product-level joins below.
            Dim QueryAwg = From q In Me.TmpMittelCollection Where q.Verwendbar Join Awg In Me.Data.LstAwg On q.AnwendungID Equals Awg.AnwendungID _
                                Join Mittel In Me.Data.LstMittel On Awg.MittelID Equals Mittel.MittelID _
                            Select ID = q.MittelID, Awg.MittelID, Awg.AnwendungID, Mittel.MittelBezeichnung, q.Verwendbar


            ' QueryAwg is the base of all three condition queries below, so every enumeration of
            ' those queries re-runs its joins.
            SX.Add($"Get QueryAwg ({GetMethodName()})")
            ' The queries are deferred, so each Count() here and below runs the joins again.
            Using d As New frm_ListDebug(QueryAwg, $"QueryAwg: {QueryAwg.Count()}", True, False)
                d.StartPosition = FormStartPosition.CenterScreen
            End Using


            'Product-Anwendungsbestimmungen:
            'Pro: A0098 Anwendungsbestimmungen an das Mittel
            Dim MittelAnwendBest = From q In QueryAwg Join Auflage In Me.Data.LstAuflagen On q.MittelID Equals Auflage.Ebene _
                    Let KodeItem = Auflage.AuflageKode?.GetItem("DE") _
                    Where KodeItem IsNot Nothing AndAlso Auflage.IstAnwendungsbestimmung AndAlso Not CodeFilter.Contains(KodeItem.KodeID.XSubString(0, 2)) Select New Schutzausruestung With {.AnwendungID = q.AnwendungID, .MittelID = q.ID,
                        .MittelBezeichnung = q.MittelBezeichnung, .Verwendbar = q.Verwendbar, .KodeID = Auflage.Auflage, .ZusatzText = KodeItem.KodeText, .Herkunft = SchutzausruestungHerkunft.ProduktAnwendBest}

            ' Product-level conditions are matched by Ebene = MittelID and must be
            ' Anwendungsbestimmungen. A code with no German item yields Nothing through ?., and
            ' that row is filtered out.
            SX.Add($"Get MittelAnwendBest ({GetMethodName()})")
            Using d As New frm_ListDebug(MittelAnwendBest, $"MittelAnwendBest: {MittelAnwendBest.Count} | {GetMethodName()}", True, False)
                d.StartPosition = FormStartPosition.CenterScreen
            End Using

            'Product-Auflagen:
            'Pro: A0091 Auflagen an das Mittel
            Dim MittelAuflagen = From q In QueryAwg Join Auflage In Me.Data.LstAuflagen On q.MittelID Equals Auflage.Ebene _
                    Let KodeItem = Auflage.AuflageKode?.GetItem("DE") _
                    Where KodeItem IsNot Nothing AndAlso Not Auflage.IstAnwendungsbestimmung AndAlso Not CodeFilter.Contains(KodeItem.KodeID.XSubString(0, 2)) Select New Schutzausruestung With {.AnwendungID = q.AnwendungID, .MittelID = q.ID,
                        .MittelBezeichnung = q.MittelBezeichnung, .Verwendbar = q.Verwendbar, .KodeID = Auflage.Auflage, .ZusatzText = KodeItem.KodeText, .Herkunft = SchutzausruestungHerkunft.ProduktAuflagen}

            ' This query uses the same join with the opposite IstAnwendungsbestimmung test, so a
            ' product-level condition lands in exactly one of the two product queries.
            SX.Add($"Get MittelAuflagen ({GetMethodName()})")
            Using d As New frm_ListDebug(MittelAuflagen, $"MittelAuflagen: {MittelAuflagen.Count} | {GetMethodName()}", True, False)
                d.StartPosition = FormStartPosition.CenterScreen
            End Using


            'Awg-Anwendungsbestimmungen:
            'AWG: A0086 Anwendungsbestimmungen
            Dim AwgAnwendBest = From q In QueryAwg Join Auflage In Me.Data.LstAuflagen On q.AnwendungID Equals Auflage.Ebene _
                    Let KodeItem = Auflage.AuflageKode?.GetItem("DE") _
                    Where KodeItem IsNot Nothing AndAlso Auflage.IstAnwendungsbestimmung AndAlso Not CodeFilter.Contains(KodeItem.KodeID.XSubString(0, 2)) Select New Schutzausruestung With {.AnwendungID = q.AnwendungID, .MittelID = q.ID,
                        .MittelBezeichnung = q.MittelBezeichnung, .Verwendbar = q.Verwendbar, .KodeID = Auflage.Auflage, .ZusatzText = KodeItem.KodeText, .Herkunft = SchutzausruestungHerkunft.AwgAnwendBest}

            ' Use-level conditions are matched by Ebene = AnwendungID. Only Anwendungsbestimmungen
            ' are taken, so use-level conditions without that flag are not collected at all.
            SX.Add($"Get AwgAnwendBest ({GetMethodName()})")
            Using d As New frm_ListDebug(AwgAnwendBest, $"AwgAnwendBest: {AwgAnwendBest.Count} | {GetMethodName()}", True, False)
                d.StartPosition = FormStartPosition.CenterScreen
            End Using

            ' Product-level conditions repeat once per usable use of the product, because they are
            ' joined from QueryAwg. Concat keeps duplicates, and Herkunft records which query
            ' produced each row. Codes without a German item, or with a prefix in CodeFilter, are
            ' already gone.
            Dim Data = MittelAnwendBest.Concat(MittelAuflagen).Concat(AwgAnwendBest)

            ' OrderBy is stable, so rows of one product keep their source order.
            Dim ConcatData = From q In Data Order By q.MittelBezeichnung

            ' The ordering is by product name only, so rows for products with equal names
            ' interleave in their source order.
            SX.Add($"Get ConcatData ({GetMethodName()})")
            Using d As New frm_ListDebug(ConcatData, $"ConcatData: {ConcatData.Count} | {GetMethodName()}", True, False)
                d.StartPosition = FormStartPosition.CenterScreen
            End Using

            ' The group join with FirstOrDefault keeps each row at most once, even when several
            ' equipment entries share a code. The first entry supplies SchutzID, and codes with no
            ' entry are dropped.
            Dim JoinData = From q In ConcatData Group Join Schutz In New SchutzausruestungCollection(Me.Connection) On q.KodeID Equals Schutz.KodeID Into GrpSchutz = Group _
            Let Schutz = GrpSchutz.FirstOrDefault() _
            Where Schutz IsNot Nothing _
            Select New Schutzausruestung With {.AnwendungID = q.AnwendungID, .MittelID = q.MittelID, _
                .SchutzID = Schutz.SchutzID, .MittelBezeichnung = q.MittelBezeichnung, .Verwendbar = q.Verwendbar, .KodeID = q.KodeID, _
                .ZusatzText = q.ZusatzText, .Herkunft = q.Herkunft}

            ' The equipment collection in the Group Join is constructed once, when JoinData is
            ' defined, and not on every enumeration. The filter in the mapping queries tests the
            ' prefix of KodeItem.KodeID, whereas the merge in ImportAsync tests the Auflage code
            ' itself.
            SX.Add($"Get JoinData ({GetMethodName()})")

            ' The list shows one product's rows, while the title counts all rows.
            Using d As New frm_ListDebug(From w In JoinData Where w.MittelID = 288, $"JoinData: {JoinData.Count} | {GetMethodName()}", True, False)
                d.StartPosition = FormStartPosition.CenterScreen
            End Using

            ' Returned unevaluated, so every enumeration by the caller repeats all joins.
            Return JoinData

        End Function

#End Region

    End Class
End Namespace
