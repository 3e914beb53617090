' Loads every payment method from the FPagos table in a fixed display order. Reading ListaDeFPago
' calls LeeTodasLasFPago. That method rebuilds the private list on each access, with one
' FormasDePago object per row holding its values in the FormaDePago structure. NULL columns get
' defaults instead of failing. Errors are logged, and the list stays empty or partial.
Imports System.Data.SqlClient

Namespace BLL
Public Class FormasDePago
    ''' <summary>
    ''' The flags tell what kind of payment it is: cash, foreign currency, card, or accounts
    ''' receivable. TipoDeCambio is the exchange rate.
    ''' </summary>
    Structure SFPago
        Public IdFPago As Integer
        Public NombreFPago As String
        Public CodFPago As String
        Public EsEfectivo As Boolean
        Public EsExtranjera As Boolean
        Public TipoDeCambio As Double
        Public EsCxC As Boolean
        Public EsTarjeta As Boolean
    End Structure

    Public FormaDePago As SFPago
    Private _ListaDeFPago As List(Of FormasDePago)


    ''' <summary>
    ''' CodFPago is not set here, so it stays Nothing until LeeTodasLasFPago fills it.
    ''' </summary>
    Public Sub New()
        With FormaDePago
            .IdFPago = 0
            .NombreFPago = ""
            .EsEfectivo = False
            .EsExtranjera = False
            .TipoDeCambio = 0
            .EsCxC = False
            .EsTarjeta = False
        End With
    End Sub

    ''' <summary>
    ''' CodFPago is not among these parameters; only LeeTodasLasFPago fills it.
    ''' </summary>
    Public Sub New(ByVal IdFPago As Integer, ByVal NombreFPago As String, ByVal EsEfectivo As Boolean, ByVal EsExtranjera As Boolean,
                    ByVal TipoDeCambio As Double, ByVal EsCxC As Boolean, ByVal EsTarjeta As Boolean)

        With FormaDePago
            .IdFPago = IdFPago
            .NombreFPago = NombreFPago
            .EsEfectivo = EsEfectivo
            .EsExtranjera = EsExtranjera
            .TipoDeCambio = TipoDeCambio
            .EsCxC = EsCxC
            .EsTarjeta = EsTarjeta
        End With
    End Sub

    ''' <summary>
    ''' Each read queries the database again; the result must be cast to List(Of FormasDePago).
    ''' </summary>
    Public ReadOnly Property ListaDeFPago As Object
        Get
            LeeTodasLasFPago()
            Return _ListaDeFPago
        End Get
    End Property

    Private Sub LeeTodasLasFPago()
        _ListaDeFPago = New List(Of FormasDePago)
        Dim conn As New SqlConnection(System.Configuration.ConfigurationManager.ConnectionStrings("CyravanConnectionString").ConnectionString)
        Dim cmd As New SqlCommand
        Dim dr As SqlDataReader = Nothing

        cmd.Connection = conn

        ' Domestic methods come before foreign ones. Within each group, cash comes first, then
        ' cards, then everything else, and methods not marked EsCxC come before those that are.
        ' Name breaks any remaining ties. In SQL Server, NULL flags sort first when ascending and
        ' last when descending.
        cmd.CommandText = "SELECT * FROM FPagos ORDER BY EsExtranjera, EsEfectivo DESC, EsTarjeta DESC, EsCxC, NombreFPago"
        Try
            conn.Open()
            dr = cmd.ExecuteReader
            If dr.HasRows Then
                Do While dr.Read

                    ' FormaDePago is a field, so the With block below changes this object's own
                    ' structure in place.
                    Dim MiFPago As New FormasDePago
                    With MiFPago.FormaDePago
                        .IdFPago = CInt(dr("IdFPago"))
                        .NombreFPago = CStr(dr("NombreFPago"))
                        .CodFPago = ""
                        ' Each nullable column gets a default first (empty text, False or 0) and
                        ' is overwritten only when the value is not NULL.
                        If Not IsDBNull(dr("CodFPago")) Then .CodFPago = CStr(dr("CodFPago"))

                        .EsEfectivo = False
                        If Not IsDBNull(dr("EsEfectivo")) Then .EsEfectivo = CBool(dr("EsEfectivo"))

                        .EsExtranjera = False
                        If Not IsDBNull(dr("EsExtranjera")) Then .EsExtranjera = CBool(dr("EsExtranjera"))

                        .TipoDeCambio = 0
                        ' A NULL exchange rate becomes 0, the same value as an unset one.
                        If Not IsDBNull(dr("TipoDeCambio")) Then .TipoDeCambio = CDbl(dr("TipoDeCambio"))

                        .EsCxC = False
                        If Not IsDBNull(dr("EsCxC")) Then .EsCxC = CBool(dr("EsCxC"))

                        .EsTarjeta = False
                        If Not IsDBNull(dr("EsTarjeta")) Then .EsTarjeta = CBool(dr("EsTarjeta"))
                    End With
                    _ListaDeFPago.Add(MiFPago)
                Loop
            End If

        Catch ex As Exception
            ' Errors are logged, not raised, so callers see only the rows loaded before the
            ' failure.
            LogErrores.EscribeError("Error LeeTodasLasFPago" + ex.Message, "O")
        Finally
            If conn.State = ConnectionState.Open Then conn.Close()
        End Try
    End Sub
End Class
End Namespace
