' Loads a set of reference collections through one connection and holds them as public properties
' for export code to read. A caller constructs it with a SettingsClientItem, awaits GetDataAsync
' and then reads the filled properties, which stay Nothing until that call succeeds. Dispose sets
' every collection property back to Nothing, so reading them after disposal yields Nothing.
Imports Atlas.Extensions
Imports Atlas.Functions

Namespace Api
	Friend NotInheritable Class Collections
		Implements IDisposable

#Region "Dispose Support"
		Private disposedValue As Boolean ' To detect redundant calls

		' IDisposable
		Private Sub Dispose(disposing As Boolean)
			' The guard makes a second Dispose call do nothing; the properties are cleared whether
			' disposing is True or False.
			If Not Me.disposedValue Then
				If disposing Then
				End If

				Me.AuflagenMapping = Nothing
				Me.Betriebe = Nothing
				Me.Duenger = Nothing
				Me.FristenMapping = Nothing
				Me.KennzeichnungenMapping = Nothing
				Me.ResistenzgruppenMapping = Nothing
				Me.SchutzausruestungMapping = Nothing
				Me.WirkstoffeMapping = Nothing
			End If
			Me.disposedValue = True
		End Sub

		' This code added by Visual Basic to correctly implement the disposable pattern.
		Public Sub Dispose() Implements IDisposable.Dispose
			' Do not change this code.  Put cleanup code in Dispose(disposing As Boolean) above.
			Dispose(True)
			GC.SuppressFinalize(Me)
		End Sub
#End Region

		Private Property Connection As SettingsClientItem = Nothing

		Public Property AuflagenMapping As AuflageMappingCollection = Nothing

		Public Property Betriebe As BetriebCollection = Nothing

		Public Property Duenger As DuengerCollection = Nothing

		Public Property FristenMapping As WiederbetretungsfristMappingCollection = Nothing

		Public Property KennzeichnungenMapping As KennzeichnungMappingCollection = Nothing

		Public Property ResistenzgruppenMapping As ResistenzgruppeMappingCollection = Nothing

		Public Property SchutzausruestungMapping As SchutzausruestungMappingCollection = Nothing

		Public Property WirkstoffeMapping As WirkstoffMappingCollection = Nothing

		Public Sub New(ByVal Connection As SettingsClientItem)
			Me.Connection = Connection
		End Sub

		''' <summary>
		''' Returns False without loading anything when no connection is set or it is not
		''' initialized. Otherwise all eight properties are built one after another on a thread-pool
		''' task and True is returned. An exception from any constructor surfaces at the Await, and
		''' the properties assigned before it keep their new values.
		''' </summary>
		Public Async Function GetDataAsync(ByVal ExportMode As ExportMode, Optional ByVal KundeID As Integer = 0) As Task(Of Boolean)
			If Me.Connection Is Nothing OrElse Not Me.Connection.ConnectionInitialized Then Return False

			Await Task.Run(Sub()
					Me.AuflagenMapping = New AuflageMappingCollection(Me.Connection)

					Select Case ExportMode
						Case ExportMode.CustomerServer
							' In CustomerServer mode XWhere is given a predicate requiring
							' Aktiviert and a non-empty FTP host name; every other mode requires
							' only Aktiviert.
							Me.Betriebe = New BetriebCollection(Me.Connection, KundeID).XWhere(Function(w As BetriebItem) w.Aktiviert AndAlso Not w.FtpConnection.HostName.IsEmptyOrNothing)
						Case Else
							Me.Betriebe = New BetriebCollection(Me.Connection, KundeID).XWhere(Function(w As BetriebItem) w.Aktiviert)
					End Select

					Me.Duenger = New DuengerCollection(Me.Connection)
					Me.FristenMapping = New WiederbetretungsfristMappingCollection(Me.Connection)
					Me.KennzeichnungenMapping = New KennzeichnungMappingCollection(Me.Connection)
					Me.ResistenzgruppenMapping = New ResistenzgruppeMappingCollection(Me.Connection)
					Me.SchutzausruestungMapping = New SchutzausruestungMappingCollection(Me.Connection)
					Me.WirkstoffeMapping = New WirkstoffMappingCollection(Me.Connection)
				End Sub)

			Return True
		End Function

	End Class
End Namespace
