' Stand-in for the class Visual Studio generates from AvisoACocina.rpt (that layout is not in the repository): the notice that tells the kitchen to fire a course of a table; it has no data source.
Imports CrystalDecisions.CrystalReports.Engine

Public Class AvisoACocina
    Inherits ReportClass

    Public Sub New()
        MyBase.New()
        AgregaParametro("EsteTiempo")
        AgregaParametro("EstaMesa")
    End Sub

End Class
