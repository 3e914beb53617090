' Stand-in for the MercadoPago API (not the real service) under /mercadopago/ (appSetting MercadoPagoURL =
' http://127.0.0.1:8091/mercadopago/): stores (users/{id}/stores, .../stores/search), points of sale (pos),
' in-store QR orders (mpmobile/instore/qr/{collector}/{external_id}), v1/payments/search, and the QR
' images it hands out in pos.qr.image. It answers only from the stores, points of sale, orders and
' payments it keeps; no payment exists until a test registers one through POST /pruebas/mercadopago/pago.
Imports System.Text.Json.Nodes

Module MercadoPagoApi
    ReadOnly Sucursales As New List(Of JsonObject)
    ReadOnly Cajas As New List(Of JsonObject)
    ' The open QR order of each point of sale, by its external_id.
    ReadOnly Ordenes As New Dictionary(Of String, JsonObject)
    ReadOnly Pagos As New List(Of JsonObject)
    Dim SiguienteId As Long = 1

    Public Sub Reinicia()
        Sucursales.Clear()
        Cajas.Clear()
        Ordenes.Clear()
        Pagos.Clear()
        SiguienteId = 1
    End Sub

    Private Function Error_(estado As Integer, clave As String, mensaje As String) As Respuesta
        Return Respuesta.Json(estado, New JsonObject From {{"message", mensaje}, {"error", clave}})
    End Function

    Private Function Token(p As Peticion) As String
        Dim t As String = p.Consulta("access_token")
        Dim auth As String = p.Encabezados("Authorization")
        If String.IsNullOrEmpty(t) AndAlso auth IsNot Nothing AndAlso auth.StartsWith("Bearer ", StringComparison.OrdinalIgnoreCase) Then t = auth.Substring(7).Trim()
        Return t
    End Function

    ' Paging as the API does it: offset and limit from the query, {paging, results}.
    Private Function Pagina(p As Peticion, lista As List(Of JsonObject), limitePorOmision As Integer) As Respuesta
        Dim offset As Integer = 0, limite As Integer = limitePorOmision
        Integer.TryParse(p.Consulta("offset"), offset)
        If Not Integer.TryParse(p.Consulta("limit"), limite) OrElse limite <= 0 Then limite = limitePorOmision
        Dim resultados As New JsonArray
        For i As Integer = Math.Max(offset, 0) To Math.Min(lista.Count, offset + limite) - 1
            resultados.Add(lista(i).DeepClone())
        Next
        Return Respuesta.Json(200, New JsonObject From {{"paging", New JsonObject From {{"total", lista.Count}, {"offset", offset}, {"limit", limite}}}, {"results", resultados}})
    End Function

    Public Function Atiende(p As Peticion) As Respuesta
        Dim ruta As String = p.Bajo("/mercadopago")
        If ruta IsNot Nothing Then
            Dim partes As String() = ruta.Split("/"c)
            ' QR images are public, like the real ones.
            If p.Metodo = "GET" AndAlso partes.Length = 6 AndAlso ruta.StartsWith("/instore/merchant/qr/") AndAlso partes(5).EndsWith(".png") Then Return ImagenQr(partes(4), partes(5))
            If String.IsNullOrEmpty(Token(p)) Then Return Error_(401, "unauthorized", "invalid access token")
            If partes.Length = 5 AndAlso partes(1) = "users" AndAlso partes(3) = "stores" AndAlso partes(4) = "search" AndAlso p.Metodo = "GET" Then Return BuscaSucursales(p, partes(2))
            If partes.Length = 4 AndAlso partes(1) = "users" AndAlso partes(3) = "stores" AndAlso p.Metodo = "POST" Then Return CreaSucursal(p, partes(2))
            If ruta = "/pos" AndAlso p.Metodo = "GET" Then Return BuscaCajas(p)
            If ruta = "/pos" AndAlso p.Metodo = "POST" Then Return CreaCaja(p)
            If partes.Length = 6 AndAlso ruta.StartsWith("/mpmobile/instore/qr/") AndAlso p.Metodo = "POST" Then Return CreaOrden(p, partes(5))
            If ruta = "/v1/payments/search" AndAlso p.Metodo = "GET" Then Return BuscaPagos(p)
            Return Nothing
        End If
        ruta = p.Bajo("/pruebas/mercadopago")
        If ruta IsNot Nothing Then
            Select Case p.Metodo & " " & ruta
                Case "POST /pago" : Return RegistraPago(p)
                Case "GET /orden"
                    Dim o As JsonObject = Nothing
                    If Not Ordenes.TryGetValue(If(p.Consulta("external_id"), ""), o) Then Return Error_(404, "not_found", "No hay orden en esa caja")
                    Return Respuesta.Json(200, o.DeepClone())
            End Select
        End If
        Return Nothing
    End Function

    Private Function BuscaSucursales(p As Peticion, usuario As String) As Respuesta
        Dim nombre As String = p.Consulta("name")
        Dim lista = Sucursales.FindAll(Function(s) Texto(s("user_id")) = usuario AndAlso (String.IsNullOrEmpty(nombre) OrElse Texto(s("name")).IndexOf(nombre, StringComparison.OrdinalIgnoreCase) >= 0))
        Return Pagina(p, lista, 50)
    End Function

    Private Function CreaSucursal(p As Peticion, usuario As String) As Respuesta
        Dim cuerpo As JsonObject = TryCast(p.CuerpoJson(), JsonObject)
        If cuerpo Is Nothing OrElse String.IsNullOrEmpty(Texto(cuerpo("name"))) Then Return Error_(400, "bad_request", "name is required")
        Dim sucursal As New JsonObject From {{"id", SiguienteId.ToString()}, {"user_id", usuario}, {"name", Texto(cuerpo("name"))}}
        SiguienteId += 1
        Sucursales.Add(sucursal)
        Return Respuesta.Json(201, sucursal.DeepClone())
    End Function

    ' A point of sale as the API shows it, with the URL of its QR image on this server.
    Private Function CajaEnJson(p As Peticion, caja As JsonObject) As JsonObject
        Dim c As JsonObject = caja.DeepClone().AsObject()
        Dim imagen As String = p.Origen & "/mercadopago/instore/merchant/qr/" & Texto(caja("id")) & "/" & Texto(caja("uuid")) & ".png"
        c("qr") = New JsonObject From {{"image", imagen}}
        Return c
    End Function

    Private Function BuscaCajas(p As Peticion) As Respuesta
        Dim lista As New List(Of JsonObject)
        For Each c In Cajas
            If Texto(c("external_id")) = p.Consulta("external_id") Then lista.Add(CajaEnJson(p, c))
        Next
        Return Pagina(p, lista, 50)
    End Function

    ' The body must be valid JSON, as the real API requires.
    Private Function CreaCaja(p As Peticion) As Respuesta
        Dim cuerpo As JsonObject = TryCast(p.CuerpoJson(), JsonObject)
        If cuerpo Is Nothing Then Return Error_(400, "bad_request", "Invalid JSON body")
        Dim externo As String = Texto(cuerpo("external_id"))
        If String.IsNullOrEmpty(externo) OrElse String.IsNullOrEmpty(Texto(cuerpo("name"))) Then Return Error_(400, "bad_request", "name and external_id are required")
        If Cajas.Exists(Function(c) Texto(c("external_id")) = externo) Then Return Error_(400, "point_of_sale_exists", "Point of sale with corresponding user and id exists")
        Dim caja As New JsonObject From {{"id", SiguienteId}, {"external_id", externo}, {"uuid", Guid.NewGuid().ToString("N")}}
        SiguienteId += 1
        Cajas.Add(caja)
        Return Respuesta.Json(201, CajaEnJson(p, caja))
    End Function

    ' The QR of a point of sale: it names the point of sale, as the printed sticker does.
    Private Function ImagenQr(id As String, archivo As String) As Respuesta
        Dim caja As JsonObject = Cajas.Find(Function(c) Texto(c("id")) = id AndAlso Texto(c("uuid")) & ".png" = archivo)
        If caja Is Nothing Then Return Error_(404, "not_found", "QR not found")
        Return Respuesta.Bytes(200, "image/png", PngQr("https://www.mercadopago.com/instore/merchant/qr/" & id & "/" & Texto(caja("uuid")) & "?external_id=" & Texto(caja("external_id"))))
    End Function

    ' Puts an order on a point of sale's QR; it replaces the order there before.
    Private Function CreaOrden(p As Peticion, externo As String) As Respuesta
        If Not Cajas.Exists(Function(c) Texto(c("external_id")) = externo) Then Return Error_(404, "point_of_sale_not_found", "Point of sale not found")
        Dim orden As JsonObject = TryCast(p.CuerpoJson(), JsonObject)
        If orden Is Nothing Then Return Error_(400, "bad_request", "Invalid JSON body")
        Dim items As JsonArray = TryCast(orden("items"), JsonArray)
        If items Is Nothing OrElse items.Count = 0 Then Return Error_(400, "bad_request", "items are required")
        Dim total As Decimal = 0
        For Each item In items
            total += If(Numero(item("unit_price")), 0D) * If(Numero(item("quantity")), 1D)
        Next
        orden("total_amount") = total
        orden("ttl") = p.Encabezados("X-Ttl-Store-Preference")
        Ordenes(externo) = orden
        Return Respuesta.Json(200, orden.DeepClone())
    End Function

    ' Filters on the payment fields the query names (external_reference or id).
    Private Function BuscaPagos(p As Peticion) As Respuesta
        Dim lista As New List(Of JsonObject)
        For Each pago In Pagos
            Dim coincide As Boolean = True
            For Each clave As String In p.Consulta.AllKeys
                If clave = "access_token" Then Continue For
                If Texto(pago(clave)) <> p.Consulta(clave) Then coincide = False
            Next
            If coincide Then lista.Add(pago)
        Next
        Return Pagina(p, lista, 30)
    End Function

    ' Test only: a diner pays: "external_reference" is what is paid; "status" is "approved" unless given (e.g. "rejected").
    Private Function RegistraPago(p As Peticion) As Respuesta
        Dim cuerpo As JsonObject = TryCast(p.CuerpoJson(), JsonObject)
        Dim referencia As String = If(cuerpo Is Nothing, Nothing, Texto(cuerpo("external_reference")))
        If referencia Is Nothing Then Return Error_(400, "bad_request", "Se requiere external_reference")
        Dim pago As New JsonObject From {{"id", 1000000000L + SiguienteId}, {"status", If(Texto(cuerpo("status")), "approved")}, {"external_reference", referencia}}
        SiguienteId += 1
        Pagos.Add(pago)
        Return Respuesta.Json(201, pago.DeepClone())
    End Function
End Module
