''' <summary>
''' Option values shared across the program; most count from 0, but AddressServices is Byte-backed
''' with Google = 2, and DataExportMode and PermitDeleteMode start at 1, so 0 names none of their
''' members.
''' </summary>
Public Enum BemerkungstextValue
	Leer
	Einzelantrag
	FlaecheKleiner50
	FlaecheKleiner125
	FlaecheGroesser50
	FlaecheGroesser125
End Enum

Public Enum VerwendbarValue
	None
	Yes
	No
	Both
End Enum

Public Enum SortierungValue
	BezeichnungTyp
	TypBezeichnung
End Enum

Public Enum AddressServices As Byte
	Google = 2
End Enum

Public Enum DataExportMode As Integer
	CSV = 1
	Xml = 2
End Enum

Public Enum PermitDeleteMode
	CompleteFolder = 1
	PerPDFLink = 2
End Enum

Namespace Api
	Friend Enum TransferFileSource
		None
		Local
		Remote
		ByteArray
	End Enum
End Namespace
