Imports System.IO
Imports System.Threading

''' <summary>Kitchen printing (J23, J24) and the digital-menu QR (J34), through the running service and CUPS.</summary>
Public Class ImpresionTests

    <Fact>
    Public Sub ImprimeComanda_ImprimeEnLaEstacionYMarcaEnviadas()
        Dim Mesa As New MesaDePrueba(0)
        ' A drink on the same table too, and the station's printer takes the master comandas of both families.
        Dim Bebida = "Bebida " & Mesa.Nombre
        Dim IdGrupo = CInt(Soap.Sql("INSERT GrupoProductos(CodigoGrupo, NomGrupo, Familia, IncluirEnComandaMaestra) VALUES(@p0, @p0, 'B', 1); SELECT SCOPE_IDENTITY()", "B" & Mesa.Nombre))
        Dim IdBebida = CInt(Soap.Sql("INSERT Productos(CodigoProducto, NomProducto, Precio, Iva, IdGrupo) VALUES(@p0, @p1, 30, 0.16, @p2); SELECT SCOPE_IDENTITY()", "B" & Mesa.Nombre, Bebida, IdGrupo))
        Soap.Sql("INSERT Comandas(IdMesa, NumComanda, IdProducto, Cantidad, Precio, Descuento, Monto, IVA, IdEmpleado, QueHizo, AQueHora, Modificadores, Tiempo, Persona, CodigosModificadores) " &
                 "VALUES(@p0, 1, @p1, 1, 30, 0, 30, 4.14, @p2, 0, GETDATE(), '', 1, 1, '')", Mesa.IdMesa, IdBebida, MesaDePrueba.IdEmpleado)
        Soap.Sql("UPDATE ImpresorasPorEstacion SET ImprimeComandaMaestra = 'AB' WHERE IdEstacion = @p0", Mesa.IdEstacion)
        Dim Desde = DateTime.UtcNow.AddSeconds(-2)
        Dim Anterior = MesaDePrueba.CambiaParametro(48, "1"), AnteriorB = MesaDePrueba.CambiaParametro(49, "1")
        Try
            Dim r = Soap.Llama("ImprimeComanda", "IdMesa", Mesa.IdMesa, "NumeroDeCheque", 0)

            Assert.Equal("", r.Element(W + "MensajeError").Value)
            Assert.Equal(0, CInt(Soap.Sql("SELECT COUNT(*) FROM Comandas WHERE IdMesa = @p0 AND (QueHizo <> 6 OR Enviada IS NULL)", Mesa.IdMesa)))
            ' The station's printer (2 copies) gets the comanda of the lines and the master comandas.
            Assert.True(MesaDePrueba.Impresos("FormatoComanda", Desde, 2) >= 2)
            Assert.True(MesaDePrueba.Impresos("ComandaMaestra", Desde, 4) >= 4)
            ' Each master comanda lists only the lines of its family.
            Dim Maestras = MesaDePrueba.TextosImpresos(Desde).Where(Function(t) t.Contains("COMANDA MAESTRA") AndAlso t.Contains(Mesa.Nombre)).ToList()
            Dim Alimentos = Maestras.Where(Function(t) t.Contains("ALIMENTOS")).ToList(), Bebidas = Maestras.Where(Function(t) t.Contains("BEBIDAS")).ToList()
            Assert.Equal(2, Alimentos.Count)
            Assert.Equal(2, Bebidas.Count)
            Assert.All(Alimentos, Sub(t) Assert.True(t.Contains(Mesa.Producto) AndAlso Not t.Contains(Bebida)))
            Assert.All(Bebidas, Sub(t) Assert.True(t.Contains(Bebida) AndAlso Not t.Contains(Mesa.Producto)))
        Finally
            MesaDePrueba.CambiaParametro(48, Anterior)
            MesaDePrueba.CambiaParametro(49, AnteriorB)
        End Try
    End Sub

    <Fact>
    Public Sub AvisosACocina_ImprimeElTiempoYLoMandaAlKDS()
        Dim Mesa As New MesaDePrueba(0, Tiempo:=2)
        Dim Desde = DateTime.UtcNow.AddSeconds(-2)
        Dim Familia = MesaDePrueba.CambiaParametro(51, "T")
        Dim Kds = MesaDePrueba.CambiaParametro(100, "S")
        Try
            Assert.Equal("", Soap.Llama("AvisosACocina", "IdMesa", Mesa.IdMesa, "Tiempo", 2).Value)

            Assert.True(MesaDePrueba.Impresos("AvisoACocina", Desde, 1) >= 1)
            Assert.Equal(1, CInt(Soap.Sql("SELECT COUNT(*) FROM AvisosAKDS WHERE Mensaje LIKE @p0", "%<h1>2</h1>%<h1>" & Mesa.Nombre & "</h1>%")))
            ' A course with no lines prints nothing.
            Assert.Equal("", Soap.Llama("AvisosACocina", "IdMesa", Mesa.IdMesa, "Tiempo", 3).Value)
            Assert.Equal(0, CInt(Soap.Sql("SELECT COUNT(*) FROM AvisosAKDS WHERE Mensaje LIKE @p0", "%<h1>3</h1>%<h1>" & Mesa.Nombre & "</h1>%")))
        Finally
            MesaDePrueba.CambiaParametro(51, Familia)
            MesaDePrueba.CambiaParametro(100, Kds)
        End Try
    End Sub

    <Fact>
    Public Sub QRMenuDigital_DaLaImagenDeLaUrlDelMenu()
        Dim Mesa As New MesaDePrueba(0)
        Dim Url = "http://menu.example/carta?r=" & Mesa.Nombre
        Dim Anterior = MesaDePrueba.CambiaParametro(93, Url)
        Try
            Dim Imagen = Convert.FromBase64String(Soap.Llama("QRMenuDigital", "IdMesa", Mesa.IdMesa, "Imprime", False).Value)
            Assert.Equal(Url & "&IdMesa=" & Mesa.IdMesa, MesaDePrueba.LeeQr(Imagen, ".bmp"))
            ' Without the URL the terminal gets the reason instead of an image.
            MesaDePrueba.CambiaParametro(93, "")
            Assert.Contains("93", Soap.Llama("QRMenuDigital", "IdMesa", Mesa.IdMesa, "Imprime", False).Value)
        Finally
            MesaDePrueba.CambiaParametro(93, Anterior)
        End Try
    End Sub

End Class

''' <summary>
''' A table of its own for one test: a station (with its register) whose printers are the CUPS queue that Impresoras lists, a food
''' group and product sent to that printer (2 copies), a payment form, and the table with one line (2 × 125.00 = 250.00); a closed
''' table (Status 1) gets its own number as its cheque.
''' </summary>
Friend Class MesaDePrueba
    Public Const IdEmpleado As Integer = 9301
    Public ReadOnly IdMesa, IdEstacion, IdFPago, NumCheque As Integer
    Public ReadOnly Nombre, Producto As String
    ''' <summary>The printer a station chooses: the first CUPS queue that Impresoras lists.</summary>
    Public Shared ReadOnly Cola As String = Soap.Llama("Impresoras").Elements(W + "string").First().Value

    Private Shared ReadOnly Azar As New Random()

    Public Sub New(Status As Integer, Optional Tiempo As Integer = 1)
        Dim n As Integer
        SyncLock Azar
            n = Azar.Next(100000, 999999)
        End SyncLock
        IdEstacion = n
        Me.NumCheque = If(Status = 0, 0, n)
        Nombre = "PZ" & n
        Producto = "Platillo " & Nombre
        If CInt(Soap.Sql("SELECT COUNT(*) FROM Empleados WHERE IdEmpleado = @p0", IdEmpleado)) = 0 Then
            Soap.Sql("INSERT Empleados(IdEmpleado, NumEmpleado, PassEncriptado, Nombre, Apellidos, IdPerfil) VALUES(@p0, @p0, EncryptByPassPhrase(@p1, CONVERT(varchar(50), '0000')), 'Prueba', 'Cheques', 1)", IdEmpleado, FraseEmpleados)
        End If
        Soap.Sql("INSERT Cajas(IdCaja, Descripcion, ImpresoraCheques) VALUES(@p0, @p1, @p2)", n, "Caja " & Nombre, Cola)
        Soap.Sql("INSERT Estaciones(IdEstacion, Descripcion, IdCaja, ImpresoraCheques) VALUES(@p0, @p1, @p0, @p2)", n, Nombre, Cola)
        Soap.Sql("INSERT EstacionesMesas(IdEstacion, Mesa) VALUES(@p0, @p1)", n, Nombre)
        Soap.Sql("INSERT Impresoras(IdImpresora) VALUES(@p0)", n)
        Soap.Sql("INSERT ImpresorasPorEstacion(IdImpresora, IdEstacion, NombreEnEstacion, ImprimeComandaMaestra, Copias) VALUES(@p0, @p0, @p1, 'A', 2)", n, Cola)
        Dim IdGrupo = CInt(Soap.Sql("INSERT GrupoProductos(CodigoGrupo, NomGrupo, Familia, IncluirEnComandaMaestra) VALUES(@p0, @p0, 'A', 1); SELECT SCOPE_IDENTITY()", Nombre))
        Dim IdProducto = CInt(Soap.Sql("INSERT Productos(CodigoProducto, NomProducto, Precio, Iva, IdGrupo) VALUES(@p0, @p1, 125, 0.16, @p2); SELECT SCOPE_IDENTITY()", Nombre, Producto, IdGrupo))
        Soap.Sql("INSERT ImpresorasPorGrupoProducto(IdImpresora, IdGrupo) VALUES(@p0, @p1)", n, IdGrupo)
        IdFPago = CInt(Soap.Sql("INSERT FPagos(CodFPago, NombreFPago) VALUES(@p0, @p1); SELECT SCOPE_IDENTITY()", "F" & n, "Efectivo " & Nombre))
        ' The table belongs to this machine's register, so its printers are chosen by station.
        Dim IdCaja = CInt(Soap.Llama("CajaAutorizada").Element(W + "IdCaja").Value)
        IdMesa = CInt(Soap.Sql("INSERT Mesas(NumCheque, FechaDelDia, Mesa, FechaHora, Personas, IdEmpleado, Total, Descuento, IVA, Propina, StatusMesa, NumFactura, VieneDel, IdCaja, IdCliente, IdDescuento, IdPrecioEspecial, CambioAMesa) " &
                               "VALUES(@p0, GETDATE(), @p1, GETDATE(), 2, @p2, 250, 0, 34.48, 0, @p3, 0, 0, @p4, 0, 0, 0, ''); SELECT SCOPE_IDENTITY()", Me.NumCheque, Nombre, IdEmpleado, Status, IdCaja))
        Soap.Sql("INSERT Comandas(IdMesa, NumComanda, IdProducto, Cantidad, Precio, Descuento, Monto, IVA, IdEmpleado, QueHizo, AQueHora, Modificadores, Tiempo, Persona, CodigosModificadores) " &
                 "VALUES(@p0, 1, @p1, 2, 125, 0, 250, 34.48, @p2, @p3, GETDATE(), '', @p4, 1, '')", IdMesa, IdProducto, IdEmpleado, If(Status = 0, 0, 1), Tiempo)
    End Sub

    ''' <summary>Sets parameter Id and returns its value from before.</summary>
    Public Shared Function CambiaParametro(Id As Integer, Valor As String) As String
        Dim Anterior = Soap.Sql("SELECT Valor FROM Parametros WHERE IdParametro = @p0", Id)
        Soap.Sql("UPDATE Parametros SET Valor = @p1 WHERE IdParametro = @p0", Id, Valor)
        Return If(IsDBNull(Anterior), Nothing, CStr(Anterior))
    End Function

    ''' <summary>
    ''' How many jobs of the report Titulo CUPS has written as PDF since Desde (cups-pdf names the file after the job
    ''' title, the report's name), waiting up to 30 s for Cuantos of them. Their text is not readable: the glyphs reach
    ''' the PDF as outlines.
    ''' </summary>
    Public Shared Function Impresos(Titulo As String, Desde As DateTime, Cuantos As Integer) As Integer
        Dim Hay = 0
        For Intento = 1 To 60
            Hay = Directory.GetFiles("/var/spool/cups-pdf", Titulo & "_*.pdf", SearchOption.AllDirectories).
                Count(Function(f) File.GetLastWriteTimeUtc(f) >= Desde)
            If Hay >= Cuantos Then Exit For
            Thread.Sleep(500)
        Next
        Return Hay
    End Function

    ''' <summary>The text of the documents of the jobs CUPS received since Desde: it keeps each one, as sent, in its spool folder.</summary>
    Public Shared Function TextosImpresos(Desde As DateTime) As List(Of String)
        Return Directory.GetFiles("/var/spool/cups", "d*").Where(Function(f) File.GetLastWriteTimeUtc(f) >= Desde).Select(Function(f) TextoDePdf(File.ReadAllBytes(f))).ToList()
    End Function

    Public Shared Function TextoDePdf(Pdf As Byte()) As String
        Dim Archivo = Path.GetTempFileName()
        File.WriteAllBytes(Archivo, Pdf)
        Try
            Return Ejecuta("pdftotext", "-layout """ & Archivo & """ -").Trim()
        Finally
            File.Delete(Archivo)
        End Try
    End Function

    ''' <summary>What zbarimg reads from the image (raw text of its first code).</summary>
    Public Shared Function LeeQr(Imagen As Byte(), Extension As String) As String
        Dim Archivo = Path.GetTempFileName() & Extension
        File.WriteAllBytes(Archivo, Imagen)
        Try
            Return Ejecuta("zbarimg", "-q --raw """ & Archivo & """").Trim()
        Finally
            File.Delete(Archivo)
        End Try
    End Function

    Private Shared Function Ejecuta(Programa As String, Argumentos As String) As String
        Dim Info As New ProcessStartInfo(Programa, Argumentos) With {.UseShellExecute = False, .RedirectStandardOutput = True}
        Using Proceso = Process.Start(Info)
            Dim Salida = Proceso.StandardOutput.ReadToEnd()
            Proceso.WaitForExit()
            Return Salida
        End Using
    End Function
End Class
