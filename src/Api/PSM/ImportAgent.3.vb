Imports Atlas
Imports Atlas.Extensions
Imports Atlas.Quartier
Imports Atlas.Quartier.Api.PSM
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
Partial Public NotInheritable Class ImportAgent
    Inherits Atlas.Quartier.Api.PSM.Agent

#Region "Mapppings"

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
