' Keeps the restaurant's tables (Mesas rows) in SQL Server through their whole life: listing them,
' opening, editing, cancelling, closing with a numbered cheque, moving, discounting, tipping and
' paying. It also manages the Estaciones that group tables under a cash register and its printers.
' Every method that changes a table first calls ChecaMismoEstatusMesa, which refuses rows locked
' in MesasBloqueadas or rows whose status or cheque number differ from what the caller saw. It
' then calls g.ChecaSiHayQueCancelarCheque, which may refuse with -1 or redirect the work to
' another IdMesa, reported back in RespuestaMesa.NuevoIdMesa. Cheques are built by
' ConfigureCrystalReports from a .rpt template and then printed or exported, and the Inserta*
' methods fill its QR subreports. Most methods share the conn, cmd and r fields, and LeeParametro
' only sees values after a caller has loaded losParametros.
Imports System.Data.SqlClient
Imports System.Configuration
Imports System.Drawing
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.ReportSource
Imports System.Web

Namespace BLL
''' <summary>
''' Each instance both represents one table through EstaMesa and serves the operations below.
''' Because those operations share the connection, command, reader and cheque fields, calls on one
''' instance must not overlap.
''' </summary>
Public Class Mesas
    ''' <summary>
    ''' The shared connection for most methods; each opens it and closes it in a Finally or before
    ''' returning. TraeCaja and TraeEstacionDeUnaMesa use their own connections, which is what lets
    ''' CierraMesa call them while this one is open.
    ''' </summary>
    Dim conn As New SqlConnection(ConfigurationManager.ConnectionStrings("CyravanConnectionString").ConnectionString)
    Dim cmd As New SqlCommand
    ''' <summary>
    ''' The reader field is reused by several methods, including TraeCaja on its own connection.
    ''' Each method closes it before running the next query on the same connection, since a
    ''' SqlConnection by default allows only one open reader at a time.
    ''' </summary>
    Dim r As SqlDataReader = Nothing

    ''' <summary>
    ''' The folder holding the .rpt templates. ConfigureCrystalReports and ImprimeAlPagar write a
    ''' template here from the compiled report class only when the file is missing, so a file placed
    ''' here is used instead of the built-in layout.
    ''' </summary>
    Dim DirectorioReportes As String = "C:\ReportesCyravan"

    ''' <summary>
    ''' Callers fill this with Parametros.ListaDeParametros before any LeeParametro call. While it
    ''' is empty, every LeeParametro returns "", which turns off every parameter-driven branch.
    ''' </summary>
    Private losParametros As New List(Of Parametros)
    ''' <summary>
    ''' Holds the id for BuscaParametro, because List.Find passes only the element to its predicate;
    ''' LeeParametro sets it right before searching.
    ''' </summary>
    Dim ParametroABuscar As Integer = 0
    Dim g As New Generales
    ''' <summary>
    ''' The table this instance represents; each object returned by ListaDeMesas carries one row
    ''' here.
    ''' </summary>
    Public EstaMesa As SMesa
    Private _ListaDeMesas As List(Of Mesas)
    ''' <summary>
    ''' Set from Comandas.RevisaServidorCheque for each loaded report. When True, the report is fed
    ''' a CyravanDataSet filled here instead of pulling its own data.
    ''' </summary>
    Private ImprimeChequeConDataSet As Boolean = False
    ''' <summary>
    ''' The table name read by CierraMesa. The QR methods use it only as the Name of their image
    ''' rows, so on other paths it stays "".
    ''' </summary>
    Private NombreMesa As String = ""
    ''' <summary>
    ''' Only ImprimeAlPagar assigns this, setting it to True. The QR methods read it to choose
    ''' between the variant printed at closing and the one printed after payment, so it must be set
    ''' before ConfigureCrystalReports runs.
    ''' </summary>
    Private ImprimeDespuesDePago As Boolean = False
    ''' <summary>
    ''' The cheque number being printed. CierraMesa and ConfigureCrystalReports set it;
    ''' InsertaCodigoQRCF, InsertaCodigoQRFacturacionIC, InsertaQRMercadoPago and InsertaQROlaPago
    ''' read it.
    ''' </summary>
    Private NumeroCheque As Integer = 0

    ''' <summary>
    ''' One table row plus joined data: the waiter's full name, a client info block, the special
    ''' price name, the latest comanda time and a message from remote payment polling. LeeLasMesas
    ''' and LeeUnaMesa each leave different members at their defaults.
    ''' </summary>
    Public Structure SMesa
        Public IdMesa As Integer
        Public Mesa As String
        Public Personas As Integer
        Public FechaDelDia As DateTime
        Public FechaHora As DateTime
        Public IdEmpleado As Integer
        Public Total As Double
        Public Descuento As Double
        Public IVA As Double
        Public Propina As Double
        Public StatusMesa As Integer
        Public NombreEmpleado As String
        Public NumCheque As Integer
        Public IdCliente As Integer
        Public InfoCliente As String
        Public IdDescuento As Integer
        Public IdPrecioEspecial As Integer
        Public NombrePrecioEspecial As String
        Public UltimoMovimiento As DateTime
        Public MensajeEspecial As String
    End Structure

    ''' <summary>
    ''' Starts an empty table with zero ids and amounts and both dates set to the current time.
    ''' NombrePrecioEspecial, UltimoMovimiento and MensajeEspecial stay at structure defaults.
    ''' </summary>
    Public Sub New()
        EstaMesa.IdMesa = 0
        EstaMesa.Mesa = ""
        EstaMesa.Personas = 0
        EstaMesa.FechaDelDia = Now
        EstaMesa.FechaHora = Now
        EstaMesa.IdEmpleado = 0
        EstaMesa.Total = 0
        EstaMesa.Descuento = 0
        EstaMesa.IVA = 0
        EstaMesa.Propina = 0
        EstaMesa.StatusMesa = 0
        EstaMesa.NombreEmpleado = ""
        EstaMesa.NumCheque = 0
        EstaMesa.IdCliente = 0
        EstaMesa.InfoCliente = 0
        EstaMesa.IdDescuento = 0
        EstaMesa.IdPrecioEspecial = 0
    End Sub

    ''' <summary>
    ''' Wraps a structure already filled from a reader; LeeLasMesas builds each list entry this way.
    ''' </summary>
    Public Sub New(ByVal UnaMesa As SMesa)
        EstaMesa = UnaMesa
    End Sub

    ''' <summary>
    ''' FechaHora is always the construction time rather than a parameter. NombrePrecioEspecial,
    ''' UltimoMovimiento and MensajeEspecial stay at structure defaults.
    ''' </summary>
    Public Sub New(ByVal IdMesa As Integer,
                    ByVal Mesa As String,
                    ByVal Personas As Integer,
                    ByVal FechaDelDia As DateTime,
                    ByVal IdEmpleado As Integer,
                    ByVal Total As Double,
                    ByVal Descuento As Double,
                    ByVal IVA As Double,
                    ByVal Propina As Double,
                    ByVal statusMesa As Integer,
                    ByVal NombreEmpleado As String,
                    ByVal NumCheque As Integer,
                    ByVal IdCliente As Integer,
                    ByVal InfoCliente As String,
                    ByVal IdDescuento As Integer,
                    ByVal IdPrecioEspecial As Integer)
        EstaMesa.IdMesa = IdMesa
        EstaMesa.Mesa = Mesa
        EstaMesa.Personas = Personas
        EstaMesa.FechaDelDia = FechaDelDia
        EstaMesa.FechaHora = Now
        EstaMesa.IdEmpleado = IdEmpleado
        EstaMesa.Total = Total
        EstaMesa.Descuento = Descuento
        EstaMesa.IVA = IVA
        EstaMesa.Propina = Propina
        EstaMesa.StatusMesa = statusMesa
        EstaMesa.NombreEmpleado = NombreEmpleado
        EstaMesa.NumCheque = NumCheque
        EstaMesa.IdCliente = IdCliente
        EstaMesa.InfoCliente = InfoCliente
        EstaMesa.IdDescuento = IdDescuento
        EstaMesa.IdPrecioEspecial = IdPrecioEspecial
    End Sub

    ''' <summary>
    ''' Each Get runs the query again and replaces the list, so a caller that needs the list twice
    ''' should keep the result rather than read the property twice.
    ''' </summary>
    Public ReadOnly Property ListaDeMesas(ByVal IdEmpleado As Integer)
        Get
            LeeLasMesas(IdEmpleado)
            Return _ListaDeMesas
        End Get
    End Property

    Private Sub LeeLasMesas(ByVal IdEmpleado As Integer)
        ' Loaded here because ChecaPagosRemotos, called below for each closed table, uses
        ' LeeParametro to decide which providers to poll.
        Dim p As New Parametros
        losParametros = p.ListaDeParametros

        cmd.Connection = conn
        ' Only rows in status 0 and 1 are listed, the values NuevaMesa and CierraMesa write. The
        ' trailing clause makes IdEmpleado 0 mean every waiter. For 7 it reads "M.IdEmpleado = 7
        ' OR 7= 0", which keeps only waiter 7. For 0 it reads "... OR 0= 0", which is always true.
        ' InfoCliente is a multi-line block joined with char(13), and is empty for tables with no
        ' client.
        cmd.CommandText = "SELECT IdMesa, Mesa, Personas, FechaDelDia, M.IdEmpleado, Total, Descuento, IVA, Propina, StatusMesa, E.Nombre + ' ' + E.Apellidos as NombreEmpleado, NumCheque, M.IdCliente," &
                            "CASE WHEN C.IdCliente IS NULL THEN '' ELSE 'Teléfono: ' + Telefono + char(13) + 'Nombre: ' + C.Nombre + ' ' + C.Apellidos + char(13) + " &
                            "'Dirección: ' + Calle + ' ' + Numero + ' ' + NumeroInterior + char(13) + 'Entre: ' + EntreCalle1 + ' y: ' + EntreCalle2 + char(13) + " &
                            "'Colonia: ' + Colonia + ' CP:' + CP END as InfoCliente, M.IdDescuento, CASE WHEN M.IdPrecioEspecial IS NULL THEN 0 ELSE M.IdPrecioEspecial END as IdPrecioEspecial, " &
                            "CASE WHEN PE.IdPrecioEspecial IS NULL THEN '' ELSE PE.Concepto END as NombrePrecioEspecial, FechaHora, (SELECT Max(AQueHora) FROM Comandas WHERE IdMesa = M.IdMesa) as UltimoMovimiento " &
                            "FROM Mesas M INNER JOIN Empleados E ON M.IdEmpleado = E.IdEmpleado " &
                            "LEFT JOIN Clientes C ON M.IdCliente = C.IdCliente AND M.IdCliente <> 0 " &
                            "LEFT JOIN PreciosEspeciales PE ON M.IdPrecioEspecial = PE.IdPrecioEspecial " &
                            "WHERE (StatusMesa IN (0,1)) AND (M.IdEmpleado = " & IdEmpleado & " OR " & IdEmpleado & "= 0)"
        ' A new list is created before the query. A failed query therefore yields the rows read
        ' before the failure, possibly none, and never the previous result.
        _ListaDeMesas = New List(Of Mesas)
        Try
            conn.Open()
            r = cmd.ExecuteReader
            If r.HasRows Then
                While r.Read
                    Dim m As New SMesa
                    m.IdMesa = r.Item("IdMesa")
                    m.Mesa = r.Item("Mesa")
                    m.Personas = r.Item("Personas")
                    m.FechaDelDia = r.Item("FechaDelDia")
                    m.FechaHora = r.Item("FechaHora")
                    m.IdEmpleado = r.Item("IdEmpleado")
                    m.Total = 0
                    ' Amounts are rounded to two decimals here, unlike LeeUnaMesa, which returns
                    ' them as stored.
                    If Not IsDBNull(r.Item("Total")) Then m.Total = Math.Round(r.Item("Total"), 2)
                    m.Descuento = 0
                    If Not IsDBNull(r.Item("Descuento")) Then m.Descuento = Math.Round(r.Item("Descuento"), 2)
                    m.IVA = 0
                    If Not IsDBNull(r.Item("IVA")) Then m.IVA = Math.Round(r.Item("IVA"), 2)
                    m.Propina = 0
                    If Not IsDBNull(r.Item("Propina")) Then m.Propina = Math.Round(r.Item("Propina"), 2)
                    m.StatusMesa = r.Item("StatusMesa")
                    m.NombreEmpleado = r.Item("NombreEmpleado")
                    m.NumCheque = 0
                    If Not IsDBNull(r.Item("NumCheque")) Then m.NumCheque = r.Item("NumCheque")
                    m.IdCliente = r.Item("IdCliente")
                    m.InfoCliente = ""
                    If Not IsDBNull(r.Item("InfoCliente")) Then m.InfoCliente = r.Item("InfoCliente")
                    m.IdDescuento = r.Item("IdDescuento")
                    m.IdPrecioEspecial = r.Item("IdPrecioEspecial")
                    m.NombrePrecioEspecial = r.Item("NombrePrecioEspecial")
                    ' A table with no Comandas gets a NULL maximum from the subquery, so its last
                    ' movement falls back to the business date.
                    m.UltimoMovimiento = m.FechaDelDia
                    If Not IsDBNull(r.Item("UltimoMovimiento")) Then m.UltimoMovimiento = r.Item("UltimoMovimiento")
                    m.MensajeEspecial = ""
                    ' Only closed tables are polled for remote payments. The call may set
                    ' m.StatusMesa to 2 through its ByRef parameter. The entry is still added to
                    ' the list, carrying the provider's message in MensajeEspecial.
                    If m.StatusMesa = 1 Then
                        m.MensajeEspecial = ChecaPagosRemotos(m.IdMesa, m.StatusMesa)
                    End If
                    _ListaDeMesas.Add(New Mesas(m))
                End While
            End If
            r.Close()
        Catch ex As Exception
            ' Errors are only logged; the caller gets no other signal than a short or empty list.
            LogErrores.EscribeError("Error LeeLasMesas" & ex.Message, "O")
        Finally
            If conn.State = ConnectionState.Open Then conn.Close()
        End Try
    End Sub

    ''' <summary>
    ''' The result of the table-changing methods. An empty MensajeError means success. NuevoIdMesa
    ''' is nonzero when ChecaSiHayQueCancelarCheque redirected the work to another table. IdEstacion
    ''' is filled only by NuevaMesa.
    ''' </summary>
    Public Structure RespuestaMesa
        Public IdMesa As Integer
        Public MensajeError As String
        Public NuevoIdMesa As Integer
        Public IdEstacion As Integer
    End Structure

    ''' <summary>
    ''' Opens a new table with status 0, zero totals and cheque 0, and returns its new IdMesa and
    ''' the station its name is mapped to. The name "ACApp" is never stored: those requests go to
    ''' NuevaMesaAC, which generates a numbered name.
    ''' </summary>
    Public Function NuevaMesa(ByVal Mesa As String,
                              ByVal Personas As Integer,
                              ByVal IdEmpleado As Integer,
                              ByVal IdCliente As Integer,
                              Optional ByVal IdPrecioEspecial As Integer = 0) As RespuestaMesa
        If Mesa = "ACApp" Then
            Return NuevaMesaAC(Mesa, Personas, IdEmpleado, IdCliente, IdPrecioEspecial)
        End If
        Dim Resp As New RespuestaMesa

        Resp.IdMesa = 0
        Resp.NuevoIdMesa = 0
        Resp.MensajeError = ""
        cmd.Connection = conn
        Try
            ' The connection is opened once here and closed on every exit path below, including
            ' the early returns.
            conn.Open()
        Catch ex As Exception
            Resp.MensajeError = "Error al iniciar conección: " & ex.Message
            Return Resp
        End Try


        Dim FechaDiaSQL As String = ""
        Dim FechaDelDia As Date
        cmd.CommandText = "SELECT Valor FROM Parametros WHERE IdParametro = 6"
        Try
            ' Parameter row 6 holds the business date as text: day at positions 0-1, month at 3-4,
            ' year at 6-9. It is rebuilt as a Date, then FechaSQL rewrites it as yyyyMMdd for the
            ' insert. A shorter, NULL or non-numeric value throws and the table is not opened.
            FechaDiaSQL = cmd.ExecuteScalar
            FechaDelDia = New Date(FechaDiaSQL.Substring(6, 4), FechaDiaSQL.Substring(3, 2), FechaDiaSQL.Substring(0, 2))
            FechaDiaSQL = FechaSQL(FechaDelDia, False)
        Catch ex As Exception
            Resp.MensajeError = "Error al leer Fecha Del Día: " & ex.Message
            LogErrores.EscribeError(Resp.MensajeError, "O")
            If conn.State = ConnectionState.Open Then conn.Close()
            Return Resp
        End Try

        Dim IdEmpleadoQueAutoriza As Integer = 0
        ' The cash register comes from the one authorized for this process, not from the table's
        ' station.
        Dim IdCaja As Integer = g.EstaAutorizadaLaCaja.IdCaja

        If IdPrecioEspecial = 0 Then
            IdPrecioEspecial = IdEmpleadoQueAutoriza
        End If
        ' No repetir Mesas
        cmd.Parameters.Clear()
        cmd.Parameters.AddWithValue("@Mesa", If(Mesa, ""))
        ' Only tables in status 0 or 1 count as duplicates. A name can therefore be reused once
        ' its earlier table has been moved to another status by PagaMesa, EliminaMesa or
        ' CambiaMesa.
        cmd.CommandText = "SELECT COUNT(*) FROM Mesas WHERE Mesa = @Mesa AND StatusMesa IN (0,1)"
        Try
            If cmd.ExecuteScalar() <> 0 Then
                Resp.MensajeError = "La mesa ya existe !!!"
                If conn.State = ConnectionState.Open Then conn.Close()
                Return Resp
            End If
        Catch ex As Exception
            Resp.MensajeError = "Error al verificar si existe la Mesa: " & ex.Message
            LogErrores.EscribeError(Resp.MensajeError, "O")
            If conn.State = ConnectionState.Open Then conn.Close()
            Return Resp
        End Try

        ' SCOPE_IDENTITY in the same batch returns the identity generated by this INSERT. IdCajero
        ' is set to the opening waiter. The @Mesa bound for the duplicate check is still on the
        ' command and supplies the name.
        cmd.CommandText = "INSERT INTO Mesas(NumCheque, FechaDelDia, Mesa, FechaHora, Personas, IdEmpleado, Total, Descuento, IVA, Propina, StatusMesa, NumFactura, VieneDel, IdCaja, IdCajero, IdDescuento, IdCliente, CambioAMesa, QuienAutoriza, IdPrecioEspecial) VALUES(0, '" & FechaDiaSQL & "', @Mesa, GETDATE()," & Personas & "," & IdEmpleado & ",0, 0, 0, 0, 0, 0, 0, " & IdCaja & "," & IdEmpleado & ",0," & IdCliente & ",'', 0," & IdPrecioEspecial & "); SELECT SCOPE_IDENTITY() ; "
        Try
            Resp.IdMesa = cmd.ExecuteScalar()
            ' A name with no EstacionesMesas row makes ExecuteScalar return Nothing, which
            ' converts to 0 for IdEstacion.
            cmd.CommandText = "SELECT CASE WHEN IdEstacion IS NULL THEN 0 ELSE IdEstacion END FROM EstacionesMesas WHERE Mesa = @Mesa"
            Resp.IdEstacion = cmd.ExecuteScalar()
        Catch ex As Exception
            Resp.IdMesa = 0
            Resp.MensajeError = "Error al dar de alta la Mesa: " & ex.ToString
            LogErrores.EscribeError(Resp.MensajeError, "O")

            ' Returning from the Catch still runs the Finally, so the connection is closed on this
            ' path too.
            Return Resp
        Finally
            If conn.State = ConnectionState.Open Then conn.Close()
        End Try

        Return Resp
    End Function

    ''' <summary>
    ''' Same flow as NuevaMesa, but the given name is replaced by "AC" plus a counter. Unlike
    ''' NuevaMesa it does not look up the station, so IdEstacion stays 0.
    ''' </summary>
    Public Function NuevaMesaAC(ByVal Mesa As String,
                              ByVal Personas As Integer,
                              ByVal IdEmpleado As Integer,
                              ByVal IdCliente As Integer,
                              Optional ByVal IdPrecioEspecial As Integer = 0) As RespuestaMesa
        Dim Resp As New RespuestaMesa

        Resp.IdMesa = 0
        Resp.NuevoIdMesa = 0
        Resp.MensajeError = ""
        cmd.Connection = conn
        Try
            conn.Open()
        Catch ex As Exception
            Resp.MensajeError = "Error al iniciar conección: " & ex.Message
            Return Resp
        End Try

        Dim FechaDiaSQL As String = ""
        Dim FechaDelDia As Date
        cmd.CommandText = "SELECT Valor FROM Parametros WHERE IdParametro = 6"
        Try
            FechaDiaSQL = cmd.ExecuteScalar
            FechaDelDia = New Date(FechaDiaSQL.Substring(6, 4), FechaDiaSQL.Substring(3, 2), FechaDiaSQL.Substring(0, 2))
            FechaDiaSQL = FechaSQL(FechaDelDia, False)
        Catch ex As Exception
            Resp.MensajeError = "Error al leer Fecha Del Día: " & ex.Message
            LogErrores.EscribeError(Resp.MensajeError, "O")
            If conn.State = ConnectionState.Open Then conn.Close()
            Return Resp
        End Try

        Dim IdEmpleadoQueAutoriza As Integer = 0
        Dim IdCaja As Integer = g.EstaAutorizadaLaCaja.IdCaja

        If IdPrecioEspecial = 0 Then
            IdPrecioEspecial = IdEmpleadoQueAutoriza
        End If
        ' The increment and the read run in one batch, so the counter in Numeros row 14 advances
        ' before it is read. A stored 41 becomes 42 and the table is named "AC42"; a NULL counter
        ' starts at 1.
        cmd.CommandText = "UPDATE Numeros SET VAlor = CASE WHEN Valor IS NULL THEN 1 ELSE Valor + 1 END WHERE IdNumero = 14;SELECT Valor FROM Numeros WHERE IdNumero = 14"
        Dim UltimoNumero As Integer = 1
        Try
            UltimoNumero = cmd.ExecuteScalar
        Catch ex As Exception
            ' If the counter cannot be read, the name falls back to "AC1". The duplicate check
            ' below rejects that name while an earlier AC1 is still in status 0 or 1.
            UltimoNumero = 1
        End Try
        Mesa = "AC" & UltimoNumero
        ' No repetir Mesas
        cmd.CommandText = "SELECT COUNT(*) FROM Mesas WHERE Mesa = '" & Mesa & "' AND StatusMesa IN (0,1)"
        Try
            If cmd.ExecuteScalar() <> 0 Then
                Resp.MensajeError = "La mesa ya existe !!!"
                If conn.State = ConnectionState.Open Then conn.Close()
                Return Resp
            End If
        Catch ex As Exception
            Resp.MensajeError = "Error al verificar si existe la Mesa: " & ex.Message
            LogErrores.EscribeError(Resp.MensajeError, "O")
            If conn.State = ConnectionState.Open Then conn.Close()
            Return Resp
        End Try

        cmd.CommandText = "INSERT INTO Mesas(NumCheque, FechaDelDia, Mesa, FechaHora, Personas, IdEmpleado, Total, Descuento, IVA, Propina, StatusMesa, NumFactura, VieneDel, IdCaja, IdCajero, IdDescuento, IdCliente, CambioAMesa, QuienAutoriza, IdPrecioEspecial) VALUES(0, '" & FechaDiaSQL & "', '" & Mesa & "', GETDATE()," & Personas & "," & IdEmpleado & ",0, 0, 0, 0, 0, 0, 0, " & IdCaja & "," & IdEmpleado & ",0," & IdCliente & ",'', 0," & IdPrecioEspecial & "); SELECT SCOPE_IDENTITY() ; "
        Try
            Resp.IdMesa = cmd.ExecuteScalar()
        Catch ex As Exception
            Resp.IdMesa = 0
            Resp.MensajeError = "Error al dar de alta la Mesa: " & ex.ToString
            LogErrores.EscribeError(Resp.MensajeError, "O")

            Return Resp
        Finally
            If conn.State = ConnectionState.Open Then conn.Close()
        End Try

        Return Resp
    End Function

    ''' <summary>
    ''' Reads one table regardless of status. When the id does not exist or the query fails, the
    ''' result is a default structure whose IdMesa is 0. InfoCliente and NombrePrecioEspecial are
    ''' left empty, UltimoMovimiento is the current time, and FechaHora is not read.
    ''' </summary>
    Public Function LeeUnaMesa(ByVal IdMesa As Integer) As SMesa
        Dim ESTA As New SMesa
        cmd.CommandText = "SELECT M.*, Nombre + ' ' + Apellidos as NombreEmpleado FROM Mesas M INNER JOIN Empleados E ON M.IdEmpleado = E.IdEmpleado WHERE IdMesa = " & IdMesa
        cmd.Connection = conn
        Try
            conn.Open()
            r = cmd.ExecuteReader
            If r.HasRows Then
                While r.Read
                    ESTA.IdMesa = r.Item("IdMesa")
                    ESTA.Mesa = r.Item("Mesa")
                    ESTA.Personas = r.Item("Personas")
                    ESTA.FechaDelDia = r.Item("FechaDelDia")
                    ESTA.IdEmpleado = r.Item("IdEmpleado")
                    ESTA.Total = 0
                    If Not IsDBNull(r.Item("Total")) Then ESTA.Total = r.Item("Total")
                    ESTA.Descuento = 0
                    If Not IsDBNull(r.Item("Descuento")) Then ESTA.Descuento = r.Item("Descuento")
                    ESTA.IVA = 0
                    If Not IsDBNull(r.Item("IVA")) Then ESTA.IVA = r.Item("IVA")
                    ESTA.Propina = 0
                    If Not IsDBNull(r.Item("Propina")) Then ESTA.Propina = r.Item("Propina")
                    ESTA.StatusMesa = r.Item("StatusMesa")
                    ESTA.NombreEmpleado = r.Item("NombreEmpleado")
                    ' Unlike the amounts above, NumCheque is read without a NULL check. A NULL
                    ' there throws, is logged, and the result keeps only the fields set so far.
                    ESTA.NumCheque = r.Item("NumCheque")
                    ESTA.IdCliente = 0
                    If Not IsDBNull(r.Item("IdCliente")) Then ESTA.IdCliente = r.Item("IdCliente")
                    ESTA.InfoCliente = ""
                    ESTA.IdDescuento = 0
                    If Not IsDBNull(r.Item("IdDescuento")) Then ESTA.IdDescuento = r.Item("IdDescuento")
                    ESTA.IdPrecioEspecial = 0
                    If Not IsDBNull(r.Item("IdPrecioEspecial")) Then ESTA.IdPrecioEspecial = r.Item("IdPrecioEspecial")
                    ESTA.NombrePrecioEspecial = ""
                    ESTA.UltimoMovimiento = Now
                End While
            End If
            r.Close()
        Catch ex As Exception
            LogErrores.EscribeError("Error LeeUnaMesa" & ex.Message, "O")
        Finally
            If conn.State = ConnectionState.Open Then conn.Close()
        End Try
        Return ESTA
    End Function

    ''' <summary>
    ''' Formats a date for SQL text as yyyyMMdd, optionally followed by a 24-hour time. For example,
    ''' 9:05 in the evening becomes " 21:05", with Right("00" &amp; 5, 2) supplying the minutes'
    ''' leading zero. Seconds are dropped.
    ''' </summary>
    Public Function FechaSQL(ByVal Fecha As Date, Optional ByVal ConHora As Boolean = False) As String
        Dim Laf As String = ""
        Laf = Fecha.ToString("yyyyMMdd")
        If ConHora Then
            Laf &= " " & Right("00" & Hour(Fecha), 2) & ":" & Right("00" & Minute(Fecha), 2)
        End If
        Return Laf
    End Function

    ''' <summary>
    ''' Finds the cash register, and through the ByRef argument its special price list, in two
    ''' stages. First it looks through the station a table is mapped to: by name, by IdMesa, or with
    ''' no filter when both are omitted, in which case every mapping row is read and the last one
    ''' wins. If that finds nothing, it uses the register whose Descripcion equals this machine's
    ''' name. The result is 0 when neither stage finds a row and -1 when the second stage fails.
    ''' </summary>
    Public Function TraeCaja(Optional ByVal deEstaMesa As String = "", Optional ByVal esteIdMesa As Integer = 0, Optional ByRef esteIdPrecioEspecial As Integer = 0) As Integer
        Dim c As New SqlConnection(ConfigurationManager.ConnectionStrings("CyravanConnectionString").ConnectionString)
        Dim comand As New SqlCommand
        comand.Connection = c

        Dim esaCaja As Integer = 0
        Try
            c.Open()

            comand.CommandText = "SELECT CASE WHEN E.IdCaja IS NULL THEN 0 ELSE E.IdCaja END as IdCaja, CASE WHEN IdPrecioEspecial IS NULL THEN 0 ELSE IdPrecioEspecial END as IdPrecioEspecial FROM EstacionesMesas EM INNER JOIN Estaciones E ON EM.IdEstacion = E.IdEstacion INNER JOIN Cajas C ON E.IdCaja = C.IdCaja "
            If deEstaMesa.Length > 0 Then

                comand.CommandText &= "WHERE Mesa = @Mesa"
                comand.Parameters.AddWithValue("@Mesa", deEstaMesa)
            ElseIf esteIdMesa <> 0 Then
                ' The IdMesa form only matches tables still in status 0. For a closed or paid
                ' table the first stage finds nothing, and the machine-name fallback decides.
                comand.CommandText &= "WHERE Mesa IN (SELECT Mesa FROM Mesas WHERE StatusMesa = 0 AND IdMesa = " & esteIdMesa & ")"
            End If

            r = comand.ExecuteReader
            If r.HasRows Then
                While r.Read
                    esaCaja = r.Item("IdCaja")
                    ' When several rows come back, the loop keeps the last row's values for both
                    ' the register and the special price.
                    esteIdPrecioEspecial = r.Item("IdPrecioEspecial")
                End While
            End If
            r.Close()
        Catch ex As Exception
            LogErrores.EscribeError("Error TraeCaja" & ex.Message, "O")
        End Try
        Try
            ' Runs only when the first stage gave 0, either because no mapping matched or because
            ' that stage failed and was logged.
            If esaCaja = 0 Then
                comand.CommandText = "SELECT IdCaja, CASE WHEN IdPrecioEspecial IS NULL THEN 0 ELSE IdPrecioEspecial END as IdPrecioEspecial FROM Cajas WHERE Descripcion = '" & My.Computer.Name & "'"
                r = comand.ExecuteReader
                If r.HasRows Then
                    While r.Read
                        esaCaja = r.Item("IdCaja")
                        esteIdPrecioEspecial = r.Item("IdPrecioEspecial")
                    End While
                End If
            End If
            r.Close()
            Return esaCaja
        Catch ex As Exception
            LogErrores.EscribeError("Error TraeCaja 2" & ex.Message, "O")
            Return -1
        Finally
            If c.State = ConnectionState.Open Then c.Close()
        End Try

    End Function

    ''' <summary>
    ''' Returns the stored status, or -1 if the query fails. For an IdMesa that does not exist,
    ''' ExecuteScalar returns Nothing, which converts to 0, the same value as an open table.
    ''' </summary>
    Public Function ChecaStatusDeUnaMesa(ByVal EsteIdMesa As Integer) As Integer
        Dim StatusMesa As Integer = -1
        cmd.Connection = conn
        cmd.CommandText = "SELECT StatusMesa FROM Mesas WHERE IdMesa = " & EsteIdMesa
        Try
            conn.Open()
            StatusMesa = cmd.ExecuteScalar
            Return StatusMesa
        Catch ex As Exception
            LogErrores.EscribeError("Error ChecaStatusDeUnaMesa" & ex.Message, "O")
            Return -1
        Finally
            If conn.State = ConnectionState.Open Then conn.Close()
        End Try
    End Function

    ''' <summary>
    ''' Changes a table's guest count and waiter. The checks run in a fixed order. First the status
    ''' check, then the cheque check, which can refuse with -1 or name another table that receives
    ''' the update instead.
    ''' </summary>
    Public Function EditaMesa(ByVal Personas As Integer,
                              ByVal IdEmpleado As Integer,
                              ByVal IdMesa As Integer,
                              ByVal StatusMesa As Integer,
                              ByVal NumCheque As Integer) As RespuestaMesa
        Dim RESULTA As New RespuestaMesa
        Dim IdMesaDestino As Integer = 0

        RESULTA.MensajeError = ""
        RESULTA.IdMesa = IdMesa
        ' Passes the status and cheque number the caller last saw. Any text coming back means the
        ' row is locked or has changed since, and nothing is written.
        RESULTA.MensajeError = ChecaMismoEstatusMesa(IdMesa, StatusMesa, NumCheque)
        If RESULTA.MensajeError.Length > 0 Then
            RESULTA.IdMesa = IdMesa
            RESULTA.NuevoIdMesa = 0
            Return RESULTA
        End If

        ' -1 refuses the edit. A different id becomes the target of the update and is reported in
        ' NuevoIdMesa so the caller can follow it. When the same id comes back, NuevoIdMesa stays
        ' 0.
        IdMesaDestino = g.ChecaSiHayQueCancelarCheque(IdMesa, 0)
        If IdMesaDestino = -1 Then
            RESULTA.MensajeError = "No se puede editar la Mesa porque está cerrada y ya tiene algún pago !!!"
            Return RESULTA
        ElseIf IdMesaDestino <> IdMesa Then
            RESULTA.NuevoIdMesa = IdMesaDestino
            IdMesa = IdMesaDestino
        Else
            RESULTA.NuevoIdMesa = 0
        End If
        ' Reached with 0 when the caller passed 0 or the cheque check returned 0; nothing is
        ' updated in that case.
        If IdMesa = 0 Then
            RESULTA.MensajeError = "Error al editar mesa, falta el IdMesa !!!"
        Else


            cmd.Connection = conn
            cmd.CommandText = "UPDATE Mesas SET Personas = " & Personas & ", IdEmpleado = " & IdEmpleado & " WHERE IdMesa = " & IdMesa
            Try
                conn.Open()
                cmd.ExecuteNonQuery()
            Catch ex As Exception
                RESULTA.MensajeError = "No se pudo cambiar peronas o mesero !!!" & vbCrLf & ex.Message
                LogErrores.EscribeError("Error EditaMesa" & ex.Message, "O")
            Finally
                If conn.State = ConnectionState.Open Then conn.Close()
            End Try
        End If

        Return RESULTA
    End Function

    ''' <summary>
    ''' Cancels a table and archives its items, with the same status check and redirection as
    ''' EditaMesa.
    ''' </summary>
    Public Function EliminaMesa(ByVal IdMesa As Integer,
                                ByVal StatusMesa As Integer,
                                ByVal NumCheque As Integer,
                                ByVal IdMotivo As Integer,
                                ByVal IdEmpleado As Integer) As RespuestaMesa
        Dim RESULTA As New RespuestaMesa
        RESULTA.IdMesa = IdMesa
        RESULTA.MensajeError = ""
        RESULTA.NuevoIdMesa = 0
        RESULTA.MensajeError = ChecaMismoEstatusMesa(IdMesa, StatusMesa, NumCheque)
        If RESULTA.MensajeError.Length > 0 Then
            RESULTA.IdMesa = IdMesa
            RESULTA.NuevoIdMesa = 0
            Return RESULTA
        End If

        Dim IdMesaDestino As Integer = 0

        IdMesaDestino = g.ChecaSiHayQueCancelarCheque(IdMesa, 0)
        If IdMesaDestino = -1 Then
            RESULTA.MensajeError = "No se puede elimminar la Mesa porque está cerrada y ya tiene algún pago !!!"
            Return RESULTA

        ElseIf IdMesaDestino <> IdMesa Then
            RESULTA.NuevoIdMesa = IdMesaDestino
            IdMesa = IdMesaDestino
        Else
            RESULTA.NuevoIdMesa = 0
        End If
        If IdMesa = 0 Then
            RESULTA.MensajeError = "Error al eliminar mesa, falta el IdMesa !!!"
        Else
            cmd.Connection = conn
            ' The batch runs three statements in order. The table gets status 4 and the
            ' authorizing employee. Every comanda is copied to CancelacionComandas with QueHizo 4.
            ' Only then are the comandas marked 4. The copy must come first because ComandaImpresa
            ' is derived from the original QueHizo: 1 when it was 6, otherwise 0. An IdMotivo
            ' missing from Motivos is stored as 0 with an empty text.
            cmd.CommandText = "UPDATE Mesas SET StatusMesa = 4, QuienAutoriza = " & IdEmpleado & " WHERE IdMesa = " & IdMesa & "; " &
                      "INSERT CancelacionComandas(IdComanda,IdMesa,Mesa,NumComanda,IdProducto,NomProducto,Cantidad,Precio,IVA,Descuento,Monto,QueHizo,AQueHora,IdEmpleado,Quien,IdCaja,Caja,IdMotivo,Motivo,ComandaImpresa) " &
                      "SELECT IdComanda, C.IdMesa, Mesa, NumComanda, C.IdProducto, NomProducto, Cantidad, C.Precio, C.IVA, C.Descuento, Monto, 4, GETDATE(), C.IdEmpleado," &
                      "(SELECT Apellidos + ' ' + Nombre FROM Empleados WHERE IdEmpleado = " & IdEmpleado & "), M.IdCaja, Ca.Descripcion ,CASE WHEN Mo.IdMotivo IS NULL THEN 0 ELSE IdMotivo END, " &
                      "CASE WHEN Mo.IdMotivo IS NULL THEN '' ELSE Motivo END, CASE WHEN QueHizo = 6 THEN 1 ELSE 0 END " &
                      "FROM Comandas C " &
                      "INNER JOIN Productos P ON C.IdProducto = P.IdProducto " &
                      "INNER JOIN Mesas M ON C.IdMesa = M.IdMesa " &
                      "INNER JOIN Cajas Ca ON Ca.IdCaja = M.IdCaja " &
                      "LEFT JOIN Motivos Mo ON Mo.IdMotivo = " & IdMotivo &
                      " WHERE C.IdMesa = " & IdMesa & "; " &
                      "UPDATE Comandas SET QueHizo = 4, AQueHora = GETDATE() WHERE IdMesa = " & IdMesa
            Try
                conn.Open()
                cmd.ExecuteNonQuery()
            Catch ex As Exception
                ' The inner joins skip comandas whose product, table or register row is missing.
                ' The final update still marks those comandas, so they end up cancelled without an
                ' archive row.
                RESULTA.MensajeError = "No se pudo eliminar mesa !!!\n" & ex.Message
                LogErrores.EscribeError("Error EliminaMesa" & ex.Message, "O")
            Finally
                If conn.State = ConnectionState.Open Then conn.Close()
            End Try
        End If

        Return RESULTA
    End Function

    ''' <summary>
    ''' Closes a table: assigns the next cheque number, prints the cheque where the register prints,
    ''' then sets the table to status 1 and its comandas to QueHizo 1. The status check and
    ''' redirection work as in EditaMesa.
    ''' </summary>
    Public Function CierraMesa(ByVal EsteIdMesa As Integer,
                               ByVal StatusMesa As Integer,
                               ByVal NumCheque As Integer,
                               ByVal PorPersona As Boolean) As RespuestaMesa
        Dim RESULTA As New RespuestaMesa
        RESULTA.MensajeError = ""
        RESULTA.IdMesa = EsteIdMesa
        RESULTA.NuevoIdMesa = 0
        RESULTA.MensajeError = ChecaMismoEstatusMesa(EsteIdMesa, StatusMesa, NumCheque)
        If RESULTA.MensajeError.Length > 0 Then
            Return RESULTA
        End If


        Dim IdMesaDestino As Integer = 0
        IdMesaDestino = g.ChecaSiHayQueCancelarCheque(EsteIdMesa, 0)
        If IdMesaDestino = -1 Then
            RESULTA.MensajeError = "No se puede cerrar la Mesa porque está cerrada y ya tiene algún pago !!!"
            Return RESULTA

        ElseIf IdMesaDestino <> EsteIdMesa Then
            RESULTA.NuevoIdMesa = IdMesaDestino
            EsteIdMesa = IdMesaDestino
        Else
            RESULTA.NuevoIdMesa = 0
        End If

        Dim p As New Parametros
        ' Loaded here because the parameter 105 lookup below, and LeeParametro inside
        ' ConfigureCrystalReports, depend on it.
        losParametros = p.ListaDeParametros

        Try
            conn.Open()
        Catch Ex As Exception
            RESULTA.MensajeError = "No se pudo abrir conección con el Servidor" & Ex.Message
            Return RESULTA
        End Try

        cmd.Connection = conn
        Dim EsteComanda As New Comandas
        ' Total + Descuento gives the amount before discounts, because MeteDescuento adds each
        ' discount to Descuento while subtracting it from Total. A 100 table with a 20 discount
        ' stores Total 80 and Descuento 20 and reads back 100 here. A fully discounted table
        ' therefore still closes; only a table with no charges is refused.
        cmd.CommandText = "SELECT Mesa, Total + Descuento as TotalMesa, IdEmpleado FROM Mesas WHERE IdMesa = " & EsteIdMesa
        Dim TotalDeLaMesa As Double = 0
        Dim esMesa As String = ""
        Dim esIdEmpleado As Integer = 0
        Try
            r = cmd.ExecuteReader
            If r.HasRows Then
                While r.Read
                    TotalDeLaMesa = r.Item("TotalMesa")
                    esMesa = r.Item("Mesa")
                    NombreMesa = r.Item("Mesa")
                    esIdEmpleado = r.Item("IdEmpleado")
                End While
            End If
            r.Close()
        Catch Ex As Exception
            RESULTA.MensajeError = "Error al leer total de la mesa !!!" & vbCrLf & Ex.Message
        End Try

        ' Also reached when the row could not be read; the read error is then kept instead of the
        ' "in zeros" text.
        If TotalDeLaMesa = 0 Then
            If conn.State = ConnectionState.Open Then conn.Close()
            If RESULTA.MensajeError.Length = 0 Then
                RESULTA.MensajeError = "Mesa en ceros !!!"
            End If
            Return RESULTA
        End If

        Dim esteIdPrecioEspecial As Integer = 0
        ' Passing the IdMesa makes TraeCaja match the table's station. The special price it also
        ' returns is not used further here.
        Dim EstaCaja As Integer = TraeCaja(, EsteIdMesa, esteIdPrecioEspecial)
        Dim esteNombreImpresora As String = ""
        Dim SigueCerrando As Boolean = True
        ' For a register listed in parameter 105, the cheque number is still assigned and the
        ' table still closed; only the printing is skipped.
        Dim ImprimeEnEstaCaja As Boolean = Not EsCajaQueNoImprime(p(105), EstaCaja)     '105 = Cajas que no imprimen cheque

        If ImprimeEnEstaCaja Then
            ' From here, closing depends on printing. SigueCerrando becomes True again only if the
            ' cheque is produced without an error message.
            SigueCerrando = False

            ' The station's cheque printer takes precedence. The register's ImpresoraCheques is
            ' used only when the station has no printer or the table is not mapped to a station.
            TraeEstacionDeUnaMesa(esMesa, esteNombreImpresora)

            If esteNombreImpresora.Length = 0 Then
                cmd.CommandText = "SELECT ImpresoraCheques FROM Cajas WHERE IdCaja = " & EstaCaja
                Try
                    esteNombreImpresora = ""
                    Dim laImpresora As Object = cmd.ExecuteScalar
                    If Not IsDBNull(laImpresora) Then esteNombreImpresora = laImpresora
                Catch ex As Exception
                    RESULTA.MensajeError = "Error al obtener el nombre de la Impresora de Cheques" & vbCrLf & ex.Message
                    LogErrores.EscribeError(RESULTA.MensajeError, "O")
                    If conn.State = ConnectionState.Open Then conn.Close()
                    Return RESULTA
                End Try
            End If

            NumeroCheque = 0
        End If

        ' Reads the counter in Numeros row 1 and advances it in the same batch, returning the
        ' value before the increment: a stored 120 gives cheque 120 and leaves 121. The same batch
        ' locks the table in MesasBloqueadas, so ChecaMismoEstatusMesa refuses other changes while
        ' the cheque prints. IdCaja and IdEmpleado are filled only when that column exists. The
        ' number stays used even if printing later fails and the table stays open.
        cmd.CommandText = "DECLARE @@EsteCheque int; SELECT @@EsteCheque = Valor FROM Numeros WHERE IdNumero = 1; UPDATE Numeros SET Valor = Valor + 1 WHERE IdNumero = 1; IF (COL_LENGTH('MesasBloqueadas', 'IdCaja') IS NULL) 
                                INSERT MesasBloqueadas(IdMesa) VALUES(" & EsteIdMesa & ") 
                            ELSE
                                 INSERT MesasBloqueadas(IdMesa, IdCaja, IdEmpleado) 
                                            VALUES(" & EsteIdMesa & "," & EstaCaja & "," & esIdEmpleado & "); SELECT @@EsteCheque;"
        Try
            ' This is assigned before ConfigureCrystalReports runs because InsertaCodigoQRCF,
            ' InsertaCodigoQRFacturacionIC, InsertaQRMercadoPago and InsertaQROlaPago read this field, not the table's
            ' NumCheque.
            NumeroCheque = cmd.ExecuteScalar()
        Catch EX As Exception
            RESULTA.MensajeError = ("Error al obtener el cheque " & EX.Message)
            LogErrores.EscribeError(RESULTA.MensajeError, "O")
            If conn.State = ConnectionState.Open Then conn.Close()
            Return RESULTA
        End Try

        ' Tables whose names start with "AC", the ones NuevaMesaAC creates, get no cheque report.
        ' The branch below prints their comanda instead and ignores its errors, so their closing
        ' always continues.
        If ImprimeEnEstaCaja Then
            ''Inicia AC
            If esMesa.StartsWith("AC") Then
                If LeeParametro(24) = "1" Then      ' Si = 1 Imprime comanda al cerrar cuenta
                    Try
                        EsteComanda.ImprimeComanda(EsteIdMesa, 0, True)
                    Catch ex As Exception
                    End Try
                End If
            Else
                RESULTA.MensajeError = ConfigureCrystalReports(EsteIdMesa, NumeroCheque, esteNombreImpresora, PorPersona)
            End If
            SigueCerrando = RESULTA.MensajeError.Length = 0
        End If
        ''Fin

        cmd.CommandText = "DELETE MesasBloqueadas WHERE IdMesa = " & EsteIdMesa & "; "
        ' The lock taken with the cheque number is removed in every case. The status and comanda
        ' updates are appended only when closing continues. The "AND StatusMesa = 0" condition
        ' stops a table that was already closed from receiving a second cheque number.
        If SigueCerrando Then
            cmd.CommandText &= "UPDATE Mesas SET NumCheque = " & NumeroCheque & ", StatusMesa = 1 WHERE IdMesa = " & EsteIdMesa & " AND StatusMesa = 0; " &
                   "UPDATE Comandas SET QueHizo = 1, AQueHora = GETDATE() WHERE IdMesa = " & EsteIdMesa
        End If
        Try
            cmd.ExecuteNonQuery()
        Catch Ex As Exception
            RESULTA.MensajeError = "Error al actualizar estátus de la Mesa o Comandas" & Ex.Message
            LogErrores.EscribeError(RESULTA.MensajeError, "O")
        End Try
        conn.Close()

        Return RESULTA
    End Function

    ''' <summary>
    ''' Moves all comandas from one table to another. Both tables are checked against what the
    ''' caller saw, and the cheque check may redirect or refuse either one. The origin is left in
    ''' status 5 with the destination's name in CambioAMesa. RESULTA.IdMesa reports the origin
    ''' actually used; NuevoIdMesa always reports the destination.
    ''' </summary>
    Public Function CambiaMesa(ByVal IdMesaOrigen As Integer,
                               ByVal StatusMesaOrigen As Integer,
                               ByVal NumChequeOrigen As Integer,
                               ByVal IdMesaDestino As Integer,
                               ByVal StatusMesaDestino As Integer,
                               ByVal NumChequeDestino As Integer,
                               ByVal IdEmpleado As Integer) As RespuestaMesa
        Dim RESULTA As New RespuestaMesa

        RESULTA.IdMesa = IdMesaOrigen
        RESULTA.MensajeError = ""
        RESULTA.NuevoIdMesa = 0
        RESULTA.MensajeError = ChecaMismoEstatusMesa(IdMesaOrigen, StatusMesaOrigen, NumChequeOrigen)
        If RESULTA.MensajeError.Length > 0 Then
            Return RESULTA
        End If
        RESULTA.MensajeError = ChecaMismoEstatusMesa(IdMesaDestino, StatusMesaDestino, NumChequeDestino)
        If RESULTA.MensajeError.Length > 0 Then
            Return RESULTA
        End If

        Dim IdMesa As Integer = 0

        IdMesa = g.ChecaSiHayQueCancelarCheque(IdMesaOrigen, 0)
        If IdMesa = -1 Then
            RESULTA.MensajeError = "No se puede cambiar la Mesa porque la Mesa de Origen está cerrada y ya tiene algún pago !!!"
            Return RESULTA
        ElseIf IdMesa <> IdMesaOrigen Then
            RESULTA.IdMesa = IdMesa
            IdMesaOrigen = IdMesa
        Else
            RESULTA.NuevoIdMesa = 0
        End If

        IdMesa = g.ChecaSiHayQueCancelarCheque(IdMesaDestino, 0)
        If IdMesa = -1 Then
            RESULTA.MensajeError = "No se puede cambiar la Mesa porque la Mesa de Destino está cerrada y ya tiene algún pago !!!"
            Return RESULTA
        ElseIf IdMesa <> IdMesaDestino Then
            IdMesaDestino = IdMesa
            RESULTA.NuevoIdMesa = IdMesa
        End If
        RESULTA.NuevoIdMesa = IdMesaDestino
        cmd.Connection = conn
        ' Reads both rows at once to get the destination's name and the combined guest count. For
        ' example, 2 guests at the origin and 4 at the destination leave 6 on the destination.
        cmd.CommandText = "SELECT IdMesa, Mesa, Personas FROM Mesas WHERE IdMesa IN (" & IdMesaOrigen & "," & IdMesaDestino & ")"
        Dim esMesa As String = ""
        Dim personasNuevaMesa As Integer = 0
        Try
            conn.Open()
            r = cmd.ExecuteReader
            If r.HasRows Then
                While r.Read
                    If r.Item("IdMesa") = IdMesaDestino Then
                        esMesa = r.Item("Mesa")
                    End If
                    personasNuevaMesa += r.Item("Personas")
                End While
            End If
            r.Close()

            cmd.Parameters.Clear()
            cmd.Parameters.AddWithValue("@CambioAMesa", esMesa)
            ' In one batch, the comandas are moved before the origin is marked. The destination's
            ' totals are not touched here; SumaMesa recomputes them afterwards.
            cmd.CommandText = "UPDATE Comandas SET IdMesa = " & IdMesaDestino & " WHERE IdMesa = " & IdMesaOrigen & "; " &
                              "UPDATE Mesas SET StatusMesa = 5, CambioAMesa = @CambioAMesa, QuienAutoriza = " & IdEmpleado & " WHERE IdMesa = " & IdMesaOrigen & "; " &
                              "UPDATE Mesas SET Personas = " & personasNuevaMesa & " WHERE IdMesa = " & IdMesaDestino
            cmd.ExecuteNonQuery()
        Catch ex As Exception
            RESULTA.MensajeError = "No se pudo cambiar a la Mesa " & esMesa & " !!!\n" & ex.Message
            LogErrores.EscribeError(RESULTA.MensajeError, "O")
        Finally
            If conn.State = ConnectionState.Open Then conn.Close()
        End Try
        Dim EsteComanda As New Comandas
        ' Runs even when the batch failed, recomputing the destination from whatever comandas it
        ' now holds.
        EsteComanda.SumaMesa(IdMesaDestino, 0)
        Return RESULTA
    End Function

    ''' <summary>
    ''' Applies a discount to a table and records it in CancelacionComandas, after the usual status
    ''' check and redirection.
    ''' </summary>
    Public Function MeteDescuento(ByVal IdMesa As Integer,
                               ByVal StatusMesa As Integer,
                               ByVal NumCheque As Integer,
                               ByVal IdDescuento As Integer,
                               ByVal Tipo As Integer,
                               ByVal Descuento As Double,
                               ByVal IdMotivo As Integer,
                               ByVal IdEmpleado As Integer) As RespuestaMesa
        Dim RESULTA As New RespuestaMesa

        RESULTA.MensajeError = ""
        RESULTA.IdMesa = IdMesa
        RESULTA.NuevoIdMesa = 0
        RESULTA.MensajeError = ChecaMismoEstatusMesa(IdMesa, StatusMesa, NumCheque)
        If RESULTA.MensajeError.Length > 0 Then
            Return RESULTA
        End If

        Dim IdMesaDestino As Integer = 0

        IdMesaDestino = g.ChecaSiHayQueCancelarCheque(IdMesa, 0)
        If IdMesaDestino = -1 Then
            RESULTA.MensajeError = "No se puede agregar descuento porque la Mesa está cerrada y ya tiene algún pago !!!"
            Return RESULTA
        ElseIf IdMesaDestino <> IdMesa Then
            RESULTA.NuevoIdMesa = IdMesaDestino
            IdMesa = IdMesaDestino
        Else
            RESULTA.NuevoIdMesa = 0
        End If

        If IdMesa = 0 Then
            RESULTA.MensajeError = "Error al meter descuento, falta el IdMesa !!!"
        Else
            Dim TotalMesa As Double = 0
            Dim esteComanda As New Comandas
            ' SumaMesa recomputes the table from its comandas and returns the total through its
            ' ByRef argument. That total is the base for a percentage discount.
            esteComanda.SumaMesa(IdMesa, TotalMesa)

            Dim elDescuento As Double = 0
            ' Tipo 2 is a percentage of that total: 10 on a 250 table gives 25. Any other Tipo
            ' takes Descuento as a fixed amount.
            If Tipo = 2 Then        ' Tipo 1 es $
                elDescuento = TotalMesa * (Descuento / 100)
            Else
                elDescuento = Descuento
            End If

            Dim esteComanda2 As New Comandas
            ' The discount is registered through Comandas before the update below and
            ' independently of it, so it is recorded even if that update fails.
            esteComanda2.RegistraEnCancelacionComandas(IdEmpleado, IdMotivo, 0, 10, elDescuento, IdDescuento, IdMesa, 0)

            cmd.Connection = conn
            ' In one UPDATE every right-hand side sees the old column values, so the IVA formula
            ' uses the old Total and IVA whatever the order of the SET clauses. It keeps the old
            ' tax rate, rounded to three decimals, and takes the tax out of the new total.
            ' Example: Total 116, IVA 16 and a 16 discount give rate ROUND(16/100,3) = 0.16, new
            ' total 100, and IVA = 100 - ROUND(100/1.16,4) = 13.7931. The log row stores
            ' IdDescuento in IdProducto and uses QueHizo 10.
            cmd.CommandText = "UPDATE Mesas SET Descuento = Descuento + " & elDescuento & ", IdDescuento = " & IdDescuento & ", IVA = (Total - " & Math.Abs(elDescuento) & ") - ROUND((Total - " & Math.Abs(elDescuento) & ")/(1 + ROUND(IVA/(Total-IVA),3)),4) , Total = Total - " & Math.Abs(elDescuento) & ", QuienAutoriza = " & IdEmpleado & " WHERE IdMesa = " & IdMesa & "; " &
                             "INSERT CancelacionComandas(IdCaja, Caja, IdComanda, IdMesa, Mesa, NumComanda, IdProducto, NomProducto, Cantidad, Precio, Descuento, Monto, IVA, IdEmpleado, Quien, QueHizo, AQueHora, Modificadores, IdMotivo, Motivo, ComandaImpresa) " &
                             "SELECT " & TraeCaja() & ",'App',0," & IdMesa & ",Mesa,0," & IdDescuento & ",DescripcionDescuento,0,0," & elDescuento & ",0,0," & IdEmpleado & ",Apellidos + ' ' + Nombre,10, GETDATE(), ''," & " " & IdMotivo & ",CASE WHEN M.IdMotivo IS NULL THEN '' ELSE Motivo END, 0 FROM Mesas INNER JOIN Descuentos D ON D.IdDescuento = " & IdDescuento & " INNER JOIN Empleados E ON E.IdEmpleado = " & IdEmpleado & " LEFT JOIN Motivos M ON M.IdMotivo = " & IdMotivo & " WHERE IdMesa = " & IdMesa & "; "
            Try
                conn.Open()
                cmd.ExecuteNonQuery()
            Catch ex As Exception
                RESULTA.MensajeError = "No se pudo meter descuento a la mesa !!!\n" & ex.Message
                LogErrores.EscribeError(RESULTA.MensajeError, "O")
            Finally
                If conn.State = ConnectionState.Open Then conn.Close()
            End Try
        End If

        Return RESULTA
    End Function

    ''' <summary>
    ''' Sets the tip as a percentage of the recomputed total. It replaces any earlier tip rather
    ''' than adding to it.
    ''' </summary>
    Public Function MetePropina(ByVal IdMesa As Integer,
                                ByVal StatusMesa As Integer,
                                ByVal NumCheque As Integer,
                                ByVal porcentajePropina As Double) As RespuestaMesa
        Dim RESULTA As New RespuestaMesa
        RESULTA.MensajeError = ""
        RESULTA.IdMesa = IdMesa
        RESULTA.NuevoIdMesa = 0
        RESULTA.MensajeError = ChecaMismoEstatusMesa(IdMesa, StatusMesa, NumCheque)
        If RESULTA.MensajeError.Length > 0 Then
            Return RESULTA
        End If

        Dim IdMesaDestino As Integer = 0

        IdMesaDestino = g.ChecaSiHayQueCancelarCheque(IdMesa, 0)
        If IdMesaDestino = -1 Then
            RESULTA.MensajeError = "No se agregar propina porque la Mesa está cerrada y ya tiene algún pago !!!"
            Return RESULTA
        ElseIf IdMesaDestino <> IdMesa Then
            RESULTA.NuevoIdMesa = IdMesaDestino
            IdMesa = IdMesaDestino
        Else
            RESULTA.NuevoIdMesa = 0
        End If

        If IdMesa = 0 Then
            RESULTA.MensajeError = "Error al meter propina, falta el IdMesa !!!"
        Else
            Dim TotalMesa As Double = 0
            Dim esteComanda As New Comandas
            esteComanda.SumaMesa(IdMesa, TotalMesa)

            ' Rounded to cents: 12.5% of 99.90 is 12.4875, stored as 12.49.
            Dim laPropina As Double = Math.Round(TotalMesa * (porcentajePropina / 100), 2)

            cmd.Connection = conn
            cmd.CommandText = "UPDATE Mesas SET Propina = " & laPropina & " WHERE IdMesa = " & IdMesa & "; "
            Try
                conn.Open()
                cmd.ExecuteNonQuery()
            Catch ex As Exception
                RESULTA.MensajeError = "No se pudo meter propina a la mesa !!!\n" & ex.Message
                LogErrores.EscribeError(RESULTA.MensajeError, "O")
            Finally
                If conn.State = ConnectionState.Open Then conn.Close()
            End Try
        End If

        Return RESULTA
    End Function


    ''' <summary>
    ''' Lists a table's recorded payments for display, each marked as already made. Payments are not
    ''' editable when their form of payment has the code in parameter 404, 486 or 495. These are the
    ''' forms RevisaPagosMercadoPago, RevisaPagosADomicilio and RevisaPagosOlaPago record under.
    ''' </summary>
    Public Function TraePagosDeUnaMesa(ByVal IdMesa As Integer) As List(Of CyravanLocalWS.PagosDeUnaMesa)
        Dim elQueRegresa As New List(Of CyravanLocalWS.PagosDeUnaMesa)

        Dim p As New Parametros
        ' Loaded so LeeParametro can read those three codes.
        losParametros = p.ListaDeParametros


        Dim ta As New DraraTor.CyravanDataSetTableAdapters.FPagosTableAdapter
        Dim ds As New CyravanDataSet.FPagosDataTable
        ta.Fill(ds)
        ' Gathers the ids of payment forms whose CodFPago matches parameter 404, 486 or 495, each
        ' in brackets, such as "[3][12]". The brackets keep id 1 from matching inside "[12]".
        Dim SolamenteVales As String = ""
        For Each dr As CyravanDataSet.FPagosRow In ds.Rows
            If Not String.IsNullOrEmpty(LeeParametro(404)) AndAlso dr.CodFPago = LeeParametro(404) Then
                SolamenteVales &= "[" & dr.IdFPago & "]"
            End If
            If Not String.IsNullOrEmpty(LeeParametro(486)) AndAlso dr.CodFPago = LeeParametro(486) Then
                SolamenteVales &= "[" & dr.IdFPago & "]"
            End If
            If Not String.IsNullOrEmpty(LeeParametro(495)) AndAlso dr.CodFPago = LeeParametro(495) Then
                SolamenteVales &= "[" & dr.IdFPago & "]"
            End If
        Next


        Dim ta1 As New DraraTor.CyravanDataSetTableAdapters.PagosDeUnaMesaTableAdapter
        Dim ds1 As New CyravanDataSet.PagosDeUnaMesaDataTable
        ta1.Fill(ds1, IdMesa)

        For Each dr1 As CyravanDataSet.PagosDeUnaMesaRow In ds1.Rows
            Dim elPago As New CyravanLocalWS.PagosDeUnaMesa
            With elPago
                .IdPago = dr1.IdPago
                .IdFPago = dr1.IdFPago
                .CodFPago = dr1.CodFPago
                .NombreFPago = dr1.NombreFPago
                .IdEmpleado = 0
                .IdMesa = dr1.IdMesa
                .Monto = dr1.Monto
                .Propina = dr1.Propina

                ' The bracketed lookup gives SePuedeEditar 0 for those forms and 1 for any other.
                ' When none of the three parameters is set, every payment gets 1.
                .SePuedeEditar = IIf(SolamenteVales.Contains("[" & .IdFPago.ToString & "]"), 0, 1)
                .PagoPrevio = 1
            End With
            elQueRegresa.Add(elPago)
        Next

        Return elQueRegresa
    End Function

    ''' <summary>
    ''' Records the new payments of a table and marks it paid when they reach its total. Payments
    ''' already stored (IdPago not 0) come along only so the sum covers everything paid so far; only
    ''' entries with IdPago 0 are inserted. The table, cheque number and employee come from the
    ''' first entry.
    ''' </summary>
    Public Function PagaMesa(ByVal ListaDePagos() As CyravanLocalWS.PagosDeUnaMesa) As String

        Dim RESULTA As String = ""

        If ListaDePagos.Length = 0 Then
            RESULTA = "No hay pagos para la mesa !!!"
            Return RESULTA
        End If

        Dim taMesas As New DraraTor.CyravanDataSetTableAdapters.MesasTableAdapter
        Dim dsMesas As New CyravanDataSet.MesasDataTable
        taMesas.FillByUnaMesa(dsMesas, ListaDePagos(0).IdMesa)
        If dsMesas.Rows.Count > 0 Then
            ' A table already in status 2 returns "" without recording anything, the same result
            ' as a successful payment.
            If dsMesas.Rows(0).Item("StatusMesa") = 2 Then
                Return ""
            End If
        End If


        ' The table must still be in status 1 with the cheque number the client saw. A table still
        ' open, or reprinted with another number, is refused.
        RESULTA = ChecaMismoEstatusMesa(ListaDePagos(0).IdMesa, 1, ListaDePagos(0).NumCheque)
        If RESULTA.Length > 0 Then
            Return RESULTA
        End If

        cmd.Connection = conn

        ' Called without a table, so the register comes from the last station mapping row or from
        ' this machine's name. It is stored as IdCajaQuePago.
        Dim EstaCaja As Integer = TraeCaja()
        Try
            conn.Open()
            ' The lock makes ChecaMismoEstatusMesa refuse other changes while the payment is
            ' written. It is removed after the batch, whether the batch succeeds or fails.
            cmd.CommandText = "INSERT MesasBloqueadas(IdMesa, IdCaja, IdEmpleado) VALUES(" & ListaDePagos(0).IdMesa & ", " & EstaCaja & "," & ListaDePagos(0).IdEmpleado & ")"
            cmd.ExecuteNonQuery()
        Catch ex As Exception
            RESULTA = "No pudo bloquear la Mesa para pagarla " & ex.Message
            LogErrores.EscribeError(RESULTA, "O")
            If conn.State = ConnectionState.Open Then conn.Close()
            Return RESULTA
        End Try

        Dim supercadena As String = ""
        Dim iMesa As Integer = 0
        Dim iCheque As Integer = 0
        Dim totalPropina As Double = 0
        Dim totaldepago As Double = 0             'Suma todos los montos de los pagos de esta mesa

        cmd.Parameters.Clear()
        For Each unDePago In ListaDePagos
            iMesa = unDePago.IdMesa
            iCheque = unDePago.NumCheque
            totalPropina += unDePago.Propina
            totaldepago += unDePago.Monto
            If unDePago.IdPago = 0 Then
                ' Each card operation gets its own parameter named after the current count
                ' (@OperacionTarjeta0, @OperacionTarjeta1 and so on), so entries in one batch
                ' don't collide.
                Dim nombreParametro As String = "@OperacionTarjeta" & cmd.Parameters.Count
                cmd.Parameters.AddWithValue(nombreParametro, If(unDePago.OperacionTarjeta, ""))
                supercadena &= "INSERT Pagos(IdMesa, IdFPago, Monto, Propina, IdCliente, MonedaOriginal, CambioEnPesos, CambioEnMonedaOriginal, NombreTarjeta, NumeroTarjeta, Aprobacion, OperacionTarjeta, MontoPreAutorizado, TipoDeCambio, IdCajaQuePago) VALUES(" & unDePago.IdMesa & "," & unDePago.IdFPago & "," & unDePago.Monto & "," & unDePago.Propina & ",0,0,0,0,'','',''," & nombreParametro & ",0,0," & EstaCaja & "); "
            End If
        Next

        Dim TotalDeLaMesa As Double = 0
        Try
            ' If the total cannot be read it stays 0. The table then counts as paid only if the
            ' payments also sum to 0.
            TotalDeLaMesa = taMesas.ScalarQueryTotalDeLaMesa(iMesa)
        Catch ex As Exception
        End Try
        ' Both sides are rounded to cents before comparing. Payments of 200 and 150.004 against a
        ' 350.00 table sum to 350.004, round to 350.00 and mark the table paid. A partial payment
        ' stores the payments and the tip total but leaves the status and comandas unchanged.
        If Math.Round(totaldepago, 2) = Math.Round(TotalDeLaMesa, 2) Then
            supercadena &= "UPDATE Comandas SET QueHizo = 2 WHERE IdMesa = " & iMesa & "; "
        End If
        ' The table's tip becomes the sum of all entries' tips, old and new. HoraPago is the time
        ' of this call, to the minute.
        supercadena &= "UPDATE Mesas SET HoraPago = '" & FechaSQL(Now, True) & "', Propina = " & totalPropina
        If Math.Round(totaldepago, 2) = Math.Round(TotalDeLaMesa, 2) Then         'Si el total del pago es igual al de la mesa
            supercadena &= ", StatusMesa = 2 "
        End If
        supercadena &= " WHERE IdMesa = " & iMesa & "; "

        Try
            cmd.CommandText = supercadena
            cmd.ExecuteNonQuery()
            cmd.CommandText = "DELETE MesasBloqueadas WHERE IdMesa = " & iMesa
            cmd.ExecuteNonQuery()
        Catch ex As Exception
            RESULTA = "Error al pagar mesa:\n" & ex.Message
            LogErrores.EscribeError(RESULTA, "O")
            cmd.CommandText = "DELETE MesasBloqueadas WHERE IdMesa = " & iMesa
            cmd.ExecuteNonQuery()
        Finally
            If conn.State = ConnectionState.Open Then conn.Close()

            ' The Finally also runs after a failed payment, so the folio step and ImprimeAlPagar
            ' happen in both cases. With parameter 470 set to "S", a folio still open in the Zavia
            ' table for this table is closed through ZaviaClass and its flag cleared.
            Dim pa As New Parametros
            losParametros = pa.ListaDeParametros
            If pa(470) = "S" Then
                Dim ta As New DraraTor.CyravanDataSetTableAdapters.ZaviaTableAdapter
                Dim ds As New CyravanDataSet.ZaviaDataTable
                ta.FillByUnIdMesa(ds, iMesa)
                If ds.Rows.Count > 0 AndAlso CBool(ds.Rows(0).Item("CuentaAbierta")) Then
                    Dim FolioId As String = ds.Rows(0).Item("FolioID")
                    If FolioId.Length > 0 Then
                        Dim EsteZavia As New ZaviaClass
                        EsteZavia.AbreCierraFolio("", "C", FolioId)
                        ta.UpdateQueryActualizaCuentaAbierta(False, iMesa)
                    End If
                End If
            End If

            'Imprime talón y Código QR para econtrar el QR
            ImprimeAlPagar(iMesa, iCheque)
        End Try

        Return RESULTA
    End Function

    ''' <summary>
    ''' Feeds the exchange rates of the forms of payment shown on cheques to reports that declare a
    ''' "TiposDeCambio" parameter; other reports are left untouched. Rates and names go as two
    ''' parallel arrays in the same order. A NULL rate becomes 1. When no row is found, or the query
    ''' fails, a single rate 1 with an empty name is sent so both parameters still get a value.
    ''' </summary>
    Private Sub ChecaTiposDeCambio(ByRef EsteReporte As CrystalDecisions.CrystalReports.Engine.ReportDocument)
        Dim TieneTiposDeCambio As Boolean = False
        For i As Integer = 0 To EsteReporte.ParameterFields.Count - 1
            If EsteReporte.ParameterFields(i).Name = "TiposDeCambio" Then
                TieneTiposDeCambio = True
            End If
        Next

        If TieneTiposDeCambio Then

            Dim dp As New SqlConnection(ConfigurationManager.ConnectionStrings("CyravanConnectionString").ConnectionString)
            Dim cdp As New SqlCommand
            Dim rdp As SqlDataReader = Nothing
            Dim TiposDeCambio As ArrayList
            Dim NombresTipoDeCambio As ArrayList

            cdp.CommandText = "SELECT * FROM FPagos WHERE MostrarEnCheque IS NOT NULL AND MostrarEnCheque <> 0"

            cdp.Connection = dp
            TiposDeCambio = New ArrayList
            NombresTipoDeCambio = New ArrayList

            Try
                dp.Open()
                rdp = cdp.ExecuteReader
                If rdp.HasRows Then
                    While rdp.Read
                        If Not IsDBNull(rdp.Item("TipoDeCambio")) Then
                            TiposDeCambio.Add(rdp.Item("TipoDeCambio"))
                        Else
                            TiposDeCambio.Add(1)
                        End If

                        NombresTipoDeCambio.Add(rdp.Item("NombreFPago"))
                    End While
                End If
            Catch ex As Exception
                LogErrores.EscribeError("Error ChecaTiposDeCambio" & ex.Message, "O")
            Finally
                If dp.State = ConnectionState.Open Then dp.Close()
            End Try
            If TiposDeCambio.Count = 0 Then
                TiposDeCambio.Add(1)
                NombresTipoDeCambio.Add("")
            End If

            EsteReporte.SetParameterValue("TiposDeCambio", TiposDeCambio.ToArray)
            ' The report must also declare NombresTipoDeCambio whenever it declares TiposDeCambio,
            ' since this second parameter is set without a check.
            EsteReporte.SetParameterValue("NombresTipoDeCambio", NombresTipoDeCambio.ToArray)

        End If
    End Sub
    ''' <summary>
    ''' The predicate for List.Find. The id comes from ParametroABuscar, because the predicate
    ''' receives only the element.
    ''' </summary>
    Private Function BuscaParametro(ByVal bk As Parametros) As Boolean
        If bk.Parametro.IdParametro = ParametroABuscar Then
            Return True
        End If
        Return False
    End Function
    ''' <summary>
    ''' Returns the Valor of a parameter id from losParametros, or "" when the id is not found or
    ''' the list was never loaded. Callers compare the text directly, for example with "1", "S" or
    ''' "N".
    ''' </summary>
    Private Function LeeParametro(ByVal EsteNumero As Integer) As String
        Dim RESULTA As Parametros

        ParametroABuscar = EsteNumero
        RESULTA = losParametros.Find(AddressOf BuscaParametro)

        If RESULTA Is Nothing Then
            Return ""
        End If
        Return RESULTA.Parametro.Valor
    End Function

    ''' <summary>
    ''' The optimistic concurrency check used before every change. It returns "" when the table is
    ''' not locked, still has the expected status and, for status 1, still has the expected cheque
    ''' number; otherwise it returns an error text. For example, a client that saw status 1 with
    ''' cheque 120 is refused once a reprint has stored cheque 121. The local connection hides the
    ''' conn field, so this check works whatever state the shared connection is in.
    ''' </summary>
    Public Function ChecaMismoEstatusMesa(ByVal IdMesa As Integer,
                                          ByVal StatusMesa As Integer,
                                          ByVal NumCheque As Integer) As String
        Dim ELERROR As String = ""

        Dim conn As New SqlConnection(ConfigurationManager.ConnectionStrings("CyravanConnectionString").ConnectionString)
        Dim cmdlocal As New SqlCommand
        Dim rlocal As SqlDataReader = Nothing
        Dim estaBloqueada As Integer = 0


        cmdlocal.Connection = conn
        ' CierraMesa, PagaMesa and the payment polls add rows here while they work on a table. Any
        ' row makes this check refuse the change at once.
        cmdlocal.CommandText = "SELECT COUNT(*) FROM MesasBloqueadas WHERE IdMesa = " & IdMesa
        Try
            conn.Open()
            estaBloqueada = cmdlocal.ExecuteScalar
        Catch ex As Exception
            ELERROR = "No se pudo checar el estatus de la mesa !!!\n" & ex.Message
            LogErrores.EscribeError(ELERROR, "O")
        Finally
            If conn.State = ConnectionState.Open Then conn.Close()
        End Try

        ' If the lock query fails, the count stays at 0 and the status query still runs, with the
        ' error text already set.
        If estaBloqueada Then
            ELERROR = "Mesa bloqueada intente más tarde !!!"
            Return ELERROR
        End If

        cmdlocal.Connection = conn
        ' No row means the stored status differs from the one the caller saw. The cheque number is
        ' compared only when the stored status is 1.
        cmdlocal.CommandText = "SELECT IdMesa, NumCheque, StatusMesa FROM Mesas WHERE (IdMesa = " & IdMesa & " AND StatusMesa = " & StatusMesa & ") "

        Try
            conn.Open()

            rlocal = cmdlocal.ExecuteReader
            If rlocal.HasRows Then
                While rlocal.Read
                    If rlocal.Item("StatusMesa") = 1 Then
                        If rlocal.Item("NumCheque") <> NumCheque Then
                            ELERROR = "Mesa modificada por alguien más !!!"
                        End If
                    End If

                End While
                rlocal.Close()
            Else
                ELERROR = "Mesa modificada por alguien más !!!"
            End If

        Catch ex As Exception
            ELERROR = "No se pudo checar el estatus de la mesa !!!\n" & ex.Message
            LogErrores.EscribeError(ELERROR, "O")
        Finally
            If conn.State = ConnectionState.Open Then conn.Close()
        End Try

        Return ELERROR
    End Function


    '**********************
    'Estaciones
    '**********************
    Public Function TraeEstaciones() As List(Of Estaciones)
        ' Returns each station with its register, cheque printer and mapped tables, after
        ' Generales removes orphaned printer and table rows.
        Dim RESULTA As New List(Of Estaciones)
        Dim esteg As New Generales
        esteg.BorraImpresorayMesasDeEstacionHuerfanas()

        Try
            cmd.Connection = conn
            conn.Open()
            ' Ordered by station, so one station's rows arrive together. The LEFT JOINs keep
            ' stations that have no register or no tables.
            cmd.CommandText = "SELECT E.IdEstacion, E.Descripcion, Mesa, CASE WHEN C.Descripcion IS NULL THEN 'No definida' ELSE C.Descripcion END as NombreCaja, E.IdCaja, IdEstacionMesa, E.ImpresoraCheques FROM Estaciones E LEFT JOIN Cajas C ON E.IdCaja = C.IdCaja LEFT JOIN EstacionesMesas EM ON E.IdEstacion = EM.IdEstacion ORDER BY E.IdEstacion, Mesa"
            r = cmd.ExecuteReader
            Dim ultimaestacion As Integer = 0
            Dim laestacion As New Estaciones
            If r.HasRows Then
                While r.Read
                    ' A change of IdEstacion closes the previous station and starts a new one. The
                    ' start value 0 means "no station yet", so this grouping relies on station ids
                    ' being nonzero.
                    If ultimaestacion <> r.Item("IdEstacion") Then
                        If ultimaestacion <> 0 Then
                            RESULTA.Add(laestacion)
                            laestacion = New Estaciones
                        End If
                        laestacion.IdEstacion = r.Item("IdEstacion")
                        laestacion.IdCaja = r.Item("IdCaja")
                        laestacion.Descripcion = r.Item("Descripcion")
                        laestacion.ImpresoraCheques = ""
                        If Not IsDBNull(r.Item("ImpresoraCheques")) Then
                            laestacion.ImpresoraCheques = r.Item("ImpresoraCheques")
                        End If
                        ultimaestacion = r.Item("IdEstacion")
                    End If
                    ' Mesas and IdEstacionMesa grow as parallel pipe-terminated lists, such as
                    ' "1|2|" and "10|11|". Position n in one list matches position n in the other.
                    laestacion.Mesas &= r.Item("Mesa") & "|"
                    laestacion.IdEstacionMesa &= r.Item("IdEstacionMesa") & "|"
                End While
                If ultimaestacion <> 0 Then
                    RESULTA.Add(laestacion)
                End If
            End If
            r.Close()
        Catch ex As Exception
            LogErrores.EscribeError("Error TraeEstaciones" & vbCrLf & ex.Message, "O")
        Finally
            If conn.State = ConnectionState.Open Then conn.Close()
        End Try

        Return RESULTA
    End Function

    ''' <summary>
    ''' Returns the register of the station a table's name is mapped to. It returns -1 when the
    ''' table has no station, the station has no register, or the query fails.
    ''' </summary>
    Public Function TraeCajaDeEstacion(ByVal esteIdMesa As Integer) As Integer
        Dim esaCaja = -1
        Dim c As New SqlConnection(ConfigurationManager.ConnectionStrings("CyravanConnectionString").ConnectionString)
        Dim comand As New SqlCommand

        comand.Connection = c
        comand.CommandText = "SELECT CASE WHEN E.IdCaja IS NULL THEN -1 ELSE E.IdCaja END FROM Mesas M LEFT JOIN EstacionesMesas EM ON EM.Mesa = M.Mesa LEFT JOIN Estaciones E ON E.IdEstacion = EM.IdEstacion WHERE M.IdMesa = " & esteIdMesa


        Try
            c.Open()
            esaCaja = comand.ExecuteScalar
        Catch Ex As Exception
            LogErrores.EscribeError("Error TraeCajasDeEstacion" & vbCrLf & Ex.Message, "O")
        End Try
        If c.State = ConnectionState.Open Then c.Close()
        Return esaCaja
    End Function

    ''' <summary>
    ''' The next station id: the current maximum plus 1, or 1 when the table is empty. The
    ''' connection is opened outside the Try, so a connection failure reaches the caller as an
    ''' exception.
    ''' </summary>
    Public Function SiguienteEstacion() As Integer
        Dim Estacion As Integer = 1
        Dim conexion As New SqlConnection(ConfigurationManager.ConnectionStrings("CyravanConnectionString").ConnectionString)
        Dim cmdd As New SqlCommand
        cmdd.Connection = conexion
        conexion.Open()
        cmdd.CommandText = "SELECT CASE WHEN MAX(IdEstacion) IS NULL THEN 1 ELSE MAX(IdEstacion) + 1 END FROM Estaciones"
        Try
            Estacion = cmdd.ExecuteScalar
        Catch ex As Exception
            LogErrores.EscribeError("Error SiguienteEstacion" & vbCrLf & ex.Message, "O")
        End Try
        If conexion.State = ConnectionState.Open Then conexion.Close()

        Return Estacion
    End Function

    ''' <summary>
    ''' The result of the station methods. MensajeError is empty on success. IdEstacion is set when
    ''' a station is added, and IdEstacionMesa when a table is mapped.
    ''' </summary>
    Public Structure RespuestaEstaciones
        Public IdEstacion As Integer
        Public MensajeError As String
        Public IdEstacionMesa As Integer
    End Structure

    ''' <summary>
    ''' One entry point for three operations. esAlta = 1 adds a station with the next free id;
    ''' otherwise a nonzero esBaja deletes the station with its table mappings; otherwise the
    ''' station is updated. esAlta is checked first, so it wins when both flags are set.
    ''' </summary>
    Public Function ActualizaEstacion(ByVal esAlta As Integer, ByVal esBaja As Integer, ByVal idEstacion As Integer, ByVal descripcion As String, ByVal idCaja As Integer, ByVal impresoraCheques As String) As RespuestaEstaciones
        Dim RESULTA As New RespuestaEstaciones
        RESULTA.MensajeError = ""
        cmd.Connection = conn
        conn.Open()
        cmd.Parameters.Clear()
        cmd.Parameters.AddWithValue("@Descripcion", If(descripcion, ""))
        cmd.Parameters.AddWithValue("@ImpresoraCheques", If(impresoraCheques, ""))
        If esAlta = 1 Then
            ' SiguienteEstacion uses its own connection, so it can run while conn is open here.
            idEstacion = SiguienteEstacion()
            cmd.CommandText = "SELECT COUNT(*) as Existe FROM Estaciones WHERE IdEstacion = " & idEstacion
            Try
                If cmd.ExecuteScalar > 0 Then
                    RESULTA.MensajeError = "Este número de estación ya existe !!!"
                Else
                    cmd.CommandText = "INSERT Estaciones(IdEstacion, Descripcion, IdCaja, ImpresoraCheques) VALUES(" & idEstacion & ",@Descripcion," & idCaja & ",@ImpresoraCheques);"
                    Try
                        cmd.ExecuteNonQuery()
                        RESULTA.IdEstacion = idEstacion
                    Catch ex As Exception
                        RESULTA.MensajeError = "Error al dar de alta la Estación:\n" & ex.Message
                    End Try
                End If
            Catch ex As Exception
                RESULTA.MensajeError = "Error al leer Estaciones\n" & ex.Message
            End Try
        ElseIf esBaja <> 0 Then
            ' The mappings are deleted before the station, in one batch.
            cmd.CommandText = "DELETE EstacionesMesas WHERE IdEstacion = " & idEstacion & "; " &
                            "DELETE Estaciones WHERE IdEstacion = " & idEstacion
            Try
                cmd.ExecuteNonQuery()
            Catch ex As Exception
                RESULTA.MensajeError = "Error al eliminar la Estación " & idEstacion & "\n" & ex.Message
            End Try
        Else
            cmd.CommandText = "UPDATE Estaciones SET Descripcion = @Descripcion, IdCaja = " & idCaja & ",ImpresoraCheques = @ImpresoraCheques  WHERE IdEstacion = " & idEstacion
            Try
                cmd.ExecuteNonQuery()
            Catch ex As Exception
                RESULTA.MensajeError = "Error al modificar Estación " & idEstacion & "<br>" & ex.Message
            End Try
        End If


        ' Runs after every mode. It copies each printer of register idCaja into
        ' ImpresorasPorEstacion for this station, keeping the name, master-comanda flag and copy
        ' count. The LEFT JOIN ... IS NULL test skips printers the station already has, so a
        ' repeated call adds only the missing ones.
        cmd.CommandText = "INSERT ImpresorasPorEstacion(IdImpresora, IdEstacion, NombreEnEstacion, ImprimeComandaMaestra, Copias) " &
                            "SELECT IxC.IdImpresora, " & idEstacion & ", IxC.NombreEnCaja, IxC.ImprimeComandaMaestra, IxC.Copias " &
                            "FROM ImpresorasPorCaja IxC LEFT JOIN ImpresorasPorEstacion IxE ON IxC.IdImpresora = IxE.IdImpresora AND IxE.IdEstacion = " &
                            idEstacion &
                            " WHERE IxE.IdImpresora IS NULL AND IxC.IdCaja = " & idCaja
        Try
            cmd.ExecuteNonQuery()
        Catch ex As Exception
            RESULTA.MensajeError = "Error al asignar Impresoras de la Caja " & idCaja & " a la Estación " & idEstacion & vbCrLf & ex.Message
        End Try
        If conn.State = ConnectionState.Open Then conn.Close()
        ' Errors from any step are logged once here; the last one is what the caller sees.
        If RESULTA.MensajeError.Length > 0 Then
            LogErrores.EscribeError(RESULTA.MensajeError, "O")
        End If
        Return RESULTA

    End Function

    ''' <summary>
    ''' Maps a table name to a station (any esBaja other than 1), or removes one mapping by
    ''' IdEstacionMesa (esBaja = 1).
    ''' </summary>
    Public Function ActualizaEstacionMesa(ByVal esBaja As Integer, ByVal idEstacion As Integer, ByVal mesa As String, ByVal idEstacionMesa As Integer) As RespuestaEstaciones
        Dim RESULTA As New RespuestaEstaciones
        RESULTA.MensajeError = ""
        RESULTA.IdEstacionMesa = 0
        cmd.Connection = conn
        conn.Open()
        Dim ERRORS As String = ""
        If esBaja <> 1 Then
            cmd.Parameters.Clear()
            cmd.Parameters.AddWithValue("@MesaBuscada", mesa.Trim)
            cmd.Parameters.AddWithValue("@Mesa", mesa)
            ' A name can belong to only one station. The lookup uses the trimmed name, so "5 "
            ' finds an existing "5", while the insert stores the name as given. With no row,
            ' ExecuteScalar returns Nothing, which converts to 0 and allows the insert. The new
            ' mapping's id comes from SCOPE_IDENTITY in the same batch.
            cmd.CommandText = "SELECT TOP 1 IdEstacion FROM EstacionesMesas WHERE Mesa = @MesaBuscada"
            Dim mesaEstacion As Integer = -1
            Try
                mesaEstacion = cmd.ExecuteScalar
                If mesaEstacion > 0 Then
                    RESULTA.MensajeError &= "La mesa " & mesa & " ya está en la Estación " & mesaEstacion
                Else
                    cmd.CommandText = "INSERT EstacionesMesas(IdEstacion, Mesa) VALUES(" & idEstacion & ",@Mesa); SELECT SCOPE_IDENTITY()"
                    RESULTA.IdEstacionMesa = cmd.ExecuteScalar
                End If

            Catch ex As Exception
                RESULTA.MensajeError = "Error al agregar la Mesa " & mesa & "\n" & ex.Message
                ERRORS &= RESULTA.MensajeError
            End Try
        Else
            cmd.CommandText = "DELETE EstacionesMesas WHERE IdEstacionMesa = " & idEstacionMesa
            Try
                cmd.ExecuteNonQuery()
            Catch ex As Exception
                RESULTA.MensajeError = "Error al eliminar Mesa\n" & ex.Message
                ERRORS &= RESULTA.MensajeError
            End Try
        End If
        If conn.State = ConnectionState.Open Then conn.Close()
        If ERRORS.Length > 0 Then
            LogErrores.EscribeError(ERRORS, "O")
        End If
        Return RESULTA
    End Function


    ''' <summary>
    ''' Returns the station a table's name is mapped to and, through Impresora, that station's
    ''' cheque printer ("" when it has none). Without a mapping it returns 0 and leaves Impresora as
    ''' passed.
    ''' </summary>
    Public Function TraeEstacionDeUnaMesa(ByVal mesa As String, Optional ByRef Impresora As String = "") As Integer
        Dim laEstacion = 0
        Dim c As New SqlConnection(ConfigurationManager.ConnectionStrings("CyravanConnectionString").ConnectionString)
        Dim comand As New SqlCommand

        comand.CommandText = "SELECT TOP 1 EM.IdEstacion, 
                                CASE WHEN ImpresoraCheques IS NULL THEN '' ELSE ImpresoraCheques END as ImpresoraCheques  
                                FROM EstacionesMesas EM
                                INNER JOIN Estaciones E ON EM.IdEstacion = E.IdEstacion 
                                WHERE Mesa = @Mesa"
        comand.Parameters.AddWithValue("@Mesa", mesa.Trim)

        comand.Connection = c

        Try
            c.Open()
            Dim rr As SqlDataReader = comand.ExecuteReader
            If rr.HasRows Then
                While rr.Read
                    laEstacion = rr.Item("IdEstacion")
                    Impresora = rr.Item("ImpresoraCheques")
                End While
            End If
            rr.Close()
        Catch Ex As Exception
            laEstacion = 0
            LogErrores.EscribeError("Error TraeEstacionDeUnaMesa" & vbCrLf & Ex.Message, "O")
        Finally
            If c.State = ConnectionState.Open Then c.Close()
        End Try
        Return laEstacion
    End Function

    ''' <summary>
    ''' Rebuilds a table's stored cheque as HTML. It uses the stored NumCheque, or 0 when that can't
    ''' be read. Passing "HTML" as the printer name makes ConfigureCrystalReports export instead of
    ''' print and return the file's text or an error message.
    ''' </summary>
    Public Function ChequeEnHTML(ByVal _esteIdMesa As Integer, ByVal _porPersona As Boolean) As String
        Dim elCheque As Integer = 0
        cmd.CommandText = "SELECT NumCheque FROM Mesas WHERE IdMesa = " & _esteIdMesa
        cmd.Connection = conn
        Try
            conn.Open()
            elCheque = cmd.ExecuteScalar

        Catch ex As Exception
            elCheque = 0
            LogErrores.EscribeError("Error ChequeEnHTML al traer NumCheque" & vbCrLf & ex.Message, "O")
        Finally
            If conn.State = ConnectionState.Open Then conn.Close()
        End Try

        Dim p As New Parametros
        losParametros = p.ListaDeParametros

        Return ConfigureCrystalReports(_esteIdMesa, elCheque, "HTML", _porPersona)
    End Function

    ''' <summary>
    ''' Same as ChequeEnHTML but exported as PDF. ConfigureCrystalReports returns the file path, and
    ''' this method returns the file's contents as Base64.
    ''' </summary>
    Public Function ChequeEnPDF(ByVal _esteIdMesa As Integer, ByVal _porPersona As Boolean) As String
        Dim elCheque As Integer = 0
        cmd.CommandText = "SELECT NumCheque FROM Mesas WHERE IdMesa = " & _esteIdMesa
        cmd.Connection = conn
        Try
            conn.Open()
            elCheque = cmd.ExecuteScalar
        Catch ex As Exception
            elCheque = 0
            LogErrores.EscribeError("Error ChequeEnHTML al traer NumCheque" & vbCrLf & ex.Message, "O")
        Finally
            If conn.State = ConnectionState.Open Then conn.Close()
        End Try

        Dim p As New Parametros
        losParametros = p.ListaDeParametros

        Dim Ruta As String = ConfigureCrystalReports(_esteIdMesa, elCheque, "PDF", _porPersona)
        Dim laimagen() As Byte = New Byte() {}
        Dim contador As Integer = 3

        ' Tries to read the exported file up to three times. If all reads fail, including when an
        ' error text came back instead of a path, the empty array gives an empty string.
        While contador > 0
            Try
                laimagen = System.IO.File.ReadAllBytes(Ruta)
                contador = 0
            Catch ex As Exception
                contador -= 1
            End Try
        End While

        Return Convert.ToBase64String(laimagen)
    End Function

    ''' <summary>
    ''' Same as ChequeEnHTML, but the HTML is rendered to an image, and the result is that image as
    ''' Base64 from ConvierteHTML.
    ''' </summary>
    Public Function ChequeEnPNG(ByVal _esteIdMesa As Integer, ByVal _porPersona As Boolean) As String
        Dim elCheque As Integer = 0
        cmd.CommandText = "SELECT NumCheque FROM Mesas WHERE IdMesa = " & _esteIdMesa
        cmd.Connection = conn
        Try
            conn.Open()
            elCheque = cmd.ExecuteScalar
        Catch ex As Exception
            elCheque = 0
            LogErrores.EscribeError("Error ChequeEnHTML al traer NumCheque" & vbCrLf & ex.Message, "O")
        Finally
            If conn.State = ConnectionState.Open Then conn.Close()
        End Try

        Dim p As New Parametros
        losParametros = p.ListaDeParametros

        Return ConfigureCrystalReports(_esteIdMesa, elCheque, "PNG", _porPersona)

    End Function

    ''' <summary>
    ''' Prints after a payment when parameter 50 is "1": parameter 67 copies of the cheque, each
    ''' followed by the payment-forms receipt unless parameter 82 is "N". ImprimeDespuesDePago is
    ''' set first so the QR methods produce their after-payment variants.
    ''' </summary>
    Private Sub ImprimeAlPagar(ByVal elIdMesa As Integer, ByVal elNumeroDeCheque As Integer)
        Dim p As New Parametros
        losParametros = p.ListaDeParametros
        If LeeParametro(50) = "1" Then      '50 = Al pagar ImprimirCheque
            ImprimeDespuesDePago = True

            ' Only PagaMesa calls this, on a table already closed or paid, so TraeCaja's IdMesa
            ' query matches nothing and the register comes from this machine's name. The printer
            ' is that register's ImpresoraCheques, without the station lookup CierraMesa does.
            Dim EstaCaja = TraeCaja(, elIdMesa)
            Dim elNombreDeImpresora As String = ""

            Try
                conn.Open()
            Catch ex As Exception
                LogErrores.EscribeError("No se pudo abrir conección con el Servidor ImprimeAlPagar" & ex.Message, "O")
                Exit Sub
            End Try
            cmd.Connection = conn
            cmd.CommandText = "SELECT ImpresoraCheques FROM Cajas WHERE IdCaja = " & EstaCaja
            Try
                elNombreDeImpresora = ""
                Dim laImpresora As Object = cmd.ExecuteScalar
                If Not IsDBNull(laImpresora) Then elNombreDeImpresora = laImpresora
            Catch ex As Exception
                LogErrores.EscribeError("Error al obtener el nombre de la Impresora de Cheques (PAGO)" & vbCrLf & ex.Message, "O")
                If conn.State = ConnectionState.Open Then conn.Close()
                Exit Sub
            End Try
            If conn.State = ConnectionState.Open Then conn.Close()

            ' Each copy calls ConfigureCrystalReports, which itself prints parameter 9 copies.
            ' With parameter 67 = "2" and parameter 9 = "1", two cheques print; with 2 and 2,
            ' four.
            Dim Copias As Integer = LeeParametro(67)
            For i = 1 To Copias
                ConfigureCrystalReports(elIdMesa, elNumeroDeCheque, elNombreDeImpresora, False)

                If LeeParametro(82) <> "N" Then     '82 = ImprimirFormasDePago
                    Dim rp As CrystalDecisions.CrystalReports.Engine.ReportDocument = Nothing

                    Dim Archivo As String = DirectorioReportes & "\ChequeFormasDePago.rpt"

                    Dim m As New Comandas
                    ' The template is written once from the compiled ChequeFormasDePago. A failed
                    ' save is logged, and the load below then fails as well.
                    If Not My.Computer.FileSystem.FileExists(Archivo) Then
                        Dim Plantilla As CrystalDecisions.CrystalReports.Engine.ReportDocument = New ChequeFormasDePago
                        If Not My.Computer.FileSystem.DirectoryExists(DirectorioReportes) Then
                            My.Computer.FileSystem.CreateDirectory(DirectorioReportes)
                        End If
                        m.RevisaServidorCheque(Plantilla)
                        Try
                            Plantilla.SaveAs(Archivo, False)
                        Catch Exc As Exception
                            LogErrores.EscribeError("Error al guardar cheque con Formas de pago !!! " & Exc.Message, "O")
                        End Try
                    End If

                    rp = New CrystalDecisions.CrystalReports.Engine.ReportDocument
                    Try
                        rp.Load(Archivo)
                    Catch ExR As Exception
                        LogErrores.EscribeError("Error al cargar cheque con Formas de Pago!!! " & ExR.Message, "O")
                        ' A failed load also stops the remaining copies, not just this receipt.
                        Exit For
                    End Try

                    ImprimeChequeConDataSet = m.RevisaServidorCheque(rp)
                    If ImprimeChequeConDataSet Then
                        Dim dts As New CyravanDataSet

                        Dim tam As New CyravanDataSetTableAdapters.MesasTableAdapter
                        Dim tap As New CyravanDataSetTableAdapters.PagosTableAdapter
                        Dim taf As New CyravanDataSetTableAdapters.FPagosTableAdapter

                        ' Only the table, its payments and the form-of-payment list are loaded,
                        ' which is all this receipt is fed.
                        tam.FillByUnaMesa(dts.Mesas, elIdMesa)
                        tap.FillPagosByMesa(dts.Pagos, elIdMesa)
                        taf.Fill(dts.FPagos)


                        rp.SetDataSource(dts)
                    End If

                    Dim c As New ArrayList
                    c.Add(elIdMesa)

                    m.LlenaParametros(rp, c, "EstaMesa")

                    Try
                        rp.PrintOptions.PrinterName = elNombreDeImpresora
                        rp.PrintToPrinter(1, False, 0, 0)
                    Catch ex As Exception
                        LogErrores.EscribeError("Error al imprimir talón de Pago " & ex.Message, "O")
                    End Try
                    rp.Close()
                    rp.Dispose()
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Sends a notice for one Tiempo of a table. It prints an AvisoACocina report on each printer
    ''' serving the matching products and on the fixed printers chosen through parameter 45, and may
    ''' also post a message to AvisosAKDS. Returns "" on success or the accumulated error texts.
    ''' </summary>
    Public Function EnviaAvisosDeTiempos(ByVal IdMesa As Integer, ByVal Tiempo As Integer) As String
        Dim p As New Parametros
        losParametros = p.ListaDeParametros
        Dim laFalla As String = ""

        Dim ta As New DraraTor.CyravanDataSetTableAdapters.ComandasTableAdapter
        Dim ds As New CyravanDataSet.ComandasDataTable
        ta.FillByMesa(ds, IdMesa)

        Dim t As New DraraTor.CyravanDataSetTableAdapters.productosTableAdapter
        Dim d As New CyravanDataSet.productosDataTable

        Dim p1 As New ArrayList
        Dim u As New DraraTor.CyravanDataSetTableAdapters.GrupoProductosTableAdapter
        Dim du As New CyravanDataSet.GrupoProductosDataTable
        u.Fill(du)
        Dim laFamilia As String = ""
        Dim YaEsta() As System.Data.DataRow

        Dim rImpresoras As SqlDataReader = Nothing

        Dim c As New SqlConnection(ConfigurationManager.ConnectionStrings("CyravanConnectionString").ConnectionString)
        Dim comand As New SqlCommand

        comand.Connection = c
        comand.CommandType = CommandType.Text

        Try
            c.Open()
        Catch Ex As Exception
            laFalla &= "Error al imprimir Aviso (abre conexión): " & Ex.Message
            LogErrores.EscribeError("Error EnviaAvisosDeTiempos" & vbCrLf & Ex.Message, "O")
            If c.State = ConnectionState.Open Then c.Close()
            Return laFalla
        End Try

        comand.CommandText = "SELECT Mesa, IdCaja FROM Mesas WHERE IdMesa = " & IdMesa
        Dim laMesa As String = ""
        Dim cajaDeMesa As Integer = 0
        Try
            r = comand.ExecuteReader
            If r.HasRows Then
                While r.Read
                    laMesa = r.Item("Mesa")
                    cajaDeMesa = r.Item("IdCaja")
                End While
            End If
            r.Close()
        Catch Ex As Exception
            LogErrores.EscribeError("Error EnviaAvisosDeTIempos SELECT Mesa" & vbCrLf & Ex.Message, "O")
            laFalla &= "No se pudo obtener la mesa: " & IdMesa & vbCrLf & Ex.Message
        End Try

        ' When this process's register differs from the table's register, printer names come from
        ' the table register's printers. When they match, they come from the table's station
        ' printers, and only then is the station looked up.
        Dim estaCaja As Integer = g.EstaAutorizadaLaCaja.IdCaja
        Dim imprimirEstacion As Integer = 0
        If estaCaja = cajaDeMesa Then
            imprimirEstacion = TraeEstacionDeUnaMesa(laMesa)
        End If

        Dim siProductos As String = ""
        Dim siGrupos As String = ""
        comand.CommandText = ""
        ' Parameter 51 picks whose products get a notice: "A" or "B" selects one family, "T"
        ' selects all, and "M" skips the product search. Any other value matches no product,
        ' leaving only the parameter 45 printers.
        If LeeParametro(51) <> "M" Then                                              '51 Deteminada Familia Aviso Tiempos
            For Each dr As CyravanDataSet.ComandasRow In ds.Rows
                If dr.Tiempo = Tiempo AndAlso (LeeParametro(51) = "A" Or LeeParametro(51) = "B" Or LeeParametro(51) = "T") Then
                    d = t.GetDataByUnProducto(dr.IdProducto)
                    If d.Rows.Count > 0 Then
                        ' laFamilia keeps the previous item's value when a group is missing from
                        ' GrupoProductos, so such an item is judged by the last family seen.
                        YaEsta = du.Select("IdGrupo = " & d(0).IdGrupo)
                        If YaEsta.Length > 0 Then laFamilia = YaEsta(0).Item("Familia")
                        If laFamilia = LeeParametro(51) OrElse LeeParametro(51) = "T" Then
                            If siProductos.Length > 0 Then siProductos &= ","
                            siProductos &= dr.IdProducto
                            If siGrupos.Length > 0 Then siGrupos &= ","
                            siGrupos &= d(0).IdGrupo
                        End If
                    End If
                End If
            Next
            If siProductos.Length > 0 Or siGrupos.Length > 0 Then
                If cajaDeMesa <> estaCaja Then
                    ' A printer assigned to the product itself wins over one assigned to its group
                    ' (IxC1 over IxC). Products with neither give a NULL name, which the loop
                    ' below skips.
                    comand.CommandText = "SELECT DISTINCT CASE WHEN IxC1.NombreEnCaja IS NULL THEN IxC.NombreEnCaja ELSE IxC1.NombreEnCaja END as NombreEnCaja " &
                                           "FROM Comandas C " &
                                           " INNER JOIN Productos P ON C.IdProducto = P.IdProducto " &
                                           " INNER JOIN GrupoProductos G ON P.IdGrupo = G.IdGrupo " &
                                           " LEFT JOIN ImpresorasPorGrupoProducto IxGP ON G.IdGrupo = IxGP.IdGrupo " &
                                           " LEFT JOIN ImpresorasPorCaja IxC ON IxGP.IdImpresora = IxC.IdImpresora AND IxC.IdCaja = " & cajaDeMesa.ToString &
                                            " LEFT JOIN ImpresorasPorGrupoProducto IxGP1 ON P.IdProducto = IxGP1.IdProducto " &
                                           " LEFT JOIN ImpresorasPorCaja IxC1 ON IxGP1.IdImpresora = IxC1.IdImpresora AND IxC1.IdCaja = " & cajaDeMesa.ToString &
                                          " WHERE C.IdMesa = " & IdMesa & " AND (P.IdProducto IN (" & siProductos & ") OR G.IdGrupo IN (" & siGrupos & ")) "
                Else
                    ' Same preference, using the station's printers; the register joins in this
                    ' query contribute nothing to the result.
                    comand.CommandText = "SELECT DISTINCT CASE WHEN IxE1.NombreEnEstacion IS NULL THEN IxE.NombreEnEstacion ELSE IxE1.NombreEnEstacion END as NombreEnCaja
                                FROM Comandas C  
                                INNER JOIN Productos P ON C.IdProducto = P.IdProducto  
                                INNER JOIN GrupoProductos G ON P.IdGrupo = G.IdGrupo  
                                LEFT JOIN ImpresorasPorGrupoProducto IxGP ON G.IdGrupo = IxGP.IdGrupo  
                                LEFT JOIN ImpresorasPorEstacion IxE ON IxGP.IdImpresora = IxE.IdImpresora AND IxE.IdEstacion = " & imprimirEstacion & " LEFT JOIN ImpresorasPorGrupoProducto IxGP1 ON P.IdProducto = IxGP1.IdProducto  
                                LEFT JOIN ImpresorasPorEstacion IxE1 ON IxGP1.IdImpresora = IxE1.IdImpresora AND IxE1.IdEstacion = " & imprimirEstacion &
                                " LEFT JOIN ImpresorasPorCaja IxC ON IxGP.IdImpresora = IxC.IdImpresora AND IxC.IdCaja = " & cajaDeMesa &
                                " LEFT JOIN ImpresorasPorCaja IxC1 ON IxGP1.IdImpresora = IxC1.IdImpresora AND IxC1.IdCaja = " & cajaDeMesa &
                                " WHERE C.IdMesa = " & IdMesa & " AND (P.IdProducto IN (" & siProductos & ") OR G.IdGrupo IN (" & siGrupos & ")) "
                End If
            End If
        End If

        ' Parameter 45 adds fixed printers on the table's register. If it contains "A" or "T", the
        ' printer id in parameter 17 is added; if it contains "B" or "T", the one in parameter 18.
        ' The final wrapper removes duplicate names, so each printer gets one notice.
        If LeeParametro(45).Contains("A") Or LeeParametro(45).Contains("T") Then
            If comand.CommandText.Length > 0 Then comand.CommandText &= " UNION ALL "
            comand.CommandText &= "SELECT NombreEnCaja 
                            FROM ImpresorasPorCaja WHERE (IdImpresora = " & LeeParametro(17) & ") AND (IdCaja = " & cajaDeMesa & ") "
        End If
        If LeeParametro(45).Contains("B") Or LeeParametro(45).Contains("T") Then
            If comand.CommandText.Length > 0 Then comand.CommandText &= " UNION ALL "
            comand.CommandText &= "SELECT NombreEnCaja 
                            FROM ImpresorasPorCaja WHERE (IdImpresora = " & LeeParametro(18) & ") AND (IdCaja = " & cajaDeMesa & ") "
        End If

        If comand.CommandText.Length > 0 Then
            comand.CommandText = "SELECT DISTINCT NombreEnCaja FROM (" & comand.CommandText & ") as Todo"
            Try

                rImpresoras = comand.ExecuteReader
                If rImpresoras.HasRows Then
                    Dim rr As New AvisoACocina
                    Dim com As New Comandas

                    While rImpresoras.Read
                        ' One report object is reused for every printer and refreshed before its
                        ' parameters are set again.
                        rr.Refresh()
                        If Not IsDBNull(rImpresoras.Item("NombreEnCaja")) AndAlso rImpresoras.Item("NombreEnCaja") <> "" Then

                            p1 = New ArrayList
                            p1.Add(Tiempo)
                            com.LlenaParametros(rr, p1, "EsteTiempo")
                            p1.Clear()

                            p1.Add(laMesa)
                            com.LlenaParametros(rr, p1, "EstaMesa")
                            p1.Clear()

                            rr.PrintOptions.PrinterName = rImpresoras.Item("NombreEnCaja")
                            rr.PrintToPrinter(1, False, 0, 0)
                        End If
                    End While
                    rImpresoras.Close()
                End If
            Catch ex As Exception
                laFalla &= "Error al imprimir Aviso de la Mesa " & laMesa & " " & ex.Message
                LogErrores.EscribeError(laFalla, "O")
            End Try
        End If

        ' The KDS message is sent only when some product matched. A notice that went only to the
        ' parameter 45 printers never reaches AvisosAKDS.
        If siProductos.Length > 0 Then
            If LeeParametro(100) = "S" Then     '100 = EnviaKDSAvisos
                Try
                    Dim mensaje As String = "<p>Favor de tabajar el tiempo</p><h1>" & Tiempo & "</h1><p>de la Mesa</p><h1>" & laMesa & "</h1>"

                    comand.CommandText = "INSERT AvisosAKDS(Mensaje, IdCajaQueEnvia) VALUES(@Mensaje," & cajaDeMesa & ")"
                    comand.Parameters.AddWithValue("@Mensaje", mensaje)
                    comand.ExecuteNonQuery()
                Catch Ex As Exception
                    laFalla &= "Error al enviar Aviso de la Mesa " & laMesa & " a las KDS" & Ex.Message
                    LogErrores.EscribeError(laFalla, "O")
                End Try

            End If
        End If

        If c.State = ConnectionState.Open Then c.Close()

        Return laFalla
    End Function

    ''' <summary>
    ''' Builds a table's cheque report and prints it, or exports it when NombreImpresora is "HTML",
    ''' "PDF" or "PNG". Returns "" after printing, the HTML text, the PDF path, the PNG Base64, or
    ''' an error text. NumeroCheque is set first because the QR methods called below read that
    ''' field.
    ''' </summary>
    Private Function ConfigureCrystalReports(ByVal EsteIdMesa As Integer, ByVal EsteNumeroDeCheque As Integer, ByVal NombreImpresora As String, ByVal PorPersona As Boolean) As String
        Dim RESULTA As String = ""
        NumeroCheque = EsteNumeroDeCheque

        Dim m As New Comandas
        Dim rp As CrystalDecisions.CrystalReports.Engine.ReportDocument = Nothing
        Dim Archivo As String = DirectorioReportes & "\ChequeTicket.rpt"
        If PorPersona Then
            Archivo = DirectorioReportes & "\ChequeTicketPorPersona.rpt"
        End If
        ' A missing template is written from the compiled report class after RevisaServidorCheque
        ' adjusts it. A failed save is reported, and the load below then decides whether to go on.
        If Not My.Computer.FileSystem.FileExists(Archivo) Then

            Dim Plantilla As CrystalDecisions.CrystalReports.Engine.ReportDocument

            If PorPersona Then
                Plantilla = New ChequeTicketPorPersona
            Else
                Plantilla = New ChequeTicket
            End If
            If Not My.Computer.FileSystem.DirectoryExists(DirectorioReportes) Then
                My.Computer.FileSystem.CreateDirectory(DirectorioReportes)
            End If
            m.RevisaServidorCheque(Plantilla)
            Try
                Plantilla.SaveAs(Archivo, False)
            Catch ex As Exception
                RESULTA = "Error al guardar cheque !!! " & ex.Message
                LogErrores.EscribeError(RESULTA, "O")
            End Try
        End If

        rp = New CrystalDecisions.CrystalReports.Engine.ReportDocument
        Try
            rp.Load(Archivo)
        Catch ex As Exception
            RESULTA = "Error al cargar cheque !!! " & ex.Message
            LogErrores.EscribeError(RESULTA, "O")
            Return RESULTA
        End Try

        ImprimeChequeConDataSet = m.RevisaServidorCheque(rp)
        If ImprimeChequeConDataSet Then
            Dim dts As New CyravanDataSet

            Dim tam As New CyravanDataSetTableAdapters.MesasTableAdapter
            Dim tac As New CyravanDataSetTableAdapters.ComandasTableAdapter
            Dim tapr As New CyravanDataSetTableAdapters.productosTableAdapter
            Dim tae As New CyravanDataSetTableAdapters.EmpleadosTableAdapter
            Dim tad As New CyravanDataSetTableAdapters.DescuentosTableAdapter
            Dim tac2 As New CyravanDataSetTableAdapters.ClientesTableAdapter

            tam.FillByUnaMesa(dts.Mesas, EsteIdMesa)
            tac.FillByMesa(dts.Comandas, EsteIdMesa)
            tapr.Fill(dts.productos)
            tae.Fill(dts.Empleados)
            tac2.Fill(dts.Clientes)
            tad.Fill(dts.Descuentos)

            rp.SetDataSource(dts)
        End If

        ' Exports get ConImagenes False. This makes the QR methods that check that flag hide their
        ' sections.
        Dim ImpresionNormal As Boolean = (NombreImpresora <> "HTML" And NombreImpresora <> "PDF" And NombreImpresora <> "PNG")
        ' Parameter 400 picks the payment QR: "1" selects the one built by InsertaCodigoQRCF, "S"
        ' the MercadoPago one. InsertaCodigoQRFacturacionIC always runs and decides for itself.
        If LeeParametro(400) = "1" Then 'Inserta código qr
            InsertaCodigoQRCF(rp, EsteIdMesa, ImpresionNormal)
        End If
        InsertaCodigoQRFacturacionIC(rp, EsteIdMesa, ImpresionNormal)
        If LeeParametro(400) = "S" Then 'No inserta, inserta código QR de MercadoPago
            InsertaQRMercadoPago(rp, EsteIdMesa, ImpresionNormal)
        End If
        ' Encuesta: cambios de QR en cheque
        If LeeParametro(450) = "1" Then 'inserta solo encuesta
            InsertaCodigoQRSoloEncuesta(rp, EsteIdMesa, ImpresionNormal)
        End If
        If LeeParametro(480) = "S" Then             ' QR de aDomiciloTR3SCO
            InsertaQRAdomicilio(rp, EsteIdMesa, ImpresionNormal)
        End If
        If LeeParametro(490) = "S" Then             ' QR de accepto Ola Pago
            InsertaQROlaPago(rp, EsteIdMesa, ImpresionNormal)
        End If

        Dim c As New ArrayList
        c.Add(EsteIdMesa)

        m.LlenaParametros(rp, c, "EstaMesa")
        c.Clear()

        c.Add(LeeParametro(1))
        m.LlenaParametros(rp, c, "NomResto")
        c.Clear()

        c.Add(LeeParametro(2) & vbCrLf & LeeParametro(3))
        m.LlenaParametros(rp, c, "DatosFiscales")
        c.Clear()

        c.Add(EsteNumeroDeCheque)
        m.LlenaParametros(rp, c, "EsteCheque")
        c.Clear()

        c.Add(LeeParametro(10))
        m.LlenaParametros(rp, c, "MensajeEnCheques")
        c.Clear()

        ChecaTiposDeCambio(rp)
        ' Leyenda de facturacion de la Unidad y JefeDeUnidad
        Dim ser As New Generales
        Dim cliente, unidad As Integer
        ser.LeeClienteyUnidad(cliente, unidad)
        ' The control code is the IdMesa followed by the unit, client and cheque numbers padded to
        ' 3, 5 and 3 digits. Table 57, unit 4, client 123 and cheque 9 give "5700400123009". Right
        ' keeps only the last digits, so cheque 1234 contributes "234".
        Dim CodigoDeControl As String = EsteIdMesa & Right("000" & unidad, 3) & Right("00000" & cliente, 5) & Right("000" & EsteNumeroDeCheque, 3)

        Dim parameterFields As CrystalDecisions.CrystalReports.Engine.ParameterFieldDefinitions = rp.DataDefinition.ParameterFields
        Dim miLeyenda As String
        miLeyenda = LeeParametro(56) & vbCrLf & vbCrLf & CodigoDeControl  '56 Mensaje Facturación
        ' The leyenda is set only on reports that declare a LeyendaFacturacion parameter.
        For Each dr As CrystalDecisions.CrystalReports.Engine.ParameterFieldDefinition In parameterFields
            If dr.ParameterFieldName = "LeyendaFacturacion" Then
                c.Add(miLeyenda)
                m.LlenaParametros(rp, c, "LeyendaFacturacion")
            End If
        Next
        If NombreImpresora = "HTML" Or NombreImpresora = "PDF" Or NombreImpresora = "PNG" Then
            Dim rutaArchivo As String = ""

            Try
                Dim directorioCheques As New System.IO.DirectoryInfo(HttpContext.Current.Request.MapPath("/App_Data"))
                Dim directorioImagenes As New System.IO.DirectoryInfo(HttpContext.Current.Request.MapPath("/App_Data/images"))

                Try
                    ' Earlier exports are deleted first, so App_Data keeps only the latest;
                    ' deletion errors are ignored.
                    For Each estearchivo As System.IO.FileInfo In directorioCheques.EnumerateFiles("*Cheque.html")
                        estearchivo.Delete()
                    Next

                    For Each estearchivo As System.IO.FileInfo In directorioCheques.EnumerateFiles("*Cheque.pdf")
                        estearchivo.Delete()
                    Next

                    For Each estearchivo As System.IO.FileInfo In directorioImagenes.EnumerateFiles("*Cheque.html")
                        estearchivo.Delete()
                    Next
                Catch ex As Exception
                End Try

                If (NombreImpresora = "HTML") Or (NombreImpresora = "PNG") Then
                    ' File names stamped down to the millisecond keep two exports from reusing one
                    ' file.
                    rutaArchivo = HttpContext.Current.Request.MapPath("/App_Data/" & DateTime.Now.ToString("HHmmssfff") & "Cheque.html")
                    If NombreImpresora = "PNG" Then

                        ' A narrow, very tall custom paper size with zero margins makes the ticket
                        ' export as a single long page before it is turned into an image.
                        Const ancho_carta As Integer = 255
                        Const alto_carta As Integer = 5000

                        Dim pdocument As New Drawing.Printing.PrinterSettings()
                        Dim ppagesettings As New Drawing.Printing.PageSettings(pdocument)
                        ppagesettings.PaperSize = New Drawing.Printing.PaperSize("newsize", ancho_carta, alto_carta)
                        ppagesettings.Margins = New Drawing.Printing.Margins(0, 0, 0, 0)
                        rp.PrintOptions.DissociatePageSizeAndPrinterPaperSize = True
                        rp.PrintOptions.CopyFrom(pdocument, ppagesettings)

                    End If

                    rp.ExportToDisk(CrystalDecisions.Shared.ExportFormatType.HTML40, rutaArchivo)
                    If NombreImpresora = "PNG" Then
                        RESULTA = ConvierteHTML(System.IO.File.ReadAllText(rutaArchivo), "Imagen.jpg", rp)
                        rp.Close()
                        rp.Dispose()
                        Return RESULTA
                    End If
                Else
                    rutaArchivo = HttpContext.Current.Request.MapPath("/App_Data/" & DateTime.Now.ToString("HHmmssfff") & "Cheque.pdf")
                    rp.ExportToDisk(CrystalDecisions.Shared.ExportFormatType.PortableDocFormat, rutaArchivo)
                End If

                Dim leearchivo As New System.IO.StreamReader(rutaArchivo)

                ' HTML returns the file's text; PDF returns the path, which ChequeEnPDF then
                ' reads.
                If (NombreImpresora = "HTML") Then
                    RESULTA = leearchivo.ReadToEnd()
                Else
                    RESULTA = rutaArchivo
                End If
                leearchivo.Close()

                rp.Close()
                rp.Dispose()
            Catch ex As Exception
                RESULTA = "Error al obtener cheque en " & NombreImpresora & " !!!" & vbCrLf & " " & rutaArchivo & vbCrLf & ex.Message
                LogErrores.EscribeError(RESULTA, "O")
            End Try
        Else
            ' Val of parameter 9 sets the number of copies, so an empty or non-numeric value
            ' prints none. Each failed copy replaces the message, so the last error is returned.
            For i As Integer = 1 To Val(LeeParametro(9))        '9 Número de Cheques
                Try
                    rp.PrintOptions.PrinterName = NombreImpresora
                    rp.PrintToPrinter(1, False, 0, 0)
                Catch ex As Exception
                    RESULTA = "Error al imprimir cheque !!!" & vbCrLf & "En" & NombreImpresora & vbCrLf & ex.Message
                    LogErrores.EscribeError(RESULTA, "O")
                End Try
            Next

            rp.Close()
            rp.Dispose()
        End If
        Return RESULTA
    End Function

    ''' <summary>
    ''' Fills the QRCliente subreport with a QR built from a template. An empty image row is bound
    ''' first, so the subreport has data even when a later step exits or fails; a table row that
    ''' can't be found leaves that empty image. ConImagenes is not checked here, so exports also
    ''' carry this QR.
    ''' </summary>
    Public Sub InsertaCodigoQRCF(ByRef EsteCheque As CrystalDecisions.CrystalReports.Engine.ReportDocument, ByVal EstaMesa As Integer, ByVal ConImagenes As Boolean)
        Dim elds As New dsImageReport
        Dim imageRow As dsImageReport.ImageRow
        imageRow = elds.Image.NewImageRow
        imageRow.Name = NombreMesa
        imageRow.Photo = Nothing
        elds.Image.Rows.Add(imageRow)

        Try
            EsteCheque.Subreports("QRCliente").SetDataSource(elds)

            Dim formato As String = "[NumCheque]|[ClienteUnidad]|[Total]*5"
            ' The template holds segments separated by "|", each with at most one bracketed token.
            If LeeParametro(303).Length <> 0 Then formato = LeeParametro(303)

            Dim TaMesas As New DraraTor.CyravanDataSetTableAdapters.MesasTableAdapter
            Dim RowMesa As CyravanDataSet.MesasRow = Nothing
            If TaMesas.GetDataByUnaMesa(EstaMesa).Rows.Count > 0 Then
                RowMesa = TaMesas.GetDataByUnaMesa(EstaMesa).Rows(0)
            End If
            If RowMesa Is Nothing Then Exit Sub

            Dim eldato() As String = formato.Split("|")
            Dim CadenaSol As String = ""
            Dim CadenaEval As String = ""
            Dim Caracter As String = ""
            Dim FlagVariable As Boolean = False

            Dim TaNum As New DraraTor.CyravanDataSetTableAdapters.NumerosTableAdapter
            Dim DtNum As New CyravanDataSet.NumerosDataTable
            TaNum.Fill(DtNum)


            For renglones = 0 To eldato.Length - 1
                CadenaEval = eldato(renglones)
                Dim varsol As String = ""
                ' Collects the segment's bracketed token. Two tokens in one segment are
                ' concatenated and neither matches below, so only one token per segment is
                ' replaced.
                For caracteres = 0 To CadenaEval.Length - 1
                    Caracter = CadenaEval.Substring(caracteres, 1)
                    If Caracter = "[" Then
                        FlagVariable = True
                    ElseIf Caracter = "]" Then
                        varsol &= Caracter
                        FlagVariable = False
                    End If
                    If FlagVariable Then
                        varsol &= Caracter
                    End If
                Next

                If varsol = "[IdMesa]" Then
                    CadenaEval = CadenaEval.Replace(varsol, EstaMesa)
                ElseIf varsol = "[Unidad]" Then
                    CadenaEval = CadenaEval.Replace(varsol, DtNum.FindByIdNumero(4).Valor.ToString("000"))
                ElseIf varsol = "[Cliente]" Then
                    CadenaEval = CadenaEval.Replace(varsol, DtNum.FindByIdNumero(3).Valor.ToString("00000"))
                ElseIf varsol = "[ClienteUnidad]" Then
                    CadenaEval = CadenaEval.Replace(varsol, DtNum.FindByIdNumero(3).Valor.ToString("00000") & DtNum.FindByIdNumero(4).Valor.ToString("000"))
                ElseIf varsol = "[Total]" Then
                    CadenaEval = CadenaEval.Replace(varsol, Math.Round(RowMesa.Total, 0))
                ElseIf varsol = "[NumCheque]" Then
                    ' This reads the NumeroCheque field, the cheque ConfigureCrystalReports prints.
                    CadenaEval = CadenaEval.Replace(varsol, NumeroCheque)
                End If
                Try
                    Dim dt As New DataTable
                    ' After replacement, each segment is tried as a DataTable expression.
                    ' "[Total]*5" with a 123.4 total becomes "123*5" and then 615. Text that is
                    ' not a valid expression is kept as is. A space follows each segment.
                    Dim res As Object = dt.Compute(CadenaEval, Nothing)
                    CadenaSol &= res & " "
                Catch ex As Exception
                    CadenaSol &= CadenaEval & " "
                End Try
            Next

            Dim G As New Generales
            ' CreateQr returns the QR image as Base64. It is decoded, redrawn at 200 by 200 pixels
            ' with bicubic interpolation, and stored as BMP bytes in the image row.
            Dim bytes() As Byte = Convert.FromBase64String(G.CreateQr(CadenaSol))
            Dim stream As New System.IO.MemoryStream(bytes)
            Dim imgFoto As Drawing.Image = Drawing.Image.FromStream(stream)

            ' Redimensiona la imagen
            Dim nuevoAncho As Integer = 200 ' Nuevo ancho de la imagen
            Dim nuevoAlto As Integer = 200 ' Nuevo alto de la imagen

            Dim imagenRedimensionada As New Drawing.Bitmap(nuevoAncho, nuevoAlto)
            Using g1 As Drawing.Graphics = Drawing.Graphics.FromImage(imagenRedimensionada)
                g1.InterpolationMode = Drawing.Drawing2D.InterpolationMode.HighQualityBicubic
                g1.DrawImage(imgFoto, 0, 0, nuevoAncho, nuevoAlto)
            End Using

            stream = New System.IO.MemoryStream()
            imagenRedimensionada.Save(stream, Drawing.Imaging.ImageFormat.Bmp)
            Dim contenido() As Byte = stream.GetBuffer

            elds = New dsImageReport
            imageRow = elds.Image.NewImageRow
            imageRow.Name = NombreMesa
            imageRow.Photo = contenido
            elds.Image.Rows.Add(imageRow)

            EsteCheque.Subreports("QRCliente").SetDataSource(elds)
        Catch ex As Exception
            LogErrores.EscribeError("No se pudo generar el CodigoQRCF" & ex.Message, "O")
        End Try
    End Sub

    ''' <summary>
    ''' Fills the QRFacturacionIC subreport for cheques printed after payment. The section is hidden
    ''' on cheques printed at closing and on every export, and in those cases the method exits
    ''' without binding data. The code and amount go into the URL template of parameter 94.
    ''' </summary>
    Public Sub InsertaCodigoQRFacturacionIC(ByRef EsteCheque As CrystalDecisions.CrystalReports.Engine.ReportDocument, ByVal EstaMesa As Integer, ByVal ConImagenes As Boolean)
        Dim elds As New dsImageReport
        Dim imageRow As dsImageReport.ImageRow
        imageRow = elds.Image.NewImageRow
        imageRow.Name = NombreMesa
        imageRow.Photo = Nothing
        elds.Image.Rows.Add(imageRow)

        If EsteCheque.Subreports("QRFacturacionIC") Is Nothing Then Exit Sub
        If (Not EsteCheque.ReportDefinition.Sections("QRFacturacionIC") Is Nothing) Then
            EsteCheque.ReportDefinition.Sections("QRFacturacionIC").SectionFormat.EnableSuppress = Not ImprimeDespuesDePago
        End If
        If Not ConImagenes Then
            EsteCheque.ReportDefinition.Sections("QRFacturacionIC").SectionFormat.EnableSuppress = True
            Exit Sub
        End If
        If ImprimeDespuesDePago = False Then Exit Sub

        Dim TaNum As New DraraTor.CyravanDataSetTableAdapters.NumerosTableAdapter
        Dim DtNum As New CyravanDataSet.NumerosDataTable
        TaNum.Fill(DtNum)
        Dim idCliente As Integer = DtNum.FindByIdNumero(3).Valor 'IDCliente
        Dim IdUnidad As Integer = DtNum.FindByIdNumero(4).Valor 'IDUnidad

        Dim Tames As New DraraTor.CyravanDataSetTableAdapters.MesasTableAdapter
        Dim Total As Double = 0
        Try
            Total = CType(Tames.GetDataByUnaMesa(EstaMesa).Rows(0).Item("Total"), Double)
        Catch Ex As Exception
        End Try

        Dim StrCodigo As String = ""
        ' The code is IdMesa, the unit padded to 3 digits, the client padded to 5, and the last 3
        ' digits of the cheque. Cheque 9 gives "009" and cheque 1234 gives "234", so table 57 with
        ' unit 4, client 123 and cheque 1234 yields "5700400123234".
        StrCodigo = EstaMesa.ToString & IdUnidad.ToString("000") & idCliente.ToString("00000")
        If NumeroCheque.ToString("000").Length > 3 Then
            StrCodigo &= NumeroCheque.ToString("000").Substring(NumeroCheque.ToString.Length - 3)
        Else
            StrCodigo &= NumeroCheque.ToString("000")
        End If

        Dim oQREncoder As New Gma.QrCodeNet.Encoding.QrEncoder(Gma.QrCodeNet.Encoding.ErrorCorrectionLevel.M)
        Dim oQRCode As Gma.QrCodeNet.Encoding.QrCode
        Dim oQRRenderer As Gma.QrCodeNet.Encoding.Windows.Render.GraphicsRenderer

        Dim code As String = LeeParametro(94)
        If code.Length = 0 Then code = "http://facturacion.example/directodelQR.aspx?codigo={codigo}&m={monto}"
        code = code.Replace("{codigo}", StrCodigo)
        ' Replaces the placeholders {codigo}, {monto}, {IdUnidad} and {IdMesa}. The amount uses
        ' "#.00", so 350.5 becomes "350.50".
        code = code.Replace("{monto}", Total.ToString("#.00"))
        code = code.Replace("{IdUnidad}", IdUnidad.ToString)
        code = code.Replace("{IdMesa}", EstaMesa.ToString)

        oQRCode = oQREncoder.Encode(code)
        ' Rendered with 5-pixel modules and a two-module quiet zone, then written as a BMP.
        oQRRenderer = New Gma.QrCodeNet.Encoding.Windows.Render.GraphicsRenderer(
                             New Gma.QrCodeNet.Encoding.Windows.Render.FixedModuleSize(5, Gma.QrCodeNet.Encoding.Windows.Render.QuietZoneModules.Two), Brushes.Black, Brushes.White)
        Dim oStream As New System.IO.MemoryStream
        oQRRenderer.WriteToStream(oQRCode.Matrix, System.Drawing.Imaging.ImageFormat.Bmp, oStream)

        elds = New dsImageReport
        imageRow = elds.Image.NewImageRow
        imageRow.Name = NombreMesa
        imageRow.Photo = oStream.GetBuffer
        elds.Image.Rows.Add(imageRow)
        EsteCheque.Subreports("QRFacturacionIC").SetDataSource(elds)
    End Sub

    ' Encuesta: cambios de QR en cheque
    Public Sub InsertaCodigoQRSoloEncuesta(ByRef EsteCheque As CrystalDecisions.CrystalReports.Engine.ReportDocument, ByVal EstaMesa As Integer, ByVal ConImagenes As Boolean)
        ' Fills the QREncuesta subreport with the URL from parameter 95, with {IdUnidad} and
        ' {IdMesa} replaced. Its visibility is the reverse of QRFacturacionIC: shown on cheques
        ' printed at closing, hidden after payment and on exports. When parameter 95 is empty,
        ' nothing is changed or bound.
        Dim elds As New dsImageReport
        Dim imageRow As dsImageReport.ImageRow
        imageRow = elds.Image.NewImageRow
        imageRow.Name = NombreMesa
        imageRow.Photo = Nothing
        elds.Image.Rows.Add(imageRow)
        If Len(LeeParametro(95)) <> 0 Then
            If EsteCheque.Subreports("QREncuesta") Is Nothing Then Exit Sub
            If (Not EsteCheque.ReportDefinition.Sections("QREncuesta") Is Nothing) Then
                EsteCheque.ReportDefinition.Sections("QREncuesta").SectionFormat.EnableSuppress = ImprimeDespuesDePago
            End If
            If Not ConImagenes Then
                EsteCheque.ReportDefinition.Sections("QREncuesta").SectionFormat.EnableSuppress = True
                Exit Sub
            End If
            Dim TaNum As New DraraTor.CyravanDataSetTableAdapters.NumerosTableAdapter
            Dim DtNum As New CyravanDataSet.NumerosDataTable
            TaNum.Fill(DtNum)

            Dim idCliente As Integer = DtNum.FindByIdNumero(3).Valor 'IDCliente
            Dim IdUnidad As Integer = DtNum.FindByIdNumero(4).Valor 'IDUnidad

            Dim oQREncoder As New Gma.QrCodeNet.Encoding.QrEncoder(Gma.QrCodeNet.Encoding.ErrorCorrectionLevel.M)
            Dim oQRCode As Gma.QrCodeNet.Encoding.QrCode
            Dim oQRRenderer As Gma.QrCodeNet.Encoding.Windows.Render.GraphicsRenderer
            Dim code As String = LeeParametro(95)
            code = code.Replace("{IdUnidad}", IdUnidad.ToString)
            code = code.Replace("{IdMesa}", EstaMesa.ToString)
            oQRCode = oQREncoder.Encode(code)
            oQRRenderer = New Gma.QrCodeNet.Encoding.Windows.Render.GraphicsRenderer(
                                 New Gma.QrCodeNet.Encoding.Windows.Render.FixedModuleSize(5, Gma.QrCodeNet.Encoding.Windows.Render.QuietZoneModules.Two), Brushes.Black, Brushes.White)
            Dim oStream As New System.IO.MemoryStream
            oQRRenderer.WriteToStream(oQRCode.Matrix, System.Drawing.Imaging.ImageFormat.Bmp, oStream)
            elds = New dsImageReport
            imageRow = elds.Image.NewImageRow
            imageRow.Name = NombreMesa
            imageRow.Photo = oStream.GetBuffer
            elds.Image.Rows.Add(imageRow)
            EsteCheque.Subreports("QREncuesta").SetDataSource(elds)
        End If
    End Sub

    ' Inicia MP
    Public Sub InsertaQRMercadoPago(ByRef EsteCheque As CrystalDecisions.CrystalReports.Engine.ReportDocument, ByVal EstaMesa As Integer, ByVal ConImagenes As Boolean)
        ' Payment QR for parameter 400 = "S". The section starts hidden with an empty image. It is
        ' shown only when parameters 401 and 402 are set, the cheque is printed before payment
        ' rather than exported, and the table has a Total and a name and this close took a cheque number.
        Dim elds As New dsImageReport
        Dim imageRow As dsImageReport.ImageRow
        imageRow = elds.Image.NewImageRow
        imageRow.Name = NombreMesa
        imageRow.Photo = Nothing
        elds.Image.Rows.Add(imageRow)
        If LeeParametro(400) = "S" Then
            If EsteCheque.Subreports("QRMercadoPago") Is Nothing Then Exit Sub


            ' The section is hidden and bound to the empty image first, so every early exit below
            ' leaves no QR on the cheque.
            If (Not EsteCheque.ReportDefinition.Sections("QRMercadoPago") Is Nothing) Then
                EsteCheque.ReportDefinition.Sections("QRMercadoPago").SectionFormat.EnableSuppress = True
                EsteCheque.Subreports("QRMercadoPago").SetDataSource(elds)

            End If


            ' These two parameters become the API's CollectorId and AccessToken further down.
            If Not (String.IsNullOrEmpty(LeeParametro(401)) Or String.IsNullOrEmpty(LeeParametro(402))) Then

                If (Not EsteCheque.ReportDefinition.Sections("QRMercadoPago") Is Nothing) Then
                    EsteCheque.ReportDefinition.Sections("QRMercadoPago").SectionFormat.EnableSuppress = ImprimeDespuesDePago
                End If
                If Not ConImagenes Then
                    EsteCheque.ReportDefinition.Sections("QRMercadoPago").SectionFormat.EnableSuppress = True
                    Exit Sub
                End If
                If ImprimeDespuesDePago Then Exit Sub


                Dim TaMesas As New DraraTor.CyravanDataSetTableAdapters.MesasTableAdapter

                Dim Total As Double = 0
                Dim NumeroDeCheque As Integer = 0
                Dim NombreDeMesa As String = ""
                Try

                    ' Obtiene los datos del cheque desde la tabla de mesas
                    Dim elDataRow As DataRow = TaMesas.GetDataByUnaMesa(EstaMesa).Rows(0)
                    Total = elDataRow.Item("Total")
                    ' The cheque number comes from the field set by ConfigureCrystalReports,
                    ' because the table's stored NumCheque is still 0 while CierraMesa prints.
                    NumeroDeCheque = NumeroCheque
                    NombreDeMesa = elDataRow.Item("Mesa")
                Catch Ex As Exception
                End Try
                If (Total = 0 Or NumeroDeCheque = 0 Or String.IsNullOrEmpty(NombreDeMesa)) Then
                    Exit Sub
                End If

                Dim MPApi As New MercadoPagoAPI
                MPApi.CollectorId = LeeParametro(401)
                MPApi.AccessToken = LeeParametro(402)
                Dim preferenceID As Object = MPApi.GeneraCodigoQR(NombreDeMesa) 'genera el codigo QR y la aplicaion puede leer llamar la funcion para leer el pago 

                If Not preferenceID Is Nothing AndAlso Not preferenceID("qr") Is Nothing Then ' Para que genere nuevamente la orden en caso de que ya se encuentre una orden con el mismo external_reference 
                    ' The response's qr image value is an image URL. It is fetched up to 22 times
                    ' in all until an image comes back.
                    Dim image As Drawing.Image = MPApi.GetImageFromURL(preferenceID("qr")("image").value)

                    If image Is Nothing Then
                        For i As Integer = 0 To 20
                            image = MPApi.GetImageFromURL(preferenceID("qr")("image").value)
                            If Not image Is Nothing Then Exit For
                        Next
                    End If

                    Dim losItems As New List(Of PedidoItem)
                    ' One order item covers the whole cheque, priced at the total formatted with
                    ' "#.##": 350.456 becomes 350.46. The order is created with parameter 403
                    ' before the image goes into the subreport.
                    losItems.Add(New PedidoItem With {
                     .title = "Consumo del Cheque " & NumeroDeCheque,
                    .quantity = 1,
                    .currency_id = "MXN",
                    .unit_price = CDbl(Total.ToString("#.##"))})

                    If (EstaMesa <> 0) Then
                        MPApi.CreaOrdenParaElQR(losItems, NombreDeMesa, EstaMesa, LeeParametro(403))
                        Dim imgconv As New ImageConverter
                        elds = New dsImageReport
                        imageRow = elds.Image.NewImageRow
                        imageRow.Name = NombreMesa
                        imageRow.Photo = CType(imgconv.ConvertTo(image, GetType(Byte())), Byte())
                        elds.Image.Rows.Add(imageRow)
                        EsteCheque.Subreports("QRMercadoPago").SetDataSource(elds)

                    End If

                End If

            End If
        End If
    End Sub

    'Inserta QR ADomicilio TR3SCO
    Public Sub InsertaQRAdomicilio(ByRef EsteCheque As CrystalDecisions.CrystalReports.Engine.ReportDocument, ByVal EstaMesa As Integer, ByVal ConImagen As Boolean, Optional ByVal EsAbreCierra As Boolean = False)
        ' Fills QRAdomicilio: visible when parameter 480 is "S", hidden on exports. At closing it
        ' asks Tr3scoClass for a payment QR with the total and tip. After payment it asks for a
        ' points QR with the total and the stored cheque number, which must not be 0. A table with
        ' no total or no name gets no QR.
        Dim elds As New dsImageReport
        Dim imageRow As dsImageReport.ImageRow
        imageRow = elds.Image.NewImageRow
        imageRow.Name = NombreMesa
        imageRow.Photo = Nothing
        elds.Image.Rows.Add(imageRow)
        If EsteCheque.Subreports("QRAdomicilio") Is Nothing Then Exit Sub
        If (Not EsteCheque.ReportDefinition.Sections("QRAdomicilio") Is Nothing) Then
            EsteCheque.ReportDefinition.Sections("QRAdomicilio").SectionFormat.EnableSuppress = (LeeParametro(480) <> "S")
        End If
        If Not ConImagen Then
            EsteCheque.ReportDefinition.Sections("QRAdomicilio").SectionFormat.EnableSuppress = True
            Exit Sub
        End If
        If (LeeParametro(480) = "S") Then
            Dim taMesas As New DraraTor.CyravanDataSetTableAdapters.MesasTableAdapter
            Dim dsmesa As New CyravanDataSet.MesasDataTable
            Dim Total As Double = 0
            Dim NumeroDeCheque As Integer = 0
            Dim LaPropina As Double = 0
            Dim NombreDeMesa As String = ""

            taMesas.FillByUnaMesa(dsmesa, EstaMesa)

            Try
                If dsmesa.Rows.Count > 0 Then
                    Dim unarowmesa As DataRow = dsmesa.Rows(0)
                    Total = unarowmesa.Item("Total")
                    ' The stored NumCheque is read here, not the field. During CierraMesa it is
                    ' still 0, because the UPDATE that sets it runs after the cheque is printed,
                    ' so only the after-payment variant depends on it.
                    NumeroDeCheque = unarowmesa.Item("NumCheque")
                    NombreDeMesa = unarowmesa.Item("Mesa")
                    LaPropina = unarowmesa.Item("Propina")

                End If
            Catch ex As Exception

            End Try
            If (Total = 0 Or String.IsNullOrEmpty(NombreDeMesa)) Then
                Exit Sub
            End If
            If (NumeroDeCheque = 0 And ImprimeDespuesDePago) Then
                Exit Sub
            End If
            Dim tr3sco As New Tr3scoClass
            Dim ligaQR As String = ""
            If ImprimeDespuesDePago Then
                ligaQR = tr3sco.GeneraQRAcumulaPuntos(EstaMesa, Total, NumeroDeCheque)
            Else
                ligaQR = tr3sco.GenereaQRPago(EstaMesa, Total, LaPropina)
            End If
            ' A reply containing "Error" is skipped. Any other reply is decoded as a Base64 image
            ' and converted to bytes for the image row.
            If Not ligaQR.Contains("Error") Then
                Dim bytes As Byte() = Convert.FromBase64String(ligaQR)

                Dim ms As New IO.MemoryStream(bytes)
                If Not ms Is Nothing Then
                    Dim laimagen As Drawing.Image = Drawing.Image.FromStream(ms)
                    Dim c As New ImageConverter

                    elds = New dsImageReport
                    imageRow = elds.Image.NewImageRow
                    imageRow.Name = NombreMesa
                    imageRow.Photo = CType(c.ConvertTo(laimagen, GetType(Byte())), Byte())
                    elds.Image.Rows.Add(imageRow)
                    EsteCheque.Subreports("QRAdomicilio").SetDataSource(elds)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' QR for parameter 490 = "S", shown only on cheques printed before payment. It checks the
    ''' NumeroCheque field, the cheque ConfigureCrystalReports prints.
    ''' </summary>
    Public Sub InsertaQROlaPago(ByRef EsteCheque As CrystalDecisions.CrystalReports.Engine.ReportDocument, ByVal EstaMesa As Integer, ByVal ConImagenes As Boolean, Optional ByVal EsAbreCierra As Boolean = False)
        Dim elds As New dsImageReport
        Dim imageRow As dsImageReport.ImageRow
        imageRow = elds.Image.NewImageRow
        imageRow.Name = NombreMesa
        imageRow.Photo = Nothing
        elds.Image.Rows.Add(imageRow)
        If EsteCheque.Subreports("QROlaPago") Is Nothing Then Exit Sub
        If (Not EsteCheque.ReportDefinition.Sections("QROlaPago") Is Nothing) Then
            ' The section starts visible only when parameter 490 is "S". Exports and after-payment
            ' prints hide it below.
            EsteCheque.ReportDefinition.Sections("QROlaPago").SectionFormat.EnableSuppress = (LeeParametro(490) <> "S")
        End If
        If Not ConImagenes Then
            EsteCheque.ReportDefinition.Sections("QROlaPago").SectionFormat.EnableSuppress = True
            Exit Sub
        End If
        If (LeeParametro(490) = "S") Then

            ' Implementación OLAPAGO
            If ImprimeDespuesDePago Then
                EsteCheque.ReportDefinition.Sections("QROlaPago").SectionFormat.EnableSuppress = True
                Exit Sub
            End If
            If NumeroCheque = 0 Then
                Exit Sub
            End If
            Dim taMesas As New DraraTor.CyravanDataSetTableAdapters.MesasTableAdapter
            Dim dsmesa As New CyravanDataSet.MesasDataTable
            Dim Total As Double = 0
            Dim NumeroDeCheque As Integer = 0
            Dim LaPropina As Double = 0
            Dim NombreDeMesa As String = ""

            taMesas.FillByUnaMesa(dsmesa, EstaMesa)

            Try
                If dsmesa.Rows.Count > 0 Then
                    Dim unarowmesa As DataRow = dsmesa.Rows(0)
                    Total = unarowmesa.Item("Total")
                    NumeroDeCheque = unarowmesa.Item("NumCheque")
                    NombreDeMesa = unarowmesa.Item("Mesa")
                    LaPropina = unarowmesa.Item("Propina")

                End If
            Catch ex As Exception

            End Try
            If (Total = 0 Or String.IsNullOrEmpty(NombreDeMesa)) Then
                Exit Sub
            End If
            If (NumeroDeCheque = 0 And ImprimeDespuesDePago) Then
                Exit Sub
            End If

            ' The client is built from parameters 491 to 493 plus a flag that is True when
            ' parameter 494 is "S".
            Dim olapago As New OlaPago(LeeParametro(491), LeeParametro(492), LeeParametro(493), LeeParametro(494) = "S")

            'Se crea el codigo QR
            Dim ligaQR As String = ""
            ligaQR = olapago.GeneraLigaQRPago(EstaMesa, NombreDeMesa, Total, LaPropina)
            If Not ligaQR.Contains("Error") Then

                'Se crea la imagen del QR
                Dim LogoMemoryStream As New IO.MemoryStream()
                ' The QR uses error correction level L and 40 pixels per module, and is saved as
                ' JPEG.
                Dim qrGenerator As New QRCoder.QRCodeGenerator()
                Dim qrData As QRCoder.QRCodeData = qrGenerator.CreateQrCode(ligaQR, QRCoder.QRCodeGenerator.ECCLevel.L)
                Dim qrCode As New QRCoder.QRCode(qrData)
                qrCode.GetGraphic(40).Save(LogoMemoryStream, Drawing.Imaging.ImageFormat.Jpeg)

                elds = New dsImageReport
                imageRow = elds.Image.NewImageRow
                imageRow.Name = NombreMesa
                imageRow.Photo = LogoMemoryStream.GetBuffer
                elds.Image.Rows.Add(imageRow)
                EsteCheque.Subreports("QROlaPago").SetDataSource(elds)

            End If

        End If
    End Sub

    ''' <summary>
    ''' Builds a QR for the digital menu URL in parameter 93, appending "&amp;IdMesa=" and the id
    ''' when IdMesa is not 0. With Imprime, it prints the QRMenuDigital report on the cheque printer
    ''' of the register TraeCaja finds and returns "" or an error. Without Imprime, it returns the
    ''' QR as Base64 BMP. Every error text returned starts with "Error".
    ''' </summary>
    Public Function ImprimeQRMenuDigital(ByVal IdMesa As Integer, ByVal Imprime As Boolean) As String
        Dim ELERROR As String = ""

        Dim p As New Parametros
        losParametros = p.ListaDeParametros


        Dim QRURL As New QRMenuDigital
        Dim elds As New dsImageReport

        Dim imageRow As dsImageReport.ImageRow
        imageRow = elds.Image.NewImageRow
        imageRow.Name = IdMesa
        imageRow.Photo = Nothing
        elds.Image.Rows.Add(imageRow)

        Dim streamcodbar As New System.IO.MemoryStream

        ' Errors while building the QR are swallowed. Printing then uses whatever data was bound,
        ' and the Base64 branch encodes the possibly empty stream.
        Try
            With QRURL

                If QRURL.ReportDefinition.Sections("QRURLMenuDigital") Is Nothing Then
                    ELERROR = "Error: en el archivo QR, no existe QRURLMenuDigital !!!"
                    Return ELERROR
                End If

                QRURL.SetDataSource(elds)

                Dim laURL As String = LeeParametro(93)
                If laURL.Length = 0 Then
                    ELERROR = "Error: Se debe agregar la URL en el Parámetro 93"
                    Return ELERROR
                End If
                If IdMesa <> 0 Then
                    laURL &= "&IdMesa=" & IdMesa

                End If


                Dim oQREncoder As New Gma.QrCodeNet.Encoding.QrEncoder(Gma.QrCodeNet.Encoding.ErrorCorrectionLevel.M)

                Dim oQRCode As Gma.QrCodeNet.Encoding.QrCode = oQREncoder.Encode(laURL)
                Dim oQRRenderer As New Gma.QrCodeNet.Encoding.Windows.Render.GraphicsRenderer(
                                     New Gma.QrCodeNet.Encoding.Windows.Render.FixedModuleSize(5, Gma.QrCodeNet.Encoding.Windows.Render.QuietZoneModules.Two), Brushes.Black, Brushes.White)

                oQRRenderer.WriteToStream(oQRCode.Matrix, System.Drawing.Imaging.ImageFormat.Bmp, streamcodbar)


                elds = New dsImageReport
                imageRow = elds.Image.NewImageRow
                imageRow.Name = IdMesa
                imageRow.Photo = streamcodbar.GetBuffer
                elds.Image.Rows.Add(imageRow)
                QRURL.SetDataSource(elds)

            End With
        Catch ex As Exception

        End Try

        If Imprime Then

            ' TraeCaja's IdMesa query only matches open tables; for others, this machine's
            ' register decides the printer.
            Dim EstaCaja = TraeCaja(, IdMesa)
            Dim elNombreDeImpresora As String = ""
            cmd.Connection = conn
            cmd.CommandText = "SELECT ImpresoraCheques FROM Cajas WHERE IdCaja = " & EstaCaja
            Try
                conn.Open()
                elNombreDeImpresora = ""
                Dim laImpresora As Object = cmd.ExecuteScalar
                If Not IsDBNull(laImpresora) Then elNombreDeImpresora = laImpresora
            Catch ex As Exception
                ELERROR = "Error al obtener el nombre de la Impresora de Cheques" & vbCrLf & ex.Message
                LogErrores.EscribeError(ELERROR, "O")
                If conn.State = ConnectionState.Open Then conn.Close()
                Return ELERROR
            Finally
                If conn.State = ConnectionState.Open Then conn.Close()
            End Try

            Try
                QRURL.PrintOptions.PrinterName = elNombreDeImpresora
                QRURL.PrintToPrinter(1, False, 0, 0)
            Catch ex As Exception
                ELERROR = "Error al imprimir QR !!!" & vbCrLf & "En " & elNombreDeImpresora & vbCrLf & ex.Message
                LogErrores.EscribeError(ELERROR, "O")
            End Try
            QRURL.Close()
            QRURL.Dispose()

            Return ELERROR

        Else
            QRURL.Close()
            QRURL.Dispose()

            Try
                ELERROR = Convert.ToBase64String(streamcodbar.GetBuffer)
                Return ELERROR
            Catch ex As Exception
                ELERROR = "Error: al generar imagen del QR"
                LogErrores.EscribeError(ELERROR & ex.Message, "O")
                Return ELERROR
            End Try


        End If
    End Function

    ''' <summary>
    ''' Polls each enabled provider in turn: MercadoPago (parameter 400 = "S"), Adomicilio (480 =
    ''' "S") and OlaPago (490 = "S"). When more than one is enabled, each later call's message
    ''' replaces the earlier one, even with an empty text. Whichever provider records a full payment
    ''' changes StatusMesa to 2.
    ''' </summary>
    Private Function ChecaPagosRemotos(ByVal idMesa As Integer, ByRef StatusMesa As Integer) As String
        Dim RESULTA As String = ""
        If LeeParametro(400) = "S" Then         ' MercadoPago
            RESULTA = RevisaPagosMercadoPago(idMesa, StatusMesa)
        End If

        If LeeParametro(480) = "S" Then         ' Adomicilio
            RESULTA = RevisaPagosADomicilio(idMesa, StatusMesa)
        End If

        If LeeParametro(490) = "S" Then           ' Accept
            RESULTA = RevisaPagosOlaPago(idMesa, StatusMesa)
        End If
        Return RESULTA
    End Function

    'Inicio MP Implemetacion

    Private Function RevisaPagosMercadoPago(ByVal unaMesa As Integer, ByRef StatusMesa As Integer) As String
        ' One MercadoPago payment settles the table in full. If BuscaUnPago returns text that does
        ' not start with "Error", one payment for the table's Total and Propina is inserted under
        ' the form of payment whose code is parameter 404. The comandas and the table then go to
        ' 2. Locked tables, missing tables and unknown codes return "".
        Dim RESULTA As String = ""

        If String.IsNullOrEmpty(LeeParametro(404)) Then 'Se agrego validacion en caso de que este vacio el dato
            Return RESULTA
        End If
        Dim taFPagos As New DraraTor.CyravanDataSetTableAdapters.FPagosTableAdapter
        Dim IdFOP As Integer = 0
        Try
            IdFOP = taFPagos.GetDataByCodFPago(LeeParametro(404)).Rows(0).Item("IdFPago")
        Catch ex As Exception
        End Try

        If IdFOP = 0 Then

            Return RESULTA
        End If
        Dim MPApi As New MercadoPagoAPI
        Dim tap1 As New DraraTor.CyravanDataSetTableAdapters.PagosTableAdapter

        Dim Taa As New DraraTor.CyravanDataSetTableAdapters.MesasTableAdapter
        Dim dst2 As New CyravanDataSet.MesasDataTable
        Dim RowMesa As CyravanDataSet.MesasRow = Nothing
        Taa.FillByUnaMesa(dst2, unaMesa)
        If dst2.Rows.Count > 0 Then
            RowMesa = dst2.Rows(0)
        Else
            Return RESULTA
        End If

        Dim tap4 As New DraraTor.CyravanDataSetTableAdapters.ComandasTableAdapter
        Dim tabmb As New DraraTor.CyravanDataSetTableAdapters.MesasBloqueadasTableAdapter
        If tabmb.GetDataByUnaMesa(unaMesa).Rows.Count > 0 Then
            Return RESULTA
        End If

        Dim g As New Generales
        Dim IdCaja As Integer = g.EstaAutorizadaLaCaja.IdCaja

        Dim MesasMP As String = ""
        MesasMP = MPApi.BuscaUnPago(unaMesa, "")


        If Not MesasMP.StartsWith("Error") AndAlso MesasMP.Length > 0 Then
            tabmb.Insert(unaMesa, IdCaja, 0)
            ' The lock brackets the writes. The stored operation number is the last 10 characters
            ' of the provider's reply, or the whole reply if it is shorter.
            tap1.Insert(unaMesa, IdFOP, RowMesa.Total, RowMesa.Propina, Now.ToString("yyyy-MM-dd HH:mm"), 0, RowMesa.Total, 0, 0, "MercadoPago", "", "", Right(MesasMP, 10), 0, 1, IdCaja)
            tap4.UpdateQueryCambiaQueHizoParaAC(2, RowMesa.IdMesa)
            Taa.UpdateQueryCambiaStatusMesa(2, RowMesa.IdMesa)
            tabmb.Delete(unaMesa, IdCaja, 0)
            StatusMesa = 2


            RESULTA = "Mesa pagada con MercadoPago !!!"
        End If

        Return RESULTA
    End Function

    'Fin MP Implemetacion

    'Inicia adomicilio TR3SCO
    Private Function RevisaPagosADomicilio(ByVal unaMesa As Integer, ByRef StatusMesa As Integer) As String
        ' Records Adomicilio payments. Each payment reported by Tr3scoClass.LeePagos is inserted
        ' under the form of payment of parameter 486, unless a payment with the same
        ' OperacionTarjeta already exists, so repeated polls don't add duplicates. The table is
        ' marked paid only when the reported amounts add up exactly to its Total.
        Dim RESULTA As String = ""

        If String.IsNullOrEmpty(LeeParametro(486)) Then 'Se agrego validacion en caso de que este vacio el dato
            Return RESULTA
        End If
        Dim taFPagos As New DraraTor.CyravanDataSetTableAdapters.FPagosTableAdapter
        Dim dtP As New CyravanDataSet.PagosDataTable
        Dim IdFOP As Integer = 0
        Dim Total As Double = 0
        Try
            IdFOP = taFPagos.GetDataByCodFPago(LeeParametro(486)).Rows(0).Item("IdFPago")
        Catch ex As Exception
        End Try

        If IdFOP = 0 Then

            Return RESULTA
        End If
        Dim Tr3sco As New Tr3scoClass
        Dim tap1 As New DraraTor.CyravanDataSetTableAdapters.PagosTableAdapter
        Dim Taa As New DraraTor.CyravanDataSetTableAdapters.MesasTableAdapter
        Dim dst2 As New CyravanDataSet.MesasDataTable
        Dim RowMesa As CyravanDataSet.MesasRow = Nothing
        Taa.FillByUnaMesa(dst2, unaMesa)
        If dst2.Rows.Count > 0 Then
            RowMesa = dst2.Rows(0)
        Else
            Return RESULTA
        End If

        Dim tap4 As New DraraTor.CyravanDataSetTableAdapters.ComandasTableAdapter
        Dim tabmb As New DraraTor.CyravanDataSetTableAdapters.MesasBloqueadasTableAdapter
        With RowMesa
            If tabmb.GetDataByUnaMesa(.IdMesa).Rows.Count > 0 Then
                Return RESULTA
            End If


            Dim IdCaja As Integer = g.EstaAutorizadaLaCaja.IdCaja

            dtP = Tr3sco.LeePagos(.IdMesa)
            Total = 0
            If dtP.Rows.Count > 0 Then
                If tabmb.GetDataByUnaMesa(.IdMesa).Rows.Count = 0 Then

                    tabmb.Insert(.IdMesa, IdCaja, 0)
                End If

                For Each drg As CyravanDataSet.PagosRow In dtP.Rows
                    ' Total sums every reported payment, including those recorded by earlier
                    ' polls. Payments of 200 and 150 against a 350 table mark it paid; 200 alone
                    ' returns the partial message. The comparison is exact, with no rounding.
                    Total += drg.Monto
                    If tap1.ScalarQueryPorOperacionTarjeta(drg.OperacionTarjeta) = 0 Then
                        tap1.Insert(.IdMesa, IdFOP, drg.Monto, drg.Propina, Now.ToString("yyyy-MM-dd HH:mm"), 0, drg.Monto, 0, 0, "ADomicilio", "", "", drg.OperacionTarjeta, 0, 1, IdCaja)
                    End If
                Next

                If Total = .Total Then
                    tap4.UpdateQueryCambiaQueHizoParaAC(2, .IdMesa)
                    Taa.UpdateQueryCambiaStatusMesa(2, .IdMesa)
                    StatusMesa = 2
                    'Mesa pagada con Adomicilio TR3SCO
                    RESULTA = "Mesa totalmente pagada con adomicil.io !!!"
                Else
                    RESULTA = "Mesa parcialmente pagada con adomicil.io !!!"
                End If

                tabmb.Delete(.IdMesa, IdCaja, 0)
            End If
        End With
        Return RESULTA
    End Function
    'Fin de adomicilio TR3SCO 


    'Inicia OlaPago
    Private Function RevisaPagosOlaPago(ByVal unaMesa As Integer, ByRef StatusMesa As Integer) As String
        ' Same as RevisaPagosADomicilio, for OlaPago payments, using parameter 495 as the form of
        ' payment. Unlike the other polls, it does not return early when the table is already
        ' locked; in that case it only skips inserting its own lock.
        Dim RESULTA As String = ""

        If String.IsNullOrEmpty(LeeParametro(495)) Then 'Se agrego validacion en caso de que este vacio el dato
            Return RESULTA
        End If
        Dim taFPagos As New DraraTor.CyravanDataSetTableAdapters.FPagosTableAdapter
        Dim dtP As New CyravanDataSet.PagosDataTable
        Dim IdFOP As Integer = 0
        Dim Total As Double = 0
        Try
            IdFOP = taFPagos.GetDataByCodFPago(LeeParametro(495)).Rows(0).Item("IdFPago")
        Catch ex As Exception
        End Try

        If IdFOP = 0 Then

            Return RESULTA
        End If

        ' The client is built from parameters 491 and 492 and the flag from 494, without parameter
        ' 493, which InsertaQROlaPago does pass.
        Dim olapago As New OlaPago(LeeParametro(491), LeeParametro(492), LeeParametro(494) = "S")
        Dim tap1 As New DraraTor.CyravanDataSetTableAdapters.PagosTableAdapter
        Dim Taa As New DraraTor.CyravanDataSetTableAdapters.MesasTableAdapter
        Dim dst2 As New CyravanDataSet.MesasDataTable
        Dim RowMesa As CyravanDataSet.MesasRow = Nothing
        Taa.FillByUnaMesa(dst2, unaMesa)
        If dst2.Rows.Count > 0 Then
            RowMesa = dst2.Rows(0)
        Else
            Return RESULTA
        End If

        Dim tap4 As New DraraTor.CyravanDataSetTableAdapters.ComandasTableAdapter
        Dim tabmb As New DraraTor.CyravanDataSetTableAdapters.MesasBloqueadasTableAdapter
        With RowMesa
            dtP = olapago.BuscaPagos(.IdMesa)
            Total = 0

            Dim IdCaja As Integer = g.EstaAutorizadaLaCaja.IdCaja

            If dtP.Rows.Count > 0 Then
                If tabmb.GetDataByUnaMesa(.IdMesa).Rows.Count = 0 Then

                    tabmb.Insert(.IdMesa, IdCaja, 0)
                End If

                For Each drg As CyravanDataSet.PagosRow In dtP.Rows
                    Total += drg.Monto
                    If tap1.ScalarQueryPorOperacionTarjeta(drg.OperacionTarjeta) = 0 Then
                        tap1.Insert(.IdMesa, IdFOP, drg.Monto, drg.Propina, Now.ToString("yyyy-MM-dd HH:mm"), 0, drg.Monto, 0, 0, "OlaPago", "", "", drg.OperacionTarjeta, 0, 1, IdCaja)
                    End If
                Next

                If Total = .Total Then
                    tap4.UpdateQueryCambiaQueHizoParaAC(2, .IdMesa)
                    Taa.UpdateQueryCambiaStatusMesa(2, .IdMesa)
                    StatusMesa = 2
                    'Mesa pagada con Olapago
                    RESULTA = "Mesa totalmente pagada con Olapago !!!"
                Else
                    RESULTA = "Mesa parcialmente pagada con Olapago !!!"
                End If

                tabmb.Delete(.IdMesa, IdCaja, 0)
            End If
        End With
        Return RESULTA
    End Function
    'Fin de OlaPago


    ' Convierte a imagen un ticket en HTML
    Public Function ConvierteHTML(ByVal html As String, ByVal archivo As String, ByVal elCheque As CrystalDecisions.CrystalReports.Engine.ReportDocument) As String

        ' Renders cheque HTML exported by ConfigureCrystalReports to a PNG and returns it as
        ' Base64. The fixed-height, hidden-overflow style is removed first, so the render is not
        ' cut off at that height.
        html = html.Replace("height:4800px;overflow:hidden;", "")
        Dim converter As New SelectPdf.HtmlToImage(225)
        Dim laimagen As Drawing.Image = converter.ConvertHtmlString(html)
        Dim anchoOriginal As Integer
        Dim altoOriginal As Integer
        Dim elancho As Double
        Dim elalto As Double
        anchoOriginal = laimagen.Width
        altoOriginal = laimagen.Height
        elancho = 420
        ' Scaled to 420 pixels wide while keeping proportions: a 225 by 3000 render becomes 420 by
        ' 5600.
        elalto = (altoOriginal * elancho) / anchoOriginal
        Dim objImage As New Drawing.Bitmap(laimagen, New Drawing.Size(elancho, elalto))

        Dim msi As New IO.MemoryStream
        objImage.Save(msi, System.Drawing.Imaging.ImageFormat.Png)
        Dim b1 As String = Convert.ToBase64String(msi.ToArray)
        msi.Dispose()
        objImage.Dispose()
        laimagen.Dispose()
        Return b1
    End Function


    ''' <summary>
    ''' Parameter 105 is a comma-separated list of register ids. Entries are trimmed, so "3, 7"
    ''' matches register 7. An empty parameter gives a single "" entry that no id matches, so every
    ''' register prints.
    ''' </summary>
    Private Function EsCajaQueNoImprime(ByVal param105 As String, ByVal estaCaja As Integer) As Boolean
        Dim lasCajas = param105.Split(",")
        For Each unaCaja In lasCajas
            If unaCaja.Trim = estaCaja.ToString Then
                Return True
            End If
        Next
        Return False
    End Function

End Class
End Namespace
