' Opens a route between two addresses through Process.Start. The source and destination properties
' never return Nothing: an unset field or a Nothing assignment is replaced by an empty Address,
' lazily on first get. GetRoute checks SelectedService, asks each Address for its search string,
' and joins both strings into a Google Maps directions URL. Unsupported services show an error box
' and stop.
Imports Atlas.Functions

Friend NotInheritable Class Routing
    Private Const DefaultService As AddressServices = AddressServices.Google

    Private Property FieldSourceAddress As Address = Nothing

    Public Property SourceAddress As Address
        Get
            If FieldSourceAddress Is Nothing Then
                FieldSourceAddress = New Address
            End If

            Return FieldSourceAddress
        End Get
        Set(value As Address)
            If value Is Nothing Then
                FieldSourceAddress = New Address
            Else
                FieldSourceAddress = value
            End If
        End Set
    End Property

    Private Property FieldDestinationAddress As Address = Nothing

    Public Property DestinationAddress As Address
        Get
            If FieldDestinationAddress Is Nothing Then
                FieldDestinationAddress = New Address
            End If

            Return FieldDestinationAddress
        End Get
        Set(value As Address)
            If value Is Nothing Then
                FieldDestinationAddress = New Address
            Else
                FieldDestinationAddress = value
            End If
        End Set
    End Property

    Public Property SelectedService As AddressServices = AddressServices.Google

    Public Sub New(SourceAddress As Address,
                   DestinationAddress As Address,
                   Optional AddressServices As AddressServices = AddressServices.Google)

        ' Assigning through the properties, not the backing fields, applies the
        ' Nothing-to-empty-Address rule to constructor arguments too.
        Me.SourceAddress = SourceAddress

        Me.DestinationAddress = DestinationAddress

        Me.SelectedService = AddressServices

    End Sub

    Public Sub GetRoute()

        If SourceAddress Is Nothing Then

            MessageBox.Show("SourceAddress wurde nicht initialisiert.",
                            GetMethodName(),
                            MessageBoxButtons.OK,
                            MessageBoxIcon.Error)

            Exit Sub

        End If

        If DestinationAddress Is Nothing Then

            MessageBox.Show("DestinationAddress wurde nicht initialisiert.",
                            GetMethodName(),
                            MessageBoxButtons.OK,
                            MessageBoxIcon.Error)

            Exit Sub

        End If

        Dim Url As Uri = Nothing

        Select Case SelectedService

            Case AddressServices.Google

                ' The two search strings become consecutive path segments after the dir/ prefix,
                ' with the source first, so swapping the addresses reverses the route.
                Url = New Uri("https://www.google.de/maps/dir/" & SourceAddress.ToSearchString(SelectedService) & "/" & DestinationAddress.ToSearchString(SelectedService))

            Case Else

                MessageBox.Show("Es wurde ein ungültiger Kartendienst ausgewählt.",
                                GetMethodName(),
                                MessageBoxButtons.OK,
                                MessageBoxIcon.Error)

                Exit Sub

        End Select

        If Url Is Nothing Then
            Exit Sub
        End If

        Dim UrlProcessStartInfo As New ProcessStartInfo With {
            .FileName = Url.AbsoluteUri
        }

        ' Using disposes the returned Process object at once, which releases only the handle and
        ' does not close the started program. If Process.Start returns Nothing, Using skips
        ' disposal.
        Using Process.Start(UrlProcessStartInfo)

        End Using

    End Sub

End Class
