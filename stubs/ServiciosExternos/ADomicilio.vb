' Stand-in for adomicil.io's order web service (not the real service): GetPaymentQr, GetCloseQr and
' GetPaymentList under /adomicilio/Order/OrderExternalWS/ (parameter 481 = http://127.0.0.1:8091/adomicilio,
' no trailing slash). It keeps each order it is asked a QR for; an order has no payments until a test
' registers one through POST /pruebas/adomicilio/pago.
Imports System.Globalization
Imports System.Text.Json.Nodes

Module ADomicilio
    Class Orden
        Public BranchId As String
        Public OrderId As String
        Public Total As Decimal
        Public Tip As Decimal
        Public OrderPOSNumber As String
        ' The text of every QR handed out for this order, in order.
        Public Qrs As New List(Of String)
        ' {Amount, Tip, Reference}
        Public Pagos As New JsonArray
    End Class

    ReadOnly Ordenes As New Dictionary(Of String, Orden)

    Public Sub Reinicia()
        Ordenes.Clear()
    End Sub

    Private Function LaOrden(branchId As String, orderId As String) As Orden
        Dim clave As String = branchId & "/" & orderId
        Dim o As Orden = Nothing
        If Not Ordenes.TryGetValue(clave, o) Then
            o = New Orden With {.BranchId = branchId, .OrderId = orderId}
            Ordenes(clave) = o
        End If
        Return o
    End Function

    Private Function Contesta(datos As JsonObject) As Respuesta
        Return Respuesta.Json(200, New JsonObject From {{"Response", New JsonObject From {{"ReturnMessage", "OK"}}}, {"Data", datos}})
    End Function

    Private Function Rechaza(estado As Integer, mensaje As String) As Respuesta
        Return Respuesta.Json(estado, New JsonObject From {{"Response", New JsonObject From {{"ReturnMessage", mensaje}}}})
    End Function

    Public Function Atiende(p As Peticion) As Respuesta
        Dim ruta As String = p.Bajo("/adomicilio/Order/OrderExternalWS")
        If ruta IsNot Nothing AndAlso p.Metodo = "POST" Then
            If ruta <> "/GetPaymentQr" AndAlso ruta <> "/GetCloseQr" AndAlso ruta <> "/GetPaymentList" Then Return Nothing
            If String.IsNullOrEmpty(p.Encabezados("Authorization")) OrElse String.IsNullOrEmpty(p.Encabezados("X-App")) Then Return Rechaza(401, "Unauthorized")
            Dim cuerpo As JsonNode = p.CuerpoJson()
            If cuerpo Is Nothing OrElse Numero(cuerpo("BranchId")) Is Nothing OrElse Numero(cuerpo("OrderId")) Is Nothing Then Return Rechaza(400, "Solicitud inválida")
            Dim o As Orden = LaOrden(Texto(cuerpo("BranchId")), Texto(cuerpo("OrderId")))
            Select Case ruta
                Case "/GetPaymentQr"
                    o.Total = If(Numero(cuerpo("Total")), 0D)
                    o.Tip = If(Numero(cuerpo("Tip")), 0D)
                    Return Qr(p, o, "pagar")
                Case "/GetCloseQr"
                    o.Total = If(Numero(cuerpo("Total")), 0D)
                    o.OrderPOSNumber = Texto(cuerpo("OrderPOSNumber"))
                    Return Qr(p, o, "puntos")
                Case Else
                    Return Contesta(New JsonObject From {{"PaymentList", o.Pagos.DeepClone()}})
            End Select
        End If
        ruta = p.Bajo("/pruebas/adomicilio")
        If ruta IsNot Nothing Then
            Select Case p.Metodo & " " & ruta
                Case "POST /pago" : Return RegistraPago(p)
                Case "GET /orden"
                    Dim o As Orden = Nothing
                    If Not Ordenes.TryGetValue(p.Consulta("BranchId") & "/" & p.Consulta("OrderId"), o) Then Return Respuesta.Json(404, New JsonObject From {{"error", "No existe la orden"}})
                    Return Respuesta.Json(200, OrdenEnJson(o))
            End Select
        End If
        Return Nothing
    End Function

    ' The QR's text says what it is for; the answer carries it as a PNG data URI.
    Private Function Qr(p As Peticion, o As Orden, accion As String) As Respuesta
        Dim textoQr As String = "https://adomicil.io/" & accion & "/" & o.BranchId & "/" & o.OrderId & "?total=" & o.Total.ToString(CultureInfo.InvariantCulture) &
            If(accion = "puntos", "&cheque=" & o.OrderPOSNumber, "&tip=" & o.Tip.ToString(CultureInfo.InvariantCulture))
        o.Qrs.Add(textoQr)
        Return Contesta(New JsonObject From {{"Qr", New JsonObject From {{"Uri", "data:image/png;base64," & Convert.ToBase64String(PngQr(textoQr))}}}})
    End Function

    ' Test only: the diner pays (part of) an order.
    Private Function RegistraPago(p As Peticion) As Respuesta
        Dim cuerpo As JsonNode = p.CuerpoJson()
        If cuerpo Is Nothing OrElse Numero(cuerpo("BranchId")) Is Nothing OrElse Numero(cuerpo("OrderId")) Is Nothing OrElse Numero(cuerpo("Amount")) Is Nothing Then
            Return Respuesta.Json(400, New JsonObject From {{"error", "Se requieren BranchId, OrderId y Amount"}})
        End If
        Dim o As Orden = LaOrden(Texto(cuerpo("BranchId")), Texto(cuerpo("OrderId")))
        Dim pago As New JsonObject From {{"Amount", Numero(cuerpo("Amount")).Value}, {"Tip", If(Numero(cuerpo("Tip")), 0D)}, {"Reference", Texto(cuerpo("Reference"))}}
        o.Pagos.Add(pago)
        Return Respuesta.Json(200, pago.DeepClone())
    End Function

    Private Function OrdenEnJson(o As Orden) As JsonObject
        Dim qrs As New JsonArray
        For Each q In o.Qrs
            qrs.Add(q)
        Next
        Return New JsonObject From {{"Total", o.Total}, {"Tip", o.Tip}, {"Qrs", qrs}}
    End Function
End Module
