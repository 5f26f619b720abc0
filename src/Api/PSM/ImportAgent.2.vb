Imports Atlas
Imports Atlas.Quartier.Api.PSM

Namespace Api.PSM
    Partial Public NotInheritable Class ImportAgent
        Inherits Agent

        Public Function GetMittel(ByVal NurVerwendbar As Boolean) As IEnumerable(Of Quartier.Mittel)

            'Kennzeichnung
            Dim Kennzeichen =
                From Ke In Global.Atlas.Quartier.Api.PSM.PSM.GetKennzeichen(Me.Data.LstAuflagen, Me.Data.LstHinweise, Me.Data.LstGhsGefahrensymbole, Me.Data.LstGhsSignalwoerter)
                Where Ke.VerwendungVerboten = False
                Group By Ke.KzText, Ke.HinweisAenderungKzText, Ke.Typ Into Group
                Select Ki = Group.FirstOrDefault
                Order By Ki.KzText, Ki.HinweisAenderungKzText

            Me.SX.Add($"Get Kennzeichen ({Functions.Atlas.GetMethodName})")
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

            Me.SX.Add($"Get JoinWirkstoffe ({Functions.Atlas.GetMethodName})")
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

            Me.SX.Add($"Get JoinQuery ({Functions.Atlas.GetMethodName})")
            Using New frm_ListDebug(JoinedQuery.Where(Function(p) p.AwgZulassungsNummer > 0), "JoinQuery: " & JoinedQuery.Count & " | " & Functions.Atlas.GetMethodName, True, False)
            End Using

            Dim UpdateItems = JoinedQuery.Select(Function(p)
                                                     Return New Quartier.Mittel(p.AwgZulassungsNummer, p.AwgTyp, p.MittelWirkstufe, p.AwgTypS, p.StofflisteId, p.AwgId, p.MittelName, p.MittelTyp, p.AwgWeitere, p.Spiszettel.Select(Function(x) x.Konzentration).ToList, p.GefahreinstufungText, p.Kennzeichnung, p.Verwendungszweck, p.GewaesserSchutzAuflagenText, p.Abweichende_Einstufung_gemaess_CLP, p.Frist_abverkauf, p.Frist_aufbrauch, p.FristhinweisText)
                                                 End Function)

            Me.SX.Add($"Get UpdateItems ({Functions.Atlas.GetMethodName})")

            Dim UpdateItemsDebug As IEnumerable(Of Quartier.Mittel) = UpdateItems
            Dim test = UpdateItemsDebug.Select(Function(x) New With {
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
            Using New frm_ListDebug(test, "UpdateItemsDebug: " & test.Count & " | " & Functions.Atlas.GetMethodName, True, False)
            End Using
            Return UpdateItems
        End Function

    End Class
End Namespace
