' Loads active product groups from the GrupoProductos table into Grupos objects, each keeping its
' row in the sGrupo structure Grupo. Reading ListaDeGrupos runs LeeGrupos, which replaces the
' private list and opens a connection from the CyravanConnectionString setting. The query filters
' on Inactivo, and also on Familia when one is given, and each row is copied into a new Grupos.
' Failures are logged through EscribeError instead of being raised, so a caller gets a shorter or
' empty list rather than an exception.
Imports System.Data.SqlClient

Namespace BLL
''' <summary>
''' Holds one product group in Grupo. ListaDeGrupos returns a fresh list of Grupos objects, one per
''' active row of the family asked for, or of every family when none is.
''' </summary>
Public Class Grupos


    Public Grupo As sGrupo

    Public Structure sGrupo
        Public IdGrupo As Integer
        Public CodigoGrupo As String
        Public NomGrupo As String
        Public Familia As String
        Public OrdenEnPantalla As Integer
        Public HoraInicial As DateTime
        Public HoraFinal As DateTime
        Public DiasActivos As String
        Public Color As Integer
    End Structure


    ''' <summary>
    ''' Replaced by a new list on every LeeGrupos call, so a caller holding an earlier list keeps
    ''' the old list object unchanged.
    ''' </summary>
    Private _ListaDeGrupos As List(Of Grupos)
    ''' <summary>
    ''' Declared without As, so the property is typed Object. Every read queries the database again,
    ''' so two reads can differ if the table changes between them.
    ''' </summary>
    ReadOnly Property ListaDeGrupos(Optional ByVal EstaFamilia As String = "")
        Get
            LeeGrupos(EstaFamilia)
            Return _ListaDeGrupos
        End Get
    End Property

    ''' <summary>
    ''' These defaults remain in any loaded row whose HoraInicial, HoraFinal or Color is NULL,
    ''' because LeeGrupos only overwrites those fields when the column has a value.
    ''' </summary>
    Public Sub New()

        Grupo = New sGrupo
        With Grupo
            .IdGrupo = 0
            .CodigoGrupo = ""
            .NomGrupo = ""
            .Familia = ""

            .OrdenEnPantalla = 0
            .HoraInicial = CDate("2011-01-01")
            .HoraFinal = CDate("2011-01-01")

            .DiasActivos = "0000000"
            .Color = 0
        End With

    End Sub

    Public Sub New(ByVal IdGrupo As Integer, ByVal CodigoGrupo As String, ByVal NomGrupo As String, ByVal Familia As String, ByVal OrdenEnPantalla As Integer, ByVal HoraInicial As DateTime, ByVal HoraFinal As DateTime, ByVal DiasActivos As String, ByVal Color As Integer)

        Grupo = New sGrupo
        With Grupo
            .IdGrupo = IdGrupo
            .CodigoGrupo = CodigoGrupo
            .NomGrupo = NomGrupo
            .Familia = Familia
            .OrdenEnPantalla = OrdenEnPantalla
            .HoraInicial = HoraInicial
            .HoraFinal = HoraFinal
            .DiasActivos = DiasActivos
            .Color = Color
        End With

    End Sub


    Private Sub LeeGrupos(Optional ByVal EstaFamilia As String = "")

        Dim Conn As New SqlClient.SqlConnection(System.Configuration.ConfigurationManager.ConnectionStrings("CyravanConnectionString").ConnectionString)
        Dim Cmd As New SqlClient.SqlCommand()
        Dim Dr As SqlDataReader = Nothing

        Cmd.Connection = Conn
        Cmd.CommandText = "SELECT * FROM GrupoProductos WHERE (Inactivo IS NULL OR Inactivo = 0)"
        ' An empty EstaFamilia adds no filter, so the active groups of every family come back.
        If EstaFamilia <> "" Then
            Cmd.CommandText &= " AND Familia = @Familia"
            Cmd.Parameters.AddWithValue("@Familia", EstaFamilia)
        End If

        ' Created before the query runs, so a failed open still leaves an empty list rather than
        ' Nothing.
        _ListaDeGrupos = New List(Of Grupos)

        Try
            Conn.Open()
            Dr = Cmd.ExecuteReader
            If Dr.HasRows Then
                While Dr.Read
                    Dim UnGrupo As New Grupos
                    ' The assignments reach UnGrupo because Grupo is a field; With on a structure
                    ' returned by a property would change a copy.
                    With UnGrupo.Grupo
                        ' Only HoraInicial, HoraFinal and Color are checked for NULL; the schema
                        ' keeps the other columns NOT NULL.
                        .IdGrupo = CType(Dr("IdGrupo"), Integer)
                        .CodigoGrupo = CType(Dr("CodigoGrupo"), String)
                        .NomGrupo = CType(Dr("NomGrupo"), String)
                        .Familia = CType(Dr("Familia"), String)
                        .OrdenEnPantalla = CType(Dr("OrdenEnPantalla"), Integer)
                        If Not IsDBNull(Dr("HoraInicial")) Then .HoraInicial = CDate(Dr("HoraInicial"))
                        If Not IsDBNull(Dr("HoraFinal")) Then .HoraFinal = CDate(Dr("HoraFinal"))
                        .DiasActivos = CType(Dr("DiasActivos"), String)
                        If Not IsDBNull(Dr("Color")) Then .Color = CType(Dr("Color"), Integer)
                    End With
                    _ListaDeGrupos.Add(UnGrupo)
                End While
            End If

        Catch ex As Exception
            ' If an error happens partway through reading, the rows already added stay in the list
            ' and are returned.
            EscribeError("Error LeeGrupos" & ex.Message)
        Finally
            If Conn.State = ConnectionState.Open Then Conn.Close()
        End Try
    End Sub

End Class
End Namespace
