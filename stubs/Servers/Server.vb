' Stand-in servers on loopback for what the program reaches over HTTP:
' - the association's web API: GET /{parameter}?key={api key}&id={id} answers the file
'   data/api/{key}/{parameter}/{id}.* of the data folder, or the error texts of the real API;
' - the geocoder (Nominatim): GET /search?street=&postalcode=&city=&format=json&limit=1 looks the
'   address up in data/addresses.csv (street;postal code;city;latitude;longitude).
' Start: Servers.exe [port] [data folder]

Imports System.Net
Imports Newtonsoft.Json

Namespace StandIn

    Public NotInheritable Class Server

        Private ReadOnly Listener As New HttpListener
        Private ReadOnly Data As String

        Public Sub New(Port As Integer, DataFolder As String)
            Data = DataFolder
            Listener.Prefixes.Add($"http://127.0.0.1:{Port}/")
        End Sub

        Public Shared Sub Main(Args As String())
            Dim Port = If(Args.Length > 0, CInt(Args(0)), 8090)
            Dim Folder = If(Args.Length > 1, Args(1), Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "data"))
            Call New Server(Port, Folder).Start()
            Console.WriteLine($"Listening on http://127.0.0.1:{Port}/ with {Folder}")
            Threading.Thread.Sleep(Threading.Timeout.Infinite)
        End Sub

        Public Sub Start()
            Listener.Start()
            Dim Loop_ As New Threading.Thread(Sub()
                                                  While Listener.IsListening
                                                      Try
                                                          Answer(Listener.GetContext())
                                                      Catch ex As HttpListenerException
                                                          Exit While
                                                      End Try
                                                  End While
                                              End Sub) With {.IsBackground = True}
            Loop_.Start()
        End Sub

        Private Sub Answer(Context As HttpListenerContext)
            Dim Request = Context.Request
            Dim Body As Byte()
            Dim Name = Request.Url.AbsolutePath.Trim("/"c)
            If Name = "search" Then
                Body = Text.Encoding.UTF8.GetBytes(Search(Request.QueryString("street"), Request.QueryString("postalcode"), Request.QueryString("city")))
                Context.Response.ContentType = "application/json"
            Else
                Body = ApiFile(Name, Request.QueryString("key"), Request.QueryString("id"))
            End If
            Context.Response.OutputStream.Write(Body, 0, Body.Length)
            Context.Response.Close()
        End Sub

        ''' <summary>The hits of the address table as Nominatim's JSON: [{"lat", "lon", "display_name"}].</summary>
        Private Function Search(Street As String, PostalCode As String, City As String) As String
            ' City is read from the query but never compared, and limit and format are ignored, so
            ' every row whose trimmed street (case-insensitive) and trimmed postal code (exact)
            ' match is returned. Nominatim also uses the city in a structured search and returns
            ' at most limit hits.
            Dim Hits = File.ReadAllLines(Path.Combine(Data, "addresses.csv")).Skip(1).
                Select(Function(l) l.Split(";"c)).
                Where(Function(c) c(0).Trim.Equals(If(Street, "").Trim, StringComparison.OrdinalIgnoreCase) AndAlso c(1).Trim = If(PostalCode, "").Trim).
                Select(Function(c) New With {.lat = c(3).Trim, .lon = c(4).Trim, .display_name = $"{c(0)}, {c(1)} {c(2)}"})
            Return JsonConvert.SerializeObject(Hits)
        End Function

        ''' <summary>The file of the key and ID, or the error text the real API sends.</summary>
        Private Function ApiFile(Parameter As String, Key As String, ID As String) As Byte()
            Dim KeyFolder = Path.Combine(Data, "api", If(Key, ""))
            If String.IsNullOrEmpty(Key) OrElse Not Directory.Exists(KeyFolder) Then Return Text.Encoding.UTF8.GetBytes("Ungültiger Api Key")
            Dim Folder = Path.Combine(KeyFolder, Parameter)
            Dim Found = If(Directory.Exists(Folder), Directory.GetFiles(Folder, $"{ID}.*").FirstOrDefault, Nothing)
            If Found IsNot Nothing Then Return File.ReadAllBytes(Found)
            Select Case Parameter
                Case "GetGenehmigungAnhang" : Return Text.Encoding.UTF8.GetBytes("Data not found (Genehmigung)")
                Case "GetHistorieAnhang" : Return Text.Encoding.UTF8.GetBytes("Data not found (Historie)")
                Case Else : Return Text.Encoding.UTF8.GetBytes("File not exists")
            End Select
        End Function

    End Class

End Namespace
