' Connects the point of sale to a hotel web service so restaurant bills can be charged to a
' guest's room. The constructor reads the service base URL and credentials from the parameter
' list. ExisteHabitacionyTraeFolio looks up a room's folio, AbreCierraFolio opens or closes a
' ticket on that folio, and CargoAHabitacion checks the payment method, sends the charge through
' EnviaCargo and then records the payment locally. Every HTTP call goes through EjecutaMetodo,
' which returns the response body and leaves error text in the shared ResultadoZavia field for
' callers to show.
Imports System.Net
Imports System.IO
Imports Newtonsoft.Json
Imports DraraTor.CyravanDataSetTableAdapters

Public Class ZaviaClass
    ''' <summary>
    ''' Habitacion carries the text shown to the user (guest details or an error), and FolioZavia
    ''' the folio found, or empty when none was.
    ''' </summary>
    Public Structure RespuestaZavia
        Dim Habitacion As String
        Dim FolioZavia As String
    End Structure
    Private BaseUrl As String = ""
    
    ''' <summary>
    ''' Set only by EjecutaMetodo when a call fails, while that call returns an empty string, so
    ''' callers read it to explain the failure.
    ''' </summary>
    Private ResultadoZavia As String = ""
    Private UsuarioZavia As String = ""
    Private PasswordZavia As String = ""
    Private misParametros As BLL.Parametros
    Dim param As List(Of BLL.Parametros)

    Public Sub New()

        misParametros = New BLL.Parametros
        param = misParametros.ListaDeParametros
        ' The base URL and credentials are read from the parameter list by position.
        BaseUrl = misParametros(471)
        UsuarioZavia = misParametros(472)
        PasswordZavia = misParametros(473)

        If BaseUrl.Substring(BaseUrl.Length - 1, 1) <> "/" Then
            BaseUrl &= "/"
        End If
    End Sub

    Public Function ExisteHabitacionyTraeFolio(ByVal Habitacion As String) As RespuestaZavia
        Dim resp As RespuestaZavia
        resp.FolioZavia = ""
        ' The extra query text starts with "&" because EjecutaMetodo appends it after the
        ' credentials, e.g. "?UserName=u&UserPassword=p&RoomNumber=101".
        Dim Respuesta As String = EjecutaMetodo(BaseUrl & "check_room2/", "&RoomNumber=" & Habitacion, "", "GET")
        Dim ResultadoAPI As Object = Nothing
        Try
            ResultadoAPI = JsonConvert.DeserializeObject(Respuesta)
        Catch ex As Exception
            ResultadoAPI = Nothing
            resp.Habitacion = "Error: al revisar la habitación " & Chr(13) & Chr(10) & Respuesta
            Return resp
        End Try
        ' This default message is returned when the reply has no Status, such as after a failed
        ' call whose error text sits in ResultadoZavia.
        resp.Habitacion = "Error: al revisar la habitación " & Chr(13) & Chr(10) & ResultadoZavia
        If Not ResultadoAPI Is Nothing AndAlso ResultadoAPI("Status") IsNot Nothing Then
            ' Only a Status of "success" counts as the room being occupied; name and surname are
            ' added only if present.
            If ResultadoAPI("Status") = "success" Then
                If ResultadoAPI("FolioID") IsNot Nothing Then
                    resp.FolioZavia = ResultadoAPI("FolioID")
                End If
                resp.Habitacion = "Habitación " & Habitacion & " en casa, huesped: " & Chr(13) & Chr(10) & "Nombre: "
                If ResultadoAPI("Name") IsNot Nothing Then
                    resp.Habitacion &= ResultadoAPI("Name")
                End If
                resp.Habitacion &= Chr(13) & Chr(10) & "Apellidos:"
                If ResultadoAPI("LastName") IsNot Nothing Then
                    resp.Habitacion &= ResultadoAPI("LastName")
                End If
            Else
                resp.Habitacion = "Error: La habitación " & Habitacion & " no se encuentra en casa o no existe"
                ' A Message from the service replaces the generic text, so its wording reaches the
                ' user.
                If ResultadoAPI("Message") IsNot Nothing Then
                    resp.Habitacion = ResultadoAPI("Message")
                End If
            End If

        End If

        Return resp

    End Function

    ''' <summary>
    ''' Folio is ByRef: when empty it is looked up by room and written back, so the caller can reuse
    ''' it on the next call.
    ''' </summary>
    Public Function AbreCierraFolio(ByVal Habitacion As String, ByVal AbreOCierra As String, ByRef Folio As String) As RespuestaZavia
        Dim resp As RespuestaZavia
        If Folio.Length = 0 Then
            resp = ExisteHabitacionyTraeFolio(Habitacion)
            ' If no folio was found, the lookup's message is returned and no ticket request is
            ' sent.
            If resp.FolioZavia.Length = 0 Then
                Return resp
            End If
            Folio = resp.FolioZavia
        End If

        ' The body is built by concatenation, so the folio goes into the JSON as is.
        Dim Parametros As String = "{  ""FolioID"":  """ & Folio & """, ""Reference"": ""1"" }"
        Dim respuesta As String = ""
        ' "A" opens the ticket; any other value closes it.
        If AbreOCierra = "A" Then
            respuesta = EjecutaMetodo(BaseUrl & "openticket", "", Parametros, "PUT")

        Else
            respuesta = EjecutaMetodo(BaseUrl & "closeticket", "", Parametros, "PUT")

        End If
        Dim ResultadoAPI As Object = Nothing
        Try
            ResultadoAPI = JsonConvert.DeserializeObject(respuesta)
        Catch ex As Exception
            ResultadoAPI = Nothing
            resp.Habitacion = "Error: al revisar la habitación " & Chr(13) & Chr(10) & respuesta
            Return resp
        End Try
        ' A missing or non-success Status gives the same failure message, so the service's own
        ' error text is not shown here.
        If ResultadoAPI IsNot Nothing AndAlso ResultadoAPI("Status") IsNot Nothing Then
            If ResultadoAPI("Status") = "success" Then
                resp.Habitacion = "Se avisó con éxito al Front Desk !!!"
            Else
                resp.Habitacion = "Error: No se pudo avisar al Front Desk !!!"
            End If
        Else
            resp.Habitacion = "Error: No se pudo avisar al Front Desk !!!"
        End If
        Return resp
    End Function

    ''' <summary>
    ''' An empty folio returns the failure text and nothing is sent.
    ''' </summary>
    Public Function EnviaCargo(ByVal Folio As String, ByVal IdMesa As Integer, ByVal EstePago As Double, ByVal EstaPropina As Double, ByVal EsRefund As Boolean) As String
        ' The message starts with "Error" because CargoAHabitacion detects failure by looking for
        ' that word.
        Dim res As String = "Error: no se pudo efectuar el Cargo a la habitación !!!"
        If Folio.Length = 0 Then
            Return res
        End If
        Dim Parametros As String = "{ ""Charges"" : {"
        ' A refund uses the same body with the top key "Refunds" instead of "Charges".
        If EsRefund = True Then
            Parametros = "{ ""Refunds"" : {"
        End If

        Dim AMesas As New CyravanDataSetTableAdapters.MesasTableAdapter
        Dim TMesas As New CyravanDataSet.MesasDataTable
        Dim RMesa As CyravanDataSet.MesasRow = Nothing
        AMesas.FillByUnaMesa(TMesas, IdMesa)

        ' The table row supplies the check number and total, so a missing table stops the request.
        If TMesas.Rows.Count = 0 Then
            Return "Error: Hubo un problema al recuperar la Mesa"
        End If
        RMesa = TMesas.Rows(0)

        Parametros &= " ""Tip"": """ & EstaPropina & """, ""Courtesy"": ""0"", ""Products"": ["
        ' When the payment differs from the table total, one line is sent for the amount paid;
        ' e.g. paying 150 on a 400 bill sends Amount "150" described as a partial payment of the
        ' check.
        If EstePago <> RMesa.Total Then
            Parametros &= "{""Code"": """ & RMesa.NumCheque & """, ""Concept"": ""AyB"", ""Description"": ""Pago parcial del cheque " & RMesa.NumCheque & """, ""UserCode"": """", ""PosReference"": """ & RMesa.NumCheque & """, ""CurrencyCode"": ""MXN"", ""Amount"": """ & EstePago & """, ""Discount"": ""0"", ""FolioID"": """ & Folio & """ }"
        Else
            Dim AProductos As New CyravanDataSetTableAdapters.ComandasTableAdapter
            Dim dtProductos As New CyravanDataSet.ComandasDataTable

            ' For a full payment, each product row becomes one line with its own amount.
            AProductos.FillBySumaProductos(dtProductos, IdMesa)

            Dim Detalle As String = ""
            Dim ClaveAO As String = "A"

            For Each row As CyravanDataSet.ComandasRow In dtProductos.Rows
                If Detalle.Length > 0 Then
                    Detalle &= ", "
                End If
                With row
                    If IsDBNull(.Item("ABO")) = False Then
                        ' The ABO value "O" is sent as concept "M"; other values go as they are.
                        If .Item("ABO") = "O" Then
                            ClaveAO = "M"
                        Else
                            ClaveAO = .Item("ABO")
                        End If
                    End If
                    ' The description goes through JsonConvert.ToString so quotes in modifier text
                    ' stay valid JSON.
                    Detalle &= "{""Code"": """ & .IdProducto & """, ""Concept"": """ & ClaveAO & """, ""Description"": " & JsonConvert.ToString(.Modificadores) & ", ""UserCode"": """", ""PosReference"": """ & RMesa.NumCheque & """, ""CurrencyCode"": ""MXN"", ""Amount"": """ & .Monto & """, ""Discount"": ""0"", ""FolioID"": """ & Folio & """ }"
                End With
            Next
            Parametros &= Detalle
        End If
        ' Closes the product array, the Charges or Refunds object and the outer object.
        Parametros &= "] } }"

        Dim respuesta As String = EjecutaMetodo(BaseUrl & "smartNet/", "", Parametros, "PUT")
        Dim ResultadoAPI As Object = Nothing
        Try
            ResultadoAPI = JsonConvert.DeserializeObject(respuesta)
        Catch ex As Exception
            ResultadoAPI = Nothing
            res = "Error: no se pudo efectuar el Cargo a la habitación !!!" & Chr(13) & Chr(10) & respuesta
            Return res
        End Try
        ' Kept as the result when the reply has no Status, appending the error text EjecutaMetodo
        ' left in ResultadoZavia.
        res = "Error: no se pudo efectuar el Cargo a la habitación !!!" & Chr(13) & Chr(10) & ResultadoZavia
        If Not ResultadoAPI Is Nothing AndAlso ResultadoAPI("Status") IsNot Nothing Then
            If ResultadoAPI("Status") = "success" Then
                res = "Cargo a la habitación exitoso !!!"
            Else
                res = "Error: no se pudo efectuar el Cargo a la habitación !!!"
                If ResultadoAPI("Message") IsNot Nothing Then
                    res &= Chr(13) & Chr(10) & ResultadoAPI("Message")
                End If
            End If
        End If
        Return res
    End Function

    Public Function CargoAHabitacion(ByVal FolioZavia As String, ByVal IdMesa As Integer, ByVal EstePago As Double, ByVal EstaPropina As Double, ByVal EsRefund As Boolean) As String
        Dim res As String = ""
        ' The configured payment method code must exist both as a parameter and as a row in FPagos
        ' before anything is sent.
        If misParametros(475).Length = 0 Then
            res = "No existe la forma de pago de cargo a habitación Zavia !!!"
            Return res
        End If

        Dim AFP As New CyravanDataSetTableAdapters.FPagosTableAdapter
        Dim fp As New CyravanDataSet.FPagosDataTable
        AFP.FillByCodFPago(fp, misParametros(475))
        If fp.Rows.Count = 0 Then
            res = "No existe la forma de pago de cargo a habitación Zavia !!!"
            Return res
        End If

        res = EnviaCargo(FolioZavia, IdMesa, EstePago, EstaPropina, EsRefund)
        ' Only a successful charge is recorded, since every failure message contains "Error".
        If res.Contains("Error") Then
            Return res
        End If

        Dim pa As New CyravanDataSetTableAdapters.PagosTableAdapter
        Dim LaMesa As New BLL.Mesas

        Dim sinMesa As String = ""
        Dim sinIdMesa As Integer = 0
        Dim IdPrecioEspecial As Integer = 0
        ' The cash register comes from TraeCaja; the ByRef arguments are passed only to satisfy
        ' its signature.
        Dim IdCaja As Integer = LaMesa.TraeCaja(sinMesa, sinIdMesa, IdPrecioEspecial)

        ' The payment row stores the folio, so a local payment exists only after the service
        ' accepted the charge.
        pa.Insert(IdMesa, fp.Rows(0)("IdFPago"), EstePago, EstaPropina, Now, Nothing, EstePago, 0, 0, Nothing, FolioZavia, Nothing, Nothing, 0, 1, IdCaja)

        Return res
    End Function

    Private Function EjecutaMetodo(ByVal Llamada As String, ByVal Parametros As String, ByVal Cuerpo As String, ByVal Tipo As String) As String
        ' Credentials always go in the query string, followed by any extra query text from the
        ' caller.
        Llamada &= "?UserName=" & UsuarioZavia & "&UserPassword=" & PasswordZavia & Parametros

        ' This sets TLS 1.2 for the whole process, not just this request.
        ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12

        Dim req As HttpWebRequest = CType(WebRequest.Create(New Uri(Llamada)), HttpWebRequest)
        Dim response As HttpWebResponse = Nothing

        req.Method = Tipo
        req.ContentType = "application/json"
        req.KeepAlive = True
        req.Accept = "*/*"
        Dim respuesta As String = ""
        Try
            ' A body is written only when one is given, so GET calls send none.
            If Cuerpo.Length > 0 Then

                Using streamWriter As New StreamWriter(req.GetRequestStream())
                    streamWriter.Write(Cuerpo)
                End Using
            End If

            response = CType(req.GetResponse(), HttpWebResponse)

            Dim sr As StreamReader = New StreamReader(response.GetResponseStream())

            respuesta = sr.ReadToEnd()
            response.Close()
        Catch ex As WebException
            ' On an HTTP error the server's body is kept in ResultadoZavia; with no response, a
            ' small JSON error holding the exception message is stored instead.
            If ex.Response IsNot Nothing Then
                Dim sr As StreamReader = New StreamReader(ex.Response.GetResponseStream())
                ResultadoZavia = sr.ReadToEnd()
                ex.Response.Close()
            Else
                ResultadoZavia = "{ ""rerror"" : ""1"", ""serrormessage"" : """ & ex.Message & """}"
            End If

        Catch ex As Exception
            Console.WriteLine(ex.Message)
            ResultadoZavia = "{ ""rerror"" : ""1"", ""serrormessage"" : """ & ex.Message & """}"

        End Try

        ' Empty on any failure; callers then rely on ResultadoZavia for the reason.
        Return respuesta
    End Function
End Class
