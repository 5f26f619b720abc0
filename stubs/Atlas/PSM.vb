' Stand-in for the maker's framework "Atlas": Atlas.Quartier.Api.PSM, the client of the federal
' plant-protection (PSM) API. The federal server can't be reached here: the lists are read from
' JSON files in the API's own shapes ({"items": [...]}, one file per endpoint), from the folder
' that the setting "Atlas.PsmApiDirectory" (appSettings) names, by default the folder PSM beside
' the program (copied from stubs/PSM).

Imports System.Runtime.CompilerServices
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq

Namespace Atlas.Quartier.Api.PSM

    ''' <summary>What a merge into the server database did.</summary>
    Public Class MergeResult
        Public Property UpdatedOrInserted As Integer
        Public Property Deleted As Integer
        Public Overrides Function ToString() As String
            Return $"{UpdatedOrInserted} übernommen, {Deleted} entfernt"
        End Function
    End Class

    ''' <summary>A code with its text (kode).</summary>
    Public Class KodeItem
        <JsonProperty("kode")> Public Property KodeID As String = String.Empty
        <JsonProperty("kodetext")> Public Property KodeText As String = String.Empty
        <JsonProperty("kodeliste")> Public Property Kodeliste As String = String.Empty
        <JsonProperty("sprache")> Public Property Sprache As String = String.Empty
        Public ReadOnly Property KodeS As String
            Get
                Return KodeID
            End Get
        End Property
        ''' <summary>A code of the list of characteristics for the treatment list.</summary>
        Public ReadOnly Property IsHhnSpiszettelmerkmaleAndUnused As Boolean
            Get
                Return Kodeliste = "SPISZETTEL"
            End Get
        End Property
    End Class

    ''' <summary>The texts of one code in its languages.</summary>
    Public Class KodeCollection
        Inherits List(Of KodeItem)
        Public Function GetItem(Sprache As String) As KodeItem
            Return FirstOrDefault(Function(k) k.Sprache.Equals(Sprache, StringComparison.OrdinalIgnoreCase))
        End Function
    End Class

    ''' <summary>An active substance (wirkstoff).</summary>
    Public Class WirkstoffItem
        <JsonProperty("wirknr")> Public Property WirkstoffID As String = String.Empty
        <JsonProperty("wirkstoffname")> Public Property WirkstoffBezeichnung As String = String.Empty
        <JsonProperty("wirkstoffname_en")> Public Property WirkstoffBezeichnungEN As String = String.Empty
        ''' <summary>The product whose substance list holds this substance (kennr).</summary>
        Public Property StofflisteId As String = String.Empty
        Public ReadOnly Property WirkstoffName As String
            Get
                Return WirkstoffBezeichnung
            End Get
        End Property
    End Class

    ''' <summary>A product (mittel), one item for each of its applications.</summary>
    Public Class MittelItem
        <JsonProperty("kennr")> Public Property MittelID As String = String.Empty
        <JsonProperty("mittelname")> Public Property MittelBezeichnung As String = String.Empty
        Public Property AwgId As String = String.Empty
        Public ReadOnly Property StofflisteId As String
            Get
                Return MittelID
            End Get
        End Property
    End Class

    ''' <summary>An application (awg) of a product.</summary>
    Public Class AwgItem
        <JsonProperty("awg_id")> Public Property AwgId As String = String.Empty
        <JsonProperty("kennr")> Public Property MittelID As String = String.Empty
        <JsonProperty("anwendungstyp")> Public Property AwgTyp As String = String.Empty
        <JsonProperty("wirkungsstufe")> Public Property MittelWirkStufe As String = String.Empty
        <JsonProperty("bemerkung")> Public Property AwgWeitere As String = String.Empty
        <JsonProperty("gefahreinstufung")> Public Property GefahreinstufungText As String = String.Empty
        Public ReadOnly Property AnwendungID As String
            Get
                Return AwgId
            End Get
        End Property
    End Class

    ''' <summary>A condition or instruction for use (auflagen) on a product or application (ebene).</summary>
    Public Class AuflageItem
        <JsonProperty("ebene")> Public Property Ebene As String = String.Empty
        <JsonProperty("auflage")> Public Property Auflage As String = String.Empty
        <JsonProperty("anwendbest")> Public Property Anwendbest As String = String.Empty
        Public Property AuflageKode As KodeCollection
        Public ReadOnly Property AuflagenNr As String
            Get
                Return Ebene
            End Get
        End Property
        Public ReadOnly Property IstAnwendungsbestimmung As Boolean
            Get
                Return Anwendbest = "J"
            End Get
        End Property
    End Class

    Public Class HinweisItem
        <JsonProperty("kennr")> Public Property HinweisAenderungNr As String = String.Empty
        <JsonProperty("hinweis")> Public Property Hinweis As String = String.Empty
    End Class

    Public Class GhsGefahrensymbolItem
        <JsonProperty("kennr")> Public Property GhsGefahrensymboleId As String = String.Empty
        <JsonProperty("gefahrensymbol")> Public Property Gefahrensymbol As String = String.Empty
    End Class

    Public Class GhsSignalwortItem
        <JsonProperty("kennr")> Public Property GhsSignalwortId As String = String.Empty
        <JsonProperty("signalwort")> Public Property Signalwort As String = String.Empty
    End Class

    ''' <summary>The content of a substance in a product (wirkstoff_gehalt).</summary>
    Public Class WirkstoffGehaltItem
        <JsonProperty("kennr")> Public Property StofflisteId As String = String.Empty
        <JsonProperty("wirknr")> Public Property WirkstoffNr As String = String.Empty
        <JsonProperty("gehalt_rein")> Public Property Gehalt As Decimal
        <JsonProperty("gehalt_einheit")> Public Property Einheit As String = String.Empty
        Public ReadOnly Property Konzentration As String
            Get
                Return $"{Gehalt:0.###} {Einheit}".Trim
            End Get
        End Property
    End Class

    Public Class MittelWirkbereichItem
        <JsonProperty("kennr")> Public Property MittelId As String = String.Empty
        <JsonProperty("wirkungsbereich")> Public Property Wirkbereich As String = String.Empty
    End Class

    Public Class AwgAufwandItem
        <JsonProperty("awg_id")> Public Property AwgId As String = String.Empty
        <JsonProperty("aufwandbedingung")> Public Property KodeA As String = String.Empty
        <JsonProperty("m_aufwand")> Public Property Aufwand As Decimal
        <JsonProperty("m_aufwand_einheit")> Public Property Einheit As String = String.Empty
    End Class

    Public Class AwgSchadorgItem
        <JsonProperty("awg_id")> Public Property AwgId As String = String.Empty
        <JsonProperty("anwendungstyp")> Public Property AwgTyp As String = String.Empty
        <JsonProperty("schadorg")> Public Property Schadorganismus As String = String.Empty
    End Class

    ''' <summary>A label of a product: from its instructions, GHS hazard symbols and signal words.</summary>
    Public Class KennzeichenItem
        Public Property MittelId As String = String.Empty
        Public Property KzText As String = String.Empty
        Public Property HinweisAenderungKzText As String = String.Empty
        Public Property Typ As String = String.Empty
        Public Property VerwendungVerboten As Boolean
        Public Property Text As String = String.Empty
        Public ReadOnly Property VollText As String
            Get
                Return String.Join(": ", {KzText, Text}.Where(Function(q) q.Length > 0))
            End Get
        End Property
    End Class

    Public Module PSM

        ''' <summary>The labels of the products, with the texts of their codes.</summary>
        Public Function GetKennzeichen(Auflagen As IEnumerable(Of AuflageItem), Hinweise As IEnumerable(Of HinweisItem), Symbole As IEnumerable(Of GhsGefahrensymbolItem), Signalwoerter As IEnumerable(Of GhsSignalwortItem)) As IEnumerable(Of KennzeichenItem)
            Return Hinweise.Select(Function(h) New KennzeichenItem With {.MittelId = h.HinweisAenderungNr, .KzText = h.Hinweis, .Typ = "Hinweis"}).
                Concat(Symbole.Select(Function(g) New KennzeichenItem With {.MittelId = g.GhsGefahrensymboleId, .KzText = g.Gefahrensymbol, .Typ = "GHS"})).
                Concat(Signalwoerter.Select(Function(s) New KennzeichenItem With {.MittelId = s.GhsSignalwortId, .KzText = s.Signalwort, .Typ = "Signalwort"}))
        End Function

        <Extension> Public Function ToKennzeichnung(Items As IEnumerable(Of KennzeichenItem)) As List(Of KennzeichenItem)
            Return Items.ToList
        End Function

    End Module

    ''' <summary>The lists of the API that the import reads.</summary>
    Public Class ApiData
        Public Property LstMittel As New List(Of MittelItem)
        Public Property LstAwg As New List(Of AwgItem)
        Public Property LstAuflagen As New List(Of AuflageItem)
        Public Property LstHinweise As New List(Of HinweisItem)
        Public Property LstGhsGefahrensymbole As New List(Of GhsGefahrensymbolItem)
        Public Property LstGhsSignalwoerter As New List(Of GhsSignalwortItem)
        Public Property LstWirkstoffGehalt As New List(Of WirkstoffGehaltItem)
        Public Property LstKode As New List(Of KodeItem)
        Public Property LstWirkstoff As New List(Of WirkstoffItem)
        Public Property LstMittelWirkbereich As New List(Of MittelWirkbereichItem)
        Public Property LstAwgAufwand As New List(Of AwgAufwandItem)
        Public Property LstAwgSchadorg As New List(Of AwgSchadorgItem)
    End Class

    ''' <summary>Reads the API's lists for an import into the server database of Connection.</summary>
    Public Class Agent

        Public Shared Property Directory As String = If(Configuration.ConfigurationManager.AppSettings("Atlas.PsmApiDirectory"), String.Empty)

        Public ReadOnly Property Connection As Connector.Connection
        Public ReadOnly Property Data As New ApiData
        ''' <summary>The log of the import steps.</summary>
        Public ReadOnly Property SX As New List(Of String)

        Public Sub New(Connection As Connector.Connection)
            Me.Connection = Connection
            Dim Folder = If(Directory.Length > 0, Directory, IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "PSM"))
            With Data
                .LstAwg = Read(Of AwgItem)(Folder, "awg")
                .LstMittel = Read(Of MittelItem)(Folder, "mittel").SelectMany(Function(m) .LstAwg.Where(Function(a) a.MittelID = m.MittelID).Select(Function(a) New MittelItem With {.MittelID = m.MittelID, .MittelBezeichnung = m.MittelBezeichnung, .AwgId = a.AwgId})).ToList
                .LstKode = Read(Of KodeItem)(Folder, "kode")
                .LstAuflagen = Read(Of AuflageItem)(Folder, "auflagen")
                For Each Auflage In .LstAuflagen
                    Auflage.AuflageKode = New KodeCollection
                    Auflage.AuflageKode.AddRange(.LstKode.Where(Function(k) k.KodeID = Auflage.Auflage))
                Next
                .LstHinweise = Read(Of HinweisItem)(Folder, "hinweis")
                .LstGhsGefahrensymbole = Read(Of GhsGefahrensymbolItem)(Folder, "ghs_gefahrensymbole")
                .LstGhsSignalwoerter = Read(Of GhsSignalwortItem)(Folder, "ghs_signalwoerter")
                .LstWirkstoffGehalt = Read(Of WirkstoffGehaltItem)(Folder, "wirkstoff_gehalt")
                .LstWirkstoff = Read(Of WirkstoffItem)(Folder, "wirkstoff")
                .LstMittelWirkbereich = Read(Of MittelWirkbereichItem)(Folder, "mittel_wirkbereich")
                .LstAwgAufwand = Read(Of AwgAufwandItem)(Folder, "awg_aufwand")
                .LstAwgSchadorg = Read(Of AwgSchadorgItem)(Folder, "awg_schadorg")
            End With
        End Sub

        Private Function Read(Of T)(Folder As String, Name As String) As List(Of T)
            SX.Add($"Read {Name}")
            Return JObject.Parse(IO.File.ReadAllText(IO.Path.Combine(Folder, Name & ".json")))("items").ToObject(Of List(Of T))
        End Function

    End Class

End Namespace
