Imports System.Drawing
Imports System.Drawing.Imaging
Imports System.IO
Imports System.Net
Imports System.Text
Imports System.Text.RegularExpressions
Imports DraraTor.CyravanDataSetTableAdapters
Imports MercadoPago
Imports Newtonsoft.Json

''' <summary>
''' Wraps the Mercado Pago REST calls for table QR codes; the constructor resolves the token,
''' collector and store id that every later request URL embeds.
''' </summary>
Public Class MercadoPagoAPI
    ''' <summary>
    ''' Sent as notification_url in each order that CreaOrdenParaElQR posts.
    ''' </summary>
    Const NotifyUrl As String = "http://pos-notify.example/Admin/MercadoPagoWH.asp"
    ''' <summary>
    ''' Custom numeric format that zero-pads table ids to eight digits, e.g. 42 becomes "00000042";
    ''' CreaOrdenParaElQR and BuscaUnPago both use it, so a payment's external_reference matches the
    ''' order that produced it.
    ''' </summary>
    Const FormatoIdMesa As String = "00000000"
    ''' <summary>
    ''' Applied to every table name before it enters a URL or JSON, so "Mesa 5-A" becomes "Mesa5A"
    ''' alike in the create, query and delete paths.
    ''' </summary>
    Const Patron As String = "[^a-zA-Z0-9]" ' Matches anything other than a letter or digit.
    ''' <summary>
    ''' AppSettings returns Nothing for a missing key, so If falls back to the public API host;
    ''' request URLs are this value plus a relative path, so it needs its trailing slash.
    ''' </summary>
    Dim _baseUrl As String = If(System.Configuration.ConfigurationManager.AppSettings("MercadoPagoURL"), "https://api.mercadopago.com/")
    Dim _accessToken As String = ""
    Dim sponsor_id As Integer = 0
    Dim sucursal_id As Integer = 0
    ''' <summary>
    ''' Concatenated unquoted into the POS creation JSON in GeneraCodigoQR, so it must stay valid
    ''' JSON text.
    ''' </summary>
    Dim category As String = "null" ' A JSON value; no category is set for the point of sale.

    ''' <summary>
    ''' Order matters: CollectorId and AccessToken must be set before TraeIdSucursal, whose search
    ''' URL embeds both; sucursal_id gets a provisional value first and is then replaced by the id
    ''' found, or 0 when no store matches.
    ''' </summary>
    Sub New()
        ' Forces TLS 1.2 for every ServicePointManager connection in the process, not only this
        ' class's.
        ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12
        Dim BllGenerales As New DraraTor.BLL.Generales
        Dim parametrosMP As Dictionary(Of String, String) = BllGenerales.TraeParametrosGenerales("MercadoPago")
        ' Throws if the "Sponsor_id" key is missing, and the implicit String to Integer conversion
        ' throws on non-numeric text.
        sponsor_id = parametrosMP("Sponsor_id")
        Dim param As New DraraTor.BLL.Parametros
        Dim parametros As List(Of BLL.Parametros) = param.ListaDeParametros
        sucursal_id = param(401)
        CollectorId = param(401)
        AccessToken = param(402)
        sucursal_id = TraeIdSucursal(param(405))
    End Sub

    Public Property BaseUrl() As String
        Get
            Return _baseUrl
        End Get
        Set(ByVal value As String)
            _baseUrl = value
        End Set
    End Property
    Public Property AccessToken() As String
        Get
            Return _accessToken
        End Get
        Set(ByVal value As String)
            _accessToken = value
            ' The SDK token is static and only set while still empty, so the first instance's
            ' token is the one BuscaUnPago's SDK search uses, while this instance's own URLs carry
            ' its own token.
            If MercadoPago.SDK.AccessToken Is Nothing Then
                MercadoPago.SDK.AccessToken = value
            End If
        End Set
    End Property
    Dim _collectorId As String

    Public Property CollectorId() As String
        Get
            Return _collectorId
        End Get
        Set(ByVal value As String)
            _collectorId = value
        End Set
    End Property

    ''' <summary>
    ''' Sends a GET to BaseUrl plus the relative path and parses the body with Json.NET into a token
    ''' that callers read by late binding, e.g. resultado("paging")("total"); a key that is absent
    ''' reads as Nothing.
    ''' </summary>
    Private Function EjecutaGET(urlCompleta As String)

        Dim FullURL As String = BaseUrl + urlCompleta

        Dim request As HttpWebRequest
        Dim response As HttpWebResponse = Nothing
        Dim reader As StreamReader

        Dim address As Uri
        Dim completeText As String
        address = New Uri(FullURL)

        ' Create the web request  
        request = DirectCast(WebRequest.Create(address), HttpWebRequest)
        ' 180000 ms, three minutes.
        request.Timeout = 180000
        ' Set type to GET  
        request.Method = "GET"
        request.ContentType = "application/json"
        request.Headers.Add("Authorization", "Basic")
        request.KeepAlive = True
        request.Accept = "*/*"

        ' Any failure, including a non-success HTTP status that HttpWebRequest raises as
        ' WebException, becomes {"error": message}, so callers test resultado("error") instead of
        ' catching.
        Try
            response = DirectCast(request.GetResponse(), HttpWebResponse)
        Catch ex As Exception
            Console.WriteLine(ex.Message)
            Return JsonConvert.DeserializeObject("{ ""error"" : """ & ex.Message & """}")

        End Try
        ' Get the stream associated with the response.  
        reader = New StreamReader(response.GetResponseStream)

        ' Read the content fully up to the end.  
        completeText = reader.ReadToEnd()
        response.Close()

        Return JsonConvert.DeserializeObject(completeText)


    End Function

    ''' <summary>
    ''' Same contract as EjecutaGET; callers pass a dictionary, empty when there are no extras,
    ''' because it is enumerated unconditionally, and the extras go in before Authorization.
    ''' </summary>
    Private Function EjecutaPOST(urlCompleta As String, jsonParametros As String, Optional headersAdicionales As Dictionary(Of String, String) = Nothing) As Object
        Dim FullURL As String = BaseUrl + urlCompleta

        Dim request As HttpWebRequest
        Dim response As HttpWebResponse = Nothing
        Dim reader As StreamReader

        Dim address As Uri
        Dim completeText As String
        address = New Uri(FullURL)

        ' Create the web request  
        request = DirectCast(WebRequest.Create(address), HttpWebRequest)
        request.Timeout = 180000
        ' Set type to POST  
        request.Method = "POST"
        request.ContentType = "application/json"
        For Each cabecera In headersAdicionales
            request.Headers.Add(cabecera.Key, cabecera.Value)
        Next

        request.Headers.Add("Authorization", "Basic")
        request.KeepAlive = True
        request.Accept = "*/*"

        ' An empty body skips the request stream, so the POST goes out with no content.
        If jsonParametros.Length > 0 Then
            'create a byte array of the data we want to send  
            Dim utf8encoding As New UTF8Encoding()
            ' ContentLength below is the UTF-8 byte count, not the character count, so "ñ" counts
            ' as 2.
            Dim byteData As Byte() = utf8encoding.GetBytes(jsonParametros)

            'set the content length in the request headers  
            request.ContentLength = byteData.Length

            'write data  
            Using postStream As Stream = request.GetRequestStream()
                postStream.Write(byteData, 0, byteData.Length)
            End Using
        End If
        Try
            response = DirectCast(request.GetResponse(), HttpWebResponse)
        Catch ex As Exception
            Console.WriteLine(ex.Message)
            Return JsonConvert.DeserializeObject("{ ""error"" : """ & ex.Message & """}")

        End Try
        ' Get the stream associated with the response.  
        reader = New StreamReader(response.GetResponseStream)

        ' Read the content fully up to the end.  
        completeText = reader.ReadToEnd()
        response.Close()

        Return JsonConvert.DeserializeObject(completeText)

    End Function
    ''' <summary>
    ''' DELETE counterpart of EjecutaGET; it sets no Timeout, so HttpWebRequest's default of 100
    ''' seconds applies.
    ''' </summary>
    Private Function EjecutaDELETE(urlCompleta As String) As Object
        Dim FullURL As String = BaseUrl + urlCompleta

        Dim request As HttpWebRequest
        Dim response As HttpWebResponse = Nothing
        Dim reader As StreamReader

        Dim address As Uri
        Dim completeText As String
        address = New Uri(FullURL)


        ' Create the web request  
        request = DirectCast(WebRequest.Create(address), HttpWebRequest)

        ' Set type to DELETE  
        request.Method = "DELETE"
        request.ContentType = "application/json"
        request.Headers.Add("Authorization", "Basic")
        request.KeepAlive = True
        request.Accept = "*/*"

        Try
            response = DirectCast(request.GetResponse(), HttpWebResponse)
        Catch ex As Exception
            Console.WriteLine(ex.Message)
            Return JsonConvert.DeserializeObject("{ ""error"" : """ & ex.Message & """}")

        End Try
        ' Get the stream associated with the response.  
        reader = New StreamReader(response.GetResponseStream)

        ' Read the content fully up to the end.  
        completeText = reader.ReadToEnd()
        response.Close()

        Return JsonConvert.DeserializeObject(completeText)


    End Function

    ''' <summary>
    ''' Returns Nothing for an empty URL or on any download or decode failure, which is logged
    ''' first.
    ''' </summary>
    Public Function GetImageFromURL(url As String) As Image
        Dim img As Image = Nothing
        Try
            If Not String.IsNullOrEmpty(url) Then
                Using wc As WebResponse = WebRequest.Create(url.Trim).GetResponse()
                    Using s As Stream = wc.GetResponseStream()
                        Using descargada As Image = Image.FromStream(s)
                            ' Image.FromStream needs its stream open for the image's whole
                            ' lifetime; copying into a new Bitmap lets both Using blocks dispose
                            ' the response and stream.
                            img = New Bitmap(descargada)
                        End Using
                    End Using
                End Using
            End If
        Catch ex As Exception
            BLL.LogErrores.EscribeError("Error al recuperar QR de MercadoPago" & vbCrLf & ex.Message, "O")
        End Try
        Return img
    End Function

    ''' <summary>
    ''' Returns the id of the store whose name equals nombreSucursal exactly, or 0; the name search
    ''' can return several stores, so each result is compared across all pages.
    ''' </summary>
    Public Function TraeIdSucursal(ByVal nombreSucursal) As Integer

        Dim urlName As String = "users/" & CollectorId & "/stores/search?name=" & nombreSucursal & "&access_token=" & AccessToken
        Dim resultados = EjecutaGET(urlName)
        Dim idSucursal As Integer = 0

        Dim cantTotal As Integer = 0
        Dim cantRevisados As Integer = 0
        Dim Pagina As Integer = 0
        Dim Limit As Integer = 0
        Dim cantRead As Integer = 0
        ' Paging total is the match count and limit the page size; missing paging leaves both at
        ' 0, so the While below never runs and 0 is returned.
        If resultados("paging") IsNot Nothing Then
            If resultados("paging")("total") IsNot Nothing Then
                cantTotal = resultados("paging")("total")
            End If
            If resultados("paging")("limit") IsNot Nothing Then
                Limit = resultados("paging")("limit")
            End If
        End If
        ' Tries to fetch everything in one page, e.g. total 120 with limit 50 re-requests with
        ' limit=120; the granted limit is read again because the server may cap it.
        If cantTotal > Limit Then
            urlName = "users/" & CollectorId & "/stores/search?name=" & nombreSucursal & "&access_token=" & AccessToken & "&limit=" & cantTotal


            resultados = EjecutaGET(urlName)
            If resultados("paging")("limit") IsNot Nothing Then
                Limit = resultados("paging")("limit")
            End If
        End If

        ' cantRevisados counts named entries over all pages, cantRead only those on the current
        ' page.
        While cantRevisados < cantTotal
            If resultados("results") IsNot Nothing Then
                If resultados("results").count > 0 Then
                    For c As Integer = 0 To resultados("results").count - 1
                        If resultados("results")(c) IsNot Nothing AndAlso resultados("results")(c)("name") IsNot Nothing Then
                            cantRevisados += 1
                            cantRead += 1
                            If resultados("results")(c)("name") = nombreSucursal Then
                                If resultados("results")(c)("id") IsNot Nothing Then
                                    idSucursal = resultados("results")(c)("id")
                                    Return idSucursal
                                End If
                            End If
                        End If
                    Next
                End If
            Else
                ' A response without results, such as the error object, ends the search with 0.
                Exit While
            End If
            ' After a full page, the next one is requested by offset Pagina * Limit, e.g. with
            ' limit 50 the second page starts at offset 50.
            If cantRead = Limit Then
                Pagina += 1
                urlName = "users/" & CollectorId & "/stores/search?name=" & nombreSucursal & "&access_token=" & AccessToken & "&offset=" & Pagina * Limit
                resultados = EjecutaGET(urlName)
                cantRead = 0
            End If
        End While

        Return idSucursal
    End Function


    ''' <summary>
    ''' Returns the table's existing POS, the creation response, or the lookup's error object.
    ''' </summary>
    Public Function GeneraCodigoQR(ByVal mesa As String)
        mesa = Regex.Replace(mesa, Patron, "")

        ' For mesa "5" the POS is named "MESA5" with external_id "5", under the store found by the
        ' constructor.
        Dim jsonParametros As String = "{""name"":""MESA" & mesa & """," &
                                       "     ""fixed_amount"": true," &
                                       "     ""category"": " & category & "," &
                                       "     ""store_id"": """ & sucursal_id & """," &
                                       "     ""external_id"": """ & mesa & """ }"
        Dim urlName As String = "pos?external_id=" & mesa & "&access_token=" & AccessToken
        Dim resultado As Object = EjecutaGET(urlName)

        If resultado("error") Is Nothing Then
            ' A total of 0 means no POS has this external_id yet, so one is created by POSTing the
            ' JSON to the same URL.
            If resultado("paging")("total") <> 0 Then
                Return resultado("results")(0)
            Else
                resultado = EjecutaPOST(urlName, jsonParametros, New Dictionary(Of String, String))
            End If
        End If
        Console.WriteLine("------------------" & resultado.ToString())
        Return resultado
    End Function


    ''' <summary>
    ''' Posts the order to the table's QR; Tiempo travels in the X-Ttl-Store-Preference header, 60
    ''' when omitted.
    ''' </summary>
    Public Function CreaOrdenParaElQR(ByVal detalleDeLaOrden As List(Of PedidoItem), ByVal mesa As String, ByVal idMesa As Integer, Optional Tiempo As Integer = 60)
        mesa = Regex.Replace(mesa, Patron, "")
        Dim ordeninit As New Pedido
        ordeninit.external_reference = idMesa.ToString(FormatoIdMesa)
        ordeninit.notification_url = NotifyUrl
        ordeninit.additional_info = "Su Orden"
        ordeninit.Expires = True
        ordeninit.items = detalleDeLaOrden
        ordeninit.Sponsor_Id = sponsor_id
        Dim ordenJson As String = JsonConvert.SerializeObject(ordeninit)
        Dim headersAdicionales As New Dictionary(Of String, String)
        headersAdicionales.Add("X-Ttl-Store-Preference", Tiempo.ToString)
        ' Same path as EliminaOrdenParaElQR, so the delete reaches the order created here for the
        ' same table name.
        Dim urlName As String = "mpmobile/instore/qr/" & CollectorId & "/" & mesa & "?access_token=" & AccessToken
        Dim resultado As Object = EjecutaPOST(urlName, ordenJson, headersAdicionales)

        Console.WriteLine("------------------" & resultado.ToString())
        Return resultado
    End Function

    ''' <summary>
    ''' True when the table's POS exists and a GET of its in-store QR order returns no error; as
    ''' HTTP failures become the error object, a missing order reads as False.
    ''' </summary>
    Public Function OrdenVigente(ByVal mesa As String) As Boolean
        mesa = Regex.Replace(mesa, Patron, "")
        Dim urlName As String = "pos?access_token=" & AccessToken & "&external_id=" & mesa
        Dim orden As Object = EjecutaGET(urlName)
        Console.WriteLine("------------------" & orden.ToString())

        ' The search answers {paging, results}; an error answer has no results.
        If orden("results") Is Nothing OrElse orden("results").count = 0 Then
            Return False
        Else
            Dim qr_id As String = orden("results")(0)("id")
            urlName = "mpmobile/instore/qr/" & qr_id & "?access_token=" & AccessToken
            orden = EjecutaGET(urlName)
            Return orden("error") Is Nothing
        End If

    End Function

    ''' <summary>
    ''' Returns the first approved payment id as text, an "Error" message when only non-approved
    ''' payments exist or the search fails, and "" when nothing is found; idMesa 0 searches by
    ''' collection_id instead.
    ''' </summary>
    Public Function BuscaUnPago(ByVal idMesa As Integer, Optional ByVal collection_id As String = "") As String
        Dim paginador As New Dictionary(Of String, String)
        If idMesa <> 0 Then
            paginador.Add("external_reference", idMesa.ToString(FormatoIdMesa))
        Else
            paginador.Add("id", collection_id.Trim)
        End If
        Dim pagos As New List(Of Resources.Payment)
        Try
            pagos = Resources.Payment.Search(paginador)
        Catch ex As Exception
            BLL.LogErrores.EscribeError("Error: leyendo pagos MercadoPago " & ex.Message, "O")
            Return "Error: leyendo pagos MercadoPago " & ex.Message
        End Try

        Console.Write(pagos.Count)
        Dim estatus As String = ""
        Dim MalosIntentos As Integer = 0
        If pagos.Count > 0 Then
            ' The first approved payment wins even after failures, e.g. rejected then approved
            ' returns the second payment's id.
            For i As Integer = 0 To pagos.Count - 1
                If pagos(i).Status <> Common.PaymentStatus.approved Then
                    MalosIntentos += 1
                    If estatus.Length > 0 Then estatus &= ", "
                    estatus &= pagos(i).Status.ToString
                Else
                    Return pagos(i).Id.Value
                End If
            Next
            ' With two rejected payments the text is "... hubo 2 intentos fallidos de pagar,
            ' respuestas: rejected, rejected".
            BLL.LogErrores.EscribeError("Error leyendo pagos Mercado Pago, hubo " & MalosIntentos & " intentos fallidos de pagar, respuestas: " & estatus, "O")
            Return "Error, hubo " & MalosIntentos & " intentos fallidos de pagar, respuestas: " & estatus
        End If
        Return ""


    End Function

    ''' <summary>
    ''' DELETE on the path CreaOrdenParaElQR posts to; returns the response or the error object,
    ''' which the Nothing check covers.
    ''' </summary>
    Public Function EliminaOrdenParaElQR(ByVal mesa As String)
        mesa = Regex.Replace(mesa, Patron, "")
        Dim urlName As String = "mpmobile/instore/qr/" & CollectorId & "/" & mesa & "?access_token=" & AccessToken
        Dim resultado As Object = EjecutaDELETE(urlName)
        If resultado IsNot Nothing Then
            Console.WriteLine("------------------" & resultado.ToString())
        End If

        Return resultado
    End Function
End Class


''' <summary>
''' Json.NET serializes these with property names unchanged as JSON keys, so renaming one changes
''' the field sent.
''' </summary>
Public Class Pedido
    Public Property external_reference() As String
    Public Property notification_url() As String
    Public Property additional_info() As String

    Public Property Expires() As Boolean
    Public Property Sponsor_Id() As String
    Public Property items() As List(Of PedidoItem)
End Class
Public Class PedidoItem
    Public Property title() As String
    Public Property currency_id() As String
    Public Property unit_price() As Double
    ''' <summary>
    ''' Being String, quantity is serialized as a JSON string, not a number.
    ''' </summary>
    Public Property quantity() As String

End Class
