' Stand-in for the class Visual Studio generates from ChequeTicketPorPersona.rpt (that layout is not in the repository): the table's check with each line under its diner, pushed from CyravanDataSet.
Imports CrystalDecisions.CrystalReports.Engine

Public Class ChequeTicketPorPersona
    Inherits ReportClass

    Public Sub New()
        MyBase.New()
        AgregaTabla("Mesas", "CyravanDataSet", "Mesa|NumCheque|FechaHora|Personas|Descuento|IVA|Propina|Total")
        AgregaTabla("Comandas", "CyravanDataSet", "Persona|Cantidad|productos.NomProducto|Modificadores|Precio|Descuento|Monto")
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
