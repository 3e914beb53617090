' Stand-in for the MercadoPago SDK 1.x (NuGet mercadopago-sdk; not the real library): SDK.AccessToken,
' Resources.Payment.Search over HTTP (GET v1/payments/search) and Common.PaymentStatus. The base URL is the web
' app's appSettings key "MercadoPagoURL", https://api.mercadopago.com/ when it is absent.
Imports System.IO
Imports System.Net
Imports System.Text
Imports Newtonsoft.Json.Linq

Namespace MercadoPago

    Public Class SDK
        Public Shared Property AccessToken As String

        Public Shared ReadOnly Property BaseUrl As String
            Get
                Dim url As String = System.Configuration.ConfigurationManager.AppSettings("MercadoPagoURL")
                If String.IsNullOrEmpty(url) Then url = "https://api.mercadopago.com/"
                If Not url.EndsWith("/") Then url &= "/"
                Return url
            End Get
        End Property
    End Class

End Namespace

Namespace MercadoPago.Common

    Public Enum PaymentStatus
        pending
        approved
        authorized
        in_process
        in_mediation
        rejected
        cancelled
        refunded
        charged_back
    End Enum

End Namespace

Namespace MercadoPago.Resources

    Public Class Payment
        Public Property Id As Long?
        Public Property Status As Common.PaymentStatus?

        ''' <summary>
        ''' GET v1/payments/search con el token y los filtros en la consulta; cada elemento de "results" da un
        ''' Payment. Una respuesta que no es 2xx da la lista vacía.
        ''' </summary>
        Public Shared Function Search(ByVal filters As Dictionary(Of String, String), Optional ByVal useCache As Boolean = False) As List(Of Payment)
            Dim url As New StringBuilder(SDK.BaseUrl & "v1/payments/search?access_token=" & Uri.EscapeDataString(If(SDK.AccessToken, "")))
            If filters IsNot Nothing Then
                For Each f As KeyValuePair(Of String, String) In filters
                    url.Append("&" & Uri.EscapeDataString(f.Key) & "=" & Uri.EscapeDataString(If(f.Value, "")))
                Next
            End If

            Dim pagos As New List(Of Payment)
            Dim peticion As HttpWebRequest = CType(WebRequest.Create(url.ToString), HttpWebRequest)
            peticion.Method = "GET"
            peticion.Accept = "application/json"
            Dim cuerpo As String
            Try
                Using respuesta As HttpWebResponse = CType(peticion.GetResponse, HttpWebResponse)
                    Using lector As New StreamReader(respuesta.GetResponseStream, Encoding.UTF8)
                        cuerpo = lector.ReadToEnd
                    End Using
                End Using
            Catch ex As WebException When ex.Response IsNot Nothing
                ex.Response.Close()
                Return pagos
            End Try

            Dim resultados As JArray = TryCast(JObject.Parse(cuerpo)("results"), JArray)
            If resultados Is Nothing Then Return pagos
            For Each r As JToken In resultados
                Dim p As New Payment
                If r("id") IsNot Nothing AndAlso r("id").Type <> JTokenType.Null Then p.Id = CLng(r("id"))
                Dim estado As Common.PaymentStatus
                If r("status") IsNot Nothing AndAlso [Enum].TryParse(CStr(r("status")), estado) Then p.Status = estado
                pagos.Add(p)
            Next
            Return pagos
        End Function
    End Class

End Namespace
