' Stand-in for the outside servers the back end calls (not the real services): one HttpListener on
' http://127.0.0.1:<port>/ (port from the first argument, default 8091) that answers
'   /zavia/...        the Zavia hotel PMS (Zavia.vb)
'   /adomicilio/...   adomicil.io (ADomicilio.vb)
'   /mercadopago/...  the MercadoPago API (MercadoPagoApi.vb)
'   /versiones/...    the published version file (Versiones.vb)
'   /pruebas/...      endpoints only tests use, to set up and read back what the services keep.
' Everything is kept in memory and every answer is built from it; POST /pruebas/reinicia forgets it all.
Imports System.Globalization
Imports System.IO
Imports System.Net
Imports System.Text
Imports System.Text.Encodings.Web
Imports System.Text.Json
Imports System.Text.Json.Nodes
Imports System.Threading
Imports QRCoder

Module Servidor
    ' One request at a time touches what the services keep.
    ReadOnly Candado As New Object
    ReadOnly OpcionesJson As New JsonSerializerOptions With {.Encoder = JavaScriptEncoder.UnsafeRelaxedJsonEscaping}

    Sub Main(args As String())
        Dim puerto As Integer = If(args.Length > 0, CInt(args(0)), 8091)
        Dim oyente As New HttpListener
        oyente.Prefixes.Add("http://127.0.0.1:" & puerto & "/")
        oyente.Start()
        Console.WriteLine("ServiciosExternos escuchando en http://127.0.0.1:" & puerto & "/")
        While True
            Dim contexto As HttpListenerContext = oyente.GetContext()
            ThreadPool.QueueUserWorkItem(Sub(estado) Atiende(contexto))
        End While
    End Sub

    Private Sub Atiende(contexto As HttpListenerContext)
        Dim respuesta As Respuesta
        Try
            Dim peticion As New Peticion(contexto.Request)
            SyncLock Candado
                respuesta = Enruta(peticion)
            End SyncLock
        Catch ex As Exception
            respuesta = Respuesta.Json(500, New JsonObject From {{"error", "internal_error"}, {"message", ex.Message}})
        End Try
        Try
            contexto.Response.StatusCode = respuesta.Estado
            contexto.Response.ContentType = respuesta.Tipo
            contexto.Response.ContentLength64 = respuesta.Contenido.Length
            contexto.Response.OutputStream.Write(respuesta.Contenido, 0, respuesta.Contenido.Length)
            contexto.Response.Close()
        Catch ex As Exception
            Console.WriteLine("  error al responder: " & ex.Message)
        End Try
        Console.WriteLine(Date.Now.ToString("HH:mm:ss.fff") & " " & contexto.Request.HttpMethod & " " & contexto.Request.RawUrl & " -> " & respuesta.Estado)
    End Sub

    Private Function Enruta(p As Peticion) As Respuesta
        If p.Ruta = "/pruebas/reinicia" AndAlso p.Metodo = "POST" Then
            Zavia.Reinicia()
            ADomicilio.Reinicia()
            MercadoPagoApi.Reinicia()
            Versiones.Reinicia()
            Return Respuesta.Json(200, New JsonObject From {{"reiniciado", True}})
        End If
        Dim r As Respuesta = If(If(If(Zavia.Atiende(p), ADomicilio.Atiende(p)), MercadoPagoApi.Atiende(p)), Versiones.Atiende(p))
        If r Is Nothing Then r = Respuesta.Json(404, New JsonObject From {{"error", "not_found"}, {"message", "No existe " & p.Metodo & " " & p.Ruta}})
        Return r
    End Function

    ' ---- helpers shared by the services ----

    ' The text of a JSON value: strings without quotes, numbers as written; Nothing when absent.
    Public Function Texto(nodo As JsonNode) As String
        If nodo Is Nothing Then Return Nothing
        If nodo.GetValueKind() = JsonValueKind.String Then Return nodo.GetValue(Of String)()
        Return nodo.ToJsonString()
    End Function

    ' A JSON number (or a number written as a string, invariant culture); Nothing when absent or not a number.
    Public Function Numero(nodo As JsonNode) As Decimal?
        Dim t As String = Texto(nodo)
        Dim d As Decimal
        If t IsNot Nothing AndAlso Decimal.TryParse(t, NumberStyles.Number, CultureInfo.InvariantCulture, d) Then Return d
        Return Nothing
    End Function

    Public Function AJson(nodo As JsonNode) As String
        Return nodo.ToJsonString(OpcionesJson)
    End Function

    ' A real PNG holding a QR code of the given text.
    Public Function PngQr(textoQr As String) As Byte()
        Using generador As New QRCodeGenerator()
            Using datos As QRCodeData = generador.CreateQrCode(textoQr, QRCodeGenerator.ECCLevel.M)
                Return New PngByteQRCode(datos).GetGraphic(5)
            End Using
        End Using
    End Function
End Module

Public Class Peticion
    Public Metodo As String
    Public Ruta As String
    Public Consulta As Specialized.NameValueCollection
    Public Cuerpo As String
    Public Encabezados As Specialized.NameValueCollection
    ' scheme://host:port of this server as the caller reached it, for URLs it hands out.
    Public Origen As String

    Sub New(req As HttpListenerRequest)
        Metodo = req.HttpMethod.ToUpperInvariant()
        Ruta = Uri.UnescapeDataString(req.Url.AbsolutePath)
        Consulta = req.QueryString
        Encabezados = req.Headers
        Origen = req.Url.GetLeftPart(UriPartial.Authority)
        Using lector As New StreamReader(req.InputStream, Encoding.UTF8)
            Cuerpo = lector.ReadToEnd()
        End Using
    End Sub

    ' The body as JSON; Nothing when it is empty or not valid JSON.
    Public Function CuerpoJson() As JsonNode
        Try
            Return JsonNode.Parse(Cuerpo)
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    ' The route below a prefix ("/zavia" gives "/check_room2" for "/zavia/check_room2/"), trailing "/" removed; Nothing when it does not start with it.
    Public Function Bajo(prefijo As String) As String
        If Not Ruta.StartsWith(prefijo & "/", StringComparison.Ordinal) Then Return Nothing
        Dim resto As String = Ruta.Substring(prefijo.Length).TrimEnd("/"c)
        Return If(resto = "", "/", resto)
    End Function
End Class

Public Class Respuesta
    Public Estado As Integer
    Public Tipo As String
    Public Contenido As Byte()

    Public Shared Function Json(estado As Integer, nodo As JsonNode) As Respuesta
        Return New Respuesta With {.Estado = estado, .Tipo = "application/json; charset=utf-8", .Contenido = Encoding.UTF8.GetBytes(AJson(nodo))}
    End Function

    Public Shared Function Bytes(estado As Integer, tipo As String, contenido As Byte()) As Respuesta
        Return New Respuesta With {.Estado = estado, .Tipo = tipo, .Contenido = contenido}
    End Function
End Class
