' Stand-in for the maker's framework "Atlas": Atlas.Quartier, the domain classes of the growers'
' association (products, substances, resistance groups, conditions, labels, protective
' equipment, re-entry periods). Each is filled from the rows that Thebe's own SQL selects; the
' ...Txt properties join the item lists a product holds.

Imports Atlas.Extensions

Namespace Atlas.Quartier

    Public Enum MittelTypValue
        Unbekannt = 0
        Fungizid
        Insektizid
        Akarizid
        Herbizid
        Molluskizid
        Wachstumsregler
        Sonstiges
        Tmp
    End Enum

    ''' <summary>The kind of a product; Tag is what the database keeps in the column Typ.</summary>
    Public NotInheritable Class MittelTyp
        Public ReadOnly Property Value As MittelTypValue
        Public ReadOnly Property Tag As String
            Get
                Return If(Value = MittelTypValue.Unbekannt, String.Empty, Value.ToString)
            End Get
        End Property
        Public ReadOnly Property Text As String
            Get
                Return Tag
            End Get
        End Property
        Private Sub New(Value As MittelTypValue)
            Me.Value = Value
        End Sub
        Public Shared ReadOnly Property Items As IEnumerable(Of MittelTyp)
            Get
                Return [Enum].GetValues(GetType(MittelTypValue)).Cast(Of MittelTypValue).Select(Function(q) New MittelTyp(q))
            End Get
        End Property
        Public Shared Function GetByValue(Value As MittelTypValue) As MittelTyp
            Return Items.FirstOrDefault(Function(f) f.Value = Value)
        End Function
        ''' <summary>The type whose Tag is the given text; an unknown text gives Unbekannt.</summary>
        Public Shared Function GetByTag(Tag As String) As MittelTyp
            Return If(Items.FirstOrDefault(Function(f) f.Tag.XEquals(If(Tag, String.Empty).Trim)), GetByValue(MittelTypValue.Unbekannt))
        End Function
        Public Overrides Function ToString() As String
            Return Text
        End Function
    End Class

    ''' <summary>A dosage unit such as "Ltr" or "kg/ha".</summary>
    Public NotInheritable Class Einheit
        Public Property UnitText As String = String.Empty
        Public Sub New(UnitText As String)
            Me.UnitText = If(UnitText, String.Empty)
        End Sub
        Public Overrides Function ToString() As String
            Return UnitText
        End Function
    End Class

    ''' <summary>How a product works, by name.</summary>
    Public NotInheritable Class Wirkung
        Public Property Name As String = String.Empty
        Public Sub New(Name As String)
            Me.Name = If(Name, String.Empty)
        End Sub
        Public Overrides Function ToString() As String
            Return Name
        End Function
    End Class

    ''' <summary>What every item assigned to a product carries.</summary>
    Public MustInherit Class MittelZuordnung
        Public Property ID As Integer
        Public Property MittelID As Integer
        Public Property MittelBezeichnung As String = String.Empty
        Public Property AnwendungID As String = String.Empty
        Public Property Verwendbar As Boolean

        Protected Sub New()
        End Sub

        Protected Sub New(Row As DataRow)
            ID = Row.GetValue("ID", ID)
            MittelID = Row.GetValue("MittelID", MittelID)
            MittelBezeichnung = Row.GetValue("MittelBezeichnung", MittelBezeichnung)
        End Sub
    End Class

    Public Class Kennzeichnung
        Inherits MittelZuordnung
        Public Property KennzeichnungID As Integer
        Public Property KodeID As String = String.Empty
        Public Property Kennzeichnung As String = String.Empty
        Public Property Zusatz As String = String.Empty

        Public Sub New()
        End Sub

        Public Sub New(Row As DataRow)
            MyBase.New(Row)
            KennzeichnungID = Row.GetValue("KennzeichnungID", KennzeichnungID)
            KodeID = Row.GetValue("KodeID", KodeID)
            Kennzeichnung = Row.GetValue("Kennzeichnung", Kennzeichnung)
            Zusatz = Row.GetValue("Zusatz", Zusatz)
        End Sub

        Public Overrides Function ToString() As String
            Return String.Join(": ", {KodeID, Kennzeichnung}.WhereNotIsNullOrEmpty)
        End Function
    End Class

    Public Enum SchutzausruestungHerkunft
        Datenbank = 0
        ProduktAnwendBest
        ProduktAuflagen
        AwgAnwendBest
    End Enum

    Public Class Schutzausruestung
        Inherits MittelZuordnung
        Public Property SchutzID As Integer
        Public Property KodeID As String = String.Empty
        Public Property Schutzausruestung As String = String.Empty
        Public Property ZusatzText As String = String.Empty
        Public Property Herkunft As SchutzausruestungHerkunft = SchutzausruestungHerkunft.Datenbank

        Public Sub New()
        End Sub

        Public Sub New(Row As DataRow)
            MyBase.New(Row)
            SchutzID = Row.GetValue("SchutzID", SchutzID)
            KodeID = Row.GetValue("KodeID", KodeID)
            Schutzausruestung = Row.GetValue("Schutzausruestung", Schutzausruestung)
            ZusatzText = Row.GetValue("ZusatzText", ZusatzText)
        End Sub

        Public Overrides Function ToString() As String
            Return String.Join(": ", {KodeID, Schutzausruestung}.WhereNotIsNullOrEmpty)
        End Function
    End Class

    Public Class Wiederbetretungsfrist
        Inherits MittelZuordnung
        Public Property FristID As Integer
        Public Property KodeID As String = String.Empty
        Public Property Frist As String = String.Empty
        Public Property Zusatz As String = String.Empty

        Public Sub New()
        End Sub

        Public Sub New(Row As DataRow)
            MyBase.New(Row)
            FristID = Row.GetValue("FristID", FristID)
            KodeID = Row.GetValue("KodeID", KodeID)
            Frist = Row.GetValue("Frist", Frist)
            Zusatz = Row.GetValue("Zusatz", Zusatz)
        End Sub

        Public Overrides Function ToString() As String
            Return String.Join(": ", {KodeID, Frist}.WhereNotIsNullOrEmpty)
        End Function
    End Class

    ''' <summary>A condition (Auflage) that applies to an active substance.</summary>
    Public Class Auflage
        Public Property ID As Integer
        Public Property AuflageID As Integer
        Public Property WirkstoffID As Integer
        Public Property Auflage As String = String.Empty
        Public Property Bemerkung As String = String.Empty

        Public Sub New(Row As DataRow)
            ID = Row.GetValue("ID", ID)
            AuflageID = Row.GetValue("AuflageID", AuflageID)
            WirkstoffID = Row.GetValue("WirkstoffID", WirkstoffID)
            Auflage = Row.GetValue("Auflage", Auflage)
            Bemerkung = Row.GetValue("Bemerkung", Bemerkung)
        End Sub

        Public Overrides Function ToString() As String
            Return Auflage
        End Function
    End Class

    ''' <summary>A resistance group of an active substance, as held by one product.</summary>
    Public Class Resistenzgruppe
        Inherits MittelZuordnung
        Public Property ResGrpID As Integer
        Public Property WirkstoffID As Integer
        Public Property Wirkstoff As String = String.Empty
        Public Property Code As String = String.Empty
        Public Property Komitee As String = String.Empty
        Public Property Wirkungsweise As String = String.Empty
        Public Property ResistenzgruppeBemerkung As String = String.Empty
        Public Property Gruppenname As String = String.Empty
        Public Property Farbe_Int As Integer = Color.White.ToArgb
        Public Property Zusatz As String = String.Empty

        Public ReadOnly Property Farbe As Color
            Get
                Return Color.FromArgb(Farbe_Int)
            End Get
        End Property

        Public ReadOnly Property DisplayMember As String
            Get
                Return $"{Code.Trim} ({Komitee.Trim})".Trim
            End Get
        End Property

        ''' <summary>Substance with its group, e.g. "Captan: M4 (FRAC)".</summary>
        Public ReadOnly Property DisplayMemberReistenzgruppen As String
            Get
                Return $"{Wirkstoff}: {DisplayMember}"
            End Get
        End Property

        Public Sub New(Row As DataRow)
            MyBase.New(Row)
            ResGrpID = Row.GetValue("ResGrpID", ResGrpID)
            WirkstoffID = Row.GetValue("WirkstoffID", WirkstoffID)
            Wirkstoff = Row.GetValue("Wirkstoff", Wirkstoff)
            Code = Row.GetValue("Code", Code)
            Komitee = Row.GetValue("Komitee", Komitee)
            Wirkungsweise = Row.GetValue("Wirkungsweise", Wirkungsweise)
            ResistenzgruppeBemerkung = Row.GetValue("Bemerkung", ResistenzgruppeBemerkung)
            Gruppenname = Row.GetValue("Gruppenname", Gruppenname)
            Farbe_Int = Row.GetValue("Farbe", Farbe_Int)
            Zusatz = Row.GetValue("Zusatz", Zusatz)
            Verwendbar = Row.GetValue("Verwendbar", Verwendbar)
        End Sub

        Public Overrides Function ToString() As String
            Return DisplayMember
        End Function
    End Class

    ''' <summary>An active substance as part of one product.</summary>
    Public Class Wirkstoff
        Inherits MittelZuordnung
        Public Property WirkstoffID As Integer
        Public Property Wirkstoff As String = String.Empty
        Public Property WirkstoffEN As String = String.Empty
        Public Property WirkstoffNr As String = String.Empty
        Public Property Menge As Decimal
        Public Property Einheit As String = String.Empty
        Public Property Bemerkung As String = String.Empty
        Public Property CASNumber As String = String.Empty
        Public ReadOnly Property Auflagen As New List(Of Auflage)
        ''' <summary>The groups of this substance, one entry per product that holds it.</summary>
        Public ReadOnly Property Resistenzgruppen As New List(Of Resistenzgruppe)
        ''' <summary>Starts as Resistenzgruppen; callers may add the groups of related products.</summary>
        Public ReadOnly Property ResistenzgruppenGesamt As New List(Of Resistenzgruppe)

        Public Sub New()
        End Sub

        Public Sub New(Row As DataRow, Auflagen As IEnumerable(Of Auflage), Resistenzgruppen As IEnumerable(Of Resistenzgruppe))
            MyBase.New(Row)
            WirkstoffID = Row.GetValue("WirkstoffID", WirkstoffID)
            Wirkstoff = Row.GetValue("Wirkstoff", Wirkstoff)
            WirkstoffEN = Row.GetValue("WirkstoffEN", WirkstoffEN)
            WirkstoffNr = Row.GetValue("WirkstoffNr", WirkstoffNr)
            Menge = Row.GetValue("Menge", Menge)
            Einheit = Row.GetValue("Einheit", Einheit)
            Bemerkung = Row.GetValue("Bemerkung", Bemerkung)
            CASNumber = Row.GetValue("CASNumber", CASNumber)
            If Auflagen IsNot Nothing Then Me.Auflagen.AddRange(Auflagen.Where(Function(w) w.WirkstoffID = WirkstoffID))
            If Resistenzgruppen IsNot Nothing Then Me.Resistenzgruppen.AddRange(Resistenzgruppen.Where(Function(w) w.WirkstoffID = WirkstoffID))
            ResistenzgruppenGesamt.AddRange(Me.Resistenzgruppen)
        End Sub

        ''' <summary>Amount and unit, e.g. "500 g/l".</summary>
        Public ReadOnly Property MengeEinheit As String
            Get
                Return $"{Menge:0.###} {Einheit}".Trim
            End Get
        End Property

        Public Overrides Function ToString() As String
            Return If(Menge > 0, $"{Wirkstoff} ({MengeEinheit})", Wirkstoff)
        End Function
    End Class

    ''' <summary>A plant-protection product.</summary>
    Public Class Mittel
        Public Property MittelID As Integer
        Public Property Verwendbar As Boolean
        Public Property Typ As Global.Atlas.Quartier.MittelTyp = Global.Atlas.Quartier.MittelTyp.GetByValue(MittelTypValue.Unbekannt)
        Public Property MittelBezeichnung As String = String.Empty
        Public Property DosierungEmpfohlen As Decimal
        Public Property Einheit As New Einheit(String.Empty)
        Public Property ZugelassenBis As Date = Common.DefaultValues.DateTime.Sinatra
        Public Property AufbrauchBis As Date = Common.DefaultValues.DateTime.Sinatra
        Public Property AufbrauchIgnorieren As Boolean
        Public Property GenehmigungsPflichtig As Boolean
        Public Property BedingtGenehmigungsPflichtig As Boolean
        Public Property Bemerkung As String = String.Empty
        Public Property Kosten As Decimal
        Public Property Abstand As String = String.Empty
        Public Property Einsatzgebiet As String = String.Empty
        Public Property Einsatzbereich As String = String.Empty
        Public Property Anwendungstechnik As String = String.Empty
        Public Property Anwendungen_Pro_Jahr As Integer
        ''' <summary>The approval and application number, kept in the column Zulassungsnummer.</summary>
        Public Property AnwendungID As String = String.Empty
        Public Property Schadorganismus As String = String.Empty
        Public Property AnwendungBegrenzen As Boolean
        Public Property Max_Anwendungen As Integer
        Public Property Praeparat As String = String.Empty
        Public Property Anwendungsbedingungen As String = String.Empty
        Public Property Nebenwirkungen As String = String.Empty
        Public Property Text_Zusatz_1 As String = String.Empty
        Public Property Text_Zusatz_2 As String = String.Empty
        Public Property Behandlungsliste As String = String.Empty
        Public Property Wirkung As New Wirkung(String.Empty)

        Public Property Kennzeichnungen As New List(Of Kennzeichnung)
        Public Property Schutzausruestung As New List(Of Schutzausruestung)
        Public Property Wiederbetretungsfristen As New List(Of Wiederbetretungsfrist)
        Public Property Wirkstoffe As New List(Of Wirkstoff)

        Public Sub New()
        End Sub

        ''' <summary>A product row with the items of the four lists that belong to it.</summary>
        Public Sub New(Row As DataRow, Kennzeichnungen As IEnumerable(Of Kennzeichnung), Schutzausruestung As IEnumerable(Of Schutzausruestung), Fristen As IEnumerable(Of Wiederbetretungsfrist), Wirkstoffe As IEnumerable(Of Wirkstoff))
            MittelID = Row.GetValue("MittelID", MittelID)
            Verwendbar = Row.GetValue("Verwendbar", Verwendbar)
            Typ = Global.Atlas.Quartier.MittelTyp.GetByTag(Row.GetValue("Typ", String.Empty))
            MittelBezeichnung = Row.GetValue("MittelBezeichnung", MittelBezeichnung)
            DosierungEmpfohlen = Row.GetValue("Dosierung", DosierungEmpfohlen)
            Einheit = New Einheit(Row.GetValue("Einheit", String.Empty))
            ZugelassenBis = Row.GetValue("ZugelassenBis", ZugelassenBis)
            AufbrauchBis = Row.GetValue("AufbrauchBis", AufbrauchBis)
            AufbrauchIgnorieren = Row.GetValue("AufbrauchIgnorieren", AufbrauchIgnorieren)
            GenehmigungsPflichtig = Row.GetValue("GenehmigungsPflichtig", GenehmigungsPflichtig)
            BedingtGenehmigungsPflichtig = Row.GetValue("BedingtGenehmigungsPflichtig", BedingtGenehmigungsPflichtig)
            Bemerkung = Row.GetValue("Bemerkung", Bemerkung)
            Kosten = Row.GetValue("Kosten", Kosten)
            Abstand = Row.GetValue("Abstand", Abstand)
            Einsatzgebiet = Row.GetValue("Einsatzgebiet", Einsatzgebiet)
            Einsatzbereich = Row.GetValue("Einsatzbereich", Einsatzbereich)
            Anwendungstechnik = Row.GetValue("Anwendungstechnik", Anwendungstechnik)
            Anwendungen_Pro_Jahr = Row.GetValue("Anwendungen_Pro_Jahr", Anwendungen_Pro_Jahr)
            AnwendungID = Row.GetValue("Zulassungsnummer", AnwendungID)
            Schadorganismus = Row.GetValue("Schadorganismus", Schadorganismus)
            AnwendungBegrenzen = Row.GetValue("AnwendungBegrenzen", AnwendungBegrenzen)
            Max_Anwendungen = Row.GetValue("Max_Anwendungen", Max_Anwendungen)
            Praeparat = Row.GetValue("Praeparat", Praeparat)
            Anwendungsbedingungen = Row.GetValue("Anwendungsbedingungen", Anwendungsbedingungen)
            Nebenwirkungen = Row.GetValue("Nebenwirkungen", Nebenwirkungen)
            Text_Zusatz_1 = Row.GetValue("Text_Zusatz_1", Text_Zusatz_1)
            Text_Zusatz_2 = Row.GetValue("Text_Zusatz_2", Text_Zusatz_2)
            Behandlungsliste = Row.GetValue("Behandlungsliste", Behandlungsliste)
            Wirkung = New Wirkung(Row.GetValue("Wirkung", String.Empty))
            If Kennzeichnungen IsNot Nothing Then Me.Kennzeichnungen.AddRange(Kennzeichnungen.Where(Function(w) w.MittelID = MittelID))
            If Schutzausruestung IsNot Nothing Then Me.Schutzausruestung.AddRange(Schutzausruestung.Where(Function(w) w.MittelID = MittelID))
            If Fristen IsNot Nothing Then Wiederbetretungsfristen.AddRange(Fristen.Where(Function(w) w.MittelID = MittelID))
            If Wirkstoffe IsNot Nothing Then Me.Wirkstoffe.AddRange(Wirkstoffe.Where(Function(w) w.MittelID = MittelID))
        End Sub

        Public ReadOnly Property TypText As String
            Get
                Return Typ.Text
            End Get
        End Property

        Public ReadOnly Property KennzeichnungenTxt As String
            Get
                Return String.Join(", ", Kennzeichnungen.Select(Function(q) q.ToString))
            End Get
        End Property

        Public ReadOnly Property SchutzausruestungTxt As String
            Get
                Return String.Join(", ", Schutzausruestung.Select(Function(q) q.ToString))
            End Get
        End Property

        Public ReadOnly Property WiederbetretungsfristenTxt As String
            Get
                Return String.Join(", ", Wiederbetretungsfristen.Select(Function(q) q.ToString))
            End Get
        End Property

        Public ReadOnly Property WirkstoffeTxt As String
            Get
                Return String.Join(", ", Wirkstoffe.Select(Function(q) q.ToString))
            End Get
        End Property

        Public ReadOnly Property ResistenzgruppenTxt As String
            Get
                Return String.Join(", ", Wirkstoffe.SelectMany(Function(q) q.Resistenzgruppen).Where(Function(r) r.MittelID = MittelID).Select(Function(r) r.DisplayMember).Distinct)
            End Get
        End Property

        Public ReadOnly Property AuflagenTxt As String
            Get
                Return String.Join(", ", Wirkstoffe.SelectMany(Function(q) q.Auflagen).Select(Function(a) a.Auflage).Distinct)
            End Get
        End Property

        Public Overrides Function ToString() As String
            Return MittelBezeichnung
        End Function

#Region "PSM API"

        Private FieldStofflisteId As String = Nothing
        ''' <summary>The registration number (kennr) of the product: given by the API, else the part of AnwendungID before "/".</summary>
        Public Property StofflisteId As String
            Get
                Return If(FieldStofflisteId, AnwendungID.Split("/"c)(0))
            End Get
            Set(value As String)
                FieldStofflisteId = value
            End Set
        End Property
        ''' <summary>The API keys its conditions, notes and GHS lists by the registration number.</summary>
        Public ReadOnly Property AuflagenNr As String
            Get
                Return StofflisteId
            End Get
        End Property
        Public ReadOnly Property HinweisAenderungNr As String
            Get
                Return StofflisteId
            End Get
        End Property
        Public ReadOnly Property GhsGefahrensymboleId As String
            Get
                Return StofflisteId
            End Get
        End Property
        Public ReadOnly Property GhsSignalwortId As String
            Get
                Return StofflisteId
            End Get
        End Property
        Public Property AwgId As String = String.Empty
        Public Property AwgTyp As String = String.Empty
        Public Property AwgTypS As String = String.Empty
        Public Property MittelWirkstufe As String = String.Empty
        Public Property MittelTyp As String = String.Empty
        Public Property MittelName As String = String.Empty
        Public Property AwgWeitere As String = String.Empty
        Public Property Spiszettel As New List(Of String)
        Public Property GefahreinstufungText As String = String.Empty
        Public Property Kennzeichnung As New List(Of Api.PSM.KennzeichenItem)
        Public Property Verwendungszweck As String = String.Empty
        Public Property GewaesserSchutzAuflagenText As New List(Of String)
        Public Property Abweichende_Einstufung_gemaess_CLP As String = String.Empty
        Public Property Frist_abverkauf As Date = Common.DefaultValues.DateTime.Sinatra
        Public Property Frist_aufbrauch As Date = Common.DefaultValues.DateTime.Sinatra
        Public Property FristhinweisText As String = String.Empty
        Public Property Wasserwirtschaft As String = String.Empty
        Public ReadOnly Property Zulassungsende As Date
            Get
                Return ZugelassenBis
            End Get
        End Property

        ''' <summary>A product of the server (MittelID) with one application of the PSM API.</summary>
        Public Sub New(MittelID As Integer, AwgTyp As Api.PSM.KodeItem, MittelWirkstufe As Api.PSM.KodeItem, AwgTypS As Api.PSM.KodeItem, StofflisteId As String, AwgId As String,
                       MittelName As String, MittelTyp As String, AwgWeitere As String, Spiszettel As List(Of String), GefahreinstufungText As String,
                       Kennzeichnung As List(Of Api.PSM.KennzeichenItem), Verwendungszweck As String, GewaesserSchutzAuflagenText As List(Of String),
                       Abweichende_Einstufung_gemaess_CLP As String, Frist_abverkauf As Date, Frist_aufbrauch As Date, FristhinweisText As String)
            Me.MittelID = MittelID : Me.AwgTyp = AwgTyp?.KodeText : Me.MittelWirkstufe = MittelWirkstufe?.KodeText : Me.AwgTypS = AwgTypS?.KodeText
            Me.StofflisteId = StofflisteId : Me.AwgId = AwgId : AnwendungID = AwgId : Me.MittelName = MittelName : MittelBezeichnung = MittelName
            Me.MittelTyp = MittelTyp : Me.AwgWeitere = AwgWeitere : Me.Spiszettel = Spiszettel : Me.GefahreinstufungText = GefahreinstufungText
            Me.Kennzeichnung = Kennzeichnung : Me.Verwendungszweck = Verwendungszweck : Me.GewaesserSchutzAuflagenText = GewaesserSchutzAuflagenText
            Me.Abweichende_Einstufung_gemaess_CLP = Abweichende_Einstufung_gemaess_CLP : Me.Frist_abverkauf = Frist_abverkauf : Me.Frist_aufbrauch = Frist_aufbrauch
            Me.FristhinweisText = FristhinweisText
        End Sub

#End Region
    End Class

    ''' <summary>One row of a product with a substance, its condition and its resistance group.</summary>
    Public Class MittelWirkstoffeResistenzgruppen
        Public Property MittelID As Integer
        Public Property MittelBezeichnung As String = String.Empty
        Public Property Wirkung As String = String.Empty
        Public Property WirkstoffID As Integer
        Public Property Wirkstoff As String = String.Empty
        Public Property Menge As Decimal
        Public Property Einheit_Str As String = String.Empty
        Public Property Bemerkung_Wirkstoff As String = String.Empty
        Public Property Auflage As String = String.Empty
        Public Property Bemerkung_Auflage As String = String.Empty
        Public Property ResGrpID As Integer
        Public Property Code As String = String.Empty
        Public Property Komitee As String = String.Empty
        Public Property Wirkungsweise As String = String.Empty
        Public Property Bemerkung_ResGrp As String = String.Empty
        Public Property Farbe_Int As Integer = Color.White.ToArgb
        Public Property Gruppenname As String = String.Empty
        Public Property Zusatz As String = String.Empty

        Public ReadOnly Property MengeEinheit As String
            Get
                Return $"{Menge:0.###} {Einheit_Str}".Trim
            End Get
        End Property

        Public ReadOnly Property ResGrpDisplayMember As String
            Get
                Return If(Code.IsEmptyOrNothing, String.Empty, $"{Code.Trim} ({Komitee.Trim})")
            End Get
        End Property

        Public Sub New(Row As DataRow)
            MittelID = Row.GetValue("MittelID", MittelID)
            MittelBezeichnung = Row.GetValue("MittelBezeichnung", MittelBezeichnung)
            Wirkung = Row.GetValue("Wirkung", Wirkung)
            WirkstoffID = Row.GetValue("WirkstoffID", WirkstoffID)
            Wirkstoff = Row.GetValue("Wirkstoff", Wirkstoff)
            Menge = Row.GetValue("Menge", Menge)
            Einheit_Str = Row.GetValue("Einheit", Einheit_Str)
            Bemerkung_Wirkstoff = Row.GetValue("Bemerkung_Wirkstoff", Bemerkung_Wirkstoff)
            Auflage = Row.GetValue("Auflage", Auflage)
            Bemerkung_Auflage = Row.GetValue("Bemerkung_Auflage", Bemerkung_Auflage)
            ResGrpID = Row.GetValue("ResGrpID", ResGrpID)
            Code = Row.GetValue("Code", Code)
            Komitee = Row.GetValue("Komitee", Komitee)
            Wirkungsweise = Row.GetValue("Wirkungsweise", Wirkungsweise)
            Bemerkung_ResGrp = Row.GetValue("Bemerkung_ResGrp", Bemerkung_ResGrp)
            Farbe_Int = Row.GetValue("Farbe", Farbe_Int)
            Gruppenname = Row.GetValue("Gruppenname", Gruppenname)
            Zusatz = Row.GetValue("Zusatz", Zusatz)
        End Sub
    End Class

    ''' <summary>Names of the tables in the exported data set.</summary>
    Public NotInheritable Class Tables
        Public NotInheritable Class tbl_gb_mittel
            Public Const TableName As String = "tbl_gb_mittel"
        End Class
        Public NotInheritable Class tbl_gb_mittel_wirkstoffe_resistenzgruppen
            Public Const TableName As String = "tbl_gb_mittel_wirkstoffe_resistenzgruppen"
        End Class
        Public NotInheritable Class tbl_gb_wirkstoffe
            Public Const TableName As String = "tbl_gb_wirkstoffe"
        End Class
        Public NotInheritable Class tbl_gb_kennzeichnungen
            Public Const TableName As String = "tbl_gb_kennzeichnungen"
        End Class
        Public NotInheritable Class tbl_gb_schutzausruestung
            Public Const TableName As String = "tbl_gb_schutzausruestung"
        End Class
        Public NotInheritable Class tbl_gb_wiederbetretungsfristen
            Public Const TableName As String = "tbl_gb_wiederbetretungsfristen"
        End Class
    End Class

End Namespace

Namespace Atlas.Quartier

    ''' <summary>Information about the server a program works with; Thebe only declares a slot for it.</summary>
    Public NotInheritable Class Server
    End Class

End Namespace

Namespace Atlas.Quartier

    ''' <summary>
    ''' Builds the addresses of the association's web API, from the base address that the setting
    ''' "Atlas.ApiBaseAddress" (appSettings) names: {base}/{parameter}?key={api key}&amp;id={id}.
    ''' </summary>
    Public NotInheritable Class ApiUrlGenerator

        Public Enum ApiParameter
            Mittel
            GetGenehmigungAnhang
            GetHistorieAnhang
        End Enum

        Public Shared Property BaseAddress As String = If(Configuration.ConfigurationManager.AppSettings("Atlas.ApiBaseAddress"), "https://api.vendor.example/")

        Private ReadOnly ApiKey As String

        Public Sub New(ApiKey As String)
            Me.ApiKey = ApiKey
        End Sub

        Public Function GetUrl(Parameter As ApiParameter, ID As Integer) As Uri
            Return New Uri($"{BaseAddress.TrimEnd("/"c)}/{Parameter}?key={Uri.EscapeDataString(ApiKey)}&id={ID}")
        End Function

    End Class

End Namespace
