Imports System.Data.SqlClient
Imports System.Globalization
Imports System.IO
Imports System.Net
Imports System.Runtime.Serialization.Json
Imports System.Text
Imports System.Xml

''' <summary>J02, J12, J27, J33: the jobs that reach outside services, against the outside-services stand-in
''' (http://127.0.0.1:8091: Zavia, adomicil.io, MercadoPago, the version file) and OlaPago's webhook table.</summary>
Public Class ServiciosExternosTests
    ''' <summary>
    ''' Base address of the outside-services server. Externo appends every route to it, and the
    ''' Zavia and adomicil.io parameters set below point the service at paths under it, so one reset
    ''' clears all four services.
    ''' </summary>
    Const Externos As String = "http://127.0.0.1:8091"
    ''' <summary>
    ''' This connection goes to a separate database that holds the OlaPago webhook table. Only
    ''' SqlParametros uses it; everything else goes through Sql.
    ''' </summary>
    Const ConexionParametros As String = "Data Source=127.0.0.1,1433;Initial Catalog=CyravanParametros;User ID=drarator;Password=drarator"
    ' This class's waiter: TraeMesasActivas of this waiter polls only the tables these tests make.
    Const Mesero As Integer = 25850
    ' MercadoPago: the collector (401), its token (402) and the store the register names (405).
    Const Colector As String = "7712345"
    Const Token As String = "TEST-7712345-token"
    ''' <summary>
    ''' This name does two jobs. It is the store created at MercadoPago in the QR test, and it is
    ''' also stored in parameter 405, so both must match for the close to find its store.
    ''' </summary>
    Const Sucursal As String = "SucursalPruebas"
    ''' <summary>
    ''' This branch number goes in every adomicil.io payment body, in parameter 485, and in the
    ''' order lookup of the QR test. The service only matches a payment when all three agree.
    ''' </summary>
    Const RamaADomicilio As Integer = 77

    ''' <summary>Each test starts with the stand-in forgetting everything, and with none of this waiter's tables
    ''' left open or closed by an earlier run (they would be polled again).</summary>
    Public Sub New()
        ' xUnit builds a new instance for each Fact, so this reset runs before every test. No
        ' folio, payment, version or order left by another test can be seen.
        Externo("/pruebas/reinicia", "{}")
        ' The waiter is inserted only when missing, so the constructor can run again and again on
        ' the same database. Its password is encrypted with the FraseEmpleados passphrase.
        If CInt(Sql("SELECT COUNT(*) FROM Empleados WHERE IdEmpleado = @p0", Mesero)) = 0 Then
            Sql("INSERT INTO Empleados(IdEmpleado, NumEmpleado, PassEncriptado, Nombre, Apellidos, IdPerfil) VALUES(@p0, @p0, EncryptByPassPhrase(@p1, CONVERT(varchar(50), '0000')), 'Mesero', 'Servicios Externos', 1)", Mesero, FraseEmpleados)
        End If
        ' This moves leftover open (0) and closed (1) tables of this waiter to status 4.
        ' TraeMesasActivas then skips them and does not settle them again against a provider.
        Sql("UPDATE Mesas SET StatusMesa = 4 WHERE IdEmpleado = @p0 AND StatusMesa IN (0,1)", Mesero)
    End Sub

    ''' <summary>Calls the outside-services stand-in (POST when there is a body) and gives its JSON answer as XML
    ''' (JsonReaderWriterFactory: arrays hold "item" elements); Nothing when it answers 404.</summary>
    Private Function Externo(Ruta As String, Optional Cuerpo As String = Nothing) As XElement
        ' Each call gets a new WebClient, so the Content-Type header set for a POST never carries
        ' over to a later GET.
        Using Cliente As New WebClient()
            Cliente.Encoding = Encoding.UTF8
            Dim Texto As String
            Try
                If Cuerpo Is Nothing Then
                    ' With no body the call is a GET, which the tests use to read what the outside
                    ' services recorded.
                    Texto = Cliente.DownloadString(Externos & Ruta)
                Else
                    ' The header is set only for POSTs. Without it the server could not read the
                    ' body as JSON.
                    Cliente.Headers("Content-Type") = "application/json"
                    Texto = Cliente.UploadString(Externos & Ruta, Cuerpo)
                End If
            Catch ex As WebException When ex.Response IsNot Nothing AndAlso CType(ex.Response, HttpWebResponse).StatusCode = HttpStatusCode.NotFound
                Return Nothing
            End Try
            ' The JSON reader turns objects into child elements named by their keys, with no
            ' namespace, and arrays into "item" children. Max quotas keep long answers from being
            ' refused.
            Using Lector = JsonReaderWriterFactory.CreateJsonReader(Encoding.UTF8.GetBytes(Texto), XmlDictionaryReaderQuotas.Max)
                Return XElement.Load(Lector)
            End Using
        End Using
    End Function

    ''' <summary>
    ''' JSON numbers arrive as element text such as "320.5". The invariant culture parses the dot as
    ''' a decimal point whatever the machine's culture is.
    ''' </summary>
    Private Function Numero(e As XElement) As Decimal
        Return Decimal.Parse(e.Value, CultureInfo.InvariantCulture)
    End Function

    ''' <summary>Sets parameters (id, value, id, value…) and returns what they held, for RestauraParametros.</summary>
    Private Function CambiaParametros(ParamArray Valores() As Object) As Dictionary(Of Integer, Object)
        Dim Antes As New Dictionary(Of Integer, Object)
        ' Valores is read in pairs: id at i, new value at i + 1. For example, (470, "S", 471, url)
        ' updates two rows and records two old values.
        For i = 0 To Valores.Length - 1 Step 2
            ' The old value is read before the update so that RestauraParametros can put it back.
            Antes(CInt(Valores(i))) = Sql("SELECT Valor FROM Parametros WHERE IdParametro = @p0", Valores(i))
            ' CStr stores every new value as text, so an Integer such as RamaADomicilio is written
            ' as its digits.
            Sql("UPDATE Parametros SET Valor = @p1 WHERE IdParametro = @p0", Valores(i), CStr(Valores(i + 1)))
        Next
        ' Each caller keeps this dictionary and passes it to RestauraParametros in a Finally
        ' block.
        Return Antes
    End Function

    Private Sub RestauraParametros(Antes As Dictionary(Of Integer, Object))
        For Each p In Antes
            ' This runs from Finally blocks, so parameters are put back even when an assertion
            ' throws partway through a test.
            Sql("UPDATE Parametros SET Valor = @p1 WHERE IdParametro = @p0", p.Key, p.Value)
        Next
    End Sub

    ''' <summary>A payment method of its own (the code a provider's parameter names); returns its IdFPago.</summary>
    Private Function FormaDePago(Codigo As String) As Integer
        ' Deleting by code first lets a run that failed before its cleanup be repeated without
        ' duplicate payment methods.
        Sql("DELETE FROM FPagos WHERE CodFPago = @p0", Codigo)
        ' SCOPE_IDENTITY returns the new row's id in the same batch. CInt turns it into the
        ' IdFPago that the Pagos assertions compare against.
        Return CInt(Sql("INSERT INTO FPagos(CodFPago, NombreFPago, EsEfectivo, EsTarjeta, Inactivo) VALUES(@p0, @p1, 0, 0, 0); SELECT SCOPE_IDENTITY()", Codigo, "Pruebas " & Codigo))
    End Function

    ''' <summary>A product (group family A), created once.</summary>
    Private Function Producto() As Integer
        ' The product is found by its fixed code, so the group and product are created on the
        ' first run only and reused after that.
        Dim Id = Sql("SELECT IdProducto FROM Productos WHERE CodigoProducto = 'PRUEXT'")
        If Id IsNot Nothing Then Return CInt(Id)
        Dim IdGrupo = CInt(Sql("INSERT INTO GrupoProductos(CodigoGrupo, NomGrupo, Familia) VALUES('PRUEXT', 'Pruebas externos', 'A'); SELECT SCOPE_IDENTITY()"))
        ' The catalog price of 100 does not matter to the tests, because Comanda always passes its
        ' own price.
        Return CInt(Sql("INSERT INTO Productos(CodigoProducto, NomProducto, Precio, Iva, IdGrupo) VALUES('PRUEXT', 'Platillo de prueba', 100, 0.16, @p0); SELECT SCOPE_IDENTITY()", IdGrupo))
    End Function

    Private Sub Comanda(IdMesa As Integer, Cantidad As Integer, Precio As Decimal)
        ' Monto is Cantidad × Precio. For example, the Zavia test adds 2 × 100 = 200 and 1 × 50 =
        ' 50, which totals the 250 of its closed table.
        Sql("INSERT INTO Comandas(IdMesa, NumComanda, IdProducto, Cantidad, Precio, Descuento, Monto, IVA, IdEmpleado, QueHizo, AQueHora) VALUES(@p0, 1, @p1, @p2, @p3, 0, @p4, 0, @p5, 1, GETDATE())",
            IdMesa, Producto(), Cantidad, Precio, Cantidad * Precio, Mesero)
    End Sub

    ''' <summary>A table of this waiter already closed (status 1, cheque printed) with that total and tip.</summary>
    Private Function MesaCerrada(Total As Decimal, Optional Propina As Decimal = 0) As Integer
        ' The table name is "EXT" plus eight GUID hex digits, so it is distinct on every run.
        ' NumCheque is always 900, which the Zavia test expects as PosReference and in the
        ' partial-payment line.
        Return CInt(Sql("INSERT INTO Mesas(NumCheque, FechaDelDia, Mesa, FechaHora, Personas, IdEmpleado, Total, Descuento, IVA, Propina, StatusMesa, NumFactura, VieneDel, IdCaja, IdCajero, IdDescuento, IdCliente, CambioAMesa, QuienAutoriza, IdPrecioEspecial) " &
                        "VALUES(900, GETDATE(), @p0, GETDATE(), 2, @p1, @p2, 0, 0, @p3, 1, 0, 0, 1, @p1, 0, 0, '', 0, 0); SELECT SCOPE_IDENTITY()",
                        "EXT" & Guid.NewGuid().ToString("N").Substring(0, 8), Mesero, Total, Propina))
    End Function

    ''' <summary>The entry of a table in TraeMesasActivas of this waiter (which polls the payment providers).</summary>
    Private Function EnLaLista(Lista As XElement, IdMesa As Integer) As XElement
        ' Single throws when the table is missing or listed twice, so a table the poll lost fails
        ' the test instead of passing silently.
        Return Lista.Elements(W + "Mesas").Select(Function(m) m.Element(W + "EstaMesa")).Single(Function(m) CInt(m.Element(W + "IdMesa").Value) = IdMesa)
    End Function

    Private Function StatusMesa(IdMesa As Integer) As Integer
        Return CInt(Sql("SELECT StatusMesa FROM Mesas WHERE IdMesa = @p0", IdMesa))
    End Function

    Private Function Unico() As String
        ' The last nine digits of the tick count, zero-padded to nine characters, give references
        ' that differ between runs. For example, ticks ending in 000123456 give "000123456".
        Return (DateTime.Now.Ticks Mod 1000000000L).ToString("000000000")
    End Function

    ' ---- J02 ----

    <Fact>
    Public Sub TraeParametros_AvisaNuevaVersionSoloSiLaPublicadaEsMayor()
        ' Each call reads the parameters again. Parameter 0 must stay "3.03" throughout, and
        ' parameter -1 is the flag the test returns.
        Dim Bandera = Function() As String
                          Dim r = Llama("TraeParametros")
                          Dim Ps = r.Elements(W + "Parametros").Select(Function(p) p.Element(W + "Parametro"))
                          Assert.Equal("3.03", Ps.Single(Function(p) p.Element(W + "IdParametro").Value = "0").Element(W + "Valor").Value)
                          Return Ps.Single(Function(p) p.Element(W + "IdParametro").Value = "-1").Element(W + "Valor").Value
                      End Function
        Try
            ' Before any version is published, the flag is empty.
            Assert.Equal("", Bandera())
            Externo("/pruebas/version", "{""Version"":""3.04""}")
            Assert.Equal("S", Bandera())
            ' The flag is cleared again when a lower version is published. So it reacts only to a
            ' greater version, not to any version that differs.
            Externo("/pruebas/version", "{""Version"":""3.02""}")
            Assert.Equal("", Bandera())
        Finally
            ' The reset is in Finally so a failed assertion does not leave a published version for
            ' the next test.
            Externo("/pruebas/reinicia", "{}")
        End Try
    End Sub

    ' ---- J33 ----

    Private Function ParametrosZavia(Optional CodFPago As String = "") As Dictionary(Of Integer, Object)
        ' The Zavia parameters 470 to 475 are set to reach the server's Zavia path. The payment
        ' code 475 is empty unless a test needs payments recorded.
        Return CambiaParametros(470, "S", 471, Externos & "/zavia/", 472, "cyravan", 473, "secreto", 475, CodFPago)
    End Function

    <Fact>
    Public Sub ZaviaChecaHabitacionyTraeFolio_DaElFolioDelHuespedOElAvisoDelPMS()
        Dim Antes = ParametrosZavia()
        Try
            ' This registers a guest in room 1204. The server's answer carries the FolioID it
            ' assigned, which the service must return.
            Dim Huesped = Externo("/pruebas/zavia/huesped", "{""RoomNumber"":""1204"",""Name"":""Lucía"",""LastName"":""Ortega Ruiz""}")
            Dim r = Llama("ZaviaChecaHabitacionyTraeFolio", "Habitacion", "1204")
            Assert.Equal(Huesped.Element("FolioID").Value, r.Element(W + "FolioZavia").Value)
            Assert.Contains("Habitación 1204 en casa", r.Element(W + "Habitacion").Value)
            Assert.Contains("Lucía", r.Element(W + "Habitacion").Value)
            Assert.Contains("Ortega Ruiz", r.Element(W + "Habitacion").Value)

            ' A room with nobody in house: no folio, and the PMS's own message.
            r = Llama("ZaviaChecaHabitacionyTraeFolio", "Habitacion", "1205")
            ' The folio element may be absent when the room has no guest, so a missing element
            ' counts as empty.
            Assert.Equal("", If(r.Element(W + "FolioZavia")?.Value, ""))
            Assert.Equal("La habitación 1205 no tiene huésped registrado", r.Element(W + "Habitacion").Value)
        Finally
            RestauraParametros(Antes)
        End Try
    End Sub

    <Fact>
    Public Sub ZaviaCargoHabitacion_CargaElChequeAlFolioYRegistraElPago()
        ' The payment method is created before the parameters, so that parameter 475 names a code
        ' that already exists.
        Dim IdFPago = FormaDePago("PRZAVIA")
        Dim Antes = ParametrosZavia("PRZAVIA")
        Try
            Dim Folio = Externo("/pruebas/zavia/huesped", "{""RoomNumber"":""310"",""Name"":""Raúl"",""LastName"":""Vega""}").Element("FolioID").Value
            Dim IdMesa = MesaCerrada(250)
            Comanda(IdMesa, 2, 100)
            Comanda(IdMesa, 1, 50)

            ' The payment of 250 equals the table total of 250, so the full check is charged line
            ' by line with the 25 tip.
            Dim r = Llama("ZaviaCargoHabitacion", "FolioZavia", Folio, "IdMesa", IdMesa, "EstePago", 250.0, "EstaPropina", 25.0, "EsRefund", False)
            Assert.Equal("Cargo a la habitación exitoso !!!", r.Value)

            ' The PMS got one charge on the folio: the check's lines, each for the folio, with the tip.
            Dim Cargos = Externo("/pruebas/zavia/folio?FolioID=" & Folio).Element("Cargos").Elements("item").ToList()
            Assert.Single(Cargos)
            Dim Cargo = Cargos(0).Element("Charges")
            Assert.Equal(25D, Numero(Cargo.Element("Tip")))
            Dim Productos = Cargo.Element("Products").Elements("item").ToList()
            ' The product amounts must add up to the payment: 200 + 50 = 250.
            Assert.Equal(250D, Productos.Sum(Function(p) Numero(p.Element("Amount"))))
            Assert.All(Productos, Sub(p) Assert.Equal(Folio, p.Element("FolioID").Value))
            ' PosReference carries the check number 900 that MesaCerrada gives every table.
            Assert.All(Productos, Sub(p) Assert.Equal("900", p.Element("PosReference").Value))

            Dim Pagos = Filas("SELECT IdFPago, Monto, Propina, NumeroTarjeta FROM Pagos WHERE IdMesa = @p0", IdMesa)
            Assert.Equal(1, Pagos.Rows.Count)
            Assert.Equal(IdFPago, CInt(Pagos.Rows(0)("IdFPago")))
            Assert.Equal(250D, CDec(Pagos.Rows(0)("Monto")))
            Assert.Equal(25D, CDec(Pagos.Rows(0)("Propina")))
            ' The folio is stored in the NumeroTarjeta column of the payment.
            Assert.Equal(Folio, Pagos.Rows(0)("NumeroTarjeta"))

            ' A folio the PMS does not know: the charge is refused and no payment is recorded.
            r = Llama("ZaviaCargoHabitacion", "FolioZavia", "F99999", "IdMesa", IdMesa, "EstePago", 250.0, "EstaPropina", 0.0, "EsRefund", False)
            Assert.StartsWith("Error", r.Value)
            Assert.Contains("F99999", r.Value)
            ' The count stays at 1, so a refused charge adds no payment row.
            Assert.Equal(1, CInt(Sql("SELECT COUNT(*) FROM Pagos WHERE IdMesa = @p0", IdMesa)))
            ' No folio: nothing is charged, and that is an error too.
            r = Llama("ZaviaCargoHabitacion", "FolioZavia", "", "IdMesa", IdMesa, "EstePago", 250.0, "EstaPropina", 0.0, "EsRefund", False)
            Assert.StartsWith("Error", r.Value)
            Assert.Equal(1, CInt(Sql("SELECT COUNT(*) FROM Pagos WHERE IdMesa = @p0", IdMesa)))

            ' A partial payment goes as one line for the check, for the amount paid.
            r = Llama("ZaviaCargoHabitacion", "FolioZavia", Folio, "IdMesa", MesaCerrada(250), "EstePago", 100.0, "EstaPropina", 0.0, "EsRefund", False)
            Assert.Equal("Cargo a la habitación exitoso !!!", r.Value)
            ' Last() picks the newest charge on the folio, which is this partial one.
            Dim Parcial = Externo("/pruebas/zavia/folio?FolioID=" & Folio).Element("Cargos").Elements("item").Last().Element("Charges").Element("Products").Elements("item").Single()
            Assert.Equal("Pago parcial del cheque 900", Parcial.Element("Description").Value)
            Assert.Equal(100D, Numero(Parcial.Element("Amount")))
        Finally
            RestauraParametros(Antes)
            Sql("DELETE FROM FPagos WHERE CodFPago = 'PRZAVIA'")
        End Try
    End Sub

    ' ---- J12 ----

    <Fact>
    Public Sub TraeMesasActivas_PagaLaMesaQueMercadoPagoCobro()
        Dim IdFPago = FormaDePago("PRMP")
        ' The MercadoPago parameters 400 to 405 are set, with PRMP as the payment code used for
        ' the rows recorded.
        Dim Antes = CambiaParametros(400, "S", 401, Colector, 402, Token, 403, "30", 404, "PRMP", 405, Sucursal)
        Try
            Dim Pagada = MesaCerrada(320.5, 30)
            Dim Rechazada = MesaCerrada(99)
            ' The payment is matched to the table by its IdMesa written with eight digits. For
            ' example, IdMesa 1234 becomes "00001234".
            Dim Pago = Externo("/pruebas/mercadopago/pago", "{""external_reference"":""" & Pagada.ToString("00000000") & """,""transaction_amount"":320.5}")
            Externo("/pruebas/mercadopago/pago", "{""external_reference"":""" & Rechazada.ToString("00000000") & """,""transaction_amount"":99,""status"":""rejected""}")

            ' One poll both lists the tables and settles the paid ones. The entry's status is
            ' already "2" in this same answer.
            Dim Lista = Llama("TraeMesasActivas", "IdEmpleado", Mesero)
            Assert.Equal("2", EnLaLista(Lista, Pagada).Element(W + "StatusMesa").Value)
            Assert.Equal("Mesa pagada con MercadoPago !!!", EnLaLista(Lista, Pagada).Element(W + "MensajeEspecial").Value)
            Assert.Equal(2, StatusMesa(Pagada))
            Dim Pagos = Filas("SELECT IdFPago, Monto, Propina, OperacionTarjeta FROM Pagos WHERE IdMesa = @p0", Pagada)
            Assert.Equal(1, Pagos.Rows.Count)
            Assert.Equal(IdFPago, CInt(Pagos.Rows(0)("IdFPago")))
            Assert.Equal(320.5D, CDec(Pagos.Rows(0)("Monto")))
            Assert.Equal(30D, CDec(Pagos.Rows(0)("Propina")))
            ' OperacionTarjeta holds the last 10 characters of the provider's payment id. Right
            ' gives the whole id when it is shorter than that.
            Assert.Equal(Right(Pago.Element("id").Value, 10), Pagos.Rows(0)("OperacionTarjeta"))

            ' A rejected payment does not pay the table: it stays closed with no payment.
            Assert.Equal("1", EnLaLista(Lista, Rechazada).Element(W + "StatusMesa").Value)
            Assert.Equal(1, StatusMesa(Rechazada))
            Assert.Equal(0, CInt(Sql("SELECT COUNT(*) FROM Pagos WHERE IdMesa = @p0", Rechazada)))
        Finally
            RestauraParametros(Antes)
            Sql("DELETE FROM FPagos WHERE CodFPago = 'PRMP'")
        End Try
    End Sub

    <Fact>
    Public Sub TraeMesasActivas_SumaLosPagosDeADomicilioYSoloConElTotalPagaLaMesa()
        Dim IdFPago = FormaDePago("PRADOM")
        Dim Antes = CambiaParametros(480, "S", 481, Externos & "/adomicilio", 482, "cyravan", 483, "secreto", 484, "llave-app", 485, RamaADomicilio, 486, "PRADOM")
        Try
            Dim Pagada = MesaCerrada(250)
            Dim Parcial = MesaCerrada(120)
            Dim Sin = MesaCerrada(80)
            Dim Ref = Unico()
            ' This lambda posts an adomicil.io payment for a table, using IdMesa as the OrderId
            ' and the shared branch number.
            Dim Paga = Sub(IdMesa As Integer, Monto As String, Propina As String, Referencia As String)
                           Externo("/pruebas/adomicilio/pago", "{""BranchId"":" & RamaADomicilio & ",""OrderId"":" & IdMesa & ",""Amount"":" & Monto & ",""Tip"":" & Propina & ",""Reference"":""" & Referencia & """}")
                       End Sub
            ' 180.5 + 69.5 = 250 equals the total, so the first table is fully paid. The 100 paid
            ' on the 120 table only covers part of it.
            Paga(Pagada, "180.5", "20", "A" & Ref)
            Paga(Pagada, "69.5", "0", "B" & Ref)
            Paga(Parcial, "100", "10", "C" & Ref)

            Dim Lista = Llama("TraeMesasActivas", "IdEmpleado", Mesero)
            Assert.Equal("Mesa totalmente pagada con adomicil.io !!!", EnLaLista(Lista, Pagada).Element(W + "MensajeEspecial").Value)
            Assert.Equal(2, StatusMesa(Pagada))
            ' The rows are ordered by reference, so the "A" payment (180.5, tip 20) comes first.
            Dim Pagos = Filas("SELECT IdFPago, Monto, Propina, OperacionTarjeta FROM Pagos WHERE IdMesa = @p0 ORDER BY OperacionTarjeta", Pagada)
            Assert.Equal(2, Pagos.Rows.Count)
            Assert.Equal(IdFPago, CInt(Pagos.Rows(0)("IdFPago")))
            Assert.Equal({180.5D, 69.5D}, {CDec(Pagos.Rows(0)("Monto")), CDec(Pagos.Rows(1)("Monto"))})
            Assert.Equal(20D, CDec(Pagos.Rows(0)("Propina")))
            Assert.Equal("A" & Ref, Pagos.Rows(0)("OperacionTarjeta"))

            ' Part paid: the payment is kept, the table stays closed, and a second look does not store it twice.
            Assert.Equal("Mesa parcialmente pagada con adomicil.io !!!", EnLaLista(Lista, Parcial).Element(W + "MensajeEspecial").Value)
            Assert.Equal(1, StatusMesa(Parcial))
            ' A second poll must not store the partial payment again, so the row count is checked
            ' after it.
            Llama("TraeMesasActivas", "IdEmpleado", Mesero)
            Assert.Equal(1, StatusMesa(Parcial))
            Assert.Equal(1, CInt(Sql("SELECT COUNT(*) FROM Pagos WHERE IdMesa = @p0", Parcial)))

            ' No payment at adomicil.io: nothing changes.
            Assert.Equal("", EnLaLista(Lista, Sin).Element(W + "MensajeEspecial").Value)
            Assert.Equal(1, StatusMesa(Sin))
            Assert.Equal(0, CInt(Sql("SELECT COUNT(*) FROM Pagos WHERE IdMesa = @p0", Sin)))
        Finally
            RestauraParametros(Antes)
            Sql("DELETE FROM FPagos WHERE CodFPago = 'PRADOM'")
        End Try
    End Sub

    Private Sub SqlParametros(Texto As String, ParamArray Valores() As Object)
        Using Cnn As New SqlConnection(ConexionParametros), Cmd As New SqlCommand(Texto, Cnn)
            For i = 0 To Valores.Length - 1
                Cmd.Parameters.AddWithValue("@p" & i, Valores(i))
            Next
            Cnn.Open()
            Cmd.ExecuteNonQuery()
        End Using
    End Sub

    <Fact>
    Public Sub TraeMesasActivas_PagaLaMesaConLosPagosDelWebhookDeOlaPago()
        Dim IdFPago = FormaDePago("PROLA")
        ' A store id unique to this run keeps webhook rows left by earlier runs from matching
        ' these tables.
        Dim Tienda = "PRU" & Unico()
        Dim Antes = CambiaParametros(490, "S", 491, "COMPRUEBAS", 492, Tienda, 494, "N", 495, "PROLA")
        Try
            Dim Pagada = MesaCerrada(300)
            Dim Sin = MesaCerrada(45)
            Dim Inserta = "INSERT INTO OlaPagoWebHook(pos_store_id, pos_order_id, subtotal, tip, payment_id) VALUES(@p0, @p1, @p2, @p3, @p4)"
            ' The order id is IdMesa as text. The two rows, 275 + 25 = 300, equal the table total,
            ' so the table ends fully paid.
            SqlParametros(Inserta, Tienda, CStr(Pagada), 275D, 30D, "ola-" & Tienda & "-1")
            SqlParametros(Inserta, Tienda, CStr(Pagada), 25D, 0D, "ola-" & Tienda & "-2")
            ' The same table number at another store is not this restaurant's payment.
            SqlParametros(Inserta, "OTRA" & Tienda, CStr(Sin), 45D, 0D, "ola-otra-" & Tienda)

            Dim Lista = Llama("TraeMesasActivas", "IdEmpleado", Mesero)
            Assert.Equal("Mesa totalmente pagada con Olapago !!!", EnLaLista(Lista, Pagada).Element(W + "MensajeEspecial").Value)
            Assert.Equal(2, StatusMesa(Pagada))
            Dim Pagos = Filas("SELECT IdFPago, Monto, Propina, OperacionTarjeta FROM Pagos WHERE IdMesa = @p0 ORDER BY OperacionTarjeta", Pagada)
            Assert.Equal(2, Pagos.Rows.Count)
            Assert.Equal(IdFPago, CInt(Pagos.Rows(0)("IdFPago")))
            Assert.Equal(275D, CDec(Pagos.Rows(0)("Monto")))
            Assert.Equal(30D, CDec(Pagos.Rows(0)("Propina")))
            Assert.Equal("ola-" & Tienda & "-1", Pagos.Rows(0)("OperacionTarjeta"))

            Assert.Equal(1, StatusMesa(Sin))
            Assert.Equal(0, CInt(Sql("SELECT COUNT(*) FROM Pagos WHERE IdMesa = @p0", Sin)))
        Finally
            RestauraParametros(Antes)
            Sql("DELETE FROM FPagos WHERE CodFPago = 'PROLA'")
            ' Both stores' webhook rows are deleted, so the next run starts with an empty table
            ' for them.
            SqlParametros("DELETE FROM OlaPagoWebHook WHERE pos_store_id IN (@p0, @p1)", Tienda, "OTRA" & Tienda)
        End Try
    End Sub

    ' ---- J27 ----

    ''' <summary>Checks (report ChequeTicket, named in the PDF's file name) CUPS wrote in any user's folder under
    ''' /var/spool/cups-pdf since Desde, waiting up to 30 s for one.</summary>
    Private Function ChequesImpresosDesde(Desde As DateTime) As List(Of String)
        Dim Lista As New List(Of String)
        ' This tries up to 60 times, 500 ms apart, which is about 30 seconds, because the printed
        ' PDF appears some time after the close returns.
        For i = 1 To 60
            ' File times are compared in UTC, so Desde must be a UTC time. The search covers the
            ' whole spool tree, since each user has a folder there.
            Lista = Directory.GetFiles("/var/spool/cups-pdf", "*.pdf", SearchOption.AllDirectories).
                Where(Function(f) Path.GetFileName(f).StartsWith("ChequeTicket") AndAlso File.GetLastWriteTimeUtc(f) >= Desde).ToList()
            If Lista.Count > 0 Then Exit For
            Threading.Thread.Sleep(500)
        Next
        Return Lista
    End Function

    <Fact>
    Public Sub CierraMesa_ImprimeElChequeConLosQRDeMercadoPagoYADomicilio()
        Dim Mesa = "QR" & Unico()
        FormaDePago("PRQR")
        ' The next station id is MAX + 1, or 1 when the Estaciones table is empty.
        Dim IdEstacion = CInt(Sql("SELECT CASE WHEN MAX(IdEstacion) IS NULL THEN 1 ELSE MAX(IdEstacion) + 1 END FROM Estaciones"))
        Sql("INSERT INTO Estaciones(IdEstacion, Descripcion, IdCaja, ImpresoraCheques) VALUES(@p0, 'Pruebas QR', 1, @p1)", IdEstacion, MesaDePrueba.Cola)
        ' Mapping the table name to the new station sends this table's check to the queue named by
        ' MesaDePrueba.Cola.
        Sql("INSERT INTO EstacionesMesas(IdEstacion, Mesa) VALUES(@p0, @p1)", IdEstacion, Mesa)
        ' The store exists at MercadoPago, as the installation sets it up; the table's point of sale is made by the close.
        Externo("/mercadopago/users/" & Colector & "/stores?access_token=" & Token, "{""name"":""" & Sucursal & """}")
        ' Both providers are switched on at the same time, so a single close has to produce both
        ' QR orders.
        Dim Antes = CambiaParametros(9, "1", 105, "",
                                     400, "S", 401, Colector, 402, Token, 403, "30", 404, "PRQR", 405, Sucursal,
                                     480, "S", 481, Externos & "/adomicilio", 482, "cyravan", 483, "secreto", 484, "llave-app", 485, RamaADomicilio, 486, "PRQR")
        Try
            Dim IdMesa = CInt(Llama("NuevaMesa", "Mesa", Mesa, "Personas", 2, "IdEmpleado", Mesero, "IdCliente", 0, "IdPrecioEspecial", 0).Element(W + "IdMesa").Value)
            Comanda(IdMesa, 3, 60.25)
            ' The total of 180.75 matches the order, 3 × 60.25. The tip of 18 is set directly so
            ' adomicil.io receives it.
            Sql("UPDATE Mesas SET Total = 180.75, Propina = 18 WHERE IdMesa = @p0", IdMesa)
            ' Desde starts one second back so that a file written in the same second as the close
            ' is still counted.
            Dim Desde = DateTime.UtcNow.AddSeconds(-1)

            Dim r = Llama("CierraMesa", "IdMesa", IdMesa, "StatusMesa", 0, "NumCheque", 0, "PorPersona", False)
            Assert.Equal("", r.Element(W + "MensajeError").Value)
            Assert.Equal(1, StatusMesa(IdMesa))
            Dim NumCheque = CInt(Sql("SELECT NumCheque FROM Mesas WHERE IdMesa = @p0", IdMesa))
            Assert.True(NumCheque > 0)
            ' A successful close must leave no lock row for the table.
            Assert.Equal(0, CInt(Sql("SELECT COUNT(*) FROM MesasBloqueadas WHERE IdMesa = @p0", IdMesa)))
            Assert.NotEmpty(ChequesImpresosDesde(Desde))

            ' MercadoPago has the check as the order on the table's point of sale.
            Dim Orden = Externo("/pruebas/mercadopago/orden?external_id=" & Mesa)
            Assert.NotNull(Orden)
            Assert.Equal(IdMesa.ToString("00000000"), Orden.Element("external_reference").Value)
            Assert.Equal(180.75D, Numero(Orden.Element("total_amount")))
            Assert.Equal("Consumo del Cheque " & NumCheque, Orden.Element("items").Element("item").Element("title").Value)
            ' The order's ttl repeats parameter 403, which is "30".
            Assert.Equal("30", Orden.Element("ttl").Value)

            ' adomicil.io was asked for the payment QR of the order, with total and tip.
            Dim OrdenAD = Externo("/pruebas/adomicilio/orden?BranchId=" & RamaADomicilio & "&OrderId=" & IdMesa)
            Assert.NotNull(OrdenAD)
            Assert.Equal(180.75D, Numero(OrdenAD.Element("Total")))
            Assert.Equal(18D, Numero(OrdenAD.Element("Tip")))
            ' The answer must hold exactly one QR for the order.
            Assert.Single(OrdenAD.Element("Qrs").Elements("item"))
        Finally
            RestauraParametros(Antes)
            Sql("DELETE FROM FPagos WHERE CodFPago = 'PRQR'")
            Sql("DELETE FROM EstacionesMesas WHERE IdEstacion = @p0", IdEstacion)
            Sql("DELETE FROM Estaciones WHERE IdEstacion = @p0", IdEstacion)
        End Try
    End Sub
End Class
