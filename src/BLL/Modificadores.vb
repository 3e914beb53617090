' Loads a product's modifiers from SQL Server into lists of structures, in a plain form and in a
' form that adds per-modifier and per-group minimum and maximum counts, and also counts how many
' modifiers each product has. Each parameterised property runs its reader method on every access
' and returns the list that method just built, so every read hits the database again. All three
' queries share one connection, command and reader held in fields. Each method opens the
' connection, fills its list row by row and closes the connection in Finally. Failures are only
' logged, and the rows read before the error are kept.
Imports Microsoft.VisualBasic
Imports System.Collections.Generic
Imports System.Data.SqlClient
Imports System.Data
Imports System.Configuration

Namespace BLL
Public Class Modificadores
    ''' <summary>
    ''' Set by the seven-argument constructor and also used as the scratch record for each row in
    ''' LeeModificadores, so after a read it holds the last row.
    ''' </summary>
    Public EsteModificador As SModificadores 'Estructura del Modificador
    ''' <summary>
    ''' Set by the eleven-argument constructor and overwritten row by row by both
    ''' LeeModificadoresConMaximosyMinimos and ProductosConModificadores.
    ''' </summary>
    Public EsteModificadorConMaxMin As SModificadoresConMaxMin 'Estructura del Modificador con minimos, maximos y obligatorios

    Public Structure SModificadores
        Dim IdProducto As Integer
        Dim IdModificador As Integer
        Dim DescripcionModificador As String
        Dim GrupoModificador As String
        Dim CodigoModificador As String
        Dim SobrePrecio As Double
        Dim PrecioFijo As Boolean


    End Structure

    ''' <summary>
    ''' Extends SModificadores with MinMod and MaxMod, read per modifier, and MinimoGrupo and
    ''' MaximoGrupo for the modifier's group, where a product-specific group limit takes the place
    ''' of the group's default.
    ''' </summary>
    Public Structure SModificadoresConMaxMin
        Dim IdProducto As Integer
        Dim IdModificador As Integer
        Dim DescripcionModificador As String
        Dim GrupoModificador As String
        Dim CodigoModificador As String
        Dim SobrePrecio As Double
        Dim PrecioFijo As Boolean

        Dim MinMod As Integer
        Dim MaxMod As Integer
        Dim MinimoGrupo As Integer
        Dim MaximoGrupo As Integer



    End Structure


    ''' <summary>
    ''' Replaced by a new list on each call to LeeModificadores; the default property returns this
    ''' same object.
    ''' </summary>
    Private _ListaDeModificadores As List(Of SModificadores)
    Private _ListaDeModificadoresConMaxMin As List(Of SModificadoresConMaxMin)

    ''' <summary>
    ''' Shared by every query of the instance, which opens it at the start of its Try and closes it
    ''' in Finally, so one instance runs one query at a time.
    ''' </summary>
    Private conn As New SqlConnection(ConfigurationManager.ConnectionStrings("CyravanConnectionString").ConnectionString)
    Private cmd As New SqlCommand
    Private r As SqlDataReader = Nothing
    Public Sub New()
        With Me.EsteModificador
            .IdProducto = 0
            .IdModificador = 0
            .DescripcionModificador = ""
            .GrupoModificador = ""
            .CodigoModificador = ""
            .SobrePrecio = 0
            .PrecioFijo = False


        End With
    End Sub

    Public Sub New(ByVal IdProducto As Integer, ByVal IdModificador As Integer, ByVal DescripcionModificador As String, ByVal GrupoModificador As String, ByVal CodigoModificador As String, ByVal SobrePrecio As Double, ByVal PrecioFijo As Boolean)
        With Me.EsteModificador
            .IdProducto = IdProducto
            .IdModificador = IdModificador
            .DescripcionModificador = DescripcionModificador
            .GrupoModificador = GrupoModificador
            .CodigoModificador = CodigoModificador
            .SobrePrecio = SobrePrecio
            .PrecioFijo = PrecioFijo

        End With
    End Sub

    Public Sub New(ByVal IdProducto As Integer, ByVal IdModificador As Integer, ByVal DescripcionModificador As String, ByVal GrupoModificador As String, ByVal CodigoModificador As String, ByVal SobrePrecio As Double, ByVal PrecioFijo As Boolean, ByVal MinMod As Integer, ByVal MaxMod As Integer, ByVal MinimoGrupo As Integer, ByVal MaximoGrupo As Integer)
        With Me.EsteModificadorConMaxMin
            .IdProducto = IdProducto
            .IdModificador = IdModificador
            .DescripcionModificador = DescripcionModificador
            .GrupoModificador = GrupoModificador
            .CodigoModificador = CodigoModificador
            .SobrePrecio = SobrePrecio
            .PrecioFijo = PrecioFijo
            .MinMod = MinMod
            .MaxMod = MaxMod
            .MinimoGrupo = MinimoGrupo
            .MaximoGrupo = MaximoGrupo
        End With
    End Sub


    'Este property regresa la lista de Modificadores de un producto dado
    Default Public ReadOnly Property ModificadoresDeUnProducto(ByVal IdProducto As Integer)
        Get
            'Leemos los modificadores de este producto
            LeeModificadores(IdProducto)

            ' Returns the list just rebuilt, so two reads of this property give two separate
            ' lists. After a failed query the list is empty or only partly filled.
            Return _ListaDeModificadores

        End Get
    End Property

    'Este property regresa la lista de Modificadores de un producto dado con maximos y minimos
    Public ReadOnly Property ModificadoresDeUnProductoConMaximosyMinimos(ByVal IdProducto As Integer)
        Get
            'Leemos los modificadores de este producto
            LeeModificadoresConMaximosyMinimos(IdProducto)

            ' Works the same way as the default property; the list comes sorted by group name,
            ' then description.
            Return _ListaDeModificadoresConMaxMin

        End Get
    End Property

    'Lee los Modificadores de la tabla de Modificadores dado un IdProducto
    Private Sub LeeModificadores(ByRef IdProducto As Integer)

        ' Created before the Try, so the caller gets an empty list rather than Nothing if the
        ' connection or the query fails.
        _ListaDeModificadores = New List(Of SModificadores)
        EsteModificador = New SModificadores
        ' The first UNION branch is a fixed row with IdProducto 0, IdModificador 0, empty code and
        ' description, group ' Especial' with a leading space, price 0 and PrecioFijo 0. A
        ' successful query therefore returns that row even for a product with no modifiers. UNION
        ' also drops duplicate rows, and with no ORDER BY the row order is left to the server. The
        ' LEFT JOIN keeps modifiers that have no group, with a NULL Grupo.
        cmd.CommandText = "SELECT IdProducto, IdModificador, CodigoModificador, Descripcion, Grupo, Precio, PrecioFijo FROM (" & _
                          "(SELECT 0 as IdProducto, 0 as IdModificador, '' as CodigoModificador, '' as Descripcion, ' Especial' as Grupo, 0 as Precio, 0 as PrecioFijo)" & _
                          " UNION SELECT P.IdProducto, M.IdModificador, CodigoModificador, Descripcion, NombreGrupo as Grupo, M.Precio, M.PrecioFijo" & _
                          " FROM Productos P" & _
                          " INNER JOIN ModificadoresProductos MP ON P.IdProducto = MP.IdProducto" & _
                          " INNER JOIN Modificadores M ON MP.IdModificador = M.IdModificador" & _
                          " LEFT JOIN GruposModificadores GM ON M.IdGrupoModificador = GM.IdGrupoModificador" & _
                          " WHERE P.IdProducto = " & IdProducto & ") as Todo"
        cmd.Connection = conn
        Try
            conn.Open()
            r = cmd.ExecuteReader

            If r.HasRows Then

                While r.Read
                    EsteModificador = New SModificadores

                    With EsteModificador
                        ' Read without a DBNull check. The fixed row gives 0, and the joined rows
                        ' give P.IdProducto, which the WHERE ties to the requested id.
                        .IdProducto = CType(r("IdProducto"), Integer)


                        ' Each field is first set to a neutral value and overwritten only when its
                        ' column is not NULL. For example, a modifier with a NULL Precio gets
                        ' SobrePrecio 0.
                        .IdModificador = 0
                        If Not IsDBNull(r("IdModificador")) Then .IdModificador = CType(r("IdModificador"), Integer)

                        .CodigoModificador = ""
                        If Not IsDBNull(r("CodigoModificador")) Then .CodigoModificador = CType(r("CodigoModificador"), String)

                        .DescripcionModificador = ""
                        If Not IsDBNull(r("Descripcion")) Then .DescripcionModificador = CType(r("Descripcion"), String)

                        .GrupoModificador = ""
                        If Not IsDBNull(r("Grupo")) Then .GrupoModificador = CType(r("Grupo"), String)

                        .SobrePrecio = 0
                        If Not IsDBNull(r("Precio")) Then .SobrePrecio = CType(r("Precio"), Double)

                        .PrecioFijo = False
                        If Not IsDBNull(r("PrecioFijo")) Then .PrecioFijo = CType(r("PrecioFijo"), Boolean)

                        _ListaDeModificadores.Add(EsteModificador)
                    End With
                End While

            End If

        Catch ex As Exception
            LogErrores.EscribeError("Error LeeModificadores" & vbCrLf & ex.Message, "O")

        Finally
            If conn.State = ConnectionState.Open Then conn.Close()

        End Try


    End Sub

    'Lee los Modificadores de la tabla de Modificadores dado un IdProducto, con maximos y minimos
    Private Sub LeeModificadoresConMaximosyMinimos(ByRef IdProducto As Integer)

        _ListaDeModificadoresConMaxMin = New List(Of SModificadoresConMaxMin)
        EsteModificadorConMaxMin = New SModificadoresConMaxMin
        ' Group limits prefer the product-specific row in GrupoModificadoresProductos and fall
        ' back to the group's own values. With GM.Minimo 1 and no GMP row, MinimoGrupo is 1; with
        ' GMP.Minimo 2, it is 2. Unlike LeeModificadores, the INNER JOIN on GruposModificadores
        ' drops modifiers that have no group, and no fixed row is added.
        cmd.CommandText = "SELECT P.IdProducto, M.IdModificador, CodigoModificador, Descripcion, NombreGrupo, M.Precio, PrecioFijo, MinMod, MaxMod, 
                        CASE WHEN GMP.Minimo IS NULL THEN GM.Minimo ELSE GMP.Minimo END as MinimoGrupo, 
                        CASE WHEN GMP.Maximo IS NULL THEN GM.Maximo ELSE GMP.Maximo END as MaximoGrupo
                        FROM ModificadoresProductos MP
                        INNER JOIN Modificadores M ON MP.IdModificador = M.IdModificador
                        INNER JOIN GruposModificadores GM ON GM.IdGrupoModificador = M.IdGrupoModificador
                        INNER JOIN Productos P ON P.IdProducto = MP.IdProducto
                        LEFT JOIN GrupoModificadoresProductos GMP ON GMP.IdGrupoModificador = M.IdGrupoModificador AND GMP.IdProducto = P.IdProducto 
                        WHERE P.IdProducto = " & IdProducto & " ORDER BY NombreGrupo, Descripcion"
        cmd.Connection = conn
        Try
            conn.Open()
            r = cmd.ExecuteReader

            If r.HasRows Then

                While r.Read
                    EsteModificadorConMaxMin = New SModificadoresConMaxMin

                    With EsteModificadorConMaxMin
                        .IdProducto = CType(r("IdProducto"), Integer)


                        .IdModificador = 0
                        If Not IsDBNull(r("IdModificador")) Then .IdModificador = CType(r("IdModificador"), Integer)

                        .CodigoModificador = ""
                        If Not IsDBNull(r("CodigoModificador")) Then .CodigoModificador = CType(r("CodigoModificador"), String)

                        .DescripcionModificador = ""
                        If Not IsDBNull(r("Descripcion")) Then .DescripcionModificador = CType(r("Descripcion"), String)

                        .GrupoModificador = ""
                        If Not IsDBNull(r("NombreGrupo")) Then .GrupoModificador = CType(r("NombreGrupo"), String)

                        .SobrePrecio = 0
                        If Not IsDBNull(r("Precio")) Then .SobrePrecio = CType(r("Precio"), Double)

                        .PrecioFijo = False
                        If Not IsDBNull(r("PrecioFijo")) Then .PrecioFijo = CType(r("PrecioFijo"), Boolean)

                        ' NULL limits become 0, so here a 0 cannot be told apart from a missing
                        ' value.
                        .MinMod = 0
                        If Not IsDBNull(r("MinMod")) Then .MinMod = CType(r("MinMod"), Integer)

                        .MaxMod = 0
                        If Not IsDBNull(r("MaxMod")) Then .MaxMod = CType(r("MaxMod"), Integer)

                        .MinimoGrupo = 0
                        If Not IsDBNull(r("MinimoGrupo")) Then .MinimoGrupo = CType(r("MinimoGrupo"), Integer)

                        .MaximoGrupo = 0
                        If Not IsDBNull(r("MaximoGrupo")) Then .MaximoGrupo = CType(r("MaximoGrupo"), Integer)

                        _ListaDeModificadoresConMaxMin.Add(EsteModificadorConMaxMin)
                    End With
                End While

            End If

        Catch ex As Exception
            LogErrores.EscribeError("Error LeeModificadoresConMaximosyMinimos" & vbCrLf & ex.Message, "O")

        Finally
            If conn.State = ConnectionState.Open Then conn.Close()

        End Try


    End Sub

    ''' <summary>
    ''' Returns one entry per product that has at least one modifier linked, reusing the max/min
    ''' structure. IdProducto holds the product, and IdModificador holds the number of distinct
    ''' modifiers, not a modifier id. For example, links from product 5 to modifiers 3 and 7 give
    ''' IdProducto 5 and IdModificador 2.
    ''' </summary>
    Public Function ProductosConModificadores() As List(Of SModificadoresConMaxMin)
        Dim Lista As New List(Of SModificadoresConMaxMin)
        ' Products with no row in ModificadoresProductos are left out entirely rather than listed
        ' with a count of 0.
        cmd.CommandText = "SELECT MP.IdProducto, COUNT(DISTINCT M.IdModificador) as Cuantos 
                        FROM ModificadoresProductos MP
                        INNER JOIN Modificadores M ON MP.IdModificador = M.IdModificador 
                        GROUP BY MP.IdProducto"
        cmd.Connection = conn
        Try
            conn.Open()
            r = cmd.ExecuteReader

            If r.HasRows Then

                While r.Read
                    ' Also overwrites the public EsteModificadorConMaxMin, which ends up holding
                    ' the last product's entry.
                    EsteModificadorConMaxMin = New SModificadoresConMaxMin

                    With EsteModificadorConMaxMin
                        .IdProducto = CType(r("IdProducto"), Integer)


                        .IdModificador = 0
                        If Not IsDBNull(r("Cuantos")) Then .IdModificador = CType(r("Cuantos"), Integer)

                        ' Every other field gets a neutral value, because the query returns only
                        ' the id and the count.
                        .CodigoModificador = ""
                        .DescripcionModificador = ""
                        .GrupoModificador = ""
                        .SobrePrecio = 0
                        .PrecioFijo = False

                        .MinMod = 0


                        .MaxMod = 0


                        .MinimoGrupo = 0


                        .MaximoGrupo = 0

                        Lista.Add(EsteModificadorConMaxMin)

                    End With
                End While

            End If

        Catch ex As Exception
            LogErrores.EscribeError("Error ProductosConModificadores" & vbCrLf & ex.Message, "O")

        Finally
            If conn.State = ConnectionState.Open Then conn.Close()

        End Try
        Return Lista
    End Function
End Class
End Namespace
