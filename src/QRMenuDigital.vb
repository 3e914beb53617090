' Stand-in for the class Visual Studio generates from QRMenuDigital.rpt (that layout is not in the repository): the digital-menu QR of a table, an image pushed from dsImageReport.
Imports CrystalDecisions.CrystalReports.Engine

Public Class QRMenuDigital
    Inherits ReportClass

    Public Sub New()
        MyBase.New()
        AgregaTabla("Image", "dsImageReport", "Name|Photo")
        AgregaSeccion("QRURLMenuDigital")
    End Sub

End Class
