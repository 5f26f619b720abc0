' Holds one customer farm record with address, API, geocoding and file-server settings. The
' DataRow constructor copies each column over the property defaults and then runs Check, which
' only warns about the name and never changes it. FtpConnection is built from the file-server
' settings on first read and then cached, so later setting changes are not applied to it unless
' the property is reassigned. GetCoordinatesAsync returns geocoded coordinates without storing
' them, while UpdateCoordinatesAsync writes the current Latitude and Longitude properties to
' tbl_global_kunden. Callers must therefore assign the fetched values between the two calls.
Imports System.Data
Imports Microsoft.Data.SqlClient
Imports System.Globalization
Imports System.Net.Http
Imports Atlas
Imports Atlas.Common
Imports Atlas.Extensions
Imports Atlas.Web
Imports Atlas.FileTransfer
Imports Newtonsoft.Json.Linq
Imports System.Text.RegularExpressions
Imports System.Text
Imports WinSCP
Imports System.Xml.Serialization
Imports MySqlConnector

Public Class BetriebItem
    Public Property KundeID As Integer = 0
    Public Property Aktiviert As Boolean = False
    Public Property IstMitglied As Boolean = False
    Public Property fnk_Rundschreiben As Boolean = False
    Public Property ApiKey As String = String.Empty
    Public Property Betrieb As String = String.Empty
    Public Property AdressIDBBR As Integer = 0
    Public Property AdressIDCSR As Integer = 0
    Public Property BDBNummer As Integer = 0
    Public Property Ansprechpartner As String = String.Empty
    Public Property Strasse As String = String.Empty
    Public Property PLZ As Integer = 0
    Public Property Ort As String = String.Empty
    Public Property Land As String = String.Empty
    Public Property Latitude As Decimal = 0.0D
    Public Property Longitude As Decimal = 0.0D
    ''' <summary>
    ''' The raw string is serialized under the element name "IdaUrl", and the Uri property of that
    ''' name is excluded with XmlIgnore, so the two never clash in XML.
    ''' </summary>
    <XmlElement("IdaUrl")>
    Public Property IdaUrl_Str As String = String.Empty
    Public Property IdaFmis As String = String.Empty
    Public Property IdaSecretKey As String = String.Empty
    Public Property GlobalGapNr As String = String.Empty
    Public Property Telefon As String = String.Empty
    Public Property EMailAdresse As String = String.Empty
    Public Property ZusatzInfo As String = String.Empty
    Public Property FileServerHostName As String = String.Empty
    ''' <summary>
    ''' Port 21 pairs with the Ftp protocol default below; rows from the database can override both.
    ''' </summary>
    Public Property FileServerPortNumber As Integer = 21
    Public Property FileServerProtocol As Protocol = Protocol.Ftp
    Public Property FileServerUserName As String = String.Empty
    Public Property FileServerPassword As String = String.Empty
    Public Property FileServerFTPSecure As FtpSecure = FtpSecure.Explicit
    Public Property FileServerFTPMode As FtpMode = FtpMode.Passive
    Public Property FileServerOverwriteMode As OverwriteMode = OverwriteMode.Overwrite
    Public Property FileServerTransferMode As TransferMode = TransferMode.Automatic
    Private Property FieldFtpConnection As Connection = Nothing
    Public Property FtpConnection As Connection
        Get
            ' Built only on the first read, capturing the host, credentials, modes and root as
            ' they are at that moment. The root goes through the FileServerRootDirectory getter,
            ' so an empty root arrives normalized. Timestamps are kept on transfer.
            If FieldFtpConnection Is Nothing Then FieldFtpConnection = New Connection(FileServerHostName, FileServerPortNumber, FileServerUserName, FileServerPassword, FileServerProtocol, FileServerFTPMode, FileServerFTPSecure, False) With {.Settings = New Atlas.FileTransfer.Settings With {.FtpRootDirectory = FileServerRootDirectory}, .TransferOptions = New TransferOptions With {.OverwriteMode = FileServerOverwriteMode, .TransferMode = FileServerTransferMode, .PreserveTimestamp = True}}
            Return FieldFtpConnection
        End Get
        Set(value As Connection)
            FieldFtpConnection = value
        End Set
    End Property
    ''' <summary>
    ''' Splits the stored root on the remote separator and drops empty pieces, so "/data//in/"
    ''' yields "data" and "in", while "" or "/" yields nothing.
    ''' </summary>
    Private ReadOnly Property FileServerRootPathParts As IEnumerable(Of String)
        Get
            Return FieldFileServerRootDirectory.ReplaceNothing.Split({FileManager.Utilities.RemoteDirectorySeparatorChar}, StringSplitOptions.RemoveEmptyEntries)
        End Get
    End Property
    Private Property FieldFileServerRootDirectory As String = "/"
    Public Property FileServerRootDirectory As String
        Get
            ' A root with no real segments, such as "" or "//", is rewritten in the backing field
            ' to the single separator. Reading this property can therefore change stored state.
            If Not FileServerRootPathParts.Any Then FieldFileServerRootDirectory = FileManager.Utilities.RemoteDirectorySeparatorChar
            Return FieldFileServerRootDirectory
        End Get
        Set(value As String)
            FieldFileServerRootDirectory = value
        End Set
    End Property
    <XmlIgnore>
    Public ReadOnly Property IdaUrl As Uri
        Get
            Dim ResultUri As Uri = Nothing

            ' Empty strings and relative or malformed strings all yield Nothing, so callers must
            ' check for Nothing before use.
            If IdaUrl_Str.IsEmptyOrNothing Then Return Nothing

            If Uri.TryCreate(IdaUrl_Str, UriKind.Absolute, ResultUri) Then
                Return ResultUri
            Else
                Return Nothing
            End If

        End Get
    End Property
    Public Property ErstelltAm As DateTime

    ''' <summary>
    ''' XmlSerializer requires and calls this public parameterless constructor. Deserialized objects
    ''' therefore first get a fresh 25-character alphanumeric key and the current time, and
    ''' serialized elements then overwrite them.
    ''' </summary>
    Public Sub New()

        ApiKey = Atlas.Functions.Atlas.RandomKey(25, RandomKeyModeValue.AlphaNumeric)

        ErstelltAm = DateTime.Now
    End Sub

    ''' <summary>
    ''' A Nothing row exits early, leaving every default in place, an empty ApiKey and no Check. For
    ''' each column, the current property value is passed as the fallback.
    ''' </summary>
    Protected Friend Sub New(Row As DataRow)

        If Row Is Nothing Then Exit Sub

        KundeID = Row.GetValue("KundeID", KundeID, False)
        Aktiviert = Row.GetValue("Aktiviert", Aktiviert, False)
        IstMitglied = Row.GetValue("IstMitglied", IstMitglied, False)
        fnk_Rundschreiben = Row.GetValue("fnk_Rundschreiben", fnk_Rundschreiben, False)
        ApiKey = Row.GetValue("ApiKey", ApiKey, False)
        Betrieb = Row.GetValue("Betrieb", Betrieb, False)
        AdressIDBBR = Row.GetValue("AdressIDBBR", AdressIDBBR, False)
        AdressIDCSR = Row.GetValue("AdressIDCSR", AdressIDCSR, False)
        BDBNummer = Row.GetValue("BDBNummer", BDBNummer, False)
        Ansprechpartner = Row.GetValue("Ansprechpartner", Ansprechpartner, False)
        Strasse = Row.GetValue("Strasse", Strasse, False)
        PLZ = Row.GetValue("PLZ", PLZ, False)
        Ort = Row.GetValue("Ort", Ort, False)
        Land = Row.GetValue("Land", Land, False)
        Latitude = Row.GetValue("Latitude", Latitude, False)
        Longitude = Row.GetValue("Longitude", Longitude, False)
        IdaUrl_Str = Row.GetValue("IdaUrl", IdaUrl_Str, False)
        IdaFmis = Row.GetValue("IdaFmis", IdaFmis, False)
        IdaSecretKey = Row.GetValue("IdaSecretKey", IdaSecretKey, False)
        GlobalGapNr = Row.GetValue("GlobalGapNr", GlobalGapNr, False)
        Telefon = Row.GetValue("Telefon", Telefon, False)
        EMailAdresse = Row.GetValue("EMailAdresse", EMailAdresse, False)
        ZusatzInfo = Row.GetValue("ZusatzInfo", ZusatzInfo, False)
        ' The FTP columns map onto the FileServer properties under different names, for example
        ' FTPServer to FileServerHostName.
        FileServerHostName = Row.GetValue("FTPServer", FileServerHostName, False)
        FileServerPortNumber = Row.GetValue("FTPPort", FileServerPortNumber, False)
        FileServerProtocol = Row.GetValue("Protocol", FileServerProtocol, False)
        FileServerUserName = Row.GetValue("FTPLogin", FileServerUserName, False)
        FileServerPassword = Row.GetValue("FTPPasswort", FileServerPassword, False)
        ' Assigned through the setter; any normalization of an empty root happens only later when
        ' the getter is read.
        FileServerRootDirectory = Row.GetValue("FTPRootDirectory", FileServerRootDirectory, False)
        FileServerFTPSecure = Row.GetValue("FileServerFTPSecure", FileServerFTPSecure, False)
        FileServerFTPMode = Row.GetValue("FileServerFTPMode", FileServerFTPMode, False)
        FileServerOverwriteMode = Row.GetValue("FileServerOverwriteMode", FileServerOverwriteMode, False)
        FileServerTransferMode = Row.GetValue("FileServerTransferMode", FileServerTransferMode, False)
        ErstelltAm = Row.GetValue("ErstelltAm", ErstelltAm, False)

        ' Validation runs only after Betrieb has been loaded, so the warning reflects the stored
        ' name.
        Me.Check()

    End Sub

    Public Sub Check()
        ' Allowed characters are ASCII letters, German umlauts, ß, digits, + - _ , . & ( ) and
        ' space. Anything else matches, so for "Hof Müller/Süd" the "/" is reported.
        Dim regex As New Regex("[^A-Za-zÄäÖöÜüß0-9+\-_,.&() ]")
        Dim cleanBetrieb As String = regex.Replace(Betrieb, String.Empty)
        If regex.IsMatch(Betrieb) Then
            ' Only the first offending character is shown, and Betrieb itself is left unchanged.
            MessageBox.Show("Achtung, der Betriebsname enthält ungültige Zeichen!" & Cnst.CrLf & Cnst.CrLf & "Betrieb: " & Betrieb & Cnst.CrLf & "Match: " & regex.Match(Betrieb).Value, "Achtung", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End If
    End Sub

    ''' <summary>
    ''' A new collection is created on each call, scoped to this record's KundeID.
    ''' </summary>
    Public Function GetGenehmigungen(Connection As SettingsClientItem) As GenehmigungCollection
        Return New GenehmigungCollection(Connection, KundeID)
    End Function

    ''' <summary>
    ''' The text uses @-prefixed parameter names, which both SqlClient and MySqlConnector accept, so
    ''' both branches below share one statement.
    ''' </summary>
    Private ReadOnly Property UpdateCommandCoordinates As String
        Get
            Dim sql As New StringBuilder
            With sql
                .Append(" UPDATE tbl_global_kunden SET ")
                .Append("Latitude=@Latitude, Longitude=@Longitude")
                .Append(" WHERE KundeID=@KundeID")
                Return .ToString()
            End With
        End Get
    End Property

    ''' <summary>
    ''' (0, 0) is returned for a missing street, a PLZ of zero or less, a failed HTTP status or an
    ''' empty result array. A genuine (0, 0) result cannot be told apart from these cases.
    ''' </summary>
    Public Async Function GetCoordinatesAsync() As Task(Of (Latitude As Decimal, Longitude As Decimal))
        Dim coordinates As (Latitude As Decimal, Longitude As Decimal) = (0D, 0D)

        If Strasse.IsEmptyOrNothing OrElse PLZ <= 0 Then Return coordinates

        Dim FullAddress = String.Join(", ", {Me.Strasse, Me.PLZ.ToString, Me.Ort}.WhereNotIsNullOrEmpty)

        Dim QueryParams As New Dictionary(Of String, Object)
        ' Street and city are escaped here before being passed to UrlBuilder; the postal code is
        ' numeric and passed unescaped.
        QueryParams.Add("street", System.Uri.EscapeDataString(Me.Strasse))
        QueryParams.Add("postalcode", Me.PLZ)
        QueryParams.Add("city", System.Uri.EscapeDataString(Me.Ort))
        QueryParams.Add("format", "json")
        QueryParams.Add("limit", "1")
        Dim RequestUrl As Uri = UrlBuilder(My.Settings.Geocoder_Url, QueryParams, False)


        Using client As New HttpClient

            ' Sets a default user agent via the library extension, selected for the OpenStreetMap
            ' host.
            client.AddDefaultUserAgent(Api.ApiHost.OpenStreetMap)

            Dim response As HttpResponseMessage = Await client.GetAsync(RequestUrl)

            If response.IsSuccessStatusCode Then

                Dim jsonResponse As String = Await response.Content.ReadAsStringAsync

                Dim jsonArray As JArray = JArray.Parse(jsonResponse)

                ' With limit set to 1, only the first element is read.
                If jsonArray.Count > 0 Then

                    ' Invariant culture makes a period the decimal separator, so "48.1374" parses
                    ' as 48.1374 even on a German-culture machine. A missing or malformed value
                    ' throws.
                    Dim parsedLatitude As Decimal = Decimal.Parse(jsonArray(0)("lat").ToString(), CultureInfo.InvariantCulture)
                    Dim parsedLongitude As Decimal = Decimal.Parse(jsonArray(0)("lon").ToString(), CultureInfo.InvariantCulture)

                    coordinates = (parsedLatitude, parsedLongitude)
                End If
            End If
        End Using

        Return coordinates
    End Function
    Public Async Function UpdateCoordinatesAsync(
        Connection As Atlas.Connector.Connection) As Task(Of Integer)

        ' Without a saved customer key there is no row to update, so the method reports zero rows.
        If KundeID <= 0 Then Return 0

        ' The connection is opened if needed but is not closed here; the caller keeps ownership of
        ' it.
        If Connection.State <> ConnectionState.Open Then Await Connection.OpenAsync()

        Select Case Connection.DatabaseType
            Case DatabaseType.SQLServer
                Using command As New SqlCommand(Me.UpdateCommandCoordinates, Connection.SqlConnection)
                    With command.Parameters
                        .AddWithValue("@Latitude", Me.Latitude)
                        .AddWithValue("@Longitude", Me.Longitude)
                        .AddWithValue("@KundeID", Me.KundeID)
                    End With
                    ' Returns the affected row count, normally 1 for an existing KundeID and 0 if
                    ' no row matched.
                    Return Await command.ExecuteNonQueryAsync()
                End Using
            Case DatabaseType.MySQL
                Using command As New MySqlCommand(Me.UpdateCommandCoordinates,
                                              Connection.MySqlConnection)
                    With command.Parameters
                        .AddWithValue("@Latitude", Me.Latitude)
                        .AddWithValue("@Longitude", Me.Longitude)
                        .AddWithValue("@KundeID", Me.KundeID)
                    End With
                    Return Await command.ExecuteNonQueryAsync()
                End Using
            Case Else
                ' -1 marks an unsupported database type, distinct from 0 rows updated.
                Return -1
        End Select
    End Function
End Class
