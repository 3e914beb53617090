''' <summary>J12-J16: the floor view, opening, editing, moving and deleting a table, and the checks they rest on.</summary>
Public Class MesasTests

    ''' <summary>Next free id of a column in this class's range (23000-23999), so reruns and other tests don't collide.</summary>
    Private Function SiguienteId(Tabla As String, Columna As String) As Integer
        ' EstacionesTests uses the same range. The two classes don't collide because each call
        ' reads the current MAX and the tests run one at a time.
        Return CInt(Sql("SELECT CASE WHEN MAX(" & Columna & ") IS NULL THEN 23000 ELSE MAX(" & Columna & ") + 1 END FROM " & Tabla & " WHERE " & Columna & " BETWEEN 23000 AND 23999"))
    End Function

    Private Function Mesero(Nombre As String) As Integer
        Dim IdEmpleado = SiguienteId("Empleados", "IdEmpleado")
        Sql("INSERT INTO Empleados(IdEmpleado, NumEmpleado, PassEncriptado, Nombre, Apellidos, IdPerfil, Inactivo) VALUES(@p0, @p0, EncryptByPassPhrase(@p2, CONVERT(varchar(50), '0000')), @p1, 'Prueba', 1, 0)", IdEmpleado, Nombre, FraseEmpleados)
        Return IdEmpleado
    End Function

    Private Function Nombre(Prefijo As String) As String
        Return Prefijo & Guid.NewGuid().ToString("N").Substring(0, 8)
    End Function

    Private Function MesaDePrueba(IdEmpleado As Integer, Personas As Integer, Optional Status As Integer = 0, Optional NumCheque As Integer = 0, Optional IdCaja As Integer = 1, Optional IdCliente As Integer = 0, Optional Total As Decimal = 0) As Integer
        Return CInt(Sql("INSERT INTO Mesas(NumCheque, FechaDelDia, Mesa, FechaHora, Personas, IdEmpleado, Total, Descuento, IVA, Propina, StatusMesa, NumFactura, VieneDel, IdCaja, IdCajero, IdDescuento, IdCliente, CambioAMesa, QuienAutoriza, IdPrecioEspecial) " &
                        "VALUES(@p0, GETDATE(), @p1, GETDATE(), @p2, @p3, @p6, 0, 0, 0, @p4, 0, 0, @p5, @p3, 0, @p7, '', 0, 0); SELECT SCOPE_IDENTITY()",
                        NumCheque, Nombre("M"), Personas, IdEmpleado, Status, IdCaja, Total, IdCliente))
    End Function

    ''' <summary>
    ''' Each call adds a new group with code 'PRU' in family 'A'. Only the product code is made
    ''' unique, and the lines set their own amounts regardless of the price 50.
    ''' </summary>
    Private Function ProductoDePrueba() As Integer
        Dim IdGrupo = CInt(Sql("INSERT INTO GrupoProductos(CodigoGrupo, NomGrupo, Familia) VALUES('PRU', 'Prueba', 'A'); SELECT SCOPE_IDENTITY()"))
        Return CInt(Sql("INSERT INTO Productos(CodigoProducto, NomProducto, Precio, Iva, IdGrupo) VALUES(@p0, 'Sopa de prueba', 50, 0.16, @p1); SELECT SCOPE_IDENTITY()", Nombre("P"), IdGrupo))
    End Function

    ''' <summary>
    ''' Quantity is 1 and both Precio and Monto take the amount, with no IVA. QueHizo sets the
    ''' line's state: these tests use 0 for a new line, 6 for a sent one and 4 for a cancelled one.
    ''' </summary>
    Private Function Linea(IdMesa As Integer, IdProducto As Integer, Monto As Decimal, QueHizo As Integer, IdEmpleado As Integer) As Integer
        Return CInt(Sql("INSERT INTO Comandas(IdMesa, NumComanda, IdProducto, Cantidad, Precio, Descuento, Monto, IVA, IdEmpleado, QueHizo, AQueHora, Modificadores, Tiempo, Persona) " &
                        "VALUES(@p0, 1, @p1, 1, @p2, 0, @p2, 0, @p3, @p4, GETDATE(), '', 1, 1); SELECT SCOPE_IDENTITY()", IdMesa, IdProducto, Monto, IdEmpleado, QueHizo))
    End Function

    ''' <summary>
    ''' Returns "" when the element is missing, so responses without MensajeError compare as
    ''' success.
    ''' </summary>
    Private Function Mensaje(r As XElement) As String
        Return If(r.Element(W + "MensajeError")?.Value, "")
    End Function

    <Fact>
    Public Sub TraeMesasActivas_AbiertasYCerradasDelMeseroODeTodos()
        Dim IdEmpleado = Mesero("Ana")
        Dim Otro = Mesero("Beto")
        ' Every address field is filled so the whole InfoCliente layout can be checked.
        Dim IdCliente = CInt(Sql("INSERT INTO Clientes(RazonSocial, Calle, Colonia, CP, Ciudad, Estado, Telefono, EntreCalle1, EntreCalle2, Nombre, Apellidos, Numero, NumeroInterior) " &
                                 "VALUES('Cliente', 'Roble', 'Centro', '01000', 'CDMX', 'CDMX', '5551234', 'Pino', 'Olmo', 'Luz', 'Mar', '12', 'B'); SELECT SCOPE_IDENTITY()"))
        ' A total of 123.456 is stored to show that the service rounds it to 123.46.
        Dim Abierta = MesaDePrueba(IdEmpleado, 3, IdCliente:=IdCliente, Total:=123.456D)
        ' Statuses 1, 2 and 4 give a closed table with cheque 77, a paid table with cheque 78 and
        ' a cancelled table. Only the open and closed ones are expected back.
        Dim Cerrada = MesaDePrueba(IdEmpleado, 2, 1, 77)
        Dim Pagada = MesaDePrueba(IdEmpleado, 2, 2, 78)
        Dim Cancelada = MesaDePrueba(IdEmpleado, 2, 4)
        Dim DelOtro = MesaDePrueba(Otro, 1)

        Dim Lista = Llama("TraeMesasActivas", "IdEmpleado", IdEmpleado).Elements(W + "Mesas").Select(Function(m) m.Element(W + "EstaMesa")).ToList()
        ' The ids are sorted so the comparison does not depend on the order the service returns.
        Assert.Equal({Abierta, Cerrada}, Lista.Select(Function(m) CInt(m.Element(W + "IdMesa").Value)).OrderBy(Function(i) i).ToArray())
        Dim a = Lista.Single(Function(m) CInt(m.Element(W + "IdMesa").Value) = Abierta)
        Assert.Equal("Ana Prueba", a.Element(W + "NombreEmpleado").Value)
        Assert.Equal(123.46, CDbl(a.Element(W + "Total")))
        Assert.Equal(3, CInt(a.Element(W + "Personas").Value))
        ' Line breaks are normalised before comparing. LF becomes CR and a doubled CR collapses,
        ' so CRLF, LF or CR separators all compare equal: "\r\n" becomes "\r\r", then "\r".
        Assert.Equal("Teléfono: 5551234" & vbCr & "Nombre: Luz Mar" & vbCr & "Dirección: Roble 12 B" & vbCr & "Entre: Pino y: Olmo" & vbCr & "Colonia: Centro CP:01000",
                     a.Element(W + "InfoCliente").Value.Replace(vbLf, vbCr).Replace(vbCr & vbCr, vbCr))
        Dim c = Lista.Single(Function(m) CInt(m.Element(W + "IdMesa").Value) = Cerrada)
        Assert.Equal(1, CInt(c.Element(W + "StatusMesa").Value))
        Assert.Equal(77, CInt(c.Element(W + "NumCheque").Value))
        ' A table without a client gets empty strings, not missing elements.
        Assert.Equal("", c.Element(W + "MensajeEspecial").Value)
        Assert.Equal("", c.Element(W + "InfoCliente").Value)

        ' IdEmpleado 0 lists every waiter's tables. Descendants is used because IdMesa sits inside
        ' each table's nested element.
        Dim Todas = Llama("TraeMesasActivas", "IdEmpleado", 0).Descendants(W + "IdMesa").Select(Function(e) CInt(e.Value)).ToList()
        Assert.Contains(Abierta, Todas)
        Assert.Contains(Cerrada, Todas)
        Assert.Contains(DelOtro, Todas)
        ' Paid and cancelled tables are left out even when all waiters are listed.
        Assert.DoesNotContain(Pagada, Todas)
        Assert.DoesNotContain(Cancelada, Todas)
    End Sub

    <Fact>
    Public Sub TraeUnaMesa_YChecaStatusDeUnaMesa()
        Dim IdEmpleado = Mesero("Caro")
        Dim IdMesa = MesaDePrueba(IdEmpleado, 5, 1, 91, Total:=250.5D)

        Dim m = Llama("TraeUnaMesa", "IdMesa", IdMesa)
        Assert.Equal(IdMesa, CInt(m.Element(W + "IdMesa").Value))
        Assert.Equal(CStr(Sql("SELECT Mesa FROM Mesas WHERE IdMesa = @p0", IdMesa)), m.Element(W + "Mesa").Value)
        Assert.Equal(5, CInt(m.Element(W + "Personas").Value))
        Assert.Equal(250.5, CDbl(m.Element(W + "Total")))
        Assert.Equal(1, CInt(m.Element(W + "StatusMesa").Value))
        Assert.Equal(91, CInt(m.Element(W + "NumCheque").Value))
        Assert.Equal("Caro Prueba", m.Element(W + "NombreEmpleado").Value)
        ' An unknown id gives a table with IdMesa 0 rather than an error.
        Assert.Equal(0, CInt(Llama("TraeUnaMesa", "IdMesa", -IdMesa).Element(W + "IdMesa").Value))

        Assert.Equal(1, CInt(Llama("ChecaStatusDeUnaMesa", "IdMesa", IdMesa).Value))
        ' The status is read from the database on each call, so a direct UPDATE shows at once.
        Sql("UPDATE Mesas SET StatusMesa = 2 WHERE IdMesa = @p0", IdMesa)
        Assert.Equal(2, CInt(Llama("ChecaStatusDeUnaMesa", "IdMesa", IdMesa).Value))
        ' A missing table gives status 0.
        Assert.Equal(0, CInt(Llama("ChecaStatusDeUnaMesa", "IdMesa", -IdMesa).Value))
    End Sub

    <Fact>
    Public Sub TraeComandasDeUnaMesa_SoloLasLineasVivas()
        Dim IdEmpleado = Mesero("Dani")
        Dim IdMesa = MesaDePrueba(IdEmpleado, 2)
        Dim IdProducto = ProductoDePrueba()
        Dim Nueva = Linea(IdMesa, IdProducto, 50, 0, IdEmpleado)
        Dim Enviada = Linea(IdMesa, IdProducto, 75.5D, 6, IdEmpleado)
        ' The cancelled line (QueHizo 4) must not appear in the list.
        Linea(IdMesa, IdProducto, 20, 4, IdEmpleado)

        Dim Lista = Llama("TraeComandasDeUnaMesa", "IdMesa", IdMesa).Elements(W + "Comandas").Select(Function(x) x.Element(W + "EstaComanda")).ToList()
        Assert.Equal({Nueva, Enviada}, Lista.Select(Function(x) CInt(x.Element(W + "IdComanda").Value)).OrderBy(Function(i) i).ToArray())
        Dim e = Lista.Single(Function(x) CInt(x.Element(W + "IdComanda").Value) = Enviada)
        Assert.Equal("Sopa de prueba", e.Element(W + "NomProducto").Value)
        Assert.Equal(75.5, CDbl(e.Element(W + "Monto")))
        Assert.Equal(6, CInt(e.Element(W + "QueHizo").Value))
        Assert.Equal(IdMesa, CInt(e.Element(W + "IdMesa").Value))
    End Sub

    <Fact>
    Public Sub NuevaMesa_AbreLaMesaConSuCajaYEstacionYRechazaRepetida()
        Dim IdEmpleado = Mesero("Eva")
        Dim Mesa = Nombre("N")
        ' A station holding the new name is created first so that NuevaMesa can return it in
        ' IdEstacion.
        Dim IdEstacion = CInt(Sql("SELECT CASE WHEN MAX(IdEstacion) IS NULL THEN 1 ELSE MAX(IdEstacion) + 1 END FROM Estaciones"))
        Sql("INSERT INTO Estaciones(IdEstacion, Descripcion, IdCaja, ImpresoraCheques) VALUES(@p0, 'Salón', 1, 'Impresora')", IdEstacion)
        Sql("INSERT INTO EstacionesMesas(IdEstacion, Mesa) VALUES(@p0, @p1)", IdEstacion, Mesa)
        ' CajaAutorizada gives this machine's register, which the new table must carry.
        Dim IdCaja = CInt(Llama("CajaAutorizada").Element(W + "IdCaja").Value)
        Assert.NotEqual(0, IdCaja)
        ' Parameter 6 holds the business day as text, and FechaDelDia must come from it rather
        ' than from the clock.
        Dim Dia = CStr(Sql("SELECT Valor FROM Parametros WHERE IdParametro = 6"))

        Dim r = Llama("NuevaMesa", "Mesa", Mesa, "Personas", 4, "IdEmpleado", IdEmpleado, "IdCliente", 0, "IdPrecioEspecial", 3)
        Assert.Equal("", Mensaje(r))
        Assert.Equal(IdEstacion, CInt(r.Element(W + "IdEstacion").Value))
        Dim Fila = Filas("SELECT Mesa, Personas, IdEmpleado, StatusMesa, NumCheque, IdCaja, IdPrecioEspecial, FechaDelDia FROM Mesas WHERE IdMesa = @p0", CInt(r.Element(W + "IdMesa").Value)).Rows(0)
        Assert.Equal(Mesa, Fila("Mesa"))
        Assert.Equal(4, CInt(Fila("Personas")))
        Assert.Equal(IdEmpleado, CInt(Fila("IdEmpleado")))
        Assert.Equal(0, CInt(Fila("StatusMesa")))
        Assert.Equal(0, CInt(Fila("NumCheque")))
        Assert.Equal(IdCaja, CInt(Fila("IdCaja")))
        Assert.Equal(3, CInt(Fila("IdPrecioEspecial")))
        ' The text is read by position: characters 0-1 as the day, 3-4 as the month and 6-9 as the
        ' year.
        Assert.Equal(New Date(CInt(Dia.Substring(6, 4)), CInt(Dia.Substring(3, 2)), CInt(Dia.Substring(0, 2))), CDate(Fila("FechaDelDia")).Date)

        ' The same name while that table is open is refused.
        r = Llama("NuevaMesa", "Mesa", Mesa, "Personas", 2, "IdEmpleado", IdEmpleado, "IdCliente", 0, "IdPrecioEspecial", 0)
        ' The refused call returns IdMesa 0 and adds no row.
        Assert.Equal("La mesa ya existe !!!", Mensaje(r))
        Assert.Equal(0, CInt(r.Element(W + "IdMesa").Value))
        Assert.Equal(1, CInt(Sql("SELECT COUNT(*) FROM Mesas WHERE Mesa = @p0", Mesa)))

        ' "ACApp" takes the next number of counter 14 as its name.
        r = Llama("NuevaMesa", "Mesa", "ACApp", "Personas", 1, "IdEmpleado", IdEmpleado, "IdCliente", 0, "IdPrecioEspecial", 0)
        Assert.Equal("", Mensaje(r))
        Assert.Equal("AC" & CInt(Sql("SELECT Valor FROM Numeros WHERE IdNumero = 14")), CStr(Sql("SELECT Mesa FROM Mesas WHERE IdMesa = @p0 AND IdCaja = @p1 AND StatusMesa = 0", CInt(r.Element(W + "IdMesa").Value), IdCaja)))
    End Sub

    <Fact>
    Public Sub SiguienteMesaADomicilioYParaLlevar_SaltanLosNombresOcupados()
        Dim IdEmpleado = Mesero("Fer")
        ' Counter 7 is read before the call. The next line renames a table to DOM(Antes+1) so that
        ' name is taken. With Antes = 40, DOM41 is busy, so the result must be DOM42 or higher,
        ' and counter 7 must end equal to that number.
        Dim Antes = CInt(Sql("SELECT Valor FROM Numeros WHERE IdNumero = 7"))
        Dim Ocupada = MesaDePrueba(IdEmpleado, 1)
        Sql("UPDATE Mesas SET Mesa = @p0 WHERE IdMesa = @p1", "DOM" & (Antes + 1), Ocupada)
        Try
            Dim Domicilio = Llama("SiguienteMesaADomicilio").Value
            Assert.Equal("DOM" & CInt(Sql("SELECT Valor FROM Numeros WHERE IdNumero = 7")), Domicilio)
            Assert.True(CInt(Domicilio.Substring(3)) >= Antes + 2)
        Finally
            ' Cancelling the table in Finally frees the DOM name for later runs even when an
            ' assertion fails.
            Sql("UPDATE Mesas SET StatusMesa = 4 WHERE IdMesa = @p0", Ocupada)
        End Try

        ' No LLE name is occupied here, so only agreement with counter 12 is checked.
        Dim Llevar = Llama("SiguienteMesaParaLlevar").Value
        Assert.Equal("LLE" & CInt(Sql("SELECT Valor FROM Numeros WHERE IdNumero = 12")), Llevar)
    End Sub

    <Fact>
    Public Sub EditaMesa_CambiaPersonasYMesero()
        Dim IdEmpleado = Mesero("Gil")
        Dim Otro = Mesero("Hugo")
        Dim IdMesa = MesaDePrueba(IdEmpleado, 2, Total:=80)

        ' StatusMesa 0 and NumCheque 0 match the row, so the change is applied to the table itself
        ' and NuevoIdMesa is 0.
        Dim r = Llama("EditaMesa", "Personas", 6, "IdEmpleado", Otro, "IdMesa", IdMesa, "StatusMesa", 0, "NumCheque", 0)
        Assert.Equal("", Mensaje(r))
        Assert.Equal(0, CInt(r.Element(W + "NuevoIdMesa").Value))
        Dim Fila = Filas("SELECT Personas, IdEmpleado, Total, StatusMesa FROM Mesas WHERE IdMesa = @p0", IdMesa).Rows(0)
        Assert.Equal(6, CInt(Fila("Personas")))
        Assert.Equal(Otro, CInt(Fila("IdEmpleado")))
        ' Editing people and waiter leaves the total untouched.
        Assert.Equal(80D, CDec(Fila("Total")))
        Assert.Equal(0, CInt(Fila("StatusMesa")))
    End Sub

    <Fact>
    Public Sub CambiaMesa_PasaLasLineasSumaPersonasYRecalcula()
        Dim IdEmpleado = Mesero("Ines")
        Dim IdProducto = ProductoDePrueba()
        Dim Origen = MesaDePrueba(IdEmpleado, 4, Total:=30)
        Dim Destino = MesaDePrueba(IdEmpleado, 2, Total:=5)
        Linea(Origen, IdProducto, 10, 0, IdEmpleado)
        Linea(Origen, IdProducto, 20, 6, IdEmpleado)
        Linea(Destino, IdProducto, 5, 6, IdEmpleado)

        ' Origin has 4 people and lines of 10 and 20, and destination has 2 people and a line of
        ' 5. The move should give the destination 4 + 2 = 6 people and a total equal to its three
        ' lines, 10 + 20 + 5 = 35.
        Dim r = Llama("CambiaMesa", "IdMesaOrigen", Origen, "StatusMesaOrigen", 0, "NumChequeOrigen", 0, "IdMesaDestino", Destino, "StatusMesaDestino", 0, "NumChequeDestino", 0, "IdEmpleado", IdEmpleado)
        Assert.Equal("", Mensaje(r))
        Assert.Equal(Destino, CInt(r.Element(W + "NuevoIdMesa").Value))

        Dim o = Filas("SELECT StatusMesa, CambioAMesa, QuienAutoriza FROM Mesas WHERE IdMesa = @p0", Origen).Rows(0)
        ' The origin is left with status 5, the destination's name in CambioAMesa and the employee
        ' in QuienAutoriza.
        Assert.Equal(5, CInt(o("StatusMesa")))
        Assert.Equal(CStr(Sql("SELECT Mesa FROM Mesas WHERE IdMesa = @p0", Destino)), o("CambioAMesa"))
        Assert.Equal(IdEmpleado, CInt(o("QuienAutoriza")))
        Dim d = Filas("SELECT Personas, Total FROM Mesas WHERE IdMesa = @p0", Destino).Rows(0)
        Assert.Equal(6, CInt(d("Personas")))
        Assert.Equal(35D, CDec(d("Total")))
        ' Both origin lines move, whether new or sent, so the origin has none left and the
        ' destination has three.
        Assert.Equal(0, CInt(Sql("SELECT COUNT(*) FROM Comandas WHERE IdMesa = @p0", Origen)))
        Assert.Equal(3, CInt(Sql("SELECT COUNT(*) FROM Comandas WHERE IdMesa = @p0", Destino)))
    End Sub

    <Fact>
    Public Sub EliminaMesa_CancelaLaMesaYCopiaSusLineas()
        Dim IdEmpleado = Mesero("Juan")
        ' The table gets a register of its own so the Caja and IdCaja copied into the cancellation
        ' rows can be checked.
        Dim IdCaja = SiguienteId("Cajas", "IdCaja")
        Sql("INSERT INTO Cajas(IdCaja, Descripcion, IdPrecioEspecial, ImpresoraCheques) VALUES(@p0, @p1, 0, 'Impresora')", IdCaja, "Caja " & IdCaja)
        Dim IdMotivo = SiguienteId("Motivos", "IdMotivo")
        Sql("INSERT INTO Motivos(IdMotivo, Motivo) VALUES(@p0, 'Cliente se fue')", IdMotivo)
        Dim IdProducto = ProductoDePrueba()
        Dim IdMesa = MesaDePrueba(IdEmpleado, 2, IdCaja:=IdCaja, Total:=30)
        Dim Nueva = Linea(IdMesa, IdProducto, 10, 0, IdEmpleado)
        Dim Enviada = Linea(IdMesa, IdProducto, 20, 6, IdEmpleado)

        Dim r = Llama("EliminaMesa", "IdMesa", IdMesa, "StatusMesa", 0, "NumCheque", 0, "IdMotivo", IdMotivo, "IdEmpleado", IdEmpleado)
        Assert.Equal("", Mensaje(r))
        ' The table becomes status 4 with the cancelling employee as QuienAutoriza.
        Assert.Equal("4|" & IdEmpleado, CStr(Sql("SELECT CAST(StatusMesa AS varchar(5)) + '|' + CAST(QuienAutoriza AS varchar(10)) FROM Mesas WHERE IdMesa = @p0", IdMesa)))
        Assert.Equal(0, CInt(Sql("SELECT COUNT(*) FROM Comandas WHERE IdMesa = @p0 AND QueHizo <> 4", IdMesa)))
        ' Ordered by IdComanda, row 0 is the new line, since it was inserted first and has the
        ' lower identity.
        Dim Copia = Filas("SELECT IdComanda, QueHizo, Monto, IdCaja, Caja, IdMotivo, Motivo, ComandaImpresa, Quien, NomProducto FROM CancelacionComandas WHERE IdMesa = @p0 ORDER BY IdComanda", IdMesa)
        Assert.Equal(2, Copia.Rows.Count)
        Assert.Equal(Nueva, CInt(Copia.Rows(0)("IdComanda")))
        ' ComandaImpresa is false for the unsent line (QueHizo 0) and true for the sent one
        ' (QueHizo 6).
        Assert.False(CBool(Copia.Rows(0)("ComandaImpresa")))
        Assert.True(CBool(Copia.Rows(1)("ComandaImpresa")))
        Assert.Equal(20D, CDec(Copia.Rows(1)("Monto")))
        For Each f As DataRow In Copia.Rows
            Assert.Equal(4, CInt(f("QueHizo")))
            Assert.Equal(IdCaja, CInt(f("IdCaja")))
            Assert.Equal("Caja " & IdCaja, f("Caja"))
            Assert.Equal(IdMotivo, CInt(f("IdMotivo")))
            Assert.Equal("Cliente se fue", f("Motivo"))
            ' Quien is surname then first name, the reverse of NombreEmpleado's "Ana Prueba".
            Assert.Equal("Prueba Juan", f("Quien"))
            Assert.Equal("Sopa de prueba", f("NomProducto"))
        Next
    End Sub

    ''' <summary>ChecaMismoEstatusMesa: a status or cheque that no longer matches, a missing table and a locked table are refused, and nothing changes.</summary>
    <Fact>
    Public Sub ChecaMismoEstatusMesa_RechazaLoQueYaNoCoincideYLaMesaBloqueada()
        Dim IdEmpleado = Mesero("Kim")
        Dim Abierta = MesaDePrueba(IdEmpleado, 2)
        Dim Cerrada = MesaDePrueba(IdEmpleado, 2, 1, 501)

        ' The terminal saw the open table as closed.
        Dim r = Llama("EditaMesa", "Personas", 9, "IdEmpleado", IdEmpleado, "IdMesa", Abierta, "StatusMesa", 1, "NumCheque", 0)
        Assert.Equal("Mesa modificada por alguien más !!!", Mensaje(r))
        ' Another cheque number on a closed table.
        r = Llama("CambiaMesa", "IdMesaOrigen", Abierta, "StatusMesaOrigen", 0, "NumChequeOrigen", 0, "IdMesaDestino", Cerrada, "StatusMesaDestino", 1, "NumChequeDestino", 500, "IdEmpleado", IdEmpleado)
        Assert.Equal("Mesa modificada por alguien más !!!", Mensaje(r))
        ' No IdMesa.
        r = Llama("EliminaMesa", "IdMesa", 0, "StatusMesa", 0, "NumCheque", 0, "IdMotivo", 0, "IdEmpleado", IdEmpleado)
        Assert.NotEqual("", Mensaje(r))
        ' A table locked by a payment in progress.
        Sql("INSERT INTO MesasBloqueadas(IdMesa, IdCaja, IdEmpleado) VALUES(@p0, 1, @p1)", Abierta, IdEmpleado)
        Try
            r = Llama("EliminaMesa", "IdMesa", Abierta, "StatusMesa", 0, "NumCheque", 0, "IdMotivo", 0, "IdEmpleado", IdEmpleado)
            Assert.Equal("Mesa bloqueada intente más tarde !!!", Mensaje(r))
        Finally
            Sql("DELETE FROM MesasBloqueadas WHERE IdMesa = @p0", Abierta)
        End Try

        ' None of the refused calls changed anything. Personas is still 2, not the 9 that
        ' EditaMesa sent.
        Assert.Equal("0|2", CStr(Sql("SELECT CAST(StatusMesa AS varchar(5)) + '|' + CAST(Personas AS varchar(5)) FROM Mesas WHERE IdMesa = @p0", Abierta)))
        Assert.Equal("1|501", CStr(Sql("SELECT CAST(StatusMesa AS varchar(5)) + '|' + CAST(NumCheque AS varchar(10)) FROM Mesas WHERE IdMesa = @p0", Cerrada)))
    End Sub

    ''' <summary>A closed table without payments has its cheque cancelled and the change goes to the reopened copy; a table with a payment is refused.</summary>
    <Fact>
    Public Sub MesaCerrada_SeReabreYMesaPagada_SeRechaza()
        Dim IdEmpleado = Mesero("Lalo")
        Dim IdProducto = ProductoDePrueba()
        Dim Cerrada = MesaDePrueba(IdEmpleado, 2, 1, 601, Total:=10)
        Dim IdComanda = Linea(Cerrada, IdProducto, 10, 6, IdEmpleado)

        ' Status 1 and cheque 601 match the row. The closed table becomes status 3 and keeps its
        ' cheque and 2 people. An open copy with cheque 0 and 3 people receives the edit and the
        ' table's line.
        Dim r = Llama("EditaMesa", "Personas", 3, "IdEmpleado", IdEmpleado, "IdMesa", Cerrada, "StatusMesa", 1, "NumCheque", 601)
        Assert.Equal("", Mensaje(r))
        Dim Copia = CInt(r.Element(W + "NuevoIdMesa").Value)
        Assert.NotEqual(0, Copia)
        Assert.NotEqual(Cerrada, Copia)
        Assert.Equal("3|601|2", CStr(Sql("SELECT CAST(StatusMesa AS varchar(5)) + '|' + CAST(NumCheque AS varchar(10)) + '|' + CAST(Personas AS varchar(5)) FROM Mesas WHERE IdMesa = @p0", Cerrada)))
        Assert.Equal("0|0|3", CStr(Sql("SELECT CAST(StatusMesa AS varchar(5)) + '|' + CAST(NumCheque AS varchar(10)) + '|' + CAST(Personas AS varchar(5)) FROM Mesas WHERE IdMesa = @p0", Copia)))
        Assert.Equal(Copia, CInt(Sql("SELECT IdMesa FROM Comandas WHERE IdComanda = @p0", IdComanda)))

        ' Closed with a payment: refused, nothing changes.
        Dim ConPago = MesaDePrueba(IdEmpleado, 2, 1, 602, Total:=10)
        ' One payment row is enough to make a closed table non-editable.
        Sql("INSERT INTO Pagos(IdMesa, IdFPago, Monto, Propina, HoraPago) VALUES(@p0, 1, 10, 0, GETDATE())", ConPago)
        r = Llama("EditaMesa", "Personas", 3, "IdEmpleado", IdEmpleado, "IdMesa", ConPago, "StatusMesa", 1, "NumCheque", 602)
        Assert.Equal("No se puede editar la Mesa porque está cerrada y ya tiene algún pago !!!", Mensaje(r))
        ' The refused edit left status 1 and 2 people.
        Assert.Equal("1|2", CStr(Sql("SELECT CAST(StatusMesa AS varchar(5)) + '|' + CAST(Personas AS varchar(5)) FROM Mesas WHERE IdMesa = @p0", ConPago)))
    End Sub
End Class
