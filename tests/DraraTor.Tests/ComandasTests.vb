''' <summary>Order lines of a table (J17-J22), its discount and tip (J25-J26), and the checks those jobs run first.</summary>
Public Class ComandasTests

    ' ---- Rows each test puts in first -------------------------------------------------------

    Private Shared IdEmpleado As Integer = 0

    ''' <summary>
    ''' Caches the id in the shared field, so the lookup or insert runs at most once per test run.
    ''' When no employee named Pruebas Comandas exists, one is created with the next free id, used
    ''' also as NumEmpleado, and with a password encrypted under FraseEmpleados.
    ''' </summary>
    Private Shared Function Empleado() As Integer
        If IdEmpleado <> 0 Then Return IdEmpleado
        ' Soap.Sql gives Nothing when the query returns no row, which is what the check below
        ' tests for.
        Dim Id = Soap.Sql("SELECT IdEmpleado FROM Empleados WHERE Nombre = 'Pruebas' AND Apellidos = 'Comandas'")
        If Id Is Nothing Then
            Id = CInt(Soap.Sql("SELECT COALESCE(MAX(IdEmpleado), 0) + 1 FROM Empleados"))
            Soap.Sql("INSERT INTO Empleados(IdEmpleado, NumEmpleado, PassEncriptado, Nombre, Apellidos, IdPerfil) VALUES(@p0, @p0, EncryptByPassPhrase(@p1, CONVERT(varchar(50), '0000')), 'Pruebas', 'Comandas', 1)", Id, FraseEmpleados)
        End If
        IdEmpleado = CInt(Id)
        Return IdEmpleado
    End Function

    ''' <summary>
    ''' Each call adds a new reason with the next id. For example, if the highest IdMotivo is 7, it
    ''' inserts 8 as "Motivo 8" and returns 8.
    ''' </summary>
    Private Shared Function Motivo() As Integer
        Dim Id = CInt(Soap.Sql("SELECT COALESCE(MAX(IdMotivo), 0) + 1 FROM Motivos"))
        Soap.Sql("INSERT INTO Motivos(IdMotivo, Motivo) VALUES(@p0, @p1)", Id, "Motivo " & Id)
        Return Id
    End Function

    ''' <summary>
    ''' Inserts a discount with the next free id. In these tests Tipo 1 is a fixed amount, Tipo 2 a
    ''' percentage, and Tipo 3 a free-units offer that uses Gratis and EnLaCompra.
    ''' </summary>
    Private Shared Function Descuento(Tipo As Integer, Cuanto As Decimal, Optional Gratis As Integer = 0, Optional EnLaCompra As Integer = 0) As Integer
        Dim Id = CInt(Soap.Sql("SELECT COALESCE(MAX(IdDescuento), 0) + 1 FROM Descuentos"))
        Soap.Sql("INSERT INTO Descuentos(IdDescuento, CveDescuento, DescripcionDescuento, Tipo, Descuento, Gratis, EnLaCompra) VALUES(@p0, @p1, @p2, @p3, @p4, @p5, @p6)",
                 Id, "D" & Id, "Descuento " & Id, Tipo, Cuanto, Gratis, EnLaCompra)
        Return Id
    End Function

    ''' <summary>
    ''' A random 10-character code gives each test its own product, so earlier rows cannot affect
    ''' it. The tax rate 0.16 and group 1 are fixed, and SCOPE_IDENTITY returns the new identity,
    ''' converted with CInt.
    ''' </summary>
    Private Shared Function Producto(Precio As Decimal, Optional ElMasCaro As Boolean = False) As Integer
        Dim Codigo = "PC" & Guid.NewGuid().ToString("N").Substring(0, 10)
        Return CInt(Soap.Sql("INSERT INTO Productos(CodigoProducto, NomProducto, Precio, Iva, IdGrupo, ElMasCaro) VALUES(@p0, @p1, @p2, 0.16, 1, @p3); SELECT SCOPE_IDENTITY()",
                             Codigo, "Producto " & Codigo, Precio, ElMasCaro))
    End Function

    ''' <summary>Opens a table over SOAP; the first 7 characters of its name are unique.</summary>
    Private Shared Function AbreMesa(Optional ByRef Nombre As String = Nothing) As Integer
        ' "C" plus 6 hex characters makes the 7-character name. It is returned ByRef so that tests
        ' can find the tables SeparaCuentas creates as the name plus ".02", ".03" and so on.
        Nombre = "C" & Guid.NewGuid().ToString("N").Substring(0, 6)
        Dim r = Soap.Llama("NuevaMesa", "Mesa", Nombre, "Personas", 2, "IdEmpleado", Empleado(), "IdCliente", 0, "IdPrecioEspecial", 0)
        Assert.Equal("", Texto(r, "MensajeError"))
        Return CInt(r.Element(W + "IdMesa").Value)
    End Function

    ''' <summary>
    ''' Wraps MeteProducto. The defaults describe an open table without a cheque, person 1 and no
    ''' modifiers. A Precio of 0 leaves the service to derive the price as Monto / Cantidad, and the
    ''' product id is sent as a string.
    ''' </summary>
    Private Shared Function Mete(IdMesa As Integer, IdProducto As Integer, Cantidad As Double, Monto As Double,
                                 Optional Persona As Integer = 1, Optional Status As Integer = 0, Optional NumCheque As Integer = 0,
                                 Optional Modificadores As String = "", Optional Precio As Double = 0) As XElement
        Return Soap.Llama("MeteProducto", "IdMesa", IdMesa, "StatusMesa", Status, "NumCheque", NumCheque, "IdProducto", CStr(IdProducto),
                          "Cantidad", Cantidad, "Precio", Precio, "Monto", Monto, "IdEmpleado", Empleado(), "Tiempo", 1, "Persona", Persona,
                          "Modificadores", Modificadores, "CodigosModificadores", "", "NuevaComanda", False)
    End Function

    ''' <summary>
    ''' Returns "" when the element is absent, so a response without MensajeError counts as success.
    ''' </summary>
    Private Shared Function Texto(r As XElement, Nombre As String) As String
        Dim e = r.Element(W + Nombre)
        Return If(e Is Nothing, "", e.Value)
    End Function

    Private Shared Function Numero(r As XElement, Nombre As String) As Integer
        Return CInt(r.Element(W + Nombre).Value)
    End Function

    Private Shared Function Mesa(IdMesa As Integer) As DataRow
        Return Soap.Filas("SELECT * FROM Mesas WHERE IdMesa = @p0", IdMesa).Rows(0)
    End Function

    ''' <summary>
    ''' Returns Nothing when the line no longer exists, which is how the tests check deletions with
    ''' Assert.Null.
    ''' </summary>
    Private Shared Function Linea(IdComanda As Integer) As DataRow
        Dim t = Soap.Filas("SELECT * FROM Comandas WHERE IdComanda = @p0", IdComanda)
        Return If(t.Rows.Count = 0, Nothing, t.Rows(0))
    End Function

    ''' <summary>
    ''' Closes the table directly in the database with the given cheque number, skipping CierraMesa
    ''' and its printing, to set up the closed-table cases.
    ''' </summary>
    Private Shared Sub Cierra(IdMesa As Integer, NumCheque As Integer)
        Soap.Sql("UPDATE Mesas SET StatusMesa = 1, NumCheque = @p1 WHERE IdMesa = @p0", IdMesa, NumCheque)
    End Sub

    ''' <summary>
    ''' Checks the table's stored Total, IVA and Descuento; the discount is expected to be 0 unless
    ''' given.
    ''' </summary>
    Private Shared Sub TotalesSon(IdMesa As Integer, Total As Decimal, IVA As Decimal, Optional Descuento As Decimal = 0)
        Dim m = Mesa(IdMesa)
        Assert.Equal(Total, CDec(m("Total")))
        Assert.Equal(IVA, CDec(m("IVA")))
        Assert.Equal(Descuento, CDec(m("Descuento")))
    End Sub

    ' ---- One test per job ---------------------------------------------------------------------

    <Fact>
    Public Sub MeteProducto_AgregaLaLineaConSuIvaYSumaLaMesa()
        Dim P = Producto(116)
        Dim IdMesa = AbreMesa()

        ' 2 units for 232 with no price given. NuevoIdMesa 0 below means the line stayed on the
        ' same table.
        Dim r = Mete(IdMesa, P, 2, 232, Modificadores:="Sin sal")
        Assert.Equal("", Texto(r, "MensajeError"))
        Assert.Equal(0, Numero(r, "NuevoIdMesa"))
        Dim c = Linea(Numero(r, "IdComanda"))
        Assert.Equal(IdMesa, CInt(c("IdMesa")))
        Assert.Equal(P, CInt(c("IdProducto")))
        Assert.Equal(2.0, CDbl(c("Cantidad")))
        Assert.Equal(116D, CDec(c("Precio")))        ' no price given: Monto / Cantidad
        Assert.Equal(32D, CDec(c("IVA")))            ' 232 - 232/1.16
        Assert.Equal(0, CInt(c("QueHizo")))
        Assert.Equal("Sin sal", CStr(c("Modificadores")))

        ' A second line before the order is sent shares the order number.
        Dim c2 = Linea(Numero(Mete(IdMesa, P, 1, 116), "IdComanda"))
        Assert.Equal(CInt(c("NumComanda")), CInt(c2("NumComanda")))
        ' 232 + 116 = 348 in total, and 32 + 16 = 48 in IVA.
        TotalesSon(IdMesa, 348, 48)
    End Sub

    <Fact>
    Public Sub MetePaquete_GuardaPrincipalEHijosYRepitePaquete_LoCopia()
        Dim Principal = Producto(150, ElMasCaro:=True)
        Dim HijoA = Producto(80)
        Dim HijoB = Producto(120)
        Dim IdMesa = AbreMesa()
        ' Builds one package entry. Every entry carries Monto 150, and the Principal flag marks
        ' which one is the package itself.
        Dim Elemento = Function(Id As Integer, Cantidad As Integer, EsPrincipal As Boolean, Mods As String) _
            New XElement(W + "Paquete", New XElement(W + "IdProducto", Id), New XElement(W + "Cantidad", Cantidad),
                         New XElement(W + "Monto", 150D), New XElement(W + "Principal", EsPrincipal),
                         New XElement(W + "Modificadores", Mods), New XElement(W + "CodigosModificadores", ""))
        ' EsteIdComanda 0 creates a new package, while an existing line id replaces that package.
        ' The principal is always sent first, followed by the children.
        Dim Paquete = Function(IdComanda As Integer, Otros As XElement()) Soap.Llama("MetePaquete",
            "EsteIdMesa", IdMesa, "EsteNumCheque", 0, "EsteStatusMesa", 0, "EsteIdComanda", IdComanda, "IdEmpleado", Empleado(),
            "Tiempo", 2, "Persona", 1, "ProductosDeUnPaquete", New XElement(W + "x", Elemento(Principal, 1, True, ""), Otros), "NuevaComanda", False)

        ' Child A: 1 unit with the "Frio" modifier. Child B: 2 units.
        Assert.Equal("", Texto(Paquete(0, {Elemento(HijoA, 1, False, "Frio"), Elemento(HijoB, 2, False, "")}), "MensajeError"))
        Dim Id1 = CInt(Soap.Sql("SELECT IdComanda FROM Comandas WHERE IdMesa = @p0 AND IdProducto = @p1", IdMesa, Principal))
        Dim p = Linea(Id1)
        Assert.Equal(120D, CDec(p("Monto")))         ' ElMasCaro: dearest child
        Assert.Equal(120D, CDec(p("Precio")))
        Assert.Equal(16.55D, CDec(p("IVA")))         ' 120 - ROUND(120/1.16, 2)
        Assert.True(CBool(p("EsPaquete")))
        Dim Hijos = Soap.Filas("SELECT IdProducto, Cantidad, Monto, Modificadores FROM Comandas WHERE IdComandaPaquete = @p0 ORDER BY IdProducto", Id1)
        Assert.Equal(2, Hijos.Rows.Count)
        ' Ordering by IdProducto puts A first, because it was created before B and got the lower
        ' identity.
        Assert.Equal(HijoA, CInt(Hijos.Rows(0)("IdProducto")))
        Assert.Equal("Frio", CStr(Hijos.Rows(0)("Modificadores")))
        Assert.Equal(2.0, CDbl(Hijos.Rows(1)("Cantidad")))
        ' The children are stored at 0, so the package's price lives only on the principal line
        ' and the table total is 120.
        Assert.Equal(0D, CDec(Hijos.Rows(1)("Monto")))
        TotalesSon(IdMesa, 120, 16.55D)

        ' Repeating the package copies the principal and both children into a new line, so the
        ' totals double to 240 and 33.10.
        Dim r = Soap.Llama("RepitePaquete", "EsteIdMesa", IdMesa, "EsteNumCheque", 0, "EsteStatusMesa", 0, "EsteIdComanda", Id1, "IdEmpleado", Empleado(), "NuevaComanda", False)
        Assert.Equal("", Texto(r, "MensajeError"))
        Dim Id2 = CInt(Soap.Sql("SELECT MAX(IdComanda) FROM Comandas WHERE IdMesa = @p0 AND IdProducto = @p1", IdMesa, Principal))
        Assert.NotEqual(Id1, Id2)
        Assert.Equal(2, CInt(Soap.Sql("SELECT COUNT(*) FROM Comandas WHERE IdComandaPaquete = @p0", Id2)))
        TotalesSon(IdMesa, 240, 33.1D)

        ' Editing replaces the first package: only child A is left, so the dearest is 80.
        Assert.Equal("", Texto(Paquete(Id1, {Elemento(HijoA, 1, False, "")}), "MensajeError"))
        Assert.Null(Linea(Id1))
        Assert.Equal(0, CInt(Soap.Sql("SELECT COUNT(*) FROM Comandas WHERE IdComandaPaquete = @p0", Id1)))
        TotalesSon(IdMesa, 200, 27.58D)              ' 16.55 + (80 - 68.97)
    End Sub

    <Fact>
    Public Sub ModificaYBorraProducto_CambianLaLineaLaRegistranYRecalculan()
        Dim P = Producto(116)
        Dim IdMot = Motivo()
        Dim IdMesa = AbreMesa()
        ' Two lines of 116 each, for persons 1 and 2.
        Dim L1 = Numero(Mete(IdMesa, P, 1, 116), "IdComanda")
        Dim L2 = Numero(Mete(IdMesa, P, 1, 116, Persona:=2), "IdComanda")

        ' The originals sent here match the stored line (1 unit, 116, time 1, person 1), so the
        ' change is accepted. The new values are 3 units for 348 with a discount of 10.
        Dim r = Soap.Llama("ModificaProducto", "IdMesa", IdMesa, "StatusMesa", 0, "NumCheque", 0, "IdComanda", L1, "IdEmpleado", Empleado(),
                           "Cantidad", 3.0, "Monto", 348.0, "Descuento", 10.0, "Tiempo", 2, "Persona", 1, "Modificadores", "Bien cocido", "CodigosModificadores", "",
                           "CantidadOriginal", 1.0, "MontoOriginal", 116.0, "TiempoOriginal", 1, "PersonaOriginal", 1,
                           "ModificadoresOriginales", "", "CodigosModificadoresOriginales", "", "QueHizo", 0, "IdMotivo", IdMot)
        Assert.Equal("", Texto(r, "MensajeError"))
        Dim c = Linea(L1)
        Assert.Equal(3.0, CDbl(c("Cantidad")))
        Assert.Equal(10D, CDec(c("Descuento")))
        Assert.Equal(48D, CDec(c("IVA")))            ' old rate 16/100 applied to 348
        Assert.Equal("Bien cocido", CStr(c("Modificadores")))
        Dim Log = Soap.Filas("SELECT QueHizo, Descuento, Monto, IdMotivo FROM CancelacionComandas WHERE IdComanda = @p0", L1)
        Assert.Equal(1, Log.Rows.Count)
        ' The change is logged once with code 10, the new discount, the amount before the change
        ' and the reason given.
        Assert.Equal(10, CInt(Log.Rows(0)("QueHizo")))
        Assert.Equal(10D, CDec(Log.Rows(0)("Descuento")))
        Assert.Equal(116D, CDec(Log.Rows(0)("Monto"))) ' logged as it was before the change
        Assert.Equal(IdMot, CInt(Log.Rows(0)("IdMotivo")))
        ' 348 + 116 = 464 and 48 + 16 = 64, with the line discount of 10 carried into the table's
        ' Descuento.
        TotalesSon(IdMesa, 464, 64, 10)

        ' Deletes the person-2 line; the deletion is logged with code 6 and the line's amount.
        r = Soap.Llama("BorraProducto", "IdMesa", IdMesa, "StatusMesa", 0, "NumCheque", 0, "IdComanda", L2, "IdEmpleado", Empleado(), "IdMotivo", IdMot,
                       "CantidadOriginal", 1.0, "MontoOriginal", 116.0, "TiempoOriginal", 1, "PersonaOriginal", 2,
                       "ModificadoresOriginales", "", "CodigosModificadoresOriginales", "", "QueHizo", 0)
        Assert.Equal("", Texto(r, "MensajeError"))
        Assert.Null(Linea(L2))
        Log = Soap.Filas("SELECT QueHizo, Monto, IdMotivo FROM CancelacionComandas WHERE IdComanda = @p0", L2)
        Assert.Equal(1, Log.Rows.Count)
        Assert.Equal(6, CInt(Log.Rows(0)("QueHizo")))
        Assert.Equal(116D, CDec(Log.Rows(0)("Monto")))
        Assert.Equal(IdMot, CInt(Log.Rows(0)("IdMotivo")))
        ' Removing 116 and 16 leaves 348 and 48, and the discount of 10 on the other line stays.
        TotalesSon(IdMesa, 348, 48, 10)
    End Sub

    <Fact>
    Public Sub CambiaProductoDeMesa_MueveLaLineaYRecalculaLasDosMesas()
        Dim P = Producto(116)
        Dim Origen = AbreMesa()
        Dim Destino = AbreMesa()
        Mete(Origen, P, 1, 116)
        ' Only this second line, 2 units for 232, is moved; the first line of 116 stays on the
        ' source table.
        Dim L = Numero(Mete(Origen, P, 2, 232), "IdComanda")

        Dim r = Soap.Llama("CambiaProductoDeMesa", "IdMesaOrigen", Origen, "StatusMesaOrigen", 0, "NumChequeOrigen", 0,
                           "IdMesaDestino", Destino, "StatusMesaDestino", 0, "NumChequeDestino", 0, "IdComanda", L, "IdEmpleado", Empleado(),
                           "CantidadOriginal", 2.0, "MontoOriginal", 232.0, "TiempoOriginal", 1, "PersonaOriginal", 1,
                           "ModificadoresOriginales", "", "CodigosModificadoresOriginales", "", "QueHizo", 0)
        Assert.Equal("", Texto(r, "MensajeError"))
        ' NuevoIdMesa reports the destination, and both tables are recalculated: the destination
        ' to 232 and 32, the source to 116 and 16.
        Assert.Equal(Destino, Numero(r, "NuevoIdMesa"))
        Assert.Equal(Destino, CInt(Linea(L)("IdMesa")))
        TotalesSon(Destino, 232, 32)
        TotalesSon(Origen, 116, 16)
    End Sub

    <Fact>
    Public Sub DivideProducto_RepartaLaLineaEntreLasPersonas()
        Dim P = Producto(100)
        Dim IdMesa = AbreMesa()
        Dim L = Numero(Mete(IdMesa, P, 1, 100, Modificadores:="Mitad"), "IdComanda")   ' IVA 13.79

        ' The people to split among are sent as a list of int elements.
        Dim r = Soap.Llama("DivideProducto", "IdMesa", IdMesa, "StatusMesa", 0, "NumCheque", 0, "IdComanda", L, "IdEmpleado", Empleado(),
                           "CantidadOriginal", 1.0, "MontoOriginal", 100.0, "TiempoOriginal", 1, "PersonaOriginal", 1,
                           "ModificadoresOriginales", "Mitad", "CodigosModificadoresOriginales", "", "QueHizo", 0,
                           "EntrePersonas", New XElement(W + "x", New XElement(W + "int", 1), New XElement(W + "int", 2), New XElement(W + "int", 3)))
        Assert.Equal("", Texto(r, "MensajeError"))
        Assert.Null(Linea(L))
        Dim Partes = Soap.Filas("SELECT Persona, Cantidad, Monto, IVA, Modificadores FROM Comandas WHERE IdMesa = @p0 ORDER BY Persona", IdMesa)
        Assert.Equal(3, Partes.Rows.Count)
        ' Each share gets 1/3 rounded to 0.33 and 100/3 = 33.33, with IVA 33.33 - 33.33/1.16 =
        ' 4.60. The last share takes 1 - 0.66 = 0.34, 100 - 66.66 = 33.34, and 13.79 - 9.20 =
        ' 4.59, so the shares add up to the original line exactly.
        Dim Esperado = {(1, 0.33, 33.33D, 4.6D), (2, 0.33, 33.33D, 4.6D), (3, 0.34, 33.34D, 4.59D)}   ' the last share takes the rest
        For i = 0 To 2
            Assert.Equal(Esperado(i).Item1, CInt(Partes.Rows(i)("Persona")))
            Assert.Equal(Esperado(i).Item2, CDbl(Partes.Rows(i)("Cantidad")), 6)
            Assert.Equal(Esperado(i).Item3, CDec(Partes.Rows(i)("Monto")))
            Assert.Equal(Esperado(i).Item4, CDec(Partes.Rows(i)("IVA")))
        Next
        ' Only the first share keeps the original modifiers.
        Assert.Equal("Mitad", CStr(Partes.Rows(0)("Modificadores")))
        Assert.Equal("", CStr(Partes.Rows(1)("Modificadores")))
        TotalesSon(IdMesa, 100, 13.79D)
    End Sub

    <Fact>
    Public Sub SeparaCuentas_MandaCadaPersonaAUnaMesaNueva()
        Dim P = Producto(116)
        Dim P100 = Producto(100)
        Dim Nombre As String = Nothing
        Dim IdMesa = AbreMesa(Nombre)
        Mete(IdMesa, P, 1, 116, Persona:=1)
        Mete(IdMesa, P, 2, 232, Persona:=2)
        Mete(IdMesa, P100, 1, 100, Persona:=3)
        ' A discount of 20 on the whole table, and one of 5 on the line of person 3.
        Dim r = Soap.Llama("MeteDescuento", "IdMesa", IdMesa, "StatusMesa", 0, "NumCheque", 0, "IdDescuento", Descuento(1, 20D), "Tipo", 1,
                           "Descuento", 20.0, "IdMotivo", Motivo(), "IdEmpleado", Empleado())
        Assert.Equal("", Texto(r, "MensajeError"))
        ' A discount of 5 is written straight onto the person-3 line, so the new table can be
        ' checked for carrying its lines' discount.
        Soap.Sql("UPDATE Comandas SET Descuento = 5 WHERE IdMesa = @p0 AND Persona = 3", IdMesa)
        Soap.Llama("MetePropina", "IdMesa", IdMesa, "StatusMesa", 0, "NumCheque", 0, "porcentajePropina", 10.0)

        ' CualPersona 0 splits off every person but the first. Each one goes to a new table named
        ' after the original, with a suffix for the person, such as ".02".
        r = Soap.Llama("SeparaCuentas", "IdMesa", IdMesa, "StatusMesa", 0, "NumCheque", 0, "IdEmpleado", Empleado(), "CualPersona", 0)
        Assert.Equal("", Texto(r, "MensajeError"))
        ' Person 2 has 232 and 32 with no discount; person 3 has 100 and 13.79 with its line
        ' discount of 5. The table-wide discount of 20 goes to neither, which is why IdDescuento
        ' is 0.
        For Each Caso In {(".02", 232D, 32D, 0D), (".03", 100D, 13.79D, 5D)}
            Dim Nueva = Soap.Filas("SELECT IdMesa, Total, IVA, StatusMesa, Descuento, IdDescuento, Propina FROM Mesas WHERE Mesa = @p0", Nombre & Caso.Item1)
            Assert.Equal(1, Nueva.Rows.Count)
            Assert.Equal(Caso.Item2, CDec(Nueva.Rows(0)("Total")))
            Assert.Equal(Caso.Item3, CDec(Nueva.Rows(0)("IVA")))
            ' Its discount is its lines'.
            Assert.Equal(Caso.Item4, CDec(Nueva.Rows(0)("Descuento")))
            Assert.Equal(0, CInt(Nueva.Rows(0)("IdDescuento")))
            ' The tip stays on the original table only.
            Assert.Equal(0D, CDec(Nueva.Rows(0)("Propina")))
            Assert.Equal(0, CInt(Nueva.Rows(0)("StatusMesa")))
            ' The lines moved to a new table are renumbered as person 1.
            Assert.Equal(1, CInt(Soap.Sql("SELECT MIN(Persona) FROM Comandas WHERE IdMesa = @p0", Nueva.Rows(0)("IdMesa"))))
        Next
        ' The original keeps only the person-1 line of 116 and 16, and its number of people drops
        ' to 1.
        TotalesSon(IdMesa, 116, 16)
        Assert.Equal(1, CInt(Mesa(IdMesa)("Personas")))
    End Sub

    <Fact>
    Public Sub MeteDescuento_PorcentajeOMontoBajaElTotalYLoRegistra()
        Dim P = Producto(116)
        Dim IdMot = Motivo()
        ' Each case gives the type, the value, the expected discount, the total and the IVA. For
        ' 10 percent of 116: 11.6 off, total 104.4, IVA 104.4 - 104.4/1.16 = 14.4. For a fixed 20:
        ' total 96, IVA 96 - 82.7586 = 13.2414.
        For Each Caso In {(2, 10D, 11.6D, 104.4D, 14.4D), (1, 20D, 20D, 96D, 13.2414D)}
            Dim IdDesc = Descuento(Caso.Item1, Caso.Item2)
            Dim IdMesa = AbreMesa()
            Mete(IdMesa, P, 1, 116)
            Dim r = Soap.Llama("MeteDescuento", "IdMesa", IdMesa, "StatusMesa", 0, "NumCheque", 0, "IdDescuento", IdDesc, "Tipo", Caso.Item1,
                               "Descuento", CDbl(Caso.Item2), "IdMotivo", IdMot, "IdEmpleado", Empleado())
            Assert.Equal("", Texto(r, "MensajeError"))
            Assert.Equal(IdMesa, Numero(r, "IdMesa"))
            Assert.Equal(0, Numero(r, "NuevoIdMesa"))
            TotalesSon(IdMesa, Caso.Item4, Caso.Item5, Caso.Item3)   ' IVA rebuilt at the table's rate
            Assert.Equal(IdDesc, CInt(Mesa(IdMesa)("IdDescuento")))
            Assert.Equal(Empleado(), CInt(Mesa(IdMesa)("QuienAutoriza")))
            Dim Log = Soap.Filas("SELECT Descuento, IdProducto, IdMotivo FROM CancelacionComandas WHERE IdMesa = @p0 AND QueHizo = 10", IdMesa)
            Assert.NotEmpty(Log.Rows)
            For Each Fila As DataRow In Log.Rows
                Assert.Equal(Caso.Item3, CDec(Fila("Descuento")))
                ' In these log rows, the IdProducto column holds the discount id rather than a
                ' product.
                Assert.Equal(IdDesc, CInt(Fila("IdProducto")))
                Assert.Equal(IdMot, CInt(Fila("IdMotivo")))
            Next
        Next
    End Sub

    <Fact>
    Public Sub MetePropina_EsElPorcentajeDelTotal()
        Dim P = Producto(116)
        Dim IdMesa = AbreMesa()
        ' 3 units for 348; a 10 percent tip is 34.8, and it leaves the Total and the IVA
        ' unchanged.
        Mete(IdMesa, P, 3, 348)
        Dim r = Soap.Llama("MetePropina", "IdMesa", IdMesa, "StatusMesa", 0, "NumCheque", 0, "porcentajePropina", 10.0)
        Assert.Equal("", Texto(r, "MensajeError"))
        Assert.Equal(34.8D, CDec(Mesa(IdMesa)("Propina")))
        TotalesSon(IdMesa, 348, 48)
    End Sub

    ' ---- Rules, branches and error paths ------------------------------------------------------

    <Fact>
    Public Sub MesaCerradaSinPago_CancelaElChequeYSigueEnUnaMesaNueva()
        Dim P = Producto(116)
        Dim Nombre As String = Nothing
        Dim Original = AbreMesa(Nombre)
        Mete(Original, P, 1, 116)

        ' MeteProducto: the cheque is cancelled (3) and the lines go on in a new open table.
        Cierra(Original, 901)
        ' The caller still sees the table as closed with cheque 901. The service cancels that
        ' cheque, setting status 3, and moves the lines to a new open table with the same name.
        Dim r = Mete(Original, P, 1, 116, Status:=1, NumCheque:=901)
        Assert.Equal("", Texto(r, "MensajeError"))
        Dim Nueva = Numero(r, "NuevoIdMesa")
        Assert.NotEqual(0, Nueva)
        Assert.NotEqual(Original, Nueva)
        Assert.Equal(3, CInt(Mesa(Original)("StatusMesa")))
        Assert.Equal(0, CInt(Mesa(Nueva)("StatusMesa")))
        Assert.Equal(0, CInt(Mesa(Nueva)("NumCheque")))
        Assert.Equal(Nombre, CStr(Mesa(Nueva)("Mesa")))
        Assert.Equal(Nueva, CInt(Linea(Numero(r, "IdComanda"))("IdMesa")))
        Assert.Equal(0, CInt(Soap.Sql("SELECT COUNT(*) FROM Comandas WHERE IdMesa = @p0", Original)))
        ' The new table holds both the moved line and the new one: 116 + 116 = 232, and 16 + 16 =
        ' 32.
        TotalesSon(Nueva, 232, 32)

        ' BorraProducto on a closed table: the totals recalculated are those of the replacement.
        Cierra(Nueva, 902)
        ' Deleting one of the two lines on the closed replacement creates a third table, which
        ' holds what is left: 116 and 16.
        r = Soap.Llama("BorraProducto", "IdMesa", Nueva, "StatusMesa", 1, "NumCheque", 902, "IdComanda", Numero(r, "IdComanda"), "IdEmpleado", Empleado(), "IdMotivo", 0,
                       "CantidadOriginal", 1.0, "MontoOriginal", 116.0, "TiempoOriginal", 1, "PersonaOriginal", 1,
                       "ModificadoresOriginales", "", "CodigosModificadoresOriginales", "", "QueHizo", 0)
        Assert.Equal("", Texto(r, "MensajeError"))
        Dim Tercera = Numero(r, "NuevoIdMesa")
        Assert.NotEqual(0, Tercera)
        TotalesSon(Tercera, 116, 16)

        ' SeparaCuentas on a closed table: person 2 is split off the replacement.
        Mete(Tercera, P, 2, 232, Persona:=2)
        Cierra(Tercera, 903)
        ' Splitting off person 2 from the closed third table creates a fourth table with person
        ' 1's 116. Person 2's 232 goes to the table named with the ".02" suffix.
        r = Soap.Llama("SeparaCuentas", "IdMesa", Tercera, "StatusMesa", 1, "NumCheque", 903, "IdEmpleado", Empleado(), "CualPersona", 2)
        Assert.Equal("", Texto(r, "MensajeError"))
        Dim Cuarta = Numero(r, "NuevoIdMesa")
        Assert.NotEqual(0, Cuarta)
        TotalesSon(Cuarta, 116, 16)
        Assert.Equal(232D, CDec(Soap.Sql("SELECT Total FROM Mesas WHERE Mesa = @p0", Nombre & ".02")))
    End Sub

    <Fact>
    Public Sub ModificaProducto_RechazaLaLineaQueCambioOtraTerminal()
        Dim P = Producto(116)
        Dim IdMesa = AbreMesa()
        Dim L = Numero(Mete(IdMesa, P, 1, 116), "IdComanda")

        ' The line was changed by another terminal: the caller's originals no longer match.
        Dim r = Soap.Llama("ModificaProducto", "IdMesa", IdMesa, "StatusMesa", 0, "NumCheque", 0, "IdComanda", L, "IdEmpleado", Empleado(),
                           "Cantidad", 5.0, "Monto", 580.0, "Descuento", 0.0, "Tiempo", 1, "Persona", 1, "Modificadores", "", "CodigosModificadores", "",
                           "CantidadOriginal", 2.0, "MontoOriginal", 232.0, "TiempoOriginal", 1, "PersonaOriginal", 1,
                           "ModificadoresOriginales", "", "CodigosModificadoresOriginales", "", "QueHizo", 0, "IdMotivo", 0)
        Assert.StartsWith("Producto modificado por alguien más !!!", Texto(r, "MensajeError"))

        Assert.Equal(1.0, CDbl(Linea(L)("Cantidad")))
        TotalesSon(IdMesa, 116, 16)
    End Sub

    <Fact>
    Public Sub DatosIncompletos_SeRechazanSinTocarLaMesa()
        Dim P = Producto(116)
        Dim IdMesa = AbreMesa()
        Dim L = Numero(Mete(IdMesa, P, 1, 116), "IdComanda")

        ' IdComanda 0 stands for a line the terminal has not saved yet, so it cannot be deleted.
        Dim r = Soap.Llama("BorraProducto", "IdMesa", IdMesa, "StatusMesa", 0, "NumCheque", 0, "IdComanda", 0, "IdEmpleado", Empleado(), "IdMotivo", 0,
                           "CantidadOriginal", 1.0, "MontoOriginal", 116.0, "TiempoOriginal", 1, "PersonaOriginal", 1,
                           "ModificadoresOriginales", "", "CodigosModificadoresOriginales", "", "QueHizo", 0)
        Assert.Equal("El producto no se puede borrar porque todavía no existe en la Mesa !!!", Texto(r, "MensajeError"))
        ' A split among a single person is refused as too few people.
        r = Soap.Llama("DivideProducto", "IdMesa", IdMesa, "StatusMesa", 0, "NumCheque", 0, "IdComanda", L, "IdEmpleado", Empleado(),
                       "CantidadOriginal", 1.0, "MontoOriginal", 116.0, "TiempoOriginal", 1, "PersonaOriginal", 1,
                       "ModificadoresOriginales", "", "CodigosModificadoresOriginales", "", "QueHizo", 0,
                       "EntrePersonas", New XElement(W + "x", New XElement(W + "int", 1)))
        Assert.Equal("No se pudo dividir el producto, personas insuficientes !!!", Texto(r, "MensajeError"))
        ' The only entry is not marked Principal, so no package is found and nothing is inserted.
        r = Soap.Llama("MetePaquete", "EsteIdMesa", IdMesa, "EsteNumCheque", 0, "EsteStatusMesa", 0, "EsteIdComanda", 0, "IdEmpleado", Empleado(),
                       "Tiempo", 1, "Persona", 1, "ProductosDeUnPaquete", New XElement(W + "x",
                           New XElement(W + "Paquete", New XElement(W + "IdProducto", P), New XElement(W + "Cantidad", 1), New XElement(W + "Monto", 116),
                                        New XElement(W + "Principal", False))), "NuevaComanda", False)
        Assert.Equal("No se encontró paquete !!!", Texto(r, "MensajeError"))

        ' The highest line id is still the original and the count is still 1, so none of the three
        ' rejected calls left a row behind.
        Assert.Equal(L, CInt(Soap.Sql("SELECT MAX(IdComanda) FROM Comandas WHERE IdMesa = @p0", IdMesa)))
        Assert.Equal(1, CInt(Soap.Sql("SELECT COUNT(*) FROM Comandas WHERE IdMesa = @p0", IdMesa)))
        TotalesSon(IdMesa, 116, 16)
    End Sub

    <Fact>
    Public Sub Gratis_PonYQuitaLasUnidadesDeRegaloYRegistraLaCantidadNegativa()
        Dim P = Producto(50)
        ' A Tipo 3 discount that gives 1 unit free for every 2 bought. It is tied to the product
        ' by a DescuentosxHorario row.
        Dim IdDesc = Descuento(3, 0, Gratis:=1, EnLaCompra:=2)
        Soap.Sql("INSERT INTO DescuentosxHorario(IdProducto, IdDescuento, HoraInicial, HoraFinal, DiasActivos) VALUES(@p0, @p1, '2006-01-01 00:00', '2006-01-02 23:59', '1111111')", P, IdDesc)
        Dim FechaDelDia = Soap.Sql("SELECT Valor FROM Parametros WHERE IdParametro = 6")
        ' Parameter 6 is set to today's date in dd/MM/yyyy form for the duration of the test, and
        ' its old value is put back in Finally.
        Soap.Sql("UPDATE Parametros SET Valor = @p0 WHERE IdParametro = 6", Date.Today.ToString("dd/MM/yyyy"))
        Try
            Dim IdMesa = AbreMesa()
            ' The free units show up as separate lines with Monto 0, so this counts the gifts at
            ' each step.
            Dim Regalos = Function() Soap.Filas("SELECT Cantidad, Precio, Descuento, Monto, Modificadores FROM Comandas WHERE IdMesa = @p0 AND Monto = 0", IdMesa)

            Mete(IdMesa, P, 2, 100, Precio:=50)                  ' 2 bought: 1 free
            Dim g = Regalos()
            Assert.Equal(1, g.Rows.Count)
            Assert.Equal(1.0, CDbl(g.Rows(0)("Cantidad")))
            Assert.Equal(50D, CDec(g.Rows(0)("Descuento")))
            Assert.Contains("Descuento " & IdDesc, CStr(g.Rows(0)("Modificadores")))
            Mete(IdMesa, P, 2, 100, Precio:=50)                  ' 4 bought: 2 free
            Assert.Equal(2, Regalos().Rows.Count)

            ' A negative line takes one unit back; the gifts are recounted from the remaining
            ' quantity.
            Dim L = Numero(Mete(IdMesa, P, -1, -50, Precio:=50), "IdComanda")   ' 3 bought: 1 free
            Assert.Equal(1, Regalos().Rows.Count)
            ' 100 + 100 - 50 = 150, and the single free unit at 50 counts as the discount. The IVA
            ' is the sum of the line IVAs: 13.79 + 13.79 - 6.90 = 20.68, not 150 - 150/1.16.
            TotalesSon(IdMesa, 150, 20.68D, 50)        ' free units count as discount

            Dim Log = Soap.Filas("SELECT QueHizo, Cantidad, Monto, Motivo FROM CancelacionComandas WHERE IdComanda = @p0", L)
            Assert.Equal(1, Log.Rows.Count)
            ' The negative line is logged with code 11 and the motive "Producto en Negativo", with
            ' its negative quantity and amount.
            Assert.Equal(11, CInt(Log.Rows(0)("QueHizo")))
            Assert.Equal(-1.0, CDbl(Log.Rows(0)("Cantidad")))
            Assert.Equal(-50D, CDec(Log.Rows(0)("Monto")))
            Assert.Equal("Producto en Negativo", CStr(Log.Rows(0)("Motivo")))
        Finally
            Soap.Sql("UPDATE Parametros SET Valor = @p0 WHERE IdParametro = 6", FechaDelDia)
        End Try
    End Sub
End Class
