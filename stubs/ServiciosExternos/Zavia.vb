' Stand-in for the Zavia hotel PMS (not the real service): check_room2, openticket, closeticket and
' smartNet under /zavia/ (parameter 471 = http://127.0.0.1:8091/zavia/). It knows only the guests a test
' checks in through POST /pruebas/zavia/huesped, and keeps the tickets and charges the back end sends.
Imports System.Text.Json.Nodes

Module Zavia
    Class Huesped
        Public Habitacion As String
        Public FolioID As String
        Public Nombre As String
        Public Apellidos As String
        ' Each smartNet call as it was received: {"Charges"|"Refunds": {Tip, Courtesy, Products}}.
        Public Cargos As New JsonArray
    End Class

    ' Guests in house, by room number.
    ReadOnly Huespedes As New Dictionary(Of String, Huesped)
    Dim SiguienteFolio As Integer = 1

    Public Sub Reinicia()
        Huespedes.Clear()
        SiguienteFolio = 1
    End Sub

    Private Function PorFolio(folio As String) As Huesped
        If folio Is Nothing Then Return Nothing
        For Each h In Huespedes.Values
            If h.FolioID = folio Then Return h
        Next
        Return Nothing
    End Function

    Private Function Falla(mensaje As String) As Respuesta
        Return Respuesta.Json(200, New JsonObject From {{"Status", "error"}, {"Message", mensaje}})
    End Function

    Public Function Atiende(p As Peticion) As Respuesta
        Dim ruta As String = p.Bajo("/zavia")
        If ruta IsNot Nothing Then
            Select Case p.Metodo & " " & ruta
                Case "GET /check_room2" : Return RevisaHabitacion(p)
                Case "PUT /openticket", "PUT /closeticket" : Return AvisoTicket(p)
                Case "PUT /smartNet" : Return Cargo(p)
            End Select
            Return Nothing
        End If
        ruta = p.Bajo("/pruebas/zavia")
        If ruta IsNot Nothing Then
            Select Case p.Metodo & " " & ruta
                Case "POST /huesped" : Return RegistraHuesped(p)
                Case "GET /folio" : Return LeeFolio(p)
            End Select
        End If
        Return Nothing
    End Function

    Private Function RevisaHabitacion(p As Peticion) As Respuesta
        Dim cuarto As String = p.Consulta("RoomNumber")
        Dim h As Huesped = Nothing
        If cuarto Is Nothing OrElse Not Huespedes.TryGetValue(cuarto, h) Then
            Return Falla("La habitación " & cuarto & " no tiene huésped registrado")
        End If
        Return Respuesta.Json(200, New JsonObject From {{"Status", "success"}, {"FolioID", h.FolioID}, {"Name", h.Nombre}, {"LastName", h.Apellidos}})
    End Function

    Private Function AvisoTicket(p As Peticion) As Respuesta
        Dim cuerpo As JsonNode = p.CuerpoJson()
        If cuerpo Is Nothing Then Return Respuesta.Json(400, New JsonObject From {{"Status", "error"}, {"Message", "JSON inválido"}})
        Dim folio As String = Texto(cuerpo("FolioID"))
        Dim h As Huesped = PorFolio(folio)
        If h Is Nothing Then Return Falla("El folio " & folio & " no existe")
        Return Respuesta.Json(200, New JsonObject From {{"Status", "success"}})
    End Function

    Private Function Cargo(p As Peticion) As Respuesta
        Dim cuerpo As JsonNode = p.CuerpoJson()
        If cuerpo Is Nothing Then Return Respuesta.Json(400, New JsonObject From {{"Status", "error"}, {"Message", "JSON inválido"}})
        Dim bloque As JsonNode = If(cuerpo("Charges"), cuerpo("Refunds"))
        Dim productos As JsonArray = If(bloque Is Nothing, Nothing, TryCast(bloque("Products"), JsonArray))
        If productos Is Nothing OrElse productos.Count = 0 Then Return Falla("No se recibieron productos")
        ' Every product must name the folio of a guest in house; nothing is kept otherwise.
        Dim folios As New List(Of Huesped)
        For Each producto In productos
            Dim h As Huesped = PorFolio(Texto(producto("FolioID")))
            If h Is Nothing Then Return Falla("El folio " & Texto(producto("FolioID")) & " no existe")
            If Not folios.Contains(h) Then folios.Add(h)
        Next
        For Each h In folios
            h.Cargos.Add(cuerpo.DeepClone())
        Next
        Return Respuesta.Json(200, New JsonObject From {{"Status", "success"}})
    End Function

    ' Test only: checks a guest into a room; the folio is the one given or a new one.
    Private Function RegistraHuesped(p As Peticion) As Respuesta
        Dim cuerpo As JsonNode = p.CuerpoJson()
        Dim cuarto As String = If(cuerpo Is Nothing, Nothing, Texto(cuerpo("RoomNumber")))
        If String.IsNullOrEmpty(cuarto) Then Return Respuesta.Json(400, New JsonObject From {{"error", "Falta RoomNumber"}})
        Dim h As New Huesped With {.Habitacion = cuarto, .FolioID = Texto(cuerpo("FolioID")), .Nombre = If(Texto(cuerpo("Name")), ""), .Apellidos = If(Texto(cuerpo("LastName")), "")}
        If String.IsNullOrEmpty(h.FolioID) Then
            h.FolioID = "F" & SiguienteFolio.ToString("00000")
            SiguienteFolio += 1
        End If
        Huespedes(cuarto) = h
        Return Respuesta.Json(200, FolioEnJson(h))
    End Function

    ' Test only: what the PMS keeps for a folio.
    Private Function LeeFolio(p As Peticion) As Respuesta
        Dim h As Huesped = PorFolio(p.Consulta("FolioID"))
        If h Is Nothing Then Return Respuesta.Json(404, New JsonObject From {{"error", "No existe el folio " & p.Consulta("FolioID")}})
        Return Respuesta.Json(200, FolioEnJson(h))
    End Function

    Private Function FolioEnJson(h As Huesped) As JsonObject
        Return New JsonObject From {{"FolioID", h.FolioID}, {"Cargos", h.Cargos.DeepClone()}}
    End Function
End Module
