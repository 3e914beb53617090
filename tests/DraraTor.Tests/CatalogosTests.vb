Imports System.Globalization

''' <summary>J01-J09: the catalogues a terminal loads (cajas, parameters, staff, menu, special prices,
''' modifiers, payment methods, discounts, customers), and the rules the product lists rest on.</summary>
Public Class CatalogosTests

    ''' <summary>
    ''' Eight hex characters from a fresh Guid, shared by every test of the class in one run. They
    ''' are appended to codes and names so that rows made by this run can be told apart from rows
    ''' already in the database.
    ''' </summary>
    Shared ReadOnly Sufijo As String = Guid.NewGuid().ToString("N").Substring(0, 8)

    ''' <summary>Next free id of a column in this class's range (31000-31999).</summary>
    Private Function SiguienteId(Tabla As String, Columna As String) As Integer
        ' MAX ignores ids outside 31000-31999, so rows of other classes never move the result.
        ' With no rows in range it gives 31000; with 31000-31004 present it gives 31005. Tabla and
        ' Columna are pasted into the statement text, so only literal table and column names
        ' belong here.
        Return CInt(Sql("SELECT CASE WHEN MAX(" & Columna & ") IS NULL THEN 31000 ELSE MAX(" & Columna & ") + 1 END FROM " & Tabla & " WHERE " & Columna & " BETWEEN 31000 AND 31999"))
    End Function

    ''' <summary>
    ''' Reads the text of the child element Campo under e, with the element name built with W.
    ''' XElement.Element gives Nothing for a missing child, so reading Value then throws rather than
    ''' returning "".
    ''' </summary>
    Private Function V(e As XElement, Campo As String) As String
        Return e.Element(W + Campo).Value
    End Function

    ''' <summary>The items of a list result; Campo names the field that holds each item's structure.</summary>
    Private Function Lista(r As XElement, Optional Campo As String = Nothing) As List(Of XElement)
        ' With Campo Nothing, each child of r is an item. Otherwise each child's Campo element is
        ' the item, so later V calls read the fields inside that structure.
        Return r.Elements().Select(Function(e) If(Campo Is Nothing, e, e.Element(W + Campo))).ToList()
    End Function

    Private Function Busca(Items As List(Of XElement), Campo As String, Valor As Object, Optional Tipo As String = Nothing) As XElement
        ' Compares as text, so Valor may be a number: 31005 matches "31005". Tipo, when given,
        ' must also match the item's Tipo field, which separates a product from a subgroup row
        ' that carries the same IdProducto. It returns Nothing when no item matches, which the
        ' Assert.Null checks rely on.
        Return Items.FirstOrDefault(Function(e) V(e, Campo) = CStr(Valor) AndAlso (Tipo Is Nothing OrElse V(e, "Tipo") = Tipo))
    End Function

    ''' <summary>
    ''' Inserts a group at screen position 3 with colour 255 and returns its identity. Inactivo lets
    ''' a test make a group that the lists should skip.
    ''' </summary>
    Private Function Grupo(Codigo As String, Familia As String, Optional Inactivo As Boolean = False) As Integer
        ' Every day, no hours: the group's products are on the menu whatever the time.
        Return CInt(Sql("INSERT GrupoProductos(CodigoGrupo, NomGrupo, Familia, OrdenEnPantalla, Inactivo, DiasActivos, Color) VALUES(@p0, @p1, @p2, 3, @p3, '1111111', 255); SELECT SCOPE_IDENTITY()",
                        Codigo, "Grupo " & Codigo, Familia, Inactivo))
    End Function

    Private Function SubGrupo(CodigoGrupo As String) As Integer
        ' Subgroup ids come from SiguienteId rather than SCOPE_IDENTITY. The code "S" & id &
        ' Sufijo built on the next line is rebuilt the same way in MenuDePrueba, so the two must
        ' stay in step.
        Dim IdSub = SiguienteId("SubGrupoProductos", "IdSubGrupo")
        Sql("INSERT SubGrupoProductos(IdSubGrupo, CodigoSubGrupo, NomSubGrupo, CodigoGrupo) VALUES(@p0, @p1, @p2, @p3)", IdSub, "S" & IdSub & Sufijo, "Sub " & IdSub & Sufijo, CodigoGrupo)
        Return IdSub
    End Function

    Private Function Producto(IdGrupo As Integer, CodigoGrupo As String, Nombre As String, Precio As Decimal, CodigoSubGrupo As String, Optional EsPaquete As Boolean = False) As Integer
        ' Every product gets Iva 0.16 and screen order 1, and is active. CodigoProducto is "C",
        ' then the name, then Sufijo, e.g. "CSuelto" plus the suffix. A Nothing CodigoSubGrupo
        ' leaves the product outside any subgroup.
        Return CInt(Sql("INSERT Productos(CodigoProducto, NomProducto, Precio, Iva, IdGrupo, OrdenEnPantalla, Inactivo, CodigoGrupo, CodigoSubGrupo, EsPaquete) VALUES(@p0, @p1, @p2, 0.16, @p3, 1, 0, @p4, @p5, @p6); SELECT SCOPE_IDENTITY()",
                        "C" & Nombre & Sufijo, Nombre & " " & Sufijo, Precio, IdGrupo, CodigoGrupo, CodigoSubGrupo, EsPaquete))
    End Function

    ''' <summary>
    ''' Ids and the subgroup code of the rows MenuDePrueba creates, so each test can look them up in
    ''' the service's lists.
    ''' </summary>
    Private Structure Menu
        Dim IdGrupo, IdSubGrupo, IdSuelto, IdRefresco, IdCombo As Integer
        Dim CodigoSubGrupo As String
    End Structure

    ''' <summary>A group of family A with a product outside subgroups (Suelto, 50), and in one subgroup
    ''' a product (Refresco, 20) and a package (Combo, 99).</summary>
    Private Function MenuDePrueba() As Menu
        Dim m As New Menu
        Dim Codigo = "G" & Sufijo
        m.IdGrupo = Grupo(Codigo, "A")
        m.IdSubGrupo = SubGrupo(Codigo)
        m.CodigoSubGrupo = "S" & m.IdSubGrupo & Sufijo
        ' Suelto has no subgroup, so it shows as a plain row in the "" listing. Refresco and Combo
        ' share the subgroup, so TraeProductos for that subgroup returns exactly these two.
        m.IdSuelto = Producto(m.IdGrupo, Codigo, "Suelto", 50, Nothing)
        m.IdRefresco = Producto(m.IdGrupo, Codigo, "Refresco", 20, m.CodigoSubGrupo)
        m.IdCombo = Producto(m.IdGrupo, Codigo, "Combo", 99, m.CodigoSubGrupo, True)
        Return m
    End Function

    <Fact>
    Public Sub CajaAutorizada_EsLaCajaDeEstaMaquinaYTraeCajasLasDaTodas()
        ' Inserted with an explicit id, IdPrecioEspecial 4 and a NULL cheque printer, which the
        ' list must give back as "".
        Dim IdCaja = SiguienteId("Cajas", "IdCaja")
        Sql("INSERT Cajas(IdCaja, Descripcion, IdPrecioEspecial, ImpresoraCheques) VALUES(@p0, @p1, 4, NULL)", IdCaja, "Caja " & Sufijo)

        Dim Cajas = Lista(Llama("TraeCajas"))
        Dim Mia = Busca(Cajas, "IdCaja", IdCaja)
        Assert.Equal("Caja " & Sufijo, V(Mia, "Descripcion"))
        Assert.Equal("4", V(Mia, "IdPrecioEspecial"))
        Assert.Equal("", V(Mia, "ImpresoraCheques"))

        ' The register of this installation is the Cajas row named after the server machine.
        Dim Esperada = Sql("SELECT IdCaja FROM Cajas WHERE Descripcion = @p0", Environment.MachineName)
        ' The test needs a Cajas row whose Descripcion is this machine's name; without one it
        ' stops here.
        Assert.NotNull(Esperada)
        Assert.Equal(CStr(Esperada), V(Llama("CajaAutorizada"), "IdCaja"))
    End Sub

    <Fact>
    Public Sub TraeParametros_DaLosParametrosLaVersionDelWSYElAviso()
        Dim IdParametro = SiguienteId("Parametros", "IdParametro")
        ' Two rows with the same name, the second with a NULL Valor. Both must come back, looked
        ' up by id, and the NULL must read as "".
        Sql("INSERT Parametros(IdParametro, NombreParametro, Valor) VALUES(@p0, @p1, @p2); INSERT Parametros(IdParametro, NombreParametro, Valor) VALUES(@p0 + 1, @p1, NULL)",
            IdParametro, "Prueba " & Sufijo, "Valor " & Sufijo)
        Try
            Dim Parametros = Lista(Llama("TraeParametros"), "Parametro")
            Assert.Equal("Valor " & Sufijo, V(Busca(Parametros, "IdParametro", IdParametro), "Valor"))
            Assert.Equal("", V(Busca(Parametros, "IdParametro", IdParametro + 1), "Valor"))
            ' Id 6 is checked against the table itself, so the test holds whatever value the
            ' database stores.
            Assert.Equal(CStr(Sql("SELECT Valor FROM Parametros WHERE IdParametro = 6")), V(Busca(Parametros, "IdParametro", 6), "Valor"))
            ' Id 0 is the service's version; Id -1 stays "" while the published version is the same.
            Assert.Equal("3.03", V(Busca(Parametros, "IdParametro", 0), "Valor"))
            Assert.Equal("", V(Busca(Parametros, "IdParametro", -1), "Valor"))
        Finally
            ' This test removes both of its rows, even when an assertion fails; the other tests
            ' leave their rows in the tables.
            Sql("DELETE Parametros WHERE IdParametro IN (@p0, @p0 + 1)", IdParametro)
        End Try
    End Sub

    <Fact>
    Public Sub Personal_EmpleadosActivosConSuClaveYPermisosDeSuPerfil()
        Dim IdPerfil = SiguienteId("PermisosPorPerfil", "IdPerfil")
        ' Profile IdPerfil allows function 7 and denies 8. TraePermisos below must return both,
        ' with Permitido as "true" and "false".
        Sql("INSERT PermisosPorPerfil(IdPerfil, IdFuncion, Permitido) VALUES(@p0, 7, 1); INSERT PermisosPorPerfil(IdPerfil, IdFuncion, Permitido) VALUES(@p0, 8, 0)", IdPerfil)
        Dim IdActivo = SiguienteId("Empleados", "IdEmpleado")
        ' The password is stored encrypted with EncryptByPassPhrase under FraseEmpleados. The
        ' Password assertion below requires TraeEmpleados to hand back the plain text.
        Dim Alta = "INSERT Empleados(IdEmpleado, NumEmpleado, PassEncriptado, Nombre, Apellidos, IdPerfil, Inactivo) VALUES(@p0, @p1, EncryptByPassPhrase(@p2, CONVERT(varchar(50), @p3)), @p4, 'Catalogos', @p5, @p6)"
        Sql(Alta, IdActivo, 4711, FraseEmpleados, "Clave" & Sufijo, "Activo", IdPerfil, False)
        ' The second employee has Inactivo true and must be missing from the list.
        Sql(Alta, IdActivo + 1, 4712, FraseEmpleados, "Otra" & Sufijo, "Baja", IdPerfil, True)
        ' An employee without a password is refused, so none can cut the list short.
        Assert.ThrowsAny(Of Exception)(Sub() Sql("INSERT Empleados(IdEmpleado, NumEmpleado, Nombre, Apellidos, IdPerfil) VALUES(@p0, 4713, 'SinClave', 'Catalogos', @p1)", IdActivo + 2, IdPerfil))

        Dim Empleados = Lista(Llama("TraeEmpleados"), "Empleado")
        ' The expected count is read from the table at call time, so it includes rows left by
        ' earlier runs. An employee counts as active when Inactivo is NULL or 0.
        Assert.Equal(CInt(Sql("SELECT COUNT(*) FROM Empleados WHERE Inactivo IS NULL OR Inactivo = 0")), Empleados.Count)
        Dim Activo = Busca(Empleados, "IdEmpleado", IdActivo)
        Assert.NotNull(Activo)
        Assert.Equal("Clave" & Sufijo, V(Activo, "Password"))
        Assert.Equal("4711", V(Activo, "NumEmpleado"))
        Assert.Equal("Activo", V(Activo, "Nombre"))
        Assert.Equal(CStr(IdPerfil), V(Activo, "IdPerfil"))
        Assert.Null(Busca(Empleados, "IdEmpleado", IdActivo + 1))

        Dim Permisos = Lista(Llama("TraePermisos", "IdEmpleado", IdActivo), "Permiso")
        ' Sorted, so the check does not depend on the order in which TraePermisos returns the
        ' rows.
        Assert.Equal({"7:true", "8:false"}, Permisos.Select(Function(p) V(p, "IdFuncion") & ":" & V(p, "Permitido")).OrderBy(Function(s) s).ToArray())
        ' An employee that doesn't exist has no permissions.
        Assert.Empty(Llama("TraePermisos", "IdEmpleado", 31999).Elements())
    End Sub

    <Fact>
    Public Sub Menu_GruposProductosDeUnSubGrupoYDeUnPaquete()
        Dim m = MenuDePrueba()
        ' An inactive group of the same family, to show that TraeGrupos skips it.
        Dim IdInactivo = Grupo("X" & Sufijo, "A", True)
        ' A group with only the columns the schema requires: first on the screen, every day.
        Dim IdMinimo = CInt(Sql("INSERT GrupoProductos(CodigoGrupo, NomGrupo, Familia) VALUES(@p0, @p0, 'A'); SELECT SCOPE_IDENTITY()", "M" & Sufijo))

        ' Family B, so it must be missing from the family A list.
        Dim IdBebidas = Grupo("B" & Sufijo, "B")

        ' The active groups of the family asked for.
        Dim Grupos = Lista(Llama("TraeGrupos", "EstaFamilia", "A"), "Grupo")
        ' The expected count comes from the table, groups of earlier runs included; Inactivo NULL
        ' counts as active.
        Assert.Equal(CInt(Sql("SELECT COUNT(*) FROM GrupoProductos WHERE (Inactivo IS NULL OR Inactivo = 0) AND Familia = 'A'")), Grupos.Count)
        Assert.Null(Busca(Grupos, "IdGrupo", IdBebidas))
        Dim Minimo = Busca(Grupos, "IdGrupo", IdMinimo)
        Assert.Equal("0", V(Minimo, "OrdenEnPantalla"))
        Assert.Equal("1111111", V(Minimo, "DiasActivos"))
        Dim Mio = Busca(Grupos, "IdGrupo", m.IdGrupo)
        Assert.Equal("Grupo G" & Sufijo, V(Mio, "NomGrupo"))
        Assert.Equal("A", V(Mio, "Familia"))
        Assert.Equal("1111111", V(Mio, "DiasActivos"))
        Assert.Equal("255", V(Mio, "Color"))
        Assert.Null(Busca(Grupos, "IdGrupo", IdInactivo))

        ' Tipo tells the items apart: the plain product Refresco comes as "P" and the package
        ' Combo as "Q".
        Dim Productos = Lista(Llama("TraeProductos", "CodigoSubGrupo", m.CodigoSubGrupo), "EsteProducto")
        Assert.Equal(2, Productos.Count)
        Dim Refresco = Busca(Productos, "IdProducto", m.IdRefresco, "P")
        Assert.Equal("20", V(Refresco, "Precio"))
        ' With no discount row, Descuento is 0 and Precio is the catalogue price.
        Assert.Equal("0", V(Refresco, "Descuento"))
        Assert.Equal(m.CodigoSubGrupo, V(Refresco, "CodigoSubGrupo"))
        Assert.Equal("true", V(Busca(Productos, "IdProducto", m.IdCombo, "Q"), "EsPaquete"))

        Dim IdPlato = SiguienteId("PaquetesGrupos", "IdPaqueteGrupo")
        ' Two package groups: Plato requires exactly one product, and Bebida allows zero to two.
        Sql("INSERT PaquetesGrupos(IdPaqueteGrupo, NombreGrupoPaquete, Minimo, Maximo) VALUES(@p0, 'Plato', 1, 1); INSERT PaquetesGrupos(IdPaqueteGrupo, NombreGrupoPaquete, Minimo, Maximo) VALUES(@p0 + 1, 'Bebida', 0, 2)", IdPlato)
        ' Refresco goes into Bebida (IdPlato + 1) and Suelto into Plato, inserted in that order.
        Sql("INSERT PaquetesProductos(IdPaquete, IdPaqueteGrupo, IdProducto) VALUES(@p0, @p1 + 1, @p2); INSERT PaquetesProductos(IdPaquete, IdPaqueteGrupo, IdProducto) VALUES(@p0, @p1, @p3)", m.IdCombo, IdPlato, m.IdRefresco, m.IdSuelto)
        Dim Paquete = Lista(Llama("TraeProductosDeUnPaquete", "IdPaquete", m.IdCombo))
        ' Compared as an ordered array. Plato comes first although its product row was inserted
        ' second, so the order is part of what is checked. Each entry carries the product's own
        ' price, 50 and 20.
        Assert.Equal({"Plato:1:1:" & m.IdSuelto & ":50", "Bebida:0:2:" & m.IdRefresco & ":20"},
                     Paquete.Select(Function(p) V(p, "Grupo") & ":" & V(p, "Minimo") & ":" & V(p, "Maximo") & ":" & V(p, "IdProducto") & ":" & V(p, "Precio")).ToArray())
    End Sub

    <Fact>
    Public Sub Menu_ListaCompletaConUnRenglonPorSubGrupoYExistencias()
        Dim m = MenuDePrueba()
        ' Stock of 7 for Refresco only; Suelto has no Productos_Conteo row.
        Sql("INSERT Productos_Conteo(IdProducto, CuantosQuedan) VALUES(@p0, 7)", m.IdRefresco)

        ' "" lists the products outside subgroups and one row per subgroup.
        Dim Productos = Lista(Llama("TraeProductos", "CodigoSubGrupo", ""), "EsteProducto")
        Assert.Equal("50", V(Busca(Productos, "IdProducto", m.IdSuelto, "P"), "Precio"))
        ' The subgroup row carries the subgroup's id in IdProducto and Tipo "S", which is why
        ' Busca needs the Tipo.
        Dim Sub1 = Busca(Productos, "IdProducto", m.IdSubGrupo, "S")
        ' One row for the subgroup, though it holds a package and a plain product.
        Assert.Single(Productos.Where(Function(p) V(p, "Tipo") = "S" AndAlso V(p, "IdProducto") = CStr(m.IdSubGrupo)))
        Assert.Equal("Sub " & m.IdSubGrupo & Sufijo, V(Sub1, "NomProducto"))
        ' A subgroup row has price 0 and takes the subgroup's name in NomProducto. Refresco itself
        ' is not listed at this level.
        Assert.Equal("0", V(Sub1, "Precio"))
        Assert.Null(Busca(Productos, "IdProducto", m.IdRefresco, "P"))

        Dim Todos = Lista(Llama("TraeProductosySubGrupos", "strIdPrecioEspecial", ""), "EsteProducto")
        ' A product without a Productos_Conteo row reads a stock of 10000, while Refresco shows
        ' its counted 7.
        Assert.Equal("10000", V(Busca(Todos, "IdProducto", m.IdSuelto, "P"), "Existencia"))
        Assert.Equal("7", V(Busca(Todos, "IdProducto", m.IdRefresco, "P"), "Existencia"))
        ' Unlike TraeProductos with "", this list holds the products inside subgroups as well as
        ' the subgroup row.
        Assert.Equal("99", V(Busca(Todos, "IdProducto", m.IdCombo, "Q"), "Precio"))
        Assert.Equal(m.CodigoSubGrupo, V(Busca(Todos, "IdProducto", m.IdSubGrupo, "S"), "CodigoSubGrupo"))
    End Sub

    <Fact>
    Public Sub Menu_DescuentoPorHorarioSoloElDiaYALaHoraQueTocan()
        Dim m = MenuDePrueba()
        Dim Codigo = "G" & Sufijo
        ' Four products priced 50 in the test subgroup, one for each case of the schedule.
        Dim Cual = Function(Nombre As String) Producto(m.IdGrupo, Codigo, Nombre, 50, m.CodigoSubGrupo)
        Dim Hoy = Cual("Hoy"), Fijo = Cual("Fijo"), OtroDia = Cual("OtroDia"), OtraHora = Cual("OtraHora")
        Dim IdDescuento = SiguienteId("Descuentos", "IdDescuento")
        ' Two active discounts: the Tipo 2 row takes 10 percent, and the Tipo 1 row takes a fixed
        ' 8.
        Sql("INSERT Descuentos(IdDescuento, CveDescuento, DescripcionDescuento, Tipo, Descuento, Inactivo) VALUES(@p0, 'D10', '10 por ciento', 2, 10, 0); INSERT Descuentos(IdDescuento, CveDescuento, DescripcionDescuento, Tipo, Descuento, Inactivo) VALUES(@p0 + 1, 'D8', '8 pesos', 1, 8, 0)", IdDescuento)

        ' DiasActivos has one flag per day, Monday first (as for the groups); hours sit on 2006-01-01,
        ' the small hours on 2006-01-02.
        Dim Dia = If(Now.DayOfWeek = DayOfWeek.Sunday, 7, CInt(Now.DayOfWeek))
        ' Sets the flag at position Dia - 1. On a Wednesday (Dia 3), SoloHoy is "0010000" and
        ' MenosHoy is "1101111".
        Dim SoloHoy = "0000000".Remove(Dia - 1, 1).Insert(Dia - 1, "1")
        Dim MenosHoy = "1111111".Remove(Dia - 1, 1).Insert(Dia - 1, "0")
        Dim Horario = "INSERT DescuentosxHorario(IdProducto, IdDescuento, HoraInicial, HoraFinal, DiasActivos) VALUES(@p0, @p1, @p2, @p3, @p4)"
        ' Siempre1 to Siempre2 covers every stored hour, so Hoy, Fijo and OtroDia differ only in
        ' their day flags. Nunca's one-hour window lies past the two days the hours are kept on,
        ' so OtraHora misses on the hour even though today is flagged.
        Dim Siempre1 = New Date(2006, 1, 1), Siempre2 = New Date(2006, 1, 2, 23, 59, 0), Nunca = New Date(2006, 1, 3)
        Sql(Horario, Hoy, IdDescuento, Siempre1, Siempre2, SoloHoy)
        Sql(Horario, Fijo, IdDescuento + 1, Siempre1, Siempre2, SoloHoy)
        Sql(Horario, OtroDia, IdDescuento, Siempre1, Siempre2, MenosHoy)
        Sql(Horario, OtraHora, IdDescuento, Nunca, Nunca.AddHours(1), SoloHoy)

        Dim Productos = Lista(Llama("TraeProductos", "CodigoSubGrupo", m.CodigoSubGrupo), "EsteProducto")
        Dim Precio = Function(IdProducto As Integer) V(Busca(Productos, "IdProducto", IdProducto, "P"), "Precio") & "/" & V(Busca(Productos, "IdProducto", IdProducto, "P"), "Descuento")
        ' 10 percent of 50 is 5, giving 45/5. The fixed 8 gives 42/8, and OtroDia and OtraHora
        ' keep 50/0.
        Assert.Equal("45/5", Precio(Hoy))
        Assert.Equal("42/8", Precio(Fijo))
        Assert.Equal("50/0", Precio(OtroDia))
        Assert.Equal("50/0", Precio(OtraHora))

        ' The full list applies only percentage discounts (Tipo 2).
        Productos = Lista(Llama("TraeProductosySubGrupos", "strIdPrecioEspecial", "0"), "EsteProducto")
        Assert.Equal("45/5", Precio(Hoy))
        Assert.Equal("50/0", Precio(Fijo))
        Assert.Equal("50/0", Precio(OtroDia))
    End Sub

    <Fact>
    Public Sub PreciosEspeciales_CatalogoPreciosYLaListaConElPrecioEspecial()
        Dim m = MenuDePrueba()
        Dim IdLista = SiguienteId("PreciosEspeciales", "IdPrecioEspecial")
        ' List IdLista prices only Suelto, at 35.5.
        Sql("INSERT PreciosEspeciales(IdPrecioEspecial, Concepto) VALUES(@p0, @p1); INSERT PreciosEspecialesProductos(IdPrecioEspecial, IdProducto, Precio) VALUES(@p0, @p2, 35.5)", IdLista, "Lista " & Sufijo, m.IdSuelto)

        Assert.Equal("Lista " & Sufijo, V(Busca(Lista(Llama("TraeCatalogoDePreciosEspeciales")), "IdPrecioEspecial", IdLista), "Concepto"))
        ' Filtered to IdLista so that rows of other lists in the table do not affect the check.
        Dim Precios = Lista(Llama("TraeSoloPreciosEspeciales")).Where(Function(p) V(p, "IdPrecioEspecial") = CStr(IdLista)).ToList()
        Assert.Equal({m.IdSuelto & ":35.5"}, Precios.Select(Function(p) V(p, "IdProducto") & ":" & V(p, "Precio")).ToArray())

        ' The list's price replaces the product's; products and subgroups outside the list are left out.
        Dim Productos = Lista(Llama("TraeProductosySubGrupos", "strIdPrecioEspecial", CStr(IdLista)), "EsteProducto")
        Assert.Equal("35.5", V(Busca(Productos, "IdProducto", m.IdSuelto, "P"), "Precio"))
        Assert.Null(Busca(Productos, "IdProducto", m.IdRefresco, "P"))
        Assert.Null(Busca(Productos, "IdProducto", m.IdSubGrupo, "S"))
        ' A list id that isn't a number gives the regular prices.
        Productos = Lista(Llama("TraeProductosySubGrupos", "strIdPrecioEspecial", "x"), "EsteProducto")
        Assert.Equal("50", V(Busca(Productos, "IdProducto", m.IdSuelto, "P"), "Precio"))
        ' A percentage discount of the product is taken off the list's price.
        Dim IdDescuento = SiguienteId("Descuentos", "IdDescuento")
        ' All day flags are set and the hours span the whole stored range, so the discount applies
        ' whenever the test runs.
        Sql("INSERT Descuentos(IdDescuento, CveDescuento, DescripcionDescuento, Tipo, Descuento, Inactivo) VALUES(@p0, 'D10', '10 por ciento', 2, 10, 0); " &
            "INSERT DescuentosxHorario(IdProducto, IdDescuento, HoraInicial, HoraFinal, DiasActivos) VALUES(@p1, @p0, @p2, @p3, '1111111')", IdDescuento, m.IdSuelto, New Date(2006, 1, 1), New Date(2006, 1, 2, 23, 59, 0))
        Dim Suelto = Busca(Lista(Llama("TraeProductosySubGrupos", "strIdPrecioEspecial", CStr(IdLista)), "EsteProducto"), "IdProducto", m.IdSuelto, "P")
        ' 10 percent of the list price 35.5 is 3.55, leaving 31.95, so the discount is worked from
        ' the special price, not from 50.
        Assert.Equal("31.95/3.55", V(Suelto, "Precio") & "/" & V(Suelto, "Descuento"))
    End Sub

    <Fact>
    Public Sub Modificadores_CuantosTieneCadaProductoYLosDeUnProducto()
        Dim m = MenuDePrueba()
        Dim IdGrupoMod = SiguienteId("GruposModificadores", "IdGrupoModificador")
        Dim IdMod = SiguienteId("Modificadores", "IdModificador")
        ' The group allows 1 to 2 modifiers. The product's own link sets Maximo 3 and leaves
        ' Minimo NULL.
        Sql("INSERT GruposModificadores(IdGrupoModificador, NombreGrupo, Minimo, Maximo) VALUES(@p0, @p1, 1, 2); INSERT GrupoModificadoresProductos(IdGrupoModificador, IdProducto, Minimo, Maximo) VALUES(@p0, @p3, NULL, 3)", IdGrupoMod, "Salsas " & Sufijo, IdMod, m.IdSuelto)
        ' Each call inserts one modifier and links it to product @p6.
        Dim Alta = "INSERT Modificadores(IdModificador, CodigoModificador, Descripcion, Precio, PrecioFijo, IdGrupoModificador) VALUES(@p0, @p1, @p2, @p3, @p4, @p5); INSERT ModificadoresProductos(IdProducto, IdModificador) VALUES(@p6, @p0)"
        Sql(Alta, IdMod, "M1", "Chipotle", 5, False, IdGrupoMod, m.IdSuelto)
        Sql(Alta, IdMod + 1, "M2", "Verde", 12, True, IdGrupoMod, m.IdSuelto)
        ' M3 has no group and a price of 0.
        Sql(Alta, IdMod + 2, "M3", "Sin grupo", 0, False, Nothing, m.IdSuelto)

        ' For this list, the IdModificador field carries how many modifiers the product has: 3
        ' here.
        Assert.Equal("3", V(Busca(Lista(Llama("TraeProductosConModificadores")), "IdProducto", m.IdSuelto), "IdModificador"))

        ' Always the fixed " Especial" row, plus every modifier, the ones without a group too.
        Dim Mods = Lista(Llama("ModificadoresDeUnProducto", "IdProducto", m.IdSuelto))
        ' The ordinal sort puts the " Especial" row first, since its description is empty; its
        ' price is 0 and its group text is " Especial". M3 shows an empty group.
        Assert.Equal({":0: Especial", "Chipotle:5:Salsas " & Sufijo, "Sin grupo:0:", "Verde:12:Salsas " & Sufijo},
                     Mods.Select(Function(x) V(x, "DescripcionModificador") & ":" & V(x, "SobrePrecio") & ":" & V(x, "GrupoModificador")).OrderBy(Function(s) s, StringComparer.Ordinal).ToArray())
        Assert.Equal("true", V(Busca(Mods, "IdModificador", IdMod + 1), "PrecioFijo"))

        ' Only grouped modifiers, with the product's own limit over the group's.
        Dim ConMaxMin = Lista(Llama("ModificadoresDeUnProductoConMaxMin", "IdProducto", m.IdSuelto))
        ' M3 is missing because it has no group. The product's NULL Minimo falls back to the
        ' group's 1, and its Maximo 3 replaces the group's 2. The array is not sorted, so the
        ' order Chipotle then Verde is checked.
        Assert.Equal({"Chipotle:1:3", "Verde:1:3"}, ConMaxMin.Select(Function(x) V(x, "DescripcionModificador") & ":" & V(x, "MinimoGrupo") & ":" & V(x, "MaximoGrupo")).ToArray())

        ' A product without modifiers has only the " Especial" row.
        Assert.Equal({"0"}, Lista(Llama("ModificadoresDeUnProducto", "IdProducto", m.IdRefresco)).Select(Function(x) V(x, "IdProducto")).ToArray())
    End Sub

    <Fact>
    Public Sub TraeFormasDePago_ConSusBanderas()
        ' CodFPago uses six of the suffix's eight characters; the statement returns the new
        ' identity.
        Dim IdFPago = CInt(Sql("INSERT FPagos(CodFPago, NombreFPago, EsEfectivo, EsExtranjera, TipoDeCambio, EsCxC, EsTarjeta) VALUES(@p0, @p1, 0, 1, 18.5, NULL, 1); SELECT SCOPE_IDENTITY()", "T" & Sufijo.Substring(0, 6), "Tarjeta " & Sufijo))
        Dim Forma = Busca(Lista(Llama("TraeFormasDePago"), "FormaDePago"), "IdFPago", IdFPago)
        ' Bit columns come back as "true" or "false", and the NULL EsCxC reads "false".
        Assert.Equal("Tarjeta " & Sufijo & "|T" & Sufijo.Substring(0, 6) & "|false|true|18.5|false|true",
                     String.Join("|", {"NombreFPago", "CodFPago", "EsEfectivo", "EsExtranjera", "TipoDeCambio", "EsCxC", "EsTarjeta"}.Select(Function(c) V(Forma, c))))
    End Sub

    <Fact>
    Public Sub DescuentosYMotivos_SoloLosActivos()
        Dim IdDescuento = SiguienteId("Descuentos", "IdDescuento")
        ' The first discount has Inactivo NULL and must be listed; the second has Inactivo 1 and
        ' must not be.
        Sql("INSERT Descuentos(IdDescuento, CveDescuento, DescripcionDescuento, Tipo, Descuento, Inactivo) VALUES(@p0, 'EMP', @p1, 2, 15, NULL); INSERT Descuentos(IdDescuento, CveDescuento, DescripcionDescuento, Tipo, Descuento, Inactivo) VALUES(@p0 + 1, 'VIEJO', 'Baja', 1, 20, 1)", IdDescuento, "Empleados " & Sufijo)
        Dim Descuentos = Lista(Llama("TraeDescuentos"), "SDescuento")
        Dim Mio = Busca(Descuentos, "IdDescuento", IdDescuento)
        Assert.Equal("EMP|Empleados " & Sufijo & "|2|15", String.Join("|", {"CveDescuento", "DescripcionDescuento", "Tipo", "Descuento"}.Select(Function(c) V(Mio, c))))
        Assert.Null(Busca(Descuentos, "IdDescuento", IdDescuento + 1))

        Dim IdMotivo = SiguienteId("Motivos", "IdMotivo")
        ' The reason text holds an accented letter, so the round trip also checks that it survives
        ' unchanged.
        Sql("INSERT Motivos(IdMotivo, Motivo) VALUES(@p0, @p1)", IdMotivo, "Se enfrió " & Sufijo)
        Assert.Equal("Se enfrió " & Sufijo, V(Busca(Lista(Llama("TraeMotivos")), "IdMotivo", IdMotivo), "Motivo"))
    End Sub

    <Fact>
    Public Sub Clientes_AltaCambioYListaSinCaracteresDeControl()
        Dim Campos = {"Nombre", "Apellidos", "Telefono", "Calle", "Numero", "NumeroInterior", "EntreCalle1", "EntreCalle2", "Colonia", "CP", "Email", "Observaciones"}
        ' Builds the arguments as "IdCliente", Id, then each field name followed by its value,
        ' e.g. "Nombre", "Ana", "Apellidos", and so on. Zip pairs Campos with Valores by position,
        ' and SelectMany flattens the pairs. The lambda returns the text of the result.
        Dim Edita = Function(Id As Integer, Valores As String()) Llama("EditaCliente", {CObj("IdCliente"), Id}.Concat(Campos.Zip(Valores, Function(c, x) {CObj(c), x}).SelectMany(Function(p) p)).ToArray()).Value
        Dim Alta = {"Ana", "Ruiz " & Sufijo, "55" & Sufijo, "Roble", "12", "B", "Pino", "Cedro", "Centro", "06000", "ana@correo.mx", "Timbre"}

        ' Id 0 creates a customer, and the answer is its new id as digits. The row's RazonSocial
        ' then joins as an empty last field.
        Dim Respuesta = Edita(0, Alta)
        Assert.Matches("^\d+$", Respuesta)
        Dim IdCliente = CInt(Respuesta)
        Assert.Equal("Ana|Centro|", String.Join("|", Filas("SELECT Nombre, Colonia, RazonSocial FROM Clientes WHERE IdCliente = @p0", IdCliente).Rows(0).ItemArray))

        ' Clone gives a separate array, so Alta keeps its values. Index 0 is Nombre and index 8 is
        ' Colonia in Campos.
        Dim Cambio = CType(Alta.Clone(), String())
        Cambio(0) = "Ana María" : Cambio(8) = "Norte"
        ' Editing an existing id answers "" instead of an id.
        Assert.Equal("", Edita(IdCliente, Cambio))
        Assert.Equal("Ana María|Norte|55" & Sufijo, String.Join("|", Filas("SELECT Nombre, Colonia, Telefono FROM Clientes WHERE IdCliente = @p0", IdCliente).Rows(0).ItemArray))

        ' A customer typed with control characters still comes through, without them; one with no phone
        ' and no names is left out.
        Dim Alta2 = "INSERT Clientes(RazonSocial, Calle, Colonia, CP, Ciudad, Estado, Telefono, Nombre, Apellidos, Observaciones) VALUES('', @p0, 'Sur', '1', '', '', @p1, @p2, NULL, @p3); SELECT SCOPE_IDENTITY()"
        ' Control characters U+0001, U+001F and U+000B are placed inside Calle, Nombre and
        ' Observaciones; Apellidos is NULL.
        Dim IdRaro = CInt(Sql(Alta2, "Lago" & ChrW(1), "56" & Sufijo, "Lu" & ChrW(&H1F) & "z", "piso" & ChrW(&HB) & " 2"))
        ' Telefono holds only blanks, Nombre is Nothing and Observaciones is "", so this customer
        ' has no phone and no names.
        Dim IdVacio = CInt(Sql(Alta2, "Mar", "  ", Nothing, ""))

        Dim Clientes = Lista(Llama("TraeClientes"), "Cliente")
        Dim Mio = Busca(Clientes, "IdCliente", IdCliente)
        ' NombreCompleto joins Nombre and Apellidos with a space.
        Assert.Equal("Ana María Ruiz " & Sufijo, V(Mio, "NombreCompleto"))
        Assert.Equal("Norte|ana@correo.mx|Timbre", V(Mio, "Colonia") & "|" & V(Mio, "Email") & "|" & V(Mio, "Observaciones"))
        Dim Raro = Busca(Clientes, "IdCliente", IdRaro)
        ' The characters are stripped, not replaced: "Lu" + U+001F + "z" becomes "Luz". With
        ' Apellidos NULL, NombreCompleto keeps the trailing space, giving "Luz ".
        Assert.Equal("Luz|Lago|piso 2|Luz ", V(Raro, "Nombre") & "|" & V(Raro, "Calle") & "|" & V(Raro, "Observaciones") & "|" & V(Raro, "NombreCompleto"))
        Assert.Null(Busca(Clientes, "IdCliente", IdVacio))
    End Sub
End Class
