' Stand-in for the class Visual Studio generates from ChequeTicket.rpt (that layout is not in the repository): the table's check, its lines and totals, pushed from CyravanDataSet.
Imports CrystalDecisions.CrystalReports.Engine

Public Class ChequeTicket
    Inherits ReportClass

    Public Sub New()
        MyBase.New()
        AgregaTabla("Mesas", "CyravanDataSet", "Mesa|NumCheque|FechaHora|Personas|Descuento|IVA|Propina|Total")
        AgregaTabla("Comandas", "CyravanDataSet", "Cantidad|productos.NomProducto|Modificadores|Precio|Descuento|Monto")
        AgregaParametro("EstaMesa")
        AgregaParametro("NomResto")
        AgregaParametro("DatosFiscales")
        AgregaParametro("EsteCheque")
        AgregaParametro("MensajeEnCheques")
        AgregaParametro("TiposDeCambio")
        AgregaParametro("NombresTipoDeCambio")
        AgregaParametro("LeyendaFacturacion")

        AgregaSubreporte("QRCliente", "Image", "dsImageReport")
        For Each qr As String In New String() {"QRFacturacionIC", "QREncuesta", "QRMercadoPago", "QRAdomicilio", "QROlaPago"}
            AgregaSubreporte(qr, "Image", "dsImageReport")
            AgregaSeccion(qr)
        Next
    End Sub

End Class
