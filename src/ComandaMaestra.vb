' Stand-in for the class Visual Studio generates from ComandaMaestra.rpt (that layout is not in the repository): the master kitchen ticket, the unsent lines of a table of one family (EstaFamilia) that go in the master comanda, pushed from CyravanDataSet.
Imports CrystalDecisions.CrystalReports.Engine

Public Class ComandaMaestra
    Inherits ReportClass

    Public Sub New()
        MyBase.New()
        AgregaTabla("Mesas", "CyravanDataSet", "Mesa")
        AgregaTabla("Comandas", "CyravanDataSet", "Cantidad|productos.NomProducto|Modificadores|Tiempo|Persona",
                    "QueHizo = 0 AND {productos.GrupoProductos.Familia} = '{?EstaFamilia}' AND {productos.GrupoProductos.IncluirEnComandaMaestra} = 'True'")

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
