Imports System.Data.SqlClient
Imports System.Net.Mail
Imports System.Security.Cryptography
Imports System.Text
Imports System.Web
Imports DraraTor.CyravanDataSetTableAdapters
Imports Newtonsoft.Json

''' <summary>
''' Builds OlaPago checkout links carrying an AES-encrypted order payload, and turns webhook rows
''' stored in SQL Server into Pagos rows.
''' </summary>
Public Class OlaPago
    Dim companyId As String
    Dim baseURL As String
    Dim posStoreId As String
    Dim aes As Aes
    Dim payload As String

    Sub New(_companyId As String, _posStoreId As String, Optional production As Boolean = False)
        companyId = _companyId
        posStoreId = _posStoreId

        ' production selects the live host, otherwise the test host.
        baseURL = IIf(production, "https://checkout.olapago.com", "https://checkout.olapago.xyz")
    End Sub


    ''' <summary>
    ''' Only this constructor creates aes, so only instances built with a key can produce checkout
    ''' links.
    ''' </summary>
    Sub New(_companyId As String, _posStoreId As String, _encryptionKey As String, Optional production As Boolean = False)

        companyId = _companyId
        posStoreId = _posStoreId


        aes = Aes.Create()
        aes.Mode = CipherMode.ECB
        aes.KeySize = 256
        ' With KeySize 256 the key must be exactly 32 ASCII characters; any other length makes the
        ' Key setter throw.
        aes.Key = Encoding.ASCII.GetBytes(_encryptionKey)

        baseURL = IIf(production, "https://checkout.olapago.com", "https://checkout.olapago.xyz")

    End Sub

    ''' <summary>
    ''' Encrypts the payload field left by GeneraLigaQRPago, so that must run first; ASCII gives one
    ''' byte per character, so payload.Length equals the byte count.
    ''' </summary>
    Function GetCheckoutFromPayload() As String


        Dim encr As ICryptoTransform = aes.CreateEncryptor()
        Dim encrypted() As Byte = encr.TransformFinalBlock(Encoding.ASCII.GetBytes(payload), 0, payload.Length)
        encr.Dispose()

        Dim secureText = Convert.ToBase64String(encrypted)


        ' Base64 may contain +, / and =, which UrlEncode escapes so they survive the query string.
        Return (baseURL & "?company_id=" & companyId & "&pos_store_id=" & posStoreId & "&payload=" & HttpUtility.UrlEncode(secureText)).Trim
    End Function


    Function GeneraLigaQRPago(ByVal idMesa As Integer, ByVal mesa As String, ByVal total As Double, ByVal propina As Double) As String

        ' The invariant culture keeps "." as decimal separator, e.g. 1234.5 is sent as 1234.5 even
        ' under a comma-decimal culture.
        payload = "{""pos_order_id"": """ & idMesa & """," &
            """pos_store_id"": """ & posStoreId & """," &
            """amount"": " & total.ToString(System.Globalization.CultureInfo.InvariantCulture) & "," &
            """table_name"": """ & mesa & """," &
            """employee_name"": ""Cyravan""," &
            """printed_at"": """ & Now.ToUniversalTime.ToString("yyyy-MM-ddTHH:mm:ssZ") & """}"

        Return GetCheckoutFromPayload()
    End Function


    ''' <summary>
    ''' Returns any matching webhook rows as Pagos rows with IdFPago 0; on error it logs and returns
    ''' the rows read so far.
    ''' </summary>
    Function BuscaPagos(idmesa As Integer) As CyravanDataSet.PagosDataTable
        Dim losPagos As New CyravanDataSet.PagosDataTable


        Dim cn As New SqlConnection(My.Settings.CyravanParametros)
        Dim cmd As New SqlCommand
        Dim drd As SqlDataReader = Nothing
        cmd.Connection = cn

        Try
            cn.Open()
            cmd.CommandText = "SELECT * FROM OlaPagoWebHook WHERE pos_store_id = @pos_store_id AND pos_order_id = @pos_order_id "
            ' A Nothing store id is sent as NULL, which an equality comparison never matches, so
            ' no rows return.
            cmd.Parameters.AddWithValue("@pos_store_id", If(posStoreId, CObj(DBNull.Value)))
            cmd.Parameters.AddWithValue("@pos_order_id", CStr(idmesa))
            drd = cmd.ExecuteReader
            If drd.HasRows Then
                Do While drd.Read
                    Dim newRow As CyravanDataSet.PagosRow = losPagos.NewPagosRow
                    newRow.IdMesa = idmesa
                    newRow.IdFPago = 0
                    newRow.Monto = drd("subtotal")
                    newRow.Propina = drd("tip")
                    ' Left keeps at most 100 characters of the payment id.
                    newRow.OperacionTarjeta = Left(drd("payment_id"), 100)

                    losPagos.AddPagosRow(newRow)

                Loop
                drd.Close()
            End If
        Catch ex As Exception
            BLL.LogErrores.EscribeError("Error al revisar pagos de OlaPago " & ex.Message, "O")
        Finally
            If cn.State = ConnectionState.Open Then cn.Close()
        End Try

        Return losPagos
    End Function

    Sub AvisoPago(idMesa As Integer, formaDePago As String, MontoSinPropina As Double, Propina As Double, mesa As String)

        ' & binds looser than +, so total is the sum, e.g. 100 and 15 give 115.
        Dim payload As String = "{""company_id"":""" & companyId & """," &
            """currency"":""MXN""," &
            """employee_name"":""Cyravan""," &
            """payment_information"":""" & formaDePago & """," &
            """pos_order_id"":""" & idMesa & """," &
            """pos_store_id"":""" & posStoreId & """," &
            """status"":""completed""," &
            """subtotal"": " & MontoSinPropina & "," &
            """table_name"" : """ & mesa & """," &
            """tip"":" & Propina & "," &
            """total"":" & MontoSinPropina + Propina & " }"

    End Sub

End Class
