Imports System.Globalization

''' <summary>J35: the manager's dashboard, from the tables, lines and cancellations of the business day.</summary>
Public Class TableroTests

    <Fact>
    Public Sub Tablero_CifrasDelDiaDeUnMesero()
        ' A waiter of this test only; its tables of earlier runs would add to the figures.
        Const Mesero As Integer = 31301
        Sql("DELETE CancelacionComandas WHERE IdMesa IN (SELECT IdMesa FROM Mesas WHERE IdEmpleado = @p0); DELETE Comandas WHERE IdMesa IN (SELECT IdMesa FROM Mesas WHERE IdEmpleado = @p0); DELETE Mesas WHERE IdEmpleado = @p0", Mesero)
        Dim Dia = Date.ParseExact(CStr(Sql("SELECT Valor FROM Parametros WHERE IdParametro = 6")), "dd/MM/yyyy", CultureInfo.InvariantCulture)
        Dim Mesa = Function(Status As Integer, NumCheque As Integer, Fecha As Date, Personas As Integer, Total As Decimal, Descuento As Object, IVA As Object, Llega As Date, Paga As Object) _
            CInt(Sql("INSERT Mesas(NumCheque, FechaDelDia, Mesa, FechaHora, Personas, IdEmpleado, Total, Descuento, IVA, StatusMesa, NumFactura, VieneDel, HoraPago) VALUES(@p0, @p1, @p2, @p3, @p4, @p5, @p6, @p7, @p8, @p9, 0, 0, @p10); SELECT SCOPE_IDENTITY()",
                     NumCheque, Fecha, "T" & NumCheque, Llega, Personas, Mesero, Total, Descuento, IVA, Status, Paga))
        Dim a = Dia.AddHours(12)
        Dim Pagada1 = Mesa(2, 1, Dia, 2, 100, 10D, 16D, a, a.AddMinutes(30))
        Dim Pagada2 = Mesa(2, 2, Dia, 3, 200, Nothing, 32D, a.AddHours(1), a.AddHours(2))
        Mesa(1, 3, Dia, 4, 50, Nothing, Nothing, a.AddHours(2), Nothing)
        Mesa(0, 0, Dia, 1, 30, 5D, Nothing, a.AddHours(2), Nothing)
        Mesa(4, 77, Dia, 2, 40, Nothing, Nothing, a, Nothing)
        Mesa(3, 0, Dia, 2, 60, Nothing, Nothing, a, Nothing)
        Mesa(2, 9, Dia.AddDays(-7), 2, 150, Nothing, 24D, a.AddDays(-7), a.AddDays(-7).AddHours(1))
        Sql("INSERT Comandas(IdMesa, NumComanda, IdProducto, Cantidad, Precio, Descuento, Monto, IVA, IdEmpleado, QueHizo, AQueHora) VALUES(@p0, 1, 1, 1, 100, 0, 100, 16, @p1, 1, @p2)", Pagada1, Mesero, a.AddHours(3).AddMinutes(20))
        For Each QueHizo In {4, 6, 5}
            Sql("INSERT CancelacionComandas(IdMesa, IdEmpleado, QueHizo, AQueHora) VALUES(@p0, @p1, @p2, @p3)", Pagada2, Mesero, QueHizo, a)
        Next

        Dim r = Llama("Tablero", "IdEmpleado", Mesero)
        Dim V = Function(Campo As String) r.Element(W + Campo).Value
        Assert.Equal("", V("MensajeDeError"))
        Assert.Equal(Dia, Date.Parse(V("FechaDelDia"), CultureInfo.InvariantCulture))
        Assert.Equal(a.AddHours(3).AddMinutes(20), Date.Parse(V("UltimoMovimiento"), CultureInfo.InvariantCulture))
        ' Sales are tables at status 0-2; paid ones are at 2; 0 and 1 are still to be paid.
        Assert.Equal("380|300|100|15", String.Join("|", {"VentaTotal", "VentaPagada", "VentaPagadaVsSemanaPasada", "Descuentos"}.Select(V)))
        Assert.Equal("5|5|2|80", String.Join("|", {"PersonasEnMesas", "PersonasAtendidas", "MesasSinPagar", "PorCobrar"}.Select(V)))
        ' Average check, per person and minutes from arrival to payment.
        Assert.Equal("150|60|45", String.Join("|", {"ChequePromedio", "PromedioPorPersona", "PromedioAtencion"}.Select(V)))
        Assert.Equal("1|2", V("FoliosCancelados") & "|" & V("ProductosEliminados"))
        ' Net (less IVA) paid sales of the month up to the day; last week's table counts when in the same month.
        Dim Neto = 84 + 168 + If(Dia.AddDays(-7).Month = Dia.Month, 126, 0)
        Assert.Equal(CStr(Neto), V("VentaNetaDelMes"))
    End Sub
End Class
