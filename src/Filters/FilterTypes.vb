' Field selectors for filtering each kind of record: every enum starts with None, then Yes/No
' flags where the record has them, then the fields a filter can target.
Namespace Filters
	''' <summary>
	''' None is 0, the default value of an unset variable of any of these enums.
	''' </summary>
	Public Enum HistorieValue
		None
		Sichtbar_Ja
		Sichtbar_Nein
		Kategorie
	End Enum

	Public Enum HistorieKategorieValue
		None
		Kategorie
		Beschreibung
	End Enum

	Public Enum DuengerValue
		None
		Verwendbar_Ja
		Verwendbar_Nein
		Typ
		Bezeichnung
	End Enum

	Public Enum SchutzausruestungValue
		None
		KodeID
		Schutzausruestung
		Zusatz
	End Enum

	Public Enum BetriebValue
		None
		Aktiv_Ja
		Aktiv_Nein
		Mitglied_Ja
		Mitglied_Nein
		Betrieb
		BdBNummer
		Ansprechpartner
		Telefon
		EMail
		Strasse
		PLZ
		Ort
		Zusatztext
		Rundschreiben_Ja
		Rundschreiben_Nein
	End Enum

	Public Enum MittelValue
		None
		Verwendbar_Ja
		Verwendbar_Nein
		Typ
		Bezeichnung
		Schadorganismus
		Nebenwirkungen
		SchadorganismusNebenwirkungen
		Wirkstoff
	End Enum

	Public Enum FristValue
		None
		KodeID
		Frist
		Zusatz
	End Enum

	Public Enum GenehmigungValue
		None
		Verwendbar_Ja
		Verwendbar_Nein
		AdressIDBBR
		Mittel
		ZusatzText
		Bemerkung
	End Enum

	Public Enum WirkstoffValue
		None
		Wirkstoff
		WirkstoffNr
		Bemerkung
		CASNumber
	End Enum

	Public Enum AuflageValue
		None
		Auflage
		Bemerkung
	End Enum

	Public Enum KennzeichnungValue
		None
		KodeID
		Kennzeichnung
		Zusatz
	End Enum

	Public Enum ResistenzgruppeValue
		None
		Code
		Komitee
		Wirkungsweise
		Bemerkung
		Gruppenname
		Zusatz
	End Enum

	''' <summary>
	''' VerbrauchValue has only None, so no field of it can be selected.
	''' </summary>
	Public Enum VerbrauchValue
		None
	End Enum
End Namespace
