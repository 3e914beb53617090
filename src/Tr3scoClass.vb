' Talks to a remote ordering service over HTTPS to get a payment QR for a table, cancel or update
' that table's payment order, read back the payments made, and get a QR for closing the check. The
' constructor loads the base address, branch, credentials and app key from the parameter list, so
' it must run before any call. Each public method builds a JSON body as text, sends it through
' EjecutaPOST, and then checks the shared ErrorADomicilio field before parsing the reply. Replies
' are checked in a fixed order: transport error, then missing Response, then a ReturnMessage other
' than "OK", then missing Data. Failures are written to the error log instead of being thrown.
Imports System.Xml.XPath
Imports System.Net
Imports System.IO
Imports System.Globalization
Imports Newtonsoft.Json

Public Class Tr3scoClass
    ''' <summary>
    ''' Default address, replaced in the constructor by the configured value.
    ''' </summary>
    Private BaseUrl As String = "https://sandbox-manager.adomicil.io"

    ''' <summary>
    ''' EjecutaPOST sets this on each call, and empty means the last request got a reply. Callers
    ''' read it right after their own POST, so one instance must not serve overlapping calls.
    ''' </summary>
    Private ErrorADomicilio As String = ""


    Private LosParametros As New List(Of BLL.Parametros)

    Private branchId As String = ""
    Private usuario As String = ""
    Private pass As String = ""
    Private appKey As String = ""

    Public Sub New()
        Dim losParams As New BLL.Parametros()
        LosParametros = losParams.ListaDeParametros

        ' Each setting is read by its numeric parameter key and trimmed, so stray spaces in the
        ' stored value do not reach the URL or the Authorization header.
        BaseUrl = losParams(481).Trim
        branchId = losParams(485).Trim
        usuario = losParams(482).Trim
        pass = losParams(483).Trim
        appKey = losParams(484).Trim
    End Sub

    Public Function GenereaQRPago(idMesa As Integer, total As Double, propina As Double) As String
        Dim resp As String = ""
        ' Numbers use the invariant culture, so a total of 12.5 is sent as 12.5 even where the
        ' local decimal separator is a comma. branchId is inserted without quotes, so it has to
        ' hold a numeric value for the body to be valid JSON.
        Dim cuerpo = "{""BranchId"" : " & branchId & ",""OrderId"" : " & idMesa & ",""Total"" : " & total.ToString(CultureInfo.InvariantCulture) & ",""Tip"" : " & propina.ToString(CultureInfo.InvariantCulture) & "} "
        Dim metodo = "/Order/OrderExternalWS/GetPaymentQr"

        Dim respuesta = EjecutaPOST(metodo, cuerpo)

        If ErrorADomicilio.Length > 0 Then
            resp = "Error llamando a adomicil.io " & ErrorADomicilio
            BLL.LogErrores.EscribeError(resp, "O")
            Return resp
        End If

        ' The reply is parsed without a target type and then read late-bound by property name.
        Dim jsonResp = JsonConvert.DeserializeObject(respuesta)

        If jsonResp("Response") Is Nothing Then
            resp = "Error llamando a adomicil.io " & ErrorADomicilio
            BLL.LogErrores.EscribeError(resp, "O")
            Return resp
        End If


        If jsonResp("Response")("ReturnMessage") <> "OK" Then
            resp = "Error llamando a adomicil.io " & jsonResp("Response")("ReturnMessage")
            BLL.LogErrores.EscribeError(resp, "O")
            Return resp
        End If

        If jsonResp("Data") Is Nothing Then
            BLL.LogErrores.EscribeError("Error llamando a adomicil.io Data vacío ", "O")
            ' resp is still empty here, so the caller gets an empty string instead of an error
            ' text.
            Return resp
        End If

        resp = jsonResp("Data")("Qr")("Uri")

        ' The prefix is 22 characters long, so for a Uri of "data:image/png;base64,AAAA" this
        ' keeps only "AAAA", the raw base64 image.
        resp = resp.Substring(resp.IndexOf("data:image/png;base64,") + 22)
        Return resp
    End Function

    ''' <summary>
    ''' Failures are only logged, and the caller gets no result back.
    ''' </summary>
    Public Sub CancelaOperacion(idmesa As Integer)
        Dim cuerpo = "{""BranchId"" : " & branchId & ",""OrderId"" : " & idmesa & "}"
        Dim metodo = "/Order/OrderExternalWS/CancelPaymentOrder"
        Dim respuesta = EjecutaPOST(metodo, cuerpo)
        If ErrorADomicilio.Length > 0 Then
            BLL.LogErrores.EscribeError("Error llamando a adomicil.io " & ErrorADomicilio, "O")
            Exit Sub
        End If

        Dim jsonResp = JsonConvert.DeserializeObject(respuesta)

        If jsonResp("Response") Is Nothing Then
            BLL.LogErrores.EscribeError("Error llamando a adomicil.io " & ErrorADomicilio, "O")
            Exit Sub
        End If

        If jsonResp("Response")("ReturnMessage") <> "OK" Then
            BLL.LogErrores.EscribeError("Error llamando a adomicil.io " & jsonResp("Response")("ReturnMessage"), "O")
            Exit Sub
        End If

    End Sub

    Public Sub ActualizaSaldo(idmesa As Integer)
        Dim wSaldoMonto As Double = 0
        Dim wSaldoPropina As Double = 0

        Dim ds As CyravanDataSet.PagoPendienteDataTableDataTable

        Dim taPagoPendiente As New CyravanDataSetTableAdapters.PagoPendienteTableAdapter()

        ' If no row comes back or SaldoMonto is null, both amounts stay 0 and the service is
        ' updated with a zero balance. SaldoPropina is read only when SaldoMonto is present.
        ds = taPagoPendiente.GetData(idmesa)
        If ds.Rows.Count > 0 Then
            If Not IsDBNull(ds.Rows(0)("SaldoMonto")) Then
                wSaldoMonto = CDbl(ds.Rows(0)("SaldoMonto"))
                wSaldoPropina = CDbl(ds.Rows(0)("SaldoPropina"))
            End If
        End If


        Dim cuerpo = "{""BranchId"" : " & branchId & ",""OrderId"" : " & idmesa & ",""Total"" : " & wSaldoMonto.ToString(CultureInfo.InvariantCulture) & ",""Tip"" : " & wSaldoPropina.ToString(CultureInfo.InvariantCulture) & "} "

        Dim metodo = "/Order/OrderExternalWS/UpdatePaymentOrder"

        Dim respuesta = EjecutaPOST(metodo, cuerpo)

        If ErrorADomicilio.Length > 0 Then
            BLL.LogErrores.EscribeError("Error llamando a adomicil.io " & ErrorADomicilio, "O")
            Exit Sub
        End If

        Dim jsonResp = JsonConvert.DeserializeObject(respuesta)

        If jsonResp("Response") Is Nothing Then
            BLL.LogErrores.EscribeError("Error llamando a adomicil.io " & ErrorADomicilio, "O")
            Exit Sub
        End If


        If jsonResp("Response")("ReturnMessage") <> "OK" Then
            BLL.LogErrores.EscribeError("Error llamando a adomicil.io " & jsonResp("Response")("ReturnMessage"), "O")
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' The table comes back empty on any failure, so an empty result looks the same as a table with
    ''' no payments.
    ''' </summary>
    Public Function LeePagos(idmesa As Integer) As CyravanDataSet.PagosDataTable
        Dim tablaPagos As New CyravanDataSet.PagosDataTable()

        Dim cuerpo = "{""BranchId"" : " & branchId & ",""OrderId"" : " & idmesa & "} "
        Dim metodo = "/Order/OrderExternalWS/GetPaymentList"
        Dim respuesta = EjecutaPOST(metodo, cuerpo)

        If ErrorADomicilio.Length > 0 Then
            BLL.LogErrores.EscribeError("Error llamando a adomicil.io " & ErrorADomicilio, "O")
            Return tablaPagos
        End If

        Dim jsonResp = JsonConvert.DeserializeObject(respuesta)

        If jsonResp("Response") Is Nothing Then
            BLL.LogErrores.EscribeError("Error llamando a adomicil.io " & ErrorADomicilio, "O")
            Return tablaPagos
        End If

        If jsonResp("Response")("ReturnMessage") <> "OK" Then
            BLL.LogErrores.EscribeError("Error llamando a adomicil.io " & jsonResp("Response")("ReturnMessage"), "O")
            Return tablaPagos
        End If

        If jsonResp("Data") Is Nothing Then
            BLL.LogErrores.EscribeError("Error llamando a adomicil.io Data vacío ", "O")
            Return tablaPagos
        End If

        If jsonResp("Data")("PaymentList") Is Nothing Then
            BLL.LogErrores.EscribeError("Error llamando a adomicil.io PaymentList vacío ", "O")
            Return tablaPagos
        End If

        ' One Pagos row is built per element of PaymentList, in the order the service returns
        ' them.
        For Each elPago In jsonResp("Data")("PaymentList")
            Dim pago As CyravanDataSet.PagosRow
            pago = tablaPagos.NewPagosRow

            With pago
                .IdMesa = idmesa
                ' Payments read from the service carry no local payment-method id, so 0 is stored.
                .IdFPago = 0
                .Monto = CDec(elPago("Amount"))
                .Propina = CDec(elPago("Tip"))
                ' Reference is cut to its first 10 characters, so "ABCDEFGHIJKL" becomes
                ' "ABCDEFGHIJ".
                .OperacionTarjeta = Left(CStr(elPago("Reference")), 10)
            End With

            tablaPagos.AddPagosRow(pago)

        Next

        Return tablaPagos
    End Function

    Public Function GeneraQRAcumulaPuntos(idmesa As Integer, totalDeLaMesa As Double, numCheque As Integer) As String
        Dim resp As String = ""
        ' Unlike the payment QR, this body carries the check number and always sends a tip of 0.
        Dim cuerpo = "{""BranchId"" : " & branchId & ",""OrderId"" : " & idmesa & ",""OrderPOSNumber"" : " + numCheque.ToString + ",""Total"" : " & totalDeLaMesa.ToString(CultureInfo.InvariantCulture) & ",""Tip"" : 0} "
        Dim metodo = "/Order/OrderExternalWS/GetCloseQr"

        Dim respuesta = EjecutaPOST(metodo, cuerpo)

        If ErrorADomicilio.Length > 0 Then
            resp = "Error llamando a adomicil.io " & ErrorADomicilio
            BLL.LogErrores.EscribeError(resp, "O")
            Return resp
        End If

        Dim jsonResp = JsonConvert.DeserializeObject(respuesta)

        If jsonResp("Response") Is Nothing Then
            resp = "Error llamando a adomicil.io " & ErrorADomicilio
            BLL.LogErrores.EscribeError(resp, "O")
            Return resp
        End If


        If jsonResp("Response")("ReturnMessage") <> "OK" Then
            resp = "Error llamando a adomicil.io " & jsonResp("Response")("ReturnMessage")
            BLL.LogErrores.EscribeError(resp, "O")

            Return resp
        End If

        ' When Data is missing, the empty resp is returned after logging.
        If jsonResp("Data") Is Nothing Then
            BLL.LogErrores.EscribeError("Error llamando a adomicil.io Data vacío ", "O")
        Else
            resp = jsonResp("Data")("Qr")("Uri")

            resp = resp.Substring(resp.IndexOf("data:image/png;base64,") + 22)
        End If

        Return resp
    End Function

    ''' <summary>
    ''' Returns the raw reply body, or an empty string when the request fails. The reason for a
    ''' failure is left in ErrorADomicilio for the caller to check.
    ''' </summary>
    Private Function EjecutaPOST(ByVal metodo As String, ByVal Cuerpo As String) As String
        Dim url As String = BaseUrl & metodo
        ' This setting is static on ServicePointManager, so it applies to the whole process and
        ' not only to this request.
        ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12

        Dim web As HttpWebRequest
        Dim wr As HttpWebResponse = Nothing

        Dim texto As String

        web = CType(HttpWebRequest.Create(New Uri(url)), HttpWebRequest)
        web.Method = "POST"
        web.ContentType = "application/json"
        web.KeepAlive = True
        web.Accept = "*/*"

        ' Basic authentication joins user "u" and password "p" as "u:p", encodes that as UTF-8 and
        ' then as base64 for the header.
        Dim info As Byte() = Text.Encoding.UTF8.GetBytes(usuario & ":" & pass)
        Dim b64info As String = System.Convert.ToBase64String(info)

        web.Headers.Add("X-App", appKey)
        web.Headers.Add("Authorization", "Basic " & b64info)

        texto = ""
        ' Each call reports only its own failure.
        ErrorADomicilio = ""

        Try

            ' The body has to be fully written and the stream closed before GetResponse is called.
            Using writer = New StreamWriter(web.GetRequestStream())
                writer.Write(Cuerpo)
            End Using

            wr = CType(web.GetResponse(), HttpWebResponse)

            texto = (New StreamReader(wr.GetResponseStream())).ReadToEnd
            wr.Close()

        Catch ex As System.Net.WebException
            ' GetResponse also throws WebException for HTTP error statuses, so the caller sees the
            ' message together with an empty body.
            ErrorADomicilio = ex.Message
        Catch ex As Exception
            Console.WriteLine(ex.Message)
            ' Other exceptions are echoed to the console and stored as JSON-like text. Any
            ' non-empty value makes the callers stop before parsing.
            ErrorADomicilio = "{ ""rerror"" : ""1"", ""serrormessage"" : """ & ex.Message & """}"
        End Try
        Return texto
    End Function

End Class
