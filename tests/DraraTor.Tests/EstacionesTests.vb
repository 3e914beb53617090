''' <summary>J10-J11: stations, their tables and printers, and the station / register of a table.</summary>
Public Class EstacionesTests

    ''' <summary>Next free id of a column in this class's range (23000-23999), so reruns and other tests don't collide.</summary>
    Private Function SiguienteId(Tabla As String, Columna As String) As Integer
        ' When no id in 23000-23999 exists, MAX is NULL and the result is 23000. If 23000 and
        ' 23001 exist, it is 23002. Ids outside the range are ignored, so rows from other tests
        ' never move the result. Table and column names are joined into the SQL text, so only the
        ' literal names used in this class are passed.
        Return CInt(Sql("SELECT CASE WHEN MAX(" & Columna & ") IS NULL THEN 23000 ELSE MAX(" & Columna & ") + 1 END FROM " & Tabla & " WHERE " & Columna & " BETWEEN 23000 AND 23999"))
    End Function

    ''' <summary>
    ''' Each call adds a new register with the next id in the range, no special price and the cheque
    ''' printer 'Impresora'. The id goes into the description so each row can be told apart.
    ''' </summary>
    Private Function CajaDePrueba() As Integer
        Dim IdCaja = SiguienteId("Cajas", "IdCaja")
        Sql("INSERT INTO Cajas(IdCaja, Descripcion, IdPrecioEspecial, ImpresoraCheques) VALUES(@p0, @p1, 0, 'Impresora')", IdCaja, "Caja prueba " & IdCaja)
        Return IdCaja
    End Function

    ''' <summary>
    ''' Station ids come from MAX+1 over the whole Estaciones table, starting at 1 when it is empty,
    ''' not from the 23000 range. Each name passed becomes one EstacionesMesas row, and with no
    ''' names the station has no tables.
    ''' </summary>
    Private Function EstacionDePrueba(IdCaja As Integer, ParamArray Mesas() As String) As Integer
        Dim IdEstacion = CInt(Sql("SELECT CASE WHEN MAX(IdEstacion) IS NULL THEN 1 ELSE MAX(IdEstacion) + 1 END FROM Estaciones"))
        Sql("INSERT INTO Estaciones(IdEstacion, Descripcion, IdCaja, ImpresoraCheques) VALUES(@p0, @p1, @p2, 'Impresora')", IdEstacion, "Estación " & IdEstacion, IdCaja)
        For Each Mesa In Mesas
            Sql("INSERT INTO EstacionesMesas(IdEstacion, Mesa) VALUES(@p0, @p1)", IdEstacion, Mesa)
        Next
        Return IdEstacion
    End Function

    ''' <summary>
    ''' Eight hex characters of a new GUID follow the prefix. This keeps table names apart across
    ''' reruns on the same database, so the service's duplicate-table checks are not triggered by
    ''' leftovers.
    ''' </summary>
    Private Function Nombre(Prefijo As String) As String
        Return Prefijo & Guid.NewGuid().ToString("N").Substring(0, 8)
    End Function

    <Fact>
    Public Sub Impresoras_ListaLaColaImpresora()
        ' 'Impresora' is the printer name given to the test registers and stations, so it must be
        ' among the queue names returned.
        Dim r = Llama("Impresoras")
        Assert.Contains("Impresora", r.Elements(W + "string").Select(Function(e) e.Value))
    End Sub

    <Fact>
    Public Sub ActualizaEstacion_AltaCopiaLasImpresorasDeLaCajaCambioYBaja()
        Dim IdCaja = CajaDePrueba()
        ' The two printers get consecutive ids and differ in name, master-comanda letter and
        ' copies, so each copied field can be checked separately.
        Dim IdImpresora = SiguienteId("ImpresorasPorCaja", "IdImpresora")
        Sql("INSERT INTO ImpresorasPorCaja(IdImpresora, IdCaja, NombreEnCaja, ImprimeComandaMaestra, Copias) VALUES(@p0, @p1, 'Cocina', 'A', 2)", IdImpresora, IdCaja)
        Sql("INSERT INTO ImpresorasPorCaja(IdImpresora, IdCaja, NombreEnCaja, ImprimeComandaMaestra, Copias) VALUES(@p0, @p1, 'Barra', 'B', 1)", IdImpresora + 1, IdCaja)

        ' SiguienteEstacion must agree with the MAX+1 rule. This holds only because tests run one
        ' at a time, so no station is inserted between the call and the query.
        Dim Siguiente = CInt(Llama("SiguienteEstacion").Value)
        Assert.Equal(CInt(Sql("SELECT CASE WHEN MAX(IdEstacion) IS NULL THEN 1 ELSE MAX(IdEstacion) + 1 END FROM Estaciones")), Siguiente)

        ' Alta: the station takes the next number and gets a copy of the register's printers.
        Dim r = Llama("ActualizaEstacion", "esAlta", 1, "esBaja", 0, "idEstacion", 0, "descripcion", "Terraza", "idCaja", IdCaja, "impresoraCheques", "Impresora")
        ' An empty MensajeError means success, and the new station's id comes back in IdEstacion.
        Assert.Equal("", r.Element(W + "MensajeError").Value)
        Dim IdEstacion = CInt(r.Element(W + "IdEstacion").Value)
        Assert.Equal(Siguiente, IdEstacion)
        Dim Estacion = Filas("SELECT Descripcion, IdCaja, ImpresoraCheques FROM Estaciones WHERE IdEstacion = @p0", IdEstacion)
        Assert.Equal("Terraza", Estacion.Rows(0)("Descripcion"))
        Assert.Equal(IdCaja, CInt(Estacion.Rows(0)("IdCaja")))
        ' Ordering by IdImpresora makes row 0 the 'Cocina' printer (IdImpresora) and row 1 the
        ' 'Barra' printer (IdImpresora + 1).
        Dim Impresoras = Filas("SELECT IdImpresora, NombreEnEstacion, ImprimeComandaMaestra, Copias FROM ImpresorasPorEstacion WHERE IdEstacion = @p0 ORDER BY IdImpresora", IdEstacion)
        Assert.Equal(2, Impresoras.Rows.Count)
        Assert.Equal("Cocina", Impresoras.Rows(0)("NombreEnEstacion"))
        Assert.Equal("A", Impresoras.Rows(0)("ImprimeComandaMaestra"))
        Assert.Equal(2, CInt(Impresoras.Rows(0)("Copias")))
        Assert.Equal("Barra", Impresoras.Rows(1)("NombreEnEstacion"))

        ' Cambio: the row changes and the printers are not copied twice.
        Sql("INSERT INTO EstacionesMesas(IdEstacion, Mesa) VALUES(@p0, @p1)", IdEstacion, Nombre("E"))
        r = Llama("ActualizaEstacion", "esAlta", 0, "esBaja", 0, "idEstacion", IdEstacion, "descripcion", "Terraza norte", "idCaja", IdCaja, "impresoraCheques", "Barra")
        Assert.Equal("", r.Element(W + "MensajeError").Value)
        ' Both changed columns are joined in SQL so one assertion covers the description and the
        ' cheque printer.
        Assert.Equal("Terraza norte|Barra", CStr(Sql("SELECT Descripcion + '|' + ImpresoraCheques FROM Estaciones WHERE IdEstacion = @p0", IdEstacion)))
        ' The count is still 2 after the change, which shows that only an alta copies the
        ' register's printers.
        Assert.Equal(2, CInt(Sql("SELECT COUNT(*) FROM ImpresorasPorEstacion WHERE IdEstacion = @p0", IdEstacion)))

        ' Baja: the station and its tables go.
        r = Llama("ActualizaEstacion", "esAlta", 0, "esBaja", 1, "idEstacion", IdEstacion, "descripcion", "", "idCaja", IdCaja, "impresoraCheques", "")
        Assert.Equal("", r.Element(W + "MensajeError").Value)
        Assert.Equal(0, CInt(Sql("SELECT COUNT(*) FROM Estaciones WHERE IdEstacion = @p0", IdEstacion)))
        Assert.Equal(0, CInt(Sql("SELECT COUNT(*) FROM EstacionesMesas WHERE IdEstacion = @p0", IdEstacion)))
    End Sub

    <Fact>
    Public Sub TraeEstaciones_JuntaLasMesasDeCadaEstacionYBorraHuerfanas()
        Dim IdCaja = CajaDePrueba()
        Dim Mesa = Nombre("T")
        Dim IdEstacion = EstacionDePrueba(IdCaja, Mesa & "B", Mesa & "A")
        ' Rows are sorted by Mesa, so row 0 is the "A" table even though it was inserted second.
        ' This matches the order the service uses when joining.
        Dim IdsMesa = Filas("SELECT IdEstacionMesa FROM EstacionesMesas WHERE IdEstacion = @p0 ORDER BY Mesa", IdEstacion)
        Dim SinMesas = EstacionDePrueba(IdCaja)
        ' Rows of a station that no longer exists.
        Dim Huerfana = -IdCaja
        Sql("INSERT INTO ImpresorasPorEstacion(IdImpresora, IdEstacion, NombreEnEstacion, ImprimeComandaMaestra, Copias) VALUES(1, @p0, 'Vieja', 'A', 1)", Huerfana)
        Sql("INSERT INTO EstacionesMesas(IdEstacion, Mesa) VALUES(@p0, @p1)", Huerfana, Nombre("H"))

        Dim Estaciones = Llama("TraeEstaciones").Elements(W + "Estaciones").ToList()

        Dim e = Estaciones.Single(Function(x) CInt(x.Element(W + "IdEstacion").Value) = IdEstacion)
        Assert.Equal("Estación " & IdEstacion, e.Element(W + "Descripcion").Value)
        Assert.Equal(IdCaja, CInt(e.Element(W + "IdCaja").Value))
        Assert.Equal("Impresora", e.Element(W + "ImpresoraCheques").Value)
        ' The names are joined in name order with "|" after each one. For prefix T, the "A" table
        ' comes before the "B" table.
        Assert.Equal(Mesa & "A|" & Mesa & "B|", e.Element(W + "Mesas").Value)
        ' The row ids follow the same name order as the names, so both strings can be split in
        ' parallel.
        Assert.Equal(IdsMesa.Rows(0)(0) & "|" & IdsMesa.Rows(1)(0) & "|", e.Element(W + "IdEstacionMesa").Value)
        Dim Vacia = Estaciones.Single(Function(x) CInt(x.Element(W + "IdEstacion").Value) = SinMesas)
        ' A station with no tables still gets a lone "|" instead of an empty string.
        Assert.Equal("|", Vacia.Element(W + "Mesas").Value)
        ' Calling TraeEstaciones removed the printer and table rows whose station does not exist.
        Assert.Equal(0, CInt(Sql("SELECT COUNT(*) FROM ImpresorasPorEstacion WHERE IdEstacion = @p0", Huerfana)))
        Assert.Equal(0, CInt(Sql("SELECT COUNT(*) FROM EstacionesMesas WHERE IdEstacion = @p0", Huerfana)))
    End Sub

    <Fact>
    Public Sub ActualizaEstacionMesa_AsignaRechazaRepetidaYQuita()
        Dim IdEstacion = EstacionDePrueba(CajaDePrueba())
        Dim Mesa = Nombre("M")

        ' An idEstacionMesa of 0 with esBaja 0 adds the table, and the new row's id comes back in
        ' IdEstacionMesa.
        Dim r = Llama("ActualizaEstacionMesa", "esBaja", 0, "idEstacion", IdEstacion, "mesa", Mesa, "idEstacionMesa", 0)
        Assert.Equal("", r.Element(W + "MensajeError").Value)
        Dim IdEstacionMesa = CInt(r.Element(W + "IdEstacionMesa").Value)
        Assert.Equal(IdEstacion, CInt(Sql("SELECT IdEstacion FROM EstacionesMesas WHERE IdEstacionMesa = @p0 AND Mesa = @p1", IdEstacionMesa, Mesa)))

        ' A name already in a station is refused, naming that station, also from another station.
        r = Llama("ActualizaEstacionMesa", "esBaja", 0, "idEstacion", IdEstacion + 1, "mesa", Mesa, "idEstacionMesa", 0)
        Assert.Equal("La mesa " & Mesa & " ya está en la Estación " & IdEstacion, r.Element(W + "MensajeError").Value)
        ' The refused call inserted nothing, so the name has exactly one row.
        Assert.Equal(1, CInt(Sql("SELECT COUNT(*) FROM EstacionesMesas WHERE Mesa = @p0", Mesa)))

        ' A baja identifies the row to remove by idEstacionMesa.
        r = Llama("ActualizaEstacionMesa", "esBaja", 1, "idEstacion", IdEstacion, "mesa", Mesa, "idEstacionMesa", IdEstacionMesa)
        Assert.Equal("", r.Element(W + "MensajeError").Value)
        Assert.Equal(0, CInt(Sql("SELECT COUNT(*) FROM EstacionesMesas WHERE Mesa = @p0", Mesa)))
    End Sub

    <Fact>
    Public Sub ActualizaLaImpresoraDeUnaEstacion_AgregaYCambiaLaQueListaLaEstacion()
        Dim IdEstacion = EstacionDePrueba(CajaDePrueba())
        ' The same IdImpresora is sent in both calls. The second call updates the first row
        ' instead of adding one, which is why the count is 1.
        Dim IdImpresora = SiguienteId("ImpresorasPorEstacion", "IdImpresora")

        ' This operation returns an empty value on success rather than a MensajeError element.
        Assert.Equal("", Llama("ActualizaLaImpresoraDeUnaEstacion", "IdImpresora", IdImpresora, "IdEstacion", IdEstacion, "NombreImpresora", "Impresora", "ImprimeComandaMaestra", "A", "Copias", 1).Value)
        Assert.Equal("", Llama("ActualizaLaImpresoraDeUnaEstacion", "IdImpresora", IdImpresora, "IdEstacion", IdEstacion, "NombreImpresora", "Cocina", "ImprimeComandaMaestra", "AB", "Copias", 3).Value)
        Assert.Equal(1, CInt(Sql("SELECT COUNT(*) FROM ImpresorasPorEstacion WHERE IdEstacion = @p0", IdEstacion)))

        Dim Lista = Llama("ImpresorasDeUnaEstacion", "IdEstacion", IdEstacion).Elements(W + "ImpresorasPorEstacion").ToList()
        Assert.Single(Lista)
        Assert.Equal(IdImpresora, CInt(Lista(0).Element(W + "IdImpresora").Value))
        Assert.Equal(IdEstacion, CInt(Lista(0).Element(W + "IdEstacion").Value))
        Assert.Equal("Cocina", Lista(0).Element(W + "NombreEnEstacion").Value)
        Assert.Equal("AB", Lista(0).Element(W + "ImprimeComandaMaestra").Value)
        Assert.Equal(3, CInt(Lista(0).Element(W + "Copias").Value))
    End Sub

    <Fact>
    Public Sub LeeEstacionDeUnaMesa_YTraeCajaDeEstacion()
        Dim IdCaja = CajaDePrueba()
        Dim Mesa = Nombre("L")
        Dim IdEstacion = EstacionDePrueba(IdCaja, Mesa)
        Dim IdEmpleado = SiguienteId("Empleados", "IdEmpleado")
        ' Mesas rows refer to an employee, so one is created in this class's id range. The
        ' password is built the same way as in MesasTests.Mesero.
        Sql("INSERT INTO Empleados(IdEmpleado, NumEmpleado, PassEncriptado, Nombre, Apellidos, IdPerfil, Inactivo) VALUES(@p0, @p0, EncryptByPassPhrase(@p1, CONVERT(varchar(50), '0000')), 'Mesero', 'Estaciones', 1, 0)", IdEmpleado, FraseEmpleados)
        ' SCOPE_IDENTITY returns the IdMesa generated by the insert. The same statement is reused
        ' for two tables that differ only in name.
        Dim Alta = "INSERT INTO Mesas(NumCheque, FechaDelDia, Mesa, FechaHora, Personas, IdEmpleado, Total, Descuento, IVA, Propina, StatusMesa, NumFactura, VieneDel, IdCaja, IdCajero, IdDescuento, IdCliente, CambioAMesa, QuienAutoriza, IdPrecioEspecial) " &
                   "VALUES(0, GETDATE(), @p0, GETDATE(), 2, @p1, 0, 0, 0, 0, 0, 0, 0, 1, @p1, 0, 0, '', 0, 0); SELECT SCOPE_IDENTITY()"
        Dim IdMesa = CInt(Sql(Alta, Mesa, IdEmpleado))
        ' This table's name is in no station, to exercise the -1 case.
        Dim IdMesaSinEstacion = CInt(Sql(Alta, Nombre("S"), IdEmpleado))

        Assert.Equal(IdEstacion, CInt(Llama("LeeEstacionDeUnaMesa", "Mesa", Mesa).Value))
        ' A name that no station holds gives 0.
        Assert.Equal(0, CInt(Llama("LeeEstacionDeUnaMesa", "Mesa", Nombre("X")).Value))

        ' The register comes from the station holding the table's name (IdCaja of that station),
        ' not from the table's own IdCaja 1.
        Assert.Equal(IdCaja, CInt(Llama("TraeCajaDeEstacion", "esteIdMesa", IdMesa).Value))
        ' The table exists but its name is in no station, which gives -1. An IdMesa that does not
        ' exist gives 0 instead.
        Assert.Equal(-1, CInt(Llama("TraeCajaDeEstacion", "esteIdMesa", IdMesaSinEstacion).Value))
        Assert.Equal(0, CInt(Llama("TraeCajaDeEstacion", "esteIdMesa", -IdMesa).Value))
    End Sub
End Class
