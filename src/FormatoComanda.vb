' Stand-in for the class Visual Studio generates from FormatoComanda.rpt (that layout is not in the repository): the kitchen ticket (saved as Comanda.rpt), the unsent lines of a table from the vComandas view.
Imports CrystalDecisions.CrystalReports.Engine

Public Class FormatoComanda
    Inherits ReportClass

    Public Sub New()
        MyBase.New()
        AgregaTabla("vComandas", "CyravanDataSet", Nothing, "IdMesa = {?EsteIdMesa} AND QueHizo = 0")

        AgregaParametro("EsteIdMesa")
        AgregaParametro("NomResto")
        AgregaParametro("DatosFiscales")
        AgregaParametro("EstaImpresora")
        AgregaParametro("EstaCaja")
        AgregaParametro("IdComanda")
        AgregaParametro("EstaFamilia")
        AgregaParametro("QuienEnvio")

        AgregaFormula("HoraImpresion", "CurrentTime")
        AgregaTexto("Text3", "")
    End Sub

End Class
