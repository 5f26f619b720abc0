' Holds a postal address as five strings and turns it into a query string for a map service.
' Routing uses that string to build a directions link. Only the Google service is handled; any
' other value shows an error box and yields Nothing.
#Region "Imports"

Imports Atlas.Functions

#End Region

Friend NotInheritable Class Address
    ''' <summary>
    ''' Every field defaults to an empty string, so an instance made with the parameterless
    ''' constructor formats without null parts.
    ''' </summary>
    Public Property Street As String = String.Empty
    Public Property HouseNumber As String = String.Empty
    Public Property ZipCode As String = String.Empty
    Public Property City As String = String.Empty
    Public Property Country As String = String.Empty

    Public ReadOnly Property ToSearchString(AddressServices As AddressServices) As String
        Get
            Dim _Adresse As String = String.Empty

            Select Case AddressServices
                Case AddressServices.Google
                    'Straße PLZ Ort

                    _Adresse = $"{Street} {HouseNumber} {ZipCode} {City} {Country}"

                    ' Every space becomes "+", including spaces inside a field and the separator
                    ' before an empty field: Street "Main St", HouseNumber "5", ZipCode "12345",
                    ' City "Town", Country "" gives "Main+St+5+12345+Town+".
                    _Adresse = _Adresse.Replace(" ", "+")

                Case Else

                    MessageBox.Show("Es wurde ein ungültiger Kartendienst ausgewählt.",
                                    GetMethodName(),
                                    MessageBoxButtons.OK,
                                    MessageBoxIcon.Error)

                    Return Nothing

            End Select

            Return _Adresse
        End Get
    End Property

    ''' <summary>
    ''' Erstellt eine leere Adressinstanz.
    ''' </summary>
    Public Sub New()

    End Sub

    ''' <summary>
    ''' Erstellt eine neue Adressinstanz.
    ''' </summary>
    Public Sub New(Street As String,
                   HouseNumber As String,
                   ZipCode As String,
                   City As String,
                   Country As String)

        Me.Street = Street

        Me.HouseNumber = HouseNumber

        Me.ZipCode = ZipCode

        Me.City = City

        Me.Country = Country

    End Sub

End Class
