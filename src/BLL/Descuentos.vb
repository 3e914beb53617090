' Loads the active discounts from the Descuentos table into a list. Each row becomes its own
' Descuentos object, and that object holds the row's values in its SDescuento structure.
' TraeDescuentos opens and closes its own connection on each call.
Namespace BLL
Public Class Descuentos
    ''' <summary>
    ''' One discount row; Descuento is the amount, and Tipo tells how that amount is applied.
    ''' </summary>
    Structure Descuento
        Public IdDescuento As Integer
        Public CveDescuento As String
        Public DescripcionDescuento As String
        Public Tipo As Integer
        Public Descuento As Double
    End Structure

    Public SDescuento As Descuento
    Private _ListaDeDescuentos As List(Of Descuentos)

    ''' <summary>
    ''' Empty discount: zero id and amount, blank texts, and Tipo 2 as its default kind.
    ''' </summary>
    Public Sub New()
        With SDescuento
            .IdDescuento = 0
            .CveDescuento = ""
            .DescripcionDescuento = ""
            .Tipo = 2
            .Descuento = 0
        End With
    End Sub

    Public Sub New(ByVal IdDescuento As Integer, ByVal CveDescuento As String,
                   ByVal DescripcionDescuento As String, ByVal Tipo As Integer,
                   ByVal Descuento As Double)
        With SDescuento
            .IdDescuento = IdDescuento
            .CveDescuento = CveDescuento
            .DescripcionDescuento = DescripcionDescuento
            .Tipo = Tipo
            .Descuento = Descuento
        End With
    End Sub

    ''' <summary>
    ''' Builds a new list on every call; no result is cached between calls.
    ''' </summary>
    Public Function TraeDescuentos() As List(Of Descuentos)
        Dim Lista As New List(Of Descuentos)
        Dim conn As New Data.SqlClient.SqlConnection(System.Configuration.ConfigurationManager.ConnectionStrings("CyravanConnectionString").ConnectionString)
        Dim cmd As New Data.SqlClient.SqlCommand
        Dim dr As Data.SqlClient.SqlDataReader = Nothing
        cmd.Connection = conn
        ' Rows whose Inactivo is NULL count as active, the same as rows where it is 0.
        cmd.CommandText = "SELECT * FROM Descuentos WHERE Inactivo IS NULL OR Inactivo = 0"
        Try
            conn.Open()
            dr = cmd.ExecuteReader
            If dr.HasRows Then
                Do While dr.Read
                    ' A NULL in any of these five columns makes the cast throw; the loop then
                    ' stops, and only the rows read before it stay in the list.
                    Lista.Add(New Descuentos(CInt(dr("IdDescuento")), CStr(dr("CveDescuento")), CStr(dr("DescripcionDescuento")), CInt(dr("Tipo")), CDbl(dr("Descuento"))))
                Loop
            End If
        Catch ex As Exception
            ' Errors are logged and not rethrown, so the caller gets an empty or partial list
            ' rather than an exception.
            LogErrores.EscribeError("Error TraeDescuentos" + ex.Message, "O")
        Finally
            If conn.State = ConnectionState.Open Then conn.Close()
        End Try
        Return Lista
    End Function
End Class
End Namespace
