' Loads the active employees and decrypts their passwords inside SQL Server. Reading
' ListaDeEmpleados runs LeeTodosEmpleados. That call queries the Empleados table and rebuilds the
' private list with one Empleados object per row, each holding its data in the Empleado structure.
' The passphrase field feeds the query's DecryptByPassPhrase call. Any database error is logged,
' and the list stays empty or partial.
Namespace BLL
Public Class Empleados
    Structure SEmpleado
        Public IdEmpleado As Integer
        Public NumEmpleado As Integer
        Public Password As String
        Public Nombre As String
        Public Apellidos As String
        Public IdPerfil As Integer
        Public Inactivo As Boolean
    End Structure
    Public Empleado As SEmpleado
    Private _ListaDeEmpleados As List(Of Empleados)
    Private LaFraseDeEmpleados As String = "<EMPLOYEE_PASSPHRASE>"

    Public Sub New()
        With Empleado
            .IdEmpleado = 0
            .NumEmpleado = 0
            .Password = ""
            .Nombre = ""
            .Apellidos = ""
            .IdPerfil = 0
            .Inactivo = False
        End With
    End Sub

    Public Sub New(ByVal IdEmpleado As Integer, ByVal NumEmpleado As Integer, ByVal Password As String,
                   ByVal Nombre As String, ByVal Apellidos As String,
                   ByVal IdPerfil As Integer, ByVal Inactivo As Boolean)
        With Empleado
            .IdEmpleado = IdEmpleado
            .NumEmpleado = NumEmpleado
            .Password = Password
            .Nombre = Nombre
            .Apellidos = Apellidos
            .IdPerfil = IdPerfil
            .Inactivo = Inactivo
        End With
    End Sub

    ''' <summary>
    ''' Each read queries the database again and replaces the list. It is typed Object, so callers
    ''' must cast it to List(Of Empleados).
    ''' </summary>
    Public ReadOnly Property ListaDeEmpleados As Object
        Get
            LeeTodosEmpleados()
            Return _ListaDeEmpleados
        End Get
    End Property

    Private Sub LeeTodosEmpleados()
        Dim conn As New Data.SqlClient.SqlConnection(System.Configuration.ConfigurationManager.ConnectionStrings("CyravanConnectionString").ConnectionString)
        Dim cmd As New Data.SqlClient.SqlCommand
        Dim dr As Data.SqlClient.SqlDataReader = Nothing
        cmd.Connection = conn
        ' The decrypted bytes are converted to varchar(50), so they come back as text in the
        ' Password column.
        cmd.CommandText = "SELECT IdEmpleado, NumEmpleado, CONVERT(varchar(50),DecryptByPassPhrase(@Frase, PassEncriptado)) " & _
                            "as Password, Nombre, Apellidos, IdPerfil, Inactivo FROM Empleados WHERE (Inactivo IS NULL OR Inactivo = 0)"
        cmd.Parameters.Add("@Frase", SqlDbType.VarChar, 128).Value = LaFraseDeEmpleados
        ' The list is reset before the query, so a failed read never returns the employees from an
        ' earlier call.
        _ListaDeEmpleados = New List(Of Empleados)
        Try
            conn.Open()
            dr = cmd.ExecuteReader
            If dr.HasRows Then
                Do While dr.Read
                    Dim EstaInactivo As Boolean = False
                    ' A NULL Inactivo is taken as False. Since the WHERE clause keeps only NULL or
                    ' 0, every loaded employee ends up not inactive.
                    If Not IsDBNull(dr("Inactivo")) Then EstaInactivo = CBool(dr("Inactivo"))
                    ' A NULL Password, for example from a wrong passphrase, makes CStr throw.
                    ' Loading then stops, the error is logged, and the list keeps only the earlier
                    ' rows.
                    _ListaDeEmpleados.Add(New Empleados(CInt(dr("IdEmpleado")), CInt(dr("NumEmpleado")), CStr(dr("Password")),
                                                       CStr(dr("Nombre")), CStr(dr("Apellidos")), CInt(dr("IdPerfil")),
                                                       EstaInactivo))
                Loop
            End If
        Catch ex As Exception
            LogErrores.EscribeError("Error LeeTodosLosEmpleados" + ex.Message, "O")
        Finally
            If conn.State = ConnectionState.Open Then conn.Close()
        End Try
    End Sub
End Class
End Namespace
