' Stand-in for the class Visual Studio generates from ChequeFormasDePago.rpt (that layout is not in the repository): the payment slip, the table's payments by payment form, pushed from CyravanDataSet.
Imports CrystalDecisions.CrystalReports.Engine

Public Class ChequeFormasDePago
    Inherits ReportClass

    Public Sub New()
        MyBase.New()
        AgregaTabla("Mesas", "CyravanDataSet", "Mesa|NumCheque|Total|Propina")
        AgregaTabla("Pagos", "CyravanDataSet", "FPagos.NombreFPago|Monto|Propina|NumeroTarjeta|Aprobacion")

        AgregaParametro("EstaMesa")
    End Sub

End Class
