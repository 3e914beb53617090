' Holds one snapshot of dashboard figures as public fields: dates, sale totals, averages, counts
' of people, tables, cancelled folios and deleted products, plus an error message text. It has no
' logic of its own, so whatever code builds it must fill every field.
Namespace BLL
Public Class DatosTablero
    Public FechaDelDia As Date
    Public UltimoMovimiento As Date
    Public VentaTotal As Double
    Public VentaPagada As Double
    Public VentaPagadaVsSemanaPasada As Double
    Public PersonasEnMesas As Integer
    Public PersonasAtendidas As Integer
    Public ChequePromedio As Double
    Public PromedioPorPersona As Double
    Public PromedioAtencion As Double
    Public OcupacionActual As Double
    Public MesasSinPagar As Integer
    Public PorCobrar As Double
    Public Descuentos As Double
    Public FoliosCancelados As Integer
    Public ProductosEliminados As Integer
    Public VentaNetaDelMes As Double
    Public HastaQueHora As Date
    Public MensajeDeError As String
End Class
End Namespace
