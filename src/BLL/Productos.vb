' Reads products, subgroups, package contents and special prices from SQL Server into lists. The
' three read-only properties run their private loader on every access; the loader rebuilds the
' matching private list field, and the property returns it. The two public functions build and
' return their lists directly. The product loaders keep only groups that are open on the current
' weekday and time. For each plain product row they run a second query on a separate connection to
' find a time-based discount, then store the reduced price in Precio and the amount taken off in
' Descuento. Every loader catches exceptions inside its Try block and logs them through
' LogErrores.EscribeError, so a failure there yields an empty or partial list instead of an error.
Imports System.Data.SqlClient
Namespace BLL
''' <summary>
''' Each instance holds a single product record in EsteProducto. The list properties return further
''' Productos instances, one per result row, so the same class is both the item type and the loader.
''' </summary>
Public Class Productos
    ''' <summary>
    ''' This is a field, not a property, so With NuevoProducto.EsteProducto in the loaders writes
    ''' straight into the stored structure rather than into a copy.
    ''' </summary>
    Public EsteProducto As New sProducto
    ''' <summary>
    ''' Shared by ListaDeProductos and ListaDeProductosySubGrupos. Each loader assigns a new list
    ''' here before filling it, so a list handed out earlier is not changed by a later call, but
    ''' this field only reflects the most recent load.
    ''' </summary>
    Private _ListaDeProductos As List(Of Productos)
    ''' <summary>
    ''' Rebuilt by TraeProductosDeUnPaquete on every read of ProductosDeUnPaquete.
    ''' </summary>
    Private _ProductosDeUnPaquete As List(Of sProductosDeUnPaquete)

    ''' <summary>
    ''' Tipo is 'P' for a plain product, 'Q' for a package and 'S' for a subgroup row, as the loader
    ''' queries set it. For 'P' rows, Precio is the price after any matching discount and Descuento
    ''' is the amount that was taken off.
    ''' </summary>
    Public Structure sProducto
        Public Tipo As String
        Public IdProducto As Integer
        Public NomProducto As String
        Public Precio As Double
        Public Descuento As Double
        Public Iva As Double
        Public IdGrupo As Integer
        Public NomGrupo As String
        Public OrdenEnPantalla As Integer
        Public Color As Integer
        Public CodigoSubGrupo As String
        Public EsPaquete As Boolean
        Public ElMasCaro As Boolean
        ''' <summary>
        ''' MinMod and MaxMod are filled only by LeeProductosySubGrupos, where a NULL column becomes
        ''' 0. The other loaders leave them at 0.
        ''' </summary>
        Public MinMod As Integer
        Public MaxMod As Integer
        ''' <summary>
        ''' Set only by LeeProductosySubGrupos, which gives 10000 to a product with no
        ''' Productos_Conteo row and 0 to subgroup rows.
        ''' </summary>
        Public Existencia As Integer
    End Structure
    ''' <summary>
    ''' One row of PreciosEspecialesProductos: the price a product has under one special price list.
    ''' </summary>
    Public Structure sPreciosEspeciales
        Public IdProducto As Integer
        Public IdPrecioEspecial As Integer
        Public Precio As Double
    End Structure
    ''' <summary>
    ''' One entry of the PreciosEspeciales catalogue, which names each special price list by its
    ''' Concepto.
    ''' </summary>
    Public Structure sPreciosEspecialesCatalogo
        Public IdPrecioEspecial As Integer
        Public Concepto As String
    End Structure
    ''' <summary>
    ''' One product offered inside a package. Grupo, Minimo and Maximo come from the package group
    ''' the product belongs to, so products of the same group repeat those values.
    ''' </summary>
    Public Structure sProductosDeUnPaquete
        Public Grupo As String
        Public Minimo As Integer
        Public Maximo As Integer
        Public IdProducto As Integer
        Public NomProducto As String
        Public Precio As Double
        Public ElMasCaro As Boolean
        Public MinMod As Integer
        Public MaxMod As Integer
    End Structure
    ''' <summary>
    ''' Sets the string fields to empty and the numeric ones to zero. ElMasCaro, MinMod and MaxMod
    ''' are not set here and keep the structure defaults of False and 0. The loaders rely on these
    ''' values when they skip DBNull columns.
    ''' </summary>
    Sub New()
        With EsteProducto
            .Tipo = ""
            .IdProducto = 0
            .NomProducto = ""
            .Precio = 0
            .Descuento = 0
            .Iva = 0
            .IdGrupo = 0
            .NomGrupo = ""
            .OrdenEnPantalla = 0
            .Color = 0
            .CodigoSubGrupo = ""
            .EsPaquete = False
            .Existencia = 0
        End With
    End Sub
    ''' <summary>
    ''' Copies each argument into EsteProducto. ElMasCaro, MinMod, MaxMod and Existencia have no
    ''' parameter and stay at False and 0.
    ''' </summary>
    Sub New(ByVal Tipo As String, ByVal IdProducto As Integer, ByVal NomProducto As String, ByVal Precio As Double, ByVal Descuento As Double, ByVal Iva As Double, ByVal IdGrupo As Integer, ByVal NomGrupo As String, ByVal OrdenEnPantalla As Integer, ByVal Color As Integer, ByVal CodigoSubGrupo As String, ByVal EsPaquete As Boolean)
        With EsteProducto
            .Tipo = Tipo
            .IdProducto = IdProducto
            .NomProducto = NomProducto
            .Precio = Precio
            .Descuento = Descuento
            .Iva = Iva
            .IdGrupo = IdGrupo
            .NomGrupo = NomGrupo
            .OrdenEnPantalla = OrdenEnPantalla
            .Color = Color
            .CodigoSubGrupo = CodigoSubGrupo
            .EsPaquete = EsPaquete
        End With
    End Sub
    ''' <summary>
    ''' Default indexed property, so a caller can index an instance directly with a subgroup code.
    ''' Each read reruns LeeProductos against the database and returns the newly built list. An
    ''' empty code lists products and subgroups together; any other code lists the products of that
    ''' subgroup.
    ''' </summary>
    Default ReadOnly Property ListaDeProductos(ByVal CodigoSubGrupo As String)
        Get
            LeeProductos(CodigoSubGrupo)
            Return _ListaDeProductos
        End Get
    End Property
    ''' <summary>
    ''' Each read reruns LeeProductosySubGrupos. An argument of 0 loads standard prices; any other
    ''' value restricts products to that special price list and uses its prices.
    ''' </summary>
    ReadOnly Property ListaDeProductosySubGrupos(ByVal IdPrecioEspecial As Integer)
        Get
            LeeProductosySubGrupos(IdPrecioEspecial)
            Return _ListaDeProductos
        End Get
    End Property
    ''' <summary>
    ''' Each read queries the database again for the package with this IdPaquete and returns a fresh
    ''' list.
    ''' </summary>
    ReadOnly Property ProductosDeUnPaquete(ByVal EsteIdPaquete As Integer)
        Get
            TraeProductosDeUnPaquete(EsteIdPaquete)
            Return _ProductosDeUnPaquete
        End Get
    End Property

    ''' <summary>
    ''' Builds _ListaDeProductos from one of two queries chosen by CodigoSubGrupo, then runs a
    ''' discount query for each row of Tipo 'P'. Failures while reading the parameter list happen
    ''' before the Try block and reach the caller. Failures inside the Try are logged and leave a
    ''' partial list.
    ''' </summary>
    Private Sub LeeProductos(ByVal CodigoSubGrupo As String)
        ' A second connection is needed because Rs keeps Cnn busy with an open reader while Cmd2
        ' runs the per-row discount query.
        Dim Cnn As New SqlConnection(System.Configuration.ConfigurationManager.ConnectionStrings("CyravanConnectionString").ConnectionString)
        Dim Cnn2 As New SqlConnection(System.Configuration.ConfigurationManager.ConnectionStrings("CyravanConnectionString").ConnectionString)
        Dim Cmd As New SqlCommand
        Dim Cmd2 As New SqlCommand
        Dim Rs As SqlDataReader = Nothing
        Dim Rs2 As SqlDataReader = Nothing
        Dim PrecioSinDescuento As Double = 0
        Dim Descuento As Double = 0
        Dim M = New Mesas
        Dim Par As New Parametros
        ' Parameters are taken by position. Index 3 feeds HoraMinima and index 4 feeds HoraMaxima,
        ' so the list must hold at least five entries or this method throws before any query runs.
        Dim ListaParametros As List(Of Parametros) = Par.ListaDeParametros
        ' The stored Valor is appended to a fixed base day and converted implicitly, so it must be
        ' time text that DateTime conversion accepts.
        Dim HoraMinima As DateTime = "2006-01-01 " & ListaParametros(3).Parametro.Valor
        Dim HoraMaxima As String = CDate("2006-01-01 " & ListaParametros(4).Parametro.Valor)
        ' The SUBSTRING position into DiasActivos in the discount query: Monday 1 through Sunday 7,
        ' as in the group filter.
        Dim HoyDia As Integer = If(Now.DayOfWeek = DayOfWeek.Sunday, 7, CInt(Now.DayOfWeek))
        ' Builds the current hour and minute on the same base day, each padded to two digits. For
        ' example, 9:05 gives Right("009", 2) = "09" and Right("005", 2) = "05". Seconds are
        ' dropped.
        Dim HoyHora As DateTime = "2006-01-01 " & Right("00" & Now.Hour, 2) & ":" & Right("00" & Now.Minute, 2)
        ' Times earlier than HoraMinima move to the next day. With HoraMinima at 18:00, a current
        ' time of 01:30 becomes 01:30 of the following day, so it compares as later than 23:00 in
        ' the discount window test.
        If HoyHora < HoraMinima Then
            HoyHora = DateAdd(DateInterval.Day, 1, HoyHora)
        End If

        Cmd2.Connection = Cnn2
        Cmd.Connection = Cnn

        ' An empty code selects the mixed listing. Any other code, including '0', takes the
        ' parameterised query.
        If CodigoSubGrupo = "" Then
            ' Returns products without a matching subgroup as Tipo 'P', and subgroups as Tipo 'S'.
            ' DISTINCT merges the products of one subgroup within one group into a single row,
            ' because their columns are replaced by the subgroup's values. A group passes when its
            ' DiasActivos flag at the computed weekday position is '1', and either the shifted
            ' current time lies between HoraInicial and HoraFinal or one of those hours is NULL.
            ' Subgroups whose Cuantos count of active products is 0 are dropped.
            Cmd.CommandText = "SELECT ProductosActivos.Tipo, IdProducto, IdGrupo, CodigoGrupo, NomProducto, NomGrupo, Precio, Iva, ProductosActivos.CodigoSubGrupo, Inactivo, Familia, OrdenEnPantalla, Cuantos, EsPaquete, ElMasCaro FROM (SELECT DISTINCT CASE WHEN S.CodigoSubGrupo IS NULL THEN 'P' ELSE 'S' END as Tipo, CASE WHEN S.CodigoSubGrupo IS NULL THEN P.CodigoProducto ELSE P.CodigoSubGrupo END as CodigoProducto, CASE WHEN S.CodigoSubGrupo IS NULL THEN P.IdProducto ELSE S.IdSubgrupo END as IdProducto, CASE WHEN S.CodigoSubGrupo IS NULL THEN P.NomProducto ELSE S.NomSubgrupo END as NomProducto, CASE WHEN S.CodigoSubGrupo IS NULL THEN P.CodigoDeBarras ELSE '' END as CodigodeBarras, CASE WHEN S.CodigoSubGrupo IS NULL THEN P.Color ELSE -1 END as Color,  P.IdGrupo, G.CodigoGrupo, G.NomGrupo, CASE WHEN S.CodigoSubGrupo IS NULL THEN P.Imagen ELSE '' END as Imagen, CASE WHEN S.CodigoSubGrupo IS NULL THEN P.Inactivo ELSE 0 END as Inactivo, CASE WHEN S.CodigoSubGrupo IS NULL THEN P.Iva ElSE 0 END as Iva, CASE WHEN S.CodigoSubGrupo IS NULL THEN P.OrdenEnPantalla ELSE G.OrdenEnPantalla END as OrdenEnPantalla, CASE WHEN S.CodigoSubGrupo IS NULL THEN P.Precio ELSE 0 END as Precio, P.CodigoSubGrupo, Familia, CASE WHEN S.CodigoSubGrupo IS NULL THEN P.EsPaquete ELSE 0 END as EsPaquete, CASE WHEN S.CodigoSubGrupo IS NULL THEN P.ElMasCaro ELSE 0 END as ElMasCaro, CASE WHEN S.CodigoSubGrupo IS NULL THEN P.SumaProductos ELSE 0 END as SumaProductos FROM productos AS P INNER JOIN GrupoProductos AS G ON P.IdGrupo = G.IdGrupo AND (G.Inactivo IS NULL OR G.Inactivo = 0) LEFT JOIN SubGrupoProductos S ON P.CodigoSubGrupo = S.CodigosubGrupo WHERE (DATEADD(mi, DATEDIFF(mi, (SELECT SUBSTRING(Valor, 7, 4) + SUBSTRING(Valor, 3, 4) + SUBSTRING(Valor, 1, 2) AS Expr1 FROM Parametros WHERE (IdParametro = 6)),  GETDATE()), '2006-01-01') BETWEEN G.HoraInicial AND G.HoraFinal) AND (SUBSTRING(G.DiasActivos, (SELECT CASE WHEN (@@DATEFIRST - 1) + DATEPART(dw , CONVERT (datetime , SUBSTRING(Valor , 7 , 4) + SUBSTRING(Valor , 4 , 2) + SUBSTRING(Valor , 1 , 2))) > 7 THEN (@@DATEFIRST - 1) + DATEPART(dw , CONVERT (datetime , SUBSTRING(Valor , 7 , 4) + SUBSTRING(Valor , 4 , 2) + SUBSTRING(Valor , 1 , 2))) - 7 ELSE (@@DATEFIRST - 1) + DATEPART(dw , CONVERT (datetime , SUBSTRING(Valor , 7 , 4) + SUBSTRING(Valor , 4 , 2) + SUBSTRING(Valor , 1 , 2))) END AS Expr1 FROM Parametros AS Parametros_3 WHERE (IdParametro = 6)), 1) = '1') OR (G.HoraInicial IS NULL) AND (SUBSTRING(G.DiasActivos, (SELECT CASE WHEN (@@DATEFIRST - 1) + DATEPART(dw , CONVERT (datetime , SUBSTRING(Valor , 7 , 4) + SUBSTRING(Valor , 4 , 2) + SUBSTRING(Valor , 1 , 2))) > 7 THEN (@@DATEFIRST - 1) + DATEPART(dw , CONVERT (datetime , SUBSTRING(Valor , 7 , 4) + SUBSTRING(Valor , 4 , 2) + SUBSTRING(Valor , 1 , 2))) - 7 ELSE (@@DATEFIRST - 1) + DATEPART(dw , CONVERT (datetime , SUBSTRING(Valor , 7 , 4) + SUBSTRING(Valor , 4 , 2) + SUBSTRING(Valor , 1 , 2))) END AS Expr1 FROM Parametros AS Parametros_2 WHERE (IdParametro = 6)), 1) = '1') OR (G.HoraFinal IS NULL) AND (SUBSTRING(G.DiasActivos, (SELECT CASE WHEN (@@DATEFIRST - 1) + DATEPART(dw , CONVERT (datetime , SUBSTRING(Valor , 7 , 4) + SUBSTRING(Valor , 4 , 2) + SUBSTRING(Valor , 1 , 2))) > 7 THEN (@@DATEFIRST - 1) + DATEPART(dw , CONVERT (datetime , SUBSTRING(Valor , 7 , 4) + SUBSTRING(Valor , 4 , 2) + SUBSTRING(Valor , 1 , 2))) - 7 ELSE (@@DATEFIRST - 1) + DATEPART(dw , CONVERT (datetime , SUBSTRING(Valor , 7 , 4) + SUBSTRING(Valor , 4 , 2) + SUBSTRING(Valor , 1 , 2))) END AS Expr1 FROM Parametros AS Parametros_1 WHERE (IdParametro = 6)), 1) = '1') ) as ProductosActivos LEFT JOIN (SELECT 'S' as Tipo, Pr.CodigoSubGrupo, NomSubGrupo, SUM(CASE WHEN Inactivo = 0 THEN 1 ELSE 0 END) as Cuantos FROM Productos Pr INNER JOIN SubGrupoProductos SG ON Pr.CodigoSubGrupo = SG.CodigoSubGrupo WHERE Pr.CodigoSubGrupo <> '' GROUP BY Pr.CodigoSubGrupo, NomSubGrupo) as Cuenta ON ProductosActivos.Tipo = Cuenta.Tipo AND ProductosActivos.CodigoSubGrupo = Cuenta.CodigoSubGrupo  WHERE (Inactivo IS NULL OR Inactivo = 0) AND (Cuantos IS NULL OR Cuantos > 0) ORDER BY Familia, NomGrupo, NomProducto"
        Else
            ' Lists active products of the given subgroup as Tipo 'P', or 'Q' for packages. The
            ' code '0' instead lists every active product that has any non-empty subgroup. The
            ' weekday position (@@DATEFIRST - 1) + DATEPART(dw, ...), wrapped above 7, gives
            ' Monday 1 through Sunday 7 whatever the server's first day is. With @@DATEFIRST 7, a
            ' Monday has DATEPART 2, so 6 + 2 = 8, which becomes 1.
            Cmd.CommandText = "SELECT CASE WHEN EsPaquete IS NULL OR EsPaquete = 0 THEN 'P' ELSE 'Q' END as Tipo, IdProducto, P.IdGrupo, P.CodigoGrupo, NomProducto, NomGrupo, Precio, Iva, CodigoSubGrupo, P.Inactivo, Familia, P.OrdenEnPantalla, EsPaquete, ElMasCaro, SumaProductos FROM Productos P INNER JOIN GrupoProductos G ON P.IdGrupo = G.IdGrupo WHERE (P.Inactivo IS NULL OR P.Inactivo = 0) AND (CodigoSubGrupo = @CodigoSubGrupo OR @CodigoSubGrupo = '0' AND (CodigoSubGrupo IS NOT NULL AND LEN(CodigoSubGrupo) > 0)) AND ((DATEADD(mi, DATEDIFF(mi, (SELECT SUBSTRING(Valor, 7, 4) + SUBSTRING(Valor, 3, 4) + SUBSTRING(Valor, 1, 2) AS Expr1 FROM Parametros WHERE (IdParametro = 6)),  GETDATE()), '2006-01-01') BETWEEN G.HoraInicial AND G.HoraFinal) OR (G.HoraInicial IS NULL AND G.HoraFinal IS NULL) ) AND ((SUBSTRING(G.DiasActivos, (SELECT CASE WHEN (@@DATEFIRST - 1) + DATEPART(dw , CONVERT (datetime , SUBSTRING(Valor , 7 , 4) + SUBSTRING(Valor , 4 , 2) + SUBSTRING(Valor , 1 , 2))) > 7 THEN (@@DATEFIRST - 1) + DATEPART(dw , CONVERT (datetime , SUBSTRING(Valor , 7 , 4) + SUBSTRING(Valor , 4 , 2) + SUBSTRING(Valor , 1 , 2))) - 7 ELSE (@@DATEFIRST - 1) + DATEPART(dw , CONVERT (datetime , SUBSTRING(Valor , 7 , 4) + SUBSTRING(Valor , 4 , 2) + SUBSTRING(Valor , 1 , 2))) END AS Expr1 FROM Parametros AS Parametros_3 WHERE (IdParametro = 6)), 1) = '1')) ORDER BY CodigoSubGrupo, NomProducto"
            ' The code goes in as a parameter, and @CodigoSubGrupo appears twice in the query text
            ' with the same value.
            Cmd.Parameters.AddWithValue("@CodigoSubGrupo", CodigoSubGrupo)
        End If

        ' A new list is assigned before the Try, so a failed query leaves an empty list rather
        ' than the previous result.
        _ListaDeProductos = New List(Of Productos)
        Try
            Cnn.Open()
            Cnn2.Open()
            Rs = Cmd.ExecuteReader
            If Rs.HasRows Then
                Do While Rs.Read
                    ' Both values are reset for every row, so a discount found for one product
                    ' never carries over to the next.
                    PrecioSinDescuento = Rs("Precio")
                    Descuento = 0
                    ' Only plain products get the discount lookup. Subgroup and package rows keep
                    ' their query price and a Descuento of 0.
                    If Rs("Tipo") = "P" Then
                        ' Computes PrecioConDescuento from the product's own Precio column. A
                        ' discount Tipo of 1 subtracts a fixed amount; any other Tipo takes a
                        ' percentage. For example, Precio 80 with Descuento 25 gives 80 * (1.0 -
                        ' 0.25) = 60. A discount row matches only when its HoraInicial to
                        ' HoraFinal range contains HoyHora and its DiasActivos flag at position
                        ' HoyDia is '1'.
                        Cmd2.CommandText = "SELECT P.IdProducto, NomProducto, Precio, IdGrupo, CASE WHEN D.Descuento IS NULL THEN Precio ELSE CASE WHEN Tipo = 1 THEN  Precio - Descuento ELSE Precio * (1.0 - (Descuento / 100.0)) END END as PrecioConDescuento, " _
                                        & " DxH.IdDescuento, DescripcionDescuento, Tipo, Descuento, " _
                                        & " HoraInicial, HoraFinal, DiasActivos, " _
                                        & " CASE WHEN IdDescuentoHorario IS NULL THEN CONVERT(bit,0) ELSE 1 END as Asignado, " _
                                        & " CASE WHEN IdDescuentoHorario IS NULL THEN 0 ELSE IdDescuentoHorario END as IdDescuentoHorario " _
                                        & " FROM productos P " _
                                        & " INNER JOIN DescuentosxHorario DxH ON P.IdProducto = DxH.IdProducto " _
                                        & " INNER JOIN Descuentos D ON DxH.IdDescuento = D.IdDescuento " _
                                        & " WHERE(p.Inactivo = 0 Or p.Inactivo Is NULL) AND " _
                                        & "(p.IdProducto = " & Rs("IdProducto") & ") " _
                                        & "AND ('" & M.FechaSQL(HoyHora, True) & "' BETWEEN HoraInicial AND HoraFinal) " _
                                        & "AND (SUBSTRING(DiasActivos, CONVERT(int," & HoyDia & ") ,1) = '1')"
                        Rs2 = Cmd2.ExecuteReader
                        If Rs2.HasRows Then
                            Do While Rs2.Read
                                ' With one matching row, Descuento is list price minus discounted
                                ' price, e.g. 50 - 45 = 5. With several rows, the last row read
                                ' decides the price, and Descuento is still measured from the list
                                ' price.
                                Descuento = Rs("Precio") - Rs2("PrecioConDescuento")
                                PrecioSinDescuento = Rs2("PrecioConDescuento")
                            Loop
                        End If
                        ' Closing the reader before the next row frees Cnn2 for the next
                        ' ExecuteReader on Cmd2.
                        Rs2.Close()
                    End If

                    ' Starting from the parameterless constructor means any field skipped below on
                    ' DBNull keeps an empty or zero value. Color, MinMod, MaxMod and Existencia
                    ' are not read by this method at all.
                    Dim NuevoProducto As New Productos
                    With NuevoProducto.EsteProducto
                        .Tipo = Rs("Tipo")
                        .IdProducto = Rs("IdProducto")
                        .NomProducto = Rs("NomProducto")
                        ' Rounding to two decimals happens after the discount, so 33.333 is stored
                        ' as 33.33.
                        .Precio = Math.Round(PrecioSinDescuento, 2)
                        .Descuento = Math.Round(Descuento, 2)
                        .Iva = Rs("Iva")
                        .IdGrupo = Rs("IdGrupo")
                        .NomGrupo = Rs("NomGrupo")
                        If Not IsDBNull(Rs("OrdenEnPantalla")) Then
                            .OrdenEnPantalla = Rs("OrdenEnPantalla")
                        End If
                        .CodigoSubGrupo = ""
                        If Not IsDBNull(Rs("CodigoSubGrupo")) Then
                            .CodigoSubGrupo = Rs("CodigoSubGrupo")
                        End If
                        ' EsPaquete and ElMasCaro can be NULL in these queries, which is why they
                        ' are checked here but read directly in LeeProductosySubGrupos.
                        .EsPaquete = False
                        If Not IsDBNull(Rs("EsPaquete")) Then
                            .EsPaquete = Rs("EsPaquete")
                        End If
                        .ElMasCaro = False
                        If Not IsDBNull(Rs("ElMasCaro")) Then
                            .ElMasCaro = Rs("ElMasCaro")
                        End If
                    End With
                    _ListaDeProductos.Add(NuevoProducto)
                Loop
            End If
        Catch ex As Exception
            ' The exception is logged and not rethrown, so the caller receives whatever rows were
            ' added before the failure.
            Call LogErrores.EscribeError("Error LeeProductos" & vbCrLf & ex.Message, "O")
        Finally
            ' The state checks skip closing a connection that never opened, for example when the
            ' first Open failed.
            If Cnn.State = ConnectionState.Open Then
                Cnn.Close()
            End If
            If Cnn2.State = ConnectionState.Open Then
                Cnn2.Close()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Follows the same two-query flow as LeeProductos. The main query always returns products and
    ''' subgroups together, with NULL columns already replaced in SQL. The optional parameter
    ''' defaults to 0, which means standard prices.
    ''' </summary>
    Private Sub LeeProductosySubGrupos(Optional ByVal IdPrecioEspecial As Integer = 0)
        Dim Cnn As New SqlConnection(System.Configuration.ConfigurationManager.ConnectionStrings("CyravanConnectionString").ConnectionString)
        Dim Cnn2 As New SqlConnection(System.Configuration.ConfigurationManager.ConnectionStrings("CyravanConnectionString").ConnectionString)
        Dim Cmd As New SqlCommand
        Dim Cmd2 As New SqlCommand
        Dim Rs As SqlDataReader = Nothing
        Dim Rs2 As SqlDataReader = Nothing
        Dim PrecioSinDescuento As Double = 0
        Dim Descuento As Double = 0
        Dim M = New Mesas
        Dim Par As New Parametros
        Dim ListaParametros As List(Of Parametros) = Par.ListaDeParametros
        Dim HoraMinima As DateTime = "2006-01-01 " & ListaParametros(3).Parametro.Valor
        Dim HoraMaxima As String = CDate("2006-01-01 " & ListaParametros(4).Parametro.Valor)
        Dim HoyDia As Integer = If(Now.DayOfWeek = DayOfWeek.Sunday, 7, CInt(Now.DayOfWeek))
        Dim HoyHora As DateTime = "2006-01-01 " & Right("00" & Now.Hour, 2) & ":" & Right("00" & Now.Minute, 2)
        If HoyHora < HoraMinima Then
            HoyHora = DateAdd(DateInterval.Day, 1, HoyHora)
        End If
        Cmd2.Connection = Cnn2
        Cmd.Connection = Cnn
        ' 0 means standard prices from Productos. Any other value is written into the SQL text as
        ' a number and joins PreciosEspecialesProductos.
        If IdPrecioEspecial = 0 Then
            ' Unions products (Tipo 'P' or 'Q') with subgroups (Tipo 'S') whose group is active,
            ' open on the computed weekday and within its hours. NULL hours are replaced by bounds
            ' that cover the whole base day, so a group without hours always passes the time test.
            ' A subgroup row appears only if at least one active product in an active group
            ' carries its code. UNION also removes duplicate rows.
            Cmd.CommandText = "SELECT CASE WHEN EsPaquete IS NULL OR EsPaquete = 0 THEN 'P' ELSE 'Q' END as Tipo, P.IdProducto, P.IdGrupo, P.CodigoGrupo, NomProducto, NomGrupo, Precio, Iva, CASE WHEN SG.CodigoSubGrupo IS NULL THEN '' ELSE SG.CodigoSubGrupo END as CodigoSubGrupo, p.Inactivo, Familia, p.OrdenEnPantalla, CASE WHEN p.Color IS NULL THEN 0 ELSE p.Color END as Color, CASE WHEN p.MinMod IS NULL THEN 0 ELSE p.MinMod END as MinMod, CASE WHEN p.MaxMod IS NULL THEN 0 ELSE p.MaxMod END as MaxMod, CASE WHEN p.EsPaquete IS NULL THEN 0 ELSE p.EsPaquete END as EsPaquete, CASE WHEN p.ElMasCaro IS NULL THEN 0 ELSE p.ElMasCaro END As ElMasCaro, CASE WHEN CuantosQuedan IS NULL THEN 10000 ELSE CuantosQuedan END as Existencia FROM Productos P INNER JOIN GrupoProductos G ON P.IdGrupo = G.IdGrupo AND (G.Inactivo IS NULL OR G.Inactivo = 0) LEFT JOIN SubGrupoProductos SG ON P.CodigoSubGrupo = SG.CodigoSubGrupo LEFT JOIN Productos_Conteo PC ON P.IdProducto = PC.IdProducto WHERE (DATEADD(mi, DATEDIFF(mi, " _
                      & " (SELECT SUBSTRING(Valor, 7, 4) + SUBSTRING(Valor, 3, 4) + SUBSTRING(Valor, 1, 2) AS Expr1 FROM Parametros WHERE (IdParametro = 6)), " _
                      & " GETDATE()), '2006-01-01') BETWEEN CASE WHEN G.HoraInicial IS NULL THEN '2006-01-01 00:00' ELSE G.HoraInicial END AND CASE WHEN G.HoraFinal IS NULL THEN '2010-01-01 23:59' ELSE G.HoraFinal END) " _
                      & " AND (SUBSTRING(G.DiasActivos, " _
                      & " (SELECT CASE WHEN (@@DATEFIRST - 1) + DATEPART(dw , CONVERT (datetime , SUBSTRING(Valor , 7 , 4) + SUBSTRING(Valor , 4 , 2) + SUBSTRING(Valor , 1 , 2))) > 7 THEN (@@DATEFIRST - 1) + DATEPART(dw , CONVERT (datetime , SUBSTRING(Valor , 7 , 4) + SUBSTRING(Valor , 4 , 2) + SUBSTRING(Valor , 1 , 2))) - 7 ELSE (@@DATEFIRST - 1) + DATEPART(dw , CONVERT (datetime , SUBSTRING(Valor , 7 , 4) + SUBSTRING(Valor , 4 , 2) + SUBSTRING(Valor , 1 , 2))) END AS Expr1 FROM Parametros AS Parametros_3 WHERE (IdParametro = 6)), 1) = '1') " _
                      & " AND (P.Inactivo IS NULL OR P.Inactivo = 0) UNION " _
                      & "SELECT 'S' as Tipo, IdSubGrupo as IdProducto, IdGrupo, S.CodigoGrupo, NomSubGrupo as NomProducto, NomGrupo, 0 as Precio, 0 as Iva, CodigoSubGrupo, 0 as Inactivo, Familia, OrdenEnPantalla, " _
                      & " 0 as Color, 0 as MinMod, 0 as MaxMod, 0 as EsPaquete, 0 as ElMasCaro, 0 as Existencia FROM SubGrupoProductos S INNER JOIN GrupoProductos G ON S.CodigoGrupo = G.CodigoGrupo AND (G.Inactivo IS NULL OR G.Inactivo = 0) WHERE (DATEADD(mi, DATEDIFF(mi, " _
                      & " (SELECT SUBSTRING(Valor, 7, 4) + SUBSTRING(Valor, 3, 4) + SUBSTRING(Valor, 1, 2) AS Expr1 FROM Parametros WHERE (IdParametro = 6)), " _
                      & " GETDATE()), '2006-01-01') BETWEEN CASE WHEN G.HoraInicial IS NULL THEN '2006-01-01 00:00' ELSE G.HoraInicial END AND CASE WHEN G.HoraFinal IS NULL THEN '2010-01-01 23:59' ELSE G.HoraFinal END) " _
                      & " AND (SUBSTRING(G.DiasActivos, " _
                      & " (SELECT CASE WHEN (@@DATEFIRST - 1) + DATEPART(dw , CONVERT (datetime , SUBSTRING(Valor , 7 , 4) + SUBSTRING(Valor , 4 , 2) + SUBSTRING(Valor , 1 , 2))) > 7 THEN (@@DATEFIRST - 1) + DATEPART(dw , CONVERT (datetime , SUBSTRING(Valor , 7 , 4) + SUBSTRING(Valor , 4 , 2) + SUBSTRING(Valor , 1 , 2))) - 7 ELSE (@@DATEFIRST - 1) + DATEPART(dw , CONVERT (datetime , SUBSTRING(Valor , 7 , 4) + SUBSTRING(Valor , 4 , 2) + SUBSTRING(Valor , 1 , 2))) END AS Expr1 FROM Parametros AS Parametros_3 WHERE (IdParametro = 6)), 1) = '1') " _
                      & " AND (SELECT COUNT(*) FROM Productos Pr INNER JOIN GrupoProductos G ON (Pr.IdGrupo = G.IdGrupo AND (G.Inactivo IS NULL OR G.Inactivo = 0)) WHERE (Pr.Inactivo IS NULL OR Pr.Inactivo = 0) AND (CodigoSubGrupo = S.CodigoSubGrupo)) > 0 ORDER BY Familia, NomGrupo, NomProducto"
        Else
            ' Same union, but products come only from the chosen special price list, at its
            ' PE.Precio. A product missing from that list is left out entirely rather than shown
            ' at its standard price. A subgroup row also needs at least one active product on that
            ' list.
            Cmd.CommandText = "SELECT CASE WHEN EsPaquete IS NULL OR EsPaquete = 0 THEN 'P' ELSE 'Q' END as Tipo, P.IdProducto, P.IdGrupo, P.CodigoGrupo, NomProducto, NomGrupo, PE.Precio, Iva, CASE WHEN CodigoSubGrupo IS NULL THEN '' ELSE CodigoSubGrupo END as CodigoSubGrupo, p.Inactivo, Familia, p.OrdenEnPantalla, CASE WHEN p.Color IS NULL THEN 0 ELSE p.Color END as Color," _
                     & "CASE WHEN p.MinMod IS NULL THEN 0 ELSE p.MinMod END as MinMod, CASE WHEN p.MaxMod IS NULL THEN 0 ELSE p.MaxMod END as MaxMod, " _
                     & "CASE WHEN p.EsPaquete IS NULL THEN 0 ELSE p.EsPaquete END as EsPaquete, CASE WHEN p.ElMasCaro IS NULL THEN 0 ELSE p.ElMasCaro END As ElMasCaro, " _
                     & "CASE WHEN CuantosQuedan IS NULL THEN 10000 ELSE CuantosQuedan END as Existencia " _
                     & "FROM Productos P INNER JOIN GrupoProductos G ON P.IdGrupo = G.IdGrupo AND (G.Inactivo IS NULL OR G.Inactivo = 0) INNER JOIN PreciosEspecialesProductos PE ON P.IdProducto = PE.IdProducto " _
                     & "AND PE.IdPrecioEspecial = " & IdPrecioEspecial & "LEFT JOIN Productos_Conteo PC ON P.IdProducto = PC.IdProducto  WHERE (DATEADD(mi, DATEDIFF(mi, " _
                     & " (SELECT SUBSTRING(Valor, 7, 4) + SUBSTRING(Valor, 3, 4) + SUBSTRING(Valor, 1, 2) AS Expr1 FROM Parametros WHERE (IdParametro = 6)), " _
                     & " GETDATE()), '2006-01-01') BETWEEN CASE WHEN G.HoraInicial IS NULL THEN '2006-01-01 00:00' ELSE G.HoraInicial END AND CASE WHEN G.HoraFinal IS NULL THEN '2010-01-01 23:59' ELSE G.HoraFinal END) " _
                     & " AND (SUBSTRING(G.DiasActivos, " _
                     & " (SELECT CASE WHEN (@@DATEFIRST - 1) + DATEPART(dw , CONVERT (datetime , SUBSTRING(Valor , 7 , 4) + SUBSTRING(Valor , 4 , 2) + SUBSTRING(Valor , 1 , 2))) > 7 THEN (@@DATEFIRST - 1) + DATEPART(dw , CONVERT (datetime , SUBSTRING(Valor , 7 , 4) + SUBSTRING(Valor , 4 , 2) + SUBSTRING(Valor , 1 , 2))) - 7 ELSE (@@DATEFIRST - 1) + DATEPART(dw , CONVERT (datetime , SUBSTRING(Valor , 7 , 4) + SUBSTRING(Valor , 4 , 2) + SUBSTRING(Valor , 1 , 2))) END AS Expr1 FROM Parametros AS Parametros_3 WHERE (IdParametro = 6)), 1) = '1') " _
                     & " AND (P.Inactivo IS NULL OR P.Inactivo = 0) UNION " _
                     & "SELECT 'S' as Tipo, IdSubGrupo as IdProducto, IdGrupo, S.CodigoGrupo, NomSubGrupo as NomProducto, NomGrupo, 0 as Precio, 0 as Iva, CodigoSubGrupo, 0 as Inactivo, Familia, OrdenEnPantalla, " _
                     & " 0 as Color, 0 as MinMod, 0 as MaxMod, 0 as EsPaquete,0 as ElMasCaro, 0 as Exitencia FROM SubGrupoProductos S INNER JOIN GrupoProductos G ON S.CodigoGrupo = G.CodigoGrupo AND (G.Inactivo IS NULL OR G.Inactivo = 0) WHERE (DATEADD(mi, DATEDIFF(mi, " _
                     & " (SELECT SUBSTRING(Valor, 7, 4) + SUBSTRING(Valor, 3, 4) + SUBSTRING(Valor, 1, 2) AS Expr1 FROM Parametros WHERE (IdParametro = 6)), " _
                     & " GETDATE()), '2006-01-01') BETWEEN CASE WHEN G.HoraInicial IS NULL THEN '2006-01-01 00:00' ELSE G.HoraInicial END AND CASE WHEN G.HoraFinal IS NULL THEN '2010-01-01 23:59' ELSE G.HoraFinal END) " _
                     & " AND (SUBSTRING(G.DiasActivos, " _
                     & " (SELECT CASE WHEN (@@DATEFIRST - 1) + DATEPART(dw , CONVERT (datetime , SUBSTRING(Valor , 7 , 4) + SUBSTRING(Valor , 4 , 2) + SUBSTRING(Valor , 1 , 2))) > 7 THEN (@@DATEFIRST - 1) + DATEPART(dw , CONVERT (datetime , SUBSTRING(Valor , 7 , 4) + SUBSTRING(Valor , 4 , 2) + SUBSTRING(Valor , 1 , 2))) - 7 ELSE (@@DATEFIRST - 1) + DATEPART(dw , CONVERT (datetime , SUBSTRING(Valor , 7 , 4) + SUBSTRING(Valor , 4 , 2) + SUBSTRING(Valor , 1 , 2))) END AS Expr1 FROM Parametros AS Parametros_3 WHERE (IdParametro = 6)), 1) = '1') " _
                     & " AND ((SELECT COUNT(*) FROM Productos Pr INNER JOIN GrupoProductos G ON (Pr.IdGrupo = G.IdGrupo AND (G.Inactivo IS NULL OR G.Inactivo = 0)) WHERE (Pr.Inactivo IS NULL OR Pr.Inactivo = 0) AND (CodigoSubGrupo = S.CodigoSubGrupo)) > 0) " _
                     & "AND ((SELECT COUNT(*) FROM Productos Pr1 INNER JOIN PreciosEspecialesProductos PE ON Pr1.IdProducto = PE.IdProducto AND PE.IdPrecioEspecial = " _
                     & IdPrecioEspecial & " WHERE (Pr1.Inactivo IS NULL OR Pr1.Inactivo = 0) AND (CodigoSubGrupo = S.CodigoSubGrupo)) > 0) ORDER BY Familia, NomGrupo, NomProducto"
        End If

        ' As in LeeProductos, the fresh list means an error leaves an empty or partial result,
        ' never an older one.
        _ListaDeProductos = New List(Of Productos)
        Try
            Cnn.Open()
            Cnn2.Open()
            Rs = Cmd.ExecuteReader
            If Rs.HasRows Then
                Do While Rs.Read
                    PrecioSinDescuento = Rs("Precio")
                    Descuento = 0
                    If Rs("Tipo") = "P" Then
                        ' Only D.Tipo = 2 discounts apply in this listing, so fixed-amount
                        ' discounts of Tipo 1 leave these prices unchanged. They are taken off this
                        ' row's price, which for a special price list is the list's own.
                        Cmd2.Parameters.Clear()
                        ' Cmd2 is reused for every row, so the Clear just before this is what
                        ' stops @EstePrecio from being added a second time as a duplicate
                        ' parameter.
                        Cmd2.Parameters.AddWithValue("@EstePrecio", Rs("Precio"))
                        Cmd2.CommandText = "SELECT P.IdProducto, NomProducto, Precio, IdGrupo, CASE WHEN D.Descuento IS NULL THEN @EstePrecio ELSE CASE WHEN Tipo = 1 THEN  @EstePrecio - Descuento ELSE @EstePrecio * (1.0 - (Descuento / 100.0)) END END as PrecioConDescuento, " _
                                        & " DxH.IdDescuento, DescripcionDescuento, Tipo, Descuento, " _
                                        & " HoraInicial, HoraFinal, DiasActivos, " _
                                        & " CASE WHEN IdDescuentoHorario IS NULL THEN CONVERT(bit,0) ELSE 1 END as Asignado, " _
                                        & " CASE WHEN IdDescuentoHorario IS NULL THEN 0 ELSE IdDescuentoHorario END as IdDescuentoHorario " _
                                        & " FROM productos P " _
                                        & " INNER JOIN DescuentosxHorario DxH ON P.IdProducto = DxH.IdProducto " _
                                        & " INNER JOIN Descuentos D ON DxH.IdDescuento = D.IdDescuento " _
                                        & " WHERE(p.Inactivo = 0 Or p.Inactivo IS NULL) AND (D.Tipo = 2) AND " _
                                        & "(p.IdProducto = " & Rs("IdProducto") & ") " _
                                        & "AND ('" & M.FechaSQL(HoyHora, True) & "' BETWEEN HoraInicial AND HoraFinal) " _
                                        & "AND (SUBSTRING(DiasActivos, CONVERT(int," & HoyDia & ") ,1) = '1')"
                        Rs2 = Cmd2.ExecuteReader
                        If Rs2.HasRows Then
                            Do While Rs2.Read
                                ' With a 25 percent discount on a row price of 40,
                                ' PrecioConDescuento is 30, so Descuento becomes 10 and the stored
                                ' Precio becomes 30.
                                Descuento = Rs("Precio") - Rs2("PrecioConDescuento")
                                PrecioSinDescuento = Rs2("PrecioConDescuento")
                            Loop
                        End If
                        Rs2.Close()
                    End If

                    Dim NuevoProducto As New Productos
                    With NuevoProducto.EsteProducto
                        .Tipo = Rs("Tipo")
                        .IdProducto = Rs("IdProducto")
                        .NomProducto = Rs("NomProducto")
                        .Precio = Math.Round(PrecioSinDescuento, 2)
                        .Descuento = Math.Round(Descuento, 2)
                        .Iva = Rs("Iva")
                        .IdGrupo = Rs("IdGrupo")
                        .NomGrupo = Rs("NomGrupo")
                        If Not IsDBNull(Rs("OrdenEnPantalla")) Then
                            .OrdenEnPantalla = Rs("OrdenEnPantalla")
                        End If
                        .CodigoSubGrupo = ""
                        If Not IsDBNull(Rs("CodigoSubGrupo")) Then
                            .CodigoSubGrupo = Rs("CodigoSubGrupo")
                        End If
                        ' No DBNull checks are needed for MinMod through Existencia, because both
                        ' queries replace NULLs in those columns with 0 or 10000, and subgroup
                        ' rows supply literal zeros.
                        .MinMod = Rs("MinMod")
                        .MaxMod = Rs("MaxMod")
                        .EsPaquete = Rs("EsPaquete")
                        .ElMasCaro = Rs("ElMasCaro")
                        .Existencia = Rs("Existencia")
                        If Not IsDBNull(Rs("Color")) Then
                            .Color = Rs("Color")
                        End If
                    End With
                    _ListaDeProductos.Add(NuevoProducto)
                Loop
            End If
        Catch ex As Exception
            ' Logged without rethrowing, so the caller sees only the rows read before the error.
            Call LogErrores.EscribeError("Error LeeProductosySubGrupos" & vbCrLf & ex.Message, "O")
        Finally
            If Cnn.State = ConnectionState.Open Then
                Cnn.Close()
            End If
            If Cnn2.State = ConnectionState.Open Then
                Cnn2.Close()
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Fills _ProductosDeUnPaquete with the products of one package, each carrying its package
    ''' group's name and limits. One connection is enough because no second query runs while the
    ''' reader is open.
    ''' </summary>
    Private Sub TraeProductosDeUnPaquete(ByVal EsteIdPaquete As Integer)
        Dim Cnn As New SqlConnection(System.Configuration.ConfigurationManager.ConnectionStrings("CyravanConnectionString").ConnectionString)
        Dim Cmd As New SqlCommand
        Dim Rs As SqlDataReader = Nothing

        Cmd.Connection = Cnn
        ' Ordering by IdPaqueteGrupo keeps the products of one package group next to each other,
        ' with groups in ascending id. The order within a group is left to the server.
        Cmd.CommandText = "SELECT NombreGrupoPaquete, Minimo, Maximo, PP.IdProducto, NomProducto, Precio, ElMasCaro, MinMod, MaxMod " _
                          & " FROM PaquetesProductos PP " _
                          & "INNER JOIN PaquetesGrupos PG ON PP.IdPaqueteGrupo = PG.IdPaqueteGrupo " _
                          & "INNER JOIN Productos P ON PP.IdProducto = P.IdProducto " _
                          & "WHERE PP.IdPaquete = " & EsteIdPaquete & " ORDER BY PG.IdPaqueteGrupo"

        _ProductosDeUnPaquete = New List(Of sProductosDeUnPaquete)
        ' sProductosDeUnPaquete is a structure, so the one variable can be reused for every row:
        ' Add stores a copy of its current values.
        Dim EsteProductoDeUnPaquete As New sProductosDeUnPaquete

        Try
            Cnn.Open()
            Rs = Cmd.ExecuteReader
            If Rs.HasRows Then
                EsteProductoDeUnPaquete = New sProductosDeUnPaquete
                Do While Rs.Read
                    With EsteProductoDeUnPaquete
                        ' Grupo, Minimo, Maximo, IdProducto, NomProducto and Precio are read
                        ' without DBNull checks. A NULL in any of them raises an exception that
                        ' ends the loop and is logged, leaving the rows already added.
                        .Grupo = Rs("NombreGrupoPaquete")
                        .Minimo = Rs("Minimo")
                        .Maximo = Rs("Maximo")
                        .IdProducto = Rs("IdProducto")
                        .NomProducto = Rs("NomProducto")
                        .Precio = Rs("Precio")
                        ' ElMasCaro, MinMod and MaxMod are reset on each row, so a value from the
                        ' previous product never stays in the reused structure.
                        .ElMasCaro = False
                        If Not IsDBNull(Rs("ElMasCaro")) Then
                            .ElMasCaro = Rs("ElMasCaro")
                        End If
                        .MinMod = 0
                        If Not IsDBNull(Rs("MinMod")) Then
                            .MinMod = Rs("MinMod")
                        End If
                        .MaxMod = 0
                        If Not IsDBNull(Rs("MaxMod")) Then
                            .MaxMod = Rs("MaxMod")
                        End If
                    End With
                    _ProductosDeUnPaquete.Add(EsteProductoDeUnPaquete)
                Loop
            End If
        Catch ex As Exception
            Call LogErrores.EscribeError("Error TraeProductosDeUnPaquete" & vbCrLf & ex.Message, "O")
        Finally
            If Cnn.State = ConnectionState.Open Then
                Cnn.Close()
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Returns every special price of every product, ordered by list and then by product. The list
    ''' is built in the function's own return variable, so it is returned even after a logged
    ''' exception.
    ''' </summary>
    Public Function TraeSoloPreciosEspeciales() As List(Of sPreciosEspeciales)
        TraeSoloPreciosEspeciales = New List(Of sPreciosEspeciales)
        Dim Cnn As New SqlConnection(System.Configuration.ConfigurationManager.ConnectionStrings("CyravanConnectionString").ConnectionString)
        Dim Cmd As New SqlCommand
        Dim Rs As SqlDataReader = Nothing

        Cmd.Connection = Cnn
        Cmd.CommandText = "SELECT IdPrecioEspecial, IdProducto, Precio FROM PreciosEspecialesProductos ORDER BY IdPrecioEspecial, IdProducto"

        Try
            Cnn.Open()
            Rs = Cmd.ExecuteReader
            If Rs.HasRows Then
                Do While Rs.Read
                    Dim EstosPreciosEspeciales As New sPreciosEspeciales
                    EstosPreciosEspeciales.IdPrecioEspecial = Rs("IdPrecioEspecial")
                    EstosPreciosEspeciales.IdProducto = Rs("IdProducto")
                    EstosPreciosEspeciales.Precio = Rs("Precio")
                    TraeSoloPreciosEspeciales.Add(EstosPreciosEspeciales)
                Loop
            Else
                ' An empty table yields one entry with every field 0 rather than an empty list, so
                ' callers get at least one element unless the query fails.
                TraeSoloPreciosEspeciales.Add(New sPreciosEspeciales() With {.IdPrecioEspecial = 0, .IdProducto = 0, .Precio = 0})
            End If
            Rs.Close()
        Catch ex As Exception
            Call LogErrores.EscribeError("Error TraeSoloPreciosEspeciales" & vbCrLf & ex.Message, "O")
        Finally
            If Cnn.State = ConnectionState.Open Then
                Cnn.Close()
            End If
        End Try
    End Function
    ''' <summary>
    ''' Returns the special price lists ordered by Concepto, with the same placeholder and error
    ''' handling as TraeSoloPreciosEspeciales.
    ''' </summary>
    Public Function TraeCatalogoDePreciosEspeciales() As List(Of sPreciosEspecialesCatalogo)
        TraeCatalogoDePreciosEspeciales = New List(Of sPreciosEspecialesCatalogo)
        Dim Cnn As New SqlConnection(System.Configuration.ConfigurationManager.ConnectionStrings("CyravanConnectionString").ConnectionString)
        Dim Cmd As New SqlCommand
        Dim Rs As SqlDataReader = Nothing

        Cmd.Connection = Cnn
        Cmd.CommandText = "SELECT IdPrecioEspecial, Concepto FROM PreciosEspeciales ORDER BY Concepto"

        Try
            Cnn.Open()
            Rs = Cmd.ExecuteReader
            If Rs.HasRows Then
                Do While Rs.Read
                    Dim EstosPreciosEspeciales As New sPreciosEspecialesCatalogo
                    EstosPreciosEspeciales.IdPrecioEspecial = Rs("IdPrecioEspecial")
                    EstosPreciosEspeciales.Concepto = Rs("Concepto")
                    TraeCatalogoDePreciosEspeciales.Add(EstosPreciosEspeciales)
                Loop
            Else
                ' With no rows, the single entry has IdPrecioEspecial 0, the value that
                ' ListaDeProductosySubGrupos treats as standard prices.
                TraeCatalogoDePreciosEspeciales.Add(New sPreciosEspecialesCatalogo() With {.IdPrecioEspecial = 0, .Concepto = ""})
            End If
            Rs.Close()
        Catch ex As Exception
            Call LogErrores.EscribeError("Error TraeCatalogoDePreciosEspeciales" & vbCrLf & ex.Message, "O")
        Finally
            If Cnn.State = ConnectionState.Open Then
                Cnn.Close()
            End If
        End Try
    End Function

End Class
End Namespace
