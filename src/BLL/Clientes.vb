' Reads and saves customer records in the Clientes table of the database named by the
' CyravanConnectionString connection string. Each Clientes instance wraps one SCliente value,
' which its constructors fill either with empty values or with given values. Each read of
' ListaDeClientes runs a fresh query and builds a new list of Clientes instances; null columns
' become empty strings, and other text passes through Generales.QuitarCharInvalidos. EditaCliente
' hands its arguments to AgregaEditaCliente, which inserts when the id is zero and updates
' otherwise. Failures during either query are logged through LogErrores and are not rethrown.
Imports System.Data.SqlClient
Imports System.Configuration

Namespace BLL
Public Class Clientes

    ''' <summary>
    ''' Holds one customer's fields. NombreCompleto is not read from a column; on read it is built
    ''' as Nombre &amp; " " &amp; Apellidos.
    ''' </summary>
    Public Structure SCliente
        Public IdCliente As Integer
        Public Nombre As String
        Public Apellidos As String
        Public NombreCompleto As String
        Public Telefono As String
        Public Calle As String
        Public Numero As String
        Public NumeroInterior As String
        Public EntreCalle1 As String
        Public EntreCalle2 As String
        Public Colonia As String
        Public CP As String
        Public Email As String
        Public Observaciones As String
    End Structure

    ''' <summary>
    ''' The record for this instance, set by whichever constructor ran.
    ''' </summary>
    Public Cliente As SCliente


    Public Sub New()
        ' Assigning Nothing resets the structure to its default, with a zero id and Nothing
        ' strings. The With block then swaps each string for "" so callers never see Nothing here.
        Cliente = Nothing
        With Cliente
            .IdCliente = 0
            .Nombre = ""
            .Apellidos = ""
            .NombreCompleto = ""
            .Telefono = ""
            .Calle = ""
            .Numero = ""
            .NumeroInterior = ""
            .EntreCalle1 = ""
            .EntreCalle2 = ""
            .Colonia = ""
            .CP = ""
            .Email = ""
            .Observaciones = ""
        End With

    End Sub

    ''' <summary>
    ''' Copies the arguments as given, with no substitution for Nothing. LeeTodosLosClientes calls
    ''' it once per row with values it has already cleaned.
    ''' </summary>
    Public Sub New(ByVal IdCliente As Integer, ByVal Nombre As String, ByVal Apellidos As String, ByVal NombreCompleto As String, ByVal Telefono As String, _
                   ByVal Calle As String, ByVal Numero As String, ByVal NumeroInterior As String, ByVal EntreCalle1 As String, ByVal EntreCalle2 As String, _
                   ByVal Colonia As String, ByVal CP As String, ByVal Email As String, ByVal Observaciones As String)
        Cliente = Nothing
        With Cliente
            .IdCliente = IdCliente
            .Nombre = Nombre
            .Apellidos = Apellidos
            .NombreCompleto = NombreCompleto
            .Telefono = Telefono
            .Calle = Calle
            .Numero = Numero
            .NumeroInterior = NumeroInterior
            .EntreCalle1 = EntreCalle1
            .EntreCalle2 = EntreCalle2
            .Colonia = Colonia
            .CP = CP
            .Email = Email
            .Observaciones = Observaciones
        End With

    End Sub


    ''' <summary>
    ''' With no As clause this returns Object. Every Get reruns the query and replaces the list, so
    ''' each read goes to the database, and lists obtained earlier keep their old contents.
    ''' </summary>
    Public ReadOnly Property ListaDeClientes()
        Get
            LeeTodosLosClientes()
            Return _ListaDeClientes
        End Get
    End Property


    ''' <summary>
    ''' Stays Nothing until ListaDeClientes is first read; only LeeTodosLosClientes assigns it.
    ''' </summary>
    Private _ListaDeClientes As List(Of Clientes)

    Private Sub LeeTodosLosClientes()
        Dim ConexionCyravan As SqlConnection = New SqlConnection(ConfigurationManager.ConnectionStrings("CyravanConnectionString").ConnectionString)
        Dim Comm As New SqlCommand()
        Dim DR As SqlDataReader = Nothing
        Comm.Connection = ConexionCyravan
        ' Keeps rows with a non-blank phone, or with either name part not null. A row with
        ' Telefono '  ' and both names NULL is left out. A row whose Nombre is '' still passes,
        ' since only NULL is tested.
        Comm.CommandText = "SELECT * FROM Clientes WHERE (Telefono IS NOT NULL AND LEN(LTRIM(RTRIM(Telefono))) > 0) OR Nombre IS NOT NULL OR Apellidos IS NOT NULL "
        ' The list is replaced before the Try, so a failed query leaves an empty or partly filled
        ' list rather than the previous one.
        _ListaDeClientes = New List(Of Clientes)
        Dim Gral As New Generales
        Try
            ConexionCyravan.Open()
            DR = Comm.ExecuteReader()

            If DR.HasRows Then
                While DR.Read()
                    Dim Clte As New SCliente
                    ' IdCliente is read with no DBNull check and converted implicitly from Object.
                    Clte.IdCliente = DR("IdCliente")
                    Clte.Nombre = ""
                    If Not IsDBNull(DR("Nombre")) Then Clte.Nombre = Gral.QuitarCharInvalidos(DR("Nombre"))
                    Clte.Apellidos = ""
                    If Not IsDBNull(DR("Apellidos")) Then Clte.Apellidos = Gral.QuitarCharInvalidos(DR("Apellidos"))
                    ' Built from the cleaned parts, so Nombre "Ana" with no surname gives "Ana ",
                    ' and a row with neither part gives a single space.
                    Clte.NombreCompleto = Clte.Nombre & " " & Clte.Apellidos
                    Clte.Telefono = ""
                    If Not IsDBNull(DR("Telefono")) Then Clte.Telefono = Gral.QuitarCharInvalidos(DR("Telefono"))
                    Clte.Calle = ""
                    If Not IsDBNull(DR("Calle")) Then Clte.Calle = Gral.QuitarCharInvalidos(DR("Calle"))
                    Clte.Numero = ""
                    If Not IsDBNull(DR("Numero")) Then Clte.Numero = Gral.QuitarCharInvalidos(DR("Numero"))
                    Clte.NumeroInterior = ""
                    If Not IsDBNull(DR("NumeroInterior")) Then Clte.NumeroInterior = Gral.QuitarCharInvalidos(DR("NumeroInterior"))
                    Clte.EntreCalle1 = ""
                    If Not IsDBNull(DR("EntreCalle1")) Then Clte.EntreCalle1 = Gral.QuitarCharInvalidos(DR("EntreCalle1"))
                    Clte.EntreCalle2 = ""
                    If Not IsDBNull(DR("EntreCalle2")) Then Clte.EntreCalle2 = Gral.QuitarCharInvalidos(DR("EntreCalle2"))
                    Clte.Colonia = ""
                    If Not IsDBNull(DR("Colonia")) Then Clte.Colonia = Gral.QuitarCharInvalidos(DR("Colonia"))
                    Clte.CP = ""
                    If Not IsDBNull(DR("CP")) Then Clte.CP = Gral.QuitarCharInvalidos(DR("CP"))
                    Clte.Email = ""
                    If Not IsDBNull(DR("Email")) Then Clte.Email = Gral.QuitarCharInvalidos(DR("Email"))
                    Clte.Observaciones = ""
                    If Not IsDBNull(DR("Observaciones")) Then Clte.Observaciones = Gral.QuitarCharInvalidos(DR("Observaciones"))
                    ' Each cleaned row is copied into its own Clientes instance through the full
                    ' constructor.
                    _ListaDeClientes.Add(New Clientes(Clte.IdCliente, Clte.Nombre, Clte.Apellidos, Clte.NombreCompleto, Clte.Telefono, Clte.Calle, Clte.Numero, Clte.NumeroInterior, _
                                                      Clte.EntreCalle1, Clte.EntreCalle2, Clte.Colonia, Clte.CP, Clte.Email, Clte.Observaciones))
                End While
            End If

        Catch ex As Exception
            ' Rows read before the failure stay in the list. The "O" argument is passed through to
            ' the logger unchanged.
            LogErrores.EscribeError("Error LeeTodosLosClientes" & vbCrLf & ex.Message, "O")
        Finally
            ' The connection is closed whether or not the read succeeded.
            If ConexionCyravan.State = ConnectionState.Open Then
                ConexionCyravan.Close()
            End If
        End Try

    End Sub
    ''' <summary>
    ''' A read-only property that takes parameters, so reading it writes to the database. Its value
    ''' is the result string of AgregaEditaCliente.
    ''' </summary>
    Public ReadOnly Property EditaCliente( _
                            ByVal IdCliente As Integer, _
                            ByVal Nombre As String, _
                            ByVal Apellidos As String, _
                            ByVal Telefono As String, _
                            ByVal Calle As String, _
                            ByVal Numero As String, _
                            ByVal NumeroInterior As String, _
                            ByVal EntreCalle1 As String, _
                            ByVal EntreCalle2 As String, _
                            ByVal Colonia As String, _
                            ByVal CP As String, _
                            ByVal Email As String, _
                            ByVal Observaciones As String _
                            ) As String
        Get
            Return AgregaEditaCliente(IdCliente, Nombre, Apellidos, Telefono, Calle, Numero, NumeroInterior, EntreCalle1, EntreCalle2, Colonia, CP, Email, Observaciones)
        End Get
    End Property

    Private Function AgregaEditaCliente( _
                            ByVal IdCliente As Integer, _
                            ByVal Nombre As String, _
                            ByVal Apellidos As String, _
                            ByVal Telefono As String, _
                            ByVal Calle As String, _
                            ByVal Numero As String, _
                            ByVal NumeroInterior As String, _
                            ByVal EntreCalle1 As String, _
                            ByVal EntreCalle2 As String, _
                            ByVal Colonia As String, _
                            ByVal CP As String, _
                            ByVal Email As String, _
                            ByVal Observaciones As String _
                            ) As String


        Dim ConexionCyravan As New SqlConnection(ConfigurationManager.ConnectionStrings("CyravanConnectionString").ConnectionString)
        Dim Comm As New SqlCommand()
        Comm.Connection = ConexionCyravan

        ' An id of zero means a new customer. RazonSocial, Ciudad and Estado are filled with empty
        ' text. SCOPE_IDENTITY returns the id generated in this scope, which becomes the scalar
        ' result.
        If IdCliente = 0 Then
            Comm.CommandText = "INSERT Clientes(Nombre, Apellidos, Telefono, Calle, Numero, NumeroInterior, EntreCalle1, EntreCalle2, Colonia, CP, Email, Observaciones, RazonSocial, Ciudad, Estado) " & _
                               "VALUES(@Nombre, @Apellidos, @Telefono, @Calle, @Numero, @NumeroInterior, @EntreCalle1, @EntreCalle2, @Colonia, @CP, @Email, @Observaciones,'','',''); SELECT SCOPE_IDENTITY() ;"
        Else
            ' The trailing SELECT '' makes ExecuteScalar return an empty string after the update.
            ' The same empty string comes back when no row has that id.
            Comm.CommandText = "UPDATE Clientes SET " & _
                               "Nombre = @Nombre, " & _
                               "Apellidos = @Apellidos, " & _
                               "Telefono = @Telefono, " & _
                               "Calle = @Calle, " & _
                               "Numero = @Numero, " & _
                               "NumeroInterior = @NumeroInterior, " & _
                               "EntreCalle1 = @EntreCalle1, " & _
                               "EntreCalle2 = @EntreCalle2, " & _
                               "Colonia = @Colonia, " & _
                               "CP = @CP, " & _
                               "Email = @Email, " & _
                               "Observaciones = @Observaciones " & _
                               "WHERE IdCliente = @IdCliente; SELECT '' as Resultado; "
        End If

        ' Added for both commands. The INSERT text never references @IdCliente.
        Comm.Parameters.AddWithValue("@IdCliente", IdCliente)
        ' If(x, "") sends empty text instead of NULL for any Nothing argument, so saved rows hold
        ' '' rather than NULL in these columns.
        Comm.Parameters.AddWithValue("@Nombre", If(Nombre, ""))
        Comm.Parameters.AddWithValue("@Apellidos", If(Apellidos, ""))
        Comm.Parameters.AddWithValue("@Telefono", If(Telefono, ""))
        Comm.Parameters.AddWithValue("@Calle", If(Calle, ""))
        Comm.Parameters.AddWithValue("@Numero", If(Numero, ""))
        Comm.Parameters.AddWithValue("@NumeroInterior", If(NumeroInterior, ""))
        Comm.Parameters.AddWithValue("@EntreCalle1", If(EntreCalle1, ""))
        Comm.Parameters.AddWithValue("@EntreCalle2", If(EntreCalle2, ""))
        Comm.Parameters.AddWithValue("@Colonia", If(Colonia, ""))
        Comm.Parameters.AddWithValue("@CP", If(CP, ""))
        Comm.Parameters.AddWithValue("@Email", If(Email, ""))
        Comm.Parameters.AddWithValue("@Observaciones", If(Observaciones, ""))

        Dim ResultadoTransaccion As String = ""
        Try
            ConexionCyravan.Open()
            ' ExecuteScalar returns the first column of the first row the batch produces. The
            ' INSERT produces none, so the SELECT supplies it. For example, a new id of 42 becomes
            ' "42" when assigned to the String.
            ResultadoTransaccion = Comm.ExecuteScalar()
        Catch ex As Exception
            ' VB strings have no escape sequences, so "\n" stays as a backslash and an n. Callers
            ' can recognise failures by this leading text.
            ResultadoTransaccion = "Error al modificar Cliente\n" & ex.Message
            LogErrores.EscribeError("Error AgregaEditaCliente" & vbCrLf & ex.Message, "O")
        Finally
            If ConexionCyravan.State = ConnectionState.Open Then
                ConexionCyravan.Close()
            End If
        End Try

        ' Holds the new id after an insert, an empty string after an update, or the error text.
        Return ResultadoTransaccion
    End Function
End Class
End Namespace
