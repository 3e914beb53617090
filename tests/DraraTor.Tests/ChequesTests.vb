Imports System.IO
Imports System.Text
Imports System.Text.RegularExpressions
Imports System.Threading
Imports System.Xml

''' <summary>The check (J27-J31) and the payment (J32) of a table, through the running service.</summary>
Public Class ChequesTests

    ''' <summary>
    ''' Reads the stored StatusMesa of the fixture table; in these tests CierraMesa leaves it at 1
    ''' and a payment that covers the total leaves it at 2.
    ''' </summary>
    Private Shared Function Status(Mesa As MesaDePrueba) As Integer
        Return CInt(Soap.Sql("SELECT StatusMesa FROM Mesas WHERE IdMesa = @p0", Mesa.IdMesa))
    End Function

    Private Shared Function Cuenta(Texto As String, Mesa As MesaDePrueba) As Integer
        Return CInt(Soap.Sql(Texto, Mesa.IdMesa))
    End Function

    ''' <summary>A new payment of the table, as the terminal sends it.</summary>
    Private Shared Function Pago(Mesa As MesaDePrueba, Monto As Decimal, Propina As Decimal, Optional IdFPago As Integer = 0) As XElement
        ' Builds one payment element in the service namespace W. IdPago 0 and PagoPrevio 0
        ' describe a payment not yet stored, unlike the ones TraePagosDeUnaMesa returns with
        ' PagoPrevio 1. An IdFPago of 0 falls back to the table's own payment form, so only a test
        ' wanting an unusual form passes one. For example, Pago(Mesa, 100, 10) sends 100 with a
        ' tip of 10 under the table's cheque number.
        Return New XElement(W + "PagosDeUnaMesa",
            New XElement(W + "IdPago", 0), New XElement(W + "IdFPago", If(IdFPago = 0, Mesa.IdFPago, IdFPago)),
            New XElement(W + "CodFPago", ""), New XElement(W + "NombreFPago", ""), New XElement(W + "IdMesa", Mesa.IdMesa),
            New XElement(W + "Monto", Monto), New XElement(W + "Propina", Propina), New XElement(W + "NumCheque", Mesa.NumCheque),
            New XElement(W + "IdEmpleado", MesaDePrueba.IdEmpleado), New XElement(W + "SePuedeEditar", 1),
            New XElement(W + "PagoPrevio", 0), New XElement(W + "OperacionTarjeta", ""))
    End Function

    ''' <summary>
    ''' Sends every given payment in a single PagaMesa call, wrapped in one Lista element, and
    ''' returns the response text. The tests read an empty string as success and a text starting
    ''' with "Error al pagar mesa" as a failed batch.
    ''' </summary>
    Private Shared Function Paga(ParamArray Pagos() As XElement) As String
        Return Soap.Llama("PagaMesa", "PagosDeLaMesa", New XElement(W + "Lista", Pagos)).Value
    End Function

    ''' <summary>
    ''' Asks one of the cheque renderers for the table with an empty format, no per-person split and
    ''' an empty currency. The result is HTML for ImpresionCheque and base64 text for the PDF and
    ''' PNG variants.
    ''' </summary>
    Private Shared Function Cheque(Metodo As String, Mesa As MesaDePrueba) As String
        Return Soap.Llama(Metodo, "IdMesa", Mesa.IdMesa, "formatoCheque", "", "PorPersona", False, "moneda", "").Value
    End Function

    <Fact>
    Public Sub CierraMesa_TomaElChequeLoImprimeYCierraLaMesa()
        Dim Mesa As New MesaDePrueba(0)
        ' The window starts two seconds back, so a print recorded at the moment of the call, or
        ' just before it, still falls inside it.
        Dim Desde = DateTime.UtcNow.AddSeconds(-2)
        ' Numeros row 1 is read before the close, so the checks below can show that the assigned
        ' cheque number is not lower than this value and that the counter was advanced past it.
        Dim Siguiente = CInt(Soap.Sql("SELECT Valor FROM Numeros WHERE IdNumero = 1"))

        ' StatusMesa 0 and NumCheque 0 describe the table as the caller last saw it: open and
        ' without a cheque.
        Dim r = Soap.Llama("CierraMesa", "IdMesa", Mesa.IdMesa, "StatusMesa", 0, "NumCheque", 0, "PorPersona", False)

        Assert.Equal("", r.Element(W + "MensajeError").Value)
        Dim Fila = Soap.Filas("SELECT StatusMesa, NumCheque FROM Mesas WHERE IdMesa = @p0", Mesa.IdMesa).Rows(0)
        Assert.Equal(1, CInt(Fila("StatusMesa")))
        Dim NumCheque = CInt(Fila("NumCheque"))
        Assert.True(NumCheque >= Siguiente)
        Assert.True(CInt(Soap.Sql("SELECT Valor FROM Numeros WHERE IdNumero = 1")) > NumCheque)
        ' After the close, every line of the table must have QueHizo 1, so the count of lines with
        ' any other value has to be zero.
        Assert.Equal(0, Cuenta("SELECT COUNT(*) FROM Comandas WHERE IdMesa = @p0 AND QueHizo <> 1", Mesa))
        ' The lock row taken on the table while it is closed must be gone once the call returns.
        Assert.Equal(0, Cuenta("SELECT COUNT(*) FROM MesasBloqueadas WHERE IdMesa = @p0", Mesa))
        ' The check reaches the station's cheque printer.
        Assert.True(MesaDePrueba.Impresos("ChequeTicket", Desde, 1) >= 1)
    End Sub

    <Fact>
    Public Sub ImpresionCheque_DaElHtmlConLineasTotalesYNumero()
        Dim Mesa As New MesaDePrueba(1)

        Dim Html = Cheque("ImpresionCheque", Mesa)

        Assert.StartsWith("<!DOCTYPE html>", Html)
        Assert.Contains("<td>" & Mesa.Producto & "</td>", Html)
        ' 250.00 is the total of MesaDePrueba(1), the same amount the payment tests settle as 100
        ' + 150.
        Assert.Contains("<td>250.00</td>", Html)
        ' The cheque number must sit in the cell right after the EsteCheque label cell, within the
        ' same row.
        Assert.Contains("<td>EsteCheque</td><td>" & Mesa.NumCheque & "</td>", Html)
    End Sub

    <Fact>
    Public Sub ImpresionChequePDF_DaElPdfDelCheque()
        Dim Mesa As New MesaDePrueba(1)

        Dim Pdf = Convert.FromBase64String(Cheque("ImpresionChequePDF", Mesa))

        Assert.Equal("%PDF", Encoding.ASCII.GetString(Pdf, 0, 4))
        Dim Texto = MesaDePrueba.TextoDePdf(Pdf)
        Assert.Contains(Mesa.Producto, Texto)
        Assert.Contains("250.00", Texto)
        ' Text pulled from the PDF no longer has table cells, so the label and the number are
        ' matched with any whitespace between them. The trailing \s stops a cheque 12 from
        ' matching 123.
        Assert.Matches("EsteCheque\s+" & Mesa.NumCheque & "\s", Texto)
    End Sub

    <Fact>
    Public Sub ImpresionChequePNG_DaLaImagenDelCheque()
        Dim Mesa As New MesaDePrueba(1)

        Dim Png = Convert.FromBase64String(Cheque("ImpresionChequePNG", Mesa))

        Assert.Equal(New Byte() {137, 80, 78, 71, 13, 10, 26, 10}, Png.Take(8).ToArray())
        ' IHDR: width and height, big-endian; the ticket is scaled to 420 pixels wide.
        Assert.Equal(420, (CInt(Png(16)) << 24) Or (CInt(Png(17)) << 16) Or (CInt(Png(18)) << 8) Or Png(19))
        ' The height is read from bytes 20-23 in the same big-endian way. Only a lower bound is
        ' asserted, because the length of the ticket depends on its lines.
        Assert.True(((CInt(Png(20)) << 24) Or (CInt(Png(21)) << 16) Or (CInt(Png(22)) << 8) Or Png(23)) > 100)
    End Sub

    <Fact>
    Public Sub EnviaCuentaPorMail_MandaElChequeALasDirecciones()
        Dim Mesa As New MesaDePrueba(1)
        ' Messages are delivered as files into this drop folder under the repository root. The
        ' files already there are remembered so that only new messages are examined.
        Dim Buzon = IO.Path.Combine(Soap.Raiz, ".run", "correo", "new")
        Dim Antes = New HashSet(Of String)(Directory.GetFiles(Buzon))

        ' Both recipients travel in one string, separated by "; ".
        Assert.Equal("", Soap.Llama("EnviaCuentaPorMail", "ListaDeMails", "uno@cliente.example; dos@cliente.example", "IdMesa", Mesa.IdMesa).Value)

        Dim Mensaje As String = Nothing
        ' The mail may be written after the call returns, so the folder is polled up to 40 times
        ' at 250 ms, about ten seconds in all.
        For Intento = 1 To 40
            ' Takes the first new file that mentions this table's name, so mail from other tests
            ' is ignored. Carriage returns are stripped so the header and body split on a bare LF
            ' pair.
            Mensaje = Directory.GetFiles(Buzon).Where(Function(f) Not Antes.Contains(f)).Select(Function(f) File.ReadAllText(f)).
                FirstOrDefault(Function(t) t.Contains("Mesa " & Mesa.Nombre))?.Replace(vbCr, "")
            If Mensaje IsNot Nothing Then Exit For
            Thread.Sleep(250)
        Next
        Assert.NotNull(Mensaje)
        ' The header runs up to and including the first LF of the blank-line separator. For
        ' example, in "To: x\n\nbody" the pair starts at index 5, the header is "To: x\n", and the
        ' body starts with the second LF.
        Dim Cabecera = Mensaje.Substring(0, Mensaje.IndexOf(vbLf & vbLf, StringComparison.Ordinal) + 1)
        Assert.Matches("(?m)^To:.*uno@cliente\.example.*dos@cliente\.example", Cabecera)
        Assert.Contains("Subject: Cheque " & Mesa.NumCheque & " Mesa " & Mesa.Nombre, Cabecera)
        Dim Cuerpo = Mensaje.Substring(Cabecera.Length)
        ' The body may be base64 or quoted-printable. Base64 is fully decoded; for
        ' quoted-printable only soft line breaks and =3D are undone, which is enough for the
        ' product name and the amount to be found.
        If Cabecera.Contains("Content-Transfer-Encoding: base64") Then Cuerpo = Encoding.UTF8.GetString(Convert.FromBase64String(Cuerpo.Trim()))
        If Cabecera.Contains("Content-Transfer-Encoding: quoted-printable") Then Cuerpo = Cuerpo.Replace("=" & vbLf, "").Replace("=3D", "=")
        Assert.Contains(Mesa.Producto, Cuerpo)
        Assert.Contains("250.00", Cuerpo)
    End Sub

    <Fact>
    Public Sub PagaMesa_ElPagoParcialDejaLaMesaYElQueCompletaLaPaga()
        Dim Mesa As New MesaDePrueba(1)

        ' 100 is less than the table's 250, so the payment is stored but the table stays closed at
        ' status 1.
        Assert.Equal("", Paga(Pago(Mesa, 100, 10)))
        Assert.Equal(1, Status(Mesa))

        ' The terminal gets the stored payment back and sends it again with the rest, filling in the cheque.
        Dim Previos = Soap.Llama("TraePagosDeUnaMesa", "IdMesa", Mesa.IdMesa).Elements(W + "PagosDeUnaMesa").ToList()
        Assert.Single(Previos)
        Dim Previo = Previos(0)
        Assert.Equal(Mesa.IdFPago, CInt(Previo.Element(W + "IdFPago").Value))
        Assert.Equal(100.0, XmlConvert.ToDouble(Previo.Element(W + "Monto").Value))
        Assert.Equal(10.0, XmlConvert.ToDouble(Previo.Element(W + "Propina").Value))
        Assert.Equal("1", Previo.Element(W + "PagoPrevio").Value)
        Assert.Equal("1", Previo.Element(W + "SePuedeEditar").Value)
        Previo.Element(W + "NumCheque").Value = Mesa.NumCheque.ToString()

        ' The resent 100 plus the new 150 make 250, which covers the total. The table becomes
        ' paid, its tip is 10 + 5 = 15, and Pagos holds only two rows, so the resent payment is
        ' not stored a second time.
        Assert.Equal("", Paga(Previo, Pago(Mesa, 150, 5)))

        Dim Fila = Soap.Filas("SELECT StatusMesa, Propina, HoraPago FROM Mesas WHERE IdMesa = @p0", Mesa.IdMesa).Rows(0)
        Assert.Equal(2, CInt(Fila("StatusMesa")))
        Assert.Equal(15D, CDec(Fila("Propina")))
        Assert.False(IsDBNull(Fila("HoraPago")))
        Assert.Equal(2, Cuenta("SELECT COUNT(*) FROM Pagos WHERE IdMesa = @p0", Mesa))
        Assert.Equal(250D, CDec(Soap.Sql("SELECT SUM(Monto) FROM Pagos WHERE IdMesa = @p0", Mesa.IdMesa)))
        ' Paying sets every line of the table to QueHizo 2.
        Assert.Equal(0, Cuenta("SELECT COUNT(*) FROM Comandas WHERE IdMesa = @p0 AND QueHizo <> 2", Mesa))
        Assert.Equal(0, Cuenta("SELECT COUNT(*) FROM MesasBloqueadas WHERE IdMesa = @p0", Mesa))
    End Sub

    <Fact>
    Public Sub PagaMesa_NoRepiteLaPagada()
        Dim Mesa As New MesaDePrueba(1)
        ' A paid table takes no further payment.
        Assert.Equal("", Paga(Pago(Mesa, 250, 0)))
        Assert.Equal(2, Status(Mesa))
        ' A second payment on a paid table still returns no error, but no new row is added to
        ' Pagos.
        Assert.Equal("", Paga(Pago(Mesa, 250, 0)))
        Assert.Equal(1, Cuenta("SELECT COUNT(*) FROM Pagos WHERE IdMesa = @p0", Mesa))
    End Sub

    <Fact>
    Public Sub PagaMesa_UnPagoQueFallaNoDejaLaMesaBloqueada()
        Dim Mesa As New MesaDePrueba(1)

        ' IdFPago 40000 does not fit Pagos.IdFPago (smallint), so the payment batch fails.
        Assert.StartsWith("Error al pagar mesa", Paga(Pago(Mesa, 250, 0, IdFPago:=40000)))

        ' The failed batch must not leave the lock row behind; the retry below can only pay the
        ' table because of that.
        Assert.Equal(0, Cuenta("SELECT COUNT(*) FROM MesasBloqueadas WHERE IdMesa = @p0", Mesa))
        Assert.Equal("", Paga(Pago(Mesa, 250, 0)))
        Assert.Equal(2, Status(Mesa))
    End Sub

    <Fact>
    Public Sub TraePagosDeUnaMesa_LosPagosDeOlaPagoNoSeEditan()
        Dim Mesa As New MesaDePrueba(1)
        ' The payment is inserted straight into the database, bypassing the service, so that
        ' TraePagosDeUnaMesa has a row to return.
        Soap.Sql("INSERT Pagos(IdMesa, IdFPago, Monto, Propina) VALUES(@p0, @p1, 250, 0)", Mesa.IdMesa, Mesa.IdFPago)
        ' Parameter 495 is OlaPago's payment form (492 is its store id).
        Dim Anterior = MesaDePrueba.CambiaParametro(495, "F" & Mesa.IdEstacion)
        Try
            Dim Pagos = Soap.Llama("TraePagosDeUnaMesa", "IdMesa", Mesa.IdMesa).Elements(W + "PagosDeUnaMesa").ToList()
            Assert.Single(Pagos)
            ' With that parameter set to this station's form, the returned payment is marked as
            ' not editable.
            Assert.Equal("0", Pagos(0).Element(W + "SePuedeEditar").Value)
        Finally
            MesaDePrueba.CambiaParametro(495, Anterior)
        End Try
    End Sub

    <Fact>
    Public Sub ImpresionCheque_ElQRDelClienteLlevaElNumeroDeCheque()
        Dim Mesa As New MesaDePrueba(1)
        ' Both parameters are changed here and restored in Finally. With these values the cheque
        ' carries a QR image whose decoded content must be the cheque number.
        Dim Qr = MesaDePrueba.CambiaParametro(400, "1")
        Dim Formato = MesaDePrueba.CambiaParametro(303, "[NumCheque]")
        Try
            Dim Html = Cheque("ImpresionCheque", Mesa)
            ' The QR goes on the cheque resized to 200 by 200.
            Dim Imagen = Regex.Match(Html, "data:image/bmp;base64,([A-Za-z0-9+/=]+)")
            Assert.True(Imagen.Success)
            Dim Bytes = Convert.FromBase64String(Imagen.Groups(1).Value)
            ' Offset 18 of a BMP header holds the image width as a 32-bit integer.
            Assert.Equal(200, BitConverter.ToInt32(Bytes, 18))
            Assert.Equal(Mesa.NumCheque.ToString(), MesaDePrueba.LeeQr(Bytes, ".bmp"))
        Finally
            MesaDePrueba.CambiaParametro(400, Qr)
            MesaDePrueba.CambiaParametro(303, Formato)
        End Try
    End Sub

End Class
