' Plain data items are built from DataRow records by reading named columns through Row.GetValue,
' passing each property's current default as the fallback value. A row of Nothing leaves every
' property at its initialised default. WirkstoffItem is the only item that links to others: its
' row constructor takes a WirkstoffCollection.Tmp and uses it to attach the matching
' ResistenzgruppeItem and Quartier.Auflage entries. WirkstoffItem can also write its CASNumber
' back with a parameterised UPDATE, which needs a WirkstoffID above zero, as the row constructor
' supplies.
Imports Atlas
Imports Atlas.Extensions
Imports Microsoft.Data

Public Class ResistenzgruppeItem

	Public ReadOnly Property ResGrpID As Integer = 0
	Public Property Code As String = String.Empty
	Public Property Komitee As String = String.Empty
	Public Property Wirkungsweise As String = String.Empty
	Public Property Bemerkung As String = String.Empty
	Public Property Gruppenname As String = String.Empty
	''' <summary>
	''' The colour is held as an ARGB integer and turned back into a Color by Farbe; the default,
	''' white, is stored as -1 (0xFFFFFFFF).
	''' </summary>
	Public Property Farbe_Int As Integer = Drawing.Color.White.ToArgb
	Public Property Zusatz As String = String.Empty

	Public ReadOnly Property Farbe As Drawing.Color
		Get
			Return Drawing.Color.FromArgb(Me.Farbe_Int)
		End Get
	End Property

	Public ReadOnly Property DisplayMember As String
		Get
			' Both parts are trimmed before joining, so Code " 3 " and Komitee "IRAC" give "3
			' (IRAC)"; with both empty the result is "()".
			Return $"{Me.Code.Trim} ({Me.Komitee.Trim})".Trim
		End Get
	End Property

	Public Sub New()
	End Sub

	Protected Friend Sub New(Row As DataRow)
		If Row Is Nothing Then Exit Sub
		' ResGrpID is read-only, so the row value is written to the auto-property's backing field.
		Me._ResGrpID = Row.GetValue("ResGrpID", Me.ResGrpID)
		Me.Code = Row.GetValue("Code", Me.Code)
		Me.Komitee = Row.GetValue("Komitee", Me.Komitee)
		Me.Wirkungsweise = Row.GetValue("Wirkungsweise", Me.Wirkungsweise)
		Me.Bemerkung = Row.GetValue("Bemerkung", Me.Bemerkung)
		Me.Gruppenname = Row.GetValue("Gruppenname", Me.Gruppenname)
		' The database column is named Farbe, but it fills the integer Farbe_Int, not the Color
		' property.
		Me.Farbe_Int = Row.GetValue("Farbe", Me.Farbe_Int)
		Me.Zusatz = Row.GetValue("Zusatz", Me.Zusatz)
	End Sub

End Class

Public Class SchutzausruestungItem
	Inherits Kode

	Public Property SchutzID As Integer = 0
	Public Property Schutzausruestung As String = String.Empty
	Public Property ZusatzText As String = String.Empty

	Public ReadOnly Property DisplayMember As String
		Get
			' KodeID comes from the base class Kode; for example, KodeID "SB001" and an empty
			' Schutzausruestung give "SB001: ".
			Return String.Join(": ", Me.KodeID, Me.Schutzausruestung)
		End Get
	End Property

	Public Sub New()
	End Sub

	''' <summary>
	''' Because the error flag is True, any call to this constructor fails to compile, so only the
	''' parameterless and row constructors are usable.
	''' </summary>
	<Obsolete("Nicht mehr verwendet.", True)>
	Public Sub New(ApiItem As KeyValuePair(Of String, String))
		Me.KodeID = ApiItem.Key
		Me.Schutzausruestung = String.Empty
		Me.ZusatzText = ApiItem.Value
	End Sub

	Protected Friend Sub New(Row As DataRow)
		If Row Is Nothing Then Exit Sub
		Me.SchutzID = Row.GetValue("SchutzID", Me.SchutzID)
		Me.KodeID = Row.GetValue("KodeID", Me.KodeID)
		Me.Schutzausruestung = Row.GetValue("Schutzausruestung", Me.Schutzausruestung)
		Me.ZusatzText = Row.GetValue("ZusatzText", Me.ZusatzText)
	End Sub

End Class

Public Class WiederbetretungsfristItem
	Inherits Kode

	Public Property FristID As Integer = 0
	Private Property FieldFrist As String = String.Empty
	Public Property Frist As String
		Get
			Return Me.FieldFrist.ReplaceNothing
		End Get
		Set(value As String)
			Me.FieldFrist = value
		End Set
	End Property
	Private Property FieldZusatz As String = String.Empty
	Public Property Zusatz As String
		Get
			Return Me.FieldZusatz.ReplaceNothing
		End Get
		Set(value As String)
			Me.FieldZusatz = value
		End Set
	End Property

	Public ReadOnly Property DisplayMember As String
		Get
			Return String.Join(": ", Me.KodeID, Me.Frist)
		End Get
	End Property

	Public Sub New()
	End Sub

	Protected Friend Sub New(Row As DataRow)
		If Row Is Nothing Then Exit Sub
		Me.FristID = Row.GetValue("FristID", Me.FristID)
		Me.KodeID = Row.GetValue("KodeID", Me.KodeID)
		Me.Frist = Row.GetValue("Frist", Me.Frist)
		Me.Zusatz = Row.GetValue("Zusatz", Me.Zusatz)
	End Sub

End Class

Public Class WirkstoffItem

	Public Property WirkstoffID As Integer = 0
	Private Property FieldWirkstoff As String = String.Empty
	Public Property Wirkstoff As String
		Get
			' The length limit is applied on every read, not on write, so the backing field keeps
			' the raw value that was set; the same pattern holds for the other text properties
			' below, with 50 for Einheit.
			Return Me.FieldWirkstoff.SetLength(255)
		End Get
		Set(value As String)
			Me.FieldWirkstoff = value
		End Set
	End Property
	Private Property FieldWirkstoffEN As String = String.Empty
	Public Property WirkstoffEN As String
		Get
			Return Me.FieldWirkstoffEN.SetLength(255)
		End Get
		Set(value As String)
			Me.FieldWirkstoffEN = value
		End Set
	End Property
	Private Property FieldWirkstoffNr As String = String.Empty
	Public Property WirkstoffNr As String
		Get
			Return Me.FieldWirkstoffNr.SetLength(255)
		End Get
		Set(value As String)
			Me.FieldWirkstoffNr = value
		End Set
	End Property
	Private Property FieldEinheit As String = String.Empty
	Public Property Einheit As String
		Get
			Return Me.FieldEinheit.SetLength(50)
		End Get
		Set(value As String)
			Me.FieldEinheit = value
		End Set
	End Property
	Public Property ResGrpID As Integer = 0
	Private Property FieldBemerkung As String = String.Empty
	Public Property Bemerkung As String
		Get
			Return Me.FieldBemerkung.SetLength(255)
		End Get
		Set(value As String)
			Me.FieldBemerkung = value
		End Set
	End Property
	Private Property FieldCASNumber As String = String.Empty
	Public Property CASNumber As String
		Get
			Return Me.FieldCASNumber.SetLength(255)
		End Get
		Set(value As String)
			Me.FieldCASNumber = value
		End Set
	End Property
	Public Property Blacklist As Boolean = False
	Public Property Watchlist As Boolean = False

	Public ReadOnly Property ResGrp As ResistenzgruppeItem = Nothing
	Public ReadOnly Property Auflagen As New List(Of Quartier.Auflage)

	Public Sub New()
	End Sub

	''' <summary>
	''' The API's WirkstoffID goes into WirkstoffNr, and WirkstoffID stays 0. Such an item makes
	''' UpdateCASNumberAsync throw until WirkstoffID is set. ResistenzGruppe must not be Nothing,
	''' because its ResGrpID is read directly.
	''' </summary>
	Protected Friend Sub New(ApiItem As Quartier.Api.PSM.WirkstoffItem, ResistenzGruppe As ResistenzgruppeItem)
		Me.WirkstoffNr = ApiItem.WirkstoffID
		Me.Wirkstoff = ApiItem.WirkstoffBezeichnung
		Me.WirkstoffEN = ApiItem.WirkstoffBezeichnungEN
		Me.ResGrpID = ResistenzGruppe.ResGrpID
	End Sub

	Protected Friend Sub New(Row As DataRow, Tmp As WirkstoffCollection.Tmp)
		If Row Is Nothing Then Exit Sub
		Me.WirkstoffID = Row.GetValue("WirkstoffID", Me.WirkstoffID)
		Me.Wirkstoff = Row.GetValue("Wirkstoff", Me.Wirkstoff)
		Me.WirkstoffEN = Row.GetValue("WirkstoffEN", Me.WirkstoffEN)
		Me.WirkstoffNr = Row.GetValue("WirkstoffNr", Me.WirkstoffNr)
		Me.Einheit = Row.GetValue("Einheit", Me.Einheit)
		Me.ResGrpID = Row.GetValue("ResGrpID", Me.ResGrpID)
		Me.Bemerkung = Row.GetValue("Bemerkung", Me.Bemerkung)
		Me.CASNumber = Row.GetValue("CASNumber", Me.CASNumber)
		' Without a Tmp lookup, ResGrp stays Nothing and Auflagen stays empty.
		If Tmp IsNot Nothing Then
			' FirstOrDefault takes the first group with a matching ResGrpID, or Nothing if none
			' matches.
			Me._ResGrp = Tmp.Resistenzgruppen.FirstOrDefault(Function(f) f.ResGrpID.Equals(Me.ResGrpID))
			' Every Auflage whose WirkstoffID matches this item's ID is added, including
			' duplicates.
			Me.Auflagen.AddRange(Tmp.Auflagen.Where(Function(w) w.WirkstoffID.Equals(Me.WirkstoffID)))
		End If
	End Sub

	''' <summary>
	''' The statement is rebuilt on each access; its two parameters are bound in
	''' UpdateCASNumberAsync.
	''' </summary>
	Private ReadOnly Property UpdateCommandCASNumber As String
		Get
			Dim SQLCommand As New Text.StringBuilder
			With SQLCommand
				.Append("UPDATE tbl_Wirkstoffe SET ")
				.Append("CASNumber=@CASNumber")
				.Append(" WHERE WirkstoffID=@WirkstoffID")
			End With
			Return SQLCommand.ToString
		End Get
	End Property

	''' <summary>
	''' The method throws on an uninitialised connection or a WirkstoffID of 0 or less. It returns
	''' False only for database types other than SQLServer and Custom. Otherwise it returns True
	''' whatever RowsAffected holds, so an update that matches no row still reports True.
	''' </summary>
	Public Async Function UpdateCASNumberAsync(Connection As Connector.Connection) As Task(Of Boolean)
		If Connection Is Nothing OrElse Not Connection.ConnectionInitialized Then Throw New Exception($"Connection wurde nicht initialisiert. in {Functions.GetMethodName}")
		If Me.WirkstoffID <= 0 Then Throw New Exception($"WirkstoffID wurde nicht initialisiert. in {Functions.GetMethodName}")

		Dim RowsAffected As Integer

		Select Case Connection.DatabaseType
			Case DatabaseType.SQLServer
				Using SQL As New SqlClient.SqlCommand(Me.UpdateCommandCASNumber, Connection.SqlConnection)
					With SQL.Parameters
						' CASNumber is read through its getter, so the 255 limit is applied to the
						' value that is sent.
						.AddWithValue("@CASNumber", Me.CASNumber)
						.AddWithValue("@WirkstoffID", Me.WirkstoffID)
					End With
					RowsAffected = Await SQL.ExecuteNonQueryAsync
				End Using
			' Custom takes the same SqlClient path as SQLServer, using Connection.SqlConnection.
			Case DatabaseType.Custom
				Using SQL As New SqlClient.SqlCommand(Me.UpdateCommandCASNumber, Connection.SqlConnection)
					With SQL.Parameters
						.AddWithValue("@CASNumber", Me.CASNumber)
						.AddWithValue("@WirkstoffID", Me.WirkstoffID)
					End With
					RowsAffected = Await SQL.ExecuteNonQueryAsync
				End Using
			Case Else
				Return False
		End Select

		Return True
	End Function

End Class
